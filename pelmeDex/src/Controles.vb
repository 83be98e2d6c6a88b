Imports System.Windows.Forms
Public Class Controles
    Private Sub PonerMascara(ByVal mkeFecha As MaskedTextBox, ByVal stMascara As String)
        mkeFecha.Mask = stMascara
    End Sub
    ''' <summary>
    ''' Graba en el Archivo INI la cantidad de pixeles seleccionados por el usuario en la Columna indicada del Control DataGridView. Si la columna es negativa entonces se procesara sobre el RowHeader. si la Ventana es Nothing entonces tomara el nombre de la Ventana del padre
    ''' </summary>
    ''' <param name="NombreVentana"></param>
    ''' <param name="objDGV"></param>
    ''' <param name="Columna"></param>
    ''' <param name="Tamaño"></param>
    ''' <param name="cElINI"></param>
    ''' <remarks></remarks>
    Sub GrabaTamañoColumnaDGV(ByVal NombreVentana As String, ByVal objDGV As DataGridView, ByVal Columna As Short, ByVal Tamaño As Short, ByVal cElINI As String)
        Dim Archivo As New DeINIs

        If Columna < 0 Then
            Archivo.EscribeIni(NombreVentana & " - " & objDGV.Name, "RowHeader", Tamaño.ToString, cElINI)
        Else
            Archivo.EscribeIni(NombreVentana & " - " & objDGV.Name, "Columna " & Columna.ToString, CStr(Tamaño), cElINI)
        End If

        Archivo = Nothing

    End Sub
    ''' <summary>
    ''' Transforma la Tecla Enter en la Tecla TAB apoyado tambien por la tecla de Apostrofe que: Si es Apostrofe se cambia por Comillas, y se usa para mayusculizar o minusculizar un dato capturado
    ''' </summary>
    ''' <param name="Tecla"></param>
    ''' <param name="Plantilla"></param>
    ''' <remarks></remarks>
    Sub jlEnter(ByRef Tecla As KeyPressEventArgs, Optional ByVal Plantilla As String = "")

        Dim shAscii As Short

        shAscii = Asc(Tecla.KeyChar)

        If shAscii = Keys.Enter Then

            Tecla.Handled = True
            SendKeys.Send("{TAB}")

        Else

            If Tecla.KeyChar = "'" Then
                Tecla.KeyChar = """"
            End If

            If Plantilla <> Nothing Then
                Select Case Plantilla
                    Case "!"    'Mayusculiza y rechaza caracter diagonal invertida
                        Tecla.KeyChar = UCase(Tecla.KeyChar)
                        If Tecla.KeyChar = "\" Then
                            Tecla.Handled = True
                        End If
                    Case "¡"    'Minusculiza y rechaza caracter diagonal invertida
                        Tecla.KeyChar = LCase(Tecla.KeyChar)
                        If Tecla.KeyChar = "\" Then
                            Tecla.Handled = True
                        End If
                    Case "9"
                        If Not (shAscii = 8 Or shAscii = 46 Or shAscii = 45 Or (shAscii >= 48 And shAscii <= 57)) Then
                            Tecla.KeyChar = Chr(27)
                            Beep()
                        End If
                    Case "T"
                        If Not (shAscii = 8 Or shAscii = 46 Or (shAscii >= 48 And shAscii <= 58)) Then
                            Tecla.KeyChar = Chr(27)
                            Beep()
                        End If
                End Select
            End If

        End If

    End Sub
    ''' <summary>
    ''' Toma los valores almacenados en el archivo de INIciales para los tamaños de REnglon y Columnas del DataGridView
    ''' </summary>
    ''' <param name="NombreVentana"></param>
    ''' <param name="objDGV"></param>
    ''' <param name="cElIni"></param>
    ''' <remarks></remarks>
    Sub LeerTamañosDGV(ByVal NombreVentana As String, ByVal objDGV As DataGridView, ByVal cElIni As String)
        Dim i As Integer
        Dim Archivo As New DeINIs

        With objDGV
            .RowHeadersWidth = Archivo.LeerInicialesDelIni(NombreVentana & " - " & objDGV.Name, "RowHeader", .RowHeadersWidth.ToString, cElIni)
            For i = 0 To .Columns.Count - 1
                .Columns(i).Width = Archivo.LeerInicialesDelIni(NombreVentana & " - " & objDGV.Name, "Columna " & CStr(i), CStr(.Columns(i).Width), cElIni)
            Next
        End With

        Archivo = Nothing

    End Sub
    ''' <summary>
    ''' Numera todas las filas del DataGridView especificado
    ''' </summary>
    ''' <param name="objDGV"></param>
    ''' <remarks></remarks>
    Sub NumerarDGV(ByVal objDGV As DataGridView)
        For Each vbRow As DataGridViewRow In objDGV.Rows
            NumerarFilaDGV(objDGV, vbRow.Index)
        Next
    End Sub
    ''' <summary>
    ''' Numera la Fila indicada en el DataGridView especificado, debe ir colocado en el evento RowEnter del DataGridView
    ''' </summary>
    ''' <param name="objDGV"></param>
    ''' <param name="inRenglon"></param>
    ''' <remarks></remarks>
    Sub NumerarFilaDGV(ByVal objDGV As DataGridView, ByVal inRenglon As Integer)
        With objDGV
            .Rows(inRenglon).HeaderCell.Value = (inRenglon + 1).ToString
        End With

    End Sub
    ''' <summary>
    ''' Cambiar la mascara del control de edición especificado, y ejecda el texto especificado.
    ''' </summary>
    ''' <param name="mkeFecha"></param>
    ''' <param name="stMascara"></param>
    ''' <param name="stFormato"></param>
    ''' <remarks></remarks>
    Sub ResaltaMaskEdit(ByVal mkeFecha As MaskedTextBox, Optional ByVal stMascara As String = "00/00/0000", Optional ByVal stFormato As String = "dd/MM/yyyy")

        ' The mask goes first: Mono's MaskedTextBox drops the text when its mask changes.
        Dim stFecha As String = mkeFecha.Text
        PonerMascara(mkeFecha, stMascara)

        If IsDate(stFecha) Then
            mkeFecha.Text = Format(DateValue(stFecha), stFormato)
        End If

        mkeFecha.SelectAll()

    End Sub
    ''' <summary>
    ''' Simular las teclas Arriba y Abajo con Tab y ShiftTab
    ''' </summary>
    ''' <param name="KeyCode"></param>
    ''' <remarks></remarks>
    Sub Teclas(ByVal KeyCode As Integer)

        If KeyCode = Keys.Up Then
            SendKeys.Send("+{TAB}") 'ShiftTab
        ElseIf KeyCode = Keys.Down Then
            SendKeys.Send("{TAB}")  'Tab
        End If

    End Sub
    ''' <summary>
    ''' Formatear el control mkeFecha con el Formato stFormato, si la fecha está vacia cambia la mascara a stMascara.
    ''' </summary>
    ''' <param name="mkeFecha"></param>
    ''' <param name="stMascara"></param>
    ''' <param name="stFormato"></param>
    ''' <remarks></remarks>
    Sub ValidaMaskEdit(ByVal mkeFecha As MaskedTextBox, Optional ByVal stMascara As String = "00/00/0000", Optional ByVal stFormato As String = "dd/MMM/yyyy")

        If IsDate(mkeFecha.Text) Then
            Dim fecha As DateTime = DateValue(mkeFecha.Text)

            mkeFecha.Mask = Nothing
            mkeFecha.Text = Format(fecha, stFormato)
        Else
            ' An empty string rather than Nothing: Mono's MaskedTextBox throws on Nothing.
            mkeFecha.Text = ""
            PonerMascara(mkeFecha, stMascara)
        End If

    End Sub

End Class
