''' <summary>
''' The key set-up: create a new key (CertificateData) or choose one already in the store
''' (Selectcertificate).
''' </summary>
Public Class SetupCert

    Private Sub CreateKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateKey.Click
        Dim dlg As New CertificateData
        If dlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub ChooseKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChooseKey.Click
        Dim dlg As New Selectcertificate
        If dlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
End Class
