' Shows a draggable window that closes on a right click or the close command and saves and
' restores its position, size, topmost flag and state through a private settings subclass.
' Initialization runs the empty field setup and then loads the settings, and closing saves them. A
' child window field is managed by two helpers: opening reuses the current instance unless it is
' Nothing or reports ZIsClosed, and closing drops the reference.
Imports System.ComponentModel

Public Class WindowAyudaSoporteTecnico

    ''' <summary>
    ''' Holds the child window between calls to OpenVentanaEspera and CloseVentanaEspera.
    ''' </summary>
    Private _objWinEspera As WindowAyudaEsperaUnMomento = Nothing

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

    Private Sub OpenVentanaEspera()
        ' A fresh child is created, owned by this window and set to center on it only when the
        ' field is Nothing or ZIsClosed is True, and Show is called in either case.
        If _objWinEspera Is Nothing OrElse _objWinEspera.ZIsClosed Then
            _objWinEspera = New WindowAyudaEsperaUnMomento
            _objWinEspera.Owner = Me
            _objWinEspera.WindowStartupLocation = System.Windows.WindowStartupLocation.CenterOwner
        End If
        _objWinEspera.Show()
    End Sub

    Private Sub CloseVentanaEspera()
        If Not _objWinEspera Is Nothing Then
            If Not _objWinEspera.ZIsClosed Then
                _objWinEspera.Close()
            End If
            ' The field is cleared even when the child was not closed here, so the next open
            ' always starts a new instance.
            _objWinEspera = Nothing
        End If
    End Sub

    Private Sub Window_MouseDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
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

    ''' <summary>
    ''' This method is empty, so initialization only loads the saved settings.
    ''' </summary>
    Private Sub InicializacionCamposFormulario()

    End Sub

    Friend Sub GuardarDatosVentanaEnSettings()
        Try
            Dim objVentanaSettings = New LocalVentanaSettings()
            ' Outside the normal state only the restore position from RestoreBounds is written,
            ' and the size is not written at all.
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
            If CInt(objVentanaSettings.WindowLeft) > 0 Then
                ' When the window centers on its owner, the saved position is ignored but the
                ' saved size still applies.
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
