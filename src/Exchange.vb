''' <summary>
''' A public key received by e-mail: OK accepts it, Cancel refuses it.
''' </summary>
Public Class Exchange
    Inherits KeyInfoForm

    Public Sub New()
        Label1.Text = "You have received a public key from"
        Text = "Key Exchange"
    End Sub
End Class
