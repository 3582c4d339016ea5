''' <summary>
''' Carpeta temporal propia de cada prueba, con ficheros creados en orden; se borra al terminar.
''' </summary>
Friend NotInheritable Class CarpetaTemporal
    Implements IDisposable

    Public ReadOnly Property Ruta As String

    Public Sub New()
        Me.Ruta = IO.Path.Combine(IO.Path.GetTempPath(), "RenameImagenes2017_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(Me.Ruta)
    End Sub

    ''' <summary>
    ''' Crea el fichero; la pausa deja fechas de creación distintas y en orden.
    ''' </summary>
    Public Function CrearFichero(paramNombre As String) As String
        Dim rutaFichero As String = IO.Path.Combine(Me.Ruta, paramNombre)
        IO.File.WriteAllText(rutaFichero, paramNombre)
        Threading.Thread.Sleep(30)
        Return rutaFichero
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        IO.Directory.Delete(Me.Ruta, True)
    End Sub

End Class
