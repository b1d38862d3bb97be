Option Strict Off
Option Explicit On
Imports ADODB
Partial Friend Class Gestione_budget
	Inherits System.Windows.Forms.Form
	
	Private Sub DataGrid1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyDown
		'UPGRADE_WARNING: Couldn't resolve default property of object KeycCodeConstants.vbKeyDown. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		'UPGRADE_WARNING: Couldn't resolve default property of object KeycCodeConstants.vbShiftMask. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		'UPGRADE_WARNING: Couldn't resolve default property of object KeycCodeConstants.vbKeyUp. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		
		On Error Resume Next
		If IsNothing.IsNt(DataGrid1.Rows.Count) Then Exit Sub
		'non finisce
		On Error Resume Next
		' The scroll position and current row are kept in form fields before the grid is touched.
		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = DataGrid1.CurrentRow.Index
		
		
		If IsNothing.IsNt(revisione) Then
			revisione.Text = CStr(0)
		End If
		
		
        ' 40 is the Down arrow key and 38 is the Up arrow key. With Shift held, totals are not
        ' recomputed.
        If e.KeyCode = 40 And Not e.Shift Then
            If IsNothing.IsNt(DataGrid1.Rows.Count) = False Then
                If IsNothing.IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value) = False Then
                    Calcola_totali()
                    Visualizza()
                    On Error Resume Next
                End If
            End If
        End If
		'non ha la costante
        If e.KeyCode = 38 And Not e.Shift Then
            'su
            If IsNothing.IsNt(DataGrid1.Rows.Count) = False Then
                'tolgo il selezionato al primo
                DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
                ' Row 0 is deselected as well as the first displayed row.
                DataGrid1.Rows(0).Selected = False
                'se la cella corrente ha un valore
                If IsNothing.IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value) = False Then
                    Calcola_totali()
                    Visualizza()
                End If
                On Error Resume Next
            End If
        End If
		
		Exit Sub
		
