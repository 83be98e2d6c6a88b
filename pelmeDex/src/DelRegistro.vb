' Finds a program's registry entry by scanning the subkeys under the root path in
' HKEY_LOCAL_MACHINE for one whose "Ruta" value matches a given program path, then reads and
' writes named string values under that subkey. BuscarRegistroP0W stores the match in p0wSubllave,
' and GuardaDatosP0W and DatosP0W both read that field. So either BuscarRegistroP0W or the
' SubLlaveP0W setter must run first; until then the writer does nothing and the reader returns
' Nothing.
Option Explicit On


''' <summary>
''' Reads and writes registry settings of an installed program found under stRutaRaiz in
''' HKEY_LOCAL_MACHINE.
''' </summary>
Public Class DelRegistro
    Private stRutaRaiz As String = "SOFTWARE\Dicom"
    Private p0wSubllave As String

    Public Property SubLlaveP0W() As String
        Set(ByVal Value As String)
            p0wSubllave = Value
        End Set
        Get
            Return p0wSubllave
        End Get
    End Property

    ''' <summary>
    ''' Opens the key with CreateSubKey, so a missing path is created rather than failing, then
    ''' writes stDato as a string value named stValorRegistro and closes the key. A byDireccion not
    ''' matched by the branches below, CURRENT_CONFIG included, goes to the CurrentConfig hive.
    ''' </summary>
    Public Sub GrabarCadena(ByVal stRuta As String, ByVal stValorRegistro As String, ByVal stDato As String, Optional ByVal byDireccion As Direcs = Direcs.CURRENT_USER)

        Dim rkRegistro As Microsoft.Win32.RegistryKey = Nothing

        If byDireccion = Direcs.CLASSES_ROOT Then
            rkRegistro = Microsoft.Win32.Registry.ClassesRoot.CreateSubKey(stRuta)
        ElseIf byDireccion = Direcs.CURRENT_USER Then
            rkRegistro = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(stRuta)
        ElseIf byDireccion = Direcs.LOCAL_MACHINE Then
            rkRegistro = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(stRuta)
        ElseIf byDireccion = Direcs.USERS Then
            rkRegistro = Microsoft.Win32.Registry.Users.CreateSubKey(stRuta)
        Else
            rkRegistro = Microsoft.Win32.Registry.CurrentConfig.CreateSubKey(stRuta)
        End If

        rkRegistro.SetValue(stValorRegistro, stDato)
        rkRegistro.Close()
    End Sub
    Public Sub GuardaDatosP0W(ByVal stDato As String, ByVal stValor As String)
        ' VB treats a Nothing string as empty in this comparison, so the write is skipped both
        ' when no subkey was found and when the subkey is an empty string.
        If p0wSubllave <> Nothing Then
            GrabarCadena(p0wSubllave, stDato, stValor, Direcs.LOCAL_MACHINE)
        End If
    End Sub
    Public Function BuscarRegistroP0W(ByVal stRutaPrograma As String) As String
        Dim regTmp As Microsoft.Win32.RegistryKey
        Dim regPath As Microsoft.Win32.RegistryKey
        Dim arrayKeys() As String
        Dim i As Short
        Dim stRutaRegistro As String
        Dim stRutaPrograma_Reg As String
        Dim entrega As String = Nothing

        ' Cleared first so a failed search leaves no earlier match for DatosP0W and GuardaDatosP0W
        ' to use.
        p0wSubllave = Nothing
        regTmp = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(stRutaRaiz)
        Try
            arrayKeys = regTmp.GetSubKeyNames()

            For i = 0 To UBound(arrayKeys)
                stRutaRegistro = stRutaRaiz & "\" & arrayKeys(i)
                regPath = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(stRutaRegistro)
                ' A subkey without a "Ruta" value throws on ToString; the empty Catch skips it and
                ' the loop moves on to the next subkey.
                Try
                    stRutaPrograma_Reg = regPath.GetValue("Ruta").ToString()
                    ' The match ignores case, so "C:\Prog" equals "c:\prog", and the first
                    ' matching subkey wins.
                    If stRutaPrograma_Reg.ToLower = stRutaPrograma.ToLower Then
                        p0wSubllave = stRutaRegistro
                        entrega = p0wSubllave
                        Exit For
                    End If
                Catch ex As Exception
                Finally
                    If regPath IsNot Nothing Then regPath.Close()
                End Try
            Next
        Catch ex As Exception
        Finally
            If regTmp IsNot Nothing Then regTmp.Close()
        End Try
        Return entrega
    End Function
    Public Function DatosP0W(ByVal stDato As String) As String
        Dim regTmp As Microsoft.Win32.RegistryKey
        Dim entrega As String = Nothing

        If p0wSubllave <> Nothing Then
            regTmp = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(p0wSubllave)
            Try
                ' If the value is absent, the exception from ToString is swallowed and Nothing is
                ' returned.
                entrega = regTmp.GetValue(stDato).ToString()
            Catch ex As Exception
            Finally
                If regTmp IsNot Nothing Then regTmp.Close()
            End Try
        End If

        Return entrega
    End Function

    Public Enum Direcs As Byte
        CLASSES_ROOT = 0
        CURRENT_USER = 1
        LOCAL_MACHINE = 2
        USERS = 3
        CURRENT_CONFIG = 4
    End Enum
End Class
