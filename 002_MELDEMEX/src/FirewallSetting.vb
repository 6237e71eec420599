''' <summary>
''' Copies the dialog's firewall choices into shared CFireWallSettings fields when OK is clicked.
''' </summary>
Public Class FirewallSetting

    Private Sub BtnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOk.Click
        ' Checked states are stored as 1 or 0 rather than as Boolean values.
        CFireWallSettings.PasvMode = IIf(ChkPasvMode.Checked, 1, 0)
        CFireWallSettings.ProxyMode = IIf(RBUseProxy.Checked, 1, 0)
        CFireWallSettings.ProxyHost = TxtProxyHost.Text
        CFireWallSettings.ProxyPort = TxtProxyPort.Text
    End Sub
End Class
