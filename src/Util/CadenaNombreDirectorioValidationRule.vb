' Checks a bound value as a directory name. The value is rejected if it is Nothing, converts to
' Nothing, is empty, holds only whitespace, or contains any character from
' Path.GetInvalidPathChars. Otherwise it is accepted with no error content. Failure texts are
' built with a StringWriter in the caller's culture, and most of them show the name in brackets.
' Any exception thrown during the checks becomes an invalid result that carries the exception
' message.
Imports System.IO
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Controls

Namespace Util
Friend NotInheritable Class CadenaNombreDirectorioValidationRule
  Inherits System.Windows.Controls.ValidationRule

  Public Overrides Function Validate(ByVal value As Object, ByVal cultureInfo As CultureInfo) As ValidationResult
    If value Is Nothing Then
      Return New ValidationResult(False, "Problema - Parámetro 'Value' con valor Nothing")
    Else
      Dim parameter As String = String.Empty
      Try
        parameter = Convert.ToString(value)
        ' Covers an object whose string conversion still yields Nothing even though the object
        ' itself is not Nothing.
        If (parameter Is Nothing) Then
          Return New ValidationResult(False, "El nombre de directorio no puede ser una cadena nula (Nothing)")
        End If
        If parameter.Length = 0 Then
          Return New ValidationResult(False, "El nombre de directorio no puede ser una cadena vacía (Empty)")
        End If
        ' Whitespace-only input such as three spaces has length 3 but trims to 0, so it fails here
        ' rather than at the empty check.
        If parameter.Trim().Length = 0 Then
          Return New ValidationResult(False, "El nombre de directorio no puede ser una cadena de espacios")
        End If
        ' Each character is compared with every invalid path character. The first match returns at
        ' once, so only one failure is reported.
        For Each testChar In parameter
          For Each invalidChar In Path.GetInvalidPathChars()
            If testChar = invalidChar Then
              Using sw As New StringWriter(cultureInfo)
                sw.WriteLine("El nombre del directorio tiene caracteres NO validos")
                sw.WriteLine("Nombre completo del directorio:")
                sw.WriteLine(" [{0}] ", parameter)
                sw.Flush()
                Return New ValidationResult(False, sw.ToString)
              End Using
            End If
          Next
        Next

      Catch ex As Exception
        Using sw As New StringWriter(cultureInfo)
          sw.WriteLine("El nombre de directorio no tiene un formato correcto")
          sw.WriteLine(ex.Message)
          sw.WriteLine("Nombre completo del directorio:")
          sw.WriteLine(" [{0}] ", parameter)
          sw.Flush()
          Return New ValidationResult(False, sw.ToString)
        End Using
      End Try

    End If
    ' Reached only when every check above passed.
    Return New ValidationResult(True, Nothing)
  End Function
End Class
End Namespace
