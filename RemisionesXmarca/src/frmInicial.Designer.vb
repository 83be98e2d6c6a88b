<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInicial
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.lblEtqSerie = New System.Windows.Forms.Label()
        Me.txtSerie = New System.Windows.Forms.TextBox()
        Me.lblEtqRemision = New System.Windows.Forms.Label()
        Me.txtRemision = New System.Windows.Forms.TextBox()
        Me.btnBuscar = New System.Windows.Forms.Button()
        Me.lblEtqIdRemis = New System.Windows.Forms.Label()
        Me.lblIdRemis = New System.Windows.Forms.Label()
        Me.lblEtqCliente = New System.Windows.Forms.Label()
        Me.lblCliente = New System.Windows.Forms.Label()
        Me.lblNombre = New System.Windows.Forms.Label()
        Me.lblEtqRFC = New System.Windows.Forms.Label()
        Me.lblRFC = New System.Windows.Forms.Label()
        Me.lblEtqFecha = New System.Windows.Forms.Label()
        Me.lblFecha = New System.Windows.Forms.Label()
        Me.lblEtqVence = New System.Windows.Forms.Label()
        Me.lblVence = New System.Windows.Forms.Label()
        Me.dtgDetalle = New System.Windows.Forms.DataGridView()
        Me.lblEtqSubtotal = New System.Windows.Forms.Label()
        Me.lblSubtotal = New System.Windows.Forms.Label()
        Me.lblEtqIVA = New System.Windows.Forms.Label()
        Me.lblIVA = New System.Windows.Forms.Label()
        Me.lblEtqIEPS = New System.Windows.Forms.Label()
        Me.lblIEPS = New System.Windows.Forms.Label()
        Me.lblEtqTotal = New System.Windows.Forms.Label()
        Me.lblTotal = New System.Windows.Forms.Label()
        Me.btnVistaPrevia = New System.Windows.Forms.Button()
        Me.btnContinuar = New System.Windows.Forms.Button()
        Me.lblEtqFactura = New System.Windows.Forms.Label()
        Me.dtgDetalleFac = New System.Windows.Forms.DataGridView()
        Me.FacPartida = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FacProducto = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FacCantidad = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FacDescripcion = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FacPrecioNeto = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FacImporte = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FacIdMarca = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FacMarca = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FacAutoInc = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lblEtqSubTFac = New System.Windows.Forms.Label()
        Me.lblSubTFac = New System.Windows.Forms.Label()
        Me.lblEtqIVAFac = New System.Windows.Forms.Label()
        Me.lblIVAFac = New System.Windows.Forms.Label()
        Me.lblEtqIEPSFac = New System.Windows.Forms.Label()
        Me.lblIEPSFac = New System.Windows.Forms.Label()
        Me.lblEtqTotalFac = New System.Windows.Forms.Label()
        Me.lblTotalFac = New System.Windows.Forms.Label()
        Me.lblEtqTicket = New System.Windows.Forms.Label()
        Me.dtgDetalleTck = New System.Windows.Forms.DataGridView()
        Me.TckPartida = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TckProducto = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TckCantidad = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TckDescripcion = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TckPrecioNeto = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TckImporte = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TckIdMarca = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TckMarca = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TckAutoInc = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lblEtqSubTTck = New System.Windows.Forms.Label()
        Me.lblSubTTck = New System.Windows.Forms.Label()
        Me.lblEtqIVATck = New System.Windows.Forms.Label()
        Me.lblIVATck = New System.Windows.Forms.Label()
        Me.lblEtqIEPSTck = New System.Windows.Forms.Label()
        Me.lblIEPSTck = New System.Windows.Forms.Label()
        Me.lblEtqTotalTck = New System.Windows.Forms.Label()
        Me.lblTotalTck = New System.Windows.Forms.Label()
        Me.btnGenerar = New System.Windows.Forms.Button()
        Me.lblEtqConFactura = New System.Windows.Forms.Label()
        Me.txtConFactura = New System.Windows.Forms.TextBox()
        Me.lblEtqConTicket = New System.Windows.Forms.Label()
        Me.txtConTicket = New System.Windows.Forms.TextBox()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        CType(Me.dtgDetalle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtgDetalleFac, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtgDetalleTck, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(892, 576)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.btnContinuar)
        Me.TabPage1.Controls.Add(Me.btnVistaPrevia)
        Me.TabPage1.Controls.Add(Me.lblTotal)
        Me.TabPage1.Controls.Add(Me.lblEtqTotal)
        Me.TabPage1.Controls.Add(Me.lblIEPS)
        Me.TabPage1.Controls.Add(Me.lblEtqIEPS)
        Me.TabPage1.Controls.Add(Me.lblIVA)
        Me.TabPage1.Controls.Add(Me.lblEtqIVA)
        Me.TabPage1.Controls.Add(Me.lblSubtotal)
        Me.TabPage1.Controls.Add(Me.lblEtqSubtotal)
        Me.TabPage1.Controls.Add(Me.dtgDetalle)
        Me.TabPage1.Controls.Add(Me.lblVence)
        Me.TabPage1.Controls.Add(Me.lblEtqVence)
        Me.TabPage1.Controls.Add(Me.lblFecha)
        Me.TabPage1.Controls.Add(Me.lblEtqFecha)
        Me.TabPage1.Controls.Add(Me.lblRFC)
        Me.TabPage1.Controls.Add(Me.lblEtqRFC)
        Me.TabPage1.Controls.Add(Me.lblNombre)
        Me.TabPage1.Controls.Add(Me.lblCliente)
        Me.TabPage1.Controls.Add(Me.lblEtqCliente)
        Me.TabPage1.Controls.Add(Me.lblIdRemis)
        Me.TabPage1.Controls.Add(Me.lblEtqIdRemis)
        Me.TabPage1.Controls.Add(Me.btnBuscar)
        Me.TabPage1.Controls.Add(Me.txtRemision)
        Me.TabPage1.Controls.Add(Me.lblEtqRemision)
        Me.TabPage1.Controls.Add(Me.txtSerie)
        Me.TabPage1.Controls.Add(Me.lblEtqSerie)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(884, 550)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Remisión"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'lblEtqSerie
        '
        Me.lblEtqSerie.AutoSize = True
        Me.lblEtqSerie.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEtqSerie.Location = New System.Drawing.Point(16, 18)
        Me.lblEtqSerie.Name = "lblEtqSerie"
        Me.lblEtqSerie.TabIndex = 1
        Me.lblEtqSerie.Text = "Serie:"
        '
        'txtSerie
        '
        Me.txtSerie.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSerie.Location = New System.Drawing.Point(70, 15)
        Me.txtSerie.Name = "txtSerie"
        Me.txtSerie.Size = New System.Drawing.Size(70, 22)
        Me.txtSerie.TabIndex = 2
        '
        'lblEtqRemision
        '
        Me.lblEtqRemision.AutoSize = True
        Me.lblEtqRemision.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEtqRemision.Location = New System.Drawing.Point(160, 18)
        Me.lblEtqRemision.Name = "lblEtqRemision"
        Me.lblEtqRemision.TabIndex = 3
        Me.lblEtqRemision.Text = "Remisión:"
        '
        'txtRemision
        '
        Me.txtRemision.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRemision.Location = New System.Drawing.Point(235, 15)
        Me.txtRemision.Name = "txtRemision"
        Me.txtRemision.Size = New System.Drawing.Size(100, 22)
        Me.txtRemision.TabIndex = 4
        '
        'btnBuscar
        '
        Me.btnBuscar.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBuscar.Location = New System.Drawing.Point(350, 10)
        Me.btnBuscar.Name = "btnBuscar"
        Me.btnBuscar.Size = New System.Drawing.Size(90, 32)
        Me.btnBuscar.TabIndex = 5
        Me.btnBuscar.Text = "&Buscar"
        Me.btnBuscar.UseVisualStyleBackColor = True
        '
        'lblEtqIdRemis
        '
        Me.lblEtqIdRemis.AutoSize = True
        Me.lblEtqIdRemis.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEtqIdRemis.Location = New System.Drawing.Point(470, 18)
        Me.lblEtqIdRemis.Name = "lblEtqIdRemis"
        Me.lblEtqIdRemis.TabIndex = 6
        Me.lblEtqIdRemis.Text = "Id:"
        '
        'lblIdRemis
        '
        Me.lblIdRemis.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblIdRemis.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIdRemis.Location = New System.Drawing.Point(500, 15)
        Me.lblIdRemis.Name = "lblIdRemis"
        Me.lblIdRemis.Size = New System.Drawing.Size(90, 22)
        Me.lblIdRemis.TabIndex = 7
        Me.lblIdRemis.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblEtqCliente
        '
        Me.lblEtqCliente.AutoSize = True
        Me.lblEtqCliente.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEtqCliente.Location = New System.Drawing.Point(16, 52)
        Me.lblEtqCliente.Name = "lblEtqCliente"
        Me.lblEtqCliente.TabIndex = 8
        Me.lblEtqCliente.Text = "Cliente:"
        '
        'lblCliente
        '
        Me.lblCliente.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblCliente.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCliente.Location = New System.Drawing.Point(70, 49)
        Me.lblCliente.Name = "lblCliente"
        Me.lblCliente.Size = New System.Drawing.Size(100, 22)
        Me.lblCliente.TabIndex = 9
        Me.lblCliente.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblNombre
        '
        Me.lblNombre.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblNombre.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNombre.Location = New System.Drawing.Point(180, 49)
        Me.lblNombre.Name = "lblNombre"
        Me.lblNombre.Size = New System.Drawing.Size(410, 22)
        Me.lblNombre.TabIndex = 10
        Me.lblNombre.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblEtqRFC
        '
        Me.lblEtqRFC.AutoSize = True
        Me.lblEtqRFC.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEtqRFC.Location = New System.Drawing.Point(610, 52)
        Me.lblEtqRFC.Name = "lblEtqRFC"
        Me.lblEtqRFC.TabIndex = 11
        Me.lblEtqRFC.Text = "RFC:"
        '
        'lblRFC
        '
        Me.lblRFC.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRFC.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRFC.Location = New System.Drawing.Point(650, 49)
        Me.lblRFC.Name = "lblRFC"
        Me.lblRFC.Size = New System.Drawing.Size(150, 22)
        Me.lblRFC.TabIndex = 12
        Me.lblRFC.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblEtqFecha
        '
        Me.lblEtqFecha.AutoSize = True
        Me.lblEtqFecha.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEtqFecha.Location = New System.Drawing.Point(16, 86)
        Me.lblEtqFecha.Name = "lblEtqFecha"
        Me.lblEtqFecha.TabIndex = 13
        Me.lblEtqFecha.Text = "Fecha:"
        '
        'lblFecha
        '
        Me.lblFecha.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblFecha.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFecha.Location = New System.Drawing.Point(70, 83)
        Me.lblFecha.Name = "lblFecha"
        Me.lblFecha.Size = New System.Drawing.Size(100, 22)
        Me.lblFecha.TabIndex = 14
        Me.lblFecha.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblEtqVence
        '
        Me.lblEtqVence.AutoSize = True
        Me.lblEtqVence.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEtqVence.Location = New System.Drawing.Point(190, 86)
        Me.lblEtqVence.Name = "lblEtqVence"
        Me.lblEtqVence.TabIndex = 15
        Me.lblEtqVence.Text = "Vence:"
        '
        'lblVence
        '
        Me.lblVence.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblVence.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVence.Location = New System.Drawing.Point(245, 83)
        Me.lblVence.Name = "lblVence"
        Me.lblVence.Size = New System.Drawing.Size(100, 22)
        Me.lblVence.TabIndex = 16
        Me.lblVence.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dtgDetalle
        '
        Me.dtgDetalle.AllowUserToAddRows = False
        Me.dtgDetalle.AllowUserToDeleteRows = False
        Me.dtgDetalle.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dtgDetalle.Location = New System.Drawing.Point(16, 118)
        Me.dtgDetalle.Name = "dtgDetalle"
        Me.dtgDetalle.ReadOnly = True
        Me.dtgDetalle.Size = New System.Drawing.Size(852, 330)
        Me.dtgDetalle.TabIndex = 17
        '
        'lblEtqSubtotal
        '
        Me.lblEtqSubtotal.AutoSize = True
        Me.lblEtqSubtotal.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEtqSubtotal.Location = New System.Drawing.Point(16, 463)
        Me.lblEtqSubtotal.Name = "lblEtqSubtotal"
        Me.lblEtqSubtotal.TabIndex = 18
        Me.lblEtqSubtotal.Text = "Subtotal:"
        '
        'lblSubtotal
        '
        Me.lblSubtotal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSubtotal.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSubtotal.Location = New System.Drawing.Point(85, 460)
        Me.lblSubtotal.Name = "lblSubtotal"
        Me.lblSubtotal.Size = New System.Drawing.Size(110, 22)
        Me.lblSubtotal.TabIndex = 19
        Me.lblSubtotal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblEtqIVA
        '
        Me.lblEtqIVA.AutoSize = True
        Me.lblEtqIVA.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEtqIVA.Location = New System.Drawing.Point(215, 463)
        Me.lblEtqIVA.Name = "lblEtqIVA"
        Me.lblEtqIVA.TabIndex = 20
        Me.lblEtqIVA.Text = "IVA:"
        '
        'lblIVA
        '
        Me.lblIVA.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblIVA.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIVA.Location = New System.Drawing.Point(250, 460)
        Me.lblIVA.Name = "lblIVA"
        Me.lblIVA.Size = New System.Drawing.Size(110, 22)
        Me.lblIVA.TabIndex = 21
        Me.lblIVA.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblEtqIEPS
        '
        Me.lblEtqIEPS.AutoSize = True
        Me.lblEtqIEPS.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEtqIEPS.Location = New System.Drawing.Point(380, 463)
        Me.lblEtqIEPS.Name = "lblEtqIEPS"
        Me.lblEtqIEPS.TabIndex = 22
        Me.lblEtqIEPS.Text = "IEPS:"
        '
        'lblIEPS
        '
        Me.lblIEPS.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblIEPS.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIEPS.Location = New System.Drawing.Point(425, 460)
        Me.lblIEPS.Name = "lblIEPS"
        Me.lblIEPS.Size = New System.Drawing.Size(110, 22)
        Me.lblIEPS.TabIndex = 23
        Me.lblIEPS.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblEtqTotal
        '
        Me.lblEtqTotal.AutoSize = True
        Me.lblEtqTotal.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEtqTotal.Location = New System.Drawing.Point(555, 463)
        Me.lblEtqTotal.Name = "lblEtqTotal"
        Me.lblEtqTotal.TabIndex = 24
        Me.lblEtqTotal.Text = "Total:"
        '
        'lblTotal
        '
        Me.lblTotal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTotal.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotal.Location = New System.Drawing.Point(605, 460)
        Me.lblTotal.Name = "lblTotal"
        Me.lblTotal.Size = New System.Drawing.Size(120, 22)
        Me.lblTotal.TabIndex = 25
        Me.lblTotal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnVistaPrevia
        '
        Me.btnVistaPrevia.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnVistaPrevia.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnVistaPrevia.Location = New System.Drawing.Point(16, 500)
        Me.btnVistaPrevia.Name = "btnVistaPrevia"
        Me.btnVistaPrevia.Size = New System.Drawing.Size(130, 32)
        Me.btnVistaPrevia.TabIndex = 26
        Me.btnVistaPrevia.Text = "&Vista previa"
        Me.btnVistaPrevia.UseVisualStyleBackColor = True
        '
        'btnContinuar
        '
        Me.btnContinuar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnContinuar.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnContinuar.Location = New System.Drawing.Point(160, 500)
        Me.btnContinuar.Name = "btnContinuar"
        Me.btnContinuar.Size = New System.Drawing.Size(130, 32)
        Me.btnContinuar.TabIndex = 27
        Me.btnContinuar.Text = "&Continuar"
        Me.btnContinuar.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.btnGenerar)
        Me.TabPage2.Controls.Add(Me.lblTotalTck)
        Me.TabPage2.Controls.Add(Me.lblEtqTotalTck)
        Me.TabPage2.Controls.Add(Me.lblIEPSTck)
        Me.TabPage2.Controls.Add(Me.lblEtqIEPSTck)
        Me.TabPage2.Controls.Add(Me.lblIVATck)
        Me.TabPage2.Controls.Add(Me.lblEtqIVATck)
        Me.TabPage2.Controls.Add(Me.lblSubTTck)
        Me.TabPage2.Controls.Add(Me.lblEtqSubTTck)
        Me.TabPage2.Controls.Add(Me.dtgDetalleTck)
        Me.TabPage2.Controls.Add(Me.lblEtqTicket)
        Me.TabPage2.Controls.Add(Me.lblTotalFac)
        Me.TabPage2.Controls.Add(Me.lblEtqTotalFac)
        Me.TabPage2.Controls.Add(Me.lblIEPSFac)
        Me.TabPage2.Controls.Add(Me.lblEtqIEPSFac)
        Me.TabPage2.Controls.Add(Me.lblIVAFac)
        Me.TabPage2.Controls.Add(Me.lblEtqIVAFac)
        Me.TabPage2.Controls.Add(Me.lblSubTFac)
        Me.TabPage2.Controls.Add(Me.lblEtqSubTFac)
        Me.TabPage2.Controls.Add(Me.dtgDetalleFac)
        Me.TabPage2.Controls.Add(Me.lblEtqFactura)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(884, 550)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "División por marca"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'lblEtqFactura
        '
        Me.lblEtqFactura.AutoSize = True
        Me.lblEtqFactura.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEtqFactura.Location = New System.Drawing.Point(16, 8)
        Me.lblEtqFactura.Name = "lblEtqFactura"
        Me.lblEtqFactura.TabIndex = 28
        Me.lblEtqFactura.Text = "Productos de la marca que se factura"
        '
        'dtgDetalleFac
        '
        Me.dtgDetalleFac.AllowUserToAddRows = False
        Me.dtgDetalleFac.AllowUserToDeleteRows = False
        Me.dtgDetalleFac.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dtgDetalleFac.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dtgDetalleFac.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.FacPartida, Me.FacProducto, Me.FacCantidad, Me.FacDescripcion, Me.FacPrecioNeto, Me.FacImporte, Me.FacIdMarca, Me.FacMarca, Me.FacAutoInc})
        Me.dtgDetalleFac.Location = New System.Drawing.Point(16, 30)
        Me.dtgDetalleFac.Name = "dtgDetalleFac"
        Me.dtgDetalleFac.ReadOnly = True
        Me.dtgDetalleFac.Size = New System.Drawing.Size(852, 185)
        Me.dtgDetalleFac.TabIndex = 29
        '
        'FacPartida
        '
        Me.FacPartida.HeaderText = "Reng."
        Me.FacPartida.Name = "FacPartida"
        Me.FacPartida.ReadOnly = True
        Me.FacPartida.Width = 50
        '
        'FacProducto
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.FacProducto.DefaultCellStyle = DataGridViewCellStyle1
        Me.FacProducto.HeaderText = "Producto"
        Me.FacProducto.Name = "FacProducto"
        Me.FacProducto.ReadOnly = True
        Me.FacProducto.Width = 110
        '
        'FacCantidad
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.FacCantidad.DefaultCellStyle = DataGridViewCellStyle2
        Me.FacCantidad.HeaderText = "Cantidad"
        Me.FacCantidad.Name = "FacCantidad"
        Me.FacCantidad.ReadOnly = True
        Me.FacCantidad.Width = 80
        '
        'FacDescripcion
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.FacDescripcion.DefaultCellStyle = DataGridViewCellStyle3
        Me.FacDescripcion.HeaderText = "Descripción"
        Me.FacDescripcion.Name = "FacDescripcion"
        Me.FacDescripcion.ReadOnly = True
        Me.FacDescripcion.Width = 300
        '
        'FacPrecioNeto
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.FacPrecioNeto.DefaultCellStyle = DataGridViewCellStyle4
        Me.FacPrecioNeto.HeaderText = "Precio"
        Me.FacPrecioNeto.Name = "FacPrecioNeto"
        Me.FacPrecioNeto.ReadOnly = True
        Me.FacPrecioNeto.Width = 100
        '
        'FacImporte
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.FacImporte.DefaultCellStyle = DataGridViewCellStyle5
        Me.FacImporte.HeaderText = "Importe"
        Me.FacImporte.Name = "FacImporte"
        Me.FacImporte.ReadOnly = True
        Me.FacImporte.Width = 110
        '
        'FacIdMarca
        '
        Me.FacIdMarca.HeaderText = "IdMarca"
        Me.FacIdMarca.Name = "FacIdMarca"
        Me.FacIdMarca.ReadOnly = True
        Me.FacIdMarca.Visible = False
        Me.FacIdMarca.Width = 60
        '
        'FacMarca
        '
        Me.FacMarca.HeaderText = "Marca"
        Me.FacMarca.Name = "FacMarca"
        Me.FacMarca.ReadOnly = True
        Me.FacMarca.Width = 120
        '
        'FacAutoInc
        '
        Me.FacAutoInc.HeaderText = "AutoInc"
        Me.FacAutoInc.Name = "FacAutoInc"
        Me.FacAutoInc.ReadOnly = True
        Me.FacAutoInc.Visible = False
        Me.FacAutoInc.Width = 60
        '
        'lblEtqSubTFac
        '
        Me.lblEtqSubTFac.AutoSize = True
        Me.lblEtqSubTFac.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEtqSubTFac.Location = New System.Drawing.Point(16, 225)
        Me.lblEtqSubTFac.Name = "lblEtqSubTFac"
        Me.lblEtqSubTFac.TabIndex = 30
        Me.lblEtqSubTFac.Text = "Subtotal:"
        '
        'lblSubTFac
        '
        Me.lblSubTFac.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSubTFac.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSubTFac.Location = New System.Drawing.Point(85, 222)
        Me.lblSubTFac.Name = "lblSubTFac"
        Me.lblSubTFac.Size = New System.Drawing.Size(110, 22)
        Me.lblSubTFac.TabIndex = 31
        Me.lblSubTFac.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblEtqIVAFac
        '
        Me.lblEtqIVAFac.AutoSize = True
        Me.lblEtqIVAFac.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEtqIVAFac.Location = New System.Drawing.Point(215, 225)
        Me.lblEtqIVAFac.Name = "lblEtqIVAFac"
        Me.lblEtqIVAFac.TabIndex = 32
        Me.lblEtqIVAFac.Text = "IVA:"
        '
        'lblIVAFac
        '
        Me.lblIVAFac.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblIVAFac.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIVAFac.Location = New System.Drawing.Point(250, 222)
        Me.lblIVAFac.Name = "lblIVAFac"
        Me.lblIVAFac.Size = New System.Drawing.Size(110, 22)
        Me.lblIVAFac.TabIndex = 33
        Me.lblIVAFac.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblEtqIEPSFac
        '
        Me.lblEtqIEPSFac.AutoSize = True
        Me.lblEtqIEPSFac.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEtqIEPSFac.Location = New System.Drawing.Point(380, 225)
        Me.lblEtqIEPSFac.Name = "lblEtqIEPSFac"
        Me.lblEtqIEPSFac.TabIndex = 34
        Me.lblEtqIEPSFac.Text = "IEPS:"
        '
        'lblIEPSFac
        '
        Me.lblIEPSFac.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblIEPSFac.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIEPSFac.Location = New System.Drawing.Point(425, 222)
        Me.lblIEPSFac.Name = "lblIEPSFac"
        Me.lblIEPSFac.Size = New System.Drawing.Size(110, 22)
        Me.lblIEPSFac.TabIndex = 35
        Me.lblIEPSFac.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblEtqTotalFac
        '
        Me.lblEtqTotalFac.AutoSize = True
        Me.lblEtqTotalFac.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEtqTotalFac.Location = New System.Drawing.Point(555, 225)
        Me.lblEtqTotalFac.Name = "lblEtqTotalFac"
        Me.lblEtqTotalFac.TabIndex = 36
        Me.lblEtqTotalFac.Text = "Total:"
        '
        'lblTotalFac
        '
        Me.lblTotalFac.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTotalFac.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotalFac.Location = New System.Drawing.Point(605, 222)
        Me.lblTotalFac.Name = "lblTotalFac"
        Me.lblTotalFac.Size = New System.Drawing.Size(120, 22)
        Me.lblTotalFac.TabIndex = 37
        Me.lblTotalFac.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblEtqTicket
        '
        Me.lblEtqTicket.AutoSize = True
        Me.lblEtqTicket.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEtqTicket.Location = New System.Drawing.Point(16, 258)
        Me.lblEtqTicket.Name = "lblEtqTicket"
        Me.lblEtqTicket.TabIndex = 38
        Me.lblEtqTicket.Text = "Productos de la marca con ticket"
        '
        'dtgDetalleTck
        '
        Me.dtgDetalleTck.AllowUserToAddRows = False
        Me.dtgDetalleTck.AllowUserToDeleteRows = False
        Me.dtgDetalleTck.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dtgDetalleTck.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dtgDetalleTck.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.TckPartida, Me.TckProducto, Me.TckCantidad, Me.TckDescripcion, Me.TckPrecioNeto, Me.TckImporte, Me.TckIdMarca, Me.TckMarca, Me.TckAutoInc})
        Me.dtgDetalleTck.Location = New System.Drawing.Point(16, 280)
        Me.dtgDetalleTck.Name = "dtgDetalleTck"
        Me.dtgDetalleTck.ReadOnly = True
        Me.dtgDetalleTck.Size = New System.Drawing.Size(852, 185)
        Me.dtgDetalleTck.TabIndex = 39
        '
        'TckPartida
        '
        Me.TckPartida.HeaderText = "Reng."
        Me.TckPartida.Name = "TckPartida"
        Me.TckPartida.ReadOnly = True
        Me.TckPartida.Width = 50
        '
        'TckProducto
        '
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.TckProducto.DefaultCellStyle = DataGridViewCellStyle6
        Me.TckProducto.HeaderText = "Producto"
        Me.TckProducto.Name = "TckProducto"
        Me.TckProducto.ReadOnly = True
        Me.TckProducto.Width = 110
        '
        'TckCantidad
        '
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.TckCantidad.DefaultCellStyle = DataGridViewCellStyle7
        Me.TckCantidad.HeaderText = "Cantidad"
        Me.TckCantidad.Name = "TckCantidad"
        Me.TckCantidad.ReadOnly = True
        Me.TckCantidad.Width = 80
        '
        'TckDescripcion
        '
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.TckDescripcion.DefaultCellStyle = DataGridViewCellStyle8
        Me.TckDescripcion.HeaderText = "Descripción"
        Me.TckDescripcion.Name = "TckDescripcion"
        Me.TckDescripcion.ReadOnly = True
        Me.TckDescripcion.Width = 300
        '
        'TckPrecioNeto
        '
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.TckPrecioNeto.DefaultCellStyle = DataGridViewCellStyle9
        Me.TckPrecioNeto.HeaderText = "Precio"
        Me.TckPrecioNeto.Name = "TckPrecioNeto"
        Me.TckPrecioNeto.ReadOnly = True
        Me.TckPrecioNeto.Width = 100
        '
        'TckImporte
        '
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.TckImporte.DefaultCellStyle = DataGridViewCellStyle10
        Me.TckImporte.HeaderText = "Importe"
        Me.TckImporte.Name = "TckImporte"
        Me.TckImporte.ReadOnly = True
        Me.TckImporte.Width = 110
        '
        'TckIdMarca
        '
        Me.TckIdMarca.HeaderText = "IdMarca"
        Me.TckIdMarca.Name = "TckIdMarca"
        Me.TckIdMarca.ReadOnly = True
        Me.TckIdMarca.Visible = False
        Me.TckIdMarca.Width = 60
        '
        'TckMarca
        '
        Me.TckMarca.HeaderText = "Marca"
        Me.TckMarca.Name = "TckMarca"
        Me.TckMarca.ReadOnly = True
        Me.TckMarca.Width = 120
        '
        'TckAutoInc
        '
        Me.TckAutoInc.HeaderText = "AutoInc"
        Me.TckAutoInc.Name = "TckAutoInc"
        Me.TckAutoInc.ReadOnly = True
        Me.TckAutoInc.Visible = False
        Me.TckAutoInc.Width = 60
        '
        'lblEtqSubTTck
        '
        Me.lblEtqSubTTck.AutoSize = True
        Me.lblEtqSubTTck.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEtqSubTTck.Location = New System.Drawing.Point(16, 475)
        Me.lblEtqSubTTck.Name = "lblEtqSubTTck"
        Me.lblEtqSubTTck.TabIndex = 40
        Me.lblEtqSubTTck.Text = "Subtotal:"
        '
        'lblSubTTck
        '
        Me.lblSubTTck.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSubTTck.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSubTTck.Location = New System.Drawing.Point(85, 472)
        Me.lblSubTTck.Name = "lblSubTTck"
        Me.lblSubTTck.Size = New System.Drawing.Size(110, 22)
        Me.lblSubTTck.TabIndex = 41
        Me.lblSubTTck.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblEtqIVATck
        '
        Me.lblEtqIVATck.AutoSize = True
        Me.lblEtqIVATck.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEtqIVATck.Location = New System.Drawing.Point(215, 475)
        Me.lblEtqIVATck.Name = "lblEtqIVATck"
        Me.lblEtqIVATck.TabIndex = 42
        Me.lblEtqIVATck.Text = "IVA:"
        '
        'lblIVATck
        '
        Me.lblIVATck.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblIVATck.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIVATck.Location = New System.Drawing.Point(250, 472)
        Me.lblIVATck.Name = "lblIVATck"
        Me.lblIVATck.Size = New System.Drawing.Size(110, 22)
        Me.lblIVATck.TabIndex = 43
        Me.lblIVATck.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblEtqIEPSTck
        '
        Me.lblEtqIEPSTck.AutoSize = True
        Me.lblEtqIEPSTck.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEtqIEPSTck.Location = New System.Drawing.Point(380, 475)
        Me.lblEtqIEPSTck.Name = "lblEtqIEPSTck"
        Me.lblEtqIEPSTck.TabIndex = 44
        Me.lblEtqIEPSTck.Text = "IEPS:"
        '
        'lblIEPSTck
        '
        Me.lblIEPSTck.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblIEPSTck.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIEPSTck.Location = New System.Drawing.Point(425, 472)
        Me.lblIEPSTck.Name = "lblIEPSTck"
        Me.lblIEPSTck.Size = New System.Drawing.Size(110, 22)
        Me.lblIEPSTck.TabIndex = 45
        Me.lblIEPSTck.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblEtqTotalTck
        '
        Me.lblEtqTotalTck.AutoSize = True
        Me.lblEtqTotalTck.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEtqTotalTck.Location = New System.Drawing.Point(555, 475)
        Me.lblEtqTotalTck.Name = "lblEtqTotalTck"
        Me.lblEtqTotalTck.TabIndex = 46
        Me.lblEtqTotalTck.Text = "Total:"
        '
        'lblTotalTck
        '
        Me.lblTotalTck.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTotalTck.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotalTck.Location = New System.Drawing.Point(605, 472)
        Me.lblTotalTck.Name = "lblTotalTck"
        Me.lblTotalTck.Size = New System.Drawing.Size(120, 22)
        Me.lblTotalTck.TabIndex = 47
        Me.lblTotalTck.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnGenerar
        '
        Me.btnGenerar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnGenerar.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGenerar.Location = New System.Drawing.Point(16, 510)
        Me.btnGenerar.Name = "btnGenerar"
        Me.btnGenerar.Size = New System.Drawing.Size(190, 32)
        Me.btnGenerar.TabIndex = 48
        Me.btnGenerar.Text = "&Generar remisiones"
        Me.btnGenerar.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.txtConTicket)
        Me.TabPage3.Controls.Add(Me.lblEtqConTicket)
        Me.TabPage3.Controls.Add(Me.txtConFactura)
        Me.TabPage3.Controls.Add(Me.lblEtqConFactura)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(884, 550)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Marcas"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'lblEtqConFactura
        '
        Me.lblEtqConFactura.AutoSize = True
        Me.lblEtqConFactura.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEtqConFactura.Location = New System.Drawing.Point(16, 23)
        Me.lblEtqConFactura.Name = "lblEtqConFactura"
        Me.lblEtqConFactura.TabIndex = 49
        Me.lblEtqConFactura.Text = "Marca que se factura:"
        '
        'txtConFactura
        '
        Me.txtConFactura.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtConFactura.Location = New System.Drawing.Point(180, 20)
        Me.txtConFactura.Name = "txtConFactura"
        Me.txtConFactura.ReadOnly = True
        Me.txtConFactura.Size = New System.Drawing.Size(320, 22)
        Me.txtConFactura.TabIndex = 50
        '
        'lblEtqConTicket
        '
        Me.lblEtqConTicket.AutoSize = True
        Me.lblEtqConTicket.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEtqConTicket.Location = New System.Drawing.Point(16, 57)
        Me.lblEtqConTicket.Name = "lblEtqConTicket"
        Me.lblEtqConTicket.TabIndex = 51
        Me.lblEtqConTicket.Text = "Marca con ticket:"
        '
        'txtConTicket
        '
        Me.txtConTicket.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtConTicket.Location = New System.Drawing.Point(180, 54)
        Me.txtConTicket.Name = "txtConTicket"
        Me.txtConTicket.ReadOnly = True
        Me.txtConTicket.Size = New System.Drawing.Size(320, 22)
        Me.txtConTicket.TabIndex = 52
        '
        'frmInicial
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(916, 600)
        Me.Controls.Add(Me.TabControl1)
        Me.MinimumSize = New System.Drawing.Size(760, 560)
        Me.Name = "frmInicial"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Remisiones por marca"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        CType(Me.dtgDetalle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtgDetalleFac, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtgDetalleTck, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents lblEtqSerie As System.Windows.Forms.Label
    Friend WithEvents txtSerie As System.Windows.Forms.TextBox
    Friend WithEvents lblEtqRemision As System.Windows.Forms.Label
    Friend WithEvents txtRemision As System.Windows.Forms.TextBox
    Friend WithEvents btnBuscar As System.Windows.Forms.Button
    Friend WithEvents lblEtqIdRemis As System.Windows.Forms.Label
    Friend WithEvents lblIdRemis As System.Windows.Forms.Label
    Friend WithEvents lblEtqCliente As System.Windows.Forms.Label
    Friend WithEvents lblCliente As System.Windows.Forms.Label
    Friend WithEvents lblNombre As System.Windows.Forms.Label
    Friend WithEvents lblEtqRFC As System.Windows.Forms.Label
    Friend WithEvents lblRFC As System.Windows.Forms.Label
    Friend WithEvents lblEtqFecha As System.Windows.Forms.Label
    Friend WithEvents lblFecha As System.Windows.Forms.Label
    Friend WithEvents lblEtqVence As System.Windows.Forms.Label
    Friend WithEvents lblVence As System.Windows.Forms.Label
    Friend WithEvents dtgDetalle As System.Windows.Forms.DataGridView
    Friend WithEvents lblEtqSubtotal As System.Windows.Forms.Label
    Friend WithEvents lblSubtotal As System.Windows.Forms.Label
    Friend WithEvents lblEtqIVA As System.Windows.Forms.Label
    Friend WithEvents lblIVA As System.Windows.Forms.Label
    Friend WithEvents lblEtqIEPS As System.Windows.Forms.Label
    Friend WithEvents lblIEPS As System.Windows.Forms.Label
    Friend WithEvents lblEtqTotal As System.Windows.Forms.Label
    Friend WithEvents lblTotal As System.Windows.Forms.Label
    Friend WithEvents btnVistaPrevia As System.Windows.Forms.Button
    Friend WithEvents btnContinuar As System.Windows.Forms.Button
    Friend WithEvents lblEtqFactura As System.Windows.Forms.Label
    Friend WithEvents dtgDetalleFac As System.Windows.Forms.DataGridView
    Friend WithEvents FacPartida As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FacProducto As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FacCantidad As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FacDescripcion As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FacPrecioNeto As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FacImporte As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FacIdMarca As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FacMarca As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FacAutoInc As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents lblEtqSubTFac As System.Windows.Forms.Label
    Friend WithEvents lblSubTFac As System.Windows.Forms.Label
    Friend WithEvents lblEtqIVAFac As System.Windows.Forms.Label
    Friend WithEvents lblIVAFac As System.Windows.Forms.Label
    Friend WithEvents lblEtqIEPSFac As System.Windows.Forms.Label
    Friend WithEvents lblIEPSFac As System.Windows.Forms.Label
    Friend WithEvents lblEtqTotalFac As System.Windows.Forms.Label
    Friend WithEvents lblTotalFac As System.Windows.Forms.Label
    Friend WithEvents lblEtqTicket As System.Windows.Forms.Label
    Friend WithEvents dtgDetalleTck As System.Windows.Forms.DataGridView
    Friend WithEvents TckPartida As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TckProducto As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TckCantidad As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TckDescripcion As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TckPrecioNeto As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TckImporte As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TckIdMarca As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TckMarca As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TckAutoInc As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents lblEtqSubTTck As System.Windows.Forms.Label
    Friend WithEvents lblSubTTck As System.Windows.Forms.Label
    Friend WithEvents lblEtqIVATck As System.Windows.Forms.Label
    Friend WithEvents lblIVATck As System.Windows.Forms.Label
    Friend WithEvents lblEtqIEPSTck As System.Windows.Forms.Label
    Friend WithEvents lblIEPSTck As System.Windows.Forms.Label
    Friend WithEvents lblEtqTotalTck As System.Windows.Forms.Label
    Friend WithEvents lblTotalTck As System.Windows.Forms.Label
    Friend WithEvents btnGenerar As System.Windows.Forms.Button
    Friend WithEvents lblEtqConFactura As System.Windows.Forms.Label
    Friend WithEvents txtConFactura As System.Windows.Forms.TextBox
    Friend WithEvents lblEtqConTicket As System.Windows.Forms.Label
    Friend WithEvents txtConTicket As System.Windows.Forms.TextBox
End Class
