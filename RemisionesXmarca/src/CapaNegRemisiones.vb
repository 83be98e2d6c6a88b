' Splits one existing remisión (a sale note) into two new ones, one for the brand sold with
' invoice and one for the brand sold with ticket, using totals and line grids shown on frmInicial.
' GenerarRemisiones is the entry point. It reads the original, asks for confirmation and cancels
' it through CancelarRemisionOrig, then calls GenerarRemision once per brand, and that in turn
' calls HazLaRemision. Every write is preceded by a run of deBdD.AgregaCampo calls naming its
' fields. Account movements go through GenerarMovEdoCta and CalculaEdoCta, stock moves through
' GrabaHistoricoAlmacen and ComplementaHA, and class fields carry series and folios from one step
' to the next.
Imports System.Data.Odbc
Imports pelmeDex.Utils

Public Class CapaNegRemisiones
    ''' <summary>
    ''' Folio source. Foliar numbers edoctacli Ids and movement folios, and UltimoFolioVentas and
    ''' FolioParaVentas reserve the new remisión number and row.
    ''' </summary>
    Private deFols As New Foliaje
    ''' <summary>
    ''' Folios of the invoice and ticket remisiones, shown in the closing message; each stays 0 if
    ''' its branch never ran.
    ''' </summary>
    Private prFolioFac As Integer = 0
    Private prFolioTck As Integer = 0
    Private prFolioNuevo As Integer
    ''' <summary>
    ''' Stays 0 until the first charge movement is generated; later payments reuse whatever charge
    ''' folio it last held.
    ''' </summary>
    Private lnFolioMovto As Integer
    Private prSerieFac As String = Nothing
    Private prSerieTck As String = Nothing
    ''' <summary>
    ''' Series and folio of the remisión being built; each GenerarRemision call overwrites them
    ''' before HazLaRemision reads them.
    ''' </summary>
    Private prSerieNueva As String

    ''' <summary>
    ''' Recomputes the running balance of movement lnId and of every later movement of the same
    ''' client and currency in stTabla, then stores the final balance in stSaldos. Movements are
    ''' ordered by (Fecha, Id). The starting balance is the SaldoActual of the closest earlier
    ''' movement on the same date, else the latest one on an earlier date, else 0 for a first
    ''' movement. If lnId is not found, nothing is written.
    ''' </summary>
    Private Sub CalculaEdoCta(ByVal lnId As Long, ByVal stTabla As String, _
                              ByVal stSaldos As String)
        Dim stCliente As String
        Dim drMovto As OdbcDataReader
        Dim drMovtosCliente As OdbcDataReader
        Dim lnIdMon As Integer
        Dim lnSaldoAnterior As Double
        Dim lnSaldoActual As Double
        Dim lnMovto As Integer
        Dim stFechaSQL As String

        If AbrirConsulta(drMovto, _
                         stTabla & " WHERE Id = " & lnId & " LIMIT 1", , True) Then
            stCliente = drMovto("Clave")
            lnIdMon = drMovto("IdMoneda")
            stFechaSQL = Format(drMovto("Fecha"), cApp.FechasSQL)
            'El saldo anterior se obtiene del movido mas reciente y si no existe anteriormente, se toma el actual del cliente
            If AbrirConsulta(drMovtosCliente, _
                             stTabla & " WHERE Clave = '" & Replace(stCliente, "'", "''") & "' AND IdMoneda = " & _
                             lnIdMon & " AND Fecha = '" & stFechaSQL & _
                             "' AND Id < " & lnId & " ORDER BY Fecha DESC, Id DESC LIMIT 1", , True) Then
                'El saldo anterior es el saldo actual de ese movimiento
                lnSaldoAnterior = drMovtosCliente("SaldoActual")
            ElseIf AbrirConsulta(drMovtosCliente, _
                                 stTabla & " WHERE Clave = '" & Replace(stCliente, "'", "''") & "' AND IdMoneda = " & _
                                 lnIdMon & " AND Fecha < '" & stFechaSQL & _
                                 "' ORDER BY Fecha DESC, Id DESC LIMIT 1", , True) Then
                'El saldo anterior es el saldo actual de ese movimiento
                lnSaldoAnterior = drMovtosCliente("SaldoActual")
            Else
                'Se trata del primer movimiento para el Cliente
                lnSaldoAnterior = 0
            End If
            'Calcular el saldo actual
            If drMovto("CantidadCargo") <> 0 Then
                ' A nonzero charge wins, so CantidadPago is ignored on a row that also has a
                ' charge. Example: previous 100, charge 50 gives 150.
                lnSaldoActual = lnSaldoAnterior + drMovto("CantidadCargo")
            Else
                lnSaldoActual = lnSaldoAnterior - drMovto("CantidadPago")
            End If
            'Actualizar el saldo actual
            lnMovto = lnId
            ' Both balances are written back onto the movement itself, replacing the zeros
            ' GenerarMovEdoCta inserted.
            deBdD.AgregaCampo("SaldoActual", lnSaldoActual.ToString, "'")
            deBdD.AgregaCampo("SaldoAnterior", lnSaldoAnterior.ToString, "'")
            deBdD.ActualizarRegistro(cApp.cnn, stTabla, "Id = " & lnMovto)

            'Actualizar los movimientos POSTERIORES de la tabla del Cliente
            If AbrirConsulta(drMovtosCliente, _
                             stTabla & " WHERE IdMoneda = " & lnIdMon & " AND " & _
                             "Clave = '" & Replace(stCliente, "'", "''") & "' AND " & _
                             "((Fecha = '" & stFechaSQL & "' AND Id > " & lnMovto & ") OR (Fecha > '" & stFechaSQL & "')) " & _
                             "ORDER BY Fecha, Id", "Id, Fecha, CantidadCargo, CantidadPago", True) Then
                ' Each row's SaldoAnterior is the previous row's SaldoActual. Example: after 150,
                ' a payment of 30 gives SaldoAnterior 150 and SaldoActual 120, and the next row
                ' starts from 120.
                Do While drMovtosCliente.Read
                    lnMovto = drMovtosCliente("Id")
                    stFechaSQL = Format(drMovtosCliente("Fecha"), cApp.FechasSQL)
                    'Los saldos se heredan del anterior
                    lnSaldoAnterior = lnSaldoActual
                    'Calcular el saldo actual
                    If drMovtosCliente("CantidadCargo") <> 0 Then
                        lnSaldoActual = lnSaldoAnterior + drMovtosCliente("CantidadCargo")
                    Else
                        lnSaldoActual = lnSaldoAnterior - drMovtosCliente("CantidadPago")
                    End If
                    deBdD.AgregaCampo("SaldoActual", lnSaldoActual.ToString, "'")
                    'Actualizar el saldo actual anterior
                    deBdD.AgregaCampo("SaldoAnterior", lnSaldoAnterior.ToString, "'")
                    deBdD.ActualizarRegistro(cApp.cnn, stTabla, "Id = " & lnMovto)
                Loop
            End If
            'Ahora buscar el saldoActual del cliente en cuestión
            If Not AbrirConsulta(drMovto, _
                                 stSaldos & " WHERE Clave = '" & _
                                 Replace(stCliente, "'", "''") & "' AND IdMoneda = " & lnIdMon, , True) Then
                deBdD.AgregaCampo("Clave", stCliente, "'")
                deBdD.AgregaCampo("IdMoneda", lnIdMon.ToString, "'")
                deBdD.AgregaCampo("Saldo", lnSaldoActual.ToString, "'")
                deBdD.AgregarRegistro(cApp.cnn, stSaldos)
            Else
                deBdD.AgregaCampo("Saldo", lnSaldoActual.ToString, "'")
                deBdD.ActualizarRegistro(cApp.cnn, stSaldos, "Id = " & drMovto("Id").ToString)
            End If
        End If

        drMovtosCliente = Nothing
        drMovto = Nothing
    End Sub

    ''' <summary>
    ''' Cancels the original remisión. It marks it cancelled with zero Saldo, returns each line's
    ''' quantity to stock as an entry in the warehouse history, and posts an offsetting charge and
    ''' payment to the client's account.
    ''' </summary>
    Private Sub CancelarRemisionOrig(ByVal drRemision As OdbcDataReader)
        'Fecha de hoy
        'Cancelar las partidas con las existencias
        'Detener el proceso de entrada en las cuentas por Cob
        Dim drPartidas As OdbcDataReader
        Dim lnRemi As Integer
        Dim lnHisto As Integer
        Dim drPro As OdbcDataReader
        Dim stMotivo As String

        lnRemi = drRemision("Id")

        'Actualizar la remision
        deBdD.AgregaCampo("Cancelada", "1", "'")
        deBdD.AgregaCampo("Saldo", "0", "'")
        deBdD.AgregaCampo("MotivoCancelacion", "REMISION PROCESADA EN DOS REMISIONES", "'")
        deBdD.AgregaCampo("FechaCancelacion", Format(Now, cApp.FechasSQL), "'")
        deBdD.AgregaCampo("Afectada", "1", "'")
        deBdD.AgregaCampo("UsuarioCancelacion", cApp.ClaveUser, "'")
        deBdD.ActualizarRegistro(cApp.cnn, "remisiones", "Id = " & lnRemi.ToString)
        'Las existencias
        AbrirConsulta(drPartidas, "remisionesdetalle WHERE Id = " & lnRemi.ToString & _
                                  " ORDER BY Partida", , True)
        ' Lines whose product is not found in productos are skipped, so their stock is not
        ' returned.
        Do While drPartidas.Read
            If AbrirConsulta(drPro, "productos WHERE Clave = '" + Replace(drPartidas("Producto").ToString, "'", "''") + "' LIMIT 1", , True) Then
                'Crear Historico de almacen
                lnHisto = GrabaHistoricoAlmacen(drPro, _
                                     drPartidas("Cantidad"), 0, Now, _
                                     "CANCELACION REMISION" + Space(1) + drRemision("Serie") + drRemision("Factura").ToString + _
                                     "-" + drPartidas("Partida").ToString)
                ' IdKardexRev is set only when the history row was created and its tagging was
                ' read back correctly. For service products GrabaHistoricoAlmacen returns 0, so
                ' nothing is set.
                If ComplementaHA(lnHisto, "remisionesdetalle", lnRemi, drPartidas("Partida")) Then
                    deBdD.EjecutarSQL(deBdD, "UPDATE remisionesdetalle SET IdKardexRev = " & lnHisto & _
                                      " WHERE AutoInc = " & drPartidas("AutoInc"))
                End If
            End If
        Loop
        'Actualizar el Estado de cuenta (Nuevo saldo y nuevo movimiento)
        stMotivo = "CANCELACION REMISION " + drRemision("Serie") + drRemision("Factura").ToString
        ' The charge must come before the payment. Only a charge takes a new folio, and the
        ' payment reuses lnFolioMovto, so both movements share one folio. Together they cancel out on
        ' the account, because both carry the same amount.
        GenerarMovEdoCta(drRemision, True, stMotivo)
        GenerarMovEdoCta(drRemision, False, stMotivo)

        drPro = Nothing
        drPartidas = Nothing
    End Sub

    ''' <summary>
    ''' Ties a history row to the movement and line that caused it. Nothing happens when
    ''' lnIdHistorico is 0. The result is True only when ComplementaHistorico confirms the tagging.
    ''' </summary>
    Private Function ComplementaHA(ByVal lnIdHistorico As Long, _
                                   ByVal stTabla As String, _
                                   ByVal lnMovto As Integer, _
                                   ByVal inPartida As Short, _
                                   Optional ByVal stCampoPrincipal As String = Nothing, _
                                   Optional ByVal stCampoPartida As String = "Partida", _
                                   Optional ByVal stCampoAafectar As String = "IdKardex") As Boolean
        Dim blCambio As Boolean
        blCambio = False

        'Complemento al Historico
        If lnIdHistorico Then
            blCambio = ComplementaHistorico(lnIdHistorico, stTabla, lnMovto, inPartida)
            'Actualizar la tabla o sea CXC, ENM o la otra
            If stCampoPrincipal <> Nothing Then
                ' Optionally writes the history Id back into stTabla. With inPartida 0, every row
                ' of the movement is updated. Otherwise only that line is, e.g. "... WHERE Id = 7
                ' AND Partida = 3".
                deBdD.EjecutarSQL(deBdD, "UPDATE " & stTabla & " SET " & stCampoAafectar & " = " & lnIdHistorico & " WHERE " & stCampoPrincipal & " = " & lnMovto & IIf(inPartida = 0, Nothing, " AND " & stCampoPartida & " = " & inPartida))
            End If
        End If

        Return blCambio
    End Function

    ''' <summary>
    ''' Writes Tabla, Identificador and Partida onto history row lnHistorico, then re-reads the row.
    ''' It returns True only if all three stored values match what was written.
    ''' </summary>
    Private Function ComplementaHistorico(ByVal lnHistorico As Long, ByVal stTabla As String, _
                                          ByVal lnMovto As Long, ByVal inPartida As Integer) As Boolean
        Dim blListo As Boolean
        Dim inTabla As Short
        Dim rstHis As OdbcDataReader

        blListo = False
        inTabla = 13
        If inTabla > 0 Then
            ' Nothing is updated unless LastRec reports the history row for lnHistorico.
            If deBdD.LastRec(cApp.cnn, "historicoalmacen WHERE Id = " & lnHistorico) Then
                'todo bien
                deBdD.EjecutarSQL(deBdD, "UPDATE historicoalmacen SET Tabla = " & _
                                            inTabla & ", Identificador = " & lnMovto & _
                                            ", Partida = " & inPartida & " WHERE Id = " & lnHistorico, True)
                'Verificar si de veras se hizo
                If AbrirConsulta(rstHis, "historicoalmacen WHERE Id = " & lnHistorico, "Tabla, Identificador, Partida", True) Then
                    ' The read-back check; a mismatch in any one of the three fields gives False.
                    blListo = CInt(rstHis("Tabla")) = inTabla And CLng(rstHis("Identificador")) = lnMovto And CInt(rstHis("Partida")) = inPartida
                End If
            End If
        End If

        rstHis = Nothing
        Return blListo
    End Function

    ''' <summary>
    ''' Stages the value of the column named Campo from the reader's current row under the same
    ''' name, so source and destination columns must share that name.
    ''' </summary>
    Private Sub CopiaCampo(ByVal Campo As String, ByVal dtrObjOrig As OdbcDataReader)
        deBdD.AgregaCampo(Campo, dtrObjOrig(Campo), "'")
    End Sub

    ''' <summary>
    ''' For non-service products (Servicio = 0), inserts a warehouse history row with the stock
    ''' before and after, then sets productos.Existencia to the new figure. It returns the new
    ''' history Id, or 0 for services.
    ''' </summary>
    Private Function GrabaHistoricoAlmacen(ByVal rstProd As OdbcDataReader, ByVal snEntrada As Single, _
                                       ByVal snSalida As Single, ByVal dtFecha As Date, _
                                       ByVal stMotivo As String) As Integer
        Dim existente As Single
        Dim lnIDnvo As Integer

        lnIDnvo = 0
        ' The starting stock comes from the reader passed in, not from a fresh read of productos.
        existente = rstProd("Existencia")
        If rstProd("Servicio") = 0 Then
            'Guardar un registro en el HistoricoAlmacen
            deBdD.AgregaCampo("Producto", rstProd("Clave"), "'")
            deBdD.AgregaCampo("Fecha", Format(dtFecha, cApp.FechasSQL), "'")
            deBdD.AgregaCampo("Hora", Format(Now, "HH:mm"), "'")
            deBdD.AgregaCampo("Entrada", snEntrada.ToString, "'")
            deBdD.AgregaCampo("Salida", snSalida.ToString, "'")
            deBdD.AgregaCampo("ExistenciaAnterior", existente.ToString, "'")
            ' Example: Existencia 10, entrada 0, salida 3 gives ExistenciaAnterior 10 and
            ' ExistenciaActual 7, and 7 is written to productos.
            existente = existente + snEntrada - snSalida
            deBdD.AgregaCampo("ExistenciaActual", existente.ToString, "'")
            deBdD.AgregaCampo("Precio", rstProd("Precio1"), "'")
            deBdD.AgregaCampo("Costo", rstProd("Costo"), "'")
            deBdD.AgregaCampo("CostoPromedio", rstProd("CostoProm"), "'")
            deBdD.AgregaCampo("Usuario", cApp.ClaveUser, "'")
            deBdD.AgregaCampo("Motivo", stMotivo, "'")
            deBdD.AgregarRegistro(cApp.cnn, "historicoalmacen")
            ' The Id just inserted, used by callers to tag the row and link it from
            ' remisionesdetalle.
            lnIDnvo = deBdD.LastId(cApp.cnn, "historicoalmacen", "Id")
            'Actualizar la Existencia
            deBdD.EjecutarSQL(deBdD, "UPDATE productos SET Existencia = " + _
                                     existente.ToString + " WHERE Clave = '" + Replace(rstProd("Clave").ToString, "'", "''") + "'")
        End If

        Return lnIDnvo
    End Function

    ''' <summary>
    ''' Inserts one account movement for the remisión's client and currency, as either a charge or a
    ''' payment of its full amount, then lets CalculaEdoCta fill in the balances.
    ''' </summary>
    Private Sub GenerarMovEdoCta(ByVal drRemision As OdbcDataReader, ByVal blEsCargo As Boolean, _
                                 ByVal Concepto As String)
        'Regla de negocios que actualizará el Estado de Cuenta
        ' Crear un movimiento
        Dim lnID As Integer
        Dim snMonto As Double

        ' Full amount, e.g. Subtotal 100 + IVA 16 + ImpuestoAd 0 = 116.
        snMonto = drRemision("Subtotal") + drRemision("IVA") + drRemision("ImpuestoAd")
        'obtener el ID del movimiento
        lnID = deFols.Foliar(cApp.cnn, "Foliote", "edoctacli", "Id")
        'Foliar el movto
        If blEsCargo Then
            ' lnFolioMovto is a class field. It keeps the charge's folio so that the payment generated
            ' next is recorded under the same folio, and GenerarRemision later copies it into
            ' FolioPago.
            lnFolioMovto = deFols.Foliar(cApp.cnn, "Movimiento", "edoctacli", "Folio")
        End If
        'Crear el movimiento
        deBdD.AgregaCampo("Id", lnID.ToString, "'")
        deBdD.AgregaCampo("IdMoneda", drRemision("Moneda").ToString, "'")
        deBdD.AgregaCampo("Folio", lnFolioMovto.ToString, "'")
        deBdD.AgregaCampo("Fecha", Format(Now, cApp.FechasSQL), "'")
        deBdD.AgregaCampo("Hora", Format(Now, "HH:mm"), "'")
        deBdD.AgregaCampo("Clave", drRemision("Cliente"), "'")
        deBdD.AgregaCampo("CantidadCargo", IIf(blEsCargo, snMonto.ToString, "0"), "'")
        deBdD.AgregaCampo("CantidadPago", IIf(blEsCargo, "0", snMonto.ToString), "'")
        deBdD.AgregaCampo("Concepto", Concepto, "'")
        ' Placeholder balances. CalculaEdoCta finds this row by lnID, so it can only run after the
        ' insert below.
        deBdD.AgregaCampo("SaldoAnterior", "0", "'")
        deBdD.AgregaCampo("SaldoActual", "0", "'")
        deBdD.AgregaCampo("Usuario", cApp.ClaveUser, "'")
        deBdD.AgregarRegistro(cApp.cnn, "edoctacli")
        'Tiene que hacerse apartir de este punto: Calculara el saldo
        CalculaEdoCta(lnID, "edoctacli", "saldoscli")
    End Sub

    ''' <summary>
    ''' Builds one new remisión for the invoice or ticket brand. It reserves the next folio of the
    ''' chosen series and fills the reserved row through HazLaRemision. It then posts a charge and a
    ''' matching payment to the client's account and records that payment in anexopagosctes.
    ''' </summary>
    Private Sub GenerarRemision(ByVal dtrRemOrig As OdbcDataReader, ByVal blConFactura As Boolean)
        'Generará una remision sin factura y la cancelará
        Dim stCliente As String
        Dim snNvoSubTot As Double
        Dim stConcepto As String


        stCliente = frmInicial.lblCliente.Text
        prSerieNueva = frmInicial.txtSerie.Text
        ' The next folio is the last sales folio for the series plus 1. HazLaRemision reads
        ' prFolioNuevo and prSerieNueva, so they must be set before it is called.
        prFolioNuevo = deFols.UltimoFolioVentas("RE-", prSerieNueva) + 1

        'El folio puede cambiar si no es la mejor opción usar la misma serie
        prSerieFac = prSerieNueva
        prSerieTck = prSerieNueva
        Dim inIdDefolio As Integer
        Dim inNvoId As Integer

        If blConFactura Then
            ' The subtotal comes from the invoice or ticket label, matching the grid that
            ' HazLaRemision will copy.
            snNvoSubTot = jlVal(frmInicial.lblSubTFac.Text)
        Else
            snNvoSubTot = jlVal(frmInicial.lblSubTTck.Text)
        End If

        ' FolioParaVentas returns the Id of the remisiones row that HazLaRemision then updates.
        ' inIdDefolio names the defolios row deleted once the remisión is filled.
        inNvoId = deFols.FolioParaVentas("RE-", prSerieNueva, prFolioNuevo, "remisiones", 2, inIdDefolio, stCliente, snNvoSubTot)
        ' Keeps the folio per brand for the message in GenerarRemisiones, since prFolioNuevo is
        ' overwritten on the next call.
        If blConFactura Then
            prFolioFac = prFolioNuevo
        Else
            prFolioTck = prFolioNuevo
        End If
        HazLaRemision(dtrRemOrig, inNvoId, blConFactura, IIf(blConFactura, frmInicial.dtgDetalleFac, frmInicial.dtgDetalleTck))
        'Eliminar el registro de Defolios
        deBdD.EjecutarSQL(deBdD, "DELETE FROM defolios WHERE Id = " & inIdDefolio.ToString)
        Dim drNvaRem As OdbcDataReader
        Dim snCant As Double

        ' Re-reads the saved remisión so the account movements use the totals actually stored.
        If AbrirConsulta(drNvaRem, "remisiones WHERE Id = " & inNvoId.ToString, , True) Then
            'Generar el EdoCta
            stConcepto = "CARGO POR REMISION " + drNvaRem("Serie") + drNvaRem("Factura").ToString
            GenerarMovEdoCta(drNvaRem, True, stConcepto)
            stConcepto = Replace(stConcepto, "CARGO", "PAGO")
            ' The concept becomes e.g. "PAGO POR REMISION A16", and the payment shares the
            ' charge's folio held in lnFolioMovto.
            GenerarMovEdoCta(drNvaRem, False, stConcepto)

            'Actualizar el FolioDelPago
            deBdD.EjecutarSQL(deBdD, "UPDATE remisiones SET FolioPago = " & lnFolioMovto.ToString & " WHERE Id = " & inNvoId.ToString)
            snCant = drNvaRem("Subtotal") + drNvaRem("IVA") + drNvaRem("ImpuestoAd")
            'Actualizar Las CxC del Cliente en caso de que SE HAYA hecho el cargo
            deBdD.AgregaCampo("FolioDelPago", lnFolioMovto.ToString, "'")     '0
            deBdD.AgregaCampo("Cantidad", snCant.ToString, "'")           '1
            deBdD.AgregaCampo("CantidadReal", snCant.ToString, "'")       '2
            deBdD.AgregaCampo("Remision", inNvoId.ToString, "'")          '3
            deBdD.AgregaCampo("Moneda", drNvaRem("Moneda").ToString, "'") '4
            deBdD.AgregaCampo("FechaReal", Format(Now, cApp.FechasSQL), "'") '5
            deBdD.AgregaCampo("Hora", Format(Now, "HH:mm"), "'") '6
            deBdD.AgregaCampo("FechaAplicacion", Format(Now, cApp.FechasSQL), "'") '7
            'Guardar
            deBdD.AgregarRegistro(cApp.cnn, "anexopagosctes")
        End If

        drNvaRem = Nothing
    End Sub

    ''' <summary>
    ''' Fills the remisiones row IdNuevaRem with header data copied from the original and totals
    ''' taken from the form labels. It then rebuilds its lines from elGrid, recording each line as a
    ''' stock outflow and as the product's latest sale.
    ''' </summary>
    Private Sub HazLaRemision(ByVal dtrRemOrig As OdbcDataReader, ByVal IdNuevaRem As Integer, _
                              ByVal blConFactura As Boolean, ByVal elGrid As DataGridView)
        Dim snMonto As Double
        Dim StCampo As String
        Dim drPartOrig As OdbcDataReader
        Dim drProd As OdbcDataReader
        Dim inIDPartOrig As Integer
        Dim inIDPartNvo As Integer
        Dim i As Byte
        Dim lnHisto As Integer
        Dim x As Short

        With frmInicial

        drPartOrig = Nothing
        drProd = Nothing
        'Actualizar consistentemente Las cifras a las elegidas
        '************************************************************************
        '***********************COMO ES SIN FACTURA******************************
        'Lo primero es tomar los datos de las unidades
        'Las de confianza
        deBdD.AgregaCampo("Factura", prFolioNuevo.ToString, "'")
        deBdD.AgregaCampo("Serie", prSerieNueva, "'")
        CopiaCampo("Cliente", dtrRemOrig)
        ' Fecha and Vence are both today, while Hora is copied from the original.
        deBdD.AgregaCampo("Fecha", Format(Now, cApp.FechasSQL), "'")
        CopiaCampo("Hora", dtrRemOrig)
        deBdD.AgregaCampo("Vence", Format(Now, cApp.FechasSQL), "'")
        CopiaCampo("Nombre", dtrRemOrig)
        CopiaCampo("Telefono", dtrRemOrig)
        CopiaCampo("Domicilio", dtrRemOrig)
        CopiaCampo("CP", dtrRemOrig)
        CopiaCampo("Colonia", dtrRemOrig)
        CopiaCampo("Ciudad", dtrRemOrig)
        CopiaCampo("Estado", dtrRemOrig)
        CopiaCampo("RFC", dtrRemOrig)
        ' Totals use the invoice labels when blConFactura is True, otherwise the ticket labels.
        snMonto = jlVal(IIf(blConFactura, .lblSubTFac.Text, .lblSubTTck.Text))
        deBdD.AgregaCampo("Subtotal", snMonto.ToString, "'")
        snMonto = jlVal(IIf(blConFactura, .lblIVAFac.Text, .lblIVATck.Text))
        deBdD.AgregaCampo("IVA", snMonto.ToString, "'")
        snMonto = jlVal(IIf(blConFactura, .lblIEPSFac.Text, .lblIEPSTck.Text))
        deBdD.AgregaCampo("ImpuestoAd", snMonto.ToString, "'")
        ' Copies NotaF1 through NotaF5.
        For i = 1 To 5
            StCampo = "NotaF" & i.ToString
            CopiaCampo(StCampo, dtrRemOrig)
        Next
        CopiaCampo("Moneda", dtrRemOrig)
        CopiaCampo("Paridad", dtrRemOrig)
        CopiaCampo("Vendedor", dtrRemOrig)
        CopiaCampo("Comision", dtrRemOrig)
        CopiaCampo("Pagos", dtrRemOrig)
        CopiaCampo("FormaPago", dtrRemOrig)
        deBdD.AgregaCampo("Usuario", cApp.ClaveUser, "'")
        CopiaCampo("VersionPZ", dtrRemOrig)
        ' The machine name is cut to its first 25 characters.
        deBdD.AgregaCampo("EquipoPZ", Left(My.Computer.Name, 25), "'")
        'Actualizar la remision
        deBdD.ActualizarRegistro(cApp.cnn, "remisiones", "Id = " & IdNuevaRem.ToString)

        '***********************************************************************
        'Crear las partidas con las existencias
        'Asiento de ALMACEN
        deBdD.EjecutarSQL(deBdD, "DELETE FROM remisionesdetalle WHERE Id = " & IdNuevaRem.ToString)

        'Genera el asiento de los INVENTARIOS
        'Crear los renglones de ENM y recorrer hasta contra el RowCount - 1
        For x = 0 To elGrid.RowCount - 1
            ' Grid column 8 holds the AutoInc of the original line. A row whose line is not found
            ' is skipped, and its Partida number is not reused.
            inIDPartOrig = Val(elGrid.Item(8, x).Value)
            If AbrirConsulta(drPartOrig, "remisionesdetalle WHERE AutoInc = " & inIDPartOrig.ToString, , True) Then
                deBdD.AgregaCampo("Id", IdNuevaRem.ToString, "'")
                deBdD.AgregaCampo("Partida", (x + 1).ToString, "'")
                CopiaCampo("Producto", drPartOrig)
                CopiaCampo("Descripcion", drPartOrig)
                CopiaCampo("Cantidad", drPartOrig)
                CopiaCampo("PrecioBruto", drPartOrig)
                CopiaCampo("PrecioNeto", drPartOrig)
                CopiaCampo("Nota", drPartOrig)
                CopiaCampo("Moneda", drPartOrig)
                CopiaCampo("IVA", drPartOrig)
                CopiaCampo("ImpuestoAd", drPartOrig)
                CopiaCampo("Paridad", drPartOrig)
                CopiaCampo("CostoPromedio", drPartOrig)
                CopiaCampo("Precio1", drPartOrig)
                CopiaCampo("NotaRenglon", drPartOrig)
                CopiaCampo("ClaveAlterna", drPartOrig)
                CopiaCampo("MonedaCompra", drPartOrig)
                CopiaCampo("ParidadCompra", drPartOrig)
                CopiaCampo("Bultos", drPartOrig)
                CopiaCampo("NumeroDePrecio", drPartOrig)
                CopiaCampo("ImporteIVA", drPartOrig)
                CopiaCampo("BaseIVA", drPartOrig)
                CopiaCampo("ImporteImpuestoAd", drPartOrig)
                CopiaCampo("BaseImpuestoAd", drPartOrig)
                ' Stock columns are copied onto the line only when the product exists.
                If AbrirConsulta(drProd, "productos WHERE Clave = '" + Replace(drPartOrig("Producto").ToString, "'", "''") + "' LIMIT 1", , True) Then
                    CopiaCampo("Existencia", drProd)
                    CopiaCampo("PorVender", drProd)
                    CopiaCampo("PorComprar", drProd)
                    CopiaCampo("EnArribo", drProd)
                End If
                'Guardar
                deBdD.AgregarRegistro(cApp.cnn, "remisionesdetalle")
                inIDPartNvo = deBdD.LastId(cApp.cnn, "remisionesdetalle", "AutoInc")
                'Crear Historico de almacen
                'Devolver la mercancia del producto principal
                ' A line whose product is not found gets no history and no stock change.
                lnHisto = 0
                ' The outflow equals the original line's quantity, with a motive like "REMISION
                ' A16-1".
                If drProd.HasRows Then lnHisto = GrabaHistoricoAlmacen(drProd, _
                                     0, drPartOrig("Cantidad"), Now, _
                                     "REMISION " & prSerieNueva & prFolioNuevo.ToString & "-" & (x + 1).ToString)
                ' IdKardex is written even when it is 0, so lines without history show 0.
                deBdD.EjecutarSQL(deBdD, "UPDATE remisionesdetalle SET IdKardex = " & lnHisto.ToString & _
                                  " WHERE AutoInc = " & inIDPartNvo.ToString)
                'Actualizar CXC
                ComplementaHA(lnHisto, "remisionesdetalle", IdNuevaRem, x + 1)
                ' Records this remisión and quantity on the product as its most recent sale, of
                ' type R, dated today.
                deBdD.AgregaCampo("IdVenta", IdNuevaRem.ToString, "'")
                deBdD.AgregaCampo("CantVenta", drPartOrig("Cantidad"), "'")
                deBdD.AgregaCampo("TipoVenta", "R", "'")
                deBdD.AgregaCampo("UltimoMovimiento", Format(Now, cApp.FechasSQL), "'")
                deBdD.ActualizarRegistro(cApp.cnn, "productos", "Clave = '" + Replace(drPartOrig("Producto").ToString, "'", "''") + "'")
            End If
        Next

        drPartOrig = Nothing
        drProd = Nothing
        End With
    End Sub

#Region "Propiedades"
    Private mvIdRemision As Integer = 0

    Public WriteOnly Property IdRemision() As Integer
        Set(ByVal value As Integer)
            mvIdRemision = value
        End Set
    End Property

#End Region

#Region "Metodos"
    ''' <summary>
    ''' Returns True only if the remisión whose Id is in txtRemision.Tag exists and the user
    ''' confirms. The order is fixed: cancel the original, then build the invoice remisión, then the
    ''' ticket one, then report both folios.
    ''' </summary>
    Public Function GenerarRemisiones() As Boolean
        Dim blChanged As Boolean
        Dim drRemP As OdbcDataReader
        Dim stMensaje As String

        blChanged = False
        If AbrirConsulta(drRemP, "remisiones WHERE Id = " & frmInicial.txtRemision.Tag.ToString & " LIMIT 1", , True) Then
            If SiOno("Confirme si desea generar las nuevas remisiones y cancelar la actual", _
                     "Proceder con las remisiones", True) Then
                'Cancelar la remision original
                CancelarRemisionOrig(drRemP)
                'Generar la Remision por Factura
                GenerarRemision(drRemP, True)
                'Generar la Remision por Ticket
                GenerarRemision(drRemP, False)
                'Folios de las remisiones
                stMensaje = "Nuevas remisiones generadas:" & ControlChars.CrLf & ControlChars.CrLf
                ' Each folio is shown as series followed by number, e.g. "A16".
                stMensaje = stMensaje & "De la marca «" & frmInicial.txtConFactura.Text & "» : " & prSerieFac & prFolioFac.ToString & ControlChars.CrLf
                stMensaje = stMensaje & "y de la marca «" & frmInicial.txtConTicket.Text & "» : " & prSerieTck & prFolioTck.ToString
                jlMsgBox(stMensaje, "Proceso realizado", Nothing, MessageBoxIcon.None, 0, 1, 2, True)
                blChanged = True
            End If
        End If

        drRemP = Nothing
        Return blChanged
    End Function

#End Region


End Class
