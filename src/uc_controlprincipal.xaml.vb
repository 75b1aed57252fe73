' Collects a year, an output target and a calendar kind from its inputs, then either shows the
' calendar as text in Notepad or prints it as a fixed document. The accept and cancel presses from
' the embedded button control are handled here, raised again as this control's own bubbling routed
' events, and then marked handled. On accept, ZAccionBotonAceptar reads the inputs and calls one
' of six output routines. Each output routine catches any exception and shows its message in
' Notepad instead of letting it propagate.
Imports System
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports Wpf_UC_Libreria_2020
Imports HerramientaCalendarios2022.Util.Conversiones
Imports Dll_Wpf_UC_Libreria_2020.Util.Lanzar

Class UC_ControlPrincipal
#Region "DECLARACIONES DE AMBITO DE CLASE"
    ''' <summary>
    ''' Output targets. ZAccionBotonAceptar starts from Notepad and switches to the printer only
    ''' when that radio button is checked.
    ''' </summary>
    Private Enum DondeImprimoE
        Notepad
        Impresora
    End Enum
    Private Enum DocumentoQueImprimoE
        TodoElAño
        UnMes
        DoceMeses
    End Enum
#End Region

    Public Sub New()

        ' Llamada necesaria por el diseñador.
        Me.InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().'
    End Sub

#Region "Z-EVENTO-BotonAceptarPulsado"
    ''' <summary>
    ''' Registered once for the type as a bubbling routed event, so any ancestor element can listen
    ''' for the accept press.
    ''' </summary>
    Private Shared ReadOnly ZBotonAceptarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonAceptarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_ControlPrincipal))

    ''' <summary>
    ''' Handlers are kept by the routed-event system through AddHandler and RemoveHandler. The
    ''' RaiseEvent block is empty, so the event is raised through OnBotonAceptarPulsado.
    ''' </summary>
    Public Custom Event ZBotonAceptarPulsado As System.Windows.RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(ZBotonAceptarPulsadoEventArgs, value)
        End AddHandler

        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonAceptarPulsadoEventArgs, value)
        End RemoveHandler

        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' The event is raised with this control as its source and then bubbles through its parents.
    ''' </summary>
    Protected Sub OnBotonAceptarPulsado()
        Me.RaiseEvent(New System.Windows.RoutedEventArgs(ZBotonAceptarPulsadoEventArgs))
    End Sub
#End Region


#Region "Z-EVENTO-BotonCancelarPulsado"
    ''' <summary>
    ''' Same pattern as the accept event, applied to the cancel press.
    ''' </summary>
    Private Shared ReadOnly ZBotonCancelarPulsadoEventArgs As RoutedEvent = EventManager.RegisterRoutedEvent("ZBotonCancelarPulsado", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(UC_ControlPrincipal))

    Public Custom Event ZBotonCancelarPulsado As System.Windows.RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(ZBotonCancelarPulsadoEventArgs, value)
        End AddHandler

        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(ZBotonCancelarPulsadoEventArgs, value)
        End RemoveHandler

        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
        End RaiseEvent
    End Event

    Protected Sub OnBotonCancelarPulsado()
        Me.RaiseEvent(New System.Windows.RoutedEventArgs(ZBotonCancelarPulsadoEventArgs))
    End Sub
