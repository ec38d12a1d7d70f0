' Lets the user pick a task's months with twelve check boxes, using uppercase month names joined
' by " | " in GTaskInfo.GStrMonthsSel. Load fills the boxes from that string and OK writes it
' back, but both skip it when blnIsCond is set.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Partial Public Class frmMonths
	Inherits System.Windows.Forms.Form
	Private Shared m_vb6FormDefInstance As frmMonths
	Private Shared m_InitializingDefInstance As Boolean
	Friend blnIsCond As Boolean
	
	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub
	
	''' <summary>
	''' Builds a new form when the cached one is missing or disposed.
	''' </summary>
	Public Shared Property DefInstance() As frmMonths
		Get
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmMonths()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set
			m_vb6FormDefInstance = Value
		End Set
	End Property
	
	Private Sub frmMonths_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim i As Short
		
		For i = 0 To 11
			If Not blnIsCond Then
				' An empty selection string checks every month; otherwise a box is checked when
				' its uppercase name occurs in the string.
				chkmonths(i).CheckState = IIf(InStr(GTaskInfo.GStrMonthsSel, UCase(MonthName(i + 1, False))) > 0 Or GTaskInfo.GStrMonthsSel = "", System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
			End If
		Next 
	End Sub
	
	Private Sub CmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
		Dim i As Short
		Dim strmonthval As String
		
		strmonthval = ""
		
		For i = 0 To chkmonths.Count - 1
			If chkmonths(i).CheckState = System.Windows.Forms.CheckState.Checked Then
				strmonthval = strmonthval & UCase(MonthName(i + 1, False)) & " | "
			End If
		Next 
		
		' With no box checked, the dialog stays open and DialogResult is not set.
		If Len(strmonthval) = 0 Then
			System.Windows.Forms.MessageBox.Show("Invalid monthly task. Ensure one or more months are checked.", "ARKSP", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
			Exit Sub
		End If
		
		If Not blnIsCond Then
			' Drops the trailing " | ": checking boxes 0 and 2 builds "JANUARY | MARCH | " and
			' stores "JANUARY | MARCH".
			GTaskInfo.GStrMonthsSel = Mid(strmonthval, 1, Len(strmonthval) - 3)
		End If
		
		Me.DialogResult = System.Windows.Forms.DialogResult.OK
	End Sub
End Class
