' Opens a resource, such as a link, through the operating system shell and reports empty input or
' a missing network as a failed WPF ValidationResult instead of an exception.
#Region " Option "
Option Explicit On
Option Infer Off
Option Strict On
#End Region

#Region " Imports "

Imports System.Diagnostics
Imports System.Windows.Controls

#End Region

Namespace Util.Lanzar
    Friend NotInheritable Class WpfLanzarLink
        Private Sub New()
        End Sub

#Region " Métodos Compartidos "

        Public Shared Function TryDobleClick(RecursoALanzar As String) As ValidationResult

            If (String.IsNullOrEmpty _
            (RecursoALanzar)) Then
                Return New ValidationResult _
                (False,
                    "Problema - Parámetro 'RecursoALanzar' con valor Nothing o Empty")
            End If

            ' IsAvailable only tells whether some network connection exists, not whether the
            ' target can be reached.
            If (Not My.Computer.Network.IsAvailable) Then
                Return New ValidationResult _
                (False,
                    "Problema - No hay conexión con Internet. No se puede cargar el recurso")
            End If

            ' Exceptions from Process.Start are not caught here and reach the caller.
            Process.Start(RecursoALanzar, Nothing)
            Return New ValidationResult _
            (True, String.Empty)

        End Function

#End Region

    End Class


End Namespace
