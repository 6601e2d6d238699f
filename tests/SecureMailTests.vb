Imports SecureMessenger

''' <summary>
''' Every test body runs through Ui.Run on one shared UI thread. A dialog is handled only if its
''' Ui.Answer is queued before the click that opens it. Otherwise Ui's timer closes it after more
''' than 20 ticks of 150 ms, about three seconds, and lists its type in Ui.Unexpected.
''' </summary>
Public Class SecureMailTests
    ''' <summary>
    ''' Holds the attachment paths from the latest AliceSendsBobAMail call in the same test. Later
    ''' steps overwrite files(0) and derive names from files(1), so they depend on that call having
    ''' run first.
    ''' </summary>
    Private Shared files() As String

    ''' <summary>The next NewMail is answered with the subject, the files and a note written in CreateTxt.</summary>
    Private Shared Sub Compose(ByVal subject As String, ByVal note As String, ByVal attachments() As String)
        ' Answers are matched by form type name, the first one queued for that type. The NewMail
        ' answer clicks CreateDocument, which opens CreateTxt. Ui runs each answer through
        ' BeginInvoke, so the CreateTxt answer queued next still applies to that nested dialog.
        Ui.Answer(Of NewMail)(Sub(f)
                                  f.MailSubject.Text = subject
                                  f.FilesList.Items.AddRange(attachments)
                                  f.CreateDocument.PerformClick()
                                  f.OK_Button.PerformClick()
                              End Sub)
        Ui.Answer(Of CreateTxt)(Sub(f)
                                    f.TextBox1.Text = note
                                    f.OK_Button.PerformClick()
                                End Sub)
    End Sub

    ''' <summary>Alice and Bob hold each other's keys; Alice writes a note and attaches two files.</summary>
    Private Shared Sub AliceSendsBobAMail(Optional ByVal byDoubleClick As Boolean = False)
        Ui.Pair("alice", "bob")
        ' Now.Ticks gives each run its own folder, so files from an earlier run never mix with
        ' this one.
        Dim folder As String = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "files" & Now.Ticks)
        Directory.CreateDirectory(folder)
        ' VB array bounds are inclusive, so this is 20001 bytes. Seed 7 makes the content the same
        ' on every run.
        Dim data(20000) As Byte
        Dim random As New Random(7)
        random.NextBytes(data)
        File.WriteAllBytes(folder & "/report.bin", data)
        File.WriteAllText(folder & "/plan.txt", "Step 1" & vbCrLf & "Step 2")
        files = {folder & "/report.bin", folder & "/plan.txt"}
        Compose("Quarterly report", "Hello Bob, the figures are attached.", files)
        ' SelectRow returns Nothing when no first cell matches. The double-click branch would then
        ' fail on row.Index.
        Dim row As DataGridViewRow = Ui.SelectRow(Ui.MainForm.DataGridViewContacts, "bob@example.test")
        If byDoubleClick Then Ui.DoubleClick(Ui.MainForm.DataGridViewContacts, row) Else Ui.MainForm.ButtonNew.PerformClick()
        ' Polls the POP3 mailbox up to 240 times, 250 ms apart (about a minute). It returns
        ' whatever it found even if the count was never reached.
        Ui.WaitForMail("bob", 1)
    End Sub

    ''' <summary>Bob's Send/Receive takes Alice's mail; it is made the current row.</summary>
    Private Shared Sub BobReceives()
        ' Become stores alice's 14 registry settings, restores bob's saved ones and starts the
        ' program as bob.
        Ui.Become("bob")
        Ui.MainForm.ButtonSR.PerformClick()
        Ui.SelectRow(Ui.MainForm.EmailsGridView, "alice@example.test")
    End Sub

    ''' <summary>
    ''' Queues a View answer that records the note text followed by the listed file names, then runs
    ''' open. If open never shows a View, the result stays Nothing and the answer stays queued for a
    ''' later View.
    ''' </summary>
    Private Shared Function Read(ByVal open As Action) As String()
        Dim seen() As String = Nothing
        Ui.Answer(Of View)(Sub(f)
                               seen = {f.TextNote.Text}.Concat(f.FilesList.Items.Cast(Of String)()).ToArray()
                               f.OK_Button.PerformClick()
                           End Sub)
        ' The answer runs while open is blocked on the modal View, so seen is filled by the time
        ' open returns.
        open()
        Return seen
    End Function

    <Fact>
    Public Sub NewMail_GoesOutSignedAndEncryptedAndIsListedAsSent()
        Ui.Run(Sub()
                   AliceSendsBobAMail()
                   ' Index 0 is the first mail the POP3 server lists, which is the only one so
                   ' far.
                   Dim mail As String = Ui.Mails("bob")(0)
                   ' The mail must be an S/MIME envelope, and neither the subject nor the note may
                   ' appear in clear text in the raw mail.
                   Assert.Contains("Content-Type: application/pkcs7-mime;", mail)
                   Assert.DoesNotContain("Quarterly report", mail)
                   Assert.DoesNotContain("Hello Bob", mail)
                   Dim sent As DataGridViewRow = Ui.SelectRow(Ui.MainForm.SentGridView, "bob@example.test")
                   ' Cells are looked up by column name, and the names include the trailing colon.
                   Assert.Equal({"Quarterly report", "Sent"}, {sent.Cells("Subject:").Value, sent.Cells("Status:").Value})
                   ' Each accepted mail leaves one file in the sender's outbox. The later count of
                   ' 2 relies on the refused mail leaving none.
                   Assert.Single(Directory.GetFiles(Ui.WorkFolder("alice") & "/outbox"))

                   ' A mail the server refuses (over its size limit) is said so and not kept as sent.
                   Dim big(900000) As Byte
                   ' 900001 random bytes overwrite report.bin, so only this one attachment makes
                   ' the mail too large.
                   Call New Random(8).NextBytes(big)
                   File.WriteAllBytes(files(0), big)
                   Compose("Too big", "", {files(0)})
                   Ui.MainForm.ButtonNew.PerformClick()
                   Assert.Contains("Please verify your SMTP settings, message has not been sent", Ui.Messages)
                   ' The refused mail adds no row, so the sent list still holds only the first
                   ' mail.
                   Assert.Single(Ui.MainForm.SentGridView.Rows)

                   ' More than a hundred files go into one mail.
                   Dim many() As String = Enumerable.Range(1, 101).Select(Function(n) files(1) & n).ToArray()
                   For Each name As String In many
                       File.WriteAllText(name, name)
                   Next
                   Compose("Many files", "", many)
                   Ui.MainForm.ButtonNew.PerformClick()
                   ' The refused mail never reached bob, so his second mail must be the 101-file
                   ' one.
                   Assert.Equal(2, Ui.WaitForMail("bob", 2).Count)
                   Assert.Equal(2, Directory.GetFiles(Ui.WorkFolder("alice") & "/outbox").Length)
               End Sub)
    End Sub

    <Fact>
    Public Sub NewMail_ByDoubleClickOnAContact_AndRefusedForAContactWithoutKey()
        Ui.Run(Sub()
                   AliceSendsBobAMail(byDoubleClick:=True)
                   ' Exactly one mail arrives, so the double-click sends once, not twice.
                   Assert.Single(Ui.Mails("bob"))
                   ' Carol is added by address only. She never sends a key back, so alice holds
                   ' none for her.
                   Ui.Answer(Of newcontact)(Sub(f)
                                                f.Address.Text = "carol@example.test"
                                                f.OK_Button.PerformClick()
                                            End Sub)
                   Ui.MainForm.ButtonAdd.PerformClick()
                   Ui.SelectRow(Ui.MainForm.DataGridViewContacts, "carol@example.test")
                   Ui.MainForm.ButtonNew.PerformClick()
                   Assert.Contains("Please, receive respond key from your contact person first", Ui.Messages)
                   ' The double-click path refuses with its own wording, different from the NEW
                   ' E-MAIL button's message.
                   Ui.DoubleClick(Ui.MainForm.DataGridViewContacts, Ui.SelectRow(Ui.MainForm.DataGridViewContacts, "carol@example.test"))
                   Assert.Contains("You have not received a key from this contact", Ui.Messages)
                   ' No dialog went unanswered, so neither refusal opened NewMail or any other
                   ' unexpected form.
                   Assert.Empty(Ui.Unexpected)
               End Sub)
    End Sub

    <Fact>
    Public Sub Receive_DecryptsListsAndConfirmsDelivery()
        Ui.Run(Sub()
                   AliceSendsBobAMail()
                   ' The raw mail is captured before bob's receive removes it from the server.
                   Dim served As String = Ui.Mails("bob")(0)
                   Ui.Become("bob")
                   ' With no forward address the mail is taken from the mailbox once it is dealt with.
                   RegistryOp.SaveInreg("", 11)
                   Ui.MainForm.ButtonSR.PerformClick()
                   Assert.Empty(Ui.Mails("bob"))
                   Dim received As DataGridViewRow = Ui.SelectRow(Ui.MainForm.EmailsGridView, "alice@example.test")
                   Assert.Equal({"Quarterly report", "Decrypted"}, {received.Cells("Subject:").Value, received.Cells("Type:").Value})
                   ' The decrypted mail is stored as exactly one .eml file in bob's emails folder.
                   Dim saved As String = Assert.Single(Directory.GetFiles(Ui.WorkFolder("bob") & "/emails", "*.eml"))
                   ' Only the first line is compared: the stored file begins as the served mail
                   ' did.
                   Assert.Equal(served.Split(CChar(vbLf))(0), File.ReadAllLines(saved)(0))
                   ' Bob's receive sends alice a confirmation whose subject names bob's address.
                   Assert.Contains("Subject: Secure Messenger Delivery Confirmation, bob@example.test,", Ui.WaitForMail("alice", 1)(0))
                   Ui.Become("alice")
                   Ui.MainForm.ButtonSR.PerformClick()
                   ' Alice's receive takes the confirmation and changes the sent row's status.
                   Assert.Equal("Delivered", Ui.SelectRow(Ui.MainForm.SentGridView, "bob@example.test").Cells("Status:").Value)
                   ' StartMain replaces the three DataTables and reopens the window, so this check
                   ' shows the status was kept outside memory.
                   Ui.StartMain()
                   Assert.Equal("Delivered", Ui.SelectRow(Ui.MainForm.SentGridView, "bob@example.test").Cells("Status:").Value)
               End Sub)
    End Sub

    <Fact>
    Public Sub Read_ShowsTheNoteAndFilesAndOpensAChosenFile()
        Ui.Run(Sub()
                   AliceSendsBobAMail()
                   BobReceives()
                   ' The View lists the note first, then the attachments by file name without
                   ' their folder.
                   Dim expected() As String = {"Hello Bob, the figures are attached.", "report.bin", "plan.txt"}
                   Assert.Equal(expected, Read(Sub() Ui.MainForm.Button1.PerformClick()))
                   Dim row As DataGridViewRow = Ui.SelectRow(Ui.MainForm.EmailsGridView, "alice@example.test")
                   Assert.Equal(expected, Read(Sub() Ui.DoubleClick(Ui.MainForm.EmailsGridView, row)))
                   Dim opened As String = ""
                   ' The temp file is read while View is still open, because after OK it must be
                   ' gone.
                   Ui.Answer(Of View)(Sub(f)
                                          f.FilesList.SelectedItem = "plan.txt"
                                          f.OpenFile.PerformClick()
                                          opened = File.ReadAllText(Main.tempfile)
                                          f.OK_Button.PerformClick()
                                      End Sub)
                   Ui.MainForm.Button1.PerformClick()
                   Assert.Equal("Step 1" & vbCrLf & "Step 2", opened)
                   Assert.False(File.Exists(Main.tempfile))
               End Sub)
    End Sub

    <Fact>
    Public Sub SaveAttachments_WritesTheFilesByteForByte()
        Ui.Run(Sub()
                   AliceSendsBobAMail()
                   BobReceives()
                   Dim target As String = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "saved" & Now.Ticks)
                   Directory.CreateDirectory(target)
                   ' Sets the dialog's path and queues an answer for the folder dialog's form, so
                   ' SAVE ATTACHMENTS writes into target.
                   Ui.AnswerFolder(Ui.MainForm.FolderBrowserDialog1, target)
                   Ui.MainForm.Button2.PerformClick()
                   Assert.Equal(File.ReadAllBytes(files(0)), File.ReadAllBytes(target & "/report.bin"))
                   Assert.Equal(File.ReadAllBytes(files(1)), File.ReadAllBytes(target & "/plan.txt"))
                   ' Besides the attachments, the note is written as temp.txt.
                   Assert.Equal("Hello Bob, the figures are attached.", File.ReadAllText(target & "/temp.txt"))
               End Sub)
    End Sub

    <Fact>
    Public Sub Reply_QuotesTheNoteAndReachesTheSender()
        Ui.Run(Sub()
                   AliceSendsBobAMail()
                   BobReceives()
                   ' Waits until the local mail queue is empty, then deletes alice's mails. This
                   ' keeps bob's delivery confirmation from being taken for the reply below.
                   Ui.EmptyMailbox("alice")
                   Dim compose() As String = Nothing
                   ' The prefilled subject, button text and address are captured before anything
                   ' is changed.
                   Ui.Answer(Of NewMail)(Sub(f)
                                             compose = {f.MailSubject.Text, f.CreateDocument.Text, f.ToAddress.Text}
                                             f.CreateDocument.PerformClick()
                                             f.OK_Button.PerformClick()
                                         End Sub)
                   Ui.Answer(Of CreateTxt)(Sub(f)
                                               ' Appending keeps the text CreateTxt opened with,
                                               ' which is the note of the mail being answered.
                                               f.TextBox1.Text &= vbCrLf & "Thanks, Bob"
                                               f.OK_Button.PerformClick()
                                           End Sub)
                   Ui.MainForm.ReplyBut.PerformClick()
                   Assert.Equal({"RE: Quarterly report", "REPLY", "alice@example.test"}, compose)
                   ' The reply's subject, like the note, does not appear in the raw mail.
                   Assert.DoesNotContain("Quarterly report", Ui.WaitForMail("alice", 1)(0))
                   Ui.Become("alice")
                   Ui.MainForm.ButtonSR.PerformClick()
                   Dim row As DataGridViewRow = Ui.SelectRow(Ui.MainForm.EmailsGridView, "bob@example.test")
                   Assert.Equal("RE: Quarterly report", row.Cells("Subject:").Value)
                   ' The reply has no attachments, so Read returns only the note: bob's quoted
                   ' text plus the added line.
                   Assert.Equal({"Hello Bob, the figures are attached." & vbCrLf & "Thanks, Bob"}, Read(Sub() Ui.MainForm.Button1.PerformClick()))

                   ' A mail from someone who is no longer a contact cannot be answered.
                   Ui.SelectRow(Ui.MainForm.DataGridViewContacts, "bob@example.test")
                   ' Removes bob from alice's contacts while his mail stays listed.
                   Ui.MainForm.ButtonRemove.PerformClick()
                   Ui.SelectRow(Ui.MainForm.EmailsGridView, "bob@example.test")
                   Ui.MainForm.ReplyBut.PerformClick()
                   Assert.Contains("Please, add a contact first", Ui.Messages)
               End Sub)
    End Sub

    <Fact>
    Public Sub DeliveredMail_OpensForItsSenderAndIsResent()
        Ui.Run(Sub()
                   AliceSendsBobAMail()
                   BobReceives()
                   ' Waits for the delivery confirmation so alice's receive below takes it.
                   Ui.WaitForMail("alice", 1)
                   Ui.Become("alice")
                   Ui.MainForm.ButtonSR.PerformClick()
                   Dim expected() As String = {"Hello Bob, the figures are attached.", "report.bin", "plan.txt"}
                   Ui.SelectRow(Ui.MainForm.SentGridView, "bob@example.test")
                   Assert.Equal(expected, Read(Sub() Ui.MainForm.Button3.PerformClick()))
                   ' After a restart, the sent mail still opens from data kept on disk.
                   Ui.StartMain()
                   Ui.SelectRow(Ui.MainForm.SentGridView, "bob@example.test")
                   Assert.Equal(expected, Read(Sub() Ui.MainForm.Button3.PerformClick()))
                   Ui.MainForm.ButtonResent.PerformClick()
                   Ui.WaitForMail("bob", 1)
                   BobReceives()
                   ' Bob's list holds the original mail and the resent copy, both with the same
                   ' subject.
                   Assert.Equal(2, Ui.MainForm.EmailsGridView.Rows.Count)
                   Assert.All(Ui.MainForm.EmailsGridView.Rows.Cast(Of DataGridViewRow), Sub(r) Assert.Equal("Quarterly report", r.Cells("Subject:").Value))
               End Sub)
    End Sub

    <Fact>
    Public Sub AMailForAReplacedKey_NamesThatKeyOnReceiveAndOnOpen()
        Ui.Run(Sub()
                   Ui.Pair("alice", "bob")
                   Ui.Become("bob")
                   ' Bob's mail to alice carries a note and no files.
                   Compose("Plans", "Hello Alice", New String() {})
                   Ui.SelectRow(Ui.MainForm.DataGridViewContacts, "alice@example.test")
                   Ui.MainForm.ButtonNew.PerformClick()
                   Ui.WaitForMail("alice", 1)
                   Ui.Become("alice")
                   ' Three answers are queued for the key-replacement chain the menu item opens:
                   ' remove the old key, create a new one, confirm its data.
                   Ui.Answer(Of CertDialog)(Sub(f) f.REMOVE_Button.PerformClick())
                   Ui.Answer(Of SetupCert)(Sub(f) f.CreateKey.PerformClick())
                   Ui.Answer(Of CertificateData)(Sub(f) f.OK_Button.PerformClick())
                   Ui.MainForm.SetupCertificatesToolStripMenuItem.PerformClick()
                   ' Polls setting 1 until it is no longer "new", up to 40 rounds of 500 ms,
                   ' calling MakeCert.SaveCert each round.
                   Ui.WaitForKey()
                   Dim shown As New List(Of String)
                   ' The receive reports that the mail needs the replaced key and names it.
                   Ui.Answer(Of WrongMess2)(Sub(f)
                                                shown.Add(f.Label5.Text & ", " & f.Label7.Text)
                                                f.OK_Button.PerformClick()
                                            End Sub)
                   Ui.MainForm.ButtonSR.PerformClick()
                   Ui.StartMain()
                   ' After a restart the mail that could not be read is still listed as Encrypted.
                   Assert.Equal("Encrypted", Ui.SelectRow(Ui.MainForm.EmailsGridView, "bob@example.test").Cells("Type:").Value)
                   Ui.Answer(Of NeedKey)(Sub(f)
                                             shown.Add(f.Label5.Text & ", " & f.Label7.Text)
                                             f.OK_Button.PerformClick()
                                         End Sub)
                   Ui.MainForm.Button1.PerformClick()
                   ' Both dialogs show the same name and address. Become made the name "Alice
                   ' Tester" by proper-casing the user name.
                   Assert.Equal({"Name: Alice Tester, E-mail: alice@example.test", "Name: Alice Tester, E-mail: alice@example.test"}, shown)
               End Sub)
    End Sub

    <Fact>
    Public Sub DeleteMail_AndResetDataFilesRebuildsTheLists()
        Ui.Run(Sub()
                   AliceSendsBobAMail()
                   BobReceives()
                   ' The lists are rebuilt from the stored files, and the mail and the contact
                   ' come back intact.
                   Ui.MainForm.ResetDataFilesToolStripMenuItem.PerformClick()
                   Assert.Equal("Quarterly report", Ui.SelectRow(Ui.MainForm.EmailsGridView, "alice@example.test").Cells("Subject:").Value)
                   Assert.Equal("OK", Ui.SelectRow(Ui.MainForm.DataGridViewContacts, "alice@example.test").Cells("Status:").Value)
                   Ui.MainForm.ButtonDelete.PerformClick()
                   Assert.Empty(Ui.MainForm.EmailsGridView.Rows)
                   ' DELETE removes the stored .eml as well as the row, so a restart lists
                   ' nothing.
                   Assert.Empty(Directory.GetFiles(Ui.WorkFolder("bob") & "/emails"))
                   Ui.StartMain()
                   Assert.Empty(Ui.MainForm.EmailsGridView.Rows)
               End Sub)
    End Sub

    <Fact>
    Public Sub AMailThatIsNoEncryptedStructure_IsReportedAndDeletedOnOK()
        Ui.Run(Sub()
                   Ui.Pair("alice", "bob")
                   ' This mail is sent through SMTP.SendMyemail directly, unencrypted, with a body
                   ' that is not S/MIME.
                   Main.Myemail = New Email With {._From = "alice@example.test", ._To = "bob@example.test", ._Subject = "Broken",
                                                  ._Date = Format(Now, "d MMM yyyy HH:mm:ss"), ._CC = "", ._Received = "", ._AttachmentName = "",
                                                  ._AttachmentBody = System.Text.Encoding.ASCII.GetBytes("This is no S/MIME body!" & vbCrLf)}
                   Assert.True(SMTP.SendMyemail(Main.Myemail))
                   ' Base64 text that is no S/MIME message either.
                   Main.Myemail._AttachmentBody = System.Text.Encoding.ASCII.GetBytes("YSxi" & vbCrLf)
                   Assert.True(SMTP.SendMyemail(Main.Myemail))
                   ' A mail from another program, whose text ends without an empty line.
                   Using client As New Net.Sockets.TcpClient("localhost", 25), reader As New StreamReader(client.GetStream()), writer As New StreamWriter(client.GetStream())
                       writer.AutoFlush = True
                       reader.ReadLine()
                       For Each line As String In {"HELO test", "MAIL FROM:<alice@example.test>", "RCPT TO:<bob@example.test>", "DATA",
                                                   "From: <alice@example.test>" & vbCrLf & "Date: " & Main.Myemail._Date & vbCrLf & "Content-Type: application/pkcs7-mime;" & vbCrLf & vbCrLf & "AAAA" & vbCrLf & ".", "QUIT"}
                           writer.Write(line & vbCrLf)
                           reader.ReadLine()
                       Next
                   End Using
                   ' All three broken mails must be in bob's mailbox before his receive runs.
                   Ui.WaitForMail("bob", 3)
                   Dim warnings As New List(Of String)
                   ' Two ATTENTION answers are queued, one for each mail expected to be reported
                   ' as a wrong structure.
                   For i As Integer = 1 To 2
                       Ui.Answer(Of ATTENTION)(Sub(f)
                                                   warnings.Add(f.Label1.Text & f.Label4.Text)
                                                   f.OK_Button.PerformClick()
                                               End Sub)
                   Next
                   Ui.Answer(Of WrongMess2)(Sub(f) f.Cancel_Button.PerformClick())
                   Ui.Become("bob")
                   ' Clearing first means any message box shown during the receive would be
                   ' counted.
                   Ui.Messages.Clear()
                   Ui.MainForm.ButtonSR.PerformClick()
                   Assert.Empty(Ui.Messages)
                   Assert.Equal(2, warnings.Count)
                   ' Each warning joins Label1 and Label4.
                   Assert.All(warnings, Sub(w) Assert.StartsWith("Wrong encrypted structure in email File - ", w))
                   Assert.Empty(Directory.GetFiles(Ui.WorkFolder("bob") & "/emails"))
                   Assert.Empty(Ui.MainForm.EmailsGridView.Rows)
               End Sub)
    End Sub
End Class
