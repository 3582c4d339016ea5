Imports RenameImagenes2017.LayerModelo

Namespace LayerModeloVista
    ''' <summary>
    ''' Modelo de vista de WindowRenameDialog: calcula el nombre nuevo de cada foto seleccionada
    ''' (fecha de toma, número de secuencia y las tres partes) y renombra o copia los ficheros.
    ''' Nada de WPF en el camino del nombre y del renombrado, salvo la ventana que cierra QuitCmd.
    ''' </summary>
    Public Class ModeloVistaRenameDialog
        Inherits ModeloVistaBase

#Region "Constantes"

        ''' <summary>
        ''' Indicación para que el usuario escriba su texto: no añade nada al nombre.
        ''' </summary>
        Public Const TEXTO_DEL_USUARIO As String = "Texto del usuario"
        ''' <summary>
        ''' Añade el nombre original de la foto, sin extensión.
        ''' </summary>
        Public Const NOMBRE_ORIGINAL As String = "Nombre original"

        ''' <summary>
        ''' Used as the separator between the pieces of a name only when FormatoInsertarSubrayado is
        ''' True, and otherwise the pieces are joined with nothing between them.
        ''' </summary>
        Private Const SUBRAYADO As String = "_"

#End Region

#Region "Campos"

        ''' <summary>
        ''' Stays Nothing until SetColeccionFotos runs, and while it is Nothing the preview is empty
        ''' and BotonAceptarCmdCanExecute returns False.
        ''' </summary>
        Private campoColeccionFotos As ColecccionDeFotos = Nothing
        ''' <summary>
        ''' Las fotos seleccionadas en el orden elegido, con su nombre nuevo ya calculado.
        ''' </summary>
        Private campoFotosSeleccionadas As New List(Of StringImagen)

        ''' <summary>
        ''' The three parts start as the placeholder, which TextoDeLaParte turns into an empty
        ''' piece, so a fresh dialog builds names from the date and the number alone: a photo taken
        ''' on 2017-03-05 becomes "2017_03_05001" plus its extension, or "2017_03_05_001" when the
        ''' underscore option is on.
        ''' </summary>
        Private campoParteIzquierda As String = TEXTO_DEL_USUARIO
        Private campoParteCentro As String = TEXTO_DEL_USUARIO
        Private campoParteDerecha As String = TEXTO_DEL_USUARIO
        ''' <summary>
        ''' Any value other than WindowRenameDialog.EXTENSION_MAYUSCULAS or EXTENSION_MINUSCULAS
        ''' leaves the extension exactly as it was.
        ''' </summary>
        Private campoTratamientoExtension As String = WindowRenameDialog.EXTENSION_NO_CAMBIAR
        ''' <summary>
        ''' FormatearFecha turns "aaaa_MM_dd" into the DateTime format "yyyy_MM_dd".
        ''' </summary>
        Private campoFormatoEspecificoFechaHoraToma As String = "aaaa_MM_dd"
        ''' <summary>
        ''' The length of the text sets the padding width, so "001" numbers the photos 001, 002,
        ''' 003, and a number past 999 simply grows to 1000.
        ''' </summary>
        Private campoNumeroDeSecuencia As String = "001"
        Private campoConservarNumeroSecuencia As Boolean = False
        Private campoFormatoInsertarSubrayado As Boolean = False
        Private campoOrdenarComoVentanaPrincipal As Boolean = True
        ''' <summary>
        ''' FotosSeleccionadasEnOrden checks this flag before OrdenarPorFechaHoraToma, so when both
        ''' are True the photos are sorted by name.
        ''' </summary>
        Private campoOrdenarPorNombreArchivo As Boolean = False
        Private campoOrdenarPorFechaHoraToma As Boolean = False
        ''' <summary>
        ''' True copies the photos into NombreDirectorioCopia and makes that folder required by
        ''' CalcularAlertas, while False renames each photo inside its own folder.
        ''' </summary>
        Private campoCopiarNombre As Boolean = True
        Private campoNombreDirectorioCopia As String = String.Empty
        ''' <summary>
        ''' An empty text means there is nothing to report, and BotonAceptarCmdCanExecute requires
        ''' it to be empty.
        ''' </summary>
        Private campoAlertasBindeadas As String = String.Empty

#End Region

        Public Sub New()
            MyBase.New()
            ' Always enabled, and QuitCmdExecute closes the window only when the parameter is a
            ' Window.
            Me.QuitCmd = New DelegateCommand(AddressOf QuitCmdExecute, Function(parameter) True,
                                             "QuitCmd", "Cierra la ventana recibida por parámetro")
        End Sub

#Region "Propiedades enlazadas por la ventana"

        ''' <summary>
        ''' Filled together with NombresIniciales on every rebuild, so the same index in both lists
        ''' refers to the same photo.
        ''' </summary>
        Public ReadOnly Property Items As New ObservableCollection(Of String)

        Public ReadOnly Property NombresIniciales As New ObservableCollection(Of String)

        Public ReadOnly Property QuitCmd As DelegateCommand

        Public Property AlertasBindeadas As String
            Get
                Return campoAlertasBindeadas
            End Get
            Private Set(paramAlertas As String)
                ' Notifies only on a real change. The setter is private, so only
                ' CargaElListBoxDeNombresModificados writes it, through CalcularAlertas.
                If String.Equals(campoAlertasBindeadas, paramAlertas) = False Then
                    campoAlertasBindeadas = paramAlertas
                    Me.OnPropertyChanged()
                End If
            End Set
        End Property

        Public Property ParteIzquierda As String
            Get
                Return campoParteIzquierda
            End Get
            Set(paramParte As String)
                ' Every editable property goes through CambiarValor, so each edit rebuilds the
                ' whole preview straight away.
                CambiarValor(campoParteIzquierda, paramParte)
            End Set
        End Property

        Public Property ParteCentro As String
            Get
                Return campoParteCentro
            End Get
            Set(paramParte As String)
                CambiarValor(campoParteCentro, paramParte)
            End Set
        End Property

        Public Property ParteDerecha As String
            Get
                Return campoParteDerecha
            End Get
            Set(paramParte As String)
                CambiarValor(campoParteDerecha, paramParte)
            End Set
        End Property

        Public Property TratamientoExtension As String
            Get
                Return campoTratamientoExtension
            End Get
            Set(paramTratamiento As String)
                CambiarValor(campoTratamientoExtension, paramTratamiento)
            End Set
        End Property

        ''' <summary>
        ''' aaaa año con cuatro cifras, aa con dos, MM mes, dd día, hh hora (00 a 23), mm minutos,
        ''' ss segundos; - . _ quedan como están.
        ''' </summary>
        Public Property FormatoEspecificoFechaHoraToma As String
            Get
                Return campoFormatoEspecificoFechaHoraToma
            End Get
            Set(paramFormato As String)
                CambiarValor(campoFormatoEspecificoFechaHoraToma, paramFormato)
            End Set
        End Property

        ''' <summary>
        ''' Texto del primer número; su longitud es el ancho, con ceros a la izquierda.
        ''' </summary>
        Public Property NumeroDeSecuencia As String
            Get
                Return campoNumeroDeSecuencia
            End Get
            Set(paramNumero As String)
                CambiarValor(campoNumeroDeSecuencia, paramNumero)
            End Set
        End Property

        Public Property ConservarNumeroSecuencia As Boolean
            Get
                Return campoConservarNumeroSecuencia
            End Get
            Set(paramConservar As Boolean)
                CambiarValor(campoConservarNumeroSecuencia, paramConservar)
            End Set
        End Property

        Public Property FormatoInsertarSubrayado As Boolean
            Get
                Return campoFormatoInsertarSubrayado
            End Get
            Set(paramInsertar As Boolean)
                CambiarValor(campoFormatoInsertarSubrayado, paramInsertar)
            End Set
        End Property

        Public Property OrdenarComoVentanaPrincipal As Boolean
            Get
                Return campoOrdenarComoVentanaPrincipal
            End Get
            Set(paramOrdenar As Boolean)
                CambiarValor(campoOrdenarComoVentanaPrincipal, paramOrdenar)
            End Set
        End Property

        Public Property OrdenarPorNombreArchivo As Boolean
            Get
                Return campoOrdenarPorNombreArchivo
            End Get
            Set(paramOrdenar As Boolean)
                CambiarValor(campoOrdenarPorNombreArchivo, paramOrdenar)
            End Set
        End Property

        Public Property OrdenarPorFechaHoraToma As Boolean
            Get
                Return campoOrdenarPorFechaHoraToma
            End Get
            Set(paramOrdenar As Boolean)
                CambiarValor(campoOrdenarPorFechaHoraToma, paramOrdenar)
            End Set
        End Property

        Public Property CopiarNombre As Boolean
            Get
                Return campoCopiarNombre
            End Get
            Set(paramCopiar As Boolean)
                CambiarValor(campoCopiarNombre, paramCopiar)
            End Set
        End Property

        Public Property NombreDirectorioCopia As String
            Get
                Return campoNombreDirectorioCopia
            End Get
            Set(paramDirectorio As String)
                CambiarValor(campoNombreDirectorioCopia, paramDirectorio)
            End Set
        End Property

        ''' <summary>
        ''' Un valor nuevo se guarda, se notifica y rehace la previsualización.
        ''' </summary>
        Private Sub CambiarValor(Of T)(ByRef paramCampo As T, paramValor As T, <System.Runtime.CompilerServices.CallerMemberName> Optional paramNombrePropiedad As String = Nothing)
            ' Object.Equals compares by value here, so assigning the same string or Boolean again
            ' skips both the notification and the rebuild.
            If Object.Equals(paramCampo, paramValor) = False Then
                paramCampo = paramValor
                Me.OnPropertyChanged(paramNombrePropiedad)
                ' Rebuilds on every kind of change, including the copy folder, so alerts such as a
                ' missing folder appear or vanish while the user types.
                Me.CargaElListBoxDeNombresModificados()
            End If
        End Sub

#End Region

#Region "Previsualización"

        ''' <summary>
        ''' Stores the collection and builds the first preview, and calling it again replaces the
        ''' collection and rebuilds.
        ''' </summary>
        Public Sub SetColeccionFotos(ByRef paramColeccionFotos As ColecccionDeFotos)
            Me.campoColeccionFotos = paramColeccionFotos
            Me.CargaElListBoxDeNombresModificados()
        End Sub

        ''' <summary>
        ''' Calcula el nombre nuevo de cada foto seleccionada, en el orden elegido, y rellena las dos
        ''' listas y las alertas.
        ''' </summary>
        Public Sub CargaElListBoxDeNombresModificados()
            ' Selection and order are recomputed on every call, so NombreConExtensionNuevo is
            ' written only on the photos selected at this moment.
            Me.campoFotosSeleccionadas = FotosSeleccionadasEnOrden()
            Me.Items.Clear()
            Me.NombresIniciales.Clear()

            Dim numero As Integer
            ' NumberStyles.None accepts digits only, so "-1", " 5", an empty text or a value too
            ' large for Integer fail, while "007" gives 7. A failed parse still builds the names,
            ' without the number piece, and adds an alert.
            Dim numeroValido As Boolean = Integer.TryParse(Me.NumeroDeSecuencia, NumberStyles.None, CultureInfo.InvariantCulture, numero)
            For Each foto As StringImagen In Me.campoFotosSeleccionadas
                foto.NombreConExtensionNuevo = CalcularNombreNuevo(foto, If(numeroValido, FormatearNumero(numero), String.Empty))
                Me.Items.Add(foto.NombreConExtensionNuevo)
                Me.NombresIniciales.Add(foto.NombreConExtension)
                ' Each selected photo takes the next number, so "001" with three photos yields the
                ' pieces 001, 002 and 003.
                numero += 1
            Next

            Me.AlertasBindeadas = CalcularAlertas(numeroValido)
        End Sub

        Private Function FotosSeleccionadasEnOrden() As List(Of StringImagen)
            ' With no collection the list is empty, which leads to the "no image selected" alert.
            If Me.campoColeccionFotos Is Nothing Then Return New List(Of StringImagen)

            ' None deja el orden de la propia colección (Ordenar como en la ventana principal).
            Dim criterio As OrdenarFotosPorE = OrdenarFotosPorE.None
            If Me.OrdenarPorNombreArchivo Then
                criterio = OrdenarFotosPorE.NombreCompleto
            ElseIf Me.OrdenarPorFechaHoraToma Then
                criterio = OrdenarFotosPorE.ExifFechaTomaImagen
            End If
            ' The whole collection is sorted in ascending order first, and only then are the
            ' selected photos taken, so the numbering follows the sorted order.
            Return FabricaOrdenacionesColeccion.Ordenar(Me.campoColeccionFotos, criterio, Data.SqlClient.SortOrder.Ascending).
                Where(Function(registro As StringImagen) registro.IsSelected).ToList
        End Function

        ''' <summary>
        ''' Fecha de toma, número y partes, unidos por "_" o por nada, sin las piezas vacías; después
        ''' la extensión según su tratamiento.
        ''' </summary>
        Private Function CalcularNombreNuevo(paramFoto As StringImagen, paramNumero As String) As String
            ' The order of the pieces is fixed: date, number, left part, centre part, then right
            ' part.
            Dim piezas As New List(Of String) From {
                FormatearFecha(paramFoto.ExifFechaTomaImagen),
                paramNumero,
                TextoDeLaParte(Me.ParteIzquierda, paramFoto),
                TextoDeLaParte(Me.ParteCentro, paramFoto),
                TextoDeLaParte(Me.ParteDerecha, paramFoto)
            }
            Dim separador As String = If(Me.FormatoInsertarSubrayado, SUBRAYADO, String.Empty)
            ' Empty pieces are dropped before joining, so no separator is doubled or left at the
            ' start; an empty date format with all parts on the placeholder gives just "001" even
            ' with the underscore option on.
            Dim nombre As String = String.Join(separador, piezas.Where(Function(pieza) String.IsNullOrEmpty(pieza) = False))

            ' The case change uses the invariant culture, so the result does not depend on the
            ' machine's language.
            Select Case Me.TratamientoExtension
                Case WindowRenameDialog.EXTENSION_MAYUSCULAS
                    Return nombre & paramFoto.Extension.ToUpperInvariant
                Case WindowRenameDialog.EXTENSION_MINUSCULAS
                    Return nombre & paramFoto.Extension.ToLowerInvariant
                Case Else
                    Return nombre & paramFoto.Extension
            End Select
        End Function

        ''' <summary>
        ''' A part that is exactly the placeholder text adds nothing, "Nombre original" adds the
        ''' photo's name without extension, and any other text is inserted as typed.
        ''' </summary>
        Private Shared Function TextoDeLaParte(paramParte As String, paramFoto As StringImagen) As String
            Select Case paramParte
                Case NOMBRE_ORIGINAL
                    Return paramFoto.NombreSinExtension
                Case TEXTO_DEL_USUARIO
                    Return String.Empty
                Case Else
                    Return paramParte
            End Select
        End Function

        ''' <summary>
        ''' Pasa las letras del formato (aaaa, aa, hh) a las de DateTime (yyyy, yy, HH).
        ''' </summary>
        Private Function FormatearFecha(paramFecha As DateTime) As String
            If String.IsNullOrEmpty(Me.FormatoEspecificoFechaHoraToma) Then Return String.Empty
            ' Only aaaa, aa and hh are translated, and hh becomes the 24-hour HH; MM, dd, mm and
            ' ss already mean month, day, minutes and seconds to DateTime, so "aaaa-MM-dd_hh.mm"
            ' for 14:07 on 2017-03-05 gives "2017-03-05_14.07".
            Dim formato As String = Me.FormatoEspecificoFechaHoraToma.Replace("aaaa", "yyyy").Replace("aa", "yy").Replace("hh", "HH")
            Return paramFecha.ToString(formato, CultureInfo.InvariantCulture)
        End Function

        Private Function FormatearNumero(paramNumero As Integer) As String
            ' The mask has one "0" for each character of NumeroDeSecuencia, so with "001" the
            ' value 7 becomes "007" and 1234 stays "1234".
            Return paramNumero.ToString(New String("0"c, Me.NumeroDeSecuencia.Length), CultureInfo.InvariantCulture)
        End Function

        Private Function CalcularAlertas(paramNumeroValido As Boolean) As String
            Dim alertas As New List(Of String)
            ' Alerts are collected one per line, and any single one keeps the Aceptar button
            ' disabled.
            If Me.campoFotosSeleccionadas.Count = 0 Then
                alertas.Add("No hay ninguna imagen seleccionada")
            End If
            If Not paramNumeroValido Then
                alertas.Add($"El número de secuencia [{Me.NumeroDeSecuencia}] no es un número entero")
            End If
            If Me.CopiarNombre Then
                If String.IsNullOrWhiteSpace(Me.NombreDirectorioCopia) Then
                    alertas.Add("Falta el directorio al que copiar los archivos")
                ElseIf Not Directory.Exists(Me.NombreDirectorioCopia) Then
                    alertas.Add($"No existe el directorio de copia [{Me.NombreDirectorioCopia}]")
                End If
            End If
            For Each nombreNuevo As String In Me.Items
                ' The check runs on the whole new name, so a forbidden character is caught whether
                ' it comes from a typed part or from the date format.
                If nombreNuevo.IndexOfAny(Path.GetInvalidFileNameChars) > -1 Then
                    alertas.Add($"El nombre [{nombreNuevo}] tiene caracteres que no admite un nombre de archivo")
                End If
            Next
            Return String.Join(Environment.NewLine, alertas)
        End Function

