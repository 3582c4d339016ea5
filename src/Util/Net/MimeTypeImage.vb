Imports System.IO
Imports RenameImagenes2017.Util.Interfaces
Imports System.Windows.Input
Namespace Util.Net
    ''' <summary>
    ''' Clase de reglas. Indica si la extensión de un fichero corresponde a una imagen
    ''' </summary>
    Friend Class MimeTypeImage
        Inherits ImplementacionINotifyDataErrorInfoSencilla2017
        Implements ICommand


#Region "Implementacion de Interface ICommand"
        ''' <summary>
        ''' This holds the value from the previous CanExecute call. CanExecuteChanged is raised only
        ''' when a new call gives a different answer. It starts at True.
        ''' </summary>
        Private campoCanExecuteAnterior As Boolean = True

#End Region

#Region "Propiedades que identifican la clase (ProductName y ProductVersion)"

        'Para identificar a la clase en los MessageError (En los históricos).
        ''' <summary>
        ''' Devuelve la compania
        ''' </summary>
        Public Shared ReadOnly Property CompanyName() As String
            Get
                Return "EjemploSoft - Autor 'dev01' Ejemplo"

            End Get
        End Property

        ''' <summary>
        ''' Devuelve el nombre que identifica esta clase
        ''' </summary>
        Public Shared ReadOnly Property ProductName() As String
            Get
                ' GetCurrentMethod returns this getter, whose DeclaringType is this class, so the
                ' value is the class name. It is passed to the base constructor to tag logged
                ' errors.
                Return System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
            End Get
        End Property

        ''' <summary>
        ''' Esta versión es la que se asignará a las excepciones si la hubiese.
        ''' </summary>
        ''' <remarks>Versiones
        ''' 11.06.06.1800
        ''' 16.02.21.0234
        ''' </remarks>
        Public Shared ReadOnly Property ProductVersion() As String
            Get
                Return "17.03.15.0746"
            End Get

        End Property

        ''' <summary>
        ''' Describe, en qué consiste, esta clase. Se usará para las Excepciones si la hubiese
        ''' </summary>
        Public Shared ReadOnly Property ProductDescripcion() As String
            Get
                Return "Averigua si la extension de un fichero corresponde a una imagen o no"
            End Get
        End Property

#End Region

#Region "Propiedades relativas a la dll a comprobar"

        ''' <summary>
        ''' Información del fichero del que queremos averiguar si corresponde a una imagen
        ''' </summary>
        Public Property NombreFicheroFileInfo As FileInfo
            Get
                Return Me.campoNombreFicheroFileInfo
            End Get
            Private Set(value As FileInfo)
                Me.campoNombreFicheroFileInfo = value
            End Set
        End Property
        Private campoNombreFicheroFileInfo As FileInfo

        ''' <summary>
        ''' Devuelve el valor del atributo nombreFicheroFileInfo, Pero en formato STRING
        ''' </summary>
        Public ReadOnly Property NombreFicheroString As String
            Get
                ' This returns an empty string rather than Nothing before any check, after a blank
                ' name was rejected, and after Dispose.
                If (Me.NombreFicheroFileInfo Is Nothing) Then
                    Return String.Empty
                End If
                Return Me.NombreFicheroFileInfo.FullName
            End Get
        End Property

        ''' <summary>
        ''' Indica si el fichero parámetros es una imagen o no
        ''' </summary>
        Public Property IsImagen As Boolean
            Get
                ' IsImagen has no storage of its own. It reads and writes the base class IsValid.
                Return IsValid
            End Get
            Private Set(value As Boolean)
                Me.IsValid = value
            End Set
        End Property
#End Region

#Region "Constructores/Destructores de la clase"


        ''' <summary>
        ''' Constructor por defecto
        ''' <remarks>Le paso al padre los datos que identifican a la clase
        ''' para registrar mensajes de errores.
        ''' </remarks>
        ''' </summary>
        Public Sub New()
            MyBase.New(ProductName, ProductVersion, ProductDescripcion)
        End Sub
#End Region

