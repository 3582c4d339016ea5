' Turns an Exif date string into normalized year/month/day hour:minute:second text by splitting it
' at the first space.
Imports System
Imports System.Drawing.Imaging
Imports System.Globalization

Public Class ValorExifStringFecha

    Private _cadenaFechaExif As String

    Public Sub New(cadenaFechaExif As String)
        _cadenaFechaExif = cadenaFechaExif
    End Sub

    Public Overrides Function ToString() As String
        Dim resultadoToString As String = String.Empty

        Try

            If Not String.IsNullOrWhiteSpace(_cadenaFechaExif) Then
                ' Without a space, or with null or blank input, the result is the empty string.
                Dim indiceEspacio = _cadenaFechaExif.IndexOf(" "c)
                If indiceEspacio > -1 Then
                    ' Only the date part has its colons changed to slashes, so YYYY:MM:DD hh:mm:ss
                    ' becomes YYYY/MM/DD hh:mm:ss before parsing; the time part keeps its leading
                    ' space.
                    Dim cadenaFecha As String = _cadenaFechaExif.Substring(0, indiceEspacio).Replace(":"c, "/"c)
                    Dim cadenaHora As String = _cadenaFechaExif.Substring(indiceEspacio, _cadenaFechaExif.Length - indiceEspacio)
                    ' Parsing uses the current culture and throws on text it cannot read, and the
                    ' exception is rethrown.
                    Dim fecha As DateTime = DateTime.Parse(cadenaFecha + cadenaHora)

                    resultadoToString = String.Format(System.Globalization.CultureInfo.CurrentCulture, "{0:0000}/{1:00}/{2:00} {3:00}:{4:00}:{5:00}", fecha.Year, fecha.Month, fecha.Day, fecha.Hour, fecha.Minute, fecha.Second)
                End If
            End If

        Catch ex As Exception
            Throw
        End Try

        Return resultadoToString
    End Function

End Class
