' Saves a corrected payslip into the ledger when the save button is clicked: the form fields and
' dates are checked, the lines and balance are refreshed, and the rows of the per-machine work
' table, TempLggBusta followed by NomePc, are written to PartitaDoppia and BustePaga2024. The work
' table is the shared state that every step reads. Rows with a contact and Ordine 0 feed a single
' 'Emol.' contact line. Rows with Ordine 9 keep their own description, and the remaining rows are
' netted under the 'Emol.' description. The ledger rows of the transaction are rewritten in a
' fixed order: convert amounts, update the contact line, delete the other lines, insert the
' grouped lines, flip negative amounts, then run the follow-up routines.
Partial Class BustePagaHQCorr
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Handles the save button. A failed check only moves focus or shows a message and leaves the
	''' form open. Once past the date checks, control normally ends at label 0 or label 2, and both
	''' of them close the form.
	''' </summary>
	Private Sub BPNCommand1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPNCommand1.Click

		' Compares C_TipoAnagrafica with C_TipoAnagraficaNew. A difference only produces this
		' warning, and validation goes on afterwards.
		If Not C_TipoAnagrafica = C_TipoAnagraficaNew Then
			MsgBox("E' cambiata la struttura della busta paga!!!!", MsgBoxStyle.OKCancel)
		End If

		' The checks run in order, and the first one where IsNt is True decides which control gets
		' focus; the remaining checks and the save are skipped. An empty BPNDare and a missing
		' C_Contatto both send focus to the employee field.
		If IsNt(BPNDare.Text) = True Then
			BPNDipendente.Focus()
		ElseIf IsNt(C_Contatto) = True Then
			BPNDipendente.Focus()
		ElseIf IsNt(BPNData.Text) = True Then
			BPNData.Focus()
		ElseIf IsNt(BPNDataBusta.Text) = True Then
			BPNDataBusta.Focus()
		ElseIf IsNt(C_ProgettoRendiconto) = True Then
			BPNDcProgetto.Focus()
		ElseIf IsNt(C_SedeCompetenza) = True Then
			BPNComboSede.Focus()
		ElseIf IsNt(C_SedeAmm) = True Then
			BPNField.Focus()
		ElseIf IsNt(C_Valuta) = True Then
			BPNDcValuta.Focus()
		ElseIf Not IsNt(BPNSaldo.Text) = True Then
			MsgBox(S_WrongBalance(), 0 + 0 + 0)
		Else
			' While the dates are checked, errors go to label 1. That handler shows and logs the
			' error and then resumes at the next statement.
			On Error GoTo 1

			' A posting date that is not a date only gets focus, with no message, unlike the
			' payslip date below.
			If Not (IsDate(BPNData.Text)) Then
				BPNData.Focus()
				Exit Sub
			End If

			If Not (IsDate(BPNDataBusta.Text)) Then
				MsgBox(S_WrongDate(), 16)
				BPNDataBusta.Focus()
				Exit Sub
			End If
			' ControllaDate judges both dates together against the reporting project and
			' Id_SedeGlobale. A False result stops the save with focus on the posting date.
			If ControllaDate(CDate(BPNData.Text), CDate(BPNDataBusta.Text), C_ProgettoRendiconto, Id_SedeGlobale) = False Then
				MsgBox(S_WrongDate(), 16)
				BPNData.Focus()
				Exit Sub
			End If

			' From here until the ledger lines are inserted, errors go to label 2, which closes
			' the form.
			On Error GoTo 2

			' The order is: refresh the lines, recalculate the balance, check the project, then
			' optionally spread. BPNRipartisci runs only after the project check has passed.
			Call AggiornaBLines()

			Call BPNCalcola_balance()

			If Not F_CheckProgetto Then
				S_MancaProgettoBL()
				Exit Sub

			End If

			If Ripartisci = True Then
				BPNRipartisci()

			End If


			' Any work-table row whose account is not listed in ContiBadge loses its Badge. As a
			' result, only accounts in ContiBadge carry a badge into PartitaDoppia and
			' BustePaga2024.
			sql = "UPDATE TempLggBusta" & NomePc
			sql = sql & vbCrLf & "SET Badge=NULL"
			sql = sql & vbCrLf & "WHERE NOT EXISTS (SELECT IdConto FROM ContiBadge Where IdConto = TempLggBusta" & NomePc & ".IdConto)"
			cn.Execute(sql)


			' Errors are ignored here so that an empty grid, where row 0 does not exist, does not
			' stop the save.
			On Error Resume Next
			DGBustaPaga.Rows(0).Selected = True

			' When IsNt holds for the row count, only the grid's scroll position and current row
			' are stored in PosStart1 and PosDgv1, and nothing is written; control then falls to
			' label 0, which closes the form. PosDgv1 is set to 0 first so that it stays 0 if
			' reading CurrentRow fails.
			If IsNt(DGBustaPaga.Rows.Count) Then
				On Error Resume Next
				PosStart1 = DGBustaPaga.FirstDisplayedScrollingRowIndex
				PosDgv1 = 0
				PosDgv1 = DGBustaPaga.CurrentRow.Index

			Else
				On Error GoTo 2
				' N_transizione is the transaction number used by every write below. NumTranz is
				' the copy used for the work table and for the Nrmov display.
				Dim NumTranz As Double = N_transizione
				Nrmov.Text = NumTranz


				' Stamps every row of the work table with the transaction and the site. This lets
				' the INSERT ... SELECT statements below carry both values into PartitaDoppia and
				' BustePaga2024 without joins.
				sql = "UPDATE TempLggBusta" & NomePc & " "
				sql = sql & vbCrLf & " SET NumeroTransazione =" & NumTranz
				sql = sql & vbCrLf & " , IdSede =" & Sede_Passaggio
				cn.Execute(sql)
				' When C_Valuta is 1001, the Euro columns are copied unchanged from the amount
				' columns. For any other currency they are converted with the rate read below.
				If C_Valuta = 1001 Then
					sql = "UPDATE TempLggBusta" & NomePc
					sql = sql & vbCrLf & " SET EuroDepositi=ImportoDepositi"
					sql = sql & vbCrLf & " , EuroPrelievi=ImportoPrelievi"

					cn.Execute(sql)

				Else
					' CMat is a Double, so the rate keeps its decimals after dividing by 100, and its
					' text in the SQL is written with the invariant culture, without a decimal comma.
					' For example, 110000 from T_Cambio gives 1100, and 550.00 becomes
					' ROUND(550*10000/1100,2) = 5000.00. CMat must not be zero, or the statement fails.
					Dim CMat As Double
					CMat = T_Cambio(ValutaIdeale.F_ValutaIso(C_Valuta), BPNDataBusta.Text)
					CMat = CMat / 100
					' Raising error 11 while handler 2 is active stops the save before the Euro
					' columns are filled.
					If CMat = 0 Then Err.Raise(11)

					sql = "UPDATE TempLggBusta" & NomePc
					sql = sql & vbCrLf & " SET EuroDepositi=ROUND(ImportoDepositi*10000/" & CMat.ToString(System.Globalization.CultureInfo.InvariantCulture) & ",2)"
					sql = sql & vbCrLf & " , EuroPrelievi=ROUND(ImportoPrelievi*10000/" & CMat.ToString(System.Globalization.CultureInfo.InvariantCulture) & ",2)"
					cn.Execute(sql)
				End If
				' Opens this transaction's existing 'Emol' contact lines, lowest IdTransazione
				' first, as an updatable keyset with pessimistic locks. It uses the shared
				' ModuliUniversali.rrcd4 object, which label 2 closes by that name.
				sql = " SELECT * FROM  PartitaDoppia"
				sql = sql & vbCrLf & "WHERE"
				sql = sql & vbCrLf & " NumeroTransazione =" & N_transizione
				sql = sql & vbCrLf & " AND IdSede=" & Sede_Passaggio
				sql = sql & vbCrLf & " AND IdContatto > 0"
				sql = sql & vbCrLf & " AND Description like 'Emol%'"
				sql = sql & vbCrLf & " ORDER BY IdTransazione"
				Dim rrcd4 As ADODB.Recordset
				rrcd4 = ModuliUniversali.rrcd4
				rrcd4.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
				' This is the source of the contact line: work-table rows that have a contact and
				' Ordine 0.
				sql = "SELECT * FROM"
				sql = sql & vbCrLf & " TempLggBusta" & NomePc
				sql = sql & vbCrLf & " WHERE IdContatto > 0"
				sql = sql & vbCrLf & " AND Ordine = 0"
				rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
				' Only the first matching work-table row is copied. If the transaction already has
				' an 'Emol' contact line, the one with the lowest IdTransazione is overwritten in
				' place; otherwise a new record is added. A null source field leaves the target's
				' value as it was.
				If Not rrcd0.EOF Then
					If rrcd4.EOF Then
						rrcd4.AddNew()
					End If


					If Not IsDBNull(rrcd0.Fields("NumeroTransazione").Value) Then
						rrcd4.Fields("NumeroTransazione").Value = rrcd0.Fields("NumeroTransazione").Value
					End If


					If Not IsDBNull(rrcd0.Fields("IdSede").Value) Then
						rrcd4.Fields("IdSede").Value = rrcd0.Fields("IdSede").Value
					End If


					If Not IsDBNull(rrcd0.Fields("Badge").Value) Then
						rrcd4.Fields("Badge").Value = rrcd0.Fields("Badge").Value
					End If


					If Not IsDBNull(rrcd0.Fields("Correzione").Value) Then
						rrcd4.Fields("Correzione").Value = rrcd0.Fields("Correzione").Value
					End If


					If Not IsDBNull(rrcd0.Fields("DataFattura").Value) Then
						rrcd4.Fields("DataFattura").Value = rrcd0.Fields("DataFattura").Value
					End If


					If Not IsDBNull(rrcd0.Fields("DataReport").Value) Then
						rrcd4.Fields("DataReport").Value = rrcd0.Fields("DataReport").Value
					End If


					If Not IsDBNull(rrcd0.Fields("DataTransazione").Value) Then
						rrcd4.Fields("DataTransazione").Value = rrcd0.Fields("DataTransazione").Value
					End If


					If Not IsDBNull(rrcd0.Fields("Definito").Value) Then
						rrcd4.Fields("Definito").Value = rrcd0.Fields("Definito").Value
					End If


					' Description is rebuilt from NomeDip rather than copied. Because of this, the
					' second DELETE below, which keeps only contact lines starting with 'Emol',
					' preserves this row.
					If Not IsDBNull(NomeDip) Then
						rrcd4.Fields("Description").Value = "Emol." & NomeDip
					End If


					If Not IsDBNull(rrcd0.Fields("EuroDepositi").Value) Then
						rrcd4.Fields("EuroDepositi").Value = rrcd0.Fields("EuroDepositi").Value
					End If


					If Not IsDBNull(rrcd0.Fields("EuroPrelievi").Value) Then
						rrcd4.Fields("EuroPrelievi").Value = rrcd0.Fields("EuroPrelievi").Value
					End If


					If Not IsDBNull(rrcd0.Fields("IDContatto").Value) Then
						rrcd4.Fields("IDContatto").Value = rrcd0.Fields("IDContatto").Value
					End If


					If Not IsDBNull(rrcd0.Fields("IDConto").Value) Then
						rrcd4.Fields("IDConto").Value = rrcd0.Fields("IDConto").Value
					End If


					If Not IsDBNull(rrcd0.Fields("idGruppo").Value) Then
						rrcd4.Fields("idgruppo").Value = rrcd0.Fields("idGruppo").Value
					End If


					If Not IsDBNull(rrcd0.Fields("idPagamento").Value) Then
						rrcd4.Fields("idPagamento").Value = rrcd0.Fields("idPagamento").Value
					End If


					If Not IsDBNull(rrcd0.Fields("IdProgetto").Value) Then
						rrcd4.Fields("IdProgetto").Value = rrcd0.Fields("IdProgetto").Value
					End If


					If Not IsDBNull(rrcd0.Fields("IdProgettoRendiconto").Value) Then
						rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields("IdProgettoRendiconto").Value
					End If


					If Not IsDBNull(rrcd0.Fields("idSedeAmm").Value) Then
						rrcd4.Fields("IdSedeAmm").Value = rrcd0.Fields("idSedeAmm").Value
					End If


					If Not IsDBNull(rrcd0.Fields("IdSedeCompetenza").Value) Then
						rrcd4.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
					End If


					If Not IsDBNull(rrcd0.Fields("IdValuta").Value) Then
						rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
					End If


					If Not IsDBNull(rrcd0.Fields("ImportoDepositi").Value) Then
						rrcd4.Fields("ImportoDepositi").Value = rrcd0.Fields("ImportoDepositi").Value
					End If


					If Not IsDBNull(rrcd0.Fields("ImportoPrelievi").Value) Then
						rrcd4.Fields("ImportoPrelievi").Value = rrcd0.Fields("ImportoPrelievi").Value
					End If


					If Not IsDBNull(rrcd0.Fields("NrPr").Value) Then
						rrcd4.Fields("NrPr").Value = rrcd0.Fields("NrPr").Value
					End If


					If Not IsDBNull(rrcd0.Fields("NrRes").Value) Then
						rrcd4.Fields("NrRes").Value = rrcd0.Fields("NrRes").Value
					End If


					If Not IsDBNull(rrcd0.Fields("Quantita").Value) Then
						rrcd4.Fields("Quantita").Value = rrcd0.Fields("Quantita").Value
					End If


					If Not IsDBNull(rrcd0.Fields("Ref_Nr").Value) Then
						rrcd4.Fields("Ref_Nr").Value = rrcd0.Fields("Ref_Nr").Value
					End If


					If Not IsDBNull(rrcd0.Fields("Spunta").Value) Then
						rrcd4.Fields("Spunta").Value = rrcd0.Fields("Spunta").Value
					End If

					' Writes the copied or new contact line before both recordsets are closed.
					rrcd4.Update()

				End If
				rrcd0.Close()
				rrcd4.Close()
				' Only the local reference is released. The shared ModuliUniversali.rrcd4 object
				' is closed but stays assigned.
				rrcd4 = Nothing

				' Errors are ignored for the two deletes, so a failure in either one still lets
				' the inserts run.
				On Error Resume Next
				' The first delete removes this transaction's lines without a contact. The second
				' removes contact lines whose description does not start with 'Emol'. After both,
				' only the 'Emol' contact lines remain, including the one just written.
				sql = " DELETE FROM  PartitaDoppia"
				sql = sql & vbCrLf & "WHERE"
				sql = sql & vbCrLf & " NumeroTransazione =" & N_transizione
				sql = sql & vbCrLf & " AND IdSede=" & Sede_Passaggio
				sql = sql & vbCrLf & " AND NOT IdContatto > 0"
				cn.Execute(sql)
				sql = " DELETE FROM  PartitaDoppia"
				sql = sql & vbCrLf & "WHERE"
				sql = sql & vbCrLf & " NumeroTransazione =" & N_transizione
				sql = sql & vbCrLf & " AND IdSede=" & Sede_Passaggio
				sql = sql & vbCrLf & " AND NOT  ( Description like 'Emol%') and (IdContatto > 0)"
				' SalvaInTxtComando records the statement text before it is executed.
				SalvaInTxtComando(sql)
				cn.Execute(sql)
				' Rebuilds the ordinary lines from work rows whose Ordine is neither 0 nor 9,
				' grouped on every descriptive column. The net amount goes into the deposit
				' columns and withdrawals are set to 0. For example, 100 deposited and 30
				' withdrawn on the same group gives one line of 70, while a group of 50 in and 50
				' out is dropped by the HAVING clause.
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
				' Quotes in NomeDip are doubled so the name can sit inside the SQL string literal.
				sql = sql & vbCrLf & "       ,'Emol." & Replace(NomeDip, "'", "''") & "'"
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
				sql = sql & vbCrLf & " WHERE NOT Ordine = 0"
				sql = sql & vbCrLf & " AND NOT (Ordine = 9)"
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
				sql = sql & vbCrLf & " HAVING (NOT (SUM(EuroDepositi - EuroPrelievi) = 0)) "
				sql = sql & vbCrLf & " OR  (NOT (SUM(ImportoDepositi - ImportoPrelievi) = 0))"
				' From here, errors go to label 1, which shows and logs the error and resumes with
				' the following statement. This means the remaining writes still run after a
				' failure.
				On Error GoTo 1
				cn.Execute(sql)

				' Ordine 9 rows are inserted separately and keep their own description, cut to 60
				' characters. Because GROUP BY uses the cut text, rows whose first 60 characters
				' match are merged. The netting and the zero filter follow the previous insert.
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
				sql = sql & vbCrLf & "       ,Left(Description,60)"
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
				sql = sql & vbCrLf & "WHERE NOT Ordine = 0"
				sql = sql & vbCrLf & " AND  (Ordine = 9)"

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

				On Error GoTo 1
				cn.Execute(sql)
				' Turns negative net deposits into positive withdrawals. For example, a line with
				' ImportoDepositi -40 and EuroDepositi -40 becomes 40 in both withdrawal columns
				' and 0 in both deposit columns. Only ImportoDepositi decides which lines flip,
				' and the Euro pair moves along with it.
				sql = "Update Partitadoppia set EuroPrelievi=Eurodepositi*-1, Eurodepositi=0,ImportoPrelievi=ImportoDepositi*-1, ImportoDepositi=0"
				sql = sql & vbCrLf & " WHERE NumeroTransazione= " & N_transizione
				sql = sql & vbCrLf & " AND IdSede=" & Sede_Passaggio
				sql = sql & vbCrLf & " AND ImportoDepositi<0"
				cn.Execute(sql)

				' These routines run only after all ledger lines for N_transizione and
				' Sede_Passaggio exist, and they run in this order.
				P_AggiornaLoco(N_transizione, Sede_Passaggio)

				P_AggiornaNrPr(N_transizione, Sede_Passaggio)
				AggiornaScadenziari(N_transizione, Sede_Passaggio, False)

				CheckDifferenceReportNTransazione(N_transizione, Sede_Passaggio)
				CheckDifferenceNTransazione(N_transizione, Sede_Passaggio)

				Me.Cursor = System.Windows.Forms.Cursors.Default

				Nrmov.Text = NumTranz

				' BustePaga2024 gets a full copy of the work table, replacing any earlier copy for
				' this transaction. Every row was stamped with N_transizione above. Unlike
				' PartitaDoppia, the rows are not grouped, Seleziona is set to 0, and Description
				' is cut to 60 characters.
				sql = " DELETE FROM  BustePaga2024"
				sql = sql & vbCrLf & "WHERE"
				sql = sql & vbCrLf & " NumeroTransazione =" & N_transizione
				sql = sql & vbCrLf & " AND IdSede=" & Sede_Passaggio
				cn.Execute(sql)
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
				sql = sql & vbCrLf & "             , Pagamento  "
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
				sql = sql & vbCrLf & "        ,0 "
				sql = sql & vbCrLf & "        , Acconti  "
				sql = sql & vbCrLf & "        , Pagamento  "
				sql = sql & vbCrLf & "        ,NrPr"
				sql = sql & vbCrLf & "    FROM"
				sql = sql & vbCrLf & "  TempLggBusta" & NomePc
				sql = sql & vbCrLf & "  ORDER BY"
				sql = sql & vbCrLf & "        Ordine"
				sql = sql & vbCrLf & "        ,IdTipoR"
				sql = sql & vbCrLf & "        ,IdProg"


				On Error GoTo 1
				cn.Execute(sql)

				' Clears the debit total display once the payslip has been written.
				BPNDare.Text = "0,00"
			End If
0:
			' This is the common exit. It restores the cursor, then deletes every PartitaDoppia
			' row that lacks a transaction date, report date or transaction number, in the whole
			' table and not only in this transaction. Finally it closes the form.
			Me.Cursor = System.Windows.Forms.Cursors.Default
			sql = "Delete from Partitadoppia where datatransazione Is NULL Or datareport Is null Or numerotransazione Is null"
			cn.Execute(sql)
			Me.Close()
			Exit Sub
1:
			' Label 1 shows the error, logs the last SQL text, and continues after the failing
			' statement.
			MsgBox(Err.Description)
			SalvaInTxtComando(sql)
			Resume Next
			Resume 0
2:
			' A failure before the ledger lines are rewritten shows the error, logs sql and
			' closes the form without touching PartitaDoppia further.
			MsgBox(Err.Description)
			SalvaInTxtComando(sql)
			' Each recordset is closed only if it is open, because the error can arrive before
			' either one was opened or after it was closed.
			If ModuliUniversali.rrcd4.State <> ADODB.ObjectStateEnum.adStateClosed Then ModuliUniversali.rrcd4.Close()
			If rrcd0.State <> ADODB.ObjectStateEnum.adStateClosed Then rrcd0.Close()
			Me.Cursor = System.Windows.Forms.Cursors.Default
			Me.Close()
			Exit Sub
		End If

	End Sub

End Class
