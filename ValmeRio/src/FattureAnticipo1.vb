' Lists the invoices waiting to be advanced (ClientiAnticipoFatture rows with no
' DataPresentazione) and lets the user flag or unflag each one with S or N before issuing a list.
' On Command2 it reads the bank codes for Id_ContoBanca into form fields. Emissione then numbers
' each flagged invoice, marks it presented and copies it into ClientiFattureAnticipate under a new
' list number. Finally the EstrazioneAfDistinta view is rebuilt for that number and the Access
' report is printed. Ridimensiona reloads the grid and the total after every change, and
' PosStart1/PosDgv1 carry the scroll position across the reload.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ADODB
Friend Class FattureAnticipo1
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Replaced by a fresh command from cs on every Ridimensiona call, so the instance created here
	''' is only the starting value.
	''' </summary>
	Dim Command As SqlClient.SqlCommand = New SqlClient.SqlCommand
       ''' <summary>
       ''' PosStart1 and PosDgv1 are captured by DoubleClick and KeyUp and read at the end of
       ''' Ridimensiona to scroll back and reselect the same row after the grid is rebuilt.
       ''' </summary>
       Dim PosStart1 As Double                'x salvare la posizione dello scroller
       Dim PosDgv1 As Double
	''' <summary>
	''' Receives the SQL text that last filled DataGrid1.
	''' </summary>
	Dim StringaExportDataGrid1 As String
	
	Dim C_Stato As Double
	Dim valida As Boolean
	Dim dirSelected As String
	''' <summary>
	''' Running riba counter: loaded from tabellariba id 6, raised once per issued invoice and
	''' written back at the end of Emissione.
	''' </summary>
	Dim NumeroRiba As Integer
	''' <summary>
	''' First number of the current run, e.g. stored value 41 gives 42.
	''' </summary>
	Dim NumeroRibaInizio As Integer
	''' <summary>
	''' Set by F_NumeroDistAntF in Emissione, stamped on every ClientiFattureAnticipate row of the
	''' run and used by Command2 to filter the print view.
	''' </summary>
	Dim NumeroDistinta As Double
	Dim NumeroFattura As String
	''' <summary>
	''' Count of rows written by Emissione; Command2 stops before printing when it is zero.
	''' </summary>
	Dim QuanteRiba As Integer
	''' <summary>
	''' ccorrente, CodAbi, CodCab and CodiceSia are filled by Command2 before Emissione runs,
	''' because Emissione copies them into every new row.
	''' </summary>
	Dim ccorrente As String
	Dim CodAbi As String
	Dim CodCab As String
	Dim CodiceSia As String
	Dim idCliente As String
	Dim DataComodo As Date
	''' <summary>
	''' Written into numerotransazione by AggiornaTotale and Aggiorna.
	''' </summary>
	Dim iii As Double
	Dim StringaFattura As String
	Dim Firma As String
       Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")
       Private Sub Command1_Click()
		
		
	End Sub
	''' <summary>
	''' Needs a bank account, a valid date and a non-negative numeric amount; any failed check
	''' leaves without a message.
	''' </summary>
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		
		If IsNothing.IsNt(Id_ContoBanca) Then Exit Sub
           If IsNothing.IsNt(Data.Text) Then Exit Sub
           If IsNothing.IsNt(ImportoEmissione.Text) Then Exit Sub
           ' Zero passes this check; only non-numeric or negative amounts are rejected.
           If Not IsNumeric(ImportoEmissione.Text) OrElse CDbl(ImportoEmissione.Text) < 0 Then Exit Sub
           If Not (IsDate(Data.Text)) Then Exit Sub
		' The bank row is matched on any of its four account columns, so the selected account may
		' be the main, Sbf, Af or Ac account; the first matching row supplies the codes.
		sql = "select * from banca where "
		sql = sql & vbCrLf & " idContoBanca = " & Id_ContoBanca
		sql = sql & vbCrLf & " or idContoBancaSbf = " & Id_ContoBanca
		sql = sql & vbCrLf & " or idContoBancaAf = " & Id_ContoBanca
		sql = sql & vbCrLf & " or idContoBancaAc = " & Id_ContoBanca
		
		rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		
		If rrcd0.EOF Then
			rrcd0.Close()
			Exit Sub
		End If
		'Trovo i dati della banca
		On Error Resume Next 
           ' Widths 5, 5 and 12 with filler "0" are passed for ABI, CAB and account number.
           CodAbi = FormatIntZero(rrcd0("Abi").Value, 5, "0")
           CodCab = FormatIntZero(rrcd0("Cab").Value, 5, "0")
           ccorrente = FormatIntZero(rrcd0("ccorrente").Value, 12, "0")
		rrcd0.Close()
           CodiceSia = F_CodSia()

           ' The list number is taken in Emissione once there are invoices to issue, because every
           ' ClientiFattureAnticipate row written there carries it, and the view below selects by it.
		
		'OK EMESSO
           Call Emissione()
           ' QuanteRiba is zero when there were no flagged invoices or all of them had
           ' non-positive amounts, so nothing is printed and the form stays open.
           If QuanteRiba = 0 Then Exit Sub
		'il giro successivo si esegue quando è stampata la distinta

           sql = " SELECT "
           sql = sql & vbCrLf & " *"
           sql = sql & vbCrLf & " FROM         "
           sql = sql & vbCrLf & " ClientiFattureAnticipate "
           sql = sql & vbCrLf & " where "
           ' NumeroDistinta is the number just assigned by Emissione, so the view holds only this
           ' run's rows.
           sql = sql & vbCrLf & " NumeroDistinta = " & NumeroDistinta
           On Error Resume Next
           ' The old view is dropped first so the create does not collide with it; with errors
           ' ignored, a first run with no existing view still reaches the create.
           EseguiSqlComm("drop view EstrazioneAfDistinta ")
           On Error Resume Next
           EseguiSqlComm("create view [EstrazioneAfDistinta] as (" & sql & ")")

           RefreshLinks()
           Me.Cursor = Cursors.AppStarting
           ' The report reads EstrazioneAfDistinta, which is why the view must be recreated and
           ' links refreshed before it is opened.
           AccessReport(Percorso_db, "DistintaAfStampa", 2)
           Me.Cursor = Cursors.Default


           ' Closing raises FormClosed, which closes the record sets and calls Back_Form.
           Me.Close()
	End Sub
	''' <summary>
	''' Issues every flagged, unpresented invoice with a positive amount: assigns consecutive riba
	''' numbers, marks the source row presented and appends a matching ClientiFattureAnticipate row,
	''' then saves the last number back to tabellariba. Rebuilds TotaleDistinta from the issued
	''' amounts and leaves QuanteRiba and NumeroDistinta for Command2.
	''' </summary>
	Private Sub Emissione()
		
		If IsNothing.IsNt(ImportoEmissione.Text) Then Exit Sub
           If IsNothing.IsNt(Id_ContoBanca) Then Exit Sub
		
		' Counters are reset so an early exit leaves QuanteRiba at 0 for Command2.
		TotaleDistinta.Text = 0
		NumeroRiba = 0
		QuanteRiba = 0
		
		' DateSerial rolls the day over, e.g. 31/01 plus one day gives 01/02.
		DataComodo = DateSerial(Year(CDate(Data.Text)), Month(CDate(Data.Text)), Day(CDate(Data.Text)) + 1)
		
           sql = "SELECT   *  "
           sql = sql & vbCrLf & " From "
           sql = sql & vbCrLf & " ClientiAnticipoFatture"
           sql = sql & vbCrLf & " WHERE     "
           ' Same filter as CalcolaTotale; the order by invoice date then supplier decides which
           ' invoice gets which riba number.
           sql = sql & vbCrLf & " (emetti =1) and DataPresentazione Is Null "
           sql = sql & vbCrLf & " order by "
           sql = sql & vbCrLf & " DataFattura,  "
           sql = sql & vbCrLf & " idfornitore  "

           rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		' With nothing to issue the user is told and QuanteRiba stays 0.
		If rrcd1.EOF Then
               MsgBox(S_Info_NoInvoices, MsgBoxStyle.OkOnly)
               Call Close_rrcd()
               Exit Sub
           End If
		
		' Row id 6 of tabellariba holds the last riba number used; a missing row is created with
		' Valore 0.
		sql = "select * from tabellariba where  id = 6"
		
		rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		
		If rrcd0.EOF Then
			rrcd0.AddNew()
			rrcd0("Valore").Value = 0
			rrcd0.Update()
		End If
		
		NumeroRiba = rrcd0("Valore").Value
		NumeroRibaInizio = NumeroRiba + 1
           rrcd0.Close()
           NumeroDistinta = F_NumeroDistAntF()
		

		' Opened on the whole table only to append rows.
		rrcd2.Open("ClientiFattureAnticipate", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

           Do While Not rrcd1.EOF

               'se sono interessi non ho l'importo di pagamento
                   If rrcd1("ImportoPagamento").Value < 0 Or rrcd1("ImportoPagamento").Value = 0 Then

               Else

                   'aggiorno la tabella delle riba emesse
                   NumeroRiba = NumeroRiba + 1
                   idCliente = RSet(rrcd1("idFornitore").Value, 12)

                   With rrcd1
                       'clienti incassi
                       'visualizzo la presentazione e la data
                       On Error Resume Next
                       ' Setting Datapresentazione removes the row from the grid, CalcolaTotale
                       ' and later runs, which all filter on DataPresentazione Is Null.
                       .Fields("presentata").Value = True
                       .Fields("Datapresentazione").Value = Today
                       .Fields("IdBanca").Value = Id_ContoBanca
                       .Fields("NumeroRiba").Value = NumeroRiba
                       .Fields("idtransazione").Value = 0
                       .Update()
                   End With
                   ' Each issued invoice gets one row carrying the bank codes read by Command2 and
                   ' the list number of this run.
                   With rrcd2
                       .AddNew()
                       .Fields("NumeroDistinta").Value = NumeroDistinta
                       .Fields("DataDistinta").Value = Today
                       .Fields("MioABI").Value = CodAbi
                       .Fields("MioCAB").Value = CodCab
                       .Fields("MioCCorrente").Value = ccorrente
                       .Fields("CodiceSia").Value = CodiceSia
                       .Fields("NumeroRiba").Value = NumeroRiba
                       .Fields("idFornitore").Value = rrcd1("idFornitore").Value
                       .Fields("NumeroFattura").Value = rrcd1("NumeroFattura").Value
                       .Fields("DataFattura").Value = rrcd1("DataFattura").Value
                       .Fields("DataScadenza").Value = rrcd1("DataScadenza").Value
                       .Fields("ImportoRiba").Value = rrcd1("ImportoPagamento").Value
                       .Fields("idBancaSbf").Value = Id_ContoBanca
                       .Update()
                       QuanteRiba += 1
                   End With

                   ' With Option Strict Off the text is converted and added as a number, e.g. "0"
                   ' + 120.5 gives 120.5, then + 80 gives 200.5.
                   TotaleDistinta.Text = TotaleDistinta.Text + rrcd1("ImportoPagamento").Value

               End If
			rrcd1.MoveNext()
		Loop 
		Call Close_rrcd()
		sql = "select * from tabellariba where  id = 6"
		
		rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		
		' Saves the last number used so the next run continues after it; if nothing was issued the
		' starting value is written back unchanged.
		rrcd0("Valore").Value = NumeroRiba
           rrcd0.Update()
           rrcd0.Close()

       End Sub
	''' <summary>
	''' Adds a PartitaDoppia row crediting TotaleDistinta to the selected bank account, dated today.
	''' </summary>
	Private Sub AggiornaTotale()
		'aggiorno la partita doppia
           On Error Resume Next
           Dim sql2 As String
           sql2 = "Select * from PartitaDoppia"

           rrcd4.Open(sql2, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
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
		
		' IdValuta is read from the newly added record; only for 1001 are the euro amounts copied
		' into the currency amount fields.
		If rrcd4.Fields("IdValuta").Value = 1001 Then
			rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
			rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
		End If
		rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
		
		rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
		
		Call Cn_rcd1Update(rrcd4)
           rrcd4.Close()
       End Sub
	
	''' <summary>
	''' Adds a PartitaDoppia withdrawal for the invoice rrcd1 is positioned on, so rrcd1 must be
	''' open on a ClientiAnticipoFatture row. The account comes from the supplier's tipoanagrafica.
	''' </summary>
	Private Sub Aggiorna()

		'aggiorno la partita doppia
           Dim Verifica As Integer
           On Error Resume Next
           ' When ControllaDate rejects today the user sees S_WrongDate and no entry is posted.
           If ControllaDate(Today, Today, 10000001, Id_SedeGlobale) = False Then
               MsgBox(S_WrongDate, MsgBoxStyle.Critical)
               Exit Sub
           End If
           Dim sql2 As String
           sql2 = "Select * from PartitaDoppia"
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
           ' The contatti/tipoanagrafica join yields the IDConto of the supplier's registry type;
           ' the first row gives Verifica.
           sql = sql & vbCrLf & " where idcontatto = " & rrcd1("idFornitore").Value
           rrcd21.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
           Verifica = CInt(rrcd21("idconto").Value)
           rrcd21.Close()

           rrcd4.Open(sql2, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		rrcd4.AddNew()
		rrcd4.Fields("dataTransazione").Value = Today
           rrcd4.Fields("Description").Value = "Emessa Ri.Ba. Scad " & rrcd1.Fields("DataScadenza").Value
           rrcd4.Fields("eurodepositi").Value = 0
		rrcd4.Fields("europrelievi").Value = rrcd1.Fields("ImportoPagamento").Value
		rrcd4.Fields("idContatto").Value = rrcd1.Fields("idFornitore").Value
		rrcd4.Fields("idconto").Value = Verifica
           rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
           ' DataReport takes the due date, while dataTransazione is today.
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
		
		Call Cn_rcd1Update(rrcd4)
           rrcd4.Close()
       End Sub
	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		
		Me.Close()
		
	End Sub
	''' <summary>
	''' Shows the sum of flagged, unpresented invoices, the same rows Emissione would issue, joined
	''' to contatti like the grid. The query returns one aggregate row, which the loop adds into
	''' totale before showing it with two decimals.
	''' </summary>
	Private Sub CalcolaTotale()
		
           sql = "SELECT     "
           sql = sql & vbCrLf & " Sum(ClientiAnticipoFatture.ImportoPagamento) as ImportoDistinta"
           sql = sql & vbCrLf & " FROM         "
           sql = sql & vbCrLf & " contatti "
           sql = sql & vbCrLf & " INNER JOIN"
           sql = sql & vbCrLf & " ClientiAnticipoFatture ON contatti.IdContatto = ClientiAnticipoFatture.IdFornitore"
           sql = sql & vbCrLf & " Where ClientiAnticipoFatture.DataPresentazione Is Null and ClientiAnticipoFatture.Emetti = 1"

           rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		
		Dim totale As Decimal
           totale = 0

           Do While Not rrcd0.EOF
               On Error Resume Next
               With rrcd0
                   totale = totale + .Fields("ImportoDistinta").Value
               End With
               rrcd0.MoveNext()
           Loop 
		
		rrcd0.Close()
		TotaleDistinta.Text = FormatNumber(totale, 2)
	End Sub
	
       ''' <summary>
       ''' Records scroll and row position for the next reload; the cursor is set and reset at once.
       ''' </summary>
       Private Sub DataGrid1_DoubleClick(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick

           If IsNothing.IsNt((DataGrid1.Rows.Count)) Then Exit Sub
		
		On Error Resume Next

           PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
           PosDgv1 = DataGrid1.CurrentRow.Index

           If Not IsNothing.IsNt((DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value)) Then
               Me.Cursor = Cursors.AppStarting
               Me.Cursor = Cursors.Default
           End If
		
	End Sub
       ''' <summary>
       ''' F12 clears the auto-filters and resets row heights. S or N toggles emetti on the current
       ''' row in the database and reloads the grid and total.
       ''' </summary>
       Private Sub DataGrid1_KeyUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp

           On Error Resume Next
           If DataGrid1 Is Nothing Then Exit Sub

           ' Captured before any reload so Ridimensiona can return to this row.
           PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
           PosDgv1 = DataGrid1.CurrentRow.Index


           'HO SBIANCATO
           If eventArgs.KeyCode = Keys.F12 Then
               DataGridViewAutoFilterColumnHeaderCell.RemoveFilter(DataGrid1)
               DataGrid1.RowTemplate.Height = 19
               For Each r As DataGridViewRow In DataGrid1.Rows
                   r.Height = 19
               Next

           Else
               If IsNothing.IsNt((DataGrid1.Rows.Count)) Then Exit Sub

               On Error Resume Next

               PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
               PosDgv1 = DataGrid1.CurrentRow.Index

               If eventArgs.KeyCode = Keys.S Or eventArgs.KeyCode = Keys.N Then
                   On Error Resume Next
                   ' Both keys flip the flag: 0 becomes 1 and any other value becomes 0, so S on a
                   ' flagged row unflags it.
                   If DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("emetti").Value = 0 Then
                       sql = "update ClientiAnticipoFatture set emetti = 1 where id = " & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("id").Value
                   Else
                       sql = "update ClientiAnticipoFatture set emetti = 0 where id = " & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("id").Value
                   End If

                   EseguiSqlComm(sql)
                   On Error Resume Next
                   ' The reload shows the new flag and recalculates TotaleDistinta.
                   Call Ridimensiona()
               End If
           End If


       End Sub
	''' <summary>
	''' Reprints a past list: same view and report as Command2, but filtered on both list number and
	''' list date.
	''' </summary>
	Private Sub StampaDistintaAnt(ByRef numero As Integer, ByRef dataStampa As Date)
           sql = " SELECT "
           sql = sql & vbCrLf & " *"
           sql = sql & vbCrLf & " FROM         "
           sql = sql & vbCrLf & " ClientiFattureAnticipate "
           sql = sql & vbCrLf & " where "
           sql = sql & vbCrLf & " NumeroDistinta = " & numero
           sql = sql & vbCrLf & " and"
           sql = sql & vbCrLf & " dataDistinta = " & StringaData(dataStampa)
           On Error Resume Next
           EseguiSqlComm("drop view EstrazioneAfDistinta ")
           On Error Resume Next
           EseguiSqlComm("create view [EstrazioneAfDistinta] as (" & sql & ")")

           RefreshLinks()
           Me.Cursor = Cursors.AppStarting
           AccessReport(Percorso_db, "DistintaAfStampa", 2)
           Me.Cursor = Cursors.Default

       End Sub
       ''' <summary>
       ''' Labels are translated before the grid loads, and focus goes to the grid so S, N and F12
       ''' work at once.
       ''' </summary>
       Private Sub FattureAnticipo1_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
           Call TraduciFormFattureAnticipo1()
           On Error Resume Next
           Call Ridimensiona()
           DataGrid1.Focus()
       End Sub
	Private Sub FattureAnticipo1_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		Close_rrcd()
           Call Back_Form()
       End Sub
	''' <summary>
	''' Reloads all unpresented invoices, flagged or not, into Elenco and binds them through a
	''' BindingSource with auto-filter headers. Columns are styled by position, so the SELECT order
	''' fixes them: 0 name, 1 number, 2 date, 3 due date, 4 amount, 5 Emetti, 6 id. KeyUp reads
	''' "emetti" and "id" by name, so both must stay selected. It then recalculates the total and
	''' restores the saved row.
	''' </summary>
	Private Sub Ridimensiona()
		
		On Error Resume Next
		
           sql = "SELECT     "
           sql = sql & vbCrLf & " TOP 100 PERCENT "
           sql = sql & vbCrLf & " contatti.NomeSocietà, "
           sql = sql & vbCrLf & " ClientiAnticipoFatture.NumeroFattura, "
           sql = sql & vbCrLf & " ClientiAnticipoFatture.DataFattura, "
           sql = sql & vbCrLf & " ClientiAnticipoFatture.DataScadenza, "
           sql = sql & vbCrLf & " ClientiAnticipoFatture.ImportoPagamento , "
           sql = sql & vbCrLf & " ClientiAnticipoFatture.Emetti,"
           sql = sql & vbCrLf & " ClientiAnticipoFatture.id"
           sql = sql & vbCrLf & " FROM         "
           sql = sql & vbCrLf & " contatti "
           sql = sql & vbCrLf & " INNER JOIN"
           sql = sql & vbCrLf & " ClientiAnticipoFatture ON contatti.IdContatto = ClientiAnticipoFatture.IdFornitore"
           sql = sql & vbCrLf & " Where (ClientiAnticipoFatture.DataPresentazione Is Null)"
           sql = sql & vbCrLf & " ORDER BY "
           sql = sql & vbCrLf & " ClientiAnticipoFatture.NumeroFattura, "
           sql = sql & vbCrLf & " ClientiAnticipoFatture.DataFattura, "
           sql = sql & vbCrLf & " ClientiAnticipoFatture.DataScadenza"
		
           Call Apri_Cs()
           Elenco = New DataTable()
           Command = cs.CreateCommand()
           Command.CommandText = sql

           StringaExportDataGrid1 = Command.CommandText
		
		Elenco.Clear()
		Elenco.Load(Command.ExecuteReader)
           Command.Dispose()
           DataGrid1.InitializeLifetimeService()

           Dim bs As New BindingSource(Elenco, Nothing)

           DataGrid1.ReadOnly = False

           DataGrid1.DataSource = bs

           If Not (DataGrid1.DataSource Is Nothing) Then
               For Each column As DataGridViewColumn In DataGrid1.Columns
                   ' Wrapping each header enables the per-column filters that F12 in KeyUp
                   ' removes.
                   column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                   column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
               Next column
           End If
           DataGrid1.RowTemplate.Height = 19

           Call Cs_close(cs, Command)
           DataGrid1.ReadOnly = True

           On Error Resume Next
           For i = 0 To DataGrid1.Columns.Count - 1
               DataGrid1.Columns(i).ReadOnly = True
           Next

           DataGrid1.Columns(0).Visible = True
           DataGrid1.Columns(0).HeaderText = "Nome "
           DataGrid1.Columns(0).Width = 480
           ' Column 4 gets its number format and width 110 here, but the next loop sets width 120
           ' on columns 1 to 4, so it ends at 120.
           For i = 4 To 4
               DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
               DataGrid1.Columns(i).Width = 110
               DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"

           Next


           For i = 1 To 4
               DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
               DataGrid1.Columns(i).Width = 120
               DataGrid1.Columns(i).Visible = True


           Next

           DataGrid1.Columns(1).HeaderText = "N.Fatt."
           DataGrid1.Columns(2).HeaderText = "Data F."
           DataGrid1.Columns(3).HeaderText = "Scadenza"
           DataGrid1.Columns(4).HeaderText = "Importo"
           DataGrid1.Columns(5).HeaderText = "Emetti"
           DataGrid1.Columns(5).Width = 70
           ' id stays hidden but is still read by KeyUp for the update.
           DataGrid1.Columns(6).Visible = False
		
		Call TraduciFormDataGrid_FattureAnticipo1()
		Call CalcolaTotale()
		
		'vado alla riga corrispondente
		
		On Error Resume Next
		DataGrid1.Rows(0).Selected = False
		
		' With no saved position the grid is left with no row selected.
		If IsNothing.IsNt((PosDgv1)) Then
			Exit Sub
		Else
               ' If the saved index is past the reloaded rows, for example after the last row was
               ' issued, these statements fail and are skipped.
               DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
               DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
               DataGrid1.Rows(0).Selected = False
               DataGrid1.Rows(PosDgv1).Selected = True
           End If
		
	End Sub
	
	''' <summary>
	''' Picks label texts by Id_LinguaClient; any code other than EN, ES, PO or FR gets the Case
	''' Else texts.
	''' </summary>
	Private Sub TraduciFormFattureAnticipo1()
		
		On Error Resume Next
		Select Case Id_LinguaClient
			Case "EN"
				Me.Label21.Text = "Installment"
				Me.lblLabels0.Text = "Due Date"
				Me.lblLabels1.Text = "Account"
                   Me.lblLabels2.Text = "Disposal amount"
                   Me.lblLabels3.Text = "Total List"
			Case "ES"
				Me.Label21.Text = "Adelantos facturas"
				Me.lblLabels0.Text = "Fecha límite"
				Me.lblLabels1.Text = "Cuenta"
                   Me.lblLabels2.Text = "Monto Presentación"
                   Me.lblLabels3.Text = "Total Factura"
			Case "PO"
				Me.Label21.Text = "Faturas avançar"
                   Me.lblLabels0.Text = "Expiração"
                   Me.lblLabels1.Text = "Conta"
                   Me.lblLabels2.Text = "Montante Apresentação"
                   Me.lblLabels3.Text = "Bill total"
			Case "FR"
				Me.Label21.Text = "Factures avancent"
				Me.lblLabels0.Text = "Date Limite"
				Me.lblLabels1.Text = "Compte"
                   Me.lblLabels2.Text = "Montant Présentation"
                   Me.lblLabels3.Text = "Bill total"
               Case Else
                   Me.Label21.Text = "Anticipo Fatture"
                   Me.lblLabels0.Text = "Scadenza"
                   Me.lblLabels1.Text = "Conto"
                   Me.lblLabels2.Text = "Importo Presentazione"
                   Me.lblLabels3.Text = "Totale Distinta"
           End Select
	End Sub

   End Class
