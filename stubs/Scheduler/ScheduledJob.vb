' Stands in for a task of the Windows task scheduler as the job scheduler component
' VSSSCHEDULEMGR hands it out (JobScheduler.Job / EditTask): account, program, parameters, idle
' time, its schedule and its run state. Changes are written by JobScheduler.SaveTask.
Imports System.Globalization
Imports System.Xml

Namespace VSSSCHEDULEMGR

    Public Class ScheduledJob

        ' The scheduler's text for a time that is not set.
        Friend Const NoTime As String = "0/0/0" & vbTab & "0:00"

        Private ReadOnly MStrName As String
        Private MBlnPasswordSet As Boolean
        Private MIntIdleMinutes As Integer = 10
        Private MIntIdleDeadline As Integer = 60
        Private ReadOnly MObjSchedule As JobSchedule
        ' Run state, read from the store's Run element.
        Private MDtLastRun As Date
        Private MBlnHasRun As Boolean
        Private MBlnRunning As Boolean
        Private MIntPid As Integer
        Private MLngProcessStart As Long
        Private MStrExitCode As String = ""

        Public Property account As String = ""
        Public Property ApplicationName As String = ""
        Public Property Parameters As String = ""

        Friend Sub New(ByVal AStrName As String)
            MStrName = AStrName
            MObjSchedule = New JobSchedule(Me)
        End Sub

        Friend Sub New(ByVal AXTask As XmlElement)
            Me.New(AXTask.GetAttribute("Name"))
            account = AXTask.GetAttribute("Account")
            ApplicationName = AXTask.GetAttribute("ApplicationName")
            Parameters = AXTask.GetAttribute("Parameters")
            MBlnPasswordSet = (AXTask.GetAttribute("PasswordSet") = "True")
            MIntIdleMinutes = CInt(AXTask.GetAttribute("IdleMinutes"))
            MIntIdleDeadline = CInt(AXTask.GetAttribute("IdleDeadline"))
            If AXTask.Item("Schedule") IsNot Nothing Then MObjSchedule.ReadXml(AXTask.Item("Schedule"))
            Dim LXRun As XmlElement = AXTask.Item("Run")
            If LXRun IsNot Nothing Then
                MBlnHasRun = Date.TryParseExact(LXRun.GetAttribute("LastRunTime"), "s", CultureInfo.InvariantCulture, DateTimeStyles.None, MDtLastRun)
                MBlnRunning = (LXRun.GetAttribute("Running") = "True")
                Integer.TryParse(LXRun.GetAttribute("ProcessId"), MIntPid)
                Long.TryParse(LXRun.GetAttribute("ProcessStart"), MLngProcessStart)
                MStrExitCode = LXRun.GetAttribute("LastExitCode")
            End If
        End Sub

        ''' <summary>
        ''' The task's definition as stored; the run state is written by JobScheduler alone. The
        ''' password is not kept: only that one was given.
        ''' </summary>
        Friend Function ToXml(ByVal ADoc As XmlDocument) As XmlElement
            Dim LXTask As XmlElement = ADoc.CreateElement("Task")
            LXTask.SetAttribute("Name", MStrName)
            LXTask.SetAttribute("Account", account)
            LXTask.SetAttribute("PasswordSet", CStr(MBlnPasswordSet))
            LXTask.SetAttribute("ApplicationName", ApplicationName)
            LXTask.SetAttribute("Parameters", Parameters)
            LXTask.SetAttribute("IdleMinutes", CStr(MIntIdleMinutes))
            LXTask.SetAttribute("IdleDeadline", CStr(MIntIdleDeadline))
            LXTask.AppendChild(MObjSchedule.ToXml(ADoc))
            Return LXTask
        End Function

        Friend ReadOnly Property Name As String
            Get
                Return MStrName
            End Get
        End Property

        Public WriteOnly Property Password As String
            Set(ByVal value As String)
                MBlnPasswordSet = (value <> "")
            End Set
        End Property

        ''' <summary>
        ''' The task has one schedule, number 1.
        ''' </summary>
        Public Function Schedule(ByVal AIntIndex As Integer) As JobSchedule
            If AIntIndex <> 1 Then Throw New ArgumentOutOfRangeException("AIntIndex", "The task '" & MStrName & "' has no schedule " & AIntIndex & ".")
            Return MObjSchedule
        End Function

        Public Function EditSchedule(ByVal AIntIndex As Integer) As JobSchedule
            Return Schedule(AIntIndex)
        End Function

        ''' <summary>
        ''' The schedules' descriptions, as an array; also returned in ASchedules.
        ''' </summary>
        Public Function getschedules(Optional ByRef ASchedules As Object = Nothing) As Object
            ASchedules = New String() {MObjSchedule.Description}
            Return ASchedules
        End Function

        Public Sub SetTaskIdleTime(ByVal AIntIdleMinutes As Integer, ByVal AIntDeadlineMinutes As Integer)
            MIntIdleMinutes = AIntIdleMinutes
            MIntIdleDeadline = AIntDeadlineMinutes
        End Sub

        Public Sub GetTaskIdleTime(ByRef AIdleMinutes As Object, ByRef ADeadlineMinutes As Object)
            AIdleMinutes = MIntIdleMinutes
            ADeadlineMinutes = MIntIdleDeadline
        End Sub

        Friend ReadOnly Property IdleMinutes As Integer
            Get
                Return MIntIdleMinutes
            End Get
        End Property

        Public ReadOnly Property LastRunTime As String
            Get
                If Not MBlnHasRun Then Return NoTime
                Return SchedulerTime(MDtLastRun)
            End Get
        End Property

        ''' <summary>
        ''' The next time the schedule falls due after now; "0/0/0 0:00" when it never does by
        ''' the clock (once in the past, past its end date, at startup, at logon, when idle).
        ''' </summary>
        Public ReadOnly Property NextRunTime As String
            Get
                Dim LDtNext As Date
                If Not MObjSchedule.NextRun(Date.Now, LDtNext) Then Return NoTime
                Return SchedulerTime(LDtNext)
            End Get
        End Property

        Public ReadOnly Property Status As String
            Get
                If IsRunning Then Return "SCHED_S_TASK_RUNNING"
                If Not MBlnHasRun Then Return "SCHED_S_TASK_HAS_NOT_RUN"
                Return "SCHED_S_TASK_READY"
            End Get
        End Property

        ''' <summary>
        ''' The next run time and the result of the last run: its exit code in hex, "Running"
        ''' during a run, "" when it has not run, "Unknown" when it ended unobserved.
        ''' </summary>
        Public Sub GetLastRunStatus(ByRef ANextRunTime As Object, ByRef ALastRunStatus As Object)
            ANextRunTime = NextRunTime
            If IsRunning Then
                ALastRunStatus = "Running"
            ElseIf Not MBlnHasRun Then
                ALastRunStatus = ""
            ElseIf MStrExitCode = "" Then
                ALastRunStatus = "Unknown"
            Else
                ALastRunStatus = "0x" & Hex(CInt(MStrExitCode))
            End If
        End Sub

        ''' <summary>
        ''' True while the process started for the last run still lives (same id, same start).
        ''' </summary>
        Friend ReadOnly Property IsRunning As Boolean
            Get
                If Not MBlnRunning Or MIntPid = 0 Then Return False
                Try
                    Using LObjProcess As Process = Process.GetProcessById(MIntPid)
                        If LObjProcess.HasExited Then Return False
                        Return Math.Abs(ProcessStartTicks(LObjProcess) - MLngProcessStart) < TimeSpan.TicksPerSecond
                    End Using
                Catch ex As ArgumentException
                    Return False
                Catch ex As InvalidOperationException
                    Return False
                End Try
            End Get
        End Property

        Friend Shared Function ProcessStartTicks(ByVal AObjProcess As Process) As Long
            Try
                Return AObjProcess.StartTime.ToUniversalTime.Ticks
            Catch ex As InvalidOperationException
                Return 0
            Catch ex As System.ComponentModel.Win32Exception
                Return 0
            End Try
        End Function

        Friend Shared Function SchedulerTime(ByVal ADtTime As Date) As String
            Return ADtTime.ToString("M/d/yyyy", CultureInfo.InvariantCulture) & vbTab & ADtTime.ToString("H:mm", CultureInfo.InvariantCulture)
        End Function
    End Class

End Namespace
