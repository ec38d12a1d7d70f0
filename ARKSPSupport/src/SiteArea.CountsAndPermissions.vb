' Walks a SharePoint portal's area tree and its webs to count areas, sub-webs and lists, sum list
' folder sizes, collect area users, site groups and roles, and check access for the selected tab.
' GetSubAreaCount, EnumAreaCount and EnumurateWebCount recurse through the same hierarchy that
' EnumArea later visits, passing a running total ByRef or adding up return values.
' CalculateWebSize forwards processCount and processIndex to CalculateListSize, so progress from
' each list carries on to the next. MStr_TabName chooses which branch runs, and many recursive
' loops poll processCancelRequest to stop early with a partial result. Failures are logged through
' MObj_Global.Log_Error with the method name and Err.Erl, and most handlers resume after the
' failing statement.
Imports System
Imports System.Data.SqlClient
Imports System.Web
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports Microsoft.SharePoint.Utilities

Imports Microsoft.SharePoint
Imports System.Web.UI
Imports Microsoft.Win32
Imports System.Reflection
Imports JalreNo
Imports Microsoft.SharePoint.Administration
Imports IISLog





Partial Public Class SiteArea

#Region "Functions"

    '*********************************************************************************************************
    '*  FUNCTION NAME       :   GetUserCount(a_web As SharePoint.SPWeb)
    '*  IN PARAMETER        :   a_web --> SharePoint Web Object
    '*  OUT PARAMETER       :   None
    '*  PURPOSE             :   To get user count for a site.
    '*  RETURN              :   Number of users
    '*********************************************************************************************************
    Private Function GetUserCount(ByVal a_web As Microsoft.SharePoint.SPWeb) As Integer

        ' Resume Next keeps the loop running after a failed member assignment, so Err.Number can
        ' be tested inside the body instead of jumping to a handler.
        On Error Resume Next

        Dim objAreaACL As Microsoft.SharePoint.Portal.Security.PermissionCollection

1:      objAreaACL = Microsoft.SharePoint.Portal.Security.SecurityManager.ManageAreaSecurity(MObj_Ctx, a_web.ID)

2:      Dim perm As Microsoft.SharePoint.Portal.Security.Permission
3:      Dim userCount As Integer = 0
        ' Typed as User, so assigning a member that cannot be cast to User raises a type mismatch
        ' (error 13); such entries are left out of the count. For example, an ACL of three entries
        ' with one non-user member gives 2.
        Dim searchuser As Microsoft.SharePoint.Portal.Security.User

4:      For Each perm In objAreaACL
5:          searchuser = perm.Member
6:          If Err.Number = 0 Then
7:              userCount = userCount + 1
21:
            ElseIf Err.Number = 13 Or Err.Erl = 5 Then
8:              Resume Next
9:
            Else
10:             MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, a_web.Url)
                Resume Next
            End If
            ' Clearing here stops an error from one entry from reaching the Err.Number test of the
            ' next.
            Err.Clear()
        Next
        objAreaACL = Nothing
        perm = Nothing

        System.GC.Collect()

11:     Return userCount
    End Function

    '****************************************************************************************************************************
    'FUNCTION NAME          :   CalculateWebSize
    'DESCRIPTION            :   To Find Web Size
    'PARAMETERS             :   A_Web, processCount, processIndex
    '****************************************************************************************************************************
    Private Function CalculateWebSize(ByVal A_Web As Microsoft.SharePoint.SPWeb, ByVal processCount As Integer, ByRef processIndex As Integer) As Double

        ' Errors go to L0, which logs and resumes at the next statement, so one bad list does not
        ' stop the sum.
        On Error GoTo L0

        ' A missing or invalid web returns 0, the Double default, because no value has been
        ' returned yet.
        If A_Web Is Nothing Then
            Exit Function
        End If
        Dim strReason As String
        If clsInfo.IsValidWeb(MObj_Global, A_Web, strReason) = False Then
            Exit Function
        End If

        Dim oList As Microsoft.SharePoint.SPList
        Dim oFolder As Microsoft.SharePoint.SPFolder
        Dim dblWebSize As Double = 0
        ' Set by L0 when the list enumeration itself fails (error 5 at label 1). It makes the body
        ' skip that iteration and is reset at the end of each pass.
        Dim blnErrorList As Boolean = False

