' Code-behind for a window whose menu works through WPF routed commands, each command pairing an
' Executed handler with a CanExecute handler; none of these handlers has a Handles clause. The
' file commands only beep, Print, Print Preview and Options report CanExecute as False, and Close
' shares one close routine with the close button. Tool commands call into WpfMenuMisHerramientas.
' Help commands each build a short-lived WpfMenuAyuda bound to this window, or start a Windows
' system-information program. The only window state changed here is Topmost and the window's
' closing.
Imports System.IO
Imports System.Media
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports RenameImagenes2017.Util.Menus

Public Class WindowSoloMenuCommandTodoElMenu

    ''' <summary>
    ''' Click handler for the close button; it goes through the same routine as the Close command so
    ''' both paths end the window identically.
    ''' </summary>
    Private Sub buttonCerrarForm_Click(sender As Object, e As RoutedEventArgs)
        AccionBotonCerrarForm()
    End Sub

    ''' <summary>
    ''' Plays the system beep through the Visual Basic Audio device helper, the same two lines the
    ''' placeholder command handlers below repeat.
    ''' </summary>
    Private Sub AccionBotonAceptar()
        Dim sys As New Microsoft.VisualBasic.Devices.Audio
        sys.PlaySystemSound(System.Media.SystemSounds.Beep)
    End Sub

    ''' <summary>
    ''' Single close point shared by buttonCerrarForm_Click and CloseCommandBinding_Executed, so any
    ''' extra work done before closing only needs adding here.
    ''' </summary>
    Private Sub AccionBotonCerrarForm()
        Me.Close()
    End Sub


    ''' <summary>
    ''' New, Open, Save, Save All and Save As all do nothing but beep; each gets a fresh Audio
    ''' object per call, so no state carries between invocations.
    ''' </summary>
    Private Sub NewCommandBinding_Executed(ByVal sender As System.Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        Dim sys As New Microsoft.VisualBasic.Devices.Audio
        sys.PlaySystemSound(System.Media.SystemSounds.Beep)
    End Sub

    ''' <summary>
    ''' Returning True unconditionally keeps any source bound to New enabled at all times; WPF
    ''' requeries this, but the answer never changes.
    ''' </summary>
    Private Sub NewCommandBinding_CanExecute(ByVal sender As System.Object, ByVal e As System.Windows.Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
    End Sub

    Private Sub OpenCommandBinding_Executed(ByVal sender As System.Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        Dim sys As New Microsoft.VisualBasic.Devices.Audio
        sys.PlaySystemSound(System.Media.SystemSounds.Beep)
    End Sub

    Private Sub OpenCommandBinding_CanExecute(ByVal sender As System.Object, ByVal e As System.Windows.Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
    End Sub

    Private Sub SaveCommandBinding_Executed(ByVal sender As System.Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        Dim sys As New Microsoft.VisualBasic.Devices.Audio
        sys.PlaySystemSound(System.Media.SystemSounds.Beep)
    End Sub

    Private Sub SaveCommandBinding_CanExecute(ByVal sender As System.Object, ByVal e As System.Windows.Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
    End Sub


    Private Sub SaveAllCmd_Executed(ByVal sender As System.Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        Dim sys As New Microsoft.VisualBasic.Devices.Audio
        sys.PlaySystemSound(System.Media.SystemSounds.Beep)
    End Sub

    Private Sub SaveAllCmd_CanExecute(ByVal sender As System.Object, ByVal e As System.Windows.Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
    End Sub

    Private Sub SaveAsCommandBinding_Executed(ByVal sender As System.Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        Dim sys As New Microsoft.VisualBasic.Devices.Audio
        sys.PlaySystemSound(System.Media.SystemSounds.Beep)
    End Sub

    Private Sub SaveAsCommandBinding_CanExecute(ByVal sender As System.Object, ByVal e As System.Windows.Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
    End Sub

    Private Sub PrintCommandBinding_Executed(ByVal sender As System.Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        Dim sys As New Microsoft.VisualBasic.Devices.Audio
        sys.PlaySystemSound(System.Media.SystemSounds.Beep)
    End Sub

    ''' <summary>
    ''' Setting CanExecute to False makes WPF disable sources bound to Print, so
    ''' PrintCommandBinding_Executed is not reached through the command while this stays False.
    ''' </summary>
    Private Sub PrintCommandBinding_CanExecute(ByVal sender As System.Object, ByVal e As System.Windows.Input.CanExecuteRoutedEventArgs)
        e.CanExecute = False
    End Sub

    Private Sub PrintPreviewCommandBinding_Executed(ByVal sender As System.Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        Dim sys As New Microsoft.VisualBasic.Devices.Audio
        sys.PlaySystemSound(System.Media.SystemSounds.Beep)
    End Sub

    ''' <summary>
    ''' Same as Print: Print Preview is kept disabled, leaving its beep handler unreachable through
    ''' the command.
    ''' </summary>
    Private Sub PrintPreviewCommandBinding_CanExecute(ByVal sender As System.Object, ByVal e As System.Windows.Input.CanExecuteRoutedEventArgs)
        e.CanExecute = False
    End Sub


    Private Sub CloseCommandBinding_Executed(ByVal sender As System.Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        AccionBotonCerrarForm()
    End Sub

    Private Sub CloseCommandBinding_CanExecute(ByVal sender As System.Object, ByVal e As System.Windows.Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
    End Sub


    ''' <summary>
    ''' Launching the calculator, notepad, browser and options is delegated to
    ''' WpfMenuMisHerramientas; these handlers pass nothing from the window.
    ''' </summary>
    Private Sub HerramientasCalculadoraCmd_Executed(ByVal sender As System.Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        WpfMenuMisHerramientas.AccionMenuHerramientasCalculadora()
    End Sub

    Private Sub HerramientasCalculadoraCmd_CanExecute(ByVal sender As System.Object, ByVal e As System.Windows.Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
    End Sub

    Private Sub HerramientasNotepadCmd_Executed(ByVal sender As System.Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        WpfMenuMisHerramientas.AccionMenuHerramientasBlokDeNotas()
    End Sub

    Private Sub HerramientasNotepadCmd_CanExecute(ByVal sender As System.Object, ByVal e As System.Windows.Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
    End Sub


    Private Sub HerramientasNavegadorCmd_Executed(ByVal sender As System.Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        WpfMenuMisHerramientas.AccionMenuHerramientasNavegador()
    End Sub

    Private Sub HerramientasNavegadorCmd_CanExecute(ByVal sender As System.Object, ByVal e As System.Windows.Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
    End Sub

    Private Sub HerramientasOpcionesCmd_Executed(ByVal sender As System.Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        WpfMenuMisHerramientas.AccionMenuHerramientasOpciones()
    End Sub

    ''' <summary>
    ''' Options is disabled by this handler, so its Executed handler above will not fire through the
    ''' command.
    ''' </summary>
    Private Sub HerramientasOpcionesCmd_CanExecute(ByVal sender As System.Object, ByVal e As System.Windows.Input.CanExecuteRoutedEventArgs)
        e.CanExecute = False
    End Sub


    ''' <summary>
    ''' Copies the menu item's checked state into Topmost each time the command runs, so Topmost
    ''' follows the tick on MenuVentanaSiempreVisible rather than toggling independently.
    ''' </summary>
    Private Sub VentanaSiempreVisibleCmd_Executed(ByVal sender As System.Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        Me.Topmost = MenuVentanaSiempreVisible.IsChecked
    End Sub

    Private Sub VentanaSiempreVisibleCmd_CanExecute(ByVal sender As System.Object, ByVal e As System.Windows.Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
    End Sub

    Private Sub MenuAyudaContenidosCmd_Executed(ByVal sender As System.Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        ' A new WpfMenuAyuda is created with this window and disposed by the Using block as soon
        ' as the action returns, so no help object outlives a single menu command.
        Using UnObjetoWpfMenuAyuda As New WpfMenuAyuda(Me)
            UnObjetoWpfMenuAyuda.AccionMenuAyudaContenidos()
        End Using
    End Sub

    Private Sub MenuAyudaWikipediaPaginaInicioCmd_Executed(ByVal sender As System.Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        Using UnObjetoWpfMenuAyuda As New WpfMenuAyuda(Me)
            UnObjetoWpfMenuAyuda.AccionMenuAyudaWikypedia()
        End Using
    End Sub

    Private Sub MenuAyudaLicenciaCmd_Executed(ByVal sender As System.Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        Using UnObjetoWpfMenuAyuda As New WpfMenuAyuda(Me)
            UnObjetoWpfMenuAyuda.AccionMenuAyudaLicencia()
        End Using
    End Sub

    Private Sub MenuAyudaSoporteTecnicoCmd_Executed(ByVal sender As System.Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        Using UnObjetoWpfMenuAyuda As New WpfMenuAyuda(Me)
            UnObjetoWpfMenuAyuda.AccionMenuAyudaSoporteTecnico()
        End Using
    End Sub

    ''' <summary>
    ''' Builds the path to msinfo32.exe inside the folder returned for SpecialFolder.System, so the
    ''' program is taken from the running Windows installation's system directory.
    ''' </summary>
    Private Sub MenuAyudaInformacionSistemaWinInstaladoCmd_Executed(ByVal sender As System.Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        Dim pathToFile As String = System.IO.Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.System), "msinfo32.exe")

        ' FileInfo.FullName yields the absolute form of the combined path that is passed to
        ' Process.Start.
        Dim objFileInfo As New System.IO.FileInfo(pathToFile)

        Try
            ' Nothing as the arguments string starts the program with no command-line arguments;
            ' any exception from Process.Start, such as a missing file, is rethrown by the bare
            ' Throw with its original stack trace.
            System.Diagnostics.Process.Start(objFileInfo.FullName, Nothing)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Same launch pattern as the msinfo32 handler, here for DxDiag.exe in the system folder.
    ''' </summary>
    Private Sub MenuAyudaInformacionSistemaDxDiagCmd_Executed(ByVal sender As System.Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        Dim strPathToFile As String = Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.System), "DxDiag.exe")
        Dim objFileInfo As New System.IO.FileInfo(strPathToFile)
        Try
            System.Diagnostics.Process.Start(objFileInfo.FullName, Nothing)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Sub MenuAyudaInformarErrorCmd_Executed(ByVal sender As System.Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        Using UnObjetoWpfMenuAyuda As New WpfMenuAyuda(Me)
            UnObjetoWpfMenuAyuda.AccionMenuAyudaInformarError()
        End Using
    End Sub

    ''' <summary>
    ''' Each of the remaining help handlers follows the same pattern: a fresh WpfMenuAyuda for this
    ''' window, one action call, then disposal at End Using.
    ''' </summary>
    Private Sub MenuAyudaProporcionarSugerenciaCmd_Executed(ByVal sender As System.Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        Using UnObjetoWpfMenuAyuda As New WpfMenuAyuda(Me)
            UnObjetoWpfMenuAyuda.AccionMenuAyudaInformarError()
        End Using
    End Sub

    ''' <summary>
    ''' The About entry uses that same per-call WpfMenuAyuda pattern.
    ''' </summary>
    Private Sub MenuAyudaAcercaDeCmd_Executed(ByVal sender As System.Object, ByVal e As System.Windows.Input.ExecutedRoutedEventArgs)
        Using UnObjetoWpfMenuAyuda As New WpfMenuAyuda(Me)
            UnObjetoWpfMenuAyuda.AccionMenuAyudaAcercaDe()
        End Using
    End Sub
End Class
