Option Strict Off
Option Explicit On

Imports System.Data.Odbc
Imports System.IO

Public Class AuxiliarUsuarios

#Region "Para encriptar"
    Dim mvCodecUsuario As String = "963"
    Dim mvCodecNombre As String = "369"
    Dim mvCodecPassword As String = "693"
    Dim mvCodecModulos As String = "936"

#End Region

#Region " Variables Miembro "
    Dim mvUsuario As String
    Dim mvPassword As String
    Dim mvModulos As String
    Dim mvNombre As String
    Dim mvMasDatos As String

#End Region

#Region " Declaraciones para el registro"
    ''' <summary>
    ''' Fills the new file with 1200 bytes, each the low byte of its position XORed with a random
    ''' value from 0 to 254, so fields written later sit among filler. The stream is opened and
    ''' closed here and the parameter is ByVal, so the caller's variable is untouched and the caller
    ''' must reopen the file before writing fields.
    ''' </summary>
    Private Sub CrearArchivo(ByVal fsArch As FileStream, ByVal Archivote As String)
        'Crea un archivo de acceso electrónico

        Dim Cont As Short
        Dim Aleatorio As New System.Random
        fsArch = New FileStream(Archivote, FileMode.Create)

        For Cont = 0 To 1199 Step 1
            Dim Llave As Integer = Aleatorio.Next(0, 255)
            fsArch.WriteByte(CByte((Cont Mod 256) Xor Llave))
        Next

        fsArch.Close()
    End Sub

    ''' <summary>
    ''' Turns the first byCuantos bytes into characters with Chr and trims the ends. For example,
    ''' bytes 65, 66, 32 with a count of 3 give "AB".
    ''' </summary>
    Private Function Encadenar(ByVal LosBytes() As Byte, ByVal byCuantos As Byte) As String
        Dim Cuenta As Byte
        Dim Cadena As String

        Cadena = vbNullString

        For Cuenta = 0 To byCuantos - 1 Step 1
            Cadena = Cadena & Chr(LosBytes(Cuenta))
        Next

        Return Cadena.Trim
    End Function

    ''' <summary>
    ''' Copies each character code of stCadena into the buffer, then writes that many bytes at
    ''' ElOffset from the file start. The string must be no longer than the buffer.
    ''' </summary>
    Private Sub GrabaCadena(ByVal fsArch As FileStream, ByVal stCadena As String, ByVal LosBytes() As Byte, ByVal ElOffset As Short)
        Dim byCuenta As Byte
        For byCuenta = 1 To Len(stCadena) Step 1
            LosBytes(byCuenta - 1) = Asc(Mid(stCadena, byCuenta, 1))
        Next
        fsArch.Seek(ElOffset, SeekOrigin.Begin)
        fsArch.Write(LosBytes, 0, Len(stCadena))
    End Sub

    ''' <summary>
    ''' lnOffset is the index in the buffer, not the file position, which the caller sets with Seek
    ''' first. Any read exception is caught here, so the caller judges the result only by the
    ''' decoded text.
    ''' </summary>
    Private Sub LeerBytes(ByVal fsArch As FileStream, ByVal lnOffset As Integer, ByVal byCuantos As Byte, ByRef LosBytes() As Byte)
        Try
            fsArch.Read(LosBytes, lnOffset, CInt(byCuantos))
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Propiedades"
    ''' <summary>
    ''' The four Codec setters replace the per-column keys. Every Escribe, Lee and Campo member
    ''' reads them when called, so they must be set before building expressions, and a column must
    ''' be written and read with the same key.
    ''' </summary>
    Public WriteOnly Property CodecModulos() As String
        Set(ByVal vData As String)
            mvCodecModulos = vData
        End Set
    End Property

    Public WriteOnly Property CodecNombre() As String
        Set(ByVal vData As String)
            mvCodecNombre = vData
        End Set
    End Property

    Public WriteOnly Property CodecPassword() As String
        Set(ByVal vData As String)
            mvCodecPassword = vData
        End Set
    End Property

    Public WriteOnly Property CodecUsuario() As String
        Set(ByVal vData As String)
            mvCodecUsuario = vData
        End Set
    End Property
