Imports System.IO
Imports HerramientaCalendarios2022.Util.Ini
Imports Xunit

''' <summary>
''' Each test works on its own file in its own temporary folder.
''' </summary>
Public Class IniFileTests
    Implements IDisposable

    ''' <summary>
    ''' A random folder under the temp path that does not exist yet. The first test finding the file
    ''' proves that the IniFile constructor creates the folder too.
    ''' </summary>
    Private ReadOnly carpeta As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    ''' <summary>
    ''' Field initialisers run once per test instance, so every test gets a fresh folder and file.
    ''' </summary>
    Private ReadOnly ini As New IniFile(New FileInfo(Path.Combine(carpeta, "prueba.ini")))

    <Fact>
    Public Sub FicheroNuevo_TieneLaSeccionInformacion()
        ' The file exists straight after construction, already seeded with an Información section
        ' holding Autor and Fecha última actualización.
        Assert.True(File.Exists(ini.IniFileInfo.FullName))
        Assert.Equal({"Información"}, ini.GetSectionNames())
        Assert.Equal("Autor de Ejemplo", ini.GetString("Información", "Autor", "ninguno"))
        ' The section is asked for in lower case here, so section names match regardless of case.
        Assert.Contains("Fecha última actualización", ini.GetKeyNames("información"))
    End Sub

    <Fact>
    Public Sub CadenaConAlmohadillaYCaracterMayorDe255_SeLeeComoSeEscribio()
        ' The leading # and the € and ≈ characters, whose codes are above 255, must come back
        ' unchanged.
        ini.WriteValue("Textos", "Precio", "#1 cuesta 5 € ≈ ok")
        Assert.Equal("#1 cuesta 5 € ≈ ok", ini.GetString("Textos", "Precio", "nada"))
    End Sub

    <Fact>
    Public Sub EnteroDobleYBooleano_SeLeenComoSeEscribieron()
        ini.WriteValue("Numeros", "Entero", -12345)
        ini.WriteValue("Numeros", "Doble", 2.5)
        ini.WriteValue("Numeros", "Booleano", True)
        ' 1.5E-10 checks that a double stored in exponent form reads back exactly.
        ini.WriteValue("Numeros", "Exponente", 1.5E-10)
        Assert.Equal(-12345, ini.GetInt32("Numeros", "Entero", 0))
        Assert.Equal(2.5, ini.GetDouble("Numeros", "Doble", 0))
        Assert.Equal(1.5E-10, ini.GetDouble("Numeros", "Exponente", 0))
        Assert.True(ini.GetBoolean("Numeros", "Booleano", False))
    End Sub

    <Fact>
    Public Sub ValorVacio_SeLeeVacio()
        ' An empty value counts as present: it reads back empty instead of falling back to the
        ' default.
        ini.WriteValue("Textos", "Vacio", String.Empty)
        Assert.Equal(String.Empty, ini.GetString("Textos", "Vacio", "por defecto"))
    End Sub

    <Fact>
    Public Sub ClaveQueNoExiste_DaElValorPorDefecto()
        ini.WriteValue("Textos", "Otra", "valor")
        Assert.Equal("por defecto", ini.GetString("Textos", "NoExiste", "por defecto"))
        ' A section that does not exist also yields the default, here through the integer reader.
        Assert.Equal(7, ini.GetInt32("NoExiste", "NoExiste", 7))
    End Sub

    <Fact>
    Public Sub DeleteKeyYDeleteSection_QuitanLoQueNombran()
        ini.WriteValue("Borrar", "Uno", "1")
        ini.WriteValue("Borrar", "Dos", "2")
        ini.WriteValue("Quedar", "Tres", "3")

        ini.DeleteKey("Borrar", "Uno")
        ' Only Uno goes; Dos stays in the same section.
        Assert.Equal({"Dos"}, ini.GetKeyNames("Borrar"))

        ini.DeleteSection("Borrar")
        ' Deleting Borrar leaves the other sections and their values in place, listed in the order
        ' they were created.
        Assert.Equal({"Información", "Quedar"}, ini.GetSectionNames())
        Assert.Equal("3", ini.GetString("Quedar", "Tres", "nada"))
    End Sub

    <Fact>
    Public Sub Listados_DevuelvenLoEscrito()
        ini.WriteValue("Colores", "Rojo", "FF0000")
        ini.WriteValue("Colores", "Verde", "00FF00")
        ' ROJO differs from Rojo only in case, so it overwrites Rojo instead of adding a third
        ' key. The key list keeps the first spelling, and the dictionary holds CC0000.
        ini.WriteValue("Colores", "ROJO", "CC0000")

        Assert.Equal({"Información", "Colores"}, ini.GetSectionNames())
        Assert.Equal({"Rojo", "Verde"}, ini.GetKeyNames("Colores"))
        Dim valores As Dictionary(Of String, String) = ini.GetSectionValuesToDictionary("Colores")
        Assert.Equal("CC0000", valores("Rojo"))
        Assert.Equal("00FF00", valores("Verde"))
    End Sub

    <Fact>
    Public Sub SeccionOClaveEnBlanco_LanzaArchivoIniException()
        ' A section of one space, an empty key and an empty section name to delete each raise
        ' ArchivoIniException.
        Assert.Throws(Of ArchivoIniException)(Sub() ini.WriteValue(" ", "Clave", "valor"))
        Assert.Throws(Of ArchivoIniException)(Sub() ini.GetString("Seccion", "", "valor"))
        Assert.Throws(Of ArchivoIniException)(Sub() ini.DeleteSection(""))
    End Sub

    <Fact>
    Public Sub NombreCompletoDeClase_DaElFicheroDeLaClaseJuntoAlEnsamblado()
        Dim ensamblado As String = GetType(IniFile).Assembly.Location
        Dim version As FileVersionInfo = FileVersionInfo.GetVersionInfo(ensamblado)
        ' Expected path: DatosPrograma beside the assembly, then a folder named from the four
        ' file-version parts joined by underscores, then the class name's last dotted segment plus
        ' .ini.
        Dim datos As String = Path.Combine(Path.GetDirectoryName(ensamblado), "DatosPrograma")
        Dim carpetaVersion As String = Path.Combine(datos, String.Format("{0}_{1}_{2}_{3}", version.FileMajorPart,
                                                    version.FileMinorPart, version.FileBuildPart, version.FilePrivatePart))
        ' Remembered so that the Finally block removes DatosPrograma only if this test created it.
        Dim habiaDatos As Boolean = Directory.Exists(datos)
        Try
            Using iniClase As New IniFile("Espacio.De.Nombres.ClasePrueba")
                Assert.Equal(Path.Combine(carpetaVersion, "ClasePrueba.ini"), iniClase.IniFileInfo.FullName)
                Assert.True(File.Exists(iniClase.IniFileInfo.FullName))
            End Using
        Finally
            ' The Finally block runs even when an assertion fails, so no class file is left
            ' behind.
            File.Delete(Path.Combine(carpetaVersion, "ClasePrueba.ini"))
            If Not habiaDatos AndAlso Directory.Exists(datos) Then Directory.Delete(datos, True)
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Disposed before the folder is deleted, so the file is released first.
        ini.Dispose()
        ' The recursive delete removes the file together with the random folder.
        Directory.Delete(carpeta, True)
    End Sub
End Class