1:      For Each oList In A_Web.Lists
            ' Cancelling ends the loop and returns the partial sum. Under the template test below,
            ' a list with BaseTemplate 101 or 1100 is sized, while -1, 200 and 1000 are not.
            If processCancelRequest = True Then
                Exit For
            End If
            ' In the condition below, And binds before Or: (BaseTemplate <> -1 And BaseTemplate < 200)
            ' Or BaseTemplate > 1000.
            If blnErrorList = False Then
2:              If oList.BaseTemplate <> -1 And oList.BaseTemplate < 200 Or oList.BaseTemplate > 1000 Then
3:                  Dim strListInternalName As String = clsInfo.GetLibInternalName(MObj_Global, oList)
                    ' Lists whose internal name cannot be resolved are left out of the total.
                    If strListInternalName = "" Then
                        Continue For
                    End If
                    ' The folder path depends on the kind of list: catalogs sit under _catalogs,
                    ' ordinary lists under Lists/ plus the internal name, and libraries directly
                    ' under the web by internal name.
                    Select Case oList.BaseTemplate
                        Case Microsoft.SharePoint.SPListTemplateType.WebPartCatalog
                            oFolder = A_Web.GetFolder("_catalogs/wp")
                        Case Microsoft.SharePoint.SPListTemplateType.WebTemplateCatalog
                            oFolder = A_Web.GetFolder("_catalogs/wt")
                        Case Microsoft.SharePoint.SPListTemplateType.ListTemplateCatalog
                            oFolder = A_Web.GetFolder("_catalogs/lt")
                        Case Else
                            If Not clsInfo.IsLibrary(oList) Then
5:                              oFolder = A_Web.GetFolder("Lists/" & strListInternalName)
                            Else
7:                              oFolder = A_Web.GetFolder(strListInternalName)
                            End If
                    End Select

9:                  dblWebSize = dblWebSize + CalculateListSize(oFolder, A_Web, processCount, processIndex)
                End If
            End If
            ' Resetting here confines an enumeration error to the single iteration in which it
            ' happened.
            blnErrorList = False
        Next
        Return dblWebSize
L0:
        ' Error 5 raised at label 1 marks a list that could not be enumerated; the flag lets the
        ' resumed loop skip its body.
        If Err.Erl = 1 And Err.Number = 5 Then
            blnErrorList = True
        End If
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, "")
        ' Execution continues after the failing statement, so a list whose size call fails adds
        ' nothing to dblWebSize.
        Resume Next
    End Function


    '****************************************************************************************************************************
    'FUNCTION NAME          :   GetSubAreaCount
    'DESCRIPTION            :   To Find total Sub Area
    'PARAMETERS             :   AObj_Ara
    '****************************************************************************************************************************
    Private Function GetSubAreaCount(ByVal AObj_Ara As Microsoft.SharePoint.Portal.SiteData.Area) As Double


        ' On error the handler logs and the function ends. The result is only assigned after the
        ' loop, so such a call contributes 0.
        On Error GoTo L0

        Dim dblAreaCnt As Double

        With AObj_Ara
            ' The area counts itself once, so a leaf returns 1. An area with two regular
            ' sub-areas, one of which has a single regular child, returns 1 + 1 + (1 + 1) = 4.
            dblAreaCnt = 0
2:          dblAreaCnt = dblAreaCnt + 1
            Dim ObjArea As Microsoft.SharePoint.Portal.SiteData.Area
