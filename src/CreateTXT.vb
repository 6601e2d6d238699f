''' <summary>
''' Modal text editor for the temporary text document: on load it shows the existing temp.txt when
''' Main.DocCreated is set, OK overwrites that file with the box's text and returns OK, and Cancel
''' returns Cancel without writing anything.
''' </summary>
Public Class CreateTxt
    ''' <summary>
    ''' The path is joined without a separator, so Main.Tempfolder needs a trailing one for temp.txt
    ''' to land inside that folder.
    ''' </summary>
    Dim tempdoc As String = Main.Tempfolder & "temp.txt"
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        My.Computer.FileSystem.WriteAllText(tempdoc, TextBox1.Text, False)
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' when user clicks cancel button
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub CreateTxt_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Main.DocCreated = True Then
            TextBox1.Text = My.Computer.FileSystem.ReadAllText(tempdoc)
        End If
    End Sub
End Class
