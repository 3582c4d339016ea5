Imports System.IO
Imports System.Windows.Input

Namespace Util.Fechas
''' <summary>
''' Clase para esperar un número de segundos en hilo principat
''' No lanza el SesionORAcION, es de hilo principal
''' **** No deshecha ***
''' </summary>
''' <remarks>
''' La clase debe trabajar en numeros enteros
''' PeriodoEsperaEnMilisegundos por ejemplo
''' Pero debe leer
''' PeriodoEsperaEnSegundos por ejemplo
'''  - 1.35 segundos
'''  - 1 segundo se convierte en 1000 milisegundos
'''  - 0.035 segundos se convierte en 35 milisegundos
'''
''' </remarks>
Public Class WaitSeconds
  Implements ICommand
  Implements IDisposable


#Region " Variables "

#Region " Miembros "

  Private _periodoEsperaEnSegundos As Double

#End Region

#End Region

#Region " Propiedades "

  ''' <summary>
  ''' Define el periodo de espera en segundos.
  ''' </summary>
  ''' <value>Valor en segundos</value>
  ''' <returns>Valor en segundos del peridodo de espera.</returns>
  Public Property PeriodoEsperaEnSegundos() As Double
    Get
      Return Me._periodoEsperaEnSegundos
    End Get
    Set(ByVal value As Double)
      Me._periodoEsperaEnSegundos = value
      'Lo almacenamos en milisegundos que es la forma que utilizaremos en los procesos posteriores
      _periodoEsperaEnMilisegundos = ConvertirPeriodoEsperaEnMilisegundos(value)
      ' Only negative results are rejected. Zero is accepted and means no wait, since CanExecute
      ' requires more than zero milliseconds. Rounding happens first: -0.0004 s gives -0.4 ms,
      ' which rounds to 0 and passes.
      If _periodoEsperaEnMilisegundos < 0 Then
        Using sw As New StringWriter
          sw.WriteLine("---")
          sw.WriteLine("El [PeriodoEsperaEnSegundos] [Valor del parametro] es erroneo.")
          sw.WriteLine("- Debe ser mayor o igual que cero Valor recibido= [{0}]", value)
          sw.WriteLine("- Puede ser un numero decimal (p.e 2,4 segundos)")
          sw.WriteLine("- Valor recibido= [{0}]", value)
          sw.WriteLine("---")
          sw.WriteLine("El número de milisegundos [Calculados] es erroneo.")
          sw.WriteLine(" - Debe ser mayor o igual que cero")
          sw.WriteLine(" - Valor calculado= [{0}]", _periodoEsperaEnMilisegundos)
          sw.Flush()
          Throw New ArgumentOutOfRangeException("PeriodoEsperaEnMilisegundos", sw.ToString)
        End Using
      End If
    End Set
  End Property

  Private _periodoEsperaEnMilisegundos As Long

  ''' <summary>
  ''' Define el periodo de espera en milisegundos caluladas.
  ''' </summary>
  ''' <returns>Valor en milisegundos del peridodo de espera.</returns>
  Public ReadOnly Property PeriodoEsperaEnMilisegundos As Long
    Get
      Return Me._periodoEsperaEnMilisegundos
    End Get
  End Property

#End Region

#Region " Constructor "

  ''' <summary>
  ''' Constructor de la clase.
  ''' </summary>
  ''' <param name="segundosPeriodoEspera">Valor en segundos del periodo en espera.</param>
  Public Sub New(ByVal segundosPeriodoEspera As Double)
    Me.PeriodoEsperaEnSegundos = segundosPeriodoEspera
  End Sub

#End Region


