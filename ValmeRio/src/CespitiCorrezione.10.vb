' Edits one cespiti record and deletes it on request. On Load it clears the form, fills the lookup
' combos and shows the record named by Id_Cespite, or closes at once if IsNt(Id_Cespite) is true.
' The key handlers accept a field on Enter or Tab: they normalise it (dates through Formatta_data,
' amounts through ControllaVirgola and FormatNumber) and then move focus along a fixed chain of
' controls. Combo handlers copy the chosen key into shared variables (C_SedeAmm, C_Contatto,
' C_Stato) that other code reads, and the queries go through the shared sql string and the cn
' connection.
Imports ADODB

Partial Friend Class CespitiCorrezione
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only a committed pick changes C_SedeAmm; typing in the combo alone leaves it as it was.
    ''' </summary>
    Private Sub DCSede_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCSede.SelectionChangeCommitted
        If DCSede.SelectedValue Is Nothing Then Exit Sub
        C_SedeAmm = DCSede.SelectedValue
        ' The list text is shown first, then replaced by the città column read from elencosedi for
        ' the same idsede when the key is set.
        DCSede.Text = DCSede.GetItemText(DCSede.SelectedItem)
        If Not IsNt(C_SedeAmm) Then
            DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            DCBItem.Focus()
        End If
    End Sub


    ''' <summary>
    ''' Selecting the whole text on entry lets typing replace the old value; the same pattern is
    ''' used by every Enter handler here.
    ''' </summary>
    Private Sub DCSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCSede.Enter
        With DCSede
            DCSede.Select(0, Len(DCSede.Text))
        End With
    End Sub


    ''' <summary>
    ''' Enter re-reads the city name for the stored C_SedeAmm, so text typed but never committed is
    ''' replaced by the saved choice before focus moves to DCBItem.
    ''' </summary>
    Private Sub DCSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCSede.KeyPress

        If Asc(e.KeyChar) = 13 Then ' INVIOO
            If Not IsNt(C_SedeAmm) Then
                DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                DCBItem.Focus()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Azzera runs before the combo loaders, and the combos are filled before Visualizza, so the
    ''' record's keys can be shown as text in lists that are already loaded.
    ''' </summary>
    Private Sub CespitiCorrezione_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormCespitiCorrezione()
        Azzera()
        Me.CaricaDcProcAcq()

        Me.CaricaDcStati()
        Me.CaricaDcFornitori()
        Me.CaricaDcProgettiL()
        Me.CaricaDcSedi()
        Me.CaricaDcConservazione()
        Me.CaricaDcValute()


        'controllo errore
        On Error Resume Next

        'carico il cespite
        If IsNt(Id_Cespite) Then
            ' With no record to edit the form closes during Load; Exit Sub keeps Visualizza and
            ' Ridimensiona from running on a closed form.
            Close()
            Exit Sub
        End If

        ' The On Error Resume Next above covers only these last calls, so an error in a combo
        ' loader still stops Load.
        Visualizza()
        Ridimensiona()

    End Sub


    Private Sub DataAcquisto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataAcquisto.Enter
        With DataAcquisto
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Enter (13) or Tab (9) validates the date. Formatta_data gets the text and the messaggio
    ''' flag, and the code treats messaggio = True as an accepted date.
    ''' </summary>
    Private Sub DataAcquisto_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataAcquisto.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim messaggio As Boolean

        If KeyAscii = 13 Or KeyAscii = 9 Then

            Dim testoData As String = DataAcquisto.Text
            Formatta_data(testoData, messaggio)
            ' A rejected but non-empty date keeps focus with the text selected for retyping. An
            ' empty rejected date does nothing here.
            If messaggio = False And Not IsNt(testoData) Then
                With DataAcquisto
                    .Select(0, Len(.Text))
                End With
                DataAcquisto.Focus()
            ElseIf messaggio = True Then
                ' The text written back is the form Formatta_data produced, not what was typed.
                DataAcquisto.Text = testoData

                DataTransazione.Focus()
            End If

        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub


    Private Sub DataInProcedura_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataInProcedura.Enter
        With DataInProcedura
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Same date check; an accepted DataInProcedura moves focus on to DataAcquisto.
    ''' </summary>
    Private Sub DataInProcedura_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataInProcedura.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim messaggio As Boolean

        If KeyAscii = 13 Or KeyAscii = 9 Then

            Dim testoData As String = DataInProcedura.Text
            Formatta_data(testoData, messaggio)
            If messaggio = False And Not IsNt(testoData) Then
                With DataInProcedura
                    .Select(0, Len(.Text))
                End With
                DataInProcedura.Focus()
            ElseIf messaggio = True Then
                DataInProcedura.Text = testoData

                DataAcquisto.Focus()
            End If

        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub


    Private Sub Inizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Inizio.Enter
        With Inizio
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Same date check for the start date; an accepted Inizio moves to Fine.
    ''' </summary>
    Private Sub Inizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Inizio.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim messaggio As Boolean

        If KeyAscii = 13 Or KeyAscii = 9 Then

            Dim testoData As String = Me.Inizio.Text
            Formatta_data(testoData, messaggio)
            If messaggio = False And Not IsNt(testoData) Then
                With Inizio
                    .Select(0, Len(.Text))
                End With
                Inizio.Focus()
            ElseIf messaggio = True Then
                Inizio.Text = testoData

                Fine.Focus()
            End If

        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub


    Private Sub Fine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Fine.Enter
        With Fine
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' An accepted Fine moves on to DcBItemFondo1.
    ''' </summary>
    Private Sub Fine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Fine.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim messaggio As Boolean

        If KeyAscii = 13 Or KeyAscii = 9 Then

            Dim testoData As String = Me.Fine.Text
            Formatta_data(testoData, messaggio)
            If messaggio = False And Not IsNt(testoData) Then
                With Fine
                    .Select(0, Len(.Text))
                End With
                Fine.Focus()
            ElseIf messaggio = True Then
                Fine.Text = testoData

                DcBItemFondo1.Focus()
            End If

        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub


    Private Sub DataAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataAmm.Enter
        With DataAmm
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' An accepted DataAmm moves to ImportoAmm, starting the amount chain ImportoAmm, EuroAmm,
    ''' Command3.
    ''' </summary>
    Private Sub DataAmm_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataAmm.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim messaggio As Boolean

        If KeyAscii = 13 Or KeyAscii = 9 Then

            Dim testoData As String = DataAmm.Text
            Formatta_data(testoData, messaggio)
            If messaggio = False And Not IsNt(testoData) Then
                With DataAmm
                    .Select(0, Len(.Text))
                End With
                DataAmm.Focus()
            ElseIf messaggio = True Then
                DataAmm.Text = testoData

                ImportoAmm.Focus()
            End If

        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub

    Private Sub DataInstallazione_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataInstallazione.Enter
        With DataInstallazione
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' An accepted DataInstallazione moves to NumeroFattura.
    ''' </summary>
    Private Sub DataInstallazione_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataInstallazione.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim messaggio As Boolean

        If KeyAscii = 13 Or KeyAscii = 9 Then

            Dim testoData As String = DataInstallazione.Text
            Formatta_data(testoData, messaggio)
            If messaggio = False And Not IsNt(testoData) Then
                With DataInstallazione
                    .Select(0, Len(.Text))
                End With
                DataInstallazione.Focus()
            ElseIf messaggio = True Then
                DataInstallazione.Text = testoData

                NumeroFattura.Focus()
            End If

        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub

    Private Sub Descrizione_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Descrizione.Enter
        With Descrizione
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Only Tab is handled here; Enter is left to the control as it is.
    ''' </summary>
    Private Sub Descrizione_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Descrizione.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 9 Then
            If Not IsNt(Descrizione) Then
                Titolo.Focus()
            End If

        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Unlike the Enter path in DcContatti_KeyPress, a committed pick does not refresh
    ''' C_ContoContatto.
    ''' </summary>
    Private Sub DcContatti_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCContatti.SelectionChangeCommitted
        If DCContatti.SelectedValue Is Nothing Then Exit Sub
        C_Contatto = DCContatti.SelectedValue
        DCContatti.Text = DCContatti.GetItemText(DCContatti.SelectedItem)
        If Not IsNt(C_Contatto) Then
            DCConservazione.Focus()
        End If

    End Sub
    ''' <summary>
    ''' The list holds only contatti whose idtipoanagrafica is 2 or 10, showing NomeSocietà and
    ''' Badge joined by a space and keyed by IdContatto.
    ''' </summary>
    Private Sub CaricaDcFornitori()
        ' anagrafica

        sql = "SELECT  "
        sql = sql & vbCrLf & " IdContatto, "
        sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
        sql = sql & vbCrLf & " From contatti C "
        sql = sql & vbCrLf & " where c.idtipoanagrafica = 2 or  c.idtipoanagrafica = 10"
        sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
        CaricaCB(DCContatti, sql, "nomesocietà", "idcontatto")

        'controllo errore
        On Error Resume Next

        ' The shown text is NomeSocietà alone, while list items carry NomeSocietà plus Badge.
        ' Errors from this lookup are ignored.
        DCContatti.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)

    End Sub


    Private Sub DcContatti_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCContatti.Enter
        With DCContatti
            DCContatti.Select(0, Len(DCContatti.Text))
        End With
    End Sub

    ''' <summary>
    ''' Enter re-reads the combined name for C_Contatto and also reloads C_ContoContatto through
    ''' IdContoRiLeggi before moving to DCConservazione.
    ''' </summary>
    Private Sub DcContatti_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCContatti.KeyPress

        If Asc(e.KeyChar) = 13 Then ' INVIOO
            If Not IsNt(C_Contatto) Then
                DCContatti.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_Contatto)
                C_ContoContatto = IdContoRiLeggi(C_Contatto)
                DCConservazione.Focus()
            End If
        End If

    End Sub
    Private Sub DCContatti_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCContatti.KeyUp
        ' Shift = 0 means F3 without Shift. The contact keys are cleared to 0 so the anagrafica
        ' form starts empty, and this form is hidden rather than closed.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F3 And eventArgs.Shift = 0 Then
            Me.Cursor = Cursors.AppStarting
            C_Contatto = 0
            Id_Fornitore = 0
            Id_Contatto = 0

            LoadForm("anagrafica", True)
            Me.Hide()
            Me.Cursor = Cursors.Default
        End If

        ' F8 reloads the list filtered by the text typed in the combo.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " From contatti C "
            sql = sql & vbCrLf & " where (c.idtipoanagrafica = 2 or  c.idtipoanagrafica = 10)"
            ' The base query already contains where, so InStr is non-zero and the filter is joined
            ' with and.
            If InStr(1, sql, "where") Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo saltaContatti
            End If
            sql = sql & vbCrLf & " and "
