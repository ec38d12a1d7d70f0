Imports System.IO
Imports System.Globalization

Namespace Global.WSSLog

    ''' <summary>
    ''' Reads one WSS usage log file (LogFilesDirectory\VirtualServerId\yyyy-mm-dd\*.log): one hit a
    ''' line, tab-separated: time (yyyy-MM-dd HH:mm:ss), site URL, web URL, document (web-relative),
    ''' user, referrer, user agent, bytes; blank lines and lines starting with "#" are skipped.
    ''' Hits on list items in scope become rows of the tab's table (tblList_Accessed_Items for
    ''' "List Visits", tblList_Hits_Summary for "List Hits Summary"), one row a hit; the caller
    ''' counts them afterwards.
    ''' </summary>
    Public Class LogParser

        Private Const MaxFileSize As Long = 1073741824

        ''' <summary>
        ''' Type 1: hits under the list's root folder of the web; 2: hits in the web; 3: hits in the
        ''' web and its sub webs; 4: every hit of the file. Returns 1, or -1 (file cannot be
        ''' opened), -2 (larger than 1 GB), -3 (empty), -5 (a line that is no hit; the other lines
        ''' are still read) or -14 (table not opened).
        ''' </summary>
        Public Function Parse(ByVal AStr_TabName As String, ByVal AStr_File As String, ByVal AStr_DBPath As String, ByVal AStr_DayFolder As String,
                              ByVal AStr_WebUrl As String, ByVal AStr_ListName As String, ByVal AStr_RootFolderUrl As String, ByVal AI_Type As Integer) As Integer
            Dim LObj_Global As JalreNo.clsGlobal
            Dim LObj_Cn As Object
            Dim LObj_Rs As Object
            Dim LArr_Lines() As String
            Dim LArr_Fields() As String
            Dim LDat_Time As DateTime
            Dim LStr_Web As String
            Dim LStr_Document As String
            Dim LStr_Target As String = AStr_WebUrl.TrimEnd("/"c)
            Dim LStr_Line As String

            Parse = 1
            If Not File.Exists(AStr_File) Then Return -1
            Dim LLng_Size As Long = New FileInfo(AStr_File).Length
            If LLng_Size > MaxFileSize Then Return -2
            If LLng_Size = 0 Then Return -3
            Try
                LArr_Lines = File.ReadAllLines(AStr_File)
            Catch ex As Exception
                Return -1
            End Try

            LObj_Global = New JalreNo.clsGlobal("", ARKSPSupport.clsInfo.GStr_APPFullName, ARKSPSupport.clsInfo.GB_IsWss)
            LObj_Cn = LObj_Global.OpenConnection(AStr_DBPath)
            If LObj_Cn Is Nothing Then Return -14
            LObj_Rs = LObj_Global.OpenQuery("select * from " & ARKSPSupport.clsInfo.GetTableName("LIST", AStr_TabName, False) & " Where 1=2", LObj_Cn)
            If LObj_Rs Is Nothing Then
                LObj_Cn.Close()
                Return -14
            End If

            For Each LStr_Line In LArr_Lines
                If LStr_Line.Trim = "" OrElse LStr_Line.StartsWith("#") Then Continue For
                LArr_Fields = LStr_Line.Split(ControlChars.Tab)
                If LArr_Fields.Length < 8 OrElse Not DateTime.TryParseExact(LArr_Fields(0), "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture, DateTimeStyles.None, LDat_Time) Then
                    Parse = -5
                    Continue For
                End If
                LStr_Web = LArr_Fields(2).TrimEnd("/"c)
                LStr_Document = LArr_Fields(3).Replace("\", "/").TrimStart("/"c)

                ' Only documents inside a list or library: a folder part, and no "_layouts",
                ' "_vti_bin" and the like.
                If InStr(LStr_Document, "/") = 0 OrElse LStr_Document.StartsWith("_") Then Continue For
                If Not InScope(LArr_Fields(1).TrimEnd("/"c), LStr_Web, LStr_Document, LStr_Target, AStr_RootFolderUrl, AI_Type) Then Continue For

                LObj_Rs.AddNew()
                LObj_Rs.Fields("SiteName").Value = AStr_WebUrl & If(AI_Type = 1, AStr_RootFolderUrl, "")
                LObj_Rs.Fields("ListName").Value = AStr_ListName
                If AStr_TabName = "List Visits" Then
                    LObj_Rs.Fields("Item URL").Value = LStr_Web & "/" & LStr_Document
                    LObj_Rs.Fields("Item Hits").Value = 1
                    LObj_Rs.Fields("Accessed By").Value = LArr_Fields(4)
                    LObj_Rs.Fields("User Hits").Value = 1
                    LObj_Rs.Fields("Accessed Date").Value = AStr_DayFolder
                    LObj_Rs.Fields("Date Hits").Value = 1
                    LObj_Rs.Fields("Accessed Time").Value = LDat_Time.ToString("HH:mm:ss")
                Else
                    LObj_Rs.Fields("List URL").Value = LStr_Web & "/" & ListFolder(LStr_Document)
                    LObj_Rs.Fields("List Hits").Value = 1
                    LObj_Rs.Fields("Last Accessed Date").Value = AStr_DayFolder & " " & LDat_Time.ToString("HH:mm:ss")
                End If
                LObj_Rs.Update()
            Next

            LObj_Rs.Close()
            LObj_Cn.Close()
        End Function

        Private Function InScope(ByVal AStr_Site As String, ByVal AStr_Web As String, ByVal AStr_Document As String, ByVal AStr_Target As String, ByVal AStr_RootFolderUrl As String, ByVal AI_Type As Integer) As Boolean
            Select Case AI_Type
                Case 1
                    Return String.Equals(AStr_Web, AStr_Target, StringComparison.OrdinalIgnoreCase) _
                        AndAlso AStr_Document.StartsWith(AStr_RootFolderUrl.Trim("/"c) & "/", StringComparison.OrdinalIgnoreCase)
                Case 2
                    Return String.Equals(AStr_Web, AStr_Target, StringComparison.OrdinalIgnoreCase)
                Case 3
                    ' Sub webs only: a site collection below the web (e.g. under "sites/") is not one.
                    If Not (String.Equals(AStr_Site, AStr_Target, StringComparison.OrdinalIgnoreCase) _
                        OrElse AStr_Target.StartsWith(AStr_Site & "/", StringComparison.OrdinalIgnoreCase)) Then Return False
                    Return String.Equals(AStr_Web, AStr_Target, StringComparison.OrdinalIgnoreCase) _
                        OrElse AStr_Web.StartsWith(AStr_Target & "/", StringComparison.OrdinalIgnoreCase)
                Case Else
                    Return True
            End Select
        End Function

        ''' <summary>
        ''' The list's folder of a web-relative document: "Shared Documents/a/b.doc" gives
        ''' "Shared Documents", "Lists/Tasks/DispForm.aspx" gives "Lists/Tasks".
        ''' </summary>
        Private Function ListFolder(ByVal AStr_Document As String) As String
            Dim LArr_Parts() As String = AStr_Document.Split("/"c)
            If LArr_Parts.Length > 2 AndAlso String.Equals(LArr_Parts(0), "Lists", StringComparison.OrdinalIgnoreCase) Then
                Return LArr_Parts(0) & "/" & LArr_Parts(1)
            End If
            Return LArr_Parts(0)
        End Function

    End Class

End Namespace
