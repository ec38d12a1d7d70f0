' Shared helpers for late-bound progress bars and status controls, and for turning null or DBNull
' values into strings, plus a module-wide log parser instance.
Imports JalreNo
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Portal
Imports ARKSPParser
Module modFunctions

    Public parser As New WSSLog.LogParser
    Public MUserProfileFields As String

    Public Sub InitPBar(ByRef AObj_PB As Object, ByVal Al_Max As Long)
        On Error Resume Next
        If AObj_PB Is Nothing Then Exit Sub
        With AObj_PB
            .Refresh()
            .Value = 0
            ' A zero or negative count becomes a maximum of 1, so the bar always has a valid
            ' range.
            .Maximum = IIf(Al_Max <= 0, 1, Al_Max)
        End With
    End Sub

    Public Sub UpdatePBar(ByRef AObj_PB As Object)
        On Error Resume Next
        If AObj_PB Is Nothing Then Exit Sub
        With AObj_PB
            ' Maximum is raised before incrementing, e.g. Value 10 with Maximum 10 becomes 11 and
            ' 11, so the bar keeps growing past the initial count.
            If .Maximum < .Value + 1 Then .Maximum = .Value + 1
            .value = .value + 1
        End With
    End Sub

    Public Sub SetStatus(ByRef AObj_Status As Object, ByVal AStr_Info As String)
        If AObj_Status Is Nothing Then Exit Sub
        AObj_Status.Text = AStr_Info & "..."
    End Sub

    Public Function Nvl(ByVal AObj As Object) As String
        If IsNothing(AObj) Then Return ""
        Return AObj.ToString
    End Function
    Public Function DBNVL(ByVal Info As Object, Optional ByVal AbReplace As Boolean = False) As Object
        ' DBNull becomes a single space, not an empty string.
        If IsDBNull(Info) = True Then Return " "
        If AbReplace Then
            If Info = "" Then
                Return Info
            Else
                ' Each "&" becomes a carriage return.
                Return Info.ToString.Replace("&", ControlChars.Cr)
            End If
        Else
            Return Info
        End If
    End Function

End Module
