#Region "*** Option Statement ***"
Option Strict Off
Option Explicit On
#End Region

#Region " .... Imports Namespaces ...."
Imports System.resources
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports ARKSPExporter
Imports Microsoft.SharePoint
Imports System.Web
Imports Microsoft.SharePoint.Utilities
Imports Microsoft.SharePoint.WebControls
#End Region

Partial Public Class frmlistdetails
    Inherits System.Windows.Forms.Form
#Region " .... Declare Variables ...."
    Public MStrStdRepName As String
    Public MStrRepName As String
    Public MStrListInternalName As String
    Public MStrListName As String
    ''' <summary>
    ''' Dim at class level makes this field Private, unlike the Public report fields around it.
    ''' </summary>
    Dim MStrUrl As String
    Dim MBDataCollection As Boolean = False
    Public blnFiltered As Boolean
    Public blnCanFilter As Boolean
    Public blnError As Boolean = False
    'table index  type
    Public MIType As Integer

    'table index  of a doc lib
    Public MStrTable As String

    'to differntiate between an Area and a List
    Public MBlnIsArea As Boolean

    ' '''''''''''''''''''''''
    ' table index bIsCustomType - indicates whether its custom or a standard report
    '''''''''''''''''''''''''
    Public MBIsCustom As Boolean

    Public StrQuery As String
    Public Path As String = ""

    'Added for the newly added function for the sub webs
    Public M_Web As SPWeb
    Public List As SPList

    Dim blnRefresh As Boolean = True
    'Must to make Grouping
    Public MStrGrpText As String = ""

    ''' <summary>
    ''' Declared without a type, so under Option Strict Off this is an Object and any member
    ''' access on it is late-bound, checked only at run time.
    ''' </summary>
    Private strFileUrlArr
    Private intTopListItems As Integer = 10 'Default value for list items in top choice
    Private intStaleList As Integer = 30 'default value for  stale list
    Private intItems As Integer = 7 'Default value for Items

    ''' <summary>
    ''' Stays Nothing until it is sized with ReDim, so reading it before then throws.
    ''' </summary>
    Private FileTypeinfo() As FileTypeStructure
#End Region

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are released only on an explicit Dispose; when called from the finalizer,
        ' other managed objects may already be finalized and must not be touched.
        If disposing Then
            ' components stays Nothing when the designer has added no components to the form.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' Always runs, whatever the disposing flag, so the base form can release its window
        ' handle and controls.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage

    Public WithEvents PortalTab As System.Windows.Forms.TabControl

    Friend WithEvents PanelInput As System.Windows.Forms.Panel
    Public WithEvents cmbGrpBy As System.Windows.Forms.ComboBox
    Friend WithEvents lblGroupBy As System.Windows.Forms.Label
    Friend WithEvents txtScope As System.Windows.Forms.TextBox
    Friend WithEvents lblScope As System.Windows.Forms.Label
    Public WithEvents txtURL As System.Windows.Forms.TextBox
    Friend WithEvents txtReportName As System.Windows.Forms.TextBox
    Friend WithEvents lblReportName As System.Windows.Forms.Label
    Friend WithEvents lblURL As System.Windows.Forms.Label
    ''' <summary>
    ''' An ActiveX grid hosted through an interop wrapper, so it needs the registered VSFlexGrid
    ''' control on the machine running the form.
    ''' </summary>
    Public WithEvents VSFlexGrd As AxVSFlex7U.AxVSFlexGrid
    Friend WithEvents cmdGo As System.Windows.Forms.Button
    Friend WithEvents txtNumrec As System.Windows.Forms.TextBox
    Friend WithEvents lblRecords As System.Windows.Forms.Label
    Friend WithEvents lblTop As System.Windows.Forms.Label
    Friend WithEvents pnlTopItems As System.Windows.Forms.Panel
    Friend WithEvents pnlStale As System.Windows.Forms.Panel
    Friend WithEvents btnGo As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents txttop As System.Windows.Forms.TextBox
    Friend WithEvents lblStaleList As System.Windows.Forms.Label
    Friend WithEvents cmbopr As System.Windows.Forms.ComboBox
    Friend WithEvents pnlItems As System.Windows.Forms.Panel
    Friend WithEvents cmdGoItems As System.Windows.Forms.Button
    Friend WithEvents lblDays As System.Windows.Forms.Label
    Public WithEvents txtItems As System.Windows.Forms.TextBox
    Friend WithEvents lblItems As System.Windows.Forms.Label
#End Region

End Class
