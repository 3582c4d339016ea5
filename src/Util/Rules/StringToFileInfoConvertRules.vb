Imports RenameImagenes2017.Util.Interfaces
Imports System.Windows.Input
Imports System.IO


Namespace Util.Rules
    ''' <summary>
    ''' Checks that a path string names an existing file that can be opened. The outcome is read
    ''' from IsFileInfo, NombreFicheroFileInfo, NombreFicheroString and the error list.
    ''' </summary>
    Public Class StringToFileInfoConvertRules
        Inherits ImplementacionINotifyDataErrorInfoSencilla2017
        Implements ICommand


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
        ''' Información del fichero que queremos comprobar
        ''' </summary>
        Public Property NombreFicheroFileInfo As FileInfo
            Get
                Return Me.campoNombreFicheroFileInfo
            End Get
            Set(value As FileInfo)
                Me.campoNombreFicheroFileInfo = value
            End Set
        End Property
        Private campoNombreFicheroFileInfo As FileInfo

        ''' <summary>
        ''' Devuelve el valor del atributo nombreFicheroFileInfo, Pero en formato STRING
        ''' </summary>
        Public Property NombreFicheroString As String
            Get
                Return Me.campoNombreFicheroString
            End Get
            Set(value As String)
                Me.campoNombreFicheroString = value
            End Set
        End Property
        Private campoNombreFicheroString As String

        ''' <summary>
        ''' Indica si el nombre corresponde a un fichero válido o no
        ''' </summary>
        Public Property IsFileInfo As Boolean
            Get
                ' IsFileInfo mirrors the base class IsValid; it has no storage of its own.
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
            ' The start state is no file and an empty string, so NombreFicheroString is never
            ' Nothing before the first check.
            Me.campoNombreFicheroFileInfo = Nothing
            Me.campoNombreFicheroString = String.Empty
        End Sub
#End Region