3:          For Each ObjArea In AObj_Ara.Areas()
4:              If processCancelRequest = True Then
                    ' Cancelling skips the remaining sub-areas but still returns the count
                    ' gathered so far.
                    Exit For
                End If
                ' Keyword items and system areas are not counted, and nothing below them is
                ' visited.
                If (ObjArea.IsKeywordItem = False And ObjArea.System = False) Then
5:                  dblAreaCnt = dblAreaCnt + GetSubAreaCount(ObjArea)
                End If
                ObjArea = Nothing
            Next
            GetSubAreaCount = dblAreaCnt
        End With
        Exit Function
L0:

        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, AObj_Ara.WebUrl)
    End Function
    '*********************************************************************************************************
    '*  FUNCTION NAME       :   EnumArea (ByVal A_Ara As SharePoint.Portal.SiteData.Area)
    '*  IN PARAMETER        :   A_Ara <-- SharePoint Area object
    '*  OUT PARAMETER       :   NONE
    '*  PURPOSE             :   Enumerates the area and its sub areas for the selected tab
    '*  RETURN              :   nothing
    '*********************************************************************************************************
    Private Sub EnumArea(ByVal A_Ara As Microsoft.SharePoint.Portal.SiteData.Area, ByVal Quata As Long, ByVal processCount As Integer, ByRef processIndex As Integer)

        ' L0 logs with the opened web's URL, if there is one, and resumes after the failing
        ' statement.
        On Error GoTo L0

        ' Quata is only passed on unchanged to the recursive calls.
        Dim ObjArea As Microsoft.SharePoint.Portal.SiteData.Area
        Dim objspsSite As Microsoft.SharePoint.SPSite
        ' An area is handled when it is neither a keyword item nor a system area, or when its web
        ' template is SPS (compared in upper case). The portal root is therefore processed even if
        ' it is flagged as system.
        Dim objspsWeb As Microsoft.SharePoint.SPWeb

1:      If (A_Ara.IsKeywordItem = False And A_Ara.System = False Or A_Ara.Web.WebTemplate.ToUpper() = "SPS") Then
2:          objspsSite = New Microsoft.SharePoint.SPSite(A_Ara.Web.Url)
            ' The web is reopened through a new SPSite rather than taken from A_Ara.Web; both are
            ' disposed at the end of the If block.
            objspsWeb = objspsSite.OpenWeb()

3:          Select Case MStr_TabName


                ' Users are collected for this area first. Sub-areas that have a web are then
                ' visited recursively unless MB_IsVS or MB_IsConnected is set.
                Case "Site Users"
7:                  AreaUsers(objspsWeb, A_Ara, processCount, processIndex)
                    If MB_IsVS = False And MB_IsConnected = False Then
                        For Each ObjArea In A_Ara.Areas()
                            If Not ObjArea.Web Is Nothing Then
                                EnumArea(ObjArea, Quata, processCount, processIndex)
                            End If
                        Next
                    End If

                Case "Site Groups"
                    Dim strpath As String
                    strpath = objspsWeb.Url
                    strpath = strpath & IIf(strpath.EndsWith("/"), "", "/")
                    strpath = Mid(strpath, 1, InStr(InStr(strpath, "//") + 2, strpath, "/"))
8:                  Dim obpsSite As Microsoft.SharePoint.SPSite = New Microsoft.SharePoint.SPSite(strpath)
                    Dim objWeb As Microsoft.SharePoint.SPWeb = obpsSite.OpenWeb()
                    ' AreaSiteGroups receives both the host-root web and the area's own web; the
                    ' root web and site are released right after.
                    AreaSiteGroups(objWeb, objspsWeb, A_Ara, processCount, processIndex)
                    objWeb.Close()
                    objWeb.Dispose()
                    obpsSite.Dispose()
                    objWeb = Nothing
                    System.GC.Collect()
                    ' The same recursion rule applies as in the Site Users branch.
                    If MB_IsVS = False And MB_IsConnected = False Then
