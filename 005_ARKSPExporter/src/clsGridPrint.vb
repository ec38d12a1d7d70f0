Imports System.Drawing.Printing

Namespace Global.ARKSPPreview

    ''' <summary>
    ''' Prints or previews a report grid (row 0 the column names, the rows after it the data):
    ''' the report title and subtitle on top of each page, the header row repeated on each page,
    ''' the rows across as many pages as they need and the shown columns scaled to the page width.
    ''' The grid is read late bound through Rows, Cols, TextMatrix and ColHidden, as the exporter
    ''' reads it.
    ''' </summary>
    Public Class clsGridPrint
        Private Const MaxMeasuredRows As Integer = 500 'rows measured for the column widths
        Private Const CellPadding As Single = 4

        Private MObjGrid As Object
        Private MStrTitle, MStrSubTitle As String
        Private WithEvents MObjDoc As PrintDocument
        Private MICols() As Integer 'the shown columns, in grid order
        Private MSngWidths() As Single 'their widths on the page
        Private MIRow As Integer 'next grid row to print
        Private MIPage As Integer
        Private MFntTitle, MFntText, MFntHeader As Font

        Public Sub New(ByVal AObjGrid As Object, ByVal AStrTitle As String, Optional ByVal AStrSubTitle As String = "")
            MObjGrid = AObjGrid
            MStrTitle = AStrTitle
            MStrSubTitle = AStrSubTitle
            MObjDoc = New PrintDocument
            MObjDoc.DocumentName = IIf(AStrSubTitle = "", AStrTitle, AStrTitle & " - " & AStrSubTitle)
            ReDim MICols(-1)
            For LICol As Integer = 0 To MObjGrid.Cols - 1
                If Not MObjGrid.ColHidden(LICol) Then
                    ReDim Preserve MICols(MICols.Length)
                    MICols(MICols.Length - 1) = LICol
                End If
            Next
            ' Wide reports go across the page.
            MObjDoc.DefaultPageSettings.Landscape = MICols.Length > 5
        End Sub

        Public ReadOnly Property Document() As PrintDocument
            Get
                Return MObjDoc
            End Get
        End Property

        ''' <summary>
        ''' Shows the pages in the print-preview dialog, whose Print button prints them to the
        ''' default printer.
        ''' </summary>
        Public Function ShowPreview(Optional ByVal AObjOwner As IWin32Window = Nothing) As DialogResult
            Dim LObjDlg As New PrintPreviewDialog
            LObjDlg.Document = MObjDoc
            LObjDlg.Text = "Print Preview - " & MObjDoc.DocumentName
            LObjDlg.WindowState = FormWindowState.Maximized
            LObjDlg.UseAntiAlias = True
            ShowPreview = LObjDlg.ShowDialog(AObjOwner)
            LObjDlg.Dispose()
        End Function

        ''' <summary>
        ''' Prints the pages to AStrPrinterName, or to the default printer when it is blank. With
        ''' ABlnAskPrinter the print dialog comes first, and Cancel there prints nothing (False).
        ''' </summary>
        Public Function PrintReport(Optional ByVal AStrPrinterName As String = "", Optional ByVal ABlnAskPrinter As Boolean = False, Optional ByVal AObjOwner As IWin32Window = Nothing) As Boolean
            If AStrPrinterName <> "" Then MObjDoc.PrinterSettings.PrinterName = AStrPrinterName
            If ABlnAskPrinter Then
                Dim LObjDlg As New PrintDialog
                LObjDlg.Document = MObjDoc
                LObjDlg.UseEXDialog = True
                If LObjDlg.ShowDialog(AObjOwner) <> DialogResult.OK Then Return False
            End If
            MObjDoc.Print()
            Return True
        End Function

        Private Sub MObjDoc_BeginPrint(ByVal sender As Object, ByVal e As PrintEventArgs) Handles MObjDoc.BeginPrint
            MIRow = 1
            MIPage = 0
            MSngWidths = Nothing
            MFntTitle = New Font("Arial", 12, FontStyle.Bold)
            MFntHeader = New Font("Arial", 8, FontStyle.Bold)
            MFntText = New Font("Arial", 8)
        End Sub

        Private Sub MObjDoc_EndPrint(ByVal sender As Object, ByVal e As PrintEventArgs) Handles MObjDoc.EndPrint
            MFntTitle.Dispose()
            MFntHeader.Dispose()
            MFntText.Dispose()
        End Sub

        ''' <summary>
        ''' Widths from the longest text of each shown column (header and up to MaxMeasuredRows
        ''' rows), no column over a third of the page, then all scaled to fill the page width.
        ''' </summary>
        Private Sub MeasureColumns(ByVal g As Graphics, ByVal ASngPageWidth As Single)
            Dim LSngTotal As Single = 0
            ReDim MSngWidths(MICols.Length - 1)
            For i As Integer = 0 To MICols.Length - 1
                Dim LSngW As Single = g.MeasureString(CStr(MObjGrid.TextMatrix(0, MICols(i))), MFntHeader).Width
                For LIRow As Integer = 1 To Math.Min(MObjGrid.Rows - 1, MaxMeasuredRows)
                    LSngW = Math.Max(LSngW, g.MeasureString(CStr(MObjGrid.TextMatrix(LIRow, MICols(i))), MFntText).Width)
                Next
                MSngWidths(i) = Math.Min(LSngW + 2 * CellPadding, ASngPageWidth / 3)
                LSngTotal = LSngTotal + MSngWidths(i)
            Next
            If LSngTotal <= 0 Then Exit Sub
            For i As Integer = 0 To MICols.Length - 1
                MSngWidths(i) = MSngWidths(i) * ASngPageWidth / LSngTotal
            Next
        End Sub

        Private Function RowHeight(ByVal g As Graphics, ByVal ALRow As Integer, ByVal AFnt As Font, ByVal ASngMax As Single) As Single
            Dim LSngH As Single = AFnt.GetHeight(g)
            For i As Integer = 0 To MICols.Length - 1
                LSngH = Math.Max(LSngH, g.MeasureString(CStr(MObjGrid.TextMatrix(ALRow, MICols(i))), AFnt, CInt(Math.Max(1, MSngWidths(i) - 2 * CellPadding))).Height)
            Next
            Return Math.Min(LSngH + CellPadding, ASngMax)
        End Function

        Private Sub DrawRow(ByVal g As Graphics, ByVal ALRow As Integer, ByVal AFnt As Font, ByVal ASngLeft As Single, ByVal ASngTop As Single, ByVal ASngHeight As Single, ByVal ABlnHeader As Boolean)
            Dim LSngX As Single = ASngLeft
            Dim LObjFmt As New StringFormat
            LObjFmt.Trimming = StringTrimming.EllipsisCharacter
            For i As Integer = 0 To MICols.Length - 1
                Dim LRect As New RectangleF(LSngX, ASngTop, MSngWidths(i), ASngHeight)
                If ABlnHeader Then g.FillRectangle(Brushes.LightGray, LRect)
                g.DrawRectangle(Pens.Gray, LRect.X, LRect.Y, LRect.Width, LRect.Height)
                g.DrawString(CStr(MObjGrid.TextMatrix(ALRow, MICols(i))), AFnt, Brushes.Black, New RectangleF(LRect.X + CellPadding, LRect.Y + CellPadding / 2, LRect.Width - 2 * CellPadding, LRect.Height - CellPadding / 2), LObjFmt)
                LSngX = LSngX + MSngWidths(i)
            Next
            LObjFmt.Dispose()
        End Sub

        Private Sub MObjDoc_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs) Handles MObjDoc.PrintPage
            Dim g As Graphics = e.Graphics
            Dim LRect As Rectangle = e.MarginBounds
            Dim LSngY As Single = LRect.Top
            Dim LSngBottom As Single = LRect.Bottom - MFntText.GetHeight(g) - CellPadding
            Dim LSngH As Single

            MIPage = MIPage + 1
            If MSngWidths Is Nothing Then MeasureColumns(g, LRect.Width)

            ' Title, subtitle and a rule.
            g.DrawString(MStrTitle, MFntTitle, Brushes.Black, New RectangleF(LRect.Left, LSngY, LRect.Width, MFntTitle.GetHeight(g) * 2))
            LSngY = LSngY + g.MeasureString(MStrTitle, MFntTitle, LRect.Width).Height
            If MStrSubTitle <> "" Then
                g.DrawString(MStrSubTitle, MFntHeader, Brushes.Black, New RectangleF(LRect.Left, LSngY, LRect.Width, MFntHeader.GetHeight(g) * 2))
                LSngY = LSngY + g.MeasureString(MStrSubTitle, MFntHeader, LRect.Width).Height
            End If
            LSngY = LSngY + CellPadding
            g.DrawLine(Pens.Black, LRect.Left, LSngY, LRect.Right, LSngY)
            LSngY = LSngY + CellPadding

            ' Header row, then as many rows as the page holds; a row never splits across pages,
            ' and one taller than a whole page is cut to the page.
            If MICols.Length > 0 Then
                LSngH = RowHeight(g, 0, MFntHeader, LSngBottom - LSngY)
                DrawRow(g, 0, MFntHeader, LRect.Left, LSngY, LSngH, True)
                LSngY = LSngY + LSngH
                Dim LSngBodyTop As Single = LSngY
                Do While MIRow < MObjGrid.Rows
                    LSngH = RowHeight(g, MIRow, MFntText, LSngBottom - LSngBodyTop)
                    If LSngY + LSngH > LSngBottom And LSngY > LSngBodyTop Then Exit Do
                    DrawRow(g, MIRow, MFntText, LRect.Left, LSngY, LSngH, False)
                    LSngY = LSngY + LSngH
                    MIRow = MIRow + 1
                Loop
            Else
                MIRow = MObjGrid.Rows
            End If

            ' Footer: printed date and page number.
            g.DrawString(Format(Now, "dd-MMM-yyyy HH:mm"), MFntText, Brushes.Black, LRect.Left, LRect.Bottom - MFntText.GetHeight(g))
            Dim LStrPage As String = "Page " & MIPage
            g.DrawString(LStrPage, MFntText, Brushes.Black, LRect.Right - g.MeasureString(LStrPage, MFntText).Width, LRect.Bottom - MFntText.GetHeight(g))

            e.HasMorePages = MIRow < MObjGrid.Rows
        End Sub

    End Class

End Namespace
