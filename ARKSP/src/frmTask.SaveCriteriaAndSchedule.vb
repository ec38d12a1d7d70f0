' Writes the task form's criteria grid and export grid into tblCriteria and tblSchedule, adding
' one record per grid row under the trimmed task name. Each method opens its own connection to the
' filter database through GObjGlobal and adds rows only when the recordset reports state 1. Each
' saved row advances the MDI progress bar once. On failure the error is logged and the connection
' closed. Most fields are copied from fixed grid columns, but some are cut out of formatted cell
' text by position, so those cell layouts and these offsets must change together.
Partial Public Class frmTask
    Inherits System.Windows.Forms.Form

    Private Sub SaveCriteriaDetails()
        On Error GoTo ErrSubB
        Dim objConn As Object
        Dim objRs As Object
        Dim StrReportName As String
        Dim StrTabName As String
        Dim I As Integer
        objConn = GObjGlobal.OpenConnection(GStrFilterDBName)
        If Not objConn Is Nothing Then

            objRs = GObjGlobal.OpenQuery("Select * from tblCriteria", objConn)

            If objRs.state = 1 Then

                ' Row 0 is skipped, and each later row becomes one new record.
                For I = 1 To grdCriteria.Rows - 1

                    objRs.addnew()
                    objRs("TaskName").Value = Trim(TxtTaskName.Text)
                    ' Column 0 reads "tab (report)". LastIndexOf finds the last " (", so names such
                    ' as "Version History (Library only)" stay whole. For "Site Users (Sheet1)"
                    ' the index is 10, so Mid(s, 13) gives "Sheet1)", and dropping the last
                    ' character leaves "Sheet1".
                    StrReportName = Mid(grdCriteria.TextMatrix(I, 0), grdCriteria.TextMatrix(I, 0).LastIndexOf(" (") + 3)
                    StrReportName = Mid(StrReportName, 1, Len(StrReportName) - 1)
                    ' The tab name is everything before the last " (": for "Site Users (Sheet1)"
                    ' the index is 10, and Mid(s, 1, 10) gives "Site Users". A label without " ("
                    ' makes LastIndexOf return -1, and the negative length raises an error that
                    ' sends control to ErrSubB.
                    StrTabName = Mid(grdCriteria.TextMatrix(I, 0), 1, grdCriteria.TextMatrix(I, 0).LastIndexOf(" ("))

                    objRs("ReportName").Value = StrReportName
                    objRs("TabName").Value = StrTabName

                    objRs("URL").Value = grdCriteria.TextMatrix(I, 1)

                    objRs("Scope").Value = grdCriteria.TextMatrix(I, 4)
                    objRs("List Template").Value = grdCriteria.TextMatrix(I, 5)

                    objRs("Criteria").Value = grdCriteria.TextMatrix(I, 2)

                    ' An empty filter cell gets a per-tab default. The parts are joined by
                    ' CRLF, and unlisted names get "".
                    If grdCriteria.TextMatrix(I, 3) = "" Then
                        ' The names are matched exactly and are case-sensitive, so the " (Site
                        ' only)" and " (Library only)" forms need their own entries.
                        Select Case StrTabName
                            Case "Stale Lists" : objRs("Filter").value = "Web URL" & vbCrLf & ">=" & vbCrLf & "30"
                            Case "Top List Size", "Top List Items" : objRs("Filter").value = "Web URL" & vbCrLf & "10"

                            Case "Version History (Library only)" : objRs("Filter").value = "Document URL" & vbCrLf & "10"

                            Case "Web Pages", "Web Pages (Site only)", "Site Users", "Site Groups", "List Summary", "List General Settings", "Columns", "Views", "List Users", "List Users (Site only)", "List Templates", "Unused Lists", "Date Last Modified", "All Folder Items (Library only)", "All Folder Items", "File Types", "File Types (Library only)"
                                objRs("Filter").value = "Web URL"
                            Case "Site Visitors" : objRs("Filter").value = "User"
                            Case "Page Visits" : objRs("Filter").value = "Virtual Server"
                            Case "Portal Users" : objRs("Filter").value = "Portal URL"
                            Case "List Visits" : objRs("Filter").value = "Item URL" & vbCrLf & "7"
                            Case "List Hits Summary" : objRs("Filter").value = "7"
                            Case "Newly Added Items" : objRs("Filter").value = "Created Date" & vbCrLf & "7"
                            Case "Last Modified Items" : objRs("Filter").value = "Modified Date" & vbCrLf & "7"
                            Case "Last Deleted Items (Library only)" : objRs("Filter").value = "Deleted Date" & vbCrLf & "7"
                            Case Else : objRs("Filter").value = ""
                        End Select
                    Else
                        objRs("Filter").value = grdCriteria.TextMatrix(I, 3)
                    End If

                    ' Rows that already went through Update are not undone if a later row fails.
                    objRs.update()
                    MDIform.UpdateProgressBar()

                Next
            End If
            objRs.Close()
            objRs = Nothing
            objConn.Close()
            objConn = Nothing
        End If
        Exit Sub
