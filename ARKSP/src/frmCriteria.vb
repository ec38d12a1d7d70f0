' Edits the filter criteria, grouping and ranking options for the selected row of the owner form's
' criteria grid, then writes them back to that row and, if requested, to rows for other URLs of
' the same report. PrepareForLoad must run after MObjSrcFrm is set. It reads the row's "Tab
' (Report)" label from column 0, its URL from column 1, the saved criteria lines from column 2 and
' the saved options from column 3, and it shows the option panels that suit the report type.
' Criteria lines are added one at a time by AddToCriteria and edited in place by the parenthesis
' and delete buttons. Each line is an optional four-character AND/OR prefix, then a bracketed
' field, an operator and a quoted value. cmdOk checks that parentheses balance, joins the lines
' into GTaskInfo.GStrCriteria and stores them with the option text in columns 2, 3 and 6;
' cmdApplyTo fills cmbtmpURL and MICount, which cmdOk uses to copy the same settings to the
' matching rows.
Imports Microsoft.SharePoint
Imports System.Management
Imports Microsoft.SharePoint.Portal.SingleSignon
Imports ARKSPSupport
Partial Public Class frmCriteria

    ''' <summary>
    ''' Owner form whose grids are read and written here; it must be assigned before PrepareForLoad,
    ''' because every grid access goes through MObjSrcFrm.grdCriteria and its current Row.
    ''' </summary>
    Public MObjSrcFrm As frmTask
    ''' <summary>
    ''' Number of extra URLs chosen in the Apply To dialog and held in cmbtmpURL. cmdOk copies the
    ''' settings to other grid rows only when this is above zero, and it is reset each time that
    ''' dialog is confirmed.
    ''' </summary>
    Private MICount As Integer = 0

  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

  End Sub

  ''' <summary>
  ''' Removes one closing parenthesis from the end of the selected line, so each click undoes one
  ''' cmdCls click; a line not ending in ")" is left unchanged.
  ''' </summary>
  Private Sub cmdClsDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdclsDel.Click
    ' A line whose quoted value closes the text ends with "'", so only parentheses added after the
    ' value are removed here.
    If lstCriteria.SelectedItem.ToString.EndsWith(")") Then
      lstCriteria.Items(lstCriteria.SelectedIndex) = Mid(CType(lstCriteria.SelectedItem, System.String), 1, _
      Len(lstCriteria.SelectedItem) - 1)
    End If

  End Sub

  ''' <summary>
  ''' Empties the filter and returns the buttons to their start state. The next item added carries
  ''' no AND prefix, so the AND button gets its "Add to Filter" caption back, and OR is disabled
  ''' because a first line cannot start with a conjunction.
  ''' </summary>
  Private Sub cmdClr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClr.Click
    lstCriteria.Items.Clear()
    cmdAND.Text = "&Add to Filter"
    cmdOR.Enabled = False
    cmdOpen.Enabled = False
    cmdCls.Enabled = False
    cmdOpenDel.Enabled = False
    cmdclsDel.Enabled = False
    cmdDel.Enabled = False
    cmdClr.Enabled = False
    ' Returns focus to the field list so a new condition can be built at once.
    ActiveControl = cmbField
  End Sub

  ''' <summary>
  ''' Opens a group by inserting "(" right after the four-character conjunction prefix, or at the
  ''' very start of a first line. Repeated clicks nest, so "AND [F] = 'x'" becomes "AND ([F] = 'x'"
  ''' and then "AND (([F] = 'x'".
  ''' </summary>
  Private Sub cmdOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOpen.Click
    Dim lStrTemp As String
    If CType(lstCriteria.SelectedItem, String).StartsWith("OR  ") Then
      ' Replace with start 1 and count 1 changes only the first match, which the StartsWith test
      ' proves is the prefix itself, so any "OR  " inside the value is untouched.
      lStrTemp = Replace(CType(lstCriteria.SelectedItem, String), "OR  ", "OR  (", 1, 1)
    ElseIf CType(lstCriteria.SelectedItem, String).StartsWith("AND ") Then
      lStrTemp = Replace(CType(lstCriteria.SelectedItem, String), "AND ", "AND (", 1, 1)
    Else : lStrTemp = "(" & lstCriteria.SelectedItem
    End If
    ' Writing back through the Items indexer keeps the line at the same position in the list.
    lstCriteria.Items(lstCriteria.SelectedIndex) = lStrTemp
  End Sub

  ''' <summary>
  ''' Appends one ")" after the quoted value; CountParanthesis counts these trailing characters when
  ''' OK is pressed.
  ''' </summary>
  Private Sub cmdCls_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCls.Click
    lstCriteria.Items(lstCriteria.SelectedIndex) = lstCriteria.SelectedItem & ")"
  End Sub

  ''' <summary>
  ''' Reverses cmdOpen by removing one "(" at the position cmdOpen inserts it: character 5 for a
  ''' prefixed line, character 1 otherwise. If there is no "(" at that exact spot the line stays as
  ''' it is.
  ''' </summary>
  Private Sub cmdOpenDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOpenDel.Click
    Dim lintIndex As Integer
    Dim lstrTempCriteria As String
    Dim lblnIsFirst As Boolean
    ' Quick exit when the line holds no "(" at all, so nothing is rebuilt.
    If InStr(CType(lstCriteria.SelectedItem, String), "(") = 0 Then Exit Sub
    If (CType(lstCriteria.SelectedItem, System.String).StartsWith("OR  ") _
    Or CType(lstCriteria.SelectedItem, System.String).StartsWith("AND ")) Then
      ' Prefixes are always four characters ("AND " or "OR  " padded), so the group's opening
      ' parenthesis, if any, is character 5.
      If Mid(CType(lstCriteria.SelectedItem, System.String), 5, 1) <> "(" Then
        Exit Sub
      Else
        ' Keeps the prefix (characters 1 to 4) and joins it to everything from character 6,
        ' dropping the single "(" at 5. For example, "OR  (([F] = 'x'" becomes "OR  ([F] = 'x'".
        lstrTempCriteria = Mid(CType(lstCriteria.SelectedItem, System.String), 1, 4)
        lstrTempCriteria = lstrTempCriteria & Mid(CType(lstCriteria.SelectedItem, System.String), 6)
      End If
    Else
      ' An unprefixed line can only be the first one, and its opening parenthesis must be
      ' character 1.
      If Not CType(lstCriteria.SelectedItem, System.String).StartsWith("(") Then Exit Sub
      lstrTempCriteria = Mid(CType(lstCriteria.SelectedItem, System.String), 2)
    End If
    lstCriteria.Items(lstCriteria.SelectedIndex) = lstrTempCriteria
  End Sub

  ''' <summary>
  ''' Deletes the selected line, then repairs the list so it never starts with a conjunction.
  ''' </summary>
  Private Sub cmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDel.Click
    Dim lintSelectedItem As Integer
    ' The index is saved before removal so the selection can move to the previous line afterwards.
    lintSelectedItem = lstCriteria.SelectedIndex
    lstCriteria.Items.RemoveAt(lstCriteria.SelectedIndex)
    ' With the list empty, the buttons go back to the same state cmdClr sets.
    If lstCriteria.Items.Count = 0 Then
      cmdAND.Text = "&Add to Filter"
      cmdOR.Enabled = False
      cmdOpen.Enabled = False
      cmdCls.Enabled = False
      cmdOpenDel.Enabled = False
      cmdclsDel.Enabled = False
      cmdDel.Enabled = False
      cmdClr.Enabled = False
      Exit Sub
    Else
      ' Selects the line above the deleted one, or the new first line when the first was deleted;
      ' for example, deleting index 3 selects index 2 and deleting index 0 selects index 0.
      lstCriteria.SelectedIndex = IIf(lintSelectedItem = 0, 0, lintSelectedItem - 1)
    End If
    ' Only the first line is checked. When the old first line was deleted, the new first line
    ' still carries the AND/OR it had as a follower, and that prefix is stripped here.
    If Not (CType(lstCriteria.Items(0), String).StartsWith("AND ") Or _
    CType(lstCriteria.Items(0), String).StartsWith("OR  ")) Then Exit Sub
    If CType(lstCriteria.Items(0), String).StartsWith("AND ") Then
      ' Removing the prefix leaves any group parenthesis, so "AND ([F] = 'x'" becomes "([F] =
      ' 'x'", which is the form cmdOpenDel and CountParanthesis expect for a first line.
      lstCriteria.Items(0) = Replace(CType(lstCriteria.Items(0), String), "AND ", "", 1, 1)
    End If
    If CType(lstCriteria.Items(0), String).StartsWith("OR  ") Then
      lstCriteria.Items(0) = Replace(CType(lstCriteria.Items(0), String), "OR  ", "", 1, 1)
    End If
  End Sub

  ''' <summary>
  ''' One handler serves both buttons. AND adds "AND" only when lines already exist, so the first
  ''' condition gets no prefix. OR always passes "OR", which is why the OR button stays disabled
  ''' while the list is empty.
  ''' </summary>
  Private Sub cmdAND_OR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAND.Click, cmdOR.Click
    AddToCriteria(IIf(sender Is cmdAND, IIf(lstCriteria.Items.Count > 0, "AND", ""), "OR"))
  End Sub

  ''' <summary>
  ''' Validates the option boxes, checks parenthesis balance, then stores the criteria and options
  ''' in the owner's grid and closes with OK. The numeric labels inside this method feed Err.Erl in
  ''' the error handler, so a logged failure names the last labelled step it passed.
  ''' </summary>
  Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
    Dim lintCount As Integer
    Dim lintCount2 As Integer
    Dim lintParaRightCnt As Integer
    Dim lintParaLeftCnt As Integer

    ' Any runtime error jumps to the handler at the end, which logs the error and releases the
    ' window lock but leaves the dialog open.
    On Error GoTo Err_Renamed
    If pnlLast_N_Days.Visible = True Then
      ' The text is compared with 30 numerically through late binding, so "45" is rejected while
      ' "7" passes; the box accepts only digits through txt_N_Days_KeyPress.
      If txt_N_Days.Text > 30 Then
        MessageBox.Show("Value should be less than or equal to 30.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Exit Sub
      End If
    End If

    If pnlStale.Visible Then
      ' txtDays and txtRankTop filter keys with Char.IsNumber, which also admits Unicode numeric
      ' characters beyond 0 to 9, so IsNumeric re-checks them here before anything is saved.
      If Not IsNumeric(txtDays.Text) Then
        MessageBox.Show("Enter a valid number.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Exit Sub
      End If
    End If

    If pnlTopRank.Visible Then
      If Not IsNumeric(txtRankTop.Text) Then
        MessageBox.Show("Enter a valid number.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Exit Sub
      End If
    End If

    ' The checks above exit before this point, so only the steps below need the cursor and the
    ' window lock restored on each exit.
    Cursor.Current = Cursors.WaitCursor
    ' Suspends redrawing of this window while the owner grid is rewritten; every later exit,
    ' including the error handler, calls LockWindowUpdate(0) to release it.
    LockWindowUpdate(Handle.ToInt32)

    Dim lintCntrCount As Integer = 0
    Dim lintCntrCount_PC As Integer = 0
    Dim lArrCriteria() As String
    Dim lintArrCount As Integer

    ' Cleared so that the joining loop below can tell its first line, which gets no leading line
    ' break, from the rest.
    GTaskInfo.GStrCriteria = ""

    'Check for parenthesis. For every "(" there should be ")"
1:  For lintCount = 0 To lstCriteria.Items.Count - 1
2:    lintCntrCount += CountParanthesis(CType(lstCriteria.Items(lintCount), String), "(")
3:    lintCntrCount_PC += CountParanthesis(CType(lstCriteria.Items(lintCount), String), ")")
      ' A running excess of ")" over "(" means a group closed before it opened. Stopping here
      ' keeps the totals unequal, so the mismatch message below is shown even if later lines would
      ' even the counts.
      If lintCntrCount_PC > lintCntrCount Then Exit For
4:  Next
    ' For example, lines "([A] = '1'" and "OR  [B] = '2')" give one opening and one closing, which
    ' passes, while "[A] = '1')" alone gives 0 against 1 and is rejected.
    If lintCntrCount <> lintCntrCount_PC Then
5:    MessageBox.Show("Paranthesis Mismatch", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
      ' The lock and cursor are restored before the early exit because this path skips the normal
      ' exit code.
      LockWindowUpdate(0)
6:    Cursor.Current = Cursors.Default
      Exit Sub
    End If

7:  For lintCount = 0 To lstCriteria.Items.Count - 1
8:    GTaskInfo.GStrCriteria = IIf(GTaskInfo.GStrCriteria = "", _
      CType(lstCriteria.Items(lintCount), String), GTaskInfo.GStrCriteria & vbCrLf & CType(lstCriteria.Items(lintCount), String))
9:  Next lintCount

    'For Virtual Server and Site and List
12: If LblRepName.Tag = "VIRTUALSERVER" Or LblRepName.Tag = "SITE" Or LblRepName.Tag = "LIST" Then
14:   MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 2) = GTaskInfo.GStrCriteria
      ' Column 3 holds the raw option values that LoadCriteriaDatas reads back, and column 6 holds
      ' the readable summary. The panel that is visible decides which values are written first.
      If pnlGroupBy.Visible Then
        MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 3) = cmbGrpBy.Text
        MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 6) = "Group By: " & cmbGrpBy.Text
      ElseIf pnlTopRank.Visible Then
        MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 3) = txtRankTop.Text
        MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 6) = "Rank Top " & txtRankTop.Text & " Records"
      ElseIf pnlStale.Visible Then
        MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 3) = cmbStaleOperator.Text & vbCrLf & txtDays.Text
        MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 6) = "Stale Lists " & cmbStaleOperator.Text & " " & txtDays.Text & " Days"
      Else
        MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 3) = ""
        MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 6) = ""
      End If
      ' Report-specific formats then overwrite columns 3 and 6 with several values separated by
      ' CRLF. StartsWith("Last Deleted Items") also matches the "(Library only)" variant. For
      ' example, group "Created By" with 14 days stores "Created By" CRLF "14".
      If MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 0).ToString.StartsWith("Newly Added Items") _
      Or MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 0).ToString.StartsWith("Last Modified Items") _
      Or MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 0).ToString.StartsWith("List Visits") _
      Or MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 0).ToString.StartsWith("Last Deleted Items") Then
        MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 3) = cmbGrpBy.Text & vbCrLf & txt_N_Days.Text
        MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 6) = "Group By: " & cmbGrpBy.Text _
        & vbCrLf & vbCrLf & "In Last " & txt_N_Days.Text & " Days"
      ElseIf MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 0).ToString.StartsWith("List Hits Summary") Then
        MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 3) = txt_N_Days.Text
        MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 6) = "In Last " & txt_N_Days.Text & " Days"
      ElseIf MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 0).ToString.StartsWith("Stale Lists") Then
        ' The stale-list format keeps three parts (group, operator, days), which LoadCriteriaDatas
        ' reads back as indexes 1 and 2 for the operator and days.
        MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 3) = cmbGrpBy.Text & vbCrLf & cmbStaleOperator.Text & vbCrLf & txtDays.Text
        MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 6) = "Group By: " & cmbGrpBy.Text & vbCrLf & vbCrLf _
             & "Stale Lists " & cmbStaleOperator.Text & " " & txtDays.Text & " Days"
      ElseIf MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 0).ToString.StartsWith("Version History") _
      Or MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 0).ToString.StartsWith("Top List Size") _
      Or MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 0).ToString.StartsWith("Top List Items") Then
        ' Rank-type reports store group and rank count, for example "Web URL" CRLF "25", read back
        ' as indexes 0 and 1.
        MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 3) = cmbGrpBy.Text & vbCrLf & txtRankTop.Text
        MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 6) = "Group By: " & cmbGrpBy.Text & vbCrLf & vbCrLf & "Top " & txtRankTop.Text & " Records"
      End If

      'For reports like 'Portal Users','Site Users','Site Groups','Page Visits' 'Site Visitors'
    ElseIf MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 0) = LblTab.Text & " (" & LblRepName.Text & ")" Then
16:   MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 2) = GTaskInfo.GStrCriteria
      ' Other report types are matched only when the row's label equals this dialog's "Tab
      ' (Report)" text, and they keep just a group-by value.
      If pnlGroupBy.Visible Then
        MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 3) = cmbGrpBy.Text
        MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 6) = "Group By: " & cmbGrpBy.Text
      Else
        MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 3) = ""
        MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 6) = ""
      End If
    End If

18: If MICount > 0 Then
19:   For lintCount = 1 To MObjSrcFrm.grdCriteria.Rows - 1
20:     For lintCount2 = 0 To cmbtmpURL.Items.Count - 1
21:       If MObjSrcFrm.grdCriteria.TextMatrix(lintCount, 1) = cmbtmpURL.Items(lintCount2) And _
          MObjSrcFrm.grdCriteria.TextMatrix(lintCount, 0) = LblTab.Text & " (" & LblRepName.Text & ")" Then
22:         MObjSrcFrm.grdCriteria.TextMatrix(lintCount, 2) = GTaskInfo.GStrCriteria
            ' The same column 3 and 6 logic as for the current row, applied to another row whose
            ' URL was chosen in Apply To and whose report label matches this one.
            If pnlGroupBy.Visible Then
              MObjSrcFrm.grdCriteria.TextMatrix(lintCount, 3) = cmbGrpBy.Text
              MObjSrcFrm.grdCriteria.TextMatrix(lintCount, 6) = "Group By: " & cmbGrpBy.Text
            ElseIf pnlTopRank.Visible Then
              MObjSrcFrm.grdCriteria.TextMatrix(lintCount, 3) = txtRankTop.Text
              MObjSrcFrm.grdCriteria.TextMatrix(lintCount, 6) = "Rank Top " & txtRankTop.Text & " Records"
            ElseIf pnlStale.Visible Then
              MObjSrcFrm.grdCriteria.TextMatrix(lintCount, 3) = cmbStaleOperator.Text & vbCrLf & txtDays.Text
              MObjSrcFrm.grdCriteria.TextMatrix(lintCount, 6) = "Stale Lists " & cmbStaleOperator.Text & " " & txtDays.Text & " Days"
            Else
              MObjSrcFrm.grdCriteria.TextMatrix(lintCount, 3) = ""
              MObjSrcFrm.grdCriteria.TextMatrix(lintCount, 6) = ""
            End If
            If MObjSrcFrm.grdCriteria.TextMatrix(lintCount, 0).ToString.StartsWith("Newly Added Items") _
            Or MObjSrcFrm.grdCriteria.TextMatrix(lintCount, 0).ToString.StartsWith("Last Modified Items") _
            Or MObjSrcFrm.grdCriteria.TextMatrix(lintCount, 0).ToString.StartsWith("List Visits") _
            Or MObjSrcFrm.grdCriteria.TextMatrix(lintCount, 0).ToString.StartsWith("Last Deleted Items") Then
              MObjSrcFrm.grdCriteria.TextMatrix(lintCount, 3) = cmbGrpBy.Text & vbCrLf & txt_N_Days.Text
              MObjSrcFrm.grdCriteria.TextMatrix(lintCount, 6) = "Group By: " & cmbGrpBy.Text _
              & vbCrLf & vbCrLf & "In Last " & txt_N_Days.Text & " Days"
              ' Each branch exits the inner URL loop after the first match, since one row has one
              ' URL and needs writing only once.
              Exit For
            ElseIf MObjSrcFrm.grdCriteria.TextMatrix(lintCount, 0).ToString.StartsWith("List Hits Summary") Then
              MObjSrcFrm.grdCriteria.TextMatrix(lintCount, 3) = txt_N_Days.Text
              MObjSrcFrm.grdCriteria.TextMatrix(lintCount, 6) = "In Last " & txt_N_Days.Text & " Days"
              Exit For
            ElseIf MObjSrcFrm.grdCriteria.TextMatrix(lintCount, 0).ToString.StartsWith("Stale Lists") Then
              MObjSrcFrm.grdCriteria.TextMatrix(lintCount, 3) = cmbGrpBy.Text & vbCrLf & cmbStaleOperator.Text & vbCrLf & txtDays.Text
              MObjSrcFrm.grdCriteria.TextMatrix(lintCount, 6) = "Group By: " & cmbGrpBy.Text & vbCrLf & vbCrLf _
                    & "Stale Lists " & cmbStaleOperator.Text & " " & txtDays.Text & " Days"
              Exit For
            ElseIf MObjSrcFrm.grdCriteria.TextMatrix(lintCount, 0).ToString.StartsWith("Version History") _
            Or MObjSrcFrm.grdCriteria.TextMatrix(lintCount, 0).ToString.StartsWith("Top List Size") _
            Or MObjSrcFrm.grdCriteria.TextMatrix(lintCount, 0).ToString.StartsWith("Top List Items") Then
              MObjSrcFrm.grdCriteria.TextMatrix(lintCount, 3) = cmbGrpBy.Text & vbCrLf & txtRankTop.Text
              MObjSrcFrm.grdCriteria.TextMatrix(lintCount, 6) = "Group By: " & cmbGrpBy.Text & _
                    vbCrLf & vbCrLf & "Top " & txtRankTop.Text & " Records"
              Exit For
            End If
            ' Also leaves the URL loop when no report-specific format applied, so the outer loop
            ' moves to the next grid row.
            Exit For
          End If
23:     Next lintCount2
24:   Next
    End If

    ' Column widths are refitted because the criteria and summary texts may have grown or gained
    ' line breaks.
    MObjSrcFrm.grdCriteria.AutoSizeMode = VSFlex7U.AutoSizeSettings.flexAutoSizeColWidth
    MObjSrcFrm.grdCriteria.AutoSize(0, MObjSrcFrm.grdCriteria.Cols - 1)

    With MObjSrcFrm
      ' Calls the owner's after-resize handler directly, with no sender and a synthetic event
      ' built from two zeros, so whatever layout that handler applies also runs after the
      ' programmatic autosize.
      .grdCriteria_AfterUserResize(Nothing, New AxVSFlex7U._IVSFlexGridEvents_AfterUserResizeEvent(0, 0))
    End With

    ' Releases the redraw lock before the dialog closes; setting DialogResult closes the modal
    ' form with OK.
    LockWindowUpdate(0)
    DialogResult = DialogResult.OK
    Cursor.Current = Cursors.Default
    Exit Sub
Err_Renamed:
    ' Logs the form name, the method name, the last numeric label reached, the error number and
    ' the description through the global logger.
    GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, _
    Err.Number, Err.Description, "")
    LockWindowUpdate(0)
  End Sub

  ''' <summary>
  ''' Shows a checklist of the other URLs that carry this same report, so the current criteria can
  ''' later be applied to them, and saves the checked URLs in cmbtmpURL.
  ''' </summary>
  Private Sub cmdApplyTo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApplyTo.Click
    On Error GoTo Err_Renamed
    Dim lobjfrmUrl As frmReportUrl
    Dim LItem As ListViewItem
    Dim lblnSelected As Boolean
    Dim lintCount, lintCount1 As Integer
    Dim lstListView As ListViewItem
    Dim GStrTempCriteria1, GStrTempCriteria4 As String

    Cursor.Current = Cursors.WaitCursor


    ' The dialog is created and configured in code, with one detail column wide enough to show a
    ' URL.
    lobjfrmUrl = New frmReportUrl
    With lobjfrmUrl
      .Text = "Select URL(s)"
      .lblDescription.Text = "Specified criteria will be applied to the selected URL(s) given below. You may click 'Select All' to choose all the URL(s)."
      .LstURL.View = View.Details
      .LstURL.Columns.Add("URL", 342, HorizontalAlignment.Left)
    End With

2:  If LblRepName.Tag = "SITE" Then
      ' Row 0 is the grid header, so scanning starts at 1. Column 0 must equal this report's "Tab
      ' (Report)" label and column 2 supplies the URL.
      For lintCount = 1 To MObjSrcFrm.grdSiteUrl.Rows - 1
        If MObjSrcFrm.grdSiteUrl.TextMatrix(lintCount, 0) = LblTab.Text & " (" & LblRepName.Text & ")" Then
          lblnSelected = False
          For lintCount1 = 0 To lobjfrmUrl.LstURL.Items.Count - 1
            ' Linear duplicate check against the entries already added, so a URL appearing in
            ' several grid rows is listed once.
            If MObjSrcFrm.grdSiteUrl.TextMatrix(lintCount, 2) = lobjfrmUrl.LstURL.Items.Item(lintCount1).Text Then
              lblnSelected = True : Exit For
            End If
          Next
          If lblnSelected = False Then
            ' The current row's own URL (grdCriteria column 1) is left out, since that row is
            ' updated directly by cmdOk.
            If MObjSrcFrm.grdSiteUrl.TextMatrix(lintCount, 2) <> MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 1) Then
              lobjfrmUrl.LstURL.Items.Add(MObjSrcFrm.grdSiteUrl.TextMatrix(lintCount, 2))
            End If
          End If
        End If
      Next lintCount
17:
    ElseIf LblRepName.Tag = "LIST" Then
      ' Same scan over the list URL grid for list-type reports.
      For lintCount = 1 To MObjSrcFrm.GrdListUrl.Rows - 1
        If MObjSrcFrm.GrdListUrl.TextMatrix(lintCount, 0) = LblTab.Text & " (" & LblRepName.Text & ")" Then
          lblnSelected = False
          For lintCount1 = 0 To lobjfrmUrl.LstURL.Items.Count - 1
            If MObjSrcFrm.GrdListUrl.TextMatrix(lintCount, 2) = lobjfrmUrl.LstURL.Items.Item(lintCount1).Text Then
              lblnSelected = True : Exit For
            End If
          Next
          If lblnSelected = False Then
            If MObjSrcFrm.GrdListUrl.TextMatrix(lintCount, 2) <> MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 1) Then
              lobjfrmUrl.LstURL.Items.Add(MObjSrcFrm.GrdListUrl.TextMatrix(lintCount, 2))
            End If
          End If
        End If
      Next lintCount
    ElseIf LblRepName.Tag = "VIRTUALSERVER" Then
      For lintCount = 1 To MObjSrcFrm.grdVirtualServer.Rows - 1
        If MObjSrcFrm.grdVirtualServer.TextMatrix(lintCount, 0) = LblTab.Text & " (" & LblRepName.Text & ")" Then
          ' Rows whose URL is "NA" are skipped for virtual-server reports, so they never become
          ' choices.
          If MObjSrcFrm.grdVirtualServer.TextMatrix(lintCount, 2) <> "NA" Then
            lblnSelected = False
            For lintCount1 = 0 To lobjfrmUrl.LstURL.Items.Count - 1
              If MObjSrcFrm.grdVirtualServer.TextMatrix(lintCount, 2) = lobjfrmUrl.LstURL.Items.Item(lintCount1).Text Then
                lblnSelected = True : Exit For
              End If
            Next
            If lblnSelected = False Then
              If MObjSrcFrm.grdVirtualServer.TextMatrix(lintCount, 2) <> MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 1) Then
                lobjfrmUrl.LstURL.Items.Add(MObjSrcFrm.grdVirtualServer.TextMatrix(lintCount, 2))
              End If
            End If
          End If
        End If
      Next lintCount
28:
    End If

29: GStrTempCriteria1 = ""
30: GStrTempCriteria4 = ""

32: For Each LItem In lobjfrmUrl.LstURL.Items
33:   For lintCount1 = 0 To cmbtmpURL.Items.Count - 1
34:     If LItem.SubItems.Item(0).Text = cmbtmpURL.Items(lintCount1) Then
35:       LItem.Checked = True
36:     End If
37:   Next
38:   lintCount = lintCount + 1
39: Next LItem
    ' lintCount was advanced by the loop above and is reset here, because the loop after the
    ' dialog uses it as the index of the current item.
    lintCount = 0
    ' With nothing to choose, a placeholder line without checkbox is shown and OK and Select All
    ' are unavailable, so the dialog can only be cancelled.
    If lobjfrmUrl.LstURL.Items.Count = 0 Then
      lobjfrmUrl.LstURL.CheckBoxes = False
      lobjfrmUrl.LstURL.Items.Add("No URLs available for this report.")
      lobjfrmUrl.cmdOk.Enabled = False
      lobjfrmUrl.chkSelectAll.Visible = False
    Else
      lobjfrmUrl.LstURL.CheckBoxes = True
      lobjfrmUrl.cmdOk.Enabled = True
      lobjfrmUrl.chkSelectAll.Visible = True
    End If
    ' A confirmed dialog replaces the previous URL selection; a cancelled one leaves cmbtmpURL and
    ' MICount as they were.
    If lobjfrmUrl.ShowDialog = DialogResult.OK Then
41:   cmbtmpURL.Items.Clear()
      ' The count is rebuilt together with cmbtmpURL so the two always agree.
      MICount = 0
42:   For Each LItem In lobjfrmUrl.LstURL.Items
43:     For lintCount1 = 0 To lobjfrmUrl.LstURL.Items.Count - 1
44:       If LItem.Checked Then
45:         cmbtmpURL.Items.Add(lobjfrmUrl.LstURL.Items(lintCount).Text)
46:         MICount = MICount + 1
            Exit For
          End If
48:     Next
        ' lintCount follows the position of LItem, so Items(lintCount) in the inner loop is the
        ' item being checked. The inner loop adds at most one entry, because it exits on the first
        ' pass when the item is checked.
        lintCount = lintCount + 1
49:   Next
      lintCount = 0
50:   If MICount <> 0 Then
        ' Selecting the first saved URL shows one entry in the combo; cmdOk reads all of its items
        ' regardless of the selection.
        cmbtmpURL.SelectedIndex = 0
      End If
    End If
    ' The URL dialog is disposed on both the normal path and the error path.
    lobjfrmUrl.Dispose()
    Cursor.Current = Cursors.Default
    Exit Sub

Err_Renamed:
    GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, _
    Err.Number, Err.Description, "")
    If Not lobjfrmUrl Is Nothing Then lobjfrmUrl.Dispose()
  End Sub

  ''' <summary>
  ''' Lets only digits and control keys such as Backspace into the day-count box, which is why cmdOk
  ''' can compare it numerically.
  ''' </summary>
  Private Sub txt_N_Days_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_N_Days.KeyPress
    If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
      e.Handled = True
    End If
  End Sub

  'To set the operators and values that applies for a particular field
  Private Sub cmbField_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbField.SelectedIndexChanged
    ' The field's name decides the value type. Booleans and time zones allow only = and <>,
    ' numbers and dates add the four ordered comparisons, and any other field is treated as text
    ' with pattern operators.
    Dim strfld As String
    strfld = cmbField.Text
    cmbOperator.Items.Clear()

    ' A field can appear in more than one list (for example "Sub Webs" and "Total Hits" appear
    ' twice in the number list); Select Case uses the first Case that matches.
    Select Case strfld
      'applies only for boolean values in sharepoint lists

      Case "Inherits Security", "Alerts Enabled", "Event Handlers Enabled", "E-Mail Inserts Enabled", "Services Enabled", "Update Support Enabled", "On Quick Launch Bar", "Generate Versions", "Content Approval Required", "Permission Inheritance", "Default", "Required", "Mask Field1", "Mask Field2", "Mask Field3", "Mask Field4", "Mask Field5"
        LblValue.Text = "Value (Boolean format)"
        cmbOperator.Items.Add("=")
        cmbOperator.Items.Add("<>")

        'applies only for numbers
      Case "Port Number", "Sub Webs", "Site Groups", "Alerts", "Maximum Alerts", "Maximum Upload size (MB)", "Security Validation Time-out (mins)", "Current Number of Sites", "Site Level Warning", "Maximum Number of Sites", "Data Source Time-out (secs)", "Limit Response Size (KB)", "Disk Used (in MB)", "Disk Quota (in MB)", "Disk Warning (in MB)", "Web Size (in MB)", "Sub Webs", "Number of Lists", "Number of Alerts", "Number of Users", "Number of Site Groups", "Number of Folders", "Number of Items", "% Space Used in Site Quota", "List Size (MB)", "Number of Columns", "Size (in MB)", "Number of Versions", "Not used (in days)", "Number of Items", "Count", "Number of items", "Number of versions", "Quota (in MB)", "Recent Month Hits", "Total Hits", "Recent Days Hits", "Size (in KB)", "Current Version", "Recent Hits", "Recent Day Hits", "Total Hits", "Page Size (in KB)", "Total Size (in KB)", "Page Hits", "List Hits", "Item Hits", "Total Visit Count", "Visit Count", "Version ID"
        LblValue.Text = "Value (Number format)"
        cmbOperator.Items.Add("=")
        cmbOperator.Items.Add("<>")
        cmbOperator.Items.Add(">")
        cmbOperator.Items.Add(">=")
        cmbOperator.Items.Add("<")
        cmbOperator.Items.Add("<=")

        'applies only for dates
      Case "Last Accessed Date", "Last Modified Date", "Last Deleted Date", "Last Compilation", "Last Rule Update", "Recent Day", "Created On", "Created Date", "Last Modified", "Visited Date", "Deleted Date"
        LblValue.Text = "Value (Date format)"
        cmbOperator.Items.Add("=")
        cmbOperator.Items.Add("<>")
        cmbOperator.Items.Add(">")
        cmbOperator.Items.Add(">=")
        cmbOperator.Items.Add("<")
        cmbOperator.Items.Add("<=")

      Case "Time Zone", "Default Time Zone"
        LblValue.Text = "Value (String format)"
        cmbOperator.Items.Add("=")
        cmbOperator.Items.Add("<>")
    ' Fields not named above fall back to text, so a new field gets the string operators unless it
    ' is added to one of these lists.
    Case Else
        LblValue.Text = "Value (String format)"
        cmbOperator.Items.Add("=")
        cmbOperator.Items.Add("<>")
        cmbOperator.Items.Add("starts with")
        cmbOperator.Items.Add("ends with")
        cmbOperator.Items.Add("like")
        cmbOperator.Items.Add("does not start with")
        cmbOperator.Items.Add("does not end with")
        cmbOperator.Items.Add("not like")
    End Select
    ' The value combo is refilled through FillComboForField for the chosen field after the
    ' operators are set.
    FillComboForField(cmbValue, strfld)
    ' Every branch adds "=" first, so index 0 always preselects equality.
    cmbOperator.SelectedIndex = 0
  End Sub

  ''' <summary>
  ''' For number fields typed by hand, only digits, control keys and "." are accepted; other fields
  ''' allow any key. AddToCriteria still checks IsNumeric, since several dots can be typed.
  ''' </summary>
  Private Sub cmbValue_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbValue.KeyPress
    Dim strfld As String
    strfld = cmbField.Text
    Select Case strfld
      'applies only for numbers
      Case "Port Number", "Sub Webs", "Site Groups", "Alerts", "Maximum Upload size (MB)", "Security Validation Time-out (mins)", "Current Number of Sites", "Site Level Warning", "Maximum Number of Sites", "Data Source Time-out (secs)", "Limit Response Size (KB)", "Disk Used (in MB)", "Disk Quota (in MB)", "Disk Warning (in MB)", "Web Size (in MB)", "Sub Webs", "Number of Lists", "Number of Alerts", "Number of Users", "Number of Site Groups", "Number of Folders", "Number of Items", "% Space Used in Site Quota", "List Size (MB)", "Number of Columns", "Size in (MB)", "Number of Versions", "Not used (in days)", "Number of Items", "Count", "Number of items", "Number of versions", "Quota (in MB)", "Total Hits", "Recent Month Hits", "Recent Day Hits", "Size (in KB)", "Current Version", "Maximum Alerts", "Page Size (in KB)", "Total Size (in KB)"
        If Not (Char.IsDigit(e.KeyChar) Or Char.IsControl(e.KeyChar) Or e.KeyChar = ".") Then e.Handled = True
    End Select
  End Sub

  ''' <summary>
  ''' Limits the rank box to numeric characters and control keys; the stricter IsNumeric check
  ''' happens in cmdOk.
  ''' </summary>
  Private Sub txtRankTop_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtRankTop.KeyPress
    If Not Char.IsNumber(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
      e.Handled = True
    End If
  End Sub

  ''' <summary>
  ''' Same key filter for the stale day count.
  ''' </summary>
  Private Sub txtDays_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDays.KeyPress
    If Not Char.IsNumber(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
      e.Handled = True
    End If
  End Sub

  ''' <summary>
  ''' Enables the grouping and edit buttons once a line is selected. Nothing here disables them,
  ''' which is left to cmdClr, cmdDel and PrepareForLoad.
  ''' </summary>
  Private Sub lstCriteria_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstCriteria.SelectedIndexChanged
    If lstCriteria.SelectedIndex >= 0 Then
      cmdOpenDel.Enabled = True
      cmdclsDel.Enabled = True
      cmdOpen.Enabled = True
      cmdCls.Enabled = True
      cmdDel.Enabled = True
      cmdClr.Enabled = True
    End If
  End Sub

  ''' <summary>
  ''' Fills the dialog from the owner grid's current row: report and tab names, report type, panels
  ''' and group-by choices, saved option values, the field list, saved criteria lines and URL.
  ''' </summary>
  Private Sub LoadCriteriaDatas()
    Dim arrListFields() As String
    Dim arrSplitfields() As String
    Dim lArrCriteria() As String
    Dim lstrRepName, lstrTabname As String
    Dim lstrReportType, lstrFields, StrNextLine As String
    Dim lblnIsBaseTemplate As Boolean
    Dim lintCount As Integer
    Dim lArrCriteriaDesc() As String
    Dim lintArrCount As Integer
    Dim LStrTab As String

    On Error GoTo Err_Renamed
    cmbField.Items.Clear()
    cmbGrpBy.Items.Clear()

    lblnIsBaseTemplate = False

    ' Column 0 has the form "Tab (Report)". LastIndexOf is zero-based and Mid is one-based, so
    ' adding 3 lands on the first character after "(". For "Site Users (Site)", " (" is at 10 and
    ' Mid starts at 13, giving "Site)".
    lstrRepName = Mid(MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 0), _
    MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 0).LastIndexOf(" (") + 3)

    ' Drops the closing parenthesis, so "Site)" becomes "Site".
    lstrRepName = Mid(lstrRepName, 1, Len(lstrRepName) - 1)
    LblRepName.Text = lstrRepName

    ' Takes the text before the last " (" as the tab name; using the last occurrence keeps any
    ' parentheses in the tab name, for example "Web Pages (Site only)".
    lstrTabname = Mid(MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 0), _
    1, MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 0).LastIndexOf(" ("))

    LblTab.Text = lstrTabname
    ' The report type is kept in LblRepName.Tag, where cmdOk and cmdApplyTo read it to decide
    ' which grids and formats apply.
    lstrReportType = clsInfo.GetReportType(GObjGlobal, LblRepName.Text, GStrFilterDBName)
    LblRepName.Tag = lstrReportType

    ' List reports show the group-by panel except for List Hits Summary, and at most one extra
    ' panel (N days, top rank or stale) is brought to the front for the tab.
    If lstrReportType = "LIST" Then
      'For list reports like portal,sites,areas
      pnlGroupBy.Visible = IIf(lstrTabname = "List Hits Summary", False, True)
      pnlTopRank.Visible = False
      pnlStale.Visible = False
      pnlLast_N_Days.Visible = False
      pnlOtherOptions.Visible = True
      Select Case lstrTabname
        Case "List Templates"
          cmbGrpBy.Items.Add("Web URL")
          cmbGrpBy.Items.Add("List Template Title")
          cmbGrpBy.SelectedIndex = 0
          ' Reports that store only a group-by value in column 3 restore it directly into the
          ' combo.
          If MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 3) <> "" Then
            cmbGrpBy.Text = MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 3)
          End If

        Case "Newly Added Items"
          pnlSubOptions.Visible = True
          pnlLast_N_Days.Visible = True
          pnlLast_N_Days.BringToFront()
          cmbGrpBy.Items.Add("Created Date")
          cmbGrpBy.Items.Add("Created By")
          cmbGrpBy.SelectedIndex = 0

        Case "Last Modified Items"
          pnlSubOptions.Visible = True
          pnlLast_N_Days.Visible = True
          pnlLast_N_Days.BringToFront()
          cmbGrpBy.Items.Add("Modified Date")
          cmbGrpBy.Items.Add("Modified By")
          cmbGrpBy.SelectedIndex = 0

        Case "Last Deleted Items (Library only)"
          pnlSubOptions.Visible = True
          pnlLast_N_Days.Visible = True
          pnlLast_N_Days.BringToFront()
          cmbGrpBy.Items.Add("Deleted Date")
          cmbGrpBy.Items.Add("Deleted By")
          cmbGrpBy.SelectedIndex = 0
        Case "List Visits"
          pnlSubOptions.Visible = True
          pnlLast_N_Days.Visible = True
          pnlLast_N_Days.BringToFront()
          cmbGrpBy.Items.Add("Item URL")
          cmbGrpBy.Items.Add("Accessed By")
          cmbGrpBy.Items.Add("Accessed Date")
          cmbGrpBy.SelectedIndex = 0

        Case "Date Last Modified"
          cmbGrpBy.Items.Add("Web URL")
          cmbGrpBy.Items.Add("Base Template")
          cmbGrpBy.Items.Add("List Name")
          cmbGrpBy.Items.Add("Last Modified Date")
          cmbGrpBy.SelectedIndex = 0
          If MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 3) <> "" Then
            cmbGrpBy.Text = MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 3)
          End If

        Case "Version History", "Version History (Library only)"
          pnlSubOptions.Visible = True
          pnlTopRank.Visible = True
          pnlTopRank.BringToFront()
          cmbGrpBy.Items.Add("Document URL")
          cmbGrpBy.Items.Add("Created By")
          cmbGrpBy.Items.Add("Modified By")
          cmbGrpBy.SelectedIndex = 0

        Case "Top List Items", "Top List Size"
          pnlSubOptions.Visible = True
          pnlTopRank.Visible = True
          pnlTopRank.BringToFront()
          cmbGrpBy.Items.Add("Web URL")
          cmbGrpBy.Items.Add("Base Template")
          cmbGrpBy.Items.Add("List Name")
          cmbGrpBy.SelectedIndex = 0

        Case "Stale Lists"
          pnlSubOptions.Visible = True
          pnlStale.Visible = True
          pnlStale.BringToFront()
          cmbGrpBy.Items.Add("Web URL")
          cmbGrpBy.Items.Add("Base Template")
          cmbGrpBy.Items.Add("List Name")
          cmbGrpBy.SelectedIndex = 0

        Case "List Hits Summary"
          pnlLast_N_Days.Visible = True
          pnlLast_N_Days.BringToFront()

        Case Else
          cmbGrpBy.Items.Add("Web URL")
          cmbGrpBy.Items.Add("Base Template")
          cmbGrpBy.Items.Add("List Name")
          cmbGrpBy.SelectedIndex = 0
          If MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 3) <> "" Then
            cmbGrpBy.Text = MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 3)
          End If
      End Select

    ElseIf LblTab.Text = "Portal Users" Then
      'for portal users
      pnlSubOptions.Visible = False
      pnlOtherOptions.Visible = True
      cmbGrpBy.Items.Add("Portal URL")
      cmbGrpBy.Items.Add("Login Name")
      cmbGrpBy.SelectedIndex = 0
      If MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 3) <> "" Then
        cmbGrpBy.Text = MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 3)
      End If

    ElseIf LblTab.Text = "Page Visits" Then
      pnlSubOptions.Visible = False
      pnlOtherOptions.Visible = True
      cmbGrpBy.Items.Add("Virtual Server")
      cmbGrpBy.Items.Add("Page URL")
      cmbGrpBy.Items.Add("User")
      cmbGrpBy.Items.Add("Visited Date")
      cmbGrpBy.SelectedIndex = 0
      If MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 3) <> "" Then
        cmbGrpBy.Text = MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 3)
      End If

    ElseIf LblTab.Text = "Site Users" Then
      pnlOtherOptions.Visible = True
      pnlSubOptions.Visible = False
      cmbGrpBy.Items.Add("Web URL")
      cmbGrpBy.Items.Add("User Name")
      cmbGrpBy.SelectedIndex = 0
      If MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 3) <> "" Then
        cmbGrpBy.Text = MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 3)
      End If

    ElseIf LblTab.Text = "Site Groups" Then
      pnlSubOptions.Visible = False
      pnlOtherOptions.Visible = True
      cmbGrpBy.Items.Add("Web URL")
      cmbGrpBy.Items.Add("Site Group")
      cmbGrpBy.SelectedIndex = 0
      If MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 3) <> "" Then
        cmbGrpBy.Text = MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 3)
      End If

    ElseIf LblTab.Text = "Site Visitors" And lstrReportType = "SITE" Then
      pnlOtherOptions.Visible = True
      pnlSubOptions.Visible = False
      cmbGrpBy.Items.Add("User")
      cmbGrpBy.Items.Add("Web URL")
      cmbGrpBy.SelectedIndex = 0
      If MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 3) <> "" Then
        cmbGrpBy.Text = MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 3)
      End If

    ElseIf LblTab.Text = "Web Pages (Site only)" Or LblTab.Text = "Web Pages" Then
      pnlOtherOptions.Visible = True
      pnlSubOptions.Visible = False
      cmbGrpBy.Items.Add("Web URL")
      cmbGrpBy.Items.Add("Web Page Title")
      cmbGrpBy.Items.Add("Web Part Title")
      cmbGrpBy.SelectedIndex = 0
      If MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 3) <> "" Then
        cmbGrpBy.Text = MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 3)
      End If

    Else
      pnlOtherOptions.Visible = False
      pnlSubOptions.Visible = False
    End If

    ' Reports with several options in column 3 split it on CRLF in the order cmdOk wrote it. The
    ' loops act only on their first pass, because each branch either sets defaults or reads fixed
    ' indexes and exits.
    Select Case LblTab.Text
      Case "Top List Size", "Top List Items", "Version History", "Version History (Library only)"
        txtRankTop.Text = "10"
        If MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 3) = "" Then
          txtRankTop.Text = "10"
        Else
          arrListFields = Split(MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 3), vbCrLf)
          For lintCount = 0 To UBound(arrListFields)
            If UBound(arrListFields) = 0 Then
              cmbGrpBy.SelectedIndex = 0
              txtRankTop.Text = "7"
            Else
              ' For example, "Web URL" CRLF "25" restores group "Web URL" and rank 25, while "Web
              ' URL" CRLF "" falls back to rank 10.
              cmbGrpBy.Text = arrListFields(lintCount)
              txtRankTop.Text = IIf(arrListFields(lintCount + 1) = "", "10", arrListFields(lintCount + 1))
              Exit For
            End If
          Next
        End If

      Case "Stale Lists"
        cmbStaleOperator.Text = ">="
        txtDays.Text = "30"
        If MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 3) = "" Then
          cmbStaleOperator.Text = ">="
          txtDays.Text = "30"
        Else
          ' Stale-list options are stored as group, operator and days, so indexes 1 and 2 hold the
          ' operator and day count, for example "List Name" CRLF ">=" CRLF "45".
          arrListFields = Split(MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 3), vbCrLf)
          For lintCount = 0 To UBound(arrListFields)
            If UBound(arrListFields) = 0 Then
              cmbStaleOperator.Text = ">="
              txtDays.Text = "30"
            Else
              cmbStaleOperator.Text = arrListFields(1)
              txtDays.Text = IIf(arrListFields(2) = "", "30", arrListFields(2))
              Exit For
            End If
          Next
        End If

      Case "Newly Added Items", "Last Modified Items", "List Visits", "Last Deleted Items", "Last Deleted Items (Library only)"
        cmbGrpBy.SelectedIndex = 0
        If MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 3) = "" Then
          txt_N_Days.Text = "7"
        Else
          ' N-day reports store group and day count; an empty count falls back to 7 days.
          arrListFields = Split(MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 3), vbCrLf)
          For lintCount = 0 To UBound(arrListFields)
            If UBound(arrListFields) = 0 Then
              cmbGrpBy.SelectedIndex = 0
              txt_N_Days.Text = "7"
            Else
              cmbGrpBy.Text = arrListFields(lintCount)
              txt_N_Days.Text = IIf(arrListFields(lintCount + 1) = "", "7", arrListFields(lintCount + 1))
              Exit For
            End If
          Next
        End If
      Case "List Hits Summary"
        If MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 3) = "" Then
          txt_N_Days.Text = "7"
        Else
          ' List Hits Summary stores only the day count in column 3, so it is used as it is.
          txt_N_Days.Text = MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 3)
        End If
    End Select

    Select Case LblRepName.Text
      Case "Single Sign-On", "Portal", "Virtual Server", "Site", "Site/Area", "List"
        lblnIsBaseTemplate = False
      Case Else
        lblnIsBaseTemplate = True
    End Select

    ' The field names come back as one "|"-separated string for the report type and tab.
    lstrFields = clsInfo.GetFields(GObjGlobal, lstrReportType, False, LblTab.Text, GStrFilterDBName)

    ' Virtual-server reports get an extra leading "Virtual Server" field.
    If lstrReportType = "VIRTUALSERVER" Then
      lstrFields = "Virtual Server|" & lstrFields
    End If

    ' Field lists containing ";" are not split, which leaves the field combo empty.
    If InStr(lstrFields, ";") = 0 Then
      arrSplitfields = Split(lstrFields, "|")
      For lintCount = 0 To UBound(arrSplitfields)
        ' Names that repeat in the string are added once.
        If Not cmbField.Items.Contains(arrSplitfields(lintCount)) Then
          cmbField.Items.Add(arrSplitfields(lintCount))
        End If
      Next lintCount
    End If
    ' Apply To is hidden for SSO and PORTAL report types, which cmdApplyTo has no URL grid for.
    cmdApplyTo.Visible = Not lstrReportType = "SSO" And Not lstrReportType = "PORTAL"

    ' Selecting the first field raises cmbField_SelectedIndexChanged, which fills the operator and
    ' value lists.
    If cmbField.Items.Count > 0 Then
      cmbField.SelectedIndex = 0
    End If

    StrNextLine = ""
    ' Saved criteria are one line per condition, joined by CRLF in cmdOk, so splitting on CRLF
    ' restores the list exactly.
    If MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 2) <> "" Then
      lArrCriteriaDesc = Split(MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 2), vbCrLf)
      For lintCount = 0 To UBound(lArrCriteriaDesc)
        lstCriteria.Items.Add(lArrCriteriaDesc(lintCount))
      Next lintCount
      StrNextLine = Mid(lArrCriteriaDesc(0), InStr(lArrCriteriaDesc(0), "'") + 1)
      StrNextLine = Strings.Left(StrNextLine, InStr(StrNextLine, "'") - 1)
    End If
    ' Shows the row's URL; the current row's URL is also what cmdApplyTo leaves out of its
    ' choices.
    If MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 1) <> "" Then
      txtURL.Text = MObjSrcFrm.grdCriteria.TextMatrix(MObjSrcFrm.grdCriteria.Row, 1)
    Else
      txtURL.Text = ""
    End If
    Exit Sub
