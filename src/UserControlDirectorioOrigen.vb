''' <summary>
''' Solo aporta el comando que enlaza la ventana de pruebas windowpruebascombobox.
''' </summary>
Public NotInheritable Class UserControlDirectorioOrigen
    Private Sub New()
    End Sub

    Public Shared ReadOnly ConfirmarOrdenacionNaturalCommand As New RoutedUICommand("Confirmar ordenación natural", "ConfirmarOrdenacionNaturalCommand", GetType(UserControlDirectorioOrigen))
End Class
