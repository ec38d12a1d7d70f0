' Starts the desktop program and holds module-wide state that its other parts share. Main builds
' the file paths and the logging object, refuses to run beside another copy, and checks the
' license through a COM component. It then calls Init, which checks IIS and the database and
' creates the main form that Main shows modally. After that form closes, Main trims the log folder
' and ends the process. The license globals are filled only by CheckEval, so it must run before
' any code that reads the license type or day counts.
Option Strict Off
Option Explicit On

Imports Microsoft.Win32
Imports System.IO
Imports ARKSPSupport

Partial Module modFunctions
    Public GBlnIsVS As Boolean = False
    ''' <summary>
    ''' Declared without As, so under Option Strict Off these two hold Object values that start as
    ''' the Boolean False.
    ''' </summary>
    Public GBlnConnectedOnly = False
    Public GBlnSubSites = False
    Public GBIsScopeRequiredForVS As Boolean = False
    Public GBAllVirtualServer As Boolean = True
    Public GBIsConnectedList As Boolean = False
    Public GBTopLevelSite As Boolean = False
    Public GBIsListInConnectedSiteOnly As Boolean = False
    Public GBIsListInConnectedSiteAndSubsites As Boolean = False
    Public GBIsListTypeRequired As Boolean = False
    Public GBlnShowMsgBox As Boolean = True

    ''' <summary>
    ''' Passed as the module name to every Log_Error call here.
    ''' </summary>
    Private Const Name As String = "modFunctions"

    Private _canShowDialog As Boolean
    ' user32 is not on this platform: LockWindowUpdate only suspended painting, so here it does nothing.
    Public Function LockWindowUpdate(ByVal hwndLock As Long) As Long
        Return 0
    End Function

    Private _cleanupDate As DateTime

    <STAThread()>
    Public Sub Main()
        ' A failing step is logged if the log object exists, shown to the user, and then skipped
        ' by Resume Next, so startup goes on past it.
        On Error GoTo ErrHnd
        Dim sMsg As String
        Dim FSO As System.IO.StreamReader
        Dim strText As String


        ' The splash has zero size and sits off screen with a taskbar button, so the program has a
        ' taskbar entry while nothing is visible.
        Dim objSplash As New frmsplash
        With objSplash
            .FormBorderStyle = FormBorderStyle.FixedDialog
            .StartPosition = FormStartPosition.Manual
            .ShowInTaskbar = True
            .Text = "ARKSP"
            .Height = 0
            .Width = 0
            .Left = -100
            .Top = -100
        End With

        ' Adds a trailing backslash only when missing: "C:\App" gives "C:\App\", and "C:\App\"
        ' stays as it is. All paths come from the current directory, not from the executable's
        ' folder.
        GStrAppDir = Environment.CurrentDirectory & IIf(Environment.CurrentDirectory.EndsWith("\"), "", "\")
        GStrLogDir = GStrAppDir & "Log\"
        GStrLogPath = GStrLogDir & "ARKSPErrorLog.txt"
        GStrDBName = GStrAppDir & "ARKSP_Data.mdb"
        GStrFilterDBName = GStrAppDir & "ARKSP_Global.mdb"

        ' Must come before any logging, and CheckWss runs here as well as in Init.
        GObjGlobal = New JalreNo.clsGlobal(GStrLogPath, "Admin Report Kit for SharePoint (ARKSP) v4.5", CheckWss())
        GObjGlobal.Log_Error("-App Start-")

        If Not CheckAppInstances() Then
            objSplash.Close()
            objSplash = Nothing
            GObjGlobal.Log_Error("-App End-")
            Exit Sub
        End If
        ' Shown after the instance check: under Mono, painting the zero-size splash fails in GDI+,
        ' which ended the check's message box before it could be read.
        objSplash.Show()

        'Reset variables
        GStrCustomerName = ""
        GStrLicenseDesc = ""
        GStrLicenseDisplayName = ""

        'Check eval before showing the main form
        If CheckEval() = False Then
            objSplash.Close()
            objSplash = Nothing
            GObjGlobal.Log_Error("-App End-")
            Exit Sub
        End If
        objSplash.Close()
        objSplash = Nothing

        If Init() Then
            MDIform.ShowDialog()
        End If
        GObjGlobal.Log_Error("-App End-")
        GObjGlobal = Nothing
        If System.IO.File.Exists(GStrLogPath) = True Then

1:
            ' The numeric labels give Err.Erl a value, which the handler writes to the log.
            FSO = File.OpenText(GStrLogPath)
            strText = FSO.ReadToEnd
            FSO.Close()

            'IF Error Log is >25 MB the we need to delete it
3:
            ' Size is counted in characters read, not bytes. A log of 30,000,000 characters gives
            ' about 28.6, which is above 25, so the whole Log folder is deleted.
            If Val(strText.Length / (1024 * 1024)) > Val(25) Then
                Directory.Delete((GStrAppDir & "Log"), True)

            End If
        End If
        End

        ' The End statement just above stops the process at once, so on the normal path Main
        ' leaves there.
        Exit Sub
ErrHnd:
        sMsg = Err.Description
        If Not GObjGlobal Is Nothing Then
            Call GObjGlobal.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        End If
        Call ShowMessage(sMsg, MessageBoxIcon.Exclamation)
        Resume Next
    End Sub

    Private Function CheckAppInstances()
        On Error GoTo ErrHnd
        Dim lngProcessCount As Integer = 0
        Cursor.Current = Cursors.WaitCursor
1:
        ' The found processes include this one, and UBound is the count minus one. One match gives
        ' 0, so the program runs; two matches give 1, so it refuses.
        lngProcessCount = UBound(Array.FindAll(Process.GetProcesses(), AddressOf IsAppInstance))
        Cursor.Current = Cursors.Default
        If lngProcessCount > 0 Then
            GObjGlobal.Log_Error("ARKSP is already running.")
            ShowMessage("More than one instance of " & Application.ProductName & " cannot be executed at the same time.", MessageBoxIcon.Exclamation)
            Return False
        Else
            Return True
        End If

        Exit Function
ErrHnd:
        Cursor.Current = Cursors.Default
        ' If the process list cannot be read, No returns False. Yes resumes after the failing line
        ' with the count still 0, so the function returns True.
        If MessageBox.Show("Unable to retrieve information about other instances of " & Application.ProductName & " application in the current machine. Multiple instances of " & Application.ProductName & " application in the same machine may affect report generation. Please ensure there is only a single instance of " & Application.ProductName & " application running in this machine." & vbNewLine & "Do you wish to proceed.", Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
            Return False
        End If
        Resume Next
    End Function

    ' A copy of this program: a process of its name or, under Mono, where every other copy is named
    ' after the runtime, a process of the runtime whose command line runs the program file.
    Private Function IsAppInstance(ByVal AObjProcess As Process) As Boolean
        ' Built before Try because the process Id is needed for the path.
        Dim LStrCmdLine As String = "/proc/" & AObjProcess.Id & "/cmdline"
        Try
            ' The current process matches itself here, which the UBound count in CheckAppInstances
            ' expects.
            If AObjProcess.ProcessName = Process.GetCurrentProcess.ProcessName Then Return True
            ' Under Mono, MainModule is the runtime, so only processes of the runtime go on to the
            ' command-line check.
            If AObjProcess.ProcessName <> Path.GetFileNameWithoutExtension(Process.GetCurrentProcess.MainModule.FileName) Then Return False
            ' /proc cmdline holds the arguments separated by NUL characters. Any argument whose
            ' file name equals this program's file name counts as a copy.
            Return File.Exists(LStrCmdLine) AndAlso File.ReadAllText(LStrCmdLine).Split(Chr(0)).Any(Function(AStrArg) Path.GetFileName(AStrArg) = Path.GetFileName(Application.ExecutablePath))
        Catch When AObjProcess.HasExited
            ' A process that ended after the list was taken is no copy of the program.
            Return False
        End Try
    End Function

    Public Function CheckEval(Optional ByVal ABlnRegister As Boolean = False) As Boolean
        On Error GoTo ErrHnd
        Dim lngTemp As Integer
        Dim blnIsEvalPeriodExpired As Boolean

        ' Defaults to True, so only a missing component or a raised error returns False.
        CheckEval = True

        GblnIsEvalPeriodExpired = False

        ' CreateObject raises an error when the component cannot be created, so that case reaches
        ' the handler rather than the Else branch.
        Dim objFennodex_ARKSPLic As Object = CreateObject("FennodexARKSPLic.Fennodex_ARKSPEvaluation")

        If Not IsNothing(objFennodex_ARKSPLic) Then

            objFennodex_ARKSPLic.ProductLongName = "Admin Report Kit for SharePoint"
            objFennodex_ARKSPLic.ProductShortName = "ARKSP"
            objFennodex_ARKSPLic.ProductVersion = "4.5"
            objFennodex_ARKSPLic.SetAppPath(Environment.CurrentDirectory)
            objFennodex_ARKSPLic.SetCopyrightString("Copyright © 2004-2009 Pelvera Software Systems. All rights reserved.")
            objFennodex_ARKSPLic.SetProductTitle("Admin Report Kit for SharePoint v4.5")

            If ABlnRegister = True Then
                lngTemp = objFennodex_ARKSPLic.RegisterProduct()
            Else
                lngTemp = objFennodex_ARKSPLic.Evaluation("ARKSP", "4.5", 1)
            End If

            ' A registration that returns 0 keeps the current license: lngTemp takes the current
            ' GVSSEvalType value, and the Select below maps it again.
            If lngTemp = 0 And ABlnRegister = True Then lngTemp = GVSSEvalType

            blnIsEvalPeriodExpired = objFennodex_ARKSPLic.IsEvalPeriodExpired

            If blnIsEvalPeriodExpired = True Then GblnIsEvalPeriodExpired = True

            GStrLicenseDesc = objFennodex_ARKSPLic.LicenseDescription

            GStrLicenseDisplayName = objFennodex_ARKSPLic.LicenseDisplayName

            GStrCustomerName = objFennodex_ARKSPLic.CustomerName

            ' Only codes 1 and 3 set GINthDay and GITotalDay. Any code outside 1 to 4, including 0
            ' from the evaluation call, sets the expired type.
            Select Case lngTemp
                Case 1  'This is an Eval version
                    GVSSEvalType = GVSSEvalType.FENNODEXEvalTypeEval
                    GStrEvalMsg = "This is a " & objFennodex_ARKSPLic.GetTotalPeriod & "-day evaluation version of Admin Report Kit for SharePoint. "
                    GINthDay = objFennodex_ARKSPLic.GetNthDay
                    GITotalDay = objFennodex_ARKSPLic.GetTotalPeriod
                Case 2  'This is a Full version
                    GVSSEvalType = GVSSEvalType.FENNODEXEvalTypeFull
                Case 3  'This is a Full Feature version
                    GVSSEvalType = GVSSEvalType.FENNODEXEvalTypeFullFeature
                    GINthDay = objFennodex_ARKSPLic.GetNthDay
                    GITotalDay = objFennodex_ARKSPLic.GetTotalPeriod
                Case 4  'This is a Corporate version
                    GVSSEvalType = GVSSEvalType.FENNODEXEvalTypeCorporate
                Case Else
                    GVSSEvalType = GVSSEvalType.FENNODEXEvalExpired
            End Select
            objFennodex_ARKSPLic = Nothing
        Else
            CheckEval = False

        End If

        Exit Function
ErrHnd:
        ' The last license code is logged as extra detail.
        GObjGlobal.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, lngTemp)
        CheckEval = False
    End Function

    ''' <summary>
    ''' Shows the About form in its register mode, then reads the global license type it may have
    ''' changed. Any type but expired counts as success.
    ''' </summary>
    Public Function AskForRegister(ByRef AfrmMain As frmMain) As Boolean
        Dim AfrmAbout As New frmAbout(True)
        AfrmAbout.ShowDialog()
        AfrmAbout.Dispose()
        AfrmAbout = Nothing
        If GVSSEvalType <> GVSSEvalType.FENNODEXEvalExpired Then
            AskForRegister = True
        Else
            AskForRegister = False
        End If
    End Function

    ''' <summary>
    ''' The steps run in order: clsInfo is told the application details before the IIS and table
    ''' checks that use them, and MDIform is created and initialized only once the database check
    ''' passes.
    ''' </summary>
    Private Function Init()
        Dim frmInit As New frmsplash
        Dim strTemp As String
        With frmInit
            .Init()
            .Show()
            .SetAction(" ")
            .Refresh()

            .SetAction("Initializing...")

            'Let the SharePoint support know what version we are
            clsInfo.GStr_APPFullName = "Admin Report Kit for SharePoint (ARKSP) v4.5"
            clsInfo.GStr_APPName = "ARKSP"
            clsInfo.GStr_APPVersion = "4.5"
            .SetAction("Gathering information...")

            GBlnIsWSS = CheckWss()
            clsInfo.GB_IsWss = GBlnIsWSS

            'Check IIS and see if it is running 
            .SetAction("Checking IIS...")
            ' A non-empty result is the message to show; an empty string means IIS passed.
            strTemp = clsInfo.CheckIIS(GObjGlobal)
            If strTemp <> "" Then
                Call ShowMessage(strTemp, MessageBoxIcon.Exclamation)
                Return False
            End If

            .SetAction("Verifying database...")

            ' Default tables are created before the data database is checked and created.
            Call modDefaultTbls.CreateDefaultTables()

            If ARKSPSupport.clsInfo.CheckAndCreateTable(GObjGlobal, GStrDBName) = True Then
                .SetAction("Loading...")
                MDIform = New frmMain()
                MDIform.Initialize()
                .Close()
                Return True
            Else
                .Close()
                Return False
            End If
        End With
    End Function

    ''' <summary>
    ''' Returns False only when the portal server key exists and has a non-empty InstallPath. A
    ''' missing key, an empty or absent value, or any error gives True.
    ''' </summary>
    Private Function CheckWss() As Boolean
        On Error GoTo ErrHnd
        Dim objReg As RegistryKey = Nothing
        Dim strRegValue As String

1:
        objReg = Registry.LocalMachine.OpenSubKey("SOFTWARE\MICROSOFT\SHAREPOINT PORTAL SERVER")
2:
        If IsNothing(objReg) = True Then
            Return True
        Else
3:
            strRegValue = objReg.GetValue("InstallPath")
4:
            objReg.Close()
5:
            If strRegValue = "" Then
                Return True
            End If
        End If

        Return False

        Exit Function
ErrHnd:
        ' When the key was never opened there is nothing to close or log, so the function just
        ' returns True.
        If IsNothing(objReg) = True Then
            Return True
        End If
        GObjGlobal.Log_Error(Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        objReg.Close()
        Return True
    End Function

    ''' <summary>
    ''' Shows the cleanup form modally and disposes of it once it closes.
    ''' </summary>
    Public Sub CleanUpTaskHistory()
        Dim frmCleanupTask As New frmCleanupTaskHistory
        frmCleanupTask.ShowDialog()
        frmCleanupTask.Dispose()
        frmCleanupTask = Nothing
    End Sub
End Module
