Imports System.Security
Imports System.Runtime.InteropServices

Namespace Util.Ini

''' <summary>
''' Clase-utilidad para tener acceso a métodos nativos con el "UnmanagedCodePermission"
''' para los miembros que requieren ejecutar dichos métodos nativos
''' </summary>
''' 
''' <remarks>
''' No se incluyen las marcas "SecurityCritical", para de esta forma no
''' decorar a los llamantes siguientes (en APIs públicas) con
''' ese decorador ya que los chequeos de seguridad se harán de forma
''' manual (inmediata)
''' </remarks>
''' 
<Global.System.Security.SuppressUnmanagedCodeSecurity()> _
Friend NotInheritable Class SafeNativeMethods


#Region " Métodos Nativos Llamados por Proxy "

    ''' <summary>
    ''' Proxy de la Función nativa [kernel32.GetPrivateProfileInt]
    ''' </summary>
    ''' 
    ''' <remarks>
    ''' Recupera el entero asociado a una clave en la sección especificada de un archivo de inicialización.
    ''' </remarks>
    ''' 
    Private Declare Ansi Function GetPrivateProfileIntPrivada Lib "kernel32" Alias "GetPrivateProfileIntA" _
                                                       (ByVal lpApplicationName As String, _
                                                        ByVal lpKeyName As String, _
                                                        ByVal nDefault As Integer, _
                                                        ByVal lpFileName As String) As Integer


    ''' <summary>
    ''' Proxy de la Función nativa [kernel32.GetPrivateProfileSectionNames]
    ''' </summary>
    ''' 
    ''' <remarks>
    ''' Recupera los nombres de todas las secciones de un archivo de inicialización.
    ''' </remarks>
    ''' 
    Private Declare Ansi Function GetPrivateProfileSectionNames Lib "kernel32" Alias "GetPrivateProfileSectionNamesA" _
                                                         (ByVal lpszReturnBuffer As String, _
                                                          ByVal nSize As Integer, _
                                                          ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' Proxy de la Función nativa [kernel32.GetPrivateProfileSection]
    ''' </summary>
    ''' 
    ''' <remarks>
    ''' Recupera todas las claves y valores asociados con una sección de un archivo de inicialización.
    ''' </remarks>
    ''' 
    Private Declare Ansi Function GetPrivateProfileSectionPrivada Lib "kernel32" Alias "GetPrivateProfileSectionA" _
                                                           (ByVal lpApplicationName As String, _
                                                            ByVal lpReturnedString As String, _
                                                            ByVal nSize As Integer, _
                                                            ByVal lpFileName As String) As Integer


    ''' <summary>
    ''' Proxy de la Función nativa [kernel32.GetPrivateProfileString]
    ''' </summary>
    ''' 
    ''' <remarks>
    ''' Recupera la cadena asociada a una clave en la sección especificada de un archivo de inicialización.
    ''' </remarks>
    ''' 
    Private Declare Ansi Function GetPrivateProfileStringPrivada Lib "kernel32" Alias "GetPrivateProfileStringA" _
                                                          (ByVal lpApplicationName As String, _
                                                           ByVal lpKeyName As String, _
                                                           ByVal lpDefault As String, _
                                                           ByVal lpReturnedString As String, _
                                                           ByVal nSize As Integer, _
                                                           ByVal lpFileName As String) As Integer


    ''' <summary>
    ''' Proxy de la Función nativa [kernel32.WritePrivateProfileString]
    ''' </summary>
    ''' 
    ''' <remarks>
    ''' Personalizar. Escribe en la caché en memoria su cadena del archivo de inicialización la clave de búsqueda en la sección.
    ''' </remarks>
    ''' 
    Private Declare Ansi Function WritePrivateProfileStringPrivate Lib "kernel32" Alias "WritePrivateProfileStringA" _
                                                            (ByVal lpApplicationName As String, _
                                                             ByVal lpKeyName As String, _
                                                             ByVal lpString As String, _
                                                             ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' Proxy de la Función nativa [kernel32.WritePrivateProfileString]
    ''' </summary>
    ''' 
    ''' <remarks>
    ''' Personalizar. Escribe en la caché en memoria su cadena del archivo de inicialización la clave de búsqueda en la sección.
    ''' </remarks>
    ''' 
    Private Declare Ansi Function WritePrivateProfileStringPrivate Lib "kernel32" Alias "WritePrivateProfileStringA" _
                                                            (ByVal lpApplicationName As String, _
                                                             ByVal lpKeyName As String, _
                                                             ByVal lpString As Integer, _
                                                             ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' Proxy de la Función nativa [kernel32.WritePrivateProfileString]
    ''' </summary>
    ''' 
    ''' <remarks>
    ''' Personalizar. Escribe en la caché en memoria su cadena del archivo de inicialización la clave de búsqueda en la sección.
    ''' </remarks>
    ''' 
    Private Declare Ansi Function WritePrivateProfileStringPrivate Lib "kernel32" Alias "WritePrivateProfileStringA" _
                                                            (ByVal lpApplicationName As String, _
                                                             ByVal lpKeyName As Integer, _
                                                             ByVal lpString As Integer, _
                                                             ByVal lpFileName As String) As Integer

    'Safefile native methods
    ''' <summary>
    ''' Proxy de la Función nativa [kernel32.WritePrivateProfileString]
    ''' </summary>
    ''' 
    ''' <remarks>
    ''' Personalizar. Escribe en la caché en memoria su cadena del archivo de inicialización la clave de búsqueda en la sección.
    ''' </remarks>
    ''' 
    Private Declare Ansi Function FlushPrivateProfileString Lib "kernel32.dll" Alias "WritePrivateProfileStringA" _
                                                     (ByVal lpApplicationName As Integer, _
                                                      ByVal lpKeyName As Integer, _
                                                      ByVal lpString As Integer, _
                                                      ByVal lpFileName As String) As Integer

#End Region

    ''' <summary>
    ''' All callable members are Shared, so no instance is needed to use them. The constructor is
    ''' Friend, so code outside this assembly cannot create one.
    ''' </summary>
    Friend Sub New()
    End Sub

#Region " Métodos Nativos Públicos (para los llamantes) "

    '!!!!!!!!!!!!!!!!!!!!!!!!!
    '!! Métodos Nativos
    '!!!!!!!!!!!!!!!!!!!!!!!!!

    ''' <summary>
    ''' Recuperar alguna otra clave de la sección especificada en un archivo de inicialización 
    ''' </summary>
    Friend Shared Function GetPrivateProfileInt(ByVal lpApplicationName As String, _
                                                <Out()> ByRef lpReturnedString As String, _
                                                ByVal nSize As Integer, _
                                                ByVal lpFileName As String) As Integer

        ' The value passed as lpReturnedString goes to the native key name, and nSize goes to the
        ' default that the native call returns when the key is absent. The Ansi form converts
        ' names through the system code page.
        Return GetPrivateProfileIntPrivada(lpApplicationName, lpReturnedString, nSize, lpFileName)

    End Function

    ''' <summary>
    ''' Recupera el nombre de la sección en el archivo de inicialización
    ''' </summary>
    ''' 
    Friend Shared Function GetProfileSectionNames(<Out()> ByRef lpReturnedString As String, _
                                             ByVal nSize As Integer, _
                                             ByVal lpFileName As String) As Integer

        ' The native call fills the buffer with every section name, each ending in a null, and
        ' puts an extra null after the last one. It returns the characters written without that
        ' final null. The caller must size the buffer to nSize characters beforehand, and names
        ' that do not fit are cut off.
        Return GetPrivateProfileSectionNames(lpReturnedString, nSize, lpFileName)

    End Function

    ''' <summary>
    ''' Proxy de la Función nativa [kernel32.GetPrivateProfileSection]
    ''' </summary>
    ''' 
    Friend Shared Function GetPrivateProfileSection(ByVal lpApplicationName As String, _
                                                    <Out()> ByRef lpReturnedString As String, _
                                                    ByVal nSize As Integer, _
                                                    ByVal lpFileName As String) As Integer

        ' The layout is the same as the section-name list, but each entry is a whole key=value
        ' line from the section.
        Return GetPrivateProfileSectionPrivada(lpApplicationName, lpReturnedString, nSize, lpFileName)

    End Function

    ''' <summary>
    ''' Recupera la clave de un valor con cadena en la sección especificada en un archivo de inicialización
    ''' </summary>
    ''' 
    ''' <remarks>
    ''' Si la clave no se encuentra, se devuelve el valor por defecto.
    ''' Cuando nSize es demasiado pequeño, el valor de retorno es igual a nSize - 1
    ''' </remarks>
    ''' 
    Friend Shared Function GetPrivateProfileString(ByVal lpApplicationName As String, _
                                                   ByVal lpKeyName As String, _
                                                   ByVal lpDefault As String, _
                                                   <Out()> ByRef lpReturnedString As String, _
                                                   ByVal nSize As Integer, _
                                                   ByVal lpFileName As String) As Integer


        ' The Ansi form converts through the system code page, so characters outside it do not
        ' survive the round trip. IniFile writes characters above 255 as #code# escapes so that
        ' they come back intact.
        Return GetPrivateProfileStringPrivada(lpApplicationName, lpKeyName, lpDefault, lpReturnedString, nSize, lpFileName)

    End Function

    ''' <summary>
    ''' Copie una cadena en el archivo al final de la sección 
    ''' Si el archivo no contiene la sección especificada, se sigue adelante
    ''' </summary>
    Friend Shared Function WritePrivateProfileString(ByVal lpApplicationName As String, _
                                                     ByVal lpKeyName As String, _
                                                     ByVal lpString As String, _
                                                     ByVal lpFileName As String) As Integer

        ' Returns nonzero on success. The native call creates a missing file, but the file's
        ' folder must already exist. Every caller in IniFile ignores the result, so a failed write
        ' raises no error.
        Return WritePrivateProfileStringPrivate(lpApplicationName, lpKeyName, lpString, lpFileName)

    End Function

    ''' <summary>
    ''' Copie una cadena en el archivo al final de la sección 
    ''' Si el archivo no contiene la sección especificada, se sigue adelante
    ''' </summary>
    Friend Shared Function WritePrivateProfileString(ByVal lpApplicationName As String, _
                                                     ByVal lpKeyName As String, _
                                                     ByVal lpString As Integer, _
                                                     ByVal lpFileName As String) As Integer

        ' A 0 here reaches the native side as a null value, which removes the key from the
        ' section.
        Return WritePrivateProfileStringPrivate(lpApplicationName, lpKeyName, lpString, lpFileName)

    End Function

    ''' <summary>
    ''' Copie una cadena en el archivo al final de la sección 
    ''' Si el archivo no contiene la sección especificada, se sigue adelante
    ''' </summary>
    Friend Shared Function WritePrivateProfileString(ByVal lpApplicationName As String, _
                                                     ByVal lpKeyName As Integer, _
                                                     ByVal lpString As Integer, _
                                                     ByVal lpFileName As String) As Integer

        ' With both key and value given as 0, the native call removes the whole section, including
        ' all of its keys.
        Return WritePrivateProfileStringPrivate(lpApplicationName, lpKeyName, lpString, lpFileName)

    End Function

    ''' <summary>
    ''' Proxy de la Función nativa [WritePrivateProfileString]
    ''' </summary>
    ''' 
    Friend Shared Sub Flush(ByVal strFilename As String)
        ' Passing 0 for section, key and value makes the native call flush its cached copy of this
        ' file to disk instead of writing any entry.
        FlushPrivateProfileString(0, 0, 0, strFilename)
    End Sub

#End Region

End Class

End Namespace
