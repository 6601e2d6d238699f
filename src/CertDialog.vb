''' <summary>
''' A dialog with a Label1 message and REMOVE and Cancel buttons; the key tests click these buttons.
''' </summary>
Public Class CertDialog
End Class
