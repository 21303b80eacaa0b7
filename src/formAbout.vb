Public Class formAbout

    'the dialog is hidden, not closed, by OK: its texts are read again each time it opens
    Private Sub formAbout_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        lbName.Text = Application.ProductName
        lbVersion.Text = "Version " & My.Application.Info.Version.ToString()
        lbInfo.Text = GlobalVars.CaliperInfo
    End Sub

End Class
