' Finds and terminates running Outlook processes by matching process names that begin with
' "OUTLOOK". DetectOutlook stores in OutlookIsRunning whether any such process was found.
' CloseOutlook kills the processes only while that flag is False, which is also its starting
' value. So unless a detection has found Outlook running, CloseOutlook ends every matching
' process.
Imports VB = Microsoft.VisualBasic
Module GestisciOutlook

	Public Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As Integer) As Integer
	Public Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    Private CommonDialog1 As New System.Windows.Forms.SaveFileDialog
    Public TestXls As String
    Dim hWnd As Integer
    Const WM_USER As Short = 1024

  
    Private MyOutlookProcessesId As Integer


    Private OutlookIsRunning As Boolean

    Public Sub OutlookProcessKill()
        Dim OggettoProcesso As Process

        For Each OggettoProcesso In System.Diagnostics.Process.GetProcesses
            sql = OggettoProcesso.ProcessName.ToString
            ' With the default binary comparison, Like matches only names starting with uppercase
            ' OUTLOOK, and every match is killed.
            If sql Like ("OUTLOOK*") Then OggettoProcesso.Kill()

        Next OggettoProcesso
    End Sub
    Private Sub DetectOutlook()
        Dim OggettoProcesso As Process

        ' The flag is reset first so it reflects only the current scan of the process list.
        OutlookIsRunning = False
        For Each OggettoProcesso In System.Diagnostics.Process.GetProcesses
            sql = OggettoProcesso.ProcessName.ToString
            If sql Like ("OUTLOOK*") Then OutlookIsRunning = True
        Next OggettoProcesso
    End Sub
    Public Sub CloseOutlook()
        On Error Resume Next

        ' The flag is set only by DetectOutlook, so the processes are killed unless an earlier
        ' detection found Outlook running.
        If OutlookIsRunning = False Then
            Call OutlookProcessKill()
        End If

        Exit Sub
        Resume Next
    End Sub

End Module
