Imports System.Windows

''' <summary>
''' Ventana principal: el control de calendarios, la barra de estado y los menús.
''' </summary>
Class MainWindow
    ''' <summary>
    ''' Built with this window passed in and kept for the window's whole life. Every handler in the
    ''' help-menu region forwards to it, and MainWindow_Closed disposes it.
    ''' </summary>
    Private ReadOnly menuAyuda As New WpfMenuAyuda(Me)

    ''' <summary>
    ''' ZClear pone el año actual y habilita Aceptar, que empieza deshabilitado.
    ''' </summary>
    Private Sub MainWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' This is called from the Loaded handler, so it runs after the XAML tree has been built
        ' and laid out.
        ControlPrincipal.ZClear()
    End Sub

    Private Sub MainWindow_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' Closed is raised once the window is gone. The help menu items belong to this window, so
        ' none of their handlers can reach menuAyuda after it is disposed here.
        menuAyuda.Dispose()
    End Sub

    ''' <summary>
    ''' Cancel on the calendar control closes the whole window, which in turn raises Closed and
    ''' releases menuAyuda.
    ''' </summary>
    Private Sub ControlPrincipal_ZBotonCancelarPulsado(sender As Object, e As RoutedEventArgs) Handles ControlPrincipal.ZBotonCancelarPulsado
        Close()
    End Sub

    Private Sub MenuHerramientasOpciones_Click(sender As Object, e As RoutedEventArgs) Handles MenuHerramientasOpciones.Click
        ' Setting Owner ties the options dialog to this window. ShowDialog then blocks this
        ' handler until the dialog is closed.
        Dim ventanaOpciones As New WindowHerramientasOpcionesNoHayOpciones With {.Owner = Me}
        ventanaOpciones.ShowDialog()
    End Sub

#Region "Menú Ayuda"
    ''' <summary>
    ''' Each help item only forwards to the matching WpfMenuAyuda member, so any change in behaviour
    ''' belongs there and not in these handlers.
    ''' </summary>
    Private Sub MenuAyudaContenidos_Click(sender As Object, e As RoutedEventArgs) Handles MenuAyudaContenidos.Click
        menuAyuda.AccionMenuAyudaContenidos()
    End Sub

    Private Sub MenuAyudaWikipedia_Click(sender As Object, e As RoutedEventArgs) Handles MenuAyudaWikipedia.Click
        menuAyuda.AccionMenuAyudaWikypedia()
    End Sub

    Private Sub MenuAyudaLicencia_Click(sender As Object, e As RoutedEventArgs) Handles MenuAyudaLicencia.Click
        menuAyuda.AccionMenuAyudaLicencia()
    End Sub

    Private Sub MenuAyudaSoporteTecnico_Click(sender As Object, e As RoutedEventArgs) Handles MenuAyudaSoporteTecnico.Click
        menuAyuda.AccionMenuAyudaSoporteTecnico()
    End Sub

    Private Sub MenuAyudaAcercaDe_Click(sender As Object, e As RoutedEventArgs) Handles MenuAyudaAcercaDe.Click
        menuAyuda.AccionMenuAyudaAcercaDe()
    End Sub

    Private Sub MenuAyudaInformarError_Click(sender As Object, e As RoutedEventArgs) Handles MenuAyudaInformarError.Click
        menuAyuda.AccionMenuAyudaInformarError()
    End Sub

    Private Sub MenuAyudaInformacionDelSistema_Click(sender As Object, e As RoutedEventArgs) Handles MenuAyudaInformacionDelSistema.Click
        ' From here on, the items start Windows tools through the WpfLanzar members of
        ' WpfMenuAyuda instead of its Accion members.
        menuAyuda.WpfLanzarAyudaHerramientaInformacionDelSistema()
    End Sub

    Private Sub MenuAyudaMonitorDeRecursos_Click(sender As Object, e As RoutedEventArgs) Handles MenuAyudaMonitorDeRecursos.Click
        menuAyuda.WpfLanzarAyudaHerramientaMonitorDeRecursos()
    End Sub

    Private Sub MenuAyudaMonitorDeRendimiento_Click(sender As Object, e As RoutedEventArgs) Handles MenuAyudaMonitorDeRendimiento.Click
        menuAyuda.WpfLanzarAyudaHerramientaMonitorDeRendimiento()
    End Sub

    Private Sub MenuAyudaPanelDeControl_Click(sender As Object, e As RoutedEventArgs) Handles MenuAyudaPanelDeControl.Click
        menuAyuda.WpfLanzarAyudaHerramientaPanelDeControl()
    End Sub

    Private Sub MenuAyudaSimboloDelSistema_Click(sender As Object, e As RoutedEventArgs) Handles MenuAyudaSimboloDelSistema.Click
        menuAyuda.WpfLanzarAyudaHerramientaSimboloDelSistema()
    End Sub

    Private Sub MenuAyudaVersionWindows_Click(sender As Object, e As RoutedEventArgs) Handles MenuAyudaVersionWindows.Click
        menuAyuda.WpfLanzarAyudaHerramientaVersionWindows()
    End Sub

    Private Sub MenuAyudaDiagnosticoDirectX_Click(sender As Object, e As RoutedEventArgs) Handles MenuAyudaDiagnosticoDirectX.Click
        menuAyuda.WpfLanzarAyudaHerramientaDiagnosticoDirectX()
    End Sub
#End Region
End Class
