''' <summary>
''' Opens the shared cn_temp connection to the CoGeDatiTemp database on the local server.
''' Cancella_Temp also drops the InforEuro table there and closes the connection again. Both
''' routines first close any open connection and probe the bare server string, ignoring failures,
''' before connecting to the named database.
''' </summary>
Module GestioneTemp
    Public Sub Apri_Temp()

' A failed open of CoGeDatiTemp ends the routine and leaves the connection
' closed.
retryApertura:
        S_C_Temp = ConnServerLocale
        On Error Resume Next
        cn_temp.Close()
        On Error GoTo ignoraErrore
        ' A failed probe of the bare server is skipped by Resume Next.
        cn_temp.Open(ConnServerLocale)
        cn_temp.Close()
        ' The database keyword is appended with no separator, so ConnServerLocale must already end
        ' with one.
        S_C_Temp = S_C_Temp + "DATABase=CoGeDatiTemp"

        On Error GoTo errorApertura
        cn_temp.Open(S_C_Temp)

        On Error Resume Next
        Exit Sub
errorApertura:
        On Error GoTo ignoraErrore
        Exit Sub
ignoraErrore:
        Resume Next

    End Sub
    Public Sub Cancella_Temp()

retryApertura:

        S_C_Temp = ConnServerLocale
        On Error Resume Next
        cn_temp.Close()
        On Error GoTo ignoraErrore
        cn_temp.Open(ConnServerLocale)
        cn_temp.Close()
        S_C_Temp = S_C_Temp + "DATABase=CoGeDatiTemp"

        On Error GoTo errorApertura
        cn_temp.Open(S_C_Temp)

        On Error Resume Next

        ' Errors are still ignored here, so a missing table does not stop the close.
        EseguiSqlCommTmp("drop table InforEuro")

        cn_temp.Close()

        Exit Sub
errorApertura:
        On Error GoTo ignoraErrore
        Exit Sub
ignoraErrore:
        Resume Next

    End Sub

End Module
