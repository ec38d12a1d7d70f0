' These List members walk SharePoint folder trees recursively to gather file version history,
' total list size, per-folder item counts and list user counts. StoreFileVersion and CountItems
' append rows to the shared recordset MObj_Rs, stamping them with MStr_Url and MStr_ListName, so
' the recordset and those fields must be set before they are called. Progress goes to
' processStatusUpdater in interactive runs, or to modFunctions.SetStatus when
' MBlnScheduleReportType is set, and most loops stop early once processCancelRequest is true. Most
' methods trap errors; the logging handlers call MObj_Global.Log_Error and then Resume Next, so a
' failed step is skipped rather than ending the walk.
Imports System
Imports ARKSPParser
Imports System.IO
Imports System.Web
Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Utilities
Imports Microsoft.SharePoint.WebControls
Imports System.Web.UI.WebControls
Imports Microsoft.SharePoint.Portal.Topology
Imports Microsoft.SharePoint.Portal.Topology.ObjectModel
Imports Microsoft.SharePoint.Portal.SingleSignon
Imports System.Web.UI
Imports System.Runtime.InteropServices

Imports Pelvera.SharePoint.Browsing
Partial Public Class List


#Region " Get List Size "

    ''' <summary>
    ''' Writes one row for each file's current version and one row per historical version, then
    ''' recurses into subfolders. processIndex is ByRef, so the running position is shared across
    ''' the recursion; progress is processIndex / processCount * 100, e.g. 5 of 20 gives 25.
    ''' </summary>
    Private Sub StoreFileVersion(ByVal web As SPWeb, ByVal list As SPList, ByVal folder As SPFolder, ByVal processCount As Integer, ByRef processIndex As Integer)



        ' The handler logs the error and resumes at the next statement, so a failing property read
        ' leaves that field unset but the row is still updated and the walk goes on.
        On Error GoTo ExitSub
        Dim ASPFile As SPFile
        Dim Aspfolder As SPFolder
        Dim AspVersion As SPFileVersion
        Dim AspVersions As SPFileVersionCollection

        If Not MBlnScheduleReportType Then
            processStatusUpdater.OnProcessStatusUpdate("Retrieving file versions information for '" + list.Title + "' in '" + web.Url + "'", CInt((processIndex / processCount) * 100))
        Else
            Call modFunctions.SetStatus(PObj_Status, "Retrieving file versions information for '" + list.Title + "' in '" + web.Url + "'")
        End If
        If folder.Exists = True Then

            If Not MBlnScheduleReportType Then
                processStatusUpdater.OnProcessStatusUpdate("processing folder '" + folder.Name + "'", CInt((processIndex / processCount) * 100))
            Else
                Call modFunctions.SetStatus(PObj_Status, "processing folder '" + folder.Name + "'")
            End If


            For Each ASPFile In folder.Files
                If processCancelRequest Then Exit For

                If Not IsNothing(ASPFile) Then
                    ' Files whose URL ends with .aspx are left out; EndsWith here is
                    ' case-sensitive.
                    If Not ASPFile.Url.EndsWith(".aspx") Then
                        If Not MBlnScheduleReportType Then
                            ' The index only advances in interactive mode, because scheduled runs
                            ' report plain status text without a percentage.
                            processIndex = processIndex + 1
                            processStatusUpdater.OnProcessStatusUpdate("Processing file '" + ASPFile.Name + "' in '" + web.Url + "'", CInt((processIndex / processCount) * 100))
                        Else
                            Call modFunctions.SetStatus(PObj_Status, "Processing file '" + ASPFile.Name + "' in '" + web.Url + "'")
                        End If
                        MObj_Rs.AddNew()
                        MObj_Rs.Fields("SiteName").Value = MStr_Url
                        MObj_Rs.Fields("ListName").Value = MStr_ListName
                        MObj_Rs.Fields("Document Url") = ASPFile.Url
                        ' Mid from position 2 drops the first character of the
                        ' vti_sourcecontrolversion property; the same value fills Version ID for
                        ' the current-version row.
                        MObj_Rs.fields("Latest Version") = Mid(ASPFile.Properties("vti_sourcecontrolversion"), 2)
                        ' Counts the current file plus its history, so a file with 3 stored
                        ' versions reports 4.
                        MObj_Rs.fields("Number of Versions") = ASPFile.Versions.Count + 1
                        MObj_Rs.fields("Version ID") = Mid(ASPFile.Properties("vti_sourcecontrolversion"), 2)
                        MObj_Rs.fields("Created By") = ASPFile.Author.LoginName
                        MObj_Rs.fields("Created Date") = web.RegionalSettings.TimeZone.UTCToLocalTime(ASPFile.TimeCreated)
                        MObj_Rs.fields("Modified By") = ASPFile.ModifiedBy.LoginName
                        MObj_Rs.fields("Modified Date") = web.RegionalSettings.TimeZone.UTCToLocalTime(ASPFile.TimeLastModified)
                        '1MB is 1024*1024 bytes
                        MObj_Rs.fields("Size (in MB)") = Format(ASPFile.TotalLength / 1048576, "#.000")

                        ' The size was formatted with "#.000", so 1572864 bytes gives 1.500 and
                        ' 524288 bytes gives .500 with no leading zero.
                        MObj_Rs.Update()
                        AspVersions = ASPFile.Versions
                        ' Each history row repeats the file's URL, latest version, count and
                        ' creator, but takes Version ID, Modified By, Modified Date and Size from
                        ' the version itself.
                        For Each AspVersion In AspVersions
                            If processCancelRequest Then Exit For
                            MObj_Rs.AddNew()
                            MObj_Rs.Fields("SiteName").Value = MStr_Url
                            MObj_Rs.Fields("ListName").Value = MStr_ListName
                            MObj_Rs.Fields("Document Url") = ASPFile.Url
                            MObj_Rs.Fields("Latest Version") = Mid(ASPFile.Properties("vti_sourcecontrolversion"), 2)
                            MObj_Rs.fields("Number of Versions") = ASPFile.Versions.Count + 1
                            MObj_Rs.Fields("Version ID") = AspVersion.ID
                            MObj_Rs.fields("Created By") = ASPFile.Author.LoginName
                            MObj_Rs.fields("Created Date") = web.RegionalSettings.TimeZone.UTCToLocalTime(ASPFile.TimeCreated)
                            MObj_Rs.fields("Modified By") = AspVersion.CreatedBy.LoginName
                            MObj_Rs.fields("Modified Date") = web.RegionalSettings.TimeZone.UTCToLocalTime(AspVersion.Created)
                            MObj_Rs.fields("Size (in MB)") = Format(AspVersion.Size / 1048576, "#.000")
                            MObj_Rs.Update()
                        Next
                    End If
                End If
            Next
            ' Recurses into every subfolder except one named Forms in any case, passing
            ' processIndex on so numbering continues.
            For Each Aspfolder In folder.SubFolders
                If processCancelRequest Then Exit For

                If Not IsNothing(Aspfolder) Then
                    If Aspfolder.Name.ToUpper <> "FORMS" Then
                        StoreFileVersion(web, list, Aspfolder, processCount, processIndex)
                    End If
                End If
            Next
        End If

        Exit Sub
' Reached only through the error handler, because the normal path leaves at Exit Sub just above.
ExitSub:
        MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub

    ''' <summary>
    ''' Adds 1 to ALngFolders for this folder and for every descendant, and adds file and version
    ''' sizes in KB to ADblSize, so the caller must zero both first. Unlike the other walkers, it
    ''' skips no folder names, never advances processIndex and has no error handler, so exceptions
    ''' reach the caller.
    ''' </summary>
    Private Sub GetListSize(ByVal ASPFolder As SPFolder, ByRef ALngFolders As Long, ByRef ADblSize As Double, ByVal processCount As Integer, ByRef processIndex As Integer)
        Dim LObj_File As SPFile
        Dim LObj_SubFolder As SPFolder

        ALngFolders += 1
        If Not MBlnScheduleReportType Then
            processStatusUpdater.OnProcessStatusUpdate("processing folder '" + ASPFolder.Name + "'", CInt((processIndex / processCount) * 100))
        Else
            Call modFunctions.SetStatus(PObj_Status, "processing folder '" + ASPFolder.Name + "'")
        End If

        For Each LObj_File In ASPFolder.Files
            If processCancelRequest Then Exit For

            If Not MBlnScheduleReportType Then
                processStatusUpdater.OnProcessStatusUpdate("processing file '" + LObj_File.Name + "'", CInt((processIndex / processCount) * 100))
            Else
                Call modFunctions.SetStatus(PObj_Status, "processing file '" + LObj_File.Name + "'")
            End If
            ' Each length is divided by 1024 and formatted to two decimals, and the text is
            ' converted back to Double when added, so 1536 bytes adds 1.5. Rounding happens per
            ' file and per version, not on the total.
            ADblSize += Format(LObj_File.TotalLength / 1024, "#.00")
            Dim IntVersionCounter As Integer
            For IntVersionCounter = 0 To LObj_File.Versions.Count - 1
                If processCancelRequest Then Exit For
                ADblSize += Format(LObj_File.Versions(IntVersionCounter).Size / 1024, "#.00")
            Next


        Next
        For Each LObj_SubFolder In ASPFolder.SubFolders
            If processCancelRequest Then Exit For
            GetListSize(LObj_SubFolder, ALngFolders, ADblSize, processCount, processIndex)

        Next
    End Sub
#End Region

#Region " Get List User's "

    ''' <summary>
    ''' Counts matches between the web's users in M_Web and the members of the list's permission
    ''' entries, one count per matching pair. With On Error Resume Next, any failure sets Err, and
    ''' the next check returns "Access Denied." instead of a number.
    ''' </summary>
    Private Function GetUserCount(ByVal list As SPList) As String
        On Error Resume Next
        Dim LObj_User As SPUser
        Dim lObj_permission As SPPermission

        Dim LLngCount As Long = 0
        For Each LObj_User In M_Web.Users
            If Err.Number <> 0 Then Return "Access Denied."

            For Each lObj_permission In list.Permissions
                If Err.Number <> 0 Then Return "Access Denied."

                If LObj_User.ID = lObj_permission.Member.ID Then
                    If Err.Number <> 0 Then Return "Access Denied."
                    LLngCount += 1
                End If
            Next
        Next

        ' The Long count is converted to the String return type.
        Return LLngCount
    End Function

