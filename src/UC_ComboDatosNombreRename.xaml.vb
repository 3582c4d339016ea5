''' <summary>
''' Una parte del nombre nuevo: combo editable con "Texto del usuario" y "Nombre original", o el
''' texto que escriba el usuario.
''' </summary>
Public Class UC_ComboDatosNombreRename

    Public Shared ReadOnly TextProperty As DependencyProperty =
        DependencyProperty.Register("Text", GetType(String), GetType(UC_ComboDatosNombreRename),
                                    New FrameworkPropertyMetadata(String.Empty, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault))

    Public Property Text As String
        Get
            Return CStr(GetValue(TextProperty))
        End Get
        Set(value As String)
            SetValue(TextProperty, value)
        End Set
    End Property

End Class
