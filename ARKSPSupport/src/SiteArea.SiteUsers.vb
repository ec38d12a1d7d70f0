' Collects SharePoint user and group membership for a report and writes it row by row into the
' recordset MObj_Rs. LoadSiteUsers picks the WSS or SPS collector. Each collector either walks
' every site collection and web of the virtual server at MStr_Url, or starts from the single site
' MObj_Site or area MObj_Area. For portal webs, EnumurateWeb_SPS recurses into child webs and
' hands areas to the area routines; depending on MStr_TabName, it calls SiteUsers or
' LoadSitegroups. Progress is reported against a total counted beforehand. processIndex is passed
' by reference, so every level advances one shared counter, and the loops check
' processCancelRequest.
Imports System.Web
Imports Pelvera.SharePoint.Browsing
Imports System.Reflection
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Administration
Imports Microsoft.SharePoint.Portal.SiteData
Imports ARKSPSupport.ARKUtilities
Imports ARKSPSupport.modFunctions
Imports ARKSPSupport.FENNODEXUtility

Partial Public Class SiteArea
#Region "Read Data from the Share point and store it in the database"
    ''' <summary>
    ''' Walks one web and, outside virtual-server and connected mode, its descendants. The web
    ''' itself is not collected if its template is SPSBWEB, if it fails the config-database and
    ''' validity checks, or, for scheduled reports, if it already has rows in MStr_TableName. Its
    ''' children are still visited through ContinueLine.
    ''' </summary>
    Private Sub EnumurateWeb_SPS(ByVal A_Web As SPWeb, ByVal processCount As Integer, ByRef processIndex As Integer)
        On Error GoTo ErrHandler

1:      If A_Web Is Nothing Then Exit Sub
        Dim iWeb As SPWeb
        If Not (A_Web.WebTemplate = "SPSBWEB") Then
2:          If clsInfo.IsWebSiteInConfigDB(MObj_Global, A_Web.Url, GStr_ConfigDBError) = False Or clsInfo.IsValidWeb(MObj_Global, A_Web, GStr_InvalidWebs) = False Then
                ' A web that fails either earlier check is still collected when IsValidSite
                ' accepts it; VB's Or evaluates both calls before this test.
                If Not clsInfo.IsValidSite(MObj_Global, A_Web, GStr_ConfigDBError) Then
                    GoTo ContinueLine
                End If
            End If
            If MBlnScheduleReportType = True Then
                ' A scheduled run skips any web whose URL already appears in the [Site] column, so
                ' that web is not written into the table a second time.
                If MObj_Global.HasData("Select * From " & MStr_TableName & " where [Site]=" & MObj_Global.Quotes(A_Web.Url), MStr_DBPath) = True Then
                    GoTo ContinueLine
                End If
            End If
3:
4:          Select Case MStr_TabName
                Case "Site Users"
                    If Not MBlnScheduleReportType Then
                        processIndex += 1
                        ' The percentage is processIndex divided by processCount times 100;
                        ' because / yields a Double, the 3rd of 12 webs reports 25.
                        processStatusUpdater.OnProcessStatusUpdate("Retrieving site users information for '" & A_Web.Url & "'", processIndex / processCount * 100)
                    Else
                        SetStatus(PObj_Status, "Retrieving Site users information for '" & A_Web.Url & "'")
                    End If

6:                  SiteUsers(A_Web)
14:
                Case "Site Groups"
                    If Not MBlnScheduleReportType Then
                        processIndex += 1
                        processStatusUpdater.OnProcessStatusUpdate("Retrieving site groups information for '" & A_Web.Url & "'", processIndex / processCount * 100)
                    Else
                        SetStatus(PObj_Status, "Retrieving Site groups information for '" & A_Web.Url & "'")
                    End If

16:                 LoadSitegroups(A_Web, processCount, processIndex)
            End Select
        End If
