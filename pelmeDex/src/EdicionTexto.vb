' Shows a modal text editor form set up from properties assigned beforehand and reports whether
' the user accepted the edit. EditarTexto creates the form and has a deFormularios instance
' replace its border with a custom title bar and restore its saved position from the configuration
' file. It then shows the form and copies the edited text back into Contenido on acceptance.
' Finally it saves the position again and disposes the form.
Option Explicit On


Public Class EdicionTexto
    ''' <summary>
    ''' A colour left at Nothing (Color.Empty) is skipped in EditarTexto, so the form keeps its own
    ''' colour.
    ''' </summary>
    Dim mvFondoTitulo As Drawing.Color = Nothing
    Dim mvFondoVentana As Drawing.Color = Nothing
    Dim mvLetrasTitulo As Drawing.Color = Nothing
    Dim frmPadre As Windows.Forms.Form = Nothing
    Dim mvArchivoConfig As String = Nothing
    Dim mvContenido As String = Nothing
    Dim mvArchivoAeditar As String = Nothing

    Public WriteOnly Property ArchivoConfiguracion() As String
        Set(ByVal Value As String)
            mvArchivoConfig = Value
        End Set
    End Property
    Public WriteOnly Property ArchivoAEditar() As String
        Set(ByVal Value As String)
            mvArchivoAeditar = Value
        End Set
    End Property
    Public Property Contenido() As String
        Get
            Return mvContenido
        End Get
        Set(ByVal Value As String)
            mvContenido = Value
        End Set
    End Property

    Public WriteOnly Property FondoTitulo() As Drawing.Color
        Set(ByVal Value As Drawing.Color)
            mvFondoTitulo = Value
        End Set
    End Property

    Public WriteOnly Property FondoVentana() As Drawing.Color
        Set(ByVal Value As Drawing.Color)
            mvFondoVentana = Value
        End Set
    End Property

    Public WriteOnly Property FormularioPadre() As System.Windows.Forms.Form
        Set(ByVal Value As System.Windows.Forms.Form)
            frmPadre = Value
        End Set
    End Property

    Public WriteOnly Property LetrasTitulo() As Drawing.Color
        Set(ByVal Value As Drawing.Color)
            mvLetrasTitulo = Value
        End Set
    End Property
    Public Function EditarTexto() As Boolean
        Dim entrega As Boolean
        Dim deFormulario As deFormularios
        Dim frm As New frmEditor
        With frm
            If mvFondoVentana <> Nothing Then .BackColor = mvFondoVentana
            deFormulario = New deFormularios
            With deFormulario
                .Formulario = frm
                ' With no close or minimize buttons, the title label spans the full width of the
                ' form.
                .Botones = False
                If mvFondoTitulo <> Nothing Then
                    ' deFormularios keeps the title colour as a Win32 colour integer, hence the
                    ' conversion.
                    .FondoTitulo = System.Drawing.ColorTranslator.ToWin32(mvFondoTitulo)
                End If
                .BordeFormulario()
                ' The control named "lbTitulo" exists only once BordeFormulario has added it, so
                ' this lookup must come after that call.
                If mvLetrasTitulo <> Nothing Then frm.Controls("lbTitulo").ForeColor = mvLetrasTitulo
                If mvArchivoConfig <> Nothing Then
                    .LeerCoordenadas(frm, mvArchivoConfig)
                End If
            End With

            If mvContenido <> Nothing Then
                .artEditor.Text = mvContenido
            End If
            If mvArchivoAeditar <> Nothing Then
                .pbArchivoAeditar = mvArchivoAeditar
            End If
            If IsNothing(frmPadre) Then
                .ShowDialog()
            Else
                .ShowDialog(frmPadre)
            End If

            ' Read after the dialog closes but before Dispose; only an accepted edit replaces
            ' Contenido, otherwise the earlier text is kept.
            entrega = .pbAceptado
            If entrega Then
                mvContenido = .artEditor.Text
            End If
            ' Saved before Dispose, while the form still holds its final position and size.
            If mvArchivoConfig <> Nothing Then
                deFormulario.GrabarCoordenadas(frm, mvArchivoConfig)
            End If
            .Dispose()
        End With

        If Not IsNothing(frmPadre) Then
            frmPadre.Activate()
        End If

        Return entrega
    End Function
End Class
