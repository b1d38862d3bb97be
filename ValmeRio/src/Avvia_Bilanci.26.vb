' The form builds and runs SQL for a project balance report and keeps the ledger's local-balance
' columns in step with the currency picked in the DCValute combo. StampaBilancioCeeProgValute
' drops and recreates the view EstrazioneBilancioProgetto as a UNION of two grouped queries over
' the ledger table named by NomeContabilità, then can refresh the report links. The currency
' handlers share Id_Valuta, C_Sede, C_Coord, C_Stato and C_Progetto with the rest of the form. For
' id 1001 (the euro) they copy the euro amounts into DareBLoco/AvereBLoco at rate 1 and hide the
' three rate options; for any other currency the options are shown so a rate can be applied
' through Applica_NewTassiBilLoco.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports ADODB.CursorLocationEnum
Partial Friend Class Avvia_Bilanci
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' IsoValuta, DataIni and DataFin are written into every row as literal columns. Opzione splits
	''' the totals per currency by adding P.idvaluta to both the select list and the grouping.
	''' Report decides whether RefreshLinks runs once the view exists.
	''' </summary>
	Sub StampaBilancioCeeProgValute(ByRef DataIni As Date, ByRef DataFin As Date, ByRef C_Progetto As Double, ByRef IsoValuta As String, ByRef Opzione As Boolean, ByVal Report As Boolean)
		
		Dim sql As String
		
		' If any of the four required values is missing, the call ends before the existing view is
		' touched.
		If IsNothing.IsNt(DataIni) Then Exit Sub
		If IsNothing.IsNt(DataFin) Then Exit Sub
		If IsNothing.IsNt(C_Progetto) Then Exit Sub
		If IsNothing.IsNt(IsoValuta) Then Exit Sub
		
        On Error GoTo L0
		On Error Resume Next
		
		' Dropping first lets CREATE VIEW succeed on repeated runs; on the first run there is no
		' view, and under Resume Next the failed drop passes silently.
		sql = "drop view EstrazioneBilancioProgetto "
		EseguiSqlComm(sql)
		
		sql = "Create view EstrazioneBilancioProgetto as ("
		
		sql = sql & vbCrLf & " SELECT "
		' Doubling apostrophes keeps a currency code that contains one a valid SQL literal.
		sql = sql & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        ' The dates use Date's default string form as plain text columns, while the WHERE clause
        ' formats them through StringaData.
        sql = sql & vbCrLf & "'" & DataIni & "' as Inizio , "
        sql = sql & vbCrLf & "'" & DataFin & "' as Fine , "
		sql = sql & vbCrLf & " OrdineBilancio.Ordine, "
		sql = sql & vbCrLf & " OrdineBilancio.IDMacro, "
		sql = sql & vbCrLf & " gruppicoge.IdGruppi, "
		sql = sql & vbCrLf & " OrdineBilancio.Natura, "
		sql = sql & vbCrLf & " GruppiCogeRiclCee.IdGruppoC, "
		sql = sql & vbCrLf & " GruppiCogeRiclCee.Conto, "
		sql = sql & vbCrLf & " EGCR.Conto As Mastro, "
		sql = sql & vbCrLf & " gruppicoge.Gruppi, "
		sql = sql & vbCrLf & " gruppicoge.Sottogruppi, "
		sql = sql & vbCrLf & " gruppicoge.category,  "
		sql = sql & vbCrLf & " gruppicoge.Number, "
		sql = sql & vbCrLf & " conti.Contoreport, "
        sql = sql & vbCrLf & " conti.NomeConto AS Dettagli, "
        ' Euro nets the importo columns and Saldo nets the euro columns, each rounded to two
        ' decimals; for example, deposits of 100 and withdrawals of 30 give 70.00.
        sql = sql & vbCrLf & " cast(Sum(importoDepositi-importoprelievi) AS decimal(18, 2)) As Euro, "
        sql = sql & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo, "
        sql = sql & vbCrLf & " P.idprogettorendiconto as idprogettorendiconto"
		
		' Every optional column added here has to be repeated in the GROUP BY and in the second
		' SELECT, in the same position, or the UNION's column lists no longer match.
		If Opzione = True Then
			sql = sql & vbCrLf & ",P.idvaluta"
		End If
		
		' C_Sede takes precedence over C_Coord for the constant idSedeCompetenza column; when
		' neither is set, the column is left out of the view entirely.
		If IsNothing.IsNt(C_Sede) = False Then
			sql = sql & vbCrLf & ", " & C_Sede & " as idSedeCompetenza"
		Else
			If IsNothing.IsNt(C_Coord) = False Then
				sql = sql & vbCrLf & ", " & C_Coord & " as idSedeCompetenza"
			End If
		End If
		
		
		If IsNothing.IsNt(Id_Area) = False Then
			sql = sql & vbCrLf & ", " & Id_Area & " as idAreaBil"
		End If
		
		sql = sql & vbCrLf & " FROM "
		sql = sql & vbCrLf & "        conti INNER JOIN"
		sql = sql & vbCrLf & "        OrdineBilancio INNER JOIN"
		sql = sql & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
		sql = sql & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
		' The ledger table is aliased P; the site, date, project and subquery conditions below all
		' refer to that alias.
		sql = sql & vbCrLf & "        INNER JOIN " & NomeContabilità & "  P ON  conti.IdConto = P.IDConto "
		' These are LEFT joins, so accounts with no reclassification row are kept. The second join
		' reads the same table again as EGCR, so that the parent code's Conto is exposed as
		' Mastro.
		sql = sql & vbCrLf & "         LEFT OUTER JOIN GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
		sql = sql & vbCrLf & "         GruppiCoge.IdMacro = GruppiCogeRiclCee.IDMacroContiCoge"
		sql = sql & vbCrLf & "        LEFT Join GruppiCogeRiclCee EGCR ON EGCR.IdCodice  = GruppiCogeRiclCee.IdGruppoC AND"
		sql = sql & vbCrLf & "        EGCR.IDMacroContiCoge = GruppiCogeRiclCee.IDMacroContiCoge"
		
		' AreeGeografiche is joined only for a coordination filter, because the OR condition below
		' refers to it. As an INNER join, it drops ledger rows whose IdSedeAmm has no area row.
		If IsNothing.IsNt(C_Coord) = False Then
			sql = sql & vbCrLf & "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
		End If
		
		sql = sql & vbCrLf & " WHERE "
		' The first half covers accounts with idmastro 1 or 4 over exactly DataIni to DataFin; the
		' second half uses idmastro 2 or 3 with a possibly earlier start.
		sql = sql & vbCrLf & " (conti.idmastro = 1 or conti.idmastro = 4) and  "
		sql = sql & vbCrLf & " P.DataTransazione Between "
		sql = sql & StringaData(DataIni) & vbCrLf & " And " & StringaData(DataFin)
		
		
		
		' A site filter matches only the competence site. A coordination filter also accepts rows
		' whose admin site, or whose area's principal site, equals C_Coord.
		If IsNothing.IsNt(C_Sede) = False Then
			
			sql = sql & vbCrLf & " and ("
			sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Sede
			sql = sql & vbCrLf & "   )"
			
		Else
			If IsNothing.IsNt(C_Coord) = False Then
				
				sql = sql & vbCrLf & " and ("
				sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Coord
				sql = sql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
				sql = sql & vbCrLf & "  Or "
				sql = sql & vbCrLf & " P.idsedeamm= " & C_Coord
				sql = sql & vbCrLf & "   )"
				
			End If
		End If
		
		
		' When Check3 is checked, only transactions that have some line on the opening account are
		' kept. When it is unchecked, any transaction with a line on either closing account is
		' excluded. The subquery matches lines of the same transaction by NumeroTransazione
		' together with idsede.
		If Check3.CheckState = System.Windows.Forms.CheckState.Checked Then
			sql = sql & vbCrLf & " and ( EXISTS"
			sql = sql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
			sql = sql & vbCrLf & "  WHERE"
			sql = sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
			sql = sql & vbCrLf & " and B.idsede = P.idsede"
			sql = sql & vbCrLf & " and ("
			sql = sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoApertura
			sql = sql & vbCrLf & " )))  "
		Else
			sql = sql & vbCrLf & " and (NOT EXISTS"
			sql = sql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
			sql = sql & vbCrLf & "  WHERE"
			sql = sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
			sql = sql & vbCrLf & " and B.idsede = P.idsede"
			sql = sql & vbCrLf & " and ("
			sql = sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraP
			sql = sql & vbCrLf & " or"
			sql = sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraE
			sql = sql & vbCrLf & " )))  "
			
		End If
		
		sql = sql & vbCrLf & " GROUP BY "
		sql = sql & vbCrLf & " OrdineBilancio.Ordine, "
		sql = sql & vbCrLf & " OrdineBilancio.IDMacro, "
		sql = sql & vbCrLf & " gruppicoge.IdGruppi, "
		sql = sql & vbCrLf & " OrdineBilancio.Natura, "
		sql = sql & vbCrLf & " GruppiCogeRiclCee.IdGruppoC, "
		sql = sql & vbCrLf & " GruppiCogeRiclCee.Conto, "
		sql = sql & vbCrLf & " EGCR.Conto, "
		sql = sql & vbCrLf & " gruppicoge.Gruppi, "
		sql = sql & vbCrLf & " gruppicoge.Sottogruppi, "
		sql = sql & vbCrLf & " gruppicoge.category,  "
		sql = sql & vbCrLf & " gruppicoge.Number, "
		sql = sql & vbCrLf & " conti.Contoreport, "
		sql = sql & vbCrLf & " conti.NomeConto, "
		
		
		If Opzione = True Then
			sql = sql & vbCrLf & " P.idvaluta,"
		End If
        sql = sql & vbCrLf & " P.idprogettorendiconto"
        ' idprogettorendiconto is a grouping column, so filtering it in HAVING keeps the same rows
        ' as a WHERE filter would. C_Progetto is concatenated in Double's default string form.
        sql = sql & vbCrLf & " HAVING (((P.idprogettorendiconto)="
		sql = sql & C_Progetto & "))"
		
        ' UNION also removes rows that turn out identical across the two halves.
        sql = sql & vbCrLf & " UNION "
        sql = sql & " SELECT "
        sql = sql & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        sql = sql & vbCrLf & "'" & DataIni & "' as Inizio , "
        sql = sql & vbCrLf & "'" & DataFin & "' as Fine , "
        sql = sql & vbCrLf & " OrdineBilancio.Ordine, "
        sql = sql & vbCrLf & " OrdineBilancio.IDMacro, "
        sql = sql & vbCrLf & " gruppicoge.IdGruppi, "
        sql = sql & vbCrLf & " OrdineBilancio.Natura, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.IdGruppoC, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.Conto, "
        sql = sql & vbCrLf & " EGCR.Conto As Mastro, "
        sql = sql & vbCrLf & " gruppicoge.Gruppi, "
        sql = sql & vbCrLf & " gruppicoge.Sottogruppi, "
        sql = sql & vbCrLf & " gruppicoge.category,  "
        sql = sql & vbCrLf & " gruppicoge.Number, "
        sql = sql & vbCrLf & " conti.Contoreport, "
        sql = sql & vbCrLf & " conti.NomeConto AS Dettagli, "
        sql = sql & vbCrLf & " cast(Sum(importoDepositi-importoprelievi) AS decimal(18, 2)) As Euro, "
		sql = sql & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo, "
		sql = sql & vbCrLf & " P.idprogettorendiconto"
		If Opzione = True Then
			sql = sql & vbCrLf & ",P.idvaluta"
		End If
		
		If IsNothing.IsNt(C_Sede) = False Then
			sql = sql & vbCrLf & ", " & C_Sede & " as idSedeCompetenza"
		Else
			If IsNothing.IsNt(C_Coord) = False Then
				sql = sql & vbCrLf & ", " & C_Coord & " as idSedeCompetenza"
			End If
		End If
		
		
		If IsNothing.IsNt(Id_Area) = False Then
			sql = sql & vbCrLf & ", " & Id_Area & " as idAreaBil"
		End If
		
		sql = sql & vbCrLf & " FROM "
		sql = sql & vbCrLf & "        conti INNER JOIN"
		sql = sql & vbCrLf & "        OrdineBilancio INNER JOIN"
		sql = sql & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
		sql = sql & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
		sql = sql & vbCrLf & "        INNER JOIN " & NomeContabilità & " P ON conti.IdConto = P.IDConto "
		sql = sql & vbCrLf & "         LEFT OUTER JOIN GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
		sql = sql & vbCrLf & "         GruppiCoge.IdMacro = GruppiCogeRiclCee.IDMacroContiCoge"
		sql = sql & vbCrLf & "        LEFT Join GruppiCogeRiclCee EGCR ON EGCR.IdCodice  = GruppiCogeRiclCee.IdGruppoC AND"
		sql = sql & vbCrLf & "        EGCR.IDMacroContiCoge = GruppiCogeRiclCee.IDMacroContiCoge"
		
		If IsNothing.IsNt(C_Coord) = False Then
			sql = sql & vbCrLf & "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
		End If
		
		sql = sql & vbCrLf & " WHERE "
		sql = sql & vbCrLf & " (conti.idmastro = 2 or conti.idmastro = 3) and  "
		sql = sql & vbCrLf & " (P.DataTransazione BETWEEN "
		' The second half starts at DataIni only when DataIni's year is earlier than
		' F_DataEsercizio's year; otherwise it starts at F_DataEsercizio. For example, with both
		' in year N, the range runs from F_DataEsercizio to DataFin whatever DataIni is.
		If Year(DataIni) < Year(F_DataEsercizio) Then
			sql = sql & StringaData(DataIni)
		Else
			sql = sql & StringaData(F_DataEsercizio)
		End If
		sql = sql & vbCrLf & " AND " & StringaData(DataFin)
		sql = sql & vbCrLf & " )"
		
		If IsNothing.IsNt(C_Sede) = False Then
			
			sql = sql & vbCrLf & " and ("
			sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Sede
			sql = sql & vbCrLf & "   )"
			
		Else
			If IsNothing.IsNt(C_Coord) = False Then
				
				sql = sql & vbCrLf & " and ("
				sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Coord
				sql = sql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
				sql = sql & vbCrLf & "  Or "
				sql = sql & vbCrLf & " P.idsedeamm= " & C_Coord
				sql = sql & vbCrLf & "   )"
				
			End If
		End If
		
		
		If Check3.CheckState = System.Windows.Forms.CheckState.Checked Then
			sql = sql & vbCrLf & " and ( EXISTS"
			sql = sql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
			sql = sql & vbCrLf & "  WHERE"
			sql = sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
			sql = sql & vbCrLf & " and B.idsede = P.idsede"
			sql = sql & vbCrLf & " and ("
			sql = sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoApertura
			sql = sql & vbCrLf & " )))  "
		Else
			sql = sql & vbCrLf & " and (NOT EXISTS"
			sql = sql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
			sql = sql & vbCrLf & "  WHERE"
			sql = sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
			sql = sql & vbCrLf & " and B.idsede = P.idsede"
			sql = sql & vbCrLf & " and ("
			sql = sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraP
			sql = sql & vbCrLf & " or"
			sql = sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraE
			sql = sql & vbCrLf & " )))  "
			
		End If
		
		sql = sql & vbCrLf & " GROUP BY "
		sql = sql & vbCrLf & " OrdineBilancio.Ordine, "
		sql = sql & vbCrLf & " OrdineBilancio.IDMacro, "
		sql = sql & vbCrLf & " gruppicoge.IdGruppi, "
		sql = sql & vbCrLf & " OrdineBilancio.Natura, "
		sql = sql & vbCrLf & " GruppiCogeRiclCee.IdGruppoC, "
		sql = sql & vbCrLf & " GruppiCogeRiclCee.Conto, "
		sql = sql & vbCrLf & " EGCR.Conto, "
		sql = sql & vbCrLf & " gruppicoge.Gruppi, "
		sql = sql & vbCrLf & " gruppicoge.Sottogruppi, "
		sql = sql & vbCrLf & " gruppicoge.category,  "
		sql = sql & vbCrLf & " gruppicoge.Number, "
		sql = sql & vbCrLf & " conti.Contoreport, "
		sql = sql & vbCrLf & " conti.NomeConto, "
		
		
		If Opzione = True Then
			sql = sql & vbCrLf & " P.idvaluta,"
		End If
        sql = sql & vbCrLf & " P.idprogettorendiconto"
        sql = sql & vbCrLf & " HAVING (((P.idprogettorendiconto)="
		sql = sql & C_Progetto & "))"
		' Closes the parenthesis opened after "as" in CREATE VIEW.
		sql = sql & vbCrLf & " )"
		
        ' From here on, an error shows its message and execution resumes at the next statement, so
        ' RefreshLinks can still run after a failed CREATE.
        On Error GoTo L0
        cn.Execute(sql)

        If Report = True Then
            RefreshLinks()
        End If


        Exit Sub
L0:
        MsgBox(Err.Description)
        Resume Next
	End Sub
	
	''' <summary>
	''' Id_Valuta set here is read later by the option handlers and by DCValute_Enter.
	''' </summary>
	Private Sub DCValute_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCValute.SelectionChangeCommitted
		
		If DCValute.SelectedValue Is Nothing Then Exit Sub
		
		
		' Failures reading the selection pass without a message; the euro update below reports
		' its own.
		On Error Resume Next
		
		Id_Valuta = DCValute.SelectedValue
		DCValute.Text = DCValute.GetItemText(DCValute.SelectedItem)
		
		
		' The update below runs only while the euro id is selected; selecting any other currency
		' leaves the ledger columns as they are.
		If Id_Valuta = 1001 Then '' soltanto per l' Euro
			On Error GoTo L0
			
			
			' Every ledger row dated between the DataInizio and DataFine texts gets its euro
			' amounts as local amounts at rate 1. If either text is not a date, CDate raises an
			' error, which L0 reports.
			sql = " update " & NomeContabilità & " set  "
			sql = sql & vbCrLf & "  DareBLoco = Eurodepositi "
			sql = sql & vbCrLf & " , AvereBLoco = Europrelievi "
			sql = sql & vbCrLf & " , TassoBil =1"
			sql = sql & vbCrLf & " where "
			sql = sql & vbCrLf & " ("
			sql = sql & vbCrLf & " datatransazione "
			sql = sql & vbCrLf & " between "
			sql = sql & StringaData(CDate(DataInizio.Text))
			sql = sql & vbCrLf & " AND "
			sql = sql & StringaData(CDate(DataFine.Text))
			sql = sql & vbCrLf & " ) "
			
			' The scope narrows by the first value that is set: site, then coordination, then
			' state (through the condition SediBilAmm returns), then project. If none is set,
			' every row in the date range is updated. Unlike the view's filter, a site here also
			' matches the admin site.
			If IsNothing.IsNt(C_Sede) = False Then
				
				sql = sql & vbCrLf & " and (idsedecompetenza = " & C_Sede
				sql = sql & vbCrLf & " Or idsedeamm = " & C_Sede
				sql = sql & vbCrLf & " ) "
				
			Else
				If IsNothing.IsNt(C_Coord) = False Then
					
					sql = sql & vbCrLf & " and (idsedecompetenza = " & C_Coord
					sql = sql & vbCrLf & " Or idsedeamm = " & C_Coord
					sql = sql & vbCrLf & " ) "
					
				Else
					
					If IsNothing.IsNt(C_Stato) = False Then
						
						StringaUtile = SediBilAmm(NomeContabilità, C_Stato)
						
						sql = sql & vbCrLf & " and "
						sql = sql & vbCrLf & StringaUtile
						
					Else
						If IsNothing.IsNt(C_Progetto) = False Then
							sql = sql & vbCrLf & " and idprogettorendiconto =" & C_Progetto
						End If
					End If
				End If
			End If
			
            cn.Execute(sql)
			
			' The euro rate is fixed at 1, so the rate options are hidden.
			Option1.Visible = False
			Option4.Visible = False
			Option7.Visible = False
			
		Else
			
			
			Option1.Visible = True
			Option4.Visible = True
			Option7.Visible = True
			
		End If
		
		' Focus moves on to the start date, the next field to fill.
		DataInizio.Focus()
		
		Exit Sub
