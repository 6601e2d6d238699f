Imports System.Security.Cryptography.X509Certificates

''' <summary>
''' The user's certificate store (My, CurrentUser) and the key operations the forms share.
''' Callers open and close Mystore themselves; Mono opens it read-only for OpenFlags.MaxAllowed,
''' so the callers that write to it open it ReadWrite.
''' </summary>
Module MakeCert
    Public Mystore As New X509Store(StoreName.My, StoreLocation.CurrentUser)

    Public Function CheckCertificate(ByVal thumbprint As String) As Boolean
        Return GetCertificate(thumbprint) IsNot Nothing
    End Function

    ' The store's certificate (private key included where the store has it), or Nothing.
    Public Function GetCertificate(ByVal thumbprint As String) As X509Certificate2
        If thumbprint Is Nothing OrElse thumbprint = "" Then Return Nothing
        Mystore.Open(OpenFlags.MaxAllowed)
        Try
            Dim found As X509Certificate2Collection = Mystore.Certificates.Find(X509FindType.FindByThumbprint, thumbprint, False)
            If found.Count > 0 Then Return found(0)
            Return Nothing
        Finally
            Mystore.Close()
        End Try
    End Function

    Public Sub RemoveCertificate(ByVal thumbprint As String)
        Dim cert As X509Certificate2 = GetCertificate(thumbprint)
        If cert Is Nothing Then Exit Sub
        Mystore.Open(OpenFlags.ReadWrite)
        Mystore.Remove(cert)
        Mystore.Close()
    End Sub

    ' Name, company, city, state, country, e-mail and thumbprint, read from the subject
    ' the way Decryption.DecryptMsg reads the signer's.
    Public Function keyinfo(ByVal cert As X509Certificate2) As Decryption.SignInfo
        Dim info As Decryption.SignInfo
        info.Sname = ""
        info.Scompany = ""
        info.Scity = ""
        info.Sstate = ""
        info.Scountry = ""
        info.Semail = ""
        info.SThumbprint = cert.Thumbprint
        For Each part As String In Split(cert.SubjectName.Name, ",")
            If part.Length < 3 Then Continue For
            If part.Substring(0, 3) = "CN=" Then info.Sname = Trim(part.Substring(3))
            Select Case part.Substring(0, 3)
                Case " O="
                    info.Scompany = Trim(part.Substring(3))
                Case " L="
                    info.Scity = Trim(part.Substring(3))
                Case " S="
                    info.Sstate = Trim(part.Substring(3))
                Case " C="
                    info.Scountry = Trim(part.Substring(3))
                Case " E="
                    info.Semail = Trim(part.Substring(3))
            End Select
        Next
        Return info
    End Function

    ' Finishes what CertificateData started when the key reached the store only after it looked:
    ' exports myKey.pfx with the key's password and keeps the thumbprint in setting 1.
    Public Sub SaveCert()
        Dim subjname As String = RegistryOp.LoadFromreg(9)
        Mystore.Open(OpenFlags.MaxAllowed)
        Try
            For Each cert As X509Certificate2 In Mystore.Certificates
                If cert.SubjectName.Name = subjname Then
                    Dim bin As Byte() = cert.Export(X509ContentType.Pfx, RegistryOp.LoadFromreg(10))
                    My.Computer.FileSystem.CreateDirectory(Main.Tempfolder)
                    My.Computer.FileSystem.WriteAllBytes(Main.Tempfolder + "myKey.pfx", bin, False)
                    RegistryOp.SaveInreg(cert.Thumbprint, 1)
                    Exit For
                End If
            Next
        Finally
            Mystore.Close()
        End Try
    End Sub
End Module
