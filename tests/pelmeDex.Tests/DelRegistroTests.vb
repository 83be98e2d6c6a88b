Imports Microsoft.Win32

Public Class DelRegistroTests
    ''' <summary>
    ''' This is the parent key shared by the subkeys these tests create.
    ''' </summary>
    Private Const Dicom As String = "SOFTWARE\Dicom"

    ''' <summary>Deletes the test's subkeys and SOFTWARE\Dicom itself when the test left it empty.</summary>
    Private Shared Sub Borrar(ByVal raiz As RegistryKey, ByVal stPadre As String, ByVal ParamArray subllaves() As String)
        Using padre As RegistryKey = raiz.OpenSubKey(stPadre, True)
            ' There is nothing to clean when the parent key was never created.
            If padre Is Nothing Then Return
            For Each stSub As String In subllaves
                padre.DeleteSubKeyTree(stSub, False)
            Next
        End Using
        Using padre As RegistryKey = raiz.OpenSubKey(stPadre)
            ' The key is reopened after the deletes so the counts reflect them. With False,
            ' DeleteSubKey does not throw if the key is already gone.
            If padre.SubKeyCount = 0 AndAlso padre.ValueCount = 0 Then raiz.DeleteSubKey(stPadre, False)
        End Using
    End Sub

    <Fact>
    Public Sub ElProgramaInstaladoSeEncuentraPorSuRutaYguardaDatos()
        ' Mono lists subkey names in lower case, so the names are given that way.
        Dim stUno As String = "pelme" & Guid.NewGuid.ToString("N")
        Dim stDos As String = "pelme" & Guid.NewGuid.ToString("N")
        ' The path contains the second subkey's name and a folder with a non-ASCII character.
        Dim stRuta As String = "C:\Programas\" & stDos & "\Año"
        Dim reg As New DelRegistro
        Try
            reg.GrabarCadena(Dicom & "\" & stUno, "Version", "1.0", DelRegistro.Direcs.LOCAL_MACHINE)
            ' The path is stored in upper case and searched in lower case, so the match ignores
            ' case. The first subkey has no Ruta value and does not match.
            reg.GrabarCadena(Dicom & "\" & stDos, "Ruta", stRuta.ToUpper, DelRegistro.Direcs.LOCAL_MACHINE)
            reg.GrabarCadena(Dicom & "\" & stDos, "Version", "2.5", DelRegistro.Direcs.LOCAL_MACHINE)

            ' BuscarRegistroP0W returns the full subkey path and keeps it in SubLlaveP0W, which
            ' DatosP0W and GuardaDatosP0W then use.
            Assert.Equal(Dicom & "\" & stDos, reg.BuscarRegistroP0W(stRuta.ToLower))
            Assert.Equal(Dicom & "\" & stDos, reg.SubLlaveP0W)
            Assert.Equal("2.5", reg.DatosP0W("Version"))
            reg.GuardaDatosP0W("Licencia", "ABC-123")
            Assert.Equal("ABC-123", reg.DatosP0W("Licencia"))
            ' A missing value reads as Nothing.
            Assert.Null(reg.DatosP0W("NoExiste"))
            Using llave As RegistryKey = Registry.LocalMachine.OpenSubKey(Dicom & "\" & stDos)
                Assert.Equal("ABC-123", llave.GetValue("Licencia"))
            End Using

            ' A search without a match clears the subkey, and then nothing is read or written.
            Assert.Null(reg.BuscarRegistroP0W("C:\Otro\" & Guid.NewGuid.ToString("N")))
            Assert.Null(reg.SubLlaveP0W)
            Assert.Null(reg.DatosP0W("Version"))
            reg.GuardaDatosP0W("Licencia", "OTRA")
            Using llave As RegistryKey = Registry.LocalMachine.OpenSubKey(Dicom & "\" & stDos)
                Assert.Equal("ABC-123", llave.GetValue("Licencia"))
            End Using
        Finally
            ' Cleanup runs even when an assertion fails.
            Borrar(Registry.LocalMachine, Dicom, stUno, stDos)
        End Try
    End Sub

    <Fact>
    Public Sub GrabarCadenaEligeLaRaiz()
        Dim stLlave As String = "SOFTWARE\Pelme" & Guid.NewGuid.ToString("N")
        Dim reg As New DelRegistro
        Try
            ' Without the last argument GrabarCadena writes under the current user, and
            ' LOCAL_MACHINE selects the machine-wide root instead.
            reg.GrabarCadena(stLlave, "Color", "Azul")
            reg.GrabarCadena(stLlave, "Color", "Rojo", DelRegistro.Direcs.LOCAL_MACHINE)
            Using llave As RegistryKey = Registry.CurrentUser.OpenSubKey(stLlave)
                Assert.Equal("Azul", llave.GetValue("Color"))
            End Using
            Using llave As RegistryKey = Registry.LocalMachine.OpenSubKey(stLlave)
                Assert.Equal("Rojo", llave.GetValue("Color"))
            End Using
        Finally
            ' With False, the delete does not throw for a key that was never created.
            Registry.CurrentUser.DeleteSubKeyTree(stLlave, False)
            Registry.LocalMachine.DeleteSubKeyTree(stLlave, False)
        End Try
    End Sub
End Class