L0:
		MsgBox(Err.Description)
	End Sub
	
	''' <summary>
	''' Enter (13) and Tab (9) are swallowed and move focus to the start date instead.
	''' </summary>
	Private Sub DCValute_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCValute.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			e.Handled = True
			DataInizio.Focus()
		End If
	End Sub
	
	''' <summary>
	''' Defaults to 1001 when no currency is set. The combo is filled with ID as value and
	''' descrizione as text, then shows the current currency's description. A failed lookup leaves
	''' the text unchanged.
	''' </summary>
	Private Sub CaricaDcValute()
		
		If IsNothing.IsNt(Id_Valuta) Then Id_Valuta = 1001
		
		sql = "select ID, descrizione from valute order by descrizione"
		CaricaCB(DCValute, sql, "Descrizione", "ID")
		
		On Error Resume Next
		
        DCValute.Text = CaricaValore("valute", "descrizione", "id", Id_Valuta)
	End Sub
	
	''' <summary>
	''' Entering the combo repeats the euro update for the current dates and scope. This keeps the
	''' local columns in step before the user changes the selection.
	''' </summary>
	Private Sub DCValute_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCValute.Enter
		
		If IsNothing.IsNt(Id_Valuta) Then Id_Valuta = 1001
		
        DCValute.Text = CaricaValore("valute", "descrizione", "id", Id_Valuta)
		
		If Id_Valuta = 1001 Then '' soltanto per l' Euro
			
			sql = " update " & NomeContabilità & " set  "
			sql = sql & vbCrLf & "  DareBLoco = Eurodepositi "
			sql = sql & vbCrLf & " , AvereBLoco = Europrelievi "
			sql = sql & vbCrLf & " , TassoBil =1"
			sql = sql & vbCrLf & " where "
			sql = sql & vbCrLf & " ("
			sql = sql & vbCrLf & " datatransazione "
			sql = sql & vbCrLf & " between "
			sql = sql & StringaData(CDate(DataInizio.Text))
			sql = sql & vbCrLf & " AND "
			sql = sql & StringaData(CDate(DataFine.Text))
			sql = sql & vbCrLf & " ) "
			
			If IsNothing.IsNt(C_Sede) = False Then
				
				sql = sql & vbCrLf & " and (idsedecompetenza = " & C_Sede
				sql = sql & vbCrLf & " Or idsedeamm = " & C_Sede
				sql = sql & vbCrLf & " ) "
				
			Else
				If IsNothing.IsNt(C_Coord) = False Then
					
					sql = sql & vbCrLf & " and (idsedecompetenza = " & C_Coord
					sql = sql & vbCrLf & " Or idsedeamm = " & C_Coord
					sql = sql & vbCrLf & " ) "
					
				Else
					
					If IsNothing.IsNt(C_Stato) = False Then
						
						StringaUtile = SediBilAmm(NomeContabilità, C_Stato)
						
						sql = sql & vbCrLf & " and "
						sql = sql & vbCrLf & StringaUtile
						
					Else
						If IsNothing.IsNt(C_Progetto) = False Then
							sql = sql & vbCrLf & " and idprogettorendiconto =" & C_Progetto
						End If
					End If
				End If
			End If
			
            On Error GoTo L0
			
            cn.Execute(sql)
		End If

		' Selecting the whole text lets typing replace it.
		With DCValute
			.Select(0, Len(DCValute.Text))
		End With
		
        Exit Sub
