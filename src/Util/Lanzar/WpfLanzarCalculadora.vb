' Finds calc.exe in the Windows system folder, starts it, and reports the outcome as a WPF
' ValidationResult. If the file is missing, the result is invalid and its ErrorContent is a
' multi-line message naming the searched path. If starting fails, the error is thrown rather than
' returned.
Option Compare Binary
Option Explicit On 
Imports System.Reflection
Imports System.IO
Imports System.Security.Permissions
Imports System.Windows.Controls

Imports System.Globalization

Namespace Util.Lanzar
    ''' <summary>
    ''' Esta clase lanza la calculadora del sistema.
    ''' </summary>
    Friend NotInheritable Class WpfLanzarCalculadora

        ''' <summary>
        ''' The private constructor leaves the shared method as the only way in.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Lanza la calcualdora del sistema
        ''' </summary>
        Public Shared Function TryLanzarCalculadora() As ValidationResult
            Dim respuesta As ValidationResult

            'Preguntamos si existe el fichero
            Dim f As New FileInfo(System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.System), "calc.exe"))


            ' Checking first means a missing calculator gives a result to show, not an exception.
            If (f.Exists = False) Then
                Using sw As New StringWriter(CultureInfo.CurrentCulture)

                    sw.WriteLine("No encuentro la calculadora del sistema")
                    sw.WriteLine("La he buscado en el directorio del sistema ")
                    sw.WriteLine("Buscando el fichero [{0}]", f.FullName)
                    sw.Flush()
                    respuesta = New ValidationResult(False, sw.ToString)
                End Using
            Else

                Try
                    ' Nothing is passed as the argument string, so the calculator starts with no
                    ' command line.
                    System.Diagnostics.Process.Start(f.FullName, Nothing)
                Catch ex As System.Exception

                    Using sw As New StringWriter(CultureInfo.CurrentCulture)
                        sw.WriteLine("ERROR EN: >" & System.Reflection.MethodInfo.GetCurrentMethod().Module.Name & ">" & System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.Name & ">" & System.Reflection.MethodInfo.GetCurrentMethod().Name)
                        sw.WriteLine("FECHA (UTC)  : " & System.DateTime.Now.ToUniversalTime().ToString(CultureInfo.CurrentCulture))
                        sw.WriteLine("DESCRIPCION  : ")
                        sw.WriteLine("Problemas al cargar la calculadora del sistema ")
                        sw.WriteLine("MENSAJE DEL SISTEMA : ")
                        sw.WriteLine(ex.Message)
                        sw.Flush()
                        ' The message gives module, type, method and UTC time, and keeps the
                        ' original exception as InnerException. Callers must catch this as well as
                        ' test IsValid.
                        Throw New System.InvalidOperationException(sw.ToString(), ex)
                    End Using
                End Try

                ' Reached only when Process.Start did not throw.
                respuesta = New ValidationResult(True, String.Empty)
            End If

            Return respuesta

        End Function


    End Class
End Namespace
