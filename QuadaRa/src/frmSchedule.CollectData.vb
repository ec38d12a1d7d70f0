' Runs a scheduled data collection. It reads the schedule rows stored in the global database for
' the current task name. For each row it splits the combined report name into a report and a tab,
' and resolves a report key. For each matching criteria row it sets the form-level URL, list
' template, connection scope and day count, checks site and list targets, and passes them with the
' data file path to an ARKSPSupport.clsInfo collector. Values a row does not set, such as the
' connection type, day count and portal flag, keep whatever an earlier row left. The labels show
' the current report and tab, and the progress bar steps once per schedule row.
Partial Public Class frmSchedule : Inherits System.Windows.Forms.Form
#Region "Variables"

#End Region

#Region "Controls"
#End Region

#Region "Data Collection"

#Region "Collect Data"
    Private Sub CollectData()
        Dim LObj_RsSchedule As Object
        Dim LObj_RsCriteria As Object
        Dim LObj_GlobalCn As Object

        Dim LStrUrl As String
        Dim LStrListInternal As String

        Dim LObj_SchCriteria As Object
        Dim LStrFilterLines() As String
        Dim LBlnIsPortal As Boolean

        ' Any runtime error is logged by the handler at the end, and Resume Next continues with
        ' the statement after the failing one, so one bad row does not stop the run.
        On Error GoTo ErrHandler

        'Short connection is made with global database to retrieve all
        'schedules configured for given task name
        LObj_GlobalCn = MObjGlobal.OpenConnection(LStrGlobalDb)

        If LObj_GlobalCn Is Nothing = True Then
            MObjGlobal.Log_Error("Schedule exited due to error in connection to global database.")
            Exit Sub
        End If

        ' The task name is wrapped by Quotes before being placed in the SQL text.
        LObj_RsSchedule = MObjGlobal.OpenQuery("Select * from tblSchedule where TaskName=" & MObjGlobal.Quotes(LStrTaskName), LObj_GlobalCn)

        'When no schedule is configured or else connection fails
        If LObj_RsSchedule Is Nothing Then
            ' The connection is closed here because the cleanup after the loop is never reached on
            ' this path.
            LObj_GlobalCn.Close()
            LObj_GlobalCn = Nothing

            MObjGlobal.Log_Error("Schedule exited due to error in retrieving schedule details.")
            Exit Sub
        End If

        Do While Not LObj_RsSchedule.Eof

            ' ReportName has the form "Tab (Report)": for "Tab (List)", " (" is at index 3, so Mid
            ' from position 6 gives "List)", and the next line drops the closing bracket to leave
            ' "List".
            MStrRepName = Mid(LObj_RsSchedule("ReportName").Value.ToString, LObj_RsSchedule("ReportName").Value.ToString.LastIndexOf(" (") + 3)
            MStrRepName = Mid(MStrRepName, 1, Len(MStrRepName) - 1)

            MStrReportName = MStrRepName

            ' Takes everything before the last " (", so "Tab (List)" gives "Tab", and a tab such
            ' as "Last Deleted Items (Library only)" keeps its own bracketed suffix.
            MStrTabName = Mid(LObj_RsSchedule("ReportName").Value.ToString, 1, LObj_RsSchedule("ReportName").Value.ToString.LastIndexOf(" ("))

            MStrFileOption = LObj_RsSchedule("FileOption").value.ToString

            Select Case MStrReportName
                ' These built-in names get their key from GetReportKey, and any other report name
                ' is looked up in tblReportHdr.
                Case "Single Sign-On", "Portal", "Virtual Server", "Site", "Site/Area", "List"

                    MStrReportKey = ARKSPSupport.clsInfo.GetReportKey(MStrReportName)

                Case Else
                    'Database is opened for Report configuration
                    LObj_SchCriteria = MObjGlobal.OpenQuery("Select * from tblReportHdr where ReportName=" & MObjGlobal.Quotes(MStrReportName), LObj_GlobalCn)

                    ' If no header row matches, MStrReportKey is cleared, so nothing is collected.
                    If Not LObj_SchCriteria.Eof Then
                        MStrReportKey = LObj_SchCriteria("SrcReportKey").value.ToString
                    Else
                        MStrReportKey = ""
                    End If

                    LObj_SchCriteria.close()
                    LObj_SchCriteria = Nothing

            End Select

            LObj_RsCriteria = MObjGlobal.OpenQuery("Select * from tblCriteria where TaskName=" & MObjGlobal.Quotes(LStrTaskName) & " and ReportName = " & MObjGlobal.Quotes(MStrRepName) & " and TabName = " & MObjGlobal.Quotes(MStrTabName), LObj_GlobalCn)

            If LObj_RsCriteria Is Nothing Then
                MObjGlobal.Log_Error("Schedule skipped due to error in retrieving criteria details.")
                ' Skips straight to the progress step, so this schedule collects nothing, but the
                ' bar still advances.
                GoTo NextSchedule
            End If

            Do While Not LObj_RsCriteria.Eof

                MStrUrl = LObj_RsCriteria("URL").value.ToString

                ' A URL without an http or https scheme is cleared to an empty string before it
                ' reaches the collector.
                If MStrUrl.ToLower.StartsWith("http://") = False And _
                        MStrUrl.ToLower.StartsWith("https://") = False Then
                    MStrUrl = ""
                End If

                MStrListType = LObj_RsCriteria("List Template").value.ToString

                ' The connection type is only reassigned when the scope text matches, otherwise it
                ' keeps the previous row's value.
                If MStrReportKey = "VIRTUALSERVER" Then
                    If LObj_RsCriteria("Scope").value = "All virtual servers" Then
                        MI_ConnectionType = 1
                    Else
                        MI_ConnectionType = 0
                    End If
                End If

                If MStrReportKey = "SITE" Then

                    ' The portal flag is left False when GBlnIsWss is set, and is otherwise true
                    ' if the URL is a portal or an area.
                    If GBlnIsWss Then
                        LBlnIsPortal = False
                    Else
                        LBlnIsPortal = ARKSPSupport.clsInfo.IsPortal(MStrUrl) Or ARKSPSupport.clsInfo.IsArea(MObjGlobal, MStrUrl)
                    End If

                    If LObj_RsCriteria("Scope").value = "Connected site only" Then
                        MI_ConnectionType = 3

                    ElseIf LObj_RsCriteria("Scope").value = "Connected site and its sub-sites" Then
                        MI_ConnectionType = 2

                    ElseIf LObj_RsCriteria("Scope").value = "All sites in virtual server" Then
                        MI_ConnectionType = 1
                    End If

                    ' IsValidUrl signals failure by returning a non-empty string.
                    If ARKSPSupport.clsInfo.IsValidUrl(MObjGlobal, MStrUrl) <> "" Then
                        MObjGlobal.Log_Error("Unable to connect to " & MObjGlobal.Quotes(MStrUrl))

                        ' With a single file only this criteria row is skipped, with separate
                        ' files the remaining rows of this schedule are abandoned, and with any
                        ' other option collection goes ahead anyway.
                        If MStrFileOption = "SINGLE FILE" Then
                            GoTo NextCriteria
                        ElseIf MStrFileOption = "SEPARATE FILE" Then 'File option is Separate file
                            Exit Do
                        End If
                    End If

                End If

                If MStrReportKey = "LIST" Then

                    Select Case MStrTabName
                        Case "Newly Added Items", "Last Modified Items", "List Visits", "Last Deleted Items", "Last Deleted Items (Library only)"

                            ' For these tabs the day count is taken from the Filter text only when
                            ' it spans several lines.
                            If InStr(LObj_RsCriteria("Filter").value.ToString, vbNewLine) > 0 Then
                                LStrFilterLines = Split(LObj_RsCriteria("Filter").value.ToString, vbNewLine)

                                Dim LIntRowCount As Integer

                                For LIntRowCount = 0 To UBound(LStrFilterLines)
                                    ' Reads the second line, index 1, and the loop exits after its
                                    ' first pass.
                                    MIDays = LStrFilterLines(LIntRowCount + 1)
                                    Exit For
                                Next
                            End If

                        Case "List Hits Summary"
                            MIDays = LObj_RsCriteria("Filter").value.ToString

                    End Select

                    If LObj_RsCriteria("Scope").value = "Connected list only" Then
                        MI_ConnectionType = 1

                        LStrUrl = Mid(MStrUrl, 1, InStrRev(MStrUrl, "/") - 1)

                        If LCase(LStrUrl & "/").EndsWith("/lists/") = True Then
                            LStrUrl = Mid(MStrUrl, 1, InStrRev(MStrUrl, "/") - 1)
                        End If

                        ' The last path segment is taken as the list name, so a URL ending
                        ' "/Lists/Tasks" gives "Tasks".
                        LStrListInternal = Mid(MStrUrl, InStrRev(MStrUrl, "/") + 1)

                        ' A failed list check is only logged, and collection still runs for this
                        ' row.
                        If ARKSPSupport.clsInfo.CheckForList(MObjGlobal, MStrUrl, ARKSPSupport.clsInfo.GetListInternalName(MObjGlobal, LStrListInternal, MStrUrl)) = False Then
                            MObjGlobal.Log_Error("Unable to connect to " & MObjGlobal.Quotes(MStrUrl))
                        End If

                    ElseIf LObj_RsCriteria("Scope").value = "All lists in the connected site" Then
                        MI_ConnectionType = 2

                    ElseIf LObj_RsCriteria("Scope").value = "All lists in the connected site and its sub-sites" Then
                        MI_ConnectionType = 3

                    ElseIf LObj_RsCriteria("Scope").value = "All sites in virtual server" Then
                        MI_ConnectionType = 4

                    End If
                End If

                ' Because this overwrites MStrTabName, later criteria rows of the same schedule
                ' see the name without its "(Library only)" or "(Site only)" suffix.
                MStrTabName = Trim(Replace(Replace(MStrTabName, " (Library only)", ""), " (Site only)", ""))

                Lbl_Report.Text = MStrReportName
                Lbl_Tab.Text = MStrTabName

                Dim LObj_Info As Object

                ' The collector is built from the state gathered above, given the status label for
                ' progress text and the tab name, and only then asked for details.
                LObj_Info = ARKSPSupport.clsInfo.GetInstance(True, MStrReportKey, MObjGlobal, LStrDataFile, MI_ConnectionType, LBlnIsPortal, MStrUrl, MStrListType, MIDays)
                LObj_Info.PObj_Status = Me.Lbl_Status

                LObj_Info.SetTabName(MStrTabName)

                LObj_Info.GetDetails()

                LObj_Info = Nothing

NextCriteria:
                LObj_RsCriteria.MoveNext()
            Loop

            LObj_RsCriteria.Close()
            LObj_RsCriteria = Nothing

NextSchedule:
            ' Steps once per schedule row, whether or not its criteria were collected.
            GProgress.PerformStep()

            LObj_RsSchedule.MoveNext()
        Loop

        LObj_RsSchedule.Close()
        LObj_RsSchedule = Nothing

        LObj_GlobalCn.Close()
        LObj_GlobalCn = Nothing

        Exit Sub

ErrHandler:
        ' Logs the form name, method name, last line number, error number and description.
        MObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub
#End Region

#End Region

End Class
