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
    Private _disposedValue As Boolean

    Public Sub Dispose() Implements IDisposable.Dispose
        _disposedValue = True
    End Sub
#End Region

End Class
End Namespace
