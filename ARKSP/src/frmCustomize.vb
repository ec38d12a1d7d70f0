' Lets the user pick which columns and which row values of the current report tab are shown, and
' saves that choice to tblFilter under a key built from the report name and tab text, the path and
' the group-by text, all taken from objfrm. On load, LoadInfo reads any saved choice, fills
' TvFields from the field names of the column query and TvRows from the first field of the row
' query, and uses each node's image index as its check state. The mouse, space-bar and select-all
' handlers only switch that index. OK checks that at least one row is chosen, then calls
' StoreDetails, which relies on the flags and field lists that LoadInfo set earlier. A saved
' record exists only for partial selections, and empty saved lists mean everything is checked.
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports Microsoft.SharePoint.Portal
Imports System.Windows.Forms
Imports System.IO
Imports ARKSPSupport
Public Class frmCustomize
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Row query text from objfrm; the first field of each record becomes one node in TvRows.
    ''' </summary>
    Dim LStrQueryForRows As String
    Dim LStrQueryForCols As String
    ''' <summary>
    ''' Bracketed field names that are always shown; their nodes get image 0 and cannot be toggled.
    ''' </summary>
    Dim LStrDefaultFields As String
    ''' <summary>
    ''' Bracketed field names never listed in TvFields, matched without regard to case.
    ''' </summary>
    Dim LStrExceptionalFields As String
    ''' <summary>
    ''' Set by LoadInfo and read again by the OK check and StoreDetails, so each panel's saving
    ''' logic runs only if that panel was filled.
    ''' </summary>
    Dim LBHasCols As Boolean
    Dim LBHasRows As Boolean
    Dim intColSelIndex As Integer
    Dim intRowSelIndex As Integer
    Public MStrRepName As String
    ''' <summary>
    ''' Set by LoadInfo from objfrm.MStrRepName; when True, the column panel is hidden and no column
    ''' list is saved.
    ''' </summary>
    Public MBIsCustom As Boolean
    Private MBAutomatic As Boolean
#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

#Region "LoadFormInfo"
    Private Sub frmCustomize_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call LoadInfo()
    End Sub
#End Region

#Region "Closing the form"
    ''' <summary>
    ''' Setting DialogResult closes the modal dialog. StoreDetails logs its own errors, so OK still
    ''' closes the dialog after a failed save.
    ''' </summary>
    Private Sub cmdok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdok.Click
        If LBHasRows Then
            Dim LBIsSelect As Boolean = False
            Dim objNode As TreeNode
            For Each objNode In TvRows.Nodes
                ' Image index 2 means checked, 1 means unchecked and 0 means a locked default
                ' field.
                If objNode.ImageIndex = 2 Then
                    LBIsSelect = True
                    Exit For
                End If
            Next
            If Not LBIsSelect Then
                MessageBox.Show("Select atleast one row.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
        End If
        Call StoreDetails()
        ClearStatus()
        Me.DialogResult = DialogResult.OK

    End Sub

    ' The caller never disposes this dialog (see ReleaseOwnedForms).
    Private Sub frmCustomize_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ReleaseOwnedForms(Me)
    End Sub
#End Region

#Region "Selection / Deselection of fields"
    'Alter the Check/Uncheck when the user clicks on the CheckBox of
    'the Treeview
    Private Sub TvOnMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TvFields.MouseDown, TvRows.MouseDown
        If e.Button <> MouseButtons.Left Then Exit Sub
        ' sender is late bound so that one handler serves both TvFields and TvRows.
        Dim objNode As TreeNode = sender.GetNodeAt(e.X, e.Y)
        If IsNothing(objNode) Then
            Exit Sub
        Else
            With objNode
                ' Only clicks more than 5 pixels left of the node's text bounds count, which is
                ' the area where the check image is drawn; clicks on the label just select the
                ' node.
                If e.X >= .Bounds.Left - 5 Then Exit Sub
                ' Image 0 matches neither branch, so default fields stay as they are.
                If .ImageIndex = 1 Then
                    .ImageIndex = 2
                    .SelectedImageIndex = .ImageIndex
                ElseIf .ImageIndex = 2 Then
                    .ImageIndex = 1
                    .SelectedImageIndex = .ImageIndex
                End If
            End With
        End If
    End Sub

    'Alter the Check/Uncheck when the user clicks on the CheckBox of 
    'the Treeview through the SPACEBAR
    Private Sub TvOnKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TvFields.KeyDown, TvRows.KeyDown
        If e.KeyCode <> Keys.Space Then Exit Sub
        Dim objItem
        objItem = sender.SelectedNode
        If objItem Is Nothing Then Exit Sub
        If objItem.ImageIndex = 1 Then
            objItem.ImageIndex = 2
            objItem.SelectedImageIndex = objItem.ImageIndex
        ElseIf objItem.ImageIndex = 2 Then
            objItem.ImageIndex = 1
            objItem.SelectedImageIndex = objItem.ImageIndex
        End If
    End Sub
    'If the CheckAll checkbox is marked then mark all the fields 
    'in the Treeview
    Private Sub chk_selectall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_selectall.Click
        Dim objNode As TreeNode
        For Each objNode In TvFields.Nodes
            ' Default fields (image 0) are skipped, so select-all never unlocks or unchecks them.
            If objNode.ImageIndex <> 0 Then
                objNode.ImageIndex = IIf(chk_selectall.Checked = True, 2, 1)
            End If
            objNode.SelectedImageIndex = objNode.ImageIndex
        Next
    End Sub
    'If the Row CheckAll checkbox is marked then mark all the fields 
    'in the Treeview
    Private Sub chk_RowSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_RowSel.Click
        Dim objNode As TreeNode
        For Each objNode In TvRows.Nodes
            ' Row nodes are only ever given image 1 or 2, so no skip is needed here.
            objNode.ImageIndex = IIf(chk_RowSel.Checked = True, 2, 1)
            objNode.SelectedImageIndex = objNode.ImageIndex
        Next
    End Sub
#End Region

#Region "Load Initial Values"
    Private Sub LoadInfo()
        ' The numbered labels inside this method let Err.Erl report the last one passed, which
        ' goes into the error log.
        On Error GoTo ErrHandler
        Dim LConNew As Object
        Dim objNode As TreeNode
        Dim RsTemp As Object
        Dim LStrFieldColumns As String = ""
        Dim LStrFieldRows As String = ""
        Dim LStrValue As String
        Dim SinMatchField As String

        TvFields.Nodes.Clear()
        TvRows.Nodes.Clear()
1:      LConNew = GObjGlobal.OpenConnection(GStrFilterDBName)
2:      RsTemp = GObjGlobal.OpenQuery("Select * from tblFilter Where [ReportName]=" & GObjGlobal.Quotes(objfrm.MStrRepName & "." & objfrm.PortalTab.SelectedTab.Text) & " And [Path]= " & GObjGlobal.Quotes(objfrm.Path) & "And [GroupBy]=" & GObjGlobal.Quotes(objfrm.MStrGrpText), LConNew)
3:      If Not RsTemp.Eof Then
4:          LStrFieldColumns = RsTemp("FieldColumns").Value
5:          LStrFieldRows = RsTemp("FieldRows").Value
6:
        End If
7:      RsTemp.Close()
8:      RsTemp = Nothing
9:      LConNew.Close()
10:     LConNew = Nothing
        'Extract the aliases of columns and rows
        LStrQueryForCols = objfrm.QueryForCols(objfrm.MStrRepName)
        LStrQueryForRows = objfrm.QueryForRows
        ' An empty query string means the report has no such axis, and that panel is hidden
        ' further down.
        LBHasCols = (LStrQueryForCols <> "")
        LBHasRows = (LStrQueryForRows <> "")
        LStrDefaultFields = clsInfo.GetDefaultFields(objfrm.MStrStdRepName, objfrm.PortalTab.SelectedTab.Text)
        LStrExceptionalFields = clsInfo.GetExcludedFields(objfrm.MStrStdRepName, objfrm.PortalTab.SelectedTab.Text)
        ' Only these built-in report names use the standard database; any other name is treated as
        ' custom.
        Select Case objfrm.MStrRepName
            Case "Single Sign-On", "Portal", "Virtual Server", "Site", "Site/Area", "List"
                MBIsCustom = False
            Case Else
                MBIsCustom = True
        End Select
        ' Custom reports read from the filter database and never show the column panel.
        If MBIsCustom Then
            LConNew = GObjGlobal.OpenConnection(GStrFilterDBName)
            LBHasCols = False
        Else
            If objfrm.MStrRepName = "List" Then
                LblDescription.Visible = False
            End If
            LConNew = GObjGlobal.OpenConnection(GStrDBName)
        End If
        ' With only one panel in use, the form is narrowed by half and the remaining panel fills
        ' it.
        If Not LBHasCols Then
            'Show only the rows
            Me.Width = Me.Width / 2
            Panel_Fields.Visible = False
            LblDescription.Visible = False
            Panel_Rows.Dock = DockStyle.Fill
            Panel_Rows.BringToFront()
        Else
            Dim icol As Integer
            RsTemp = GObjGlobal.OpenQuery(LStrQueryForCols, LConNew)
            ' For List Visits, hit-count fields are shown under friendlier labels, and a field
            ' named Date Hits is left out.
            If objfrm.PortalTab.SelectedTab.Text = "List Visits" Then        'List Visits Enhancement

                For icol = 0 To CInt(RsTemp.Fields.Count - 1)
                    SinMatchField = RsTemp.Fields(icol).Name
                    ' Names are wrapped in brackets before matching, so a name that is only part
                    ' of another listed name does not match.
                    If InStr(LCase(LStrExceptionalFields), LCase("[" & SinMatchField & "]")) = 0 AndAlso InStr(LCase("[" & SinMatchField & "]"), LCase("[Date Hits]")) = 0 Then
                        If InStr(LCase("[" & SinMatchField & "]"), LCase("[Item Hits]")) Then
                            SinMatchField = "Total Visit Count"
                        ElseIf InStr(LCase("[" & SinMatchField & "]"), LCase("[User Hits]")) <> 0 Or InStr(LCase("[" & SinMatchField & "]"), LCase("[Date Hits]")) <> 0 Then
                            SinMatchField = "Visit Count"
                        End If

                        objNode = TvFields.Nodes.Add(SinMatchField)
                        ' The default and saved-selection tests below use the renamed label, so
                        ' saved column lists hold these labels.
                        If InStr(LCase(LStrDefaultFields), LCase("[" & SinMatchField & "]")) Then
                            objNode.ImageIndex = 0
                        ElseIf LStrFieldColumns = "" Or InStr(LStrFieldColumns, "[" & SinMatchField & "]") > 0 Then
                            objNode.ImageIndex = 2
                        Else
                            objNode.ImageIndex = 1
                        End If
                        objNode.SelectedImageIndex = objNode.ImageIndex
                    End If
                Next
            Else
                For icol = 0 To CInt(RsTemp.Fields.Count - 1)
                    If InStr(LCase(LStrExceptionalFields), LCase("[" & RsTemp.Fields(icol).name & "]")) = 0 Then
                        objNode = TvFields.Nodes.Add(RsTemp.Fields(icol).name)
                        If InStr(LCase(LStrDefaultFields), LCase("[" & RsTemp.Fields(icol).name & "]")) > 0 Then
                            objNode.ImageIndex = 0

                        Else

                            ' Saved names are matched with their brackets but without LCase,
                            ' unlike the default and excluded lists.
                            If LStrFieldColumns = "" Or InStr(LStrFieldColumns, "[" & RsTemp.Fields(icol).name & "]") > 0 Then
                                objNode.ImageIndex = 2
                            Else
                                objNode.ImageIndex = 1
                            End If
                        End If
                        objNode.SelectedImageIndex = objNode.ImageIndex
                    End If
                Next
            End If
17:         RsTemp.Close()
18:         RsTemp = Nothing
            LConNew.Close()
            LConNew = Nothing
        End If
        ' Rows always come from the standard database, even for custom reports.
        LConNew = GObjGlobal.OpenConnection(GStrDBName)

        If Not LBHasRows Then
            'Show only the columns
            Me.Width = Me.Width / 2
            Panel_Rows.Visible = False
            Panel_Fields.Dock = DockStyle.Fill
            Panel_Fields.BringToFront()
        Else
19:         RsTemp = GObjGlobal.OpenQuery(LStrQueryForRows, LConNew)
            Dim LStrGroupByField As String
            Dim blngroupby As Boolean
            GroupByField(LStrGroupByField)
            ' Saved row choices apply only while the current grouping matches the group-by field;
            ' otherwise every row starts checked.
            blngroupby = (LStrGroupByField = objfrm.MStrGrpText)
20:         While Not RsTemp.Eof
                objNode = TvRows.Nodes.Add(CStr(RsTemp.Fields(0).Value))
                If blngroupby Then
                    ' Type 7 is an ADO date. Values are compared quoted, as StoreDetails writes them,
                    ' so one cannot match inside another; dates in the yyyyMMddHHmmss form, so
                    ' 5 Mar 2004 14:07:09 becomes "20040305140709".
                    If RsTemp.Fields(0).Type = 7 Then
                        LStrValue = GObjGlobal.Quotes(Format(CDate(RsTemp.Fields(0).Value.ToString()), "yyyyMMddHHmmss"))
                    Else
                        LStrValue = GObjGlobal.Quotes(RsTemp.Fields(0).Value.ToString)
                    End If
                    ' With saved rows holding Quotes("North") and Quotes("East"), North and East
                    ' are checked (2) and South is unchecked (1). An empty list checks them all.
                    objNode.ImageIndex = IIf(LStrFieldRows = "" Or InStr(LStrFieldRows, LStrValue) > 0, 2, 1)
                    objNode.SelectedImageIndex = objNode.ImageIndex
                Else
                    objNode.ImageIndex = 2
                    objNode.SelectedImageIndex = objNode.ImageIndex
                End If
22:             RsTemp.MoveNext()
            End While
23:         RsTemp.Close()
24:         RsTemp = Nothing
        End If
25:     LConNew.Close()
26:     LConNew = Nothing
27:     chk_RowSel.Checked = (LStrFieldRows = "")
28:     chk_selectall.Checked = (LStrFieldColumns = "")
        ' Runs only on success; the error handler below logs the error and leaves the form as
        ' partly filled.
        Me.CenterToParent()
        Me.Refresh()
        Exit Sub
ErrHandler:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, CStr(Err.Erl), CStr(Err.Number), Err.Description, "")
    End Sub

    ''' <summary>
    ''' Replaces the saved filter for the current key with the current tree states. The old record
    ''' is deleted first, so when every field and row is selected nothing is written back, and
    ''' LoadInfo then treats the missing lists as select-all.
    ''' </summary>
    Private Sub StoreDetails()
        On Error GoTo ErrHandler

        Dim strColumns As String = ""
        Dim strRows As String = ""
        Dim objNode As TreeNode
        Dim blnFirstPart As Boolean = True
        Dim blnSecondPart As Boolean = True
        Dim ConNew As Object
        Dim RsTemp As Object

