Imports System.Reflection

''' <summary>
''' ''' Clase que permite recuperar los datos de la versión del programa. <br></br>
''' En el 'Editor AssemblyInfo.vb' hay que desactivar en la sección 'Versión' las versiones automáticas, dejar solo '_____._____' <br></br>
''' y poner un '**' para que ponga por defecto los seis dígitos en el 'BUILD' Y el 'REVISION',<br></br>
''' o cambiarlo por el año en cuatro dígitos y cuatro dígitos, por ejemplo 2016.2212 Para enero 22, 2016 (añomesdia)<br></br>
''' Poner false en el [CLS-Compliant]<br></br>
''' Se usa para ello LOS DOS DÍGITOS DEL 'Produc versión'
''' Versión. Formato '__________.______-____-PreRelease-Prolongador<br></br>
''' Uso:<br></br>
''' Mainwindows.Load ... <br></br>
''' Dim versionInfo = New GetVersionInfo<br></br>
''' titulo = String.Format("{0} - Versión: {1} - Compilada: {2}", Me, versionInfo.VersionDosCifras, versionInfo.FechaCompilacion)<br></br>
''' Sin el 'Using ... End Using' o el 'Dispose', es :<br></br>
''' Mainwindows.Load ...<br></br>
''' Dim versionInfo = New GetVersionInfo("titulo X")<br></br>
''' Dim title1 = versionInfo.GetNombreVersionFechaCompilacion<br></br>
''' Dim title2 = String.Format("{0} Versión - Compilada: {1}{2}", Me, versionInfo.VersionDosCifras, versionInfo.FechaCompilacion)<br></br>
''' versiondosCifras = versionInfo.VersionDosCifras <br></br>
''' </summary>
''' <remarks>''' 
''' DESACTIVAR EN EL 'Editor AssemblyInfo.vb' 'las versiones automáticas, dejar solo <br></br>
''' '_____._____' y poner un '**' para que ponga por defecto los seis dígitos del 'BUILD' Y el 'REVISION',
''' o cambiarlo por el año en cuatro dígitos y cuatro dígitos, por ejemplo 2016.2212 Para enero 22, 2016 (añomesdia)<br></br>
''' Poner false en el  [CLS-Compliant] <br></br>
''' Ejemplo <br></br>
''' Para cambiar el título de la ventana<br></br>
''' Esta línea da el resultado de: ' "MiNombre - Versión: 2016.1111 - Compilada: 2016/01/26"    ← "Versión compilada"<br></br>
''' Utilizar la siguiente línea solamente, si no se va a hacer más uso de las cadenas y el 'using ' 'End Using' y 'Dispose()' automáticamente. <br></br>
''' Una instancia con  'Dim versionInfo = New GetVersionInfo()' <br></br>
''' </remarks>
Public Class GetVersionInfo
    Implements IDisposable

    ''' <summary>
    ''' Título de la ventana o dejar en blanco para que coja el nombre del .exe
    ''' </summary>
    ''' <remarks>Guarda aquí el valor.</remarks>
    Private _TituloVentana As String = String.Empty
    Public ReadOnly Property TituloVentana() As String
        Get
            Return _TituloVentana
        End Get
    End Property

    Private _NombreEnsamblado As String = String.Empty
    Public ReadOnly Property NombreEnsamblado() As String
        Get
            Return _NombreEnsamblado
        End Get
    End Property

    ''' <summary>
    ''' Versión en formato de dos cifras.
    ''' </summary>
    ''' <remarks>Guarda aquí el valor.</remarks>
    Private _VersionDosCifras As String = String.Empty
    Public ReadOnly Property VersionDosCifras() As String
        Get
            Return _VersionDosCifras
        End Get
    End Property

    ''' <summary>
    ''' Fecha.
    ''' </summary>
    ''' <remarks>Guarda aquí el valor.</remarks>
    Private _FechaCompilacion As String = String.Empty
    Public ReadOnly Property FechaCompilacion() As String
        Get
            Return _FechaCompilacion
        End Get
    End Property

    ''' <summary>
    ''' Creamos una cadena con el título de la ventana, la versión y la fecha de compilación.
    ''' </summary>
    Public Sub New()
        calculosNew(String.Empty)
    End Sub

    ''' <summary>
    ''' Creamos una cadena con el título de la ventana, la versión y la fecha de compilación.
    ''' </summary>
    Public Sub New(tituloVentana As String)
        calculosNew(tituloVentana)
    End Sub

    ''' <summary>
    ''' Shared by both constructors, so the fallback title and the version strings are worked out
    ''' the same way whichever one is used.
    ''' </summary>
    Private Sub calculosNew(tituloVentana As String)
        ' Takes the file name of the module that holds this class and strips the extension, so a
        ' module named App.exe stores App.
        _NombreEnsamblado = System.IO.Path.GetFileNameWithoutExtension(MethodBase.GetCurrentMethod().Module.Name)
        ' A title that is Nothing, empty or only whitespace falls back to the module name, so
        ' TituloVentana is never blank before Dispose.
        If String.IsNullOrWhiteSpace(tituloVentana) Then
            _TituloVentana = NombreEnsamblado
        Else
            _TituloVentana = tituloVentana
        End If

        ' Reads the version of the assembly that contains this class, not that of whichever
        ' assembly creates the instance.
        Dim vers = Assembly.GetExecutingAssembly().GetName().Version
