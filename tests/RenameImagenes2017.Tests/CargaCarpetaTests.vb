''' <summary>
''' Lo que necesita la carga de una carpeta (ColecccionDeFotos.Ruta): ordenaciones, tipo MIME,
''' comprobación del fichero, log y valores EXIF.
''' </summary>
Public Class CargaCarpetaTests

#Region "Ordenaciones"

    ''' <summary>
    ''' Joins each photo's NombreSinExtension with commas in enumeration order, so a single string
    ''' comparison checks both which photos come back and their order.
    ''' </summary>
    Private Shared Function Nombres(paramFotos As IEnumerable(Of StringImagen)) As String
        Return String.Join(",", paramFotos.Select(Function(foto) foto.NombreSinExtension))
    End Function

    <Fact>
    Public Sub Ordenar_PorNombrePorExifYPorFechaDeArchivo()
        ' CarpetaTemporal.CrearFichero waits 30 ms after each file, so the creation times follow
        ' the call order c, a, b even though the names and EXIF dates do not.
        Using carpeta As New CarpetaTemporal
            ' Creados en el orden c, a, b; tomados en 2015, 2016 y 2014.
            Dim fotoC As New StringImagen(carpeta.CrearFichero("c.jpg")) With {.ExifFechaTomaImagen = New DateTime(2015, 1, 1)}
            Dim fotoA As New StringImagen(carpeta.CrearFichero("a.jpg")) With {.ExifFechaTomaImagen = New DateTime(2016, 1, 1)}
            Dim fotoB As New StringImagen(carpeta.CrearFichero("b.jpg")) With {.ExifFechaTomaImagen = New DateTime(2014, 1, 1)}
            ' The list is passed in a, b, c order, so any sort that differs from name order has to
            ' actually reorder it.
            Dim coleccion As New ColecccionDeFotos(New List(Of StringImagen) From {fotoA, fotoB, fotoC}, carpeta.Ruta)

            Assert.Equal("a,b,c", Nombres(FabricaOrdenacionesColeccion.Ordenar(coleccion, OrdenarFotosPorE.NombreCompleto, SortOrder.Ascending)))
            Assert.Equal("c,b,a", Nombres(FabricaOrdenacionesColeccion.Ordenar(coleccion, OrdenarFotosPorE.NombreCompleto, SortOrder.Descending)))
            ' The EXIF years are b 2014, c 2015 and a 2016, so the ascending order is "b,c,a" and
            ' the descending order is its exact reverse.
            Assert.Equal("b,c,a", Nombres(FabricaOrdenacionesColeccion.Ordenar(coleccion, OrdenarFotosPorE.ExifFechaTomaImagen, SortOrder.Ascending)))
            Assert.Equal("a,c,b", Nombres(FabricaOrdenacionesColeccion.Ordenar(coleccion, OrdenarFotosPorE.ExifFechaTomaImagen, SortOrder.Descending)))
            ' Sorting by creation date follows the order in which the files were written (c, a,
            ' b), not their names or EXIF dates.
            Assert.Equal("c,a,b", Nombres(FabricaOrdenacionesColeccion.Ordenar(coleccion, OrdenarFotosPorE.FechaCreacion, SortOrder.Ascending)))
            ' FechaCreacionImagen holds the creation time read from the file on disk, which is
            ' what the FechaCreacion sort relies on.
            Assert.Equal(IO.File.GetCreationTime(fotoA.NombreFicheroString), fotoA.FechaCreacionImagen)
        End Using
    End Sub

    <Fact>
    Public Sub Ordenar_CriterioFueraDeLaEnumeracion_Lanza()
        ' An empty collection is enough here, because the bad criterion makes Ordenar throw
        ' without any photo being compared.
        Dim coleccion As New ColecccionDeFotos(New List(Of StringImagen), IO.Path.GetTempPath())
        ' The value 99 matches no OrdenarFotosPorE member, and Ordenar raises
        ' EnumeracionElseException rather than returning the collection unsorted.
        Assert.Throws(Of Util.Enumeraciones.EnumeracionElseException)(
            Function() FabricaOrdenacionesColeccion.Ordenar(coleccion, CType(99, OrdenarFotosPorE), SortOrder.Ascending))
    End Sub

