' Declares the state and controls of a Windows form made of panels, grids, a tree view and Next,
' Back and Cancel buttons, and handles its construction and disposal. The constructor may record
' the new form in a shared static slot as the default instance. Each later construction checks
' that slot before claiming it. Control setup runs only after that check. Dispose frees the
' component container before the base form is disposed.
#Region " Imports "

Imports System.Windows.Forms.Control
Imports System.Data.SqlClient
Imports Microsoft.SharePoint
Imports Pelvera.SharePoint.Administration

#End Region

Partial Public Class frmTask
    Inherits System.Windows.Forms.Form

#Region "Variable Declaration"

    Friend GStrMode As String
    Friend MBGridInitialize As Boolean
    Private MStrApplicationName, MStrUserName, MStrAccount As String
    Private MBlnVirtualServerSelected As Boolean
    Private MBlnSiteSelected As Boolean
    Private MBlnListSelected As Boolean
    Private MBlnClose As Boolean = True
    Private MBlnExportPnl As Boolean = False
    Private MBlnCriteriaPnl As Boolean = False
    Private MBlnUserChanged As Boolean = False
    Private MBlnParameterNameChanged As Boolean = False
    Public MStrTaskName As String
    Public MBlnIsReportChanged As Boolean = False    
    Public MBlnIsCriteriaSet As Boolean = False
    Public MBlnErrorTask As Boolean = False
    Public MICurrentStep As Integer
    Private PObj_PB As Object = Nothing
    Private MPrevStep As Integer
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Shared default instance, filled by the first qualifying constructor call and never replaced
    ''' by later ones while it is set.
    ''' </summary>
    Private Shared m_vb6FormDefInstance As frmTask
    ''' <summary>
    ''' When True, the next constructor call claims the default slot without the entry-point test.
    ''' </summary>
    Private Shared m_InitializingDefInstance As Boolean

#End Region
#Region "Form Objects Definition"

    Friend WithEvents lblStep As System.Windows.Forms.Label
    Friend WithEvents FrmScheduleInfo As Microsoft.VisualBasic.Compatibility.VB6.GroupBoxArray
    Friend WithEvents PnlDescription As System.Windows.Forms.Panel
    Friend WithEvents GrpSep1 As System.Windows.Forms.GroupBox
    Friend WithEvents LstSite As System.Windows.Forms.ListBox
    Friend WithEvents LstList As System.Windows.Forms.ListBox
    Public WithEvents PnlListSelection As System.Windows.Forms.Panel
    Public WithEvents pnlSiteAreaSelection As System.Windows.Forms.Panel
    Public WithEvents grdSiteUrl As AxVSFlex7U.AxVSFlexGrid
    Friend WithEvents tlpCriteria As System.Windows.Forms.ToolTip
    Friend WithEvents PnlReportSelection As System.Windows.Forms.Panel
    Friend WithEvents Tv_ReportSelection As System.Windows.Forms.TreeView
    Friend WithEvents PanPictBack As System.Windows.Forms.Panel
    Friend WithEvents pnlSummary As System.Windows.Forms.Panel
    Friend WithEvents PnlReportCriteria As System.Windows.Forms.Panel
    Friend WithEvents PictSchedule As System.Windows.Forms.PictureBox
    Public WithEvents grdTempExport As AxVSFlex7U.AxVSFlexGrid
    Public WithEvents GrdExport As AxVSFlex7U.AxVSFlexGrid
    Friend WithEvents PnlButton As System.Windows.Forms.Panel
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents cmdNext As System.Windows.Forms.Button
    Friend WithEvents cmdBack As System.Windows.Forms.Button
    Public WithEvents grdCriteria As AxVSFlex7U.AxVSFlexGrid
    Friend WithEvents PnlExportOptions As System.Windows.Forms.Panel
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
#End Region

#Region "Constructor and Dispose"

    Public Sub New()
        MyBase.New()
        If m_vb6FormDefInstance Is Nothing Then
            ' A construction made while this flag is set is taken to be the default instance
            ' itself, so it claims the slot directly.
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                ' EntryPoint is Nothing when the executing assembly has no entry point, so reading
                ' DeclaringType throws; the empty Catch then leaves the slot unset.
                Try
                    ' Claims the slot only when this form class declares the assembly's entry
                    ' point.
                    If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
                        m_vb6FormDefInstance = Me
                    End If
                Catch
                End Try
            End If
        End If
        InitializeComponent()
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Managed components are released only on an explicit Dispose call, not on the finalizer
        ' path where Disposing is False. The base Dispose runs in both cases.
        If Disposing AndAlso Not components Is Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub

#End Region

End Class
