' Collects SharePoint virtual server settings, site collections, quotas, user rights and IIS page
' visits into one database table per report tab, through a late-bound connection and recordset. A
' caller sets the tab with SetTabName and then calls GetDetails. In interactive mode GetDetails
' starts a cancellable progress updater whose ProcessStart event runs the collection; in scheduled
' mode it runs the collection directly and reports through SetStatus.
' CollectVirtualServerInformation opens the connection and an empty recordset, loads the farm's
' virtual servers, and dispatches on the tab name to EnumPortalServers or a farm-wide collector,
' each of which appends rows through MObj_Rs. Page visits come from reading IIS log files record
' by record, and are then totalled into per-page hit counts.
Imports ARKSPSupport.clsInfo
Imports Pelvera.SharePoint.Browsing
Imports System.Xml
Public Class VirtualServer

    ''' <summary>
    ''' Report key passed to GetTableName and HasSitePermission; together with the tab name it
    ''' selects the target table.
    ''' </summary>
    Private Const MCStr_RepName As String = "VIRTUALSERVER"
    ''' <summary>
    ''' Class label written as the source in every labelled Log_Error call.
    ''' </summary>
    Private Const Name As String = "Support.clsVirtualServer"
    ''' <summary>
    ''' Status target handed to SetStatus in scheduled mode; the constructor resets it to Nothing,
    ''' so any value must be assigned after New.
    ''' </summary>
    Public PObj_Status
    ''' <summary>
    ''' MStr_TabName picks the branch in every Select Case here; MStr_DBPath is the database passed
    ''' to every clear, existence check and open call.
    ''' </summary>
    Private MStr_AppDir, MStr_DBPath, MStr_TabName As String
    Private MObj_Global As JalreNo.clsGlobal
    Private MStr_StatusText As String
    ''' <summary>
    ''' True when the constructor scope is 1; then every virtual server is processed for the
    ''' per-site tabs, otherwise only the one whose URL equals MStrVirtualServerURL.
    ''' </summary>
    Private MBIsAllVirtualServer As Boolean = False
    ''' <summary>
    ''' Slash-terminated whenever it is set, so it can be compared with server URLs in that form and
    ''' used as a prefix in the Like filter.
    ''' </summary>
    Private MStrVirtualServerURL As String
    ''' <summary>
    ''' True for scheduled runs: status goes through SetStatus, existing data ends the run early,
    ''' and no progress updater or table clearing is used.
    ''' </summary>
    Private MBlnScheduleReportType As Boolean
    ''' <summary>
    ''' Connection and recordset opened by CollectVirtualServerInformation and shared by every
    ''' collector; they live only for one collection and are closed and set to Nothing at its end.
    ''' </summary>
    Private MObj_Cn As Object
    Private MObj_Rs As Object
    Private MStr_TableName As String
    ''' <summary>
    ''' GStr_PermError gathers the servers whose root-web permission check returned text;
    ''' GStr_InvalidWebs is handed to IsValidWeb for each site's web.
    ''' </summary>
    Private GStr_PermError, GStr_InvalidWebs As String
    Private LStr_InvWebs As String

    ''' <summary>
    ''' Set at the start of each collection; MObj_VServers is the farm's server list that every
    ''' enumerator walks by index or with For Each.
    ''' </summary>
    Private MObj_GlobalAdmin As Microsoft.SharePoint.Administration.SPGlobalAdmin
    Private MObj_VServers As Microsoft.SharePoint.Administration.SPVirtualServerCollection

    ''' <summary>
    ''' Read after GetDetails; holds the servers flagged by the permission check in the latest run,
    ''' reset to empty when a collection starts.
    ''' </summary>
    Public ReadOnly Property PermErrors()
        Get
            Return GStr_PermError
        End Get
    End Property
    ''' <summary>
    ''' Folder name matching the '/SHADOW/' segment that ShadowToDocUrl removes, though that
    ''' function uses its own literal.
    ''' </summary>
    Private Const C_Shadow_Folder As String = "SHADOW"
    ''' <summary>
    ''' Per-file log reader state: CollectLogDetails creates objIISLog and objDict, ProcessFile
    ''' opens the file and walks its records with objIISLog, and BlnProcess set to False stops both
    ''' the record loop and the file loop.
    ''' </summary>
    Private objIISLog As IISLog.LogScriptingClass
    Private objDict As Object
    Private BlnProcess As Boolean = True
    ''' <summary>
    ''' File name part of the log being read, taken after the last backslash, e.g.
    ''' 'C:\logs\W3SVC1\ex1.log' gives 'ex1.log'.
    ''' </summary>
    Private LogFileName As String
    ''' <summary>
    ''' Set by the cancel event and checked at the top of each server, site, file and log-record
    ''' loop, so the current item finishes before work stops.
    ''' </summary>
    Private processCancelRequest As Boolean

    ''' <summary>
    ''' The Handles clauses below bind its ProcessStart and ProcessCancel events; every instance of
    ''' this class builds its own updater with True.
    ''' </summary>
    Private WithEvents processStatusUpdater As New SPProcessStatusUpdater(True)

    ''' <summary>
    ''' Exposes GStr_InvalidWebs, the string passed to IsValidWeb during site enumeration; nothing
    ''' in this class resets it between runs.
    ''' </summary>
    Public ReadOnly Property InvalidWebs()
        Get
            Return GStr_InvalidWebs
        End Get
    End Property
    ''' <summary>
    ''' Stores the shared global helper and the database path. Scope 1 selects all virtual servers;
    ''' any other value limits the per-site tabs to AStrURL. An empty AStrURL leaves
    ''' MStrVirtualServerURL as Nothing.
    ''' </summary>
    Friend Sub New(ByVal ABlnScheduleReportType As Boolean, ByRef AObj_Global As JalreNo.clsGlobal, ByVal AStr_DBPath As String, ByVal AIScope As Integer, ByVal AStrURL As String)
        MObj_Global = AObj_Global
        MStr_DBPath = AStr_DBPath
        MBIsAllVirtualServer = (AIScope = 1)
        If AStrURL <> "" Then
            MStrVirtualServerURL = IIf(AStrURL.EndsWith("/"), AStrURL, AStrURL & "/")
        End If
        MBlnScheduleReportType = ABlnScheduleReportType
        PObj_Status = Nothing
    End Sub

    ''' <summary>
    ''' Must be called before GetDetails: the tab name chooses the collector, and GetTableName maps
    ''' the report key plus the tab to the table that the existence check reads and the recordset
    ''' opens.
    ''' </summary>
    Public Sub SetTabName(ByVal AStr_TabName As String)
        MStr_TabName = AStr_TabName
        ' The table name is spliced unquoted into every SELECT and UPDATE built later, so it has
        ' to work as a bare SQL table name.
        MStr_TableName = GetTableName(MCStr_RepName, AStr_TabName, False)
    End Sub

    ''' <summary>
    ''' Interactive runs go through the progress updater, whose ProcessStart event calls
    ''' CollectVirtualServerInformation; scheduled runs call it directly.
    ''' </summary>
    Public Sub GetDetails()
        If Not MBlnScheduleReportType Then
            ' Cancellation is enabled before the process starts, so ProcessCancel can set
            ' processCancelRequest while collection runs.
            processStatusUpdater.CanCancel = True
            processStatusUpdater.StartProcess(Nothing, "", Nothing)
        Else
            ' No progress updater is started on this path; progress goes through SetStatus on
            ' PObj_Status.
            CollectVirtualServerInformation()
        End If
    End Sub

    ''' <summary>
    ''' Runs the whole collection from the updater's start event; in interactive mode this is the
    ''' only link between GetDetails and the work.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        CollectVirtualServerInformation()
    End Sub

    ''' <summary>
    ''' Runs one tab's collection from start to finish: decide whether to collect, open the
    ''' connection and an empty recordset on the tab's table, load the virtual servers, dispatch by
    ''' tab, then close both. The numeric labels give Err.Erl a position for Log_Error.
    ''' </summary>
    Private Sub CollectVirtualServerInformation()
        On Error GoTo L0
        ' Interactive mode reports through the updater without a percentage; scheduled mode
        ' reports through SetStatus.
        If Not MBlnScheduleReportType Then processStatusUpdater.OnProcessStatusUpdate("Collecting details...") Else SetStatus(PObj_Status, "Collecting details")
        If Not MBlnScheduleReportType Then
            ' Interactive runs empty every table first and always collect; scheduled runs keep
            ' existing rows and return early below when the tab already has data.
            ClearAllTables(MObj_Global, MStr_DBPath)
        Else
            ' These three tabs can be limited to one virtual server, so only rows under that
            ' server's URL count as existing data. Other tabs, and the all-servers scope, check
            ' the whole table.
            If Not MBIsAllVirtualServer And (MStr_TabName = "Site Collection Summary" Or MStr_TabName = "Page Visits" Or MStr_TabName = "Disk Quota Limits and Usage") Then
                If MObj_Global.HasData("Select * From " & MStr_TableName & " where [Site url]=" & MObj_Global.Quotes(Left(MStrVirtualServerURL, Len(MStrVirtualServerURL) - 1)) & " Or [Site url] Like " & MObj_Global.Quotes(MStrVirtualServerURL & "%"), MStr_DBPath) Then
                    Exit Sub
                End If
            Else
                ' A single row anywhere in the tab's table means the scheduled run has nothing to
                ' do.
                If MObj_Global.HasData("Select * From " & MStr_TableName, MStr_DBPath) Then Exit Sub
            End If
        End If
