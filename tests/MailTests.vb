Imports SecureMessenger

Public Class MailTests

    ''' <summary>
    ''' Every Setup field and a new working folder must survive OK. A restart must build keys,
    ''' outbox, emails and temp/contacts.xml under that folder. Reopening Setup must show the saved
    ''' values even after a cancelled folder pick.
    ''' </summary>
    <Fact>
    Public Sub Setup_KeepsEveryFieldAndTheWorkingFolder()
        Ui.Run(Sub()
                   Ui.Become("alice", fresh:=True)
                   Dim folder As String = Ui.WorkFolder("alice") & "-moved"
                   Ui.Answer(Of Setup)(Sub(f)
                                           f.TextBoxName.Text = "Alice Q. Tester"
                                           f.TextBoxPassword.Text = "alicepw"
                                           f.TextBoxForward.Text = "carol@example.test"
                                           f.CheckBox1.Checked = True
                                           f.SMTPlogname.Text = "alice@example.test"
                                           f.SMTPlogpas.Text = "alicepw"
                                           ' The folder dialog's answer is set before TargetDir is
                                           ' clicked, so that click picks the moved folder.
                                           Ui.AnswerFolder(f.FolderBrowserDialog1, folder)
                                           f.TargetDir.PerformClick()
                                           f.OK_Button.PerformClick()
                                       End Sub)
                   Ui.MainForm.SetupProgramToolStripMenuItem.PerformClick()
                   ' Setting 6 changes as soon as Setup's OK is pressed; the folders are only
                   ' checked after the restart that follows.
                   Assert.Equal(folder, RegistryOp.LoadFromreg(6))
                   Ui.StartMain()
                   Assert.True(Directory.Exists(folder & "/keys") And Directory.Exists(folder & "/outbox") And Directory.Exists(folder & "/emails"))
                   Assert.True(File.Exists(folder & "/temp/contacts.xml"))
                   Dim shown() As String = Nothing
                   Ui.Answer(Of Setup)(Sub(f)
                                           ' A folder pick that is cancelled keeps the working folder.
                                           Ui.AnswerFolder(f.FolderBrowserDialog1, folder & "-not", DialogResult.Cancel)
                                           f.TargetDir.PerformClick()
                                           shown = {f.TextBoxName.Text, f.TextBoxemail.Text, f.TextBoxUserName.Text, f.TextBoxPassword.Text, f.TextBoxPOP3.Text,
                                                    f.TextBoxSMTP.Text, f.TextBoxForward.Text, f.CheckBox1.Checked.ToString, f.SMTPlogname.Text, f.SMTPlogpas.Text, f.Label6.Text}
                                           f.Cancel_Button.PerformClick()
                                       End Sub)
                   Ui.MainForm.SetupProgramToolStripMenuItem.PerformClick()
                   ' The e-mail and user name both come from Become's address, both servers are
                   ' localhost, and the checkbox state is compared as the string "True".
                   Assert.Equal({"Alice Q. Tester", "alice@example.test", "alice@example.test", "alicepw", "localhost", "localhost", "carol@example.test",
                                 "True", "alice@example.test", "alicepw", "Working Folder: " & folder}, shown)
                   Assert.Equal(folder, RegistryOp.LoadFromreg(6))
               End Sub)
    End Sub

    ''' <summary>
    ''' A helper command records a mail account with a name, a forward address and SMTP and POP3
    ''' servers. Button1 in Setup must copy those into its fields.
    ''' </summary>
    <Fact>
    Public Sub Setup_AutofillReadsTheOutlookAccount()
        Ui.Run(Sub()
                   Ui.Become("alice", fresh:=True)
                   ' WaitForExit makes sure the account exists before Setup reads it.
                   Process.Start("outlook-account", """Alice From Outlook"" forward@example.test smtp.example.test pop.example.test").WaitForExit()
                   Dim filled() As String = Nothing
                   Ui.Answer(Of Setup)(Sub(f)
                                           f.Button1.PerformClick()
                                           filled = {f.TextBoxName.Text, f.TextBoxSMTP.Text, f.TextBoxPOP3.Text, f.TextBoxForward.Text}
                                           f.Cancel_Button.PerformClick()
                                       End Sub)
                   Ui.MainForm.SetupProgramToolStripMenuItem.PerformClick()
                   Assert.Equal({"Alice From Outlook", "smtp.example.test", "pop.example.test", "forward@example.test"}, filled)
               End Sub)
    End Sub

    ''' <summary>
    ''' Button3 tests SMTP and Button2 tests POP3. The SMTP check runs three times: without
    ''' authentication it shows the server greeting, then it passes with the right login, then it
    ''' fails with a wrong password. The POP3 check works with the right password and reports an
    ''' invalid password with a wrong one.
    ''' </summary>
    <Fact>
    Public Sub Setup_TestsTheServersAndReportsWrongPasswords()
        Ui.Run(Sub()
                   Ui.Become("alice", fresh:=True)
                   Dim info As New List(Of String)
                   Ui.Answer(Of Setup)(Sub(f)
                                           f.Button3.PerformClick()
                                           info.Add(f.InfoText.Text)
                                           f.CheckBox1.Checked = True
                                           f.SMTPlogname.Text = "alice@example.test"
                                           f.SMTPlogpas.Text = "alicepw"
                                           f.Button3.PerformClick()
                                           info.Add(f.InfoText.Text)
                                           f.SMTPlogpas.Text = "wrong"
                                           f.Button3.PerformClick()
                                           info.Add(f.InfoText.Text)
                                           f.Button2.PerformClick()
                                           info.Add(f.InfoText.Text)
                                           f.TextBoxPassword.Text = "wrong"
                                           f.Button2.PerformClick()
                                           info.Add(f.InfoText.Text)
                                           f.Cancel_Button.PerformClick()
                                       End Sub)
                   Ui.MainForm.SetupProgramToolStripMenuItem.PerformClick()
                   Assert.Contains("SMTP SERVER ADDRESS - OK", info(0))
                   Assert.Contains("220 mail.example.test ESMTP", info(0))
                   Assert.Contains("AUTHENTICATION PASSED", info(1))
                   Assert.Contains("AUTHENTICATION NOT PASSED", info(2))
                   Assert.StartsWith("POP SERVER WORKS", info(3))
                   Assert.Contains("ERROR: Invalid password", info(4))
               End Sub)
    End Sub

    ''' <summary>
    ''' The same address is added twice, so the second add must be refused with a message while
    ''' exactly one key mail reaches bob.
    ''' </summary>
    <Fact>
    Public Sub AddContact_SendsMyKeyOnceAndRefusesTheSameAddressAgain()
        Ui.Run(Sub()
                   Ui.Become("alice", fresh:=True)
                   Ui.EmptyMailbox("bob")
                   For i As Integer = 1 To 2
                       Ui.Answer(Of newcontact)(Sub(f)
                                                    f.Address.Text = "Bob@Example.test"
                                                    f.OK_Button.PerformClick()
                                                End Sub)
                       Ui.MainForm.ButtonAdd.PerformClick()
                   Next
                   Dim mails As List(Of String) = Ui.WaitForMail("bob", 1)
                   ' The pause gives any second key mail time to arrive before the single-mail
                   ' check.
                   Ui.Pause(1000)
                   Assert.Single(Ui.Mails("bob"))
                   Assert.Contains("Subject: Message contains KEY for Secure Messenger(www.product.example)Exchange", mails(0))
                   Assert.Contains("Contact list has already this address", Ui.Messages)
                   Dim row As DataGridViewRow = Ui.SelectRow(Ui.MainForm.DataGridViewContacts, "bob@example.test")
                   ' "Sent" marks a contact whose key request has gone out but whose key has not
                   ' yet come back.
                   Assert.Equal("Sent", row.Cells("Status:").Value)
               End Sub)
    End Sub

    ''' <summary>
    ''' Pair runs a whole key exchange. After it, both sides must show the other with status OK, bob
    ''' must hold one .cer file, and alice's mailbox must be empty.
    ''' </summary>
    <Fact>
    Public Sub KeyExchange_BothSidesEndWithTheOthersKey()
        Ui.Run(Sub()
                   Dim asked As String = ""
                   ' The callback reads the Exchange form that asks about alice's key.
                   Ui.Pair("alice", "bob", Sub(f) asked = f.Label1.Text & " | " & f.Label7.Text)
                   Assert.Equal("You have received a public key from alice@example.test | E-mail: alice@example.test", asked)
                   Assert.Equal("OK", Ui.SelectRow(Ui.MainForm.DataGridViewContacts, "bob@example.test").Cells("Status:").Value)
                   Assert.Empty(Ui.Unexpected)
                   Ui.Become("bob")
                   Assert.Equal("OK", Ui.SelectRow(Ui.MainForm.DataGridViewContacts, "alice@example.test").Cells("Status:").Value)
                   Assert.Single(Directory.GetFiles(Ui.WorkFolder("bob") & "/keys", "*.cer"))
                   Assert.Empty(Ui.Mails("alice"))

                   ' The Exchange button asks for the key again, and the contact sends it.
                   Ui.Become("alice")
                   ' With bob's row selected, Exchange mails a request. On bob's receive it shows
                   ' as a re-send request, and OK answers it with a key mail.
                   Ui.SelectRow(Ui.MainForm.DataGridViewContacts, "bob@example.test")
                   Ui.MainForm.Exchange.PerformClick()
                   Ui.WaitForMail("bob", 1)
                   Ui.Become("bob")
                   Ui.Answer(Of Exchange)(Sub(f)
                                              asked = f.Label1.Text
                                              f.OK_Button.PerformClick()
                                          End Sub)
                   Ui.MainForm.ButtonSR.PerformClick()
                   Assert.Equal(" The recipient alice@example.test is requesting that you to send him your public key again", asked)
                   ' The answer to a request carries the "Don't Reply" subject.
                   Assert.Contains("Subject: Message contains KEY for Secure Messenger(www.product.example)Don't Reply", Ui.WaitForMail("alice", 1)(0))

                   ' A key that answers no request of Alice's is shown to her before it is kept.
                   Ui.EmptyMailbox("alice")
                   ' Carol sends a key with the same "Don't Reply" subject, but alice never asked
                   ' for it. Alice is asked first, and Cancel keeps carol out of the contacts.
                   Ui.Become("carol", fresh:=True)
                   Dim carolKey() As Byte = MakeCert.GetCertificate(RegistryOp.LoadFromreg(1)).Export(Security.Cryptography.X509Certificates.X509ContentType.Cert)
                   SMTP.SendKey(carolKey, Ui.Address("alice"), "Message contains KEY for Secure Messenger(www.product.example)Don't Reply")
                   Ui.WaitForMail("alice", 1)
                   Ui.Become("alice")
                   Ui.Answer(Of Exchange)(Sub(f)
                                              asked = f.Label1.Text
                                              f.Cancel_Button.PerformClick()
                                          End Sub)
                   Ui.MainForm.ButtonSR.PerformClick()
                   Assert.Equal("You have received a public key from carol@example.test", asked)
                   Assert.Null(Ui.SelectRow(Ui.MainForm.DataGridViewContacts, "carol@example.test"))
               End Sub)
    End Sub

    ''' <summary>
    ''' Removing a contact that has a key must delete its .cer file and its certificate in the
    ''' store. Removing a contact without a key must also work, and the empty list must remain empty
    ''' after a restart.
    ''' </summary>
    <Fact>
    Public Sub RemoveContact_WithAndWithoutAKey()
        Ui.Run(Sub()
                   Ui.Pair("alice", "bob")
                   Ui.Answer(Of newcontact)(Sub(f)
                                                f.Address.Text = "carol@example.test"
                                                f.OK_Button.PerformClick()
                                            End Sub)
                   Ui.MainForm.ButtonAdd.PerformClick()
                   ' The "Number:" column holds the contact's key thumbprint, which
                   ' CheckCertificate looks up in the store.
                   Dim bobKey As String = Ui.SelectRow(Ui.MainForm.DataGridViewContacts, "bob@example.test").Cells("Number:").Value
                   ' This removes bob's row, which SelectRow selected on the line above.
                   Ui.MainForm.ButtonRemove.PerformClick()
                   Ui.SelectRow(Ui.MainForm.DataGridViewContacts, "carol@example.test")
                   Ui.MainForm.ButtonRemove.PerformClick()
                   Assert.Empty(Ui.MainForm.DataGridViewContacts.Rows)
                   Assert.Empty(Directory.GetFiles(Ui.WorkFolder("alice") & "/keys"))
                   Assert.False(MakeCert.CheckCertificate(bobKey))
                   Ui.StartMain()
                   Assert.Empty(Ui.MainForm.DataGridViewContacts.Rows)
               End Sub)
    End Sub

    ''' <summary>
    ''' Clears all three mailboxes, has a fresh bob send one plain mail to alice, and waits for it
    ''' to arrive. Only then does alice start fresh, so her receive finds exactly that mail.
    ''' </summary>
    Private Shared Sub SendPlainMailToAlice()
        Ui.Become("bob", fresh:=True)
        Ui.EmptyMailbox("alice")
        Ui.EmptyMailbox("bob")
        Ui.EmptyMailbox("carol")
        ' SendMessage reports success with True.
        Assert.True(SMTP.SendMessage("Hello Alice, lunch on Friday?", "Lunch", "alice@example.test"))
        Ui.WaitForMail("alice", 1)
        Ui.Become("alice", fresh:=True)
    End Sub

    ''' <summary>
    ''' One receive must handle a plain mail three ways: an automated reply to bob, a forward to
    ''' carol with its subject and text kept, and removal from alice's mailbox.
    ''' </summary>
    <Fact>
    Public Sub PlainMail_IsAnsweredForwardedAndTakenFromTheMailbox()
        Ui.Run(Sub()
                   SendPlainMailToAlice()
                   Ui.MainForm.ButtonSR.PerformClick()
                   Assert.Contains("Subject: Automated Reply from Secure Messenger", Ui.WaitForMail("bob", 1)(0))
                   Dim forwarded As String = Ui.WaitForMail("carol", 1)(0)
                   Assert.Contains("Subject: Lunch", forwarded)
                   Assert.Contains("Hello Alice, lunch on Friday?", forwarded)
                   ' MIME-Version must start a line of its own in the forwarded mail.
                   Assert.Contains(vbLf & "MIME-Version: 1.0", forwarded)
                   Assert.Empty(Ui.Mails("alice"))
               End Sub)
    End Sub

    <Fact>
    Public Sub PlainMail_WithNoForwardAddress_StaysAndTheReceiveEnds()
        Ui.Run(Sub()
                   SendPlainMailToAlice()
                   ' Setting 11 holds the forward address, and clearing it leaves the plain mail
                   ' with nowhere to go.
                   RegistryOp.SaveInreg("", 11)
                   Ui.MainForm.ButtonSR.PerformClick()
                   ' The setup message must appear exactly once. The mail must stay in alice's
                   ' mailbox, nothing may be forwarded, and the receive button must be enabled
                   ' again.
                   Assert.Single(Ui.Messages, Function(m) m.StartsWith("Please go to SETUP PROGRAM and enter e-mail address"))
                   Assert.Single(Ui.Mails("alice"))
                   Assert.Empty(Ui.Mails("carol"))
                   Assert.True(Ui.MainForm.ButtonSR.Enabled)
               End Sub)
    End Sub

    ''' <summary>
    ''' With a 200 ms interval, the timer must send and receive just as the button does: the plain
    ''' mail is forwarded to carol and removed from alice's mailbox.
    ''' </summary>
    <Fact>
    Public Sub Timer_SendsAndReceivesAsTheButtonDoes()
        Ui.Run(Sub()
                   SendPlainMailToAlice()
                   Ui.MainForm.Timer1.Interval = 200
                   Ui.MainForm.Timer1.Start()
                   Dim forwarded As List(Of String) = Ui.WaitForMail("carol", 1)
                   ' The timer is stopped as soon as the forward arrives, so later ticks cannot
                   ' change the mailboxes the assertions check.
                   Ui.MainForm.Timer1.Stop()
                   Assert.Single(forwarded)
                   Assert.Empty(Ui.Mails("alice"))
               End Sub)
    End Sub
End Class
