Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Portal.SiteData

Partial Public Class SiteArea

#Region "Area Web"
    ''' <summary>
    ''' 1 for the portal's home area (the root web of its site collection), 2 for any other area.
    ''' </summary>
    Private Function GetSiteType(ByVal AObj_Area As Object) As Integer
        On Error GoTo MyErrorHandler
        GetSiteType = 2
        If CType(AObj_Area, Area).Web.IsRootWeb Then GetSiteType = 1
        Exit Function
MyErrorHandler:
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
    End Function

    ''' <summary>
    ''' Opens the web behind AStr_URL: for site type 1 the root web of its site collection, else
    ''' the web at the URL itself. AStr_WebUrl receives that web's URL.
    ''' </summary>
    Private Function GetVSWeb(ByVal AStr_URL As String, ByVal AI_SiteType As Integer, ByRef AStr_WebUrl As String) As SPWeb
        On Error GoTo MyErrorHandler
        If AI_SiteType = 1 Then
1:          GetVSWeb = New SPSite(AStr_URL).RootWeb
        Else
2:          GetVSWeb = New SPSite(AStr_URL).OpenWeb()
        End If
3:      AStr_WebUrl = GetVSWeb.Url
        Exit Function
MyErrorHandler:
        MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, AStr_URL)
    End Function
#End Region

End Class