9:                      For Each ObjArea In A_Ara.Areas()
                            If Not ObjArea.Web Is Nothing Then
11:                             EnumArea(ObjArea, Quata, processCount, processIndex)
                                ObjArea = Nothing
                            End If
13:
                        Next
                    End If

            End Select
            ' Any other tab name only opens and releases the web for this area.
            objspsWeb.Close()
            objspsWeb.Dispose()
            objspsSite.Dispose()
        End If

        System.GC.Collect()
        Exit Sub
L0:
        Dim strErrUrl As String = ""
        ' objspsWeb is still Nothing if the failure came before the web was opened, so its URL is
        ' logged only when it exists.
        If Not objspsWeb Is Nothing Then
            strErrUrl = objspsWeb.Url
        End If
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, strErrUrl)
        Resume Next
    End Sub

    '***********************************************************************************************************************
    '*  SUB NAME            :   EnumAreaCount (ByVal A_ara As SharePoint.Portal.SiteData.Area)
    '*  IN PARAMETER        :   A_Ara <-- SharePoint site Areas object
    '*  OUT PARAMETER       :   dblCount
    '*  PURPOSE             :   used to count total consumers
    '*  RETURN              :   nothing
    '*************************************************************************************************************************
    Private Sub EnumAreaCount(ByVal A_ara As Microsoft.SharePoint.Portal.SiteData.Area, ByRef dblCount As Double)

        On Error GoTo L0

        Dim objspsSite As Microsoft.SharePoint.SPSite
        Dim objspsWeb As Microsoft.SharePoint.SPWeb
        Dim ObjArea As Microsoft.SharePoint.Portal.SiteData.Area

        ' Outside List Summary every visited area adds one, including keyword items, which stop
        ' right after being counted.
        If MStr_TabName <> "List Summary" Then
            dblCount = dblCount + 1
        End If
        If clsInfo.IsKeyWordItem(A_ara) Then
            Exit Sub
        End If
        ' Only SPS-template or non-system areas are opened. For Site Users and Site Settings their
        ' sub-areas are recursed into; other tabs open and close the web without counting further.
        If clsInfo.ISSpsWebTemplate(A_ara) Or Not clsInfo.IsSystemArea(A_ara) Then
1:          objspsSite = New Microsoft.SharePoint.SPSite(A_ara.Web.Url)
            objspsWeb = objspsSite.OpenWeb()
            If MStr_TabName = "Site Users" Or MStr_TabName = "Site Settings" Then

2:              For Each ObjArea In A_ara.Areas()
                    If processCancelRequest = True Then
                        Exit For
                    End If
3:                  If objspsWeb.WebTemplate = "SPS" Or ObjArea.IsKeywordItem = False Then
4:                      EnumAreaCount(ObjArea, dblCount)
                    End If
                Next

            End If
            objspsWeb.Close()
            objspsWeb.Dispose()
            objspsSite.Dispose()
            objspsWeb = Nothing
            System.GC.Collect()

        End If
        ' Only List Summary goes on to the per-child list counting below.
        If MStr_TabName <> "List Summary" Then
            Exit Sub
        End If
5:      For Each ObjArea In A_ara.Areas()
            If processCancelRequest = True Then
                Exit For
            End If
6:          If clsInfo.IsKeyWordItem(ObjArea) Then
                Continue For
            End If
            ' Sub-areas without a web are skipped before an SPSite is built from the URL.
            If ObjArea.Web Is Nothing Then
                Continue For
            End If

7:          objspsSite = New Microsoft.SharePoint.SPSite(ObjArea.Web.Url)
            ' Lists are counted for each child area here, and the recursive call then counts that
            ' child's own children.
            objspsWeb = objspsSite.OpenWeb()
