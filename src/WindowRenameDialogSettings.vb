''' <summary>
''' Holds the rename dialog's user-scoped settings: texts for the top combo boxes, sequence number
''' and date format options on the right, and sort, copy and filter choices on the left. Each
''' property wraps the inherited string-keyed indexer, converting with CStr or CBool on the way out
''' and storing the value as given on the way in. The DefaultSettingValue attributes give the text
''' used before the user stores a value, with Boolean defaults written as "True" or "False". No
''' accessor here saves anything; each only reads or writes the value held under its key.
''' </summary>
Public Class WindowRenameDialogSettings
    Inherits MyUserSettings
    <Configuration.UserScopedSetting()>
    <Configuration.SettingsDescription("Parte superior, combo izquierda")>
    <Configuration.DefaultSettingValue("Texto del usuario")>
    Public Property ComboBoxParteIzquierda() As String
        Get
            ' The key is the property's own name, and the getter and setter must use the same
            ' text; a typo in either would read or write a different key.
            Return CStr(Me("ComboBoxParteIzquierda"))
        End Get
        Set(ByVal Value As String)
            ' No trimming or validation is done, so an empty string or Nothing is stored exactly
            ' as passed.
            Me("ComboBoxParteIzquierda") = Value
        End Set
    End Property

    <Configuration.UserScopedSetting()>
    <Configuration.SettingsDescription("Parte superior, combo centro")>
    <Configuration.DefaultSettingValue("Texto del usuario")>
    Public Property ComboBoxParteCentro() As String
        Get
            ' CStr of a stored Nothing returns Nothing, not an empty string, so callers binding
            ' this to a combo should expect that case.
            Return CStr(Me("ComboBoxParteCentro"))
        End Get
        Set(ByVal Value As String)
            Me("ComboBoxParteCentro") = Value
        End Set
    End Property

    <Configuration.UserScopedSetting()>
    <Configuration.SettingsDescription("Parte superior, combo derecha")>
    <Configuration.DefaultSettingValue("Texto del usuario")>
    Public Property ComboBoxParteDerecha() As String
        Get
            Return CStr(Me("ComboBoxParteDerecha"))
        End Get
        Set(ByVal Value As String)
            Me("ComboBoxParteDerecha") = Value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the three top combos, which all start as "Texto del usuario", this setting starts as
    ''' "Sin cambios".
    ''' </summary>
    <Configuration.UserScopedSetting()>
    <Configuration.SettingsDescription("Parte superior, combo derecha")>
    <Configuration.DefaultSettingValue("Sin cambios")>
    Public Property ComboBoxTratamientoExtension() As String
        Get
            Return CStr(Me("ComboBoxTratamientoExtension"))
        End Get
        Set(ByVal Value As String)
            Me("ComboBoxTratamientoExtension") = Value
        End Set
    End Property

    <Configuration.UserScopedSetting()>
    <Configuration.SettingsDescription("Parte Derecha, Ajustes de formato, valor del numero de secuencia")>
    <Configuration.DefaultSettingValue("001")>
    Public Property TextBoxNumeroDeSecuencia() As String
        Get
            ' Kept as String rather than a number, so the default "001" keeps its leading zeros
            ' and its three-digit width; converting it to Integer would give 1.
            Return CStr(Me("TextBoxNumeroDeSecuencia"))
        End Get
        Set(ByVal Value As String)
            Me("TextBoxNumeroDeSecuencia") = Value
        End Set
    End Property

    <Configuration.UserScopedSetting()>
    <Configuration.SettingsDescription("Parte Derecha, Ajustes de formato, check conservar el numero de secuencia")>
    <Configuration.DefaultSettingValue("False")>
    Public Property ConservarNumeroSecuencia() As Boolean
        Get
            ' CBool turns the stored value back into a Boolean; the default text "False" yields
            ' False.
            Return CBool(Me("ConservarNumeroSecuencia"))
        End Get
        Set(ByVal Value As Boolean)
            Me("ConservarNumeroSecuencia") = Value
        End Set
    End Property

    <Configuration.UserScopedSetting()>
    <Configuration.SettingsDescription("Parte Derecha, Ajustes de formato, ComboBox Formato Fecha  Hora Toma")>
    <Configuration.DefaultSettingValue("Año Mes Día")>
    Public Property ComboBoxFormatoFechaHoraToma() As String
        Get
            ' Returned as the stored text; nothing here checks it against the items the combo
            ' actually offers.
            Return CStr(Me("ComboBoxFormatoFechaHoraToma"))
        End Get
        Set(ByVal Value As String)
            Me("ComboBoxFormatoFechaHoraToma") = Value
        End Set
    End Property

    <Configuration.UserScopedSetting()>
    <Configuration.SettingsDescription("Parte Derecha, Ajustes de formato, ComboBox Formato especifico Fecha  Hora Toma")>
    <Configuration.DefaultSettingValue("aaaa_MM_dd")>
    Public Property ComboBoxFormatoEspecificoFechaHoraToma() As String
        Get
            ' The default "aaaa_MM_dd" is held as plain text; this class never parses or applies
            ' it as a date format.
            Return CStr(Me("ComboBoxFormatoEspecificoFechaHoraToma"))
        End Get
        Set(ByVal Value As String)
            Me("ComboBoxFormatoEspecificoFechaHoraToma") = Value
        End Set
    End Property

    <Configuration.UserScopedSetting()>
    <Configuration.SettingsDescription("Parte Derecha, Ajustes de formato, check Insertar subrayado")>
    <Configuration.DefaultSettingValue("False")>
    Public Property CheckBoxFormatoInsertarSubrayado() As Boolean
        Get
            ' Defaults to False, so the option starts unchecked.
            Return CBool(Me("CheckBoxFormatoInsertarSubrayado"))
        End Get
        Set(ByVal Value As Boolean)
            Me("CheckBoxFormatoInsertarSubrayado") = Value
        End Set
    End Property
    ''' <summary>
    ''' Parte Izquierda, Ajustes Básicos, RadioButtonOrdenarComoVentanaPrincipal 
    ''' </summary>
    <Configuration.UserScopedSetting()>
    <Configuration.SettingsDescription("Parte Izquierda, Ajustes Básicos, RadioButtonOrdenarComoVentanaPrincipal")>
    <Configuration.DefaultSettingValue("True")>
    Public Property RadioButtonOrdenarComoVentanaPrincipal() As Boolean
        Get
            ' Of the three sort settings, only this one defaults to True, so a fresh profile
            ' starts with exactly one sort option selected. Setting one of the three does not
            ' clear the other two, so the caller must keep them mutually exclusive.
            Return CBool(Me("RadioButtonOrdenarComoVentanaPrincipal"))
        End Get
        Set(ByVal Value As Boolean)
            Me("RadioButtonOrdenarComoVentanaPrincipal") = Value
        End Set
    End Property

    ''' <summary>
    ''' Parte Izquierda, Ajustes Básicos, RadioButtonOrdenarporNombreArchivo 
    ''' </summary>
    <Configuration.UserScopedSetting()>
    <Configuration.SettingsDescription("Parte Izquierda, Ajustes Básicos, RadioButtonOrdenarporNombreArchivo")>
    <Configuration.DefaultSettingValue("False")>
    Public Property RadioButtonOrdenarporNombreArchivo() As Boolean
        Get
            ' Starts False so that, together with the other defaults, only the main-window
            ' ordering is selected at first.
            Return CBool(Me("RadioButtonOrdenarporNombreArchivo"))
        End Get
        Set(ByVal Value As Boolean)
            Me("RadioButtonOrdenarporNombreArchivo") = Value
        End Set
    End Property

    ''' <summary>
    ''' Parte Izquierda, Ajustes Básicos, RadioButtonOrdenarPorFechaHoraToma 
    ''' </summary>
    <Configuration.UserScopedSetting()>
    <Configuration.SettingsDescription("Parte Izquierda, Ajustes Básicos, RadioButtonOrdenarPorFechaHoraToma")>
    <Configuration.DefaultSettingValue("False")>
    Public Property RadioButtonOrdenarPorFechaHoraToma() As Boolean
        Get
            ' Like the file-name ordering above, this starts False and is not reset when another
            ' sort setting is set to True.
            Return CBool(Me("RadioButtonOrdenarPorFechaHoraToma"))
        End Get
        Set(ByVal Value As Boolean)
            Me("RadioButtonOrdenarPorFechaHoraToma") = Value
        End Set
    End Property

    ''' <summary>
    ''' Parte Izquierda, Ajustes Básicos, CheckBoxIgnorarRawJpeg 
    ''' </summary>
    <Configuration.UserScopedSetting()>
    <Configuration.SettingsDescription("Parte Izquierda, Ajustes Básicos, CheckBoxIgnorarRawJpeg")>
    <Configuration.DefaultSettingValue("False")>
    Public Property CheckBoxIgnorarRawJpeg() As Boolean
        Get
            ' Stored as a plain Boolean and defaulting to False, so the option starts unchecked.
            Return CBool(Me("CheckBoxIgnorarRawJpeg"))
        End Get
        Set(ByVal Value As Boolean)
            Me("CheckBoxIgnorarRawJpeg") = Value
        End Set
    End Property

    ''' <summary>
    ''' Parte Izquierda, Ajustes Básicos, CheckBoxCopiarNombre
    ''' </summary>
    <Configuration.UserScopedSetting()>
    <Configuration.SettingsDescription("Parte Izquierda, Ajustes Básicos, CheckBoxCopiarNombre")>
    <Configuration.DefaultSettingValue("False")>
    Public Property CheckBoxCopiarNombre() As Boolean
        Get
            ' Defaults to False, so the option starts unchecked.
            Return CBool(Me("CheckBoxCopiarNombre"))
        End Get
        Set(ByVal Value As Boolean)
            Me("CheckBoxCopiarNombre") = Value
        End Set
    End Property

    ''' <summary>
    ''' Parte Izquierda, Ajustes Básicos, TextBoxNombreDirectorioCopia
    ''' </summary>
    <Configuration.UserScopedSetting()>
    <Configuration.SettingsDescription("Parte Izquierda, Ajustes Básicos, TextBoxNombreDirectorioCopia")>
    <Configuration.DefaultSettingValue("")>
    Public Property TextBoxNombreDirectorioCopia() As String
        Get
            Return CStr(Me("TextBoxNombreDirectorioCopia"))
        End Get
        Set(ByVal Value As String)
            ' The text is stored as given; no path check or directory creation happens here.
            Me("TextBoxNombreDirectorioCopia") = Value
        End Set
    End Property

End Class
