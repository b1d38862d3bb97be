' Rebuilds the work table named in NomeTabella from partitadoppia and then marks rows in it, all
' driven by the form's date box, Check1 and the C_Sede and C_Conto values. Inizializza asks for
' confirmation, regenerates the view, empties the table and inserts one net balance row per
' account, contact, badge, currency, branch and project grouping, from January 1 of the chosen
' year up to the chosen date. It then splits negative nets into the withdrawal columns, fills the
' per-account counts and minimum ids, deletes rows with single values or a zero balance, and sets
' spunta on rows whose euro balance nets to zero under several groupings. Every query reuses the
' shared sql string and the cn connection, and each step reads what the earlier ones wrote, so the
' order of the statements matters. CalcolaTotali and Ridimensiona are called only after the last
' update has run.
Partial Friend Class ChiusuraPatrimonialiCAuto
	Inherits System.Windows.Forms.Form
	
	
	''' <summary>
	''' Runs the whole rebuild in one pass. Nothing in the table changes if the date box fails the
	''' IsNt check or the user answers No, because both exits come before the delete.
	''' </summary>
	Private Sub Inizializza()
		
		'*******************************************************
		'*( Questa routine estrae i conti che hanno movimenti fino ad una determinata
		' *data e lo scrive in chiusurapatrimoniali il tutto viene fatto per data
		'* all'interno dell'anno e per sede (se non esiste la sede è visualizzata tutta
		'* la banca
		' *)
		'*******************************************************
		
		If IsNt(Data.Text) = True Then Exit Sub
		
		
		If MsgBox(S_Ricalcolo, MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
		If IsNt(C_Sede) Then C_Sede = 0
		On Error Resume Next
		
		' rigenera view
		CreaViewConta(DateSerial(Year(F_DataBilancio) + 1, 1, 1), CDate(Data.Text), C_Sede)
		
		' The table is emptied on every run, so its contents always reflect only the current date
		' and filters.
		EseguiSqlComm("delete from " & NomeTabella)
		
		DataComodo = F_DataEsercizio
	
		' Insert columns are matched to the SELECT list by position, and both lists hold 15 items.
		' A column added here needs a matching expression at the same position in the SELECT.
		sql = "INSERT INTO  " & NomeTabella & "   ("

		sql = sql + vbCrLf & " IdGruppo"
		sql = sql + vbCrLf & " ,idconto"
		sql = sql + vbCrLf & " ,IdContatto"
		sql = sql + vbCrLf & " , Badge"
		sql = sql + vbCrLf & " ,IdValuta"
		sql = sql + vbCrLf & " ,IdSedeCompetenza"
		sql = sql + vbCrLf & " ,IdSedeAmm"
		sql = sql + vbCrLf & " ,idprogettorendiconto"
		sql = sql + vbCrLf & " ,importodepositi,ImportoPrelievi"
		sql = sql + vbCrLf & " ,eurodepositi,Europrelievi"
		sql = sql + vbCrLf & " ,DValuta"
		sql = sql + vbCrLf & " ,AValuta"
		' aggiunto
		sql = sql + vbCrLf & " ,idprogetto"
		sql = sql + vbCrLf & " )"
		

		sql = sql + vbCrLf & " SELECT"
		sql = sql + vbCrLf & " partitadoppia.IDgruppo "
		sql = sql + vbCrLf & ", partitadoppia.IDConto "
		sql = sql + vbCrLf & ", partitadoppia.IDContatto "
		sql = sql + vbCrLf & ", partitadoppia.Badge "
		sql = sql + vbCrLf & ", partitadoppia.IDValuta "
		sql = sql + vbCrLf & ", partitadoppia.IDsedecompetenza "
		sql = sql + vbCrLf & ", partitadoppia.IDsedeamm "
		sql = sql + vbCrLf & ", partitadoppia.IdProgettorendiconto "
		' The net currency amount goes into importodepositi and a literal 0 into ImportoPrelievi.
		' The euro line below does the same, so each row starts with its whole net balance, sign
		' included, in the deposit column.
		sql = sql + vbCrLf & ", SUM(partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi)  AS [SaldoValuta],0 "
		sql = sql + vbCrLf & ", SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi) AS [SaldoEuro],0 "
		sql = sql + vbCrLf & ",0 AS [DValuta]"

		sql = sql + vbCrLf & ",0 AS [AValuta]"
		
		' idprogetto is not part of the GROUP BY, so it is read through this correlated lookup on
		' conti for each group's idconto.
		sql = sql + vbCrLf & ", (Select idprogetto from conti where idconto = Partitadoppia.idconto) "
		
		sql = sql + vbCrLf & " from partitadoppia  inner join conti C on c.idconto= partitadoppia.idconto"
		sql = sql + vbCrLf & " where "
		' The range runs from January 1 of the chosen date's year to the date itself. A June date,
		' for example, covers January 1 of that year through that June day.
		DataComodo = DateSerial(Year(CDate(Data.Text)), 1, 1)
		
		sql = sql + vbCrLf & " datatransazione between " & StringaData(DataComodo)
		DataComodo = DateSerial(Year(CDate(Data.Text)), Month(CDate(Data.Text)), Day(CDate(Data.Text)))
		
		sql = sql + vbCrLf & " and " & StringaData(DataComodo)
		

		' With a branch set, only rows whose idsedecompetenza matches it are summed.
		If IsNt(C_Sede) = False Then
			
			sql = sql + vbCrLf & " and "
			sql = sql + vbCrLf & " idsedecompetenza = "
			sql = sql & C_Sede
		End If 
		' aggiunto
		sql = sql + vbCrLf & " and c.idmastro between 2 and 3"
		' With an account set, the insert is limited to that single idconto.
		If IsNt(C_Conto) = False Then
			
			sql = sql + vbCrLf & " and "
			sql = sql + vbCrLf & " partitadoppia.IDConto = " & C_Conto
		End If 
		
		' When Check1 is ticked, rows carrying this project id are left out of the sums.
		If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
			sql = sql + vbCrLf & " and not partitadoppia.IdProgettorendiconto = 10000001"
		End If 

		' Applies only for dates before F_DataBilancio. It drops every row of any transaction,
		' matched on NumeroTransazione and idsede, that has a line on the account returned by
		' Id_contoChiusuraP or Id_contoChiusuraE.
		If CDate(Data.Text) < F_DataBilancio Then
			sql = sql + vbCrLf & " and (NOT EXISTS"
			sql = sql + vbCrLf & " (SELECT  numerotransazione FROM  partitadoppia AS B "
			sql = sql + vbCrLf & "  WHERE"
			sql = sql + vbCrLf & " B.NumeroTransazione = partitadoppia.NumeroTransazione"
			sql = sql + vbCrLf & " and B.idsede = partitadoppia.idsede"
			sql = sql + vbCrLf & " and ("
			sql = sql + vbCrLf & " b.idconto = " & Id_contoChiusuraP()
			sql = sql + vbCrLf & " or"
			sql = sql + vbCrLf & " b.idconto = " & Id_contoChiusuraE()
			sql = sql + vbCrLf & " )))  "
		End If
		
		sql = sql + vbCrLf & " GROUP BY "
		sql = sql + vbCrLf & " partitadoppia.IDgruppo, "
		sql = sql + vbCrLf & " partitadoppia.Badge, "
		sql = sql + vbCrLf & " partitadoppia.IDConto, "
		sql = sql + vbCrLf & " partitadoppia.IDContatto, "
		sql = sql + vbCrLf & " partitadoppia.IDValuta, "
		sql = sql + vbCrLf & " partitadoppia.IDsedecompetenza, "
		sql = sql + vbCrLf & " partitadoppia.IDsedeamm, "
		sql = sql + vbCrLf & " partitadoppia.IdProgettorendiconto "
		' Groups whose currency and euro nets are both zero are never inserted.
		sql = sql + vbCrLf & " having "
		sql = sql + vbCrLf & " (SUM(partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi) <>0  "
		sql = sql + vbCrLf & " or SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi)<>0"
		sql = sql + vbCrLf & " )"


		
		' From here on, a failing statement shows its error text and execution resumes with the
		' next statement (see L0).
		On Error GoTo L0
		cn.Execute(sql)
		' rendi zero le quantita negative sotto i 2 campi in esame
		sql = "UPDATE  " & NomeTabella & "  SET"
		' The order is required here. The positive amount is copied to the withdrawal column
		' before the deposit is zeroed; if the zeroing ran first, the WHERE would match nothing
		' and the amount would be lost. A net of -150, for example, becomes deposits 0 and
		' withdrawals 150.
		sql = sql & vbCrLf & " ImportoPrelievi =importodepositi *-1 "
		sql = sql & vbCrLf & " WHERE importodepositi < 0 "
		cn.Execute(sql)
		sql = "UPDATE  " & NomeTabella & "  SET"
		sql = sql & vbCrLf & " importodepositi =0 "
		sql = sql & vbCrLf & " WHERE importodepositi < 0 "
		cn.Execute(sql)
		' rendi zero le quantita negative sotto i 2 campi in esame
		sql = "UPDATE  " & NomeTabella & "  SET"
		' This is the same two-step split for the euro columns, with the copy again running before
		' the zeroing.
		sql = sql & vbCrLf & " Europrelievi =eurodepositi *-1 "
		sql = sql & vbCrLf & " WHERE eurodepositi < 0 "

		cn.Execute(sql)
		sql = "UPDATE  " & NomeTabella & "  SET"
		sql = sql & vbCrLf & " eurodepositi =0 "
		sql = sql & vbCrLf & " WHERE eurodepositi < 0 "

		cn.Execute(sql)
		
		' rendi zero le quantita negative sotto i 2 campi in esame per la valuta
		sql = "UPDATE  " & NomeTabella & "  SET"
		sql = sql & vbCrLf & " AValuta =DValuta *-1 "
		sql = sql & vbCrLf & " WHERE DValuta < 0 "
		cn.Execute(sql)
		' rendi zero le quantita negative sotto i 2 campi in esame
		sql = "UPDATE  " & NomeTabella & "  SET"
		sql = sql & vbCrLf & " DValuta =0 "
		sql = sql & vbCrLf & " WHERE DValuta < 0 "
		cn.Execute(sql)
		

		' This is a correlated count per idconto and idcontatto. The GROUP BY yields at most one
		' row, and when no row matches, C_Valuta becomes NULL.
		sql = "update  " & NomeTabella & " set C_Valuta = "
		sql = sql & vbCrLf & "( select count(IdValuta) as Con"
		sql = sql & vbCrLf & "  from RaggruppaValuteConti  "
		sql = sql & vbCrLf & "  Where idconto = " & NomeTabella & ".idconto"
		sql = sql & vbCrLf & "  AND idcontatto = " & NomeTabella & ".idcontatto"
		sql = sql & vbCrLf & "  group by IdConto, idcontatto)"
		EseguiSqlComm(sql)
		
		' The lowest currency id used by this account and contact in partitadoppia between
		' Id_DataEsercizio and the chosen date.
		sql = "update  " & NomeTabella & " set min_Valuta = "
		sql = sql & vbCrLf & "(  select Min(IdValuta) as Con"
		sql = sql & vbCrLf & " from partitadoppia  "
		sql = sql & vbCrLf & " where "
		sql = sql & vbCrLf & " datatransazione between " & StringaData(Id_DataEsercizio)
		sql = sql & vbCrLf & " and " & StringaData(Data.Text)
		sql = sql & vbCrLf & " and  idconto = " & NomeTabella & ".idconto"
		sql = sql & vbCrLf & " and  idcontatto = " & NomeTabella & ".idcontatto"
		sql = sql & vbCrLf & "   ) "
		EseguiSqlComm(sql)
		
		
		' Counts projects for the account and contact from RaggruppaProgettiConti, and
		' min_progetto below takes the lowest project id from partitadoppia over the same range as
		' min_Valuta.
		sql = "update  " & NomeTabella & " set C_Progetto = "
		sql = sql & vbCrLf & "(  select count(IdProgettoRendiconto)  as Con"
		sql = sql & vbCrLf & " from RaggruppaProgettiConti  "
		sql = sql & vbCrLf & "  Where idconto = " & NomeTabella & ".idconto"
		sql = sql & vbCrLf & "  AND idcontatto = " & NomeTabella & ".idcontatto"
		sql = sql & vbCrLf & "  group by IdConto, idcontatto)"
		EseguiSqlComm(sql)
		sql = "update  " & NomeTabella & " set min_progetto = "
		sql = sql & vbCrLf & "(  select Min(IdProgettoRendiconto) as Con"
		sql = sql & vbCrLf & " from partitadoppia  "
		sql = sql & vbCrLf & " where "
		sql = sql & vbCrLf & " datatransazione between " & StringaData(Id_DataEsercizio)
		sql = sql & vbCrLf & " and " & StringaData(Data.Text)
		sql = sql & vbCrLf & " and  idconto = " & NomeTabella & ".idconto"
		sql = sql & vbCrLf & " and  idcontatto = " & NomeTabella & ".idcontatto"
		sql = sql & vbCrLf & "   ) "
		EseguiSqlComm(sql)
		
		
		
		' Counts the competence branches for the account and contact, using the same pattern as
		' the currency count.
		sql = "update  " & NomeTabella & " set C_Comp = "
		sql = sql & vbCrLf & "(  select count(IdSedeCompetenza)  as Con"
		sql = sql & vbCrLf & " from RaggruppaBranchConti  "
		sql = sql & vbCrLf & "  Where idconto = " & NomeTabella & ".idconto"
		sql = sql & vbCrLf & "  AND idcontatto = " & NomeTabella & ".idcontatto"
		sql = sql & vbCrLf & "  group by IdConto, idcontatto)"
		EseguiSqlComm(sql)
		
		sql = "update  " & NomeTabella & " set min_comp = "
		sql = sql & vbCrLf & "(  select Min(IdSedeCompetenza) as Con"
		sql = sql & vbCrLf & " from partitadoppia  "
		sql = sql & vbCrLf & " where "
		sql = sql & vbCrLf & " datatransazione between " & StringaData(Id_DataEsercizio)
		sql = sql & vbCrLf & " and " & StringaData(Data.Text)
		sql = sql & vbCrLf & " and  idconto = " & NomeTabella & ".idconto"
		sql = sql & vbCrLf & " and  idcontatto = " & NomeTabella & ".idcontatto"
		sql = sql & vbCrLf & "   ) "
		
		EseguiSqlComm(sql)
		sql = "update  " & NomeTabella & " set C_Amm = "
		sql = sql & vbCrLf & "(  select count(IdSedeAmm)  as Con"
		sql = sql & vbCrLf & " from RaggruppaFieldConti  "
		sql = sql & vbCrLf & "  Where idconto = " & NomeTabella & ".idconto"
		sql = sql & vbCrLf & "  AND idcontatto = " & NomeTabella & ".idcontatto"
		sql = sql & vbCrLf & "  group by IdConto, idcontatto)"
		EseguiSqlComm(sql)
		' Unlike the other minimums, this range starts at F_DataEsercizio.
		sql = "update  " & NomeTabella & " set Min_Amm = "
		sql = sql & vbCrLf & "(  select Min(IdSedeAmm) as Con"
		sql = sql & vbCrLf & " from partitadoppia  "
		sql = sql & vbCrLf & " where "
		sql = sql & vbCrLf & " datatransazione between " & StringaData(F_DataEsercizio)
		sql = sql & vbCrLf & " and " & StringaData(Data.Text)
		
		sql = sql & vbCrLf & " and  idconto = " & NomeTabella & ".idconto"
		sql = sql & vbCrLf & " and  idcontatto = " & NomeTabella & ".idcontatto"
		sql = sql & vbCrLf & "   ) "
		EseguiSqlComm(sql)
		
		Label8.Text = ""
		ProgressBar1.Visible = False
		' A NULL idcontatto never equals anything in the correlated lookups below, so
		' contact-keyed matches can only find these rows after this step. The counts above were
		' computed while the value was still NULL.
		sql = "update  " & NomeTabella & " set idcontatto = 0 where"
		sql = sql & vbCrLf & " idcontatto is null "
		EseguiSqlComm(sql)
		
		' A missing or zero minimum is replaced by a fixed default. The project default is the
		' same id that the Check1 filter excludes.
		sql = "update  " & NomeTabella & " set Min_Comp = 1 where Min_Comp = 0 or Min_Comp is null"
		EseguiSqlComm(sql)
		sql = "update  " & NomeTabella & " set Min_Progetto = 10000001 where Min_Progetto = 0 or Min_Progetto is null"
		EseguiSqlComm(sql)
		sql = "update  " & NomeTabella & " set Min_Valuta = 1001 where Min_Valuta = 0 or Min_Valuta is null"
		EseguiSqlComm(sql)
		sql = "update  " & NomeTabella & " set DValuta = 0 where DValuta  is null"
		EseguiSqlComm(sql)
		sql = "update  " & NomeTabella & " set AValuta = 0 where AValuta  is null"
		EseguiSqlComm(sql)
		

		sql = "update " & NomeTabella & " set spunta = 0 "
		EseguiSqlComm(sql)
		
		' Removes rows whose account and contact have exactly one currency, project, competence
		' branch and admin branch. Rows where any count is NULL stay, because NULL = 1 is not
		' true.
		sql = "delete from " & NomeTabella
		sql = sql & vbCrLf & "  where"
		sql = sql & vbCrLf & "  C_Valuta = 1"
		sql = sql & vbCrLf & " and  C_Progetto = 1"
		sql = sql & vbCrLf & " and  C_comp = 1"
		sql = sql & vbCrLf & " and  C_amm = 1"
		EseguiSqlComm(sql)
		
		' Marks rows whose idconto and idcontatto pair still occurs more than once after the
		' delete.
		sql = "update " & NomeTabella & " set spunta = 1 "
		sql = sql & vbCrLf & " where exists ("
		sql = sql & vbCrLf & " Select Count(idConto) as Conta from " & NomeTabella & " P "
		sql = sql & vbCrLf & " where "
		sql = sql & vbCrLf & " P.idConto =" & NomeTabella & ".idConto " & " and P.idcontatto =" & NomeTabella & ".idContatto"
		sql = sql & vbCrLf & " group by idConto"
		sql = sql & vbCrLf & " having Count(idConto)> 1 "
		sql = sql & vbCrLf & " ) "
		EseguiSqlComm(sql)
		
		ProgressBar1.Visible = False
		
		
		' Removes rows whose currency and euro nets are both zero. After the split, depositi minus
		' prelievi equals the original net.
		sql = "delete from " & NomeTabella
		sql = sql & vbCrLf & "  where"
		sql = sql & vbCrLf & "  (ImportoDepositi -  ImportoPrelievi) =0"
		sql = sql & vbCrLf & " and  (EuroDepositi - EuroPrelievi) =0"
		EseguiSqlComm(sql)
		
		'*************************************************************
		'*( Se la quantita e' in euri o in valuta
		' *Rimuove questi conti generndo un errore non pericoloso nella prx query
		' *)
		'*************************************************************
		' i saldi in euro non sono 0
		
		On Error GoTo L0
		
		
		' Every mark is cleared, so the flags set from here on start from 0.
		sql = "Update " & NomeTabella
		sql = sql & vbCrLf & " set spunta = 0 "
		EseguiSqlComm(sql)
        '  conti senza progetto
		sql = "Update " & NomeTabella
		' Marks every row of an account and contact whose euro nets across all of its rows in the
		' table add up to zero.
		sql = sql & vbCrLf & " set spunta = 1 "
		sql = sql & vbCrLf & " where exists ("
		sql = sql & vbCrLf & " Select idconto, idcontatto from " & NomeTabella & " P "
		sql = sql & vbCrLf & " where "
		sql = sql & NomeTabella & ".idConto = p.idConto " & "  and P.idcontatto =" & NomeTabella & ".idContatto "
		sql = sql & vbCrLf & " group by p.idConto, IdContatto"
		sql = sql & vbCrLf & " having  Sum(p.EuroDepositi - p.EuroPrelievi)=0 "
		sql = sql & vbCrLf & " ) "
		EseguiSqlComm(sql)
        ' aggiunto fare prove x progetto
		sql = "Update " & NomeTabella
		sql = sql & vbCrLf & " set spunta = 1 "
		sql = sql & vbCrLf & " where exists ("
		sql = sql & vbCrLf & " Select idconto, idcontatto from " & NomeTabella & " P "
		sql = sql & vbCrLf & " where "
		sql = sql & NomeTabella & ".idConto = p.idConto " & "  and P.idcontatto =" & NomeTabella & ".idContatto "
		sql = sql & vbCrLf & " AND idprogettorendiconto = " & NomeTabella & ".idprogettorendiconto"
		sql = sql & vbCrLf & " group by p.idConto, IdContatto, idprogettorendiconto"
		sql = sql & vbCrLf & " having  Sum(p.EuroDepositi - p.EuroPrelievi)=0 "
		sql = sql & vbCrLf & " ) "
		EseguiSqlComm(sql)


		
		' elimina conti che siano a zero:p
		sql = "update " & NomeTabella & " set spunta = 1 where "
		' Marks rows whose contact and competence branch have a zero euro balance in
		' Saldisedecontatti. With C_Sede set, the match is also limited to that branch.
		sql = sql & vbCrLf & " exists (select Euro from Saldisedecontatti"
		sql = sql & vbCrLf & " where idcontatto = " & NomeTabella & ".idcontatto"
		sql = sql & vbCrLf & " AND idsedecompetenza = " & NomeTabella & ".idsedecompetenza"
		If IsNt(C_Sede) = False Then
			sql = sql & vbCrLf & " AND idsedecompetenza = " & C_Sede
		End If
		
		sql = sql & vbCrLf & " and euro = 0) "
		EseguiSqlComm(sql)

		
		sql = "update " & NomeTabella & " set spunta = 1 where "

		' conto contatto progetto
		sql = sql & vbCrLf & " exists (select idprogettorendiconto from Saldiprogetticontatti"
		' Marks rows whose contact and project have a zero euro balance in Saldiprogetticontatti.
		' Only positive contact ids are considered.
		sql = sql & vbCrLf & " where  idcontatto = " & NomeTabella & ".idcontatto"
		sql = sql & vbCrLf & " AND idprogettorendiconto = " & NomeTabella & ".idprogettorendiconto"
		sql = sql & vbCrLf & " AND idcontatto > 0"
		sql = sql & vbCrLf & " and euro = 0) "
		EseguiSqlComm(sql)

		' Covers rows without a contact, matching on account and project against
		' Saldiprogetticontatti entries whose idcontatto is 0 and whose euro balance is 0.
		sql = "update " & NomeTabella & " set spunta = 1 where "
		sql = sql & vbCrLf & " exists (select idprogettorendiconto from Saldiprogetticontatti"
		sql = sql & vbCrLf & " where idconto = " & NomeTabella & ".idconto"
		sql = sql & vbCrLf & " AND idprogettorendiconto = " & NomeTabella & ".idprogettorendiconto"
		sql = sql & vbCrLf & " AND idcontatto = 0"
		sql = sql & vbCrLf & " and euro = 0) "
		

		EseguiSqlComm(sql)
		
        ' conti con saldo a 0

		sql = "update " & NomeTabella & " set spunta = 1 "
		' Marks rows of the same account, badge and project whose euro nets add up to zero, summed
		' per idConto, IdContatto and Badge. Rows with a NULL badge are never marked.
		sql = sql & vbCrLf & " where exists ("
		sql = sql & vbCrLf & " Select Sum(p.EuroDepositi - p.EuroPrelievi) as SaldoEuro from " & NomeTabella & " P "
		sql = sql & vbCrLf & " where "
		sql = sql & vbCrLf & " idConto = " & NomeTabella & ".idConto   "
		sql = sql & vbCrLf & " and badge =" & NomeTabella & ".badge"
		sql = sql & vbCrLf & " and idprogettorendiconto=" & NomeTabella & ".idprogettorendiconto"
		
		If IsNt(C_Sede) = False Then
			sql = sql & vbCrLf & " AND idsedecompetenza = " & C_Sede
		End If
		
		sql = sql & vbCrLf & " group by idConto, IdContatto, Badge"
		sql = sql & vbCrLf & " having  Sum(p.EuroDepositi - p.EuroPrelievi)=0   and not badge is null"
		sql = sql & vbCrLf & " ) "
		EseguiSqlComm(sql)

		' Runs only after every table update, so CalcolaTotali and Ridimensiona are called on the
		' finished table.
		Me.Cursor = System.Windows.Forms.Cursors.Default
		CalcolaTotali()
		Ridimensiona()
		
		Exit Sub
L0: 
		' Shows the failing statement's error, and Resume Next continues with the statement after
		' it. One failed query therefore does not stop the remaining steps.
		MsgBox(Err.Description)
		Resume Next
		
	End Sub
End Class
