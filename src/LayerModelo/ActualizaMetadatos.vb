' Copies camera Exif values from an image file into a StringImagen. Execute clears each Exif
' field, opens the file through MetadatosExif, and writes back only the tags that are not empty.
' CalcularFechaTomaImagen picks the capture date from a chain of fallbacks. The same object is
' changed in place and returned.
Namespace LayerModelo
Public Class ActualizaMetadatos
    Public Shared Function Execute(paramClaseStringImagen As StringImagen) As StringImagen
        If paramClaseStringImagen Is Nothing Then Return Nothing

        ' Fields are cleared first so values from a previous file never survive when the new file
        ' lacks a tag; they also stay cleared if reading throws, since the exception is rethrown
        ' after this reset.
        paramClaseStringImagen.ExifDistanciaFocal = String.Empty
        paramClaseStringImagen.ExifEquipoFabricante = String.Empty
        paramClaseStringImagen.ExifEquipoModelo = String.Empty
        ' Until the metadata is read, the date holds the current UTC time.
        paramClaseStringImagen.ExifFechaTomaImagen = DateTime.UtcNow
        paramClaseStringImagen.ExifTiempoExposicion = String.Empty
        paramClaseStringImagen.ExifValorAperturaDiafragmaFNumber = String.Empty
        paramClaseStringImagen.ExifVelocidadISO = String.Empty
        paramClaseStringImagen.ExifHeight = String.Empty
        paramClaseStringImagen.ExifWidth = String.Empty

        Dim etiquetaExif As ExifTag = Nothing
        Try
            Using metadatos = New MetadatosExif(paramClaseStringImagen.NombreFicheroString)
                paramClaseStringImagen.ExifFechaTomaImagen = CalcularFechaTomaImagen(metadatos, paramClaseStringImagen.FechaCreacionImagen)

                etiquetaExif = metadatos.FocalLength
                ' An empty tag leaves the field as the empty string set above; the same rule
                ' applies to every tag that follows.
                If Not etiquetaExif.IsEmpty Then paramClaseStringImagen.ExifDistanciaFocal = etiquetaExif.Value

                etiquetaExif = metadatos.EquipoFabricante
                If Not etiquetaExif.IsEmpty Then paramClaseStringImagen.ExifEquipoFabricante = etiquetaExif.Value

                etiquetaExif = metadatos.EquipoModelo
                If Not etiquetaExif.IsEmpty Then paramClaseStringImagen.ExifEquipoModelo = etiquetaExif.Value

                etiquetaExif = metadatos.ExposureTime
                If Not etiquetaExif.IsEmpty Then paramClaseStringImagen.ExifTiempoExposicion = etiquetaExif.Value

                etiquetaExif = metadatos.FNumber
                If Not etiquetaExif.IsEmpty Then paramClaseStringImagen.ExifValorAperturaDiafragmaFNumber = etiquetaExif.Value

                etiquetaExif = metadatos.IsoSpeed
                If Not etiquetaExif.IsEmpty Then paramClaseStringImagen.ExifVelocidadISO = etiquetaExif.Value

                etiquetaExif = metadatos.Height
                If Not etiquetaExif.IsEmpty Then paramClaseStringImagen.ExifHeight = etiquetaExif.Value


                etiquetaExif = metadatos.Width
                If Not etiquetaExif.IsEmpty Then paramClaseStringImagen.ExifWidth = etiquetaExif.Value

            End Using
        Catch ex As Exception
            Throw
        End Try

        Return paramClaseStringImagen
    End Function

    Private Shared Function CalcularFechaTomaImagen(ByRef metadatos As MetadatosExif, ByRef laFechaCreacionImagen As DateTime) As DateTime
        ' Tries CreateDate, then DateTimeImageCreation, then DateTimeOriginal, taking each only if
        ' present and parseable under the current culture; for example, an empty CreateDate and an
        ' unparseable DateTimeImageCreation fall through to DateTimeOriginal.
        Dim fecha As DateTime
        Dim esValido As Boolean = False
        If Not esValido Then
            Dim etiquetaExif As ExifTag = metadatos.CreateDate
            If Not etiquetaExif.IsEmpty Then
                esValido = DateTime.TryParse(etiquetaExif.Value, fecha)
            End If
        End If
        If Not esValido Then
            Dim etiquetaExif As ExifTag = metadatos.DateTimeImageCreation
            If Not etiquetaExif.IsEmpty Then
                esValido = DateTime.TryParse(etiquetaExif.Value, fecha)
            End If
        End If
        If Not esValido Then
            Dim etiquetaExif As ExifTag = metadatos.DateTimeOriginal
            If Not etiquetaExif.IsEmpty Then
                esValido = DateTime.TryParse(etiquetaExif.Value, fecha)
            End If
        End If
        If Not esValido Then
            ' The image's creation date is turned into text and parsed back, and it is used when
            ' that round trip succeeds; only if it fails does the current UTC time apply.
            esValido = DateTime.TryParse(CStr(laFechaCreacionImagen), fecha)
        End If
        If Not esValido Then
            fecha = DateTime.UtcNow
        End If
        Return fecha
    End Function
End Class
End Namespace
