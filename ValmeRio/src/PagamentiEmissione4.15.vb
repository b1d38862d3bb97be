' Saves one manual payment row (Manuale = 2) in FornitoriPreparaPagamentiManServer from the form's
' fields, then refreshes the totals and a per-bank summary grid. Salvataggio edits the row picked
' by N_riga, or adds one. It writes the fields, calls Update, and then recomputes the Sepa flag in
' SQL before calling CalcolaTotali, Ridimensiona and RidimensioBanche in that order, so the new
' row is counted. Azzera and AzzeraBanca clear the shared selection variables and text boxes.
' Azzera also re-derives Sepa and Estero across the whole table. All methods share the sql, cn,
' Id_Distinta and C_* variables.
Imports System.Data.SqlClient
Partial Friend Class PagamentiEmissione4
    Inherits System.Windows.Forms.Form

	Private Sub Salvataggio()
		Dim RsS As ADODB.Recordset
		Dim impsca As Decimal
		Dim imp As Decimal
		Dim TAsso As Decimal
		
		sql = "SELECT * FROM FornitoriPreparaPagamentiManServer"
		' When N_riga passes the IsNt check, that row is targeted. Otherwise the query asks for
		' idnum 0, and if it returns nothing, the EOF branch below adds a new row.
		If Not IsNt(N_riga) Then
			sql = sql & vbCrLf & " Where idnum = " & N_riga
		Else
			sql = sql & vbCrLf & " Where idnum = 0"
		End If
		
		RsS = rrcd1
		' A keyset cursor with pessimistic locking lets the fields be assigned and written back
		' with Update on the same recordset.
		RsS.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, - 1)
		Try
		
		' An empty result means a new row. A found row is overwritten in place with the values
		' below.
		If RsS.EOF Then
			RsS.AddNew()
		End If
		
		' Manuale = 2 is the value that CalcolaTotali and RidimensioBanche filter on, so this row
		' appears in their totals.
		RsS.Fields("Manuale").Value = 2
		RsS.Fields("IdScadenziario").Value = 0
		RsS.Fields("Iddebito").Value = 0
		RsS.Fields("idTransazione").Value = 0
		
		RsS.Fields("NumeroDistinta").Value = C_numerodistinta
		RsS.Fields("NumeroPagamento").Value = 0
        RsS.Fields("CodiceSia").Value = F_CodSia()
		
		RsS.Fields("IDBanca").Value = C_banca
		
		RsS.Fields("MioIBAN").Value = IbanSwift.Text
		RsS.Fields("MioAbi").Value = MIOAbi
		RsS.Fields("MioCab").Value = MioCab
		RsS.Fields("MioCin").Value = MIOCin
		RsS.Fields("MioCCorrente").Value = MIOCcorrente
		
		RsS.Fields("IdFornitore").Value = 0
        RsS.Fields("IdContoRF").Value = 0
		RsS.Fields("IdContoD").Value = F_ContoInvii()
		RsS.Fields("IdContoF").Value = C_Conto
		
		RsS.Fields("idprogettoRendiconto").Value = C_progR
		RsS.Fields("IdSedeCompetenza").Value = C_sedeCom
		
		RsS.Fields("IdSede").Value = C_sedeCom
		
		RsS.Fields("DataFattura").Value = TextBox2.Text
		RsS.Fields("DataPresentazione").Value = TextBox2.Text
		RsS.Fields("Utente").Value = UserName
		
		RsS.Fields("Description").Value = Description.Text
		
		RsS.Fields("IdValuta").Value = C_ValutaB
		RsS.Fields("IdValutaOr").Value = C_Valuta
		
		RsS.Fields("ImportoPagamento").Value = Importo.Text
		RsS.Fields("ImportoRitenuta").Value = 0
		RsS.Fields("ImportoRitenutaVal").Value = 0
		
		' CDec throws on empty or non-numeric text. A zero Importo makes the division throw.
		' Either case falls into the Catch below.
		imp = CDec(Importo.Text)
		impsca = CDec(ImportoVal.Text)
		
		' Rate is the foreign amount over the base amount. For example, Importo 1000 and
		' ImportoVal 1100 give 1.1, stored as 1.1000.
		TAsso = impsca / imp
		RsS.Fields("TassoC").Value = Math.Round(TAsso, 4)
		' For currency id 1001, the foreign amount copies Importo and the rate is forced to 1,
		' overriding the computed value.
		If C_Valuta = 1001 Then
			RsS.Fields("ImportoPagamentoVal").Value = Importo.Text
			RsS.Fields("TassoC").Value = 1
		Else
			RsS.Fields("ImportoPagamentoVal").Value = ImportoVal.Text
		End If
		RsS.Fields("NomeSocietà").Value = CaricaValore("BancheSedi",  "Intestatario", "IdConto", C_Conto)
		RsS.Fields("Indirizzo").Value = CaricaValore("Elencosedi",  "Indirizzo", "IdSede", C_sedeCom)
		
		RsS.Fields("Città").Value = CaricaValore("Elencosedi",  "Città", "IdSede", C_sedeCom)
		RsS.Fields("StatoOProvincia").Value = CaricaValore("Elencosedi",  "StatoOProvincia", "IdSede", C_sedeCom)
		RsS.Fields("CAP").Value = CaricaValore("Elencosedi",  "CAP", "IdSede", C_sedeCom)
		
		RsS.Fields("IdStato").Value = C_Stato
		
		RsS.Fields("Iban").Value = DIban.Text
		RsS.Fields("SWIFT").Value = DSwift.Text
		
		' Bank codes are written only when VerificaIban returns True. Otherwise the ABI, Cab,
		' CCorrente and Cin columns keep whatever the row already held.
		If VerificaIban(DIban.Text) Then
			RsS.Fields("ABI").Value = P_Abi
			RsS.Fields("Cab").Value = P_Cab
			RsS.Fields("CCorrente").Value = DCCorr.Text
			RsS.Fields("Cin").Value = P_Cin
		End If
		
		RsS.Fields("Banca").Value = NomeBD.Text
		RsS.Fields("Intestatario").Value = CaricaValore("BancheSedi",  "Intestatario", "IdConto", C_Conto)
		
		RsS.Fields("Codicefiscale").Value = CaricaValore("DatiAzienda",  "Codicefiscale", "Id", 1)
		RsS.Fields("PartitaIva").Value = CaricaValore("DatiAzienda",  "PartitaIva", "Id", 1)
		
		RsS.Fields("Sepa").Value = 0
		' This Sepa value is provisional. The UPDATE statements after the save recompute it from
		' currency and state.
		If P_Sepa Then
			RsS.Fields("Sepa").Value = 1
		End If
		
		RsS.Fields("PagInEuro").Value = 0
		If P_euro Then
			RsS.Fields("PagInEuro").Value = 1
		End If
		
		If CheckEstero.CheckState = CheckState.Checked Then
			RsS.Fields("Estero").Value = 1
		Else
			RsS.Fields("Estero").Value = 0
		End If
		
		RsS.Fields("Pagato").Value = 0
		RsS.Fields("Presentata").Value = 0
		
		RsS.Update()
		Catch
			' A pending AddNew or edit is cancelled before Close. The exception is then rethrown,
			' so the Sepa updates and the grid refresh are skipped.
			If RsS.EditMode <> ADODB.EditModeEnum.adEditNone Then RsS.CancelUpdate()
			RsS.Close()
			Throw
		End Try
		
		RsS.Close()
		RsS = Nothing
		
		' Sepa becomes 1 only when the currency id is 1001 and the row's state has Sepa = 1 in
		' Stati. When N_riga is set, only that row is touched.
		sql = "update FornitoriPreparaPagamentiManServer set Sepa = 1"
		sql = sql & vbCrLf & "Where IdValuta = 1001  "
		
		sql = sql & vbCrLf & "AND EXIsts (Select idStato From Stati where Sepa = 1 and IdStato=FornitoriPreparaPagamentiManServer.IdStato)  "
		If Not IsNt(N_riga) Then
			sql = sql & vbCrLf & " AND idnum = " & N_riga
		End If
		cn.Execute(sql)
		
		' This is the complement of the previous update. The parentheses keep the idnum filter
		' applied to both OR branches.
		sql = "update FornitoriPreparaPagamentiManServer set Sepa = 0"
		sql = sql & vbCrLf & "Where (( NOT IdValuta = 1001 ) "
        sql = sql & vbCrLf & "OR NOT EXISTS (Select idStato From Stati where Sepa = 1 and IdStato=FornitoriPreparaPagamentiManServer.IdStato))  "
		
		If Not IsNt(N_riga) Then
			sql = sql & vbCrLf & "AND  idnum = " & N_riga
		End If
		
		cn.Execute(sql)
		
		' These run after Update and the Sepa fix, so the totals and grids include the saved row.
		CalcolaTotali()
		Ridimensiona()
		RidimensioBanche()
		
	End Sub
	Private Sub Azzera()
		' Resets every selection id to 0 and clears the inputs. N_riga = 0 makes the next
		' Salvataggio add a new row.
		C_Fornitore = 0
		
		C_Conto = 0
		
		C_progR = 0
		C_Stato = 0
		
		N_riga = 0
		
		' The description is reset to a default text, not emptied.
		Description.Text = "INVIO FONDI "
		
		C_Valuta = 0
		C_Stato = 0
		
		C_Abi = ""
		C_Cab = ""
		C_Ccorrente = ""
		C_Cin = ""
		DIban.Text = ""
		DSwift.Text = ""
		DCCorr.Text = ""
		Intestatario.Text = ""
		NomeBD.Text = ""
		
		C_sedeCom = 0
		
		C_Conto = 0
		
		DcProgetto.Text = ""
		ImportoVal.Text = ""
		Importo.Text = ""
        DCBItem.Text = ""

        ComboSede.Text = ""

        DcValute.Text = ""
        DcStati.Text = ""
		
		' Unlike Salvataggio, these updates have no idnum filter and rewrite Sepa on every row of
		' the table.
		sql = " UPDATE FornitoriPreparaPagamentiManServer SET "
		sql = sql & vbCrLf & " Sepa= 1"
		sql = sql & vbCrLf & " Where idvaluta= 1001"
		sql = sql & vbCrLf & " AND EXISTS (Select IdStato from Stati where IdStato = FornitoriPreparaPagamentiManServer.idStato and Sepa=1)"
		
		
		cn.Execute(sql)
		
		sql = " UPDATE FornitoriPreparaPagamentiManServer SET "
		sql = sql & vbCrLf & " Sepa= 0"
		sql = sql & vbCrLf & " Where NOT idvaluta= 1001"
        sql = sql & vbCrLf & " OR NOT EXISTS (Select IdStato from Stati where IdStato = FornitoriPreparaPagamentiManServer.idStato and Sepa=1)"
		
		cn.Execute(sql)
		
		' This must follow the Sepa updates. Every non-Sepa row gets Estero = 1. Estero is only
		' raised here, never set back to 0.
		sql = " UPDATE FornitoriPreparaPagamentiManServer SET "
		sql = sql & vbCrLf & " Estero= 1  "
		sql = sql & vbCrLf & " Where Sepa=0"
		
		cn.Execute(sql)
		
	End Sub
	Private Sub AzzeraBanca()
		' C_BancaFiltra is also cleared, so CalcolaTotali's per-bank query then filters on IdBanca
		' = 0.
		C_banca = 0
		C_BancaFiltra = 0
		
		DCBanca.Text = ""
        MIOCcorrente = ""
        MIOAbi = ""
		MioCab = ""
        MIOCin = ""
		
		NomeB.Text = ""
		
		IbanSwift.Text = ""
		CCorr.Text = ""
		Valuta.Text = ""
		
	End Sub

	Private Sub CalcolaTotali()
		' With Resume Next, a failing statement is skipped. For example, Sum returns NULL when no
		' rows match, and that value cannot become a Decimal. The label then keeps the 0.00 set
		' just below.
		On Error Resume Next
		
		ImportoEmissione.Text = FormatNumber(0, 2)
		
		ImportoPagamenti.Text = FormatNumber(0, 2)
		
		ImportoEmissioneBanca.Text = FormatNumber(0, 2)
		
		
		sql = " SELECT"
		sql = sql & vbCrLf & "  Sum(ImportoPagamento) As Importo  "
		sql = sql & vbCrLf & " FROM"
		sql = sql & vbCrLf & " FornitoriPreparaPagamentiManServer"
		sql = sql & vbCrLf & " WHERE Manuale = 2"
		' When Id_Distinta is set, each of the three sums is limited to that distinta.
		If Not IsNt(Id_Distinta) Then
			sql = sql & vbCrLf & " AND NumeroDistinta =  " & Id_Distinta
		End If
		Dim Imp As Decimal
		Dim Rsx As ADODB.Recordset
		' Rsx refers to the same recordset object that OpenRSet opens, so reading Rsx reads the
		' query result.
		Rsx = rrcd0
		OpenRSet(rrcd0, sql, cn, True)
		If Not rsx.EOF Then
			imp = rsx(0).Value
			ImportoPagamenti.Text = FormatNumber(imp, 2)
		End If
		rsx.Close()
		
		sql = " SELECT"
		sql = sql & vbCrLf & "  Sum(ImportoPagamento) As Importo  "
		sql = sql & vbCrLf & " FROM"
		sql = sql & vbCrLf & " FornitoriPreparaPagamentiManServer"
        ' The per-bank total has no Manuale filter, unlike the other two sums. It counts every row
        ' for the filtered bank.
        sql = sql & vbCrLf & " where  IdBanca=" & C_BancaFiltra

        If Not IsNt(Id_Distinta) Then
            sql = sql & vbCrLf & " AND NumeroDistinta =  " & Id_Distinta
        End If
        OpenRSet(rrcd0, sql, cn, True)
        If Not rsx.EOF Then
            imp = rsx(0).Value
            ImportoEmissioneBanca.Text = FormatNumber(imp, 2)
        End If
        rsx.Close()
        rsx = Nothing

        sql = " SELECT"
		sql = sql & vbCrLf & "  Sum(ImportoPagamento) As Importo  "
		sql = sql & vbCrLf & " FROM"
		sql = sql & vbCrLf & " FornitoriPreparaPagamentiManServer"
		' This sum counts only manual rows flagged emetti = 1, giving the amount to be issued.
		sql = sql & vbCrLf & " WHERE Manuale = 2 and emetti = 1"
		If Not IsNt(Id_Distinta) Then
			sql = sql & vbCrLf & " AND NumeroDistinta =  " & Id_Distinta
		End If
		
		Dim Rsy As ADODB.Recordset
		Rsy = rrcd0
		OpenRSet(rrcd0, sql, cn, True)
		If Not rsy.EOF Then
			imp = rsy(0).Value
			ImportoEmissione.Text = FormatNumber(imp, 2)
		End If
		rsy.Close()
		rsy = Nothing
		
	End Sub
    Private Sub RidimensioBanche()
        ' Any error jumps to L0, and Resume Next continues after the failing statement. For
        ' example, a missing column index does not abort the rest of the formatting.
        On Error GoTo L0

        ' The column order of this SELECT fixes the grid indexes used below. Index 7 is Importo, 9
        ' and 10 are the foreign sums, 11 is NumeroDistinta, 12 is DataPresentazione, 13 to 16 are
        ' Estero, Manuale, Sepa and Emetti, and 17 and up are IDBanca and IdValuta.
        sql = " SELECT"
		sql = sql & vbCrLf & " FEPT.CodiceSia  "
		sql = sql & vbCrLf & " ,BS.nomeconto"
        sql = sql & vbCrLf & " , FEPT.MioAbi  "
        sql = sql & vbCrLf & " , FEPT.MioCab  "
        sql = sql & vbCrLf & " , FEPT.MioCCorrente  "
        sql = sql & vbCrLf & " , FEPT.MioIBAN"
        sql = sql & vbCrLf & " , V.Descrizione"
        sql = sql & vbCrLf & " , Sum(FEPT.ImportoPagamento) As Importo  "
		sql = sql & vbCrLf & " , Sum(FEPT.ImportoRitenuta) as Ritenuta  "
		sql = sql & vbCrLf & " , Sum(FEPT.ImportoPagamentoVal) ImportoVal  "
        sql = sql & vbCrLf & " , Sum(FEPT.ImportoRitenutaVal) AS RitenutaVal  "
        sql = sql & vbCrLf & " , FEPT.NumeroDistinta  "
		sql = sql & vbCrLf & " , FEPT.DataPresentazione  "
		sql = sql & vbCrLf & " , FEPT.Estero  "
        sql = sql & vbCrLf & " , FEPT.Manuale  "
        sql = sql & vbCrLf & " , FEPT.Sepa  "
        sql = sql & vbCrLf & " , FEPT.Emetti  "
        sql = sql & vbCrLf & " , FEPT.IDBanca  "
        sql = sql & vbCrLf & " , FEPT.IdValuta"
        sql = sql & vbCrLf & " FROM"
        sql = sql & vbCrLf & " FornitoriPreparaPagamentiManServer FEPT"
        ' The LEFT JOIN keeps rows with no matching currency. The INNER JOIN on BancheSedi drops
        ' rows whose IDBanca has no bank account.
        sql = sql & vbCrLf & " Left Join Valute V on V.ID = FEPT.IdValuta"
        sql = sql & vbCrLf & " INNER JOIN BancheSedi BS ON FEPT.IDBanca = BS.IDConto"
        sql = sql & vbCrLf & " WHERE FEPT.Manuale  = 2 "
        If Not IsNt(Id_Distinta) Then
            sql = sql & vbCrLf & "AND FEPT.NumeroDistinta = " & Id_Distinta
        End If
        sql = sql & vbCrLf & "GROUP BY "
        sql = sql & vbCrLf & " FEPT.CodiceSia  "
        sql = sql & vbCrLf & " ,BS.nomeconto"
        sql = sql & vbCrLf & " , FEPT.MioAbi  "
        sql = sql & vbCrLf & " , FEPT.MioCab  "
        sql = sql & vbCrLf & " , FEPT.MioCCorrente  "
        sql = sql & vbCrLf & " , FEPT.MioIBAN"
        sql = sql & vbCrLf & " , V.Descrizione"
        sql = sql & vbCrLf & " , FEPT.NumeroDistinta  "
		sql = sql & vbCrLf & " , FEPT.DataPresentazione  "
		sql = sql & vbCrLf & " , FEPT.Estero  "
        sql = sql & vbCrLf & " , FEPT.Manuale  "
        sql = sql & vbCrLf & " , FEPT.Sepa  "
        sql = sql & vbCrLf & " , FEPT.Emetti  "
        sql = sql & vbCrLf & " , FEPT.IDBanca  "
        sql = sql & vbCrLf & " , FEPT.IdValuta"
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " FEPT.CodiceSia  "
        sql = sql & vbCrLf & " ,BS.nomeconto"
        sql = sql & vbCrLf & " , FEPT.NumeroDistinta  "
        sql = sql & vbCrLf & " , V.Descrizione"
        Apri_Cs()
        Elenco = New DataTable
        Command02 = cs.CreateCommand
		Command02.CommandText = sql
		' The query text is stored in StringaExportDataGrid2.
		StringaExportDataGrid2 = Command02.CommandText
		Elenco.Clear()
		' The rows are loaded into an in-memory DataTable, so the connection can be closed while
		' the grid stays bound.
		Elenco.Load(Command02.ExecuteReader)
        Command02.Dispose()
		DataGrid2.InitializeLifetimeService()
		
		Dim BS As New BindingSource(Elenco, Nothing)
		DataGrid2.ReadOnly = False
		DataGrid2.DataSource = BS
		
		If DataGrid2.DataSource IsNot Nothing Then
			
			For Each column As System.Windows.Forms.DataGridViewColumn In DataGrid2.Columns
				' Each header cell is wrapped in an auto-filter header that takes over the
				' original cell.
				column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
				column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
			Next
		End If
        DataGrid2.RowTemplate.ReadOnly = False
        DataGrid2.RowTemplate.Height = 19


        Cs_close(cs, Command02)
		
		DataGrid2.ReadOnly = False
		For I = 0 To DataGrid2.Columns.Count - 1

            DataGrid2.Columns.Item(I).ReadOnly = False
		Next 
		
		
		FormattaDataGrid2()
        DataGrid2.Columns(0).Width = 50
        DataGrid2.Columns(1).Width = 250
        DataGrid2.Columns(2).Width = 50
        DataGrid2.Columns(3).Width = 40
        DataGrid2.Columns(4).Width = 90
        DataGrid2.Columns(5).Width = 220
        DataGrid2.Columns(6).Width = 40
        DataGrid2.Columns(7).Width = 90
        DataGrid2.Columns(8).Width = 90
        ' ImportoVal, RitenutaVal and Manuale are hidden, as are IDBanca and IdValuta from index
        ' 17 on.
        DataGrid2.Columns(9).Visible = False
        DataGrid2.Columns(10).Visible = False
        DataGrid2.Columns(11).Width = 70
        DataGrid2.Columns(12).Width = 70
        DataGrid2.Columns(13).Width = 50
        DataGrid2.Columns(14).Visible = False
        DataGrid2.Columns(15).Width = 50
        DataGrid2.Columns(16).Width = 50

        For i = 17 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).Visible = False
        Next

        ' Columns 7 to 10 are the four summed amounts. They are right-aligned with two decimals,
        ' for example 1234.5 shows as 1,234.50.
        For i = 7 To 10
            DataGrid2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid2.Columns(i).Width = 90
            DataGrid2.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next