ContinueLine:
        ' Recursion happens only here. In virtual-server mode the collectors already visit every
        ' web through AllWebs, so descending again would repeat webs.
        If MB_IsVS = False And MB_IsConnected = False Then
            For Each iWeb In A_Web.Webs
                If processCancelRequest Then
                    Exit For
                End If
                ' Area webs are not recursed into; they go to the area routines with a context
                ' from GetCntxt, and the groups branch also passes the parent web.
                If clsInfo.IsArea(MObj_Global, iWeb.Url) = True Then
                    Select Case MStr_TabName
                        Case "Site Users"
                            SubAreaUsers(iWeb, clsInfo.GetCntxt(MObj_Global, iWeb.Url), processCount, processIndex)
                        Case "Site Groups"
                            SubAreaSiteGroups(A_Web, iWeb, clsInfo.GetCntxt(MObj_Global, iWeb.Url), processCount, processIndex)
                    End Select
                Else
                    EnumurateWeb_SPS(iWeb, processCount, processIndex)
                End If
                ' Each child is closed and disposed only after its whole subtree is finished and
                ' before the next sibling is opened.
                iWeb.Close()
                iWeb.Dispose()
                iWeb = Nothing
                GC.Collect()
21:
            Next
        End If
22:     iWeb = Nothing
23:     GC.Collect()
        Exit Sub
ErrHandler:
        ' Errors are logged with the last numeric line label, and execution resumes at the next
        ' statement, so one failing web does not end the walk.
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name(), Err.Erl(), Err.Number(), Err.Description(), "")
        Resume Next
    End Sub
#End Region

    ''' <summary>
    ''' Permissions are checked before collection starts. The whole body exists only when SPSTrue is
    ''' not defined; otherwise the method does nothing.
    ''' </summary>
    Private Sub LoadSiteUsers()
#If Not SPSTrue Then
        On Error GoTo ErrHandler

        CheckForPermissions()

        If clsInfo.GB_IsWss Then
            CollectSiteUsersForWSS()
        Else
            CollectSiteUsersForSPS()
        End If
        Exit Sub
ErrHandler:
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name(), Err.Erl(), Err.Number(), Err.Description(), "")
        Resume Next
#End If

    End Sub

#Region "WSS Code start"
    Private Sub CollectSiteUsersForWSS()
#If Not SPSTrue Then
        On Error GoTo ErrHandler
        Dim iVsSites As SPSiteCollection
        Dim ObjVS As SPGlobalAdmin
        Dim ObjWeb As SPWeb
        Dim ObjSite As SPSite
        Dim objVirtual As SPVirtualServer
        Dim objWebs As SPWebCollection
        Dim objUsers As SPUserCollection
        Dim objUser As SPUser
        Dim objRole As SPRole
        Dim objRoleCol As SPRoleCollection
        Dim StrUsername As String
        Dim processIndex As Integer
        Dim processCount As Double
        processIndex = 0

        ' In virtual-server mode every web of every site collection is visited flatly through
        ' AllWebs, and each one is handed to EnumurateWeb directly.
        If MB_IsVS Then
            ObjVS = New SPGlobalAdmin
            objVirtual = ObjVS.OpenVirtualServer(New Uri(MStr_Url))
            iVsSites = objVirtual.Sites
            processCount = VSWebsCount()

            For Each ObjSite In iVsSites
                If processCancelRequest Then Exit For
                objWebs = ObjSite.AllWebs
                For Each ObjWeb In objWebs
                    ' On cancel, the open web is released before leaving. The site is still
                    ' disposed after the inner loop, and the outer check then stops.
                    If processCancelRequest Then
                        ObjWeb.Close()
                        ObjWeb.Dispose()
                        Exit For
                    End If
                    EnumurateWeb(ObjWeb, processCount, processIndex)
                    ObjWeb.Close()
                    ObjWeb.Dispose()
                    ObjWeb = Nothing
                    GC.Collect()
                Next
                ObjSite.Close()
                ObjSite.Dispose()
                ObjSite = Nothing
                GC.Collect()
            Next
            objVirtual = Nothing
            ObjVS.Dispose()
            ObjVS = Nothing
        Else
            ' The count call comes before the walk, whose progress percentage divides by
            ' processCount.
            EnumurateWebCount(MObj_Site, processCount)
            EnumurateWeb(MObj_Site, processCount, processIndex)
        End If
        GC.Collect()
        Exit Sub