#End Region


    ''' <summary>
    ''' Default member of the class. It encodes with the user key, which matches LeeMasDatos and
    ''' CampoMasDatos, so the MasDatos column round-trips.
    ''' </summary>
    Default Public ReadOnly Property EscribeMasDatos(ByVal ValorParaElCampo As String) As String
        Get
            Return RetornoEscribe(ValorParaElCampo, mvCodecUsuario)
        End Get
    End Property

    Public ReadOnly Property EscribeModulos(ByVal ValorParaElCampo As String) As String
        Get
            Return RetornoEscribe(ValorParaElCampo, mvCodecModulos)
        End Get
    End Property

    Public ReadOnly Property EscribeNombre(ByVal ValorParaElCampo As String) As String
        Get
            Return RetornoEscribe(ValorParaElCampo, mvCodecNombre)
        End Get
    End Property

    Public ReadOnly Property EscribePassword(ByVal ValorParaElCampo As String) As String
        Get
            Return RetornoEscribe(ValorParaElCampo, mvCodecPassword)
        End Get
    End Property

    Public ReadOnly Property EscribeUsuario(ByVal ValorParaElCampo As String) As String
        Get
            Return RetornoEscribe(ValorParaElCampo, mvCodecUsuario)
        End Get
    End Property

#Region "para leer"
    ''' <summary>
    ''' Doubles backslashes and single quotes so a value stays inside its quoted SQL literal. For
    ''' example, O'Hara becomes O''Hara and a\b becomes a\\b.
    ''' </summary>
    Private Function Comillas(ByVal Texto As String) As String
        'Escapa el texto para ponerlo entre comillas simples en la consulta
        Return Replace(Replace(Texto, "\", "\\"), "'", "''")
    End Function

    ''' <summary>
    ''' Builds an SQL expression instead of encoding in .NET. For example, "ANA" becomes
    ''' ENCODE('ANA','&lt;key&gt;'), with the key taken from the current codec field.
    ''' </summary>
    Private Function RetornoEscribe(ByVal Valor As String, ByVal ElCodec As String) As String
        Return "ENCODE('" & Comillas(Valor) & "','" & Comillas(ElCodec) & "')"
    End Function

    ''' <summary>
    ''' Produces DECODE(Campo,'&lt;key&gt;'). With blComoAS it becomes
    ''' CAST(DECODE(Nombre,'&lt;key&gt;') AS CHAR) AS Nombre, which fits a select list and keeps the
    ''' column name. Without it, the bare expression suits a WHERE clause. Campo is inserted
    ''' unescaped, so it must be a column name.
    ''' </summary>
    Private Function RetornoLee(ByVal Campo As String, ByVal ElCodec As String, ByVal blComoAS As Boolean) As String
        Dim salida As String

        salida = "DECODE(" & Campo & ",'" & Comillas(ElCodec) & "')"

        If blComoAS Then salida = "CAST(" & salida & " AS CHAR) AS " & Campo

        Return salida
    End Function
    Public ReadOnly Property LeeMasDatos() As String
        Get
            Return RetornoLee("MasDatos", mvCodecUsuario, True)
        End Get
    End Property

    Public ReadOnly Property LeeModulos() As String
        Get
            Return RetornoLee("Modulos", mvCodecModulos, True)
        End Get
    End Property

    Public ReadOnly Property LeeNombre() As String
        Get
            Return RetornoLee("Nombre", mvCodecNombre, True)
        End Get
    End Property

    Public ReadOnly Property LeePassword() As String
        Get
            ' The password column is named Codigo, not Password.
            Return RetornoLee("Codigo", mvCodecPassword, True)
        End Get
    End Property

    Public ReadOnly Property LeeUsuario() As String
        Get
            Return RetornoLee("Usuario", mvCodecUsuario, True)
        End Get
    End Property
#End Region
    ''' <summary>
    ''' The obj properties only hold values for the caller. The Escribe, Lee and Campo builders
    ''' never use them.
    ''' </summary>
    Public Property objMasDatos() As String
        Get
            objMasDatos = mvMasDatos
        End Get
        Set(ByVal Value As String)
            mvMasDatos = Value
        End Set
    End Property

    Public Property objUsuario() As String
        Get
            objUsuario = mvUsuario
        End Get
        Set(ByVal Value As String)
            mvUsuario = Value
        End Set
    End Property

    Public Property objPassword() As String
        Get
            objPassword = mvPassword
        End Get
        Set(ByVal Value As String)
            mvPassword = Value
        End Set
    End Property

    Private mvIdUsuario As Integer
    Public Property objIdUsuario() As Integer
        Get
            objIdUsuario = mvIdUsuario
        End Get
        Set(ByVal Value As Integer)
            mvIdUsuario = Value
        End Set
    End Property

    Public Property objModulos() As String
        Get
            objModulos = mvModulos
        End Get
        Set(ByVal Value As String)
            mvModulos = Value
        End Set
    End Property

    Public Property objNombre() As String
        Get
            objNombre = mvNombre
        End Get
        Set(ByVal Value As String)
            mvNombre = Value
        End Set
    End Property

#Region "Para las preferencias"
    ''' <summary>
    ''' Display preferences kept with the user. Nothing in this class reads them.
    ''' </summary>
    Private mvColorFondo As Integer
    Public Property objColorFondo() As Integer
        Get
            objColorFondo = mvColorFondo
        End Get
        Set(ByVal Value As Integer)
            mvColorFondo = Value
        End Set
    End Property

    Private mvFondoControles As Integer
    Public Property objFondoControles() As Integer
        Get
            objFondoControles = mvFondoControles
        End Get
        Set(ByVal Value As Integer)
            mvFondoControles = Value
        End Set
    End Property

    Private mvFormatoNormal As Boolean
    Public Property objFormatoNormal() As Boolean
        Get
            objFormatoNormal = mvFormatoNormal
        End Get
        Set(ByVal Value As Boolean)
            mvFormatoNormal = Value
        End Set
    End Property

#End Region

    Public Sub New()
        MyBase.New()

    End Sub

    ''' <summary>
    ''' The return codes are listed below. The ByRef outputs start as Nothing, and only the
    ''' successful path fills Usuario and Contraseña. The file layout holds, by offset, expiry (72,
    ''' 11 chars), header (189, 27), user (288, 20), password (387, 20) and drive serial (486, 8),
    ''' matching CrearAccesoElectronico.
    ''' </summary>
    Public Function AccesoElectronico(ByVal Archivo As String, ByRef Usuario As String, ByRef Contraseña As String, ByRef Vencimiento As String, ByRef SerieUnidad As String) As Byte
        '0. todo bien
        '1. no hay archivo de acceso
        '2. el archivo no es el correcto en el campo LORVIREX
        '3. el archivo parece estar dañado
        '4. la fecha de vencimiento no es una fecha valida
        '5. la licencia ha vencido

        Dim Retorno As Byte = 1
        Dim Unidades() As DriveInfo
        Dim Unidad As DriveInfo
        Dim Letra, Dispositivo, Serie, Book As String
        Dim EquipoAlfa As Equipo
        Dim LosBytes() As Byte
        Dim fsArch As FileStream


        ' Each drive is tried in order. Retorno stays 1 when no ready drive holds the file.
        Unidades = DriveInfo.GetDrives
        EquipoAlfa = New Equipo

        Usuario = Nothing
        Contraseña = Nothing
        SerieUnidad = Nothing
        Vencimiento = Nothing

        For Each Unidad In Unidades
            If Unidad.IsReady Then
                Letra = Left(Unidad.Name, 1)
                Dispositivo = Letra & ":\"
                ' The first drive holding the file decides the result. The Exit For below stops
                ' the search even when that file fails a check.
                If SuModulo.HayArchivo_(Dispositivo & Archivo) Then
                    'buscar la unidad
                    Serie = EquipoAlfa.SerieDD(Letra)

                    'aca se lee el archivo
                    fsArch = New FileStream(Dispositivo & Archivo, FileMode.Open)
                    ' Gives 51 bytes, enough for each 50-byte read. Each field then uses only its
                    ' leading characters.
                    ReDim LosBytes(50)


                    fsArch.Seek(189, SeekOrigin.Begin)
                    LeerBytes(fsArch, 0, 50, LosBytes)
                    Book = SuModulo.DEncriptar(Encadenar(LosBytes, 27), False, False)
                    ' The header must decode to the exact text written by CrearAccesoElectronico.
                    ' Otherwise the result is 2.
                    If Book = "Archivo de acceso, LORVIREX" Then

                        fsArch.Seek(486, SeekOrigin.Begin)
                        LeerBytes(fsArch, 0, 50, LosBytes)
                        Book = SuModulo.DEncriptar(Encadenar(LosBytes, 8), False, False)
                        ' A drive whose serial cannot be read matches no file: Nothing would equal an empty block.
                        If Serie <> Nothing AndAlso Book = Serie Then
                            ' Set before the date checks, so results 4 and 5 still report the
                            ' serial. Vencimiento likewise keeps the text that was read.
                            SerieUnidad = Serie

                            fsArch.Seek(72, SeekOrigin.Begin)
                            LeerBytes(fsArch, 0, 50, LosBytes)
                            Vencimiento = Trim(SuModulo.DEncriptar(Encadenar(LosBytes, 11), False, False))
                            ' IsDate and DateValue parse with the current culture, so the
                            ' "dd/MMM/yyyy" text written at creation must be readable under it.
                            If IsDate(Vencimiento) Then

                                ' DateValue gives midnight of the expiry day, so Now passes it
                                ' after midnight of that day. The last accepted day is therefore
                                ' the day before the stored date.
                                If Now <= DateValue(Vencimiento) Then
                                    Retorno = 0 'todo bien
                                    ' Ahora, a extraer los datos

                                    fsArch.Seek(288, SeekOrigin.Begin)
                                    LeerBytes(fsArch, 0, 50, LosBytes)
                                    ' The writer pads the user to 50 characters before encrypting,
                                    ' but only the first 20 bytes are read back here, then
                                    ' trimmed.
                                    Usuario = Trim(SuModulo.DEncriptar(Encadenar(LosBytes, 20), False, False))



                                    fsArch.Seek(387, SeekOrigin.Begin)
                                    LeerBytes(fsArch, 0, 50, LosBytes)
                                    Contraseña = Trim(SuModulo.DEncriptar(Encadenar(LosBytes, 20), False, False))

                                Else
                                    Retorno = 5
                                End If
                            Else
                                Retorno = 4 'no hay fecha de vencimiento
                            End If
                        Else
                            Retorno = 3 'parece dañado el archivo
                        End If
                    Else
                        Retorno = 2 'no la codificación esperada

                    End If

                    ' The file is closed on every path that opened it, before leaving the loop.
                    fsArch.Close()
                    Exit For

                End If
            End If
        Next

        Return Retorno
    End Function

    ''' <summary>
    ''' Gives a WHERE tail such as DECODE(Usuario,'&lt;key&gt;')='BOB' LIMIT 1, comparing the
    ''' decoded column to the escaped key.
    ''' </summary>
    Public Function BusquedaUsuario(ByVal ClaveUsuario As String) As String
        Return CampoUsuario() & "='" & Comillas(ClaveUsuario) & "' LIMIT 1"
    End Function

    ''' <summary>
    ''' The Campo functions return the bare DECODE expression without the CAST or alias, for use in
    ''' conditions and ordering.
    ''' </summary>
    Public Function CampoMasDatos() As String
        Return RetornoLee("MasDatos", mvCodecUsuario, False)
    End Function

    Public Function CampoModulos() As String
        Return RetornoLee("Modulos", mvCodecModulos, False)
    End Function

    Public Function CampoNombre() As String
        Return RetornoLee("Nombre", mvCodecNombre, False)
    End Function

    Public Function CampoPassword() As String
        Return RetornoLee("Codigo", mvCodecPassword, False)
    End Function

    Public Function CampoUsuario() As String
        Return RetornoLee("Usuario", mvCodecUsuario, False)
    End Function

    ''' <summary>
    ''' The file is first filled by CrearArchivo, then reopened. The encrypted fields are written at
    ''' the offsets AccesoElectronico reads, and the serial of the target drive is returned.
    ''' </summary>
    Public Function CrearAccesoElectronico(ByVal Archivo As String, ByVal Unidad As String, ByVal Usuario As String,
            ByVal Contraseña As String, ByVal Vence As Date) As String

        'Retorna el número de serie de la unidad USB
        Dim Letra As String
        Dim EquipoBlaguer As Equipo
        Dim fsArch As FileStream
        Dim LosBytes() As Byte
        Dim sTL As String

        ' Only the drive letter is used, so "E", "E:" and "E:\" all give E:\.
        Letra = Left(Unidad, 1)
        Unidad = Letra & ":\"
        EquipoBlaguer = New Equipo
        fsArch = Nothing

        ReDim LosBytes(50)

        CrearArchivo(fsArch, Unidad & Archivo)
        '50 espacios para el texto

        fsArch = New FileStream(Unidad & Archivo, FileMode.Open)

        ' Header text checked by AccesoElectronico at offset 189.
        sTL = SuModulo.DEncriptar("Archivo de acceso, LORVIREX", True, False)
        GrabaCadena(fsArch, sTL, LosBytes, 189)


        ' The serial is written unpadded, and the reader compares its first 8 decoded characters.
        Dim Serie As String = EquipoBlaguer.SerieDD(Letra)
        sTL = SuModulo.DEncriptar(Serie, True, False)
        GrabaCadena(fsArch, sTL, LosBytes, 486)

        sTL = SuModulo.DEncriptar(Usuario.PadRight(50), True, False)
        GrabaCadena(fsArch, sTL, LosBytes, 288)

        sTL = SuModulo.DEncriptar(Contraseña.PadRight(50), True, False)
        GrabaCadena(fsArch, sTL, LosBytes, 387)

        ' Stored as day, abbreviated month name and year, which AccesoElectronico parses back with
        ' IsDate.
        sTL = SuModulo.DEncriptar(Format(Vence, "dd/MMM/yyyy"), True, False)
        GrabaCadena(fsArch, sTL, LosBytes, 72)


        fsArch.Close()

        Return Serie
    End Function


    ''' <summary>
    ''' Seeds a default account only when the usuarios table reports no records. The connection is
    ''' closed even when opening fails.
    ''' </summary>
    Public Sub SiCreaUsuarioDefault(ByVal deBdD As BasesDD, Optional ByVal shNumeroModulos As Short = 500)

        Dim cnnUsuarios As New OdbcConnection
        Dim deAux As AuxiliarUsuarios
        With deBdD
            If .AbrirBdD(cnnUsuarios, deBdD) Then
                If .LastRec(cnnUsuarios, "usuarios") = 0 Then
                    ' A fresh instance is used, so the default codec keys apply here, not any set
                    ' on this object.
                    deAux = New AuxiliarUsuarios
                    With deBdD
                        .AgregaCampo("Usuario", deAux.EscribeUsuario("SUPERVISOR"), Nothing)
                        .AgregaCampo("Nombre", deAux.EscribeNombre("ADMINISTRADOR DEL SISTEMA"), Nothing)
                        .AgregaCampo("Codigo", deAux.EscribePassword("SUPERVISOR"), Nothing)

                        ' One "S" per module. For example, shNumeroModulos = 3 gives "SSS", and
                        ' the default makes 500.
                        Dim stCeros As String = New String("S", shNumeroModulos)

                        .AgregaCampo("Modulos", deAux.EscribeModulos(stCeros), Nothing)
                        ' MasDatos is written with the user key, consistent with how LeeMasDatos
                        ' reads it.
                        .AgregaCampo("MasDatos", deAux.EscribeUsuario(vbNullString), Nothing)

                        .AgregarRegistro(cnnUsuarios, "usuarios")
                    End With
                    deAux = Nothing
                End If
            End If

            .CerrarBdD(cnnUsuarios)
        End With


    End Sub

End Class