8:          If clsInfo.ISSpsWebTemplate(ObjArea) Or Not clsInfo.IsSystemArea(ObjArea) Then

                ' A list counts when BaseTemplate is below 200, not -1, and not one of the three
                ' catalogs. Unlike CalculateWebSize, templates above 1000 never count here.
                Dim oList As Microsoft.SharePoint.SPList
                For Each oList In objspsWeb.Lists()
9:                  If oList.BaseTemplate < 200 And oList.BaseTemplate <> -1 And oList.BaseTemplate <> Microsoft.SharePoint.SPListTemplateType.WebTemplateCatalog And oList.BaseTemplate <> Microsoft.SharePoint.SPListTemplateType.ListTemplateCatalog And oList.BaseTemplate <> Microsoft.SharePoint.SPListTemplateType.WebPartCatalog Then
                        ' For example, a web holding a custom list, a document library and the web
                        ' part catalog adds 2.
                        dblCount = dblCount + 1
                    End If
                Next
10:             EnumAreaCount(ObjArea, dblCount)
            End If
            ' The recursion finishes before these disposals, so each level keeps its web open
            ' while its children are counted.
            objspsWeb.Close()
            objspsWeb.Dispose()
            objspsSite.Dispose()
            ObjArea = Nothing

        Next
        ObjArea = Nothing
        objspsWeb = Nothing
        System.GC.Collect()
        Exit Sub
L0:
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub

    '******************************************************************************************************************************************
    '*  FUNCTION NAME       :   EnumurateWebCount(ByVal A_Web As SharePoint.SPWeb, ByRef dblCount As Double)
    '*  IN PARAMETER        :   A_Web <-- SharePoint root Web as SPWeb
    '*  OUT PARAMETER       :   dblCount <-- Updated count
    '*  PURPOSE             :   Function Used to get total no of subsites for ViewSpace
    '*  RETURN              :   nothing
    '*******************************************************************************************************************************************
    Private Sub EnumurateWebCount(ByVal A_Web As Microsoft.SharePoint.SPWeb, ByRef dblCount As Double)

        ' Errors are logged and execution resumes after the failing statement.
        On Error GoTo L0

        ' A null or invalid web is not counted, and its sub-webs are not visited.
        If A_Web Is Nothing Then
            Exit Sub
        End If
        Dim strReason As String
        If clsInfo.IsValidWeb(MObj_Global, A_Web, strReason) = False Then
            Exit Sub
        End If
        ' Each valid web adds one, so a root with two subsites, one of which has a child, gives 4.
        dblCount = dblCount + 1
        ' Cleared so that the test below sees only an error raised while reading Webs.Count.
        Err.Clear()
        Dim objsubWeb As Microsoft.SharePoint.SPWeb
1:      If A_Web.Webs.Count <> 0 Then

            If Err.Number <> 0 Then
                MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, "")
            Else
2:              For Each objsubWeb In A_Web.Webs
                    If processCancelRequest = True Then
                        Exit For
                    End If
                    ' A null entry ends the whole routine, so its remaining siblings are not
                    ' counted.
                    If objsubWeb Is Nothing Then
                        Exit Sub
                    End If
3:                  EnumurateWebCount(objsubWeb, dblCount)
                    ' Each sub-web from the enumeration is closed and disposed once its subtree
                    ' has been counted.
                    objsubWeb.Close()
                    objsubWeb.Dispose()
                    objsubWeb = Nothing
                    System.GC.Collect()
                Next
                Err.Clear()
            End If
        End If
        objsubWeb = Nothing
        System.GC.Collect()
        Exit Sub
