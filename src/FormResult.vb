''' <summary>
''' Declares the FormResult class, which adds no members in this file.
''' </summary>
Public Class FormResult

End Class
