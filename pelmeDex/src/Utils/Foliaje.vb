Namespace Utils

    ''' <summary>
    ''' Folios and counters of the documents. Foliar works on the connection it is given;
    ''' UltimoFolioVentas and FolioParaVentas take no connection and use the shared Conexion, which
    ''' the program sets once its own connection is open. Counters live in the table foliaje
    ''' (Nombre, Tabla, Folio) and the sales folios being reserved in defolios.
    ''' </summary>
    Public Class Foliaje

        ''' <summary>
        ''' Open connection used by UltimoFolioVentas and FolioParaVentas. It is shared because each
        ''' class of the program creates its own Foliaje and none of them hands it a connection.
        ''' </summary>
        Public Shared Property Conexion As Odbc.OdbcConnection

        ''' <summary>
        ''' Runs the query with the values as parameters (one for each ?) and returns the first
        ''' field as an integer; 0 when there is no row or the field is NULL.
        ''' </summary>
        Private Function Escalar(ByVal cnn As Odbc.OdbcConnection, ByVal stSQL As String, ByVal ParamArray Valores() As Object) As Integer
            Dim Comando As New Odbc.OdbcCommand(stSQL, cnn)
            Dim Dato As Object

            AgregaParametros(Comando, Valores)
            Dato = Comando.ExecuteScalar()
            Comando.Dispose()
            If Dato Is Nothing OrElse IsDBNull(Dato) Then Return 0
            Return Convert.ToInt32(Dato)
        End Function

        ''' <summary>
        ''' Runs the statement with the values as parameters (one for each ?).
        ''' </summary>
        Private Sub Ejecutar(ByVal cnn As Odbc.OdbcConnection, ByVal stSQL As String, ByVal ParamArray Valores() As Object)
            Dim Comando As New Odbc.OdbcCommand(stSQL, cnn)

            AgregaParametros(Comando, Valores)
            Comando.ExecuteNonQuery()
            Comando.Dispose()
        End Sub

        Private Sub AgregaParametros(ByVal Comando As Odbc.OdbcCommand, ByVal Valores() As Object)
            Dim i As Integer

            ' ODBC binds the parameters by position; the names only tell them apart.
            For i = 0 To Valores.Length - 1
                Comando.Parameters.AddWithValue("@p" & i.ToString, Valores(i))
            Next
        End Sub

        ''' <summary>
        ''' Table that holds the folios of the sales document; Nothing when it is not known.
        ''' </summary>
        Private Function TablaDeVentas(ByVal Documento As String) As String
            Select Case Documento
                Case "RE-"
                    Return "remisiones"
                Case Else
                    Return Nothing
            End Select
        End Function

        ''' <summary>
        ''' Next number of the counter Nombre of the table. It is more than the last number the
        ''' counter gave and more than MAX(Campo) of the table, so it is never one already used in
        ''' that field. The counter keeps the number given.
        ''' </summary>
        ''' <param name="cnn">Open connection to the database</param>
        ''' <param name="Nombre">Name of the counter, e.g. "Foliote"</param>
        ''' <param name="Tabla">Table the counter belongs to</param>
        ''' <param name="Campo">Field of the table that carries the number</param>
        Public Function Foliar(ByVal cnn As Odbc.OdbcConnection, ByVal Nombre As String, _
                               ByVal Tabla As String, ByVal Campo As String) As Integer
            Dim Contador As Integer
            Dim Maximo As Integer
            Dim Siguiente As Integer

            Contador = Escalar(cnn, "SELECT Folio FROM foliaje WHERE Nombre = ? AND Tabla = ?", Nombre, Tabla)
            Maximo = Escalar(cnn, "SELECT MAX(" & Campo & ") FROM " & Tabla)
            Siguiente = Math.Max(Contador, Maximo) + 1

            ' (Nombre, Tabla) is the key of foliaje, so the first call creates the counter.
            Ejecutar(cnn, "INSERT INTO foliaje (Nombre, Tabla, Folio) VALUES (?, ?, ?) " & _
                          "ON DUPLICATE KEY UPDATE Folio = VALUES(Folio)", Nombre, Tabla, Siguiente)

            Return Siguiente
        End Function

        ''' <summary>
        ''' Last folio used in the series for the sales document ("RE-" delivery notes): the greater
        ''' of those in the document's table and those reserved in defolios. 0 when there is none.
        ''' </summary>
        Public Function UltimoFolioVentas(ByVal Documento As String, ByVal Serie As String) As Integer
            Dim Ultimo As Integer = 0
            Dim Tabla As String = TablaDeVentas(Documento)

            If Tabla <> Nothing Then
                Ultimo = Escalar(Conexion, "SELECT MAX(Factura) FROM " & Tabla & " WHERE Serie = ?", Serie)
            End If
            ' A folio reserved but not yet saved counts as used too.
            Ultimo = Math.Max(Ultimo, Escalar(Conexion, "SELECT MAX(Folio) FROM defolios WHERE Documento = ? AND Serie = ?", Documento, Serie))

            Return Ultimo
        End Function

        ''' <summary>
        ''' Reserves the folio in defolios and creates the new row of the table with the series,
        ''' folio, client and subtotal. Returns that row's Id; IdDefolio gets the Id of the
        ''' reservation, which the program deletes once the document is saved.
        ''' </summary>
        ''' <param name="Documento">Sales document, e.g. "RE-"</param>
        ''' <param name="Serie">Series of the folio</param>
        ''' <param name="Folio">Folio to reserve</param>
        ''' <param name="Tabla">Table of the document (with fields Serie, Factura, Cliente and Subtotal)</param>
        ''' <param name="Tipo">Number of the document given by the program; kept in the reservation</param>
        ''' <param name="IdDefolio">Returns the Id of the defolios row</param>
        ''' <param name="Cliente">Client key</param>
        ''' <param name="Subtotal">Subtotal of the document</param>
        Public Function FolioParaVentas(ByVal Documento As String, ByVal Serie As String, ByVal Folio As Integer, _
                                        ByVal Tabla As String, ByVal Tipo As Integer, ByRef IdDefolio As Integer, _
                                        ByVal Cliente As String, ByVal Subtotal As Double) As Integer
            'Apartar el folio
            Ejecutar(Conexion, "INSERT INTO defolios (Documento, Serie, Folio, Tabla, Tipo) VALUES (?, ?, ?, ?, ?)", _
                     Documento, Serie, Folio, Tabla, Tipo)
            IdDefolio = Escalar(Conexion, "SELECT LAST_INSERT_ID()")

            'Crear el documento
            Ejecutar(Conexion, "INSERT INTO " & Tabla & " (Serie, Factura, Cliente, Subtotal) VALUES (?, ?, ?, ?)", _
                     Serie, Folio, Cliente, Subtotal)

            Return Escalar(Conexion, "SELECT LAST_INSERT_ID()")
        End Function

    End Class

End Namespace
