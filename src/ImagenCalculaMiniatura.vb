' Builds a WPF thumbnail for an image file by acting as a command: a caller checks CanExecute with
' a FileInfo, calls Execute, then reads the result from GetImagenMiniatura. The constructor loads
' a fallback picture from the application's resources. That picture is the initial thumbnail and
' also the substitute whenever the argument is not a FileInfo or decoding fails. TamañoImagen is
' read at each Execute, so changing it affects only later thumbnails. Problems are reported
' through the inherited ErrorReset and ErrorAdd.
Imports System
Imports System.IO
Imports System.Windows.Input
Imports System.Windows.Interop
Imports System.Windows.Media.Imaging
Imports RenameImagenes2017.Util.Interfaces
Imports System.Drawing
Imports System.Drawing.Imaging

Public Class ImagenCalculaMiniatura
    Inherits ImplementacionINotifyDataErrorInfoSencilla2017
    Implements ICommand

    ''' <summary>
    ''' Holds the last result of Execute; it starts as the error picture, so it is Nothing only if
    ''' the error picture itself failed to load.
    ''' </summary>
    Private campoImagenMiniatura As BitmapImage = Nothing
    Public ReadOnly Property GetImagenMiniatura() As BitmapImage
        Get
            Return campoImagenMiniatura
        End Get
    End Property

    Private campoImagenMiniaturaError As BitmapImage = Nothing
    Public ReadOnly Property GetImagenMiniaturaError() As BitmapImage
        Get
            Return campoImagenMiniaturaError
        End Get
    End Property

    ''' <summary>
    ''' Decode width in pixels for thumbnails, 168 unless set.
    ''' </summary>
    Private campoTamañoImagen As Integer = 168
    Public Property TamañoImagen() As Integer
        Get
            Return campoTamañoImagen
        End Get
        Set(ByVal paramTamañoImagen As Integer)
            ' Widths below 84 are raised to 84, so a request of 50 decodes at 84 pixels; there is
            ' no upper limit.
            If paramTamañoImagen < 84 Then
                paramTamañoImagen = 84
            End If
            campoTamañoImagen = paramTamañoImagen
        End Set
    End Property

    Private campoNombreFicheroFileInfo As FileInfo = Nothing
    Public ReadOnly Property NombreFicheroFileInfo() As FileInfo
        Get
            Return campoNombreFicheroFileInfo
        End Get
    End Property

    ''' <summary>
    '''                 _New()
    ''' </summary>
    Public Sub New()
        MyBase.New(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name(), "17.03.16.1039", "Genera el thumbnail de una imagen")
        ' The error picture is loaded once here and reused by every failed Execute; if loading
        ' fails it is Nothing, and so is the initial thumbnail.
        campoImagenMiniaturaError = GenerarImagenParaErrores()
        campoImagenMiniatura = campoImagenMiniaturaError
    End Sub

    ''' <summary>
    '''                 _New()
    ''' </summary>
    ''' <param name="paramTamañoImagen"></param>
    Public Sub New(ByVal paramTamañoImagen As Integer)
        ' Runs the parameterless constructor first so the error picture exists before the width is
        ' clamped and stored.
        MyClass.New()
        Me.TamañoImagen = paramTamañoImagen
    End Sub

    ''' <summary>
    '''  void Execute(object parameter)
    ''' </summary>
    ''' <param name="parameter"></param>
    Public Sub Execute(parameter As Object) Implements ICommand.Execute
        ' An argument that is Nothing or not a FileInfo leaves the error picture as the thumbnail
        ' instead of throwing; this call may also raise CanExecuteChanged.
        If Not CanExecute(parameter) Then
            campoImagenMiniatura = campoImagenMiniaturaError
            Exit Sub
        End If

        ' GenerarImagen returns Nothing after reporting an exception, and that Nothing is replaced
        ' by the error picture below.
        campoImagenMiniatura = GenerarImagen(CType(parameter, FileInfo))
        If campoImagenMiniatura Is Nothing Then
            campoImagenMiniatura = campoImagenMiniaturaError
        End If
    End Sub

    Private Function GenerarImagen(ByVal paramNombreFicheroImagenFI As FileInfo) As BitmapImage
        ' The file is recorded and earlier errors cleared before decoding, so
        ' NombreFicheroFileInfo and the error list describe this attempt even when it fails.
        campoNombreFicheroFileInfo = paramNombreFicheroImagenFI
        ErrorReset()

        Try
            Dim biImg As BitmapImage = New BitmapImage()
            biImg.BeginInit()
            ' Only the width is set, so the decoder scales the height to keep the aspect ratio and
            ' never holds the full-size bitmap.
            biImg.DecodePixelWidth = Me.TamañoImagen
            ' OnLoad reads the whole file during EndInit, so decoding errors surface inside this
            ' Try and the file is not kept open afterwards.
            biImg.CacheOption = BitmapCacheOption.OnLoad
            biImg.UriSource = New Uri(paramNombreFicheroImagenFI.FullName, UriKind.RelativeOrAbsolute)
            biImg.EndInit()

            Return biImg
        Catch ex As Exception
            ErrorAdd(ex, paramNombreFicheroImagenFI)
            Return Nothing
        End Try
    End Function

    Private Function GenerarImagenParaErrores() As BitmapImage
        Try
            Dim biImg As BitmapImage = New BitmapImage()
            biImg.BeginInit()
            ' The error picture uses a fixed width of 225, independent of TamañoImagen.
            biImg.DecodePixelWidth = 225
            biImg.CacheOption = BitmapCacheOption.OnLoad
            biImg.UriSource = New System.Uri("pack://application:,,,/LayerModelo/ImagenMiniaturaError.png", UriKind.Absolute)
            biImg.EndInit()

            Return biImg
        Catch ex As Exception
            ErrorAdd(ex, Nothing)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    '''  bool CanExecute(object parameter)
    ''' </summary>
    ''' <param name="parameter"></param>
    ''' <returns></returns>
    Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
        ' The check only tests that the argument converts to FileInfo; it does not check that the
        ' file exists or holds an image.
        Dim resultado = True

        If parameter Is Nothing Then
            resultado = False
        Else
            Try
                Dim f As FileInfo = CType(parameter, FileInfo)
            Catch ex As Exception
                ErrorAdd(ex, Nothing)
                resultado = False
            End Try
        End If

        ' The event is raised only when the result differs from the previous call, which starts as
        ' True, so the first Nothing argument raises it but a second one does not.
        If Not Object.Equals(campoCanExecuteAnterior, resultado) Then
            campoCanExecuteAnterior = resultado
            RaiseEvent CanExecuteChanged(Me, New EventArgs())
        End If

        Return resultado
    End Function
    Private campoCanExecuteAnterior As Boolean = True
    Public Event CanExecuteChanged(sender As Object, e As EventArgs) Implements ICommand.CanExecuteChanged

#Region "MANEJADOR DISPOSE"
    Public ReadOnly Property IsDisposed() As Boolean
        Get
            Return campoDisposedValueClasesDerivadas
        End Get
    End Property

    Private campoDisposedValueClasesDerivadas As Boolean

    Protected Overrides Sub Dispose(paramQuienMeLLama As Boolean)

        ' The flag is set before anything is released so a repeated call does nothing; the fields
        ' are cleared only when paramQuienMeLLama is True.
        If Not Me.campoDisposedValueClasesDerivadas Then
            campoDisposedValueClasesDerivadas = True

            If paramQuienMeLLama Then
                If Not (campoImagenMiniatura Is Nothing) Then
                    campoImagenMiniatura = Nothing
                End If
                If Not (campoImagenMiniaturaError Is Nothing) Then
                    campoImagenMiniaturaError = Nothing
                End If
                If Not (campoNombreFicheroFileInfo Is Nothing) Then
                    campoNombreFicheroFileInfo = Nothing
                End If
            End If

            MyBase.Dispose(True)
        End If
    End Sub
#End Region 'MANEJADOR DISPOSE
End Class