2:      MObj_Cn = MObj_Global.OpenConnection(MStr_DBPath) : If MObj_Cn Is Nothing Then Exit Sub
3:      MObj_Rs = MObj_Global.OpenQuery("select * from " & MStr_TableName & " Where 1=2", MObj_Cn) : If MObj_Rs Is Nothing Then MObj_Cn.Close() : Exit Sub
        ' The query's 1=2 condition returns no rows, which gives a recordset with the table's
        ' columns that collectors only append to with AddNew; state 1 is the open state, and any
        ' other state closes the connection and returns.
        If MObj_Rs.State <> 1 Then MObj_Cn.Close() : Exit Sub
4:      MObj_GlobalAdmin = New Microsoft.SharePoint.Administration.SPGlobalAdmin
5:      MObj_VServers = MObj_GlobalAdmin.VirtualServers
6:      GStr_PermError = ""
        ' Each tab sets MStr_StatusText, the prefix that EnumPortalServers uses in its per-server
        ' progress messages, and then picks a collector. Content Database and Data Retrieval
        ' Settings walk all servers themselves and build messages from the tab name. A tab name
        ' not listed writes nothing.
        Select Case MStr_TabName
            Case "Virtual Server Summary"
8:              MStr_StatusText = "Retrieving Virtual Server General information"
9:              EnumPortalServers()
            Case "Site Collection Summary"
10:             MStr_StatusText = "Retrieving Virtual Server Site Collection information"
11:             EnumPortalServers()
            Case "Virtual Server General Settings"
12:             MStr_StatusText = "Retrieving Virtual Server Configuration information"
13:             EnumPortalServers()
            Case "Virtual Server E-mail Settings"
14:             MStr_StatusText = "Retrieving Virtual Server E-mail settings"
15:             EnumPortalServers()
            Case "Managed Paths"
16:             MStr_StatusText = "Retrieving Virtual Server Managed Paths information"
17:             EnumPortalServers()
            Case "Content Database"
18:             MStr_StatusText = "Retrieving Virtual Server Content Database settings"
19:             CollectContentDbDetails()
            Case "Data Retrieval Settings"
20:             MStr_StatusText = "Retrieving Virtual Server Data Retrieval settings"
21:             CollectDataRetrievalSettings()
            Case "Disk Quota Limits and Usage"
22:             MStr_StatusText = "Retrieving Quota information"
23:             EnumPortalServers()
            Case "Page Visits"
24:             MStr_StatusText = "Retrieving site usage information"
                EnumPortalServers()
            Case "Virtual Server User Rights"
26:             MStr_StatusText = "Retrieving User Rights information"
27:             EnumPortalServers()
        End Select
        ' Closing and clearing here ends the shared recordset's lifetime; the collectors can only
        ' write while this method is between the open and this point.
        MObj_Rs.Close() : MObj_Rs = Nothing
        MObj_Cn.Close() : MObj_Cn = Nothing
        GC.Collect()
        Exit Sub
' Errors anywhere above are logged with the class label, the method name and the Err.Erl position;
' Resume Next then continues with the statement after the failing one, so one failed step does not
' stop the rest.
L0:     MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub

    ''' <summary>
    ''' Only raises the flag: loops poll processCancelRequest and leave, and CanCancel is switched
    ''' off after the first request.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessCancel(ByVal sender As Object, ByVal e As ProcessCancelEventArgs) Handles processStatusUpdater.ProcessCancel
        processCancelRequest = True
        processStatusUpdater.CanCancel = False
        ' e.Cancel is set to False on the event arguments; stopping happens only through the
        ' polled flag.
        e.Cancel = False
    End Sub

    ''' <summary>
    ''' Walks MObj_VServers by index for the tabs that work server by server. Each iteration checks
    ''' for cancellation, reports progress, and then writes either a placeholder row or calls a
    ''' detail collector. Only Page Visits does more work after its loop.
    ''' </summary>
    Private Sub EnumPortalServers()
        On Error GoTo L1
