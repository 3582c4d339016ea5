' Sorts a photo collection by one of several file or EXIF properties and returns the photos as a
' sequence in the requested direction. Ordenar is the only public entry point: it records the
' collection's path in shared state, then picks the matching private helper from an
' OrdenarFotosPorE value. Each helper turns the SortOrder into OrderBy or OrderByDescending on a
' single key, and a few add tie-breakers. The helpers only read the collection; the sort itself
' runs when the caller enumerates the result.
Imports System.Data.SqlClient

Namespace LayerModelo
    ''' <summary>
    ''' Holds only Shared members. The caller gets back a sorted sequence plus the path of the last
    ''' collection sorted.
    ''' </summary>
    Friend NotInheritable Class FabricaOrdenacionesColeccion
        ''' <summary>
        ''' The private constructor blocks instances, so callers always go through the Shared
        ''' members.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Shared across every caller and thread. Each call to Ordenar overwrites it, so it
        ''' reflects only the most recent call.
        ''' </summary>
        Private Shared _RutaDeLaColeccion As String

        ''' <summary>
        ''' Read-only view of the path saved by the last Ordenar call. It stays Nothing until
        ''' Ordenar has run once, and it may belong to a different collection if another sort ran
        ''' later.
        ''' </summary>
        Public Shared ReadOnly Property RutaDeLaColeccion() As String
            Get
                Return _RutaDeLaColeccion
            End Get
        End Property

        ''' <summary>
        ''' Maps the sort field to a helper and returns that helper's sequence unchanged. The
        ''' SortOrder comes from System.Data.SqlClient, and every helper treats Unspecified the same
        ''' as Ascending. The collection is passed ByRef but never reassigned here or in any helper,
        ''' so the caller's variable is left as it was.
        ''' </summary>
        Public Shared Function Ordenar(ByRef paramColeccionQueSeOrdena As ColecccionDeFotos,
                                       paramFormaOrdenarFotos As OrdenarFotosPorE,
                                       paramTipoOrdenacion As SortOrder) As IEnumerable(Of StringImagen)
            ' The path is stored before the sort is chosen. An invalid sort field still overwrites
            ' it before the exception in the Case Else branch is thrown.
            _RutaDeLaColeccion = paramColeccionQueSeOrdena.Ruta
            Dim coleccionDeFotosFicheros As IEnumerable(Of StringImagen) = Nothing

            Select Case paramFormaOrdenarFotos
                ' None keeps the collection's own enumeration order. The identity Select wraps the
                ' collection, so callers get a plain sequence rather than the collection object
                ' itself.
                Case OrdenarFotosPorE.None
                    coleccionDeFotosFicheros =
                        paramColeccionQueSeOrdena.Select(Function(registro As StringImagen) registro)
                Case OrdenarFotosPorE.Extension
                    coleccionDeFotosFicheros = OrdenarByExtension(paramColeccionQueSeOrdena, paramTipoOrdenacion)
                Case OrdenarFotosPorE.FechaCreacion
                    coleccionDeFotosFicheros = OrdenarByFechaCreacionImagen(paramColeccionQueSeOrdena, paramTipoOrdenacion)
                Case OrdenarFotosPorE.NombreCompleto
                    coleccionDeFotosFicheros = OrdenarByNombreCompleto(paramColeccionQueSeOrdena, paramTipoOrdenacion)
                Case OrdenarFotosPorE.NombreMasExtension
                    coleccionDeFotosFicheros = OrdenarByNombreMasExtension(paramColeccionQueSeOrdena, paramTipoOrdenacion)
                Case OrdenarFotosPorE.SoloElNombre
                    coleccionDeFotosFicheros = OrdenarBySoloElNombre(paramColeccionQueSeOrdena, paramTipoOrdenacion)

                ' The EXIF cases below are listed in a different order than the helpers are
                ' defined further down. Each case still calls the helper named after its field.
                Case OrdenarFotosPorE.ExifDistanciaFocal
                    coleccionDeFotosFicheros = OrdenarByExifDistanciaFocal(paramColeccionQueSeOrdena, paramTipoOrdenacion)
                Case OrdenarFotosPorE.ExifEquipoFabricante
                    coleccionDeFotosFicheros = OrdenarByExifEquipoFabricante(paramColeccionQueSeOrdena, paramTipoOrdenacion)
                Case OrdenarFotosPorE.ExifEquipoFabricanteMasModelo
                    coleccionDeFotosFicheros = OrdenarByExifEquipoFabricanteMasModelo(paramColeccionQueSeOrdena, paramTipoOrdenacion)
                Case OrdenarFotosPorE.ExifEquipoModelo
                    coleccionDeFotosFicheros = OrdenarByExifEquipoModelo(paramColeccionQueSeOrdena, paramTipoOrdenacion)
                Case OrdenarFotosPorE.ExifFechaTomaImagen
                    coleccionDeFotosFicheros = OrdenarByExifFechaDeToma(paramColeccionQueSeOrdena, paramTipoOrdenacion)
                Case OrdenarFotosPorE.ExifHeight
                    coleccionDeFotosFicheros = OrdenarByExifHeight(paramColeccionQueSeOrdena, paramTipoOrdenacion)
                Case OrdenarFotosPorE.ExifTiempoExposicion
                    coleccionDeFotosFicheros = OrdenarByExifTiempoExposicion(paramColeccionQueSeOrdena, paramTipoOrdenacion)
                Case OrdenarFotosPorE.ExifValorAperturaDiafragmaFNumber
                    coleccionDeFotosFicheros = OrdenarByExifValorAperturaDiafragmaFNumber(paramColeccionQueSeOrdena, paramTipoOrdenacion)
                Case OrdenarFotosPorE.ExifVelocidadISO
                    coleccionDeFotosFicheros = OrdenarByExifVelocidadISO(paramColeccionQueSeOrdena, paramTipoOrdenacion)
                Case OrdenarFotosPorE.ExifWidth
                    coleccionDeFotosFicheros = OrdenarByExifWidth(paramColeccionQueSeOrdena, paramTipoOrdenacion)
                ' A value not listed above, such as an integer cast to the enum, fails loudly here
                ' instead of returning Nothing.
                Case Else
                    Throw New Util.Enumeraciones.EnumeracionElseException(paramFormaOrdenarFotos)
            End Select

            ' The result is a deferred LINQ query, not a copy. If the collection changes before
            ' the caller enumerates it, the changes show up in the output, and each new
            ' enumeration sorts again.
            Return coleccionDeFotosFicheros
        End Function

        ''' <summary>
        ''' Sorts by the Extension property alone, with no tie-breaker. OrderBy is a stable sort, so
        ''' photos with equal extensions keep their original relative order.
        ''' </summary>
        Private Shared Function OrdenarByExtension(ByRef paramColeccionQueSeOrdena _
                                                       As ColecccionDeFotos,
                                                   paramTipoOrdenacion As SortOrder _
                                                       ) As IEnumerable(Of StringImagen)
            Dim coleccionDeFotosFicheros As IEnumerable(Of StringImagen) = Nothing

            ' The three named SortOrder values are handled. Any other value falls through both
            ' cases, and the function returns Nothing.
            Select Case paramTipoOrdenacion
                Case SortOrder.Unspecified, SortOrder.Ascending
                    ' Example: extensions jpg, png, jpg in that order come out ascending as jpg,
                    ' jpg, png, with the two jpg photos in their original order.
                    coleccionDeFotosFicheros =
                        paramColeccionQueSeOrdena.OrderBy(Function(registro As StringImagen) registro.Extension).Select(
                            Function(registro As StringImagen) registro)
                ' The descending branch reverses only the key comparison. Ties still keep their
                ' original order, so a descending result is not simply the ascending one read
                ' backwards.
                Case SortOrder.Descending
                    coleccionDeFotosFicheros =
                        paramColeccionQueSeOrdena.OrderByDescending(Function(registro As StringImagen) registro.Extension).
                            Select(Function(registro As StringImagen) registro)
            End Select

            Return coleccionDeFotosFicheros
        End Function

        ''' <summary>
        ''' Orders by FechaCreacionImagen using the default comparer of that property's type. Photos
        ''' with equal values keep their original order.
        ''' </summary>
        Private Shared Function OrdenarByFechaCreacionImagen(ByRef paramColeccionQueSeOrdena _
                                                                 As ColecccionDeFotos,
                                                             paramTipoOrdenacion As SortOrder) _
            As IEnumerable(Of StringImagen)
            Dim coleccionDeFotosFicheros As IEnumerable(Of StringImagen) = Nothing

            ' If the key type can hold Nothing, the default comparer puts Nothing keys first when
            ' ascending and last when descending.
            Select Case paramTipoOrdenacion
                Case SortOrder.Unspecified, SortOrder.Ascending
                    coleccionDeFotosFicheros =
                        paramColeccionQueSeOrdena.OrderBy(Function(registro As StringImagen) registro.FechaCreacionImagen).
                            Select(Function(registro As StringImagen) registro)
                Case SortOrder.Descending
                    coleccionDeFotosFicheros =
                        paramColeccionQueSeOrdena.OrderByDescending(
                            Function(registro As StringImagen) registro.FechaCreacionImagen).
                            Select(Function(registro As StringImagen) registro)
            End Select

            Return coleccionDeFotosFicheros
        End Function

        ''' <summary>
        ''' Nombre y extensión
        ''' </summary>        
        Private Shared Function OrdenarByNombreCompleto(ByRef paramColeccionQueSeOrdena As ColecccionDeFotos,
                                                        paramTipoOrdenacion As _
                                                            SortOrder) As IEnumerable(Of StringImagen)
            ' Keys on NombreFicheroString, which is a different property from the
            ' NombreConExtension used by OrdenarByNombreMasExtension. The two sorts can therefore
            ' give different orders.
            Dim coleccionDeFotosFicheros As IEnumerable(Of StringImagen) = Nothing

            ' Comparison uses the default comparer for the key's type. For strings this is
            ' culture-sensitive, not ordinal.
            Select Case paramTipoOrdenacion
                Case SortOrder.Unspecified, SortOrder.Ascending
                    coleccionDeFotosFicheros =
                        paramColeccionQueSeOrdena.OrderBy(Function(registro As StringImagen) registro.NombreFicheroString).
                            Select(Function(registro As StringImagen) registro)
                Case SortOrder.Descending
                    coleccionDeFotosFicheros =
                        paramColeccionQueSeOrdena.OrderByDescending(
                            Function(registro As StringImagen) registro.NombreFicheroString).Select _
                            (Function(registro As StringImagen) registro)
            End Select

            Return coleccionDeFotosFicheros
        End Function

        ''' <summary>
        ''' NombreConExtension
        ''' </summary>        
        Private Shared Function OrdenarByNombreMasExtension(ByRef paramColeccionQueSeOrdena As ColecccionDeFotos,
                                                            paramTipoOrdenacion As SortOrder) _
            As IEnumerable(Of StringImagen)
            ' Sorts on NombreConExtension. The EXIF manufacturer helpers below also use this key
            ' as their final tie-breaker.
            Dim coleccionDeFotosFicheros As IEnumerable(Of StringImagen) = Nothing

            Select Case paramTipoOrdenacion
                Case SortOrder.Unspecified, SortOrder.Ascending
                    coleccionDeFotosFicheros =
                        paramColeccionQueSeOrdena.OrderBy(
                            Function(registro As StringImagen) registro.NombreConExtension).Select(
                                Function(registro As StringImagen) registro)
                Case SortOrder.Descending
                    coleccionDeFotosFicheros =
                        paramColeccionQueSeOrdena.OrderByDescending(
                            Function(registro As StringImagen) registro.NombreConExtension) _
                            .Select(Function(registro As StringImagen) registro)
            End Select

            Return coleccionDeFotosFicheros
        End Function

        ''' <summary>
        ''' NombreSinExtension
        ''' </summary>        
        Private Shared Function OrdenarBySoloElNombre(ByRef paramColeccionQueSeOrdena As ColecccionDeFotos,
                                                      paramTipoOrdenacion As SortOrder) _
            As IEnumerable(Of StringImagen)
            ' Sorts on NombreSinExtension only. Two files whose names differ only by extension
            ' therefore tie and keep their original order.
            Dim coleccionDeFotosFicheros As IEnumerable(Of StringImagen) = Nothing

            Select Case paramTipoOrdenacion
                Case SortOrder.Unspecified, SortOrder.Ascending
                    coleccionDeFotosFicheros =
                        paramColeccionQueSeOrdena.OrderBy(Function(registro As StringImagen) registro.NombreSinExtension).
                            Select(Function(registro As StringImagen) registro)
                Case SortOrder.Descending
                    coleccionDeFotosFicheros =
                        paramColeccionQueSeOrdena.OrderByDescending(Function(registro As StringImagen) registro.NombreSinExtension) _
                            .Select(Function(registro As StringImagen) registro)
            End Select

            Return coleccionDeFotosFicheros
        End Function

        ' '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' propiedades exif
        ' '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''


        Private Shared Function OrdenarByExifEquipoFabricante(ByRef paramColeccionQueSeOrdena As ColecccionDeFotos,
                                                              paramTipoOrdenacion As _
                                                                  SortOrder) As IEnumerable(Of StringImagen)
            ' Sorts by manufacturer, and within one manufacturer by NombreConExtension. The
            ' secondary key gives photos from the same camera maker a fixed order even if the
            ' collection's own order changes.
            Dim coleccionDeFotosFicheros As IEnumerable(Of StringImagen) = Nothing

            Select Case paramTipoOrdenacion
                Case SortOrder.Unspecified, SortOrder.Ascending
                    coleccionDeFotosFicheros =
                        paramColeccionQueSeOrdena _
                            .OrderBy(Function(registro As StringImagen) registro.ExifEquipoFabricante) _
                            .ThenBy(Function(registro As StringImagen) registro.NombreConExtension) _
                            .Select(Function(registro As StringImagen) registro)
                ' Only the manufacturer is reversed. The tie-breaker stays ascending:
                ' manufacturers B a.jpg, A c.jpg, B b.jpg sort to B a.jpg, B b.jpg, A c.jpg.
                Case SortOrder.Descending
                    coleccionDeFotosFicheros =
                        paramColeccionQueSeOrdena _
                            .OrderByDescending(Function(registro As StringImagen) registro.ExifEquipoFabricante) _
                            .ThenBy(Function(registro As StringImagen) registro.NombreConExtension) _
                            .Select(Function(registro As StringImagen) registro)
            End Select

            Return coleccionDeFotosFicheros
        End Function

        ''' <summary>
        ''' Sorts by three keys in order: manufacturer, then model within that manufacturer, then
        ''' NombreConExtension within the same make and model.
        ''' </summary>
        Private Shared Function OrdenarByExifEquipoFabricanteMasModelo(ByRef paramColeccionQueSeOrdena As _
            ColecccionDeFotos, paramTipoOrdenacion As SortOrder) As IEnumerable(Of StringImagen)
            Dim coleccionDeFotosFicheros As IEnumerable(Of StringImagen) = Nothing

            Select Case paramTipoOrdenacion
                Case SortOrder.Unspecified, SortOrder.Ascending
                    ' Example ascending: (Y, M2, a.jpg), (X, M1, b.jpg), (Y, M1, c.jpg) sort to X
                    ' M1 b.jpg, Y M1 c.jpg, Y M2 a.jpg.
                    coleccionDeFotosFicheros =
                        paramColeccionQueSeOrdena _
                            .OrderBy(Function(registro As StringImagen) registro.ExifEquipoFabricante) _
                            .ThenBy(Function(registro As StringImagen) registro.ExifEquipoModelo) _
                            .ThenBy(Function(registro As StringImagen) registro.NombreConExtension) _
                            .Select(Function(registro As StringImagen) registro)
                ' Descending reverses both manufacturer and model, but the file-name tie-breaker
                ' stays ascending. The previous example becomes Y M2 a.jpg, Y M1 c.jpg, X M1
                ' b.jpg.
                Case SortOrder.Descending
                    coleccionDeFotosFicheros =
                        paramColeccionQueSeOrdena _
                            .OrderByDescending(Function(registro As StringImagen) registro.ExifEquipoFabricante) _
                            .ThenByDescending(Function(registro As StringImagen) registro.ExifEquipoModelo) _
                            .ThenBy(Function(registro As StringImagen) registro.NombreConExtension) _
                            .Select(Function(registro As StringImagen) registro)
            End Select

            Return coleccionDeFotosFicheros
        End Function

        ''' <summary>
        ''' Sorts on model alone, with no manufacturer or file-name tie-breaker. Equal models from
        ''' different manufacturers stay in collection order and may be interleaved.
        ''' </summary>
        Private Shared Function OrdenarByExifEquipoModelo(ByRef paramColeccionQueSeOrdena As ColecccionDeFotos,
                                                          paramTipoOrdenacion As _
                                                              SortOrder) As IEnumerable(Of StringImagen)
            Dim coleccionDeFotosFicheros As IEnumerable(Of StringImagen) = Nothing

            Select Case paramTipoOrdenacion
                Case SortOrder.Unspecified, SortOrder.Ascending
                    coleccionDeFotosFicheros =
                        paramColeccionQueSeOrdena _
                            .OrderBy(Function(registro As StringImagen) registro.ExifEquipoModelo) _
                            .Select(Function(registro As StringImagen) registro)
                Case SortOrder.Descending
                    coleccionDeFotosFicheros =
                        paramColeccionQueSeOrdena _
                            .OrderByDescending(Function(registro As StringImagen) registro.ExifEquipoModelo) _
                            .Select(Function(registro As StringImagen) registro)
            End Select

            Return coleccionDeFotosFicheros
        End Function


        ''' <summary>
        ''' Orders by ExifFechaTomaImagen, which is a separate property from FechaCreacionImagen
        ''' used by the file-date sort. The two sorts can disagree for the same photos.
        ''' </summary>
        Private Shared Function OrdenarByExifFechaDeToma(ByRef paramColeccionQueSeOrdena As ColecccionDeFotos,
                                                         paramTipoOrdenacion As _
                                                             SortOrder) As IEnumerable(Of StringImagen)
            Dim coleccionDeFotosFicheros As IEnumerable(Of StringImagen) = Nothing

            Select Case paramTipoOrdenacion
                Case SortOrder.Unspecified, SortOrder.Ascending
                    coleccionDeFotosFicheros =
                        paramColeccionQueSeOrdena.OrderBy(
                            Function(registro As StringImagen) registro.ExifFechaTomaImagen).Select(
                                Function(registro As StringImagen) registro)
                Case SortOrder.Descending
                    coleccionDeFotosFicheros =
                        paramColeccionQueSeOrdena.OrderByDescending(
                            Function(registro As StringImagen) registro.ExifFechaTomaImagen).Select _
                            (Function(registro As StringImagen) registro)
            End Select

            Return coleccionDeFotosFicheros
        End Function


        ''' <summary>
        ''' Single-key sort on ExifDistanciaFocal using its type's default comparer. Photos with
        ''' equal focal length keep their collection order.
        ''' </summary>
        Private Shared Function OrdenarByExifDistanciaFocal(ByRef paramColeccionQueSeOrdena As ColecccionDeFotos,
                                                            paramTipoOrdenacion As _
                                                                SortOrder) As IEnumerable(Of StringImagen)
            Dim coleccionDeFotosFicheros As IEnumerable(Of StringImagen) = Nothing

            Select Case paramTipoOrdenacion
                Case SortOrder.Unspecified, SortOrder.Ascending
                    coleccionDeFotosFicheros =
                        paramColeccionQueSeOrdena.OrderBy(
                            Function(registro As StringImagen) registro.ExifDistanciaFocal).Select _
                            (Function(registro As StringImagen) registro)
                Case SortOrder.Descending
                    coleccionDeFotosFicheros =
                        paramColeccionQueSeOrdena.OrderByDescending(
                            Function(registro As StringImagen) registro.ExifDistanciaFocal).Select _
                            (Function(registro As StringImagen) registro)
            End Select

            Return coleccionDeFotosFicheros
        End Function

        ''' <summary>
        ''' Orders by ExifHeight alone. It is independent of ExifWidth, so photos of the same height
        ''' keep their original order whatever their width.
        ''' </summary>
        Private Shared Function OrdenarByExifHeight(ByRef paramColeccionQueSeOrdena As ColecccionDeFotos,
                                                    paramTipoOrdenacion As SortOrder) _
            As IEnumerable(Of StringImagen)
            Dim coleccionDeFotosFicheros As IEnumerable(Of StringImagen) = Nothing

            Select Case paramTipoOrdenacion
                Case SortOrder.Unspecified, SortOrder.Ascending
                    coleccionDeFotosFicheros =
                        paramColeccionQueSeOrdena.OrderBy(Function(registro As StringImagen) registro.ExifHeight).Select _
                            (Function(registro As StringImagen) registro)
                Case SortOrder.Descending
                    coleccionDeFotosFicheros =
                        paramColeccionQueSeOrdena.OrderByDescending(Function(registro As StringImagen) registro.ExifHeight) _
                            .Select(Function(registro As StringImagen) registro)
            End Select

            Return coleccionDeFotosFicheros
        End Function


        ''' <summary>
        ''' Single-key sort on ExifTiempoExposicion. The result follows the default comparer of that
        ''' property's type, so its meaning as a number or as text depends on how the property is
        ''' declared.
        ''' </summary>
        Private Shared Function OrdenarByExifTiempoExposicion(ByRef paramColeccionQueSeOrdena As ColecccionDeFotos,
                                                              paramTipoOrdenacion As _
                                                                  SortOrder) As IEnumerable(Of StringImagen)
            Dim coleccionDeFotosFicheros As IEnumerable(Of StringImagen) = Nothing

            Select Case paramTipoOrdenacion
                Case SortOrder.Unspecified, SortOrder.Ascending
                    coleccionDeFotosFicheros =
                        paramColeccionQueSeOrdena.OrderBy(
                            Function(registro As StringImagen) registro.ExifTiempoExposicion).Select _
                            (Function(registro As StringImagen) registro)
                Case SortOrder.Descending
                    coleccionDeFotosFicheros =
                        paramColeccionQueSeOrdena.OrderByDescending(
                            Function(registro As StringImagen) registro.ExifTiempoExposicion).Select _
                            (Function(registro As StringImagen) registro)
            End Select

            Return coleccionDeFotosFicheros
        End Function


        ''' <summary>
        ''' Single-key sort on ExifValorAperturaDiafragmaFNumber. Ascending puts the smallest value
        ''' of this property first, and ties keep collection order.
        ''' </summary>
        Private Shared Function OrdenarByExifValorAperturaDiafragmaFNumber(ByRef paramColeccionQueSeOrdena _
                                                                               As ColecccionDeFotos,
                                                                           paramTipoOrdenacion As _
                                                                               SortOrder) As _
            IEnumerable(Of StringImagen)
            Dim coleccionDeFotosFicheros As IEnumerable(Of StringImagen) = Nothing

            Select Case paramTipoOrdenacion
                Case SortOrder.Unspecified, SortOrder.Ascending
                    coleccionDeFotosFicheros =
                        paramColeccionQueSeOrdena.OrderBy(
                            Function(registro As StringImagen) registro.ExifValorAperturaDiafragmaFNumber).Select _
                            (Function(registro As StringImagen) registro)
                Case SortOrder.Descending
                    coleccionDeFotosFicheros =
                        paramColeccionQueSeOrdena.OrderByDescending(
                            Function(registro As StringImagen) registro.ExifValorAperturaDiafragmaFNumber).Select _
                            (Function(registro As StringImagen) registro)
            End Select

            Return coleccionDeFotosFicheros
        End Function

        ''' <summary>
        ''' Single-key sort on ExifVelocidadISO with the same stable tie handling as the other
        ''' single-key helpers.
        ''' </summary>
        Private Shared Function OrdenarByExifVelocidadISO(ByRef paramColeccionQueSeOrdena As ColecccionDeFotos,
                                                          paramTipoOrdenacion As _
                                                              SortOrder) As IEnumerable(Of StringImagen)
            Dim coleccionDeFotosFicheros As IEnumerable(Of StringImagen) = Nothing

            Select Case paramTipoOrdenacion
                Case SortOrder.Unspecified, SortOrder.Ascending
                    coleccionDeFotosFicheros =
                        paramColeccionQueSeOrdena.OrderBy(
                            Function(registro As StringImagen) registro.ExifVelocidadISO).Select _
                            (Function(registro As StringImagen) registro)
                Case SortOrder.Descending
                    coleccionDeFotosFicheros =
                        paramColeccionQueSeOrdena.OrderByDescending(
                            Function(registro As StringImagen) registro.ExifVelocidadISO).Select _
                            (Function(registro As StringImagen) registro)
            End Select

            Return coleccionDeFotosFicheros
        End Function


        ''' <summary>
        ''' Orders by ExifWidth alone, the counterpart of OrdenarByExifHeight. No height or name
        ''' tie-breaker is applied.
        ''' </summary>
        Private Shared Function OrdenarByExifWidth(ByRef paramColeccionQueSeOrdena As ColecccionDeFotos,
                                                   paramTipoOrdenacion As SortOrder) _
            As IEnumerable(Of StringImagen)
            Dim coleccionDeFotosFicheros As IEnumerable(Of StringImagen) = Nothing

            ' As in every helper, a SortOrder outside Unspecified, Ascending and Descending
            ' matches no case, and the method returns Nothing to Ordenar.
            Select Case paramTipoOrdenacion
                Case SortOrder.Unspecified, SortOrder.Ascending
                    coleccionDeFotosFicheros =
                        paramColeccionQueSeOrdena.OrderBy(Function(registro As StringImagen) registro.ExifWidth).Select _
                            (Function(registro As StringImagen) registro)
                Case SortOrder.Descending
                    coleccionDeFotosFicheros =
                        paramColeccionQueSeOrdena.OrderByDescending(Function(registro As StringImagen) registro.ExifWidth) _
                            .Select(Function(registro As StringImagen) registro)
            End Select

            Return coleccionDeFotosFicheros
        End Function

    End Class
End Namespace
