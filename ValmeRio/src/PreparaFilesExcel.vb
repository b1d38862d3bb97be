' Builds, for one project and one year, a per-account table of budget against spending, then hands
' a file name to Crea_Excel. Choosing a project sets the shared Id_Progetto. Pressing Enter in the
' year box recreates the PreparaStampaLoco view over partitadoppia and then runs Carica_Budget,
' which rebuilds TabellaRiepilogoProgetti from scratch. Carica_Budget first merges each budget
' activity row through Aggiorna_Budget_Conto and then each grouped expense row through
' Aggiorna_Spese_Conto, fills nulls with defaults and derives the residual, future and balance
' columns. rrcd0 walks the source rows while rrcd1 holds the one summary row that both helper
' methods write to.
Option Strict Off
Option Explicit On
Imports ADODB
Friend Class PreparaFilesExcel
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' These three are zeroed in the Load handler.
	''' </summary>
	Dim C_idgruppo1 As Double
	Dim C_idgruppo2 As Double
	Dim C_idgruppo3 As Double
	Dim C_Sede As Double
	''' <summary>
	''' Progress state shared by the passes of Carica_Budget. Passi starts as a record count and is
	''' then turned into the step added per record. Passo_attuale is the running bar position,
	''' capped at ProgressBar1.Maximum.
	''' </summary>
	Dim Passo_attuale As Double
	Dim Passi As Double
	Dim C_cash As Double
	Dim C_bank As Double
	Dim C_pcontribution As Double

	Private Sub DcProgetto_SelectionChangeCommitted(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.SelectionChangeCommitted
		' A commit with no bound value leaves Id_Progetto as it was.
		If Me.DcProgetto.SelectedValue Is Nothing Then
			Exit Sub
		End If
		' Id_Progetto is shared outside this form; Carica_Budget, the year box and the export
		' button all read it.
		Id_Progetto = DcProgetto.SelectedValue
		' Sets the visible text to the display text of the chosen item, so the box shows the title
		' even when it was reached by filtering.
		DcProgetto.Text = Me.DcProgetto.GetItemText(Me.DcProgetto.SelectedItem)
        anno.Focus()
    End Sub

	''' <summary>
	''' Enter (13) or Tab (9) moves on to the year box only once a project id is set; while none is
	''' set these keys do nothing here.
	''' </summary>
	Private Sub DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress
		If Asc(eventArgs.KeyChar) = 13 Or Asc(eventArgs.KeyChar) = 9 Then
			If Not IsNothing.IsNt(Id_Progetto) Then
                anno.Focus()
            End If
		End If
	End Sub

	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		Me.Close()
	End Sub

	''' <summary>
	''' Delete, F8 and F9 act only without Shift; eventArgs.Shift is a Boolean, so comparing it with
	''' 0 tests for False.
	''' </summary>
	Private Sub DcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto.KeyUp
        ' Delete sets the chosen id to 0 but leaves the typed text in the box.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
            Id_Progetto = 0
        End If
        ' F8 reloads the list with the open projects (chiuso 0 or null) whose short title contains
        ' the typed text.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve from progetti"
            ' The base query has no where clause, so the Else branch adds ' where ' and jumps to
            ' sx, skipping the ' and ' joiner. The joiner is reached only when a where is already
            ' present.
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo sx
            End If
            sql = sql & vbCrLf & " and "
sx:
            ' The typed text goes through Controlla_Likestringa and is placed between % wildcards.
            ' For example, typing acqua yields titolobreve like '%acqua%'.
            sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(DcProgetto.Text) & "%' "
            sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
            CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            ' From here on errors are skipped, so a failed title lookup for Id_Progetto does not
            ' stop the key handling.
            On Error Resume Next
            ' After the reload the box shows the title of the previously chosen id, selected in
            ' full so that typing replaces it.
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", Id_Progetto)
            With DcProgetto
                .Select(0, Len(.Text))
            End With
        End If
        ' F9 reloads every project, closed ones included, with no text filter.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve from progetti"
            sql = sql & vbCrLf & "    order by titolobreve"
            CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            On Error Resume Next
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", Id_Progetto)
            With DcProgetto
                .Select(0, Len(.Text))
            End With
        End If
    End Sub

	Private Sub PreparaFilesExcel_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

		' The labels are translated before the list loads; this also puts a prompt into TxtTesto.
		TraduciFormPreparaFilesExcel()

		On Error Resume Next
		C_idgruppo1 = 0
		C_idgruppo2 = 0
		C_idgruppo3 = 0

		' The first list holds only open projects sorted by short title; F9 is the way to see
		' closed ones.
		sql = "Select id,titolobreve from progetti  where chiuso=0 or chiuso is null  order by titolobreve"
		CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
		On Error Resume Next

	End Sub

	Private Sub PreparaFilesExcel_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		' Errors from Back_Form are ignored, so closing always completes.
		On Error Resume Next
		Back_Form()
	End Sub

	Private Sub TxtTesto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtTesto.Enter

		' Each time the name box gains focus, its text becomes a proposed name: Contabilità, then
		' the trimmed project title, then the year, with no separators. For example, title Pozzi
		' and year 2024 give ContabilitàPozzi2024. The name is then selected so typing overwrites
		' it.
		TxtTesto.Text = "Contabilità" & Trim(DcProgetto.Text) & anno.Text
		With TxtTesto
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub TxtTesto_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TxtTesto.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

		' Enter or Tab moves focus to the export button.
		If KeyAscii = 13 Or KeyAscii = 9 Then
            CmdExp.Focus()
        End If

		' KeyAscii is not changed above, so the same character is handed back; Handled is set only
		' for a zero code.
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	''' <summary>
	''' Adds one grouped expense row of rrcd0 to the current summary row in rrcd1. The net amount is
	''' dare minus avere, filed by the year of DataInizio against anno.Text: earlier years go to
	''' SpesoPrecedente, later ones to SpesoFuturo, and the chosen year to SpesoAnno and to the
	''' Speso column of that month. For example, dare 500, avere 120 and a DataInizio of 15 March
	''' with anno 2024 add 380 to SpesoAnno and to Speso3. The caller positions rrcd1 and calls
	''' Update afterwards.
	''' </summary>
	Private Sub Aggiorna_Spese_Conto()
        rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
        ' idprogetto is taken from Progetto_Collegato for the account and is overwritten on every
        ' merge.
        rrcd1.Fields("idprogetto").Value = Progetto_Collegato(rrcd0.Fields("idconto").Value)
        Dim d As Date = rrcd0.Fields("DataInizio").Value
        ' Option Strict Off lets anno.Text convert to a number for these comparisons, so for a
        ' numeric year exactly one of the three branches applies.
        If Year(d) < anno.Text Then
            rrcd1.Fields("SpesoPrecedente").Value = rrcd1.Fields("SpesoPrecedente").Value + (rrcd0.Fields("dare").Value - rrcd0.Fields("avere").Value)
        End If
        If Year(d) > anno.Text Then
            rrcd1.Fields("SpesoFuturo").Value = rrcd1.Fields("SpesoFuturo").Value + (rrcd0.Fields("dare").Value - rrcd0.Fields("avere").Value)
        End If
        If Year(d) = anno.Text Then
            rrcd1.Fields("SpesoAnno").Value = rrcd1.Fields("SpesoAnno").Value + (rrcd0.Fields("dare").Value - rrcd0.Fields("avere").Value)
            ' Only the chosen year is split by month; the month of DataInizio picks one of Speso1
            ' to Speso12.
            Select Case Month(d)
                Case 1
                    rrcd1.Fields("Speso1").Value = rrcd1.Fields("Speso1").Value + (rrcd0.Fields("dare").Value - rrcd0.Fields("avere").Value)
                Case 2
                    rrcd1.Fields("Speso2").Value = rrcd1.Fields("Speso2").Value + (rrcd0.Fields("dare").Value - rrcd0.Fields("avere").Value)
                Case 3
                    rrcd1.Fields("Speso3").Value = rrcd1.Fields("Speso3").Value + (rrcd0.Fields("dare").Value - rrcd0.Fields("avere").Value)
                Case 4
                    rrcd1.Fields("Speso4").Value = rrcd1.Fields("Speso4").Value + (rrcd0.Fields("dare").Value - rrcd0.Fields("avere").Value)
                Case 5
                    rrcd1.Fields("Speso5").Value = rrcd1.Fields("Speso5").Value + (rrcd0.Fields("dare").Value - rrcd0.Fields("avere").Value)
                Case 6
                    rrcd1.Fields("Speso6").Value = rrcd1.Fields("Speso6").Value + (rrcd0.Fields("dare").Value - rrcd0.Fields("avere").Value)
                Case 7
                    rrcd1.Fields("Speso7").Value = rrcd1.Fields("Speso7").Value + (rrcd0.Fields("dare").Value - rrcd0.Fields("avere").Value)
                Case 8
                    rrcd1.Fields("Speso8").Value = rrcd1.Fields("Speso8").Value + (rrcd0.Fields("dare").Value - rrcd0.Fields("avere").Value)
                Case 9
                    rrcd1.Fields("Speso9").Value = rrcd1.Fields("Speso9").Value + (rrcd0.Fields("dare").Value - rrcd0.Fields("avere").Value)
                Case 10
                    rrcd1.Fields("Speso10").Value = rrcd1.Fields("Speso10").Value + (rrcd0.Fields("dare").Value - rrcd0.Fields("avere").Value)
                Case 11
                    rrcd1.Fields("Speso11").Value = rrcd1.Fields("Speso11").Value + (rrcd0.Fields("dare").Value - rrcd0.Fields("avere").Value)
                Case 12
                    rrcd1.Fields("Speso12").Value = rrcd1.Fields("Speso12").Value + (rrcd0.Fields("dare").Value - rrcd0.Fields("avere").Value)
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Merges one budget activity row of rrcd0 into the current summary row of rrcd1. It zeroes the
    ''' numeric columns that IsNothing.isnt flags, copies the descriptive columns, adds the
    ''' quantities and spreads the activity amount over its months. Several source rows can land on
    ''' one summary row: amounts and quantities then add up, while descriptive fields and prices
    ''' take the values of the last row merged. The caller positions rrcd1 and calls Update.
    ''' </summary>
    Private Sub Aggiorna_Budget_Conto()

        ' Zero-filling must come before the additions below, because a row created by AddNew
        ' starts with these nullable columns empty.
        If IsNothing.isnt(rrcd1.Fields("BudgetPrecedente").Value) Then rrcd1.Fields("BudgetPrecedente").Value = 0
		If IsNothing.isnt(rrcd1.Fields("SpesoPrecedente").Value) Then rrcd1.Fields("SpesoPrecedente").Value = 0
		If IsNothing.isnt(rrcd1.Fields("DonorPrecedente").Value) Then rrcd1.Fields("DonorPrecedente").Value = 0
		If IsNothing.isnt(rrcd1.Fields("OngPrecedente").Value) Then rrcd1.Fields("OngPrecedente").Value = 0
		If IsNothing.isnt(rrcd1.Fields("PartnersPrecedente").Value) Then rrcd1.Fields("PartnersPrecedente").Value = 0
		If IsNothing.isnt(rrcd1.Fields("BudgetAnno").Value) Then rrcd1.Fields("BudgetAnno").Value = 0
		If IsNothing.isnt(rrcd1.Fields("SpesoAnno").Value) Then rrcd1.Fields("SpesoAnno").Value = 0
		If IsNothing.isnt(rrcd1.Fields("BudgetAnnoDonor").Value) Then rrcd1.Fields("BudgetAnnoDonor").Value = 0
		If IsNothing.isnt(rrcd1.Fields("BudgetAnnoOng").Value) Then rrcd1.Fields("BudgetAnnoOng").Value = 0
		If IsNothing.isnt(rrcd1.Fields("BudgetAnnoPartners").Value) Then rrcd1.Fields("BudgetAnnoPartners").Value = 0
		If IsNothing.isnt(rrcd1.Fields("SpesoResiduo").Value) Then rrcd1.Fields("SpesoResiduo").Value = 0
		If IsNothing.isnt(rrcd1.Fields("SaldoFin").Value) Then rrcd1.Fields("SaldoFin").Value = 0
		If IsNothing.isnt(rrcd1.Fields("Budget1").Value) Then rrcd1.Fields("Budget1").Value = 0
		If IsNothing.isnt(rrcd1.Fields("Budget2").Value) Then rrcd1.Fields("Budget2").Value = 0
		If IsNothing.isnt(rrcd1.Fields("Budget3").Value) Then rrcd1.Fields("Budget3").Value = 0
		If IsNothing.isnt(rrcd1.Fields("Budget4").Value) Then rrcd1.Fields("Budget4").Value = 0
		If IsNothing.isnt(rrcd1.Fields("Budget5").Value) Then rrcd1.Fields("Budget5").Value = 0
		If IsNothing.isnt(rrcd1.Fields("Budget6").Value) Then rrcd1.Fields("Budget6").Value = 0
		If IsNothing.isnt(rrcd1.Fields("Budget7").Value) Then rrcd1.Fields("Budget7").Value = 0
		If IsNothing.isnt(rrcd1.Fields("Budget8").Value) Then rrcd1.Fields("Budget8").Value = 0
		If IsNothing.isnt(rrcd1.Fields("Budget9").Value) Then rrcd1.Fields("Budget9").Value = 0
		If IsNothing.isnt(rrcd1.Fields("Budget10").Value) Then rrcd1.Fields("Budget10").Value = 0
        If IsNothing.isnt(rrcd1.Fields("Budget11").Value) Then rrcd1.Fields("Budget11").Value = 0
        If IsNothing.isnt(rrcd1.Fields("Budget12").Value) Then rrcd1.Fields("Budget12").Value = 0
        If IsNothing.isnt(rrcd1.Fields("Speso1").Value) Then rrcd1.Fields("Speso1").Value = 0
        If IsNothing.isnt(rrcd1.Fields("Speso2").Value) Then rrcd1.Fields("Speso2").Value = 0
        If IsNothing.isnt(rrcd1.Fields("Speso3").Value) Then rrcd1.Fields("Speso3").Value = 0
        If IsNothing.isnt(rrcd1.Fields("Speso4").Value) Then rrcd1.Fields("Speso4").Value = 0
        If IsNothing.isnt(rrcd1.Fields("Speso5").Value) Then rrcd1.Fields("Speso5").Value = 0
        If IsNothing.isnt(rrcd1.Fields("Speso6").Value) Then rrcd1.Fields("Speso6").Value = 0
        If IsNothing.isnt(rrcd1.Fields("Speso7").Value) Then rrcd1.Fields("Speso7").Value = 0
        If IsNothing.isnt(rrcd1.Fields("Speso8").Value) Then rrcd1.Fields("Speso8").Value = 0
        If IsNothing.isnt(rrcd1.Fields("Speso9").Value) Then rrcd1.Fields("Speso9").Value = 0
        If IsNothing.isnt(rrcd1.Fields("Speso10").Value) Then rrcd1.Fields("Speso10").Value = 0
        If IsNothing.isnt(rrcd1.Fields("Speso11").Value) Then rrcd1.Fields("Speso11").Value = 0
        If IsNothing.isnt(rrcd1.Fields("Speso12").Value) Then rrcd1.Fields("Speso12").Value = 0
        If IsNothing.isnt(rrcd1.Fields("BudgetFuturo").Value) Then rrcd1.Fields("BudgetFuturo").Value = 0
        If IsNothing.isnt(rrcd1.Fields("BudgetFuturoDonor").Value) Then rrcd1.Fields("BudgetFuturoDonor").Value = 0
        If IsNothing.isnt(rrcd1.Fields("BudgetFuturoONG").Value) Then rrcd1.Fields("BudgetFuturoONG").Value = 0
        If IsNothing.isnt(rrcd1.Fields("BudgetFuturoPartners").Value) Then rrcd1.Fields("BudgetFuturoPartners").Value = 0
        If IsNothing.isnt(rrcd1.Fields("SpesoFuturo").Value) Then rrcd1.Fields("SpesoFuturo").Value = 0
        If IsNothing.isnt(rrcd1.Fields("QuantitaALavoro").Value) Then rrcd1.Fields("QuantitaALavoro").Value = 0
        If IsNothing.isnt(rrcd1.Fields("quantità").Value) Then rrcd1.Fields("quantità").Value = 0
        If IsNothing.isnt(rrcd1.Fields("Prezzo").Value) Then rrcd1.Fields("Prezzo").Value = 0
        If IsNothing.isnt(rrcd1.Fields("PrezzoALavoro").Value) Then rrcd1.Fields("PrezzoALavoro").Value = 0
        If IsNothing.isnt(rrcd1.Fields("IdDonor").Value) Then rrcd1.Fields("IdDonor").Value = 0
        ' Descriptive fields are copied rather than merged, so a later source row overwrites them.
        rrcd1.Fields("Attivita").Value = rrcd0.Fields("DescrizioneAttività").Value
        rrcd1.Fields("StartDate").Value = rrcd0.Fields("StartDate").Value
        rrcd1.Fields("EndDate").Value = rrcd0.Fields("EndDate").Value
        rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
        rrcd1.Fields("idRisorsa").Value = rrcd0.Fields("idRisorsa").Value
		' An empty donor in the source is stored as 0.
		If Not IsNothing.isnt(rrcd0.Fields("IdDonor").Value) Then
			rrcd1.Fields("IdDonor").Value = rrcd0.Fields("IdDonor").Value
		Else
			rrcd1.Fields("IdDonor").Value = 0
		End If
		rrcd1.Fields("idsedecompetenza").Value = rrcd0.Fields("idsedecompetenza").Value
		rrcd1.Fields("Notes").Value = rrcd0.Fields("Notes").Value
		rrcd1.Fields("Inizio").Value = rrcd0.Fields("Inizio").Value
		rrcd1.Fields("Durata").Value = rrcd0.Fields("Durata").Value
        rrcd1.Fields("UMisura").Value = rrcd0.Fields("UMisura").Value
        ' quantità and QuantitaALavoro accumulate across merged rows. Prezzo and PrezzoALavoro are
        ' copied here and then recomputed inside the month loop below.
        rrcd1.Fields("quantità").Value = rrcd1.Fields("quantità").Value + rrcd0.Fields("QuantitaBudget").Value
        rrcd1.Fields("Prezzo").Value = rrcd0.Fields("PrezzoBudget").Value
        rrcd1.Fields("IDPagamento").Value = rrcd0.Fields("IDPagamento").Value
        rrcd1.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
        rrcd1.Fields("Tasso").Value = rrcd0.Fields("Tasso").Value
        rrcd1.Fields("QuantitaALavoro").Value = rrcd1.Fields("QuantitaALavoro").Value + rrcd0.Fields("QuantitaALavoro").Value
        rrcd1.Fields("PrezzoALavoro").Value = rrcd0.Fields("PrezzoALavoro").Value
        rrcd1.Fields("idprogetto").Value = Progetto_Collegato(rrcd0.Fields("idconto").Value)
        Dim m2 As Double
        Dim m1 As Double
        ' d is a copy of StartDate rebuilt from its year, month and day, so the loop can step it
        ' month by month.
        Dim d As Date = DateSerial(Year(rrcd0.Fields("StartDate").Value), Month(rrcd0.Fields("StartDate").Value), Day(rrcd0.Fields("StartDate").Value))
        m1 = Month(d)
        ' One pass runs for each month of Durata, starting at the start month; m2 only counts
        ' passes. For example, StartDate 10 Nov 2023 with Durata 4 visits Nov 2023, Dec 2023, Jan
        ' 2024 and Feb 2024. A Durata of 0 or less runs no pass and adds no budget.
        For m2 = m1 To ((rrcd0.Fields("Durata").Value + m1) - 1)
            ' Each pass adds the whole amount QuantitaBudget × PrezzoBudget / Tasso to the bucket
            ' chosen by the year of d. For example, quantity 2, price 150 and Tasso 1.5 give 200.
            ' With the Nov 2023 start, Durata 4 and anno 2024, BudgetPrecedente gains 400 and
            ' BudgetAnno gains 400, of which 200 goes to Budget1 and 200 to Budget2.
            If Year(d) < anno.Text Then
                rrcd1.Fields("BudgetPrecedente").Value = rrcd1.Fields("BudgetPrecedente").Value + ((rrcd0.Fields("QuantitaBudget").Value * rrcd0.Fields("PrezzoBudget").Value) / rrcd0.Fields("Tasso").Value)
                ' idRisorsa splits the amount: 1 goes to the Donor column, 2 to Partners, and 3 to
                ' 6 all go to Ong. Any other value adds only to the total.
                If rrcd0.Fields("idRisorsa").Value = 1 Then
                    rrcd1.Fields("DonorPrecedente").Value = rrcd1.Fields("DonorPrecedente").Value + ((rrcd0.Fields("QuantitaBudget").Value * rrcd0.Fields("PrezzoBudget").Value) / rrcd0.Fields("Tasso").Value)
                End If
                If rrcd0.Fields("idRisorsa").Value = 2 Then
                    rrcd1.Fields("PartnersPrecedente").Value = rrcd1.Fields("PartnersPrecedente").Value + ((rrcd0.Fields("QuantitaBudget").Value * rrcd0.Fields("PrezzoBudget").Value) / rrcd0.Fields("Tasso").Value)
                End If
                If rrcd0.Fields("idRisorsa").Value = 3 Then
                    rrcd1.Fields("OngPrecedente").Value = rrcd1.Fields("OngPrecedente").Value + ((rrcd0.Fields("QuantitaBudget").Value * rrcd0.Fields("PrezzoBudget").Value) / rrcd0.Fields("Tasso").Value)
                End If
                If rrcd0.Fields("idRisorsa").Value = 4 Then
                    rrcd1.Fields("OngPrecedente").Value = rrcd1.Fields("OngPrecedente").Value + ((rrcd0.Fields("QuantitaBudget").Value * rrcd0.Fields("PrezzoBudget").Value) / rrcd0.Fields("Tasso").Value)
                End If
                If rrcd0.Fields("idRisorsa").Value = 5 Then
                    rrcd1.Fields("OngPrecedente").Value = rrcd1.Fields("OngPrecedente").Value + ((rrcd0.Fields("QuantitaBudget").Value * rrcd0.Fields("PrezzoBudget").Value) / rrcd0.Fields("Tasso").Value)
                End If
                If rrcd0.Fields("idRisorsa").Value = 6 Then
                    rrcd1.Fields("OngPrecedente").Value = rrcd1.Fields("OngPrecedente").Value + ((rrcd0.Fields("QuantitaBudget").Value * rrcd0.Fields("PrezzoBudget").Value) / rrcd0.Fields("Tasso").Value)
                End If
            End If
            ' Months after the chosen year use the same split into the BudgetFuturo columns.
            If Year(d) > anno.Text Then
                rrcd1.Fields("BudgetFuturo").Value = rrcd1.Fields("BudgetFuturo").Value + ((rrcd0.Fields("QuantitaBudget").Value * rrcd0.Fields("PrezzoBudget").Value) / rrcd0.Fields("Tasso").Value)
                If rrcd0.Fields("idRisorsa").Value = 1 Then
                    rrcd1.Fields("BudgetFuturoDonor").Value = rrcd1.Fields("BudgetFuturoDonor").Value + ((rrcd0.Fields("QuantitaBudget").Value * rrcd0.Fields("PrezzoBudget").Value) / rrcd0.Fields("Tasso").Value)
                End If
                If rrcd0.Fields("idRisorsa").Value = 2 Then
                    rrcd1.Fields("BudgetFuturoPartners").Value = rrcd1.Fields("BudgetFuturoPartners").Value + ((rrcd0.Fields("QuantitaBudget").Value * rrcd0.Fields("PrezzoBudget").Value) / rrcd0.Fields("Tasso").Value)
                End If
                If rrcd0.Fields("idRisorsa").Value = 3 Then
                    rrcd1.Fields("BudgetFuturoONG").Value = rrcd1.Fields("BudgetFuturoONG").Value + ((rrcd0.Fields("QuantitaBudget").Value * rrcd0.Fields("PrezzoBudget").Value) / rrcd0.Fields("Tasso").Value)
                End If
                If rrcd0.Fields("idRisorsa").Value = 4 Then
                    rrcd1.Fields("BudgetFuturoONG").Value = rrcd1.Fields("BudgetFuturoONG").Value + ((rrcd0.Fields("QuantitaBudget").Value * rrcd0.Fields("PrezzoBudget").Value) / rrcd0.Fields("Tasso").Value)
                End If
                If rrcd0.Fields("idRisorsa").Value = 5 Then
                    rrcd1.Fields("BudgetFuturoONG").Value = rrcd1.Fields("BudgetFuturoONG").Value + ((rrcd0.Fields("QuantitaBudget").Value * rrcd0.Fields("PrezzoBudget").Value) / rrcd0.Fields("Tasso").Value)
                End If
                If rrcd0.Fields("idRisorsa").Value = 6 Then
                    rrcd1.Fields("BudgetFuturoONG").Value = rrcd1.Fields("BudgetFuturoONG").Value + ((rrcd0.Fields("QuantitaBudget").Value * rrcd0.Fields("PrezzoBudget").Value) / rrcd0.Fields("Tasso").Value)
                End If
            End If
            ' Months in the chosen year use the same split and are also placed in the monthly
            ' Budget columns.
            If Year(d) = anno.Text Then
                rrcd1.Fields("BudgetAnno").Value = rrcd1.Fields("BudgetAnno").Value + ((rrcd0.Fields("QuantitaBudget").Value * rrcd0.Fields("PrezzoBudget").Value) / rrcd0.Fields("Tasso").Value)
                If rrcd0.Fields("idRisorsa").Value = 1 Then
                    rrcd1.Fields("BudgetAnnoDonor").Value = rrcd1.Fields("BudgetAnnoDonor").Value + ((rrcd0.Fields("QuantitaBudget").Value * rrcd0.Fields("PrezzoBudget").Value) / rrcd0.Fields("Tasso").Value)
                End If
                If rrcd0.Fields("idRisorsa").Value = 2 Then
                    rrcd1.Fields("BudgetAnnoPartners").Value = rrcd1.Fields("BudgetAnnoPartners").Value + ((rrcd0.Fields("QuantitaBudget").Value * rrcd0.Fields("PrezzoBudget").Value) / rrcd0.Fields("Tasso").Value)
                End If
                If rrcd0.Fields("idRisorsa").Value = 3 Then
                    rrcd1.Fields("BudgetAnnoOng").Value = rrcd1.Fields("BudgetAnnoOng").Value + ((rrcd0.Fields("QuantitaBudget").Value * rrcd0.Fields("PrezzoBudget").Value) / rrcd0.Fields("Tasso").Value)
                End If
                If rrcd0.Fields("idRisorsa").Value = 4 Then
                    rrcd1.Fields("BudgetAnnoOng").Value = rrcd1.Fields("BudgetAnnoOng").Value + ((rrcd0.Fields("QuantitaBudget").Value * rrcd0.Fields("PrezzoBudget").Value) / rrcd0.Fields("Tasso").Value)
                End If
                If rrcd0.Fields("idRisorsa").Value = 5 Then
                    rrcd1.Fields("BudgetAnnoOng").Value = rrcd1.Fields("BudgetAnnoOng").Value + ((rrcd0.Fields("QuantitaBudget").Value * rrcd0.Fields("PrezzoBudget").Value) / rrcd0.Fields("Tasso").Value)
                End If
                If rrcd0.Fields("idRisorsa").Value = 6 Then
                    rrcd1.Fields("BudgetAnnoOng").Value = rrcd1.Fields("BudgetAnnoOng").Value + ((rrcd0.Fields("QuantitaBudget").Value * rrcd0.Fields("PrezzoBudget").Value) / rrcd0.Fields("Tasso").Value)
                End If

                ' The month of d is used here, not the month of StartDate, so a multi-month
                ' activity fills several Budget columns.
                Select Case Month(d)
                    Case 1
                        rrcd1.Fields("Budget1").Value = rrcd1.Fields("Budget1").Value + ((rrcd0.Fields("QuantitaBudget").Value * rrcd0.Fields("PrezzoBudget").Value) / rrcd0.Fields("Tasso").Value)
                    Case 2
                        rrcd1.Fields("Budget2").Value = rrcd1.Fields("Budget2").Value + ((rrcd0.Fields("QuantitaBudget").Value * rrcd0.Fields("PrezzoBudget").Value) / rrcd0.Fields("Tasso").Value)
                    Case 3
                        rrcd1.Fields("Budget3").Value = rrcd1.Fields("Budget3").Value + ((rrcd0.Fields("QuantitaBudget").Value * rrcd0.Fields("PrezzoBudget").Value) / rrcd0.Fields("Tasso").Value)
                    Case 4
                        rrcd1.Fields("Budget4").Value = rrcd1.Fields("Budget4").Value + ((rrcd0.Fields("QuantitaBudget").Value * rrcd0.Fields("PrezzoBudget").Value) / rrcd0.Fields("Tasso").Value)
                    Case 5
                        rrcd1.Fields("Budget5").Value = rrcd1.Fields("Budget5").Value + ((rrcd0.Fields("QuantitaBudget").Value * rrcd0.Fields("PrezzoBudget").Value) / rrcd0.Fields("Tasso").Value)
                    Case 6
                        rrcd1.Fields("Budget6").Value = rrcd1.Fields("Budget6").Value + ((rrcd0.Fields("QuantitaBudget").Value * rrcd0.Fields("PrezzoBudget").Value) / rrcd0.Fields("Tasso").Value)
                    Case 7
                        rrcd1.Fields("Budget7").Value = rrcd1.Fields("Budget7").Value + ((rrcd0.Fields("QuantitaBudget").Value * rrcd0.Fields("PrezzoBudget").Value) / rrcd0.Fields("Tasso").Value)
                    Case 8
                        rrcd1.Fields("Budget8").Value = rrcd1.Fields("Budget8").Value + ((rrcd0.Fields("QuantitaBudget").Value * rrcd0.Fields("PrezzoBudget").Value) / rrcd0.Fields("Tasso").Value)
                    Case 9
                        rrcd1.Fields("Budget9").Value = rrcd1.Fields("Budget9").Value + ((rrcd0.Fields("QuantitaBudget").Value * rrcd0.Fields("PrezzoBudget").Value) / rrcd0.Fields("Tasso").Value)
                    Case 10
                        rrcd1.Fields("Budget10").Value = rrcd1.Fields("Budget10").Value + ((rrcd0.Fields("QuantitaBudget").Value * rrcd0.Fields("PrezzoBudget").Value) / rrcd0.Fields("Tasso").Value)
                    Case 11
                        rrcd1.Fields("Budget11").Value = rrcd1.Fields("Budget11").Value + ((rrcd0.Fields("QuantitaBudget").Value * rrcd0.Fields("PrezzoBudget").Value) / rrcd0.Fields("Tasso").Value)
                    Case 12
                        rrcd1.Fields("Budget12").Value = rrcd1.Fields("Budget12").Value + ((rrcd0.Fields("QuantitaBudget").Value * rrcd0.Fields("PrezzoBudget").Value) / rrcd0.Fields("Tasso").Value)
                End Select

            End If

            ' Prezzo becomes the sum of Budget1 to Budget12 divided by the accumulated quantity.
            ' It is recomputed on every pass, so the totals after the last pass decide it. For
            ' example, Budget1 200 and Budget2 200 with quantità 2 give 200.
            If Not IsNothing.isnt(rrcd1.Fields("quantità").Value) Then
                rrcd1.Fields("Prezzo").Value = (rrcd1.Fields("Budget1").Value _
                    + rrcd1.Fields("Budget2").Value _
                    + rrcd1.Fields("Budget3").Value _
                    + rrcd1.Fields("Budget4").Value _
                    + rrcd1.Fields("Budget5").Value _
                    + rrcd1.Fields("Budget6").Value _
                    + rrcd1.Fields("Budget7").Value _
                    + rrcd1.Fields("Budget8").Value _
                    + rrcd1.Fields("Budget9").Value _
                    + rrcd1.Fields("Budget10").Value _
                    + rrcd1.Fields("Budget11").Value _
                    + rrcd1.Fields("Budget12").Value) / rrcd1.Fields("quantità").Value
            End If

            ' PrezzoALavoro is derived the same way, dividing by QuantitaALavoro.
            If Not IsNothing.isnt(rrcd1.Fields("QuantitaALavoro").Value) Then
                rrcd1.Fields("PrezzoALavoro").Value = (rrcd1.Fields("Budget1").Value _
                    + rrcd1.Fields("Budget2").Value _
                    + rrcd1.Fields("Budget3").Value _
                    + rrcd1.Fields("Budget4").Value _
                    + rrcd1.Fields("Budget5").Value _
                    + rrcd1.Fields("Budget6").Value _
                    + rrcd1.Fields("Budget7").Value _
                    + rrcd1.Fields("Budget8").Value _
                    + rrcd1.Fields("Budget9").Value _
                    + rrcd1.Fields("Budget10").Value _
                    + rrcd1.Fields("Budget11").Value _
                    + rrcd1.Fields("Budget12").Value) / rrcd1.Fields("QuantitaALavoro").Value
            End If

            ' DateAdd moves d one calendar month and keeps the day where that month has it,
            ' otherwise the month's last day; only its year and month are read.
            d = DateAdd(DateInterval.Month, 1, d)
        Next

    End Sub
	''' <summary>
	''' Rebuilds TabellaRiepilogoProgetti for Id_Progetto and the year in anno.Text in four passes.
	''' Pass 1 merges the budget rows, pass 2 merges the grouped expenses from PreparaStampaLoco,
	''' pass 3 replaces nulls with defaults, and pass 4 derives the remaining columns. The view must
	''' already exist; Anno_KeyPress creates it just before calling this method.
	''' </summary>
	Private Sub Carica_Budget()
		' Without a project or a year, the table is left untouched.
		If IsNothing.isnt(Id_Progetto) Then Exit Sub
		If IsNothing.isnt(anno.Text) Then Exit Sub
		' Aggiorna_Budget_Conto and Aggiorna_Spese_Conto have no handler of their own, so their
		' errors fall to the handler active here.
		On Error Resume Next
		' The table is dropped so each run starts empty. With On Error Resume Next active, a
		' failing drop does not stop the rebuild.
		sql = " drop TABLE [TabellaRiepilogoProgetti] "
		Apri_Temp()
        EseguiSqlCommTmp(sql)

		' Money columns keep 2 decimals, while rates, prices and quantities keep 6. Every column
		' except ID is nullable, which is why pass 3 later fills nulls.
		sql = " CREATE TABLE [TabellaRiepilogoProgetti] ("
		sql = sql & vbCrLf & " [ID] int NOT NULL identity(1,1),"
		sql = sql & vbCrLf & " [IdProgetto] int NULL,"
		sql = sql & vbCrLf & " [Attivita] nvarchar(255) NULL,"
		sql = sql & vbCrLf & " [Startdate] smalldatetime NULL,"
		sql = sql & vbCrLf & " [Enddate] smalldatetime NULL,"
		sql = sql & vbCrLf & " [Notes] nvarchar(255) NULL,"
		sql = sql & vbCrLf & " [Inizio] int NULL,"
		sql = sql & vbCrLf & " [Durata] int NULL,"
		sql = sql & vbCrLf & " [UMisura] nvarchar(25) NULL,"
		sql = sql & vbCrLf & " [IdPagamento] int NULL,"
		sql = sql & vbCrLf & " [IdValuta] int NULL,"
		sql = sql & vbCrLf & " [IdRisorsa] int NULL,"
		sql = sql & vbCrLf & " [IdSedeCompetenza] int NULL,"
		sql = sql & vbCrLf & " [Tasso] decimal(18,6) NULL,"
		sql = sql & vbCrLf & " [Prezzo] decimal(18,6) NULL,"
		sql = sql & vbCrLf & " [Quantità] decimal(18,6) NULL,"
		sql = sql & vbCrLf & " [QuantitaALavoro] decimal(18,6) NULL,"
		sql = sql & vbCrLf & " [PrezzoALavoro] decimal(18,6) NULL,"
		sql = sql & vbCrLf & " [IdConto] int NULL,"
		sql = sql & vbCrLf & " [BudgetPrecedente] Decimal (18,2) NULL ,"
		sql = sql & vbCrLf & " [SpesoPrecedente] Decimal (18,2) NULL ,"
		sql = sql & vbCrLf & " [DonorPrecedente] Decimal (18,2) NULL ,"
		sql = sql & vbCrLf & " [OngPrecedente] Decimal (18,2) NULL ,"
		sql = sql & vbCrLf & " [PartnersPrecedente] Decimal (18,2) NULL ,"
		sql = sql & vbCrLf & " [Budget1] Decimal (18,2) NULL ,"
		sql = sql & vbCrLf & " [Speso1] Decimal (18,2) NULL ,"
		sql = sql & vbCrLf & " [Budget2] Decimal (18,2) NULL ,"
		sql = sql & vbCrLf & " [Speso2] Decimal (18,2) NULL ,"
		sql = sql & vbCrLf & " [Budget3] Decimal (18,2) NULL ,"
		sql = sql & vbCrLf & " [Speso3] Decimal (18,2) NULL ,"
		sql = sql & vbCrLf & " [Budget4] Decimal (18,2) NULL ,"
		sql = sql & vbCrLf & " [Speso4] Decimal (18,2) NULL ,"
		sql = sql & vbCrLf & " [Budget5] Decimal (18,2) NULL ,"
		sql = sql & vbCrLf & " [Speso5] Decimal (18,2) NULL ,"
		sql = sql & vbCrLf & " [Budget6] Decimal (18,2) NULL ,"
		sql = sql & vbCrLf & " [Speso6] Decimal (18,2) NULL ,"
		sql = sql & vbCrLf & " [Budget7] Decimal (18,2) NULL ,"
		sql = sql & vbCrLf & " [Speso7] Decimal (18,2) NULL ,"
		sql = sql & vbCrLf & " [Budget8] Decimal (18,2) NULL ,"
		sql = sql & vbCrLf & " [Speso8] Decimal (18,2) NULL ,"
		sql = sql & vbCrLf & " [Budget9] Decimal (18,2) NULL ,"
		sql = sql & vbCrLf & " [Speso9] Decimal (18,2) NULL ,"
		sql = sql & vbCrLf & " [Budget10] Decimal (18,2) NULL ,"
		sql = sql & vbCrLf & " [Speso10] Decimal (18,2) NULL ,"
		sql = sql & vbCrLf & " [Budget11] Decimal (18,2) NULL ,"
		sql = sql & vbCrLf & " [Speso11] Decimal (18,2) NULL ,"
		sql = sql & vbCrLf & " [Budget12] Decimal (18,2) NULL ,"
		sql = sql & vbCrLf & " [Speso12] Decimal (18,2) NULL ,"
		sql = sql & vbCrLf & " [BudgetAnno] Decimal (18,2) NULL ,"
		sql = sql & vbCrLf & " [BudgetAnnoDonor] Decimal (18,2) NULL ,"
		sql = sql & vbCrLf & " [BudgetAnnoOng] Decimal (18,2) NULL ,"
		sql = sql & vbCrLf & " [BudgetAnnoPartners] Decimal (18,2) NULL ,"
		sql = sql & vbCrLf & " [SpesoAnno] Decimal (18,2) NULL ,"
		sql = sql & vbCrLf & " [SpesoResiduo] Decimal (18,2) NULL ,"
		sql = sql & vbCrLf & " [BudgetFuturo] Decimal (18,2) NULL ,"
		sql = sql & vbCrLf & " [SpesoFuturo] Decimal (18,2) NULL ,"
		sql = sql & vbCrLf & " [BudgetFuturoDonor] Decimal (18,2) NULL ,"
		sql = sql & vbCrLf & " [BudgetFuturoONG] Decimal (18,2) NULL ,"
		sql = sql & vbCrLf & " [BudgetFuturoPartners] Decimal (18,2) NULL ,"
		sql = sql & vbCrLf & " [FondiInviatiPrecedente] Decimal (18,2) NULL ,"
		sql = sql & vbCrLf & " [FondiRicevutiPrecedente] Decimal (18,2) NULL ,"
		sql = sql & vbCrLf & " [ApportoOngPrecedente] Decimal (18,2) NULL ,"
		sql = sql & vbCrLf & " [ApportoPartnersPrecedente] Decimal (18,2) NULL ,"
		sql = sql & vbCrLf & " [FondiDaRicevere] Decimal (18,2) NULL ,"
		sql = sql & vbCrLf & " [SaldoFin] Decimal (18,2) NULL ,"
		sql = sql & vbCrLf & " [IdDonor] int NULL"
		sql = sql & vbCrLf & " )"
        EseguiSqlCommTmp(sql)

        ' Pass 1 reads the activity rows whose idproposta is the chosen project.
        TblInput = "select * from progettidettaglioattività where idproposta = " & Id_Progetto
		' A keyset cursor is used so that MoveLast and RecordCount give the real row count for the
		' progress bar.
		rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		If Not rrcd0.EOF Then
			rrcd0.MoveLast()
			Passo_attuale = 0
			' If Maximum is 100 and there are 4 rows, the bar starts at 25 and Passi becomes a
			' step of 25. A single row shows half the bar first and leaves Passi at 1.
			Passi = rrcd0.RecordCount
			If Passi = 1 Then
				ProgressBar1.Value = ProgressBar1.Maximum / 2
			Else
				ProgressBar1.Value = ProgressBar1.Maximum / Passi
				Passi = ProgressBar1.Maximum / Passi
			End If
			rrcd0.MoveFirst()
		End If

        Do While Not rrcd0.EOF
            ' A summary row is matched by account, and also by activity text, resource, seat and
            ' donor when the source has them. An empty source value drops that condition, so the
            ' lookup may reuse any row of that account that agrees on the remaining columns.
            sql = "select * from TabellaRiepilogoProgetti where idconto = " & rrcd0.Fields("idconto").Value
            If Not IsNothing.isnt(rrcd0.Fields("DescrizioneAttività").Value) Then
                sql = sql & vbCrLf & " and "
                sql = sql & vbCrLf & " Attivita ='" & Controlla_Likestringa(rrcd0.Fields("DescrizioneAttività").Value) & "'"
            End If
            If Not IsNothing.isnt(rrcd0.Fields("idRisorsa").Value) Then
                sql = sql & vbCrLf & " and "
                sql = sql & vbCrLf & " idrisorsa =" & rrcd0.Fields("idRisorsa").Value
            End If

            If Not IsNothing.isnt(rrcd0.Fields("idsedecompetenza").Value) Then
                sql = sql & vbCrLf & " and "
                sql = sql & vbCrLf & " idsedecompetenza =" & rrcd0.Fields("idsedecompetenza").Value
            End If
            If Not IsNothing.isnt(rrcd0.Fields("IdDonor").Value) Then
                sql = sql & vbCrLf & " and "
                sql = sql & vbCrLf & " IdDonor =" & rrcd0.Fields("IdDonor").Value
            End If
            ' rrcd1 is opened on cn_temp with a keyset, pessimistic cursor, so the matched row can
            ' be changed or a new one added and saved in place.
            rrcd1.Open(sql, cn_temp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' With no match a new summary row is started; otherwise the first match receives the
            ' merge.
            If rrcd1.EOF Then
                rrcd1.AddNew()
            Else
                rrcd1.MoveFirst()
            End If
            Aggiorna_Budget_Conto()
            rrcd1.Update()
            rrcd1.Close()
            ' The bar advances by one step per row and never passes Maximum; a Passi of 0 jumps
            ' straight to Maximum.
            If Passi <> 0 Then
                Passo_attuale = Passo_attuale + Passi
                If Passo_attuale > ProgressBar1.Maximum Then
                    Passo_attuale = ProgressBar1.Maximum
                End If
                ProgressBar1.Value = Passo_attuale
            Else
                ProgressBar1.Value = ProgressBar1.Maximum
            End If
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        ' Pass 2 sums importoDepositi, dare and Avere from PreparaStampaLoco, joined to conti for
        ' the account name. The sums are grouped by account, currency, dates, projects and seats.
        ' Because DataInizio is in the grouping, each distinct transaction date of an account
        ' gives its own row.
        sql = "SELECT "
        sql = sql & vbCrLf & " PreparaStampaLoco.IDConto, "
        sql = sql & vbCrLf & " conti.NomeConto,"
        sql = sql & vbCrLf & " PreparaStampaLoco.idValuta, "
        sql = sql & vbCrLf & " PreparaStampaLoco.DataInizio, "
        sql = sql & vbCrLf & " PreparaStampaLoco.datafine, "
        sql = sql & vbCrLf & " PreparaStampaLoco.idprogettorendiconto, "
        sql = sql & vbCrLf & " PreparaStampaLoco.idprogettoadmin, "
        sql = sql & vbCrLf & " PreparaStampaLoco.idsedeamm, "
        sql = sql & vbCrLf & " PreparaStampaLoco.idsedecompetenza, "
        sql = sql & vbCrLf & " cast(sum(importoDepositi) AS decimal(18, 2)) as importoDepositi,"
        sql = sql & vbCrLf & " cast(sum (dare) AS decimal(18, 2)) as dare,"
        sql = sql & vbCrLf & " cast(sum(Avere) AS decimal(18, 2)) as Avere"
        sql = sql & vbCrLf & " From PreparaStampaLoco inner join conti on conti.idconto = PreparaStampaLoco.idconto"
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " PreparaStampaLoco.IDConto, "
        sql = sql & vbCrLf & " conti.NomeConto,"
        sql = sql & vbCrLf & " PreparaStampaLoco.idValuta, "
        sql = sql & vbCrLf & " PreparaStampaLoco.DataInizio, "
        sql = sql & vbCrLf & " PreparaStampaLoco.datafine, "
        sql = sql & vbCrLf & " PreparaStampaLoco.idprogettorendiconto, "
        sql = sql & vbCrLf & " PreparaStampaLoco.idprogettoadmin, "
        sql = sql & vbCrLf & " PreparaStampaLoco.idsedeamm, "
        sql = sql & vbCrLf & " PreparaStampaLoco.idsedecompetenza "
        ' From here any failing statement jumps to errori, which resumes at the next statement.
        On Error GoTo errori
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            rrcd0.MoveLast()
            Passo_attuale = 0
            Passi = rrcd0.RecordCount
            If Passi = 1 Then
                ProgressBar1.Value = ProgressBar1.Maximum / 2
            Else
                ProgressBar1.Value = ProgressBar1.Maximum / Passi
                Passi = ProgressBar1.Maximum / Passi
            End If
            rrcd0.MoveFirst()
        End If
        ' The bar restarts at zero for the expense pass.
        ProgressBar1.Value = 0
        Do While Not rrcd0.EOF
            ' Expenses are matched by account, by seat, and by comparing the view's
            ' idprogettoadmin with the IdDonor column. Activity and resource are not part of this
            ' key, so an expense attaches to the first summary row the lookup returns for that
            ' account and seat.
            sql = "select * from TabellaRiepilogoProgetti where idconto = " & rrcd0.Fields("idconto").Value
            If Not IsNothing.isnt(rrcd0.Fields("idsedecompetenza").Value) Then
                sql = sql & vbCrLf & " and "
                sql = sql & vbCrLf & " idsedecompetenza =" & Controlla_Likestringa(rrcd0.Fields("idsedecompetenza").Value)
            End If
            If Not IsNothing.isnt(rrcd0.Fields("idprogettoadmin").Value) Then
                sql = sql & vbCrLf & " and "
                sql = sql & vbCrLf & " IdDonor =" & Controlla_Likestringa(rrcd0.Fields("idprogettoadmin").Value)
            End If
            rrcd1.Open(sql, cn_temp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd1.EOF Then
                ' When no budget row exists, the new row uses the account name as its Attivita
                ' text.
                rrcd1.AddNew()
                rrcd1.Fields("Attivita").Value = rrcd0.Fields("nomeconto").Value
            Else
                rrcd1.MoveFirst()
            End If
            Aggiorna_Spese_Conto()
            rrcd1.Update()
            rrcd1.Close()
            If Passi <> 0 Then
                Passo_attuale = Passo_attuale + Passi
                If Passo_attuale > ProgressBar1.Maximum Then
                    Passo_attuale = ProgressBar1.Maximum
                End If
                ProgressBar1.Value = Passo_attuale
            Else
                ProgressBar1.Value = ProgressBar1.Maximum
            End If
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        rrcd1.Update()
        Apri_Temp()

		' Pass 3 fills the remaining nulls with defaults, one statement per column: Inizio and
		' Durata become 1, UMisura becomes Mese, and quantities and prices become 0.
		sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " Inizio"
		sql = sql & vbCrLf & " =1 where Inizio is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " Durata"
		sql = sql & vbCrLf & " =1 where Durata is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " UMisura "
		sql = sql & vbCrLf & " ='Mese' where UMisura is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " Quantità "
        sql = sql & vbCrLf & " =0 where Quantità  is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " Prezzo "
        sql = sql & vbCrLf & " =0 where Prezzo is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " QuantitaALavoro "
        sql = sql & vbCrLf & " =0 where QuantitaALavoro is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " PrezzoALavoro "
        sql = sql & vbCrLf & " =0 where PrezzoALavoro is null "
        EseguiSqlCommTmp(sql)

		' IdValuta becomes 1001 and IdSedeCompetenza becomes 1 when they are null or 0; for these
		' two columns 0 is treated like a null.
		sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " IdValuta "
		sql = sql & vbCrLf & " =1001 where IdValuta is null or IdValuta =0"
        EseguiSqlCommTmp(sql)
		sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " IdSedeCompetenza"
		sql = sql & vbCrLf & " =1 where IdSedeCompetenza is null or IdSedeCompetenza=0"
        EseguiSqlCommTmp(sql)

        ' Rows with IdConto 0 or null are removed before the money columns are zeroed.
        sql = " delete from TabellaRiepilogoProgetti where "
        sql = sql & vbCrLf & " IdConto "
		sql = sql & vbCrLf & " =0 or IdConto is null "
        EseguiSqlCommTmp(sql)
        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " idrisorsa "
        sql = sql & vbCrLf & " =0 where idrisorsa is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " IdDonor "
        sql = sql & vbCrLf & " =0 where IdDonor is null "
        EseguiSqlCommTmp(sql)

        ' Every money column is zeroed where null, so the arithmetic of pass 4 never meets a null.
        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " BudgetPrecedente"
		sql = sql & vbCrLf & " =0 where BudgetPrecedente is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " SpesoPrecedente"
		sql = sql & vbCrLf & " =0 where SpesoPrecedente is null "
        EseguiSqlCommTmp(sql)

		sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " DonorPrecedente"
		sql = sql & vbCrLf & " =0 where DonorPrecedente is null "
        EseguiSqlCommTmp(sql)

		sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " OngPrecedente"
		sql = sql & vbCrLf & " =0 where OngPrecedente  is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " PartnersPrecedente"
        sql = sql & vbCrLf & " =0 where PartnersPrecedente is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " Budget1"
		sql = sql & vbCrLf & " =0 where Budget1 is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " Speso1"
		sql = sql & vbCrLf & " =0 where Speso1 is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " Budget2"
		sql = sql & vbCrLf & " =0 where Budget2 is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " Speso2"
        sql = sql & vbCrLf & " =0 where Speso2 is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " Budget3"
        sql = sql & vbCrLf & " =0 where Budget3 is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " Speso3"
        sql = sql & vbCrLf & " =0 where  Speso3 is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " Budget4"
        sql = sql & vbCrLf & " =0 where Budget4 is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " Speso4"
        sql = sql & vbCrLf & " =0 where  Speso4 is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " Budget5"
        sql = sql & vbCrLf & " =0 where Budget5 is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " Speso5"
        sql = sql & vbCrLf & " =0 where Speso5 is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " Budget6"
        sql = sql & vbCrLf & " =0 where Budget6  is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " Speso6"
        sql = sql & vbCrLf & " =0 where Speso6 is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " Budget7"
        sql = sql & vbCrLf & " =0 where Budget7 is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " Speso7"
        sql = sql & vbCrLf & " =0 where Speso7 is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " Budget8"
        sql = sql & vbCrLf & " =0 where Budget8 is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " Speso8"
        sql = sql & vbCrLf & " =0 where Speso8 is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " Budget9"
        sql = sql & vbCrLf & " =0 where Budget9 is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " Speso9 "
		sql = sql & vbCrLf & " =0 where Speso9 is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " Budget10"
        sql = sql & vbCrLf & " =0 where Budget10 is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " Speso10"
        sql = sql & vbCrLf & " =0 where  Speso10 is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " Budget11 "
        sql = sql & vbCrLf & " =0 where Budget11 is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " Speso11 "
        sql = sql & vbCrLf & " =0 where Speso11 is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " Budget12 "
        sql = sql & vbCrLf & " =0 where Budget12 is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " Speso12  "
        sql = sql & vbCrLf & " =0 where Speso12 is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " BudgetAnno"
		sql = sql & vbCrLf & " =0 where BudgetAnno is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " BudgetAnnoDonor"
		sql = sql & vbCrLf & " =0 where BudgetAnnoDonor is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " BudgetAnnoOng "
		sql = sql & vbCrLf & " =0 where BudgetAnnoOng is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " BudgetAnnoPartners "
		sql = sql & vbCrLf & " =0 where BudgetAnnoPartners is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " SpesoAnno"
		sql = sql & vbCrLf & " =0 where SpesoAnno is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " SpesoResiduo "
		sql = sql & vbCrLf & " =0 where SpesoResiduo is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " BudgetFuturo "
		sql = sql & vbCrLf & " =0 where BudgetFuturo is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " SpesoFuturo "
		sql = sql & vbCrLf & " =0 where SpesoFuturo is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " BudgetFuturoDonor"
		sql = sql & vbCrLf & " =0 where BudgetFuturoDonor is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " BudgetFuturoONG  "
        sql = sql & vbCrLf & " =0 where  BudgetFuturoONG is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " BudgetFuturoPartners "
		sql = sql & vbCrLf & " =0 where BudgetFuturoPartners is null "
        EseguiSqlCommTmp(sql)

        ' The Fondi and Apporto columns are not written anywhere else in this form; they only
        ' receive 0 here.
        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " FondiInviatiPrecedente "
		sql = sql & vbCrLf & " =0 where FondiInviatiPrecedente is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " FondiRicevutiPrecedente  "
		sql = sql & vbCrLf & " =0 where FondiRicevutiPrecedente is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " ApportoOngPrecedente "
		sql = sql & vbCrLf & " =0 where ApportoOngPrecedente is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " ApportoPartnersPrecedente "
		sql = sql & vbCrLf & " =0 where  ApportoPartnersPrecedente is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " FondiDaRicevere "
		sql = sql & vbCrLf & " =0 where FondiDaRicevere is null "
        EseguiSqlCommTmp(sql)

        sql = " Update TabellaRiepilogoProgetti set "
        sql = sql & vbCrLf & " SaldoFin"
		sql = sql & vbCrLf & " =0 where SaldoFin is null "
        EseguiSqlCommTmp(sql)

		' Pass 4 reopens the whole table and computes the derived columns row by row.
		rrcd1.Open("select * from TabellaRiepilogoProgetti ", cn_temp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		If Not rrcd1.EOF Then
			rrcd1.MoveLast()
			Passo_attuale = 0
			Passi = rrcd1.RecordCount
			If Passi = 1 Then
				ProgressBar1.Value = ProgressBar1.Maximum / 2
			Else
				ProgressBar1.Value = ProgressBar1.Maximum / Passi
				Passi = ProgressBar1.Maximum / Passi
			End If
			' The bar is advanced once here, before the loop, and not again inside it.
			If Passi <> 0 Then
				Passo_attuale = Passo_attuale + Passi
				If Passo_attuale > ProgressBar1.Maximum Then
					Passo_attuale = ProgressBar1.Maximum
				End If
				ProgressBar1.Value = Passo_attuale
			Else
				ProgressBar1.Value = ProgressBar1.Maximum
			End If

			rrcd1.MoveFirst()
		End If

		Do While Not rrcd1.EOF
			With rrcd1
                ' Example: BudgetPrecedente 1000, BudgetAnno 600, BudgetFuturo 400,
                ' SpesoPrecedente 800 and SpesoAnno 450. Then SpesoResiduo is 150, SpesoFuturo is
                ' 1000+600+400−800−450−150 = 600, and SaldoFin is 1250.
                .Fields("SpesoResiduo").Value = .Fields("BudgetAnno").Value - .Fields("SpesoAnno").Value
                ' SpesoFuturo is overwritten here, replacing what Aggiorna_Spese_Conto added to
                ' it. Because SpesoResiduo equals BudgetAnno minus SpesoAnno, this reduces to
                ' BudgetPrecedente + BudgetFuturo − SpesoPrecedente.
                .Fields("SpesoFuturo").Value = .Fields("BudgetPrecedente").Value + .Fields("BudgetAnno").Value + .Fields("BudgetFuturo").Value - .Fields("SpesoPrecedente").Value - .Fields("SpesoAnno").Value - .Fields("SpesoResiduo").Value
                .Fields("SaldoFin").Value = .Fields("SpesoPrecedente").Value + .Fields("SpesoAnno").Value
                .Update()
            End With
            rrcd1.MoveNext()
        Loop
        ' Close_rrcd runs once all passes are done, and the bar shown by Anno_KeyPress is hidden
        ' again.
        Close_rrcd()
        ProgressBar1.Visible = False
        Exit Sub
' Target of the On Error GoTo set before pass 2: a failing statement is skipped and execution
' continues with the next one.
errori:
        Resume Next
    End Sub

	''' <summary>
	''' Enter in the year box runs the whole preparation. It records the year in the shared Id_Anno,
	''' recreates PreparaStampaLoco, calls Carica_Budget and then moves to the name box. Every other
	''' key passes through unchanged.
	''' </summary>
	Private Sub Anno_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles anno.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

		If KeyAscii = 13 Then
            ' The bar is made visible here; Carica_Budget hides it when it finishes.
            ProgressBar1.Visible = True
            On Error Resume Next
            Id_Anno = anno.Text
            ' An empty year or a missing project skips straight to fine, so nothing is rebuilt.
            If IsNothing.isnt(Id_Anno) Then GoTo fine
            If IsNothing.isnt(Id_Progetto) Then GoTo fine
            If IsNothing.isnt(anno.Text) Then anno.Text = Year(Today)
            On Error Resume Next
            ' The view is dropped and created again on every run, because its definition depends
            ' on the chosen project's dates.
            sql = "drop view PreparaStampaLoco"
            EseguiSqlComm(sql)
            ' The view exposes net deposits (importoDepositi minus importoprelievi) as
            ' importoDepositi, EuroDepositi as dare and europrelievi as Avere, each cast to
            ' decimal(18,2). It also exposes the transaction date as DataInizio and the report
            ' date as datafine.
            sql = " CREATE VIEW [PreparaStampaLoco] AS "

            sql = sql & vbCrLf & " SELECT TOP 100 PERCENT "
            sql = sql & vbCrLf & " partitadoppia.IDConto, "
            sql = sql & vbCrLf & " partitadoppia.idValuta, "
            sql = sql & vbCrLf & " partitadoppia.datatransazione as DataInizio, "
            sql = sql & vbCrLf & " partitadoppia.DataReport as datafine, "
            sql = sql & vbCrLf & " partitadoppia.NumeroTransazione, "
            sql = sql & vbCrLf & " partitadoppia.idprogettorendiconto, "
            sql = sql & vbCrLf & " partitadoppia.idprogettoadmin, "
            sql = sql & vbCrLf & " partitadoppia.idsedeamm, "
            sql = sql & vbCrLf & " partitadoppia.idsedecompetenza, "
            sql = sql & vbCrLf & " partitadoppia.description, "
            sql = sql & vbCrLf & " partitadoppia.Ref_Nr, "
            sql = sql & vbCrLf & " cast((partitadoppia.importoDepositi-"
            sql = sql & vbCrLf & " partitadoppia.importoprelievi) AS decimal(18, 2)) as importoDepositi,"
            sql = sql & vbCrLf & " cast((partitadoppia.EuroDepositi) AS decimal(18, 2)) as dare,"
            sql = sql & vbCrLf & " cast((partitadoppia.europrelievi) AS decimal(18, 2)) as Avere,"
            sql = sql & vbCrLf & " partitadoppia.idsede "
            ' The rest of the statement comes from StampaRicevuta.StringaLoco, built from the
            ' project's F_DataInizio and F_DataProroga dates.
            sql = sql & StampaRicevuta.StringaLoco(F_DataInizio(Id_Progetto), F_DataProroga(Id_Progetto))

            On Error GoTo errori
            ' Order matters: pass 2 of Carica_Budget reads PreparaStampaLoco, so the view is
            ' created first.
            EseguiSqlComm(sql)
            Carica_Budget()
            TxtTesto.Focus()
            GoTo fine
errori:
            Resume Next
        End If
fine:
        ' KeyAscii is not changed on this path, so the typed key is handed back; Handled is set
        ' only for a zero code.
        eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	''' <summary>
	''' Export checks that a project and a name are present, defaults an empty year to the current
	''' one, and calls Crea_Excel with the name and a Double copy of Id_Progetto. It does not
	''' rebuild the summary table; only Enter in the year box does that.
	''' </summary>
	Private Sub CmdExp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdExp.Click
		' Without a project, the S_SelProj message is shown and nothing else happens.
		If IsNothing.isnt(Id_Progetto) Then MsgBox(S_SelProj) : Exit Sub
		' An empty name shows S_NonCompleto and returns focus to the name box.
		If IsNothing.isnt(TxtTesto.Text) Then
			MsgBox(S_NonCompleto)
			TxtTesto.Focus()
			Exit Sub
		End If
		If IsNothing.isnt(anno.Text) Then anno.Text = Year(Today)
		Dim tmpprg As Double = Id_Progetto

		Crea_Excel(TxtTesto.Text, tmpprg)
		Exit Sub
		Resume Next
	End Sub

	''' <summary>
	''' Sets the captions for Id_LinguaClient. The codes EN, ES, PO and FR get their own texts, and
	''' any other value, including an empty one, gets the Italian texts. The prompt put into
	''' TxtTesto here is replaced by the proposed name when the box is entered.
	''' </summary>
	Private Sub TraduciFormPreparaFilesExcel()
		On Error Resume Next
		Select Case Id_LinguaClient
			Case "EN"
				CmdExp.Text = "Export Budget Items to Excel"
				Frame3.Text = "Create Excel File for the project (choose the first project)"
				Label1.Text = "Year to be processed"
				Label21.Text = "Compute tables excell"
				Label5.Text = "Project"
				TxtTesto.Text = "Enter Name"
			Case "ES"
				CmdExp.Text = "Exportar elementos presupuestarios a Excel"
				Frame3.Text = "Crear archivo de Excel para el proyecto (elija el primer proyecto)"
				Label1.Text = "Año a procesar"
				Label21.Text = "Esporta Tablas Excell"
				Label5.Text = "Proyecto"
				TxtTesto.Text = "Ingrese su nombre"
			Case "PO"
				CmdExp.Text = "Exportar itens de orçamento para Excel"
				Frame3.Text = "Criar arquivo de projeto Excell (escolha antes do projeto)"
				Label1.Text = "Ano de processo"
				Label21.Text = "Prepare tabelas excell"
				Label5.Text = "Projeto"
				TxtTesto.Text = "Insira o nome"
			Case "FR"
				CmdExp.Text = "Exporter les éléments budgétaires vers Excel"
				Frame3.Text = "Créer un fichier d'installation projet Excell (choisir avant le projet)"
				Label1.Text = "Année de processus"
				Label21.Text = "Préparer tables Excell"
				Label5.Text = "Projet"
				TxtTesto.Text = "Entrez le nom"
			Case Else
				CmdExp.Text = "Esporta Budget Items in Excel"
				Frame3.Text = "Crea File Excell per progetto (scegliere prima il progetto)"
				Label1.Text = "Anno da elaborare"
				Label21.Text = "Prepara tabelle excell"
				Label5.Text = "Progetto"
				TxtTesto.Text = "Inserisci Nome"
		End Select
	End Sub
End Class
