' Reads a logical drive's volume serial number through WMI, using drive C when the letter is empty
' or Nothing.
Imports System.Management
Module NomeHD

    Public Function GetSerialNumber(ByVal strDrive As String) As String
        Dim res As String = ""

        If strDrive = "" OrElse strDrive Is Nothing Then
            strDrive = "C"
        End If
        ' Drive D gives the path Win32_LogicalDisk.DeviceID="D:".
        Dim disk As ManagementObject = New ManagementObject("Win32_LogicalDisk.DeviceID=""" & strDrive & ":""")
        disk.Get()
        res = (disk("VolumeSerialNumber").ToString())

        Return res
    End Function

End Module