#End Region

#Region " Count Items "

    ''' <summary>
    ''' Counts this folder and its descendants into IntCount. A folder named Forms, _t or _w, after
    ''' trimming and in any case, is neither counted nor searched, so a root with two plain
    ''' subfolders and a Forms folder yields 3. This walk never checks processCancelRequest.
    ''' </summary>
    Private Sub EnumurateFolderCount(ByVal Folder As SPFolder, ByRef IntCount As Integer)
        On Error GoTo ExitSub

        If Folder.Name.ToString.Trim.ToUpper <> "FORMS" And Folder.Name.ToString.Trim.ToUpper <> "_T" And Folder.Name.ToString.Trim.ToUpper <> "_W" Then
            IntCount = IntCount + 1
            Dim ChildFolder As SPFolder
            Dim FolderColl As SPFolderCollection
            FolderColl = Folder.SubFolders
            If IsNothing(FolderColl) Then
            Else
                For Each ChildFolder In FolderColl
                    EnumurateFolderCount(ChildFolder, IntCount)
                Next
            End If
        End If


        Exit Sub

ExitSub:
        Call MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, Folder.Url)
        Resume Next
    End Sub

    ''' <summary>
    ''' Writes one CountItems row per folder, the parent before its children, using the same name
    ''' filter as EnumurateFolderCount, and stops descending when cancellation is requested.
    ''' </summary>
    Private Sub EnumurateFolder(ByVal web As SPWeb, ByVal list As SPList, ByVal Folder As SPFolder)
        On Error GoTo ExitSub
        If Folder.Name.ToString.Trim.ToUpper <> "FORMS" And Folder.Name.ToString.Trim.ToUpper <> "_T" And Folder.Name.ToString.Trim.ToUpper <> "_W" Then

            CountItems(web, list, Folder)

            Dim ChildFolder As SPFolder
            Dim FolderColl As SPFolderCollection
            FolderColl = Folder.SubFolders
            If IsNothing(FolderColl) Then
            Else
                For Each ChildFolder In Folder.SubFolders
                    If processCancelRequest Then Exit For
                    EnumurateFolder(web, list, ChildFolder)
                Next
            End If
        End If
        Exit Sub
ExitSub:
        Call MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub

    ''' <summary>
    ''' Adds one row describing the folder with its direct item count, which is subfolders plus
    ''' files; files in deeper folders are not included.
    ''' </summary>
    Private Sub CountItems(ByVal web As SPWeb, ByVal list As SPList, ByVal Folder As SPFolder)
        On Error GoTo ExitSub
        MObj_Rs.Addnew()
        MObj_Rs.Fields("SiteName").Value = MStr_Url
        MObj_Rs.Fields("ListName").Value = MStr_ListName
        MObj_Rs.Fields("Web URL").Value = web.Url
        MObj_Rs.Fields("Web Title").Value = web.Title
        MObj_Rs.Fields("Base Template").Value = list.BaseTemplate.ToString
        MObj_Rs.Fields("List Name").Value = list.Title()
        MObj_Rs.Fields("Folder").value = Folder.ServerRelativeUrl

        Dim CollFolders As SPFolderCollection

        CollFolders = Folder.SubFolders
        If IsNothing(CollFolders) = False Then
            ' When the parent folder exists and has an empty name, one subfolder is left out, so 3
            ' subfolders and 5 files give 7 instead of 8.
            If Not Folder.ParentFolder Is Nothing AndAlso Folder.ParentFolder.Name = String.Empty Then
                MObj_Rs.Fields("Number of items").value = (CollFolders.Count - 1) + Folder.Files.Count
            Else
                MObj_Rs.Fields("Number of items").value = CollFolders.Count + Folder.Files.Count
            End If
        Else
            ' Without a subfolder collection the count is reported as 0, even if the folder holds
            ' files.
            MObj_Rs.Fields("Number of items").value = 0
        End If
        MObj_Rs.Update()
        Exit Sub
ExitSub:
        Call MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, MStr_Url)
        Resume Next
    End Sub

    ''' <summary>
    ''' Adds only file counts, not folders, for this folder and its descendants to dblNumber.
    ''' Subfolders named _t, _w or Forms are skipped with their whole subtrees, but the starting
    ''' folder is never filtered, so a root with 4 files, a child with 2 and a Forms folder with 10
    ''' adds 6.
    ''' </summary>
    Private Sub NumItemsinFolder(ByRef dblNumber As Double, ByVal Folder As SPFolder)
        On Error GoTo ExitSub
        dblNumber = dblNumber + Folder.Files.Count
        Dim ASPfolder As SPFolder
        For Each ASPfolder In Folder.SubFolders
            If processCancelRequest Then Exit For

            If Not IsNothing(ASPfolder) Then
                If ASPfolder.Name.ToString.Trim.ToUpper <> "_T" And ASPfolder.Name.ToString.Trim.ToUpper <> "_W" And ASPfolder.Name.ToUpper <> "FORMS" Then
                    NumItemsinFolder(dblNumber, ASPfolder)
                End If
            End If
        Next

        Exit Sub
ExitSub:
        Call MObj_Global.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub


#End Region
End Class
