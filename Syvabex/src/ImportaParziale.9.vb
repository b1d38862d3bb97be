' Builds a per-machine check table of fixed exchange-rate settings by project and flags projects
' whose rates are missing, overlapping or fail to cover their postings, checking both the database
' behind cn and the synchro database named CogeDatiSynchro plus the machine name. The steps run in
' a fixed order: recreate the table, purge invalid CambiFissi rows in both databases, load one row
' per project, currency and report currency from the synchro copy, copy project settings and
' posting totals onto those rows, then run the error checks. ErrField holds problems found in the
' synchro data and ErrHq problems found in the cn data. Both flags start at 0 and are only ever
' set to 1. A failing statement is shown, saved and skipped, so later steps still run on whatever
' earlier ones left.
Partial Friend Class ImportaParziale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The table is left in place when the method ends and is dropped only at the start of the next
    ''' call.
    ''' </summary>
    Private Sub ProcControllaCambiFissiLoco()
        ' Errors are ignored only for the DROP, which fails when the table does not exist yet, for
        ' example on a machine's first run.
        On Error Resume Next
        sql = "drop table TempCambiFissi" & NomePc
        cn.Execute(sql)

        On Error GoTo L0
        ' Putting NomePc in the table name gives each machine its own table. Flag columns default
        ' to 0, so a project that the later updates never touch keeps Sel, UseDDoc, UseDReport,
        ' ErrField and ErrHq at 0.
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
        ' This must be set before the INSERT below, which reads the synchro database through
        ' three-part names on the cn connection.
        NomeDbSynchro = "CogeDatiSynchro" & NomePc

        On Error GoTo L0
        ' These statements remove rows in the cn database that have no report currency or no
        ' project, and rows that convert between two different currencies at rate 1. Currency 1002
        ' is exempt from that general rule and is removed only when it is reported in 1001 at rate
        ' 1.
        cn.Execute("Delete from cambifissi where IdValutaReport =0")
        cn.Execute("Delete from Cambifissi where IdProgetto =0")
        cn.Execute("DELETE FROM CambiFissi where idValuta <> IdValutaReport and tasso = 1 and not idValuta = 1002")
        cn.Execute("DELETE FROM CambiFissi where idValuta <> 1001 and tasso = 1 " & _
                   "and idValuta = 1002 and IdValutaReport = 1001")

        ' The same purge runs on the synchro database, but without the IdValutaReport = 0 delete.
        ' The last statement also drops every rate whose project is not a Progetti row with IdWhat
        ' = 7, including rates whose project no longer exists.
        cn_Synchro.Execute("Delete from Cambifissi where IdProgetto =0")
        cn_Synchro.Execute("DELETE FROM CambiFissi where idValuta <> IdValutaReport and tasso = 1 and not idValuta = 1002")
        cn_Synchro.Execute("DELETE FROM CambiFissi where idValuta <> 1001 and tasso = 1 " & _
                        "and idValuta = 1002 and IdValutaReport = 1001")
        cn_Synchro.Execute("DELETE FROM CambiFissi WHERE NOT EXISTS (SELECT IdWhat FROM Progetti where Id = cambifissi.idprogetto and IdWhat = 7)")

        ' GROUP BY collapses repeated rate periods into one row per project, currency and report
        ' currency, with their Valute descriptions. The inner joins drop any rate whose currency
        ' or report currency has no Valute row. Example: three periods of project 5 in currency
        ' 1003 reported in 1001 give a single row.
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

        ' progetto esclusi dal fido
        sql = " UPDATE TempCambiFissi" & NomePc & " "
        ' FieldPrev is copied into Sel only where the project has a non-null value. The WHERE
        ' repeats the subquery so that missing projects and nulls keep the default 0 instead of
        ' writing NULL into the NOT NULL column. The subquery must return at most one row per Id,
        ' or the statement fails to the handler.
        sql = sql & vbCrLf & " SET Sel = "
        sql = sql & vbCrLf & " (SELECT FieldPrev FROM  [" & NomeDbSynchro & "].[dbo].[Progetti]"
        sql = sql & vbCrLf & " WHERE Id=TempCambiFissi" & NomePc & ".idprogetto"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " WHERE NOT "
        sql = sql & vbCrLf & " (SELECT FieldPrev FROM  [" & NomeDbSynchro & "].[dbo].[Progetti]"
        sql = sql & vbCrLf & " WHERE Id=TempCambiFissi" & NomePc & ".idprogetto"
        sql = sql & vbCrLf & " ) IS NULL"
        cn.Execute(sql)

        ' IdWhat, UseDDoc and UseDReport use the same guarded pattern. IdWhat is nullable but is
        ' still written only when a value exists.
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

        ' These two updates take figures from the cn Partitadoppia: the smallest IsoValuta and the
        ' net DareRendiconto minus AvereRendiconto for each project. They have no guard, so a
        ' project without postings gets NULL rather than 0. Example: postings of 100 debit and 30
        ' credit give ReportHQ 70.
        sql = " UPDATE TempCambiFissi" & NomePc & " "
        sql = sql & vbCrLf & " SET IsoValReportHq = "
        sql = sql & vbCrLf & " (SELECT Min(IsoValuta) From Partitadoppia P "
        sql = sql & vbCrLf & " where  IdProgetto = TempCambiFissi" & NomePc & ".IdProgetto "
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)

        sql = " UPDATE TempCambiFissi" & NomePc & " "
        sql = sql & vbCrLf & " SET ReportHQ = "
        sql = sql & vbCrLf & " (SELECT Sum(DareRendiconto-AvereRendiconto) From Partitadoppia P "
        sql = sql & vbCrLf & " where  IdProgetto = TempCambiFissi" & NomePc & ".IdProgetto "
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)

        ' The same figures are taken from the synchro Partitadoppia. The outer row is referenced
        ' by a three-part name through Nome_Db, which must name the database that holds the temp
        ' table.
        sql = " UPDATE TempCambiFissi" & NomePc & " "
        sql = sql & vbCrLf & " SET IsoValReportLoco = "
        sql = sql & vbCrLf & " (SELECT Min(IsoValuta) From [" & NomeDbSynchro & "].[dbo].[Partitadoppia] P "
        sql = sql & vbCrLf & " where  IdProgetto = [" & Nome_Db & "].[dbo].TempCambiFissi" & NomePc & ".IdProgetto "
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)

        sql = " UPDATE TempCambiFissi" & NomePc & " "
        sql = sql & vbCrLf & " SET ReportLoco = "
        sql = sql & vbCrLf & " (SELECT Sum(DareRendiconto-AvereRendiconto) From [" & NomeDbSynchro & "].[dbo].[Partitadoppia] P "
        sql = sql & vbCrLf & " where  IdProgetto = [" & Nome_Db & "].[dbo].TempCambiFissi" & NomePc & ".IdProgetto "
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)

        ' ===========> Se usaData documetno
        sql = " UPDATE TempCambiFissi" & NomePc & " "
        ' For projects dated by document, ErrField is set unless some synchro rate with the same
        ' project and posting currency starts on or before the DataFattura of at least one posting
        ' linked through idprogettorendiconto. One covered posting clears the whole project, and a
        ' project with no linked postings is always flagged. Example: a rate starting on day 10
        ' with postings on days 5 and 12 is not flagged.
        sql = sql & vbCrLf & " SET ErrField = 1"
        sql = sql & vbCrLf & "  WHERE "
        sql = sql & vbCrLf & "  UseDDoc=1"
        sql = sql & vbCrLf & "  AND NOT Exists"
        sql = sql & vbCrLf & "  (SELECT inizio FROM [" & NomeDbSynchro & "].[dbo].[CambiFissi] C1"
        sql = sql & vbCrLf & "  INNER Join [" & NomeDbSynchro & "].[dbo].[Progetti] PR ON PR.id = TempCambiFissi" & NomePc & ".IdProgetto"
        sql = sql & vbCrLf & "  INNER JOIN [" & NomeDbSynchro & "].[dbo].[partitadoppia] P ON P.idprogettorendiconto=PR.ID"
        sql = sql & vbCrLf & "  WHERE "
        sql = sql & vbCrLf & "  C1.IdProgetto = TempCambiFissi" & NomePc & ".IdProgetto "
        sql = sql & vbCrLf & "  AND Inizio <= P.DataFattura"
        sql = sql & vbCrLf & "  AND C1.IdValuta = P.IdValuta)"
        cn.Execute(sql)
        ' This is the same coverage test against CambiFissi, Progetti and Partitadoppia in the cn
        ' database, written to ErrHq.
        sql = " UPDATE TempCambiFissi" & NomePc & " "
        sql = sql & vbCrLf & " SET ErrHq = 1"
        sql = sql & vbCrLf & "  WHERE "
        sql = sql & vbCrLf & "  UseDDoc=1"
        sql = sql & vbCrLf & "  AND NOT Exists"
        sql = sql & vbCrLf & "  (SELECT inizio FROM CambiFissi C1"
        sql = sql & vbCrLf & "  INNER Join Progetti PR ON PR.id = TempCambiFissi" & NomePc & ".IdProgetto"
        sql = sql & vbCrLf & "  INNER JOIN partitadoppia P ON P.idprogettorendiconto=PR.ID"
        sql = sql & vbCrLf & "  WHERE "
        sql = sql & vbCrLf & "  C1.IdProgetto = TempCambiFissi" & NomePc & ".IdProgetto "
        sql = sql & vbCrLf & "  AND Inizio <= P.DataFattura"
        sql = sql & vbCrLf & "  AND C1.IdValuta = P.IdValuta)"
        cn.Execute(sql)


        ' ===========> Se usaData report
        sql = " UPDATE TempCambiFissi" & NomePc & " "
        ' Both checks are repeated for projects dated by report, comparing Inizio with DataReport.
        ' A project with both UseDDoc and UseDReport set goes through both tests, and either one
        ' can set the flag.
        sql = sql & vbCrLf & " SET ErrField = 1"
        sql = sql & vbCrLf & "  WHERE "
        sql = sql & vbCrLf & "  UseDReport=1"
        sql = sql & vbCrLf & "  AND NOT Exists"
        sql = sql & vbCrLf & "  (SELECT inizio FROM [" & NomeDbSynchro & "].[dbo].[CambiFissi] C1"
        sql = sql & vbCrLf & "  INNER Join [" & NomeDbSynchro & "].[dbo].[Progetti] PR ON PR.id = TempCambiFissi" & NomePc & ".IdProgetto"
        sql = sql & vbCrLf & "  INNER JOIN [" & NomeDbSynchro & "].[dbo].[partitadoppia] P ON P.idprogettorendiconto=PR.ID"
        sql = sql & vbCrLf & "  WHERE "
        sql = sql & vbCrLf & "  C1.IdProgetto = TempCambiFissi" & NomePc & ".IdProgetto "
        sql = sql & vbCrLf & "  AND Inizio <= P.DataReport"
        sql = sql & vbCrLf & "  AND C1.IdValuta = P.IdValuta)"
        cn.Execute(sql)
        ' This is the report-date counterpart for ErrHq, using the cn tables.
        sql = " UPDATE TempCambiFissi" & NomePc & " "
        sql = sql & vbCrLf & " SET ErrHq = 1"
        sql = sql & vbCrLf & "  WHERE "
        sql = sql & vbCrLf & "  UseDReport=1"
        sql = sql & vbCrLf & "  AND NOT Exists"
        sql = sql & vbCrLf & "  (SELECT inizio FROM CambiFissi C1"
        sql = sql & vbCrLf & "  INNER Join Progetti PR ON PR.id = TempCambiFissi" & NomePc & ".IdProgetto"
        sql = sql & vbCrLf & "  INNER JOIN partitadoppia P ON P.idprogettorendiconto=PR.ID"
        sql = sql & vbCrLf & "  WHERE "
        sql = sql & vbCrLf & "  C1.IdProgetto = TempCambiFissi" & NomePc & ".IdProgetto "
        sql = sql & vbCrLf & "  AND Inizio <= P.DataReport"
        sql = sql & vbCrLf & "  AND C1.IdValuta = P.IdValuta)"
        cn.Execute(sql)


        'SE CAMBIFISSI SE MA NON IN PARTITADOPPIA 
        sql = " UPDATE TempCambiFissi" & NomePc & " "
        ' Overlap check: a row is flagged when one of its project's synchro rates in the same
        ' currency starts inside another rate's Inizio to Fine range, with both ends included.
        ' Example: if rate A spans days 1 to 90 and rate B starts on day 90, the row is flagged;
        ' if B starts on day 91 it passes. NOT Id = CFI.Id stops a rate from matching itself.
        sql = sql & vbCrLf & " SET ErrField = 1"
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

        ' This is the same overlap check on the cn CambiFissi, written to ErrHQ.
        sql = " UPDATE TempCambiFissi" & NomePc & " "
        sql = sql & vbCrLf & " SET ErrHQ = 1"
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


        'SE NON HA CAMBIFISSI MA è IN PARTITADOPPIA 
        sql = " UPDATE TempCambiFissi" & NomePc & " "
        ' ErrField marks projects with no synchro rate of any currency. The rows were loaded from
        ' that same table, so a match needs the project's rates to be gone by the time this
        ' statement runs.
        sql = sql & vbCrLf & " SET ErrField = 1"
        sql = sql & vbCrLf & " WHERE NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT IdProgetto FROM  [" & NomeDbSynchro & "].[dbo].[CambiFissi] CFC"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " IdProgetto = TempCambiFissi" & NomePc & ".IdProgetto"
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)

        ' ErrHQ marks projects that have no rate of any currency in the cn CambiFissi. A rate in a
        ' different currency still counts as present here.
        sql = " UPDATE TempCambiFissi" & NomePc & " "
        sql = sql & vbCrLf & " SET ErrHQ = 1"
        sql = sql & vbCrLf & " WHERE NOT Exists (SELECT IdProgetto from  CambiFissi CFI"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " IdProgetto = TempCambiFissi" & NomePc & ".IdProgetto"
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)
        ' Exit Sub keeps normal completion from falling into the handler below.
        Exit Sub
L0:
        ' The handler shows the error and passes SalvaInTxtComando whatever text sql last held.
        ' Resume Next then continues with the statement after the one that failed. As a result,
        ' the caller never sees a failure, and later steps run on partly built data.
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

End Class
