''' <summary>
''' El diálogo de cambio de nombre a través de su modelo de vista, como lo enlaza WindowRenameDialog.
''' </summary>
Public Class RenombrarTests

#Region "Preparación"

    ''' <summary>
    ''' Tres fotos; a.JPG y b.jpg seleccionadas, la del medio no.
    ''' </summary>
    Private Shared Function CrearColeccion(paramCarpeta As CarpetaTemporal) As ColecccionDeFotos
        ' The times are a 09:05:07, x 09:06:00 and b 18:00:00, all on the same day, so only a
        ' time-based sort can tell them apart.
        Dim fotoA As New StringImagen(paramCarpeta.CrearFichero("a.JPG")) With {.IsSelected = True, .ExifFechaTomaImagen = New DateTime(2016, 12, 25, 9, 5, 7)}
        Dim fotoSinSeleccionar As New StringImagen(paramCarpeta.CrearFichero("x.jpg")) With {.ExifFechaTomaImagen = New DateTime(2016, 12, 25, 9, 6, 0)}
        Dim fotoB As New StringImagen(paramCarpeta.CrearFichero("b.jpg")) With {.IsSelected = True, .ExifFechaTomaImagen = New DateTime(2016, 12, 25, 18, 0, 0)}
        ' The collection order is a, x, b; x stays unselected unless a test selects it.
        Return New ColecccionDeFotos(New List(Of StringImagen) From {fotoA, fotoSinSeleccionar, fotoB}, paramCarpeta.Ruta)
    End Function

    Private Shared Function CrearModeloVista(paramColeccion As ColecccionDeFotos) As ModeloVistaRenameDialog
        ' "aaaa" gives a four-digit year (2016), and CopiarNombre False means the files are
        ' renamed in their own folder.
        Dim modeloVista As New ModeloVistaRenameDialog With {
            .FormatoEspecificoFechaHoraToma = "aaaa_MM_dd",
            .FormatoInsertarSubrayado = True,
            .ParteIzquierda = "BasilicaPilar",
            .CopiarNombre = False
        }
        ' The collection is set after the formats and parts, so the first preview is built from
        ' this configuration.
        modeloVista.SetColeccionFotos(paramColeccion)
        Return modeloVista
    End Function

