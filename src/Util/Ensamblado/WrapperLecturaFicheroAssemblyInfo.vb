#Region " Option "

Option Explicit On
Option Strict On
Option Infer Off

#End Region

#Region " Imports "

Imports System
Imports System.Diagnostics
Imports System.Globalization
Imports System.IO
Imports System.Reflection

#End Region

Namespace Util.Ensamblado

    ''' <summary>
    ''' Envoltorio (wrapper) de acceso a la información 
    ''' de los metadatos del asamblado en Ejecución
    ''' </summary>
    Public Class WrapperLecturaFicheroAssemblyInfo
        Implements IDisposable


#Region "Miembros "
        Private _ensambladoEnEjecucion As Reflection.Assembly = Nothing
        Private _fileVersionInfo As FileVersionInfo = Nothing
        Private _isDisposed As Boolean
#End Region

#Region " Constructor(es)"

        Public Sub New()
            Me.New(System.Reflection.Assembly.GetExecutingAssembly())
        End Sub

        ''' <summary>
        ''' Inicializa una nueva instancia de la clase <see cref=" WrapperLecturaFicheroAssemblyInfo" />
        ''' </summary>
        Public Sub New(ByVal ensambladoEnEjecucion As Assembly)
            _ensambladoEnEjecucion = ensambladoEnEjecucion
            Try
                If _fileVersionInfo Is Nothing Then
                    _fileVersionInfo = FileVersionInfo.GetVersionInfo(_ensambladoEnEjecucion.Location)
                End If
            Catch ex As Exception
                Throw
            End Try
        End Sub

#End Region

#Region " Propiedades "

        Private ReadOnly Property AccesoFileVersionInfo As FileVersionInfo
            Get
                Try
                    If _fileVersionInfo Is Nothing Then
                        _fileVersionInfo = FileVersionInfo.GetVersionInfo(_ensambladoEnEjecucion.Location)
                    End If
                Catch ex As Exception
                    Throw
                End Try
                Return _fileVersionInfo
            End Get
        End Property

        ''' <summary>
        ''' Obtener el valor del atributo Title para el Asembly
        ''' </summary>
        Public ReadOnly Property AssemblyTitle() As String
            Get
                Return AccesoFileVersionInfo.FileDescription
            End Get
        End Property

        ''' <summary>
        ''' Obtener el valor del atributo Description para el Ensamblado
        ''' </summary>
        Public ReadOnly Property AssemblyDescription() As String
            Get
                Return AccesoFileVersionInfo.Comments
            End Get
        End Property

        ''' <summary>
        ''' Obtener el valor del atributo Company para el Ensamblado
        ''' </summary>
        Public ReadOnly Property AssemblyCompany() As String
            Get
                Return AccesoFileVersionInfo.CompanyName
            End Get
        End Property

        ''' <summary>
        ''' Obtener el valor del atributo Copyright para el Ensamblado
        ''' </summary>
        Public ReadOnly Property AssemblyCopyright() As String
            Get
                Return AccesoFileVersionInfo.LegalCopyright
            End Get
        End Property

        ''' <summary>
        ''' Obtener el valor del atributo Trademark para el Ensamblado
        ''' </summary>
        Public ReadOnly Property AssemblyTrademark() As String
            Get
                Return AccesoFileVersionInfo.LegalTrademarks
            End Get
        End Property

        ''' <summary>
        ''' Obtener el valor del atributo Version para el ensamblado
        ''' </summary>
        Public ReadOnly Property AssemblyFileVersion() As String
            Get
                Return AccesoFileVersionInfo.FileVersion
            End Get
        End Property

        ''' <summary>
        ''' Obtienes el valor de la propiedad <see cref=" FileVersionInfo.FileMajorPart"/>
        ''' </summary>
        Public ReadOnly Property AssemblyFileVersionFileMajorPart() As String
            Get
                Return AccesoFileVersionInfo.FileMajorPart.ToString(CultureInfo.CurrentCulture)
            End Get
        End Property

        ''' <summary>
        ''' Obtienes el valor de la propiedad <see cref=" FileVersionInfo.FileMinorPart"/>
        ''' </summary>
        Public ReadOnly Property AssemblyFileVersionFileMinorPart() As String
            Get
                Return AccesoFileVersionInfo.FileMinorPart.ToString(CultureInfo.CurrentCulture)
            End Get
        End Property

        ''' <summary>
        ''' Obtienes el valor de la propiedad <see cref=" FileVersionInfo.FileBuildPart"/>
        ''' </summary>
        Public ReadOnly Property AssemblyFileVersionFileBuildPart() As String
            Get
                Return AccesoFileVersionInfo.FileBuildPart.ToString(CultureInfo.CurrentCulture)
            End Get
        End Property

        ''' <summary>
        ''' Obtienes el valor de la propiedad <see cref=" FileVersionInfo.FilePrivatePart"/>
        ''' </summary>
        Public ReadOnly Property AssemblyFileVersionFilePrivatePart() As String
            Get
                Return AccesoFileVersionInfo.FilePrivatePart.ToString(CultureInfo.CurrentCulture)
            End Get
        End Property

        ''' <summary>
        ''' Compone la versión del Ensambladjo con los dos primeros numeros
        ''' </summary>
        ''' <returns>Retorna la versión formada con los dos primeros números </returns>
        Public ReadOnly Property ToStringVersionDosCifras() As String
            Get
                Return String.Format(CultureInfo.CurrentCulture,
                                     "V.: {0}.{1}",
                                     Me.AssemblyFileVersionFileMajorPart,
                                     Me.AssemblyFileVersionFileMinorPart)
            End Get
        End Property

        ''' <summary>
        ''' Compone la versión del Ensambladjo con las cuatro cifras 
        ''' </summary>
        ''' <returns>Retorna la versión formada con las cuatro cifras</returns>
        Public ReadOnly Property ToStringVersionCuatroCifras() As String
            Get
                Return String.Format(CultureInfo.CurrentCulture,
                                     "V.: {0}.{1}.{2}.{3}",
                                     Me.AssemblyFileVersionFileMajorPart,
                                     Me.AssemblyFileVersionFileMinorPart,
                                     Me.AssemblyFileVersionFileBuildPart,
                                     Me.AssemblyFileVersionFilePrivatePart)
            End Get
        End Property

#End Region


#Region " Métodos Públicos "

        ''' <summary>
        ''' Un simple informe de la información sobre el Assembly 
        ''' </summary>
        ''' <returns>El informe </returns>
        Public Function ToInforme() As String

            Dim resultado As String
            Using sw As New StringWriter(CultureInfo.CurrentCulture)

                sw.WriteLine(" ")
                sw.WriteLine("------------------------------------")
                sw.WriteLine(" ### Informacion del AssemblyInfo ###")
                sw.WriteLine("{0,-16} [{1,-20}Z]", "Fecha UTC ", DateTime.UtcNow)
                sw.WriteLine("{0,-16} [{1}]", "Fecha local ", DateTime.Now.ToString("F"))
                sw.WriteLine(" ")
                sw.WriteLine("{0,-16} [{1}]", "AssemblyTitle", Me.AssemblyTitle)
                sw.WriteLine("{0,-16} [{1}]", "AssemblyDescription", Me.AssemblyDescription)
                sw.WriteLine("{0,-16} [{1}]", "AssemblyCompany", Me.AssemblyCompany)
                sw.WriteLine("{0,-16} [{1}]", "AssemblyCopyright", Me.AssemblyCopyright)
                sw.WriteLine("{0,-16} [{1}]", "AssemblyTrademark", Me.AssemblyTrademark)

                sw.WriteLine(" ")
                sw.WriteLine("{0,-16} [{1}]", "AssemblyFileVersion", Me.AssemblyFileVersion)
                sw.WriteLine("{0,-16} [{1}]", "AssemblyFileVersionFileMajorPart", Me.AssemblyFileVersionFileMajorPart)
                sw.WriteLine("{0,-16} [{1}]", "AssemblyFileVersionFileMinorPart", Me.AssemblyFileVersionFileMinorPart)
                sw.WriteLine("{0,-16} [{1}]", "AssemblyFileVersionFileBuildPart", Me.AssemblyFileVersionFileBuildPart)
                sw.WriteLine("{0,-16} [{1}]", "AssemblyFileVersionFilePrivatePart", Me.AssemblyFileVersionFilePrivatePart)

                sw.WriteLine(" ")
                sw.WriteLine("{0,-16} [{1}]", "ToStringVersionDosCifras", Me.ToStringVersionDosCifras)
                sw.WriteLine("{0,-16} [{1}]", "ToStringVersionCuatroCifras", Me.ToStringVersionCuatroCifras)

                sw.WriteLine(" ")
                sw.WriteLine("' / Eof informe ")
                sw.WriteLine(" ")

                sw.Flush()
                resultado = sw.ToString
            End Using

            Return resultado

        End Function

#End Region

#Region " IDisposable "

        ''' <summary>
        ''' Realiza los objetos administrados. 
        ''' </summary>
        Private Sub DisposeObjetosAdministrados()
            If Not (_fileVersionInfo Is Nothing) Then
                _fileVersionInfo = Nothing
            End If
            If Not (_ensambladoEnEjecucion Is Nothing) Then
                _ensambladoEnEjecucion = Nothing
            End If
        End Sub

        Public Property IsDisposed As Boolean
            Get
                Return _isDisposed
            End Get
            Private Set(value As Boolean)
                _isDisposed = value
            End Set
        End Property

        ''' <summary>
        ''' Destruye la instancia actual del Objeto que tiene encapsulado 
        ''' </summary>
        Protected Overrides Sub Finalize()
            Dispose(False)
            MyBase.Finalize()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' no cambiar este código. Poner el código de limpieza en el método Dispose(quienLLama As Boolean).
            Dispose(True)
        End Sub

        ''' <summary>
        ''' Controla realmente el destructor
        ''' </summary>
        ''' <param name="quienLLama">false si se llama desde el destructor. True en el resto de los casos</param>
        Protected Overridable Sub Dispose(ByVal quienLLama As Boolean)
            If IsDisposed Then Exit Sub

            Try

                If (quienLLama) Then
                    DisposeObjetosAdministrados()
                End If

            Finally
                IsDisposed = True
                GC.SuppressFinalize(Me)
            End Try

        End Sub
#End Region

    End Class

End Namespace
