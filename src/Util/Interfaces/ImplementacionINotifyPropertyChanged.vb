Imports System.Globalization
Imports System.Runtime.CompilerServices
Imports System.ComponentModel

Namespace Util.Interfaces
''' <summary>
''' Permite a las diferentes clases UI tener disponible la implementacion de INotifyPropertyChanged en todas sus formas
''' </summary>
''' <remarks>
''' Herencia:
'''  Clase que se hereda--> Any clase
'''    El heredar es para facilitar la comportamiento standard del INotifyPropertyChanged
''' Quien lo utiliza.
'''   Cualquier clase que implemente el interface: - INotifyPropertyChanged
'''                                                - INotifyPropertyChanging
'''                                                Lo que suele llamarse - ViewModel (o alguna modificación)     
'''
'''    Que haya implementado el interface IDisposable
'''
''' Ejemplo de Uso en la implementacion:
'''
'''
''' 1) En la declaracion
''' Class Algo: Inherits ImplementacionINotifyPropertyChanged
'''
''' Dim _unaPropiedadBienHecha As String
'''
''' Public Property UnaPropiedadBienHecha As String
'''   Get
'''     Return Me._unaPropiedadBienHecha
'''   End Get
'''   Set(value As String)
'''      Me._unaPropiedadBienHecha = value
'''      Me.OnPropertyChanged()
'''   End Set
''' End Property
''' </remarks>
<Serializable()>
Public Class ImplementacionINotifyPropertyChanged
  Implements INotifyPropertyChanged
  Implements INotifyPropertyChanging
  Implements IDisposable

  ''' <summary>
  ''' Sobre escribir asi
  ''' </summary>
  <NonSerialized>
  Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

  ''' <summary>
  ''' Sobre escribir asi
  ''' </summary>
  <NonSerialized>
  Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging

  ''' <summary>
  ''' Starts the last-name store as an empty string, so GetNamePropertyChanged never reads Nothing
  ''' before the first notification.
  ''' </summary>
  Public Sub New()
    Me.GetNamePropertyChanged = String.Empty
  End Sub

  ''' <summary>
  ''' Permite que se notifique el cambio propiedades sin tener que informar el nombre de ellas
  ''' </summary>
  ''' <param name="e"></param>
  Protected Sub OnPropertyChanged(e As PropertyChangedEventArgs)
    ' Nothing is rejected before PropertyName is read, so callers get an ArgumentException rather
    ' than a NullReferenceException.
    If e Is Nothing Then
      Throw New ArgumentException("No se admiten valores Nothing")
    End If
    ' Forwards to the string overload, so args whose name is empty or whitespace raise no event at
    ' all.
    Me.OnPropertyChanged(e.PropertyName)
  End Sub

  ''' <summary>
  ''' Permite que se notifique el cambio propiedades sin tener que informar el nombre de ellas
  ''' </summary>
  ''' <param name="e"></param>
  Protected Sub OnPropertyChanging(e As PropertyChangingEventArgs)
    If e Is Nothing Then
      Throw New ArgumentException("No se admiten valores Nothing")
    End If
    Me.OnPropertyChanging(e.PropertyName)
  End Sub

  ''' <summary>
  ''' Permite que se notifique el cambio propiedades sin tener que informar el nombre de ellas
  ''' </summary>
  Protected Sub OnPropertyChanged(<CallerMemberName> Optional nombreDeLaPropiedadChanged As String = Nothing)
    ' Empty or whitespace names are dropped silently: no event fires and the stored name keeps its
    ' old value. WPF reads an empty name as "all properties changed", so that notification cannot
    ' be sent through this method.
    If Not String.IsNullOrWhiteSpace(nombreDeLaPropiedadChanged) Then
      ' The name is stored before the event is raised, so handlers that read
      ' GetNamePropertyChanged see the property being notified.
      Me.GetNamePropertyChanged = nombreDeLaPropiedadChanged
      RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(nombreDeLaPropiedadChanged))
    End If
  End Sub
  ''' <summary>
  ''' Permite que se notifique el cambio propiedades sin tener que informar el nombre de ellas
  ''' </summary>
  ''' <param name="nombreDeLaPropiedadChanging"></param>
  Protected Sub OnPropertyChanging(<CallerMemberName> Optional nombreDeLaPropiedadChanging As String = Nothing)
    If Not String.IsNullOrWhiteSpace(nombreDeLaPropiedadChanging) Then
      ' Shares the stored name with the changed path, so GetNamePropertyChanged holds whichever
      ' name was notified last, whether changing or changed.
      Me.GetNamePropertyChanged = nombreDeLaPropiedadChanging
      RaiseEvent PropertyChanging(Me, New PropertyChangingEventArgs(nombreDeLaPropiedadChanging))
    End If
  End Sub

  Private _GetNamePropertyChanged As String

  ''' <summary>
  ''' Guarda el nombre de la última peopiedad cambiada
  ''' Para poder usar esto hay que habeer puesto los atributos
  ''' ReadOnly Propetiy GetName
  ''' </summary>
  ''' <returns></returns>
  Public Property GetNamePropertyChanged As String
    Get
      Return Me._GetNamePropertyChanged
    End Get
    Set(value As String)
      Me._GetNamePropertyChanged = value
    End Set
  End Property

  ''' <summary>
  ''' Tratamiento de caracteres especiales. (Para implementaciones futuras)
  ''' </summary>
  ''' <param name="nombreDeLaPropiedadChanged"></param>
  Private Function CorregirNombrePropiedad(nombreDeLaPropiedadChanged As String) As String
    ' Strips one leading accessor or special-member prefix: "set_Nombre" gives "Nombre" and
    ' ".ctor" gives an empty string. Empty or whitespace input returns String.Empty.
    Dim valorARetornar As String = String.Empty
    If Not String.IsNullOrWhiteSpace(nombreDeLaPropiedadChanged) Then
      valorARetornar = nombreDeLaPropiedadChanged
      ' The upper-case copy is used only for the tests. Removal works on the original, so the rest
      ' of the name keeps its case.
      Dim valor As String = nombreDeLaPropiedadChanged.ToUpper(CultureInfo.CurrentCulture)
      If valor.StartsWith("SET_", StringComparison.CurrentCultureIgnoreCase) OrElse
         valor.StartsWith("GET_", StringComparison.CurrentCultureIgnoreCase) Then
        valorARetornar = valorARetornar.Remove(0, 4)
      End If
      If valor.StartsWith(".CTOR", StringComparison.CurrentCultureIgnoreCase) Then
        valorARetornar = valorARetornar.Remove(0, 5)
      End If
      If valor.StartsWith(".CCTOR", StringComparison.CurrentCultureIgnoreCase) Then
        valorARetornar = valorARetornar.Remove(0, 6)
      End If
      If valor.StartsWith("FINALIZE", StringComparison.CurrentCultureIgnoreCase) Then
        valorARetornar = valorARetornar.Remove(0, 8)
      End If
    End If
    Return valorARetornar
  End Function

  ''' <summary>
  ''' Comprueba en el 'DEBUG' que la propiedad está en el padre
  ''' </summary>
  ''' <param name="nombreDeLaPropiedadChanged"></param>
  <Conditional("DEBUG")>
  <DebuggerStepThrough()>
  Private Sub auxVerificarNombrePropiedad(nombreDeLaPropiedadChanged As String)
    ' Calls to this method are compiled only into DEBUG builds. The indexer returns Nothing when
    ' the instance exposes no property with that name.
    Dim pdc As ComponentModel.PropertyDescriptorCollection = ComponentModel.TypeDescriptor.GetProperties(Me)
    If pdc IsNot Nothing Then
      If pdc(nombreDeLaPropiedadChanged) Is Nothing Then
        Dim source As String = System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name
        Dim nombre As String = ComponentModel.TypeDescriptor.GetClassName(Me)
        Dim listaTotalPropiedades As List(Of String) = New List(Of String)()
        For Each ot As Object In pdc
          listaTotalPropiedades.Add(CStr(ot))
        Next
      End If
      pdc = Nothing
    End If
  End Sub

  ''' <summary>
  ''' Calcula cuales son las propiedades de una clase (Para Debug en VS 2015)
  ''' </summary>
  Private Shared Function ListaPropiedadesDeLaClase(unaClase As Object) As List(Of String)
    ' Never returns Nothing: a Nothing argument gives an empty list.
    Dim valor As New List(Of String)
    If (unaClase IsNot Nothing) Then
      Dim misPropiedades As ComponentModel.PropertyDescriptorCollection = ComponentModel.TypeDescriptor.GetProperties(unaClase)
      If (misPropiedades IsNot Nothing) Then
        For Each miPropiedad As ComponentModel.PropertyDescriptor In misPropiedades
          valor.Add(miPropiedad.Name)
        Next
      End If
    End If
    Return valor
  End Function

