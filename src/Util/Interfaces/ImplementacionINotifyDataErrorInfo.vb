Imports System.ComponentModel
Imports System.Runtime.CompilerServices


Namespace Util.Interfaces
   ''' <summary>
   ''' Clase para la implementacion del interface INotifyDataErrorInfo
   ''' 
   ''' Permite el notificar a la ventana que un elemento de datos, un atributo, contiene un error 
   ''' </summary>
   ''' <remarks></remarks>
   Public Class ImplementacionINotifyDataErrorInfo
      Inherits ImplementacionINotifyPropertyChanged
      Implements INotifyDataErrorInfo

#Region "implementacion de INotifyDataErrorInfo"

      '    Interface  INotifyDataErrorInfo
      '	Occurs when the validation errors have changed for an object., Gets a value that indicates whether the object has validation errors., 
      '	Gets the validation errors for a specified property or for the entire object., 
      '	Required. Occurs when the validation errors have changed for an object.


      '   Summary:
      '    Defines members that data entity classes can implement to provide custom synchronous 
      '    and asynchronous validation support
      ' instancia para almacenar los nombres de propiedades y mensajes de error de dichas propiedades
      Private _diccionarioErrores As New Dictionary(Of String, List(Of String))
      ''' <summary>
      ''' Guards every change to _diccionarioErrores. ErrorsChanged is raised while the lock is
      ''' held, so handlers run inside it.
      ''' </summary>
      Private _lockDiccionarioErrores As New Object

      Private _disposedValue As Boolean

      ''' <summary>
      ''' Método interno para notificar que la propiedad propertyName tiene una lista 
      ''' de errores añadidos
      ''' </summary>
      ''' <param name="propertyName"></param>
      ''' <remarks></remarks>
      Protected Sub NotifyDataErrorInfoAddTodosLosErrores(listaDeErrores As List(Of String), <CallerMemberName> Optional propertyName As String = Nothing)
         SyncLock _lockDiccionarioErrores
            ' Removing first lets Add replace an existing entry without throwing. The caller's
            ' list itself is stored, so later edits to it raise no event.
            _diccionarioErrores.Remove(propertyName)
            _diccionarioErrores.Add(propertyName, listaDeErrores)
            ' An empty listaDeErrores still leaves the key, so HasErrors becomes True.
            OnErrorsChanged(propertyName)
         End SyncLock
      End Sub

      ''' <summary>
      ''' Método interno para eliminar la notificación del error de propiedades que ha dejado de estar correcta
      ''' </summary>
      ''' <param name="propertyName"></param>
      ''' <remarks></remarks>
      Protected Sub NotifyDataErrorInfoRemoveTodosLosErrores(<CallerMemberName> Optional propertyName As String = Nothing)
         SyncLock _lockDiccionarioErrores
            _diccionarioErrores.Remove(propertyName)
            ' Raised even when the property had no errors stored.
            OnErrorsChanged(propertyName)
         End SyncLock
      End Sub

      ''' <summary>
      ''' Método publico para añadir una notificacion de un error de una propiedad
      ''' </summary>
      ''' <param name="propertyName">el nombre de la propiedad</param>
      ''' <param name="unError">el mensaje de error</param>
      ''' <remarks></remarks>
      Sub NotifyDataErrorInfoAddUnError(unError As String, <CallerMemberName()> Optional propertyName As String = Nothing)
         SyncLock _lockDiccionarioErrores
            ' The first message for a property creates its list.
            If Not _diccionarioErrores.ContainsKey(propertyName) Then
               _diccionarioErrores.Add(propertyName, New List(Of String))
            End If

            ' A message already present is ignored and raises no event.
            If Not _diccionarioErrores(propertyName).Contains(unError) Then
               _diccionarioErrores(propertyName).Add(unError)
               OnErrorsChanged(propertyName)
            End If
         End SyncLock
      End Sub

      ''' <summary>
      ''' Método interno para eliminar un mensaje de una propiedad
      ''' </summary>
      ''' <param name="unError"></param>
      ''' <param name="propertyName"></param>
      ''' <remarks></remarks>
      Protected Sub NotifyDataErrorInfoRemoveUnError(unError As String, <CallerMemberName()> Optional propertyName As String = Nothing)
         SyncLock _lockDiccionarioErrores
            If _diccionarioErrores.ContainsKey(propertyName) AndAlso _diccionarioErrores(propertyName).Contains(unError) Then
               _diccionarioErrores(propertyName).Remove(unError)

               ' Dropping the emptied list keeps HasErrors False once every message is removed.
               If _diccionarioErrores(propertyName).Count = 0 Then
                  _diccionarioErrores.Remove(propertyName)
               End If

               ' Raised only when a message was actually removed.
               OnErrorsChanged(propertyName)
            End If
         End SyncLock
      End Sub

      ''' <summary>
      ''' Propiedad de acceso para establecer y recoger los errores de las propiedades públicas.
      ''' </summary>
      ''' <value></value>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Public Property NotifyDataErrorInfoToListaErrores As Dictionary(Of String, String)
         Set(value As Dictionary(Of String, String))
            NotifyDataErrorInfoSetListaErrores(value)
         End Set
         Get
            Return NotifyDataErrorInfoGetListaErrores()
         End Get
      End Property

      ''' <summary>
      ''' Builds a new dictionary on each call, so changing the result leaves the stored errors
      ''' untouched.
      ''' </summary>
      Private Function NotifyDataErrorInfoGetListaErrores() As Dictionary(Of String, String)
         Dim unaListaDeErrores As New Dictionary(Of String, String)

         If _diccionarioErrores Is Nothing OrElse _diccionarioErrores.Count = 0 Then
            Return unaListaDeErrores
         End If

         ' A property with several messages gets them all, one per line.
         For Each unError In _diccionarioErrores
            unaListaDeErrores.Add(unError.Key, String.Join(Environment.NewLine, unError.Value))
         Next

         Return unaListaDeErrores
      End Function

      Private Sub NotifyDataErrorInfoSetListaErrores(listaErrores As Dictionary(Of String, String))
         ' Every property that loses its errors gets an event, then those in the new set.
         SyncLock _lockDiccionarioErrores
            Dim propiedadesBorradas As New List(Of String)(_diccionarioErrores.Keys)
            _diccionarioErrores.Clear()
            propiedadesBorradas.ForEach(AddressOf OnErrorsChanged)
         End SyncLock

         If listaErrores Is Nothing OrElse listaErrores.Count = 0 Then
            Exit Sub
         End If

         For Each unError In listaErrores
            ' Key is the property name and Value the message. Each entry takes the lock and raises
            ' its own event.
            NotifyDataErrorInfoAddUnError(unError.Value, unError.Key)
         Next
      End Sub

      ''' <summary>
      ''' Evento requerido por el interface
      ''' </summary>
      ''' <remarks></remarks>
      Public Event ErrorsChanged As EventHandler(Of DataErrorsChangedEventArgs) Implements INotifyDataErrorInfo.ErrorsChanged

      ''' <summary>
      ''' Lanza el evento ErrorsChanged con los argumentos indicados
      ''' </summary>
      ''' <param name="e"></param>
      ''' <remarks></remarks>
      Protected Sub OnErrorsChanged(e As DataErrorsChangedEventArgs)
         RaiseEvent ErrorsChanged(Me, e)
      End Sub

      ''' <summary>
      ''' Construye un objeto con los argumentos que contienen el error propertyName
      ''' </summary>
      ''' <param name="propertyName">el nombre de la propiedad</param>
      ''' <remarks></remarks>
      Protected Sub OnErrorsChanged(propertyName As String)
         ' A null or empty propertyName in the arguments refers to the whole object.
         OnErrorsChanged(New DataErrorsChangedEventArgs(propertyName))
      End Sub

      ''' <summary>
      ''' Método para obtener los errores del objeto
      ''' </summary>
      ''' <param name="propertyName">El nombre de la propiedad a la que se dirige la petición</param>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Public Function GetErrors(propertyName As String) As System.Collections.IEnumerable Implements INotifyDataErrorInfo.GetErrors
         ' es una propiedad cualquiera?
         If String.IsNullOrEmpty(propertyName) Then
            ' A null or empty name asks for object-level errors: every message of every property.
            Return _diccionarioErrores.Values.SelectMany(Function(mensajes) mensajes).ToList()

         Else
            If _diccionarioErrores.ContainsKey(propertyName) Then
               Return _diccionarioErrores(propertyName)
            Else
               ' Nothing means the property has no errors.
               Return Nothing
            End If
         End If
      End Function

      ''' <summary>
      ''' Propiedad de solo lectura que permite saber si la clase contiene errores
      ''' </summary>
      ''' <value></value>
      ''' <returns></returns>
      ''' <remarks></remarks>
      ReadOnly Property HasErrors As Boolean Implements INotifyDataErrorInfo.HasErrors
         Get
            ' True while any property has an entry, even an empty list.
            Return _diccionarioErrores.Count > 0
         End Get
      End Property

#End Region ' implementacion de INotifyDataErrorInfo

      Protected Overrides Sub Dispose(disposing As Boolean)
         ' Only the first call reaches the base Dispose.
         If Not _disposedValue Then
            _disposedValue = True
            MyBase.Dispose(True)
         End If
      End Sub

   End Class
End Namespace
