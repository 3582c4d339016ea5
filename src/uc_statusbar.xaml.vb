Imports System
Imports System.Globalization
Imports System.IO
Imports System.Windows

Public Class UC_StatusBar

    Const _AÑO_CREACION As Integer = 2017

    Public Shared ReadOnly ZAñoCreacionProperty As DependencyProperty =
        DependencyProperty.Register("ZAñoCreacion", GetType(Integer), GetType(UC_StatusBar), New FrameworkPropertyMetadata(Nothing))

    ''' <summary>
    ''' Año de creación del programa
    ''' </summary>
    Public Property ZAñoCreacion As Integer
        Get
            ' Convert.ToInt32 maps Nothing to 0, so an unset value and an explicit 0 both fall
            ' back to the constant. The constant is then written back for later reads.
            Dim numero As Integer = Convert.ToInt32(GetValue(ZAñoCreacionProperty))
            If numero = 0 Then
                numero = _AÑO_CREACION
                SetValue(ZAñoCreacionProperty, _AÑO_CREACION)
            End If
            Return numero
        End Get
        Protected Set(ByVal value As Integer)
            SetValue(ZAñoCreacionProperty, value)
        End Set
    End Property

    Private Sub UC_StatusBar_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized

        ' Initialized fires after the XAML content is built, so the named label already exists
        ' here.
        Me.StatusBarNombreQuadedex.Content = Me.GetText
    End Sub

    Public Sub [Reset]()
        Me.StatusBarNombreQuadedex.Content = Me.GetText

    End Sub

    Public Property Content As String
        Set(value As String)
            Me.StatusBarNombreQuadedex.Content = value
        End Set
        Get
            ' Convert.ToString turns empty label content into an empty string.
            Return Convert.ToString(Me.StatusBarNombreQuadedex.Content)
        End Get
    End Property

    Public ReadOnly Property GetText() As String
        Get
            Return Me.ResetTextoBarra
        End Get
    End Property

    Private Function ResetTextoBarra() As String
        Dim zFormatProvider As IFormatProvider = CultureInfo.CurrentCulture
        Using zWorking As New StringWriter(zFormatProvider)
            ' For example, if the start year is one below the current year, both years are shown
            ' separated by a dash. If the current year is equal or earlier, only the start year
            ' appears.
            If Date.Now.Year > Me.ZAñoCreacion Then
                zWorking.Write(" © Pedro 'pq99' Ruiz Lago {0} - {1} ", Me.ZAñoCreacion.ToString(zFormatProvider), Date.Now.Year.ToString(zFormatProvider))
            Else
                zWorking.Write(" © Pedro 'pq99' Ruiz Lago {0} ", Me.ZAñoCreacion.ToString(zFormatProvider))
            End If
            zWorking.Flush()
            Return zWorking.ToString
        End Using

    End Function


End Class
