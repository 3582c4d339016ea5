' Tools menu handlers that forward to the Util.Lanzar launchers; returned results go unchecked,
' exceptions reach the caller.
#Region " Option "
Option Explicit On
Option Infer Off
Option Strict On
#End Region

#Region " Imports "

Imports RenameImagenes2017.Util.Lanzar

#End Region

Namespace Util.Menus
    Friend NotInheritable Class WpfMenuMisHerramientas
        Private Sub New()
        End Sub

        Public Shared Sub AccionMenuHerramientasCalculadora()
            WpfLanzarCalculadora.TryLanzarCalculadora()
        End Sub

        Public Shared Sub AccionMenuHerramientasBlokDeNotas()
            ' The parameterless overload writes an empty temporary file, which fails the
            ' empty-file check, so Notepad opens with no file and the call then blocks about two
            ' seconds.
            WpfLanzarNotepad.TryLanzarNotepad()
        End Sub

        Public Shared Sub AccionMenuHerramientasNavegador()
            WpfLanzarNavegador.TryLanzarNavegadorPorDefecto()
        End Sub

        ''' <summary>
        ''' No hay ventana de opciones: nada que hacer. CanExecute mantiene el menú deshabilitado.
        ''' </summary>
        Public Shared Sub AccionMenuHerramientasOpciones()
        End Sub

    End Class

End Namespace
