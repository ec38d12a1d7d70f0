' Resolves SharePoint list URLs to SPList objects, checks whether a list is a library, and
' validates a URL before a report runs. CheckForList calls GetListFromUrl and then IsLibrary.
' GetListFromUrl stores the raw URL in GObjInputInfo.Input, and CheckForList then puts "A" or "S"
' in front of that value, so the two must run in that order. Two module properties read and write
' single rows of tblOptions through late-bound connection and record-set objects. The file also
' holds plain data classes for tabs and schedules, a user32 import and a tree node whose normal
' and selected icons stay the same.
Option Strict Off
Option Explicit On

Imports Microsoft.SharePoint

Partial Module modFunctions

    Public Function IsLibrary(ByVal AStrUrl As String) As Boolean
        Dim OBJlist As SPList
        Dim StrWebUrl As String
        Dim strListName As String
        StrWebUrl = Mid(AStrUrl, 1, InStrRev(AStrUrl, "/") - 1)

        If (LCase(StrWebUrl & "/").EndsWith("/lists/")) Then
            StrWebUrl = Mid(StrWebUrl, 1, InStrRev(StrWebUrl, "/") - 1)
        End If

        strListName = Mid(AStrUrl, InStrRev(AStrUrl, "/") + 1)

        Dim objWeb As SPWeb = New SPSite(StrWebUrl).OpenWeb()
        ' A Nothing result is reported as "not a library" rather than raised as an error.
        OBJlist = GetListByInternalName(strListName, objWeb)
        If OBJlist Is Nothing Then
            Return False
        End If
        Return IsLibrary(OBJlist)
    End Function

    ''' <summary>
    ''' Gallery templates are rejected first, so they can never reach the positive checks below. Any
    ''' list that matches no rule falls off the end and returns the Boolean default, False.
    ''' </summary>
    Public Function IsLibrary(ByVal List As SPList) As Boolean

        '//Excluding catalog (gallery) libraries.
        If List.BaseTemplate = SPListTemplateType.ListTemplateCatalog Or List.BaseTemplate = SPListTemplateType.WebPartCatalog Or List.BaseTemplate = SPListTemplateType.WebTemplateCatalog Then
            Return False
        End If

        If List.BaseTemplate = 212 Then
            Return False
        End If
        ' InStr returns a position, so any non-zero value makes the whole Or true. A list whose
        ' runtime type name contains one of the library class names counts as a library even when
        ' its BaseTemplate is not in this set.
        If List.BaseTemplate = SPListTemplateType.DocumentLibrary Or List.BaseTemplate = SPListTemplateType.XMLForm Or InStr(List.GetType().ToString(), "SPDocumentLibrary") Or List.BaseTemplate = SPListTemplateType.PictureLibrary Or InStr(List.GetType().ToString(), "SPPictureLibrary") Then
            Return True
        End If
    End Function

    Public Function GetListFromUrl(ByVal AStrUrl As String, Optional ByVal blnShowMessage As Boolean = True) As SPList


        ' The numeric labels 1: and 2: below set Err.Erl, so the logged error shows whether
        ' opening the web or reading its lists failed.
        On Error GoTo HandleErr

        Dim OBjSPWeb As SPWeb
        Dim OBjSPListCollection As SPListCollection


        Dim StrUrl As String = ""
        Dim StrListName As String = ""
        Dim blnListConnected As Boolean = False
        Dim OBJlist As SPList

        StrUrl = AStrUrl

        ' The slash is trimmed so the list name is the last segment, even for input such as
        ' "…/Lists/Tasks/".
        If StrUrl.EndsWith("/") Then StrUrl = Mid(AStrUrl, 1, AStrUrl.Length - 1)

        StrListName = Mid(StrUrl, InStrRev(StrUrl, "/") + 1)
        StrUrl = Mid(StrUrl, 1, InStrRev(StrUrl, "/") - 1)

        If (LCase(StrUrl & "/").EndsWith("/lists/")) Then
            StrUrl = Mid(StrUrl, 1, StrUrl.LastIndexOf("/"))
        End If
1:
        OBjSPWeb = New SPSite(StrUrl).OpenWeb()

