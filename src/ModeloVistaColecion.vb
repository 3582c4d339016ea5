' Base for view models that raise PropertyChanged. Subclasses call OnPropertyChanged from a
' property setter, where CallerMemberName fills in the property name, or pass ready-made event
' args. Both paths end in the string overload, which decides whether the event is raised.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices

Public Class ModeloVistaColecion
    Implements INotifyPropertyChanged


    Public Sub New()

    End Sub

#Region "[INotifyPropertyChanged] Implementación Simple del Patrón"

    Public Event PropertyChanged(ByVal sender As Object,
                                 ByVal e As PropertyChangedEventArgs) _
                                 Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' <para>
    '''             - Version Buena OK
    ''' </para>
    ''' </summary>
    ''' <param name="e"></param>
    ''' <exception cref="System.ArgumentException"></exception>
    Protected Sub OnPropertyChanged(ByVal e As PropertyChangedEventArgs)

        ' A Nothing argument is rejected with ArgumentException before e.PropertyName is read.
        If e Is Nothing Then
            Throw _
                New ArgumentException("No se admiten valores Nothing")
        End If
        ' Forwards to the string overload, so args with an empty or blank name raise no event.
        Me.OnPropertyChanged(e.PropertyName)
    End Sub

    ''' <summary>
    ''' <para>
    '''             - Version Original
    '''             - Version Buena OK
    ''' </para>
    ''' </summary>
    ''' <param name="nombreDeLaPropiedadChanged"></param>
    Protected Sub OnPropertyChanged(<CallerMemberName> Optional ByVal nombreDeLaPropiedadChanged _
                                                                            As String = Nothing)
        ' Empty, blank or Nothing names are dropped silently. WPF reads an empty name as "all
        ' properties changed", so that kind of refresh cannot be requested through this method.
        If String.IsNullOrWhiteSpace(nombreDeLaPropiedadChanged) = False Then
            RaiseEvent PropertyChanged(Me,
                                       New PropertyChangedEventArgs(nombreDeLaPropiedadChanged))
        End If


    End Sub
#End Region


End Class
