' Drives the setup and input flow for printing VAT registers. On load it moves stale last-printed
' dates in IvaSezionale forward, fills the section and register-type lists, sets period labels
' from F_Liquidazione and recreates the StampaIva work table. Focus is steered through register
' type (Combo4), then section (DCSezionale), then period (Mese), then year (Anno), then Command6.
' The shared state C_TipoIva, C_Sezionale_Iva, Liquidazione and DataDefinitiva links the handlers.
' VerificaData compares the chosen period with the section's last definitive date and clears
' Check1 when the period is not the next one in sequence.
Imports VB = Microsoft.VisualBasic
Imports ADODB
Partial Friend Class I_Iva_stamparegistri
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Cleared on load and on every section change, then ticked only when the chosen section has a
    ''' non-zero Intra flag and the register type is V.
    ''' </summary>
    Public WithEvents CheckIntra As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Shows "Mese" or "Trim." alongside Label2, depending on the settlement setting read at load.
    ''' </summary>
    Public WithEvents Label6 As System.Windows.Forms.Label

    Private Sub I_Iva_stamparegistri_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        If IsNothing.IsNt(Id_SedeGlobale) Then IdSedeGlobal()
        EseguiSqlComm(sql)


        ''aggiorno le date vecchi compattati
        sql = "Update Ivasezionale  SET UltimaDataAcquisti = (Select IdDataBilancio from Progetti where id = 10000001)  WHERE UltimaDataAcquisti < " & StringaData(F_DataEsercizio())
        ' Six updates, one per last-date column (purchases, sales, their R variants, and both
        ' corrispettivi columns). Any value earlier than the F_DataEsercizio date is replaced by
        ' IdDataBilancio from the Progetti row with id 10000001, so later period checks start from
        ' that date.
        EseguiSqlComm(sql)
        sql = "Update Ivasezionale  SET UltimaDataVendite = (Select IdDataBilancio from Progetti where id = 10000001)  WHERE UltimaDataVendite < " & StringaData(F_DataEsercizio())
        EseguiSqlComm(sql)

        sql = "Update Ivasezionale  SET UltimaDataAcquistiR = (Select IdDataBilancio from Progetti where id = 10000001)  WHERE UltimaDataAcquistiR < " & StringaData(F_DataEsercizio())
        EseguiSqlComm(sql)

        sql = "Update Ivasezionale  SET UltimaDataVenditeR = (Select IdDataBilancio from Progetti where id = 10000001)  WHERE UltimaDataVenditeR < " & StringaData(F_DataEsercizio())
        EseguiSqlComm(sql)

        sql = "Update Ivasezionale  SET UltimaDataCorrispettiviV = (Select IdDataBilancio from Progetti where id = 10000001)  WHERE UltimaDataCorrispettiviV < " & StringaData(F_DataEsercizio())
        EseguiSqlComm(sql)

        sql = "Update Ivasezionale  SET UltimaDataCorrispettiviR = (Select IdDataBilancio from Progetti where id = 10000001)  WHERE UltimaDataCorrispettiviR < " & StringaData(F_DataEsercizio())
        EseguiSqlComm(sql)


        ' Each entry's label is the first two characters of the section id, a space and the
        ' description, in id order; descrizione and id are passed to CaricaCB as the column names.
        sql = "SELECT IvaSezionale.ID,  LEFT(CAST(id AS NVARChar(18)), 2) + ' ' + descrizione  as descrizione From IvaSezionale ORDER BY ivasezionale.id"
        CaricaCB(DCSezionale, sql, "descrizione", "id")

	' From here on, runtime errors in this handler are skipped and execution continues at the next
	' statement, so failures in the combo setup, labels or table rebuild do not stop the form from
	' opening.
	On Error Resume Next
        With Combo4
            .Items.Add("A")
            .Items.Add("C")
            .Items.Add("V")
        End With
        Ridimensiona()

        CheckIntra.CheckState = System.Windows.Forms.CheckState.Unchecked
        TraduciFormI_Iva_stamparegistri()

        ' Zero means no section is chosen yet; it is only replaced by
        ' DCSezionale_SelectionChangeCommitted.
        C_Sezionale_Iva = 0

        ' A value of 1 labels the period fields as months; any other value labels them as
        ' quarters. Check1_Click treats 3 as quarterly.
        Liquidazione = F_Liquidazione()
        If Liquidazione = 1 Then
            Label2.Text = "Mese"
            Label6.Text = "Mese"
        Else
            Label2.Text = "Trim."
            Label6.Text = "Trim."
        End If

        ' StampaIva is dropped and rebuilt on every load, so rows left from an earlier print are
        ' discarded before this form is used.
        sql = "drop TABLE [StampaIva] "
        EseguiSqlComm(sql)

        sql = "CREATE TABLE [StampaIva] ("
        sql = sql & vbCrLf & "  [ID] int NOT NULL identity(1,1),"
        sql = sql & vbCrLf & "  [Pagina] int NULL,"
        sql = sql & vbCrLf & "  [Riga] int NULL,"
        sql = sql & vbCrLf & "  [Nome] nvarchar (255) NULL,"
        sql = sql & vbCrLf & "  [PIva] nvarchar (255) NULL,"
        sql = sql & vbCrLf & "  [Progressivo] int NULL,"
        sql = sql & vbCrLf & "  [DataReg] smalldatetime NULL,"
        sql = sql & vbCrLf & "  [NumeroFattura] nvarchar (15) NULL,"
        sql = sql & vbCrLf & "  [Descrizione] nvarchar (60) NULL,"
        sql = sql & vbCrLf & "  [Aliquota] nvarchar (18) NULL,"
        ' The amount columns are text of up to 18 characters, so values are stored already
        ' formatted rather than as numbers.
        sql = sql & vbCrLf & "  [ImponibileEuro] nvarchar (18) NULL,"
        sql = sql & vbCrLf & "  [IvaDeducibile] nvarchar (18) NULL,"
        sql = sql & vbCrLf & "  [IvaNonDeducibile] nvarchar (18) NULL,"
        sql = sql & vbCrLf & "  [QuotaDeduzione] nvarchar (18) NULL"
        sql = sql & vbCrLf & "  )"
        EseguiSqlComm(sql)
    End Sub

    ''' <summary>
    ''' Starts a new register page. It prints totals for the page being closed when more than two
    ''' lines are used, advances the page counter and builds the two heading strings nome and PIva
    ''' from the datiazienda row.
    ''' </summary>
    Private Sub Intesta_PaginaMdb()

        ' Riga above 2 means the current page holds lines beyond its two heading lines, so its
        ' totals are written before the counter moves on.
        If Riga > 2 Then Stampa_totaliMdb()

        ' PaginaPrima keeps the page number from before the increment.
        PaginaPrima = Pagina
        Pagina += 1

        TblInput = "select * from datiazienda"
        rrcd10.Open(TblInput, cn, cursortypeEnum.adOpenKeyset, locktypeEnum.adLockPessimistic)

        If IsNothing.IsNt(Riga) Then Riga = 0
        ' The two heading lines count toward the page's line total.
        Riga += 2

        If Not rrcd10.EOF Then
            nome = rrcd10.Fields("nome").Value

            ' Only type A gets the purchases title; every other type, including C, gets the sales
            ' title.
            If C_TipoIva Like "A" Then
                nome = nome & "    Registro Acquisti"
            Else
                nome = nome & "    Registro Vendite"
            End If

            ' The heading carries the company VAT number, the numeric section id and that
            ' section's description looked up in IvaSezionale.
            PIva = "Partita Iva:" & rrcd10.Fields("PartitaIva").Value & " Sez.:" & C_Sezionale_Iva & " " & Trim(CaricaValore("IvaSezionale", "descrizione", "id", C_Sezionale_Iva))

        End If
        rrcd10.Close()
    End Sub


    Private Sub Mese_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Mese.Enter
        With Mese
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Mese_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Mese.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter moves on to the year field and is suppressed so the box does not receive it.
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            Anno.Focus()
        End If
    End Sub
	Private Sub Mese_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Mese.Leave
        On Error Resume Next

		If IsNothing.IsNt(Anno.Text) Or IsNothing.IsNt(Anno.Text) Then
			Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
		End If
		
        ' If the entered month and year are not later than the last definitive date's month and
        ' year, the definitive print option is cleared. Example: DataDefinitiva in June 2023 with
        ' 5/2023 entered gives 5 < 7 and 2023 < 2024, so Check1 is unchecked.
        If CDbl(Me.Mese.Text) < Month(DataDefinitiva) + 1 And (CDbl(Anno.Text) < Year(DataDefinitiva) + 1) Then
            Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
    End Sub
	Private Sub Anno_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Anno.Enter
		
        ' DataDefinitiva is refreshed from the selected section before the year is edited, so
        ' Mese_Leave and Check1_Click work from current data.
        VerificaData()
        With Anno
            .Select(0, Len(.Text))
        End With
    End Sub
	Private Sub Anno_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Anno.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Enter and Tab both jump straight to Command6.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
            Command6.Focus()
		End If
	End Sub
	Private Sub Anno_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Anno.Leave
        Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
        ' The user is asked each time the year field is left. A Yes answer ticks Check1 and then
        ' validates it at once, so an out-of-sequence period leaves the box cleared again.
        If MsgBox("Vuoi stampare in definitivo ? ", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            Check1.CheckState = System.Windows.Forms.CheckState.Checked
            VerificaData()
            Command6.Focus()
        End If

        Command6.Focus()
    End Sub
	''' <summary>
	''' Loads the section's last definitive date for the current register type into DataDefinitiva,
	''' then clears Check1 unless Mese and Anno name the period right after that date. It can only
	''' clear Check1, never tick it.
	''' </summary>
	Private Sub VerificaData()
        If Not IsNothing.IsNt(C_Sezionale_Iva) And Not IsNothing.IsNt(C_TipoIva) Then

            TblInput = " select * from ivasezionale where id = " & C_Sezionale_Iva
            rrcd0.Open(TblInput, cn, cursortypeEnum.adOpenKeyset, locktypeEnum.adLockPessimistic)

            If Not rrcd0.EOF Then
                ' The R date columns are read here: AR and RA use the purchases date, VR and VD
                ' the sales date, and C the corrispettivi date. Any other type leaves
                ' DataDefinitiva unchanged.
                If C_TipoIva = "A" Or C_TipoIva = "RA" Or C_TipoIva = "AR" Then
                    DataDefinitiva = rrcd0.Fields("UltimaDataAcquistir").Value
                ElseIf C_TipoIva = "V" Or C_TipoIva = "VR" Or C_TipoIva = "VD" Then
                    DataDefinitiva = rrcd0.Fields("UltimaDatavenditer").Value
                ElseIf C_TipoIva = "C" Then
                    DataDefinitiva = rrcd0.Fields("UltimaDataCorrispettiviR").Value
                End If
            End If
            rrcd0.Close()
        End If
        ' An empty month or year cannot be printed as definitive, so validation stops here.
        If IsNothing.IsNt(Mese.Text) Or IsNothing.IsNt(Anno.Text) Then
            Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
            Exit Sub
        End If


        'liquidazione

        If Not IsNothing.IsNt(Liquidazione) Then
            If Liquidazione = 1 Then
                Select Case Mese.Text
                    ' January must follow a December date in the previous year. Example:
                    ' DataDefinitiva 31/12/2023 accepts only 1/2024.
                    Case 1
                        If Month(DataDefinitiva) <> 12 Then
                            Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
                        Else
                            If CDbl(Anno.Text) <> Year(DataDefinitiva) + 1 Then
                                Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
                            Else

                            End If
                        End If
                    Case Else
                        ' Other months must be exactly one after the stored month in the same
                        ' year. Example: DataDefinitiva in April 2024 accepts only 5/2024.
                        If CDbl(Mese.Text) <> Month(DataDefinitiva) + 1 Then
                            Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
                        Else
                            If CDbl(Anno.Text) <> Year(DataDefinitiva) Then
                                Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
                            Else

                            End If
                        End If
                End Select
            Else
                ' In quarterly mode Mese holds the quarter number. Quarter 1 needs a December date
                ' in the previous year, and quarters 2, 3 and 4 need a March, June or September
                ' date in the same year. Any other number clears Check1.
                Select Case Mese.Text
                    Case 1
                        If Month(DataDefinitiva) <> 12 Then
                            Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
                        Else
                            If CDbl(Anno.Text) <> Year(DataDefinitiva) + 1 Then
                                Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
                            Else

                            End If
                        End If
                    Case 2
                        If Month(DataDefinitiva) <> 3 Then
                            Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
                        Else
                            If CDbl(Anno.Text) <> Year(DataDefinitiva) Then
                                Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
                            Else

                            End If
                        End If
                    Case 3
                        If Month(DataDefinitiva) <> 6 Then
                            Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
                        Else
                            If CDbl(Anno.Text) <> Year(DataDefinitiva) Then
                                Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
                            Else

                            End If
                        End If
                    Case 4
                        If Month(DataDefinitiva) <> 9 Then
                            Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
                        Else
                            If CDbl(Anno.Text) <> Year(DataDefinitiva) Then
                                Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
                            Else

                            End If
                        End If
                    Case Else
                        Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
                End Select
            End If
        Else
            ' Used when Liquidazione is not set. The rules match the monthly branch, but it
            ' returns as soon as the month does not match.
            Select Case Mese.Text
                Case 1
                    If Month(DataDefinitiva) <> 12 Then
                        Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
                        Exit Sub
                    Else
                        If CDbl(Anno.Text) <> Year(DataDefinitiva) + 1 Then
                            Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
                        Else

                        End If
                    End If
                Case Else
                    If CDbl(Mese.Text) <> Month(DataDefinitiva) + 1 Then
                        Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
                        Exit Sub
                    Else
                        If CDbl(Anno.Text) <> Year(DataDefinitiva) Then
                            Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
                        Else

                        End If
                    End If
            End Select

        End If

    End Sub

	Private Sub Check1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1.Click
		If IsNothing.IsNt(Anno.Text) Or IsNothing.IsNt(Anno.Text) Then
			Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
		End If
		
		' With the box ticked, Mese and Anno are overwritten with the period right after
		' DataDefinitiva.
		If Check1.CheckState = System.Windows.Forms.CheckState.Unchecked Then Exit Sub
		
		Select Case Liquidazione
            Case 3
                ' Gives the quarter after the stored month. Example: June gives Int(9/3) = 3, and
                ' December gives Int(15/3) = 5, which wraps to quarter 1 of the next year.
                Mese.Text = Int((Month(DataDefinitiva) + 3) / 3)
                Anno.Text = Year(DataDefinitiva)
                If CDbl(Mese.Text) = 5 Then
                    Mese.Text = 1
                    Anno.Text = CDbl(Anno.Text) + 1
                End If
            Case Else
                Mese.Text = Month(DataDefinitiva) + 1
                Anno.Text = Year(DataDefinitiva)

                ' Month 13 means the stored date was in December, so the period rolls to January
                ' of the following year.
                If CDbl(Mese.Text) = 13 Then
                    Mese.Text = 1
                    Anno.Text = CDbl(Anno.Text) + 1
                End If

        End Select
    End Sub

	''' <summary>
	''' Both entering and leaving the checkbox re-run the sequence check, so a tick set by hand is
	''' cleared when the period does not fit.
	''' </summary>
	Private Sub Check1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1.Enter
		VerificaData()
	End Sub
	
	Private Sub Check1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1.Leave
		VerificaData()
	End Sub

    Private Sub Combo4_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo4.SelectedIndexChanged
        ' P, S, PD and SD are mapped to A, V, AR and VR before being stored as the register type.
        ' Focus then moves to the section list.
        If Not IsNothing.IsNt(Combo4.Text) And Len(Combo4.Text) < 3 Then
            C_TipoIva = Trim(Combo4.Text)
            If C_TipoIva = "P" Then C_TipoIva = "A"
            If C_TipoIva = "S" Then C_TipoIva = "V"
            If C_TipoIva = "PD" Then C_TipoIva = "AR"
            If C_TipoIva = "SD" Then C_TipoIva = "VR"

            DCSezionale.Focus()
        End If
    End Sub

    Private Sub Combo4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo4.Enter
        Dim Impostazione As ComboBox

        On Error Resume Next
        ' While the field is focused, any short text other than A, C or V is blanked.
        If Not IsNothing.IsNt(Combo4.Text) And Len(Combo4.Text) < 3 Then

            If Combo4.Text = "A" Then
            ElseIf Combo4.Text = "C" Then
            ElseIf Combo4.Text = "V" Then
            Else
                Combo4.Text = ""
            End If
        End If

        Impostazione = Combo4
        Impostazione = Nothing

        With Combo4
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Combo4_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Combo4.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True

            ' Here only one-character text is accepted, so of the mappings only P and S can take
            ' effect.
            If Not IsNothing.IsNt(Combo4.Text) And Len(Combo4.Text) < 2 Then
                C_TipoIva = Trim(Combo4.Text)
                If C_TipoIva = "P" Then C_TipoIva = "A"
                If C_TipoIva = "S" Then C_TipoIva = "V"
                If C_TipoIva = "PD" Then C_TipoIva = "AR"
                If C_TipoIva = "SD" Then C_TipoIva = "VR"

                DCSezionale.Focus()
            End If
        End If
    End Sub

    Private Sub Combo4_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo4.Leave
        If Not IsNothing.IsNt(Combo4.Text) And Len(Combo4.Text) < 3 Then
            C_TipoIva = Trim(Combo4.Text)
            If C_TipoIva = "P" Then C_TipoIva = "A"
            If C_TipoIva = "S" Then C_TipoIva = "V"
            If C_TipoIva = "PD" Then C_TipoIva = "AR"
            If C_TipoIva = "SD" Then C_TipoIva = "VR"
        End If

        ' After mapping, any value other than A, C or V is cleared, so leaving the field leaves
        ' C_TipoIva as one of those three or empty.
        If C_TipoIva = "A" Then

        ElseIf C_TipoIva = "C" Then

        ElseIf C_TipoIva = "V" Then

        Else
            C_TipoIva = ""
        End If
    End Sub
    Private Sub DCSezionale_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCSezionale.SelectionChangeCommitted
        ' The section id becomes the one used by every later query and heading. CheckIntra is
        ' reset before the section's Intra flag is read.
        If DCSezionale.SelectedValue Is Nothing Then Exit Sub
        C_Sezionale_Iva = DCSezionale.SelectedValue

        DCSezionale.Text = DCSezionale.GetItemText(DCSezionale.SelectedItem)
        CheckIntra.CheckState = System.Windows.Forms.CheckState.Unchecked
        If Not IsNothing.IsNt(C_Sezionale_Iva) Then

            With rrcd1
                sql = "Select * from IvaSezionale where id=" & C_Sezionale_Iva
                .Open(sql, cn, cursortypeEnum.adOpenKeyset, locktypeEnum.adLockPessimistic)
                If Not .EOF Then
                    If Not .Fields("Intra").Value = 0 Then
                        ' The intra box is ticked only for sales registers, based on the text
                        ' currently in Combo4.
                        If Combo4.Text = "V" Then
                            CheckIntra.CheckState = System.Windows.Forms.CheckState.Checked
                        End If
                    End If
                End If
                .Close()
            End With

            Mese.Focus()
        End If
    End Sub

    Private Sub DCSezionale_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCSezionale.Enter
        ' A section cannot be chosen before a register type exists, so focus is sent back to
        ' Combo4.
        If IsNothing.IsNt(C_TipoIva) Then
            Combo4.Focus()
            Exit Sub
        End If
        With DCSezionale
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub DCSezionale_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCSezionale.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            ' Enter or Tab moves on to the month only after a section has been stored. Otherwise
            ' focus stays on the list.
            If Not IsNothing.IsNt(C_Sezionale_Iva) Then
                Mese.Focus()

            End If

        End If
    End Sub

End Class
