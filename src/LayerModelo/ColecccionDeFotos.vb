' Loads the image files of one folder into an observable collection of StringImagen items that a
' view can bind to. It also answers and resets the items' selection and pending-rename state.
' Setting Ruta normalizes the folder so it ends in one separator and, if the folder changed, runs
' Update. Update clears the collection, checks each file with a MIME helper and a path-conversion
' rule, and adds an item with EXIF data and a thumbnail. Each step is logged to a file inside that
' same folder. The constructor that takes an existing sequence sets the folder without scanning
' it.
Imports System.Collections.ObjectModel
Imports System.IO

Namespace LayerModelo
Public Class ColecccionDeFotos
    Inherits ObservableCollection(Of StringImagen)
    ''' <summary>
    ''' Normalized folder path ending in a separator, or empty while no folder has been set.
    ''' </summary>
    Private campoDirectorioPadre As String = String.Empty
    Public ReadOnly Property ListaItemsCollections As ObservableCollection(Of StringImagen)
        Get
            Return Me
        End Get
    End Property

    Public Sub New()
    End Sub
    ''' <summary>
    ''' Goes through the Ruta setter, so the folder is scanned at once. An empty string equals the
    ''' initial empty field and triggers no scan, while Nothing reaches EndsWith in the normalizer
    ''' and fails.
    ''' </summary>
    Public Sub New(ByVal paramDirectorioPadre As String)
        Me.Ruta = paramDirectorioPadre
    End Sub
    ''' <summary>
    ''' Copies the given items and stores the normalized folder straight into the field, bypassing
    ''' the setter, so no scan or log happens here.
    ''' </summary>
    Public Sub New(ByVal paramCollection As IEnumerable(Of StringImagen), ByVal paramDirectorioPadre As String)
        MyBase.New(paramCollection)
        Me.campoDirectorioPadre = ControlDirectorySeparatorChar(paramDirectorioPadre)
    End Sub
    ''' <summary>
    ''' Makes a path end in one platform separator: a trailing alternate separator is dropped, then
    ''' the main one is appended if absent. On Windows "C:/Fotos/" becomes "C:/Fotos" and then
    ''' "C:/Fotos\", and "C:\Fotos" becomes "C:\Fotos\". Only the last character is examined.
    ''' </summary>
    Private Function ControlDirectorySeparatorChar(ByVal paramDirectorio As String) As String

        If paramDirectorio.EndsWith(Path.AltDirectorySeparatorChar) Then
            paramDirectorio = paramDirectorio.Remove(paramDirectorio.Length - 1, 1)
        End If
        If Not paramDirectorio.EndsWith(Path.DirectorySeparatorChar) Then
            paramDirectorio = paramDirectorio & Path.DirectorySeparatorChar
        End If

        Return paramDirectorio
    End Function

    Public Property Ruta As String
        Set(ByVal paramDirectorio As String)
            ' The raw incoming text is compared with the stored normalized value, so setting
            ' "C:\Fotos" while "C:\Fotos\" is stored passes this test, normalizes to the same
            ' string and rescans.
            If String.Equals(campoDirectorioPadre, paramDirectorio) = False Then
                paramDirectorio = Me.ControlDirectorySeparatorChar(paramDirectorio)
                campoDirectorioPadre = paramDirectorio
                Me.Update(campoDirectorioPadre)
            End If
        End Set
        Get
            Return campoDirectorioPadre
        End Get
    End Property

    Friend Overloads Sub Update()
        Me.Update(Me.Ruta)
    End Sub

    ''' <summary>
    ''' Rebuilds the collection from the top-level files of one folder, in the order EnumerateFiles
    ''' yields them. A file is added only if the MIME helper reports an image and the conversion
    ''' rule reports neither error nor warning. A failed thumbnail is logged, but the item is still
    ''' added with whatever GetImagenMiniatura returns. Each Add raises its own CollectionChanged,
    ''' so a bound view fills item by item.
    ''' </summary>
    Private Overloads Sub Update(ByVal paramSourceDirectory As String)
        Dim infoLogfile As New IO.FileInfo(IO.Path.Combine(paramSourceDirectory, "ProcesoUpdatePath.Log"))
        Using Log As New Util.Log.LogSencillo2016(infoLogfile)
            Log.WriteEntry(Diagnostics.EventLogEntryType.Information, $"Carga de las imágenes del directorio [{paramSourceDirectory}]")
            Log.WriteEntry(Diagnostics.EventLogEntryType.Information, $"En una Colección de imágenes en memoria, para mostrar en una vista")
            ' Borrado previo de los elementos que hubiera en la colección
            If (Me.Count > 0) Then
                Log.WriteEntry(Diagnostics.EventLogEntryType.Information, $" - [Paso previo] Borrado de [{Me.Count}] registros existentes en la colección")
                ' Clear raises a Reset CollectionChanged event, so bound views drop the old items.
                Me.Clear()
            End If

            ' [Inicio] Obtener como cadena de texto
            Log.WriteEntry(Diagnostics.EventLogEntryType.Information, $"[Inicio] Carga como cadenas de texto los ficheros del directorio")
            Dim filesInDirectory As IEnumerable(Of String)
            ' EnumerateFiles is lazy, so each Count call and the loop below walk the directory
            ' again; the counts logged before and after the loop reflect the folder at those
            ' moments.
            filesInDirectory = Directory.EnumerateFiles(paramSourceDirectory)
            Log.WriteEntry(Diagnostics.EventLogEntryType.Information, $"Hay [{filesInDirectory.Count}] Ficheros en el directorio ")

            ' De la lista de ficheros obtener exclusivamente las imágenes
            Log.WriteEntry(Diagnostics.EventLogEntryType.Information, $"Buscar y cargar solamente los ficheros imagen")
            Using calculadorDeMiniaturas As New ImagenCalculaMiniatura
                Using mimeType As New Util.Net.MimeTypeImage
                    Log.WriteEntry(Diagnostics.EventLogEntryType.Information, $"Exploración del directorio [{paramSourceDirectory}]")
                    'Detalle 
                    Log.WriteEntrySeparador
                    For Each itemFichero As String In filesInDirectory
                        ' Control de is Image
                        mimeType.Execute(itemFichero)
                        Log.WriteEntry(mimeType.EventLogEntryType, mimeType.ErrorDescripcionCortaToInfomes)
                        If mimeType.IsImagen Then
                            Using convertHelper As New Util.Rules.StringToFileInfoConvertRules
                                convertHelper.Execute(itemFichero)
                                ' A file that yields even a warning when turned into a FileInfo is
                                ' logged and skipped, so it never reaches the collection.
                                If convertHelper.HasErrors OrElse convertHelper.HasWarning Then
                                    Log.WriteEntry(convertHelper.EventLogEntryType, convertHelper.ErrorDescripcionCortaToInfomes)
                                    Continue For
                                    End If
                                ' ActualizaMetadatos returns the item to keep and replaces this
                                ' reference, so the returned object is the one that gets the
                                ' thumbnail and is added.
                                Dim datosImagen As StringImagen = StringImagen.Create(itemFichero)
                                ' Actualizar MetaDatos en objeto StringBitmap
                                '[p.e. Generar el exifDateTimeOriginal] Control atributos EXIF, Obtener los metadatos de la fotografía
                                datosImagen = ActualizaMetadatos.Execute(datosImagen)
                                ' Generar la imagen miniatura
                                calculadorDeMiniaturas.Execute(convertHelper.NombreFicheroFileInfo)
                                If calculadorDeMiniaturas.HasErrors Then
                                    Log.WriteEntry(calculadorDeMiniaturas.EventLogEntryType, calculadorDeMiniaturas.ErrorDescripcionCortaToInfomes)
                                End If
                                datosImagen.ImagenMiniatura = calculadorDeMiniaturas.GetImagenMiniatura
                                Me.Add(datosImagen)
                            End Using
                        End If
                    Next
                End Using
            End Using

            ' Listar las imágenes
            Log.WriteEntrySeparador
            Log.WriteEntry(Diagnostics.EventLogEntryType.Information, $"Hay [{filesInDirectory.Count}] Ficheros en el directorio ")
            Log.WriteEntry(Diagnostics.EventLogEntryType.Information, $"He encontrado [{Me.Count}] imágenes ")

            Log.WriteEntry(Diagnostics.EventLogEntryType.Information, $"Listado de las imágenes cargadas ")
            Log.WriteEntrySeparador
            ' The collection was cleared first, so this lists exactly the images loaded by this
            ' scan.
            For Each itemImage As StringImagen In Me
                Log.WriteEntry(Diagnostics.EventLogEntryType.Information, $" {itemImage.NombreConExtension}")
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Walks the whole collection on every read and counts the items whose IsSelected is True;
    ''' gives zero for an empty collection.
    ''' </summary>
    Public ReadOnly Property NumeroDeItemsSeleccionados As Integer
        Get
            Try
                Return Me.Where(
                                Function(item) As Boolean
                                    Return item.IsSelected
                                End Function
                            ).Select(
                                Function(item) As StringImagen
                                    Return item
                                End Function
                            ).Count
            Catch ex As Exception
                Throw
            End Try

        End Get
    End Property


    ''' <summary>
    ''' Returns a deferred query rather than a snapshot, so it reflects the selection at the time it
    ''' is enumerated. Adding or removing items while it is being enumerated makes the enumerator
    ''' throw.
    ''' </summary>
    Public ReadOnly Property ItemsIsSeleccionados As IEnumerable(Of StringImagen)
        Get
            Try
                Return Me.Where(
                                Function(registro) As Boolean
                                    Return registro.IsSelected
                                End Function
                            ).Select(
                                Function(registro) As StringImagen
                                    Return registro
                                End Function
                            )
            Catch ex As Exception
                Throw
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Setting the flag does not change which items the collection holds, so the loop over the
    ''' filtered query can keep going; each change raises PropertyChanged on that item.
    ''' </summary>
    Public Sub ResetIsSelected()
        For Each item As StringImagen In Me.Where(
                        Function(registro) As Boolean
                            Return registro.IsSelected
                        End Function
                    ).Select(
                        Function(registro) As StringImagen
                            Return registro
                        End Function
                    )
            item.IsSelected = False
        Next
    End Sub
    ''' <summary>
    ''' Patch temporal debido a la asignación en paralelo a la colección de StringImagen del campo NombreConExtensionNuevo
    ''' </summary>
    Public Sub ResetINombreConExtensionNuevo()
        ' Picks each item whose pending name differs from the StringImagen.NULL marker, Nothing
        ' included, then clears its selection and restores the marker.
        For Each item As StringImagen In Me.Where(
                        Function(registro) As Boolean
                            Return String.Equals(registro.NombreConExtensionNuevo, StringImagen.NULL) = False
                        End Function
                    ).Select(
                        Function(registro) As StringImagen
                            Return registro
                        End Function
                    )
            item.IsSelected = False
            item.NombreConExtensionNuevo = StringImagen.NULL
        Next
    End Sub

End Class
End Namespace
