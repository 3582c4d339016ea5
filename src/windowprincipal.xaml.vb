' Main window of a photo-renaming tool: it loads a folder's images into a ColecccionDeFotos bound
' to MyListBoxFotos, lets the user select, sort and resize thumbnails, and opens a viewer or a
' rename dialog. It also launches helper tools and help actions. The collection field is the
' shared state: handlers either reload it through Ruta, or rebind the list box's ItemsSource to it
' or to a sorted sequence built by FabricaOrdenacionesColeccion. Routed command pairs supply the
' actions, and their CanExecute handlers enable them based on whether the list has items or a
' selection. Window placement is read from user settings on Initialized and written back on
' Closing, and a wait window is shown around slow operations by OpenVentanaEspera and later closed
' by CloseVentanaEspera.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows.Controls
Imports System.Data.SqlClient
Imports RenameImagenes2017.LayerModelo
Imports System.IO

Public Class WindowPrincipal

    ''' <summary>
    ''' Single photo collection used by this window; it is created once in the constructor and, in
    ''' this window, only reloaded through its Ruta property, so the list box, the rename dialog and
    ''' every sort work on this same instance.
    ''' </summary>
    Private campoColeccionFotos As ColecccionDeFotos
    ''' <summary>
    ''' Current wait window, or Nothing when none is open; OpenVentanaEspera reuses it while it is
    ''' still open and CloseVentanaEspera resets it to Nothing.
    ''' </summary>
    Private _objWinEspera As WindowAyudaEsperaUnMomento = Nothing

#Region "Clases privadas locales"

    'dentro de la carpeta %homepath%\AppData\Local\App_settings\APPNAME.vshost.exe_Url_XXXXXXXXXX\VERSION\user.config
    Private Class LocalVentanaSettings
        Inherits MyUserSettings

        Public Sub New()
            MyBase.New
        End Sub

    End Class

#End Region

    ''' <summary>
    ''' Order matters: InitializeComponent must run first so MyListBoxFotos and the other named
    ''' controls exist, then the collection is bound, then the default thumbnail size of 168 and the
    ''' ascending sort order are set, since ZTamañoPixelsMiniatura stays 0 until that call.
    ''' </summary>
    Public Sub New()

        ' Llamada necesaria para inicializar el Diseñador
        InitializeComponent()

        Me.campoColeccionFotos = New ColecccionDeFotos

        ' Binding straight to the collection means the list starts in the collection's own order
        ' until a sort replaces ItemsSource.
        Me.MyListBoxFotos.ItemsSource = Me.campoColeccionFotos

        InitializeComponentMenuMiniaturas()
        InitializeComponentMenuOrdenarPorAscendente()
    End Sub

    ''' <summary>
    ''' Runs during initialization, before the window is first shown, so the saved position, size,
    ''' Topmost and state are in place at first display.
    ''' </summary>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        Me.InicializacionCamposFormulario()
        Me.LeerDatosVentanaDeSettings()
    End Sub

    ''' <summary>
    ''' Saving happens here, so every way of closing the window stores its placement, including
    ''' CloseCommandBinding_Executed, which just calls Close.
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Me.GuardarDatosVentanaEnSettings()
    End Sub

    Private Sub InicializacionCamposFormulario()
    End Sub

#Region "grabar leer settings"

    ''' <summary>
    ''' Writes the window placement into a new LocalVentanaSettings and saves it;
    ''' LeerDatosVentanaDeSettings reads the same fields back on the next start.
    ''' </summary>
    Friend Sub GuardarDatosVentanaEnSettings()
        Try
            Dim appVentanaSettings As New LocalVentanaSettings

            ' When maximized or minimized, Left and Top come from RestoreBounds so the
            ' normal-state position is stored rather than the maximized one; width and height are
            ' left unassigned in this branch.
            If (Me.WindowState <> WindowState.Normal) Then
                appVentanaSettings.WindowLeft = Me.RestoreBounds.Left
                appVentanaSettings.WindowTop = Me.RestoreBounds.Top
            Else
                appVentanaSettings.WindowLeft = Me.Left
                appVentanaSettings.WindowTop = Me.Top
                appVentanaSettings.WindowWidth = Me.Width
                appVentanaSettings.WindowHeight = Me.Height
            End If

            appVentanaSettings.WindowTopMost = Me.Topmost
            ' A minimized window is saved as Normal, so the next launch does not start minimized.
            appVentanaSettings.WindowState = If(Me.WindowState = WindowState.Minimized, WindowState.Normal, Me.WindowState)

            ' Nothing assigned above is persisted until Save runs.
            appVentanaSettings.Save()
        Catch ex As Exception
            ' Rethrows the original exception unchanged, so a settings failure propagates out of
            ' the Closing handler.
            Throw
        End Try
    End Sub

    Friend Sub LeerDatosVentanaDeSettings()
        Try
            Dim appVentanaSettings As New LocalVentanaSettings

            ' Position and size are applied only when the saved left edge converts to a positive
            ' integer; for example a saved Left of 0 or -1200 skips both and keeps the XAML
            ' layout, while Topmost and WindowState below are applied in every case.
            If Convert.ToInt32(appVentanaSettings.WindowLeft) > 0 Then
                ' With CenterOwner startup the stored Left and Top are not applied, so only the
                ' size is restored.
                If Me.WindowStartupLocation <> Windows.WindowStartupLocation.CenterOwner Then
                    Me.Left = appVentanaSettings.WindowLeft
                    Me.Top = appVentanaSettings.WindowTop
                End If
                Me.Width = appVentanaSettings.WindowWidth
                Me.Height = appVentanaSettings.WindowHeight
            End If
            Me.Topmost = appVentanaSettings.WindowTopMost
            ' Set after the bounds above, so those bounds are already in place before any switch
            ' to Maximized.
            Me.WindowState = appVentanaSettings.WindowState

        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Creates a new wait window when there is none or the previous one has closed, because a WPF
    ''' window cannot be shown again after it has been closed.
    ''' </summary>
    Private Sub OpenVentanaEspera()
        If Me._objWinEspera Is Nothing OrElse Me._objWinEspera.ZIsClosed Then
            Me._objWinEspera = New WindowAyudaEsperaUnMomento
            ' Owning it by this window keeps it above this window, and CenterOwner then centers it
            ' over this window.
            Me._objWinEspera.Owner = Me
            Me._objWinEspera.WindowStartupLocation = System.Windows.WindowStartupLocation.CenterOwner
        End If
        ' Show is not modal, so control returns at once and the caller carries on with its work
        ' while the wait window is displayed.
        Me._objWinEspera.Show()
    End Sub

    ''' <summary>
    ''' Closes the wait window, optionally after keeping it up for the given number of milliseconds;
    ''' with the default 0 it closes at once, and with 1000.0 the loop below runs until one second
    ''' after the call.
    ''' </summary>
    Private Sub CloseVentanaEspera(Optional miliSegundosEspera As Double = 0.0)
        If Me._objWinEspera IsNot Nothing Then
            If miliSegundosEspera > 0.0 Then
                Dim dtHoraFin As DateTime = DateTime.Now.AddMilliseconds(miliSegundosEspera)
                ' Spins on DateTime.Now on the calling thread without yielding until the deadline
                ' passes.
                Do While DateTime.Now < dtHoraFin
                Loop
            End If

            ' ZIsClosed avoids closing a window that is already closed; the field is then cleared
            ' so the next OpenVentanaEspera builds a new window.
            If Not Me._objWinEspera.ZIsClosed Then Me._objWinEspera.Close()
            Me._objWinEspera = Nothing
        End If
    End Sub

