''' <summary>
''' Settings de usuario
''' </summary>
Public Class MyUserSettings
    Inherits Configuration.ApplicationSettingsBase

#Region "Application Settings, diferentes valores de configuracion para el usuario, que se almacenana automaticamente, y que se tienen que inicializar"

    ''' <summary>
    ''' Valor de la propiedad [Left] del formulario 
    ''' 
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),
    Global.System.Configuration.SettingsDescriptionAttribute("Valor de la propiedad [Left] del formulario "),
    Global.System.Configuration.DefaultSettingValueAttribute("0")>
    Public Property WindowLeft() As Double
        Get
            ' The key must be exactly the property name. ApplicationSettingsBase registers each
            ' setting under the name of the property carrying the attributes, and an unknown key
            ' throws SettingsPropertyNotFoundException.
            ' With the default "0", a user with no stored settings gets 0 for left, top, width and
            ' height alike, so a zero width or height means nothing has been saved yet.
            Return Convert.ToDouble(Me("WindowLeft"))
        End Get
        Set(ByVal value As Double)
            ' Assigning changes only the in-memory value. It reaches the per-user file when Save
            ' is called on this instance.
            Me("WindowLeft") = value
        End Set
    End Property

    ''' <summary>
    ''' Valor de la propiedad [Top] del formulario 
    ''' 
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),
    Global.System.Configuration.SettingsDescriptionAttribute("Valor de la propiedad [Top] del formulario "),
    Global.System.Configuration.DefaultSettingValueAttribute("0")>
    Public Property WindowTop() As Double
        Get
            Return Convert.ToDouble(Me("WindowTop"))
        End Get
        Set(ByVal value As Double)
            Me("WindowTop") = value
        End Set
    End Property

    ''' <summary>
    ''' Valor de la propiedad [Width] del formulario 
    ''' 
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),
    Global.System.Configuration.SettingsDescriptionAttribute("Valor de la propiedad [Width] del formulario "),
    Global.System.Configuration.DefaultSettingValueAttribute("0")>
    Public Property WindowWidth() As Double
        Get
            Return Convert.ToDouble(Me("WindowWidth"))
        End Get
        Set(ByVal value As Double)
            Me("WindowWidth") = value
        End Set
    End Property

    ''' <summary>
    ''' Valor de la propiedad [Height] del formulario 
    ''' 
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),
    Global.System.Configuration.SettingsDescriptionAttribute("Valor de la propiedad [Height] del formulario "),
    Global.System.Configuration.DefaultSettingValueAttribute("0")>
    Public Property WindowHeight() As Double
        Get
            Return Convert.ToDouble(Me("WindowHeight"))
        End Get
        Set(ByVal value As Double)
            Me("WindowHeight") = value
        End Set
    End Property

    ''' <summary>
    ''' Valor de la propiedad [TopMost] del formulario 
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),
    Global.System.Configuration.SettingsDescriptionAttribute("Valor de la propiedad [TopMost] del formulario "),
    Global.System.Configuration.DefaultSettingValueAttribute("False")>
    Public Property WindowTopMost() As Boolean
        Get
            ' The default "False" keeps the window out of topmost mode until a different value has
            ' been saved.
            Return Convert.ToBoolean(Me("WindowTopMost"))
        End Get
        Set(ByVal value As Boolean)
            Me("WindowTopMost") = value
        End Set
    End Property

    ''' <summary>
    ''' Valor de la propiedad [Background] del formulario 
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),
    Global.System.Configuration.SettingsDescriptionAttribute("Valor de la propiedad [Background] del formulario "),
    Global.System.Configuration.DefaultSettingValueAttribute("White")>
    Public Property WindowBackgroundColor() As System.Windows.Media.Color
        Get
            Return CType(Me("WindowBackgroundColor"), System.Windows.Media.Color)
        End Get
        Set(ByVal value As System.Windows.Media.Color)
            Me("WindowBackgroundColor") = value
        End Set
    End Property

    ''' <summary>
    ''' Valor de la propiedad [WindowState] del formulario 
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),
    Global.System.Configuration.SettingsDescriptionAttribute("Valor de la propiedad [WindowState] del formulario "),
    Global.System.Configuration.DefaultSettingValueAttribute("Normal")>
    Public Property WindowState() As System.Windows.WindowState
        Get
            ' When nothing is stored, the settings provider converts the default text "Normal"
            ' into WindowState.Normal.
            Return CType(Me("WindowState"), System.Windows.WindowState)
        End Get
        Set(ByVal value As System.Windows.WindowState)
            Me("WindowState") = value
        End Set
    End Property

    ''' <summary>
    ''' Valor de la propiedad [FontSize] del formulario 
    ''' </summary>
    <Global.System.Configuration.UserScopedSettingAttribute(),
    Global.System.Configuration.SettingsDescriptionAttribute("Valor de la propiedad [FontSize] del formulario "),
    Global.System.Configuration.DefaultSettingValueAttribute("10")>
    Public Property WindowFontSize() As Double
        Get
            Return CType(Me("WindowFontSize"), Double)
        End Get
        Set(ByVal value As Double)
            Me("WindowFontSize") = value
        End Set
    End Property

#End Region
    
End Class
