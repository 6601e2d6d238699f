''' <summary>
''' A key's details: Decryption says with it that a mail needs a key the user lacks, and
''' Main.ViewKey_Click shows a contact's key with it.
''' </summary>
Public Class NeedKey
    Inherits KeyInfoForm

    Public Sub New()
        Label1.Text = "This e-mail was encrypted with a key that is not on this computer:"
        Cancel_Button.Visible = False
        PictureBox1 = New System.Windows.Forms.PictureBox()
        PictureBox1.Location = New System.Drawing.Point(12, 200)
        PictureBox1.Size = New System.Drawing.Size(48, 48)
        Controls.Add(PictureBox1)
        Text = "Key"
    End Sub

    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
End Class
