''' <summary>
''' Drives the program's connection setup through its own dialogs, which are answered by handlers
''' that Esperar queues before Arrancar starts the program. Handlers nested inside the connection
''' dialog's handler are queued before the button that raises their message is pressed. They store
''' what they see in local variables, and the asserts read those only after Arrancar returns. The
''' INI written by Grabar is then read back directly, corrected, and used by a fresh Conectar on a
''' dropped database.
''' </summary>
Public Class ConexionTests
    ''' <summary>
    ''' With no INI the program asks for the connection; Probar tries it (making the database),
    ''' Grabar keeps it encrypted in the INI, a failed start (splash shown) asks again, and
    ''' Finalizar ends the program. With the INI right, Conectar makes a missing database itself.
    ''' </summary>
    <Fact>
    Public Sub SinIniPideLaConexionLaPruebaLaGrabaCifradaYfinalizar()
        Const Base As String = "remisiones_p1"
        ' Opened on the mysql schema rather than on Base, so it stays usable while Base is dropped
        ' and made again.
        Dim cnnServidor As OdbcConnection = AbrirPruebas(NuevaBdD("mysql"))
        Dim stHay As String = "SELECT COUNT(*) FROM information_schema.SCHEMATA WHERE SCHEMA_NAME = '" & Base & "'"
        EjecutarGuion(cnnServidor, "DROP DATABASE IF EXISTS " & Base)
        ' No stBase is given, so only the path is set and no connection is written, which makes
        ' the program ask for one.
        Dim stIni As String = IniNuevo()
        Dim stPorOmision As String = Nothing, stProbar As String = Nothing, inHayAlProbar As Integer
        Dim stError As String = Nothing, stSplash As String = Nothing, blOtraVez As Boolean
        Esperar("frmDatosDeConexion",
                Sub(d)
                    ' Taken before anything is typed: an empty server and "remisiones" as the
                    ' database give "|remisiones".
                    stPorOmision = d.Texto("txtServidor") & "|" & d.Texto("txtBaseDD")
                    d.Poner("txtServidor", "localhost")
                    d.Poner("txtUsuario", "pelme")
                    d.Poner("txtPassword", "pelme")
                    d.Poner("txtPuerto", "3306")
                    d.Poner("txtBaseDD", Base)
                    Esperar("Conexión correcta", Sub(m)
                                                     stProbar = m.Textos()
                                                     ' Counted while the confirmation is up, to show that
                                                     ' Probar itself made the database.
                                                     inHayAlProbar = Escalar(cnnServidor, stHay)
                                                     m.Close()
                                                 End Sub)
                    d.Pulsar("Probar")
                    ' A wrong password kept: the start fails with the splash up and asks again
                    d.Poner("txtPassword", "mala")
                    Esperar("Ocurrió un error", Sub(m)
                                                    stSplash = String.Join(vbLf, Application.OpenForms.OfType(Of frmSplash).Where(Function(s) s.Visible).Select(Function(s) s.Textos()))
                                                    stError = m.Textos()
                                                    m.Close()
                                                End Sub)
                    ' The dialog's second appearance, after the failed start; Finalizar there ends
                    ' the program, which the IsDisposed check confirms.
                    Esperar("frmDatosDeConexion", Sub(d2)
                                                      blOtraVez = True
                                                      d2.Pulsar("Finalizar")
                                                  End Sub)
                    d.Pulsar("Grabar")
                End Sub)
        Dim frm As frmInicial = Arrancar(False)
        Assert.True(frm.IsDisposed)
        Assert.Equal("|remisiones", stPorOmision)
        Assert.Contains("Conexión correcta al servidor indicado", stProbar)
        Assert.Equal(1, inHayAlProbar)
        Assert.Contains("Intentando conectar al servidor...", stSplash)
        Assert.Contains("Remisiones por marca", stSplash)
        Assert.Contains("Access denied", stError)
        Assert.True(blOtraVez)

        Dim ini As New DeINIs, cr As New Criptografia
        Dim llaves() As String = {"Ruta", "Usuario", "Contraseña", "Puerto", "Base de datos a usar"}
        Dim guardado = llaves.Select(Function(l) ini.LeeIni("Conexión", l, stIni)).ToList()
        ' Every value decrypts back to what was typed, the bad password included, and the next
        ' line shows that none is stored as plain text.
        Assert.Equal({"localhost", "pelme", "mala", "3306", Base}, guardado.Select(Function(v) cr.Desencripta(v)))
        Assert.DoesNotContain(guardado, Function(v) v = "localhost" OrElse v = "pelme" OrElse v = Base)

        ' The INI made right again and the database gone: Conectar reads the INI and makes it
        ini.EscribeIni("Conexión", "Contraseña", cr.Encripta("pelme"), stIni)
        EjecutarGuion(cnnServidor, "DROP DATABASE " & Base)
        Dim deConex As New Conexion, deBdD As New BasesDD
        Assert.True(deConex.Conectar(deBdD, stIni))
        Try
            Assert.Equal(1, Escalar(cnnServidor, stHay))
            ' Conectar leaves the splash up with its last status, so the Finally closes it and
            ' drops the database even when an assert fails.
            Assert.Equal("Verificando base de datos y tablas...", deConex.EtiquetaSplash.Text)
            Assert.True(deConex.EtiquetaSplash.FindForm().Visible)
        Finally
            deConex.CerrarSplash()
            EjecutarGuion(cnnServidor, "DROP DATABASE " & Base)
        End Try
    End Sub
End Class
