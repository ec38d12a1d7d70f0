' Collects Single Sign-on details for one report tab and writes them as rows into a database
' table, using the shared global object for connections, queries and error logging. The caller
' constructs it with a schedule flag, calls SetTabName, then calls GetDetails. Interactive runs go
' through a cancellable progress updater whose start event triggers the collection, while
' scheduled runs collect directly and report through PObj_Status. CollectSSOInformation opens a
' connection and recordset and picks a reader by tab name; the reader appends rows to that shared
' recordset, and then both are closed. A cancel request sets a flag that the readers check between
' rows.
Option Explicit On
Imports Microsoft.SharePoint
Imports Pelvera.SharePoint.Browsing

Public Class SSO

   ''' <summary>
   ''' Set by the cancel handler and read by both readers before each row, so a cancel stops work
   ''' between rows rather than in the middle of one.
   ''' </summary>
   Private processCancelRequest As Boolean
   ''' <summary>
   ''' Declared WithEvents so its ProcessStart and ProcessCancel events reach the handlers below; it
   ''' is used only on interactive, non-scheduled runs.
   ''' </summary>
   Private WithEvents processStatusUpdater As New Pelvera.SharePoint.Browsing.SPProcessStatusUpdater(True)

   ''' <summary>
   ''' Passed as the source name to every Log_Error call in this class.
   ''' </summary>
   Const Name As String = "Support.clsSSO"
   ''' <summary>
   ''' Report key passed to clsInfo.GetTableName to resolve the target table for a tab.
   ''' </summary>
   Private Const MCStr_RepName As String = "SSO"
   Private MObj_Global As JalreNo.clsGlobal

   Private MStr_TabName As String
   Private MStr_DBPath As String
   Private MBlnScheduleReportType As Boolean
   Private MStr_TableName As String
   ''' <summary>
   ''' Connection and recordset are held in fields so the readers can append to the recordset that
   ''' CollectSSOInformation opened and later closes.
   ''' </summary>
   Private MObj_Cn As Object
   Private MObj_Rs As Object
   ''' <summary>
   ''' Starts as Nothing; the caller assigns it, and it is passed to SetStatus only on scheduled
   ''' runs.
   ''' </summary>
   Public PObj_Status As Object

   ''' <summary>
   ''' True for a scheduled run, which reports through PObj_Status; False for an interactive run,
   ''' which uses the progress updater.
   ''' </summary>
   Friend Sub New(ByVal ABlnScheduleReportType As Boolean, ByRef AObj_Global As JalreNo.clsGlobal, _
                  ByVal AStr_DBPath As String)
      MObj_Global = AObj_Global
      MStr_DBPath = AStr_DBPath
      MBlnScheduleReportType = ABlnScheduleReportType
      PObj_Status = Nothing
   End Sub

   ''' <summary>
   ''' Must be called before GetDetails, because the tab name selects the reader and the resolved
   ''' table name is used in every query.
   ''' </summary>
   Public Sub SetTabName(ByVal AStr_TabName As String)
      MStr_TabName = AStr_TabName
      MStr_TableName = clsInfo.GetTableName(MCStr_RepName, AStr_TabName, False)
   End Sub

   Public Sub GetDetails()

      ' Interactive runs depend on the updater raising ProcessStart, which the handler below turns
      ' into the actual collection.
      If Not MBlnScheduleReportType Then
         processStatusUpdater.CanCancel = True
         processStatusUpdater.StartProcess(Nothing, "", Nothing)
      Else
         CollectSSOInformation()
      End If

   End Sub

   Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As Pelvera.SharePoint.Browsing.ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
      Call CollectSSOInformation()
   End Sub
   ''' <summary>
   ''' Scheduled runs skip all work if the table already has rows. Interactive runs first clear all
   ''' tables, so each interactive run rebuilds the data.
   ''' </summary>
   Private Sub CollectSSOInformation()

      On Error GoTo Err_Handler

      If Not MBlnScheduleReportType Then
         processStatusUpdater.OnProcessStatusUpdate("Collecting details...")
      Else
         SetStatus(PObj_Status, "Collecting details")
      End If

      If Not MBlnScheduleReportType Then
         clsInfo.ClearAllTables(MObj_Global, MStr_DBPath)
      Else
         ' Returning early here leaves the existing rows in place and does not open a connection.
         If MObj_Global.HasData("Select * From " & MStr_TableName, MStr_DBPath) Then
            Exit Sub
         End If
      End If


