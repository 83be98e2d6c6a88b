' Looks up a remission by series and folio, checks whether it can be split, and divides its detail
' lines into an invoice grid and a ticket grid according to each product's brand. BuscarRemision
' fills the header labels, loads the lines into frmInicial.dtgDetalle through CargarDetalle, and
' then lets ValidarRemision decide whether the continue and preview buttons show. VistaPrevia
' later calls DivideRemision, which sends each row through CopiarRenglon to the matching grid,
' collects IVA and IEPS through ByRef totals, and adds up each side with SumarSubtotal. State is
' shared through the default frmInicial instance and cApp settings, so dtgDetalle must be loaded
' before validating or splitting.
Imports System.Data.Odbc

Public Class CapaNegocio

    ''' <summary>
    ''' Fills dtgDetalle with the lines of one remission and formats its columns by position, so the
    ''' column order in strCampos is what every other method here relies on.
    ''' </summary>
    Private Sub CargarDetalle(ByVal IdRemision As Integer)
        Dim frm As frmInicial = frmInicial
        ' Columns come out as 0 Partida, 1 Producto, 2 Cantidad, 3 Descripcion, 4 PrecioNeto, 5
        ' Importe, 6 IdMarca, 7 Marca, 8 AutoInc; a product with no brand gets IdMarca 0 and the
        ' marker text in place of its name.
        Dim strCampos As String = "Partida, Producto, Cantidad, Descripcion, PrecioNeto, " & _
                                    "(Cantidad * PrecioNeto) AS Importe, " & _
                                    "IF(PR.Marca IS NULL, 0, PR.Marca) AS IdMarca, " & _
                                    "IF(MR.Marca IS NULL, '*** MARCA INCORRECTA ***', MR.Marca) AS Marca, " & _
                                    "RD.AutoInc"
        ' The LEFT JOINs keep a line even when its product or brand is missing from the catalog,
        ' so such lines still show up and validation can report them.
        If AbrirDataGrid(frm.dtgDetalle, "remisionesdetalle AS RD " & _
                                        "LEFT JOIN productos AS PR ON RD.Producto = PR.Clave " & _
                                        "LEFT JOIN marcas AS MR ON PR.Marca = MR.Id " & _
                                        "WHERE RD.Id = " & IdRemision.ToString & " " & _
                                        "ORDER BY RD.Partida", strCampos, _
                         frmInicial.Name, True, True, 30, 14!) Then
            frm.dtgDetalle.Columns(0).HeaderText = "Reng."
            frm.dtgDetalle.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            frm.dtgDetalle.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            frm.dtgDetalle.Columns(3).HeaderText = "Descripción"
            frm.dtgDetalle.Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            frm.dtgDetalle.Columns(4).HeaderText = "Precio"
            frm.dtgDetalle.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            frm.dtgDetalle.Columns(4).DefaultCellStyle.Format = "N2"
            frm.dtgDetalle.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            frm.dtgDetalle.Columns(5).DefaultCellStyle.Format = "N2"
            ' IdMarca stays hidden but is still read from column 6 by DivideRemision and
            ' ValidarRemision.
            frm.dtgDetalle.Columns(6).Visible = False
            frm.dtgDetalle.Columns(8).Visible = False
        End If
        frm = Nothing
    End Sub

    ''' <summary>
    ''' Appends a copy of row shRen to elGrid cell by cell, so elGrid must have the same column
    ''' layout as dtgDetalle. It then rewrites the price and amount and adds this row's taxes to the
    ''' caller's running dbIVA and dbIEPS.
    ''' </summary>
    Private Sub CopiarRenglon(ByVal elGrid As DataGridView, ByVal shRen As Short, ByVal ConFactura As Boolean, ByRef dbIVA As Double, ByRef dbIEPS As Double)
        'Copia el renglón=shRen del grid DtgDetalle --> elGrid
        Dim dbIVAImpAd As Double
        Dim dbImporte As Double
        Dim sCol As Short
        Dim sRen As Short
        Dim Prod As OdbcDataReader = Nothing

        With elGrid
            .Rows.Add()
            sRen = .Rows.Count - 1
            For sCol = 0 To .Columns.Count - 1
                .Item(sCol, sRen).Value = frmInicial.dtgDetalle.Item(sCol, shRen).Value
            Next
            ' Only the row just added: earlier rows already hold their net price and were counted.
            Dim strProd As String = .Item(1, sRen).Value
            Dim fCant As Single = .Item(2, sRen).Value
            Dim dbPrecio As Double = .Item(4, sRen).Value
            ' Backslashes and single quotes in the product key are doubled so the key can sit
            ' inside the quoted SQL literal.
            If AbrirConsulta(Prod, "productos WHERE Clave = '" & Replace(Replace(strProd, "\", "\\"), "'", "''") & "' LIMIT 1", "IVA, ImpuestoAd", True) Then
                Dim sgIVA As Single = Prod.Item(0),
                    sgIEPS As Single = Prod.Item(1)
                ' Rates are stored as percentages; 16 becomes the factor 0.16, and a rate of zero
                ' is left at zero so that tax is skipped.
                If sgIEPS > 0 Then
                    sgIEPS /= 100       ' Entre 100 para manejarlo como factor
                End If
                If sgIVA > 0 Then
                    sgIVA /= 100        ' Para manejarlo como factor
                End If
                ' Invoice prices include taxes and are stripped back to a net price: with IEPS 8
                ' and IVA 16, a price of 125.28 becomes 125.28/1.08 = 116, then 116/1.16 = 100.
                ' Ticket prices are kept as they are and taxes are added on top.
                If ConFactura Then
                    If sgIEPS > 0 Then  ' Hay que desglosar el precio
                        dbPrecio /= (1 + sgIEPS)    ' Precio SIN Imp Adic
                    End If
                    If sgIVA > 0 Then
                        dbPrecio /= (1 + sgIVA)
                    End If
                End If
                .Item(4, sRen).Value = Format(dbPrecio, cApp.FormatoMoneda)
                .Item(5, sRen).Value = Format(dbPrecio * fCant, cApp.FormatoMoneda)
                ' IEPS is charged on the net amount, and the price is then raised by it, so IVA is
                ' worked out on the price including IEPS: with a net price of 100 and a quantity
                ' of 2, IEPS is 16, the price becomes 108, and IVA is 216 × 0.16 = 34.56.
                If sgIEPS > 0 Then
                    dbImporte = dbPrecio * fCant
                    dbIVAImpAd = dbImporte * sgIEPS
                    dbIEPS += dbIVAImpAd
                    dbPrecio += dbPrecio * sgIEPS
                End If
                If sgIVA > 0 Then                                                    ' NO hay que desglosar el precio
                    dbImporte = dbPrecio * fCant
                    dbIVAImpAd = dbImporte * sgIVA
                    dbIVA += dbIVAImpAd
                End If
            End If
            Prod.Close()
            Prod = Nothing
        End With
    End Sub

    ''' <summary>
    ''' Recomputes the subtotal of a whole grid from scratch, returns it through dbSuma and shows it
    ''' on etqSubt.
    ''' </summary>
    Private Sub SumarSubtotal(ByVal elGrid As DataGridView, ByVal etqSubt As Label, ByRef dbSuma As Double)
        Dim sRen As Short
        With elGrid
            dbSuma = 0
            For sRen = 0 To .RowCount - 1
                ' Column 5 holds the amount written by CopiarRenglon, so this subtotal excludes
                ' taxes.
                dbSuma += .Item(5, sRen).Value
            Next
            etqSubt.Text = Format(dbSuma, cApp.FormatoMoneda)
        End With
    End Sub

    ''' <summary>
    ''' Splits the loaded remission into the invoice and ticket grids and fills in the six tax and
    ''' total labels. The tax totals start at zero and both grids are cleared, so running it again
    ''' does not double-count.
    ''' </summary>
    Private Sub DivideRemision()
        Dim dbIVAFac As Double
        Dim dbIEPSFac As Double
        Dim dbIVATck As Double
        Dim dbIEPSTck As Double
        Dim dbSumaFac As Double
        Dim dbSumaTck As Double
        Dim Marca As Integer
        Dim sRen As Short
        Dim frm As frmInicial = frmInicial
        dbIVAFac = 0
        dbIEPSFac = 0
        dbIVATck = 0
        dbIEPSTck = 0
        frmInicial.dtgDetalleFac.Rows.Clear()
        frmInicial.dtgDetalleTck.Rows.Clear()
        For sRen = 0 To frmInicial.dtgDetalle.RowCount - 1
            Marca = frmInicial.dtgDetalle.Item(6, sRen).Value
            ' Only the brand equal to cApp.IdMarcaXfacturas goes to the invoice side with prices
            ' stripped of taxes; every other IdMarca, including 0 for a missing brand, goes to the
            ' ticket side.
            If Marca = cApp.IdMarcaXfacturas Then
                CopiarRenglon(frmInicial.dtgDetalleFac, sRen, True, dbIVAFac, dbIEPSFac)
            Else
                CopiarRenglon(frmInicial.dtgDetalleTck, sRen, False, dbIVATck, dbIEPSTck)
            End If
        Next
        SumarSubtotal(frm.dtgDetalleFac, frm.lblSubTFac, dbSumaFac)
        SumarSubtotal(frm.dtgDetalleTck, frm.lblSubTTck, dbSumaTck)
        frm.lblIVAFac.Text = Format(dbIVAFac, cApp.FormatoMoneda)
        frm.lblIEPSFac.Text = Format(dbIEPSFac, cApp.FormatoMoneda)
        ' Each total is its tax-free subtotal plus the IVA and IEPS gathered row by row in
        ' CopiarRenglon.
        frm.lblTotalFac.Text = Format(dbSumaFac + dbIVAFac + dbIEPSFac, cApp.FormatoMoneda)
        frm.lblIVATck.Text = Format(dbIVATck, cApp.FormatoMoneda)
        frm.lblIEPSTck.Text = Format(dbIEPSTck, cApp.FormatoMoneda)
        frm.lblTotalTck.Text = Format(dbSumaTck + dbIVATck + dbIEPSTck, cApp.FormatoMoneda)
        frm = Nothing
    End Sub

    Private Sub Iniciar()
        Dim deInicial As New Inicial
        deInicial.Inicia()
        deInicial = Nothing
    End Sub

    ''' <summary>
    ''' Runs the checks in order and stops at the first one that fails: not cancelled, not already
    ''' invoiced, every product in the catalog, and at least one line of each of the two configured
    ''' brands. Relies on dtgDetalle already being loaded by CargarDetalle.
    ''' </summary>
    Private Function ValidarRemision(ByVal drReg As OdbcDataReader) As Boolean
        Dim bContinuar As Boolean = True
        If drReg("Cancelada") = 1 Then
            bContinuar = False
            jlMsgBox("Esta remisión está cancelada; no procede el movimiento", "ERROR", Nothing, MessageBoxIcon.None, 0, 1, 2, True)
        End If
        If bContinuar Then
            ' Facturada holds the Id of the invoice; that invoice's series and folio are looked up
            ' only to show them in the message.
            If drReg("Facturada") > 0 Then
                bContinuar = False
                Dim inFolio As Integer = 0
                Dim stSerie As String = Nothing
                If AbrirConsulta(drReg, "facturas WHERE Id = " & drReg("Facturada").ToString & " LIMIT 1", "Serie, Factura", True) Then
                    stSerie = drReg("Serie")
                    inFolio = drReg("Factura")
                End If
                jlMsgBox("Esta remisión ya fue facturada con el folio" & vbCrLf & stSerie & inFolio.ToString & vbCrLf & "No procede el movimiento", "ERROR", Nothing, MessageBoxIcon.None, 0, 1, 2, True)
            End If
        End If
        'Checa el total de renglones que hay para cada marca; si hay cero en cualquiera de la marcas, es que NO hay productos de ambas marcas (13-Mayo-2010)
        If bContinuar Then
            Dim sCant1 As Short = 0,
                sCant2 As Short = 0
            Dim Fila As Integer
            Dim CveProd As String
            ' The loop stops at the first product key not in the catalog, so only that one is
            ' reported; lines of any other brand are counted for neither side.
            For Fila = 0 To frmInicial.dtgDetalle.Rows.Count - 1
                CveProd = frmInicial.dtgDetalle.Item(1, Fila).Value
                Dim lIdMarca As Integer = jlVal(frmInicial.dtgDetalle.Item(6, Fila).Value & "")
                ' A zero result from deBdD.LastRec is taken to mean the product key does not
                ' exist.
                Dim lRec As Integer = deBdD.LastRec(cApp.cnn, "productos WHERE Clave = '" & Replace(Replace(CveProd, "\", "\\"), "'", "''") & "'")
                If lRec = 0 Then
                    bContinuar = False
                    jlMsgBox("El producto «" & CveProd & "» no existe en el catálogo", "ERROR", Nothing, MessageBoxIcon.None, 0, 1, 2, True)
                    Exit For
                End If
                If lIdMarca = cApp.IdMarcaXfacturas Then
                    sCant1 += 1
                ElseIf lIdMarca = cApp.IdMarcaXtickets Then
                    sCant2 += 1
                End If
            Next
            ' Both counters must be above zero; for example 3 invoice-brand lines and 0
            ' ticket-brand lines is rejected, because there would be nothing to split.
            If bContinuar AndAlso (sCant1 = 0 Or sCant2 = 0) Then
                bContinuar = False
                jlMsgBox("En esta remisión no hay productos de AMBAS marcas", "Alerta", Nothing, MessageBoxIcon.None, 0, 1, 2, True)
            End If
        End If

        ' The preview and continue buttons only show for a remission that passed every check.
        frmInicial.btnContinuar.Visible = bContinuar
        frmInicial.btnVistaPrevia.Visible = bContinuar
        Return bContinuar
    End Function
    ''' <summary>
    ''' Resets the form, then loads the remission matching Serie and the folio number held in the
    ''' Factura column. When it is found, it fills the header, the detail and the validation result;
    ''' otherwise it warns the user and calls Iniciar.
    ''' </summary>
    Public Sub BuscarRemision(ByVal Serie As String, ByVal Folio As Integer)
        Dim frm As frmInicial = frmInicial
        Dim Reg As OdbcDataReader

        ' Setting Parent to Nothing removes the split-preview tab until VistaPrevia adds it back.
        frm.TabPage2.Parent = Nothing
        frm.btnContinuar.Visible = False
        frm.btnVistaPrevia.Visible = False
        frm.dtgDetalle.Columns.Clear()
        Reg = Nothing
        If AbrirConsulta(Reg, "remisiones WHERE Serie = '" & Replace(Replace(Serie, "\", "\\"), "'", "''") & "' AND Factura = " & Folio.ToString & " LIMIT 1", "*", True) Then
            With frm
                .txtRemision.Tag = Reg("Id")
                .lblIdRemis.Text = .txtRemision.Tag
                .lblCliente.Text = Reg("Cliente")
                .lblNombre.Text = Reg("Nombre")
                .lblRFC.Text = Reg("RFC")
                ' Dates are formatted only when they are valid, so an empty date leaves the label
                ' as it was.
                If IsDate(Reg("Fecha")) Then
                    .lblFecha.Text = Format(Reg("Fecha"), cApp.FormatoFechas)
                End If
                If IsDate(Reg("Vence")) Then
                    .lblVence.Text = Format(Reg("Vence"), cApp.FormatoFechas)
                End If
                .lblSubtotal.Text = Format(Reg("Subtotal"), cApp.FormatoMoneda)
                .lblIVA.Text = Format(Reg("IVA"), cApp.FormatoMoneda)
                .lblIEPS.Text = Format(Reg("ImpuestoAd"), cApp.FormatoMoneda)
                ' The header total is rebuilt from the stored subtotal and taxes rather than read
                ' from a total column.
                .lblTotal.Text = Format(Reg("Subtotal") + Reg("IVA") + Reg("ImpuestoAd"), cApp.FormatoMoneda)
                CargarDetalle(Reg("Id"))
                If ValidarRemision(Reg) Then
                    .btnContinuar.Visible = True
                End If
            End With
        Else
            jlMsgBox("La remisión indicada no existe. Favor de rectificar los datos", "Alerta", Nothing, MessageBoxIcon.None, 0, 1, 2, True)
            Iniciar()
        End If
        frm = Nothing
    End Sub

    ''' <summary>
    ''' Computes the split and then shows it.
    ''' </summary>
    Public Sub VistaPrevia()
        DivideRemision()
        ' Assigning Parent adds a page at the end, so TabPage3 is removed first and both pages are
        ' added back to keep TabPage2 in front of TabPage3.
        frmInicial.TabPage3.Parent = Nothing
        frmInicial.TabPage2.Parent = frmInicial.TabControl1
        frmInicial.TabPage3.Parent = frmInicial.TabControl1
        ' Index 1 selects the second page attached to TabControl1.
        frmInicial.TabControl1.SelectedIndex = 1
    End Sub
End Class
