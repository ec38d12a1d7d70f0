' Runs the scheduled task named by LStrTaskName. It reads the task's report rows from tblSchedule
' and, for each row, the matching criteria rows from tblCriteria. For each criteria row it works
' out the report key, a numeric scope in MI_ConnectionType, the export and printer settings and an
' output file name, then creates folders, builds a clsExporter and calls ExportDetails or
' PublishDetails. Most state reaches those calls through form-level fields such as MStrReportKey,
' MStrExportPath and MObjExporter, so those fields must be set for the current row before the
' calls run.
Option Strict Off
Option Explicit On

Imports System.IO
Imports ARKSPSupport

Partial Public Class frmSchedule
	Inherits System.Windows.Forms.Form
#Region "Variables Declaration Section"
#End Region

#Region "Exporting Section"
	Private Sub ExportData()
		Dim RSReportHdr As Object
		Dim RSTab As Object
		Dim RSMain As Object
		Dim FetchDB As Object

		Dim StrUrl As String

		Dim BBurst As Boolean
		Dim BResult As Boolean
		Dim BSuccess As Boolean
		Dim BPrint As Boolean
		Dim BPublish As Boolean

		Dim LStrStartMsg As String
		Dim LStrMessage As String
		Dim LStrFName As String

		Dim LStrScope As String
		Dim LStrCriteria As String
		Dim LStrFilter As String
		Dim LStrObjName As String
		Dim LStrSiteUrl As String
		Dim LStrListTemplate As String
		Dim LStrPubFamily As String

		On Error GoTo ErrHandler

		LStrPubFamily = ""
		LStrSiteUrl = ""

		' BBurst goes into every ExportDetails and PublishDetails call; if it is False afterwards,
		' the criteria loop for the current schedule row stops early.
		BBurst = True

		' The status text is set between SuspendLayout and ResumeLayout so the label is laid out
		' again once.
		SuspendLayout()
		Lbl_Status.Text = "Exporting reports..."
		ResumeLayout()

		' Without the global connection nothing can be read, so the run logs the failure and ends.
		FetchDB = MObjGlobal.OpenConnection((LStrGlobalDb))
		If FetchDB Is Nothing Then
			MObjGlobal.Log_Error("Schedule exited due to error in connection to global database.")
			Exit Sub
		End If

		' Every schedule row for this task is processed in turn by the outer loop.
		RSMain = MObjGlobal.OpenQuery("Select * from tblSchedule where TaskName=" & MObjGlobal.Quotes(LStrTaskName), FetchDB)
		If RSMain Is Nothing Then
			FetchDB.Close()
			FetchDB = Nothing
			MObjGlobal.Log_Error("Schedule exited due to error in retrieving schedule details.")
			Exit Sub
		End If

		Do While Not RSMain.Eof
			LStrScope = ""
			LStrFilter = ""
			LStrCriteria = ""
			LStrSiteUrl = ""
			' The scope number is reset for each schedule row; the criteria rows of one schedule
			' row still share it.
			MI_ConnectionType = 0
			LStrObjName = "None"
12:			MStrRepName = Mid(RSMain("ReportName").Value.ToString, (RSMain("ReportName").Value.ToString.LastIndexOf(" (")) + 3)
			' ReportName is stored as "Tab (Report)". For "Users (Site)", LastIndexOf(" (") is 5,
			' so Mid from position 8 gives "Site)", and this line drops the ")" to leave "Site".
			' The tab name is then Mid(...,1,5), which is "Users".
			MStrRepName = Mid(MStrRepName, 1, Len(MStrRepName) - 1)
