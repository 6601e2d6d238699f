''' <summary>
''' A dialog whose Address box and OK button add a contact; the mail tests fill and click these.
''' </summary>
Public Class newcontact
End Class
