''' <summary>
''' Collects the destination folder, file name, file type and, for MDB output, a table name, then
''' exports the caller's grid through the exporter object. The caller sets the public fields
''' MObjGrid and MStrURL and calls LoadExportDetails before showing the form, because the OK,
''' file-type and table-name logic all read the names stored there. On OK the input is validated and
''' any clash with an existing table or file is resolved. Criteria text is built from the global
''' Objfrm, and the export then runs in the order OpenExport, Export, CloseExport. DialogResult
''' becomes OK only when all three steps succeed.
''' </summary>
Public Class frmExportOptions

    Public Sub New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#Region "Code Area"

    '/* Variable Declarations
    Dim MStrFileName As String
    ''' <summary>
    ''' Used in the default file name and the suggested table name, and passed to the exporter as
    ''' both a report name and a title.
    ''' </summary>
    Dim MStrReportName As String
    ''' <summary>
    ''' Handed to the exporter unchanged as the data to write. It is never read or checked here.
    ''' </summary>
    Public MObjGrid As Object
    ''' <summary>
    ''' May be set by the caller. If it is still blank when OK is pressed, it is replaced with the
    ''' machine name, and that value stays for later uses such as GetTableName.
    ''' </summary>
    Public MStrURL As String
    '/* End

    ' Purpose:	 Load the form and initialize the properties of the controls.
    Public Sub LoadExportDetails(ByVal FileName As String, ByVal ReportName As String)
        ' Both names are stored so the OK and file-type handlers can use them after this method
        ' returns.
        MStrFileName = FileName
        MStrReportName = ReportName

        txtPath.Text = GStrAppDir & "Export"
        ' Only "/" is replaced, so FileName "a/b" with ReportName "Lists" gives "a_b - Lists - "
        ' followed by the timestamp. Any other forbidden characters stay in the name and are
        ' caught by the OK checks. The "hh" format is a 12-hour clock with no AM/PM marker.
        txtFileName.Text = Replace(MStrFileName, "/", "_") & " - " & MStrReportName & " - " & Date.Now.ToString("MM_dd_yyyy_hh_mm_ss")

        ' Select the first filetype as the default in export options form
        cmbFileType.Text = cmbFileType.Items(0)

        ' If physical folder does not exists, create it.
        If (Not System.IO.Directory.Exists(txtPath.Text)) Then
            ' CreateDirectory also creates any missing parent folders, so the default path exists
            ' before the user sees it.
            System.IO.Directory.CreateDirectory(txtPath.Text)
        End If

        If GVSSEvalType = FENNODEXEvalType.FENNODEXEvalTypeEval Then
            LblEvalInfo.Text = "Note: This evaluation version exports only 10 records."
        Else
            LblEvalInfo.Visible = False
            ' Hiding the note would leave a blank strip, so the form shrinks by the label's height
            ' plus 5 pixels.
            Me.Height = Me.Height - LblEvalInfo.Height - 5
        End If
    End Sub

    ' Purpose:	 Records the path enetered by the user.
    'On successfull selection of a directory, the form is closed. 
    'If directory not specified or incorrect the form is shown again 
    'and focus is set to the path textbox.
    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        ' Any runtime error is logged by ErrHandler and execution continues at the next statement.
        On Error GoTo ErrHandler
        Dim ObjExporter As ARKSPExporter.clsExporter
        Dim i As Integer
        Dim StrFileName, StrFileType, StrPath, StrTableName As String
        Dim StrDBReservedWords As String
        Dim StrfilePath As String
        Dim StrCriteria As String
        Dim StrGroupBy As String
        Dim StrFilter As String
        StrDBReservedWords = "`![]'.""" 'It is necessary to enclose the table name using [ ] to avoid errors in access, this flag is to reject table names containing these characters.

        StrFileName = Trim(txtFileName.Text)
        StrFileType = cmbFileType.Text
        StrPath = Trim(txtPath.Text)
        StrTableName = Trim(txtTableName.Text)

