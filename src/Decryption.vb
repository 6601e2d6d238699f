#Region "Imports"
Imports System.Security.Cryptography.Pkcs
Imports system.Threading
Imports System.Text
Imports System.Security.Cryptography
Imports System.Security.Cryptography.Xml
Imports System.Security.Permissions

#End Region

Module Decryption
    ''' <summary>
    ''' Module-level scratch state shared between calls; tmp holds the last name string parsed, and
    ''' the catch block in DecryptMsg reads it again to fill the NeedKey dialog.
    ''' </summary>
    Private tmp, tmp1 As String
    Private splittmp() As String
    Private subj As X509IssuerSerial
    Private content As Byte()
    Private i As Integer
    Private start As Integer
    Structure SignInfo
        Dim Sname As String
        Dim Scompany As String
        Dim Scity As String
        Dim Sstate As String
        Dim Scountry As String
        Dim Semail As String
        Dim SThumbprint As String


    End Structure
    ''' <summary>
    ''' Overwritten by each DecryptMsg call, so after it returns these describe the signer of the
    ''' last message handled.
    ''' </summary>
    Public signer As SignerInfo
    Public signerinfo As SignInfo

    ''' <summary>
    ''' Reverses SignAndEncrypt: decodes and decrypts the envelope, skips the inner MIME header,
    ''' base64-decodes the signed message, verifies it and returns its content; status ends as
    ''' "True", "Structure" (bad layout or failed check) or "Certificate" (other decrypt failure),
    ''' and every failure returns Nothing.
    ''' </summary>
    Public Function DecryptMsg(ByVal encodedEnvelopedCms() As Byte, ByRef status As String) As Byte()
        tmp = ""
        Dim myenvlp As EnvelopedCms = New EnvelopedCms
        tmp = System.Text.Encoding.ASCII.GetString(encodedEnvelopedCms)
        Try
            'Check for Certificate
            myenvlp.Decode(encodedEnvelopedCms)
            status = True

            ' Lets decrypt the message
            i = myenvlp.Certificates.Count
            ' The mail is encrypted for its recipient and its sender: name the recipient's key.
            For Each recipient As RecipientInfo In myenvlp.RecipientInfos
                ' The cast holds because Encryption builds recipients with
                ' SubjectIdentifierType.IssuerAndSerialNumber.
                subj = recipient.RecipientIdentifier.Value
                ' Stops at the first recipient whose issuer name contains "E=" plus the stored
                ' value; with no match, subj keeps the last recipient's identifier.
                If subj.IssuerName.Contains("E=" & RegistryOp.LoadFromreg(3)) Then Exit For
            Next
            ' Stays "Not available" in the dialog unless a signer certificate is reached further
            ' down.
            signerinfo.SThumbprint = "Not available"
            tmp = subj.IssuerName
            myenvlp.Decrypt(New System.Security.Cryptography.X509Certificates.X509Certificate2Collection(MakeCert.GetCertificate(RegistryOp.LoadFromreg(1))))
            content = myenvlp.ContentInfo.Content
            start = 0
            If content.Length < 4 Then
                status = "Structure"
                Return Nothing
            End If
            ' Finds the first CRLF CRLF that ends the MIME header; for "A\r\n\r\nXYZ" the match is
            ' at i = 1, so start = 5.
            For i = 0 To content.Length - 4
                If content(i) = 13 And content(i + 1) = 10 And content(i + 2) = 13 And content(i + 3) = 10 Then
                    start = i + 4
                    Exit For
                End If
            Next
            ' A match always gives start of at least 4, so 0 means no blank line was found.
            If start = 0 Then
                status = "Structure"
                Return Nothing
            End If
            Dim arr(content.Length - start - 1) As Byte
            Array.ConstrainedCopy(content, start, arr, 0, (content.Length - start - 1))
            arr = Convert.FromBase64CharArray(System.Text.Encoding.ASCII.GetChars(arr), 0, arr.Length - 1)

            Dim signedmsg As New SignedCms
            signedmsg.Decode(arr)
            ' VerifyMsg decodes the bytes again and checks only the signature, not the certificate
            ' chain.
            If Not VerifyMsg(arr) Then
                status = "Structure"
                Return Nothing
            End If
            signer = signedmsg.SignerInfos(0)
            signerinfo.Sname = ""
            signerinfo.Scompany = ""
            signerinfo.Scity = ""
            signerinfo.Sstate = ""
            signerinfo.Scountry = ""
            signerinfo.Semail = ""
            signerinfo.SThumbprint = signer.Certificate.Thumbprint
            tmp = signer.Certificate.SubjectName.Name
            ' Split leaves a leading space on every part after the first, which is why the cases
            ' below start with a space; "CN=" has none, so only a leading CN is read as the name.
            splittmp = Split(tmp, ",")
            For Each tmp1 In splittmp
                If tmp1.Substring(0, 3) = "CN=" Then signerinfo.Sname = Trim(tmp1.Substring(3, tmp1.Length - 3))
                Select Case tmp1.Substring(0, 3)
                    Case " O="
                        signerinfo.Scompany = Trim(tmp1.Substring(3, tmp1.Length - 3))
                    Case " L="
                        signerinfo.Scity = Trim(tmp1.Substring(3, tmp1.Length - 3))
                    Case " S="
                        signerinfo.Sstate = Trim(tmp1.Substring(3, tmp1.Length - 3))
                    Case " C="
                        signerinfo.Scountry = Trim(tmp1.Substring(3, tmp1.Length - 3))
                    Case " E="
                        signerinfo.Semail = Trim(tmp1.Substring(3, tmp1.Length - 3))
                End Select
            Next
            ' Now the signed payload, the attachment MIME part built by Encryptemail.
            content = signedmsg.ContentInfo.Content

        Catch ex As Exception
            ' A message starting "ASN1 unexpected" is treated as malformed data; other failures
            ' count as a missing or unusable key and get the signer details parsed from tmp.
            If (tmp <> "") And ex.Message.Substring(0, 15) <> "ASN1 unexpected" Then

                status = "Certificate"

                splittmp = Split(tmp, ",")
                For Each tmp1 In splittmp
                    If Left(tmp1, 3) = "CN=" Then signerinfo.Sname = Trim(tmp1.Substring(3, tmp1.Length - 3))
                    Select Case Left(tmp1, 3)
                        Case " O="
                            signerinfo.Scompany = Trim(tmp1.Substring(3, tmp1.Length - 3))
                        Case " L="
                            signerinfo.Scity = Trim(tmp1.Substring(3, tmp1.Length - 3))
                        Case " S="
                            signerinfo.Sstate = Trim(tmp1.Substring(3, tmp1.Length - 3))
                        Case " C="
                            signerinfo.Scountry = Trim(tmp1.Substring(3, tmp1.Length - 3))
                        Case " E="
                            signerinfo.Semail = Trim(tmp1.Substring(3, tmp1.Length - 3))
                    End Select

                Next
                ' The dialog is shown only when Main.ShowError is set; status is set either way.
                If Main.ShowError = True Then
                    Dim myneedkey As New NeedKey
                    NeedKey.Label5.Text = "Name: " & signerinfo.Sname
                    NeedKey.Label6.Text = "Company: " & signerinfo.Scompany
                    NeedKey.Label7.Text = "E-mail: " & signerinfo.Semail
                    NeedKey.Label10.Text = "City: " & signerinfo.Scity
                    NeedKey.label8.Text = "State: " & signerinfo.Sstate
                    NeedKey.label12.Text = "Country: " & signerinfo.Scountry
                    NeedKey.Label11.Text = "Thumbprint: " & signerinfo.SThumbprint

                    NeedKey.ShowDialog()
                End If
            Else
                status = "Structure"
            End If
            DecryptMsg = Nothing
            Exit Function
        End Try
        status = "True"
        Return content
    End Function

    Public Function VerifyMsg(ByVal encodedSignedCms() As Byte) As Boolean
        'Check for Certificate
        Dim signedmsg As New SignedCms
        Try
            signedmsg.Decode(encodedSignedCms)
            ' Passing True checks the signature alone; the signer certificate is not validated,
            ' and exceptions other than CryptographicException propagate to the caller.
            signedmsg.CheckSignature(True)
        Catch ex As System.Security.Cryptography.CryptographicException
            MsgBox("Message was tampedered with after your recepient created it:" & _
                   ex.Message())
            Return False
        End Try
        Return True
    End Function

End Module
