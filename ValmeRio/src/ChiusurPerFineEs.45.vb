' Carries period balances forward and produces year-end project reports. Carica_Saldi_Bilancio
' sums the ledger movements between the DataInizio and DataFine dates, grouping them by account,
' contact, currency, project, sites and badge, and appends one row per group to the chiusura table
' on cn_temp, dated the day after the period ends. EsportaInExcel reads the same two dates to fill
' a workbook with per-project costs and income, then adds nested subtotals. Button23_Click drops
' and recreates two work tables named from NomeTabellaUFC, then reloads and totals the grid built
' on them.
Imports ADODB
Imports Microsoft.Office.Interop

Partial Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form

    Private Sub Carica_Saldi_Bilancio()

        Close_rrcd()
        Apri_SCTemp()
        ' DateSerial carries an overflowing day into the next month, so when DataFine is the last
        ' day of a month the new rows are dated the first day of the following month.
        DateEnd = DateSerial(Year(DataFine.Text), Month(DataFine.Text), Day(DataFine.Text) + 1)

        TblInput = "SELECT  "
        TblInput = TblInput & " partitadoppia.IDConto, "
        TblInput = TblInput & " partitadoppia.IDgruppo, "
        TblInput = TblInput & " partitadoppia.IDContatto, "
        TblInput = TblInput & " partitadoppia.IdValuta, "
        TblInput = TblInput & " partitadoppia.idprogettorendiconto,"
        TblInput = TblInput & " partitadoppia.IdSedeCompetenza , "
        TblInput = TblInput & " partitadoppia.IdSedeamm , "
        TblInput = TblInput & " partitadoppia.Badge , "
        TblInput = TblInput & " conti.idchiave, "
        TblInput = TblInput & " conti.IdMastro, "
        TblInput = TblInput & " conti.idprogetto, "
        ' Each sum is deposits minus withdrawals, so a group whose movements cancel out still
        ' produces a row, with a zero balance.
        TblInput = TblInput & " SUM(partitadoppia.ImportoDepositi-partitadoppia.ImportoPrelievi) as Valuta,"
        TblInput = TblInput & " SUM(partitadoppia.eurodepositi-partitadoppia.europrelievi) as Euro, "
        TblInput = TblInput & " SUM(partitadoppia.DValuta-partitadoppia.AValuta) as DValuta "
        TblInput = TblInput & " FROM "
        TblInput = TblInput & " partitadoppia "
        TblInput = TblInput & " LEFT OUTER JOIN conti ON partitadoppia.IdConto =  conti.IDConto"
        ' BETWEEN includes both ends, so movements dated exactly on DataInizio or DataFine are
        ' counted.
        TblInput = TblInput & " WHERE DataTransazione between "
        TblInput = TblInput & StringaData(CDate(DataInizio.Text))
        TblInput = TblInput & " and "
        TblInput = TblInput & StringaData(CDate(DataFine.Text))
        ' The GROUP BY lists every non-aggregated column in the SELECT, so each distinct
        ' combination of account, group, contact, currency, projects, sites, badge and account
        ' attributes becomes one output row.
        TblInput = TblInput & " GROUP BY "
        TblInput = TblInput & " partitadoppia.IDConto, "
        TblInput = TblInput & " partitadoppia.IDgruppo, "
        TblInput = TblInput & " partitadoppia.IDContatto, "
        TblInput = TblInput & " partitadoppia.IdValuta, "
        TblInput = TblInput & " partitadoppia.idprogettorendiconto,"
        TblInput = TblInput & " partitadoppia.IdSedeCompetenza , "
        TblInput = TblInput & " partitadoppia.IdSedeamm , "
        TblInput = TblInput & " partitadoppia.Badge , "
        TblInput = TblInput & " conti.idchiave, "
        TblInput = TblInput & " conti.IdMastro, "
        TblInput = TblInput & " conti.idprogetto"
        Passo_attuale2 = 0
