Imports System.Threading
Imports Microsoft.VisualBasic

Public Class Utilerias
    ''' <summary>
    ''' Blocks the calling thread; Short caps the delay at 32767 ms.
    ''' </summary>
    Public Sub Sleep(ByVal Milisegundos As Short)
        Thread.Sleep(Milisegundos) 'Manda un retardo de Milisegundos
    End Sub

End Class
