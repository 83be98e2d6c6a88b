' Reads machine information: the public IP from a web request, the milliseconds of the UTC system
' clock through kernel32, and a volume serial number through WMI. Each query is independent, and
' failures are swallowed, so callers get Nothing for the IP or serial.
Imports System.Management.ManagementClass
Imports System.Management
Public Class Equipo
    Public Declare Sub GetSystemTime Lib "kernel32" (ByRef lpSystemTime As SYSTEMTIME)
    ''' <summary>
    ''' Eight 16-bit fields in the Win32 SYSTEMTIME order; GetSystemTime fills them by position, so
    ''' they must not be reordered.
    ''' </summary>
    Public Structure SYSTEMTIME

        Dim wYear As Short
        Dim wMonth As Short
        Dim wDayOfWeek As Short
        Dim wDay As Short
        Dim wHour As Short
        Dim wMinute As Short
        Dim wSecond As Short
        Dim wMilliseconds As Short

    End Structure
    Public Function IPpublica() As String
        Dim stIP As String = Nothing
        Try
            Dim server As New System.Net.WebClient
            ' The response body is returned untrimmed; any network or HTTP error leaves stIP as
            ' Nothing.
            stIP = server.DownloadString("http://ip.example/ip/ip.php")
        Catch ex As Exception

        End Try
        Return stIP
    End Function
    Public Function MiliSegundos() As Integer
        Dim ST As SYSTEMTIME
        GetSystemTime(ST)
        ' Only the millisecond part of the UTC time, 0 to 999, is returned.
        MiliSegundos = ST.wMilliseconds
    End Function
    Public Function SerieDD(Unidad As String) As String
        Dim Serie As String = Nothing
        ' Only the first character is kept and uppercased, so "d:\" becomes "D"; an empty value
        ' falls back to the application's drive letter, and a path starting with "\" defaults to
        ' "C".
        Unidad = Trim(Microsoft.VisualBasic.Left(UCase(Unidad), 1))
        If Unidad = vbNullString Then
            Unidad = Microsoft.VisualBasic.Left(My.Application.Info.DirectoryPath, 1)
            If Unidad = "\" Then Unidad = "C"
        End If
        Try
            Dim ldsk As New ManagementObject _
                ("Win32_LogicalDisk.DeviceId='" & Unidad & ":'")
            Serie = ldsk("VolumeSerialNumber")
        Catch ex As Exception

        End Try
        Return Serie
    End Function
End Class
