' Two unrelated helpers and a settings record. CamposBinPZ.ExtraeRPT rebuilds a file from database
' rows that each hold one binary chunk, appending the chunks in numeric order to a file on disk.
' ComunDeControles attaches shared keyboard, focus-colour and validation handlers to WinForms
' controls registered through Crear. It stores a template, an allow-empty flag and a mask per
' lowercase control name in four parallel arrays. When a TextBox or ComboBox gains focus its
' settings are looked up and cached in fields, and the later key, lost-focus and validating
' handlers work on that cached control and those settings, so GotFocus must run before them.
Option Explicit On
Imports System.Windows.Forms
Imports System.IO

Public Class CamposBinPZ
    ''' <summary>
    ''' Returns True only when the query opens and the output file exists afterwards; when the query
    ''' does not open, nothing is written and False is returned.
    ''' </summary>
    Public Function ExtraeRPT(ByVal deBdD As BasesDD, ByVal stArchivoRpt As String, ByVal laConn As System.Data.Odbc.OdbcConnection, ByVal laTabla As String, ByVal campoLlave As String, ByVal campoNumero As String, ByVal campoTexto As String, ByVal enQueRuta As String, Optional ByVal conOtroNombre As String = Nothing) As Boolean
        ExtraeRPT = False
        Dim Registros As System.Data.Odbc.OdbcDataReader = Nothing
        ' Single quotes in the key value are doubled before it goes into the WHERE text, so a name
        ' a'b.rpt becomes 'a''b.rpt'; rows are sorted by the number column so the chunks are
        ' appended in that order.
        If deBdD.AbrirConsulta(Registros, laConn, laTabla & " WHERE " & campoLlave & " = '" & Replace(stArchivoRpt, "'", "''") & "' ORDER BY " & campoNumero, "*") Then

            ' Makes sure the folder ends in a separator so a file name can simply be concatenated,
            ' e.g. "reports" becomes "reports\" on Windows.
            If Right(enQueRuta, 1) <> IO.Path.DirectorySeparatorChar Then
                enQueRuta = enQueRuta & IO.Path.DirectorySeparatorChar
            End If
            ' A Nothing or empty conOtroNombre (VB treats both as equal to Nothing) falls back to
            ' the stored name, so the output keeps the name used as the database key.
            If conOtroNombre = Nothing Then
                conOtroNombre = stArchivoRpt
            End If
            conOtroNombre = enQueRuta & conOtroNombre

            ' Each chunk passes through this fixed scratch file in the target folder; it is
            ' overwritten for every row and deleted after the loop.
            Dim rutaTMP As String = enQueRuta & "TmpRpt_.bnr"
            ' The target is deleted and recreated empty so the appends below start from zero bytes
            ' instead of extending an older file with the same name.
            If File.Exists(conOtroNombre) Then File.Delete(conOtroNombre)
            Dim fsArchivo As New FileStream(conOtroNombre, FileMode.Create)
            fsArchivo.Close()
            While Registros.Read
                ' For each row, ExtraerArchivoBLOB writes the blob bytes to the scratch file,
                ' which is then read back and appended (the True argument) to the target.
                deBdD.ExtraerArchivoBLOB(CType(Registros(campoTexto), Byte()), rutaTMP)
                My.Computer.FileSystem.WriteAllBytes(conOtroNombre, My.Computer.FileSystem.ReadAllBytes(rutaTMP), True)
                ' Lets the UI process pending messages between chunks while a long extraction
                ' runs.
                Application.DoEvents()
            End While
            If File.Exists(rutaTMP) Then File.Delete(rutaTMP)
            ExtraeRPT = File.Exists(conOtroNombre)
        End If
        Registros.Close()
        Return ExtraeRPT
    End Function
End Class

''' <summary>
''' Plain holder of one grid column's settings: position, control type, template, length, formats,
''' mask, validator and related text, with no behaviour of its own.
''' </summary>
Class clsColumnasGrid
    Public Columna As Short
    Public TipoControl As Short
    Public Plantilla As String
    Public Longitud As Byte
    Public Formato As String
    Public FormatoFecha As String
    Public Mascara As String
    Public Validador As String
    Public ShiftF1 As String
    Public LlenarCombos As String
    Public TamañoFuenteCheckBox As Single
    Public DespuesDeEditar As String

End Class

