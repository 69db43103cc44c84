''' <summary>
''' An empty class with no fields, properties or methods of its own.
''' </summary>
Public Class PhotoMd5
End Class
