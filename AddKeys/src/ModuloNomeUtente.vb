Imports System.Runtime.InteropServices
Module ModuloNomeUtente
    ' Traduzione della chiamata API WNetGetUser nel linguaggio Visual Basic
    '---------------------------------
    ' WNetGetUser() : Restituisce il nome utente
    '  "lpName"  - Nome del dispositivo
    '  "lpUserName"  - Nome dell'utente
    '  "lpnLenght" - lunghezza buffer nome utente

    ' Dichiarazione della WNetGetUser() in Visual Basic
    Declare Function WNetGetUserA Lib "mpr" ( _
        ByVal lpName As String, _
    ByVal lpUserName As String, _
    ByRef lpnLenght As Integer _
    ) As Integer


    ' Procedura che recupera il nome utente; possibile parametrizzare, in modo
    ' che chiamante e chiamata possano avere nomi di variabili differenti.
    Public Function NomeUtente() As String

        Dim sBuffer As String

        ' Passed by reference and must match the buffer size, 255, so the call writes no more than
        ' the buffer holds.
        Dim lBuffLen As Integer

        sBuffer = " "
        For i = 0 To 253
            sBuffer = sBuffer + " "
        Next i

        ' Alloca una stringa di lunghezza sufficiente
        sBuffer = Space(255)
        ' Set buffer lenght
        lBuffLen = 255
        ' Ottiene il valore ritornato
        WNetGetUserA("", sBuffer, lBuffLen)
        ' An empty device name asks for the current user; the name ends at the first null
        ' character.
        If InStr(sBuffer, vbNullChar) > 0 Then NomeUtente = Left(sBuffer, InStr(sBuffer, vbNullChar) - 1)

        Exit Function

    End Function
End Module
