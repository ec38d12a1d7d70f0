Imports System.IO
Imports Microsoft.Win32
''' <summary>
''' Writes grid contents to a report file in one of four formats (CSV, HTML, XML, MDB) chosen by the
''' format string given to the constructor. A run is OpenExport, then optionally
''' OpenTabs/AddTabs/CloseTabs for an HTML link list, then one Export call per grid snapshot, then
''' CloseExport. The text formats reopen the file at LStr_ExportPath for every step, so no writer
''' stays open between calls. Most methods report failure through a Boolean result and log through
''' MObj_Glob instead of raising.
''' </summary>
Public Class clsExporter
    ''' <summary>
    ''' Passed to Log_Error as the class identifier in every handler.
    ''' </summary>
    Const Name As String = "clsExporter"
    ''' <summary>
    ''' When the row cap is active, each Export writes at most this many data rows; see the
    ''' row-count calculation in Export.
    ''' </summary>
    Const MaxEvalRecords As Integer = 10
    Private LStr_AppFullName, LStr_AppVersion, LStr_LogPath As String
    ''' <summary>
    ''' The directory, file name and format together make up LStr_ExportPath; the format string is
    ''' both the file extension and the dispatch key.
    ''' </summary>
    Private LStr_SrcUrl, LStr_RepName, LStr_ExportDir As String
    Private LStr_ExportFileName, LStr_ExportFormat As String
    ''' <summary>
    ''' Late-bound grid read through Rows, Cols and TextMatrix(row, col); row 0 holds the column
    ''' headers and rows 1 to Rows-1 hold the data.
    ''' </summary>
    Private LObj_Grid As Object
    ''' <summary>
    ''' True when the MaxEvalRecords cap applies; the constructor stores the negation of its
    ''' AB_IsEval argument.
    ''' </summary>
    Private LB_IsEval As Boolean
    Private LStr_TabName, LStr_TableName As String
    ''' <summary>
    ''' Options captured on each Export call; Nothing means the matching line, element or column is
    ''' left out of the output.
    ''' </summary>
    Private LStrCriteria, LStrGroupBy, LStrScope As String
    Private MObj_Glob As JalreNo.clsGlobal
    ''' <summary>
    ''' Set by any Export call whose grid has a data row and cleared by CloseExport; it decides
    ''' whether the trailer reports success or an error line.
    ''' </summary>
    Private MblnDataCollected As Boolean
    ''' <summary>
    ''' Built by OpenExport and read by every later method, so OpenExport must run first.
    ''' </summary>
    Private LStr_ExportPath As String
    ''' <summary>
    ''' Nothing in interactive runs; when set, a Task Name line, attribute or column is written.
    ''' </summary>
    Private LStrTask As String
    ''' <summary>
    ''' Anchor counter shared by AddTabs and ExportAsHTML; both count up from 0 after a reset, so
    ''' the Nth link #RepN points at the Nth section.
    ''' </summary>
    Private LI_TabIndex As Int32
    ''' <summary>
    ''' Shared writer that each open, export and close method reassigns and closes before it returns
    ''' on the normal path.
    ''' </summary>
    Dim _StreamWriter As StreamWriter
    ''' <summary>
    ''' Number of data rows (header excluded) that the current Export writes; computed in Export.
    ''' </summary>
    Private LRowCount As Integer
    ''' <summary>
    ''' Set by OpenTabs; when True, each HTML section gets a link back to the 'Top' anchor of the
    ''' link list.
    ''' </summary>
    Private LB_ProvideTop As Boolean
    ''' <summary>
    ''' True when OpenExport received a task name; it controls the URL override in Export and the
    ''' tblHeader cleanup in ExportAsMDB.
    ''' </summary>
    Private blnIsScheduleMode As Boolean

    ''' <summary>
    ''' Only stores the arguments and builds the helper object; no file is touched until OpenExport
    ''' runs.
    ''' </summary>
    Public Sub New(ByVal AStr_AppFullName As String, ByVal AStr_AppVersion As String, ByVal AStr_LogPath As String, ByVal AStr_SrcUrl As String, ByVal AStr_RepName As String, ByVal Astr_ExportDir As String, ByVal AStr_ExportFileName As String, ByVal Astr_ExportFormat As String, ByVal AObj_Grid As Object, ByVal AB_IsEval As Boolean, Optional ByVal AStr_TabName As String = "", Optional ByVal AStr_TableName As String = "")
        LStr_AppFullName = AStr_AppFullName
        LStr_AppVersion = AStr_AppVersion
        LStr_LogPath = AStr_LogPath
        LStr_SrcUrl = AStr_SrcUrl
        LStr_RepName = AStr_RepName
        LStr_ExportDir = Astr_ExportDir
        LStr_ExportFileName = AStr_ExportFileName
        LStr_ExportFormat = Astr_ExportFormat
        LObj_Grid = AObj_Grid
        ' Inverted: passing AB_IsEval = False turns the MaxEvalRecords cap on, and passing True
        ' turns it off. For example, a grid with 50 data rows and AB_IsEval False writes 10 rows
        ' per Export.
        LB_IsEval = Not AB_IsEval
        LI_TabIndex = 0
        LStr_TabName = AStr_TabName
        LStr_TableName = AStr_TableName
        ' CheckWss runs before MObj_Glob is assigned, and its result is passed to the clsGlobal
        ' constructor.
        MObj_Glob = New JalreNo.clsGlobal(LStr_LogPath, LStr_AppFullName, CheckWss())
        LB_ProvideTop = False
    End Sub


    ''' <summary>
    ''' Creates the export file and writes its header. AStrTask doubles as the schedule-mode switch
    ''' and is Nothing for interactive runs. Returns False for a format outside the four cases or on
    ''' any trapped error.
    ''' </summary>
    Public Function OpenExport(Optional ByVal AStrTask As String = Nothing) As Boolean
        On Error GoTo L0
        If AStrTask Is Nothing Then
            blnIsScheduleMode = False
        Else
            blnIsScheduleMode = True
        End If

        LStrTask = AStrTask

        ' CreateDirectory also creates any missing parent folders.
        If Not Directory.Exists(LStr_ExportDir) Then
            Directory.CreateDirectory(LStr_ExportDir)
        End If

        ' Example: directory "C:\Out", file "Rep" and format "CSV" give "C:\Out\Rep.CSV".
        LStr_ExportPath = LStr_ExportDir & "\" & LStr_ExportFileName & "." & LStr_ExportFormat

        Select Case LStr_ExportFormat
            Case "CSV"
                Return OpenCSV()
            Case "HTML"
                Return OpenHTML()
            Case "MDB"
                Return OpenMDB()
            Case "XML"
                Return OpenXML()
        End Select

        ' Reached only when the format matched none of the four cases.
        LB_ProvideTop = False

        Return False

L0:
        ' Err.Erl reports the last numeric line label executed before the error, so the numbered
        ' labels in these methods locate the failing step in the log.
        MObj_Glob.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod().Name, CStr(Err.Erl), CStr(Err.Number), Err.Description, "")
        Return False
    End Function

    ''' <summary>
    ''' Writes the format's trailer and resets MblnDataCollected, so it must come after the last
    ''' Export. MDB has no trailer and returns True at once.
    ''' </summary>
    Public Function CloseExport() As Boolean
        On Error GoTo L0
        If LStr_ExportFormat = "MDB" Then
            Return True
1:
        End If
        ' AppendText creates the file if it is missing and writes at the end, keeping everything
        ' that Open and Export wrote.
        _StreamWriter = File.AppendText(LStr_ExportPath)
        Select Case LStr_ExportFormat
            Case "HTML"
                ' True when at least one Export saw data rows; otherwise the page ends with an
                ' error notice instead of the end banner.
                If MblnDataCollected Then
2:
                    _StreamWriter.WriteLine("   <Br/><Font style='width:100%;background-color:#ffeee0;text-align:center'>End of report</Font>")
                Else
3:
                    _StreamWriter.WriteLine("   <Br/><Font Color='Red'>Error in collecting data for all selected items.</Font>")
                End If

4:
                _StreamWriter.WriteLine(" </Body>")
5:
                _StreamWriter.WriteLine("</Html>")

            Case "XML"
                If Not MblnDataCollected Then
6:
                    _StreamWriter.WriteLine("Error in collecting data for all selected items.")
                End If
7:
                ' Closes the ARKSP root element that OpenXML started.
                _StreamWriter.WriteLine("</ARKSP>")

            ' CSV gets no trailer on success; only a failure adds a line.
            Case "CSV"
                If Not MblnDataCollected Then
8:
                    _StreamWriter.WriteLine("Error in collecting data for all selected items.")
                End If
        End Select
        _StreamWriter.Flush()
9:
        _StreamWriter.Close()
        ' Cleared so a reused instance starts its next export with no data recorded.
        MblnDataCollected = False
        Return True

L0:
        MObj_Glob.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod().Name, CStr(Err.Erl), CStr(Err.Number), Err.Description, "")
        Return False

    End Function

    ''' <summary>
    ''' Writes one grid snapshot to the open export. Any format other than CSV, MDB or XML goes to
    ''' the HTML writer. This method has no error handler of its own, so an error in the row
    ''' calculation reaches the caller.
    ''' </summary>
    Public Function Export(ByVal AStr_TabName As String, Optional ByVal AStrURL As String = "", Optional ByVal AStrCriteria As String = Nothing, Optional ByVal AStrScope As String = Nothing, Optional ByVal AStrGroupBy As String = Nothing) As Boolean

        ' Only ever sets the flag, so one populated grid among several empty ones marks the whole
        ' export as having data.
        If LObj_Grid.Rows > 1 Then MblnDataCollected = True

        ' Rows includes the header row, so Rows - 1 is the data-row count. With the cap on, a
        ' 4-row grid writes 3 rows and a 25-row grid writes 10; with the cap off, the 25-row grid
        ' writes all 24.
        LRowCount = IIf(LB_IsEval, IIf(LObj_Grid.Rows - 1 < MaxEvalRecords, LObj_Grid.Rows - 1, MaxEvalRecords), LObj_Grid.Rows - 1)
        LStrCriteria = AStrCriteria
        LStrGroupBy = AStrGroupBy
        LStrScope = AStrScope
        ' In schedule mode the per-call URL replaces the stored source URL that the MDB header row
        ' and the text-format fallback read; an empty argument blanks it. Interactive runs keep
        ' the constructor URL.
        If blnIsScheduleMode Then LStr_SrcUrl = AStrURL
        Select Case LStr_ExportFormat
            Case "CSV"
                Return ExportAsCSV(AStr_TabName, AStrURL)
            Case "MDB"
                ' MDB uses the constructor's table name rather than the tab name; ExportAsMDB
                ' falls back to the tab name when that table name is empty.
                Return ExportAsMDB(AStr_TabName, LStr_TableName)
            Case "XML"
                Return ExportAsXML(AStr_TabName, AStrURL)
            Case Else
                Return ExportAsHTML(AStr_TabName, AStrURL)
        End Select

    End Function

    ''' <summary>
    ''' Starts the HTML link list; other formats report success and write nothing. It enables the
    ''' Top links that point back to the anchor written here and resets the anchor counter.
    ''' </summary>
    Public Function OpenTabs() As Boolean
        If LStr_ExportFormat <> "HTML" Then Return True

        LI_TabIndex = 0
        LB_ProvideTop = True
        ' Each piece is appended separately, and a failed append stops the sequence with False.
        If Not AppendText("  <Font Id='Top'><B>URL(s)</B>") Then Return False
        Return AppendText("<UL Style='Margin-Top:0Px'>")

    End Function

    ''' <summary>
    ''' The counter is incremented before use, so the first tab links to #Rep1, matching the Font Id
    ''' that the first ExportAsHTML section writes after CloseTabs resets the counter.
    ''' </summary>
    Public Function AddTabs(ByVal AStr_Tab As String) As Boolean
        If LStr_ExportFormat <> "HTML" Then Return True
        LI_TabIndex = LI_TabIndex + 1
        Return AppendText("   <Li><A Href='#Rep" & LI_TabIndex & "'>" & AStr_Tab & "</A></LI>")
    End Function

    ''' <summary>
    ''' Resets the counter so ExportAsHTML numbering restarts at 1 and lines up with the links; this
    ''' method has no format check of its own.
    ''' </summary>
    Public Function CloseTabs() As Boolean
        LI_TabIndex = 0
        Return AppendText("  </UL>")

    End Function

    ''' <summary>
    ''' CreateText truncates any earlier file, so the header always begins a fresh file; every field
    ''' goes through DblQuotes.
    ''' </summary>
    Private Function OpenCSV() As Boolean
        On Error GoTo L0


