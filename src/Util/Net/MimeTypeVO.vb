Namespace Util.Net
    ''' <summary>
    ''' Clase para encapsular un "KeyPair" (Extension, Mime)
    ''' </summary>
    <Serializable()> _
    Friend Class MimeTypeVO
        Implements IDisposable

#Region "Implementacion de IDisposable"
        ''' <summary>
        ''' Set to True by the first Dispose call and never reset; read back through IsDisposed.
        ''' </summary>
        Private _disposedValue As Boolean

#End Region


#Region "PROPIEDADES DE LA CLASE (Properties)"

        'Se usan propiedades Autoimplementadas por defecto.
        'Porque en el MODEL de la clase no hay validaciones de datos* (u otros métodos)
        'El que tiene que validar los datos antes de pasarlo a esta clase es la capa SuperiorCliente.s
#Region "Extension"
        Public Property Extension As String

#End Region

#Region "CadenaMime"
        Public Property CadenaMime As String

#End Region

#End Region

#Region "CONSTRUCTOR/DESTRUCTOR DE LA CLASE (Constructors/destructors)"
        ''' <summary>
        ''' Constructor por defecto
        ''' </summary>
        ''' <param name="valorExtension">Extension validas</param>
        ''' <param name="valorCadenaMime">Cadena Mime correspondiente</param>
        Public Sub New(valorExtension As String, valorCadenaMime As String)
            Me.Extension = valorExtension
            Me.CadenaMime = valorCadenaMime
        End Sub

#End Region


#Region "Properties-ReadOnly"

        ''' <summary>
        ''' Devuelve el tipoMime principal.
        ''' Ej: image; audio, video, etc.
        ''' </summary>
        Public ReadOnly Property TipoMimePrincipal As String
            Get
                ' Nothing, blank or slash-less strings all give an empty string, so callers never
                ' receive Nothing from this property.
                Dim valorRetorno As String = String.Empty

                'Primero chequeamos que no hay ninguna anormalidad
                If Not String.IsNullOrWhiteSpace(CadenaMime) Then

                    'Este debe tener una barra (/)
                    Dim indexBarra As Integer = -1
                    ' Only the first slash counts. For example, "image/jpeg" has its slash at
                    ' index 5, so Substring(0, 5) gives "image".
                    indexBarra = CadenaMime.IndexOf("/") 'Por si viene algún valor raro. Image/wdp
                    If (indexBarra <> -1) Then
                        valorRetorno = CadenaMime.Substring(0, indexBarra)
                    End If
                End If
                Return valorRetorno
            End Get

        End Property

        ''' <summary>
        ''' SubTipo de mime
        ''' </summary>
        Public ReadOnly Property SubTipoMime As String
            Get
                Dim valorRetorno As String = String.Empty
                'Primero chequeamos que no hay ninguna anormalidad
                If Not String.IsNullOrWhiteSpace(CadenaMime) Then
                    'Este debe tener una barra (/)
                    Dim indexBarra As Integer = -1
                    indexBarra = CadenaMime.IndexOf("/") 'Por si viene algún valor raro. Image/wdp
                    If (indexBarra <> -1) Then
                        ' For example, "image/jpeg" has length 10 and its slash at 5, so
                        ' Substring(6, 4) gives "jpeg". A trailing slash gives an empty subtype.
                        valorRetorno = CadenaMime.Substring(indexBarra + 1, CadenaMime.Length - indexBarra - 1)
                    End If
                End If
                Return valorRetorno
            End Get
        End Property


#End Region


#Region "Implementacion de IDisposable"

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return Me._disposedValue
            End Get
        End Property

        ''' <summary>
        ''' Implementacion del patrón dispose
        ''' </summary>
        ''' <param name="disposing">Indica si lo invoca un cliente, o, si es una llamada indirecta (Un flujo FINALIZE) </param>
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' The flag is set before the cleanup, so a second Dispose call does nothing. The
            ' cleanup is the same whether disposing is True or False.
            If (Me._disposedValue = False) Then
                Me._disposedValue = True

                'Liberamos los datos de la clase
                If Not CadenaMime Is Nothing Then
                    ' After Dispose both values are Nothing, so TipoMimePrincipal and SubTipoMime
                    ' return empty strings from then on.
                    CadenaMime = Nothing
                End If
                If Not Me.Extension Is Nothing Then
                    Me.Extension = Nothing
                End If
            End If
        End Sub


        ''' <summary>
        ''' En este caso, vamos a permitir que se pueda liberar el objeto - antes de que sea destruido
        ''' por el recolector de basura.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            'Como le estoy liberando yo directamente con parámetro True,
            'le decimos al recolector que no moleste. Yo mismo liberaré este objeto
            System.GC.SuppressFinalize(Me)
        End Sub


#End Region


    End Class
End Namespace
