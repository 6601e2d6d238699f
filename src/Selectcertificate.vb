' Lists the certificates of the store held by MakeCert in a list box, shows the details of the
' clicked one, and on OK saves its thumbprint and subject name through RegistryOp. Load fills the
' list in the store's enumeration order. Both selection handlers rely on that order to map a list
' index back to a certificate with Certificates.Item. Each handler opens the store and closes it
' before returning, so the store is only open within one handler.
Imports System.Security.Cryptography

Public Class Selectcertificate
    ''' <summary>
    ''' Holds the most recently chosen certificate; both the selection handler and OK overwrite it.
    ''' </summary>
    Dim Scert As X509Certificates.X509Certificate2 = New X509Certificates.X509Certificate2
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        If ListBox2.SelectedIndex > -1 Then
            MakeCert.Mystore.Open(X509Certificates.OpenFlags.MaxAllowed)
            ' The list index matches the collection position only while the store's contents are
            ' unchanged since Load filled the list.
            Scert = MakeCert.Mystore.Certificates.Item(ListBox2.SelectedIndex)
            ' The thumbprint and subject name go to registry slots 1 and 9, and slot 10 is
            ' overwritten with an empty string.
            RegistryOp.SaveInreg(Scert.Thumbprint, 1)
            RegistryOp.SaveInreg(Scert.SubjectName.Name, 9)
            RegistryOp.SaveInreg("", 10)
            MakeCert.Mystore.Close()
        Else
            MsgBox("You did not select certificate")
        End If
        Me.Close()

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub Selectcertificate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MakeCert.Mystore.Open(X509Certificates.OpenFlags.MaxAllowed)
        ListBox2.Items.Clear()
        ' Each subject name is added in store order, which is the order the selection handlers use
        ' to look certificates up again.
        For Each certx As X509Certificates.X509Certificate2 In MakeCert.Mystore.Certificates
            ListBox2.Items.Add(certx.SubjectName.Name)
        Next
        MakeCert.Mystore.Close()
        ListBox2.Refresh()
    End Sub

    Private Sub ListBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox2.SelectedIndexChanged

        MakeCert.Mystore.Open(X509Certificates.OpenFlags.MaxAllowed)
        Scert = MakeCert.Mystore.Certificates.Item(ListBox2.SelectedIndex)
        extractdata(Scert)
        MakeCert.Mystore.Close()

    End Sub

    Private Sub extractdata(ByVal cert As System.Security.Cryptography.X509Certificates.X509Certificate2)
        ' Clearing first makes each selection replace the previous details instead of adding to
        ' them.
        TextBox1.Clear()
        ' Extract key description
        TextBox1.AppendText("Version " + cert.Version.ToString() + vbCrLf)
        ' Extract Signature Algorithm
        TextBox1.AppendText("Signature algorithm: " + cert.SignatureAlgorithm.FriendlyName + vbCrLf)

        ' Extract the valid dates
        TextBox1.AppendText("Valid FROM: " & cert.NotBefore & "    TILL: " & cert.NotAfter & vbCrLf)
        ' Extract certificate names
        TextBox1.AppendText("Subject name: " + cert.SubjectName.Name + vbCrLf)
        TextBox1.AppendText("Simple name: " + cert.GetNameInfo(System.Security.Cryptography.X509Certificates.X509NameType.SimpleName, True) + vbCrLf)
        TextBox1.AppendText("Issuer name: " + cert.Issuer + vbCrLf)
        ' Extract Serial Number
        If cert.SerialNumber.Length < 9 Then
            ' Up to eight hex digits always fit in an Int64, so a decimal form is added as well.
            ' For example, hex 1A2B gives dec 6699. Longer serials are shown in hex only.
            TextBox1.AppendText("Serial number: hex=" & cert.SerialNumber & " dec=" & Convert.ToInt64(cert.SerialNumber, 16) & vbCrLf)
        Else
            TextBox1.AppendText("Serial number: hex=" + cert.SerialNumber + vbCrLf)
        End If
        ' Extract the email
        TextBox1.AppendText("Email name: " + cert.GetNameInfo(System.Security.Cryptography.X509Certificates.X509NameType.EmailName, True) + vbCrLf)
        ' Extract the URL name
        TextBox1.AppendText("URL name: " + cert.GetNameInfo(System.Security.Cryptography.X509Certificates.X509NameType.UrlName, True) + vbCrLf)

        ' Extract the thumbprint
        TextBox1.AppendText("Thumbprint: " + cert.Thumbprint + vbCrLf)

        ' Numbers the extension headers from 1 in the order the certificate lists them.
        Dim i As Integer = 1
        For Each ex As X509Certificates.X509Extension In cert.Extensions
            TextBox1.AppendText("----------------Extention " & i & " --------------" & vbCrLf)
            i += 1
            ' Format(False) gives the extension value as single-line text, which the prefix checks
            ' below inspect.
            Dim exfo As String = ex.Format(False)
            ' Values of ten characters or fewer are printed unchanged, which also keeps the
            ' Substring calls below within the string's length.
            If exfo.Length > 10 Then
                ' After the first six characters, each space-separated token is parsed as a
                ' decimal byte, has 18 added, and is appended as a character. For example, token
                ' 47 becomes 65, which is the letter A.
                If exfo.Substring(0, 5) = "16 0b" Then
                    Dim sub1 As String = exfo.Substring(6, exfo.Length - 6)
                    Dim arr1() As String = Split(sub1)
                    exfo = "ABN: "
                    For Each item As String In arr1
                        Dim byt1 As String = item
                        exfo &= Convert.ToChar(Convert.ToByte(byt1) + 18)
                    Next
                End If
                ' This is the same conversion labelled Number. A value rewritten by the check
                ' above starts with "ABN: ", so it cannot match here too.
                If exfo.Substring(0, 5) = "16 0a" Then
                    Dim sub1 As String = exfo.Substring(6, exfo.Length - 6)
                    Dim arr1() As String = Split(sub1)
                    exfo = "Number: "
                    For Each item As String In arr1
                        Dim byt1 As String = item
                        exfo &= Convert.ToChar(Convert.ToByte(byt1) + 18)

                    Next
                End If
            End If
            ' Every extension is printed, whether converted or left as formatted.
            TextBox1.AppendText(exfo & vbCrLf)
        Next

        ' Extract the public key (a key of another kind than RSA or DSA is left out)
        Dim xml As String
        Try
            xml = cert.PublicKey.Key.ToXmlString(False)
            TextBox1.AppendText(vbCrLf & "======== Public Key ========" & vbCrLf & xml & vbCrLf)
            TextBox1.AppendText("Siganture Alorithm: " + cert.PublicKey.Key.SignatureAlgorithm + vbCrLf)
            TextBox1.AppendText("Exchange Alorithm: " + cert.PublicKey.Key.KeyExchangeAlgorithm + vbCrLf)
            TextBox1.AppendText("Key size: " + cert.PublicKey.Key.KeySize.ToString() + vbCrLf)
        Catch ex As Exception

        End Try
        'extract private key
        Try
            ' When the certificate has no usable private key, the exception is swallowed and this
            ' section is left out. Any lines appended before the failure stay in the box.
            xml = cert.PrivateKey.ToXmlString(False)
            TextBox1.AppendText(vbCrLf & "======== Private Key ========" & vbCrLf & xml & vbCrLf)
            TextBox1.AppendText("Siganture Alorithm: " + cert.PrivateKey.SignatureAlgorithm + vbCrLf)
            TextBox1.AppendText("Exchange Alorithm: " + cert.PrivateKey.KeyExchangeAlgorithm + vbCrLf)
            TextBox1.AppendText("Key size: " + cert.PrivateKey.KeySize.ToString() + vbCrLf)
        Catch ex As Exception

        End Try


    End Sub
End Class
