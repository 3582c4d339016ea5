''' <summary>
''' Counts occurrences under a text label: the constructor stores the label with a count of zero,
''' AddUno adds one per call, and ToString gives a fixed-width report line.
''' </summary>
Friend Class Contador
    Private _Numero As Integer
    Public Property Numero() As Integer
        Get
            Return Me._Numero
        End Get
        Set(ByVal Value As Integer)
            Me._Numero = Value
        End Set
    End Property

    Private _Descripcion As String
    Public Property Descripcion() As String
        Get
            Return Me._Descripcion
        End Get
        Set(ByVal Value As String)
            Me._Descripcion = Value
        End Set
    End Property

    Sub New(ByVal paramDescripcion As String)
        Me.Numero = 0
        Me.Descripcion = String.Empty
        Me.Descripcion = paramDescripcion
    End Sub

    Public Sub AddUno()
        Me.Numero += 1
    End Sub

    Public Overrides Function ToString() As String
        ' A count of zero or less gives an empty string, so unused counters drop out of a report.
        ' For example, label "Fotos" with count 3 gives "Fotos" left-aligned in 42 columns, then
        ' "[  3] ".
        If Me.Numero > 0 Then
            Return String.Format("{0,-42} [{1,3}] ", Me.Descripcion, Me.Numero)
        End If

        Return String.Empty
    End Function
End Class
