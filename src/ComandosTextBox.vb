' Provides three WPF commands that act on a TextBox passed as the command parameter: clearing its
' text, copying all its text to the clipboard while keeping the user's selection, and filling it
' with a path picked in an open-file dialog. Each class passes its shared execute and can-execute
' routines to the DelegateCommand base constructor, along with its own class name, a description
' and, for two of them, a key gesture. The first two commands are enabled only when the box has
' text, while the file command is always enabled. Each Dispose override is guarded by the
' inherited _disposedValue flag.
Imports System.Windows.Controls

Public Class TextBoxBorrarElContenidoCommand
    Inherits DelegateCommand
    Public Sub New()
        ' The type name from reflection is that of the declaring class, so the command's name is
        ' TextBoxBorrarElContenidoCommand even though the call sits inside the constructor.
        MyBase.New(AddressOf cmdExecute, AddressOf cmdCanExecute, New System.Windows.Input.KeyGesture(System.Windows.Input.Key.D, System.Windows.Input.ModifierKeys.Control, "Borrar [Ctrl+D]"),
                   System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name,
                   "Borra el contenido de texto de un control textBox pasado por parámetro")
    End Sub
    ' https://stackoverflow.com/questions/35389555/viewmodel-control-textbox-from-command
    Private Shared Sub cmdExecute(ByVal parameter As Object)
        If parameter IsNot Nothing Then
            Dim txtBox As TextBox = TryCast(parameter, TextBox)
            If Not txtBox Is Nothing Then
                ' A parameter that is not a TextBox, null included, falls through and nothing
                ' happens; the length test mirrors cmdCanExecute, so an already empty box is left
                ' untouched.
                If txtBox.Text.Length > 0 Then
                    txtBox.Clear()
                End If
            End If
        End If
    End Sub

    Private Shared Function cmdCanExecute(ByVal parameter As Object) As Boolean
            ' Enables the command only for a TextBox holding at least one character, so bound
            ' buttons and the Ctrl+D gesture go inactive on empty boxes or other parameter types.
            Dim bResult As Boolean = False
            If parameter IsNot Nothing Then
                Dim txtBox As TextBox = TryCast(parameter, TextBox)
                If Not txtBox Is Nothing Then
                    If txtBox.Text.Length > 0 Then
                        bResult = True
                    End If
                End If
            End If
            Return bResult
    End Function


    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The flag makes the override run the base disposal at most once per instance, however
        ' many times Dispose is called.
        If Not _disposedValue Then
            _disposedValue = True
            MyBase.Dispose(True)
        End If
    End Sub
End Class

Public NotInheritable Class TextBoxCopiarTodoCommand
    Inherits DelegateCommand
    Public Sub New()
        MyBase.New(AddressOf cmdExecute, AddressOf cmdCanExecute,
                   System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name,
                   "Copiar todo el contenido del textBox en el portapapeles")
    End Sub
    ' https://stackoverflow.com/questions/35389555/viewmodel-control-textbox-from-command
    Private Shared Sub cmdExecute(ByVal parameter As Object)
        If parameter IsNot Nothing Then
            Dim txtBox As TextBox = TryCast(parameter, TextBox)
            If Not txtBox Is Nothing Then
                If txtBox.Text.Length > 0 Then
                    ' Selection and caret are captured before SelectAll replaces them; for the
                    ' text hello with el selected (start 1, length 2), the clipboard receives
                    ' hello and the el selection is put back afterwards.
                    Dim iStart As Integer = txtBox.SelectionStart
                    Dim iLength As Integer = txtBox.SelectionLength
                    Dim iCaret As Integer = txtBox.CaretIndex
                    txtBox.SelectAll()
                    txtBox.Copy()
                    ' The caret goes first: setting it last would collapse the restored selection.
                    txtBox.CaretIndex = iCaret
                    txtBox.SelectionStart = iStart
                    txtBox.SelectionLength = iLength
                End If
            End If
        End If
    End Sub
    ' https://stackoverflow.com/questions/35389555/viewmodel-control-textbox-from-command
    ''' <summary>
    ''' Returns true/false determines availability of cmdExecute
    ''' </summary>
    ''' <param name="parameter"></param>
    ''' <returns></returns>
    Private Shared Function cmdCanExecute(ByVal parameter As Object) As Boolean
            Dim bResult As Boolean = False
            If parameter IsNot Nothing Then
                Dim txtBox As TextBox = TryCast(parameter, TextBox)
                If Not txtBox Is Nothing Then
                    If txtBox.Text.Length > 0 Then
                        bResult = True
                    End If
                End If
            End If
            Return bResult
    End Function

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not _disposedValue Then
            _disposedValue = True
            MyBase.Dispose(True)
        End If
    End Sub
End Class

Public NotInheritable Class TextBoxLoadNombreFicheroCommand
    Inherits DelegateCommand
    Public Sub New()
        MyBase.New(AddressOf cmdExecute, AddressOf cmdCanExecute,
                   System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name,
                   "Buscar un nombre de fichero en el disco duro con un cuadro [OpenFileDialog] y 
                                          cargarlo en un control TextBox recibido por parámetro",
                    New System.Windows.Input.KeyGesture(System.Windows.Input.Key.A, System.Windows.Input.ModifierKeys.Control, "Examinar disco [Ctrl+A]"))
    End Sub
    ' https://stackoverflow.com/questions/35389555/viewmodel-control-textbox-from-command
    Private Shared Sub cmdExecute(ByVal parameter As Object)
        If parameter IsNot Nothing Then
            Dim txtBox As TextBox = TryCast(parameter, TextBox)
            If Not txtBox Is Nothing Then
                Dim openFileDialog As New Microsoft.Win32.OpenFileDialog()

                openFileDialog.Title = "Abrir archivo ..."
                ' Pre-filling FileName with the current text lets the dialog open on the
                ' previously chosen path; an empty box keeps the dialog's default.
                If Not String.IsNullOrEmpty(txtBox.Text) Then
                    openFileDialog.FileName = txtBox.Text
                End If

                openFileDialog.Filter = "Todos los archivos (*.*)|*.*"
                openFileDialog.FilterIndex = 1

                openFileDialog.CheckPathExists = True
                openFileDialog.ValidateNames = True

                ' ShowDialog returns a nullable Boolean; only True, meaning the user confirmed a
                ' file, writes the path, while False or Nothing leaves the text as it was.
                Select Case openFileDialog.ShowDialog
                    Case True : txtBox.Text = openFileDialog.FileName
                    Case Else : ' do nothing
                End Select
            End If
        End If
    End Sub
    ' https://stackoverflow.com/questions/35389555/viewmodel-control-textbox-from-command
    Private Shared Function cmdCanExecute(ByVal parameter As Object) As Boolean
            ' Always enabled, so the command runs with any parameter; cmdExecute ignores anything
            ' that is not a TextBox.
            Return True
    End Function

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not _disposedValue Then
            _disposedValue = True
            MyBase.Dispose(True)
        End If
    End Sub

End Class
