' Builds and trims the grids for a task's report summary. RemoveURLsFromCriteriaGrid drops
' criteria rows whose URL no longer matches a given grid. LoadSummaryInGrid turns each remaining
' grdCriteria row into one grdSummary row, filling it from the virtual server, site, list and
' export grids. SetSummaryGridProperties must run before LoadSummaryInGrid, because it creates the
' header row that LoadSummaryInGrid appends below. RefreshTempExportGrid removes rows from
' grdTempExport that match certain nodes in the report selection tree.
Imports System.IO

Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Reflection
Partial Public Class frmTask
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Compares each grdCriteria row that has a value in column 4 against AObjGrd by name (column
    ''' 0). It removes the row when some AObjGrd row has the same name but none of those rows has a
    ''' matching URL. For example, criteria "Sales" with URL "x" is removed when AObjGrd has "Sales"
    ''' only with URL "y".
    ''' </summary>
    Private Sub RemoveURLsFromCriteriaGrid(ByVal AObjGrd As Object)
        Dim LIsFounded As Boolean
        LIsFounded = True

        Dim LIntRowCounter As Integer
        LIntRowCounter = 1

        Dim LIntDistinctCounter As Integer
        Dim LStrTempReportName As String

        ' Rows is re-read on every pass. The counter advances only when a row is kept, because
        ' RemoveItem shifts the next row into the current index.
        Do While LIntRowCounter < grdCriteria.Rows

            ' Rows with an empty column 4 are never checked and never removed.
            If grdCriteria.TextMatrix(LIntRowCounter, 4) <> "" Then
                LIsFounded = True
                For LIntDistinctCounter = 1 To AObjGrd.Rows - 1
                    If grdCriteria.TextMatrix(LIntRowCounter, 0) = AObjGrd.Textmatrix(LIntDistinctCounter, 0) Then
                        ' A name match alone marks the row for removal, and only a matching URL
                        ' clears that mark. If no AObjGrd row has the same name, the row is kept.
                        LIsFounded = False
                        ' A column 2 value of "NA" is compared as an empty string, so it matches a
                        ' criteria row whose column 1 is empty.
                        LStrTempReportName = IIf(AObjGrd.Textmatrix(LIntDistinctCounter, 2) = "NA", "", AObjGrd.Textmatrix(LIntDistinctCounter, 2))
                        If grdCriteria.TextMatrix(LIntRowCounter, 1) = LStrTempReportName Then
                            LIsFounded = True
                            Exit For
                        End If
                    End If
                Next LIntDistinctCounter

                If Not LIsFounded Then
                    grdCriteria.RemoveItem((LIntRowCounter))
                Else
                    LIntRowCounter = LIntRowCounter + 1
                End If
            Else
                LIntRowCounter = LIntRowCounter + 1
            End If
        Loop
    End Sub

    Sub SetSummaryGridProperties()
        grdSummary.Cols = 9
        ' Clearing to zero rows makes the header line added below become row 0, which FixedRows =
        ' 1 then freezes as the header.
        grdSummary.Rows = 0

        'Summary Grid Column Width
        grdSummary.ColWidth(0) = 1200
        grdSummary.ColWidth(1) = 1400
        grdSummary.ColWidth(2) = 1000
        grdSummary.ColWidth(3) = 1200
        grdSummary.ColWidth(4) = 1200
        grdSummary.ColWidth(5) = 1200
        grdSummary.ColWidth(6) = 1400
        grdSummary.ColWidth(7) = 1000
        grdSummary.ColWidth(8) = 1000

        'Bind Header to Summary grid
        grdSummary.AddItem("Report Name" + vbTab + "URL" + vbTab + "Scope" + vbTab + "Filter" + vbTab + "Options" + vbTab + "Export Settings" + vbTab + "Publish Settings" + vbTab + "Print Settings" + vbTab + "File Settings")

        grdSummary.FixedRows = 1

        Dim i As Integer
        For i = 0 To grdSummary.Cols - 1
            grdSummary.ColAlignment(i) = VSFlex7U.AlignmentSettings.flexAlignLeftTop
        Next i
    End Sub

    ''' <summary>
    ''' Appends one summary row per criteria row, in criteria order. Column 0 is the report name and
    ''' column 1 the URL. Column 2 is the scope, columns 3 and 4 are the filter and options, and
    ''' columns 5 to 8 come from GrdExport.
    ''' </summary>
    Public Sub LoadSummaryInGrid()
        Dim i As Integer
        Dim j As Integer
        Dim LBoolFound As Boolean

        On Error GoTo ErrorHandler

1:      For i = 1 To grdCriteria.Rows - 1
2:          grdSummary.AddItem("")
4:          grdSummary.TextMatrix(grdSummary.Rows - 1, 0) = grdCriteria.TextMatrix(i, 0)
5:          grdSummary.TextMatrix(grdSummary.Rows - 1, 1) = grdCriteria.TextMatrix(i, 1)
6:
            'For Virtual Server
7:          LBoolFound = False
            ' The scope is looked up in three places in a fixed order: virtual servers, then
            ' sites, then lists. The first match wins, and later searches are skipped.
            If Not LBoolFound Then
                For j = 1 To grdVirtualServer.Rows - 1
                    If grdCriteria.TextMatrix(i, 0) = grdVirtualServer.TextMatrix(j, 0) Then
                        ' A URL of "All" takes precedence over any URL comparison for the same
                        ' named row.
                        If grdCriteria.TextMatrix(i, 1) = "All" Then
                            grdSummary.TextMatrix(grdSummary.Rows - 1, 2) = "All virtual servers"
                            LBoolFound = True
                            Exit For
                        ElseIf grdCriteria.TextMatrix(i, 1) = grdVirtualServer.TextMatrix(j, 2) Then
                            grdSummary.TextMatrix(grdSummary.Rows - 1, 2) = "Connected virtual server only"
                            LBoolFound = True
                            Exit For
                        End If
                    End If
                Next j
            End If

            'For Sites
            If Not LBoolFound Then
8:              For j = 1 To grdSiteUrl.Rows - 1
                    ' For a site or list match, the scope text is copied from column 1 of the
                    ' matching row.
                    If grdCriteria.TextMatrix(i, 0) = grdSiteUrl.TextMatrix(j, 0) Then
9:                      If grdCriteria.TextMatrix(i, 1) = grdSiteUrl.TextMatrix(j, 2) Then
10:                         grdSummary.TextMatrix(grdSummary.Rows - 1, 2) = grdSiteUrl.TextMatrix(j, 1)
11:                         LBoolFound = True
                            Exit For
                        End If

                    End If
13:
                Next j
            End If

            'For ListPage
            If Not LBoolFound Then
                For j = 1 To GrdListUrl.Rows - 1
                    If grdCriteria.TextMatrix(i, 0) = GrdListUrl.TextMatrix(j, 0) Then
                        If grdCriteria.TextMatrix(i, 1) = GrdListUrl.TextMatrix(j, 2) Then
                            grdSummary.TextMatrix(grdSummary.Rows - 1, 2) = GrdListUrl.TextMatrix(j, 1)
                            LBoolFound = True
                            Exit For
                        End If
                    End If
                Next j
            End If

            'In case of single report Url(parameter Url)
14:         If Not LBoolFound Then
                ' With no match in any of the three grids, the scope stays empty.
                grdSummary.TextMatrix(grdSummary.Rows - 1, 2) = ""
            End If

15:         grdSummary.TextMatrix(grdSummary.Rows - 1, 3) = grdCriteria.TextMatrix(i, 2) 'Save the Criteria

            grdSummary.TextMatrix(grdSummary.Rows - 1, 4) = grdCriteria.TextMatrix(i, 6) 'Options

16:         For j = 1 To GrdExport.Rows - 1
17:             If grdCriteria.TextMatrix(i, 0) = GrdExport.TextMatrix(j, 0) Then
18:                 grdSummary.TextMatrix(grdSummary.Rows - 1, 5) = GrdExport.TextMatrix(j, 1) 'Export Option

                    ' File settings are filled only for http or https URLs, and the scheme check
                    ' ignores case. Any other URL, including an empty one, leaves this column
                    ' blank.
                    If grdCriteria.TextMatrix(i, 1) = "" Then
                        grdSummary.TextMatrix(grdSummary.Rows - 1, 8) = ""
                    ElseIf LCase(grdCriteria.TextMatrix(i, 1)).StartsWith("http://") Or LCase(grdCriteria.TextMatrix(i, 1)).StartsWith("https://") Then

                        ' A "SINGLE FILE" option shows a fixed mask text, while other options show
                        ' the mask stored in GrdExport column 8.
                        If GrdExport.TextMatrix(j, 7) = "SINGLE FILE" Then
20:                         grdSummary.TextMatrix(grdSummary.Rows - 1, 8) = "File option: " + GrdExport.TextMatrix(j, 7) + vbCrLf + vbCrLf + "File mask: Report Name - Report Category"
                        Else
                            grdSummary.TextMatrix(grdSummary.Rows - 1, 8) = "File option: " + GrdExport.TextMatrix(j, 7) + vbCrLf + vbCrLf + "File mask: " + GrdExport.TextMatrix(j, 8)
                        End If
                    Else
                        grdSummary.TextMatrix(grdSummary.Rows - 1, 8) = ""
                    End If

24:                 grdSummary.TextMatrix(grdSummary.Rows - 1, 7) = GrdExport.TextMatrix(j, 4) 'Print

                    If GrdExport.TextMatrix(j, 2) <> "" Then
                        grdSummary.TextMatrix(grdSummary.Rows - 1, 6) = GrdExport.TextMatrix(j, 2)
                    Else
                        grdSummary.TextMatrix(grdSummary.Rows - 1, 6) = ""
                    End If

25:                 Exit For
                End If
            Next j
        Next i
        ' Only the first GrdExport row with the report's name is used. If no row matches, columns
        ' 5 to 8 stay empty.
        Exit Sub

ErrorHandler:
        ' Err.Erl reports the numeric label of the failing step. The method then ends, so summary
        ' rows added before the error stay in the grid.
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
    End Sub

    ''' <summary>
    ''' Walks three levels of Tv_ReportSelection nodes, looking only at the third level.
    ''' </summary>
    Private Sub RefreshTempExportGrid()
        Dim LTnSite As TreeNode
        Dim LTnList As TreeNode
        Dim LTnScope As TreeNode

        Dim LIntCount As Integer

        For Each LTnList In Tv_ReportSelection.Nodes
            For Each LTnSite In LTnList.Nodes
                For Each LTnScope In LTnSite.Nodes

                    ' Only third-level nodes with image index 16 cause a removal.
                    If LTnScope.ImageIndex = 16 Then

                        For LIntCount = 1 To grdTempExport.Rows - 1

                            ' The key is the node text followed by its parent's text in
                            ' parentheses, for example "Docs (Team)". At most one matching row is
                            ' removed per node.
                            If grdTempExport.TextMatrix(LIntCount, 0) = LTnScope.Text + " (" + LTnSite.Text + ")" Then
                                grdTempExport.RemoveItem(LIntCount)
                                Exit For
                            End If
                        Next LIntCount
                    End If
                Next LTnScope
            Next LTnSite
        Next LTnList

    End Sub

End Class
