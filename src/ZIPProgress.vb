''' <summary>
''' Declares the ZIPProgress class, which has no members of its own.
''' </summary>
Public Class ZIPProgress
End Class
