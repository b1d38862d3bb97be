' A project report screen. It checks the dates, interim number and revision number the user enters
' before it prints a budget-and-progress report. It works out the next interim period and the
' latest revision from the datereport table, sets up the project and budget-table state when the
' form loads, and translates the captions into the client language. The handlers share
' module-level state. Load sets StringaNome and the revision, the start-date key handler fills
' DataInizio and ArrDate(0), and ControllaInterim sets Id_periodo. Command9_Click then reads all
' of these, so it only works after those values have been filled.
Partial Friend Class ReportProgetti
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Prints the budget and progress report. The checks run in order, and the first one that fails
    ''' exits without printing: a date in DCInterim, a budget table name, start date, end date and
    ''' project, start date not after end date, dates in Inizio and DataProroga, and a numeric
    ''' revision. Only after all of them pass is the report data built and the Access report opened.
    ''' </summary>
    Private Sub Command9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command9.Click

        ' If DCInterim does not hold a date, focus goes back to it so the user can correct it, and
        ' nothing is printed.
        If IsDate(DCInterim.Text) = False Then
            DCInterim.Focus()
            Exit Sub
        End If
        'verify table name
        If IsNothing.IsNt(StringaNome) Then
            Exit Sub
        End If


        If IsNothing.IsNt(DataInizio) Or IsNothing.IsNt(DataFine) Or IsNothing.IsNt(Id_Progetto) Then
            MsgBox(S_NonCompleto)
            DataCombo3.Focus()
            Exit Sub
        End If
        ' This compares the two dates, so a start of 1 March with an end of 28 February stops here
        ' with the wrong-date message.
        If DataInizio > DataFine Then
            MsgBox(S_WrongDate)
            DataCombo3.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(DataInizio) Or IsNothing.IsNt(DataFine) Or IsNothing.IsNt(Id_Progetto) Then
            MsgBox(S_NonCompleto)
            DataCombo3.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(Inizio.Text) Or IsNothing.IsNt(DataProroga.Text) Then
            MsgBox(S_WrongDate)
            DataCombo3.Focus()
            Exit Sub
        End If
        ' Both fields are converted with CType to DateTime in the print call below, so text that
        ' is not a date has to be rejected here.
        If Not IsDate(Inizio.Text) Or Not IsDate(DataProroga.Text) Then
            MsgBox(S_WrongDate)
            DataCombo3.Focus()
            Exit Sub
        End If

        ' Revisions goes through CInt in the print call, so "2a" is rejected here while "2"
        ' passes.
        If Not IsNumeric(Revisions.Text) Then
            MsgBox(S_NonCompleto)
            Revisions.Focus()
            Exit Sub
        End If

        Cursor = System.Windows.Forms.Cursors.AppStarting

        ' The interim number is copied from Id_periodo, which ControllaInterim derives from the
        ' latest report period.
        N_Interim = Id_periodo
        Cursor = System.Windows.Forms.Cursors.AppStarting
        ' Arguments, in order: the budget table, the revision, the interim number, the date array
        ' (ArrDate(0) holds the start date confirmed with Enter), the end date, the extension date
        ' and the start date.
        StampaRicevuta.StampaBudgetSal(StringaNome, CInt(Revisions.Text), N_Interim, ArrDate, DataFine, CType(DataProroga.Text, DateTime), CType(Inizio.Text, DateTime))
        StampaRicevuta.StampaBudget()
        Close_rrcd()
        RefreshLinks()
        Dim NomeReport$
        ' Exho chooses which of the two Access reports is opened.
        If Exho Then
            NomeReport = "BudgetAndSal"
        Else
            NomeReport = "BudgetAndSalNoe"
        End If
        Visible = True
        ' Opens the chosen report from the database at Percorso_db; the cursor goes back to normal
        ' afterwards.
        AccessReport(Percorso_db, NomeReport, 2)
        Cursor = System.Windows.Forms.Cursors.Default
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub
	''' <summary>
	''' Stores the committed currency id in Id_Valuta. A commit with no selected value leaves the
	''' earlier currency unchanged. Focus then moves on to Command4.
	''' </summary>
	Private Sub DataCombo3_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo3.SelectionChangeCommitted
		If DataCombo3.SelectedValue Is Nothing Then Exit Sub
		Id_Valuta = 1001
		Id_Valuta = DataCombo3.SelectedValue
		DataCombo3.Text = DataCombo3.GetItemText(DataCombo3.SelectedItem)
		Command4.Focus()
	End Sub
	Private Sub DataCombo3_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo3.KeyPress
        ' Enter (13) or Tab (9) moves focus to Command4.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then Command4.Focus()
	End Sub
    ''' <summary>
    ''' When Enter is pressed with text in the box, Formatta_data checks the typed start date, and
    ''' the code then reads valida and Val_Data back. If it fails, the text is selected so it can be
    ''' retyped. If it passes, the formatted value goes into the box, DataInizio and ArrDate(0), and
    ''' focus moves to DCInterim. Enter on an empty box does nothing.
    ''' </summary>
    Private Sub Datainiziotrans_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Datainiziotrans.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            If IsNothing.IsNt(Datainiziotrans.Text) = False Then
                Val_Data = Datainiziotrans.Text
                Formatta_data(Val_Data, valida)
                If valida = False Then
                    With Datainiziotrans
                        .Select(0, Len(.Text))
                    End With
                    Datainiziotrans.Focus()
                Else
                    Datainiziotrans.Text = Val_Data
                    DataInizio = Val_Data
                    ArrDate(0) = DataInizio
                    DCInterim.Focus()
                End If
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Selecting the whole text on entry lets the next typing replace the old date.
    ''' </summary>
    Private Sub Datainiziotrans_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Datainiziotrans.Enter
        With Datainiziotrans
            .Select(0, Len(.Text))
        End With
	End Sub
    ''' <summary>
    ''' Works out the interim period number and the latest revision number for the current project
    ''' and shows them in Colonne and Revisions. It exits before running any query when DataFine is
    ''' not a date or no project is set.
    ''' </summary>
    Private Sub ControllaInterim()
        If Not IsDate(DataFine) Then Exit Sub
        If IsNothing.IsNt(Id_Progetto) Then Exit Sub
        'Esaminiamo se per il periodo richiesto è stato approvato un Interim.
        'Se si , allora è logico farci mostrare solo  l'ultimo rapporto effettuato
        sql = "Select max(iddata) as iddata, periodo from datereport"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " id = " & CStr(Id_Progetto)
        sql = sql & vbCrLf & " And KindOfReport = 'Report'"
        sql = sql & vbCrLf & " And IdData <=" & StringaData(DataFine)
        sql = sql & vbCrLf & " And IdData <=" & StringaData(DataProroga.Text)
        sql = sql & vbCrLf & " group BY periodo"
        sql = sql & vbCrLf & " order BY IdData,periodo"
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' With no report yet, the project is in period 1.
        If rrcd1.EOF = True Then
            Id_periodo = 1
            Colonne.Text = CStr(Id_periodo)
        Else
            ' Example: if the last report is period 3 dated 31 March and DataFine is 30 June, the
            ' result is period 4. If that report were dated 30 June itself, the date is not
            ' earlier, so the result stays 3.
            rrcd1.MoveLast()
            Id_periodo = rrcd1.Fields("periodo").Value
            If CDate(rrcd1.Fields("iddata").Value) < DataFine Then
                Id_periodo += 1
            End If
        End If
        Colonne.Text = CStr(Id_periodo)
        rrcd1.Close()
        ' Same shape of query for 'Revision' rows, limited only by the end date. The last row's
        ' periodo becomes the revision number, or 0 when there are no rows.
        sql = "Select max(iddata) as iddata, periodo from datereport"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " id = " & CStr(Id_Progetto)
        sql = sql & vbCrLf & " And KindOfReport = 'Revision'"
        sql = sql & vbCrLf & " And IdData <=" & StringaData(DataFine)
        sql = sql & vbCrLf & " group BY periodo"
        sql = sql & vbCrLf & " order BY IdData,periodo"
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd1.EOF = True Then
            N_revisione = 0
            Revisions.Text = CStr(N_revisione)
        Else
            rrcd1.MoveLast()
            N_revisione = rrcd1.Fields("periodo").Value
            Revisions.Text = CStr(N_revisione)
        End If
        rrcd1.Close()
        Revisions.Text = CStr(N_revisione)
    End Sub
    Private Sub ReportProgetti_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
    End Sub
    ''' <summary>
    ''' Hides the language combo, translates the captions, defaults the accounting name, empties two
    ''' scratch tables and fills the project combo. Then, for the selected project, it loads the
    ''' dependent combos, the revision and the budget table name. On Error Resume Next means a
    ''' failing step is skipped and the steps after it still run.
    ''' </summary>
    Private Sub ReportProgetti_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        ComboLingua.Visible = False
        ComboLingua.Text = Id_LinguaClient
        TraduciFormReportProgetti()
        If IsNothing.IsNt(NomeContabilità) Then
            NomeContabilità = "Partitadoppia"
        End If
        ' Both scratch tables are emptied on every load, so they start with no rows left from an
        ' earlier use of this form.
        sql = "delete from tmprevision"
        cnn.Execute(sql)
        sql = "delete from tmpreport"
        cnn.Execute(sql)
        CaricaCB(DcProgettoL, "SELECT ID,TitoloBreve From progetti    ORDER BY Titolobreve", "TitoloBreve", "id")
        On Error Resume Next
        DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", Id_Progetto)
        ' Everything after this needs a project id. With none, loading stops here and StringaNome
        ' keeps whatever value it already had.
        If IsNothing.IsNt(Id_Progetto) Then Exit Sub
        Carica_combo()
        DCInterim.Focus()
        Stringa = DataInizio
        Revisions.Text = 0
        ' When VerificaBudget returns true, the revision comes from Seleziona_revisione and the
        ' table name from Nome_TabellaBudgetRaggr, falling back to NomeTabellaBudget when that is
        ' empty. Otherwise the user is warned and NomeTabellaBudget is used.
        If VerificaBudget(Id_Progetto) Then

            N_revisione = Seleziona_revisione(Id_Progetto)
            Revisions.Text = CStr(N_revisione)
            StringaNome = Nome_TabellaBudgetRaggr(Id_Progetto)
            If IsNothing.IsNt(StringaNome) Then StringaNome = NomeTabellaBudget
        Else
            MsgBox(S_NoBudget)
            'se non c'è il budget raggruppato si suppone che l'utente voglia la vista normale.
            StringaNome = NomeTabellaBudget
        End If
        ' The currency is taken from the project only when none is set yet, so a currency already
        ' chosen survives a reload.
        If IsNothing.IsNt(Id_Valuta) Then
            Id_Valuta = F_ValutaReport(Id_Progetto)
        End If
    End Sub
    Private Sub ReportProgetti_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Errors while going back to the previous form are ignored, so closing never stops on
        ' them.
        On Error Resume Next
        Back_Form()
    End Sub
	Private Sub MeseAnnoFiscale_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MeseAnnoFiscale.TextChanged
		' Every change selects all the text, so each keystroke replaces the whole content rather
		' than adding to it.
		With MeseAnnoFiscale
			.Select(0, Len(.Text))
		End With
	End Sub
	Private Sub MeseAnnoFiscale_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles MeseAnnoFiscale.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Any key pressed while the box already has text moves focus to Command16.
        If IsNothing.IsNt(MeseAnnoFiscale.Text) = False Then Command16.Focus()
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
	''' <summary>
	''' Selecting everything on entry lets a new revision number overwrite the old one.
	''' </summary>
	Private Sub Revisions_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Revisions.Enter
		With Revisions
			.Select(0, Len(.Text))
		End With
		
	End Sub
    Private Sub Revisions_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Revisions.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' On Enter or Tab, an empty revision becomes 0, which passes the numeric check in
        ' Command9_Click, and focus moves to Command5.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNothing.IsNt(Revisions.Text) Then
                Revisions.Text = CStr(0)
            End If
            Command5.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True

        End If
    End Sub
    ''' <summary>
    ''' Sets the button and label captions from Id_LinguaClient. EN, ES, PO and FR each have their
    ''' own branch, and any other code gets the Italian captions. On Error Resume Next lets the
    ''' remaining captions still be set if one assignment fails.
    ''' </summary>
    Private Sub TraduciFormReportProgetti()
        'Traduciamo la videata 
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Command1.Text = "Local Expend."
                Command10.Text = "Staff"
                Command11.Text = "Detail charges"

                Command15.Text = "Trial Balance"
                Command16.Text = "Budget and Expenses Fiscal Year"
                Command20.Text = "Detail Charges + C/Accounts"
                Command21.Text = "Detail B.Lines and Currency"
                Command22.Text = "Detail B.Line"
                Command23.Text = "Total Expenses for B.Item"
                Command24.Text = "Exchange rates by Project"
                Command25.Text = "MAE - Budget and Interim"
                Command29.Text = "Purchases with Npw-Form"
                Command3.Text = "Expenses"
                Command30.Text = "Expenditures by Date"
                Command37.Text = "Total Expend. (Curr )"
                Command4.Text = "Budget and Interim"
                Command5.Text = "Budget and Revision"
                Command6.Text = "Non Local Expend."
                Command7.Text = "Total non Local Exp."
                Command8.Text = "Total Local Exp."
                Command9.Text = "WIP"
                DatafinetransEtichetta.Text = "To"
                DatainiziotransEtichetta.Text = "From"
                Etichetta14.Text = "Currency"
                Etichetta29.Text = "Revisions"
                Etichetta8.Text = "Project"
                Frame1.Text = "Budgets"
                Label1.Text = "Nr. Interim"
                Label2.Text = "Month Closing Fiscal Year"
                Label3.Text = "Eligibility"

            Case "ES"
                Command1.Text = "Gastos Local - Detalles"
                Command10.Text = "Funcionários"
                Command11.Text = "Cargos Detalle"

                Command15.Text = "Balance de verificaciòn"
                Command16.Text = "Presupuesto y Gastos Año fiscal"
                Command20.Text = "Cargos Detalle + C/Cuentas"
                Command21.Text = "B.Lines detalle y moneda"
                Command22.Text = "Detalle Rubros"
                Command23.Text = "Gastos totales del artículo B."
                Command24.Text = "Cambio de proyecto"
                Command25.Text = "MAE - Presupuesto y provisional"
                Command29.Text = "Las compras con NPW-Form"
                Command3.Text = "Gastos Local"
                Command30.Text = "Gastos por fecha"
                Command37.Text = "Gastos totales (Monedas)"
                Command4.Text = "Presupuesto y Interim"
                Command5.Text = "Presupuesto y Revisiones"
                Command6.Text = "Gastosen Italia"
                Command7.Text = "Total gastos HQ"
                Command8.Text = "Gastos totales en sitio"
                Command9.Text = "PDT"
                DatafinetransEtichetta.Text = "A"
                DatainiziotransEtichetta.Text = "Del"
                Etichetta14.Text = "Moneda"
                Etichetta29.Text = "Enmienda"
                Etichetta8.Text = "Proyecto"
                Frame1.Text = "Presupuestos"
                Label1.Text = "Nr. Interino"
                Label2.Text = "Mes de cierre del año fiscal"
                Label3.Text = "Elegibilidad"

            Case "PO"
                Command1.Text = "Despesas Local"
                Command10.Text = "Personal"
                Command11.Text = "Despesas Detalhe"

                Command15.Text = "Balanço de Verificação"
                Command16.Text = "Orçamento e Despesas Ano fisc."
                Command20.Text = "Detalhe despesa C +/Comptes"
                Command21.Text = "B.Lines detalhe e Moeda"
                Command22.Text = "Detalhe Cuenta"
                Command23.Text = "Despesas totais para B.Item"
                Command24.Text = "Câmbio em projeto"
                Command25.Text = "MAE - Orçamento e Interim"
                Command29.Text = "Compras com NPW-Form"
                Command3.Text = "Despesas Local"
                Command30.Text = "Despesas por Data"
                Command37.Text = "Despesa Total (moedas)"
                Command4.Text = "Orçamento e Interim"
                Command5.Text = "Orçamento e Revisões"
                Command6.Text = "Costo Italia"
                Command7.Text = "Total gastos Local"
                Command8.Text = "Total despesas no local"
                Command9.Text = "PDT"
                DatafinetransEtichetta.Text = "A"
                DatainiziotransEtichetta.Text = "De"
                Etichetta14.Text = "Moeda"
                Etichetta29.Text = "Revisões"
                Etichetta8.Text = "Projeto"
                Frame1.Text = "Orçamentos"
                Label1.Text = "Nr. Interim"
                Label2.Text = "Mês encerramento Ano fisc."
                Label3.Text = "Elegibilidade"

            Case "FR"
                Command1.Text = "Dépenses Locales - Détails"
                Command10.Text = "Personnel"
                Command11.Text = "Détail Dépenses"

                Command15.Text = "Rapport de vérification"
                Command16.Text = "Budget et dépenses"
                Command20.Text = "Détail dépenses C +/Comptes"
                Command21.Text = "Détail  B.Lines  et devise"
                Command22.Text = "Détail B.Line"
                Command23.Text = "Dépenses totales pour l'article B."
                Command24.Text = "Taux de change projet"
                Command25.Text = "MAE - Budget et intérimaire"
                Command29.Text = "Achats avec SNP-Form"
                Command3.Text = "Dépenses Loco"
                Command30.Text = "Dépenses par date"
                Command37.Text = "Dépenses totales (Devises)"
                Command4.Text = "Budget et intérimaire"
                Command5.Text = "Budget et révisions"
                Command6.Text = "Dépenses non Locales"
                Command7.Text = "Total des frais non Locales"
                Command8.Text = "Les dépenses totales Locales"
                Command9.Text = "ADT"

                DatafinetransEtichetta.Text = "Un"
                DatainiziotransEtichetta.Text = "De"
                Etichetta14.Text = "Devise"
                Etichetta29.Text = "Révisions"
                Etichetta8.Text = "Projet"
                Frame1.Text = "Budgets"
                Label1.Text = "Nr. Intérimaire"
                Label2.Text = "Mois Année fermeture fisc."
                Label3.Text = "Admissibilité"

            ' Default branch: the Italian captions, used for every language code not listed above.
            Case Else

                Command1.Text = "Spese Loco - dettagli"
                Command10.Text = "Staff"
                Command11.Text = "Dettaglio Spese"

                Command15.Text = "Bilancio di Verifica"
                Command16.Text = "Budget e Spese Anno Fiscale"
                Command20.Text = "Dettaglio Spese  + C/partite"
                Command21.Text = "Dettaglio B.Items e Valuta"
                Command22.Text = "Dettaglio  B.Item"
                Command23.Text = "Totale Spese per B.Item"
                Command24.Text = "Tassi di Cambio per progetto"
                Command25.Text = "MAE - Budget e Interim"
                Command29.Text = "Acquisti Con Procedura Loco"
                Command3.Text = "Spese"
                Command30.Text = "Onery x Data"
                Command37.Text = "Totale Spese (Valute)"
                Command4.Text = "Budget e Interim"
                Command5.Text = "Budget e Revisioni"
                Command6.Text = "Spese non Loco - Dett"
                Command7.Text = "Totale Spese non Loco"
                Command8.Text = "Totale spese loco"
                Command9.Text = "SAL"
                DatafinetransEtichetta.Text = "Al"
                DatainiziotransEtichetta.Text = "Dal"
                Etichetta14.Text = "Valuta"
                Etichetta29.Text = "Revisioni"
                Etichetta8.Text = "Progetto"
                Frame1.Text = "Budgets"
                Label1.Text = "Nr. Interim"
                Label2.Text = "Mese chiusura Bilancio Fiscale"
                Label3.Text = "Eleggibilità"

        End Select
    End Sub
End Class
