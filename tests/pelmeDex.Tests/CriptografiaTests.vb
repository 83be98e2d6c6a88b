''' <summary>
''' Checks a character-shift cipher. Encripta and Desencripta round-trip text, EncriptaPZ and
''' DesEncriptaPZ shift by a table of ten steps chosen by a key, and DEncriptar uses table 2 with a
''' direction flag. A backslash produced by shifting is stored as Chr(192). AsignarCodecs replaces
''' the keys that AuxiliarUsuarios puts into its SQL ENCODE expressions.
''' </summary>
Public Class CriptografiaTests
    <Fact>
    Public Sub UnaContraseñaSeGuardaCifradaYseRecupera()
        Dim cripto As New Criptografia
        Dim stClave As String = "Año\Pelmé\2024 ñú"
        ' The result must differ from the input, and decoding restores backslashes, accented
        ' letters and spaces.
        Dim stCifrada As String = cripto.Encripta(stClave)
        Assert.NotEqual(stClave, stCifrada)
        Assert.Equal(stClave, cripto.Desencripta(stCifrada))
    End Sub

    <Fact>
    Public Sub LaDiagonalCifradaSeVuelveChr192()
        Dim cripto As New Criptografia
        ' "S" (83) plus the first step of table 1 (9) would be "\" (92).
        Assert.Equal(Chr(192), cripto.Encripta("S"))
        Assert.Equal("S", cripto.Desencripta(Chr(192)))
        ' A literal backslash in the input and an S that codes to Chr(192) both come back as they
        ' were.
        Assert.Equal("xSx\S", cripto.Desencripta(cripto.Encripta("xSx\S")))
        ' Twenty letters reuse each step twice, so the substitution must also hold wherever the
        ' first step comes round again.
        Assert.DoesNotContain("\", cripto.Encripta("SSSSSSSSSSSSSSSSSSSS"))
    End Sub

    <Fact>
    Public Sub CadaTablaDesplazaConSusPasos()
        Dim cripto As New Criptografia
        Dim pasos As New Dictionary(Of Byte, Integer()) From {
            {1, {9, 8, 7, 6, 5, 4, 3, 2, 1, 10}}, {2, {3, 4, 5, 6, 7, 8, 9, 10, 2, 1}},
            {3, {8, 9, 10, 1, 2, 3, 4, 5, 6, 7}}, {4, {6, 5, 4, 3, 2, 1, 10, 9, 8, 7}},
            {5, {10, 9, 8, 7, 6, 5, 4, 3, 2, 1}}, {0, {4, 3, 2, 1, 5, 6, 7, 8, 9, 10}},
            {7, {4, 3, 2, 1, 5, 6, 7, 8, 9, 10}}}
        Dim stTexto As String = "abcdefghijkl"
        For Each tabla In pasos
            Dim stEsperado As String = ""
            For i As Integer = 0 To stTexto.Length - 1
                ' Each character is shifted up by the step at i Mod 10, so the eleventh and
                ' twelfth letters reuse the first two steps. For example, with key 5, "a" (97)
                ' plus 10 gives "k" (107).
                stEsperado &= ChrW(AscW(stTexto(i)) + tabla.Value(i Mod 10))
            Next
            ' Keys 0 and 7 are expected to shift the same way.
            Dim stCifrada As String = cripto.EncriptaPZ(stTexto, tabla.Key)
            Assert.Equal(stEsperado, stCifrada)
            Assert.Equal(stTexto, cripto.DesEncriptaPZ(stCifrada, tabla.Key))
        Next
        ' Encripta is table 1 (the INI values); the access file uses table 2.
        Assert.Equal(cripto.EncriptaPZ(stTexto, 1), cripto.Encripta(stTexto))
        ' A second argument of True encodes and False decodes, both with table 2.
        Assert.Equal(cripto.EncriptaPZ(stTexto, 2), SuModulo.DEncriptar(stTexto, True, False))
        Assert.Equal(stTexto, SuModulo.DEncriptar(cripto.EncriptaPZ(stTexto, 2), False, False))
    End Sub

    <Fact>
    Public Sub DEncriptarNuncaLanzaExcepcion()
        ' Nothing comes back as Nothing and an empty string as empty, in either direction.
        Assert.Null(SuModulo.DEncriptar(Nothing, True, True))
        Assert.Null(SuModulo.DEncriptar(Nothing, False, False))
        Assert.Equal("", SuModulo.DEncriptar("", False, True))
        Dim cripto As New Criptografia
        ' Characters below the step cannot be decoded, and the top of the code page cannot be coded.
        Assert.Null(cripto.Desencripta(ChrW(1)))
        Assert.Null(cripto.Encripta(ChrW(255)))
    End Sub

    <Fact>
    Public Sub AsignarCodecsCambiaLasClavesDeAuxiliarUsuarios()
        Dim aux As New AuxiliarUsuarios
        Assert.Equal("ENCODE('JUAN','963')", aux.EscribeUsuario("JUAN"))
        Dim cripto As New Criptografia
        ' The four keys are given in order: user, name, password, modules.
        cripto.AsignarCodecs(aux, "u1", "n2", "p3", "m4")
        Assert.Equal("ENCODE('JUAN','u1')", aux.EscribeUsuario("JUAN"))
        Assert.Equal("ENCODE('Juan Pérez','n2')", aux.EscribeNombre("Juan Pérez"))
        ' The single quote in the password is doubled inside the SQL literal.
        Assert.Equal("ENCODE('s3cr''eto','p3')", aux.EscribePassword("s3cr'eto"))
        Assert.Equal("ENCODE('1,2','m4')", aux.EscribeModulos("1,2"))
    End Sub
End Class