L0:
        Resume Next
    End Sub
    ''' <summary>
    ''' Expects at least 17 columns, matching RidimensioBanche's SELECT. Columns 12
    ''' (DataPresentazione) and 16 (Emetti) get a white background, and the rest are light yellow.
    ''' </summary>
    Private Sub FormattaDataGrid2()
		With DataGrid2
			For I = 0 To .ColumnCount - 1
				.Columns(I).DefaultCellStyle.BackColor = Color.LightYellow
			Next
			
			For I = 12 To 12
                .Columns(I).DefaultCellStyle.BackColor = Color.White
            Next
			
			For I = 16 To 16
                .Columns(I).DefaultCellStyle.BackColor = Color.White
            Next
			
		End With
		
		DataGrid2.ReadOnly = False
		
		With DataGrid2
			For I = 0 To 11
                .Columns(I).ReadOnly = False
            Next
			
            For I = 12 To 12
                .Columns(I).ReadOnly = False
            Next

            ' Estero, Manuale and Sepa are locked. Columns 0 to 12 and 16 stay editable.
            For I = 13 To 15
                .Columns(I).ReadOnly = True
            Next

            For I = 16 To 16
                .Columns(I).ReadOnly = False
            Next

            For I = 17 To .ColumnCount - 1
                .Columns(I).ReadOnly = True
            Next

        End With
		
	End Sub

End Class
