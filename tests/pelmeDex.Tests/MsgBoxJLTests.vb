''' <summary>
''' Shows MsgBoxJL dialogs and answers them through Responder callbacks, checking the returned
''' button text, the button's number, and the countdown that presses the default button.
''' </summary>
Public Class MsgBoxJLTests
    <Fact>
    Public Sub ElBotonPulsadoSeDevuelveConSuNumero()
        Dim stEnfocado As String = Nothing
        Dim vistas = Responder(Sub(f)
                                   stEnfocado = If(f.ActiveControl Is Nothing, "", f.ActiveControl.Text)
                                   f.Pulsar("Cancelar")
                               End Sub)
        Dim m As New MsgBoxJL
        m.Titulo = "Documento"
        m.Mensaje = "¿Guardar los cambios?"
        m.Icono = MessageBoxIcon.Question
        m.AgregarBoton("Sí")
        m.AgregarBoton("Cancelar")
        m.AgregarBoton("No")
        ' Buttons are numbered from 1 in the order they were added, so 3 focuses No, and the
        ' pressed Cancelar reports 2.
        m.BotonConFoco = 3
        Assert.Equal("Cancelar", m.Mostrar())
        Assert.Equal("No", stEnfocado)
        Assert.Equal(2, m.NumeroBoton)
        Assert.Contains("Documento", vistas(0).Textos())
        Assert.Contains("¿Guardar los cambios?", vistas(0).Textos())
    End Sub

    <Fact>
    Public Sub SinBotonesMuestraAceptar()
        Dim vistas = Responder(Sub(f) f.Pulsar("Aceptar"))
        Dim m As New MsgBoxJL
        m.Mensaje = "Proceso terminado"
        Assert.Equal("Aceptar", m.Mostrar())
        Assert.Equal(1, m.NumeroBoton)
        ' With no button added, the box creates a single Aceptar button, numbered 1.
        Assert.Single(vistas(0).Controls.OfType(Of Button))
    End Sub

    <Fact>
    Public Sub LaCuentaAtrasPulsaElBotonDefaultYnoSeCierraDeOtroModo()
        Dim blSigueAbierto As Boolean
        Responder(Sub(f)
                      f.Close()
                      ' Read right after Close: the box stays visible, and only the countdown ends
                      ' it.
                      blSigueAbierto = f.Visible
                  End Sub)
        Dim m As New MsgBoxJL
        m.Mensaje = "Se cerrará solo"
        m.AgregarBoton("Reintentar")
        m.AgregarBoton("Omitir")
        m.BotonDefault = 2
        m.Segundos = 1
        Dim reloj = Diagnostics.Stopwatch.StartNew()
        Assert.Equal("Omitir", m.Mostrar())
        Assert.Equal(2, m.NumeroBoton)
        Assert.True(blSigueAbierto)
        ' At Segundos 1 the countdown presses BotonDefault 2, Omitir, within the allowed range of
        ' elapsed time.
        Assert.InRange(reloj.ElapsedMilliseconds, 1500, 6000)
        ' Shown again, it counts one second per tick as well
        m.Segundos = 1
        ' Closing in the callback again keeps the box open, so the countdown decides the result a
        ' second time.
        Responder(Sub(f) f.Close())
        reloj.Restart()
        Assert.Equal("Omitir", m.Mostrar())
        Assert.InRange(reloj.ElapsedMilliseconds, 1500, 6000)
    End Sub
End Class
