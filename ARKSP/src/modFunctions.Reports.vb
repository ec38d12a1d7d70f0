' Helpers for the report screens that turn a report name into its key and table name, check and
' describe scheduled tasks, validate task names, fill filter combo boxes with fixed choices,
' format times and permission hints, and show message boxes. ReportKey first matches the built-in
' categories and only then looks up custom reports in tblReportHdr of the filter database.
' GetTableName combines the stored report type with whether the URL is a portal or area. Several
' routines trap errors, log them through GObjGlobal.Log_Error and carry on rather than raising.
' Both schedule routines create the same scheduler component and set its ScheduleHandle before any
' other call on it.
Option Explicit On

Imports System.Windows.Forms
Imports Microsoft.SharePoint
Imports STB = Microsoft.SharePoint.Administration


Partial Module modFunctions

    ''' <summary>
    ''' Returns the key for a report category and reports through MBIsCustom whether it came from
    ''' the filter database (True) or from the built-in list (False).
    ''' </summary>
    Public Function ReportKey(ByVal ReportCategory As String, Optional ByRef MBIsCustom As Boolean = False) As String

        On Error GoTo ErrHandler

        Dim lObjAdo As Object

        Dim lObjRs As Object

25:     Select Case ReportCategory                'columns this function returns :  Report category in ReportHdr

            ' Built-in categories are answered without opening a database, so the connection below
            ' is only opened for custom report names.
            Case "Single Sign-On", "Portal", "Virtual Server", "Site", "Site/Area", "List"
27:             ReportKey = ARKSPSupport.clsInfo.GetReportKey(ReportCategory)
                MBIsCustom = False
28:             Exit Function

        End Select
        ' Reached only for names not matched above; they are treated as custom reports kept in
        ' tblReportHdr.
        lObjAdo = GObjGlobal.OpenConnection(GStrFilterDBName)

        ' The name is passed through Quotes before being placed in the SQL text. When no row
        ' matches, ReportKey stays Nothing but MBIsCustom is still set to True below.
        lObjRs = GObjGlobal.OpenQuery("Select * from tblReportHdr where ReportName=" & GObjGlobal.Quotes(ReportCategory), lObjAdo)

29:     If Not lObjRs.Eof Then
            'columns this function returns :  Report category in ReportHdr
            ReportKey = lObjRs("SrcReportKey").value.ToString
        End If

30:     lObjRs.close()
31:     lObjRs = Nothing

        lObjAdo.close()
        lObjAdo = Nothing
        ' Set only on the success path. If an error jumps to ErrHandler, MBIsCustom keeps the
        ' caller's value.
        MBIsCustom = True

        Exit Function

' Logs the failure and closes whichever of the recordset and connection were already opened,
' leaving ReportKey as it was when the error hit.
ErrHandler:
        GObjGlobal.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, "")
        If Not lObjRs Is Nothing Then lObjRs.close()
        lObjRs = Nothing
        If Not lObjAdo Is Nothing Then lObjAdo.close()
        lObjAdo = Nothing

    End Function

    ''' <summary>
    ''' Return type is undeclared, so the result is an Object holding the table name from clsInfo,
    ''' or Nothing if an error was logged.
    ''' </summary>
    Public Function GetTableName(ByVal ReportName As String, ByVal FileName As String, ByVal URL As String)
        'Function will return table name for each report like PortalUsers etc....
        'Parameters: ReportName - Filter names like Portal Users
        '            FileName - ReportKey of the report
        '            URL
        On Error GoTo ErrHandler

        Dim lStrReportType As String, lBlnIsAreaReport As Boolean
        '-- Get the report type
1:      lStrReportType = ARKSPSupport.clsInfo.GetReportType(GObjGlobal, FileName, GStrFilterDBName)

        ' The area flag decides which table variant clsInfo picks. It is always False for WSS and
        ' for the SSO, PORTAL and VIRTUALSERVER types, whatever the URL.
        If GBlnIsWSS Then
            lBlnIsAreaReport = False
        Else
            Select Case lStrReportType

                Case "SSO", "PORTAL", "VIRTUALSERVER"
                    lBlnIsAreaReport = False
                ' Uses Or rather than OrElse, so both IsPortal and IsArea run. The flag stays
                ' False when neither matches.
                Case Else

2:                  If IsPortal(URL) Or IsArea(URL) = True Then
                        lBlnIsAreaReport = True
                    End If

            End Select
        End If

