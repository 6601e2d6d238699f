Imports System.Collections.Concurrent
Imports System.Net.Sockets
Imports System.Threading
Imports SecureMessenger

''' <summary>
''' Runs the tests' bodies on one UI thread, answers the program's dialogs as a user would
''' (message boxes are read and closed), and starts the program as one of the test mailboxes'
''' users (alice, bob, carol of example.test on this machine's mail servers).
''' </summary>
Public Module Ui
    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly Unexpected As New List(Of String)
    Private ReadOnly answers As New List(Of KeyValuePair(Of String, Action(Of Form)))
    Private ReadOnly handled As New HashSet(Of Form)
    Private ReadOnly work As New BlockingCollection(Of Action)
    Private ticker As System.Windows.Forms.Timer
    Private ReadOnly waiting As New Dictionary(Of Form, Integer)
    Private current As String
    Private mainShown As Boolean
    Private ReadOnly saved As New Dictionary(Of String, String())
    Private ReadOnly folders As New Dictionary(Of String, String)

    Public Sub Run(ByVal body As Action)
        SyncLock work
            If ticker Is Nothing Then
                Dim t As New Thread(AddressOf Loop_)
                t.IsBackground = True
                t.SetApartmentState(ApartmentState.STA)
                t.Start()
            End If
        End SyncLock
        Dim failure As Exception = Nothing
        Dim done As New ManualResetEventSlim()
        work.Add(Sub()
                     Try
                         Messages.Clear()
                         Unexpected.Clear()
                         answers.Clear()
                         body()
                     Catch ex As Exception
                         failure = ex
                     End Try
                     done.Set()
                 End Sub)
        done.Wait()
        If failure IsNot Nothing Then Throw New Exception(failure.Message & " (messages: " & String.Join(" | ", Messages) & "; unanswered: " & String.Join(", ", Unexpected) & ")", failure)
    End Sub

    Private Sub Loop_()
        ticker = New System.Windows.Forms.Timer With {.Interval = 150}
        AddHandler ticker.Tick, AddressOf Tick
        ticker.Start()
        For Each job As Action In work.GetConsumingEnumerable()
            job()
        Next
    End Sub

    ''' <summary>The next dialog of type T that opens is answered by the action.</summary>
    Public Sub Answer(Of T As Form)(ByVal action As Action(Of T))
        answers.Add(New KeyValuePair(Of String, Action(Of Form))(GetType(T).Name, Sub(f) action(CType(f, T))))
    End Sub

    ''' <summary>The next folder dialog that opens is answered with this folder (or with Cancel).</summary>
    Public Sub AnswerFolder(ByVal dialog As FolderBrowserDialog, ByVal folder As String, Optional ByVal result As DialogResult = DialogResult.OK)
        dialog.SelectedPath = folder
        answers.Add(New KeyValuePair(Of String, Action(Of Form))("DialogForm", Sub(f) f.DialogResult = result))
    End Sub

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If Not f.Visible OrElse Not f.Modal OrElse handled.Contains(f) OrElse TypeOf f Is ReceiveMSG Then Continue For
            If f.GetType().Name = "MessageBoxForm" Then
                handled.Add(f)
                Messages.Add(MessageText(f))
                f.Close()
                Continue For
            End If
            Dim i As Integer = answers.FindIndex(Function(a) a.Key = f.GetType().Name)
            If i >= 0 Then
                Dim action As Action(Of Form) = answers(i).Value
                answers.RemoveAt(i)
                handled.Add(f)
                ' Run from the message loop, not the tick: a dialog the action opens is answered too.
                f.BeginInvoke(action, f)
            Else
                waiting(f) = If(waiting.ContainsKey(f), waiting(f), 0) + 1
                If waiting(f) > 20 Then
                    handled.Add(f)
                    Unexpected.Add(f.GetType().Name)
                    f.Close()
                End If
            End If
        Next
    End Sub

    Private Function MessageText(ByVal f As Form) As String
        For Each field In f.GetType().GetFields(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            If field.FieldType Is GetType(String) AndAlso field.Name.Contains("text") Then Return CStr(field.GetValue(f))
        Next
        Return f.Text
    End Function

    ''' <summary>Lets the program's message loop run for a while (timers, delivery).</summary>
    Public Sub Pause(ByVal ms As Integer)
        Dim until As Date = Now.AddMilliseconds(ms)
        While Now < until
            Application.DoEvents()
            Thread.Sleep(20)
        End While
    End Sub

    Public ReadOnly Property MainForm As SecureMessenger.Main
        Get
            Return SecureMessenger.My.MyProject.Forms.Main
        End Get
    End Property

    Public Function Address(ByVal user As String) As String
        Return user & "@example.test"
    End Function

    Public Function WorkFolder(ByVal user As String) As String
        Return folders(user)
    End Function

    ''' <summary>
    ''' Closes the program if it runs, puts the user's settings in the registry (a new user gets
    ''' a new working folder, the test mailbox, this machine's servers and a key made through
    ''' CertificateData) and starts the program again.
    ''' </summary>
    Public Sub Become(ByVal user As String, Optional ByVal fresh As Boolean = False, Optional ByVal makeKey As Boolean = True, Optional ByVal start As Boolean = True)
        If current IsNot Nothing Then saved(current) = Enumerable.Range(1, 14).Select(Function(i) RegistryOp.LoadFromreg(i)).ToArray()
        CloseMain()
        current = user
        If saved.ContainsKey(user) And Not fresh Then
            For i As Integer = 1 To 14
                RegistryOp.SaveInreg(saved(user)(i - 1), i)
            Next
        Else
            For i As Integer = 1 To 14
                RegistryOp.SaveInreg("", i)
            Next
            folders(user) = Path.Combine(Environment.GetEnvironmentVariable("HOME"), user & Now.Ticks)
            RegistryOp.SaveInreg(StrConv(user, VbStrConv.ProperCase) & " Tester", 2)
            RegistryOp.SaveInreg(Address(user), 3)
            RegistryOp.SaveInreg(Address(user), 4)
            RegistryOp.SaveInreg(user & "pw", 5)
            RegistryOp.SaveInreg(WorkFolder(user), 6)
            RegistryOp.SaveInreg("localhost", 7)
            RegistryOp.SaveInreg("localhost", 8)
            RegistryOp.SaveInreg(Address("carol"), 11)
            Directory.CreateDirectory(WorkFolder(user) & "/temp")
            If makeKey Then Ui.MakeKey(user)
        End If
        If start Then StartMain()
    End Sub

    ''' <summary>Makes the user's key as a user does: CertificateData with the key's fields.</summary>
    Public Sub MakeKey(ByVal user As String)
        Dim f As New CertificateData
        f.Show()
        f.TextBoxCompany.Text = "Tests" & Now.Ticks
        f.TextBoxCity.Text = "Sydney"
        f.TextBoxState.Text = "NSW"
        f.TextBoxPassword.Text = user & "key"
        f.OK_Button.PerformClick()
        WaitForKey()
    End Sub

    Public Sub WaitForKey()
        ' The key maker may finish after CertificateData looked: the next start finishes the job.
        For i As Integer = 1 To 40
            If RegistryOp.LoadFromreg(1) <> "new" Then Exit For
            Pause(500)
            MakeCert.SaveCert()
        Next
    End Sub

    Public Sub StartMain()
        CloseMain()
        Main.EmailsTable = New DataTable("Emails")
        Main.ContactsTable = New DataTable("Contacts")
        Main.SentTable = New DataTable("SentEmails")
        mainShown = True
        MainForm.Show()
        MainForm.Timer1.Stop()
    End Sub

    Public Sub CloseMain()
        If mainShown Then
            MainForm.Timer1.Stop()
            MainForm.Close()
        End If
        mainShown = False
        SecureMessenger.My.MyProject.Forms.Main = Nothing
    End Sub

    ''' <summary>The mails in a test mailbox, as the POP3 server serves them; deleted on request.</summary>
    Public Function Mails(ByVal user As String, Optional ByVal deleteAll As Boolean = False) As List(Of String)
        Dim result As New List(Of String)
        Using client As New TcpClient("localhost", 110), reader As New StreamReader(client.GetStream()), writer As New StreamWriter(client.GetStream())
            writer.AutoFlush = True
            reader.ReadLine()
            writer.Write("USER " & Address(user) & vbCrLf) : reader.ReadLine()
            writer.Write("PASS " & user & "pw" & vbCrLf) : reader.ReadLine()
            writer.Write("STAT" & vbCrLf)
            Dim count As Integer = CInt(reader.ReadLine().Split(" "c)(1))
            For i As Integer = 1 To count
                writer.Write("RETR " & i & vbCrLf) : reader.ReadLine()
                Dim text As New System.Text.StringBuilder
                Dim line As String = reader.ReadLine()
                While line <> "."
                    text.AppendLine(line)
                    line = reader.ReadLine()
                End While
                result.Add(text.ToString())
                If deleteAll Then writer.Write("DELE " & i & vbCrLf) : reader.ReadLine()
            Next
            writer.Write("QUIT" & vbCrLf) : reader.ReadLine()
        End Using
        Return result
    End Function

    ''' <summary>Waits until the mailbox holds at least count mails (delivery takes a moment).</summary>
    Public Function WaitForMail(ByVal user As String, ByVal count As Integer) As List(Of String)
        Dim found As List(Of String) = Nothing
        For i As Integer = 1 To 240
            found = Mails(user)
            If found.Count >= count Then Exit For
            Pause(250)
        Next
        Return found
    End Function

    ''' <summary>Empties a test mailbox once the SMTP server has delivered all it holds.</summary>
    Public Sub EmptyMailbox(ByVal user As String)
        ' A mail an earlier step sent and nobody waited for (a delivery confirmation, say) would
        ' otherwise land after this, and be counted as the mail a later step waits for.
        For i As Integer = 1 To 240
            Dim queue As Diagnostics.Process = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("postqueue", "-j") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim queued As String = queue.StandardOutput.ReadToEnd()
            queue.WaitForExit()
            If queued.Trim() = "" Then Exit For
            Pause(250)
        Next
        Mails(user, True)
    End Sub

    ''' <summary>Makes the grid row whose first cell holds the text the current row.</summary>
    Public Function SelectRow(ByVal grid As DataGridView, ByVal text As String) As DataGridViewRow
        For Each row As DataGridViewRow In grid.Rows
            If CStr(row.Cells(0).Value) = text Then
                grid.CurrentCell = row.Cells(0)
                row.Selected = True
                Return row
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>A double-click on a cell's content, as the grid reports it.</summary>
    Public Sub DoubleClick(ByVal grid As DataGridView, ByVal row As DataGridViewRow)
        grid.GetType().GetMethod("OnCellContentDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
            .Invoke(grid, {New DataGridViewCellEventArgs(0, row.Index)})
    End Sub

    ''' <summary>
    ''' Two new users swap keys as the program does it: the first adds the second as a contact,
    ''' the second's Send/Receive accepts the key and answers with its own, the first takes it.
    ''' </summary>
    Public Sub Pair(ByVal first As String, ByVal second As String, Optional ByVal seen As Action(Of Exchange) = Nothing)
        Become(second, fresh:=True, start:=False)
        Become(first, fresh:=True)
        EmptyMailbox(first)
        EmptyMailbox(second)
        Answer(Of newcontact)(Sub(f)
                                  f.Address.Text = Address(second)
                                  f.OK_Button.PerformClick()
                              End Sub)
        MainForm.ButtonAdd.PerformClick()
        WaitForMail(second, 1)
        Become(second)
        Answer(Of Exchange)(Sub(f)
                                If seen IsNot Nothing Then seen(f)
                                f.OK_Button.PerformClick()
                            End Sub)
        MainForm.ButtonSR.PerformClick()
        WaitForMail(first, 1)
        Become(first)
        MainForm.ButtonSR.PerformClick()
    End Sub
End Module
