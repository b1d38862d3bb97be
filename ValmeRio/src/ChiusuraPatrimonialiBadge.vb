' Builds closing entries for account balances broken down by badge. When the user picks an account
' and a date, CaricaChiusure sums the account's partitadoppia movements into a work table named
' after this PC, one row per group, account, contact, badge, currency, site pair and project.
' Ridimensiona then shows that table in DataGrid1. The user ticks rows (Spunta) and may edit
' amounts; each edit is written straight back to the work table. Command7_Click or Command10_Click
' then calls ChiudiAEuroBadge for every ticked row with a non-zero euro balance, renumbers the
' produced range Inizio..Fine, and reloads the balances. Load must run first, because it creates
' the work table that every other method reads or writes through NomeTabella.
Option Strict Off
Option Explicit On
Imports ADODB
Imports Microsoft.Office.Interop
''' <summary>
''' Every query here uses the per-PC table in NomeTabella. Load drops and recreates it,
''' CaricaChiusure refills it, and the grid handlers update its Spunta and amount columns in place.
''' </summary>
Friend Class ChiusuraPatrimonialiBadge
    Inherits System.Windows.Forms.Form
	''' <summary>
	''' Read right after Formatta_data to decide whether a typed date was accepted.
	''' </summary>
	Dim valida As Boolean
    ''' <summary>
    ''' Recreated from cs in Ridimensiona for each grid reload and disposed there.
    ''' </summary>
    Dim Command01 As New SqlClient.SqlCommand
    ''' <summary>
    ''' Index of the selected grid row, saved before a reload so Ridimensiona can select it again.
    ''' </summary>
    Dim PosDgv1 As Integer
    ''' <summary>
    ''' First visible grid row, saved with PosDgv1 so Ridimensiona can restore the scroll position.
    ''' </summary>
    Dim PosStart1 As Integer
    ''' <summary>
    ''' Text of the last grid query. Datareg_KeyPress opens it again to check each ticked row's
    ''' project against the registration date.
    ''' </summary>
    Dim StringaExportDataGrid1 As String
    Dim Command02 As New SqlClient.SqlCommand
    Dim PosDgv2 As Integer
    Dim PosStart2 As Integer
    Dim StringaExportDataGrid2 As String

    ''' <summary>
    ''' Date built from Data.Text in CaricaChiusure. It is the upper bound of every balance period.
    ''' </summary>
    Dim DataComodo As Date
    Dim Risposta As Boolean
    ''' <summary>
    ''' Set in Load to "ChiusuraOng" plus the PC name, so each workstation has its own work table.
    ''' </summary>
    Dim NomeTabella As String
    ''' <summary>
    ''' C_Conto is the account chosen in DataCombo2. iii, N_TransL1 and N_TransL2 carry transaction
    ''' numbers through ChiudiAONG. PassiBarra is the progress-bar step that CaricaChiusure computes
    ''' from the record count.
    ''' </summary>
    Dim C_Conto, C_Progetto, C_Sede, iii, N_TransL1, N_TransL2 As Double, N_riga As Integer, PassiBarra As Double
    ''' <summary>
    ''' Current progress-bar position. It wraps to 0 instead of exceeding the bar's Maximum.
    ''' </summary>
    Dim PosizioneBarra As Decimal
    ''' <summary>
    ''' Per-row closing amounts. The posting loops set importo, Euro and DValuta to the opposite of
    ''' the row's balance before each close.
    ''' </summary>
    Dim Euro, importo, DValuta, ImportoD, EuroD, C_ProgettoTemp As Double
    Dim SalvaSA, SalvaSC As Boolean
    ''' <summary>
    ''' Inizio keeps the first transaction number produced in a run and Fine the latest. Both are
    ''' passed to P_AggiornaLocoSerie at the end of a posting loop.
    ''' </summary>
    Dim Inizio, Fine As Integer, Nr_Rec As Double
    ''' <summary>
    ''' Row (y) and column (x) of the cell clicked last. TextBox1_KeyPress writes the edited value
    ''' back to that cell.
    ''' </summary>
    Dim y, x As Integer
    ''' <summary>
    ''' Reloads DataGrid1 from the work table, then applies column layout, formats and the saved
    ''' selection. Every handler that changes the work table calls it afterwards, so the grid always
    ''' shows the stored state.
    ''' </summary>
    Private Sub Ridimensiona()
	
		sql = "select IDTransazione"
		' Both branches select the same three columns, so the column positions used below do not
		' depend on Variabile_passaggio.
		If IsNt(Variabile_passaggio) Then
			sql = sql & vbCrLf & ",  conti.contoreport "
			sql = sql & vbCrLf & ",  conti.nomeconto "
			sql = sql & vbCrLf & ",  contatti.NomeSocietà "
		Else
			sql = sql & vbCrLf & ",  conti.contoreport "
			sql = sql & vbCrLf & ",  conti.nomeconto "
			sql = sql & vbCrLf & ",  contatti.NomeSocietà "
		End If
        ' Spunta is cast to Bit so the grid draws a checkbox. The select order fixes the positions
        ' the layout code relies on: 0 IDTransazione, 1–3 account and contact names, 4 Spunta, 5
        ' badge, 6 project, 7 currency, 8–13 amounts and balances, 14–15 site names, 16 onward the
        ' ids.
        sql = sql & ", " & vbCrLf & " Cast((" & NomeTabella & ".Spunta ) as Bit) as Spunta"
        sql = sql & vbCrLf & ", " & NomeTabella & ".badge"


        sql = sql & vbCrLf & "  , progetti.titolobreve"
        sql = sql & vbCrLf & "  ,valute.descrizione as Curr"

        sql = sql & vbCrLf & "  ,ImportoDepositi  "

        sql = sql & vbCrLf & "  ,ImportoPrelievi  "
        sql = sql & vbCrLf & "  ,EuroDepositi "

        sql = sql & vbCrLf & "  ,EuroPrelievi "
        sql = sql & vbCrLf & "  ,Saldo "
        sql = sql & vbCrLf & "  ,SaldoPr "
        sql = sql & vbCrLf & "  , E.Città as Competenza"
        sql = sql & vbCrLf & "  , EE.Città as Field "

        ' The id columns come last so they can all be hidden with one loop from index 16, while
        ' staying readable by name in handlers.
        sql = sql & ", " & NomeTabella & ".IdProgetto  "
        sql = sql & ", " & NomeTabella & ".idgruppo "
        sql = sql & ", " & NomeTabella & ".IDConto"

        sql = sql & ", " & NomeTabella & ".IDContatto "
        sql = sql & ", " & NomeTabella & ".IdValuta"
        sql = sql & ", " & NomeTabella & ".idprogettorendiconto "

        sql = sql & ", " & NomeTabella & ".IdSedeCompetenza"
        sql = sql & ", " & NomeTabella & ".IdSedeamm"

        sql = sql & vbCrLf & " from "
        sql = sql & NomeTabella
        ' The inner joins drop any work row whose account, group, currency or report project has
        ' no match. The left joins keep rows with no contact or site and show empty names for
        ' them.
        sql = sql & vbCrLf & "  inner join conti         on " & NomeTabella & ".idconto = conti.idconto"
        sql = sql & vbCrLf & "  left join contatti       on " & NomeTabella & ".idcontatto = contatti.idcontatto"
        sql = sql & vbCrLf & "  inner join gruppicoge    on " & NomeTabella & ".idgruppo = gruppicoge.idgruppo"
        sql = sql & vbCrLf & "  inner join valute        on " & NomeTabella & ".idValuta = valute.id"
        sql = sql & vbCrLf & "  inner join progetti      on " & NomeTabella & ".idprogettorendiconto = progetti.id"
        sql = sql & vbCrLf & "  left join elencosedi E   on " & NomeTabella & ".idsedecompetenza = E.idsede"
        sql = sql & vbCrLf & "  left join elencosedi EE  on " & NomeTabella & ".idsedeamm = EE.idsede"



        ' S_ordina stays True until the user clicks a column header. From then on reloads return
        ' rows in the table's own order.
        If S_ordina Then
            sql = sql & vbCrLf & " order by "
            sql = sql & NomeTabella & ".badge"
            sql = sql & vbCrLf & ", progetti.titolobreve"
            sql = sql & vbCrLf & ", E.Città"
            sql = sql & vbCrLf & ", EE.Città"
        End If
		
		Apri_Cs()
		Dim rstr As New DataTable
		Command01 = cs.CreateCommand
        Command01.CommandText = sql
        ' Kept so Datareg_KeyPress can run exactly the same selection again.
        StringaExportDataGrid1 = Command01.CommandText
		SalvaInTxtComando(sql)
		rstr.Clear()
		' The reader's rows are copied into rstr, so the grid holds no open reader once Cs_close
		' runs.
		rstr.Load(Command01.ExecuteReader())
		Command01.Dispose()
		
		DataGrid1.InitializeLifetimeService()
		Dim DataSorgente As New BindingSource(rstr, Nothing)
		DataGrid1.ReadOnly = False
		DataGrid1.DataSource = DataSorgente
		Dim Col As DataGridViewColumn
		If Not DataGrid1.DataSource Is Nothing Then
            ' Each header gets an auto-filter cell, letting the user filter the grid by column
            ' values.
            For Each Col In DataGrid1.Columns
                ' Imposto Filtro
                Col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(Col.HeaderCell)
                ' Imposto Font
                Col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, System.Drawing.GraphicsUnit.Pixel)
            Next
        End If
        ' Imposto altezza riga
        DataGrid1.RowTemplate.Height = 19
        Cs_close(cs, Command01)
        DataGrid1.ReadOnly = True
		' From here on, any error from an index beyond the available columns or rows is skipped,
		' and the next statement still runs.
		On Error Resume Next
		On Error Resume Next
		' Columns 0–5 and 10 onward get the read-only flag. Columns 6–9 (project, currency and the
		' two currency amounts) get it cleared.
		For i = 0 To 5
			DataGrid1.Columns(i).ReadOnly = True
		Next i
        For i = 6 To 9
            DataGrid1.Columns(i).ReadOnly = False
        Next i
        For i = 10 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next i
		
		' Columns 0, 2 and 3 are hidden. Column 4 is the tick column, relabelled "Chiudi".
		DataGrid1.Columns(0).Visible = False
		DataGrid1.Columns(1).Width = 70
		DataGrid1.Columns(2).Visible = False
		DataGrid1.Columns(3).Visible = False
		DataGrid1.Columns(4).HeaderText = "Chiudi"
		DataGrid1.Columns(4).Width = 40
		DataGrid1.Columns(5).Width = 60
        DataGrid1.Columns(6).HeaderText = "Progetto"
		
		DataGrid1.Columns(6).Width = 160
        DataGrid1.Columns(7).Width = 70
		
        DataGrid1.Columns(14).Width = 100
        DataGrid1.Columns(15).Width = 100
		' Ids from column 16 onward are hidden but stay in the grid. Handlers read idtransazione
		' and the amount cells by name.
		For i = 16 To DataGrid1.Columns.Count - 1
			DataGrid1.Columns(i).Visible = False
		Next i
		
		' Columns 8–13 are the four amounts plus Saldo and SaldoPr. They get two-decimal
		' formatting and right alignment.
		For i = 8 To 13
			DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
			DataGrid1.Columns(i).Width = 80
			DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
		Next i
		
		On Error Resume Next
		
		' Restores the saved view. For example, PosStart1 = 20 and PosDgv1 = 35 scroll row 20 to
		' the top and select row 35. If the reload returned fewer rows, the failing assignment is
		' skipped.
		DataGrid1.Rows(0).Selected = False
		If Not IsNt(PosDgv1) Then
			DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
			DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
			
			DataGrid1.Rows(0).Selected = False
			DataGrid1.Rows(PosDgv1).Selected = True
        End If
        On Error Resume Next

    End Sub
    ''' <summary>
    ''' Posts two linked transactions for the current rrcd0 row through rrcd4, four partitadoppia
    ''' rows in all, and records the link in partitadoppiaCollegate. rrcd0 must be positioned on a
    ''' work row and rrcd4 must be open and updatable before the call. The first transaction moves
    ''' the balance between the row's account and a transit account. The second moves it back using
    ''' the site and currency passed in.
    ''' </summary>
    Private Sub ChiudiAONG(ByRef C_Sede As Double, ByRef C_SedeAmm As Double, ByRef C_Valuta As Double)
		
		If IsNt(Euro) Then Exit Sub
		' The value of iii after this call becomes the number of the first transaction, and the
		' form shows it in Nr_RecordT.
		AggiornaProgressivoPrimaNota(iii)

        Nr_RecordT.Text = iii
        N_TransL1 = iii
        Sede_Passaggio = Id_SedeGlobale
		' Inizio is set only while it is still empty, so it keeps the first number of the whole
		' run. Fine always takes the latest.
		If IsNt(Inizio) Then Inizio = iii
		Fine = iii
		' prima transazione in perno
		With rrcd4
			.AddNew()
			.Fields("idsede").Value = Id_SedeGlobale
			.Fields("numerotransazione").Value = iii
			.Fields("dataTransazione").Value = DataReg.Text
			.Fields("DataReport").Value = DataReg.Text
			.Fields("Description").Value = Descrizione.Text
			.Fields("Ref_Nr").Value = ""
			.Fields("idconto").Value = rrcd0.Fields("idconto").Value
			.Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
			.Fields("idContatto").Value = 0
			
			' The badge is copied only when the target account uses badges. The contact is copied
			' only when it is present and F_Anagrafica accepts the account.
			If F_UsaBadge(.Fields("idconto").Value) Then
				.Fields("Badge").Value = rrcd0.Fields("Badge").Value
			End If
			
			If Not IsNt(rrcd0.Fields("idContatto").Value) And F_Anagrafica(.Fields("idconto").Value) Then
				.Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
			End If
			
			.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
			.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
			.Fields("idprogetto").Value = 10000001
			.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
			.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
			
			.Fields("Spunta").Value = 0
			.Fields("Correzione").Value = 0
			.Fields("Definito").Value = -1
			.Fields("importodepositi").Value = 0
			.Fields("importoprelievi").Value = 0
			.Fields("eurodepositi").Value = 0
			.Fields("europrelievi").Value = 0
			.Fields("DValuta").Value = 0
			.Fields("AValuta").Value = 0
			
			' The raw amounts are written to the deposit side first. The sign checks below move
			' any negative value to the opposite side as a positive one.
			.Fields("importodepositi").Value = importo
			.Fields("importoprelievi").Value = 0
			.Fields("eurodepositi").Value = Euro
			.Fields("europrelievi").Value = 0
			
			.Fields("DValuta").Value = DValuta
			.Fields("AValuta").Value = 0
			
			' Example: DValuta = -50 becomes AValuta = 50 and DValuta = 0. Because each pair is
			' checked both ways, at most one side of a pair is non-zero afterwards.
			If .Fields("AValuta").Value < 0 Then
				.Fields("DValuta").Value = .Fields("AValuta").Value * (-1)
				.Fields("AValuta").Value = 0
			End If
			If .Fields("DValuta").Value < 0 Then
				.Fields("AValuta").Value = .Fields("DValuta").Value * (-1)
				.Fields("DValuta").Value = 0
			End If
			
			' For IdValuta 1001 the currency amounts are copied from the euro amounts. This is
			' done again after the flips so both pairs end up identical.
			If .Fields("IdValuta").Value = 1001 Then
				.Fields("importodepositi").Value = .Fields("eurodepositi").Value
				.Fields("importoprelievi").Value = .Fields("europrelievi").Value
			End If
			
			' giro
			If .Fields("europrelievi").Value < 0 Then
				.Fields("eurodepositi").Value = .Fields("europrelievi").Value * (-1)
				.Fields("europrelievi").Value = 0
			End If
			If .Fields("eurodepositi").Value < 0 Then
				.Fields("europrelievi").Value = .Fields("eurodepositi").Value * (-1)
				.Fields("eurodepositi").Value = 0
			End If
			If .Fields("importoprelievi").Value < 0 Then
				.Fields("importodepositi").Value = .Fields("importoprelievi").Value * (-1)
				.Fields("importoprelievi").Value = 0
			End If
			If .Fields("importodepositi").Value < 0 Then
				.Fields("importoprelievi").Value = .Fields("importodepositi").Value * (-1)
				.Fields("importodepositi").Value = 0
			End If
			If .Fields("IdValuta").Value = 1001 Then
				.Fields("importodepositi").Value = .Fields("eurodepositi").Value
				.Fields("importoprelievi").Value = .Fields("europrelievi").Value
			End If
			
			.Fields("Darerendiconto").Value = 0
			.Fields("AvereRendiconto").Value = 0
			
			' IsoValuta comes from the report currency of the row's report project. The exchange
			' rate is fixed at 1.
			.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
			.Fields("TassoCambio").Value = 1
			
		End With
		Cn_rcd1Update(rrcd4)
		
		' prima transazione in stella
		With rrcd4
			.AddNew()
			.Fields("idsede").Value = Id_SedeGlobale
			.Fields("numerotransazione").Value = iii
			.Fields("dataTransazione").Value = DataReg.Text
			.Fields("DataReport").Value = DataReg.Text
			.Fields("Description").Value = Descrizione.Text
			
			.Fields("Ref_Nr").Value = ""
			.Fields("idContatto").Value = 0
			
			' Check2 picks the transit account: unchecked uses F_IdContoTransitorio, checked uses
			' F_IdContoTransitorioE. The group follows from Conto_Collegato for that account.
			If Check2.CheckState = System.Windows.Forms.CheckState.Unchecked Then
				.Fields("idconto").Value = F_IdContoTransitorio
			Else
				.Fields("idconto").Value = F_IdContoTransitorioE
			End If
			
			.Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
			.Fields("idprogetto").Value = 10000001
			
			If F_UsaBadge(.Fields("idconto").Value) Then
				.Fields("Badge").Value = rrcd0.Fields("Badge").Value
			End If
			
			.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
			.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
			.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
			
			.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
			
			.Fields("Spunta").Value = 0
			.Fields("Correzione").Value = 0
			.Fields("Definito").Value = -1
			.Fields("importodepositi").Value = 0
			.Fields("importoprelievi").Value = 0
			.Fields("eurodepositi").Value = 0
			.Fields("europrelievi").Value = 0
			
			.Fields("importodepositi").Value = 0
			' Mirror of the first row. importo, Euro and DValuta go to the withdrawal side, so the
			' two rows cancel out.
			.Fields("importoprelievi").Value = importo
			.Fields("eurodepositi").Value = 0
			.Fields("europrelievi").Value = Euro
			.Fields("DValuta").Value = 0
			.Fields("AValuta").Value = DValuta
			If .Fields("AValuta").Value < 0 Then
				.Fields("DValuta").Value = .Fields("AValuta").Value * (-1)
				.Fields("AValuta").Value = 0
			End If
			If .Fields("DValuta").Value < 0 Then
				.Fields("AValuta").Value = .Fields("DValuta").Value * (-1)
				.Fields("DValuta").Value = 0
			End If
			If .Fields("IdValuta").Value = 1001 Then
				.Fields("importodepositi").Value = .Fields("eurodepositi").Value
				.Fields("importoprelievi").Value = .Fields("europrelievi").Value
			End If
			
			' giro
			If .Fields("europrelievi").Value < 0 Then
				.Fields("eurodepositi").Value = .Fields("europrelievi").Value * (-1)
				.Fields("europrelievi").Value = 0
			End If
			If .Fields("eurodepositi").Value < 0 Then
				.Fields("europrelievi").Value = .Fields("eurodepositi").Value * (-1)
				.Fields("eurodepositi").Value = 0
			End If
			If .Fields("importoprelievi").Value < 0 Then
				.Fields("importodepositi").Value = .Fields("importoprelievi").Value * (-1)
				.Fields("importoprelievi").Value = 0
			End If
			If .Fields("importodepositi").Value < 0 Then
				.Fields("importoprelievi").Value = .Fields("importodepositi").Value * (-1)
				.Fields("importodepositi").Value = 0
			End If
			If .Fields("IdValuta").Value = 1001 Then
				.Fields("importodepositi").Value = .Fields("eurodepositi").Value
				.Fields("importoprelievi").Value = .Fields("europrelievi").Value
			End If
			
			.Fields("Darerendiconto").Value = 0
			.Fields("AvereRendiconto").Value = 0
			
			.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
			.Fields("TassoCambio").Value = 1
		End With
		Cn_rcd1Update(rrcd4)
		
		' seconda transazione in stella
		AggiornaProgressivoPrimaNota(iii)

        Nr_RecordT.Text = iii
        N_TransL2 = iii
        Sede_Passaggio = Id_SedeGlobale
		If IsNt(Inizio) Then Inizio = iii
		Fine = iii
		With rrcd4
			.AddNew()
			.Fields("idsede").Value = Id_SedeGlobale
			.Fields("numerotransazione").Value = iii
			.Fields("dataTransazione").Value = DataReg.Text
			.Fields("DataReport").Value = DataReg.Text
			.Fields("Description").Value = Descrizione.Text
			.Fields("Ref_Nr").Value = ""
			
			
			' Third row: the same transit account, now with the C_Sede, C_SedeAmm and C_Valuta
			' arguments and project 10000001 instead of the work row's values.
			If Check2.CheckState = System.Windows.Forms.CheckState.Unchecked Then
				.Fields("idconto").Value = F_IdContoTransitorio
			Else
				.Fields("idconto").Value = F_IdContoTransitorioE
			End If
			
			.Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
			
			.Fields("idContatto").Value = 0
			If F_UsaBadge(.Fields("idconto").Value) Then
				.Fields("Badge").Value = rrcd0.Fields("Badge").Value
			End If
			.Fields("IdSedeCompetenza").Value = C_Sede
			.Fields("IdSedeAmm").Value = C_SedeAmm
			.Fields("idprogetto").Value = 10000001
			.Fields("idprogettorendiconto").Value = 10000001
			.Fields("IdValuta").Value = C_Valuta
			.Fields("Spunta").Value = 0
			.Fields("Correzione").Value = 0
			.Fields("Definito").Value = -1
			.Fields("importodepositi").Value = 0
			.Fields("importoprelievi").Value = 0
			.Fields("eurodepositi").Value = 0
			.Fields("europrelievi").Value = 0
			
			' The currency deposit is filled only when C_Valuta is not 1001. In the 1001 case, the
			' copies below take the euro amount instead.
			If C_Valuta <> 1001 Then
				.Fields("importodepositi").Value = importo
			End If
			.Fields("importoprelievi").Value = 0
			.Fields("eurodepositi").Value = Euro
			.Fields("europrelievi").Value = 0
			.Fields("DValuta").Value = DValuta
			.Fields("AValuta").Value = 0
			If .Fields("AValuta").Value < 0 Then
				.Fields("DValuta").Value = .Fields("AValuta").Value * (-1)
				.Fields("AValuta").Value = 0
			End If
			If .Fields("DValuta").Value < 0 Then
				.Fields("AValuta").Value = .Fields("DValuta").Value * (-1)
				.Fields("DValuta").Value = 0
			End If
			
			' giro
			If .Fields("IdValuta").Value = 1001 Then
				.Fields("importodepositi").Value = .Fields("eurodepositi").Value
				.Fields("importoprelievi").Value = .Fields("europrelievi").Value
			End If
			If .Fields("europrelievi").Value < 0 Then
				.Fields("eurodepositi").Value = .Fields("europrelievi").Value * (-1)
				.Fields("europrelievi").Value = 0
			End If
			If .Fields("eurodepositi").Value < 0 Then
				.Fields("europrelievi").Value = .Fields("eurodepositi").Value * (-1)
				.Fields("eurodepositi").Value = 0
			End If
			If .Fields("importoprelievi").Value < 0 Then
				.Fields("importodepositi").Value = .Fields("importoprelievi").Value * (-1)
				.Fields("importoprelievi").Value = 0
			End If
			If .Fields("importodepositi").Value < 0 Then
				.Fields("importoprelievi").Value = .Fields("importodepositi").Value * (-1)
				.Fields("importodepositi").Value = 0
			End If
			If .Fields("IdValuta").Value = 1001 Then
				.Fields("importodepositi").Value = .Fields("eurodepositi").Value
				.Fields("importoprelievi").Value = .Fields("europrelievi").Value
			End If
			
			.Fields("Darerendiconto").Value = 0
			.Fields("AvereRendiconto").Value = 0
			
			.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
			
			.Fields("TassoCambio").Value = 1
			
		End With
		Cn_rcd1Update(rrcd4)
		
		' seconda transazione in perno
		With rrcd4
			.AddNew()
			.Fields("idsede").Value = Id_SedeGlobale
			.Fields("numerotransazione").Value = iii
			.Fields("dataTransazione").Value = DataReg.Text
			.Fields("DataReport").Value = DataReg.Text
			
			.Fields("Description").Value = Descrizione.Text
			.Fields("Ref_Nr").Value = ""
			.Fields("idContatto").Value = 0
			
			.Fields("idconto").Value = rrcd0.Fields("idconto").Value
			
			.Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
			If F_UsaBadge(.Fields("idconto").Value) Then
				.Fields("Badge").Value = rrcd0.Fields("Badge").Value
			End If
			If Not IsNt(rrcd0.Fields("idContatto").Value) And F_Anagrafica(.Fields("idconto").Value) Then
				.Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
			End If
			
			.Fields("idprogetto").Value = 10000001
			.Fields("idprogettorendiconto").Value = 10000001
			
			.Fields("IdSedeCompetenza").Value = C_Sede
			.Fields("IdSedeAmm").Value = C_SedeAmm
			
			.Fields("IdValuta").Value = C_Valuta
			
			.Fields("Spunta").Value = 0
			.Fields("Correzione").Value = 0
			.Fields("Definito").Value = -1
			.Fields("importodepositi").Value = 0
			.Fields("importoprelievi").Value = 0
			.Fields("eurodepositi").Value = 0
			.Fields("europrelievi").Value = 0
			.Fields("importodepositi").Value = 0
			If C_Valuta <> 1001 Then
				.Fields("importoprelievi").Value = importo
			End If
			
			.Fields("eurodepositi").Value = 0
			.Fields("europrelievi").Value = Euro
			
			.Fields("DValuta").Value = 0
			.Fields("AValuta").Value = DValuta
			
			If .Fields("AValuta").Value < 0 Then
				.Fields("DValuta").Value = .Fields("AValuta").Value * (-1)
				.Fields("AValuta").Value = 0
			End If
			If .Fields("DValuta").Value < 0 Then
				.Fields("AValuta").Value = .Fields("DValuta").Value * (-1)
				.Fields("DValuta").Value = 0
			End If
			
			' giro
			If .Fields("IdValuta").Value = 1001 Then
				.Fields("importodepositi").Value = .Fields("eurodepositi").Value
				.Fields("importoprelievi").Value = .Fields("europrelievi").Value
			End If
			
			If .Fields("europrelievi").Value < 0 Then
				.Fields("eurodepositi").Value = .Fields("europrelievi").Value * (-1)
				.Fields("europrelievi").Value = 0
			End If
			If .Fields("eurodepositi").Value < 0 Then
				.Fields("europrelievi").Value = .Fields("eurodepositi").Value * (-1)
				.Fields("eurodepositi").Value = 0
			End If
			If .Fields("importoprelievi").Value < 0 Then
				.Fields("importodepositi").Value = .Fields("importoprelievi").Value * (-1)
				.Fields("importoprelievi").Value = 0
			End If
			If .Fields("importodepositi").Value < 0 Then
				.Fields("importoprelievi").Value = .Fields("importodepositi").Value * (-1)
				.Fields("importodepositi").Value = 0
			End If
			If .Fields("IdValuta").Value = 1001 Then
				.Fields("importodepositi").Value = .Fields("eurodepositi").Value
				.Fields("importoprelievi").Value = .Fields("europrelievi").Value
			End If
			
			.Fields("Darerendiconto").Value = 0
			.Fields("AvereRendiconto").Value = 0
			
			.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
			
			.Fields("TassoCambio").Value = 1
			
		End With
		Cn_rcd1Update(rrcd4)
		
		' collegamento
		With rrcd1
			sql = "select * from partitadoppiaCollegate"
			sql = sql & vbCrLf & " where numerotransazione = " & N_TransL1
			sql = sql & vbCrLf & " and  idsede = " & Id_SedeGlobale
			.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			If (.EOF) Then
				.AddNew()
				.Fields("idsede").Value = Id_SedeGlobale
				.Fields("Form").Value = Strings.Left(Name, 100)
			End If
			' numerito = 0 per avere i totali per ogni riga
			.Fields("numerotransazione").Value = 0
			.Fields("NumeroTransazione1").Value = 0
			.Fields("NumeroTransazione2").Value = 0
			.Fields("NumeroTransazione3").Value = 0
			' Links the first transaction to the second. Link fields stay 0 when a number is
			' empty.
			If Not IsNt(N_TransL1) Then .Fields("numerotransazione").Value = N_TransL1
			If Not IsNt(N_TransL2) Then .Fields("NumeroTransazione1").Value = N_TransL2
			.Update()
			.Close()
			
		End With
		
	End Sub

    ''' <summary>
    ''' Resets the form after a run with nothing ticked. It empties the work table and puts the
    ''' chosen account's label back in DataCombo2. If ApriDbSede reports an error, it does nothing.
    ''' </summary>
    Private Sub Prepara_inserimento()

        If ApriDbSede.Errore Then Exit Sub

        N_riga = 0
        EseguiSqlComm("delete from " & NomeTabella)

        DataCombo2.Text = CaricaValore("conti", "ContoReport + ' ' + NomeConto", "idconto", C_Conto)

        On Error Resume Next
		DataCombo2.Focus()
		
	End Sub
	''' <summary>
	''' Opens MovimentiFiltri_Pd for the chosen account through the shared Id_conto. Nothing happens
	''' until an account is selected.
	''' </summary>
	Private Sub Command24_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command24.Click
		
		If IsNt(C_Conto) Then Exit Sub
        
        Id_conto = C_Conto
		LoadForm("MovimentiFiltri_Pd", False)
		
	End Sub
	''' <summary>
	''' Posting run for every ticked row, called from Command1. It needs a new badge in N_Badge, a
	''' description and valid Data and DataReg dates. It also checks DataReg against project
	''' 10000001 with ControllaDate.
	''' </summary>
	Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		If IsNt(N_Badge) Then
			DataCombo3.Focus()
			Exit Sub
		End If
        If IsNt(Descrizione.Text) Then
            Descrizione.Focus()
            Exit Sub
        End If

        If IsNt(Data.Text) Or Not IsDate(Data.Text) Then
            Errore = True
            MsgBox(S_WrongDate)
            Data.Focus()
            Exit Sub
        End If

        If IsNt(DataReg.Text) Or Not IsDate(DataReg.Text) Then
            Errore = True
            MsgBox(S_WrongDate)
            Data.Focus()
            Exit Sub
        End If
		
		If IsNt(Data.Text) Or Not IsDate(Data.Text) Then
			Errore = True
            MsgBox(S_WrongDate)
            Data.Focus()
            Exit Sub
		End If
		
		If IsNt(DataReg.Text) Or Not IsDate(DataReg.Text) Then
			Errore = True
            MsgBox(S_WrongDate)
            Data.Focus()
            Exit Sub
		End If
		
		On Error Resume Next
		On Error Resume Next
		' The grid is reloaded first, so the saved positions below refer to the current rows.
		Ridimensiona()
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        On Error Resume Next
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index

		Id_Progetto = 10000001
		If Not ControllaDate(CDate(DataReg.Text), CDate(DataReg.Text), Id_Progetto, 0) Then
			MsgBox(S_WrongDate)
			DataReg.Focus()
			Exit Sub
		End If
		SalvaSC = True
		SalvaSA = False
		ProgressBar1.Visible = True
        ' Spunta is a Bit, so "not spunta = 0" selects exactly the ticked rows.
        sql = "select * from " & NomeTabella & " where not spunta = 0"
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' If nothing is ticked, the work table is cleared and the form reset instead of posting.
        If rrcd0.EOF = True Then
            Close_rrcd()
            Prepara_inserimento()
            Exit Sub
        End If

		Do Until rrcd0.EOF = True
			' Each amount is the negated balance. For example, depositi 250 and prelievi 0 give
			' importo = -250, which is posted to the opposite side so the row closes to zero.
			importo = rrcd0.Fields("importoprelievi").Value - rrcd0.Fields("importodepositi").Value
			Euro = rrcd0.Fields("europrelievi").Value - rrcd0.Fields("eurodepositi").Value
			DValuta = rrcd0.Fields("AValuta").Value - rrcd0.Fields("DValuta").Value
			
			Nr_Rec = 0
			
			' Rows with a zero euro balance post nothing, but they still advance the progress bar.
			If Not Euro = 0 Then
                Dim C_Sede, C_SedeAmm, C_Valuta As Double
                C_Sede = rrcd0.Fields("IdSedeCompetenza").Value
                C_SedeAmm = rrcd0.Fields("IdSedeAmm").Value
                C_Valuta = rrcd0.Fields("IdValuta").Value
                ' rrcd4 is opened on partitadoppia filtered by idtransazione = 0, giving
                ' ChiudiAEuroBadge an updatable recordset to add rows to.
                Tbloutput1 = "select * from partitadoppia where idtransazione =0"
                rrcd4.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' Passes the new badge, the row's competence and administrative sites, its
                ' currency and amounts, both dates, the description and the Check2 choice. Nr_Rec
                ' was reset above and is displayed after the call.
                ChiudiAEuroBadge(N_Badge, C_Sede, C_SedeAmm, C_Valuta, importo, Euro, DValuta, CDate(Data.Text), CDate(DataReg.Text), (Descrizione.Text), Me.Name, Nr_Rec, CBool(Check2.CheckState), Inizio, Fine)
                Nr_RecordT.Text = Nr_Rec
			End If
			
			' Example: Maximum 100 and 8 rows give PassiBarra 12.5. After seven rows the bar is at
			' 87.5, and the eighth step would reach 100, so it wraps to 0.
			If (PosizioneBarra + PassiBarra) < ProgressBar1.Maximum Then
				PosizioneBarra = PosizioneBarra + PassiBarra
			Else
				PosizioneBarra = 0
			End If
			ProgressBar1.Value = PosizioneBarra
			rrcd0.MoveNext()
        Loop
        Close_rrcd()
        ' Renumbers the transactions between Inizio and Fine for the global site. The shared
        ' globals are then cleared and the balances reloaded, so the grid shows the state after
        ' posting.
        P_AggiornaLocoSerie(Inizio, Fine, Id_SedeGlobale)
        Sede_Passaggio = 0
        Id_Progetto = 0
		ProgressBar1.Visible = False
		
		CaricaChiusure()
		
	End Sub
	''' <summary>
	''' Clears the shared transaction, site and row globals before closing, so the next form does
	''' not inherit them.
	''' </summary>
	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        N_transizione = 0
        Sede_Passaggio = 0
        N_riga = 0

        Me.Close()

    End Sub
	''' <summary>
	''' Copies the visible grid to ExpForm.xlsx through the clipboard. It selects all cells, pastes
	''' at A1, autofits, deletes column A so the remaining columns shift left, and saves the file
	''' under "Chiusura_" plus the account label.
	''' </summary>
	Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click
		If DataGrid1 Is Nothing Then Exit Sub
		Dim NomeFile As String
		GetExcel(NomeFolderTemp & "\ExpForm.xlsx")
		MyXl.Application.Visible = True
		FocusSheet("ExpForm")
		DataGrid1.SelectAll()
		System.Windows.Forms.Clipboard.SetDataObject(DataGrid1.GetClipboardContent)
		
		xlSheet.Range("A1").Activate()
		xlSheet.Paste()
		xlSheet.Cells.Select()
		xlSheet.Cells.RowHeight = 14.4
		xlSheet.Cells.EntireColumn.AutoFit()
		xlSheet.Cells.EntireRow.AutoFit()
		xlSheet.Columns("A:A").Select()
		MyXl.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)
		
		NomeFile = "Chiusura_" & DataCombo2.Text
		
		SalvaXls(NomeFile)
		
	End Sub
    Private Sub Data_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data.Enter
        Me.Cursor = System.Windows.Forms.Cursors.Default
        With Data
            .Select(0, Len(.Text))
        End With

    End Sub
    ''' <summary>
    ''' On Enter, the date is normalised by Formatta_data. An invalid date keeps focus here. A valid
    ''' one is also copied to DataReg, so the registration date defaults to the balance date.
    ''' </summary>
    Private Sub Data_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            If Not IsNt(Data.Text) Then
                Val_Data = Data.Text
                Formatta_data(Val_Data, valida)
                If valida = False Then
                    With Data
                        .Select(0, Len(.Text))
                    End With
                    Data.Focus()
                    Exit Sub
                End If
                Data.Text = Val_Data
                DataReg.Text = Val_Data
                DataCombo2.Focus()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub
    ''' <summary>
    ''' Choosing an account sets C_Conto and immediately rebuilds the balances for it.
    ''' </summary>
    Private Sub DataCombo2_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo2.SelectionChangeCommitted
        If DataCombo2.SelectedValue Is Nothing Then Exit Sub
        On Error Resume Next
        C_Conto = DataCombo2.SelectedValue
        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
        CaricaChiusure()
        DataReg.Focus()
    End Sub
    Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter

		With DataCombo2
			
			.Select(0, Len(.Text))
		End With
		
	End Sub
	''' <summary>
	''' Enter with an account chosen reloads the balances when Data is filled, then sends the user
	''' to DataReg if that date is empty or invalid.
	''' </summary>
	Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress

		If Asc(e.KeyChar) = 13 Then
			If Not IsNt(C_Conto) Then
				
				If IsNt(Data.Text) Then Exit Sub
                CaricaChiusure()
				If IsNt(DataReg.Text) Then
					DataReg.Focus()
                    Exit Sub
				End If
                If Not IsDate(DataReg.Text) Then
                    MsgBox(S_WrongDate)
                    DataReg.Focus()
                    Exit Sub
                End If
			End If
        End If

    End Sub
    ''' <summary>
    ''' Handles a click only on the Spunta column. The tick value from ControllaCheckCell is written
    ''' to the matching work row by idtransazione, and the grid is reloaded with the saved position
    ''' restored.
    ''' </summary>
    Private Sub DataGrid1_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGrid1.CellMouseClick
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        If LCase(DataGrid1.Columns(e.ColumnIndex).Name) <> "spunta" Then
            Exit Sub
        End If
        Dim SiNo As Integer
        SiNo = ControllaCheckCell(DataGrid1, e.ColumnIndex)
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        N_riga = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idtransazione").Value

        sql = "update " & NomeTabella & " set spunta = " & SiNo
        sql = sql & vbCrLf & "  where idtransazione = " & N_riga
        EseguiSqlComm(sql)
        Ridimensiona()

    End Sub
    ''' <summary>
    ''' Keyboard commands for the grid. Each one changes Spunta in the work table and then reloads.
    ''' The current position is saved first so the reload keeps it.
    ''' </summary>
    Private Sub DataGrid1_KeyUp(eventSender As Object, eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        ' F12 resets every row and the template to 19 pixels.
        If eventArgs.KeyCode = Windows.Forms.Keys.F12 Then
            ' Imposto altezza riga
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
            Exit Sub
        End If

        On Error Resume Next
        ' Ctrl+C returns early so the grid's own copy is left untouched.
        If eventArgs.KeyCode = Windows.Forms.Keys.C And eventArgs.Control Then Exit Sub
        ' And binds tighter than Or, so this fires for Ctrl+[ or for F3 with or without Ctrl.
        If eventArgs.Control And eventArgs.KeyCode = Windows.Forms.Keys.OemOpenBrackets Or eventArgs.KeyCode = Windows.Forms.Keys.F3 Then
            MsgBox(S_InfoCtrlZ_SelectAll & vbCrLf & S_InfoCtrlK_FlagZero & vbCrLf & S_InfoCtrlA_FlagtAll & vbCrLf & S_InfoCtrlX_UnSelectAll)
            Exit Sub
        End If

        ' Ctrl+X clears every tick after confirmation.
        If eventArgs.Control And eventArgs.KeyCode = Windows.Forms.Keys.X Then
            If MsgBox(S_Ask_UnFlagtAll, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = vbNo Then Exit Sub
            sql = "update " & NomeTabella & " set spunta = 0"
            EseguiSqlComm(sql)
            On Error Resume Next
            Ridimensiona()
            Exit Sub
        End If
        ' Ctrl+Z ticks every row after confirmation.
        If eventArgs.Control And eventArgs.KeyCode = Windows.Forms.Keys.Z Then
            If MsgBox(S_Ask_FlagAll, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = vbNo Then Exit Sub
            C_rig = 0
            sql = "update " & NomeTabella & " set spunta = 1"
            EseguiSqlComm(sql)
            On Error Resume Next
            Ridimensiona()
            Exit Sub
        End If


        ' Ctrl+A ticks only rows whose SaldoPr is non-zero.
        If eventArgs.Control And eventArgs.KeyCode = Windows.Forms.Keys.A Then
            If MsgBox(S_InfoCtrlA_FlagtAll, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = vbNo Then Exit Sub
            C_rig = 0
            sql = "update " & NomeTabella & " set spunta = 1 where not saldopr =0"
            EseguiSqlComm(sql)
            On Error Resume Next
            Ridimensiona()
            Exit Sub
        End If


        ' Ctrl+K ticks only rows whose SaldoPr is zero.
        If eventArgs.Control And eventArgs.KeyCode = Windows.Forms.Keys.K Then
            If MsgBox(S_InfoCtrlK_FlagZero, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = vbNo Then Exit Sub
            C_rig = 0
            sql = "update " & NomeTabella & " set spunta = 1 where saldopr =0"
            EseguiSqlComm(sql)
            On Error Resume Next
            Ridimensiona()
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' An empty registration date defaults to today when the field gets focus.
    ''' </summary>
    Private Sub Datareg_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataReg.Enter
        If IsNt(DataReg.Text) Then DataReg.Text = Today
        With DataReg
            .Select(0, Len(.Text))
        End With

    End Sub
    ''' <summary>
    ''' On Enter, the formatted date must pass ControllaDate for project 10000001 and for the report
    ''' project of every ticked row. The first failure names the project's short title and returns
    ''' focus here.
    ''' </summary>
    Private Sub Datareg_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataReg.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            If Not IsNt(DataReg.Text) Then
                Val_Data = DataReg.Text
                Formatta_data(Val_Data, valida)
                If valida = False Then
                    With DataReg
                        .Select(0, Len(.Text))
                    End With
                    DataReg.Focus()
                Else
                    DataReg.Text = Val_Data
                    On Error Resume Next
                    PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
                    PosDgv1 = 0
                    PosDgv1 = DataGrid1.CurrentRow.Index
                    Id_Progetto = 10000001
                    If Not ControllaDate(CDate(DataReg.Text), CDate(DataReg.Text), Id_Progetto, 0) Then
                        MsgBox(S_WrongDate)
                        DataReg.Focus()
                        Exit Sub
                    End If

                    rrcd3.Open(StringaExportDataGrid1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    Do Until rrcd3.EOF
                        Id_Progetto = rrcd3.Fields("idprogettorendiconto").Value
                        ' ADO returns the Bit column as a Boolean. True compares equal to -1, so
                        ' this test matches exactly the ticked rows.
                        If rrcd3.Fields("Spunta").Value = -1 And Not (ControllaDate(CDate(DataReg.Text), CDate(DataReg.Text), Id_Progetto, 0)) Then
                            MsgBox(S_WrongDate & " " & rrcd3.Fields("titolobreve").Value)
                            DataReg.Focus()
                            rrcd3.Close()
                            Exit Sub
                        End If
                        rrcd3.MoveNext()
                    Loop
                    rrcd3.Close()
                End If
                Command1.Focus()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub
    ''' <summary>
    ''' Enter or Tab moves on to the badge combo.
    ''' </summary>
    Private Sub Descrizione_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Descrizione.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            On Error Resume Next
            DataCombo3.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Sets the Check2 default, translates the labels, recreates the per-PC work table and fills
    ''' the account and badge lists. It closes the form if either transit account is missing.
    ''' </summary>
    Private Sub ChiusuraPatrimonialiBadge_Load(eventSender As Object, eventArgs As System.EventArgs) Handles MyBase.Load

        C_Progetto = 0

        On Error Resume Next
        If F_UsaCaEconomico() Then Check2.CheckState = System.Windows.Forms.CheckState.Checked
        ComboLingua.Visible = False
        ComboLingua.Text = Id_LinguaClient

        TraduciFormChiusuraPatrimonialiBadge()
        On Error Resume Next
        NomeTabella = "ChiusuraOng" & ApriDbSede.NomePc
        ' The drop fails when the table does not exist yet. On Error Resume Next skips that, so
        ' creation always starts from an empty table.
        cn.Execute("drop table " & NomeTabella)
        sql = "CREATE TABLE [" & NomeTabella & "] ("
        sql = sql & vbCrLf & "  [IDTransazione] [int] IDENTITY (1, 1) NOT NULL ,"
        sql = sql & vbCrLf & "  [idgruppo] [int] NULL ,"
        sql = sql & vbCrLf & "  [IDConto] [int] NULL ,"
        sql = sql & vbCrLf & "  [IDContatto] [int] NULL ,"
        sql = sql & vbCrLf & "  [IdValuta] [int] NULL ,"
        sql = sql & vbCrLf & "  [ImportoDepositi] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [ImportoPrelievi] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [EuroDepositi] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [EuroPrelievi] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [Saldo] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [SaldoPr] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [DValuta] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [AValuta] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [IdProgetto] [int] NULL ,"
        ' Spunta cannot be null and defaults to 0, so rows added without it count as unticked.
        sql = sql & vbCrLf & "  [Spunta] [Bit] not NULL default '0' ,"
        sql = sql & vbCrLf & "  [idprogettorendiconto] [int] NULL ,"
        sql = sql & vbCrLf & "  [IdSedeCompetenza] [int] NULL,"
        sql = sql & vbCrLf & "  [IdSedeamm] [int] NULL,"
        sql = sql & vbCrLf & "  [Badge] nvarchar(20) NULL"
        sql = sql & vbCrLf & ") "
        EseguiSqlComm(sql)
        ' Defaults the balance date to 31 December of the year after LaDataDef. For example, a
        ' LaDataDef in 2023 gives "31/12/2024".
        Data.Text = "31/12/" & Year(LaDataDef) + 1
        On Error Resume Next
        ' Only accounts with idmastro 2 or 3 that have at least one ContiBadge entry are offered.
        sql = "SELECT  IdConto,  ContoReport + ' ' +  NomeConto AS nomeconto"
        sql = sql & vbCrLf & " FROM        conti "
        sql = sql & vbCrLf & " Where idmastro between 2 and 3 "
        sql = sql & vbCrLf & " AND EXISTS (Select idconto from ContiBadge where idconto = conti.idConto)"
        sql = sql & vbCrLf & " order by  ContoReport + ' ' + NomeConto"
        CaricaCB(DataCombo2, sql, "nomeconto", "IdConto")

        sql = "SELECT  "
        sql = sql & vbCrLf & " IdContatto, "
        sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
        sql = sql & vbCrLf & " From contatti "
        sql = sql & vbCrLf & " where "
        ' Contacts are filtered by the combo's current text on name or badge. An empty text gives
        ' '%%', which matches every non-null value.
        sql = sql & vbCrLf & " nomesocietà like '%" & Controlla_Likestringa(DataCombo3.Text) & "%' "
        sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa(DataCombo3.Text) & "%' "
        sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
        CaricaCB(DataCombo3, sql, "nomesocietà", "idcontatto")

        On Error Resume Next
        CalcolaTotali()
        ' The economic transit account is checked first. Only one warning is shown before the form
        ' closes.
        If IsNt(F_IdContoTransitorioE) Then
            MsgBox(S_WarnTransitorioEco)
            Me.Close()
        ElseIf IsNt(F_IdContoTransitorio) Then
            MsgBox(S_WarnTransitorioPatr)
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Posting variant without the badge requirement. It posts only ticked rows whose competence
    ''' and administrative sites differ. Otherwise the validation, progress and reload steps match
    ''' Command7_Click.
    ''' </summary>
    Private Sub Command10_Click(sender As Object, e As EventArgs) Handles Command10.Click
        If IsNt(Descrizione.Text) Then
            Descrizione.Focus()
            Exit Sub
        End If

        If IsNt(Data.Text) Or Not IsDate(Data.Text) Then
            Errore = True
            MsgBox(S_WrongDate)
            Data.Focus()
            Exit Sub
        End If

        If IsNt(DataReg.Text) Or Not IsDate(DataReg.Text) Then
            Errore = True
            MsgBox(S_WrongDate)
            Data.Focus()
            Exit Sub
        End If

        If IsNt(Data.Text) Or Not IsDate(Data.Text) Then
            Errore = True
            MsgBox(S_WrongDate)
            Data.Focus()
            Exit Sub
        End If

        If IsNt(DataReg.Text) Or Not IsDate(DataReg.Text) Then
            Errore = True
            MsgBox(S_WrongDate)
            Data.Focus()
            Exit Sub
        End If

        On Error Resume Next
        On Error Resume Next
        Ridimensiona()
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        On Error Resume Next
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index

        Id_Progetto = 10000001
        If Not ControllaDate(CDate(DataReg.Text), CDate(DataReg.Text), Id_Progetto, 0) Then
            MsgBox(S_WrongDate)
            DataReg.Focus()
            Exit Sub
        End If
        SalvaSC = True
        SalvaSA = False
        ProgressBar1.Visible = True
        sql = "select * from " & NomeTabella & " where not spunta = 0"
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd0.EOF = True Then
            Close_rrcd()
            Prepara_inserimento()
            Exit Sub
        End If

        Do Until rrcd0.EOF = True
            importo = rrcd0.Fields("importoprelievi").Value - rrcd0.Fields("importodepositi").Value
            Euro = rrcd0.Fields("europrelievi").Value - rrcd0.Fields("eurodepositi").Value
            DValuta = rrcd0.Fields("AValuta").Value - rrcd0.Fields("DValuta").Value

            Nr_Rec = 0

            If Not Euro = 0 Then

                ' Rows with equal sites are skipped entirely, with no posting, but the progress
                ' bar still advances.
                If Not rrcd0.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeAmm").Value Then
                    Dim C_Sede, C_SedeAmm, C_Valuta As Double
                    C_Sede = rrcd0.Fields("IdSedeCompetenza").Value
                    ' Both site arguments take IdSedeCompetenza here, while Command7_Click passes
                    ' IdSedeAmm as the second one.
                    C_SedeAmm = rrcd0.Fields("IdSedeCompetenza").Value
                    C_Valuta = rrcd0.Fields("IdValuta").Value
                    Tbloutput1 = "select * from partitadoppia where idtransazione =0"
                    rrcd4.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    ChiudiAEuroBadge(N_Badge, C_Sede, C_SedeAmm, C_Valuta, importo, Euro, DValuta, CDate(Data.Text), CDate(DataReg.Text), (Descrizione.Text), Me.Name, Nr_Rec, CBool(Check2.CheckState), Inizio, Fine)
                    Nr_RecordT.Text = Nr_Rec
                End If
            End If

            If (PosizioneBarra + PassiBarra) < ProgressBar1.Maximum Then
                PosizioneBarra = PosizioneBarra + PassiBarra
            Else
                PosizioneBarra = 0
            End If
            ProgressBar1.Value = PosizioneBarra
            rrcd0.MoveNext()
        Loop
        Close_rrcd()
        P_AggiornaLocoSerie(Inizio, Fine, Id_SedeGlobale)
        Sede_Passaggio = 0
        Id_Progetto = 0
        ProgressBar1.Visible = False

        CaricaChiusure()

    End Sub
    ''' <summary>
    ''' Clears Id_Progetto and runs Back_Form whenever the form closes, whichever button closed it.
    ''' </summary>
    Private Sub ChiusuraPatrimonialiBadge_FormClosed(eventSender As Object, eventArgs As FormClosedEventArgs) Handles MyBase.FormClosed
        On Error Resume Next
        Id_Progetto = 0
        Back_Form()

    End Sub
    ''' <summary>
    ''' Shows in saldoProgetti the euro balance of the ticked rows, as depositi minus prelievi.
    ''' ISNULL turns "nothing ticked" into 0.00.
    ''' </summary>
    Private Sub CalcolaTotali()
        ' salda progetti conto
        If IsNt(C_Conto) Then Exit Sub

        sql = " SELECT"
        sql = sql & vbCrLf & " ISNULL(SUM(EuroDepositi - EuroPrelievi), 0) AS [SaldoEuro]"
        sql = sql & vbCrLf & " from " & NomeTabella
        sql = sql & vbCrLf & " where "

        ' Matches both 1 and -1, so either stored form of a tick is counted.
        sql = sql & vbCrLf & " Spunta = 1 or spunta = -1"

        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            saldoProgetti.Text = FormatNumber(rrcd0.Fields("saldoeuro").Value, 2, vbFalse)
        Else
            saldoProgetti.Text = FormatNumber(0, 2, vbFalse)
        End If
        rrcd0.Close()

    End Sub
    ''' <summary>
    ''' Rebuilds the work table from partitadoppia for C_Conto up to the Data date, then reloads the
    ''' grid and the total. It needs both a date and an account.
    ''' </summary>
    Private Sub CaricaChiusure()

        If IsNt(Data.Text) Then Exit Sub
        Me.Cursor = System.Windows.Forms.Cursors.Default
        If IsNt(C_Conto) Then Exit Sub
        If IsNt(Data.Text) Then Exit Sub
        If IsNt(C_Conto) Then Exit Sub

        DataComodo = DateSerial(Year(Data.Text), Month(Data.Text), Day(Data.Text))

		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        sql = " SELECT"
        sql = sql & vbCrLf & " partitadoppia.IDgruppo, "
        sql = sql & vbCrLf & " partitadoppia.IDConto, "
        sql = sql & vbCrLf & " partitadoppia.IDContatto, "
        sql = sql & vbCrLf & " partitadoppia.Badge, "
        sql = sql & vbCrLf & " partitadoppia.IDValuta, "
        sql = sql & vbCrLf & " partitadoppia.IDsedecompetenza, "
        sql = sql & vbCrLf & " partitadoppia.IDsedeamm, "
        sql = sql & vbCrLf & " partitadoppia.IdProgettorendiconto, "
        ' Per group, account, contact, badge, currency, site pair and report project, the query
        ' sums currency, euro and DValuta movements from the period start given by F_DataBilancio
        ' up to DataComodo.
        sql = sql & vbCrLf & " SUM(partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi) AS [SaldoValuta], "
        sql = sql & vbCrLf & " SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi)AS [SaldoEuro]"
        sql = sql & vbCrLf & ", SUM(partitadoppia.DValuta - partitadoppia.AValuta)AS [DValuta]"

        ' Saldo is the euro balance of the same badge on the same account over the same dates.
        ' Because the equality is on badge, rows with no badge get a null Saldo.
        sql = sql & vbCrLf & ",(Select Sum(EuroDepositi-EuroPrelievi) from Partitadoppia p"
        sql = sql & vbCrLf & " Where badge = partitadoppia.badge"
        sql = sql & vbCrLf & " AND IdConto = partitadoppia.IdConto"
        sql = sql & vbCrLf & " AND "
        Val_Data = DateSerial(Year(DataComodo), Month(DataComodo), Day(DataComodo))
        sql = sql & vbCrLf & " datatransazione between " & MinoreStringaData(F_DataBilancio)
        sql = sql & vbCrLf & " and " & StringaData(DataComodo)
        sql = sql & vbCrLf & " ) as Saldo"

        ' SaldoPr is the euro balance of the whole report project on the account. It lets Ctrl+A
        ' and Ctrl+K tick rows by project balance.
        sql = sql & vbCrLf & ",(Select Sum(EuroDepositi-EuroPrelievi) from Partitadoppia p"
        sql = sql & vbCrLf & " Where IdConto = partitadoppia.IdConto"
        sql = sql & vbCrLf & " AND IdProgettorendiconto = partitadoppia.IdProgettorendiconto"
        sql = sql & vbCrLf & " AND "
        Val_Data = DateSerial(Year(DataComodo), Month(DataComodo), Day(DataComodo))
        sql = sql & vbCrLf & " datatransazione between " & MinoreStringaData(F_DataBilancio)
        sql = sql & vbCrLf & " and " & StringaData(DataComodo)
        sql = sql & vbCrLf & " ) as SaldoPr"

        sql = sql & vbCrLf & " from partitadoppia inner join conti on conti.idconto = partitadoppia.idconto "
        sql = sql & vbCrLf & " where "
        Val_Data = DateSerial(Year(DataComodo), Month(DataComodo), Day(DataComodo))
        sql = sql & vbCrLf & " datatransazione between " & MinoreStringaData(F_DataBilancio)
        sql = sql & vbCrLf & " and " & StringaData(DataComodo)
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " ( conti.idconto =" & C_Conto
        sql = sql & vbCrLf & " ) "
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " partitadoppia.IDgruppo, "
        sql = sql & vbCrLf & " partitadoppia.IDConto, "
        sql = sql & vbCrLf & " partitadoppia.Badge, "
        sql = sql & vbCrLf & " partitadoppia.IDContatto, "
        sql = sql & vbCrLf & " partitadoppia.IDValuta, "
        sql = sql & vbCrLf & " partitadoppia.IDsedecompetenza, "
        sql = sql & vbCrLf & " partitadoppia.IDsedeamm, "
        sql = sql & vbCrLf & " partitadoppia.IdProgettorendiconto "
        ' Groups whose currency and euro sums are both zero are dropped, so only open balances
        ' reach the work table.
        sql = sql & vbCrLf & " having (SUM(partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi) <>0  "
        sql = sql & vbCrLf & " or SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi)<>0)"

        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        ' saldi
        On Error Resume Next
        Close_rrcd()
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' The work table is emptied after the source query is opened and before rrcd1 opens it for
        ' appending.
        EseguiSqlComm("delete from " & NomeTabella)

        rrcd1.Open(NomeTabella, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            ' Moving to the last record makes RecordCount reliable for the step size. For example,
            ' 4 records and Maximum 100 give PassiBarra 25.
            rrcd0.MoveLast()
            PassiBarra = ProgressBar1.Maximum / rrcd0.RecordCount
            PosizioneBarra = 0
            rrcd0.MoveFirst()
        Else
            ' With no open balances, the grid is reloaded as empty and the method stops.
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Ridimensiona()
            Close_rrcd()
            Exit Sub
        End If
        Do Until rrcd0.EOF = True
            With rrcd1
                .AddNew()
                ' Every field starts at 0, so the amount pair not filled below stays 0 instead of
                ' null.
                .Fields("IdGruppo").Value = 0
                .Fields("idconto").Value = 0
                .Fields("idContatto").Value = 0
                .Fields("IdValuta").Value = 0
                .Fields("importodepositi").Value = 0
                .Fields("importoprelievi").Value = 0
                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = 0
                .Fields("DValuta").Value = 0
                .Fields("AValuta").Value = 0
                .Fields("Saldo").Value = 0
                .Fields("SaldoPr").Value = 0
                .Fields("idprogetto").Value = 0
                .Fields("Spunta").Value = 0
                .Fields("idprogettorendiconto").Value = 0
                .Fields("IdSedeCompetenza").Value = 0
                .Fields("IdSedeAmm").Value = 0

                .Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
                .Fields("idconto").Value = rrcd0.Fields("idconto").Value
                .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
                .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                ' Work rows are stamped with project 10000001, while the report project keeps the
                ' source value.
                .Fields("idprogetto").Value = 10000001
                .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
                .Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
                .Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
                .Fields("Badge").Value = rrcd0.Fields("Badge").Value

                ' The sign picks the side. saldoValuta -120 gives importoprelievi 120, and a zero
                ' balance takes the else branch, leaving both sides 0.
                If rrcd0.Fields("saldoValuta").Value > 0 Then
                    .Fields("importodepositi").Value = rrcd0.Fields("saldoValuta").Value
                Else
                    .Fields("importoprelievi").Value = rrcd0.Fields("saldoValuta").Value * (-1)
                End If


                If rrcd0.Fields("saldoeuro").Value > 0 Then
                    .Fields("eurodepositi").Value = rrcd0.Fields("saldoeuro").Value
                Else
                    .Fields("europrelievi").Value = rrcd0.Fields("saldoeuro").Value * (-1)
                End If
                If rrcd0.Fields("DValuta").Value > 0 Then
                    .Fields("DValuta").Value = rrcd0.Fields("DValuta").Value
                Else
                    .Fields("AValuta").Value = rrcd0.Fields("DValuta").Value * (-1)
                End If

                .Fields("Saldo").Value = rrcd0.Fields("saldo").Value
                .Fields("SaldoPr").Value = rrcd0.Fields("saldoPr").Value

                .Update()
            End With
            If (PosizioneBarra + PassiBarra) < ProgressBar1.Maximum Then
                PosizioneBarra = PosizioneBarra + PassiBarra
            Else
                PosizioneBarra = 0
            End If
            ProgressBar1.Value = PosizioneBarra
            rrcd0.MoveNext()

        Loop
        Close_rrcd()
        ProgressBar1.Visible = False

        ' Null contacts become 0.
        sql = "update  " & NomeTabella & " set idcontatto = 0 where"
        sql = sql & vbCrLf & " idcontatto is null "
        EseguiSqlComm(sql)

        ' Removes rows whose four amounts are all zero. Work rows left by CaricaChiusure always
        ' carry at least one open amount.
        sql = "delete from " & NomeTabella & " where"
        sql = sql & vbCrLf & " importodepositi = 0 "
        sql = sql & vbCrLf & " and importoprelievi = 0"
        sql = sql & vbCrLf & " and eurodepositi = 0"
        sql = sql & vbCrLf & " and europrelievi = 0"
        EseguiSqlComm(sql)

        Ridimensiona()
        CalcolaTotali()

        Me.Cursor = System.Windows.Forms.Cursors.Default

        Resume Next

    End Sub

    ''' <summary>
    ''' Set False by a header click, after which Ridimensiona stops adding ORDER BY.
    ''' </summary>
    Dim S_ordina As Boolean = True
    ''' <summary>
    ''' Remembers the clicked cell. For the four amount columns it opens TextBox1 preloaded with the
    ''' cell value. Any other column hides and resets the editor.
    ''' </summary>
    Private Sub DataGrid1_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGrid1.CellClick
        Dim Colonna As String
        ' Ritorna la colonna & riga selezionata
        y = DataGrid1.CurrentCellAddress.Y
        x = DataGrid1.CurrentCellAddress.X

        On Error Resume Next
        If e.ColumnIndex = -1 Then Exit Sub
        Colonna = DataGrid1.Columns(e.ColumnIndex).Name
        If LCase(Colonna) <> "eurodepositi" And LCase(Colonna) <> "europrelievi" And LCase(Colonna) <> "importodepositi" And LCase(Colonna) <> "importoprelievi" Then
            With TextBox1
                .Text = "0"
                .Visible = False
            End With
            Label12.Visible = False
            Exit Sub
        End If
        With TextBox1
            .Text = DataGrid1.CurrentCell.Value
            .Visible = True
            Label12.Visible = True
            .Focus()
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Enter or Tab commits the editor. A numeric value is normalised by ControllaVirgola and
    ''' written to cell (y, x). The four amount cells of the current row are then saved to the work
    ''' row with the same IdTransazione. Non-numeric text leaves the cell unchanged but still saves
    ''' and closes the editor.
    ''' </summary>
    Private Sub TextBox1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim Stringa As String
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNumeric(TextBox1.Text) Then
                Stringa = TextBox1.Text
                ControllaVirgola(Stringa)
                TextBox1.Text = FormatNumber(Stringa, 2)
                DataGrid1.Rows(y).Cells(x).Value = Stringa
            End If
            On Error Resume Next
            TblInput = "SELECT * from " & NomeTabella & " where idtransazione  = " & DataGrid1.Rows(y).Cells("IdTransazione").Value
            With rrcd1
                .Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If Not rrcd1.EOF Then
                    .Fields("importodepositi").Value = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("importodepositi").Value
                    .Fields("importoprelievi").Value = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("importoprelievi").Value
                    .Fields("eurodepositi").Value = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("eurodepositi").Value
                    .Fields("europrelievi").Value = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("europrelievi").Value
                    Cn_rrcd1Update(rrcd1)
                End If
                .Close()
            End With
            With TextBox1
                .Text = "0"
                .Visible = False
            End With
            Label12.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Choosing a contact sets Id_Badge and derives the new badge N_Badge with F_Badge. It appends
    ''' the badge and company name to the description, so each new choice adds more text.
    ''' </summary>
    Private Sub DataCombo3_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo3.SelectionChangeCommitted
        If DataCombo3.SelectedValue Is Nothing Then Exit Sub
        Id_Badge = DataCombo3.SelectedValue
        DataCombo3.Text = DataCombo3.GetItemText(DataCombo3.SelectedItem)
        If Not IsNt(Id_Badge) Then
            Descrizione.Text = Descrizione.Text & F_Badge(Id_Badge) & " " & CaricaValore("contatti", "nomesocietà", "idcontatto", Id_Badge)
            DataCombo3.Text = F_Badge(Id_Badge) & " " & CaricaValore("contatti", "nomesocietà", "idcontatto", Id_Badge)
            N_Badge = F_Badge(Id_Badge)
        End If
        Command8.Focus()
        
    End Sub

    ''' <summary>
    ''' On focus the combo shows the name and badge of the stored Id_Badge, fully selected for
    ''' retyping.
    ''' </summary>
    Private Sub DataCombo3_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DataCombo3.Enter

        With DataCombo3
            .Text = CaricaValore("contatti", "NomeSocietà  + ' ' + Badge ", "idcontatto", Id_Badge)
            .Select(0, Len(.Text))
        End With

    End Sub

    ''' <summary>
    ''' Enter re-derives N_Badge from the stored Id_Badge, regardless of any text typed, then moves
    ''' to the account combo.
    ''' </summary>
    Private Sub DataCombo3_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo3.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then

            DataCombo3.Text = F_Badge(Id_Badge) & " " & CaricaValore("contatti", "nomesocietà", "idcontatto", Id_Badge)
            N_Badge = F_Badge(Id_Badge)
            DataCombo2.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Delete without Shift clears the chosen badge. F8 reloads the list filtered by the typed
    ''' text, then shows the current selection again.
    ''' </summary>
    Private Sub DataCombo3_KeyUp(eventSender As Object, eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo3.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
            Id_Badge = 0
            DataCombo3.Text = ""
            N_Badge = ""
        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then


            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " From contatti "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " nomesocietà like '%" & Controlla_Likestringa(DataCombo3.Text) & "%' "
            sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa(DataCombo3.Text) & "%' "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            CaricaCB(DataCombo3, sql, "nomesocietà", "idcontatto")

            On Error Resume Next
            DataCombo3.Text = F_Badge(Id_Badge) & " " & CaricaValore("contatti", "nomesocietà", "idcontatto", Id_Badge)
        End If
    End Sub

    ''' <summary>
    ''' After any header click, reloads keep the grid's unsorted query order.
    ''' </summary>
    Private Sub DataGrid1_ColumnHeaderMouseClick(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGrid1.ColumnHeaderMouseClick
        S_ordina = False
    End Sub
    ''' <summary>
    ''' Sets the labels for Id_LinguaClient, with Italian for any other code. It also overwrites
    ''' Descrizione, so it runs at Load before the user types a description.
    ''' </summary>
    Private Sub TraduciFormChiusuraPatrimonialiBadge()
        On Error Resume Next
        ' Select Case
        Select Case Id_LinguaClient
            Case "EN"
                Descrizione.Text = "Closing BADGE"
                Label1.Text = "Rec. Date"
                Label12.Text = "Amount"
                Label2.Text = "Description"
                Label21.Text = "Closing BADGE"
                Label4.Text = "Balance projects"
                Label5.Text = "Account"
                Label6.Text = "Use P and L C/Account"
                Label7.Text = "Date"
                Label8.Text = "New BADGE"
                Label9.Text = "Last Rcd. Number"
            Case "ES"
                Descrizione.Text = "Encerramento BADGE"
                Label1.Text = "Fecha Rec."
                Label12.Text = "Importe"
                Label2.Text = "Descripción"
                Label21.Text = "Encerramento BADGE"
                Label4.Text = "Balance Proyectos"
                Label5.Text = "Cuenta"
                Label6.Text = "Utilice C/transitoria Económico"
                Label7.Text = "Fecha"
                Label8.Text = "Nueva BADGE"
                Label9.Text = "Último Número de inscripción."
            Case "PO"
                Descrizione.Text = "Cierre BADGE"
                Label1.Text = "Data Rec."
                Label12.Text = "Valor"
                Label2.Text = "Descrição"
                Label21.Text = "Cierre BADGE"
                Label4.Text = "Saldo projetos"
                Label5.Text = "Conta"
                Label6.Text = "Use C/transitória Economic"
                Label7.Text = "Data"
                Label8.Text = "Novo BADGE"
                Label9.Text = "Último Número Reg."
            Case "FR"
                Descrizione.Text = "Clôture de BADGE"
                Label1.Text = "Date de Rec."
                Label12.Text = "Montant"
                Label2.Text = "Description"
                Label21.Text = "Clôture de BADGE"
                Label4.Text = "Solde Projets"
                Label5.Text = "Compte"
                Label6.Text = "Utilisez C/transitoire économique"
                Label7.Text = "Date"
                Label8.Text = "Nouveau BADGE"
                Label9.Text = "Dernière Nombre Reg."
            Case Else
                Descrizione.Text = "Chiusura BADGE"
                Label1.Text = "Data Reg."
                Label12.Text = "Importo"
                Label2.Text = "Descrizione"
                Label21.Text = "Chiusura BADGE"
                Label4.Text = "Saldo progetti"
                Label5.Text = "Conto"
                Label6.Text = "Usa C/transitorio Economico"
                Label7.Text = "Data"
                Label8.Text = "Nuovo BADGE"
                Label9.Text = "Ultimo Numero Reg."
        End Select
    End Sub
End Class