errori:
        On Error GoTo errori
        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rrcd1.Open("select * from chiusura", cn_temp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' With no movements in the period, both recordsets are closed and nothing is written.
        If rrcd0.EOF Then rrcd0.Close() : rrcd1.Close() : Exit Sub
        ' Moving to the last row before reading RecordCount makes the count available on the
        ' keyset cursor, and MoveFirst then rewinds for the copy loop.
        rrcd0.MoveLast()
        Passo_attuale2 = 0
        ' Passi2 is the bar's share per source row, for example a maximum of 100 over 40 rows
        ' gives 2.5 per row.
        Passi2 = ProgressBar1.Maximum / rrcd0.RecordCount

        rrcd0.MoveFirst()
        ' From here on, a failing assignment or Update stops the loop and the error is raised
        ' to the caller.
        On Error GoTo 0
        Do While rrcd0.EOF = False

            rrcd1.AddNew()
            rrcd1.Fields!idconto.Value = rrcd0.Fields!idconto.Value
            rrcd1.Fields!idContatto.Value = rrcd0.Fields!idContatto.Value
            rrcd1.Fields!IdValuta.Value = rrcd0.Fields!IdValuta.Value
            rrcd1.Fields!idprogetto.Value = rrcd0.Fields!idprogetto.Value
            rrcd1.Fields!idprogettorendiconto.Value = rrcd0.Fields!idprogettorendiconto.Value

            rrcd1.Fields!IdSedeCompetenza.Value = rrcd0.Fields!IdSedeCompetenza.Value
            rrcd1.Fields!IdSedeAmm.Value = rrcd0.Fields!IdSedeAmm.Value
            ' The source group id goes into IdMacro and the account's mastro id into tipoconto, so
            ' the destination column names differ from the source ones here.
            rrcd1.Fields!IdMacro.Value = rrcd0.Fields!IdGruppo.Value
            rrcd1.Fields!tipoconto.Value = rrcd0.Fields!Idmastro.Value
            rrcd1.Fields!importo.Value = rrcd0.Fields!Valuta.Value
            rrcd1.Fields!Euro.Value = rrcd0.Fields!Euro.Value
            rrcd1.Fields!DValuta.Value = rrcd0.Fields!DValuta.Value
            rrcd1.Fields!idchiave.Value = rrcd0.Fields!idchiave.Value
            rrcd1.Fields!Badge.Value = rrcd0.Fields!Badge.Value
            rrcd1.Fields!dataTransazione.Value = DateEnd
            rrcd1.Update()
            ' The step is added only while the sum stays below the maximum, which keeps
            ' ProgressBar1.Value in range; with a maximum of 100 and 3 rows the value goes 33, 67
            ' and stays at 67 for the last row.
            If Passo_attuale2 + Passi2 < ProgressBar1.Maximum Then
                Passo_attuale2 += Passi2
            Else
            End If
            ProgressBar1.Value = Passo_attuale2
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        rrcd1.Close()
    End Sub

    Private Sub EsportaInExcel()
        Dim NomeFile As String
        Dim NomeFoglio As String
        ' Both period dates are required, because every subquery below builds its date filter from
        ' them.
        If IsNothing.IsNt(DataInizio.Text) Then Exit Sub
        If IsNothing.IsNt(DataFine.Text) Then Exit Sub

        ' The workbook is opened from the temporary folder, and the "RiepilogoAnno" sheet is
        ' focused so that the export lands on it.
        NomeFile = NomeFolderTemp & "\ChiusuraProgettiiBilancio2018.xlsx"

        GetExcel(NomeFile)
        MyXl.Application.Visible = True
        NomeFoglio = "RiepilogoAnno"
        FocusSheet(NomeFoglio)
        MyXl.Application.Cells.Select()

        xlSheet.Range("A1").Activate()

        sql = " select"
        sql = sql & vbCrLf & " TOP (100) PERCENT "
        sql = sql & vbCrLf & " AreaBilProgetti.IdAreaBil"
        sql = sql & vbCrLf & " , AreeBilanci.Descrizione "
        sql = sql & vbCrLf & " ,AreaBilProgetti.CoFin "
        sql = sql & vbCrLf & " ,progetti.TitoloBreve "
        sql = sql & vbCrLf & " ,progetti.IdDateStart "
        sql = sql & vbCrLf & " ,progetti.IdDateProroga"
        ' Oneri matches movements on idprogetto, while the two subqueries below match on
        ' idprogettorendiconto, so costs and income are linked to a project through different
        ' columns.
        sql = sql & vbCrLf & " , (Select sum(Eurodepositi-Europrelievi) as Oneri from Partitadoppia P  where p.idprogetto= AreaBilProgetti.idprogetto"
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " datatransazione between" & StringaData(CDate(DataInizio.Text))
        sql = sql & vbCrLf & " and" & StringaData(CDate(DataFine.Text))
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & "  ) As Oneri"

        ' Income is withdrawals minus deposits, the opposite sign of Oneri, and only movements on
        ' the listed income and private-contribution accounts are counted.
        sql = sql & vbCrLf & " , (Select sum(Europrelievi-Eurodepositi) as Ricavi from Partitadoppia P   where p.idprogettorendiconto= AreaBilProgetti.idprogetto"
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " datatransazione between" & StringaData(CDate(DataInizio.Text))
        sql = sql & vbCrLf & " and" & StringaData(CDate(DataFine.Text))
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " and"
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " P.idconto = " & Id_ContoProventiCParte()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " P.idconto = " & Id_ContoProventiOng()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " P.idconto = " & Id_ContoProventiOngValorizzati()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " P.idconto = " & Id_ContoProventiTerzi()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " P.idconto = " & Id_ContoProventiCParte()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " P.idconto = " & Id_ContoProventiDonor()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " P.idconto = " & Id_ContoContributiPrivatiVincolati
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & "  ) As Proventi"

        ' Accantonamento uses the same sign and date filter as Proventi but is limited to the
        ' single account returned by Id_ContoProventi.
        sql = sql & vbCrLf & " , (Select sum(Europrelievi-Eurodepositi) as Ricavi from Partitadoppia P  where p.idprogettorendiconto= AreaBilProgetti.idprogetto "
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " datatransazione between" & StringaData(CDate(DataInizio.Text))
        sql = sql & vbCrLf & " and" & StringaData(CDate(DataFine.Text))
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " and"
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " P.idconto = " & Id_ContoProventi()
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & "  ) As Accantonamento"
        sql = sql & vbCrLf & " FROM  AreaBilProgetti "
        sql = sql & vbCrLf & "               INNER JOIN progetti ON AreaBilProgetti.Idprogetto = progetti.ID"
        sql = sql & vbCrLf & "               INNER JOIN AreeBilanci ON AreaBilProgetti.IdAreaBil = AreeBilanci.IdAreaBil"
        ' Only the balance areas with ids 1 to 3 are included, and only projects whose
        ' IdDateProroga falls on or after the period start, so projects that ended before the
        ' period are left out.
        sql = sql & vbCrLf & " WHERE ( (AreaBilProgetti.IdAreaBil between 1 and 3))"
        sql = sql & vbCrLf & " AND ( progetti.IdDateProroga >= " & StringaData(CDate(DataInizio.Text)) & ")"
        ' The rows are sorted by area first and by CoFin third, the two columns the Subtotal calls
        ' below group on.
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " AreaBilProgetti.IdAreaBil"
        sql = sql & vbCrLf & " , AreeBilanci.Descrizione "
        sql = sql & vbCrLf & " ,AreaBilProgetti.CoFin "
        sql = sql & vbCrLf & " ,progetti.IdDateStart "
        sql = sql & vbCrLf & " ,progetti.IdDateProroga"

        ' The result set is written starting at cell A3, and N_RigheRset is expected to hold the
        ' number of rows written.
        ExportRsetInXls("A3", sql)
        ' These are the column positions within the selected range that the subtotals sum.
        Dim MyArray() As Integer = {7, 8, 9, 10}

        MyXl.Application.Visible = True
        MyXl.Application.Cells(1, 1).select()
        ' The range starts one row above the data, and Subtotal treats its top row as headers;
        ' with 20 exported rows it becomes A2:J23.
        Stringa = "A2:J" & N_RigheRset + 3
        If Not IsNothing.IsNt(N_RigheRset) Then
            MyXl.Application.Range(Stringa).Select()

            ' Esegui la sottototale sui progetti
            MyXl.Application.Selection.Subtotal(1, Excel.XlConsolidationFunction.xlSum, MyArray, True, False, True)
            MyXl.Application.Selection.Subtotal(3, Excel.XlConsolidationFunction.xlSum, MyArray, False, False, True)

        End If

        ' Excel is hidden before SalvaXls, which saves the workbook using this form's name.
        MyXl.Application.Visible = False
        Dim NomeDS As String = Me.Name
        SalvaXls(NomeDS)

    End Sub

    Private Sub Button23_Click(sender As System.Object, e As System.EventArgs) Handles Button23.Click
        ' False converts to CheckState.Unchecked, so the box is cleared before the tables are
        ' rebuilt.
        CheckBox2.CheckState = False

        ' Resume Next lets the DROP fail harmlessly when the table does not exist yet, but it
        ' stays in effect for the whole handler, so a failure in any later step is passed over and
        ' the next step still runs.
        On Error Resume Next
        cn.Execute("drop table " & NomeTabellaUFC)

        ' The bracketed name lets the table name from NomeTabellaUFC contain characters that would
        ' otherwise break the statement.
        sql = "CREATE TABLE [" & NomeTabellaUFC & "] ("
        sql = sql & vbCrLf & "  [IdTransazione] [int] IDENTITY (1,1) NOT NULL "
        sql = sql & vbCrLf & " ,  [Debiti] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [DebitiE] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [Crediti] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [CreditiE] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [TassoC] [Decimal] (18,4)  NULL "
        sql = sql & vbCrLf & " ,  [TassoRif] [Decimal] (18,4)  NULL "
        sql = sql & vbCrLf & " ,  [OneriDiffCambio] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [ProventiDiffCambio] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [DiffCambioEsercizio] [Decimal] (18,2)  NULL "

        sql = sql & vbCrLf & " ,  [AperturaFondo] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [VariazioneFondo] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [FondoDiffCambio] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [DiffCambiNonReal] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [ProvGiroconto] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [SaldoGiroconto] [Decimal] (18,2)  NULL "
        ' Sel defaults to 0, so rows inserted without a value start unselected and the column is
        ' never null.
        sql = sql & vbCrLf & " ,  [Sel] [Bit] not NULL default '0' "

        ' The key columns in this block link each row to a currency, project, set of accounts and
        ' site.
        sql = sql & vbCrLf & " ,  [IdValuta] [int] NULL "
        sql = sql & vbCrLf & " ,  [IdProgetto] [int] NULL "
        sql = sql & vbCrLf & " ,  [IDContoO] [int] NULL "
        sql = sql & vbCrLf & " ,  [IDContoP] [int] NULL "
        sql = sql & vbCrLf & " ,  [IDContoFA] [int] NULL "
        sql = sql & vbCrLf & " ,  [IDContoFP] [int] NULL "
        sql = sql & vbCrLf & " ,  [idprogettorendiconto] [int] NULL "
        sql = sql & vbCrLf & " ,  [IdSedeCompetenza] [int] NULL"

        sql = sql & vbCrLf & ") "
        EseguiSqlComm(sql)
        cn.Execute("drop table " & NomeTabellaUFC & "Compact")
        ' The Compact table repeats the amount columns but keeps only the currency and
        ' project-report keys, dropping the account, project and site ids.
        sql = "CREATE TABLE [" & NomeTabellaUFC & "Compact] ("
        sql = sql & vbCrLf & "  [IdTransazione] [int] IDENTITY (1,1) NOT NULL "
        sql = sql & vbCrLf & " ,  [Debiti] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [DebitiE] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [Crediti] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [CreditiE] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [TassoC] [Decimal] (18,4)  NULL "
        sql = sql & vbCrLf & " ,  [TassoRif] [Decimal] (18,4)  NULL "
        sql = sql & vbCrLf & " ,  [OneriDiffCambio] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [ProventiDiffCambio] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [DiffCambioEsercizio] [Decimal] (18,2)  NULL "

        sql = sql & vbCrLf & " ,  [AperturaFondo] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [VariazioneFondo] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [FondoDiffCambio] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [DiffCambiNonReal] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [ProvGiroconto] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [SaldoGiroconto] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [Sel] [Bit] not NULL default '0' "

        sql = sql & vbCrLf & " ,  [IdValuta] [int] NULL "
        sql = sql & vbCrLf & " ,  [idprogettorendiconto] [int] NULL "
        sql = sql & vbCrLf & ") "
        EseguiSqlComm(sql)

        ' The two tables must exist before CaricaGestioneFdoDC runs, and the grid is resized and
        ' totalled only after it has been filled.
        CaricaGestioneFdoDC()


        RidimensionaDataGridDiffC()
        CalcolaTotaliGDC()

    End Sub

End Class
