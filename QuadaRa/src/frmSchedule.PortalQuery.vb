' Builds the SELECT text used to read the current schedule tab's table, picking the query's shape
' from the tab name and the custom flag. Portal Users gets a DISTINCT list led by the grouping
' column, and a non-custom Portal Audience tab gets a fixed column list. Any other case selects
' the passed columns, or all columns, from MStrTableName, so MStrTabName, MStrTableName and
' MBIsCustom must be set before the call.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VSFlex7U

Imports ARKSPSupport
Imports ARKSPExporter

Imports Microsoft.SharePoint.Portal
Imports Microsoft.SharePoint.Portal.SingleSignon

Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports ARKSPPreview
Imports JalreNo


Partial Public Class frmSchedule
    Inherits System.Windows.Forms.Form

    Private Function GetPortalQuery(ByVal AStrCols As String, ByVal AStrGroupBy As String) As String
        Dim StrQ As String
        On Error GoTo L2
        StrQ = ""

        If MStrTabName = "Portal Users" Then
            ' Grouping by Portal URL puts that column first, otherwise Login Name leads; Portal
            ' Name and Type are added only when their bracketed names appear in AStrCols, and any
            ' other requested column is dropped.
            If AStrGroupBy = "Portal URL" Then
                GetPortalQuery = "Select distinct [Portal URL]" & IIf(InStr(AStrCols, "[Portal Name]") > 0, ", [Portal Name]", "") & " ,[Login Name]" & IIf(InStr(AStrCols, "[Type]") > 0, ", [Type]", "") & " from " & MStrTableName
            Else
                GetPortalQuery = "Select distinct [Login Name]" & IIf(InStr(AStrCols, "[Portal Name]") > 0, ", [Portal Name]", "") & ", [Portal URL]" & IIf(InStr(AStrCols, "[Type]") > 0, ", [Type]", "") & " from " & MStrTableName
            End If
            Exit Function
        End If
        If ((Not MBIsCustom) And (MStrTabName = "Portal Audience")) Then
            ' Two sentinel dates are decoded here: Date.MinValue plus one second shows as 'Not
            ' applicable', Date.MinValue itself as 'Not compiled', and any other value passes
            ' through; the dates enter the #...# literals through the & operator's string
            ' conversion.
            GetPortalQuery = "Select [Portal URL],[Portal Name],[Audience Name],[Audience Site],[Audience Description],[Membership], " & _
                                      "iif([Last Compilation]=#" & Date.MinValue.AddSeconds(1) & "# , 'Not applicable', iif([Last Compilation]=#" & Date.MinValue & "#, 'Not compiled', [Last Compilation])) as [Last Compilation], [Last Compilation Status], " & _
                                      "iif([Last Rule Update]=#" & Date.MinValue.AddSeconds(1) & "# , 'Not applicable', iif([Last Rule Update]=#" & Date.MinValue & "#, 'Not compiled', [Last Rule Update])) as [Last Rule Update] " & _
                                      "From " & MStrTableName
            Exit Function
        End If

        If MBIsCustom = True Then
            ''insert the all conditions that require for custom schedules

            If InStr(AStrCols, "[Last Compilation]") > 0 Then
                ' Custom columns compare formatted text instead, so Date.MinValue becomes
                ' '00010101000000' and one second later '00010101000001'; Replace rewrites every
                ' occurrence of the name and aliases it back.
                AStrCols = Replace(AStrCols, "[Last Compilation]", "iif(Format([Last Compilation], 'yyyyMMddHHmmss')= " & MObjGlobal.Quotes(Format(Date.MinValue.AddSeconds(1), "yyyyMMddHHmmss")) & _
                                       ",'Not applicable'" & ",iif(Format([Last Compilation], 'yyyyMMddHHmmss')= " & _
                                        MObjGlobal.Quotes(Format(Date.MinValue, "yyyyMMddHHmmss")) & _
                                        ",'Not compiled', [Last Compilation])) as [Last Compilation]")
            End If
            If InStr(AStrCols, "[Last Rule Update]") > 0 Then
                AStrCols = Replace(AStrCols, "[Last Rule Update]", "iif(Format([Last Rule Update], 'yyyyMMddHHmmss')= " & MObjGlobal.Quotes(Format(Date.MinValue.AddSeconds(1), "yyyyMMddHHmmss")) & _
                                       ",'Not applicable'" & ",iif(Format([Last Rule Update], 'yyyyMMddHHmmss')= " & _
                                        MObjGlobal.Quotes(Format(Date.MinValue, "yyyyMMddHHmmss")) & _
                                        ",'Not compiled', [Last Rule Update])) as [Last Rule Update]")
            End If
            ' An empty or whitespace-only column list falls back to SELECT *.
            GetPortalQuery = "SELECT " & IIf(AStrCols.Trim() <> "", AStrCols, "*") & " From " & MStrTableName
            Exit Function
        End If


        GetPortalQuery = "SELECT " & IIf(AStrCols.Trim() <> "", AStrCols, "*") & " From " & MStrTableName
        Exit Function

L2:
        MObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        ' After logging, Resume Next carries on from the following statement, so the returned text
        ' may be left unset.
        Resume Next

    End Function
End Class