2:    MObj_Cn = MObj_Global.OpenConnection(MStr_DBPath)
      If MObj_Cn Is Nothing Then Exit Sub

3:    MObj_Rs = MObj_Global.OpenQuery("Select * from " & MStr_TableName, MObj_Cn)
      ' A failed open is treated as "nothing to do": the connection is closed and the method
      ' returns without logging.
      If MObj_Rs Is Nothing Then
         MObj_Cn.Close()
         MObj_Cn = Nothing
         Exit Sub
      End If

      ' A recordset that is not in the open state (1) cannot accept AddNew, so both objects are
      ' released and the method returns.
      If MObj_Rs.State <> 1 Then
         MObj_Rs = Nothing
         MObj_Cn.Close()
         MObj_Cn = Nothing
         Exit Sub
      End If

      If Not MBlnScheduleReportType Then
         processStatusUpdater.OnProcessStatusUpdate("Retrieving " & MStr_TabName & "...")
      Else
         SetStatus(PObj_Status, "Retrieving " & MStr_TabName)
      End If
      ' A tab name that matches neither case writes no rows, but the recordset and connection are
      ' still closed as normal.
      Select Case MStr_TabName
         Case "Single Sign-on Application Definitions"
100:        Call GetApplicationDefinitions()
         Case "Single Sign-on Server Settings"
200:        Call GetServerSettings()
      End Select

4:    MObj_Rs.Close()
5:    MObj_Rs = Nothing
6:    MObj_Cn.Close()
7:    MObj_Cn = Nothing

      System.GC.Collect()

      Exit Sub
' Logs the failure and then releases whichever objects were opened. Nothing is rethrown, so the
' caller cannot tell from this call whether collection failed.
Err_Handler:
      MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, "")
      If Not (MObj_Cn Is Nothing) Then
         MObj_Cn.Close()
         MObj_Cn = Nothing
      End If
      If Not (MObj_Rs Is Nothing) Then
         MObj_Rs.Close()
         MObj_Rs = Nothing
      End If

   End Sub

   ''' <summary>
   ''' Sets the flag the readers poll and disables further cancel requests. Work already under way
   ''' continues until the next flag check.
   ''' </summary>
   Private Sub processStatusUpdater_ProcessCancel(ByVal sender As Object, ByVal e As ProcessCancelEventArgs) Handles processStatusUpdater.ProcessCancel
      processCancelRequest = True
      processStatusUpdater.CanCancel = False
      e.Cancel = False
   End Sub
   ''' <summary>
   ''' Walks the collection twice: first only to count applications for the progress percentage,
   ''' then to write one row per application. Each row holds the SSO server, the names, the account
   ''' type, the contact, and one Field/Mask Field column pair per application field.
   ''' </summary>
   Private Sub GetApplicationDefinitions()

      On Error GoTo Err_Handler

1:    Dim lobjSSOManager As New Microsoft.SharePoint.Portal.Topology.TopologyManager
      Dim lobjAppCollection As Microsoft.SharePoint.Portal.SingleSignon.Application.ApplicationCollection

      Dim lintAppCount As Integer
      Dim lintTotal As Integer
      Dim lintCount As Integer
      Dim lintAppInd As Integer
      Dim lobjApplication As Microsoft.SharePoint.Portal.SingleSignon.Application.ApplicationInfo
      Dim lobjField As Microsoft.SharePoint.Portal.SingleSignon.Application.ApplicationField
      Dim lcolFields As Microsoft.SharePoint.Portal.SingleSignon.Application.ApplicationFieldCollection

2:    lobjAppCollection = New Microsoft.SharePoint.Portal.SingleSignon.Application.ApplicationCollection
      ' Returning here writes no rows and sends no progress.
      If lobjAppCollection Is Nothing Then Exit Sub

3:    For Each lobjApplication In lobjAppCollection
4:       lintAppCount = lintAppCount + 1
5:    Next


      lintCount = 0
      lintTotal = lintAppCount
7:    For Each lobjApplication In lobjAppCollection
         ' Rows already written are kept when a cancel stops the loop.
         If processCancelRequest Then Exit For
8:       MObj_Rs.AddNew()
9:       MObj_Rs.Fields("Server").Value = lobjSSOManager.GlobalProperties.SSODatabaseConnectionString.Server
10:      MObj_Rs.Fields("Display Name").Value = lobjApplication.ApplicationFriendlyName
11:      MObj_Rs.Fields("Application Name").Value = lobjApplication.ApplicationName
12:      MObj_Rs.Fields("Account Type").Value = IIf(lobjApplication.Type = 1, "Group", "Individual Account")
13:      MObj_Rs.Fields("Contact E-mail").Value = lobjApplication.ContactName

15:      lcolFields = New Microsoft.SharePoint.Portal.SingleSignon.Application.ApplicationFieldCollection(lobjApplication.ApplicationName)

16:      lintAppInd = 1
17:      For Each lobjField In lcolFields
18:         MObj_Rs.Fields("Field" & lintAppInd.ToString()).Value = lobjField.Field
19:         MObj_Rs.Fields("Mask Field" & lintAppInd.ToString()).Value = IIf(lobjField.Mask, "Yes", "No")
20:         lintAppInd = lintAppInd + 1
21:      Next

22:      lcolFields = Nothing
23:      MObj_Rs.Update()

         ' lintTotal is never zero inside this loop, because the loop only runs when the first
         ' pass counted an application. With 3 applications, the second row reports 2 / 3 * 100,
         ' about 66.7 percent.
         If Not MBlnScheduleReportType Then
            lintCount = lintCount + 1
            processStatusUpdater.OnProcessStatusUpdate("Retrieving " & MStr_TabName & "...", lintCount / lintTotal * 100)
         Else
            SetStatus(PObj_Status, "Retrieving " & MStr_TabName)
         End If
25:   Next

26:   lobjAppCollection = Nothing
27:   lobjSSOManager = Nothing
      System.GC.Collect()

      Exit Sub
Err_Handler:
      ' Error 3265 resumes silently without logging. Any other error is logged with the SSO server
      ' name, and execution also resumes at the next statement, so the loop continues.
      If Err.Number = 3265 Then Resume Next

      MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, GetSSOServerName(lobjSSOManager))
      Resume Next

   End Sub

   ''' <summary>
   ''' Used only inside error handlers. Because of On Error Resume Next, it returns an empty string
   ''' if the manager or any property along the chain cannot be read.
   ''' </summary>
   Private Function GetSSOServerName(ByVal AObj_Manager As Microsoft.SharePoint.Portal.Topology.TopologyManager) As String
      On Error Resume Next
      GetSSOServerName = ""
      GetSSOServerName = AObj_Manager.GlobalProperties.SSODatabaseConnectionString.Server
   End Function

   ''' <summary>
   ''' Writes eight fixed Properties/Values rows, checking the cancel flag before each one and
   ''' reporting progress after each one. lintTotal must equal the number of rows; after the third
   ''' row the progress is 3 / 8 * 100 = 37.5 percent.
   ''' </summary>
   Private Sub GetServerSettings()

      On Error GoTo Err_Handler