3:      GetTableName = ARKSPSupport.clsInfo.GetTableName(lStrReportType, ReportName, lBlnIsAreaReport)

        Exit Function

' Logs the error and returns without a table name.
ErrHandler:
        GObjGlobal.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, "")
    End Function

    '-- This function will return column count for specified list
    '-- Consider only calculated columns and editable, visible columns which are not of a system type
    Public Function GetColCount(ByVal List As SPList) As Integer
        ' ChkError logs and then resumes at the next statement, so one bad field is skipped and
        ' counting continues.
        On Error GoTo ChkError
        Dim intShowCount As Short
        GetColCount = 0
        Dim fields As SPFieldCollection
        Dim intCount As Integer

1:      fields = List.Fields

2:      For intShowCount = 0 To fields.Count - 1
            ' Fields of the types listed here are never counted, whatever their flags.
            Select Case fields(intShowCount).Type

                Case SPFieldType.Invalid, SPFieldType.Integer, SPFieldType.Counter, SPFieldType.Computed, SPFieldType.Threading, _
                    SPFieldType.Guid, SPFieldType.GridChoice, SPFieldType.File, SPFieldType.Attachments, SPFieldType.ModStat, SPFieldType.Error
                    'No need to show these columns
                Case Else

                    ' And binds tighter than Or, so this reads "Calculated, or (editable and
                    ' visible)". For example, a hidden read-only Calculated field counts, while a
                    ' hidden editable Text field does not.
                    If fields(intShowCount).Type = SPFieldType.Calculated Or fields(intShowCount).ReadOnlyField = False And fields(intShowCount).Hidden = False Then
                        intCount = intCount + 1
                    End If

            End Select
        Next intShowCount
        ' An empty field collection returns 0.
        GetColCount = intCount
        Exit Function
