Option Strict Off
Option Explicit On 
Imports System.Drawing.Printing
Imports System.Data.SqlClient
Partial Public Class frmSchedule
	Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

	''' <summary>
	''' Controls exist only after InitializeComponent, so setup touching them must follow that call.
	''' </summary>
	Public Sub New()
		' The base Form constructor runs before InitializeComponent, so the form's own setup is
		' done before the child controls are built and docked.
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

	End Sub

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		' Components are released only on an explicit Dispose, not from the finalizer;
		' MyBase.Dispose runs either way.
		If disposing Then
			' InitializeComponent as shown never assigns components, so it stays Nothing and this
			' check is what keeps Dispose from throwing.
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		' The base call comes last so the container's components are released before the form
		' itself.
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	Friend WithEvents Lbl_Start As System.Windows.Forms.Label
	Friend WithEvents Lbl_Status As System.Windows.Forms.Label
	Friend WithEvents Label1 As System.Windows.Forms.Label
	''' <summary>
	''' Step is 1, so each PerformStep call advances the bar by a single unit of its Maximum.
	''' </summary>
	Friend WithEvents GProgress As System.Windows.Forms.ProgressBar

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSchedule))
        Me.GProgress = New System.Windows.Forms.ProgressBar
        Me.Lbl_Status = New System.Windows.Forms.Label
        Me.Lbl_Start = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Pan_Status = New System.Windows.Forms.Panel
        Me.Pan_Tab = New System.Windows.Forms.Panel
        Me.Lbl_Tab = New System.Windows.Forms.Label
        Me.Lbl_TabCaption = New System.Windows.Forms.Label
        Me.Pan_Report = New System.Windows.Forms.Panel
        Me.Lbl_Report = New System.Windows.Forms.Label
        Me.Lbl_RepCaption = New System.Windows.Forms.Label
        Me.vsFlexgrd = New AxVSFlex7U.AxVSFlexGrid
        Me.Pan_Status.SuspendLayout()
        Me.Pan_Tab.SuspendLayout()
        Me.Pan_Report.SuspendLayout()
        CType(Me.vsFlexgrd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GProgress
        '
        Me.GProgress.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GProgress.Location = New System.Drawing.Point(2, 129)
        Me.GProgress.Name = "GProgress"
        Me.GProgress.Size = New System.Drawing.Size(482, 16)
        Me.GProgress.Step = 1
        Me.GProgress.TabIndex = 3
        '
        'Lbl_Status
        '
        Me.Lbl_Status.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Lbl_Status.Location = New System.Drawing.Point(5, 46)
        Me.Lbl_Status.Name = "Lbl_Status"
        Me.Lbl_Status.Size = New System.Drawing.Size(468, 37)
        Me.Lbl_Status.TabIndex = 2
        Me.Lbl_Status.Text = "Preparing for execution"
        '
        'Lbl_Start
        '
        Me.Lbl_Start.Dock = System.Windows.Forms.DockStyle.Top
        Me.Lbl_Start.Location = New System.Drawing.Point(2, 2)
        Me.Lbl_Start.Name = "Lbl_Start"
        Me.Lbl_Start.Size = New System.Drawing.Size(482, 16)
        Me.Lbl_Start.TabIndex = 0
        Me.Lbl_Start.Text = "Start Time: "
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Label1.Location = New System.Drawing.Point(2, 110)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(482, 19)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Overall progress:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Pan_Status
        '
        Me.Pan_Status.BackColor = System.Drawing.SystemColors.Control
        Me.Pan_Status.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Pan_Status.Controls.Add(Me.Lbl_Status)
        Me.Pan_Status.Controls.Add(Me.Pan_Tab)
        Me.Pan_Status.Controls.Add(Me.Pan_Report)
        Me.Pan_Status.Controls.Add(Me.vsFlexgrd)
        Me.Pan_Status.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Pan_Status.DockPadding.All = 5
        Me.Pan_Status.Location = New System.Drawing.Point(2, 18)
        Me.Pan_Status.Name = "Pan_Status"
        Me.Pan_Status.Size = New System.Drawing.Size(482, 92)
        Me.Pan_Status.TabIndex = 1
        '
        'Pan_Tab
        '
        Me.Pan_Tab.Controls.Add(Me.Lbl_Tab)
        Me.Pan_Tab.Controls.Add(Me.Lbl_TabCaption)
        Me.Pan_Tab.Dock = System.Windows.Forms.DockStyle.Top
        Me.Pan_Tab.Location = New System.Drawing.Point(5, 26)
        Me.Pan_Tab.Name = "Pan_Tab"
        Me.Pan_Tab.Size = New System.Drawing.Size(468, 20)
        Me.Pan_Tab.TabIndex = 1
        Me.Pan_Tab.Visible = False
        '
        'Lbl_Tab
        '
        Me.Lbl_Tab.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Lbl_Tab.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_Tab.Location = New System.Drawing.Point(80, 0)
        Me.Lbl_Tab.Name = "Lbl_Tab"
        Me.Lbl_Tab.Size = New System.Drawing.Size(388, 20)
        Me.Lbl_Tab.TabIndex = 1
        '
        'Lbl_TabCaption
        '
        Me.Lbl_TabCaption.Dock = System.Windows.Forms.DockStyle.Left
        Me.Lbl_TabCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_TabCaption.Location = New System.Drawing.Point(0, 0)
        Me.Lbl_TabCaption.Name = "Lbl_TabCaption"
        Me.Lbl_TabCaption.Size = New System.Drawing.Size(80, 20)
        Me.Lbl_TabCaption.TabIndex = 0
        Me.Lbl_TabCaption.Text = "Report Name: "
        '
        'Pan_Report
        '
        Me.Pan_Report.Controls.Add(Me.Lbl_Report)
        Me.Pan_Report.Controls.Add(Me.Lbl_RepCaption)
        Me.Pan_Report.Dock = System.Windows.Forms.DockStyle.Top
        Me.Pan_Report.Location = New System.Drawing.Point(5, 5)
        Me.Pan_Report.Name = "Pan_Report"
        Me.Pan_Report.Size = New System.Drawing.Size(468, 21)
        Me.Pan_Report.TabIndex = 0
        Me.Pan_Report.Visible = False
        '
        'Lbl_Report
        '
        Me.Lbl_Report.Dock = System.Windows.Forms.DockStyle.Right
        Me.Lbl_Report.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_Report.Location = New System.Drawing.Point(96, 0)
        Me.Lbl_Report.Name = "Lbl_Report"
        Me.Lbl_Report.Size = New System.Drawing.Size(372, 21)
        Me.Lbl_Report.TabIndex = 1
        '
        'Lbl_RepCaption
        '
        Me.Lbl_RepCaption.Dock = System.Windows.Forms.DockStyle.Left
        Me.Lbl_RepCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_RepCaption.Location = New System.Drawing.Point(0, 0)
        Me.Lbl_RepCaption.Name = "Lbl_RepCaption"
        Me.Lbl_RepCaption.Size = New System.Drawing.Size(96, 21)
        Me.Lbl_RepCaption.TabIndex = 0
        Me.Lbl_RepCaption.Text = "Report Category: "
        '
        'vsFlexgrd
        '
        Me.vsFlexgrd.ContainingControl = Me
        Me.vsFlexgrd.DataSource = Nothing
        Me.vsFlexgrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.vsFlexgrd.Location = New System.Drawing.Point(5, 5)
        Me.vsFlexgrd.Name = "vsFlexgrd"
        Me.vsFlexgrd.OcxState = CType(resources.GetObject("vsFlexgrd.OcxState"), System.Windows.Forms.AxHost.State)
        Me.vsFlexgrd.Size = New System.Drawing.Size(468, 78)
        Me.vsFlexgrd.TabIndex = 6
        Me.vsFlexgrd.Visible = False
        '
        'frmSchedule
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(486, 147)
        Me.ControlBox = False
        Me.Controls.Add(Me.Pan_Status)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GProgress)
        Me.Controls.Add(Me.Lbl_Start)
        Me.DockPadding.All = 2
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmSchedule"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TaskName"
        Me.Pan_Status.ResumeLayout(False)
        Me.Pan_Tab.ResumeLayout(False)
        Me.Pan_Report.ResumeLayout(False)
        CType(Me.vsFlexgrd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region
    Const LCStrAppName As String = "ARKSP"
    Const LCStrAppVersion As String = "4.5"
    ''' <summary>
    ''' Spells out name and version literally, so changing LCStrAppVersion does not update it.
    ''' </summary>
    Const MCStrAppFullName As String = "Admin Report Kit for SharePoint (ARKSP) v4.5"
    ''' <summary>
    ''' Date is the Visual Basic keyword for System.DateTime, so these two pairs of fields hold the
    ''' same type.
    ''' </summary>
    Dim LDtStartTime As DateTime
    Dim LDtEndTime As DateTime
    Dim RsDtStartTime As Date
    Dim RsDtEndTime As Date
    ''' <summary>
    ''' Starts at 0 until something in the class assigns a connection type.
    ''' </summary>
    Dim MI_ConnectionType As Integer = 0
    Dim MStrListType As String
    Dim MStrFileName As String
    Dim MBlnPrinted As Boolean
    Dim MIDays As Integer
    Dim MBIsCustom As Boolean
    Dim MBExport As Boolean
    Dim MBPrint As Boolean
    Dim MObjExporter As ARKSPExporter.clsExporter
    Dim MStrPublishURL As String
    Dim MStrPublishOption As String
    Dim MStrPublishFormat As String

    Dim MStrRepName As String
    Dim MStrReportName As String
    Dim MStrReportKey As String
    Dim MStrTabName As String
    Dim MStrTableName As String
    Dim MStrUrl As String
    Dim MStrListName As String
    Dim MStrFileOption As String
    Dim MStrExportPath As String
    Dim MStrExportType As String
    Dim MStrPrinterName As String
    Dim LStrPublishFolder As String
    Dim LStrStartTime As String
    Dim LStrAppDir As String
    Dim LStrDataDir As String
    Dim LStrDataFile As String
    Dim LStrGlobalDb As String
    ''' <summary>
    ''' Starts False, so any code that reads it before it is set takes the non-WSS path.
    ''' </summary>
    Dim GBlnIsWss As Boolean = False
    Friend WithEvents Pan_Status As System.Windows.Forms.Panel
    ''' <summary>
    ''' Pan_Report starts hidden and is docked to the top of Pan_Status, placed above Pan_Tab at y 5
    ''' against 26.
    ''' </summary>
    Friend WithEvents Pan_Report As System.Windows.Forms.Panel
    Friend WithEvents Lbl_Report As System.Windows.Forms.Label
    Friend WithEvents Lbl_RepCaption As System.Windows.Forms.Label
    Friend WithEvents Pan_Tab As System.Windows.Forms.Panel
    ''' <summary>
    ''' Lbl_Tab fills whatever width the 80-pixel Lbl_TabCaption leaves on the left, 388 of 468
    ''' pixels.
    ''' </summary>
    Friend WithEvents Lbl_Tab As System.Windows.Forms.Label
    ''' <summary>
    ''' The grid starts hidden and docked to fill the status panel. Its ActiveX state loads from the
    ''' resource "vsFlexgrd.OcxState" located through this class's type, so renaming the class or
    ''' field means renaming that resource too.
    ''' </summary>
    Public WithEvents vsFlexgrd As AxVSFlex7U.AxVSFlexGrid
    Friend WithEvents Lbl_TabCaption As System.Windows.Forms.Label
End Class