#End Region

    ''' <summary>
    ''' Listeners receive this control's event before any output is generated, and only then does
    ''' the accept action run. Marking the inner event handled keeps ordinary ancestor handlers from
    ''' also reacting to the inner control's press.
    ''' </summary>
    Private Sub ControlBotonesAceptarCancelar_ZBotonAceptarPulsado(sender As Object, e As RoutedEventArgs) Handles ControlBotonesAceptarCancelar.ZBotonAceptarPulsado
        ' > LANZAR EL EVENTO CONTROLADO
        Me.OnBotonAceptarPulsado()

        ZAccionBotonAceptar()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Cancel only raises this control's event and marks the inner one handled. No input is reset
    ''' here.
    ''' </summary>
    Private Sub ControlBotonesAceptarCancelar_ZBotonCancelarPulsado(sender As Object, e As RoutedEventArgs) Handles ControlBotonesAceptarCancelar.ZBotonCancelarPulsado
        ' > LANZAR EL EVENTO CONTROLADO
        Me.OnBotonCancelarPulsado()
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Parameters are read from the inputs, then a nested Select picks the routine by target and
    ''' kind. For example, year 2024 with the printer and one-month buttons checked and March in the
    ''' combo gives paramMes 3 and a call to Imprimo_UnMes_EnImpresora(2024, 3). If both month
    ''' options read as checked, the later check wins and the kind becomes DoceMeses.
    ''' </summary>
    Public Sub ZAccionBotonAceptar()
        ' Returns without doing anything when the named XAML elements do not exist yet.
        If ControlUpDownAños Is Nothing Then Exit Sub

        Dim QueImprimo As DocumentoQueImprimoE

        'parametros para los calendarios 1,2,3,4
        Dim paramAño As Integer = Me.ControlUpDownAños.ZValue

        'parametrod de salida
        Dim DondeImprimo As DondeImprimoE = DondeImprimoE.Notepad

        ' IsChecked is a nullable Boolean, and If treats Nothing as False, so an indeterminate
        ' state keeps Notepad as the target.
        If Me.RadioButtonImprimirEnImpresora.IsChecked Then
            DondeImprimo = DondeImprimoE.Impresora
        End If


        'parametros para imprimir un solo mes    
        Dim paramMes As Integer = 0
        QueImprimo = DocumentoQueImprimoE.TodoElAño

        If Me.RadioButtonImprimirCalendariounMes.IsChecked Then
            QueImprimo = DocumentoQueImprimoE.UnMes
            'Me necesitamos pasar el numero 1,2,3...12
            Dim elNombreMes As NombreMesCompletoE = Me.ComboBoxLosMesesDelAño.ZValorToCampoEnumerado
            Dim strNombre As String = elNombreMes.ToString
            Dim objConverter As New Util.Conversiones.NumeroMesToNombreMesConverter
            ' The combo's month name is turned back into its month number. paramMes stays 0 unless
            ' one month is chosen; None keeps 0, which the output routine reports as out of range.
            If elNombreMes <> NombreMesCompletoE.None Then paramMes = objConverter.ConvertBack(strNombre)
        End If

        If Me.RadioButtonImprimirCalendarioDoceMeses.IsChecked Then
            QueImprimo = DocumentoQueImprimoE.DoceMeses
        End If

        ' ZZZ escojo que imprimir
        Select Case DondeImprimo '
            Case = DondeImprimoE.Notepad

                Select Case QueImprimo
                    Case = DocumentoQueImprimoE.TodoElAño
                        Imprimo_TodoElAño_EnNotePad(paramAño)
                    Case = DocumentoQueImprimoE.UnMes
                        Imprimo_UnMes_EnNotePad(paramAño, paramMes)
                    Case = DocumentoQueImprimoE.DoceMeses
                        ' paramMes is passed here, but the routine loops over all twelve months
                        ' itself.
                        Imprimo_DoceMes_EnNotePad(paramAño, paramMes)
                End Select

            Case = DondeImprimoE.Impresora
                Select Case QueImprimo
                    Case = DocumentoQueImprimoE.TodoElAño
                        Imprimo_TodoElAño_EnImpresora(paramAño)
                    Case = DocumentoQueImprimoE.UnMes
                        Imprimo_UnMes_EnImpresora(paramAño, paramMes)
                    Case = DocumentoQueImprimoE.DoceMeses
                        ' The twelve-month printout needs only the year.
                        Imprimo_DoceMeses_EnImpresora(paramAño)
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Restores the defaults: the current year, Notepad, the whole-year calendar, the first combo
    ''' item and an enabled accept button.
    ''' </summary>
    Public Sub ZClear()
        ControlUpDownAños.ZValue = DateTime.Now.Year
        RadioButtonImprimirEnNotepad.IsChecked = True
        RadioButtonImprimirEnImpresora.IsChecked = False
        RadioButtonImprimirCalendarioAnual.IsChecked = True
        RadioButtonImprimirCalendariounMes.IsChecked = False
        RadioButtonImprimirCalendarioDoceMeses.IsChecked = False
        ComboBoxLosMesesDelAño.SelectedIndex = 0
        ControlBotonesAceptarCancelar.ZBotonAceptarIsEnabled = True
    End Sub

    ''' <summary>
    ''' Using disposes the generator even when GetCalendario throws. The catch then shows the error
    ''' message in Notepad, so no exception reaches the button handler.
    ''' </summary>
    Private Sub Imprimo_TodoElAño_EnNotePad(paramAño As Integer)
        Try
            Using ITU = New GeneradorCalendarios
                Dim textoParaNotepad As String = ITU.GetCalendario(paramAño)
                WpfLanzarNotepad.MostarTextoToNotePad(textoParaNotepad)
            End Using
        Catch ex As Exception
            WpfLanzarNotepad.MostarTextoToNotePad(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' All printing happens inside ImprimeComoFixedDocument. Any exception message is shown in
    ''' Notepad instead.
    ''' </summary>
    Private Sub Imprimo_TodoElAño_EnImpresora(paramAño As Integer)
        Try
            Using IT As New ImpresionCalendarioAnualFixedDocument

                IT.ImprimeComoFixedDocument(paramAño)
            End Using

        Catch ex As Exception
            WpfLanzarNotepad.MostarTextoToNotePad(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The month number is passed on as received, so a 0 left by the combo reaches the generator
    ''' unchanged.
    ''' </summary>
    Private Sub Imprimo_UnMes_EnNotePad(paramAño As Integer, paramMes As Integer)
        Try
            Using ITU = New GeneradorCalendarios
                Dim textoParaNotepad As String = ITU.GeneraCalendarioMensualUnaHojaMensualAsArrayCadena(paramAño, paramMes)
                WpfLanzarNotepad.MostarTextoToNotePad(textoParaNotepad)
            End Using
        Catch ex As Exception
            WpfLanzarNotepad.MostarTextoToNotePad(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the Notepad month routine, but the month is printed as a fixed document.
    ''' </summary>
    Private Sub Imprimo_UnMes_EnImpresora(paramAño As Integer, paramMes As Integer)
        Try
            Using IT As New ImpresionAgendaUnMesesFixedDocument
                IT.ImprimeComoFixedDocument(paramAño, paramMes)
            End Using
        Catch ex As Exception
            WpfLanzarNotepad.MostarTextoToNotePad(ex.Message)
        End Try
    End Sub

    Private Sub Imprimo_DoceMes_EnNotePad(paramAño As Integer, paramMes As Integer)
        Try
            Using ITU = New GeneradorCalendarios
                Dim textoParaNotepad As String = String.Empty
                ' The sheets for months 1 through 12 are appended in order into one string, so a
                ' single Notepad window shows the whole year month by month.
                For numeroMes As Integer = 1 To 12
                    textoParaNotepad &= ITU.GeneraCalendarioMensualUnaHojaMensualAsArrayCadena(paramAño, numeroMes)
                Next
                WpfLanzarNotepad.MostarTextoToNotePad(textoParaNotepad)
            End Using
        Catch ex As Exception
            WpfLanzarNotepad.MostarTextoToNotePad(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Only the year is passed, and the printed document itself covers all twelve months.
    ''' </summary>
    Private Sub Imprimo_DoceMeses_EnImpresora(paramAño As Integer)
        Try
            Using IT As New ImpresionAgendaDoceMesesFixedDocument

                IT.ImprimeComoFixedDocument(paramAño)
            End Using

        Catch ex As Exception
            WpfLanzarNotepad.MostarTextoToNotePad(ex.Message)
        End Try
    End Sub
End Class
