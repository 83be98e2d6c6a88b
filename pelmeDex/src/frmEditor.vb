''' <summary>
''' Editor dialog opened by EdicionTexto. pbAceptado is True only when Aceptar closed it; a file
''' given in pbArchivoAeditar is loaded into the editor and written back on Aceptar.
''' </summary>
Public Class frmEditor
    Private mvArchivoAeditar As String = Nothing
    Private mvAceptado As Boolean = False

    Public WriteOnly Property pbArchivoAeditar() As String
        Set(ByVal value As String)
            mvArchivoAeditar = value
            If HayArchivo_(value) Then artEditor.Text = IO.File.ReadAllText(value)
        End Set
    End Property

    Public ReadOnly Property pbAceptado() As Boolean
        Get
            Return mvAceptado
        End Get
    End Property

    Private Sub btnAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAceptar.Click
        If mvArchivoAeditar <> Nothing Then IO.File.WriteAllText(mvArchivoAeditar, artEditor.Text)
        mvAceptado = True
        Me.Close()
    End Sub

    Private Sub btnCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelar.Click
        mvAceptado = False
        Me.Close()
    End Sub
End Class
