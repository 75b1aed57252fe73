Option Explicit On

Imports System
Imports System.Security.Permissions
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.IO
Imports System.Reflection
Imports System.Globalization
Imports System.Collections.Generic
Imports System.Linq
Imports HerramientaCalendarios2022.Util.Ini

Namespace Util.Ini

''' <summary>
''' Clase de acceso a archivos INI inspirados con sintaxis similar a ADO.NET
''' </summary>
''' 
''' <remarks>
''' Clase de acceso a archivos INI inspirados con sintaxis similar a ADO.NET
''' Se ha garantizado la compatibilidad con Plataformas x86, x64 e Itanium, y a su vez se ha liberado
''' un considerable trabajo de optimización.
''' </remarks>
''' 
<Global.System.Serializable()> _
Public Class IniFile
    Inherits IIniFile
    Implements IDisposable


#Region " Propiedades Campos "

    ''' <summary>
    ''' This header section is written only when the file is created, and every string write
    ''' refreshes its last-modification key. Deleting the section loses the creation entries for
    ''' good; only the modification date comes back, on the next write.
    ''' </summary>
    Private Const SECCION_INFORMACION As String = "Información"
    Private Const CLAVE_FECHA_ACTUALIZACION As String = "Fecha última actualización"
    ''' <summary>
    ''' This marker is stored in place of an empty or Nothing value, because validation rejects
    ''' empty values. GetString turns it back into an empty string, so a real value equal to this
    ''' marker also reads back as empty.
    ''' </summary>
    Private Const CADENA_VACIA As String = "XXEmptyXX"

#End Region

