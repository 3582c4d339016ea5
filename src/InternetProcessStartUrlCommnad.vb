''' <summary>
''' Clase que implementa ulna interfaz con el sistema operativo para arrancar un programa
''' </summary>
Public Class InternetProcessStartUrlCommnad
    Inherits DelegateCommand
    Public Sub New()
        MyBase.New(AddressOf cmdExecute, AddressOf cmdCanExecute,
                   System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name,
                   "Pone en marcha la Uri recibida a través del parámetro, la idea es que sea una canción")
    End Sub
    Private Shared Sub cmdExecute(ByVal parameter As Object)
        If parameter IsNot Nothing Then
            Dim s As String = TryCast(parameter, String)
            If Not s Is Nothing Then
                If (Not String.IsNullOrWhiteSpace(s)) Then
                    ' Hands the string to the operating system shell with no arguments; this
                    ' routine only rejects null or blank strings and does not repeat the URI check
                    ' done in cmdCanExecute.
                    Process.Start(s, Nothing)
                End If
            End If
        End If
    End Sub

    Private Shared Function cmdCanExecute(ByVal parameter As Object) As Boolean
            Dim bResult As Boolean = False
            Dim s As String = TryCast(parameter, String)
            If parameter IsNot Nothing AndAlso Not s Is Nothing Then
                Dim myuri As Uri = Nothing
                ' Requires an absolute, well-formed URI: a relative string such as a bare file
                ' name fails TryCreate with UriKind.Absolute and leaves the result False, as does
                ' a non-string or null parameter in the Else branch.
                If Uri.TryCreate(s, UriKind.Absolute, myuri) Then
                    bResult = myuri.IsWellFormedOriginalString()
                End If
            Else
                Return False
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
