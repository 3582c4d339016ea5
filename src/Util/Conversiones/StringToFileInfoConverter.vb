' Two separate conversion helpers. A shared pair maps a file name string to a FileInfo and back
' through FullName. A one-way WPF value converter tells a binding whether a string has any
' non-whitespace content.
Imports System.IO
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace Util.Conversiones
Public Class StringToFileInfoConverter

  Public Shared Function Convert(ByVal paramNombreFicheroString As String) As FileInfo
    Return New FileInfo(paramNombreFicheroString)
  End Function

  Public Shared Function ConvertBack(ByVal paramNombreFicheroFileInfo As FileInfo) As String
    ' FullName is the absolute path, so a relative name passed to Convert comes back resolved
    ' against the current directory.
    Return paramNombreFicheroFileInfo.FullName
  End Function

End Class

<ValueConversion(GetType(String), GetType(Boolean))>
Friend Class StringToBooleanConverter
  Implements IValueConverter

  Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
    Try
      ' For example, Nothing or "  " gives False and "a" gives True. A value that is not a String
      ' fails the cast, and the catch returns UnsetValue.
      Return (Not String.IsNullOrWhiteSpace(CType(value, String)))
    Catch ex As Exception
      Return DependencyProperty.UnsetValue
    End Try
  End Function

  Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
    Throw New NotSupportedException()
  End Function
End Class
End Namespace