#Region "MyListBox"

    ''' <summary>
    ''' Mirrors the list box selection into each StringImagen's IsSelected flag, so code such as
    ''' InvertirSeleccionCmd_Executed can read the selection from the items themselves.
    ''' </summary>
    Private Sub MyListBox_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Dim listBoxEmisor As ListBox = CType(sender, ListBox)
        If listBoxEmisor IsNot Nothing Then
            ' deseleccionamos todo
            For Each objStringImagen As StringImagen In Me.campoColeccionFotos
                objStringImagen.IsSelected = False
            Next
            ' seleccionamos los elmentos de MyListboxFotos.SelectedItem
            For Each oStringImagen As StringImagen In Me.MyListBoxFotos.SelectedItems
                ' IndexOf finds the item in the collection by equality; an item not found returns
                ' -1 and is skipped instead of throwing.
                Dim iIndex As Integer = Me.campoColeccionFotos.IndexOf(oStringImagen)
                If iIndex > -1 Then
                    Me.campoColeccionFotos.Item(iIndex).IsSelected = True
                End If
            Next
            ' fijamos el número de imágenes seleccionadas
            Me.textBoxNumeroImagenesSeleccionadas.Text = String.Format("{0,4}", Me.MyListBoxFotos.SelectedItems.Count)
        End If
    End Sub

    ''' <summary>
    ''' Mostrar la imagen en una ventana nueva
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub image_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        ' CType throws if the sender is not a ListBox, so this handler expects a ListBox sender;
        ' the Nothing check covers only a null sender.
        Dim listBoxEmisor As ListBox = CType(sender, ListBox)
        If listBoxEmisor IsNot Nothing Then
            ' Uses SelectedValue, not the element under the mouse; with nothing selected no viewer
            ' opens.
            Dim objStringFoto As StringImagen = CType(listBoxEmisor.SelectedValue, StringImagen)
            If objStringFoto IsNot Nothing Then
                Dim windowVisorImagen As New WindowVisorImagenDialog
                ' ShowDialog returns only after the viewer is dismissed, and Close follows.
                windowVisorImagen.ShowDialog(objStringFoto)
                windowVisorImagen.Close()
            End If
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Reloads the collection when the path control changes: ItemsSource is detached before Ruta is
    ''' assigned and reattached after, so the list box rebuilds from the reloaded collection instead
    ''' of keeping a sequence from an earlier sort.
    ''' </summary>
    Private Sub UC_NombreFichero_ValueChanged(sender As Object, e As RoutedEventArgs)
        OpenVentanaEspera()
        Me.MyListBoxFotos.ItemsSource = Nothing
        Me.campoColeccionFotos.Ruta = Me.UC_NombreFichero.Text
        Me.MyListBoxFotos.ItemsSource = Me.campoColeccionFotos
        ' Totals come from the reloaded collection, and the selected count is reset to 0 because
        ' reassigning ItemsSource leaves the list with no selection.
        Me.textBoxNumeroImagenesTotales.Text = String.Format("{0,4}", Me.campoColeccionFotos.Count)
        Me.textBoxNumeroImagenesSeleccionadas.Text = String.Format("{0,4}", 0)
        ' Holds the wait window 1000 ms past the end of loading before closing it.
        CloseVentanaEspera(1000.0)
    End Sub

#Region "Comandos"

    ''' <summary>
    ''' CanExecute generico
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CanExecuteGeneral() As Boolean
        ' Shared CanExecute rule: enabled only when the list box exists and shows at least one
        ' item; Items.Count reflects whatever ItemsSource is currently bound.
        Dim bPermitir As Boolean = True
        If Me.MyListBoxFotos Is Nothing OrElse Me.MyListBoxFotos.Items.Count = 0 Then
            bPermitir = False
        End If
        Return bPermitir
    End Function

    ''' <summary>
    ''' BorrarTodoCmd
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub NewCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' Clearing the path text is the whole action of the New command; its CanExecute below
        ' keeps it disabled while the text is already empty.
        Me.UC_NombreFichero.Text = String.Empty
    End Sub

    Private Sub NewCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' Nothing and an empty string both disable the command.
        If Me.UC_NombreFichero.Text Is Nothing OrElse Me.UC_NombreFichero.Text.Length = 0 Then
            e.CanExecute = False
        Else
            e.CanExecute = True
        End If
    End Sub

    ''' <summary>
    ''' Cerrar programa 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CloseCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.Close()
    End Sub

    Private Sub CloseCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
    End Sub

    ''' <summary>
    ''' Cortar (deshabilitado)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CutCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = False
    End Sub

    ''' <summary>
    ''' Copiar (deshabilitado)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CopyCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = False
    End Sub

    ''' <summary>
    ''' Pegar (deshabilitado)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub PasteCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = False
    End Sub

    ''' <summary>
    ''' Seleccionar todas las imágenes
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub SelectAllCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.MyListBoxFotos.SelectAll()
    End Sub

    Private Sub SelectAllCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' Same test as CanExecuteGeneral, so Select All is disabled on an empty list.
        If Me.MyListBoxFotos Is Nothing OrElse Me.MyListBoxFotos.Items.Count = 0 Then
            e.CanExecute = False
        Else
            e.CanExecute = True
        End If
    End Sub

    ''' <summary>
    ''' Invertir selección
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub InvertirSeleccionCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' Toggles each item by its IsSelected flag, which the selection handler keeps in step with
        ' SelectedItems; each Add or Remove changes only the current item, so flags of items not
        ' yet visited still hold their state from before the loop. Example: with A selected and B
        ' not, A is removed and B added, leaving only B selected.
        For Each objFoto As StringImagen In Me.MyListBoxFotos.Items
            If objFoto.IsSelected = False Then
                Me.MyListBoxFotos.SelectedItems.Add(objFoto)
            Else
                Me.MyListBoxFotos.SelectedItems.Remove(objFoto)
            End If
        Next
    End Sub

    Private Sub InvertirSeleccionCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = CanExecuteGeneral()
    End Sub

    ''' <summary>
    ''' Deseleccionar todo
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DeselccionarTodoCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' Clearing SelectedItems raises the list box's SelectionChanged event, so the per-item
        ' flags and the selected count are refreshed by the selection handler rather than here.
        Me.MyListBoxFotos.SelectedItems.Clear()
    End Sub

    Private Sub DeselccionarTodoCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = CanExecuteGeneral()
    End Sub

    ''' <summary>
    ''' Seleccionar solo imagenes Raw
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub SeleccionarSoloImagenesRawCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = False
    End Sub

    ''' <summary>
    ''' Seleccionar solo imágenes Jpg
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub SeleccionarSoloImagenesJpgCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = False
    End Sub

    ''' <summary>
    ''' Mostrar ventana siempre visible
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub VentanaSiempreVisibleCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' Topmost is copied from the menu item's IsChecked instead of toggled, so the window
        ' matches whatever the menu shows after the click.
        Me.Topmost = Me.MenuVentanaSiempreVisible.IsChecked
    End Sub

    Private Sub VentanaSiempreVisibleCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' ventana siempre visible siempre esta habilitada
        e.CanExecute = True
    End Sub

    ''' <summary>
    ''' Menu ventana miniaturas ocultar nombre archivo, por defecto es no
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ZOcultarNombreArchivo() As Boolean = False

    ''' <summary>
    ''' Ocultamos el nombre archivo
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MenuVentanaMiniatrurasOcultarNombreArchivoCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' Stores the menu item's check state, then rebinds ItemsSource so the items are
        ' regenerated with the new value; rebinding to the collection itself also drops any sorted
        ' order.
        Me.ZOcultarNombreArchivo = Me.MenuVentanaMiniatrurasOcultarNombreArchivo.IsChecked
        'reiniciamos
        Me.MyListBoxFotos.ItemsSource = Nothing
        Me.MyListBoxFotos.ItemsSource = Me.campoColeccionFotos
    End Sub

    Private Sub MenuVentanaMiniatrurasOcultarNombreArchivoCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
    End Sub

    Private Sub MenuVentanaMiniatrurasCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' Thumbnail menu commands follow the shared CanExecuteGeneral rule.
        e.CanExecute = CanExecuteGeneral()
    End Sub

#Region "Modificar Miniaturas. Estados  Settings"

    ''' <summary>
    ''' Tamaña en pixels de las miniaturas (ancho y alto), por defecto 168X168 pixels
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ZTamañoPixelsMiniatura() As Integer

    ''' <summary>
    ''' Encendido de los  botones de la derecha. Recupera Settings
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitializeComponentMenuMiniaturas()
        'SET Button tamaño 3 como defecto
        Me.RadioButtonMiniaturas_Checked(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Cuando se hace click en un RadioButton de Tamaño Miniaturas se dispara este evento.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub RadioButtonMiniaturas_Checked(sender As Object, e As RoutedEventArgs)
        'SET defecto tamaño miniatura
        Me.ZTamañoPixelsMiniatura = 168
        ' InitializeComponentMenuMiniaturas calls this with Nothing arguments, in which case only
        ' the 168 default above applies and the list box is not rebound.
        If sender IsNot Nothing AndAlso e IsNot Nothing Then
            Dim radioButtonEmisor As RadioButton = CType(sender, RadioButton)
            If radioButtonEmisor IsNot Nothing Then

                ' Maps the button name to a pixel size; a name not listed throws, so a new size
                ' button needs a Case here. Example: RadioButtonTamaño04 gives 250 pixels.
                Select Case radioButtonEmisor.Name
                    Case "RadioButtonTamaño01"
                        Me.ZTamañoPixelsMiniatura = 84
                    Case "RadioButtonTamaño02"
                        Me.ZTamañoPixelsMiniatura = 126
                    Case "RadioButtonTamaño03"
                        Me.ZTamañoPixelsMiniatura = 168
                    Case "RadioButtonTamaño04"
                        Me.ZTamañoPixelsMiniatura = 250
                    Case "RadioButtonTamaño05"
                        Me.ZTamañoPixelsMiniatura = 384
                    Case "RadioButtonTamaño06"
                        Me.ZTamañoPixelsMiniatura = 512
                    Case Else
                        Throw New ArgumentOutOfRangeException("Menú Radio Button Tamaño Pixels Miniatura no funciona bien")
                End Select

                'aplicar
                Me.MyListBoxFotos.ItemsSource = Nothing
                ' Reassigning after Nothing forces the items to be regenerated with the new size;
                ' the collection's own order replaces any sort applied before.
                Me.MyListBoxFotos.ItemsSource = Me.campoColeccionFotos
            End If
        End If
    End Sub

#End Region

#Region "Menu Ordenar por"

    ''' <summary>
    ''' Sort order
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ZSortOrder() As SortOrder = SortOrder.Ascending 'System.Data.SqlClient.SortOrder

    Private Sub InitializeComponentMenuOrdenarPorAscendente()
        Me.ZSortOrder = SortOrder.Ascending
    End Sub

    ''' <summary>
    ''' Sets the sort direction from the button name and re-sorts with the current ZOrdenarPor, so
    ''' changing direction keeps the chosen criterion.
    ''' </summary>
    Private Sub RadioButtonAscendente_Checked(sender As Object, e As RoutedEventArgs)

        ' Default used when there is no sender; the Select below overrides it.
        Me.ZSortOrder = SortOrder.Ascending

        If sender IsNot Nothing AndAlso e IsNot Nothing Then

            Dim radioButtonEmisor As RadioButton = CType(sender, RadioButton)
            If radioButtonEmisor IsNot Nothing Then

                Select Case radioButtonEmisor.Name
                    Case "RadioButtonMenuOrdenarPorAscendente"
                        Me.ZSortOrder = SortOrder.Ascending
                    Case "RadioButtonMenuOrdenarPorDescendente"
                        Me.ZSortOrder = SortOrder.Descending
                    Case Else
                        ' An unlisted button name throws rather than leaving the order unchanged.
                        Throw New ArgumentOutOfRangeException("Menú Radio Button ascendente / descendente no funciona bien")
                End Select

                'aplicar
                ' The list box now shows the sorted sequence rather than the collection.
                ' SelectionChanged still maps items back through IndexOf.
                Me.MyListBoxFotos.ItemsSource =
                    FabricaOrdenacionesColeccion.Ordenar(Me.campoColeccionFotos, Me.ZOrdenarPor, Me.ZSortOrder)

            End If
        End If

    End Sub

    ''' <summary>
    ''' Sort order by
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Property ZOrdenarPor() As OrdenarFotosPorE = OrdenarFotosPorE.NombreCompleto

    ''' <summary>
    ''' RadioButton Marcado de un grupo de OrdenarPor
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub RadioButtonOrdenacionPor_Checked(sender As Object, e As RoutedEventArgs)

        ' Starts from None; with a null sender or event args ZOrdenarPor stays None and nothing is
        ' re-sorted.
        Me.ZOrdenarPor = OrdenarFotosPorE.None
        If sender IsNot Nothing AndAlso e IsNot Nothing Then

            Dim radioButtonEmisor As RadioButton = CType(sender, RadioButton)
            If radioButtonEmisor IsNot Nothing Then

                ' Each radio button name maps to one OrdenarFotosPorE value and an unlisted name
                ' throws, so a new menu entry needs a Case here. Example:
                ' RadioButtonMenuOrdenarPorExifVelocidadObturador selects ExifTiempoExposicion.
                Select Case radioButtonEmisor.Name

                    Case "RadioButtonMenuOrdenarPorNombreArchivo"
                        Me.ZOrdenarPor = OrdenarFotosPorE.SoloElNombre

                    Case "RadioButtonMenuOrdenarPorExtension"
                        Me.ZOrdenarPor = OrdenarFotosPorE.Extension

                    Case "RadioButtonMenuOrdenarPorNombreArchivoMasExtension"
                        Me.ZOrdenarPor = OrdenarFotosPorE.NombreMasExtension

                    Case "RadioButtonMenuOrdenarPorNombreCompletoArchivo"
                        Me.ZOrdenarPor = OrdenarFotosPorE.NombreCompleto

                    Case "RadioButtonMenuOrdenarPorFechaArchivo"
                        Me.ZOrdenarPor = OrdenarFotosPorE.FechaCreacion

                    Case "RadioButtonMenuOrdenarPorExifFechaHoraToma"
                        Me.ZOrdenarPor = OrdenarFotosPorE.ExifFechaTomaImagen

                    Case "RadioButtonMenuOrdenarPorExifModeloDeCamara"
                        Me.ZOrdenarPor = OrdenarFotosPorE.ExifEquipoModelo

                    Case "RadioButtonMenuOrdenarPorExifFabricanteDeCamara"
                        Me.ZOrdenarPor = OrdenarFotosPorE.ExifEquipoFabricante

                    Case "RadioButtonMenuOrdenarPorExifFabricanteModeloDeCamara"
                        Me.ZOrdenarPor = OrdenarFotosPorE.ExifEquipoFabricanteMasModelo

                    Case "RadioButtonMenuOrdenarPorExifVelocidadISO"
                        Me.ZOrdenarPor = OrdenarFotosPorE.ExifVelocidadISO

                    Case "RadioButtonMenuOrdenarPorExifVelocidadObturador"
                        Me.ZOrdenarPor = OrdenarFotosPorE.ExifTiempoExposicion

                    Case "RadioButtonMenuOrdenarPorExifValorApertura"
                        Me.ZOrdenarPor = OrdenarFotosPorE.ExifValorAperturaDiafragmaFNumber

                    Case "RadioButtonMenuOrdenarPorExifDistanciaFocal"
                        Me.ZOrdenarPor = OrdenarFotosPorE.ExifDistanciaFocal

                    Case "RadioButtonMenuOrdenarPorExifWidth"
                        Me.ZOrdenarPor = OrdenarFotosPorE.ExifWidth

                    Case Else
                        Throw New ArgumentOutOfRangeException("Menú Radio Button Ordenar por no funciona bien")

                End Select

                'aplicar
                ' Re-sorts with the new criterion and the current ZSortOrder.
                Me.MyListBoxFotos.ItemsSource =
                    FabricaOrdenacionesColeccion.Ordenar(Me.campoColeccionFotos, Me.ZOrdenarPor, Me.ZSortOrder)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sorts by EXIF capture date ascending with fixed arguments and does not change ZOrdenarPor or
    ''' ZSortOrder, so a later direction or criterion change re-sorts by the menu's stored choice
    ''' instead.
    ''' </summary>
    Private Sub BotonOrdenarPorExifFechaTomaCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Me.MyListBoxFotos.ItemsSource = FabricaOrdenacionesColeccion.Ordenar(Me.campoColeccionFotos, _
                                                 OrdenarFotosPorE.ExifFechaTomaImagen, SortOrder.Ascending)
    End Sub

    Private Sub BotonOrdenarPorExifFechaTomaCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = CanExecuteGeneral()
    End Sub

