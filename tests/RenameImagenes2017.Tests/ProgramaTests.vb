''' <summary>
''' Lo que el programa lee de sí mismo (ventana Acerca de) y los comandos hechos sobre DelegateCommand.
''' </summary>
Public Class ProgramaTests

    <Fact>
    Public Sub AcercaDe_LeeDescripcionCopyrightYFechaDeCompilacion()
        Dim ensamblado As Reflection.Assembly = GetType(GetVersionInfo).Assembly
        Using informacion As New Util.Ensamblado.WrapperLecturaFicheroAssemblyInfo(ensamblado)
            Assert.Equal("Renombrar imágenes", informacion.AssemblyTitle)
            Assert.Contains("cambia el nombre de un grupo de imágenes", informacion.AssemblyDescription)
            Assert.Equal("Esta obra está bajo una Licencia Creative Commons Atribución-NoComercial-SinDerivar 4.0 Internacional.", informacion.AssemblyCopyright)
        End Using
        ' El número de build cuenta los días desde el 1/1/2000: el día en que se compiló.
        Dim fechaFichero As Date = IO.File.GetLastWriteTime(ensamblado.Location).Date
        Using versionInfo As New GetVersionInfo
            Assert.Contains(versionInfo.FechaCompilacion, {fechaFichero.AddDays(-1), fechaFichero}.Select(Function(fecha) fecha.ToString("yyyy/MM/dd")))
        End Using
    End Sub

    <Fact>
    Public Sub WaitSeconds_LaRespuestaCambiaUnaVezYPreguntarNoCambiaLaEspera()
        Using espera As New Util.Fechas.WaitSeconds(0.5)
            Dim avisos As Integer = 0
            Dim preguntarOtraVez As Func(Of Boolean) = Function() espera.CanExecute()
            ' Cada aviso vuelve a preguntar, como hace un enlace de comando; el límite evita la pila sin fin.
            AddHandler espera.CanExecuteChanged, Sub(sender, e)
                                                     avisos += 1
                                                     If avisos < 3 Then preguntarOtraVez()
                                                 End Sub
            Assert.True(espera.CanExecute())
            Assert.Equal(1, avisos)

            avisos = 0
            preguntarOtraVez = Function() espera.CanExecute(-1)
            Assert.False(espera.CanExecute(-1))
            Assert.Equal(1, avisos)
            Assert.Equal(500L, espera.PeriodoEsperaEnMilisegundos)

            espera.Execute(0.001)
            Assert.Equal(0.001, espera.PeriodoEsperaEnSegundos)
            Assert.Equal(1L, espera.PeriodoEsperaEnMilisegundos)
        End Using
    End Sub

    <Fact>
    Public Sub InternetProcessStartUrlCommnad_SoloSeHabilitaConUnaUriAbsoluta()
        Using comando As New InternetProcessStartUrlCommnad
            Assert.True(comando.CanExecute("https://es.wikipedia.org/"))
            Assert.False(comando.CanExecute("cancion.mp3"))
            Assert.False(comando.CanExecute(42))
        End Using
    End Sub

End Class