1:      Dim LInt_Count As Integer = 0, i As Integer, TotalVirtualServer As Integer
2:      TotalVirtualServer = MObj_VServers.Count
        Select Case MStr_TabName
            Case "Virtual Server Summary"
                ' Summary rows are written for every server whatever its state; CollectSummary
                ' blanks the version and databases itself when the server is not Started or
                ' RestartRequired.
                For i = 0 To MObj_VServers.Count - 1
                    If processCancelRequest Then Exit Sub
                    If Not MBlnScheduleReportType Then
                        ' LInt_Count counts the servers reported so far, and the percentage
                        ' divides it by the total, e.g. the second of three servers gives about
                        ' 66.7.
                        LInt_Count = LInt_Count + 1 : processStatusUpdater.OnProcessStatusUpdate(MStr_StatusText & " for '" & _
                            Me.MObj_VServers.Item(i).Description & "'", _
                            (LInt_Count / TotalVirtualServer) * 100)
                    Else
                        SetStatus(PObj_Status, MStr_StatusText & " for '" & MObj_VServers.Item(i).Description & "'")
                    End If
                    CollectSummary(MObj_VServers.Item(i))
                Next
            Case "Site Collection Summary"
                ' All-servers scope: unusable servers get one placeholder row with blank owner
                ' fields, and the rest are expanded into one row per site collection by
                ' EnumSiteCollection.
                If MBIsAllVirtualServer = True Then
                    For i = 0 To MObj_VServers.Count - 1
                        If processCancelRequest Then Exit For
                        If Not MBlnScheduleReportType Then
                            LInt_Count = LInt_Count + 1 : processStatusUpdater.OnProcessStatusUpdate(MStr_StatusText & " for '" & _
                               Me.MObj_VServers.Item(i).Description & "'", _
                               (LInt_Count / TotalVirtualServer) * 100)
                        Else
                            SetStatus(PObj_Status, MStr_StatusText & " for '" & MObj_VServers.Item(i).Description & "'")
                        End If
                        ' A server counts as unusable when its state text is NeedExtend or
                        ' NotAdministrable, or when IsVirtualServerInConfigDb reports it missing;
                        ' Or evaluates all three, so the config check runs for every server.
                        If MObj_VServers.Item(i).State.ToString = "NeedExtend" Or MObj_VServers.Item(i).State.ToString = "NotAdministrable" Or (Not IsVirtualServerInConfigDb(MObj_Global, MObj_VServers.Item(i))) Then
                            ' The placeholder row keeps the server in the table with its
                            ' description, state and URL, while the owner and setting columns hold
                            ' empty strings.
                            MObj_Rs.AddNew
                            MObj_Rs.Fields("Virtual Server").value = MObj_VServers.Item(i).Description
                            MObj_Rs.Fields("State").value = MObj_VServers.Item(i).State.ToString
                            MObj_Rs.Fields("Site URL").value = MObj_VServers.Item(i).Url.ToString
                            MObj_Rs.Fields("Primary Owner Name").value = ""
                            MObj_Rs.Fields("Primary Owner Display Name").value = ""
                            MObj_Rs.Fields("Primary Owner E-mail").value = ""
                            MObj_Rs.Fields("Secondary Owner Name").value = ""
                            MObj_Rs.Fields("Secondary Owner Display Name").value = ""
                            MObj_Rs.Fields("Secondary Owner E-mail").value = ""
                            MObj_Rs.Fields("Time Zone").value = ""
                            MObj_Rs.Fields("Inherits Security").value = ""

                            MObj_Rs.Update()
                        Else
                            EnumSiteCollection(MObj_VServers.Item(i))
                        End If
                    Next
                Else
                    ' Single-server scope: the first server whose URL matches is expanded with no
                    ' state check, and the loop stops there, so progress reaches only 1/Total,
                    ' e.g. 25 with four servers.
                    For i = 0 To MObj_VServers.Count - 1
                        If processCancelRequest Then Exit For
                        If LCase(MObj_VServers.Item(i).Url.ToString) = LCase(MStrVirtualServerURL) Then
                            If Not MBlnScheduleReportType Then
                                LInt_Count = LInt_Count + 1 : processStatusUpdater.OnProcessStatusUpdate(MStr_StatusText & " for '" & _
                                   Me.MObj_VServers.Item(i).Description & "'", _
                                   (LInt_Count / TotalVirtualServer) * 100)
                            Else
                                SetStatus(PObj_Status, MStr_StatusText & " for '" & MObj_VServers.Item(i).Description & "'")
                            End If
                            EnumSiteCollection(MObj_VServers.Item(i))
                            Exit For
                        End If
                    Next
                End If
            Case "Virtual Server General Settings"
                ' Same placeholder-or-detail pattern, with CollectGeneralDetails reading the
                ' server's configuration properties for usable servers.
                For i = 0 To MObj_VServers.Count - 1
                    If processCancelRequest Then Exit Sub
                    If Not MBlnScheduleReportType Then
                        LInt_Count = LInt_Count + 1 : processStatusUpdater.OnProcessStatusUpdate(MStr_StatusText & " for '" & _
                            Me.MObj_VServers.Item(i).Description & "'", _
                            (LInt_Count / TotalVirtualServer) * 100)
                    Else
                        SetStatus(PObj_Status, MStr_StatusText & " for '" & MObj_VServers.Item(i).Description & "'")
                    End If
                    If MObj_VServers.Item(i).State.ToString = "NeedExtend" Or MObj_VServers.Item(i).State.ToString = "NotAdministrable" Or _
                    (Not IsVirtualServerInConfigDb(MObj_Global, MObj_VServers.Item(i))) Then
                        MObj_Rs.AddNew
                        MObj_Rs.Fields("Virtual Server").value = MObj_VServers.Item(i).Description
                        MObj_Rs.Fields("State").value = MObj_VServers.Item(i).State.ToString
                        MObj_Rs.Fields("Site Url").value = MObj_VServers.Item(i).Url.ToString
                        MObj_Rs.Fields("Default Time Zone").value = ""
                        MObj_Rs.Fields("Default Quota Template").value = ""
                        MObj_Rs.Fields("Alerts Enabled").value = ""
                        MObj_Rs.Fields("Security Validation").value = ""
                        MObj_Rs.Fields("Job Usage Analysis").value = ""
                        MObj_Rs.Fields("Event Handlers Enabled").value = ""
                        MObj_Rs.Update()
                    Else
                        CollectGeneralDetails(MObj_VServers.Item(i))
                    End If
                Next
            Case "Virtual Server E-mail Settings"
                ' E-mail tab: placeholder rows blank the six mail columns, and usable servers go
                ' to CollectEMailSettings.
                For i = 0 To MObj_VServers.Count - 1
                    If processCancelRequest Then Exit Sub
                    If Not MBlnScheduleReportType Then
                        LInt_Count = LInt_Count + 1 : processStatusUpdater.OnProcessStatusUpdate(MStr_StatusText & " for '" & _
                            Me.MObj_VServers.Item(i).Description & "'", _
                            (LInt_Count / TotalVirtualServer) * 100)
                    Else
                        SetStatus(PObj_Status, MStr_StatusText & " for '" & MObj_VServers.Item(i).Description & "'")
                    End If
                    If MObj_VServers.Item(i).State.ToString = "NeedExtend" Or MObj_VServers.Item(i).State.ToString = "NotAdministrable" Or _
                    (Not IsVirtualServerInConfigDb(MObj_Global, MObj_VServers.Item(i))) Then
                        MObj_Rs.AddNew
                        MObj_Rs.Fields("Virtual Server").value = MObj_VServers.Item(i).Description
                        MObj_Rs.Fields("State").value = MObj_VServers.Item(i).State.ToString
                        MObj_Rs.Fields("Site Url").value = MObj_VServers.Item(i).Url.ToString
                        MObj_Rs.Fields("E-mail Inserts Enabled").value = ""
                        MObj_Rs.Fields("Public Folder URL").value = ""
                        MObj_Rs.Fields("Check for new e-mail").value = ""
                        MObj_Rs.Fields("Outbound SMTP server").value = ""
                        MObj_Rs.Fields("From Address").value = ""
                        MObj_Rs.Fields("Reply to Address").value = ""
                        MObj_Rs.Update()
                    Else
                        CollectEMailSettings(MObj_VServers.Item(i))
                    End If
                Next
            Case "Managed Paths"
                ' Managed Paths tab: placeholder rows blank both path columns, and usable servers
                ' go to CollectManagedPaths.
                For i = 0 To MObj_VServers.Count - 1
                    If processCancelRequest Then Exit Sub
                    If Not MBlnScheduleReportType Then
                        LInt_Count = LInt_Count + 1 : processStatusUpdater.OnProcessStatusUpdate(MStr_StatusText & " for '" & _
                            Me.MObj_VServers.Item(i).Description & "'", _
                            (LInt_Count / TotalVirtualServer) * 100)
                    Else
                        SetStatus(PObj_Status, MStr_StatusText & " for '" & MObj_VServers.Item(i).Description & "'")
                    End If
                    If MObj_VServers.Item(i).State.ToString = "NeedExtend" Or MObj_VServers.Item(i).State.ToString = "NotAdministrable" Or _
                    (Not IsVirtualServerInConfigDb(MObj_Global, MObj_VServers.Item(i))) Then
                        MObj_Rs.AddNew
                        MObj_Rs.Fields("Virtual Server").value = MObj_VServers.Item(i).Description
                        MObj_Rs.Fields("State").value = MObj_VServers.Item(i).State.ToString
                        MObj_Rs.Fields("Site Url").value = MObj_VServers.Item(i).Url.ToString
                        MObj_Rs.Fields("Excluded Path").value = ""
                        MObj_Rs.Fields("Included Path").value = ""
                        MObj_Rs.Update()
                    Else
                        CollectManagedPaths(MObj_VServers.Item(i))
                    End If
                Next
            Case "Disk Quota Limits and Usage"
                ' The quota tab follows the site collection pattern, but its placeholder row fills
                ' only the three identity columns.
                If MBIsAllVirtualServer = True Then
                    For i = 0 To MObj_VServers.Count - 1
                        If processCancelRequest Then Exit For
                        If Not MBlnScheduleReportType Then
                            LInt_Count = LInt_Count + 1 : processStatusUpdater.OnProcessStatusUpdate(MStr_StatusText & " for '" & _
                                Me.MObj_VServers.Item(i).Description & "'", _
                                (LInt_Count / TotalVirtualServer) * 100)
                        Else
                            SetStatus(PObj_Status, MStr_StatusText & " for '" & MObj_VServers.Item(i).Description & "'")
                        End If

                        If MObj_VServers.Item(i).State.ToString = "NeedExtend" Or MObj_VServers.Item(i).State.ToString = "NotAdministrable" Or (Not IsVirtualServerInConfigDb(MObj_Global, MObj_VServers.Item(i))) Then
                            MObj_Rs.AddNew
                            MObj_Rs.Fields("Virtual Server").value = MObj_VServers.Item(i).Description
                            MObj_Rs.Fields("State").value = MObj_VServers.Item(i).State.ToString
                            MObj_Rs.Fields("Site Url").value = MObj_VServers.Item(i).Url.ToString
                            MObj_Rs.Update()
                        Else
                            EnumSiteCollection(MObj_VServers.Item(i))
                        End If
                    Next
                Else
                    For i = 0 To MObj_VServers.Count - 1
                        If processCancelRequest Then Exit For
                        If LCase(MObj_VServers.Item(i).Url.ToString) = LCase(MStrVirtualServerURL) Then
                            If Not MBlnScheduleReportType Then
                                LInt_Count = LInt_Count + 1 : processStatusUpdater.OnProcessStatusUpdate(MStr_StatusText & " for '" & _
                                   Me.MObj_VServers.Item(i).Description & "'", _
                                       (LInt_Count / TotalVirtualServer) * 100)
                            Else
                                SetStatus(PObj_Status, MStr_StatusText & " for '" & MObj_VServers.Item(i).Description & "'")
                            End If
                            EnumSiteCollection(MObj_VServers.Item(i))
                            Exit For
                        End If
                    Next
                End If
            ' Page Visits: unusable servers produce no row at all because the Then branch is
            ' empty, and usable ones have their IIS logs read by CollectPageUsageInformation. The
            ' single-server branch checks no state.
            Case "Page Visits"
11:             If MBIsAllVirtualServer = True Then
12:                 For i = 0 To MObj_VServers.Count - 1
                        If processCancelRequest Then Exit For
                        If Not MBlnScheduleReportType Then
                            LInt_Count = LInt_Count + 1 : processStatusUpdater.OnProcessStatusUpdate(MStr_StatusText & " for '" & _
                                Me.MObj_VServers.Item(i).Description & "'", _
                                   (LInt_Count / TotalVirtualServer) * 100)
                        Else
                            SetStatus(PObj_Status, MStr_StatusText & " for '" & MObj_VServers.Item(i).Description & "'")
                        End If
14:                     If MObj_VServers.Item(i).State.ToString = "NeedExtend" Or MObj_VServers.Item(i).State.ToString = "NotAdministrable" Or (Not IsVirtualServerInConfigDb(MObj_Global, MObj_VServers.Item(i))) Then
21:                     Else
22:                         CollectPageUsageInformation(MObj_VServers.Item(i))
23:                     End If
26:                 Next
27:             Else
28:                 For i = 0 To MObj_VServers.Count - 1
                        If processCancelRequest Then Exit For
29:                     If LCase(MObj_VServers.Item(i).Url.ToString) = LCase(MStrVirtualServerURL) Then
                            If Not MBlnScheduleReportType Then
                                LInt_Count = LInt_Count + 1 : processStatusUpdater.OnProcessStatusUpdate(MStr_StatusText & " for '" & _
                                   Me.MObj_VServers.Item(i).Description & "'", _
                                   (LInt_Count / TotalVirtualServer) * 100)
                            Else
                                SetStatus(PObj_Status, MStr_StatusText & " for '" & MObj_VServers.Item(i).Description & "'")
                            End If
