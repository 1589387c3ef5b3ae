''' <summary>
''' Declares an empty application class that adds no members or startup logic of its own.
''' </summary>
Public Class Application

End Class
