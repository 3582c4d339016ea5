Imports System.Globalization
Imports System.IO
Imports System.Reflection

''' <summary>
''' Wraps a FileInfo and rebuilds path parts from it. Every getter returns a default while no
''' FileInfo is set, which is the case after CreateNew or Dispose.
''' </summary>
<Obsolete("Usar la clase [StringToFileInfoConvertRules]")>
Public Class WrapperFileInfo
    Implements IDisposable

    ''' <summary>
    ''' Esta variable es la Simulación de la Variable de entrada que estaría en la capa modelo
    ''' </summary>
    ''' <remarks></remarks>
    Private _objFileInfoContenido As FileInfo

    Public Property FileInfo() As FileInfo
        Get
            Return Me._objFileInfoContenido
        End Get
        Set(ByVal value As FileInfo)
            ' The setter never accepts Nothing, so once the field is set only Dispose clears it.
            If value Is Nothing Then
                Throw New ArgumentNullException("FileInfo", "El objeto File Info tiene un valor [Nothing]")
            End If
            Me._objFileInfoContenido = value
        End Set
    End Property

    ''' <summary>
    ''' ruta en la que se encuentra la foto 
    ''' </summary>
    Public ReadOnly Property Ruta() As String
        Get
            If Me._objFileInfoContenido Is Nothing Then
                Return String.Empty
            End If
            Dim rutaFileInfo = Me._objFileInfoContenido.DirectoryName
            ' The result always ends in a separator. For example, "C:\Fotos" becomes "C:\Fotos\",
            ' and a root such as "C:\" is left as is.
            If rutaFileInfo.EndsWith(Path.DirectorySeparatorChar) = False Then
                rutaFileInfo += Path.DirectorySeparatorChar
            End If

            Return rutaFileInfo

        End Get
    End Property

    ''' <summary>
    ''' Devuelve el nombre sin extensión del fichero
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property NombreSinExtension() As String

        Get
            If Me._objFileInfoContenido Is Nothing Then
                Return String.Empty
            End If

            Return Path.GetFileNameWithoutExtension(Me._objFileInfoContenido.Name)
        End Get
    End Property

    Public ReadOnly Property Extension() As String
        Get
            If Me._objFileInfoContenido Is Nothing Then
                Return String.Empty
            End If
            Dim strNombreExtTemp = Me._objFileInfoContenido.Extension
            ' FileInfo.Extension includes the dot or is empty. A file with no extension gives ""
            ' here, so NombreConExtension matches the real name, e.g. "leeme".
            If strNombreExtTemp.Length > 0 AndAlso strNombreExtTemp.StartsWith(".") = False Then
                strNombreExtTemp = "." & strNombreExtTemp
            End If
            Return strNombreExtTemp
        End Get
    End Property


    Public ReadOnly Property NombreConExtension() As String
        Get
            Return String.Format("{0}{1}", Me.NombreSinExtension, Me.Extension)
        End Get
    End Property

    Public ReadOnly Property FullName() As String
        Get
            ' Built from the parts rather than from FileInfo.FullName. For example, "C:\Fotos\"
            ' and "a.jpg" give "C:\Fotos\a.jpg".
            Return Path.Combine(Me.Ruta, Me.NombreConExtension)
        End Get
    End Property

    Public ReadOnly Property Name() As String
        Get
            Return Me.NombreConExtension
        End Get
    End Property

    Public ReadOnly Property DateCreationTimeUtc() As Date
        Get
            If Me._objFileInfoContenido Is Nothing Then
                ' Without a file this returns the current local time, not a UTC value.
                Return Date.Now
            End If
            Return Me._objFileInfoContenido.CreationTimeUtc
        End Get
    End Property
    Public ReadOnly Property Length() As Long
        Get
            If Me._objFileInfoContenido Is Nothing Then
                Return 0
            End If
            ' FileInfo.Length throws FileNotFoundException if the file no longer exists.
            Return Me._objFileInfoContenido.Length
        End Get
    End Property

    ''' <summary>
    ''' Devuelve un objeto FileInOriginal
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub New()
        ' Ponemos a nulo todas las variables
        Me._objFileInfoContenido = Nothing

    End Sub


    Public Shared Function CreateNew() As WrapperFileInfo
        Return New WrapperFileInfo()
    End Function

    Public Sub New(ByVal pfileInfo As FileInfo)
        ' Ponemos a nulo todas las variables
        Me._objFileInfoContenido = Nothing

        Me.FileInfo = pfileInfo

    End Sub

    ''' <summary>
    ''' Constructor para hacer copias de un objeto de este tipo
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal ObjCopiaUnafoto As WrapperFileInfo)

        ' Ponemos a nulo todas las variables
        Me._objFileInfoContenido = Nothing
        ' Shares the same FileInfo instance rather than a copy. A source with no FileInfo makes
        ' the setter throw ArgumentNullException.
        Me.FileInfo = ObjCopiaUnafoto.FileInfo

    End Sub

    Public Overrides Function ToString() As String
        If Me._objFileInfoContenido Is Nothing Then
            Return MyBase.ToString
        End If

        Return Me.NombreConExtension
    End Function

    ''' <summary>
    ''' Devuelve el valor de todos los datos de la clase
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function ToInforme() As String
        Using sw As New StringWriter(CultureInfo.CurrentCulture)
            sw.WriteLine("----")
            ' DeclaringType is the class that declares this method, so derived types also report
            ' WrapperFileInfo.
            sw.WriteLine("Clase [{0}]", MethodBase.GetCurrentMethod.DeclaringType.Name)
            sw.WriteLine("Datos de esta clase")
            sw.WriteLine("------------------------------------")
            sw.WriteLine("[{0,-25}] - {1}", "Fecha local ", Date.Now.ToString("F"))
            If Me._objFileInfoContenido Is Nothing Then
                sw.WriteLine("[{0,-25}] - {1}", "ObjFileInfoContenido", "[WARNING] - Tiene un valor [Nothing]")
            Else
                sw.WriteLine("[{0,-25}] - {1}", "ObjFileInfoContenido", "Tiene un valor BUENO")
            End If

            sw.WriteLine("----")
            sw.WriteLine("[{0, -25}] - {1}", "Ruta", Me.Ruta)
            sw.WriteLine("[{0, -25}] - {1}", "NombreSinExtension", Me.NombreSinExtension)
            sw.WriteLine("[{0, -25}] - {1}", "Extension", Me.Extension)
            sw.WriteLine("[{0, -25}] - {1}", "NombreConExtension", Me.NombreConExtension)
            sw.WriteLine("[{0, -25}] - {1}", "DateCreationTimeUtc", Me.DateCreationTimeUtc)
            sw.WriteLine("[{0, -25}] - {1}", "Length", Me.Length)

            sw.WriteLine("[{0, -25}] - {1}", "FullName", Me.FullName)
            sw.WriteLine("[{0, -25}] - {1}", "Name", Me.Name)
            sw.WriteLine("[{0, -25}] - {1}", "ToString", Me.ToString)
            sw.Flush()
            Return sw.ToString
        End Using

    End Function
#Region "Patrón Dispose"

    Private _disposedValue As Boolean

    Public ReadOnly Property IsDisposed() As Boolean
        Get
            Return Me._disposedValue
        End Get
    End Property


    Protected Overridable Sub Dispose(ByVal quienMeLLama As Boolean)

        If Not Me._disposedValue Then
            ' Marked before cleanup, so repeated calls do nothing. Only the reference is dropped
            ' and no file handle is held. After Dispose the getters return their defaults.
            Me._disposedValue = True

            If quienMeLLama AndAlso (Me._objFileInfoContenido Is Nothing = False) Then
                ' liberar recursos que yo mismo he creado
                ' en este caso hay que vaciar la variable FileInfo 
                Me._objFileInfoContenido = Nothing
            End If

        End If
    End Sub

    ' Visual Basic agrega este código para implementar correctamente el patrón Disposable.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' No cambie este código. Coloque el código de limpieza en Dispose(ByVal quienMeLLama As Boolean).
        Me.Dispose(True)
        ' This class declares no finalizer. The call keeps the standard pattern for derived types
        ' that add one.
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
