' Rebuilds the NomeTabellaCaONG work table for the period from DataInizio to DataFine by running a
' fixed sequence of SQL statements on cn. It first inserts one row per account, currency, seat and
' project, holding the net Dare/Avere and deposit/withdrawal sums from partitadoppia. It then
' fills Loco, the per-project GrandTot on the C_DebitCaOng account, group totals, proportions and
' SaldoEnter amounts, with each step reading columns set by earlier ones. The last row of each
' project, currency and Loco group absorbs the remainder, and rows whose two balances are both
' zero are removed. A failing statement is shown, its SQL is saved through SalvaInTxtComando, and
' the sequence goes on with the next statement.
Partial Friend Class ChiusurPerFineEs
	Inherits System.Windows.Forms.Form

	Private Sub CaricaChiusureCaONG()
		On Error GoTo Err_

		' Nothing is rebuilt when IsNothing.IsNt holds for the end date text, so the table keeps
		' its previous contents.
		If IsNothing.IsNt(DataFine.Text) Then Return

		' Errors in building the date and in clearing the table are skipped silently rather than
		' sent to the handler.
		On Error Resume Next

		Me.Cursor = Cursors.WaitCursor
		Dim DataA As Date
		' DateSerial keeps only the year, month and day of DataFine, so DataA carries no time
		' part.
		DataA = DateSerial(Year(DataFine.Text), Month(DataFine.Text), Day(DataFine.Text))
		Me.Cursor = Cursors.AppStarting

		' The table is emptied first, so each call rebuilds it from scratch rather than adding to
		' earlier results.
		sql = "Delete from " & NomeTabellaCaONG
		cn.Execute(sql)

		On Error GoTo Err_

		' Columns are filled by position: Oneri goes to SaldoOneri, Proventi to SaldoOneriE,
		' IdProgettoRendiconto to IdProgetto and IdConto to IdContoOneri.
		sql = "INSERT INTO " & NomeTabellaCaONG & " ("
		sql &= vbCrLf & "  SaldoOneri"
		sql &= vbCrLf & " ,SaldoOneriE"
		sql &= vbCrLf & " ,IdProgetto  "
		sql &= vbCrLf & " ,IsoValuta  "
		sql &= vbCrLf & " ,IdSedeCompetenza "
		sql &= vbCrLf & " ,IdContoOneri  "
		sql &= vbCrLf & ") "

		sql &= vbCrLf & "SELECT"
		sql &= vbCrLf & "  Sum(DareRendiconto-AvereRendiconto) As Oneri"
		sql &= vbCrLf & " ,Sum(Eurodepositi-EuroPrelievi) As Proventi"
		sql &= vbCrLf & " ,P.IdProgettoRendiconto"
		sql &= vbCrLf & " ,P.IsoValuta  "
		sql &= vbCrLf & " ,P.IdSedeCompetenza "
		sql &= vbCrLf & " ,P.IdConto"

		sql &= vbCrLf & " from partitadoppia P "
		sql &= vbCrLf & " INNER JOIN TabellaContiSpesoSede CS ON CS.idConto = P.idConto     "
		sql &= vbCrLf & " where   datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(DataA)

		'#################################
		sql &= vbCrLf & " and NOT   (idprogettorendiconto =  10000001)"

		' Each of the three optional filters is added only when IsNothing.IsNt does not hold for
		' its value; otherwise every project, seat or account in the range is included.
		If IsNothing.IsNt(C_Progetto) Then
		Else
			sql &= vbCrLf & " and "
			sql &= vbCrLf & " (idprogettorendiconto = " & C_Progetto & " )"
		End If

		If IsNothing.IsNt(C_Sede) Then
		Else
			sql &= vbCrLf & " and (idsedecompetenza=" & C_Sede & " )"
		End If

		If IsNothing.IsNt(C_ContoF) Then
		Else
			sql &= vbCrLf & " and (P.idconto=" & C_ContoF & " )"
		End If
		'###########################

		sql &= vbCrLf & " GROUP BY "
		sql &= vbCrLf & " P.IDConto, "
		sql &= vbCrLf & " P.IsoValuta,  "
		sql &= vbCrLf & " P.IDsedecompetenza, "
		sql &= vbCrLf & " P.IdProgettorendiconto "

		' Groups are kept when their income balance or their expense balance is nonzero.
		sql &= vbCrLf & " HAVING SUM(P.EuroDepositi - P.EuroPrelievi) <>0 OR SUM(P.DareRendiconto - P.AvereRendiconto) <>0"


		On Error GoTo Err_
		cn.Execute(sql)


		' C_DebitCaOng must be set here, before the GrandTot and GrandTotE statements, because
		' they concatenate it as the account filter.
		C_DebitCaOng = F_IdContoTransitorioE()
		C_CreditCaOng = F_ProgettiCreditiOng()

		'--------------------------------

		DebitCaOng.Text = CaricaValore("conti", "ContoReport+' '+Nomeconto", "IdConto", C_DebitCaOng)
		CreditCaOng.Text = CaricaValore("conti", "ContoReport+' '+Nomeconto", "IdConto", C_CreditCaOng)

		'--------------------------------
		sql = "UPDATE " & NomeTabellaCaONG & " SET"
		' Loco is copied from Progetti.IncLoco of the row's project; rows with no matching project
		' get NULL.
		sql &= vbCrLf & " Loco= "
		sql &= vbCrLf & " (SELECT   IncLoco  from Progetti "
		sql &= vbCrLf & " WHERE  Id= " & NomeTabellaCaONG & ".IdProgetto"
		sql &= vbCrLf & " )"
		cn.Execute(sql)

		' Loco must be non-NULL before the group statements below, because they match rows with
		' Loco = Loco, and a NULL never equals anything.
		sql = "UPDATE " & NomeTabellaCaONG & " SET  Loco= 0 where Loco Is NULL"
		cn.Execute(sql)

		'-------------------------------GrandTot
		'---------------------

		sql = "UPDATE " & NomeTabellaCaONG & " SET"
		sql &= vbCrLf & " GrandTot= "
		sql &= vbCrLf & " (SELECT"
		sql &= vbCrLf & "  Sum(DareRendiconto-AvereRendiconto) As Oneri"
		sql &= vbCrLf & " from partitadoppia P "
		sql &= vbCrLf & " WHERE"
		sql &= vbCrLf & " datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(DataA)
		' GrandTot is the project's net Dare/Avere on the C_DebitCaOng account over the same
		' dates; the repeated subquery in WHERE leaves rows without such movements untouched, so
		' they stay NULL until they are zeroed below.
		sql &= vbCrLf & " AND IdProgettoRendiconto=" & NomeTabellaCaONG & ".IdProgetto"
		sql &= vbCrLf & " AND IdConto =" & C_DebitCaOng
		sql &= vbCrLf & " )"

		sql &= vbCrLf & " WHERE NOT"
		sql &= vbCrLf & " (SELECT"
		sql &= vbCrLf & "  Sum(DareRendiconto-AvereRendiconto) As Oneri"
		sql &= vbCrLf & " from partitadoppia P "
		sql &= vbCrLf & " WHERE"
		sql &= vbCrLf & " datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(DataA)
		sql &= vbCrLf & " AND IdProgettoRendiconto=" & NomeTabellaCaONG & ".IdProgetto"
		sql &= vbCrLf & " AND IdConto =" & C_DebitCaOng
		sql &= vbCrLf & " ) IS NULL"
		cn.Execute(sql)

		'-------------------------------

		sql = "UPDATE " & NomeTabellaCaONG & " SET"
		sql &= vbCrLf & " GrandTotE= "
		sql &= vbCrLf & " (SELECT"
		sql &= vbCrLf & "  Sum(Eurodepositi-EuroPrelievi) As Proventi"
		sql &= vbCrLf & " from partitadoppia P "
		sql &= vbCrLf & " WHERE"
		sql &= vbCrLf & " datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(DataA)
		sql &= vbCrLf & " AND IdProgettoRendiconto=" & NomeTabellaCaONG & ".IdProgetto"
		sql &= vbCrLf & " AND IdConto =" & C_DebitCaOng
		sql &= vbCrLf & " )"

		sql &= vbCrLf & " WHERE NOT"
		sql &= vbCrLf & " (SELECT"
		sql &= vbCrLf & " Sum(Eurodepositi-EuroPrelievi) As Proventi"
		sql &= vbCrLf & " from partitadoppia P "
		sql &= vbCrLf & " WHERE"
		sql &= vbCrLf & " datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(DataA)
		sql &= vbCrLf & " AND IdProgettoRendiconto=" & NomeTabellaCaONG & ".IdProgetto"
		sql &= vbCrLf & " AND  IdConto =" & C_DebitCaOng
		sql &= vbCrLf & " ) IS NULL"
		cn.Execute(sql)

		sql = "UPDATE " & NomeTabellaCaONG & " SET"
		' Totale is the sum of SaldoOneri over all rows sharing the project, currency and Loco, so
		' every row in a group gets the same value.
		sql &= vbCrLf & " Totale= "
		sql &= vbCrLf & " (SELECT "
		sql &= vbCrLf & "  SUM(SaldoOneri)  AS SaldoOneri "
		sql &= vbCrLf & "  FROM " & NomeTabellaCaONG & " AS P"
		sql &= vbCrLf & " WHERE IdProgetto = " & NomeTabellaCaONG & ".idProgetto"
		sql &= vbCrLf & " AND IsoValuta = " & NomeTabellaCaONG & ".IsoValuta"
		sql &= vbCrLf & " AND Loco = " & NomeTabellaCaONG & ".Loco"
		sql &= vbCrLf & " ) "
		cn.Execute(sql)

		sql = "UPDATE " & NomeTabellaCaONG & " SET"
		sql &= vbCrLf & " TotaleE= "
		sql &= vbCrLf & " (SELECT "
		sql &= vbCrLf & "  SUM(SaldoOneriE)  AS SaldoOneri "
		sql &= vbCrLf & "  FROM " & NomeTabellaCaONG & " AS P"
		sql &= vbCrLf & " WHERE IdProgetto = " & NomeTabellaCaONG & ".idProgetto"
		sql &= vbCrLf & " AND IsoValuta = " & NomeTabellaCaONG & ".IsoValuta"
		sql &= vbCrLf & " AND Loco = " & NomeTabellaCaONG & ".Loco"
		sql &= vbCrLf & " ) "
		cn.Execute(sql)

		sql = "UPDATE " & NomeTabellaCaONG & " SET"
		' Example: GrandTot -50 and Totale 200 give Prop 25. Rows with Totale 0 or NULL are
		' skipped, and a NULL GrandTot yields a NULL Prop.
		sql &= vbCrLf & " Prop=GrandTot/Totale*-100"
		sql &= vbCrLf & " Where Not Totale = 0"
		cn.Execute(sql)

		sql = "UPDATE " & NomeTabellaCaONG & " SET"
		sql &= vbCrLf & " PropE=GrandTotE/TotaleE*-100"
		sql &= vbCrLf & " Where Not TotaleE = 0"
		cn.Execute(sql)

		sql = "UPDATE " & NomeTabellaCaONG & " SET"
		' NULL proportions become 0, so SaldoEnter below becomes the full negated SaldoOneri for
		' those rows.
		sql &= vbCrLf & " Prop=0"
		sql &= vbCrLf & " Where Prop IS NULL"
		cn.Execute(sql)

		sql = "UPDATE " & NomeTabellaCaONG & " SET"
		sql &= vbCrLf & " PropE=0"
		sql &= vbCrLf & " Where PropE IS NULL"
		cn.Execute(sql)

		sql = "UPDATE " & NomeTabellaCaONG & " SET"
		' Example: SaldoOneri 80 with Prop 25 gives (80-20)*-1 = -60; rounding to two decimals can
		' leave a small remainder in the group.
		sql &= vbCrLf & " SaldoEnter=Round((SaldoOneri-(SaldoOneri*Prop/100))*-1,2)"
		cn.Execute(sql)

		sql = "UPDATE " & NomeTabellaCaONG & " SET"
		sql &= vbCrLf & " SaldoEnterE=Round((SaldoOneriE-(SaldoOneriE*PropE/100))*-1,2)"
		cn.Execute(sql)

		sql = " UPDATE " & NomeTabellaCaONG & " SET SaldoEnter = SaldoEnter"
		' Only the row with the highest Id in each group is changed; it loses the group's
		' SUM(SaldoOneri+SaldoEnter)+GrandTot, so the group's SaldoOneri+SaldoEnter then totals
		' -GrandTot. Example: rows 120/-90 and 80/-60 with GrandTot -50 give 50-50 = 0, so nothing
		' changes.
		sql &= vbCrLf & " - (SELECT SUM(SaldoOneri+SaldoEnter)+Max(GrandTot) FROM " & NomeTabellaCaONG & " C"
		sql &= vbCrLf & " WHERE IdProgetto = " & NomeTabellaCaONG & ".IdProgetto"
		sql &= vbCrLf & " AND IsoValuta = " & NomeTabellaCaONG & ".Isovaluta"
		sql &= vbCrLf & " AND Loco = " & NomeTabellaCaONG & ".Loco)"
		sql &= vbCrLf & " WHERE Id = "
		sql &= vbCrLf & " (SELECT Max(id) FROM " & NomeTabellaCaONG & " C"
		sql &= vbCrLf & " WHERE IdProgetto = " & NomeTabellaCaONG & ".IdProgetto"
		sql &= vbCrLf & " AND IsoValuta = " & NomeTabellaCaONG & ".Isovaluta"
		sql &= vbCrLf & " AND Loco = " & NomeTabellaCaONG & ".Loco)"
		' If GrandTot is NULL in the group, the subquery is NULL and this condition leaves the
		' last row unchanged.
		sql &= vbCrLf & " AND NOT "
		sql &= vbCrLf & " (SELECT SUM(SaldoOneri+SaldoEnter)+Max(GrandTot) FROM " & NomeTabellaCaONG & " C"
		sql &= vbCrLf & " WHERE IdProgetto = " & NomeTabellaCaONG & ".IdProgetto"
		sql &= vbCrLf & " AND IsoValuta = " & NomeTabellaCaONG & ".Isovaluta"
		sql &= vbCrLf & " AND Loco = " & NomeTabellaCaONG & ".Loco) IS NULL"
		cn.Execute(sql)

		sql = " UPDATE " & NomeTabellaCaONG & " SET SaldoEnterE = SaldoEnterE"
		sql &= vbCrLf & " - (SELECT SUM(SaldoOneriE+SaldoEnterE)+Max(GrandTotE) FROM " & NomeTabellaCaONG & " C"
		sql &= vbCrLf & " WHERE IdProgetto = " & NomeTabellaCaONG & ".IdProgetto"
		sql &= vbCrLf & " AND IsoValuta = " & NomeTabellaCaONG & ".Isovaluta"
		sql &= vbCrLf & " AND Loco = " & NomeTabellaCaONG & ".Loco)"
		sql &= vbCrLf & " WHERE Id = "
		sql &= vbCrLf & " (SELECT Max(id) FROM " & NomeTabellaCaONG & " C"
		sql &= vbCrLf & " WHERE IdProgetto = " & NomeTabellaCaONG & ".IdProgetto"
		sql &= vbCrLf & " AND IsoValuta = " & NomeTabellaCaONG & ".Isovaluta"
		sql &= vbCrLf & " AND Loco = " & NomeTabellaCaONG & ".Loco)"
		sql &= vbCrLf & " AND NOT "
		sql &= vbCrLf & " (SELECT SUM(SaldoOneriE+SaldoEnterE)+Max(GrandTotE) FROM " & NomeTabellaCaONG & " C"
		sql &= vbCrLf & " WHERE IdProgetto = " & NomeTabellaCaONG & ".IdProgetto"
		sql &= vbCrLf & " AND IsoValuta = " & NomeTabellaCaONG & ".Isovaluta"
		sql &= vbCrLf & " AND Loco = " & NomeTabellaCaONG & ".Loco) IS NULL"
		cn.Execute(sql)

		'---------------------------------------------------------
		' elimina vuoti--------------------------------
		'---------------------------------------------------------
		sql = "UPDATE  " & NomeTabellaCaONG & " SET SaldoOneri=0 where SaldoOneri IS NULL"
		' Zeroing the NULLs only after the proportion and adjustment steps means those steps still
		' saw NULL GrandTot values and skipped them.
		cn.Execute(sql)

		sql = "UPDATE  " & NomeTabellaCaONG & " SET SaldoOneriE=0 where SaldoOneriE IS NULL"
		cn.Execute(sql)

		sql = "UPDATE  " & NomeTabellaCaONG & " SET GrandTot=0 where GrandTot IS NULL"
		cn.Execute(sql)

		sql = "UPDATE  " & NomeTabellaCaONG & " SET GrandTotE=0 where GrandTotE IS NULL"
		cn.Execute(sql)

		' Rows that end with both balances zero, whatever their other columns, are dropped.
		sql = "delete from " & NomeTabellaCaONG & " where"
		sql &= vbCrLf & "  SaldoOneri=0"
		sql &= vbCrLf & " and SaldoOneriE  = 0"

		EseguiSqlComm(sql)

		' Exit Sub keeps a successful run from falling into the handler.
		Exit Sub

Err_:
		MsgBox(Err.Description)
		SalvaInTxtComando(sql)
		' Resume Next continues after the failing statement, so the later steps run even on an
		' incomplete table.
		Resume Next
	End Sub
End Class