13:			MStrReportName = MStrRepName
14:			MStrTabName = Mid(RSMain("ReportName").Value.ToString, 1, (RSMain("ReportName").Value.ToString.LastIndexOf(" (")))
			MStrFileOption = RSMain("FileOption").value.ToString
			MStrPublishURL = RSMain("Publish to").value.ToString
			MStrPublishOption = RSMain("Publish Option").value.ToString
			MStrPublishFormat = RSMain("Publish Type").value.ToString
			MStrFileName = RSMain("File Name").value.ToString

			' Criteria rows are matched on task, report and tab together; each row is one export
			' or publish pass.
			RSTab = MObjGlobal.OpenQuery("Select * from tblCriteria where TaskName=" & MObjGlobal.Quotes(LStrTaskName) & " and ReportName = " & MObjGlobal.Quotes(MStrRepName) & " and TabName = " & MObjGlobal.Quotes(MStrTabName), FetchDB)          '## Open recordset of the details

			' A criteria query that returned Nothing skips the inner loop for this schedule row.
			Do While RSTab IsNot Nothing AndAlso Not RSTab.Eof

				BResult = False
				MBlnPrinted = False
				BSuccess = True
				MStrUrl = RSTab("URL").value.ToString
				StrUrl = MStrUrl
				' Only http or https addresses are kept in MStrUrl, which feeds file names and
				' list lookups. StrUrl, passed to the exporter, falls back to the machine name
				' instead, so a value like "server01/docs" gives MStrUrl "" and StrUrl the local
				' machine name.
				If Not MStrUrl.ToLower.StartsWith("http://") And Not MStrUrl.ToLower.StartsWith("https://") Then
					MStrUrl = ""
				End If
				If Not StrUrl.ToLower.StartsWith("http://") And Not StrUrl.ToLower.StartsWith("https://") Then
					StrUrl = System.Environment.MachineName
				End If
				LStrCriteria = RSTab("Criteria").value.ToString
				LStrFilter = RSTab("Filter").value.ToString
				LStrListTemplate = RSTab("List Template").value.ToString

				' Built-in report names get their key from clsInfo.GetReportKey. Any other name is
				' a custom report whose key comes from tblReportHdr, or "" when no header row
				' exists.
				Select Case MStrReportName
					Case "Single Sign-On", "Portal", "Virtual Server", "Site", "Site/Area", "List"
23:						MStrReportKey = clsInfo.GetReportKey(MStrReportName)
24:						MBIsCustom = False
					Case Else
26:						RSReportHdr = MObjGlobal.OpenQuery("Select * from tblReportHdr where ReportName=" & MObjGlobal.Quotes(MStrReportName), FetchDB)
27:						If Not RSReportHdr.Eof Then
							MStrReportKey = RSReportHdr("SrcReportKey").value.ToString
						Else
							MStrReportKey = ""
						End If
						MBIsCustom = True
						RSReportHdr.Close()
						RSReportHdr = Nothing
				End Select

39:				If MStrReportKey = "VIRTUALSERVER" Then
40:					LStrScope = RSTab("Scope").value.ToString
41:					If LStrScope = "All virtual servers" Then
42:						MI_ConnectionType = 1
					Else
46:						MI_ConnectionType = 0
47:
					End If
48:
				End If

				' Site scope maps to 3 for the connected site only, 2 for the site with its
				' sub-sites, and 1 for the whole virtual server. An unrecognised scope keeps the
				' value already set for this schedule row.
				If MStrReportKey = "SITE" Then
					LStrScope = RSTab("Scope").value.ToString
					If LStrScope = "Connected site only" Then
						MI_ConnectionType = 3
					ElseIf LStrScope = "Connected site and its sub-sites" Then
						MI_ConnectionType = 2
					ElseIf LStrScope = "All sites in virtual server" Then
						MI_ConnectionType = 1
					End If
				End If

				' For a single list, the internal list name is resolved from MStrUrl, which is
				' empty when the criteria URL was not http or https.
				If MStrReportKey = "LIST" Then
					LStrScope = RSTab("Scope").value.ToString
					If LStrScope = "Connected list only" Then
						MI_ConnectionType = 1
						MStrListName = clsInfo.GetInternalListNameFromUrl(MObjGlobal, MStrUrl)
					ElseIf LStrScope = "All lists in the connected site" Then
						MI_ConnectionType = 2
					ElseIf LStrScope = "All lists in the connected site and its sub-sites" Then
						MI_ConnectionType = 3
					ElseIf LStrScope = "All sites in virtual server" Then
						MI_ConnectionType = 4
					End If
				End If

49:				MBExport = False
50:				MBPrint = False
52:				MStrExportType = ""
53:				MStrPrinterName = ""
51:				MStrExportPath = System.Windows.Forms.Application.StartupPath & "\Export"

				'------------------------------------------------------------------
				'   Check if the task is to export the spreadsheet or not
				'   by checking if there is a export path specified
				'------------------------------------------------------------------

