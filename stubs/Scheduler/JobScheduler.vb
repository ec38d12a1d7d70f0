' Stands in for the job scheduler component VSSSCHEDULEMGR (ProgID "VSSSCHEDULEMGR.JobScheduler"),
' a wrapper of the Windows task scheduler, a host this machine does not have. Tasks are kept by
' TaskStore in ScheduledTasks.xml in the program's folder. StartTask does the scheduler's part of
' a run: it starts the task's program and records its run and exit. Nothing starts a task by
' itself: there is no timer behind the schedules, which only give the next run time.
Imports System.IO
Imports System.Xml

Namespace VSSSCHEDULEMGR

    <System.Runtime.InteropServices.ProgId("VSSSCHEDULEMGR.JobScheduler")>
    Public Class JobScheduler

        ' The task opened by AddTask or EditTask; SaveTask writes it.
        Private MObjEditJob As ScheduledJob

        Public Property ScheduleHandle As String = ""

        ''' <summary>
        ''' The task files, "name.job", as an array (empty when there are none); also returned in
        ''' ATasks.
        ''' </summary>
        Public Function GetTasks(Optional ByRef ATasks As Object = Nothing) As Object
            Dim LColNames As New List(Of String)
            For Each LXTask As XmlElement In TaskStore.Tasks(TaskStore.Load())
                LColNames.Add(LXTask.GetAttribute("Name") & TaskStore.JobSuffix)
            Next
            ATasks = LColNames.ToArray
            Return ATasks
        End Function

        Public Function Job(ByVal AStrTaskName As String) As ScheduledJob
            Dim LXTask As XmlElement = TaskStore.FindTask(TaskStore.Load(), AStrTaskName)
            If LXTask Is Nothing Then Throw New FileNotFoundException("The scheduled task '" & AStrTaskName & "' was not found.", TaskStore.TaskKey(AStrTaskName) & TaskStore.JobSuffix)
            Return New ScheduledJob(LXTask)
        End Function

        ''' <summary>
        ''' Creates the task with no account or program and a daily schedule from today, and opens
        ''' it for editing. A task of that name must not exist yet.
        ''' </summary>
        Public Sub AddTask(ByVal AStrTaskName As String)
            Dim LStrKey As String = TaskStore.TaskKey(AStrTaskName)
            If LStrKey.Trim = "" OrElse LStrKey.IndexOfAny(Path.GetInvalidFileNameChars) >= 0 OrElse LStrKey.Contains("\") Then
                Throw New ArgumentException("'" & AStrTaskName & "' is not a valid task name.")
            End If
            Dim LObjJob As New ScheduledJob(LStrKey)
            TaskStore.Update(Sub(ADoc As XmlDocument)
                                 If TaskStore.FindTask(ADoc, LStrKey) IsNot Nothing Then Throw New IOException("The scheduled task '" & LStrKey & "' already exists.")
                                 ADoc.DocumentElement.AppendChild(LObjJob.ToXml(ADoc))
                             End Sub)
            MObjEditJob = LObjJob
        End Sub

        Public Function EditTask(ByVal AStrTaskName As String) As ScheduledJob
            MObjEditJob = Job(AStrTaskName)
            Return MObjEditJob
        End Function

        ''' <summary>
        ''' Writes the task opened by AddTask or EditTask: account, program, parameters, idle time
        ''' and schedule. Its run state stays as the store has it.
        ''' </summary>
        Public Sub SaveTask()
            If MObjEditJob Is Nothing Then Throw New InvalidOperationException("No scheduled task is open for editing.")
            Dim LObjJob As ScheduledJob = MObjEditJob
            TaskStore.Update(Sub(ADoc As XmlDocument)
                                 Dim LXNew As XmlElement = LObjJob.ToXml(ADoc)
                                 Dim LXOld As XmlElement = TaskStore.FindTask(ADoc, LObjJob.Name)
                                 If LXOld Is Nothing Then
                                     ADoc.DocumentElement.AppendChild(LXNew)
                                 Else
                                     If LXOld.Item("Run") IsNot Nothing Then LXNew.AppendChild(LXOld.Item("Run"))
                                     ADoc.DocumentElement.ReplaceChild(LXNew, LXOld)
                                 End If
                             End Sub)
        End Sub

        Public Sub DeleteTask(ByVal AStrTaskName As String)
            TaskStore.Update(Sub(ADoc As XmlDocument)
                                 Dim LXTask As XmlElement = TaskStore.FindTask(ADoc, AStrTaskName)
                                 If LXTask Is Nothing Then Throw New FileNotFoundException("The scheduled task '" & AStrTaskName & "' was not found.", TaskStore.TaskKey(AStrTaskName) & TaskStore.JobSuffix)
                                 ADoc.DocumentElement.RemoveChild(LXTask)
                             End Sub)
            If MObjEditJob IsNot Nothing AndAlso String.Equals(MObjEditJob.Name, TaskStore.TaskKey(AStrTaskName), StringComparison.OrdinalIgnoreCase) Then MObjEditJob = Nothing
        End Sub

        ''' <summary>
        ''' Runs the task now: starts its program with its parameters in the program's folder and
        ''' records the run. False when the task is missing, already running, has no program, or
        ''' the program cannot be started.
        ''' </summary>
        Public Function StartTask(ByVal AStrTaskName As String) As Boolean
            Dim LXTask As XmlElement = TaskStore.FindTask(TaskStore.Load(), AStrTaskName)
            If LXTask Is Nothing Then Return False
            Dim LObjJob As New ScheduledJob(LXTask)
            If LObjJob.IsRunning Then Return False
            If LObjJob.ApplicationName.Trim = "" Then Return False

            Dim LObjStart As New ProcessStartInfo(LocalPath(LObjJob.ApplicationName), LObjJob.Parameters)
            LObjStart.UseShellExecute = False
            LObjStart.WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory
            Dim LObjProcess As Process
            Try
                LObjProcess = Process.Start(LObjStart)
            Catch ex As System.ComponentModel.Win32Exception
                Return False
            Catch ex As FileNotFoundException
                Return False
            End Try
            If LObjProcess Is Nothing Then Return False

            Dim LIntPid As Integer = LObjProcess.Id
            Dim LLngStart As Long = ScheduledJob.ProcessStartTicks(LObjProcess)
            Dim LStrKey As String = LObjJob.Name
            TaskStore.Update(Sub(ADoc As XmlDocument)
                                 Dim LXCurrent As XmlElement = TaskStore.FindTask(ADoc, LStrKey)
                                 If LXCurrent Is Nothing Then Return
                                 If LXCurrent.Item("Run") IsNot Nothing Then LXCurrent.RemoveChild(LXCurrent.Item("Run"))
                                 Dim LXRun As XmlElement = ADoc.CreateElement("Run")
                                 LXRun.SetAttribute("LastRunTime", Date.Now.ToString("s"))
                                 LXRun.SetAttribute("ProcessId", CStr(LIntPid))
                                 LXRun.SetAttribute("ProcessStart", CStr(LLngStart))
                                 LXRun.SetAttribute("Running", "True")
                                 LXRun.SetAttribute("LastExitCode", "")
                                 LXCurrent.AppendChild(LXRun)
                             End Sub)

            ' While this process lives, the end of the run and its exit code are recorded when the
            ' program exits. Otherwise a reader finds the process gone and shows the task ready.
            AddHandler LObjProcess.Exited, Sub(sender As Object, e As EventArgs) RecordExit(LStrKey, LIntPid, LObjProcess)
            LObjProcess.EnableRaisingEvents = True
            If LObjProcess.HasExited Then RecordExit(LStrKey, LIntPid, LObjProcess)
            Return True
        End Function

        Private Shared Sub RecordExit(ByVal AStrKey As String, ByVal AIntPid As Integer, ByVal AObjProcess As Process)
            Dim LIntExit As Integer
            Try
                LIntExit = AObjProcess.ExitCode
            Catch ex As InvalidOperationException
                Return
            End Try
            Try
                TaskStore.Update(Sub(ADoc As XmlDocument)
                                     Dim LXTask As XmlElement = TaskStore.FindTask(ADoc, AStrKey)
                                     If LXTask Is Nothing OrElse LXTask.Item("Run") Is Nothing Then Return
                                     Dim LXRun As XmlElement = LXTask.Item("Run")
                                     If LXRun.GetAttribute("ProcessId") <> CStr(AIntPid) Then Return
                                     LXRun.SetAttribute("Running", "False")
                                     LXRun.SetAttribute("LastExitCode", CStr(LIntExit))
                                 End Sub)
            Catch ex As IOException
                ' The store could not be written; readers see the process gone instead.
            End Try
        End Sub

        ''' <summary>
        ''' The program path as this machine names it: Windows separators become the local ones,
        ''' and a file name that differs only in case is found.
        ''' </summary>
        Private Shared Function LocalPath(ByVal AStrPath As String) As String
            Dim LStrPath As String = AStrPath.Trim.Trim(""""c)
            If Path.DirectorySeparatorChar <> "\"c Then LStrPath = LStrPath.Replace("\"c, Path.DirectorySeparatorChar)
            If Not Path.IsPathRooted(LStrPath) Then LStrPath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, LStrPath)
            If File.Exists(LStrPath) Then Return LStrPath
            Dim LStrDir As String = Path.GetDirectoryName(LStrPath)
            If Directory.Exists(LStrDir) Then
                For Each LStrFile As String In Directory.GetFiles(LStrDir)
                    If String.Equals(Path.GetFileName(LStrFile), Path.GetFileName(LStrPath), StringComparison.OrdinalIgnoreCase) Then Return LStrFile
                Next
            End If
            Return LStrPath
        End Function
    End Class

End Namespace
