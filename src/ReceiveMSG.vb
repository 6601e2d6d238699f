Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography
Imports System.IO

Public Class ReceiveMSG
    Private Const conf_message As String = "Secure Messenger Delivery Confirmation"
    Private Const justreply As String = "Automated Reply from Secure Messenger"
    Dim pb As Single
    Dim stp As Single
    Dim targetDirectory As String
    Dim test As String
    Dim Strarr() As String
    Dim i As Integer
    Dim messCount As Integer
    Dim j As Integer
    Dim messages1 As Integer
    Dim msg() As Byte
    Dim tmp, extn, fname As String
    Dim keyinfo As Decryption.SignInfo
    Dim tmpfile As String
    Dim keyFolder As String
    Dim EmailH As EmailHeader
    Dim ReceivedEmail As Email
    Dim row As DataRow
    ''' <summary>
    ''' Checks the Pop3 box of the user
    ''' Receive maill calls other procedures and functions
    ''' After checking Pop3 box receive mail updates all items on main form
    ''' </summary>

    Public Sub ReceiveMSG_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Main.ShowError = False
            keyFolder = Main.KeysFolder
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'Connects to the mail box we get messages1 - number of the messages
            messages1 = POP3.connect()
            'if 0 then exists from sub
            If messages1 < 1 Then
                Me.DialogResult = DialogResult.Cancel
                POP3.POPQuit()
                Me.Close()
                'Reports that there were no mail received
                Main.StatusLabel1.Text = "No E-Mail received " & Format(Now, "HH:mm:ss")
                Exit Sub
            End If
            'If we have messages received them
            Me.Show()
            Application.DoEvents()
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'Get file directory from Registry
            targetDirectory = RegistryOp.LoadFromreg(1)
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'Display progress of the downloading messages in progress bar 
            stp = 100 / messages1
            pb = 0
            ProgressBar1.Value = Int(pb)
            Do
                'Each message will be received by GetMessage() function and Saved into Temp folder 
                'under random name - temp.eml
                messCount = 1
                Label1.Text = "Downloaded message - " & messCount & " of " & messages1
                Me.BringToFront()
                Application.DoEvents()
                'GetMessage() function saves each message into temp folder which will be translated
                'in email strucure with ability to save Attachement. We get it by reference.
                If POP3.GetMessage(messCount) = False Then Exit Do

                '================================================================================================================
                ' Check Get 11-Storege Fields:Forward unencrupted ti: " to forward any message that
                ' does not come as a Key or a Confirmation
                If RegistryOp.LoadFromreg(11) <> "" Then
                    POP3.DeleteMessage(messCount)
                End If
                POP3.POPQuit()

                pb = pb + stp
                If pb > 100 Then pb = 100
                ProgressBar1.Value = Int(pb)
                ProgressBar1.Refresh()
                Application.DoEvents()
                '-----------------------------------------------------------------------------------------------------
                tmpfile = Main.TempEmail
                'We translate header in order check the items below for appropriate actions
                EmailH = POP3.TranslateHeader(tmpfile)
                'We compare first 62 character of the subject with of "Message contains KEY for Secure Messenger"
                'If this comparing shows that lines match we have a key to process and go inside the if KeyProc()
                If EmailH._Subject.Length >= Main.keysubject.Length AndAlso EmailH._Subject.Substring(0, Main.keysubject.Length) = Main.keysubject Then
                    KeyProc()
                    ' Delete received mails xml to allow update with a new key
                    If My.Computer.FileSystem.FileExists(Main.Tempfolder & Main.ReceivedEmailsXML) Then My.Computer.FileSystem.DeleteFile(Main.Tempfolder & Main.ReceivedEmailsXML)
                    Main.UpdateMailsList()
                Else
                    'Else If it is not a key in the next if statement we compare first 38 characters with "Secure Messenger Delivery Confirmation"
                    '==================================================================================================================================================
                    If EmailH._Subject.Length >= conf_message.Length AndAlso EmailH._Subject.Substring(0, conf_message.Length) = conf_message Then
                        Dim Iamount As Integer
                        Dim test As String
                        'Parsing subject field we check rest of the subject if it matches we have delivery confirmation to process
                        If EmailH._Subject.Substring(0, conf_message.Length) = conf_message Then
                            Strarr = Split(EmailH._Subject, ", ")
                            'We split subject and receive dispatched date
                            If Strarr.Length = 3 Then
                                test = "T="
                                tmp = Strarr(1)
                                test = test & tmp
                                tmp = ""
                                For Each ch As Char In Strarr(2)
                                    If ch <> " " Then
                                        If ch = ":" Or ch = "." Then ch = "-"
                                        tmp = tmp & ch
                                    End If
                                Next
                                test = test & "D=" & tmp

                                For iamount = 0 To Main.SentTable.Rows.Count - 1
                                    If Main.SentTable.Rows(iamount)("FName:") = Main.SentFolder & test & ".eml" Then
                                        Main.SentTable.Rows(iamount)("Status:") = "Delivered"
                                        Exit For
                                    End If
                                Next

                                Try
                                    My.Computer.FileSystem.RenameFile(Main.SentFolder & test & ".eml", test & "D.eml")
                                    Main.SentTable.Clear()
                                    Main.UpdateSentTable()
                                    Main.SentTable.WriteXml(Main.SentEmailsXML)
                                    Main.SentGridView.Update()
                                Catch ex As Exception
                                    MsgBox(ex.Message)
                                End Try
                                GoTo L0
                            End If
                        End If
                    End If

                    '===========================================================================
                    'This if statement checks either message KEY or confirmation. The rest 
                    'of the messages form Pop3 box will be if check
                    If EmailH._type = "application/pkcs7-mime;" Then
                        tmpfile = POP3.SaveEmailFile(EmailH)
                        'From translated segment we receive a structure of ReceivedEmail type where all fileds of the message are parced
                        'After file is saved the structure of the segment will be converted into email following a form of the original 
                        'message with decrypted attachment and body and will be suitable to save in gridview
                        ReceivedEmail = POP3.GetEmailStructure(tmpfile)
                        'CC field will hold only the "Structure" statement if function was unsuccessfull to build and the messages will 
                        'be delete in this case
                        If ReceivedEmail._CC = "Structure" Then
                        Else
                            Dim addrFound As Boolean = False
                            'Check whether addresse is in contact list
                            'If is not listed show informationabout key with hope that sender is truthful 
                            '=============================================================================
                            Dim frm As New WrongMess2  ' Will display informtion about address with detailsabout address from key, imformation box allows saving the address to addres book
                            Dim frm2 As New WrongMes ' Will display information only about D.Sender address without key
                            If ReceivedEmail._AttachmentBody Is Nothing Then
                                For j = 0 To Main.ContactsTable.Rows.Count - 1
                                    'Go through all addresses in contact listing and compare it with received
                                    If Main.ContactsTable.Rows(j)(0) = ReceivedEmail._From Then
                                        addrFound = True
                                        '================================================================================
                                        frm.Subject.Text = "Subject: " & ReceivedEmail._Subject
                                        frm.Label5.Text = "Name: " & Decryption.signerinfo.Sname
                                        frm.Label6.Text = "Company: " & Decryption.signerinfo.Scompany
                                        frm.Label7.Text = "E-mail: " & Decryption.signerinfo.Semail
                                        frm.Label10.Text = "City: " & Decryption.signerinfo.Scity
                                        frm.label8.Text = "State: " & Decryption.signerinfo.Sstate
                                        frm.label12.Text = "Country: " & Decryption.signerinfo.Scountry
                                        frm.Label11.Text = "Thumbprint: " & Decryption.signerinfo.SThumbprint
                                        Dim id As String = Main.ContactsTable.Rows(j)("FName:")
                                        Dim crt As X509Certificate2 = New X509Certificate2(Main.KeysFolder & id)
                                        keyinfo = MakeCert.keyinfo(crt)
                                        frm.Label5O.Text = "Name: " & keyinfo.Sname
                                        frm.Label6O.Text = "Company: " & keyinfo.Scompany
                                        frm.Label7O.Text = "E-mail: " & keyinfo.Semail
                                        frm.Label10O.Text = "City: " & keyinfo.Scity
                                        frm.Label8O.Text = "State: " & keyinfo.Sstate
                                        frm.Label12O.Text = "Country: " & keyinfo.Scountry
                                        frm.Label11O.Text = "Thumbprint: " & keyinfo.SThumbprint
                                        frm.ShowDialog()
                                        If frm.DialogResult = Windows.Forms.DialogResult.OK Then
                                            'Displays key information blocks for Key received on PC and the one on the list contacts
                                            'and allows save the address to ContactsTable and to xml file
                                            ExchangeYourKey(ReceivedEmail._From)
                                            Exit For
                                        Else
                                            'Delete Temp file of the email if user hit CANCEL
                                            If My.Computer.FileSystem.FileExists(tmpfile) Then My.Computer.FileSystem.DeleteFile(tmpfile)
                                        End If
                                        Exit For
                                    End If
                                Next
                                ' if dont have address in the contacts list
                                If addrFound = False Then
                                    frm2.Label1.Text &= vbCrLf & ReceivedEmail._From
                                    frm2.Subject.Text = "Subject: " & ReceivedEmail._Subject
                                    frm2.Label5.Text = "Name: " & Decryption.signerinfo.Sname
                                    frm2.Label6.Text = "Company: " & Decryption.signerinfo.Scompany
                                    frm2.Label7.Text = "E-mail: " & Decryption.signerinfo.Semail
                                    frm2.Label10.Text = "City: " & Decryption.signerinfo.Scity
                                    frm2.label8.Text = "State: " & Decryption.signerinfo.Sstate
                                    frm2.label12.Text = "Country: " & Decryption.signerinfo.Scountry
                                    frm2.Label11.Text = "Thumbprint: " & Decryption.signerinfo.SThumbprint
                                    frm2.ShowDialog()
                                    If frm2.DialogResult = Windows.Forms.DialogResult.OK Then
                                        'Displays key information blocks for Key received on PC and the one on the list contacts
                                        'and allows save the address to ContactsTable and to xml file
                                        ExchangeYourKey(ReceivedEmail._From)
                                        row = Main.ContactsTable.NewRow
                                        row("Address:") = ReceivedEmail._From
                                        row("Status:") = "Sent"
                                        row("FName:") = ""
                                        i = 0 'set i=1 if key dosent exist
                                        For j = 0 To Main.ContactsTable.Rows.Count - 1
                                            If Main.ContactsTable.Rows(j)(0) = ReceivedEmail._From Then
                                                i = 1
                                            End If
                                        Next
                                        If i = 0 Then  'if addres dosnt exist add it
                                            Main.ContactsTable.Rows.Add(row)
                                            'save update Contacts datatable and xml file 
                                            Main.ContactsTable.WriteXml(Main.XMLcontacts)
                                            'updater contacts form
                                            Main.UpdateContacts()
                                        End If
                                    Else
                                        If My.Computer.FileSystem.FileExists(tmpfile) Then My.Computer.FileSystem.DeleteFile(tmpfile)
                                    End If
                                End If
                                '================================================================================
                            Else
                                'now we will send confirmation email
                                '=============================================================================================
                                Dim Temp2 As String = "This is a delivery confirmation e-mail generated by  'SECURE MESSENGER'. DO NOT REPLY TO THIS EMAIL"
                                SMTP.SendMessage(Temp2, conf_message & ", " & EmailH._To & ", " & EmailH._Date, EmailH._From)

                                row = Main.EmailsTable.NewRow
                                row("From:") = ReceivedEmail._From
                                Dim des As New Simple3Des(ReceivedEmail._From)
                                row("Subject:") = des.DecryptData(ReceivedEmail._Subject)
                                row("Received:") = CDate(ReceivedEmail._Received)
                                row("Size:") = Math.Round((ReceivedEmail._AttachmentBody.Length / 1024), 2) & "Kb"
                                row("Type:") = Main.EmailGOODtype
                                row("FName:") = tmpfile
                                Main.EmailsTable.Rows.InsertAt(row, 0)
                                Main.EmailsTable.WriteXml(Main.ReceivedEmailsXML)
                                Main.EmailsGridView.Update()
                                My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Exclamation)
                                Main.StatusLabel1.Text = "Confirmation e-mail sent to " & ReceivedEmail._From
                            End If
                        End If

                        'Next all other messages as long the reply setup "Forward unencrupted to":
                        'is not empty will be auto replied and forwarded. 
                    Else
                        If NormalMessageProc() = False Then
                            ' The mail stays in the mailbox: end this receive rather than fetch it again.
                            POP3.connect()
                            Exit Do
                        End If
                    End If
                End If

L0:             Application.DoEvents()

                'This block checks the server for more messages
                messages1 = POP3.connect()
                ' Without a forward address the mail was not deleted above: it has been dealt with, delete it now.
                If RegistryOp.LoadFromreg(11) = "" And messages1 > 0 Then
                    POP3.DeleteMessage(messCount)
                    POP3.POPQuit()
                    messages1 = POP3.connect()
                End If
            Loop Until messages1 = 0

            'After loop is finished and server has no more messages to be downloaded 
            'we disconnect from the pop3 server with pop3.popquit() function. And start
            'timer to check server again in given time frame
            POP3.POPQuit()
            Main.Timer1.Start()
            Me.Close()
            'Goes back to MainForm form

        Catch ex As Exception
            MsgBox(ex.Message)
            POP3.POPQuit()
            Main.Timer1.Start()
            Me.Close()
        End Try
    End Sub
    Private Function NormalMessageProc() As Boolean
        Dim msg1 As New Email
        If EmailH._Subject = justreply Then
            Return True
        ElseIf RegistryOp.LoadFromreg(11) <> "" Then
            'Send automted reply and forward email without lost of dignity
            Dim temp2 As String = "This is an automated reply generated by 'SECURE MESSENGER'. DO NOT REPLY TO THIS EMAIL" & vbCrLf & vbCrLf & _
           "This e-mail account accepts only encrypted e-mails from trusted addresses. To read more about 100%" & vbCrLf & _
          "Transmitting e-mails that are encrypted from the moment they leave your PC, and can only be opened" & vbCrLf & _
         "by the recipient, please visit WWW.PRODUCT.EXAMPLE, and read about 'SECURE MESSENGER' the product " & vbCrLf & _
        "that gives you peace of mind for a small investment" & vbCrLf

            SMTP.SendMessage(temp2, justreply, EmailH._From)
            msg1._AttachmentBody = POP3.GetForwardBody(tmpfile)
            msg1._To = RegistryOp.LoadFromreg(11)
            msg1._From = EmailH._From
            msg1._Subject = EmailH._Subject
            msg1._AttachmentName = ""
            msg1._Date = Format(Now, "d MMM yyyy HH:mm:ss")
            msg1._Received = EmailH._Date
            'Forward that received unencrypted message to "Forward unencrupted to:" address
            SMTP.ForwardEmail(msg1)
            NormalMessageProc = True

            'Display auto reply message
            Main.StatusLabel1.Text = "Auto reply sent to " & msg1._To
            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Beep)
        Else
            'if "Forward unencrupted ti:" is no defined inform user about need to define
            MsgBox("Please go to SETUP PROGRAM and enter e-mail address" & vbCrLf & "in 'Forward unencrypt. e-mails to:' The program will forward" & vbCrLf & "all unsecured emails to anoter address")
            'This message will remain in the POP3 box until user define "Forward unencrupt to" email address
            Return False
        End If
    End Function
    Private Sub KeyProc()
        'Get Message from tmpfile, decrypt from smime and save the attachement(new key)
        'to contact list directory
        'Check if key already exist
        'If exist - compare it with new key 
        'If not exist add new key to directory 
        'and display information aboun new key
        msg = POP3.getencryptedbody(tmpfile)
        My.Computer.FileSystem.DeleteFile(tmpfile)
        Dim ClientCert As X509Certificate2 = New X509Certificate2(msg)
        If Not Main.ReceivedKeyExist(ClientCert) Then
            Dim frm As New Exchange
            keyinfo = MakeCert.keyinfo(ClientCert)
            ' Taken without asking only as the answer to this user's own request: a contact still "Sent", sending its own key.
            Dim asked As Boolean = False
            For j = 0 To Main.ContactsTable.Rows.Count - 1
                If LCase(Main.ContactsTable.Rows(j)(0)) = LCase(EmailH._From) And Main.ContactsTable.Rows(j)("Status:") = "Sent" Then asked = (LCase(keyinfo.Semail) = LCase(EmailH._From))
            Next
            If EmailH._Subject.Substring(Main.keysubject.Length) <> Main.donotreply Or Not asked Then
                frm.Label1.Text &= " " & EmailH._From
                frm.Label5.Text = "Name: " & keyinfo.Sname
                frm.Label6.Text = "Company: " & keyinfo.Scompany
                frm.Label7.Text = "E-mail: " & keyinfo.Semail
                frm.Label10.Text = "City: " & keyinfo.Scity
                frm.label8.Text = "State: " & keyinfo.Sstate
                frm.label12.Text = "Country: " & keyinfo.Scountry
                frm.Label11.Text = "Thumbprint: " & keyinfo.SThumbprint
                frm.ShowDialog()
            Else
                Main.StatusLabel1.Text = "Recepient key received from " & EmailH._From
                Main.StatusStrip1.Refresh()

                frm.DialogResult = Windows.Forms.DialogResult.OK
            End If
            If frm.DialogResult = Windows.Forms.DialogResult.OK Then

                tmp = keyinfo.Sname
                tmp = Replace(tmp, " ", "_")
                tmp = Replace(tmp, ".", "_")
                fname = tmp
                extn = "cer"
                tmp = fname & "." & extn
                j = 1
                Try
                    Do While My.Computer.FileSystem.FileExists(keyFolder & tmp)
                        tmp = fname & "(" & j & ")." & extn
                        j = j + 1
                    Loop
                    My.Computer.FileSystem.WriteAllBytes(keyFolder & tmp, msg, False)

                    If MakeCert.CheckCertificate(ClientCert.Thumbprint) = False Then

                        MakeCert.Mystore.Open(OpenFlags.ReadWrite)
                        MakeCert.Mystore.Add(ClientCert)
                        MakeCert.Mystore.Close()
                    End If

                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
                Try
                    For j = 0 To Main.ContactsTable.Rows.Count - 1
                        If Main.ContactsTable.Rows(j)(0) = keyinfo.Semail Then
                            MakeCert.RemoveCertificate(Main.ContactsTable.Rows(j)("Number:"))
                            tmp = Main.ContactsTable.Rows(j)("FName:")
                            If My.Computer.FileSystem.FileExists(Main.KeysFolder & tmp) Then
                                My.Computer.FileSystem.DeleteFile(Main.KeysFolder & tmp)
                            End If
                            Exit For
                        End If
                    Next
                    If My.Computer.FileSystem.FileExists(Main.ReceivedEmailsXML) Then
                        My.Computer.FileSystem.DeleteFile(Main.ReceivedEmailsXML)
                    End If
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
                Main.UpdateContacts()
                SendYourKey(keyinfo.Semail)
            End If
        Else
            If EmailH._Subject.Substring(Main.keysubject.Length) <> Main.donotreply Then

                Dim frm As New Exchange

                ' Extract information about certificate and populate form infotmation form for user
                ' to view all information about cert if user agrees continue exchange procedud
                ' If user disagree exit sub Procedure
                keyinfo = MakeCert.keyinfo(ClientCert)
                frm.Label1.Text = " The recipient " & EmailH._From & " is requesting that you to send him your public key again"
                frm.Label5.Text = "Name: " & keyinfo.Sname
                frm.Label6.Text = "Company: " & keyinfo.Scompany
                frm.Label7.Text = "E-mail: " & keyinfo.Semail
                frm.Label10.Text = "City: " & keyinfo.Scity
                frm.label8.Text = "State: " & keyinfo.Sstate
                frm.label12.Text = "Country: " & keyinfo.Scountry
                frm.Label11.Text = "Thumbprint: " & keyinfo.SThumbprint
                frm.ShowDialog()
                If frm.DialogResult = Windows.Forms.DialogResult.OK Then SendYourKey(keyinfo.Semail)
            Else
                Main.StatusLabel1.Text = "Recepient key received from " & EmailH._From
                Main.StatusStrip1.Refresh()
            End If
        End If
    End Sub
    Public Sub ExchangeYourKey(ByVal addr As String)

        'Get certificate with Private Key and return it to global variable Scert
        Main.Scert = MakeCert.GetCertificate(RegistryOp.LoadFromreg(1))
        'From the Pfx certificate extract Public Key to msg
        msg = Main.Scert.Export(X509ContentType.Cert)
        'Send key in the attachment 
        If SMTP.SendKey(msg, addr, Main.keysubject & Main.exchangekey) = True Then
            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Exclamation)
            Main.StatusLabel1.Text = "Your public key has been sent to " & addr
            Main.StatusStrip1.Refresh()
        Else
            MsgBox("Please send key manually to " & addr)
        End If
    End Sub

    Public Sub SendYourKey(ByVal addr As String)
        If EmailH._Subject.Substring(Main.keysubject.Length) = Main.exchangekey Then
            'Get certificate with Private Key and return it to global variable Scert
            Main.Scert = MakeCert.GetCertificate(RegistryOp.LoadFromreg(1))
            'From the Pfx certificate extract Public Key to msg
            msg = Main.Scert.Export(X509ContentType.Cert)
            'Send key in the attachment 
            If SMTP.SendKey(msg, addr, Main.keysubject & Main.donotreply) = True Then
                My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Exclamation)
                Main.StatusLabel1.Text = "Your public key has been sent to " & addr
                Main.StatusStrip1.Refresh()
            Else
                MsgBox("Please send key malually to " & addr)
            End If
        ElseIf EmailH._Subject.Substring(Main.keysubject.Length) <> Main.donotreply Then
            'Get certificate with Private Key and return it to global variable Scert
            Main.Scert = MakeCert.GetCertificate(RegistryOp.LoadFromreg(1))
            'From the Pfx certificate extract Public Key to msg
            msg = Main.Scert.Export(X509ContentType.Cert)
            'Send key in the attachment 
            If SMTP.SendKey(msg, addr, Main.keysubject) = True Then
                My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Exclamation)
                Main.StatusLabel1.Text = "Your public key has been sent to " & addr
                Main.StatusStrip1.Refresh()
            Else
                MsgBox("Please send key malually to " & addr)
            End If
        Else
            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Exclamation)
            Main.StatusLabel1.Text = "Recepient key received from " & addr
        End If

    End Sub
End Class
