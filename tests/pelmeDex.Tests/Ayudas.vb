Imports System.Runtime.CompilerServices

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests share: the local MariaDB (user pelme), a scratch folder and the answering of
''' modal dialogs, which a timer does while the dialog's own loop runs.
''' </summary>
Public Module Ayudas
    Public Const BaseDePruebas As String = "pelme_pruebas"

    Public Function NuevaBdD(Optional ByVal stBase As String = BaseDePruebas) As BasesDD
        Dim deBdD As New BasesDD
        deBdD.cRuta = "localhost"
        deBdD.cPuerto = 3306
        deBdD.cUsuario = "pelme"
        deBdD.cPassword = "pelme"
        deBdD.cMiBase = stBase
        Return deBdD
    End Function

    ''' <summary>
    ''' Makes the test database when missing and opens it.
    ''' </summary>
    Public Function AbrirPruebas(ByVal deBdD As BasesDD) As OdbcConnection
        Dim cnn As New OdbcConnection
        Assert.True(deBdD.EjecutarSQL(deBdD, "CREATE DATABASE IF NOT EXISTS " & deBdD.cMiBase, False))
        Assert.True(deBdD.AbrirBdD(cnn, deBdD))
        Return cnn
    End Function

    ''' <summary>
    ''' Runs each statement of a script, e.g. the program's schema; stops the test on an error.
    ''' </summary>
    Public Sub EjecutarGuion(ByVal cnn As OdbcConnection, ByVal stGuion As String)
        For Each stSQL As String In stGuion.Split(";"c)
            If stSQL.Trim <> "" Then
                Using cmd As New OdbcCommand(stSQL, cnn)
                    cmd.ExecuteNonQuery()
                End Using
            End If
        Next
    End Sub

    ''' <summary>
    ''' Loads the tables of the program's schema (RemisionesXmarca/sql/esquema.sql); the ODBC
    ''' driver sets the character set itself and refuses SET NAMES.
    ''' </summary>
    Public Sub CargarEsquema(ByVal cnn As OdbcConnection)
        Dim lineas = File.ReadAllLines(Path.Combine(RaizDelRepositorio(), "RemisionesXmarca", "sql", "esquema.sql"))
        EjecutarGuion(cnn, String.Join(vbLf, lineas.Where(Function(l) Not l.TrimStart.StartsWith("--") AndAlso Not l.StartsWith("SET NAMES"))))
    End Sub

    Public Function Escalar(ByVal cnn As OdbcConnection, ByVal stSQL As String) As Object
        Using cmd As New OdbcCommand(stSQL, cnn)
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>
    ''' The repository's top folder, found upwards from the test assembly.
    ''' </summary>
    Public Function RaizDelRepositorio() As String
        Dim stCarpeta As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until Directory.Exists(Path.Combine(stCarpeta, "pelmeDex"))
            stCarpeta = Path.GetDirectoryName(stCarpeta.TrimEnd("/"c))
        Loop
        Return stCarpeta
    End Function

    ''' <summary>
    ''' A fresh empty folder under the system's temporary folder.
    ''' </summary>
    Public Function CarpetaNueva() As String
        Dim stCarpeta As String = Path.Combine(Path.GetTempPath(), "pelme-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(stCarpeta)
        Return stCarpeta
    End Function

    ''' <summary>
    ''' Starts a timer that waits for a form that was not open when it was started (a dialog about
    ''' to be shown; the splash, which only informs, is passed over), then hands it to accion, up to
    ''' veces forms; with stCual, only a form of that type or whose texts hold it. Gives up after
    ''' 60 s. The returned list gathers the forms answered. accion asserts nothing: an
    ''' exception inside a timer would end in the message loop, not in the test.
    ''' </summary>
    Public Function Responder(ByVal accion As Action(Of Form), Optional ByVal veces As Integer = 1, Optional ByVal stCual As String = Nothing) As List(Of Form)
        Dim previas As New List(Of Form)(Application.OpenForms.Cast(Of Form))
        Dim atendidas As New List(Of Form)
        Dim limite As Date = Now.AddSeconds(60)
        Dim reloj As New Timer With {.Interval = 150}
        AddHandler reloj.Tick, Sub()
                                   If Now > limite Then reloj.Stop()
                                   For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList()
                                       If frm.Visible AndAlso Not TypeOf frm Is frmSplash AndAlso Not previas.Contains(frm) AndAlso Not atendidas.Contains(frm) AndAlso
                                          (stCual Is Nothing OrElse frm.GetType.Name = stCual OrElse frm.Textos().Contains(stCual)) Then
                                           atendidas.Add(frm)
                                           If atendidas.Count >= veces Then reloj.Stop()
                                           accion(frm)
                                           Exit For
                                       End If
                                   Next
                               End Sub
        reloj.Start()
        Return atendidas
    End Function

    ''' <summary>
    ''' All the text of a form's labels, so a test can tell which message a dialog showed; Mono's
    ''' MessageBox draws its text itself and keeps it in the field msgbox_text.
    ''' </summary>
    <Extension()>
    Public Function Textos(ByVal ctl As Control) As String
        Dim stTodo As String = ctl.Text
        Dim campo = ctl.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        If campo IsNot Nothing Then stTodo &= vbLf & campo.GetValue(ctl)
        For Each hijo As Control In ctl.Controls
            stTodo &= vbLf & hijo.Textos()
        Next
        Return stTodo
    End Function

    ''' <summary>
    ''' Clicks the button with that text (or name) on the form.
    ''' </summary>
    <Extension()>
    Public Sub Pulsar(ByVal frm As Form, ByVal stBoton As String)
        Dim boton As Button = Botones(frm).First(Function(b) b.Text.Replace("&", "") = stBoton OrElse b.Name = stBoton)
        boton.PerformClick()
    End Sub

    Private Function Botones(ByVal ctl As Control) As IEnumerable(Of Button)
        Dim lista As New List(Of Button)
        For Each hijo As Control In ctl.Controls
            If TypeOf hijo Is Button Then lista.Add(hijo)
            lista.AddRange(Botones(hijo))
        Next
        Return lista
    End Function
End Module
