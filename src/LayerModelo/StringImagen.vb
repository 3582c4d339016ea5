' Represents one image file for binding in a view: its path, pending new name, selection flag,
' EXIF values and WPF thumbnail. Each settable property stores a value and raises PropertyChanged
' only when the value differs from the current one, with the name supplied by CallerMemberName.
' The folder, base name and extension are derived from the path on first read and cached, and
' changing NombreFicheroString empties those caches. The copy constructor duplicates fields
' without raising events, and Dispose only marks the object and drops the cached strings.
Imports System.ComponentModel
Imports System.IO
Imports System.Windows.Media.Imaging

Namespace LayerModelo
<Serializable>
Public Class StringImagen
    Implements IDisposable
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Marker for "no new name assigned". It is the initial value of NombreConExtensionNuevo and
    ''' the value ColecccionDeFotos puts back.
    ''' </summary>
    Public Const NULL As String = "[NULL]"

    ''' <summary>
    ''' Full path as given; the three caches below are derived from it and emptied when it changes.
    ''' </summary>
    Private campoNombreFicheroString As String = String.Empty
    Private campoNombreConExtensionNuevo As String = NULL
    Private campoIsSelected As Boolean = False

    ''' <summary>
    ''' Holds the DateTime default until ExifFechaTomaImagen is set; the next two strings start as
    ''' Nothing, unlike the other EXIF strings.
    ''' </summary>
    Private campoExifFechaTomaImagen As DateTime
    Private campoExifEquipoModelo As String
    Private campoExifEquipoFabricante As String
    Private campoFechaCreacionImagen As DateTime
    ''' <summary>
    ''' Caches for Ruta, NombreSinExtension and Extension, where an empty value means not computed
    ''' yet.
    ''' </summary>
    Private campoRutaCarpetaPadre As String = String.Empty
    Private campoSoloNombreSinExtension As String = String.Empty
    Private campoExtension As String = String.Empty
    Private campoExifVelocidadISO As String = String.Empty
    Private campoExifTiempoExposicion As String = String.Empty
    Private campoExifValorApertura As String = String.Empty
    Private campoExifDistanciaFocal As String = String.Empty
    Private campoExifWidth As String = String.Empty
    Private campoExifHeight As String = String.Empty
    Private campoImagenMiniatura As BitmapImage
    Private campoDisposedValue As Boolean  ' To detect redundant calls

#Region "INotifyPropertyChanged"
    ''' <summary>
    ''' The class is Serializable, so without this the event's delegate field, and every subscriber
    ''' it holds, would be serialized with the item.
    ''' </summary>
    <NonSerialized()>
Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Propaga al subsistema de notificaciones de cmabios en alguna de las propiedades del objeto.
    '''   Llamar cada vez que se desee generar el evento de notificación.
    ''' </summary>
    Protected Sub OnPropertyChanged(<System.Runtime.CompilerServices.CallerMemberName()> Optional ByVal nombreDeLaPropiedadChanged As String = nothing)
        ' The handler is copied to a local before the Nothing check, so a handler removed between
        ' the check and the call cannot leave a Nothing delegate to invoke. A blank name raises
        ' nothing. PropertyChangedEvent is the hidden field Visual Basic generates for the event.
        Dim evento As System.ComponentModel.PropertyChangedEventHandler
        If String.IsNullOrWhiteSpace(nombreDeLaPropiedadChanged) = False Then
            evento = PropertyChangedEvent
            If evento IsNot Nothing Then
                evento(Me, New System.ComponentModel.PropertyChangedEventArgs(nombreDeLaPropiedadChanged))
            End If
        End If
    End Sub
#End Region


    Public Property NombreFicheroString() As String
        Get
            Return campoNombreFicheroString
        End Get
        Set(ByVal paramString As String)
            ' Emptying the caches makes the folder, name and extension recompute from the new path
            ' on their next read. Only NombreFicheroString itself is announced.
            If String.Equals(campoNombreFicheroString, paramString) = False Then
                campoNombreFicheroString = paramString
                campoRutaCarpetaPadre = String.Empty
                campoSoloNombreSinExtension = String.Empty
                campoExtension = String.Empty

                Me.OnPropertyChanged()
            End If
        End Set
    End Property

    Public Property NombreConExtensionNuevo As String
        Get
            Return campoNombreConExtensionNuevo
        End Get
        Set(paramNombreConExtensionNuevo As String)
            ' Shared String.Equals is ordinal and case-sensitive, so changing "A.jpg" to "a.jpg"
            ' counts as a change.
            If String.Equals(campoNombreConExtensionNuevo, paramNombreConExtensionNuevo) = False Then
                campoNombreConExtensionNuevo = paramNombreConExtensionNuevo
                Me.OnPropertyChanged()
            End If
        End Set
    End Property

    Public Property IsSelected As Boolean
        Get
            Return campoIsSelected
        End Get
        Set(paramIsSelected As Boolean)
            If Object.Equals(campoIsSelected, paramIsSelected) = False Then
                campoIsSelected = paramIsSelected
                Me.OnPropertyChanged()
            End If
        End Set
    End Property

    Public Property ExifFechaTomaImagen As DateTime
        Get
            Return campoExifFechaTomaImagen
        End Get
        Set(paramExifFechaTomaImagen As DateTime)
            ' DateTime.Equals compares ticks and ignores Kind, so the same tick count with a
            ' different Kind raises nothing.
            If DateTime.Equals(campoExifFechaTomaImagen, paramExifFechaTomaImagen) = False Then
                campoExifFechaTomaImagen = paramExifFechaTomaImagen
                Me.OnPropertyChanged()
            End If
        End Set
    End Property

    Public Property ExifEquipoModelo As String
        Get
            Return campoExifEquipoModelo
        End Get
        Set(paramEquipoModelo As String)
            If String.Equals(campoExifEquipoModelo, paramEquipoModelo) = False Then
                campoExifEquipoModelo = paramEquipoModelo
                Me.OnPropertyChanged()
            End If
        End Set
    End Property
    Public Property ExifEquipoFabricante As String
        Get
            Return campoExifEquipoFabricante
        End Get
        Set(paramExifEquipoFabricante As String)
            If String.Equals(campoExifEquipoFabricante, paramExifEquipoFabricante) = False Then
                campoExifEquipoFabricante = paramExifEquipoFabricante
                Me.OnPropertyChanged()
            End If
        End Set
    End Property

    Public Property ExifVelocidadISO As String
        Get
            Return campoExifVelocidadISO
        End Get
        Set(paramExifVelocidadISO As String)
            If String.Equals(campoExifVelocidadISO, paramExifVelocidadISO) = False Then
                campoExifVelocidadISO = paramExifVelocidadISO
                Me.OnPropertyChanged()
            End If
        End Set
    End Property
    Public Property ExifTiempoExposicion As String
        Get
            Return campoExifTiempoExposicion
        End Get
        Set(paramExifTiempoExposicion As String)
            If String.Equals(campoExifTiempoExposicion, paramExifTiempoExposicion) = False Then
                campoExifTiempoExposicion = paramExifTiempoExposicion
                Me.OnPropertyChanged()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The property name differs from its field; bindings must use the property name, which is the
    ''' name the event carries.
    ''' </summary>
    Public Property ExifValorAperturaDiafragmaFNumber As String
        Get
            Return campoExifValorApertura
        End Get
        Set(paramValorAperturaDiafragmaFNumber As String)
            If String.Equals(campoExifValorApertura, paramValorAperturaDiafragmaFNumber) = False Then
                campoExifValorApertura = paramValorAperturaDiafragmaFNumber
                Me.OnPropertyChanged()
            End If
        End Set
    End Property
    Public Property ExifDistanciaFocal As String
        Get
            Return campoExifDistanciaFocal
        End Get
        Set(paramDistanciaFocal As String)
            If String.Equals(campoExifDistanciaFocal, paramDistanciaFocal) = False Then
                campoExifDistanciaFocal = paramDistanciaFocal
                Me.OnPropertyChanged()
            End If
        End Set
    End Property

    Public Property ExifWidth As String
        Get
            Return campoExifWidth
        End Get
        Set(paramExifWidth As String)
            If String.Equals(campoExifWidth, paramExifWidth) = False Then
                campoExifWidth = paramExifWidth
                Me.OnPropertyChanged()
            End If
        End Set
    End Property
    Public Property ExifHeight As String
        Get
            Return campoExifHeight
        End Get
        Set(paramExifHeight As String)
            If String.Equals(campoExifHeight, paramExifHeight) = False Then
                campoExifHeight = paramExifHeight
                Me.OnPropertyChanged()
            End If
        End Set
    End Property

    Public Property ImagenMiniatura As BitmapImage
        Get
            Return campoImagenMiniatura
        End Get
        Set(value As BitmapImage)
            ' BitmapImage is a DependencyObject, whose Equals is reference equality. Reassigning
            ' the same instance does nothing, while any new bitmap raises the event.
            If Object.Equals(campoImagenMiniatura, value) = False Then
                campoImagenMiniatura = value
                Me.OnPropertyChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The file's creation time, read when the item is made from a path; the copy constructor
    ''' copies it.
    ''' </summary>
    Public ReadOnly Property FechaCreacionImagen As DateTime
        Get
            Return campoFechaCreacionImagen
        End Get
    End Property

    Public ReadOnly Property Ruta As String
        Get
            ' Computed once and cached. A blank path leaves it empty, and it is retried on each
            ' read. "C:\Fotos\a.jpg" gives "C:\Fotos", which becomes "C:\Fotos\"; a bare "a.jpg"
            ' gives "" and so becomes a lone separator.
            If campoRutaCarpetaPadre.Length = 0 AndAlso String.IsNullOrWhiteSpace(Me.NombreFicheroString) = False Then
                ' Reto, la razón el principio (estuve horas montándome un entuerto, por no controlar si el sistema no concatenaba automáticamente el separator char)
                campoRutaCarpetaPadre = Path.GetDirectoryName(Me.NombreFicheroString)
                ' Same trailing-separator rule as ColecccionDeFotos uses for its folder, so both
                ' paths take the same form.
                If campoRutaCarpetaPadre.EndsWith(Path.AltDirectorySeparatorChar) Then
                    campoRutaCarpetaPadre = campoRutaCarpetaPadre.Remove(campoRutaCarpetaPadre.Length - 1, 1)
                End If
                If Not campoRutaCarpetaPadre.EndsWith(Path.DirectorySeparatorChar) Then
                    campoRutaCarpetaPadre = campoRutaCarpetaPadre & Path.DirectorySeparatorChar
                End If
            End If

            Return campoRutaCarpetaPadre
        End Get
    End Property

    Public ReadOnly Property NombreSinExtension As String
        Get
            ' GetFileName drops the folder, then only the last extension is removed:
            ' "C:\Fotos\a.b.jpg" gives "a.b". A name like ".jpg" gives "" and is recomputed on
            ' each read.
            If campoSoloNombreSinExtension.Length = 0 AndAlso String.IsNullOrWhiteSpace(Me.NombreFicheroString) = False Then
                Dim soloNombreFichero As String = Path.GetFileName(Me.NombreFicheroString)
                campoSoloNombreSinExtension = Path.GetFileNameWithoutExtension(soloNombreFichero)
            End If
            Return campoSoloNombreSinExtension
        End Get
    End Property

    Public ReadOnly Property Extension As String
        Get
            ' Path.GetExtension already includes the dot (".jpg"). It returns "" when there is no
            ' extension, and that stays "", so "C:\Fotos\foto" gives "foto".
            If campoExtension.Length = 0 AndAlso String.IsNullOrWhiteSpace(Me.NombreFicheroString) = False Then
                ' Keeps the case written in the path: "IMG.JPG" gives ".JPG".
                campoExtension = Path.GetExtension(Me.NombreFicheroString)
                If campoExtension.Length > 0 AndAlso campoExtension.StartsWith(".") = False Then
                    campoExtension = "." & campoExtension
                End If
            End If

            Return campoExtension
        End Get
    End Property

    ''' <summary>
    ''' Devuelve el nombre del fichero completo (nombre base + extension, con sus puntos correspondientes)
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property NombreConExtension As String
        Get
            ' Joined from the two cached parts on each read: "C:\Fotos\IMG_01.JPG" gives
            ' "IMG_01.JPG".
            Return $"{Me.NombreSinExtension}{Me.Extension}"
        End Get
    End Property

    ''' <summary>
    ''' The property setter raises PropertyChanged, but no handler can be attached yet. The creation
    ''' time is read from disk only here, and a Nothing path makes GetCreationTime throw.
    ''' </summary>
    Public Sub New(paramNombreFicheroString As String)
        NombreFicheroString = paramNombreFicheroString
        campoFechaCreacionImagen = File.GetCreationTime(paramNombreFicheroString)
    End Sub
    ''' <summary>
    ''' Copies fields directly, so no event is raised, the source's handlers are not carried over,
    ''' and the disposed flag starts False. The thumbnail reference is shared with the source, and
    ''' the copied caches avoid recomputation.
    ''' </summary>
    Public Sub New(paramStringImagen As StringImagen)
        With paramStringImagen
            Me.campoExifDistanciaFocal = .campoExifDistanciaFocal
            Me.campoExifEquipoFabricante = .campoExifEquipoFabricante
            Me.campoExifEquipoModelo = .campoExifEquipoModelo
            Me.campoExifFechaTomaImagen = .campoExifFechaTomaImagen
            Me.campoExifHeight = .campoExifHeight
            Me.campoExifTiempoExposicion = .campoExifTiempoExposicion
            Me.campoExifValorApertura = .campoExifValorApertura
            Me.campoExifVelocidadISO = .campoExifVelocidadISO
            Me.campoExifWidth = .campoExifWidth
            Me.campoNombreConExtensionNuevo = .campoNombreConExtensionNuevo
            Me.campoNombreFicheroString = .campoNombreFicheroString

            Me.campoImagenMiniatura = .campoImagenMiniatura
            Me.campoIsSelected = .campoIsSelected

            Me.campoExtension = .campoExtension
            Me.campoFechaCreacionImagen = .FechaCreacionImagen
            Me.campoSoloNombreSinExtension = .campoSoloNombreSinExtension
            Me.campoRutaCarpetaPadre = .campoRutaCarpetaPadre
        End With
    End Sub

    Public Shared Function Create(ByVal paramNombreFicheroString As String) As StringImagen
        Return New StringImagen(paramNombreFicheroString)
    End Function

    ''' <summary>
    ''' Wherever the item is turned into text, it shows as its file name with extension.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return NombreConExtension
    End Function

    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return campoDisposedValue
        End Get
    End Property

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
        ' The flag is set first, so a second call does nothing. Only the three cached strings are
        ' released, and the thumbnail and the other fields keep their values.
        If Not Me.campoDisposedValue Then
            Me.campoDisposedValue = True
            Me.campoRutaCarpetaPadre = Nothing
            Me.campoSoloNombreSinExtension = Nothing
            Me.campoExtension = Nothing
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' No cambiar este código.  Poner el código de limpieza en el Dispose(paramQuienMeLLama As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

End Class
End Namespace