59:				If RSMain("ExportPath").Value.ToString <> "" Then
					' A non-empty ExportPath turns exporting on and replaces the default Export
					' folder under the application's startup path.
					MStrExportPath = Trim(RSMain("ExportPath").Value.ToString)
					MStrExportType = Trim(RSMain("ExportType").Value.ToString)
60:					LStrMessage = "Export as: " & MStrExportType & vbCrLf & vbCrLf & "Path: " & MStrExportPath

					MBExport = True
61:
				Else
62:					LStrMessage = ""
					MBExport = False
63:
				End If

				' A printer name turns printing on; an empty one turns it off for this criteria
				' row.
				If RSMain("PrinterName").Value.ToString <> "" Then
					MStrPrinterName = RSMain("PrinterName").value.ToString
					MBPrint = True
				Else
					MStrPrinterName = ""
					MBPrint = False
				End If

70:				If MStrFileOption = "SINGLE FILE" Or MStrReportKey = "PORTAL" Or MStrReportKey = "SSO" Then
					' Single-file, PORTAL and SSO outputs are named "Tab - Report". Both tab
					' suffixes are removed and "/" becomes "_", so tab "Users (Site only)" with
					' report "Site/Area" gives "Users - Site_Area". If no naming pattern below
					' matches, LStrFName keeps its earlier value.
					LStrFName = Trim(Replace(Replace(MStrTabName, " (Library only)", ""), " (Site only)", "")) & " - " & IIf(InStr(MStrReportName, "/") > 0, Replace(MStrReportName, "/", "_"), MStrReportName)
72:
				ElseIf MStrFileName = "Report Category - Report Name - URL" Then
					LStrFName = IIf(InStr(MStrReportName, "/") > 0, Replace(MStrReportName, "/", "_"), MStrReportName) & " - " & Trim(Replace(Replace(MStrTabName, " (Library only)", ""), " (Site only)", "")) & IIf(MStrUrl <> "", Replace(Replace(Replace(" - " & MStrUrl, "://", "_"), "/", "_"), ":", "_"), "")
				ElseIf MStrFileName = "Report Category - URL - Report Name" Then
					LStrFName = IIf(InStr(MStrReportName, "/") > 0, Replace(MStrReportName, "/", "_"), MStrReportName) & IIf(MStrUrl <> "", Replace(Replace(Replace(" - " & MStrUrl, "://", "_"), "/", "_"), ":", "_"), "") & " - " & Trim(Replace(Replace(MStrTabName, " (Library only)", ""), " (Site only)", ""))
				ElseIf MStrFileName = "Report Name - URL - Report Category" Then
					' This pattern joins the URL to the report name with "_" rather than " - ".
					LStrFName = Trim(Replace(Replace(MStrTabName, " (Library only)", ""), " (Site only)", "")) & IIf(MStrUrl <> "", "_" & Replace(Replace(Replace(MStrUrl, "://", "_"), "/", "_"), ":", "_"), "") & " - " & IIf(InStr(MStrReportName, "/") > 0, Replace(MStrReportName, "/", "_"), MStrReportName)
				ElseIf MStrFileName = "Report Name - Report Category - URL" Then
					LStrFName = Trim(Replace(Replace(MStrTabName, " (Library only)", ""), " (Site only)", "")) & " - " & IIf(InStr(MStrReportName, "/") > 0, Replace(MStrReportName, "/", "_"), MStrReportName) & IIf(MStrUrl <> "", Replace(Replace(Replace(" - " & MStrUrl, "://", "_"), "/", "_"), ":", "_"), "")
				ElseIf MStrFileName = "URL - Report Category - Report Name" Then
					LStrFName = IIf(MStrUrl <> "", Replace(Replace(Replace(MStrUrl & " - ", "://", "_"), "/", "_"), ":", "_"), "") & IIf(InStr(MStrReportName, "/") > 0, Replace(MStrReportName, "/", "_"), MStrReportName) & " - " & Trim(Replace(Replace(MStrTabName, " (Library only)", ""), " (Site only)", ""))
				ElseIf MStrFileName = "URL - Report Name - Report Category" Then
					LStrFName = IIf(MStrUrl <> "", Replace(Replace(Replace(MStrUrl & " - ", "://", "_"), "/", "_"), ":", "_"), "") & Trim(Replace(Replace(MStrTabName, " (Library only)", ""), " (Site only)", "")) & " - " & IIf(InStr(MStrReportName, "/") > 0, Replace(MStrReportName, "/", "_"), MStrReportName)
				End If

