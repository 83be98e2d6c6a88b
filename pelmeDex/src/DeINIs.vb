Public Class DeINIs
    Private Declare Ansi Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (<MarshalAs(UnmanagedType.LPStr)> ByVal lpApplicationName _
      As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpKeyName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpDefault As String, _
      ByVal lpReturnedString As String, ByVal nSize As Integer, _
      <MarshalAs(UnmanagedType.LPStr)> ByVal lpFileName As String) As Integer

    Private Declare Ansi Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (<MarshalAs(UnmanagedType.LPStr)> ByVal lpApplicationName _
      As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpKeyName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpString As String, _
      <MarshalAs(UnmanagedType.LPStr)> ByVal lpFileName As String) As Integer

    Private Sub TrataDatos(ByRef stSeccion As String, ByRef stDatoLlave As String, ByRef stArchivo As String)
        'Trata los datos
        stSeccion = Trim(stSeccion)
        stDatoLlave = Trim(stDatoLlave)
        stArchivo = Trim(stArchivo)
        stSeccion = Replace(stSeccion, "[", Nothing)
        stSeccion = Replace(stSeccion, "]", Nothing)
        If InStr(stArchivo, ".") = 0 Then stArchivo = stArchivo & ".ini"
        ' A bare name is taken from the program's folder
        If IO.Path.GetFileName(stArchivo) = stArchivo Then stArchivo = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, stArchivo)

    End Sub
    ''' <summary>
    ''' Escribe el valor de los atributos proporcionados en el archivo .ini
    ''' 
    ''' </summary>
    ''' <param name="stSeccion">Es el dato por el que comienza la búsqueda del primer dato de llave. Si el [] viene no se considerará</param>
    ''' <param name="stDatoLlave">Es la llave para obtener el valor que deseamos</param>
    ''' <param name="stValor">Valor que se desea almacenar</param>
    ''' <param name="stArchivo">Nombre del archivo que se desea buscar, y se ubica en el directorio en el que el programa actual está</param>
    ''' <remarks></remarks>
    Public Sub EscribeIni(ByRef stSeccion As String, ByRef stDatoLlave As String, _
                             ByVal stValor As String, ByRef stArchivo As String)

        TrataDatos(stSeccion, stDatoLlave, stArchivo)

        If stValor = Nothing Then
            stValor = "''"
        End If

        WritePrivateProfileString(stSeccion, stDatoLlave, stValor, stArchivo)

    End Sub

    Public Function ExisteSeccionOllave(ByVal ArchivoINI As String, ByVal Seccion As String, Optional ByVal Llave As String = "") As Boolean
        'Recorre el archivo INI buscando la sección especificada y regresa TRUE si la
        'encuentra
        Dim blAux As Boolean
        Dim staux As String
        Dim iPunt As Integer

        blAux = False

        Seccion = Replace(Seccion, "[", Nothing)
        Seccion = Replace(Seccion, "]", Nothing)

        Dim fH As Short

        fH = FreeFile()
        FileOpen(fH, ArchivoINI, OpenMode.Input)

        Do While Not EOF(fH)

            staux = LineInput(fH)

            If LCase(staux) = LCase("[" & Seccion & "]") Then
                If Trim(Llave) = Nothing Then
                    blAux = True
                Else
                    Do While Not EOF(fH)
                        staux = LineInput(fH)
                        If Left(staux, 1) = "[" Then Exit Do

                        iPunt = InStr(staux, "=")
                        If iPunt > 0 Then
                            staux = Trim(Left(staux, iPunt - 1))
                            If LCase(staux) = LCase(Llave) Then
                                blAux = True
                                Exit Do
                            End If
                        End If
                    Loop
                End If
                Exit Do
            End If

        Loop

        FileClose(fH)
        ExisteSeccionOllave = blAux

    End Function
    ''' <summary>
    ''' Lee el valor de los atributos proporcionados en el archivo .ini
    ''' 
    ''' </summary>
    ''' <param name="stSeccion">Es el dato por el que comienza la búsqueda del primer dato de llave. Si el [] viene no se considerará</param>
    ''' <param name="stDatoLlave">Es la llave para obtener el valor que deseamos</param>
    ''' <param name="stArchivo">Nombre del archivo que se desea buscar, y se ubica en el directorio en el que el programa actual está</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function LeeIni(ByRef stSeccion As String, _
                           ByRef stDatoLlave As String, _
                           ByRef stArchivo As String) As String

        Dim i32Longitud As Int32
        Dim stBuffer As String = New String(CChar(vbNullChar), 255)

        TrataDatos(stSeccion, stDatoLlave, stArchivo)

        i32Longitud = GetPrivateProfileString(stSeccion, stDatoLlave, "", stBuffer, 255, stArchivo)

        If i32Longitud <> 0 Then
            stBuffer = Left(stBuffer, i32Longitud)
        Else
            stBuffer = vbNullString
        End If

        If Left(stBuffer, 1) = vbNullChar Then stBuffer = vbNullString
        If stBuffer = "''" Then stBuffer = vbNullString

        LeeIni = stBuffer

    End Function

    ''' <summary>
    ''' Cargaiara las variables con los datos iniciales de la sección del archivo Nombre
    ''' y en el mismo directorio del programa en ejecución
    ''' </summary>
    ''' <param name="stSeccion"></param>
    ''' <param name="stDato"></param>
    ''' <param name="stDefault"></param>
    ''' <param name="stArchivoIni">Archivo a buscar INI, se buscara en el mismo directorio del programa</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function LeerInicialesDelIni(ByVal stSeccion As String, _
                                     ByVal stDato As String, _
                                     ByVal stDefault As String, _
                                     ByVal stArchivoIni As String) As String

        Dim stValor As String
        stValor = LeeIni(stSeccion, stDato, stArchivoIni)

        'Si no hay dato leido, asigna el valor Default, y lo escribe en el archivo INI
        If stValor = Nothing Then
            EscribeIni(stSeccion:=stSeccion, stDatoLlave:=stDato, _
                       stValor:=stDefault, stArchivo:=stArchivoIni)
            stValor = stDefault
        End If

        LeerInicialesDelIni = stValor

    End Function


End Class
