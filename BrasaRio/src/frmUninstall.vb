Option Strict Off
Option Explicit On

''' <summary>
''' Progress dialog for task removal; the designer hides its control box.
''' </summary>
Public Class frmUninstall
	Inherits System.Windows.Forms.Form

	Public Sub New()
		MyBase.New()
        'This call is required by the Windows Form Designer.
		InitializeComponent()
    End Sub
End Class
