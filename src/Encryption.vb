Imports System.Security.Cryptography.Pkcs
Imports System.Security.Cryptography.X509Certificates
Imports System.IO


Module Encryption

    Dim tmp2 As String
    Dim bodystring As String
    Private i As Integer

    ''' <summary>
    ''' Signs content with Scert, wraps the base64 signature (72-column lines) in a MIME header,
    ''' encrypts that for Rcert and Scert, and returns the envelope as base64 in 76-column lines, or
    ''' Nothing after a message box on any error.
    ''' </summary>
    Public Function SignAndEncrypt(ByVal content As Byte(), ByVal Scert As System.Security.Cryptography.X509Certificates.X509Certificate2, ByVal Rcert As System.Security.Cryptography.X509Certificates.X509Certificate2) As Byte()

        Try
            Dim bodybytes As Byte()
            Dim signedBytes As Byte()
            Dim signer As CmsSigner
            Dim counter As Integer


            counter = 0
            ' sign
            Dim msgContent As New ContentInfo(content)
            Dim signedMsg As New SignedCms(msgContent)
            signer = New CmsSigner(Scert)

            signedMsg.ComputeSignature(signer)
            signedBytes = signedMsg.Encode()
            ' This header ends in CRLF CRLF, the blank line DecryptMsg searches for.
            bodystring = "Content-Type: application/pkcs7-mime; name=""smime.p7m""" & ControlChars.NewLine
            bodystring = bodystring & "Content-Transfer-Encoding: base64" & ControlChars.NewLine & ControlChars.NewLine
            bodybytes = System.Text.Encoding.ASCII.GetBytes(bodystring.ToCharArray())
            counter = counter + bodybytes.Length
            signedBytes = ConvertToBase64Array(signedBytes)
            signedBytes = formatarray(signedBytes, 72)
            ' Grows the buffer from header size to header plus signature so the copy below fits
            ' after counter.
            ReDim Preserve bodybytes(counter + signedBytes.Length)
            Array.ConstrainedCopy(signedBytes, 0, bodybytes, counter, signedBytes.Length)

            msgContent = New ContentInfo(bodybytes)

            Dim envelopedMsg As New EnvelopedCms(msgContent)
            ' For the recipient and, so that the Sent box can open it, for the sender too.
            Dim recipients As New CmsRecipientCollection(SubjectIdentifierType.IssuerAndSerialNumber, New X509Certificate2Collection({Rcert, Scert}))
            ' Scert is a recipient too, so the sender's own key can open the message; DecryptMsg
            ' picks the matching recipient.
            envelopedMsg.Encrypt(recipients)
            Dim encodedEnvelopedCms As Byte() = envelopedMsg.Encode()
            encodedEnvelopedCms = ConvertToBase64Array(encodedEnvelopedCms)
            encodedEnvelopedCms = formatarray(encodedEnvelopedCms, 76)
            Return encodedEnvelopedCms
        Catch ex As Exception
            MsgBox("Error: " & ex.Message & "occured during encryption of e-mail. Posssible malfunction" & ControlChars.NewLine & _
                   " on your computer as e-mail was being encrypted, try again.")
            Return Nothing
        End Try


    End Function

    ''' <summary>
    ''' Builds a MIME part from the attachment file (header with the bare file name, base64 body in
    ''' 76-column lines) and stores its signed, encrypted form in _AttachmentBody; on failure
    ''' _AttachmentBody becomes Nothing.
    ''' </summary>
    Public Sub Encryptemail(ByRef myemail As Email, ByVal Sendercert As System.Security.Cryptography.X509Certificates.X509Certificate2, ByVal Receivcert As System.Security.Cryptography.X509Certificates.X509Certificate2)
        Try

            Dim strBodyMessage As String
            Dim arrText As Byte()
            Dim arrBodyText As Byte()
            Dim thisEncoding As System.Text.Encoding = System.Text.Encoding.ASCII
            Dim arrBodyTextCounter As Integer
            Dim strTokens() As String
            Dim att As Byte()

            att = My.Computer.FileSystem.ReadAllBytes(myemail._AttachmentName)
            ' Base64 grows data by 4/3 and 76-column CRLFs add about 2.6%, so 1.4 times plus 500
            ' for the header fits; 1000 bytes become 1336 characters plus 17 line breaks, 1370, in
            ' a 1901-element buffer.
            ReDim arrBodyText(att.Length * 1.4 + 500)
            arrBodyTextCounter = 0
            ' get the attachment name alone

            strTokens = Split(myemail._AttachmentName, "\")
            ' Keeps the text after the last backslash as the file name shown in the header.
            If strTokens.Length > 0 Then tmp2 = strTokens(strTokens.Length - 1)
            strBodyMessage = "Content-Type: application/octet-stream; name=""" & tmp2 & """" & ControlChars.NewLine

            strBodyMessage = strBodyMessage & "Content-Transfer-Encoding: base64" & ControlChars.NewLine & ControlChars.NewLine
            arrText = thisEncoding.GetBytes(strBodyMessage.ToCharArray)
            arrText.CopyTo(arrBodyText, arrBodyTextCounter)
            arrBodyTextCounter = arrBodyTextCounter + arrText.Length

            att = ConvertToBase64Array(att)

            arrText = formatarray(att, 76)

            Array.ConstrainedCopy(arrText, 0, arrBodyText, arrBodyTextCounter, arrText.Length)
            arrBodyTextCounter = arrBodyTextCounter + arrText.Length
            ' Trims the oversized buffer down to what was written.
            ReDim Preserve arrBodyText(arrBodyTextCounter)
            myemail._AttachmentBody = SignAndEncrypt(arrBodyText, Sendercert, Receivcert)

        Catch ex As Exception
            MsgBox("Error: " & ex.Message & " Occured during encryption process. Posible due to malfunction" & ControlChars.NewLine & "of another program or hardware malfunction. Try again")
            myemail._AttachmentBody = Nothing
        End Try


    End Sub

    ''' <summary>
    ''' Base64-encodes into a char buffer about 1.5 times the input, then trims the unused zero
    ''' characters at its end; 3 bytes give a 5-slot buffer, 4 characters written, so i stops at 3
    ''' and the array keeps slots 0 to 3.
    ''' </summary>
    Public Function ConvertToBase64Array(ByVal buf() As Byte) As Byte()

        Dim temp(Int(buf.Length * 1.5)) As Char
        Convert.ToBase64CharArray(buf, 0, buf.Length, temp, 0)
        ' Uses the module-level i, which the ReDim below relies on after the loop exits.
        For i = temp.Length - 1 To 1 Step -1
            If temp(i) <> ChrW(0) Then Exit For
        Next i
        ReDim Preserve temp(i)
        Return System.Text.Encoding.ASCII.GetBytes(temp)
    End Function
    ''' <summary>
    ''' Cuts buf into lines of size bytes joined by CRLF, with no CRLF after the last line; 150
    ''' bytes at 72 give 72+CRLF, 72+CRLF, then 6 bytes, 154 in all.
    ''' </summary>
    Public Function formatarray(ByVal buf() As Byte, ByVal size As Integer) As Byte()

        ' An extra tenth plus 100 covers the CRLF overhead, 2 bytes per line of 72 or 76.
        Dim temp(Int(buf.Length * 1.1) + 100) As Byte
        Dim l As Integer
        Dim m, n As Integer

        n = size
        l = 0
        For m = 0 To buf.Length - 1 Step size
            ' True when this chunk reaches the end of buf, including an exact fit, so the final
            ' line gets no break.
            If m + size > buf.Length - 1 Then
                n = buf.Length - m
                Array.ConstrainedCopy(buf, m, temp, l, n)
                l = l + n
            Else
                Array.ConstrainedCopy(buf, m, temp, l, n)
                l = l + n
                temp(l) = 13
                temp(l + 1) = 10
                l = l + 2
            End If
        Next m
        ' Trims to the bytes written; an empty buf leaves l at 0 and returns an empty array.
        ReDim Preserve temp(l - 1)
        Return temp
    End Function

End Module