1:      ConNew = GObjGlobal.OpenConnection(GStrFilterDBName)
2:      ConNew.Execute("Delete from tblFilter Where [ReportName]=" & GObjGlobal.Quotes(objfrm.MStrRepName & "." & objfrm.PortalTab.SelectedTab.Text) & " And [Path]= " & GObjGlobal.Quotes(objfrm.Path) & " And [GroupBy]=" & GObjGlobal.Quotes(objfrm.MStrGrpText))

        'Finding out wether all the fields are selected for showing
        If LBHasCols Then
            For Each objNode In TvFields.Nodes
                If objNode.ImageIndex = 1 Then
                    blnFirstPart = False
                    Exit For
                End If
            Next
        End If
        'Finding out wether all the rows are selected for showing
        If LBHasRows Then
            For Each objNode In TvRows.Nodes
                If objNode.ImageIndex = 1 Then
                    blnSecondPart = False
                    Exit For
                End If
            Next
        End If

        ' Returning here after the delete is how "show everything" is stored.
        If blnFirstPart And blnSecondPart Then
            ConNew.Close()
            ConNew = Nothing
            Exit Sub
        End If

        'If rows have to be selected then only take the rows under check
        'the rows would be compared to the Values in the field under which
        'the rows are to be shown. 
        'If it is of DateTime Datatype then extract the year,month,date part also
        If LBHasRows And Not blnSecondPart Then
            'Store the Row-values to be shown as comma delimited string 
            'under the FieldValues column
            For Each objNode In TvRows.Nodes
                ' Date texts are saved in the same yyyyMMddHHmmss form that LoadInfo builds from
                ' date fields. List Visits rows are kept as plain text.
                If (IsDate(objNode.Text) And (Not objfrm.PortalTab.SelectedTab.Text = "List Visits")) Then
                    If objNode.ImageIndex = 2 Then
                        strRows = strRows & GObjGlobal.Quotes(Format(CDate(objNode.Text), "yyyyMMddHHmmss")) & ", "
                    End If
                ElseIf objNode.ImageIndex = 2 Then                                                      ' List Visits Changes
                    strRows = strRows & GObjGlobal.Quotes(objNode.Text) & ", "
                End If
            Next
            ' Drops the trailing ", ". For example, "A, B, " becomes "A, B" when shown without
            ' quotes.
            strRows = Mid(strRows, 1, Len(strRows) - 2)
        End If
        'Take all the columns if Selected for showing
        If Not MBIsCustom And LBHasCols And Not blnFirstPart Then
            'check out only the selected columns which are to be shown in the 
            'report.
            For Each objNode In TvFields.Nodes
                ' Default fields (image 0) are included along with checked ones, so locked columns
                ' are always in the saved list.
                If Not objNode.ImageIndex = 1 Then
                    strColumns = strColumns & "[" & objNode.Text & "], "
                End If
            Next
            'Delete the last set of characters ", "
            If Not strColumns = "" Then
                strColumns = Mid(strColumns, 1, Len(strColumns) - 2)
            End If
        End If

3:      RsTemp = GObjGlobal.OpenQuery("Select * from tblFilter Where [ReportName]=" & GObjGlobal.Quotes(objfrm.MStrRepName & "." & objfrm.PortalTab.SelectedTab.Text) & " And [Path]= " & GObjGlobal.Quotes(objfrm.Path) & " And [GroupBy]=" & GObjGlobal.Quotes(objfrm.MStrGrpText), ConNew)
4:      If RsTemp.Eof Then
            ' After the earlier delete this query normally returns no record, so a new one is
            ' added.
            RsTemp.AddNew()
        End If
5:      RsTemp("ReportName").Value = objfrm.MStrRepName & "." & objfrm.PortalTab.SelectedTab.Text
6:      RsTemp("Path").Value = objfrm.Path
7:      RsTemp("FieldColumns").Value = strColumns
8:      RsTemp("FieldRows").Value = strRows
        RsTemp("GroupBy").Value = objfrm.MStrGrpText
9:      RsTemp.Update()
10:     RsTemp.Close()
11:     RsTemp = Nothing
12:     ConNew.Close()
13:     ConNew = Nothing
        Exit Sub
ErrHandler:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, CStr(Err.Erl), CStr(Err.Number), Err.Description, "")
    End Sub

#End Region

End Class
