' Test window whose button builds a ColecccionDeFotos, assigns it a fixed folder path and then
' writes "Fin " to the text box. The close command closes the window.
Imports System.Windows
Imports System.Windows.Input
Imports RenameImagenes2017.LayerModelo

Public Class WpfWindowParaPruebasUpdateColeccionModelo
    ''' <summary>
    ''' Botón de Cerrado del formulario
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub CloseCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.Close()
    End Sub
    Private Sub CloseCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
    End Sub

    Private Sub buttonPrueba_Click(sender As Object, e As RoutedEventArgs)
        Dim ObjColeccionEntrada As New ColecccionDeFotos
        ' The collection is local and discarded when the handler returns, so only the side effects
        ' of setting Ruta are exercised.
        ObjColeccionEntrada.Ruta = "F:\FotosBorrables\"
        Me.textBoxPrueba.Text = "Fin "
    End Sub
End Class
