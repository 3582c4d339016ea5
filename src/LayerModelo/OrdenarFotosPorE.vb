Namespace LayerModelo
    ''' <summary>
    ''' Criterio de ordenación de las fotos (FabricaOrdenacionesColeccion.Ordenar).
    ''' </summary>
    Public Enum OrdenarFotosPorE
        ''' <summary>
        ''' None keeps the collection's own order. The rename dialog passes None, NombreCompleto or
        ''' ExifFechaTomaImagen to FabricaOrdenacionesColeccion.Ordenar.
        ''' </summary>
        None
        Extension
        FechaCreacion
        NombreCompleto
        NombreMasExtension
        SoloElNombre
        ExifDistanciaFocal
        ExifEquipoFabricante
        ExifEquipoFabricanteMasModelo
        ExifEquipoModelo
        ExifFechaTomaImagen
        ExifHeight
        ExifTiempoExposicion
        ExifValorAperturaDiafragmaFNumber
        ExifVelocidadISO
        ExifWidth
    End Enum
End Namespace