#End Region

#Region "Botón Aceptar"

        Public ReadOnly Property BotonAceptarCmdCanExecute As Boolean
            Get
                ' Reflects the state left by the last rebuild: a collection, at least one selected
                ' photo and no alert.
                Return Me.campoColeccionFotos IsNot Nothing AndAlso Me.campoFotosSeleccionadas.Count > 0 AndAlso
                       String.IsNullOrEmpty(Me.AlertasBindeadas)
            End Get
        End Property

        ''' <summary>
        ''' Copia cada foto de la previsualización con su nombre nuevo al directorio de copia, o la
        ''' renombra en su carpeta. Ningún fichero existente se sobrescribe: el destino es siempre
        ''' un nombre libre.
        ''' </summary>
        Public Sub BotonAceptarCmdExecute()
            ' Taken before the loop, so it also counts the photos skipped because their name is
            ' unchanged, and the sequence advances by every previewed photo.
            Dim fotosRenombradas As Integer = Me.campoFotosSeleccionadas.Count

            For Each foto As StringImagen In Me.campoFotosSeleccionadas
                ' Una foto que ya se llama así se queda como está en su carpeta.
                If Not Me.CopiarNombre AndAlso String.Equals(foto.NombreConExtensionNuevo, foto.NombreConExtension) Then Continue For

                ' In rename mode the target is the photo's own folder, foto.Ruta, so a rename
                ' never moves a file to another folder.
                Dim carpetaDestino As String = If(Me.CopiarNombre, Me.NombreDirectorioCopia, foto.Ruta)
                Dim destino As FileInfo = Util.IO.UtilCopiaNombreDeFicheros.ObtenerNombreUnicoEnDirectorio(
                    New FileInfo(Path.Combine(carpetaDestino, foto.NombreConExtensionNuevo)))
                If Me.CopiarNombre Then
                    ' A Copy or Move that throws ends the loop, leaving earlier files already
                    ' handled, later ones untouched and the sequence number not advanced.
                    File.Copy(foto.NombreFicheroString, destino.FullName)
                Else
                    File.Move(foto.NombreFicheroString, destino.FullName)
                    ' The stored path is updated to the new name, so the collection still points
                    ' at the file after it has been renamed.
                    foto.NombreFicheroString = destino.FullName
                End If
            Next

            ' El siguiente lote sigue tras el último número usado, con el mismo ancho.
            If Me.ConservarNumeroSecuencia Then
                ' The button is enabled only when the number parses, so Parse succeeds here. For
                ' example, "001" with three photos gives 1 + 3 = 4, written as "004", and the
                ' setter rebuilds the preview.
                Me.NumeroDeSecuencia = FormatearNumero(Integer.Parse(Me.NumeroDeSecuencia, NumberStyles.None, CultureInfo.InvariantCulture) + fotosRenombradas)
            End If
            ' Reached only when every file in the loop was handled without an exception.
            Me.campoColeccionFotos.ResetINombreConExtensionNuevo()
        End Sub

#End Region

#Region "QuitCmd"

        Private Sub QuitCmdExecute(paramVentana As Object)
            ' A parameter that is not a Window, including Nothing, is ignored.
            Dim ventana As Window = TryCast(paramVentana, Window)
            If ventana IsNot Nothing Then
                ventana.Close()
            End If
        End Sub

#End Region

    End Class
End Namespace
