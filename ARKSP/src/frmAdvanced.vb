' A dialog for editing a task's start date, optional end date and optional repetition, kept in the
' shared GTaskInfo record. Load calls Restore to copy GTaskInfo into the controls, and the
' check-state handlers enable or disable the dependent fields. The OK button checks the inputs,
' writes them back to GTaskInfo and sets DialogResult to OK. While blnIsCond is True, neither
' Restore nor OK touches GTaskInfo, and OK simply closes the dialog. DefInstance builds one shared
' instance on demand and builds a new one once the old one is disposed.
Option Strict Off
Option Explicit On 

Partial Public Class frmAdvanced
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The shared instance handed out by DefInstance.
    ''' </summary>
    Private Shared m_vb6FormDefInstance As frmAdvanced
    Private Shared m_InitializingDefInstance As Boolean
    ''' <summary>
    ''' When True, Restore and CmdOk_Click skip GTaskInfo entirely. It must be set before Load runs
    ''' to affect what Restore shows.
    ''' </summary>
    Friend blnIsCond As Boolean

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Shared Property DefInstance() As frmAdvanced
        Get
            ' A disposed form can't be shown again, so a new instance replaces it.
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmAdvanced()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmAdvanced)
            m_vb6FormDefInstance = Value
        End Set
    End Property
    Private Sub CmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
        'added to trap wrong end date
        Dim lngDateDiff As Long

        ' Any failing statement is skipped, so execution can still reach the DialogResult line
        ' below.
        On Error Resume Next

        If Not blnIsCond Then
            With GTaskInfo
                lngDateDiff = DateDiff(Microsoft.VisualBasic.DateInterval.Day, DtpStartDate.Value, Me.dtpEndDate.Value)
                ' An end date on or before the start is rejected only when the two displayed dates
                ' differ. For example, a start on the 5th and an end on the 4th gives -1 and is
                ' rejected, while the same day gives 0 with equal text and passes.
                If lngDateDiff <= 0 And DtpStartDate.Text <> Me.dtpEndDate.Text And Me.ChkEndDate.Checked = True Then
                    ShowMessage("The end date must be later than the start date.", System.Windows.Forms.MessageBoxIcon.Exclamation)
                    Exit Sub
                End If

                ' Both sides are in minutes, and cboEvery index 1 means hours. For example, a
                ' duration of 1 h 30 m is 90, and every 2 hours is 120. Since 90 <= 120, the input
                ' is rejected.
                If (((Val(Me.UpDownHour.Text) * 60) + Val(Me.UpDownMinute.Text)) <= (Val(Me.UpDownEvery.Text) * IIf(Me.cboEvery.SelectedIndex = 1, 60, 1))) And Me.ChkRepeatTask.Checked = True Then
                    ShowMessage("The duration must be greater than the repetition interval.", System.Windows.Forms.MessageBoxIcon.Exclamation)
                    Exit Sub
                End If

                ' The culture's short date, as Restore and the wizard read it back.
                .GStrStartDate = DtpStartDate.Value.Date
                ' When unchecked, GStrEndDate keeps its old value, and Restore ignores it because
                ' GBEndDate is False.
                If ChkEndDate.CheckState = System.Windows.Forms.CheckState.Checked Then
                    GTaskInfo.GBEndDate = True
                    GTaskInfo.GStrEndDate = dtpEndDate.Value
                Else
                    GTaskInfo.GBEndDate = False
                End If

                GTaskInfo.GBRepeat = (ChkRepeatTask.CheckState = System.Windows.Forms.CheckState.Checked)
                ' GLRepeatCnt is always stored in minutes. Both repeat fields are left unchanged
                ' when repetition is off.
                If ChkRepeatTask.CheckState = System.Windows.Forms.CheckState.Checked Then
                    GTaskInfo.GLRepeatCnt = Val(UpDownEvery.Text) * IIf(cboEvery.SelectedIndex = 1, 60, 1)
                    GTaskInfo.GLRepeatDur = (Val(UpDownHour.Text) * 60) + Val(UpDownMinute.Text)
                End If

            End With
        End If
        ' This is also reached when blnIsCond is True, with nothing saved.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

    End Sub

    Private Sub frmAdvanced_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        ' Re-syncs the enabled states each time the form is activated, not only when the check
        ' boxes change.
        dtpEndDate.Enabled = ChkEndDate.CheckState = System.Windows.Forms.CheckState.Checked
        ChkRepeatTask_CheckStateChanged(ChkRepeatTask, New System.EventArgs())
    End Sub

    Private Sub frmAdvanced_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Restore()
    End Sub

    Private Sub ChkEndDate_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkEndDate.CheckStateChanged
        dtpEndDate.Enabled = ChkEndDate.CheckState = System.Windows.Forms.CheckState.Checked
    End Sub

    Private Sub ChkRepeatTask_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkRepeatTask.CheckStateChanged
        LblEvery.Enabled = ChkRepeatTask.CheckState = System.Windows.Forms.CheckState.Checked
        LblEvery.Refresh()
        UpDownEvery.Enabled = LblEvery.Enabled
        cboEvery.Enabled = LblEvery.Enabled
        ' Uses the window colour when enabled and the control colour when disabled, converted
        ' through OLE colour values.
        cboEvery.BackColor = System.Drawing.ColorTranslator.FromOle(CInt(IIf(LblEvery.Enabled, System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.Window), System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.Control))))
        ' Gives the unit a default, index 0, so the x60 choice above always has a selection.
        If LblEvery.Enabled And cboEvery.SelectedIndex = -1 Then cboEvery.SelectedIndex = 0
        LblUntil.Enabled = LblEvery.Enabled
        UpDownHour.Enabled = LblEvery.Enabled
        LblHours.Enabled = LblEvery.Enabled
        UpDownMinute.Enabled = LblEvery.Enabled
        LblMinutes.Enabled = LblEvery.Enabled
        chkTask.Enabled = LblEvery.Enabled
        cboEvery.BackColor = System.Drawing.ColorTranslator.FromOle(CInt(IIf(LblEvery.Enabled, System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.Window), System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.Control))))
    End Sub

    Private Sub UpDownEvery_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles UpDownEvery.KeyPress
        ' Once the text is four characters long, any further digit is swallowed. Non-digit keys
        ' such as Backspace still pass.
        If Len(UpDownEvery.Text) = 4 And Char.IsNumber(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub UpDownHour_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles UpDownHour.KeyPress
        If Len(Me.UpDownHour.Text) = 4 And Char.IsNumber(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub UpDownMinute_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles UpDownMinute.KeyPress
        ' Minutes are capped at two digits.
        If Len(Me.UpDownMinute.Text) = 2 And Char.IsNumber(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Friend Sub Restore()
        On Error Resume Next
        If Not blnIsCond Then
            With GTaskInfo
                DtpStartDate.Value = .GStrStartDate
                If .GBEndDate Then
                    dtpEndDate.Value = .GStrEndDate
                    ChkEndDate.CheckState = System.Windows.Forms.CheckState.Checked
                Else
                    ChkEndDate.CheckState = System.Windows.Forms.CheckState.Unchecked
                End If

                ChkRepeatTask.CheckState = IIf(.GBRepeat, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
                If ChkRepeatTask.CheckState = System.Windows.Forms.CheckState.Checked Then
                    ' Counts that divide evenly by 60 are shown in hours. For example, 120 becomes
                    ' 2 hours, while 90 stays 90 minutes.
                    If .GLRepeatCnt Mod 60 = 0 Then
                        UpDownEvery.Text = .GLRepeatCnt / 60
                        cboEvery.SelectedIndex = 1
                    Else
                        UpDownEvery.Text = .GLRepeatCnt
                        cboEvery.SelectedIndex = 0
                    End If
                    ' Integer division splits the duration, so 90 becomes 1 hour and 30 minutes.
                    UpDownHour.Text = .GLRepeatDur \ 60
                    UpDownMinute.Text = .GLRepeatDur Mod 60
                Else
                    ' When repetition is off, the fields show every 10 minutes for 1 hour, though
                    ' nothing is saved unless the box is checked.
                    UpDownEvery.Text = "10"
                    cboEvery.SelectedIndex = 0
                    UpDownHour.Text = "1"
                    UpDownMinute.Text = "0"
                End If
                ' Setting CheckState raises its event only on a change, so the handler is called
                ' directly to keep the dependent controls in step.
                ChkRepeatTask_CheckStateChanged(ChkRepeatTask, New System.EventArgs())

            End With
        End If
    End Sub
End Class
