Public Class ZIPProress
End Class
