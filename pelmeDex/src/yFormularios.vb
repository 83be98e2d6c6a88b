' Gives a borderless WinForms form its own title bar, close and minimize buttons, mouse dragging
' and edge resizing. The caller sets Formulario, and optionally the title colours, before anything
' else; BordeFormulario then removes the native frame and adds a title label, buttons laid out
' right to left, and a framed label covering the rest. Moving and resizing hand the mouse over to
' Windows through user32. The title label's MouseMove drags the window. The form's own mouse
' events must call RedimensionaInicio to pick an edge and cursor, and then Redimensionar to start
' the system resize.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Runtime.InteropServices

Public Class yFormularios
    'Permitir mover formulario al clickear y arrastrar un lugar en el cual no existe un componente
    Private Declare Sub ReleaseCapture Lib "user32.DLL" ()
    ''' <summary>
    ''' Declared as a Sub, so the message result is discarded; these calls are used only to start a
    ''' system move or resize.
    ''' </summary>
    Private Declare Sub SendMessage Lib "user32.DLL" (ByVal hWnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer)
    Private Const WM_SYSCOMMAND = &H112
    Private Const MOUSE_MOVE = &HF012

    ''' <summary>
    ''' WithEvents lets the Handles clauses below bind Click and MouseMove to these instances, which
    ''' BordeFormulario later adds to the form.
    ''' </summary>
    Private WithEvents BotonCerrar As New Button
    Private WithEvents BotonMinimizar As New Button
    Private WithEvents lblTitulo As New Label
    Private mvFondoTitulo As Color = Color.DarkGray
    Private mvTextoTitulo As Color
    Private mvFormulario As Form


    Public WriteOnly Property FondoTitulo As Color
        Set(value As Color)
            mvFondoTitulo = value
        End Set
    End Property
    Public WriteOnly Property TextoTitulo As Color
        Set(value As Color)
            mvTextoTitulo = value
        End Set
    End Property
    Public WriteOnly Property Formulario As Form
        Set(value As Form)
            mvFormulario = value
        End Set
    End Property

    Enum ResizeDirection
      None = 0
      Left = 1
      TopLeft = 2
      Top = 3
      TopRight = 4
      Right = 5
      BottomRight = 6
      Bottom = 7
      BottomLeft = 8
    End Enum

    ''' <summary>
    ''' Standard Win32 hit-test codes: sending WM_NCLBUTTONDOWN with one of them makes Windows act
    ''' as if the left button went down on that part of a normal frame, which starts its built-in
    ''' resize.
    ''' </summary>
    Const WM_NCLBUTTONDOWN As Integer = &HA1
    Const HTBORDER As Integer = 18
    Const HTBOTTOM As Integer = 15
    Const HTBOTTOMLEFT As Integer = 16
    Const HTBOTTOMRIGHT As Integer = 17
    Const HTCAPTION As Integer = 2
    Const HTLEFT As Integer = 10
    Const HTRIGHT As Integer = 11
    Const HTTOP As Integer = 12
    Const HTTOPLEFT As Integer = 13
    Const HTTOPRIGHT As Integer = 14

    ''' <summary>
    ''' Width in pixels of the band along each edge that counts as a resize handle.
    ''' </summary>
    Const AnchoDelBorde As Integer = 8

    Dim _resizeDir As ResizeDirection = ResizeDirection.None

    Private Sub ResizeForm(ByVal direction As ResizeDirection)

        ' -1 means no edge, so None or any unmapped value sends no message.
        Dim controlStyle As Integer = -1

        Select Case direction
            Case ResizeDirection.Left
                controlStyle = HTLEFT
            Case ResizeDirection.TopLeft
                controlStyle = HTTOPLEFT
            Case ResizeDirection.Top
                controlStyle = HTTOP
            Case ResizeDirection.TopRight
                controlStyle = HTTOPRIGHT
            Case ResizeDirection.Right
                controlStyle = HTRIGHT
            Case ResizeDirection.BottomRight
                controlStyle = HTBOTTOMRIGHT
            Case ResizeDirection.Bottom
                controlStyle = HTBOTTOM
            Case ResizeDirection.BottomLeft
                controlStyle = HTBOTTOMLEFT
        End Select

        If controlStyle <> -1 Then
            ' Capture is released first so that the window system, not this form, handles the
            ' mouse movement that follows.
            ReleaseCapture()
            SendMessage(mvFormulario.Handle, WM_NCLBUTTONDOWN, controlStyle, 0)
        End If
    End Sub

    ''' <summary>
    ''' Setting the direction also sets the form cursor, so the user sees which edge would be
    ''' dragged; opposite edges and opposite diagonal corners share a cursor.
    ''' </summary>
    Private Property resizeDir() As ResizeDirection
        Get
            Return _resizeDir
        End Get
        Set(ByVal value As ResizeDirection)
            _resizeDir = value

            Select Case value
                Case ResizeDirection.Left
                    mvFormulario.Cursor = Cursors.SizeWE
                Case ResizeDirection.Right
                    mvFormulario.Cursor = Cursors.SizeWE
                Case ResizeDirection.Top
                    mvFormulario.Cursor = Cursors.SizeNS
                Case ResizeDirection.Bottom
                    mvFormulario.Cursor = Cursors.SizeNS
                Case ResizeDirection.BottomLeft
                    mvFormulario.Cursor = Cursors.SizeNESW
                Case ResizeDirection.TopRight
                    mvFormulario.Cursor = Cursors.SizeNESW
                Case ResizeDirection.BottomRight
                    mvFormulario.Cursor = Cursors.SizeNWSE
                Case ResizeDirection.TopLeft
                    mvFormulario.Cursor = Cursors.SizeNWSE
                Case Else
                    mvFormulario.Cursor = Cursors.Default
            End Select
        End Set
    End Property

    Private Sub CerrarClick(sender As Object, e As System.EventArgs) Handles BotonCerrar.Click
        ' Dispose closes and frees the form rather than just hiding it.
        mvFormulario.Dispose()
    End Sub
    Private Sub MinimizarClick(sender As Object, e As System.EventArgs) Handles BotonMinimizar.Click
        mvFormulario.WindowState = FormWindowState.Minimized
    End Sub
    Private Sub MoverFormularioEtiq(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles lblTitulo.MouseMove
        MoverFormulario(e)
    End Sub
    ''' <summary>
    ''' Izquierda is ByRef and carries over between calls: it is reduced by the button width before
    ''' placement and by the gap after, so each button lands left of the previous one; for a
    ''' 300-wide form with width 25 and gap 3, start 297, close at 272 then 269, minimize at 244
    ''' then 241.
    ''' </summary>
    Private Sub PropiedadesBoton(ByRef Boton As Button, Nombre As String, Caption As String, ByRef Izquierda As Short, Ancho As Byte, Separacion As Byte)
        With Boton
            Izquierda -= Ancho
            .Name = Nombre
            .Text = Caption
            .BringToFront()
            .Top = 2
            .Left = Izquierda
            .Width = Ancho
            .FlatStyle = FlatStyle.Flat
            .FlatAppearance.BorderSize = 0
            .UseVisualStyleBackColor = True
            .BackColor = mvFondoTitulo
            .ForeColor = mvTextoTitulo
            ' Right anchoring keeps the buttons in the top-right corner when the form is resized.
            .Anchor = AnchorStyles.Top Or AnchorStyles.Right
            .TabStop = False
            .Visible = True

            mvFormulario.Controls.Add(Boton)

            Izquierda -= Separacion

        End With
    End Sub

    Public Sub BordeFormulario(Optional ConBotonCerrar As Boolean = True, Optional ConBotonMinimizar As Boolean = True)
        ' Framed label below the title bar that draws a one-pixel border around the client area,
        ' since the native border is removed.
        Dim Contenedor As New Label
        Dim bySeparacion As Byte = 3
        Dim byAnchoBotones As Byte = 25
        Dim liIzquierda As Short = mvFormulario.Width - bySeparacion
        With mvFormulario
            .KeyPreview = True
            .ControlBox = False
            .FormBorderStyle = FormBorderStyle.None
            If ConBotonCerrar Then
                PropiedadesBoton(BotonCerrar, "BotonCerrar", "X", liIzquierda, byAnchoBotones, bySeparacion)
            End If
            If ConBotonMinimizar Then
                PropiedadesBoton(BotonMinimizar, "BotonMinimizar", "_", liIzquierda, byAnchoBotones, bySeparacion)
            End If
            With lblTitulo
                .Name = "lbTitulo"
                ' The title copies the form text once, with a leading space as padding; later
                ' changes to the form text do not appear here.
                .Text = Space(1) & mvFormulario.Text
                .BackColor = mvFondoTitulo
                .ForeColor = mvTextoTitulo
                .Left = 1
                .Top = 1
                .TextAlign = ContentAlignment.MiddleLeft
                .Font = New Font(New FontFamily("Microsoft Tai Le"), 10, FontStyle.Regular)
                .Width = mvFormulario.Width - 2
                .Height = 25
                .AutoSize = False
                .Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
                mvFormulario.Controls.Add(lblTitulo)
            End With

            With Contenedor
                ' Starts right under the 25-pixel title and fills the rest, leaving 1 pixel on
                ' each side, e.g. a 300-high form gives a 273-high container.
                .Top = lblTitulo.Height
                .Left = 1
                .Height = mvFormulario.Height - lblTitulo.Height - 2
                .Width = mvFormulario.Width - 2
                .BorderStyle = BorderStyle.FixedSingle
                .BackColor = mvFormulario.BackColor
                mvFormulario.Controls.Add(Contenedor)
            End With
        End With
    End Sub

    ''' <summary>
    ''' Public so the form's own MouseMove can start a drag just as the title label does; only the
    ''' left button starts a move.
    ''' </summary>
    Public Sub MoverFormulario(e As System.Windows.Forms.MouseEventArgs)
        If e.Button = MouseButtons.Left Then
            ReleaseCapture()
            ' SendMessage returns once the user releases the button, so the checks below run on
            ' the final position.
            SendMessage(mvFormulario.Handle, WM_SYSCOMMAND, MOUSE_MOVE, 0)
            ' -- Formulario no se puede mover mas alla de los margenes superior e izquierdos. --
            With mvFormulario
                If .Top <= 0 Then .Top = 1
                If .Left <= 0 Then .Left = 1
                ' A form past the right or bottom of the working area is pulled back with a
                ' 5-pixel margin, e.g. with a 1920-wide area, a 400-wide form at left 1600 reaches
                ' 2000, so left becomes 1515.
                If (.Left + .Width) > SystemInformation.WorkingArea.Width Then
                    .Left = SystemInformation.WorkingArea.Width - .Width - 5
                End If
                If (.Top + .Height) > SystemInformation.WorkingArea.Height Then
                    .Top = SystemInformation.WorkingArea.Height - .Height - 5
                End If
            End With
        End If
    End Sub

    Sub New()
    End Sub

    ''' <summary>
    ''' Corners are tested before plain edges so a point inside two bands picks the diagonal; with a
    ''' 400 by 300 form, (395, 5) gives TopRight and (200, 296) gives Bottom.
    ''' </summary>
    Public Sub RedimensionaInicio(e As System.Windows.Forms.MouseEventArgs)
        If (e.Location.X < AnchoDelBorde And e.Location.Y < AnchoDelBorde) Then
            resizeDir = ResizeDirection.TopLeft
        ElseIf (e.Location.X < AnchoDelBorde And e.Location.Y > mvFormulario.Height - AnchoDelBorde) Then
            resizeDir = ResizeDirection.BottomLeft
        ElseIf (e.Location.X > mvFormulario.Width - AnchoDelBorde And e.Location.Y > mvFormulario.Height - AnchoDelBorde) Then
            resizeDir = ResizeDirection.BottomRight
        ElseIf (e.Location.X > mvFormulario.Width - AnchoDelBorde And e.Location.Y < AnchoDelBorde) Then
            resizeDir = ResizeDirection.TopRight
        ElseIf (e.Location.X < AnchoDelBorde) Then
            resizeDir = ResizeDirection.Left
        ElseIf (e.Location.X > mvFormulario.Width - AnchoDelBorde) Then
            resizeDir = ResizeDirection.Right
        ElseIf (e.Location.Y < AnchoDelBorde) Then
            resizeDir = ResizeDirection.Top
        ElseIf (e.Location.Y > mvFormulario.Height - AnchoDelBorde) Then
            resizeDir = ResizeDirection.Bottom
        Else
            resizeDir = ResizeDirection.None
        End If
    End Sub
    Public Sub Redimensionar(e As System.Windows.Forms.MouseEventArgs)
        ' Resizing starts only with the left button and in the Normal state, so a maximized or
        ' minimized form is never resized this way; the direction used is the one last set by
        ' RedimensionaInicio.
        If e.Button = MouseButtons.Left And mvFormulario.WindowState = FormWindowState.Normal Then
            ResizeForm(resizeDir)
        End If
    End Sub

End Class
