''' <summary>
''' An empty class body; this declaration adds no members or behaviour of its own.
''' </summary>
Public Class DialogFileSaved

End Class
