Public Class CadenasTests
    <Fact>
    Public Sub NumeroAletrasEnSusRangos()
        Dim c As New Cadenas
        Assert.Equal("CERO", c.NumeroAletras(0))
        Assert.Equal("DIECISIETE", c.NumeroAletras(17))
    End Sub

    <Fact>
    Public Sub MensajeDeDialogoSeResponde()
        Dim vistas = Responder(Sub(f) f.Pulsar("No"))
        Dim m As New MsgBoxJL
        m.Mensaje = "¿Seguro?"
        m.AgregarBoton("Sí")
        m.AgregarBoton("No")
        Assert.Equal("No", m.Mostrar())
        Assert.Contains("¿Seguro?", vistas(0).Textos())
        vistas = Responder(Sub(f) f.Close())
        MsgBox("hola")
        Assert.Contains("hola", vistas(0).Textos())
    End Sub
End Class
