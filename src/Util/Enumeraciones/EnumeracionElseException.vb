Option Explicit On
Option Strict On
Option Infer Off

Imports System
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Runtime.CompilerServices

Namespace Util.Enumeraciones
    ''' <summary>
    ''' Thrown from a Case Else when an enumeration value has no matching Case.
    ''' </summary>
    <Serializable()>
    Public Class EnumeracionElseException
        Inherits InvalidEnumArgumentException

        ''' <summary>
        ''' Genera el texto del Mensaje de Error (y la excepción) cuando falla la enumeración o algo
        ''' </summary>
        ''' <param name="clase">Nombre de la clase</param>
        ''' <param name="funcion">Nombre de la función</param>
        ''' <param name="nombreEnumeracion">Nombre de la enumeración</param>
        ''' <param name="valorElseDelError">Valor de la variable enumerada</param>
        ''' <remarks>
        ''' Algunos ejemplos cuando se produce este error
        ''' - Cuando se ha modificado (o alguien a modificada) la enumeración, y falta alguna condición Case
        ''' </remarks>
        Public Sub New(clase As String, funcion As String, nombreEnumeracion As String, valorElseDelError As String)
            ' The message is built twice, once for this exception and once for its inner one. Each
            ' copy takes its own UTC time, so the two timestamps can differ slightly.
            MyBase.New(GenerarTextoParaError(clase, funcion, nombreEnumeracion, valorElseDelError),
                       GenerarInvalidEnumArgumentException(clase, funcion, nombreEnumeracion, valorElseDelError))
        End Sub

        ''' <summary>
        ''' When these optional arguments are left out, Visual Basic fills them with the calling
        ''' member, file path and line.
        ''' </summary>
        Public Sub New(variableLocalEnumeracion As [Enum],
                       <CallerMemberName> Optional ByVal memberName As String = Nothing,
                       <CallerFilePath> Optional ByVal sourcefilePath As String = Nothing,
                       <CallerLineNumber> Optional ByVal sourceLineNumber As Integer = 0)

            ' This overload has no inner exception.
            MyBase.New(GenerarTextoParaError(variableLocalEnumeracion, memberName, sourcefilePath, sourceLineNumber))
        End Sub

        ''' <summary>
        ''' Genera una excepcion InvalidEnumArgumentException, que es padre de esta excepcion
        ''' </summary>
        ''' <param name="clase">Nombre de la clase</param>
        ''' <param name="funcion">Nombre de la función</param>
        ''' <param name="nombreEnumeracion">Nombre de la enumeración</param>
        ''' <param name="valorElseDelError">Valor de la variable enumerada</param>
        ''' <returns>Objeto tipo InvalidEnumArgumentException con el mismo mensaje que esta excepcion</returns>
        Public Shared Function GenerarInvalidEnumArgumentException(clase As String, funcion As String, nombreEnumeracion As String, valorElseDelError As String) As System.ComponentModel.InvalidEnumArgumentException
            Dim mensaje As String = GenerarTextoParaError(clase, funcion, nombreEnumeracion, valorElseDelError)
            Return New InvalidEnumArgumentException(mensaje)
        End Function

        ''' <summary>
        ''' Genera el texto del Mensaje de Error (y la excepción) cuando falla la enumeración o algo
        ''' </summary>
        ''' <param name="variableLocalEnumeracion">Variable con la enumeración</param>
        ''' <returns>Texto para la excepción</returns>
        Private Shared Function GenerarTextoParaError(variableLocalEnumeracion As [Enum],
                                          memberName As String,
                                          sourcefilePath As String,
                                          sourceLineNumber As Integer) As String
            ' A Nothing argument fails here with a NullReferenceException before any message
            ' exists.
            Dim nombreEnumeracion As String = variableLocalEnumeracion.GetType().Name
            Dim valorElseDelError As String
            Try
                ' ToString gives the member name. A value with no member gives its number, e.g.
                ' "7".
                valorElseDelError = variableLocalEnumeracion.ToString()
            Catch ex As Exception
                valorElseDelError = Convert.ToString(variableLocalEnumeracion)
            End Try

            ' Nombre de la clase
            Dim _clase As String = String.Empty
            If sourcefilePath IsNot Nothing Then
                ' Takes the source file name, not the class itself: "C:\src\Form1.vb" gives
                ' "Form1". If sourcefilePath is Nothing this stays empty.
                _clase = System.IO.Path.GetFileNameWithoutExtension(New FileInfo(sourcefilePath).Name)
            End If

            Dim NombreDeLaFunction As String = String.Empty
            ' A blank member name is left as an empty string in the message.
            If Not String.IsNullOrWhiteSpace(memberName) Then
                NombreDeLaFunction = memberName
            End If

            Using sw As TextWriter = New StringWriter(CultureInfo.CurrentCulture)
                sw.WriteLine()
                sw.WriteLine(New String("-"c, 50))
                sw.WriteLine("### ERROR ### ")
                ' "u" is the universal sortable pattern ending in "Z". The value is UTC whatever
                ' the culture.
                sw.WriteLine("Hora (UTC) = " + (DateTime.UtcNow.ToString("u", CultureInfo.CurrentCulture)))
                sw.WriteLine("Nombre de la clase          [{0}] ", _clase)
                sw.WriteLine("Nombre de la función        [{0}] ", NombreDeLaFunction)
                ' This is 0 only if the caller passed 0 explicitly.
                sw.WriteLine("Linea del error             [{0}] ", sourceLineNumber)
                sw.WriteLine("Nombre de la enumeración    [{0}] ", nombreEnumeracion)
                sw.WriteLine("Valor constante enumerada   [{0}] ", valorElseDelError)
                sw.WriteLine("¡¡¡ OJITO !!! Este error (normalmente) se produce  ")
                sw.WriteLine("porque se a modificado la enumeración y no se han   ")
                sw.WriteLine("modificado los valores en la función que la utiliza")
                sw.WriteLine(New String("-"c, 50))
                sw.Flush()
                Return sw.ToString()
            End Using
        End Function

        ''' <summary>
        ''' Genera el texto del Mensaje de Error (y la excepción) cuando falla la enumeración o algo
        ''' </summary>
        ''' <param name="clase">Nombre de la clase</param>
        ''' <param name="funcion">Nombre de la función</param>
        ''' <param name="nombreEnumeracion">Nombre de la enumeración</param>
        ''' <param name="valorElseDelError">Valor de la variable enumerada</param>
        ''' <returns>Texto para la excepción</returns>
        Private Shared Function GenerarTextoParaError(clase As String, funcion As String, nombreEnumeracion As String, valorElseDelError As String) As String
            ' Same layout as the other overload, without the line number row.
            Using sw As TextWriter = New StringWriter(CultureInfo.CurrentCulture)
                sw.WriteLine()
                sw.WriteLine(New String("-"c, 50))
                sw.WriteLine("### ERROR ### ")
                sw.WriteLine("Hora (UTC) = " + (DateTime.UtcNow.ToString("u", CultureInfo.CurrentCulture)))
                sw.WriteLine("Nombre de la clase          [{0}] ", clase)
                sw.WriteLine("Nombre de la función        [{0}] ", funcion)
                sw.WriteLine("Nombre de la enumeración    [{0}] ", nombreEnumeracion)
                sw.WriteLine("Valor constante enumerada   [{0}] ", valorElseDelError)
                sw.WriteLine("¡¡¡ OJITO !!! Este error (normalmente) se produce  ")
                sw.WriteLine("porque se a modificado la enumeración y no se han   ")
                sw.WriteLine("modificado los valores en la función que la utiliza")
                sw.WriteLine(New String("-"c, 50))
                sw.Flush()
                Return sw.ToString()
            End Using
        End Function

    End Class
End Namespace