73:				If (MBPrint = True) Or (MBExport = True) Or (MStrPublishURL <> "") Then
					' Export output is nested as ExportPath\TaskName\StartTime, and each level is
					' created if it is missing. For example, "D:\Out\" becomes
					' "D:\Out\<task>\<start time>", and the trailing backslash is not doubled.
					If MBExport = True Then
74:						If Not Directory.Exists(MStrExportPath) Then
							Directory.CreateDirectory(MStrExportPath)
						End If

75:						MStrExportPath = IIf(MStrExportPath.EndsWith("\"), MStrExportPath & LStrTaskName, MStrExportPath & "\" & LStrTaskName)

76:						If Not Directory.Exists(MStrExportPath) Then
							Directory.CreateDirectory(MStrExportPath)
						End If


						'------------------------------------------------------------------
						'   Create Export files
						'------------------------------------------------------------------

77:						MStrExportPath = MStrExportPath & "\" & LStrStartTime

78:						If Not Directory.Exists(MStrExportPath) Then
							Directory.CreateDirectory(MStrExportPath)
						End If

					End If

					' Publishing always writes through LStrPublishFolder, whatever the target URL.
					If MStrPublishURL <> "" Then
						If Not Directory.Exists(LStrPublishFolder) Then
							Directory.CreateDirectory(LStrPublishFolder)
						End If
					End If

					If MBPrint = True Or MBExport = True Then
						'------------------------------------------------------------------
						'   Export for each report details
						'------------------------------------------------------------------

						If MBExport = True Then
							' HTML export opens the exporter first. For single-file site or list
							' reports, and for virtual-server reports with connection type 0, it
							' calls CreateHTMLLinksInFile before ExportDetails writes the details.
							If MStrExportType = "HTML" Then


80:								MObjExporter = New ARKSPExporter.clsExporter(MCStrAppFullName, LCStrAppVersion, LStrDataDir & "\PRTErrorLog.txt", StrUrl, MStrReportName, MStrExportPath, LStrFName, "HTML", vsFlexgrd, GBlnFullVersion, Trim(Replace(Replace(MStrTabName, " (Library only)", ""), " (Site only)", "")), "")

81:								MObjExporter.OpenExport(LStrTaskName)


82:								If MStrFileOption = "SINGLE FILE" Then
83:									If MStrReportKey = "SITE" Or MStrReportKey = "Site" Or MStrReportKey = "Site/Area" Or MStrReportKey = "List" Or MStrReportKey = "LIST" Then
84:										CreateHTMLLinksInFile()
									ElseIf MStrReportKey = "VIRTUALSERVER" Or MStrReportKey = "Virtual Server" Then
										If (MI_ConnectionType = 0) Then
											CreateHTMLLinksInFile()
85:
										End If
									End If
86:
								End If

87:								ExportDetails(FetchDB, RSReportHdr, StrUrl, LStrCriteria, LStrFilter, LStrObjName, LStrScope, LStrSiteUrl, BPrint, BPublish, RSTab, LStrStartMsg, LStrMessage, MStrExportPath, LStrFName, BBurst, BResult, BSuccess, MStrExportType, MStrPublishFormat, LStrListTemplate)

							Else
								' Other export types open an exporter with MStrExportType and skip
								' the link step.
								If MBExport = True Then

									MObjExporter = New ARKSPExporter.clsExporter(MCStrAppFullName, LCStrAppVersion, LStrDataDir & "\PRTErrorLog.txt", StrUrl, MStrReportName, MStrExportPath, LStrFName, MStrExportType, vsFlexgrd, GBlnFullVersion, Trim(Replace(Replace(MStrTabName, " (Library only)", ""), " (Site only)", "")), "")

									MObjExporter.OpenExport(LStrTaskName)

								End If

								ExportDetails(FetchDB, RSReportHdr, StrUrl, LStrCriteria, LStrFilter, LStrObjName, LStrScope, LStrSiteUrl, BPrint, BPublish, RSTab, LStrStartMsg, LStrMessage, MStrExportPath, LStrFName, BBurst, BResult, BSuccess, MStrExportType, MStrPublishFormat, LStrListTemplate)

							End If
						End If
					End If

					' When printing without publishing, the exporter is not rebuilt here unless
					' the publish format is HTML, but PublishDetails is still called with "HTML".
					If (MBPrint = True) Or Not (MStrPublishURL = "") Then

						'------------------------------------------------------------------
						'   Export the spreadsheet for each report
						'------------------------------------------------------------------

						If MStrPublishURL = "" Or MStrPublishFormat = "HTML" Then
							' The HTML publish path repeats the export link logic, writing to the
							' publish folder.
							If MStrPublishFormat = "HTML" Then
								MObjExporter = New ARKSPExporter.clsExporter(MCStrAppFullName, LCStrAppVersion, LStrDataDir & "\PRTErrorLog.txt", StrUrl, MStrReportName, LStrPublishFolder, LStrFName, "HTML", vsFlexgrd, GBlnFullVersion, Trim(Replace(Replace(MStrTabName, " (Library only)", ""), " (Site only)", "")), "")

								MObjExporter.OpenExport(LStrTaskName)

								If MStrFileOption = "SINGLE FILE" Then
									If MStrReportKey = "SITE" Or MStrReportKey = "Site" Or MStrReportKey = "Site/Area" Or MStrReportKey = "List" Or MStrReportKey = "LIST" Then
										CreateHTMLLinksInFile()
									ElseIf MStrReportKey = "VIRTUALSERVER" Or MStrReportKey = "Virtual Server" Then
										If (MI_ConnectionType = 0) Then
											CreateHTMLLinksInFile()
										End If
									End If
								End If
							End If

							PublishDetails(FetchDB, RSReportHdr, StrUrl, LStrCriteria, LStrFilter, LStrObjName, LStrScope, LStrSiteUrl, BPrint, BPublish, RSTab, LStrStartMsg, LStrMessage, LStrPublishFolder, LStrFName, BBurst, BResult, BSuccess, "HTML", LStrListTemplate)

						Else
							' Non-HTML publishing opens an exporter in MStrPublishFormat on the
							' publish folder.
							If MStrPublishURL <> "" Then

								MObjExporter = New ARKSPExporter.clsExporter(MCStrAppFullName, LCStrAppVersion, LStrDataDir & "\PRTErrorLog.txt", StrUrl, MStrReportName, LStrPublishFolder, LStrFName, MStrPublishFormat, vsFlexgrd, GBlnFullVersion, Trim(Replace(Replace(MStrTabName, " (Library only)", ""), " (Site only)", "")), "")

								MObjExporter.OpenExport(LStrTaskName)

							End If

							PublishDetails(FetchDB, RSReportHdr, StrUrl, LStrCriteria, LStrFilter, LStrObjName, LStrScope, LStrSiteUrl, BPrint, BPublish, RSTab, LStrStartMsg, LStrMessage, LStrPublishFolder, LStrFName, BBurst, BResult, BSuccess, MStrPublishFormat, LStrListTemplate)
						End If
					End If
				End If

				' Stopping here skips the remaining criteria rows of this schedule row.
				If Not BBurst Then
					Exit Do
				End If

				RSTab.MoveNext()
			Loop

			' The criteria recordset is closed only when the loop ended with BBurst still True.
			If BBurst AndAlso RSTab IsNot Nothing Then
				RSTab.Close()
				RSTab = Nothing
			End If

			' BBurst is set back to True so the next schedule row starts with the inner loop
			' enabled.
			BBurst = True
			RSMain.MoveNext()
		Loop

		' Recordsets and the connection are released only after every schedule row has been
		' handled.
		RSMain.Close()
		RSMain = Nothing
		FetchDB.Close()
		FetchDB = Nothing
		Exit Sub

ErrHandler:

		' The log entry carries the form name, method name, error details and the current URL.
		' Resume Next then continues at the statement after the one that failed, so one failing
		' step does not end the whole run.
		MObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod().Name, CStr(Err.Erl), CStr(Err.Number), Err.Description, MStrUrl)
		Resume Next
	End Sub

#End Region

End Class
