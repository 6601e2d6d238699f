Imports System.Security.Cryptography.X509Certificates
''' <summary>
''' Builds an X.509 subject name from the form's fields, filling blanks from registry slots or fixed
''' placeholders, and runs makecert hidden to create a self-signed certificate in the personal
''' store. It then saves the entered values to the registry and sets slot 1 to "new". Next it
''' searches MakeCert.Mystore up to five times for a certificate whose subject exactly equals the
''' built name. When found, it exports that certificate as a PFX to the temp folder and replaces
''' slot 1 with its thumbprint.
''' </summary>
Public Class CertificateData
    'This form generates the certificate using makecert.exe.  
    Public Shared makecertArguments As String
    Public Shared subjname As String
    Public Shared file As String
    Dim bin() As Byte
    Dim cert As New X509Certificate2

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' This only warns and does not stop the run; the check fires only when slot 3 already
        ' holds a value that differs from the typed e-mail.
        If RegistryOp.LoadFromreg(3) <> "" And RegistryOp.LoadFromreg(3) <> TextBoxmail.Text Then
            MsgBox("Your e-mail in key should be the same as your mailbox e-mail")
        End If
        ' The name and e-mail fall back to registry slots 2 and 3, and the other fields fall back
        ' to fixed placeholders, so every subject component gets a value unless those slots are
        ' empty.
        If TextBoxName.Text.Length <= 0 Then TextBoxName.Text = RegistryOp.LoadFromreg(2)
        If TextBoxCompany.Text.Length <= 0 Then TextBoxCompany.Text = "Your Company"
        If TextBoxCity.Text.Length <= 0 Then TextBoxCity.Text = "Your City"
        If TextBoxState.Text.Length <= 0 Then TextBoxState.Text = "STATE"
        If TextBoxCountry.Text.Length <= 0 Then TextBoxCountry.Text = "AU"
        If TextBoxmail.Text.Length <= 0 Then TextBoxmail.Text = RegistryOp.LoadFromreg(3)
        If TextBoxPassword.Text.Length <= 0 Then TextBoxPassword.Text = "Galvavex"

        ' This string is later compared by exact equality with cert.SubjectName.Name, so its order
        ' and ", " separators must match how the store renders the subject.
        subjname = "CN=" & TextBoxName.Text + ", OU=" & TextBoxCompany.Text + ", O=" & TextBoxCompany.Text + ", L=" _
                 & TextBoxCity.Text + ", S=" + TextBoxState.Text + ", C=" + TextBoxCountry.Text + ", E=" + TextBoxmail.Text

        ' Double quotes are removed from the subject so that the -n value stays one quoted
        ' argument. The end date is eight years from now, formatted MM/dd/yyyy with the invariant
        ' culture.
        makecertArguments = "-r -pe -$ individual -n " + Chr(34) & subjname.Replace(Chr(34), "") & Chr(34) + " -b 01/01/2006 -e " & Now.AddYears(8).ToString("MM/dd/yyyy", Globalization.CultureInfo.InvariantCulture) & " -sky exchange -l www.cyrevan.com.au -ss my"

        Try
            Runcertmaker(makecertArguments)
        Catch exc As Exception
            MsgBox(exc.Message)
            Me.Close()
            Exit Sub
        End Try
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        RegistryOp.SaveInreg(TextBoxPassword.Text, 10)
        ' Slot 1 acts as a marker: the search loop overwrites it with the thumbprint, and a value
        ' other than "new" ends the retries.
        RegistryOp.SaveInreg("new", 1)
        RegistryOp.SaveInreg(TextBoxName.Text, 2)
        RegistryOp.SaveInreg(TextBoxmail.Text, 3)
        RegistryOp.SaveInreg(subjname, 9)
        RegistryOp.SaveInreg(TextBoxPassword.Text, 10)
        Application.DoEvents()

        Me.Close()
        System.Threading.Thread.Sleep(1000)
        Application.DoEvents()

        MsgBox("Your security certificate with public & private keys" & vbCrLf & _
            "            was created SUCCESSFULLY")
        Application.DoEvents()
        System.Threading.Thread.Sleep(1000)
        Dim i, a, b As Integer
        Dim helpf As ATTENTION
        ' Each pass opens the store, scans it and closes it. An exception jumps straight to the
        ' next pass and skips the marker check.
        For a = 1 To 5
            Try
                MakeCert.Mystore.Open(OpenFlags.MaxAllowed)
                b = MakeCert.Mystore.Certificates.Count
                For i = 0 To b - 1
                    Application.DoEvents()
                    cert = MakeCert.Mystore.Certificates(i)
                    If cert.SubjectName.Name = subjname Then
                        ' The PFX password is read back from slot 10, which holds the password
                        ' saved above.
                        bin = cert.Export(X509ContentType.Pfx, RegistryOp.LoadFromreg(10))
                        file = Main.Tempfolder + "myKey.pfx"
                        My.Computer.FileSystem.WriteAllBytes(file, bin, False)
                        RegistryOp.SaveInreg(cert.Thumbprint, 1)
                        Exit For
                    End If
                Next
                MakeCert.Mystore.Close()
            Catch exc As Exception
                Continue For
            End Try
            If RegistryOp.LoadFromreg(1) <> "new" Then Exit For
        Next
        ' The counter exceeds 5 only when all five passes finish without the marker changing.
        If a > 5 Then
            helpf = New ATTENTION
            helpf.ShowDialog()
        End If
    End Sub
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    ''' <summary>
    ''' Hides the makecert window and blocks the calling thread until the process exits.
    ''' </summary>
    Sub Runcertmaker(ByVal arguments As String)
        Dim myProcess As ProcessStartInfo
        myProcess = New ProcessStartInfo("makecert.exe")
        myProcess.WindowStyle = ProcessWindowStyle.Hidden
        myProcess.Arguments = arguments
        Process.Start(myProcess).WaitForExit()
    End Sub

    ''' <summary>
    ''' Prefills the name from slot 2, falling back to LoadNameAcc when that slot is empty.
    ''' </summary>
    Private Sub CertificateData_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TextBoxName.Text = RegistryOp.LoadFromreg(2)
        If TextBoxName.Text.Length < 1 Then TextBoxName.Text = RegistryOp.LoadNameAcc()
        TextBoxmail.Text = RegistryOp.LoadFromreg(3)
    End Sub

End Class
