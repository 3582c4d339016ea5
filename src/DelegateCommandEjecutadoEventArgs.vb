''' <summary>
''' Event data that carries a command parameter together with the exception raised, if any. IsValid
''' is True only when no exception was stored.
''' </summary>
Public Class DelegateCommandEjecutadoEventArgs
    Inherits EventArgs

    Private _ex As System.Exception = Nothing
    Private _parameter As Object = Nothing

    ''' <summary>
    ''' The property is typed as Object, so callers must cast it to read exception members.
    ''' </summary>
    Public ReadOnly Property Exception() As Object
        Get
            Return Me._ex
        End Get
    End Property

    Public ReadOnly Property Parameter() As Object
        Get
            Return Me._parameter
        End Get
    End Property

    ''' <summary>
    ''' Validity depends only on the exception passed to the constructor. The parameter plays no
    ''' part in it.
    ''' </summary>
    Public ReadOnly Property IsValid() As Boolean
        Get
            If Me._ex Is Nothing Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public Sub New(ByVal parameter As Object, ByVal ex As System.Exception)
        Me._ex = ex
        Me._parameter = parameter
    End Sub
End Class