ErrSubB:
        ' Errors are logged with the form name and the current method's name.
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        ' Closing the connection also closes the recordset opened on it, dropping an unfinished row.
        If Not objConn Is Nothing Then
            objConn.Close()
            objConn = Nothing
        End If
        Exit Sub
    End Sub

    Private Sub SaveScheduleDetails()
        On Error GoTo ErrSubB
        Dim objConn As Object
        Dim objRs As Object
        Dim StrExportType As String
        Dim StrStringPart As String
        Dim Intratio As Integer
        Dim StrArray() As String
        Dim ArrCount As Integer
        Dim I As Integer

        objConn = GObjGlobal.OpenConnection(GStrFilterDBName)
        If Not objConn Is Nothing Then

            objRs = GObjGlobal.OpenQuery("Select * from tblSchedule", objConn)


            If objRs.State = 1 Then
                ' Row 0 is skipped, and each later row becomes one new record for the same task.
                For I = 1 To GrdExport.Rows - 1

                    objRs.AddNew()
                    objRs("TaskName").Value = Trim(TxtTaskName.Text)
                    objRs("ReportName").Value = GrdExport.TextMatrix(I, 0)

                    If GrdExport.TextMatrix(I, 1) <> "" Then

                        StrStringPart = GrdExport.TextMatrix(I, 1)
                        ' Intratio is the 1-based position of the first CR, or 0 if the cell has
                        ' no line break.
                        Intratio = InStr(StrStringPart, vbCrLf)
                        StrExportType = Replace(Trim(StrStringPart), vbCrLf, " ")
                        ' The export type is characters 12 to 15 of the trimmed cell, with CRLFs
                        ' turned into single spaces. If the first line is 14 characters long, this
                        ' yields characters 12 to 14 plus the space that replaced the CRLF, and
                        ' Trim removes that space.
                        StrExportType = Trim(Mid(StrExportType, 12, 4))
                        objRs("ExportType").Value = StrExportType
                        ' The path starts 10 characters after the CR. It is counted on the
                        ' untrimmed cell and runs to the end of the cell. With the CR at 15, the
                        ' second line starts at 17, so the path begins at its ninth character,
                        ' position 25. With no CRLF, the path starts at character 10.
                        StrExportType = Mid(StrStringPart, Intratio + 10)
                        objRs("ExportPath").Value = StrExportType
                    Else
                        objRs("ExportPath").Value = ""
                    End If
                    If GrdExport.TextMatrix(I, 2) <> "" Then
                        ' Blocks are separated by blank lines, meaning a double CRLF.
                        StrArray = Split(GrdExport.TextMatrix(I, 2), vbCrLf & vbCrLf)


                        ' The loop exits on its first pass, so the block at index 1 is always
                        ' used. If the cell has no blank line there is no index 1, and the read
                        ' raises an error handled at ErrSubB.
                        For ArrCount = 0 To UBound(StrArray)
                            StrStringPart = StrArray(1)
                            Exit For
                        Next
                        ' The first five characters of that block are dropped and the rest is
                        ' trimmed.
                        StrStringPart = Trim(Mid(StrStringPart, 6))


                        objRs("Publish to").Value = StrStringPart
                    Else
                        objRs("Publish to").Value = ""
                    End If
                    objRs("Publish Option").Value = GrdExport.TextMatrix(I, 3)
                    objRs("PrinterName").Value = GrdExport.TextMatrix(I, 4)

                    objRs("URL").Value = GrdExport.TextMatrix(I, 5)
                    ' An empty file option is stored as "SEPARATE FILE".
                    objRs("FileOption").Value = IIf(GrdExport.TextMatrix(I, 7) = "", "SEPARATE FILE", GrdExport.TextMatrix(I, 7))
                    objRs("File Name").Value = GrdExport.TextMatrix(I, 8)
                    objRs("Publish Type").Value = GrdExport.TextMatrix(I, 9)
                    objRs.Update()
                    MDIform.UpdateProgressBar()
                Next

            End If
            objRs.Close()
            objRs = Nothing
            objConn.Close()
            objConn = Nothing
        End If
        Exit Sub

ErrSubB:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, GrdExport.TextMatrix(I, 4) & "         " & GrdExport.TextMatrix(I, 6))
        ' Closing the connection also closes the recordset opened on it, dropping an unfinished row.
        If Not objConn Is Nothing Then
            objConn.Close()
            objConn = Nothing
        End If
        Exit Sub
    End Sub

End Class
