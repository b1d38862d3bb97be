''' <summary>
''' Opens, and separately clears, a connection to the CoGeDatiTemp database on the local server,
''' sharing the cn_temp connection and S_C_Temp string. Each routine first opens and closes a bare
''' server connection as a check, then appends the database name to the same connection string. Any
''' failure in those steps ends the routine without raising an error.
''' </summary>
Module GestioneTemp
    Public Sub Apri_Temp()
        On Error GoTo Errore
Errore_Primo:
        S_C_Temp = ConnServerLocale


        On Error Resume Next
        cn_temp.Close()
        On Error GoTo Secondo_Errore
        cn_temp.Open(ConnServerLocale)
        cn_temp.Close()

        ' Plain concatenation, so ConnServerLocale must already end where a new keyword can
        ' follow.
        S_C_Temp = S_C_Temp + "DATABase=CoGeDatiTemp"

        On Error GoTo Terzo_Errore
        cn_temp.Open(S_C_Temp)
Uscita:
        On Error Resume Next
Exit Sub
Secondo_Errore:
Terzo_Errore:
        GoTo Uscita
Errore:
        GoTo Errore_Primo
    End Sub
    Public Sub Cancella_Temp()
        On Error GoTo Errore
Errore_Primo:
        S_C_Temp = ConnServerLocale


        On Error Resume Next
        cn_temp.Close()
        On Error GoTo Secondo_Errore
        cn_temp.Open(ConnServerLocale)
        cn_temp.Close()

        S_C_Temp = S_C_Temp + "DATABase=CoGeDatiTemp"

        On Error GoTo Terzo_Errore
        cn_temp.Open(S_C_Temp)

        On Error Resume Next
        ' A failed drop, such as when the table is absent, is ignored before the connection is
        ' closed.
        EseguiSqlCommTmp("drop table InforEuro")

        cn_temp.Close()
Uscita:
        On Error Resume Next
Exit Sub

Secondo_Errore:
Terzo_Errore:
        GoTo Uscita
Errore:
        GoTo Errore_Primo
    End Sub
End Module
