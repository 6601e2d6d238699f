Imports System.IO
Imports System.Xml
Imports System.Threading
Imports System.Net
Imports System.Net.Mail
Imports System.Net.Sockets
Imports System.Security
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Runtime.InteropServices

Public Class Main
    ''' <summary>
    ''' Set to False each time UpdateMailsList runs and to True just before a received message is
    ''' parsed for viewing; this class only writes it.
    ''' </summary>
    Public Shared ShowError As Boolean = False
    ''' <summary>
    ''' Filled with the user's own certificate right before the ViewCert dialog opens; this class
    ''' only writes it.
    ''' </summary>
    Public Shared Certificate As New X509Certificate2
    ''' <summary>
    ''' The three tables are Shared, so their rows are visible to other classes as well; their
    ''' columns are added once by initTable, initContacts and initSentTable, and UpdateMailsList can
    ''' later swap EmailsTable for a new table object.
    ''' </summary>
    Public Shared EmailsTable As New DataTable("Emails")
    Public Shared ContactsTable As New DataTable("Contacts")
    Public Shared SentTable As New DataTable("SentEmails")
    Public Shared NetStrm As NetworkStream
    Public Shared RdStrm As StreamReader
    Public Shared storeMY As New X509Store(StoreName.My, StoreLocation.CurrentUser)
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Shared message that each view, reply and extract action fills from POP3.GetEmailStructure
    ''' and that the send paths pass to Encryption and SMTP; ButtonResent writes its fields in
    ''' place, so an instance must already exist.
    ''' </summary>
    Public Shared Myemail As Email
    ''' <summary>
    ''' Key-exchange mails are sent with this subject followed by exchangekey.
    ''' </summary>
    Public Const keysubject As String = "Message contains KEY for Secure Messenger(www.product.example)"
    Public Const donotreply As String = "Don't Reply"
    Public Const exchangekey As String = "Exchange"
    ''' <summary>
    ''' Type value for received rows whose attachment body could be read; ReplyBut only answers rows
    ''' with this type, and the other listed rows get Encrypted.
    ''' </summary>
    Public Const EmailGOODtype As String = "Decrypted"
    ''' <summary>
    ''' Scert is the user's own certificate, fetched from MakeCert by the identifier in registry
    ''' entry 1; Rcert is the recipient certificate handed with it to Encryption.Encryptemail, and
    ''' this class never assigns Rcert.
    ''' </summary>
    Public Shared Scert As X509Certificate2
    Public Shared Rcert As X509Certificate2
    Public Shared certColl As X509Certificate2Collection
    ''' <summary>
    ''' Form-level scratch values shared between handlers: tmp and tmp2 hold a key file name and its
    ''' full path, and j is the contact search index that ReplyBut reads after its loop ends.
    ''' </summary>
    Private tmp As String
    Private tmp2 As String
    ''' <summary>
    ''' i is a field rather than a local because UpdateMailsList reads it after its matching loop
    ''' exits, to copy the row the loop stopped on.
    ''' </summary>
    Private i As Integer
    Private j As Integer
    ''' <summary>
    ''' Cleared before every NewMail dialog and set True only by ReplyBut after it has extracted a
    ''' temp.txt from the message being answered; ReplyBut clears it again when it finishes.
    ''' </summary>
    Public Shared DocCreated As Boolean = False

    Private printFont As Font
    ''' <summary>
    ''' All folder and file paths are built once, when the form is constructed, from registry entry
    ''' 6, so a later change to that entry is not seen by an existing Main; each folder ends in a
    ''' backslash so a bare file name can be appended, as ButtonRemove does with KeysFolder.
    ''' </summary>
    Public KeysFolder As String = RegistryOp.LoadFromreg(6) & "\keys\"
    Public SentFolder As String = RegistryOp.LoadFromreg(6) & "\outbox\"
    Public ReceivedEmailsFolder As String = RegistryOp.LoadFromreg(6) & "\emails\"
    Public DocsFolder As String = RegistryOp.LoadFromreg(6) & "\docs\"
    Public Tempfolder As String = RegistryOp.LoadFromreg(6) & "\temp\"
    ''' <summary>
    ''' Cache and scratch files all live in the temp folder: the three XML files mirror the three
    ''' tables between runs, and TempZip is overwritten and then deleted by the send, view, reply
    ''' and extract actions.
    ''' </summary>
    Public TempEmail As String = Tempfolder & "email.tmp"
    Public ReceivedEmailsXML As String = Tempfolder & "mailstable.xml"
    Public XMLcontacts As String = Tempfolder & "contacts.xml"
    Public SentEmailsXML As String = Tempfolder & "sent.xml"
    Public TempZip As String = Tempfolder & "packedfiles.zip"
    Private row As DataRow
    Private res As Boolean
    Public Shared tempfile As String

    ''' <summary>
    ''' Splits on every dot and returns the last piece: a.tar.gz gives gz, a name with no dot comes
    ''' back whole, and a trailing dot gives an empty string.
    ''' </summary>
    Public Function GetFileExtension(ByVal str As String) As String
        Dim arr As String()
        arr = Split(str, ".")
        GetFileExtension = arr(arr.Length - 1)
    End Function

    ''' <summary>
    ''' Both paths are made absolute, so .. segments are resolved before comparing; the separator
    ''' appended to root stops a sibling such as C:\out2 from counting as inside C:\out, and the
    ''' comparison ignores case.
    ''' </summary>
    Private Function IsInsideFolder(ByVal folder As String, ByVal target As String) As Boolean
        Dim root As String = Path.GetFullPath(folder)
        If Not root.EndsWith(Path.DirectorySeparatorChar.ToString()) Then root &= Path.DirectorySeparatorChar
        Return Path.GetFullPath(target).StartsWith(root, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Random.Next excludes its upper bound, so High + 1 makes the range inclusive: the defaults
    ''' give 1, 2 or 3, and the call in MainForm_Load gives 1 to 6.
    ''' </summary>
    Public Function GetRandomNumber(Optional ByVal Low As Integer = 1, Optional ByVal High As Integer = 3) As Integer
        ' Ticks is a Long; taking it Mod Integer.MaxValue brings it into Integer range so it can
        ' be narrowed to the Integer seed the constructor takes.
        Dim rand As New Random(System.DateTime.Now.Ticks Mod Integer.MaxValue)
        Return rand.Next(Low, High + 1)
    End Function

    ''' <summary>
    ''' Startup order is to load the banner, show the form, run setup until the registry is
    ''' complete, and then build the folders and tables; Timer1 stays stopped throughout so polling
    ''' begins only after everything below has finished.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles MyBase.Load

        Timer1.Stop()
        ' One of six numbered banner images is chosen at random; a failed download only shows a
        ' message, and loading carries on without the banner.
        Dim sPath As String = _
                  ("http://solrebex.example/banner" & GetRandomNumber(1, 6).ToString & ".jpg")
        Dim bm As Bitmap
        Try

            Dim request As WebRequest = WebRequest.Create(sPath)
            Dim response As WebResponse = request.GetResponse()
            Dim imageStream As System.IO.Stream = response.GetResponseStream()
            bm = New System.Drawing.Bitmap(imageStream)
            PictureBox1.Image = bm

        Catch err As WebException
            MessageBox.Show("There was an error opening the image file. Check the URL")
        End Try
        ' The form is shown before the setup dialogs so they open over a visible main window.
        Me.Show()

        ' Registry entry 1 holds the identifier of the user's own certificate, the value later
        ' passed to MakeCert.CheckCertificate and GetCertificate; the literal new routes it
        ' through MakeCert.SaveCert first.
        If RegistryOp.LoadFromreg(1) = "new" Then
            MakeCert.SaveCert()
        End If
        If Not RegistryOp.CheckINIT Then
            Dim dlgsetup As Setup
            ' Setup is reopened until RegistryOp.CheckSetupINIT passes; Cancel on any round closes
            ' the form and leaves Load before any folders or tables exist.
            Do
                dlgsetup = New Setup
                dlgsetup.ShowDialog()
                If dlgsetup.DialogResult = Windows.Forms.DialogResult.Cancel Then
                    Me.Close()
                    Exit Sub
                End If
                If Not RegistryOp.CheckSetupINIT Then
                    MsgBox("please populate all fields and select working folder")
                End If
            Loop Until RegistryOp.CheckSetupINIT
            ' With setup complete but no certificate found for entry 1, SetupCert is offered once;
            ' its outcome is not checked before loading continues.
            If Not MakeCert.CheckCertificate(RegistryOp.LoadFromreg(1)) Then
                Dim SetupCert As New SetupCert
                SetupCert.ShowDialog()
            End If
        End If
        ' Order matters here: checkEnv must create the folders before the Update methods call
        ' GetFiles on them, and each init method must add its columns before the matching Update
        ' method clones, reads or fills that table.
        checkEnv()
        initContacts()
        UpdateContacts()
        initTable()
        initSentTable()
        UpdateSentTable()
        UpdateMailsList()
        Refresh()
        ' RegistryOp.CheckCertEmails is called, and the poll timer started, only after all three
        ' grids are bound.
        RegistryOp.CheckCertEmails()
        Timer1.Start()
    End Sub

    ''' <summary>
    ''' Rebuilds the contact list from the keys folder. Each .cer file becomes an OK row keyed by
    ''' the certificate's e-mail name, and its certificate is added to MakeCert.Mystore if that
    ''' thumbprint is not there yet; rows with status Sent are then carried over from the current
    ''' table unless a certificate for that address has arrived. The result is written to
    ''' XMLcontacts and read back into the same ContactsTable object.
    ''' </summary>
    Public Sub UpdateContacts()
        Dim direk As New System.IO.DirectoryInfo(KeysFolder)
        Dim files As System.IO.FileInfo() = direk.GetFiles()
        Dim newRecord, daterow As DataRow
        Dim coincidence As Boolean
        ' Clone copies only the columns, so initContacts must have run first; an empty keys folder
        ' yields only the carried-over Sent rows.
        Dim NewContactTable As DataTable = ContactsTable.Clone
        For Each File As System.IO.FileInfo In files
            ' DoEvents keeps the window responsive while many certificate files load.
            Application.DoEvents()
            Try
                If File.Extension = ".cer" Then
                    Dim fromcert = New X509Certificate2(File.FullName)
                    coincidence = False
                    ' Certificates are looked up by thumbprint, so a certificate that has already
                    ' been imported is not added to the store twice.
                    If Not MakeCert.CheckCertificate(fromcert.Thumbprint) Then
                        MakeCert.Mystore.Open(OpenFlags.ReadWrite)
                        MakeCert.Mystore.Add(fromcert)
                        MakeCert.Mystore.Close()
                    End If

                    ' Two files with the same e-mail name share one row: the earlier row is
                    ' removed and replaced, so the file enumerated last wins. Example: if a.cer
                    ' and then b.cer both carry one address, a single row remains, with FName
                    ' b.cer and b's thumbprint.
                    If NewContactTable.Rows.Count > 0 Then
                        For j = 0 To NewContactTable.Rows.Count - 1
                            newRecord = NewContactTable.Rows(j)
                            ' Column 0 is Address:, the first column that initContacts adds.
                            If newRecord(0) = fromcert.GetNameInfo(X509NameType.EmailName, True) Then
                                NewContactTable.Rows.Remove(newRecord)
                                newRecord = NewContactTable.NewRow
                                newRecord("Address:") = fromcert.GetNameInfo(X509NameType.EmailName, True)
                                newRecord("Status:") = "OK"
                                newRecord("FName:") = File.Name
                                newRecord("Number:") = fromcert.Thumbprint
                                NewContactTable.Rows.Add(newRecord)
                                coincidence = True
                                Exit For
                            End If
                        Next
                    End If
                    If Not coincidence Then
                        newRecord = NewContactTable.NewRow
                        newRecord("Status:") = "OK"
                        newRecord("Address:") = fromcert.GetNameInfo(X509NameType.EmailName, True)
                        newRecord("FName:") = File.Name
                        newRecord("Number:") = fromcert.Thumbprint
                        NewContactTable.Rows.Add(newRecord)
                    End If
                End If
            Catch ex As Exception
                MsgBox("Delete file - " & File.FullName & " because " & ex.Message)
                Return
            End Try
        Next
        ' Sent rows mark contacts who were mailed our key but whose certificate has not arrived;
        ' the inner loop drops such a row once an OK row with the same address exists, jumping to
        ' esta to skip the copy.
        For Each newRecord In ContactsTable.Rows
            If newRecord("Status:") = "Sent" Then
                For Each daterow In NewContactTable.Rows
                    If newRecord("Address:") = daterow("Address:") Then
                        GoTo esta
                    End If
                Next
                Dim newsent As DataRow = NewContactTable.NewRow
                newsent("Status:") = newRecord("Status:")
                newsent("Address:") = newRecord("Address:")
                newsent("FName:") = newRecord("FName:")
                newsent("Number:") = newRecord("Number:")
                NewContactTable.Rows.Add(newsent)
