Imports System.Globalization
Imports System.Threading

''' <summary>
''' Checks the text helpers of Cadenas: amounts in words, currency legends, date ranges, number
''' parsing, placeholder replacement and WHERE building.
''' </summary>
Public Class CadenasTests
    <Fact>
    Public Sub UnChequeSeEscribeEnLetrasConSuMoneda()
        Dim c As New Cadenas
        ' jlVal turns "$1,234.56" into 1234.56; CantidadEnMoneda spells the whole part, appends
        ' the default currency and the cents as 56/100 MXN, and CambXXX puts the result in place
        ' of XXX.
        Dim stLeyenda As String = c.CambXXX("Páguese la cantidad de XXX", c.CantidadEnMoneda(c.jlVal("$1,234.56")))
        Assert.Equal("Páguese la cantidad de (MIL DOSCIENTOS TREINTA Y CUATRO PESOS MEXICANOS 56/100 MXN)", stLeyenda)
    End Sub

    <Fact>
    Public Sub NumeroAletrasEnSusRangos()
        Dim c As New Cadenas
        ' Cases cover each boundary: decimals are dropped (9.99 gives NUEVE), a lone 1 becomes UN
        ' even inside 21 or before MILLON, 100 is CIEN but 115 is CIENTO, and BILLON stands for
        ' 10^12.
        Dim casos As New Dictionary(Of Double, String) From {
            {0, "CERO"}, {1, "UN"}, {9.99, "NUEVE"}, {15, "QUINCE"}, {17, "DIECISIETE"},
            {20, "VEINTE"}, {21, "VEINTIUN"}, {28, "VEINTIOCHO"}, {30, "TREINTA"}, {45, "CUARENTA Y CINCO"},
            {99, "NOVENTA Y NUEVE"}, {100, "CIEN"}, {115, "CIENTO QUINCE"}, {200, "DOSCIENTOS"},
            {500, "QUINIENTOS"}, {700, "SETECIENTOS"}, {900, "NOVECIENTOS"}, {341, "TRESCIENTOS CUARENTA Y UN"},
            {999, "NOVECIENTOS NOVENTA Y NUEVE"}, {1000, "MIL"}, {1500, "MIL QUINIENTOS"}, {2000, "DOS MIL"},
            {21345, "VEINTIUN MIL TRESCIENTOS CUARENTA Y CINCO"}, {1000000, "UN MILLON"},
            {1000001, "UN MILLON UN"}, {3000000, "TRES MILLONES"}, {2500000, "DOS MILLONES QUINIENTOS MIL"},
            {1000000000000, "UN BILLON"}, {1000000000005, "UN BILLON CINCO"}, {3000000000000, "TRES BILLONES"},
            {2000001000000, "DOS BILLONES UN MILLON"}}
        For Each caso In casos
            Assert.Equal(caso.Value, c.NumeroAletras(caso.Key))
        Next
    End Sub

    <Fact>
    Public Sub CantidadEnMonedaConOtraMonedaYsinCentavos()
        Dim c As New Cadenas
        ' The currency word is not made singular for 1, and no cents are shown as 00.
        Assert.Equal("(UN DOLARES 00/100 USD)", c.CantidadEnMoneda(1, "DOLARES", "USD"))
        ' The fourth argument replaces the denominator only; the cents stay two digits, 05.
        Assert.Equal("(CIENTO VEINTICINCO EUROS 05/1000 EUR)", c.CantidadEnMoneda(125.05, "EUROS", "EUR", "1000"))
        ' A refund
        Assert.Equal("(MENOS DOCE PESOS MEXICANOS 25/100 MXN)", c.CantidadEnMoneda(-12.25))
    End Sub

    <Fact>
    Public Sub FechaCompletaEnSusCasos()
        ' Month names come from the current culture, so the test sets es-MX and restores the
        ' previous culture in Finally, leaving other tests unaffected.
        Dim previa As CultureInfo = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo("es-MX")
        Try
            Dim c As New Cadenas
            ' Only a start date gives Desde, only an end date gives Hasta, and two equal dates
            ' give Del with a single date.
            Assert.Equal("Desde el 5 de marzo del 2024", c.FechaCompleta("2024-03-05"))
            Assert.Equal("Hasta el 5 de marzo del 2024", c.FechaCompleta(, "2024-03-05"))
            Assert.Equal("Del 5 de marzo del 2024", c.FechaCompleta("2024-03-05", "2024-03-05"))
            ' Within one month the text names the month only once; across years, at 359, each date
            ' carries its own year.
            Assert.Equal("Del 5 al 20 de marzo del 2024", c.FechaCompleta("2024-03-05", "2024-03-20"))
            Assert.Equal("Del 5 de marzo al 2 de abril del 2024", c.FechaCompleta("2024-03-05", "2024-04-02"))
            Assert.Equal("Del 30 de diciembre del 2023 al 2 de enero del 2024", c.FechaCompleta("2023-12-30", "2024-01-02"))
            Assert.Null(c.FechaCompleta("no es fecha", ""))
        Finally
            Thread.CurrentThread.CurrentCulture = previa
        End Try
    End Sub

    <Fact>
    Public Sub JlValQuitaPesosComasYespacios()
        Dim c As New Cadenas
        ' Dollar signs, commas and spaces are removed before parsing, so the amount reads as
        ' 1234567.50.
        Assert.Equal(1234567.5, c.jlVal("$ 1,234, 567.50"))
        Assert.Equal(-12.0, c.jlVal("-$12"))
        Assert.Equal(0.0, c.jlVal("abc"))
        Assert.Equal(1000.0, SuModulo.jlVal_("1 000"))
    End Sub

    <Fact>
    Public Sub CambXXXySumaWhereAnd()
        Dim c As New Cadenas
        ' Both XXX and xxx are replaced.
        Assert.Equal("Cliente 7 de 7", c.CambXXX("Cliente XXX de xxx", "7"))
        Dim stFiltro As String = Nothing
        ' A Nothing filter starts with " WHERE ", and each later condition is joined with " AND ".
        c.SumaWhereAnd(stFiltro, "Marca = 'A'")
        Assert.Equal(" WHERE Marca = 'A'", stFiltro)
        c.SumaWhereAnd(stFiltro, "Año = 2024")
        Assert.Equal(" WHERE Marca = 'A' AND Año = 2024", stFiltro)
        ' With no condition, SumaWhereAnd still appends " AND ".
        c.SumaWhereAnd(stFiltro)
        Assert.Equal(" WHERE Marca = 'A' AND Año = 2024 AND ", stFiltro)
    End Sub
End Class