#Region "MÉTODOS de la clase"

        Private Function CompruebaSiEsUnaImagen(paramFileString As String) As Boolean
            ' The error list and the previous file are cleared first, so a rejected blank name
            ' leaves no earlier result visible.
            Me.ErrorReset()
            Me.NombreFicheroFileInfo = Nothing
            Me.IsImagen = False
            ' Blank and whitespace-only names are rejected here, before the FileInfo constructor,
            ' which throws ArgumentException on such paths.
            If (String.IsNullOrWhiteSpace(paramFileString)) Then
                Me.ErrorAdd(ImplementacionINotifyDataErrorInfoSencilla2017.KeyMensajesErrorE.ArgumentException, Nothing, Nothing)
                Return Me.IsImagen
            End If
            ' A path the FileInfo constructor rejects, such as one with invalid characters, is logged
            ' as not an image.
            Dim fileInfoEntrada As FileInfo
            Try
                fileInfoEntrada = New FileInfo(paramFileString)
            Catch ex As Exception
                Me.ErrorAdd(ex, Nothing)
                Return Me.IsImagen
            End Try
            ' The overload resets the errors again and repeats the same start-up steps.
            Return Me.CompruebaSiEsUnaImagen(fileInfoEntrada)
        End Function


        ''' <summary>
        ''' Compruebo si es nombreFichero es una imagen. Y si lo es, actualizo la propiedad isImagen
        ''' <remarks>
        ''' Uso un objeto [MimeType]
        ''' para averiguar si el tipo corresponde a un [Image]
        ''' </remarks>
        ''' </summary>
        ''' <param name="paramFileInfo">Archivo a comprobar</param>
        ''' <returns>True si es una imagen; False en el resto de casos</returns>
        Private Function CompruebaSiEsUnaImagen(paramFileInfo As FileInfo) As Boolean
            Dim sbar = New String("-"c, 35)
            ' Every call starts with an empty error list and IsImagen False. Each early Return
            ' below returns that False.
            Me.ErrorReset()
            'el valor de false es por defecto.
            Me.NombreFicheroFileInfo = paramFileInfo
            Me.IsImagen = False
            'Control de parámetros
            If (paramFileInfo Is Nothing) Then
                Me.ErrorAdd(ImplementacionINotifyDataErrorInfoSencilla2017.KeyMensajesErrorE.ArgumentNullException, Nothing, Nothing)
                Return Me.IsImagen
            End If

            'El fichero tiene que existir
            If (paramFileInfo.Exists = False) Then
                Me.ErrorAdd(ImplementacionINotifyDataErrorInfoSencilla2017.KeyMensajesErrorE.FileNotFoundException, paramFileInfo, Nothing)
                Return Me.IsImagen
            End If

            ' El fichero no puede ser de sistema
            If ((paramFileInfo.Attributes And FileAttributes.System) = FileAttributes.System) Then
                Me.ErrorAdd(ImplementacionINotifyDataErrorInfoSencilla2017.KeyMensajesErrorE.FileAttributesSystem, paramFileInfo, Nothing)
                Return Me.IsImagen
            End If

            'El fichero no puede ser invisible
            If ((paramFileInfo.Attributes And FileAttributes.Hidden) = FileAttributes.Hidden) Then
                Me.ErrorAdd(ImplementacionINotifyDataErrorInfoSencilla2017.KeyMensajesErrorE.FileAttributesHidden, paramFileInfo, Nothing)
                Return Me.IsImagen
            End If
            'Declarar  aquí las variables a usar en el try-catch
            Dim esUnaImagen As Boolean = False
            Try
                'Buscamos un vector de [MimeType] correspondientes
                'a un posible tipo Mime del contenido de un fichero
                Dim mycoleccionMimeTypeTemporal = MimeType.GetMimeTypes(paramFileInfo)

                'Chequeamos si ha encontrado alguna imagen.
                For Each itemSel In mycoleccionMimeTypeTemporal
                    ' Only the main type is compared, upper-cased whatever the culture, so
                    ' "image/jpeg" and "IMAGE/png" both match. The first match ends the loop.
                    If (itemSel.TipoMimePrincipal.ToUpperInvariant = "IMAGE") Then
                        esUnaImagen = True
                        'Con encontrar uno del vector que sea [image] Yo ya me doy por satisfecho.
                        'Aunque pudiera haber otros [image] posteriores.
                        Exit For
                    End If
                Next

                Dim textoResultado As String = "El fichero tiene una extension valida, Y es una imagen"
                If (esUnaImagen = False) Then
                    textoResultado = "El fichero tiene una extension valida, pero NO corresponde a una imagen"
                End If
                ' esUnaImagen is passed on only through this ErrorAdd call. The function itself
                ' returns IsImagen, not esUnaImagen.
                Me.ErrorAdd(ImplementacionINotifyDataErrorInfoSencilla2017.KeyMensajesErrorE.None, paramFileInfo, Nothing, textoResultado, textoResultado, esUnaImagen)

                'Por último, chequeamos si el fichero admite escritura.
                If ((paramFileInfo.Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly) Then
                    Me.ErrorAdd(ImplementacionINotifyDataErrorInfoSencilla2017.KeyMensajesErrorE.FileAttributesReadOnly, paramFileInfo, Nothing)
                End If
            Catch ex As System.ArgumentNullException
                ' Situación para lanzar excepciones:

                ' Si el fichero tiene atributos de sistema, NO lanzo el error;
                '   aunque ese fichero se corresponda con una imagen,

                ' Con fichero sin extensión,
                'Y ajo esta situación, la API de Framework, lanzaría un ArgumentNullException.

                Dim texto1 As String = String.Empty
                ' This text becomes the message of the exception rethrown below. This is the only
                ' catch in the method that lets an exception leave it.
                Using sw = New StringWriter()
                    sw.WriteLine(sbar)
                    sw.WriteLine(KeyMensajesErrorE.ArgumentNullException.ToString())
                    sw.WriteLine("Este Error no debe ocurrir nunca")
                    sw.WriteLine("porque esta interceptado en el control de parámetros")
                    sw.WriteLine("El objeto fileinfoEntrada tiene un valor [Nothing] ")
                    sw.WriteLine("Se devuelve un valor [False] indicando que NO es una imagen.")
                    sw.WriteLine("Disparar este Error para darlo a conocer")
                    sw.WriteLine("/Eof Error")
                    sw.Flush()
                    texto1 = sw.ToString()
                End Using
                Dim textoParaErrorEnTexto As String = "El objeto fileinfoEntrada tiene un valor [Nothing] "
                Me.ErrorAdd(ImplementacionINotifyDataErrorInfoSencilla2017.KeyMensajesErrorE.ArgumentNullException, paramFileInfo, ex, texto1, textoParaErrorEnTexto, False)
                ' The original exception is kept as the inner exception. Execute does not catch
                ' this, so its caller receives it.
                Throw New ArgumentNullException(texto1, ex)

            Catch ex2 As System.ArgumentException
                ' La extensión del nombre del fichero es una string vacía
                ' Se lanza este error.
                Dim texto1 As String = String.Empty
                ' A file without an extension is logged and treated as not an image. Nothing is
                ' rethrown, and IsImagen is returned.
                Using sw = New StringWriter()
                    sw.WriteLine(sbar)
                    sw.WriteLine("Clase [{0}] - [{1}]", ProductName, ProductVersion)
                    sw.WriteLine(ProductDescripcion)
                    sw.WriteLine("Error [{0}] ", KeyMensajesErrorE.ArgumentException.ToString())
                    If (paramFileInfo Is Nothing = False) Then
                        sw.WriteLine("Nombre del fichero [{0}]", paramFileInfo.Name)
                    End If
                    sw.WriteLine("El fichero  NO tiene extensión")
                    sw.WriteLine("Supongo que NO es una imagen.")
                    sw.WriteLine("Se devuelve un valor [False] indicando que NO es una imagen.")
                    sw.Flush()
                    texto1 = sw.ToString()
                End Using
                Dim textoParaErrorEnTexto As String = String.Empty
                textoParaErrorEnTexto = "El fichero  NO tiene extensión. NO es una imagen"
                Me.ErrorAdd(ImplementacionINotifyDataErrorInfoSencilla2017.KeyMensajesErrorE.ArgumentException, paramFileInfo, ex2, texto1, textoParaErrorEnTexto, False)
            Catch ex3 As FormatException
                'Ocurre cuando la extensión NO esta registrada en esquema [MimeType.vb]
                Dim texto1 As String = String.Empty
                ' An extension with no MIME entry ends here. The file is logged as not an image,
                ' and no exception leaves the method.
                Using sw = New StringWriter()
                    sw.WriteLine(sbar)
                    sw.WriteLine("Clase [{0}] - [{1}]", ProductName, ProductVersion)
                    sw.WriteLine(ProductDescripcion)
                    sw.WriteLine("Error [{0}] ", KeyMensajesErrorE.FormatException.ToString())
                    If (paramFileInfo Is Nothing = False) Then
                        sw.WriteLine("Nombre del fichero [{0}]", paramFileInfo.Name)
                    End If
                    sw.WriteLine("La extensión NO esta registrada como un tipo (valido) MymeTipe")
                    sw.WriteLine("Supongo que  NO es una imagen.")
                    sw.WriteLine("Se devuelve un valor [False] indicando que NO es una imagen.")
                    sw.Flush()
                    texto1 = sw.ToString()
                End Using
                Dim textoParaErrorEnTexto As String = String.Empty
                textoParaErrorEnTexto = "El fichero tiene una extensión que NO esta registrada como un tipo (valido) MymeTipe. NO es una imagen"
                Me.ErrorAdd(ImplementacionINotifyDataErrorInfoSencilla2017.KeyMensajesErrorE.FormatException, paramFileInfo, ex3, texto1, textoParaErrorEnTexto, False)
                'No ha generado ningún error. 
                'Dejo al estado del fichero
                'con un valor de [False] por defecto. Es decir, NO indicamos que el fichero sea una imagen
            Catch ex4 As Exception
                ' Any other failure is logged with its exception and not rethrown. The method
                ' still returns IsImagen.
                Me.ErrorAdd(KeyMensajesErrorE.Exception, paramFileInfo, ex4)
            End Try
            Return Me.IsImagen
        End Function

        ''' <summary>
        ''' Devuelve la descripción de los errores en varias líneas
        ''' </summary>
        ''' <returns></returns>
        Public Function ToInforme() As String
            ' This returns the base class error description, which includes the result entry
            ' written with key None.
            Return Me.ErrorDescripcionMultilinea
        End Function


#Region "INTERFACE ICommand : Aquí se hace un copia-pega del proyecto: BtnElegirFicheros"

        ''' <summary>
        ''' Eventos de la interface ICommand.
        ''' </summary>
        Public Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged

        ''' <summary>
        ''' Se chequea si el parámetro es un nombre de fichero (String) o un FileInfo
        ''' <remarks>Los atributos de ser de sistema o ocultos no es control obligatorio.
        ''' Ya que se chequean durante el proceso de cambios de nombres</remarks>
        ''' </summary>
        ''' <param name="parameter">Path del fichero</param>
        ''' <returns>True si lo cumple el fichero (FullName)</returns>
        Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
            ' Only a String or a FileInfo is accepted; Nothing and other types give False.
            Dim seEjecutaBtn As Boolean = False

            'Recupero el nombre del fichero (a falta de controles más avanzados.
            If (TypeOf parameter Is String) Then
                seEjecutaBtn = True
            End If
            If (TypeOf parameter Is FileInfo) Then
                seEjecutaBtn = True
            End If
            ' The event is raised from inside CanExecute itself, and only when the answer changes
            ' from the previous call.
            If (Object.Equals(Me.campoCanExecuteAnterior, seEjecutaBtn) = False) Then
                Me.campoCanExecuteAnterior = seEjecutaBtn
                RaiseEvent CanExecuteChanged(Me, New EventArgs())
            End If

            Return seEjecutaBtn
        End Function

        ''' <summary>
        ''' Si todo es correcto se ejecuta el comprobando del nombre del fichero
        ''' </summary>
        ''' <param name="parameter">Nombre del fichero (fullname)</param>
        Public Sub Execute(parameter As Object) Implements ICommand.Execute
            ' CanExecute runs again here and may raise CanExecuteChanged. Other parameter types
            ' are ignored silently. The outcome is read afterwards through IsImagen and ToInforme.
            If (Me.CanExecute(parameter) = True) Then
                If (parameter.GetType() Is GetType(String)) Then
                    Me.CompruebaSiEsUnaImagen(CStr(parameter))
                End If
                If (parameter.GetType() Is GetType(FileInfo)) Then
                    Me.CompruebaSiEsUnaImagen(DirectCast(parameter, FileInfo))
                End If
            End If
        End Sub
#End Region

#End Region

#Region "Implementacion de la interface IDisposable"

        Private campoDisposedValueClasesDerivadas As Boolean
        ''' <summary>
        ''' Devuelve un valor true, indicando que el método dispose() de la clase ya ha sido invocado.
        ''' </summary>
        ''' <value>Si ya ha sido llamado el método dispose() el valor True. False en el resto de las situaciones</value>
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return Me.campoDisposedValueClasesDerivadas
            End Get
        End Property

        ''' <summary>
        ''' Sobrecarga del método Dispose de la clase padre
        ''' </summary>
        ''' <param name="paramQuienMeLLama">Si me llama un cliente le
        ''' pasamos el valor True.Si no, le pasamos FALSO</param>
        Protected Overrides Sub Dispose(ByVal paramQuienMeLLama As Boolean)
            ' The flag is set first, so repeated calls are ignored. The base class is disposed
            ' with True whatever value arrives here.
            If (Me.campoDisposedValueClasesDerivadas = False) Then
                ' [disposed] es una variable privada que cambiamos 
                ' su valor al iniciar  [DISPOSE] a True. 
                ' De esa forma si se invocase el mismo método dispose
                'De nuevo, ignoraría una segunda llamada. (Por protocolo)
                Me.campoDisposedValueClasesDerivadas = True

                ' Dispose(false) se llama durante la finalización de mi
                'clase derivada, y en otro caso donde yo no quiero limpiar los recursos
                'administrados.
                If (paramQuienMeLLama = True) Then
                    'Me limpio yo mismo (paramQuienMeLLama =True)
                    If (Me.campoNombreFicheroFileInfo IsNot Nothing) Then
                        ' The stored FileInfo is released only when paramQuienMeLLama is True.
                        Me.campoNombreFicheroFileInfo = Nothing
                    End If

                End If

                ' Llamar a mi clase padre para limpiar recursos NO administrados
                MyBase.Dispose(True)

            End If
        End Sub
#End Region

    End Class
End Namespace
