''' <summary>
''' Entrada de una carpeta: una caja de texto y el botón "Examinar disco". ValueChanged se lanza
''' solo cuando el usuario confirma una carpeta que existe (Enter o el botón); asignar Text desde
''' el código no lanza nada.
''' </summary>
Public Class UC_FolderEntry

    Public Shared ReadOnly TextProperty As DependencyProperty =
        DependencyProperty.Register("Text", GetType(String), GetType(UC_FolderEntry),
                                    New FrameworkPropertyMetadata(String.Empty, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault))

    Public Property Text As String
        Get
            Return CStr(GetValue(TextProperty))
        End Get
        Set(value As String)
            SetValue(TextProperty, value)
        End Set
    End Property

    Public Shared ReadOnly ValueChangedEvent As RoutedEvent =
        EventManager.RegisterRoutedEvent("ValueChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_FolderEntry))

    Public Custom Event ValueChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(ValueChangedEvent, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ValueChangedEvent, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As RoutedEventArgs)
            Me.RaiseEvent(e)
        End RaiseEvent
    End Event

    Private Sub textBoxCarpeta_KeyDown(sender As Object, e As KeyEventArgs)
        If e.Key = Key.Enter Then
            ConfirmarCarpeta()
        End If
    End Sub

    ''' <summary>
    ''' El comando "Examinar disco" escribe en la caja el fichero elegido; su carpeta pasa a ser
    ''' Text. Si el usuario cancela, la caja no cambia y no se confirma nada.
    ''' </summary>
    Private Sub buttonExaminarDisco_Click(sender As Object, e As RoutedEventArgs)
        Dim textoAnterior As String = Me.textBoxCarpeta.Text
        Using comandoExaminarDisco As New TextBoxLoadNombreFicheroCommand
            comandoExaminarDisco.Execute(Me.textBoxCarpeta)
        End Using
        If Not String.Equals(textoAnterior, Me.textBoxCarpeta.Text) Then
            Me.Text = System.IO.Path.GetDirectoryName(Me.textBoxCarpeta.Text)
            ConfirmarCarpeta()
        End If
    End Sub

    Private Sub ConfirmarCarpeta()
        If System.IO.Directory.Exists(Me.Text) Then
            RaiseEvent ValueChanged(Me, New RoutedEventArgs(ValueChangedEvent, Me))
        End If
    End Sub

End Class
