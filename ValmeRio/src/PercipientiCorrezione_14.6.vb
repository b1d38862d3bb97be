' Loads one Percipientitesta record and its detail lines into a correction form, and lets the user
' edit each line's account, amount, withholding and currency. Visualizza fills the header from the
' database and ends by recomputing totals, while Visualizza_dettaglio copies the current DataGrid1
' row into the edit fields. The event handlers share module-level ids (C_Contatto,
' C_ProgettoRendiconto, Cd_conto, C_spese, C_Valuta, ArrContoIrpef), so the account list built by
' CaricaDcBItem depends on the project already loaded. Enter and Tab handlers move focus along the
' entry sequence, for example from the account list to Eurodepositi or DcRitenuta, and from the
' withholding combo to Command2.
Option Strict Off
Option Explicit On
Imports ADODB
Partial Friend Class PercipientiCorrezione_14
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the header row for Id_percipienti into the form. rrcd0 and rrcd1 are shared
    ''' recordsets, so each is closed before being reopened with a new query: rrcd1 right after the
    ''' contact lookup, and rrcd0 before it is reused for the project title.
    ''' </summary>
    Private Sub Visualizza()
        ' Id_percipienti is concatenated into the SQL text, so it must hold a numeric id.
        rrcd0.Open("Select * from Percipientitesta where idPercipienti=" & Id_percipienti, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        C_Contatto = rrcd0!idContatto

        ' A zero contact means none is linked, so both supplier account lookups are skipped and
        ' C_Conto and c_conto1 keep whatever values they already had.
        If C_Contatto <> 0 Then
            Variabile_passaggio = C_Contatto
            C_Conto = Funzioni_leggi_conto_fornitori.IdContoRiLeggi(Variabile_passaggio)
            c_conto1 = Funzioni_leggi_conto_fornitori.IdContoRiLeggi_1(Variabile_passaggio)
        End If
        ' This query also runs when C_Contatto is 0; an empty result (EOF) leaves DataCombo1 and
        ' TipoAnagrafica unchanged.
        rrcd1.Open("Select nomesocietà, idtipoanagrafica from contatti where idcontatto=" & C_Contatto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd1.EOF = False Then
            DataCombo1.Text = rrcd1(0)
            TipoAnagrafica = rrcd1(1)
        End If
        rrcd1.Close()

        Combo1.Text = rrcd0!Debito_Credito
        DataPercipienti.Text = rrcd0!DataPercipienti
        NumeroFattura.Text = rrcd0!NumeroFattura
        ' DataFattura may be null, so its text is set only when a value exists; DataReport must
        ' also parse as a date before it is shown.
        If IsNt(rrcd0!DataFattura) = False Then
            DataFattura.Text = rrcd0!DataFattura
        End If
        If (IsDate(rrcd0!DataReport.Value)) Then
            DataReport.Text = rrcd0!DataReport
        End If
        ' From here on errors are ignored, so a null or missing column skips only its own
        ' assignment and execution continues with the next line.
        On Error Resume Next
        C_SedeCompetenza = rrcd0!idsede
        ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
        C_SedeAmm = rrcd0!idsedeamm
        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        NumeroTransazione.Text = rrcd0!numerotransazione
        N_transizione = rrcd0!numerotransazione
        Sede_Passaggio = rrcd0!idsedelocale
        ' These overwrite the values set above: DataFattura is written again without the null
        ' check, and NumeroFattura now takes NumerofatturaAcquisto instead of NumeroFattura.
        DataFattura.Text = rrcd0!DataFattura
        NumeroFattura.Text = rrcd0!NumerofatturaAcquisto
        C_ProgettoRendiconto = rrcd0!idprogetto
        C_Valuta = rrcd0!IdValuta


        Close_rrcd()
        On Error Resume Next
        ' NrPr is derived from the transaction number and local seat just stored in N_transizione
        ' and Sede_Passaggio.
        NrPr.Text = F_NrPr(N_transizione, Sede_Passaggio)

        ' rrcd0 is reused here only to fetch the project title for DcProgetto; the project id
        ' itself stays in C_ProgettoRendiconto.
        If IsNt(C_ProgettoRendiconto) = False Then
            TblInput = "Select titolobreve from progetti where id = " & C_ProgettoRendiconto
            rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd0.EOF = False Then
                rrcd0.MoveFirst()
                DcProgetto.Text = rrcd0!titolobreve
            End If
            rrcd0.Close()
        End If
        Carica_Valuta()

        ' For project ids above 10000001, the competence seat is taken from the project and
        ' ComboSede is highlighted. The administrative seat is copied from it only when empty, and
        ' the currency is reloaded. For example, 10000001 itself does not qualify, but 10000002
        ' does.
        If C_ProgettoRendiconto > 10000001 Then
            ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
            On Error Resume Next
            On Error Resume Next
            C_SedeCompetenza = Sede_progetto(C_ProgettoRendiconto)
            If IsNt(C_SedeCompetenza) = False Then
                If IsNt(C_SedeAmm) And IsNt(C_SedeCompetenza) = False Then
                    C_SedeAmm = C_SedeCompetenza
                    ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                End If
                ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
                Carica_Valuta()
                DCBItem.Focus()
            End If
        End If
        ' Errors are still ignored at this point, so if rrcd0 is already closed,
        ' Totale_Percipienti still runs.
        rrcd0.Close()
        Totale_Percipienti()
    End Sub

    ''' <summary>
    ''' Copies the selected DataGrid1 row into the edit controls, with errors ignored throughout, so
    ''' a missing column or no current row skips only the failing statements. CaricaDcBItem rebuilds
    ''' the account list before Cd_conto is taken from the row, and the item text is then looked up
    ''' again for the row's account.
    ''' </summary>
    Private Sub Visualizza_dettaglio()
        On Error Resume Next

        Id_Percipienti_dettaglio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("id").Value
        Call CaricaDcBItem()

        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("titolobreve").Value) = False Then
            DcProgetto.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("titolobreve").Value
        End If

        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idconto1").Value) = False Then
            C_spese = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idconto1").Value
        End If

        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idconto").Value) = False Then
            Cd_conto = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idconto").Value
            DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", Cd_conto)
        End If

        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("eurodepositi").Value) = False Then
            Eurodepositi.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("eurodepositi").Value, 2)
        End If

        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("AliquotaIrpef").Value) = False Then
            AliquotaIrpef.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("AliquotaIrpef").Value, 2)
        End If
        On Error Resume Next

        ' A Boolean True converts to -1, so multiplying by -1 gives 1 (Checked), and False gives 0
        ' (Unchecked).
        Check1.CheckState = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("impiva").Value * -1

        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Description").Value) = False Then
            Description.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Description").Value
        End If

        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Ref_Nr").Value) = False Then
            Ref_Nr.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Ref_Nr").Value
        End If
        ' Totals are recomputed only after the amount and IRPEF rate fields have been refreshed
        ' from the row.
        S_Totaleemolumento()

    End Sub

    ''' <summary>
    ''' Unlocks the detail fields for a new line; nothing is cleared, so previous values stay until
    ''' the user overwrites them.
    ''' </summary>
    Private Sub Prepara_inserimento()

        DCBItem.Enabled = True
        Description.Enabled = True
        Eurodepositi.Enabled = True
        Ref_Nr.Enabled = True

    End Sub

    ''' <summary>
    ''' Builds the account query for DCBItem from the checked option button, then fills the combo
    ''' with NomeConto as text and idconto as value. Every branch excludes accounts referenced by
    ''' tipoanagrafica and those whose contoreport ends in ".0".
    ''' </summary>
    Private Sub CaricaDcBItem()

        ' Option12 and the final Else build the same query: accounts of project 10000001, plus
        ' those of the current project when one is set. For example, with C_ProgettoRendiconto =
        ' 10000005 the filter becomes (idprogetto = 10000001 ...) or (idprogetto = 10000005 ...).
        If Option12.Checked = True Then

            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " (idprogetto = 10000001) "
            sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
            sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"   '#toglimastro
            sql = sql & vbCrLf & " )"

            If IsNt(C_ProgettoRendiconto) = False Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " ("
                sql = sql & vbCrLf & " (idprogetto =  " & C_ProgettoRendiconto & ") "
                sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
                sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
                sql = sql & vbCrLf & " and not (contoreport like '%.0')"   '#toglimastro
                sql = sql & vbCrLf & " )"
            End If
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"

        ElseIf Option10.Checked = True Then

            ' Option10 lists the accounts of a single project, either the current one or 10000001
            ' when none is set. It shows the report code before the name and orders by code.
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " idprogetto =  "
            If IsNt(C_ProgettoRendiconto) Then
                sql = sql & vbCrLf & " 10000001"
            Else
                sql = sql & C_ProgettoRendiconto
            End If
            sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
            sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"   '#toglimastro
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"

        ElseIf Option11.Checked = True Then

            ' Option11 uses the same single-project filter as Option10, but shows the name first
            ' and orders by name.
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " idprogetto =  "
            If IsNt(C_ProgettoRendiconto) Then
                sql = sql & vbCrLf & " 10000001"
            Else
                sql = sql & C_ProgettoRendiconto
            End If
            sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
            sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"   '#toglimastro
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"

        Else

            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " (idprogetto = 10000001) "
            sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
            sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"   '#toglimastro
            sql = sql & vbCrLf & " )"

            If IsNt(C_ProgettoRendiconto) = False Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " ("
                sql = sql & vbCrLf & " (idprogetto =  " & C_ProgettoRendiconto & ") "
                sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
                sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
                sql = sql & vbCrLf & " and not (contoreport like '%.0')"   '#toglimastro
                sql = sql & vbCrLf & " )"
            End If
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"

        End If
        CaricaCB(DCBItem, sql, "NomeConto", "idconto")
        ' After the list is refilled, the text reselects the account already in Cd_conto; errors
        ' are ignored so an empty Cd_conto does not stop the call.
        On Error Resume Next
        DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", Cd_conto)
    End Sub

    ''' <summary>
    ''' Changing Combo1 recomputes the totals before focus moves on to DataPercipienti.
    ''' </summary>
    Private Sub Combo1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo1.SelectedIndexChanged
        Call Totale_Percipienti()
        DataPercipienti.Focus()
    End Sub

    Private Sub Combo1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Combo1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' KeyAscii 13 is Enter. Marking it handled keeps the key from reaching the combo, and the
        ' same recalculation as a selection change then runs.
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            Call Totale_Percipienti()
            DataPercipienti.Focus()
        End If
    End Sub

    Private Sub DcProgetto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Enter
        ' The project cannot be edited until DataPercipienti and DataReport have text; focus is
        ' sent back to the first empty one.
        If IsNt(DataPercipienti.Text) Then
            DataPercipienti.Focus()
            Exit Sub
        End If
        If IsNt(DataReport.Text) Then
            DataReport.Focus()
            Exit Sub
        End If

        With DcProgetto
            DcProgetto.Select(0, Len(DcProgetto.Text))
        End With

    End Sub

	Private Sub DcProgetto_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Leave
		
		' The currency is reloaded on leaving only when a project id is set.
		If IsNt(C_ProgettoRendiconto) = False Then
			Carica_Valuta()
		End If
		
    End Sub

    Private Sub DcRitenuta_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcRitenuta.Enter
        ' The IRPEF account list is reloaded every time the combo is entered, then all its text is
        ' selected so that typing replaces it.
        Call CaricaContiIrpef()
        With DcRitenuta
            .Select(0, Len(DcRitenuta.Text))
        End With
    End Sub

    Private Sub DcRitenuta_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DcRitenuta.SelectionChangeCommitted

        ' A commit with no selected value does nothing. Otherwise the account goes into
        ' ArrContoIrpef and SalvataggioIrpefTemp runs before focus moves to Command2.
        If DcRitenuta.SelectedValue Is Nothing Then

        Else

            ArrContoIrpef = DcRitenuta.SelectedValue
            DcRitenuta.Text = DcRitenuta.GetItemText(DcRitenuta.SelectedItem)
            SalvataggioIrpefTemp()
            Command2.Focus()

        End If

    End Sub

    Private Sub DcRitenuta_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcRitenuta.KeyPress

        ' Enter (13) or Tab (9) confirms the choice. With no account in ArrContoIrpef, ImpIrpef is
        ' first set to "0,00" (comma decimal) so SalvataggioIrpefTemp runs with a zero amount.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If IsNt(ArrContoIrpef) = False Then

                SalvataggioIrpefTemp()
                Command2.Focus()
            Else
                ImpIrpef.Text = "0,00"
                SalvataggioIrpefTemp()
                Command2.Focus()

            End If

        End If

    End Sub

    Private Sub DCValute_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCValute.SelectionChangeCommitted

        ' The selection path and the Enter key path share the same steps: the description is
        ' reloaded by id, Ridimensiona_dettaglio runs with errors ignored, and focus goes to
        ' TotaleImponibile.
        If DCValute.SelectedValue Is Nothing Then
            Exit Sub

        Else

            C_Valuta = DCValute.SelectedValue
            DCValute.Text = DCValute.GetItemText(DCValute.SelectedItem)
            If IsNt(C_Valuta) = False Then
                DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
                On Error Resume Next
                On Error Resume Next
                Call Ridimensiona_dettaglio()
                TotaleImponibile.Focus()
            End If

        End If

    End Sub

    Private Sub DCValute_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCValute.Enter

        ' An empty currency defaults to id 1001 before its description is shown, so C_Valuta holds
        ' a value once the combo has been entered.
        If IsNt(C_Valuta) = True Then
            C_Valuta = 1001
        End If

        DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
        With DCValute
            DCValute.Select(0, Len(DCValute.Text))
        End With

    End Sub

    Private Sub DCValute_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCValute.KeyPress
        ' Enter re-applies the current C_Valuta without reading the combo's selection, so only a
        ' committed selection changes the currency.
        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            If IsNt(C_Valuta) = False Then
                DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
                On Error Resume Next
                On Error Resume Next
                Call Ridimensiona_dettaglio()
                TotaleImponibile.Focus()
            End If
        End If
    End Sub

    Private Sub DCBItem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem.Enter
        ' Errors from Ridimensiona_dettaglio are ignored, so entering the account combo is never
        ' interrupted.
        On Error Resume Next
        On Error Resume Next
        Call Ridimensiona_dettaglio()
    End Sub

    Private Sub Combo1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo1.Enter
        ' Combo1 cannot be used before a contact is chosen; while C_Contatto is 0, focus goes back
        ' to DataCombo1.
        If C_Contatto = 0 Then
            DataCombo1.Focus()
        End If
    End Sub

    Private Sub Combo1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo1.Leave
        ' Once a contact is set, leaving Combo1 always lands on DataPercipienti.
        If C_Contatto > 0 Then
            DataPercipienti.Focus()
        End If
    End Sub

    Private Sub DCBItem_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCBItem.SelectionChangeCommitted

        If DCBItem.SelectedValue Is Nothing Then

            Exit Sub
        Else

            ' Resets the background from the warning color set by the Tab check in
            ' DCBItem_KeyPress. C_spese is then recomputed from the chosen account via
            ' Conto_Collegato, so it follows Cd_conto.
            DCBItem.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
            Cd_conto = DCBItem.SelectedValue
            DCBItem.Text = DCBItem.GetItemText(DCBItem.SelectedItem)
            C_spese = Conto_Collegato(Cd_conto)

            Eurodepositi.Enabled = True

            Eurodepositi.Focus()

        End If

    End Sub

    Private Sub DCBItem_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem.KeyPress
        ' Tab reaches this handler because DCBItem_PreviewKeyDown marks it as an input key. If
        ' Controlla_progetti_PercipientiTmp fails for the current project, a warning is shown, the
        ' combo is colored and focus stays on it; otherwise focus moves to DcRitenuta.
        If Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If Controlla_progetti_PercipientiTmp(C_ProgettoRendiconto) = False Then
                MsgBox(S_WarnCambiaBLinesPerProg())

                On Error Resume Next
                On Error Resume Next

                Call Ridimensiona_dettaglio()

                DCBItem.BackColor = System.Drawing.ColorTranslator.FromOle(&HFF&)
                DCBItem.Enabled = True
                DCBItem.Focus()
            Else

                DcRitenuta.Focus()
            End If
        Else

            ' Enter needs an account already in Cd_conto. When one is present, C_spese is
            ' refreshed and the amount field is enabled and focused; with no account, nothing
            ' happens.
            If Asc(e.KeyChar) = 13 Then
                e.Handled = True
                If IsNt(Cd_conto) = False Then

                    C_spese = Conto_Collegato(Cd_conto)
                    If IsNt(Cd_conto) = False Then
                        Eurodepositi.Enabled = True
                        Eurodepositi.Focus()
                        Exit Sub

                    End If
                End If
            End If
        End If

    End Sub

    Private Sub DCBItem_PreviewKeyDown(sender As Object, e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles DCBItem.PreviewKeyDown
        ' Tab is treated as an input key here so that KeyPress receives it and runs the project check.
        If e.KeyData = System.Windows.Forms.Keys.Tab Then
            e.IsInputKey = True
        End If
    End Sub


End Class
