' Exports and publishes report details that are driven by rows of tblCriteria for the current
' task, report and tab, and writes those rows' URLs as tabs in the exporter. In single-file mode,
' ExportDetails and PublishDetails walk every criteria row, turn each row's Scope text into a
' numeric MI_ConnectionType, and then hand off to ExportBasedOnFileOption or
' PublishBasedOnFileOption. Otherwise they make one hand-off with the values the caller passed in.
' Both methods share form-level state: MStrUrl, MI_ConnectionType, MStrListName, MObjExporter and
' the publish settings. Callers read the ByRef flags blnProceed, blnPublished and
' blnWriteToDatabase afterwards.
Imports ARKSPSupport.clsInfo

Imports ARKSPSupport
Imports JalreNo
Imports Microsoft.SharePoint
Imports System.IO
Imports System.DateTime
Imports System.Security
Imports System.Security.Permissions
Imports System.Security.Principal

Partial Public Class frmSchedule
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

    Private Sub CreateHTMLLinksInFile()
        Dim LObjCn As Object
        Dim LObjRs As Object

        ' The tab list is opened before the connection is tried, so CloseTabs still runs and
        ' balances it when the connection or the query returns Nothing.
        MObjExporter.OpenTabs()
        LObjCn = MObjGlobal.OpenConnection(LStrGlobalDb)
        If Not LObjCn Is Nothing Then
            LObjRs = MObjGlobal.OpenQuery("Select * from tblCriteria where TaskName=" & MObjGlobal.Quotes(LStrTaskName) & " and ReportName = " & MObjGlobal.Quotes(MStrRepName) & " and TabName = " & MObjGlobal.Quotes(MStrTabName), LObjCn)
            If Not LObjRs Is Nothing Then
                ' Each criteria row adds its URL text as one tab, in recordset order, with no
                ' filtering or de-duplication.
                Do While Not LObjRs.Eof
                    MObjExporter.AddTabs(LObjRs.Fields("URL").Value.ToString)
                    LObjRs.MoveNext()
                Loop
                LObjRs.Close()
                LObjRs = Nothing
            End If
            LObjCn.Close()
            LObjCn = Nothing
        End If
        MObjExporter.CloseTabs()
    End Sub

    Private Sub ExportDetails(ByVal LObjCn As Object, ByVal objRs As Object, ByVal StrURL As String, ByVal LStrCriteria As String, ByVal LStrGroupBy As String, ByVal LStrDispCriteria As String, ByVal LStrScope As String, ByVal strApplicable As String, ByVal blnIsArea As Boolean, ByVal blnIsLibrary As Boolean, ByVal LObjRsCriteria As Object, ByVal LStrQuery As String, ByVal ExportSettings As String, ByVal ExportFullPath As String, ByVal ReportName As String, ByRef blnProceed As Boolean, ByRef blnPublished As Boolean, ByRef blnWriteToDatabase As Boolean, ByVal Format As String, ByVal PublishFormat As String, ByVal strListType As String)
        On Error GoTo ErrHandler
        Dim blnExportPerformance As Boolean = True 'setting variable to true by default to execute export
        Dim LObjRs As Object
        ' objRs is cleared at the start so the error handler's Nothing test only closes a
        ' recordset that this method opened.
        objRs = Nothing

        ' ExportFullPath is replaced by whatever IsURLExist returns, and every later export call
        ' uses that returned path.
        ExportFullPath = IsURLExist(ExportFullPath, "For ExportFullPath")

80:
        If MStrFileOption = "SINGLE FILE" Then

            ' The outer recordset lists every criteria row for the tab, and each pass re-queries
            ' to get that row's full settings.
            LObjRs = MObjGlobal.OpenQuery("Select * from tblCriteria where TaskName=" & MObjGlobal.Quotes(LStrTaskName) & " and ReportName = " & MObjGlobal.Quotes(MStrRepName) & " and TabName = " & MObjGlobal.Quotes(MStrTabName), LObjCn)
            Do While Not LObjRs.Eof
82:
                MStrUrl = LObjRs.Fields("URL").value.ToString
                If MStrUrl.StartsWith("http://") = False And MStrUrl.StartsWith("https://") = False Then
                    MStrUrl = ""
                End If

85:
                ' The scope, filter and criteria are reset on every pass so that no value from the
                ' previous row leaks into a row whose lookup finds nothing.
                LStrScope = ""
84:
                LStrGroupBy = ""
83:
                LStrCriteria = ""
86:
                LStrDispCriteria = "None"