#Region " Propiedades Principales "

    ''' <summary>
    ''' 2015/01/18 - Se aumenta el tamaño para una mayor compatibilidad
    ''' </summary>
    Public Const MaxSectionSize As Integer = 32767

    ''' <summary>
    ''' Fichero de inicialización asociado
    ''' </summary>
    Private _iniFileInfo As FileInfo

    ''' <summary>
    ''' Fichero de inicialización asociado
    ''' </summary>
    Public ReadOnly Property IniFileInfo As FileInfo
        Get
            Return Me._iniFileInfo
        End Get
    End Property

#End Region

#Region " Contructores "

    ''' <summary>
    ''' Crea una nueva instancia de la clase IniFile, con un nombre directorio y ficheor proporcionados -
    ''' inicializando una instancia de FileInfo
    ''' </summary>
    ''' 
    ''' <param name="nombreFicheroIni">Nombre de un nuevo fichero de inicialización</param>
    ''' 
    Public Sub New(nombreFicheroIni As FileInfo)

        If nombreFicheroIni Is Nothing Then
            Throw New ArchivoIniException("nombreFicheroIni, valor Nothing o valor vacío no están permitidos")
        End If

        If String.IsNullOrWhiteSpace(nombreFicheroIni.FullName) Then
            Throw New ArchivoIniException("nombreFicheroIni, valor Nothing o valor vacío no están permitidos")
        End If

        ' The FileInfo is kept as given. CreateIni then creates the folder and the file when they
        ' are missing, so building an instance can touch the disk.
        Me._iniFileInfo = nombreFicheroIni
        ' Abrir o crear los archivos INI
        Me.CreateIni()

    End Sub


    ''' <summary>
    ''' Crea una nueva instancia de la clase IniFile, generando un nombre de directorio y ficheor adecuado a partir
    ''' del nombre de la clase llamante - inicializando una instancia de FileInfo
    ''' </summary>
    ''' 
    ''' <param name="soloNombreFichero">Nombre de la clase que usa la clase-utilidad de archivos</param>
    ''' 
    ''' <remarks>
    ''' Los archivo INI por tanto se guardar en el directorio:
    ''' - CarpetaAplicación\DatosPrograma\Versión
    ''' 
    ''' Para generar un adecuado nombre de fichero se usa la versión ensamblada de la ejecución, con el formato:
    ''' 
    ''' Major_Minor_Build_Revision
    ''' </remarks>
    ''' 
    Public Sub New(soloNombreFichero As String)

        If String.IsNullOrWhiteSpace(soloNombreFichero) Then
            Throw New ArchivoIniException("El nombre proporcionado para le fichero 'INI' no puede ser una cadena vacía")
        End If

        Try

            ' Any failure while building the path or creating the file is wrapped in
            ' ArchivoIniException.
            Me._iniFileInfo = GenerarNombreFichero(soloNombreFichero, "ini")
            ' Abrir o crear los archivos INI
            Me.CreateIni()

        Catch ex As Exception

            Throw New ArchivoIniException(ex)

        End Try

    End Sub

    ''' <summary>
    ''' Escribir en el archivo INI la fecha de la última modificación
    ''' </summary>
    ''' 
    Private Sub EscribirFechaModificacionEnINI()

        ' The time is UTC in the sortable "u" pattern, which ends in Z. The result of the native
        ' call is ignored, so a failed stamp goes unnoticed.
        SafeNativeMethods.WritePrivateProfileString(SECCION_INFORMACION, _
                                                    CLAVE_FECHA_ACTUALIZACION, _
                                                    DateTime.UtcNow.ToString("u", CultureInfo.CurrentCulture), _
                                                    Me._iniFileInfo.FullName)

    End Sub


    ''' <summary>
    ''' Crear un archivo INI
    ''' </summary>
    ''' 
    ''' <returns>True si el archivo ya estaba creado en disco, o bien se acaba de crear - False en cualquier otro caso</returns>
    ''' 
    Private Function CreateIni() As Boolean

        Dim ret As Boolean = True
        Dim ReturnValue As Boolean = False

        Try

            ' FileInfo caches Exists from its first query, and Refresh makes this check see the
            ' current state of the disk.
            Me._iniFileInfo.Refresh()

            Dim fichClass As Boolean = Me._iniFileInfo.Exists

            If fichClass = False Then

                ' Asegurarse que existe la carpeta estructura de carpetas necesaria
                If Me._iniFileInfo.Directory.Exists = False Then
                    ' The native write creates a missing file but not a missing folder.
                    Me._iniFileInfo.Directory.Create()
                End If

                ' These header entries are written only when the file does not exist yet, so an
                ' existing file keeps its original header.
                SafeNativeMethods.WritePrivateProfileString(SECCION_INFORMACION, "Generador", "Clase ArchivoIniWpf V.2016 ", Me._iniFileInfo.FullName)
                SafeNativeMethods.WritePrivateProfileString(SECCION_INFORMACION, "Autor", "Autor de Ejemplo", Me._iniFileInfo.FullName)
                SafeNativeMethods.WritePrivateProfileString(SECCION_INFORMACION, "Mail", "administrador@ejemplo.example", Me._iniFileInfo.FullName)

                ' Esta es la linea que la hace apta para la última versión del Programa, ya que 
                ' si se intenta Leer / Escribir un archivo INI, que ya existe, pero que fue creado con una versión Ansi 
                ' el programa fallará estrepitosamente
                SafeNativeMethods.WritePrivateProfileString(SECCION_INFORMACION, "Fecha Creación", DateTime.UtcNow.ToString("u", CultureInfo.CurrentCulture), Me._iniFileInfo.FullName)
                SafeNativeMethods.WritePrivateProfileString(SECCION_INFORMACION, "Modificación 2016/10/26", "Escribe / Lee textos en formato Unicode", Me._iniFileInfo.FullName)

                Me.EscribirFechaModificacionEnINI()

                ' Se ha creado el fichero correctamente
                ReturnValue = True

            Else

                ' In this branch fichClass is always True, so an existing file also counts as
                ' success.
                If fichClass = ret Then
                    ' El fichero ya existe en disco - no hacer nada
                    ReturnValue = True
                End If

            End If


            ' Returns True in both branches. Exceptions surface as ArchivoIniException rather than
            ' as False.
            Return ReturnValue

        Catch ex As Exception

            Throw New ArchivoIniException(ex)

        End Try

    End Function


    ''' <summary>
    ''' Generar el nombre de un Fichero INI, usando una estructura de carpetas testeada
    ''' </summary>
    ''' 
    ''' <param name="nombreClase">Nombre de la clase que utiliza una clase archivo-INI (para recuperar su nombre y generar
    ''' el nombre de fichero</param>
    ''' <param name="extension">Extensión del fichero</param>
    ''' 
    ''' <returns>FileInfo del Fichero INI generado</returns>
    ''' 
    ''' <remarks>
    ''' LoS archivos INI por tanto se guardar en el directorio:
    ''' - CarpetaAplicación\DatosPrograma\Versión
    ''' 
    ''' Para generar un adecuado nombre de fichero se usa la versión ensamblada de la ejecución, con el formato:
    ''' 
    ''' Major_Minor_Build_Revision
    ''' </remarks>
    ''' 
    Private Shared Function GenerarNombreFichero(ByVal nombreClase As String, ByVal extension As String) As FileInfo

        If String.IsNullOrWhiteSpace(nombreClase) Then
            Throw New ArgumentException("Falta el nombre del fichero (o de la clase)", "nombreClase")
        End If

        If String.IsNullOrWhiteSpace(extension) Then
            Throw New ArgumentException("Falta la extension (con su punto)", "extension")
        End If

        If extension.StartsWith(".") = False Then
            extension = "." & extension
        End If

        Dim cadena As String = String.Empty
        Dim ensamblado As Assembly = Nothing

        ' GetExecutingAssembly is the assembly that holds this class, so the folder sits beside
        ' that assembly's file, which need not be the program's entry file.
        ensamblado = System.Reflection.Assembly.GetExecutingAssembly()
        Dim rutaApp As New FileInfo(ensamblado.Location)

        Dim versionAplicacion As FileVersionInfo = Nothing
        ' The file version, not the assembly version, names the folder. Changing only the assembly
        ' version therefore keeps the same settings folder.
        versionAplicacion = FileVersionInfo.GetVersionInfo(ensamblado.Location)

        ' Se puede proporcionar o no el NombreCompletoClase, peor para el resultado final sólo nos interesa el nombre no el espacio
        If nombreClase.IndexOf("."c) <> -1 Then
            nombreClase = nombreClase.Substring(nombreClase.LastIndexOf("."c) + 1)
        End If

        ' Preparar los diferentes variables para acceder a las carpetas
        Dim nombreFichero As String = nombreClase & extension
        Dim directorioDatos As String = String.Empty

        ' Leer las carpetas de configuración
        directorioDatos = rutaApp.DirectoryName
        directorioDatos = Path.Combine(directorioDatos, "DatosPrograma")

        Dim carpetaVersion As String = String.Format(CultureInfo.CurrentCulture, _
                                                       "{0}_{1}_{2}_{3}", _
                                                       versionAplicacion.FileMajorPart, _
                                                       versionAplicacion.FileMinorPart, _
                                                       versionAplicacion.FileBuildPart, _
                                                       versionAplicacion.FilePrivatePart)

        directorioDatos = Path.Combine(directorioDatos, carpetaVersion)

        ' Comprobar si hay separador al final
        If directorioDatos.Substring(directorioDatos.Length - 1, 1) <> Path.DirectorySeparatorChar Then
            directorioDatos = directorioDatos & Path.DirectorySeparatorChar
        End If

        Dim nombreCompletoFicheroINI As String = Path.Combine(directorioDatos, nombreFichero)
        Return New FileInfo(nombreCompletoFicheroINI)

    End Function


#End Region

#Region " Grabar-Escribir datos al disco "

    ''' <summary>
    ''' Asegurarse de que los datos se escriben en disco
    ''' Marcar como sucio todos sus bloques modificados para su re-escritura
    ''' </summary>
    ''' 
    Public Sub Flush()
        ' This is needed only when another reader must see the data on disk at once, because the
        ' writes go through the native cache.
        SafeNativeMethods.Flush(Me.IniFileInfo.FullName)
    End Sub


