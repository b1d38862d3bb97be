' Reads a drive's volume serial number as text through a WMI Win32_LogicalDisk lookup.
Imports System.Management
Module NomeHD
    Public Function GetSerialNumber(ByVal strDrive As String) As String
        Dim strRet As String = ""
        If strDrive = "" OrElse strDrive Is Nothing Then
            strDrive = "C"
        End If
        ' A bare letter such as D becomes the key DeviceID="D:".
        Dim oDsk As New ManagementObject("Win32_LogicalDisk.DeviceID=""" & strDrive & ":""")
        oDsk.Get()
        strRet = oDsk("VolumeSerialNumber").ToString
        Return strRet
    End Function

End Module