87:
                MI_ConnectionType = 0 'local file
                If MStrUrl <> "" Then
                    ' When more than one row matches, only the first returned row is used.
                    objRs = MObjGlobal.OpenQuery("Select * from TblCriteria where TaskName = " & MObjGlobal.Quotes(LStrTaskName) & " and ReportName = " & MObjGlobal.Quotes(MStrRepName) & " and TabName = " & MObjGlobal.Quotes(MStrTabName) & " and URL = " & MObjGlobal.Quotes(MStrUrl), LObjCn)
                Else
                    objRs = MObjGlobal.OpenQuery("Select * from TblCriteria where TaskName = " & MObjGlobal.Quotes(LStrTaskName) & " and ReportName = " & MObjGlobal.Quotes(MStrRepName) & " and TabName = " & MObjGlobal.Quotes(MStrTabName), LObjCn)
                End If

                If Not objRs.Eof Then
                    LStrGroupBy = objRs.Fields("Filter").value.ToString
                    LStrCriteria = objRs.Fields("Criteria").value.ToString

                    ' Scope text is mapped to MI_ConnectionType per report kind. For example, a
                    ' SITE report with "Connected site and its sub-sites" gets 2. For SITE and
                    ' LIST, any text that matches none of the branches leaves the type at 0 from
                    ' the reset above.
                    If MStrReportKey = "VIRTUALSERVER" Then
                        LStrScope = objRs.Fields("Scope").value.ToString

                        If LStrScope = "All virtual servers" Then
                            MI_ConnectionType = 1 'connected VS only
                        Else
                            MI_ConnectionType = 0
                        End If
                    ElseIf MStrReportKey = "SITE" Then
                        LStrScope = objRs.Fields("Scope").value.ToString

                        If LStrScope = "Connected site only" Then
                            MI_ConnectionType = 3
                        ElseIf LStrScope = "Connected site and its sub-sites" Then
                            MI_ConnectionType = 2
                        ElseIf LStrScope = "All sites in virtual server" Then
                            MI_ConnectionType = 1
                        End If


                    ElseIf MStrReportKey = "LIST" Then

                        LStrScope = objRs.Fields("Scope").value.ToString

                        If LStrScope = "Connected list only" Then
                            ' Only this export path resolves the internal list name from the row's
                            ' URL, and it does so before the type is set to 1.
                            MStrListName = ARKSPSupport.clsInfo.GetInternalListNameFromUrl(MObjGlobal, MStrUrl)
                            MI_ConnectionType = 1
                        ElseIf LStrScope = "All lists in the connected site" Then
                            MI_ConnectionType = 2

                        ElseIf LStrScope = "All lists in the connected site and its sub-sites" Then
                            MI_ConnectionType = 3

                        ElseIf LStrScope = "All sites in virtual server" Then
                            MI_ConnectionType = 4


                        End If


                    End If

                    ' The output file name is ReportName joined to MStrExportType with a dot. For
                    ' example, "Sites" and "xls" give "Sites.xls".
                    ExportBasedOnFileOption(LStrGroupBy, LStrDispCriteria, LStrCriteria, LStrQuery, blnIsArea, blnIsLibrary, strApplicable, ExportFullPath, MStrExportPath, LObjRsCriteria, ExportSettings, MStrPrinterName, LStrScope, LObjCn, ReportName & "." & MStrExportType, MStrPublishURL, MStrPublishOption, ReportName, blnPublished, blnWriteToDatabase, Format, PublishFormat, strListType)
                    ' Clearing the flag records that at least one row produced an export, so the
                    ' fallback after the loop is skipped.
                    blnExportPerformance = False
                    objRs.close()
                    objRs = Nothing
                End If

                LObjRs.MoveNext()
            Loop
            LObjRs.Close()
            LObjRs = Nothing
            ' The fallback runs when no outer row yielded a matching lookup, for example when
            ' there are no rows at all. If the loop ran, it exports with the reset values: empty
            ' scope, filter and criteria, "None" display criteria and type 0. If the loop did not
            ' run, it uses the parameter values as passed.
            If blnExportPerformance = True Then 'When only 1 Tab exists with blank URL.
                ExportBasedOnFileOption(LStrGroupBy, LStrDispCriteria, LStrCriteria, LStrQuery, blnIsArea, blnIsLibrary, strApplicable, ExportFullPath, MStrExportPath, LObjRsCriteria, ExportSettings, MStrPrinterName, LStrScope, LObjCn, ReportName & "." & MStrExportType, MStrPublishURL, MStrPublishOption, ReportName, blnPublished, blnWriteToDatabase, Format, PublishFormat, strListType)
                blnExportPerformance = False
            End If
            ' The exporter is finished and released only when MBExport is set. Later use of
            ' MObjExporter needs a new instance.
            If MBExport Then
                MObjExporter.CloseExport()
                MObjExporter = Nothing
            End If
            ' blnProceed is cleared only on the single-file path and only when no error occurs.
            ' The caller reads it after the method returns.
            blnProceed = False
        Else
            'One file per report or tab
