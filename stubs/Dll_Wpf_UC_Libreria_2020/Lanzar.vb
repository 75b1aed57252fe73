' Stand-in for the Util.Lanzar part of the maker's helper library Dll_Wpf_UC_Libreria_2020:
' starts Notepad, a new mail and the Windows tools that the help menu offers.
Imports System.Diagnostics
Imports System.IO
Imports System.Windows.Controls

Namespace Util.Lanzar

''' <summary>
''' Escribe el texto en un fichero .txt temporal y lo abre en el Bloc de notas.
''' </summary>
Public NotInheritable Class WpfLanzarNotepad
    Public Shared Sub MostarTextoToNotePad(texto As String)
        Dim nombreFichero As String = Path.ChangeExtension(Path.GetTempFileName(), ".txt")
        File.WriteAllText(nombreFichero, texto)
        Process.Start("notepad.exe", """" & nombreFichero & """")
    End Sub
End Class

''' <summary>
''' Abre un correo nuevo para informar de un error.
''' </summary>
Public NotInheritable Class WpfLanzarCorreoInformarDeUnBug
    Public Shared Sub InformarDeUnBug()
        Process.Start("mailto:contacto@calendarios.example?subject=Informar%20de%20un%20error")
    End Sub
End Class

Friend Module LanzadorHerramientas
    ''' <summary>
    ''' Arranca la herramienta; si no arranca, el resultado no es válido y lleva el motivo.
    ''' </summary>
    Friend Function TryLanzarAyudaHerramienta(programa As String) As ValidationResult
        Try
            Process.Start(programa)
            Return ValidationResult.ValidResult
        Catch ex As Exception
            Return New ValidationResult(False, String.Format("No se puede arrancar {0}: {1}", programa, ex.Message))
        End Try
    End Function
End Module

Public NotInheritable Class WpfLanzarAyudaHerramientaInformacionDelSistema
    Public Shared Function TryLanzarAyudaHerramienta() As ValidationResult
        Return LanzadorHerramientas.TryLanzarAyudaHerramienta("msinfo32.exe")
    End Function
End Class

Public NotInheritable Class WpfLanzarAyudaHerramientaMonitorDeRecursos
    Public Shared Function TryLanzarAyudaHerramienta() As ValidationResult
        Return LanzadorHerramientas.TryLanzarAyudaHerramienta("resmon.exe")
    End Function
End Class

Public NotInheritable Class WpfLanzarAyudaHerramientaMonitorDeRendimiento
    Public Shared Function TryLanzarAyudaHerramienta() As ValidationResult
        Return LanzadorHerramientas.TryLanzarAyudaHerramienta("perfmon.exe")
    End Function
End Class

Public NotInheritable Class WpfLanzarAyudaHerramientaPanelDeControl
    Public Shared Function TryLanzarAyudaHerramienta() As ValidationResult
        Return LanzadorHerramientas.TryLanzarAyudaHerramienta("control.exe")
    End Function
End Class

Public NotInheritable Class WpfLanzarAyudaHerramientaSimboloDelSistema
    Public Shared Function TryLanzarAyudaHerramienta() As ValidationResult
        Return LanzadorHerramientas.TryLanzarAyudaHerramienta("cmd.exe")
    End Function
End Class

Public NotInheritable Class WpfLanzarAyudaHerramientaVersionWindows
    Public Shared Function TryLanzarAyudaHerramienta() As ValidationResult
        Return LanzadorHerramientas.TryLanzarAyudaHerramienta("winver.exe")
    End Function
End Class

Public NotInheritable Class WpfLanzarAydaHerrDiagnosticoDirectX
    Public Shared Function TryLanzarAyudaHerramienta() As ValidationResult
        Return LanzadorHerramientas.TryLanzarAyudaHerramienta("dxdiag.exe")
    End Function
End Class

End Namespace
