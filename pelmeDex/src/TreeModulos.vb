' Builds a checkbox TreeView of modules from the "modulos" table and converts its checks to and
' from a permission string with one "S" or "N" per module. CargarModulos adds level-1 rows and
' calls AgregaHijos recursively for deeper levels. Each node's Tag holds that node's position in
' the string. NodoCheck keeps checks consistent while the user clicks, and CadenaModulos writes
' the tree back into the string.
Imports System.Windows
Imports Microsoft.VisualBasic
Imports System.Data.Sql
Imports System.Data.SqlClient
Public Class TreeModulos
    ''' <summary>
    ''' Opens a separate reader over later rows in Modulo order, adds rows exactly one level deeper
    ''' as children, skips deeper rows, and stops at the first row on the parent's own level. For
    ''' rows 1 (Nivel 1), 2 (Nivel 2), 3 (Nivel 3), 4 (Nivel 2) and 5 (Nivel 1), row 1 gets children
    ''' 2 and 4, row 3 is added under 2 by the recursive call, and reading stops at 5.
    ''' </summary>
    Private Sub AgregaHijos(ByVal deBdD As BasesDD, ByVal NodoPadre As TreeNode, ByRef rst As Odbc.OdbcDataReader, ByVal stModulos As String, ByVal cnnBdD As Odbc.OdbcConnection)
        Dim bytNivel As Byte, shModulo As Short, n As Short
        Dim rst1 As Odbc.OdbcDataReader = Nothing

        bytNivel = rst("Nivel")
        shModulo = rst("Modulo")

        If deBdD.AbrirConsulta(rst1, cnnBdD, "modulos WHERE Modulo>" & rst("Modulo").ToString & " ORDER BY Modulo", "*") Then

            While rst1.Read
                If rst1("Nivel") = bytNivel Then Exit While
                If rst1("Nivel") = bytNivel + 1 Then
                    n = Val(rst1("Acceso"))
                    NodoPadre.Nodes.Add(rst1("Nombre"))
                    ' The node just added is the last one, so GetNodeCount(False) - 1 indexes it.
                    NodoPadre.Nodes(NodoPadre.GetNodeCount(False) - 1).Tag = n
                    ' Acceso is a 1-based position in stModulos; Mid throws for 0, which Val
                    ' returns for an empty or non-numeric value.
                    NodoPadre.Nodes(NodoPadre.GetNodeCount(False) - 1).Checked = Mid(stModulos, n, 1) = "S"
                    Call AgregaHijos(deBdD, NodoPadre.Nodes(NodoPadre.GetNodeCount(False) - 1), rst1, stModulos, cnnBdD)
                End If
            End While
        End If
        rst1.Close()
    End Sub
    Private Sub MarcaDesmarcaHijos(ByVal NodoPadre As TreeNode, ByVal blValor As Boolean)
        Dim intIndex As Short
        For intIndex = 0 To NodoPadre.GetNodeCount(False) - 1
            NodoPadre.Nodes(intIndex).Checked = blValor
            If NodoPadre.Nodes(intIndex).GetNodeCount(False) > 0 Then
                MarcaDesmarcaHijos(NodoPadre.Nodes(intIndex), blValor)
            End If
        Next
    End Sub
    Private Sub MarcarDesmarcar(ByVal Nodo As TreeNode, ByVal blValor As Boolean)
        If Nodo.GetNodeCount(False) > 0 Then
            MarcaDesmarcaHijos(Nodo, blValor)
        End If
    End Sub
    ''' <summary>
    ''' Writes each descendant's character in place with the Mid statement; a node gets "S" only
    ''' when it and every ancestor are checked, so a checked child under an unchecked parent is
    ''' stored as "N".
    ''' </summary>
    Private Sub NodosHijos(ByVal NodoPadre As TreeNode, ByVal blPadreChecado As Boolean, ByRef stModulos As String)
        Dim intIndex As Short, n As Short
        For intIndex = 0 To NodoPadre.GetNodeCount(False) - 1
            n = Val(NodoPadre.Nodes(intIndex).Tag)
            Mid(stModulos, n, 1) = IIf(blPadreChecado, IIf(NodoPadre.Nodes(intIndex).Checked, "S", "N"), "N")
            If NodoPadre.Nodes(intIndex).GetNodeCount(False) > 0 Then
                NodosHijos(NodoPadre.Nodes(intIndex), IIf(blPadreChecado, NodoPadre.Nodes(intIndex).Checked, False), stModulos)
            End If
        Next
    End Sub
    ''' <summary>
    ''' The string is passed ByVal, so the caller's copy stays unchanged; positions that no node's
    ''' Tag names keep their old characters.
    ''' </summary>
    Public Function CadenaModulos(ByVal trvModulos As TreeView, ByVal stModulos As String) As String
        Dim n As Short, intIndex As Short

        For intIndex = 0 To trvModulos.Nodes.Count - 1
            n = Val(trvModulos.Nodes(intIndex).Tag)
            Mid(stModulos, n, 1) = IIf(trvModulos.Nodes(intIndex).Checked, "S", "N")
            If trvModulos.Nodes(intIndex).GetNodeCount(False) > 0 Then
                NodosHijos(trvModulos.Nodes(intIndex), trvModulos.Nodes(intIndex).Checked, stModulos)
            End If
        Next
        CadenaModulos = stModulos
    End Function
    Public Sub CargarModulos(ByVal trvAccesos As TreeView, ByVal stListaModulos As String, ByVal deBdD As BasesDD)
        Dim n As Short, intIndex As Short = -1
        Dim cnnBdD As New Odbc.OdbcConnection, rst As Odbc.OdbcDataReader = Nothing

        If deBdD.AbrirBdD(cnnBdD, deBdD, Nothing, True) Then
            ' The tree is cleared only when the query opens; intIndex tracks the root node just
            ' appended.
            If deBdD.AbrirConsulta(rst, cnnBdD, "modulos WHERE Nivel=1 ORDER BY Modulo", "*") Then
                trvAccesos.Nodes.Clear()
                Do While rst.Read
                    n = Val(rst("Acceso"))
                    intIndex = intIndex + 1
                    trvAccesos.Nodes.Add(rst("Nombre"))
                    trvAccesos.Nodes(intIndex).Tag = n
                    trvAccesos.Nodes(intIndex).Checked = Mid(stListaModulos, n, 1) = "S"
                    Call AgregaHijos(deBdD, trvAccesos.Nodes(intIndex), rst, stListaModulos, cnnBdD)
                Loop
                trvAccesos.ExpandAll()
            End If
        End If
        deBdD.CerrarBdD(cnnBdD)
    End Sub
    ''' <summary>
    ''' A checked child whose parent is unchecked is refused with a beep and unchecked again; any
    ''' other check marks all descendants, and an uncheck clears them.
    ''' </summary>
    Public Sub NodoCheck(ByVal e As TreeViewEventArgs, ByVal trvAccesos As TreeView, ByRef stListaModulos As String)
        If e.Node.Checked Then                              'si se checó un nodo
            If Not e.Node.Parent Is Nothing Then            'si no es un nodo raiz

                If Not e.Node.Parent.Checked Then           'y si el padre no está chequeado
                    Beep()
                    e.Node.Checked = False
                Else
                    Call MarcarDesmarcar(e.Node, True)
                End If                                      'marcar todos los hijos
            Else
                Call MarcarDesmarcar(e.Node, True)
            End If
        Else
            Call MarcarDesmarcar(e.Node, False)
        End If
    End Sub

End Class
