' Code-behind for a WPF rename dialog. It fills the extension and date-format combo boxes,
' restores window geometry and control values from a settings object when the window initializes,
' and writes them back when it closes. Order matters during initialization: the combos must hold
' their items before the saved texts are assigned to them. The accept command and its enabled
' state are delegated to a view-model that is fetched from the window's resources by key.
Imports System.ComponentModel
Imports System.Windows.Input
Imports RenameImagenes2017.LayerModeloVista

Public Class WindowRenameDialog

    '******************************************************************************'
    '                         CONSTANTES PARA EL FUNCIONAMIENTO DEL COMBOBOXS     '
    '******************************************************************************'

    Friend Const EXTENSION_NO_CAMBIAR As String = "Sin cambios"
    ''' <summary>
    ''' These display texts are the exact items placed in ComboBoxTratamientoExtension, so the saved
    ''' ComboBoxTratamientoExtension text only matches an item if these strings stay unchanged.
    ''' </summary>
    Friend Const EXTENSION_MAYUSCULAS As String = "Mayúsculas"
    Friend Const EXTENSION_MINUSCULAS As String = "Minúsculas"
    ''' <summary>
    ''' Besides being the items of ComboBoxFormatoFechaHoraToma, these strings are the Select Case
    ''' keys that choose which list of specific formats is loaded, so renaming one changes both
    ''' places at once.
    ''' </summary>
    Private Const FECHA_AÑO_MES_DIA As String = "Año Mes Día"
    Private Const FECHA_MES_DIA_AÑO As String = "Mes Día Año"
    Private Const FECHA_DIA_MES_AÑO As String = "Día Mes Año"

    ''' <summary>
    ''' Asks the view-model to load its list of modified names once the XAML has been loaded by
    ''' InitializeComponent.
    ''' </summary>
    Public Sub New()

        InitializeComponent()
        'Ahora que ya han cargado los datos podemos mostrarlos.
        AccesoALaVista.CargaElListBoxDeNombresModificados()

    End Sub

    ''' <summary>
    ''' Hands the photo collection to the view-model held as a window resource. A Nothing argument
    ''' is ignored, so any collection set earlier stays in place.
    ''' </summary>
    Public Sub SetColeccionFotos(ByRef paramColeccionFotos As LayerModelo.ColecccionDeFotos)
        If paramColeccionFotos IsNot Nothing Then
            DirectCast(FindResource("ModeloVistaRenameDialogResources"), RenameImagenes2017.LayerModeloVista.ModeloVistaRenameDialog).SetColeccionFotos(paramColeccionFotos)
        End If
    End Sub

#Region "GUARDAR LOS AJUSTES DE LA VENTANA AL CERRARLA"

    ''' <summary>
    ''' The combos are filled before the settings are read because restoring a combo's Text relies
    ''' on its items already existing. The modified-names list is loaded last, after the controls
    ''' hold their restored values.
    ''' </summary>
    Private Sub MainWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized

        CargaComboBoxTratamientoExtension()
        CargaComboBoxFormatoFechaHoraToma()
        'Los datos que fueron salvados la última vez que se usó la ventana
        LeerDatosVentanaDeSettings()
        'Ahora que ya han cargado los datos podemos mostrarlos.
        AccesoALaVista.CargaElListBoxDeNombresModificados()
    End Sub

    ''' <summary>
    ''' Runs on every close path, including the Close calls made by the cancel and accept handlers,
    ''' so the layout and choices are persisted whichever way the dialog ends.
    ''' </summary>
    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing

        GuardarDatosVentanaEnSettings()

    End Sub


    Friend Sub GuardarDatosVentanaEnSettings()

        Try

            ' A fresh settings instance is filled and then persisted with Save.
            Dim DatosVentanaSettings As New LocalVentanaSettings

            'Simplificando mucho el tema de la ventana tendré en cuenta solo estas tres variables.

            If Me.WindowState <> Windows.WindowState.Normal Then

                ' While maximized or minimized, Left and Top describe that state, so RestoreBounds
                ' supplies the normal-state position instead. Width and height are only assigned
                ' in the Normal branch below.
                DatosVentanaSettings.WindowLeft = RestoreBounds.Left
                DatosVentanaSettings.WindowTop = RestoreBounds.Top

            Else

                DatosVentanaSettings.WindowLeft = Me.Left
                DatosVentanaSettings.WindowTop = Me.Top

                DatosVentanaSettings.WindowWidth = Me.Width
                DatosVentanaSettings.WindowHeight = Me.Height

            End If


            DatosVentanaSettings.WindowTopMost = Me.Topmost

            ' A minimized state is stored as Normal so the dialog never reopens minimized.
            ' Maximized is kept as is.
            DatosVentanaSettings.WindowState = If(Me.WindowState = Windows.WindowState.Minimized, Windows.WindowState.Normal, Me.WindowState)


            'Controles propios de la ventana

            DatosVentanaSettings.ComboBoxParteIzquierda = controlComboBoxParteIzquierda.Text


            DatosVentanaSettings.ComboBoxParteCentro = controlComboBoxParteCentro.Text

            DatosVentanaSettings.ComboBoxParteDerecha = controlComboBoxParteDerecha.Text

            DatosVentanaSettings.ComboBoxTratamientoExtension = ComboBoxTratamientoExtension.Text

            DatosVentanaSettings.TextBoxNumeroDeSecuencia = textBoxNumeroDeSecuencia.Text

            ' IsChecked is a nullable Boolean. Convert.ToBoolean turns an indeterminate (Nothing)
            ' value into False.
            DatosVentanaSettings.ConservarNumeroSecuencia = Convert.ToBoolean(checkBoxConservarNumeroSecuencia.IsChecked)

            DatosVentanaSettings.ComboBoxFormatoFechaHoraToma = ComboBoxFormatoFechaHoraToma.Text

            DatosVentanaSettings.ComboBoxFormatoEspecificoFechaHoraToma = ComboBoxFormatoEspecificoFechaHoraToma.Text

            DatosVentanaSettings.CheckBoxFormatoInsertarSubrayado = Convert.ToBoolean(CheckBoxFormatoInsertarSubrayado.IsChecked)

            DatosVentanaSettings.Save()

        Catch ex As Exception

            ' Rethrows the original exception with its stack intact, so a failure to save surfaces
            ' in the Closing handler.
            Throw

        End Try

    End Sub

    Friend Sub LeerDatosVentanaDeSettings()

        Try

            Dim DatosVentanaSettings As New LocalVentanaSettings

            ' A stored left edge above zero is taken as a sign that geometry was saved before. For
            ' example, 250.6 converts to 251 and restores position and size, while 0, 0.4 (rounds
            ' to 0) or -300 skip both and keep the design values.
            If Convert.ToInt32(DatosVentanaSettings.WindowLeft) > 0D Then
                'primera ejecucion se mantiene en la posicion de diseño
                If WindowStartupLocation <> System.Windows.WindowStartupLocation.CenterOwner Then
                    Me.Left = DatosVentanaSettings.WindowLeft
                    Me.Top = DatosVentanaSettings.WindowTop
                End If

                Me.Width = DatosVentanaSettings.WindowWidth
                Me.Height = DatosVentanaSettings.WindowHeight

            End If

            Me.Topmost = DatosVentanaSettings.WindowTopMost

            ' The saved state is never Minimized, because minimized is stored as Normal when
            ' saving.
            Me.WindowState = DatosVentanaSettings.WindowState

            'Datos de los controles propios de la ventana

            controlComboBoxParteIzquierda.Text = DatosVentanaSettings.ComboBoxParteIzquierda


            controlComboBoxParteCentro.Text = DatosVentanaSettings.ComboBoxParteCentro

            controlComboBoxParteDerecha.Text = DatosVentanaSettings.ComboBoxParteDerecha


            ComboBoxTratamientoExtension.Text = DatosVentanaSettings.ComboBoxTratamientoExtension


            textBoxNumeroDeSecuencia.Text = DatosVentanaSettings.TextBoxNumeroDeSecuencia


            checkBoxConservarNumeroSecuencia.IsChecked =
                                DatosVentanaSettings.ConservarNumeroSecuencia

            ' If this assignment changes the selected order, SelectionChanged rebuilds the
            ' specific-format list and resets its index. That is why the specific format is
            ' restored on the next statement and not before this one.
            ComboBoxFormatoFechaHoraToma.Text =
                                DatosVentanaSettings.ComboBoxFormatoFechaHoraToma

            ComboBoxFormatoEspecificoFechaHoraToma.Text =
                                DatosVentanaSettings.ComboBoxFormatoEspecificoFechaHoraToma

            CheckBoxFormatoInsertarSubrayado.IsChecked =
                                DatosVentanaSettings.CheckBoxFormatoInsertarSubrayado


        Catch ex As Exception

            Throw

        End Try

    End Sub