1:    Dim lobjSSOManager As New Microsoft.SharePoint.Portal.Topology.TopologyManager
2:    Dim lintCount As Integer = 0
      Dim lintTotal As Integer = 8

      ' An early exit keeps the rows written so far and skips the final release of the topology
      ' manager.
      If processCancelRequest Then Exit Sub
      'SSO DB Server
5:    MObj_Rs.AddNew()
6:    MObj_Rs.Fields("Properties").Value = "Server"
7:    MObj_Rs.Fields("Values").Value = lobjSSOManager.GlobalProperties.SSODatabaseConnectionString.Server

8:    MObj_Rs.Update()
      If Not MBlnScheduleReportType Then
         lintCount = lintCount + 1
         processStatusUpdater.OnProcessStatusUpdate("Retrieving " & MStr_TabName & "...", lintCount / lintTotal * 100)
      Else
         SetStatus(PObj_Status, "Retrieving " & MStr_TabName)
      End If
      ' Every block below repeats the same pattern: check for cancel, add one row, then report
      ' progress.
      If processCancelRequest Then Exit Sub
      'SSO DB Name
10:   MObj_Rs.AddNew()
11:   MObj_Rs.Fields("Properties").Value = "Database Name"
12:   MObj_Rs.Fields("Values").Value = lobjSSOManager.GlobalProperties.SSODatabaseConnectionString.Database
13:   MObj_Rs.Update()
      If Not MBlnScheduleReportType Then
         lintCount = lintCount + 1
         processStatusUpdater.OnProcessStatusUpdate("Retrieving " & MStr_TabName & "...", lintCount / lintTotal * 100)
      Else
         SetStatus(PObj_Status, "Retrieving " & MStr_TabName)
      End If

      If processCancelRequest Then Exit Sub
      'Ticket timeout
