' Defines the exception type for data-access errors, with the usual four constructors plus the
' serialization one. The overloads that take a message or an inner exception validate only after
' the base constructor has run. Blank text or a missing inner exception therefore makes
' construction throw ArgumentException instead of returning a CRUDException.
Imports System.Runtime.Serialization

Namespace LayerAccesoDatos
    <Serializable> Public Class CRUDException
        Inherits Exception

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(message As String)
            MyBase.New(message)
            If String.IsNullOrWhiteSpace(message) Then Throw New ArgumentException("Falta un mensaje describiendo el error", message)
        End Sub

        Public Sub New(innerException As Exception)
            ' The ?. operator passes Nothing instead of failing when innerException is missing,
            ' which lets the check on the next line raise the ArgumentException.
            MyBase.New(innerException?.Message, innerException)
            If innerException Is Nothing Then Throw New ArgumentException("Falta el objeto 'Exception' que contiene el error", innerException)
        End Sub

        Public Sub New(message As String, innerException As Exception)
            MyBase.New(message, innerException)
            If String.IsNullOrWhiteSpace(message) Then Throw New ArgumentException("Falta un mensaje describiendo el error", message)
            If innerException Is Nothing Then Throw New ArgumentException("Falta el objeto 'Exception' que contiene el error", innerException)
        End Sub

        Protected Sub New(info As SerializationInfo, context As StreamingContext)
            MyBase.New(info, context)
        End Sub

    End Class
End Namespace
