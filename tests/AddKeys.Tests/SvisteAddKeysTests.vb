Imports Xunit

Public Class SvisteAddKeysTests

    ''' <summary>A run of the program renumbers the office's own transfer whose exchange-difference
    ''' number (numerotransazionedc) is already another transfer's number, taking the next number of
    ''' the journal's counter; the office is the company's Sede.</summary>
    <Fact>
    Public Sub Il_programma_rinumera_il_trasferimento_della_sede_con_numero_doppio()
        Dim a = NuovaAzienda("CREATE TABLE partitadoppia (NumeroTransazione int NULL, IdSede int NULL)",
                             "CREATE TABLE contatorepd (Id int NOT NULL IDENTITY(1,1), Contatore Decimal(18,2) NULL, IdDate datetime NULL, Descrizione nvarchar(100) NULL, IdDataInvio datetime NULL, ComodoAutoNumberSede int NULL, idSedeLocale int NULL, IdDataRiepilogativo datetime NULL, Liquidazione int NULL, UltimaPaginaLgg int NULL, UltimaDataLgg datetime NULL, UltimoProgrLgg int NULL, TotaleDare int NULL, TotaleAvere int NULL)",
                             "INSERT INTO contatorepd (Contatore, Descrizione) VALUES (40, 'Contatore Prima Nota')",
                             "INSERT INTO Transfershq (ID, NumeroTransazione, IdSede1, DCambio, numerotransazionedc) VALUES (1, 10, 1, 0, 20)",
                             "INSERT INTO Transfershq (ID, NumeroTransazione, IdSede1, DCambio, numerotransazionedc) VALUES (2, 20, 1, 0, NULL)")
        Try
            Registra(a)
            AddKeysTests.Avvia()
            Assert.Equal({"10|41", "20|"}, Righe(a, "select NumeroTransazione, numerotransazionedc from Transfershq order by NumeroTransazione"))
        Finally
            Elimina(a)
        End Try
    End Sub
End Class
