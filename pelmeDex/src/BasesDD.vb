Option Strict Off
Option Explicit On

Imports System.Drawing
Imports System.IO
Imports System.Data
Imports System.Data.Odbc

''' <summary>
''' Keeps the connection settings (server or folder, port, user, password, database) plus a pending
''' list of field/value pairs, and builds ODBC connections, reads, inserts, updates and a key/value
''' configuration table from them. Most methods overwrite mvSentenciaSQL with the connection string
''' or SQL they last built, so SentenciaSQL reports whatever ran most recently. AgregaCampo fills
''' the field list; AgregarRegistro and ActualizarRegistro consume it and then empty it through
''' AddNewEdit.
''' </summary>
Public Class BasesDD
    ''' <summary>
    ''' Server host in AbrirBdD_ connection strings, but the folder holding the database file in
    ''' AbrirAccess, which permanently appends a directory separator to it.
    ''' </summary>
    Private mvarcRuta As String
    Private mvarcPuerto As Integer
    Private mvarcUsuario As String
    Private mvarcPassword As String
    Private mvarcMiBase As String

    ''' <summary>
    ''' One pending column assignment: Campo is the column name, and Valor is the text written into
    ''' the SQL after "=" or inside VALUES(...).
    ''' </summary>
    Public Structure Campos
        Dim Campo As String
        Dim Valor As String
        ' Value of a delimited field, passed as the parameter that Valor ("?") stands for
        Dim Parametro As String
    End Structure

    ''' <summary>
    ''' Kept in insertion order. ODBC binds "?" placeholders by position, so the parameters that the
    ''' loops add in this same order line up with the placeholders from left to right.
    ''' </summary>
    Private clnCampos As Collection
    ''' <summary>
    ''' Path of a flag file. When HayArchivo_ returns True for it, connection strings and
    ''' EjecutarSQL_ results are shown in message boxes.
    ''' </summary>
    Private mvArchivoBandera As String
    ''' <summary>
    ''' Last connection string or SQL text built by this instance, read back through SentenciaSQL.
    ''' </summary>
    Private mvSentenciaSQL As String

    ''' <summary>
    ''' Always creates a fresh OdbcConnection in BD, which is ByRef, so the caller gets the object
    ''' even when Open fails. The settings come from deConex, not from this instance. Returns False
    ''' on failure and shows the error only when blAvisarSiError is True.
    ''' </summary>
    Private Function AbrirBdD_(ByRef BD As Object, ByVal stBdD As String, ByVal deConex As BasesDD, _
                               Optional ByVal blAvisarSiError As Boolean = True) As Boolean
        Dim blAbrir As Boolean = True

        BD = New System.Data.Odbc.OdbcConnection

        ' An empty or Nothing name becomes "mysql". AbrirConexion passes Nothing, so it connects
        ' to that database.
        If stBdD = Nothing Then stBdD = "mysql"

        ' Built from deConex's properties. For example, cRuta "srv" and cPuerto 3306 yield
        ' "SERVER=srv;PORT=3306;" in the string.
        BD.ConnectionString = "Dsn=myodbc3-test;description=Driver 3.51.27;" & _
                              "SERVER=" & deConex.cRuta & ";" & _
                              "PORT=" & deConex.cPuerto.ToString & ";" & _
                              IIf(stBdD = Nothing, Nothing, "DATABASE=" & stBdD & ";") & _
                              "UID=" & deConex.cUsuario & ";" & _
                              "PWD=" & deConex.cPassword & ";" & _
                              "OPTION=18475"
        mvSentenciaSQL = BD.ConnectionString

        If HayArchivo_(mvArchivoBandera) Then MsgBox("Cadena de conexión" & vbCrLf & BD.ConnectionString)

        ' An exception from Open is absorbed here. The caller learns of the failure only through
        ' the False result, and BD still holds the unopened connection.
        Try
            BD.Open()
        Catch ex As Exception
            blAbrir = False
            If blAvisarSiError Then MsgBox("Ocurrió un error al tratar de conectar al servidor '" & deConex.cRuta & "'" & _
                                        IIf(stBdD = Nothing, Nothing, " o a la base de datos '" & stBdD & "'") & vbCrLf & _
                                        "Error: " & ex.Message, MsgBoxStyle.Critical, "Error")
        Finally

        End Try

        Return blAbrir
    End Function

    ''' <summary>
    ''' Unlike AbrirBdD, reads this instance's own fields and returns True or False typed as Object.
    ''' Uid and Pwd are added only when they are non-empty. A failure always shows a message.
    ''' </summary>
    Public Function AbrirAccess(ByRef BD As System.Data.Odbc.OdbcConnection) As Object
        Dim cnnConexion As String

        ' Makes DBQ a full path. For example, "C:\datos" with "base.mdb" gives
        ' "C:\datos\base.mdb". Because the separator is stored back into mvarcRuta, later calls
        ' don't add a second one.
        If Right(mvarcRuta, 1) <> IO.Path.DirectorySeparatorChar Then mvarcRuta = mvarcRuta & IO.Path.DirectorySeparatorChar

        cnnConexion = "Driver={Microsoft Access Driver (*.mdb, *.accdb)};DBQ=" & _
                      mvarcRuta & mvarcMiBase

        If mvarcUsuario <> Nothing Then cnnConexion = cnnConexion & ";Uid=" & mvarcUsuario

        If mvarcPassword <> Nothing Then cnnConexion = cnnConexion & ";Pwd=" & mvarcPassword

        cnnConexion = cnnConexion & ";"

        AbrirAccess = True

        BD = New System.Data.Odbc.OdbcConnection
        BD.ConnectionString = cnnConexion
        mvSentenciaSQL = BD.ConnectionString

        If HayArchivo_(mvArchivoBandera) Then MsgBox("Cadena de conexión" & vbCrLf & BD.ConnectionString)

        Try
            If BD.State = ConnectionState.Closed Then BD.Open()
        Catch ex As Exception
            AbrirAccess = False
            MsgBox("Ocurrió un error al tratar de conectar a la base de datos '" & mvarcMiBase & "'" & _
                   vbCrLf & "Error: " & ex.Message, MsgBoxStyle.Critical, "Error")
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Sets the flag-file path that HayArchivo_ is asked about before any diagnostic message box.
    ''' </summary>
    Public WriteOnly Property ArchivoBandera() As String
        Set(ByVal Value As String)
            mvArchivoBandera = Value
        End Set
    End Property

    ''' <summary>
    ''' With no stBdD, falls back to deConex.cMiBase. If that is also empty, AbrirBdD_ uses "mysql".
    ''' </summary>
    Public Function AbrirBdD(ByRef BD As Object, ByVal deConex As BasesDD, Optional ByVal stBdD As String = Nothing, _
                             Optional ByVal blAvisarSiError As Boolean = True) As Boolean
        If stBdD = Nothing Then stBdD = deConex.cMiBase

        AbrirBdD = AbrirBdD_(BD, stBdD, deConex, blAvisarSiError)
    End Function


    ''' <summary>
    ''' Turns stConsulta into a SELECT, fills dtSet under a DataTable named after the word that
    ''' follows FROM, and returns whether any row came back. The first row goes into dtRow only when
    ''' rows exist; otherwise the caller's dtRow is left as it was. blEnDataRow caps the result at
    ''' one row.
    ''' </summary>
    Private Function AbrirTablaDataRow_(ByRef dtAdapter As Object, ByRef dtSet As DataSet, _
                                    ByRef cnn As Object, ByVal stConsulta As String, _
                                    Optional ByVal stCampos As String = "*", _
                                    Optional ByRef dtRow As DataRow = Nothing, Optional blEnDataRow As Boolean = False) As Boolean
        Dim dtComando As Object = New System.Data.Odbc.OdbcCommand
        Dim stSQL As String

        dtAdapter = New System.Data.Odbc.OdbcDataAdapter

        Dim intPos As Short

        ' Any text that lacks "select " (case-insensitive) is treated as a table name plus
        ' optional clauses, and only its first word is lower-cased. For example, "Clientes WHERE
        ' Nombre='Ana'" becomes "SELECT * FROM clientes WHERE Nombre='Ana'".
        If InStr(LCase(stConsulta), "select ") = 0 Then
            intPos = InStr(stConsulta, Space(1))
            If intPos = 0 Then
                stConsulta = LCase(stConsulta)

            Else
                stConsulta = LCase(Left(stConsulta, intPos - 1)) & Mid(stConsulta, intPos)

            End If

            stSQL = "SELECT " & stCampos & " FROM " & stConsulta

        Else
            ' Esto hace que si el SQL envíado trae caracteres en mayúscula, no generará un error
            stSQL = stConsulta

        End If

        ' Only AbrirDataRow sets blEnDataRow. A query that already contains " limit" is left
        ' alone; otherwise "SELECT * FROM t WHERE x=1" becomes "... LIMIT 1".
        If blEnDataRow Then If InStr(LCase(stSQL), " limit") = 0 Then stSQL = stSQL & " LIMIT 1"

        ' La tabla conectada a la base de
        ' datos es la segunda cadena dentro
        ' de la cadena SQL, después de la
        ' palabra FROM
        intPos = InStr(LCase(stSQL), "from ")

        ' Holds the text after "from " up to the next space. For example, "SELECT a FROM pedidos
        ' WHERE b=1" gives "pedidos". Fill and the Tables lookup below must use this same name.
        Dim stTabla_ As String

        stTabla_ = Mid(stSQL, intPos + 5)
        intPos = InStr(stTabla_, Space(1))
        If intPos > 0 Then stTabla_ = Left(stTabla_, intPos - 1)

        ' Clear empties the rows of tables already in dtSet, so a refill doesn't add to the rows
        ' of an earlier call.
        dtSet.Clear()

        mvSentenciaSQL = stSQL

        dtComando.CommandText = stSQL
        dtComando.Connection = cnn

        dtAdapter.SelectCommand = dtComando
        dtAdapter.Fill(dtSet, stTabla_)

        ' Fill's return value is not used; success is judged by the row count of the named table.
        AbrirTablaDataRow_ = dtSet.Tables(stTabla_).Rows.Count > 0

        If AbrirTablaDataRow_ Then
            Try
                dtRow = dtSet.Tables(stTabla_).Rows(0)

            Catch ex As Exception

            End Try
        End If

    End Function

    ''' <summary>
    ''' Connects at server level. AbrirBdD_ receives Nothing and therefore opens "mysql".
    ''' </summary>
    Public Function AbrirConexion(ByRef BD As Object, ByVal deConex As BasesDD, Optional ByVal blAvisarSiError As Boolean = True) As Boolean
        AbrirConexion = AbrirBdD_(BD, Nothing, deConex, blAvisarSiError)
    End Function

    ''' <summary>
    ''' Completes stConsulta into a SELECT exactly as AbrirTablaDataRow_ does, but hands back an
    ''' open forward-only data reader in drRegis. The caller must close that reader; LastRec, LastId
    ''' and Sum do so.
    ''' </summary>
    Public Function AbrirConsulta(ByRef drRegis As Object, ByRef cnn As Object, _
                                  ByVal stConsulta As String, _
                                  Optional ByVal stCampos As String = "*") As Boolean
        Dim dtComando As Object
        Dim intPos As Short
        Dim stSQL As String

        If InStr(LCase(stConsulta), "select ") = 0 Then
            intPos = InStr(stConsulta, Space(1))
            If intPos = 0 Then
                stConsulta = LCase(stConsulta)

            Else
                stConsulta = LCase(Left(stConsulta, intPos - 1)) & Mid(stConsulta, intPos)

            End If

            stSQL = "SELECT " & stCampos & " FROM " & stConsulta

        Else
            ' Esto hace que si el SQL envíado trae caracteres en mayúscula, no generará
            ' un error
            stSQL = stConsulta

        End If

        mvSentenciaSQL = stSQL

        dtComando = New System.Data.Odbc.OdbcCommand(stSQL, cnn)

        drRegis = dtComando.ExecuteReader

        ' HasRows only reports whether a row exists; it doesn't advance the reader.
        AbrirConsulta = drRegis.HasRows

        ' Deja abiertas la consulta y tabla
        ' que se esta manejando
    End Function

    ' A partir de la versión 1.0.3136 Optional ByRef dtRow As DataRow = Nothing
    Public Function AbrirTabla(ByRef dtAdapter As Object, ByRef dtSet As DataSet, _
                              ByRef cnn As Object, ByVal stConsulta As String, _
                              Optional ByVal stCampos As String = "*", _
                              Optional ByRef dtRow As DataRow = Nothing) As Boolean
        ' Records the raw argument first. AbrirTablaDataRow_ then overwrites it with the completed
        ' SELECT, so SentenciaSQL shows the full statement.
        mvSentenciaSQL = stConsulta

        ' blEnDataRow stays False, so the whole result set is loaded and dtRow receives only the
        ' first row.
        AbrirTabla = AbrirTablaDataRow_(dtAdapter, dtSet, cnn, stConsulta, stCampos, dtRow)
    End Function

    ''' <summary>
    ''' Uses a throwaway DataSet and adapter with LIMIT 1, so only dtRow outlives the call, and that
    ''' row still belongs to the discarded DataTable.
    ''' </summary>
    Public Function AbrirDataRow(ByVal cnn As Object, ByRef dtRow As DataRow, ByVal stConsulta As String, _
                                 Optional ByVal stCampos As String = "*") As Boolean
        Dim dtAdapter As Object = Nothing
        Dim dtSet As New DataSet

        mvSentenciaSQL = stConsulta

        AbrirDataRow = AbrirTablaDataRow_(dtAdapter, dtSet, cnn, stConsulta, stCampos, dtRow, True)

        dtSet = Nothing
        dtAdapter = Nothing
    End Function
    ''' <summary>
    ''' Reads the whole file into a byte array and writes it with a single-parameter UPDATE. If the
    ''' word WHERE appears nowhere in Condicion (case-insensitive), it is prefixed: "id=5" becomes "
    ''' WHERE id=5". Errors are shown in a message box, not returned.
    ''' </summary>
    Public Sub ActualizarBLOB(ByRef cnn As System.Data.Odbc.OdbcConnection, _
                              ByVal Tabla As String, ByVal Campo As String, _
                              ByVal Condicion As String, ByVal Archivo As String)
        Dim pBuff() As Byte
        Dim Query As System.Data.Odbc.OdbcCommand
        Dim readFile As FileStream
        Dim MyData As MemoryStream
        If InStr(1, Condicion, "WHERE", CompareMethod.Text) = 0 Then Condicion = " WHERE " & Condicion
        Try
            MyData = New MemoryStream
            readFile = New FileStream(Archivo, FileMode.Open, FileAccess.Read, _
                                      FileShare.ReadWrite)
            ' Sizing the stream first makes GetBuffer expose exactly as many bytes as the file
            ' holds, and ToArray then copies that length into pBuff.
            MyData.SetLength(readFile.Length)
            readFile.Read(MyData.GetBuffer(), 0, CInt(readFile.Length))
            pBuff = MyData.ToArray()
            MyData.Flush()
            readFile.Close()
            Query = cnn.CreateCommand
            Query.CommandText = "UPDATE " & Tabla & " SET " & Campo & "=?" & Condicion
            ' ODBC binds by position, so this parameter fills the single "?" after the SET column
            ' whatever its name.
            Query.Parameters.Add(New System.Data.Odbc.OdbcParameter("@imagen", pBuff))
            Query.ExecuteNonQuery()
            MyData.Close()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Loads the target row through AbrirTabla, lets an OdbcCommandBuilder derive the UPDATE, puts
    ''' the file's bytes into Campo on the first row and writes it back. If no row matches, Rows(0)
    ''' throws, and the error is caught, reported and turned into a False result.
    ''' </summary>
    Public Function ActualizarDocumento(ByRef cnn As Object, ByVal stTabla As String, _
                               ByVal Campo As String, ByVal Condicion As String, _
                               ByVal stArchivo As String) As Boolean
        Dim blGraba As Boolean = True

        Dim miAdaptador As Object
        Dim miTabla As DataSet
        Dim flArchivo As FileStream
        Dim miComando As Object
        Dim arDocu() As Byte
        Dim miFila As DataRow = Nothing

        If InStr(1, Condicion, "WHERE", CompareMethod.Text) = 0 Then Condicion = " WHERE " & Condicion
        Try
            miTabla = New DataSet
            miAdaptador = New System.Data.Odbc.OdbcDataAdapter

            ' AbrirTabla names its DataTable after the first word after FROM, which equals stTabla
            ' when stTabla is a plain table name. The Tables(stTabla) lookups below depend on
            ' that.
            AbrirTabla(miAdaptador, miTabla, cnn, stTabla & Condicion)


            ' The builder attaches to the adapter whose SelectCommand AbrirTabla set, so Update
            ' can generate its UPDATE from that SELECT. The select must return a key column for
            ' this to work.
            miComando = New OdbcCommandBuilder(miAdaptador)

            ' OpenOrCreate creates a missing file. Its length is then 0, ReDim gives an empty
            ' array, and the field is set to zero bytes.
            flArchivo = New FileStream(stArchivo, FileMode.OpenOrCreate, FileAccess.Read)
            ReDim arDocu(flArchivo.Length - 1)
            flArchivo.Read(arDocu, 0, flArchivo.Length)

            flArchivo.Close()
            miAdaptador.Fill(miTabla, stTabla)

            miFila = miTabla.Tables(stTabla).Rows(0)
            miFila.BeginEdit()
            miFila.Item(Campo) = arDocu
            miFila.EndEdit()

            miAdaptador.Update(miTabla, stTabla)

            flArchivo = Nothing
            miComando = Nothing
            miTabla = Nothing
            miAdaptador = Nothing
        Catch ex As Exception
            blGraba = False
            Dim objCadenas As New Cadenas
            MsgBox("Error " & ex.Message & vbCrLf & _
                   "intentando guardar el archivo" & vbCrLf & _
                   objCadenas.CambXXX("«XXX»", stArchivo) & vbCrLf & _
                   "en la tabla """ & stTabla & """", MsgBoxStyle.Critical, "Error")

            objCadenas = Nothing
        End Try

        Return blGraba
    End Function

    ''' <summary>
    ''' Builds "UPDATE t SET a=?,b=30" from clnCampos in order. For example,
    ''' AgregaCampo("Nombre","Ana") and AgregaCampo("Edad","30","") give "SET Nombre=?,Edad=30" with
    ''' one parameter, "Ana". Without a condition, no WHERE is added and every row is updated. An
    ''' exception is not caught, so the field list is then not reset.
    ''' </summary>
    Public Sub ActualizarRegistro(ByRef cnn As Object, ByVal stTabla As String, _
                                  Optional ByVal stCondicion As String = Nothing)
        Dim miComando As Object = New System.Data.Odbc.OdbcCommand
        Dim stSQL As String
        Dim miCampo As Campos = Nothing
        Dim intContador As Short = 1

        miComando.Connection = cnn

        stSQL = "UPDATE " & stTabla & " SET "

        Dim miEle As Campos

        For Each miEle In clnCampos
            miCampo = miEle
            stSQL = stSQL & miCampo.Campo & "=" & miCampo.Valor
            If miCampo.Parametro IsNot Nothing Then miComando.Parameters.AddWithValue("@" & miCampo.Campo, miCampo.Parametro)

            ' Adds a comma after every item except the last. intContador is 1-based and compared
            ' with Count.
            If intContador < clnCampos.Count Then stSQL = stSQL & ","

            intContador = intContador + 1
        Next

        ' A blank or Nothing condition adds nothing; concatenating Nothing leaves stSQL unchanged.
        If Trim(stCondicion) <> Nothing Then
            If InStr(stCondicion, "WHERE", CompareMethod.Text) = 0 Then stCondicion = " WHERE " & stCondicion
        End If
        stSQL = stSQL & stCondicion
        mvSentenciaSQL = stSQL
        miComando.CommandText = stSQL
        miComando.ExecuteNonQuery()
        ' Resets the list so the next statement starts from no fields.
        AddNewEdit()
    End Sub

    ''' <summary>
    ''' Replaces the pending field list with an empty one. Call it before AgregaCampo if a previous
    ''' statement threw before the list was reset.
    ''' </summary>
    Public Sub AddNewEdit()
        Me.clnCampos = New Collection
    End Sub

    ' A partir de la versión 1.0.3979
    Public Sub AgregaCampo(ByVal Campo As String, ByVal Valor As String, _
                           Optional ByVal stDelimitador As String = "'")
        ' Only whether stDelimitador is empty matters; its text never appears in the SQL. The
        ' default "'" chooses the parameter path, and "" or Nothing keeps Valor literally in the
        ' SQL text.
        Dim miEle As Campos

        miEle.Campo = Campo
        ' This applies on both paths. For example, O'Neil becomes O"Neil.
        Valor = Replace(Valor, "'", """")    ' Reemplaza comillas simples por dobles
        ' A delimited value goes as a parameter; an undelimited one (number or expression) stays in the SQL
        If stDelimitador <> Nothing Then
            miEle.Valor = "?"
            ' Appending "" turns a Nothing value into "". A delimited field therefore always has a
            ' non-Nothing Parametro, which is the test the insert and update loops use to add a
            ' parameter.
            miEle.Parametro = Valor & ""
        Else
            miEle.Valor = Valor
        End If
        ' Added without a key, so a repeated column name is kept twice and appears twice in the
        ' SQL.
        clnCampos.Add(miEle)
    End Sub

    ''' <summary>
    ''' Builds "INSERT INTO t (a,b) VALUES(?,30)" from clnCampos in order, with one parameter per
    ''' "?". A failure shows a message and returns False. The field list is reset either way.
    ''' </summary>
    Public Function AgregarRegistro(ByRef cnn As Object, ByVal stTabla As String) As Boolean
        AgregarRegistro = True

        Dim miComando As Object = New System.Data.Odbc.OdbcCommand
        Dim stSQL As String, stCampos As String = Nothing, stValores As String = Nothing
        Dim miCampo As Campos = Nothing
        Dim intContador As Short = 1

        miComando.Connection = cnn

        stSQL = "INSERT INTO " & stTabla

        Dim miEle As Campos

        For Each miEle In clnCampos
            miCampo = miEle
            stCampos = stCampos & miCampo.Campo
            stValores = stValores & miCampo.Valor
            If miCampo.Parametro IsNot Nothing Then miComando.Parameters.AddWithValue("@" & miCampo.Campo, miCampo.Parametro)

            If intContador < clnCampos.Count Then
                stCampos = stCampos & ","
                stValores = stValores & ","
            End If

            intContador = intContador + 1
        Next

        ' For example, fields Nombre (delimited) and Edad (undelimited, 30) give "INSERT INTO t
        ' (Nombre,Edad) VALUES(?,30)".
        stSQL = stSQL & " (" & stCampos & ") VALUES(" & stValores & ")"

        mvSentenciaSQL = stSQL

        Try
            miComando.CommandText = stSQL
            miComando.ExecuteNonQuery()
        Catch ex As Exception
            AgregarRegistro = False
            MsgBox("Error al agregar registro: " & ex.Message, MsgBoxStyle.Critical, "ERROR")
        End Try

        AddNewEdit()
    End Function

    ''' <summary>
    ''' Late-bound Close. Any exception, including one from a Nothing object, is swallowed.
    ''' </summary>
    Public Sub CerrarBdD(ByVal objConexion As Object)
        Try
            objConexion.Close()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Database name used by AbrirBdD and EjecutarSQL_, and the file name appended to cRuta by
    ''' AbrirAccess.
    ''' </summary>
    Public Property cMiBase() As String
        Get
            cMiBase = mvarcMiBase
        End Get
        Set(ByVal Value As String)
            mvarcMiBase = Value
        End Set
    End Property

    Public Property cPassword() As String
        Get
            cPassword = mvarcPassword
        End Get
        Set(ByVal Value As String)
            mvarcPassword = Value
        End Set
    End Property

    Public Property cUsuario() As String
        Get
            cUsuario = mvarcUsuario
        End Get
        Set(ByVal Value As String)
            mvarcUsuario = Value
        End Set
    End Property

    ''' <summary>
    ''' Read only when AbrirBdD_ builds its PORT entry.
    ''' </summary>
    Public Property cPuerto() As Integer
        Get
            cPuerto = mvarcPuerto
        End Get
        Set(ByVal Value As Integer)
            mvarcPuerto = Value
        End Set
    End Property

    Public Property cRuta() As String
        Get
            cRuta = mvarcRuta
        End Get
        Set(ByVal Value As String)
            mvarcRuta = Value
        End Set
    End Property

    ''' <summary>
    ''' Runs stConsulta exactly as given, with no SELECT completion. It leaves an open reader in
    ''' drRegis and returns HasRows without advancing it.
    ''' </summary>
    Public Function EjecutarConsulta(ByRef drRegis As Object, ByRef cnn As Object, _
                                     ByVal stConsulta As String) As Boolean
        Dim dtComando As Object

        mvSentenciaSQL = stConsulta

        dtComando = New System.Data.Odbc.OdbcCommand(stConsulta, cnn)

        drRegis = dtComando.ExecuteReader()

        EjecutarConsulta = drRegis.HasRows

    End Function

    ''' <summary>
    ''' Opens its own connection from deBdD's settings, runs the statement and closes that
    ''' connection. With blEnBaseDeDatos it uses deBdD.cMiBase and shows no connection error;
    ''' otherwise it connects at server level and does show one. An execution error just returns
    ''' False. When deBdD is this same instance, opening the connection replaces the stSQL stored
    ''' below with the connection string.
    ''' </summary>
    Private Function EjecutarSQL_(ByVal deBdD As BasesDD, ByVal stSQL As String, Optional ByVal blEnBaseDeDatos As Boolean = True) As Boolean
        EjecutarSQL_ = False

        Dim miComando As Object = New System.Data.Odbc.OdbcCommand
        Dim miConexion As Object = New System.Data.Odbc.OdbcConnection

        mvSentenciaSQL = stSQL

        If blEnBaseDeDatos Then
            EjecutarSQL_ = deBdD.AbrirBdD(miConexion, deBdD, deBdD.cMiBase, False)
        Else
            EjecutarSQL_ = deBdD.AbrirConexion(miConexion, deBdD, True)
        End If

        ' Checks this instance's flag file, while the open call above checks deBdD's.
        If HayArchivo_(mvArchivoBandera) Then MsgBox("Resultado " & EjecutarSQL_ & " de" & vbCrLf & stSQL)

        If EjecutarSQL_ Then
            miComando.Connection = miConexion
            miComando.CommandText = stSQL

            Try
                miComando.ExecuteNonQuery()

            Catch ex As Exception
                EjecutarSQL_ = False
            End Try

            ' Runs whether or not ExecuteNonQuery threw, because that exception is caught just
            ' above.
            miConexion.Close()
        End If

    End Function

    Public Function EjecutarSQL(ByVal deBdD As BasesDD, ByVal stSQL As String, Optional ByVal blEnBaseDeDatos As Boolean = True) As Boolean
        EjecutarSQL = EjecutarSQL_(deBdD, stSQL, blEnBaseDeDatos)
    End Function

    ''' <summary>
    ''' FileMode.Create replaces any existing file with the bytes of MyData. Errors, including a
    ''' Nothing array, close the stream when it was opened and show a message.
    ''' </summary>
    Public Sub ExtraerArchivoBLOB(ByVal MyData() As Byte, ByVal stArchivo As String)
        Dim writeFile As FileStream = Nothing
        Try

            writeFile = New FileStream(stArchivo, FileMode.Create, _
                                            FileAccess.Write)
            writeFile.Write(MyData, 0, MyData.Length)
            writeFile.Close()

            writeFile = Nothing
        Catch ex As Exception
            If writeFile IsNot Nothing Then writeFile.Close()
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Error")
        End Try


    End Sub

    ''' <summary>
    ''' Builds "SELECT " &amp; stFuncionYcampos &amp; " FROM " &amp; stConsulta; for example,
    ''' "MAX(Precio)" and "productos" give "SELECT MAX(Precio) FROM productos". Unlike the other
    ''' query helpers, it doesn't record the statement in mvSentenciaSQL.
    ''' </summary>
    Public Function FuncionSQL(ByRef cnn As Object, ByVal stConsulta As String, _
                               ByVal stFuncionYcampos As String) As Object
        Dim miComando As Object

        miComando = New System.Data.Odbc.OdbcCommand("SELECT " & _
                stFuncionYcampos & " FROM " & stConsulta, cnn)

        ' Concatenating with Nothing returns the scalar as text. When there is no row,
        ' ExecuteScalar returns Nothing, which becomes "".
        FuncionSQL = miComando.ExecuteScalar() & Nothing
    End Function

    ''' <summary>
    ''' Inserts a key into the configuration table only if no row with that Dato exists; an existing
    ''' row is never changed. The type letter decides how Contenido enters the INSERT: text letters
    ''' and N go as a parameter, F and D as a date literal, and L as 1 or 0.
    ''' </summary>
    Public Sub IniciaDato(ByVal sDato As String, ByVal vValor As Object, _
                          ByVal stTipo As String, ByVal stComentario As String, _
                          ByRef BdD As Object, Optional ByVal stTabla As String = "configuracion")
        Dim miLector As Object

        Dim miComando As Object
        Dim strConsu As String = Nothing
        Dim objContenido As Object = Nothing
        Dim blContenido As Boolean = False

        ' The type is compared in upper case, as GrabaDato reads it back
        stTipo = UCase(stTipo)
        miComando = New System.Data.Odbc.OdbcCommand

        miComando.Connection = BdD
        miComando.CommandText = "SELECT * FROM " & stTabla & " WHERE Dato=?"
        miComando.Parameters.AddWithValue("@Dato", sDato)

        miLector = miComando.ExecuteReader()

        If Not miLector.Read() Then
            ' The placeholders run Dato, Contenido (when parameterized), Tipo, Comentario, and the
            ' parameters are added below in that same order.
            strConsu = "INSERT INTO " & stTabla & " (Dato, Contenido, Tipo, Comentario) VALUES(?,"

            If stTipo = "C" Or stTipo = "B" Or stTipo = "R" Or stTipo = "S" Or stTipo = "T" Then
                strConsu = strConsu & "?"
                objContenido = CStr(vValor)
                blContenido = True

            ElseIf stTipo = "N" Then
                strConsu = strConsu & "?"
                objContenido = vValor
                blContenido = True

            ElseIf stTipo = "F" Or stTipo = "D" Then
                ' A value IsDate accepts becomes a yyyy-MM-dd literal; anything else becomes
                ' '0000-00-00'.
                If IsDate(vValor) Then
                    strConsu = strConsu & "'" & Format(vValor, "yyyy-MM-dd") & "'"
                Else
                    strConsu = strConsu & "'0000-00-00'"
                End If

            ElseIf stTipo = "L" Then
                ' IIf converts vValor to Boolean: True writes 1, False writes 0.
                strConsu = strConsu & IIf(vValor, "1", "0")
            End If

            strConsu = strConsu & ",?,?)"

            ' The reader is closed before the command is reused, because an ADO.NET connection
            ' with an open data reader can't run another command.
            miLector.Close()

            mvSentenciaSQL = strConsu

            miComando.CommandText = strConsu
            miComando.Parameters.Clear()
            ' The key is stored upper-cased, so "Logo" is saved as "LOGO", while the lookup above
            ' used the text as passed.
            miComando.Parameters.AddWithValue("@Dato", sDato.ToUpper)
            If blContenido Then miComando.Parameters.AddWithValue("@Contenido", objContenido)
            miComando.Parameters.AddWithValue("@Tipo", stTipo)
            miComando.Parameters.AddWithValue("@Comentario", stComentario)

            miComando.ExecuteNonQuery()
        Else
            miLector.Close()
        End If
        miComando = Nothing
    End Sub

    ''' <summary>
    ''' Updates an existing key using the Tipo stored in its row, not a caller-supplied type. It
    ''' returns the UPDATE text it built. A missing key changes nothing and returns Nothing.
    ''' </summary>
    Public Function GrabaDato(ByVal sDato As String, ByVal vValor As Object, _
                              ByRef BdD As Object, Optional ByVal stTabla As String = "configuracion") As String
        Dim miLector As Object

        Dim miComando As Object
        Dim strConsu As String = Nothing
        Dim stTipo As String

        miComando = New System.Data.Odbc.OdbcCommand

        miComando.Connection = BdD
        miComando.CommandText = "SELECT * FROM " & stTabla & " WHERE Dato=?"
        miComando.Parameters.AddWithValue("@Dato", sDato)

        miLector = miComando.ExecuteReader

        If miLector.Read Then
            strConsu = "UPDATE " & stTabla & " SET Contenido="

            stTipo = UCase(miLector.Item("Tipo").ToString)

            ' Removes the SELECT's @Dato so the UPDATE's parameters can be added in placeholder
            ' order: Contenido (when used), then Dato.
            miComando.Parameters.Clear()

            If stTipo = "C" Or stTipo = "B" Or stTipo = "R" Or stTipo = "S" Or stTipo = "T" Then
                strConsu = strConsu & "?"
                miComando.Parameters.AddWithValue("@Contenido", CStr(vValor))

            ElseIf stTipo = "N" Then
                strConsu = strConsu & "?"
                miComando.Parameters.AddWithValue("@Contenido", vValor)

            ElseIf stTipo = "F" Or stTipo = "D" Then
                If IsDate(vValor) Then
                    strConsu = strConsu & "'" & Format(vValor, "yyyy-MM-dd") & "'"
                Else
                    strConsu = strConsu & "'0000-00-00'"
                End If

            ElseIf stTipo = "L" Then
                strConsu = strConsu & IIf(vValor, "1", "0")

            End If

            ' Matches on sDato exactly as passed, the same text the SELECT above found.
            strConsu = strConsu & " WHERE DATO=?"
            miComando.Parameters.AddWithValue("@Dato", sDato)

            mvSentenciaSQL = strConsu

            miLector.Close()

            miComando.CommandText = strConsu

            miComando.ExecuteNonQuery()
        Else
            miLector.Close()
        End If

        miComando = Nothing
        GrabaDato = strConsu
    End Function

    ' No ha probado en tablas no MyISAM (InnoDB), la verificación la realiza en la consulta
    Public Function HayBaseDD(ByRef BD As System.Data.Odbc.OdbcConnection, ByVal stBaseDD As String) As Boolean
        Dim miComando As New OdbcCommand
        Dim miLector As OdbcDataReader = Nothing
        Dim blExisteBdD As Boolean = False

        ' The name is placed inside a LIKE pattern, so "%" and "_" in stBaseDD act as wildcards
        ' there.
        mvSentenciaSQL = "SHOW DATABASES LIKE '" & stBaseDD & "'"

        ' The result depends only on whether any row came back. The reader is closed right after.
        If EjecutarConsulta(miLector, BD, mvSentenciaSQL) Then blExisteBdD = True
        miLector.Close()

        HayBaseDD = blExisteBdD
    End Function

    ''' <summary>
    ''' Lists the tables of the connection's current database and compares each name
    ''' case-insensitively with stTabla, stopping at the first match.
    ''' </summary>
    Public Function HayTabla(ByRef BD As System.Data.Odbc.OdbcConnection, ByVal stTabla As String) As Boolean
        Dim miComando As New OdbcCommand
        Dim miLector As OdbcDataReader
        Dim blExisteTabla As Boolean = False

        mvSentenciaSQL = "SHOW TABLES"

        miComando = New System.Data.Odbc.OdbcCommand(mvSentenciaSQL, BD)
        miLector = miComando.ExecuteReader

        While (miLector.Read())
            If LCase(miLector.Item(0).ToString) = LCase(stTabla) Then
                blExisteTabla = True

                Exit While
            End If
        End While
        miLector.Close()

        HayTabla = blExisteTabla
    End Function

    Public Function LastRec(ByRef cnn As Object, ByVal stConsulta As String) As Integer
        Dim dtRegis As Object = Nothing

        ' Because this text already contains "select ", AbrirConsulta uses it unchanged. For
        ' example, "clientes WHERE activo=1" counts the active rows. The result is 0 when no row
        ' is reported.
        mvSentenciaSQL = "SELECT COUNT(*) FROM " & stConsulta
        If AbrirConsulta(dtRegis, cnn, mvSentenciaSQL) Then
            LastRec = dtRegis(0)
        End If
        dtRegis.Close()
    End Function

    Public Function LastId(ByRef cnn As System.Data.Odbc.OdbcConnection, ByVal stTabla As String, _
                           Optional ByVal stCampo As String = "Id") As Long
        Dim miLector As OdbcDataReader = Nothing
        LastId = 0
        ' LAST_INSERT_ID() is tracked per connection, so cnn must be the connection that performed
        ' the insert. The result is 0 when no row matches.
        mvSentenciaSQL = "SELECT " & stCampo & " FROM " & stTabla & " WHERE " & stCampo & "=LAST_INSERT_ID()"
        If AbrirConsulta(miLector, cnn, mvSentenciaSQL) Then LastId = miLector(0)
        miLector.Close()
    End Function

    ''' <summary>
    ''' Returns Contenido converted by the row's Tipo: C/S/T as a String, N through jlVal_, F/D as a
    ''' Date or Nothing, B/L as a Boolean, and R as a Color. blLeerComentario returns Comentario
    ''' instead. A missing key returns False; an unlisted type returns Nothing.
    ''' </summary>
    Public Function LeeDato(ByVal sDato As String, ByRef BdD As System.Data.Odbc.OdbcConnection, _
                            Optional ByVal stTablaSiNoEsConfig As String = "configuracion", _
                            Optional ByVal blLeerComentario As Boolean = False) As Object
        Dim stTipo As String
        Dim miLector As System.Data.Odbc.OdbcDataReader
        Dim miComando As System.Data.Odbc.OdbcCommand = New System.Data.Odbc.OdbcCommand
        Dim colorTemp As String
        Dim arColor() As String
        LeeDato = Nothing

        miComando.Connection = BdD
        mvSentenciaSQL = "SELECT * FROM " & stTablaSiNoEsConfig & " WHERE Dato = ? LIMIT 1"
        miComando.CommandText = mvSentenciaSQL
        miComando.Parameters.AddWithValue("@Dato", sDato)
        miLector = miComando.ExecuteReader()

        If miLector.Read Then
            If blLeerComentario Then
                LeeDato = miLector.Item("Comentario").ToString
            Else
                stTipo = UCase(miLector.Item("Tipo").ToString)

                If stTipo = "C" Or stTipo = "S" Or stTipo = "T" Then
                    LeeDato = miLector.Item("Contenido").ToString
                ElseIf stTipo = "N" Then
                    LeeDato = jlVal_(miLector.Item("Contenido").ToString)
                ElseIf stTipo = "F" Or stTipo = "D" Then
                    If IsDate(miLector.Item("Contenido").ToString & Nothing) Then
                        LeeDato = DateValue(miLector.Item("Contenido").ToString)
                    Else
                        LeeDato = Nothing
                    End If
                ElseIf stTipo = "B" Or stTipo = "L" Then
                    ' Gives True whenever jlVal_ maps the stored text to a non-zero value.
                    LeeDato = jlVal_(miLector.Item("Contenido").ToString) <> 0
                ElseIf stTipo = "R" Then
                    colorTemp = miLector.Item("Contenido").ToString
                    ' A name such as "Red" goes to Color.FromName. "255,128,0" is split, and its
                    ' three parts are implicitly converted into FromArgb's red, green and blue.
                    If InStr(colorTemp, ",") = 0 Then
                        LeeDato = Color.FromName(colorTemp)
                    Else
                        arColor = Split(colorTemp, ",")
                        LeeDato = Color.FromArgb(arColor(0), arColor(1), arColor(2))
                    End If
                End If
            End If
        Else
            LeeDato = False
        End If

        miLector.Close()
        miComando = Nothing
    End Function

    ''' <summary>
    ''' pcbLogo is late-bound and must have an Image property. The image is cleared first, so an
    ''' undecodable array leaves it empty. The stream is left open because an Image made by
    ''' FromStream needs its stream to stay open.
    ''' </summary>
    Public Sub MostrarBLOB(ByVal arImagen() As Byte, ByVal pcbLogo As Object)
        Try
            pcbLogo.Image = Nothing
            Dim MyData As New System.IO.MemoryStream(arImagen)
            pcbLogo.Image = System.Drawing.Image.FromStream(MyData)
        Catch ex As Exception
            MsgBox("No fue posible mostrar la imagen", _
             MsgBoxStyle.Critical, "Error")
        End Try

    End Sub

    Public Function Sum(ByRef cnn As System.Data.Odbc.OdbcConnection, _
                        ByVal stConsulta As String, ByVal stCampos As String) As Double
        Dim dtRegis As System.Data.Odbc.OdbcDataReader = Nothing
        ' For example, "Total" over "ventas WHERE pagada=1" gives "SELECT SUM(Total) FROM ventas
        ' WHERE pagada=1". The result is 0 when no row is reported.
        mvSentenciaSQL = "SELECT SUM(" & stCampos & ") FROM " & stConsulta
        If AbrirConsulta(dtRegis, cnn, mvSentenciaSQL) Then Sum = jlVal_(dtRegis(0).ToString)
        dtRegis.Close()
    End Function

    ''' <summary>
    ''' Last connection string or SQL text that a method of this instance stored.
    ''' </summary>
    Public ReadOnly Property SentenciaSQL() As String
        Get
            SentenciaSQL = mvSentenciaSQL
        End Get
    End Property

    ''' <summary>
    ''' Starts with no flag file and an empty field list, so AgregaCampo can be called right after
    ''' construction.
    ''' </summary>
    Public Sub New()
        mvArchivoBandera = Nothing
        AddNewEdit()
    End Sub

End Class