1:      If StrPath.EndsWith("\") Then
            StrPath = Mid(StrPath, 1, Len(StrPath) - 1)
        End If
        If StrPath = "" Then
            MessageBox.Show("Specify a valid export path.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtPath.Focus()
            Exit Sub
        End If
2:      If Not System.IO.Directory.Exists(StrPath) Then
            MessageBox.Show("The given export path does not exist. Select or enter a valid export path.", StrPath, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtPath.Focus()
            Exit Sub
        End If
        If StrFileName = "" Then
            MessageBox.Show("Specify a valid file name.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtFileName.Focus()
            Exit Sub
        End If
        ' Each forbidden character is tested one at a time with InStr, which returns 0 when the
        ' character is absent. A tab in the name is rejected on the first pass. The MDB branch
        ' uses the same set plus ";".
        If StrFileType <> "MDB" Then
3:          For i = 1 To Len("/\|<>*?:""")
4:              If InStr(1, StrFileName, Mid("/\|<>*?:""", i, 1)) <> 0 Or InStr(1, StrFileName, vbTab) > 0 Then
                    MessageBox.Show("File Name cannot contain the following characters: " & vbCrLf & "/\|<>*?:""", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    txtFileName.Focus()
                    Exit Sub
                End If
5:          Next

        Else
            For i = 1 To Len("/\|<>*?:;""")
                If InStr(1, StrFileName, Mid("/\|<>*?:;""", i, 1)) <> 0 Or InStr(1, StrFileName, vbTab) > 0 Then
                    MessageBox.Show("File Name cannot contain the following characters: " & vbCrLf & "/\|<>*?:;""", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    txtFileName.Focus()
                    Exit Sub
                End If
            Next
        End If

        If StrFileType = "MDB" Then
            If StrTableName = "" Then
                MessageBox.Show("Specify a valid table name.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                txtTableName.Focus()
                Exit Sub
            End If

6:          For i = 1 To Len(StrDBReservedWords)
7:              If InStr(1, StrTableName, Mid$(StrDBReservedWords, i, 1)) <> 0 Or InStr(1, StrTableName, vbTab) > 0 Then
                    MessageBox.Show("Table Name cannot contain the following characters: " & vbCrLf & StrDBReservedWords, "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    txtTableName.Focus()
                    Exit Sub
                End If
8:          Next

            ' The comparison is case-insensitive, so "TblHeader" is refused too.
            If (LCase(StrTableName) = "tblheader") Then
                MessageBox.Show(GObjGlobal.Quotes(StrTableName) & " is reserved for " & GObjGlobal.Quotes("ARKSP") & " use. Specify a different name.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                txtTableName.Focus()
                Exit Sub
            End If
        End If

        ' The combo text is used directly as the extension: "C:\Out", "Report" and "CSV" give
        ' "C:\Out\Report.CSV".
        StrfilePath = StrPath & "\" & StrFileName & "." & StrFileType

9:      If System.IO.File.Exists(StrfilePath) Then
            Select Case StrFileType
                Case "MDB"
10:                 If ARKSPSupport.clsInfo.TableExists(GObjGlobal, StrfilePath, StrTableName) Then
                        If MessageBox.Show("A table with the name " & GObjGlobal.Quotes(StrTableName) & " already exists. Do you want to replace it?", "ARKSP", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                            txtTableName.Focus()
                            Exit Sub
                        Else
11:                         If Not DropTable(StrTableName, StrfilePath) Then
                                txtTableName.Focus()
                                Exit Sub
                            End If
                        End If
                    End If
                Case Else
                    If MessageBox.Show("A file with the name " & GObjGlobal.Quotes(StrFileName & "." & StrFileType) & " already exists in the given path. Would you like to replace it?", "ARKSP", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                        Exit Sub
                    End If
            End Select
        End If

        ' '/* Required changes to implement the Enpoint Information to Export
        If Not Objfrm Is Nothing Then
            Select Case LCase(Objfrm.name)
                Case "frmvirtualserversummaryreport"
                    If Objfrm.MIType = 1 Then
                        StrCriteria = "All virtual servers"
                    Else
                        StrCriteria = "Connected virtual server only"
                    End If
                Case "frmsitesareasummary"
                    If Objfrm.MIType = 1 Then
                        StrCriteria = "All sites in virtual server"
                    ElseIf Objfrm.MIType = 2 Then
                        StrCriteria = "Connected site and its sub-sites"
                    ElseIf Objfrm.MIType = 3 Then
                        StrCriteria = "Connected site only"
                    End If
                Case "frmlistdetails"
                    If Objfrm.MIType = 1 Then
                        StrCriteria = "Connected list only"
                    ElseIf Objfrm.MIType = 2 Then
                        StrCriteria = "All lists in the connected site"
                    ElseIf Objfrm.MIType = 3 Then
                        StrCriteria = "All lists in the connected site and its sub-sites"
                    ElseIf Objfrm.MIType = 4 Then
                        StrCriteria = "All sites in virtual server"
                    End If
                Case Else
                    StrCriteria = "Not applicable"
            End Select
            ' The grouping text of the source form goes into the filter string.
            StrFilter = IIf(Objfrm.MStrGrpText = "", "None", "Group by: " & Objfrm.MStrGrpText)
            ' Group-by is always "None" here.
            StrGroupBy = "None"
        End If

        '/* End

        Cursor.Current = Cursors.WaitCursor

        If Trim(MStrURL) = "" Then
            MStrURL = System.Environment.MachineName
        End If
        'Start: export the grid data
20:     ObjExporter = New ARKSPExporter.clsExporter("Admin Report Kit for SharePoint (ARKSP) v4.5", "4.5", GStrLogPath, MStrURL, MStrFileName, StrPath, StrFileName, StrFileType, MObjGrid, Not (GVSSEvalType = FENNODEXEvalType.FENNODEXEvalTypeEval), MStrReportName, StrTableName)
21:     If Not ObjExporter.OpenExport(Nothing) Then
            ShowMessage("An error occured while exporting report header.", MessageBoxIcon.Warning)
        Else
22:         If Not ObjExporter.Export(MStrReportName, "", StrGroupBy, StrCriteria, StrFilter) Then
                ShowMessage("An error occured while exporting report detail.", MessageBoxIcon.Warning)
            Else
23:             If ObjExporter.CloseExport() Then
                    ShowMessage("Exported successfully.", MessageBoxIcon.Information)
                    ' Setting DialogResult closes the modal dialog; on any failure the form stays
                    ' open so the user can change settings and retry.
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Else
                    ShowMessage("An error occured while exporting.", MessageBoxIcon.Warning)
                End If
            End If
        End If
        'End: Export the grid data
        '/* End
        ObjExporter = Nothing
        Cursor.Current = Cursors.Default
        Exit Sub
ErrHandler:
        ' The error is logged with the form and method names; Resume Next then continues after the
        ' failing statement.
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub

    ' The caller never disposes this dialog (see ReleaseOwnedForms).
    Private Sub frmExportOptions_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' This runs on every close, whether the export succeeded or the form was cancelled.
        ReleaseOwnedForms(Me)
    End Sub

    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        FolderBrowserDialog1.Description = "Select the destination folder to export the data."
        ' Show the dialog and get result.
        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
            txtPath.Text = FolderBrowserDialog1.SelectedPath
        End If
        ' Focus moves to OK whether or not a folder was chosen.
        cmdOk.Select()
    End Sub

    Private Sub cmbFileType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFileType.SelectedIndexChanged
        ' Switching to MDB always replaces the table name with a fresh suggestion, discarding any
        ' earlier edit. Other types clear it, so an empty table name reaches the exporter.
        If cmbFileType.Text = "MDB" Then
            lblTableName.Enabled = True
            txtTableName.Enabled = True
            txtTableName.Text = GetTableName(MStrReportName, MStrFileName, MStrURL)
        Else
            lblTableName.Enabled = False
            txtTableName.Enabled = False
            txtTableName.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Returns True only if the connection opened and the drop ran without error. On any failure
    ''' the user has already seen a message, and errors are also logged.
    ''' </summary>
    Private Function DropTable(ByVal AStrTable As String, ByVal AStrPath As String) As Boolean
        On Error GoTo ErrHandler
        ' /* Variable Declarations
        Dim ObjCon As Object
        ' /* End
        DropTable = False
        With GObjGlobal
            '/* Open database connection
1:          ObjCon = .OpenConnection(AStrPath)
2:          If IsNothing(ObjCon) Then
                MessageBox.Show("Unable to open " & .Quotes(AStrPath), "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Function
            End If

            '/* Delete the table if it already exists.
3:          ObjCon.Execute("Drop table [" & AStrTable & "]")
            ObjCon.close()
            ObjCon = Nothing
        End With
        DropTable = True
        Exit Function
ErrHandler:
        ' The database error text is shown so the user can see why the existing table could not be
        ' replaced.
        MessageBox.Show("The following error occurred while overwriting " & GObjGlobal.Quotes(AStrTable) & ": " & vbCrLf & vbCrLf & Err.Description, "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, AStrPath & "\" & AStrTable)
        ObjCon.Close()
        ObjCon = Nothing
    End Function
#End Region

End Class
