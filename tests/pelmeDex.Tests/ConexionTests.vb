''' <summary>
''' Connection set-up (Conexion, frmDatosDeConexion, frmSplash), users (AuxiliarUsuarios,
''' frmLoginFlat) and the USB access file.
''' </summary>
Public Class ConexionTests
    ''' <summary>
    ''' Each test drops or recreates this base, so it is kept apart from pelme_pruebas.
    ''' </summary>
    Private Const BaseNueva As String = "pelme_conexion"

    ''' <summary>
    ''' Fills every field of the connection dialog with the local server's values, leaving only the
    ''' password to the caller.
    ''' </summary>
    Private Shared Sub LlenarDialogo(ByVal f As Form, ByVal stPassword As String)
        Dim dlg As frmDatosDeConexion = f
        dlg.txtServidor.Text = "localhost"
        dlg.txtUsuario.Text = "pelme"
        dlg.txtPassword.Text = stPassword
        dlg.txtPuerto.Text = "3306"
        dlg.txtBaseDD.Text = BaseNueva
    End Sub

    <Fact>
    Public Sub ConectarPideLosDatosLosGuardaCifradosYCreaLaBase()
        Dim deBdD As BasesDD = NuevaBdD()
        ' The base is dropped first, so Conectar must create it.
        deBdD.EjecutarSQL(deBdD, "DROP DATABASE IF EXISTS " & BaseNueva, False)
        Dim stIni As String = Path.Combine(CarpetaNueva(), "prueba.ini")
        Dim nueva As New BasesDD
        Dim conex As New Conexion
        conex.NombrePrograma = "Programa de prueba"
        Dim mensajes As New List(Of String)
        ' The dialog opens on an empty INI; Probar tests and creates the base, Grabar saves and closes
        Responder(Sub(f)
                      LlenarDialogo(f, "pelme")
                      ' This nested Responder starts inside the dialog's handler, so it catches
                      ' the message that the test button shows while the dialog is open.
                      Responder(Sub(m)
                                    mensajes.Add(m.Textos())
                                    m.Close()
                                End Sub)
                      ' Button2 is pressed before Button1, so the connection is tested and the
                      ' base made before the values are saved and the dialog closed.
                      f.Pulsar("Button2")
                      f.Pulsar("Button1")
                  End Sub)
        ' Conectar fills cMiBase of the BasesDD it is given from the saved values.
        Assert.True(conex.Conectar(nueva, stIni))
        Assert.Contains("Conexión correcta al servidor indicado", mensajes(0))
        Assert.Equal(BaseNueva, nueva.cMiBase)
        ' Conectar leaves the splash open with this status text, so the test must close it through
        ' CerrarSplash, as the check at 432 confirms.
        Assert.Equal("Verificando base de datos y tablas...", conex.EtiquetaSplash.Text)
        Dim splash As frmSplash = Application.OpenForms.OfType(Of frmSplash).Single()
        Assert.Same(splash.Label1, conex.EtiquetaSplash)
        Assert.Equal("Programa de prueba", splash.lblPrograma.Text)
        conex.CerrarSplash()
        Assert.Empty(Application.OpenForms.OfType(Of frmSplash))

        ' The INI holds the values encrypted; the ODBC key of the registry gets them in clear, all
        ' but the password, which goes encrypted there too
        Dim ini As New DeINIs, cripto As New Criptografia
        ' No plain "pelme" may appear anywhere in the INI, neither user nor password.
        Assert.DoesNotContain("pelme", File.ReadAllText(stIni))
        Assert.Equal("pelme", cripto.Desencripta(ini.LeeIni("Conexión", "Usuario", stIni)))
        Dim odbc = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\ODBC\ODBC.INI\myodbc3-test")
        Assert.Equal("localhost", odbc.GetValue("SERVER"))
        Assert.Equal(BaseNueva, odbc.GetValue("DATABASE"))
        Assert.Equal("pelme", cripto.Desencripta(odbc.GetValue("PWD")))

        ' Next start: no dialog, and a dropped base is made again
        deBdD.EjecutarSQL(deBdD, "DROP DATABASE " & BaseNueva, False)
        Dim otra As New BasesDD
        ' No Responder is running here, so the test expects no dialog at all when the INI already
        ' holds the values.
        Assert.True(conex.Conectar(otra, stIni))
        conex.CerrarSplash()
        Dim cnn As New OdbcConnection
        ' False opens quietly; HayBaseDD then proves that Conectar made the dropped base again.
        Assert.True(otra.AbrirConexion(cnn, otra, False))
        Assert.True(otra.HayBaseDD(cnn, BaseNueva))
        otra.CerrarBdD(cnn)
    End Sub

    <Fact>
    Public Sub ConexionFallidaVuelveAlDialogoYFinalizarTermina()
        Dim stIni As String = Path.Combine(CarpetaNueva(), "prueba.ini")
        Dim conex As New Conexion
        Dim vistos As New List(Of String)
        ' The flag is recorded inside the timer and asserted afterwards, because an assertion
        ' failing inside the timer would not reach the test.
        Dim blSinServidorSeQueda As Boolean
        ' A required field left empty keeps the dialog open; an empty password is saved as DATO
        ' VACIO, the connection then fails with a message and the dialog comes back for Finalizar
        Responder(Sub(f)
                      vistos.Add(f.Textos())
                      If vistos.Count = 1 Then
                          LlenarDialogo(f, "")
                          Dim dlg As frmDatosDeConexion = f
                          dlg.txtServidor.Text = ""
                          f.Pulsar("Button1")
                          ' Pressing Button1 with the server empty must leave the dialog visible;
                          ' the server is then restored and Button1 pressed again.
                          blSinServidorSeQueda = f.Visible
                          dlg.txtServidor.Text = "localhost"
                          f.Pulsar("Button1")
                      ElseIf TypeOf f Is frmDatosDeConexion Then
                          f.Pulsar("btnFin")
                      Else
                          f.Close()
                      End If
                  End Sub, 3)
        Assert.False(conex.Conectar(New BasesDD, stIni))
        Assert.True(blSinServidorSeQueda)
        Assert.Contains("Ocurrió un error al tratar de conectar al servidor 'localhost'", vistos(1))
        Assert.Equal(3, vistos.Count)
        Dim ini As New DeINIs, cripto As New Criptografia
        Assert.Equal("DATO VACIO", cripto.Desencripta(ini.LeeIni("Conexión", "Contraseña", stIni)))

        ' The next start writes that empty password over the one the ODBC key held
        Const stOdbc As String = "Software\ODBC\ODBC.INI\myodbc3-test"
        ' A stale password is planted so the next line can show that it gets overwritten.
        Microsoft.Win32.Registry.CurrentUser.CreateSubKey(stOdbc).SetValue("PWD", "vieja")
        ' Two forms this time: the connection error message, then the dialog.
        Responder(Sub(f) If TypeOf f Is frmDatosDeConexion Then f.Pulsar("btnFin") Else f.Close(), 2)
        Assert.False(conex.Conectar(New BasesDD, stIni))
        ' The DATO VACIO marker is written to the registry as an empty password.
        Assert.Equal("", Microsoft.Win32.Registry.CurrentUser.OpenSubKey(stOdbc).GetValue("PWD"))
    End Sub

    <Fact>
    Public Sub UnaBaseQueNoSePuedeCrearCierraElSplashYvuelveAlDialogo()
        Dim stIni As String = Path.Combine(CarpetaNueva(), "prueba.ini")
        Dim ini As New DeINIs, cripto As New Criptografia
        ' The values are written to the INI already encrypted, so no dialog is needed; the
        ' 70-character base name is longer than the 64 characters MariaDB allows for a database
        ' name.
        For Each par In {({"Ruta", "localhost"}), ({"Usuario", "pelme"}), ({"Contraseña", "pelme"}), ({"Puerto", "3306"}), ({"Base de datos a usar", New String("x"c, 70)})}
            ini.EscribeIni("Conexión", par(0), cripto.Encripta(par(1)), stIni)
        Next
        ' Two "cannot create" messages, then the dialog, with no splash left on screen
        Dim splashes As Integer = -1
        Responder(Sub(f)
                      If TypeOf f Is frmDatosDeConexion Then
                          ' The count is taken at the moment the dialog shows, to prove that the
                          ' splash was already closed.
                          splashes = Application.OpenForms.OfType(Of frmSplash).Count(Function(s) s.Visible)
                          f.Pulsar("btnFin")
                      Else
                          f.Close()
                      End If
                  End Sub, 3)
        Assert.False(New Conexion().Conectar(New BasesDD, stIni))
        Assert.Equal(0, splashes)
    End Sub

    <Fact>
    Public Sub CrearODBCparaPZEscribeElDSN()
        ' ODBCINI names the file where the DSN is written, and the checks read it back.
        Dim stOdbcIni As String = Environment.GetEnvironmentVariable("ODBCINI")
        Dim conex As New Conexion
        ' The Database written comes out as datos1, not the cMiBase of the BasesDD passed in.
        conex.CrearODBCparaPZ("pz-prueba", NuevaBdD())
        Dim ini As New DeINIs
        Assert.Equal("MySQL ODBC 3.51 Driver", ini.LeeIni("pz-prueba", "Driver", stOdbcIni))
        Assert.Equal("localhost", ini.LeeIni("pz-prueba", "Server", stOdbcIni))
        Assert.Equal("datos1", ini.LeeIni("pz-prueba", "Database", stOdbcIni))
        Assert.Equal("3306", ini.LeeIni("pz-prueba", "Port", stOdbcIni))
    End Sub

    ''' <summary>
    ''' Holds the fields that PedirUsuario fills; the test reads Usuario, Nombre, Modulos and
    ''' IdUsuario back from it.
    ''' </summary>
    Private Class Usuario
        Public Usuario, Nombre, Password, Modulos, MasDatos As String
        Public IdUsuario, ColorFondo, FondoControles As Integer
        Public FormatoNormal As Boolean
    End Class

    <Fact>
    Public Sub UsuarioPorDefectoIngresoYSalida()
        Dim deBdD As BasesDD = NuevaBdD()
        Dim cnn As OdbcConnection = AbrirPruebas(deBdD)
        CargarEsquema(cnn)
        EjecutarGuion(cnn, "DELETE FROM usuarios; DELETE FROM usuariosconectados")
        Dim deAux As New AuxiliarUsuarios
        deAux.SiCreaUsuarioDefault(deBdD, 5)
        ' The second call must not add a row, so the count stays at 1.
        deAux.SiCreaUsuarioDefault(deBdD, 5)
        Assert.Equal(1, deBdD.LastRec(cnn, "usuarios"))
        ' LeeModulos is an SQL expression; after SiCreaUsuarioDefault with 5, the default user's
        ' modules read as five S.
        Assert.Equal("SSSSS", Escalar(cnn, "SELECT " & deAux.LeeModulos & " FROM usuarios"))

        Dim conex As New Conexion, quien As New Usuario
        Dim mensajes As New List(Of String)
        Responder(Sub(f)
                      Dim login As frmLoginFlat = f
                      ' Two messages are expected: one for the empty user name, then one for the
                      ' lower-case password, which is rejected.
                      Responder(Sub(m)
                                    mensajes.Add(m.Textos())
                                    m.Close()
                                End Sub, 2)
                      f.Pulsar("OK")
                      login.UsernameTextBox.Text = "SUPERVISOR"
                      login.PasswordTextBox.Text = "supervisor"
                      f.Pulsar("OK")
                      Assert.True(f.Visible)
                      login.PasswordTextBox.Text = "SUPERVISOR"
                      f.Pulsar("OK")
                  End Sub)
        Assert.True(conex.PedirUsuario(deBdD, deAux, quien))
        Assert.Contains("Escriba el nombre del usuario", mensajes(0))
        Assert.Contains("El usuario o la contraseña no son correctos", mensajes(1))
        Assert.Equal("SUPERVISOR", quien.Usuario)
        Assert.Equal("ADMINISTRADOR DEL SISTEMA", quien.Nombre)
        Assert.Equal("SSSSS", quien.Modulos)
        Assert.True(quien.IdUsuario > 0)

        ' Cancel makes PedirUsuario return False and leaves quien.Usuario as Nothing.
        Responder(Sub(f) f.Pulsar("Cancel"))
        Assert.False(conex.PedirUsuario(deBdD, deAux, quien))
        Assert.Null(quien.Usuario)

        Dim shId As Int16 = conex.RegistraIngreso(deBdD, cnn, "SUPERVISOR", "yyyy-MM-dd")
        Assert.Equal(1, deBdD.LastRec(cnn, "usuariosconectados WHERE Usuario = 'SUPERVISOR' AND Conectado = 1 AND FechaIngreso = CURDATE()"))
        ' A second login of the same user on the same day returns the same Id instead of opening
        ' another session.
        Assert.Equal(shId, conex.RegistraIngreso(deBdD, cnn, "SUPERVISOR", "yyyy-MM-dd"))
        ' The exit marks that session row as disconnected and stamps FechaSalida with today's
        ' date.
        conex.RegistraSalida(deBdD, cnn, shId, "yyyy-MM-dd")
        Assert.Equal(1, deBdD.LastRec(cnn, "usuariosconectados WHERE Id = " & shId & " AND Conectado = 0 AND FechaSalida = CURDATE()"))
        deBdD.CerrarBdD(cnn)
    End Sub

    <Fact>
    Public Sub CodecsDeLosCamposDeUsuarios()
        Dim deBdD As BasesDD = NuevaBdD()
        Dim cnn As OdbcConnection = AbrirPruebas(deBdD)
        CargarEsquema(cnn)
        EjecutarGuion(cnn, "DELETE FROM usuarios")
        Dim deAux As New AuxiliarUsuarios
        Dim cripto As New Criptografia
        ' AsignarCodecs gives the helper one key per field, and CampoPassword then shows 'p1' used
        ' for Codigo.
        cripto.AsignarCodecs(deAux, "u1", "n1", "p1", "m1")
        deBdD.AgregaCampo("Usuario", deAux.EscribeUsuario("CAJERO"), Nothing)
        deBdD.AgregaCampo("Codigo", deAux.EscribePassword("clave"), Nothing)
        deBdD.AgregarRegistro(cnn, "usuarios")
        Assert.Equal("clave", Escalar(cnn, "SELECT " & deAux.LeePassword & " FROM usuarios WHERE " & deAux.BusquedaUsuario("CAJERO")))
        Assert.Equal("DECODE(Codigo,'p1')", deAux.CampoPassword())
        ' With the default codecs the same row does not decode to the user
        Assert.Equal(0, deBdD.LastRec(cnn, "usuarios WHERE " & New AuxiliarUsuarios().BusquedaUsuario("CAJERO")))
        deBdD.CerrarBdD(cnn)
    End Sub

    <Fact>
    Public Sub ArchivoDeAccesoRechazadoConSuCodigo()
        ' Drive letters do not exist here: "/" stands for the drive, so the file is "/:\<name>"
        Dim deAux As New AuxiliarUsuarios
        ' The random name keeps this file from clashing with any file already in that location.
        Dim stNombre As String = "acceso-" & Guid.NewGuid.ToString("N") & ".pz"
        Dim u, p, v, s As String
        ' 1 is the result when the access file does not exist.
        Assert.Equal(1, deAux.AccesoElectronico(stNombre, u, p, v, s))
        Try
            deAux.CrearAccesoElectronico(stNombre, "/", "SUPERVISOR", "clave", Today.AddDays(30))
            ' The drive's serial cannot be read here, so the file does not match its drive
            Assert.Equal(3, deAux.AccesoElectronico(stNombre, u, p, v, s))
            Assert.Null(u)
            ' nor does a file whose serial block is blank
            Dim bytes As Byte() = File.ReadAllBytes("/:\" & stNombre)
            ' Positions 486 to 493 are overwritten with spaces, and the file is still rejected
            ' with 3.
            For i = 486 To 493
                bytes(i) = 32
            Next
            File.WriteAllBytes("/:\" & stNombre, bytes)
            Assert.Equal(3, deAux.AccesoElectronico(stNombre, u, p, v, s))
            ' A zero at position 189 changes the rejection from 3 to 2.
            bytes(189) = 0
            File.WriteAllBytes("/:\" & stNombre, bytes)
            Assert.Equal(2, deAux.AccesoElectronico(stNombre, u, p, v, s))
        Finally
            ' The access file lies outside the scratch folders, so it is deleted whatever the
            ' outcome.
            File.Delete("/:\" & stNombre)
        End Try
    End Sub
End Class