''' <summary>
''' One instance can manage any number of controls; set the colour and border properties before
''' calling Crear, because Crear applies the normal background and border style at registration
''' time.
''' </summary>
Public Class ComunDeControles
    Private deControles As New Controles
    Private i As Short
    Private prSuPlantilla As String
    Private prSuMascara As String
    Private prPermiteVacio As Boolean
    ''' <summary>
    ''' prNombres, prPlantilla, prPermitirVacio and prMascara are parallel: index k in each
    ''' describes the control whose lowercase name is prNombres(k).
    ''' </summary>
    Private prPlantilla() As String = {}
    Private prPermitirVacio() As Boolean = {}
    Private prNombres() As String = {}
    Private prMascara() As String = {}
    ''' <summary>
    ''' The per-type arrays only keep references to registered controls; the handlers find settings
    ''' through the name arrays, not through these.
    ''' </summary>
    Private unTextB() As System.Windows.Forms.TextBox = {}
    ''' <summary>
    ''' TextB and ComB hold the control that last received focus; the other handlers act on these
    ''' fields rather than on sender.
    ''' </summary>
    Private TextB As System.Windows.Forms.TextBox
    Private unChckB() As System.Windows.Forms.CheckBox = {}
    Private unRadBt() As System.Windows.Forms.RadioButton = {}
    Private unCmbBx() As System.Windows.Forms.ComboBox = {}
    Private ComB As System.Windows.Forms.ComboBox
    Private unLisBx() As System.Windows.Forms.ListBox = {}
    Private unDtPck() As System.Windows.Forms.DateTimePicker = {}
    Private mvFondoGotFocus As Drawing.Color
    Private mvFondoNormal As Drawing.Color
    Private mvTextBoxSinBorde As Boolean = False
    Public WriteOnly Property FondoGotFocus() As Drawing.Color
        Set(ByVal Value As Drawing.Color)
            mvFondoGotFocus = Value
        End Set
    End Property
    Public WriteOnly Property FondoNormal() As Drawing.Color
        Set(ByVal Value As Drawing.Color)
            mvFondoNormal = Value
        End Set
    End Property
    Public WriteOnly Property TextBoxSinBorde() As Boolean
        Set(ByVal Value As Boolean)
            mvTextBoxSinBorde = Value
        End Set
    End Property

    ''' <summary>
    ''' Linear search by lowercase name where the first match wins, so registering the same name
    ''' twice leaves the later settings unused; with no match the template is Nothing and empty
    ''' values are allowed.
    ''' </summary>
    Private Sub ObtenerOtrosParam(ByVal NombreControl As String)
        prSuPlantilla = Nothing
        prPermiteVacio = True
        For i = 0 To prNombres.Length - 1
            If prNombres(i) = NombreControl.ToLower Then
                prSuPlantilla = prPlantilla(i)
                prPermiteVacio = prPermitirVacio(i)
                prSuMascara = prMascara(i)
                Exit For
            End If
        Next
    End Sub

    Private Sub ComboBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        ComB = CType(sender, ComboBox)
        ObtenerOtrosParam(ComB.Name)
        ' Comparing a Color with Nothing compares against the default empty Color, so the focus
        ' colour is applied only once FondoGotFocus has been set.
        If mvFondoGotFocus <> Nothing Then
            ComB.BackColor = mvFondoGotFocus
        End If
    End Sub
    Private Sub ComboBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        deControles.jlEnter(e, prSuPlantilla)
    End Sub
    Private Sub ComboBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        If mvFondoNormal <> Nothing Then
            ComB.BackColor = mvFondoNormal
        End If
    End Sub
    Private Sub ComboBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        ' Only controls registered with PermitirVacio False are checked: blank or whitespace-only
        ' text cancels the focus change with a beep, and with template "9" so does text for which
        ' Cadenas.jlVal returns 0.
        If Not prPermiteVacio Then
            If Trim(ComB.Text) = Nothing Then
                Beep()
                e.Cancel = True
            ElseIf prSuPlantilla = "9" Then
                Dim objCadenas As New Cadenas
                If objCadenas.jlVal(ComB.Text) = 0 Then
                    Beep()
                    e.Cancel = True
                End If
            End If
        End If
    End Sub
    Private Sub CheckBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        deControles.jlEnter(e, "")
    End Sub
    Private Sub DateTimePicker_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        deControles.jlEnter(e, "")
    End Sub
    Public Sub ListBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        deControles.jlEnter(e, "")
    End Sub
    Private Sub RadioButton_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        deControles.jlEnter(e, "")
    End Sub
    Private Sub TextBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        TextB = CType(sender, TextBox)
        ObtenerOtrosParam(TextB.Name)
        ' Selecting all the text on entry lets typing replace the value; multiline boxes keep the
        ' caret where it is so existing text is not overwritten.
        If Not TextB.Multiline Then
            TextB.SelectAll()
        End If
        If mvFondoGotFocus <> Nothing Then
            TextB.BackColor = mvFondoGotFocus
        End If
    End Sub
    Private Sub TextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' Multiline boxes skip Controles.Teclas so their own key handling is left untouched.
        If Not TextB.Multiline Then
            deControles.Teclas(CInt(e.KeyCode))
        End If
    End Sub
    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' In a multiline box Enter is not passed on, so it stays a line break.
        If TextB.Multiline Then
            If Asc(e.KeyChar) <> Keys.Enter Then
                deControles.jlEnter(e, prSuPlantilla)
            End If
        Else
            deControles.jlEnter(e, prSuPlantilla)
        End If
    End Sub
    Private Sub TextBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Reformatting happens only when a mask was registered; with template "9" the text is
        ' turned into a number by Cadenas.jlVal and formatted with the mask, e.g. mask "#,##0.00"
        ' shows 1234.5 as 1,234.50 depending on culture.
        If prSuMascara <> Nothing Then
            Dim aux As String = TextB.Text
            If prSuPlantilla = "9" Then
                Dim objCadenas As New Cadenas
                aux = Format(objCadenas.jlVal(aux), prSuMascara)
            Else
                aux = Format(aux, "")
            End If
            TextB.Text = aux
        End If
        If mvFondoNormal <> Nothing Then
            TextB.BackColor = mvFondoNormal
        End If
    End Sub
    Private Sub TextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        ' Disabled boxes are never blocked, so a required field that is disabled cannot hold
        ' focus.
        If TextB.Enabled AndAlso Not prPermiteVacio Then
            If Trim(TextB.Text) = Nothing Then
                Beep()
                e.Cancel = True
            ElseIf prSuPlantilla = "9" Then
                Dim objCadenas As New Cadenas
                If objCadenas.jlVal(TextB.Text) = 0 Then
                    Beep()
                    e.Cancel = True
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Registers one control by hooking the handlers for its type and, for every handled type
    ''' except DateTimePicker, recording its lowercase name with the template, allow-empty flag and
    ''' mask; other control types are ignored, and calling Crear twice for one control attaches its
    ''' handlers twice.
    ''' </summary>
    Public Sub Crear(ByVal unControl As Control, Optional ByVal Plantilla As String = "", Optional ByVal PermitirVacio As Boolean = True, Optional ByVal Mascara As String = "")
        Dim sNombre As String = Nothing
        If TypeOf unControl Is TextBox Then
            ' Each array grows by one with ReDim Preserve, and i is its old length, which is the
            ' index of the new slot (length 3 gives i = 3 and a new length of 4).
            i = unTextB.Length
            ReDim Preserve unTextB(i)
            unTextB(i) = CType(unControl, TextBox)
            AddHandler unTextB(i).GotFocus, AddressOf TextBox_GotFocus
            AddHandler unTextB(i).KeyDown, AddressOf TextBox_KeyDown
            AddHandler unTextB(i).KeyPress, AddressOf TextBox_KeyPress
            AddHandler unTextB(i).LostFocus, AddressOf TextBox_LostFocus
            AddHandler unTextB(i).Validating, AddressOf TextBox_Validating
            sNombre = unControl.Name.ToLower
            ' The border style and starting background are set here, so changing TextBoxSinBorde
            ' later does not affect boxes that are already registered.
            If mvTextBoxSinBorde Then unTextB(i).BorderStyle = BorderStyle.None
            If mvFondoNormal <> Nothing Then
                unControl.BackColor = mvFondoNormal
            End If
        ElseIf TypeOf unControl Is CheckBox Then
            i = unChckB.Length
            ReDim Preserve unChckB(i)
            unChckB(i) = CType(unControl, CheckBox)
            AddHandler unChckB(i).KeyPress, AddressOf CheckBox_KeyPress
            sNombre = unControl.Name.ToLower
        ElseIf TypeOf unControl Is RadioButton Then
            i = unRadBt.Length
            ReDim Preserve unRadBt(i)
            unRadBt(i) = CType(unControl, RadioButton)
            AddHandler unRadBt(i).KeyPress, AddressOf RadioButton_KeyPress
            sNombre = unControl.Name.ToLower
        ElseIf TypeOf unControl Is ComboBox Then
            i = unCmbBx.Length
            ReDim Preserve unCmbBx(i)
            unCmbBx(i) = CType(unControl, ComboBox)
            AddHandler unCmbBx(i).GotFocus, AddressOf ComboBox_GotFocus
            AddHandler unCmbBx(i).KeyPress, AddressOf ComboBox_KeyPress
            AddHandler unCmbBx(i).Validating, AddressOf ComboBox_Validating
            AddHandler unCmbBx(i).LostFocus, AddressOf ComboBox_LostFocus
            sNombre = unControl.Name.ToLower
            If mvFondoNormal <> Nothing Then
                unControl.BackColor = mvFondoNormal
            End If
        ElseIf TypeOf unControl Is DateTimePicker Then
            i = unDtPck.Length
            ReDim Preserve unDtPck(i)
            unDtPck(i) = CType(unControl, DateTimePicker)
            AddHandler unDtPck(i).KeyPress, AddressOf DateTimePicker_KeyPress
        ElseIf TypeOf unControl Is ListBox Then
            i = unLisBx.Length
            ReDim Preserve unLisBx(i)
            unLisBx(i) = CType(unControl, ListBox)
            AddHandler unLisBx(i).KeyPress, AddressOf ListBox_KeyPress
            sNombre = unControl.Name.ToLower
        End If
        ' sNombre stays Nothing only for a DateTimePicker or an unhandled type, so those controls
        ' get no entry in the parallel arrays.
        If sNombre <> Nothing Then
            i = prPlantilla.Length
            ReDim Preserve prNombres(i)
            ReDim Preserve prPlantilla(i)
            ReDim Preserve prPermitirVacio(i)
            ReDim Preserve prMascara(i)
            prNombres(i) = sNombre
            prPlantilla(i) = Plantilla
            prPermitirVacio(i) = PermitirVacio
            prMascara(i) = Mascara
        End If
    End Sub
End Class
