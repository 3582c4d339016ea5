#Region " Option "
Option Explicit On
Option Infer Off
Option Strict On
#End Region

#Region " Imports "

Imports System
Imports System.Diagnostics
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Windows.Controls

#End Region

#Region " Documentación "
''' <summary>
''' Para lanzar el Bloc de notas 
''' </summary>
#End Region

Namespace Util.Lanzar

    ''' <summary>
    ''' Starts the system Notepad, optionally with a file or with text written to a temporary file.
    ''' </summary>
    Friend NotInheritable Class WpfLanzarNotepad
        Private Sub New()
        End Sub
#Region " Métodos Compartidos "

        ''' <summary>
        ''' Carga el Bloc de Notas
        ''' </summary>
        Public Shared Function TryLanzarNotepad() As ValidationResult
            ' An empty string produces a zero-length temp file. The FileInfo overload treats that
            ' as empty, so Notepad opens blank and the result is invalid.
            Return MostarTextoToNotePad(String.Empty)
        End Function

        ''' <summary>
        ''' Carga el bloc de notas del Sistema con un fichero
        ''' </summary>
        ''' <param name="NombreFicheroCompleto">El fichero a cargar en el 
        ''' Bloc de Notas del Sistema</param>
        ''' <remarks>Si el fichero no existe o está vacío se abre 
        ''' el Bloc de Notas sin fichero</remarks>
        Public Shared Function TryLanzarNotepad(ByVal NombreFicheroCompleto As System.IO.FileInfo) As ValidationResult

            ' Notepad is looked up only in the system folder. If it is missing there, the method
            ' returns invalid and starts nothing.
            Dim ficheroNotePadDelSistema As New FileInfo _
               (System.IO.Path.Combine _
                 (Environment.GetFolderPath(Environment.SpecialFolder.System), "notepad.exe"))

            If (Not ficheroNotePadDelSistema.Exists) Then

                Using sw As New StringWriter(CultureInfo.CurrentCulture)

                    sw.WriteLine("No encuentro El fichero [NotePad.exe]")
                    sw.WriteLine("La he buscado en el directorio del sistema ")
                    sw.WriteLine("Buscando el fichero [{0}]", ficheroNotePadDelSistema.FullName)
                    sw.Flush()
                    Return New ValidationResult _
                    (False, sw.ToString)
                End Using
            End If

            ' rc starts valid, and each check below can only turn it invalid.
            Dim rc As ValidationResult = New ValidationResult _
                   (True, Nothing)
            Try

                If (NombreFicheroCompleto Is Nothing) Then
                    rc = New ValidationResult _
                         (False, "Problema - Parámetro 'NombreFicheroCompleto' con valor Nothing")

                ElseIf (Not NombreFicheroCompleto.Exists) Then

                    Using sw As New StringWriter(CultureInfo.CurrentCulture)
                        sw.WriteLine("El fichero NO existe en el disco")
                        sw.WriteLine("Nombre completo del fichero:")
                        sw.WriteLine(" [{0}] ", NombreFicheroCompleto.FullName)
                        sw.Flush()
                        rc = New ValidationResult _
                        (False, sw.ToString)
                    End Using

                ElseIf (NombreFicheroCompleto.Exists = True) Then

                    ' A zero-length file counts as a failure, yet Notepad still opens below, just
                    ' without the file.
                    If NombreFicheroCompleto.Length = 0 Then

                        Using sw As New StringWriter(CultureInfo.CurrentCulture)
                            sw.WriteLine("El fichero SI existe en el disco pero esta vacío")
                            sw.WriteLine("Nombre completo del fichero:")
                            sw.WriteLine(" [{0}] ", NombreFicheroCompleto.FullName)
                            sw.Flush()
                            rc = New ValidationResult _
                            (False, sw.ToString)
                        End Using

                    End If
                End If

                ' Notepad is started whenever this point is reached. Only a valid rc passes the
                ' file name, so a Nothing argument never reaches FullName.
                If rc.IsValid Then
                    Process.Start(ficheroNotePadDelSistema.FullName, NombreFicheroCompleto.FullName)
                Else
                    Process.Start(ficheroNotePadDelSistema.FullName, String.Empty)
                End If

            Catch ex As Exception
                ' Any failure becomes an InvalidOperationException that carries the module, type,
                ' method and UTC time, with the original kept as InnerException.
                Using sw As New StringWriter(CultureInfo.CurrentCulture)

                    sw.WriteLine("ERROR EN: >{0}>{1}>{2}",
                             MethodBase.GetCurrentMethod().Module.Name,
                             MethodBase.GetCurrentMethod().
                               DeclaringType.Name,
                             MethodBase.GetCurrentMethod().Name)
                    sw.WriteLine("FECHA (UTC)  : {0}",
                             Date.Now.ToUniversalTime.ToString(CultureInfo.CurrentCulture))
                    sw.WriteLine("DESCRIPCION  : ")
                    sw.WriteLine("Ni idea ")
                    sw.WriteLine("MENSAJE DEL SISTEMA : ")
                    sw.WriteLine(ex.Message)

                    sw.Flush()

                    Throw New InvalidOperationException(sw.ToString, ex)

                End Using

            End Try

            Return rc

        End Function

        ''' <summary>
        ''' Envía un texto a un bloc de Notas para que lo muestre 
        ''' </summary>
        ''' <param name="unTexto">El nombre de fichero a cargar</param>
        ''' <remarks>El texto proporcionado puede ser Nothing
        ''' El tema del temporal nombre de fichero viene desde este chollo 
        ''' http://support.microsoft.com/kb/q195705/
        ''' </remarks>
        Public Shared Function MostarTextoToNotePad(ByVal unTexto As String) As ValidationResult

            Dim fileTemporal As New System.IO.FileInfo _
             (System.IO.Path.GetTempFileName)

            Dim borrarDirectorioAlFinal As Boolean = False
            ' The folder is deleted at the end only if it was created here. An existing temp
            ' folder is left alone.
            If (Not fileTemporal.Directory.Exists) Then
                fileTemporal.Directory.Create()
                borrarDirectorioAlFinal = True
            End If

            ''Grabamos el texto al fichero temporal.
            Using sw As New System.IO.StreamWriter _
                  (fileTemporal.FullName, False)
                sw.Write(unTexto)
                sw.Flush()
            End Using

            ''Cargamos el fichero
            Dim rc As ValidationResult = WpfLanzarNotepad.TryLanzarNotepad(fileTemporal)

            ''Esperamos 2 segundos. Sé que es absurdo pero lo hacemos para que nos de tiempo a
            ''Cargar el fichero.
            Dim momentoFuturo As Date = DateTime.Now.AddSeconds(2)
            ' This blocks the calling thread for about two seconds. The file is deleted right
            ' after, so Notepad must have read it by then.
            Do
            Loop Until DateTime.Now >= momentoFuturo

            ''Borramos el fichero temporal.
            fileTemporal.Delete()

            ' Delete(False) throws if anything else is left in the folder.
            If (borrarDirectorioAlFinal) Then
                fileTemporal.Directory.Delete(False)
            End If

            Return rc

        End Function

#End Region


    End Class


End Namespace
