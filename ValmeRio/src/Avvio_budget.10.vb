' Rebuilds the chart of accounts for the selected project and exports a per-project budget summary
' to Excel. Aggiorna_piano_dei_conti copies the project's Conti rows into a scratch table whose
' name ends in NomePc, deletes repeated IdConto rows there and then in Conti through a view it
' drops and recreates, and finally opens the dettaglio_conti form and hides this one. Command7 is
' the only caller shown, and it runs the rebuild only after a permission check and two project
' checks. The other buttons open forms, run an Access report, or build an SQL query whose header
' row and data rows are written to a worksheet and saved. All methods share the form-level sql
' string, the ADODB connection cn and the recordsets rrcd1 and rrcd2, so each step builds sql
' completely before running it.
Imports ADODB
Imports Microsoft.Office.Interop
Imports VB = Microsoft.VisualBasic

Partial Friend Class Avvio_budget
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works through one fixed sequence of SQL statements. Every statement from the CREATE TABLE
    ''' onward shows its error in a message box and then continues with the next statement, so a
    ''' failed step never stops the steps after it.
    ''' </summary>
    Private Sub Aggiorna_piano_dei_conti()

        ' Returns before any table is touched when IsNt is true for Id_Progetto.
        If IsNt(Id_Progetto) Then Exit Sub
        ' This delete has no project filter, so it removes rows whose ContoReport ends in ".0" for
        ' every project.
        EseguiSqlComm("delete from conti     where contoreport like '%.0'")
        ' The scratch table is dropped and recreated on every run. Its name carries NomePc, which
        ' keeps one machine's copy apart from another's. This drop runs before the error handler,
        ' so a missing table is left to EseguiSqlComm.
        sql = "DROP TABLE [tempConti" & NomePc & "] "
        EseguiSqlComm(sql)
        sql = "CREATE TABLE [tempConti" & NomePc & "] ("
        sql = sql & vbCrLf & " [IdConto] int NULL,"
        sql = sql & vbCrLf & " [NumeroConto] nvarchar (80) NULL,"
        sql = sql & vbCrLf & " [NomeConto] nvarchar (100) NULL,"
        sql = sql & vbCrLf & " [IDTipoConto] int NULL,"
        sql = sql & vbCrLf & " [IDTitolo] int NULL,"
        sql = sql & vbCrLf & " [ContoReport] nvarchar (40) NULL,"
        sql = sql & vbCrLf & " [IdProgetto] int NULL,"
        sql = sql & vbCrLf & " [IdGruppoCoge] int NULL,"
        sql = sql & vbCrLf & " [IdChiave] nvarchar (50) NULL,"
        sql = sql & vbCrLf & " [Category] nvarchar (30) NULL,"
        sql = sql & vbCrLf & " [Number] nvarchar (20) NULL,"
        sql = sql & vbCrLf & " [Descrizione] nvarchar (100) NULL,"
        sql = sql & vbCrLf & " [IdSede] int NULL,"
        ' The identity column numbers the copied rows in insert order. The duplicate deletes below
        ' rely on it, because they always remove the row with the highest number.
        sql = sql & vbCrLf & " [IdAutoNumber] int NOT NULL identity(1,1),"
        sql = sql & vbCrLf & " [IdMastro] int NULL,"
        sql = sql & vbCrLf & " [idGruppi] nvarchar (80) NULL,"
        sql = sql & vbCrLf & " [idgruppocogeold] int NULL"
        sql = sql & vbCrLf & " ,[FirstBudget] numeric(19, 2) NULL"
        sql = sql & vbCrLf & " ,[Revisions] numeric(19, 2) NULL"
        sql = sql & vbCrLf & " ,[UnMisura] nvarchar(20) NULL"
        sql = sql & vbCrLf & " ,[Quant] Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,[Price] Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,[IdAreaBil] [int] NULL "
        sql = sql & vbCrLf & " ,[IdQuadro] [int] NULL "
        sql = sql & vbCrLf & " ,[IdAreaEts] [numeric](3, 1) NULL "
        sql = sql & vbCrLf & " ,[IdGruppiEts] [nvarchar](25) NULL "
        sql = sql & vbCrLf & " ,[IDBilETS] [int] NULL "
        sql = sql & vbCrLf & " ,[IdSedeLocale] int NULL"
        sql = sql & vbCrLf & " )"
        ' The handler covers the statements from here on, except the first DROP VIEW further
        ' down.
        On Error GoTo errore
        EseguiSqlComm(sql)
        ' Clears the table even though it was just created, so no old rows survive if the CREATE
        ' did not take effect.
        EseguiSqlComm("Delete  From tempConti" & NomePc)
        ' Makes both idchiave and numeroconto equal to ContoReport for the current project only.
        ' These values are then carried into the copy.
        sql = "UPDATE conti SET idchiave = Contoreport where idprogetto = " & CStr(Id_Progetto)
        cn.Execute(sql)
        sql = "UPDATE conti SET numeroconto = Contoreport where idprogetto = " & CStr(Id_Progetto)
        cn.Execute(sql)
        ' Unlike the two updates above, this one applies to Conti rows of all projects.
        sql = "Update Conti  SET Number = 0 where Number is null"
        cn.Execute(sql)
        TblInput = "Select * from Progetti where Id = "
        TblInput = TblInput & CStr(Id_Progetto)
        rrcd2.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' If the project row does not exist, the routine stops before any data is copied.
        If rrcd2.EOF Then
            rrcd2.Close()
            Exit Sub
        End If
        rrcd2.MoveFirst()
        Dim sede As Double
        ' The site value is concatenated into the INSERT as a literal. Every copied row therefore
        ' gets the project's site rather than the site stored on the account.
        sede = CDbl(rrcd2.Fields("idsede").Value)
        Dim Finanziatore As Integer
        Finanziatore = CInt(rrcd2.Fields("IdFinanziatore").Value)
        rrcd2.Close()

        ' INSERT ... SELECT copies the accounts of the current project only. Each copied row gets
        ' a new IdAutoNumber, while the IdConto values are copied unchanged.
        sql = " INSERT INTO   TempConti" & NomePc

        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "  idsede"
        sql = sql & vbCrLf & " , idconto"
        sql = sql & vbCrLf & " , numeroconto"
        sql = sql & vbCrLf & " , IdGruppi"
        sql = sql & vbCrLf & " , nomeconto"
        sql = sql & vbCrLf & " , IdTipoConto"
        sql = sql & vbCrLf & " , IdTitolo"
        sql = sql & vbCrLf & " , ContoReport"
        sql = sql & vbCrLf & " , Idmastro"
        sql = sql & vbCrLf & " , idprogetto"
        sql = sql & vbCrLf & " , IdGruppoCoge"
        sql = sql & vbCrLf & " , idchiave"
        sql = sql & vbCrLf & " , category"
        sql = sql & vbCrLf & " , Number"
        sql = sql & vbCrLf & " , descrizione"
        sql = sql & vbCrLf & " , FirstBudget"
        sql = sql & vbCrLf & " , Revisions"
        sql = sql & vbCrLf & " , UnMisura"
        sql = sql & vbCrLf & " , Quant"
        sql = sql & vbCrLf & " , Price"
        sql = sql & vbCrLf & " , IdSedeLocale"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " Select"
        sql = sql & vbCrLf & " " & sede
        sql = sql & vbCrLf & " , idconto"
        sql = sql & vbCrLf & " , numeroconto"
        sql = sql & vbCrLf & " , IdGruppi"
        sql = sql & vbCrLf & " , nomeconto"
        sql = sql & vbCrLf & " , IdTipoConto"
        sql = sql & vbCrLf & " , IdTitolo"
        sql = sql & vbCrLf & " , ContoReport"
        sql = sql & vbCrLf & " , Idmastro"
        sql = sql & vbCrLf & " , idprogetto"
        sql = sql & vbCrLf & " , IdGruppoCoge"
        sql = sql & vbCrLf & " , idchiave"
        sql = sql & vbCrLf & " , category"
        sql = sql & vbCrLf & " , Number"
        sql = sql & vbCrLf & " , descrizione"
        sql = sql & vbCrLf & " , FirstBudget"
        sql = sql & vbCrLf & " , Revisions"
        sql = sql & vbCrLf & " , UnMisura"
        sql = sql & vbCrLf & " , Quant"
        sql = sql & vbCrLf & " , Price"
        sql = sql & vbCrLf & " , IdSedeLocale"
        sql = sql & vbCrLf & " FROM Conti"
        sql = sql & vbCrLf & " Where IdProgetto = " & Id_Progetto
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        cn.Execute(sql)

        ' Null Number values are set to 0 in the copy as well.
        sql = "Update TempConti" & NomePc & " SET Number = 0 where Number is null"
        cn.Execute(sql)

        ' delete duplicati 

        On Error Resume Next
        ' Errors are ignored only for this DROP VIEW: it fails harmlessly when the view does
        ' not exist yet.
        sql = "DROP VIEW AIdContoDuplicato "
        cn.Execute(sql)
        On Error GoTo errore
        ' The view returns each scratch row whose positive IdConto appears more than once,
        ' together with Budget = FirstBudget + Revisions. If either of those two values is null,
        ' Budget is null and the row never matches "Budget = 0" below. The inner join to progetti
        ' drops rows whose project does not exist.
        sql = "CREATE VIEW AIdContoDuplicato AS ("
        sql = sql & vbCrLf & "SELECT     "
        sql = sql & vbCrLf & "tempConti" & NomePc & ".IdProgetto"
        sql = sql & vbCrLf & ", progetti.TitoloBreve"
        sql = sql & vbCrLf & ", tempConti" & NomePc & ".ContoReport"
        sql = sql & vbCrLf & ", tempConti" & NomePc & ".NomeConto"
        sql = sql & vbCrLf & ", progetti.IdDateStart As Inizio"
        sql = sql & vbCrLf & ", progetti.IdDateProroga As Fine"
        sql = sql & vbCrLf & ", tempConti" & NomePc & ".FirstBudget+tempConti" & NomePc & ".Revisions as Budget"
        sql = sql & vbCrLf & ", (SELECT     COUNT(IdConto) AS Quanti"
        sql = sql & vbCrLf & "              FROM  tempConti" & NomePc & " AS C"
        sql = sql & vbCrLf & "              WHERE  IdConto > 0"
        sql = sql & vbCrLf & "              AND (IdConto = tempConti" & NomePc & ".IdConto)) AS Quanti"
        sql = sql & vbCrLf & ", tempConti" & NomePc & ".IdConto"
        sql = sql & vbCrLf & ", tempConti" & NomePc & ".idSedeLocale"
        sql = sql & vbCrLf & ", tempConti" & NomePc & ".IdAutonumber"
        sql = sql & vbCrLf & "FROM         tempConti" & NomePc
        sql = sql & vbCrLf & "INNER JOIN  progetti ON tempConti" & NomePc & ".IdProgetto = progetti.ID"
        sql = sql & vbCrLf & "WHERE     ((SELECT     COUNT(IdConto) AS Quanti"
        sql = sql & vbCrLf & "              FROM  tempConti" & NomePc & " AS C"
        sql = sql & vbCrLf & "              WHERE  IdConto > 0"
        sql = sql & vbCrLf & "              AND (IdConto = tempConti" & NomePc & ".IdConto)) > 1)"
        sql = sql & vbCrLf
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        ' First pass: for each repeated IdConto, deletes the row with the highest IdAutoNumber
        ' among the repeats whose Budget is 0. Example: IdConto 42 in rows 5 (Budget 100) and 9
        ' (Budget 0) loses row 9. If no repeat has Budget 0, Max is NULL, the equality fails and
        ' nothing is deleted.
        sql = "DELETE From tempConti" & NomePc & " "
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " EXISTS (SELECT IdConto from AIdContoDuplicato where idConto = tempConti" & NomePc & ".idConto)"
        sql = sql & vbCrLf & " AND IdAutonumber = (Select Max(IdAutoNumber) From AIdContoDuplicato"
        sql = sql & vbCrLf & "                      WHERE IdConto = tempConti" & NomePc & ".idConto"
        sql = sql & vbCrLf & "                      AND Budget =0"
        sql = sql & vbCrLf & "                     )"

        cn.Execute(sql)
        ' Second pass: the view is evaluated again, so IdConto values already reduced to a single
        ' row drop out. For the rest, the highest IdAutoNumber is deleted whatever its budget.
        ' Example: rows 5 (100) and 7 (50) both survive the first pass, and row 7 goes here. Each
        ' statement removes at most one row per IdConto.
        sql = "DELETE From tempConti" & NomePc & " "
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " EXISTS (SELECT IdConto from AIdContoDuplicato where idConto = tempConti" & NomePc & ".idConto)"
        sql = sql & vbCrLf & " AND IdAutonumber = (Select Max(IdAutoNumber) From AIdContoDuplicato"
        sql = sql & vbCrLf & "                      WHERE IdConto = tempConti" & NomePc & ".idConto"
        sql = sql & vbCrLf & "                     )"

        cn.Execute(sql)
        ' This drop runs under the error handler, unlike the first one.
        sql = "DROP VIEW AIdContoDuplicato "
        cn.Execute(sql)
        ' The view is rebuilt over Conti itself with no project filter. The two passes below
        ' therefore clean repeated IdConto rows across every project, ordered by
        ' Conti.IdAutonumber.
        sql = "CREATE VIEW AIdContoDuplicato AS ("
        sql = sql & vbCrLf & "SELECT     "
        sql = sql & vbCrLf & "Conti.IdProgetto"
        sql = sql & vbCrLf & ", progetti.TitoloBreve"
        sql = sql & vbCrLf & ", Conti.ContoReport"
        sql = sql & vbCrLf & ", Conti.NomeConto"
        sql = sql & vbCrLf & ", progetti.IdDateStart As Inizio"
        sql = sql & vbCrLf & ", progetti.IdDateProroga As Fine"
        sql = sql & vbCrLf & ", Conti.FirstBudget+Conti.Revisions as Budget"
        sql = sql & vbCrLf & ", (SELECT     COUNT(IdConto) AS Quanti"
        sql = sql & vbCrLf & "              FROM  Conti AS C"
        sql = sql & vbCrLf & "              WHERE  IdConto > 0"
        sql = sql & vbCrLf & "              AND (IdConto = Conti.IdConto)) AS Quanti"
        sql = sql & vbCrLf & ", Conti.IdConto"
        sql = sql & vbCrLf & ", Conti.idSedeLocale"
        sql = sql & vbCrLf & ", Conti.IdAutonumber"
        sql = sql & vbCrLf & "FROM         Conti"
        sql = sql & vbCrLf & "INNER JOIN  progetti ON Conti.IdProgetto = progetti.ID"
        sql = sql & vbCrLf & "WHERE     ((SELECT     COUNT(IdConto) AS Quanti"
        sql = sql & vbCrLf & "              FROM  Conti AS C"
        sql = sql & vbCrLf & "              WHERE  IdConto > 0"
        sql = sql & vbCrLf & "              AND (IdConto = Conti.IdConto)) > 1)"
        sql = sql & vbCrLf
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)
        ' Same rule as the first scratch-table pass: the highest-numbered zero-budget repeat goes
        ' first.
        sql = "DELETE From Conti"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " EXISTS (SELECT IdConto from AIdContoDuplicato where idConto = Conti.idConto)"
        sql = sql & vbCrLf & " AND IdAutonumber = (Select Max(IdAutoNumber) From AIdContoDuplicato"
        sql = sql & vbCrLf & "                      WHERE IdConto = Conti.idConto"
        sql = sql & vbCrLf & "                      AND Budget =0"
        sql = sql & vbCrLf & "                     )"

        cn.Execute(sql)
        ' Same rule as the second scratch-table pass, applied to Conti.
        sql = "DELETE From Conti "
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " EXISTS (SELECT IdConto from AIdContoDuplicato where idConto = Conti.idConto)"
        sql = sql & vbCrLf & " AND IdAutonumber = (Select Max(IdAutoNumber) From AIdContoDuplicato"
        sql = sql & vbCrLf & "                      WHERE IdConto = Conti.idConto"
        sql = sql & vbCrLf & "                     )"

        cn.Execute(sql)
        ' The next form opens only after all the deletes have run. The cursor is reset here
        ' because the normal path leaves through Exit Sub.
        LoadForm("dettaglio_conti", True)
        Me.Hide()
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Exit Sub
' Resume Next returns to the statement after the one that failed, so the cleanup continues after
' the message box is dismissed.
errore:
        MsgBox(Err.Description)

Resume Next

    End Sub
    ''' <summary>
    ''' Entry point for the rebuild. It checks the permission first, then the project. The wait
    ''' cursor is reset on every exit path it controls.
    ''' </summary>
    Private Sub Command7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command7.Click

        ' AB_Inserisci must be true, otherwise the user gets S_NonAutorizzato and nothing runs.
        If Not AB_Inserisci Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        If IsNt(Id_Progetto) Then
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        ' The rebuild is not run for the project id 10000001.
        If Id_Progetto = 10000001 Then
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If
        Call Aggiorna_piano_dei_conti()
        Me.Cursor = System.Windows.Forms.Cursors.Default


    End Sub
    ''' <summary>
    ''' Opens the cancellazione_conti form with the wait cursor shown, then hides this form.
    ''' </summary>
    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        LoadForm("cancellazione_conti", True)
        Me.Hide()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        ' Passes the database path, the report name GruppiCoge and the value 2 to AccessReport.
        AccessReport(Percorso_db, "GruppiCoge", 2)
    End Sub
    Private Sub Button13_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click
        ' Opens Info_amm_Look and hides this form without changing the cursor.
        LoadForm("Info_amm_Look", True)
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Builds one row per project with its headquarters, donor, dates, currency and budget, plus
    ''' its spending in report currency and in euro. The rows go to the ExpForm sheet, which is then
    ''' saved.
    ''' </summary>
    Private Sub Command8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command8.Click
        sql = "  SELECT TOP (100) PERCENT "
        sql = sql & vbCrLf & "  elencosedi.Città AS HQ"
        sql = sql & vbCrLf & "  , progetti.ID"
        sql = sql & vbCrLf & "  , finanziatore.Finanziatore AS Donor"
        sql = sql & vbCrLf & "  , progetti.TitoloBreve AS Project"
        sql = sql & vbCrLf & "  , progetti.Number"
        sql = sql & vbCrLf & "  , progetti.ProjectLocation AS [Project Location]"
        sql = sql & vbCrLf & "  , progetti.KindOfProject AS Kind"
        sql = sql & vbCrLf & "  , stati.DescStato AS Country"
        sql = sql & vbCrLf & "  , progetti.IdDateStart AS Start"
        sql = sql & vbCrLf & "  , progetti.IdDateEnd AS [End]"
        sql = sql & vbCrLf & "  , progetti.IdDateProroga AS Extension"
        sql = sql & vbCrLf & "  , progettitermine.TassoBudget AS [Exc Rate]"
        sql = sql & vbCrLf & "  , Valute.descrizione AS ISO"
        ' Sums FirstBudget + Revisions over the project's accounts. Because conti is inner-joined,
        ' projects without any account are left out of the export.
        sql = sql & vbCrLf & "  , Cast(SUM(conti.FirstBudget + conti.Revisions) AS Decimal(18,2)) AS Budget "
        ' Spending is the sum of DareRendiconto - AvereRendiconto over the project's partitadoppia
        ' rows. A row is excluded when any row of the same transaction (same NumeroTransazione and
        ' IdSede) uses the closing or opening account returned by the three Id_conto functions.
        sql = sql & vbCrLf & "  , (SELECT SUM(DareRendiconto - AvereRendiconto) AS Spent"
        sql = sql & vbCrLf & "            FROM   partitadoppia AS P"
        sql = sql & vbCrLf & "            WHERE (IDProgetto = Progetti.id) "
        sql = sql & vbCrLf & "                AND (NOT EXISTS"
        sql = sql & vbCrLf & "                        (SELECT IDConto"
        sql = sql & vbCrLf & "                        FROM   partitadoppia AS B"
        sql = sql & vbCrLf & "                        WHERE (NumeroTransazione = P.NumeroTransazione) "
        sql = sql & vbCrLf & "                        AND (IdSede = P.IdSede) "
        sql = sql & vbCrLf & "                        AND "
        sql = sql & vbCrLf & "                        (IDConto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & "                        OR IDConto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & "                        OR IDConto = " & Id_contoApertura() & ")"
        sql = sql & vbCrLf & "                      ))"
        sql = sql & vbCrLf & "      ) as Spent "
        ' Applies the same exclusion rule to EuroDepositi - EuroPrelievi to give spending in euro.
        sql = sql & vbCrLf & "  , (SELECT SUM(EuroDepositi - EuroPrelievi) AS Spent"
        sql = sql & vbCrLf & "            FROM   partitadoppia AS P"
        sql = sql & vbCrLf & "            WHERE (IDProgetto = Progetti.id) "
        sql = sql & vbCrLf & "                AND (NOT EXISTS"
        sql = sql & vbCrLf & "                        (SELECT IDConto"
        sql = sql & vbCrLf & "                        FROM   partitadoppia AS B"
        sql = sql & vbCrLf & "                        WHERE (NumeroTransazione = P.NumeroTransazione) "
        sql = sql & vbCrLf & "                        AND (IdSede = P.IdSede) "
        sql = sql & vbCrLf & "                        AND "
        sql = sql & vbCrLf & "                        (IDConto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & "                        OR IDConto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & "                        OR IDConto = " & Id_contoApertura() & ")"
        sql = sql & vbCrLf & "                      ))"
        sql = sql & vbCrLf & "      ) as [Spent Euro] "
        ' The donor share is whatever remains of 100 after the other three shares. Example: 20, 10
        ' and 5 give 65. The same expression is repeated in GROUP BY so it can appear in the
        ' select list.
        sql = sql & vbCrLf & "  , 100 - progetti.QuotaOng - progetti.QuotaTerzi - progetti.QuotaVal  AS [Donor Contr]"
        sql = sql & vbCrLf & "  , progetti.QuotaOng AS [Own Contr]"
        sql = sql & vbCrLf & "  , progetti.QuotaTerzi AS [Others Contr]"
        sql = sql & vbCrLf & "  , progetti.QuotaVal as [Non-Fin]"
        sql = sql & vbCrLf & "  , PR_1.TitoloBreve AS [Main Budget]"
        sql = sql & vbCrLf & "  FROM  progetti "
        sql = sql & vbCrLf & "                 INNER JOIN valute ON progetti.IdValutaReport = valute.Id "
        sql = sql & vbCrLf & "                 INNER JOIN elencosedi ON progetti.IdSede = elencosedi.IdSede "
        sql = sql & vbCrLf & "                 INNER JOIN progettitermine ON progetti.ID = progettitermine.ID "
        sql = sql & vbCrLf & "                 INNER JOIN finanziatore ON progetti.idFinanziatore = finanziatore.idFinanziatore "
        sql = sql & vbCrLf & "                 INNER JOIN stati ON progettitermine.IDstato = stati.IdStato "
        sql = sql & vbCrLf & "                 INNER JOIN conti ON progetti.ID = conti.IdProgetto "
        ' A left join keeps projects that have no main project; for those rows Main Budget is
        ' null.
        sql = sql & vbCrLf & "                 LEFT OUTER JOIN progetti AS PR_1 ON progettitermine.IdProgettoPrincipale = PR_1.ID"
        sql = sql & vbCrLf & "  GROUP BY "
        sql = sql & vbCrLf & "   elencosedi.Città"
        sql = sql & vbCrLf & "  , progetti.ID"
        sql = sql & vbCrLf & "  , finanziatore.Finanziatore"
        sql = sql & vbCrLf & "  , progetti.TitoloBreve"
        sql = sql & vbCrLf & "  , progetti.Number"
        sql = sql & vbCrLf & "  , progetti.ProjectLocation"
        sql = sql & vbCrLf & "  , progetti.KindOfProject"
        sql = sql & vbCrLf & "  , stati.DescStato"
        sql = sql & vbCrLf & "  , progetti.IdDateStart"
        sql = sql & vbCrLf & "  , progetti.IdDateEnd"
        sql = sql & vbCrLf & "  , progetti.IdDateProroga"
        sql = sql & vbCrLf & "  , Valute.descrizione"
        sql = sql & vbCrLf & "  , progettitermine.TassoBudget"
        sql = sql & vbCrLf & "  , 100 - progetti.QuotaOng - progetti.QuotaTerzi - progetti.QuotaVal"
        sql = sql & vbCrLf & "  , progetti.QuotaOng"
        sql = sql & vbCrLf & "  , progetti.QuotaTerzi"
        sql = sql & vbCrLf & "  , progetti.QuotaVal"
        sql = sql & vbCrLf & "  , PR_1.TitoloBreve"
        ' Sorts by the output aliases: headquarters first, then start date, then project title.
        sql = sql & vbCrLf & "  ORDER BY HQ, Start, Project"

        ' Opens ExpForm.xlsx from the temporary folder. The workbook is made visible and the
        ' ExpForm sheet gets the focus before anything is written.
        Call GetExcel(NomeFolderTemp & "\ExpForm.xlsx")
        MyXl.Application.Visible = True
        FocusSheet("ExpForm")


        ' The recordset is opened only to copy its field names into row 1. When the query returns
        ' no rows, no header is written.
        With rrcd1
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                For i = 0 To .Fields.Count - 1
                    MyXl.Application.Cells(1, i + 1).Value = .Fields(i).Name
                Next
            End If
            .Close()
        End With
        ' Writes the data from A2 so it sits under the header. The same query is executed a second
        ' time for this.
        ExportRsetInXls("A2", sql)
        ' Saves the workbook, using Booking as the argument to SalvaXls.
        Call SalvaXls("Booking")

    End Sub
End Class
