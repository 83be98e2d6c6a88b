''' <summary>
''' Data of the running program (cApp): the open connection, the formats and the session.
''' </summary>
Public Class Aplicacion
    ''' <summary>
    ''' Connection opened at start with deBdD.AbrirBdD.
    ''' </summary>
    Public cnn As Odbc.OdbcConnection
    Public FormatoMoneda As String = "#,##0.00"
    Public FormatoFechas As String = "dd/MM/yyyy"
    ''' <summary>
    ''' Format of the dates written in SQL.
    ''' </summary>
    Public FechasSQL As String = "yyyy-MM-dd"
    ''' <summary>
    ''' Id (in marcas) of the brand that is invoiced; read from configuracion.
    ''' </summary>
    Public IdMarcaXfacturas As Integer
    ''' <summary>
    ''' Id (in marcas) of the brand sold by ticket; read from configuracion.
    ''' </summary>
    Public IdMarcaXtickets As Integer
    ''' <summary>
    ''' User signed in.
    ''' </summary>
    Public ClaveUser As String
End Class
