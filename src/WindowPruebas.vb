''' <summary>
''' Ventana de pruebas que nada abre; My.Windows la lista.
''' </summary>
Public Class WindowPruebas
    Inherits Window
End Class
