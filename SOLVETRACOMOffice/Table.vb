''' <summary>
''' An empty class that declares no members, fields or methods of its own.
''' </summary>
Public Class Table
    
End Class