31:                         CollectPageUsageInformation(MObj_VServers.Item(i))
34:                         Exit For
35:                     End If
36:                 Next
                End If

                ' After all log rows are inserted, this grouping counts rows per server and page,
                ' e.g. three rows for '/default.aspx' on one server give Hits 3. It reads the
                ' whole table, not only rows added in this run.
                Dim LCmd_Cmd1 As Object = MObj_Global.OpenQuery("Select [Virtual Server], [Page URL], count([Page URL]) as Hits from " & MStr_TableName & " Group By [Virtual Server], [Page URL]", MObj_Cn)
                ' If the grouping query fails or is not open, the method ends and Page Hits keeps
                ' whatever the inserts left in it.
                If LCmd_Cmd1 Is Nothing Then Exit Sub
                If LCmd_Cmd1.State <> 1 Then Exit Sub
                Dim LStr_Query As String
                While LCmd_Cmd1.EOf = False
                    ' Rows whose page URL is empty are not given a hit count.
                    If LCmd_Cmd1.Fields("Page URL").value.ToString <> "" Then
                        ' Every row for that server and page gets the same total, so with Hits 3
                        ' all three visit rows get [Page Hits] = 3.
                        LStr_Query = "UPDATE " & MStr_TableName & _
                            " SET [Page Hits] = " & LCmd_Cmd1.Fields("Hits").value.ToString & _
                            " WHERE [Page URL] = " & MObj_Global.Quotes(LCmd_Cmd1.Fields("Page URL").Value) & _
                            " AND [Virtual Server] = " & MObj_Global.Quotes(LCmd_Cmd1.Fields("Virtual Server").Value)
                        ' Runs on the shared connection while the grouping recordset is still open
                        ' on it.
                        MObj_Cn.execute(LStr_Query)
                    End If
                    ' Advances the grouping recordset until EOF ends the loop.
                    LCmd_Cmd1.MoveNext()
                End While
                LCmd_Cmd1.close()
                LCmd_Cmd1 = Nothing
            Case "Virtual Server User Rights"
                ' User Rights tab: placeholder rows leave User Rights empty, and usable servers go
                ' to CollectUserRights.
                For i = 0 To MObj_VServers.Count - 1
                    If processCancelRequest Then Exit For
                    If Not MBlnScheduleReportType Then
                        LInt_Count = LInt_Count + 1 : processStatusUpdater.OnProcessStatusUpdate(MStr_StatusText & " for '" & _
                            Me.MObj_VServers.Item(i).Description & "'", _
                            (LInt_Count / TotalVirtualServer) * 100)
                    Else
                        SetStatus(PObj_Status, MStr_StatusText & " for '" & MObj_VServers.Item(i).Description & "'")
                    End If
                    If MObj_VServers.Item(i).State.ToString = "NeedExtend" Or MObj_VServers.Item(i).State.ToString = "NotAdministrable" Or _
                    (Not IsVirtualServerInConfigDb(MObj_Global, MObj_VServers.Item(i))) Then
                        MObj_Rs.AddNew
                        MObj_Rs.Fields("Virtual Server").value = MObj_VServers.Item(i).Description
                        MObj_Rs.Fields("State").value = MObj_VServers.Item(i).State.ToString
                        MObj_Rs.Fields("Site Url").value = MObj_VServers.Item(i).Url.ToString
                        MObj_Rs.Fields("User Rights").value = ""
                        MObj_Rs.Update()
                    Else
                        CollectUserRights(MObj_VServers.Item(i))
                    End If
                Next

        End Select
        Exit Sub
' Adds the description of server i as context; Resume Next then carries on with the statement
' after the failing one, usually the next step of that server's iteration.
L1:     MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, MObj_VServers.Item(i).Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Writes one summary row for a server: description, port, host and state, plus the version and
    ''' a comma-joined content database list for Started or RestartRequired servers, and empty
    ''' strings otherwise.
    ''' </summary>
    Private Sub CollectSummary(ByVal Vserver As Microsoft.SharePoint.Administration.SPVirtualServer)
        On Error GoTo L0
1:      Dim LObj_ContentDatabases As Microsoft.SharePoint.Administration.SPContentDatabaseCollection = Vserver.ContentDatabases
        ' LStr_Dbs starts as Nothing, which concatenation treats as empty; 'A, B, ' is built and
        ' trimmed to 'A, B', and with no databases the trim is skipped.
        Dim LObj_ContentDatabase As Microsoft.SharePoint.Administration.SPContentDatabase, LStr_Dbs As String
2:      MObj_Rs.AddNew
3:      MObj_Rs.Fields("Virtual Server").value = Vserver.Description
4:      MObj_Rs.Fields("Port Number").value = Vserver.Port.ToString
5:      MObj_Rs.Fields("Host Name").value = Vserver.HostName
6:      If Vserver.State = Microsoft.SharePoint.Administration.SPVirtualServerState.Started OrElse Vserver.State = Microsoft.SharePoint.Administration.SPVirtualServerState.RestartRequired Then
7:          MObj_Rs.Fields("Version").value = Vserver.Version.ToString

8:          For Each LObj_ContentDatabase In LObj_ContentDatabases
9:              LStr_Dbs = LStr_Dbs & LObj_ContentDatabase.Name & ", "
10:         Next

11:         If Len(LStr_Dbs) > 0 Then LStr_Dbs = Mid(LStr_Dbs, 1, Len(LStr_Dbs) - 2)
12:         MObj_Rs.Fields("Content Database").value = LStr_Dbs
13:     Else
14:         MObj_Rs.Fields("Version").value = ""
15:         MObj_Rs.Fields("Content Database").value = ""
16:     End If
17:     MObj_Rs.Fields("State").value = Vserver.State.ToString
18:     MObj_Rs.Update()
        LObj_ContentDatabases = Nothing
19:     Vserver = Nothing
20:     GC.Collect()
        Exit Sub
' With no Resume here, an error is logged and the method ends without reaching Update.
L0:     MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, Vserver.Url.ToString)
    End Sub
    ''' <summary>
    ''' Adds one row per site collection of a server for the Site Collection Summary or Disk Quota
    ''' tab. The server's root web is checked with HasSitePermission first; a result does not stop
    ''' enumeration. Each site's root web must pass IsValidWeb before a row is added.
    ''' </summary>
    Private Sub EnumSiteCollection(ByVal Vserver As Microsoft.SharePoint.Administration.SPVirtualServer)
        On Error GoTo L0
        ' The server's root site is opened by its URL only for the permission check; the web and
        ' site are disposed before the site list is walked.
        Dim LObj_RootSite As New Microsoft.SharePoint.SPSite(Vserver.Url.ToString)
        Dim LObj_RootWeb As Microsoft.SharePoint.SPWeb = LObj_RootSite.OpenWeb
        If HasSitePermission(MObj_Global, MCStr_RepName, MStr_TabName, LObj_RootWeb) <> "" Then
            ' Entries end with a comma, so two flagged servers give 'Portal,Intranet,'.
            GStr_PermError &= Vserver.Description & ","
        End If
        LObj_RootWeb.Dispose()
        LObj_RootSite.Dispose()
        ' Enumerating Vserver.Sites yields one SPSite per site collection, and this loop closes
        ' and disposes each one.
        Dim LObj_Sites As Microsoft.SharePoint.Administration.SPSiteCollection = Vserver.Sites
        Dim LObj_Site As Microsoft.SharePoint.SPSite, LObj_web As Microsoft.SharePoint.SPWeb, intSubWebs As Integer
2:      For Each LObj_Site In LObj_Sites
            ' Cancellation is checked before the next site's web is opened.
            If processCancelRequest Then Exit For
            LObj_web = LObj_Site.OpenWeb
            ' A Nothing web skips the row, but the site is still closed and disposed below.
            If Not LObj_web Is Nothing Then
                '' Checks whether the website is a wrong one or not ..
3:              If IsValidWeb(MObj_Global, LObj_web, GStr_InvalidWebs) Then
4:                  MObj_Rs.AddNew()
                    Select Case MStr_TabName
                        Case "Site Collection Summary"
                            ' SubWebs counts the root web as well, so the count is reset here and
                            ' reduced by one afterward: a root with two children, one of which has
                            ' its own child, gives 4 - 1 = 3 sub webs.
                            intSubWebs = 0
5:                          SubWebs(LObj_web, intSubWebs)
6:                          intSubWebs -= 1
7:                          MObj_Rs.Fields("Virtual Server").value = Vserver.Description
8:                          MObj_Rs.Fields("State").value = Vserver.State.ToString
9:                          MObj_Rs.Fields("Site Url").value = LObj_Site.Url
10:                         MObj_Rs.Fields("Primary Owner Name").value = LObj_Site.Owner.LoginName
11:                         MObj_Rs.Fields("Primary Owner Display Name").value = LObj_Site.Owner.Name
12:                         MObj_Rs.Fields("Primary Owner E-mail").value = LObj_Site.Owner.Email
13:                         If LObj_Site.SecondaryContact Is Nothing Then
                                MObj_Rs.Fields("Secondary Owner Name").value = ""
                                MObj_Rs.Fields("Secondary Owner Display Name").value = ""
                                MObj_Rs.Fields("Secondary Owner E-mail").value = ""
14:                         Else
15:                             MObj_Rs.Fields("Secondary Owner Name").value = LObj_Site.SecondaryContact.LoginName
16:                             MObj_Rs.Fields("Secondary Owner Display Name").value = LObj_Site.SecondaryContact.Name
17:                             MObj_Rs.Fields("Secondary Owner E-mail").value = LObj_Site.SecondaryContact.Email
18:                         End If
19:                         MObj_Rs.Fields("Time Zone").value = LObj_web.RegionalSettings.TimeZone.Description
20:                         MObj_Rs.Fields("Sub Webs").value = intSubWebs.ToString
21:                         MObj_Rs.Fields("Site Groups").value = LObj_web.Roles.Count.ToString
22:                         MObj_Rs.Fields("Alerts").value = LObj_web.Alerts.Count.ToString
23:                         MObj_Rs.Fields("Inherits Security").value = IIf(LObj_web.Permissions.Inherited, "Yes", "No")
                        ' Quota and usage are bytes divided by 1024*1024 and formatted '#.00':
                        ' 52428800 bytes gives '50.00', and half a megabyte gives '.50' because
                        ' '#' prints no leading zero.
                        Case "Disk Quota Limits and Usage"
