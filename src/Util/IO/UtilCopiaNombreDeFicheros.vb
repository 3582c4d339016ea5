' Picks a free file name in the directory of a given file, using the " - copia" suffix. A name
' that does not exist is returned as is. Otherwise the candidates run "name - copia.ext", then
' "name - copia (2).ext", "(3)" and so on until one is absent on disk. Each pass builds the next
' candidate from the previous one. Test drives the method in a scratch directory, writing each
' returned name to disk so the next call has to skip it, and reports mismatches before deleting
' what it made.
Imports System.Globalization
Imports System.IO
Imports System.Reflection

Namespace Util.IO
Friend NotInheritable Class UtilCopiaNombreDeFicheros
  Private Const TEXTOFIJO As String = " - copia"

  ''' <summary>
  ''' The private constructor blocks outside instantiation; only the shared members are used.
  ''' </summary>
  Private Sub New()
    MyBase.New()
  End Sub

  Public Shared Function ObtenerNombreUnicoEnDirectorio(ByVal nombreFichero As FileInfo) As FileInfo
    If nombreFichero Is Nothing Then Throw New ArgumentNullException("nombreFichero", "El nombre del fichero tiene un valor Nothing")
    If nombreFichero.FullName = String.Empty Then Throw New ArgumentException("El nombre del fichero es una cadena vacía (Empty)", "nombreFichero")

    ' Protección añadida si hay dos copias simultaneas
    ' 
    ' 1)- Copiado el fichero en el directorio A (Previamente no existía)
    ' 2)- Cargado el fichero del directorio A - (rutina de recarga en uso) el FileInfo.LastWriterTime (se obtiene la fecha)
    ' 3)- Copiado el fichero en el directorio B (Previamente no existía)
    ' 4)- obtenido FileInfo.LastWriterTime > 1)    
    nombreFichero.Refresh()
    ' After Refresh, Exists reflects the disk now. A free name returns the same FileInfo instance
    ' untouched.
    If Not nombreFichero.Exists Then Return nombreFichero

    Dim nuevoNombre As String = String.Empty
    Dim directorio As String = String.Empty
    Dim nombreSinExtension As String = String.Empty
    Dim extension As String = String.Empty
    Dim ficheroSiguiente As FileInfo = nombreFichero
    Dim contador As Int32 = 0
    ' The contador = 0 clause forces the first pass. After that, the loop stops at the first
    ' candidate that does not exist.
    Do While ficheroSiguiente.Exists OrElse contador = 0
      contador += 1
      ' The 201st pass throws instead of searching further, so the loop is bounded.
      If contador > 200 Then Throw New ArgumentException(String.Format(CultureInfo.CurrentCulture, "El nombre del fichero [{0}] tiene un formato extraño (Zona=1)", nombreFichero.FullName), "nombreFichero")
      ' Parts come from the current candidate, not the original, so each pass extends the last
      ' name.
      directorio = ficheroSiguiente.DirectoryName
      nombreSinExtension = Path.GetFileNameWithoutExtension(ficheroSiguiente.FullName)
      extension = ficheroSiguiente.Extension

      If contador = 1 Then
        nuevoNombre = nombreSinExtension & TEXTOFIJO
        nuevoNombre &= extension
        nuevoNombre = Path.Combine(directorio, nuevoNombre)
        ficheroSiguiente = New FileInfo(nuevoNombre)
      Else
        ' With no numbered marker yet, "borrar - copia" becomes "borrar - copia (2)".
        If nombreSinExtension.IndexOf(TEXTOFIJO & " (", StringComparison.CurrentCulture) = -1 Then
          nuevoNombre = nombreSinExtension & " (2)"
          nuevoNombre &= extension
          nuevoNombre = Path.Combine(directorio, nuevoNombre)
          ficheroSiguiente = New FileInfo(nuevoNombre)
        Else
          ' For "borrar - copia (2)", the marker starts at 6 and the first ')' after it is at 17.
          ' Then 6 + 8 + 2 = 16 points at the digit, giving "borrar - copia (", "2" and ")", and
          ' the result is "borrar - copia (3)". Only the first marker in the name is rewritten.
          Dim posicionInicio As Int32 = nombreSinExtension.IndexOf(TEXTOFIJO & " (", StringComparison.CurrentCulture)
          Dim posicionFinal As Int32 = nombreSinExtension.IndexOf(")"c, posicionInicio)
          posicionInicio += TEXTOFIJO.Length + 1 + 1
          ' Empty parentheses, or no ')' at all (IndexOf gives -1), throw here before any
          ' substring is taken.
          If posicionFinal <= posicionInicio Then Throw New ArgumentException(String.Format(CultureInfo.CurrentCulture, "El nombre del fichero [{0}] tiene un formato extraño (Zona=2)", nombreFichero.FullName), "nombreFichero")
          Dim nombreInicio As String = nombreSinExtension.Substring(0, posicionInicio)
          Dim numeroString As String = nombreSinExtension.Substring(posicionInicio, posicionFinal - posicionInicio)
          Dim nombreFinal As String = nombreSinExtension.Substring(posicionFinal, nombreSinExtension.Length - posicionFinal)
          Dim numero As Int32
          ' Text between the parentheses that is not an integer, such as "(a)", is rejected.
          If Int32.TryParse(numeroString, numero) Then
            numero += 1
            nombreSinExtension = String.Format(CultureInfo.CurrentCulture, "{0}{1}{2}", nombreInicio, numero.ToString(CultureInfo.CurrentCulture), nombreFinal)
            ficheroSiguiente = New FileInfo(Path.Combine(directorio, nombreSinExtension & extension))
          Else
            Throw New ArgumentException(String.Format(CultureInfo.CurrentCulture, "El nombre del fichero [{0}] tiene un formato extraño (Zona=3)", nombreFichero.FullName), "nombreFichero")
          End If
        End If
      End If
    Loop
    ' The method creates nothing on disk; the caller writes the file under this name.
    Return ficheroSiguiente
  End Function

  ''' <summary>
  ''' Returns a text report. "Problema" blocks appear only where a generated name differs from the
  ''' expected one.
  ''' </summary>
  Public Shared Function Test() As String
    Dim tiempoEspera As Int32 = 100
    Using sw As New StringWriter(CultureInfo.CurrentCulture)
      Dim ficherosGenerados As New List(Of FileInfo)
      sw.WriteLine("Iniciando el test de la clase {0}", MethodInfo.GetCurrentMethod().DeclaringType.Name)
      sw.WriteLine("Fecha y hora                  {0}", DateTime.Now.ToString("u", CultureInfo.CurrentCulture))
      sw.WriteLine("--------------------------------------------------")
      Dim fiWorking As New FileInfo("E:\Borrar\Pruebas\borrar.jms")
      Dim directorioWorking As DirectoryInfo = fiWorking.Directory
      ' Set only when the test created the directory, so cleanup never removes one that was
      ' already there.
      Dim registrarDirectorio As Boolean = False

      ' The base file must exist, or the first call would return it unchanged. A base file that
      ' already existed is not recorded, so it survives cleanup.
      If Not fiWorking.Exists Then
        If Not directorioWorking.Exists Then
          directorioWorking.Create()
          sw.WriteLine("Creando el directorio {0}", directorioWorking.FullName)
          registrarDirectorio = True
        End If
        Using sw2 As New StreamWriter(fiWorking.FullName, True)
          sw2.Write("Hola caracola")
        End Using
        ficherosGenerados.Add(fiWorking)
      End If

      Dim fichero2 As FileInfo

      ' Expects the plain copy name, which assumes no earlier copies are in the directory.
      fichero2 = ObtenerNombreUnicoEnDirectorio(fiWorking)
      Threading.Thread.Sleep(tiempoEspera)
      ' Writing the file marks the name as taken, so the next call must move to the following
      ' candidate.
      Using sw3 As New StreamWriter(fichero2.FullName, True)
        sw3.Write("Hola caracola")
      End Using
      ficherosGenerados.Add(fichero2)
      If fichero2.Name <> "borrar - copia.jms" Then
        sw.WriteLine("-------- Problema --------")
        sw.WriteLine("Nombre Inicial        {0}", fiWorking.Name)
        sw.WriteLine("Nombre Esperado       {0}", "borrar - copia.jms")
        sw.WriteLine("Nombre Generado       {0}", fichero2.Name)
      End If

      ' "borrar - copia.jms" now exists, so a second pass yields the "(2)" name.
      fichero2 = ObtenerNombreUnicoEnDirectorio(fiWorking)
      If fichero2.Name <> "borrar - copia (2).jms" Then
        sw.WriteLine("-------- Problema --------")
        sw.WriteLine("Nombre Inicial        {0}", fiWorking.Name)
        sw.WriteLine("Nombre Esperado       {0}", "borrar - copia (2).jms")
        sw.WriteLine("Nombre Generado       {0}", fichero2.Name)
      End If
      Threading.Thread.Sleep(tiempoEspera)
      Using sw3 As New StreamWriter(fichero2.FullName, True)
        sw3.Write("Hola caracola")
      End Using
      ficherosGenerados.Add(fichero2)

      fichero2 = ObtenerNombreUnicoEnDirectorio(fiWorking)
      If fichero2.Name <> "borrar - copia (3).jms" Then
        sw.WriteLine("-------- Problema --------")
        sw.WriteLine("Nombre Inicial        {0}", fiWorking.Name)
        sw.WriteLine("Nombre Esperado       {0}", "borrar - copia (3).jms")
        sw.WriteLine("Nombre Generado       {0}", fichero2.Name)
      End If
      Threading.Thread.Sleep(tiempoEspera)
      Using sw3 As New StreamWriter(fichero2.FullName, True)
        sw3.Write("Hola caracola")
      End Using
      ficherosGenerados.Add(fichero2)

      ' Uses the "(3)" copy itself as the input.
      fiWorking = New FileInfo("E:\Borrar\Pruebas\borrar - copia (3).jms")
      fichero2 = ObtenerNombreUnicoEnDirectorio(fiWorking)
      If fichero2.Name <> "borrar - copia (3) - copia.jms" Then
        sw.WriteLine("-------- Problema --------")
        sw.WriteLine("Nombre Inicial        {0}", fiWorking.Name)
        sw.WriteLine("Nombre Esperado       {0}", "borrar - copia (3) - copia.jms")
        sw.WriteLine("Nombre Generado       {0}", fichero2.Name)
      End If
      Threading.Thread.Sleep(tiempoEspera)
      Using sw3 As New StreamWriter(fichero2.FullName, True)
        sw3.Write("Hola caracola")
      End Using
      ficherosGenerados.Add(fichero2)

      ' The " - copia" name now exists. The next pass finds the first " - copia (" marker, so 3
      ' becomes 4 and the trailing " - copia" stays.
      fichero2 = ObtenerNombreUnicoEnDirectorio(fiWorking)
      If fichero2.Name <> "borrar - copia (4) - copia.jms" Then
        sw.WriteLine("-------- Problema --------")
        sw.WriteLine("Nombre Inicial        {0}", fiWorking.Name)
        sw.WriteLine("Nombre Esperado       {0}", "borrar - copia (4) - copia.jms")
        sw.WriteLine("Nombre Generado       {0}", fichero2.Name)
      End If
      Threading.Thread.Sleep(tiempoEspera)
      Using sw3 As New StreamWriter(fichero2.FullName, True)
        sw3.Write("Hola caracola")
      End Using
      ficherosGenerados.Add(fichero2)


      For Each fic As FileInfo In ficherosGenerados
        If File.Exists(fic.FullName) Then
          File.Delete(fic.FullName)
          Threading.Thread.Sleep(tiempoEspera)
        End If
      Next
      ' The parameterless Delete throws if the directory still holds anything.
      If registrarDirectorio Then
        sw.WriteLine("Eliminado directorio  {0}", directorioWorking.FullName)
        directorioWorking.Delete()
      End If
      sw.WriteLine("Terminado")
      sw.Flush()
      Return sw.ToString
    End Using
  End Function
End Class
End Namespace
