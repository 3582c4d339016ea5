' A maximized modal viewer for a single image file that lets the user pan by dragging, zoom with a
' slider that the mouse wheel also drives, rotate in quarter turns, reset the view and convert the
' picture to grayscale. The constructor puts a scale-then-translate render transform on the image
' control. The mouse handlers write the translation, the slider handler writes the scale, and
' rotation goes into the separate layout transform. The ShowDialog overload loads the bitmap and
' then opens the window modally.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Imaging

Public Class WindowVisorImagenDialog
    ''' <summary>
    ''' Accumulates without wrapping: three left turns give -270, which draws the same as 90.
    ''' </summary>
    Private angulo As Double = 0
    Private trasladar As TranslateTransform
    Private escalar As ScaleTransform
    Private transformGroup As TransformGroup
    ''' <summary>
    ''' Pointer position in window coordinates at mouse down; with Inicio, the translation at that
    ''' moment, a drag adds the pointer's displacement to the starting offset.
    ''' </summary>
    Dim Centro As New Point(0, 0)
    Dim Inicio As Point


    Sub New()
        Me.InitializeComponent()
        trasladar = New TranslateTransform()
        escalar = New ScaleTransform()
        transformGroup = New TransformGroup()
        ' Scaling is applied before translation, so the pan offset is not multiplied by the zoom
        ' and the picture follows the pointer at any zoom.
        transformGroup.Children.Add(escalar)
        transformGroup.Children.Add(trasladar)
        Me.imageMostrada.RenderTransform = transformGroup
    End Sub

    Public Overloads Sub ShowDialog(ByVal unaImagen As LayerModelo.StringImagen)
        Dim bitmapImage As BitmapImage = New BitmapImage
        bitmapImage.BeginInit()
        ' RelativeOrAbsolute lets the stored name be either a full path or a relative one.
        bitmapImage.UriSource = New Uri(unaImagen.NombreFicheroString, System.UriKind.RelativeOrAbsolute)
        ' OnLoad decodes the whole file during EndInit, so the bitmap stays in memory and does not
        ' depend on the file afterwards.
        bitmapImage.CacheOption = BitmapCacheOption.OnLoad
        bitmapImage.EndInit()
        Me.imageMostrada.Source = bitmapImage
        WindowState = WindowState.Maximized
        MyBase.ShowDialog()
    End Sub

    Private Sub imageMostrada_MouseUp(ByVal sender As Object, ByVal e As MouseButtonEventArgs) Handles imageMostrada.MouseUp
        Me.imageMostrada.ReleaseMouseCapture()
        Me.Cursor = Cursors.Arrow
    End Sub

    Private Sub imageMostrada_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles imageMostrada.MouseMove
        If (Me.imageMostrada.IsMouseCaptured) Then
            Dim pos = e.GetPosition(Me)
            ' Example: mouse down at (100,50) with offset (20,0), then moving to (130,40) gives
            ' offset (50,-10).
            trasladar.X = pos.X - Centro.X + Inicio.X
            trasladar.Y = pos.Y - Centro.Y + Inicio.Y
        End If
    End Sub

    Private Sub imageMostrada_MouseDown(ByVal sender As Object, ByVal e As MouseButtonEventArgs) Handles imageMostrada.MouseDown
        ' Capture keeps MouseMove arriving when the pointer leaves the image, and IsMouseCaptured
        ' is what marks a drag in progress.
        Me.imageMostrada.CaptureMouse()
        Centro = e.GetPosition(Me)
        Inicio = New Point(trasladar.X, trasladar.Y)
        Me.Cursor = Cursors.ScrollAll
    End Sub

    Private Sub ImgThumb_MouseWheel(ByVal sender As Object, ByVal e As MouseWheelEventArgs)
        ' Each wheel notch moves the slider by 0.1 whatever the size of Delta; the bound is
        ' checked before the step, so the scale may pass 5 or 0.8 by up to 0.1 unless the slider's
        ' own limits stop it.
        If (e.Delta > 0) Then
            If (escalar.ScaleX < 5) Then
                sliderTamañoImagen.Value += 0.1
            End If
        Else

            If (escalar.ScaleX > 0.8) Then
                sliderTamañoImagen.Value -= 0.1
            End If
        End If
    End Sub

    Private Sub slider1_ValueChanged(ByVal sender As Object, ByVal e As RoutedPropertyChangedEventArgs(Of Double))
        ' ValueChanged can be raised while InitializeComponent sets up the slider, before the
        ' constructor has created escalar.
        If (escalar IsNot Nothing) Then
            escalar.ScaleX = e.NewValue
            escalar.ScaleY = e.NewValue
        End If
    End Sub

    Private Sub MenuArchivoNuevaImagen_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Me.Close()
    End Sub

    Private Sub CloseCommandBinding_Executed(ByVal sender As Object, ByVal e As ExecutedRoutedEventArgs)
        Me.Close()
    End Sub

    Private Sub CloseCommandBinding_CanExecute(ByVal sender As System.Object, ByVal e As System.Windows.Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
    End Sub

    Private Sub MoveLeftCommandBinding_Executed(ByVal sender As Object, ByVal e As ExecutedRoutedEventArgs)
        angulo -= 90
        ' Rotation in the layout transform makes the image be re-measured for its turned size and
        ' keeps it apart from the pan and zoom render transform.
        Me.imageMostrada.LayoutTransform = New RotateTransform(angulo)
    End Sub

    Private Sub MoveLeftCommandBinding_CanExecute(ByVal sender As Object, ByVal e As CanExecuteRoutedEventArgs)
        If (Me.imageMostrada.Source Is Nothing) Then
            e.CanExecute = False
        Else
            e.CanExecute = True
        End If
    End Sub

    Private Sub MoveRightCommandBinding_Executed(ByVal sender As Object, ByVal e As ExecutedRoutedEventArgs)
        angulo += 90
        Me.imageMostrada.LayoutTransform = New RotateTransform(angulo)
    End Sub


    Private Sub MoveRightCommandBinding_CanExecute(ByVal sender As Object, ByVal e As CanExecuteRoutedEventArgs)
        If (Me.imageMostrada.Source Is Nothing) Then
            e.CanExecute = False
        Else
            e.CanExecute = True
        End If
    End Sub

    Private Sub MoveToHomeCommandBinding_Executed(ByVal sender As Object, ByVal e As ExecutedRoutedEventArgs)
        If (escalar IsNot Nothing) Then
            ' Setting the slider value goes through slider1_ValueChanged to set the scale back to
            ' 1; the rotation angle is left as it is.
            sliderTamañoImagen.Value = 1
            trasladar.X = 0
            trasladar.Y = 0
        End If
    End Sub

    Private Sub MoveToHomeCommandBinding_CanExecute(ByVal sender As Object, ByVal e As CanExecuteRoutedEventArgs)
        If (Me.imageMostrada.Source Is Nothing AndAlso escalar IsNot Nothing) Then
            e.CanExecute = False
        Else
            e.CanExecute = True
        End If
    End Sub

    Private Sub BotonVerBlancoNegroCmd(ByVal sender As Object, ByVal e As ExecutedRoutedEventArgs)
        ' Converts to 8-bit gray with a 256-level gray palette and replaces the shown source; the
        ' colour bitmap is no longer referenced by the control.
        Dim satElement As BitmapSource = New FormatConvertedBitmap(DirectCast(Me.imageMostrada.Source, BitmapSource), PixelFormats.Gray8, BitmapPalettes.Gray256, 1)
        Dim frame As BitmapFrame = BitmapFrame.Create(satElement)
        Me.imageMostrada.Source = frame
    End Sub

    ''' <summary>
    ''' Overload by argument type serves as the CanExecute handler; it tests the control itself, not
    ''' whether it has a source.
    ''' </summary>
    Private Sub BotonVerBlancoNegroCmd(ByVal sender As Object, ByVal e As CanExecuteRoutedEventArgs)
        If (Me.imageMostrada Is Nothing) Then
            e.CanExecute = False
        Else
            e.CanExecute = True
        End If
    End Sub
End Class
