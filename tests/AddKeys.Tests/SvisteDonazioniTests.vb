Imports Xunit

Public Class SvisteDonazioniTests

    Private Const Inviate As String = "CREATE TABLE DonazioniInviate (idAutonumber int NOT NULL IDENTITY(1,1), idDonazione int NOT NULL, Donazione Decimal (18,2) NOT NULL DEFAULT (0), DataInizio smalldatetime NULL, DataFine smalldatetime NULL, Dono DECIMAL (18,2) NULL)"

    ''' <summary>A send lying wholly inside the period is counted once, in full, and not again in the
    ''' pro rata pass.</summary>
    <Fact>
    Public Sub F_InviiTotale_conta_una_volta_l_invio_dentro_il_periodo()
        Dim a = NuovaAzienda(Inviate,
                             "INSERT INTO DonazioniInviate (idDonazione, Donazione, Dono, DataInizio, DataFine) VALUES (1, 600, 0, CONVERT(DATETIME, '2024-3-1', 102), CONVERT(DATETIME, '2024-5-31', 102))")
        Try
            ApriAzienda(a)
            Dim totale = F_InviiTotale(1, #1/1/2024#, #12/31/2024#)
            cn.Close()
            Assert.Equal(600D, totale)
        Finally
            If cn.State <> 0 Then cn.Close()
            Elimina(a)
        End Try
    End Sub

    ''' <summary>The partner of a donation is read from that donation's details, not from those of
    ''' the donation whose project id equals the donation id.</summary>
    <Fact>
    Public Sub F_idPartner_legge_il_partner_della_donazione()
        Dim a = NuovaAzienda("CREATE TABLE DonazioniAperte (idAutonumber int NOT NULL IDENTITY(1,1), idprogetto int NOT NULL DEFAULT (10000001))",
                             "CREATE TABLE DonazioniDettagli (idAutonumber int NOT NULL IDENTITY(1,1), idDonazione int NOT NULL, idControparte int NULL)",
                             "INSERT INTO DonazioniAperte (idprogetto) VALUES (10000001)",
                             "INSERT INTO DonazioniAperte (idprogetto) VALUES (1)",
                             "INSERT INTO DonazioniDettagli (idDonazione, idControparte) VALUES (1, 55)",
                             "INSERT INTO DonazioniDettagli (idDonazione, idControparte) VALUES (2, 99)")
        Try
            ApriAzienda(a)
            Dim partner = F_idPartner(1)
            cn.Close()
            Assert.Equal(55D, partner)
        Finally
            If cn.State <> 0 Then cn.Close()
            Elimina(a)
        End Try
    End Sub
End Class
