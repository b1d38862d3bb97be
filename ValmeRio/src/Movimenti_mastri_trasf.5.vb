' Calcola_totali works out every balance shown on the form. First it adds up four numeric columns
' of DataGrid1 into euro and local balances. Then it runs a series of SUM queries over
' partitadoppia, each built as text, and writes each result with two decimals into its own text
' box. Almost every query shares the same filters: an exclusive end date from DataFine, the
' project in C_Progetto and the site in C_Sede. All results go through the shared fields
' Ricevuto_euro, Saldo_euro and sql, and all queries reuse the one recordset object rrcd1. Each
' query must therefore be closed before the next one opens.
Imports ADODB
Partial Friend Class Movimenti_mastri_trasf
	Inherits System.Windows.Forms.Form

#Region "Calcola totali"
	'aprile 2014 variazione tabella 1122_3
	Private Sub Calcola_totali()

		' Until the first query opens, a failing step is skipped without notice. A grid cell that
		' cannot be added leaves its running sum unchanged, and the loop goes on.
		On Error Resume Next


		' The prompt text is stored in five languages in shared fields before any total is
		' computed.
		ITA = "Vuoi calcolare i totali?"
		ENG = "Compute balances?"
		ESP = "Quieres calcular las balanzas?"
		POR = "Você quer calcular saldos?"
		FRA = "Voulez-vous calculer les soldes?"

		' The shared totals are reset first, so a second call does not add onto the results of the
		' previous one.
		Ricevuto = 0
		Pagato = 0
		Ricevuto_euro = 0
		Pagato_euro = 0
		Ricevuto_locale = 0
		Pagato_locale = 0
		Saldo_euro = 0
		Saldo_locale = 0
		' Select_saldo_Mastro runs before the grid is read, so the loop below sums whatever the
		' grid holds after that call.
		Select_saldo_Mastro()

		On Error Resume Next
		c_rig = 0
		' The loop walks the rows by index until it reaches Rows.Count, and an empty grid leaves
		' both balances at zero. Cells 9 and 10 hold euro received and paid, and cells 7 and 8
		' hold local received and paid. For example, two rows with (9,10) = (100,30) and (0,50)
		' give Saldo_euro = 100 - 80 = 20.
		While c_rig <> DataGrid1.Rows.Count

			Ricevuto_euro += DataGrid1.Rows(c_rig).Cells(9).Value
			Pagato_euro += DataGrid1.Rows(c_rig).Cells(10).Value
			Ricevuto_locale += DataGrid1.Rows(c_rig).Cells(7).Value
			Pagato_locale += DataGrid1.Rows(c_rig).Cells(8).Value

			c_rig = c_rig + 1
		End While
		Saldo_euro = Ricevuto_euro - Pagato_euro
		Saldo_locale = Ricevuto_locale - Pagato_locale

		s_euro.Text = FormatNumber(Saldo_euro, 2)
		s_locale.Text = FormatNumber(Saldo_locale, 2)
		''''''''''''''''''''''''''''''
		On Error Resume Next
		' rs and rrcd1 refer to the same recordset object, not to a copy. This is why every Open
		' below is paired with a Close before the object is opened again.
		Close_rrcd()

		Dim rs As ADODB.Recordset
		rs = rrcd1


		' This sum is withdrawals minus deposits, the reverse of the Sent query, so FromDonor is
		' positive when more has left the account than came in.
		sql = "select sum (europrelievi-eurodepositi) as  Saldo from partitadoppia P"
		sql = sql & vbCrLf & " where "

		' When the two income accounts differ and F_AvereIntroitiDonor has a value, only the
		' F_DareIntroitiDonor account is summed. Otherwise Id_ContoIntroiti is used, plus
		' F_AvereIntroitiDonor when it is set. The parentheses keep that OR together, so the date,
		' project and site conditions added later apply to both accounts.
		If Id_ContoIntroiti() <> F_AvereIntroitiDonor() And IsNt(F_AvereIntroitiDonor()) = False Then
			sql = sql & vbCrLf & " p.idconto = " & F_DareIntroitiDonor()
		Else
			sql = sql & vbCrLf & " (p.idconto = " & Id_ContoIntroiti()
			If IsNt(F_AvereIntroitiDonor()) = False Then
				sql = sql & vbCrLf & "                        or  p.idconto = " & F_AvereIntroitiDonor()
			End If
			sql = sql & vbCrLf & ")"

		End If


		' MinoreStringaData makes the end date exclusive, so only rows with DataReport strictly
		' before DataFine count. DataInizio is not applied to these balances, so they run from the
		' start of the data.
		If IsNt(DataFine.Text) = False Then
			sql = sql & vbCrLf & " and (DataReport < " & MinoreStringaData(CDate(DataFine.Text)) & ") "
		End If

		' Project and site ids are put into the SQL as they stand. An empty selection adds no
		' condition, which means every project or site is included.
		If IsNt((C_Progetto)) = False Then
			sql = sql & vbCrLf & " and  "
			sql = sql & vbCrLf & " p.idprogettorendiconto = " & C_Progetto
		End If
		If IsNt((C_Sede)) = False Then
			sql = sql & vbCrLf & " and  "
			sql = sql & vbCrLf & " p.idsedecompetenza = " & C_Sede
		End If

		' From here a failing statement jumps to Errorsql, which shows the message, saves the SQL
		' text and resumes at the next statement. The other boxes are still filled, and a box
		' whose query failed may keep its earlier text.
		On Error GoTo Errorsql
		rs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

		' An aggregate query without GROUP BY returns one row even when nothing matches, with
		' Saldo NULL. The NULL branch is what shows 0.00 in that case.
		If rs.EOF = False Then
			If IsNt(rs.Fields("saldo").Value) = False Then
				FromDonor.Text = FormatNumber(rs.Fields("saldo").Value, 2)
			Else
				FromDonor.Text = FormatNumber(0, 2)
			End If
		End If
		rs.Close()

		' Sent uses deposits minus withdrawals on the F_ContoInvii account, with the same date,
		' project and site filters.
		sql = "select sum (eurodepositi-europrelievi) as  Saldo from partitadoppia P"
		sql = sql & vbCrLf & " where "

		sql = sql & vbCrLf & " p.idconto = " & F_ContoInvii()

		If IsNt(DataFine.Text) = False Then
			sql = sql & vbCrLf & " and (DataReport < " & MinoreStringaData(CDate(DataFine.Text)) & ") "
		End If

		If IsNt((C_Progetto)) = False Then
			sql = sql & vbCrLf & " and  "
			sql = sql & vbCrLf & " p.idprogettorendiconto = " & C_Progetto
		End If
		If IsNt((C_Sede)) = False Then
			sql = sql & vbCrLf & " and  "
			sql = sql & vbCrLf & " p.idsedecompetenza = " & C_Sede
		End If

		rs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

		If rs.EOF = False Then
			If IsNt(rs.Fields("saldo").Value) = False Then
				Sent.Text = FormatNumber(rs.Fields("saldo").Value, 2)
			Else
				Sent.Text = FormatNumber(0, 2)
			End If
		End If
		rs.Close()

		' Disposal, like FromDonor, uses withdrawals minus deposits, here on the F_ContoTransfers
		' account.
		sql = "select sum (europrelievi-eurodepositi) as  Saldo from partitadoppia P"
		sql = sql & vbCrLf & " where "

		sql = sql & vbCrLf & " p.idconto = " & F_ContoTransfers()

		If IsNt(DataFine.Text) = False Then
			sql = sql & vbCrLf & " and (DataReport < " & MinoreStringaData(CDate(DataFine.Text)) & ") "
		End If

		If IsNt((C_Progetto)) = False Then
			sql = sql & vbCrLf & " and  "
			sql = sql & vbCrLf & " p.idprogettorendiconto = " & C_Progetto
		End If
		If IsNt((C_Sede)) = False Then
			sql = sql & vbCrLf & " and  "
			sql = sql & vbCrLf & " p.idsedecompetenza = " & C_Sede
		End If

		rs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

		If rs.EOF = False Then
			If IsNt(rs.Fields("saldo").Value) = False Then
				Disposal.Text = FormatNumber(rs.Fields("saldo").Value, 2)
			Else
				Disposal.Text = FormatNumber(0, 2)
			End If
		End If
		rs.Close()

		' ToHq, like Sent, uses deposits minus withdrawals, here on the F_ContoTransfersDaLoco
		' account.
		sql = "select sum (eurodepositi-europrelievi) as  Saldo from partitadoppia P"
		sql = sql & vbCrLf & " where "

		sql = sql & vbCrLf & " p.idconto = " & F_ContoTransfersDaLoco()


		If IsNt(DataFine.Text) = False Then
			sql = sql & vbCrLf & " and (DataReport < " & MinoreStringaData(CDate(DataFine.Text)) & ") "
		End If

		If IsNt((C_Progetto)) = False Then
			sql = sql & vbCrLf & " and  "
			sql = sql & vbCrLf & " p.idprogettorendiconto = " & C_Progetto
		End If
		If IsNt((C_Sede)) = False Then
			sql = sql & vbCrLf & " and  "
			sql = sql & vbCrLf & " p.idsedecompetenza = " & C_Sede
		End If


		rs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

		If rs.EOF = False Then
			If IsNt(rs.Fields("saldo").Value) = False Then
				ToHq.Text = FormatNumber(rs.Fields("saldo").Value, 2)
			Else
				ToHq.Text = FormatNumber(0, 2)
			End If
		End If
		rs.Close()

		' ToBranch is built the same way as ToHq, but on the F_ContoInviiTraloco account.
		sql = "select sum (eurodepositi-europrelievi) as  Saldo from partitadoppia P"
		sql = sql & vbCrLf & " where "

		sql = sql & vbCrLf & " p.idconto = " & F_ContoInviiTraloco()

		If IsNt(DataFine.Text) = False Then
			sql = sql & vbCrLf & " and (DataReport < " & MinoreStringaData(CDate(DataFine.Text)) & ") "
		End If

		If IsNt((C_Progetto)) = False Then
			sql = sql & vbCrLf & " and  "
			sql = sql & vbCrLf & " p.idprogettorendiconto = " & C_Progetto
		End If
		If IsNt((C_Sede)) = False Then
			sql = sql & vbCrLf & " and  "
			sql = sql & vbCrLf & " p.idsedecompetenza = " & C_Sede
		End If

		rs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

		If rs.EOF = False Then
			If IsNt(rs.Fields("saldo").Value) = False Then
				ToBranch.Text = FormatNumber(rs.Fields("saldo").Value, 2)
			Else
				ToBranch.Text = FormatNumber(0, 2)
			End If
		End If
		rs.Close()
		' Releasing rs here does not close the shared object. rs2 gets the same rrcd1 right after.
		rs = Nothing

		Dim rs2 As ADODB.Recordset
		rs2 = rrcd1

		'F_allocated.text
		sql = "select sum (eurodepositi-europrelievi) as  Saldo"
		sql = " SELECT        SUM(P.EuroDepositi - P.EuroPrelievi) AS Saldo"


		' The nested join pairs OrdineBilancio with gruppicoge first, then links that pair to
		' conti through the group. Only accounts whose IdMastro is 2, 3 or above 4 take part, so
		' mastri 1 and 4 are left out.
		sql = sql & vbCrLf & " FROM  conti "
		sql = sql & vbCrLf & " INNER JOIN  OrdineBilancio "
		sql = sql & vbCrLf & " INNER JOIN  gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
		sql = sql & vbCrLf & "                        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
		sql = sql & vbCrLf & " INNER JOIN  partitadoppia AS P ON conti.IdConto = P.IDConto"
		sql = sql & vbCrLf & " WHERE        (conti.IdMastro = 2 OR"
		sql = sql & vbCrLf & "                          conti.IdMastro = 3 OR"
		sql = sql & vbCrLf & "                          conti.IdMastro > 4) "

		If IsNt(DataFine.Text) = False Then
			sql = sql & vbCrLf & " And (DataReport < " & MinoreStringaData(CDate(DataFine.Text)) & ") "
		End If

		If IsNt((C_Progetto)) = False Then
			sql = sql & vbCrLf & " and  "
			sql = sql & vbCrLf & " p.idprogettorendiconto = " & C_Progetto
		End If
		If IsNt((C_Sede)) = False Then
			sql = sql & vbCrLf & " and  "
			sql = sql & vbCrLf & " p.idsedecompetenza = " & C_Sede
		End If

		' The EXISTS clause keeps only accounts listed in TabellaContiUtiliTransfersHq under id 1.
		' The next three queries repeat this same shape and differ only in the set of ids.
		sql = sql & vbCrLf & " AND EXISTS"
		sql = sql & vbCrLf & "             (SELECT        IDConto"
		sql = sql & vbCrLf & "               FROM            TabellaContiUtiliTransfersHq"
		sql = sql & vbCrLf & "               WHERE        (conti.IdConto = IDConto) AND (id = 1)"
		sql = sql & vbCrLf & "             )"

		' With GROUP BY and this HAVING the query returns one row or none. When nothing matches
		' there is no row at all, so EOF is true and the box shows the preset zero.
		sql = sql & vbCrLf & " GROUP BY gruppicoge.IdGruppi"
		sql = sql & vbCrLf & " HAVING        (gruppicoge.IdGruppi = N'C.II.5.01.3')"

		On Error GoTo Errorsql
		rs2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

		' The box is reset to zero after Open and before the read. With no matching group it keeps
		' that zero instead of the previous figure.
		F_allocated.Text = FormatNumber(0, 2)
		If rs2.EOF = False Then
			If IsNt(rs2.Fields("saldo").Value) = False Then
				F_allocated.Text = FormatNumber(rs2.Fields("saldo").Value, 2)
			Else
				F_allocated.Text = FormatNumber(0, 2)
			End If
		End If
		rs2.Close()

		'F_Available.text
		sql = " SELECT        SUM(P.EuroDepositi - P.EuroPrelievi) AS Saldo"


		sql = sql & vbCrLf & " FROM  conti "
		sql = sql & vbCrLf & " INNER JOIN  OrdineBilancio "
		sql = sql & vbCrLf & " INNER JOIN  gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
		sql = sql & vbCrLf & "                        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
		sql = sql & vbCrLf & " INNER JOIN  partitadoppia AS P ON conti.IdConto = P.IDConto"
		sql = sql & vbCrLf & " WHERE        (conti.IdMastro = 2 OR"
		sql = sql & vbCrLf & "                          conti.IdMastro = 3 OR"
		sql = sql & vbCrLf & "                          conti.IdMastro > 4) "

		If IsNt(DataFine.Text) = False Then
			sql = sql & vbCrLf & " And (DataReport < " & MinoreStringaData(CDate(DataFine.Text)) & ") "
		End If

		If IsNt((C_Progetto)) = False Then
			sql = sql & vbCrLf & " and  "
			sql = sql & vbCrLf & " p.idprogettorendiconto = " & C_Progetto
		End If
		If IsNt((C_Sede)) = False Then
			sql = sql & vbCrLf & " and  "
			sql = sql & vbCrLf & " p.idsedecompetenza = " & C_Sede
		End If

		sql = sql & vbCrLf & " AND EXISTS"
		sql = sql & vbCrLf & "             (SELECT        IDConto"
		sql = sql & vbCrLf & "               FROM            TabellaContiUtiliTransfersHq"
		'giugno 2018 tolta 101
		sql = sql & vbCrLf & "               WHERE        (conti.IdConto = IDConto) AND (id = 2 OR id = 29 OR id = 36)"
		sql = sql & vbCrLf & "             )"

		sql = sql & vbCrLf & " GROUP BY gruppicoge.IdGruppi"
		sql = sql & vbCrLf & " HAVING        (gruppicoge.IdGruppi = N'C.II.5.01.3')"

		On Error GoTo Errorsql
		rs2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

		F_Available.Text = FormatNumber(0, 2)
		If rs2.EOF = False Then
			If IsNt(rs2.Fields("saldo").Value) = False Then
				F_Available.Text = FormatNumber(rs2.Fields("saldo").Value, 2)
			Else
				F_Available.Text = FormatNumber(0, 2)
			End If
		End If
		rs2.Close()

		'F_Tohq.Text
		sql = " SELECT        SUM(P.EuroDepositi - P.EuroPrelievi) AS Saldo"


		sql = sql & vbCrLf & " FROM  conti "
		sql = sql & vbCrLf & " INNER JOIN  OrdineBilancio "
		sql = sql & vbCrLf & " INNER JOIN  gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
		sql = sql & vbCrLf & "                        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
		sql = sql & vbCrLf & " INNER JOIN  partitadoppia AS P ON conti.IdConto = P.IDConto"
		sql = sql & vbCrLf & " WHERE        (conti.IdMastro = 2 OR"
		sql = sql & vbCrLf & "                          conti.IdMastro = 3 OR"
		sql = sql & vbCrLf & "                          conti.IdMastro > 4) "

		If IsNt(DataFine.Text) = False Then
			sql = sql & vbCrLf & " And (DataReport < " & MinoreStringaData(CDate(DataFine.Text)) & ") "
		End If

		If IsNt((C_Progetto)) = False Then
			sql = sql & vbCrLf & " and  "
			sql = sql & vbCrLf & " p.idprogettorendiconto = " & C_Progetto
		End If
		If IsNt((C_Sede)) = False Then
			sql = sql & vbCrLf & " and  "
			sql = sql & vbCrLf & " p.idsedecompetenza = " & C_Sede
		End If

		sql = sql & vbCrLf & " AND EXISTS"
		sql = sql & vbCrLf & "             (SELECT        IDConto"
		sql = sql & vbCrLf & "               FROM            TabellaContiUtiliTransfersHq"
		' F_tohq counts the accounts listed under id 28 only.
		sql = sql & vbCrLf & "               WHERE        (conti.IdConto = IDConto) AND (id = 28)"
		sql = sql & vbCrLf & "             )"

		sql = sql & vbCrLf & " GROUP BY gruppicoge.IdGruppi"
		sql = sql & vbCrLf & " HAVING        (gruppicoge.IdGruppi = N'C.II.5.01.3')"
		''''''''''''''''''''''''''''
		On Error GoTo Errorsql
		rs2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		F_tohq.Text = FormatNumber(0, 2)

		If rs2.EOF = False Then
			If IsNt(rs2.Fields("saldo").Value) = False Then
				F_tohq.Text = FormatNumber(rs2.Fields("saldo").Value, 2)
			Else
				F_tohq.Text = FormatNumber(0, 2)
			End If
		End If
		rs2.Close()

		'aprile 2014 variazione tabella 1122_3 aggiunge contotransfershq
		sql = " SELECT        SUM(P.EuroDepositi - P.EuroPrelievi) AS Saldo"


		sql = sql & vbCrLf & " FROM  conti "
		sql = sql & vbCrLf & " INNER JOIN  OrdineBilancio "
		sql = sql & vbCrLf & " INNER JOIN  gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
		sql = sql & vbCrLf & "                        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
		sql = sql & vbCrLf & " INNER JOIN  partitadoppia AS P ON conti.IdConto = P.IDConto"
		sql = sql & vbCrLf & " WHERE        (conti.IdMastro = 2 OR"
		sql = sql & vbCrLf & "                          conti.IdMastro = 3 OR"
		sql = sql & vbCrLf & "                          conti.IdMastro > 4) "

		If IsNt(DataFine.Text) = False Then
			sql = sql & vbCrLf & " And (DataReport < " & MinoreStringaData(CDate(DataFine.Text)) & ") "
		End If

		If IsNt((C_Progetto)) = False Then
			sql = sql & vbCrLf & " and  "
			sql = sql & vbCrLf & " p.idprogettorendiconto = " & C_Progetto
		End If
		If IsNt((C_Sede)) = False Then
			sql = sql & vbCrLf & " and  "
			sql = sql & vbCrLf & " p.idsedecompetenza = " & C_Sede
		End If

		sql = sql & vbCrLf & " AND EXISTS"
		sql = sql & vbCrLf & "             (SELECT        IDConto"
		sql = sql & vbCrLf & "               FROM            TabellaContiUtiliTransfersHq"
		sql = sql & vbCrLf & "               WHERE        (conti.IdConto = IDConto) "
		' This set joins the ids of the three previous boxes. An account listed under more than
		' one of those ids still counts once here, because EXISTS tests only whether the account
		' is listed.
		sql = sql & vbCrLf & "               AND (id = 1 OR id = 2 OR id = 29 OR id = 36 OR id = 28)"
		sql = sql & vbCrLf & "             )"

		sql = sql & vbCrLf & " GROUP BY gruppicoge.IdGruppi"
		sql = sql & vbCrLf & " HAVING        (gruppicoge.IdGruppi = N'C.II.5.01.3')"
		''''''''''''''''''''''''''''

		rs2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''


		TextBox4.Text = FormatNumber(0, 2)
		If rs2.EOF = False Then
			If IsNt(rs2.Fields("Saldo").Value) = False Then
				TextBox4.Text = FormatNumber(rs2.Fields("Saldo").Value, 2)
			Else
				TextBox4.Text = FormatNumber(0, 2)
			End If
		End If
		rs2.Close()
		rs2 = Nothing

		''''''''''''''''''''''''''''''
		Dim rs3 As ADODB.Recordset
		' The loans box reads only P columns. The left joins keep partitadoppia rows that have no
		' matching currency, project, site or account.
		rs3 = rrcd1


		sql = " SELECT  "
		sql = sql & vbCrLf & "  Sum(P.EuroDepositi- P.EuroPrelievi ) as Saldo "

		sql = sql & vbCrLf & " FROM ((PartitaDoppia AS P"
		sql = sql & vbCrLf & " LEFT JOIN Valute AS V ON P.IdValuta = V.Id)"
		sql = sql & vbCrLf & " LEFT JOIN Progetti  ON P.idprogettorendiconto = Progetti.ID)"
		sql = sql & vbCrLf & " LEFT JOIN ElencoSedi AS E ON P.IdSede = E.IdSede "
		sql = sql & vbCrLf & " LEFT JOIN ElencoSedi AS EE ON P.IdSedecompetenza = EE.IdSede "
		sql = sql & vbCrLf & " LEFT JOIN ElencoSedi AS EEE ON P.IdSedeAmm = EEE.IdSede "
		sql = sql & vbCrLf & " LEFT JOIN Conti AS C ON P.IdConto = C.Idconto "
		sql = sql & vbCrLf & " where "
		sql = sql & vbCrLf & " (P.idconto = " & F_ContoPrestitiAProgetti() & ")"

		' Both dates give an inclusive BETWEEN range through StringaData. Only an end date gives
		' "strictly before", and only a start date gives "strictly after" through
		' MaggioreStringaData. Unlike the earlier boxes, this one uses DataInizio.
		If IsNt(DataInizio.Text) = False Or IsNt(DataFine.Text) = False Then
			sql = sql & vbCrLf & " and ( "
			If IsNt(DataInizio.Text) = False And IsNt(DataFine.Text) = False Then
				sql = sql & vbCrLf & "  DataReport between  " & StringaData(CDate(DataInizio.Text)) & " and " & StringaData(CDate(DataFine.Text))
			Else
				If IsNt(DataFine.Text) = False Then
					sql = sql & vbCrLf & "  DataReport < " & MinoreStringaData(CDate(DataFine.Text))
				Else
					If IsNt(DataInizio.Text) = False Then
						sql = sql & vbCrLf & "  DataReport > " & MaggioreStringaData(CDate(DataInizio.Text))
					End If
				End If
			End If
			sql = sql & vbCrLf & ") "
		End If

		' The amount matches any of four columns, euro or original currency, deposit or
		' withdrawal. Each column is scaled by 100 and compared with the same whole number of
		' cents.
		If IsNt((Europrelievi.Text)) = False Then
			' The filter amount is turned into whole cents, e.g. 12.50 gives 1250. CDbl reads the
			' text with the current culture, and CLng holds amounts well above 21,474,836.47.
			Valore = CLng((CDbl((Europrelievi.Text)) + (0)) * 100)
			ApriDbSede.Stringa = Valore
			ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, ",", ".")
			sql = sql & vbCrLf & "  and (P.eurodepositi*100 = " & Valore & " or P.europrelievi*100 = " & Valore
			sql = sql & vbCrLf & "  or P.importodepositi*100 = " & Valore & " or P.importoprelievi*100 = " & Valore & ")"
		End If

		If IsNt((C_Progetto)) = False Then
			sql = sql & vbCrLf & " and  "
			sql = sql & vbCrLf & " p.idprogettorendiconto = " & C_Progetto
		End If
		If IsNt((C_Sede)) = False Then
			sql = sql & vbCrLf & " and  "
			sql = sql & vbCrLf & " p.idsedecompetenza = " & C_Sede
		End If
		' Only this query also filters by administrative site, description text and currency.
		If IsNt((C_SedeAmm)) = False Then
			sql = sql & vbCrLf & " and  "
			sql = sql & vbCrLf & " p.idsedeamm = " & C_SedeAmm
		End If
		' Doubling each single quote keeps the typed text inside the SQL string literal, so
		' l'acqua is sent as l''acqua. The text is searched for anywhere in the description or in
		' Ref_Nr.
		If IsNt(Text1.Text) = False Then
			sql = sql & vbCrLf & "  and (P.description like '%" & Replace(Text1.Text, "'", "''") & "%' or P.Ref_Nr like '%" & Replace(Text1.Text, "'", "''") & "%' )"
		End If
		If IsNt((C_Valuta)) = False Then
			sql = sql & vbCrLf & "  and P.idValuta = " & C_Valuta
		End If

		' The preset zero stays when Open returns no row.
		PrestitiTraPr.Text = FormatNumber(0, 2)
		rs3.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


		If rs3.EOF = False Then
			If IsNt(rs3.Fields("Saldo").Value) = False Then
				PrestitiTraPr.Text = FormatNumber(rs3.Fields("Saldo").Value, 2)
			Else
				PrestitiTraPr.Text = FormatNumber(0, 2)
			End If
		End If
		rs3.Close()
		rs3 = Nothing

		''''''''''''''''''''''''''''''''
		Exit Sub
		'''''''''''''''''''''''''''''''''''''''''''
Errorsql:

		' When the handler runs, sql still holds the query that failed. SalvaInTxtComando
		' therefore receives that exact statement along with the message shown.
		MsgBox(Err.Description)
		SalvaInTxtComando(sql)
		Resume Next
	End Sub
#End Region

End Class
