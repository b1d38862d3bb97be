' Checks exchange-rate rows in the local database (through cn) against a second source: a database
' named CogeDatiSynchro plus NomePc, reached from cn by three-part names, and a second connection,
' cn_Synchro. A scratch table named after NomePc is rebuilt, both Cambi tables are pruned, and one
' row per project and currency from the synchronisation rates is copied into the scratch table.
' Later UPDATEs fill each row with project flags and posting totals from both sides, then set
' ErrHQ for problems found in the synchronisation data and ErrField for the same problems in the
' local data. The statements share the sql field and must run in the written order, because later
' ones read columns that earlier ones fill.
Partial Class ImportaParziale
    Inherits System.Windows.Forms.Form
    Private Sub ProcControllaCambiEuroLoco()
        ' Dropping a table that does not exist yet, as on the first run for this NomePc, raises an
        ' error, so errors are ignored for this one statement only.
        On Error Resume Next
        sql = "drop table TempCambi" & NomePc
        cn.Execute(sql)

        On Error GoTo Errore
        ' The table name carries NomePc, so each NomePc value gets its own scratch table. The bit
        ' columns are NOT NULL with default 0, which is why the copy UPDATEs below guard against
        ' NULL values.
        sql = "create table [TempCambi" & NomePc & "] ("
        sql = sql & vbCrLf & " [IDNum] int Not NULL identity(1,1)"
        sql = sql & vbCrLf & " ,  [IdProgetto] int NULL"
        sql = sql & vbCrLf & " ,  [IdWhat] int NULL"
        sql = sql & vbCrLf & " ,  [UseDDoc] BIT NOT NULL Default '0'"
        sql = sql & vbCrLf & " ,  [UseDReport] BIT NOT NULL Default '0'"
        sql = sql & vbCrLf & " ,  [Sel] BIT NOT NULL Default '0'"
        sql = sql & vbCrLf & " ,  [IdValuta] Int  NULL"
        sql = sql & vbCrLf & " ,  [IdValutaReport] Int  NULL"
        sql = sql & vbCrLf & " ,  [IsoVal] NVarchar(5)  NULL"
        sql = sql & vbCrLf & " ,  [IsoValReport] NVarchar(5) NULL"
        sql = sql & vbCrLf & " ,  [IsoValReportLoco] NVarchar(5) NULL"
        sql = sql & vbCrLf & " ,  [IsoValReportHq] NVarchar(5) NULL"
        sql = sql & vbCrLf & " ,  [ReportLoco] Decimal(18, 2) NULL"
        sql = sql & vbCrLf & " ,  [ReportHQ] Decimal(18, 2) NULL"
        sql = sql & vbCrLf & " ,  [ErrField] BIT NOT NULL Default '0'"
        sql = sql & vbCrLf & " ,  [ErrHq] BIT NOT NULL Default '0'"
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)
        ' Every three-part name built below uses this value, so it must be set before the INSERT.
        ' The queries that run on cn therefore expect this database on the same server as cn.
        NomeDbSynchro = "CogeDatiSynchro" & NomePc
        On Error GoTo Errore

        cn.Execute("Delete from Cambi where IdProgetto =0")
        ' Together with the next line, this removes every local rate row whose tasso is 1,
        ' whatever its currency.
        cn.Execute("DELETE FROM Cambi where tasso = 1 and not idValuta = 1002")
        cn.Execute("DELETE FROM Cambi where tasso = 1 and idValuta = 1002 ")
        ' Removes a local rate row only when both conditions hold: it starts before the balance
        ' date, and no PartitaDoppia posting for that project (matched on IdProgettoRendiconto)
        ' has an invoice date on or after the rate's start.
        cn.Execute("DELETE FROM Cambi WHERE NOT EXISTS (SELECT DataFattura from PartitaDoppia C1 where DataFattura >=Cambi.inizio  and IdProgettoRendiconto= Cambi.IdProgetto) AND Inizio < " & StringaData(Id_DataBilancio))

        cn_Synchro.Execute("Delete from Cambi where IdProgetto =0")
        cn_Synchro.Execute("DELETE FROM Cambi where tasso = 1 and not idValuta = 1002")
        cn_Synchro.Execute("DELETE FROM Cambi where tasso = 1 and idValuta = 1002 ")
        cn_Synchro.Execute("DELETE FROM Cambi where tasso = 1 and not idValuta = 1002")
        cn_Synchro.Execute("DELETE FROM Cambi where tasso = 1 and idValuta = 1002 ")

        ' Keeps only rate rows whose project exists in the synchronisation Progetti table with
        ' IdWhat = 3. Rows with no matching project are removed too.
        cn_Synchro.Execute("DELETE FROM Cambi WHERE NOT EXISTS (SELECT IdWhat FROM Progetti where Id = Cambi.idprogetto and IdWhat = 3)")


        ' Controllo errori inserimento cambi
        cn_Synchro.Execute("DELETE FROM Cambi where (SELECT  Count(idValuta) FROM CAMBI C WHERE idProgetto=cambi.idProgetto) > 40 ")

        ' Last day of the year five years before the balance year. A balance date in year Y gives
        ' 31 December of Y-5.
        Dim DataStorniCambi As Date = DateSerial(Year(Funzioni_datadefinitiva.Id_DataBilancio) - 5, 12, 31)
        ' Works per project. If a project has at least one rate starting after the cutoff, all its
        ' rows stay, old ones included. Otherwise every row of that project is deleted.
        cn_Synchro.Execute("DELETE FROM Cambi WHERE NOT EXISTS (SELECT Inizio from cambi C1 where Inizio > " & StringaData(DataStorniCambi) & " and IdProgetto= Cambi.IdProgetto)")


        ' GROUP BY collapses the synchronisation rates to one row per project, currency and
        ' currency description. The report side is fixed to id 1001 with the label 'Euro'.
        sql = "INSERT INTO TempCambi" & NomePc & " ("
        sql = sql & vbCrLf & "  IdProgetto"
        sql = sql & vbCrLf & " ,  IdValuta"
        sql = sql & vbCrLf & " ,  IdValutaReport"
        sql = sql & vbCrLf & " ,  IsoVal"
        sql = sql & vbCrLf & " ,  IsoValReport"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " Select"
        sql = sql & vbCrLf & "   IdProgetto"
        sql = sql & vbCrLf & " ,  IdValuta"
        sql = sql & vbCrLf & " ,  1001"
        sql = sql & vbCrLf & " ,  V1.Descrizione as IsoVal"
        sql = sql & vbCrLf & " ,  'Euro' as IsoValReport"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " [" & NomeDbSynchro & "].[dbo].[Cambi] AS CF"
        sql = sql & vbCrLf & " INNER JOIN [" & NomeDbSynchro & "].[dbo].[Valute] V1 ON V1.ID = CF.IdValuta"
        ' The comparison is strict, so project 10000001 itself is excluded.
        sql = sql & vbCrLf & " WHERE IdProgetto > 10000001"
        sql = sql & vbCrLf & " GROUP BY"
        sql = sql & vbCrLf & " IdProgetto"
        sql = sql & vbCrLf & " ,  IdValuta"
        sql = sql & vbCrLf & " ,  V1.Descrizione "
        cn.Execute(sql)

        ' Sel takes Progetti.FieldPrev. The NOT ... IS NULL condition skips projects with no
        ' value, because writing NULL would fail on the NOT NULL column; those rows keep the
        ' default 0.
        sql = " UPDATE TempCambi" & NomePc & " "
        sql = sql & vbCrLf & " SET Sel = "
        sql = sql & vbCrLf & " (SELECT FieldPrev FROM  [" & NomeDbSynchro & "].[dbo].[Progetti]"
        sql = sql & vbCrLf & " WHERE Id=TempCambi" & NomePc & ".idprogetto"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " WHERE NOT"
        sql = sql & vbCrLf & " (SELECT FieldPrev FROM  [" & NomeDbSynchro & "].[dbo].[Progetti]"
        sql = sql & vbCrLf & " WHERE Id=TempCambi" & NomePc & ".idprogetto"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " IS NULL"
        cn.Execute(sql)

        ' IdWhat allows NULL, so here the guard only leaves rows without a synchronisation value
        ' untouched instead of overwriting them.
        sql = " UPDATE TempCambi" & NomePc & " "
        sql = sql & vbCrLf & " SET IdWhat = "
        sql = sql & vbCrLf & " (SELECT IdWhat FROM  [" & NomeDbSynchro & "].[dbo].[Progetti]"
        sql = sql & vbCrLf & " WHERE Id=TempCambi" & NomePc & ".idprogetto"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " WHERE NOT "
        sql = sql & vbCrLf & " (SELECT IdWhat FROM  [" & NomeDbSynchro & "].[dbo].[Progetti]"
        sql = sql & vbCrLf & " WHERE Id=TempCambi" & NomePc & ".idprogetto"
        sql = sql & vbCrLf & " ) IS NULL"
        cn.Execute(sql)


        sql = sql & vbCrLf & " ,  [UseDDoc] BIT NOT NULL Default '0'"
        sql = sql & vbCrLf & " ,  [UseDReport] BIT NOT NULL Default '0'"
        ' UseDDoc and UseDReport, copied here and in the next statement, decide which of the two
        ' coverage checks below apply to a row.
        sql = " UPDATE TempCambi" & NomePc & " "
        sql = sql & vbCrLf & " SET UseDDoc = "
        sql = sql & vbCrLf & " (SELECT UseDDoc FROM  [" & NomeDbSynchro & "].[dbo].[Progetti]"
        sql = sql & vbCrLf & " WHERE Id=TempCambi" & NomePc & ".idprogetto"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " WHERE NOT "
        sql = sql & vbCrLf & " (SELECT UseDDoc FROM  [" & NomeDbSynchro & "].[dbo].[Progetti]"
        sql = sql & vbCrLf & " WHERE Id=TempCambi" & NomePc & ".idprogetto"
        sql = sql & vbCrLf & " ) IS NULL"
        cn.Execute(sql)

        sql = " UPDATE TempCambi" & NomePc & " "
        sql = sql & vbCrLf & " SET UseDReport = "
        sql = sql & vbCrLf & " (SELECT UseDReport FROM  [" & NomeDbSynchro & "].[dbo].[Progetti]"
        sql = sql & vbCrLf & " WHERE Id=TempCambi" & NomePc & ".idprogetto"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " WHERE NOT "
        sql = sql & vbCrLf & " (SELECT UseDReport FROM  [" & NomeDbSynchro & "].[dbo].[Progetti]"
        sql = sql & vbCrLf & " WHERE Id=TempCambi" & NomePc & ".idprogetto"
        sql = sql & vbCrLf & " ) IS NULL"
        cn.Execute(sql)

        sql = sql & vbCrLf & " ,  [IsoValReportLoco] NVarchar(5) NULL"
        sql = sql & vbCrLf & " ,  [IsoValReportHq] NVarchar(5) NULL"
        sql = sql & vbCrLf & " ,  [ReportLoco] Decimal(18, 2) NULL"
        sql = sql & vbCrLf & " ,  [ReportHQ] Decimal(18, 2) NULL"

        ' Min returns the alphabetically first IsoValuta among the project's local postings. If
        ' the project has no postings, the column becomes NULL.
        sql = " UPDATE TempCambi" & NomePc & " "
        sql = sql & vbCrLf & " SET IsoValReportLoco = "
        sql = sql & vbCrLf & " (SELECT Min(IsoValuta) From Partitadoppia P "
        sql = sql & vbCrLf & " where  IdProgetto = TempCambi" & NomePc & ".IdProgetto "
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)

        ' Net local balance of the project: Dare minus Avere summed over its postings. For
        ' example, rows of 100/0 and 0/30 give 70. It is NULL when no posting matches.
        sql = " UPDATE TempCambi" & NomePc & " "
        sql = sql & vbCrLf & " SET ReportLoco = "
        sql = sql & vbCrLf & " (SELECT Sum(DareRendiconto-AvereRendiconto) From Partitadoppia P "
        sql = sql & vbCrLf & " where  IdProgetto = TempCambi" & NomePc & ".IdProgetto "
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)


        ' Same as the local pair above, but read from the synchronisation PartitaDoppia. This lets
        ' the local and head-office totals be compared side by side.
        sql = " UPDATE TempCambi" & NomePc & " "
        sql = sql & vbCrLf & " SET IsoValReportHq = "
        sql = sql & vbCrLf & " (SELECT Min(IsoValuta) From [" & NomeDbSynchro & "].[dbo].[Partitadoppia] P "
        sql = sql & vbCrLf & " where  IdProgetto = TempCambi" & NomePc & ".IdProgetto "
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)


        sql = " UPDATE TempCambi" & NomePc & " "
        sql = sql & vbCrLf & " SET ReportHq = "
        sql = sql & vbCrLf & " (SELECT Sum(DareRendiconto-AvereRendiconto) From [" & NomeDbSynchro & "].[dbo].[Partitadoppia] P "
        sql = sql & vbCrLf & " where  IdProgetto = TempCambi" & NomePc & ".IdProgetto "
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)


        ' Flags a UseDDoc project when no pair of synchronisation rate and posting exists with the
        ' rate starting on or before the invoice date in the posting's currency. The row's own
        ' IdValuta is not matched, and a project with no postings is always flagged because the
        ' join is empty.
        sql = " UPDATE TempCambi" & NomePc & " "
        sql = sql & vbCrLf & " SET ErrHQ = 1"
        sql = sql & vbCrLf & "  WHERE "
        sql = sql & vbCrLf & "  UseDDoc=1"
        sql = sql & vbCrLf & "  AND NOT Exists"
        sql = sql & vbCrLf & "  (SELECT inizio FROM [" & NomeDbSynchro & "].[dbo].[Cambi] C1"
        sql = sql & vbCrLf & "  INNER Join [" & NomeDbSynchro & "].[dbo].[Progetti] PR ON PR.id = TempCambi" & NomePc & ".IdProgetto"
        sql = sql & vbCrLf & "  INNER JOIN [" & NomeDbSynchro & "].[dbo].[partitadoppia] P ON P.idprogettorendiconto=PR.ID"
        sql = sql & vbCrLf & "  WHERE "
        sql = sql & vbCrLf & "  C1.IdProgetto = TempCambi" & NomePc & ".IdProgetto "
        sql = sql & vbCrLf & "  AND Inizio <= P.DataFattura"
        sql = sql & vbCrLf & "  AND C1.IdValuta = P.IdValuta)"
        cn.Execute(sql)


        sql = sql & vbCrLf & " ,  [ErrHq] BIT NOT NULL Default '0'"
        ' The same coverage test as the previous statement, run against the local Cambi, Progetti
        ' and PartitaDoppia, so the result goes to ErrField.
        sql = " UPDATE TempCambi" & NomePc & " "
        sql = sql & vbCrLf & " SET ErrField = 1"
        sql = sql & vbCrLf & "  WHERE "
        sql = sql & vbCrLf & "  UseDDoc=1"
        sql = sql & vbCrLf & "  AND NOT Exists"
        sql = sql & vbCrLf & "  (SELECT inizio FROM Cambi C1"
        sql = sql & vbCrLf & "  INNER Join Progetti PR ON PR.id = TempCambi" & NomePc & ".IdProgetto"
        sql = sql & vbCrLf & "  INNER JOIN partitadoppia P ON P.idprogettorendiconto=PR.ID"
        sql = sql & vbCrLf & "  WHERE "
        sql = sql & vbCrLf & "  C1.IdProgetto = TempCambi" & NomePc & ".IdProgetto "
        sql = sql & vbCrLf & "  AND Inizio <= P.DataFattura"
        sql = sql & vbCrLf & "  AND C1.IdValuta = P.IdValuta)"
        cn.Execute(sql)


        ' Repeats the head-office check against DataReport. This pass requires UseDReport = 1, and
        ' either one can set the flag.
        sql = " UPDATE TempCambi" & NomePc & " "
        ' Both the DataFattura pass and this pass only ever set the flag to 1, so a row flagged by
        ' either stays flagged.
        sql = sql & vbCrLf & " SET ErrHQ = 1"
        sql = sql & vbCrLf & "  WHERE "
        sql = sql & vbCrLf & "  UseDReport=1"
        sql = sql & vbCrLf & "  AND NOT Exists"
        sql = sql & vbCrLf & "  (SELECT inizio FROM [" & NomeDbSynchro & "].[dbo].[Cambi] C1"
        sql = sql & vbCrLf & "  INNER Join [" & NomeDbSynchro & "].[dbo].[Progetti] PR ON PR.id = TempCambi" & NomePc & ".IdProgetto"
        sql = sql & vbCrLf & "  INNER JOIN [" & NomeDbSynchro & "].[dbo].[partitadoppia] P ON P.idprogettorendiconto=PR.ID"
        sql = sql & vbCrLf & "  WHERE "
        sql = sql & vbCrLf & "  C1.IdProgetto = TempCambi" & NomePc & ".IdProgetto "
        sql = sql & vbCrLf & "  AND Inizio <= P.DataReport"
        sql = sql & vbCrLf & "  AND C1.IdValuta = P.IdValuta)"
        cn.Execute(sql)


        sql = sql & vbCrLf & " ,  [ErrHq] BIT NOT NULL Default '0'"
        ' The local counterpart of the DataReport check, writing to ErrField.
        sql = " UPDATE TempCambi" & NomePc & " "
        sql = sql & vbCrLf & " SET ErrField = 1"
        sql = sql & vbCrLf & "  WHERE "
        sql = sql & vbCrLf & "  UseDReport=1"
        sql = sql & vbCrLf & "  AND NOT Exists"
        sql = sql & vbCrLf & "  (SELECT inizio FROM Cambi C1"
        sql = sql & vbCrLf & "  INNER Join Progetti PR ON PR.id = TempCambi" & NomePc & ".IdProgetto"
        sql = sql & vbCrLf & "  INNER JOIN partitadoppia P ON P.idprogettorendiconto=PR.ID"
        sql = sql & vbCrLf & "  WHERE "
        sql = sql & vbCrLf & "  C1.IdProgetto = TempCambi" & NomePc & ".IdProgetto "
        sql = sql & vbCrLf & "  AND Inizio <= P.DataReport"
        sql = sql & vbCrLf & "  AND C1.IdValuta = P.IdValuta)"
        cn.Execute(sql)

        sql = sql & vbCrLf & " ,  [ErrField] BIT NOT NULL Default '0'"
        ' Detects overlapping periods. The row is flagged when, for its project and currency, some
        ' rate's start falls within the Inizio..Fine range of a different rate (different Id). For
        ' example, a rate covering months 1 to 6 and another starting in month 4 overlap.
        sql = " UPDATE TempCambi" & NomePc & " "
        sql = sql & vbCrLf & " SET ErrHQ = 1"
        sql = sql & vbCrLf & " WHERE Exists(SELECT IdProgetto from [" & NomeDbSynchro & "].[dbo].[Cambi] CFI"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " IdProgetto = TempCambi" & NomePc & ".IdProgetto"
        sql = sql & vbCrLf & " AND IdValuta = TempCambi" & NomePc & ".IdValuta"
        sql = sql & vbCrLf & " AND EXISTS"
        sql = sql & vbCrLf & " (SELECT Inizio FROM  [" & NomeDbSynchro & "].[dbo].[Cambi] CFC"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " IdProgetto = CFI.IdProgetto"
        sql = sql & vbCrLf & " AND Inizio<=  CFI.Inizio"
        sql = sql & vbCrLf & " AND FINE >=  CFI.Inizio"
        sql = sql & vbCrLf & " AND NOT Id = CFI.Id"
        sql = sql & vbCrLf & " AND IdValuta = CFI.IdValuta)"
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)

        ' Runs the same overlap test on the local Cambi and sets ErrField.
        sql = " UPDATE TempCambi" & NomePc & " "
        sql = sql & vbCrLf & " SET ErrField = 1"
        sql = sql & vbCrLf & " WHERE Exists(SELECT IdProgetto from  Cambi CFI"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " IdProgetto = TempCambi" & NomePc & ".IdProgetto"
        sql = sql & vbCrLf & " AND IdValuta = TempCambi" & NomePc & ".IdValuta"
        sql = sql & vbCrLf & " AND EXISTS"
        sql = sql & vbCrLf & " (SELECT Inizio FROM Cambi CFC"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " IdProgetto = CFI.IdProgetto"
        sql = sql & vbCrLf & " AND Inizio<=  CFI.Inizio"
        sql = sql & vbCrLf & " AND FINE >=  CFI.Inizio"
        sql = sql & vbCrLf & " AND NOT Id = CFI.Id"
        sql = sql & vbCrLf & " AND IdValuta = CFI.IdValuta)"
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)


        ' Flags projects that have no rate rows left in the synchronisation Cambi.
        sql = " UPDATE TempCambi" & NomePc & " "
        sql = sql & vbCrLf & " SET ErrHQ = 1"
        sql = sql & vbCrLf & " WHERE NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT IdProgetto FROM  [" & NomeDbSynchro & "].[dbo].[Cambi] CFC"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " IdProgetto = TempCambi" & NomePc & ".IdProgetto"
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)


        ' Flags projects that have no local rate rows at all, including those whose rows the
        ' deletions above removed.
        sql = " UPDATE TempCambi" & NomePc & " "
        sql = sql & vbCrLf & " SET ErrField = 1"
        sql = sql & vbCrLf & " WHERE NOT Exists (SELECT IdProgetto from  Cambi CFI"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " IdProgetto = TempCambi" & NomePc & ".IdProgetto"
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)

        ' Without this line, execution would fall into the handler after a successful run.
        Exit Sub
Errore:
        ' The failing SQL is shown and saved through SalvaInTxtComando. Resume Next then continues
        ' with the next statement, so one failed step does not stop the later checks, which still
        ' run on whatever the earlier steps left.
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub
End Class
