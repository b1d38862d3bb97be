' Builds and opens the recordset behind a ledger report. A single SQL statement lists each posting
' of the chosen accounting table within a date range, with its account, project, funder, site and
' currency details, and can be preceded by carry-forward totals of earlier postings for each
' account. The query text is built up in the shared Ssql variable. Shared filter values and
' Raggruppa flags control which conditions, grouping columns and sort keys it gets. The result is
' opened into rrcd1 on cn, and callers check ErrOpen afterwards to see whether the open failed.
Partial Module MastriXLS

	''' <summary>
	''' DataComodo is ByRef, so the caller sees any adjustment made to it below. The shared
	''' ContoInizio and ContoFine can also be defaulted or swapped here, and those changes stay
	''' after the call.
	''' </summary>
	Sub Elabora_Mastri(ByRef DataComodo As DateTime, ByRef DateStart As DateTime, ByRef DateEnd As DateTime, ByRef Excl As Boolean)
		' SI is only the True value that the ORDER BY branches compare the Raggruppa flags
		' against.
		Dim SI As Boolean = True
		' With no accounting table name set, the query reads from Partitadoppia. The name is put
		' straight into both FROM clauses.
		If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
		Ssql = ""
		Ssql = " SELECT  "
		Ssql &= vbCrLf & " gruppicoge.Category,"
		Ssql &= vbCrLf & " gruppicoge.Number, "
		Ssql &= vbCrLf & " gruppicoge.Number1, "
		Ssql &= vbCrLf & " gruppicoge.BudgetItem,"

		Ssql &= vbCrLf & " gruppicoge.Gruppi, "
		Ssql &= vbCrLf & " gruppicoge.Sottogruppi,"
		Ssql &= vbCrLf & " gruppicoge.Dettagli, "
		Ssql &= vbCrLf & " P.DataTransazione, "
		Ssql &= vbCrLf & " P.DataReport, "
		Ssql &= vbCrLf & " P.NumeroTransazione,"
		Ssql &= vbCrLf & " P.Description, "
		Ssql &= vbCrLf & " P.Ref_Nr, "
		Ssql &= vbCrLf & " Valute.Descrizione, "
		Ssql &= vbCrLf & " P.ImportoDepositi,"
		Ssql &= vbCrLf & " P.ImportoPrelievi,"
		Ssql &= vbCrLf & " P.EuroDepositi,"
		Ssql &= vbCrLf & " P.EuroPrelievi, "
		' Spunta is cast to Bit so that the column has a boolean type in the recordset.
		Ssql &= vbCrLf & " cast(P.Spunta as Bit) as Spunta, "
		Ssql &= vbCrLf & " progetti.TitoloBreve,"
		Ssql &= vbCrLf & " F.Finanziatore,"
		Ssql &= vbCrLf & " elencosedi.Città ,"
		Ssql &= vbCrLf & " P.Idprogettorendiconto, "
		Ssql &= vbCrLf & " P.Idsedecompetenza,  "
		Ssql &= vbCrLf & " P.IdsedeAmm,  "
		Ssql &= vbCrLf & " P.SezIva,"
		Ssql &= vbCrLf & " P.TipoIva, "
		Ssql &= vbCrLf & " P.NumeroFattura,"
		Ssql &= vbCrLf & " P.NumerofatturaAcquisto, "
		Ssql &= vbCrLf & " P.DataFattura,"
		Ssql &= vbCrLf & " gruppicoge.idgruppi"
		' The second elencosedi join, aliased B, supplies the administrative site's city, while
		' the unaliased join gives the competence site's city.
		Ssql &= vbCrLf & ", B.città as SedeAmministrativa"
		Ssql &= vbCrLf & ", P.idsede"
		Ssql &= vbCrLf & ", P.idtransazione"

		Ssql &= vbCrLf & " FROM "
		Ssql &= vbCrLf & " gruppicoge "
		Ssql &= vbCrLf & " INNER JOIN " & NomeContabilità & " AS P"
		Ssql &= vbCrLf & " ON gruppicoge.IDGruppo = P.idgruppo "

		Ssql &= vbCrLf & " left JOIN progetti  ON P.idprogettorendiconto = progetti.ID "

		Ssql &= vbCrLf & " left JOIN  finanziatore  F ON progetti.idFinanziatore = F.idFinanziatore "

		Ssql &= vbCrLf & " left JOIN elencosedi  ON P.IdSedeCompetenza = elencosedi.IdSede"
		Ssql &= vbCrLf & " INNER JOIN valute ON P.IDValuta = valute.id "
		Ssql &= vbCrLf & " left JOIN elencosedi as B ON P.IdSedeAmm = B.IdSede "
		Ssql &= vbCrLf & " WHERE"

		' Both ends of the range are inclusive because of BETWEEN. The date literals come from
		' StringaData.
		Ssql &= vbCrLf & " (P.DataTransazione BETWEEN " & StringaData(DateStart)
		Ssql &= vbCrLf & " AND " & StringaData(DateEnd) & ")"

		If IsNt(ContoInizio) = False Then
			' An account start given without an end filters on that single account. Start and end
			' are then swapped if out of order so that BETWEEN gets an ascending range, with
			' ApriDbSede.Stringa as the temporary holder. For example, start "B" and end "A"
			' become "A" to "B".
			If IsNt(ContoFine) Then ContoFine = ContoInizio
			ApriDbSede.Stringa = ContoInizio
			If ContoInizio > ContoFine Then
				ContoInizio = ContoFine
				ContoFine = ApriDbSede.Stringa
			End If
			Ssql &= vbCrLf & " AND "
			' Single quotes are doubled so that an account code containing an apostrophe stays
			' inside the N'' literal.
			Ssql &= vbCrLf & " (gruppicoge.BudgetItem BETWEEN N'" & Replace(ContoInizio, "'", "''") & "'"
			Ssql &= vbCrLf & " AND N'" & Replace(ContoFine, "'", "''") & "'"
			Ssql &= vbCrLf & " ) "
		End If

		' The project, site and currency ids are appended as bare numbers without quotes.
		If IsNt(Id_Progetto) = False Then
			Ssql &= vbCrLf & " AND "
			Ssql &= vbCrLf & " (P.Idprogettorendiconto = "
			Ssql &= Id_Progetto
			Ssql &= vbCrLf & ") "
		End If

		' A site filter keeps postings where that site is either the competence site or the
		' administrative site.
		If IsNt(Id_sede) = False Then
			Ssql &= vbCrLf & " AND"
			Ssql &= vbCrLf & " (P.IdSedeCompetenza = "
			Ssql &= vbCrLf & Id_sede
			Ssql &= vbCrLf & " OR "
			Ssql &= vbCrLf & " P.idsedeamm= " & Id_sede
			Ssql &= vbCrLf & "   )"
		End If

		If IsNt(Id_SedeAmm) = False Then
			Ssql &= vbCrLf & " AND"
			Ssql &= vbCrLf & " (P.IdSedeamm = "
			Ssql &= Id_SedeAmm
			Ssql &= vbCrLf & ")"
		End If

		If IsNt(Id_Valuta) = False Then
			Ssql &= vbCrLf & " AND"
			Ssql &= vbCrLf & " (P.IdValuta = "
			Ssql &= Id_Valuta
			Ssql &= vbCrLf & ")"
		End If

		'Elabora Saldo Iniziale Solo su Singola Valuta
		If DataComodo > DateStart Then DataComodo = F_DataInizioContab(DateStart)
		' Once DataComodo is equal to DateStart, there is no earlier span to total, so the
		' carry-forward UNION and its GROUP BY are skipped.
		If DateStart = DataComodo Then GoTo SOLO_REND
		' The carry-forward SELECT has to return the same 33 columns, in the same order, as the
		' main SELECT. Each column that has no meaning for a total is filled with a constant 0 or
		' ''.
		Ssql &= vbCrLf & " union SELECT  "
		Ssql &= vbCrLf & " gruppicoge.Category,"
		Ssql &= vbCrLf & " gruppicoge.Number, "
		Ssql &= vbCrLf & " gruppicoge.Number1, "
		Ssql &= vbCrLf & " gruppicoge.BudgetItem,"

		Ssql &= vbCrLf & " gruppicoge.Gruppi, "
		Ssql &= vbCrLf & " gruppicoge.Sottogruppi,"
		Ssql &= vbCrLf & " gruppicoge.Dettagli, "

		' Both the transaction date and the report date are set to DateStart, and the transaction
		' number is 0. Under the ORDER BY on date and then number, the total therefore sorts
		' before that day's postings whose numbers are above zero.
		Ssql &= StringaData(DateStart) & ", "
		Ssql &= StringaData(DateStart) & ", "
		Ssql &= vbCrLf & " 0 , "

		Ssql &= vbCrLf & " 'Riporto dal periodo precedente',"
		Ssql &= vbCrLf & "'', "
		' Each Raggruppa flag that is off replaces its column with a constant, so the sums merge
		' across that dimension. With RaggruppaValuta False, for example, each account gets a
		' single total across all currencies, with an empty currency description.
		If RaggruppaValuta = True Then
			Ssql &= vbCrLf & " Valute.Descrizione, "
		Else
			Ssql &= vbCrLf & " '', "
		End If
		Ssql &= vbCrLf & " Sum(P.ImportoDepositi) ,"
		Ssql &= vbCrLf & " Sum(P.ImportoPrelievi) ,"
		Ssql &= vbCrLf & " Sum(P.EuroDepositi) ,"
		Ssql &= vbCrLf & " Sum(P.EuroPrelievi) ,"

		' 0 stands in for Spunta, and the four Sum columns above take the place of the posting
		' amounts.
		Ssql &= vbCrLf & " 0 , "

		If RaggruppaProgetto = True Then
			Ssql &= vbCrLf & " progetti.TitoloBreve,"
			Ssql &= vbCrLf & "  F.Finanziatore,"
		Else
			Ssql &= vbCrLf & " '', '',"
		End If

		If RaggruppaSede = True Then
			Ssql &= vbCrLf & " elencosedi.Città ,"
		Else
			Ssql &= vbCrLf & " '', "
		End If

		If RaggruppaProgetto Then
			Ssql &= vbCrLf & " P.Idprogettorendiconto, "
		Else
			Ssql &= vbCrLf & " 0 , "
		End If

		If RaggruppaSede Then
			Ssql &= vbCrLf & " P.Idsedecompetenza,  "
		Else
			Ssql &= vbCrLf & " 0 , "
		End If

		If RaggruppaSedeAmm Then
			Ssql &= vbCrLf & " P.IdsedeAmm,  "
		Else
			Ssql &= vbCrLf & " 0 , "
		End If

		' These constants fill SezIva, TipoIva, NumeroFattura, NumerofatturaAcquisto and
		' DataFattura, none of which a total row has.
		Ssql &= vbCrLf & " 0 ,"
		Ssql &= vbCrLf & " ''  , "
		Ssql &= vbCrLf & " 0 ,"
		Ssql &= vbCrLf & " '', "
		Ssql &= vbCrLf & "  '',"
		Ssql &= vbCrLf & " gruppicoge.idgruppi,"
		If RaggruppaSedeAmm = True Then
			Ssql &= vbCrLf & " B.città "
		Else
			Ssql &= vbCrLf & " ' '  "
		End If
		' Zeros fill idsede and idtransazione, bringing the column count to 33.
		Ssql &= vbCrLf & ", 0 ,0"

		Ssql &= vbCrLf & " FROM "
		Ssql &= vbCrLf & " gruppicoge "
		Ssql &= vbCrLf & " INNER JOIN " & NomeContabilità & " AS P"
		Ssql &= vbCrLf & " ON gruppicoge.IDGruppo = P.idgruppo "

		Ssql &= vbCrLf & " left JOIN progetti "
		Ssql &= vbCrLf & " ON P.idprogettorendiconto = progetti.ID "

		Ssql &= vbCrLf & " left JOIN  finanziatore  F ON progetti.idFinanziatore = F.idFinanziatore "

		Ssql &= vbCrLf & " left JOIN elencosedi "
		Ssql &= vbCrLf & " ON P.IdSedeCompetenza = elencosedi.IdSede"
		Ssql &= vbCrLf & " INNER JOIN valute"
		Ssql &= vbCrLf & " ON P.IDValuta = valute.id "
		Ssql &= vbCrLf & " left JOIN elencosedi as B ON P.IdSedeAmm = B.IdSede "
		Ssql &= vbCrLf & " WHERE"
		' The earlier span runs from DataComodo up to the bound returned by MaggioreStringaData
		' for DateStart.
		Ssql &= vbCrLf & " (P.DataTransazione between  " & StringaData(DataComodo) & " and " & MaggioreStringaData(DateStart)
		Ssql &= vbCrLf & ")"

		' The same filters as in the main SELECT are repeated, so that the totals cover exactly
		' the accounts, projects, sites and currencies being listed.
		If IsNt(ContoInizio) = False Then
			If IsNt(ContoFine) Then ContoFine = ContoInizio
			ApriDbSede.Stringa = ContoInizio
			If ContoInizio > ContoFine Then
				ContoInizio = ContoFine
				ContoFine = ApriDbSede.Stringa
			End If
			Ssql &= vbCrLf & " AND "
			Ssql &= vbCrLf & " (gruppicoge.BudgetItem BETWEEN N'" & Replace(ContoInizio, "'", "''") & "'"
			Ssql &= vbCrLf & " AND N'" & Replace(ContoFine, "'", "''") & "'"
			Ssql &= vbCrLf & " ) "
		End If

		If IsNt(Id_Progetto) = False Then
			Ssql &= vbCrLf & " AND "
			Ssql &= vbCrLf & " (P.Idprogettorendiconto = "
			Ssql &= Id_Progetto
			Ssql &= vbCrLf & ") "
		End If

		If IsNt(Id_sede) = False Then
			Ssql &= vbCrLf & " AND"
			Ssql &= vbCrLf & " (P.IdSedeCompetenza = "
			Ssql &= vbCrLf & Id_sede
			Ssql &= vbCrLf & " OR "
			Ssql &= vbCrLf & " P.idsedeamm= " & Id_sede
			Ssql &= vbCrLf & "   )"
		End If

		If IsNt(Id_SedeAmm) = False Then
			Ssql &= vbCrLf & " AND"
			Ssql &= vbCrLf & " (P.IdSedeamm = "
			Ssql &= Id_SedeAmm
			Ssql &= vbCrLf & ")"
		End If

		If IsNt(Id_Valuta) = False Then
			Ssql &= vbCrLf & " AND"
			Ssql &= vbCrLf & " (P.IdValuta = "
			Ssql &= Id_Valuta
			Ssql &= vbCrLf & ")"
		End If
		' The GROUP BY holds the account columns plus every column that an active Raggruppa flag
		' put into the carry-forward select list. It has to match those flags, or the
		' non-aggregated columns would be invalid.
		Ssql &= vbCrLf & " group by "
		Ssql &= vbCrLf & " gruppicoge.Category,"
		Ssql &= vbCrLf & " gruppicoge.Number, "
		Ssql &= vbCrLf & " gruppicoge.Number1, "
		Ssql &= vbCrLf & " gruppicoge.BudgetItem,"
		Ssql &= vbCrLf & " gruppicoge.Gruppi, "
		Ssql &= vbCrLf & " gruppicoge.Sottogruppi,"
		Ssql &= vbCrLf & " gruppicoge.Dettagli "

		If RaggruppaValuta = True Then Ssql &= vbCrLf & ",  Valute.Descrizione "

		If RaggruppaProgetto = True Then
			Ssql &= vbCrLf & ", progetti.TitoloBreve"
			Ssql &= vbCrLf & ",  F.Finanziatore"
		End If

		If RaggruppaSede = True Then Ssql &= vbCrLf & ", elencosedi.Città"


		If RaggruppaProgetto = True Then Ssql &= vbCrLf & ", P.Idprogettorendiconto "
		If RaggruppaSede = True Then Ssql &= vbCrLf & ", P.Idsedecompetenza  "

		If RaggruppaSedeAmm = True Then Ssql &= vbCrLf & ", P.IdsedeAmm  "

		If RaggruppaSedeAmm = True Then Ssql &= vbCrLf & ", B.città "

		Ssql &= vbCrLf & ", gruppicoge.idgruppi"

SOLO_REND:
		' Sorting is always by account first. After that come the grouping dimensions in the
		' priority project, competence site, administrative site, currency, and finally date,
		' transaction number and idsede.
		If RaggruppaProgetto = SI Then
			Ssql &= vbCrLf & " ORDER BY "
			Ssql &= vbCrLf & " gruppicoge.BudgetItem,"
			Ssql &= vbCrLf & " progetti.TitoloBreve"
		If RaggruppaSede = SI Then Ssql &= vbCrLf & ", P.Idsedecompetenza"

		If RaggruppaSedeAmm = SI Then Ssql &= vbCrLf & ", P.idsedeamm "
		If RaggruppaValuta = SI Then Ssql &= vbCrLf & ", valute.descrizione"

		Ssql &= vbCrLf & ","
		Ssql &= vbCrLf & " P.DataTransazione, "
		Ssql &= vbCrLf & " P.numeroTransazione, "
		Ssql &= vbCrLf & " P.idsede "

		ElseIf RaggruppaSede = SI Then

		' With no project grouping but site grouping on, rows sort by competence site, then by
		' administrative site and currency if those are grouped.
		Ssql &= vbCrLf & " ORDER BY "
		Ssql &= vbCrLf & " gruppicoge.BudgetItem,"
		Ssql &= vbCrLf & " P.Idsedecompetenza "

		If RaggruppaSedeAmm = SI Then Ssql &= vbCrLf & ", P.idsedeamm "
		If RaggruppaValuta = SI Then Ssql &= vbCrLf & ",  valute.descrizione"

		Ssql &= vbCrLf & ", "
		Ssql &= vbCrLf & " P.DataTransazione, "
		Ssql &= vbCrLf & " P.numeroTransazione, "
		Ssql &= vbCrLf & " P.idsede "

		ElseIf RaggruppaSedeAmm = SI Then

		' With only administrative-site grouping among the higher priorities, the competence site
		' is still used as a secondary key.
		Ssql &= vbCrLf & " ORDER BY "
		Ssql &= vbCrLf & " gruppicoge.BudgetItem,"
		Ssql &= vbCrLf & " P.idsedeamm, "
		Ssql &= vbCrLf & " P.Idsedecompetenza"
		If RaggruppaValuta = SI Then Ssql &= vbCrLf & ",  valute.descrizione"

		Ssql &= vbCrLf & ", "
		Ssql &= vbCrLf & " P.DataTransazione, "
		Ssql &= vbCrLf & " P.numeroTransazione, "
		Ssql &= vbCrLf & " P.idsede "

		ElseIf RaggruppaValuta = SI Then

		' When currency is the only grouping, rows sort by currency description inside each
		' account.
		Ssql &= vbCrLf & " ORDER BY "
		Ssql &= vbCrLf & " gruppicoge.BudgetItem,"
		Ssql &= vbCrLf & " valute.descrizione,"

		Ssql &= vbCrLf & " P.DataTransazione, "
		Ssql &= vbCrLf & " P.numeroTransazione, "
		Ssql &= vbCrLf & " P.idsede "
		Else

		' With no grouping at all, rows within an account sort by date and transaction number.
		Ssql &= vbCrLf & " ORDER BY "
		Ssql &= vbCrLf & " gruppicoge.BudgetItem,"

		Ssql &= vbCrLf & " P.DataTransazione, "
		Ssql &= vbCrLf & " P.numeroTransazione, "
		Ssql &= vbCrLf & " P.idsede "
		End If

		' The error handler is set only around the open. Failures while building the text are not
		' routed to MIERR.
		On Error GoTo MIERR

		' ErrOpen is cleared before each attempt, so a failure from an earlier call does not carry
		' over.
		ErrOpen = False
		' The call uses a keyset cursor with pessimistic locking. The option -1 is ADO's
		' adCmdUnspecified, which lets the provider work out the command type.
		rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
		Exit Sub
' On failure, the error text is shown and the full SQL is passed to SalvaInTxtComando.
MIERR:
		ErrOpen = True
		MsgBox(Err.Description)
		SalvaInTxtComando(Ssql)
	End Sub


End Module
