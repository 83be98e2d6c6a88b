''' <summary>
''' Drives the text editor dialog through EdicionTexto.EditarTexto and answers it with Responder
''' callbacks that receive the dialog's form when it appears. Editar registers one such callback
''' before the call, so the list it returns is empty at first and is filled only once EditarTexto
''' opens the editor. The tests check that accepting returns True and copies the edited text back,
''' and that cancelling returns False and changes nothing. They also check that a file to edit is
''' read and written in place of Contenido, and that title and window colours and the stored window
''' position reach the dialog.
''' </summary>
Public Class EdicionTextoTests
    ''' <summary>Answers the editor: notes what it showed, types the new text and presses the button.</summary>
    Private Shared Function Editar(ByVal stNuevo As String, ByVal stBoton As String) As List(Of String)
        Dim mostrado As New List(Of String)
        Responder(Sub(f)
                      Dim editor As frmEditor = CType(f, frmEditor)
                      ' Read before the assignment below, so item 0 of the returned list is the
                      ' text the editor was opened with.
                      mostrado.Add(editor.artEditor.Text)
                      editor.artEditor.Text = stNuevo
                      f.Pulsar(stBoton)
                  End Sub)
        Return mostrado
    End Function

    <Fact>
    Public Sub ElTextoEditadoSeDevuelveAlAceptar()
        Dim edicion As New EdicionTexto
        edicion.Contenido = "Nota original"
        Dim mostrado = Editar("Nota corregida", "btnAceptar")
        Assert.True(edicion.EditarTexto())
        Assert.Equal("Nota original", mostrado(0))
        Assert.Equal("Nota corregida", edicion.Contenido)
    End Sub

    <Fact>
    Public Sub LosColoresDadosSeAplicanAlMarco()
        Dim colores As New List(Of Integer)
        Dim edicion As New EdicionTexto
        For Each blConColores In {False, True}
            If blConColores Then
                edicion.FondoTitulo = Color.Navy
                edicion.LetrasTitulo = Color.White
                edicion.FondoVentana = Color.Beige
            End If
            Responder(Sub(f)
                          Dim titulo As Control = f.Controls("lbTitulo")
                          ' Each pass appends three ARGB values (title back, title fore, window
                          ' back), so the uncoloured pass fills indices 0 to 2 and the coloured
                          ' pass fills 3 to 5.
                          colores.AddRange({titulo.BackColor.ToArgb(), titulo.ForeColor.ToArgb(), f.BackColor.ToArgb()})
                          f.Pulsar("btnCancelar")
                      End Sub)
            edicion.EditarTexto()
        Next
        ' Without a title colour the frame's dark grey stays
        Assert.Equal(Color.DarkGray.ToArgb(), colores(0))
        Assert.Equal({Color.Navy.ToArgb(), Color.White.ToArgb(), Color.Beige.ToArgb()}, colores.Skip(3))
    End Sub

    <Fact>
    Public Sub ElArchivoSeGrabaSoloAlAceptar()
        Dim stCarpeta As String = CarpetaNueva()
        Try
            Dim stArchivo As String = Path.Combine(stCarpeta, "nota.txt")
            Dim stIni As String = Path.Combine(stCarpeta, "editor.ini")
            File.WriteAllText(stArchivo, "Línea 1")
            Dim edicion As New EdicionTexto
            edicion.Contenido = "En memoria"
            ' With a file set, the editor shows the file's text rather than Contenido, as the
            ' check on mostrado(0) below shows.
            edicion.ArchivoAEditar = stArchivo
            Dim mostrado = Editar("Descartado", "btnCancelar")
            Assert.False(edicion.EditarTexto())
            Assert.Equal("Línea 1", mostrado(0))
            Assert.Equal("En memoria", edicion.Contenido)
            Assert.Equal("Línea 1", File.ReadAllText(stArchivo))

            edicion.ArchivoConfiguracion = stIni
            mostrado = Editar("Línea 1" & vbCrLf & "Línea 2", "btnAceptar")
            Assert.True(edicion.EditarTexto())
            Assert.Equal("Línea 1" & vbCrLf & "Línea 2", File.ReadAllText(stArchivo))
            Assert.Equal("Línea 1" & vbCrLf & "Línea 2", edicion.Contenido)
            ' The editor's place is kept in the configuration file and it reopens there.
            Dim ini As New DeINIs
            ' Accepting with ArchivoConfiguracion set stores the editor's size under section
            ' frmEditor of that file.
            Assert.True(ini.ExisteSeccionOllave(stIni, "frmEditor", "Anchura"))
            ini.EscribeIni("frmEditor", "Izquierda", "60", stIni)
            ini.EscribeIni("frmEditor", "Arriba", "70", stIni)
            Dim lugar As Point
            Responder(Sub(f)
                          lugar = f.Location
                          f.Pulsar("btnCancelar")
                      End Sub)
            edicion.EditarTexto()
            Assert.Equal(New Point(60, 70), lugar)
        Finally
            ' The recursive delete runs even when an assertion fails, so no test folder is left
            ' behind.
            Directory.Delete(stCarpeta, True)
        End Try
    End Sub
End Class
