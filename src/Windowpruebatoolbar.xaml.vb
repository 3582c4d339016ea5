''' <summary>
''' Declares an empty class with no fields, methods or event handlers of its own.
''' </summary>
Public Class WindowPruebaToolBar

End Class
