''' <summary>
''' Shown by Conexion while it connects; Label1 carries the status text.
''' </summary>
Public Class frmSplash
End Class
