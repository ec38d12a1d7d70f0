Imports Microsoft.VisualBasic
Imports System
Imports System.IO
Imports System.Windows.Forms
Imports Microsoft.SharePoint
Imports System.drawing
Partial Public Class frmlistdetails
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Pairs a file-type string with a Long count of items of that type.
    ''' </summary>
    Public Structure FileTypeStructure
        Public strFileType As String
        Public lngTypeCount As Long
    End Structure

    ''' <summary>
    ''' Prepares the tab-specific controls before a tab's data is shown. It refills the group-by
    ''' list with the column names that MakeQuery's branches compare against, and shows only the
    ''' panel whose input the tab reads: a top count, a stale threshold or an item count.
    ''' cmbGrpBy.Tag remembers which tab the list was last built for, so a repeated call for the
    ''' same tab keeps the current selection. A rebuilt list has no selection and gets its first
    ''' entry further down.
    ''' </summary>
    Private Sub InitDisplay()
        Dim PropName As String
        Dim pt As System.Drawing.Point
        PropName = PortalTab.SelectedTab.Text

        lblGroupBy.Visible = True
        cmbGrpBy.Visible = True

        'Matching the changes made in groupby combo
        Select Case PropName
            Case "List Templates"
                If cmbGrpBy.Tag <> PropName Then
                    cmbGrpBy.Tag = PropName
                    cmbGrpBy.Items.Clear()
                    cmbGrpBy.Items.Add("Web URL")
                    cmbGrpBy.Items.Add("List Template Title")
                End If
            Case "Newly Added Items"
                If cmbGrpBy.Tag <> PropName Then
                    cmbGrpBy.Tag = PropName
                    cmbGrpBy.Items.Clear()
                    cmbGrpBy.Items.Add("Created Date")
                    cmbGrpBy.Items.Add("Created By")
                End If
            Case "Last Modified Items"
                If cmbGrpBy.Tag <> PropName Then
                    cmbGrpBy.Tag = PropName
                    cmbGrpBy.Items.Clear()
                    cmbGrpBy.Items.Add("Modified Date")
                    cmbGrpBy.Items.Add("Modified By")
                End If
            Case "Last Deleted Items", "Last Deleted Items (Library only)"
                If cmbGrpBy.Tag <> PropName Then
                    cmbGrpBy.Tag = PropName
                    cmbGrpBy.Items.Clear()
                    cmbGrpBy.Items.Add("Deleted Date")
                    cmbGrpBy.Items.Add("Deleted By")
                End If
            Case "List Visits"
                If cmbGrpBy.Tag <> PropName Then
                    cmbGrpBy.Tag = PropName
                    cmbGrpBy.Items.Clear()
                    cmbGrpBy.Items.Add("Item URL")
                    cmbGrpBy.Items.Add("Accessed By")
                    cmbGrpBy.Items.Add("Accessed Date")
                End If
            Case "Date Last Modified"
                If cmbGrpBy.Tag <> PropName Then
                    cmbGrpBy.Tag = PropName
                    cmbGrpBy.Items.Clear()
                    cmbGrpBy.Items.Add("Web URL")
                    cmbGrpBy.Items.Add("Base Template")
                    cmbGrpBy.Items.Add("List Name")
                    cmbGrpBy.Items.Add("Last Modified Date")
                End If
            Case "Version History", "Version History (Library only)"
                If cmbGrpBy.Tag <> PropName Then
                    cmbGrpBy.Tag = PropName
                    cmbGrpBy.Items.Clear()
                    cmbGrpBy.Items.Add("Document URL")
                    cmbGrpBy.Items.Add("Created By")
                    cmbGrpBy.Items.Add("Modified By")
                End If
            ' The group-by controls are hidden here, and the list and its Tag stay as the previous
            ' tab left them; MakeQuery's List Hits Summary branch does not choose its columns by
            ' the group text.
            Case "List Hits Summary"

                lblGroupBy.Visible = False
                cmbGrpBy.Visible = False
            ' Covers the list-level tabs, which group by web, base template or list name; these
            ' are the three strings MakeQuery tests for on those tabs.
            Case Else
                If cmbGrpBy.Tag <> PropName Then
                    cmbGrpBy.Tag = PropName
                    cmbGrpBy.Items.Clear()
                    cmbGrpBy.Items.Add("Web URL")
                    cmbGrpBy.Items.Add("Base Template")
                    cmbGrpBy.Items.Add("List Name")
                End If
        End Select

        ' A freshly filled list has SelectedIndex -1, and selecting entry 0 gives MakeQuery a
        ' group column that one of its branches matches. The hidden List Hits Summary combo is
        ' skipped.
        If cmbGrpBy.Visible Then
            If cmbGrpBy.SelectedIndex = -1 Then
                cmbGrpBy.SelectedIndex = 0
            End If
            cmbGrpBy.Refresh()
        End If

        Select Case PropName
            Case "Top List Items", "Top List Size", "Version History", "Version History (Library only)"
                pnlTopItems.Visible = True
                pnlStale.Visible = False
                pnlItems.Visible = False
            Case "Stale Lists"
                pnlStale.Visible = True
                pnlTopItems.Visible = False
                pnlItems.Visible = False
                ' The operator list starts at its first entry each time Stale Lists is shown;
                ' ComparisonOperator reads this text when MakeQuery adds the day filter.
                cmbopr.SelectedIndex = 0

            Case "Newly Added Items", "Last Modified Items", "List Visits", "Last Deleted Items", "Last Deleted Items (Library only)"

                pnlStale.Visible = False
                pnlTopItems.Visible = False
                ' On these tabs the item-count panel sits at x=488, beside the visible group-by
                ' controls.
                pt = New System.Drawing.Point(488, 31)
                pnlItems.Location = pt
                pnlItems.Visible = True
            Case "List Hits Summary"

                pnlStale.Visible = False
                pnlTopItems.Visible = False
                ' With the group-by controls hidden on this tab, the same panel is placed further
                ' left, at x=288.
                pt = New System.Drawing.Point(288, 34)
                pnlItems.Location = pt
                pnlItems.Visible = True
            Case Else
                pnlStale.Visible = False
                pnlTopItems.Visible = False
                pnlItems.Visible = False
        End Select
    End Sub

    ''' <summary>
    ''' Collects data for the selected tab through ARKSPSupport.List and renders it with BuildQuery.
    ''' It then records each permission failure for the list in tblErrorReport, once per report, tab
    ''' and URL, and offers the error report. Any runtime error is logged and execution resumes at
    ''' the next statement, so later steps still run after a failed one.
    ''' </summary>
    Public Sub GetInfo()
        On Error GoTo ERR_Renamed
        Dim objrep As ARKSPSupport.List
        Dim blnIsInError As Boolean
        Dim objConn, rs As Object
        Dim arr1 As Object
        Dim i As Short
        Dim objfrmErrMsg As frmErrorMessage
        Dim objfrmError As frmErrorReport

        Dim strListString As String

        ' Objfrm is pointed at this form before BeginActivity; EndActivity is called on both the
        ' early exit and the normal exit, keeping the two paired.
        Objfrm = Me
        Refresh()
        BeginActivity()
        ' Only Tag values 1 to 4 change MIType, and any other Tag keeps the previous scope.
        ' MakeQuery reads MIType to choose between exact-site, prefix and item-URL filters.
        If txtURL.Tag = 1 Then
            MIType = 1
        End If
        If txtURL.Tag = 2 Then
            MIType = 2
        End If
        If txtURL.Tag = 3 Then
            MIType = 3
        End If
        If txtURL.Tag = 4 Then
            MIType = 4
        End If
        ' Scope 1 needs the list itself. When GetListFromUrl finds none, the grid is cut to its
        ' header row and no collection runs.
        If txtURL.Tag = 1 Then
            List = GetListFromUrl(Path, True)
            If List Is Nothing Then
                VSFlexGrd.Rows = 1
                EndActivity()
                Exit Sub
            End If
        End If
1:
        ' The numbered labels feed Err.Erl: an error logged by the handler reports the last label
        ' passed (0 before label 1), which narrows down where collection failed.
        MStrTable = ARKSPSupport.clsInfo.GetTableName(MStrStdRepName, PortalTab.SelectedTab.Text, MBlnIsArea)

5:
        objrep = ARKSPSupport.clsInfo.GetInstance(False, MStrStdRepName, GObjGlobal, GStrDBName, MIType, MBlnIsArea, MStrUrl, GObjInputInfo.ListType, intItems)
8:
        ' The tab name must be set before GetDetails so that the collector works on that tab.
        objrep.SetTabName(PortalTab.SelectedTab.Text)
9:
        objrep.GetDetails()
        ' PermErrors is read before the collector is released. It is a comma-separated URL list
        ' that is split further down.
        strListString = objrep.PermErrors
        objrep = Nothing
        ' Writes the current count values back into the input box of the panel each tab shows,
        ' using the same tab grouping as InitDisplay. The visible number then matches
        ' intTopListItems, intStaleList or intItems.
        Select Case PortalTab.SelectedTab.Text
            Case "Top List Items", "Top List Size", "Version History", "Version History (Library only)"
                txtNumrec.Text = intTopListItems
                txtNumrec.Refresh()
            Case "Stale Lists"
                txttop.Text = intStaleList
                txttop.Refresh()
            Case "Newly Added Items", "Last Modified Items", "List Visits", "List Hits Summary", "Last Deleted Items", "Last Deleted Items (Library only)"
                txtItems.Text = intItems
                txtItems.Refresh()
            Case Else

        End Select
        blnCanFilter = True
        BuildQuery()
        VSFlexGrd.Select()
        ' The message form is created even when it is not shown, so the DialogResult check below
        ' still works. A form that was never shown keeps DialogResult.None, and the error report
        ' is skipped.
        objfrmErrMsg = New frmErrorMessage
        If strListString <> "" Then
            ' A width of 55 makes the first status panel visible as an error indicator; the dialog
            ' itself appears only when CanShowDialog allows it.
            MDIform.Status.Panels(0).Width = 55
            If CanShowDialog Then
                objfrmErrMsg.ShowDialog()
            End If
        End If
        blnIsInError = False
        ' Without a connection to the filter database, both the scan of the error table and the
        ' recording of new errors are skipped.
        objConn = GObjGlobal.OpenConnection(GStrFilterDBName)

        If objConn IsNot Nothing Then
            ' Rows saved earlier for the same report, tab and RefURL also turn on the indicator,
            ' even when this run found no new permission errors. State 1 is taken as an open
            ' recordset, and the scan walks the whole table.
            rs = GObjGlobal.OpenQuery("Select * from tblErrorReport", objConn)
            If rs.State = 1 Then
                Do Until rs.Eof
                    If (rs.Fields("ReportCategory").value = MStrRepName) And (rs.Fields("ReportName").value = PortalTab.SelectedTab.Text) And (rs.Fields("RefURL").value = Path) Then
                        MDIform.Status.Panels(0).Width = 55
                        Exit Do
                    Else
                        rs.MoveNext()
                    End If
                Loop
            End If
            rs.Close()
            rs = Nothing
            ' The loop stops at UBound - 1, so the last piece is not processed. For example,
            ' "u1,u2," splits into three pieces and only u1 and u2 are checked.
            arr1 = Split(strListString, ",")
            For i = 0 To UBound(arr1) - 1
                blnIsInError = False
                ' The table is reopened for each URL so that rows added for earlier URLs in this
                ' same loop are seen, which keeps one row per report, tab and URL.
                rs = GObjGlobal.OpenQuery("Select * from tblErrorReport", objConn)
                If rs.State = 1 Then
                    Do Until rs.Eof
                        If (rs.Fields("ReportCategory").value = MStrRepName) And (rs.Fields("ReportName").value = PortalTab.SelectedTab.Text) And (rs.Fields("URL").value = arr1(i).ToString) Then
                            blnIsInError = True
                            Exit Do
                        Else
                            rs.MoveNext()
                        End If
                    Loop
                    If blnIsInError = False Then
                        ' A new row stores the list name and the failing URL. Its solution text
                        ' names the current Windows user and the rights ListPermCheck lists for
                        ' the tab. RefURL is set to Path, which is what the first scan matches on,
                        ' and Type is 0.
                        rs.AddNew()
                        rs.Fields("ReportCategory").value = MStrRepName
                        rs.Fields("ReportName").value = PortalTab.SelectedTab.Text
                        rs.Fields("Name").value = MStrListName
                        rs.Fields("URL").value = arr1(i).ToString
                        rs.Fields("Solution").value = "Ensure " & GObjGlobal.Quotes(Environment.UserDomainName & "\" & Environment.UserName) & " has the following rights at virtual server level:" & vbCrLf & "    " & ListPermCheck(PortalTab.SelectedTab.Text)
                        rs.Fields("RefURL").value = Path
                        rs.Fields("Type").value = 0
                        rs.Update()
                    End If
                    rs.Close()
                    rs = Nothing
                End If
            Next i
            objConn.Close()
            objConn = Nothing
        End If
        ' Only an OK on the message dialog opens the full error report.
        If objfrmErrMsg.DialogResult = System.Windows.Forms.DialogResult.OK Then
            Cursor.Current = Cursors.WaitCursor
            objfrmError = New frmErrorReport
            objfrmError.ShowDialog()
            Cursor.Current = Cursors.Default
            objfrmError.Dispose()
        End If
        objfrmErrMsg = Nothing
        EndActivity()
        GC.Collect()
        Exit Sub
ERR_Renamed:
        ' After logging, Resume Next continues with the statement after the failing one.
        GObjGlobal.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub
End Class
