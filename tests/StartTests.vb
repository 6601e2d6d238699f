Imports SecureMessenger

''' <summary>
''' Checks the cipher, the settings store, the trial check and the main window's layout on their
''' own.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub Simple3Des_RoundTripsAndLetsPlainTextThrough()
        ' The e-mail address is the key text, so each user's values decrypt only with that user's
        ' address.
        Dim des As New Simple3Des("alice@example.test")
        Dim secret As String = des.EncryptData("Quarterly report")
        Assert.NotEqual("Quarterly report", secret)
        Assert.Equal("Quarterly report", des.DecryptData(secret))
        ' With another address the same text does not decrypt back to the original.
        Assert.NotEqual("Quarterly report", New Simple3Des("bob@example.test").DecryptData(secret))
        ' Text that is not this cipher's output is returned unchanged, as stored plain subjects
        ' such as "RE: ..." need.
        Assert.Equal("RE: Quarterly report", des.DecryptData("RE: Quarterly report"))
        Assert.Equal("Test", des.DecryptData("Test"))
    End Sub

    <Fact>
    Public Sub Settings_AreKeptEncryptedAndReadBack()
        Ui.Run(Sub()
                   ' Slot 7 is stored under the value name POP3, and its raw registry value
                   ' differs from the plain text.
                   RegistryOp.SaveInreg("pop.example.test", 7)
                   Assert.Equal("pop.example.test", RegistryOp.LoadFromreg(7))
                   Dim raw As String = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\SecureMessenger", "POP3", Nothing)
                   Assert.NotEqual("pop.example.test", raw)
                   ' Slot 14 is stored under SMTPpass. Deleting that value alone must leave slot 7
                   ' readable.
                   RegistryOp.SaveInreg("secret", 14)
                   Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SecureMessenger", True)
                       key.DeleteValue("SMTPpass")
                   End Using
                   ' A missing setting reads as empty and costs none of the others.
                   Assert.Equal("", RegistryOp.LoadFromreg(14))
                   Assert.Equal("pop.example.test", RegistryOp.LoadFromreg(7))
                   RegistryOp.SaveInreg("", 7)
                   ' With slot 7 empty, the setup check reports False.
                   Assert.False(RegistryOp.CheckSetupINIT())
               End Sub)
    End Sub

    <Fact>
    Public Sub TrialCheck_PassesAFirstStartAndRefusesAWrongCode()
        Ui.Run(Sub()
                   Dim rego As New Registration
                   ' A fresh start is inside the trial, and regname holds the remaining-period
                   ' text.
                   Assert.True(rego.checkrego())
                   Assert.StartsWith("Trial period expires in ", Registration.regname)
                   rego.Show()
                   rego.TextName.Text = "Alice Tester"
                   rego.TextBox1.Text = "0123456789"
                   rego.OKButton.PerformClick()
                   ' A wrong ten-digit code sets DialogResult.No, and the trial check still passes
                   ' afterwards.
                   Assert.Equal(DialogResult.No, rego.DialogResult)
                   Assert.Contains("Wrong registration code!", Ui.Messages)
                   Assert.True(rego.checkrego())
               End Sub)
    End Sub

    <Fact>
    Public Sub MainWindow_IsLaidOutFromItsResources()
        Ui.Run(Sub()
                   ' A new Main is built, apart from the program's default instance, and disposed
                   ' at the end.
                   Dim form As New Main
                   Assert.Equal("Secure Messenger", form.Text)
                   Dim buttons() As Button = {form.ButtonNew, form.ButtonSR, form.Button1, form.ReplyBut, form.Button2, form.ButtonDelete,
                                              form.Button3, form.ButtonResent, form.ButtonAdd, form.ButtonRemove, form.Exchange, form.ViewKey}
                   Dim names() As String = {"NEW E-MAIL", "SEND / RECEIVE", "OPEN", "REPLY", "SAVE ATTACHMENTS", "DELETE", "VIEW", "RESEND", "ADD", "REMOVE", "SEND KEY", "VIEW KEY"}
                   ' Buttons and captions are paired by position, twelve of each.
                   Assert.Equal(names, buttons.Select(Function(b) b.Text).ToArray())
                   For Each b As Button In buttons
                       ' The caption is the failure message, so a too-small button is named.
                       Assert.True(b.Width >= 100 AndAlso b.Height >= 26, b.Text)
                   Next
                   Assert.Equal("Setup &Certificates", form.SetupCertificatesToolStripMenuItem.Text)
                   Assert.True(form.EmailsGridView.Height > 200 AndAlso form.SentGridView.Height > 100 AndAlso form.DataGridViewContacts.Height > 400)
                   form.Dispose()
               End Sub)
    End Sub
End Class
