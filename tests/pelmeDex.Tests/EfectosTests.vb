Imports System.Drawing.Drawing2D

Public Class EfectosTests
    <Fact>
    Public Sub UnaVentanaConBordesRedondeados()
        Using f As New Form With {.FormBorderStyle = FormBorderStyle.None, .Width = 200, .Height = 100}
            ' A 200 by 100 region with 40 by 40 rounded corners: the centre and the top edge at x
            ' 20 are inside, the corner pixels (1,1) and (198,98) are cut off, and (250,50) lies
            ' past the width.
            f.Region = New Efectos().RedondearBordes(200, 100, 40, 40)
            Assert.True(f.Region.IsVisible(100, 50))
            Assert.True(f.Region.IsVisible(20, 1))
            Assert.False(f.Region.IsVisible(1, 1))
            Assert.False(f.Region.IsVisible(198, 98))
            Assert.False(f.Region.IsVisible(250, 50))
        End Using
    End Sub

    <Fact>
    Public Sub ColorDeFondoMDIpintaElClienteYlaVentana()
        Using f As New Form With {.IsMdiContainer = True}
            Dim boton As New Button With {.BackColor = Color.Red}
            f.Controls.Add(boton)
            Call New Efectos().ColorDeFondoMDI(f, Color.Teal)
            ' Both the MdiClient and the form itself take the colour, while a child button keeps
            ' its own red.
            Assert.Equal(Color.Teal, f.Controls.OfType(Of MdiClient).Single.BackColor)
            Assert.Equal(Color.Teal, f.BackColor)
            Assert.Equal(Color.Red, boton.BackColor)
        End Using
    End Sub

    <Fact>
    Public Sub DegradadoPintaDeUnColorAlOtro()
        ' The Graphics belongs to whoever raised Paint (a transparent label over a MsgBoxJL paints
        ' through the form's Paint), so it stays usable afterwards.
        Using bmp As New Bitmap(100, 50), g As Graphics = Graphics.FromImage(bmp)
            Dim estado = g.Save()
            Dim e As New PaintEventArgs(g, New Rectangle(0, 0, 100, 50))
            Call New Efectos().Degradado(New Panel With {.Width = 100, .Height = 50}, e, Color.Red, Color.Blue, LinearGradientMode.Horizontal)
            ' Horizontal mode runs from red at the left to blue at the right; x 0 is not sampled
            ' for the gradient because the leftmost column comes out Navy.
            Assert.True(bmp.GetPixel(3, 25).R > 200 AndAlso bmp.GetPixel(3, 25).B < 50)
            Assert.True(bmp.GetPixel(96, 25).B > 200 AndAlso bmp.GetPixel(96, 25).R < 50)
            Assert.Equal(Color.Navy.ToArgb, bmp.GetPixel(0, 25).ToArgb)
            ' Restoring the state saved before the call and then filling a corner checks that
            ' drawing on g still lands where expected.
            g.Restore(estado)
            g.FillRectangle(Brushes.Lime, 0, 0, 5, 5)
            Assert.Equal(Color.Lime.ToArgb, bmp.GetPixel(2, 2).ToArgb)
        End Using
        ' Something without Width and Height paints nothing and raises nothing.
        Using bmp As New Bitmap(10, 10), g As Graphics = Graphics.FromImage(bmp)
            ' A string is passed where a control would go; a new Bitmap starts transparent, so
            ' alpha 0 at the centre means nothing was drawn.
            Call New Efectos().Degradado("texto", New PaintEventArgs(g, New Rectangle(0, 0, 10, 10)), Color.Red, Color.Blue, LinearGradientMode.Vertical)
            Assert.Equal(0, bmp.GetPixel(5, 5).A)
        End Using
    End Sub
End Class