#Region "Calcula la fecha de compilación a partir de la del BUILD"
        ' Build is read as a count of days after 1 January 2000, the same base the automatic "*"
        ' build number uses. Build 6000 gives 2016/06/05. A hand-typed Build gives whatever date
        ' that count lands on, and an undefined Build (-1) gives 1999/12/31.
        Dim fc = New Date(2000, 1, 1).AddDays(vers.Build) ' se le montan los días al 1/1/2000

#End Region
        ' Major and Minor: version 3.1.6000.20000 gives "3.1".
        _VersionDosCifras = String.Format("{0}.{1}", vers.Major, vers.Minor)
        ' Built from the numeric parts, so the separator is always "/" and the fields are
        ' zero-padded whatever the current culture, e.g. 2016/06/05.
        _FechaCompilacion = String.Format("{0:0000}/{1:00}/{2:00}", fc.Year, fc.Month, fc.Day)
    End Sub

    ''' <summary>
    ''' Obtenemos el Título completo de la ventana
    ''' </summary>
    Public ReadOnly Property GetNombreVersionFechaCompilacion() As String
        Get
            ' After Dispose the fields are Nothing, and String.Format writes them as empty text
            ' rather than failing.
            Return String.Format("{0} - Versión: {1} - Compilada: {2}", TituloVentana, VersionDosCifras, FechaCompilacion)
        End Get
    End Property

    ''' <summary>
    ''' Obtenemos el Título completo de la ventana 
    ''' </summary>
    Public ReadOnly Property GetVersionFechaCompilacion() As String
        Get
            ' Same text as GetNombreVersionFechaCompilacion without the leading window title.
            Return String.Format("Versión: {0} - Compilada: {1}", VersionDosCifras, FechaCompilacion)
        End Get
    End Property

    Private _disposedValue As Boolean ' Para detectar llamadas redundantes

    ''' <summary>
    ''' No quita interés la verdad.. pero.. para ir practicándolo. <br></br>
    ''' Disposed is a property that is hidden from you and you need to implement the IDisposable interface into your class. 
    ''' The Dispose method that you know is used to free your unmanaged resources.
    ''' This method cannot be used to free your managed resources directly, 
    ''' as they are handled by the Garbage Collector as indeed they should be. 
    ''' The reason for this is that while your object may be out of scope, 
    ''' other objects could still be using it.
    ''' But, to address your question about how to determine if an object has been 'Disposed' of : 
    ''' you need to use your Dispose method to set your managed resources to 'nothing'. 
    ''' This will then mark them for collection when the Garbage Collector runs and indeed tell you that your object is now 'Disposed'.
    ''' So if you call dispose on your object the destructor will be called at some point and set all your managed resource to nothing.
    ''' See When is a Dispose() method really needed within a Class? for more info about when to use it correctly.
    ''' https://www.experts-exchange.com/questions/27719600/Check-if-an-object-has-been-disposed.html
    ''' </summary>
    ReadOnly Property IsDisposed As Boolean
        Get
            ' Becomes True on the first Dispose call and never goes back to False.
            Return _disposedValue
        End Get
    End Property

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Only the first call clears the fields, and later calls do nothing. The disposing
        ' argument is not checked, so the fields are cleared either way.
        If Not Me._disposedValue Then
            Me._disposedValue = True
            ' From here on the four string properties return Nothing instead of the empty strings
            ' they start with.
            Me._FechaCompilacion = Nothing
            Me._NombreEnsamblado = Nothing
            Me._TituloVentana = Nothing
            Me._VersionDosCifras = Nothing
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' No cambie este código; coloque el código de limpieza en Dispose(disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

End Class
