Imports System.Windows.Controls
Imports System.Windows
Imports System.Reflection
Imports RenameImagenes2017.Util.Ensamblado
Namespace Util.Lanzar
    ''' <summary>
    ''' Lanza el cliente de corre y envía un mensaje al software para informar de un error o algún bug
    ''' </summary>
    Public Class WpfLanLanzarCorreoInformarDeUnBug

        ''' <summary>
        ''' A message box is shown only on failure. A successful launch shows nothing.
        ''' </summary>
        Public Shared Sub InformarDeUnBug()
            Dim informe As ValidationResult = MensajeCorreoElectronico()
            If (informe.IsValid = False) Then
                Dim mensaje As String = CStr(informe.ErrorContent)
                Dim titulo As String = "Problemas en el proceso de informar de un error o sugerencia"
                MessageBox.Show(mensaje, titulo, MessageBoxButton.OK, MessageBoxImage.Stop)
            End If

        End Sub

        ''' <summary>
        ''' Lanza un mensaje de correo (automáticamente) para informar de algún error o bug.
        ''' </summary>
        ''' <returns>Devuelve un resultado válido si lanza el mail</returns>
        Private Shared Function MensajeCorreoElectronico() As ValidationResult

            ' The result stays valid unless the network check fails or an exception is caught.
            Dim respuesta As New ValidationResult(True, String.Empty)
            Dim datosEnsamblado As New WrapperLecturaFicheroAssemblyInfo
            Dim titulo As String = datosEnsamblado.AssemblyTitle
            Dim version As String = datosEnsamblado.ToStringVersionDosCifras

            Try

                Dim correoDestinatario As String = "mailto:administrador@correo.example"
                Dim correoAsunto As String = String.Format("[BUG/Mejora] - {0}  {1}", titulo, version)
                Dim correoCuerpo As String = "Escribe aquí cual es el problema o la sugerencia" + Environment.NewLine + Environment.NewLine
                ' This builds a mailto URI with subject and body as percent-encoded query fields.
                ' Process.Start hands it to the default mail handler.
                Dim correo As String = String.Format("{0}?subject={1}&body={2}", correoDestinatario, Uri.EscapeDataString(correoAsunto), Uri.EscapeDataString(correoCuerpo))
                'Preguntar si hay conexión con Internet
                '.Para generar un mailTo dentro del Software capturamos una Exception si NO hubiese programa
                Dim myCheck As New Microsoft.VisualBasic.Devices.Network
                ' IsAvailable reports whether any network connection is up, not whether the
                ' Internet can actually be reached.
                If (myCheck.IsAvailable) Then
                    Process.Start(correo)
                Else
                    respuesta = New ValidationResult(False, "Problema - No hay conexión con Internet. No se puede mandar un mensaje")
                End If


            Catch ex As Exception
                ' A missing mail handler surfaces here as an exception, and its message is
                ' returned to the caller instead of being thrown.
                respuesta = New ValidationResult(False, ex.Message)
            End Try
            Return respuesta
        End Function

    End Class
End Namespace
