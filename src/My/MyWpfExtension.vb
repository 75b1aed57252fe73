Option Strict On
Option Explicit On
Option Infer Off
Imports System.ComponentModel
Imports System.Windows
Namespace My
<Global.Microsoft.VisualBasic.HideModuleName()> _
Module MyWpfExtension
    ''' <summary>
    ''' Each provider hands out one instance per thread, not one per process.
    ''' </summary>
    Private s_Computer As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.Devices.Computer)
    ''' <summary>
    ''' Since each provider keeps one instance per thread, a User read on a background thread is a
    ''' separate object from the one on the UI thread, so settings applied to one are not seen
    ''' through the other.
    ''' </summary>
    Private s_User As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.ApplicationServices.User)
    ''' <summary>
    ''' A per-thread MyWindows also means per-thread window caches: a window created through
    ''' My.Windows on the UI thread is not returned on another thread, where the first read builds a
    ''' new instance instead.
    ''' </summary>
    Private s_Windows As New ThreadSafeObjectProvider(Of MyWindows)
    Private s_Log As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.Logging.Log)
    ''' <summary>
    ''' The suppression keeps the code-analysis rule about uncalled private code from reporting
    ''' these accessors when no project code happens to read them.
    ''' </summary>
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Friend ReadOnly Property Application() As Application
        Get
            ' Casts the running WPF application to this project's Application type; gives Nothing
            ' when no WPF application object exists.
            Return CType(Global.System.Windows.Application.Current, Application)
        End Get
    End Property
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Friend ReadOnly Property Computer() As Global.Microsoft.VisualBasic.Devices.Computer
        Get
            ' Each call returns the calling thread's Computer; the provider creates it on the
            ' first call from that thread and returns the same object afterwards.
            Return s_Computer.GetInstance()
        End Get
    End Property
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Friend ReadOnly Property User() As Global.Microsoft.VisualBasic.ApplicationServices.User
        Get
            Return s_User.GetInstance()
        End Get
    End Property
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Friend ReadOnly Property Log() As Global.Microsoft.VisualBasic.Logging.Log
        Get
            ' Log follows the same per-thread rule, so two threads writing through My.Log use
            ' different Log objects.
            Return s_Log.GetInstance()
        End Get
    End Property
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Friend ReadOnly Property Windows() As MyWindows
        <Global.System.Diagnostics.DebuggerHidden()> _
        Get
            ' DebuggerHidden makes the debugger step over this getter; the MyWindows returned here
            ' owns every cached window field below for the current thread.
            Return s_Windows.GetInstance()
        End Get
    End Property

    ''' <summary>
    ''' Each Window type of the project has its property written out here, with getters going
    ''' through Create__Instance__ and setters through Dispose__Instance__.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Friend NotInheritable Class MyWindows
        ''' <summary>
        ''' ThreadStatic gives each thread its own table, and the table starts as Nothing on every
        ''' thread.
        ''' </summary>
        <ThreadStatic()> Private Shared s_WindowBeingCreated As Hashtable