L0:
        MsgBox(Err.Description)
        ' The failing statement is saved through SalvaInTxtComando before execution resumes.
        SalvaInTxtComando(sql)
		
        Resume Next
	End Sub
	
	''' <summary>
	''' Each option works as a one-shot button. It clears itself at once, and that second
	''' CheckedChanged, with Checked false, skips the body. Nothing runs unless a project, state or
	''' site is set and the user confirms. The mode passed to Applica_NewTassiBilLoco is 1 here.
	''' </summary>
	Private Sub Option1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option1.CheckedChanged
		If eventSender.Checked Then
			Option1.Checked = False
			If IsNothing.IsNt(C_Progetto) And IsNothing.IsNt(C_Stato) And IsNothing.IsNt(C_Sede) Then Exit Sub
            If MsgBox(S_ApplicoCambio, MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.No Then Exit Sub
			Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            Applica_NewTassiBilLoco(C_Progetto, C_Sede, C_Coord, DataInizio.Text, DataFine.Text, 1, DCValute.Text, Id_Valuta)
			Me.Cursor = System.Windows.Forms.Cursors.Default
			Exit Sub
			Resume Next
		End If
	End Sub
	''' <summary>
	''' Same flow as Option1 but passes mode 5.
	''' </summary>
	Private Sub Option7_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option7.CheckedChanged
		If eventSender.Checked Then
			Option7.Checked = False
			If IsNothing.IsNt(C_Progetto) And IsNothing.IsNt(C_Stato) And IsNothing.IsNt(C_Sede) Then Exit Sub
            If MsgBox(S_ApplicoCambio, MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.No Then Exit Sub
            Applica_NewTassiBilLoco(C_Progetto, C_Sede, C_Coord, DataInizio.Text, DataFine.Text, 5, DCValute.Text, Id_Valuta)
			Me.Cursor = System.Windows.Forms.Cursors.Default
			Exit Sub
			Resume Next
		End If
	End Sub
	''' <summary>
	''' Same flow as Option1 but passes mode 2.
	''' </summary>
	Private Sub Option4_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option4.CheckedChanged
		If eventSender.Checked Then
			Option4.Checked = False
			If IsNothing.IsNt(C_Progetto) And IsNothing.IsNt(C_Stato) And IsNothing.IsNt(C_Sede) Then Exit Sub
            If MsgBox(S_ApplicoCambio, MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.No Then Exit Sub
			Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            Applica_NewTassiBilLoco(C_Progetto, C_Sede, C_Coord, DataInizio.Text, DataFine.Text, 2, DCValute.Text, Id_Valuta)
			Me.Cursor = System.Windows.Forms.Cursors.Default
		Else
			Exit Sub
		End If
	End Sub
	
End Class
