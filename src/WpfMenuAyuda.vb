''' <summary>
''' Acciones del menú Ayuda. Cada ventana de ayuda se abre como diálogo de la ventana que crea
''' este objeto, centrada en ella.
''' </summary>
Public Class WpfMenuAyuda
    Implements IDisposable

    Private Const URL_WIKIPEDIA_PAGINA_INICIO As String = "https://es.wikipedia.org/"

    Private campoVentanaPropietaria As Window
    Private campoDisposedValue As Boolean

    Public Sub New(paramVentanaPropietaria As Window)
        Me.campoVentanaPropietaria = paramVentanaPropietaria
    End Sub

    Public Sub AccionMenuAyudaContenidos()
        MostrarDialogo(New WindowAyudaContenidos)
    End Sub

    Public Sub AccionMenuAyudaLicencia()
        MostrarDialogo(New WindowAyudaLicencia)
    End Sub

    Public Sub AccionMenuAyudaSoporteTecnico()
        MostrarDialogo(New WindowAyudaSoporteTecnico)
    End Sub

    Public Sub AccionMenuAyudaAcercaDe()
        MostrarDialogo(New WindowAyudaAcercaDe)
    End Sub

    Public Sub AccionMenuAyudaInformarError()
        Util.Lanzar.WpfLanLanzarCorreoInformarDeUnBug.InformarDeUnBug()
    End Sub

    ''' <summary>
    ''' Abre la página de inicio de la Wikipedia en español; sin red muestra el motivo.
    ''' </summary>
    Public Sub AccionMenuAyudaWikypedia()
        Dim resultado = Util.Lanzar.WpfLanzarLink.TryDobleClick(URL_WIKIPEDIA_PAGINA_INICIO)
        If Not resultado.IsValid Then
            MessageBox.Show(CStr(resultado.ErrorContent), "Wikipedia", MessageBoxButton.OK, MessageBoxImage.Warning)
        End If
    End Sub

    ''' <summary>
    ''' Como WindowAyudaAcercaDe.HiperlinkDescripcionAmpliada_Click: Owner y CenterOwner, y se
    ''' cierra al volver.
    ''' </summary>
    Private Sub MostrarDialogo(paramVentana As Window)
        paramVentana.Owner = Me.campoVentanaPropietaria
        paramVentana.WindowStartupLocation = WindowStartupLocation.CenterOwner
        paramVentana.ShowDialog()
        paramVentana.Close()
    End Sub

#Region "IDisposable"

    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
        If Not Me.campoDisposedValue Then
            Me.campoDisposedValue = True
            Me.campoVentanaPropietaria = Nothing
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
