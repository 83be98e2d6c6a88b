''' <summary>
''' Checks Equipo's millisecond clock reading, its public address and disk serial lookups, and the
''' Utilerias sleep.
''' </summary>
Public Class EquipoTests
    <Fact>
    Public Sub MiliSegundosSigueAlRelojUTC()
        Dim eq As New Equipo
        For i As Integer = 1 To 5
            Dim antes As Integer = DateTime.UtcNow.Millisecond
            Dim ms As Integer = eq.MiliSegundos()
            Assert.InRange(ms, 0, 999)
            ' Wraps across the second: a reading of 990 before and 5 after gives (5 - 990 + 1000)
            ' Mod 1000 = 15.
            Dim diferencia As Integer = (ms - antes + 1000) Mod 1000
            Assert.True(diferencia < 50, $"{antes} -> {ms}")
            ' Waiting 37 ms between samples spreads the five readings over different points of the
            ' second.
            Call New Utilerias().Sleep(37)
        Next
    End Sub

    <Fact>
    Public Sub IPdelServicioYsinWMIningunaSerie()
        Dim eq As New Equipo
        ' dev.sh points the request at the stand-in stubs/ippublica.c, which answers the caller's address
        Assert.Equal("127.0.0.1", eq.IPpublica())
        ' SerieDD returns Nothing both for drive C and for an empty letter.
        Assert.Null(eq.SerieDD("C"))
        Assert.Null(eq.SerieDD(""))
    End Sub

    <Fact>
    Public Sub SleepEsperaLosMilisegundos()
        Dim reloj = Diagnostics.Stopwatch.StartNew()
        Call New Utilerias().Sleep(250)
        Assert.InRange(reloj.ElapsedMilliseconds, 240, 1500)
    End Sub
End Class
