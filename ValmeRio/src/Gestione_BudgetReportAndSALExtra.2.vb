' Builds a budget-versus-actual report for one project and hands the user on to related movement
' forms. CreaVista drops and recreates a database view named sal, using the shared globals sql,
' Nome_tabella, NomeContabilità, Id_Valuta and DataRep. The check boxes and the lock button then
' refresh in a fixed order: Ridimensiona_riepilogo, then Calcola_totali, then CreaVista. The F6
' key handlers and the command buttons put a filter or dates into shared globals or into fields of
' the target form. They then open that form with LoadForm and hide this one.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class Gestione_BudgetReportAndSALExtra
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' When checked, every actual-amount subquery leaves out whole transactions that post to the
	''' opening account or either closing account, not just the lines on those accounts.
	''' </summary>
	Public WithEvents CheckA As System.Windows.Forms.CheckBox
	''' <summary>
	''' Start of the date range as typed text; CreaVista builds the view only when both this and
	''' DataFine are non-empty according to IsNt.
	''' </summary>
	Public WithEvents DataInizio As System.Windows.Forms.TextBox
	Public WithEvents DataFine As System.Windows.Forms.TextBox
	''' <summary>
	''' Only tested for emptiness, as a gate in Command22, Command37 and Command38.
	''' </summary>
	Public WithEvents DCInterim As System.Windows.Forms.ComboBox
	''' <summary>
	''' Drops and recreates view sal with one row per account of Nome_tabella, leaving out report
	''' codes ending in .0 or .00. Columns: BudgetPrevisto is the summed budget column chosen by
	''' revision and currency, Contabilizzato is debit minus credit over all dates, and Rendiconto
	''' is the same limited to the date range. Each actual sum is wrapped in CASE WHEN … IS NULL
	''' THEN 0, so an account with no movements shows 0 instead of NULL.
	''' </summary>
	Private Sub CreaVista()
		' A runtime error while building the text, such as CDate on bad input, moves on to the
		' next statement instead of stopping.
		On Error Resume Next
		' Defaults to 0 when Revisions is empty. For example, Revisions "3" selects
		' BudgetRevised3, while any value outside 0 to 5 falls into Case Else and uses
		' BudgetApproved.
		Dim Revisione As Integer = 0
		If IsNt(Revisions.Text) = False Then
			Revisione = CInt(Revisions.Text)
		End If
		sql = "create view sal"
		sql = sql & vbCrLf & "  as "
		' TOP 100 PERCENT is what lets SQL Server accept the ORDER BY at the end of a view
		' definition.
		sql = sql & vbCrLf & "  (SELECT TOP 100 PERCENT " & Nome_tabella & ".IDConto, "
		' These columns are qualified with the database name and dbo schema; the GROUP BY below
		' repeats the same qualified names so the select list and the grouping match.
		sql = sql & ApriDbSede.Nome_Db & ".dbo." & Nome_tabella & ".ContoReport, "
		sql = sql & ApriDbSede.Nome_Db & ".dbo." & Nome_tabella & ".NomeConto,"
		' With either date empty nothing is dropped or created, and whatever sal view already
		' exists stays in place.
		If IsNt(DataFine.Text) = False And IsNt(DataInizio.Text) = False Then
			Select Case Revisione
				Case 0
					' Revision 0 picks the column by currency: Id_Valuta 1001 uses BudgetApproved;
					' a currency equal to F_ValutaReport for the project uses BudgetProposal; any
					' other currency uses BudgetApproved.
					If Id_Valuta = 1001 Then
						sql = sql & vbCrLf & " Sum( " & Nome_tabella & ".BudgetApproved)  "
					Else
						If Id_Valuta = F_ValutaReport(Id_Progetto) Then
							sql = sql & vbCrLf & " Sum( " & Nome_tabella & ".BudgetProposal)  "
						Else
							sql = sql & vbCrLf & " Sum( " & Nome_tabella & ".BudgetApproved) "
						End If
					End If
				Case 1
					sql = sql & vbCrLf & "  Sum( " & Nome_tabella & ".BudgetRevised1) "
				Case 2
					sql = sql & vbCrLf & "  Sum( " & Nome_tabella & ".BudgetRevised2)  "
				Case 3
					sql = sql & vbCrLf & "  Sum( " & Nome_tabella & ".BudgetRevised3)  "
				Case 4
					sql = sql & vbCrLf & "  Sum( " & Nome_tabella & ".BudgetRevised4)  "
				Case 5
					sql = sql & vbCrLf & "  Sum( " & Nome_tabella & ".BudgetRevised5)  "
				Case Else
					sql = sql & vbCrLf & "  Sum( " & Nome_tabella & ".BudgetApproved)  "
			End Select
			sql = sql & vbCrLf & "  AS BudgetPrevisto,"


			' Contabilizzato writes the same subquery twice: once in WHEN to test for NULL, and
			' once in ELSE to cast to decimal(18, 2). Any filter change must be made in both
			' copies, or the NULL test and the value will disagree.
			sql = sql & vbCrLf & "  CASE WHEN "
			sql = sql & vbCrLf & "  (SELECT  Sum(DareRendiconto-AvereRendiconto) AS BudgetRealizzato"
			sql = sql & vbCrLf & "  FROM " & NomeContabilità
			' The join to conti lets the ledger rows be filtered on conti.contoreport, applying
			' the same .0/.00 exclusion as the outer query on Nome_tabella.
			sql = sql & vbCrLf & "  inner join conti on " & NomeContabilità
			sql = sql & ".idconto = conti.idconto "
			' Correlates the subquery to the outer row, so each account sums only its own ledger
			' lines.
			sql = sql & vbCrLf & "  where " & NomeContabilità & ".IDConto = " & Nome_tabella & ".IDConto "
			sql = sql & vbCrLf & "  and conti.contoreport not like '%.0' "
			sql = sql & vbCrLf & "  and conti.contoreport not like '%.00' "
            ' The NOT EXISTS looks for another row B with the same NumeroTransazione and idsede
            ' that posts to one of the three accounts. If such a row exists, every line of that
            ' transaction is dropped from the sum.
            If CheckA.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & "  and  (NOT EXISTS"
                sql = sql & vbCrLf & "  (SELECT  NumeroTransazione FROM " & NomeContabilità & " AS B"
                sql = sql & vbCrLf & "   WHERE"
                sql = sql & vbCrLf & "  (B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                sql = sql & vbCrLf & "  and B.idsede = " & NomeContabilità & ".idsede)"
                sql = sql & vbCrLf & "  and ("
                sql = sql & vbCrLf & "  B.Idconto = " & Id_contoApertura()
                sql = sql & vbCrLf & "  or B.Idconto = " & Id_contoChiusuraE()
                sql = sql & vbCrLf & "  or B.Idconto = " & Id_contoChiusuraP()
                sql = sql & vbCrLf & " )))  "
            End If
            sql = sql & vbCrLf & "  )"
			sql = sql & vbCrLf & "  IS NULL THEN 0 ELSE"
			sql = sql & vbCrLf & "  cast(("
			sql = sql & vbCrLf & "  SELECT  Sum(DareRendiconto-AvereRendiconto) AS BudgetRealizzato"
			sql = sql & vbCrLf & "  FROM " & NomeContabilità
            sql = sql & vbCrLf & "  inner join conti on " & NomeContabilità
            sql = sql & ".idconto = conti.idconto "
			sql = sql & vbCrLf & "  where " & NomeContabilità & ".IDConto = " & Nome_tabella & ".IDConto "
			sql = sql & vbCrLf & "  and conti.contoreport not like '%.0' "
			sql = sql & vbCrLf & "  and conti.contoreport not like '%.00' "

            If CheckA.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & "  and  (NOT EXISTS"
                sql = sql & vbCrLf & "  (SELECT  NumeroTransazione FROM " & NomeContabilità & " AS B"
                sql = sql & vbCrLf & "   WHERE"
                sql = sql & vbCrLf & "  (B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                sql = sql & vbCrLf & "  and B.idsede = " & NomeContabilità & ".idsede)"
                sql = sql & vbCrLf & "  and ("
                sql = sql & vbCrLf & "  B.Idconto = " & Id_contoApertura()
                sql = sql & vbCrLf & "  or B.Idconto = " & Id_contoChiusuraE()
                sql = sql & vbCrLf & "  or B.Idconto = " & Id_contoChiusuraP()
                sql = sql & vbCrLf & " )))  "
            End If
            ' The cast gives two decimal places; the ELSE branch is reached only when the sum is
            ' not NULL.
            sql = sql & vbCrLf & "  ) AS decimal(18, 2))"

            sql = sql & vbCrLf & "  END "
			sql = sql & vbCrLf & "  AS "
			sql = sql & vbCrLf & "   Contabilizzato "
			' Rendiconto repeats the Contabilizzato pair of subqueries and adds the date-range
			' filter to both copies.
			sql = sql & vbCrLf & " , CASE WHEN "
			sql = sql & vbCrLf & "  (SELECT  Sum(DareRendiconto-AvereRendiconto) AS BudgetRealizzato"
			sql = sql & vbCrLf & "  FROM " & NomeContabilità
            sql = sql & vbCrLf & "  inner join conti on " & NomeContabilità
            sql = sql & ".idconto = conti.idconto "
			sql = sql & vbCrLf & "  where " & NomeContabilità & ".IDConto = " & Nome_tabella & ".IDConto "
			sql = sql & vbCrLf & "  and conti.contoreport not like '%.0' "
			sql = sql & vbCrLf & "  and conti.contoreport not like '%.00' "
            ' Both dates are already known to be non-empty here because of the enclosing If, so
            ' the range filter is always added.
            If IsNt(DataFine.Text) = False And IsNt(DataInizio.Text) = False Then
                sql = sql & vbCrLf & "  and "
                ' DataRep chooses the date column: False filters on datatransazione, True on
                ' DataReport. BETWEEN includes both end dates.
                If DataRep = False Then
                    sql = sql & vbCrLf & "  datatransazione "
                Else
                    sql = sql & vbCrLf & "  DataReport "
                End If
                sql = sql & vbCrLf & "  between " & StringaData(CDate(DataInizio.Text))
                sql = sql & vbCrLf & "  and " & StringaData(CDate(DataFine.Text))
            End If

            If CheckA.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & "  and  (NOT EXISTS"
                sql = sql & vbCrLf & "  (SELECT  NumeroTransazione FROM " & NomeContabilità & " AS B"
                sql = sql & vbCrLf & "   WHERE"
                sql = sql & vbCrLf & "  (B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                sql = sql & vbCrLf & "  and B.idsede = " & NomeContabilità & ".idsede)"
                sql = sql & vbCrLf & "  and ("
                sql = sql & vbCrLf & "  B.Idconto = " & Id_contoApertura()
                sql = sql & vbCrLf & "  or B.Idconto = " & Id_contoChiusuraE()
                sql = sql & vbCrLf & "  or B.Idconto = " & Id_contoChiusuraP()
                sql = sql & vbCrLf & " )))  "
            End If

            sql = sql & vbCrLf & "  )"
            sql = sql & vbCrLf & "  IS NULL THEN 0 ELSE"
            sql = sql & vbCrLf & "  cast(("
            sql = sql & vbCrLf & "  SELECT  Sum(DareRendiconto-AvereRendiconto) AS BudgetRealizzato"
            sql = sql & vbCrLf & "  FROM " & NomeContabilità
            sql = sql & vbCrLf & "  inner join conti on " & NomeContabilità
            sql = sql & ".idconto = conti.idconto "
            sql = sql & vbCrLf & "  where " & NomeContabilità & ".IDConto = " & Nome_tabella & ".IDConto "
            sql = sql & vbCrLf & "  and conti.contoreport not like '%.0' "
            sql = sql & vbCrLf & "  and conti.contoreport not like '%.00' "
            If IsNt(DataFine.Text) = False And IsNt(DataInizio.Text) = False Then
                sql = sql & vbCrLf & "  and "
                If DataRep = False Then
                    sql = sql & vbCrLf & "  datatransazione "
                Else
                    sql = sql & vbCrLf & "  DataReport "
                End If
                sql = sql & vbCrLf & "  between " & StringaData(CDate(DataInizio.Text))
                sql = sql & vbCrLf & "  and " & StringaData(CDate(DataFine.Text))
            End If

            If CheckA.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & "  and  (NOT EXISTS"
                sql = sql & vbCrLf & "  (SELECT  NumeroTransazione FROM " & NomeContabilità & " AS B"
                sql = sql & vbCrLf & "   WHERE"
                sql = sql & vbCrLf & "  (B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                sql = sql & vbCrLf & "  and B.idsede = " & NomeContabilità & ".idsede)"
                sql = sql & vbCrLf & "  and ("
                sql = sql & vbCrLf & "  B.Idconto = " & Id_contoApertura()
                sql = sql & vbCrLf & "  or B.Idconto = " & Id_contoChiusuraE()
                sql = sql & vbCrLf & "  or B.Idconto = " & Id_contoChiusuraP()
                sql = sql & vbCrLf & " )))  "
            End If

            sql = sql & vbCrLf & "  ) AS decimal(18, 2))"


            sql = sql & vbCrLf & "  END "
            sql = sql & vbCrLf & "  AS "
            sql = sql & vbCrLf & "   Rendiconto "
            sql = sql & vbCrLf & "  FROM " & Nome_tabella & "  "
            ' Same report-code exclusion as in the subqueries, applied to the budget rows
            ' themselves.
            sql = sql & vbCrLf & "  where " & Nome_tabella & ".contoreport not like '%.0' "
            sql = sql & vbCrLf & "  and " & Nome_tabella & ".contoreport not like '%.00' "
            ' Grouping is required because BudgetPrevisto is an aggregate; the correlated
            ' subqueries use the grouped IDConto.
            sql = sql & vbCrLf & "  GROUP BY  " & Nome_tabella & ".IDConto, " & ApriDbSede.Nome_Db & ".dbo." & Nome_tabella & ".ContoReport, " & ApriDbSede.Nome_Db & ".dbo." & Nome_tabella & ".NomeConto"
            sql = sql & vbCrLf & "  ORDER BY  " & Nome_tabella & ".ContoReport )"
            ' A failing drop, for example when no sal view exists yet, is ignored so that the
            ' create still runs.
            On Error Resume Next
            EseguiSqlComm("drop view sal")
            ' From here on, errors go to L0, so a failing create shows its message to the user.
            On Error GoTo L0
            EseguiSqlComm(sql)
		End If
		Exit Sub
