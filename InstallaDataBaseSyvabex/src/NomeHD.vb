' Reads the volume serial number of a drive through the WMI class Win32_LogicalDisk. It uses drive
' C when no letter is given, and the letter must be passed without the colon.
Imports System.Management

Module NomeHD
    Public Function GetSerialNumber(ByVal strDrive As String) As String
        Dim lpVolumeNameBuffer As String = ""
        If strDrive = "" OrElse strDrive Is Nothing Then strDrive = "C"

        Dim Disk As New ManagementObject("Win32_LogicalDisk.DeviceID=""" & strDrive & ":""")
        Disk.Get()
        lpVolumeNameBuffer = Disk("VolumeSerialNumber").ToString
        Return lpVolumeNameBuffer
    End Function
End Module
