Imports System.ComponentModel

Public Class WindowAyudaAcercaDe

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
            ' Dropping the reference makes the next OpenVentanaEspera build a new window.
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
        Dim _wrapperLecturaAssemblyInfo As New Util.Ensamblado.WrapperLecturaFicheroAssemblyInfo
        textBoxName.Text = _wrapperLecturaAssemblyInfo.AssemblyTitle
        Using getVersionInfo As New GetVersionInfo("WindowAyudaAcercaDe")
            textBoxVersion.Text = getVersionInfo.GetVersionFechaCompilacion
        End Using
        textBoxCopyRight.Text = _wrapperLecturaAssemblyInfo.AssemblyCopyright
        textBoxDescripcion.Text = _wrapperLecturaAssemblyInfo.AssemblyDescription
    End Sub

#End Region

#Region "Leer y grabar las settings propias de esta ventana, indicando la ubicacion"

    ''' <summary>
    ''' Guardar los datos de configuracion de esta ventana
    ''' </summary>
    Friend Sub GuardarDatosVentanaEnSettings()
        Try
            Dim _objSettings As New LocalVentanaSettings

            ' In Maximized or Minimized state Left and Top do not hold the normal-window position,
            ' so RestoreBounds is stored instead; width and height keep their previously saved
            ' values.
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

            ' A saved Left of zero or less is taken as never saved, and then neither position nor
            ' size is applied; a window saved at Left -5, for example on a monitor left of the
            ' main one, reopens at its XAML size of 560x420.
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
            ' State is applied after the bounds, so a window restored as Maximized returns to
            ' those bounds when set back to Normal.
            Me.WindowState = _objSettings.WindowState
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

#Region "Popups (Hiperlinks) asociados a los controles de la ventana (menu o botones)"

    Private Sub HiperlinkDescripcionAmpliada_Click(sender As Object, e As RoutedEventArgs)
        Dim newWindow As New WindowAyudaContenidos()
        ' Owner must be set for CenterOwner to centre on this window.
        newWindow.Owner = Me
        newWindow.WindowStartupLocation = WindowStartupLocation.CenterOwner
        ' Blocks until the contents window is closed, which also saves that window's settings.
        newWindow.ShowDialog()
        newWindow.Close()
    End Sub
    Private Sub HiperlinkHacerSugerencia_Click(sender As Object, e As RoutedEventArgs)
        ' Both the suggestion link and the bug link are routed here.
        Util.Lanzar.WpfLanLanzarCorreoInformarDeUnBug.InformarDeUnBug()
    End Sub

#End Region

End Class
