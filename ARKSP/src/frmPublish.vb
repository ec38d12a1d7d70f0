' A publishing dialog that exports the report held in a grid to a temporary file on disk and then
' uploads that file into a SharePoint folder or library. The caller sets MStrURL and MObjGrid and
' calls LoadExportDetails first, because the stored file and report names feed the exporter, the
' default file name and the default table name. A click on Publish runs ExportForPublishing, which
' checks the inputs and builds descriptive labels from Objfrm. It then runs the exporter's open,
' export and close steps and hands the written file to UploadFile. UploadFile reports success or
' failure through blnCloseForm, which decides whether the dialog closes after the temporary folder
' is deleted.
Option Strict Off
Option Explicit On
Imports System.IO
Imports Microsoft.SharePoint.Portal
Imports Microsoft.SharePoint.Portal.Topology
Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Portal.SingleSignon
Imports System.Security.Principal
Imports Microsoft.SharePoint.Portal.UserProfiles
Imports Microsoft.SharePoint.Portal.Search
Imports Pelvera.Application.Logging
Imports Pelvera.SharePoint.Browsing
Public Class frmPublish
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Passed to the exporter and to GetTableName; when blank at publish time it is replaced by the
    ''' machine name.
    ''' </summary>
    Public MStrURL As String 'URL of the Virtual Server
    ''' <summary>
    ''' Handed to the exporter unchanged as the report data; it is late-bound, since Option Strict
    ''' is Off.
    ''' </summary>
    Public MObjGrid As Object 'Flexgrid
    ''' <summary>
    ''' Set only by LoadExportDetails; both stay Nothing if that method was not called before
    ''' publishing.
    ''' </summary>
    Private strFileName, strReportName As String
    ''' <summary>
    ''' Written only by UploadFile: True after a file is added, False for a missing folder, an
    ''' existing or checked-out file, or an error; ExportForPublishing reads it to decide whether to
    ''' close.
    ''' </summary>
    Dim blnCloseForm As Boolean

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub cmdPublish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPublish.Click
        ' ExportForPublishing logs its own runtime errors and resumes, so control comes back here
        ' and the default cursor is restored.
        Cursor.Current = Cursors.WaitCursor
        Call ExportForPublishing()
        Cursor.Current = Cursors.Default
    End Sub

    ' The caller never disposes this dialog (see ReleaseOwnedForms).
    Private Sub frmPublish_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ReleaseOwnedForms(Me)
    End Sub

    Private Sub CmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        ' The error log writer is set up before the SharePoint browser is shown and closed only
        ' after that browser is disposed.
        Dim ef As Pelvera.Application.Logging.IErrorLogWriter = Pelvera.Application.Logging.ErrorLogger.CreateErrorLogWriter
        ef.ProductName = "ARKSP"
        ef.ProductLongName = "Admin Report Kit for SharePoint (ARKSP)"
        ef.Version = "4.5"
        ef.ErrorLogPath = Environment.CurrentDirectory + "\Log"
        Dim spbd As New Pelvera.SharePoint.Browsing.SPBrowserDialog()
        ' The flags are combined so a web, a list or a document library can each be chosen as the
        ' destination.
        spbd.BrowseFor = SPTreeNodeType.SPWeb Or SPTreeNodeType.SPList Or SPTreeNodeType.SPDocumentLibrary
        spbd.Text = "Select a SharePoint library or folder"
        spbd.BannerText = "Expand a node to select a SharePoint library or folder to publish the report"
        spbd.ShowDialog()
        ' Only OK replaces the destination; cancelling keeps whatever was already typed.
        If spbd.DialogResult = Windows.Forms.DialogResult.OK Then
            txtExportTo.Text = spbd.Url
        End If
        spbd.Dispose()
        Pelvera.Application.Logging.ErrorLogger.CloseErrorLogWriter(ef)
    End Sub

    ''' <summary>
    ''' Checks the inputs in order and stops at the first bad one, focusing the offending box; then
    ''' it exports to a temporary file, uploads it and removes the temporary folder. The On Error
    ''' handler logs any runtime error and resumes at the next statement, so later steps still run
    ''' after a failure.
    ''' </summary>
    Private Sub ExportForPublishing()
        On Error GoTo ErrExport
        Dim lstrFName As String
        Dim objExport As ARKSPExporter.clsExporter
        ''for report parameters begin
        Dim i As Integer
        ' The doubled quote is a single double-quote character, so the set is backtick,
        ' exclamation mark, both square brackets, apostrophe, dot and double quote.
        Dim strTableNameExclChars As String = "`![]'."""
        Dim strExportFileFormat As String
        Dim strReportCriteria As String
        Dim strGroupName As String
        ''for report parameters end
        ''for export options begin
        Dim strFileType As String
        Dim strReportFileName As String
        Dim strTableName As String
        Dim strFileExistOption As String
        Dim strTempFolder As String
        ''for export options end
        strExportFileFormat = cmbFileType.Text
        strTableName = Trim(txtTableName.Text)
        'Check whether File Name is empty
1:      strReportFileName = Trim(txtExportFileName.Text)
2:      txtExportTo.Text = Trim(txtExportTo.Text)
17:     If strReportFileName = "" Then
18:         MessageBox.Show("Specify a valid file name.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
19:         txtExportFileName.Focus()
20:         Exit Sub
21:     End If
        '' for specific file names
4:      For i = 1 To Len("~#%&{}/\|<>.*?:""")
24:         If InStr(strReportFileName, Mid("~#%&{}/\|<>.*?:""", i, 1)) Or InStr(strReportFileName, Chr(9)) > 0 Then
25:             MessageBox.Show("File Name cannot contain the following characters: " + Chr(13) + Chr(10) + "~#%&{}/\|<>.*?:""", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
26:             txtExportFileName.Focus()
27:             Exit Sub
29:         End If
30:     Next
31:     If InStr(strReportFileName, Chr(9)) > 0 Then
32:         MessageBox.Show("File Name cannot contain the following characters: " + Chr(13) + Chr(10) + "/\|<>*?:""", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
33:         txtExportFileName.Focus()
34:         Exit Sub
35:     End If
        ' Preferebale file name length is 10. if increases the length, such as 255 or 50, object error will apear. so to avoid that the length is
        ' restricted to 100 and can increase upto that.
        If strReportFileName.Length > 100 Then
            ' A name of 101 or more characters after trimming is rejected; exactly 100 is
            ' accepted.
            MessageBox.Show("File Name length exceeded.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtExportFileName.Focus()
            Exit Sub
        End If

        'Check whether Publish To is empty
        If txtExportTo.Text = "" Then
            ' The box was trimmed above, so a destination made only of spaces also counts as empty
            ' here.
            MessageBox.Show("Specify a valid library URL.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtExportTo.Focus()
            Exit Sub
        End If
        '' for all other file names
        If strExportFileFormat <> "MDB" Then
3:          For i% = 1 To Len("/\|<>*?:""")
                ' These checks read the untrimmed text box, not strReportFileName; any listed
                ' character or a tab rejects the name.
                If InStr(txtExportFileName.Text, Mid("/\|<>*?:""", i, 1)) Or InStr(txtExportFileName.Text, Chr(9)) > 0 Then
                    MessageBox.Show("File Name cannot contain the following characters: " + Chr(13) + Chr(10) + "/\|<>*?:""", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
5:          Next
        Else
            ' MDB output also rejects a semicolon in the file name.
            For i% = 1 To Len("/\|<>*?:;""")
                If InStr(txtExportFileName.Text, Mid("/\|<>*?:;""", i, 1)) Or InStr(txtExportFileName.Text, Chr(9)) > 0 Then
                    MessageBox.Show("File Name cannot contain the following characters: " + Chr(13) + Chr(10) + "/\|<>*?:;""", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
            Next
        End If
        '' for Table name
        If strExportFileFormat = "MDB" Then
            ' A table name is required only for MDB output; for other formats it stays empty and
            ' is passed to the exporter that way.
            If strTableName = "" Then
                MessageBox.Show("Specify a valid table name.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                txtTableName.Focus()
                Exit Sub
            End If
6:          For i% = 1 To Len(strTableNameExclChars)
7:              If InStr(strTableName, Mid(strTableNameExclChars, i, 1)) Or InStr(strTableName, Chr(9)) > 0 Then
                    MessageBox.Show("Table Name cannot contain the following characters: " + Chr(13) + Chr(10) + strTableNameExclChars, "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    txtTableName.Focus()
                    Exit Sub
                End If
8:          Next
            ' The comparison is lower-cased, so "TblHeader" or "TBLHEADER" is refused as well.
            If LCase(strTableName) = "tblheader" Then
                MessageBox.Show(GObjGlobal.Quotes(strTableName) & " is reserved for " & GObjGlobal.Quotes("ARKSP") & " use. Specify a different name.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                txtTableName.Focus()
                Exit Sub
            End If
        End If
        '' below line is added because xsing tol xsl doesnot allow the file name with dots(.)
        strTempFolder = System.Environment.CurrentDirectory & _
                IIf(System.Environment.CurrentDirectory.EndsWith("\"), "", "\")
        ' Exactly one backslash separates the working directory from the subfolder, e.g. C:\App
        ' gives C:\App\TempExport, as does C:\App\.
        strTempFolder = strTempFolder & "TempExport"
        ' The export path is formed next as folder\name.format, e.g. name "Sales" with format MDB
        ' gives ...\TempExport\Sales.MDB, and UploadFile reads that path, so the exporter has to
        ' write to it.
        System.IO.Directory.CreateDirectory(strTempFolder)
60:     lstrFName = strTempFolder & "\" & strReportFileName & "." & strExportFileFormat
63:
64:     If optCreateNewVersion.Checked = True Then
            strFileExistOption = "Create a new version"
        ElseIf optDontOverwrite.Checked = True Then
            strFileExistOption = "Don't overwrite"
        ElseIf optOverwrite.Checked = True Then
            strFileExistOption = "Overwrite"
        End If
        ' With no Objfrm, the group name, criteria and file type stay Nothing when they reach
        ' Export.
        If Objfrm IsNot Nothing Then
            ' The group label depends on the form name, compared in lower case, and on MIType;
            ' e.g. frmsitesareasummary with MIType 2 gives "Connected site and its sub-sites". An
            ' MIType value with no matching branch leaves the label Nothing.
            If LCase(Objfrm.Name) = "frmvirtualserversummaryreport" Then
                If Objfrm.MIType = 1 Then
                    strGroupName = "All virtual servers"
                Else
                    strGroupName = "Connected virtual server only"
                End If
            ElseIf LCase(Objfrm.Name) = "frmsitesareasummary" Then
                If Objfrm.MIType = 1 Then
                    strGroupName = "All sites in virtual server"
                ElseIf Objfrm.MIType = 2 Then
                    strGroupName = "Connected site and its sub-sites"
                ElseIf Objfrm.MIType = 3 Then
                    strGroupName = "Connected site only"
                End If
            ElseIf LCase(Objfrm.Name) = "frmlistdetails" Then
                If Objfrm.MIType = 1 Then
                    strGroupName = "Connected list only"
                ElseIf Objfrm.MIType = 2 Then
                    strGroupName = "All lists in the connected site"
                ElseIf Objfrm.MIType = 3 Then
                    strGroupName = "All lists in the connected site and its sub-sites"
                ElseIf Objfrm.MIType = 4 Then
                    strGroupName = "All sites in virtual server"
                End If
            Else
                strGroupName = "Not applicable"
            End If
            ' An empty group text is reported as "None".
            strReportCriteria = IIf(Objfrm.MStrGrpText = "", "None", Objfrm.MStrGrpText)
            strFileType = "None"
        End If
68:     If Trim(MStrURL) = "" Then MStrURL = Environment.MachineName
        '' Change for FP page
74:     objExport = New ARKSPExporter.clsExporter("Admin Report Kit for SharePoint (ARKSP) v4.5", "4.5", GStrLogPath, MStrURL, strFileName, strTempFolder, strReportFileName, strExportFileFormat, MObjGrid, (Not GVSSEvalType = FENNODEXEvalType.FENNODEXEvalTypeEval), strReportName, strTableName)
        ' Open, Export and Close run in that order, each only if the one before succeeded, and any
        ' failure shows the same warning. The upload below runs in every case; if no file was
        ' written, opening it raises an error inside UploadFile, which shows its own warning.
        If Not objExport.OpenExport(Nothing) Then
            ShowMessage("Unable to publish the report.", MessageBoxIcon.Warning)
        Else
75:         If Not objExport.Export(strReportName, "", strFileType, strGroupName, strReportCriteria) Then
76:             ShowMessage("Unable to publish the report.", MessageBoxIcon.Warning)
            Else
                If Not objExport.CloseExport Then
                    ShowMessage("Unable to publish the report.", MessageBoxIcon.Warning)
                End If
            End If
        End If
        objExport = Nothing
        ' Repaints the dialog after any message box before the blocking upload starts.
        Me.Refresh()
        System.Windows.Forms.Application.DoEvents()
        Call UploadFile(lstrFName, txtExportTo.Text, strExportFileFormat)
        ' The temporary folder and its contents are deleted in both branches; the dialog closes
        ' only when the upload succeeded.
        If blnCloseForm = True Then
            System.IO.Directory.Delete(strTempFolder, True)
            Me.Close()
        Else
            System.IO.Directory.Delete(strTempFolder, True)
        End If
        Exit Sub ' if no error occures in code then the exit from sub stops the apps from jumping to the coding under the label err:
ErrExport:
        ' The log entry takes the method name by reflection; Resume Next then continues after the
        ' failing statement, so cleanup and the upload are still attempted.
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod().Name, Err.Erl.ToString, Err.Number, Err.Description, "")
        Resume Next
    End Sub
    ''' <summary>
    ''' Picks the first format and builds a default file name with slashes replaced, e.g. FileName
    ''' "sites/hr" and ReportName "Lists" give "sites_hr_Lists".
    ''' </summary>
    Public Sub LoadExportDetails(ByVal FileName As String, ByVal ReportName As String) '' for FP edit
        cmbFileType.Text = CStr(cmbFileType.Items(0))
        strFileName = FileName
        strReportName = ReportName
        txtExportFileName.Text = Replace(strFileName, "/", "_") & "_" & ReportName
    End Sub
    ''' <summary>
    ''' Reads the whole temporary file into memory and opens the web that contains siteURL. It then
    ''' resolves the destination folder and adds the bytes according to the chosen existing-file
    ''' option, recording the outcome in blnCloseForm.
    ''' </summary>
    Private Sub UploadFile(ByVal srcFile As String, ByVal siteURL As String, ByVal format As String)
        On Error GoTo ErrUploadFile
