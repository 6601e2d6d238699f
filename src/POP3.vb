Imports System.IO
Imports System
Imports System.Text
Imports System.Net.Sockets
Imports System.Net.Mail
Imports System.Windows.Forms

''' <summary>
''' Runs a POP3 mailbox session over TCP on port 110 and turns downloaded messages into files and
''' in-memory structures. connect logs in and stores the network stream and reader in Main.NetStrm
''' and Main.RdStrm. GetMessage, DeleteMessage and POPQuit reuse that pair, so connect must succeed
''' first, and after POPQuit closes the streams, connect must run again. GetMessage writes one raw
''' message to Main.TempEmail, TranslateHeader parses its headers, and SaveEmailFile copies it into
''' the received folder under a sender-and-date name. getencryptedbody, TranslateMSG and
''' GetEmailStructure read the body back from such files, Base64-decoding it and passing it through
''' DecryptMsg; GetEmailStructure also splits out an attachment, which SaveAttachment writes to
''' disk. The module fields are shared scratch state, so the routines overwrite each other's i, j,
''' tmp, body and buf.
''' </summary>
Module POP3
    ''' <summary>
    ''' Path of the downloaded temp message, refreshed from Main.TempEmail by GetMessage and
    ''' SaveEmailFile.
    ''' </summary>
    Dim tmpfile As String
    ''' <summary>
    ''' tmp is a string accumulator reused by TranslateMSG, GetEmailStructure and SaveEmailFile;
    ''' result receives DecryptMsg's status text in GetEmailStructure and is compared with
    ''' "Structure".
    ''' </summary>
    Dim tmp, result As String
    ''' <summary>
    ''' body holds the Base64-decoded bytes from getencryptedbody, and buf holds DecryptMsg's output
    ''' for the same message.
    ''' </summary>
    Dim body(), buf() As Byte
    Dim res As Boolean
    ''' <summary>
    ''' Shared loop counters for SaveAttachment, GetEmailStructure and the body readers; GetMessage
    ''' and getbody declare their own local i or j, which hide these.
    ''' </summary>
    Dim i, j As Integer
    Dim Server As TcpClient
    ''' <summary>
    ''' Total mailbox size from the STAT reply; it keeps its last value when a later connect stops
    ''' before STAT.
    ''' </summary>
    Public mailsize As Integer = 0

    ''' <summary>
    ''' Removes the first and last characters without checking what they are, so a six-character
    ''' "abcd" in quotes gives abcd, and an empty string gives "".
    ''' </summary>
    Function noquotes(ByVal str As String) As String
        If str <> "" Then
            Return Mid(str, 2, str.Length - 2)
        Else : Return ""
        End If

    End Function

    '************************************************************************
    '
    '   create and openning TCP/IP session between user to the email server
    '   called by main form to log in when the main form is loaded
    '
    '************************************************************************

    Function connect() As Integer
        Dim MSGINDEXCOUNT As Integer
        Dim Str As String
        Dim MsgS() As String
        Try
            ' Returns the message count from STAT on success. Returns -1 when any reply is not +OK
            ' or an exception occurs. Returns 0, the function's default, when no server is set or
            ' the TCP connection cannot be opened.
            Dim popserver As String = LoadFromreg(7) ' pop3 server's name
            Dim _Password As String = LoadFromreg(5) ' mail password
            Dim popuser As String = LoadFromreg(4) ' pop user name

            ' Exit Try jumps past the End Try, so the function returns its default of 0.
            If popserver.Trim = "" Then 'if no server is set
                Exit Try
            End If
            ' create tcpclient and netstream, streamreader object for sending and receiving communication between mail server
            Try
                ' Storing the stream and reader on Main lets the other functions in this module
                ' speak on this same session.
                Server = New TcpClient(popserver.Trim, 110)
                Main.NetStrm = Server.GetStream() ' create netstream
                Main.RdStrm = New System.IO.StreamReader(Main.NetStrm)
            Catch excp As Exception
                MsgBox(excp.Message)
                Exit Function
            End Try

            ' The greeting is read and discarded so that the next ReadLine lines up with the reply
            ' to USER.
            Str = Main.RdStrm.ReadLine ' receive initial response from pop server
            Str = "USER " & popuser.Trim & vbCrLf
            Dim MYStr As [Byte]() = System.Text.Encoding.ASCII.GetBytes(Str.ToCharArray())
            Main.NetStrm.Write(MYStr, 0, MYStr.Length) ' send User name to the server
            Str = Main.RdStrm.ReadLine
            ' Only the first three characters are tested; a reply shorter than three characters
            ' makes Substring throw, and the outer Catch returns -1.
            If Not (Str.Substring(0, 3) = "+OK") Then
                MsgBox("Invalid user Name")
                connect = -1
                Exit Try
            End If
            Str = "PASS " & _Password & vbCrLf
            MYStr = System.Text.Encoding.ASCII.GetBytes(Str.ToCharArray())
            Main.NetStrm.Write(MYStr, 0, MYStr.Length) ' send password
            Str = Main.RdStrm.ReadLine
            If Not (Str.Substring(0, 3) = "+OK") Then
                MsgBox("Invalid Password; " & Str)
                connect = -1
                Exit Try
            End If
            Str = "STAT" & vbCrLf
            MYStr = System.Text.Encoding.ASCII.GetBytes(Str.ToCharArray())
            Main.NetStrm.Write(MYStr, 0, MYStr.Length) ' send stat command (request for mail info)
            Str = Main.RdStrm.ReadLine
            If Not (Str.Substring(0, 3) = "+OK") Then
                MsgBox("could not log your in; " & Str)
                connect = -1
                Exit Try
            End If

            ' For example, the reply "+OK 3 5120" splits into three parts, giving a return of 3
            ' and a mailsize of 5120; non-numeric parts throw on the Integer conversion and land
            ' in the Catch.
            MsgS = Str.Split(" "c) ' array of messege info
            ' MsgS(0) = +OK
            ' MsgS(1) = MSG Index Number
            ' msgs(2) = mail size  
            MSGINDEXCOUNT = MsgS(1)
            mailsize = MsgS(2) ' total size of mail
            connect = MSGINDEXCOUNT

        Catch excp As Exception
            MsgBox(excp.Message)
            Return -1
        End Try
    End Function

    '*******************************************************
    '
    ' Function for deleting messege from server
    ' uses tcpclient's netstream object to send DELE command
    ' and streamreader object to receive acknowledgment
    '
    '********************************************************
    Function DeleteMessage(ByVal msgIndex As Integer) As Integer
        Dim Str As String
        Try
            ' Returns 11 when the server answers +OK, -1 for any other reply, and the default 0
            ' after an exception. Under POP3, the message is only marked here and is removed when
            ' the session ends with QUIT.
            Str = "DELE " & msgIndex.ToString & vbCrLf
            Dim MYStr As [Byte]() = System.Text.Encoding.ASCII.GetBytes(Str.ToCharArray())
            Main.NetStrm.Write(MYStr, 0, MYStr.Length)
            Str = Main.RdStrm.ReadLine
            If Not (Str.Substring(0, 3) = "+OK") Then
                MsgBox("Could Not Delete Message")
                DeleteMessage = -1
                Exit Try
            End If
            Return 11
        Catch excp As Exception
            MsgBox(excp.Message)
        End Try
    End Function

    '*********************************************************
    '
    '   Quit Function. this send Quit command to the server,
    '   reads one line of response and closes the
    '   streamreader and netstream objects
    '
    '********************************************************
    Sub POPQuit()
        Try
            ' POP3 command keywords are case-insensitive, so "Quit" works as QUIT.
            Dim Str As String = "Quit " & vbCrLf
            Dim MYstr As [Byte]() = System.Text.Encoding.ASCII.GetBytes(Str.ToCharArray())
            Main.NetStrm.Write(MYstr, 0, MYstr.Length)
            ' The reply is read only to consume it before both streams are closed; the caller must
            ' run connect again before any further command.
            Str = Main.RdStrm.ReadLine
            Main.RdStrm.Close() ' close stream reader object
            Main.NetStrm.Close() ' close net stream ojbect

        Catch excp As Exception
            MsgBox(excp.Message)
        End Try

    End Sub

    '**************************************************************************
    '
    '   GetMessage function:
    '   get message and saves it in temporary file
    '   using the parameter msgindex as the message index number
    '   by going through the RETR command on the message index
    '   number the loop goes until it reaches the last line "."
    '
    '***************************************************************************
    Function GetMessage(ByVal msgindex As Integer) As Boolean
        Dim i As Integer
        Dim MsgString As String
        Dim strR As String

        ' The temp file is opened with append False, so each call replaces the previous message.
        tmpfile = Main.TempEmail
        Dim writer As New StreamWriter(tmpfile, False) ' create temp file
        Try
            ' receive size of the message
            MsgString = "LIST " & msgindex.ToString & vbCrLf
            ' convert with the encodding aski to byte array
            Dim str() As Byte = System.Text.Encoding.ASCII.GetBytes(MsgString.ToCharArray())
            ' send command to mail server
            Main.NetStrm.Write(str, 0, str.Length)
            ' read responses
            strR = Main.RdStrm.ReadLine
        Catch excp As InvalidOperationException
            ' Only InvalidOperationException is caught around LIST; on this path the writer is
            ' closed and the function returns False.
            MsgBox("Message Retrival Failed: " & vbCrLf & Err.ToString)
            writer.Close()
            GetMessage = False
            Exit Function
        End Try
        GetMessage = False
        Dim MsgS() As String
        MsgS = strR.Split(" "c) ' array of messege info
        ' Requires a +OK reply with exactly three space-separated parts; otherwise the function
        ' returns False, leaving an empty temp file.
        If strR.Substring(0, 3) = "+OK" And MsgS.Length = 3 Then
            'MsgS(0) = +OK
            'MsgS(1) = MSG Index Number
            'msgs(2) = mail size  
            i = CInt(MsgS(2)) ' size of mail
            MsgString = "RETR " & msgindex.ToString & vbCrLf
            Dim str() As Byte = System.Text.Encoding.ASCII.GetBytes(MsgString.ToCharArray())
            Main.NetStrm.Write(str, 0, str.Length) ' send RETR command
            ' The RETR status line is read and discarded without being checked.
            strR = Main.RdStrm.ReadLine 'read response
            Dim Line, Percentage, space As Single
            ' This is the scale factor for the progress bar. For a message of 2060 octets, space
            ' is 0.05, so 1000 characters received gives 50 percent, and values above 100 are
            ' clamped.
            space = CSng(103 / i)
            strR = Main.RdStrm.ReadLine  'read email line by line
            writer.WriteLine(strR)
            ' Line counts only the characters read, without line terminators, so the running total
            ' trails the octet size that LIST reported.
            Line = strR.Length
            Main.ProgBar1.Value = 0
            Main.StatusLabel1.Text = "0 Kb."
            Main.StatusStrip1.Refresh()
            Application.DoEvents()
            Main.Refresh()
            Try
                ' The lone "." terminator is itself written to the file before the loop condition
                ' ends the loop.
                While strR <> "." ' loop for reading line by line and put in to X (temporary file)
                    strR = Main.RdStrm.ReadLine
                    ' count holds the whole kilobytes before this line is added, so the label is
                    ' refreshed only when the total crosses a 1024-character boundary.
                    Dim count As Integer = CInt(Int(Line / 1024))
                    Line += strR.Length
                    Percentage = Int(Line * space)
                    If Percentage > 100 Then
                        Percentage = 100
                    End If
                    Main.ProgBar1.Value = Percentage
                    Application.DoEvents()
                    If Not count = Int(Line / 1024) Then
                        Main.StatusLabel1.Text = Int(Line / 1024) & " Kb. Received"
                        Main.StatusStrip1.Refresh()
                        Application.DoEvents()
                    End If
                    writer.WriteLine(strR)    ' save line
                End While
                Main.StatusLabel1.Text = "<< Progress bar"
                Main.ProgBar1.Value = 0
                writer.Close()
                GetMessage = True
            Catch excp As Exception
                ' POPQuit closes the shared streams, so after a transfer error, connect must be
                ' called again before any other command.
                POPQuit()
                MsgBox(excp.Message)
                Main.StatusLabel1.Text = "Communication Error"
                Main.ProgBar1.Value = 0
                writer.Close()
            End Try
        Else
            writer.Close()
        End If
    End Function

   
    ''' <summary>
    ''' Returns the decrypted body as ASCII text, or "" when the file is missing, the Base64 body
    ''' cannot be read, or DecryptMsg returns Nothing.
    ''' </summary>
    Function TranslateMSG(ByVal file As String) As String
        tmp = ""
        ' if file esist
        If My.Computer.FileSystem.FileExists(file) Then
            body = getencryptedbody(file)
            If body Is Nothing Then Return tmp  'if could not retrieve email structure then exit
            buf = DecryptMsg(body, res)
            If buf Is Nothing Then Return tmp
            Return System.Text.Encoding.ASCII.GetString(buf)
        End If
        Return ""
    End Function

    ' ********************************************************************
    '
    ' Routine for saving attachments to the documents folder,
    ' adding a number to the name when the file already exists
    '
    '*********************************************************************

    Sub SaveAttachment(ByVal myemail As Email)
        Dim doclocation As String = Main.DocsFolder
        Dim AttachmentNAME As String
        Try
            ' Path.GetFileName strips any folder part from the attachment name carried in the
            ' message.
            AttachmentNAME = Path.GetFileName(myemail._AttachmentName)
        Catch excp As ArgumentException
            MsgBox(excp.Message)
            Exit Sub
        End Try
        Dim FName, Extension As String
        If AttachmentNAME = "" Then
            Exit Sub
        End If

        ' This scans backwards for the last dot. For "a.b.txt", i stops at 3, giving the extension
        ' "txt" and the base name "a.b".
        For i = AttachmentNAME.Length - 1 To 1 Step -1
            If AttachmentNAME.Substring(i, 1) = "." Then
                Exit For
            End If
        Next i
        Extension = AttachmentNAME.Substring(i + 1, AttachmentNAME.Length - i - 1)
        FName = AttachmentNAME.Substring(0, i)
        i = 1
        Try
            ' The folder and name are joined by plain concatenation. Each clash tries the next
            ' numbered name, "a.b(1).txt", then "a.b(2).txt", and so on, until an unused name is
            ' found.
            While My.Computer.FileSystem.FileExists(doclocation + AttachmentNAME)
                AttachmentNAME = FName & "(" & i & ")." & Extension
                i += 1
            End While
            My.Computer.FileSystem.WriteAllBytes(doclocation + AttachmentNAME, myemail._AttachmentBody, False)

        Catch excp As Exception
            MsgBox(excp.Message)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Builds an Email from a saved message file. It copies the header fields, then decrypts the
    ''' body and splits it into an attachment name and a Base64 attachment payload. Each structural
    ''' failure offers to recycle the file and sets _CC to "Structure" as a marker for the caller.
    ''' </summary>
    Function GetEmailStructure(ByVal file As String) As Email
        Dim emailheader As EmailHeader
        GetEmailStructure._AttachmentBody = Nothing
        GetEmailStructure._From = ""
        GetEmailStructure._To = ""
        GetEmailStructure._Received = ""
        GetEmailStructure._Date = ""
        GetEmailStructure._Subject = ""
        GetEmailStructure._AttachmentName = ""
        GetEmailStructure._CC = ""
        ' if file dont exist
        If Not My.Computer.FileSystem.FileExists(file) = True Then Exit Function
        ' translate header and failed then exit
        emailheader = TranslateHeader(file) ' translate what we know about email
        If Not emailheader._Error = "" Then Exit Function
        GetEmailStructure._From = emailheader._From
        GetEmailStructure._To = emailheader._To
        ' The header date goes into _Received; _Date stays "".
        GetEmailStructure._Received = emailheader._Date
        GetEmailStructure._Subject = emailheader._Subject
        GetEmailStructure._CC = emailheader._CC
        ' A Nothing here means getencryptedbody found a multipart body, hit a Base64 error, or
        ' found no body.
        body = getencryptedbody(file) ' get encrypted body
        If body Is Nothing Then ' when body error the email structure is erroneous
            Dim Msg As New ATTENTION
            Msg.Label1.Text = "Wrong encrypted structure in email "
            Msg.Label4.Text = "File - " & file & " when Base64 conversion"
            Msg.Label5.Text = "Hit OK to delete email"
            Msg.ShowDialog()

            If Msg.DialogResult = Windows.Forms.DialogResult.OK Then

                ' Deletion goes to the recycle bin; because of UICancelOption.ThrowException, a
                ' cancelled delete throws.
                My.Computer.FileSystem.DeleteFile( _
                                                  file, _
                                                  FileIO.UIOption.OnlyErrorDialogs, _
                                                  FileIO.RecycleOption.SendToRecycleBin, _
                                                  FileIO.UICancelOption.ThrowException)
            End If
            GetEmailStructure._CC = "Structure"
            Exit Function
        End If
        ' Decrypt body
        buf = DecryptMsg(body, result)
        Dim pointer As Integer

        If buf Is Nothing Then ' if could not decrypt body then exit

            ' if decryption failed because structure   delete encrypted file
            If result = "Structure" Then

                Dim Msg As New ATTENTION
                Msg.Label1.Text = "Wrong encrypted structure in email "
                Msg.Label4.Text = "File - " & file & " when decryption"
                Msg.Label5.Text = "Hit OK to delete email"
                Msg.ShowDialog()

                If Msg.DialogResult = Windows.Forms.DialogResult.OK Then
                    My.Computer.FileSystem.DeleteFile( _
                      file, _
                    FileIO.UIOption.OnlyErrorDialogs, _
                    FileIO.RecycleOption.SendToRecycleBin, _
                    FileIO.UICancelOption.ThrowException)

                End If
                GetEmailStructure._CC = "Structure"
            End If
            ' When decryption fails with any status other than "Structure", the function exits
            ' without setting the marker.
            Exit Function
        End If
        pointer = 0
        'Brake down encrypted structure (First Layer)
        If buf.Length < 5 Then  ' if encrypted structure less than 5 bytes (deformed)
            Dim Msg As New ATTENTION
            Msg.Label1.Text = "Wrong encrypted structure in email "
            Msg.Label4.Text = "File - " & file & " size < 5"
            Msg.Label5.Text = "Hit OK to delete email"
            Msg.ShowDialog()

            If Msg.DialogResult = Windows.Forms.DialogResult.OK Then
                My.Computer.FileSystem.DeleteFile( _
                       file, _
                       FileIO.UIOption.OnlyErrorDialogs, _
                       FileIO.RecycleOption.SendToRecycleBin, _
                       FileIO.UICancelOption.ThrowException)

            End If
            GetEmailStructure._CC = "Structure"
            Exit Function
        End If

        ' This searches for a fixed five-byte marker. pointer is set six bytes past the match
        ' start, skipping the marker and the single byte after it.
        For i = 0 To buf.Length - 5
            If buf(i) = 110 And buf(i + 1) = 97 And buf(i + 2) = 109 And buf(i + 3) = 101 And buf(i + 4) = 61 Then
                pointer = i + 6
                Exit For
            End If
        Next i


        ' Zero can only mean "not found", because any match sets pointer to at least 6.
        If pointer = 0 Then       ' if no attachment name exit 
            Dim Msg As New ATTENTION
            Msg.Label1.Text = "Wrong encrypted structure in email "
            Msg.Label4.Text = "File - " & file & " bad attachment"
            Msg.Label5.Text = "Hit OK to delete email"
            Msg.ShowDialog()

            If Msg.DialogResult = Windows.Forms.DialogResult.OK Then
                My.Computer.FileSystem.DeleteFile( _
                                                  file, _
                                                  FileIO.UIOption.OnlyErrorDialogs, _
                                                  FileIO.RecycleOption.SendToRecycleBin, _
                                                  FileIO.UICancelOption.ThrowException)
            End If
            GetEmailStructure._CC = "Structure"
            Exit Function
        End If
        tmp = ""
        ' Copies at least one byte, then stops at a byte of value 34 or 0, which gives the
        ' attachment name.
        Do
            tmp = tmp & Convert.ToChar(buf(pointer))
            pointer += 1
        Loop While Not (buf(pointer) = 34 Or buf(pointer) = 0) ' up until "

        ' The payload begins after the first blank line (CR LF CR LF) following the name; if there
        ' is none, pointer stays just after the name.
        For i = pointer To buf.Length - 4
            If buf(i) = 13 And buf(i + 1) = 10 And buf(i + 2) = 13 And buf(i + 3) = 10 Then ' CR LF CR LF
                pointer = i + 4
                Exit For
            End If
        Next i
        If tmp.Length < 1 Then 'if no attachment file name exit
            Dim Msg As New ATTENTION
            Msg.Label1.Text = "Wrong encrypted structure in email "
            Msg.Label4.Text = "File - " & file & " when reformat body"
            Msg.Label5.Text = "Hit OK to delete email"
            Msg.ShowDialog()

            If Msg.DialogResult = Windows.Forms.DialogResult.OK Then
                My.Computer.FileSystem.DeleteFile( _
                                               file, _
                                               FileIO.UIOption.OnlyErrorDialogs, _
                                               FileIO.RecycleOption.SendToRecycleBin, _
                                               FileIO.UICancelOption.ThrowException)

            End If
            GetEmailStructure._CC = "Structure"
            Exit Function
        End If
        Try
            GetEmailStructure._AttachmentName = tmp
            Dim tmp2 As Byte()
            Dim chars() As Char
            ' Decoded Base64 is always shorter than its text, so a buffer one byte longer than buf
            ' cannot overflow.
            ReDim tmp2(buf.Length)
            ReDim chars(buf.Length - pointer)
            i = pointer
            j = 0
            ' Each outer pass gathers one line, skipping the CR and LF left from the previous
            ' line. It stops at the next CR or at a zero byte.
            Do
                tmp = ""
                Do
                    If Not buf(i) = 13 And Not buf(i) = 10 And Not buf(i) = 0 Then tmp = tmp & Convert.ToChar(buf(i))
                    i += 1
                Loop While Not (buf(i) = 13 Or buf(i) = 0)

                ' Each line is decoded on its own, so each must be complete Base64; for example, a
                ' 4-character line yields 3 bytes.
                Dim decoded As Byte() = Convert.FromBase64String(tmp)
                Array.ConstrainedCopy(decoded, 0, tmp2, j, decoded.Length)
                j += decoded.Length
            Loop While Not (buf(i) = 0)
            ' This trims the buffer to exactly the j decoded bytes.
            ReDim Preserve tmp2(j - 1)
            GetEmailStructure._AttachmentBody = tmp2
        Catch excp As Exception
            Dim Msg As New ATTENTION
            Msg.Label1.Text = "Wrong encrypted structure in email "
            Msg.Label4.Text = "File - " & file & " unpredict.error"
            Msg.Label5.Text = "Hit OK to delete email"
            Msg.ShowDialog()

            If Msg.DialogResult = Windows.Forms.DialogResult.OK Then
                My.Computer.FileSystem.DeleteFile( _
                  file, _
                    FileIO.UIOption.OnlyErrorDialogs, _
                    FileIO.RecycleOption.SendToRecycleBin, _
                    FileIO.UICancelOption.ThrowException)

            End If
            GetEmailStructure._CC = "Structure"
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Returns the raw bytes of the first body block when a header line mentions
    ''' application/pkcs7-mime. Returns Nothing for a multipart body or when no such header exists.
    ''' </summary>
    Function getbody(ByVal file As String) As Byte()
        Dim reader As New StreamReader(file)
        Dim multimime As Boolean = False
        Dim info As FileInfo = My.Computer.FileSystem.GetFileInfo(file)
        Dim j As Integer = info.Length
        i = 0
        ' The buffer is sized from the file length; the body is a subset of the file, so the
        ' copies fit.
        Dim bin(j + 10) As Byte
        Dim Str1 As String
        Dim count1(), Str2 As String
        Dim tmp As Byte()
        Do
            Str2 = reader.ReadLine
            count1 = Split(Str2, "application/pkcs7-mime", , CompareMethod.Binary)
            If count1.Length > 1 Then multimime = True
        Loop While Str2 <> ""
        Str1 = reader.ReadLine

        ' Both the multipart preamble line and the absence of the pkcs7 header reject the file.
        If Str1 = "This is a multi-part message in MIME format." Or multimime = False Then
            reader.Close()
            Return Nothing
        End If
        ' Each copied line gets CR LF back, since ReadLine removes it.
        Str1 = Str1 & vbCrLf
        multimime = False
        Do
            tmp = System.Text.Encoding.ASCII.GetBytes(Str1.ToCharArray())
            Array.ConstrainedCopy(tmp, 0, bin, i, tmp.Length)
            Try
                Str1 = reader.ReadLine
            Catch excp As Exception
                MsgBox(excp.Message)
                reader.Close()
                Return Nothing
            End Try
            Str1 = Str1 & vbCrLf
            i += tmp.Length
            Application.DoEvents()
        Loop While Str1 <> vbCrLf

        ' i counts every byte copied, so bin(i - 3) keeps i - 2 bytes and drops the final CR LF;
        ' for example, "AB" plus CR LF gives i = 4 and keeps 2 bytes.
        ReDim Preserve bin(i - 3)
        reader.Close()
        Return bin

    End Function

    ''' <summary>
    ''' Returns the bytes from the MIME-Version header, or from the first blank line if that comes
    ''' sooner, up to but not including the lone "." line, such as the one SaveEmailFile appends.
    ''' </summary>
    Function GetForwardBody(ByVal file As String) As Byte()
        Dim reader As New StreamReader(file)
        Dim multimime As Boolean = False
        Dim info As FileInfo = My.Computer.FileSystem.GetFileInfo(file)
        Dim j As Integer = info.Length
        i = 0
        Dim bin(j) As Byte
        Dim Str1, Str12 As String
        Dim tmp As Byte()
        Do
            Str1 = reader.ReadLine
            ' Only the first 13 characters, the length of "mime-version:", are compared,
            ' case-insensitively.
            If Str1.Length > 12 Then
                Str12 = Str1.Substring(0, 13)
            Else
                Str12 = Str1
            End If

        Loop While Not (Str12.ToLower = "mime-version:" Or Str12 = "")
        Str1 = Str1 & vbCrLf
        Try
            Do
                Application.DoEvents()
                tmp = System.Text.Encoding.ASCII.GetBytes(Str1.ToCharArray())
                Array.ConstrainedCopy(tmp, 0, bin, i, tmp.Length)
                Str1 = reader.ReadLine
                Str1 = Str1 & vbCrLf
                i += tmp.Length
            Loop While Str1 <> "." & vbCrLf

        Catch excp As Exception
            MsgBox(excp.Message)
            reader.Close()
            Return Nothing
        End Try

        ' bin(i - 1) keeps exactly the i copied bytes, including the last CR LF.
        ReDim Preserve bin(i - 1)
        reader.Close()
        Return bin

    End Function

    ''' <summary>
    ''' Skips the headers up to the first blank line, then Base64-decodes each following line until
    ''' the next blank line. Returns Nothing for a multipart body or any decoding error.
    ''' </summary>
    Function getencryptedbody(ByVal file As String) As Byte()
        Dim reader As New StreamReader(file)
        Dim multimime As Boolean = False
        Dim info As FileInfo = My.Computer.FileSystem.GetFileInfo(file)
        Dim j As Integer = info.Length
        i = 0
        Dim bin(j) As Byte
        Dim Str1 As String
        Dim tmp As Byte()
        Do
            Str1 = reader.ReadLine
        Loop While Not Str1 = ""
        Str1 = reader.ReadLine

        If Str1 = "This is a multi-part message in MIME format." Then
            reader.Close()
            Return Nothing
        End If
        Try
            Do
                Application.DoEvents()
                tmp = Convert.FromBase64String(Str1)
                Array.ConstrainedCopy(tmp, 0, bin, i, tmp.Length)
                Str1 = reader.ReadLine
                i += tmp.Length
            Loop While Not Str1 = ""
        Catch excp As Exception
            reader.Close()
            Return Nothing
        End Try

        ' ReDim to bin(i) keeps i + 1 bytes, so the decoded data is followed by one zero byte.
        ReDim Preserve bin(i)
        reader.Close()
        Return bin
    End Function

    ' *************************************************
    ' translates the email’s header
    ' *************************************************
    Function TranslateHeader(ByVal file As String) As EmailHeader
        ' Reads header lines up to the first blank line and fills an EmailHeader. _Error is set
        ' only when the file is missing; a read exception is swallowed, keeping whatever was
        ' parsed and defaulting the date.
        Dim fields() As String
        Dim tmp As String
        Dim line As String
        Dim Emailheader As EmailHeader
        Emailheader._Error = ""
        Emailheader._From = ""
        Emailheader._To = ""
        Emailheader._CC = ""
        Emailheader._Subject = ""
        Emailheader._Date = ""
        Emailheader._type = ""
        Emailheader._Size = ""

        If Not My.Computer.FileSystem.FileExists(file) = True Then
            Emailheader._Error = "no file"
            Return Emailheader
        End If
        Try
            Dim info As FileInfo = My.Computer.FileSystem.GetFileInfo(file)
            ' The size is in kilobytes rounded to two places; for example, 1536 bytes gives
            ' "1.5Kb".
            Emailheader._Size = CStr(Math.Round(info.Length / 1024, 2)) & "Kb"
            Dim reader As New StreamReader(file)
            Dim DateRef As Boolean = False
            Dim DateParts() As String
            Do
                line = reader.ReadLine
                ' Splits at every colon, so fields(1) holds only the text between the first and
                ' second colons.
                fields = Split(line, ":", , CompareMethod.Binary)
                If fields.Length > 1 Then
                    tmp = fields(1)
                    ' The header name is lowercased but not trimmed, so "From :" with a space does
                    ' not match.
                    Select Case fields(0).ToLower
                        Case "from"
                            Emailheader._From = ClearEmailName(tmp)
                        Case "to"
                            Emailheader._To = ClearEmailName(tmp)
                        Case "cc"
                            Emailheader._CC = ClearEmailName(tmp)
                        Case "subject"
                            ' Skips the eight characters of "subject:", so colons inside the
                            ' subject are kept.
                            Emailheader._Subject = Trim(line.Substring(8, line.Length - 8))
                        Case "date"
                            ' A time with two colons yields at least four fields. The last field
                            ' keeps only two characters, so text after the seconds is dropped.
                            If fields.Length >= 4 Then
                                ' When fields(1) contains "???", the date prefix is withheld and
                                ' DateRef is set, so that a later x-originalarrivaltime header can
                                ' supply it.
                                DateParts = Split(fields(1), "???", , CompareMethod.Binary)
                                If DateParts.Length > 1 Then
                                    DateRef = True
                                    Emailheader._Date = ":" & fields(2) & ":" & fields(3).Substring(0, 2)
                                Else : Emailheader._Date = fields(1) & ":" & fields(2) & ":" & fields(3).Substring(0, 2)

                                End If
                            Else
                                ' When the date has no full time, the current local time is used
                                ' instead.
                                Emailheader._Date = Format(Now, "d MMM yyyy HH:mm:ss")

                            End If
                        Case "x-originalarrivaltime"
                            If DateRef = True Then
                                ' The prefix is taken only when this header comes after the Date
                                ' header.
                                Emailheader._Date = fields(1) & Emailheader._Date
                            End If
                        Case "content-type"
                            Emailheader._type = Trim(tmp)
                    End Select
                End If
            Loop Until line = ""
            Emailheader._Error = ""
            reader.Close()

        Catch excp As Exception
            If Emailheader._Date = "" Then
                Emailheader._Date = Format(Now, "d MMM yyyy HH:mm:ss")
            End If
        End Try

        Return Emailheader
    End Function

    '***************************************************************************
    ' copy the downloaded temp file in to the Receivedemailfolder as a raw
    ' email file named after the sender and date, for further proccessing
    ' and displying or reading the email.
    '*****************************************************************************
    Function SaveEmailFile(ByVal EmailH As EmailHeader) As String
        ' Count is a Byte because it only ever reaches 2.
        Dim Count As Byte = 0
        tmpfile = Main.TempEmail
        Dim FN, FNR As String

        If EmailH._Error = "" Then
            Dim tmpfile2 As String
            Dim S1 As String
            ' The name is built as "F=" plus the sender, then "D=" plus the date, then ".eml";
            ' slashes in the sender become "_" so that they cannot form folders.
            FNR = Main.ReceivedEmailsFolder & "F="
            tmp = EmailH._From.Replace("/", "_").Replace("\", "_")
            FNR = FNR & tmp
            tmp = ""
            Dim X As Char
            ' Spaces are dropped, and : . / \ become "-", so "10:15:30" becomes "10-15-30".
            For Each X In EmailH._Date
                If X <> " " Then
                    If X = ":" Or X = "." Or X = "/" Or X = "\" Then X = "-"
                    tmp = tmp & X 'convert date to file name
                End If
            Next
            FNR = FNR & "D=" & tmp & ".eml"
            Dim rd As New StreamReader(tmpfile) 'temp file with email
            Dim wr As New StreamWriter(FNR, False) ' rename file
            Try
                S1 = rd.ReadLine
                wr.WriteLine(S1)
                ' Count rises each time a non-empty line follows an empty one. The copy keeps the
                ' headers and the first body block, and writes the start of a second block as an
                ' empty line, which is where getencryptedbody and getbody stop.
                Do Until Count = 2 Or S1 Is Nothing
                    FN = S1
                    S1 = rd.ReadLine
                    If FN = "" And Not S1 = "" Then Count += 1
                    If Count = 2 Then S1 = ""

                    wr.WriteLine(S1)
                Loop
                ' WriteLine adds its own line end after the CR LF, so the file ends with a lone
                ' "." line followed by an empty line.
                wr.WriteLine("." & vbCrLf)
                wr.Close()
                rd.Close()
                tmpfile2 = FNR

            Catch excp As Exception
                MsgBox(excp.Message)
                wr.Close()
                rd.Close()
                ' On a copy failure, the temp message is deleted and "" is returned.
                If My.Computer.FileSystem.FileExists(tmpfile) Then My.Computer.FileSystem.DeleteFile(tmpfile)
                Return ""
            End Try
            Return tmpfile2
        Else : Return ""
        End If
    End Function

    ''' <summary>
    ''' Returns the text after the first "&lt;" with any "&gt;" removed; for example, "Label
    ''' &lt;value&gt;" gives "value". Without "&lt;", it strips both brackets and trims.
    ''' </summary>
    Function ClearEmailName(ByVal strname As String) As String
        Dim tmpstring() As String
        tmpstring = Split(strname, "<", , CompareMethod.Binary)

        If tmpstring.Length > 1 Then
            tmpstring(1) = Replace(tmpstring(1), ">", "", , , CompareMethod.Binary)
            Return Trim(tmpstring(1))
        Else
            strname = Replace(strname, "<", "", , , CompareMethod.Binary)
            strname = Replace(strname, ">", "", , , CompareMethod.Binary)
            Return Trim(strname)
        End If

    End Function


End Module
