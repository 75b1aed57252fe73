Imports System.Windows

''' <summary>
''' Lógica de interacción para UC_Wpf_BotonesAceptarCancelar.xaml
''' </summary>
Partial Public Class UC_Wpf_BotonesAceptarCancelar


    Public Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

    End Sub




#Region "ZBotonAceptarPulsado"

    ''' <summary>
    ''' Bubble lets a containing window handle the event with a handler on itself.
    ''' </summary>
    Private Shared ReadOnly ZBotonAceptarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonAceptarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_Wpf_BotonesAceptarCancelar))

    ''' <summary>
    ''' Evento para notificar pulsaciones sobre boton Aceptar
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Custom Event ZBotonAceptarPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            ' Handlers are kept in the routed event store, so the empty RaiseEvent block does
            ' nothing; raise through OnBotonAceptarPulsado.
            Me.AddHandler(ZBotonAceptarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonAceptarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Evento para notificar pulsaciones sobre boton Aceptar
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub OnBotonAceptarPulsado()
        ' The source of the raised event is this control, not the inner button.
        Me.RaiseEvent(New RoutedEventArgs(ZBotonAceptarPulsadoEventArgs))
    End Sub
#End Region

#Region "ZBotonCancelarPulsadoEventArgs"

    Private Shared ReadOnly ZBotonCancelarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonCancelarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_Wpf_BotonesAceptarCancelar))

    ''' <summary>
    ''' Evento para notificar pulsaciones sobre boton Cancelar
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Custom Event ZBotonCancelarPulsado As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            ' As with Aceptar, the empty RaiseEvent block does nothing; raise through
            ' OnBotonCancelarPulsado.
            Me.AddHandler(ZBotonCancelarPulsadoEventArgs, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonCancelarPulsadoEventArgs, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Evento para notificar pulsaciones sobre boton Cancelar
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub OnBotonCancelarPulsado()
        Me.RaiseEvent(New RoutedEventArgs(ZBotonCancelarPulsadoEventArgs))
    End Sub

#End Region

#Region "ZBotonAceptarIsEnabled"
    ''' <summary>
    ''' Dependencia de movimiento de datos
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared ReadOnly ZBotonAceptarIsEnabledProperty As DependencyProperty = DependencyProperty.Register("ZBotonAceptarIsEnabled", GetType(Boolean), GetType(UC_Wpf_BotonesAceptarCancelar), New PropertyMetadata(False, New PropertyChangedCallback(AddressOf OnZBotonAceptarIsEnabledChanged)))

    ''' <summary>
    ''' Solicitud y movimiento de datos
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ZBotonAceptarIsEnabled As Boolean
        Get
            ' CanExecute reads this value, so with the default False the Save command, the Aceptar
            ' button and Enter through IsDefault stay unavailable until it is set True.
            Return Convert.ToBoolean(GetValue(ZBotonAceptarIsEnabledProperty))
        End Get
        Set(value As Boolean)
            SetValue(ZBotonAceptarIsEnabledProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Manejador de dependencia de movimiento de datos
    ''' </summary>
    ''' <param name="target"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811")>
    Private Shared Sub OnZBotonAceptarIsEnabledChanged(target As DependencyObject, e As DependencyPropertyChangedEventArgs)
        ' acces control's properties using target parameter
        Dim control As UC_Wpf_BotonesAceptarCancelar = TryCast(target, UC_Wpf_BotonesAceptarCancelar)
        ' acces control's properties using control variable
        control.ButtonAceptar.IsEnabled = CType(e.NewValue, Boolean)
    End Sub

#End Region

    ''' <summary>
    ''' Cambio en boton aceptar
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ButtonAceptar_IsEnabledChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles ButtonAceptar.IsEnabledChanged
        ' Mirrors the button state back; the property callback sets the same value on the button,
        ' and unchanged values raise no further change, so the two do not loop. A state inherited
        ' from a disabled parent, which disables this control first, is not mirrored.
        If Me.IsEnabled Then ZBotonAceptarIsEnabled = CType(e.NewValue, Boolean)
    End Sub

    ''' <summary>
    ''' Comando principal para Aceptar
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BotonAceptarCmd_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        ' Reached by a click, by Enter through IsDefault, or by Ctrl+S while focus is inside this
        ' control.
        OnBotonAceptarPulsado()
    End Sub

    ''' <summary>
    ''' Manejador para pode ejecutar o no el comando
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BotonAceptarCmd_CanExecute(sender As Object, e As Input.CanExecuteRoutedEventArgs)
        e.CanExecute = ZBotonAceptarIsEnabled
    End Sub

    ''' <summary>
    ''' Comando para cerrar
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BotonCloseCmd_Executed(sender As Object, e As Input.ExecutedRoutedEventArgs)
        ' The Close binding has an Executed handler but no CanExecute handler, so it is always
        ' available, including through Esc via IsCancel.
        OnBotonCancelarPulsado()
    End Sub

End Class
