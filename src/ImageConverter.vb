Imports System.Globalization
Imports System.Windows.Data
Imports System.Windows.Media.Imaging

''' <summary>
''' One-way converter from a file path to a small BitmapImage for display; ConvertBack is not
''' supported.
''' </summary>
Public Class ImageConverter
    Implements IValueConverter

Private _TamañoImagen As Integer

Public Property TamañoImagen() As Integer 'Valor por defecto
    Get
        Return _TamañoImagen
    End Get
    Set(ByVal value As Integer)
        _TamañoImagen = value
    End Set
End Property

Public Sub New()
    ' Valores por defecto
    Me.TamañoImagen = 200
End Sub

''' <summary>
''' Implementación de <see cref="IValueConverter.Convert"/>
''' </summary>
''' <param name="value"></param>
''' <param name="targetType"></param>
''' <param name="parameter"></param>
''' <param name="culture"></param>
Public Function Convert(ByVal value As Object,
                        ByVal targetType As System.Type,
                        ByVal parameter As Object,
                        ByVal culture As System.Globalization.CultureInfo) As Object _
                        Implements IValueConverter.Convert


    ' A numeric parameter stays in TamañoImagen for later calls on this instance that pass none.
    ' One that cannot be converted resets it to 200.
    If parameter IsNot Nothing Then
        Try
            Me.TamañoImagen = System.Convert.ToInt32(parameter)
        Catch ex As Exception
            'Queda el valor por defecto
            Me.TamañoImagen = 200
        End Try
    End If


    ' Nueva version
    Dim bDatos = New BitmapImage()
    Try
        ' DecodePixelWidth, CacheOption and UriSource only take effect when set between BeginInit
        ' and EndInit.
        bDatos.BeginInit()
        ' solo cargaremos la imagen al tamaño que queremos reducida para que desde el 
        ' inicio no vaya cargando en memoria las grandes y de estas maneras no se cuelga.

        bDatos.DecodePixelWidth = Me.TamañoImagen

        ' inicio realmente del objeto  BitmapImage que hará de ImageSource
        bDatos.CacheOption = BitmapCacheOption.OnLoad
        ' The string must form an absolute URI, such as a full file path. Otherwise the
        ' constructor throws and Nothing is returned.
        bDatos.UriSource = New Uri(value.ToString())
        ' With OnLoad the file is read completely here, so it is not held open afterwards. Only
        ' the width is set, so the height keeps the aspect ratio.
        bDatos.EndInit()
        ' con esto la imagen no estara cerrada al recuperarla del datagrid
        ' y se bloqueara su recurso y nos saldra ese error ya comentado de GDI+ errorr a asi tb nos vale
        ' para solo montarla cuan les hace falta en pantalla 
    Catch ex As Exception
        ' A Nothing value, a bad path or an unreadable image all end here, so the binding gets
        ' Nothing and shows no image.
        bDatos = Nothing
    End Try
    Return bDatos

End Function

''' <summary>
''' <para>
''' NO hay que Implementar si solo hay una vía.
''' </para>
''' </summary>
''' <param name="value"></param>
''' <param name="targetType"></param>
''' <param name="parameter"></param>
''' <param name="culture"></param>
''' <returns></returns>
Public Function ConvertBack(ByVal value As Object,
                            ByVal targetType As System.Type,
                            ByVal parameter As Object,
                            ByVal culture As System.Globalization.CultureInfo) As Object _
                            Implements IValueConverter.ConvertBack
    Throw New System.NotImplementedException
End Function
End Class