#End Region

#Region " Borrar Datos del archivo "

    ''' <summary>
    ''' Borrar Clave
    ''' </summary>
    ''' 
    Public Sub DeleteKey(ByVal seccion As String, ByVal claveABorrar As String)

        ' A section or key that is empty or only white space throws here, before any write.
        ValidarParametros("DeleteKey", seccion, claveABorrar)

        Try

            If claveABorrar.Length = 0 Then
                SafeNativeMethods.WritePrivateProfileString(seccion, _
                                                            0, _
                                                            0, _
                                                            Me._iniFileInfo.FullName)
            Else
                ' A value of 0 removes this key line. Deleting a key does not update the
                ' last-modification entry.
                SafeNativeMethods.WritePrivateProfileString(seccion, _
                                                            claveABorrar, _
                                                            0, _
                                                            Me._iniFileInfo.FullName)
            End If

        Catch ex As Exception

            Throw GenerarArchivoIniException(MethodBase.GetCurrentMethod().Name, _
                                             Me._iniFileInfo, _
                                             seccion, _
                                             claveABorrar, _
                                             String.Empty, _
                                             ex.Message)

        End Try

    End Sub


    ''' <summary>
    ''' Borrado de Sección
    ''' </summary>
    ''' 
    Public Sub DeleteSection(ByVal seccionABorrar As String)

        ValidarParametros("DeleteSection", seccionABorrar)

        Try

            ' Key and value given as 0 remove the section with all its keys. A missing section is
            ' not reported as an error.
            SafeNativeMethods.WritePrivateProfileString(seccionABorrar, _
                                                        0, _
                                                        0, _
                                                        Me._iniFileInfo.FullName)

        Catch ex As Exception

            Throw GenerarArchivoIniException(MethodBase.GetCurrentMethod().Name, _
                                             Me._iniFileInfo, _
                                             seccionABorrar, _
                                             String.Empty, _
                                             String.Empty, _
                                             ex.Message)

        End Try

    End Sub

#End Region