24:                         Dim LObj_Quota As Microsoft.SharePoint.Administration.SPQuota = LObj_Site.Quota
25:                         Dim LObj_SPUsage As Microsoft.SharePoint.SPSite.UsageInfo = LObj_Site.Usage
26:                         MObj_Rs.Fields("Virtual Server").value = Vserver.Description
27:                         MObj_Rs.Fields("State").value = Vserver.State.ToString
28:                         MObj_Rs.Fields("Site Url").value = LObj_Site.Url
29:                         MObj_Rs.Fields("Disk Quota (in MB)").value = Format(LObj_Quota.StorageMaximumLevel / (1024 * 1024), "#.00")
30:                         MObj_Rs.Fields("Disk Used (in MB)").value = Format(LObj_SPUsage.Storage / (1024 * 1024), "#.00")
31:                         MObj_Rs.Fields("Disk Warning (in MB)").value = Format(LObj_Quota.StorageWarningLevel / (1024 * 1024), "#.00")
                    End Select
32:                 MObj_Rs.Update()
33:             End If
                ' Web and site are disposed every iteration, so only one site's objects are open
                ' at a time.
                LObj_web.Close()
                LObj_web.Dispose()
                LObj_web = Nothing
                GC.Collect()
            End If
36:         LObj_Site.Close()
            LObj_Site.Dispose()
37:         LObj_Site = Nothing
            GC.Collect()
34:     Next
39:     Vserver = Nothing
40:     GC.Collect()
        Exit Sub
' Resume Next means a failure on one site, such as reading its owner, moves on to the next
' statement instead of abandoning the server's remaining sites.
L0:     MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, Vserver.Url.ToString)
        Resume Next
    End Sub

    ''' <summary>
    ''' Writes one General Settings row from the server's configuration property bag. Keys that are
    ''' present are mapped to Yes/No, On/Off or their raw text; missing keys give 'No', empty
    ''' strings or fixed numbers.
    ''' </summary>
    Private Sub CollectGeneralDetails(ByVal VServer As Microsoft.SharePoint.Administration.SPVirtualServer)
        On Error GoTo L0
1:      Dim LObj_PropertyBag As Microsoft.SharePoint.Utilities.SPPropertyBag = VServer.Config.Properties
2:      Dim PropertyEnumerator As System.Collections.IEnumerator = LObj_PropertyBag.GetEnumerator
3:      Dim Keys As System.Collections.ICollection = LObj_PropertyBag.Keys
4:      Dim key As System.Collections.IEnumerator = CType(Keys, System.Collections.IEnumerable).GetEnumerator
6:      MObj_Rs.AddNew
7:      MObj_Rs.Fields("Virtual Server").value = VServer.Description
        MObj_Rs.Fields("State").value = VServer.State.ToString
        MObj_Rs.Fields("Site Url").value = VServer.Url.ToString
8:      If LObj_PropertyBag.ContainsKey("alerts-enabled") = "True" Then
9:          MObj_Rs.Fields("Alerts Enabled").value = IIf(LObj_PropertyBag.Item("alerts-enabled").ToUpper = "TRUE", "Yes", "No")
        Else
10:         MObj_Rs.Fields("Alerts Enabled").value = "No"
        End If
11:     If LObj_PropertyBag.Item("alerts-limited") = "True" Then
12:         MObj_Rs.Fields("Maximum Alerts").value = LObj_PropertyBag.Item("alerts-maximum")
        Else
13:         MObj_Rs.Fields("Maximum Alerts").value = 2000000001
        End If
14:     If LObj_PropertyBag.ContainsKey("eventhandlersenabled") = "True" Then
15:         MObj_Rs.Fields("Event Handlers Enabled").value = IIf(LObj_PropertyBag.Item("eventhandlersenabled").ToUpper = "TRUE", "Yes", "No")
        Else
16:         MObj_Rs.Fields("Event Handlers Enabled").value = "No"
        End If
17:     If LObj_PropertyBag.ContainsKey("defaulttimezone") Then
            ' The stored time zone value goes through GetTimeZone before it is written.
            MObj_Rs.Fields("Default Time zone").value = GetTimeZone(MObj_Global, LObj_PropertyBag.Item("defaulttimezone"))
        Else
            MObj_Rs.Fields("Default Time zone").value = ""
        End If
18:     If LObj_PropertyBag.ContainsKey("job-usage-analysis") Then
            ' Stored as the property's raw text.
            MObj_Rs.Fields("Job usage analysis").value = LObj_PropertyBag.Item("job-usage-analysis")
        Else
            MObj_Rs.Fields("Job usage analysis").value = ""
        End If
19:     If LObj_PropertyBag.ContainsKey("securityvalidation-enabled") Then
20:         MObj_Rs.Fields("Security Validation").value = IIf(LObj_PropertyBag.Item("securityvalidation-enabled").ToUpper = "TRUE", "On", "Off")
        Else
            ' A missing key leaves Security Validation blank rather than Off.
            MObj_Rs.Fields("Security Validation").value = ""
        End If
21:     If LObj_PropertyBag.ContainsKey("max-file-post-size") Then
            ' With no max-file-post-size key the upload column is not assigned at all, unlike the
            ' other columns, which get an empty string.
            MObj_Rs.Fields("Maximum Upload size (MB)").value = LObj_PropertyBag.Item("max-file-post-size")
        End If
22:     If LObj_PropertyBag.ContainsKey("defaultquotatemplate") Then
            MObj_Rs.Fields("Default quota template").value = LObj_PropertyBag.Item("defaultquotatemplate")
        Else
            MObj_Rs.Fields("Default quota template").value = ""
        End If


        ' Like the keys above, this one is checked with ContainsKey, and its value goes through
        ' CBool.
        If LObj_PropertyBag.ContainsKey("securityvalidation-expire") AndAlso CBool(LObj_PropertyBag.Item("securityvalidation-expire")) Then
            MObj_Rs.Fields("Security Validation Time-out (mins)").value = LObj_PropertyBag.Item("securityvalidation-timeout")
        Else
            ' When expiry is off, or its key is missing, this fixed number is stored in place of a
            ' timeout.
            MObj_Rs.Fields("Security Validation Time-out (mins)").value = 50001
        End If

24:     MObj_Rs.Update()
        VServer = Nothing
        GC.Collect()
        Exit Sub
' Resume Next lets the remaining properties still be written when one key read fails, and Update
' is still reached, so the row is stored with the values set so far.
L0:     MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, VServer.Url.ToString)
        Resume Next
    End Sub

    ''' <summary>
    ''' Writes one E-mail Settings row. The sender, reply-to and SMTP server come from
    ''' SPVirtualServer properties; the other three come from config property bag keys, as raw text
    ''' or as empty strings when the key is missing.
    ''' </summary>
    Private Sub CollectEMailSettings(ByVal Vserver As Microsoft.SharePoint.Administration.SPVirtualServer)
        On Error GoTo L0
1:      Dim LObj_PropertyBag As Microsoft.SharePoint.Utilities.SPPropertyBag = Vserver.Config.Properties
2:      Dim PropertyEnumerator As System.Collections.IEnumerator = LObj_PropertyBag.GetEnumerator
3:      Dim Keys As System.Collections.ICollection = LObj_PropertyBag.Keys
4:      Dim key As System.Collections.IEnumerator = CType(Keys, System.Collections.IEnumerable).GetEnumerator
6:      MObj_Rs.AddNew
7:      MObj_Rs.Fields("Virtual Server").value = Vserver.Description
        MObj_Rs.Fields("State").value = Vserver.State.ToString
        MObj_Rs.Fields("Site Url").value = Vserver.Url.ToString

8:      MObj_Rs.Fields("From Address").value = Vserver.MailFromAddress.ToString
9:      MObj_Rs.Fields("Reply to Address").value = Vserver.MailReplyToAddress
10:     MObj_Rs.Fields("Outbound SMTP Server").value = Vserver.OutboundSmtpServer.ToString

11:     If LObj_PropertyBag.ContainsKey("job-email-enabled-lists") Then
            MObj_Rs.Fields("Check for new e-mail").value = LObj_PropertyBag.Item("job-email-enabled-lists").ToString
        Else
            MObj_Rs.Fields("Check for new e-mail").value = ""
        End If
12:     If LObj_PropertyBag.ContainsKey("emailinsertspublicfolderurl") Then
            MObj_Rs.Fields("Public Folder Url").value = LObj_PropertyBag.Item("emailinsertspublicfolderurl").ToString
        Else
            MObj_Rs.Fields("Public Folder Url").value = ""
        End If
13:     If LObj_PropertyBag.ContainsKey("emailinsertsenabled") Then
            MObj_Rs.Fields("E-mail Inserts Enabled").value = LObj_PropertyBag.Item("emailinsertsenabled").ToString
        Else
            MObj_Rs.Fields("E-mail Inserts Enabled").value = ""
        End If

14:     MObj_Rs.Update()
        Vserver = Nothing
        GC.Collect()
        Exit Sub
