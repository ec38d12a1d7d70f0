' Collects a password twice in a dialog and, when the two entries match, stores it in the shared
' task info and closes. One shared default instance is reachable through DefInstance. The
' constructor claims that slot only while DefInstance is building it, or when this form's type is
' the one declaring the entry point. Clicking OK or pressing Enter in either text box runs the
' same check.
Option Strict Off
Option Explicit On
Public Class frmPassword
    Inherits System.Windows.Forms.Form
    Private Shared m_vb6FormDefInstance As frmPassword
    Private Shared m_InitializingDefInstance As Boolean
    Public Sub New()
        MyBase.New()
        If m_vb6FormDefInstance Is Nothing Then
            ' m_InitializingDefInstance is true only while the DefInstance getter runs its own
            ' New, so the instance being built becomes the default.
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                Try
                    'For the start-up form, the first instance created is the default instance.
                    If System.Reflection.Assembly.GetExecutingAssembly().EntryPoint.DeclaringType Is Me.GetType() Then
                        m_vb6FormDefInstance = Me
                    End If
                Catch
                End Try
            End If
        End If
        InitializeComponent()
    End Sub
    Public Shared Property DefInstance() As frmPassword
        Get
            ' A missing or disposed default is replaced by a new form, with the flag set around
            ' the construction.
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmPassword()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmPassword)
            m_vb6FormDefInstance = Value
        End Set
    End Property
    Private Sub frmPassWord_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Opacity = 1
        Me.AllowTransparency = False
    End Sub
    Private Sub CmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
        Call CheckForPassword()
    End Sub
    Private Sub Txtcfmpassword_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Txtcfmpassword.KeyDown
        If (e.KeyCode = System.Windows.Forms.Keys.Enter) Then
            Call CheckForPassword()
        End If
    End Sub
    Private Sub txtPassword_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPassword.KeyDown
        If (e.KeyCode = System.Windows.Forms.Keys.Enter) Then
            Call CheckForPassword()
        End If
    End Sub
    Private Sub CheckForPassword()
        ' The warning shows only when both boxes are empty; if just one is empty, the mismatch
        ' message below appears instead.
        If (txtPassword.Text = "" And Txtcfmpassword.Text = "") Then
            MessageBox.Show("Password should not be empty.", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        If (txtPassword.Text = Txtcfmpassword.Text) Then
            modVariables.GTaskInfo.GStrPassword = txtPassword.Text
            ' The account-error flag is cleared when the stored password is non-empty and set
            ' otherwise.
            If (modVariables.GTaskInfo.GStrPassword <> "") Then
                modVariables.GTaskInfo.GBIsAccoutError = False
            Else
                modVariables.GTaskInfo.GBIsAccoutError = True
            End If
            ' The form closes only on a match; on a mismatch it stays open and the stored password
            ' is left unchanged.
            Me.Close()
        Else
            MessageBox.Show("Password and confirm password must be same", "ARKSP", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
    End Sub
End Class
