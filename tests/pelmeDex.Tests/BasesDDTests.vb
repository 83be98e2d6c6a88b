''' <summary>
''' Exercises BasesDD against the local test database. xUnit builds a new instance for each test:
''' its constructor opens pelme_pruebas and rebuilds an empty articulos table, and Dispose closes
''' the connection. The tests queue fields on the one BasesDD with AgregaCampo and flush them with
''' AgregarRegistro or ActualizarRegistro. Results are read back both through BasesDD's own query
''' helpers and through raw SQL via Escalar. Where a call is expected to show a modal dialog,
''' Responder is started before that call, so its timer can close the dialog while the call waits
''' inside the dialog's loop.
''' </summary>
Public Class BasesDDTests
    Implements IDisposable

    ''' <summary>
    ''' Fields queued with AgregaCampo live on this object until an insert or update uses or drops
    ''' them, so each test's queue starts empty only because the instance is new.
    ''' </summary>
    Private ReadOnly deBdD As BasesDD = NuevaBdD()
    Private ReadOnly cnn As OdbcConnection

    Public Sub New()
        cnn = AbrirPruebas(deBdD)
        ' Dropping and recreating the table gives every test an empty articulos, with Id counting
        ' from 1.
        EjecutarGuion(cnn, "DROP TABLE IF EXISTS articulos;" &
                      "CREATE TABLE articulos (Id INT AUTO_INCREMENT PRIMARY KEY, Clave VARCHAR(20), Nombre VARCHAR(60), Precio DOUBLE DEFAULT 0, Archivo LONGBLOB)")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        deBdD.CerrarBdD(cnn)
    End Sub

    <Fact>
    Public Sub AltaCambioYConsultasDeRegistros()
        deBdD.AgregaCampo("Clave", "A1")
        deBdD.AgregaCampo("Nombre", "Tornillo")
        ' Nothing as the third argument is used here for the numeric Precio, as it is later for
        ' the codec expressions of the users tests.
        deBdD.AgregaCampo("Precio", "10.5", Nothing)
        Assert.True(deBdD.AgregarRegistro(cnn, "articulos"))
        Dim lnId As Long = deBdD.LastId(cnn, "articulos")
        Assert.True(lnId > 0)
        deBdD.AgregaCampo("Clave", "B2")
        deBdD.AgregaCampo("Nombre", "Tuerca")
        deBdD.AgregaCampo("Precio", "4.5", Nothing)
        deBdD.AgregarRegistro(cnn, "articulos")

        deBdD.AgregaCampo("Precio", "12", Nothing)
        ' Only row A1 matches the condition, so the prices become 12 and 4.5, which is what the
        ' Sum at 185 adds up to 16.5.
        deBdD.ActualizarRegistro(cnn, "articulos", "Id = " & lnId)

        Dim dr As OdbcDataReader = Nothing
        ' AbrirConsulta builds SELECT fields FROM source; the expected text shows the table name
        ' lower-cased from Articulos, while the WHERE part is kept as written.
        Assert.True(deBdD.AbrirConsulta(dr, cnn, "Articulos WHERE Clave = 'A1'", "Nombre, Precio"))
        Assert.Equal("SELECT Nombre, Precio FROM articulos WHERE Clave = 'A1'", deBdD.SentenciaSQL)
        Assert.Equal("Tornillo", dr("Nombre"))
        Assert.Equal(12.0, CDbl(dr("Precio")))
        dr.Close()
        ' EjecutarConsulta returns False when no row matches, yet still hands back a reader, which
        ' is closed on the next line.
        Assert.False(deBdD.EjecutarConsulta(dr, cnn, "SELECT * FROM articulos WHERE Clave = 'Z'"))
        dr.Close()

        ' LastRec is expected to give the row count here: two rows now, and one after the DELETE
        ' at 201.
        Assert.Equal(2, deBdD.LastRec(cnn, "articulos"))
        Assert.Equal(16.5, deBdD.Sum(cnn, "articulos", "Precio"))
        ' Only Tuerca, at 4.5, is below 5, so MAX over the single matching row returns it.
        Assert.Equal("Tuerca", deBdD.FuncionSQL(cnn, "articulos WHERE Precio < 5", "MAX(Nombre)"))

        Dim dtSet As New DataSet, dtAdapter As Object = Nothing, dtRow As DataRow = Nothing
        ' The DataSet table takes the name articulos from the source text, and dtRow comes back as
        ' the first row of the ORDER BY, A1.
        Assert.True(deBdD.AbrirTabla(dtAdapter, dtSet, cnn, "articulos ORDER BY Clave", "*", dtRow))
        Assert.Equal(2, dtSet.Tables("articulos").Rows.Count)
        Assert.Equal("A1", dtRow("Clave"))
        ' AbrirDataRow appends LIMIT 1 to the statement it builds, and it returns False when
        ' nothing matches, as at 195.
        Assert.True(deBdD.AbrirDataRow(cnn, dtRow, "articulos WHERE Clave = 'B2'"))
        Assert.Equal("Tuerca", dtRow("Nombre"))
        Assert.EndsWith(" LIMIT 1", deBdD.SentenciaSQL)
        Assert.False(deBdD.AbrirDataRow(cnn, dtRow, "articulos WHERE Clave = 'Z'"))

        ' The test expects the table to be found when the name is given in upper case.
        Assert.True(deBdD.HayTabla(cnn, "ARTICULOS"))
        Assert.False(deBdD.HayTabla(cnn, "no_existe"))
        Assert.True(deBdD.HayBaseDD(cnn, BaseDePruebas))
        Assert.False(deBdD.HayBaseDD(cnn, "no_existe_esta_base"))
        ' EjecutarSQL takes a BasesDD rather than the open connection, so the DELETE runs apart
        ' from cnn.
        Assert.True(deBdD.EjecutarSQL(deBdD, "DELETE FROM articulos WHERE Clave = 'B2'"))
        Assert.Equal(1, deBdD.LastRec(cnn, "articulos"))
    End Sub

    <Fact>
    Public Sub ComillasSimplesSeGuardanComoDoblesYlasDiagonalesTalCual()
        deBdD.AgregaCampo("Nombre", "D'Artagnan")
        deBdD.AgregaCampo("Clave", "C:\nuevo")
        deBdD.AgregarRegistro(cnn, "articulos")
        Assert.Equal("D""Artagnan|C:\nuevo", Escalar(cnn, "SELECT CONCAT(Nombre, '|', Clave) FROM articulos"))
        deBdD.AgregaCampo("Clave", "D:\tmp")
        deBdD.ActualizarRegistro(cnn, "articulos")
        Assert.Equal("D:\tmp", Escalar(cnn, "SELECT Clave FROM articulos"))
    End Sub

    <Fact>
    Public Sub ErroresDeConexionYDeSQL()
        ' A wrong password fails quietly when asked to, and with a message otherwise
        Dim malo As BasesDD = NuevaBdD()
        malo.cPassword = "equivocada"
        Dim cnnMala As New OdbcConnection
        Assert.False(malo.AbrirBdD(cnnMala, malo, Nothing, False))
        ' Started before AbrirConexion, because that call shows a modal message and would not
        ' return until the timer closes it; vistas fills while the call waits.
        Dim vistas = Responder(Sub(f) f.Close())
        Assert.False(malo.AbrirConexion(cnnMala, malo))
        Assert.Contains("Ocurrió un error al tratar de conectar al servidor 'localhost'", vistas(0).Textos())
        Assert.False(deBdD.EjecutarSQL(deBdD, "UPDATE no_existe SET x = 1"))
        vistas = Responder(Sub(f) f.Close())
        ' A column that articulos lacks makes the insert fail, with a message.
        deBdD.AgregaCampo("NoHay", "1")
        Assert.False(deBdD.AgregarRegistro(cnn, "articulos"))
        Assert.Contains("Error al agregar registro", vistas(0).Textos())
        ' The queued fields are dropped after a failure
        deBdD.AgregaCampo("Clave", "C3")
        ' Had NoHay still been queued, this insert would fail again.
        Assert.True(deBdD.AgregarRegistro(cnn, "articulos"))
    End Sub

    <Fact>
    Public Sub ArchivoBanderaMuestraLaCadenaDeConexion()
        Dim stBandera As String = Path.Combine(CarpetaNueva(), "bandera")
        Dim otra As BasesDD = NuevaBdD()
        Dim cnnOtra As New OdbcConnection
        otra.ArchivoBandera = stBandera
        ' No Responder is running yet, so while the flag file does not exist this open must show
        ' no dialog.
        Assert.True(otra.AbrirBdD(cnnOtra, otra))
        File.WriteAllText(stBandera, "")
        Dim vistas = Responder(Sub(f) f.Close())
        ' With the flag file present, AbrirBdD shows the connection string it used, which holds
        ' the DSN and the DATABASE of cMiBase.
        Assert.True(otra.AbrirBdD(cnnOtra, otra))
        Assert.Contains("Dsn=myodbc3-test", vistas(0).Textos())
        Assert.Contains("DATABASE=" & BaseDePruebas, vistas(0).Textos())
        otra.CerrarBdD(cnnOtra)
    End Sub

    <Fact>
    Public Sub ArchivosEnCamposBLOB()
        Dim stCarpeta As String = CarpetaNueva()
        Dim stImagen As String = Path.Combine(stCarpeta, "logo.png")
        ' A 3 by 2 image with one coloured pixel is saved as PNG, so the size check at 272 proves
        ' the bytes decode back into an image.
        Using bmp As New Bitmap(3, 2)
            bmp.SetPixel(1, 1, Color.Red)
            bmp.Save(stImagen, Imaging.ImageFormat.Png)
        End Using
        EjecutarGuion(cnn, "INSERT INTO articulos (Clave) VALUES ('IMG'), ('DOC')")
        ' The file's bytes go into Archivo of the rows matching the condition; the next lines
        ' compare them byte for byte.
        deBdD.ActualizarBLOB(cnn, "articulos", "Archivo", "Clave = 'IMG'", stImagen)
        Dim bytes As Byte() = Escalar(cnn, "SELECT Archivo FROM articulos WHERE Clave = 'IMG'")
        Assert.Equal(File.ReadAllBytes(stImagen), bytes)

        Dim stCopia As String = Path.Combine(stCarpeta, "copia.png")
        deBdD.ExtraerArchivoBLOB(bytes, stCopia)
        Assert.Equal(bytes, File.ReadAllBytes(stCopia))
        Dim vistas = Responder(Sub(f) f.Close())
        ' A missing folder makes the write fail; the test expects exactly one dialog rather than
        ' an exception.
        deBdD.ExtraerArchivoBLOB(bytes, Path.Combine(stCarpeta, "no_hay", "copia.png"))
        Assert.Single(vistas)
        Dim pic As New PictureBox
        deBdD.MostrarBLOB(bytes, pic)
        Assert.Equal(New Size(3, 2), pic.Image.Size)

        Dim stDoc As String = Path.Combine(stCarpeta, "nota.txt")
        File.WriteAllText(stDoc, "contenido del documento")
        Assert.True(deBdD.ActualizarDocumento(cnn, "articulos", "Archivo", "Clave = 'DOC'", stDoc))
        Assert.Equal(File.ReadAllBytes(stDoc), Escalar(cnn, "SELECT Archivo FROM articulos WHERE Clave = 'DOC'"))
    End Sub

    <Fact>
    Public Sub ExtraeRPTUneLosTrozosEnOrden()
        ' The chunks are inserted out of order, next to a row of another report, so "hola mundo"
        ' can only come out if ExtraeRPT filters by Nombre and joins by Numero.
        EjecutarGuion(cnn, "DROP TABLE IF EXISTS reportes;" &
                      "CREATE TABLE reportes (Nombre VARCHAR(40), Numero INT, Trozo LONGBLOB);" &
                      "INSERT INTO reportes VALUES ('r.rpt', 2, 'mundo'), ('r.rpt', 1, 'hola '), ('otro', 1, 'x')")
        Dim stCarpeta As String = CarpetaNueva()
        Dim camposBin As New CamposBinPZ
        Assert.True(camposBin.ExtraeRPT(deBdD, "r.rpt", cnn, "reportes", "Nombre", "Numero", "Trozo", stCarpeta, "salida.rpt"))
        ' The folder must hold only the output file, with no other files left beside it.
        Assert.Equal({Path.Combine(stCarpeta, "salida.rpt")}, Directory.GetFiles(stCarpeta))
        Assert.Equal("hola mundo", File.ReadAllText(Path.Combine(stCarpeta, "salida.rpt")))
        ' A report with no chunks returns False; the output file name is left to its default here.
        Assert.False(camposBin.ExtraeRPT(deBdD, "nada", cnn, "reportes", "Nombre", "Numero", "Trozo", stCarpeta))
    End Sub

    <Fact>
    Public Sub AbrirAccessLeeUnArchivoMdb()
        Dim stCarpeta As String = CarpetaNueva()
        ' The database file is copied to a scratch folder, so the repository's copy is never
        ' opened.
        File.Copy(Path.Combine(RaizDelRepositorio(), ".testdata", "fruit.mdb"), Path.Combine(stCarpeta, "fruit.mdb"))
        Dim acc As New BasesDD
        acc.cRuta = stCarpeta
        acc.cMiBase = "fruit.mdb"
        ' cnnAcc starts as Nothing; AbrirAccess is expected to hand back an open connection in it.
        Dim cnnAcc As OdbcConnection = Nothing
        ' stCual limits the answer to a form whose type name or text holds fruit.mdb.
        Responder(Sub(f) f.Close(), stCual:="fruit.mdb")
        Assert.True(acc.AbrirAccess(cnnAcc))
        ' SentenciaSQL holds the connection string here, with DBQ set to the full path of the
        ' file.
        Assert.Contains("DBQ=" & Path.Combine(stCarpeta, "fruit.mdb") & ";", acc.SentenciaSQL)
        Dim dr As OdbcDataReader = Nothing
        Assert.True(acc.EjecutarConsulta(dr, cnnAcc, "SELECT * FROM Fruit"))
        acc.CerrarBdD(cnnAcc)
    End Sub
End Class