#Region " Leer Lista Nombre de las Secciones "

    ''' <summary>
    ''' Recupera el nombre de la sección del archivo de inicialización
    ''' </summary>
    ''' 
    ''' <remarks>
    ''' El rendimiento del ajuste de la aplicación será mejor si reduce la utilización de GetProfileSectionNames.
    ''' Cuando una aplicación intenta buscar una nueva configuración, llamando a la función, vuelva a descargar
    ''' </remarks>
    ''' 
    Public Function GetSectionNames() As String()

        Dim longCadena As Integer

        ' Inicializar un array que contendrá las listas-listas de claves
        ' En este caso sólo habrá una lista porque los totales están el el propio INI
        Dim totalListaClaves(0) As String

        ' -----------------------------------------------------------------------------------
        ' Hay que inicilizar con Chr(0) el texto porque cuando se lee una sección, el tamaño
        ' adecuado será el resultado que devuelve la propia función GetSection, para así
        ' recuperar el texto correctamente
        ' -----------------------------------------------------------------------------------

        ' Inicializar un bufer a cadena de 32 KB
        Dim sTextoRetorno As String = New String(NullChar(), MaxSectionSize)

        ' Example: sections A and B fill the buffer with A, null, B, null, null, and the call
        ' returns 4. Keeping 4 - 1 = 3 characters drops the last null, and splitting on null gives
        ' A and B. TrimEnd only strips white space, not nulls.
        longCadena = SafeNativeMethods.GetProfileSectionNames(sTextoRetorno, sTextoRetorno.Length, Me.IniFileInfo.FullName)

        ' Zero means there are no sections or no readable file. The result is then a one-element
        ' array whose only element is Nothing, not an empty array.
        If longCadena > 0 Then

            ' Hay que ajustar la cadena de manera correcta y limpiar los posibles Chr(0) restantes del final
            sTextoRetorno = sTextoRetorno.Substring(0, longCadena - 1).TrimEnd()

            ' Se divide en cada líneas
            totalListaClaves = sTextoRetorno.Split(NullChar())

        End If

        Return totalListaClaves

    End Function

#End Region

#Region " Leer valores como Cadena de texto "


    ''' <summary>
    ''' Lee un texto
    ''' </summary>
    ''' 
    Public Function GetString(ByVal seccion As String, ByVal clave As String, ByVal valorPorDefecto As String) As String

        ' An empty default is replaced by the marker so that validation accepts it. The marker is
        ' turned back into an empty string further down.
        If valorPorDefecto Is Nothing OrElse valorPorDefecto = String.Empty Then valorPorDefecto = CADENA_VACIA
        ' A section, key or default that is only white space, for example " ", throws
        ' ArchivoIniException.
        ValidarParametros("GetString", seccion, clave, valorPorDefecto)

        '/// Inicializar un bufer a cadena de 32 KB
        Dim sTextoRetorno As String = New String(NullChar(), (MaxSectionSize))

        Dim longCadena As Integer
        Try

            ' When the key is missing, the native call copies the default into the buffer and
            ' returns its length, so the result equals the default. A value longer than the buffer
            ' comes back cut off.
            longCadena = SafeNativeMethods.GetPrivateProfileString(seccion, clave, valorPorDefecto, sTextoRetorno, (MaxSectionSize), Me._iniFileInfo.FullName)

        Catch ex As Exception

            Throw GenerarArchivoIniException(MethodBase.GetCurrentMethod().Name, _
                                             Me._iniFileInfo, _
                                             seccion, _
                                             clave, _
                                             valorPorDefecto, _
                                             ex.Message)

        End Try


        ' Hay que advertir que las combinaciones posibles debido al comportamiento de la función
        ' Get... son:
        '   longCadena = 0      ======>     El valor no existe
        '   longCadena > 0      ======>     El valor se ha leido correctamente

        Dim ResultadoString As String = String.Empty

        ' A zero count, such as the one from a key written with an empty value, also falls back to
        ' the default.
        If longCadena = 0 Then

            ResultadoString = valorPorDefecto   ' /// Se usará el valor por defecto

        Else

            ' /// Se ha leido algún texto
            ResultadoString = sTextoRetorno.Substring(0, longCadena)
            ' Spaces at either end of a stored value are lost here.
            ResultadoString = ResultadoString.Trim

            If String.IsNullOrEmpty(ResultadoString) Then
                ResultadoString = valorPorDefecto
            End If

        End If

        ' Se hace esta comprobación por si se ha escrito CADENA_VACIA en algún momento en el INI
        If ResultadoString = CADENA_VACIA Then
            ' This also applies when the default was the marker, so an empty default reads back as
            ' empty.
            ResultadoString = String.Empty
        End If

        '/// ********************************************************************************************************************
        '/// Convertir los valores de texto al que representan
        '/// ********************************************************************************************************************
        If (ResultadoString = valorPorDefecto _
            OrElse ResultadoString = CADENA_VACIA _
            OrElse ResultadoString = String.Empty) Then
            ' A result equal to the default is returned as it is, without undoing any # escapes.
            Return ResultadoString
        End If

        Dim valorTexto As String = ResultadoString

        '/// El valor del mensaje no tiene carácteres Unicode no hay que quitar nada
        If InStr(valorTexto, "#") = 0 Then
            Return ResultadoString
        End If

        Dim m_Array() As String
        Dim i As Integer

        ' Example: the stored text a#35#b splits into a, 35 and b. Odd positions hold codes,
        ' ChrW(35) is '#', and the result is a#b. Likewise x#8364# gives x followed by the euro
        ' sign.
        m_Array = Split(valorTexto, "#")

        For i = 1 To UBound(m_Array) Step 2
            ' A segment that is not a number makes CInt throw. This part is outside the Try, so
            ' that exception is not wrapped in ArchivoIniException. Trim drops a decoded character
            ' that is white space.
            m_Array(i) = Trim(ChrW(CInt(m_Array(i))))
        Next i

        valorTexto = Join(m_Array, "")

        Return valorTexto

    End Function

#End Region

#Region " Leer Valores según el tipo de CLR "

    ''' <summary>
    ''' Carácter Nulo reservado para el parámetro intermedio de las operaciones al fichero INI
    ''' </summary>
    ''' 
    ''' <remarks>
    ''' Es ControlChars.NullChar, el carácter de código 0
    ''' </remarks>
    ''' 
    Private Shared Function NullChar() As Char
        ' Every read buffer is filled with this character, and it separates the entries in section
        ' lists.
        Return ControlChars.NullChar
    End Function


    ''' <summary>
    ''' Returns 0, not valorPorDefecto, when the stored text does not parse, for example abc.
    ''' Parsing uses the current culture with NumberStyles.Number and exponents, so values must be
    ''' written and read under the same culture.
    ''' </summary>
    Public Function GetDouble(ByVal seccion As String, ByVal clave As String, ByVal valorPorDefecto As Double) As Double

        ' Valor a retornar
        Dim retorno As Double = 0

        ' Asignar siempre el valor CultureInfo.CurrentCulture
        Dim cultura As IFormatProvider = CultureInfo.CurrentCulture

        Try

            ' Cualquier tipo numérico que sea distinto a enteros (es el único formato que puede utilizar en el formato INI)
            ' se debe realizar las conversiones en el mismo formato CultureInfo.CurrentCulture especificado 
            Dim sCadena As String = String.Empty
            ' Leer la configuración existente
            sCadena = Me.GetString(seccion, clave, valorPorDefecto.ToString(cultura))

            ' Gracias al uso de la sobrecarga de Método TryParse() se puede controlar 
            ' perfectamente cualquier tipo de Excepción que pueda surgir por la conversión
            ' sin embargo hay que asignar el valor de la devolución a un valor predeterminado
            ' porque en caso de error la función asignará Valor=Nothing

            If Double.TryParse(sCadena, NumberStyles.Number Or NumberStyles.AllowExponent, cultura, retorno) = False Then
                retorno = 0
            End If

        Catch ex As FormatException

            Throw New ArchivoIniException(ex)

        Catch ex As Exception

            Throw New ArchivoIniException(ex)

        End Try

        Return retorno

    End Function

    ''' <summary>
    ''' Returns 0 when the text does not parse or is outside the Short range, for example 40000.
    ''' NumberStyles.Integer rejects group separators, so 1.000 also gives 0.
    ''' </summary>
    Public Function GetInt16(ByVal seccion As String, ByVal clave As String, ByVal valorPorDefecto As Short) As Short

        ' Valor a retornar
        Dim retorno As Short = 0

        ' Asignar siempre el valor CultureInfo.CurrentCulture
        Dim cultura As IFormatProvider = CultureInfo.CurrentCulture

        Try

            Dim sCadena As String = String.Empty

            ' Leer la configuración existente
            sCadena = Me.GetString(seccion, clave, valorPorDefecto.ToString(cultura))

            If Int16.TryParse(sCadena, NumberStyles.Integer, cultura, retorno) = False Then
                retorno = 0
            End If

        Catch ex As FormatException

            Throw New ArchivoIniException(ex)

        Catch ex As Exception

            Throw New ArchivoIniException(ex)

        End Try

        Return retorno

    End Function

    ''' <summary>
    ''' Follows the same rules as GetInt16 with the Integer range, so 3000000000 gives 0.
    ''' </summary>
    Public Function GetInt32(ByVal seccion As String, ByVal clave As String, ByVal valorPorDefecto As Integer) As Integer

        ' Valor a retornar
        Dim retorno As Integer = 0

        ' Asignar siempre el valor CultureInfo.CurrentCulture
        Dim cultura As IFormatProvider = CultureInfo.CurrentCulture

        Try

            Dim sCadena As String = String.Empty

            ' Leer la configuración existente
            sCadena = Me.GetString(seccion, clave, valorPorDefecto.ToString(cultura))

            If Int32.TryParse(sCadena, NumberStyles.Integer, cultura, retorno) = False Then
                retorno = 0
            End If

        Catch ex As FormatException

            Throw New ArchivoIniException(ex)

        Catch ex As Exception

            Throw New ArchivoIniException(ex)

        End Try

        Return retorno

    End Function

    ''' <summary>
    ''' Boolean.TryParse accepts only True or False, ignoring case and surrounding white space. Text
    ''' such as 1 or yes gives False, whatever valorPorDefecto is.
    ''' </summary>
    Public Function GetBoolean(ByVal seccion As String, ByVal clave As String, ByVal valorPorDefecto As Boolean) As Boolean

        Dim sCadena As String = String.Empty

        Dim retorno As Boolean
        Dim aux As String = If(valorPorDefecto = True, Boolean.TrueString, Boolean.FalseString)

        Try

            ' Leer la configuración existente
            sCadena = Me.GetString(seccion, clave, aux)

            ' En el caso de la conversión de texto a boolean se hace sin -pasar CultureInfo-, porque el formato ya está fijado
            ' en Framework/CLR
            If Boolean.TryParse(sCadena, retorno) = False Then
                retorno = False
            End If

        Catch ex As Exception

            Throw New ArchivoIniException(ex)

        End Try

        Return retorno

    End Function

#End Region

#Region " Leer Totales como Matrices y colecciones enumerables "

    ''' <summary>
    ''' Recupera todas las claves en una sección específica para un archivo de inicialización asociado con esta instancia
    ''' </summary>
    ''' 
    Private Function AuxCalculosGetSectionToArray(ByVal seccion As String) As String()

        ' Valor de las matriz que contendrá los elementos
        Dim matrizCadena(0) As String

        Dim longCadena As Integer

        ' Inicializar los valores con Chr(0) porque cuando se lee una sección, el tamaño adecuado 
        ' será el resultado que devuelve la propia función GetSection, para así recuperar las cadenas correctamente

        ' Inicializar un bufer a cadena de 32 KB
        Dim sTextoRetorno As String = New String(NullChar(), (MaxSectionSize))

        ' Example: keys a=1 and b=2 fill the buffer with a=1, null, b=2, null, null, and the call
        ' returns 8. Keeping 7 characters and splitting on null and '=' gives a, 1, b, 2.
        longCadena = SafeNativeMethods.GetPrivateProfileSection(seccion, sTextoRetorno, sTextoRetorno.Length, Me.IniFileInfo.FullName)

        ' Zero leaves a one-element array holding Nothing. Callers step through the array in
        ' pairs, so they produce no entries from it.
        If longCadena > 0 Then

            ' Hay que ajustar la cadena de manera correcta y limpiar los posibles Chr(0) restantes del final
            sTextoRetorno = sTextoRetorno.Substring(0, longCadena - 1).TrimEnd()

            ' Se divide en cada elementos
            matrizCadena = sTextoRetorno.Split(NullChar(), "="c)

        End If

        ' Pairing assumes exactly one '=' per line; a value that contains '=' adds an element and
        ' shifts every later pair. Values come back as stored, with # escapes and the empty-value
        ' marker left untouched.
        Return matrizCadena

    End Function

    ''' <summary>
    ''' Recuperar todas las claves en una sección específica para un archivo de inicialización asociado con esta instancia
    ''' </summary>
    ''' 
    ''' <param name="sectionName">Especifica el nombre de la sección en el archivo de inicialización</param>
    ''' 
    ''' <returns>Devuelve un diccionario de todas las claves / pares de valores de la sección especificada.
    ''' Devuelve una colección vacía si la sección no existe.</returns>
    ''' 
    Public Function GetSectionValuesToDictionary(ByVal sectionName As String) As Dictionary(Of String, String)

        Dim data As String() = Me.AuxCalculosGetSectionToArray(sectionName)

        ' Dictionary<TK, TV> Class
        ' The Dictionary<TKey, TValue> generic class provides a mapping from a set of keys to a set of values
        ' Each addition to the dictionary consists of a value and its associated key. Retrieving a value by using
        ' its key is very fast, close to O(1), because the Dictionary<TKey, TValue> class is implemented as a hash table.
        Dim results As New Dictionary(Of String, String)

        ' Los elementos pueden ser varios, no sólo el par de Clave / Valor, por tanto es necesario controlar
        For i As Integer = data.GetLowerBound(0) To data.GetUpperBound(0) - 1 Step 2

            ' Add throws ArgumentException if the same key name appears twice in the section.
            results.Add(data(i), data(i + 1))

        Next

        Return results

    End Function

    ''' <summary>
    ''' Recuperar todas las claves en una sección específica para un archivo de inicialización asociado con esta instancia
    ''' </summary>
    ''' 
    ''' <param name="sectionName">Especifica el nombre de la sección en el archivo de inicialización</param>
    ''' 
    ''' <returns>Devuelve un List de KeyValuePair de todas las claves / pares de valores de la sección especificada.
    ''' Devuelve una colección vacía si la sección no existe.</returns>
    ''' 
    Public Function GetSectionValuesToList(ByVal sectionName As String) As List(Of KeyValuePair(Of String, String))

        Dim data As String() = Me.AuxCalculosGetSectionToArray(sectionName)
        Dim info As New KeyValuePair(Of String, String)

        Dim results As New List(Of KeyValuePair(Of String, String))

        ' Los elementos pueden ser varios, no sólo el par de Clave / Valor, por tanto es necesario controlar
        For i As Integer = data.GetLowerBound(0) To data.GetUpperBound(0) - 1 Step 2

            info = New KeyValuePair(Of String, String)(data(i), data(i + 1))
            results.Add(info)

        Next

        Return results

    End Function

    ''' <summary>
    ''' Obtiene una colección enumerable que contiene los nombres de todas las claves en una sección específica para un archivo de inicialización asociado con esta instancia
    ''' </summary>
    ''' 
    ''' <param name="sectionName">El nombre de la sección en el archivo de inicialización</param>
    ''' 
    Public Function GetKeyNames(sectionName As String) As [String]()

        Dim data As New Dictionary(Of String, String)()
        data = Me.GetSectionValuesToDictionary(sectionName)

        ' Copy the keys to an array
        Dim results As [String]() = New [String](data.Keys.Count - 1) {}
        data.Keys.CopyTo(results, 0)

        ' An empty or missing section gives a zero-length array.
        Return results

    End Function


#End Region

#Region " Escritura-Grabación-Creación de los Totales por tipo de Datos "

    ''' <summary>
    ''' Escribe o Graba el total proporcionado del tipo de datos Int32
    ''' </summary>
    ''' 
    Public Sub WriteValue(ByVal seccion As String, ByVal clave As String, ByVal valor As Integer)

        Try

            Dim cultura As IFormatProvider = CultureInfo.CurrentCulture
            ' Numbers are written in the current culture, the same culture the Get methods use to
            ' parse them.
            Dim sCadena As String = valor.ToString(cultura)
            Me.WriteValue(seccion, clave, sCadena)

        Catch ex As Exception

            Throw New ArchivoIniException(ex)

        End Try

    End Sub


    ''' <summary>
    ''' Escribe o Graba el total proporcionado del tipo de datos Double
    ''' </summary>
    ''' 
    Public Sub WriteValue(ByVal seccion As String, ByVal clave As String, ByVal valor As Double)

        Try

            Dim cultura As IFormatProvider = CultureInfo.CurrentCulture
            ' On this framework ToString keeps 15 significant digits, so some values do not read
            ' back bit for bit.
            Dim sCadena As String = valor.ToString(cultura)
            Me.WriteValue(seccion, clave, sCadena)

        Catch ex As Exception

            Throw New ArchivoIniException(ex)

        End Try

    End Sub


    ''' <summary>
    ''' Escribe o Graba el total proporcionado del tipo de datos Int16
    ''' </summary>
    ''' 
    Public Sub WriteValue(ByVal seccion As String, ByVal clave As String, ByVal valor As Short)

        Try

            Dim cultura As IFormatProvider = CultureInfo.CurrentCulture
            Dim sCadena As String = valor.ToString(cultura)
            Me.WriteValue(seccion, clave, sCadena)

        Catch ex As Exception

            Throw New ArchivoIniException(ex)

        End Try

    End Sub


    ''' <summary>
    ''' Escribe o Graba el total proporcionado del tipo de datos Float
    ''' </summary>
    ''' 
    Public Sub WriteValue(ByVal seccion As String, ByVal clave As String, ByVal valor As Single)

        Try

            Dim cultura As IFormatProvider = CultureInfo.CurrentCulture
            Dim sCadena As String = valor.ToString(cultura)
            ' There is no Single reader, so a value written here is read back with GetDouble.
            Me.WriteValue(seccion, clave, sCadena)

        Catch ex As Exception

            Throw New ArchivoIniException(ex)

        End Try

    End Sub


    ''' <summary>
    ''' Escribe o Graba el total proporcionado del tipo de datos Boolean
    ''' </summary>
    ''' 
    Public Sub WriteValue(ByVal seccion As String, ByVal clave As String, ByVal valor As Boolean)

        Try

            ' The value is written as True or False, the forms that GetBoolean parses.
            Dim sCadena As String = If(valor = False, Boolean.FalseString, Boolean.TrueString)
            Me.WriteValue(seccion, clave, sCadena)

        Catch ex As Exception

            Throw New ArchivoIniException(ex)

        End Try

    End Sub


    ''' <summary>
    ''' Escribe o Graba el total proporcionado del tipo de datos String
    ''' </summary>
    ''' 
    Public Sub WriteValue(ByVal seccion As String, ByVal clave As String, ByVal valor As String)

        ' Empty or Nothing is stored as the marker, because validation rejects empty values.
        If valor Is Nothing OrElse valor = String.Empty Then valor = CADENA_VACIA
        ' A value that is only white space, such as " ", throws.
        ValidarParametros("WriteValue", seccion, clave, valor)

        Try

            ' The stamp is written before the value, so it changes even if the value write then
            ' fails.
            Me.EscribirFechaModificacionEnINI()

            Dim mk_NewLine As Char = ControlChars.Cr
            Dim mk_LineFeed As Char = ControlChars.Lf
            Dim mk_NullChar As Char = ControlChars.NullChar

            ' Sustituir los saltos de línea por caracteres nulos
            valor = valor.Replace(mk_NewLine, mk_NullChar)
            ' The native call stops at the first null, so only the text before the first line
            ' break is stored. For example, a, CR, LF, b stores just a.
            valor = valor.Replace(mk_LineFeed, mk_NullChar)

            ' Evitar que aparezcan los caracteres 35 - "#" en una cadena, ya que es utilizado para indicar codificación
            ' Unicode en el fichero INI
            Dim sCadena As String = Replace(valor, "#", "#" & 35 & "#")
            Dim NewStr As String = ""

            If IsUnicode(sCadena) Then
                Dim s0 As Integer
                Dim s1 As Integer

                ' Colocar los textos unicode entre #
                s1 = Len(sCadena)

                For s0 = 1 To s1
                    Dim cad2 As String = Mid(sCadena, s0, 1)
                    ' Only characters above 255 are escaped; those from 128 to 255 pass through to
                    ' the code-page conversion. Example: the euro sign, code 8364, becomes #8364#.
                    ' Each half of a surrogate pair gets its own code, and GetString rebuilds both
                    ' halves.
                    If (AscW(cad2) > 255) Or (AscW(cad2) < 0) Then
                        cad2 = "#" & AscW(cad2) & "#"
                    End If
                    NewStr = NewStr & cad2
                Next
            Else
                NewStr = sCadena
            End If

            ' The result is ignored, so a failed write raises no error.
            SafeNativeMethods.WritePrivateProfileString(seccion, clave, NewStr, Me._iniFileInfo.FullName)

        Catch ex As Exception

            Throw GenerarArchivoIniException(MethodBase.GetCurrentMethod().Name, _
                                             Me._iniFileInfo, _
                                             seccion, _
                                             String.Empty, _
                                             String.Empty, _
                                             ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Esta función determina si una cadena es o no un codigo Unicode
    ''' </summary>
    Private Shared Function IsUnicode(ByVal input As [String]) As Boolean
        ' For any character above 127, UTF-8 needs at least two bytes while the ASCII count stays
        ' lower, so the counts differ whenever such a character is present.
        Dim asciiBytesCount As Integer = System.Text.Encoding.ASCII.GetByteCount(input)
        Dim unicodeBytesCount As Integer = System.Text.Encoding.UTF8.GetByteCount(input)
        Return asciiBytesCount <> unicodeBytesCount
    End Function

