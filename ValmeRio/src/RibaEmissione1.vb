' Builds a bank receipt (Ri.Ba.) submission and the grid used to pick which receivables go into
' it. Ridimensiona loads the unpresented ClientiRiba rows into DataGrid1, where S or N toggles a
' row's emetti flag and CalcolaTotale shows the flagged total. Command2 picks the output folder
' and file name, then Emissione groups the flagged rows by customer and due date. For each group
' it fills the fixed-width records through the CaricaRB* loaders and Aggiungi, appends a
' ribadistinte row, marks the source rows presented and posts PartitaDoppia entries. The loaders
' share the module-level recordsets and fields. CaricaRBRB must run before the loop, RB14 first
' within each receipt, and CaricaRBEF last, because each reads values the earlier ones set.
Imports ADODB
Imports System.Data.SqlClient

Friend Class RibaEmissione1
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Grid source. Ridimensiona replaces it with a new DataTable on every reload.
    ''' </summary>
    Public WithEvents Elenco As System.Data.DataTable = New System.Data.DataTable
	Dim Command As SqlCommand = New SqlCommand
	''' <summary>
	''' PosStart1 and PosDgv1 keep the first visible row and the current row, so Ridimensiona can
	''' restore scroll position and selection after reloading the grid.
	''' </summary>
	Dim PosStart1 As Double
	Dim PosDgv1 As Double

	Dim StringaExportDataGrid1 As String
    Dim C_Stato As Double

    Dim valida As Boolean
	Dim dirSelected As String
	''' <summary>
	''' NumeroRiba is the running receipt number, read from tabellariba row 1 and written back after
	''' the loop. NumeroRibaDistinta counts receipts within this submission and becomes the
	''' progressive number in the 14 record.
	''' </summary>
	Dim NumeroRiba As Integer
	Dim NumeroRibaDistinta As Integer
	Dim NumeroRibaInizio As Integer
	''' <summary>
	''' Comes from F_NumeroDistintaRiba and is zero-padded to six digits in the file name.
	''' </summary>
	Dim NumeroDistinta As Double
	''' <summary>
	''' Built per receipt as "number del date - " for each source row and trimmed by CaricaRB50 for
	''' the description lines.
	''' </summary>
	Dim NumeroFattura As String
	''' <summary>
	''' Counts the receipts actually written. CaricaRBEF puts it, and a record total derived from
	''' it, into the trailer.
	''' </summary>
	Dim QuanteRiba As Integer
	
	''' <summary>
	''' Own bank coordinates, normalised by CaricaRBRB and reused in every 14 record and
	''' ribadistinte row.
	''' </summary>
	Dim ccorrente As String
	Dim CodAbi As String
	Dim CodCab As String
	Dim CodiceSia As String
	''' <summary>
	''' Customer id right-aligned to 12 characters by RSet, then zero-padded to 16 in R14Q.
	''' </summary>
	Dim idCliente As String

	Dim DataComodo As Date
	''' <summary>
	''' Transaction number passed to AggiornaProgressivoPrimaNota, then stamped on presented rows,
	''' clientiincassi rows, ribadistinte rows and every PartitaDoppia entry of this run.
	''' </summary>
	Dim iii As Double
	
    Dim StringaFattura As String
	''' <summary>
	''' Company name set by CaricaRB20 and read by CaricaRB51, so RB20 must be loaded before RB51
	''' for each receipt.
	''' </summary>
	Dim Firma As String
	''' <summary>
	''' File name without the folder. Its first 20 characters go into both the RB header and the EF
	''' trailer.
	''' </summary>
	Dim StringaDistinta As String
    Private WithEvents ShowAllLabel As System.Windows.Forms.ToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel("Show &All")

	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		' Any missing bank account, date or amount, a negative amount, or an unreadable date ends
		' the click silently.
		If IsNothing.IsNt(Id_ContoBanca) Then Exit Sub
        If IsNothing.IsNt(Data.Text) Then Exit Sub
        If IsNothing.IsNt(ImportoEmissione.Text) Then Exit Sub
        If ImportoEmissione.Text < 0 Then Exit Sub
        If Not IsDate(Data.Text) Then Exit Sub


        ' An empty result, as when the dialog is cancelled, stops before any number is taken.
        dirSelected = BrowseFolder(FolderBrowserDialog1)
		If IsNothing.IsNt(dirSelected) Then Exit Sub

        '************************************
        '       Calcolo numero distinta
        NumeroDistinta = F_NumeroDistintaRiba()

        'GENERAZIONE FILE
        Stringa = Replace(dirSelected, "\\", "\")
		' Month and day are not padded, so month 3 and day 5 give "35" after the year. The
		' distinta number is padded, so 12 gives "_000012.txt".
		dirSelected = Stringa & "\" & Combo1.Text & CStr(Year(Today)) & CStr(Month(Today)) & CStr(Day(Today)) & "_" & FormatIntZero(NumeroDistinta, 6, "0") & ".txt"
		StringaDistinta = Combo1.Text & CStr(Year(Today)) & CStr(Month(Today)) & CStr(Day(Today)) & "_" & FormatIntZero(NumeroDistinta, 6, "0") & ".txt"
		
		' On cancel, the value in tabellariba row 3 is lowered by one before leaving, stepping
		' that counter back by one.
		If MsgBox("Nome Distinta:" & dirSelected, MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then
            ' cancella
            sql = "select * from tabellariba where id = 3"
            rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
            NumeroDistinta = rrcd0.Fields("Valore").Value - 1
            rrcd0.Fields("Valore").Value = NumeroDistinta
            rrcd0.Update()
            rrcd0.Close()
            Exit Sub
        End If


        ' CreaRiba receives the full path. Emissione then builds every record, and RibaT is closed
        ' and released only after the EF trailer has been added.
        CreaRiba(dirSelected)
		Emissione()
		RibaT.Close()
		RibaT = Nothing

        '   stampa report
        CreaStampaDistintaRiba(NumeroDistinta)
        AccessReport(Percorso_db, "DistintaStampa", 2)
        ' Errors from here on are skipped, so a failed refresh still lets the form close.
        On Error Resume Next

        Ridimensiona()
        CalcolaTotale()

        Me.Close()

    End Sub
    ''' <summary>
    ''' Needs dirSelected, the amount and the bank account. It resets the counters and the on-screen
    ''' total, which is then used as the running sum for the trailer and the ledger entry.
    ''' </summary>
    Private Sub Emissione()
        Dim Variabile As Double

        If IsNothing.IsNt(dirSelected) Then Exit Sub
        If IsNothing.IsNt(ImportoEmissione.Text) Then Exit Sub
        If IsNothing.IsNt(Id_ContoBanca) Then Exit Sub
		
		TotaleDistinta.Text = 0
		NumeroRiba = 0
		QuanteRiba = 0
		NumeroRibaDistinta = 0
		
		' DateSerial rolls over, so day 31 of a 31-day month becomes the first of the next month.
		DataComodo = DateSerial(Year(Data.Text), Month(Data.Text), Day(Data.Text) + 1)
		' One receipt is made per customer and due date from the unpresented rows flagged emetti = 1. The
		' query sums their amounts, takes the highest invoice number and dates, and drops groups
		' whose total is not positive. The ordering by due date and then customer fixes the
		' receipt numbering.
		sql = "SELECT     "
		sql = sql & vbCrLf & " IdFornitore AS IdFornitore, "
		sql = sql & vbCrLf & " DataScadenza AS DataScadenza, "
		sql = sql & vbCrLf & " CAST(SUM(ImportoPagamento)  AS decimal(18, 2)) AS ImportoPagamento, "
		sql = sql & vbCrLf & " MAX(NumeroFattura) AS NumeroFattura, "
		sql = sql & vbCrLf & " MAX(DataEmissione) AS DataEmissione, "
		sql = sql & vbCrLf & " MAX(DataFattura) AS DataFattura, "
		sql = sql & vbCrLf & " COUNT(IdFornitore) AS conta"
		sql = sql & vbCrLf & " From "
		sql = sql & vbCrLf & " ClientiRiba"
		sql = sql & vbCrLf & " WHERE     "
		sql = sql & vbCrLf & " (emetti =1) and (Presentata =0) "
		sql = sql & vbCrLf & " GROUP BY "
		sql = sql & vbCrLf & " IdFornitore, "
		sql = sql & vbCrLf & " DataScadenza"
		sql = sql & vbCrLf & " having "
		sql = sql & vbCrLf & " SUM(ImportoPagamento)  > 0"
		sql = sql & vbCrLf & " order by "
		sql = sql & vbCrLf & " DataScadenza,  "
		sql = sql & vbCrLf & " idfornitore  "
		' rrcd1 stays open for the whole loop. Aggiorna and the loaders read its current row, so
		' they must run before MoveNext.
		rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
		' With no qualifying group, a message is shown, the recordsets are closed, and the
		' counters in tabellariba stay unchanged.
		If rrcd1.EOF Then
			MsgBox(S_NoRcd)
			Close_rrcd()
			Exit Sub
		End If
		AggiornaProgressivoPrimaNota(iii)
		
		'*************************************************
		'     APERTURA RICHIAMI
		CaricaRBRB()
		
		
		'*************************************************
		sql = "select * from datiazienda"
		rrcd20.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
		
		CodiceSia = rrcd20.Fields("CodiceSia").Value
		rrcd20.Close()
		
		' Row 1 of tabellariba holds the last receipt number used.
		sql = "select * from tabellariba where  id = 1"
		rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
		NumeroRiba = rrcd0.Fields("Valore").Value
		' Example: a stored value of 120 makes this run start at 121.
		NumeroRibaInizio = NumeroRiba + 1
		NumeroRibaDistinta = 0
		rrcd0.Close()
		'*************************************************
		'   INSERIMENTO RECORD ATTUALE NELLA RIBA.
		rrcd2.Open("ribadistinte", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
		Do While Not rrcd1.EOF
			' Repeats the HAVING filter. A group totalling zero or less consumes no receipt
			' number.
			If rrcd1.Fields("ImportoPagamento").Value < 0 Or rrcd1.Fields("ImportoPagamento").Value = 0 Then
				
			Else
				' Numbers advance before the records are built, so a stored 120 and two groups
				' give receipts 121 and 122, and 122 is written back at the end.
				NumeroRiba = NumeroRiba + 1
				NumeroRibaDistinta = NumeroRibaDistinta + 1
				idCliente = RSet(rrcd1.Fields("idFornitore").Value, 12)
				'        *************************************************
				'        cerco il campo.
				sql = "select * from contatti where idcontatto = " & rrcd1.Fields("idFornitore").Value
				' rrcd0 holds the customer's contact row for the whole iteration. RB14, RB30 and
				' RB40 read it, and it is closed only after Aggiorna.
				rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
				
				sql = "select * from "
				sql = sql & vbCrLf & " ClientiRiba Where"
				sql = sql & vbCrLf & " idFornitore = " & rrcd1.Fields("idFornitore").Value
				sql = sql & vbCrLf & " and"
				sql = sql & vbCrLf & " DataScadenza = " & StringaData(rrcd1.Fields("DataScadenza").Value)
				sql = sql & vbCrLf & " and "
				sql = sql & vbCrLf & " Presentata =0 "
				sql = sql & vbCrLf & " and "
				sql = sql & vbCrLf & " emetti =1 "
				' Reopens the individual rows behind the current group, using the same filters as
				' the grouping query.
				rrcd20.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
				
				'***************************************************************
				NumeroFattura = ""
				Do While Not rrcd20.EOF
					With rrcd20
						' Each source row is marked presented today and gets the bank, the receipt
						' number and the transaction. ADO saves these edits when MoveNext leaves
						' the row.
						.Fields("NumeroRiba").Value = NumeroRiba
						
						' From here to the end of Emissione, errors are skipped, so a missing
						' contact field or null value does not stop the run.
						On Error Resume Next
						.Fields("Abi").Value = rrcd0.Fields("Abi").Value
						.Fields("Cab").Value = rrcd0.Fields("Cab").Value
						.Fields("Banca").Value = rrcd0.Fields("Banca").Value
						.Fields("presentata").Value = True
						.Fields("Datapresentazione").Value = Today()
						.Fields("IdBanca").Value = Id_ContoBanca
						.Fields("NumeroRiba").Value = NumeroRiba
						.Fields("idtransazione").Value = iii
						NumeroFattura = NumeroFattura & .Fields("NumeroFattura").Value & " del " & .Fields("DataFattura").Value & " - "
						
						
						' The linked clientiincassi row, found through IdScadenziario, gets the
						' same transaction number.
						sql = "update clientiincassi set idtransazione =" & iii
						sql = sql & vbCrLf & " where "
						sql = sql & vbCrLf & " id = " & rrcd20.Fields("IdScadenziario").Value
						EseguiSqlComm((sql))
					End With
					
					
					
					rrcd20.MoveNext()
				Loop 
				rrcd20.Close()
				
				' Record order within each receipt is 14, 20, 30, 40, 50, 51, 70. RB14 comes first
				' because it sets R14B, which the others copy as their progressive number.
				CaricaRB14()
				
				CaricaRB20()
				
				CaricaRB30()
				
				CaricaRB40()
				
				CaricaRB50()
				
				CaricaRB51()
				
				CaricaRB70()
				
				
				' Amount and invoice data come from the grouped row, so NumeroFattura holds the
				' group's highest invoice number while NFatture lists them all.
				With rrcd2
					.AddNew()
					
					.Fields("NumeroDistinta").Value = NumeroDistinta
					.Fields("DataDistinta").Value = Today
					.Fields("MioABI").Value = CodAbi
					.Fields("MioCAB").Value = CodCab
					.Fields("MioCCorrente").Value = ccorrente
					.Fields("CodiceSia").Value = CodiceSia
					.Fields("NumeroRiba").Value = NumeroRiba
					.Fields("idFornitore").Value = rrcd1.Fields("idFornitore").Value
					.Fields("NumeroFattura").Value = rrcd1.Fields("NumeroFattura").Value
					.Fields("DataFattura").Value = rrcd1.Fields("DataFattura").Value
					.Fields("DataScadenza").Value = rrcd1.Fields("DataScadenza").Value
					
					.Fields("ImportoRiba").Value = Math.Round(rrcd1.Fields("ImportoPagamento").Value, 2)
					.Fields("Abi").Value = rrcd0.Fields("Abi").Value
					.Fields("Cab").Value = rrcd0.Fields("Cab").Value
					.Fields("ccorrente").Value = rrcd0.Fields("ccorrente").Value
					.Fields("Banca").Value = rrcd0.Fields("Banca").Value
					.Fields("idBancaSbf").Value = Id_ContoBanca
					.Fields("numerotransazione").Value = iii
					.Fields("NFatture").Value = NumeroFattura
					.Update()
					
					' Only counted after the row is saved. CaricaRBEF relies on this count.
					QuanteRiba += 1
				End With
				
				'*************************************************
				'riaggiorno i pagamenti come presentazione finita Ri.Ba
				'*************************************************
				
				Aggiorna()
				' Closed here so the next group can reopen rrcd0 for its own contact.
				rrcd0.Close()
				
				' per aggiornare il totale di distinta
				Variabile = TotaleDistinta.Text
				' Accumulates rounded amounts in the text box. Example: 100.10 and 50.25 leave
				' 150.35, which AggiornaTotale and CaricaRBEF then read.
				TotaleDistinta.Text = Variabile + Math.Round(rrcd1.Fields("ImportoPagamento").Value, 2)
				
				
			End If
			rrcd1.MoveNext()
		Loop 
		
		'*************************************************
		'*************************************************
		CaricaRBEF()
		
		' One deposit entry for the whole submission, after all per-receipt withdrawals.
		AggiornaTotale()
		
		Close_rrcd()
		'*************************************************
		'*************************************************
		'     AGGIORNA TABELLA RIBA
		sql = "select * from tabellariba where id = 1"
		' Written after Close_rrcd, so rrcd0 is reopened just for this update.
		rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
		rrcd0.Fields("Valore").Value = NumeroRiba
		rrcd0.Update()
		rrcd0.Close()
	End Sub
	''' <summary>
	''' Posts a single PartitaDoppia deposit of the submission total on the chosen bank account,
	''' dated today. It shares the transaction number with the per-receipt entries.
	''' </summary>
	Private Sub AggiornaTotale()
		Dim varc As String
		
        On Error Resume Next

        varc = "Select * from PartitaDoppia"
		rrcd4.Open(varc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
		rrcd4.AddNew()
		rrcd4.Fields("dataTransazione").Value = Today
		rrcd4.Fields("DataReport").Value = Today
		rrcd4.Fields("Description").Value = "Presentata distinta Ri.Ba. "
		rrcd4.Fields("eurodepositi").Value = TotaleDistinta.Text
		rrcd4.Fields("europrelievi").Value = 0
		rrcd4.Fields("idContatto").Value = 0
		rrcd4.Fields("idconto").Value = Id_ContoBanca
		rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
		
		rrcd4.Fields("numerotransazione").Value = iii
		
		rrcd4.Fields("DValuta").Value = 0
		rrcd4.Fields("AValuta").Value = 0
		' For currency 1001 the euro amounts are copied into the generic amount fields.
		If rrcd4.Fields("IdValuta").Value = 1001 Then
			rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
			rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
		End If
		' Both value fields are multiplied by zero, so after a successful multiplication they hold
		' zero.
		rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
		rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
		
		Cn_rcd1Update(rrcd4)
		rrcd4.Close()
	End Sub
    ''' <summary>
    ''' Posts one withdrawal for the current rrcd1 group on the account linked to the customer's
    ''' registry type. It must run while rrcd1 is still on that group.
    ''' </summary>
    Private Sub Aggiorna()
        Dim varc As String
        Dim idBanca As Integer
        On Error Resume Next

        Dim MyDate As Date = Today
        Dim MyEndDate As Date = Today
        Dim MyTestData As Double
        Dim MyResult As Boolean

        ' The date check covers today only. On failure this receipt gets no entry, but the
        ' emission loop carries on.
        MyResult = ControllaDate(MyDate, MyEndDate, MyTestData, Id_SedeGlobale)

        If Not MyResult Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Exit Sub
        End If


        varc = "Select * from PartitaDoppia"


        ' DARE/AVERE
        ' AVERE (ISCRIZIONE IN A BREVE) APERTURA FORNITORE
        'DARE (ISCRIZIONE IN A BREVE) APERTURA CLIENTE
        sql = "SELECT "
        sql = sql & vbCrLf & " tipoanagrafica.IdTipoAnagrafica,"
        sql = sql & vbCrLf & " tipoanagrafica.TipoAnagrafe, "
        sql = sql & vbCrLf & " tipoanagrafica.IDConto, "
        sql = sql & vbCrLf & " tipoanagrafica.idconto1, "
        sql = sql & vbCrLf & " contatti.IdContatto "
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " contatti "
        sql = sql & vbCrLf & " INNER JOIN tipoanagrafica "
        sql = sql & vbCrLf & " ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica"
        sql = sql & vbCrLf & " where idcontatto = " & rrcd1.Fields("idFornitore").Value

        rrcd21.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
        ' The account comes from tipoanagrafica.IDConto of the customer, not from the bank chosen
        ' on the form.
        idBanca = rrcd21.Fields("idconto").Value
        rrcd21.Close()

        rrcd4.Open(varc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)

        rrcd4.AddNew()
        rrcd4.Fields("dataTransazione").Value = Today
        rrcd4.Fields("Description").Value = "Emessa Ri.Ba. Scad " & rrcd1.Fields("DataScadenza").Value
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = Math.Round(rrcd1.Fields("ImportoPagamento").Value, 2)
        rrcd4.Fields("idContatto").Value = rrcd1.Fields("idFornitore").Value
        rrcd4.Fields("idconto").Value = idBanca

        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

        ' Unlike AggiornaTotale, the report date is the due date rather than today.
        rrcd4.Fields("DataReport").Value = rrcd1.Fields("DataScadenza").Value

        rrcd4.Fields("numerotransazione").Value = iii

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

        Cn_rcd1Update(rrcd4)
        rrcd4.Close()

    End Sub
	''' <summary>
	''' Fills the 14 record: progressive number, creation date from the header, due date, amount in
	''' cents, own and customer bank codes, SIA code and customer id.
	''' </summary>
	Private Sub CaricaRB14()
		Dim appoggio As String
        Dim numeroint As Decimal
		With TI14
			.Filler3 = " "
			.R14A = "14"
			.R14B = "000000"
			' Overwrites the six-zero default. Receipt 3 of this submission gives "0000003".
			.R14B = FormatIntZero(NumeroRibaDistinta, 7, "0")
			.R14C = TIRB.RRBD
			.R14D = Space(6)
			' Due date as ddmmyy. Day 5, month 3 gives "0503", followed by the last two digits of
			' the year.
			.R14E = FormatIntZero(Day(rrcd1.Fields("DataScadenza").Value), 2, "0") & FormatIntZero(Month(rrcd1.Fields("DataScadenza").Value), 2, "0") & _
			(Strings.Right(FormatIntZero(Year(rrcd1.Fields("DataScadenza").Value), 4, "0"), 2))
			.R14F = "30000"
            On Error Resume Next
            ' Amount in cents: 1234.5 becomes 123450 and is then padded to 13 digits as
            ' "0000000123450".
            numeroint = Int(Math.Round(rrcd1.Fields("ImportoPagamento").Value, 2) * 100)

            appoggio = numeroint
            .R14G = FormatIntZero(appoggio, 13, "0")
			.R14H = "-"
			.R14I = FormatIntZero(CodAbi, 5, "0")
			.R14L = FormatIntZero(CodCab, 5, "0")
			.R14M = FormatIntZero(ccorrente, 12, "0")
			' Customer bank codes come from the contact row in rrcd0.
			.R14N = FormatIntZero(rrcd0.Fields("Abi").Value, 5, "0")
			.R14O = FormatIntZero(rrcd0.Fields("Cab").Value, 5, "0")
			.R14P = Space(12)
			.R14T = CodiceSia
			.R14U = "0"
			' The flag is "4" when a SIA code is present and "0" otherwise.
			If Not IsNothing.IsNt(CodiceSia) Then .R14U = "4"
			.R14Q = FormatIntZero(idCliente, 16, "0")
			.R14S = Space(6)
			.R14R = "E"
		End With
		Aggiungi("TI14R")
	End Sub
	''' <summary>
	''' Fills the 20 record with the company name and address, reading datiazienda again and
	''' refreshing CodiceSia.
	''' </summary>
	Private Sub CaricaRB20()
		On Error Resume Next
		
		With TI20
			.filler4 = ""
			.R20A = "20"
			' RSet right-aligns the 14-record progressive number to this field's length.
			.R20B = RSet(TI14.R14B, Len(.R20B))
			.R20C1 = Space(24)
			.R20C2 = Space(24)
			.R20C3 = Space(24)
			.R20C4 = Space(24)
		End With
		sql = "select * from datiazienda"
		rrcd20.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
		CodiceSia = rrcd20.Fields("CodiceSia").Value
		With TI20
			' The name is split into two 24-character pieces, characters 1–24 and 25–48. Anything
			' beyond that is dropped here but kept in Firma.
			.R20C1 = Mid(rrcd20.Fields("nome").Value, 1, 24)
			.R20C2 = Mid(rrcd20.Fields("nome").Value, 25, 24)
			Firma = rrcd20.Fields("nome").Value
			
			.R20C3 = Mid(rrcd20.Fields("Via").Value, 1, 24)
			.R20C4 = Mid(rrcd20.Fields("città").Value, 1, 24)
		End With
		rrcd20.Close()
		With TI20
			.filler5 = Space(14)
		End With
		Aggiungi("TI20R")
	End Sub
	''' <summary>
	''' Fills the 30 record with the customer's name and tax identifier from rrcd0.
	''' </summary>
	Private Sub CaricaRB30()
		With TI30
			.filler6 = " "
			.R30A = "30"
			.R30B = RSet(TI14.R14B, Len(.R30B))
			.R30C1 = Space(30)
			.R30C2 = Space(30)
			
			' Name split into 30-character halves, characters 1–30 and 31–60.
			.R30C1 = Mid(rrcd0.Fields("nomesocietà").Value, 1, 30)
			.R30C2 = Mid(rrcd0.Fields("nomesocietà").Value, 31, 30)
			
			.R30C3 = Space(16)
			' The VAT number is preferred. The tax code is used only when the VAT number is empty.
			If Not IsNothing.IsNt(rrcd0.Fields("PartitaIva").Value) Then
				.R30C3 = rrcd0.Fields("PartitaIva").Value
			Else 
				.R30C3 = rrcd0.Fields("Codicefiscale").Value
			End If
			.filler7 = Space(50)
		End With
		Aggiungi("TI30R")
	End Sub
	''' <summary>
	''' Fills the 40 record with the customer's address, postcode and city from rrcd0, truncated to
	''' 30 and 25 characters.
	''' </summary>
	Private Sub CaricaRB40()
		On Error Resume Next
		
		With TI40
			.Filler8 = " "
			.R40A = "40"
			.R40B = RSet(TI14.R14B, Len(.R40B))
			.R40C = Space(30)
			.R40D = Space(5)
			.R40E = Space(25)
			.R40F = Space(30)
			.R40C = Strings.Left(rrcd0.Fields("indirizzo").Value, 30)
			.R40D = rrcd0.Fields("cap").Value
			.R40E = Strings.Left(rrcd0.Fields("città").Value, 25)
			.filler9 = Space(20)
		End With
		Aggiungi("TI40R")
	End Sub
	''' <summary>
	''' Fills the 50 record with the invoice description and the company's tax code.
	''' </summary>
	Private Sub CaricaRB50()
		On Error Resume Next
		
		With TI50
			.filler10 = " "
			.R50A = "50"
			.R50B = RSet(TI14.R14B, Len(.R50B))
			' Drops the trailing separator. "12 del X - " trims to "12 del X -", and taking the
			' untrimmed length minus two leaves "12 del X".
			Stringa = Strings.Left(Trim(NumeroFattura), Len(NumeroFattura) - 2)
			.R50C1 = Space(40)
			.R50C2 = Space(40)
			' Up to 39 characters go in the first line. Longer text is split into two 40-character
			' lines, and anything past 80 is dropped.
			If Len(Stringa) < 40 Then
				.R50C1 = Stringa
				.R50C2 = Space(40)
			Else 
				On Error Resume Next
				.R50C1 = Mid(Stringa, 1, 40)
				.R50C2 = Mid(Stringa, 41, 40)
			End If
			
			sql = "select * from datiazienda"
			rrcd20.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
			
			.Filler52 = rrcd20.Fields("Codicefiscale").Value
			rrcd20.Close()
			
			.Filler51 = Space(10)
			.Filler11 = Space(4)
		End With
		Aggiungi("TI50R")
	End Sub
	''' <summary>
	''' Fills the 51 record with the progressive, the first 20 characters of the company name, and
	''' the group's invoice number and date.
	''' </summary>
	Private Sub CaricaRB51()
		With TI51
			.Filler12 = " "
			.R51A = "51"
			.R51B = RSet(TI14.R14B, Len(.R51B))
			.R51C = FormatIntZero(NumeroRibaDistinta, 10, "0")
			
			.R51D = Mid(Firma, 1, 20)
			.R51E = Space(15)
			.R51F = Space(10)
			.R51G = Space(6)
			
			' Invoice number zero-padded to nine digits and invoice date as ddmmyy.
			.R51H = FormatIntZero(rrcd1.Fields("NumeroFattura").Value, 9, "0")
			.R51I = FormatIntZero(Day(rrcd1.Fields("DataFattura").Value), 2, "0") & FormatIntZero(Month(rrcd1.Fields("DataFattura").Value), 2, "0") & _
			(Strings.Right(FormatIntZero(Year(rrcd1.Fields("DataFattura").Value), 4, "0"), 2))
			.filler13 = Space(34)
		End With
		Aggiungi("TI51R")
	End Sub
	''' <summary>
	''' Closing 70 record for each receipt: only the type and progressive, the rest blank.
	''' </summary>
	Private Sub CaricaRB70()
		With TI70
			.filler14 = " "
			.R70A = "70"
			.R70B = RSet(TI14.R14B, Len(.R70B))
			.filler15 = Space(110)
		End With
		Aggiungi("TI70R")
		
	End Sub
	''' <summary>
	''' Finds the bank row matching the chosen account under any of its four account ids. It sets
	''' CodAbi, CodCab, ccorrente and CodiceSia for the whole run and writes the RB header.
	''' </summary>
	Private Sub CaricaRBRB()
		sql = "select * from banca where "
		sql = sql & vbCrLf & " idContoBanca = " & Id_ContoBanca
		sql = sql & vbCrLf & " or idContoBancaSbf = " & Id_ContoBanca
		sql = sql & vbCrLf & " or idContoBancaAf = " & Id_ContoBanca
		sql = sql & vbCrLf & " or idContoBancaAc = " & Id_ContoBanca
		
		rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
		On Error Resume Next
		CodAbi = FormatIntZero(rrcd0.Fields("Abi").Value, 5, "0")
		CodCab = FormatIntZero(rrcd0.Fields("Cab").Value, 5, "0")
		'conti correnti
		CodAbi = Replace(CodAbi, ".", "0")
		CodCab = Replace(CodCab, ".", "0")
		CodAbi = Replace(CodAbi, " ", "0")
		CodCab = Replace(CodCab, " ", "0")
		ccorrente = FormatIntZero(rrcd0.Fields("ccorrente").Value, 12, "0")
		ccorrente = Replace(ccorrente, ".", "")
		ccorrente = Replace(ccorrente, " ", "0")
		
		sql = "select * from datiazienda"
		rrcd20.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
		CodiceSia = rrcd20.Fields("CodiceSia").Value
		rrcd20.Close()
		
		
		Dim rd0 As ADODB.Recordset
		
		rd0 = New ADODB.Recordset
		sql = "select * from datiazienda"
		rd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
		
		CodiceSia = rd0.Fields("CodiceSia").Value
		rd0.Close()
		
		With TIRB
			.filler1 = " "
			.RRBA = "RB"
			.RRBB = CodiceSia
			' The header takes the bank's Abi as stored, not the normalised CodAbi.
			.RRBC = rrcd0.Fields("Abi").Value
			' The creation date is today as ddmmyy. Every 14 record and the trailer copy it.
			.RRBD = FormatIntZero(Day(Today), 2, "0") & FormatIntZero(Month(Today), 2, "0") & (Strings.Right(FormatIntZero(Year(Today), 4, "0"), 2))
			.RRBE = Space(20)
			.RRBE = Mid(StringaDistinta, 1, 20)
			.RRBF = Space(6)
			.Filler2 = Space(68)
			.RRBG = "E"
			.Fil3 = Space(6)
		End With
		Aggiungi("TIRBR")
		' Closing rrcd0 here frees it for the per-customer lookups in Emissione.
		rrcd0.Close()
	End Sub
	Private Sub AggiornaTIRB()
		With TIRB
		End With
	End Sub
	''' <summary>
	''' Fills the EF trailer from the header fields, the receipt count and the accumulated total.
	''' </summary>
	Private Sub CaricaRBEF()
		Dim variabile As Double
		Dim varT As String

        With TIEF
            .filler16 = " "
            .REFA = "EF"
            .REFB = TIRB.RRBB
            ' Takes the own ABI from the last 14 record written.
            .REFC = TI14.R14I
            .REFD = TIRB.RRBD
            .REFE = Space(20)
            .REFE = Mid(StringaDistinta, 1, 20)
            .filler17 = Space(6)
            .REFF = FormatIntZero(QuanteRiba, 7, "0")
            .REFG = CStr(0).ToCharArray
            ' Total in cents padded to 15 digits. 2500.75 becomes 250075.
            variabile = Math.Round(CDbl(TotaleDistinta.Text) * 100)
            varT = CStr(variabile)
            .REFG = FormatIntZero(varT, 15, "0")
            .REFH = "000000000000000"

            ' Record count is the header and trailer plus seven records per receipt. Three
            ' receipts give 2 + 21 = 23, written as "0000023".
            varT = CStr(2 + (QuanteRiba * 7))
            .REFI = FormatIntZero(varT, 7, "0")
            .filler18 = Space(14)

            .REFJ = "E"
            .filler19 = Space(16)
        End With
        Aggiungi("TIEFR")

        '/**************************************
        '/**************************************
        '/         FINE AGGIORNAMENTO
    End Sub
	
	
	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		Me.Close()
	End Sub
    ''' <summary>
    ''' Sums ImportoPagamento over flagged rows with no presentation date and shows it with two
    ''' decimals. Unlike Emissione, it does not group rows or drop non-positive groups.
    ''' </summary>
    Private Sub CalcolaTotale()
        Dim mydec As Decimal

        sql = "SELECT     "
        sql = sql & vbCrLf & " Sum(ClientiRiba.ImportoPagamento) as ImportoDistinta"
        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " contatti "
        sql = sql & vbCrLf & " INNER JOIN"
        sql = sql & vbCrLf & " ClientiRiba ON contatti.IdContatto = ClientiRiba.IdFornitore"
        sql = sql & vbCrLf & " Where ClientiRiba.DataPresentazione Is Null and ClientiRiba.Emetti = 1"
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
        mydec = 0
        ' The aggregate returns one row. When nothing qualifies, the NULL sum makes the addition
        ' fail, the error is skipped, and the total stays 0.00.
        Do While Not rrcd0.EOF
            With rrcd0
                On Error Resume Next
                mydec = mydec + .Fields("ImportoDistinta").Value
            End With
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()

        TotaleDistinta.Text = FormatNumber(mydec, 2)
    End Sub
    ''' <summary>
    ''' Only records scroll and row positions. Nothing else happens on double-click.
    ''' </summary>
    Private Sub DataGrid1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick

        If IsNothing.IsNt(DataGrid1.Rows.Count) Then Exit Sub
        On Error Resume Next

        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index

        If IsNothing.IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value) Then Exit Sub

    End Sub
    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next

        If DataGrid1 Is Nothing Then
            Return
        Else
            PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
            PosDgv1 = DataGrid1.CurrentRow.Index

            ' F12 clears the column filters and resets every row height to 19.
            If (eventArgs.KeyCode = Keys.F12) Then

                DataGridViewAutoFilterColumnHeaderCell.RemoveFilter(DataGrid1)
                DataGrid1.RowTemplate.Height = 19
                For Each r As DataGridViewRow In DataGrid1.Rows
                    r.Height = 19
                Next
            Else
                If IsNothing.IsNt(DataGrid1.Rows.Count) Then Exit Sub
                On Error Resume Next
                PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
                PosDgv1 = DataGrid1.CurrentRow.Index

                ' S and N both toggle the flag rather than setting a fixed value. The grid is then
                ' reloaded and the total recomputed.
                If eventArgs.KeyCode = Keys.S Or eventArgs.KeyCode = Keys.N Then
                    On Error Resume Next
                    If DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("emetti").Value = 0 Then
                        sql = "update clientiriba set emetti = 1 where id = " & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("id").Value
                    Else
                        sql = "update clientiriba set emetti = 0 where id = " & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("id").Value
                    End If
                    EseguiSqlComm((sql))
                    On Error Resume Next
                    Ridimensiona()
                    CalcolaTotale()
                End If
            End If
        End If


    End Sub
    ''' <summary>
    ''' Recreates the Estrazioneribadistinta view for the given number and date, refreshes the
    ''' linked tables, then opens the report. The drop is allowed to fail when the view does not
    ''' exist yet.
    ''' </summary>
    Private Sub StampaDistintaRiba(ByRef numero As Integer, ByRef dataDistinta As Date)
        sql = " SELECT "
        sql = sql & vbCrLf & " *"
        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " ribadistinte "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " NumeroDistinta = " & numero
        sql = sql & vbCrLf & " and"
        sql = sql & vbCrLf & " dataDistinta = " & StringaData(dataDistinta)

        On Error Resume Next
        EseguiSqlComm("drop view Estrazioneribadistinta ")

        On Error Resume Next
        EseguiSqlComm("create view [Estrazioneribadistinta] as (" & sql & ")")

        ' aggiorno collegamento tabelle
        RefreshLinks()

        Me.Cursor = Cursors.AppStarting  ' imposta il puntatore sull'icona attesa di windows.
        AccessReport(Percorso_db, "DistintaStampa", 2)
        Me.Cursor = Cursors.Default      ' riporta il puntatore alla normalita.

    End Sub
    Private Sub RibaEmissione1_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormRibaEmissione1()
        Ridimensiona()
        DataGrid1.Focus()
    End Sub
    Private Sub RibaEmissione1_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        Close_rrcd()
        Back_Form()
    End Sub

    ''' <summary>
    ''' Reloads the grid from rows not yet presented, sets up the filter headers and column layout,
    ''' recomputes the total and restores the previous position.
    ''' </summary>
    Private Sub Ridimensiona()
        On Error Resume Next

        sql = "SELECT     "
        sql = sql & vbCrLf & " TOP 100 PERCENT "
        sql = sql & vbCrLf & " contatti.NomeSocietà, "
        sql = sql & vbCrLf & " ClientiRiba.NumeroFattura, "
        sql = sql & vbCrLf & " ClientiRiba.DataFattura, "
        sql = sql & vbCrLf & " ClientiRiba.DataScadenza, "
        sql = sql & vbCrLf & " ClientiRiba.ImportoPagamento , "
        sql = sql & vbCrLf & " ClientiRiba.Emetti,"
        sql = sql & vbCrLf & " ClientiRiba.id"
        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " contatti "
        sql = sql & vbCrLf & " INNER JOIN"
        sql = sql & vbCrLf & " ClientiRiba ON contatti.IdContatto = ClientiRiba.IdFornitore"
        ' A row is listed when either its presentation date is null or its presented flag is zero.
        sql = sql & vbCrLf & " Where (ClientiRiba.DataPresentazione Is Null) or Clientiriba.presentata =0 "
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " ClientiRiba.NumeroFattura, "
        sql = sql & vbCrLf & " ClientiRiba.DataFattura, "
        sql = sql & vbCrLf & " ClientiRiba.DataScadenza"

        Apri_Cs()
        Elenco = New System.Data.DataTable
        Command = cs.CreateCommand
        Command.CommandText = sql
        StringaExportDataGrid1 = Command.CommandText
        Elenco.Clear()
        Elenco.Load(Command.ExecuteReader)
        Command.Dispose()
        DataGrid1.InitializeLifetimeService()

        Dim bs As New BindingSource(Elenco, Nothing)

        ' concede la modifica  (x comando delete)
        DataGrid1.ReadOnly = False

        DataGrid1.DataSource = bs

        Dim column As DataGridViewColumn
        If Not DataGrid1.DataSource Is Nothing Then

            For Each column In DataGrid1.Columns
                ' Each header cell is wrapped in an auto-filter cell, which the F12 handler later
                ' clears.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
            Next
        End If

        DataGrid1.RowTemplate.Height = 19


        Cs_close(cs, Command)

        'finita la modifica (delete)
        DataGrid1.ReadOnly = True


        On Error Resume Next

        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next i

        ' Column indexes follow the SELECT order: name, invoice, invoice date, due date, amount,
        ' emetti, and id, which is hidden.
        DataGrid1.Columns(0).Visible = True

        DataGrid1.Columns(0).HeaderText = "Nome "
        DataGrid1.Columns(0).Width = 480
        For i = 4 To 4
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid1.Columns(i).Width = 110
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next i

        ' Overrides the width of 110 just set for the amount column, so columns 1 to 4 all end at
        ' 120.
        For i = 1 To 4
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid1.Columns(i).Width = 120
            DataGrid1.Columns(i).Visible = True
        Next i
        DataGrid1.Columns(1).HeaderText = "N.Fatt."
        DataGrid1.Columns(2).HeaderText = "Data F."
        DataGrid1.Columns(3).HeaderText = "Scadenza"
        DataGrid1.Columns(4).HeaderText = "Importo"
        DataGrid1.Columns(5).HeaderText = "Emetti"
        DataGrid1.Columns(5).Width = 70

        DataGrid1.Columns(6).Visible = False

        TraduciFormDataGrid_RibaEmissione1()
        CalcolaTotale()

        On Error Resume Next
        DataGrid1.Rows(0).Selected = False
        ' PosDgv1 and PosStart1 come from the last key or double-click, so the same row is
        ' selected again after the reload.
        If Not IsNothing.IsNt(PosDgv1) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False

            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True

        End If


    End Sub
    ''' <summary>
    ''' Chooses label texts by Id_LinguaClient: EN, ES, PO or FR, with Italian for any other value.
    ''' </summary>
    Private Sub TraduciFormRibaEmissione1()
        On Error Resume Next

        Select Case Id_LinguaClient

            Case "EN"

                Label21.Text = "Submit Ri.Ba."

                lblLabels0.Text = "Due Date"

                lblLabels1.Text = "Account"

                lblLabels2.Text = "Disposal amount"

                lblLabels3.Text = "Total List"

            Case "ES"

                Label21.Text = "Emisión Ri.Ba."

                lblLabels0.Text = "Fecha límite"

                lblLabels1.Text = "Cuenta"

                lblLabels2.Text = "Monto Presentación"

                lblLabels3.Text = "Total Factura"

            Case "PO"

                Label21.Text = "Emissão Ri.Ba."

                lblLabels0.Text = "Expiração"

                lblLabels1.Text = "Conta"

                lblLabels2.Text = "Montante Apresentação"

                lblLabels3.Text = "Bill total"


            Case "FR"

                Label21.Text = "Emission Ri.Ba."

                lblLabels0.Text = "Date Limite"

                lblLabels1.Text = "Compte"

                lblLabels2.Text = "Montant Présentation"

                lblLabels3.Text = "Bill total"


            Case Else

                Label21.Text = "Emissione Ri.Ba."

                lblLabels0.Text = "Scadenza"

                lblLabels1.Text = "Conto"

                lblLabels2.Text = "Importo Presentazione"

                lblLabels3.Text = "Totale Distinta"

        End Select


    End Sub

End Class
