' Collects how one report row of the task form's export grid is delivered: exported to a folder,
' published to a SharePoint location, printed, or any mix of these. Load reads the current row of
' MObjFrmTask.GrdExport and the shared GTaskInfo object to restore the checkboxes and option
' buttons. The three CheckedChanged handlers and EnableFileSettingsControls keep the dependent
' controls enabled in step with those checkboxes. cmdOk_Click validates the input, writes the
' choices back to GTaskInfo and copies them as text into both GrdExport and grdTempExport. Apply
' To lets the same settings be copied to other rows, matched by report name.
Imports Pelvera.Application.Logging
Imports Pelvera.SharePoint.Browsing
Imports ARKSPExporter

Public Class frmDeliveryOptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Owning task form. It must be assigned before the form is shown, because Load, Apply To and
    ''' OK all read or write its GrdExport and grdTempExport grids at GrdExport.Row.
    ''' </summary>
    Public MObjFrmTask As frmTask

    ''' <summary>
    ''' Validates the input, stores the choices in GTaskInfo, and writes them into the current grid
    ''' row and into every row named in lstTempRepURL, then closes with OK. Any runtime error jumps
    ''' to LineError and is logged through GObjGlobal. DialogResult is then left unset, so the
    ''' dialog does not return OK.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        On Error GoTo LineError
        Dim strPath As String
        Dim blnExport As Boolean
        Dim blnPrint As Boolean
        Dim blnPublish As Boolean
        Dim inti As Integer
        Dim lngRow As Integer

        ' Path and URL are trimmed only for validation; GTaskInfo later receives the untrimmed
        ' text box contents.
        strPath = Trim(txtExportPath.Text)
        blnExport = chkExport.Checked
        blnPrint = chkPrint.Checked
        blnPublish = chkPublish.Checked

        ' Path checks apply only when export is on, so a publish-only or print-only delivery is
        ' accepted whatever the path box holds.
        If blnExport = True Then
            If strPath = "" Then
                MessageBox.Show("Export path cannot be empty.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                txtExportPath.Focus()
                Exit Sub
            ElseIf Not (IO.Directory.Exists(strPath)) Then
                ' The missing path itself is used as the message box caption.
                MessageBox.Show("The specified export path does not exist. Enter a valid path or click '...' button to select a destination folder.", strPath, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
        End If

        Dim PublishURL As String = Trim(txtPublishURL.Text)

        ' Only emptiness is checked; the URL's form is not validated here.
        If blnPublish = True Then
            If PublishURL = "" Then
                MessageBox.Show("Publish URL cannot be empty.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                txtPublishURL.Focus()
                Exit Sub
            End If
        End If

        Dim strDeliveryOptions As String = ""

        ' Export path and format are stored even when export is unchecked. Whether export is on is
        ' carried only by grid column 1 being blank or filled, and Load reads that back.
        GTaskInfo.GStrExportPath = txtExportPath.Text
        'Export file settings
        If optHTML.Checked Then
            ' If none of the four format buttons is checked, GStrExportFormat keeps its previous
            ' value.
            GTaskInfo.GStrExportFormat = "HTML"
        ElseIf optMDB.Checked Then
            GTaskInfo.GStrExportFormat = "MDB"
        ElseIf optXML.Checked Then
            GTaskInfo.GStrExportFormat = "XML"
        ElseIf optCSV.Checked Then
            GTaskInfo.GStrExportFormat = "CSV"
        End If

        ' Single file clears the name mask. Separate file saves the mask text from cmbFileNames,
        ' which Load selects again later.
        If optSingle.Checked = True Then
            GTaskInfo.GStrFileOption = "SINGLE FILE"
            GTaskInfo.GStrFileName = ""
        ElseIf optSeperate.Checked = True Then
            GTaskInfo.GStrFileOption = "SEPARATE FILE"
            GTaskInfo.GStrFileName = cmbFileNames.Text
        End If

        ' With publish off, all three publish fields are cleared, so the publish columns end up
        ' blank and Load leaves chkPublish unchecked next time.
        If blnPublish = True Then
            GTaskInfo.GStrPublishURL = txtPublishURL.Text
            'Publish file settings
            If optCreatenewversion.Checked Then
                GTaskInfo.GStrPublishOption = "Create a new version"
            ElseIf optDontoverwrite.Checked Then
                GTaskInfo.GStrPublishOption = "Don't Overwrite"
            ElseIf optOverwrite.Checked Then
                GTaskInfo.GStrPublishOption = "Overwrite"
            Else
                ' Empty publish option when none of the three overwrite buttons is checked.
                GTaskInfo.GStrPublishOption = ""
            End If

            If optHTMLPublish.Checked Then
                GTaskInfo.GStrPublishFormat = "HTML"
            ElseIf optMDBPublish.Checked Then
                GTaskInfo.GStrPublishFormat = "MDB"
            ElseIf optXMLPublish.Checked Then
                GTaskInfo.GStrPublishFormat = "XML"
            ElseIf optCSVPublish.Checked Then
                GTaskInfo.GStrPublishFormat = "CSV"
            End If
        Else
            GTaskInfo.GStrPublishOption = ""
            GTaskInfo.GStrPublishURL = ""
            GTaskInfo.GStrPublishFormat = ""
        End If

        ' An empty GStrPrintSettings is what marks print as off in grid column 4.
        If blnPrint = True Then
            GTaskInfo.GStrPrintSettings = cmbPrinter.Text
        Else
            GTaskInfo.GStrPrintSettings = ""
        End If

        ' For example, CSV with path C:\Reports gives "Export as: CSV", a blank line, then "Path:
        ' C:\Reports".
        strDeliveryOptions = "Export as: " & GTaskInfo.GStrExportFormat & vbCrLf & vbCrLf & "Path: " & GTaskInfo.GStrExportPath


        ' GrdExport columns written: 1 export text (blank when export is off), 2 publish summary,
        ' 3 publish option, 4 printer, 7 file option, 8 file name, 9 publish format.
        MObjFrmTask.GrdExport.set_TextMatrix(MObjFrmTask.GrdExport.Row, 1, IIf(blnExport, strDeliveryOptions, ""))
        ' Column 2 is filled only when a URL is stored, which after the clearing above means only
        ' when publish is on.
        If GTaskInfo.GStrPublishURL <> "" Then
            MObjFrmTask.GrdExport.set_TextMatrix(MObjFrmTask.GrdExport.Row, 2, "Publish as: " & GTaskInfo.GStrPublishFormat & vbCrLf & vbCrLf & "URL: " & GTaskInfo.GStrPublishURL & vbCrLf & vbCrLf & "File Option: " & GTaskInfo.GStrPublishOption)
        Else
            MObjFrmTask.GrdExport.set_TextMatrix(MObjFrmTask.GrdExport.Row, 2, "")
        End If
        MObjFrmTask.GrdExport.set_TextMatrix(MObjFrmTask.GrdExport.Row, 3, GTaskInfo.GStrPublishOption)
        MObjFrmTask.GrdExport.set_TextMatrix(MObjFrmTask.GrdExport.Row, 4, GTaskInfo.GStrPrintSettings)

        MObjFrmTask.GrdExport.set_TextMatrix(MObjFrmTask.GrdExport.Row, 7, GTaskInfo.GStrFileOption)
        MObjFrmTask.GrdExport.set_TextMatrix(MObjFrmTask.GrdExport.Row, 8, GTaskInfo.GStrFileName)

        MObjFrmTask.GrdExport.set_TextMatrix(MObjFrmTask.GrdExport.Row, 9, GTaskInfo.GStrPublishFormat)


        ' grdTempExport receives the same values in a packed layout (file option 5, file name 6,
        ' publish format 7). It is addressed with GrdExport.Row, so the two grids must keep their
        ' rows aligned.
        MObjFrmTask.grdTempExport.set_TextMatrix(MObjFrmTask.GrdExport.Row, 1, IIf(blnExport, strDeliveryOptions, ""))
        If GTaskInfo.GStrPublishURL <> "" Then
            MObjFrmTask.grdTempExport.set_TextMatrix(MObjFrmTask.GrdExport.Row, 2, "Publish as: " & GTaskInfo.GStrPublishFormat & vbCrLf & vbCrLf & "URL: " & GTaskInfo.GStrPublishURL & vbCrLf & vbCrLf & "File Option: " & GTaskInfo.GStrPublishOption)
        Else
            MObjFrmTask.grdTempExport.set_TextMatrix(MObjFrmTask.GrdExport.Row, 2, "")
        End If

        MObjFrmTask.grdTempExport.set_TextMatrix(MObjFrmTask.GrdExport.Row, 3, GTaskInfo.GStrPublishOption)
        MObjFrmTask.grdTempExport.set_TextMatrix(MObjFrmTask.GrdExport.Row, 4, GTaskInfo.GStrPrintSettings)

        MObjFrmTask.grdTempExport.set_TextMatrix(MObjFrmTask.GrdExport.Row, 5, GTaskInfo.GStrFileOption)
        MObjFrmTask.grdTempExport.set_TextMatrix(MObjFrmTask.GrdExport.Row, 6, GTaskInfo.GStrFileName)

        MObjFrmTask.grdTempExport.set_TextMatrix(MObjFrmTask.GrdExport.Row, 7, GTaskInfo.GStrPublishFormat)


        MObjFrmTask.GrdExport.AutoSize(0, MObjFrmTask.GrdExport.Cols - 1, , )
        Cursor.Current = Cursors.Default

        ' Applies the same settings to every row whose column 0 equals a report name picked
        ' through Apply To. Names are matched exactly, and each matching row is rewritten,
        ' duplicates included. With an empty lstTempRepURL nothing happens.
        For inti = 0 To lstTempRepURL.Items.Count - 1
            For lngRow = 1 To MObjFrmTask.GrdExport.Rows - 1
                If MObjFrmTask.GrdExport.get_TextMatrix(lngRow, 0) = lstTempRepURL.Items(inti).Text Then
                    'Export file settings

                    strDeliveryOptions = "Export as: " & GTaskInfo.GStrExportFormat & vbCrLf & vbCrLf & "Path: " & GTaskInfo.GStrExportPath

                    MObjFrmTask.GrdExport.set_TextMatrix(lngRow, 1, IIf(blnExport, strDeliveryOptions, ""))
                    If GTaskInfo.GStrPublishURL <> "" Then
                        MObjFrmTask.GrdExport.set_TextMatrix(lngRow, 2, "Publish as: " & GTaskInfo.GStrPublishFormat & vbCrLf & vbCrLf & "URL: " & GTaskInfo.GStrPublishURL & vbCrLf & vbCrLf & "File Option: " & GTaskInfo.GStrPublishOption)
                    Else
                        MObjFrmTask.GrdExport.set_TextMatrix(lngRow, 2, "")
                    End If
                    MObjFrmTask.GrdExport.set_TextMatrix(lngRow, 3, GTaskInfo.GStrPublishOption)
                    MObjFrmTask.GrdExport.set_TextMatrix(lngRow, 4, GTaskInfo.GStrPrintSettings)
                    MObjFrmTask.GrdExport.set_TextMatrix(lngRow, 7, GTaskInfo.GStrFileOption)
                    MObjFrmTask.GrdExport.set_TextMatrix(lngRow, 8, GTaskInfo.GStrFileName)
                    MObjFrmTask.GrdExport.set_TextMatrix(lngRow, 9, GTaskInfo.GStrPublishFormat)



                    MObjFrmTask.grdTempExport.set_TextMatrix(lngRow, 1, IIf(blnExport, strDeliveryOptions, ""))
                    If GTaskInfo.GStrPublishURL <> "" Then
                        MObjFrmTask.grdTempExport.set_TextMatrix(lngRow, 2, "Publish as: " & GTaskInfo.GStrPublishFormat & vbCrLf & vbCrLf & "URL: " & GTaskInfo.GStrPublishURL & vbCrLf & vbCrLf & "File Option: " & GTaskInfo.GStrPublishOption)
                    Else
                        MObjFrmTask.grdTempExport.set_TextMatrix(lngRow, 2, "")
                    End If
                    MObjFrmTask.grdTempExport.set_TextMatrix(lngRow, 3, GTaskInfo.GStrPublishOption)
                    MObjFrmTask.grdTempExport.set_TextMatrix(lngRow, 4, GTaskInfo.GStrPrintSettings)
                    MObjFrmTask.grdTempExport.set_TextMatrix(lngRow, 5, GTaskInfo.GStrFileOption)
                    MObjFrmTask.grdTempExport.set_TextMatrix(lngRow, 6, GTaskInfo.GStrFileName)
                    MObjFrmTask.grdTempExport.set_TextMatrix(lngRow, 7, GTaskInfo.GStrPublishFormat)

                    MObjFrmTask.GrdExport.AutoSize(0, MObjFrmTask.GrdExport.Cols - 1, , )
                    Cursor.Current = Cursors.Default
                End If
            Next
        Next
        ' Final sizing by column width. The task form's AfterUserResize handler is then invoked
        ' directly with zero arguments, so the layout work it does after a user resize also runs
        ' now.
        MObjFrmTask.GrdExport.AutoSizeMode = VSFlex7U.AutoSizeSettings.flexAutoSizeColWidth
        MObjFrmTask.GrdExport.AutoSize(0, MObjFrmTask.GrdExport.Cols - 1)
        MObjFrmTask.GrdExport_AfterUserResize(Nothing, New AxVSFlex7U._IVSFlexGridEvents_AfterUserResizeEvent(0, 0))
        ' Reached only after every write above succeeded; setting DialogResult closes a modally
        ' shown form.
        Me.DialogResult = Windows.Forms.DialogResult.OK

        Exit Sub
LineError:
        ' The form name and current method name identify where the error came from in the log.
        GObjGlobal.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Erl(), Err.Number, Err.Description, "")
    End Sub

    ''' <summary>
    ''' Copies a chosen folder into the export path box.
    ''' </summary>
    Private Sub cmdBrowsePath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowsePath.Click
        'Select the  path to export
        FolderBrowserDialog1.Description = "Select the destination folder to export the data."
        ' The dialog result is not checked; only an empty SelectedPath leaves the text box
        ' unchanged.
        FolderBrowserDialog1.ShowDialog()
        If Len(FolderBrowserDialog1.SelectedPath) = 0 Then
            Exit Sub
        End If
        txtExportPath.Text = FolderBrowserDialog1.SelectedPath
        'Set focus on File Delivery Options
        cmdOk.Focus()
    End Sub


    ''' <summary>
    ''' Lets the user pick other reports from the task grid to receive the same delivery options on
    ''' OK. The selection is kept in lstTempRepURL.
    ''' </summary>
    Private Sub cmdApplyTo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApplyTo.Click
        Dim objReportUrl As New frmReportUrl
        objReportUrl.Text = "Select Reports"
        objReportUrl.lblDescription.Text = "Specified delivery options will be applied to the selected report(s) given below. You may click 'Select All' to choose all the report(s)."
        Dim J As Integer
        Dim i As Integer

        objReportUrl.LstURL.View = View.Details
        objReportUrl.LstURL.Columns.Add("Report Name", 330, HorizontalAlignment.Center)

        ' Row 0 is skipped as the header. Rows whose column 0 equals the current row's name are
        ' left out, so neither the current report nor rows sharing its name are offered.
        For J = 1 To MObjFrmTask.GrdExport.Rows - 1
            If MObjFrmTask.GrdExport.get_TextMatrix(J, 0) <> MObjFrmTask.GrdExport.get_TextMatrix(MObjFrmTask.GrdExport.Row, 0) Then
                objReportUrl.LstURL.Items.Add(MObjFrmTask.GrdExport.get_TextMatrix(J, 0))
            End If
        Next

        J = 0
        ' Pre-checks reports chosen on an earlier Apply To, so reopening the picker shows the
        ' previous selection.
        For Each item As ListViewItem In lstTempRepURL.Items
            For Each tempListitem As ListViewItem In objReportUrl.LstURL.Items
                If tempListitem.Text = item.Text Then
                    tempListitem.Checked = True
                    Exit For
                End If
            Next
        Next

        ' Only OK replaces the stored selection; Cancel keeps the earlier list.
        If objReportUrl.ShowDialog = Windows.Forms.DialogResult.OK Then
            lstTempRepURL.Items.Clear()
            ' i counts ItemX's position, so Items(i) is ItemX itself and each checked item's text
            ' is added once. The inner J loop exits on its first pass for a checked item and has
            ' no effect for an unchecked one.
            For Each ItemX As ListViewItem In objReportUrl.LstURL.Items
                For J = 0 To objReportUrl.LstURL.Items.Count - 1
                    If ItemX.Checked = True Then
                        lstTempRepURL.Items.Add(objReportUrl.LstURL.Items(i).Text)
                        Exit For
                    End If
                Next
                i = i + 1
            Next
            J = 0
            i = 0
        End If
    End Sub

    ''' <summary>
    ''' Opens the SharePoint browser and copies the chosen location into the publish URL box.
    ''' </summary>
    Private Sub cmdBrowseURL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowseURL.Click
        ' An error log writer is set up, with its log folder under the current directory, for the
        ' duration of the browse and closed afterwards.
        Dim ErrorLogWriter As IErrorLogWriter = ErrorLogger.CreateErrorLogWriter()
        ErrorLogWriter.ProductName = "ARKSP"
        ErrorLogWriter.ProductLongName = "Admin Report Kit for SharePoint (ARKSP)"
        ErrorLogWriter.Version = "4.5"
        ErrorLogWriter.ErrorLogPath = Environment.CurrentDirectory & "\Log"

        Dim BrowserDialog As New SPBrowserDialog()
        ' Node types are combined with Or as flags, so sites, portal areas, folders and lists can
        ' all be chosen.
        BrowserDialog.BrowseFor = SPTreeNodeType.Site Or SPTreeNodeType.PortalArea Or SPTreeNodeType.Folder Or SPTreeNodeType.List

        BrowserDialog.Text = "Select a SharePoint library or folder"
        BrowserDialog.BannerText = "Expand a node to select a SharePoint library or folder to publish the report"

        BrowserDialog.ShowDialog()
        ' Only OK copies the browser's Url; any other result leaves the URL box unchanged.
        If BrowserDialog.DialogResult = Windows.Forms.DialogResult.OK Then
            Me.txtPublishURL.Text = BrowserDialog.Url
        End If
        ErrorLogger.CloseErrorLogWriter(ErrorLogWriter)
    End Sub

    ''' <summary>
    ''' Restores the dialog from the current GrdExport row and GTaskInfo.
    ''' </summary>
    Private Sub frmDeliveryOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strPublishOption As String
        Dim strExportMethod As String
        Dim strFileName As String
        Dim strFileOption As String
        Dim blnExport As Boolean
        Dim blnPrint As Boolean
        Dim blnPublish As Boolean
        Dim strPublishFormat As String
        Dim strPrinter As String

        Cursor.Current = Cursors.WaitCursor
        ' The note names "Site" or "Site/Area" depending on GBlnIsWSS.
        lblDescription.Text = "Specify delivery options - Export report to a file, Publish to a sharepoint library and Print." & vbCrLf & "Note: File options is applicable only for " & IIf(GBlnIsWSS, "Site", "Site/Area") & " and List Report categories."

        'Initialize the path to be exported
        txtExportPath.Text = IIf(MObjFrmTask.GrdExport.get_TextMatrix(MObjFrmTask.GrdExport.Row, 1) = "", Environment.CurrentDirectory & "\Export", GTaskInfo.GStrExportPath)
        ' A filled column 1 in the current row marks export as on. The path itself comes from
        ' GTaskInfo, not from the row, and when export is off the box defaults to the Export
        ' folder under the current directory.
        blnExport = IIf(MObjFrmTask.GrdExport.get_TextMatrix(MObjFrmTask.GrdExport.Row, 1) = "", False, True)
        ' Assigning Checked raises chkExport_CheckedChanged when the value changes, which runs the
        ' same enabling again.
        chkExport.Checked = blnExport
        'Enable or disable controls on collapse or expand
        lblExportPath.Enabled = blnExport
        lblExportAs.Enabled = blnExport
        txtExportPath.Enabled = blnExport
        optHTML.Enabled = blnExport
        optCSV.Enabled = blnExport
        optMDB.Enabled = blnExport
        optXML.Enabled = blnExport
        cmdBrowsePath.Enabled = blnExport

        'Export as
        strExportMethod = GTaskInfo.GStrExportFormat
        ' An unrecognised stored format leaves the format buttons as they were.
        If strExportMethod = "HTML" Then
            optHTML.Checked = True
        ElseIf strExportMethod = "MDB" Then
            optMDB.Checked = True
        ElseIf strExportMethod = "XML" Then
            optXML.Checked = True
        ElseIf strExportMethod = "CSV" Then
            optCSV.Checked = True
        End If

        Dim FSObj As Object

        ' FileSystemObject is late bound. The folder in the path box is created if neither a
        ' folder nor a drive of that name exists, even when export is off.
        FSObj = CreateObject("Scripting.FileSystemObject")
        Try
            If Not (FSObj.FolderExists(txtExportPath.Text) Or FSObj.DriveExists(txtExportPath.Text)) Then
                FSObj.CreateFolder(txtExportPath.Text)
            End If
        Catch ex As Exception
            ' A folder that cannot be created is left as is; OK checks the path when export is on.
        End Try

        ' A filled column 4 marks print as on. If no printer is installed, checking it here
        ' triggers chkPrint_CheckedChanged's warning and unchecks it again.
        chkPrint.Checked = IIf(MObjFrmTask.GrdExport.get_TextMatrix(MObjFrmTask.GrdExport.Row, 4) = "", False, True)
        blnPrint = chkPrint.Checked
        lblPrinterName.Enabled = blnPrint
        cmbPrinter.Enabled = blnPrint
        cmbPrinter.Text = GTaskInfo.GStrPrintSettings
        cmbPrinter.Items.Clear()
        For Each strPrinter In System.Drawing.Printing.PrinterSettings.InstalledPrinters
            cmbPrinter.Items.Add(strPrinter)
        Next
        ' The stored printer is selected when it matches an installed name exactly. Otherwise the
        ' first installed printer is shown. With no printers, the text set from GTaskInfo stays.
        Dim intPrinterIndex As Integer = cmbPrinter.FindStringExact(GTaskInfo.GStrPrintSettings)
        If intPrinterIndex >= 0 Then
            cmbPrinter.SelectedIndex = intPrinterIndex
        ElseIf cmbPrinter.Items.Count > 0 Then
            cmbPrinter.Text = cmbPrinter.Items(0)
        End If

        ' A filled column 2 marks publish as on; the URL comes from GTaskInfo.
        chkPublish.Checked = IIf(MObjFrmTask.GrdExport.get_TextMatrix(MObjFrmTask.GrdExport.Row, 2) = "", False, True)
        txtPublishURL.Text = GTaskInfo.GStrPublishURL
        blnPublish = chkPublish.Checked
        lblPublishURL.Enabled = blnPublish
        lblQuestion.Enabled = blnPublish
        txtPublishURL.Enabled = blnPublish
        cmdBrowseURL.Enabled = blnPublish
        optOverwrite.Enabled = blnPublish
        optDontoverwrite.Enabled = blnPublish
        optCreatenewversion.Enabled = blnPublish
        optHTMLPublish.Enabled = blnPublish
        optMDBPublish.Enabled = blnPublish
        optXMLPublish.Enabled = blnPublish
        optCSVPublish.Enabled = blnPublish


        strPublishFormat = GTaskInfo.GStrPublishFormat
        If strPublishFormat = "HTML" Then
            optHTMLPublish.Checked = True
        ElseIf strPublishFormat = "MDB" Then
            optMDBPublish.Checked = True
        ElseIf strPublishFormat = "XML" Then
            optXMLPublish.Checked = True
        ElseIf strPublishFormat = "CSV" Then
            optCSVPublish.Checked = True
        End If

        strPublishOption = GTaskInfo.GStrPublishOption
        If strPublishOption = "Create a new version" Then
            optCreatenewversion.Checked = True
        ElseIf strPublishOption = "Don't Overwrite" Then
            optDontoverwrite.Checked = True
        ElseIf strPublishOption = "Overwrite" Then
            optOverwrite.Checked = True
        End If
        'File Settings
        'Export file settings
        strFileOption = GTaskInfo.GStrFileOption
        ' An unrecognised stored file option leaves both file buttons as designed.
        If strFileOption = "SINGLE FILE" Then
            optSingle.Checked = True
        ElseIf strFileOption = "SEPARATE FILE" Then
            optSeperate.Checked = True
        End If

        'Disable/Enable File Staings
        EnableFileSettingsControls(blnExport, blnPublish, blnPrint)

        'Export file settings
        strFileName = GTaskInfo.GStrFileName

        'File name
        If blnPublish Or blnExport Then
            ' An empty stored name selects the first mask, which needs cmbFileNames to hold at
            ' least one item. A name not in the list gives IndexOf -1, which clears the selection
            ' before Text is set directly. Any selection change updates the example label via
            ' cmbFileNames_SelectedIndexChanged.
            If strFileName = "" Then
                cmbFileNames.SelectedIndex = 0
            Else
                cmbFileNames.SelectedIndex = cmbFileNames.Items.IndexOf(GTaskInfo.GStrFileName)
                cmbFileNames.Text = GTaskInfo.GStrFileName
            End If
        End If
        ' Row 0 is the header, so Apply To appears only when there are at least two report rows.
        cmdApplyTo.Visible = MObjFrmTask.GrdExport.Rows > 2

        ' Opens the dialog on the export settings page.
        ExportSettingsPage.Select()
        ExportSettingsPage.Focus()
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Enables the export controls to match the checkbox, then recomputes the shared file settings
    ''' and the OK button.
    ''' </summary>
    Private Sub chkExport_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkExport.CheckedChanged
        Dim blnExport As Boolean
        Dim blnPrint As Boolean
        Dim blnPublish As Boolean
        blnExport = chkExport.Checked
        blnPublish = chkPublish.Checked
        blnPrint = chkPrint.Checked

        lblExportPath.Enabled = blnExport
        lblExportAs.Enabled = blnExport
        optHTML.Enabled = blnExport
        optMDB.Enabled = blnExport
        optCSV.Enabled = blnExport
        optXML.Enabled = blnExport
        txtExportPath.Enabled = blnExport
        cmdBrowsePath.Enabled = blnExport

        EnableFileSettingsControls(blnExport, blnPublish, blnPrint)
    End Sub

    ''' <summary>
    ''' Enables the printer choice to match the checkbox, but refuses to turn print on when no
    ''' printer is installed.
    ''' </summary>
    Private Sub chkPrint_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPrint.CheckedChanged
        Dim blnExport As Boolean
        Dim blnPrint As Boolean
        Dim blnPublish As Boolean

        blnExport = chkExport.Checked
        blnPublish = chkPublish.Checked
        blnPrint = chkPrint.Checked

        If blnPrint Then
            If Printing.PrinterSettings.InstalledPrinters.Count = 0 Then
                MessageBox.Show("No printer installed in the system.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ' Unchecking re-enters this handler with print off, and that pass disables the
                ' printer controls; Exit Sub then skips repeating the work here.
                chkPrint.Checked = False
                blnPrint = chkPrint.Checked
                Exit Sub
            End If
        End If
        lblPrinterName.Enabled = blnPrint
        cmbPrinter.Enabled = blnPrint
        EnableFileSettingsControls(blnExport, blnPublish, blnPrint)
    End Sub

    ''' <summary>
    ''' Enables the URL, overwrite and publish-format controls to match the checkbox, then
    ''' recomputes the shared file settings.
    ''' </summary>
    Private Sub chkPublish_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPublish.CheckedChanged
        Dim blnExport As Boolean
        Dim blnPrint As Boolean
        Dim blnPublish As Boolean

        blnExport = chkExport.Checked
        blnPublish = chkPublish.Checked
        blnPrint = chkPrint.Checked

        lblPublishURL.Enabled = blnPublish
        lblQuestion.Enabled = blnPublish
        txtPublishURL.Enabled = blnPublish
        cmdBrowseURL.Enabled = blnPublish

        optCreatenewversion.Enabled = blnPublish
        optDontoverwrite.Enabled = blnPublish
        optOverwrite.Enabled = blnPublish

        optHTMLPublish.Enabled = blnPublish
        optMDBPublish.Enabled = blnPublish
        optXMLPublish.Enabled = blnPublish
        optCSVPublish.Enabled = blnPublish

        EnableFileSettingsControls(blnExport, blnPublish, blnPrint)
    End Sub

    ''' <summary>
    ''' Shows a sample file name for the chosen mask. Text is compared exactly, so each string must
    ''' match the item text character for character. Any other text leaves the label unchanged.
    ''' </summary>
    Private Sub cmbFileNames_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFileNames.SelectedIndexChanged
        If cmbFileNames.Text = "Report Category - Report Name - URL" Then
            lblSeperateEx.Text = "e.g. 'List - Summary - http_rd60_Shared Documents"
        ElseIf cmbFileNames.Text = "Report Category - URL - Report Name " Then
            lblSeperateEx.Text = "e.g. 'List - http_rd60_Shared Documents - Summary"
        ElseIf cmbFileNames.Text = "Report Name - URL - Report Category" Then
            lblSeperateEx.Text = "e.g. 'Summary - http_rd60_Shared Documents - List"
        ElseIf cmbFileNames.Text = "Report Name - Report Category - URL" Then
            lblSeperateEx.Text = "e.g. 'Summary - List - http_rd60_Shared Documents"
        ElseIf cmbFileNames.Text = "URL - Report Category - Report Name" Then
            lblSeperateEx.Text = "e.g. 'http_rd60_Shared Documents - List - Summary"
        ElseIf cmbFileNames.Text = "URL - Report Name - Report Category" Then
            lblSeperateEx.Text = "e.g. 'http_rd60_Shared Documents - Summary - List"
        End If
    End Sub

    ''' <summary>
    ''' Greys the single-file example whenever single file is not chosen.
    ''' </summary>
    Private Sub optSingle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSingle.CheckedChanged
        lblSingleEx.Enabled = optSingle.Checked
    End Sub

    ''' <summary>
    ''' Enables the mask picker and its example only while separate files are chosen.
    ''' </summary>
    Private Sub optSeperate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSeperate.CheckedChanged
        If optSeperate.Checked Then
            lblFilenamemasking.Enabled = True
            cmbFileNames.Enabled = True
            lblSeperateEx.Enabled = True
        Else
            lblFilenamemasking.Enabled = False
            cmbFileNames.Enabled = False
            lblSeperateEx.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' File settings apply only when export or publish is on, and the mask picker only when
    ''' separate files are also chosen. OK is enabled when at least one of export, publish or print
    ''' is on; for example, print alone enables OK but disables all file settings.
    ''' </summary>
    Private Sub EnableFileSettingsControls(ByVal blnExportChecked As Boolean, ByVal blnPublishChecked As Boolean, ByVal blnPrintChecked As Boolean)
        lblCreate.Enabled = blnExportChecked Or blnPublishChecked
        optSingle.Enabled = blnExportChecked Or blnPublishChecked
        optSeperate.Enabled = blnExportChecked Or blnPublishChecked
        lblSingleEx.Enabled = ((blnExportChecked Or blnPublishChecked) And optSingle.Checked)
        lblSeperateEx.Enabled = ((blnExportChecked Or blnPublishChecked) And optSeperate.Checked)
        lblFilenamemasking.Enabled = ((blnExportChecked Or blnPublishChecked) And optSeperate.Checked)
        cmbFileNames.Enabled = ((blnExportChecked Or blnPublishChecked) And optSeperate.Checked)
        cmdOk.Enabled = blnExportChecked Or blnPublishChecked Or blnPrintChecked
    End Sub
End Class