13:
            ' In per-report or per-tab mode, the export runs once with the caller's arguments, and
            ' MI_ConnectionType is left as it already was.
            ExportBasedOnFileOption(LStrGroupBy, LStrDispCriteria, LStrCriteria, LStrQuery, blnIsArea, blnIsLibrary, strApplicable, ExportFullPath, MStrExportPath, LObjRsCriteria, ExportSettings, MStrPrinterName, LStrScope, LObjCn, ReportName & "." & MStrExportType, MStrPublishURL, MStrPublishOption, ReportName, blnPublished, blnWriteToDatabase, Format, PublishFormat, strListType)
            If MBExport Then
                MObjExporter.CloseExport()
                MObjExporter = Nothing
            End If
        End If
        Exit Sub
ErrHandler:
        ' Err.Erl gives the most recent numeric line label reached, so the log shows which step
        ' failed. Execution then leaves the method without rethrowing.
        MObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        If Not objRs Is Nothing Then objRs.close()
        If Not LObjRs Is Nothing Then LObjRs.Close()
        ' The exporter is only closed when it still exists, because the normal path may already
        ' have closed it and set it to Nothing.
        If MBExport AndAlso Not MObjExporter Is Nothing Then
            MObjExporter.CloseExport()
            MObjExporter = Nothing
        End If
    End Sub

    Private Sub PublishDetails(ByVal LObjCn As Object, ByVal objRs As Object, ByVal StrURL As String, ByVal LStrCriteria As String, ByVal LStrGroupBy As String, ByVal LStrDispCriteria As String, ByVal LStrScope As String, ByVal strApplicable As String, ByVal blnIsArea As Boolean, ByVal blnIsLibrary As Boolean, ByVal LObjRsCriteria As Object, ByVal LStrQuery As String, ByVal ExportSettings As String, ByVal ExportFullPath As String, ByVal ReportName As String, ByRef blnProceed As Boolean, ByRef blnPublished As Boolean, ByRef blnWriteToDatabase As Boolean, ByVal Format As String, ByVal strListType As String)
        On Error GoTo ErrHandler
        Dim LObjRs As Object
        objRs = Nothing

80:
        If MStrFileOption = "SINGLE FILE" Then

            ' The loop below follows the same per-row lookup and scope mapping as ExportDetails.
            ' Here the file name uses Format rather than MStrExportType, and "Connected list only"
            ' only sets the type, without resolving a list name.
            LObjRs = MObjGlobal.OpenQuery("Select * from tblCriteria where TaskName=" & MObjGlobal.Quotes(LStrTaskName) & " and ReportName = " & MObjGlobal.Quotes(MStrRepName) & " and TabName = " & MObjGlobal.Quotes(MStrTabName), LObjCn)
            Do While Not LObjRs.Eof
82:
                MStrUrl = LObjRs.Fields("URL").value.ToString
                If MStrUrl.StartsWith("http://") = False And MStrUrl.StartsWith("https://") = False Then
                    MStrUrl = ""
                End If

85:
                LStrScope = ""
84:
                LStrGroupBy = ""
83:
                LStrCriteria = ""
86:
                LStrDispCriteria = "None"