' Shows the error text, then Resume Next continues with the statement after the one that failed.
L0: 
		MsgBox(Err.Description)
		Resume Next
	End Sub
    ''' <summary>
    ''' Shift is KeyData divided by &amp;H10000, which leaves only the modifier bits. It is 0 with
    ''' no Shift, Ctrl or Alt; Shift+F6 gives 1 and does nothing here.
    ''' </summary>
    Private Sub AltriDebiti_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles AltriDebiti.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.F6 And Shift = 0 Then
            If IsDate(DataInizio.Text) = False Or IsDate(DataFine.Text) = False Then Exit Sub
            sql = " where idprogettorendiconto = " & Id_Progetto
            Dim Str1 As String = StringaLocoAltri(CDate(DataInizio.Text), CDate(DataFine.Text))
            ' Both positions find the first "where" with a case-sensitive comparison. Mid then
            ' keeps everything from there to the end: with length 60 and "where" at 12, Mid(Str1,
            ' 12, 49) returns characters 12 to 60.
            Dim Str1Pos1 As Integer = InStr(1, StringaLocoAltri(CDate(DataInizio.Text), CDate(DataFine.Text)), "where", CompareMethod.Binary)
            Dim Str1Pos2 As Integer = Len(StringaLocoAltri(CDate(DataInizio.Text), CDate(DataFine.Text)))
            Dim str2Pos1 As Integer = InStr(1, StringaLocoAltri(CDate(DataInizio.Text), CDate(DataFine.Text)), "where", CompareMethod.Binary)
            ' The extracted where clause goes into both ApriDbSede.Stringa and Id_StringaFiltro,
            ' which MovimentiSAL reads as its filter.
            ApriDbSede.Stringa = Mid(Str1, Str1Pos1, Str1Pos2 - str2Pos1 + 1)
            Id_StringaFiltro = ApriDbSede.Stringa
            LoadForm("MovimentiSAL", True)
            Me.Hide()
        End If
    End Sub
    ''' <summary>
    ''' On unmodified F6, builds a filter of the project, the bank condition from
    ''' StringaBancaSoloLoco and, when DataFine is a valid date, a date range; then opens
    ''' MovimentiSAL.
    ''' </summary>
    Private Sub BankBalance_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles BankBalance.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.F6 And Shift = 0 Then
            sql = " where"
            sql = sql & vbCrLf & "  idprogettorendiconto = " & Id_Progetto
            sql = sql & vbCrLf & "  and " & StringaBancaSoloLoco()
            ' The range starts at F_DataEsercizio rather than DataInizio, so the balance covers
            ' from that date up to DataFine.
            Dim DC As Date = F_DataEsercizio()
            ' When DataFine is not a valid date, no date condition is added and every date passes
            ' the filter.
            If IsDate(DataFine.Text) = True Then
                sql = sql & vbCrLf & "  and "
                If DataRep = False Then
                    sql = sql & vbCrLf & " datatransazione" & " between " & StringaData(DC)
                Else
                    sql = sql & vbCrLf & " DataReport" & " between " & StringaData(DC)
                End If
                sql = sql & vbCrLf & "  and " & StringaData(CDate(DataFine.Text))
            End If
            Id_StringaFiltro = sql
            LoadForm("MovimentiSAL", True)
            Me.Hide()
        End If
    End Sub
    Private Sub Check2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check2.Click
        ' Stores the CheckState enum value (Unchecked 0, Checked 1, Indeterminate 2) before the
        ' refresh sequence runs, so the totals and the view see the new setting.
        DataFat = (Check2.CheckState)
        Ridimensiona_riepilogo()
        Calcola_totali()
        CreaVista()
    End Sub
    Private Sub CheckA_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckA.Click
        Ridimensiona_riepilogo()
        Calcola_totali()
        CreaVista()
    End Sub
    ''' <summary>
    ''' After checking the dates and project, switches the shared NomeContabilità to
    ''' partitadoppiaextra; it stays switched after this handler. It then builds the balance query
    ''' and opens MovimentiFiltri_PdExtra with Id_Valuta zeroed.
    ''' </summary>
    Private Sub Command22_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command22.Click
        If IsNt(DCInterim.Text) = True Then Exit Sub
        If IsNt(DataFine.Text) = True Then Exit Sub
        If IsNt(DataInizio.Text) = True Then Exit Sub
        If IsDate(DataFine.Text) = False Then Exit Sub
        If IsDate(DataInizio.Text) = False Then Exit Sub
        If IsNt(Id_Progetto) = True Then Exit Sub
        NomeContabilità = "partitadoppiaextra"
        CreaQueryBilanciExtra()
        ' Id_Valuta is saved in C_TempVal and restored after the form opens, so only the loading
        ' of that form sees currency 0.
        C_TempVal = Id_Valuta
        Id_Valuta = 0
        MovimentiFiltri_PdExtra.DataInizio.Text = DataInizio.Text
        MovimentiFiltri_PdExtra.DataFine.Text = DataFine.Text
        MovimentiFiltri_PdExtra.Check1.CheckState = CheckState.Checked
        LoadForm("MovimentiFiltri_PdExtra", True)
        ' Writing the dates and check box again after LoadForm makes these the values in place
        ' once LoadForm returns.
        MovimentiFiltri_PdExtra.DataInizio.Text = DataInizio.Text
        MovimentiFiltri_PdExtra.DataFine.Text = DataFine.Text
        MovimentiFiltri_PdExtra.Check1.CheckState = CheckState.Checked
        MovimentiFiltri_PdExtra.Activate()
        Id_Valuta = C_TempVal
        ' Ripeti is set to True once the other form is shown, and C_TempVal is cleared after its
        ' value has been restored.
        Ripeti = True
        C_TempVal = 0
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Also switches NomeContabilità to partitadoppiaextra, then passes DataInizio as
    ''' Datainiziotrans and DataFine as DCInterim to ReportProgetti, together with Colonne and
    ''' Revisions. The values are written before and after LoadForm.
    ''' </summary>
    Private Sub Command27_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command27.Click
        NomeContabilità = "partitadoppiaextra"
        ReportProgetti.Datainiziotrans.Text = DataInizio.Text
        ReportProgetti.DCInterim.Text = DataFine.Text
        ReportProgetti.Colonne.Text = Colonne.Text
        ReportProgetti.Revisions.Text = Revisions.Text

        LoadForm("ReportProgetti", True)
        ReportProgetti.Datainiziotrans.Text = DataInizio.Text
        ReportProgetti.DCInterim.Text = DataFine.Text
        ReportProgetti.Colonne.Text = Colonne.Text
        ReportProgetti.Revisions.Text = Revisions.Text
        Me.Hide()
    End Sub
    Private Sub Command37_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command37.Click
        If IsNt(DCInterim.Text) = True Then Exit Sub
        If IsDate(DataFine.Text) = False Then Exit Sub
        If IsDate(DataInizio.Text) = False Then Exit Sub
        ' The warning is set in five languages in shared globals; S_Ask() supplies the prompt, and
        ' answering No leaves everything unchanged.
        ITA = "Hai applicato i tassi di cambio? " & vbCrLf & "bloccherò le registrazioni delle spese tra  " & DataInizio.Text & " e " & DataFine.Text & "!!!" & vbCrLf & "Sei sicuro?" & vbCrLf & "Non sarà più possibile modificarle!!!!!!"
        ENG = "Have you applied the right exchange rates? " & vbCrLf & "I Will lock your expenditures between " & DataInizio.Text & " and " & DataFine.Text & "!!!" & vbCrLf & "Are you sure ?" & vbCrLf & "Nobody will be able to modify them!!!!!!"
        ESP = "¿Ha aplicado los tipos de cambio correctas?" & vbCrLf & "Voy a bloquear sus rekords entre " & DataInizio.Text & " y " & DataFine.Text & "!!!" & vbCrLf & "Está seguro?" & vbCrLf & "Nadie podrá modificarlos !!!!!!"
        POR = "Você aplicou as taxas de câmbio corretas?" & vbCrLf & "Eu estou indo para travar suas Rekords entre " & DataInizio.Text & " e " & DataFine.Text & "!!!" & vbCrLf & "Você tem certeza?" & vbCrLf & "Ninguém será capaz de modificá-los !!!!!!"
        FRA = "Avez-vous appliqué les taux de change droite?" & vbCrLf & "Jeu vais a verrouiller vos Rekords entre " & DataInizio.Text & " et " & DataFine.Text & "!!!" & vbCrLf & "Etes-vous sûr?" & vbCrLf & "Ne sera en mesure de les modifier !!!!!!"
        If VB.MsgBox(S_Ask(), MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        ' Sets ReportLocked = 1 on the project's rows in the date range, using the date column
        ' chosen by DataRep. Only rows whose transaction, matched on NumeroTransazione and IdSede,
        ' has at least one line on a conti account with IdMastro = 4 are locked.
        sql = "Update " & NomeContabilità & " set  ReportLocked = 1"
        sql = sql & vbCrLf & "  where idprogettorendiconto = " & Id_Progetto
        sql = sql & vbCrLf & "  and "
        If DataRep = False Then
            sql = sql & NomeContabilità & ".datatransazione" & " between " & StringaData(CDate(DataInizio.Text)) & " and " & StringaData(CDate(DataFine.Text))
        Else
            sql = sql & NomeContabilità & ".DataReport" & " between " & StringaData(CDate(DataInizio.Text)) & " and " & StringaData(CDate(DataFine.Text))

        End If

        sql = sql & vbCrLf & " AND EXISTS"
        sql = sql & vbCrLf & "            (SELECT P.NumeroTransazione"
        sql = sql & vbCrLf & "             FROM  partitadoppiaextra AS P INNER JOIN"
        sql = sql & vbCrLf & "                           conti ON " & "conti.IdConto = P.IDConto"
        sql = sql & vbCrLf & "             WHERE (P.NumeroTransazione =partitadoppiaextra.NumeroTransazione) "

        sql = sql & vbCrLf & " AND (P.IdSede =partitadoppiaextra.IdSede) "
        sql = sql & vbCrLf & " AND (conti.IdMastro = 4))"

        EseguiSqlComm(sql)

        ' The refresh runs after the update so that the totals and the sal view are rebuilt from
        ' the locked data.
        Ridimensiona_riepilogo()
        Calcola_totali()
        CreaVista()
    End Sub
    ''' <summary>
    ''' Needs a non-empty DCInterim; it then only opens movimenti_OutOfRange and hides this form.
    ''' </summary>
    Private Sub Command38_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command38.Click
        If IsNt(DCInterim.Text) = True Then Exit Sub

        LoadForm("movimenti_OutOfRange", True)
        Me.Hide()
        Exit Sub
    End Sub
End Class