#End Region

#Region "Ajustes Menu Girar Imágenes"

    Private Sub MenuAjusteRotarDerechaCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        ' Rotation needs exactly one selected image; zero or several selected disable it.
        If Me.MyListBoxFotos Is Nothing OrElse Me.MyListBoxFotos.Items.Count = 0 OrElse
           Me.MyListBoxFotos.SelectedItems.Count <> 1 Then
            e.CanExecute = False
        Else
            e.CanExecute = True
        End If
    End Sub

    Private Sub MenuAjusteRotarIzquierdaCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        If Me.MyListBoxFotos Is Nothing OrElse Me.MyListBoxFotos.Items.Count = 0 OrElse
           Me.MyListBoxFotos.SelectedItems.Count <> 1 Then
            e.CanExecute = False
        Else
            e.CanExecute = True
        End If
    End Sub

#End Region

#Region "Menu Herramientas"

    ''' <summary>
    ''' Tool commands delegate to Util.Menus.WpfMenuMisHerramientas; their CanExecute handlers
    ''' enable them unconditionally, except Opciones, which is always disabled.
    ''' </summary>
    Private Sub HerramientasCalculadoraCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Util.Menus.WpfMenuMisHerramientas.AccionMenuHerramientasCalculadora()
    End Sub

    Private Sub HerramientasCalculadoraCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
    End Sub

    Private Sub HerramientasNotepadCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Util.Menus.WpfMenuMisHerramientas.AccionMenuHerramientasBlokDeNotas()
    End Sub

    Private Sub HerramientasNotepadCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
    End Sub

    Private Sub HerramientasNavegadorCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Util.Menus.WpfMenuMisHerramientas.AccionMenuHerramientasNavegador()
    End Sub

    Private Sub HerramientasNavegadorCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
    End Sub

    Private Sub HerramientasOpcionesCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Util.Menus.WpfMenuMisHerramientas.AccionMenuHerramientasOpciones()
    End Sub

    Private Sub HerramientasOpcionesCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = False
    End Sub