' After a failure following AddNew, Resume Next still reaches Update, which keeps the row with the
' fields already set.
L0:     MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, Vserver.Url.ToString)
        Resume Next
    End Sub
    ''' <summary>
    ''' Builds the Managed Paths row by loading the server configuration as XML and walking fixed
    ''' child positions: the document's second child, then its second child, then that node's first
    ''' child for included paths and second child for excluded paths. Included entries equal to '/'
    ''' are skipped.
    ''' </summary>
    Private Sub CollectManagedPaths(ByVal Vserver As Microsoft.SharePoint.Administration.SPVirtualServer)
        On Error GoTo L0
        Dim i As Integer = 0
1:      Dim LObj_XmlDocument As New XmlDocument, LObj_XmlSiteMapSettingsNodeList As XmlNodeList, LObj_XmlSiteMapSettingsNode As XmlNode, LObj_XmlRegionalSettingsNode As XmlNode
        Dim LObj_IncludedListReader As XmlNode, LObj_ExcludedListReader As XmlNode
        ' Built as 'a, b, ' and trimmed of the last separator: included 'sites', '/', 'personal'
        ' become 'sites, personal'.
        Dim LStr_Lists As String
2:      MObj_Rs.AddNew
3:      MObj_Rs.Fields("Virtual Server").value = Vserver.Description
4:      MObj_Rs.Fields("State").value = Vserver.State.ToString
5:      MObj_Rs.Fields("Site Url").value = Vserver.Url.ToString
6:      LObj_XmlDocument.LoadXml(Vserver.Config.ToXmlString)
7:      LObj_XmlSiteMapSettingsNodeList = LObj_XmlDocument.ChildNodes
8:      LObj_XmlRegionalSettingsNode = LObj_XmlSiteMapSettingsNodeList.Item(1)
9:      LObj_XmlSiteMapSettingsNode = LObj_XmlRegionalSettingsNode.ChildNodes.Item(1)
10:     LStr_Lists = ""
11:     LObj_IncludedListReader = LObj_XmlSiteMapSettingsNode.ChildNodes.Item(0)
12:     For i = 0 To LObj_IncludedListReader.ChildNodes.Count - 1
13:         LObj_ExcludedListReader = LObj_IncludedListReader.ChildNodes.Item(i)
14:         If LObj_ExcludedListReader.InnerText <> "/" Then
15:             LStr_Lists &= LObj_ExcludedListReader.InnerText & ", "
16:         End If
17:     Next
18:     If LStr_Lists.EndsWith(", ") Then LStr_Lists = Mid(LStr_Lists, 1, Len(LStr_Lists) - 2)
19:     MObj_Rs.Fields("Included Path").value = LStr_Lists
20:     LStr_Lists = ""
21:     LObj_IncludedListReader = LObj_XmlSiteMapSettingsNode.ChildNodes.Item(1)

22:     For i = 0 To LObj_IncludedListReader.ChildNodes.Count - 1
23:         LObj_ExcludedListReader = LObj_IncludedListReader.ChildNodes.Item(i)
24:         LStr_Lists &= LObj_ExcludedListReader.InnerText & ", "
25:     Next
26:     If LStr_Lists.EndsWith(", ") Then LStr_Lists = Mid(LStr_Lists, 1, Len(LStr_Lists) - 2)
27:     MObj_Rs.Fields("Excluded Path").value = LStr_Lists
28:     MObj_Rs.Update()
29:     Vserver = Nothing
30:     GC.Collect()
        Exit Sub
' A configuration XML lacking one of the expected positions makes the chained Item calls fail; the
' server URL is logged and execution continues at the next statement.
L0:     MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, Vserver.Url.ToString)
        Resume Next
    End Sub

    ''' <summary>
    ''' Writes Content Database rows for every server whatever the scope: one placeholder row when
    ''' the server has no content databases or CheckVSState rejects it, and otherwise one row per
    ''' database, where status 0 shows as Ready and anything else as Offline.
    ''' </summary>
    Private Sub CollectContentDbDetails()
        On Error GoTo L0
        Dim LObj_ContentDb As Microsoft.SharePoint.Administration.SPContentDatabase, LObj_ContentDbs As Microsoft.SharePoint.Administration.SPContentDatabaseCollection
        Dim LObj_Vserver As Microsoft.SharePoint.Administration.SPVirtualServer, LInt_Count As Integer = 0, LInt_TotalItems As Integer = MObj_VServers.Count
1:      For Each LObj_Vserver In MObj_VServers
            If Not MBlnScheduleReportType Then
                ' Each server gets two progress updates: one before its rows without a percentage,
                ' and one after with the running count, e.g. 2 of 5 servers gives 40.
                processStatusUpdater.OnProcessStatusUpdate("Retrieving " & MStr_TabName & " information for '" & LObj_Vserver.Description & "'")
            Else
                SetStatus(PObj_Status, "Retrieving " & MStr_TabName & " information for '" & LObj_Vserver.Description & "'")
            End If
2:          LObj_ContentDbs = LObj_Vserver.ContentDatabases
            ' Or evaluates both sides, so CheckVSState runs, and may log, even when the database
            ' count is already 0.
            If LObj_ContentDbs.Count = 0 Or Not CheckVSState(LObj_Vserver) Then
                MObj_Rs.AddNew
                MObj_Rs.Fields("Virtual server") = LObj_Vserver.Description
                MObj_Rs.Fields("State").value = LObj_Vserver.State.ToString
                MObj_Rs.Fields("Site Url") = LObj_Vserver.Url.ToString
                MObj_Rs.Update()
            Else
3:              For Each LObj_ContentDb In LObj_ContentDbs
4:                  MObj_Rs.AddNew
5:                  MObj_Rs.Fields("Virtual server") = LObj_Vserver.Description
6:                  MObj_Rs.Fields("State").value = LObj_Vserver.State.ToString
7:                  MObj_Rs.Fields("Site Url") = LObj_Vserver.Url.ToString
8:                  MObj_Rs.Fields("Database Name") = LObj_ContentDb.Name
9:                  MObj_Rs.Fields("Database Status") = IIf(LObj_ContentDb.Status = 0, "Ready", "Offline")
10:                 MObj_Rs.Fields("Database Server") = LObj_ContentDb.Server
11:                 MObj_Rs.Fields("Current Number of Sites") = LObj_ContentDb.CurrentSiteCount.ToString
12:                 MObj_Rs.Fields("Site Level Warning") = LObj_ContentDb.WarningSiteCount.ToString
13:                 MObj_Rs.Fields("Maximum Number of Sites") = LObj_ContentDb.MaximumSiteCount.ToString
14:                 MObj_Rs.Update()
15:             Next
            End If

            If Not MBlnScheduleReportType Then
                LInt_Count = LInt_Count + 1
                processStatusUpdater.OnProcessStatusUpdate("Retrieving " & MStr_TabName & " information for '" & LObj_Vserver.Description & "'", (LInt_Count / LInt_TotalItems) * 100)
            Else
                SetStatus(PObj_Status, "Retrieving " & MStr_TabName & " information for '" & LObj_Vserver.Description & "'")
            End If
17:     Next
18:     LObj_Vserver = Nothing
19:     GC.Collect()
        Exit Sub
' Logs the URL of the server being handled when the error happened and resumes at the next
' statement.
L0:     MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, LObj_Vserver.Url.ToString)
        Resume Next
    End Sub
    ''' <summary>
    ''' Writes one Data Retrieval Settings row per server. Servers rejected by CheckVSState get a
    ''' placeholder; for the others the root web's DataRetrievalServicesSettings are read, and no
    ''' row is written when those settings are Nothing.
    ''' </summary>
    Private Sub CollectDataRetrievalSettings()
        On Error GoTo L0
        Dim LObj_Vserver As Microsoft.SharePoint.Administration.SPVirtualServer, LInt_Count As Integer = 0, LInt_TotalItems As Integer = MObj_VServers.Count
        ' LStr_Data is cleared for each server and then receives each enabled OLE DB provider
        ' followed by CRLF, e.g. providers P1 and P2 give 'P1' CRLF 'P2' CRLF, with the last break
        ' kept.
        Dim LObj_Web As Microsoft.SharePoint.SPWeb, LObj_Settings As Microsoft.SharePoint.SPDataRetrievalServicesSettings, LStr_Data As String = ""
        Dim LObj_Site As Microsoft.SharePoint.SPSite

2:      For Each LObj_Vserver In MObj_VServers
            If Not MBlnScheduleReportType Then
                processStatusUpdater.OnProcessStatusUpdate("Retrieving " & MStr_TabName & " information for '" & LObj_Vserver.Description & "'")
            Else
                SetStatus(PObj_Status, "Retrieving " & MStr_TabName & " information for '" & LObj_Vserver.Description & "'")
            End If
3:          If Not CheckVSState(LObj_Vserver) Then
4:              MObj_Rs.AddNew
5:              MObj_Rs.Fields("Virtual Server") = LObj_Vserver.Description
6:              MObj_Rs.Fields("State") = LObj_Vserver.State.ToString
7:              MObj_Rs.Fields("Site Url") = LObj_Vserver.Url.ToString
8:              MObj_Rs.Update()
9:          Else
10:             LStr_Data = ""
11:             LObj_Site = New Microsoft.SharePoint.SPSite(LObj_Vserver.Url.ToString) : LObj_Web = LObj_Site.OpenWeb
12:             LObj_Settings = LObj_Web.DataRetrievalServicesSettings
13:             If Not LObj_Settings Is Nothing Then
                    Dim intProvider As Short, saProvider() As String
