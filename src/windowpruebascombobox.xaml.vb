' Test window for the combo box CombDatosNombreRename. The close command does not close the
' window; it writes a fixed text into the combo. The test button copies the combo's text into
' textBoxPrueba, and a selection change also echoes that text under a different tag.
Imports System.Windows
Imports System.Windows.Input
Imports RenameImagenes2017.LayerModelo

Public Class WindowPruebasComboBox
    ''' <summary>
    ''' Botón de Cerrado del formulario
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub CloseCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' Only runs SetValorCombo, so the window stays open.
        SetValorCombo()
    End Sub
    Private Sub CloseCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
    End Sub

    ''' <summary>
    ''' Comando del botón de prueba
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub BotonPruebaCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        AccionComandoPrueba()
    End Sub

    Private Sub BotonPruebaCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
    End Sub

    Private Sub AccionComandoPrueba()
        GetValorCombo()
    End Sub

    Private Sub GetValorCombo()

        Me.textBoxPrueba.Text = " [GetValorCombo] " & Me.CombDatosNombreRename.Text
    End Sub
    Private Sub SetValorCombo()

        Me.CombDatosNombreRename.Text = "pololo"
    End Sub

    Private Sub UC_ComboDatosNombreRename_SelectionChanged(sender As Object, e As RoutedEventArgs)
        ' Guards against the combo field still being Nothing, which can happen when the event
        ' fires while the XAML is loading.
        If Me.CombDatosNombreRename Is Nothing Then
            Exit Sub
        End If
        ' The tag differs from GetValorCombo's, so the output shows which path updated the text
        ' box.
        Me.textBoxPrueba.Text = " [ValueChanged] " & Me.CombDatosNombreRename.Text
    End Sub
End Class
