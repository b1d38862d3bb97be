' Posts a payroll slip entered on the BustePagaHQ form as a double-entry transaction. The click
' handler validates the form fields and dates, then recalculates and splits the lines held in the
' workstation's own table, TempLggBusta followed by NomePc. It assigns a transaction number and
' fills the Euro columns, then aggregates those rows into partitadoppia and copies them one to one
' into BustePaga2024. Afterwards it passes the number on to the later split step through shared
' variables, resets the form and deletes incomplete partitadoppia rows.
Imports ADODB.CommandTypeEnum


Partial Friend Class BustePagaHQ
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Save handler. Nothing is written to the database until every required field passes IsNt and
	''' both dates are accepted. Each validation failure moves focus to the control to correct and
	''' returns without posting.
	''' </summary>
	Private Sub BPNCommand1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPNCommand1.Click
		Dim NumeroTransazione As Double
		' The checks run in order and stop at the first failure, so only one control gets focus
		' per click. An empty debit total sends the user back to the employee picker.
		If IsNothing.IsNt(BPNDare.Text) Then
			BPNDipendente.Focus()
		ElseIf IsNothing.IsNt(C_Contatto) Then
			BPNDipendente.Focus()
		ElseIf IsNothing.IsNt(C_Stato) Then
			DcStati.Focus()
		ElseIf IsNothing.IsNt(BPNData.Text) Then
			BPNData.Focus()
		ElseIf IsNothing.IsNt(BPNDataBusta.Text) Then
			BPNDataBusta.Focus()
		ElseIf IsNothing.IsNt(C_ProgettoRendiconto) Then
			BPNDcProgetto.Focus()
		ElseIf IsNothing.IsNt(C_SedeCompetenza) Then
			BPNComboSede.Focus()
		ElseIf IsNothing.IsNt(C_Stato) Then
			DcStati.Focus()
		ElseIf IsNothing.IsNt(C_SedeAmm) Then
			BPNField.Focus()
		ElseIf IsNothing.IsNt(C_Valuta) Then
			BPNDcValuta.Focus()
		ElseIf Not IsNothing.IsNt(BPNSaldo.Text) Then
			MsgBox(S_WrongBalance)
		Else
			' From here on, a runtime error jumps to L1. L1 shows the error, logs the SQL and
			' resumes at the next statement.
			On Error GoTo L1
			If Not IsDate(BPNData.Text) Then
				BPNData.Focus()
				Exit Sub
			End If
			If Not IsDate(BPNDataBusta.Text) Then
				MsgBox(S_WrongDate, MsgBoxStyle.Critical)
				BPNDataBusta.Focus()
				Exit Sub

			End If
			' ControllaDate checks the transaction and slip dates against the reporting project
			' and the global site. It runs only after both texts have parsed as dates, because
			' CDate would fail on invalid text.
			If Not ControllaDate(CDate(BPNData.Text), CDate(BPNDataBusta.Text), C_ProgettoRendiconto, Id_SedeGlobale) Then
				MsgBox(S_WrongDate, MsgBoxStyle.Critical)
				BPNData.Focus()
				Exit Sub
			End If
			On Error Resume Next

			' The lines are rebuilt and the balance is recomputed before the project check, so
			' F_CheckProgetto sees the current state.
			AggiornaBLines()
			BPNCalcola_balance()

			If Not F_CheckProgetto() Then
				S_MancaProgettoBL()
				Exit Sub
			End If
			' BPNRipartisci runs before the Badge cleanup below, so split rows are cleaned as
			' well.
			BPNRipartisci()
			' Clears Badge on every temporary row whose account has no entry in ContiBadge, so
			' badges only reach the ledger for accounts that accept them.
			sql = "UPDATE TempLggBusta" & NomePc
			sql = sql & vbCrLf & "SET Badge=NULL"
			sql = sql & vbCrLf & "WHERE NOT EXISTS (SELECT IdConto FROM ContiBadge Where IdConto = TempLggBusta" & NomePc & ".IdConto)"
			cn.Execute(sql)
			DGBustaPaga.Rows(0).Selected = True


			' When IsNt accepts the grid's row count, only the scroll position and current row
			' index are recorded and nothing is posted. The Else branch performs the whole
			' posting.
			If IsNothing.IsNt(DGBustaPaga.Rows.Count) Then
				On Error Resume Next
				PosStart1 = DGBustaPaga.FirstDisplayedScrollingRowIndex
				PosDgv1 = 0
				PosDgv1 = DGBustaPaga.CurrentRow.Index
			Else
				' A missing global site is loaded first, because numbering and every later
				' statement are keyed on Id_SedeGlobale.
				If IsNothing.IsNt(Id_SedeGlobale) Then IdSedeGlobal()
				' NumeroTransazione starts at 0. The value shown and used from here on is whatever
				' it holds once this call returns.
				AggiornaProgressivoPrimaNota(NumeroTransazione)


				Nrmov.Text = NumeroTransazione
				MsgBox("Nr. Registrazione " & NumeroTransazione)
				' There is no WHERE clause, so every row in the workstation table gets this
				' transaction number and site.
				sql = "UPDATE TempLggBusta" & NomePc & " "
				sql = sql & vbCrLf & " SET NumeroTransazione =" & NumeroTransazione
				sql = sql & vbCrLf & " , IdSede =" & Id_SedeGlobale
				cn.Execute(sql)

				' ValoreCambio is a Double, so the rate keeps its decimals after dividing by 100.
				' For example, 123456 gives 1234.56. It is written into the SQL with the invariant
				' culture, so its text never contains a decimal comma.
				Dim ValoreCambio As Double
				Dim C_Cambio As String
				' For currency id 1001, amounts are copied unchanged into the Euro columns. Any
				' other currency is converted using its ISO code and the rate for the slip date.
				If C_Valuta = 1001 Then
					sql = "UPDATE TempLggBusta" & NomePc
					sql = sql & vbCrLf & " SET EuroDepositi=ImportoDepositi"
					sql = sql & vbCrLf & " , EuroPrelievi=ImportoPrelievi"
					cn.Execute(sql)

				Else
					C_Cambio = F_ValutaIso(C_Valuta)
					ValoreCambio = T_Cambio(C_Cambio, BPNDataBusta.Text)
					ValoreCambio /= 100
					sql = "UPDATE TempLggBusta" & NomePc
					' The net effect is the amount times 1,000,000 divided by the raw T_Cambio
					' value. For example, a raw rate of 200000 becomes 2000, and a deposit of 300
					' gives ROUND(300*10000/2000,2) = 1500.
					sql = sql & vbCrLf & " SET EuroDepositi=ROUND(ImportoDepositi*10000/" & ValoreCambio.ToString(System.Globalization.CultureInfo.InvariantCulture) & ",2)"
					sql = sql & vbCrLf & " , EuroPrelievi=ROUND(ImportoPrelievi*10000/" & ValoreCambio.ToString(System.Globalization.CultureInfo.InvariantCulture) & ",2)"
					cn.Execute(sql)
				End If

				' First aggregation: all rows except Ordine 9 are merged per account, contact,
				' project, badge and the other key columns, whatever their description.
				sql = " INSERT INTO partitadoppia"
				sql = sql & vbCrLf & "            (NumeroTransazione"
				sql = sql & vbCrLf & "            ,IdSede"
				sql = sql & vbCrLf & "            ,Badge"
				sql = sql & vbCrLf & "            ,Correzione"
				sql = sql & vbCrLf & "            ,DataFattura"
				sql = sql & vbCrLf & "            ,DataReport"
				sql = sql & vbCrLf & "            ,DataTransazione"
				sql = sql & vbCrLf & "            ,Definito"
				sql = sql & vbCrLf & "            ,Description"
				sql = sql & vbCrLf & "            ,EuroDepositi"
				sql = sql & vbCrLf & "            ,EuroPrelievi"
				sql = sql & vbCrLf & "            ,IDContatto"
				sql = sql & vbCrLf & "            ,IDConto"
				sql = sql & vbCrLf & "            ,idgruppo"
				sql = sql & vbCrLf & "            ,idPagamento"
				sql = sql & vbCrLf & "            ,IdProgetto"
				sql = sql & vbCrLf & "            ,idprogettorendiconto"
				sql = sql & vbCrLf & "            ,IdSedeAmm"
				sql = sql & vbCrLf & "            ,IdSedeCompetenza"
				sql = sql & vbCrLf & "            ,IdValuta"
				sql = sql & vbCrLf & "            ,ImportoDepositi"
				sql = sql & vbCrLf & "            ,ImportoPrelievi"
				sql = sql & vbCrLf & "            ,NrPr"
				sql = sql & vbCrLf & "            ,NrRes"
				sql = sql & vbCrLf & "            ,Quantita"
				sql = sql & vbCrLf & "            ,Ref_Nr"
				sql = sql & vbCrLf & "            ,Spunta"
				sql = sql & vbCrLf & "            )"
				sql = sql & vbCrLf & " SELECT"
				sql = sql & vbCrLf & " NumeroTransazione"
				sql = sql & vbCrLf & "       ,IdSede"
				sql = sql & vbCrLf & "       ,Badge"
				sql = sql & vbCrLf & "       ,Correzione"
				sql = sql & vbCrLf & "       ,DataFattura"
				sql = sql & vbCrLf & "       ,DataReport"
				sql = sql & vbCrLf & "       ,DataTransazione"
				sql = sql & vbCrLf & "       ,Definito"
				' The merged lines get a fixed description made of 'Emol.' and the employee name.
				' Single quotes in the name are doubled so the SQL literal stays valid.
				sql = sql & vbCrLf & "       ,'Emol." & Replace(NomeDip, "'", "''") & "'"
				' Each group's net (deposits minus withdrawals) goes into the deposit column and
				' the withdrawal column is set to 0. For example, a 500 deposit and a 120
				' withdrawal in one group give 380. A negative net stays here until the sign
				' update below.
				sql = sql & vbCrLf & "       ,SUM(EuroDepositi- EuroPrelievi)"
				sql = sql & vbCrLf & "       ,0"
				sql = sql & vbCrLf & "       ,IDContatto"
				sql = sql & vbCrLf & "       ,IDConto"
				sql = sql & vbCrLf & "       ,idGruppo"
				sql = sql & vbCrLf & "       ,idPagamento"
				sql = sql & vbCrLf & "       ,IdProgetto"
				sql = sql & vbCrLf & "       ,IdProgettoRendiconto"
				sql = sql & vbCrLf & "       ,idSedeAmm"
				sql = sql & vbCrLf & "       ,IdSedeCompetenza"
				sql = sql & vbCrLf & "       ,IdValuta"
				sql = sql & vbCrLf & "       ,Sum(ImportoDepositi-ImportoPrelievi)"
				sql = sql & vbCrLf & "       ,0"
				sql = sql & vbCrLf & "       ,NrPr"
				sql = sql & vbCrLf & "       ,NrRes"
				sql = sql & vbCrLf & "       ,Quantita"
				sql = sql & vbCrLf & "       ,Ref_Nr"
				sql = sql & vbCrLf & "       ,Spunta"
				sql = sql & vbCrLf & " FROM"
				sql = sql & vbCrLf & " TempLggBusta" & NomePc
				sql = sql & vbCrLf & " WHERE NOT (Ordine = 9)"
				sql = sql & vbCrLf & " GROUP BY "
				sql = sql & vbCrLf & " NumeroTransazione"
				sql = sql & vbCrLf & "       ,IdSede"
				sql = sql & vbCrLf & "       ,Badge"
				sql = sql & vbCrLf & "       ,Correzione"
				sql = sql & vbCrLf & "       ,DataFattura"
				sql = sql & vbCrLf & "       ,DataReport"
				sql = sql & vbCrLf & "       ,DataTransazione"
				sql = sql & vbCrLf & "       ,Definito"
				sql = sql & vbCrLf & "       ,IDContatto"
				sql = sql & vbCrLf & "       ,IDConto"
				sql = sql & vbCrLf & "       ,idGruppo"
				sql = sql & vbCrLf & "       ,idPagamento"
				sql = sql & vbCrLf & "       ,IdProgetto"
				sql = sql & vbCrLf & "       ,IdProgettoRendiconto"
				sql = sql & vbCrLf & "       ,idSedeAmm"
				sql = sql & vbCrLf & "       ,IdSedeCompetenza"
				sql = sql & vbCrLf & "       ,IdValuta"
				sql = sql & vbCrLf & "       ,NrPr"
				sql = sql & vbCrLf & "       ,NrRes"
				sql = sql & vbCrLf & "       ,Ref_Nr"
				sql = sql & vbCrLf & "       ,Quantita"
				sql = sql & vbCrLf & "       ,Spunta"
				' Groups whose Euro and original-currency nets are both zero are dropped, so fully
				' offsetting lines never reach partitadoppia.
				sql = sql & vbCrLf & " HAVING (NOT (SUM(EuroDepositi - EuroPrelievi) = 0)) "
				sql = sql & vbCrLf & " OR  (NOT (SUM(ImportoDepositi - ImportoPrelievi) = 0))"

				cn.Execute(sql)
				' Second aggregation, only for Ordine 9 rows, with the same net and zero rules.
				' Here the description is kept.
				sql = " INSERT INTO partitadoppia"
				sql = sql & vbCrLf & "            (NumeroTransazione"
				sql = sql & vbCrLf & "            ,IdSede"
				sql = sql & vbCrLf & "            ,Badge"
				sql = sql & vbCrLf & "            ,Correzione"
				sql = sql & vbCrLf & "            ,DataFattura"
				sql = sql & vbCrLf & "            ,DataReport"
				sql = sql & vbCrLf & "            ,DataTransazione"
				sql = sql & vbCrLf & "            ,Definito"
				sql = sql & vbCrLf & "            ,Description"
				sql = sql & vbCrLf & "            ,EuroDepositi"
				sql = sql & vbCrLf & "            ,EuroPrelievi"
				sql = sql & vbCrLf & "            ,IDContatto"
				sql = sql & vbCrLf & "            ,IDConto"
				sql = sql & vbCrLf & "            ,idgruppo"
				sql = sql & vbCrLf & "            ,idPagamento"
				sql = sql & vbCrLf & "            ,IdProgetto"
				sql = sql & vbCrLf & "            ,idprogettorendiconto"
				sql = sql & vbCrLf & "            ,IdSedeAmm"
				sql = sql & vbCrLf & "            ,IdSedeCompetenza"
				sql = sql & vbCrLf & "            ,IdValuta"
				sql = sql & vbCrLf & "            ,ImportoDepositi"
				sql = sql & vbCrLf & "            ,ImportoPrelievi"
				sql = sql & vbCrLf & "            ,NrPr"
				sql = sql & vbCrLf & "            ,NrRes"
				sql = sql & vbCrLf & "            ,Quantita"
				sql = sql & vbCrLf & "            ,Ref_Nr"
				sql = sql & vbCrLf & "            ,Spunta"
				sql = sql & vbCrLf & "            )"
				sql = sql & vbCrLf & " SELECT"
				sql = sql & vbCrLf & " NumeroTransazione"
				sql = sql & vbCrLf & "       ,IdSede"
				sql = sql & vbCrLf & "       ,Badge"
				sql = sql & vbCrLf & "       ,Correzione"
				sql = sql & vbCrLf & "       ,DataFattura"
				sql = sql & vbCrLf & "       ,DataReport"
				sql = sql & vbCrLf & "       ,DataTransazione"
				sql = sql & vbCrLf & "       ,Definito"
				' The description is cut to 60 characters and is part of the grouping, so Ordine 9
				' lines with different texts stay separate entries.
				sql = sql & vbCrLf & "       , Left(Description,60)"
				sql = sql & vbCrLf & "       ,SUM(EuroDepositi- EuroPrelievi)"
				sql = sql & vbCrLf & "       ,0"
				sql = sql & vbCrLf & "       ,IDContatto"
				sql = sql & vbCrLf & "       ,IDConto"
				sql = sql & vbCrLf & "       ,idGruppo"
				sql = sql & vbCrLf & "       ,idPagamento"
				sql = sql & vbCrLf & "       ,IdProgetto"
				sql = sql & vbCrLf & "       ,IdProgettoRendiconto"
				sql = sql & vbCrLf & "       ,idSedeAmm"
				sql = sql & vbCrLf & "       ,IdSedeCompetenza"
				sql = sql & vbCrLf & "       ,IdValuta"
				sql = sql & vbCrLf & "       ,Sum(ImportoDepositi-ImportoPrelievi)"
				sql = sql & vbCrLf & "       ,0"
				sql = sql & vbCrLf & "       ,NrPr"
				sql = sql & vbCrLf & "       ,NrRes"
				sql = sql & vbCrLf & "       ,Quantita"
				sql = sql & vbCrLf & "       ,Ref_Nr"
				sql = sql & vbCrLf & "       ,Spunta"
				sql = sql & vbCrLf & " FROM"
				sql = sql & vbCrLf & " TempLggBusta" & NomePc
				sql = sql & vbCrLf & " WHERE  (Ordine = 9)"
				sql = sql & vbCrLf & " GROUP BY "
				sql = sql & vbCrLf & " NumeroTransazione"
				sql = sql & vbCrLf & "       ,IdSede"
				sql = sql & vbCrLf & "       ,Badge"
				sql = sql & vbCrLf & "       ,Correzione"
				sql = sql & vbCrLf & "       ,DataFattura"
				sql = sql & vbCrLf & "       ,DataReport"
				sql = sql & vbCrLf & "       ,DataTransazione"
				sql = sql & vbCrLf & "       ,Definito"
				sql = sql & vbCrLf & "       ,Left(Description,60)"
				sql = sql & vbCrLf & "       ,IDContatto"
				sql = sql & vbCrLf & "       ,IDConto"
				sql = sql & vbCrLf & "       ,idGruppo"
				sql = sql & vbCrLf & "       ,idPagamento"
				sql = sql & vbCrLf & "       ,IdProgetto"
				sql = sql & vbCrLf & "       ,IdProgettoRendiconto"
				sql = sql & vbCrLf & "       ,idSedeAmm"
				sql = sql & vbCrLf & "       ,IdSedeCompetenza"
				sql = sql & vbCrLf & "       ,IdValuta"
				sql = sql & vbCrLf & "       ,NrPr"
				sql = sql & vbCrLf & "       ,NrRes"
				sql = sql & vbCrLf & "       ,Ref_Nr"
				sql = sql & vbCrLf & "       ,Quantita"
				sql = sql & vbCrLf & "       ,Spunta"
				sql = sql & vbCrLf & " HAVING (NOT (SUM(EuroDepositi - EuroPrelievi) = 0)) "
				sql = sql & vbCrLf & " OR  (NOT (SUM(ImportoDepositi - ImportoPrelievi) = 0))"

				cn.Execute(sql)

				' Moves negative nets to the withdrawal side. For example, ImportoDepositi -380
				' becomes ImportoPrelievi 380 with ImportoDepositi 0, and the Euro pair is flipped
				' in the same row. The test looks only at ImportoDepositi, and only rows with this
				' number and site change.
				sql = "Update Partitadoppia set EuroPrelievi=Eurodepositi*-1, Eurodepositi=0,ImportoPrelievi=ImportoDepositi*-1, ImportoDepositi=0"
				sql = sql & vbCrLf & " WHERE NumeroTransazione= " & NumeroTransazione
				sql = sql & vbCrLf & " AND IdSede=" & Id_SedeGlobale
				sql = sql & vbCrLf & " AND ImportoDepositi<0"
				cn.Execute(sql)
				' Error trapping is restored, so failures in the follow-up updates are reported
				' and logged through L1.
				On Error GoTo L1
				' The follow-up routines all work on the rows just written, identified by
				' transaction number and site. They must run after the inserts and the sign
				' update.
				P_AggiornaLoco(NumeroTransazione, Id_SedeGlobale)

				P_AggiornaNrPr(NumeroTransazione, Id_SedeGlobale)
				AggiornaScadenziari(NumeroTransazione, Id_SedeGlobale, False)

				' The two difference checks run last, on the finished partitadoppia rows of this
				' transaction.
				CheckDifferenceReportNTransazione(NumeroTransazione, Id_SedeGlobale)
				CheckDifferenceNTransazione(NumeroTransazione, Id_SedeGlobale)

				Me.Cursor = Cursors.Default
				Nrmov.Text = NumeroTransazione

				' Stores the slip itself: every temporary row, including the Ordine 9 ones, is
				' copied unaggregated, with the description cut to 60 characters.
				sql = " INSERT INTO BustePaga2024"
				sql = sql & vbCrLf & "             (NumeroTransazione"
				sql = sql & vbCrLf & "             ,IdSede"
				sql = sql & vbCrLf & "             ,IdProg"
				sql = sql & vbCrLf & "             ,IdTipoR"
				sql = sql & vbCrLf & "             ,IdStato"
				sql = sql & vbCrLf & "             ,Ordine"
				sql = sql & vbCrLf & "             ,DataTransazione"
				sql = sql & vbCrLf & "             ,DataReport"
				sql = sql & vbCrLf & "             ,DataFattura"
				sql = sql & vbCrLf & "             ,IDConto"
				sql = sql & vbCrLf & "             ,IDContoCp"
				sql = sql & vbCrLf & "             ,IdProgetto"
				sql = sql & vbCrLf & "             ,IDContatto"
				sql = sql & vbCrLf & "             ,IdProgettoRendiconto"
				sql = sql & vbCrLf & "             ,Badge"
				sql = sql & vbCrLf & "             ,IdValuta"
				sql = sql & vbCrLf & "             ,idGruppo"
				sql = sql & vbCrLf & "             ,IdSedeCompetenza"
				sql = sql & vbCrLf & "             ,idSedeAmm"
				sql = sql & vbCrLf & "             ,idPagamento"
				sql = sql & vbCrLf & "             ,Description"
				sql = sql & vbCrLf & "             ,Ref_Nr"
				sql = sql & vbCrLf & "             ,ImportoDepositi"
				sql = sql & vbCrLf & "             ,ImportoPrelievi"
				sql = sql & vbCrLf & "             ,EuroDepositi"
				sql = sql & vbCrLf & "             ,EuroPrelievi"
				sql = sql & vbCrLf & "             ,PercOneri"
				sql = sql & vbCrLf & "             ,Dare"
				sql = sql & vbCrLf & "             ,Avere"
				sql = sql & vbCrLf & "             ,Differenza"
				sql = sql & vbCrLf & "             ,TassoCambio"
				sql = sql & vbCrLf & "             ,Spunta"
				sql = sql & vbCrLf & "             ,Correzione"
				sql = sql & vbCrLf & "             ,Definito"
				sql = sql & vbCrLf & "             ,QuotaOng"
				sql = sql & vbCrLf & "             ,NrRes"
				sql = sql & vbCrLf & "             ,Quantita"
				sql = sql & vbCrLf & "             ,Prezzo"
				sql = sql & vbCrLf & "             , Seleziona "
				sql = sql & vbCrLf & "             , Acconti  "
				sql = sql & vbCrLf & "             , Pagamento "
				sql = sql & vbCrLf & "             ,NrPr)"
				sql = sql & vbCrLf & "  SELECT "
				sql = sql & vbCrLf & "        NumeroTransazione"
				sql = sql & vbCrLf & "        ,IdSede"
				sql = sql & vbCrLf & "        ,IdProg"
				sql = sql & vbCrLf & "        ,IdTipoR"
				sql = sql & vbCrLf & "        ,IdStato"
				sql = sql & vbCrLf & "        ,Ordine"
				sql = sql & vbCrLf & "        ,DataTransazione"
				sql = sql & vbCrLf & "        ,DataReport"
				sql = sql & vbCrLf & "        ,DataFattura"
				sql = sql & vbCrLf & "        ,IDConto"
				sql = sql & vbCrLf & "        ,IDContoCp"
				sql = sql & vbCrLf & "        ,IdProgetto"
				sql = sql & vbCrLf & "        ,IDContatto"
				sql = sql & vbCrLf & "        ,IdProgettoRendiconto"
				sql = sql & vbCrLf & "        ,Badge"
				sql = sql & vbCrLf & "        ,IdValuta"
				sql = sql & vbCrLf & "        ,idGruppo"
				sql = sql & vbCrLf & "        ,IdSedeCompetenza"
				sql = sql & vbCrLf & "        ,idSedeAmm"
				sql = sql & vbCrLf & "        ,idPagamento"
				sql = sql & vbCrLf & "        ,Left(Description,60)"
				sql = sql & vbCrLf & "        ,Ref_Nr"
				sql = sql & vbCrLf & "        ,ImportoDepositi"
				sql = sql & vbCrLf & "        ,ImportoPrelievi"
				sql = sql & vbCrLf & "        ,EuroDepositi"
				sql = sql & vbCrLf & "        ,EuroPrelievi"
				sql = sql & vbCrLf & "        ,PercOneri"
				sql = sql & vbCrLf & "        ,Dare"
				sql = sql & vbCrLf & "        ,Avere"
				sql = sql & vbCrLf & "        ,Differenza"
				sql = sql & vbCrLf & "        ,TassoCambio"
				sql = sql & vbCrLf & "        ,Spunta"
				sql = sql & vbCrLf & "        ,Correzione"
				sql = sql & vbCrLf & "        ,Definito"
				sql = sql & vbCrLf & "        ,QuotaOng"
				sql = sql & vbCrLf & "        ,NrRes"
				sql = sql & vbCrLf & "        ,Quantita"
				sql = sql & vbCrLf & "        ,Prezzo"
				' Seleziona, Acconti and Pagamento are always stored as 0 for new slips.
				sql = sql & vbCrLf & "        , 0 "
				sql = sql & vbCrLf & "        , 0 "
				sql = sql & vbCrLf & "        , 0 "
				sql = sql & vbCrLf & "        ,NrPr"
				sql = sql & vbCrLf & "    FROM"
				sql = sql & vbCrLf & "  TempLggBusta" & NomePc
				' Rows are inserted in the order Ordine, IdTipoR, IdProg, which keeps the grid's
				' line order.
				sql = sql & vbCrLf & "  ORDER BY"
				sql = sql & vbCrLf & "        Ordine"
				sql = sql & vbCrLf & "        ,IdTipoR"
				sql = sql & vbCrLf & "        ,IdProg"
				On Error GoTo L1
				cn.Execute(sql)

				' The debit total is reset with comma-decimal text. On the next click, IsNt
				' decides whether this counts as empty.
				BPNDare.Text = "0,00"
			End If
' Common exit, reached after posting and also after the grid-count branch. The form is reset in
' both cases.
L0:
			Me.Cursor = Cursors.Default
			' The transaction number is stored in shared variables only when the field holds one,
			' so the split step can reopen this transaction. The button caption shows the number
			' either way.
			If Not IsNothing.IsNt(Nrmov.Text) Then
				Sede_PassaggioRipartita = Id_SedeGlobale
				N_transizioneRipartita = Nrmov.Text
			End If
			Button3.Text = "Ripartisci " & Nrmov.Text
			' BPNAzzera clears the form, InizializzaBusta prepares a new slip, and BPNRidimensiona
			' lays out the controls again, in that order.
			BPNAzzera()
			InizializzaBusta()
			BPNRidimensiona()
			' Deletes every partitadoppia row, not only this transaction's, that lacks a
			' transaction date, report date or number. This cleans up partial inserts left by
			' errors skipped under Resume Next.
			sql = "Delete from Partitadoppia where datatransazione Is NULL Or datareport Is null Or numerotransazione Is null"
			cn.Execute(sql)

			Exit Sub
' Error handler: shows the message and saves the last SQL text with SalvaInTxtComando. This SQL
' may not belong to the statement that failed if no SQL was built since.
L1:
			MsgBox(Err.Description)
			SalvaInTxtComando(sql)
			' Resume Next continues with the statement after the one that failed, so the rest of
			' the posting still runs after an error is reported.
			Resume Next
			Resume L0
		End If

	End Sub


End Class
