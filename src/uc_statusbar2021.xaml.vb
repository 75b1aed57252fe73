Imports System.Windows

''' <summary>
''' Lógica de interacción para UC_Wpf_StatusBar2021.xaml
''' </summary>
Partial Public Class UC_Wpf_StatusBar2021
    Private Const AÑO_VALOR_POR_DEFECTO As Integer = 2022

    ''' <summary>
    ''' Se elijen las propiedades del control.
    ''' Se llama después de la window yu el control inicializado, luego puede hacer cosas con el control
    ''' El Initialized salta la primera
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub UC_Initialized(sender As Object, e As EventArgs) Handles MyBase.Initialized
        VerticalAlignment = Windows.VerticalAlignment.Bottom
        VerticalContentAlignment = Windows.VerticalAlignment.Bottom
        HorizontalAlignment = Windows.HorizontalAlignment.Stretch
        HorizontalContentAlignment = Windows.HorizontalAlignment.Stretch
    End Sub

    ''' <summary>
    ''' Se cargan los controles
    ''' Se llama después del evento initialized
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub UC_Loaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded
        ' Re-run on load so the range reflects the year when the control appears.
        HacerTrabajo()
    End Sub


    Public Sub New()
        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        ZAñoCreacion = AÑO_VALOR_POR_DEFECTO
    End Sub


    ''' <summary>
    ''' Forwards to the inner StatusBar and hides the UserControl background.
    ''' </summary>
    Public Property Background As Media.Brush
        Get
            Return StatusBarQuadedex.Background
        End Get
        Set(value As Media.Brush)
            StatusBarQuadedex.Background = value
        End Set
    End Property

#Region "ZAñoCreacion"
    ''' <summary>
    ''' Dependency Property
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared ReadOnly ZAñoCreacionProperty As DependencyProperty = DependencyProperty.Register("ZAñoCreacion", GetType(Integer), GetType(UC_Wpf_StatusBar2021), New PropertyMetadata(0, New PropertyChangedCallback(AddressOf OnSomeTextPropertyChanged)))

    ''' <summary>
    ''' Text property which has a default value.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ZAñoCreacion As Integer
        Get
            ' 0 is the metadata default and means "not set"; the getter falls back to
            ' AÑO_VALOR_POR_DEFECTO and stores it.
            ZAñoCreacion = Convert.ToInt32(GetValue(ZAñoCreacionProperty))
            If ZAñoCreacion = 0 Then
                ZAñoCreacion = AÑO_VALOR_POR_DEFECTO
                SetValue(ZAñoCreacionProperty, AÑO_VALOR_POR_DEFECTO)
            End If
        End Get
        Set(value As Integer)
            SetValue(ZAñoCreacionProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Event handler. Called by TextProperty whenever its value is changed.
    ''' </summary>
    ''' <param name="target"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811")> _
    Private Shared Sub OnSomeTextPropertyChanged(target As DependencyObject, e As DependencyPropertyChangedEventArgs)
        ' acces control's properties using target parameter
        Dim control As UC_Wpf_StatusBar2021 = TryCast(target, UC_Wpf_StatusBar2021)
        ' acces control's properties using control variable
        control.ZAñoCreacion = CType(e.NewValue, Integer)
        control.HacerTrabajo()
    End Sub
#End Region

    Private Sub HacerTrabajo()
        ' Pads to at least four digits, e.g. 7 gives "0007"; longer values are not cut.
        StatusBarTextoAñoCreacion.Text = [String].Format("{0,4:0000}", ZAñoCreacion)
        ' Cleared first so a stale range does not remain when the creation year is changed to the
        ' current year or later.
        StatusBarTextoAñoActual.Text = [String].Empty
        If DateTime.Now.Year > ZAñoCreacion Then
            ' Only for a later current year, e.g. creation 2022 in 2023 shows "2022" and "- 2023".
            StatusBarTextoAñoActual.Text = [String].Format("- {0,4:0000}", DateTime.Now.Year)
        End If
    End Sub

    Private Sub StatusBarImagen_MouseDown(sender As Object, e As Input.MouseButtonEventArgs)
        ' A new window per click; ShowDialog blocks this control's window until it is closed.
        Dim datos As New WindowMuestraBanderaEspaña
        datos.WindowStartupLocation = WindowStartupLocation.CenterScreen
        datos.Topmost = True
        datos.ShowDialog()
        datos.Close()
    End Sub
End Class
