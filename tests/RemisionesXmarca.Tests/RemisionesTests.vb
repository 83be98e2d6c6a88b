''' <summary>
''' Exercises the note-splitting screen through the controls of frmInicial: searching a note,
''' refusing notes that cannot be split, previewing the split by brand, and generating the two new
''' notes. Each test rebuilds the database from Ejemplo plus its own rows, writes an INI for it, and
''' starts the program signed in as SUPERVISOR. Contestar answers the messages a click raises, and
''' Cerrar runs in Finally so the main window never outlives a failed assert. Results are compared
''' as joined strings built by Renglones, Etiquetas and Filas.
''' </summary>
Public Class RemisionesTests
    ''' <summary>
    ''' Joins the formatted text of each row's visible cells with "|" and the rows with " / ", so
    ''' hidden columns never enter the expected strings.
    ''' </summary>
    Private Shared Function Renglones(ByVal dgv As DataGridView) As String
        Return String.Join(" / ", dgv.Rows.Cast(Of DataGridViewRow).Select(
            Function(r) String.Join("|", r.Cells.Cast(Of DataGridViewCell).Where(Function(c) c.OwningColumn.Visible).Select(Function(c) c.FormattedValue))))
    End Function

    Private Shared Function Etiquetas(ByVal ParamArray etqs() As Label) As String
        Return String.Join("|", etqs.Select(Function(l) l.Text))
    End Function

    ''' <summary>
    ''' Series and folio typed with Enter fill the header and the detail of the note.
    ''' </summary>
    <Fact>
    Public Sub LaRemisionBuscadaLlenaElEncabezadoYelDetalle()
        BaseNueva()
        IniNuevo(BaseDelPrograma)
        Dim frm As frmInicial = Arrancar()
        Try
            ' Teclear presses Enter in each box, and that starts the search here; the later tests
            ' click btnBuscar instead.
            frm.txtSerie.Teclear("A")
            frm.txtRemision.Teclear("100")
            With frm
                ' Dates show day first and amounts two decimals; the total 400.56 is 350 + 34.56 +
                ' 16 from Ejemplo.
                Assert.Equal("1|C01|TIENDA LA ESQUINA|TLE010101AA1|01/03/2024|31/03/2024|350.00|34.56|16.00|400.56",
                             Etiquetas(.lblIdRemis, .lblCliente, .lblNombre, .lblRFC, .lblFecha, .lblVence, .lblSubtotal, .lblIVA, .lblIEPS, .lblTotal))
            End With
            ' Line amounts are quantity times price: 2 × 125.28 = 250.56 and 3 × 50 = 150.
            Assert.Equal("1|BEB-1|2.000|REFRESCO|125.28|250.56|CON FACTURA / 2|DUL-2|3.000|DULCE|50.00|150.00|CON TICKET", Renglones(frm.dtgDetalle))
            Assert.True(frm.btnVistaPrevia.Visible)
        Finally
            Cerrar(frm)
        End Try
    End Sub

    ''' <summary>
    ''' A note cancelled, invoiced, with a product not in the catalog, of one brand only or
    ''' missing gives its one message and cannot be previewed.
    ''' </summary>
    <Fact>
    Public Sub CadaRemisionQueNoProcedeDaSuMensaje()
        ' Each new note breaks one rule. A101 is cancelled. A102 has Facturada 1, and the facturas
        ' row with Id 1 is F7, the folio the message names. A103 holds a product missing from
        ' productos. A104 has only BEB-1 lines, so a single brand.
        BaseNueva(Ejemplo & ";" &
            "INSERT INTO facturas (Id, Serie, Factura) VALUES (1, 'F', 7);" &
            "INSERT INTO remisiones (Id, Serie, Factura, Cliente, Cancelada, Facturada) VALUES " &
            "(2, 'A', 101, 'C01', 1, 0), (3, 'A', 102, 'C01', 0, 1), (4, 'A', 103, 'C01', 0, 0), (5, 'A', 104, 'C01', 0, 0);" &
            "INSERT INTO remisionesdetalle (Id, Partida, Producto, Cantidad, PrecioNeto) VALUES " &
            "(2, 1, 'BEB-1', 1, 125.28), (2, 2, 'DUL-2', 1, 50), (3, 1, 'BEB-1', 1, 125.28), (3, 2, 'DUL-2', 1, 50), " &
            "(4, 1, 'NOEXISTE', 1, 10), (4, 2, 'BEB-1', 1, 125.28), (4, 3, 'DUL-2', 1, 50), (5, 1, 'BEB-1', 1, 125.28), (5, 2, 'BEB-1', 3, 125.28)")
        IniNuevo(BaseDelPrograma)
        Dim frm As frmInicial = Arrancar()
        Try
            ' 999 is a folio with no note at all.
            For Each caso In {({"101", "Esta remisión está cancelada; no procede el movimiento"}),
                              ({"102", "Esta remisión ya fue facturada con el folio" & vbCrLf & "F7" & vbCrLf}),
                              ({"103", "El producto «NOEXISTE» no existe en el catálogo"}),
                              ({"104", "En esta remisión no hay productos de AMBAS marcas"}),
                              ({"999", "La remisión indicada no existe. Favor de rectificar los datos"})}
                frm.txtSerie.Text = "A"
                frm.txtRemision.Text = caso(0)
                ' Each search must raise exactly one message, answered with Aceptar; on failure,
                ' every message seen is listed.
                Dim mensajes = Contestar(Sub() frm.btnBuscar.PerformClick(), "Aceptar")
                Assert.True(mensajes.Count = 1 AndAlso mensajes(0).Contains(caso(1)), "A" & caso(0) & ": " & String.Join(" // ", mensajes))
                ' Checked on each pass, since the loop reuses one window and a refused search must
                ' hide both buttons.
                Assert.False(frm.btnVistaPrevia.Visible OrElse frm.btnContinuar.Visible)
            Next
        Finally
            Cerrar(frm)
        End Try
    End Sub

    ''' <summary>
    ''' The preview splits the lines by brand; the invoiced ones net of IEPS and IVA
    ''' (125.28 / 1.08 / 1.16 = 100), with IEPS on the net amount and IVA on net plus IEPS, so
    ''' the invoice part adds up to what its lines cost in the note.
    ''' </summary>
    <Fact>
    Public Sub LaVistaPreviaDivideLaRemisionPorMarcaConSusImpuestos()
        BaseNueva()
        IniNuevo(BaseDelPrograma)
        Dim frm As frmInicial = Arrancar()
        Try
            frm.txtSerie.Text = "A"
            frm.txtRemision.Text = "100"
            frm.btnBuscar.PerformClick()
            frm.btnVistaPrevia.PerformClick()
            With frm
                Assert.Same(.TabPage2, .TabControl1.SelectedTab)
                ' BEB-1 goes to the invoice part at its net price: 125.28 / 1.08 / 1.16 = 100.00,
                ' so its line is 2 × 100 = 200.
                Assert.Equal("1|BEB-1|2.000|REFRESCO|100.00|200.00|CON FACTURA", Renglones(.dtgDetalleFac))
                Assert.Equal("2|DUL-2|3.000|DULCE|50.00|150.00|CON TICKET", Renglones(.dtgDetalleTck))
                ' IEPS is 8% of 200 = 16, and IVA is 16% of 200 + 16 = 216, which is 34.56. The
                ' total of 250.56 matches the two BEB-1 lines in the note.
                Assert.Equal("200.00|16.00|34.56|250.56", Etiquetas(.lblSubTFac, .lblIEPSFac, .lblIVAFac, .lblTotalFac))
                ' DUL-2 carries no taxes, so the ticket part keeps its 150.
                Assert.Equal("150.00|0.00|0.00|150.00", Etiquetas(.lblSubTTck, .lblIEPSTck, .lblIVATck, .lblTotalTck))
            End With
        Finally
            Cerrar(frm)
        End Try
    End Sub

    ''' <summary>
    ''' A product taken out of the catalog after the preview: its lines are still copied,
    ''' with no stock movement for it.
    ''' </summary>
    <Fact>
    Public Sub UnProductoQueYaNoEstaEnElCatalogoNoMueveExistencias()
        Dim cnn As OdbcConnection = BaseNueva()
        IniNuevo(BaseDelPrograma)
        Dim frm As frmInicial = Arrancar()
        Try
            frm.txtSerie.Text = "A"
            frm.txtRemision.Text = "100"
            frm.btnBuscar.PerformClick()
            frm.btnVistaPrevia.PerformClick()
            ' Deleted after the preview and before Generar, so the split already holds the DUL-2
            ' lines when the product vanishes.
            Call New OdbcCommand("DELETE FROM productos WHERE Clave = 'DUL-2'", cnn).ExecuteNonQuery()
            ' Two messages: the confirmation, answered with Sí, and the closing one, answered with
            ' Aceptar.
            Assert.Equal(2, Contestar(Sub() frm.btnGenerar.PerformClick(), "Sí", "Aceptar").Count)
        Finally
            Cerrar(frm)
        End Try
        ' Only the BEB-1 lines get kardex ids: 1 for the return from note 1 and 2 for the output
        ' of note 2. Both DUL-2 lines keep 0.
        Assert.Equal("1|BEB-1|0|1 / 1|DUL-2|0|0 / 2|BEB-1|2|0 / 3|DUL-2|0|0",
                     Filas(cnn, "SELECT Id, Producto, IdKardex, IdKardexRev FROM remisionesdetalle ORDER BY AutoInc"))
        ' BEB-1 stock goes from 10 to 12 on the return and back to 10 on the new note; DUL-2
        ' leaves no history row.
        Assert.Equal("BEB-1|12 / BEB-1|10", Filas(cnn, "SELECT Producto, ExistenciaActual FROM historicoalmacen ORDER BY Id"))
    End Sub

    ''' <summary>
    ''' "No" changes nothing; "Sí" cancels A100, returns and takes the stock again, makes the
    ''' invoice and ticket notes with the next free folios (A101 is reserved in defolios), and
    ''' charges and pays each note in edoctacli, folios after the highest used and balances chained
    ''' from the last earlier movement through the later one into saldoscli.
    ''' </summary>
    <Fact>
    Public Sub GenerarCancelaLaOriginalYhaceLasDosRemisiones()
        ' Earlier rows the generation must respect: a charge on 2024-03-01 and one dated tomorrow,
        ' the edoctacli counter at 7 below the highest folio 51, and A101 already reserved.
        Dim cnn As OdbcConnection = BaseNueva(Ejemplo & ";" &
            "INSERT INTO edoctacli (Id, Folio, Clave, IdMoneda, Fecha, CantidadCargo, SaldoAnterior, SaldoActual) VALUES " &
            "(1, 50, 'C01', 1, '2024-03-01', 400.56, 0, 400.56), (2, 51, 'C01', 1, CURDATE() + INTERVAL 1 DAY, 10, 400.56, 410.56);" &
            "INSERT INTO saldoscli (Clave, IdMoneda, Saldo) VALUES ('C01', 1, 410.56);" &
            "INSERT INTO foliaje (Nombre, Tabla, Folio) VALUES ('Movimiento', 'edoctacli', 7);" &
            "INSERT INTO defolios (Documento, Serie, Folio, Tabla, Tipo) VALUES ('RE-', 'A', 101, 'remisiones', 2)")
        IniNuevo(BaseDelPrograma)
        Dim frm As frmInicial = Arrancar()
        Try
            frm.txtSerie.Text = "A"
            frm.txtRemision.Text = "100"
            frm.btnBuscar.PerformClick()
            frm.btnVistaPrevia.PerformClick()
            ' Answering No must leave only the original note, still not cancelled.
            Assert.Contains("Confirme si desea generar", Contestar(Sub() frm.btnGenerar.PerformClick(), "No").Single())
            Assert.Equal("1|0", Filas(cnn, "SELECT COUNT(*), SUM(Cancelada) FROM remisiones"))

            Dim mensajes = Contestar(Sub() frm.btnGenerar.PerformClick(), "Sí", "Aceptar")
            Assert.Equal(2, mensajes.Count)
            ' A101 is skipped because defolios reserves it, so the new notes take A102 and A103.
            Assert.Contains("De la marca «CON FACTURA» : A102" & vbCrLf & "y de la marca «CON TICKET» : A103", mensajes(1))
            Assert.Equal("", frm.txtSerie.Text)
            ' Success clears the search and takes the preview tab out of the tab control.
            Assert.Null(frm.TabPage2.Parent)
        Finally
            Cerrar(frm)
        End Try
        ' FolioPago of the new notes is 53 and 54, the edoctacli folios of their charges.
        Assert.Equal("A|100|1|0|REMISION PROCESADA EN DOS REMISIONES|1|SUPERVISOR|1|0 / " &
                     "A|102|0|0||0||0|53 / A|103|0|0||0||0|54",
                     Filas(cnn, "SELECT Serie, Factura, Cancelada, Saldo, MotivoCancelacion, FechaCancelacion <=> CURDATE(), UsuarioCancelacion, Afectada, FolioPago FROM remisiones ORDER BY Id"))
        Assert.Equal("C01|TIENDA LA ESQUINA|TLE010101AA1|200|34.56|16|1 / C01|TIENDA LA ESQUINA|TLE010101AA1|150|0|0|1",
                     Filas(cnn, "SELECT Cliente, Nombre, RFC, Subtotal, IVA, ImpuestoAd, Fecha = CURDATE() FROM remisiones WHERE Id > 1 ORDER BY Id"))
        ' The original lines get reversal kardex 1 and 2, and the new lines get 3 and 4.
        Assert.Equal("1|1|BEB-1|2|0|1 / 1|2|DUL-2|3|0|2 / 2|1|BEB-1|2|3|0 / 3|1|DUL-2|3|4|0",
                     Filas(cnn, "SELECT Id, Partida, Producto, Cantidad, IdKardex, IdKardexRev FROM remisionesdetalle ORDER BY AutoInc"))
        Assert.Equal("BEB-1|10 / DUL-2|20", Filas(cnn, "SELECT Clave, Existencia FROM productos ORDER BY Clave"))
        ' The returns come first (10 to 12 and 20 to 23), then the outputs take the stock back to
        ' 10 and 20.
        Assert.Equal("BEB-1|2|0|10|12|CANCELACION REMISION A100-1|1|1 / DUL-2|3|0|20|23|CANCELACION REMISION A100-2|1|2 / " &
                     "BEB-1|0|2|12|10|REMISION A102-1|2|1 / DUL-2|0|3|23|20|REMISION A103-1|3|1",
                     Filas(cnn, "SELECT Producto, Entrada, Salida, ExistenciaAnterior, ExistenciaActual, Motivo, Identificador, Partida FROM historicoalmacen ORDER BY Id"))
        ' Folio 52 is the first after max(7, 51) = 51, and 53 and 54 follow. Each folio is a
        ' charge and a payment of equal amount: 400.56, 250.56 and 150. So every pair ends at
        ' 400.56, and the tomorrow row still goes from 400.56 to 410.56.
        Assert.Equal("1|50|400.56|0|0|400.56 / 3|52|400.56|0|400.56|801.12 / 4|52|0|400.56|801.12|400.56 / " &
                     "5|53|250.56|0|400.56|651.12 / 6|53|0|250.56|651.12|400.56 / 7|54|150|0|400.56|550.56 / " &
                     "8|54|0|150|550.56|400.56 / 2|51|10|0|400.56|410.56",
                     Filas(cnn, "SELECT Id, Folio, CantidadCargo, CantidadPago, SaldoAnterior, SaldoActual FROM edoctacli ORDER BY Fecha, Id"))
        ' Charges and payments cancel out, so the client balance stays at 410.56.
        Assert.Equal("C01|410.56", Filas(cnn, "SELECT Clave, Saldo FROM saldoscli"))
        Assert.Equal("2|53|250.56|250.56 / 3|54|150|150", Filas(cnn, "SELECT Remision, FolioDelPago, Cantidad, CantidadReal FROM anexopagosctes ORDER BY Id"))
        ' The reservation of A101 is left as it was.
        Assert.Equal("101", Filas(cnn, "SELECT Folio FROM defolios"))
    End Sub
End Class