ChkError:
        GObjGlobal.Log_Error(Name, "GetColCount", Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Function
    'This function is used to get the imageindex to different web 
    Public Function GetImageIndex(ByVal AObjRootWeb As Object, Optional ByRef AStrInvalidWeb As String = "") As Integer

        On Error GoTo ErrHandler

        'If it is top level site
1:      If AObjRootWeb.WebTemplate.ToString = "STS" Then
2:          If AObjRootWeb.Configuration.ToString <> "2" Then
                ' An STS web whose Configuration is anything other than "2" gets index 4.
                Return 4
            End If
3:          If AObjRootWeb.Configuration.ToString = "2" And AObjRootWeb.Url.ToString <> "" Then
                ' An STS web with Configuration "2" and an empty Url matches neither rule above
                ' and falls through to the checks below, ending at 9 unless its template id is 21.
                Return 1
            End If
4:
        End If

5:      If AObjRootWeb.WebTemplate.ToString = "MPS" Then
            Return 3
        End If

6:      If AObjRootWeb.WebTemplateId = 21 Then
            ' Checked after the name checks, so a web matching STS or MPS above never reaches
            ' this.
            Return 13
        End If

7:      Return 9

' The handler reads AObjRootWeb.Url again for the log, so the object must still be usable at this
' point.
ErrHandler:
        GObjGlobal.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, AObjRootWeb.Url)
        Return -1

    End Function

    ''' <summary>
    ''' Returns a Boolean inside an Object. There is no error trap, so failures in the scheduler
    ''' component reach the caller.
    ''' </summary>
    Public Function IsTaskExists(ByVal strTaskName As String) As Object

        Dim i As Integer, varTasks, arrTasks
        IsTaskExists = False
        Dim objScheduler As Object = CreateObject("VSSSCHEDULEMGR.JobScheduler")
        objScheduler.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"
        arrTasks = objScheduler.GetTasks(varTasks)
        ' Task names are compared as "name.job", so "Nightly" and "Nightly.job" both match a task
        ' listed as "nightly.job". The comparison ignores case.
        If LCase(Right(Trim(strTaskName), 4)) <> ".job" Then
            strTaskName = strTaskName & ".job"
        End If

        ' Stops at the first match. arrTasks must be an array, or UBound fails.
        For i = 0 To UBound(arrTasks)

            If LCase(arrTasks(i)) = LCase(strTaskName) Then
                IsTaskExists = True
                Exit For
            End If

        Next

        arrTasks = Nothing
        objScheduler = Nothing
    End Function

    Function GetScheduleDescription(ByVal strTaskName As String) As String
        ' Resume Next lets each step run, and Err.Number is checked after the risky calls to turn
        ' failures into a message string.
        On Error Resume Next
        GetScheduleDescription = ""
        Err.Clear()
        Dim varScheduleClass As String
        Dim strSchedule As String
        Dim varScheduleMgmt As Object
        Dim objScheduler As Object = CreateObject("VSSSCHEDULEMGR.JobScheduler")
        objScheduler.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"

        ' Failure to create or configure the component is logged and returned as an error text,
        ' not raised.
        If Err.Number Then
            GetScheduleDescription = "Error: Unable to create schedule component."
            GObjGlobal.Log_Error("Mod Functions", System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, "")
            Exit Function
        End If

        Dim objJob As Object = objScheduler.Job(strTaskName)

        ' A missing job is reported by name and not logged. Err is cleared so the caller does not
        ' see a stale error.
        If Err.Number Then
            GetScheduleDescription = "Error: The scheduled task '" & strTaskName & "' was not found."
            Err.Clear()
            Exit Function
        End If

        ' The account value is only read to detect an error here. It is not used in the returned
        ' text.
        varScheduleClass = objJob.account

        If Err.Number Then
            varScheduleClass = ""
            GObjGlobal.Log_Error("Mod Functions", System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description, "")
        End If

        Dim varSchedules As Object = objJob.getschedules(varScheduleMgmt)
        ' Only the first schedule of the job is returned. If reading it fails, the result stays ""
        ' because errors are ignored from here on.
        strSchedule = varSchedules(0)
        GetScheduleDescription = strSchedule

    End Function

    ''' <summary>
    ''' Returns False (the Boolean default) as soon as the trimmed name contains any of / \ | &lt;
    ''' &gt; &amp; * ? : . " or a tab. For example, "Daily.Backup" fails on the dot. An empty name
    ''' passes.
    ''' </summary>
    Function ValidName(ByVal AStrTaskName As String) As Boolean
        Dim ILoop As Integer

        '-- Trim leading and trailing spaces
        AStrTaskName = Trim(AStrTaskName)

        ' Len of the literal is 11, so Mid walks each forbidden character once. The tab test is
        ' repeated on every pass but gives the same answer each time.
        For ILoop = 1 To Len("/\|<>&*?:.""")
            '-- If the string holds an invalid character or a tab then exit the function....
            If InStr(AStrTaskName, Mid("/\|<>&*?:.""", ILoop, 1)) <> 0 OrElse InStr(AStrTaskName, vbTab) > 0 Then
                Exit Function
            End If
        Next

        ValidName = True

    End Function

    ''' <summary>
    ''' Clears the combo and refills it with the fixed choices for a filter field. Fields with a
    ''' closed set of values get DropDownList so the user cannot type, and others stay editable.
    ''' </summary>
    Sub FillComboForField(ByRef ACmbField As System.Windows.Forms.ComboBox, ByVal AStrFieldName As String)

        Dim LObjGlobalAdmin As STB.SPGlobalAdmin                                'Store  STB.SPGlobalAdmin's Object in this variable
        Dim LIntCnt As Integer                                                  'Used in LOOP

        '-- Set the style of the ComboBox object....
        ACmbField.DropDownStyle = ComboBoxStyle.DropDown
        '-- Refresh the object for not displaying the previous data in the object....
        ACmbField.Text = ""
        ACmbField.Items.Clear()
        Select Case AStrFieldName
            '-- If the data selected is bool value....
            Case "Inherits Security", "Alerts Enabled", "Services Enabled", "Update Support Enabled", _
                "On Quick Launch Bar", "Generate Versions", "Content Approval Required", "Permission Inheritance", "Event Handlers Enabled", _
                "Mask Field1", "Mask Field2", "Mask Field3", "Mask Field4", "Mask Field5"

                ACmbField.Items.Add("Yes")
                ACmbField.Items.Add("No")

                ACmbField.DropDownStyle = ComboBoxStyle.DropDownList

            Case "Default", "Is Custom Template", "Required", "E-Mail Inserts Enabled"
                'True and False values....
                ACmbField.Items.Add("True")
                ACmbField.Items.Add("False")

                ACmbField.DropDownStyle = ComboBoxStyle.DropDownList
            Case "Account Type"
                'Group and Individual Account
                ACmbField.Items.Add("Group")
                ACmbField.Items.Add("Individual Account")

                ACmbField.DropDownStyle = ComboBoxStyle.DropDownList

            ' Time zones are read live from the server farm's admin object, which is disposed in
            ' Finally even if the loop fails. The style stays DropDown as set above.
            Case "Time Zone", "Default Time Zone"

                '-- Get the timezone values from Subweb
                LObjGlobalAdmin = New STB.SPGlobalAdmin

                Try
                    For LIntCnt = 0 To LObjGlobalAdmin.TimeZones.Count - 1
                        ACmbField.Items.Add(LObjGlobalAdmin.TimeZones.Item(LIntCnt).Description)
                    Next LIntCnt
                Finally
                    LObjGlobalAdmin.Dispose()
                End Try

            ' These fields keep DropDown so a typed value can be entered besides the listed
            ' special values.
            Case "Last Compilation", "Last Rule Update"
                ACmbField.Items.Add("Not applicable")
                ACmbField.Items.Add("Not compiled")
                ACmbField.DropDownStyle = ComboBoxStyle.DropDown
            Case "% Space Used in Site Quota"
                ACmbField.Items.Add("NA")
                ACmbField.DropDownStyle = ComboBoxStyle.DropDown
            Case "Maximum Alerts"
                ACmbField.Items.Add("Unlimited")
                ACmbField.DropDownStyle = ComboBoxStyle.DropDown
            Case "Security Validation Time-out (mins)"
                ACmbField.Items.Add("Never expires")
                ACmbField.DropDownStyle = ComboBoxStyle.DropDown
            ' Unlisted fields get an empty, editable combo, so no item is selected below.
            Case Else
                ACmbField.DropDownStyle = ComboBoxStyle.DropDown
        End Select

        '-- If the combo has items....
        If ACmbField.Items.Count > 0 Then
            'Select the First value....
            ACmbField.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Rewrites a comma-separated list in place as dashed lines, each followed by CRLF and four
    ''' spaces of indent. The loop stops one short of the last split element, so the input is
    ''' expected to end with a comma.
    ''' </summary>
    Sub ShowError(ByRef AStrPermError As String, ByVal AStrTabName As String)

        Dim IIndex As Short
        Dim StrPermError As Object

        'Exit sub if the permError is of zero length
        If Len(AStrPermError) = 0 Then Exit Sub

        '-- Split the error message....
        StrPermError = Split(AStrPermError, ",")
        '-- Reset the permerror....
        AStrPermError = ""

        ' For example, "A,B," splits into three elements with the last one empty. The loop covers
        ' indexes 0 to 1 and gives "- A" and "- B" lines. An input of "A,B" would keep only "- A".
        For IIndex = 0 To UBound(StrPermError) - 1
            AStrPermError = AStrPermError & "- " & StrPermError(IIndex).ToString() & vbCrLf & "    "
        Next IIndex
    End Sub
    ''' <summary>
    ''' Same formatting as ShowError, applied to the list of invalid webs, with the same reliance on
    ''' a trailing comma.
    ''' </summary>
    Sub ShowSiteTemplateError(ByVal AStrTabName As String, ByRef AStrInvalidWebs As String)

        Dim IIndex As Short
        Dim StrInvalidWebs As Object

        'Exit sub if the permError is of zero length
        If Len(AStrInvalidWebs) = 0 Then Exit Sub

        '-- Split the error message....
        StrInvalidWebs = Split(AStrInvalidWebs, ",")
        '-- Reset the permerror....
        AStrInvalidWebs = ""

        For IIndex = 0 To UBound(StrInvalidWebs) - 1
            AStrInvalidWebs = AStrInvalidWebs & "- " & StrInvalidWebs(IIndex).ToString() & vbCrLf & "    "
        Next IIndex
    End Sub

    Public Sub ShowVersionRestrictions()

        ' The message is shown only for evaluation builds. Other builds see nothing.
        If GVSSEvalType = FENNODEXEvalType.FENNODEXEvalTypeEval Then
            ShowMessage(GStrEvalMsg + "This evaluation version exports only the first 10 records and the Print option is disabled.", MessageBoxIcon.Exclamation)
        End If
    End Sub

    ''' <summary>
    ''' Every message uses the "ARKSP" caption and a single OK button.
    ''' </summary>
    Public Sub ShowMessage(ByVal AStrInfo As String, Optional ByVal AIcon As MessageBoxIcon = MessageBoxIcon.Exclamation)

        MessageBox.Show(AStrInfo, "ARKSP", MessageBoxButtons.OK, AIcon)
    End Sub

    ''' <summary>
    ''' Converts "h:mm AM" or "h:mm PM" text to 24-hour "HH:mm". The input must contain a colon and
    ''' a space, or the Mid calls fail.
    ''' </summary>
    Function GetFormattedTime(ByVal AStrTime As String) As Object
        Dim LStrAMPM As String
        Dim LIntHour As Integer
        Dim LIntMin As Integer
        Dim LIntLen As Integer

        LIntLen = InStr(AStrTime, ":")
        LIntHour = CInt(Mid(AStrTime, 1, LIntLen - 1))

        ' The length taken runs past the minutes into the space. For "1:05 PM", the colon is at 2
        ' and the space at 5, so Mid takes "05 " and CInt gives 5.
        LIntMin = CInt(Mid(AStrTime, LIntLen + 1, (InStr(AStrTime, " ") - LIntLen)))

        LStrAMPM = Right(AStrTime, 2)

        ' Continuing the example, PM lifts hour 1 to 13, giving "13:05". "12:30 AM" takes the Else
        ' branch and becomes "00:30", while "12:15 PM" stays 12.
        If LCase(LStrAMPM) = "pm" Then

            If LIntHour < 12 Then

                LIntHour = LIntHour + 12

            End If

        Else

            If LIntHour = 12 Then
                LIntHour = LIntHour - 12
            End If

        End If

        ' The "0#" format pads single digits, so 5 becomes "05".
        Return Format(LIntHour, "0#") & ":" & Format(LIntMin, "0#")

    End Function

    ''' <summary>
    ''' Returns the indented list of permissions the report tab needs, for use inside a larger
    ''' message. Any tab not listed returns Nothing.
    ''' </summary>
    Public Function PortalPermCheck(ByVal AStrTabName As String) As String
        Select Case AStrTabName
            Case "Portal Users"
                Return " - Manage Browse Directories" & vbCrLf & "     - View Pages" & vbCrLf & "     - Manage Site Groups"

        End Select
    End Function

    ''' <summary>
    ''' Same pattern for server-level tabs. Each later line starts with five spaces so the dashes
    ''' line up under the first entry.
    ''' </summary>
    Public Function VirtualServerPermCheck(ByVal AStrTabName As String) As String
        'changed the word Item with Items to display correct permission error 
        Select Case AStrTabName
            Case "Site Collection Summary"
                Return " - Manage Browse Directories" & vbCrLf & "     - View Pages" & vbCrLf & "     - Manage Web Site" & vbCrLf & "     - Manage Site Groups"
            Case "Disk Quota Limits and Usage"
                Return " - Manage Browse Directories" & vbCrLf & "     - View Pages" & vbCrLf & "     - View Usage Data" 'change from Manage Web Site permission to View usage Data permission for Disk Quota Limits and Usage report
            Case "List Templates", "Web Parts"
                Return " - View Items"
        End Select
    End Function

    ''' <summary>
    ''' Site-level counterpart. Tabs with no entry here return Nothing, so callers get no permission
    ''' text for them.
    ''' </summary>
    Public Function SitePermCheck(ByVal AStrTabName As String) As String
        Select Case AStrTabName
            Case "Site Summary"
                Return " - Manage Browse Directories" & vbCrLf & "     - View Pages" & vbCrLf & "     - Manage Web Site" & vbCrLf & "     - Manage Lists"
            Case "Site Settings"
                Return " - View Pages" & vbCrLf & "     - Manage Site Groups"
            Case "Alerts"
                Return " - Manage Browse Directories" & vbCrLf & "     - View Pages" & vbCrLf & "     - Manage Web Site" & vbCrLf & "     - Manage List Permissions"
            Case "Site Users", "Site Groups", "Cross-site Groups", "Cross-site Groups (Site only)"
                Return " - Manage Browse Directories" & vbCrLf & "     - View Pages" & vbCrLf & "     - Manage Site Groups"
            Case "Page Hits", "Site Visitors", "Site Hits Summary" 'Changed for View Usage Date as Manage Web Site
                Return " - Manage Browse Directories" & vbCrLf & "     - View Pages" & vbCrLf & "     - View Usage Data"
            Case "Web Pages"
                Return " - Manage Browse Directories" & vbCrLf & "     - View Pages" & vbCrLf & "     - View Items"
            Case "Web Parts"
                Return " - View Items"
        End Select
    End Function

    ''' <summary>
    ''' Closes a connection or recordset if present, ignoring errors from the close.
    ''' </summary>
    Public Sub CloseQuietly(ByVal AObj As Object)
        Try
            If Not AObj Is Nothing Then AObj.Close()
        Catch
        End Try
    End Sub

End Module
