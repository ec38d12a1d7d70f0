''' <summary>
''' Copies an existing custom report under a new name typed into the dialog. The OK handler trims
''' both names and checks the new one: it must not be empty, must not contain forbidden characters,
''' must not be a reserved standard-report name, and must not already be in tblReportHdr. It then
''' opens one connection on the filter database and inserts a header row that carries the source's
''' SrcReportKey and ReportImage. After closing those recordsets, it passes the same connection to
''' CopyReportDetails, which duplicates the source's tblReportTabs rows. Errors in the helper are
''' logged and re-raised, so the handler logs them again, closes what it opened and leaves the
''' dialog open.
''' </summary>
Public Class frmCopyCustomReport

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        Dim lObjCn As Object
        Dim lObjRsOld As Object
        Dim lObjRsNew As Object
        Dim lStrName As String

        ' Trimming writes back into the text boxes, so every later check and the saved names use
        ' the trimmed text.
        txtSaveAs.Text = Trim(txtSaveAs.Text)
        txtCopy.Text = Trim(txtCopy.Text)
        If Len(txtSaveAs.Text) = 0 Then
            MessageBox.Show("Enter the report name.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtSaveAs.Focus()
            Exit Sub
        Else
            If Not ValidName(txtSaveAs.Text) Then
                MessageBox.Show("Report name cannot contain any of the following characters: " & vbCrLf & "/\|<>*?:" & Chr(34), "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                txtSaveAs.Focus()
                Exit Sub
            End If
            ' Lowercasing makes the reserved-name check case-insensitive, e.g. "Portal" becomes
            ' "portal" and is rejected.
            lStrName = LCase(txtSaveAs.Text)
            Select Case lStrName
                Case "single sign-on", "portal", "virtual server", "site", "site/area", "list"
                    MessageBox.Show(GObjGlobal.Quotes(txtSaveAs.Text) & " is reserved for standard reports.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    txtSaveAs.Focus()
                    Exit Sub
                Case Else
            End Select

            Cursor.Current = Cursors.WaitCursor
            ' This lookup runs before the handler opens its own connection, so a duplicate name
            ' stops the copy before anything is written.
            If GObjGlobal.HasData("Select Reportname from tblReportHdr where ReportName =" & GObjGlobal.Quotes(txtSaveAs.Text), GStrFilterDBName) Then
                Cursor.Current = Cursors.Default
                MessageBox.Show("The report with the name " & GObjGlobal.Quotes(txtSaveAs.Text) & " already exists.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                txtSaveAs.Focus()
                Exit Sub
            End If
        End If

        ' Err.Erl in the handler reports the last numeric label passed, which is why the steps
        ' below carry labels.
        On Error GoTo LocalError
1:      lObjCn = GObjGlobal.OpenConnection(GStrFilterDBName)

2:      lObjRsOld = GObjGlobal.OpenQuery("select * from tblReportHdr Where ReportName=" & GObjGlobal.Quotes(txtCopy.Text), lObjCn)

3:      lObjRsNew = GObjGlobal.OpenQuery("Select * from tblreporthdr Where 1=2", lObjCn)
4:      If Not IsNothing(lObjRsOld) Then
5:          If lObjRsNew.state = 1 Then
6:              With lObjRsNew
                    .AddNew()
                    .Fields("ReportName").Value = txtSaveAs.Text
                    .Fields("Description").Value = txtDescription.Text
                    ' These values come from the current row of the source recordset, which is its
                    ' first row matching the copied name.
                    .Fields("SrcReportKey").Value = lObjRsOld("SrcReportKey").Value
                    .Fields("ReportImage").Value = lObjRsOld("ReportImage").Value
                    .Update()
                End With
            End If
        End If
7:      lObjRsNew.Close()
8:      lObjRsNew = Nothing

9:      lObjRsOld.Close()
10:     lObjRsOld = Nothing

        ' Runs only after the header row is updated and reuses the still-open connection, which is
        ' closed only after it returns.
        Call CopyReportDetails(lObjCn, txtCopy.Text, txtSaveAs.Text)
11:     lObjCn.Close()
12:     lObjCn = Nothing

        Cursor.Current = Cursors.Default
        ' Setting DialogResult closes the modal dialog as OK; the error path never reaches this,
        ' so the dialog stays open after a failure.
        Me.DialogResult = DialogResult.OK
        Exit Sub
LocalError:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Cursor.Current = Cursors.Default
        Resume LocalCleanup
LocalCleanup:
        ' Resume Next lets each Close be attempted even when a recordset or the connection was
        ' never opened.
        On Error Resume Next
        lObjRsNew.Close()
        lObjRsOld.Close()
        lObjCn.Close()
    End Sub

    Private Sub CopyReportDetails(ByVal AObjCn As Object, ByVal AStrOldReportName As String, ByVal AStrNewReportName As String)
        On Error GoTo LocalError
        Dim lObjRsOld As Object
        Dim lObjRsNew As Object
        Dim lIntErrNum As Integer
        Dim lStrErrDesc As String

10:     lObjRsOld = GObjGlobal.OpenQuery("select * from tblReportTabs Where ReportName =" & GObjGlobal.Quotes(AStrOldReportName), AObjCn)
        ' The 1=2 condition returns no rows, giving an empty recordset with the table's columns to
        ' which new rows are added.
        lObjRsNew = GObjGlobal.OpenQuery("select * from tblReportTabs Where 1=2", AObjCn)

20:     While Not lObjRsOld.EOF
            ' State 1 is ADO's open state; rows are added only while the target recordset is open.
            If lObjRsNew.State = 1 Then
                With lObjRsNew
40:                 .AddNew()
                    .Fields("ReportName").Value = AStrNewReportName
                    .Fields("TabTitle").Value = lObjRsOld("TabTitle").Value.ToString
                    .Fields("TabFields").Value = lObjRsOld("TabFields").Value.ToString
80:                 .Update()
                End With
            End If
90:         lObjRsOld.MoveNext()
        End While

100:    lObjRsNew.Close()
110:    lObjRsNew = Nothing

120:    lObjRsOld.Close()
130:    lObjRsOld = Nothing
        Exit Sub
LocalError:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        ' The error details are saved first because Resume and the On Error statements below reset
        ' the Err object.
        lIntErrNum = Err.Number
        lStrErrDesc = Err.Description
        Resume LocalCleanup
LocalCleanup:
        On Error Resume Next
        lObjRsNew.Close()
        lObjRsOld.Close()
        On Error GoTo 0
        ' Re-raising hands the failure to the caller's handler, which logs it again and closes the
        ' shared connection.
        Err.Raise(lIntErrNum, , lStrErrDesc)
    End Sub
End Class
