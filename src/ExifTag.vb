''' <summary>
''' Holds one tag entry as an integer id, a field name, a description and a text value. Only Value
''' can change after construction; the other three are set by the four-argument constructor and
''' cleared by Reset or Dispose. An empty instance comes from CreateNew or Empty, because the
''' parameterless constructor is not public. Reset stores empty strings while Dispose stores
''' Nothing, yet IsEmpty reports True after either, because Visual Basic's = on strings treats
''' Nothing and an empty string as equal. ToString renders Description (FieldName) = Value, so a tag
''' with description Width, field name ImageWidth and value 640 gives Width (ImageWidth) = 640.
''' </summary>
Public NotInheritable Class ExifTag
    Implements IDisposable

#Region "#DEFINICIONES#"
    Private _id As Integer = 0
    Private _fieldName As String = String.Empty
    Private _description As String = String.Empty
    Private _value As String = String.Empty

    Public ReadOnly Property Id() As Integer
        Get
            Return _id
        End Get
    End Property

    Public ReadOnly Property FieldName() As String
        Get
            Return _fieldName
        End Get
    End Property

    Public ReadOnly Property Description() As String
        Get
            Return _description
        End Get
    End Property

    Public Property Value() As String
        Get
            Return _value
        End Get
        Set(value As String)
            _value = value
        End Set
    End Property
#End Region

#Region "#CONSTRUCTORES#"
    Public Sub New(ByVal id As Integer, ByVal fieldName As String, ByVal description As String, ByVal value As String)
        _id = id
        _description = description
        _fieldName = fieldName
        _value = value
    End Sub

    Protected Sub New() 'Constructor protegido, se obliga a usar el método de clase para crear una instancia vacía
    End Sub
#End Region

#Region "#MÉTODOS DE CLASE#"
    Public Shared Function CreateNew() As ExifTag
        Return New ExifTag()
    End Function
#End Region

#Region "#MÉTODOS PUBLICOS#"
    Public Sub Reset() 'Resetea los valores para dejar un objeto vacío
        _id = 0
        _fieldName = String.Empty
        _description = String.Empty
        _value = String.Empty
    End Sub

    Public Shared Function Empty() As ExifTag
        Return CreateNew()
    End Function

    ''' <summary>
    ''' Id 0 with blank strings counts as empty, so a tag built through the public constructor with
    ''' id 0 and empty texts is also reported empty.
    ''' </summary>
    Public Function IsEmpty() As Boolean
        If _id = 0 AndAlso
            _fieldName = String.Empty AndAlso
            _description = String.Empty AndAlso
            _value = String.Empty Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Overrides Function ToString() As String
        Return String.Format("{0} ({1}) = {2}", Description, FieldName, Value)
    End Function
#End Region

#Region "IDisposable Support"
    ' Para detectar llamadas redundantes
    Private _disposedValue As Boolean

    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return _disposedValue
        End Get
    End Property

    ' IDisposable
    Protected Sub Dispose(disposing As Boolean)
        If Not Me._disposedValue Then

            ' The flag is set before the fields are cleared, so a second Dispose call skips the
            ' whole block; the disposing argument is never consulted.
            Me._disposedValue = True

            Me._id = 0
            Me._fieldName = Nothing
            Me._description = Nothing
            Me._value = Nothing

        End If
    End Sub


    ' Este código lo agrega Visual Basic correctamente para implementar el modelo descartable.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' No cambie este código. Coloque el código de limpieza en Dispose(disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