ControllaErrore: 
		MsgBox(Err.Description)
		
		Resume Next
	End Sub
	
	'UPGRADE_WARNING: Event BudgetApproved.KeyUp may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub BudgetApproved_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles BudgetApproved.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		' Modifier keys sit above the low 16 bits of KeyData, so this yields 0 for a bare key.
		' Shift+F3 is &H10072, giving 1; Ctrl gives 2 and Alt gives 4. Only a plain F3 converts.
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		
		'UPGRADE_WARNING: Couldn't resolve default property of object KeycCodeConstants.vbKeyF3. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		
		If BudgetApproved.ReadOnly Then Exit Sub
		
		On Error Resume Next
		If KeyCode = System.Windows.Forms.Keys.F3 And Shift = 0 Then
			If Not IsNumeric(RateOfExchange.Text) Then Exit Sub
			If Not IsNumeric(BudgetApproved.Text) Then Exit Sub
			
			Me.Cursor = System.Windows.Forms.Cursors.AppStarting
			Dim TassoCambio As Decimal
			Me.Cursor = System.Windows.Forms.Cursors.Default
            TassoCambio = CType(RateOfExchange.Text, Decimal)
            ' The amount is divided by the rate and shown with two decimals. For example, 1000 at
            ' a rate of 1,25 shows as 800,00. A second F3 divides the shown value again.
            BudgetApproved.Text = FormatNumber((CDbl(BudgetApproved.Text) / TassoCambio), 2)
			' The converted value shown is the one saved.
			Salvataggio("BudgetProposal", (BudgetApproved.Text))
			' The whole text is selected so the next typing replaces the converted value.
			BudgetApproved.SelectionStart = 0
			BudgetApproved.SelectionLength = Len(BudgetApproved.Text)
			
		End If
	End Sub
	
	'UPGRADE_WARNING: Event Budget_1_1.KeyUp may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub Budget_1_1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Budget_1_1.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		
		'UPGRADE_WARNING: Couldn't resolve default property of object KeycCodeConstants.vbKeyF3. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		
        If Budget_1_1.ReadOnly = True Then Exit Sub

        On Error Resume Next
        If KeyCode = System.Windows.Forms.Keys.F3 And Shift = 0 Then
            If IsNumeric(RateOfExchange.Text) = False Then Exit Sub
            If IsNumeric(Budget_1_1.Text) = False Then Exit Sub

            Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            Dim TassoCambio As Decimal

            Me.Cursor = System.Windows.Forms.Cursors.Default
            TassoCambio = CType(RateOfExchange.Text, Decimal)
			
            ' Here the conversion happens first, so the converted two-decimal value is what gets
            ' saved.
            Budget_1_1.Text = FormatNumber((CDbl(Budget_1_1.Text) / TassoCambio), 2)
			
            Budget_1_1.SelectionStart = 0
            Budget_1_1.SelectionLength = Len(Budget_1_1.Text)

            Salvataggio("expenses_1_1", (Budget_1_1.Text))

        End If
    End Sub
	
	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
		
		On Error Resume Next
		' Nothing is deleted unless the user answers Yes.
		If MsgBox(S_SicuroCancella, MsgBoxStyle.Question Or MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Exit Sub
		
		If IsNothing.IsNt(DataGrid1.Rows.Count) Then Exit Sub
		
		On Error Resume Next
		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = DataGrid1.CurrentRow.Index
		
		If IsNothing.IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("id").Value) Then Exit Sub
		
		' Only the row with this id is removed from the per-PC revision table. The grid layout and
		' totals are rebuilt afterwards so they reflect the deletion.
		TblInput = " delete  from TmpRevision" & NomePc & " where id = " & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("id").Value
        EseguiSqlComm(TblInput)
		
		Ridimensiona()
		On Error Resume Next
		Calcola_totali()
	End Sub
	
	Private Sub Gestione_budget_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
		
		On Error Resume Next
        ' The grid keeps a 29-pixel margin within the form width.
        Me.DataGrid1.Width = Me.Width - 29

		Label25.Width = Me.Width
		' The label is pinned to the top-left corner and stretched to the form width. Its height
		' is left unchanged because Height is not among the bounds set.
		Label25.SetBounds(0, 0, Me.Width, 0, System.Windows.Forms.BoundsSpecified.X Or System.Windows.Forms.BoundsSpecified.Y Or System.Windows.Forms.BoundsSpecified.Width)
		
    End Sub
	
    Private Sub CaricaCambio()
        Dim Data As Date
		
        'identificazione della valuta in base alla progetto attuale
        C_Valuta = F_ValutaReport(C_Progetto)

		
        ' aggiunta controllo errore
        On Error Resume Next
		
        'popola ComboBox Valuta
        sql = "SELECT " _
                       & vbCrLf & " valute.Id as idValuta, " _
                       & vbCrLf & " valute.Descrizione, " _
                       & vbCrLf & " progetti.ID" _
                       & vbCrLf & " FROM " _
                       & vbCrLf & " progetti INNER JOIN valute " _
                       & vbCrLf & " ON valute.Id = progetti.IdValutaReport" _
                       & vbCrLf & " where progetti.id = " & C_Progetto _
                       & vbCrLf & " GROUP BY valute.Id, " _
                       & vbCrLf & " valute.Descrizione, " _
                       & vbCrLf & " progetti.ID" _
                       & vbCrLf & " order by valute.Descrizione"
		
        ' The one rrcd1 recordset is reused for every query, so each Open must be matched by a
        ' Close before the next.
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Combo4.Items.Clear()
		
        'UPGRADE_WARNING: Couldn't resolve default property of object rrcd1.EOF. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        On Error Resume Next
        While rrcd1.EOF <> True
            'UPGRADE_WARNING: Couldn't resolve default property of object rrcd1.Fields(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            With Combo4
                ' The query filters on a single project, so this normally adds one currency. The
                ' combo text ends on the last row read.
                .Items.Add(rrcd1.Fields(1).Value)
                'UPGRADE_WARNING: Couldn't resolve default property of object rrcd1.Fields(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                .Text = rrcd1.Fields(1).Value
            End With
            rrcd1.MoveNext()
        End While
		rrcd1.Close()
		
        'visualizzazione valuta del paese OP nella ComboBox sarà abbinata al progetto dal campo IDValutaReport della tabella progetti
        'ed attraverso C_Progetto della tabella paesi sarà presa l'identificazione della valuta in base alla progetto attuale
        'se non trova il valore prende l'ultimo
        Combo4.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
		
        ' When no report currency is found, the window falls back to currency id 1001, shown as
        ' Euro.
        If IsNothing.IsNt(C_Valuta) Then
            Combo4.Text = "Euro"
            C_Valuta = 1001
        End If
		
		'dobbiamo riportare il RateOfExchange corretto
		'considerando che può non essere aggiornato
		'e che possono essersi aggiunte nuove  saras alla scadenza precedente
		
        If C_Valuta = 1001 Then
            ' This literal uses a comma as the decimal sign. The test further down compares
            ' against the same text, so both must stay alike.
            RateOfExchange.Text = "1,0000"
            Exit Sub
        End If
		
        'se non è euro verifichiamo la data di inizio progetto
        'verifichiamo se il progetto abbia il rate impostato...
		
        sql = "Select " _
           & vbCrLf & " TassoBudget " _
           & vbCrLf & " from progettitermine" _
           & vbCrLf & " where " _
           & vbCrLf & " id = " & C_Progetto
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd1.EOF = False Then
            'UPGRADE_WARNING: Couldn't resolve default property of object rrcd1.Fields(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            'UPGRADE_WARNING: Couldn't resolve default property of object rrcd1.Fields(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            RateOfExchange.Text = FormatNumber(rrcd1.Fields("TassoBudget").Value, 4)
        End If
        rrcd1.Close()
		
        C_Valuta = F_ValutaReport(C_Progetto)
        'se il tasso è diverso in campo si prende, altrimenti aggiorno quello del db da Cambi
		
        If RateOfExchange.Text <> "1,0000" And IsNothing.IsNt(RateOfExchange.Text) = False Then Exit Sub
		
        'se non è impostato
        'imposto la data da prendere cambio il 1° del mese
		
        ' aggiunta controllo errore
        On Error GoTo ControllaErrore
        sql = "select * from progetti where id = " & C_Progetto
		
        ' aggiunta apertura recordset
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		
        'UPGRADE_WARNING: Couldn't resolve default property of object rrcd1.Fields(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        Data = DateSerial(Year(rrcd1.Fields("iddatestart").Value), Month(rrcd1.Fields("iddatestart").Value), 1)
		
        ' aggiunta chiusura recordset
        rrcd1.Close()
		
        'verifichiamo conformità tasso attuale
		'UPGRADE_WARNING: Couldn't resolve default property of object StringaData(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		
        sql = "Select " _
           & vbCrLf & " tasso " _
           & vbCrLf & " from "
        ' F_UsaUic decides which exchange table supplies the monthly rate.
        If F_UsaUic() Then
            sql = sql & vbCrLf & " CambiUIC  "
        Else
            sql = sql & vbCrLf & " CambiInfoEuro  "
        End If

           sql = sql & vbCrLf & " where " _
           & vbCrLf & " isoValuta like '" & Replace(LCase(Combo4.Text), "'", "''") & "'" _
           & vbCrLf & " and " _
           & vbCrLf & " inizio = " & StringaData(Data)
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' When no rate exists for that month, the field keeps its earlier value.
        If rrcd1.EOF = False Then
            'UPGRADE_WARNING: Couldn't resolve default property of object rrcd1.Fields(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            'UPGRADE_WARNING: Couldn't resolve default property of object rrcd1.Fields(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            RateOfExchange.Text = FormatNumber(rrcd1.Fields("Tasso").Value, 4)
        End If
        rrcd1.Close()
		
        Exit Sub
		
ControllaErrore: 
		MsgBox(Err.Description)
		
		Resume Next
		
    End Sub
	
	Private Sub Gestione_budget_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		TraduciFormGestione_budget()
		
        On Error Resume Next
        ' Every query below filters on C_Progetto, so it must be set before any of them.
        C_Progetto = Id_Progetto

        'identificazione della valuta in base alla progetto attuale
		
        C_Valuta = F_ValutaReport(C_Progetto)

		revisione.Text = CType(Seleziona_revisione(C_Progetto), String)
		
		
        On Error Resume Next

        sql = "select * from progettitermine  "
        sql = sql & vbCrLf & "  where id = " & C_Progetto
        ' The rate read here may be replaced when CaricaCambio runs below.
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd1.EOF = False Then
            'UPGRADE_WARNING: Couldn't resolve default property of object rrcd1.Fields(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            RateOfExchange.Text = FormatNumber(rrcd1.Fields("TassoBudget").Value, 4)
        End If
        rrcd1.Close()
        'UPGRADE_WARNING: Couldn't resolve default property of object F_QuotaOng(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        QOng.Text = FormatNumber(F_QuotaOng(C_Progetto), 2)
        'UPGRADE_WARNING: Couldn't resolve default property of object F_QuotaTerzi(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        QPLocale.Text = FormatNumber(F_QuotaTerzi(C_Progetto), 2)

        'UPGRADE_WARNING: Couldn't resolve default property of object F_ValutaReport(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        C_Valuta = F_ValutaReport(C_Progetto)
        ' The rate must be settled before the deadlines and totals are loaded after it.
        CaricaCambio()
		
		Leggi_Scadenze()
		Ridimensiona()
		Calcola_totali()
	End Sub
End Class