ErrHandler:
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name(), Err.Erl(), Err.Number(), Err.Description(), "")
        Resume Next
#End If
    End Sub
#End Region


#Region "SPs Code Start"

    ''' <summary>
    ''' Uses the same traversal as the WSS collector, but routes each web by kind. A web that is an
    ''' area or portal goes to CollectSiteUsersForArea with its area from GetArea, and any other web
    ''' goes to EnumurateWeb_SPS. When starting from an area outside virtual-server mode, no count
    ''' is taken here, so processCount stays 0 until CollectSiteUsersForArea substitutes its own
    ''' area count.
    ''' </summary>
    Private Sub CollectSiteUsersForSPS()
#If Not SPSTrue Then
        On Error GoTo ErrHandler

        Dim processIndex As Integer
        Dim processCount As Double
1:      processIndex = 0

        Dim iVsSites As SPSiteCollection
        Dim ObjVS As SPGlobalAdmin
        Dim ObjWeb As SPWeb
        Dim ObjSite As SPSite
        Dim objVirtual As SPVirtualServer
        Dim objWebs As SPWebCollection

2:      If MB_IsVS Then
3:          ObjVS = New SPGlobalAdmin
4:          objVirtual = ObjVS.OpenVirtualServer(New Uri(MStr_Url))
5:          iVsSites = objVirtual.Sites
6:
7:
8:          processCount = VSWebsCount

10:         For Each ObjSite In iVsSites
                If processCancelRequest Then Exit For
11:             objWebs = ObjSite.AllWebs
12:             For Each ObjWeb In objWebs
                    If processCancelRequest Then
                        ObjWeb.Close()
                        ObjWeb.Dispose()
                        Exit For
                    End If
14:                 If clsInfo.IsArea(MObj_Global, ObjWeb.Url) Or clsInfo.IsPortal(ObjWeb.Url) Then
15:                     CollectSiteUsersForArea(ObjWeb, GetArea(ObjWeb.Url), processCount, processIndex)
16:
                    Else
17:                     EnumurateWeb_SPS(ObjWeb, processCount, processIndex)
19:
                    End If
                    ' Releases each web before the next is opened from AllWebs, then the site once
                    ' all its webs are done.
                    ObjWeb.Close()
                    ObjWeb.Dispose()
                    ObjWeb = Nothing
                    GC.Collect()
20:
                Next
                ObjSite.Close()
                ObjSite.Dispose()
                ObjSite = Nothing
                GC.Collect()
21:
            Next
            objVirtual = Nothing
            ObjVS.Dispose()
            ObjVS = Nothing
22:
        Else
23:         If MBln_IsArea Then
24:             CollectSiteUsersForArea(MObj_Site, MObj_Area, processCount, processIndex)
25:
            Else
26:             EnumurateWebCount(MObj_Site, processCount)
28:             EnumurateWeb_SPS(MObj_Site, processCount, processIndex)
            End If
        End If

        GC.Collect()
        Exit Sub
ErrHandler:
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name(), Err.Erl(), Err.Number(), Err.Description(), "")
        Resume Next
#End If

    End Sub

    ''' <summary>
    ''' Writes one row per user of A_Web, with Member Of holding the user's role names joined by
    ''' commas. A web with no users gets one row with blank user fields, so it still appears in the
    ''' report.
    ''' </summary>
    Private Sub SiteUsers(ByVal A_Web As SPWeb)
        ' Set by the handler when the role enumeration fails. It makes the loop discard the
        ' partial role list and exit, and it is cleared after each user's row.
        Dim b_Error As Boolean
        Dim iRole As SPRole
        Dim iRoles As SPRoleCollection
        Dim iUser As SPUser
        Dim strMemberOf As String
        Dim iUsers As SPUserCollection
        On Error GoTo ErrHandler

        If A_Web Is Nothing Then Exit Sub
        b_Error = False

