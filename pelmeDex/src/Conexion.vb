Public Class Conexion

	Private frmInicio As frmSplash
	Private mvPedirForzoso As Boolean = False
	Private mvPrograma, mvLogotipo As String
	Private mvEtiquetaSplash As Windows.Forms.Label

	''' <summary>
	''' SQLConfigDataSource takes a request code (1 adds a data source, 3 removes one) and
	''' attributes as "key=value" pairs, each ending in Chr(0).
	''' </summary>
	Private Declare Function SQLConfigDataSource Lib "ODBCCP32.DLL" _
	(hwndParent As Integer, fRequest As Integer, _
	lpszDriver As String, lpszAttributes As Byte()) As Integer


    Private Enum Direcs As Byte
        CLASSES_ROOT
        CURRENT_USER
        LOCAL_MACHINE
        USERS
        CURRENT_CONFIG
    End Enum

    ''' <summary>
    ''' CreateSubKey opens the key, or creates it when missing; Nothing is written as an empty
    ''' value. An error from SetValue is ignored and the key is still closed.
    ''' </summary>
    Private Sub GrabarCadena(ByVal stRuta As String, ByVal stValorRegistro As String, ByVal stDato As String, Optional ByVal byDireccion As Direcs = Direcs.CURRENT_USER)
        Dim rkRegistro As Microsoft.Win32.RegistryKey = Nothing

        If byDireccion = Direcs.CLASSES_ROOT Then
            rkRegistro = Microsoft.Win32.Registry.ClassesRoot.CreateSubKey(stRuta)
        ElseIf byDireccion = Direcs.CURRENT_USER Then
            rkRegistro = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(stRuta)
        ElseIf byDireccion = Direcs.LOCAL_MACHINE Then
            rkRegistro = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(stRuta)
        ElseIf byDireccion = Direcs.USERS Then
            rkRegistro = Microsoft.Win32.Registry.Users.CreateSubKey(stRuta)
        Else
            rkRegistro = Microsoft.Win32.Registry.CurrentConfig.CreateSubKey(stRuta)
        End If

        Try
            'Aquí añadimos los objetos.
            rkRegistro.SetValue(stValorRegistro, stDato & "")
        Catch ex As Exception

        End Try

        rkRegistro.Close()
    End Sub

    Public ReadOnly Property EtiquetaSplash() As Windows.Forms.Label
        Get
            Return mvEtiquetaSplash
        End Get
    End Property

	Public WriteOnly Property Logotipo() As String
		Set(value As String)
			mvLogotipo = value
		End Set
	End Property

	Public WriteOnly Property NombrePrograma() As String
		Set(value As String)
			mvPrograma = value
		End Set
	End Property

	Public WriteOnly Property PedirForzosoDatosConex() As Boolean
		Set(value As Boolean)
			mvPedirForzoso = value
		End Set
	End Property


	Public Sub CerrarSplash()
		Try
			frmInicio.Close()
		Catch ex As Exception
		End Try
	End Sub


	''' <summary>
	''' Reads the encrypted INI settings and writes them to the ODBC registry key. It then loops
	''' until the database opens or the user cancels the connection dialog. Returns True only when
	''' AbrirBdD succeeded.
	''' </summary>
	Public Function Conectar(ByRef deBdD As BasesDD, ByVal stElINI As String) As Boolean
		Dim blConectado As Boolean = False 'declaramos variables
		Dim deINI As New DeINIs
		Dim stSeccion As String = "Conexión"
		Dim deCriptografia As Criptografia
		deCriptografia = New Criptografia
		Dim stBdD As String
		Dim stGuardado As String

		With deBdD
			'aqui recuperamos los datos del INI
			stBdD = deCriptografia.Desencripta(deINI.LeeIni(stSeccion, "Base de datos a usar", stElINI)) 'Por si tuviera otro nombre guardado
			' The INI name replaces cMiBase only when present; otherwise the caller's default
			' database name stays.
			If stBdD <> Nothing Then .cMiBase = stBdD
			.cRuta = deCriptografia.Desencripta(deINI.LeeIni(stSeccion, "Ruta", stElINI))
			' Val gives 0 for a missing or non-numeric port.
			.cPuerto = Val(deCriptografia.Desencripta(deINI.LeeIni(stSeccion, "Puerto", stElINI)))
			.cUsuario = deCriptografia.Desencripta(deINI.LeeIni(stSeccion, "Usuario", stElINI))
			.cPassword = deCriptografia.Desencripta(deINI.LeeIni(stSeccion, "Contraseña", stElINI))
			' "DATO VACIO" is the stored marker for an empty password and is turned back into
			' Nothing.
			If .cPassword = "DATO VACIO" Then
				.cPassword = Nothing
			End If

			' The registry is written from the INI values before any connection attempt, even when
			' the dialog is forced.
			GuardaEnODBCs(deBdD)

			' The saved server is kept so a forced prompt can still offer it. Clearing cRuta makes
			' the first iteration open the dialog.
			stGuardado = .cRuta
			If mvPedirForzoso = True Then
				.cRuta = Nothing
			End If

			Do While True
				If .cRuta = Nothing Then 'Aquí pedimos los datos de conexión si no está guardada la ruta de conexión
					'se grabaran los datos que no esten guardados al conectarnos

					'Este es el formulario de pedir datos de conexión que pide nombres del servidor entre otros
					Dim frmDatos As New frmDatosDeConexion

					' Restored before the dialog opens so the form shows the saved server rather
					' than an empty field.
					If mvPedirForzoso = True Then .cRuta = stGuardado 'La restauramos si ya no pedimos el dato forzoso

					frmDatos.lblPrograma.Text = mvPrograma
					frmDatos.deBdD = deBdD
					frmDatos.blEntrando = True
					frmDatos.stElIni = stElINI

					frmDatos.ShowDialog()

					If frmDatos.blContinuar = False Then
						'Quiere decir que se hizo clic en cancelar y entonces no graba nada
						Exit Do
					Else
						'Quiere decir que se hizo clic en continuar
						frmDatos.Close()
					End If

				Else

                    Dim dbCon As New Odbc.OdbcConnection
                    frmInicio = New frmSplash
                    mvEtiquetaSplash = frmInicio.Label1
                    frmInicio.lblPrograma.Text = mvPrograma
                    frmInicio.Label1.Text = "Intentando conectar al servidor..."
                    frmInicio.Show()

                    If deBdD.AbrirConexion(dbCon, deBdD, True) Then
                        Dim i As Integer
                        ' Two passes. When the database is missing, the first pass creates it and
                        ' the second finds and opens it. If creation fails, the loop ends with
                        ' blConectado still False.
                        For i = 1 To 2

                            If deBdD.HayBaseDD(dbCon, deBdD.cMiBase) Then
                                blConectado = deBdD.AbrirBdD(dbCon, deBdD, Nothing, False)
                                Exit For
                            Else
                                ' Backticks inside the name are doubled so the name stays one
                                ' backtick-quoted MySQL identifier.
                                If Not deBdD.EjecutarSQL(deBdD, "CREATE DATABASE `" & Replace(deBdD.cMiBase, "`", "``") & "`", False) Then
                                    MsgBox("No se puede crear la base de datos " & deBdD.cMiBase, MsgBoxStyle.Critical, "Alerta")
                                End If
                            End If

                        Next

                    Else
                        CerrarSplash()
                    End If

                    ' dbCon is closed on every path; only blConectado carries the result out of
                    ' the pass.
                    deBdD.CerrarBdD(dbCon)

                    If blConectado Then
                        ' The splash stays open on success; CerrarSplash or PedirUsuario closes it
                        ' later.
                        frmInicio.Label1.Text = "Verificando base de datos y tablas..."
                        frmInicio.Refresh()
                        Exit Do
                    Else
                        ' Clearing the server sends the next iteration to the connection dialog,
                        ' so a failed attempt always asks again; that pass makes a new splash.
                        CerrarSplash()
                        .cRuta = Nothing
                    End If

				End If

			Loop

		End With
		'todo listo


		deCriptografia = Nothing	'Despejamos las variables
		deINI = Nothing
		Return (blConectado)
	End Function

	''' <summary>
	''' Removes the data source and then adds it again, so the new entry holds only the current
	''' settings. The database is always datos1, whatever cMiBase holds.
	''' </summary>
	Public Sub CrearODBCparaPZ(ByVal sDsnName As String, deBdD As BasesDD)
		Dim lngRet As Integer

		Dim sDriver As String
		Dim sAttributes As String
		Dim sDescription As String


		sDescription = "MySQL ODBC 3.51 TEST DSN"
		sDriver = "MySQL ODBC 3.51 Driver"

		sAttributes = "DSN=" & sDsnName & Chr(0)
		sAttributes = sAttributes & "Server=" & deBdD.cRuta & Chr(0)
		sAttributes = sAttributes & "Description=" & sDescription & Chr(0)

		'Remove the ODBC data source.
		lngRet = SQLConfigDataSource(0, 3, sDriver, System.Text.Encoding.UTF8.GetBytes(sAttributes & Chr(0)))


		sAttributes = "DSN=" & sDsnName & Chr(0)
		sAttributes = sAttributes & "Server=" & deBdD.cRuta & Chr(0)
		sAttributes = sAttributes & "Description=" & sDescription & Chr(0)
		sAttributes = sAttributes & "Database=datos1" & Chr(0)
		sAttributes = sAttributes & "User=" & deBdD.cUsuario & Chr(0)
		sAttributes = sAttributes & "Port=" & deBdD.cPuerto & Chr(0)
		sAttributes = sAttributes & "Password=" & deBdD.cPassword & Chr(0)
		sAttributes = sAttributes & "Trusted_Connection=True" & Chr(0)

		'Add the ODBC data source.
		lngRet = SQLConfigDataSource(0, 1, sDriver, System.Text.Encoding.UTF8.GetBytes(sAttributes & Chr(0)))

	End Sub

	''' <summary>
	''' A path without the ODBC.INI prefix gets it added, so "midsn" becomes
	''' "Software\ODBC\ODBC.INI\midsn". Values go under the current user hive; the password
	''' goes encrypted, as in the INI.
	''' </summary>
	Public Sub GuardaEnODBCs(ByVal deBdD As BasesDD, Optional ByVal stRuta As String = "Software\ODBC\ODBC.INI\myodbc3-test")
		'deBdD  / Sistema de Base de datos
		'stRuta / Ruta de dónde guardaremos los datos

		'Validamos la ruta
		If InStr(stRuta, "Software\ODBC\ODBC.INI\") = 0 Then
			stRuta = "Software\ODBC\ODBC.INI\" & stRuta
		End If

		GrabarCadena(stRuta, "SERVER", deBdD.cRuta)
		GrabarCadena(stRuta, "DATABASE", deBdD.cMiBase)
		GrabarCadena(stRuta, "UID", deBdD.cUsuario)
		GrabarCadena(stRuta, "PWD", New Criptografia().Encripta(deBdD.cPassword))
		GrabarCadena(stRuta, "PORT", deBdD.cPuerto)

	End Sub


	''' <summary>
	''' Login succeeds only if the dialog leaves deAux.objUsuario set. objUsers is late-bound and
	''' must expose every member copied below.
	''' </summary>
	Public Function PedirUsuario(ByVal deBdD As BasesDD, ByRef deAux As AuxiliarUsuarios, ByRef objUsers As Object, Optional stUsuario As String = Nothing, Optional stPassword As String = Nothing) As Boolean

		Dim Conectado As Boolean = False

		objUsers.Usuario = Nothing
		deAux.objUsuario = Nothing


		Dim frmU As New frmLoginFlat

		CerrarSplash()

		If stUsuario <> Nothing Then
			frmU.UsernameTextBox.Text = stUsuario
			frmU.PasswordTextBox.Text = stPassword
		End If

		frmU.lblPrograma.Text = mvPrograma
		frmU.pbLogotipo = mvLogotipo

		frmU.deBdD = deBdD
		frmU.deAU = deAux

		frmU.ShowDialog()

		If deAux.objUsuario <> Nothing Then
			Conectado = True
			objUsers.Usuario = deAux.objUsuario
			objUsers.Nombre = deAux.objNombre
			objUsers.Password = deAux.objPassword
			objUsers.Modulos = deAux.objModulos
			objUsers.IdUsuario = deAux.objIdUsuario
			objUsers.ColorFondo = deAux.objColorFondo
			objUsers.FondoControles = deAux.objFondoControles
			objUsers.FormatoNormal = deAux.objFormatoNormal
			objUsers.MasDatos = deAux.objMasDatos
		End If

		Return Conectado


	End Function

	''' <summary>
	''' Finds the user's row in usuariosconectados, inserting one if none exists, then stamps the
	''' login data. The row Id is returned as Int16 for RegistraSalida.
	''' </summary>
	Public Function RegistraIngreso(ByVal deBdD As BasesDD, ByVal cnn As Odbc.OdbcConnection, ByVal Usuario As String, ByVal PlantillaFecha As String) As Int16
		'Esta funcion regitra la hora en que ingresa el usuario a sus diferentes actividades

		With deBdD

			If .AbrirBdD(cnn, deBdD, Nothing, True) Then
				Dim dbR As Odbc.OdbcDataReader = Nothing
				Dim blAgregado As Boolean = False

				Do While True
					' Backslashes are doubled because MySQL treats them as escapes in string
					' literals; quotes are doubled to stay inside the literal.
					If .AbrirConsulta(dbR, cnn, "usuariosconectados WHERE Usuario = '" & Replace(Replace(Usuario, "\", "\\"), "'", "''") & "' LIMIT 1", "Id") Then
						RegistraIngreso = dbR.Item("Id")
						Exit Do
					Else
						' A failed insert, or a row still not found after it, ends the search with Id 0.
						If blAgregado Then Exit Do
						deBdD.AgregaCampo("Usuario", Usuario, "'")
						blAgregado = .AgregarRegistro(cnn, "usuariosconectados")
						If Not blAgregado Then Exit Do
					End If
				Loop

				' The AgregaCampo calls must come before ActualizarRegistro, which writes the
				' fields they queued. The third argument is the quote character, Nothing for
				' numbers.
				If .AbrirBdD(cnn, deBdD, Nothing, True) Then
					Dim miequipo As New Equipo

					deBdD.AgregaCampo("Conectado", "1", Nothing)
					deBdD.AgregaCampo("FechaIngreso", Format(Now, PlantillaFecha), "'")
					deBdD.AgregaCampo("HoraIngreso", Format(Now, "HH:mm"), "'")
					deBdD.AgregaCampo("Equipo", My.Computer.Name.ToString, "'")
					deBdD.AgregaCampo("IP", miequipo.IPpublica, "'")

					.ActualizarRegistro(cnn, "usuariosconectados", "Id = " & RegistraIngreso.ToString)
					miequipo = Nothing
				End If

			End If

		End With


	End Function

	Public Sub RegistraSalida(ByVal deBdD As BasesDD, ByVal cnn As Odbc.OdbcConnection, ByVal shId As Int16, ByVal PlantillaFecha As String)

		'Esta funcion regitra la hora en que se sale o cierra el programa
		With deBdD

			If .AbrirBdD(cnn, deBdD, Nothing, True) Then

				deBdD.AgregaCampo("Conectado", "0", Nothing)
				deBdD.AgregaCampo("FechaSalida", Format(Now, PlantillaFecha), "'")
				deBdD.AgregaCampo("HoraSalida", Format(Now, "HH:mm"), "'")

				.ActualizarRegistro(cnn, "usuariosconectados", "Id = " & shId.ToString)

			End If

		End With

	End Sub

End Class
