' Provides drawing helpers for forms: it recolors an MDI parent and its client area, paints a
' gradient with a navy border from inside a Paint handler, and builds a rounded-rectangle Region
' from a native GDI region. The methods share no state, and Degradado draws only on the Graphics
' of the event it is given.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Public Class Efectos

    ''' <summary>
    ''' Native GDI region used only by RedondearBordes; the handle it returns must be released with
    ''' DeleteObject.
    ''' </summary>
    Private Declare Function CreateRoundRectRgn Lib "Gdi32.dll" _
     (ByVal nLeftRect As Integer, ByVal nTopRect As _
     Integer, ByVal nRightRect As Integer, ByVal nBottomRect As Integer, _
     ByVal nWidthEllipse As Integer, ByVal nHeightEllipse As Integer) _
     As IntPtr
    Private Declare Function DeleteObject Lib "Gdi32.dll" (ByVal hObject As IntPtr) As Boolean


    Public Sub ColorDeFondoMDI(ByVal frmMDI As Form, ByVal ColorDeFondo As Color)
        For Each CtlResp As Control In frmMDI.Controls
            Try
                Dim CtlMDI As MdiClient
                'Cambia el color del fondo del MDI
                CtlMDI = CtlResp
                CtlMDI.BackColor = ColorDeFondo
            Catch ex As InvalidCastException
            End Try
        Next
        frmMDI.BackColor = ColorDeFondo
    End Sub
    Public Sub Degradado(ByVal Objeto As Object, ByVal e As System.Windows.Forms.PaintEventArgs, ByVal ColorInicial As Color, ByVal ColorFinal As Color, ByVal Direccion As LinearGradientMode)
        Try
            Dim g As Graphics = e.Graphics

            Dim p As Pen = New Pen(System.Drawing.Color.Navy, 1.0F)
            ' Objeto is late-bound, so Width and Height are resolved at run time; an object
            ' without them, or a zero size that the gradient brush rejects, ends in the empty
            ' Catch and nothing is painted.
            Dim r As Rectangle = New Rectangle(0, 0, Objeto.Width, Objeto.Height)

            Dim lgb As LinearGradientBrush = New LinearGradientBrush(r, ColorInicial, ColorFinal, Direccion)


            g.FillRectangle(lgb, r)

            g.DrawRectangle(p, r)
            p.Dispose()
            lgb.Dispose()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' For example, RedondearBordes(200, 100, 20, 20) yields a 200 by 100 region whose corners are
    ''' cut by a 20 by 20 ellipse.
    ''' </summary>
    Public Function RedondearBordes(ByVal Ancho As Short, ByVal Alto As Short, ByVal FactorAncho As Short, ByVal FactorAlto As Short) As System.Drawing.Region
        ' FromHrgn copies the native region, which is then deleted
        Dim hRgn As IntPtr = CreateRoundRectRgn(0, 0, Ancho, Alto, FactorAncho, FactorAlto)
        RedondearBordes = Region.FromHrgn(hRgn)
        DeleteObject(hRgn)
    End Function

End Class
