' Maintains the customer and supplier schedule tables (debts, credits, payments and instalments)
' from double-entry postings in partitadoppia. All members share the connection cn, the query text
' sql and the recordset rcTemp. F_TabellaDebito and F_TabellaPagamento choose a contact's table
' from the IdMastro of its account: 3 means customer and 2 means supplier. AggiornaScadCanc
' removes schedule rows left without a valid contact or posting, and its own comment requires it
' to run before the schedule update. AggiornaScadenziari opens one transaction's customer postings
' through ApriClienti and then its supplier postings through ApriFornitori, closing rcTemp in
' between, and sends each row to Memorizza_scadenza or Registra_Pagamento.
Partial Module CalcolaScadenze


	''' <summary>
	''' Returns the name of a contact's debt/credit table. The default is "fornitoridebiti", and it
	''' becomes "clienticrediti" only when the contact's account has IdMastro 3. If IsNothing.IsNt
	''' reports the argument as empty, the default is returned without running any query.
	''' </summary>
	Public Function F_TabellaDebito(ByRef C_Contatto As Object) As String
		' Stays 0 when no row matches, so the Select Case below matches no case and the default
		' table name is kept.
		Dim Mstro As Integer
		
		
		F_TabellaDebito = "fornitoridebiti"
		
		If IsNothing.IsNt(C_Contatto) Then
			Exit Function
		End If
		
		sql = "   SELECT  C.IdContatto,CO.IdMastro FROM    contatti C "
		sql = sql & vbCrLf & "  INNER JOIN tipoanagrafica T ON C.IdTipoAnagrafica = T.IdTipoAnagrafica "
		sql = sql & vbCrLf & "  INNER JOIN conti CO ON T.IDConto = CO.IdConto"
		' The contact filter is attached to the last join's ON clause rather than to a WHERE
		' clause, which gives the same result with inner joins. CDbl throws if the argument cannot
		' be converted to a number.
		sql = sql & vbCrLf & "  AND (C.IdContatto =" & CDbl(C_Contatto) & " )"
		
		Dim rs As New ADODB.Recordset
		With rs
			.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			If Not .EOF Then
				Mstro = .Fields("Idmastro").Value
			End If
			.Close()
		End With
		
		' Example: an account with IdMastro 3 gives "clienticrediti". IdMastro 2, a contact that
		' was not found (0) or any other value all give "fornitoridebiti".
		Select Case Mstro
			Case 3
				F_TabellaDebito = "clienticrediti"
			Case 2
				F_TabellaDebito = "fornitoridebiti"
		End Select
		
	End Function
	''' <summary>
	''' Same lookup as F_TabellaDebito, but it picks the payment table: "ClientiIncassi" for
	''' IdMastro 3 and "fornitoripagamenti" otherwise. The contact arrives here already as a Double.
	''' </summary>
	Public Function F_TabellaPagamento(ByRef C_Contatto As Double) As String
		Dim Mstro As Integer
		
		
		F_TabellaPagamento = "fornitoripagamenti"
		If IsNothing.IsNt(C_Contatto) Then
			Exit Function
		End If
		
		sql = "   SELECT  C.IdContatto,CO.IdMastro FROM    contatti C "
		sql = sql & vbCrLf & "  INNER JOIN tipoanagrafica T ON C.IdTipoAnagrafica = T.IdTipoAnagrafica "
		sql = sql & vbCrLf & "  INNER JOIN conti CO ON T.IDConto = CO.IdConto"
		sql = sql & vbCrLf & "  AND (C.IdContatto =" & C_Contatto & " )"
		
		Dim rs As New ADODB.Recordset
		With rs
			.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			If Not .EOF Then
				Mstro = .Fields("Idmastro").Value
			End If
			.Close()
		End With
		
		Select Case Mstro
			Case 3
				F_TabellaPagamento = "ClientiIncassi"
			Case 2
				F_TabellaPagamento = "fornitoripagamenti"
		End Select
	End Function
	
	''' <summary>
	''' Purges schedule, payment and instalment rows whose contact or transaction no longer
	''' qualifies. The statements are independent deletes, run in sequence.
	''' </summary>
	Public Sub AggiornaScadCanc()
		
		' Each delete is attempted even if an earlier one fails, and a failed delete leaves no
		' trace.
		On Error Resume Next
		
		' The first two deletes drop debt and credit rows whose contact, stored in IdFornitore in
		' both tables, is absent from CercaStatoBadge.
		sql = "delete from FornitoriDebiti  "
		sql = sql & vbCrLf & " WHERE NOT Exists ( SELECT  IdContatto FROM    CercaStatoBadge C2 "
		sql = sql & vbCrLf & "               WHERE ( C2.IdContatto =FornitoriDebiti.IdFornitore)"
		sql = sql & vbCrLf & "             )"
		cn.Execute(sql)
		
		sql = "delete from clienticrediti  "
		sql = sql & vbCrLf & " WHERE NOT Exists ( SELECT  IdContatto FROM    CercaStatoBadge C2 "
		sql = sql & vbCrLf & "               WHERE (C2.IdContatto = clienticrediti.IdFornitore)"
		sql = sql & vbCrLf & "             )"
		cn.Execute(sql)
		
		'Deve sempre essere eseguito prima di Scadenziario anagrafica e dopo registrazione e prima aggiornamento scadenziario
		
		sql = "delete from FornitoriDebiti  "
		' Matching is by transaction only, so a row survives while any posting with its
		' idtransazione exists, whatever that posting's contact.
		sql = sql & vbCrLf & " where not exists (select idtransazione from partitadoppia P"
		sql = sql & vbCrLf & " where P.idtransazione = FornitoriDebiti.idtransazione"
		sql = sql & vbCrLf & ")"
		cn.Execute(sql)
		
		sql = "delete from Fornitoripagamenti  "
		sql = sql & vbCrLf & " where not exists (select idtransazione from partitadoppia P"
		sql = sql & vbCrLf & " where P.idtransazione = Fornitoripagamenti.idtransazione"
		sql = sql & vbCrLf & ")"
		cn.Execute(sql)
		
		sql = "delete from clienticrediti  "
		sql = sql & vbCrLf & " where not exists (select idtransazione from partitadoppia P"
		sql = sql & vbCrLf & " where P.idtransazione = clienticrediti.idtransazione"
		sql = sql & vbCrLf & ")"
		cn.Execute(sql)
		
		sql = "delete from clientiincassi  "
		sql = sql & vbCrLf & " where not exists (select idtransazione from partitadoppia P"
		sql = sql & vbCrLf & " where P.idtransazione = clientiincassi.idtransazione"
		sql = sql & vbCrLf & ")"
		cn.Execute(sql)
		
		
		'rate
		sql = "Delete From FornitoriRatePagamenti"
		' Instalments are checked more strictly: a posting must match both the contact and the
		' transaction. An instalment whose transaction now belongs to a different contact is
		' therefore deleted.
		sql = sql & vbCrLf & "            Where Not Exists(Select IDTransazione from"
		sql = sql & vbCrLf & "            partitadoppia  where IdContatto =FornitoriRatePagamenti.IDFornitore "
		sql = sql & vbCrLf & "            AND IDTransazione = FornitoriRatePagamenti.Idtransazione)"
		cn.Execute(sql)
		
		sql = "delete from ClientiRateIncassi  "
		sql = sql & vbCrLf & "            Where Not Exists(Select IDTransazione from"
		sql = sql & vbCrLf & "            partitadoppia where IdContatto =ClientiRateIncassi.IDFornitore "
		sql = sql & vbCrLf & "            AND IDTransazione = ClientiRateIncassi.Idtransazione)"
		cn.Execute(sql)
		
	End Sub
	
	''' <summary>
	''' Selects customer postings: contact id above 0, IdMastro 3, and the contact present in
	''' CercaStatoBadge. Like the supplier query, this excludes ScadenziarioChiuso.
	''' </summary>
	Private Sub ApriClienti(ByRef iii As Double, ByRef C_Sede As Double)
		' Leaves the result open in rcTemp, and the caller must read it and close it.
		sql = " SELECT     "
		sql = sql & vbCrLf & " partitadoppia.*"
		sql = sql & vbCrLf & " From partitadoppia"
		sql = sql & vbCrLf & " Where "
		sql = sql & vbCrLf & " (partitadoppia.idContatto > 0)"
		' iii and C_Sede are concatenated as text, so only numeric values produce a valid filter.
		sql = sql & vbCrLf & " and partitadoppia.NumeroTransazione = " & iii
		sql = sql & vbCrLf & " and partitadoppia.idsede = " & C_Sede
		sql = sql & vbCrLf & " and not exists (select numerotransazione from ScadenziarioChiuso"
		sql = sql & vbCrLf & " where numerotransazione = Partitadoppia.numerotransazione and idsede = partitadoppia.idsede and idcontatto= partitadoppia.idcontatto)"
		'Soli clienti crediti o tabella di destinazione clienticrediti
		sql = sql & vbCrLf & " AND Exists ( SELECT  C.IdContatto FROM    contatti C "
		sql = sql & vbCrLf & "                    INNER JOIN tipoanagrafica T ON C.IdTipoAnagrafica = T.IdTipoAnagrafica "
		sql = sql & vbCrLf & "                    INNER JOIN conti CO ON T.IDConto = CO.IdConto"
		sql = sql & vbCrLf & "                    WHERE (CO.IdMastro = 3)"
		sql = sql & vbCrLf & "                    AND (C.IdContatto = Partitadoppia.IdContatto)"
		sql = sql & vbCrLf & "             )"
		sql = sql & vbCrLf & " AND Exists ( SELECT  IdContatto FROM    CercaStatoBadge C "
		sql = sql & vbCrLf & "               WHERE (C.IdContatto = Partitadoppia.IdContatto)"
		sql = sql & vbCrLf & "             )"
		
		' Opening rcTemp while it is still open raises an ADO error, so every caller must close it
		' after each use.
		rcTemp.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
	End Sub
	
	''' <summary>
	''' Same selection as ApriClienti, but for supplier accounts (IdMastro 2). Putting the
	''' ScadenziarioChiuso condition last does not change which rows are returned.
	''' </summary>
	Private Sub ApriFornitori(ByRef iii As Double, ByRef C_Sede As Double)
		
		sql = " SELECT     "
		sql = sql & vbCrLf & " partitadoppia.*"
		sql = sql & vbCrLf & " From partitadoppia"
		sql = sql & vbCrLf & " Where "
		sql = sql & vbCrLf & " (partitadoppia.idContatto > 0)"
		sql = sql & vbCrLf & " and partitadoppia.NumeroTransazione = " & iii
		sql = sql & vbCrLf & " and partitadoppia.idsede = " & C_Sede
		sql = sql & vbCrLf & " AND Exists ( SELECT  C.IdContatto FROM    contatti C "
		sql = sql & vbCrLf & "                    INNER JOIN tipoanagrafica T ON C.IdTipoAnagrafica = T.IdTipoAnagrafica "
		sql = sql & vbCrLf & "                    INNER JOIN conti CO ON T.IDConto = CO.IdConto"
		sql = sql & vbCrLf & "                    WHERE (CO.IdMastro = 2)"
		sql = sql & vbCrLf & "                    AND (C.IdContatto = Partitadoppia.IdContatto)"
		sql = sql & vbCrLf & "             )"
		sql = sql & vbCrLf & " AND Exists ( SELECT  IdContatto FROM    CercaStatoBadge C "
		sql = sql & vbCrLf & "               WHERE (C.IdContatto = Partitadoppia.IdContatto)"
		sql = sql & vbCrLf & "             )"
		
		sql = sql & vbCrLf & " and not exists (select numerotransazione from ScadenziarioChiuso"
		sql = sql & vbCrLf & " where numerotransazione = Partitadoppia.numerotransazione and idsede = partitadoppia.idsede and idcontatto= partitadoppia.idcontatto)"
		
		rcTemp.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		
	End Sub
	
	''' <summary>
	''' Selects one contact's unclosed postings in the transaction and site that have Europrelievi
	''' above 0. Unlike ApriClienti, it applies no account-type or CercaStatoBadge filter.
	''' </summary>
	Private Sub ApriIncassiCliente(ByRef iii As Double, ByRef C_Sede As Double, ByVal C_Fornitore As Double)
		
		sql = " SELECT     "
		sql = sql & vbCrLf & " partitadoppia.*"
		sql = sql & vbCrLf & " From partitadoppia"
		sql = sql & vbCrLf & " Where "
		sql = sql & vbCrLf & " (partitadoppia.idContatto = " & C_Fornitore & ")"
		sql = sql & vbCrLf & " and partitadoppia.NumeroTransazione = " & iii
		sql = sql & vbCrLf & " and partitadoppia.idsede = " & C_Sede
		sql = sql & vbCrLf & " and Europrelievi > 0"
		
		sql = sql & vbCrLf & " and not exists (select numerotransazione from ScadenziarioChiuso"
		sql = sql & vbCrLf & " where numerotransazione = Partitadoppia.numerotransazione and idsede = partitadoppia.idsede and idcontatto= partitadoppia.idcontatto)"
		
		rcTemp.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
	End Sub
	
	''' <summary>
	''' Counterpart of ApriIncassiCliente for a single supplier, keeping only postings with
	''' EuroDepositi above 0.
	''' </summary>
	Private Sub ApriPagamentiFornitore(ByRef iii As Double, ByRef C_Sede As Double, ByVal C_Fornitore As Double)
		
		
		sql = " SELECT     "
		sql = sql & vbCrLf & " partitadoppia.*"
		sql = sql & vbCrLf & " From partitadoppia"
		sql = sql & vbCrLf & " Where "
		sql = sql & vbCrLf & " (partitadoppia.idContatto = " & C_Fornitore & ")"
		sql = sql & vbCrLf & " and partitadoppia.NumeroTransazione = " & iii
		sql = sql & vbCrLf & " and partitadoppia.idsede = " & C_Sede
		sql = sql & vbCrLf & " and EuroDepositi > 0"
		
		sql = sql & vbCrLf & " and not exists (select numerotransazione from ScadenziarioChiuso"
		sql = sql & vbCrLf & " where numerotransazione = Partitadoppia.numerotransazione and idsede = partitadoppia.idsede and idcontatto= partitadoppia.idcontatto)"
		
		rcTemp.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
	End Sub
	
	
	Public Sub AggiornaScadenziari(ByRef iii As Object, ByRef C_Sede As Object, ByRef Fisso As Boolean)
		
		
		' If either the transaction number or the site is empty, nothing is opened or written.
		If IsNothing.IsNt(iii) Then Exit Sub
		If IsNothing.IsNt(C_Sede) Then Exit Sub

        ' Because the handler at L0 only does Resume Next, any failing statement is skipped and
        ' execution continues with the following one.
        On Error GoTo L0
		ApriClienti(iii, C_Sede)
		
		With rcTemp
			Do While .State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not .EOF
				
				' All customer instalments of this transaction are cleared before the posting is
				' registered again, whatever contact they belong to.
				cn.Execute("delete from  ClientiRateIncassi  where idTransazione = " & .Fields("idtransazione").Value)
				
				'Cancella eventuali righe rate presenti con la stessa transazione.
				'Le partite positive vanno registrate come credito
				'Le partite negative vanno registrate tra le rate di pagamento : un credito che si chiude con un pagamento
				'Le partite negative e positive devono essere divise tra i contatti effettivi.
				'Un credito e pagamento può esistere solo su un contatto, oppure esisterà in vista Scadenziarioanagrafica.
				
				ImportoDebito = .Fields("eurodepositi").Value - .Fields("europrelievi").Value
				ImportoDebitoVal = .Fields("Importodepositi").Value - .Fields("Importoprelievi").Value
				' These shared names are set again on every row before the call, because the
				' routines that are called do not receive them as arguments.
				NomeTabella = "clienticrediti"
				NomeTabellaPagamento = "ClientiIncassi"
				TabRate = "ClientiRateIncassi"
				
				If ImportoDebito > 0 Then
					Call Memorizza_scadenza(True)
					'Il campo va creato e valorizzato a 0 prima di scaricare il resto, affinchè abbia importi e date valorizzate correttamente
					'al click, altrimenti vanno sempre sommati alla prima chiamata
					cn.Execute("Update ClientiIncassi set ImportoPagamento=0  where ImportoPagamento IS NULL ")
					cn.Execute("Update ClientiIncassi set ImportoPagato=0  where ImportoPagato IS NULL")
                    cn.Execute("Update ClientiIncassi set Bloccata=0  where Bloccata IS NULL ")

                Else
					cn.Execute("Update ClientiIncassi set ImportoPagamento=0  where ImportoPagamento IS NULL ")
					cn.Execute("Update ClientiIncassi set ImportoPagato=0  where ImportoPagato IS NULL  ")
                    cn.Execute("Update ClientiIncassi set Bloccata=0  where Bloccata IS NULL ")

                    ' The sign is flipped so the payment amount is positive: -40 becomes 40.
                    ImportoDebito = ImportoDebito * -1
					NomeTabellaRate = "ClientiIncassi"
					Call Registra_Pagamento(True)
				End If
				
				.MoveNext()
			Loop 
			.Close()
		End With
		
		
		ApriFornitori(iii, C_Sede)
		
		With rcTemp
			Do While .State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not .EOF
				
				
				' The supplier side mirrors the customer side, including the clearing of all
				' instalments of the transaction.
				cn.Execute("delete from  FornitoriRatePagamenti  where idTransazione = " & .Fields("idtransazione").Value)
				
				
				'Cancella eventuali righe rate presenti con la stessa transazione.
				'Le partite positive vanno registrate come credito
				'Le partite negative vanno registrate tra le rate di pagamento : un credito che si chiude con un pagamento
				'Le partite negative e positive devono essere divise tra i contatti effettivi.
				'Un credito e pagamento può esistere solo su un contatto, oppure esisterà in vista Scadenziarioanagrafica.
				
				NomeTabella = "fornitoridebiti"
				' The sign is reversed compared with customers: withdrawals minus deposits.
				' Example: 250 withdrawn and 0 deposited gives a 250 debt, while 60 deposited
				' gives -60, which becomes a payment of 60.
				ImportoDebito = .Fields("europrelievi").Value - .Fields("eurodepositi").Value
				ImportoDebitoVal = .Fields("Importoprelievi").Value - .Fields("Importodepositi").Value
				NomeTabellaPagamento = "fornitoriPagamenti"
				TabRate = "FornitoriRatePagamenti"
				
				If ImportoDebito > 0 Then
					Call Memorizza_scadenza(True)
					'Il campo va creato e valorizzato a 0 prima di scaricare il resto, affinchè abbia importi e date valorizzate correttamente
					'al click, altrimenti vanno sempre sommati alla prima chiamata
					cn.Execute("Update fornitoripagamenti set ImportoPagamento=0  where ImportoPagamento IS NULL ")
					cn.Execute("Update fornitoripagamenti set ImportoPagato=0  where ImportoPagato IS NULL ")
					cn.Execute("Update fornitoripagamenti set Bloccata=0  where Bloccata IS NULL ")
					' Unlike ClientiIncassi, supplier payments also have their currency columns
					' (ImportoPagamentoVal, Tassoc, IdValuta) set from null to 0.
					cn.Execute("Update fornitoripagamenti set ImportoPagamentoVal=0  where ImportoPagamentoVal IS NULL ")
					cn.Execute("Update fornitoripagamenti set Tassoc=0  where Tassoc IS NULL ")
					cn.Execute("Update fornitoripagamenti set IdValuta=0  where IdValuta IS NULL ")
					
				Else
					cn.Execute("Update fornitoripagamenti set ImportoPagamento=0  where ImportoPagamento IS NULL ")
					cn.Execute("Update fornitoripagamenti set ImportoPagamentoVal=0  where ImportoPagamentoVal IS NULL ")
					cn.Execute("Update fornitoripagamenti set Tassoc=0  where Tassoc IS NULL ")
					cn.Execute("Update fornitoripagamenti set IdValuta=0  where IdValuta IS NULL ")
					
					cn.Execute("Update fornitoripagamenti set ImportoPagato=0  where ImportoPagato IS NULL ")
					cn.Execute("Update fornitoripagamenti set Bloccata=0  where Bloccata IS NULL ")
					
					ImportoDebito = ImportoDebito * -1
					NomeTabellaRate = "FornitoriPagamenti"
					' The flag passed here is False, while the customer branch passes True.
					Call Registra_Pagamento(False)
				End If
				
				.MoveNext()
			Loop 

            On Error GoTo L0
			.Close()
		End With
		' These null-to-zero passes run again after both loops, so they also cover the case where
		' a recordset returned no rows and the in-loop updates never ran.
		On Error Resume Next
		cn.Execute("update clientiincassi set importopagato = 0 where importopagato is null")
		cn.Execute("update clientiincassi set importopagamento = 0 where importopagamento is null")
		cn.Execute("Update ClientiIncassi set Bloccata=0  where Bloccata IS NULL")

        cn.Execute("update fornitoripagamenti set importopagato = 0 where importopagato is null")
		cn.Execute("update fornitoripagamenti set importopagamento = 0 where importopagamento is null")
		cn.Execute("Update fornitoripagamenti set Bloccata=0  where Bloccata IS NULL ")

        ' Stops normal flow from falling into L0, where Resume Next without an active error would
        ' itself raise an error.
        Exit Sub
L0:
		Resume Next
	End Sub
End Module