1:      _StreamWriter = File.CreateText(LStr_ExportPath)
2:      _StreamWriter.WriteLine(DblQuotes(LStr_AppFullName))
3:      _StreamWriter.WriteLine("")
4:      _StreamWriter.WriteLine(DblQuotes("Date") & "," & DblQuotes(Now))
        ' The Task Name row appears only in schedule mode.
        If Not IsNothing(LStrTask) Then
            _StreamWriter.WriteLine(DblQuotes("Task Name") & "," & DblQuotes(LStrTask))
        End If

        _StreamWriter.WriteLine(DblQuotes("Report Category") & "," & DblQuotes(LStr_RepName))
5:      _StreamWriter.WriteLine(DblQuotes("Report Name") & "," & DblQuotes(LStr_TabName))

8:      _StreamWriter.WriteLine("")
9:      _StreamWriter.Close()
        ' The writer is closed here; Export reopens the file in append mode.
        Return True

L0:
        ' The log detail joins the source URL and the export path.
        MObj_Glob.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod().Name, CStr(Err.Erl), CStr(Err.Number), Err.Description, LStr_SrcUrl & " - " & LStr_ExportPath)
        Return False
    End Function

    ''' <summary>
    ''' Writes the HTML head with inline styles and an info table holding the application name,
    ''' timestamp, task, category and report name. Body and Html stay open for Export sections, and
    ''' CloseExport closes them.
    ''' </summary>
    Private Function OpenHTML() As Boolean
        On Error GoTo L0


1:      _StreamWriter = File.CreateText(LStr_ExportPath)
        With _StreamWriter
            .WriteLine("<Html>")
            .WriteLine(" <Head>")
            ' Category and tab name are joined with no separator and no escaping.
            .WriteLine("  <Title>" & LStr_RepName & LStr_TabName & "</Title>")
            .WriteLine("  <Style>")
            .WriteLine("  <!--")
            .WriteLine("  HR     {Height:1Px;Width:100%;}")
            .WriteLine("  Table  {Width:100%;Border-Collapse:Collapse;Border:1px Outset}")
            .WriteLine("  TH     {background-color:#d4d0c8;Border:1Px Outset}")
            .WriteLine("  TR     {Text-Align:Left;Vertical-Align:Top;Font-Size:14;Font-Weight:regular}")
            .WriteLine("  TD     {Border-Right:1Px Solid;;Vertical-Align:Top;Font-Size:16;}")
            .WriteLine("  .TableNone {Width:100%;Border:0Px}")
            .WriteLine("  .TableInfo {Width:0%;Border:0Px}")
            .WriteLine("  .TdNone {Border:0Px}")
            ' Tr0 and Tr1 are the alternating row classes that ExportAsHTML picks.
            .WriteLine("  .Tr0    {BackGround-Color:#FFFFFF}")
            .WriteLine("  .Tr1    {BackGround-Color:#EEEEEE}")
            .WriteLine("  -->")
            .WriteLine("  </Style>")
            .WriteLine(" </Head>")
            .WriteLine(" <Body>")
            .WriteLine("  <Table Class='TableNone'Border='1'>")
            .WriteLine("    <Tr>")
            .WriteLine("    <Td Class='TdNone'><Font Size='4'><B>" & LStr_AppFullName & "</B></Font></Td>")
            .WriteLine("    <Td Class='TdNone' Align='Right'>" & Now & "</Td>")
            .WriteLine("    </Tr>")
            .WriteLine("    <Tr><Td Class='TdNone' Colspan='3'><Hr/></Td></Tr>")
            .WriteLine("    <Tr>")
            .WriteLine("    <Td Class='TdNone' ColSpan='3'>")
            .WriteLine("    <Table Border='1' Class='TableInfo'>")
            .WriteLine("    </Tr>")
            If Not IsNothing(LStrTask) Then
                .WriteLine("    <Tr>")
                .WriteLine("    <Td Class='TdNone' VAlign='Top'><B>Task Name: &nbsp;</B></Td>")
                ' Only angle brackets are escaped so values display as text; other characters such
                ' as '&' pass through unchanged.
                .WriteLine("    <Td Class='TdNone'>" & LStrTask.Replace("<", "&lt;").Replace(">", "&gt;") & "</Td>")
                .WriteLine("    </Tr>")
            End If

            .WriteLine("    <Tr>")
            .WriteLine("    <Td Class='TdNone' VAlign='Top'><B>Report Category: &nbsp;</B></Td>")
            .WriteLine("    <Td Class='TdNone'>" & LStr_RepName.Replace("<", "&lt;").Replace(">", "&gt;") & "</Td>")
            .WriteLine("    </Tr>")
            .WriteLine("    <Tr>")
            .WriteLine("    <Td Class='TdNone' VAlign='Top'><B>Report Name: &nbsp;</B></Td>")
            .WriteLine("    <Td Class='TdNone'>" & LStr_TabName.Replace("<", "&lt;").Replace(">", "&gt;") & "</Td>")
            .WriteLine("    </Tr>")
            .WriteLine("    </Table>")
            .WriteLine("    </Td>")
            .WriteLine("    </Tr>")
            .WriteLine("    </Table>")
2:          .Close()
        End With
        Return True

L0:
        MObj_Glob.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod().Name, CStr(Err.Erl), CStr(Err.Number), Err.Description, LStr_ExportPath)
        Return False
    End Function

    ''' <summary>
    ''' Writes the XML declaration and the ARKSP start tag, whose attributes carry version, optional
    ''' task, category, date and report name; Quotes wraps each value in single quotes.
    ''' </summary>
    Private Function OpenXML() As Boolean
        On Error GoTo L0

1:      _StreamWriter = File.CreateText(LStr_ExportPath)
        With _StreamWriter
            .WriteLine("<?xml version='1.0'?>")
            ' Write rather than WriteLine, so all attributes build up on one line until the
            ' closing '>'.
            .Write("<ARKSP Version=" & Quotes(LStr_AppVersion))
            If Not IsNothing(LStrTask) Then
                .Write(" TaskName=" & Quotes(LStrTask))
            End If
            .Write(" ReportCategory=" & Quotes(LStr_RepName) & " ReportDate=" & Quotes(Now))
            .Write(" ReportName=" & Quotes(LStr_TabName) & ">")
            .Close()
        End With
        Return True

L0:
        MObj_Glob.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod().Name, CStr(Err.Erl), CStr(Err.Number), Err.Description, "")
        Return False
    End Function

    ''' <summary>
    ''' Makes sure the Access file and its tblHeader table exist. With no handler here, errors from
    ''' CreateMDB or TableExists are trapped by OpenExport, which logs them and returns False.
    ''' </summary>
    Private Function OpenMDB() As Boolean

        ' An existing file is reused, so later exports add tables to the same database.
        If Not File.Exists(LStr_ExportPath) Then
            MObj_Glob.CreateMDB(LStr_ExportPath)
        End If

6:
        ' Checked again because the file may still be missing after CreateMDB; the method then
        ' returns False.
        If File.Exists(LStr_ExportPath) Then
7:          If Not TableExists(LStr_ExportPath, "tblHeader") Then
                ' tblHeader gets one row per exported table describing its source and options.
                MObj_Glob.ExecuteQuery("Create table tblHeader ([Product Version] text(10), [Report Date] Date, [Task Name] Text(255), [Report Category] text(255), [Report Name] text(255), [Host_or_URL] text(255), [Table Name] text(255), [Other Options] Text(100), [Criteria] Memo, [Scope] Text(100))", LStr_ExportPath)
9:          End If
        End If
        ' True only if the database file now exists.
        Return File.Exists(LStr_ExportPath)
10:

    End Function

    ''' <summary>
    ''' Creates a table named after the grid with one Memo column per grid column, copies LRowCount
    ''' rows into it, then adds a tblHeader row. The handler logs the error, sets LblnError and
    ''' resumes at the next statement, so later steps still run and the failure shows only in the
    ''' result.
    ''' </summary>
    Private Function ExportAsMDB(ByVal AStr_TabName As String, ByVal AStr_TableName As String) As Boolean
        On Error GoTo L0
        Dim LObj_Conn, LObj_RS As Object
        Dim LStr_SQL As String
        Dim LInt_Cnt As Integer
        Dim LLng_RowCnt As Long
        Dim LblnError As Boolean

        LblnError = False
        If AStr_TableName = "" Then
            AStr_TableName = AStr_TabName

        End If

        ' JetName turns square brackets into parentheses so names fit inside [..] delimiters; for
        ' example, "Sites [All]" becomes "Sites (All)".
        AStr_TableName = JetName(AStr_TableName)

1:      LStr_SQL = "Create Table [" & AStr_TableName & "] ("
2:      With LObj_Grid
3:          For LInt_Cnt = 0 To .Cols - 1
4:              LStr_SQL = LStr_SQL & "[" & JetName(.TextMatrix(0, LInt_Cnt)) & "] Memo, "
5:          Next
        End With
6:      LStr_SQL = Left(LStr_SQL, Len(LStr_SQL) - 2) & ")"

7:      LObj_Conn = MObj_Glob.OpenConnection(LStr_ExportPath)

        'Delete table information from tblHeader table if it is already existing
        If Not blnIsScheduleMode Then
            ' Interactive runs first remove any earlier header row for the same table, comparing
            ' lower-cased names; scheduled runs keep accumulating rows.
            LObj_Conn.Execute("Delete from tblHeader Where lcase([Table Name])=" & Quotes(LCase(AStr_TableName)))
        End If

8:      LObj_Conn.Execute(LStr_SQL)
        ' If CREATE TABLE failed, the handler has set LblnError; interactive runs then close the
        ' connection and return False, while scheduled runs go on to the insert steps.
        If Not blnIsScheduleMode Then
            If LblnError Then
9:              LObj_Conn.Close()
10:             LObj_Conn = Nothing
                Return False
            End If

        End If
11:     LObj_RS = MObj_Glob.OpenQuery("Select * from [" & AStr_TableName & "]", LObj_Conn)
12:     With LObj_Grid
14:         For LLng_RowCnt = 1 To LRowCount
15:             LObj_RS.AddNew()
16:             For LInt_Cnt = 0 To .Cols - 1
17:                 LObj_RS(JetName(.TextMatrix(0, LInt_Cnt))) = .TextMatrix(LLng_RowCnt, LInt_Cnt)
18:             Next
19:             LObj_RS.Update()
20:         Next
        End With
21:     LObj_RS.Close()
22:     LObj_RS = Nothing

        ' update the Table tblheader table
23:     LObj_RS = MObj_Glob.OpenQuery("Select * from tblHeader", LObj_Conn)
        ' When OpenQuery returns Nothing, no header row is written.
        If Not IsNothing(LObj_RS) Then
24:         LObj_RS.AddNew()
            LObj_RS.Fields("Product Version").value = LStr_AppVersion
            LObj_RS.Fields("Report Category").value = LStr_RepName
            LObj_RS.Fields("Report Name").value = AStr_TabName
            LObj_RS.Fields("Host_or_URL").value = LStr_SrcUrl
            LObj_RS.Fields("Table Name").value = AStr_TableName
            LObj_RS.Fields("Report Date").value = Now()
            ' A Nothing option leaves its column unset.
            If Not IsNothing(LStrGroupBy) Then
                LObj_RS.fields("Other Options").Value = LStrGroupBy
            End If
            If Not IsNothing(LStrScope) Then
                LObj_RS.fields("Scope").Value = LStrScope
            End If

            ' Comparing with "" treats Nothing as equal to "", so Criteria and Task Name are
            ' filled only when a non-empty task name was supplied.
            If LStrTask <> "" Then ' If LStrTask is nothing and updates the Criteria and Task name column of tblheader table with nothing
                LObj_RS.fields("Criteria").Value = LStrCriteria
                LObj_RS.fields("Task Name").Value = LStrTask
            End If

            LObj_RS.Update()
            LObj_RS.Close()
            LObj_RS = Nothing
        End If

25:     LObj_Conn.Close()
26:     LObj_Conn = Nothing
        GC.Collect()
        ' False if any step reached the handler.
        Return Not LblnError
L0:
        MObj_Glob.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod().Name, CStr(Err.Erl), CStr(Err.Number), Err.Description, "")
        LblnError = True
        ' Resume Next continues with the statement after the failing one; LblnError keeps the
        ' failure for the return value.
        Resume Next
    End Function

    ''' <summary>
    ''' Appends one report section: a rule, an optional Top link, an info block (URL or Host, scope,
    ''' options, criteria), then the data table or a no-data notice.
    ''' </summary>
    Private Function ExportAsHTML(ByVal AStr_TabName As String, Optional ByVal AStrURL As String = "") As Boolean
        On Error GoTo L0
        Dim LL_RowCnt As Long
        Dim LStr_Data As String
        Dim LInt_ColCnt As Integer
        Dim LblnError As Boolean

        ' Cleared here and set only by the handler; the check right after opening the file returns
        ' False when the open failed.
        LblnError = False
        ' An empty URL falls back to the stored source URL.
        If AStrURL = "" Then AStrURL = LStr_SrcUrl
        ' Incremented before writing, so this section's anchor RepN matches the Nth link written
        ' by AddTabs.
        LI_TabIndex = LI_TabIndex + 1
1:      _StreamWriter = File.AppendText(LStr_ExportPath)
2:      If LblnError Then Return False
        With _StreamWriter
3:          .WriteLine("  <Table Class='TableNone'>")
            .WriteLine("   <Tr><Td Class='TdNone' Colspan='2'><Hr/></Td></Tr>")
5:          .WriteLine("   <Tr>")
7:          If LB_ProvideTop Then
                .WriteLine("    <Td Class='TdNone' Width='5%' Align='Right'><A Href='#Top'>Top</A></Td>")

            End If

8:          .WriteLine("   </Tr>")
9:          .WriteLine("  </Table>")
10:         If Not IsNothing(LStrCriteria) Or Not IsNothing(LStrGroupBy) Or Not IsNothing(LStrScope) Then
                ' The wrapping info table opens only when at least one option is set, and the same
                ' test below closes it; otherwise the URL row is written without it.
                .WriteLine("  <Table Class='TableInfo'>")
            End If
            .WriteLine("   <Tr>")
            If AStrURL.StartsWith("http://") Or AStrURL.StartsWith("https://") Then
                .WriteLine("   <Td Class='TdNone' VAlign='Top'><B>URL: &nbsp;</B></Td>")
                .WriteLine("    <Td  Class='TdNone'><Font Id='Rep" & LI_TabIndex & "'>" & AStrURL & "</Font></Td>")
            Else
                .WriteLine("   <Td Class='TdNone' VAlign='Top'><B>Host: &nbsp;</B></Td>")
                .WriteLine("   <Td Class='TdNone'>" & AStrURL.Replace("<", "&lt;").Replace(">", "&gt;") & "</Td>")
            End If
            .WriteLine("   </Tr>")
            If Not IsNothing(LStrScope) Then
                .WriteLine("   <Tr>")
                .WriteLine("   <Td Class='TdNone' VAlign='Top'><B>Scope: &nbsp;</B></Td>")
                .WriteLine("   <Td Class='TdNone'>" & LStrScope.Replace("<", "&lt;").Replace(">", "&gt;") & "</Td>")
                .WriteLine("   </Tr>")
            End If
            If Not IsNothing(LStrGroupBy) Then
                .WriteLine("   <Tr>")
                .WriteLine("   <Td Class='TdNone' VAlign='Top'><B>Other options: &nbsp;</B></Td>")
                .WriteLine("   <Td Class='TdNone'>" & LStrGroupBy.Replace("<", "&lt;").Replace(">", "&gt;") & "</Td>")
                .WriteLine("   </Tr>")
            End If
            If Not IsNothing(LStrCriteria) Then
                .WriteLine("   <Tr>")
                .WriteLine("   <Td Class='TdNone' VAlign='Top'><B>Criteria: &nbsp;</B></Td>")
                .WriteLine("   <Td Class='TdNone'>" & LStrCriteria.Replace("<", "&lt;").Replace(">", "&gt;") & "</Td>")
                .WriteLine("   </Tr>")
            End If
            If Not IsNothing(LStrCriteria) Or Not IsNothing(LStrGroupBy) Or Not IsNothing(LStrScope) Then
                .WriteLine("  </Table><BR/>")
            End If

            ' Rows = 1 means the grid holds only its header row.
            If LObj_Grid.Rows = 1 Then
                .WriteLine("   <Font Color='Red'>No data is available</Font><Br><Br>")
            Else
                .WriteLine("   <Table>")
                .WriteLine("    <Tr>")
                With LObj_Grid
                    For LInt_ColCnt = 0 To .Cols - 1
                        ' Header cells are written as they are, unlike the escaped data cells
                        ' below.
                        _StreamWriter.WriteLine("     <Th>" & .TextMatrix(0, LInt_ColCnt) & "</Th>")
                    Next

                    ' Data rows follow; (row + 1) Mod 2 gives Tr0 for row 1 and Tr1 for row 2,
                    ' alternating white and grey.
                    _StreamWriter.WriteLine("    </Tr>")

18:                 For LL_RowCnt = 1 To LRowCount
19:                     _StreamWriter.WriteLine("    <Tr Class='Tr" & (LL_RowCnt + 1) Mod 2 & "'>")

20:                     For LInt_ColCnt = 0 To .Cols - 1
23:                         LStr_Data = Replace(Replace(Replace(CStr(.TextMatrix(LL_RowCnt, LInt_ColCnt)), "<", "&lt;"), ">", "&gt;"), vbCrLf, "<Br/>")
24:                         If LStr_Data = "" Then
                                ' An empty cell gets a non-breaking space so the cell still
                                ' renders.
                                LStr_Data = "&nbsp;"
                            End If
25:                         _StreamWriter.WriteLine("     <Td>" & LStr_Data & "</Td>")
28:                     Next
29:                     _StreamWriter.WriteLine("    </Tr>")
30:                 Next
                End With

31:             _StreamWriter.WriteLine("   </Table>")
32:             _StreamWriter.WriteLine("   <Br/>")

            End If
        End With
        _StreamWriter.Close()
        ' Reports any error trapped along the way.
        Return Not LblnError


L0:
        MObj_Glob.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod().Name, CStr(Err.Erl), CStr(Err.Number), Err.Description, "")
        LblnError = True
        Resume Next
    End Function

    ''' <summary>
    ''' Appends one Report element: a URL or Host attribute, optional Scope, OtherOptions and
    ''' Criteria children, then one Properties block per data row with a Property per column named
    ''' from the header row.
    ''' </summary>
    Private Function ExportAsXML(ByVal AStr_TabName As String, Optional ByVal AStrURL As String = "") As Boolean
        On Error GoTo L0
        Dim LInt_ColCnt As Integer
        Dim LL_RowCnt As Long
        Dim LblnError As Boolean

        LblnError = False
