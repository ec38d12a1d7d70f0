Imports System.Data.OleDb
Imports JalreNo
Imports Microsoft.SharePoint

Partial Public Class List

    ''' <summary>
    ''' Reports whether the table at MStr_DBPath already holds a row for this list, by passing a SQL
    ''' query to MObj_Global.HasData. With MB_IsConnectedListOnly set, it matches the fields
    ''' MStr_Url and MStr_ListName and ignores webURL; otherwise it matches webURL and list.Title.
    ''' Both branches also match the list's base template.
    ''' </summary>
    Private Function CheckDataAvailability(ByRef webURL As String, ByRef list As Object) As Boolean
        On Error GoTo ErrHnd
        ' Starts False, so no match, or an error raised before a match, returns False.
        CheckDataAvailability = False
        If MB_IsConnectedListOnly Then
            If MObj_Global.HasData("Select * From " & MStr_TableName & " Where [SiteName]=" & MObj_Global.Quotes(MStr_Url) & " And ListName=" & MObj_Global.Quotes(MStr_ListName) & " And [Base Template]=" & MObj_Global.Quotes(list.BaseTemplate.ToString), MStr_DBPath) Then
                CheckDataAvailability = True
            End If
        Else
            If MObj_Global.HasData("Select * From " & MStr_TableName & " Where [Web URL]=" & MObj_Global.Quotes(webURL) & " And [List Name]=" & MObj_Global.Quotes(list.Title) & " And [Base Template]=" & MObj_Global.Quotes(list.BaseTemplate.ToString), MStr_DBPath) Then
                CheckDataAvailability = True
            End If
        End If
        Exit Function
' Errors are logged and not rethrown, so callers see only the Boolean result.
ErrHnd:
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, CStr(Err.Erl), CStr(Err.Number), Err.Description, "")
    End Function
End Class