Err_Renamed:
    GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, _
    Err.Number, Err.Description, "")
    LockWindowUpdate(0)
  End Sub

  ''' <summary>
  ''' Entry point the owner calls after setting MObjSrcFrm and selecting a grid row. It loads the
  ''' data, then sets the buttons to match whether saved criteria exist.
  ''' </summary>
  Public Sub PrepareForLoad()
    ActiveControl = cmbField
    LoadCriteriaDatas()
    ' The line-editing buttons are disabled first; when saved lines exist, selecting index 0 below
    ' raises lstCriteria_SelectedIndexChanged and enables them again.
    cmdCls.Enabled = False
    cmdDel.Enabled = False
    cmdOpen.Enabled = False
    cmdclsDel.Enabled = False
    cmdOpenDel.Enabled = False

    If lstCriteria.Items.Count = 0 Then
      cmdClr.Enabled = False
      cmdOR.Enabled = False
    ElseIf lstCriteria.Items.Count > 0 Then
      ' With lines present, the next addition needs a conjunction, so the AND caption changes and
      ' OR becomes usable.
      lstCriteria.SelectedIndex = 0
      cmdAND.Text = "'&AND' to Filter"
      cmdOR.Enabled = True
    End If
  End Sub

  ''' <summary>
  ''' Counts one kind of parenthesis on a criteria line from its position, not by searching. Opening
  ''' ones are the characters between the body start and "[", and closing ones are the characters
  ''' after the last "'".
  ''' </summary>
  Private Function CountParanthesis(ByVal AStrSource As String, ByVal AStrSearch As String) As Integer
    Dim lintTempPosition As Integer
    Dim lintBeginPosition As Integer
    ' The body begins at character 5 after a four-character AND/OR prefix and at 1 otherwise. For
    ' "AND (([F] = 'x'" the "[" is at 7, so 7 - 5 gives 2.
    If AStrSearch = "(" Then
      If AStrSource.StartsWith("AND ") Or AStrSource.StartsWith("OR  ") Then
        lintBeginPosition = 5
      Else
        lintBeginPosition = 1
      End If
      lintTempPosition = InStr(AStrSource, "[")
    Else
      ' Lines without a trailing ")" contribute nothing, which also avoids counting characters
      ' after the quote on a plain line.
      If AStrSource.EndsWith(")") = False Then Return 0
      lintTempPosition = Len(AStrSource)
      ' For "[F] = 'x'))" the length is 11 and the last quote is at 9, so 11 - 9 gives 2 closing
      ' parentheses.
      lintBeginPosition = InStrRev(AStrSource, "'")
    End If
    Return (lintTempPosition - lintBeginPosition)

  End Function
  ''' <summary>
  ''' Validates the value for the selected field's type, then appends one criteria line with the
  ''' given conjunction and selects it. On a failed check it shows a message, moves focus to the
  ''' offending control and adds nothing.
  ''' </summary>
  Private Sub AddToCriteria(ByVal AStrStartWith As String)
    Dim lstrVarType As String
    Dim lArrCriteria() As String
    lstrVarType = cmbField.Text
    ' The field lists here decide validation only; they are separate from the operator lists in
    ' cmbField_SelectedIndexChanged.
    Select Case lstrVarType
      Case "Port Number", "Sub Webs", "Site Groups", "Alerts", "Maximum Upload size (MB)", "Current Number of Sites", "Site Level Warning", "Maximum Number of Sites", "Data Source Time-out (secs)", "Limit Response Size (KB)", "Disk Used (in MB)", "Disk Quota (in MB)", "Disk Warning (in MB)", "Web Size (in MB)", "Sub Webs", "Number of Lists", "Number of Alerts", "Number of Users", "Number of Site Groups", "Number of Folders", "Number of Items", "List Size (MB)", "Number of Columns", "Size in (MB)", "Number of Versions", "Not used (in days)", "Number of Items", "Count", "Number of items", "Number of versions", "Quota (in MB)", "Total Hits", "Recent Month Hits", "Recent Day Hits", "Current Version", "Size (in KB)", "Page Size (in KB)", "Total Size (in KB)"
        If Not IsNumeric(cmbValue.Text) Then
          MessageBox.Show("Invalid number", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
          cmbValue.Focus()
          Exit Sub
        End If

      Case "Last Modified Date", "Last Deleted Date", "Last Modified", "Created Date", "Last Modified Date", "Recent Day", "Created On"
        If Not IsDate(cmbValue.Text) Then
          MessageBox.Show("Invalid date", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
          cmbValue.Focus()
          Exit Sub
        End If

      ' These fields accept the words "not applicable" or "not compiled" (any case) in place of a
      ' date, but only with = or <>, since ordering such a word against dates is refused.
      Case "Last Compilation", "Last Rule Update"
        If (LCase(cmbValue.Text) = "not applicable") Or (LCase(cmbValue.Text) = "not compiled") Then
          If cmbOperator.Text <> "=" And cmbOperator.Text <> "<>" Then
            MessageBox.Show("This operator is applicable only for date values.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            cmbOperator.Focus()
            Exit Sub
          End If
        Else
          If Not IsDate(cmbValue.Text) Then
            MessageBox.Show("Invalid date", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            cmbValue.Focus()
            Exit Sub
          End If
        End If

      ' "NA" in any case stands for no quota value and, like the other special words below, works
      ' only with equality operators.
      Case "% Space Used in Site Quota"
        If UCase(cmbValue.Text) = "NA" Then
          If cmbOperator.Text <> "=" And cmbOperator.Text <> "<>" Then
            MessageBox.Show("This operator is applicable only for numeric values.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            cmbOperator.Focus()
            Exit Sub
          End If
        Else
          If Not IsNumeric(cmbValue.Text) Then
            MessageBox.Show("Invalid number", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            cmbValue.Focus()
            Exit Sub
          End If
        End If

      Case "Maximum Alerts"
        If LCase(cmbValue.Text) = "unlimited" Then
          If cmbOperator.Text <> "=" And cmbOperator.Text <> "<>" Then
            MessageBox.Show("This operator is applicable only for numeric values.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            cmbOperator.Focus()
            Exit Sub
          End If
        Else
          If Not IsNumeric(cmbValue.Text) Then
            MessageBox.Show("Invalid number", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            cmbValue.Focus()
            Exit Sub
          End If
        End If

      Case "Security Validation Time-out (mins)"
        If LCase(cmbValue.Text) = "never expires" Then
          If cmbOperator.Text <> "=" And cmbOperator.Text <> "<>" Then
            MessageBox.Show("This operator is applicable only for numeric values.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            cmbOperator.Focus()
            Exit Sub
          End If
        Else
          If Not IsNumeric(cmbValue.Text) Then
            MessageBox.Show("Invalid number", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            cmbValue.Focus()
            Exit Sub
          End If
        End If
    End Select

    ' Once any line exists, the next addition is a conjunction, so the caption changes to AND.
    cmdAND.Text = "'&AND' to Filter"

    ' Padding to four characters turns "OR" into "OR  " and leaves "AND " unchanged, giving every
    ' prefix the fixed width that cmdOpen, cmdOpenDel and CountParanthesis rely on.
    If AStrStartWith <> "" Then AStrStartWith = AStrStartWith.PadRight(4)

    ' For example, AND with field "Port Number", operator ">" and value 80 adds "AND [Port Number]
    ' > '80'"; the first line, with an empty prefix, starts directly with "[".
    lstCriteria.Items.Add(AStrStartWith & "[" & cmbField.Text & "] " & cmbOperator.Text & " '" & cmbValue.Text & "'")

    cmdOR.Enabled = True
    cmdClr.Enabled = True
    ' Selecting the new line raises lstCriteria_SelectedIndexChanged, which enables the editing
    ' buttons for it.
    lstCriteria.SelectedIndex = lstCriteria.Items.Count - 1

  End Sub

End Class