1:      _StreamWriter = File.AppendText(LStr_ExportPath)
2:      If LblnError Then Return False
        If AStrURL = "" Then AStrURL = LStr_SrcUrl
        With _StreamWriter
            If AStrURL.StartsWith("http://") Or AStrURL.StartsWith("https://") Then
                ' The attribute value escapes only angle brackets and sits inside single quotes.
                .WriteLine(" <Report URL='" & AStrURL.Replace("<", "&lt;").Replace(">", "&gt;") & "'>")
            Else
                .WriteLine(" <Report Host='" & AStrURL.Replace("<", "&lt;").Replace(">", "&gt;") & "'>")
            End If

            If Not IsNothing(LStrScope) Then
                .WriteLine(" <Scope>" & LStrScope.Replace("<", "&lt;").Replace(">", "&gt;") & "</Scope>")
            End If

            If Not IsNothing(LStrGroupBy) Then
                .WriteLine(" <OtherOptions>" & LStrGroupBy.Replace("<", "&lt;").Replace(">", "&gt;") & "</OtherOptions>")
            End If

            If Not IsNothing(LStrCriteria) Then
                .WriteLine(" <Criteria>" & LStrCriteria.Replace("<", "&lt;").Replace(">", "&gt;") & "</Criteria>")
            End If

            ' With no data rows, the notice is written as text inside Report.
            If LObj_Grid.Rows = 1 Then
                .WriteLine("No data is available.")
                .WriteLine("</Report>")