#Region "MÉTODOS de la clase"

        ''' <summary>
        ''' Compruebo si el nombre corresponde a un fichero existente y accesible.
        ''' Y si lo es, actualizo las propiedades NombreFicheroFileInfo y NombreFicheroString
        ''' </summary>        
        ''' <returns>False</returns>
        Private Function CompruebaSiEsUnFileInfo(paramNombreFicheroString As String) As Boolean
            ' Both outputs are cleared before any check, so a failed call leaves no file from an
            ' earlier call.
            Me.NombreFicheroFileInfo = Nothing
            Me.NombreFicheroString = String.Empty

            ' Nothing and blank names are both logged with the ArgumentNullException key and
            ' return IsValid without touching the disk.
            If (paramNombreFicheroString Is Nothing) Then
                Me.ErrorAdd(ImplementacionINotifyDataErrorInfoSencilla2017.KeyMensajesErrorE.ArgumentNullException, Nothing, Nothing)
                Return Me.IsValid
            End If
            If (String.IsNullOrWhiteSpace(paramNombreFicheroString)) Then
                Me.ErrorAdd(ImplementacionINotifyDataErrorInfoSencilla2017.KeyMensajesErrorE.ArgumentNullException, Nothing, Nothing)
                Return Me.IsValid
            End If

            'Pido el nombre del directorio y luego compruebo que existe
            'Si el string es muy corto, tipo x:\ , no hay que hacerle el ckeck si esta directorio existe.
            Dim nombreJustoDirectorio As String = System.IO.Path.GetDirectoryName(paramNombreFicheroString)
            ' For example, "C:\fotos\a.jpg" gives "C:\fotos" (length 8), which is checked.
            ' "C:\a.jpg" gives "C:\" (length 3), which is skipped as a drive root. A bare name
            ' gives "" and a drive root itself gives Nothing; both are skipped too.
            If (nombreJustoDirectorio IsNot Nothing AndAlso nombreJustoDirectorio.Length > 3) Then
                Dim xtempDireccionDelFichero As New DirectoryInfo(nombreJustoDirectorio)
                If (xtempDireccionDelFichero.Exists = False) Then
                    Me.ErrorAdd(ImplementacionINotifyDataErrorInfoSencilla2017.KeyMensajesErrorE.DirectoryNotFoundException, Nothing, Nothing)
                    Return Me.IsValid
                End If
            End If

            'INICIO. Aquí hago mis comprobaciones. Mucho más rápida para obtener un FileInfo.
            Dim fileInfoTemp As FileInfo = Nothing
            Dim fileSteamtemp As FileStream = Nothing
            Try
                'Creo el objeto [fileSteamtemp] :
                '	El FileStream se abre con [FileMode.Open].
                '	Cuando falla, porque otro usuario/proceso esta usando el fichero en cuestión,
                '	el proceso NO abre el FileStream, y la API de FrameWork lanza un error.
                fileInfoTemp = New FileInfo(paramNombreFicheroString)
                ' Read access and no sharing: it fails if the file is missing, denied, or open in
                ' another process, while a read-only file opens and gets its warning below. This
                ' open is the real existence and availability test.
                fileSteamtemp = File.Open(fileInfoTemp.FullName, FileMode.Open, FileAccess.Read, FileShare.None)
                ' The stream is only a probe and no data is read. It is set to Nothing so Finally
                ' does not close it a second time.
                fileSteamtemp.Close()
                fileSteamtemp.Dispose()
                fileSteamtemp = Nothing

                'Una vez que compruebo (a lo bestia) que el fichero no esta en uso (ya sea lectura o escritura), tenemos:
                ' 1.- Que el fichero existe. Ya que si NO existiera, habría lanzado el error FileNotFoundException.
                ' 2.- Disponemos de un informacion válida, que podemos usar para los siguiente condicionantes.
                Me.NombreFicheroFileInfo = fileInfoTemp
                Me.NombreFicheroString = paramNombreFicheroString

                'Si vamos por aquí; 
                'El fichero existe. (Se ha podido hacer una apertura)
                ' 3.- Puedo extraer los atributos actuales del fichero.
                Me.ErrorAdd(ImplementacionINotifyDataErrorInfoSencilla2017.KeyMensajesErrorE.None, Me.NombreFicheroFileInfo, Nothing)

                'Preguntar si existe o no el fichero.
                If (fileInfoTemp.Exists = False) Then
                    Me.ErrorAdd(ImplementacionINotifyDataErrorInfoSencilla2017.KeyMensajesErrorE.FileNotFoundException, fileInfoTemp, Nothing)
                End If
                If (fileInfoTemp.Length = 0) Then
                    ' An empty file is logged as a warning only; it is still accepted.
                    Me.ErrorAdd(KeyMensajesErrorE.FileVacioWarning, fileInfoTemp, Nothing)
                End If

                If ((fileInfoTemp.Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly) Then
                    Me.ErrorAdd(KeyMensajesErrorE.FileAttributesReadOnly, fileInfoTemp, Nothing)
                End If

            Catch ex As System.ArgumentNullException
                ' ArgumentNullException must come before ArgumentException, because it derives
                ' from it.
                Me.ErrorAdd(KeyMensajesErrorE.ArgumentNullException, fileInfoTemp, ex)
            Catch ex As ArgumentException
                Me.ErrorAdd(KeyMensajesErrorE.ArgumentException, fileInfoTemp, ex)
            Catch ex As UnauthorizedAccessException
                ' Denied paths land here.
                Me.ErrorAdd(KeyMensajesErrorE.UnauthorizedAccessException, fileInfoTemp, ex)
            Catch ex As Security.SecurityException
                Me.ErrorAdd(KeyMensajesErrorE.SecurityException, fileInfoTemp, ex)
            Catch ex As PathTooLongException
                Me.ErrorAdd(KeyMensajesErrorE.PathTooLongException, fileInfoTemp, ex)
            Catch ex As IOException
                ' FileNotFoundException, DirectoryNotFoundException and sharing violations all
                ' derive from IOException and land here. PathTooLongException is caught above
                ' because it also derives from IOException.
                Me.ErrorAdd(KeyMensajesErrorE.IOException, fileInfoTemp, ex)
            Catch ex As NotSupportedException
                Me.ErrorAdd(KeyMensajesErrorE.NotSupportedException, fileInfoTemp, ex)
            Catch ex As Exception

                Me.ErrorAdd(KeyMensajesErrorE.Exception, fileInfoTemp, ex)
                ' Only unexpected exception types are rethrown, after being logged.
                Throw

            Finally
                'Por protocolo, cierro la lectora de fichero.
                'Cerramos el fileStream
                If (fileSteamtemp IsNot Nothing) Then
                    ' This runs only if an exception left the Try after the open and before the
                    ' stream was set to Nothing.
                    fileSteamtemp.Close()
                    fileSteamtemp.Dispose()
                    fileSteamtemp = Nothing
                End If

            End Try
            ' The return value is always False. Callers read the outcome from IsFileInfo and the
            ' stored file.
            Return False
            'FIN. Esta es mi comprobación.
        End Function

        ''' <summary>
        ''' Necesario a la hora de implementar una Interface
        ''' </summary>
        ''' <returns></returns>
        Public Function ToInforme() As String
            Return Me.ErrorDescripcionMultilinea
        End Function

#End Region

#Region "INTERFACE ICommand"

        ''' <summary>
        ''' Eventos de la interface ICommand.
        ''' </summary>
        Public Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged

        ''' <summary>
        ''' Se chequea si el parámetro se puede convertir en un nombre de fichero
        ''' </summary>
        ''' <param name="parameter">Path del fichero</param>
        ''' <returns>True si lo cumple el fichero (FullName)</returns>
        Public Function CanExecute(parameter As Object) As Boolean Implements System.Windows.Input.ICommand.CanExecute
            ' A Nothing parameter counts as executable. Execute then passes Nothing on, and it is
            ' logged with the ArgumentNullException key.
            Dim SeEjecutaBtn As Boolean = True

            If (parameter Is Nothing) Then
                SeEjecutaBtn = True
            Else

                If (CStr(parameter) Is Nothing) Then
                    SeEjecutaBtn = False
                End If
            End If

            If (Not Object.Equals(Me.campoCanExecuteAnterior, SeEjecutaBtn)) Then
                Me.campoCanExecuteAnterior = SeEjecutaBtn
                RaiseEvent CanExecuteChanged(Me, New EventArgs())
            End If
            Return SeEjecutaBtn

        End Function

        Private campoCanExecuteAnterior As Boolean = True

        ''' <summary>
        ''' Si todo es correcto se ejecuta el comprobando del nombre del fichero
        ''' </summary>
        ''' <param name="parameter">Nombre del fichero (fullname)</param>
        Public Sub Execute(parameter As Object) Implements System.Windows.Input.ICommand.Execute
            If (Me.CanExecute(parameter)) Then
                ' CStr applies Visual Basic conversion rules, so a non-string parameter must be
                ' convertible to String or the cast throws.
                Me.CompruebaSiEsUnFileInfo(CStr(parameter))
            End If
        End Sub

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
            ' The flag is set first, so repeated calls are ignored. This class has no fields of
            ' its own to clear here.
            If (Me.campoDisposedValueClasesDerivadas = False) Then
                ' [disposed] es una variable privada que cambiamos 
                ' su valor al iniciar  [DISPOSE] a True. 
                ' De esa forma si se invocase el mismo método dispose
                'De nuevo, ignoraría una segunda llamada. (Por protocolo)
                Me.campoDisposedValueClasesDerivadas = True

                ' Llamar a mi clase padre para limpiar recursos NO administrados
                MyBase.Dispose(True)

            End If
        End Sub
#End Region


    End Class
End Namespace
