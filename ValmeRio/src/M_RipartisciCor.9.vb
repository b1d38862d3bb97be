' Posts a split transaction into partitadoppia from staged rows in the per-workstation TempLgg
' table, using a transit account. Each staged row becomes a pair of new rows. One pair member is
' on the transit account with deposit and withdrawal sides swapped. The other is on the row's own
' account with the original sides. Each new transaction is linked to the origin transaction
' (N_transizioneRipartita, Sede_PassaggioRipartita) through PartitaDoppiaRipartizioni, and every
' linked transaction is then post-processed and rounded. Form state such as C_Valuta, the origin
' and storno numbers, cn and the recordsets rrcd3 and rrcd4 must be set before Aggiorna runs.
Imports Microsoft.Win32
Imports System.Data.SqlClient
Imports System.Management

Partial Friend Class M_RipartisciCor
	Inherits System.Windows.Forms.Form
	
	
	Public Sub Aggiorna()
		
		
		' ReDim leaves ArrReg with a single slot at index 0, and NumArr is set to zero, before any
		' posting begins.
		ReDim ArrReg(0)
		NumArr = 0
		
		' The transit account is chosen by F_UsaCaEconomico. Every transit-side row written below
		' uses this account and looks up its group and project from it.
		If F_UsaCaEconomico() Then
			C_contoTransitorio = F_IdContoTransitorioE
		Else
			C_contoTransitorio = F_IdContoTransitorio
		End If
		
		
		
		C_IdGruppoTransitorio = Conto_Collegato(C_contoTransitorio)
		
		' The handler at Errore_V_R shows the error text and then resumes at the statement after
		' the one that failed. A failing field, query or Update therefore does not stop the
		' method, and later statements in the same row still run. The later On Error lines re-arm
		' this same handler.
		On Error GoTo Errore_V_R
		
		' ricerco in partita doppia le testate valide...
		
		Dim rs As New ADODB.Recordset
		
		Close_rrcd()
		
		
		
		' The staging table name is TempLgg followed by the value of NomePc, so the table read
		' depends on NomePc.
		sql = "Select * from TempLgg" & NomePc
		sql = sql & vbNewLine & " where "
		' The first pass covers only rows, other than number 0, whose number and site equal their
		' storno number and site.
		sql = sql & vbNewLine & " (numerotransazione = numerotransazionestorno And " & " idsede = idsedestorno) "
		sql = sql & vbNewLine & " And numerotransazione <> 0 "
		
		OpenRSet(rs, sql, cn, True)
		
		Passi = 0
		PP = 0
		ProgressBar1.Visible = True
		' Passi is the progress increment per row. For example, Maximum 100 with 4 grid rows gives
		' 25 per processed row.
		Passi = ProgressBar1.Maximum / DataGrid1.RowCount
		
		
		' This recordset is only the target for AddNew/Update into partitadoppia. The rows the
		' query returns are never read.
		sql = "select * from partitadoppia where idtransazione =0"
		OpenRSet(rrcd4, sql, cn, True)
		
		
		
		Do While rs.EOF = False
			
			' This branch is decided by the form field N_transizioneStorno, not by the current
			' row, so every row in this pass takes the same branch. In the Else case all rows post
			' under one transaction number and site.
			If IsNt(N_transizioneStorno) Then
				AggiornaProgressivoPrimaNota(iii)
				Sede_Passaggio = Id_SedeGlobale
			Else
				iii = N_transizioneStorno
				Sede_Passaggio = Sede_PassaggioStorno
			End If
			
			N_Origine = iii
			
			
			' The first row of the pair goes on the transit account with the sides swapped. A
			' source row with prelievi 100 and depositi 0 gives a transit row with depositi 100,
			' which balances the account row written next with prelievi 100.
			rrcd4.AddNew()
			
			rrcd4.Fields("idsedeamm").Value = rs.Fields("idsedeamm").Value
			rrcd4.Fields("idsedecompetenza").Value = rs.Fields("idsedecompetenza").Value
			rrcd4.Fields("dataTransazione").Value = rs.Fields("dataTransazione").Value
			rrcd4.Fields("DataReport").Value = rs.Fields("DataReport").Value
			rrcd4.Fields("Description").Value = rs.Fields("Description").Value
			rrcd4.Fields("Ref_Nr").Value = rs.Fields("Ref_Nr").Value
			rrcd4.Fields("IdValuta").Value = C_Valuta
			
			' For currency 1001 the amounts come from the euro columns, so the currency and euro
			' columns hold the same figures. Otherwise the currency amounts are copied and the
			' euro columns are computed by F_CambioInforEuro using the transaction date and the
			' currency in ValutaOrigine.
			If C_Valuta = 1001 Then
				rrcd4.Fields("importodepositi").Value = rs.Fields("europrelievi").Value
				rrcd4.Fields("importoprelievi").Value = rs.Fields("eurodepositi").Value
				rrcd4.Fields("eurodepositi").Value = rs.Fields("europrelievi").Value
				rrcd4.Fields("europrelievi").Value = rs.Fields("eurodepositi").Value
				
			Else
				rrcd4.Fields("importodepositi").Value = rs.Fields("importoprelievi").Value
				rrcd4.Fields("importoprelievi").Value = rs.Fields("importodepositi").Value
				rrcd4.Fields("europrelievi").Value = F_CambioInforEuro((rrcd4.Fields("importoprelievi").Value), rrcd4.Fields("dataTransazione").Value, ValutaOrigine.Text)
				rrcd4.Fields("eurodepositi").Value = F_CambioInforEuro((rrcd4.Fields("importodepositi").Value), rrcd4.Fields("dataTransazione").Value, ValutaOrigine.Text)
			End If
			
			' A negative side is moved to the opposite side as a positive value, overwriting that
			' side, and the negative side is zeroed. For example, europrelievi -50 becomes
			' eurodepositi 50 and europrelievi 0. The second test then sees 50 and does nothing.
			If rrcd4.Fields("europrelievi").Value < 0 Then
				rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
				rrcd4.Fields("europrelievi").Value = 0
			End If
			
			If rrcd4.Fields("eurodepositi").Value < 0 Then
				rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
				rrcd4.Fields("eurodepositi").Value = 0
			End If
			
			' The same sign normalisation is applied to the currency columns, after the euro
			' columns.
			If rrcd4.Fields("importoprelievi").Value < 0 Then
				rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
				rrcd4.Fields("importoprelievi").Value = 0
			End If
			If rrcd4.Fields("importodepositi").Value < 0 Then
				rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
				rrcd4.Fields("importodepositi").Value = 0
			End If
			
			
			rrcd4.Fields("idContatto").Value = 0
			rrcd4.Fields("idconto").Value = C_contoTransitorio
			rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
			rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
			
			If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
				rrcd4.Fields("Badge").Value = rs.Fields("Badge").Value
			End If
			
			rrcd4.Fields("idprogettoadmin").Value = 0
			rrcd4.Fields("Spunta").Value = rs.Fields("Spunta").Value
			rrcd4.Fields("definito").Value = rs.Fields("definito").Value
			rrcd4.Fields("Correzione").Value = rs.Fields("Correzione").Value
			
			rrcd4.Fields("idsede").Value = Sede_Passaggio
			rrcd4.Fields("numerotransazione").Value = iii
			' Ref_Nr copied from the staged row above is replaced here by the movement number
			' typed in Nrmov.
			rrcd4.Fields("Ref_Nr").Value = Nrmov.Text
			
			' In this pass the reporting project comes from the form value
			' C_progettorendicontoOrigine. The second pass instead copies it from each staged row.
			rrcd4.Fields("idprogettorendiconto").Value = C_progettorendicontoOrigine
			
			On Error GoTo Errore_V_R
			' quando è ripartito
			rrcd4.Fields("DValuta").Value = 0
			rrcd4.Fields("AValuta").Value = 0
			
			' For currency 1001 the currency amounts are re-synced to the already normalised euro
			' amounts.
			If rrcd4.Fields("IdValuta").Value = 1001 Then
				rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
				rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
			End If
			
			' Multiplying by zero leaves DValuta and AValuta at zero whatever the amounts are.
			rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
			rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
			
			
			rrcd4.Update()
			
			' The second row of the pair is on the staged row's own account and keeps the original
			' deposit and withdrawal sides.
			rrcd4.AddNew()
			
			rrcd4.Fields("idsedeamm").Value = rs.Fields("idsedeamm").Value
			rrcd4.Fields("idsedecompetenza").Value = rs.Fields("idsedecompetenza").Value
			rrcd4.Fields("dataTransazione").Value = rs.Fields("dataTransazione").Value
			rrcd4.Fields("DataReport").Value = rs.Fields("DataReport").Value
			rrcd4.Fields("Description").Value = rs.Fields("Description").Value
			rrcd4.Fields("Ref_Nr").Value = rs.Fields("Ref_Nr").Value
			
			rrcd4.Fields("IdValuta").Value = C_Valuta
			If C_Valuta = 1001 Then
				rrcd4.Fields("importodepositi").Value = rs.Fields("eurodepositi").Value
				rrcd4.Fields("importoprelievi").Value = rs.Fields("europrelievi").Value
				rrcd4.Fields("eurodepositi").Value = rs.Fields("eurodepositi").Value
				rrcd4.Fields("europrelievi").Value = rs.Fields("europrelievi").Value
			Else
				rrcd4.Fields("importodepositi").Value = rs.Fields("importodepositi").Value
				rrcd4.Fields("importoprelievi").Value = rs.Fields("importoprelievi").Value
				rrcd4.Fields("europrelievi").Value = F_CambioInforEuro((rrcd4.Fields("importoprelievi").Value), rrcd4.Fields("dataTransazione").Value, ValutaOrigine.Text)
				rrcd4.Fields("eurodepositi").Value = F_CambioInforEuro((rrcd4.Fields("importodepositi").Value), rrcd4.Fields("dataTransazione").Value, ValutaOrigine.Text)
			End If
			
			If rrcd4.Fields("europrelievi").Value < 0 Then
				rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
				rrcd4.Fields("europrelievi").Value = 0
			End If
			
			If rrcd4.Fields("eurodepositi").Value < 0 Then
				rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
				rrcd4.Fields("eurodepositi").Value = 0
			End If
			
			If rrcd4.Fields("importoprelievi").Value < 0 Then
				rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
				rrcd4.Fields("importoprelievi").Value = 0
			End If
			
			If rrcd4.Fields("importodepositi").Value < 0 Then
				rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
				rrcd4.Fields("importodepositi").Value = 0
			End If
			
			rrcd4.Fields("Spunta").Value = rs.Fields("Spunta").Value
			rrcd4.Fields("definito").Value = rs.Fields("definito").Value
			rrcd4.Fields("Correzione").Value = rs.Fields("Correzione").Value
			
			rrcd4.Fields("idconto").Value = rs.Fields("idconto").Value
			
			
			' When Controlla_BustePagaRip returns False for the origin transaction, the group is
			' derived from the account. Otherwise the staged row's own IdGruppo is kept.
			If Controlla_BustePagaRip(N_transizioneRipartita, Sede_PassaggioRipartita) = False Then
				rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
			Else
				rrcd4.Fields("IdGruppo").Value = rs.Fields("IdGruppo").Value
			End If
			
			rrcd4.Fields("idprogettoadmin").Value = rs.Fields("idprogettoadmin").Value
			rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
			rrcd4.Fields("idsede").Value = Sede_Passaggio
			rrcd4.Fields("numerotransazione").Value = iii
			rrcd4.Fields("Ref_Nr").Value = Nrmov.Text
			
			If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
				rrcd4.Fields("Badge").Value = rs.Fields("Badge").Value
			End If
			
			rrcd4.Fields("idprogettorendiconto").Value = C_progettorendicontoOrigine
			
			On Error GoTo Errore_V_R
			' quando è ripartito
			rrcd4.Fields("DValuta").Value = 0
			rrcd4.Fields("AValuta").Value = 0
			
			If rrcd4.Fields("IdValuta").Value = 1001 Then
				rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
				rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
			End If
			
			rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
			rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
			
			rrcd4.Update()
			
			
			
			
			
			' This records the link between the new transaction (iii, Sede_Passaggio) and the
			' origin transaction. The final phase finds the new transactions through these links.
			sql = " Select * from  PartitaDoppiaRipartizioni"
			sql = sql & vbNewLine & " where "
			sql = sql & vbNewLine & " numerotransazione = " & iii
			sql = sql & vbNewLine & " and idsede =" & Sede_Passaggio
			sql = sql & vbNewLine & " and NumeroTransazioneOrigine = " & N_transizioneRipartita
			sql = sql & vbNewLine & " and IdSedeOrigine = " & Sede_PassaggioRipartita
			
			rrcd3.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			' A new link row is added only when none matches. An existing match is rewritten with
			' identical values, so repeated rows under the same iii leave a single link.
			If rrcd3.EOF Then rrcd3.AddNew()
			
			rrcd3.Fields("numerotransazione").Value = iii
			rrcd3.Fields("idsede").Value = Sede_Passaggio
			rrcd3.Fields("Numerotransazioneorigine").Value = N_transizioneRipartita
			rrcd3.Fields("idsedeorigine").Value = Sede_PassaggioRipartita
			rrcd3.Update()
			rrcd3.Close()
			
			
			
			
			' The bar wraps to zero when the next step would pass Maximum. With step 25 and
			' Maximum 100 it shows 25, 50, 75, 100, then 25 again.
			If Passi + PP > ProgressBar1.Maximum Then PP = 0
			PP = Passi + PP
			ProgressBar1.Value = PP
			
			rs.MoveNext()
		Loop 
		rs.Close()
		rrcd4.Close()
		
		' ora il transitorio....
		
		sql = "Select * from TempLgg" & NomePc
		' The second pass takes every staged row outside the first filter, plus rows with number
		' 0. By SQL NULL rules, a row with a NULL in those compared columns and a nonzero number
		' satisfies neither filter.
		sql = sql & vbNewLine & " where "
		sql = sql & vbNewLine & "Not (numerotransazione = numerotransazionestorno And " & " idsede = idsedestorno) "
		' Ordering by site and number keeps the rows of one transaction together as they are
		' posted.
		sql = sql & vbNewLine & " Or  numerotransazione =0 order by idsede, numerotransazione"
		OpenRSet(rs, sql, cn, True)
		
		If rs.EOF Then
		Else
			PP = 0
			ProgressBar1.Visible = True
			
			sql = "select * from partitadoppia where idtransazione =0"
			OpenRSet(rrcd4, sql, cn, True)
			
			' scrivo il transitorio
			
			On Error GoTo Errore_V_R
			
			Do While rs.EOF = False
				
				' Here the number and site come from each staged row. A new number is obtained
				' through AggiornaProgressivoPrimaNota only when the row's number tests true in
				' IsNt.
				If IsNt(rs.Fields("numerotransazione").Value) Then
					AggiornaProgressivoPrimaNota(iii)
					Sede_Passaggio = Id_SedeGlobale
				Else
					iii = rs.Fields("numerotransazione").Value
					Sede_Passaggio = rs.Fields("idsede").Value
				End If
				
				
				rrcd4.AddNew()
				
				rrcd4.Fields("idsedeamm").Value = rs.Fields("idsedeamm").Value
				rrcd4.Fields("idsedecompetenza").Value = rs.Fields("idsedecompetenza").Value
				rrcd4.Fields("dataTransazione").Value = rs.Fields("dataTransazione").Value
				rrcd4.Fields("DataReport").Value = rs.Fields("DataReport").Value
				rrcd4.Fields("Description").Value = rs.Fields("Description").Value
				rrcd4.Fields("Ref_Nr").Value = rs.Fields("Ref_Nr").Value
				
				If C_Valuta = 1001 Then
					rrcd4.Fields("importodepositi").Value = rs.Fields("europrelievi").Value
					rrcd4.Fields("importoprelievi").Value = rs.Fields("eurodepositi").Value
					rrcd4.Fields("eurodepositi").Value = rs.Fields("europrelievi").Value
					rrcd4.Fields("europrelievi").Value = rs.Fields("eurodepositi").Value
					
				Else
					rrcd4.Fields("importodepositi").Value = rs.Fields("importoprelievi").Value
					rrcd4.Fields("importoprelievi").Value = rs.Fields("importodepositi").Value
					rrcd4.Fields("europrelievi").Value = F_CambioInforEuro((rrcd4.Fields("importoprelievi").Value), rrcd4.Fields("dataTransazione").Value, ValutaOrigine.Text)
					rrcd4.Fields("eurodepositi").Value = F_CambioInforEuro((rrcd4.Fields("importodepositi").Value), rrcd4.Fields("dataTransazione").Value, ValutaOrigine.Text)
				End If
				
				If rrcd4.Fields("europrelievi").Value < 0 Then
					rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
					rrcd4.Fields("europrelievi").Value = 0
				End If
				
				If rrcd4.Fields("eurodepositi").Value < 0 Then
					rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
					rrcd4.Fields("eurodepositi").Value = 0
				End If
				
				If rrcd4.Fields("importoprelievi").Value < 0 Then
					rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
					rrcd4.Fields("importoprelievi").Value = 0
				End If
				If rrcd4.Fields("importodepositi").Value < 0 Then
					rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
					rrcd4.Fields("importodepositi").Value = 0
				End If
				' IdValuta is set after the amounts in this pass. It is still in place before the
				' test on it further down.
				rrcd4.Fields("IdValuta").Value = C_Valuta
				rrcd4.Fields("idContatto").Value = 0
				rrcd4.Fields("idconto").Value = C_contoTransitorio
				rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
				rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
				
				If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
					rrcd4.Fields("Badge").Value = rs.Fields("Badge").Value
				End If
				
				rrcd4.Fields("idprogettoadmin").Value = 0
				rrcd4.Fields("Spunta").Value = rs.Fields("Spunta").Value
				rrcd4.Fields("definito").Value = rs.Fields("definito").Value
				rrcd4.Fields("Correzione").Value = rs.Fields("Correzione").Value
				
				rrcd4.Fields("idsede").Value = Sede_Passaggio
				rrcd4.Fields("numerotransazione").Value = iii
				rrcd4.Fields("Ref_Nr").Value = Nrmov.Text
				' The reporting project is copied from the staged row, unlike the first pass.
				rrcd4.Fields("idprogettorendiconto").Value = rs.Fields("idprogettorendiconto").Value
				
				On Error GoTo Errore_V_R
				
				' quando è ripartito
				rrcd4.Fields("DValuta").Value = 0
				rrcd4.Fields("AValuta").Value = 0
				
				If rrcd4.Fields("IdValuta").Value = 1001 Then
					rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
					rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
				End If
				
				rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
				rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
				
				rrcd4.Update()
				
				
				rrcd4.AddNew()
				
				rrcd4.Fields("idsedeamm").Value = rs.Fields("idsedeamm").Value
				rrcd4.Fields("idsedecompetenza").Value = rs.Fields("idsedecompetenza").Value
				rrcd4.Fields("dataTransazione").Value = rs.Fields("dataTransazione").Value
				rrcd4.Fields("DataReport").Value = rs.Fields("DataReport").Value
				rrcd4.Fields("Description").Value = rs.Fields("Description").Value
				rrcd4.Fields("Ref_Nr").Value = rs.Fields("Ref_Nr").Value
				
				rrcd4.Fields("IdValuta").Value = C_Valuta
				If C_Valuta = 1001 Then
					rrcd4.Fields("importodepositi").Value = rs.Fields("eurodepositi").Value
					rrcd4.Fields("importoprelievi").Value = rs.Fields("europrelievi").Value
					rrcd4.Fields("eurodepositi").Value = rs.Fields("eurodepositi").Value
					rrcd4.Fields("europrelievi").Value = rs.Fields("europrelievi").Value
				Else
					rrcd4.Fields("importodepositi").Value = rs.Fields("importodepositi").Value
					rrcd4.Fields("importoprelievi").Value = rs.Fields("importoprelievi").Value
					rrcd4.Fields("europrelievi").Value = F_CambioInforEuro((rrcd4.Fields("importoprelievi").Value), rrcd4.Fields("dataTransazione").Value, ValutaOrigine.Text)
					rrcd4.Fields("eurodepositi").Value = F_CambioInforEuro((rrcd4.Fields("importodepositi").Value), rrcd4.Fields("dataTransazione").Value, ValutaOrigine.Text)
				End If
				
				If rrcd4.Fields("europrelievi").Value < 0 Then
					rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
					rrcd4.Fields("europrelievi").Value = 0
				End If
				
				If rrcd4.Fields("eurodepositi").Value < 0 Then
					rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
					rrcd4.Fields("eurodepositi").Value = 0
				End If
				
				If rrcd4.Fields("importoprelievi").Value < 0 Then
					rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
					rrcd4.Fields("importoprelievi").Value = 0
				End If
				
				If rrcd4.Fields("importodepositi").Value < 0 Then
					rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
					rrcd4.Fields("importodepositi").Value = 0
				End If
				
				rrcd4.Fields("Spunta").Value = rs.Fields("Spunta").Value
				rrcd4.Fields("definito").Value = rs.Fields("definito").Value
				rrcd4.Fields("Correzione").Value = rs.Fields("Correzione").Value
				
				rrcd4.Fields("idconto").Value = rs.Fields("idconto").Value
				
				' Controlla_BustaPaga takes no arguments here, unlike Controlla_BustePagaRip in
				' the first pass. It decides between the account's linked group and the staged
				' row's group.
				If Controlla_BustaPaga = False Then
					rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
				Else
					rrcd4.Fields("IdGruppo").Value = rs.Fields("IdGruppo").Value
				End If
				
				rrcd4.Fields("idprogettoadmin").Value = rs.Fields("idprogettoadmin").Value
				rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
				rrcd4.Fields("idsede").Value = Sede_Passaggio
				rrcd4.Fields("numerotransazione").Value = iii
				rrcd4.Fields("Ref_Nr").Value = Nrmov.Text
				
				If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
					rrcd4.Fields("Badge").Value = rs.Fields("Badge").Value
				End If
				
				rrcd4.Fields("idprogettorendiconto").Value = rs.Fields("idprogettorendiconto").Value
				
				rrcd4.Update()
				
				
				' This is the same insert-or-reuse of the link row as in the first pass, keyed by
				' this row's transaction and the origin transaction.
				sql = " Select * from  PartitaDoppiaRipartizioni"
				sql = sql & vbNewLine & " where "
				sql = sql & vbNewLine & " numerotransazione = " & iii
				sql = sql & vbNewLine & " And idsede =" & Sede_Passaggio
				sql = sql & vbNewLine & " And NumeroTransazioneOrigine = " & N_transizioneRipartita
				sql = sql & vbNewLine & " And IdSedeOrigine = " & Sede_PassaggioRipartita
				
				rrcd3.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
				If rrcd3.EOF Then rrcd3.AddNew()
				
				rrcd3.Fields("numerotransazione").Value = iii
				rrcd3.Fields("idsede").Value = Sede_Passaggio
				rrcd3.Fields("Numerotransazioneorigine").Value = N_transizioneRipartita
				rrcd3.Fields("idsedeorigine").Value = Sede_PassaggioRipartita
				rrcd3.Update()
				rrcd3.Close()
				
				
				' Unlike the first pass, the bar stops instead of wrapping. With step 25 at 75 of
				' Maximum 100, 100 is not below 100, so the bar stays at 75.
				If Passi + PP < ProgressBar1.Maximum Then PP = Passi + PP
				ProgressBar1.Value = PP
				
				rs.MoveNext()
			Loop 
			' The bar is hidden only when the second pass had rows.
			ProgressBar1.Visible = False
		End If
		rs.Close()
		rrcd4.Close()
		
		' The final phase visits every transaction linked to the origin transaction, including
		' ones written by earlier runs with the same origin.
		sql = " Select * from  PartitaDoppiaRipartizioni"
		sql = sql & vbNewLine & " where "
		sql = sql & vbNewLine & " NumeroTransazioneOrigine = " & N_transizioneRipartita
		sql = sql & vbNewLine & " And IdSedeOrigine = " & Sede_PassaggioRipartita
		
		rrcd3.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		Do While Not rrcd3.EOF
			Dim NrTransazione As Double = rrcd3.Fields("numerotransazione").Value
			Dim IdSedeRip As Double = rrcd3.Fields("idsede").Value
			' P_AggiornaLoco and P_AggiornaNrPr run on each linked transaction before its amounts
			' are rounded.
			P_AggiornaLoco(NrTransazione, IdSedeRip)
			P_AggiornaNrPr(NrTransazione, IdSedeRip)
			' All four amount columns of the linked transaction are rounded to two decimals in the
			' database. For example, 10.004 becomes 10.00.
			sql = "Update partitadoppia set   Importodepositi= round(Importodepositi,2)"
			sql = sql & vbNewLine & " , ImportoPrelievi= round(ImportoPrelievi,2)"
			sql = sql & vbNewLine & " , Eurodepositi= round(Eurodepositi,2)"
			sql = sql & vbNewLine & " , EuroPrelievi= round(EuroPrelievi,2)"
			sql = sql & vbNewLine & "WHERE Numerotransazione =  " & NrTransazione
			sql = sql & vbNewLine & "AND IdSede = " & IdSedeRip
			
			cn.Execute(sql)
			rrcd3.MoveNext()
		Loop 
		rrcd3.Close()
		
		
		' Exit Sub keeps the normal path from falling into the error handler below.
		Exit Sub
		
Errore_V_R: 
		MsgBox(Err.Description)
		Resume Next
	End Sub
End Class