saltaContatti:
            ' The typed text goes through Controlla_Likestringa before it is placed in each LIKE
            ' pattern. Typing Ros, for example, keeps rows whose NomeSocietà, Badge or combined
            ' name contains Ros.
            sql = sql & vbCrLf & " (nomesocietà like '%" & Controlla_Likestringa(DCContatti.Text) & "%' "
            sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa(DCContatti.Text) & "%' "
            sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa(DCContatti.Text) & "%') "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            CaricaCB(DCContatti, sql, "nomesocietà", "idcontatto")

            'controllo errore
            On Error Resume Next

            ' After the reload the text is reset from C_Contatto, and the selection below lets the
            ' next search overwrite it.
            DCContatti.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)

            With DCContatti
                .Select(0, Len(.Text))
            End With
        End If

    End Sub

    ''' <summary>
    ''' The chosen state's DescStato is re-read from Stati, and focus moves on to DCContatti.
    ''' </summary>
    Private Sub DCStato_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCStato.SelectionChangeCommitted
        If DCStato.SelectedValue Is Nothing Then Exit Sub
        C_Stato = DCStato.SelectedValue
        DCStato.Text = DCStato.GetItemText(DCStato.SelectedItem)
        If Not IsNt(C_Stato) Then
            DCStato.Text = CaricaValore("Stati", "DescStato", "idStato", C_Stato)
            DCContatti.Focus()
        End If


    End Sub


    Private Sub CaricaDcStati()

        ' C_Stato defaults to 0 so the lookup below always gets a key.
        If IsNt(C_Stato) Then C_Stato = 0

        sql = "SELECT  "
        sql = sql & vbCrLf & " IdStato"
        sql = sql & vbCrLf & " ,DescStato"
        sql = sql & vbCrLf & " From Stati"
        sql = sql & vbCrLf & " order by DescStato"
        CaricaCB(DCStato, sql, "DescStato", "idStato")

        'controllo errore
        On Error Resume Next

        ' Errors from this lookup are ignored, so a key with no row leaves the text as
        ' CaricaValore returns it.
        DCStato.Text = CaricaValore("Stati", "DescStato", "idStato", C_Stato)

    End Sub


    ''' <summary>
    ''' Entering the combo rewrites its text from C_Stato, dropping anything typed earlier that was
    ''' not committed.
    ''' </summary>
    Private Sub DCStato_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCStato.Enter

        If IsNt(C_Stato) Then C_Stato = 0

        DCStato.Text = CaricaValore("Stati", "DescStato", "idStato", C_Stato)
        With DCStato
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DCStato_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCStato.KeyPress

        If Asc(e.KeyChar) = 13 Then ' INVIOO
            If Not IsNt(C_Stato) Then
                DCStato.Text = CaricaValore("Stati", "DescStato", "idStato", C_Stato)
                DCContatti.Focus()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Id_Cespite, Sede_Passaggio and N_transizione are cleared before closing, so a form opened
    ''' later does not pick up this record.
    ''' </summary>
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Id_Cespite = 0
        Sede_Passaggio = 0
        N_transizione = 0
        Close()
    End Sub

    Private Sub Marca_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Marca.Enter
        With Marca
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Enter moves on to DCStato only when IsNt(Marca.Text) is false; otherwise focus stays.
    ''' </summary>
    Private Sub Marca_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Marca.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Then ' INVIOO

            If Not IsNt(Marca.Text) Then

                DCStato.Focus()

            End If
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub Prezzo_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Prezzo.Enter
        With Prezzo
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Enter or Tab formats the price, and empty input becomes "0,00", then Importo is recomputed
    ''' as Prezzo × Quantita. For example 12,50 × 2,00 gives 25,00.
    ''' </summary>
    Private Sub Prezzo_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Prezzo.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then

            On Error Resume Next
            If Not IsNt(Prezzo.Text) Then

                ' ImportoConVirgola is a shared variable reused by every amount handler here. It
                ' is passed through ControllaVirgola before it is formatted to two decimals.
                ImportoConVirgola = Prezzo.Text
                ControllaVirgola(ImportoConVirgola)

                Prezzo.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Prezzo.Text = "0,00"
            End If

            If Not IsNt(Prezzo.Text) And Not IsNt(Quantita.Text) Then
                ' With On Error Resume Next, a failed CDbl skips the product, so importotot stays
                ' 0 and Importo shows zero. The vbFalse argument drops the leading zero, so 0,5
                ' shows as ,50.
                Dim importotot As Decimal

                'importo 
                importotot = (CDbl(Prezzo.Text) + 0) * (CDbl(Quantita.Text) + 0)

                'Virgolonizzo il risultato
                Importo.Text = FormatNumber(importotot, 2, vbFalse)

                ' When C_Valuta equals 1001, Euro repeats the total; otherwise Euro shows the
                ' Cambio value formatted to two decimals.
                If C_Valuta = 1001 Then
                    'Virgolonizzo il risultato
                    Euro.Text = FormatNumber(importotot, 2, vbFalse)
                Else
                    Euro.Text = FormatNumber(Cambio, 2, vbFalse)
                End If

            End If

            Quantita.Focus()

        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub

    Private Sub Quantita_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Quantita.Enter
        With Quantita
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Same as the Prezzo handler, with the fields swapped: formats Quantita, recomputes Importo
    ''' and Euro, then moves to Euro.
    ''' </summary>
    Private Sub Quantita_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Quantita.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then


            On Error Resume Next
            If Not IsNt(Quantita.Text) Then

                ImportoConVirgola = Quantita.Text
                ControllaVirgola(ImportoConVirgola)

                Quantita.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Quantita.Text = "0,00"
            End If


            If Not IsNt(Prezzo.Text) And Not IsNt(Quantita.Text) Then
                Dim importotot As Decimal

                'importo 
                importotot = (CDbl(Prezzo.Text) + 0) * (CDbl(Quantita.Text) + 0)

                'Virgolonizzo il risultato
                Importo.Text = FormatNumber(importotot, 2, vbFalse)

                If C_Valuta = 1001 Then
                    'Virgolonizzo il risultato
                    Euro.Text = FormatNumber(importotot, 2, vbFalse)
                Else
                    Euro.Text = FormatNumber(Cambio, 2, vbFalse)
                End If


            End If


            Euro.Focus()

        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub ImportoAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImportoAmm.Enter
        With ImportoAmm
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Formats the amount, with empty input becoming "0,00", and moves to EuroAmm. No total is
    ''' computed here.
    ''' </summary>
    Private Sub ImportoAmm_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ImportoAmm.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then

            On Error Resume Next
            If Not IsNt(ImportoAmm.Text) Then

                ImportoConVirgola = ImportoAmm.Text
                ControllaVirgola(ImportoConVirgola)

                ImportoAmm.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                ImportoAmm.Text = "0,00"
            End If

            EuroAmm.Focus()
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Nothing happens when no record is loaded or when the user answers No to S_AskClearTable.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If IsNt(Id_Cespite) Then Exit Sub

        If MsgBox(S_AskClearTable, vbYesNo) = vbNo Then Exit Sub


        'controllo errore
        On Error Resume Next
        ' On Error Resume Next is active, so if this delete fails the check below shows the
        ' error and leaves the form open without touching the depreciation rows.
        Err.Clear()
        cn.Execute("Delete from cespiti where idcespite = " & Id_Cespite)
        If Err.Number <> 0 Then
            MsgBox(Err.Description)
            Exit Sub
        End If

        ' Deletes every cespitiammortamenti row whose idcespite no longer exists in cespiti. That
        ' covers this record's rows and any other orphans, and errors here are not checked.
        sql = "delete from cespitiammortamenti where not exists (Select idcespite from cespiti where idcespite = cespitiammortamenti.idcespite)"
        cn.Execute(sql)

        ' Clearing Id_Cespite before Close stops a later opener from loading the deleted record.
        Id_Cespite = Nothing
        Close()

    End Sub

    Private Sub EuroAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles EuroAmm.Enter
        With EuroAmm
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Formats EuroAmm like ImportoAmm, with empty input becoming "0,00", and moves focus to
    ''' Command3.
    ''' </summary>
    Private Sub EuroAmm_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles EuroAmm.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            On Error Resume Next
            If Not IsNt(EuroAmm.Text) Then

                ImportoConVirgola = EuroAmm.Text
                ControllaVirgola(ImportoConVirgola)

                EuroAmm.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                EuroAmm.Text = "0,00"
            End If


            Command3.Focus()
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Select-all on entry, as for the other amount fields.
    ''' </summary>
    Private Sub QuotaAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles QuotaAmm.Enter
        With QuotaAmm
            .Select(0, Len(.Text))
        End With
    End Sub

End Class
