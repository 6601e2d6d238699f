''' <summary>
''' An encrypted mail from an address that is not a contact: OK sends my key and adds the
''' contact, Cancel drops the mail.
''' </summary>
Public Class WrongMes
    Inherits KeyInfoForm

    Public Sub New()
        Label1.Text = "An encrypted e-mail came from an address that is not in your contacts:"
        Subject = New System.Windows.Forms.Label()
        Subject.Location = New System.Drawing.Point(12, 198)
        Subject.Size = New System.Drawing.Size(440, 18)
        Controls.Add(Subject)
        OK_Button.Text = "Send key"
        Text = "Unknown sender"
    End Sub

    Friend WithEvents Subject As System.Windows.Forms.Label
End Class