1:      iUsers = A_Web.Users
        If iUsers.Count = 0 Then
            MObj_Rs.AddNew()
            MObj_Rs.Fields("Site").value = A_Web.Url
            MObj_Rs.Fields("Web Url").value = A_Web.Url
            MObj_Rs.Fields("Web Title").value = A_Web.Title
            ' The Path column is filled only in the SPS table, always with an empty string.
            If clsInfo.GB_IsWss = False Then
                MObj_Rs.Fields("Path").value = ""
            End If

            MObj_Rs.Fields("User Name").value = ""
            MObj_Rs.Fields("Display Name").value = ""
            MObj_Rs.Fields("E-mail").value = ""
            MObj_Rs.Fields("Member Of").value = ""
            MObj_Rs.Update()
            Exit Sub
        End If

        For Each iUser In iUsers
            If processCancelRequest Then Exit For
            strMemberOf = ""
3:          iRoles = iUser.Roles

5:          For Each iRole In iRoles
                If b_Error = True Then
                    strMemberOf = ""
                    Exit For
                End If
6:              strMemberOf = strMemberOf & iRole.Name & ","
7:
            Next
8:          If Not (strMemberOf = "") Then
                ' Drops the trailing comma: "Reader,Admin," has length 13, so Mid keeps characters
                ' 1 to 12, giving "Reader,Admin".
                strMemberOf = Mid(strMemberOf.Trim, 1, Len(strMemberOf) - 1)
            End If
9:          MObj_Rs.AddNew()
10:         MObj_Rs.Fields("Site").value = A_Web.Url
11:         MObj_Rs.Fields("Web Url").value = A_Web.Url
12:         MObj_Rs.Fields("Web Title").value = A_Web.Title
            If clsInfo.GB_IsWss = False Then
                MObj_Rs.Fields("Path").value = ""
            End If

13:         MObj_Rs.Fields("User Name").value = iUser.LoginName
14:         MObj_Rs.Fields("Display Name").value = iUser.Name
15:         MObj_Rs.Fields("E-mail").value = iUser.Email
16:         MObj_Rs.Fields("Member Of").value = strMemberOf
17:         MObj_Rs.Update()
            ' Reset so that a role failure on one user does not blank the next user's Member Of.
            b_Error = False
        Next
        Exit Sub
ErrHandler:

        ' Only error number 5 raised at label 5, the role enumeration, sets the flag. Any other
        ' error is just logged, and execution continues at the next statement.
        If Err.Erl = 5 And Err.Number = 5 Then
            b_Error = True
        End If
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name(), Err.Erl(), Err.Number(), Err.Description(), A_Web.Url)
        Resume Next
    End Sub


    ''' <summary>
    ''' Counts the area with EnumAreaCount, then walks it with EnumArea, passing along the shared
    ''' progress counter.
    ''' </summary>
    Private Sub CollectSiteUsersForArea(ByVal AObj_Web As Object, ByVal AObj_Area As Object, ByVal processCount As Integer, ByRef processIndex As Integer)
#If Not SPSTrue Then
        ' Errors here are silently skipped rather than logged, unlike the other collectors.
        On Error Resume Next
8:
9:
        Dim permissionquota As Double
        EnumAreaCount(AObj_Area, permissionquota)
10:     If Not (MB_IsVS) Then
            ' Outside virtual-server mode, the area count replaces processCount; in virtual-server
            ' mode, the server-wide count from the caller is kept. processCount is ByVal, so the
            ' caller's value never changes.
            processCount = CInt(permissionquota)
        End If
        ' The storage quota is read from the site collection of the web passed in, not from the
        ' area passed in.
        EnumArea(AObj_Area, AObj_Web.Site.Quota.StorageMaximumLevel, processCount, processIndex)
#End If
    End Sub

#End Region
End Class
