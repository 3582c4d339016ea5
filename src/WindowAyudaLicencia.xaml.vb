' Shows the full license text in a text box and keeps the window's placement, topmost flag, state
' and a slider value between runs. Initialization fills the text before it loads the settings, and
' closing saves them, including the slider value as the font size. A child window field is created
' on demand by one helper, centered on this window, and released by another. Two shared functions
' build the long and short license texts. A hyperlink handler opens the link's address with the
' system's default handler.
Imports System.ComponentModel
Imports System.IO

Public Class WindowAyudaLicencia

    ''' <summary>
    ''' Child window that OpenVentanaEspera reuses and CloseVentanaEspera releases; it stays Nothing
    ''' until the first open.
    ''' </summary>
    Private _objWinEspera As WindowAyudaEsperaUnMomento = Nothing

    Private Class LocalVentanaSettings
        Inherits MyUserSettings
    End Class

    Private Sub CloseCommandBinding_Executed(sender As Object, e As System.Windows.Input.ExecutedRoutedEventArgs)
        AccionCerrarVentana()
    End Sub

    Private Sub CloseCommandBinding_CanExecute(sender As Object, e As System.Windows.Input.CanExecuteRoutedEventArgs)
        e.CanExecute = True
    End Sub

    Private Sub AccionCerrarVentana()
        Me.Close()
    End Sub

    Private Sub OpenVentanaEspera()
        ' A new instance is built only when none exists or the current one reports ZIsClosed, and
        ' otherwise the existing one is shown again. Owner and CenterOwner are set before Show so
        ' the first display is centered on this window.
        If _objWinEspera Is Nothing OrElse _objWinEspera.ZIsClosed Then
            _objWinEspera = New WindowAyudaEsperaUnMomento
            _objWinEspera.Owner = Me
            _objWinEspera.WindowStartupLocation = System.Windows.WindowStartupLocation.CenterOwner
        End If
        _objWinEspera.Show()
    End Sub

    Private Sub CloseVentanaEspera()
        ' The child is closed only if it does not report ZIsClosed, and the reference is then
        ' dropped so the next open builds a fresh instance.
        If Not _objWinEspera Is Nothing Then
            If Not _objWinEspera.ZIsClosed Then
                _objWinEspera.Close()
            End If
            _objWinEspera = Nothing
        End If
    End Sub

    Private Sub Window_MouseDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        If e.ChangedButton = System.Windows.Input.MouseButton.Left Then
            Me.DragMove()
        End If
    End Sub

    ''' <summary>
    ''' A right click anywhere closes the window, which also runs the settings save through the
    ''' Closing handler.
    ''' </summary>
    Private Sub Window_MouseRightButtonDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        AccionCerrarVentana()
    End Sub


    Private Sub MainWindow_Initialized(sender As Object, e As System.EventArgs) Handles Me.Initialized
        InicializacionCamposFormulario()
        LeerDatosVentanaDeSettings()
    End Sub

    Private Sub MainWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        GuardarDatosVentanaEnSettings()
    End Sub

    Private Sub InicializacionCamposFormulario()
        ' The text box is refilled with the full license text each time the window initializes,
        ' and nothing reads it back on close.
        textBoxLicencia.Text = GetCopyRightsCompleto()
    End Sub

    Friend Sub GuardarDatosVentanaEnSettings()
        Try
            Dim objVentanaSettings = New LocalVentanaSettings()
            If WindowState = WindowState.Normal Then

                objVentanaSettings.WindowLeft = Me.Left
                objVentanaSettings.WindowTop = Me.Top
                objVentanaSettings.WindowWidth = Me.Width
                objVentanaSettings.WindowHeight = Me.Height
            Else

                objVentanaSettings.WindowLeft = Me.RestoreBounds.Left
                objVentanaSettings.WindowTop = Me.RestoreBounds.Top

            End If

            objVentanaSettings.WindowTopMost = Me.Topmost
            objVentanaSettings.WindowState = Me.WindowState

            ' The slider value is stored as the window font size next to the placement values and
            ' goes back into the slider on load.
            objVentanaSettings.WindowFontSize = sliderFontSize.Value

            objVentanaSettings.Save()

        Catch ex As Exception
            'NO hay que hacer nada
            Throw
        End Try
    End Sub

    Friend Sub LeerDatosVentanaDeSettings()
        Try
            Dim objVentanaSettings = New LocalVentanaSettings()
            ' CInt rounds the stored left, so 120.7 becomes 121 and restores the saved size and,
            ' unless the window centers on its owner, the saved position. A value of 0 or less
            ' leaves both untouched.
            If CInt(objVentanaSettings.WindowLeft) > 0 Then
                If Me.WindowStartupLocation <> System.Windows.WindowStartupLocation.CenterOwner Then
                    Me.Left = objVentanaSettings.WindowLeft
                    Me.Top = objVentanaSettings.WindowTop
                End If
                Me.Width = objVentanaSettings.WindowWidth
                Me.Height = objVentanaSettings.WindowHeight
            End If
            Me.Topmost = objVentanaSettings.WindowTopMost
            Me.WindowState = objVentanaSettings.WindowState
            ' The slider is set after the window state is applied, and WPF coerces a stored value
            ' outside the slider's range to its nearest limit.
            sliderFontSize.Value = objVentanaSettings.WindowFontSize
        Catch ex As Exception
            'No hay que hacer nada
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Builds the long license text line by line in a StringWriter. Each WriteLine appends a
    ''' newline, so the result ends with one and contains a blank line where an empty string is
    ''' written. It is Shared, so it can be called without an instance.
    ''' </summary>
    Public Shared Function GetCopyRightsCompleto() As String
        Dim CopyRight As String
        Using sw As New StringWriter()

            sw.WriteLine(".")
            sw.WriteLine("======================================================.")
            sw.WriteLine("CopyRights.")
            sw.WriteLine("======================================================.")
            sw.WriteLine(".")
            sw.WriteLine("Yo, que soy el titular de los derechos de autor de esta obra, la publico en los términos de la siguiente licencia:")
            sw.WriteLine("A pesar de las ¿ Exhaustivas ? , ¿ Intensas ?, y ¿ cuidadosas ? -ja, ja, ja.- pruebas a que he sometido este código, ")
            sw.WriteLine("el principio de Murphy siempre esta trabajando y dice que si algo puede ir mal seguro que va mal. ")
            sw.WriteLine("Por esa razón, Este código se proporciona  *Como esta* sin ninguna garantía de ninguna clase.")
            sw.WriteLine("Este código es BirraWare, es decir, si lo emplea, esta obligado de forma ineludible a:.")
            sw.WriteLine("- Indicar claramente el autor -o sea mi nombre- y el sitio Web de donde se lo ha copiado -o sea mi web-. ")
            sw.WriteLine("- invitar a una birrita fresquita al creador del mismo. -o sea soy yo el que tiene que beberse la cerveza-.")
            sw.WriteLine("- Si no me localiza, me conformo con que me envíe un *Emilio* contándome para que lo ha empleado, tengo curiosidad por saber por donde circula.")
            sw.WriteLine("- Si hace algo interesante, por favor, envíeme una copia, me gustaría verlo.")
            sw.WriteLine(".")
            sw.WriteLine("======================================================.")
            sw.WriteLine("Esta obra está bajo una Licencia Creative Commons Atribución-NoComercial-SinDerivar 4.0 Internacional.")
            sw.WriteLine("Se puede consultar una copia  de la licencia http://creativecommons.org/licenses/by-nc-nd/4.0/.")
            sw.WriteLine(".")
            sw.WriteLine("This work is licensed under the Creative Commons Attribution-NonCommercial-NoDerivatives 4.0 International License.")
            sw.WriteLine("To view a copy of this license, visit http://creativecommons.org/licenses/by-nc-nd/4.0/ or ")
            sw.WriteLine("send a letter to Creative Commons, PO Box 1866, Mountain View, CA 94042, USA.")
            sw.WriteLine(".")
            sw.WriteLine("En definitiva: usted es libre de:.")
            sw.WriteLine("- Compartir - copiar y redistribuir el material en cualquier medio o formato. ")
            sw.WriteLine("Bajo las siguientes condiciones:. ")
            sw.WriteLine("Atribución — debe dar crédito apropiado, proporcionar un enlace hacia la licencia y el indicar si se realizaron cambios.")
            sw.WriteLine("- - Puede hacerlo de cualquier manera razonable, pero no de una manera que sugiera que tiene el apoyo del licenciador o lo recibe por el uso que hace. ")
            sw.WriteLine("- No Comercial - No puede utilizar el material para una finalidad comercial. ")
            sw.WriteLine("- Sin Modificaciones – En caso de alterar, transformar o ampliar este trabajo, usted no puede distribuir el material modificado.")
            sw.WriteLine("")
            sw.WriteLine("- No hay restricciones adicionales.")
            sw.WriteLine("- - No puede aplicar términos legales o medidas tecnológicas que legalmente restrinjan realizar aquello que la licencia permite. ")

            sw.Flush()
            ' Flush runs before ToString so the whole buffer is captured, and the string is
            ' returned after the writer is disposed.
            CopyRight = sw.ToString()
        End Using

        Return CopyRight
    End Function


    ''' <summary>
    ''' Short form that holds only the two-line notice and also ends with a newline. Being Shared,
    ''' it can be used without opening this window.
    ''' </summary>
    Public Shared Function GetCopyRightsSencilla() As String
        Dim CopyRight As String
        Using sw As New StringWriter()
            sw.WriteLine("Esta obra está bajo una Licencia Creative Commons Atribución-NoComercial-SinDerivar 4.0 Internacional.")
            sw.WriteLine("Se puede consultar una copia  de la licencia http://creativecommons.org/licenses/by-nc-nd/4.0/.")

            CopyRight = sw.ToString()
        End Using

        Return CopyRight
    End Function

    Private Sub HiperlinkVerLicencia_Click(sender As Object, e As System.Windows.RoutedEventArgs)
        ExecuteHypeLink(sender)
    End Sub

    ''' <summary>
    ''' The CType cast throws for any sender that is not a Hyperlink, so the Nothing check only
    ''' guards against a missing sender. NavigateUri must be set and absolute, because reading
    ''' AbsoluteUri throws otherwise.
    ''' </summary>
    Private Sub ExecuteHypeLink(sender As Object)
        Dim hyperLink As System.Windows.Documents.Hyperlink = CType(sender, System.Windows.Documents.Hyperlink)

        'Abrimos el link en el navegador:
        If hyperLink IsNot Nothing Then

            Dim url As New Uri(hyperLink.NavigateUri.AbsoluteUri)
            ' A well-formed address goes to Process.Start, which opens it with the system's
            ' default handler. Otherwise the link is disabled so it cannot be clicked again.
            If url.IsWellFormedOriginalString() Then
                System.Diagnostics.Process.Start(url.AbsoluteUri, Nothing)
            Else
                hyperLink.IsEnabled = False
            End If
        End If
    End Sub

End Class
