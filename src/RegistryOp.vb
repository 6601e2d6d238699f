Imports Microsoft.Win32
Imports System.Windows.Forms

''' <summary>
''' Keeps the program's settings as encrypted strings under HKEY_CURRENT_USER\SecureMessenger,
''' addressed by position numbers 1 to 14. It also reads mail account details from the Internet
''' Account Manager registry area, and checks whether the required settings are filled in.
''' </summary>
Module RegistryOp

    ''' <summary>
    ''' Maps the position number to a value name. The table must stay identical to the one in
    ''' SaveInreg, or values will be read from the wrong names. An unknown position leaves the name
    ''' empty.
    ''' </summary>
    Public Function LoadFromreg(ByVal position As Integer) As String
        Dim regname As String = ""
        Dim regvalue As Object = ""
        Select Case position
            Case 1
                regname = "KeySN"
            Case 2
                regname = "Name"
            Case 3
                regname = "Email"
            Case 4
                regname = "UserName"
            Case 5
                regname = "Password"
            Case 6
                regname = "WorkDir"
            Case 7
                regname = "POP3"
            Case 8
                regname = "SMTP"
            Case 9
                regname = "Subject"
            Case 10
                regname = "Keypassword"
            Case 11
                regname = "Forward"
            Case 12
                regname = "SMTPAUTH"
            Case 13
                regname = "SMTPlogin"
            Case 14
                regname = "SMTPpass"
        End Select
        ' GetValue returns Nothing when the key or value is missing, so ToString throws and
        ' control moves to the catch. Every failure, including an undecryptable value, ends as "".
        Try
            regvalue = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SecureMessenger", regname, Nothing)
            Return decryptinfo(regvalue.ToString)
        Catch ex As Exception
            ' no savedname default value - CREATE IT (only where there are no settings yet)
            Using key As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("SecureMessenger")
                ' The key exists, so only this value was missing or unreadable. Nothing is seeded.
                If key IsNot Nothing Then Return ""
            End Using
            ' First run: creates the key and seeds all 14 positions with encrypted empty strings.
            ' This way each later read finds a value.
            My.Computer.Registry.CurrentUser.CreateSubKey("SecureMessenger").Close()
            SaveInreg("", 1)
            SaveInreg("", 2)
            SaveInreg("", 3)
            SaveInreg("", 4)
            SaveInreg("", 5)
            SaveInreg("", 6)
            SaveInreg("", 7)
            SaveInreg("", 8)
            SaveInreg("", 9)
            SaveInreg("", 10)
            SaveInreg("", 11)
            SaveInreg("", 12)
            SaveInreg("", 13)
            SaveInreg("", 14)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Returns the first account subkey whose name starts with "00000", or "" if there is none. Any
    ''' exception, such as a missing Accounts key leaving subKey Nothing or a name shorter than 5
    ''' characters, also returns "" after closing the key.
    ''' </summary>
    Public Function findSubkey()
        Dim subKey As RegistryKey = Registry.CurrentUser.OpenSubKey _
        ("Software\Microsoft\Internet Account Manager\Accounts")
        Dim subNames() As String
        Try
            subNames = subKey.GetSubKeyNames()
            subKey.Close()
            If subNames Is Nothing Then
                Return ""
            Else
                For Each kstr As String In subNames
                    If kstr.Substring(0, 5) = "00000" Then Return kstr
                Next
            End If
            Return ""
        Catch ex As Exception
            If subKey IsNot Nothing Then subKey.Close()
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Reads "SMTP Server" from the account findSubkey picks. GetValue yields Nothing rather than
    ''' "" when the value is absent, and only exceptions map to "".
    ''' </summary>
    Public Function LoadSMTP() As String
        Dim mailvalue As String = ""
        Dim regname As String = findSubkey()
        If regname Is Nothing Then Return mailvalue
        Try
            mailvalue = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Internet Account Manager\Accounts\" + regname, "SMTP Server", Nothing)
            Return mailvalue
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Same lookup as LoadSMTP, for the "POP3 Server" value.
    ''' </summary>
    Public Function LoadPOP3() As String
        Dim mailvalue As String = ""
        Dim regname As String = findSubkey()
        If regname Is Nothing Then Return mailvalue
        Try
            mailvalue = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Internet Account Manager\Accounts\" + regname, "POP3 Server", Nothing)
            Return mailvalue
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Same lookup, for the account's "SMTP Email Address".
    ''' </summary>
    Public Function LoadForwardAcc() As String
        Dim mailvalue As String = ""
        Dim regname As String = findSubkey()
        If regname Is Nothing Then Return mailvalue
        Try
            mailvalue = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Internet Account Manager\Accounts\" + regname, "SMTP Email Address", Nothing)
            Return mailvalue
        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Same lookup, for the account's "SMTP Display Name".
    ''' </summary>
    Public Function LoadNameAcc() As String
        Dim namevalue As String = ""
        Dim regname As String = findSubkey()
        If regname Is Nothing Then Return namevalue
        Try
            namevalue = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Internet Account Manager\Accounts\" + regname, "SMTP Display Name", Nothing)
            Return namevalue
        Catch ex As Exception
            Return ""
        End Try
    End Function
    'This is where we add the value to the Registry.
    Public Sub SaveInreg(ByVal Savedname As String, ByVal position As Integer)
        ' This position table mirrors LoadFromreg. An unknown position writes to the key's default
        ' value.
        Dim regname As String = ""
        Select Case position
            Case 1
                regname = "KeySN"
            Case 2
                regname = "Name"
            Case 3
                regname = "Email"
            Case 4
                regname = "UserName"
            Case 5
                regname = "Password"
            Case 6
                regname = "WorkDir"
            Case 7
                regname = "POP3"
            Case 8
                regname = "SMTP"
            Case 9
                regname = "Subject"
            Case 10
                regname = "Keypassword"
            Case 11
                regname = "Forward"
            Case 12
                regname = "SMTPAUTH"
            Case 13
                regname = "SMTPlogin"
            Case 14
                regname = "SMTPpass"
        End Select
        Try
            ' SetValue creates the key if needed. Errors are shown to the user, not raised, so
            ' callers cannot tell whether the write succeeded.
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\SecureMessenger", regname, encryptinfo(Savedname))
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Public Function encryptinfo(ByVal message As String) As String
        ' Each call builds a new Simple3Des with the same key string. decryptinfo must use the
        ' identical key, or nothing written here can be read back, including the registration
        ' file.
        Dim temploader As New Simple3Des("ENCRYPTION_KEY_PLACEHOLDER")
        Return temploader.EncryptData(message)
    End Function

    Public Function decryptinfo(ByVal message As String) As String
        Dim temploader As New Simple3Des("ENCRYPTION_KEY_PLACEHOLDER")
        Return temploader.DecryptData(message)

    End Function

    Public Function CheckINIT() As Boolean

        ' True only when positions 1 to 9 are all non-empty. And, unlike AndAlso, evaluates every
        ' LoadFromreg call, so the first of them may seed the key on a first run.
        If LoadFromreg(1).Length > 0 And LoadFromreg(2).Length > 0 And LoadFromreg(3).Length > 0 _
        And LoadFromreg(4).Length > 0 And LoadFromreg(5).Length > 0 _
        And LoadFromreg(6).Length > 0 And LoadFromreg(7).Length > 0 _
        And LoadFromreg(8).Length > 0 And LoadFromreg(9).Length > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function CheckSetupINIT() As Boolean

        ' Like CheckINIT, but checks only positions 2 to 8, leaving out the certificate serial (1)
        ' and the subject (9).
        If LoadFromreg(2).Length > 0 And LoadFromreg(3).Length > 0 _
        And LoadFromreg(4).Length > 0 And LoadFromreg(5).Length > 0 _
        And LoadFromreg(6).Length > 0 And LoadFromreg(7).Length > 0 _
        And LoadFromreg(8).Length > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Runs only when a certificate serial is stored. It compares the certificate's email name with
    ''' the stored Email (position 3), and a failed lookup counts as "". On a mismatch it lets the
    ''' user remove the certificate, recreate it, or open the general setup.
    ''' </summary>
    Public Sub CheckCertEmails()
        If LoadFromreg(1) <> "" Then
            Main.Certificate = MakeCert.GetCertificate(LoadFromreg(1))
            Dim certemail As String = ""
            Try
                certemail = Main.Certificate.GetNameInfo(Security.Cryptography.X509Certificates.X509NameType.EmailName, True)

            Catch
                certemail = ""
            End Try

            Dim mySetupCert As New SetupCert
            If certemail <> LoadFromreg(3) Then
                Dim CertDLG As New CertDialog
                CertDLG.Label1.Text = "Your Email is - " + LoadFromreg(3) + vbCrLf + "Your Certificate Email is - " + certemail + vbCrLf + "You must create a new certificate or change the Email"
                CertDLG.Cancel_Button.Text = "SETUP"
                ' A certificate with no email cannot be removed or skipped from this dialog. The
                ' buttons are re-enabled after the dialog closes.
                If certemail = "" Then
                    CertDLG.REMOVE_Button.Enabled = False
                    CertDLG.Cancel_Button.Enabled = False
                End If
                Dim choice = CertDLG.ShowDialog()
                Select Case choice
                    ' Retry removes the certificate and clears the serial, subject and key
                    ' password. The certificate setup then rebuilds them, and the mail list is
                    ' reloaded.
                    Case System.Windows.Forms.DialogResult.Retry

                        MakeCert.RemoveCertificate(LoadFromreg(1))
                        SaveInreg("", 1)
                        SaveInreg("", 9)
                        SaveInreg("", 10)
                        mySetupCert.ShowDialog()
                        Main.EmailsTable.Clear()
                        Main.UpdateMailsList()
                    Case System.Windows.Forms.DialogResult.OK
                        mySetupCert.ShowDialog()
                        Main.EmailsTable.Clear()
                        Main.UpdateMailsList()
                    Case System.Windows.Forms.DialogResult.Cancel
                        Dim mySetup As New Setup
                        mySetup.ShowDialog()

                End Select
                Main.Refresh()
                If certemail = "" Then
                    CertDLG.Cancel_Button.Enabled = True
                    CertDLG.REMOVE_Button.Enabled = True
                End If
            End If
        End If
    End Sub


End Module