#End Region

    ''' <summary>
    ''' Runs the rename dialog on the shared collection, then shows the wait window and re-sorts the
    ''' list box once the dialog has returned.
    ''' </summary>
    Private Sub HerramientasCambioDeNombresCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Dim dialogCambioNombre As New WindowRenameDialog
        ' The dialog's owner is this window's own Owner, not this window, and stays unset when
        ' this window has no owner.
        If Me.Owner IsNot Nothing Then
            dialogCambioNombre.Owner = Me.Owner
        End If
        ' The dialog receives this window's collection object, which the re-sort below reads after
        ' the dialog closes.
        dialogCambioNombre.SetColeccionFotos(Me.campoColeccionFotos)

        ' show dialog
        dialogCambioNombre.ShowDialog()

        ' Espera
        OpenVentanaEspera()

        'Refrescamos ya que ha sido modificando nombre
        dialogCambioNombre.Close()
        dialogCambioNombre = Nothing

        ' ordenamos
        ' After renaming, the view is always re-sorted by EXIF capture date ascending, whatever
        ' criterion is chosen in the menu.
        Me.MyListBoxFotos.ItemsSource =
            FabricaOrdenacionesColeccion.Ordenar(Me.campoColeccionFotos, OrdenarFotosPorE.ExifFechaTomaImagen, SortOrder.Ascending)

        'Fin espera
        CloseVentanaEspera()
    End Sub

    ''' <summary>
    ''' Renaming needs at least one selected image.
    ''' </summary>
    Private Sub HerramientasCambioDeNombresCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        If Me.MyListBoxFotos Is Nothing OrElse Me.MyListBoxFotos.Items.Count = 0 OrElse
           Me.MyListBoxFotos.SelectedItems.Count < 1 Then
            e.CanExecute = False
        Else
            e.CanExecute = True
        End If
    End Sub

#Region "Menú Ayuda"

    Private Sub MenuAyudaContenidosCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' A new WpfMenuAyuda is created per command with this window and disposed at the end of
        ' the Using block, even if the action throws.
        Using objMenuAyuda = New WpfMenuAyuda(Me)
            objMenuAyuda.AccionMenuAyudaContenidos()
        End Using
    End Sub

    Private Sub MenuAyudaWikipediaPaginaInicioCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Using objMenuAyuda = New WpfMenuAyuda(Me)
            objMenuAyuda.AccionMenuAyudaWikypedia()
        End Using
    End Sub

    Private Sub MenuAyudaLicenciaCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Using objMenuAyuda = New WpfMenuAyuda(Me)
            objMenuAyuda.AccionMenuAyudaLicencia()
        End Using
    End Sub

    Private Sub MenuAyudaSoporteTecnicoCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Using objMenuAyuda = New WpfMenuAyuda(Me)
            objMenuAyuda.AccionMenuAyudaSoporteTecnico()
        End Using
    End Sub

    Private Sub MenuAyudaInformacionSistemaWinInstaladoCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' Builds the path to msinfo32.exe inside the folder given by
        ' Environment.SpecialFolder.System and starts it as a separate process; any failure is
        ' rethrown unchanged.
        Dim fileInfo As New FileInfo(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.System), "msinfo32.exe"))
        Try
            System.Diagnostics.Process.Start(fileInfo.FullName)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Sub MenuAyudaInformacionSistemaDxDiagCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        ' Same pattern as the msinfo32 handler, for DxDiag.exe.
        Dim fileInfo As New FileInfo(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.System), "DxDiag.exe"))
        Try
            System.Diagnostics.Process.Start(fileInfo.FullName)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Sub MenuAyudaInformarErrorCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Using objMenuAyuda = New WpfMenuAyuda(Me)
            objMenuAyuda.AccionMenuAyudaInformarError()
        End Using
    End Sub

    Private Sub MenuAyudaProporcionarSugerenciaCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Using objMenuAyuda = New WpfMenuAyuda(Me)
            objMenuAyuda.AccionMenuAyudaInformarError()
        End Using
    End Sub

    Private Sub MenuAyudaAcercaDeCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Using objMenuAyuda = New WpfMenuAyuda(Me)
            objMenuAyuda.AccionMenuAyudaAcercaDe()
        End Using
    End Sub

#End Region

#End Region

End Class
