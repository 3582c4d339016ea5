' WPF binding converter that inverts a Boolean into a Visibility: False gives Visible and True
' gives Hidden, which keeps the element's layout space. ConvertBack always throws, so it suits
' only one-way bindings.
Imports System.Windows
Imports System.Windows.Data

Public Class BooleanToVisibleConverter
    Implements IValueConverter

    Public Function Convert(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
        ' CBool of Nothing is False, so a null binding value shows the element.
        If CBool(value) = False Then
            Return Visibility.Visible
        Else
            Return Visibility.Hidden
        End If
    End Function

    Public Function ConvertBack(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        Throw New NotImplementedException
    End Function
End Class
