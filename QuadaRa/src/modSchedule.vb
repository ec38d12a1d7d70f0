' Entry point for a scheduled run: Main sets up logging, reads a task name from the command line,
' looks up that job's account through a scheduler COM object, then checks the web server services
' and the evaluation licence before running frmSchedule. CheckWss runs while the global logger is
' being constructed, so MObjGlobal is still unassigned at that point. CheckEval fills the public
' licence flags as a side effect. Each failed check logs a message and ends the run. Afterwards
' the shared error log is deleted if it has grown large and no other copy of this process is
' running.
Option Strict Off
Option Explicit On

Module modSchedule

    Public MObjGlobal As JalreNo.clsGlobal

    ''' <summary>
    ''' Passed as the module name to every Log_Error call in this module.
    ''' </summary>
    Private Name As Object = "modSchedule"
    Public LStrTaskName As String = ""
    Public GBlnFullVersion As Boolean
    Public GBlnIsEvalExpired As Boolean

    Public Const GStrEvalMesg As String = "This is a 15-day evaluation copy of Admin Report Kit for SharePoint. Please purchase the product to activate all features. Thank you for evaluating ARKSP."
    Public Const GCStrFullProductName As String = "Admin Report Kit for SharePoint (ARKSP) v4.5"
    Public Const GCStrAppVersion As String = "4.5"
    Public Const GCStrAppName As String = "ARKSP"
    Public Const GCStrCopyRight As String = "Copyright © 2004-2009 Pelvera Software Systems. All rights reserved."

    <STAThread()> _
    Public Sub Main()

        On Error GoTo ErrHandler
        Dim LStrFileContents As String

        'Code Modified to change the location of the log file of PowerReports
        Dim LStrApplicationPath As String = System.Windows.Forms.Application.StartupPath
        ' Guarantees exactly one trailing backslash, e.g. "C:\App" becomes "C:\App\" and "C:\App\"
        ' stays unchanged.
        LStrApplicationPath = LStrApplicationPath & IIf(LStrApplicationPath.EndsWith("\"), "", "\")
        ''Code Modified to change the location of the log file of PowerReports
        Dim LStrErrorLogPath As String = LStrApplicationPath & "Power Reports"
        Dim LStrAppVersion As String = GCStrAppVersion
        Dim LStrAppName As String = "Admin Report Kit for SharePoint (ARKSP) v" & LStrAppVersion
        MObjGlobal = New JalreNo.clsGlobal(LStrApplicationPath & "Log\PRTErrorLog.txt", LStrAppName, CheckWss)
        ' Write Error Log to Admin Report Kit for SharePoint Log File(PRTErrorLog.txt) and also to PowerReports Error Log File (PRTErrorLog.txt)
        MObjGlobal.SetLogPath(LStrErrorLogPath & "\PRErrorLog.txt")

        'If command line does not have the task name exit schedule
        If System.Environment.GetCommandLineArgs().Length > 1 Then
            ' Index 0 is the executable path, so index 1 is the first real argument.
            LStrTaskName = Trim(System.Environment.GetCommandLineArgs()(1))
        End If
        If LStrTaskName = "" Then
            MObjGlobal.Log_Error("Schedule exited due to invalid arguments.")
            Exit Sub
        End If

        Dim LObjSchedule As Object
        Dim LObjJob As Object
        LObjSchedule = CreateObject("VSSSCHEDULEMGR.JobScheduler")
        LObjSchedule.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"
        ' The job is looked up only after the handle is set; only its account is kept, and both
        ' COM references are released right after.
        LObjJob = LObjSchedule.Job(LStrTaskName)
        Dim LStrTaskAccount As String = LObjJob.account
        LObjSchedule = Nothing
        LObjJob = Nothing
        ' An empty string from CheckIIS means the services passed the check.
        Dim LStrErr As String = ARKSPSupport.clsInfo.CheckIIS(MObjGlobal)
        If LStrErr <> "" Then
            MObjGlobal.Log_Error("Unable to start the schedule process. Ensure he following services are running " & vbCrLf & " - IIS Admin Service" & vbCrLf & " - World Wide Web Publishing Service")
            Exit Sub
        End If

        ''Added the condition to check whether the license is expired or not
        If CheckEval() = False Then
            ' CheckEval also returns False when its own error handler runs, so this "expired"
            ' message covers that case as well.
            MObjGlobal.Log_Error(LStrTaskName & " - Evaluation period expired.")
            Exit Sub
        End If
        ''Added the condition to check whether the license is expired or not

        Dim LObjmdlSchedule As New frmSchedule
        ''If Permission is given for the schedule to perform then execute
        If LCase(LStrTaskAccount) = LCase(Environ("USERDOMAIN") & "\" & Environ("USERNAME")) Then
            LObjmdlSchedule.Show()
            LObjmdlSchedule.StartExecution()
            LObjmdlSchedule.Close()
            LObjmdlSchedule.Dispose()
            LObjmdlSchedule = Nothing
        Else
            ' Otherwise the task still executes, but without showing, closing or disposing the
            ' form.
            LObjmdlSchedule.StartExecution()
            LObjmdlSchedule = Nothing

        End If
        ''Delete the error logfile while scheduling exit, If it's size is greater than 25 mb
        If System.IO.File.Exists(System.Windows.Forms.Application.StartupPath & "\Power Reports\PRErrorLog.txt") = True Then
1:          Dim LIntOtherInstances As Integer = UBound(Diagnostics.Process.GetProcessesByName(Diagnostics.Process.GetCurrentProcess.ProcessName), 1)
            ' UBound of the array of processes with this name is 0 when this process is the only
            ' one, and 1 when two are running.
            If LIntOtherInstances = 0 Then
                Dim mobjReader As System.IO.StreamReader
                mobjReader = System.IO.File.OpenText(System.Windows.Forms.Application.StartupPath & "\Power Reports\PRErrorLog.txt")
                LStrFileContents = mobjReader.ReadToEnd
                mobjReader.Close()
3:              If Val(LStrFileContents.Length / 1048576) > Val(25) Then
                    ' Size is counted in characters read, not bytes: 26,214,400 characters gives
                    ' exactly 25 and is kept; anything longer is deleted.
                    System.IO.File.Delete(System.Windows.Forms.Application.StartupPath & "\Power Reports\PRErrorLog.txt")
                End If
            End If

        End If
        ' Stops normal flow from falling into the handler.
        Exit Sub

ErrHandler:
        ' Err.Erl is 0 unless one of the numbered labels in the log-trimming block has been
        ' passed.
        MObjGlobal.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Exit Sub
    End Sub

    ''' <summary>
    ''' Returns True for a full licence or an unexpired evaluation; an error leaves the default
    ''' False.
    ''' </summary>
    Private Function CheckEval() As Boolean

        On Error GoTo CheckEval_Error

        Dim mobjeval As Object

        mobjeval = CreateObject("FennodexARKSPLic.Fennodex_ARKSPEvaluation")
        If IsNothing(mobjeval) = False Then
            mobjeval.SetAppPath(System.Windows.Forms.Application.StartupPath)
            ' A result of 0 or 1 means evaluation mode, where the expiry flag decides; any other
            ' value counts as a full version.
            Select Case CInt(mobjeval.Evaluation(GCStrAppName, GCStrAppVersion, 1))
                Case 0, 1
                    GBlnFullVersion = False
                    GBlnIsEvalExpired = mobjeval.IsEvalPeriodExpired
                    CheckEval = Not GBlnIsEvalExpired
                Case Else
                    GBlnFullVersion = True
                    GBlnIsEvalExpired = False
                    CheckEval = True
            End Select
            mobjeval = Nothing
        End If

        Exit Function

CheckEval_Error:

        MObjGlobal.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Exit Function

    End Function

    ''' <summary>
    ''' Returns False only when the registry key exists and has a non-empty InstallPath; a missing
    ''' key, an empty value or any error gives True.
    ''' </summary>
    Public Function CheckWss() As Boolean

        On Error GoTo CheckWss_Error

        Dim MObjWssKey As Microsoft.Win32.RegistryKey = Nothing
        MObjWssKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\MICROSOFT\SHAREPOINT PORTAL SERVER")
        If IsNothing(MObjWssKey) = True Then
            Return True
        End If
        ' CStr of a missing value yields "", so an absent InstallPath is treated as empty.
        Dim LStrInstallPath As String = CStr(MObjWssKey.GetValue("InstallPath"))
        MObjWssKey.Close()
        If LStrInstallPath = "" Then
            Return True
        Else
            Return False
        End If

CheckWss_Error:

        ' A Nothing key means the failure came at or before opening it, so there is nothing to
        ' close.
        If IsNothing(MObjWssKey) = True Then
            Return True
        End If

        ' Needed because Main calls this while MObjGlobal is still being constructed.
        If Not IsNothing(MObjGlobal) Then
            MObjGlobal.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        End If
        MObjWssKey.Close()
        Return True

    End Function

End Module
