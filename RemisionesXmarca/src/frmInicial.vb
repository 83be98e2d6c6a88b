''' <summary>
''' Main window: looks up a delivery note (TabPage1), shows its split by brand (TabPage2) and
''' generates the two new notes. TabPage3 shows the two brands.
''' </summary>
Public Class frmInicial
    ''' <summary>
    ''' Id of the user's row in usuariosconectados, given by RegistraIngreso; 0 until signed in.
    ''' </summary>
    Private shIdIngreso As Int16 = 0

    ''' <summary>
    ''' Name of the brand in marcas; Nothing when it is not there.
    ''' </summary>
    Private Function NombreMarca(ByVal IdMarca As Integer) As String
        Dim Comando As New Odbc.OdbcCommand("SELECT Marca FROM marcas WHERE Id = ?", cApp.cnn)
        Dim Dato As Object

        Comando.Parameters.AddWithValue("@Id", IdMarca)
        Dato = Comando.ExecuteScalar()
        Comando.Dispose()
        If Dato Is Nothing OrElse IsDBNull(Dato) Then Return Nothing
        Return Dato.ToString
    End Function

    Private Sub Buscar()
        Dim Neg As New CapaNegocio

        Neg.BuscarRemision(txtSerie.Text.Trim, CInt(jlVal(txtRemision.Text)))
        Neg = Nothing
    End Sub

    Private Sub Iniciar()
        Dim deInicial As New Inicial

        deInicial.Inicia()
        deInicial = Nothing
    End Sub

    ''' <summary>
    ''' Connects, signs the user in and reads the brands. Cancelling the connection dialog or the
    ''' sign-in closes the program.
    ''' </summary>
    Private Sub frmInicial_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim deConex As New Conexion
        Dim deAux As New AuxiliarUsuarios
        Dim elUsuario As New UsuarioActual

        deConex.NombrePrograma = "Remisiones por marca"
        ' Database offered by the connection dialog when the INI has none yet.
        deBdD.cMiBase = "remisiones"
        If Not deConex.Conectar(deBdD, stElINI) Then
            deConex.CerrarSplash()
            Me.Close()
            Exit Sub
        End If
        deBdD.AbrirBdD(cApp.cnn, deBdD)
        ' Foliaje's sales folios work on the program's connection.
        Utils.Foliaje.Conexion = cApp.cnn

        deAux.SiCreaUsuarioDefault(deBdD)
        If Not deConex.PedirUsuario(deBdD, deAux, elUsuario) Then
            Me.Close()
            Exit Sub
        End If
        cApp.ClaveUser = elUsuario.Usuario
        shIdIngreso = deConex.RegistraIngreso(deBdD, cApp.cnn, cApp.ClaveUser, cApp.FechasSQL)

        'Las marcas que se separan
        deBdD.IniciaDato("IdMarcaXfacturas", 1, "N", "Id de la marca que se factura", cApp.cnn)
        deBdD.IniciaDato("IdMarcaXtickets", 2, "N", "Id de la marca que se vende con ticket", cApp.cnn)
        cApp.IdMarcaXfacturas = CInt(deBdD.LeeDato("IdMarcaXfacturas", cApp.cnn))
        cApp.IdMarcaXtickets = CInt(deBdD.LeeDato("IdMarcaXtickets", cApp.cnn))
        txtConFactura.Text = NombreMarca(cApp.IdMarcaXfacturas)
        txtConTicket.Text = NombreMarca(cApp.IdMarcaXtickets)

        Me.Text = "Remisiones por marca - " & cApp.ClaveUser
        Iniciar()
        deConex = Nothing
        deAux = Nothing
    End Sub

    Private Sub frmInicial_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dim deConex As Conexion

        If shIdIngreso <> 0 Then
            deConex = New Conexion
            deConex.RegistraSalida(deBdD, cApp.cnn, shIdIngreso, cApp.FechasSQL)
            deConex = Nothing
        End If
        If cApp.cnn IsNot Nothing Then deBdD.CerrarBdD(cApp.cnn)
    End Sub

    Private Sub frmInicial_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        txtSerie.Focus()
    End Sub

    Private Sub txtSerie_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSerie.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then
            e.Handled = True
            txtRemision.Focus()
        End If
    End Sub

    Private Sub txtRemision_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtRemision.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then
            e.Handled = True
            Buscar()
        End If
    End Sub

    Private Sub btnBuscar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBuscar.Click
        Buscar()
    End Sub

    Private Sub btnVistaPrevia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVistaPrevia.Click
        Dim Neg As New CapaNegocio

        Neg.VistaPrevia()
        Neg = Nothing
    End Sub

    Private Sub btnContinuar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnContinuar.Click
        Iniciar()
    End Sub

    Private Sub btnGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGenerar.Click
        Dim Remis As New CapaNegRemisiones

        If Remis.GenerarRemisiones() Then
            Iniciar()
        End If
        Remis = Nothing
    End Sub
End Class
