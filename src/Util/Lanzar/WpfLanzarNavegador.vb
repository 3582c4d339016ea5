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

Namespace Util.Lanzar

    ''' <summary>
    ''' Starts the default browser, either empty or showing text through a temporary HTML file.
    ''' </summary>
    Friend NotInheritable Class WpfLanzarNavegador
        Private Sub New()
        End Sub
#Region " Métodos Compartidos "

        ''' <summary>
        ''' Lanza el navegador por defecto sin ninguna dirección 
        ''' </summary>
        ''' <remarks>Es una parchecijo</remarks>
        Public Shared Sub TryLanzarNavegadorPorDefecto()

            ' A failure to start the browser is rethrown as InvalidOperationException with the
            ' module, type, method and UTC time, keeping the original as InnerException.
            Try
                ' http://stackoverflow.com/questions/1603136/how-do-i-start-the-default-web-browser-on-windows
                Process.Start("http://www.about.blank", Nothing)
            Catch ex As Exception

                Using sw As New StringWriter(CultureInfo.CurrentCulture)

                    sw.WriteLine("ERROR EN: >{0}>{1}>{2}",
                             MethodBase.GetCurrentMethod().Module.Name,
                             MethodBase.GetCurrentMethod().
                               DeclaringType.Name,
                             MethodBase.GetCurrentMethod().Name)
                    sw.WriteLine("FECHA (UTC)  : {0}",
                             Date.Now.ToUniversalTime.ToString(CultureInfo.CurrentCulture))
                    sw.WriteLine("DESCRIPCION  : ")
                    sw.WriteLine("Problemas al cargar la página http://www.about.blank")
                    sw.WriteLine("MENSAJE DEL SISTEMA : ")
                    sw.WriteLine(ex.Message)

                    sw.Flush()

                    Throw New _
                    InvalidOperationException(sw.ToString, ex)

                End Using

            End Try

        End Sub

        ''' <summary>
        ''' Envía un texto a un Explorador de Internet para que lo muestre 
        ''' </summary>
        ''' <param name="unTexto">El nombre de fichero a cargar</param>
        ''' <remarks>El texto proporcionado puede ser Nothing</remarks>
        Public Shared Function MostarTextoToNavegador(ByVal unTexto As String) As ValidationResult

            ''Declaramos un fichero temporal
            Dim fileTemporal As FileInfo = Nothing

            ''Construimos el nombre de fichero temporal
            ''para que sea un .html, para que abra el
            ''Navegador de Internet
            Dim NombreTemporal As String = System.IO.Path.GetTempFileName
            ' The name is rebuilt in the same folder with an .html extension so the shell opens it
            ' with the default browser. For example, tmp1A2B.tmp becomes tmp1A2B.html.
            Dim directorioTemporal As String = Path.GetDirectoryName(NombreTemporal)
            Dim nombreRealTemporal As String = _
                Path.GetFileNameWithoutExtension(NombreTemporal)
            Dim nombreFicheroTemporal As String = nombreRealTemporal & ".html"
            Dim direccionFicheroTemporal As String = _
                Path.Combine(directorioTemporal, nombreFicheroTemporal)

            ''Damos valor al fichero Temoral
            fileTemporal = New FileInfo(direccionFicheroTemporal)

            Dim borrarDirectorioAlFinal As Boolean = False
            Dim directorioTemporarioAssemblyName As DirectoryInfo = fileTemporal.Directory
            ' The folder is deleted at the end only if it was created here.
            If (Not directorioTemporarioAssemblyName.Exists) Then
                directorioTemporarioAssemblyName.Create()
                borrarDirectorioAlFinal = True
            End If

            ''Grabamos el texto al fichero temporal.
            Using sw As New StreamWriter _
                  (fileTemporal.FullName, False)
                sw.WriteLine("<html>")
                sw.WriteLine("<head>")
                sw.WriteLine("<title> Sin titulo (conocido) </title> ")
                sw.WriteLine("</head>")
                sw.WriteLine("<body>")
                sw.WriteLine("<pre>")
                ' Nothing is written as a placeholder line, so the page always has body text. The
                ' text is HTML-encoded, so markup in it is shown, not interpreted.
                If (unTexto Is Nothing) Then
                    sw.WriteLine("Texto con valor Nothing")
                Else
                    sw.WriteLine(System.Net.WebUtility.HtmlEncode(unTexto))
                End If
                sw.WriteLine("</pre>")
                sw.WriteLine("</body>")
                sw.WriteLine("</html>")
                sw.Flush()
            End Using

            ''Cargamos el Navegdor
            Process.Start(fileTemporal.FullName, Nothing)

            ''Esperamos 2 segundos. Sé que es absurdo pero lo hacemos para que nos de tiempo a
            ''Cargar el fichero.
            Dim momentoFuturo As Date = DateTime.Now.AddSeconds(2)
            ' This blocks the calling thread for about two seconds. The file is deleted next, so
            ' the browser must have loaded it by then.
            Do
            Loop Until DateTime.Now >= momentoFuturo

            ''Borramos el fichero temporal, y el .tmp vacío que creó GetTempFileName.
            fileTemporal.Delete()
            File.Delete(NombreTemporal)

            ' Delete(False) throws if the folder still holds other files.
            If (borrarDirectorioAlFinal) Then
                fileTemporal.Directory.Delete(False)
            End If

            ''Todo ha ido bien
            Return New ValidationResult(True, String.Empty)

        End Function

#End Region


    End Class


End Namespace
