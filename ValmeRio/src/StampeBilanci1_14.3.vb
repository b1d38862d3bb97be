' Builds a database view that totals, for one state id and date range, the net movement of each
' account group in the ledger. StampaBilancioSpesoLoco assembles the CREATE VIEW statement and
' appends the extra WHERE conditions produced by StringaBilancioLoco, which refer back to the
' view's ledger alias P. Both use the module-level ledger table name NomeContabilità, defaulting
' to Partitadoppia, and the fragment embeds IdTerzi and IdTerzi1, which are passed to
' IdgruppoLeggiCash before the fragment is built.
Partial Module StampeBilanci1_14

#Region "LOCO Bilancio Consolidato"
    ''' <summary>
    ''' Returns a fragment beginning with AND, to be appended after a WHERE clause whose ledger rows
    ''' use alias P. A row is kept only if its site has state CCStato, some line of the same
    ''' transaction (same NumeroTransazione and IdSede) meets the cash or third-party conditions,
    ''' and no line of that transaction posts to the opening or closing accounts.
    ''' </summary>
    Public Function StringaBilancioLoco(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef CCStato As Integer) As String
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        StringaBilancioLoco = ""
        StringaBilancioLoco += " AND "
        StringaBilancioLoco += "("
        StringaBilancioLoco += " elencosedi.idstato=" & CCStato & ""
        StringaBilancioLoco += " )"
        StringaBilancioLoco += "and "
        StringaBilancioLoco += " ( "
        StringaBilancioLoco += "EXISTS"
        StringaBilancioLoco += " ("
        StringaBilancioLoco += " SELECT  * FROM  " & NomeContabilità & " AS C "
        StringaBilancioLoco += " left JOIN contatti  ON C.IDcontatto = contatti.IDcontatto"
        StringaBilancioLoco += " INNER JOIN gruppicoge ON gruppicoge.IDGruppo= C.idgruppo"
        StringaBilancioLoco += " where "
        StringaBilancioLoco += "("
        StringaBilancioLoco += "("
        ' A transaction line matches if it meets the StringaFinCashLoco condition or posts to
        ' third-party account IdTerzi or IdTerzi1.
        StringaBilancioLoco += StringaFinCashLoco()
        StringaBilancioLoco += " OR"
        StringaBilancioLoco += " C.idconto = " & IdTerzi
        StringaBilancioLoco += " OR"
        StringaBilancioLoco += " C.idconto = " & IdTerzi1
        ' Only when C_Stato exceeds 1 does a line with a contact (idcontatto > 0) whose contact
        ' state is CCStato also qualify; the left join keeps lines without a contact, with null
        ' contatti columns.
        If C_Stato > 1 Then
            StringaBilancioLoco += " or"
            StringaBilancioLoco += " (C.idcontatto >0 "
            StringaBilancioLoco += " And"
            StringaBilancioLoco += " contatti.IdStato =" & CCStato & ""
            StringaBilancioLoco += ")"
        End If
        StringaBilancioLoco += ")"
        StringaBilancioLoco += " )"
        StringaBilancioLoco += " and  "
        StringaBilancioLoco += " ("
        StringaBilancioLoco += "  P.NumeroTransazione = c.NumeroTransazione"
        StringaBilancioLoco += " AND  P.IdSede = c.IdSede "
        StringaBilancioLoco += ")"
        StringaBilancioLoco += " ))"
        ' Drops any transaction with a line on the opening account or either closing account, so
        ' those entries stay out of the totals.
        StringaBilancioLoco += " and (NOT EXISTS"
        StringaBilancioLoco += " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        StringaBilancioLoco += "  WHERE"
        StringaBilancioLoco += " B.NumeroTransazione =  P.NumeroTransazione"
        StringaBilancioLoco += " and B.idsede =  P.idsede"
        StringaBilancioLoco += " and ("
        StringaBilancioLoco += " b.idconto = " & Id_contoApertura()
        StringaBilancioLoco += " or"
        StringaBilancioLoco += " b.idconto = " & Id_contoChiusuraP()
        StringaBilancioLoco += " or"
        StringaBilancioLoco += " b.idconto = " & Id_contoChiusuraE()
        StringaBilancioLoco += " )))  "


    End Function

    ''' <summary>
    ''' Takes the end date first and the start date second, while StringaBilancioLoco takes the
    ''' start date first.
    ''' </summary>
    Public Sub StampaBilancioSpesoLoco(ByRef DataFine As Date, ByRef DataInizio As Date, ByRef CCStato As Integer)

        ' Runs first because the fragment from StringaBilancioLoco embeds IdTerzi and IdTerzi1.
        IdgruppoLeggiCash(IdCassa, IdBanca, idTransf, idTransf1, IdTerzi, IdTerzi1, IdDonor)

        ' If either date is null, the sub returns here, so any existing view is left as it was.
        If IsNt(DataInizio) Or IsNt(DataFine) Then Exit Sub
        ' The old view is dropped first because CREATE VIEW fails on a name that already exists.
        sql = "drop view StampaBilancioSpesoLoco"
        EseguiSqlComm(sql)

        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        Stringa = F_TabBudget(Id_Progetto)
        sql = " CREATE VIEW [StampaBilancioSpesoLoco] AS "
        sql += vbCrLf & " SELECT TOP 100 PERCENT "
        sql += vbCrLf & " OrdineBilancio.Ordine, "
        sql += vbCrLf & " OrdineBilancio.IDMacro, "
        sql += vbCrLf & " OrdineBilancio.Natura, "
        sql += vbCrLf & " gruppicoge.IdGruppi, "
        sql += vbCrLf & " gruppicoge.BudgetItem, "
        sql += vbCrLf & " gruppicoge.Gruppi, "
        sql += vbCrLf & " gruppicoge.Sottogruppi, "
        sql += vbCrLf & " gruppicoge.Dettagli, "
        ' Net balance per group: a line with 100 deposited and 30 withdrawn adds 70, and larger
        ' withdrawals make the total negative.
        sql += vbCrLf & " Sum(eurodepositi-EuroPrelievi) AS Saldo"
        sql += vbCrLf & ", gruppicoge.idgruppo "
        sql += vbCrLf & " FROM "
        sql += vbCrLf & " ("
        sql += vbCrLf & " OrdineBilancio INNER JOIN gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro"
        sql += vbCrLf & " ) "
        sql += vbCrLf & " INNER JOIN " & NomeContabilità & " AS P  ON  gruppicoge.IDGruppo =  P.idgruppo"
        ' Lines are assigned to their competence site, and the fragment filters on that site's
        ' state.
        sql += vbCrLf & " INNER JOIN elencosedi  ON   P.idsedecompetenza = elencosedi.idsede"
        sql += vbCrLf & " WHERE "
        sql += vbCrLf & " (("
        sql += vbCrLf & " ( P.DataTransazione) "
        sql += vbCrLf & " Between "
        sql += ModuliUniversali.StringaData(DataInizio)
        sql += vbCrLf & " And "
        sql += ModuliUniversali.StringaData(DataFine)
        sql += vbCrLf & " ))"
        ' Comes right after the date condition so that its leading AND joins onto it, and it
        ' relies on the P alias defined above.
        sql += StringaBilancioLoco(DataInizio, DataFine, CCStato)
        sql += vbCrLf & " GROUP BY "
        sql += vbCrLf & " OrdineBilancio.Ordine, "
        sql += vbCrLf & " OrdineBilancio.IDMacro, "
        sql += vbCrLf & " OrdineBilancio.Natura, "
        sql += vbCrLf & " gruppicoge.IdGruppi, "
        sql += vbCrLf & " gruppicoge.BudgetItem, "
        sql += vbCrLf & " gruppicoge.Gruppi, "
        sql += vbCrLf & " gruppicoge.Sottogruppi, "
        sql += vbCrLf & " gruppicoge.Dettagli"
        sql += vbCrLf & ", gruppicoge.idgruppo "
        EseguiSqlComm(sql)

    End Sub

#End Region

End Module
