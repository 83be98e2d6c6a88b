''' <summary>
''' Exercises the borderless window frames deFormularios and yFormularios. The tests draw their
''' title label and close and minimise buttons, store and restore window coordinates in an ini file
''' through DeINIs, drag a form within the working area, and pick a resize cursor from where the
''' mouse sits near an edge. Each test builds a real Form, hands it to the frame through Formulario
''' or as an argument, and reads the created child controls back by name with Hijo. Mouse handlers
''' are called directly with MouseEventArgs built by Raton rather than through real input.
''' </summary>
Public Class FormulariosTests
    Private Shared Function Hijo(ByVal f As Form, ByVal stNombre As String) As Control
        ' Searches direct children only and yields Nothing when no control has the name, which
        ' lets the tests assert that a button was not created.
        Return f.Controls.Cast(Of Control).FirstOrDefault(Function(c) c.Name = stNombre)
    End Function

    Private Shared Function Raton(ByVal x As Integer, ByVal y As Integer, Optional ByVal boton As MouseButtons = MouseButtons.Left) As MouseEventArgs
        Return New MouseEventArgs(boton, 1, x, y, 0)
    End Function

    ''' <summary>Clicks on a hidden form: Xvfb has no window manager to minimise a shown one.</summary>
    Private Shared Sub Clic(ByVal ctl As Control)
        ' OnClick is protected, so it is reached through reflection to raise the control's Click
        ' handlers.
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(ctl, {EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub UnaVentanaSinBordeSeDibujaYseCierraConSuBoton()
        Using f As New Form With {.Text = "Clientes", .Width = 400, .Height = 300}
            Dim marco As New deFormularios With {.Formulario = f}
            marco.BordeFormulario()
            Assert.Equal(FormBorderStyle.None, f.FormBorderStyle)
            Assert.Equal(New Size(400, 300), f.Size)
            Assert.Equal(" Clientes", Hijo(f, "lbTitulo").Text)
            ' With buttons on a 400-wide form, the title is 60 narrower, the close button starts
            ' 28 from the right edge, and minimise starts 28 further left.
            Assert.Equal({340, 372, 344}, {Hijo(f, "lbTitulo").Width, Hijo(f, "BotonCerrar").Left, Hijo(f, "BotonMinimizar").Left})
            Clic(Hijo(f, "BotonMinimizar"))
            Assert.Equal(FormWindowState.Minimized, f.WindowState)
            ' The form is restored and shown again so that pressing X acts on a visible form;
            ' deFormularios' X leaves it hidden, whereas yFormularios' X below disposes it.
            f.WindowState = FormWindowState.Normal
            f.Show()
            f.Pulsar("X")
            Assert.False(f.Visible)
        End Using
        Using f As New Form With {.Width = 400, .Height = 300}
            Dim marco As New deFormularios With {.Formulario = f, .Botones = False, .FondoTitulo = ColorTranslator.ToWin32(Color.Navy)}
            marco.BordeFormulario()
            Assert.Null(Hijo(f, "BotonCerrar"))
            ' Without buttons the title spans the form width less 2, and FondoTitulo is read as a
            ' Win32 colour value.
            Assert.Equal(398, Hijo(f, "lbTitulo").Width)
            Assert.Equal(Color.Navy.ToArgb, Hijo(f, "lbTitulo").BackColor.ToArgb)
        End Using
    End Sub

    <Fact>
    Public Sub LasCoordenadasSeGuardanYseRecuperan()
        Dim stCarpeta As String = CarpetaNueva()
        Try
            Dim stIni As String = Path.Combine(stCarpeta, "ventanas.ini")
            Dim marco As New deFormularios
            Dim ini As New DeINIs
            Using f As New Form With {.Name = "frmClientes", .Text = "Clientes"}
                f.Bounds = New Rectangle(120, 80, 500, 350)
                f.WindowState = FormWindowState.Minimized
                marco.GrabarCoordenadas(f, stIni)
                ' GrabarCoordenadas leaves a minimised form Normal and stores Estatus 0, and the
                ' bounds it wrote are read back unchanged below.
                Assert.Equal(FormWindowState.Normal, f.WindowState)
            End Using
            Assert.Equal("0", ini.LeeIni("frmClientes", "Estatus", stIni))
            Using f As New Form With {.Name = "frmClientes", .Text = "Clientes"}
                marco.LeerCoordenadas(f, stIni)
                Assert.Equal(New Rectangle(120, 80, 500, 350), f.Bounds)
            End Using
            Assert.Equal("Clientes", ini.LeeIni("frmClientes", "Título", stIni))

            ' A stored minimised state opens as normal, a maximised one is kept; sizes can be skipped.
            ini.EscribeIni("frmClientes", "Estatus", "1", stIni)
            Using f As New Form With {.Name = "frmClientes", .Width = 333, .Height = 222}
                ' Omitting the third argument and passing False as the fourth keeps the form's own
                ' 333 by 222 size.
                marco.LeerCoordenadas(f, stIni, , False)
                Assert.Equal(FormWindowState.Normal, f.WindowState)
                Assert.Equal(New Size(333, 222), f.Size)
            End Using
            ini.EscribeIni("frmClientes", "Estatus", "2", stIni)
            Using principal As New Form With {.BackColor = Color.Teal}, f As New Form With {.Name = "frmClientes"}
                ' Passing a main form copies its back colour to the restored form.
                marco.LeerCoordenadas(f, stIni, principal)
                Assert.Equal(FormWindowState.Maximized, f.WindowState)
                Assert.Equal(Color.Teal, f.BackColor)
            End Using
        Finally
            Directory.Delete(stCarpeta, True)
        End Try
    End Sub

    <Fact>
    Public Sub MoverFormularioLoDejaDentroDelArea()
        Dim area As Rectangle = SystemInformation.WorkingArea
        Using f As New Form With {.StartPosition = FormStartPosition.Manual, .Width = 400, .Height = 300}
            Dim marco As New deFormularios With {.Formulario = f, .AltoBarraMenu = 30}
            f.Show()
            f.Location = New Point(area.Width - 100, area.Height - 100)
            ' A right-button press leaves the form where it is.
            marco.MoverFormulario(Raton(5, 5, MouseButtons.Right))
            Assert.Equal(New Point(area.Width - 100, area.Height - 100), f.Location)
            marco.MoverFormulario(Raton(5, 5))
            ' The move ends with the form 5 pixels inside the right edge and 35 inside the bottom,
            ' 30 of those matching AltoBarraMenu.
            Assert.Equal(New Point(area.Width - 405, area.Height - 335), f.Location)
            f.Location = New Point(-20, 0)
            marco.MoverFormulario(Raton(5, 5))
            ' A position off the left edge is clamped to (1,1), with y raised from 0 as well.
            Assert.Equal(New Point(1, 1), f.Location)
        End Using
    End Sub

    <Fact>
    Public Sub RedimensionaInicioPoneElCursorDelBorde()
        Using f As New Form With {.Width = 400, .Height = 300}
            Dim marco As New deFormularios With {.Formulario = f}
            ' On a 400 by 300 form, points 5 pixels or less from an edge pick a resize cursor, and
            ' corners pick a diagonal one; x 392, which is 8 from the right edge, and the centre
            ' keep the default cursor.
            Dim puntos = {New Point(2, 2), New Point(2, 295), New Point(395, 295), New Point(395, 2), New Point(2, 150),
                          New Point(395, 150), New Point(200, 2), New Point(200, 295), New Point(200, 150), New Point(392, 150)}
            Dim cursores = {Cursors.SizeNWSE, Cursors.SizeNESW, Cursors.SizeNWSE, Cursors.SizeNESW, Cursors.SizeWE,
                            Cursors.SizeWE, Cursors.SizeNS, Cursors.SizeNS, Cursors.Default, Cursors.Default}
            For i As Integer = 0 To puntos.Length - 1
                marco.RedimensionaInicio(Raton(puntos(i).X, puntos(i).Y))
                Assert.True(cursores(i) Is f.Cursor, puntos(i).ToString & " " & f.Cursor.ToString)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub YformulariosConYsinBotones()
        Using f As New Form With {.Text = "Ventas", .Width = 300, .Height = 200}
            Dim marco As New yFormularios With {.Formulario = f, .FondoTitulo = Color.Maroon}
            marco.BordeFormulario()
            Assert.Equal(FormBorderStyle.None, f.FormBorderStyle)
            Assert.Equal(" Ventas", Hijo(f, "lbTitulo").Text)
            Assert.Equal(Color.Maroon, Hijo(f, "lbTitulo").BackColor)
            ' yFormularios keeps the title at the width less 2 even with buttons, placing close 28
            ' from the right edge and minimise 28 further left.
            Assert.Equal({298, 272, 244}, {Hijo(f, "lbTitulo").Width, Hijo(f, "BotonCerrar").Left, Hijo(f, "BotonMinimizar").Left})
            f.Show()
            f.Pulsar("X")
            Assert.True(f.IsDisposed)
        End Using
        Using f As New Form With {.Width = 300, .Height = 200}
            Dim marco As New yFormularios With {.Formulario = f}
            marco.BordeFormulario(True, False)
            Assert.Equal(272, Hijo(f, "BotonCerrar").Left)
            Assert.Null(Hijo(f, "BotonMinimizar"))
            ' x 295 on a 300-wide form lies within the resize band of the right edge.
            marco.RedimensionaInicio(Raton(295, 100))
            Assert.Same(Cursors.SizeWE, f.Cursor)
        End Using
        Using f As New Form
            Dim marco As New yFormularios With {.Formulario = f}
            marco.BordeFormulario(False, False)
            Assert.Empty(f.Controls.OfType(Of Button))
        End Using
    End Sub

    <Fact>
    Public Sub BordeFormularioMDIocupaElAreaDeTrabajo()
        Dim area As Rectangle = SystemInformation.WorkingArea
        Using f As New Form With {.IsMdiContainer = True, .Width = 500, .Height = 400, .Left = 50, .Top = 60}
            Dim cerrar As New Button With {.Width = 75, .Height = 23, .Visible = False}
            Dim minimizar As New Button With {.Width = 29, .Height = 23, .Visible = False}
            f.Controls.AddRange({cerrar, minimizar})
            Call New deFormularios().BordeFormularioMDI(f, cerrar, minimizar)
            Assert.Equal(FormBorderStyle.None, f.FormBorderStyle)
            ' The MDI frame moves to 0,0 and takes the working area's size, whatever its earlier
            ' bounds were.
            Assert.Equal(New Rectangle(0, 0, area.Width, area.Height), f.Bounds)
            ' The close button is resized from 75 to 29 wide and placed 34 from the right, and
            ' minimise goes another 34 to its left; both become visible once the form is shown.
            Assert.Equal(New Rectangle(area.Width - 34, 1, 29, 23), cerrar.Bounds)
            Assert.Equal(New Rectangle(area.Width - 68, 1, 29, 23), minimizar.Bounds)
            f.Show()
            Assert.True(cerrar.Visible AndAlso minimizar.Visible)
        End Using
    End Sub
End Class
