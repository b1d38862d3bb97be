' Copies one file to a target path through the shell file-operation API, with the Avvio form as
' owner window. If the user aborts, a message box reports it. The returned string is always empty.
Option Strict Off
Option Explicit On

Module compatta

    Public Function CreaFileSede(ByRef nomefileInput As String, ByRef nomefileOutput As String) As String


        '-----------------------------------------------------------'
        'Copia un file da una path all'altra
        '------------------------------------------------------------'
        Dim ris As Integer
        ' Operation code 2 is the shell's copy operation.
        Dim operazione As Integer = 2
        Dim Risposta As String = ""
        Dim vettore As SHFILEOPSTRUCT
        vettore.hWnd = 0
        vettore.wFunc = 0
        vettore.pFrom = ""
        vettore.pTo = ""
        vettore.FFlags = 0
        vettore.FAnyOperationsAborted = 0
        vettore.hNameMappings = 0
        vettore.lpszProgressTitle = ""
        vettore.FAnyOperationsAborted = 0

        vettore.hWnd = My.Forms.Avvio.Handle.ToInt32
        vettore.wFunc = operazione
        ' The shell expects source and target as lists ended by two null characters.
        vettore.pFrom = nomefileInput & vbNullChar & vbNullChar
        vettore.pTo = nomefileOutput & vbNullChar & vbNullChar

        ris = SHFileOperation(vettore)
        If ris <> 0 Then
            vettore.FAnyOperationsAborted = 0
        Else
            ' A zero result with the aborted flag set means the user cancelled part of the copy.
            If vettore.FAnyOperationsAborted <> 0 Then MsgBox("Aborted!")

        End If


        ' Risposta is never reassigned, so the caller always receives "".
        Return Risposta

    End Function
End Module
