' Builds the application's Spanish help text, which explains how to pick a folder of images, sort
' them, select some and give them sequential names, and caches it in a shared field.
' GetDescripcion checks the cache first. If it is unbuilt, the method writes the lines one by one
' into a StringWriter and stores the finished string. Later calls skip the build and return the
' stored string.
Imports System
Imports System.Globalization
Imports System.IO

Public Class TextoDescripcionAplicacion

    ''' <summary>
    ''' An empty value marks the cache as not yet built. GetDescripcion treats Nothing, empty or
    ''' whitespace-only text the same way.
    ''' </summary>
    Private Shared _textoDescripcion As String = String.Empty

    Public Shared Function GetDescripcion() As String
        ' The built text contains visible characters, so once a call has stored it this test fails
        ' and later calls only return the cached string.
        If String.IsNullOrWhiteSpace(TextoDescripcionAplicacion._textoDescripcion) Then

            ' Every write below is a literal string, so the culture passed here does not change
            ' the output. Each WriteLine ends with the writer's default newline.
            Using sw As New StringWriter(CultureInfo.CurrentCulture)
                ' Starts the text with a blank line so the title banner does not sit flush against
                ' whatever shows it.
                sw.WriteLine("")

                sw.WriteLine("=============================================================")
                sw.WriteLine(" = Herramienta que cambia el nombre de un grupo de imágenes =")
                sw.WriteLine("=============================================================")
                sw.WriteLine("")
                sw.WriteLine("Esta herramienta cambia el nombre de fichero de todas las imágenes seleccionadas, dándoles un nombre correlativo, por ejemplo, pilar01, pilar02, pilar03, etc.")
                sw.WriteLine("")
                sw.WriteLine("La forma de usarla es (muy) sencilla")
                sw.WriteLine("")
                sw.WriteLine("En primer lugar hay que seleccionar el directorio en el que queremos trabajar. Y el programa mostrara miniaturas de las imágenes que existen en el mismo.")
                sw.WriteLine("")
                sw.WriteLine("En segundo lugar se ordenan las imágenes, normalmente por la fecha de toma")
                sw.WriteLine("")

                sw.WriteLine("En tercer lugar se seleccionan aquellas imágenes a las que queremos cambiar el nombre")
                sw.WriteLine("")

                sw.WriteLine("Pulsando la opción correspondiente del menú, se abrirá una ventana en el que introduciremos las características de los nuevos nombres, ")
                sw.WriteLine("")
                sw.WriteLine("Pulsando el botón aceptar se cambia el nombre de las imágenes.")
                sw.WriteLine("")
                sw.WriteLine("")

                sw.WriteLine("El objeto principal de esta herramienta, (y para lo que esta creada), es para ordenar las fotos de varias cámaras por fecha de toma, y después cambiar el nombre, de las mismas.")
                sw.WriteLine("")
                sw.WriteLine("En mi caso, el nombre que doy a las fotos es:")
                sw.WriteLine("")
                sw.WriteLine("Fecha de toma, número correlativo, lugar donde está tomada.")
                sw.WriteLine("")
                sw.WriteLine("Ejemplo")
                sw.WriteLine("2016_13_25_001_BasilicaPilar.jpg")
                sw.WriteLine("2016_13_25_002_BasilicaPilar.jpg")
                sw.WriteLine("2016_13_25_003_BasilicaPilar.jpg")
                sw.WriteLine("…..")
                sw.WriteLine("2016_13_25_012_BasilicaPilar.jpg")
                sw.WriteLine("")
                sw.WriteLine("Aunque, evidentemente, supongo que se podrá usar para otras cosas.")
                sw.WriteLine("")

                sw.WriteLine("Zaragoza a 14 de marzo del 2017")
                sw.WriteLine("")


                ' The string is taken and stored inside the Using block, before the writer is
                ' disposed at End Using.
                sw.Flush()
                TextoDescripcionAplicacion._textoDescripcion = sw.ToString
            End Using

        End If
        ' After the first build, every call returns the same cached string.
        Return TextoDescripcionAplicacion._textoDescripcion
    End Function


End Class