14:                 saProvider = LObj_Settings.EnabledOleDbProviders
15:                 For intProvider = 0 To saProvider.Length - 1
16:                     LStr_Data &= saProvider(intProvider) & vbCrLf
17:                 Next
18:                 MObj_Rs.AddNew()
19:                 MObj_Rs.Fields("Virtual Server") = LObj_Vserver.Description
20:                 MObj_Rs.Fields("State") = LObj_Vserver.State.ToString
21:                 MObj_Rs.Fields("Site Url") = LObj_Vserver.Url.ToString
22:                 MObj_Rs.Fields("Data Retrieval Services") = LStr_Data
23:                 MObj_Rs.Fields("Limit Response Size (KB)") = LObj_Settings.MaxResponseSize.ToString
24:                 MObj_Rs.Fields("Data Source Time-out (secs)") = LObj_Settings.RequestTimeout.ToString

25:                 MObj_Rs.Fields("Services Enabled") = IIf(LObj_Settings.ServicesEnabled, "Yes", "No")
26:                 MObj_Rs.Fields("Update Support Enabled") = IIf(LObj_Settings.UpdateAllowed, "Yes", "No")
27:                 MObj_Rs.Update()
                End If
                ' Web and site are released for each server, including the path where the settings
                ' were Nothing.
                LObj_Web.Close() : LObj_Web.Dispose() : LObj_Web = Nothing
                LObj_Site.Dispose() : LObj_Site = Nothing
28:         End If
            If Not MBlnScheduleReportType Then
                LInt_Count = LInt_Count + 1
                processStatusUpdater.OnProcessStatusUpdate("Retrieving " & MStr_TabName & " information for '" & LObj_Vserver.Description & "'", (LInt_Count / LInt_TotalItems) * 100)
            Else
                SetStatus(PObj_Status, "Retrieving " & MStr_TabName & " information for '" & LObj_Vserver.Description & "'")
            End If
        Next
30:     LObj_Vserver = Nothing
31:     GC.Collect()
        Exit Sub
L0:     MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, LObj_Vserver.Url.ToString)
        Resume Next
    End Sub

    ''' <summary>
    ''' Maps a shadow-folder page URL back to its document URL: every '/SHADOW/' becomes '/', then
    ''' the text from the last '(' through the last ')' is removed, so '/lib/SHADOW/doc(2).aspx'
    ''' becomes '/lib/doc.aspx'. Replace is case-sensitive here, so '/shadow/' is left alone.
    ''' </summary>
    Private Function ShadowToDocUrl(ByVal strUrl As String) As String
        On Error GoTo L0
        ShadowToDocUrl = strUrl
        Dim strFullUrl As String
        strFullUrl = strUrl
        strFullUrl = Replace(strUrl, "/SHADOW/", "/")
        ' InStrRev returns 0 when the character is absent, so a missing parenthesis returns the
        ' first result, which is the untouched input even if it held '/SHADOW/'.
        If InStrRev(strFullUrl, "(") = 0 Or InStrRev(strFullUrl, ")") = 0 Then Exit Function
        strFullUrl = Mid(strFullUrl, 1, InStrRev(strFullUrl, "(") - 1) & Mid(strFullUrl, InStrRev(strFullUrl, ")") + 1)
        ShadowToDocUrl = strFullUrl
        Exit Function
L0:     MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Function

    ''' <summary>
    ''' Resets the reader state for one path: a new IIS log reader and dictionary, BlnProcess True,
    ''' then GetLogFiles reads the path, and the reader and dictionary are dropped afterward.
    ''' </summary>
    Private Sub CollectLogDetails(ByVal MObj_VirtualServer As Microsoft.SharePoint.Administration.SPVirtualServer, ByVal strLogFolder As String, ByVal objIIS As Object, ByVal iVirtualServerInstanceId As Integer)
        On Error GoTo L0
1:      objIISLog = New IISLog.LogScriptingClass
2:      objDict = CreateObject("Scripting.Dictionary")
3:      BlnProcess = True
4:      GetLogFiles(MObj_VirtualServer, strLogFolder, objIIS, iVirtualServerInstanceId)
5:      objIISLog = Nothing
        objDict = Nothing
        Exit Sub
L0:     MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub
    ''' <summary>
    ''' strLogFolder may name a single file or a directory: an existing file is read directly, and
    ''' otherwise every '*.Log' file in the directory is read until cancellation or until BlnProcess
    ''' turns False.
    ''' </summary>
    Private Sub GetLogFiles(ByVal MObj_VirtualServer As Microsoft.SharePoint.Administration.SPVirtualServer, ByVal strLogFolder As String, ByVal objIIS As Object, ByVal iVirtualServerInstanceId As Integer)
        On Error GoTo L0
        Dim strFile As String
1:      If System.IO.File.Exists(strLogFolder) Then
2:          ProcessFile(MObj_VirtualServer, strLogFolder, objIIS, iVirtualServerInstanceId)
3:      Else
4:          For Each strFile In System.IO.Directory.GetFiles(strLogFolder, "*.Log")
                ' Cancellation is checked before each file, and BlnProcess after it.
                If processCancelRequest Then Exit For
5:              ProcessFile(MObj_VirtualServer, strFile, objIIS, iVirtualServerInstanceId)
6:              If BlnProcess = False Then Exit For
7:          Next
        End If
        Exit Sub
L0:     MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub

    ''' <summary>
    ''' Opens one log file for the server's IIS instance under the W3SVC service, in the format
    ''' GetActiveLogFileFormat reports. The first ReadLogRecord primes the loop, and each pass hands
    ''' the current record to ProcessLine and then reads the next.
    ''' </summary>
    Private Sub ProcessFile(ByVal MObj_VirtualServer As Microsoft.SharePoint.Administration.SPVirtualServer, ByVal AStrLogFile As String, ByVal objIIS As Object, ByVal iVirtualServerInstanceId As Integer)
        On Error GoTo L0
1:      LogFileName = Mid(AStrLogFile, InStrRev(AStrLogFile, "\") + 1)
2:      objIISLog.OpenLogFile(AStrLogFile, IISLog.IOMode.ForReading, "W3SVC", iVirtualServerInstanceId, GetActiveLogFileFormat(objIIS))
3:      objIISLog.ReadLogRecord()
4:      While (objIISLog.AtEndOfLog = False) And (BlnProcess)
            ' Cancellation leaves the record loop, and the file is then closed below.
            If processCancelRequest Then Exit While
5:          ProcessLine(MObj_VirtualServer, objIISLog, objDict)
6:          objIISLog.ReadLogRecord()
7:      End While
        objIISLog.CloseLogFiles(IISLog.IOMode.ForReading)
        Exit Sub
L0:     MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub

    ''' <summary>
    ''' Turns one log record into a Page Visits row when its URI stem ends with '.aspx' and a user
    ''' name is present; other records are skipped. EndsWith is case-sensitive, so a stem ending in
    ''' '.ASPX' is not counted.
    ''' </summary>
    Private Sub ProcessLine(ByVal MObj_VirtualServer As Microsoft.SharePoint.Administration.SPVirtualServer, ByVal AObjIISLog As Object, ByVal AObjDict As Object)
        On Error GoTo L0
        If (DBNVL(objIISLog.URIStem, True).ToString.EndsWith(".aspx")) And (Not IsNothing(objIISLog.UserName)) Then
            MObj_Rs.AddNew
            MObj_Rs.Fields("Virtual Server").value = MObj_VirtualServer.Description
            MObj_Rs.Fields("State").value = MObj_VirtualServer.State.ToString
            MObj_Rs.Fields("Site URL").value = MObj_VirtualServer.Url.ToString
            ' The stem is URL-decoded, so '/sites/a/My%20Page.aspx' is stored as '/sites/a/My
            ' Page.aspx'; the hit-count grouping later groups on this decoded text.
            MObj_Rs.Fields("Page URL").value = System.Web.HttpUtility.UrlDecode(DBNVL(objIISLog.URIStem, True))
            MObj_Rs.Fields("User").value = DBNVL(objIISLog.UserName, False)
            MObj_Rs.Fields("Client IP Address").value = DBNVL(objIISLog.ClientIP.ToString, False)
            ' The log time is converted to local time before it is stored.
            MObj_Rs.Fields("Visited Date").value = DBNVL(objIISLog.DateTime.ToLocalTime, False)
            MObj_Rs.Update()
        End If
        Exit Sub
L0:     MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub


    ''' <summary>
    ''' Reads IIS logs for one virtual server: it binds the server's IIS instance through ADSI,
    ''' stops if LogType is not 1, builds the log folder from the instance's LogFileDirectory, and
    ''' passes each file there to CollectLogDetails. Every file is read, not only '*.log' ones,
    ''' because each path takes the single-file branch of GetLogFiles.
    ''' </summary>
    Private Sub CollectPageUsageInformation(ByVal MObj_VirtualServer As Microsoft.SharePoint.Administration.SPVirtualServer)
        On Error GoTo L1
1:      Dim LArrStrFiles() As String, LStrFolder, LStrFile As String, strLogFolder As String
        Dim iVirtualServerInstanceId As Long = MObj_VirtualServer.IISInstanceId
2:      Dim objIIS As Object = GetObject("IIS://LocalHost/W3SVC/" & CStr(iVirtualServerInstanceId))
3:      If objIIS.LogType <> 1 Then
4:          MObj_Global.Log_Error("Logging not enabled")
            ' When the log type check fails, the message is logged and no rows are written for
            ' this server.
            Exit Sub
