Public Class Criptografia
    ''' <summary>
    ''' Encriptación y desencriptación usando el método ASCII. Retorna la cadena convertida
    ''' </summary>
    ''' <param name="sTexto"></param>
    ''' <param name="byNo"></param>
    ''' <param name="blEncripta"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ConvierteFromPZ(ByVal sTexto As String, ByVal byNo As Byte, ByVal blEncripta As Boolean) As String

        Dim intContador As Integer  'Variable que controla el número de Ciclos del For
        Dim intPaso As Integer
        Dim sAux As String          'Variable que guarda el caracter que se va a cambiar de tabla
        Dim sFinal As String        'Variable que guarda la Palabra cambiada
        Dim byArr(10) As Byte       'Arreglo

        sFinal = Nothing

        'Self String, Estructura general del arreglo
        If byNo = 1 Then
            byArr(1) = 9
            byArr(2) = 8
            byArr(3) = 7
            byArr(4) = 6
            byArr(5) = 5
            byArr(6) = 4
            byArr(7) = 3
            byArr(8) = 2
            byArr(9) = 1
            byArr(10) = 10
        ElseIf byNo = 2 Then
            byArr(1) = 3
            byArr(2) = 4
            byArr(3) = 5
            byArr(4) = 6
            byArr(5) = 7
            byArr(6) = 8
            byArr(7) = 9
            byArr(8) = 10
            byArr(9) = 2
            byArr(10) = 1
        ElseIf byNo = 3 Then
            byArr(1) = 8
            byArr(2) = 9
            byArr(3) = 10
            byArr(4) = 1
            byArr(5) = 2
            byArr(6) = 3
            byArr(7) = 4
            byArr(8) = 5
            byArr(9) = 6
            byArr(10) = 7
        ElseIf byNo = 4 Then
            byArr(1) = 6
            byArr(2) = 5
            byArr(3) = 4
            byArr(4) = 3
            byArr(5) = 2
            byArr(6) = 1
            byArr(7) = 10
            byArr(8) = 9
            byArr(9) = 8
            byArr(10) = 7
        ElseIf byNo = 5 Then
            byArr(1) = 10
            byArr(2) = 9
            byArr(3) = 8
            byArr(4) = 7
            byArr(5) = 6
            byArr(6) = 5
            byArr(7) = 4
            byArr(8) = 3
            byArr(9) = 2
            byArr(10) = 1
        Else
            byArr(1) = 4
            byArr(2) = 3
            byArr(3) = 2
            byArr(4) = 1
            byArr(5) = 5
            byArr(6) = 6
            byArr(7) = 7
            byArr(8) = 8
            byArr(9) = 9
            byArr(10) = 10
        End If

        intPaso = 1

        For intContador = 1 To Len(sTexto)
            sAux = Mid(sTexto, intContador, 1)
            If blEncripta Then
                sAux = Chr(Asc(sAux) + byArr(intPaso))
                If Asc(sAux) = 92 Then
                    sAux = Chr(192)
                End If
            Else
                If Asc(sAux) = 192 Then
                    sAux = "\"
                End If
                sAux = Chr(Asc(sAux) - byArr(intPaso))
            End If

            sFinal = sFinal & sAux
            intPaso = intPaso + 1

            If intPaso > 10 Then
                intPaso = 1
            End If
        Next

        Return (sFinal)

    End Function
    ''' <summary>
    ''' Asigna los valores del Archivo INI a las Variables de Accesos
    ''' </summary>
    ''' <param name="deAuxUs">Se pasa la DLL de Auxiliar de Usuarios.</param>
    ''' <param name="CodecUsuario"></param>
    ''' <param name="CodecNombre"></param>
    ''' <param name="CodecPassword"></param>
    ''' <param name="CodecModulos"></param>
    ''' <remarks>Declare las Variables en Módulos como Variables Públicas</remarks>
    Sub AsignarCodecs(ByRef deAuxUs As AuxiliarUsuarios, ByVal CodecUsuario As String, _
            ByVal CodecNombre As String, ByVal CodecPassword As String, _
            ByVal CodecModulos As String)

        With deAuxUs
            .CodecUsuario = CodecUsuario
            .CodecNombre = CodecNombre
            .CodecPassword = CodecPassword
            .CodecModulos = CodecModulos
        End With

    End Sub
    ''' <summary>
    ''' Desencriptante
    ''' </summary>
    ''' <param name="stCadena"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function Desencripta(ByVal stCadena As String) As String
        Desencripta = SuModulo.DEncriptar(stCadena, False, True)
    End Function
    ''' <summary>
    ''' Función de Desencriptación usando el método ASCII
    ''' </summary>
    ''' <param name="sTexto"></param>
    ''' <param name="byNo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function DesEncriptaPZ(ByVal sTexto As String, ByVal byNo As Byte) As String

        DesEncriptaPZ = ConvierteFromPZ(sTexto, byNo, False)

    End Function
    ''' <summary>
    ''' Encriptante
    ''' </summary>
    ''' <param name="stCadena"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function Encripta(ByVal stCadena As String) As String
        Encripta = SuModulo.DEncriptar(stCadena, True, True)
    End Function
    ''' <summary>
    ''' Función de Encriptación usando el método ASCII
    ''' </summary>
    ''' <param name="sTexto"></param>
    ''' <param name="byNo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function EncriptaPZ(ByVal sTexto As String, ByVal byNo As Byte) As String

        EncriptaPZ = ConvierteFromPZ(sTexto, byNo, True)

    End Function

End Class