#End Region

    <Fact>
    Public Sub Previsualizacion_FechaNumeroPartesSubrayadoYExtension()
        Using carpeta As New CarpetaTemporal
            Dim modeloVista As ModeloVistaRenameDialog = CrearModeloVista(CrearColeccion(carpeta))
            ' Only the selected photos are numbered (001, 002); x does not use up a number, and
            ' each photo keeps its own extension case.
            Assert.Equal({"2016_12_25_001_BasilicaPilar.JPG", "2016_12_25_002_BasilicaPilar.jpg"}, modeloVista.Items)
            Assert.Equal({"a.JPG", "b.jpg"}, modeloVista.NombresIniciales)

            modeloVista.FormatoEspecificoFechaHoraToma = "aa.MM.dd.hh.mm.ss"
            modeloVista.NumeroDeSecuencia = "0098"
            modeloVista.ParteIzquierda = ModeloVistaRenameDialog.NOMBRE_ORIGINAL
            modeloVista.ParteCentro = ModeloVistaRenameDialog.TEXTO_DEL_USUARIO
            modeloVista.FormatoInsertarSubrayado = False
            modeloVista.TratamientoExtension = WindowRenameDialog.EXTENSION_MINUSCULAS
            ' With the underscores off, the parts join directly: date 16.12.25.09.05.07, number
            ' 0098, original name "a", then the lowercased extension. The four-digit width carries
            ' on to 0099, and "hh" shows 18 for b, so the hour is on a 24-hour clock.
            Assert.Equal({"16.12.25.09.05.070098a.jpg", "16.12.25.18.00.000099b.jpg"}, modeloVista.Items)

            modeloVista.TratamientoExtension = WindowRenameDialog.EXTENSION_MAYUSCULAS
            Assert.Equal("16.12.25.09.05.070098a.JPG", modeloVista.Items(0))
            ' A valid configuration leaves the alert text empty.
            Assert.Equal(String.Empty, modeloVista.AlertasBindeadas)
        End Using
    End Sub

    <Fact>
    Public Sub Previsualizacion_OrdenDeLaColeccionPorNombreYPorFechaDeToma()
        Using carpeta As New CarpetaTemporal
            Dim coleccion As ColecccionDeFotos = CrearColeccion(carpeta)
            coleccion(1).IsSelected = True
            ' Move(0, 2) sends a to the end, so the collection order becomes x, b, a.
            coleccion.Move(0, 2)
            Dim modeloVista As ModeloVistaRenameDialog = CrearModeloVista(coleccion)
            ' Without a sort option, the preview follows the current order of the collection.
            Assert.Equal({"x.jpg", "b.jpg", "a.JPG"}, modeloVista.NombresIniciales)

            modeloVista.OrdenarPorNombreArchivo = True
            Assert.Equal({"a.JPG", "b.jpg", "x.jpg"}, modeloVista.NombresIniciales)

            modeloVista.OrdenarPorNombreArchivo = False
            modeloVista.OrdenarPorFechaHoraToma = True
            ' Sorting by capture time (09:05:07, 09:06:00, 18:00:00) gives a, x, b, so b takes
            ' number 003 and keeps ".jpg".
            Assert.Equal({"a.JPG", "x.jpg", "b.jpg"}, modeloVista.NombresIniciales)
            Assert.Equal("2016_12_25_003_BasilicaPilar.jpg", modeloVista.Items(2))
        End Using
    End Sub

    <Fact>
    Public Sub Aceptar_RenombraEnSuCarpetaSinSobrescribir()
        Using carpeta As New CarpetaTemporal
            Dim coleccion As ColecccionDeFotos = CrearColeccion(carpeta)
            ' El nombre nuevo de b.jpg ya está ocupado.
            carpeta.CrearFichero("2016_12_25_002_BasilicaPilar.jpg")
            Dim modeloVista As ModeloVistaRenameDialog = CrearModeloVista(coleccion)
            ' With the sequence kept, NumeroDeSecuencia moves on past the numbers used after the
            ' rename: two photos give "003".
            modeloVista.ConservarNumeroSecuencia = True
            Dim fotoB As StringImagen = coleccion(2)

            modeloVista.BotonAceptarCmdExecute()

            Assert.Equal(IO.Path.Combine(carpeta.Ruta, "2016_12_25_001_BasilicaPilar.JPG"), coleccion(0).NombreFicheroString)
            ' The target name is taken, so " - copia" is inserted before the extension and the
            ' existing file is not overwritten.
            Assert.Equal(IO.Path.Combine(carpeta.Ruta, "2016_12_25_002_BasilicaPilar - copia.jpg"), fotoB.NombreFicheroString)
            Assert.True(IO.File.Exists(fotoB.NombreFicheroString))
            ' The content "b.jpg" shows the original file was moved, not recreated.
            Assert.Equal("b.jpg", IO.File.ReadAllText(fotoB.NombreFicheroString))
            Assert.False(IO.File.Exists(IO.Path.Combine(carpeta.Ruta, "a.JPG")))
            ' The unselected x.jpg is left untouched.
            Assert.True(IO.File.Exists(IO.Path.Combine(carpeta.Ruta, "x.jpg")))
            Assert.Equal("003", modeloVista.NumeroDeSecuencia)
            ' After accepting, every photo's pending new name goes back to StringImagen.NULL.
            Assert.All(coleccion, Sub(foto) Assert.Equal(StringImagen.NULL, foto.NombreConExtensionNuevo))

            ' Otra vez con el mismo número: la foto ya se llama así y se queda como está.
            coleccion(0).IsSelected = True
            ' With number 001, a's target is its current name, so the photo keeps that name and
            ' its file is neither copied nor lost.
            modeloVista.NumeroDeSecuencia = "001"
            modeloVista.BotonAceptarCmdExecute()
            Assert.Equal(IO.Path.Combine(carpeta.Ruta, "2016_12_25_001_BasilicaPilar.JPG"), coleccion(0).NombreFicheroString)
            Assert.True(IO.File.Exists(coleccion(0).NombreFicheroString))
        End Using
    End Sub

    <Fact>
    Public Sub Aceptar_CopiaAlDirectorioYDejaLosOriginales()
        Using carpeta As New CarpetaTemporal, carpetaCopia As New CarpetaTemporal
            Dim coleccion As ColecccionDeFotos = CrearColeccion(carpeta)
            Dim modeloVista As ModeloVistaRenameDialog = CrearModeloVista(coleccion)
            modeloVista.CopiarNombre = True
            ' In copy mode, the new names are created in the other folder.
            modeloVista.NombreDirectorioCopia = carpetaCopia.Ruta

            modeloVista.BotonAceptarCmdExecute()

            Assert.Equal("a.JPG", IO.File.ReadAllText(IO.Path.Combine(carpetaCopia.Ruta, "2016_12_25_001_BasilicaPilar.JPG")))
            Assert.Equal("b.jpg", IO.File.ReadAllText(IO.Path.Combine(carpetaCopia.Ruta, "2016_12_25_002_BasilicaPilar.jpg")))
            Assert.Equal(IO.Path.Combine(carpeta.Ruta, "a.JPG"), coleccion(0).NombreFicheroString)
            Assert.True(IO.File.Exists(coleccion(0).NombreFicheroString))
            ' Without ConservarNumeroSecuencia, the number stays at its starting value after
            ' accepting.
            Assert.Equal("001", modeloVista.NumeroDeSecuencia)
        End Using
    End Sub

    <Fact>
    Public Sub Errores_VariosMensajesDeUnaPropiedadYSuBorrado()
        Dim modeloVista As New ModeloVistaRenameDialog
        Dim avisos As New List(Of String)
        ' Records the property name of each ErrorsChanged event.
        AddHandler modeloVista.ErrorsChanged, Sub(sender, e) avisos.Add(e.PropertyName)
        modeloVista.NotifyDataErrorInfoAddUnError("vacío", "ParteCentro")
        modeloVista.NotifyDataErrorInfoAddUnError("con barra", "ParteCentro")
        ' Two messages for the same property are kept in the order they were added, and
        ' GetErrors(Nothing) returns them all.
        Assert.Equal({"vacío", "con barra"}, modeloVista.GetErrors(Nothing).Cast(Of String)())
        ' Read by property, the messages come back joined with a newline.
        Assert.Equal("vacío" & Environment.NewLine & "con barra", modeloVista.NotifyDataErrorInfoToListaErrores("ParteCentro"))

        ' Un juego nuevo de errores sin ParteCentro avisa de que ParteCentro ya no tiene errores.
        avisos.Clear()
        ' Assigning a dictionary replaces the whole set of errors; any property missing from it
        ' raises ErrorsChanged and no longer has errors.
        modeloVista.NotifyDataErrorInfoToListaErrores = New Dictionary(Of String, String) From {{"NumeroDeSecuencia", "[1a]"}}
        Assert.Contains("ParteCentro", avisos)
        Assert.Null(modeloVista.GetErrors("ParteCentro"))
        Assert.Equal({"[1a]"}, modeloVista.GetErrors("NumeroDeSecuencia").Cast(Of String)())
    End Sub

    <Fact>
    Public Sub Alertas_BloqueanAceptar()
        Using carpeta As New CarpetaTemporal
            Dim modeloVista As New ModeloVistaRenameDialog
            ' A model with no collection cannot accept.
            Assert.False(modeloVista.BotonAceptarCmdCanExecute)

            Dim coleccion As ColecccionDeFotos = CrearColeccion(carpeta)
            modeloVista = CrearModeloVista(coleccion)
            Assert.True(modeloVista.BotonAceptarCmdCanExecute)

            modeloVista.CopiarNombre = True
            ' In copy mode, a directory that does not exist produces an alert that names it, and
            ' accepting is blocked.
            modeloVista.NombreDirectorioCopia = IO.Path.Combine(carpeta.Ruta, "no existe")
            Assert.Contains("no existe", modeloVista.AlertasBindeadas)
            Assert.False(modeloVista.BotonAceptarCmdCanExecute)

            modeloVista.CopiarNombre = False
            ' A number that is not all digits is reported with its value in brackets.
            modeloVista.NumeroDeSecuencia = "1a"
            Assert.Contains("[1a]", modeloVista.AlertasBindeadas)
            Assert.False(modeloVista.BotonAceptarCmdCanExecute)

            modeloVista.NumeroDeSecuencia = "1"
            ' A "/" in a name part cannot go into a file name and raises an alert.
            modeloVista.ParteCentro = "a/b"
            Assert.Contains("a/b", modeloVista.AlertasBindeadas)
            Assert.False(modeloVista.BotonAceptarCmdCanExecute)

            modeloVista.ParteCentro = ModeloVistaRenameDialog.TEXTO_DEL_USUARIO
            coleccion.ResetIsSelected()
            ' Deselecting all photos does not refresh the preview by itself, so the list is
            ' reloaded explicitly before checking that it is empty.
            modeloVista.CargaElListBoxDeNombresModificados()
            Assert.Empty(modeloVista.Items)
            Assert.Equal("No hay ninguna imagen seleccionada", modeloVista.AlertasBindeadas)
            Assert.False(modeloVista.BotonAceptarCmdCanExecute)
        End Using
    End Sub

End Class
