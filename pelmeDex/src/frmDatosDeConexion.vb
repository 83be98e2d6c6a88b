Imports System.Data.Odbc
Public Class frmDatosDeConexion
    ''' <summary>
    ''' Read by Load to set btnFin's visibility and by Button1_Click to decide whether saving always
    ''' closes the form.
    ''' </summary>
    Public blEntrando As Boolean
    ''' <summary>
    ''' Set to False by btnFin and when a changed server needs a restart, so whoever opened the form
    ''' can read the outcome after it closes.
    ''' </summary>
    Public blContinuar As Boolean = True
    ''' <summary>
    ''' Must be assigned before the form loads, because Load reads its fields straight away;
    ''' PasarAqui writes the edited values back into it.
    ''' </summary>
    Public deBdD As BasesDD
    ''' <summary>
    ''' The INI file path handed to every EscribeIni call when the settings are saved.
    ''' </summary>
    Public stElIni As String

    Private Sub frmDatosDeConexion_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim lblMarco As Label

        ' A bordered label one pixel inside the form's edges gives it a visible frame, and it is
        ' added after the designer's controls.
        lblMarco = New Label
        With lblMarco
            .Top = 1
            .Left = 1
            .Width = Me.Width - 2
            .Height = Me.Height - 2
            .BackColor = Me.BackColor
            .BorderStyle = BorderStyle.FixedSingle
        End With
        Me.Controls.Add(lblMarco)
        With Me
            ' Each Tag keeps the value the field loaded with; only txtServidor.Tag is compared
            ' later, to detect a server change.
            txtServidor.Tag = deBdD.cRuta
            txtUsuario.Tag = deBdD.cUsuario
            txtPassword.Tag = deBdD.cPassword
            txtPuerto.Tag = deBdD.cPuerto
            txtBaseDD.Tag = deBdD.cMiBase
            txtServidor.Text = deBdD.cRuta
            txtUsuario.Text = deBdD.cUsuario
            txtPassword.Text = deBdD.cPassword
            txtPuerto.Text = deBdD.cPuerto
            txtBaseDD.Text = deBdD.cMiBase
        End With
        btnFin.Visible = blEntrando

    End Sub
    ''' <summary>
    ''' Creates a Controles helper on each key press and passes the event and the optional template
    ''' string to it.
    ''' </summary>
    Private Sub jlEnter(ByVal e As System.Windows.Forms.KeyPressEventArgs, Optional ByVal stPlantilla As String = "")
        Dim Cont As Controles

        Cont = New Controles
        Cont.jlEnter(e, stPlantilla)
        Cont = Nothing
    End Sub
    ''' <summary>
    ''' Copies the trimmed text box values into deBdD; both buttons call it after validation so that
    ''' saving and testing use the edited values.
    ''' </summary>
    Private Sub PasarAqui()
        deBdD.cRuta = txtServidor.Text.Trim
        deBdD.cUsuario = txtUsuario.Text.Trim
        deBdD.cPassword = txtPassword.Text.Trim
        deBdD.cPuerto = txtPuerto.Text.Trim
        deBdD.cMiBase = txtBaseDD.Text.Trim

    End Sub

    Private Sub Teclas(ByVal KeyCode As Integer)
        Dim CT As Controles

        CT = New Controles
        CT.Teclas(KeyCode)
        CT = Nothing
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim jlcn As Conexion
        Dim stSeccion As String
        Dim jlINI As DeINIs
        Dim elCrypto As Criptografia

        ' Continuar focuses the first invalid field and returns False, so nothing is written
        ' unless every required field is filled.
        If Continuar() = True Then
            jlINI = New DeINIs
            stSeccion = "Conexión"
            elCrypto = New Criptografia
            Call PasarAqui()
            jlINI.EscribeIni(stSeccion, "Ruta", elCrypto.Encripta(deBdD.cRuta), stElIni)
            jlINI.EscribeIni(stSeccion, "Usuario", elCrypto.Encripta(deBdD.cUsuario), stElIni)
            ' An empty password is saved as the encrypted text "DATO VACIO" rather than as an
            ' empty value.
            jlINI.EscribeIni(stSeccion, "Contraseña", elCrypto.Encripta(IIf(deBdD.cPassword.Trim = Nothing, "DATO VACIO", deBdD.cPassword)), stElIni)
            jlINI.EscribeIni(stSeccion, "Puerto", elCrypto.Encripta(deBdD.cPuerto.ToString), stElIni)
            jlINI.EscribeIni(stSeccion, "Base de datos a usar", elCrypto.Encripta(deBdD.cMiBase), stElIni)
            jlcn = New Conexion
            jlcn.GuardaEnODBCs(deBdD, "Software\ODBC\ODBC.INI\myodbc3-test")
            ' On first entry, saving always closes the form; otherwise it closes only if the
            ' server is unchanged.
            If blEntrando Then
                Me.Close()
            Else
                If txtServidor.Tag = deBdD.cRuta Then
                    Me.Close()
                Else
                    MsgBox("Es necesario reiniciar este programa para que los cambios surtan efecto", MsgBoxStyle.Information, "El programa se cerrará")
                    blContinuar = False
                End If
            End If
            jlcn = Nothing
            elCrypto = Nothing
            jlINI = Nothing
        End If
    End Sub

    Private Sub txtServidor_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtServidor.KeyDown
        Call Teclas(e.KeyCode)
    End Sub

    Private Sub txtServidor_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtServidor.KeyPress
        Call jlEnter(e)
    End Sub

    Private Sub txtUsuario_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtUsuario.KeyDown
        Call Teclas(e.KeyCode)
    End Sub

    Private Sub txtUsuario_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtUsuario.KeyPress
        Call jlEnter(e)
    End Sub

    Private Sub txtPassword_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPassword.KeyDown
        Call Teclas(e.KeyCode)
    End Sub

    Private Sub txtPassword_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPassword.KeyPress
        Call jlEnter(e)
    End Sub

    Private Sub txtPuerto_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPuerto.KeyDown
        Call Teclas(e.KeyCode)
    End Sub

    Private Sub txtPuerto_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPuerto.KeyPress
        ' The port field is the only one that passes "9" as the template to Controles.jlEnter.
        Call jlEnter(e, "9")
    End Sub

    Private Sub frmDatosDeConexion_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Focus is set in Shown because the control has to be visible for the focus to take.
        txtServidor.Focus()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim jlcn As Conexion
        Dim baseabierta As Boolean
        Dim elodbc As OdbcConnection

        If Continuar() = True Then
            elodbc = New OdbcConnection
            jlcn = New Conexion
            Call PasarAqui()
            ' The ODBC entry is written with no database name, and the PasarAqui call that follows
            ' restores cMiBase from txtBaseDD.
            deBdD.cMiBase = Nothing
            jlcn.GuardaEnODBCs(deBdD, "Software\ODBC\ODBC.INI\myodbc3-test")
            PasarAqui()
            If deBdD.AbrirConexion(elodbc, deBdD, False) Then
                Dim intento As Integer
                ' Two passes: if the database is missing, the first pass tries CREATE and the
                ' second checks again. Example: missing database, CREATE succeeds, then pass 2
                ' finds and opens it. If CREATE fails, the message appears only on pass 1 and
                ' baseabierta stays False.
                For intento = 1 To 2
                    If deBdD.HayBaseDD(elodbc, deBdD.cMiBase) Then
                        baseabierta = deBdD.AbrirBdD(elodbc, deBdD, deBdD.cMiBase, False)
                        Exit For
                    Else
                        ' Backticks in the name are doubled so it stays one quoted identifier,
                        ' e.g. a`b becomes `a``b`.
                        If deBdD.EjecutarSQL(deBdD, "CREATE DATABASE IF NOT EXISTS `" & Replace(deBdD.cMiBase, "`", "``") & "`", False) = False Then
                            If intento < 2 Then
                                MsgBox("No se puede crear la base de datos " & deBdD.cMiBase & "; la causa puede ser por falta de permisos del usuario." & vbCrLf & "Intente crearla por otros medios.", MsgBoxStyle.Critical, "Alerta")
                            End If
                        End If
                    End If
                Next
            Else
                baseabierta = False
            End If
            ' The connection is closed whether or not the open succeeded, before the result is
            ' reported.
            Call deBdD.CerrarBdD(elodbc)
            If baseabierta Then
                MsgBox("Conexión correcta al servidor indicado", MsgBoxStyle.Information, "Atención")
            Else
                MsgBox("No es posible conectar al servidor", MsgBoxStyle.Exclamation, "Error")
            End If
            jlcn = Nothing
        End If
    End Sub

    Private Sub btnFin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFin.Click
        ' Marks the session as abandoned before closing, so the caller can tell that the user
        ' quit.
        blContinuar = False
        Me.Close()
    End Sub

    Private Sub txtBaseDD_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtBaseDD.KeyDown
        Call Teclas(e.KeyCode)
    End Sub

    Private Sub txtBaseDD_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBaseDD.KeyPress
        Call jlEnter(e, "¡")
    End Sub

    ''' <summary>
    ''' Fields are checked in screen order and only the first failure gets a beep and focus. The
    ''' port passes through Val, so "3306x" gives 3306 and is accepted, while "" or "abc" gives 0
    ''' and is rejected.
    ''' </summary>
    Private Function Continuar() As Boolean
        Continuar = True
        If txtServidor.Text.Trim = Nothing Then
            Beep()
            txtServidor.Focus()
            Continuar = False
        ElseIf txtUsuario.Text.Trim = Nothing Then
            Beep()
            txtUsuario.Focus()
            Continuar = False
        ElseIf txtBaseDD.Text.Trim = Nothing Then
            Beep()
            txtBaseDD.Focus()
            Continuar = False
        ElseIf CLng(Val(txtPuerto.Text)) = 0 Then
            Beep()
            txtPuerto.Focus()
            Continuar = False
        End If
    End Function
End Class
