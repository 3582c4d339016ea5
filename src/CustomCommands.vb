''' <summary>
''' Comandos propios de las ventanas.
''' </summary>
Public NotInheritable Class CustomCommands
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Aceptar y guardar los nombres nuevos: botón Aceptar y menú Archivo de WindowRenameDialog.
    ''' </summary>
    Public Shared ReadOnly SaveAsWithExifCmd As New RoutedUICommand("Aceptar y guardar nombres", "SaveAsWithExifCmd", GetType(CustomCommands))
End Class
