' Drives a VAT line entry form: the three option buttons pick which account query fills DCBItem,
' the register combo DCSezionale sets the registration date from that register's stored last
' dates, and the DCIvaTrattamento combo sets rate and deduction and locks or unlocks the other
' fields. The methods share form-level state rather than parameters: C_ProgettoRendiconto,
' C_Conto, C_traiva, Sezionale_Iva, tipoiva, the connection cn and the single recordset rrcd0,
' which CaricaDataReg and Visualizza_Valuta open and close in turn. The register and treatment
' combos send focus back to Combo4 until tipoiva is set. Pressing Enter in Ref_Nr moves focus to
' NrPr, and Enter in NrPr moves it on to DescrizioneRiga.
Option Strict Off
Option Explicit On
Imports ADODB
Partial Friend Class I_Iva
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' CheckedChanged also fires when a button is cleared, so the Checked test lets only the newly
    ''' checked button reload. Clearing Option12 here re-enters its handler, which then does nothing
    ''' because Checked is false.
    ''' </summary>
    Private Sub Option11_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option11.CheckedChanged
        If eventSender.Checked Then
            Option10.Checked = False
            Option12.Checked = False
            ' The query in CaricaDcBitem depends on which option is checked, so the two other
            ' options are cleared before it runs.
            Call CaricaDcBitem()
        End If
    End Sub

    Private Sub Option12_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option12.CheckedChanged
        If eventSender.Checked Then
            Option10.Checked = False
            Option11.Checked = False
            Call CaricaDcBitem()
        End If
    End Sub
    Private Sub Ref_Nr_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Ref_Nr.Enter
        With Ref_Nr
            ' Selecting the whole text lets typing replace the value instead of appending to it.
            .Select(0, Len(.Text))
        End With

    End Sub
    Private Sub Ref_Nr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Ref_Nr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)


        ' Character 13 is Enter; marking it handled stops the keystroke from reaching the box
        ' before focus moves on.
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            NrPr.Focus()
        End If

    End Sub
    Private Sub NrPr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NrPr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)


        If KeyAscii = 13 Then
            eventArgs.Handled = True

            ' A disabled control cannot take focus, so DescrizioneRiga is enabled first.
            DescrizioneRiga.Enabled = True
            DescrizioneRiga.Focus()
        End If

    End Sub
    Private Sub NrPr_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles NrPr.Enter
        With NrPr
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Prepara_inserimento()

        ' Resets the form for a new entry and also zeroes tuttibi and C_ValutaOld.
        Call Azzera()
        Call Ridimensiona()
        tuttibi = 0
        Me.Cursor = System.Windows.Forms.Cursors.Default
        C_ValutaOld = 0
    End Sub

    Private Sub Visualizza_Valuta()
        ' When no currency is set yet, one is taken from the rows of the per-PC temporary table
        ' TempLgg plus NomePc whose idValuta is not null.
        If Not IsNt(C_Valuta) Then
            DataCombo3.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
        Else
            TblInput = "Select idValuta from TempLgg" & NomePc & " where not idValuta is null group by idValuta"
            rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
            ' Error trapping starts only after Open, so a failing Open still raises. On an empty
            ' result, MoveFirst and the field read fail silently, C_Valuta keeps its previous
            ' value and Close still runs.
            On Error Resume Next
            rrcd0.MoveFirst()
            C_Valuta = rrcd0.Fields("IdValuta").Value
            rrcd0.Close()
            DataCombo3.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)

        End If

    End Sub
    ''' <summary>
    ''' Fills the edit controls from row N_riga of the table named in NomeTemp. Because errors are
    ''' skipped, any field that fails to read leaves its control showing its old text.
    ''' </summary>
    Private Sub Visualizza()
        Dim rrcd11 As ADODB.Recordset
        On Error Resume Next
        If IsNt(N_riga) Then Exit Sub
        rrcd11 = New ADODB.Recordset
        rrcd11.Open("Select * from  " & NomeTemp & " where idtransazione=" & N_riga, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
        If Not IsNt(rrcd11.Fields("IdConto").Value) Then
            C_Conto = rrcd11.Fields("IdConto").Value
        Else
            ' A null account is stored as 0, and the lookup below then shows whatever CaricaValore
            ' returns for idconto 0.
            C_Conto = 0
        End If

        ' Same nomeconto plus ContoReport expression that the Option11 and Option12 lists use as
        ' their labels.
        DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_Conto)
        ' Two decimals using the current culture's separators, so 1234.5 is shown as 1234.50 with
        ' that culture's grouping.
        ImportoDepositi.Text = FormatNumber(rrcd11.Fields("ImportoDepositi").Value, 2)
        ImportoPrelievi.Text = FormatNumber(rrcd11.Fields("ImportoPrelievi").Value, 2)
        Eurodepositi.Text = FormatNumber(rrcd11.Fields("eurodepositi").Value, 2)
        Europrelievi.Text = FormatNumber(rrcd11.Fields("europrelievi").Value, 2)
        Aliquota.Text = rrcd11.Fields("Aliquota").Value
        Detrazione.Text = rrcd11.Fields("QuotaDeduzione").Value
        ' A null description leaves the text already in DescrizioneRiga in place rather than
        ' blanking it.
        If Not IsNt(rrcd11.Fields("Description").Value) Then
            DescrizioneRiga.Text = rrcd11.Fields("Description").Value
        End If

        If Not IsNt(rrcd11.Fields("idprogettorendiconto").Value) Then
            C_ProgettoRendiconto = rrcd11.Fields("idprogettorendiconto").Value
        End If

        ' VisualizzaTrattamentoIva runs last because, for a Tipo of 89 or less, it clears Aliquota
        ' and Detrazione and refills them from IvaTrattamento, replacing the values just read from
        ' the row.
        If Not IsNt(rrcd11.Fields("Traiva").Value) Then
            C_traiva = rrcd11.Fields("Traiva").Value
            If Not IsNt(C_traiva) Then
                Call VisualizzaTrattamentoIva()
            End If
        End If
        rrcd11.Close()
    End Sub
    Private Sub CaricaDcBitem()
        ' Carica dc richiede il tipo di conto per le varie scelte primarie
        ' di entrate/uscite/bilancio

        If Option12.Checked Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("

            sql = sql & vbCrLf & " (idprogetto = 10000001) "
            If Not IsNt(C_ProgettoRendiconto) Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " (idprogetto =  " & C_ProgettoRendiconto & ") "
            End If
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " and not exists (Select idconto from Tipoanagrafica TA where idconto = conti.idconto)"
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"

        ElseIf Option10.Checked Then


            ' Option10 lists a single project, C_ProgettoRendiconto or else 10000001, and puts
            ' ContoReport first in both the label and the sort order.
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " idprogetto =  "
            If IsNt(C_ProgettoRendiconto) Then


                sql = sql & vbCrLf & " 10000001"

            Else
                ' No line break is added here because the value continues the "idprogetto =" text;
                ' both branches produce valid SQL.
                sql = sql & C_ProgettoRendiconto
            End If
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " and not exists (Select idconto from Tipoanagrafica TA where idconto = conti.idconto)"
            sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"

        ElseIf Option11.Checked Then


            ' Option11 uses the same single-project filter as Option10 but with NomeConto first.
            ' The two NOT conditions appear in swapped order, which gives the same result.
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
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and not exists (Select idconto from Tipoanagrafica TA where idconto = conti.idconto)"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        Else

            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("

            sql = sql & vbCrLf & " (idprogetto = 10000001) "
            If Not IsNt(C_ProgettoRendiconto) Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " (idprogetto =  " & C_ProgettoRendiconto & ") "
            End If
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " and not exists (Select idconto from Tipoanagrafica TA where idconto = conti.idconto)"
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"

        End If

        ' Items show the NomeConto alias and carry Idconto as their value.
        Call CaricaValoriControlli.CaricaCB(DCBItem, sql, "NomeConto", "Idconto")

        On Error Resume Next
        ' Reloading the list can clear the displayed text, so the current C_Conto description is
        ' written back. A failed lookup is ignored.
        DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)


    End Sub

    ''' <summary>
    ''' SelectionChangeCommitted fires only on a user choice, not when code sets the value. Dates
    ''' before C_DataDef move to the first of the following month. In December, DateSerial receives
    ''' month 13 and rolls it over to January 1 of the next year.
    ''' </summary>
    Private Sub DCSezionale_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DCSezionale.SelectionChangeCommitted
        'Se cambia il valore della DCSezionale
        If DCSezionale.SelectedValue Is Nothing Then Exit Sub

        'variabile sezionale uguale al valore della DCSezionale selezionato
        Sezionale_Iva = DCSezionale.SelectedValue

        'contenuto della DCSezionale uguale al contenuto della DCSezionale selezionato
        DCSezionale.Text = DCSezionale.GetItemText(DCSezionale.SelectedItem)

        'controlla se la variabile Sezionale_Iva(variabile privata) contiene qualcosa
        If Not IsNt(Sezionale_Iva) Then

            'chiama una subroutines nella quale c'e l'aggiornamento della data
            CaricaDataReg()

            'controlla se la data registrazione è inferiore alla variabile privata C_DataDef
            If CDate(Data.Text) < C_DataDef Then

                'la data di registrazione diventa il primo giorno del mese successivo alla variabile privata
                Data.Text = DateSerial(Year(C_DataDef), Month(C_DataDef) + 1, 1)
            End If

            'abilita il controllo data
            Data.Enabled = True

            'prende il focus
            Data.Focus()

        End If

    End Sub

    ''' <summary>
    ''' This stops a register from being chosen before tipoiva, which CaricaDataReg needs in order
    ''' to pick purchase or sales dates, has been set.
    ''' </summary>
    Private Sub DCSezionale_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCSezionale.Enter

        'controlla se la variabile tipoiva ha qualcosa all'interno
        If IsNt(tipoiva) Then
            Combo4.Focus()
        Else

            'seleziona tutto il contenuto di DCSezionale
            With DCSezionale
                .Select(0, Len(.Text))
            End With

        End If

    End Sub
    ''' <summary>
    ''' Enter (13) or Tab (9) confirms the register already held in Sezionale_Iva. It repeats the
    ''' date logic of SelectionChangeCommitted and relabels the combo as the first two characters of
    ''' the id plus the description, so id 12345 shows as "12 " followed by the description.
    ''' </summary>
    Private Sub DCSezionale_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCSezionale.KeyPress

        'se premo il tasto invio/enter oppure tab
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then

            'la pressione del tasto invio/enter non ha effetto sulla finestra/tastiera (resta tutto come prima)
            e.Handled = True

            'se il valore della variabile Sezionale_Iva non e vuoto visualizza la descrizione del sezionale e aggiorna la data
            If Not IsNt(Sezionale_Iva) Then
                DCSezionale.Text = CaricaValore("ivasezionale", "LEFT(CAST(id AS NVARChar(18)), 2) + ' ' + descrizione  as descrizione", "id", Sezionale_Iva)

                CaricaDataReg()
                If CDate(Data.Text) < C_DataDef Then

                    'il campo data registrazione diventa il primo giorno del mese successivo
                    Data.Text = DateSerial(Year(C_DataDef), Month(C_DataDef) + 1, 1)
                End If

                'abilita il controllo data
                Data.Enabled = True

                'focus sul campo data
                Data.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' For A or AR, the later of UltimaDataAcquisti and UltimaDataAcquistir is chosen. If the first
    ''' is strictly later it is used as is; otherwise the day after the second is used, and
    ''' DateSerial rolls day 32 into the next month. V, VR and VD do the same with the sales
    ''' columns. Any other tipoiva leaves Data unchanged.
    ''' </summary>
    Private Sub CaricaDataReg()
        'apre una tabella che verra utilizzata nel controllo if per compilare il documento
        TblInput = " select UltimaDataAcquisti,UltimaDataAcquistir, UltimaDatavendite, UltimaDatavenditer from ivasezionale where id = " & Sezionale_Iva
        ' Open sits outside the Try, so if it fails there is no Close. Once it succeeds, Finally
        ' always frees rrcd0 for its next use, even when CDate fails on a null date and the error
        ' goes to the caller.
        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
        Try


        'controlla se dentro la variabile c'e un valore di tipo A(acquisto) o AR(acquisto razionalizzazioni)
        If Not rrcd0.EOF Then
            If (tipoiva = "A" Or tipoiva = "AR") Then 'per gli acquisti

                If CDate(rrcd0.Fields("UltimaDataAcquisti").Value) > CDate(rrcd0.Fields("UltimaDataAcquistir").Value) Then

                    Data.Text = rrcd0.Fields("UltimaDataAcquisti").Value
                    ' Data_definitiva keeps the date proposed here, separately from later edits to
                    ' Data.
                    Data_definitiva = Data.Text
                Else
                    Data.Text = DateSerial(Year(rrcd0.Fields("UltimaDataAcquistir").Value), Month(rrcd0.Fields("UltimaDataAcquistir").Value), Day(rrcd0.Fields("UltimaDataAcquistir").Value) + 1)
                    Data_definitiva = Data.Text
                End If

            Else
                If tipoiva = "V" Or tipoiva = "VR" Or tipoiva = "VD" Then  'e vendite

                    'stesso metodo
                    If CDate(rrcd0.Fields("UltimaDatavendite").Value) > CDate(rrcd0.Fields("UltimaDatavenditer").Value) Then
                        Data.Text = rrcd0.Fields("UltimaDatavendite").Value
                        Data_definitiva = Data.Text
                    Else
                        Data.Text = DateSerial(Year(rrcd0.Fields("UltimaDatavenditer").Value), Month(rrcd0.Fields("UltimaDatavenditer").Value), Day(rrcd0.Fields("UltimaDatavenditer").Value) + 1)
                        Data_definitiva = Data.Text
                    End If
                End If

            End If

        End If

        Finally
            rrcd0.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Reads description, Sigla and Tipo of treatment C_traiva. Tipo above 89 (90 locks, 89 does
    ''' not) disables the account, treatment, badge, reference, number and currency fields and
    ''' colors them yellow. Otherwise it reloads rate and deduction and re-enables those fields in
    ''' white. Failed lookups are skipped by On Error Resume Next.
    ''' </summary>
    Private Sub VisualizzaTrattamentoIva()

        On Error Resume Next

        DCIvaTrattamento.Text = CaricaValore("IvaTrattamento", "Descrizione", "IdAutoNumber", C_traiva)

        TraIva.Text = CaricaValore("IvaTrattamento", "Sigla", "IdAutoNumber", C_traiva)

        C_tipo = CaricaValore("IvaTrattamento", "Tipo", "IdAutoNumber", C_traiva)

        If C_tipo > 89 Then
            DCBItem.Enabled = False
            DCIvaTrattamento.Enabled = False
            DcBadge.Enabled = False
            Ref_Nr.Enabled = False
            NrPr.Enabled = False
            DataCombo3.Enabled = False

            DCBItem.BackColor = System.Drawing.Color.Yellow
            DCIvaTrattamento.BackColor = System.Drawing.Color.Yellow
            DcBadge.BackColor = System.Drawing.Color.Yellow
            Ref_Nr.BackColor = System.Drawing.Color.LightYellow
            NrPr.BackColor = System.Drawing.Color.LightYellow
            DataCombo3.BackColor = System.Drawing.Color.Yellow
        Else
            Aliquota.Text = ""
            Detrazione.Text = ""

            Dim appAliquota As String
            appAliquota = CaricaValore("IvaTrattamento", "Aliquota", "IdAutoNumber", C_traiva)

            ' When Aliquota is empty the rate falls back to the Articolo column converted to
            ' Double.
            If IsNt(appAliquota) Then appAliquota = CDbl(CaricaValore("IvaTrattamento", "Articolo", "IdAutoNumber", C_traiva))
            Aliquota.Text = appAliquota

            Detrazione.Text = CaricaValore("IvaTrattamento", "QuotaDetrazione", "IdAutoNumber", C_traiva)

            DCBItem.Enabled = True
            DCIvaTrattamento.Enabled = True
            DcBadge.Enabled = True
            Ref_Nr.Enabled = True
            NrPr.Enabled = True
            DataCombo3.Enabled = True

            DCBItem.BackColor = System.Drawing.Color.White
            DCIvaTrattamento.BackColor = System.Drawing.Color.White
            DcBadge.BackColor = System.Drawing.Color.White
            Ref_Nr.BackColor = System.Drawing.Color.White
            NrPr.BackColor = System.Drawing.Color.White
            DataCombo3.BackColor = System.Drawing.Color.White
        End If
    End Sub

    Private Sub DCIvaTrattamento_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCIvaTrattamento.Enter

        ' Same guard as DCSezionale_Enter: without tipoiva, focus returns to Combo4.
        If IsNt(tipoiva) Then
            Combo4.Focus()
        Else
            If IsNt(C_traiva) Then
                C_traiva = 1
            End If

            ' When F_TotaleFattura returns False, or treatment 1 is current, the full list is
            ' loaded and C_traiva is forced back to 1. Otherwise treatment 1 is excluded by the
            ' idautonumber > 1 filter.
            If Not F_TotaleFattura() Or C_traiva = 1 Then
                '--- CARICA ALIQUOTE

                TblInput = "SELECT IdAutoNumber, Sigla, Tipo, Articolo, Aliquota, Descrizione, DetrazioneIva, QuotaDetrazione"
                TblInput = TblInput & " From IvaTrattamento"
                TblInput = TblInput & "  ORDER BY Tipo, Articolo, Aliquota, DetrazioneIva, QuotaDetrazione"

                CaricaValoriControlli.CaricaCB(DCIvaTrattamento, TblInput, "descrizione", "IdAutoNumber")

                C_traiva = 1


            Else


                TblInput = "SELECT IdAutoNumber, Sigla, Tipo, Articolo, Aliquota, Descrizione, DetrazioneIva, QuotaDetrazione"
                TblInput = TblInput & " From IvaTrattamento"
                TblInput = TblInput & " where idautonumber > 1 "
                TblInput = TblInput & "  ORDER BY Tipo, Articolo, Aliquota, DetrazioneIva, QuotaDetrazione"

                CaricaValoriControlli.CaricaCB(DCIvaTrattamento, TblInput, "descrizione", "IdAutoNumber")

            End If

            ' Refreshes rate, deduction and the locked state for the C_traiva chosen above before
            ' the text is selected.
            Call VisualizzaTrattamentoIva()

            On Error Resume Next
            With DCIvaTrattamento
                .Select(0, Len(.Text))
            End With

        End If

    End Sub
    Private Sub DCIvaTrattamento_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DCIvaTrattamento.SelectionChangeCommitted
        If DCIvaTrattamento.SelectedValue Is Nothing Then Exit Sub
        ' The selected IdAutoNumber becomes C_traiva, and VisualizzaTrattamentoIva then applies
        ' it. Focus goes to DCBItem in either branch.
        C_traiva = DCIvaTrattamento.SelectedValue
        DCIvaTrattamento.Text = DCIvaTrattamento.GetItemText(DCIvaTrattamento.SelectedItem)
        Call VisualizzaTrattamentoIva()

        If C_traiva = 1 Then
            DCBItem.Focus()
        Else

            DCBItem.Focus()
        End If

    End Sub

    Private Sub DCIvaTrattamento_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCIvaTrattamento.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True

            On Error Resume Next

            ' This path does not read SelectedValue. It reapplies whatever C_traiva already holds
            ' from the last committed selection or from the Enter handler.
            If Not IsNt(C_traiva) Then
                Call VisualizzaTrattamentoIva()
                If C_traiva = 1 Then

                    DCBItem.Focus()
                Else
                    DCBItem.Focus()
                End If
            End If


        End If
    End Sub

    Private Sub DescrizioneRiga_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles DescrizioneRiga.Enter
        ' An empty box or the text "Inserisci" is replaced by a default built from DataCombo2 and
        ' the invoice number. A 55-character name plus " Fatt.Num. " plus "12" comes to 68
        ' characters and is cut to the first 60.
        If IsNt(DescrizioneRiga.Text) Or DescrizioneRiga.Text = "Inserisci" Then
            DescrizioneRiga.Text = DataCombo2.Text & " Fatt.Num. " & NumeroFattura.Text
            If Len(DescrizioneRiga.Text) > 60 Then
                DescrizioneRiga.Text = Mid(DescrizioneRiga.Text, 1, 60)
            End If

        End If
        With DescrizioneRiga
            .Select(0, Len(.Text))
        End With
    End Sub

End Class
