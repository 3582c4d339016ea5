Imports System.IO
Imports System.Windows.Media
Imports System.Windows.Media.Imaging


''' <summary>
''' Reads Exif tags from an image through WPF BitmapMetadata. Each property returns an ExifTag
''' holding the tag number, the key, a Spanish label and the value as text, or ExifTag.Empty when
''' the tag is missing or has an unexpected type.
''' </summary>
Public Class MetadatosExif
    Implements System.IDisposable

    ''' <summary>
    ''' Both path-based constructors hand over to the Uri overload, so the loading options and the
    ''' extraction of the metadata live in a single constructor, and any change to how files are
    ''' opened belongs there.
    ''' </summary>
    Public Sub New(FullName As String)
        ' RelativeOrAbsolute lets a full Windows path become a file URI.
        Me.New(New Uri(FullName, UriKind.RelativeOrAbsolute))

    End Sub
    ''' <summary>
    ''' FullName is used rather than whatever path built the FileInfo, so the Uri always comes from
    ''' an absolute path. A FileInfo of Nothing throws NullReferenceException here, before any file
    ''' is touched.
    ''' </summary>
    Public Sub New(pfileInfoImagen As FileInfo)
        Me.New(New Uri(pfileInfoImagen.FullName, UriKind.RelativeOrAbsolute))

    End Sub
    ''' <summary>
    ''' Opens the image only to reach its metadata. DelayCreation postpones decoding the pixels, and
    ''' the frame itself is not kept; only its BitmapMetadata is stored. OnLoad reads the file
    ''' into memory and closes it here, so the file can be moved or renamed afterwards.
    ''' </summary>
    Public Sub New(imageUri As Uri)
        ' Create new BitmapFrame
        Dim origFrame As BitmapFrame = BitmapFrame.Create(imageUri, BitmapCreateOptions.DelayCreation, BitmapCacheOption.OnLoad)
        ' Get metadata
        _metadatos = CType(origFrame.Metadata, BitmapMetadata)

    End Sub
    ''' <summary>
    ''' No creation or cache options are passed, so when and how the source was read is decided by
    ''' whoever built bi. If the frame reports no metadata, the CType below yields Nothing and every
    ''' property then throws NullReferenceException inside QueryMetadata.
    ''' </summary>
    Public Sub New(bi As BitmapImage)
        ' Metadata is taken from a frame built over an already loaded image rather than from a
        ' file path.
        Dim origFrame As BitmapFrame = BitmapFrame.Create(bi)

        ' Get metadata
        _metadatos = CType(origFrame.Metadata, BitmapMetadata)

    End Sub

    ''' <summary>
    ''' This is the only state the properties share. Whichever constructor ran assigns it once,
    ''' QueryMetadata reads it on every property access, and only Dispose sets it back to Nothing.
    ''' The class itself only queries it and never writes tags into it.
    ''' </summary>
    Private _metadatos As BitmapMetadata
    ''' <summary>
    ''' Single point of access for every tag. It returns Nothing when the path is absent, and each
    ''' property turns that into ExifTag.Empty. Its precondition is that _metadatos is not Nothing,
    ''' which stops holding after Dispose.
    ''' </summary>
    Private Function QueryMetadata(ByVal query As String) As Object
        ' ContainsQuery is asked first, so an absent path takes the Else branch and comes back as
        ' Nothing. GetQuery is only reached for paths that the metadata reports as present.
        If _metadatos.ContainsQuery(query) Then
            ' The runtime type of the boxed value depends on how the tag was written. Each
            ' property handles this in one of three ways: it tests GetType before casting, it
            ' casts straight to the expected type, or it converts the value.
            Return _metadatos.GetQuery(query)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Each string tag follows the same three steps: query the path, test the result for Nothing,
    ''' and wrap the string in an ExifTag together with the tag number, the key and the label.
    ''' </summary>
    Public ReadOnly Property DocumentName As ExifTag
        Get
            ' Tags 269 to 306 and 33432 are read from this path, while 33434 and higher are read
            ' from the subifd path. Moving a tag to the other path changes whether it is found.
            Dim queried As Object = QueryMetadata("/app1/ifd/exif:{uint=269}")
            ' The test is on presence only. No trimming or other check is applied to the text
            ' before it is wrapped.
            If (Not queried Is Nothing) Then
                ' String tags are cast directly. A value stored as a non-string type throws
                ' InvalidCastException rather than returning Empty.
                Return New ExifTag(269, "Exif.Image.DocumentName", "nombre del documento", DirectCast(queried, String))
            Else
                Return ExifTag.Empty()
            End If
        End Get
    End Property
    ''' <summary>
    ''' Uses the same path, the same presence test and the same string cast as DocumentName, here
    ''' for tag 270.
    ''' </summary>
    Public ReadOnly Property ImageDescription As ExifTag
        Get
            Dim queried As Object = QueryMetadata("/app1/ifd/exif:{uint=270}")
            If (Not queried Is Nothing) Then
                Return New ExifTag(270, "Exif.Image.ImageDescription", "título de la imagen", DirectCast(queried, String))
            Else
                Return ExifTag.Empty()
            End If
        End Get
    End Property
    ''' <summary>
    ''' The property name and the key differ here: the key is Exif.Image.Make. Code that looks tags
    ''' up by key must use the key, not the property name.
    ''' </summary>
    Public ReadOnly Property EquipoFabricante As ExifTag
        Get
            Dim queried As Object = QueryMetadata("/app1/ifd/exif:{uint=271}")
            If (Not queried Is Nothing) Then
                Return New ExifTag(271, "Exif.Image.Make", "Fabricante del equipo", DirectCast(queried, String))
            Else
                Return ExifTag.Empty()
            End If
        End Get
    End Property
    ''' <summary>
    ''' Tag 272 is stored under the key Exif.Image.Model and, like the maker, is read from the main
    ''' image directory path, not from subifd.
    ''' </summary>
    Public ReadOnly Property EquipoModelo As ExifTag
        Get
            Dim queried As Object = QueryMetadata("/app1/ifd/exif:{uint=272}")
            If (Not queried Is Nothing) Then
                Return New ExifTag(272, "Exif.Image.Model", "El nombre del modelo o el número de modelo del equipo", DirectCast(queried, String))
            Else
                Return ExifTag.Empty
            End If
        End Get
    End Property
    ''' <summary>
    ''' For enumerated tags the ExifTag keeps only the tag number and the translated text. The raw
    ''' code, for example 6, cannot be recovered from the result, so a caller that needs it to
    ''' rotate the image would have to map the text back.
    ''' </summary>
    Public ReadOnly Property Orientacion As ExifTag
        Get
            ' This default is never what gets returned. When the tag is present, every path below,
            ' Case Else included, assigns value before the ExifTag is built.
            Dim value As String = String.Empty
            Dim queried As Object = QueryMetadata("/app1/ifd/exif:{uint=274}")
            If (Not queried Is Nothing) Then
                ' Enumerated tags are unboxed straight to UInt16. A tag stored with another
                ' integer type throws InvalidCastException instead of returning Empty.
                Dim sn As Nullable(Of System.UInt16) = DirectCast(queried, Nullable(Of System.UInt16))
                If (sn Is Nothing) Then
                    value = "Unknown"
                Else
                    ' The Nullable value is compared with each Integer literal. Example: a stored
                    ' 3 selects "Rotar 180". A stored 6 selects a text that ends in a space, and
                    ' exact string comparisons must include that space.
                    Select Case sn
                        Case 1 : value = "Horizontal (normal)"
                        Case 2 : value = "Espejo horizontal"
                        Case 3 : value = "Rotar 180"
                        Case 4 : value = "Espejo vertical"
                        Case 5 : value = "Espejo horizontal y Rotar 270 en sentido horario"
                        Case 6 : value = "Rotar 90 grados en sentido horario "
                        Case 7 : value = "Espejo horizontal y Rotar 90 en sentido horario"
                        Case 8 : value = "Rotar 270 grados en sentido horario"
                        ' Out-of-range codes here give "Unknown", while the other enumerated tags
                        ' give "Desconocido"; code that compares the text must accept both.
                        Case Else : value = "Unknown"
                    End Select
                End If
                Return New ExifTag(274, "Exif.Image.Orientation", "Orientation", value)
            Else
                Return ExifTag.Empty
            End If
        End Get
    End Property
    ''' <summary>
    ''' The resolution counts pixels per unit, so this text only means something together with tag
    ''' 296, which ResolutionUnit reads.
    ''' </summary>
    Public ReadOnly Property HorizontalResolution As ExifTag
        Get
            Dim queried As Object = QueryMetadata("/app1/ifd/exif:{uint=282}")
            If (Not queried Is Nothing) Then
                ' Unsigned rationals arrive as one UInt64 that ValorExifURational splits into
                ' numerator and denominator. Any other stored type falls through to ExifTag.Empty
                ' rather than throwing.
                If (queried.GetType() Is GetType(System.UInt64)) Then
                    ' Because of the type test just above, this CType cannot fail. A value stored
                    ' as UInt32 or Int64 never reaches this line.
                    Dim val As New ValorExifURational(CType(queried, System.UInt64))
                    Dim dn As Double = val.ToDouble()
                    ' Convert.ToString uses the current culture, so the decimal separator depends
                    ' on the machine. Example: 72.5 shows as "72,5" under a Spanish culture. Keep
                    ' this in mind when the text is used in file names.
                    Return New ExifTag(282, "Exif.Image.XResolution", "Numero de pixels de resolución horizontal ", Convert.ToString(dn))
                End If
            End If
            ' This line is reached both when the tag is absent and when it holds a type other than
            ' UInt64, so Empty does not tell the caller which of the two happened.
            Return ExifTag.Empty
        End Get
    End Property
    ''' <summary>
    ''' Works the same way as HorizontalResolution for tag 283: it has the same UInt64 requirement
    ''' and produces the same culture-dependent text.
    ''' </summary>
    Public ReadOnly Property VerticalResolution As ExifTag
        Get
            Dim queried As Object = QueryMetadata("/app1/ifd/exif:{uint=283}")
            If (Not queried Is Nothing) Then
                If (queried.GetType() Is GetType(System.UInt64)) Then
                    Dim val As New ValorExifURational(CType(queried, System.UInt64))
                    Dim dn As Double = val.ToDouble()
                    Return New ExifTag(283, "Exif.Image.YResolution", "Numero de pixels de resolución vertical ", Convert.ToString(dn))
                End If
            End If
            Return ExifTag.Empty
        End Get
    End Property

    ''' <summary>
    ''' Example: a stored 2 gives "Pulgadas", meaning that both resolution properties count pixels
    ''' per inch. A stored 3 gives "Centímetros".
    ''' </summary>
    Public ReadOnly Property ResolutionUnit As ExifTag
        Get
            Dim value As String = String.Empty
            Dim queried As Object = QueryMetadata("/app1/ifd/exif:{uint=296}")
            If (Not queried Is Nothing) Then
                Dim sn As Nullable(Of System.UInt16) = DirectCast(queried, Nullable(Of System.UInt16))
                If (sn Is Nothing) Then
                    value = "Unknown"
                Else
                    Select Case sn
                        ' FocalPlaneResolutionUnit uses the same codes, plus 4 and 5.
                        Case 1 : value = "Ninguno"
                        Case 2 : value = "Pulgadas"
                        Case 3 : value = "Centímetros"
                        ' Covers 0 and every code from 4 upwards, because only 1 to 3 are mapped
                        ' for this tag.
                        Case Else : value = "Desconocido"
                    End Select
                End If
                Return New ExifTag(296, "Exif.Image.ResolutionUnit", "Unidad de medida", value)
            Else
                Return ExifTag.Empty
            End If
        End Get
    End Property
    ''' <summary>
    ''' Tag 305 is read from the main image directory path, and its text is passed through exactly
    ''' as stored.
    ''' </summary>
    Public ReadOnly Property CreationSoftware As ExifTag
        Get
            Dim queried As Object = QueryMetadata("/app1/ifd/exif:{uint=305}")
            If (Not queried Is Nothing) Then
                Return New ExifTag(305, "Exif.Image.Software", "Nombre y la versión del software o firmware de la cámara", DirectCast(queried, String))
            Else
                Return ExifTag.Empty()
            End If
        End Get
    End Property
    ''' <summary>
    ''' Unlike DateTimeOriginal and CreateDate, this date is read from the main image directory
    ''' path. Its displayed form comes entirely from ValorExifStringFecha.ToString.
    ''' </summary>
    Public ReadOnly Property DateTimeImageCreation As ExifTag
        Get
            Dim queried As Object = QueryMetadata("/app1/ifd/exif:{uint=306}")
            If Not queried Is Nothing Then
                ' Date tags must be stored as a string, otherwise DirectCast throws
                ' InvalidCastException. The parsing and the output format are left to
                ' ValorExifStringFecha.
                Return New ExifTag(306, "Exif.Image.DateTime", "Fecha y hora de creación de la imagen", New ValorExifStringFecha(DirectCast(queried, String)).ToString())
            Else
                Return ExifTag.Empty()
            End If
        End Get
    End Property

    Public ReadOnly Property Copyright As ExifTag
        Get
            ' Copyright sits in the main image directory, like tags 269 to 306. From here on, the
            ' other tags are read from the subifd path.
            Dim queried As Object = QueryMetadata("/app1/ifd/exif:{uint=33432}")
            If (Not queried Is Nothing) Then
                Return New ExifTag(33432, "Exif.Image.Copyright", "Copyright information", DirectCast(queried, String))
            Else
                Return ExifTag.Empty()
            End If
        End Get
    End Property
    ''' <summary>
    ''' Each failed branch returns Empty directly here instead of falling through to a final Return,
    ''' as the resolution properties do. The outcome is the same.
    ''' </summary>
    Public ReadOnly Property ExposureTime As ExifTag
        Get
            Dim queried As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=33434}")
            If (Not queried Is Nothing) Then
                If (queried.GetType() Is GetType(System.UInt64)) Then
                    Dim val As New ValorExifURational(CType(queried, System.UInt64))
                    ' The rational's own ToString is used, so the format of the time text depends
                    ' on ValorExifURational.
                    Return New ExifTag(33434, "Exif.Image.ExposureTime", "Tiempo de exposición en segundos", val.ToString & " seg")
                Else
                    ' Reached when the value is stored as any type other than UInt64.
                    Return ExifTag.Empty()
                End If
            Else
                Return ExifTag.Empty()
            End If
        End Get
    End Property
    Public ReadOnly Property FNumber As ExifTag
        Get
            Dim queried As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=33437}")
            If (Not queried Is Nothing) Then
                If (queried.GetType() Is GetType(System.UInt64)) Then
                    Dim val As New ValorExifURational(CType(queried, System.UInt64))
                    ' Numerador and Denominador are divided as Double and then converted to
                    ' Decimal, which keeps at most 15 significant digits. Example: 28/10 becomes
                    ' 2.8 and shows as "F/ 2.8", with a space after the slash. A zero denominator
                    ' gives Infinity or NaN, and Convert.ToDecimal then throws OverflowException.
                    Dim dn As Decimal = Convert.ToDecimal(val.Numerador / val.Denominador)
                    ' Decimal.ToString uses the current culture, so 2.8 shows as "F/ 2,8" under a
                    ' Spanish culture.
                    Return New ExifTag(33437, "Exif.Image.FNumber", "Apertura del diafragma", "F/ " & dn.ToString)
                Else
                    Return ExifTag.Empty()
                End If
            Else
                Return ExifTag.Empty()
            End If
        End Get
    End Property
    ''' <summary>
    ''' Example: a stored 3 gives "Prioridad de apertura" and a stored 2 gives "Programa Normal".
    ''' Codes 0 to 9 are mapped, and every other code gives "Desconocido".
    ''' </summary>
    Public ReadOnly Property ExposureProgram As ExifTag
        Get
            Dim value As String = String.Empty
            Dim queried As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=34850}")
            If (Not queried Is Nothing) Then
                Dim sn As Nullable(Of System.UInt16) = DirectCast(queried, Nullable(Of System.UInt16))
                If (sn Is Nothing) Then
                    value = "Unknown"
                Else
                    Select Case sn
                        Case 0 : value = "No definido"
                        Case 1 : value = "Manual"
                        Case 2 : value = "Programa Normal"
                        Case 3 : value = "Prioridad de apertura"
                        Case 4 : value = "Prioridad de velocidad de obturación"
                        Case 5 : value = "Creativa (velocidad lenta)"
                        Case 6 : value = "Acción (alta velocidad)"
                        Case 7 : value = "Retrato"
                        Case 8 : value = "Paisaje"
                        Case 9 : value = "Bulb"
                        Case Else : value = "Desconocido"
                    End Select
                End If
                Return New ExifTag(34850, "Exif.Photo.ExposureProgram", "Programa de exposición", value)
            Else
                Return ExifTag.Empty
            End If
        End Get
    End Property
    ''' <summary>
    ''' ISO is read as a single UInt16 and shown with an "ISO-" prefix. Both absence and an
    ''' unexpected type reach the final Return of Empty.
    ''' </summary>
    Public ReadOnly Property IsoSpeed As ExifTag
        Get
            Dim queried As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=34855}")
            If (Not queried Is Nothing) Then
                ' Only a UInt16 value is accepted. Any other stored type, such as an array of
                ' ratings, yields ExifTag.Empty.
                If (queried.GetType() Is GetType(System.UInt16)) Then
                    Dim ui As System.UInt16 = CType(queried, System.UInt16)
                    ' Example: a stored 200 shows as "ISO-200". An integer's text has no decimal
                    ' separator, so the culture does not change it.
                    Return New ExifTag(34855, "Exif.Image.ISOSpeedRatings", "Número ISO", "ISO-" & ui.ToString)
                End If
            End If
            Return ExifTag.Empty
        End Get
    End Property
    ''' <summary>
    ''' Handled the same way as DateTimeImageCreation, but for tag 36867 on the subifd path. The two
    ''' date properties read different paths and may return different values.
    ''' </summary>
    Public ReadOnly Property DateTimeOriginal As ExifTag
        Get
            Dim queried As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=36867}")
            If (Not queried Is Nothing) Then
                Return New ExifTag(36867, "Exif.Image.DateTimeOriginal", "Fecha y hora de creación de la imagen original", New ValorExifStringFecha(DirectCast(queried, String)).ToString())
            Else
                Return ExifTag.Empty()
            End If
        End Get
    End Property
    ''' <summary>
    ''' Tag 36868 is read exactly like DateTimeOriginal and goes under the key
    ''' Exif.Image.CreateDate.
    ''' </summary>
    Public ReadOnly Property CreateDate As ExifTag
        Get
            Dim queried As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=36868}")
            If (Not queried Is Nothing) Then
                Return New ExifTag(36868, "Exif.Image.CreateDate", "Fecha y hora de creación ", New ValorExifStringFecha(DirectCast(queried, String)).ToString())
            Else
                Return ExifTag.Empty()
            End If
        End Get
    End Property
    Public ReadOnly Property ShutterSpeedValue As ExifTag
        Get
            Dim queried As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=37377}")
            If (Not queried Is Nothing) Then
                ' Signed rationals arrive as Int64 and go through ValorExifRational. A UInt64 here
                ' is not accepted and yields ExifTag.Empty.
                If (queried.GetType() Is GetType(System.Int64)) Then
                    ' Because of the Int64 type test just above, this CType cannot fail.
                    Dim val As New ValorExifRational(CType(queried, System.Int64))
                    ' ShutterSpeedValue is an APEX value; the exposure time is 1/2^Tv, so only the
                    ' denominator is computed and then rounded to a whole number. Example: Tv
                    ' 6.643 gives 2^6.643 ≈ 99.97, which rounds to 100 and shows as "1/100".
                    Dim dn As Double = Math.Round(Math.Pow(2, val.ToDouble), 0)
                    ' A Tv of -1 or below gives a denominator that rounds to 0 and shows as "1/0".
                    ' For example, 2^-1 is 0.5, and Math.Round's default rounding to even takes
                    ' 0.5 to 0. A Tv of 0 gives "1/1". The rounded whole number carries no decimal
                    ' separator.
                    Return New ExifTag(37377, "Exif.Image.ShutterSpeedValue", "velocidad de obturación	", "1/" & dn.ToString)
                End If
            End If
            Return ExifTag.Empty
        End Get
    End Property
    ''' <summary>
    ''' This value is read as an unsigned rational, while ShutterSpeedValue is read as a signed one.
    ''' A signed value stored here yields Empty.
    ''' </summary>
    Public ReadOnly Property ApertureValue As ExifTag
        Get
            Dim queried As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=37378}")
            If (Not queried Is Nothing) Then
                If (queried.GetType() Is GetType(System.UInt64)) Then
                    Dim val As New ValorExifURational(CType(queried, System.UInt64))
                    ' ApertureValue is an APEX value; the f-number is sqrt(2)^Av, rounded to two
                    ' decimals. Example: Av 5 gives 1.4142^5 ≈ 5.66. Av 4 gives exactly 4.
                    Dim dn As Double = Math.Round(Math.Pow(Math.Sqrt(2), val.ToDouble), 2)
                    ' Unlike MaxApertureValue, this text gets no "F/" prefix, so it is the bare
                    ' number, for example "5.66", written with the current culture's decimal
                    ' separator.
                    Return New ExifTag(37378, "Exif.Image.ApertureValue", "The lens aperture. ", dn.ToString)
                End If
            End If
            Return ExifTag.Empty
        End Get
    End Property
    ''' <summary>
    ''' Read as a signed rational, like ShutterSpeedValue. A UInt64 stored here yields Empty.
    ''' </summary>
    Public ReadOnly Property BrightnessValue As ExifTag
        Get
            Dim queried As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=37379}")
            If (Not queried Is Nothing) Then
                If (queried.GetType() Is GetType(System.Int64)) Then
                    Dim val As New ValorExifRational(CType(queried, System.Int64))
                    ' The value is signed and may be negative; it is rounded to four decimals.
                    Dim dn As Double = Math.Round(val.ToDouble, 4)
                    Return New ExifTag(37379, "Exif.Image.BrightnessValue", "The value of brightness.", dn.ToString)
                End If
            End If
            Return ExifTag.Empty
        End Get
    End Property
    Public ReadOnly Property ExposureBiasValue As ExifTag
        Get
            Dim queried As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=37380}")
            If (Not queried Is Nothing) Then
                If (queried.GetType() Is GetType(System.Int64)) Then
                    Dim val As New ValorExifRational(CType(queried, System.Int64))
                    ' Rounded to two decimals and shown with an " eV" suffix. Example: -2/3 shows
                    ' as "-0.67 eV".
                    Dim dn As Double = Math.Round(val.ToDouble, 2)
                    ' The " eV" suffix is appended after the culture-formatted number, so the
                    ' minus sign and the decimal separator come from the current culture.
                    Return New ExifTag(37380, "Exif.Image.ExposureBiasValue", "Compensación de exposición.", dn.ToString & " eV")
                End If
            End If
            Return ExifTag.Empty
        End Get
    End Property
    ''' <summary>
    ''' Tag 37381 holds the smallest f-number the lens allows, in the same APEX form that
    ''' ApertureValue reads.
    ''' </summary>
    Public ReadOnly Property MaxApertureValue As ExifTag
        Get
            Dim queried As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=37381}")
            If (Not queried Is Nothing) Then
                If (queried.GetType() Is GetType(System.UInt64)) Then
                    Dim val As New ValorExifURational(CType(queried, System.UInt64))
                    ' Same APEX conversion as ApertureValue. Example: Av 3 gives 2.83, shown as
                    ' "F/2.83".
                    Dim dn As Double = Math.Round(Math.Pow(Math.Sqrt(2), val.ToDouble), 2)
                    Return New ExifTag(37381, "Exif.Image.MaxApertureValue", "Apertura máxima de la lente.", "F/" & dn.ToString)
                End If
            End If
            Return ExifTag.Empty
        End Get
    End Property
    ''' <summary>
    ''' Read as an unsigned rational. The text carries no unit, unlike FocalLength, which appends "
    ''' mm".
    ''' </summary>
    Public ReadOnly Property SubjectDistance As ExifTag
        Get
            Dim queried As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=37382}")
            If (Not queried Is Nothing) Then
                If (queried.GetType() Is GetType(System.UInt64)) Then
                    Dim val As New ValorExifURational(CType(queried, System.UInt64))
                    ' Shown without rounding, as the plain quotient of the unsigned rational.
                    Dim dn As Double = val.ToDouble
                    Return New ExifTag(37382, "Exif.Image.SubjectDistance", "Distancia de toma.", dn.ToString)
                End If
            End If
            Return ExifTag.Empty
        End Get
    End Property


    ''' <summary>
    ''' Example: a stored 2 gives "Media ponderada en el centro". Both 0 and any unlisted code give
    ''' "Desconocido", so the two cannot be told apart from the text.
    ''' </summary>
    Public ReadOnly Property MeteringMode As ExifTag
        Get
            Dim value As String = String.Empty
            Dim queried As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=37383}")
            If (Not queried Is Nothing) Then
                Dim sn As Nullable(Of System.UInt16) = DirectCast(queried, Nullable(Of System.UInt16))
                If (sn Is Nothing) Then
                    value = "Unknown"
                Else
                    Select Case sn
                        Case 0 : value = "Desconocido"
                        Case 1 : value = "Promedio"
                        Case 2 : value = "Media ponderada en el centro"
                        Case 3 : value = "Punto"
                        Case 4 : value = "Multi-punto"
                        Case 5 : value = "Multi-segmentos"
                        Case 6 : value = "Parcial"
                        ' 255 is a separate code for "other" and lies outside the 0 to 6 range.
                        Case 255 : value = "Otros"
                        Case Else : value = "Desconocido"
                    End Select
                End If
                Return New ExifTag(37383, "Exif.Image.MeteringMode", "Unidad de medida", value)
            Else
                Return ExifTag.Empty
            End If
        End Get
    End Property


    ''' <summary>
    ''' Codes 1 to 4 and 9 to 24 are mapped. Example: a stored 21 gives "D65" and a stored 4 gives
    ''' "Flash".
    ''' </summary>
    Public ReadOnly Property LightSource As ExifTag
        Get
            Dim value As String = String.Empty
            Dim queried As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=37384}")
            If (Not queried Is Nothing) Then
                Dim sn As Nullable(Of System.UInt16) = DirectCast(queried, Nullable(Of System.UInt16))
                If (sn Is Nothing) Then
                    value = "Unknown"
                Else
                    Select Case sn
                        Case 0 : value = "Desconocido"
                        Case 1 : value = "Luz del día"
                        Case 2 : value = "Fluorescente"
                        Case 3 : value = "Tungsteno (incandescente)"
                        Case 4 : value = "Flash"
                        Case 9 : value = "Buen Tiempo"
                        Case 10 : value = "Nublado"
                        Case 11 : value = "Muy cubierto"
                        Case 12 : value = "Fluorescente luz diurna"
                        Case 13 : value = "Fluorescente blanco día"
                        Case 14 : value = "Fluorescente blanca frío"
                        Case 15 : value = "fluorescente blanca"
                        Case 16 : value = "Fluorescente blanca cálida"
                        Case 17 : value = "Estándar Luz A"
                        Case 18 : value = "Estándar Luz B"
                        Case 19 : value = "Estándar Luz C"
                        Case 20 : value = "D55"
                        Case 21 : value = "D65"
                        Case 22 : value = "D75"
                        Case 23 : value = "D50"
                        Case 24 : value = "Tungsteno de estudio ISO"
                        ' 255 means "other". Codes 5 to 8 and 25 to 254 fall into Else.
                        Case 255 : value = "Otros"
                        Case Else : value = "Desconocido"
                    End Select
                End If
                Return New ExifTag(37384, "Exif.Photo.LightSource", "El tipo de fuente de luz", value)
            Else
                Return ExifTag.Empty
            End If
        End Get
    End Property


    ''' <summary>
    ''' Example: 25 is 16 + 8 + 1, that is, auto mode (bits 3 and 4 both set) plus the fired bit,
    ''' and gives "Auto, Disparado". 31 adds 6, the return-detected value in bits 1 and 2, and gives
    ''' "Auto, Disparado, retorno detectado".
    ''' </summary>
    Public ReadOnly Property Flash As ExifTag
        Get
            Dim value As String = String.Empty
            Dim queried As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=37385}")
            If (Not queried Is Nothing) Then
                Dim sn As Nullable(Of System.UInt16) = DirectCast(queried, Nullable(Of System.UInt16))
                If (sn Is Nothing) Then
                    value = "Unknown"
                Else
                    ' Flash codes are bit combinations of fired, return-detection, mode and
                    ' red-eye flags. Only the combinations listed here get a text, and any other
                    ' value shows "Desconocido".
                    Select Case sn
                        Case 0 : value = "Sin Flash"
                        Case 1 : value = "Disparado"
                        Case 5 : value = "Disparado, no se detectó retorno"
                        Case 7 : value = "Disparado, retorno detectado"
                        Case 8 : value = "On, no disparado"
                        Case 9 : value = "On, Disparado"
                        Case 13 : value = "On, Disparado, no se detectó retorno"
                        Case 15 : value = "On, Disparado, retorno detectado"
                        Case 16 : value = "Off, no disparado"
                        Case 20 : value = "Off, no disparado, no se detectó retorno"
                        Case 24 : value = "Auto, no disparado"
                        Case 25 : value = "Auto, Disparado"
                        Case 29 : value = "Auto, Disparado, no se detectó retorno"
                        Case 31 : value = "Auto, Disparado, retorno detectado"
                        Case 32 : value = "Modo sin flash"
                        Case 48 : value = "Off, sin flash"
                        Case 65 : value = "Disparado, reducción de ojos rojos"
                        Case 69 : value = "Disparado, reducción de ojos rojos, no se detectó retorno"
                        Case 71 : value = "Disparado, reducción de ojos rojos, retorno detectado"
                        Case 73 : value = "On, reducción de ojos rojos"
                        Case 77 : value = "On, reducción de ojos rojos,  no se detectó retorno"
                        Case 79 : value = "On, reducción de ojos rojos, retorno detectado"
                        Case 80 : value = "Off, reducción de ojos rojos"
                        Case 88 : value = "Auto, no disparado, reducción de ojos rojos"
                        Case 89 : value = "Auto, Disparado, reducción de ojos rojos"
                        Case 93 : value = "Auto, Disparado, reducción de ojos rojos, no se detectó retorno"
                        Case 95 : value = "Auto, Disparado, reducción de ojos rojos, retorno detectado"
                        Case Else : value = "Desconocido"
                    End Select
                End If
                Return New ExifTag(37385, "Exif.Image.Flash", "Unidad de medida", value)
            Else
                Return ExifTag.Empty
            End If
        End Get
    End Property
    Public ReadOnly Property FocalLength As ExifTag
        Get
            Dim queried As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=37386}")
            If (Not queried Is Nothing) Then
                If (queried.GetType() Is GetType(System.UInt64)) Then
                    Dim val As New ValorExifURational(CType(queried, System.UInt64))
                    ' Plain Double division, so a zero denominator gives Infinity or NaN text
                    ' rather than an exception. Example: 185/10 shows as "18.5 mm".
                    Dim dn As Double = val.Numerador / val.Denominador
                    ' Double.ToString follows the current culture, so 18.5 shows as "18,5 mm"
                    ' under a Spanish culture.
                    Return New ExifTag(37386, "Exif.Image.FocalLength", "Distancia focal en mm.", dn.ToString & " mm")
                Else
                    Return ExifTag.Empty()
                End If
            Else
                Return ExifTag.Empty()
            End If
        End Get
    End Property
    ''' <summary>
    ''' Example: a stored 1 gives "sRGB" and a stored 2 gives "Adobe RGB". Codes 0 and 3 to 65532
    ''' fall into Case Else.
    ''' </summary>
    Public ReadOnly Property ColorSpace As ExifTag
        Get
            Dim value As String = String.Empty
            Dim queried As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=40961}")
            If (Not queried Is Nothing) Then
                Dim sn As Nullable(Of System.UInt16) = DirectCast(queried, Nullable(Of System.UInt16))
                If (sn Is Nothing) Then
                    value = "Unknown"
                Else
                    Select Case sn
                        Case 1 : value = "sRGB"
                        Case 2 : value = "Adobe RGB"

                        ' The codes 65533 to 65535 sit at the top of the 16-bit range. Any other
                        ' value shows "Desconocido".
                        Case 65533 : value = "Wide Gamut RGB"
                        ' This text and the one for 65535 both end with a space, which exact
                        ' string comparisons must include.
                        Case 65534 : value = "ICC Profile "
                        Case 65535 : value = "Uncalibrated "
                        Case Else : value = "Desconocido"
                    End Select
                End If
                Return New ExifTag(40961, "Exif.Photo.ColorSpace", "Espacio de color", value)
            Else
                Return ExifTag.Empty
            End If
        End Get
    End Property
    ''' <summary>
    ''' Width comes from the pixel dimension stored in the subifd path, not from the decoded frame,
    ''' so it reports what the file says about itself.
    ''' </summary>
    Public ReadOnly Property Width As ExifTag
        Get
            Dim Queried As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=40962}")
            If (Not Queried Is Nothing) Then
                ' Declared Nullable so that either branch of the next line can assign into it.
                ' After that line it always holds a value.
                Dim val As System.Nullable(Of System.UInt32)
                ' The pixel dimension may be stored as a 16-bit or a 32-bit integer. A UInt32 is
                ' used as is, and anything else is converted, which throws for negative or
                ' non-numeric values.
                If (Queried.GetType() Is GetType(System.UInt32)) Then val = DirectCast(Queried, Nullable(Of System.UInt32)) Else val = Convert.ToUInt32(Queried)
                ' Example: a UInt16 holding 4000 is widened by Convert.ToUInt32 and shows as
                ' "4000". Integers have no decimal separator, so the culture does not change this
                ' text.
                Return New ExifTag(40962, "Exif.Photo.PixelXDimension", "Dimension X de la imagen en Pixels", Convert.ToString(val))
            Else
                Return ExifTag.Empty
            End If
        End Get
    End Property
    ''' <summary>
    ''' Follows the same type rules as Width, for tag 40963.
    ''' </summary>
    Public ReadOnly Property Height As ExifTag
        Get
            Dim Queried As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=40963}")
            If (Not Queried Is Nothing) Then
                Dim val As System.Nullable(Of System.UInt32)
                If (Queried.GetType() Is GetType(System.UInt32)) Then val = DirectCast(Queried, Nullable(Of System.UInt32)) Else val = Convert.ToUInt32(Queried)
                Return New ExifTag(40963, "Exif.Photo.PixelYDimension", "Dimension Y de la imagen en Pixels", Convert.ToString(val))
            Else
                Return ExifTag.Empty
            End If
        End Get
    End Property
    ''' <summary>
    ''' The texts differ from ResolutionUnit's ("Pulgadas (inches)" here against "Pulgadas" there),
    ''' so code comparing the two results must not expect identical strings.
    ''' </summary>
    Public ReadOnly Property FocalPlaneResolutionUnit As ExifTag
        Get
            Dim value As String = String.Empty
            Dim queried As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=41488}")
            If (Not queried Is Nothing) Then
                Dim sn As Nullable(Of System.UInt16) = DirectCast(queried, Nullable(Of System.UInt16))
                If (sn Is Nothing) Then
                    value = "Unknown"
                Else
                    Select Case sn
                        ' Same codes as ResolutionUnit: 2 means inches and 3 centimetres.
                        Case 1 : value = "Ninguno"
                        Case 2 : value = "Pulgadas (inches)"
                        Case 3 : value = "Centímetros (cm)"
                        Case 4 : value = "Milímetros (mm)"
                        Case 5 : value = "Micrómetros (um)"
                        Case Else : value = "Desconocido"
                    End Select
                End If
                Return New ExifTag(41488, "Exif.Photo.FocalPlaneResolutionUnit", "Unidad de resolución del plano focal", value)
            Else
                Return ExifTag.Empty
            End If
        End Get
    End Property
    ''' <summary>
    ''' Example: a stored 2 gives "Área de color de un chip". The texts for 5 and 7 end with a
    ''' space.
    ''' </summary>
    Public ReadOnly Property SensingMethod As ExifTag
        Get
            Dim value As String = String.Empty
            Dim queried As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=41495}")
            If (Not queried Is Nothing) Then
                Dim sn As Nullable(Of System.UInt16) = DirectCast(queried, Nullable(Of System.UInt16))
                If (sn Is Nothing) Then
                    value = "Unknown"
                Else
                    Select Case sn
                        ' There is no code 6 here, so it falls into Else.
                        Case 1 : value = "No definido"
                        Case 2 : value = "Área de color de un chip"
                        Case 3 : value = "Área de color de dos chip"
                        Case 4 : value = "Área de color de tres chip"
                        Case 5 : value = "Área de color secuencial "
                        Case 7 : value = "Trilineal "
                        Case 8 : value = "color lineal secuencial"
                        Case Else : value = "Desconocido"
                    End Select
                End If
                Return New ExifTag(41495, "Exif.Photo.SensingMethod", "Método de detección", value)
            Else
                Return ExifTag.Empty
            End If
        End Get
    End Property
    ''' <summary>
    ''' Only codes 1 to 3 are mapped. A stored 3 gives "Cámara digital", and any other code gives
    ''' "Desconocido".
    ''' </summary>
    Public ReadOnly Property FileSource As ExifTag
        Get
            Dim value As String = String.Empty
            Dim queried As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=41728}")
            If (Not queried Is Nothing) Then
                Dim sn As Nullable(Of System.UInt16) = DirectCast(queried, Nullable(Of System.UInt16))
                If (sn Is Nothing) Then
                    value = "Unknown"
                Else
                    Select Case sn
                        Case 1 : value = "Escáner de película "
                        Case 2 : value = "Escáner de impresión"
                        Case 3 : value = "Cámara digital"
                        Case Else : value = "Desconocido"
                    End Select
                End If
                Return New ExifTag(41728, "Exif.Photo.FileSource", "archivo de origen", value)
            Else
                Return ExifTag.Empty
            End If
        End Get
    End Property
    ''' <summary>
    ''' Only 0 and 1 are mapped. Example: a stored 1 gives "Personalizada".
    ''' </summary>
    Public ReadOnly Property CustomRendered As ExifTag
        Get
            Dim value As String = String.Empty
            Dim queried As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=41985}")
            If (Not queried Is Nothing) Then
                Dim sn As Nullable(Of System.UInt16) = DirectCast(queried, Nullable(Of System.UInt16))
                If (sn Is Nothing) Then
                    value = "Unknown"
                Else
                    Select Case sn
                        Case 0 : value = "Normal"
                        Case 1 : value = "Personalizada"
                        Case Else : value = "Desconocido"
                    End Select
                End If
                Return New ExifTag(41985, "Exif.Photo.CustomRendered", "Presentación personalizada	", value)
            Else
                Return ExifTag.Empty
            End If
        End Get
    End Property
    ''' <summary>
    ''' The text for code 2 starts with a space, which exact comparisons must include.
    ''' </summary>
    Public ReadOnly Property ExposureMode As ExifTag
        Get
            Dim value As String = String.Empty
            Dim queried As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=41986}")
            If (Not queried Is Nothing) Then
                Dim sn As Nullable(Of System.UInt16) = DirectCast(queried, Nullable(Of System.UInt16))
                If (sn Is Nothing) Then
                    value = "Unknown"
                Else
                    Select Case sn
                        Case 0 : value = "Auto"
                        Case 1 : value = "Manual"
                        Case 2 : value = " Alto rango dinámico"

                        Case Else : value = "Desconocido"
                    End Select
                End If
                Return New ExifTag(41986, "Exif.Photo.ExposureMode", "Modo de exposición", value)
            Else
                Return ExifTag.Empty
            End If
        End Get
    End Property

    ''' <summary>
    ''' Only 0 (automatic) and 1 (manual) are mapped, and every other code gives "Desconocido".
    ''' </summary>
    Public ReadOnly Property WhiteBalance As ExifTag
        Get
            Dim value As String = String.Empty
            Dim queried As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=41987}")
            If (Not queried Is Nothing) Then
                Dim sn As Nullable(Of System.UInt16) = DirectCast(queried, Nullable(Of System.UInt16))
                If (sn Is Nothing) Then
                    value = "Unknown"
                Else
                    Select Case sn
                        Case 0 : value = "Auto"
                        Case 1 : value = "Manual"

                        Case Else : value = "Desconocido"
                    End Select
                End If
                Return New ExifTag(41987, "Exif.Photo.WhiteBalance", "Balance de blancos", value)
            Else
                Return ExifTag.Empty
            End If
        End Get
    End Property

    Public ReadOnly Property DigitalZoomRatio As ExifTag
        Get
            Dim queried As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=41988}")
            If (Not queried Is Nothing) Then
                If (queried.GetType() Is GetType(System.UInt64)) Then
                    Dim val As New ValorExifURational(CType(queried, System.UInt64))
                    ' Shown without rounding. Under the same culture rule as the other numbers,
                    ' 3/2 shows as "1.5".
                    Dim dn As Double = val.ToDouble
                    Return New ExifTag(41988, "Exif.Photo.DigitalZoomRatio", "Relación de zoom digital", dn.ToString)
                Else
                    Return ExifTag.Empty()
                End If
            Else
                Return ExifTag.Empty()
            End If
        End Get
    End Property
    ''' <summary>
    ''' Codes 0 to 3 are mapped. Example: a stored 3 gives "Noche".
    ''' </summary>
    Public ReadOnly Property SceneCaptureType As ExifTag
        Get
            Dim value As String = String.Empty
            Dim queried As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=41990}")
            If (Not queried Is Nothing) Then
                Dim sn As Nullable(Of System.UInt16) = DirectCast(queried, Nullable(Of System.UInt16))
                If (sn Is Nothing) Then
                    value = "Unknown"
                Else
                    Select Case sn
                        Case 0 : value = "Estándar"
                        Case 1 : value = "Paisaje"
                        Case 2 : value = "Retrato"
                        Case 3 : value = "Noche"
                        Case Else : value = "Desconocido"
                    End Select
                End If
                Return New ExifTag(41990, "Exif.Photo.SceneCaptureType", "Tipo de captura de escena", value)
            Else
                Return ExifTag.Empty
            End If
        End Get
    End Property
    ''' <summary>
    ''' Code 0 is not listed, so it falls into Case Else and shows "Desconocido". The mapped texts
    ''' are in English.
    ''' </summary>
    Public ReadOnly Property GainControl As ExifTag
        Get
            Dim value As String = String.Empty
            Dim queried As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=41991}")
            If (Not queried Is Nothing) Then
                Dim sn As Nullable(Of System.UInt16) = DirectCast(queried, Nullable(Of System.UInt16))
                If (sn Is Nothing) Then
                    value = "Unknown"
                Else
                    Select Case sn
                        Case 1 : value = "Low gain up"
                        Case 2 : value = "High gain up"
                        Case 3 : value = "Low gain down"
                        Case 4 : value = "High gain down"
                        Case Else : value = "Desconocido"
                    End Select
                End If
                Return New ExifTag(41991, "Exif.Photo.GainControl", "Tipo de captura de escena", value)
            Else
                Return ExifTag.Empty
            End If
        End Get
    End Property
    ''' <summary>
    ''' Codes 0 to 2 are mapped. Example: a stored 1 gives "Bajo".
    ''' </summary>
    Public ReadOnly Property Contrast As ExifTag
        Get
            Dim value As String = String.Empty
            Dim queried As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=41992}")
            If (Not queried Is Nothing) Then
                Dim sn As Nullable(Of System.UInt16) = DirectCast(queried, Nullable(Of System.UInt16))
                If (sn Is Nothing) Then
                    value = "Unknown"
                Else
                    Select Case sn
                        Case 0 : value = "Normal"
                        Case 1 : value = "Bajo"
                        Case 2 : value = "Alto"
                        Case Else : value = "Desconocido"
                    End Select
                End If
                Return New ExifTag(41992, "Exif.Photo.Contrast", "Contraste", value)
            Else
                Return ExifTag.Empty
            End If
        End Get
    End Property
    ''' <summary>
    ''' Uses the same codes and the same texts as Contrast. Only the tag number, key and label
    ''' differ.
    ''' </summary>
    Public ReadOnly Property Saturation As ExifTag
        Get
            Dim value As String = String.Empty
            Dim queried As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=41993}")
            If (Not queried Is Nothing) Then
                Dim sn As Nullable(Of System.UInt16) = DirectCast(queried, Nullable(Of System.UInt16))
                If (sn Is Nothing) Then
                    value = "Unknown"
                Else
                    Select Case sn
                        Case 0 : value = "Normal"
                        Case 1 : value = "Bajo"
                        Case 2 : value = "Alto"
                        Case Else : value = "Desconocido"
                    End Select
                End If
                Return New ExifTag(41993, "Exif.Photo.Saturation", "Saturación", value)
            Else
                Return ExifTag.Empty
            End If
        End Get
    End Property
    ''' <summary>
    ''' Uses the same 0 to 2 codes as Contrast, but with its own words. Example: a stored 2 gives
    ''' "Duro".
    ''' </summary>
    Public ReadOnly Property Sharpness As ExifTag
        Get
            Dim value As String = String.Empty
            Dim queried As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=41994}")
            If (Not queried Is Nothing) Then
                Dim sn As Nullable(Of System.UInt16) = DirectCast(queried, Nullable(Of System.UInt16))
                If (sn Is Nothing) Then
                    value = "Unknown"
                Else
                    Select Case sn
                        Case 0 : value = "Normal"
                        Case 1 : value = "Suave"
                        Case 2 : value = "Duro"
                        Case Else : value = "Desconocido"
                    End Select
                End If
                Return New ExifTag(41994, "Exif.Photo.Sharpness", "Nitidez", value)
            Else
                Return ExifTag.Empty
            End If
        End Get
    End Property
    ''' <summary>
    ''' Both code 0 and any code above 3 give "Desconocido". Example: a stored 1 gives "Macro".
    ''' </summary>
    Public ReadOnly Property SubjectDistanceRange As ExifTag
        Get
            Dim value As String = String.Empty
            Dim queried As Object = QueryMetadata("/app1/ifd/exif/subifd:{uint=41996}")
            If (Not queried Is Nothing) Then
                Dim sn As Nullable(Of System.UInt16) = DirectCast(queried, Nullable(Of System.UInt16))
                If (sn Is Nothing) Then
                    value = "Unknown"
                Else
                    Select Case sn
                        Case 0 : value = "Desconocido"
                        Case 1 : value = "Macro"
                        Case 2 : value = "Cerrar"
                        Case 3 : value = "Distante"
                        Case Else : value = "Desconocido"
                    End Select
                End If
                Return New ExifTag(41996, "Exif.Photo.SubjectDistanceRange", "Rango de distancia al objeto", value)
            Else
                Return ExifTag.Empty
            End If
        End Get
    End Property

#Region "IDisposable Support"
    ''' <summary>
    ''' Becomes True on the first Dispose and is never reset, so it also stops a second pass through
    ''' the cleanup.
    ''' </summary>
    Private _disposedValue As Boolean

    ''' <summary>
    ''' Lets callers check before reading a property, since every property throws once the metadata
    ''' reference is dropped.
    ''' </summary>
    Public ReadOnly Property IsDisposed As Boolean
        Get
            ' Also turns True when a subclass calls Dispose(False), even though the metadata
            ' reference is kept in that case.
            Return _disposedValue
        End Get
    End Property

    ''' <summary>
    ''' Sets the flag before releasing anything, so a second Dispose call does nothing. Disposing
    ''' only drops the reference to the metadata, and any property read afterwards throws
    ''' NullReferenceException. Check IsDisposed first.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not _disposedValue Then
            _disposedValue = True
            ' With disposing False the flag is set but _metadatos is kept. Within this class only
            ' Dispose() calls this method, and it passes True.
            If disposing Then
                ' For the Uri constructors the file was already read and closed at construction,
                ' so this step only drops the reference and lets the metadata be collected.
                If Not (_metadatos Is Nothing) Then _metadatos = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' There is no finalizer; all the cleanup happens in Dispose(True).
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Passing True takes the branch that clears _metadatos. After this call every tag property
        ' fails.
        Dispose(True)
        ' This class has no finalizer. The call keeps the usual pattern so that a derived class
        ' which adds a finalizer does not also have it run after Dispose.
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
