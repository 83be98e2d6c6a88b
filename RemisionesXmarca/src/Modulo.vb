''' <summary>
''' Objects and helpers shared by the whole program.
''' </summary>
Module Modulo
    ''' <summary>
    ''' Connection data and SQL helpers of the library.
    ''' </summary>
    Public deBdD As New BasesDD
    ''' <summary>
    ''' Open connection, formats and data of the session.
    ''' </summary>
    Public cApp As New Aplicacion
    ''' <summary>
    ''' INI file beside the program: connection data (Conectar) and grid column widths
    ''' (LeerTamañosDGV).
    ''' </summary>
    Public stElINI As String = IO.Path.Combine(Application.StartupPath, "RemisionesXmarca.ini")

    ''' <summary>
    ''' Opens the query on cApp.cnn through BasesDD.AbrirConsulta. Returns True when there are rows;
    ''' the reader then already stands on the first one (HasRows reads it), and the next Read gives
    ''' that same row again.
    ''' </summary>
    ''' <param name="drRegis">Reader variable that receives the query</param>
    ''' <param name="stConsulta">Table and condition, or a whole SELECT</param>
    ''' <param name="stCampos">Fields to read</param>
    ''' <param name="blCerrarAnterior">Closes first a reader still open in drRegis</param>
    Public Function AbrirConsulta(ByRef drRegis As Odbc.OdbcDataReader, ByVal stConsulta As String, _
                                  Optional ByVal stCampos As String = "*", _
                                  Optional ByVal blCerrarAnterior As Boolean = False) As Boolean
        If blCerrarAnterior AndAlso drRegis IsNot Nothing Then
            If Not drRegis.IsClosed Then drRegis.Close()
        End If

        Return deBdD.AbrirConsulta(drRegis, cApp.cnn, stConsulta, stCampos)
    End Function

    ''' <summary>
    ''' Fills the grid with the query (BasesDD.AbrirTabla on cApp.cnn) and returns whether rows came.
    ''' </summary>
    ''' <param name="dgvGrid">Grid to fill</param>
    ''' <param name="stConsulta">Table and condition, or a whole SELECT</param>
    ''' <param name="stCampos">Fields to show</param>
    ''' <param name="stVentana">Name of the window, for the INI section of the widths</param>
    ''' <param name="blTamaños">Takes the column widths from the INI (and writes them there the first time)</param>
    ''' <param name="blNumerar">Numbers the rows in the row header</param>
    ''' <param name="inAltoRenglon">Height of the rows; 0 leaves the grid's</param>
    ''' <param name="sgTamañoLetra">Font size of the cells; 0 leaves the grid's</param>
    Public Function AbrirDataGrid(ByVal dgvGrid As DataGridView, ByVal stConsulta As String, _
                                  Optional ByVal stCampos As String = "*", _
                                  Optional ByVal stVentana As String = Nothing, _
                                  Optional ByVal blTamaños As Boolean = True, _
                                  Optional ByVal blNumerar As Boolean = True, _
                                  Optional ByVal inAltoRenglon As Integer = 0, _
                                  Optional ByVal sgTamañoLetra As Single = 0) As Boolean
        Dim dtAdapter As Object = Nothing
        Dim dtSet As New DataSet
        Dim blHay As Boolean
        Dim Cont As New Controles

        blHay = deBdD.AbrirTabla(dtAdapter, dtSet, cApp.cnn, stConsulta, stCampos)

        ' The row template and the font are set before binding, so every row takes them.
        If inAltoRenglon > 0 Then dgvGrid.RowTemplate.Height = inAltoRenglon
        If sgTamañoLetra > 0 Then dgvGrid.DefaultCellStyle.Font = New Font(dgvGrid.Font.FontFamily, sgTamañoLetra)
        dgvGrid.DataSource = dtSet.Tables(0)

        If blTamaños Then Cont.LeerTamañosDGV(stVentana, dgvGrid, stElINI)
        If blNumerar Then Cont.NumerarDGV(dgvGrid)

        Cont = Nothing
        Return blHay
    End Function

    ''' <summary>
    ''' Shows pelmeDex's MsgBoxJL and returns the number of the button pressed (1 for the first).
    ''' </summary>
    ''' <param name="stMensaje">Message</param>
    ''' <param name="stTitulo">Title</param>
    ''' <param name="arBotones">Texts of the buttons; Nothing gives the single "Aceptar"</param>
    ''' <param name="Icono">Icon of the message</param>
    ''' <param name="bySegundos">Seconds before the default button presses itself; 0 waits</param>
    ''' <param name="byDefault">Button pressed by Enter</param>
    ''' <param name="byCancel">Button pressed by Escape</param>
    ''' <param name="blDegradado">True keeps MsgBoxJL's gradient background; False, a plain one</param>
    Public Function jlMsgBox(ByVal stMensaje As String, ByVal stTitulo As String, _
                             Optional ByVal arBotones() As String = Nothing, _
                             Optional ByVal Icono As MessageBoxIcon = MessageBoxIcon.None, _
                             Optional ByVal bySegundos As Byte = 0, _
                             Optional ByVal byDefault As Byte = 1, _
                             Optional ByVal byCancel As Byte = 1, _
                             Optional ByVal blDegradado As Boolean = True) As Byte
        Dim Msg As New MsgBoxJL
        Dim stBoton As String

        With Msg
            .Mensaje = stMensaje
            .Titulo = stTitulo
            If arBotones IsNot Nothing Then
                For Each stBoton In arBotones
                    .AgregarBoton(stBoton)
                Next
            End If
            .Icono = Icono
            .Segundos = bySegundos
            .BotonDefault = byDefault
            .BotonCancel = byCancel
            If Not blDegradado Then .ColorFondo = ColorTranslator.ToWin32(SystemColors.Control)
            .Mostrar()
            jlMsgBox = .NumeroBoton
        End With

        Msg = Nothing
    End Function

    ''' <summary>
    ''' Asks with the buttons "Sí" and "No"; True when "Sí" is pressed.
    ''' </summary>
    ''' <param name="blDegradado">As in jlMsgBox</param>
    Public Function SiOno(ByVal stMensaje As String, ByVal stTitulo As String, _
                          Optional ByVal blDegradado As Boolean = True) As Boolean
        Return jlMsgBox(stMensaje, stTitulo, New String() {"Sí", "No"}, MessageBoxIcon.Question, 0, 1, 2, blDegradado) = 1
    End Function

    ''' <summary>
    ''' Number in a text with "$", thousands commas or spaces (Cadenas.jlVal).
    ''' </summary>
    Public Function jlVal(ByVal stCantidad As String) As Double
        Dim Cad As New Cadenas

        jlVal = Cad.jlVal(stCantidad)
        Cad = Nothing
    End Function

End Module