#End Region

#Region "CARGA DE LOS COMBOBOX DE TRATAMIENTO DE LA EXTENSION, Y TOMA DE LA FECHA DEL ARCHIVO"


    '******************************************************************************'
    '                       CARGA LOS COMBOBOX DE EXTENSION Y DEL TIPO FECHA                    '
    '******************************************************************************'

    Private Sub CargaComboBoxTratamientoExtension()

        ' Clearing first keeps the three items from being duplicated if this runs again. Index 0
        ' makes "Sin cambios" the default.
        ComboBoxTratamientoExtension.Items.Clear()
        ComboBoxTratamientoExtension.Items.Add(EXTENSION_NO_CAMBIAR)
        ComboBoxTratamientoExtension.Items.Add(EXTENSION_MAYUSCULAS)
        ComboBoxTratamientoExtension.Items.Add(EXTENSION_MINUSCULAS)

        ComboBoxTratamientoExtension.SelectedIndex = 0

    End Sub

#End Region


#Region "CARGA DE LOS COMBOBOX DE FECHA DEL EXIF"

    Private Sub CargaComboBoxFormatoFechaHoraToma()
        '******************************************************************************'
        '                          TIPO DE DATOS DE NOMBRE DE ARCHIVO A INSERTAR        '
        '******************************************************************************'

        ComboBoxFormatoFechaHoraToma.Items.Clear()
        ' These three item texts must match the Case labels in
        ' CargaComboBoxFormatoEspecificoFechaHoraToma. Otherwise that method falls into Case Else
        ' and throws.
        ComboBoxFormatoFechaHoraToma.Items.Add(FECHA_AÑO_MES_DIA)
        ComboBoxFormatoFechaHoraToma.Items.Add(FECHA_MES_DIA_AÑO)
        ComboBoxFormatoFechaHoraToma.Items.Add(FECHA_DIA_MES_AÑO)

        ComboBoxFormatoFechaHoraToma.SelectedIndex = 0

        ' Fills the specific-format list so it matches the order just selected.
        CargaComboBoxFormatoEspecificoFechaHoraToma()

    End Sub

    ''' <summary>
    ''' Each change of date order replaces the whole specific-format list, which discards whatever
    ''' specific format was chosen before.
    ''' </summary>
    Private Sub ComboBoxFormatoFechaHoraToma_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs) Handles ComboBoxFormatoFechaHoraToma.SelectionChanged

        CargaComboBoxFormatoEspecificoFechaHoraToma()

    End Sub

    ''' <summary>
    ''' Each branch loads 20 patterns: 16 date forms combining separators (dash, dot, underscore,
    ''' none), two-digit "aa" or four-digit "aaaa" year, and optional time, then 4 time-only forms.
    ''' The branch then picks a default.
    ''' </summary>
    Private Sub CargaComboBoxFormatoEspecificoFechaHoraToma()

        Select Case CStr(ComboBoxFormatoFechaHoraToma.SelectedItem)

            Case FECHA_AÑO_MES_DIA

                ComboBoxFormatoEspecificoFechaHoraToma.Items.Clear()
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("aa-MM-dd")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("aaaa-MM-dd")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("aa-MM-dd-hh-mm-ss")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("aaaa-MM-dd-hh-mm-ss")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("aa.MM.dd")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("aaaa.MM.dd")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("aa.MM.dd.hh.mm.ss")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("aaaa.MM.dd.hh.mm.ss")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("aa_MM_dd")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("aaaa_MM_dd")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("aa_MM_dd_hh_mm_ss")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("aaaa_MM_dd_hh_mm_ss")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("aaMMdd")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("aaaaMMdd")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("aaMMddhhmmss")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("aaaaMMddhhmmss")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("hh-mm-ss")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("hh_mm_ss")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("hh.mm.ss")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("hhmmss")

                ' Index 9 in this list is "aaaa_MM_dd": four-digit year, underscore-separated.
                ComboBoxFormatoEspecificoFechaHoraToma.SelectedIndex = 9

            Case FECHA_MES_DIA_AÑO

                ComboBoxFormatoEspecificoFechaHoraToma.Items.Clear()
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("MM-dd-aa")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("MM-dd-aaaa")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("MM-dd-aa-hh-mm-ss")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("MM-dd-aaaa-hh-mm-ss")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("MM.dd.aa")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("MM.dd.aaaa")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("MM.dd.aa.hh.mm.ss")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("MM.dd.aaaa.hh.mm.ss")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("MM_dd_aa")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("MM_dd_aaaa")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("MM_dd_aa_hh_mm_ss")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("MM_dd_aaaa_hh_mm_ss")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("MMddaa")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("MMddaaaa")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("MMddaahhmmss")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("MMddaaaahhmmss")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("hh-mm-ss")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("hh_mm_ss")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("hh.mm.ss")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("hhmmss")

                ' Index 0 selects "MM-dd-aa".
                ComboBoxFormatoEspecificoFechaHoraToma.SelectedIndex = 0

            Case FECHA_DIA_MES_AÑO

                ComboBoxFormatoEspecificoFechaHoraToma.Items.Clear()
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("dd-MM-aa")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("dd-MM-aaaa")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("dd-MM-aa-hh-mm-ss")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("dd-MM-aaaa-hh-mm-ss")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("dd.MM.aa")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("dd.MM.aaaa")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("dd.MM.aa.hh.mm.ss")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("dd.MM.aaaa.hh.mm.ss")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("dd_MM_aa")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("dd_MM_aaaa")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("dd_MM_aa_hh_mm_ss")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("dd_MM_aaaa_hh_mm_ss")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("ddMMaa")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("ddMMaaaa")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("ddMMaahhmmss")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("ddMMaaaahhmmss")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("hh-mm-ss")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("hh_mm_ss")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("hh.mm.ss")
                ComboBoxFormatoEspecificoFechaHoraToma.Items.Add("hhmmss")

                ' Index 0 selects "dd-MM-aa".
                ComboBoxFormatoEspecificoFechaHoraToma.SelectedIndex = 0

            Case Else

                ' Reached for any selected item other than the three constants, including no
                ' selection, where CStr(Nothing) gives an empty string.
                Throw New ArgumentException("Algo no funciona al cargar los combos de fecha")

        End Select


    End Sub

#End Region

#Region "BOTON DE CLOSE WINDOW"

    ''' <summary>
    ''' The DialogResult set here is what the ShowDialog caller receives; the Closing handler still
    ''' saves the settings.
    ''' </summary>
    Private Sub CloseCommandBinding_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        DialogResult = False
        Me.Close()

    End Sub

    ''' <summary>
    ''' Closing is always allowed, unlike accept, which depends on the view-model.
    ''' </summary>
    Private Sub CloseCommandBinding_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)

        e.CanExecute = True

    End Sub