L0:
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub

    '*********************************************************************************************************
    '*  FUNCTION NAME       :   CheckForPermissions
    '*  IN PARAMETER        :   None.
    '*  OUT PARAMETER       :   None.
    '*  PURPOSE             :   Check for Required Permissions
    '*  RETURN              :   None.
    '*********************************************************************************************************
    Private Sub CheckForPermissions()

        ' On error the handler disposes whatever web and site were opened, logs with MStr_Url and
        ' exits.
        On Error GoTo L0


        Dim objSPSSite As Microsoft.SharePoint.SPSite
        Dim objSPSWeb As Microsoft.SharePoint.SPWeb

        Dim objSPVirtualServer As Microsoft.SharePoint.Administration.SPVirtualServer
        ' The global admin object finds the virtual server for MStr_Url. The site is then opened
        ' at that server's root URL, not at MStr_Url itself.
        Dim objSPGlobalAdmin As New Microsoft.SharePoint.Administration.SPGlobalAdmin
1:      objSPVirtualServer = objSPGlobalAdmin.OpenVirtualServer(New Uri(MStr_Url))

2:      objSPSSite = New Microsoft.SharePoint.SPSite(objSPVirtualServer.Url.ToString)
        objSPSWeb = objSPSSite.OpenWeb
3:      If clsInfo.HasSitePermission(MObj_Global, MCStr_RepName, MStr_TabName, objSPSWeb) <> "" Then
            ' A non-empty result from HasSitePermission means the check failed. The web URL and a
            ' comma are appended, so several failures build a comma-terminated list in
            ' GStr_PermError.
            GStr_PermError = GStr_PermError & objSPSWeb.Url & ","
        End If

4:      objSPVirtualServer = Nothing
5:      objSPSWeb.Close()
        objSPSWeb.Dispose()
        objSPSSite.Dispose()
6:      objSPSWeb = Nothing
        objSPGlobalAdmin.Dispose()
7:      objSPGlobalAdmin = Nothing
        System.GC.Collect()

        Exit Sub
L0:
        If Not objSPSWeb Is Nothing Then
            objSPSWeb.Dispose()
        End If
        If Not objSPSSite Is Nothing Then
            objSPSSite.Dispose()
        End If

        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, MStr_Url)
        Exit Sub
    End Sub


    ''' <summary>
    ''' Returns the names of the roles on the top-level web whose users include strUser, joined as
    ''' "RoleA, RoleB, " with a trailing separator.
    ''' </summary>
    Private Function GetUserFromWeb(ByVal A_Web As Microsoft.SharePoint.SPWeb, ByVal strUser As String) As String

        ' On error the URL of the web first passed in is logged, and the function returns Nothing.
        On Error GoTo L1

        Dim objuser As Microsoft.SharePoint.SPUser
        Dim objusers As Microsoft.SharePoint.SPUserCollection
        Dim flgFound As Boolean
        Dim objRole As Microsoft.SharePoint.SPRole
        Dim objRoles As Microsoft.SharePoint.SPRoleCollection
        Dim strUserRoles As String = ""
        ' objweb below keeps the caller's web for the error log, because A_Web is moved up to the
        ' top-level web whose roles are read.
        flgFound = False
1:      Dim objweb = A_Web

2:      While Not A_Web.ParentWeb Is Nothing
3:          A_Web = A_Web.ParentWeb
4:
        End While
5:      objRoles = A_Web.Roles
6:      If objRoles.Count = 0 Then
            ' With no roles the function returns Nothing rather than an empty string, because the
            ' result has not been assigned yet.
            Exit Function
        End If

7:      For Each objRole In objRoles

8:          objusers = objRole.Users
9:          If objusers.Count = 0 Then
                ' Roles without users cannot match and are skipped.
                Continue For
            End If
10:         For Each objuser In objusers

11:             If objuser.LoginName = strUser Then
12:                 strUserRoles = strUserRoles & objRole.Name & ", "
                    ' Stopping at the first match lists each role at most once; login names are
                    ' compared with the = operator.
                    Exit For
13:
                End If
14:
            Next
15:
        Next
        ' For example, a user found in the roles Reader and Contributor yields "Reader,
        ' Contributor, ", and a user in no role yields an empty string.
        GetUserFromWeb = strUserRoles
        Exit Function
L1:
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, objweb.Url)


    End Function

#End Region


End Class
