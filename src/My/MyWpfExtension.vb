' Gives the My namespace its Computer, User, Log, Application and Windows entry points, and is
' compiled only when the _MyType symbol is not Empty. Computer, User, Log and the MyWindows holder
' are not stored directly but fetched from ThreadSafeObjectProvider fields on every read, while
' Application casts the running WPF application. Inside MyWindows, each window property creates
' its window on first read through Create__Instance__, keeps it in a public field, and drops it
' when set to Nothing, so the next read builds a new one. A thread-static table records which
' window types are mid-construction, which turns a window's lookup of itself from its own
' constructor into an InvalidOperationException.
#If _MyType <> "Empty" Then

Namespace My
    ''' <summary>
    ''' Módulo usado para definir propiedades que están disponible en el espacio de nombres My para determinados
    ''' proyectos.
    ''' </summary>
    ''' <remarks></remarks>
    <Global.Microsoft.VisualBasic.HideModuleName(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Module MyWpfExtension
        ''' <summary>
        ''' Each provider hands out its object through GetInstance on demand; the properties below
        ''' never cache the result themselves.
        ''' </summary>
        Private s_Computer As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.Devices.Computer)
        Private s_User As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.ApplicationServices.User)
        Private s_Log As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.Logging.Log)
        ''' <summary>
        ''' In this module the MyWindows holder is reached through this provider alone, so the
        ''' windows cached for My.Windows live in whatever instance GetInstance returns.
        ''' </summary>
        Private s_Windows As New ThreadSafeObjectProvider(Of MyWindows)
        ''' <summary>
        ''' Devuelve información sobre la aplicación actual.
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", _
                                                                         "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property Application() As Application
            Get
                ' CType yields Nothing when no WPF Application exists yet, and throws
                ' InvalidCastException if the current application is not of the project's
                ' Application type.
                Return CType(Global.System.Windows.Application.Current, Application)
            End Get
        End Property
        ''' <summary>
        ''' Proporciona acceso al objeto de configuración.
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", _
                                                                         "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property Computer() As Global.Microsoft.VisualBasic.Devices.Computer
            Get
                ' The getter keeps no state of its own; the Computer object comes from the
                ' provider on each read.
                Return s_Computer.GetInstance()
            End Get
        End Property
        ''' <summary>
        ''' Devuelve información del usuario web actual.
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", _
                                                                         "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property User() As Global.Microsoft.VisualBasic.ApplicationServices.User
            Get
                Return s_User.GetInstance()
            End Get
        End Property
        ''' <summary>
        ''' Proporciona acceso al objeto de registro.
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", _
                                                                         "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property Log() As Global.Microsoft.VisualBasic.Logging.Log
            Get
                Return s_Log.GetInstance()
            End Get
        End Property
        ''' <summary>
        ''' Devuelve las propiedades que se usan a menudo para crear formularios.
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", _
                                                                         "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property Windows() As MyWindows
            <Global.System.Diagnostics.DebuggerHidden()> _
            Get
                ' DebuggerHidden on this getter keeps the debugger from stepping into it when code
                ' reads My.Windows.
                Return s_Windows.GetInstance()
            End Get
        End Property
        ''' <summary>
        ''' Representa el formulario de aplicación.
        ''' </summary>
        <Global.System.Runtime.CompilerServices.CompilerGenerated()> _
        <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
        Friend NotInheritable Class MyWindows

            ''' <summary>
            ''' Each window property below goes through Create__Instance__ and Dispose__Instance__.
            ''' One field caches each window type.
            ''' </summary>
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_MainWindow As MainWindow
            ''' <summary>
            ''' Reading one of these public fields directly, unlike reading the matching property,
            ''' never creates a window, so it can test whether a window is cached; EditorBrowsable
            ''' Never only hides them from IntelliSense.
            ''' </summary>
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_WindowAyudaAcercaDe As WindowAyudaAcercaDe
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_WindowAyudaContenidos As WindowAyudaContenidos
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_WindowAyudaEsperaUnMomento As WindowAyudaEsperaUnMomento
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_WindowAyudaLicencia As WindowAyudaLicencia
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_WindowAyudaSoporteTecnico As WindowAyudaSoporteTecnico
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_WindowPrincipal As WindowPrincipal
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_WindowPruebas As WindowPruebas
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_WindowPruebasComboBox As WindowPruebasComboBox
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_WindowPruebaToolBar As WindowPruebaToolBar
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_WindowRenameDialog As WindowRenameDialog
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_WindowSoloMenuCommandTodoElMenu As WindowSoloMenuCommandTodoElMenu
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_WindowVisorImagenDialog As WindowVisorImagenDialog
            ''' <summary>
            ''' Through the properties, each field starts as Nothing and holds a window only between
            ''' the first property read and a later assignment of Nothing to that property.
            ''' </summary>
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_WpfWindowParaPruebasUpdateColeccionModelo As WpfWindowParaPruebasUpdateColeccionModelo

            ''' <summary>
            ''' Returns the cached window unchanged when one exists. Otherwise it records T in this
            ''' thread's table, runs the parameterless constructor that the New constraint allows,
            ''' and removes T again in Finally even if the constructor throws. Because the method is
            ''' Shared but the table is ThreadStatic, each thread tracks its own constructions.
            ''' </summary>
            <Global.System.Diagnostics.DebuggerHidden()> _
            Private Shared Function Create__Instance__(Of T As {New, Global.System.Windows.Window})(ByVal instance As T) As T
                ' The caller stores the result in its field only after this returns, so during the
                ' constructor the field is still Nothing and a nested read of the same property
                ' arrives back here.
                If instance Is Nothing Then
                    ' The table is created lazily, because a ThreadStatic field starts as Nothing
                    ' on every thread that has not used it yet.
                    If s_WindowBeingCreated IsNot Nothing Then
                        ' A type stays recorded only while its constructor runs.
                        If s_WindowBeingCreated.ContainsKey(GetType(T)) Then
                            ' Example: if the constructor of WindowPruebas reads
                            ' My.Windows.WindowPruebas, the outer call has already added
                            ' GetType(WindowPruebas), so this throws instead of recursing. Reading
                            ' a different window such as WindowAyudaLicencia from that constructor
                            ' is allowed, because only its own type key is checked.
                            Throw New Global.System.InvalidOperationException("The window cannot be accessed via My.Windows from the Window constructor.")
                        End If
                    Else
                        s_WindowBeingCreated = New Global.System.Collections.Hashtable()
                    End If
                    ' ContainsKey was checked first, so Add cannot hit a duplicate key here; the
                    ' stored value is unused and only the key matters.
                    s_WindowBeingCreated.Add(GetType(T), Nothing)
                    Try
                        Return New T()
                    Finally
                        ' Removing in Finally, rather than after a successful return, matters when
                        ' New T() throws: otherwise the type would stay recorded and every later
                        ' read of it on this thread would throw InvalidOperationException.
                        s_WindowBeingCreated.Remove(GetType(T))
                    End Try
                Else
                    Return instance
                End If
            End Function

            ''' <summary>
            ''' Clears the caller's field through ByRef; the window object itself is not closed or
            ''' otherwise touched, so an open window stays on screen after its reference is dropped.
            ''' </summary>
            <Global.System.Diagnostics.DebuggerHidden()> _
            Private Sub Dispose__Instance__(Of T As Global.System.Windows.Window)(ByRef instance As T)
                instance = Nothing
            End Sub

            ''' <summary>
            ''' Only calls the base constructor, so a new MyWindows starts with every window field
            ''' set to Nothing.
            ''' </summary>
            <Global.System.Diagnostics.DebuggerHidden()> _
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public Sub New()
                MyBase.New()
            End Sub

            ''' <summary>
            ''' Equals, GetHashCode and ToString just defer to Object and carry EditorBrowsable
            ''' Never, which keeps them out of IntelliSense listings.
            ''' </summary>
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public Overrides Function Equals(ByVal o As Object) As Boolean
                Return MyBase.Equals(o)
            End Function
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public Overrides Function GetHashCode() As Integer
                Return MyBase.GetHashCode
            End Function
            ''' <summary>
            ''' This uses Overloads rather than Overrides because Object.GetType is not overridable;
            ''' the Friend version returns GetType(MyWindows), the same type the inherited method
            ''' gives for this NotInheritable class.
            ''' </summary>
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Friend Overloads Function [GetType]() As Global.System.Type
                Return GetType(MyWindows)
            End Function
            <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public Overrides Function ToString() As String
                Return MyBase.ToString
            End Function

            ''' <summary>
            ''' Every read goes through Create__Instance__: the first read builds a MainWindow and
            ''' later reads return the cached one. The assignment back to the field is needed
            ''' because Create__Instance__ takes it by value.
            ''' </summary>
            Public Property MainWindow() As MainWindow
                Get
                    Me.m_MainWindow = Create__Instance__(Me.m_MainWindow)
                    Return Me.m_MainWindow
                End Get
                Set(ByVal value As MainWindow)
                    ' Assigning the current instance, or assigning Nothing when nothing is cached,
                    ' changes nothing. Assigning Nothing to a cached window clears it, and any
                    ' other window raises ArgumentException, so no outside instance can be placed
                    ' here through the property.
                    If value IsNot Me.m_MainWindow Then
                        If value IsNot Nothing Then
                            Throw New Global.System.ArgumentException("Property can only be set to Nothing")
                        End If
                        Me.Dispose__Instance__(Me.m_MainWindow)
                    End If
                End Set
            End Property

            ''' <summary>
            ''' Same lazy pattern as MainWindow: after My.Windows.WindowAyudaAcercaDe = Nothing, the
            ''' next read constructs a fresh WindowAyudaAcercaDe instead of reusing the earlier one.
            ''' </summary>
            Public Property WindowAyudaAcercaDe() As WindowAyudaAcercaDe
                Get
                    Me.m_WindowAyudaAcercaDe = Create__Instance__(Me.m_WindowAyudaAcercaDe)
                    Return Me.m_WindowAyudaAcercaDe
                End Get
                Set(ByVal value As WindowAyudaAcercaDe)
                    If value IsNot Me.m_WindowAyudaAcercaDe Then
                        If value IsNot Nothing Then
                            Throw New Global.System.ArgumentException("Property can only be set to Nothing")
                        End If
                        Me.Dispose__Instance__(Me.m_WindowAyudaAcercaDe)
                    End If
                End Set
            End Property

            Public Property WindowAyudaContenidos() As WindowAyudaContenidos
                Get
                    Me.m_WindowAyudaContenidos = Create__Instance__(Me.m_WindowAyudaContenidos)
                    Return Me.m_WindowAyudaContenidos
                End Get
                Set(ByVal value As WindowAyudaContenidos)
                    If value IsNot Me.m_WindowAyudaContenidos Then
                        If value IsNot Nothing Then
                            Throw New Global.System.ArgumentException("Property can only be set to Nothing")
                        End If
                        Me.Dispose__Instance__(Me.m_WindowAyudaContenidos)
                    End If
                End Set
            End Property

            ''' <summary>
            ''' Reading this property creates the window if none is cached, so comparing it with
            ''' Nothing always sees an instance; read m_WindowAyudaEsperaUnMomento to check without
            ''' constructing.
            ''' </summary>
            Public Property WindowAyudaEsperaUnMomento() As WindowAyudaEsperaUnMomento
                Get
                    Me.m_WindowAyudaEsperaUnMomento = Create__Instance__(Me.m_WindowAyudaEsperaUnMomento)
                    Return Me.m_WindowAyudaEsperaUnMomento
                End Get
                Set(ByVal value As WindowAyudaEsperaUnMomento)
                    If value IsNot Me.m_WindowAyudaEsperaUnMomento Then
                        If value IsNot Nothing Then
                            Throw New Global.System.ArgumentException("Property can only be set to Nothing")
                        End If
                        Me.Dispose__Instance__(Me.m_WindowAyudaEsperaUnMomento)
                    End If
                End Set
            End Property

            Public Property WindowAyudaLicencia() As WindowAyudaLicencia
                Get
                    Me.m_WindowAyudaLicencia = Create__Instance__(Me.m_WindowAyudaLicencia)
                    Return Me.m_WindowAyudaLicencia
                End Get
                Set(ByVal value As WindowAyudaLicencia)
                    If value IsNot Me.m_WindowAyudaLicencia Then
                        If value IsNot Nothing Then
                            Throw New Global.System.ArgumentException("Property can only be set to Nothing")
                        End If
                        Me.Dispose__Instance__(Me.m_WindowAyudaLicencia)
                    End If
                End Set
            End Property

            Public Property WindowAyudaSoporteTecnico() As WindowAyudaSoporteTecnico
                Get
                    Me.m_WindowAyudaSoporteTecnico = Create__Instance__(Me.m_WindowAyudaSoporteTecnico)
                    Return Me.m_WindowAyudaSoporteTecnico
                End Get
                Set(ByVal value As WindowAyudaSoporteTecnico)
                    If value IsNot Me.m_WindowAyudaSoporteTecnico Then
                        If value IsNot Nothing Then
                            Throw New Global.System.ArgumentException("Property can only be set to Nothing")
                        End If
                        Me.Dispose__Instance__(Me.m_WindowAyudaSoporteTecnico)
                    End If
                End Set
            End Property

            ''' <summary>
            ''' Clearing this property drops only the cached WindowPrincipal; other cached windows
            ''' are unaffected, since each property touches only its own field.
            ''' </summary>
            Public Property WindowPrincipal() As WindowPrincipal
                Get
                    Me.m_WindowPrincipal = Create__Instance__(Me.m_WindowPrincipal)
                    Return Me.m_WindowPrincipal
                End Get
                Set(ByVal value As WindowPrincipal)
                    If value IsNot Me.m_WindowPrincipal Then
                        If value IsNot Nothing Then
                            Throw New Global.System.ArgumentException("Property can only be set to Nothing")
                        End If
                        Me.Dispose__Instance__(Me.m_WindowPrincipal)
                    End If
                End Set
            End Property

            ''' <summary>
            ''' Repeated reads on the same MyWindows instance return the same WindowPruebas object
            ''' until the property is set to Nothing.
            ''' </summary>
            Public Property WindowPruebas() As WindowPruebas
                Get
                    Me.m_WindowPruebas = Create__Instance__(Me.m_WindowPruebas)
                    Return Me.m_WindowPruebas
                End Get
                Set(ByVal value As WindowPruebas)
                    If value IsNot Me.m_WindowPruebas Then
                        If value IsNot Nothing Then
                            Throw New Global.System.ArgumentException("Property can only be set to Nothing")
                        End If
                        Me.Dispose__Instance__(Me.m_WindowPruebas)
                    End If
                End Set
            End Property

            Public Property WindowPruebasComboBox() As WindowPruebasComboBox
                Get
                    Me.m_WindowPruebasComboBox = Create__Instance__(Me.m_WindowPruebasComboBox)
                    Return Me.m_WindowPruebasComboBox
                End Get
                Set(ByVal value As WindowPruebasComboBox)
                    If value IsNot Me.m_WindowPruebasComboBox Then
                        If value IsNot Nothing Then
                            Throw New Global.System.ArgumentException("Property can only be set to Nothing")
                        End If
                        Me.Dispose__Instance__(Me.m_WindowPruebasComboBox)
                    End If
                End Set
            End Property

            Public Property WindowPruebaToolBar() As WindowPruebaToolBar
                Get
                    Me.m_WindowPruebaToolBar = Create__Instance__(Me.m_WindowPruebaToolBar)
                    Return Me.m_WindowPruebaToolBar
                End Get
                Set(ByVal value As WindowPruebaToolBar)
                    If value IsNot Me.m_WindowPruebaToolBar Then
                        If value IsNot Nothing Then
                            Throw New Global.System.ArgumentException("Property can only be set to Nothing")
                        End If
                        Me.Dispose__Instance__(Me.m_WindowPruebaToolBar)
                    End If
                End Set
            End Property

            ''' <summary>
            ''' The cached object is returned even after the user has closed the window, because
            ''' nothing here observes its Closed event; setting the property to Nothing is what
            ''' forces a new instance.
            ''' </summary>
            Public Property WindowRenameDialog() As WindowRenameDialog
                Get
                    Me.m_WindowRenameDialog = Create__Instance__(Me.m_WindowRenameDialog)
                    Return Me.m_WindowRenameDialog
                End Get
                Set(ByVal value As WindowRenameDialog)
                    If value IsNot Me.m_WindowRenameDialog Then
                        If value IsNot Nothing Then
                            Throw New Global.System.ArgumentException("Property can only be set to Nothing")
                        End If
                        Me.Dispose__Instance__(Me.m_WindowRenameDialog)
                    End If
                End Set
            End Property

            ''' <summary>
            ''' The cached instance lives on the MyWindows object, so a different MyWindows instance
            ''' from the provider would start without it.
            ''' </summary>
            Public Property WindowSoloMenuCommandTodoElMenu() As WindowSoloMenuCommandTodoElMenu
                Get
                    Me.m_WindowSoloMenuCommandTodoElMenu = Create__Instance__(Me.m_WindowSoloMenuCommandTodoElMenu)
                    Return Me.m_WindowSoloMenuCommandTodoElMenu
                End Get
                Set(ByVal value As WindowSoloMenuCommandTodoElMenu)
                    If value IsNot Me.m_WindowSoloMenuCommandTodoElMenu Then
                        If value IsNot Nothing Then
                            Throw New Global.System.ArgumentException("Property can only be set to Nothing")
                        End If
                        Me.Dispose__Instance__(Me.m_WindowSoloMenuCommandTodoElMenu)
                    End If
                End Set
            End Property

            ''' <summary>
            ''' Setting this property to the window it already holds leaves the cache unchanged,
            ''' because the IsNot check fails before the Nothing test is reached.
            ''' </summary>
            Public Property WindowVisorImagenDialog() As WindowVisorImagenDialog
                Get
                    Me.m_WindowVisorImagenDialog = Create__Instance__(Me.m_WindowVisorImagenDialog)
                    Return Me.m_WindowVisorImagenDialog
                End Get
                Set(ByVal value As WindowVisorImagenDialog)
                    If value IsNot Me.m_WindowVisorImagenDialog Then
                        If value IsNot Nothing Then
                            Throw New Global.System.ArgumentException("Property can only be set to Nothing")
                        End If
                        Me.Dispose__Instance__(Me.m_WindowVisorImagenDialog)
                    End If
                End Set
            End Property

            ''' <summary>
            ''' Same pattern as the other windows; the setter compares references with IsNot, so it
            ''' never calls Equals on the window.
            ''' </summary>
            Public Property WpfWindowParaPruebasUpdateColeccionModelo() As WpfWindowParaPruebasUpdateColeccionModelo
                Get
                    Me.m_WpfWindowParaPruebasUpdateColeccionModelo = Create__Instance__(Me.m_WpfWindowParaPruebasUpdateColeccionModelo)
                    Return Me.m_WpfWindowParaPruebasUpdateColeccionModelo
                End Get
                Set(ByVal value As WpfWindowParaPruebasUpdateColeccionModelo)
                    If value IsNot Me.m_WpfWindowParaPruebasUpdateColeccionModelo Then
                        If value IsNot Nothing Then
                            Throw New Global.System.ArgumentException("Property can only be set to Nothing")
                        End If
                        Me.Dispose__Instance__(Me.m_WpfWindowParaPruebasUpdateColeccionModelo)
                    End If
                End Set
            End Property

            ''' <summary>
            ''' ThreadStatic gives each thread its own table, so a window being constructed on one
            ''' thread does not make reads of that type on another thread throw.
            ''' </summary>
            <Global.System.ThreadStatic()> Private Shared s_WindowBeingCreated As Global.System.Collections.Hashtable
        End Class
    End Module
End Namespace

#End If
