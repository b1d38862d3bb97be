' Splits part of an existing double-entry transaction into a new one, by a percentage typed on the
' form. Aggiorna checks the two dates and takes the new transaction number from the first row of a
' per-machine temp table. For each qualifying line of the source transaction it writes a pair of
' rows to partitadoppia. The first row carries the scaled amounts on the transit account and the
' second carries them with sides swapped on the source line's own account. It then records a link
' to the source in PartitaDoppiaRipartizioni, and MemorizzaContabilità runs once every line is
' done.
Imports ADODB

Partial Class M_Ripartisci
    Inherits System.Windows.Forms.Form

	Sub Aggiorna()
		
		
		' Both dates are checked before anything is opened, so a bad date leaves the database
		' untouched and goes straight to cleanup.
		If Not IsDate(DataOrigine.Text) Then
			MsgBox(S_WrongDate, MsgBoxStyle.Critical)
			Data.Focus()
			GoTo RIPARTISCI_Insert
		End If
		
		If Not IsDate(DatareportOrigine.Text) Then
			MsgBox(S_WrongDate, MsgBoxStyle.Critical)
			Data_report.Focus()
			GoTo RIPARTISCI_Insert
		End If
		
		' IdSedeGlobal is called when Id_SedeGlobale is null, before any row uses it as idsede.
		If IsNt(Id_SedeGlobale) Then IdSedeGlobal()
		
		' An empty Dare field ends the run at cleanup without writing anything.
		If IsNt(Dare.Text) Then GoTo RIPARTISCI_Insert
        ' F_UsaCaEconomico chooses which lookup gives the transit account that every first row of
        ' a pair is posted to.
        If F_UsaCaEconomico = True Then
            C_contoTransitorio = F_IdContoTransitorioE()
        Else
            C_contoTransitorio = F_IdContoTransitorio()
        End If
        C_IdGruppoTransitorio = Conto_Collegato(C_contoTransitorio)
		
		' The table name is templgg joined with NomePc, so each machine reads its own temp table;
		' an empty table ends the run.
		rrcd0.Open("Select * from templgg" & NomePc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		If rrcd0.EOF Then GoTo RIPARTISCI_Insert
		
		
		Passi = 0
		Absolute_Positione = 0
		
		ProgressBar1.Visible = True
		
		If Not rrcd0.EOF Then
			
			' The record count is read with the cursor at the last row, then the cursor goes back
			' to the first. Passi is the share of the bar per row: with a maximum of 100 and 4
			' rows, each step is 25.
			rrcd0.MoveLast()
			Passi = ProgressBar1.Maximum / rrcd0.RecordCount
			rrcd0.MoveFirst()
		End If
		
		' This loop makes one pass unless no number is found. A stored NumeroTransazione is used
		' as it is. Otherwise AggiornaProgressivoPrimaNota is asked for one, the pass repeats
		' while iii stays null, and the number it gives is shown to the user.
		Do 

            If Not IsNt(rrcd0.Fields("NumeroTransazione").Value) Then
                iii = rrcd0.Fields("NumeroTransazione").Value
            Else
                AggiornaProgressivoPrimaNota(iii)
                If IsNt(iii) Then Continue Do
                MsgBox(S_InfoRcdNr() & iii)

            End If
			
			Exit Do
		Loop 
		
		' The same number is kept in N_Storno and NregI as well as iii.
		N_Storno = iii
		NregI = iii
		' rrcd4 is opened only to have a pessimistic, keyset recordset on partitadoppia to append
		' the new rows to.
		Tbloutput1 = "select * from partitadoppia where idtransazione =0"
		rrcd4.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		' Selects the lines of the source transaction at the source site whose transaction has at
		' least one line on an account with idmastro 1 or 4.
		sql = "SELECT *"
		sql = sql & vbCrLf & " FROM PartitaDoppia    "
		sql = sql & vbCrLf & "  where "
		sql = sql & vbCrLf & "  PartitaDoppia.numerotransazione = " & N_transizioneRipartita
		sql = sql & vbCrLf & " and PartitaDoppia.idsede = " & Sede_PassaggioRipartita
		sql = sql & vbCrLf & " AND EXISTS (Select idtransazione from partitadoppia P  inner join conti on conti.idconto = P.idconto "
		sql = sql & vbCrLf & "           WHERE idtransazione = partitadoppia.idtransazione "
		sql = sql & vbCrLf & "           AND (conti.idmastro = 1 or conti.idmastro = 4) ) "
		
		With rcd
			.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			Do While Not .EOF
				' The handler is set again at the start of each pass, because the previous pass
				' ends under On Error Resume Next.
				On Error GoTo RIPARTISCI_ERR
				
				rrcd4.AddNew()

                rrcd4.Fields("idsedeamm").Value = .Fields("idsedeamm").Value
                rrcd4.Fields("idsedecompetenza").Value = .Fields("idsedecompetenza").Value
                rrcd4.Fields("dataTransazione").Value = DataOrigine.Text
                rrcd4.Fields("DataReport").Value = DatareportOrigine.Text
                ' The "Rec. " prefix plus 55 characters gives the same 60 characters the second
                ' row keeps.
                rrcd4.Fields("Description").Value = "Rec. " & Mid(.Fields("Description").Value, 1, 55)


                ' Each amount is the source amount times the percentage, rounded to 2 decimals:
                ' 200 at 25 gives 50. The text field is turned into a number by adding 0.
                rrcd4.Fields("importodepositi").Value = System.Math.Round((.Fields("importodepositi").Value * (PropOrigine.Text + 0)) / 100, 2)
                rrcd4.Fields("importoprelievi").Value = System.Math.Round((.Fields("importoprelievi").Value * (PropOrigine.Text + 0)) / 100, 2)
                rrcd4.Fields("eurodepositi").Value = System.Math.Round((.Fields("eurodepositi").Value * (PropOrigine.Text + 0)) / 100, 2)
                rrcd4.Fields("europrelievi").Value = System.Math.Round((.Fields("europrelievi").Value * (PropOrigine.Text + 0)) / 100, 2)

                ' A negative result is moved to the other side as a positive. For example,
                ' prelievi of -5 become depositi of 5 and prelievi of 0, so both sides are never
                ' below zero.
                If rrcd4.Fields("europrelievi").Value < 0 Then
                    rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                    rrcd4.Fields("europrelievi").Value = 0
                End If
                If rrcd4.Fields("eurodepositi").Value < 0 Then
                    rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                    rrcd4.Fields("eurodepositi").Value = 0
                End If

                If rrcd4.Fields("importoprelievi").Value < 0 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                    rrcd4.Fields("importoprelievi").Value = 0
                End If
                If rrcd4.Fields("importodepositi").Value < 0 Then
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                    rrcd4.Fields("importodepositi").Value = 0
                End If

                rrcd4.Fields("IdValuta").Value = .Fields("IdValuta").Value
                rrcd4.Fields("idContatto").Value = 0
                rrcd4.Fields("Ref_Nr").Value = Ref_Nr.Text
                rrcd4.Fields("Ref_Nr").Value = .Fields("numerotransazione").Value & " " & Ref_Nr.Text

                ' The first row of the pair sits on the transit account, with group and project
                ' looked up from that account.
                rrcd4.Fields("idconto").Value = C_contoTransitorio

                rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)

                rrcd4.Fields("idsede").Value = Id_SedeGlobale
                ' Both rows of every pair get the same number iii, so together they make up one
                ' new transaction.
                rrcd4.Fields("numerotransazione").Value = iii
                rrcd4.Fields("idprogettorendiconto").Value = .Fields("idprogettorendiconto").Value
                rrcd4.Fields("DataFattura").Value = .Fields("DataFattura").Value
                rrcd4.Fields("NumeroFattura").Value = .Fields("NumeroFattura").Value
                rrcd4.Fields("NumerofatturaAcquisto").Value = .Fields("NumerofatturaAcquisto").Value

                If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("Badge").Value = .Fields("Badge").Value

                ' From here to the first Update, errors are ignored. That Update jumps to
                ' RIPARTISCI_ERR on error, so no reversing row follows a rejected row.
                On Error Resume Next

                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0


                ' When IdValuta is 1001, the import amounts are replaced by the euro amounts
                ' already computed.
                If rrcd4.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                End If

                rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0


                On Error GoTo RIPARTISCI_ERR
                rrcd4.Update()

                ' The second row mirrors the first on the source line's own account. Source
                ' depositi become prelievi here, so source depositi of 200 at 25 give prelievi of
                ' 50.
                rrcd4.AddNew()

                rrcd4.Fields("idsedeamm").Value = .Fields("idsedeamm").Value
                rrcd4.Fields("idsedecompetenza").Value = .Fields("idsedecompetenza").Value
                rrcd4.Fields("dataTransazione").Value = DataOrigine.Text
                rrcd4.Fields("DataReport").Value = DatareportOrigine.Text
                ' The description is kept to its first 60 characters with no prefix.
                rrcd4.Fields("Description").Value = Mid(.Fields("Description").Value, 1, 60)

                rrcd4.Fields("importodepositi").Value = System.Math.Round((.Fields("importoprelievi").Value * (PropOrigine.Text + 0)) / 100, 2)
                rrcd4.Fields("importoprelievi").Value = System.Math.Round((.Fields("importodepositi").Value * (PropOrigine.Text + 0)) / 100, 2)
                rrcd4.Fields("eurodepositi").Value = System.Math.Round((.Fields("europrelievi").Value * (PropOrigine.Text + 0)) / 100, 2)
                rrcd4.Fields("europrelievi").Value = System.Math.Round((.Fields("eurodepositi").Value * (PropOrigine.Text + 0)) / 100, 2)

                If rrcd4.Fields("europrelievi").Value < 0 Then
                    rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                    rrcd4.Fields("europrelievi").Value = 0
                End If
                If rrcd4.Fields("eurodepositi").Value < 0 Then
                    rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                    rrcd4.Fields("eurodepositi").Value = 0
                End If

                If rrcd4.Fields("importoprelievi").Value < 0 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                    rrcd4.Fields("importoprelievi").Value = 0
                End If
                If rrcd4.Fields("importodepositi").Value < 0 Then
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                    rrcd4.Fields("importodepositi").Value = 0
                End If

                rrcd4.Fields("IdValuta").Value = .Fields("IdValuta").Value
                rrcd4.Fields("idContatto").Value = 0
                rrcd4.Fields("Ref_Nr").Value = Ref_Nr.Text
                rrcd4.Fields("Ref_Nr").Value = .Fields("numerotransazione").Value & " " & Ref_Nr.Text

                ' Account and group are copied from the source line, while the first row had them
                ' looked up for the transit account.
                rrcd4.Fields("idconto").Value = .Fields("idconto").Value

                rrcd4.Fields("IdGruppo").Value = .Fields("IdGruppo").Value
                rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)

                rrcd4.Fields("idsede").Value = Id_SedeGlobale
                rrcd4.Fields("numerotransazione").Value = iii
                rrcd4.Fields("idprogettorendiconto").Value = .Fields("idprogettorendiconto").Value
                rrcd4.Fields("DataFattura").Value = .Fields("DataFattura").Value
                rrcd4.Fields("NumeroFattura").Value = .Fields("NumeroFattura").Value
                rrcd4.Fields("NumerofatturaAcquisto").Value = .Fields("NumerofatturaAcquisto").Value

                If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("Badge").Value = .Fields("Badge").Value

                ' From here until the handler is set again on the next pass, errors are ignored,
                ' including those of the second Update and of the link-table write.
                On Error Resume Next

                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0
                If rrcd4.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                End If


                rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

                rrcd4.Update()

                ' Controllo se la riga è già presente prima di passarla.

                sql = " Select * from  PartitaDoppiaRipartizioni"
                sql = sql & vbCrLf & " where "
                sql = sql & vbCrLf & " numerotransazione = " & iii
                sql = sql & vbCrLf & " and idsede =" & Id_SedeGlobale
                sql = sql & vbCrLf & " and NumeroTransazioneOrigine = " & N_transizioneRipartita
                sql = sql & vbCrLf & " and IdSedeOrigine = " & Sede_PassaggioRipartita
                rrcd3.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                ' The link row is added only when absent. Every source line reuses the same key,
                ' so one link is stored for each new transaction and its source.
                If rrcd3.EOF Then
                    rrcd3.AddNew()
                    rrcd3.Fields("numerotransazione").Value = iii
                    rrcd3.Fields("idsede").Value = Id_SedeGlobale
                    rrcd3.Fields("Numerotransazioneorigine").Value = N_transizioneRipartita
                    rrcd3.Fields("idsedeorigine").Value = Sede_PassaggioRipartita
                    rrcd3.Update()
                End If
                rrcd3.Close()
                ' The bar only moves forward while one more step stays within Maximum, so Value
                ' never goes past it.
                If (Passi + Absolute_Positione) < ProgressBar1.Maximum Then
                    Absolute_Positione = Passi + Absolute_Positione
                End If
                ProgressBar1.Value = Absolute_Positione
                .MoveNext()
            Loop 
            .Close()
        End With
        rrcd4.Close()
        ProgressBar1.Value = 0
		' MemorizzaContabilità is called only after every pair has been written, with rrcd0
		' rewound to its first row.
		rrcd0.MoveFirst()
		MemorizzaContabilità()
		ProgressBar1.Visible = False
		
		
' Normal completion, the early exits and the error handler all end here, so Close_rrcd runs on
' every path.
RIPARTISCI_Insert: 
		
		
		Call Close_rrcd()
		
		Exit Sub
' Any error handled here is shown and ends at cleanup, leaving the rows written so far in place.
RIPARTISCI_ERR: 
		MsgBox(Err.Description)
		' A row left half-written by a failed Update is dropped, so Close_rrcd can close rrcd4.
		If rrcd4.State = ObjectStateEnum.adStateOpen AndAlso rrcd4.EditMode <> EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
		' Resume clears the error state and jumps to cleanup.
		Resume RIPARTISCI_Insert
		Command1_Click(Command1, New System.EventArgs())
		
	End Sub
End Class