#End Region

#Region "Ficheros de la carpeta"

    <Fact>
    Public Sub MimeTypeImage_SoloUnaImagenQueExisteEsImagen()
        Using carpeta As New CarpetaTemporal
            ' One MimeTypeImage instance is reused, and each Execute replaces the IsImagen result
            ' of the previous call.
            Using tipoMime As New Util.Net.MimeTypeImage
                tipoMime.Execute(carpeta.CrearFichero("foto.jpg"))
                Assert.True(tipoMime.IsImagen)
                ' A file that exists but is not an image gives IsImagen False.
                tipoMime.Execute(carpeta.CrearFichero("nota.txt"))
                Assert.False(tipoMime.IsImagen)
                ' A missing file also gives IsImagen False, and it records exactly one error.
                tipoMime.Execute(IO.Path.Combine(carpeta.Ruta, "falta.jpg"))
                Assert.False(tipoMime.IsImagen)
                Assert.True(tipoMime.HasErrors)
                Assert.Single(tipoMime.GetErrors(Nothing))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub MimeTypeImage_SinProblemasNoDaErroresYUnaRutaNoValidaNoEsImagen()
        Using carpeta As New CarpetaTemporal
            Using tipoMime As New Util.Net.MimeTypeImage
                ' Without a path, the command reports that it cannot run.
                Assert.False(tipoMime.CanExecute(Nothing))
                tipoMime.Execute(carpeta.CrearFichero("foto.jpg"))
                ' After a clean run, GetErrors(Nothing) returns Nothing rather than an empty
                ' collection.
                Assert.Null(tipoMime.GetErrors(Nothing))

                ' The NUL character makes the path invalid; Execute records this as an error
                ' instead of letting an exception escape.
                tipoMime.Execute(carpeta.Ruta & "/fo" & ChrW(0) & "to.jpg")
                Assert.False(tipoMime.IsImagen)
                Assert.True(tipoMime.HasErrors)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub MimeTypeImage_UnaImagenLoEsTambienEnCulturaTurca()
        ' The current culture is saved here and restored in Finally, so the Turkish culture cannot
        ' leak into other tests on the same thread.
        Dim culturaAnterior As Globalization.CultureInfo = Globalization.CultureInfo.CurrentCulture
        Using carpeta As New CarpetaTemporal
            Using tipoMime As New Util.Net.MimeTypeImage
                Try
                    ' In tr-TR, a culture-sensitive lower-casing turns "I" into dotless "ı", so
                    ' "GIF" would become "gıf" and no longer match "gif".
                    Globalization.CultureInfo.CurrentCulture = New Globalization.CultureInfo("tr-TR")
                    tipoMime.Execute(carpeta.CrearFichero("FOTO.GIF"))
                    Assert.True(tipoMime.IsImagen)
                Finally
                    Globalization.CultureInfo.CurrentCulture = culturaAnterior
                End Try
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub MimeType_ExtensionesDeCincoLetras()
        ' "class" has five letters, so the extension lookup must handle extensions longer than
        ' four characters; the file does not need to exist.
        Assert.Equal("application/java", Util.Net.MimeType.GetMimeType(New IO.FileInfo("Programa.class")))
    End Sub

    <Fact>
    Public Sub StringToFileInfoConvertRules_FicheroQueExisteYQueFalta()
        Using carpeta As New CarpetaTemporal
            Using reglas As New Util.Rules.StringToFileInfoConvertRules
                Dim rutaFoto As String = carpeta.CrearFichero("foto.jpg")
                reglas.Execute(rutaFoto)
                Assert.False(reglas.HasErrors OrElse reglas.HasWarning)
                ' On success, the FileInfo points to the same full path that was given.
                Assert.Equal(rutaFoto, reglas.NombreFicheroFileInfo.FullName)

                ' For a missing file, the rules report a problem and clear NombreFicheroFileInfo,
                ' so the previous valid value does not survive.
                reglas.Execute(IO.Path.Combine(carpeta.Ruta, "falta.jpg"))
                Assert.True(reglas.HasErrors OrElse reglas.HasWarning)
                Assert.Null(reglas.NombreFicheroFileInfo)

                ' La raíz de la unidad no tiene directorio padre.
                reglas.Execute(IO.Path.GetPathRoot(carpeta.Ruta))
                ' A drive root has no parent directory, so it is rejected as an error and not just
                ' as a warning.
                Assert.True(reglas.HasErrors)
                Assert.Null(reglas.NombreFicheroFileInfo)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Hecha con el constructor sin parámetros de la base.
    ''' </summary>
    Private Class ErroresSinNombreDeProducto
        Inherits Util.Interfaces.ImplementacionINotifyDataErrorInfoSencilla2017
    End Class

    <Fact>
    Public Sub ErroresSencillos_InformeCortoSinNombreDeProducto()
        Using errores As New ErroresSinNombreDeProducto
            errores.ErrorAdd(Util.Interfaces.ImplementacionINotifyDataErrorInfoSencilla2017.KeyMensajesErrorE.FileNotFoundException)
            ' With no product name in front, the short report starts directly with the " | "
            ' separator, followed by validity and the error key.
            Assert.StartsWith(" | IsValid = False ; Error = FileNotFoundException", errores.ErrorDescripcionCortaToInfomes)
        End Using
    End Sub

    <Fact>
    Public Sub LogSencillo2016_EscribeLasEntradasYGuardaElLogAnterior()
        Using carpeta As New CarpetaTemporal
            Dim ficheroLog As New IO.FileInfo(IO.Path.Combine(carpeta.Ruta, "ProcesoUpdatePath.Log"))
            ' Disposing the log writes the closing "/Eof Informe" footer and flushes the file.
            Using log As New Util.Log.LogSencillo2016(ficheroLog)
                log.WriteEntry(EventLogEntryType.Warning, "primera carga")
            End Using
            Dim texto As String = IO.File.ReadAllText(ficheroLog.FullName)
            ' A Warning entry is written with its type padded to a fixed width between "|"
            ' separators.
            Assert.Contains("|Warning      |primera carga", texto)
            Assert.Contains("/Eof Informe", texto)

            ' Opening the same log again moves the previous content to "<name>_Back.Log", so the
            ' new file starts without the old entries.
            Using log As New Util.Log.LogSencillo2016(ficheroLog)
                log.WriteEntry("segunda carga")
                ' Un texto directo mayor que el búfer, y otra entrada justo después.
                log.WriteLine(New String("x"c, 1000000))
                log.WriteEntry("tras el texto directo")
            End Using
            Assert.Contains("primera carga", IO.File.ReadAllText(IO.Path.Combine(carpeta.Ruta, "ProcesoUpdatePath_Back.Log")))
            Assert.DoesNotContain("primera carga", IO.File.ReadAllText(ficheroLog.FullName))
            ' The one-million-character WriteLine must reach the file whole and in order, ending
            ' with a newline that is followed immediately by the next entry, which starts with
            ' "|".
            Assert.Contains(New String("x"c, 1000000) & Environment.NewLine & "|", IO.File.ReadAllText(ficheroLog.FullName))
        End Using
    End Sub

#End Region

#Region "Valores EXIF"

    <Fact>
    Public Sub ValorExifStringFecha_DaUnaFechaQueDateTimeLee()
        ' EXIF writes dates with colons ("2016:12:25"); ToString turns them into text that
        ' DateTime.Parse can read.
        Dim texto As String = New ValorExifStringFecha("2016:12:25 10:30:00").ToString()
        Assert.Equal(New DateTime(2016, 12, 25, 10, 30, 0), DateTime.Parse(texto))
    End Sub

    <Fact>
    Public Sub ValorExifRacionales_NumeradorYDenominadorDeUnValorDe64Bits()
        ' Numerador 0xFFFFFFFF (-1 con signo) y denominador 3.
        Dim valor As Long = (3L << 32) Or &HFFFFFFFFL
        ' The low 32 bits are the numerator and the high 32 bits the denominator, so the same bits
        ' give -1/3 when signed and 4294967295/3 when unsigned.
        Assert.Equal("-1/3", New ValorExifRational(valor).ToString())
        Assert.Equal("4294967295/3", New ValorExifURational(CULng(valor)).ToString())
        Assert.Equal(0.5, New ValorExifRational((2L << 32) Or 1L).ToDouble())
    End Sub

#End Region

End Class
