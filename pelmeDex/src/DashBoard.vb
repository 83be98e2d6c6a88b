''' <summary>
''' Builds a collapsible side menu of buttons inside panels of a host form and runs, by name,
''' methods of a procedures object when a button is clicked. The setters fill in layout, colours and
''' targets; FormularioDB must be set before PanelMenu, CrearBoton or MenuClick, because they look
''' up panels through it. Buttons live in mBotones in creation order, and each Tag stores its parent
''' flag, its own index, its parent's index and the procedure. BotonClick reads that Tag to show or
''' hide a parent's children and to restack the buttons below. AbrirFormulario and QuitarFormulario
''' place child forms into a panel and take them out again.
''' </summary>
Public Class DashBoard

	Dim blMenuAncho As Boolean = True
	Dim objControl As Windows.Forms.Control
	''' <summary>
	''' shUltimoTop is the Y of the latest parent row, shUltimoPadre is the index of the latest
	''' parent, and shAnchoPanelMnu is the expanded menu width that MenuClick restores.
	''' </summary>
	Dim shUltimoTop, shUltimoPadre, shAnchoPanelMnu As Int16

	''' <summary>
	''' A button's position in this array matches the index written into its Tag, which BotonClick
	''' uses to find the buttons after it.
	''' </summary>
	Dim mBotones() As Windows.Forms.Button = {}
	Dim mvBotonesPlanos As Boolean = True
	Dim mvMargen As Byte = 20, mvAltoBoton As Byte = 40, mvSeparacionEntreBot As Byte = 5
	Dim mvPaddingIzquierdo As Byte = 25, mvEspaciosTextoBot As Byte = 5
	Dim mvColorLetras, mvColorFondo As Drawing.Color
	Dim mvNombrePanelPrincipal As String = "panelCompleto", mvNombrePanelMenu As String = "pnlPrincipal", mvNombrePanelLogo As String = "pnlLogo"
	Dim mvMouseOverBackColor As Drawing.Color = Drawing.Color.Transparent, mvMouseDownBackColor As Drawing.Color = Drawing.Color.Transparent
	Dim mvForm As Windows.Forms.Form, mvFont As Drawing.Font
	Dim mvImgList As Windows.Forms.ImageList
	Dim mvObjProcedimientos As Object = Nothing

	Private Sub BotonClick(ByVal sender As Object, ByVal e As System.EventArgs)
		Dim boton As Windows.Forms.Button = sender
		Dim elAr() As String = Split(boton.Tag, ",")

		' Tag fields are: 1 for a parent or 0 for a child, the button's own index, the parent
		' index (-1 for parents), and the procedure name, which may be empty.
		Dim blEsPadre As Boolean = (elAr(0) = 1)
		Dim clave As String = elAr(1)
		Dim ClavePadre As String = elAr(3)

		If blEsPadre Then
			Dim blSalir As Boolean = False

			' A click only toggles when the next button is a child; a parent with no children
			' falls through and runs its own procedure.
			If clave < mBotones.Length - 1 Then
				Dim elArSig() As String = Split(mBotones(clave + 1).Tag, ",")
				' The visibility of the first child sets the direction for the whole pass: if it
				' is visible, the group is hidden; if not, it is shown.
				Dim visibleSig As Boolean = (mBotones(clave + 1).Visible)

				If elArSig(0) = 0 Then
					' Every later visible button is restacked from here, so buttons of other
					' groups move up when this group collapses and move down when it expands.
					Dim posY As Int32 = boton.Top + boton.Height + mvSeparacionEntreBot  'Punto en el que va a comenzar a mover
					blSalir = True

					Dim v As Int16
					For v = clave + 1 To mBotones.Length - 1
						elArSig = Split(mBotones(v).Tag, ",")

						If visibleSig Then 'Ocultar todos los siguietes
							If elArSig(2) = clave Then
								mBotones(v).Visible = False
							Else
								If mBotones(v).Visible Then
									mBotones(v).Top = posY
									posY = posY + mBotones(v).Height + mvSeparacionEntreBot
								End If
							End If

						Else 'hacerlos visibles
							If elArSig(2) = clave Then
								mBotones(v).Top = posY
								mBotones(v).Visible = True
								posY = posY + mBotones(v).Height + mvSeparacionEntreBot
							Else
								If mBotones(v).Visible Then
									mBotones(v).Top = posY
									posY = posY + mBotones(v).Height + mvSeparacionEntreBot
								End If
							End If

						End If

					Next

				End If

			End If

			' A parent that has children never runs its own procedure; clicking it only expands or
			' collapses the group.
			If Not blSalir Then 'Si se puede salir ahora, ejecutamos el metodo
				EjecutarMetodo(ClavePadre, boton.Name)
			End If

		Else
			EjecutarMetodo(ClavePadre, boton.Name)
		End If


	End Sub

	Private Sub EjecutarMetodo(ByVal Procedimiento As String, ByVal NombreBoton As String)
		' A button with an empty or blank procedure does nothing.
		If Trim(Procedimiento) <> Nothing Then
			Try
				mvForm.Controls(mvNombrePanelPrincipal).Focus()
                ' The button name is passed as the only argument, so the target must be a public
                ' method of mvObjProcedimientos that takes one argument; errors thrown inside it
                ' land in the same message box.
                CallByName(mvObjProcedimientos, Procedimiento, CallType.Method, NombreBoton)
            Catch ex As Exception
                MsgBox("Sucedió un error al intentar ejecutar el método «" & Procedimiento & "()», con el objeto «" & TypeName(mvObjProcedimientos) & "»." & vbNewLine & vbNewLine & "El método, o el objeto, es incorrecto; o tiene errores en el código.", MsgBoxStyle.Critical, "Error detectado")
            End Try

		End If
	End Sub

	Public WriteOnly Property AltoBoton() As Byte
		Set(value As Byte)
			mvAltoBoton = value
		End Set
	End Property

	Public WriteOnly Property BotonesPlanos() As Boolean
		Set(value As Boolean)
			mvBotonesPlanos = value
		End Set
	End Property

	Public WriteOnly Property ColorFondo() As Drawing.Color
		Set(value As Drawing.Color)
			mvColorFondo = value
		End Set
	End Property

	Public WriteOnly Property ColorLetras() As Drawing.Color
		Set(value As Drawing.Color)
			mvColorLetras = value
		End Set
	End Property

	Public WriteOnly Property EspaciosAntesDelTexto() As Byte
		Set(value As Byte)
			mvEspaciosTextoBot = value
		End Set
	End Property

	Public WriteOnly Property Font() As Drawing.Font
		Set(value As Drawing.Font)
			mvFont = value
		End Set
	End Property

	Public WriteOnly Property FormularioDB() As Windows.Forms.Form
		Set(value As Windows.Forms.Form)
			mvForm = value
		End Set
	End Property

	Public WriteOnly Property ListaDeImagenes() As Windows.Forms.ImageList
		Set(value As Windows.Forms.ImageList)
			mvImgList = value
		End Set
	End Property

	Public WriteOnly Property Margen() As Byte
		Set(value As Byte)
			mvMargen = value
		End Set
	End Property

	Public WriteOnly Property MouseDownBackColor() As Drawing.Color
		Set(value As Drawing.Color)
			mvMouseDownBackColor = value
		End Set
	End Property

	Public WriteOnly Property MouseOverBackColor() As Drawing.Color
		Set(value As Drawing.Color)
			mvMouseOverBackColor = value
		End Set
	End Property

	Public WriteOnly Property ObjetoDeProcedimientos() As Object
		Set(value As Object)
			mvObjProcedimientos = value
		End Set
	End Property

	Public WriteOnly Property PaddingIzquierdo() As Byte
		Set(value As Byte)
			mvPaddingIzquierdo = value
		End Set
	End Property

	Public WriteOnly Property PanelLogo() As String
		Set(value As String)
			mvNombrePanelLogo = value
		End Set
	End Property

	Public WriteOnly Property PanelMenu() As String
		Set(value As String)
			mvNombrePanelMenu = value
			' This needs FormularioDB and PanelPrincipal already set, and it records the menu's
			' current width as the width MenuClick expands back to.
			objControl = mvForm.Controls(mvNombrePanelPrincipal).Controls(mvNombrePanelMenu)
			shAnchoPanelMnu = objControl.Width
		End Set
	End Property

	Public WriteOnly Property PanelPrincipal() As String
		Set(value As String)
			mvNombrePanelPrincipal = value
		End Set
	End Property

	Public WriteOnly Property SeparacionBotones() As Byte
		Set(value As Byte)
			mvSeparacionEntreBot = value
		End Set
	End Property

	Public Sub AbrirFormulario(ByVal Formulario As Windows.Forms.Form, ByVal ColorFondo As Drawing.Color, ByVal PanelContenedor As Windows.Forms.Panel)
		' Only a form that is not yet visible is turned into a borderless child filling the panel;
		' one that is already shown is just brought to the front.
		If Formulario.Visible = False Then
			Formulario.TopLevel = False
			Formulario.Dock = Windows.Forms.DockStyle.Fill
			Formulario.FormBorderStyle = Windows.Forms.FormBorderStyle.None
			Formulario.BackColor = ColorFondo
			PanelContenedor.Controls.Add(Formulario)
		End If
		Formulario.WindowState = Windows.Forms.FormWindowState.Normal
		Formulario.BringToFront()
		Formulario.Show()
	End Sub

	Public Sub BorrarBotones()
		Dim b As Windows.Forms.Button
		Dim Contenedor As Windows.Forms.Control
		Dim a As Int32

		' Each button is taken off its parent and disposed, and the array is then emptied, so the
		' next CrearBoton starts again at index 0 just below the logo.
		For a = 0 To mBotones.Length - 1
			b = mBotones(a)
			Contenedor = b.Parent
			Contenedor.Controls.Remove(b)
			b.Dispose()
		Next

		mBotones = {}
	End Sub

	Public Sub CrearBoton(ByVal TieneAcceso As Boolean, ByVal Texto As String, ByVal Nombre As String, Optional ByVal blPadre As Boolean = True, Optional ByVal Imagen As Int16 = -1, Optional ByVal Procedimiento As String = Nothing)
		' Denied buttons take no index, so the indexes in the Tags stay contiguous.
		If TieneAcceso = False Then
			Exit Sub
		End If

		Dim llActual As Int32
		llActual = mBotones.Length
		ReDim Preserve mBotones(llActual)

		mBotones(llActual) = New Windows.Forms.Button
		With mBotones(llActual)

			' The first button always becomes the current parent, even if it was created as a
			' child.
			If llActual = 0 Then
				shUltimoPadre = llActual
				objControl = mvForm.Controls(mvNombrePanelPrincipal).Controls(mvNombrePanelMenu).Controls(mvNombrePanelLogo)
				shUltimoTop = objControl.Top + objControl.Height + mvSeparacionEntreBot
				.Top = shUltimoTop
			Else

				If blPadre Then
					' Parents step down by the first button's height, not their own. Children keep
					' the parent's top because they stay hidden until BotonClick places them. For
					' example, with the logo at Top 0 and Height 60, separation 5 and height 40,
					' the first button goes at 65 and the next parent at 110.
					shUltimoTop = shUltimoTop + mBotones(0).Height + mvSeparacionEntreBot
					shUltimoPadre = llActual
				End If

				.Top = shUltimoTop
			End If

			objControl = mvForm.Controls(mvNombrePanelPrincipal).Controls(mvNombrePanelMenu)

			.Name = Nombre
			.Parent = objControl
			.Width = objControl.Width - mvMargen
			.Height = mvAltoBoton

			.BackColor = Drawing.Color.Transparent
			.Left = 3
			If mvBotonesPlanos Then
				.FlatStyle = Windows.Forms.FlatStyle.Flat
				.BackColor = mvColorFondo
				.FlatAppearance.BorderSize = 0
				.FlatAppearance.MouseOverBackColor = mvMouseOverBackColor
				.FlatAppearance.MouseDownBackColor = mvMouseDownBackColor
			Else
				.FlatStyle = Windows.Forms.FlatStyle.System
				.Width = .Width - 25
				.Left = .Left + 5
			End If
			' Only children get the left padding, which indents them under their parent.
			.Padding = New Windows.Forms.Padding(IIf(blPadre, 0, mvPaddingIzquierdo), 0, 0, 0)
			.Text = Space(mvEspaciosTextoBot) & Texto
			.Font = mvFont
			.ForeColor = mvColorLetras

			' For example, a child at index 3 under parent 1 with procedure Abrir gets the Tag
			' "0,3,1,Abrir".
			.Tag = IIf(blPadre, 1, 0).ToString & "," & llActual.ToString & "," & IIf(blPadre, -1, shUltimoPadre).ToString & "," & Procedimiento
			.TextAlign = Drawing.ContentAlignment.MiddleLeft

			If Imagen <> -1 Then
				.ImageAlign = Drawing.ContentAlignment.MiddleLeft
				.Image = mvImgList.Images(Imagen)
			End If

			.Visible = blPadre

			AddHandler mBotones(llActual).Click, AddressOf Me.BotonClick
			objControl.Controls.Add(mBotones(llActual))

		End With

	End Sub

	Public Sub MenuClick()
		Dim miutil As New Utilerias
		Dim c, lgIncremento, lgInicial, lgFinal As Int16

		Const AnchoMinimo As Int16 = 5 'Cuando llega a este ancho, se detiene. Se cuenta desde la izquierda.

		' blMenuAncho starts True, so the first call collapses the menu.
		blMenuAncho = Not (blMenuAncho)

		objControl = mvForm.Controls(mvNombrePanelPrincipal).Controls(mvNombrePanelMenu)

		' With a saved width of 200, collapsing steps 180, 160, down to 20 and then stops before
		' 0. Expanding steps 25, 45, up to 185. The line after the loop snaps the width to 5 or to
		' 200.
		If blMenuAncho Then
			lgIncremento = 20
			lgInicial = AnchoMinimo + lgIncremento
			lgFinal = shAnchoPanelMnu
		Else
			lgIncremento = -20
			lgInicial = shAnchoPanelMnu + lgIncremento
			lgFinal = AnchoMinimo
		End If

		For c = lgInicial To lgFinal Step lgIncremento
			objControl.Width = c
			mvForm.Refresh()
			' Each step repaints the form and pauses for 9 ms, which makes the resize visible as
			' an animation.
			miutil.Sleep(9)
		Next

		objControl.Width = lgFinal

		miutil = Nothing
	End Sub

	Public Sub QuitarFormulario(ByVal Formulario As Windows.Forms.Form, ByVal PanelContenedor As Windows.Forms.Panel)
		' The form is only detached from the panel; it is neither closed nor disposed.
		PanelContenedor.Controls.Remove(Formulario)
	End Sub

	Sub New()

	End Sub

End Class
