''' <summary>
''' The library in a few lines: connect through Conexion (the dialog asks for the server the first
''' time and keeps it, encrypted, in ejemplo.ini), read through BasesDD and show it in a MsgBoxJL.
''' </summary>
Module Ejemplo
    Sub Main()
        Dim deBdD As New BasesDD
        Dim conex As New Conexion
        Dim cnn As New Data.Odbc.OdbcConnection

        deBdD.cMiBase = "ejemplo"
        conex.NombrePrograma = "Ejemplo de pelmeDex"
        If Not conex.Conectar(deBdD, IO.Path.Combine(Application.StartupPath, "ejemplo.ini")) Then Exit Sub
        conex.CerrarSplash()
        deBdD.AbrirBdD(cnn, deBdD)

        Dim aviso As New MsgBoxJL
        aviso.Titulo = "Ejemplo de pelmeDex"
        aviso.Mensaje = "Servidor " & deBdD.cRuta & ": " & deBdD.FuncionSQL(cnn, "DUAL", "VERSION()") & vbCrLf &
                        "Base de datos '" & deBdD.cMiBase & "' con " & deBdD.LastRec(cnn, "information_schema.tables WHERE table_schema = DATABASE()") & " tablas"
        aviso.Mostrar()
        deBdD.CerrarBdD(cnn)
    End Sub
End Module
