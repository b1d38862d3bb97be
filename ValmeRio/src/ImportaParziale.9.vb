' Builds a per-workstation check table that compares CambiFissi rows and ledger totals in two
' databases: the local one on cn and the synchro one named CogeDatiSynchro plus NomePc. The single
' procedure drops and recreates TempCambiFissi plus NomePc, prunes CambiFissi in both databases
' and seeds one row per project and currency pair from the synchro copy. It then copies project
' settings and ledger totals into those rows. Finally it raises ErrHQ for problems found in the
' synchro data and ErrField for the same problems in the local data. It depends on shared form
' state: cn, cn_Synchro, NomePc, sql and NomeDbSynchro.
Imports System.Data.SqlClient
Imports ADODB
Partial Class ImportaParziale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The steps must run in this order. The table must exist before the insert, and the deletions
    ''' must come first so removed rows are never copied. UseDDoc and UseDReport must be filled
    ''' before the coverage checks that filter on them.
    ''' </summary>
    Private Sub ProcControllaCambiFissiLoco()
        ' Errors are ignored only for the drop, so a table that does not exist yet does not stop
        ' the run.
        On Error Resume Next

        ' The table name carries NomePc, so runs with different NomePc values work on separate
        ' tables; every statement below repeats the same suffix.
        sql = "drop table TempCambiFissi" & NomePc

        cn.Execute(sql)

        On Error GoTo ErrTrap

        ' The bit flags are NOT NULL with default 0, so each new row starts unselected and
        ' error-free until an update below sets it.
        sql = "create table [TempCambiFissi" & NomePc & "] ("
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

        ' Later statements run on cn but read this database by its three-part name, so it must be
        ' reachable from the server behind cn.
        NomeDbSynchro = "CogeDatiSynchro" & NomePc

        On Error GoTo ErrTrap

        ' Removes local rows with a zero report currency or project id before any checks read the
        ' table.
        cn.Execute("Delete from cambifissi where IdValutaReport =0")
        cn.Execute("Delete from Cambifissi where IdProgetto =0")
        ' Rows with tasso 1 whose IdValuta differs from IdValutaReport are deleted, except
        ' IdValuta 1002, which is deleted only when Inizio falls outside 2024. For example, a
        ' tasso 1 row with IdValuta 1002 starting in 2023 is deleted, and one starting in 2024 is
        ' kept.
        cn.Execute("DELETE FROM CambiFissi where idValuta <> IdValutaReport and tasso = 1 and not idValuta = 1002")
        cn.Execute("DELETE FROM CambiFissi where idValuta <> 1001 and tasso = 1 and idValuta = 1002 and NOT Year(Inizio) = 2024")
        ' The synchro copy gets the same pruning, minus the IdValutaReport 0 deletion, before it
        ' is read below.
        cn_Synchro.Execute("Delete from Cambifissi where IdProgetto =0")
        cn_Synchro.Execute("DELETE FROM CambiFissi where idValuta <> IdValutaReport and tasso = 1 and not idValuta = 1002")
        cn_Synchro.Execute("DELETE FROM CambiFissi where idValuta <> 1001 and tasso = 1 and idValuta = 1002 and NOT Year(Inizio) = 2024")

        ' GROUP BY yields one row per distinct IdProgetto, IdValuta, IdValutaReport and their
        ' Valute descriptions. The inner joins drop CambiFissi rows whose currency id has no
        ' Valute entry.
        sql = "INSERT INTO TempCambiFissi" & NomePc & " ("
        sql = sql & vbCrLf & "  IdProgetto"
        sql = sql & vbCrLf & " ,  IdValuta"
        sql = sql & vbCrLf & " ,  IdValutaReport"
        sql = sql & vbCrLf & " ,  IsoVal"
        sql = sql & vbCrLf & " ,  IsoValReport"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " Select"
        sql = sql & vbCrLf & "   IdProgetto"
        sql = sql & vbCrLf & " ,  IdValuta"
        sql = sql & vbCrLf & " ,  IdValutaReport"
        sql = sql & vbCrLf & " ,  V1.Descrizione as IsoVal"
        sql = sql & vbCrLf & " ,  V2.Descrizione AS IsoValReport"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " [" & NomeDbSynchro & "].[dbo].[CambiFissi] AS CF"
        sql = sql & vbCrLf & " INNER JOIN [" & NomeDbSynchro & "].[dbo].[Valute] V1 ON V1.ID = CF.IdValuta"
        sql = sql & vbCrLf & " INNER JOIN [" & NomeDbSynchro & "].[dbo].[Valute] V2 ON V2.ID = CF.IdValutaReport"
        sql = sql & vbCrLf & " GROUP BY"
        sql = sql & vbCrLf & " IdProgetto"
        sql = sql & vbCrLf & " ,  IdValuta"
        sql = sql & vbCrLf & " ,  IdValutaReport"
        sql = sql & vbCrLf & " ,  V1.Descrizione "
        sql = sql & vbCrLf & " ,  V2.Descrizione "

        cn.Execute(sql)
        ' prevedo il controllo
        sql = " UPDATE TempCambiFissi" & NomePc & " "
        ' The NOT ... IS NULL guard keeps the default when the project is missing from Progetti or
        ' its value is NULL, instead of writing NULL into a NOT NULL bit column. The next three
        ' updates use the same pattern.
        sql = sql & vbCrLf & " SET Sel = "
        sql = sql & vbCrLf & " (SELECT FieldPrev FROM  [" & NomeDbSynchro & "].[dbo].[Progetti]"
        sql = sql & vbCrLf & " WHERE Id=TempCambiFissi" & NomePc & ".idprogetto"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " WHERE NOT "
        sql = sql & vbCrLf & " (SELECT FieldPrev FROM  [" & NomeDbSynchro & "].[dbo].[Progetti]"
        sql = sql & vbCrLf & " WHERE Id=TempCambiFissi" & NomePc & ".idprogetto"
        sql = sql & vbCrLf & " ) IS NULL"

        cn.Execute(sql)

        sql = " UPDATE TempCambiFissi" & NomePc & " "
        sql = sql & vbCrLf & " SET IdWhat = "
        sql = sql & vbCrLf & " (SELECT IdWhat FROM  [" & NomeDbSynchro & "].[dbo].[Progetti]"
        sql = sql & vbCrLf & " WHERE Id=TempCambiFissi" & NomePc & ".idprogetto"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " WHERE NOT "
        sql = sql & vbCrLf & " (SELECT IdWhat FROM  [" & NomeDbSynchro & "].[dbo].[Progetti]"
        sql = sql & vbCrLf & " WHERE Id=TempCambiFissi" & NomePc & ".idprogetto"
        sql = sql & vbCrLf & " ) IS NULL"

        cn.Execute(sql)


        sql = " UPDATE TempCambiFissi" & NomePc & " "
        sql = sql & vbCrLf & " SET UseDDoc = "
        sql = sql & vbCrLf & " (SELECT UseDDoc FROM  [" & NomeDbSynchro & "].[dbo].[Progetti]"
        sql = sql & vbCrLf & " WHERE Id=TempCambiFissi" & NomePc & ".idprogetto"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " WHERE NOT "
        sql = sql & vbCrLf & " (SELECT UseDDoc FROM  [" & NomeDbSynchro & "].[dbo].[Progetti]"
        sql = sql & vbCrLf & " WHERE Id=TempCambiFissi" & NomePc & ".idprogetto"
        sql = sql & vbCrLf & " ) IS NULL"

        cn.Execute(sql)


        sql = " UPDATE TempCambiFissi" & NomePc & " "
        sql = sql & vbCrLf & " SET UseDReport = "
        sql = sql & vbCrLf & " (SELECT UseDReport FROM  [" & NomeDbSynchro & "].[dbo].[Progetti]"
        sql = sql & vbCrLf & " WHERE Id=TempCambiFissi" & NomePc & ".idprogetto"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " WHERE NOT "
        sql = sql & vbCrLf & " (SELECT UseDReport FROM  [" & NomeDbSynchro & "].[dbo].[Progetti]"
        sql = sql & vbCrLf & " WHERE Id=TempCambiFissi" & NomePc & ".idprogetto"
        sql = sql & vbCrLf & " ) IS NULL"

        cn.Execute(sql)


        ' This update has no guard, so projects with no local Partitadoppia rows get NULL in these
        ' nullable columns; Min picks a single IsoValuta when several exist.
        sql = " UPDATE TempCambiFissi" & NomePc & " "
        sql = sql & vbCrLf & " SET IsoValReportLoco = "
        sql = sql & vbCrLf & " (SELECT Min(IsoValuta) From Partitadoppia P "
        sql = sql & vbCrLf & " where  IdProgetto = TempCambiFissi" & NomePc & ".IdProgetto "
        sql = sql & vbCrLf & " )"

        cn.Execute(sql)


        sql = " UPDATE TempCambiFissi" & NomePc & " "
        sql = sql & vbCrLf & " SET ReportLoco = "
        ' The net of DareRendiconto minus AvereRendiconto over all local rows of the project. For
        ' example, rows 500/200 and 100/0 give 400.
        sql = sql & vbCrLf & " (SELECT Sum(DareRendiconto-AvereRendiconto) From Partitadoppia P "
        sql = sql & vbCrLf & " where  IdProgetto = TempCambiFissi" & NomePc & ".IdProgetto "
        sql = sql & vbCrLf & " )"

        cn.Execute(sql)


        ' The same two values are computed from the synchro Partitadoppia, so local and synchro
        ' totals sit side by side.
        sql = " UPDATE TempCambiFissi" & NomePc & " "
        sql = sql & vbCrLf & " SET IsoValReportHq = "
        sql = sql & vbCrLf & " (SELECT Min(IsoValuta) From [" & NomeDbSynchro & "].[dbo].[Partitadoppia] P "
        sql = sql & vbCrLf & " where  IdProgetto = TempCambiFissi" & NomePc & ".IdProgetto "
        sql = sql & vbCrLf & " )"

        cn.Execute(sql)


        sql = " UPDATE TempCambiFissi" & NomePc & " "
        sql = sql & vbCrLf & " SET ReportHq = "
        sql = sql & vbCrLf & " (SELECT Sum(DareRendiconto-AvereRendiconto) From [" & NomeDbSynchro & "].[dbo].[Partitadoppia] P "
        sql = sql & vbCrLf & " where  IdProgetto = TempCambiFissi" & NomePc & ".IdProgetto "
        sql = sql & vbCrLf & " )"

        cn.Execute(sql)


        ' Coverage check for UseDDoc projects against the synchro tables. The flag is set when no
        ' CambiFissi row of the project has an Inizio..Fine period containing the DataFattura of a
        ' Partitadoppia row with the same IdValuta, linked through idprogettorendiconto. One
        ' covered entry is enough to leave the flag clear, and a project with no linked entries is
        ' flagged.
        sql = " UPDATE TempCambiFissi" & NomePc & " "
        sql = sql & vbCrLf & " SET ErrHQ = 1"
        sql = sql & vbCrLf & "  WHERE "
        sql = sql & vbCrLf & "  UseDDoc=1"
        sql = sql & vbCrLf & "  AND NOT Exists"
        sql = sql & vbCrLf & "  (SELECT inizio FROM [" & NomeDbSynchro & "].[dbo].[CambiFissi] C1"
        sql = sql & vbCrLf & "  INNER Join [" & NomeDbSynchro & "].[dbo].[Progetti] PR ON PR.id = TempCambiFissi" & NomePc & ".IdProgetto"
        sql = sql & vbCrLf & "  INNER JOIN [" & NomeDbSynchro & "].[dbo].[partitadoppia] P ON P.idprogettorendiconto=PR.ID"
        sql = sql & vbCrLf & "  WHERE "
        sql = sql & vbCrLf & "  C1.IdProgetto = TempCambiFissi" & NomePc & ".IdProgetto "
        sql = sql & vbCrLf & "  AND Inizio <= P.DataFattura"
        sql = sql & vbCrLf & "  AND Fine >= P.DataFattura"
        sql = sql & vbCrLf & "  AND C1.IdValuta = P.IdValuta)"

        cn.Execute(sql)

        ' The same coverage check against the local tables sets ErrField.
        sql = " UPDATE TempCambiFissi" & NomePc & " "
        sql = sql & vbCrLf & " SET ErrField = 1"
        sql = sql & vbCrLf & "  WHERE "
        sql = sql & vbCrLf & "  UseDDoc=1"
        sql = sql & vbCrLf & "  AND NOT Exists"
        sql = sql & vbCrLf & "  (SELECT inizio FROM CambiFissi C1"
        sql = sql & vbCrLf & "  INNER Join Progetti PR ON PR.id = TempCambiFissi" & NomePc & ".IdProgetto"
        sql = sql & vbCrLf & "  INNER JOIN partitadoppia P ON P.idprogettorendiconto=PR.ID"
        sql = sql & vbCrLf & "  WHERE "
        sql = sql & vbCrLf & "  C1.IdProgetto = TempCambiFissi" & NomePc & ".IdProgetto "
        sql = sql & vbCrLf & "  AND Inizio <= P.DataFattura"
        sql = sql & vbCrLf & "  AND Fine >= P.DataFattura"
        sql = sql & vbCrLf & "  AND C1.IdValuta = P.IdValuta)"

        cn.Execute(sql)

        ' UseDReport projects repeat both coverage checks using DataReport in place of
        ' DataFattura.
        sql = " UPDATE TempCambiFissi" & NomePc & " "
        sql = sql & vbCrLf & " SET ErrHQ = 1"
        sql = sql & vbCrLf & "  WHERE "
        sql = sql & vbCrLf & "  UseDReport=1"
        sql = sql & vbCrLf & "  AND NOT Exists"
        sql = sql & vbCrLf & "  (SELECT inizio FROM [" & NomeDbSynchro & "].[dbo].[CambiFissi] C1"
        sql = sql & vbCrLf & "  INNER Join [" & NomeDbSynchro & "].[dbo].[Progetti] PR ON PR.id = TempCambiFissi" & NomePc & ".IdProgetto"
        sql = sql & vbCrLf & "  INNER JOIN [" & NomeDbSynchro & "].[dbo].[partitadoppia] P ON P.idprogettorendiconto=PR.ID"
        sql = sql & vbCrLf & "  WHERE "
        sql = sql & vbCrLf & "  C1.IdProgetto = TempCambiFissi" & NomePc & ".IdProgetto "
        sql = sql & vbCrLf & "  AND Inizio <= P.DataReport"
        sql = sql & vbCrLf & "  AND Fine >= P.DataReport"
        sql = sql & vbCrLf & "  AND C1.IdValuta = P.IdValuta)"

        cn.Execute(sql)

        sql = " UPDATE TempCambiFissi" & NomePc & " "
        sql = sql & vbCrLf & " SET ErrField = 1"
        sql = sql & vbCrLf & "  WHERE "
        sql = sql & vbCrLf & "  UseDReport=1"
        sql = sql & vbCrLf & "  AND NOT Exists"
        sql = sql & vbCrLf & "  (SELECT inizio FROM CambiFissi C1"
        sql = sql & vbCrLf & "  INNER Join Progetti PR ON PR.id = TempCambiFissi" & NomePc & ".IdProgetto"
        sql = sql & vbCrLf & "  INNER JOIN partitadoppia P ON P.idprogettorendiconto=PR.ID"
        sql = sql & vbCrLf & "  WHERE "
        sql = sql & vbCrLf & "  C1.IdProgetto = TempCambiFissi" & NomePc & ".IdProgetto "
        sql = sql & vbCrLf & "  AND Inizio <= P.DataReport"
        sql = sql & vbCrLf & "  AND Fine >= P.DataReport"
        sql = sql & vbCrLf & "  AND C1.IdValuta = P.IdValuta)"

        cn.Execute(sql)

        ' Overlap check. The flag is set when a CambiFissi row of the same project and currency
        ' starts inside the period of another row with a different Id. For example, rows 1 Jan-30
        ' Jun and 1 Jun-31 Dec are flagged because 1 Jun lies in the first period, while rows
        ' ending 31 May and starting 1 Jun are not.
        sql = " UPDATE TempCambiFissi" & NomePc & " "
        sql = sql & vbCrLf & " SET ErrHQ = 1"
        sql = sql & vbCrLf & " WHERE Exists(SELECT IdProgetto from [" & NomeDbSynchro & "].[dbo].[CambiFissi] CFI"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " IdProgetto = TempCambiFissi" & NomePc & ".IdProgetto"
        sql = sql & vbCrLf & " AND IdValuta = TempCambiFissi" & NomePc & ".IdValuta"
        sql = sql & vbCrLf & " AND EXISTS"
        sql = sql & vbCrLf & " (SELECT Inizio FROM  [" & NomeDbSynchro & "].[dbo].[CambiFissi] CFC"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " IdProgetto = CFI.IdProgetto"
        sql = sql & vbCrLf & " AND Inizio<=  CFI.Inizio"
        sql = sql & vbCrLf & " AND FINE >=  CFI.Inizio"
        sql = sql & vbCrLf & " AND NOT Id = CFI.Id"
        sql = sql & vbCrLf & " AND IdValuta = CFI.IdValuta)"
        sql = sql & vbCrLf & " )"

        cn.Execute(sql)

        ' The same overlap check on the local CambiFissi sets ErrField.
        sql = " UPDATE TempCambiFissi" & NomePc & " "
        sql = sql & vbCrLf & " SET ErrField = 1"
        sql = sql & vbCrLf & " WHERE Exists(SELECT IdProgetto from  CambiFissi CFI"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " IdProgetto = TempCambiFissi" & NomePc & ".IdProgetto"
        sql = sql & vbCrLf & " AND IdValuta = TempCambiFissi" & NomePc & ".IdValuta"
        sql = sql & vbCrLf & " AND EXISTS"
        sql = sql & vbCrLf & " (SELECT Inizio FROM CambiFissi CFC"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " IdProgetto = CFI.IdProgetto"
        sql = sql & vbCrLf & " AND Inizio<=  CFI.Inizio"
        sql = sql & vbCrLf & " AND FINE >=  CFI.Inizio"
        sql = sql & vbCrLf & " AND NOT Id = CFI.Id"
        sql = sql & vbCrLf & " AND IdValuta = CFI.IdValuta)"
        sql = sql & vbCrLf & " )"

        cn.Execute(sql)

        ' Flags projects that have no CambiFissi row at all in the synchro database, whatever the
        ' currency.
        sql = " UPDATE TempCambiFissi" & NomePc & " "
        sql = sql & vbCrLf & " SET ErrHQ = 1"
        sql = sql & vbCrLf & " WHERE NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT IdProgetto FROM  [" & NomeDbSynchro & "].[dbo].[CambiFissi] CFC"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " IdProgetto = TempCambiFissi" & NomePc & ".IdProgetto"
        sql = sql & vbCrLf & " )"

        cn.Execute(sql)

        ' A project seeded from the synchro copy but with no local CambiFissi row gets ErrField.
        sql = " UPDATE TempCambiFissi" & NomePc & " "
        sql = sql & vbCrLf & " SET ErrField = 1"
        sql = sql & vbCrLf & " WHERE NOT Exists (SELECT IdProgetto from  CambiFissi CFI"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " IdProgetto = TempCambiFissi" & NomePc & ".IdProgetto"
        sql = sql & vbCrLf & " )"

        cn.Execute(sql)


        ' Keeps normal completion from falling into the handler.
        Exit Sub

ErrTrap:
        ' SalvaInTxtComando receives whatever the sql variable holds at that moment. Resume Next
        ' then continues after the failing statement, so one failed command does not stop the
        ' remaining checks, although each later failure shows its own message.
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub



End Class
