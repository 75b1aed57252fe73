Namespace Util.Ini

''' <summary>
''' Base de los archivos INI; IniFile hereda de ella.
''' </summary>
<Serializable()>
Public MustInherit Class IIniFile
End Class
End Namespace