4:
            Else
5:              With LObj_Grid
                    For LL_RowCnt = 1 To LRowCount
                        _StreamWriter.WriteLine("   <Properties>")

                        For LInt_ColCnt = 0 To .Cols - 1
                            ' The header text becomes the Name attribute through Quotes.
                            _StreamWriter.Write("       <Property Name=" & Quotes(.TextMatrix(0, LInt_ColCnt)) & ">")
                            ' '&' is replaced first so the entities added for '<' and '>' are not
                            ' escaped again. Line breaks are replaced last, so they become Br/
                            ' elements inside the Property.
                            _StreamWriter.WriteLine((Replace(Replace(Replace(Replace(CStr(.TextMatrix(LL_RowCnt, LInt_ColCnt)), "&", "&amp;"), "<", "&lt;"), ">", "&gt;"), vbCrLf, "<Br/>")) & "</Property>")
                        Next
                        _StreamWriter.WriteLine("   </Properties>")

                    Next
                End With
                _StreamWriter.WriteLine("</Report>")
            End If
        End With
        _StreamWriter.Close()
        Return Not LblnError

L0:
        MObj_Glob.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod().Name, CStr(Err.Erl), CStr(Err.Number), Err.Description, "")
        LblnError = True
        Resume Next
    End Function

    ''' <summary>
    ''' Appends one block: a URL or Host row, optional option rows, a blank line, then a header row
    ''' and LRowCount data rows with every field double-quoted. It uses a local writer instead of
    ''' _StreamWriter.
    ''' </summary>
    Private Function ExportAsCSV(ByVal AStr_TabName As String, Optional ByVal AStrURL As String = "") As Boolean
        On Error GoTo L0

        Dim LBnError As Boolean
        Dim LBy_Strm As System.IO.StreamWriter
        Dim LInt_Col As Int32
        Dim LLng_Row As Int64
        Dim LStr_Data As String


        LBnError = False

1:      LBy_Strm = File.AppendText(LStr_ExportPath)

        If AStrURL = "" Then AStrURL = LStr_SrcUrl

        ' True only if the file open failed and the handler resumed here.
        If LBnError Then Return False
        With LBy_Strm
            If AStrURL.StartsWith("http://") Or AStrURL.StartsWith("https://") Then
                .WriteLine(DblQuotes("URL") & "," & DblQuotes(AStrURL))
            Else
                .WriteLine(DblQuotes("Host") & "," & DblQuotes(AStrURL))
            End If

            If Not IsNothing(LStrScope) Then
                .WriteLine(DblQuotes("Scope") & "," & DblQuotes(LStrScope))
            End If
            If Not IsNothing(LStrGroupBy) Then
                .WriteLine(DblQuotes("Other options") & "," & DblQuotes(LStrGroupBy))
            End If

            If Not IsNothing(LStrCriteria) Then
                .WriteLine(DblQuotes("Criteria") & "," & DblQuotes(LStrCriteria))
            End If
            .WriteLine("")
            If LObj_Grid.Rows = 1 Then
                .WriteLine(DblQuotes("No data is available."))
                .WriteLine("")
                .WriteLine("")

            Else
                With LObj_Grid

                    For LInt_Col = 0 To .Cols - 1
                        ' The comma is omitted after the last column.
                        LBy_Strm.Write(DblQuotes(.TextMatrix(0, LInt_Col)) & IIf(LInt_Col <> .Cols - 1, ",", ""))
                    Next
                    LBy_Strm.WriteLine("")

                    For LLng_Row = 1 To LRowCount

                        For LInt_Col = 0 To .Cols - 1

                            ' Line breaks become spaces and commas become semicolons before
                            ' quoting, so each record stays on one line; for example, "a,b" + CRLF
                            ' + "c" is written as "a;b c".
                            LStr_Data = Replace(CStr(.TextMatrix(LLng_Row, LInt_Col)), vbCrLf, " ")
                            LBy_Strm.Write(DblQuotes(Replace(LStr_Data, ",", ";")))
                            LBy_Strm.Write(IIf(LInt_Col <> .Cols - 1, ",", ""))
                        Next
                        LBy_Strm.WriteLine("")
                    Next
                    LBy_Strm.WriteLine("")
                End With
            End If

        End With

        LBy_Strm.Close()

        Return Not LBnError

L0:
        MObj_Glob.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod().Name, CStr(Err.Erl), CStr(Err.Number), Err.Description, "")
        LBnError = True
        Resume Next
    End Function

    ''' <summary>
    ''' Counts consecutive rows from AI_StartRow whose cell in column AI_ColPos equals the start
    ''' cell, stopping at the first difference or at the end of the grid. The function name serves
    ''' as the counter and starts at 0; for example, the values A, A, B give 2.
    ''' </summary>
    Private Function GetRowsOccupied(ByVal AGrd As Object, ByVal AI_ColPos As Int32, ByVal AI_StartRow As Int64) As Int64
        Dim LL_Cnt As Long
        Dim LStr_Data As String

        LStr_Data = AGrd.TextMatrix(AI_StartRow, AI_ColPos)
        For LL_Cnt = AI_StartRow To AGrd.Rows - 1
            If AGrd.TextMatrix(LL_Cnt, AI_ColPos) <> LStr_Data Then Exit For
            GetRowsOccupied = GetRowsOccupied + 1
        Next
    End Function

    ''' <summary>
    ''' Wraps a value in single quotes and doubles any single quote inside it, so "it's" becomes
    ''' 'it''s'; used for the SQL literal in the tblHeader delete and for XML attributes.
    ''' </summary>
    Function Quotes(ByVal Data As Object) As String
        Quotes = "'" & Replace(Data, "'", "''") & "'"
    End Function

    ''' <summary>
    ''' CSV field form: wraps in double quotes and doubles any embedded ones, so a"b becomes "a""b".
    ''' Replace converts non-string data such as Now to text.
    ''' </summary>
    Function DblQuotes(ByVal Data As Object) As String
        DblQuotes = """" & Replace(Data, """", """""") & """"
    End Function

    Private Function JetName(ByVal AStr_Name As String) As String
        Return Replace(Replace(AStr_Name, "[", "("), "]", ")")
    End Function

    ''' <summary>
    ''' Appends one line through the VB file-number API rather than the shared writer, opening and
    ''' closing the file on each call; FreeFile supplies an unused number.
    ''' </summary>
    Private Function AppendText(ByVal AStr_Text As String) As Boolean
        On Error GoTo L0
        Dim LI_FileNumber As Integer

