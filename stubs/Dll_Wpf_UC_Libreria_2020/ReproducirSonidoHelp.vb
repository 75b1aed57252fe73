' Stand-in for LayerAccesoDatos.ReproducirSonidoHelp of the maker's helper library
' Dll_Wpf_UC_Libreria_2020: plays a system sound as the help sound.
Imports System.Media

Namespace LayerAccesoDatos

Public NotInheritable Class ReproducirSonidoHelp
    Implements IDisposable

    Public Sub ExecuteTrabajo()
        SystemSounds.Asterisk.Play()
    End Sub

#Region "IDisposable Support"
    ''' <summary>
    ''' The sound holds nothing to release.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
#End Region

End Class
End Namespace
