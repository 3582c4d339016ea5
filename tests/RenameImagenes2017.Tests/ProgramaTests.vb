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
    Public Sub InternetProcessStartUrlCommnad_SoloSeHabilitaConUnaUriAbsoluta()
        Using comando As New InternetProcessStartUrlCommnad
            Assert.True(comando.CanExecute("https://es.wikipedia.org/"))
            Assert.False(comando.CanExecute("cancion.mp3"))
            Assert.False(comando.CanExecute(42))
        End Using
    End Sub

End Class
