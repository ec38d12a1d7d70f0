Public Class frmsplash

    Public Sub Init()
        LblApplication.Text = "Admin Report Kit for SharePoint"
        Lblversion.Text = "Version: 4.5"

        ' Without a licence display name, the licence label keeps the text it already has.
        If GStrLicenseDisplayName <> ""  Then
            With lblLicenceTo
            ' Evaluation types that match no Case also leave the licence label unchanged.
            Select Case GVSSEvalType
                Case FENNODEXEvalType.FENNODEXEvalExpired, FENNODEXEvalType.FENNODEXEvalTypeEval
                    .Text = GStrLicenseDesc & ControlChars.NewLine & "(" & GStrLicenseDisplayName & ")"
                Case FENNODEXEvalType.FENNODEXEvalTypeFull, FENNODEXEvalType.FENNODEXEvalTypeCorporate
                    .Text = "This product is licensed to: " & GStrCustomerName & ControlChars.NewLine & "(" & GStrLicenseDisplayName & ")" & ControlChars.NewLine & GStrLicenseDesc
                Case FENNODEXEvalType.FENNODEXEvalTypeFullFeature
                    .Text = GStrLicenseDesc & ControlChars.NewLine & "This NFR version is licensed to: " & GStrCustomerName & ControlChars.NewLine & "(" & GStrLicenseDisplayName & ")"
            End Select
        End With
        End If
        LblCopyRight.Text = "Copyright © 2004-2009 Pelvera Software Systems. All rights reserved." & ControlChars.NewLine & "Email:  support@reportkit.example  Web: www.reportkit.example"
        Refresh()
    End Sub

    Public Sub SetAction(ByVal AStrAction As String)
        lblinfo.Text = AStrAction
        ' Repainting this label shows each message at once, even while the caller keeps the UI
        ' thread busy.
        lblinfo.Refresh()
    End Sub
End Class
