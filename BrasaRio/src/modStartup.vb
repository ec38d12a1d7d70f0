' Runs an uninstall cleanup only when started with exactly the argument "/Uninstall". It takes the
' program folder from the executable path and deletes ARKSP_Data.mdb. If ARKSP_Global.mdb exists,
' it also deletes every subfolder, removes each scheduled task named in that database's
' tblSchedule, and then deletes the database. Main sets the two path fields that the other
' routines read.
Option Strict Off
Option Explicit On

Module modStartup
    Private GStrAPPPath As String
    Private GStrSchedulePath As String

    <STAThread()> _
    Public Sub Main()

        On Error GoTo Err_Main

        Dim StrCmdLineParam() As String
        StrCmdLineParam = Environment.GetCommandLineArgs

        ' Element 0 is the executable path, so a length of two means one argument; the string
        ' compare is case-sensitive.
        If StrCmdLineParam.Length <> 2 Then
            Exit Sub
        ElseIf StrCmdLineParam(1) <> "/Uninstall" Then
            Exit Sub
        End If

        ' Keeps the trailing separator (a backslash on Windows), so file names are appended directly.
        GStrAPPPath = Mid(StrCmdLineParam(0), 1, InStrRev(StrCmdLineParam(0), IO.Path.DirectorySeparatorChar))
        GStrSchedulePath = GStrAPPPath & "ARKSP_Global.mdb"

        If System.IO.File.Exists(GStrAPPPath & "ARKSP_Data.mdb") = True Then
            System.IO.File.Delete(GStrAPPPath & "ARKSP_Data.mdb")
        End If
        ' Without the global database there is no task list, so folders and tasks are left in
        ' place.
        If System.IO.File.Exists(GStrSchedulePath) = False Then Exit Sub

        ClearDirectories()
        CheckTasks()

        If System.IO.File.Exists(GStrAPPPath & "ARKSP_Global.mdb") = True Then
            System.IO.File.Delete(GStrAPPPath & "ARKSP_Global.mdb")
        End If

Err_Main:
    End Sub

    Public Sub CheckTasks()

        On Error GoTo Err_CheckTasks

        Dim objdbRead As Object
        Dim objdbRec As Object
        Dim StrSQL As String
        Dim LngCount As Integer
        Dim frmGUIUninstall As frmUninstall

        LngCount = 0
        objdbRead = CreateObject("ADODB.Connection")
        objdbRec = CreateObject("ADODB.Recordset")

        objdbRead.Open("Provider=Microsoft.Jet.OLEDb.4.0;Data Source=" & GStrSchedulePath)

        ' Cursor type 0 is forward-only, so after counting, the recordset is closed and reopened
        ' to read the rows again.
        objdbRec.open("Select Distinct TaskName from tblSchedule", objdbRead, 0, 3)

        If objdbRec.Eof() Then
            objdbRec.close()
            objdbRead.close()
            objdbRec = Nothing
            objdbRead = Nothing
            Exit Sub
        Else
            frmGUIUninstall = New frmUninstall()
            frmGUIUninstall.Show()
        End If

        Do While Not objdbRec.Eof()
            LngCount = LngCount + 1
            objdbRec.MoveNext()
        Loop

        objdbRec.Close()
        objdbRec.open("Select Distinct TaskName from tblSchedule", objdbRead, 0, 3)

        ' The first pass's row count sizes the progress bar, which then advances by one per task.
        frmGUIUninstall.PbTask.Maximum = LngCount
        Do While Not objdbRec.Eof
            RemoveTask((objdbRec("TaskName").Value))
            objdbRec.MoveNext()
            frmGUIUninstall.PbTask.Increment(1)
            Application.DoEvents()
        Loop
        objdbRec.close()
        objdbRead.close()

        objdbRec = Nothing
        objdbRead = Nothing
        frmGUIUninstall.Hide()

' On success objdbRead is already Nothing, so only an error path reaches the close.
Err_CheckTasks:
        If Not objdbRead Is Nothing Then
            If objdbRead.State <> 0 Then objdbRead.Close()
        End If
    End Sub

    Public Sub ClearDirectories()

        On Error GoTo ClearDirectories_Err

        Dim StrDirectory As String
        Dim StrDirectoryPath() As String

        StrDirectoryPath = System.IO.Directory.GetDirectories(GStrAPPPath)
        For Each StrDirectory In StrDirectoryPath
            ' True deletes each folder recursively; the first failure skips all remaining folders.
            System.IO.Directory.Delete(StrDirectory, True)
        Next

ClearDirectories_Err:
    End Sub

    Public Sub RemoveTask(ByVal AStrTaskName As String)

        On Error GoTo Err_RemoveTask

        Dim ObjScheduler As Object

        ObjScheduler = CreateObject("VSSSCHEDULEMGR.JobScheduler")
        ObjScheduler.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"
        ObjScheduler.DeleteTask(AStrTaskName)

' A failed deletion ends here quietly, so CheckTasks goes on to the next task.
Err_RemoveTask:
        ObjScheduler = Nothing
    End Sub
End Module
