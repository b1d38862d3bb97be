' Drives the data-entry chain of the payment-issuing form for project, office, bank account, IBAN,
' SWIFT, bank name, holder, city, current account and state. The handlers share form-level state
' (C_progR, C_sedeCom, C_Valuta, C_Conto, C_Stato and the sql string), and each stores its value
' there before moving focus on. Enter or Tab therefore walks project, account, IBAN, SWIFT, bank
' name, holder, city, current account, office, state and description. F8 and F9 in the project and
' account boxes rebuild those lists through CaricaValoriControlli, with F8 filtering on the typed
' text. Command7 resets the form and loads the office and project lists the chain starts from.
Option Strict Off
Option Explicit On

Imports ADODB
Partial Friend Class PagamentiEmissione4
    Inherits System.Windows.Forms.Form

	'variabile che contiene solo il conto banca filtrato sui conti


    Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DcProgetto.SelectionChangeCommitted
        ' A commit with no selected item leaves C_progR and every dependent field unchanged.
        If DcProgetto.SelectedValue Is Nothing Then Exit Sub
        C_progR = DcProgetto.SelectedValue
        DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)
        If Not IsNothing.IsNt(C_progR) Then
            Me.Cursor = System.Windows.Forms.Cursors.Default
            ' Only project ids above 10000000 take their office from Funzioni.Sede_progetto; for
            ' lower ids C_sedeCom keeps whatever value it had.
            If C_progR > 10000000 Then C_sedeCom = Funzioni.Sede_progetto(C_progR)
            ' With CheckEstero ticked the currency list comes from StringaDcValute; otherwise it
            ' holds only currency 1001, and C_Valuta is forced to it.
            If CheckEstero.CheckState Then
                sql = StringaDcValute()
                CaricaValoriControlli.CaricaCB(DcValute, sql, "descrizione", "id")
            Else
                sql = "SELECT Id,Descrizione FROM Valute WHERE Id = 1001"
                CaricaValoriControlli.CaricaCB(DcValute, sql, "descrizione", "id")

                C_Valuta = 1001
            End If
            
            If Not IsNothing.IsNt(C_Valuta) Then DcValute.Text = CaricaValoriControlli.CaricaValore("Valute", "Descrizione", "id", C_Valuta)
            If Not IsNothing.IsNt(C_ValutaB) Then Valuta.Text = CaricaValoriControlli.CaricaValore("Valute", "Descrizione", "id", C_ValutaB)
            ComboSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_sedeCom)
            ' Fallback when no currency was chosen: take the one tied to Id_SedeGlobale, so the
            ' display below always shows the final C_Valuta.
            If IsNothing.IsNt(C_Valuta) Then
                C_Valuta = ValutaIdeale.F_IdValutaSede(Id_SedeGlobale)
            End If
            DcValute.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_Valuta)

            ' Resets the box text to the stored short title, replacing whatever text the list item
            ' showed.
            DcProgetto.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_progR)
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If
        ' Focus moves to the account box whether or not a project was resolved.
        DCBItem.Focus()

    End Sub
	
	Private Sub DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		' Enter (13) and Tab (9) rerun the same currency and office setup as a committed
		' selection, using the C_progR already stored, since a keypress selects nothing new.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			e.Handled = True
			If Not IsNothing.IsNt(C_progR) Then
				Me.Cursor = System.Windows.Forms.Cursors.Default
				If C_progR > 10000000 Then C_sedeCom = Funzioni.Sede_progetto(C_progR)
				If CheckEstero.CheckState Then
					sql = StringaDcValute
					CaricaValoriControlli.CaricaCB(DcValute, sql, "descrizione", "id")
				Else
					sql = "SELECT Id,Descrizione FROM Valute WHERE Id = 1001"
					CaricaValoriControlli.CaricaCB(DcValute, sql, "descrizione", "id")
					C_Valuta = 1001
				End If
				If Not IsNothing.IsNt(C_Valuta) Then DcValute.Text = CaricaValoriControlli.CaricaValore("Valute", "Descrizione", "id", C_ValutaB)
				If Not IsNothing.IsNt(C_ValutaB) Then Valuta.Text = CaricaValoriControlli.CaricaValore("Valute", "Descrizione", "id", C_ValutaB)
				ComboSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_sedeCom)
				If IsNothing.IsNt(C_Valuta) Then
					C_Valuta = ValutaIdeale.F_IdValutaSede(Id_SedeGlobale)
				End If
				DcValute.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_Valuta)

				
				DcProgetto.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_progR)
				
				Me.Cursor = System.Windows.Forms.Cursors.Default
			End If
			DCBItem.Focus()
		End If
	End Sub
	
	Private Sub DcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		' KeyData divided by &H10000 leaves the modifier bits: Shift gives 1, Control 2, Alt 4.
		' Example: Ctrl+F8 gives 2, so the test below fails.
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		' (Shift And 3) = 0 accepts F8 only when neither Shift nor Control is held; Alt is not
		' checked.
		If KeyCode = System.Windows.Forms.Keys.F8 And (Shift And 3) = 0 Then
			sql = "Select id,titolobreve FROM progetti"
			sql = sql & vbCrLf & " where "
			' F8 keeps projects whose short title contains the typed text and that are not closed
			' (chiuso 0 or null); the text goes through Controlla_Likestringa first.
			sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(DcProgetto.Text) & "%' "
			sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
			CaricaValoriControlli.CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
			' From here on, an error while restoring the text or selection is skipped, so a failed
			' lookup leaves the freshly loaded list usable.
			On Error Resume Next
            DcProgetto.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_progR)
            With DcProgetto
                .Select(0, Len(.Text))
            End With

        End If
        '-----------------
        If KeyCode = System.Windows.Forms.Keys.F9 And (Shift And 3) = 0 Then
            ' F9 loads every project, closed ones included, with no text filter.
            sql = "Select id,titolobreve FROM progetti"
            sql = sql & vbCrLf & "    order by titolobreve"
            CaricaValoriControlli.CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            On Error Resume Next
            DcProgetto.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_progR)
            With DcProgetto
                .Select(0, Len(.Text))
            End With

        End If
    End Sub
	
	Private Sub DcProgetto_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Leave
		' Leaving the project box rebuilds the account list, the same call F9 makes in the account
		' box.
		CaricaDcBitem()
    End Sub

    Private Sub ComboSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles ComboSede.SelectionChangeCommitted
        If ComboSede.SelectedValue Is Nothing Then Exit Sub
        ' The selected value is converted with CDbl before being stored as the office id.
        C_sedeCom = CDbl(ComboSede.SelectedValue)
        ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)

        DcStati.Focus()

    End Sub
	
	Private Sub ComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Enter
		' Entering the box sets C_sedeCom to the project's office for ids above 10000000 only when
		' no office is set yet, so an office picked earlier is kept.
		If C_progR > 10000000 AndAlso IsNothing.IsNt(C_sedeCom) Then
			C_sedeCom = Funzioni.Sede_progetto(C_progR)
			Me.Cursor = System.Windows.Forms.Cursors.Default
		End If
		
		With ComboSede
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub ComboSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			e.Handled = True
			' Enter or Tab advances to the state box only once an office is set; otherwise focus
			' stays here.
			If Not IsNothing.IsNt(C_sedeCom) Then
				DcStati.Focus()
			End If
		End If
    End Sub
    Private Sub DCBItem_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles DCBItem.KeyUp

        If e.KeyValue = 119 Then  'se premuto il tasto F8
            sql = "SELECT "
            sql = sql & vbCrLf & " C.idconto "
            sql = sql & vbCrLf & " ,C.NomeConto+ ' ' + C.contoreport as NomeConto"
            sql = sql & vbCrLf & " ,C.IdGruppi"
            sql = sql & vbCrLf & " ,BS.IdValuta"
            sql = sql & vbCrLf & " from "
            sql = sql & vbCrLf & " conti C"
            sql = sql & vbCrLf & " INNER JOIN GruppiCoge GC on C.idGruppocoge=Gc.IdGruppo "
            sql = sql & vbCrLf & " INNER JOIN BancheSedi BS on C.idConto=BS.idConto "
            ' Accounts offered are those in mastro 3 under groups starting C.IV.1., excluding
            ' report codes ending in .0 and accounts whose GruppiCoge group has BExcl = 1; the
            ' join keeps only accounts with a BancheSedi row.
            sql = sql & vbCrLf & " where C.idmastro = 3 and C.idgruppi like 'C.IV.1.%' and not C.contoreport like '%.0' AND not GC.BExcl = 1"
            ' Single quotes in the typed text are doubled so the text stays inside the LIKE
            ' literal; it is matched against both the report code and the account name.
            sql = sql & vbCrLf & " and ((contoreport like '%" & Replace(DCBItem.Text, "'", "''") & "%')"
            sql = sql & vbCrLf & "       OR (C.NomeConto like '%" & Replace(DCBItem.Text, "'", "''") & "%'))"
            ' When a bank is already set in C_banca, that account is left out of the list.
            If Not IsNothing.IsNt(C_banca) Then
                sql = sql & vbCrLf & " and not C.IdConto = " & C_banca
            End If
            ' With P_Sepa on, only accounts whose BancheSedi state is flagged Sepa=1 in Stati
            ' remain.
            If P_Sepa = True Then
                sql = sql & vbCrLf & " and EXISTS ( SELECT IdStato From Stati Where IdStato = BS.IdStato and Sepa=1)"
            End If
            ' Sorting by group, then currency, then name keeps accounts of the same currency
            ' together within each group.
            sql = sql & vbCrLf & " order by C.IdGruppi,BS.IdValuta, NomeConto"
            CaricaValoriControlli.CaricaCB2(DCBItem, sql, "NomeConto", "Idconto")
            ' An error while restoring the current account's text is ignored, leaving the loaded
            ' list in place.
            On Error Resume Next
            DCBItem.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)

        End If
        If e.KeyValue = 120 Then  'se premuto il tasto F9
            CaricaDcBitem()
        End If

        If e.KeyValue = 46 Then  'se premuto il tasto CANC

            ' Delete clears the chosen account to 0 as well as the text, so later IsNt checks see
            ' no account.
            C_Conto = 0
            DCBItem.Text = ""
        Else

        End If
    End Sub

    Private Sub DCBitem_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DCBItem.SelectionChangeCommitted
        If DCBItem.SelectedValue Is Nothing Then Exit Sub
        C_Conto = DCBItem.SelectedValue
        DCBItem.Text = DCBItem.GetItemText(DCBItem.SelectedItem)

            ' A set account enables the currency box, refreshes the display through Visualizza and
            ' unlocks the IBAN field, which then takes focus.
            If Not IsNothing.IsNt(C_Conto) Then
                DcValute.Enabled = True
                If Not IsNothing.IsNt(C_Conto) Then
                    Visualizza()
                    DIban.Enabled = True
                    DIban.Focus()
                End If
            Else


            End If
        Exit Sub
        MsgBox(Err.Description)
        Resume Next

    End Sub

    Private Sub DCBitem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem.Enter
        ' Errors in the lookup are ignored; when an account is set its name and report code are
        ' reloaded, so any partial text typed earlier is replaced.
        On Error Resume Next
        If Not IsNothing.IsNt(C_Conto) Then
            DCBItem.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
        Else
            DCBItem.Text = ""
        End If
        DCBItem.Select(0, Len(DCBItem.Text))
    End Sub

    Private Sub DCBitem_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            ' Enter or Tab refreshes the display and moves to IBAN only when an account is set.
            If Not IsNothing.IsNt(C_Conto) Then
                Visualizza()
                DIban.Focus()
            Else


            End If
        Else
        End If
    End Sub

    Private Sub DIban_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DIban.Enter
        With DIban
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DIban_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DIban.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            ' The parts are cleared before each check, so values from an earlier IBAN cannot
            ' remain unless VerificaIban sets them again.
            C_Cin = ""
            C_Abi = ""
            C_Cab = ""
            C_Ccorrente = ""
            ' On a valid IBAN, a non-empty P_CCorr is copied into the current-account field.
            If VerificaIban(DIban.Text) Then

                If Not IsNothing.IsNt(P_CCorr) Then
                    DCCorr.Text = P_CCorr
                End If
            End If
            ' Focus moves to SWIFT even when the IBAN check fails.
            DSwift.Focus()
        End If
    End Sub

    Private Sub NomeBD_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NomeBD.Enter
        With NomeBD
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub NomeBD_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NomeBD.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            Intestatario.Focus()
        End If
    End Sub

    Private Sub Intestatario_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Intestatario.Enter
        With Intestatario
            .Select(0, Len(.Text))
        End With

    End Sub

    Private Sub Intestatario_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Intestatario.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            Citta.Focus()
        End If
    End Sub

    Private Sub Citta_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Citta.Enter
        With Citta
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Citta_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Citta.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            DCCorr.Focus()
        End If
    End Sub

    Private Sub DcStati_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcStati.Enter
        ' Reads the state of the bank branch for the chosen account from BancheSedi, using the
        ' shared recordset rrcd0.
        sql = "SELECT IdStato FROM BancheSedi AS ES WHERE Es.IdConto =" & C_Conto
        Dim rcd As ADODB.Recordset = rrcd0
        rcd.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' With no row or a null IdStato, C_Stato keeps its previous value, so the box shows the
        ' last state used.
        If Not rcd.EOF Then
            If Not IsNothing.IsNt(rcd.Fields(0).Value) Then
                C_Stato = rcd.Fields(0).Value


            End If

        End If
        ' The shared recordset is closed here so the next handler can reopen it.
        rcd.Close()
        DcStati.Text = CaricaValoriControlli.CaricaValore("Stati", "DescStato", "idStato", C_Stato)

        With DcStati
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DcStati_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DcStati.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            ' Enter or Tab moves on to the description only once a state is set.
            If Not IsNothing.IsNt(C_Stato) Then
                Description.Focus()
            End If
        End If

    End Sub
    Private Sub DcStati_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DcStati.SelectionChangeCommitted
        If DcStati.SelectedValue Is Nothing Then Exit Sub
        C_Stato = DcStati.SelectedValue
        DcStati.Text = DcStati.GetItemText(DcStati.SelectedItem)
        Description.Focus()
    End Sub
	
	''' <summary>
	''' Resets the form for a new batch: clears the bank filter and batch id, reloads office and
	''' project lists, reads the highest batch number, then rebuilds arrays, layout and totals.
	''' </summary>
	Private Sub Command7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command7.Click
		Dim Rs As ADODB.Recordset
		
		' A DBNull bank becomes 0, so later IsNt checks and the account query see a number.
		If IsDBNull(C_banca) Then
			C_banca = 0
		End If
		
		C_BancaFiltra = 0
		
		Id_Distinta = 0
		
		sql = "Select idsede, città from elencosedi order by città"
		
		
		
		CaricaValoriControlli.CaricaCB(ComboSede, sql, "Città", "idsede")
		' Only projects with chiuso = 0 are loaded here; F8 also admits null, and F9 admits all.
		CaricaValoriControlli.CaricaCB(DcProgetto, "SELECT id,titolobreve from Progetti where chiuso=0 order by titolobreve", "titolobreve", "Id")

		Azzera()
		Rs = rrcd0
		
		' Takes the highest NumeroDistinta among rows with Manuale = 2. When every value is null,
		' C_numerodistinta keeps its previous value.
		sql = "SELECT Max(NumeroDistinta) as Numero from FornitoriPreparaPagamentiManServer WHERE Manuale = 2"
		Rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		
		If Not Rs.EOF Then
			'UPGRADE_WARNING: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
			If Not IsDBNull(Rs.Fields("numero").Value) Then C_numerodistinta = Rs.Fields("numero").Value
		End If
		
		Rs.Close()
		Rs = Nothing
		' Reset order: branch arrays, bank arrays, grid layout, bank controls, issue-mode
		' controls, and finally the totals.
		Azzera() 'resetta gli array contenenti le banchesedi
		
		AzzeraBanca() 'resetta gli array contenenti le banche
		
		Ridimensiona() 'ridimensiona le griglie e aligna il form allo schermo
		
		RidimensioBanche() 'ridim. i controlli relativi alla banca
		
		RidimensionaEmissione()
		'ricostruisce i controlli relativi alla modalità emissione
		'come s eil cliente fosse nuovo
		
		CalcolaTotali()
		
	End Sub


    Private Sub DSWIFT_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DSwift.Enter
        With DSwift
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DSWIFTC_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DSwift.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            NomeBD.Focus()
        End If
    End Sub

    Private Sub DCCorr_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCCorr.Enter
        With DCCorr
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DCCorr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DCCorr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            ' The office box takes focus only once the current-account field passes the IsNt
            ' check.
            If Not IsNothing.IsNt(DCCorr.Text) Then
                ComboSede.Focus()
            End If

        End If
    End Sub
End Class
