' Abstract base for view models that inherits from
' Util.Interfaces.ImplementacionINotifyDataErrorInfo and overrides Dispose so its cleanup runs
' only once.
#Region " Option "

Option Explicit On
Option Strict On
Option Infer Off

#End Region

#Region " Imports "


#End Region

Public MustInherit Class ModeloVistaBase
    Inherits Util.Interfaces.ImplementacionINotifyDataErrorInfo

#Region " Miembros "

    Private _disposedValue As Boolean  ' Para detectar llamadas redundantes

#End Region

#Region " Constructor "

    Protected Sub New()
        MyBase.New()
    End Sub

#End Region

#Region " Desechador "

    Protected Overrides Sub Dispose(disposing As Boolean)

        If Not _disposedValue Then
            ' The flag is set before the base call, so any later Dispose call returns at once.
            _disposedValue = True
            MyBase.Dispose(True)
        End If
    End Sub

#End Region

End Class
