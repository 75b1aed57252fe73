Imports System.Windows

''' <summary>
''' Lógica de interacción para UC_StatusBar.xaml
''' </summary>
Partial Public Class UC_StatusBar2018
    Private Const campo_AÑO_CREACION As Integer = 2018

    '''<summary>
    '''Dependency Property
    '''</summary>
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1013")> _
        Public Shared ReadOnly ZAñoCreacionProperty As DependencyProperty = DependencyProperty.Register("ZAñoCreacion", GetType(Integer), GetType(UC_StatusBar2018), New PropertyMetadata(0, New PropertyChangedCallback(AddressOf OnSomeTextPropertyChanged)))

    Public Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

    End Sub

    ''' <summary>
    ''' Se elijen las propiedades del control.
    ''' Se llama después de la window yu el control inicializado, luego puede hacer cosas con el control
    ''' El Initialized salta la primera
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub UC_Initialized(sender As Object, e As EventArgs) Handles MyBase.Initialized
        ' Initialized runs after the markup where the control is placed has been applied, so these
        ' values replace any alignment given there and keep the bar docked at the bottom, full
        ' width.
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
        ' The text is built on each load, so the current year is read when the control appears,
        ' not at construction.
        StatusBarNombreQuadedex.Content = GetText
    End Sub

    '''<summary>
    '''Text property which has a default value.
    '''</summary>
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1013")> _
        Public Property ZAñoCreacion As Integer
        Get
            ' A stored 0 is the metadata default and means "not set": the getter falls back to
            ' campo_AÑO_CREACION and writes it back, which raises OnSomeTextPropertyChanged once.
            ZAñoCreacion = Convert.ToInt32(GetValue(ZAñoCreacionProperty))
            If ZAñoCreacion = 0 Then
                ZAñoCreacion = campo_AÑO_CREACION
                SetValue(ZAñoCreacionProperty, campo_AÑO_CREACION)
            End If
        End Get
        Set(value As Integer)
            SetValue(ZAñoCreacionProperty, value)
        End Set
    End Property

    '''<summary>
    '''Event handler. Called by TextProperty whenever its value is changed.
    '''</summary>
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811")> _
    Private Shared Sub OnSomeTextPropertyChanged(target As DependencyObject, e As DependencyPropertyChangedEventArgs)
        ' acces control's properties using target parameter
        Dim control As UC_StatusBar2018 = TryCast(target, UC_StatusBar2018)
        ' acces control's properties using control variable
        control.ZAñoCreacion = CType(e.NewValue, Integer)
        control.Reset()
    End Sub

    ''' <summary>
    ''' Rebuilds the label from the year and the clock, replacing any text written through Content.
    ''' </summary>
    Public Sub Reset()
        StatusBarNombreQuadedex.Content = GetText
    End Sub

    ''' <summary>
    ''' Writes only the label, not the UserControl content; Loaded, Reset and a new ZAñoCreacion
    ''' overwrite whatever is set here.
    ''' </summary>
    Public Property Content As String
        Get
            Return Convert.ToString(StatusBarNombreQuadedex.Content)
        End Get
        Set(value As String)
            StatusBarNombreQuadedex.Content = value
        End Set
    End Property

    ''' <summary>
    ''' Computed on every read from DateTime.Now, so two reads across a year change can differ.
    ''' </summary>
    Public ReadOnly Property GetText As String
        Get
            Return ResetTextoBarra()
        End Get
    End Property

    Private Function ResetTextoBarra() As String
        Dim culture As IFormatProvider = Globalization.CultureInfo.CurrentCulture
        Dim cadena As String = String.Empty
        ' The writer and both year strings use the current culture, so digits follow the user's
        ' regional settings.
        Using sw As New System.IO.StringWriter(culture)
            ' A range is shown only when the current year is later, e.g. creation 2018 in 2022
            ' gives "2018 - 2022"; an equal or future creation year shows that year alone.
            If DateTime.Now.Year > ZAñoCreacion Then
                cadena = " © Carlos 'cr77' Ruiz Olmedo {0} - {1} "
                sw.Write(cadena, ZAñoCreacion.ToString(culture), DateTime.Now.Year.ToString(culture))
            Else
                cadena = " © Carlos 'cr77' Ruiz Olmedo {0} "
                sw.Write(cadena, ZAñoCreacion.ToString(culture))
            End If
            sw.Flush()
            Return sw.ToString
        End Using
    End Function
End Class
