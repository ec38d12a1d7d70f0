' Shows the program's about box, which also reports license and evaluation status and can reopen
' itself as a license-agreement viewer. The constructor flag marks a startup showing, and Load
' uses it with the global license name and expiry flag to choose the main button's caption. Load
' fills the license text through LoadEvalDetails only when the caption starts with "About". The
' Activate button refreshes that text, and Closing turns the same license globals into the dialog
' result. LoadEvalDetails also retitles the form held in MobjMainForm, so that field must be set
' on any copy whose caption starts with "About".
Option Strict Off
Option Explicit On

Public Class frmAbout
    ''' <summary>
    ''' Set only by the constructor; Load reads it to choose between Start and Close.
    ''' </summary>
    Dim _isStartup As Boolean
    Public MobjMainForm As frmMain
    Public Sub New(ByVal isStartup As Boolean)

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        _isStartup = isStartup

    End Sub

    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' At startup the button reads Start, in bold, only when a license name was read and the
        ' evaluation has not expired. In every other case it reads Close.
        If _isStartup Then
            If GStrLicenseDisplayName = "" Or GblnIsEvalPeriodExpired Then
                cmdStart.Text = "&Close"
                cmdStart.Font = New Font(cmdStart.Font, FontStyle.Regular)
            Else
                cmdStart.Text = "&Start"
                cmdStart.Font = New Font(cmdStart.Font, FontStyle.Bold)
            End If
        Else
            cmdStart.Text = "&Close"
            cmdStart.Font = New Font(cmdStart.Font, FontStyle.Regular)
        End If

        ' The license-agreement copy made in CmdLicence_Click has a different caption, so it skips
        ' this and keeps the file text in txtLicense.
        If Me.Text.StartsWith("About") Then
            LoadEvalDetails()
        End If
    End Sub

    Private Sub frmAbout_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Uses the same two conditions as Load, so a caller reading the dialog result gets Cancel
        ' whenever the button offered Close at startup.
        If GblnIsEvalPeriodExpired Or GStrLicenseDisplayName = "" Then
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Else
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub CmdUpgrade_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdUpgrade.Click
        ' Opens whatever address is in Tag, which the designer or LoadEvalDetails sets. Where the
        ' desktop has no handler for it, Process.Start raises; that is logged as Help's is.
        On Error GoTo ErrHandler
        Process.Start(CmdUpgrade.Tag)
        Exit Sub
ErrHandler:
        GObjGlobal.Log_Error(Me.Name, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, CmdUpgrade.Tag)
    End Sub

    Private Sub CmdLicence_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdLicence.Click
        Dim tempStream As System.IO.StreamReader

        ' Returns without any message when the license file is absent.
        If System.IO.File.Exists(GStrAppDir & "License.txt") = False Then Exit Sub

        ' False makes Load caption the button Close. The copy's MobjMainForm is never set here.
        Dim objAbout As New frmAbout(False)

        ' Hide all labels which are unwanted
        objAbout.PanImg.Visible = False
        objAbout.LblProduct.Visible = False
        objAbout.Sep1.Visible = False
        objAbout.Sep2.Visible = False
        objAbout.PanCopyRight.Visible = False
        objAbout.PanLicenseAgreement.Visible = False
        objAbout.CmdUpgrade.Visible = False
        objAbout.CmdActivate.Visible = False
        objAbout.Size = New Size(499, 336)
        objAbout.txtLicense.BorderStyle = BorderStyle.Fixed3D
        objAbout.txtLicense.BackColor = Color.FromKnownColor(KnownColor.Window)
        tempStream = System.IO.File.OpenText((GStrAppDir & "License.txt"))
        objAbout.txtLicense.Text = tempStream.ReadToEnd()
        tempStream.Close()
        ' This caption must be set before ShowDialog, because Load checks it and would otherwise
        ' call LoadEvalDetails, overwriting the file text and using the unset MobjMainForm.
        objAbout.Text = "License Agreement"
        objAbout.txtLicense.ScrollBars = RichTextBoxScrollBars.Vertical
        objAbout.cmdStart.Left = 410
        objAbout.cmdStart.Text = "&Close"
        objAbout.ShowDialog()
        objAbout = Nothing

    End Sub

    Private Sub CmdRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdActivate.Click
        ' The details are rebuilt only when CheckEval(True) returns True.
        If CheckEval(True) Then
            LoadEvalDetails()
        End If
    End Sub

    Private Sub LoadEvalDetails()
        ' IIf evaluates both strings and picks one. The evaluation suffix goes on the main form's
        ' title for the Eval, FullFeature and Expired types.
        MobjMainForm.Text = IIf(GVSSEvalType = FENNODEXEvalType.FENNODEXEvalTypeEval Or _
                                GVSSEvalType = FENNODEXEvalType.FENNODEXEvalTypeFullFeature Or _
                                GVSSEvalType = FENNODEXEvalType.FENNODEXEvalExpired, "Admin Report Kit for SharePoint (ARKSP) v4.5 (Evaluation Version)", "Admin Report Kit for SharePoint (ARKSP) v4.5")

        LblProduct.Text = "Admin Report Kit for SharePoint" & vbNewLine & "Version: 4.5"
        LblCopyRight.Text = "Copyright © 2004-2009 Example Vendor Corp. All rights reserved." & vbNewLine & "Email: support@examplevendor.example   Web: www.examplevendor.example"
        txtLicense.Clear()

        ' An empty display name is the same failure case that Load and Closing test.
        If GStrLicenseDisplayName = "" Then
            txtLicense.AppendText("Unable to retrieve license information from the license files." & vbNewLine & vbNewLine & _
                                  "Please uninstall and reinstall the application or contact technical support at support@examplevendor.example with the product name and version for more information.")
        Else
            If GblnIsEvalPeriodExpired Then
                ' Sets the colour at the caret before AddBoldText appends, so the expiry line
                ' comes out red and bold.
                txtLicense.SelectionColor = System.Drawing.Color.Red
                AddBoldText(txtLicense, "Your " & GStrLicenseDisplayName & " has expired." & vbNewLine & vbNewLine)
                txtLicense.AppendText("Please purchase the product to continue using the software by clicking the 'Purchase' button." & vbNewLine & vbNewLine & _
                                      "Click 'Activate' button to activate the product if you have the valid license.")
                CmdUpgrade.Text = "&Purchase..."
            Else


                Select Case GVSSEvalType
                    Case FENNODEXEvalType.FENNODEXEvalTypeEval
                        ' Must run first because it replaces the whole text. Clear has already
                        ' emptied it above.
                        SetEvalDescription()

                        txtLicense.AppendText(vbNewLine & vbNewLine)

                        Dim lngRTFStartPos As Integer
                        ' Records where the license section starts, so only that section is reset
                        ' to a regular font below.
                        lngRTFStartPos = Len(txtLicense.Text)

                        txtLicense.AppendText("License Type: " & GStrLicenseDisplayName & vbNewLine & vbNewLine)

                        txtLicense.AppendText(GStrLicenseDesc & " This evaluation version exports only the first 10 records and the Print option is disabled.")
                        txtLicense.Select(lngRTFStartPos, Len(txtLicense.Text))
                        ' Undoes the bold left at the end of SetEvalDescription for everything
                        ' from the recorded start onward.
                        txtLicense.SelectionFont = New Font(txtLicense.Font, FontStyle.Regular)

                        CmdUpgrade.Text = "&Purchase..."
                        CmdUpgrade.Tag = "http://www.examplevendor.example"
                    Case FENNODEXEvalType.FENNODEXEvalTypeFull, FENNODEXEvalType.FENNODEXEvalTypeFullFeature, FENNODEXEvalType.FENNODEXEvalTypeCorporate
                        ' FullFeature is the only type here that also shows the day counter and
                        ' offers Purchase. Full and Corporate offer Upgrade instead.
                        If GVSSEvalType = FENNODEXEvalType.FENNODEXEvalTypeFullFeature Then
                            SetEvalDescription()
                            txtLicense.AppendText(vbNewLine & vbNewLine)
                            CmdUpgrade.Text = "&Purchase..."
                        Else
                            CmdUpgrade.Text = "&Upgrade..."
                        End If
                        CmdUpgrade.Tag = "http://www.examplevendor.example"

                        Dim lngRTFStartPos As Integer
                        lngRTFStartPos = Len(txtLicense.Text)

                        txtLicense.AppendText("License Type: " & GStrLicenseDisplayName & vbNewLine & vbNewLine & _
                                              "This product is licensed to: " & vbNewLine & GStrCustomerName & vbNewLine & vbNewLine & _
                                              GStrLicenseDesc)
                        txtLicense.Select(lngRTFStartPos, Len(txtLicense.Text))
                        txtLicense.SelectionFont = New Font(txtLicense.Font, FontStyle.Regular)
                    Case Else
                        ' Any other type gets the same message as a missing license name.
                        txtLicense.AppendText("Unable to retrieve license information from the license files." & vbNewLine & vbNewLine & _
                                                     "Please uninstall and reinstall the application or contact technical support at support@examplevendor.example with the product name and version for more information.")
                End Select
            End If
        End If

        ' Follows the same existence check that CmdLicence_Click makes, so the button is enabled
        ' only when the file can be shown.
        CmdLicence.Enabled = System.IO.File.Exists(GStrAppDir & "License.txt")
    End Sub
    ''' <summary>
    ''' Moves the caret to the end, sets bold so the appended text takes it, then moves to the new
    ''' end and restores the box's base font so later appends are not bold.
    ''' </summary>
    Public Sub AddBoldText(ByRef ARt As System.Windows.Forms.RichTextBox, ByVal AStrInfo As String)
        ' Append text in Bold Style
        ARt.SelectionStart = ARt.TextLength
        ARt.SelectionFont = New Font(ARt.Font, FontStyle.Bold)
        ARt.AppendText(AStrInfo)
        ARt.SelectionStart = ARt.TextLength
        ARt.SelectionFont = ARt.Font
    End Sub
    ''' <summary>
    ''' Builds the day counter by appending each piece and then selecting from that piece's start to
    ''' the end to format it, with the numbers in red and the words in black. For example, with day
    ''' 3 of 30 the text reads "You are on day 3 of your 30 day evaluation period." The 3 starts at
    ''' offset 15 and " of your " at offset 16.
    ''' </summary>
    Public Sub SetEvalDescription()
        ' Assigning Text discards anything already in the box, so callers append only after this
        ' returns.
        txtLicense.Text = "You are on day "
        txtLicense.SelectAll()
        txtLicense.SelectionFont = New Font(txtLicense.Font, FontStyle.Bold)
        txtLicense.SelectionColor = System.Drawing.Color.Black
        txtLicense.AppendText(GINthDay)
        txtLicense.Select(Len("You are on day "), Len(txtLicense.Text))
        txtLicense.SelectionFont = New Font(txtLicense.Font, FontStyle.Bold)
        txtLicense.SelectionColor = System.Drawing.Color.Red
        txtLicense.AppendText(" of your ")
        txtLicense.Select(Len("You are on day " & GINthDay), Len(txtLicense.Text))
        txtLicense.SelectionFont = New Font(txtLicense.Font, FontStyle.Bold)
        txtLicense.SelectionColor = System.Drawing.Color.Black
        txtLicense.AppendText(GITotalDay)
        txtLicense.Select(Len("You are on day " & GINthDay & " of your "), Len(txtLicense.Text))
        txtLicense.SelectionFont = New Font(txtLicense.Font, FontStyle.Bold)
        txtLicense.SelectionColor = System.Drawing.Color.Red
        txtLicense.AppendText(" day evaluation period.")
        ' Formats the closing phrase black and bold, and leaves the selection at the end with that
        ' format, which LoadEvalDetails later resets to regular.
        txtLicense.Select(Len("You are on day " & GINthDay & " of your " & GITotalDay), Len(txtLicense.Text))
        txtLicense.SelectionFont = New Font(txtLicense.Font, FontStyle.Bold)
        txtLicense.SelectionColor = System.Drawing.Color.Black
    End Sub

End Class
