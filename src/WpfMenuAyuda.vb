' Carries out the actions of a WPF help menu for an optional parent window. Help windows open
' modally through one helper that makes the parent their owner when there is one. Other actions
' open a fixed web address or start a bug report. The system-tool actions each call a launcher
' that returns a ValidationResult and show any failure in an error box. A shared flag makes the
' help sound play only the first time contents are opened in the process, and Dispose drops the
' reference to the parent.
Option Explicit On
Imports System.Windows
Imports System.Windows.Controls
Imports Dll_Wpf_UC_Libreria_2020.LayerAccesoDatos
Imports Dll_Wpf_UC_Libreria_2020.Util

Friend NotInheritable Class WpfMenuAyuda
    Implements IDisposable

    ''' <summary>
    ''' Shared across all instances, so the sound plays once per process, not once per menu object.
    ''' </summary>
    Private Shared SEMAFORO_SUENA_HELP As Boolean = True

    Private Property Owner As Window = Nothing

    Public Sub New(paramVentanaPadre As Window)
        Owner = paramVentanaPadre
    End Sub
    ''' <summary>
    ''' ShowDialog blocks until the user closes the window. A Nothing argument is ignored, and a
    ''' missing Owner leaves the window unowned.
    ''' </summary>
    Private Sub AccionLanzaVentana(paramVentanaQueSeMuestra As Window)
        If paramVentanaQueSeMuestra IsNot Nothing Then
            With paramVentanaQueSeMuestra
                If Owner IsNot Nothing Then
                    .Owner = Owner
                End If
                .ShowDialog()
                .Close()
            End With

        End If
    End Sub
    ''' <summary>
    ''' The flag is cleared before playback starts, so a playback that throws is not tried again on
    ''' later calls.
    ''' </summary>
    Friend Sub AccionMenuAyudaContenidos()
        If (SEMAFORO_SUENA_HELP) Then
            SEMAFORO_SUENA_HELP = False
            Using reproductorSonido As New ReproducirSonidoHelp
                reproductorSonido.ExecuteTrabajo()
            End Using
        End If
        Dim ventanaAyuInformacionContenidos As New WindowAyudaContenidos
        AccionLanzaVentana(ventanaAyuInformacionContenidos)
    End Sub
    ''' <summary>
    ''' Hands the fixed address to Process.Start with no arguments, so the system opens it, usually
    ''' in the default browser.
    ''' </summary>
    Friend Sub AccionMenuAyudaWikypedia()
        ' Damos acceso al usuario de wikipedia
        System.Diagnostics.Process.Start("https://es.wikipedia.org/", Nothing)
    End Sub
    Friend Sub AccionMenuAyudaLicencia()
        AccionLanzaVentana(New WindowAyudaLicencia)
    End Sub
    Friend Sub AccionMenuAyudaSoporteTecnico()
        AccionLanzaVentana(New WindowAyudaSiHaySoporteTecnico)
    End Sub
    Friend Sub AccionMenuAyudaAcercaDe()
        AccionLanzaVentana(New WindowAyudaAcercaDe)
    End Sub
    Friend Sub AccionMenuAyudaInformarError()
        Lanzar.WpfLanzarCorreoInformarDeUnBug.InformarDeUnBug()
    End Sub

    ''' <summary>
    ''' Each launcher reports its result as a ValidationResult. On failure, ErrorContent is expected
    ''' to be set, since calling ToString on Nothing would throw; the same pattern repeats for every
    ''' tool below.
    ''' </summary>
    Public Sub WpfLanzarAyudaHerramientaInformacionDelSistema()
        Dim ventanaValidacion As ValidationResult = Lanzar.WpfLanzarAyudaHerramientaInformacionDelSistema.TryLanzarAyudaHerramienta()
        If Not ventanaValidacion.IsValid Then
            AuxiliarMensajeBox(ventanaValidacion.ErrorContent.ToString())
        End If

    End Sub
    Public Sub WpfLanzarAyudaHerramientaMonitorDeRecursos()

        Dim ventanaValidacion As ValidationResult = Lanzar.WpfLanzarAyudaHerramientaMonitorDeRecursos.TryLanzarAyudaHerramienta()
        If Not ventanaValidacion.IsValid Then
            AuxiliarMensajeBox(ventanaValidacion.ErrorContent.ToString())
        End If

    End Sub

    Public Sub WpfLanzarAyudaHerramientaMonitorDeRendimiento()
        Dim ventanaValidacion As ValidationResult = Lanzar.WpfLanzarAyudaHerramientaMonitorDeRendimiento.TryLanzarAyudaHerramienta()
        If Not ventanaValidacion.IsValid Then
            AuxiliarMensajeBox(ventanaValidacion.ErrorContent.ToString())
        End If

    End Sub

    Public Sub WpfLanzarAyudaHerramientaPanelDeControl()
        Dim ventanaValidacion As ValidationResult = Lanzar.WpfLanzarAyudaHerramientaPanelDeControl.TryLanzarAyudaHerramienta()
        If Not ventanaValidacion.IsValid Then
            AuxiliarMensajeBox(ventanaValidacion.ErrorContent.ToString())
        End If
    End Sub
    Public Sub WpfLanzarAyudaHerramientaSimboloDelSistema()
        Dim ventanaValidacion As ValidationResult = Lanzar.WpfLanzarAyudaHerramientaSimboloDelSistema.TryLanzarAyudaHerramienta()
        If Not ventanaValidacion.IsValid Then
            AuxiliarMensajeBox(ventanaValidacion.ErrorContent.ToString())
        End If
    End Sub
    Public Sub WpfLanzarAyudaHerramientaVersionWindows()
        Dim ventanaValidacion As ValidationResult = Lanzar.WpfLanzarAyudaHerramientaVersionWindows.TryLanzarAyudaHerramienta()
        If Not ventanaValidacion.IsValid Then
            AuxiliarMensajeBox(ventanaValidacion.ErrorContent.ToString())
        End If
    End Sub
    Public Sub WpfLanzarAyudaHerramientaDiagnosticoDirectX()
        Dim ventanaValidacion As ValidationResult = Lanzar.WpfLanzarAydaHerrDiagnosticoDirectX.TryLanzarAyudaHerramienta()
        If Not ventanaValidacion.IsValid Then
            AuxiliarMensajeBox(ventanaValidacion.ErrorContent.ToString())
        End If
    End Sub

    ''' <summary>
    ''' Frames the text between a "Descripción" heading and an "/Eof" line and shows it in a modal
    ''' error box with only an OK button; the button result is not used.
    ''' </summary>
    Private Sub AuxiliarMensajeBox(paramMensaje As String)
        Dim msg As String = String.Empty
        Using sw As New System.IO.StringWriter
            sw.WriteLine("Descripción  : ")
            sw.WriteLine(paramMensaje)
            sw.WriteLine("/Eof")
            sw.Flush()
            msg = sw.ToString()
        End Using
        Dim caption As String = "Problema"
        Dim buttons As MessageBoxButton = MessageBoxButton.OK
        Dim icon As MessageBoxImage = MessageBoxImage.Error
        Dim defaultResult As MessageBoxResult = MessageBoxResult.OK
        Dim options As MessageBoxOptions = MessageBoxOptions.None
        Dim resultado As MessageBoxResult = MessageBox.Show(msg, caption, buttons, icon, defaultResult, options)

    End Sub


#Region "IDisposable Support"
    Private _disposedValue As Boolean

    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return _disposedValue
        End Get
    End Property


    ''' <summary>
    ''' The only cleanup is releasing the parent window reference; later calls do nothing once the
    ''' flag is set.
    ''' </summary>
    Protected Sub Dispose(quienMeLLama As Boolean)
        If Not _disposedValue Then
            _disposedValue = True
            If quienMeLLama Then
                If Owner IsNot Nothing Then
                    Owner = Nothing
                End If
            End If
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
