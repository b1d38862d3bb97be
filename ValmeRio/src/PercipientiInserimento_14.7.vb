' Runs the detail-entry part of the recipient form: it copies the selected grid row into the edit
' fields, resets the form, saves a detail line when Enter or Tab is pressed in Ref_Nr, and
' rebuilds the account list from the chosen project and option buttons. The methods share
' form-level state, mainly C_ProgettoRendiconto, Cd_conto, C_Valuta and the sql string.
' CaricaDcBItem reads C_ProgettoRendiconto to filter accounts and Cd_conto to pick the shown
' account, so callers set both before calling it. Project selection checks the dates first, then
' reloads the accounts and fills in the locations.
Option Strict Off
Option Explicit On
imports ValmeRio.ModuliUniversali
Partial Friend Class PercipientiInserimento_14
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies the current grid row into the detail fields and the shared account and project
    ''' variables. Each value is copied only when IsNt reports false for its cell; otherwise the
    ''' field or variable keeps whatever value it had before.
    ''' </summary>
    Private Sub Visualizza_dettaglio()
        ' Any error, such as a missing current row, skips only the failing statement, so the
        ' fields can end up partly loaded.
        On Error Resume Next
        ' Cleared first, so the id stays 0 if the method exits early or the id cannot be read.
        Id_Percipienti_dettaglio = 0
        If IsNt(Me.DataGrid1.Rows.Count) = False Then
        Else
            Exit Sub
        End If

        Id_Percipienti_dettaglio = Me.DataGrid1.Rows(Me.DataGrid1.CurrentRow.Index).Cells.Item("IdAutonumber").Value
        If IsNt(Me.DataGrid1.Rows(Me.DataGrid1.CurrentRow.Index).Cells.Item("idconto1").Value) = True Then
        Else
            C_spese = Me.DataGrid1.Rows(Me.DataGrid1.CurrentRow.Index).Cells.Item("idconto1").Value
        End If

        If IsNt(Me.DataGrid1.Rows(Me.DataGrid1.CurrentRow.Index).Cells.Item("idconto").Value) = True Then
        Else
            ' Cd_conto and the project are both set before CaricaDcBItem, because that method
            ' filters by C_ProgettoRendiconto and then shows the account whose id is in Cd_conto.
            Cd_conto = Me.DataGrid1.Rows(Me.DataGrid1.CurrentRow.Index).Cells.Item("idconto").Value
            C_ProgettoRendiconto = Me.DataGrid1.Rows(Me.DataGrid1.CurrentRow.Index).Cells.Item("idprogetto").Value
            CaricaDcBItem()
            Me.DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", Cd_conto)
        End If

        If IsNt(Me.DataGrid1.Rows(Me.DataGrid1.CurrentRow.Index).Cells.Item("eurodepositi").Value) = True Then
        Else
            Eurodepositi.Text = FormatNumber(Me.DataGrid1.Rows(Me.DataGrid1.CurrentRow.Index).Cells.Item("eurodepositi").Value, 2)
        End If

        If IsNt(Me.DataGrid1.Rows(Me.DataGrid1.CurrentRow.Index).Cells.Item("AliquotaIrpef").Value) = True Then
        Else
            AliquotaIrpef.Text = FormatNumber(Me.DataGrid1.Rows(Me.DataGrid1.CurrentRow.Index).Cells.Item("AliquotaIrpef").Value, 2)
        End If

        If IsNt(Me.DataGrid1.Rows(Me.DataGrid1.CurrentRow.Index).Cells.Item("Description").Value) = True Then
        Else
            Description.Text = Me.DataGrid1.Rows(Me.DataGrid1.CurrentRow.Index).Cells.Item("Description").Value
        End If
        On Error Resume Next
        ' The stored flag is multiplied by -1, so a VB True (-1) gives 1 (Checked) and 0 gives
        ' Unchecked.
        Check1.CheckState = Me.DataGrid1.Rows(Me.DataGrid1.CurrentRow.Index).Cells.Item("impiva").Value * -1

        If IsNt(Me.DataGrid1.Rows(Me.DataGrid1.CurrentRow.Index).Cells.Item("Ref_Nr").Value) = True Then
        Else
            Ref_Nr.Text = Me.DataGrid1.Rows(Me.DataGrid1.CurrentRow.Index).Cells.Item("Ref_Nr").Value
        End If
        ' The row's own idprogetto is also assigned before CaricaDcBItem runs, so the account list
        ' above is built for the row's project. It is assigned again here for rows with no account.
        C_ProgettoRendiconto = Me.DataGrid1.Rows(Me.DataGrid1.CurrentRow.Index).Cells.Item("idprogetto").Value
    End Sub
    ''' <summary>
    ''' Re-enables the entry fields for the next detail line and sets the currency back to 1001, the
    ''' same default that Azzera and Carica_Valuta use.
    ''' </summary>
    Private Sub Prepara_inserimento()
        C_Valuta = 1001
        DCBItem.Enabled = True
        Description.Enabled = True
        Eurodepositi.Enabled = True
        Ref_Nr.Enabled = True
	End Sub

    ''' <summary>
    ''' Clears the form's header state and restores its defaults, then clears the detail and
    ''' recomputes the totals and withholding data, in that order.
    ''' </summary>
    Private Sub Azzera()

        ArrContoIrpef = 0

        Me.ImpIrpef.Text = FormatNumber(0, 2)
        Me.DcRitenuta.Text = ""

        ArrContoIrpef = 0

        memorizzaId = 0
        Errore_Dati = False
        C_ProgettoRendiconto = 0
        C_Contatto = 0
        C_ProgettoRendiconto = 0
        Me.DataCombo1.Text = ""
        Me.Combo1.Text = "Debito"
        Me.C_Donor = 0

        Me.DCBItem.Text = ""
        Me.DcProgetto.Text = ""
        Me.ComboSede.Text = ""
        C_Valuta = 1001
        Combo4.Text = "Euro"
        Me.NettoInPercipienti.Text = "0"
        Me.NumeroTransazione.Text = ""
        Me.NumeroFattura.Text = ""
        C_Contatto = 0
        C_ProgettoRendiconto = 0
        Id_Percipienti_dettaglio = 0
        ' A numeric total is kept as it is; any other text, such as "abc", is replaced with
        ' "0,00".
        If Not IsNumeric(Me.TotaleImponibile.Text) Then
            Me.TotaleImponibile.Text = "0,00"
        End If
        If Not IsNumeric(Me.Emolumentolordo.Text) Then
            Me.Emolumentolordo.Text = "0,00"
        End If
        Azzera_dettaglio()
        S_Totaleemolumento()
        CaricaIrpefTemp()
        Totale_Percipienti()
        ' From here on an error does not stop the method, so a failure while resizing the detail
        ' area is ignored.
        On Error Resume Next
        Ridimensiona_dettaglio()
	End Sub
    ''' <summary>
    ''' Enter (13) or Tab (9) saves the detail line; other keys pass through unchanged.
    ''' </summary>
    Private Sub Ref_Nr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Ref_Nr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            ' Keeps only the first 50 characters, so a 60-character reference is saved as its
            ' first 50.
            If Len(Ref_Nr.Text) > 50 Then
                Ref_Nr.Text = Mid(Ref_Nr.Text, 1, 50)
            End If
            ' Errore is reset before saving, so only this Salvataggio_dettaglio call decides
            ' whether the fields are cleared.
            Errore = False
            Salvataggio_dettaglio()
            ' On success the detail is cleared and prepared for the next line; on failure the
            ' entered values stay. In both cases focus goes back to the account list.
            If Errore = False Then
                Azzera_dettaglio()
                Prepara_inserimento()
                DCBItem.Enabled = True
                DCBItem.Focus()
            Else
                DCBItem.Enabled = True
                DCBItem.Focus()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Applies the same 50-character limit when focus leaves the field without Enter or Tab.
    ''' </summary>
    Private Sub Ref_Nr_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Ref_Nr.Leave
        On Error Resume Next
        If Len(Ref_Nr.Text) > 50 Then
            Ref_Nr.Text = Mid(Ref_Nr.Text, 1, 50)
        End If

    End Sub
    ''' <summary>
    ''' When a project is chosen from the list, its dates are checked, the accounts are reloaded for
    ''' it, and its locations are filled in.
    ''' </summary>
    Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcProgetto.SelectionChangeCommitted
        If DcProgetto.SelectedValue Is Nothing Then Exit Sub
        C_ProgettoRendiconto = DcProgetto.SelectedValue

        DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)
        On Error Resume Next
        If IsNt(C_ProgettoRendiconto) = False Then
            ' If ControllaDate rejects the dates, the project is cleared and focus returns to the
            ' date, so no accounts are loaded for it.
            If Not ControllaDate(CDate(DataPercipienti.Text), CDate(DataReport.Text), C_ProgettoRendiconto, Id_SedeGlobale) Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                DcProgetto.Text = ""
                C_ProgettoRendiconto = 0
                DataPercipienti.Focus()
                Exit Sub
            End If
        End If
        ' A failed validity check only shows a warning; processing continues with the same
        ' project.
        If DataValiditaProgetto(CDate(DataReport.Text), C_ProgettoRendiconto) = False Then
            MsgBox(S_NonElDate, MsgBoxStyle.Critical)
        End If
        CaricaDcBItem()
        If IsNt(C_ProgettoRendiconto) = False Then
            ' Project ids above 10000001 take their location from Sede_progetto. Other ids take it
            ' from the contact's idsede, or from Id_SedeGlobale when the contact has none.
            If C_ProgettoRendiconto > 10000001 Then
                ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
                C_SedeCompetenza = Sede_progetto(C_ProgettoRendiconto)
                ' C_SedeAmm is cleared and then, if IsNt reports it empty, replaced with
                ' Id_SedeGlobale before its name is shown.
                C_SedeAmm = 0
                If IsNt(C_SedeCompetenza) = False Then
                    If IsNt(C_SedeAmm) = True Then C_SedeAmm = Id_SedeGlobale
                    ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                    ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
                    If UsaSedeAmm() = True Then
                        ComboSedeAmm.Enabled = True
                        ComboSedeAmm.Focus()
                    Else
                        NrPr.Focus()
                    End If
                End If
            Else
                If IsNt(C_Contatto) = False Then
                    ' Runs only when a contact is set. The recordset is closed straight after
                    ' reading, so rrcd0 can be reused.
                    rrcd0.Open("select idsede from contatti where idcontatto = " & C_Contatto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    If IsNt(rrcd0.Fields("idsede").Value) = False Then
                        C_SedeCompetenza = rrcd0.Fields("idsede").Value
                    Else
                        C_SedeCompetenza = Id_SedeGlobale
                    End If
                    rrcd0.Close()
                    If IsNt(C_SedeCompetenza) = False Then
                        If IsNt(C_SedeAmm) = True Then C_SedeAmm = Id_SedeGlobale
                        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                        ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
                        ' White background for locations taken from the contact; the project
                        ' branch uses &HC0FFFF instead.
                        ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
                    End If
                    ComboSede.Focus()
                End If
            End If
        End If
        Carica_Valuta()
    End Sub
    ''' <summary>
    ''' Sets the currency id to 1001.
    ''' </summary>
    Private Sub Carica_Valuta()
        C_Valuta = 1001
        Exit Sub
    End Sub
    ''' <summary>
    ''' Enter or Tab in the project list repeats the date checks and reloads the accounts for the
    ''' project already held in C_ProgettoRendiconto.
    ''' </summary>
    Private Sub DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress
        ' Nothing happens while IsNt reports that no project is set.
        If IsNt(C_ProgettoRendiconto) = True Then Exit Sub
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If Not ControllaDate(CDate(DataPercipienti.Text), CDate(DataReport.Text), C_ProgettoRendiconto, Id_SedeGlobale) Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                ' The text and C_ProgettoRendiconto are both cleared here.
                DcProgetto.Text = ""
                C_ProgettoRendiconto = 0
                DataPercipienti.Focus()
                Exit Sub
            End If
            If Not DataValiditaProgetto(CDate(DataReport.Text), C_ProgettoRendiconto) Then
                MsgBox(S_NonElDate, MsgBoxStyle.Critical)
            End If
            CaricaDcBItem()
            Carica_Valuta()
            ' Only project 10000001 leaves the location list editable and focused; any other
            ' project locks it and moves focus to NrPr.
            If C_ProgettoRendiconto = 10000001 Then
                ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
                ComboSede.Enabled = True
                Me.ComboSede.Focus()
            Else
                ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
                ComboSede.Enabled = False
                NrPr.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Selecting the whole text on entry means the first key typed replaces the old amount.
    ''' </summary>
    Private Sub TotaleImponibile_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TotaleImponibile.Enter
        On Error Resume Next
        With TotaleImponibile
            .Select(0, Len(.Text))
        End With
        DCBItem.Enabled = True
    End Sub
    Private Sub TotaleImponibile_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TotaleImponibile.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            ' A numeric entry goes through ControllaVirgola and is shown with two decimals;
            ' anything else becomes "0,00".
            If IsNumeric(TotaleImponibile.Text) Then
                ImportoConVirgola = TotaleImponibile.Text
                ControllaVirgola(ImportoConVirgola)
                TotaleImponibile.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                TotaleImponibile.Text = "0,00"
            End If
            DCBItem.Enabled = True
            DCBItem.Enabled = True
            DCBItem.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Fills DcRitenuta with the accounts whose idgruppi starts with 'D.XI.', whose idmastro is 2
    ''' and whose Number is above 0, sorted by their shown name.
    ''' </summary>
    Private Sub CaricaContiIrpef()
        On Error Resume Next
        sql = " select Idconto, "
        sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto from conti"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " idgruppi like 'D.XI.%'"
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " idmastro = 2"
        sql = sql & vbCrLf & " AND Number > 0 "
        sql = sql & vbCrLf & " order by NomeConto + ' ' + ContoReport "
        CaricaCB(DcRitenuta, sql, "NomeConto", "idconto")
        On Error Resume Next
    End Sub
    ''' <summary>
    ''' The three options are made exclusive by hand. Unchecking the others raises their
    ''' CheckedChanged events, but those do nothing when unchecked, so the accounts reload once per
    ''' change.
    ''' </summary>
    Private Sub Option10_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option10.CheckedChanged
        If eventSender.Checked Then
            Option11.Checked = False
            Option12.Checked = False

            CaricaDcBItem()
        End If
    End Sub
    Private Sub Option11_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option11.CheckedChanged
        If eventSender.Checked Then
            Option10.Checked = False
            Option12.Checked = False
            CaricaDcBItem()
        End If
    End Sub
    Private Sub Option12_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option12.CheckedChanged
        If eventSender.Checked Then
            Option10.Checked = False
            Option11.Checked = False
            CaricaDcBItem()
        End If
    End Sub
    ''' <summary>
    ''' Builds the account query from the checked option and C_ProgettoRendiconto, loads it into
    ''' DCBItem, and then shows the account in Cd_conto. Every branch leaves out accounts listed in
    ''' tipoanagrafica and those whose contoreport ends in ".0".
    ''' </summary>
    Private Sub CaricaDcBItem()
        ' Option12 and the default branch build the same query: the accounts of project 10000001,
        ' plus those of the current project when one is set.
        If Option12.Checked = True Then

            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("

            sql = sql & vbCrLf & " (idprogetto = 10000001) "
            sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
            sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " )"

            ' For example, with project 5 an extra "or (idprogetto = 5 and ...)" group is added,
            ' so both projects' accounts appear.
            If IsNt(C_ProgettoRendiconto) = False Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " ("
                sql = sql & vbCrLf & " (idprogetto =  " & C_ProgettoRendiconto & ") "
                sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
                sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
                sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                sql = sql & vbCrLf & " )"
            End If
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"

        ElseIf Option10.Checked = True Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " idprogetto =  "

            If IsNt(C_ProgettoRendiconto) = True Then
                sql = sql & vbCrLf & " 10000001"
            Else
                ' The id is appended on the same line as "idprogetto =", giving for example
                ' "idprogetto =  5".
                sql = sql & C_ProgettoRendiconto
            End If
            sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
            sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"

        ElseIf Option11.Checked = True Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " idprogetto =  "

            If IsNt(C_ProgettoRendiconto) = True Then
                sql = sql & vbCrLf & " 10000001"
            Else
                sql = sql & C_ProgettoRendiconto
            End If
            sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
            sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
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
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " )"

            If IsNt(C_ProgettoRendiconto) = False Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " ("
                sql = sql & vbCrLf & " (idprogetto =  " & C_ProgettoRendiconto & ") "
                sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
                sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
                sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                sql = sql & vbCrLf & " )"
            End If
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        End If
        CaricaCB(DCBItem, sql, "NomeConto", "idconto")
        ' A failed lookup does not raise an error here, so the list stays loaded even when
        ' Cd_conto matches no account.
        On Error Resume Next
        DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", Cd_conto)
    End Sub
    ''' <summary>
    ''' Only F12 does anything; every other key is ignored.
    ''' </summary>
    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
            ' F12 puts the height of the rows shown, and of rows created later, back to 19.
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        Else

        End If
    End Sub

End Class
