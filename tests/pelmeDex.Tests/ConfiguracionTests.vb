''' <summary>
''' Exercises the configuration store and the module tree against a test database, and xUnit builds
''' a new instance for each test, so every test gets its own connection with empty configuracion and
''' modulos tables. IniciaDato creates typed keys, LeeDato converts each value by its stored type
''' letter, and GrabaDato updates keys that already exist. ArbolCargado fills modulos and has
''' TreeModulos build a checkbox tree. CadenaModulos turns the checks into a string of S and N, and
''' NodoCheck, wired to AfterCheck, enforces the parent/child checking rules.
''' </summary>
Public Class ConfiguracionTests
    Implements IDisposable

    ''' <summary>
    ''' The same BasesDD helper opens and closes the connection and does every read and write below.
    ''' </summary>
    Private ReadOnly deBdD As BasesDD = NuevaBdD()
    Private ReadOnly cnn As OdbcConnection

    ''' <summary>
    ''' The schema is loaded before the DELETE runs, because the statement needs both tables to
    ''' exist.
    ''' </summary>
    Public Sub New()
        cnn = AbrirPruebas(deBdD)
        CargarEsquema(cnn)
        EjecutarGuion(cnn, "DELETE FROM configuracion; DELETE FROM modulos")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        deBdD.CerrarBdD(cnn)
    End Sub

    <Fact>
    Public Sub DatosGuardadosEnLaTablaPorTipo()
        ' IniciaDato takes a key, a value, a type letter and a description, and it only adds a key
        ' that is absent.
        deBdD.IniciaDato("nombre", "Tienda", "C", "Nombre comercial", cnn)
        ' Keys match without regard to case, so NOMBRE finds the row stored as nombre; the value
        ' and the description stay as they were, as the reads below show.
        deBdD.IniciaDato("NOMBRE", "Otra", "C", "No la reemplaza", cnn)
        deBdD.IniciaDato("IVA", 16, "N", "Tasa", cnn)
        deBdD.IniciaDato("CIERRE", #12/31/2026#, "F", "Fecha", cnn)
        ' A date-typed key given text that is not a date reads back as Nothing.
        deBdD.IniciaDato("SINFECHA", "nada", "F", "Fecha vacía", cnn)
        deBdD.IniciaDato("ACTIVO", True, "L", "Lógico", cnn)
        ' Type R accepts either "r,g,b" or a color name, and the type letter is also accepted in
        ' lower case.
        deBdD.IniciaDato("FONDO", "255,0,0", "R", "Color", cnn)
        deBdD.IniciaDato("LETRAS", "Navy", "R", "Color por nombre", cnn)
        deBdD.IniciaDato("BORDE", "0,0,255", "r", "Tipo en minúscula", cnn)
        deBdD.IniciaDato("SERIE", "A", "S", "Serie", cnn)

        ' LeeDato converts by the stored type: N gives a Double (16 becomes 16.0), F a Date, L a
        ' Boolean, R a Color, and C and S the text. A fourth argument True returns the description
        ' instead of the value.
        Assert.Equal("Tienda", deBdD.LeeDato("NOMBRE", cnn))
        Assert.Equal("Nombre comercial", deBdD.LeeDato("NOMBRE", cnn, , True))
        Assert.Equal(16.0, deBdD.LeeDato("IVA", cnn))
        Assert.Equal(#12/31/2026#, deBdD.LeeDato("CIERRE", cnn))
        Assert.Null(deBdD.LeeDato("SINFECHA", cnn))
        Assert.Equal(True, deBdD.LeeDato("ACTIVO", cnn))
        Assert.Equal(Color.FromArgb(255, 0, 0), deBdD.LeeDato("FONDO", cnn))
        Assert.Equal(Color.Navy, deBdD.LeeDato("LETRAS", cnn))
        Assert.Equal(Color.FromArgb(0, 0, 255), deBdD.LeeDato("BORDE", cnn))
        Assert.Equal("A", deBdD.LeeDato("SERIE", cnn))
        ' An unknown key reads as False, not Nothing.
        Assert.Equal(False, deBdD.LeeDato("NO_EXISTE", cnn))

        ' GrabaDato replaces only the value, so later reads still convert by the original type.
        deBdD.GrabaDato("NOMBRE", "Sucursal", cnn)
        deBdD.GrabaDato("IVA", 8, cnn)
        deBdD.GrabaDato("ACTIVO", False, cnn)
        deBdD.GrabaDato("CIERRE", #1/15/2027#, cnn)
        deBdD.GrabaDato("FONDO", "0,128,0", cnn)
        deBdD.GrabaDato("SERIE", "B", cnn)
        ' Writing to an unknown key returns Nothing.
        Assert.Null(deBdD.GrabaDato("NO_EXISTE", "x", cnn))
        Assert.Equal("Sucursal", deBdD.LeeDato("NOMBRE", cnn))
        Assert.Equal(8.0, deBdD.LeeDato("IVA", cnn))
        Assert.Equal(False, deBdD.LeeDato("ACTIVO", cnn))
        Assert.Equal(#1/15/2027#, deBdD.LeeDato("CIERRE", cnn))
        Assert.Equal(Color.FromArgb(0, 128, 0), deBdD.LeeDato("FONDO", cnn))
        Assert.Equal("B", deBdD.LeeDato("SERIE", cnn))
    End Sub

    ''' <summary>
    ''' Rows are inserted in display order and Nivel gives the depth: Ventas (1) holds Remisiones
    ''' (2), which holds Dividir (3); Facturas (2) sits under Ventas, and Compras (1) is top level.
    ''' Here each Acceso equals the row position, so the k-th character of the string governs the
    ''' k-th module.
    ''' </summary>
    Private Function ArbolCargado(ByVal stModulos As String) As TreeView
        EjecutarGuion(cnn, "INSERT INTO modulos (Modulo, Nivel, Acceso, Nombre) VALUES " &
                      "(10, 1, 1, 'Ventas'), (11, 2, 2, 'Remisiones'), (12, 3, 3, 'Dividir'), " &
                      "(13, 2, 4, 'Facturas'), (20, 1, 5, 'Compras')")
        Dim trv As New TreeView With {.CheckBoxes = True}
        Dim arbol As New TreeModulos
        arbol.CargarModulos(trv, stModulos, deBdD)
        Return trv
    End Function

    <Fact>
    Public Sub ArbolDeModulosConSusAccesos()
        ' "SSNNS" checks Ventas, Remisiones and Compras and leaves Dividir and Facturas unchecked.
        Dim trv As TreeView = ArbolCargado("SSNNS")
        Assert.Equal({"Ventas", "Compras"}, trv.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
        Dim ventas As TreeNode = trv.Nodes(0)
        Assert.Equal({"Remisiones", "Facturas"}, ventas.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
        Assert.Equal("Dividir", ventas.Nodes(0).Nodes(0).Text)
        Assert.True(ventas.Checked)
        Assert.True(ventas.Nodes(0).Checked)
        Assert.False(ventas.Nodes(0).Nodes(0).Checked)
        Assert.False(ventas.Nodes(1).Checked)
        Assert.True(trv.Nodes(1).Checked)
        ' CadenaModulos turns the checks back into the same string, starting from "NNNNN".
        Assert.Equal("SSNNS", New TreeModulos().CadenaModulos(trv, "NNNNN"))
    End Sub

    <Fact>
    Public Sub ReglasAlMarcarYAlGuardarLosModulos()
        Dim trv As TreeView = ArbolCargado("NNNNN")
        Dim arbol As New TreeModulos
        Dim stModulos As String = "NNNNN"
        ' NodoCheck runs after every change to a check and applies the parent/child rules to the
        ' tree.
        AddHandler trv.AfterCheck, Sub(s, e) arbol.NodoCheck(e, trv, stModulos)
        Dim ventas As TreeNode = trv.Nodes(0)
        ' A child under an unchecked parent is turned back
        ventas.Nodes(0).Checked = True
        Assert.False(ventas.Nodes(0).Checked)
        ' Checking a parent checks its whole subtree, unchecking clears it
        ventas.Checked = True
        Assert.True(ventas.Nodes(0).Nodes(0).Checked AndAlso ventas.Nodes(1).Checked)
        ' With the whole Ventas subtree checked, positions 1 to 4 become S and Compras stays N.
        Assert.Equal("SSSSN", arbol.CadenaModulos(trv, "NNNNN"))
        ventas.Nodes(0).Checked = False
        Assert.False(ventas.Nodes(0).Nodes(0).Checked)
        ' A checked child is saved as N while an ancestor is unchecked; other positions stay
        RemoveHandler trv.AfterCheck, Nothing
        ' After Remisiones and Dividir are unchecked, the result is Ventas S, Remisiones N,
        ' Dividir N, Facturas S, Compras N. The sixth character has no module and is copied from
        ' the starting string.
        Assert.Equal("SNNSNX", arbol.CadenaModulos(trv, "NNNNNX"))
    End Sub
End Class
