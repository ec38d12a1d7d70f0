Imports System.Drawing.Printing

Namespace Global.ARKSPPreview

    ''' <summary>
    ''' Prints or previews a report grid (row 0 the column names, the rows after it the data):
    ''' the report title and subtitle on top of each page, the header row repeated on each page,
    ''' the rows across as many pages as they need and the shown columns scaled to the page width.
    ''' The grid is read late bound (Rows, Cols, TextMatrix, ColHidden), as the exporter reads
    ''' it.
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
        Private MBlnInPoints As Boolean 'draw in points rather than the default unit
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
        End Sub

        ''' <summary>
        ''' Shows the pages in the print-preview dialog. Its Print button (the first of its tool
        ''' bar) prints them to the default printer; without ABlnCanPrint that button is hidden.
        ''' </summary>
        Public Function ShowPreview(Optional ByVal AObjOwner As IWin32Window = Nothing, Optional ByVal ABlnCanPrint As Boolean = True) As DialogResult
            Dim LObjDlg As New PrintPreviewDialog
            LObjDlg.Document = MObjDoc
            LObjDlg.Text = "Print Preview - " & MObjDoc.DocumentName
            ' The whole screen, also where no window manager maximizes windows.
            LObjDlg.StartPosition = FormStartPosition.Manual
            LObjDlg.Bounds = Screen.PrimaryScreen.WorkingArea
            LObjDlg.WindowState = FormWindowState.Maximized
            LObjDlg.UseAntiAlias = True
            If Not ABlnCanPrint Then
                For Each LObjCtl As Control In LObjDlg.Controls
                    If TypeOf LObjCtl Is ToolStrip Then CType(LObjCtl, ToolStrip).Items(0).Visible = False
                    If TypeOf LObjCtl Is ToolBar Then CType(LObjCtl, ToolBar).Buttons(0).Visible = False
                Next
            End If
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
            ' Mono's printer graphics places text in points whatever the page unit, so there
            ' lines and text meet only when the page unit is the point too (the margins come in
            ' hundredths of an inch); its preview graphics draws text right only in the default
            ' unit. Mono previews through the status-dialog controller and prints through the
            ' standard one; .NET uses the status-dialog controller for both, and either unit.
            MBlnInPoints = Not (TypeOf MObjDoc.PrintController Is PrintControllerWithStatusDialog Or TypeOf MObjDoc.PrintController Is PreviewPrintController)
            ' Font sizes in page units (points, or hundredths of an inch), so that text keeps its
            ' size whatever resolution the graphics claims. They are not disposed after printing:
            ' Mono's printing still renders a page's text after the EndPrint event.
            Dim LSngUnitsPerPoint As Single = IIf(MBlnInPoints, 1.0F, 100.0F / 72.0F)
            MFntTitle = New Font("Arial", 12 * LSngUnitsPerPoint, FontStyle.Bold, GraphicsUnit.World)
            MFntHeader = New Font("Arial", 8 * LSngUnitsPerPoint, FontStyle.Bold, GraphicsUnit.World)
            MFntText = New Font("Arial", 8 * LSngUnitsPerPoint, FontStyle.Regular, GraphicsUnit.World)
        End Sub

        ''' <summary>
        ''' Widths from the longest text of each shown column (header and up to MaxMeasuredRows
        ''' rows), no column over a third of the page, then fitted to the page width: a narrower
        ''' report is widened in proportion; a wider one keeps each column as wide as its
        ''' longest header word and takes the rest from the columns' longer texts, which wrap.
        ''' </summary>
        Private Sub MeasureColumns(ByVal g As Graphics, ByVal ASngPageWidth As Single)
            Dim LSngTotal As Single = 0, LSngMinTotal As Single = 0
            Dim LSngMin(MICols.Length - 1) As Single
            ReDim MSngWidths(MICols.Length - 1)
            For i As Integer = 0 To MICols.Length - 1
                Dim LStrHeader As String = CStr(MObjGrid.TextMatrix(0, MICols(i)))
                Dim LSngW As Single = g.MeasureString(LStrHeader, MFntHeader).Width
                For LIRow As Integer = 1 To Math.Min(MObjGrid.Rows - 1, MaxMeasuredRows)
                    LSngW = Math.Max(LSngW, g.MeasureString(CStr(MObjGrid.TextMatrix(LIRow, MICols(i))), MFntText).Width)
                Next
                MSngWidths(i) = Math.Min(LSngW + 2 * CellPadding, ASngPageWidth / 3)
                For Each LStrWord As String In LStrHeader.Split(" "c)
                    LSngMin(i) = Math.Max(LSngMin(i), g.MeasureString(LStrWord, MFntHeader).Width + 2 * CellPadding)
                Next
                LSngMin(i) = Math.Min(LSngMin(i), MSngWidths(i))
                LSngTotal = LSngTotal + MSngWidths(i)
                LSngMinTotal = LSngMinTotal + LSngMin(i)
            Next
            If LSngTotal <= 0 Then Exit Sub
            For i As Integer = 0 To MICols.Length - 1
                If LSngTotal <= ASngPageWidth Or LSngMinTotal >= ASngPageWidth Or LSngTotal <= LSngMinTotal Then
                    MSngWidths(i) = MSngWidths(i) * ASngPageWidth / LSngTotal
                Else
                    MSngWidths(i) = LSngMin(i) + (MSngWidths(i) - LSngMin(i)) * (ASngPageWidth - LSngMinTotal) / (LSngTotal - LSngMinTotal)
                End If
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
            Dim LRect As RectangleF = e.MarginBounds
            If MBlnInPoints Then
                g.PageUnit = GraphicsUnit.Point
                LRect = New RectangleF(LRect.Left * 0.72F, LRect.Top * 0.72F, LRect.Width * 0.72F, LRect.Height * 0.72F)
            End If
            Dim LSngY As Single = LRect.Top
            Dim LSngBottom As Single = LRect.Bottom - MFntText.GetHeight(g) - CellPadding
            Dim LSngH As Single

            MIPage = MIPage + 1
            If MSngWidths Is Nothing Then MeasureColumns(g, LRect.Width)

            ' Title, subtitle and a rule.
            g.DrawString(MStrTitle, MFntTitle, Brushes.Black, New RectangleF(LRect.Left, LSngY, LRect.Width, MFntTitle.GetHeight(g) * 2))
            LSngY = LSngY + g.MeasureString(MStrTitle, MFntTitle, CInt(LRect.Width)).Height
            If MStrSubTitle <> "" Then
                g.DrawString(MStrSubTitle, MFntHeader, Brushes.Black, New RectangleF(LRect.Left, LSngY, LRect.Width, MFntHeader.GetHeight(g) * 2))
                LSngY = LSngY + g.MeasureString(MStrSubTitle, MFntHeader, CInt(LRect.Width)).Height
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