1:
2:      LI_FileNumber = FreeFile()
3:      FileOpen(LI_FileNumber, LStr_ExportPath, OpenMode.Append)
        PrintLine(LI_FileNumber, AStr_Text)
4:      FileClose(LI_FileNumber)
        Return True
L0:
        MObj_Glob.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod().Name, CStr(Err.Erl), CStr(Err.Number), Err.Description, "")

        Return False
    End Function

    ''' <summary>
    ''' Opens its own Jet 4.0 connection and scans the ADOX catalog for an entry of type "TABLE"
    ''' with the given name. Returns False for an empty path. It has no handler, so errors reach the
    ''' caller.
    ''' </summary>
    Private Function TableExists(ByVal strDBName As String, ByVal AStr_Table As String) As Boolean
        'to check whether table is already existing or not
        Dim adoCatalog As Object 'ADOX.Catalog
        Dim adoTable As Object 'ADOX.Table
        Dim adoConn As Object
        Dim objTable As Object

        TableExists = False
        If Len(strDBName) = 0 Then Exit Function
        adoCatalog = CreateObject("ADOX.Catalog")
        adoTable = CreateObject("ADOX.Table")

        adoConn = CreateObject("ADODB.Connection")

        adoConn.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & strDBName)
        adoCatalog.ActiveConnection = adoConn

        For Each objTable In adoCatalog.Tables
            If objTable.Type = "TABLE" Then
                If objTable.Name = AStr_Table Then
                    TableExists = True
                End If
            End If
        Next

        adoCatalog = Nothing
        adoTable = Nothing
        adoConn.Close()
        adoConn = Nothing

    End Function

    ''' <summary>
    ''' Returns False only when the registry key below opens and its InstallPath value is read
    ''' without error; a missing key or any trapped error returns True.
    ''' </summary>
    Public Function CheckWss() As Boolean
        On Error GoTo L0

        Dim objRegKey As RegistryKey = Nothing
        Dim strInstallPath As String

1:      objRegKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\MICROSOFT\SHAREPOINT PORTAL SERVER")
2:      If IsNothing(objRegKey) Then
            Return True
        End If
3:      strInstallPath = objRegKey.GetValue("InstallPath")

4:      objRegKey.Close()

        Return False
L0:
        ' If the key never opened there is nothing to close.
        If IsNothing(objRegKey) Then
            Return True
        End If
        MObj_Glob.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod().Name, CStr(Err.Erl), CStr(Err.Number), Err.Description, "")
        objRegKey.Close()
        Return True
    End Function

End Class