esta:
            End If
        Next
        ' The new table is written to disk and read back into ContactsTable rather than assigned,
        ' so the Shared object bound to the grid stays the same and the file matches what is
        ' shown.
        If My.Computer.FileSystem.FileExists(XMLcontacts) Then My.Computer.FileSystem.DeleteFile(XMLcontacts)
        NewContactTable.WriteXml(XMLcontacts)
        NewContactTable.Clear()
        ContactsTable.Clear()
        ContactsTable.ReadXml(XMLcontacts)
        DataGridViewContacts.DataSource = ContactsTable
        ' FName and Number stay in the data because removal and sending need them, but they are
        ' hidden from the user.
        DataGridViewContacts.Columns("FName:").Visible = False
        DataGridViewContacts.Columns("Number:").Visible = False
        printFont = New System.Drawing.Font("Arial", 8)
        DataGridViewContacts.Font = printFont
        DataGridViewContacts.Columns("Status:").Width = 45
        DataGridViewContacts.Refresh()
    End Sub


    ''' <summary>
    ''' Answers whether any .cer file in the keys folder has the same thumbprint as NewCert,
    ''' stopping at the first match; every file before the match is loaded, and a file that cannot
    ''' be read raises out of this method, since there is no handler.
    ''' </summary>
    Public Function ReceivedKeyExist(ByVal NewCert As X509Certificate2) As Boolean
        Dim direk As New System.IO.DirectoryInfo(KeysFolder)
        Dim files As System.IO.FileInfo() = direk.GetFiles()

        For Each File As System.IO.FileInfo In files
            If File.Extension = ".cer" Then
                Dim fromcert = New X509Certificate2(File.FullName)
                If fromcert.Thumbprint = NewCert.Thumbprint Then
                    Return True
                End If
            End If

        Next
        Return False
    End Function

    ''' <summary>
    ''' Keeps EmailsTable in step with the .eml files in the received folder. With no cache file or
    ''' an empty table, every file is fully parsed; otherwise each file's header is read, its
    ''' subject decrypted, and a cached row with the same sender, date and subject is copied, so
    ''' only new files are parsed in full. Rows are built only from files still present, so deleted
    ''' files drop out.
    ''' </summary>
    Public Sub UpdateMailsList()
        Dim mainmail As Email
        Dim mailheader As EmailHeader
        Dim dirInfo As New System.IO.DirectoryInfo(ReceivedEmailsFolder)
        Dim Fls As System.IO.FileInfo() = dirInfo.GetFiles()
        ShowError = False
        ' The empty-table test matters because initTable writes an empty cache file when none
        ' exists, so FileExists alone would not trigger the first full scan; a deleted cache or a
        ' cleared table both lead into this branch.
        If Not My.Computer.FileSystem.FileExists(ReceivedEmailsXML) Or EmailsTable.Rows.Count = 0 Then
            EmailsTable.Clear()
            Dim File As System.IO.FileInfo
            For Each File In Fls
                Application.DoEvents()
                If File.Extension = ".eml" Then
                    mainmail = POP3.GetEmailStructure(File.FullName)
                    ' A message whose attachment body could be read is listed as Decrypted, with
                    ' its subject decrypted by Simple3Des keyed on the sender address, the same
                    ' key the send paths use on the subject.
                    If mainmail._AttachmentBody IsNot Nothing Then
                        Dim newDocRecord As DataRow = EmailsTable.NewRow
                        newDocRecord("From:") = mainmail._From
                        Dim des As New Simple3Des(mainmail._From)
                        newDocRecord("Subject:") = des.DecryptData(mainmail._Subject)
                        Try
                            ' An unparsable received date falls back to the current time; the
                            ' formatted text is converted back to a DateTime on assignment because
                            ' the column is typed DateTime.
                            newDocRecord("Received:") = CDate(mainmail._Received)
                        Catch ex As Exception
                            newDocRecord("Received:") = Format(Now(), "d MMM yyyy HH:mm:ss")
                        End Try
                        ' Size is the attachment length in kilobytes, rounded to two places: 3584
                        ' bytes gives 3.5Kb.
                        newDocRecord("Size:") = CStr(Math.Round(mainmail._AttachmentBody.Length / 1024, 2)) & "Kb"
                        newDocRecord("Type:") = EmailGOODtype
                        newDocRecord("FName:") = File.FullName
                        EmailsTable.Rows.Add(newDocRecord)
                    ElseIf (mainmail._CC <> "Structure") And (mainmail._Received IsNot Nothing) Then
                        Dim newDocRecord As DataRow = EmailsTable.NewRow
                        newDocRecord("From:") = mainmail._From
                        newDocRecord("Subject:") = mainmail._Subject
                        Try
                            newDocRecord("Received:") = CDate(mainmail._Received)
                        Catch ex As Exception
                            newDocRecord("Received:") = Format(Now(), "d MMM yyyy HH:mm:ss")
                        End Try
                        newDocRecord("Size:") = "Unknown"
                        newDocRecord("Type:") = "Encrypted"
                        newDocRecord("FName:") = File.FullName
                        EmailsTable.Rows.Add(newDocRecord)
                    End If
                End If
            Next
        Else
            ' Copy followed by Clear gives an empty table with EmailsTable's columns; rows are
            ' collected here, and this table replaces EmailsTable at the end.
            Dim NewMailsTable As DataTable = EmailsTable.Copy
            NewMailsTable.Clear()
            Dim File As System.IO.FileInfo
            For Each File In Fls
                Application.DoEvents()
                If File.Extension = ".eml" Then
                    ' Only the header is read at first; the full parse below runs just for files
                    ' with no cached row.
                    mailheader = POP3.TranslateHeader(File.FullName)
                    Dim mysec As New Simple3Des(mailheader._From)
                    mailheader._Subject = mysec.DecryptData(mailheader._Subject)
                    Dim exi As Boolean = False
                    ' A linear search over the cached rows runs for each file, so the work grows
                    ' with the number of files times the number of rows.
                    For i = 0 To EmailsTable.Rows.Count - 1
                        ' A cached row matches only when sender, received date and decrypted
                        ' subject are all equal; And evaluates all three comparisons every time.
                        If EmailsTable.Rows(i)("From:") = mailheader._From And EmailsTable.Rows(i)("Received:") = CDate(mailheader._Date) And EmailsTable.Rows(i)("Subject:") = mailheader._Subject Then
                            exi = True
                            Exit For
                        End If
                        Application.DoEvents()
                    Next
                    If Not exi Then
                        mainmail = POP3.GetEmailStructure(File.FullName)
                        If mainmail._AttachmentBody IsNot Nothing Then
                            Dim newDocRecord As DataRow = NewMailsTable.NewRow
                            newDocRecord("From:") = mainmail._From
                            Dim des As New Simple3Des(mainmail._From)
                            newDocRecord("Subject:") = des.DecryptData(mainmail._Subject)
                            Try
                                newDocRecord("Received:") = CDate(mainmail._Received)
                            Catch ex As Exception
                                newDocRecord("Received:") = Format(Now(), "d MMM yyyy HH:mm:ss")
                            End Try

                            newDocRecord("Size:") = CStr(Math.Round(mainmail._AttachmentBody.Length / 1024, 2)) & "Kb"
                            newDocRecord("Type:") = EmailGOODtype
                            newDocRecord("FName:") = File.FullName
                            NewMailsTable.Rows.Add(newDocRecord)
                        ElseIf (mainmail._CC <> "Structure") And (mainmail._Received IsNot Nothing) Then
                            Dim newDocRecord As DataRow = NewMailsTable.NewRow
                            newDocRecord("From:") = mainmail._From
                            newDocRecord("Subject:") = mainmail._Subject
                            Try
                                newDocRecord("Received:") = CDate(mainmail._Received)
                            Catch ex As Exception
                                newDocRecord("Received:") = Format(Now(), "d MMM yyyy HH:mm:ss")
                            End Try
                            newDocRecord("Size:") = "Unknown"
                            newDocRecord("Type:") = "Encrypted"
                            newDocRecord("FName:") = File.FullName
                            NewMailsTable.Rows.Add(newDocRecord)
                        End If
                    Else
                        ' After Exit For, i still indexes the matched cached row, so its values
                        ' are copied without parsing the file again.
                        Dim newDocRecord As DataRow = NewMailsTable.NewRow
                        newDocRecord("From:") = EmailsTable.Rows(i)("From:")
                        newDocRecord("Subject:") = EmailsTable.Rows(i)("Subject:")
                        newDocRecord("Received:") = EmailsTable.Rows(i)("Received:")
                        newDocRecord("Size:") = EmailsTable.Rows(i)("Size:")
                        newDocRecord("Type:") = EmailsTable.Rows(i)("Type:")
                        newDocRecord("FName:") = EmailsTable.Rows(i)("FName:")
                        NewMailsTable.Rows.Add(newDocRecord)
                    End If

                End If
            Next
            ' EmailsTable now refers to a new object; any code still holding the old table keeps
            ' the stale rows, which is why the grid is rebound below.
            EmailsTable = NewMailsTable
        End If
        ' The cache file is rewritten on every call, and the exclamation sound plays whether or
        ' not anything new was found.
        EmailsTable.WriteXml(ReceivedEmailsXML)
        My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Exclamation)
        EmailsGridView.DataSource = EmailsTable
        ' Sorting on the DateTime column puts the newest message first.
        EmailsGridView.Sort(EmailsGridView.Columns("Received:"), System.ComponentModel.ListSortDirection.Descending)
        EmailsGridView.Refresh()
    End Sub
    ''' <summary>
    ''' CreateDirectory does nothing for a folder that already exists; the first failure shows its
    ''' message, and the folders after it in the list are not attempted.
    ''' </summary>
    Public Sub checkEnv()
        Try
            My.Computer.FileSystem.CreateDirectory(Tempfolder)
            My.Computer.FileSystem.CreateDirectory(ReceivedEmailsFolder)
            My.Computer.FileSystem.CreateDirectory(KeysFolder)
            My.Computer.FileSystem.CreateDirectory(DocsFolder)
            My.Computer.FileSystem.CreateDirectory(SentFolder)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Defines the six received-mail columns and loads the cached rows. Columns.Add throws on a
    ''' duplicate name, so this must run only once per process on the Shared table.
    ''' </summary>
    Public Sub initTable()

        Dim column As DataColumn = New DataColumn
        column.DataType = System.Type.GetType("System.String")
        column.ColumnName = "From:"
        column.AutoIncrement = False
        ' ReadOnly blocks changes only after a row is in the table, which is why every row is
        ' filled completely before Rows.Add.
        column.[ReadOnly] = True
        column.Unique = False
        EmailsTable.Columns.Add(column)

        column = New DataColumn
        column.DataType = System.Type.GetType("System.String")
        column.ColumnName = "Subject:"
        column.AutoIncrement = False
        column.[ReadOnly] = True
        column.Unique = False
        EmailsTable.Columns.Add(column)

        column = New DataColumn
        ' Received is typed DateTime so the grid sorts by time rather than by text.
        column.DataType = System.Type.GetType("System.DateTime")
        column.ColumnName = "Received:"
        column.AutoIncrement = False
        column.[ReadOnly] = True
        column.Unique = False
        EmailsTable.Columns.Add(column)

        column = New DataColumn
        column.DataType = System.Type.GetType("System.String")
        column.ColumnName = "Size:"
        column.AutoIncrement = False
        column.[ReadOnly] = True
        column.Unique = False
        EmailsTable.Columns.Add(column)

        column = New DataColumn
        column.DataType = System.Type.GetType("System.String")
        column.ColumnName = "Type:"
        column.AutoIncrement = False
        column.[ReadOnly] = True
        column.Unique = False
        EmailsTable.Columns.Add(column)

        column = New DataColumn
        column.DataType = System.Type.GetType("System.String")
        column.ColumnName = "FName:"
        column.AutoIncrement = False
        column.[ReadOnly] = True
        column.Unique = False
        EmailsTable.Columns.Add(column)

        ' When a cache file exists its rows are loaded; otherwise an empty file is written so that
        ' later FileExists checks find one.
        If My.Computer.FileSystem.FileExists(ReceivedEmailsXML) Then
            EmailsTable.ReadXml(ReceivedEmailsXML)
        Else
            EmailsTable.WriteXml(ReceivedEmailsXML)
        End If

        EmailsGridView.DataSource = EmailsTable
        EmailsGridView.AutoResizeColumns()
        EmailsGridView.Columns("Subject:").Width = 200
        EmailsGridView.Columns("From:").Width = 150
        EmailsGridView.Columns("Received:").Width = 100
        EmailsGridView.Columns("Size:").Width = 100
        EmailsGridView.Columns("Type:").Width = 50
        EmailsGridView.Columns("FName:").Visible = False
        printFont = New System.Drawing.Font("Arial", 8)
        EmailsGridView.Font = printFont
        EmailsGridView.Refresh()

    End Sub
    ''' <summary>
    ''' Follows the same pattern as initTable for the sent list, including the rule that Columns.Add
    ''' may run only once.
    ''' </summary>
    Public Sub initSentTable()

        Dim column As DataColumn = New DataColumn
        column.DataType = System.Type.GetType("System.String")
        column.ColumnName = "To:"
        column.AutoIncrement = False
        column.[ReadOnly] = True
        column.Unique = False
        SentTable.Columns.Add(column)

        column = New DataColumn
        column.DataType = System.Type.GetType("System.String")
        column.ColumnName = "Subject:"
        column.AutoIncrement = False
        column.[ReadOnly] = True
        column.Unique = False
        SentTable.Columns.Add(column)

        column = New DataColumn
        column.DataType = System.Type.GetType("System.DateTime")
        column.ColumnName = "Sent:"
        column.AutoIncrement = False
        column.[ReadOnly] = True
        column.Unique = False
        SentTable.Columns.Add(column)

        column = New DataColumn
        column.DataType = System.Type.GetType("System.String")
        column.ColumnName = "Size:"
        column.AutoIncrement = False
        column.[ReadOnly] = True
        column.Unique = False
        SentTable.Columns.Add(column)

        column = New DataColumn
        column.DataType = System.Type.GetType("System.String")
        column.ColumnName = "Status:"
        column.AutoIncrement = False
        ' Status is the one column left writable, so it can still be changed after a row is in the
        ' table.
        column.[ReadOnly] = False
        column.Unique = False
        SentTable.Columns.Add(column)

        column = New DataColumn
        column.DataType = System.Type.GetType("System.String")
        column.ColumnName = "FName:"
        column.AutoIncrement = False
        column.[ReadOnly] = True
        column.Unique = False
        SentTable.Columns.Add(column)

        If My.Computer.FileSystem.FileExists(SentEmailsXML) Then
            SentTable.ReadXml(SentEmailsXML)
        Else
            SentTable.WriteXml(SentEmailsXML)
        End If

        SentGridView.DataSource = SentTable
        SentGridView.Columns("Subject:").Width = 200
        SentGridView.Columns("To:").Width = 150
        SentGridView.Columns("FName:").Visible = False
        printFont = New System.Drawing.Font("Arial", 8)
        SentGridView.Font = printFont
        SentGridView.Refresh()

    End Sub
    ''' <summary>
    ''' Rebuilds SentTable from the outbox only when its row count differs from the number of files
    ''' there, counting every file and not just .eml ones. Example: 5 rows against 5 files keeps the
    ''' cache even if a file was swapped, while 5 listed .eml files plus one other file gives 5
    ''' against 6 and rebuilds on every call.
    ''' </summary>
    Public Sub UpdateSentTable()
        Dim dir As New System.IO.DirectoryInfo(SentFolder)
        Dim mailheader As EmailHeader
        Dim files As System.IO.FileInfo() = dir.GetFiles()
        If SentTable.Rows.Count <> files.Length Then
            SentTable.Clear()
            For Each File As System.IO.FileInfo In files
                Application.DoEvents()
                If File.Extension = ".eml" Then
                    mailheader = POP3.TranslateHeader(File.FullName)
                    ' Only messages whose header content type is exactly this PKCS#7 string are
                    ' listed.
                    If mailheader._type = "application/pkcs7-mime;" Then
                        Dim newRecord As DataRow = SentTable.NewRow
                        newRecord("To:") = mailheader._To
                        Dim des As New Simple3Des(mailheader._From)
                        ' The subject is decrypted with the key derived from the header's From
                        ' address, matching how the send paths encrypt it.
                        newRecord("Subject:") = des.DecryptData(mailheader._Subject)
                        newRecord("Sent:") = CDate(mailheader._Date)
                        ' Size here is the whole file length, unlike the received list, which
                        ' measures only the attachment body.
                        newRecord("Size:") = CStr(Math.Round(File.Length / 1024, 2)) & "Kb"
                        ' Delivery state is read from the character just before the four-character
                        ' extension: msgD.eml is Delivered and msg1.eml is Sent.
                        If File.Name.Substring(File.Name.Length - 5, 1) = "D" Then newRecord("Status:") = "Delivered" Else newRecord("Status:") = "Sent"
                        newRecord("FName:") = File.FullName
                        SentTable.Rows.Add(newRecord)
                    End If
                End If
            Next
            SentTable.WriteXml(SentEmailsXML)
        End If
        SentGridView.DataSource = SentTable
        SentGridView.Columns("FName:").Visible = False
        printFont = New System.Drawing.Font("Arial", 8)
        SentGridView.Font = printFont
        SentGridView.Sort(SentGridView.Columns("Sent:"), System.ComponentModel.ListSortDirection.Descending)
        SentGridView.Refresh()
    End Sub
    ''' <summary>
    ''' Defines the four contact columns and loads the cached contacts; UpdateContacts clones this
    ''' schema, so this must run first and only once.
    ''' </summary>
    Private Sub initContacts()

        Dim column As DataColumn = New DataColumn
        column.DataType = System.Type.GetType("System.String")
        column.ColumnName = "Address:"
        column.AutoIncrement = False
        column.[ReadOnly] = True
        column.Unique = False
        ContactsTable.Columns.Add(column)

        column = New DataColumn
        column.DataType = System.Type.GetType("System.String")
        column.ColumnName = "Status:"
        column.AutoIncrement = False
        column.[ReadOnly] = True
        column.Unique = False
        ContactsTable.Columns.Add(column)


        column = New DataColumn
        column.DataType = System.Type.GetType("System.String")
        column.ColumnName = "FName:"
        column.AutoIncrement = False
        column.[ReadOnly] = True
        column.Unique = False
        ContactsTable.Columns.Add(column)

        column = New DataColumn
        column.DataType = System.Type.GetType("System.String")
        column.ColumnName = "Number:"
        column.AutoIncrement = False
        column.[ReadOnly] = True
        column.Unique = False
        ContactsTable.Columns.Add(column)

        If My.Computer.FileSystem.FileExists(XMLcontacts) Then
            ContactsTable.ReadXml(XMLcontacts)
        Else
            ContactsTable.WriteXml(XMLcontacts)
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking a contact starts a new message only when the row is OK and its thumbprint is
    ''' still in the certificate store; otherwise a message explains which of the two is missing.
    ''' </summary>
    Private Sub DataGridViewContacts_CellContentDoubleClick1(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewContacts.CellContentDoubleClick
        If DataGridViewContacts.Rows.Count > 0 Then
            If DataGridViewContacts.CurrentRow.DataBoundItem("Status:") = "OK" Then
                If MakeCert.CheckCertificate(DataGridViewContacts.CurrentRow.DataBoundItem("Number:")) Then
                    DocCreated = False
                    Dim dlg As New NewMail
                    ' DataBoundItem is the row's DataRowView, so index 0 is the Address: column.
                    dlg.ToAddress.Text = DataGridViewContacts.CurrentRow.DataBoundItem(0)
                    dlg.LabelKey.Text = DataGridViewContacts.CurrentRow.DataBoundItem("Number:")

                    dlg.ShowDialog()
                    ' On OK, the files in NewMail.astrFileNames are zipped into a fresh TempZip
                    ' before Encryptemail runs; the subject is encrypted afterwards with
                    ' Simple3Des keyed on Myemail._From, the same key that UpdateMailsList and
                    ' UpdateSentTable decrypt with.
                    If dlg.DialogResult = DialogResult.OK Then
                        Refresh()
                        Try
                            If My.Computer.FileSystem.FileExists(TempZip) Then My.Computer.FileSystem.DeleteFile(TempZip)
                            compressData.ZIP(NewMail.astrFileNames, TempZip)
                            Refresh()
                            Encryption.Encryptemail(Myemail, Scert, Rcert)
                            Dim des As New Simple3Des(Myemail._From)
                            Myemail._Subject = des.EncryptData(Myemail._Subject)
                            ' SendMyemail reports failure through its Boolean result, while
                            ' exceptions from zipping, encryption or sending are shown in a
                            ' message box instead.
                            res = SMTP.SendMyemail(Myemail)
                            If Not res Then MsgBox("Please verify your SMTP settings, message has not been sent")
                        Catch expt As Exception
                            MsgBox(expt.Message)
                        End Try
                    End If
                    ' Scratch files are removed whether the dialog was accepted or cancelled, and
                    ' failures here are ignored.
                    Try
                        If My.Computer.FileSystem.FileExists(Tempfolder & "temp.txt") Then
                            My.Computer.FileSystem.DeleteFile(Tempfolder & "temp.txt")
                        End If
                        If My.Computer.FileSystem.FileExists(Tempfolder & "temp.wav") Then
                            My.Computer.FileSystem.DeleteFile(Tempfolder & "temp.wav")
                        End If
                        If My.Computer.FileSystem.FileExists(TempZip) Then My.Computer.FileSystem.DeleteFile(TempZip)
                    Catch ex As Exception

                    End Try
                Else
                    MsgBox("There is no KEY in the system for this contact")
                    Exit Sub
                End If
            Else
                MsgBox("You have not received a key from this contact")
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens a help page through the shell's default handler for the address.
    ''' </summary>
    Private Sub EncryptionBasicToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EncryptionBasicToolStripMenuItem.Click
        Process.Start("www.cyrevan.example/RSA_technology.html")
    End Sub

    Private Sub HowToDoToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HowToDoToolStripMenuItem.Click
        Process.Start("www.cyrevan.example/SecureMessenger.html")
    End Sub

    Private Sub AboutToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        Dim dlg As New About
        dlg.ShowDialog()
    End Sub

    Private Sub UpdateToolStripMenuItem_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles UpdateToolStripMenuItem.Click
        Dim dlg As New Update
        dlg.ShowDialog()
    End Sub

    Private Sub ExitToolStripMenuItem_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' A manual mail check with the same steps as Timer1_Tick; the timer and the resend, check and
    ''' exchange buttons are held off while POP3 is queried, so a tick cannot start a second check
    ''' partway through.
    ''' </summary>
    Private Sub ButtonSR_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSR.Click
        Timer1.Stop()
        Me.ButtonSR.Enabled = False
        Me.ButtonResent.Enabled = False
        Me.Exchange.Enabled = False
        RegistryOp.CheckCertEmails()
        ' The value from connect is treated as a message count and the session is closed at once;
        ' ReceiveMSG is opened only when the count is 1 or more.
        Dim nb As Integer = POP3.connect()
        POP3.POPQuit()
        If nb < 1 Then
            StatusLabel1.Text = "No E-Mail received " & Format(Now(), "HH:mm:ss")
        Else
            ' Without complete setup no mail is processed; the user is sent to Setup and, if no
            ' own certificate exists, on to SetupCert.
            If RegistryOp.CheckINIT() Then
                Dim dlg As New ReceiveMSG
                dlg.ShowDialog()
                Me.Refresh()
            Else
                MsgBox("Please complete the SETUP form")
                Dim dlgsetup As New Setup
                dlgsetup.ShowDialog()
                If Not MakeCert.CheckCertificate(RegistryOp.LoadFromreg(1)) Then
                    Dim SetupCert As New SetupCert
                    SetupCert.ShowDialog()
                    Exit Sub
                End If
            End If
        End If
        Me.ButtonSR.Enabled = True
        Me.ButtonResent.Enabled = True
        Me.Exchange.Enabled = True
        Timer1.Start()
    End Sub

    ''' <summary>
    ''' Runs the same send sequence as the contact double-click but with one combined test; And
    ''' evaluates both sides, so CheckCertificate also runs for Sent rows whose Number is empty.
    ''' </summary>
    Private Sub ButtonNew_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonNew.Click
        If DataGridViewContacts.Rows.Count > 0 Then
            If DataGridViewContacts.CurrentRow.DataBoundItem("Status:") = "OK" And MakeCert.CheckCertificate(DataGridViewContacts.CurrentRow.DataBoundItem("Number:")) Then
                DocCreated = False
                Dim dlg As New NewMail
                dlg.ToAddress.Text = DataGridViewContacts.CurrentRow.DataBoundItem(0)
                dlg.LabelKey.Text = DataGridViewContacts.CurrentRow.DataBoundItem("Number:")

                dlg.ShowDialog()
                If dlg.DialogResult = DialogResult.OK Then
                    Refresh()
                    Try
                        If My.Computer.FileSystem.FileExists(TempZip) Then My.Computer.FileSystem.DeleteFile(TempZip)
                        compressData.ZIP(NewMail.astrFileNames, TempZip)
                        Refresh()
                        Encryption.Encryptemail(Myemail, Scert, Rcert)
                        Dim des As New Simple3Des(Myemail._From)
                        Myemail._Subject = des.EncryptData(Myemail._Subject)
                        res = SMTP.SendMyemail(Myemail)
                        If Not res Then MsgBox("Please verify your SMTP settings, message has not been sent")
                    Catch expt As Exception
                        MsgBox(expt.Message)
                    End Try

                End If
                Try
                    If My.Computer.FileSystem.FileExists(Tempfolder & "temp.txt") Then My.Computer.FileSystem.DeleteFile(Tempfolder & "temp.txt")
                    If My.Computer.FileSystem.FileExists(Tempfolder & "temp.wav") Then My.Computer.FileSystem.DeleteFile(Tempfolder & "temp.wav")
                    If My.Computer.FileSystem.FileExists(TempZip) Then My.Computer.FileSystem.DeleteFile(TempZip)
                Catch ex As Exception

                End Try
            Else
                MsgBox("Please, receive respond key from your contact person first")
            End If
        Else
            MsgBox("Please, add a contact first")
        End If
    End Sub



    Private Sub SetupProgramToolStripMenuItem_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles SetupProgramToolStripMenuItem.Click
        Dim dlgsetup As New Setup
        dlgsetup.ShowDialog()
    End Sub

    ''' <summary>
    ''' Adds a contact by mailing the user's own public certificate to the entered address and
    ''' recording a Sent row, which stays until that contact's certificate arrives in the keys
    ''' folder.
    ''' </summary>
    Private Sub ButtonAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonAdd.Click
        Dim dlg As New newcontact
        dlg.ShowDialog()
        Refresh()
        ' The address is lower-cased after the dialog closes and before any comparison.
        dlg.Address.Text = dlg.Address.Text.ToLower
        If dlg.DialogResult = Windows.Forms.DialogResult.OK Then
            ' An address equal to registry entry 3, the value ButtonResent uses as the sender, is
            ' refused.
            If dlg.Address.Text = RegistryOp.LoadFromreg(3) Then
                MsgBox("This email address currently exists in your contact" & vbCrLf & "list. Would you like to update or add another contact.")
                Return
            End If
            ' The duplicate check is an exact match against the existing Address: values.
            For j = 0 To ContactsTable.Rows.Count - 1
                If ContactsTable.Rows(j)("Address:") = dlg.Address.Text Then
                    MsgBox("Contact list has already this address")
                    Exit Sub
                End If
            Next
            Dim tmpcert As Byte()
            Try
                Scert = MakeCert.GetCertificate(RegistryOp.LoadFromreg(1))
                ' Exporting as X509ContentType.Cert writes only the public certificate, without
                ' the private key.
                tmpcert = Scert.Export(X509ContentType.Cert)
            Catch ex As Exception
                MsgBox("Please setup your public key. It happend if:" & vbCrLf & "1. YOU MUST RESTART THE PROGRAM" & vbCrLf & "2. Have you lost your certificate. If yes, go to the setup" & vbCrLf & "drop down box and following the instructions under SETUP KEY")
                Exit Sub
            End Try
            ' The key is mailed with the key-exchange subject; on failure the user is told to send
            ' it by hand, and the Sent row is recorded either way.
            If SMTP.SendKey(tmpcert, dlg.Address.Text, keysubject & exchangekey) Then
                My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Exclamation)
                StatusLabel1.Text = "Your public key has been sent to " & dlg.Address.Text
                StatusStrip1.Refresh()
            Else
                MsgBox("Please send key manually to " & dlg.Address.Text)
            End If
            ' The Sent row has an empty FName and Number; UpdateContacts keeps such rows, and
            ' ButtonRemove deletes them by address.
            row = ContactsTable.NewRow
            row("Address:") = dlg.Address.Text
            row("Status:") = "Sent"
            row("FName:") = ""
            row("Number:") = ""
            ContactsTable.Rows.Add(row)
            ContactsTable.WriteXml(XMLcontacts)
            DataGridViewContacts.Update()
            DataGridViewContacts.Refresh()
            StatusLabel1.Text = "Your public key has been sent to " & dlg.Address.Text
        End If


    End Sub

    ''' <summary>
    ''' With no own certificate, only SetupCert is shown; otherwise CertDialog decides. Retry
    ''' removes the current certificate from the store, blanks registry entries 1, 9 and 10 and
    ''' opens SetupCert, OK opens SetupCert and keeps the old certificate, and any other result
    ''' changes nothing.
    ''' </summary>
    Private Sub SetupCertificatesToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SetupCertificatesToolStripMenuItem.Click
        If Not MakeCert.CheckCertificate(RegistryOp.LoadFromreg(1)) Then
            Dim SetupCert As New SetupCert
            SetupCert.ShowDialog()
        Else
            Dim setcert As New SetupCert
            Dim dlg As New CertDialog
            dlg.Cancel_Button.Text = "Cancel"
            ' This local res hides the form field of the same name.
            Dim res As DialogResult
            res = dlg.ShowDialog()
            Select Case res
                Case Windows.Forms.DialogResult.Retry
                    MakeCert.RemoveCertificate(RegistryOp.LoadFromreg(1))
                    RegistryOp.SaveInreg("", 1)
                    RegistryOp.SaveInreg("", 9)
                    RegistryOp.SaveInreg("", 10)
                    setcert.ShowDialog()
                Case Windows.Forms.DialogResult.OK
                    setcert.ShowDialog()
            End Select
            Refresh()
            ' Clearing EmailsTable sends UpdateMailsList down its full-scan path, so every message
            ' is parsed again once the certificate may have changed.
            EmailsTable.Clear()
            UpdateMailsList()
        End If
    End Sub

    Private Sub ViewKeyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ViewKeyToolStripMenuItem.Click
        Dim dlg As New ViewCert
        Certificate = MakeCert.GetCertificate(RegistryOp.LoadFromreg(1))
        dlg.ShowDialog()
    End Sub

    ''' <summary>
    ''' Removes the selected contact. If it has a key file, the certificate is taken out of
    ''' MakeCert.Mystore, the file is deleted and the first row with that FName is removed. A Sent
    ''' row has an empty FName, so tmp2 is the keys folder itself, FileExists is False, and the row
    ''' is removed by address instead; an OK row whose file is already gone is left alone.
    ''' </summary>
    Private Sub ButtonRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRemove.Click
        If DataGridViewContacts.Rows.Count > 0 Then
            tmp = DataGridViewContacts.CurrentRow.DataBoundItem("FName:")
            tmp2 = KeysFolder & tmp
            If My.Computer.FileSystem.FileExists(tmp2) Then
                Dim keyfile = New X509Certificate2(tmp2)
                MakeCert.Mystore.Open(OpenFlags.ReadWrite)
                MakeCert.Mystore.Remove(keyfile)
                MakeCert.Mystore.Close()
                Try
                    My.Computer.FileSystem.DeleteFile(tmp2)
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try

                DataGridViewContacts.Refresh()
                ' Exit For right after Remove is required, because changing Rows while For Each
                ' walks it makes the next step throw.
                For Each row In ContactsTable.Rows
                    If row("FName:") = tmp Then
                        ContactsTable.Rows.Remove(row)
                        Exit For
                    End If
                Next
                ContactsTable.WriteXml(XMLcontacts)
                Exit Sub
            Else
                If DataGridViewContacts.CurrentRow.DataBoundItem("Status:") = "Sent" Then
                    tmp = DataGridViewContacts.CurrentRow.DataBoundItem("Address:")
                    DataGridViewContacts.Refresh()
                    For Each row In ContactsTable.Rows

                        If row("Address:") = tmp Then
                            ContactsTable.Rows.Remove(row)
                            Exit For
                        End If
                    Next
                    ContactsTable.WriteXml(XMLcontacts)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sends each selected message file to the Recycle Bin and drops its row; an error or a
    ''' cancelled recycle prompt throws, shows the message and stops the loop.
    ''' </summary>
    Private Sub ButtonDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDelete.Click

        If EmailsGridView.Rows.Count > 0 Then
            ' Retrieve the row collection from the DataGridView control.
            Dim dataGridRows As DataGridViewSelectedRowCollection = EmailsGridView.SelectedRows()
            ' Iterate through the row collection
            ' and delete each row.
            Dim dataGridRow As DataGridViewRow
            For Each dataGridRow In dataGridRows
                ' Retrieve the row to be deleted and
                ' remove it from the DataGridView control.
                tmp = dataGridRow.DataBoundItem("FName:")
                Try
                    My.Computer.FileSystem.DeleteFile(tmp, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin, FileIO.UICancelOption.ThrowException)
                Catch ex As Exception
                    MsgBox(ex.Message)
                    Exit Sub
                End Try
                For Each row In EmailsTable.Rows
                    If row("FName:") = tmp Then
                        EmailsTable.Rows.Remove(row)
                        Exit For
                    End If
                Next
            Next
            EmailsGridView.Refresh()
            ' The cache file is rewritten once, after all selected rows have been handled.
            EmailsTable.WriteXml(ReceivedEmailsXML)
        End If
    End Sub

    ''' <summary>
    ''' Views the selected sent message: its attachment body is written over TempZip and the View
    ''' dialog shows it, after which the file named by the Shared tempfile and TempZip are deleted,
    ''' with any error ignored.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim dlg As View
        If SentTable.Rows.Count > 0 Then
            ' The file path comes from the hidden FName: column of the current sent row.
            Myemail = POP3.GetEmailStructure(SentGridView.CurrentRow.DataBoundItem("FName:"))
            If Myemail._AttachmentBody IsNot Nothing Then
                My.Computer.FileSystem.WriteAllBytes(TempZip, Myemail._AttachmentBody, False)
                dlg = New View
                dlg.ShowDialog()
                Try
                    My.Computer.FileSystem.DeleteFile(tempfile)
                    My.Computer.FileSystem.DeleteFile(TempZip)
                Catch ex As Exception

                End Try
            End If
        End If
    End Sub

    Private Sub BackgroundWorker2_DoWork_1(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker2.DoWork
        Dim frm As New NewMail
    End Sub

    Private Sub BackgroundWorker3_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker3.DoWork
        ' Sends whatever Myemail holds when the worker runs and stores the outcome in the shared
        ' res field.
        res = SMTP.SendMyemail(Myemail)
        If Not res Then MsgBox("Please verify your SMTP settings, message has not been sent")
    End Sub

    ''' <summary>
    ''' Opens the selected received message. ShowError is raised first, and a message whose CC field
    ''' reads Structure triggers a list refresh; Myemail still holds the parsed message after the
    ''' refresh, so viewing carries on.
    ''' </summary>
    Private Sub EmailsGridView_CellContentDoubleClick1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles EmailsGridView.CellContentDoubleClick
        If EmailsTable.Rows.Count > 0 Then
            ShowError = True
            Dim dlg As View
            Myemail = POP3.GetEmailStructure(EmailsGridView.CurrentRow.DataBoundItem("FName:"))
            If Myemail._CC = "Structure" Then UpdateMailsList()
            If Myemail._AttachmentBody IsNot Nothing Then
                ' WriteAllBytes with append False replaces any earlier TempZip.
                My.Computer.FileSystem.WriteAllBytes(TempZip, Myemail._AttachmentBody, False)
                dlg = New View
                dlg.ShowDialog()
                Try
                    My.Computer.FileSystem.DeleteFile(TempZip)
                    My.Computer.FileSystem.DeleteFile(tempfile)
                Catch ex As Exception

                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Extracts the selected message's attachment into a folder the user picks. Entries are read
    ''' one at a time with SharpZipLib, any entry whose combined path falls outside the chosen
    ''' folder is skipped, and each file is copied in blocks while a progress window shows an
    ''' estimate. TempZip is deleted whether or not a folder was chosen.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If EmailsTable.Rows.Count > 0 Then
            Myemail = POP3.GetEmailStructure(EmailsGridView.CurrentRow.DataBoundItem("FName:"))
            If Myemail._AttachmentBody IsNot Nothing Then
                My.Computer.FileSystem.WriteAllBytes(TempZip, Myemail._AttachmentBody, False)
                FolderBrowserDialog1.Description = "Select Working Folder for extracting"
                FolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer
                If FolderBrowserDialog1.ShowDialog = DialogResult.OK Then
                    Dim strFileLocation As String = FolderBrowserDialog1.SelectedPath
                    Dim fs As FileStream
                    Dim bw As BinaryWriter
                    'extract code
                    Try
                        Dim zipinput As New ICSharpCode.SharpZipLib.Zip.ZipInputStream(File.OpenRead(TempZip))

                        Dim entry As ICSharpCode.SharpZipLib.Zip.ZipEntry = zipinput.GetNextEntry()

                        Dim count As Integer
                        Do While Not IsNothing(entry)
                            Dim targetPath As String = Path.Combine(strFileLocation, entry.Name.ToString())
                            ' Path.Combine returns an absolute entry name unchanged, and names
                            ' with .. can climb out of the folder; IsInsideFolder rejects both,
                            ' and the loop moves on to the next entry.
                            If Not IsInsideFolder(strFileLocation, targetPath) Then
                                entry = zipinput.GetNextEntry()
                                Continue Do
                            End If
                            fs = New FileStream(targetPath, FileMode.Create)
                            bw = New BinaryWriter(fs)
                            ' Dim data(2048) sets the upper bound, so the buffer holds 2049 bytes
                            ' and each Read asks for up to that many.
                            Dim data(2048) As Byte
                            Dim F As Single
                            Dim zipfile As Single
                            count = 2048
                            F = 0
                            ' Percent added per block, estimated from 2048-byte blocks: a
                            ' 10240-byte entry gives 100 / 5 = 20. The bar also advances before
                            ' the final empty read, and the cap below holds it at 100; a size of 0
                            ' gives infinity, which the cap likewise turns into 100.
                            zipfile = CSng(100 / (entry.Size / 2048))
                            ZIPProgress.Label1.Text = "Decompress file: " & entry.Name.ToString()
                            ZIPProgress.Show()
                            ZIPProgress.BringToFront()
                            ZIPProgress.Refresh()
                            Thread.Sleep(10)
                            Do
                                Application.DoEvents()
                                F = F + zipfile
                                If F > 100 Then F = 100
                                ZIPProgress.ProgressBar1.Value = CInt(Int(F))
                                ZIPProgress.BringToFront()
                                ZIPProgress.Refresh()
                                ' ZipInputStream.Read returns the current entry's data and then 0
                                ' at its end, which ends the block loop.
                                count = zipinput.Read(data, 0, data.Length)
                                If count <= 0 Then Exit Do
                                bw.Write(data, 0, count)
                            Loop
                            ZIPProgress.Close()
                            bw.Close()
                            fs.Close()
                            entry = zipinput.GetNextEntry()
                        Loop
                        zipinput.Close()
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try
                End If
                Try
                    My.Computer.FileSystem.DeleteFile(TempZip)
                Catch ex As Exception

                End Try
            End If
        End If
    End Sub



    ''' <summary>
    ''' Does the same as a double-click on the received grid: parse, refresh on Structure, then view
    ''' through TempZip.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If EmailsTable.Rows.Count > 0 Then
            ShowError = True
            Dim dlg As View
            Myemail = POP3.GetEmailStructure(EmailsGridView.CurrentRow.DataBoundItem("FName:"))
            If Myemail._CC = "Structure" Then UpdateMailsList()
            If Myemail._AttachmentBody IsNot Nothing Then
                My.Computer.FileSystem.WriteAllBytes(TempZip, Myemail._AttachmentBody, False)
                dlg = New View
                dlg.ShowDialog()
                Try
                    My.Computer.FileSystem.DeleteFile(TempZip)
                    My.Computer.FileSystem.DeleteFile(tempfile)
                Catch ex As Exception

                End Try
            End If
        End If
    End Sub


    ''' <summary>
    ''' Re-sends the selected sent message as it is stored: the header subject and the body read by
    ''' POP3.getbody are reused, and neither Encryptemail nor Simple3Des runs again. The fields are
    ''' written into the existing shared Myemail, so it must already hold an instance.
    ''' </summary>
    Private Sub ButtonResent_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonResent.Click
        Me.ButtonResent.Enabled = False
        Me.ButtonSR.Enabled = False
        Timer1.Stop()
        If SentTable.Rows.Count > 0 Then
            Dim fn As String = SentGridView.CurrentRow.DataBoundItem("FName:")
            Dim to_address As String
            Dim header As EmailHeader = POP3.TranslateHeader(fn)
            to_address = header._To
            If My.Computer.FileSystem.FileExists(fn) Then
                Try
                    ' From is the user's own address from registry entry 3, and the date is the
                    ' time of resending.
                    Myemail._From = RegistryOp.LoadFromreg(3)
                    Myemail._To = to_address
                    Myemail._Subject = header._Subject
                    Myemail._AttachmentName = TempZip
                    Myemail._CC = ""
                    Myemail._Date = Format(Now(), "d MMM yyyy HH:mm:ss")
                    Myemail._Received = ""
                    Myemail._AttachmentBody = POP3.getbody(fn)
                    res = SMTP.SendMyemail(Myemail)
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            End If
        End If
        Me.ButtonResent.Enabled = True
        Me.ButtonSR.Enabled = True
        Timer1.Start()
    End Sub

    ''' <summary>
    ''' Mails the user's own public certificate to the selected contact again, whatever the row's
    ''' status, using the same key-exchange subject as ButtonAdd.
    ''' </summary>
    Private Sub Exchange_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Exchange.Click
        If DataGridViewContacts.Rows.Count > 0 Then
            tmp = DataGridViewContacts.CurrentRow.DataBoundItem("Address:")
            Scert = MakeCert.GetCertificate(RegistryOp.LoadFromreg(1))
            If Scert Is Nothing Then
                MsgBox("It is impossible, please select key")
                Exit Sub
            End If
            Dim cert As Byte() = Scert.Export(X509ContentType.Cert)
            If SMTP.SendKey(cert, tmp, keysubject & exchangekey) Then
                My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Exclamation)
            Else
                MsgBox("Please send key manually to " & tmp)
            End If
        End If
    End Sub

    Private Sub ViewKey_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewKey.Click
        ' AndAlso matters here: the status is read only when the grid has rows, so an empty grid
        ' never touches CurrentRow.
        If DataGridViewContacts.Rows.Count > 0 AndAlso DataGridViewContacts.CurrentRow.DataBoundItem("Status:") = "OK" Then
            Dim info As Decryption.SignInfo
            Dim contactCert As X509Certificate2
            Dim keyDialog As New NeedKey
            ' The contact's certificate is found by the thumbprint in Number: and copied into a
            ' new X509Certificate2, and MakeCert.keyinfo supplies the fields shown.
            contactCert = New X509Certificate2(MakeCert.GetCertificate(DataGridViewContacts.CurrentRow.DataBoundItem("Number:")))
            info = MakeCert.keyinfo(contactCert)
            keyDialog.Label5.Text = "Name: " & info.Sname
            keyDialog.Label6.Text = "Company: " & info.Scompany
            keyDialog.Label7.Text = "E-mail: " & info.Semail
            keyDialog.Label10.Text = "City: " & info.Scity
            keyDialog.label8.Text = "State: " & info.Sstate
            keyDialog.label12.Text = "Country: " & info.Scountry
            keyDialog.Label11.Text = "Thumbprint: " & info.SThumbprint
            keyDialog.PictureBox1.Image = Nothing
            keyDialog.Label1.Text = "PUBLIC KEY INFO"
            keyDialog.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' A periodic mail check: the timer stops itself for the whole check, including any modal
    ''' ReceiveMSG or Setup dialog, and restarts at the end, so checks never overlap.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer1.Stop()
        Me.ButtonSR.Enabled = False
        Me.ButtonResent.Enabled = False
        Me.Exchange.Enabled = False
        RegistryOp.CheckCertEmails()
        Dim nb As Integer = POP3.connect()
        POP3.POPQuit()
        If nb < 1 Then
            StatusLabel1.Text = "No E-Mail received " & Format(Now(), "HH:mm:ss")
        Else
            If RegistryOp.CheckINIT() Then
                Dim dlg As New ReceiveMSG
                dlg.ShowDialog()
                Me.Refresh()
            Else
                MsgBox("Please complete the SETUP form")
                Dim dlgsetup As New Setup
                dlgsetup.ShowDialog()
                If Not MakeCert.CheckCertificate(RegistryOp.LoadFromreg(1)) Then
                    Dim SetupCert As New SetupCert
                    SetupCert.ShowDialog()
                    Exit Sub
                End If
            End If
        End If
        Me.ButtonSR.Enabled = True
        Me.ButtonResent.Enabled = True
        Me.Exchange.Enabled = True
        Timer1.Start()
    End Sub

    ''' <summary>
    ''' Deletes the three cache files and rebuilds. UpdateContacts reads pending Sent rows from the
    ''' in-memory ContactsTable rather than the file, so they survive; clearing SentTable makes its
    ''' count differ from the outbox unless the outbox is empty; and the missing received cache
    ''' alone sends UpdateMailsList to its full scan.
    ''' </summary>
    Private Sub ResetDataFilesToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResetDataFilesToolStripMenuItem.Click
        If My.Computer.FileSystem.FileExists(XMLcontacts) Then My.Computer.FileSystem.DeleteFile(XMLcontacts)
        If My.Computer.FileSystem.FileExists(SentEmailsXML) Then My.Computer.FileSystem.DeleteFile(SentEmailsXML)
        If My.Computer.FileSystem.FileExists(ReceivedEmailsXML) Then My.Computer.FileSystem.DeleteFile(ReceivedEmailsXML)
        UpdateContacts()
        SentTable.Clear()
        UpdateSentTable()
        UpdateMailsList()
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Replies to a Decrypted message from a known contact. The dialog is pre-filled with the
    ''' sender, that contact's thumbprint and an RE: subject; if the original attachment holds a
    ''' temp.txt, it is extracted to the temp folder and DocCreated is set before the dialog opens.
    ''' Sending then follows the same zip, encrypt and SMTP steps as a new message.
    ''' </summary>
    Private Sub ReplyBut_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReplyBut.Click
        Timer1.Stop()
        If EmailsTable.Rows.Count > 0 Then
            If EmailsGridView.CurrentRow.DataBoundItem("Type:") = EmailGOODtype Then
                Dim to_address As String = EmailsGridView.CurrentRow.DataBoundItem("From:")
                ' When no contact matches, the For loop leaves j one past the last index: with 3
                ' contacts it ends at 3, which is how the test below detects an unknown sender.
                For j = 0 To ContactsTable.Rows.Count - 1
                    If ContactsTable.Rows(j)(0) = to_address Then
                        Exit For
                    End If
                Next
                If j = ContactsTable.Rows.Count Then
                    MsgBox("Please, add a contact first")
                    Timer1.Start()
                    Exit Sub
                End If
                Dim dlg As New NewMail
                dlg.CreateDocument.Text = "REPLY"
                dlg.Text = "Reply Email"
                dlg.ToAddress.Text = to_address
                dlg.LabelKey.Text = ContactsTable.Rows(j)("Number:")
                dlg.MailSubject.Text = "RE: " & EmailsGridView.CurrentRow.DataBoundItem("Subject:")

                ' The message is parsed again from its file, because the grid row does not carry
                ' the attachment body.
                Myemail = POP3.GetEmailStructure(EmailsGridView.CurrentRow.DataBoundItem("FName:"))
                If Myemail._CC = "Structure" Then UpdateMailsList()
                If Myemail._AttachmentBody IsNot Nothing Then
                    My.Computer.FileSystem.WriteAllBytes(TempZip, Myemail._AttachmentBody, False)
                    If My.Computer.FileSystem.FileExists(TempZip) Then
                        Dim zipinput As New ICSharpCode.SharpZipLib.Zip.ZipInputStream(File.OpenRead(TempZip))
                        Dim test As Boolean = False
                        ' Only a root entry named exactly temp.txt counts; once the search stops,
                        ' the stream is positioned on that entry, so the reads below return its
                        ' data.
                        Dim entry As ICSharpCode.SharpZipLib.Zip.ZipEntry = zipinput.GetNextEntry()
                        While Not IsNothing(entry)
                            If entry.Name.ToString = "temp.txt" Then
                                test = True
                                Exit While
                            End If
                            entry = zipinput.GetNextEntry()
                        End While
                        If test Then
                            DocCreated = True

                            Dim fs As New FileStream(Tempfolder & "temp.txt", FileMode.Create)
                            Dim bw As New BinaryWriter(fs)
                            Dim count As Integer
                            count = 2048
                            Dim data(2048) As Byte
                            Do
                                Threading.Thread.Sleep(0)
                                count = zipinput.Read(data, 0, data.Length)
                                If count <= 0 Then Exit Do
                                bw.Write(data, 0, count)
                            Loop
                            bw.Close()
                            fs.Close()
                        End If
                        zipinput.Close()
                    End If
                End If
                dlg.ShowDialog()
                If dlg.DialogResult = DialogResult.OK Then
                    Refresh()
                    Try
                        If My.Computer.FileSystem.FileExists(TempZip) Then My.Computer.FileSystem.DeleteFile(TempZip)
                        compressData.ZIP(NewMail.astrFileNames, TempZip)
                        Refresh()
                        Encryption.Encryptemail(Myemail, Scert, Rcert)
                        Dim des As New Simple3Des(Myemail._From)
                        Myemail._Subject = des.EncryptData(Myemail._Subject)
                        res = SMTP.SendMyemail(Myemail)
                        If Not res Then MsgBox("Please verify your SMTP settings, message has not been sent")
                    Catch expt As Exception
                        MsgBox(expt.Message)
                    End Try

                End If
                ' TempZip, temp.txt and temp.wav are cleared after the dialog whether or not the
                ' reply was sent.
                Try
                    If My.Computer.FileSystem.FileExists(TempZip) Then My.Computer.FileSystem.DeleteFile(TempZip)
                    If My.Computer.FileSystem.FileExists(Tempfolder & "temp.txt") Then My.Computer.FileSystem.DeleteFile(Tempfolder & "temp.txt")
                    If My.Computer.FileSystem.FileExists(Tempfolder & "temp.wav") Then My.Computer.FileSystem.DeleteFile(Tempfolder & "temp.wav")
                    If My.Computer.FileSystem.FileExists(TempZip) Then My.Computer.FileSystem.DeleteFile(TempZip)
                Catch ex As Exception

                End Try
            End If
        Else
            ' This branch runs when the received list is empty; a selected row that is not
            ' Decrypted simply falls through without a message.
            MsgBox("Please, add a contact first")
        End If
        ' DocCreated is reset and polling resumes on every path that reaches the end.
        DocCreated = False
        Timer1.Start()
    End Sub

End Class