#End Region

#Region " Validaciones "

    ''' <summary>
    ''' This overload checks the section only; DeleteSection uses it.
    ''' </summary>
    Private Sub ValidarParametros(ByVal funcionLlamadora As String, ByVal seccion As String)

        If String.IsNullOrWhiteSpace(funcionLlamadora) Then
            funcionLlamadora = "No se ha proporcionado"
        End If

        If String.IsNullOrWhiteSpace(seccion) Then

            Throw GenerarArchivoIniException(funcionLlamadora, _
                                             Me._iniFileInfo, _
                                             seccion, _
                                             String.Empty, _
                                             String.Empty, _
                                             " [Sección] - Los valores [Nothing], [Empty], o [WhiteSpace] no están permitidos")
        End If

    End Sub

    Private Sub ValidarParametros(ByVal funcionLlamadora As String, ByVal seccion As String, ByVal clave As String)

        If String.IsNullOrWhiteSpace(funcionLlamadora) Then
            funcionLlamadora = "No se ha proporcionado"
        End If

        ' All problems are collected first, so one exception lists every empty argument.
        Dim msg As String = String.Empty

        If String.IsNullOrWhiteSpace(seccion) Then
            msg += " [Sección] - Los valores [Nothing], [Empty], o [WhiteSpace] no están permitidos"
            msg += Environment.NewLine
        End If

        If String.IsNullOrWhiteSpace(clave) Then
            msg += " [clave] - Los valores [Nothing], [Empty], o [WhiteSpace] no están permitidos"
            msg += Environment.NewLine
        End If

        If Not String.IsNullOrWhiteSpace(msg) Then

            Throw GenerarArchivoIniException(funcionLlamadora, _
                                             Me._iniFileInfo, _
                                             seccion, _
                                             clave, _
                                             String.Empty, _
                                             msg)
        End If

    End Sub

    Private Sub ValidarParametros(ByVal funcionLlamadora As String, ByVal seccion As String, ByVal clave As String, ByVal valor As String)

        If String.IsNullOrWhiteSpace(funcionLlamadora) Then
            funcionLlamadora = "No se ha proporcionado"
        End If

        Dim msg As String = String.Empty

        If String.IsNullOrWhiteSpace(seccion) Then
            msg += " [Sección] - Los valores [Nothing], [Empty], o [WhiteSpace] no están permitidos"
            msg += Environment.NewLine
        End If

        If String.IsNullOrWhiteSpace(clave) Then
            msg += " [clave] - Los valores [Nothing], [Empty], o [WhiteSpace] no están permitidos"
            msg += Environment.NewLine
        End If

        ' Callers replace an empty value by the marker before this check, so only a value that is
        ' white space alone fails here.
        If String.IsNullOrWhiteSpace(valor) Then
            msg += " [valor] - Los valores [Nothing], [Empty], o [WhiteSpace] no están permitidos"
            msg += Environment.NewLine
        End If


        If Not String.IsNullOrWhiteSpace(msg) Then

            Throw GenerarArchivoIniException(funcionLlamadora, _
                                             Me._iniFileInfo, _
                                             seccion, _
                                             clave, _
                                             valor, _
                                             msg)
        End If


    End Sub

#End Region

#Region " Generar Mensaje de Error "

    ''' <summary>
    ''' Generar un mensaje de error personalizado con la información de la ejecución del método nativo
    ''' </summary>
    ''' 
    Private Shared Function GenerarArchivoIniException(ByVal funcionLlamadora As String, _
                                                       ByVal nombreCompletoFicheroINI As FileInfo, _
                                                       ByVal seccion As String, _
                                                       ByVal clave As String, _
                                                       ByVal valor As String, _
                                                       ByVal mensajeError As String) As ArchivoIniException

        If String.IsNullOrWhiteSpace(funcionLlamadora) Then
            funcionLlamadora = "No se ha proporcionado"
        End If

        If String.IsNullOrWhiteSpace(seccion) Then
            seccion = "No se ha proporcionado"
        End If

        If String.IsNullOrWhiteSpace(clave) Then
            clave = "No se ha proporcionado"
        End If

        If String.IsNullOrWhiteSpace(valor) Then
            valor = "No se ha proporcionado"
        End If

        If String.IsNullOrWhiteSpace(mensajeError) Then
            mensajeError = "No se ha proporcionado"
        End If

        Using sw As New StringWriter(CultureInfo.CurrentCulture)

            sw.WriteLine("### ERROR ### ")
            sw.WriteLine("Hora (UTC) ....: [{0}] ", DateTime.UtcNow.ToString("u", CultureInfo.CurrentCulture))

            sw.WriteLine("-----------------------")
            ' GetCurrentMethod runs inside this class, so the class shown is always IniFile,
            ' whoever called.
            sw.WriteLine("Clase .........: [{0}] ", MethodBase.GetCurrentMethod().DeclaringType.Name)
            sw.WriteLine("Función .......: [{0}] ", funcionLlamadora)

            sw.WriteLine("-----------------------")
            ' Only the file name is shown, not its folder.
            sw.WriteLine("Fichero INI ...: [{0}] ", nombreCompletoFicheroINI.Name)
            sw.WriteLine("Sección .......: [{0}] ", seccion)
            sw.WriteLine("Clave .........: [{0}] ", clave)
            sw.WriteLine("Valor .........: [{0}] ", valor)

            sw.WriteLine("-----------------------")
            sw.WriteLine("Mensaje Error .:       ")
            sw.WriteLine(mensajeError)

            sw.WriteLine("-----------------------")

            sw.Flush()

            Dim cadena As String = sw.ToString()
            Return New ArchivoIniException(cadena)

        End Using

    End Function

#End Region

#Region " Implementaciones Métodos "

#Region " IDisposable "

    Private _disposedValue As Boolean ' To detect redundant calls

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Calls after the first one do nothing.
        If Not _disposedValue Then
            If disposing Then
            End If

            ' Establecer campos grandes en nulos
            Me._iniFileInfo = Nothing
        End If
        _disposedValue = True
    End Sub


    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

#End Region

End Class

End Namespace
