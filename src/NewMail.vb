''' <summary>
''' The compose window: a text note (CreateTxt) and files for the contact whose key is in
''' LabelKey. On SEND it leaves the files in astrFileNames, the mail in Main.Myemail and the two
''' keys in Main.Scert and Main.Rcert.
''' </summary>
Public Class NewMail
    ''' <summary>
    ''' This field is Shared, so code outside the dialog can read the chosen files after the dialog
    ''' closes. It is filled only when OK passes its check, and it holds the listed files plus
    ''' temp.txt when a note was written.
    ''' </summary>
    Public Shared astrFileNames() As String

    Private Sub CreateDocument_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateDocument.Click
        Dim dlg As New CreateTxt
        If dlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then Main.DocCreated = True
    End Sub

    Private Sub AddFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddFiles.Click
        If OpenFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then FilesList.Items.AddRange(OpenFileDialog1.FileNames)
    End Sub

    Private Sub RemoveFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveFile.Click
        If FilesList.SelectedIndex > -1 Then FilesList.Items.RemoveAt(FilesList.SelectedIndex)
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim files As New List(Of String)
        For Each item As String In FilesList.Items
            files.Add(item)
        Next
        ' The note is attached only when CreateTxt returned OK (DocCreated) and its file is still
        ' in the temp folder.
        If Main.DocCreated And My.Computer.FileSystem.FileExists(Main.Tempfolder & "temp.txt") Then files.Add(Main.Tempfolder & "temp.txt")
        ' DialogResult is left unset here, so the compose window stays open and the user can add a
        ' note or a file.
        If files.Count = 0 Then
            MsgBox("Please write a text note or attach a file")
            Exit Sub
        End If
        astrFileNames = files.ToArray()
        Main.Myemail._From = RegistryOp.LoadFromreg(3)
        Main.Myemail._To = ToAddress.Text
        Main.Myemail._Subject = MailSubject.Text
        Main.Myemail._AttachmentName = Main.TempZip
        Main.Myemail._Date = Format(Now, "d MMM yyyy HH:mm:ss")
        Main.Myemail._CC = ""
        Main.Myemail._Received = ""
        ' GetCertificate returns Nothing for an empty thumbprint. Scert is the user's own key from
        ' setting 1, and Rcert is the contact's key, whose thumbprint is held in LabelKey.
        Main.Scert = MakeCert.GetCertificate(RegistryOp.LoadFromreg(1))
        Main.Rcert = MakeCert.GetCertificate(LabelKey.Text)
        ' Setting DialogResult closes the modal window and reports OK to whatever showed it.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
End Class
