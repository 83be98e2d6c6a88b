''' <summary>
''' Receives the user signed in by Conexion.PedirUsuario, which sets these members late-bound.
''' </summary>
Public Class UsuarioActual
    Public Usuario As String
    Public Nombre As String
    Public Password As String
    Public Modulos As String
    Public IdUsuario As Integer
    Public ColorFondo As Integer
    Public FondoControles As Integer
    Public FormatoNormal As Boolean
    Public MasDatos As String
End Class
