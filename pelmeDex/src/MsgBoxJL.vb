' Builds and shows a borderless modal message dialog assembled at run time from a Form, labels, an
' icon box, buttons and a one-second timer. New creates the empty form and its fixed controls. The
' caller then sets the write-only properties, adds buttons with AgregarBoton in left-to-right
' order, and calls Mostrar last, because Mostrar reads that state to place the buttons, choose the
' icon, start the countdown and size the form. Mostrar blocks in ShowDialog and returns the
' clicked button's text, and NumeroBoton gives that button's 1-based position. The form can only
' close after a button click, which EventoClick signals through blPorBoton.
Imports System.Drawing


Public Class MsgBoxJL
    'Constantes y declaraciones...
    Private deForm As New deFormularios()
    ''' <summary>
    ''' Buttons in the order AgregarBoton added them; index i holds the button whose Tag is i + 1.
    ''' </summary>
    Private alstBotones As New ArrayList()
    ''' <summary>
    ''' Text of the button that closed the dialog; Mostrar returns it.
    ''' </summary>
    Private mvRetorno As String
    ''' <summary>
    ''' Gate read by WinMsg_Closing: True until Mostrar opens the dialog, then False until
    ''' EventoClick sets it again.
    ''' </summary>
    Private blPorBoton As Boolean
    ''' <summary>
    ''' Remaining countdown seconds, where 0 means no countdown; EventoTick takes it down to -1,
    ''' which Int16 can hold.
    ''' </summary>
    Private mvSegundos As Int16 = 0
    ''' <summary>
    ''' This and the next two are 1-based positions in alstBotones: the Enter and countdown button,
    ''' the Esc button and the button focused on showing.
    ''' </summary>
    Private mvBotonDefault As Byte
    Private mvBotonCancel As Byte
    Private mvBotonConFoco As Byte

    ' Panel principal...
    Private WithEvents WinMsg As Form
    Private WithEvents LblHeader As Label
    Private WithEvents LblMensaje As Label
    Private WithEvents chkNoVolverAmostrar As CheckBox
    Private WithEvents ElTimer As Timer
    Private lblSegundos As Label
    Dim blConGradiente As Boolean = True

    Private PicIcon As PictureBox
    Private WinIcon As MessageBoxIcon = MessageBoxIcon.None

    ''' <summary>
    ''' Tag number of the clicked button; Mostrar resets it to 0, so 0 means no button has closed
    ''' the dialog.
    ''' </summary>
    Private mvBotonClickeado As Byte
    Private mvDegradadoInicial As Color = Color.FromArgb(166, 197, 227)
    Private mvDegradadoFinal As Color = Color.FromArgb(245, 251, 251)
    ''' <summary>
    ''' Set by the caller to show the checkbox; after the dialog closes, Mostrar overwrites it with
    ''' the checkbox state.
    ''' </summary>
    Private mvNoVolverAmostrar As Boolean = False

    ''' <summary>
    ''' Sizes WinMsg to fit the message and the button row after Mostrar has placed the buttons; the
    ''' buttons are anchored Bottom-Right, so they follow the new corner.
    ''' </summary>
    Private Sub AjustaTamaño()
        Dim dato As Byte
        Dim altoSuperior As Int16
        Dim altoInferior As Int16
        Dim anchoCalculo As Int16
        Dim anchoFrm As Int16
        Dim CalSize As System.Drawing.Size

        ' Button height plus the 15 px bottom margin Mostrar left; all buttons share one Top, so
        ' index 0 is enough.
        altoSuperior = WinMsg.Height - alstBotones.Item(0).top
        ' Minimum width is 30 px plus every button width plus 12 px between neighbours, e.g.
        ' widths 80 and 100 give 30 + 80 + 12 + 100 = 222.
        anchoFrm = 30

        ' Cálculo ANCHO - Datos extra
        For dato = 0 To alstBotones.Count - 1
            With CType(alstBotones.Item(dato), Button)
                anchoFrm = anchoFrm + .Width

                If dato < alstBotones.Count - 1 Then
                    anchoFrm = anchoFrm + 12
                End If
            End With
        Next

        ' Room for the countdown label, e.g. 222 becomes 276.
        If mvSegundos > 0 Then anchoFrm = anchoFrm + 54

        ' Cálculo ANCHO - Datos del lblMensaje
        CalSize = TamañoCadena(LblMensaje.Text, LblMensaje.Font)
        ' LblMensaje.Left already includes Mostrar's 35 px icon shift, so the icon width is
        ' counted here.
        anchoCalculo = CalSize.Width + LblMensaje.Left + 15
        altoInferior = CalSize.Height + LblMensaje.Top

        ' Cálculo ANCHO Final
        WinMsg.Height = altoInferior + altoSuperior + 20
        WinMsg.Width = IIf(anchoCalculo >= anchoFrm, anchoCalculo, anchoFrm)

        ' The checkbox depends on the final height, so it is pinned 5 px above the new bottom edge
        ' only after resizing.
        If Me.mvNoVolverAmostrar Then
            Me.chkNoVolverAmostrar.Top = Me.WinMsg.Height - Me.chkNoVolverAmostrar.Height - 5
            Me.chkNoVolverAmostrar.Left = 60
        End If

    End Sub

    ''' <summary>
    ''' TamañoCadena measures with the control's font, so this must run before any measuring.
    ''' </summary>
    Private Sub AsignaFuente(ByVal Objeto As Control, Optional ByVal Tamaño As Single = 10.0F)
        Const fuente As String = "Microsoft Sans Serif"
        Objeto.Font = New Font(fuente, Tamaño, FontStyle.Regular, GraphicsUnit.Point)
    End Sub

    Private Sub CrearCheckBox()

        chkNoVolverAmostrar = New CheckBox

        ' Setting Parent adds the checkbox to WinMsg; its back color is the gradient's starting
        ' color, and AjustaTamaño positions it.
        With chkNoVolverAmostrar
            .Parent = WinMsg
            AsignaFuente(chkNoVolverAmostrar)
            .AutoSize = True
            .BackColor = Me.mvDegradadoInicial
            .CheckAlign = ContentAlignment.MiddleLeft
            .ForeColor = Color.Black
            .TextAlign = ContentAlignment.MiddleLeft
            .Text = "No volver a preguntar"
            .Checked = False
            .SendToBack()
            .Visible = True
        End With

    End Sub


    Private Sub CrearIconoMensaje()
        PicIcon = New PictureBox

        ' Sits just under the 24 px header; New adds it to the form, and Mostrar loads the image
        ' and moves the message right of it.
        With PicIcon
            .Size = New System.Drawing.Size(35, 35)                   ' Tamaño inicial
            .Location = New System.Drawing.Point(8, 40)     ' Posición central
            .BackColor = Color.Transparent                            ' Color Transparente
            .BorderStyle = BorderStyle.None                           ' Sin bordes
            .SendToBack()                                             ' Mandar atras
            .Visible = True
        End With
    End Sub

    Private Sub CrearMensaje()

        LblMensaje = New Label

        With LblMensaje
            .Text = Nothing                                         ' Borra el texto
            .AutoSize = True                                        ' Autoajusta el Ancho
            .ForeColor = Color.Black                                ' Color de Fuente
            .BackColor = Color.Transparent
            .TextAlign = ContentAlignment.MiddleCenter              ' Text Center
            ' Depends on LblHeader, so CrearTitulo must run first; a header at Top 0 with Height
            ' 24 gives Top 44.
            .Top = LblHeader.Top + LblHeader.Height + 20            ' Valor superior
            .Left = 12
            .SendToBack()
            .BorderStyle = BorderStyle.None
            AsignaFuente(LblMensaje, 12.0F)
            .Visible = True
        End With

        WinMsg.Controls.Add(LblMensaje)

    End Sub

    Private Sub CrearSegundos()

        lblSegundos = New Label

        ' Hidden until the first tick; the bottom anchor and the Top that Mostrar copies from the
        ' buttons keep it level with the button row after resizing.
        With lblSegundos
            .Text = Nothing ' Borra el texto
            .AutoSize = False
            .BackColor = Color.Azure
            .TextAlign = ContentAlignment.MiddleCenter
            .Height = 24
            .Width = 30
            .Top = 0
            .Left = 12
            .SendToBack()
            .BorderStyle = BorderStyle.FixedSingle
            .Anchor = AnchorStyles.Left Or AnchorStyles.Bottom
            AsignaFuente(lblSegundos)
            .Visible = False
        End With

        WinMsg.Controls.Add(lblSegundos)

        ' Created disabled; Mostrar enables it and wires EventoTick only when Segundos is above
        ' zero.
        ElTimer = New System.Windows.Forms.Timer
        ElTimer.Enabled = False
        ElTimer.Interval = 1000 ' Un segundo

    End Sub

    Private Sub CrearTitulo()
        LblHeader = New Label
        ' Docked along the top; its height sets where CrearMensaje places the message.
        With LblHeader
            .Text = Nothing
            .AutoSize = False
            .Dock = DockStyle.Top
            .ForeColor = Color.Black
            .BackColor = Color.Azure
            .TextAlign = ContentAlignment.MiddleLeft
            .Height = 24
            .SendToBack()
            .BorderStyle = BorderStyle.FixedSingle
            Call AsignaFuente(LblHeader)
            .Visible = True
        End With

        WinMsg.Controls.Add(LblHeader)
    End Sub


    ''' <summary>
    ''' Click handler of every button and the target of the countdown; closing here ends ShowDialog
    ''' in Mostrar.
    ''' </summary>
    Private Sub EventoClick(ByVal Sender As Object, ByVal e As System.EventArgs)
        blPorBoton = True
        mvRetorno = CType(Sender, Button).Text
        ' Val turns the Tag that AgregarBoton stored into the button's number.
        mvBotonClickeado = Val(Sender.Tag)
        WinMsg.Close()
    End Sub

    ''' <summary>
    ''' The first tick comes one second after showing; with Segundos = 3 the label reads 3, 2, 1, 0,
    ''' and on that fourth tick the count reaches -1 and the default button is clicked.
    ''' </summary>
    Private Sub EventoTick(ByVal sender As Object, ByVal e As System.EventArgs)

        lblSegundos.Text = mvSegundos.ToString
        lblSegundos.Visible = True
        mvSegundos -= 1

        If mvSegundos < 0 Then
            ElTimer.Enabled = False
            ' Pulsar el botón Fijo!!!...
            If mvBotonDefault > 0 And mvBotonDefault <= alstBotones.Count Then
                EventoClick(alstBotones.Item(mvBotonDefault - 1), e)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Mouse moves over the message, background and header all go to deForm, which New bound to
    ''' WinMsg.
    ''' </summary>
    Private Sub MoverFormularioAviso(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LblMensaje.MouseMove
        deForm.MoverFormulario(e)
    End Sub

    Private Sub MoverFormularioFondo(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles WinMsg.MouseMove
        deForm.MoverFormulario(e)
    End Sub

    Private Sub MoverFormularioTitulo(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LblHeader.MouseMove
        deForm.MoverFormulario(e)
    End Sub

    ''' <summary>
    ''' Devuelve el tamaño de pantalla necesario para mostrar un texto en una fuente y tamaño determinado
    ''' </summary>
    ''' <param name="WinMsgText">Cadena a comprobar</param>
    ''' <param name="WinFnt">Fuente Necesaria</param>
    ''' <returns>Devuelve un objeto Tamaño con el ancho y alto necesarios</returns>
    Private Function TamañoCadena(ByVal WinMsgText As String, ByVal WinFnt As Font) As System.Drawing.Size
        ' Wraps at the screen working-area width, so long messages grow taller instead of wider;
        ' Convert.ToInt16 rounds the size to whole pixels.
        Dim grafico As System.Drawing.Graphics = WinMsg.CreateGraphics

        Dim SizeString As System.Drawing.SizeF = grafico.MeasureString(WinMsgText, WinFnt, System.Windows.Forms.SystemInformation.WorkingArea.Width)
        grafico.Dispose()
        Return New System.Drawing.Size(Convert.ToInt16(SizeString.Width), Convert.ToInt16(SizeString.Height))

    End Function

    ''' <summary>
    ''' Cancels any close EventoClick did not start, such as Alt+F4; Esc still closes because the
    ''' form performs the CancelButton's click, which runs EventoClick.
    ''' </summary>
    Private Sub WinMsg_Closing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        If Not blPorBoton Then e.Cancel = True
    End Sub

    ''' <summary>
    ''' Gradient drawing is delegated to Efectos.Degradado on every repaint unless ColorFondo turned
    ''' it off.
    ''' </summary>
    Private Sub WinMsg_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles WinMsg.Paint
        If Me.blConGradiente Then
            Dim fx As New Efectos
            fx.Degradado(WinMsg, e, Me.mvDegradadoInicial, Me.mvDegradadoFinal, Drawing2D.LinearGradientMode.BackwardDiagonal)
            fx = Nothing
        End If
    End Sub

    Public WriteOnly Property BotonCancel() As Byte
        Set(ByVal value As Byte)
            mvBotonCancel = value
        End Set
    End Property

    Public WriteOnly Property BotonConFoco() As Byte
        Set(ByVal value As Byte)
            mvBotonConFoco = value
        End Set
    End Property

    Public WriteOnly Property BotonDefault() As Byte
        Set(ByVal value As Byte)
            mvBotonDefault = value
        End Set
    End Property

    ''' <summary>
    ''' Beeps when assigned, not when shown; Hand also equals Error and Stop, and Exclamation equals
    ''' Warning, so those values beep too.
    ''' </summary>
    Public WriteOnly Property Icono() As System.Windows.Forms.MessageBoxIcon
        Set(ByVal value As System.Windows.Forms.MessageBoxIcon)
            WinIcon = value
            If value = MessageBoxIcon.Hand Or value = MessageBoxIcon.Exclamation Then Beep()
        End Set
    End Property

    ''' <summary>
    ''' Takes a Win32 COLORREF integer; a solid background turns the gradient off until a
    ''' FondoDegradado property turns it back on.
    ''' </summary>
    Public WriteOnly Property ColorFondo() As Integer
        Set(ByVal value As Integer)
            Me.blConGradiente = False
            Me.WinMsg.BackColor = ColorTranslator.FromWin32(value)
        End Set
    End Property

    ''' <summary>
    ''' Same Win32 integer format as ColorFondo, as are the two title colors below.
    ''' </summary>
    Public WriteOnly Property ColorMensaje() As Integer
        Set(ByVal value As Integer)
            Me.LblMensaje.ForeColor = ColorTranslator.FromWin32(value)
        End Set
    End Property

    Public WriteOnly Property ColorLetrasTitulo() As Integer
        Set(ByVal value As Integer)
            Me.LblHeader.ForeColor = ColorTranslator.FromWin32(value)
        End Set
    End Property

    Public WriteOnly Property ColorTitulo() As Integer
        Set(ByVal value As Integer)
            Me.LblHeader.BackColor = ColorTranslator.FromWin32(value)
        End Set
    End Property

    Public WriteOnly Property FondoDegradadoFinal() As System.Drawing.Color
        Set(ByVal value As System.Drawing.Color)
            Me.blConGradiente = True
            Me.mvDegradadoFinal = value
        End Set
    End Property

    Public WriteOnly Property FondoDegradadoInicial() As System.Drawing.Color
        Set(ByVal value As System.Drawing.Color)
            Me.blConGradiente = True
            Me.mvDegradadoInicial = value
        End Set
    End Property

    Public WriteOnly Property Mensaje() As String
        Set(ByVal value As String)
            LblMensaje.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Read after Mostrar to learn whether the checkbox was ticked.
    ''' </summary>
    Public Property NoVolverAmostrar() As Boolean
        Get
            Return mvNoVolverAmostrar
        End Get
        Set(ByVal value As Boolean)
            mvNoVolverAmostrar = value
        End Set
    End Property

    Public ReadOnly Property NumeroBoton() As Byte
        Get
            Return mvBotonClickeado
        End Get
    End Property

    ''' <summary>
    ''' Percent from 0 to 100, with higher values clamped, e.g. 75 gives Opacity 0.75.
    ''' </summary>
    Public WriteOnly Property Opacidad() As Byte
        Set(ByVal value As Byte)
            If value > 100 Then
                value = 100
            End If
            WinMsg.Opacity = CSng(value / 100)
        End Set
    End Property

    ''' <summary>
    ''' Seconds until the default button is clicked automatically; 0 disables the countdown.
    ''' </summary>
    Public WriteOnly Property Segundos() As Byte
        Set(ByVal value As Byte)
            mvSegundos = value
        End Set
    End Property

    Public WriteOnly Property Titulo() As String
        Set(ByVal value As String)
            LblHeader.Text = value
        End Set
    End Property

    Public Sub New()

        ' Configuración de valores por defecto
        blConGradiente = True
        ' Closing is allowed until Mostrar clears this just before ShowDialog.
        blPorBoton = True
        mvRetorno = Nothing
        mvSegundos = 0   ' No se cuenta con segundos de entrada
        mvBotonClickeado = 0
        mvBotonConFoco = 1

        ' Creamos el formulario Vacío
        WinMsg = New Form
        With WinMsg
            .Text = Nothing
            .ShowInTaskbar = False
            .ShowIcon = False
            .Opacity = 1.0
            .FormBorderStyle = Windows.Forms.FormBorderStyle.None
            .StartPosition = FormStartPosition.CenterScreen
            ' Wired by hand because WinMsg_Closing has no Handles clause.
            AddHandler WinMsg.FormClosing, AddressOf WinMsg_Closing
        End With

        deForm.Formulario = WinMsg

        ' Y los valores por defecto...

        ' Botones
        mvBotonDefault = 1
        mvBotonCancel = 1

        ' Icono
        WinIcon = MessageBoxIcon.None

        ' Creamos los Objetos Fijos (Icono, Titulo y Mensaje)
        CrearTitulo()
        ' CrearMensaje positions itself from LblHeader, so it follows CrearTitulo.
        CrearMensaje()
        CrearIconoMensaje()
        CrearSegundos()

        ' CrearIconoMensaje does not add PicIcon to the form itself.
        WinMsg.Controls.Add(PicIcon)

    End Sub

    ''' <summary>
    ''' Appends a hidden button sized to its text, e.g. text measuring 50x16 gives a 74x30 button;
    ''' Mostrar later positions and shows it.
    ''' </summary>
    Public Sub AgregarBoton(ByVal Cadena As String)
        Dim LocalObj As New Button
        Dim localSize As System.Drawing.Size

        Dim LocalNumero As Byte
        ' 1-based position that becomes the Tag and that NumeroBoton and the Boton properties
        ' refer to.
        LocalNumero = alstBotones.Count + 1

        With LocalObj
            .Text = Cadena
            .UseVisualStyleBackColor = True
            AsignaFuente(LocalObj)

            localSize = TamañoCadena(Cadena, LocalObj.Font)
            .Width = localSize.Width + 24
            .Height = localSize.Height + 14

            .TextAlign = ContentAlignment.MiddleCenter
            .Tag = LocalNumero
            ' The anchor lets AjustaTamaño's resize carry the button to the new bottom-right
            ' corner.
            .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        End With

        alstBotones.Add(LocalObj)
        WinMsg.Controls.Add(LocalObj)
        LocalObj.Visible = False

    End Sub

    Public Function Mostrar() As String
        Dim dato As Short
        Dim AltoMaximo As Short
        Dim CuentaAlstBot As Byte = alstBotones.Count
        Dim oBoton As Button
        Dim PosLeftBoton As Short
        Dim blNoVolverAmostrar As Boolean = False

        ' Resets the clicked number, so a reused instance does not report an earlier click.
        mvBotonClickeado = 0

        ' Si no me han indicado nada en el array Botones, pondremos por defecto uno (Aceptar)
        If CuentaAlstBot = 0 Then
            AgregarBoton("Aceptar")
            If WinIcon = MessageBoxIcon.None Then WinIcon = MessageBoxIcon.Asterisk
            CuentaAlstBot = CuentaAlstBot + 1
        End If

        ' Calculamos la altura y desplazamiento para el dialogo.
        For dato = 0 To CuentaAlstBot - 1
            oBoton = alstBotones.Item(dato)
            If oBoton.Height > AltoMaximo Then AltoMaximo = oBoton.Height
        Next

        ' Ajustamos los botones al tamaño
        PosLeftBoton = 0
        ' Runs from last to first, so the last added button sits rightmost, 15 px inside the
        ' not-yet-resized form; each earlier Left is the previous Left minus the previous button's
        ' width and 12.
        For dato = CuentaAlstBot - 1 To 0 Step -1
            oBoton = alstBotones.Item(dato)

            If PosLeftBoton = 0 Then
                PosLeftBoton = WinMsg.Width - oBoton.Width - 15
            End If

            ' Enter clicks the default button and Esc clicks the cancel button.
            If dato + 1 = mvBotonDefault Then WinMsg.AcceptButton = oBoton
            If dato + 1 = mvBotonCancel Then WinMsg.CancelButton = oBoton

            oBoton.Height = AltoMaximo
            oBoton.Left = PosLeftBoton
            ' Sets the 15 px bottom margin that AjustaTamaño measures from.
            oBoton.Top = WinMsg.Height - oBoton.Height - 15

            lblSegundos.Top = oBoton.Top

            oBoton.Visible = True
            ' Removed first, so a second Mostrar of the same instance does not add it twice.
            RemoveHandler oBoton.Click, AddressOf EventoClick
            AddHandler oBoton.Click, AddressOf EventoClick
            WinMsg.Controls.Add(oBoton)
            PosLeftBoton = PosLeftBoton - (oBoton.Width + 12)
        Next


        ' BotonConFoco must lie between 1 and the button count, or ArrayList throws
        ' ArgumentOutOfRangeException.
        ' The form is still hidden, so the button is made the active control it focuses on showing.
        oBoton = alstBotones.Item(mvBotonConFoco - 1)
        WinMsg.ActiveControl = oBoton

        ' Error, Hand and Stop share one enum value, as do Exclamation and Warning and Asterisk
        ' and Information, so the first matching Case handles each group.
        Select Case WinIcon
            Case MessageBoxIcon.Asterisk
                PicIcon.Image = SystemIcons.Asterisk.ToBitmap
            Case MessageBoxIcon.Error
                PicIcon.Image = SystemIcons.Error.ToBitmap
            Case MessageBoxIcon.Exclamation
                PicIcon.Image = SystemIcons.Exclamation.ToBitmap
            Case MessageBoxIcon.Stop
                PicIcon.Image = SystemIcons.Hand.ToBitmap
            Case MessageBoxIcon.Information
                PicIcon.Image = SystemIcons.Information.ToBitmap
            Case MessageBoxIcon.None
                PicIcon.Image = Nothing
            Case MessageBoxIcon.Question
                PicIcon.Image = SystemIcons.Question.ToBitmap
            Case MessageBoxIcon.Hand
                PicIcon.Image = SystemIcons.Error.ToBitmap
            Case MessageBoxIcon.Warning
                PicIcon.Image = SystemIcons.Warning.ToBitmap
        End Select

        ' Moves the message right by the icon's 35 px width before AjustaTamaño measures it.
        If WinIcon <> MessageBoxIcon.None Then
            ' Reajusto
            LblMensaje.Left = LblMensaje.Left + 35
        End If

        If mvSegundos > 0 Then
            lblSegundos.BackColor = LblHeader.BackColor
            ElTimer.Enabled = True
            RemoveHandler ElTimer.Tick, AddressOf EventoTick
            AddHandler ElTimer.Tick, AddressOf EventoTick
        End If

        ' Records whether this call created the checkbox, so its state is read back only then.
        If mvNoVolverAmostrar Then
            blNoVolverAmostrar = True
            CrearCheckBox()
        End If

        ' Must come after the buttons, the icon shift and the checkbox are in place, since it
        ' measures from them.
        AjustaTamaño()

        ' From here on, only a button click can close the dialog.
        blPorBoton = False
        WinMsg.ShowDialog()

        If blNoVolverAmostrar Then mvNoVolverAmostrar = chkNoVolverAmostrar.Checked

        ' Stops a countdown that was still running when a button closed the dialog.
        ElTimer.Enabled = False
        Return mvRetorno

    End Function


End Class