15:   MObj_Rs.AddNew()
16:   MObj_Rs.Fields("Properties").Value = "Ticket Time out (in min)"
17:   MObj_Rs.Fields("Values").Value = Microsoft.SharePoint.Portal.SingleSignon.Configuration.TicketTimeoutMin.ToString()
18:   MObj_Rs.Update()

      If Not MBlnScheduleReportType Then
         lintCount = lintCount + 1
         processStatusUpdater.OnProcessStatusUpdate("Retrieving " & MStr_TabName & "...", lintCount / lintTotal * 100)
      Else
         SetStatus(PObj_Status, "Retrieving " & MStr_TabName)
      End If
      If processCancelRequest Then Exit Sub
      'Audit Log
20:   MObj_Rs.AddNew()
21:   MObj_Rs.Fields("Properties").Value = "Delete Audit Log Records Older Than (in days)"
22:   MObj_Rs.Fields("Values").Value = Microsoft.SharePoint.Portal.SingleSignon.Configuration.PurgeAuditDays.ToString()
23:   MObj_Rs.Update()

      If Not MBlnScheduleReportType Then
         lintCount = lintCount + 1
         processStatusUpdater.OnProcessStatusUpdate("Retrieving " & MStr_TabName & "...", lintCount / lintTotal * 100)
      Else
         SetStatus(PObj_Status, "Retrieving " & MStr_TabName)
      End If
      If processCancelRequest Then Exit Sub
      'Sql Server
25:   MObj_Rs.AddNew()
26:   MObj_Rs.Fields("Properties").Value = "SQL Server"
27:   MObj_Rs.Fields("Values").Value = Microsoft.SharePoint.Portal.SingleSignon.Configuration.SQLServer
28:   MObj_Rs.Update()

      If Not MBlnScheduleReportType Then
         lintCount = lintCount + 1
         processStatusUpdater.OnProcessStatusUpdate("Retrieving " & MStr_TabName & "...", lintCount / lintTotal * 100)
      Else
         SetStatus(PObj_Status, "Retrieving " & MStr_TabName)
      End If
      If processCancelRequest Then Exit Sub
      'Secret Server
30:   MObj_Rs.AddNew()
31:   MObj_Rs.Fields("Properties").Value = "Secret Server"
32:   MObj_Rs.Fields("Values").Value = Microsoft.SharePoint.Portal.SingleSignon.Configuration.SecretServer
33:   MObj_Rs.Update()

      If Not MBlnScheduleReportType Then
         lintCount = lintCount + 1
         processStatusUpdater.OnProcessStatusUpdate("Retrieving " & MStr_TabName & "...", lintCount / lintTotal * 100)
      Else
         SetStatus(PObj_Status, "Retrieving " & MStr_TabName)
      End If
      If processCancelRequest Then Exit Sub
      'Restricted
35:   MObj_Rs.AddNew()
36:   MObj_Rs.Fields("Properties").Value = "Single Sign-On - Account Name"
37:   MObj_Rs.Fields("Values").Value = Microsoft.SharePoint.Portal.SingleSignon.Configuration.AdminGroup
38:   MObj_Rs.Update()

      If Not MBlnScheduleReportType Then
         lintCount = lintCount + 1
         processStatusUpdater.OnProcessStatusUpdate("Retrieving " & MStr_TabName & "...", lintCount / lintTotal * 100)
      Else
         SetStatus(PObj_Status, "Retrieving " & MStr_TabName)
      End If
      If processCancelRequest Then Exit Sub
      'Applications
40:   MObj_Rs.AddNew()
41:   MObj_Rs.Fields("Properties").Value = "Enterprise Application Definition - Account Name"
42:   MObj_Rs.Fields("Values").Value = Microsoft.SharePoint.Portal.SingleSignon.Configuration.ApplicationManagerGroup
43:   MObj_Rs.Update()

      If Not MBlnScheduleReportType Then
         lintCount = lintCount + 1
         processStatusUpdater.OnProcessStatusUpdate("Retrieving " & MStr_TabName & "...", lintCount / lintTotal * 100)
      Else
         SetStatus(PObj_Status, "Retrieving " & MStr_TabName)
      End If

45:   lobjSSOManager = Nothing
      System.GC.Collect()

      Exit Sub
' Every error is logged and execution resumes at the next statement, so one unreadable setting
' does not stop the remaining rows from being written.
Err_Handler:
      MObj_Global.Log_Error(Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, GetSSOServerName(lobjSSOManager))
      Resume Next

   End Sub

End Class
