''' <summary>
''' Helpers that the library's classes call through the module name.
''' </summary>
Public Module SuModulo

    ''' <summary>
    ''' True when the file exists; Nothing or an empty path gives False.
    ''' </summary>
    Public Function HayArchivo_(ByVal stArchivo As String) As Boolean
        If stArchivo = Nothing Then Return False
        Return IO.File.Exists(stArchivo)
    End Function

    ''' <summary>
    ''' Reversible encoding of the INI values (blDelIni True) and of the access file (False), on
    ''' Criptografia's own tables. Nothing or empty is returned as given, and a text that cannot be
    ''' decoded gives Nothing.
    ''' </summary>
    Public Function DEncriptar(ByVal stTexto As String, ByVal blEncriptar As Boolean, ByVal blDelIni As Boolean) As String
        If stTexto = Nothing Then Return stTexto
        Dim deCripto As New Criptografia
        Dim byTabla As Byte = IIf(blDelIni, 1, 2)
        Try
            If blEncriptar Then Return deCripto.EncriptaPZ(stTexto, byTabla)
            Return deCripto.DesEncriptaPZ(stTexto, byTabla)
        Catch ex As ArgumentException
            Return Nothing
        End Try
    End Function

    Public Function jlVal_(ByVal stCantidad As String) As Double
        Return New Cadenas().jlVal(stCantidad)
    End Function

End Module