#Region " Sección IDisposable "

#Region " Miembros IDISPOSABLE "

  Private _disposedValue As Boolean   ' Para detectar llamadas redundantes.

  Public ReadOnly Property IsDisposed As Boolean
    Get
      Return Me._disposedValue
    End Get
  End Property

  ''' <summary>
  ''' Rutina de liberación.
  ''' </summary>
  ''' <param name="quienMeLLama">True accede a liberar miembros, false no</param>
  Protected Overridable Sub Dispose(ByVal quienMeLLama As Boolean)
    ' Only the flag is set here, and repeated calls do nothing. An override that skips
    ' MyBase.Dispose leaves IsDisposed False.
    If Not Me._disposedValue Then
      'Hay dos posibilidades de uso de Dispose una viene del Framework .net
      'para liberar los objetos, y otra para liberar los elementos 'Unmanaged
      'Esto nos permite que si desde nuestro codigo queremos liberar los elementos no manejados
      'podemos hacerlo a través de esta función.
      Me._disposedValue = True
    End If
  End Sub

  ''' <summary>
  ''' En tiempo de ejecucion, si se libera una clase que implemente IDispose, esta modificará una bandera
  ''' con el nombre:
  ''' Protected disposedValue As Boolean
  ''' dejando preparada esta para que la clase que la implemente no pueda ser liberada 
  ''' La liberacion de esta clase se basa en el paso del elemento Dispose de la implementacion de esta clase
  ''' de forma que llama al Dispose de la clase heredera.
  ''' Si la clase heredera ya ha sido liberada este volverá inmediatamente y no soportando nada
  ''' </summary>
  Public Sub Dispose() Implements IDisposable.Dispose
    ' No cambie este código. Ponga el código de limpieza en el Dispose de arriba
    ' Dispose(disposing As Boolean).
    Me.Dispose(True)
    ' This class has no finalizer, so the call matters only for derived types that add one.
    GC.SuppressFinalize(Me)
  End Sub

#End Region

#End Region

End Class
End Namespace
