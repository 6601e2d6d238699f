''' <summary>
''' Declares the ATTENTION class, which has no members of its own.
''' </summary>
Public Class ATTENTION
End Class
