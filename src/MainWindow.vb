''' <summary>
''' Ventana de pruebas que nada abre; aporta el comando Cerrar que enlazan las ventanas de pruebas.
''' </summary>
Public Class MainWindow
    Inherits Window

    Public Shared ReadOnly CerrarCommand As New RoutedUICommand("Cerrar", "CerrarCommand", GetType(MainWindow))
End Class