#Region " Windows "
        ''' <summary>
        ''' Reading this field directly skips lazy creation and can give Nothing.
        ''' </summary>
        <EditorBrowsable(EditorBrowsableState.Never)> Public m_MainWindow As MainWindow
        ''' <summary>
        ''' Reading My.Windows.MainWindow is the usual way to reach the window; it goes through the
        ''' cache, so repeated reads give the same object.
        ''' </summary>
        Public Property MainWindow() As MainWindow
            <Global.System.Diagnostics.DebuggerHidden()> _
            Get
                ' The first read creates the window and caches it in the public field; later reads
                ' return that same instance until it is reset to Nothing.
                m_MainWindow = Create__Instance__(m_MainWindow)
                ' The value returned is whatever Create__Instance__ stored, so it is never Nothing
                ' unless the constructor threw, in which case nothing is returned and the field
                ' keeps its previous Nothing.
                Return m_MainWindow
            End Get
            <Global.System.Diagnostics.DebuggerHidden()> _
            Set(ByVal value As MainWindow)
                ' Setter rules shared by every window property below: assigning the current value
                ' does nothing, any other value that is not Nothing throws, and Nothing drops the
                ' cached instance so the next Get builds a new window.
                If Object.ReferenceEquals(value, m_MainWindow) Then Return
                If value IsNot Nothing Then
                    Throw New ArgumentException("Property can only be set to Nothing")
                End If
                ' Dispose__Instance__ only clears the reference held here; nothing in this class
                ' closes the window, so a window still on screen stays open after its field is
                ' reset.
                Me.Dispose__Instance__(m_MainWindow)
            End Set
        End Property
        <EditorBrowsable(EditorBrowsableState.Never)> Public m_WindowAyudaAcercaDe As WindowAyudaAcercaDe
        ''' <summary>
        ''' Same lazy pattern as MainWindow: for example, two reads in a row return one instance,
        ''' and after assigning Nothing the third read constructs a fresh window.
        ''' </summary>
        Public Property WindowAyudaAcercaDe() As WindowAyudaAcercaDe
            <Global.System.Diagnostics.DebuggerHidden()> _
            Get
                m_WindowAyudaAcercaDe = Create__Instance__(m_WindowAyudaAcercaDe)
                Return m_WindowAyudaAcercaDe
            End Get
            <Global.System.Diagnostics.DebuggerHidden()> _
            Set(ByVal value As WindowAyudaAcercaDe)
                ' ReferenceEquals makes assigning the cached instance back to itself, or Nothing
                ' while the field is already Nothing, a no-op rather than an exception.
                If Object.ReferenceEquals(value, m_WindowAyudaAcercaDe) Then Return
                If value IsNot Nothing Then
                    Throw New ArgumentException("Property can only be set to Nothing")
                End If
                Me.Dispose__Instance__(m_WindowAyudaAcercaDe)
            End Set
        End Property
        <EditorBrowsable(EditorBrowsableState.Never)> Public m_WindowAyudaContenidos As WindowAyudaContenidos
        Public Property WindowAyudaContenidos() As WindowAyudaContenidos
            <Global.System.Diagnostics.DebuggerHidden()> _
            Get
                ' The getter always writes the field back, even when the cached instance was
                ' returned unchanged.
                m_WindowAyudaContenidos = Create__Instance__(m_WindowAyudaContenidos)
                Return m_WindowAyudaContenidos
            End Get
            <Global.System.Diagnostics.DebuggerHidden()> _
            Set(ByVal value As WindowAyudaContenidos)
                If Object.ReferenceEquals(value, m_WindowAyudaContenidos) Then Return
                If value IsNot Nothing Then
                    Throw New ArgumentException("Property can only be set to Nothing")
                End If
                Me.Dispose__Instance__(m_WindowAyudaContenidos)
            End Set
        End Property
        <EditorBrowsable(EditorBrowsableState.Never)> Public m_WindowAyudaEsperaUnMomento As WindowAyudaEsperaUnMomento
        Public Property WindowAyudaEsperaUnMomento() As WindowAyudaEsperaUnMomento
            <Global.System.Diagnostics.DebuggerHidden()> _
            Get
                ' If this window's constructor reads My.Windows.WindowAyudaEsperaUnMomento, the
                ' guard in Create__Instance__ throws instead of recursing forever.
                m_WindowAyudaEsperaUnMomento = Create__Instance__(m_WindowAyudaEsperaUnMomento)
                Return m_WindowAyudaEsperaUnMomento
            End Get
            <Global.System.Diagnostics.DebuggerHidden()> _
            Set(ByVal value As WindowAyudaEsperaUnMomento)
                If Object.ReferenceEquals(value, m_WindowAyudaEsperaUnMomento) Then Return
                If value IsNot Nothing Then
                    Throw New ArgumentException("Property can only be set to Nothing")
                End If
                Me.Dispose__Instance__(m_WindowAyudaEsperaUnMomento)
            End Set
        End Property
        <EditorBrowsable(EditorBrowsableState.Never)> Public m_WindowAyudaLicencia As WindowAyudaLicencia
        Public Property WindowAyudaLicencia() As WindowAyudaLicencia
            <Global.System.Diagnostics.DebuggerHidden()> _
            Get
                ' A constructor of this window may still read a different window type through
                ' My.Windows, because the guard only tracks the type currently being built.
                m_WindowAyudaLicencia = Create__Instance__(m_WindowAyudaLicencia)
                Return m_WindowAyudaLicencia
            End Get
            <Global.System.Diagnostics.DebuggerHidden()> _
            Set(ByVal value As WindowAyudaLicencia)
                If Object.ReferenceEquals(value, m_WindowAyudaLicencia) Then Return
                If value IsNot Nothing Then
                    Throw New ArgumentException("Property can only be set to Nothing")
                End If
                Me.Dispose__Instance__(m_WindowAyudaLicencia)
            End Set
        End Property
        <EditorBrowsable(EditorBrowsableState.Never)> Public m_WindowAyudaNoHaySoporteTecnico As WindowAyudaNoHaySoporteTecnico
        Public Property WindowAyudaNoHaySoporteTecnico() As WindowAyudaNoHaySoporteTecnico
            <Global.System.Diagnostics.DebuggerHidden()> _
            Get
                ' When the constructor fails, the exception reaches the caller of this getter and
                ' the field stays Nothing, so the next read tries again.
                m_WindowAyudaNoHaySoporteTecnico = Create__Instance__(m_WindowAyudaNoHaySoporteTecnico)
                Return m_WindowAyudaNoHaySoporteTecnico
            End Get
            <Global.System.Diagnostics.DebuggerHidden()> _
            Set(ByVal value As WindowAyudaNoHaySoporteTecnico)
                If Object.ReferenceEquals(value, m_WindowAyudaNoHaySoporteTecnico) Then Return
                If value IsNot Nothing Then
                    Throw New ArgumentException("Property can only be set to Nothing")
                End If
                Me.Dispose__Instance__(m_WindowAyudaNoHaySoporteTecnico)
            End Set
        End Property
        <EditorBrowsable(EditorBrowsableState.Never)> Public m_WindowAyudaSiHaySoporteTecnico As WindowAyudaSiHaySoporteTecnico
        Public Property WindowAyudaSiHaySoporteTecnico() As WindowAyudaSiHaySoporteTecnico
            <Global.System.Diagnostics.DebuggerHidden()> _
            Get
                ' Like the others, this field is per MyWindows instance, and each thread has its
                ' own instance.
                m_WindowAyudaSiHaySoporteTecnico = Create__Instance__(m_WindowAyudaSiHaySoporteTecnico)
                Return m_WindowAyudaSiHaySoporteTecnico
            End Get
            <Global.System.Diagnostics.DebuggerHidden()> _
            Set(ByVal value As WindowAyudaSiHaySoporteTecnico)
                If Object.ReferenceEquals(value, m_WindowAyudaSiHaySoporteTecnico) Then Return
                If value IsNot Nothing Then
                    Throw New ArgumentException("Property can only be set to Nothing")
                End If
                Me.Dispose__Instance__(m_WindowAyudaSiHaySoporteTecnico)
            End Set
        End Property
        <EditorBrowsable(EditorBrowsableState.Never)> Public m_WindowHerramientasOpcionesNoHayOpciones As WindowHerramientasOpcionesNoHayOpciones
        Public Property WindowHerramientasOpcionesNoHayOpciones() As WindowHerramientasOpcionesNoHayOpciones
            <Global.System.Diagnostics.DebuggerHidden()> _
            Get
                ' The window type must have a public parameterless constructor, because
                ' Create__Instance__ requires the New constraint.
                m_WindowHerramientasOpcionesNoHayOpciones = Create__Instance__(m_WindowHerramientasOpcionesNoHayOpciones)
                Return m_WindowHerramientasOpcionesNoHayOpciones
            End Get
            <Global.System.Diagnostics.DebuggerHidden()> _
            Set(ByVal value As WindowHerramientasOpcionesNoHayOpciones)
                If Object.ReferenceEquals(value, m_WindowHerramientasOpcionesNoHayOpciones) Then Return
                If value IsNot Nothing Then
                    Throw New ArgumentException("Property can only be set to Nothing")
                End If
                Me.Dispose__Instance__(m_WindowHerramientasOpcionesNoHayOpciones)
            End Set
        End Property
        <EditorBrowsable(EditorBrowsableState.Never)> Public m_WindowMuestraBanderaEspaña As WindowMuestraBanderaEspaña
        Public Property WindowMuestraBanderaEspaña() As WindowMuestraBanderaEspaña
            <Global.System.Diagnostics.DebuggerHidden()> _
            Get
                ' Property and field names follow the window type name exactly, including the
                ' non-ASCII character.
                m_WindowMuestraBanderaEspaña = Create__Instance__(m_WindowMuestraBanderaEspaña)
                Return m_WindowMuestraBanderaEspaña
            End Get
            <Global.System.Diagnostics.DebuggerHidden()> _
            Set(ByVal value As WindowMuestraBanderaEspaña)
                If Object.ReferenceEquals(value, m_WindowMuestraBanderaEspaña) Then Return
                If value IsNot Nothing Then
                    Throw New ArgumentException("Property can only be set to Nothing")
                End If
                Me.Dispose__Instance__(m_WindowMuestraBanderaEspaña)
            End Set
        End Property
        <EditorBrowsable(EditorBrowsableState.Never)> Public m_WindowMuestraFotoJalvavel As WindowMuestraFotoJalvavel
        Public Property WindowMuestraFotoJalvavel() As WindowMuestraFotoJalvavel
            <Global.System.Diagnostics.DebuggerHidden()> _
            Get
                m_WindowMuestraFotoJalvavel = Create__Instance__(m_WindowMuestraFotoJalvavel)
                Return m_WindowMuestraFotoJalvavel
            End Get
            <Global.System.Diagnostics.DebuggerHidden()> _
            Set(ByVal value As WindowMuestraFotoJalvavel)
                If Object.ReferenceEquals(value, m_WindowMuestraFotoJalvavel) Then Return
                If value IsNot Nothing Then
                    Throw New ArgumentException("Property can only be set to Nothing")
                End If
                ' After this call the field is Nothing, so the next Get builds a new window.
                Me.Dispose__Instance__(m_WindowMuestraFotoJalvavel)
            End Set
        End Property
#End Region

        ''' <summary>
        ''' Turns a possibly empty cache field into a window: a cached instance is returned
        ''' untouched, while Nothing triggers construction of a new T under a per-thread guard that
        ''' detects re-entry for the same type. Example: reading MainWindow on a fresh thread finds
        ''' the table Nothing, creates it, records the MainWindow type, runs the constructor, then
        ''' removes the type again.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerHidden()> _
        Private Shared Function Create__Instance__(Of T As {New, Window})(ByVal instance As T) As T
            If instance Is Nothing Then
                If s_WindowBeingCreated IsNot Nothing Then
                    ' A key present for T means T's constructor is still running on this thread
                    ' and has asked for itself again through My.Windows.
                    If s_WindowBeingCreated.ContainsKey(GetType(T)) Then
                        Throw New InvalidOperationException("The window cannot be accessed via My.Windows from the Window constructor.")
                    End If
                Else
                    ' First window created on this thread, so the table does not exist yet.
                    s_WindowBeingCreated = New Hashtable
                End If
                ' Only the key matters; the stored value is Nothing. The check above ensures
                ' Hashtable.Add never sees a duplicate key here.
                s_WindowBeingCreated.Add(GetType(T), Nothing)
                Try
                    ' The returned window goes back to the caller, which stores it in its field;
                    ' the Finally still runs before the value leaves.
                    Return New T()
                Finally
                    ' Runs whether the constructor succeeds or throws, so a failed construction
                    ' does not leave T marked and block every later attempt with the re-entry
                    ' exception.
                    s_WindowBeingCreated.Remove(GetType(T))
                End Try
            Else
                ' A non-Nothing instance is returned as is, with no check that the window is still
                ' open.
                Return instance
            End If
        End Function

        ''' <summary>
        ''' ByRef lets the Nothing assignment reach the caller's field itself instead of a copy.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerHidden()> _
        Private Sub Dispose__Instance__(Of T As Window)(ByRef instance As T)
            instance = Nothing
        End Sub

        <Global.System.Diagnostics.DebuggerHidden()> _
        <EditorBrowsable(EditorBrowsableState.Never)> _
        Public Sub New()
            ' No state is set up here; all window fields start as Nothing and fill on first read.
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Equals, GetHashCode and ToString only delegate to the base class; the attribute hides
        ''' them from IntelliSense so the member list shows the window properties.
        ''' </summary>
        <EditorBrowsable(EditorBrowsableState.Never)> _
        Public Overrides Function Equals(ByVal o As Object) As Boolean
            Return MyBase.Equals(o)
        End Function
        <EditorBrowsable(EditorBrowsableState.Never)> _
        Public Overrides Function GetHashCode() As Integer
            Return MyBase.GetHashCode
        End Function
        <EditorBrowsable(EditorBrowsableState.Never)> _
        Friend Overloads Function [GetType]() As Global.System.Type
            Return GetType(MyWindows)
        End Function
        <EditorBrowsable(EditorBrowsableState.Never)> _
        Public Overrides Function ToString() As String
            ' Gives the base class's text for this instance.
            Return MyBase.ToString
        End Function
    End Class
End Module
End Namespace