87:
                MI_ConnectionType = 0 'local file
                If MStrUrl <> "" Then
                    objRs = MObjGlobal.OpenQuery("Select * from TblCriteria where TaskName = " & MObjGlobal.Quotes(LStrTaskName) & " and ReportName = " & MObjGlobal.Quotes(MStrRepName) & " and TabName = " & MObjGlobal.Quotes(MStrTabName) & " and URL = " & MObjGlobal.Quotes(MStrUrl), LObjCn)
                Else
                    objRs = MObjGlobal.OpenQuery("Select * from TblCriteria where TaskName = " & MObjGlobal.Quotes(LStrTaskName) & " and ReportName = " & MObjGlobal.Quotes(MStrRepName) & " and TabName = " & MObjGlobal.Quotes(MStrTabName), LObjCn)
                End If


                ' When no row matches, nothing is published for this row and no fallback publish
                ' follows the loop.
                If Not objRs.Eof Then
                    LStrGroupBy = objRs.Fields("Filter").value.ToString
                    LStrCriteria = objRs.Fields("Criteria").value.ToString

                    If MStrReportKey = "VIRTUALSERVER" Then
                        LStrScope = objRs.Fields("Scope").value.ToString
                        If objRs.Fields("Scope").value.ToString = "All virtual servers" Then
                            'Connect  Virtual Server
                            MI_ConnectionType = 1 'connected VS only
                        Else
                            MI_ConnectionType = 0
                        End If
                    ElseIf MStrReportKey = "SITE" Then
                        LStrScope = objRs.Fields("Scope").value.ToString
                        If objRs.Fields("Scope").value.ToString = "Connected site only" Then
                            MI_ConnectionType = 3

                        ElseIf objRs.Fields("Scope").value.ToString = "Connected site and its sub-sites" Then
                            MI_ConnectionType = 2
                        ElseIf objRs.Fields("Scope").value.ToString = "All sites in virtual server" Then
                            MI_ConnectionType = 1
                        End If
                    ElseIf MStrReportKey = "LIST" Then
                        LStrScope = objRs.Fields("Scope").value.ToString
                        If objRs.Fields("Scope").value.ToString = "Connected list only" Then
                            MI_ConnectionType = 1

                        ElseIf objRs.Fields("Scope").value.ToString = "All lists in the connected site" Then
                            MI_ConnectionType = 2
                        ElseIf objRs.Fields("Scope").value.ToString = "All lists in the connected site and its sub-sites" Then
                            MI_ConnectionType = 3

                        ElseIf objRs.Fields("Scope").value.ToString = "All sites in virtual server" Then
                            MI_ConnectionType = 4


                        End If
                    End If
88:
                    ' PublishBasedOnFileOption receives blnPublished ByRef, so it can mark the
                    ' file as uploaded and skip the upload after the loop.
                    PublishBasedOnFileOption(LStrGroupBy, LStrDispCriteria, LStrCriteria, LStrQuery, blnIsArea, blnIsLibrary, strApplicable, ExportFullPath, MStrExportPath, LObjRsCriteria, ExportSettings, MStrPrinterName, LStrScope, LObjCn, ReportName & "." & Format, MStrPublishURL, MStrPublishOption, ReportName, blnPublished, blnWriteToDatabase, Format, strListType)
                    objRs.close()
                    objRs = Nothing
                End If

                LObjRs.MoveNext()
            Loop


            LObjRs.Close()
            LObjRs = Nothing

89:
            ' If no per-row call uploaded the file, the combined file at ExportFullPath is
            ' uploaded once, as ReportName plus "." plus Format, to MStrPublishURL using
            ' MStrPublishOption.
            If blnPublished = False Then
                UploadFile(MObjGlobal, ExportFullPath, ReportName & "." & Format, MStrPublishURL, MStrPublishOption)
                blnPublished = True
            End If
            ' With a publish URL set, the local staging folder and all its contents are deleted
            ' after the upload, so any later step that needs those files must run earlier.
            If MStrPublishURL <> "" Then
                If IO.Directory.Exists(LStrPublishFolder) Then
                    Call IO.Directory.Delete(LStrPublishFolder, True)
                End If
            End If
            blnProceed = False
        Else
            'One file per report or tab
            PublishBasedOnFileOption(LStrGroupBy, LStrDispCriteria, LStrCriteria, LStrQuery, blnIsArea, blnIsLibrary, strApplicable, ExportFullPath, MStrExportPath, LObjRsCriteria, ExportSettings, MStrPrinterName, LStrScope, LObjCn, ReportName & "." & Format, MStrPublishURL, MStrPublishOption, ReportName, blnPublished, blnWriteToDatabase, Format, strListType)
            ' In this mode the upload is left entirely to PublishBasedOnFileOption, and only the
            ' staging folder is cleaned up here.
            If MStrPublishURL <> "" Then
                If IO.Directory.Exists(LStrPublishFolder) Then
                    Call IO.Directory.Delete(LStrPublishFolder, True)
                End If
            End If

        End If
        Exit Sub
ErrHandler:
        ' Unlike the export handler, this one does not close an exporter or delete the staging
        ' folder, so a failure partway through leaves the folder on disk.
        MObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        If Not objRs Is Nothing Then objRs.close()
        If Not LObjRs Is Nothing Then LObjRs.Close()
    End Sub

End Class
