Imports System.Runtime.CompilerServices

''' <summary>
''' Runs RemisionesXmarca as its users do: the program's own frmInicial (the default instance the
''' CapaNeg classes use) shown on a database and INI made by the test, its dialogs answered here.
''' </summary>
Public Module Programa
    Public Const BaseDelPrograma As String = "remisiones_pruebas"

    ''' <summary>
    ''' Two brands (1 invoiced, 2 on tickets), two products and the note A100 of client C01: two
    ''' BEB-1 at 125.28 (IEPS 8, IVA 16: net 100) and three DUL-2 at 50 with no taxes.
    ''' </summary>
    Public Const Ejemplo As String =
        "REPLACE INTO marcas (Id, Marca) VALUES (1, 'CON FACTURA'), (2, 'CON TICKET');" &
        "INSERT INTO productos (Clave, Marca, IVA, ImpuestoAd, Existencia, Precio1, Costo, CostoProm) VALUES " &
        "('BEB-1', 1, 16, 8, 10, 125.28, 80, 80), ('DUL-2', 2, 0, 0, 20, 50, 30, 30);" &
        "INSERT INTO remisiones (Id, Serie, Factura, Cliente, Fecha, Vence, Nombre, RFC, Subtotal, IVA, ImpuestoAd, Saldo) " &
        "VALUES (1, 'A', 100, 'C01', '2024-03-01', '2024-03-31', 'TIENDA LA ESQUINA', 'TLE010101AA1', 350, 34.56, 16, 400.56);" &
        "INSERT INTO remisionesdetalle (Id, Partida, Producto, Descripcion, Cantidad, PrecioNeto) VALUES " &
        "(1, 1, 'BEB-1', 'REFRESCO', 2, 125.28), (1, 2, 'DUL-2', 'DULCE', 3, 50)"

    ''' <summary>
    ''' Makes the database afresh with the program's schema and the script given; returns it open.
    ''' </summary>
    Public Function BaseNueva(Optional ByVal stDatos As String = Ejemplo, Optional ByVal stBase As String = BaseDelPrograma) As OdbcConnection
        Dim deAdmin As BasesDD = NuevaBdD(stBase)
        deAdmin.EjecutarSQL(deAdmin, "DROP DATABASE IF EXISTS " & stBase, False)
        Dim cnn As OdbcConnection = AbrirPruebas(deAdmin)
        CargarEsquema(cnn)
        EjecutarGuion(cnn, stDatos)
        Return cnn
    End Function

    ''' <summary>
    ''' Points the program (Modulo.stElINI) at an INI in a new folder; with a database, the INI holds
    ''' the connection as the dialog's Grabar writes it (encrypted), so no dialog is shown.
    ''' </summary>
    Public Function IniNuevo(Optional ByVal stBase As String = Nothing) As String
        Modulo.stElINI = Path.Combine(CarpetaNueva(), "RemisionesXmarca.ini")
        If stBase IsNot Nothing Then
            Dim ini As New DeINIs, cr As New Criptografia
            For Each par In {({"Ruta", "localhost"}), ({"Usuario", "pelme"}), ({"Contraseña", "pelme"}), ({"Puerto", "3306"}), ({"Base de datos a usar", stBase})}
                ini.EscribeIni("Conexión", par(0), cr.Encripta(par(1)), Modulo.stElINI)
            Next
        End If
        Return Modulo.stElINI
    End Function

    ''' <summary>
    ''' Starts the program: shows frmInicial, whose Load connects and asks for the user; the
    ''' sign-in is answered with SUPERVISOR unless the test answers it itself.
    ''' </summary>
    Public Function Arrancar(Optional ByVal blEntrar As Boolean = True) As frmInicial
        If blEntrar Then
            Esperar("frmLoginFlat", Sub(f)
                                        f.Poner("UsernameTextBox", "SUPERVISOR")
                                        f.Poner("PasswordTextBox", "SUPERVISOR")
                                        f.Pulsar("OK")
                                    End Sub)
        End If
        Dim frm As frmInicial = Global.RemisionesXmarca.My.MyProject.Forms.frmInicial
        frm.Show()
        Return frm
    End Function

    ''' <summary>
    ''' Closes the program's window (and with it the sign-out) if it is still open.
    ''' </summary>
    Public Sub Cerrar(ByVal frm As Form)
        If frm IsNot Nothing AndAlso Not frm.IsDisposed Then
            frm.Close()
            frm.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Responder for one dialog of that type (or whose texts hold stCual), leaving alone the other
    ''' forms open meanwhile (the main window).
    ''' </summary>
    Public Function Esperar(ByVal stCual As String, ByVal accion As Action(Of Form)) As List(Of Form)
        Return Responder(accion, 1, stCual)
    End Function

    ''' <summary>
    ''' Runs accion answering every message it shows with the first of the buttons named there is
    ''' (a message without them is closed); returns the texts of the messages in order.
    ''' </summary>
    Public Function Contestar(ByVal accion As Action, ByVal ParamArray botones() As String) As List(Of String)
        Dim previas As New List(Of Form)(Application.OpenForms.Cast(Of Form))
        Dim textos As New List(Of String)
        Dim reloj As New Timer With {.Interval = 150}
        AddHandler reloj.Tick, Sub()
                                   For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList()
                                       If frm.Visible AndAlso Not previas.Contains(frm) Then
                                           previas.Add(frm)
                                           textos.Add(frm.Textos())
                                           Dim boton = frm.Controls.OfType(Of Button).FirstOrDefault(Function(b) botones.Contains(b.Text))
                                           If boton Is Nothing Then frm.Close() Else boton.PerformClick()
                                           Exit For
                                       End If
                                   Next
                               End Sub
        reloj.Start()
        Try
            accion()
        Finally
            reloj.Stop()
            reloj.Dispose()
        End Try
        Return textos
    End Function

    <Extension()>
    Public Sub Poner(ByVal frm As Form, ByVal stControl As String, ByVal stTexto As String)
        frm.Controls.Find(stControl, True).Single().Text = stTexto
    End Sub

    ''' <summary>
    ''' Types the text in the box and presses Enter in it.
    ''' </summary>
    <Extension()>
    Public Sub Teclear(ByVal txt As TextBox, ByVal stTexto As String)
        txt.Text = stTexto
        GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
            Invoke(txt, {New KeyPressEventArgs(ChrW(Keys.Enter))})
    End Sub

    <Extension()>
    Public Function Texto(ByVal frm As Form, ByVal stControl As String) As String
        Return frm.Controls.Find(stControl, True).Single().Text
    End Function

    ''' <summary>
    ''' A row of a query as "value|value|...", decimals without trailing zeros, to compare at once.
    ''' </summary>
    Public Function Filas(ByVal cnn As OdbcConnection, ByVal stSQL As String) As String
        Using cmd As New OdbcCommand(stSQL, cnn), dr = cmd.ExecuteReader()
            Dim lista As New List(Of String)
            Do While dr.Read()
                lista.Add(String.Join("|", Enumerable.Range(0, dr.FieldCount).Select(
                    Function(i) If(TypeOf dr(i) Is Decimal, CDec(dr(i)).ToString("0.####"), dr(i).ToString()))))
            Loop
            Return String.Join(" / ", lista)
        End Using
    End Function
End Module
