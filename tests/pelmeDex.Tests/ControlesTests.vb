Imports System.ComponentModel
Imports System.Globalization
Imports System.Threading

Public Class ControlesTests
    ''' <summary>A TextBox whose focus, key and validation events the test can raise.</summary>
    Public Class Caja
        Inherits TextBox
        Public Sub Entrar()
            OnGotFocus(EventArgs.Empty)
        End Sub
        ''' <summary>
        ''' The args are returned so the test can read the KeyChar or Handled value that the
        ''' attached handlers left.
        ''' </summary>
        Public Function Teclear(ByVal c As Char) As KeyPressEventArgs
            Dim e As New KeyPressEventArgs(c)
            OnKeyPress(e)
            Return e
        End Function
        ''' <summary>
        ''' Returns True when a Validating handler cancelled the event.
        ''' </summary>
        Public Function Rechaza() As Boolean
            Dim e As New CancelEventArgs
            OnValidating(e)
            Return e.Cancel
        End Function
        Public Sub Salir()
            OnLostFocus(EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>Runs the check under the program's culture (day before month).</summary>
    Private Shared Sub EnEspañol(ByVal accion As Action)
        ' The culture is restored in Finally, so a failed assertion cannot leave es-MX on the
        ' thread for other tests.
        Dim previa As CultureInfo = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo("es-MX")
        Try
            accion()
        Finally
            Thread.CurrentThread.CurrentCulture = previa
        End Try
    End Sub

    Private Shared Function Tecla(ByVal c As Char, ByVal stPlantilla As String) As KeyPressEventArgs
        Dim e As New KeyPressEventArgs(c)
        ' jlEnter changes the KeyPressEventArgs in place, and returning them exposes the KeyChar
        ' and Handled values it set.
        Call New Controles().jlEnter(e, stPlantilla)
        Return e
    End Function

    <Fact>
    Public Sub CajasDeCapturaValidanYformatean()
        EnEspañol(
            Sub()
                Using importe As New Caja With {.Name = "txtImporte"}, nombre As New Caja With {.Name = "txtNombre"}, libre As New Caja With {.Name = "txtNota"}
                    Dim comun As New ComunDeControles
                    comun.FondoNormal = Color.White
                    comun.FondoGotFocus = Color.Yellow
                    ' Template "9" is numeric and displays with the format "#,##0.00". Template
                    ' "!" upper-cases, and a box created with no arguments has neither.
                    comun.Crear(importe, "9", False, "#,##0.00")
                    comun.Crear(nombre, "!", False)
                    comun.Crear(libre)
                    ' Crear applies FondoNormal at once, and gaining focus switches the box to
                    ' FondoGotFocus.
                    Assert.Equal(Color.White, importe.BackColor)

                    importe.Entrar()
                    Assert.Equal(Color.Yellow, importe.BackColor)
                    ' In the numeric box a letter becomes Escape (27).
                    Assert.Equal(ChrW(27), importe.Teclear("x"c).KeyChar)
                    importe.Text = "0"
                    ' A zero amount fails validation, while "$1234.5" passes, so a currency sign
                    ' is tolerated.
                    Assert.True(importe.Rechaza())
                    importe.Text = "$1234.5"
                    Assert.False(importe.Rechaza())
                    importe.Salir()
                    ' Leaving the box applies the format under es-MX, so 1234.5 becomes
                    ' "1,234.50", and the background returns to normal.
                    Assert.Equal("1,234.50", importe.Text)
                    Assert.Equal(Color.White, importe.BackColor)

                    nombre.Entrar()
                    ' Template "!" upper-cases each key as it is typed.
                    Assert.Equal("A"c, nombre.Teclear("a"c).KeyChar)
                    nombre.Text = "   "
                    ' Blank text fails validation, and a disabled box is not validated at all.
                    Assert.True(nombre.Rechaza())
                    nombre.Enabled = False
                    Assert.False(nombre.Rechaza())
                    nombre.Enabled = True
                    nombre.Text = "juan"
                    Assert.False(nombre.Rechaza())
                    nombre.Salir()
                    ' The upper-casing acts on keystrokes, so text set through Text is not
                    ' rewritten on leaving.
                    Assert.Equal("juan", nombre.Text)

                    libre.Entrar()
                    ' A box without a template accepts empty text.
                    Assert.False(libre.Rechaza())
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub JlEnterAplicaLasPlantillas()
        ' Enter is swallowed and sent on as Tab (SendKeys needs an active window, which Xvfb lacks).
        Assert.True(Tecla(ChrW(13), "9").Handled)
        ' "!" upper-cases and "¡" lower-cases. Both templates swallow the backslash, and an
        ' apostrophe becomes a double quote with or without "¡".
        Assert.Equal("A"c, Tecla("a"c, "!").KeyChar)
        Assert.True(Tecla("\"c, "!").Handled)
        Assert.Equal("ñ"c, Tecla("Ñ"c, "¡").KeyChar)
        Assert.True(Tecla("\"c, "¡").Handled)
        Assert.Equal(""""c, Tecla("'"c, "").KeyChar)
        Assert.Equal(""""c, Tecla("'"c, "¡").KeyChar)
        ' Templates 9 (numbers) and T (times) turn any other key into Escape.
        For Each c As Char In "0123456789.-:x" & ChrW(8)
            Assert.Equal(If("x:".Contains(c), ChrW(27), c), Tecla(c, "9").KeyChar)
            Assert.Equal(If("x-".Contains(c), ChrW(27), c), Tecla(c, "T").KeyChar)
        Next
        ' With an empty template an ordinary letter is left unhandled.
        Assert.False(Tecla("x"c, "").Handled)
    End Sub

    <Fact>
    Public Sub UnaFechaSeMuestraFormateadaYseEditaConMascara()
        EnEspañol(
            Sub()
                Using mke As New MaskedTextBox("00/00/0000")
                    ' The mask keeps only the digits, so the box shows 05/03/2024.
                    mke.Text = "05032024"
                    Dim c As New Controles
                    ' The second argument is skipped and the third is the display format. Under
                    ' es-MX the day comes first, so 05 is the day and 03 the month; the mask is
                    ' cleared and the text becomes 2024-03-05.
                    c.ValidaMaskEdit(mke, , "yyyy-MM-dd")
                    Assert.Equal("", mke.Mask)
                    Assert.Equal("2024-03-05", mke.Text)
                    ' ResaltaMaskEdit restores the edit mask and shows the date day-first again
                    ' for editing.
                    c.ResaltaMaskEdit(mke)
                    Assert.Equal("00/00/0000", mke.Mask)
                    Assert.Equal("05/03/2024", mke.Text)

                    mke.Text = "99999999"
                    ' 99/99/9999 is not a date, so the mask given as the second argument is
                    ' applied and the text is cleared, leaving only literals and spaces.
                    c.ValidaMaskEdit(mke, "00-00-0000")
                    Assert.Equal("00-00-0000", mke.Mask)
                    Assert.Equal("", mke.Text.Replace("-", "").Trim)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub NumerarDGVponeElNumeroEnCadaFila()
        Using dgv As New DataGridView With {.AllowUserToAddRows = False}
            dgv.Columns.Add("a", "A")
            ' With AllowUserToAddRows set to False the grid has no new-row placeholder, so exactly
            ' three rows get numbered.
            dgv.Rows.Add(3)
            Call New Controles().NumerarDGV(dgv)
            ' NumerarDGV writes 1-based row numbers as text into each row header.
            Assert.Equal({"1", "2", "3"}, dgv.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.HeaderCell.Value)).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub LosAnchosDeColumnasSeGuardanYseRecuperan()
        Dim stCarpeta As String = CarpetaNueva()
        Try
            Dim stIni As String = Path.Combine(stCarpeta, "columnas.ini")
            Dim c As New Controles
            Using dgv As New DataGridView With {.Name = "dgvVentas"}
                dgv.Columns.Add("a", "A")
                dgv.Columns.Add("b", "B")
                ' Index 0 saves the first column, and -1 saves the row-header width.
                c.GrabaTamañoColumnaDGV("frmVentas", dgv, 0, 150, stIni)
                c.GrabaTamañoColumnaDGV("frmVentas", dgv, -1, 60, stIni)
            End Using
            Using dgv As New DataGridView With {.Name = "dgvVentas"}
                dgv.Columns.Add("a", "A")
                dgv.Columns.Add("b", "B")
                ' This width is never saved to the file, which shows that the column keeps its own
                ' width.
                dgv.Columns(1).Width = 90
                ' Widths are stored under the section "form - grid" with the key "Columna n".
                c.LeerTamañosDGV("frmVentas", dgv, stIni)
                Assert.Equal(150, dgv.Columns(0).Width)
                Assert.Equal(60, dgv.RowHeadersWidth)
                Assert.Equal(90, dgv.Columns(1).Width)
            End Using
            ' A column without a saved width keeps its own, which is then saved.
            Assert.Equal("90", New DeINIs().LeeIni("frmVentas - dgvVentas", "Columna 1", stIni))
        Finally
            ' The temporary folder is removed even when an assertion fails.
            Directory.Delete(stCarpeta, True)
        End Try
    End Sub
End Class
