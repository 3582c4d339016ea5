' Serializable exception base with Protected constructors only, so only subclasses create it; the
' message and inner-exception constructors call the base first, then throw ArgumentNullException
' for a blank message or a missing inner exception.
#Region " Option "
Option Explicit On
Option Strict On
Option Infer Off
#End Region

<Serializable>
Public Class ModeloVistaException
    Inherits Exception

    Protected Sub New()
    End Sub

    Protected Sub New(ByVal message As String)

        MyBase.New(message)
        ' Whitespace-only text counts as blank, so " " is rejected too.
        If (String.IsNullOrWhiteSpace(message)) Then
            Throw New ArgumentNullException("message")
        End If

    End Sub

    Protected Sub New(ByVal innerException As Exception)

        ' Nothing is passed as the message, so Exception supplies its default message text.
        MyBase.New(Nothing, innerException)
        If (innerException Is Nothing) Then
            Throw New ArgumentNullException("inner")
        End If

    End Sub

    Protected Sub New(ByVal message As String, ByVal innerException As Exception)

        MyBase.New(message, innerException)
        If (String.IsNullOrWhiteSpace(message)) Then
            Throw New ArgumentNullException("message")
        End If
        If (innerException Is Nothing) Then
            Throw New ArgumentNullException("inner")
        End If

    End Sub

    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo,
                      ByVal context As System.Runtime.Serialization.StreamingContext)

        MyBase.New(info, context)
    End Sub
End Class
