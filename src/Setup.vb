''' <summary>
''' Setup is a settings dialog for the mail account. On load it stops Main.Timer1 and fills the
''' fields from numbered RegistryOp slots, and on OK it writes the same slots back and restarts the
''' timer. Slot 6 is the working folder, which only the folder picker changes. Two test buttons open
''' raw TCP sessions, SMTP on port 25 and POP3 on port 110, and write the server dialogue into
''' InfoText. A ping button checks general connectivity.
''' </summary>
Public Class Setup

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

        ' Each field goes to the same slot number that Setup_Load reads it from, so the two
        ' handlers must keep matching numbers; slot 6 is skipped because TargetDir_Click saves it.
        RegistryOp.SaveInreg(TextBoxName.Text, 2)
        RegistryOp.SaveInreg(TextBoxemail.Text, 3)
        RegistryOp.SaveInreg(TextBoxUserName.Text, 4)
        RegistryOp.SaveInreg(TextBoxPassword.Text, 5)

        RegistryOp.SaveInreg(TextBoxPOP3.Text, 7)
        RegistryOp.SaveInreg(TextBoxSMTP.Text, 8)
        RegistryOp.SaveInreg(TextBoxForward.Text, 11)
        RegistryOp.SaveInreg(SMTPlogname.Text, 13)
        RegistryOp.SaveInreg(SMTPlogpas.Text, 14)

        ' The checkbox is stored as "1" or an empty string, and Setup_Load treats only "1" as
        ' checked.
        If CheckBox1.Checked = True Then
            RegistryOp.SaveInreg("1", 12)
        Else
            RegistryOp.SaveInreg("", 12)
        End If

        ' Runs after every slot is written, so it sees the values just entered.
        RegistryOp.CheckCertEmails()

        ' Restarts the timer that Setup_Load stopped, so the main form's timed work stays paused
        ' while the dialog is open; Cancel closes without restarting it.
        Main.Timer1.Start()
        Me.Close()

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub Setup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The timer is stopped before the fields are read, so its work can't run while settings
        ' are being edited.
        Main.Timer1.Stop()
        Label6.Text = "Working Folder: " & RegistryOp.LoadFromreg(6)
        Me.TextBoxName.Text = RegistryOp.LoadFromreg(2)
        Me.TextBoxemail.Text = RegistryOp.LoadFromreg(3)
        Me.TextBoxUserName.Text = RegistryOp.LoadFromreg(4)
        Me.TextBoxPassword.Text = RegistryOp.LoadFromreg(5)
        Me.TextBoxPOP3.Text = RegistryOp.LoadFromreg(7)
        Me.TextBoxSMTP.Text = RegistryOp.LoadFromreg(8)
        Me.TextBoxForward.Text = RegistryOp.LoadFromreg(11)
        InfoText.Text = "Please fill up all fields in this form!  All information here is very vital for the program. Use AUTOFILL button to grab settings from OUTLOOK. Because of the huge varity of email programs in use in the world sometimes creates a situation when AUTOFILLING will only work 50% or less of the time:"
        Me.SMTPlogname.Text = RegistryOp.LoadFromreg(13)
        Me.SMTPlogpas.Text = RegistryOp.LoadFromreg(14)
        If RegistryOp.LoadFromreg(12) = "1" Then
            CheckBox1.Checked = True
        Else
            CheckBox1.Checked = False
        End If
        CheckBox1.Refresh()

    End Sub

    Private Sub TargetDir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TargetDir.Click

        ' Starts from the stored folder, but this value is replaced by the selection or ignored
        ' when the picker is cancelled.
        Dim dirname As String = RegistryOp.LoadFromreg(6)

        Me.FolderBrowserDialog1.Description = "Select/Create Working Folder"
        Me.FolderBrowserDialog1.RootFolder = System.Environment.SpecialFolder.MyComputer
        If FolderBrowserDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            dirname = FolderBrowserDialog1.SelectedPath
        Else
            ' A cancelled picker leaves slot 6 and the label unchanged.
            Exit Sub
        End If

        ' The path is stored before the subfolders are created, so a creation error leaves the new
        ' path saved without its subfolders.
        RegistryOp.SaveInreg(dirname, 6)

        Try
            My.Computer.FileSystem.CreateDirectory(Main.Tempfolder)
            My.Computer.FileSystem.CreateDirectory(Main.ReceivedEmailsFolder)
            My.Computer.FileSystem.CreateDirectory(Main.KeysFolder)
            My.Computer.FileSystem.CreateDirectory(Main.DocsFolder)
            My.Computer.FileSystem.CreateDirectory(Main.SentFolder)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try


        ' Reads slot 6 back from the registry, so the label shows what was actually stored.
        Label6.Text = "Working Folder: " & RegistryOp.LoadFromreg(6)

    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Fills only name, SMTP, POP3 and forward fields from the RegistryOp helpers; email,
        ' login, password and the SMTP login fields keep what the user typed.
        Me.TextBoxName.Text = RegistryOp.LoadNameAcc()
        Me.TextBoxSMTP.Text = RegistryOp.LoadSMTP()
        Me.TextBoxPOP3.Text = RegistryOp.LoadPOP3()
        Me.TextBoxForward.Text = RegistryOp.LoadForwardAcc()
        Me.Refresh()

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If My.Computer.Network.Ping("www.google.com") Then
            InfoText.Text = "GOOGLE Server pinged successfully, INTERNET WORKS!"
            InfoText.Refresh()
        Else
            InfoText.Text = "GOOGLE Server pinged UNSUCCESSFULLY, CHECK INTERNET!"
            InfoText.Refresh()
        End If
    End Sub


    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        Dim server As System.String = Me.TextBoxSMTP.Text
        ' Declares 1025 chars (indices 0 to 1024); the Read below asks for at most 1024.
        Dim recvBuf(1024) As Char
        Dim Testresult As String = "----- CONCLUSION: -----" & vbCrLf
        InfoText.Text = "TESTING "
        InfoText.Refresh()

        Dim streamresp As System.IO.StreamReader
        Dim networkstream As System.Net.Sockets.NetworkStream
        Dim tcplient As System.Net.Sockets.TcpClient

        Dim serverresp As System.String

        Try
            tcplient = New System.Net.Sockets.TcpClient(server, 25)
            networkstream = tcplient.GetStream
            streamresp = New System.IO.StreamReader(tcplient.GetStream())
            ' The first line is the server greeting. Strings.Left returns an empty string for
            ' Nothing, so a closed connection fails the "220" check instead of throwing.
            serverresp = streamresp.ReadLine
        Catch ex As Exception
            InfoText.Text = "ERROR: " & ex.Message
            InfoText.Refresh()
            Exit Sub
        End Try

        If Strings.Left(serverresp, 3) <> "220" Then
            Testresult &= "ERROR: Invalid SMTP server address"
            InfoText.Text = Testresult & vbCrLf & "---------------------" & vbCrLf & serverresp
        Else
            Testresult &= "SMTP SERVER ADDRESS - OK " & vbCrLf
            InfoText.Text = serverresp & vbCrLf

            ' The EHLO reply lists the server's extensions, which are searched for AUTH and
            ' STARTTLS below.
            Dim req As String = "EHLO " & My.Computer.Name & vbCrLf
            Dim SendB() As Byte = System.Text.Encoding.ASCII.GetBytes(req.ToCharArray())
            networkstream.Write(SendB, 0, SendB.Length)

            ' One Read takes the multi-line EHLO reply as a single block of whatever has arrived,
            ' rather than line by line, and totalbytes is the number of chars actually read.
            Dim totalbytes As Integer = streamresp.Read(recvBuf, 0, 1024)
            ReDim Preserve recvBuf(0 To totalbytes)
            serverresp = ""

            For i As Integer = 0 To totalbytes - 1
                serverresp &= recvBuf(i)
            Next

            Dim reqreturn() As String
            ' Split gives two or more parts only when the marker occurs, so Length >= 2 means the
            ' reply contains "250-AUTH".
            reqreturn = Split(serverresp, "250-AUTH")
            If reqreturn.Length() >= 2 Then
                Testresult &= "AUTHENTICATION REQUIRED" & vbCrLf
            End If

            reqreturn = Split(serverresp, "250-STARTTLS")
            If reqreturn.Length() >= 2 Then
                Testresult &= "AUTHENTICATION SSL REQUIRED" & vbCrLf
            End If

            If serverresp.Substring(0, 3) <> "250" Then
                Testresult &= "INVALID NAME OR PASSWORD" & vbCrLf
            Else
                InfoText.Text &= serverresp
            End If

            ' AUTH LOGIN runs only when the checkbox is set. It sends the login name and password,
            ' each Base64 encoded on its own line; "user", for example, is sent as "dXNlcg==".
            If CheckBox1.Checked = True Then
                req = "AUTH LOGIN" & vbCrLf
                SendB = System.Text.Encoding.ASCII.GetBytes(req.ToCharArray())
                networkstream.Write(SendB, 0, SendB.Length)
                serverresp = streamresp.ReadLine
                InfoText.Text &= serverresp & vbCrLf

                SendB = System.Text.Encoding.ASCII.GetBytes(SMTPlogname.Text.ToCharArray())
                Dim dataValue As String = Convert.ToBase64String(SendB)
                req = dataValue & vbCrLf
                SendB = System.Text.Encoding.ASCII.GetBytes(req.ToCharArray())
                networkstream.Write(SendB, 0, SendB.Length)

                serverresp = streamresp.ReadLine
                InfoText.Text &= serverresp & vbCrLf

                SendB = System.Text.Encoding.ASCII.GetBytes(SMTPlogpas.Text.ToCharArray())
                dataValue = Convert.ToBase64String(SendB)
                req = dataValue & vbCrLf
                SendB = System.Text.Encoding.ASCII.GetBytes(req.ToCharArray())
                networkstream.Write(SendB, 0, SendB.Length)
                serverresp = streamresp.ReadLine
                InfoText.Text &= serverresp & vbCrLf

                ' Only reply code 235 counts as a successful login; any other code is reported as
                ' not passed.
                If serverresp.Substring(0, 3) <> "235" Then
                    Testresult &= "AUTHENTICATION NOT PASSED" & vbCrLf
                Else
                    Testresult &= "AUTHENTICATION PASSED" & vbCrLf
                End If

            End If

            ' Puts the conclusion lines above the transcript gathered so far, so the summary comes
            ' first.
            InfoText.Text = Testresult & "-------------------------------------" & vbCrLf & InfoText.Text

            ' QUIT is sent only on the greeting-OK path, and its reply is read but not shown.
            req = "QUIT" & vbCrLf
            SendB = System.Text.Encoding.ASCII.GetBytes(req.ToCharArray())
            networkstream.Write(SendB, 0, SendB.Length)

            serverresp = streamresp.ReadLine

        End If

        InfoText.Refresh()

        ' Both paths close the reader and the stream here; an error in the connect block returns
        ' earlier without reaching these lines.
        streamresp.Close()
        networkstream.Close()

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        Dim POPserver As System.String = Me.TextBoxPOP3.Text

        Dim networkstream As System.Net.Sockets.NetworkStream
        Dim tcplient As System.Net.Sockets.TcpClient
        InfoText.Text = "TESTING "
        InfoText.Refresh()

        Dim streamresp As System.IO.StreamReader
        Dim serverresp As System.String

        Try
            tcplient = New System.Net.Sockets.TcpClient(POPserver, 110)
            networkstream = tcplient.GetStream
            streamresp = New System.IO.StreamReader(tcplient.GetStream())
        Catch ex As Exception
            InfoText.Text = "ERROR: " & ex.Message
            InfoText.Refresh()
            Exit Sub
        End Try

        serverresp = streamresp.ReadLine

        ' POP3 replies start with "+OK" on success, so the first three chars of each reply are
        ' compared with it.
        If Strings.Left(serverresp, 3) <> "+OK" Then

            InfoText.Text = vbCrLf & "ERROR: Invalid POP server: " & serverresp & vbCrLf

        Else
            InfoText.Text = serverresp
            ' The user name and password are trimmed before sending, so stray spaces typed in the
            ' fields do not reach the server.
            Dim req As String = "USER " & TextBoxUserName.Text.Trim() & vbCrLf
            Dim SendB() As Byte = System.Text.Encoding.ASCII.GetBytes(req.ToCharArray())
            networkstream.Write(SendB, 0, SendB.Length)

            serverresp = streamresp.ReadLine
            If serverresp.Substring(0, 3) <> "+OK" Then
                InfoText.Text &= vbCrLf & "ERROR: Invalid user Name" & serverresp & vbCrLf
            Else
                InfoText.Text &= serverresp
                req = "PASS " & TextBoxPassword.Text.Trim() & vbCrLf
                SendB = System.Text.Encoding.ASCII.GetBytes(req.ToCharArray())
                networkstream.Write(SendB, 0, SendB.Length)
                serverresp = streamresp.ReadLine
                If serverresp.Substring(0, 3) <> "+OK" Then
                    InfoText.Text &= vbCrLf & "ERROR: Invalid password" & serverresp & vbCrLf
                Else
                    InfoText.Text &= serverresp
                    ' Replaces the whole transcript with a single success line containing the PASS
                    ' reply.
                    InfoText.Text = "POP SERVER WORKS ... " & serverresp

                    ' QUIT is sent only after USER and PASS both succeed; on earlier failures the
                    ' stream is closed below without it.
                    req = "QUIT" & vbCrLf
                    SendB = System.Text.Encoding.ASCII.GetBytes(req.ToCharArray())
                    networkstream.Write(SendB, 0, SendB.Length)
                    serverresp = streamresp.ReadLine
                End If
            End If
        End If

        InfoText.Refresh()

        streamresp.Close()
        networkstream.Close()

    End Sub

End Class