#Region " Metodos privados "

  ''' <summary>
  ''' Convierte un valor de segundos en su valor en milisegundos
  ''' </summary>
  ''' <param name="segundosPeriodoEspera"></param>
  ''' <returns></returns>
  ''' <remarks>respeta los posibles valures decimales del original</remarks>
  Private Shared Function ConvertirPeriodoEsperaEnMilisegundos(ByVal segundosPeriodoEspera As Double) As Long
    Try
      ' Convert.ToInt64 rounds to the nearest whole number, with halves going to even: 1.35 s
      ' gives 1350 ms and 0.0004 s gives 0. NaN or values beyond the Int64 range throw
      ' OverflowException.
      Return Convert.ToInt64(segundosPeriodoEspera * 1000)
    Catch ex As Exception
      Throw
    End Try
  End Function

  ''' <summary>
  ''' Funcion que espera los milisegundos indicados
  ''' </summary>
  Private Shared Sub WaitMiliSeconds(ByVal miliSegundosEspera As Double)
    ' Spins the calling thread at full load until the wall-clock deadline passes. On the UI thread
    ' nothing repaints or responds in the meantime.
    Dim tiempo As DateTime = DateTime.Now
    tiempo = tiempo.AddMilliseconds(miliSegundosEspera)
    While DateTime.Now < tiempo
      'Wait...
      '
      'No ocurre nada, simplemente machacamos el número de segundos indicado.
      'En el caso de que sean 0 no machacará nada.
      'Este método bloquea la aplicación.
      'Esto no concuerda con la propia programación de .NET en la que las operaciones
      'deben de responder de forma ASÍNCRONA para permitir el MULTI-HILO, pero es una
      'solución puntual.
    End While
  End Sub

  Public Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged

  ''' <summary>
  ''' Not part of ICommand. Raises CanExecuteChanged from inside the query whenever the answer
  ''' differs from the last one. The answer is stored first, so a handler that queries again gets
  ''' the same answer and no second event.
  ''' </summary>
  Public Function CanExecute() As Boolean
    Dim result As Boolean = False
    If _periodoEsperaEnMilisegundos > 0 Then
      result = True
    End If
    If (result <> _canExecuteOld) Then
      _canExecuteOld = result
      RaiseEvent CanExecuteChanged(Me, New EventArgs())
    End If
    Return result
  End Function

  ''' <summary>
  ''' Starts False to match a zero wait, so the first query that sees a positive period raises
  ''' CanExecuteChanged. Both CanExecute overloads share it.
  ''' </summary>
  Private _canExecuteOld As Boolean = False

  Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
    Try
      Dim result As Boolean = False
      Dim newValue As Double = ConvertirValorObjetoEnDouble(parameter)
      ' Only answers for the parameter: the configured wait is left as it is. A negative or
      ' Nothing parameter just makes the result False.
      If ConvertirPeriodoEsperaEnMilisegundos(newValue) > 0 Then
        result = True
      End If
      If (result <> _canExecuteOld) Then
        _canExecuteOld = result
        RaiseEvent CanExecuteChanged(Me, New EventArgs())
      End If
      Return result
    Catch ex As Exception
      Throw
    End Try
  End Function


  ''' <summary>
  ''' Ejecuta una espera de segundos
  ''' </summary>
  Public Overloads Sub Execute()
    If CanExecute() Then
      WaitMiliSeconds(Me.PeriodoEsperaEnMilisegundos)
    End If
  End Sub

  ''' <summary>
  ''' Ejecuta una espera (modifica el tiempo de espera con el valor recibido).
  ''' </summary>
  ''' <param name="parameter">Valor en segundos del periodo en espera.</param>
  Public Overloads Sub Execute(ByVal parameter As Object) Implements ICommand.Execute
    ' The parameter replaces the stored period, so a later parameterless Execute waits for this
    ' value.
    If CanExecute(parameter) Then
      Me.PeriodoEsperaEnSegundos = ConvertirValorObjetoEnDouble(parameter)
      WaitMiliSeconds(Me.PeriodoEsperaEnMilisegundos)
    End If
  End Sub

  ''' <summary>
  ''' Convierte un objeto en un valor numerico
  ''' </summary>
  ''' La parametrizacion puede ser de un double un entero u otros enumerados que puedan ser de
  ''' estos tipos
  ''' <param name="parameter"></param>
  Private Shared Function ConvertirValorObjetoEnDouble(ByVal parameter As Object) As Double
    Try
      ' Nothing converts to 0. Strings are parsed with the current culture, so "2,4" reads as 2.4
      ' only where comma is the decimal separator. Other failures propagate.
      Return Convert.ToDouble(parameter)
    Catch ex As Exception
      Throw
    End Try
  End Function

#Region " Miembros Idisposable "

  ''' <summary>
  ''' Miembro usado para detectar redundancias en la invocaciones de eliminación de la clase.
  ''' </summary>
  Private _disposedValue As Boolean    ' Para detectar llamadas redundantes

  ''' <summary>
  ''' Procedimiento de liberación de memoria.
  ''' </summary>
  ''' <param name="disposing">Valor que indica si deseamos realizar la liberación de los elementos manejados.</param>
  Protected Overridable Sub Dispose(disposing As Boolean)
    ' Assigning Nothing to these value types resets them to 0 and False, so a parameterless
    ' Execute after disposal does not wait.
    If Not Me._disposedValue Then
      Me._canExecuteOld = Nothing
      Me._periodoEsperaEnMilisegundos = Nothing
      Me._periodoEsperaEnSegundos = Nothing
    End If
    Me._disposedValue = True
  End Sub

  ''' <summary>
  ''' Procedimiento que libera de memoria los elementos asociados a nuestra clase.
  ''' </summary>
  Public Sub Dispose() Implements IDisposable.Dispose
    ' No cambie este código. Ponga el código de limpieza en el Dispose de arriba
    ' Dispose(disposing As Boolean).
    Me.Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub

#End Region


#End Region

End Class
End Namespace