5:      Else
6:          strLogFolder = System.Environment.ExpandEnvironmentVariables(GetIISLogPath(iVirtualServerInstanceId)) & "\W3SVC" & CStr(iVirtualServerInstanceId)
7:          LArrStrFiles = System.IO.Directory.GetFiles(strLogFolder)
8:          For Each LStrFile In LArrStrFiles
                If processCancelRequest Then Exit Sub
9:              LStrFolder = LStrFile
10:             CollectLogDetails(MObj_VirtualServer, LStrFolder, objIIS, iVirtualServerInstanceId)
11:         Next
        End If
        Exit Sub
L1:     MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Sub

    ''' <summary>
    ''' Reads LogFileDirectory from the instance's ADSI object; any failure is logged and gives an
    ''' empty string, which leaves the caller with a folder of just '\W3SVC' plus the id.
    ''' </summary>
    Private Function GetIISLogPath(ByVal iVirtualServerInstanceId As Long) As String
        Dim objIIS As Object
        Dim strPath As String

        Try

1:          objIIS = GetObject("IIS://" & "LocalHost" & "/W3SVC/" & iVirtualServerInstanceId)
2:          strPath = objIIS.Get("LogFileDirectory")

        Catch ex As Exception
            ' This Log_Error call passes only the exception message, a shorter form than the
            ' labelled handlers use.
            MObj_Global.Log_Error(ex.Message)
            objIIS = Nothing
            Return ""
        End Try

        objIIS = Nothing

        Return strPath

    End Function

    Private Function GetActiveLogFileFormat(ByVal objIIS As Object) As String
        On Error GoTo L0
        Dim NCSA As String = "NCSA Common Log File Format"
        Dim iis As String = "Microsoft IIS Log File Format"
        Dim ODBC As String = "ODBC Logging"
        Dim W3C As String = "W3C Extended Log File Format"
        Dim objLogging As Object
        Dim NCSA_id As Object, iis_id As Object, w3c_id As Object, ODBC_id As Object, ActiveLogModule As Object

        objLogging = GetObject("IIS://localhost/Logging/" & NCSA)
        NCSA_id = objLogging.LogModuleId

        objLogging = GetObject("IIS://localhost/Logging/" & iis)
        iis_id = objLogging.LogModuleId

        objLogging = GetObject("IIS://localhost/Logging/" & W3C)
        w3c_id = objLogging.LogModuleId

        objLogging = GetObject("IIS://localhost/Logging/" & ODBC)
        ODBC_id = objLogging.LogModuleId

        ActiveLogModule = objIIS.LogPluginClsid

        ' The first match wins, in the order NCSA, IIS, W3C, ODBC.
        If ActiveLogModule = NCSA_id Then
            GetActiveLogFileFormat = NCSA
        ElseIf ActiveLogModule = iis_id Then
            GetActiveLogFileFormat = iis
        ElseIf ActiveLogModule = w3c_id Then
            GetActiveLogFileFormat = W3C
        ElseIf ActiveLogModule = ODBC_id Then
            GetActiveLogFileFormat = ODBC
        Else
            GetActiveLogFileFormat = ""
        End If

        NCSA_id = Nothing : iis_id = Nothing : w3c_id = Nothing : ODBC_id = Nothing : ActiveLogModule = Nothing : objIIS = Nothing
        Exit Function
L0:     MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
        Resume Next
    End Function

    ''' <summary>
    ''' Writes one User Rights row from the virtualserverpermsmask property: the text is converted
    ''' with CDbl into SPRights and stored as the enum's ToString form. The '-1' case is handled
    ''' first and sets LBln_IsUserRightFormated, so the general branch does not add a second row.
    ''' </summary>
    Private Sub CollectUserRights(ByVal Vserver As Microsoft.SharePoint.Administration.SPVirtualServer)
        On Error GoTo L0
1:      Dim LObj_PropertyBag As Microsoft.SharePoint.Utilities.SPPropertyBag = Vserver.Config.Properties
2:      Dim PropertyEnumerator As System.Collections.IEnumerator = LObj_PropertyBag.GetEnumerator
3:      Dim Keys As System.Collections.ICollection = LObj_PropertyBag.Keys
4:      Dim key As System.Collections.IEnumerator = CType(Keys, System.Collections.IEnumerable).GetEnumerator
5:      Dim LBln_IsUserRightFormated As Boolean, strAdminAccountXML As String = LObj_PropertyBag.Item("virtualserverpermsmask").ToString
6:      If strAdminAccountXML.Trim = "-1" Then
7:          Dim intRights As Microsoft.SharePoint.SPRights = CDbl("-1")
8:          MObj_Rs.AddNew
9:          MObj_Rs.Fields("Virtual Server").value = Vserver.Description
10:         MObj_Rs.Fields("State").value = Vserver.State.ToString
11:         MObj_Rs.Fields("Site Url").value = Vserver.Url.ToString
12:         MObj_Rs.Fields("User Rights").Value = Trim(intRights.ToString)
13:         MObj_Rs.Update()
14:         LBln_IsUserRightFormated = True
15:     End If
16:     If Not LBln_IsUserRightFormated Then
17:         Dim intRights As Microsoft.SharePoint.SPRights = CDbl(strAdminAccountXML), strValue As String
18:         strValue = intRights.ToString
19:         MObj_Rs.AddNew
20:         MObj_Rs.Fields("Virtual Server").value = Vserver.Description
21:         MObj_Rs.Fields("State").value = Vserver.State.ToString
22:         MObj_Rs.Fields("Site Url").value = Vserver.Url.ToString
23:         MObj_Rs.Fields("User Rights").Value = Trim(strValue)
24:         MObj_Rs.Update()
25:     End If
26:     Vserver = Nothing
27:     GC.Collect()
        Exit Sub
L0:     MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, Vserver.Url.ToString)
        Resume Next
    End Sub

    ''' <summary>
    ''' Counts a web and all its descendants into intCount, depth first; webs whose WebTemplate is
    ''' 'SPSBWEB' are not counted, but their children still are. Each child web is disposed after
    ''' its subtree is counted; the starting web is left to the caller.
    ''' </summary>
    Private Sub SubWebs(ByVal _SPWeb As Microsoft.SharePoint.SPWeb, ByRef intCount As Integer)
        On Error GoTo L0
        Dim LSpWeb As Microsoft.SharePoint.SPWeb
1:      If _SPWeb.WebTemplate <> "SPSBWEB" Then intCount += 1
2:      For Each LSpWeb In _SPWeb.Webs
3:          If Not LSpWeb Is Nothing Then SubWebs(LSpWeb, intCount) : LSpWeb.Dispose()
4:      Next
        GC.Collect()
        Exit Sub
' With no Resume here, an error is logged and ends only this level of the recursion, and the count
' keeps what was added so far.
L0:     MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
    End Sub

    ''' <summary>
    ''' Returns True only for Started servers. Any other server's URL is compared case-insensitively
    ''' with GCln_InvalidVS: a match returns False at once, otherwise the URL is added and the state
    ''' is logged before Exit Function, so each such server is logged once.
    ''' </summary>
    Public Function CheckVSState(ByVal AObj_Vs As Microsoft.SharePoint.Administration.SPVirtualServer)
        If AObj_Vs.State <> Microsoft.SharePoint.Administration.SPVirtualServerState.Started Then
            Dim LStr_Vs As String
            If (Not GCln_InvalidVS Is Nothing) Then
                For Each LStr_Vs In GCln_InvalidVS
                    If UCase(LStr_Vs) = UCase(AObj_Vs.Url.ToString) Then
                        Return False
                    End If
                Next
            End If
            GCln_InvalidVS.Add(AObj_Vs.Url.ToString, Nothing)
            ' Log_Error receives empty strings for the position and number, and the message
            ' carries the description, the bracketed URL and the state text.
            MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, "", "", AObj_Vs.Description & " [" & AObj_Vs.Url.ToString & "] - State: " & AObj_Vs.State.ToString, "")
            Exit Function
        End If
        Return True
    End Function

    ''' <summary>
    ''' Tests whether the server's root site, its root web and their DataRetrievalServicesSettings
    ''' can be opened: True when all steps succeed, and False after any error, with whatever was
    ''' opened disposed in the handler.
    ''' </summary>
    Public Function HaveDataRetPerm(ByVal Vserver As Microsoft.SharePoint.Administration.SPVirtualServer) As Boolean
        On Error GoTo L0
        Dim objWeb As Microsoft.SharePoint.SPWeb
        Dim objSettings As Microsoft.SharePoint.SPDataRetrievalServicesSettings
        Dim objSite As Microsoft.SharePoint.SPSite
        objSite = New Microsoft.SharePoint.SPSite(Vserver.Url.ToString)
        objWeb = objSite.OpenWeb
        objSettings = objWeb.DataRetrievalServicesSettings
        ' The web is closed and the site disposed before returning.
        objWeb.Close()
        objWeb = Nothing
        objSite.Dispose()
        objSite = Nothing
        Return True
' On an error, site and web may still be Nothing if the failure came early, so each is checked
' before Dispose.
L0:     If Not objWeb Is Nothing Then objWeb.Dispose()
        objWeb = Nothing
        If Not objSite Is Nothing Then objSite.Dispose()
        objSite = Nothing
        Return False
    End Function
End Class
