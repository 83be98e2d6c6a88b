''' <summary>
''' Puts frmInicial back in its starting state, ready for the next delivery note.
''' </summary>
Public Class Inicial

    Public Sub Inicia()
        Dim frm As frmInicial = frmInicial
        Dim etq As Label

        With frm
            .txtSerie.Text = Nothing
            .txtRemision.Text = Nothing
            .txtRemision.Tag = Nothing
            For Each etq In New Label() {.lblIdRemis, .lblCliente, .lblNombre, .lblRFC, .lblFecha, .lblVence, _
                                         .lblSubtotal, .lblIVA, .lblIEPS, .lblTotal, _
                                         .lblSubTFac, .lblIVAFac, .lblIEPSFac, .lblTotalFac, _
                                         .lblSubTTck, .lblIVATck, .lblIEPSTck, .lblTotalTck}
                etq.Text = Nothing
            Next
            .dtgDetalle.DataSource = Nothing
            .dtgDetalle.Columns.Clear()
            .dtgDetalleFac.Rows.Clear()
            .dtgDetalleTck.Rows.Clear()
            .btnVistaPrevia.Visible = False
            .btnContinuar.Visible = False
            ' The split preview stays hidden until VistaPrevia attaches it again.
            .TabPage2.Parent = Nothing
            .TabControl1.SelectedTab = .TabPage1
            .txtSerie.Focus()
        End With

        frm = Nothing
    End Sub

End Class
