Imports System.Security.Cryptography.X509Certificates
Imports SecureMessenger

Public Class KeyTests

    ''' <summary>
    ''' Returns Nothing when the store has no certificate with this thumbprint, which the removal
    ''' test relies on.
    ''' </summary>
    Private Shared Function StoreCert(ByVal thumbprint As String) As X509Certificate2
        Return MakeCert.GetCertificate(thumbprint)
    End Function

    ''' <summary>
    ''' A fresh user with no key is taken through Setup (with the e-mail address already filled in),
    ''' then SetupCert's Create, then CertificateData with an empty password. The test checks the
    ''' success message, a stored key with a private key valid for over a year, the default subject,
    ''' and an exported myKey.pfx.
    ''' </summary>
    <Fact>
    Public Sub NewUser_FirstStart_SetupThenCreateKeyWithDefaults()
        Ui.Run(Sub()
                   ' Each Answer handler is registered before StartMain, so it is in place when
                   ' the start-up shows that form.
                   Ui.Become("dave", fresh:=True, makeKey:=False, start:=False)
                   Dim setupShown As Boolean = False
                   Ui.Answer(Of Setup)(Sub(f)
                                           setupShown = True
                                           Assert.Equal("dave@example.test", f.TextBoxemail.Text)
                                           f.OK_Button.PerformClick()
                                       End Sub)
                   Ui.Answer(Of SetupCert)(Sub(f) f.CreateKey.PerformClick())
                   Ui.Answer(Of CertificateData)(Sub(f)
                                                     ' With the password box left empty, the key is still
                                                     ' exported, under the password that the pfx is
                                                     ' opened with below.
                                                     f.TextBoxPassword.Text = ""
                                                     f.OK_Button.PerformClick()
                                                 End Sub)
                   Ui.StartMain()
                   Assert.True(setupShown)
                   Assert.Contains("Your security certificate with public & private keys" & vbCrLf & "            was created SUCCESSFULLY", Ui.Messages)
                   Dim cert As X509Certificate2 = StoreCert(RegistryOp.LoadFromreg(1))
                   Assert.True(cert.HasPrivateKey)
                   ' NotAfter must lie more than a year ahead of now.
                   Assert.True(cert.NotAfter > Now.AddYears(1))
                   ' The default subject keeps placeholder company, city and state values and
                   ' takes the name and e-mail from the user. Setting 9 must hold exactly the same
                   ' string.
                   Dim subject As String = "CN=Dave Tester, OU=Your Company, O=Your Company, L=Your City, S=STATE, C=AU, E=dave@example.test"
                   Assert.Equal(subject, cert.SubjectName.Name)
                   Assert.Equal(subject, RegistryOp.LoadFromreg(9))
                   Dim pfx As New X509Certificate2(Ui.MainForm.Tempfolder & "myKey.pfx", "Galvavex")
                   Assert.Equal(cert.Thumbprint, pfx.Thumbprint)
                   Assert.True(pfx.HasPrivateKey)
                   Assert.Empty(Ui.Unexpected)
               End Sub)
    End Sub

    ''' <summary>
    ''' Setting 1 holds "new" in place of a thumbprint, and setting 6 names a working folder that
    ''' does not exist yet. After the start, setting 1 must hold the real thumbprint again, and
    ''' myKey.pfx must exist under the new folder's temp folder.
    ''' </summary>
    <Fact>
    Public Sub AStartWhoseKeyArrivedLate_FinishesTheKeyThroughSaveCert()
        Ui.Run(Sub()
                   Ui.Become("dave", fresh:=True, start:=False)
                   Dim thumbprint As String = RegistryOp.LoadFromreg(1)
                   ' A working folder whose own folders the program has not made yet.
                   Dim folder As String = Ui.WorkFolder("dave") & "-chosen"
                   ' Setting 6 holds the working folder that the temp, keys, outbox and emails
                   ' folders are placed under.
                   RegistryOp.SaveInreg(folder, 6)
                   RegistryOp.SaveInreg("new", 1)
                   Ui.StartMain()
                   Assert.True(Ui.MainForm.Visible)
                   Assert.Equal(thumbprint, RegistryOp.LoadFromreg(1))
                   ' The pfx opens with "davekey" and carries the private key, so SaveCert
                   ' exported it with the key password from setting 10.
                   Assert.True(New X509Certificate2(folder & "/temp/myKey.pfx", "davekey").HasPrivateKey)
               End Sub)
    End Sub

    ''' <summary>
    ''' The ViewCert text must name the subject, the e-mail and the thumbprint, and must have both a
    ''' public and a private key section.
    ''' </summary>
    <Fact>
    Public Sub ViewKey_ShowsTheUsersKeyWithItsPrivateKey()
        Ui.Run(Sub()
                   Ui.Become("dave", fresh:=True)
                   Dim text As String = ""
                   Ui.Answer(Of ViewCert)(Sub(f)
                                              text = f.TextBox1.Text
                                              f.OK_Button.PerformClick()
                                          End Sub)
                   Ui.MainForm.ViewKeyToolStripMenuItem.PerformClick()
                   Assert.Contains("Subject name: " & RegistryOp.LoadFromreg(9), text)
                   Assert.Contains("Email name: dave@example.test", text)
                   Assert.Contains("Thumbprint: " & RegistryOp.LoadFromreg(1), text)
                   Assert.Contains("======== Public Key ========", text)
                   Assert.Contains("======== Private Key ========", text)
               End Sub)
    End Sub

    ''' <summary>
    ''' Settings 1 and 9 are cleared first, so when they hold the old thumbprint and subject at the
    ''' end, it shows the second pick wrote them. The first round presses OK with nothing picked.
    ''' </summary>
    <Fact>
    Public Sub ChooseKey_KeepsThePickedKeyAndSaysWhenNoneIsPicked()
        Ui.Run(Sub()
                   Ui.Become("dave", fresh:=True)
                   Dim subject As String = RegistryOp.LoadFromreg(9)
                   Dim thumbprint As String = RegistryOp.LoadFromreg(1)
                   RegistryOp.SaveInreg("", 1)
                   RegistryOp.SaveInreg("", 9)
                   Dim details As String = ""
                   ' The four answers are registered in the order the two menu clicks below show
                   ' their forms: a SetupCert and Selectcertificate pair for each click.
                   Ui.Answer(Of SetupCert)(Sub(f) f.ChooseKey.PerformClick())
                   Ui.Answer(Of Selectcertificate)(Sub(f) f.OK_Button.PerformClick())
                   Ui.Answer(Of SetupCert)(Sub(f) f.ChooseKey.PerformClick())
                   Ui.Answer(Of Selectcertificate)(Sub(f)
                                                       ' The key is picked by its subject text in ListBox2.
                                                       ' The details box is read after the pick, so it
                                                       ' shows the picked key's thumbprint.
                                                       f.ListBox2.SelectedIndex = f.ListBox2.Items.IndexOf(subject)
                                                       details = f.TextBox1.Text
                                                       f.OK_Button.PerformClick()
                                                   End Sub)
                   Ui.MainForm.SetupCertificatesToolStripMenuItem.PerformClick()
                   Assert.Contains("You did not select certificate", Ui.Messages)
                   Ui.MainForm.SetupCertificatesToolStripMenuItem.PerformClick()
                   Assert.Contains("Thumbprint: " & thumbprint, details)
                   Assert.Equal(thumbprint, RegistryOp.LoadFromreg(1))
                   Assert.Equal(subject, RegistryOp.LoadFromreg(9))
               End Sub)
    End Sub

    ''' <summary>
    ''' REMOVE in CertDialog takes the key out of the store and clears settings 1, 9 and 10, then
    ''' opens SetupCert, which the test cancels.
    ''' </summary>
    <Fact>
    Public Sub SetupCertificates_RemoveTakesTheKeyOutAndOpensKeySetup()
        Ui.Run(Sub()
                   Ui.Become("dave", fresh:=True)
                   Dim thumbprint As String = RegistryOp.LoadFromreg(1)
                   Dim setupCertShown As Boolean = False
                   Ui.Answer(Of CertDialog)(Sub(f) f.REMOVE_Button.PerformClick())
                   Ui.Answer(Of SetupCert)(Sub(f)
                                               setupCertShown = True
                                               f.Cancel_Button.PerformClick()
                                           End Sub)
                   Ui.MainForm.SetupCertificatesToolStripMenuItem.PerformClick()
                   Assert.True(setupCertShown)
                   Assert.Null(StoreCert(thumbprint))
                   ' Settings 1, 9 and 10 hold the thumbprint, the subject and the key's export
                   ' password, and all three must be empty.
                   Assert.Equal({"", "", ""}, {RegistryOp.LoadFromreg(1), RegistryOp.LoadFromreg(9), RegistryOp.LoadFromreg(10)})
               End Sub)
    End Sub

    ''' <summary>
    ''' Setting 3 is changed to an address that differs from the one in the key. CertDialog must
    ''' show both addresses, and its Cancel button, labelled SETUP, must open Setup.
    ''' </summary>
    <Fact>
    Public Sub AKeyForAnotherAddress_IsReportedAtTheStartAndSetupOpens()
        Ui.Run(Sub()
                   Ui.Become("dave", fresh:=True, start:=False)
                   ' Setting 3 is the user's own address, the one NewMail puts in the From field.
                   RegistryOp.SaveInreg("david@example.test", 3)
                   Dim message As String = ""
                   Dim setupShown As Boolean = False
                   Ui.Answer(Of CertDialog)(Sub(f)
                                                message = f.Label1.Text
                                                Assert.Equal("SETUP", f.Cancel_Button.Text)
                                                f.Cancel_Button.PerformClick()
                                            End Sub)
                   Ui.Answer(Of Setup)(Sub(f)
                                           setupShown = True
                                           f.Cancel_Button.PerformClick()
                                       End Sub)
                   Ui.StartMain()
                   Assert.Contains("Your Email is - david@example.test", message)
                   Assert.Contains("Your Certificate Email is - dave@example.test", message)
                   Assert.True(setupShown)
               End Sub)
    End Sub

    ''' <summary>
    ''' The contact's public key, exported as a .cer file without its private key, is placed in the
    ''' keys folder before the start. ViewKey must then show the contact's name, e-mail, city,
    ''' country and thumbprint in NeedKey.
    ''' </summary>
    <Fact>
    Public Sub ViewContactKey_ShowsTheContactsKey()
        Ui.Run(Sub()
                   ' Becoming bob first creates bob's key in the store, which is then exported for
                   ' dave.
                   Ui.Become("bob", start:=False)
                   Dim bobKey As X509Certificate2 = StoreCert(RegistryOp.LoadFromreg(1))
                   Ui.Become("dave", fresh:=True, start:=False)
                   Directory.CreateDirectory(Ui.WorkFolder("dave") & "/keys")
                   File.WriteAllBytes(Ui.WorkFolder("dave") & "/keys/Bob_Tester.cer", bobKey.Export(X509ContentType.Cert))
                   Ui.StartMain()
                   Dim labels() As String = Nothing
                   Ui.Answer(Of NeedKey)(Sub(f)
                                             labels = {f.Label1.Text, f.Label5.Text, f.Label7.Text, f.Label10.Text, f.label12.Text, f.Label11.Text}
                                             f.OK_Button.PerformClick()
                                         End Sub)
                   Ui.MainForm.ViewKey.PerformClick()
                   ' Label1 must read "PUBLIC KEY INFO", not the missing-key text that NeedKey's
                   ' constructor sets, so ViewKey sets this text itself.
                   Assert.Equal({"PUBLIC KEY INFO", "Name: Bob Tester", "E-mail: bob@example.test", "City: Sydney", "Country: AU", "Thumbprint: " & bobKey.Thumbprint}, labels)
               End Sub)
    End Sub
End Class
