' Fills a read-only style text report about the certificate in Main.Certificate when the dialog
' loads. Loading calls extractdata, which clears the box and appends general fields, the serial
' number and each extension, then public and private key details, in that order. An exception in
' the first part shows a message and stops before any key output, while one in the private-key
' part is silently ignored.
Imports System.Security.Cryptography.X509Certificates

Public Class ViewCert

    ''' <summary>
    ''' Closes the dialog and reports OK to the caller of ShowDialog.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Main.Certificate must be set before the dialog is shown; if it is Nothing, the first
    ''' property access throws and the catch message appears.
    ''' </summary>
    Private Sub ViewCert_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        extractdata(Main.Certificate)
    End Sub

    Private Sub extractdata(ByVal cert As X509Certificate2)
        Try
            ' Clearing first means reopening the dialog shows only the current certificate.
            TextBox1.Clear()
            TextBox1.AppendText("Version " & cert.Version.ToString & vbCrLf)
            TextBox1.AppendText("Signature algorithm: " & cert.SignatureAlgorithm.FriendlyName & vbCrLf)
            TextBox1.AppendText("Valid FROM: " & cert.NotBefore & "    TILL: " & cert.NotAfter & vbCrLf)
            TextBox1.AppendText("Subject name: " & cert.SubjectName.Name & vbCrLf)
            TextBox1.AppendText("Simple name: " & cert.GetNameInfo(X509NameType.SimpleName, True) & vbCrLf)
            TextBox1.AppendText("Issuer name: " & cert.Issuer & vbCrLf)
            ' Eight hex digits or fewer is at most 32 bits, so the serial fits in Int64 and a
            ' decimal form is added. For example, "1A" gives dec=26. Longer serials are shown in
            ' hex only.
            If cert.SerialNumber.Length < 9 Then
                TextBox1.AppendText("Serial number: hex=" & cert.SerialNumber & _
                                    " dec=" & Convert.ToInt64(cert.SerialNumber, 16) & vbCrLf)
            Else
                TextBox1.AppendText("Serial number: hex=" & cert.SerialNumber & vbCrLf)
            End If
            TextBox1.AppendText("Email name: " & cert.GetNameInfo(X509NameType.EmailName, True) & vbCrLf)
            TextBox1.AppendText("URL name: " & cert.GetNameInfo(X509NameType.UrlName, True) & vbCrLf)
            TextBox1.AppendText("Thumbprint: " & cert.Thumbprint & vbCrLf)
            Dim i As Integer = 1
            Dim str, strabn, strnumber As String
            Dim char1, strarr() As String
            ' Each extension gets a header numbered from 1, followed by its single-line formatted
            ' value.
            For Each extension As X509Extension In cert.Extensions
                TextBox1.AppendText("----------------Extention " & i & " --------------" & vbCrLf)
                i += 1
                str = extension.Format(False)
                ' The length check keeps the Substring calls below in range; shorter values are
                ' printed unchanged.
                If str.Length > 10 Then
                    ' For this prefix, the text after the first six characters is split on spaces.
                    ' Each token is parsed with Convert.ToByte, offset by &H12 and turned into a
                    ' character, and the result is labelled ABN.
                    If str.Substring(0, 5) = "16 0b" Then
                        strabn = str.Substring(6, str.Length - 6)
                        strarr = Split(strabn, " ")
                        str = "ABN: "
                        For Each char1 In strarr
                            str += Convert.ToChar(Convert.ToByte(char1) + &H12)
                        Next
                    End If
                    ' This does the same rebuild under the Number label. A value already rebuilt
                    ' above starts with "ABN: ", so it cannot match here.
                    If str.Substring(0, 5) = "16 0a" Then
                        strnumber = str.Substring(6, str.Length - 6)
                        strarr = Split(strnumber, " ")
                        str = "Number: "
                        For Each char1 In strarr
                            str += Convert.ToChar(Convert.ToByte(char1) + &H12)
                        Next
                    End If
                End If
                TextBox1.AppendText(str & vbCrLf)
            Next
        Catch ex As Exception
            MsgBox("It is impossible, please select key")
            Exit Sub
        End Try

        ' ToXmlString(False) exports only public parameters.
        Dim xmlString As String = cert.PublicKey.Key.ToXmlString(False)
        TextBox1.AppendText(vbCrLf & "======== Public Key ========" & vbCrLf & xmlString & vbCrLf)
        TextBox1.AppendText("Siganture Alorithm: " & cert.PublicKey.Key.SignatureAlgorithm & vbCrLf)
        TextBox1.AppendText("Exchange Alorithm: " & cert.PublicKey.Key.KeyExchangeAlgorithm & vbCrLf)
        TextBox1.AppendText("Key size: " & cert.PublicKey.Key.KeySize.ToString & vbCrLf)
        ' If reading the private key fails, the report may have no private key section or only
        ' part of one.
        Try
            ' Because False is passed, even this section lists only the key pair's public
            ' parameters.
            xmlString = cert.PrivateKey.ToXmlString(False)
            TextBox1.AppendText(vbCrLf & "======== Private Key ========" & vbCrLf & xmlString & vbCrLf)
            TextBox1.AppendText("Siganture Alorithm: " & cert.PrivateKey.SignatureAlgorithm & vbCrLf)
            TextBox1.AppendText("Exchange Alorithm: " & cert.PrivateKey.KeyExchangeAlgorithm & vbCrLf)
            TextBox1.AppendText("Key size: " & cert.PrivateKey.KeySize.ToString & vbCrLf)
        Catch ex As Exception

        End Try
    End Sub


End Class
