' Builds a per-PC scratch table of exchange-rate coverage for each project, so rate problems can
' be compared between the main connection and the database named in NomeDbSynchro. First it prunes
' unusable rows from Cambi on both cn and cn_Synchro. Then it loads one row per project and
' currency from the synchro Cambi and copies project settings and ledger totals into it. Finally
' it raises ErrField (synchro side) or ErrHq (main side) for missing, uncovered or overlapping
' rates. Each step relies on the previous one, and any failing statement is reported, its SQL
' saved, and execution continues.
Imports ADODB
Imports System.Data.SqlClient

Partial Friend Class ImportaParziale
    Inherits System.Windows.Forms.Form

#Region "Procedura controllo se ci sono dati in field prev nelle trattenute inps/fondo/altre e se ci sono cambi euro loco"

    ''' <summary>
    ''' Recreates TempCambi plus the PC name, then fills it through a fixed sequence of statements;
    ''' the error checks near the end filter on UseDDoc and UseDReport, so those columns must be
    ''' loaded before them.
    ''' </summary>
    Private Sub ProcControllaCambiEuroLoco()
        ' The drop fails when the table does not exist yet, so errors are ignored only for this
        ' statement; the next On Error hands every later failure to the handler.
        On Error Resume Next
        ' Suffixing every table name with the PC name gives each machine its own scratch table, so
        ' concurrent runs do not overwrite each other.
        sql = "drop table TempCambi" & ApriDbSede.NomePc
        cn.Execute(sql)
        On Error GoTo errore
        'create table
        sql = "create table [TempCambi" & ApriDbSede.NomePc & "] ("
        sql = sql + vbCrLf + " [IDNum] int Not NULL identity(1,1)"
        sql = sql + vbCrLf + " ,  [IdProgetto] int NULL"
        sql = sql + vbCrLf + " ,  [IdWhat] int NULL"
        ' The BIT columns are NOT NULL with default 0, so a flag that no later UPDATE touches
        ' reads as 0, and the error flags only ever move from 0 to 1.
        sql = sql + vbCrLf + " ,  [UseDDoc] BIT NOT NULL Default '0'"
        sql = sql + vbCrLf + " ,  [UseDReport] BIT NOT NULL Default '0'"
        sql = sql + vbCrLf + " ,  [Sel] BIT NOT NULL Default '0'"
        sql = sql + vbCrLf + " ,  [IdValuta] Int  NULL"
        sql = sql + vbCrLf + " ,  [IdValutaReport] Int  NULL"
        sql = sql + vbCrLf + " ,  [IsoVal] NVarchar(5)  NULL"
        sql = sql + vbCrLf + " ,  [IsoValReport] NVarchar(5) NULL"
        sql = sql + vbCrLf + " ,  [IsoValReportLoco] NVarchar(5) NULL"
        sql = sql + vbCrLf + " ,  [IsoValReportHq] NVarchar(5) NULL"
        sql = sql + vbCrLf + " ,  [ReportLoco] Decimal(18, 2) NULL"
        sql = sql + vbCrLf + " ,  [ReportHQ] Decimal(18, 2) NULL"
        sql = sql + vbCrLf + " ,  [ErrField] BIT NOT NULL Default '0'"
        sql = sql + vbCrLf + " ,  [ErrHq] BIT NOT NULL Default '0'"
        sql = sql + vbCrLf + " )"
        cn.Execute(sql)

        ' Used as the three-part prefix [name].[dbo].[table], so statements sent through cn can
        ' read the synchro copy while unqualified names read cn's own database.
        NomeDbSynchro = "CogeDatiSynchro" & ApriDbSede.NomePc
        On Error GoTo errore
        ' Rates with project 0 or rate 1 are purged; the two rate-1 statements together remove
        ' every rate-1 row whatever its currency.
        cn.Execute("Delete from Cambi where IdProgetto =0")
        cn.Execute("DELETE FROM Cambi where tasso = 1 and not idValuta = 1002")
        cn.Execute("DELETE FROM Cambi where tasso = 1 and idValuta = 1002 ")

        cn_Synchro.Execute("Delete from Cambi where IdProgetto =0")
        cn_Synchro.Execute("DELETE FROM Cambi where tasso = 1 and not idValuta = 1002")
        cn_Synchro.Execute("DELETE FROM Cambi where tasso = 1 and idValuta = 1002 ")
        ' Only rates whose project exists in Progetti with IdWhat = 3 survive on the synchro side.
        cn_Synchro.Execute("DELETE FROM Cambi WHERE NOT EXISTS (SELECT IdWhat FROM Progetti where Id = Cambi.idprogetto and IdWhat = 3)")
        ' The count is per project, so a project with 41 rate rows loses all 41, not just the
        ' excess.
        cn_Synchro.Execute("DELETE FROM Cambi where (SELECT  Count(idValuta) FROM CAMBI C WHERE idProgetto=cambi.idProgetto) > 40 ")
        ' Cutoff is 31 December two years before the balance year, so a balance in year Y gives
        ' the last day of Y-2.
        Dim Inizio As Date = DateSerial(Year(Funzioni_datadefinitiva.Id_DataBilancio) - 2, 12, 31)
        ' Removes every rate of a project that has no rate starting after the cutoff; a project
        ' keeps all its rates if at least one is recent.
        cn_Synchro.Execute("DELETE FROM Cambi WHERE NOT EXISTS (SELECT Inizio from cambi C1 where Inizio > " & StringaData(Inizio) & " and IdProgetto= Cambi.IdProgetto)")

        'insert dati prev
        sql = "INSERT INTO TempCambi" & ApriDbSede.NomePc & " ("
        sql = sql + vbCrLf + "  IdProgetto"
        sql = sql + vbCrLf + " ,  IdValuta"
        sql = sql + vbCrLf + " ,  IdValutaReport"
        sql = sql + vbCrLf + " ,  IsoVal"
        sql = sql + vbCrLf + " ,  IsoValReport"
        sql = sql + vbCrLf + " )"
        ' Grouping yields one row per distinct project and currency, with the report currency
        ' fixed to 1001 and labelled 'Euro'.
        sql = sql + vbCrLf + " Select"
        sql = sql + vbCrLf + "   IdProgetto"
        sql = sql + vbCrLf + " ,  IdValuta"
        sql = sql + vbCrLf + " ,  1001"
        sql = sql + vbCrLf + " ,  V1.Descrizione as IsoVal"
        sql = sql + vbCrLf + " ,  'Euro' as IsoValReport"
        sql = sql + vbCrLf + " FROM "
        sql = sql + vbCrLf + " [" & NomeDbSynchro & "].[dbo].[Cambi] AS CF"
        sql = sql + vbCrLf + " INNER JOIN [" & NomeDbSynchro & "].[dbo].[Valute] V1 ON V1.ID = CF.IdValuta"
        ' Strictly greater, so project 10000001 itself and all lower ids are left out.
        sql = sql + vbCrLf + " WHERE IdProgetto > 10000001"
        sql = sql + vbCrLf + " GROUP BY"
        sql = sql + vbCrLf + " IdProgetto"
        sql = sql + vbCrLf + " ,  IdValuta"
        sql = sql + vbCrLf + " ,  V1.Descrizione "
        cn.Execute(sql)
        ' non c'è campo in test
        sql = " UPDATE TempCambi" & ApriDbSede.NomePc & " "
        ' Sel is NOT NULL, so the outer WHERE skips rows whose project is missing or has a NULL
        ' FieldPrev; those keep the default 0 instead of failing the update.
        sql = sql + vbCrLf + " SET Sel = "
        sql = sql + vbCrLf + " (SELECT FieldPrev FROM  [" & NomeDbSynchro & "].[dbo].[Progetti]"
        sql = sql + vbCrLf + " WHERE Id=TempCambi" & ApriDbSede.NomePc & ".idprogetto"
        sql = sql + vbCrLf + " )"
        sql = sql + vbCrLf + " WHERE NOT"
        sql = sql + vbCrLf + " (SELECT FieldPrev FROM  [" & NomeDbSynchro & "].[dbo].[Progetti]"
        sql = sql + vbCrLf + " WHERE Id=TempCambi" & ApriDbSede.NomePc & ".idprogetto"
        sql = sql + vbCrLf + " )"
        sql = sql + vbCrLf + " IS NULL"
        cn.Execute(sql)

        ' non c'è campo in test
        sql = " UPDATE TempCambi" & ApriDbSede.NomePc & " "
        ' Same guard as above, so IdWhat stays NULL instead of being overwritten when the project
        ' has no value.
        sql = sql + vbCrLf + " SET IdWhat = "
        sql = sql + vbCrLf + " (SELECT IdWhat FROM  [" & NomeDbSynchro & "].[dbo].[Progetti]"
        sql = sql + vbCrLf + " WHERE Id=TempCambi" & ApriDbSede.NomePc & ".idprogetto"
        sql = sql + vbCrLf + " )"
        sql = sql + vbCrLf + " WHERE NOT "
        sql = sql + vbCrLf + " (SELECT IdWhat FROM  [" & NomeDbSynchro & "].[dbo].[Progetti]"
        sql = sql + vbCrLf + " WHERE Id=TempCambi" & ApriDbSede.NomePc & ".idprogetto"
        sql = sql + vbCrLf + " ) IS NULL"
        cn.Execute(sql)

        sql = sql + vbCrLf + " ,  [UseDDoc] BIT NOT NULL Default '0'"
        sql = sql + vbCrLf + " ,  [UseDReport] BIT NOT NULL Default '0'"

        sql = " UPDATE TempCambi" & ApriDbSede.NomePc & " "
        ' UseDDoc and UseDReport decide which date the coverage checks below use; the same NULL
        ' guard keeps their default 0.
        sql = sql + vbCrLf + " SET UseDDoc = "
        sql = sql + vbCrLf + " (SELECT UseDDoc FROM  [" & NomeDbSynchro & "].[dbo].[Progetti]"
        sql = sql + vbCrLf + " WHERE Id=TempCambi" & ApriDbSede.NomePc & ".idprogetto"
        sql = sql + vbCrLf + " )"
        sql = sql + vbCrLf + " WHERE NOT "
        sql = sql + vbCrLf + " (SELECT UseDDoc FROM  [" & NomeDbSynchro & "].[dbo].[Progetti]"
        sql = sql + vbCrLf + " WHERE Id=TempCambi" & ApriDbSede.NomePc & ".idprogetto"
        sql = sql + vbCrLf + " ) IS NULL"
        cn.Execute(sql)

        sql = " UPDATE TempCambi" & ApriDbSede.NomePc & " "
        sql = sql + vbCrLf + " SET UseDReport = "
        sql = sql + vbCrLf + " (SELECT UseDReport FROM  [" & NomeDbSynchro & "].[dbo].[Progetti]"
        sql = sql + vbCrLf + " WHERE Id=TempCambi" & ApriDbSede.NomePc & ".idprogetto"
        sql = sql + vbCrLf + " )"
        sql = sql + vbCrLf + " WHERE NOT "
        sql = sql + vbCrLf + " (SELECT UseDReport FROM  [" & NomeDbSynchro & "].[dbo].[Progetti]"
        sql = sql + vbCrLf + " WHERE Id=TempCambi" & ApriDbSede.NomePc & ".idprogetto"
        sql = sql + vbCrLf + " ) IS NULL"
        cn.Execute(sql)

        sql = sql + vbCrLf + " ,  [IsoValReportLoco] NVarchar(5) NULL"
        sql = sql + vbCrLf + " ,  [IsoValReportHq] NVarchar(5) NULL"
        sql = sql + vbCrLf + " ,  [ReportLoco] Decimal(18, 2) NULL"
        sql = sql + vbCrLf + " ,  [ReportHQ] Decimal(18, 2) NULL"

        sql = " UPDATE TempCambi" & ApriDbSede.NomePc & " "
        ' No guard here: projects without ledger entries in cn's Partitadoppia get NULL, which
        ' these nullable columns accept.
        sql = sql + vbCrLf + " SET IsoValReportHq = "
        sql = sql + vbCrLf + " (SELECT Min(IsoValuta) From Partitadoppia P "
        sql = sql + vbCrLf + " where  IdProgetto = TempCambi" & ApriDbSede.NomePc & ".IdProgetto "
        sql = sql + vbCrLf + " )"
        cn.Execute(sql)

        sql = " UPDATE TempCambi" & ApriDbSede.NomePc & " "
        sql = sql + vbCrLf + " SET ReportHQ = "
        ' Net balance of debit minus credit; entries of 500 debit and 200 credit give 300.
        sql = sql + vbCrLf + " (SELECT Sum(DareRendiconto-AvereRendiconto) From Partitadoppia P "
        sql = sql + vbCrLf + " where  IdProgetto = TempCambi" & ApriDbSede.NomePc & ".IdProgetto "
        sql = sql + vbCrLf + " )"
        cn.Execute(sql)

        sql = " UPDATE TempCambi" & ApriDbSede.NomePc & " "
        sql = sql + vbCrLf + " SET IsoValReportLoco = "
        ' Same currency lookup as above but read from the synchro database, so Loco and HQ values
        ' can be compared row by row.
        sql = sql + vbCrLf + " (SELECT Min(IsoValuta) From [" & NomeDbSynchro & "].[dbo].[Partitadoppia] P "
        sql = sql + vbCrLf + " where  IdProgetto = TempCambi" & ApriDbSede.NomePc & ".IdProgetto "
        sql = sql + vbCrLf + " )"
        cn.Execute(sql)

        sql = " UPDATE TempCambi" & ApriDbSede.NomePc & " "
        sql = sql + vbCrLf + " SET ReportLoco = "
        ' Synchro counterpart of ReportHQ, computed the same way.
        sql = sql + vbCrLf + " (SELECT Sum(DareRendiconto-AvereRendiconto) From [" & NomeDbSynchro & "].[dbo].[Partitadoppia] P "
        sql = sql + vbCrLf + " where  IdProgetto = TempCambi" & ApriDbSede.NomePc & ".IdProgetto "
        sql = sql + vbCrLf + " )"
        cn.Execute(sql)

        sql = " UPDATE TempCambi" & ApriDbSede.NomePc & " "
        ' Flags a UseDDoc project when none of its ledger entries has a rate in the same currency
        ' starting on or before its DataFattura; a project with no entries at all also gets
        ' flagged, because the subquery then finds nothing.
        sql = sql + vbCrLf + " SET ErrField = 1"
        sql = sql + vbCrLf + "  WHERE "
        sql = sql + vbCrLf + "  UseDDoc=1"
        sql = sql + vbCrLf + "  AND NOT Exists"
        sql = sql + vbCrLf + "  (SELECT inizio FROM [" & NomeDbSynchro & "].[dbo].[Cambi] C1"
        sql = sql + vbCrLf + "  INNER Join [" & NomeDbSynchro & "].[dbo].[Progetti] PR ON PR.id = TempCambi" & ApriDbSede.NomePc & ".IdProgetto"
        sql = sql + vbCrLf + "  INNER JOIN [" & NomeDbSynchro & "].[dbo].[partitadoppia] P ON P.idprogettorendiconto=PR.ID"
        sql = sql + vbCrLf + "  WHERE "
        sql = sql + vbCrLf + "  C1.IdProgetto = TempCambi" & ApriDbSede.NomePc & ".IdProgetto "
        sql = sql + vbCrLf + "  AND Inizio <= P.DataFattura"
        sql = sql + vbCrLf + "  AND C1.IdValuta = P.IdValuta)"
        cn.Execute(sql)

        sql = sql + vbCrLf + " ,  [ErrHq] BIT NOT NULL Default '0'"
        sql = " UPDATE TempCambi" & ApriDbSede.NomePc & " "
        ' Same coverage test as above against cn's own Cambi, Progetti and Partitadoppia, recorded
        ' in ErrHq.
        sql = sql + vbCrLf + " SET ErrHq = 1"
        sql = sql + vbCrLf + "  WHERE "
        sql = sql + vbCrLf + "  UseDDoc=1"
        sql = sql + vbCrLf + "  AND NOT Exists"
        sql = sql + vbCrLf + "  (SELECT inizio FROM Cambi C1"
        sql = sql + vbCrLf + "  INNER Join Progetti PR ON PR.id = TempCambi" & ApriDbSede.NomePc & ".IdProgetto"
        sql = sql + vbCrLf + "  INNER JOIN partitadoppia P ON P.idprogettorendiconto=PR.ID"
        sql = sql + vbCrLf + "  WHERE "
        sql = sql + vbCrLf + "  C1.IdProgetto = TempCambi" & ApriDbSede.NomePc & ".IdProgetto "
        sql = sql + vbCrLf + "  AND Inizio <= P.DataFattura"
        sql = sql + vbCrLf + "  AND C1.IdValuta = P.IdValuta)"
        cn.Execute(sql)

        sql = " UPDATE TempCambi" & ApriDbSede.NomePc & " "
        ' For UseDReport projects coverage is judged against DataReport instead of DataFattura;
        ' because flags are only set, a row failing either test stays flagged.
        sql = sql + vbCrLf + " SET ErrField = 1"
        sql = sql + vbCrLf + "  WHERE "
        sql = sql + vbCrLf + "  UseDReport=1"
        sql = sql + vbCrLf + "  AND NOT Exists"
        sql = sql + vbCrLf + "  (SELECT inizio FROM [" & NomeDbSynchro & "].[dbo].[Cambi] C1"
        sql = sql + vbCrLf + "  INNER Join [" & NomeDbSynchro & "].[dbo].[Progetti] PR ON PR.id = TempCambi" & ApriDbSede.NomePc & ".IdProgetto"
        sql = sql + vbCrLf + "  INNER JOIN [" & NomeDbSynchro & "].[dbo].[partitadoppia] P ON P.idprogettorendiconto=PR.ID"
        sql = sql + vbCrLf + "  WHERE "
        sql = sql + vbCrLf + "  C1.IdProgetto = TempCambi" & ApriDbSede.NomePc & ".IdProgetto "
        sql = sql + vbCrLf + "  AND Inizio <= P.DataReport"
        sql = sql + vbCrLf + "  AND C1.IdValuta = P.IdValuta)"
        cn.Execute(sql)

        sql = sql + vbCrLf + " ,  [ErrHq] BIT NOT NULL Default '0'"
        sql = " UPDATE TempCambi" & ApriDbSede.NomePc & " "
        ' Main-database version of the DataReport coverage test.
        sql = sql + vbCrLf + " SET ErrHq = 1"
        sql = sql + vbCrLf + "  WHERE "
        sql = sql + vbCrLf + "  UseDReport=1"
        sql = sql + vbCrLf + "  AND NOT Exists"
        sql = sql + vbCrLf + "  (SELECT inizio FROM Cambi C1"
        sql = sql + vbCrLf + "  INNER Join Progetti PR ON PR.id = TempCambi" & ApriDbSede.NomePc & ".IdProgetto"
        sql = sql + vbCrLf + "  INNER JOIN partitadoppia P ON P.idprogettorendiconto=PR.ID"
        sql = sql + vbCrLf + "  WHERE "
        sql = sql + vbCrLf + "  C1.IdProgetto = TempCambi" & ApriDbSede.NomePc & ".IdProgetto "
        sql = sql + vbCrLf + "  AND Inizio <= P.DataReport"
        sql = sql + vbCrLf + "  AND C1.IdValuta = P.IdValuta)"
        cn.Execute(sql)

        sql = sql + vbCrLf + " ,  [ErrField] BIT NOT NULL Default '0'"
        sql = " UPDATE TempCambi" & ApriDbSede.NomePc & " "
        ' Flags overlapping periods: a rate whose Inizio falls between another rate's Inizio and
        ' Fine for the same project and currency, e.g. one rate covering days 1–31 and another
        ' starting on day 15.
        sql = sql + vbCrLf + " SET ErrField = 1"
        sql = sql + vbCrLf + " WHERE Exists(SELECT IdProgetto from [" & NomeDbSynchro & "].[dbo].[Cambi] CFI"
        sql = sql + vbCrLf + " WHERE "
        sql = sql + vbCrLf + " IdProgetto = TempCambi" & ApriDbSede.NomePc & ".IdProgetto"
        sql = sql + vbCrLf + " AND IdValuta = TempCambi" & ApriDbSede.NomePc & ".IdValuta"
        sql = sql + vbCrLf + " AND EXISTS"
        sql = sql + vbCrLf + " (SELECT Inizio FROM  [" & NomeDbSynchro & "].[dbo].[Cambi] CFC"
        sql = sql + vbCrLf + " WHERE "
        sql = sql + vbCrLf + " IdProgetto = CFI.IdProgetto"
        sql = sql + vbCrLf + " AND Inizio<=  CFI.Inizio"
        sql = sql + vbCrLf + " AND FINE >=  CFI.Inizio"
        sql = sql + vbCrLf + " AND NOT Id = CFI.Id"
        sql = sql + vbCrLf + " AND IdValuta = CFI.IdValuta)"
        sql = sql + vbCrLf + " )"
        cn.Execute(sql)

        sql = " UPDATE TempCambi" & ApriDbSede.NomePc & " "
        ' Same overlap test on cn's Cambi, setting ErrHq.
        sql = sql + vbCrLf + " SET ErrHQ = 1"
        sql = sql + vbCrLf + " WHERE Exists(SELECT IdProgetto from  Cambi CFI"
        sql = sql + vbCrLf + " WHERE "
        sql = sql + vbCrLf + " IdProgetto = TempCambi" & ApriDbSede.NomePc & ".IdProgetto"
        sql = sql + vbCrLf + " AND IdValuta = TempCambi" & ApriDbSede.NomePc & ".IdValuta"
        sql = sql + vbCrLf + " AND EXISTS"
        sql = sql + vbCrLf + " (SELECT Inizio FROM Cambi CFC"
        sql = sql + vbCrLf + " WHERE "
        sql = sql + vbCrLf + " IdProgetto = CFI.IdProgetto"
        sql = sql + vbCrLf + " AND Inizio<=  CFI.Inizio"
        sql = sql + vbCrLf + " AND FINE >=  CFI.Inizio"
        sql = sql + vbCrLf + " AND NOT Id = CFI.Id"
        sql = sql + vbCrLf + " AND IdValuta = CFI.IdValuta)"
        sql = sql + vbCrLf + " )"
        cn.Execute(sql)

        sql = " UPDATE TempCambi" & ApriDbSede.NomePc & " "
        ' A project with no rate at all in the synchro Cambi is flagged regardless of its UseD
        ' settings.
        sql = sql + vbCrLf + " SET ErrField = 1"
        sql = sql + vbCrLf + " WHERE NOT EXISTS"
        sql = sql + vbCrLf + " (SELECT IdProgetto FROM  [" & NomeDbSynchro & "].[dbo].[Cambi] CFC"
        sql = sql + vbCrLf + " WHERE "
        sql = sql + vbCrLf + " IdProgetto = TempCambi" & ApriDbSede.NomePc & ".IdProgetto"
        sql = sql + vbCrLf + " )"
        cn.Execute(sql)

        sql = " UPDATE TempCambi" & ApriDbSede.NomePc & " "
        ' Main-side counterpart: no rate rows in cn's Cambi marks ErrHq.
        sql = sql + vbCrLf + " SET ErrHQ = 1"
        sql = sql + vbCrLf + " WHERE NOT Exists (SELECT IdProgetto from  Cambi CFI"
        sql = sql + vbCrLf + " WHERE "
        sql = sql + vbCrLf + " IdProgetto = TempCambi" & ApriDbSede.NomePc & ".IdProgetto"
        sql = sql + vbCrLf + " )"
        cn.Execute(sql)

        ' Keeps the normal path from running into the error handler.
        Exit Sub
errore:
        ' Shows the error, saves the current text of sql through SalvaInTxtComando, then resumes
        ' at the statement after the failing one, so later steps still run on whatever the table
        ' holds.
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

#End Region
End Class
