Imports System.Windows.Forms
''' <summary>
''' Holds stateless text helpers: placeholder replacement, amounts written out in words, Spanish
''' date-range phrases, tolerant number parsing and building WHERE/AND filters. CantidadEnMoneda
''' writes the integer part of the amount through NumeroAletras, which calls itself on smaller
''' pieces until it reaches a fixed word. jlVal strips formatting before handing the text to Val. No
''' fields are shared, so the methods can be called in any order on any instance.
''' </summary>
Public Class Cadenas
    ''' <summary>
    ''' Cambiar la palabra estandar XXX por el valor necesitado en la cadena
    ''' </summary>
    ''' <param name="stMensaje"></param>
    ''' <param name="stValor"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function CambXXX(ByVal stMensaje As String, ByVal stValor As String) As String

        ' CompareMethod.Text makes the match case-insensitive, so "xxx" or "Xxx" are replaced too;
        ' the empty arguments keep Replace's defaults of starting at the first character and
        ' replacing every occurrence.
        CambXXX = Replace(stMensaje, "XXX", stValor, , , CompareMethod.Text)

    End Function
    ''' <summary>
    ''' Generar una cantidad en Moneda
    ''' </summary>
    ''' <param name="Monto"></param>
    ''' <param name="NombreMoneda"></param>
    ''' <param name="AbreviaturaMoneda"></param>
    ''' <param name="Fracciones"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function CantidadEnMoneda(ByVal Monto As Double, Optional ByVal NombreMoneda As String = "PESOS MEXICANOS", Optional ByVal AbreviaturaMoneda As String = "MXN", Optional ByVal Fracciones As String = "100") As String
        Dim i16Un As Short
        Dim stLinea As String

        ' The cents come from the absolute fractional part, so a negative amount still gives
        ' positive cents. CShort rounds, which absorbs float error: 1.15 gives 0.1499… × 100 =
        ' 14.99…, rounded to 15.
        i16Un = CShort(Math.Abs(Monto - Fix(Monto)) * 100)
        ' For 1234.5 this gives "(MIL DOSCIENTOS TREINTA Y CUATRO PESOS MEXICANOS 50/100 MXN)".
        ' PadLeft turns 5 cents into "05".
        stLinea = "(" & NumeroAletras(Monto) & Space(1) & NombreMoneda & _
                    Space(1) & i16Un.ToString.PadLeft(2, "0") & "/" & _
                    Fracciones & Space(1) & AbreviaturaMoneda & ")"

        Return stLinea
    End Function
    ''' <summary>
    ''' Obtener la fecha completa desde el año hasta el día
    ''' </summary>
    ''' <param name="dtFechaI"></param>
    ''' <param name="dtFechaF"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function FechaCompleta(Optional ByVal dtFechaI As String = "", Optional ByVal dtFechaF As String = "") As String
        Dim iDiai, iDiaf As Byte
        Dim iMesi, iMesf As Byte
        Dim iAniI, iAniF As Integer
        Dim stEscribe As String = Nothing

        ' A date is used only if IsDate accepts it, so any text that is not a date counts as
        ' missing. When neither date is valid, the result stays Nothing.
        If IsDate(dtFechaI) Then
            ' DateValue drops any time part before the day, month and year are taken.
            dtFechaI = CStr(DateValue(dtFechaI))
            iDiai = CByte(Microsoft.VisualBasic.DateAndTime.Day(dtFechaI))
            iMesi = CByte(Microsoft.VisualBasic.DateAndTime.Month(dtFechaI))
            iAniI = Microsoft.VisualBasic.DateAndTime.Year(dtFechaI)
            If Not IsDate(dtFechaF) Then
                stEscribe = "Desde el " & iDiai & " de " & Format(DateValue(dtFechaI), "MMMM") & _
                            " del " & iAniI
            End If
        End If

        If IsDate(dtFechaF) Then
            dtFechaF = CStr(DateValue(dtFechaF))
            iDiaf = CByte(Microsoft.VisualBasic.DateAndTime.Day(dtFechaF))
            iMesf = CByte(Microsoft.VisualBasic.DateAndTime.Month(dtFechaF))
            iAniF = Microsoft.VisualBasic.DateAndTime.Year(dtFechaF)
            If Not IsDate(dtFechaI) Then
                stEscribe = "Hasta el " & iDiaf & " de " & Format(DateValue(dtFechaF), "MMMM") & _
                            " del " & iAniF
            End If
        End If

        ' With both dates, parts that repeat are written once. For example, the 3rd and the 10th
        ' of the same month and year give "Del 3 al 10 de <month> del <year>". The month name
        ' comes from the "MMMM" format of the current culture.
        If IsDate(dtFechaI) And IsDate(dtFechaF) Then
            If iAniI <> iAniF Then
                stEscribe = "Del " & iDiai & " de " & Format(DateValue(dtFechaI), "MMMM") & " del " & iAniI & _
                            " al " & iDiaf & " de " & Format(DateValue(dtFechaF), "MMMM") & " del " & iAniF
            ElseIf iMesi <> iMesf Then
                stEscribe = "Del " & iDiai & " de " & Format(DateValue(dtFechaI), "MMMM") & _
                            " al " & iDiaf & " de " & Format(DateValue(dtFechaF), "MMMM") & " del " & iAniF
            ElseIf iDiai <> iDiaf Then
                stEscribe = "Del " & iDiai & " al " & iDiaf & " de " & Format(DateValue(dtFechaF), "MMMM") & _
                            " del " & iAniF
            Else
                stEscribe = "Del " & iDiai & " de " & Format(DateValue(dtFechaF), "MMMM") & _
                            " del " & iAniF
            End If
        End If

        FechaCompleta = stEscribe

    End Function
    ''' <summary>
    ''' Toma un número contenido en una cadena y lo  convierte a su equivalente numérico. Es util para los ocasiones en que la función estándar Val() no devuelve un valor apropiado.
    ''' </summary>
    ''' <param name="stCantidad"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function jlVal(ByVal stCantidad As String) As Double

        Dim stAuxiliar As String
        ' "$1,234.50" becomes "1234.50", and Val reads it as 1234.5. Val always takes the period
        ' as the decimal point, and commas are removed, so a comma can never act as a decimal
        ' separator.
        stAuxiliar = Replace(stCantidad, "$", Nothing)
        stAuxiliar = Replace(stAuxiliar, ",", Nothing)
        stAuxiliar = Replace(stAuxiliar, Space(1), Nothing)

        jlVal = Val(stAuxiliar)

    End Function
    ''' <summary>
    ''' Recupera un entero y lo convierte a su cantidad en Letras.
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function NumeroAletras(ByVal value As Double) As String
        Dim ALetra As String

        ' Asigna parte entera
        value = Fix(value)

        ' Select Case takes the first Case that matches, so each exact value must stay above the
        ' "Is <" range that would also cover it. For example, 20 reaches "VEINTE" before "Is < 30"
        ' can catch it.
        Select Case value
            Case Is < 0
                ALetra = "MENOS " & NumeroAletras(-value)
            Case 0
                ALetra = "CERO"
            Case 1
                ALetra = "UN"
            Case 2
                ALetra = "DOS"
            Case 3
                ALetra = "TRES"
            Case 4
                ALetra = "CUATRO"
            Case 5
                ALetra = "CINCO"
            Case 6
                ALetra = "SEIS"
            Case 7
                ALetra = "SIETE"
            Case 8
                ALetra = "OCHO"
            Case 9
                ALetra = "NUEVE"
            Case 10
                ALetra = "DIEZ"
            Case 11
                ALetra = "ONCE"
            Case 12
                ALetra = "DOCE"
            Case 13
                ALetra = "TRECE"
            Case 14
                ALetra = "CATORCE"
            Case 15
                ALetra = "QUINCE"
            ' 16 to 19 join "DIECI" to the unit: 17 becomes "DIECISIETE".
            Case Is < 20
                ALetra = "DIECI" & NumeroAletras(value - 10)
            Case 20
                ALetra = "VEINTE"
            ' 21 to 29 join "VEINTI" to the unit: 21 becomes "VEINTIUN".
            Case Is < 30
                ALetra = "VEINTI" & NumeroAletras(value - 20)
            Case 30
                ALetra = "TREINTA"
            Case 40
                ALetra = "CUARENTA"
            Case 50
                ALetra = "CINCUENTA"
            Case 60
                ALetra = "SESENTA"
            Case 70
                ALetra = "SETENTA"
            Case 80
                ALetra = "OCHENTA"
            Case 90
                ALetra = "NOVENTA"
            ' Tens that are not round split into tens and units: 45 becomes "CUARENTA" + " Y " +
            ' "CINCO".
            Case Is < 100
                ALetra = NumeroAletras(Int(value \ 10) * 10) _
          & " Y " & NumeroAletras(value Mod 10)
            Case 100
                ALetra = "CIEN"
            Case Is < 200
                ALetra = "CIENTO " & NumeroAletras(value - 100)
            ' These hundreds are built as unit + "CIENTOS", so 200 becomes "DOSCIENTOS". 500, 700
            ' and 900 are irregular and have their own Cases.
            Case 200, 300, 400, 600, 800
                ALetra = NumeroAletras(Int(value \ 100)) & "CIENTOS"
            Case 500
                ALetra = "QUINIENTOS"
            Case 700
                ALetra = "SETECIENTOS"
            Case 900
                ALetra = "NOVECIENTOS"
            ' 234 becomes "DOSCIENTOS" + " " + "TREINTA Y CUATRO".
            Case Is < 1000
                ALetra = NumeroAletras(Int(value \ 100) * 100) & Space(1) _
          & NumeroAletras(value Mod 100)
            Case 1000
                ALetra = "MIL"
            Case Is < 2000
                ALetra = "MIL " & NumeroAletras(value Mod 1000)
            ' 25000 becomes "VEINTICINCO MIL". The remainder is appended only when it is not zero,
            ' so 25000 gets no trailing word.
            Case Is < 1000000
                ALetra = NumeroAletras(Int(value \ 1000)) & " MIL"
                If (value Mod 1000) <> 0 Then _
                ALetra = ALetra & Space(1) & NumeroAletras(value Mod 1000)

            Case 1000000
                ALetra = "UN MILLON"
            Case Is < 2000000
                ALetra = "UN MILLON " & NumeroAletras(value Mod 1000000)
            ' Int of the division gives the whole millions, and subtracting them leaves the
            ' remainder: 2500000 becomes "DOS MILLONES QUINIENTOS MIL".
            Case Is < 1000000000000
                ALetra = NumeroAletras(Int(value / 1000000)) & " MILLONES"
                If (value - Int(value / 1000000) * 1000000) <> 0 Then _
                    ALetra = ALetra & Space(1) & NumeroAletras(value - Int(value / _
                    1000000) * 1000000)
            Case 1000000000000
                ALetra = "UN BILLON"
            Case Is < 2000000000000
                ALetra = "UN BILLON " & NumeroAletras(value - _
        (Int(value / 1000000000000) * 1000000000000))
            ' Amounts of 2 × 10^12 and above are counted in BILLONES of 10^12, with the remainder
            ' written after them.
            Case Else
                ALetra = NumeroAletras(Int(value / 1000000000000)) _
                    & " BILLONES"
                If (value - Int(value / 1000000000000) * 1000000000000) <> 0 Then _
                    ALetra = ALetra & Space(1) & NumeroAletras(value - Int(value / _
                    1000000000000) * 1000000000000)
        End Select

        NumeroAletras = ALetra

    End Function
    ''' <summary>
    ''' Inserta la palabra AND cuando ya se ha usado previamente where o la palabra WHERE cuando no se ha usado previamente.
    ''' </summary>
    ''' <param name="Filtro"></param>
    ''' <param name="stAconcatenar"></param>
    ''' <remarks></remarks>
    Sub SumaWhereAnd(ByRef Filtro As String, Optional ByVal stAconcatenar As String = Nothing)
        Dim iCaracter As Integer
        ' LCase makes the search for "where" case-insensitive. When it is not found, Filtro is
        ' replaced by " WHERE " rather than appended to.
        iCaracter = InStr(LCase(Filtro), "where")
        If iCaracter <> 0 Then
            Filtro = Filtro & " AND "
        Else
            Filtro = " WHERE "
        End If
        ' For example, " WHERE a=1" with "b=2" becomes " WHERE a=1 AND b=2".
        If stAconcatenar <> Nothing Then Filtro = Filtro & stAconcatenar

    End Sub

End Class
