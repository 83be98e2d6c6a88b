' Gives a form a borderless look with a custom title bar, lets it be dragged and resized, and
' remembers its position. The form comes in through Formulario and must be set before
' BordeFormulario, MoverFormulario or the resize methods run, since they all work on mvFormulario.
' BordeFormulario adds close and minimize buttons, a title label and a framing label, and the
' title label's MouseMove drives MoverFormulario. Resizing takes two calls: RedimensionaInicio
' picks an edge from the mouse position, then Redimensionar starts the system resize for that
' edge. GrabarCoordenadas and LeerCoordenadas keep position, size and state in an INI file, one
' section per form name.
Option Explicit On


Public Class deFormularios
    Private WithEvents BotonCerrar As New Button
    Private WithEvents BotonMinimizar As New Button
    Private WithEvents lblTitulo As New Label
    ''' <summary>
    ''' The title bar colour is held as a Win32 colour integer; BordeFormulario converts it back
    ''' with FromWin32.
    ''' </summary>
    Dim mvFondoTitulo As Integer = System.Drawing.ColorTranslator.ToWin32(System.Drawing.Color.DarkGray)
    Dim mvFormulario As Form
    ''' <summary>
    ''' Extra height kept free below the form when MoverFormulario holds it inside the working area.
    ''' </summary>
    Dim mvAltoMenu As Int16 = 0
    Dim mvBotones As Boolean = True

    Const WM_SYSCOMMAND As Integer = &H112
    Const MOUSE_MOVE As Integer = &HF012
    Private Declare Sub ReleaseCapture Lib "user32.DLL" ()
    Private Declare Sub SendMessage Lib "user32.DLL" (ByVal hWnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer)

    ''' <summary>
    ''' Width in pixels of the band along each edge where RedimensionaInicio detects a resize.
    ''' </summary>
    Const AnchoDelBorde As Integer = 8
    Enum ResizeDirection
        None
        Left
        TopLeft
        Top
        TopRight
        Right
        BottomRight
        Bottom
        BottomLeft
    End Enum
    Private _resizeDir As ResizeDirection = deFormularios.ResizeDirection.None

    ''' <summary>
    ''' Sending WM_NCLBUTTONDOWN with one of these hit-test codes makes Windows treat the press as
    ''' if it were on that part of a normal border, so Windows performs the resize itself.
    ''' </summary>
    Private Const WM_NCLBUTTONDOWN As Int32 = &HA1
    Private Const HTBORDER As Int32 = 18
    Private Const HTBOTTOM As Int32 = 15
    Private Const HTBOTTOMLEFT As Int32 = 16
    Private Const HTBOTTOMRIGHT As Int32 = 17
    Private Const HTCAPTION As Int32 = 2
    Private Const HTLEFT As Int32 = 10
    Private Const HTRIGHT As Int32 = 11
    Private Const HTTOP As Int32 = 12
    Private Const HTTOPLEFT As Int32 = 13
    Private Const HTTOPRIGHT As Int32 = 14

    ''' <summary>
    ''' Fills the working area from the top-left corner. When buttons are given, the close button
    ''' goes 5 pixels from the right edge and the minimize button goes to its left, taking the close
    ''' button's size.
    ''' </summary>
    Public Sub BordeFormularioMDI(ByVal frmMDI As Form, Optional ByVal btnCerrar As Button = Nothing, Optional ByVal btnMinimizar As Button = Nothing)
        With frmMDI
            .ControlBox = False
            .FormBorderStyle = FormBorderStyle.None
            .Width = SystemInformation.WorkingArea.Width
            .Height = SystemInformation.WorkingArea.Height
            .Top = 0
            .Left = 0

            If Not IsNothing(btnCerrar) Then
                With btnCerrar
                    .Width = 29
                    .Left = frmMDI.Width - .Width - 5
                    .Top = 1
                    .Height = 23
                    .Visible = True
                End With
            End If

            If Not IsNothing(btnMinimizar) Then
                With btnMinimizar
                    .Left = btnCerrar.Left - .Width - 5
                    .Top = btnCerrar.Top
                    .Width = btnCerrar.Width
                    .Height = btnCerrar.Height
                    .Visible = True
                End With
            End If
        End With
    End Sub
    Private Property resizeDir() As ResizeDirection
        Get
            Return _resizeDir
        End Get
        Set(ByVal value As ResizeDirection)
            _resizeDir = value
            Select Case value
                Case ResizeDirection.Left, ResizeDirection.Right
                    mvFormulario.Cursor = Cursors.SizeWE
                Case ResizeDirection.Top, ResizeDirection.Bottom
                    mvFormulario.Cursor = Cursors.SizeNS
                Case ResizeDirection.BottomLeft, ResizeDirection.TopRight
                    mvFormulario.Cursor = Cursors.SizeNESW
                Case ResizeDirection.BottomRight, ResizeDirection.TopLeft
                    mvFormulario.Cursor = Cursors.SizeNWSE
                Case Else
                    mvFormulario.Cursor = Cursors.Default
            End Select
        End Set
    End Property
    Private Sub MinimizarClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BotonMinimizar.Click
        mvFormulario.WindowState = FormWindowState.Minimized
    End Sub
    ''' <summary>
    ''' Dragging the title label moves the form, which has no system caption to grab.
    ''' </summary>
    Private Sub MoverFormularioEtiq(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblTitulo.MouseMove
        MoverFormulario(e)
    End Sub

    Private Sub CerrarClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BotonCerrar.Click
        mvFormulario.Close()
    End Sub
    ''' <summary>
    ''' Example with a 400-pixel-wide form and buttons: separahor starts at 397, the close button
    ''' lands at 372 and the minimize button at 344. The title label then gets 340 pixels from x =
    ''' 1; without buttons it is 398 wide.
    ''' </summary>
    Public Sub BordeFormulario()
        Dim AnchoBoton As Byte
        Dim ArribaBoton As Byte
        Dim BordeDer As Byte
        Dim separahor As Short
        Dim vAncho As Short
        Dim vAlto As Short

        Dim lblMarco As Label = New Label()
        ArribaBoton = 2
        AnchoBoton = 25
        BordeDer = 3
        ' Width and height are read before the border is removed and written back afterwards, so
        ' the form keeps its outer size.
        With mvFormulario
            vAncho = .Width
            vAlto = .Height
            .KeyPreview = True
            .ControlBox = False
            .FormBorderStyle = FormBorderStyle.None
            .Width = vAncho
            .Height = vAlto
            separahor = .Width - BordeDer
        End With

        If mvBotones Then
            With BotonCerrar
                .BringToFront()
                .Name = "BotonCerrar"
                .Text = "X"
                .Top = ArribaBoton
                .Width = AnchoBoton
                .FlatStyle = Windows.Forms.FlatStyle.Standard
                .UseVisualStyleBackColor = True
                separahor = separahor - .Width
                .Left = separahor
                .Anchor = AnchorStyles.Right Or AnchorStyles.Top
                .TabStop = False
                Me.mvFormulario.Controls.Add(Me.BotonCerrar)
            End With
            separahor = separahor - BordeDer
            With BotonMinimizar
                .Name = "BotonMinimizar"
                .Text = "_"
                .Top = ArribaBoton
                .Width = AnchoBoton
                .FlatStyle = Windows.Forms.FlatStyle.Standard
                .UseVisualStyleBackColor = True
                separahor = separahor - .Width
                .Left = separahor
                .TabStop = False
                .Anchor = AnchorStyles.Right Or AnchorStyles.Top
                Me.mvFormulario.Controls.Add(Me.BotonMinimizar)
            End With
        End If

        With lblTitulo
            separahor = separahor - 4
            .Name = "lbTitulo"
            .Text = Space(1) & mvFormulario.Text
            .BackColor = System.Drawing.ColorTranslator.FromWin32(mvFondoTitulo)
            .Left = 1
            .Top = 1
            .TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            .Font = New System.Drawing.Font(New System.Drawing.FontFamily("Microsoft Tai Le"), 10, System.Drawing.FontStyle.Regular)
            .Width = IIf(mvBotones, separahor, mvFormulario.Width - 2)
            .Height = 25
            .BorderStyle = Windows.Forms.BorderStyle.FixedSingle
            .AutoSize = False
            ' Anchored on both sides, so the title stretches with the form and still leaves room
            ' for the buttons.
            .Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
            mvFormulario.Controls.Add(lblTitulo)
        End With

        ' A bordered label covering the area below the title draws the frame in place of the
        ' removed border. It is added last, so it sits behind every control already on the form.
        With lblMarco
            .Top = lblTitulo.Height
            .Left = 1
            .Height = mvFormulario.Height - lblTitulo.Height - 2
            .Width = mvFormulario.Width - 2
            .BorderStyle = Windows.Forms.BorderStyle.FixedSingle
            .BackColor = mvFormulario.BackColor
            Me.mvFormulario.Controls.Add(lblMarco)
        End With
    End Sub

    Public Sub GrabarCoordenadas(ByVal frm As Form, ByVal stArchivoIni As String)
        Dim deINI As New DeINIs
        Dim byEstatus As Byte = 0
        ' The state is stored as its number: Normal 0, Minimized 1, Maximized 2.
        byEstatus = frm.WindowState

        ' A minimized window reports off-screen coordinates, so the form is restored to Normal
        ' before Left and Top are read, and Normal is the state that gets saved.
        If byEstatus = FormWindowState.Minimized Then
            byEstatus = FormWindowState.Normal
            frm.WindowState = byEstatus
        End If

        With deINI
            .EscribeIni(frm.Name, "Izquierda", frm.Left, stArchivoIni)
            .EscribeIni(frm.Name, "Arriba", frm.Top, stArchivoIni)
            .EscribeIni(frm.Name, "Estatus", byEstatus, stArchivoIni)
            .EscribeIni(frm.Name, "Anchura", frm.Width, stArchivoIni)
            .EscribeIni(frm.Name, "Altura", frm.Height, stArchivoIni)
        End With
        deINI = Nothing
    End Sub
    ''' <summary>
    ''' Missing entries default to 0 for position and state and to the current size for width and
    ''' height. A form with no saved section therefore opens at the top-left corner, in Normal
    ''' state, at its current size. Val reads the leading number of each string.
    ''' </summary>
    Public Sub LeerCoordenadas(ByVal frm As Form, ByVal stArchivoIni As String, Optional ByVal frmPrincipal As Form = Nothing, Optional ByVal blLeerTamaños As Boolean = True)
        Dim deINI As New DeINIs
        Dim byEstatus As Byte = 0
        If Not IsNothing(frmPrincipal) Then
            frm.Icon = frmPrincipal.Icon
            frm.BackColor = frmPrincipal.BackColor
        End If
        With deINI
            ' The current caption is written into the form's section on every read.
            .EscribeIni(frm.Name, "Título", frm.Text, stArchivoIni)
            frm.Left = Val(.LeerInicialesDelIni(frm.Name, "Izquierda", "0", stArchivoIni))
            frm.Top = Val(.LeerInicialesDelIni(frm.Name, "Arriba", "0", stArchivoIni))
            byEstatus = Val(.LeerInicialesDelIni(frm.Name, "Estatus", "0", stArchivoIni))
            ' A saved Minimized state opens as Normal, so the form never appears minimized.
            If byEstatus = FormWindowState.Minimized Then
                byEstatus = FormWindowState.Normal
            End If
            frm.WindowState = byEstatus
            If blLeerTamaños Then
                frm.Width = Val(.LeerInicialesDelIni(frm.Name, "Anchura", CType(frm.Width, String), stArchivoIni))
                frm.Height = Val(.LeerInicialesDelIni(frm.Name, "Altura", CType(frm.Height, String), stArchivoIni))
            End If
        End With
        deINI = Nothing
    End Sub
    Public WriteOnly Property AltoBarraMenu() As Short
        Set(ByVal Value As Short)
            mvAltoMenu = Value
        End Set
    End Property

    Public WriteOnly Property Botones() As Boolean
        Set(ByVal Value As Boolean)
            mvBotones = Value
        End Set
    End Property
    Public WriteOnly Property FondoTitulo() As Integer
        Set(ByVal Value As Integer)
            mvFondoTitulo = Value
        End Set
    End Property
    Public WriteOnly Property Formulario() As Form
        Set(ByVal Value As Form)
            mvFormulario = Value
        End Set
    End Property
    ''' <summary>
    ''' After SendMessage returns, the position is clamped into the working area. Example: in a
    ''' working area 1280 wide, a form 400 wide left at x = 1000 gives 1000 + 400 &gt; 1280, so Left
    ''' becomes 1280 - 400 - 5 = 875. A Top or Left at or below 0 becomes 1.
    ''' </summary>
    Public Sub MoverFormulario(ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' ReleaseCapture frees the mouse from the control that got the button press, so the
            ' window move started by the WM_SYSCOMMAND message can take it over.
            ReleaseCapture()
            SendMessage(mvFormulario.Handle, WM_SYSCOMMAND, MOUSE_MOVE, 0)
            With mvFormulario
                If .Top <= 0 Then .Top = 1
                If .Left <= 0 Then .Left = 1
                If .Left + .Width > SystemInformation.WorkingArea.Width Then .Left = SystemInformation.WorkingArea.Width - .Width - 5
                If .Top + .Height + mvAltoMenu > SystemInformation.WorkingArea.Height Then .Top = SystemInformation.WorkingArea.Height - .Height - mvAltoMenu - 5
            End With
        End If
    End Sub

    ''' <summary>
    ''' Maps a direction to its hit-test code; -1 marks None, and for it no message is sent.
    ''' </summary>
    Private Sub ResizeForm(ByVal direction As ResizeDirection)
        Dim wParam As Int32 = -1

        Select Case direction
            Case ResizeDirection.Left
                wParam = HTLEFT
            Case ResizeDirection.TopLeft
                wParam = HTTOPLEFT
            Case ResizeDirection.Top
                wParam = HTTOP
            Case ResizeDirection.TopRight
                wParam = HTTOPRIGHT
            Case ResizeDirection.Right
                wParam = HTRIGHT
            Case ResizeDirection.BottomRight
                wParam = HTBOTTOMRIGHT
            Case ResizeDirection.Bottom
                wParam = HTBOTTOM
            Case ResizeDirection.BottomLeft
                wParam = HTBOTTOMLEFT
        End Select

        If wParam <> -1 Then
            ReleaseCapture()
            SendMessage(mvFormulario.Handle, WM_NCLBUTTONDOWN, wParam, 0)
        End If
    End Sub
    ''' <summary>
    ''' Corners are tested before edges, so a point inside two bands counts as the corner. Example:
    ''' on a 400 x 300 form, a mouse at (395, 3) gives 395 &gt; 392 and 3 &lt; 8, so TopRight. The
    ''' comparisons are strict, so x = 8 lies outside the left band.
    ''' </summary>
    Public Sub RedimensionaInicio(ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Location.X < AnchoDelBorde And e.Location.Y < AnchoDelBorde Then
            resizeDir = ResizeDirection.TopLeft
        ElseIf e.Location.X < AnchoDelBorde And e.Location.Y > mvFormulario.Height - AnchoDelBorde Then
            resizeDir = ResizeDirection.BottomLeft
        ElseIf e.Location.X > mvFormulario.Width - AnchoDelBorde And e.Location.Y > mvFormulario.Height - AnchoDelBorde Then
            resizeDir = ResizeDirection.BottomRight
        ElseIf e.Location.X > mvFormulario.Width - AnchoDelBorde And e.Location.Y < AnchoDelBorde Then
            resizeDir = ResizeDirection.TopRight
        ElseIf e.Location.X < AnchoDelBorde Then
            resizeDir = ResizeDirection.Left
        ElseIf e.Location.X > mvFormulario.Width - AnchoDelBorde Then
            resizeDir = ResizeDirection.Right
        ElseIf e.Location.Y < AnchoDelBorde Then
            resizeDir = ResizeDirection.Top
        ElseIf e.Location.Y > mvFormulario.Height - AnchoDelBorde Then
            resizeDir = ResizeDirection.Bottom
        Else
            resizeDir = ResizeDirection.None
        End If
    End Sub
    ''' <summary>
    ''' Only a left-button drag on a Normal window starts a resize, using the direction
    ''' RedimensionaInicio last chose; a maximized or minimized form is left alone.
    ''' </summary>
    Public Sub Redimensionar(ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = System.Windows.Forms.MouseButtons.Left And mvFormulario.WindowState = FormWindowState.Normal Then
            ResizeForm(resizeDir)
        End If
    End Sub


End Class
