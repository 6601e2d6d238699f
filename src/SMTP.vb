Imports System.Threading
Imports System
Imports System.IO
Imports System.Text
Imports System.Net.Sockets
Module SMTP

    ''' <summary>
    ''' Connection state shared by every sender below. Each public send function reassigns Server,
    ''' NetStrm and RdStrm, and sendSMTP writes and reads through them, so two sessions running at
    ''' once would overwrite each other's streams.
    ''' </summary>
    Private Server As TcpClient
    Private NetStrm As NetworkStream
    Private RdStrm As StreamReader
    ''' <summary>
    ''' Reused byte buffer for the text written next. SendKey also keeps its whole encoded message
    ''' here while it writes it out in chunks.
    ''' </summary>
    Private szData() As [Byte]
    ''' <summary>
    ''' Holds the Sent-folder file name that SendMyemail picks after the server accepts the message;
    ''' the save steps that follow read it.
    ''' </summary>
    Private temp As String
    Private row As DataRow
    ''' <summary>
    ''' Progress state for the chunked write loops: stp is percent per byte, pb is the whole-number
    ''' percent shown, offset is the next byte to send, buflength is the current chunk size, and
    ''' sentKb is the kilobyte count before the last chunk.
    ''' </summary>
    Private pb As Single
    Private stp As Single
    Private offset As Integer
    Private buflength As Integer
    Private sentKb As Integer

    ''' <summary>
    ''' ASCII bytes of the current AUTH LOGIN answer, before Base64 encoding.
    ''' </summary>
    Private authBytes() As [Byte]

    ''' <summary>
    ''' Removes every CR and LF so a value placed in an SMTP command or header stays on one line and
    ''' cannot start a new command or header. Nothing is returned unchanged.
    ''' </summary>
    Private Function StripLineBreaks(ByVal value As String) As String
        If value Is Nothing Then Return value
        Return value.Replace(vbCr, "").Replace(vbLf, "")
    End Function

    ''' <summary>
    ''' Sends one command line and returns the server's final reply line; callers test its first
    ''' three characters as the reply code. NetStrm and RdStrm must already be open.
    ''' </summary>
    Public Function sendSMTP(ByVal mess As String) As String
        ' The CRLF added here ends the command, so callers pass text without a line ending.
        ' Passing CRLF CRLF "." yields the terminating dot line of DATA.
        Dim message As String = mess & vbCrLf
        ' Encoding.ASCII turns any non-ASCII character into '?'.
        szData = System.Text.Encoding.ASCII.GetBytes(message.ToCharArray())
        NetStrm.Write(szData, 0, szData.Length)
        Dim resp As String = RdStrm.ReadLine()
        ' A reply of several lines (EHLO's) ends with the line whose code is followed by a space.
        Do While Mid(resp, 4, 1) = "-"
            resp = RdStrm.ReadLine()
        Loop
        Return resp
    End Function

    ''' <summary>
    ''' Sends a stored message whose body bytes go out as a base64 smime.p7m attachment, then saves
    ''' a copy to the Sent folder and adds a row to Main.SentTable. Each refused reply shows a
    ''' message box, sends QUIT, closes the streams and returns False; True comes only after the
    ''' final QUIT.
    ''' </summary>
    Public Function SendMyemail(ByVal myemail As Email) As Boolean

        ' The host comes from registry index 8, and the port is fixed at 25 below.
        Dim HostAdd As String = RegistryOp.LoadFromreg(8)
        Dim from As String = StripLineBreaks(myemail._From)
        Dim rcpt As String = StripLineBreaks(myemail._To)
        Dim resp As String

        Try
            Server = New TcpClient(HostAdd, 25)
            NetStrm = Server.GetStream()
            RdStrm = New StreamReader(Server.GetStream())
            resp = RdStrm.ReadLine()
        Catch ex As Exception
            MsgBox(ex.Message)
            ' Exit Function leaves the Boolean result at its default, False.
            Exit Function
        End Try

        ' 220 is the greeting code the server must send first.
        If resp.Substring(0, 3) <> "220" Then
            MsgBox("Invalid SMTP server: " & resp)
            resp = sendSMTP("QUIT")
            RdStrm.Close()
            NetStrm.Close()
            Return False
        End If

        ' sendSMTP drains every continuation line of the EHLO reply, so the next command reads its
        ' own reply rather than a leftover EHLO line.
        resp = sendSMTP("EHLO " & My.Computer.Name)
        'ESMTP ----------------------------
        If RegistryOp.LoadFromreg(12) = "1" Then
            resp = sendSMTP("AUTH LOGIN")
            If resp.Substring(0, 3) <> "334" Then
                MsgBox("Invalid authentication protocol: " & resp)
                resp = sendSMTP("QUIT")
                RdStrm.Close()
                NetStrm.Close()
                Return False
            End If
            ' Index 13 answers the first 334 prompt and index 14 answers the second.
            authBytes = System.Text.Encoding.ASCII.GetBytes(RegistryOp.LoadFromreg(13).ToCharArray())
            resp = sendSMTP(Convert.ToBase64String(authBytes))
            If resp.Substring(0, 3) <> "334" Then
                MsgBox("Invalid authentication protocol: " & resp)
                resp = sendSMTP("QUIT")
                RdStrm.Close()
                NetStrm.Close()
                Return False
            End If
            authBytes = System.Text.Encoding.ASCII.GetBytes(RegistryOp.LoadFromreg(14).ToCharArray())
            resp = sendSMTP(Convert.ToBase64String(authBytes))
            If resp.Substring(0, 3) <> "235" Then
                MsgBox("Invalid authentication password or login " & resp)
                resp = sendSMTP("QUIT")
                RdStrm.Close()
                NetStrm.Close()
                Return False
            End If
        End If

        resp = sendSMTP("MAIL FROM: <" & from & ">")
        If resp.Substring(0, 3) <> "250" Then
            MsgBox("Invalid sender mail address: " & resp)
            resp = sendSMTP("QUIT")
            RdStrm.Close()
            NetStrm.Close()
            Return False
        End If

        resp = sendSMTP("RCPT TO: <" & rcpt & ">")
        If resp.Substring(0, 3) <> "250" Then
            MsgBox("Invalid recepient mail address: " & resp)
            resp = sendSMTP("QUIT")
            RdStrm.Close()
            NetStrm.Close()
            Return False
        End If

        ' 354 means the server now takes raw message lines until a line holding only ".".
        resp = sendSMTP("DATA")
        If resp.Substring(0, 3) <> "354" Then
            MsgBox("Message refused: " & resp)
            resp = sendSMTP("QUIT")
            RdStrm.Close()
            NetStrm.Close()
            Return False
        End If

        pb = 0
        Main.ProgBar1.Value = 0
        Main.StatusLabel1.Text = "0 Kb. Sent"
        Main.StatusStrip1.Refresh()

        ' The header block ends with one CRLF. The write below adds a second CRLF to form the
        ' blank line before the body, and the saved copy gets the same CRLF later. Subject carries
        ' _Subject exactly as stored, while the Sent table shows it decrypted.
        Dim headerswithattachment As String = "MIME-Version: 1.0" & vbCrLf & _
            "Content-Type: application/pkcs7-mime;" & vbCrLf & _
            "        name=" & """smime.p7m""" & vbCrLf & _
            "Content-Transfer-Encoding: base64" & vbCrLf & _
            "Content-Description: smime.p7m" & vbCrLf & _
            "Content-Disposition: attachment;" & vbCrLf & _
            "        filename=" & """smime.p7m""" & vbCrLf & _
            "Subject: " & StripLineBreaks(myemail._Subject) & vbCrLf & _
            "Date: " & StripLineBreaks(myemail._Date) & vbCrLf & _
            "From: " & "<" & from & ">" & vbCrLf & _
            "To: " & "<" & rcpt & ">" & vbCrLf

        Try

            szData = System.Text.Encoding.ASCII.GetBytes((headerswithattachment & vbCrLf).ToCharArray())
            NetStrm.Write(szData, 0, szData.Length)

            ' buflength is a module field shrunk by the last chunk of any earlier send, so it must
            ' be reset to 1024 before each loop.
            offset = 0
            buflength = 1024
            ' calculate the step of pb
            stp = 100 / myemail._AttachmentBody.Length

            ' The body goes out in 1024-byte chunks. For a 3000-byte body, stp = 100/3000 ≈
            ' 0.0333, and the chunks end at offsets 1024, 2048 and 3000, giving pb = 34, 68 and
            ' 100.
            Do
                ' The last chunk is cut to the remaining bytes; in the 3000-byte example it is
                ' 952.
                If offset + buflength > myemail._AttachmentBody.Length Then
                    buflength = (myemail._AttachmentBody.Length - offset)
                End If
                NetStrm.Write(myemail._AttachmentBody, offset, buflength)
                ' sentKb is taken before offset advances, so comparing it with the new kilobyte
                ' count below detects when a 1024-byte boundary is crossed. For example, it goes
                ' from 0 to 1 after the first full chunk.
                sentKb = Int(offset / 1024)
                offset = offset + buflength
                pb = Int(stp * offset)
                ' The clamp keeps pb at most 100.
                If pb > 100 Then pb = 100
                Main.ProgBar1.Value = pb

                ' DoEvents lets the form repaint and handle input while this loop occupies the UI
                ' thread.
                Application.DoEvents()

                ' The status label is refreshed only when a new whole kilobyte has been passed,
                ' not on every chunk.
                If sentKb <> Int(offset / 1024) Then
                    Main.StatusLabel1.Text = Int(offset / 1024) & " Kb. Sent"
                    Main.StatusStrip1.Refresh()
                    Thread.Sleep(0)
                    Main.Focus()
                End If
            Loop While offset < myemail._AttachmentBody.Length

            Main.StatusLabel1.Text = "<< Progress bar"
            Main.ProgBar1.Value = 0

            ' sendSMTP appends CRLF, so the wire gets CRLF CRLF "." CRLF. The lone dot line ends
            ' DATA, and 250 means the message was accepted.
            resp = sendSMTP(vbCrLf & vbCrLf & ".")
            If resp.Substring(0, 3) <> "250" Then Throw New Exception("Message refused: " & resp)
            ' The Sent-folder name is chosen only after the server has accepted the message.
            temp = getuniquename(myemail)

            ' Adds the blank line between headers and body for the saved file, matching what was
            ' sent.
            headerswithattachment &= vbCrLf

        Catch ex As Exception
            MsgBox(ex.Message)
            Main.StatusLabel1.Text = "Communication Error"
            Main.ProgBar1.Value = 0
            ' QUIT may fail on a broken connection. Its error is ignored so the streams are still
            ' closed and False returned.
            Try
                resp = sendSMTP("QUIT")
            Catch
            End Try
            RdStrm.Close()
            NetStrm.Close()
            Return False
        End Try

        '****************************************************************************
        '        Add the message to Sent Folder
        '****************************************************************************

        Try
            ' The first write replaces any existing file (append False), the body bytes are
            ' appended, and then the same trailing dot lines used on the wire are appended. A
            ' failed write only shows a message; the row below is still added and True still
            ' returned.
            My.Computer.FileSystem.WriteAllBytes(temp, System.Text.Encoding.ASCII.GetBytes(headerswithattachment.ToCharArray()), False)
            My.Computer.FileSystem.WriteAllBytes(temp, myemail._AttachmentBody, True)
            My.Computer.FileSystem.WriteAllText(temp, vbCrLf & vbCrLf & vbCrLf & ".", True)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        row = Main.SentTable.NewRow
        row("To:") = myemail._To
        Dim des As New Simple3Des(myemail._From)
        ' The table shows the subject after DecryptData with a Simple3Des built from the sender
        ' address.
        row("Subject:") = des.DecryptData(myemail._Subject)
        row("Sent:") = CDate(myemail._Date)
        ' Size in kilobytes to two places; for example, 3000 bytes gives Round(2.9296875, 2) =
        ' 2.93, shown as "2.93Kb".
        row("Size:") = CStr(Math.Round(myemail._AttachmentBody.Length / 1024, 2)) & "Kb"
        row("Status:") = "Sent"
        row("FName:") = temp
        ' Inserting at index 0 keeps the newest message first, and WriteXml persists the whole
        ' table to Main.SentEmailsXML.
        Main.SentTable.Rows.InsertAt(row, 0)
        Main.SentTable.WriteXml(Main.SentEmailsXML)
        Main.SentGridView.Update()

        ' QUIT is sent only after the Sent-folder bookkeeping, so the connection stays open until
        ' then.
        resp = sendSMTP("QUIT")
        RdStrm.Close()
        NetStrm.Close()
        Return True
    End Function

    ''' <summary>
    ''' Sends a plain-text message from the address at registry index 3. Everything after connecting
    ''' sits in one Try, so any exception also leads to QUIT, closed streams, a message box and
    ''' False.
    ''' </summary>
    Public Function SendMessage(ByVal message As String, ByVal Subj As String, ByVal emailadr As String) As Boolean
        Dim HostAdd As String = RegistryOp.LoadFromreg(8)
        Dim from As String = StripLineBreaks(RegistryOp.LoadFromreg(3))
        Dim rcpt As String = StripLineBreaks(emailadr)
        Dim resp As String

        Try
            Server = New TcpClient(HostAdd, 25)
            NetStrm = Server.GetStream()
            RdStrm = New StreamReader(Server.GetStream())
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Function
        End Try

        Try
            resp = RdStrm.ReadLine()
            If resp.Substring(0, 3) <> "220" Then
                MsgBox("Invalid SMTP server: " & resp)
                resp = sendSMTP("QUIT")
                RdStrm.Close()
                NetStrm.Close()
                Return False
            End If

            resp = sendSMTP("EHLO " & My.Computer.Name)
            'ESMTP ----------------------------
            If RegistryOp.LoadFromreg(12) = "1" Then
                resp = sendSMTP("AUTH LOGIN")
                If resp.Substring(0, 3) <> "334" Then
                    MsgBox("Invalid authentication protocol: " & resp)
                    resp = sendSMTP("QUIT")
                    RdStrm.Close()
                    NetStrm.Close()
                    Return False
                End If
                authBytes = System.Text.Encoding.ASCII.GetBytes(RegistryOp.LoadFromreg(13).ToCharArray())
                resp = sendSMTP(Convert.ToBase64String(authBytes))
                If resp.Substring(0, 3) <> "334" Then
                    MsgBox("Invalid authentication protocol: " & resp)
                    resp = sendSMTP("QUIT")
                    RdStrm.Close()
                    NetStrm.Close()
                    Return False
                End If
                authBytes = System.Text.Encoding.ASCII.GetBytes(RegistryOp.LoadFromreg(14).ToCharArray())
                resp = sendSMTP(Convert.ToBase64String(authBytes))
                If resp.Substring(0, 3) <> "235" Then
                    MsgBox("Invalid authentication password or login " & resp)
                    resp = sendSMTP("QUIT")
                    RdStrm.Close()
                    NetStrm.Close()
                    Return False
                End If
            End If

            resp = sendSMTP("MAIL FROM: <" & from & ">")
            If resp.Substring(0, 3) <> "250" Then
                MsgBox("Invalid sender mail address: " & resp)
                resp = sendSMTP("QUIT")
                RdStrm.Close()
                NetStrm.Close()
                Return False
            End If

            resp = sendSMTP("RCPT TO: <" & rcpt & ">")
            If resp.Substring(0, 3) <> "250" Then
                MsgBox("Invalid recepient mail address: " & resp)
                resp = sendSMTP("QUIT")
                RdStrm.Close()
                NetStrm.Close()
                Return False
            End If

            resp = sendSMTP("DATA")
            ' Unlike the other senders, a refused DATA throws here, which hands cleanup to the
            ' Catch below.
            If resp.Substring(0, 3) <> "354" Then Throw New Exception("Message refused: " & resp)

            Dim headers As String = "MIME-Version: 1.0" & vbCrLf & _
                "Content-Type: text/plain;" & vbCrLf & _
                "           charset=" & """us-ascii""" & vbCrLf & _
                "Content-Transfer-Encoding: 7bit" & vbCrLf & _
                "Subject: " & StripLineBreaks(Subj) & vbCrLf & _
                "Date: " & Format(Now, "d MMM yyyy HH:mm:ss") & vbCrLf & _
                "From: " & "<" & from & ">" & vbCrLf & _
                "To: " & "<" & rcpt & ">" & vbCrLf & vbCrLf

            ' Dot-stuffing: every line that starts with "." gets a second "." so the server cannot
            ' mistake it for the end of DATA. The first line begins with "MIME", so only lines
            ' after a LF need this.
            Dim content As String = (headers & message).Replace(vbLf & ".", vbLf & "..")
            ' The message, its trailing blank lines and the final dot line go out in a single
            ' sendSMTP call, whose reply is the acceptance code.
            resp = sendSMTP(content & vbCrLf & vbCrLf & vbCrLf & ".")
            If resp.Substring(0, 3) <> "250" Then Throw New Exception("Message refused: " & resp)
            resp = sendSMTP("QUIT")
            RdStrm.Close()
            NetStrm.Close()
            Return True

        Catch ex As Exception
            Try
                resp = sendSMTP("QUIT")
            Catch
            End Try
            RdStrm.Close()
            NetStrm.Close()
            MsgBox(ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Forwards a stored message with the same handshake as SendMyemail. It writes From, To,
    ''' Subject and Date lines, then the body bytes directly, with no blank line inserted between
    ''' them. It saves no Sent-folder copy.
    ''' </summary>
    Public Function ForwardEmail(ByVal myemail As Email) As Boolean
        Dim HostAdd As String = RegistryOp.LoadFromreg(8)
        Dim from As String = StripLineBreaks(myemail._From)
        Dim rcpt As String = StripLineBreaks(myemail._To)
        Dim resp As String

        Try
            Server = New TcpClient(HostAdd, 25)
            NetStrm = Server.GetStream()
            RdStrm = New StreamReader(Server.GetStream())
            resp = RdStrm.ReadLine()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Function
        End Try

        If resp.Substring(0, 3) <> "220" Then
            MsgBox("Invalid SMTP server: " & resp)
            resp = sendSMTP("QUIT")
            RdStrm.Close()
            NetStrm.Close()
            Return False
        End If

        resp = sendSMTP("EHLO " & My.Computer.Name)
        'ESMTP ----------------------------
        If RegistryOp.LoadFromreg(12) = "1" Then
            resp = sendSMTP("AUTH LOGIN")
            If resp.Substring(0, 3) <> "334" Then
                MsgBox("Invalid authentication protocol: " & resp)
                resp = sendSMTP("QUIT")
                RdStrm.Close()
                NetStrm.Close()
                Return False
            End If
            authBytes = System.Text.Encoding.ASCII.GetBytes(RegistryOp.LoadFromreg(13).ToCharArray())
            resp = sendSMTP(Convert.ToBase64String(authBytes))
            If resp.Substring(0, 3) <> "334" Then
                MsgBox("Invalid authentication protocol: " & resp)
                resp = sendSMTP("QUIT")
                RdStrm.Close()
                NetStrm.Close()
                Return False
            End If
            authBytes = System.Text.Encoding.ASCII.GetBytes(RegistryOp.LoadFromreg(14).ToCharArray())
            resp = sendSMTP(Convert.ToBase64String(authBytes))
            If resp.Substring(0, 3) <> "235" Then
                MsgBox("Invalid authentication password or login " & resp)
                resp = sendSMTP("QUIT")
                RdStrm.Close()
                NetStrm.Close()
                Return False
            End If
        End If

        resp = sendSMTP("MAIL FROM: <" & from & ">")
        If resp.Substring(0, 3) <> "250" Then
            MsgBox("Invalid sender mail address: " & resp)
            resp = sendSMTP("QUIT")
            RdStrm.Close()
            NetStrm.Close()
            Return False
        End If

        resp = sendSMTP("RCPT TO: <" & rcpt & ">")
        If resp.Substring(0, 3) <> "250" Then
            MsgBox("Invalid recepient mail address: " & resp)
            resp = sendSMTP("QUIT")
            RdStrm.Close()
            NetStrm.Close()
            Return False
        End If

        resp = sendSMTP("DATA")
        If resp.Substring(0, 3) <> "354" Then
            MsgBox("Message refused: " & resp)
            resp = sendSMTP("QUIT")
            RdStrm.Close()
            NetStrm.Close()
            Return False
        End If

        Dim HeaderForEmailBody As String = ""

        ' The date here is the current local time, not the stored _Date.
        HeaderForEmailBody = "From: " & "<" & from & ">" & vbCrLf _
            & "To: " & "<" & rcpt & ">" & vbCrLf _
            & "Subject: " & StripLineBreaks(myemail._Subject) & vbCrLf _
            & "Date: " & Format(Now, "d MMM yyyy HH:mm:ss") & vbCrLf

        temp = HeaderForEmailBody

        szData = System.Text.Encoding.ASCII.GetBytes((HeaderForEmailBody).ToCharArray())
        NetStrm.Write(szData, 0, szData.Length)
        ' show the progress bar
        Main.ProgBar1.Value = 0
        Main.StatusLabel1.Text = "0 Kb. Sent"
        Main.StatusStrip1.Refresh()

        pb = 0

        Try
            offset = 0
            ' Reset for the same reason as in SendMyemail: buflength may still hold the last short
            ' chunk of an earlier send.
            buflength = 1024
            stp = 100 / myemail._AttachmentBody.Length

            ' The same 1024-byte chunked loop as SendMyemail, with the status label saying
            ' "Forwarded".
            Do
                If offset + buflength > myemail._AttachmentBody.Length Then
                    buflength = (myemail._AttachmentBody.Length - offset)
                End If
                NetStrm.Write(myemail._AttachmentBody, offset, buflength)
                sentKb = Int(offset / 1024)
                offset = offset + buflength
                pb = Int(stp * offset)
                If pb > 100 Then pb = 100
                Main.ProgBar1.Value = pb
                Application.DoEvents()
                If sentKb <> Int(offset / 1024) Then
                    Main.StatusLabel1.Text = Int(offset / 1024) & " Kb. Forwarded"
                    Main.StatusStrip1.Refresh()
                    Thread.Sleep(0)
                End If
            Loop While offset < myemail._AttachmentBody.Length

            Main.StatusLabel1.Text = "<< Progress bar"
            Main.ProgBar1.Value = 0

            ' Ends DATA with CRLF CRLF "." CRLF, as in SendMyemail.
            resp = sendSMTP(vbCrLf & vbCrLf & ".")
            If resp.Substring(0, 3) <> "250" Then Throw New Exception("Message refused: " & resp)
            resp = sendSMTP("QUIT")
            RdStrm.Close()
            NetStrm.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
            Main.StatusLabel1.Text = "Communication Error"
            Main.ProgBar1.Value = 0
            Try
                resp = sendSMTP("QUIT")
            Catch
            End Try
            RdStrm.Close()
            NetStrm.Close()
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Sends buf as a base64 key.cer attachment from the address at registry index 3. The whole
    ''' message, headers included, is encoded into szData first and then written in 64-byte chunks.
    ''' </summary>
    Public Function SendKey(ByVal buf() As Byte, ByVal emailadr As String, ByVal keysubj As String) As Boolean
        Dim HostAdd As String = RegistryOp.LoadFromreg(8)
        Dim from As String = StripLineBreaks(RegistryOp.LoadFromreg(3))
        Dim rcpt As String = StripLineBreaks(emailadr)
        Dim resp As String

        Try
            Server = New TcpClient(HostAdd, 25)
            NetStrm = Server.GetStream()
            RdStrm = New StreamReader(Server.GetStream())
            resp = RdStrm.ReadLine()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Function
        End Try

        If resp.Substring(0, 3) <> "220" Then
            MsgBox("Invalid SMTP server: " & resp)
            resp = sendSMTP("QUIT")
            RdStrm.Close()
            NetStrm.Close()
            Return False
        End If

        resp = sendSMTP("EHLO " & My.Computer.Name)
        'ESMTP ----------------------------
        If RegistryOp.LoadFromreg(12) = "1" Then
            resp = sendSMTP("AUTH LOGIN")
            If resp.Substring(0, 3) <> "334" Then
                MsgBox("Invalid authentication protocol: " & resp)
                resp = sendSMTP("QUIT")
                RdStrm.Close()
                NetStrm.Close()
                Return False
            End If
            authBytes = System.Text.Encoding.ASCII.GetBytes(RegistryOp.LoadFromreg(13).ToCharArray())
            resp = sendSMTP(Convert.ToBase64String(authBytes))
            If resp.Substring(0, 3) <> "334" Then
                MsgBox("Invalid authentication protocol: " & resp)
                resp = sendSMTP("QUIT")
                RdStrm.Close()
                NetStrm.Close()
                Return False
            End If
            authBytes = System.Text.Encoding.ASCII.GetBytes(RegistryOp.LoadFromreg(14).ToCharArray())
            resp = sendSMTP(Convert.ToBase64String(authBytes))
            If resp.Substring(0, 3) <> "235" Then
                MsgBox("Invalid authentication password or login " & resp)
                resp = sendSMTP("QUIT")
                RdStrm.Close()
                NetStrm.Close()
                Return False
            End If
        End If

        resp = sendSMTP("MAIL FROM: <" & from & ">")
        If resp.Substring(0, 3) <> "250" Then
            MsgBox("Invalid sender mail address: " & resp)
            resp = sendSMTP("QUIT")
            RdStrm.Close()
            NetStrm.Close()
            Return False
        End If

        resp = sendSMTP("RCPT TO: <" & rcpt & ">")
        If resp.Substring(0, 3) <> "250" Then
            MsgBox("Invalid recepient mail address: " & resp)
            resp = sendSMTP("QUIT")
            RdStrm.Close()
            NetStrm.Close()
            Return False
        End If

        resp = sendSMTP("DATA")
        If resp.Substring(0, 3) <> "354" Then
            MsgBox("Message refused: " & resp)
            resp = sendSMTP("QUIT")
            RdStrm.Close()
            NetStrm.Close()
            Return False
        End If

        Dim body As String
        Dim headerswithattachment As String = "MIME-Version: 1.0" & vbCrLf & _
            "Content-Type: application/x-x509-ca-cert;" & vbCrLf & _
            "        name=" & """key.cer""" & vbCrLf & _
            "Content-Transfer-Encoding: base64" & vbCrLf & _
            "Content-Disposition: attachment;" & vbCrLf & _
            "        filename=" & """key.cer""" & vbCrLf & _
            "Subject: " & StripLineBreaks(keysubj) & vbCrLf & _
            "Date: " & Format(Now, "d MMM yyyy HH:mm:ss") & vbCrLf & _
            "From: " & "<" & from & ">" & vbCrLf & _
            "To: " & "<" & rcpt & ">" & vbCrLf & vbCrLf


        ' InsertLineBreaks splits the Base64 text into lines of 76 characters separated by CRLF.
        body = Convert.ToBase64String(buf, 0, buf.Length, Base64FormattingOptions.InsertLineBreaks)
        ' The trailing CRLF ends the last Base64 line before the terminator lines are sent.
        body = headerswithattachment & body & vbCrLf
        szData = System.Text.Encoding.ASCII.GetBytes(body.ToCharArray())


        Main.ProgBar1.Value = 0
        Main.StatusLabel1.Text = "0 bytes of the Key Sent"
        Main.StatusStrip1.Refresh()

        pb = 0

        Try
            offset = 0
            buflength = 64
            ' Progress is measured over the encoded message, headers included, not over buf.
            stp = 100 / szData.Length
            Do
                If offset + buflength > szData.Length Then
                    buflength = (szData.Length - offset)
                End If
                NetStrm.Write(szData, offset, buflength)

                sentKb = Int(offset / 1024)
                offset = offset + buflength
                pb = Int(stp * offset)

                If pb > 100 Then pb = 100
                Main.ProgBar1.Value = pb
                Application.DoEvents()

                ' 64 divides 1024, so the label changes every 16 chunks and shows the exact byte
                ' count, for example "1024bytes of the Key Sent".
                If sentKb <> Int(offset / 1024) Then
                    Main.StatusLabel1.Text = offset & "bytes of the Key Sent"
                    Main.StatusStrip1.Refresh()
                End If
            Loop While offset < szData.Length

            ' Shows emailadr as passed in, not the stripped rcpt.
            Main.StatusLabel1.Text = "Your public key has been sent to " & emailadr
            Main.ProgBar1.Value = 0

            resp = sendSMTP(vbCrLf & vbCrLf & ".")
            If resp.Substring(0, 3) <> "250" Then Throw New Exception("Message refused: " & resp)
            resp = sendSMTP("QUIT")
            RdStrm.Close()
            NetStrm.Close()
            Return True

        Catch ex As Exception
            MsgBox(ex.Message)
            Main.StatusLabel1.Text = "Communication Error"
            Main.ProgBar1.Value = 0
            Try
                resp = sendSMTP("QUIT")
            Catch
            End Try
            RdStrm.Close()
            NetStrm.Close()
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Builds the Sent-folder path as SentFolder &amp; "T=" &amp; recipient without angle brackets
    ''' &amp; "D=" &amp; cleaned date &amp; ".eml".
    ''' </summary>
    Public Function getuniquename(ByVal myemail As Email) As String

        Dim temp As String
        ' The function name serves as the accumulator for the result.
        getuniquename = Main.SentFolder & "T="

        temp = Replace(myemail._To, "<", "")
        temp = Replace(temp, ">", "")


        getuniquename &= temp
        temp = ""

        ' Drops spaces and turns ':' and '.' into '-', so the date becomes file-name text; for
        ' example, a time "12:30:45" becomes "12-30-45".
        For Each c As Char In myemail._Date
            If c = " " Then
                Continue For
            End If

            If c = ":" Or c = "." Then
                ' The assignment changes only this iteration's copy of the character, which is
                ' then appended below.
                c = "-"
            End If
            temp &= c
        Next

        getuniquename &= "D=" & temp & ".eml"

    End Function

End Module
