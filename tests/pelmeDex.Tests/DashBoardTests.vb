''' <summary>
''' Drives DashBoard's side menu on a real form. Armar builds the panel layout that DashBoard looks
''' up by name and hands it the object whose methods the buttons call by name. CrearBoton adds
''' top-level and child buttons in order. Clicking a top-level button shows or hides its children
''' and shifts the buttons below, while a button without children calls its procedure with its own
''' name. An unknown procedure produces a message rather than a failed test.
''' </summary>
Public Class DashBoardTests
    ''' <summary>The program's side: the procedures the buttons name; the error message quotes its
    ''' type.</summary>
    Public Class Procedimientos
        ''' <summary>
        ''' Records the button name on each call, in call order.
        ''' </summary>
        Public Llamadas As New List(Of String)
        Public Sub Abrir(ByVal stBoton As String)
            Llamadas.Add(stBoton)
        End Sub
    End Class

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own form, panel and
    ''' DashBoard.
    ''' </summary>
    Private f As New Form With {.Width = 600, .Height = 500}
    Private menu As New Panel With {.Name = "pnlPrincipal", .Width = 200, .Height = 460}
    Private db As New DashBoard
    Private proc As New Procedimientos

    ''' <summary>Shows a form laid out as DashBoard expects: panelCompleto > pnlPrincipal > pnlLogo (60 high).</summary>
    Private Sub Armar()
        Dim completo As New Panel With {.Name = "panelCompleto", .Dock = DockStyle.Fill}
        ' The logo panel is 60 high, and buttons start 5 pixels below it.
        menu.Controls.Add(New Panel With {.Name = "pnlLogo", .Top = 0, .Height = 60})
        completo.Controls.Add(menu)
        f.Controls.Add(completo)
        db.FormularioDB = f
        db.PanelMenu = "pnlPrincipal"
        db.ObjetoDeProcedimientos = proc
        ' The form is shown so that the controls get real layout and visibility.
        f.Show()
    End Sub

    Private Function Boton(ByVal stNombre As String) As Button
        Return menu.Controls.OfType(Of Button).FirstOrDefault(Function(b) b.Name = stNombre)
    End Function

    <Fact>
    Public Sub ElMenuAbreSusOpcionesYllamaAlProcedimiento()
        Armar()
        Using f
            ' The arguments are: whether to create the button, its text, its name, whether it is
            ' top-level, and the procedure name. A button marked False belongs to the last
            ' top-level button created before it.
            db.CrearBoton(True, "Ventas", "btnVentas")
            db.CrearBoton(True, "Nueva venta", "btnNuevaVenta", False, , "Abrir")
            db.CrearBoton(True, "Compras", "btnCompras", True, , "Abrir")
            Boton("btnVentas").PerformClick()
            Boton("btnNuevaVenta").PerformClick()
            ' Clicking Ventas only reveals its child, so the child's procedure is the only one
            ' that ran.
            Assert.Equal({"btnNuevaVenta"}, proc.Llamadas)
        End Using
    End Sub

    <Fact>
    Public Sub LosHijosSeMuestranYocultanMoviendoLoQueSigue()
        Armar()
        Using f
            db.CrearBoton(True, "Ventas", "btnVentas", True, , "Abrir")
            db.CrearBoton(True, "Nueva", "btnNueva", False, , "Abrir")
            ' A first argument of False creates no button at all.
            db.CrearBoton(False, "Secreta", "btnSecreta", False, , "Abrir")
            db.CrearBoton(True, "Historial", "btnHistorial", False, , "Abrir")
            db.CrearBoton(True, "Compras", "btnCompras", True, , "Abrir")
            Dim ventas = Boton("btnVentas"), nueva = Boton("btnNueva"), historial = Boton("btnHistorial"), compras = Boton("btnCompras")
            Assert.Null(Boton("btnSecreta"))
            ' Top-level buttons sit 45 pixels apart starting at 65, and their children start
            ' hidden.
            Assert.Equal({65, 110}, {ventas.Top, compras.Top})
            Assert.False(nueva.Visible OrElse historial.Visible)
            ' Children are indented with five leading spaces and a left padding of 25.
            Assert.Equal("     Nueva", nueva.Text)
            Assert.Equal(25, nueva.Padding.Left)

            ventas.PerformClick()
            Assert.True(nueva.Visible AndAlso historial.Visible)
            ' Opening Ventas places its two children at 110 and 155 and pushes Compras down to
            ' 200; closing Ventas moves it back to 110.
            Assert.Equal({110, 155, 200}, {nueva.Top, historial.Top, compras.Top})
            ventas.PerformClick()
            Assert.False(nueva.Visible OrElse historial.Visible)
            Assert.Equal(110, compras.Top)
            ' A parent toggling children runs nothing; a parent without children runs its procedure.
            compras.PerformClick()
            Assert.Equal({"btnCompras"}, proc.Llamadas)

            db.CrearBoton(True, "Mal", "btnMal", True, , "NoExiste")
            ' The error message window is closed as soon as it shows, so the click does not block
            ' the test.
            Dim vistas = Responder(Sub(v) v.Close())
            Boton("btnMal").PerformClick()
            ' An unknown procedure name yields a message that quotes the call and the type of
            ' ObjetoDeProcedimientos.
            Assert.Contains("«NoExiste()», con el objeto «Procedimientos»", vistas(0).Textos())

            ' BorrarBotones removes and disposes every button, and the layout starts again at 65.
            db.BorrarBotones()
            Assert.Empty(menu.Controls.OfType(Of Button))
            Assert.True(ventas.IsDisposed AndAlso compras.IsDisposed)
            db.CrearBoton(True, "Inicio", "btnInicio")
            Assert.Equal(65, Boton("btnInicio").Top)
        End Using
    End Sub

    <Fact>
    Public Sub MenuClickPliegaYdespliegaElPanel()
        Armar()
        Using f
            ' MenuClick folds the menu panel to 5 pixels wide, and the next call restores the
            ' width of 200.
            db.MenuClick()
            Assert.Equal(5, menu.Width)
            db.MenuClick()
            Assert.Equal(200, menu.Width)
        End Using
    End Sub
End Class
