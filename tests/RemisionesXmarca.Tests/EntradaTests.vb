''' <summary>
''' Checks sign-in on a fresh database whose INI already holds the connection, so no connection
''' dialog shows and the login dialog comes first. Within one appearance of that dialog the handler
''' tries the password in the wrong case, then the right one. The usuariosconectados row is checked
''' while the main window is open, again after Cerrar, and once more after a second start that is
''' cancelled at login.
''' </summary>
Public Class EntradaTests
    ''' <summary>
    ''' On an empty usuarios the program makes SUPERVISOR/SUPERVISOR; a wrong password is
    ''' refused with the dialog still open, the right one enters and is stamped in
    ''' usuariosconectados, closing stamps the exit, and Cancel ends the program.
    ''' </summary>
    <Fact>
    Public Sub ElSupervisorEntraConSuClaveYquedanSuEntradaYsuSalida()
        Dim cnn As OdbcConnection = BaseNueva()
        IniNuevo(BaseDelPrograma)
        Dim stNegado As String = Nothing, blSigueAbierto As Boolean
        Esperar("frmLoginFlat", Sub(f)
                                    f.Poner("UsernameTextBox", "SUPERVISOR")
                                    ' Lower case on purpose: frmLoginFlat compares the password
                                    ' exactly, so this entry must be refused.
                                    f.Poner("PasswordTextBox", "supervisor")
                                    Esperar("no son correctos", Sub(m)
                                                                    stNegado = m.Textos()
                                                                    m.Close()
                                                                End Sub)
                                    f.Pulsar("OK")
                                    ' Read right after the refused OK; the dialog must still be up
                                    ' for the second try.
                                    blSigueAbierto = f.Visible
                                    f.Poner("PasswordTextBox", "SUPERVISOR")
                                    f.Pulsar("OK")
                                End Sub)
        Dim frm As frmInicial = Arrancar(False)
        Try
            Assert.Contains("El usuario o la contraseña no son correctos", stNegado)
            Assert.True(blSigueAbierto)
            Assert.True(frm.Visible)
            Assert.Equal("SUPERVISOR", cApp.ClaveUser)
            Assert.Equal("Remisiones por marca - SUPERVISOR", frm.Text)
            Assert.Equal("1", Filas(cnn, "SELECT COUNT(*) FROM usuarios"))
            ' The boolean expressions come back as 1: entered today, no exit yet, from the local
            ' address.
            Assert.Equal("SUPERVISOR|1|1|1|127.0.0.1", Filas(cnn, "SELECT Usuario, Conectado, FechaIngreso = CURDATE(), FechaSalida IS NULL, IP FROM usuariosconectados"))
        Finally
            Cerrar(frm)
        End Try
        Assert.Equal("SUPERVISOR|0|1", Filas(cnn, "SELECT Usuario, Conectado, FechaSalida = CURDATE() FROM usuariosconectados"))

        Esperar("frmLoginFlat", Sub(f) f.Pulsar("Cancelar"))
        frm = Arrancar(False)
        Assert.True(frm.IsDisposed)
        ' Still one row with Conectado 0, so a cancelled login records no new sign-in.
        Assert.Equal("0", Filas(cnn, "SELECT Conectado FROM usuariosconectados"))
    End Sub
End Class
