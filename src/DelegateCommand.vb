''' <summary>
''' ICommand que llama a los delegados recibidos: base de los comandos de la aplicación.
''' CanExecuteChanged va por CommandManager.RequerySuggested, así WPF vuelve a preguntar solo.
''' </summary>
Public Class DelegateCommand
    Implements ICommand
    Implements IDisposable

    ''' <summary>
    ''' Set once by the constructor and cleared by Dispose, while Execute and CanExecute invoke it
    ''' with no null check, so the command must not be run or queried after Dispose.
    ''' </summary>
    Private campoExecute As Action(Of Object)
    Private campoCanExecute As Func(Of Object, Boolean)
    ''' <summary>
    ''' Stays Nothing when the four-argument constructor is used, and only the constructors that
    ''' receive a KeyGesture fill it.
    ''' </summary>
    Private campoGestoTeclado As KeyGesture
    Private campoNombre As String
    Private campoDescripcion As String

    ''' <summary>
    ''' Las clases derivadas lo marcan antes de llamar a MyBase.Dispose.
    ''' </summary>
    Protected _disposedValue As Boolean

#Region "Constructores"

    ''' <summary>
    ''' Each of the other constructors ends up here, so this is the only place that stores the
    ''' delegates, the name and the description.
    ''' </summary>
    Public Sub New(paramExecute As Action(Of Object), paramCanExecute As Func(Of Object, Boolean),
                   paramNombre As String, paramDescripcion As String)
        Me.campoExecute = paramExecute
        Me.campoCanExecute = paramCanExecute
        Me.campoNombre = paramNombre
        Me.campoDescripcion = paramDescripcion
    End Sub

    ''' <summary>
    ''' The chained call must come first, because it is what stores the delegates, and the gesture
    ''' is added afterwards.
    ''' </summary>
    Public Sub New(paramExecute As Action(Of Object), paramCanExecute As Func(Of Object, Boolean),
                   paramGestoTeclado As KeyGesture, paramNombre As String, paramDescripcion As String)
        Me.New(paramExecute, paramCanExecute, paramNombre, paramDescripcion)
        Me.campoGestoTeclado = paramGestoTeclado
    End Sub

    ''' <summary>
    ''' Takes the same values with the gesture last, the order TextBoxLoadNombreFicheroCommand
    ''' passes them in, and forwards them unchanged.
    ''' </summary>
    Public Sub New(paramExecute As Action(Of Object), paramCanExecute As Func(Of Object, Boolean),
                   paramNombre As String, paramDescripcion As String, paramGestoTeclado As KeyGesture)
        Me.New(paramExecute, paramCanExecute, paramGestoTeclado, paramNombre, paramDescripcion)
    End Sub

#End Region

#Region "ICommand"

    Public Sub Execute(parameter As Object) Implements ICommand.Execute
        Me.campoExecute(parameter)
    End Sub

    Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
        Return Me.campoCanExecute(parameter)
    End Function

    Public Custom Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged
        AddHandler(value As EventHandler)
            ' Handlers are attached to the static CommandManager.RequerySuggested rather than
            ' stored in this object, so WPF decides when CanExecute is asked again.
            AddHandler CommandManager.RequerySuggested, value
        End AddHandler
        RemoveHandler(value As EventHandler)
            RemoveHandler CommandManager.RequerySuggested, value
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
            ' Raising the event calls no handler directly: it asks WPF to requery every command.
            CommandManager.InvalidateRequerySuggested()
        End RaiseEvent
    End Event

#End Region

#Region "IDisposable"

    ''' <summary>
    ''' Suelta los delegados. Las clases derivadas ya han marcado _disposedValue al llegar aquí.
    ''' </summary>
    Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
        ' Set here as well, so a DelegateCommand used directly, such as QuitCmd, is also marked
        ' when it is disposed.
        Me._disposedValue = True
        Me.campoExecute = Nothing
        Me.campoCanExecute = Nothing
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