#End Region

#Region "BOTON OK, ARCHIVO SALVADO CORRECTAMENTE"

    ''' <summary>
    ''' Looks up the view-model by its resource key on every access. FindResource throws if the key
    ''' cannot be resolved from this window.
    ''' </summary>
    Private ReadOnly Property AccesoALaVista As RenameImagenes2017.LayerModeloVista.ModeloVistaRenameDialog
        Get
            Return DirectCast(FindResource("ModeloVistaRenameDialogResources"), RenameImagenes2017.LayerModeloVista.ModeloVistaRenameDialog)
        End Get
    End Property

    ''' <summary>
    ''' The view-model's accept work runs first. If it throws, DialogResult is never set and the
    ''' dialog stays open.
    ''' </summary>
    Private Sub BotonAceptarCmdCmd_Executed(sender As Object, e As ExecutedRoutedEventArgs)

        AccesoALaVista.BotonAceptarCmdExecute()

        DialogResult = True
        Me.Close()

    End Sub

    ''' <summary>
    ''' WPF re-queries this whenever command state is re-evaluated, so the accept button follows the
    ''' view-model's current CanExecute answer.
    ''' </summary>
    Private Sub BotonAceptarCmdCmd_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)

        e.CanExecute = AccesoALaVista.BotonAceptarCmdCanExecute

    End Sub

#End Region

    ''' <summary>
    ''' Adds no members of its own. Save and read both create a new instance of it, so the stored
    ''' values are shared only through the settings base class.
    ''' </summary>
    Private Class LocalVentanaSettings
        Inherits WindowRenameDialogSettings
    End Class

End Class
