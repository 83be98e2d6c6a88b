Imports System.Data.Odbc

''' <summary>
''' Login dialog opened by Conexion.PedirUsuario. deBdD and deAU must be set before it is shown;
''' on a right user and password deAU's obj* members are filled, otherwise objUsuario stays Nothing.
''' </summary>
Public Class frmLoginFlat
    Public deBdD As BasesDD
    Public deAU As AuxiliarUsuarios

    Public WriteOnly Property pbLogotipo() As String
        Set(ByVal value As String)
            If HayArchivo_(value) Then picLogotipo.Image = Image.FromFile(value)
        End Set
    End Property

    ''' <summary>
    ''' Checks the typed name and password against one row of usuarios; the dialog closes only on a
    ''' match, so a wrong entry leaves it open for another try.
    ''' </summary>
    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click
        Dim cnn As New OdbcConnection
        Dim drUsuario As OdbcDataReader = Nothing
        Dim blEntra As Boolean = False

        ' Only the name is trimmed; a blank or all-space name stops here, before any connection is
        ' opened.
        If UsernameTextBox.Text.Trim = Nothing Then
            MsgBox("Escriba el nombre del usuario", MsgBoxStyle.Exclamation, "Atención")
            UsernameTextBox.Focus()
            Exit Sub
        End If

        If deBdD.AbrirBdD(cnn, deBdD) Then
            ' The fields are read by name straight after this, so the deAU.Lee* expressions must
            ' give columns named Usuario, Nombre, Codigo, Modulos and MasDatos, and a True result
            ' must leave the reader on the found row.
            If deBdD.AbrirConsulta(drUsuario, cnn, "usuarios WHERE " & deAU.BusquedaUsuario(UsernameTextBox.Text.Trim), _
                                   "Id, " & deAU.LeeUsuario & ", " & deAU.LeeNombre & ", " & deAU.LeePassword & ", " & _
                                   deAU.LeeModulos & ", " & deAU.LeeMasDatos & ", ColorFondo, FondoControles, FormatoNormal") Then
                ' The typed password is compared untrimmed; in EntradaTests "supervisor" is
                ' refused where "SUPERVISOR" enters.
                If drUsuario("Codigo").ToString = PasswordTextBox.Text Then
                    With deAU
                        .objIdUsuario = drUsuario("Id")
                        .objUsuario = drUsuario("Usuario").ToString
                        .objNombre = drUsuario("Nombre").ToString
                        .objPassword = drUsuario("Codigo").ToString
                        .objModulos = drUsuario("Modulos").ToString
                        .objMasDatos = drUsuario("MasDatos").ToString
                        ' Val gives 0 for empty or non-numeric text, and so for a NULL field; for
                        ' FormatoNormal, any non-zero number means True.
                        .objColorFondo = Val(drUsuario("ColorFondo").ToString)
                        .objFondoControles = Val(drUsuario("FondoControles").ToString)
                        .objFormatoNormal = Val(drUsuario("FormatoNormal").ToString) <> 0
                    End With
                    blEntra = True
                End If
            End If
        End If
        ' Reached on every path, including when opening failed or no user matched.
        deBdD.CerrarBdD(cnn)

        If blEntra Then
            Me.Close()
        Else
            MsgBox("El usuario o la contraseña no son correctos", MsgBoxStyle.Critical, "Acceso denegado")
            PasswordTextBox.Focus()
            PasswordTextBox.SelectAll()
        End If
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
End Class
