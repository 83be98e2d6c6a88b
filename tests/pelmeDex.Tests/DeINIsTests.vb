''' <summary>
''' Covers DeINIs reading and writing INI files, each test using a new temporary folder that is
''' deleted in Finally. EscribeIni trims the section and key, adds the .ini extension, resolves a
''' bare file name to the program folder, and passes the resolved name back through its argument.
''' LeeIni reads values back and gives Nothing or empty for missing or empty entries.
''' LeerInicialesDelIni reads with a default that is stored when the key is missing, and
''' ExisteSeccionOllave tests for a section or for a key inside one.
''' </summary>
Public Class DeINIsTests
    <Fact>
    Public Sub LaConexionSeGuardaCifradaEnElIniYseLee()
        Dim stCarpeta As String = CarpetaNueva()
        Try
            ' As frmDatosDeConexion writes it and Conexion reads it: one section variable for all keys.
            Dim stIni As String = Path.Combine(stCarpeta, "Programa.ini")
            Dim stSeccion As String = "Conexión"
            Dim ini As New DeINIs
            Dim cripto As New Criptografia
            ' Each value is encrypted before it is written, so the file never holds the plain
            ' text.
            ini.EscribeIni(stSeccion, "Ruta", cripto.Encripta("db.pelme.mx"), stIni)
            ini.EscribeIni(stSeccion, "Contraseña", cripto.Encripta("Año\Clave"), stIni)
            ini.EscribeIni(stSeccion, "Puerto", cripto.Encripta("3306"), stIni)
            Assert.DoesNotContain("db.pelme.mx", File.ReadAllText(stIni))
            Assert.Equal("db.pelme.mx", cripto.Desencripta(ini.LeeIni(stSeccion, "Ruta", stIni)))
            Assert.Equal("Año\Clave", cripto.Desencripta(ini.LeeIni(stSeccion, "Contraseña", stIni)))
            Assert.Equal("3306", cripto.Desencripta(ini.LeeIni(stSeccion, "Puerto", stIni)))
            ' The same section variable is passed to every call, so it must come back unchanged.
            Assert.Equal("Conexión", stSeccion)
        Finally
            Directory.Delete(stCarpeta, True)
        End Try
    End Sub

    <Fact>
    Public Sub NombresCorchetesYvaloresVacios()
        Dim stCarpeta As String = CarpetaNueva()
        Try
            Dim ini As New DeINIs
            Dim stArchivo As String = Path.Combine(stCarpeta, "ajustes")
            ' Spaces and brackets around the section and key are trimmed, and the section is
            ' written with a single pair of brackets.
            ini.EscribeIni(" [Datos] ", " Clave ", "valor", stArchivo)
            ' The name is passed by reference and comes back with the extension.
            Assert.Equal(Path.Combine(stCarpeta, "ajustes.ini"), stArchivo)
            Assert.True(File.Exists(stArchivo))
            Assert.Contains("[Datos]", File.ReadAllText(stArchivo))
            Assert.DoesNotContain("[[", File.ReadAllText(stArchivo))
            ' Reading also accepts the file name without its extension.
            Assert.Equal("valor", ini.LeeIni("Datos", "Clave", Path.Combine(stCarpeta, "ajustes")))

            ' Nothing is written as two single quotes and, like an empty value, reads back as
            ' Nothing.
            ini.EscribeIni("Datos", "Vacio", Nothing, stArchivo)
            ini.EscribeIni("Datos", "Tambien", "", stArchivo)
            Assert.Contains("Vacio=''", File.ReadAllText(stArchivo))
            Assert.Null(ini.LeeIni("Datos", "Vacio", stArchivo))
            Assert.Null(ini.LeeIni("Datos", "Tambien", stArchivo))
            ' A missing key, section or file gives Nothing or an empty string without an
            ' exception.
            Assert.True(String.IsNullOrEmpty(ini.LeeIni("Datos", "NoHay", stArchivo)))
            Assert.True(String.IsNullOrEmpty(ini.LeeIni("Otra", "Clave", stArchivo)))
            Assert.True(String.IsNullOrEmpty(ini.LeeIni("Datos", "Clave", Path.Combine(stCarpeta, "falta.ini"))))

            ' A bare name is the program's file, wherever the current folder is
            Dim stPrevia As String = Environment.CurrentDirectory
            ' The current folder is switched to show that a name without a folder ignores it.
            Environment.CurrentDirectory = stCarpeta
            Dim stSuelto As String = "pelme_suelto"
            ini.EscribeIni("Datos", "Clave", "suelto", stSuelto)
            ' The folder is restored right after the write, so the later reads and the cleanup use
            ' the original folder.
            Environment.CurrentDirectory = stPrevia
            Assert.Equal(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "pelme_suelto.ini"), stSuelto)
            Assert.Equal("suelto", ini.LeeIni("Datos", "Clave", stSuelto))
            ' This file lies beside the program, outside the temporary folder, so it is deleted
            ' separately.
            File.Delete(stSuelto)
        Finally
            Directory.Delete(stCarpeta, True)
        End Try
    End Sub

    <Fact>
    Public Sub LeerInicialesEscribeElDefaultSoloSiFalta()
        Dim stCarpeta As String = CarpetaNueva()
        Try
            Dim ini As New DeINIs
            Dim stIni As String = Path.Combine(stCarpeta, "iniciales.ini")
            ' With no value stored, the default is returned and also written into the file.
            Assert.Equal("Matriz", ini.LeerInicialesDelIni("Empresa", "Sucursal", "Matriz", stIni))
            Assert.Equal("Matriz", ini.LeeIni("Empresa", "Sucursal", stIni))
            ini.EscribeIni("Empresa", "Sucursal", "Norte", stIni)
            ' Once a value exists, the default is ignored.
            Assert.Equal("Norte", ini.LeerInicialesDelIni("Empresa", "Sucursal", "Matriz", stIni))
            Assert.Equal("Norte", ini.LeeIni("Empresa", "Sucursal", stIni))
        Finally
            Directory.Delete(stCarpeta, True)
        End Try
    End Sub

    <Fact>
    Public Sub ExisteSeccionOllaveBuscaSoloEnSuSeccion()
        Dim stCarpeta As String = CarpetaNueva()
        Try
            Dim stIni As String = Path.Combine(stCarpeta, "existe.ini")
            ' The file is written directly, with one key that has leading spaces and spaces around
            ' "=".
            File.WriteAllText(stIni, "[Uno]" & vbCrLf & "Alfa=1" & vbCrLf & "[Dos]" & vbCrLf & "Beta=2" & vbCrLf & "  Delta = 4" & vbCrLf)
            Dim ini As New DeINIs
            ' Section names match without regard to case, with or without brackets.
            Assert.True(ini.ExisteSeccionOllave(stIni, "[uno]"))
            ' Keys match without regard to case or surrounding spaces, and only within the named
            ' section, so Beta is found under Dos but not under Uno.
            Assert.True(ini.ExisteSeccionOllave(stIni, "Dos", "beta"))
            Assert.True(ini.ExisteSeccionOllave(stIni, "Dos", "Delta"))
            Assert.False(ini.ExisteSeccionOllave(stIni, "Uno", "Beta"))
            Assert.False(ini.ExisteSeccionOllave(stIni, "Dos", "Gama"))
            Assert.False(ini.ExisteSeccionOllave(stIni, "Tres"))
        Finally
            Directory.Delete(stCarpeta, True)
        End Try
    End Sub
End Class
