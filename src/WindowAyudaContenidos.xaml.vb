Imports System.ComponentModel

Public Class WindowAyudaContenidos

#Region "Declaracion de variables, objetos y controles de esta clase o ventana"
    ''' <summary>
    ''' Objeto WindowAyudaEsperaUnMomento
    ''' </summary>
    Private _objWinEspera As WindowAyudaEsperaUnMomento = Nothing

#End Region

#Region "Funciones asociadas a los componentes de la ventana (menu o botones)"
    Private Sub CloseCommandBinding_Executed(ByVal sender As Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        AccionCerrarVentana()
    End Sub
    Private Sub CloseCommandBinding_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
    End Sub

#End Region

#Region "Funciones privadas de esta clase o ventana"

    ''' <summary>
    ''' Cerrar ventana
    ''' </summary>
    Private Sub AccionCerrarVentana()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Abrir ventana de espera
    ''' </summary>
    Private Sub OpenVentanaEspera()
        ' A closed window cannot be shown again, so a new instance replaces it.
        If ((_objWinEspera Is Nothing) OrElse _objWinEspera.ZIsClosed) Then
            _objWinEspera = New WindowAyudaEsperaUnMomento
            _objWinEspera.Owner = Me
            _objWinEspera.WindowStartupLocation = WindowStartupLocation.CenterOwner
        End If
        _objWinEspera.Show()
    End Sub
    ''' <summary>
    ''' Cerrar ventana de espera
    ''' </summary>
    Private Sub CloseVentanaEspera()
        If Not (_objWinEspera Is Nothing) Then
            If Not (_objWinEspera.ZIsClosed) Then
                _objWinEspera.Close()
            End If
            _objWinEspera = Nothing
        End If
    End Sub
#End Region

#Region "Funciones http"

#End Region

#Region "Funciones"
    ''' <summary>
    ''' With WindowStyle None there is no title bar, so a left press anywhere drags the window.
    ''' DragMove needs the left button down, hence the check.
    ''' </summary>
    Private Sub Window_MouseDown(sender As Object, e As MouseButtonEventArgs)
        If e.ChangedButton = MouseButton.Left Then
            Me.DragMove()
        End If
    End Sub
    Private Sub Window_MouseRightButtonDown(sender As Object, e As MouseButtonEventArgs)
        AccionCerrarVentana()
    End Sub
#End Region

#Region "Metodos derivados del Designer"
#End Region

#Region "Eventos de la ventana principal"

    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        InicializacionCamposFormulario()
        LeerDatosVentanaDeSettings()
    End Sub
    ''' <summary>
    ''' Evento producido cuando se cierra la ventana principal o se hace la llamada al metodo Close()
    ''' </summary>
    Private Sub MainWindow_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing
        ' Runs on every close path: the Cerrar button, Esc, right click and Close().
        GuardarDatosVentanaEnSettings()
    End Sub

    ''' <summary>
    ''' Inicializacion de los campos del formulario. Metodo ejecutado nada más hacer la carga del formulario 
    ''' </summary>
    Private Sub InicializacionCamposFormulario()
        ' The text is read once, when the window initialises, and is not refreshed while it stays
        ' open.
        textBoxContenidos.Text = GenerarTextoContenidos
    End Sub

#End Region

#Region "Leer y grabar las settings propias de esta ventana, indicando la ubicacion"

    ''' <summary>
    ''' Guardar los datos de configuracion de esta ventana
    ''' </summary>
    Friend Sub GuardarDatosVentanaEnSettings()
        Try
            Dim _objSettings As New LocalVentanaSettings

            ' When not Normal, Left and Top do not hold the normal-window position, so
            ' RestoreBounds is saved; the stored width and height stay unchanged.
            If Me.WindowState <> Windows.WindowState.Normal Then
                _objSettings.WindowLeft = Me.RestoreBounds.Left
                _objSettings.WindowTop = Me.RestoreBounds.Top
            Else
                _objSettings.WindowLeft = Me.Left
                _objSettings.WindowTop = Me.Top
                _objSettings.WindowWidth = Me.Width
                _objSettings.WindowHeight = Me.Height
            End If
            _objSettings.WindowTopMost = Me.Topmost
            _objSettings.WindowState = Me.WindowState
            ' Saved in every window state, unlike the size.
            _objSettings.WindowFontSize = sliderFontSize.Value

            _objSettings.Save()
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Leer los datos de configuracion de esta ventana
    ''' </summary>
    Friend Sub LeerDatosVentanaDeSettings()
        Try
            Dim _objSettings As New LocalVentanaSettings

            ' A Left of zero or less counts as no saved data: position and size stay at the XAML
            ' 700x500, while state and font size are still read below.
            If Not System.Convert.ToInt32(_objSettings.WindowLeft) <= 0 Then
                ' Solo si el usuario tiene seleccionado en el propio usuario Windows StartupLocation distinto de CenterOwner
                ' el objetivo es que tenga prioridad y esta ventana se centre con respecto a la ventana principal
                If Me.WindowStartupLocation <> System.Windows.WindowStartupLocation.CenterOwner Then
                    Me.Left = _objSettings.WindowLeft
                    Me.Top = _objSettings.WindowTop
                End If
                Me.Width = _objSettings.WindowWidth
                Me.Height = _objSettings.WindowHeight
            End If
            Me.Topmost = _objSettings.WindowTopMost
            ' Set after the bounds, so a restored Maximized window returns to them when made
            ' Normal.
            Me.WindowState = _objSettings.WindowState
            ' The slider clamps the value to its 8..32 range, so a stored 40 shows as 32.
            sliderFontSize.Value = _objSettings.WindowFontSize
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Clase de las settings locales de esta clase
    ''' </summary>
    Private Class LocalVentanaSettings
        Inherits MyUserSettings
    End Class

#End Region

#Region "Funciones para obtener los datos"

    ''' <summary>
    ''' Generar el texto de la pestaña de descripcion general
    ''' </summary>
    Protected Friend ReadOnly Property GenerarTextoContenidos As String
        Get
            Return TextoDescripcionAplicacion.GetDescripcion()
        End Get
    End Property

#End Region


End Class