2:
        OBjSPListCollection = OBjSPWeb.Lists
        ' Asks the collection to load each list's root folder, which the comparison in the loop
        ' reads.
        OBjSPListCollection.IncludeRootFolder = True
        For Each OBJlist In OBjSPListCollection
            ' A list is matched by its full URL (web URL plus the root folder's site-relative
            ' path), not by its name. The test ignores case and the input's trailing slash, so
            ' "…/lists/tasks/" still matches "…/Lists/Tasks".
            If LCase(OBJlist.ParentWeb.Url & "/" & OBJlist.RootFolder.Url) = LCase(If(AStrUrl.EndsWith("/"), Mid(AStrUrl, 1, AStrUrl.Length - 1), AStrUrl)) Then
                blnListConnected = True
                Exit For
            End If
        Next

        If blnListConnected = False Then
            If blnShowMessage = True Then ShowMessage("Unable to connect to list. Please ensure the following:" & vbCrLf & vbTab & "- Check the url of the list" & vbCrLf & vbTab & "- '" & Environment.UserDomainName & "\" & Environment.UserName & "' has the following rights at virtual server level." & vbCrLf & vbTab & "    - Manage Lists" & vbCrLf & vbTab & "    - Manage List Permission" & vbCrLf & vbTab, MessageBoxIcon.Exclamation)
            Return Nothing
        End If
        ' This sets the shared input only on success; CheckForList adds its prefix to this value
        ' afterwards.
        GObjInputInfo.Input = AStrUrl

        Return OBJlist
' The error path returns Nothing like the not-found path does, so callers cannot tell a thrown
' error from a missing list.
HandleErr:
        GObjGlobal.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, CStr(Err.Erl), CStr(Err.Number), Err.Description, AStrUrl)
        If blnShowMessage = True Then ShowMessage("Unable to connect to list. Please ensure the following:" & vbCrLf & vbTab & "- Check the url of the list" & vbCrLf & vbTab & "- '" & Environment.UserDomainName & "\" & Environment.UserName & "' has the following rights at virtual server level." & vbCrLf & vbTab & "    - Manage Lists" & vbCrLf & vbTab & "    - Manage List Permission" & vbCrLf & vbTab, MessageBoxIcon.Exclamation)
        Return Nothing
    End Function

    Public Function CheckForList(ByVal AStrUrl As String, Optional ByVal strTabName As String = "") As Boolean

        On Error GoTo HandleErr

        Dim BlnIsAsset As Boolean
        Dim ObjList As SPList

        ' Status is cleared only on the success path. Each early return and the error handler
        ' leave "Validating" on display.
        SetStatus("Validating")

        ' An empty tab name falls back to the current tab, and only the message texts use it.
        If strTabName = "" Then strTabName = GObjInputInfo.TabName

        If Not ((LCase(AStrUrl).StartsWith("http://")) Or (LCase(AStrUrl).StartsWith("https://"))) Then
            ShowMessage("Invalid URI. The format of the URL could not be determined.", MessageBoxIcon.Exclamation)
            Return False
        End If

1:
        ' GetListFromUrl shows its own message on failure, so this method just returns False here.
        ObjList = GetListFromUrl(AStrUrl)

        If ObjList Is Nothing Then Return False
        ' The area check runs only when GBlnIsWSS is False. Otherwise BlnIsAsset keeps its default
        ' False and the input always gets the "S" prefix.
        If Not GBlnIsWSS Then
2:
            BlnIsAsset = IsArea(AStrUrl)

            If BlnIsAsset And GObjInputInfo.blnExcludeArea Then
                ShowMessage("""" & strTabName & """ report is applicable for a valid site list. The URL """ & AStrUrl & """ may not be a valid site list URL. Please enter or select a valid site list URL.", MessageBoxIcon.Exclamation)
                Return False
            End If

        End If
3:
        ' A non-library fails only when the current report requires a library; other reports
        ' accept any list.
        If Not IsLibrary(ObjList) Then
            If GObjInputInfo.blnIsLibrary Then
                ShowMessage("""" & strTabName & """ report is applicable for a document/picture/forms library only. The URL """ & AStrUrl & """ may not be a valid library URL. Please enter or select a valid library path.", MessageBoxIcon.Exclamation)
                Return False
            End If
        End If
        BlnGiven = True
        GObjInputInfo.Input = IIf(BlnIsAsset, "A", "S") & GObjInputInfo.Input
        ClearStatus()
        Return True

HandleErr:
        GObjGlobal.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, CStr(Err.Erl), CStr(Err.Number), Err.Description, "")
        Return False

    End Function

    ''' <summary>
    ''' Each read queries the ShowDialog row again. If the connection is Nothing or the record set's
    ''' State is not 1, the last cached value in _canShowDialog is returned.
    ''' </summary>
    Public Property CanShowDialog() As Boolean
        Get
            Dim connection As Object
            connection = GObjGlobal.OpenConnection(GStrFilterDBName)
            If Not connection Is Nothing Then
                Dim recordSet As Object = GObjGlobal.OpenQuery("Select * from tblOptions where Option = 'ShowDialog'", connection)
                If recordSet.State = 1 Then
                    ' Only the exact string "True" gives True; any other stored text reads as
                    ' False.
                    _canShowDialog = IIf(recordSet("Value").Value.ToString() = "True", True, False)
                    recordSet.Close()
                    recordSet = Nothing
                End If
                connection.Close()
                connection = Nothing
            End If
            Return _canShowDialog
        End Get
        Set(ByVal value As Boolean)
            Dim connection As Object
            connection = GObjGlobal.OpenConnection(GStrFilterDBName)
            If Not connection Is Nothing Then
                Dim recordSet As Object = GObjGlobal.OpenQuery("Select * from tblOptions where Option = 'ShowDialog'", connection)
                If recordSet.State = 1 Then
                    ' Writes "True" or "False", the same text the getter compares against, so
                    ' values round-trip.
                    recordSet.Fields("Value").value = IIf(value, "True", "False")
                    recordSet.Update()
                    recordSet.Close()
                    recordSet = Nothing
                End If
                connection.Close()
                connection = Nothing
            End If
        End Set
    End Property

    Public Property CleanupDate() As Date
        Get
            Dim ConObj As Object
            ConObj = GObjGlobal.OpenConnection(GStrFilterDBName)
            If Not ConObj Is Nothing Then
                Dim RsRecordSet As Object = GObjGlobal.OpenQuery("Select * from tblOptions where Option = 'LastCleanupOn'", ConObj)
                If RsRecordSet.State = 1 Then
                    Dim DtTmp As String = RsRecordSet("Value").Value
                    ' The stored text has a fixed layout ddMMyyyyHHmmss: day at positions 0–1,
                    ' month 2–3, year 4–7, hour 8–9, minute 10–11, second 12–13. A value shorter
                    ' than 14 characters makes Substring throw.
                    _cleanupDate = New Date(CInt(DtTmp.Substring(4, 4)), CInt(DtTmp.Substring(2, 2)), CInt(DtTmp.Substring(0, 2)), CInt(DtTmp.Substring(8, 2)), CInt(DtTmp.Substring(10, 2)), CInt(DtTmp.Substring(12, 2)))
                    RsRecordSet.Close()
                    RsRecordSet = Nothing
                End If
                ConObj.Close()
                ConObj = Nothing
            End If
            Return _cleanupDate
        End Get
        Set(ByVal value As Date)
            Dim ConObj As Object
            ConObj = GObjGlobal.OpenConnection(GStrFilterDBName)
            If Not ConObj Is Nothing Then
                Dim RsRecordSet As Object = GObjGlobal.OpenQuery("Select * from tblOptions where Option = 'LastCleanupOn'", ConObj)
                If RsRecordSet.State = 1 Then
                    ' Uses the same layout the getter parses, with a 24-hour hour field, so the
                    ' value reads back unchanged to the second.
                    RsRecordSet.Fields("Value").value = value.ToString("ddMMyyyyHHmmss")
                    RsRecordSet.Update()
                    RsRecordSet.Close()
                    RsRecordSet = Nothing
                End If
                ConObj.Close()
                ConObj = Nothing
            End If
        End Set
    End Property

    Public Class TabInfo
        Public TabId As Integer
        Public TableName As String
        Public DefaultFields As String
    End Class
    Public Class ARKSPSTabCls
        Public Caption As String
        Public ToolTipText As String
        Public TabTag As TabInfo
        ''' <summary>
        ''' A Sub named after the class is an ordinary empty method in VB, not a constructor, so
        ''' instances can only be built with the five-argument New.
        ''' </summary>
        Public Sub ARKSPSTabCls()

        End Sub
        ''' <summary>
        ''' Wraps the table metadata in a new TabInfo, so each tab owns its own TabTag.
        ''' </summary>
        Public Sub New(ByVal AStrCaption As String, ByVal AStrToolTipText As String, ByVal AITabID As Integer, ByVal AStrTableName As String, ByVal AStrDefaultFields As String)

            Caption = AStrCaption
            ToolTipText = AStrToolTipText
            TabTag = New TabInfo
            TabTag.TabId = AITabID
            TabTag.TableName = AStrTableName
            TabTag.DefaultFields = AStrDefaultFields

        End Sub
    End Class

    Public Class ScheduleInfo

        Public GStrTaskName As String
        Public GStrMonthsSel As Object
        Public GStrStartDate As String
        Public GBEndDate As Boolean
        Public GStrEndDate As String
        Public GBRepeat As Boolean
        Public GLRepeatCnt As Object
        Public GLRepeatDur As Object
        Public GURepeatFlag As Integer
        Public GStrPassword As String
        Public GStrExportPath As String
        Public GStrExportFormat As String
        Public GStrFileOption As String
        Public GStrPrintSettings As String
        Public GStrPublishURL As String
        Public GStrPublishFormat As String
        Public GStrPublishOption As String
        Public GStrFileName As String
        Public GStrCriteria As String

        Public GStrPasswordChanged As String
        Public GBIsAccoutError As Boolean
        Public GStrRunAS As String
        Public GStrStartTime As String
        Public GLScheduleType As Long
        Public GVarVnInterval As Object
        Public GVarVsMax As Object
        Public GLRunWeek As Long
        Public GLWeekDays As Long
        Public GblnIsTaskReCreated As Boolean

        ''' <summary>
        ''' This is an ordinary empty method, not a constructor; New below is the only constructor.
        ''' </summary>
        Public Sub ARKSPSTabCls()


        End Sub

        Public Sub New()
            Me.Reset()

        End Sub

        ''' <summary>
        ''' Not every field is cleared: GStrFileOption, the publish fields, GStrFileName,
        ''' GStrCriteria and GStrPasswordChanged keep their earlier values after Reset.
        ''' </summary>
        Sub Reset()

            GStrTaskName = ""
            GStrMonthsSel = Nothing
            GStrStartDate = ""
            GBEndDate = False
            GStrEndDate = ""
            GBRepeat = False
            GLRepeatCnt = Nothing
            GLRepeatDur = Nothing
            GURepeatFlag = 0
            GStrPassword = ""
            GStrExportPath = ""
            GStrExportFormat = ""
            GStrPrintSettings = ""
            GBIsAccoutError = False
            GStrRunAS = ""
            GStrStartTime = ""
            GLScheduleType = 0
            GVarVnInterval = Nothing
            GVarVsMax = Nothing
            GLRunWeek = 0
            GLWeekDays = 0
            GblnIsTaskReCreated = False
        End Sub

    End Class

    Public Class User32
        ''' <summary>
        ''' Passing a window handle stops that window from redrawing; passing IntPtr.Zero lets it
        ''' redraw again.
        ''' </summary>
        Declare Unicode Function LockWindowUpdate Lib "user32.DLL" (ByVal hwndLock As IntPtr) As Integer

    End Class

    Public Class FennodexTreeNode
        Inherits TreeNode

        Public ToolTipText As String
        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal AStrText As String, ByVal AIImageIndex As Integer, Optional ByVal AStrToolTipText As String = "")
            ' The same index is used for the normal and selected image, so the icon does not
            ' change when the node is selected.
            MyBase.New(AStrText, AIImageIndex, AIImageIndex)
            ToolTipText = AStrToolTipText
        End Sub
        Public Property FennodexImageIndex() As Integer
            Get
                Return ImageIndex
            End Get
            Set(ByVal Value As Integer)
                ' Setting both indices keeps the selected image the same as the normal one,
                ' matching the constructor.
                ImageIndex = Value
                SelectedImageIndex = Value
            End Set
        End Property
    End Class


End Module