1:      Dim fs As FileStream = File.OpenRead(srcFile)
        Dim myData() As Byte
        ' The array gets fileLen - 1 as its upper bound, which holds exactly fileLen bytes, filled
        ' by a single Read.
        Dim fileLen As Long
2:      fileLen = fs.Length
3:      ReDim myData(fileLen - 1)
4:      fs.Read(myData, 0, fileLen)
5:      fs.Close()
6:      Dim web As SPWeb = New SPSite(siteURL).OpenWeb()
        ' SPSite accepts the full destination URL, OpenWeb returns the web holding it, and
        ' GetFolder then resolves the folder from that same URL.
        Dim Folder As SPFolder
7:      Folder = web.GetFolder(siteURL)
        ' File URLs are web-relative. A web's own root folder has an empty Url, so its files
        ' take no leading "/".
        Dim LStrFolderUrl As String = IIf(Folder.Url = "", "", Folder.Url + "/")
8:      If Not Folder.Exists Then
            ' The destination URL is used as the message box caption so the user sees which path
            ' was not found.
            MessageBox.Show("Unable to find the destination folder. Ensure the folder exists.", siteURL, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            blnCloseForm = False
            Exit Sub
        End If
9:      If optDontOverwrite.Checked = True Then
10:         If Not web.GetFile(LStrFolderUrl + txtExportFileName.Text & "." & format).Exists Then
11:             web.Files.Add(LStrFolderUrl + Mid(srcFile, InStrRev(srcFile, "\") + 1), myData, True)
                MessageBox.Show("Published successfully", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Information)
                blnCloseForm = True
            Else
                ' With "Don't overwrite", an existing file blocks the upload entirely and the
                ' dialog stays open so another name can be chosen.
                MessageBox.Show("File " & GObjGlobal.Quotes(txtExportFileName.Text & "." & cmbFileType.Text) & " already exists in " & GObjGlobal.Quotes(txtExportTo.Text), "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Information)
                blnCloseForm = False
            End If
20:     ElseIf optOverwrite.Checked = True Then
21:         If web.GetFile(LStrFolderUrl + txtExportFileName.Text & "." & format).Exists Then
                ' The existing file is removed by its leaf name from the folder's own file
                ' collection before the new bytes are added.
                web.GetFolder(Folder.Url).Files.Delete(txtExportFileName.Text & "." & format)
12:             web.Files.Add(LStrFolderUrl + Mid(srcFile, InStrRev(srcFile, "\") + 1), myData, True)
                MessageBox.Show("Published successfully", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Information)
                blnCloseForm = True
            Else
                ' With no existing file, overwriting reduces to a plain add.
                web.Files.Add(LStrFolderUrl + Mid(srcFile, InStrRev(srcFile, "\") + 1), myData, True)
                MessageBox.Show("Published successfully", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Information)
                blnCloseForm = True
            End If
        ElseIf optCreateNewVersion.Checked = True Then
            ' With "Create a new version", an existing file is replaced through Add with overwrite
            ' set, and the library's versioning settings decide whether the earlier content is
            ' kept.
            If web.GetFile(LStrFolderUrl + txtExportFileName.Text & "." & format).Exists Then
                ' A file checked out by anyone blocks replacement, and the user is asked to check
                ' it in and publish again.
                If web.GetFile(LStrFolderUrl + txtExportFileName.Text & "." & format).CheckOutStatus = SPFile.SPCheckOutStatus.None Then
18:                 web.Files.Add(LStrFolderUrl + Mid(srcFile, InStrRev(srcFile, "\") + 1), myData, True)
19:                 MessageBox.Show("Published successfully", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    blnCloseForm = True
                Else
                    MessageBox.Show("File " & GObjGlobal.Quotes(txtExportFileName.Text & "." & cmbFileType.Text) & " already exists in " & GObjGlobal.Quotes(txtExportTo.Text) & " and is checked out. Please check-in the file and re-publish the report.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    blnCloseForm = False
                End If
            Else
                web.Files.Add(LStrFolderUrl + Mid(srcFile, InStrRev(srcFile, "\") + 1), myData, True)
                MessageBox.Show("Published successfully", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Information)
                blnCloseForm = True
            End If
        End If
        ' The web is closed and disposed only on paths that reach this point.
        web.Close()
        web.Dispose()
        web = Nothing
        GC.Collect()
        Exit Sub
ErrUploadFile:
        ' The destination URL is added to the log entry so a failed publish can be matched to its
        ' target.
        GObjGlobal.Log_Error(Me.Name, Reflection.MethodInfo.GetCurrentMethod().Name, Err.Erl.ToString, Err.Number, Err.Description, "Publish - " & siteURL)
        ' A failed step ends the upload: the failure is shown and the dialog stays open.
        ShowMessage("Unable to publish the report.", MessageBoxIcon.Warning)
        blnCloseForm = False
    End Sub

    Private Sub cmbFileType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFileType.SelectedIndexChanged
        ' Choosing MDB enables the table name and fills in a default from the report name, file
        ' name and URL; any other format disables and clears it.
        If cmbFileType.Text = "MDB" Then
            lblTableName.Enabled = True
            txtTableName.Enabled = True
            txtTableName.Text = GetTableName(strReportName, strFileName, MStrURL)
        Else
            lblTableName.Enabled = False
            txtTableName.Enabled = False
            txtTableName.Text = ""
        End If
    End Sub
End Class
