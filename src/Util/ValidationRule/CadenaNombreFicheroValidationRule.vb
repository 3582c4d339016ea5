Option Explicit On
Option Strict On
Option Infer Off

Imports System
Imports System.Globalization
Imports System.IO
Imports System.Windows.Controls

Namespace Util.ValidationRule
    ''' <summary>
    ''' Validate a string.
    ''' </summary>
    ''' <remarks>
    ''' http://stackoverflow.com/questions/3188024/wpf-show-validation-error-message
    ''' </remarks>
    Friend NotInheritable Class CadenaNombreFicheroValidationRule
        Inherits System.Windows.Controls.ValidationRule
        Implements IDisposable

        ''' <summary>
        ''' Validar una cadena, que sea un nombre de fichero
        ''' </summary>
        ''' <param name="value">Objeto con el nombre del fichero (o la cadena del nombre del fichero)</param>
        ''' <param name="cultureInfo">Cultura usada</param>
        ''' <returns>Resultado de la validación</returns>
        Public Overrides Function Validate(value As Object, cultureInfo As CultureInfo) As ValidationResult

            ' Comprobar que no hayan pasado NOTHING
            If value Is Nothing Then
                ' Checked first because the GetType call below would fail on Nothing.
                Return New ValidationResult(False, "Problema - Parámetro 'Value' con valor Nothing")
            End If

            ' Starts empty so the Catch message can still print it when the failure happens before
            ' a name is known.
            Dim FileName As String = String.Empty
            Try

                ' Obtener el nombre de fichero
                If value.GetType() Is GetType(FileInfo) Then
                    ' A FileInfo contributes its FullName, so its directory part is validated as
                    ' well.
                    FileName = CType(value, FileInfo).FullName
                End If

                ' Any other value, or a FileInfo with a blank FullName, falls back to its string
                ' conversion. A String value is used as it stands.
                If String.IsNullOrWhiteSpace(FileName) Then
                    ' Si no he podido saber el nombre de fichero, lo obtengo a lo loco
                    FileName = Convert.ToString(value)
                End If

                ' Validar el nombre del fichero
                If FileName Is Nothing Then
                    Return New ValidationResult(False, "El nombre de fichero no puede ser una cadena nula (Nothing)")
                End If

                '' Si es una cadena vacía no hay que validar claro
                If FileName.Length = 0 Then
                    Return New ValidationResult(False, "El nombre de fichero no puede ser una cadena vacía (Empty)")
                End If

                '' Si controlo que sea una cadena con algo, aunque sean espacios.
                '' Los espacios los consideramos incorrectos como nombre de fichero
                If FileName.Trim().Length = 0 Then
                    ' Whitespace-only input is rejected here, before any Path method sees it.
                    Return New ValidationResult(False, "El nombre de fichero no puede ser una cadena de espacios")
                End If

                ' Obtener el nombre del directorio (el resto del nombre)
                Dim directorio As String = Path.GetDirectoryName(FileName)
                ' Obtener el nombre del fichero solo (Sin el Directorio)
                Dim NombreDeFichero As String = Path.GetFileNameWithoutExtension(FileName)
                ' Obtener la extensión del fichero
                Dim extension As String = Path.GetExtension(FileName)

                ' Validar que el nombre de directorio solo tenga caracteres válidos
                If Not String.IsNullOrWhiteSpace(directorio) Then
                    ' Si el nombre del directorio sólo contiene espacios (o esta VACIO es nombre directorio si)
                    For Each caracter As Char In directorio
                        ' Validar el caracter contra todos los caracteres NO Validos
                        For Each caracterNovalido As Char In Path.GetInvalidPathChars()
                            ' The directory is compared against the invalid path characters, not
                            ' the invalid file name characters. Separators such as '\' and ':'
                            ' therefore pass here.
                            If caracter = caracterNovalido Then
                                ' Es caracter NO VALIDO para un NOMBRE FICHERO
                                Using sw As TextWriter = New StringWriter(cultureInfo)
                                    sw.WriteLine("El DIRECTORIO tiene caracteres NO validos")
                                    sw.WriteLine("Nombre completo del directorio:")
                                    sw.WriteLine(" [{0}] ", directorio)
                                    sw.WriteLine("Nombre del fichero recibido:")
                                    sw.WriteLine(" [{0}] ", FileName)
                                    sw.Flush()
                                    ' The text is captured by ToString before the writer is
                                    ' disposed. The first invalid character ends the whole check.
                                    Return New ValidationResult(False, sw.ToString())
                                End Using
                            End If
                        Next
                    Next
                End If

                ' For ".jpg" the name part is "" and the extension is ".jpg", so a bare extension
                ' is rejected here with its own message.
                If Not String.IsNullOrWhiteSpace(extension) Then
                    If String.IsNullOrWhiteSpace(NombreDeFichero) Then
                        ' Es un fallo no se puede poner la extension y no poner nombre de fichero NI DIRECTORIO
                        Using sw As TextWriter = New StringWriter(cultureInfo)
                            sw.WriteLine("El nombre del fichero es erróneo")
                            sw.WriteLine("Una extension no puede existir sola sin ningún NOMBRE de fichero")
                            sw.WriteLine("Nombre del fichero recibido:")
                            sw.WriteLine(" [{0}] ", FileName)
                            sw.Flush()
                            Return New ValidationResult(False, sw.ToString())
                        End Using
                    End If
                End If

                ' Also catches inputs with no extension and no name, such as "C:\fotos\", whose
                ' name part is "".
                If String.IsNullOrWhiteSpace(NombreDeFichero) Then
                    ' Es un fallo seguro
                    Using sw As TextWriter = New StringWriter(cultureInfo)
                        sw.WriteLine("El nombre del fichero es erróneo")
                        sw.WriteLine("El nombre del fichero tiene que existir siempre, aunque sea solo")
                        sw.WriteLine("Nombre del fichero recibido:")
                        sw.WriteLine(" [{0}] ", FileName)
                        sw.Flush()
                        Return New ValidationResult(False, sw.ToString())
                    End Using
                Else
                    ' Es correcto, sigo validando
                End If

                ' Validaciones estándar del NOMBRE DE FICHERO, extensión incluida
                For Each caracter As Char In NombreDeFichero & extension
                    ' Validar el caracter contra todos los caracteres NO Validos
                    For Each caracterNovalido As Char In Path.GetInvalidFileNameChars()
                        If caracter = caracterNovalido Then
                            ' Es caracter NO VALIDO para un NOMBRE FICHERO
                            Using sw As TextWriter = New StringWriter(cultureInfo)
                                sw.WriteLine("El nombre del fichero tiene caracteres NO validos")
                                sw.WriteLine("Nombre del fichero:")
                                sw.WriteLine(" [{0}] ", NombreDeFichero & extension)
                                sw.Flush()
                                Return New ValidationResult(False, sw.ToString())
                            End Using
                        End If
                    Next
                Next

            Catch ex As Exception
                ' manda un mensaje de error
                Using sw As TextWriter = New StringWriter(cultureInfo)
                    ' Path methods can throw ArgumentException on invalid path characters, so such
                    ' input may end here instead of in the character loops.
                    sw.WriteLine("El nombre de fichero no tiene un formato correcto")
                    sw.WriteLine(ex.Message)
                    sw.WriteLine("Nombre del fichero recibido:")
                    sw.WriteLine(" [{0}] ", FileName)
                    sw.Flush()
                    Return New ValidationResult(False, sw.ToString())
                End Using
            End Try

            ' Final Sin problemas.
            Return New ValidationResult(True, Nothing)
        End Function


#Region "Miembros de IDisposable"

        Private _disposedValue As Boolean ' Para detectar llamadas redundantes

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return Me._disposedValue
            End Get
        End Property

        ' IDisposable
        Protected Sub Dispose(paramQuienMeLLama As Boolean)
            ' Only records the call for IsDisposed; the rule holds nothing to release.
            If Not Me._disposedValue Then
                Me._disposedValue = True
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Llame a Dispose(true) Para liberar los recursos administrados y no administrados
            Dispose(True)

            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

End Namespace
