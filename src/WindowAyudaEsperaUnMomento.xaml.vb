' Shows a small window that is dragged with the left mouse button, closes on a right click or the
' close command, and remembers where it was between runs. When it initializes, it runs the empty
' field setup and then applies the stored position, size, topmost flag and window state from its
' settings subclass. Closing writes those values back. The save and load methods are Friend, so an
' owner can also call them directly, and both pass any settings error on to the caller.
Imports System.ComponentModel

Public Class WindowAyudaEsperaUnMomento

    ''' <summary>
    ''' Private settings subclass with no members of its own, so this window reads and writes its
    ''' values through a type distinct from the other windows' subclasses.
    ''' </summary>
    Private Class LocalVentanaSettings
        Inherits MyUserSettings
    End Class

    Private Sub CloseCommandBinding_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        AccionCerrarVentana()
    End Sub

    Private Sub CloseCommandBinding_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
    End Sub

    Private Sub AccionCerrarVentana()
        Me.Close()
    End Sub

    Friend ReadOnly Property ZIsClosed As Boolean = False

    Private Sub Window_MouseDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        ' DragMove works only while the left button is held, so this check keeps other buttons
        ' from starting a drag.
        If e.ChangedButton = System.Windows.Input.MouseButton.Left Then
            Me.DragMove()
        End If
    End Sub

    Private Sub Window_MouseRightButtonDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        AccionCerrarVentana()
    End Sub


    Private Sub MainWindow_Initialized(sender As Object, e As System.EventArgs) Handles Me.Initialized
        InicializacionCamposFormulario()
        LeerDatosVentanaDeSettings()
    End Sub

    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        GuardarDatosVentanaEnSettings()
    End Sub

    Private Sub InicializacionCamposFormulario()
    End Sub

    Friend Sub GuardarDatosVentanaEnSettings()
        Try
            Dim objVentanaSettings = New LocalVentanaSettings()
            ' When the window is minimized or maximized, Left, Top, Width and Height describe that
            ' state, so the position comes from RestoreBounds instead; width and height are not
            ' written in this branch.
            If WindowState = WindowState.Normal Then

                objVentanaSettings.WindowLeft = Me.Left
                objVentanaSettings.WindowTop = Me.Top
                objVentanaSettings.WindowWidth = Me.Width
                objVentanaSettings.WindowHeight = Me.Height
            Else

                objVentanaSettings.WindowLeft = Me.RestoreBounds.Left
                objVentanaSettings.WindowTop = Me.RestoreBounds.Top

            End If

            objVentanaSettings.WindowTopMost = Me.Topmost
            objVentanaSettings.WindowState = Me.WindowState

            objVentanaSettings.Save()

        Catch ex As Exception
            'NO hay que hacer nada
            Throw
        End Try
    End Sub

    Friend Sub LeerDatosVentanaDeSettings()
        Try
            Dim objVentanaSettings = New LocalVentanaSettings()
            ' CInt rounds the stored left, so 0.4 becomes 0 and a saved -300 stays negative;
            ' either one skips restoring both position and size.
            If CInt(objVentanaSettings.WindowLeft) > 0 Then
                If Me.WindowStartupLocation <> System.Windows.WindowStartupLocation.CenterOwner Then
                    Me.Left = objVentanaSettings.WindowLeft
                    Me.Top = objVentanaSettings.WindowTop
                End If
                Me.Width = objVentanaSettings.WindowWidth
                Me.Height = objVentanaSettings.WindowHeight
            End If
            Me.Topmost = objVentanaSettings.WindowTopMost
            Me.WindowState = objVentanaSettings.WindowState
        Catch ex As Exception
            'No hay que hacer nada
            Throw
        End Try
    End Sub

End Class
