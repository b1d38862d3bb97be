' Fills a currency-purchase form from the database and relabels it in the chosen language.
' Visualizza_C first finds the linked transaction pair in partitadoppiacollegate for
' Id_Transferhq, Sede_Passaggio and N_transizione. It then reads the debit and charge rows of the
' outgoing transaction and the header row in Transfershq, and resolves account, project, branch,
' currency and contact names through CaricaValore. All queries share the class-level sql string,
' the rrcd1 recordset and the cn connection, so each query closes rrcd1 before the next one opens
' it. The language combo, through its events, calls TraduciFormTransfersAcquistoValutaCorr.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class TransfersAcquistoValutaCorr
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These labels are given their captions by TraduciFormTransfersAcquistoValutaCorr, together
    ''' with the other numbered labels it sets.
    ''' </summary>
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents Label20 As System.Windows.Forms.Label
    Public WithEvents Label23 As System.Windows.Forms.Label
    Public WithEvents Label24 As System.Windows.Forms.Label
    Public WithEvents Label25 As System.Windows.Forms.Label
    Public WithEvents Label21 As System.Windows.Forms.Label


    Private Sub Visualizza_C()
        ' The form cannot be filled without the transfer id, the branch and the transaction
        ' number, so when IsNothing.IsNt reports any of them, the form closes instead of showing.
        If IsNothing.IsNt(Id_Transferhq) Then
            Me.Close()
            Exit Sub
        End If
        If IsNothing.IsNt(Sede_Passaggio) Then
            Me.Close()
            Exit Sub
        End If
        If IsNothing.IsNt(N_transizione) Then
            Me.Close()
            Exit Sub
        End If
        ' Resets the fields to zero first, so values from an earlier load do not survive a lookup
        ' that finds no row.
        Numerotransazione_S.Text = 0
        Numerotransazione_C.Text = 0
        Bankcharges.Text = "0,00"
        AmountInEuro.Text = "0,00"
        NettoCambiato.Text = "0,00"


        With rrcd1
            ' Matches N_transizione against any of the four transaction columns, so any member of
            ' a linked group finds the same row. Only the first matching row is read.
            sql = "select * from partitadoppiacollegate where idsede = " & Sede_Passaggio
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " numerotransazione = " & N_transizione
            sql = sql & vbCrLf & " or numerotransazione1 = " & N_transizione
            sql = sql & vbCrLf & " or numerotransazione2 = " & N_transizione
            sql = sql & vbCrLf & " or numerotransazione3 = " & N_transizione
            sql = sql & vbCrLf & " )"
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If .EOF = False Then
                ' numerotransazione feeds the _S field and NumeroTransazione1 feeds the _C field.
                ' A null column leaves the field at 0.
                If Not IsNothing.IsNt(.Fields("numerotransazione").Value) Then
                    Numerotransazione_S.Text = .Fields("numerotransazione").Value
                End If
                If Not IsNothing.IsNt(.Fields("NumeroTransazione1").Value) Then
                    Numerotransazione_C.Text = .Fields("NumeroTransazione1").Value
                End If
            Else
                ' With no linked row there is nothing to show, so the recordset is closed and the
                ' form is dismissed.
                .Close()
                Me.Close()
                Exit Sub
            End If

            .Close()
        End With
        If IsNothing.IsNt(Numerotransazione_S.Text) Then
            Exit Sub
        End If
        If IsNothing.IsNt(Numerotransazione_C.Text) Then
            Exit Sub
        End If


        ' Reads the rows of the _S transaction, leaving out the F_ContoInvii account and keeping
        ' only accounts whose idmastro is 2 or 3. The first such row becomes the debit account,
        ' and its withdrawals minus deposits give the euro amount, for example 1000 - 0 = 1000.
        sql = "Select p.idconto,eurodepositi,europrelievi,badge  from partitadoppia P inner join conti C on c.idconto = p.idconto  "
        sql = sql & vbCrLf & " where p.numerotransazione = " & CDbl(Numerotransazione_S.Text)
        sql = sql & vbCrLf & " and p.idsede = " & Sede_Passaggio
        sql = sql & vbCrLf & " and not p.idconto = " & F_ContoInvii()
        sql = sql & vbCrLf & " and  c.idmastro between 2 and 3  "
        'descrizione = "debitorischi"
        On Error GoTo Errore
        With rrcd1
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            With rrcd1
                If .EOF = False Then
                    C_ContoDebito = .Fields("idconto").Value
                    If Not IsNothing.IsNt(.Fields("Badge").Value) Then
                        N_Badge = .Fields("Badge").Value
                    End If
                    AmountInEuro.Text = .Fields("europrelievi").Value - .Fields("eurodepositi").Value
                End If
                .Close()
            End With
        End With

        ' Runs the same query with the idmastro filter inverted, so the first account outside
        ' masters 2 and 3 becomes the charges account. Its deposits minus withdrawals give the
        ' bank charges, for example 12.50 - 0 = 12.50. A Badge found here overwrites the one from
        ' the debit row.
        sql = "Select p.idconto,eurodepositi,europrelievi,badge  from partitadoppia P inner join conti C on c.idconto = p.idconto  "
        sql = sql & vbCrLf & " where p.numerotransazione = " & CDbl(Numerotransazione_S.Text)
        sql = sql & vbCrLf & " and p.idsede = " & Sede_Passaggio
        sql = sql & vbCrLf & " and not p.idconto = " & F_ContoInvii()
        sql = sql & vbCrLf & " and  not c.idmastro between 2 and 3  "

        'descrizione = "costbank"

        With rrcd1
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            With rrcd1
                If .EOF = False Then
                    C_ContoSpese = .Fields("idconto").Value
                    If Not IsNothing.IsNt(.Fields("Badge").Value) Then
                        N_Badge = .Fields("Badge").Value
                    End If
                    Bankcharges.Text = .Fields("eurodepositi").Value - .Fields("europrelievi").Value
                End If
                .Close()
            End With
        End With


        ' Each name is the account's nomeconto joined with contoreport, looked up by idconto.
        DcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoSpese)
        DCBanca1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoDebito)
        ' At this point C_ContoCredito still holds whatever it had before this load. It is read
        ' from Transfershq further down, and DcBanca2 is filled again after that.
        DcBanca2.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoCredito)

        ' With Option Strict Off, adding 0 converts each text to Double, so this subtracts numbers
        ' rather than joining strings. Using the figures above, 1000 - 12.50 = 987.50.
        NettoCambiato.Text = AmountInEuro.Text + 0 - (Bankcharges.Text + 0)


        sql = "Select * from Transfershq where id=" & Id_Transferhq
        With rrcd1
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' This replaces the Errore handler, so from here to the end any failing statement,
            ' such as a null field assigned to a text box, is silently skipped.
            On Error Resume Next
            With rrcd1
                ' A missing header row closes the form, and the values loaded so far are not
                ' shown.
                If .EOF Then
                    Me.Close()
                    Exit Sub
                End If
                Iddate.Text = .Fields("Iddate").Value
                ' The stored grossTransferred replaces the net amount computed above.
                NettoCambiato.Text = .Fields("grossTransferred").Value
                grossbirr.Text = .Fields("grossbirr").Value
                C_ProgettoRendiconto = .Fields("idprogetto").Value
                C_ContoCredito = .Fields("IDContoBanca").Value
                C_ValutaCredito = .Fields("ValutaCaricata").Value
                C_SedeC = .Fields("idsede").Value
                C_SedeAmm = .Fields("IdSedeAmm").Value
                C_Contatto = .Fields("IdProgettoAdmin").Value


                ' When no administrative branch is stored, the competence branch is used for both.
                If IsNothing.IsNt(C_SedeAmm) = True Then
                    C_SedeAmm = C_SedeC
                End If
                .Close()
            End With
        End With
        On Error Resume Next

        ' Filled again now that C_ContoCredito comes from the header's IDContoBanca.
        DcBanca2.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoCredito)

        DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)

        ' Branch, currency and contact names are looked up only when their ids are present, so
        ' null ids leave the combos unchanged.
        If IsNothing.IsNt(C_SedeAmm) = False Then
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        End If

        If IsNothing.IsNt(C_SedeC) = False Then
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
        End If


        If IsNothing.IsNt(C_ValutaCredito) = False Then
            DataCombo2.Text = CaricaValore("valute", "descrizione", "id", C_ValutaCredito)
        End If

        If IsNothing.IsNt(C_Contatto) = False Then
            DataCombo4.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
        End If

        ' Check2 starts unchecked and becomes checked if Controlla_primanota.F_Spuntato returns
        ' True for either transaction of the pair, given the branch.
        Me.Check2.CheckState = System.Windows.Forms.CheckState.Unchecked
        If Controlla_primanota.F_Spuntato(CDbl(Numerotransazione_C.Text), Sede_Passaggio) = True Or Controlla_primanota.F_Spuntato(CDbl(Numerotransazione_S.Text), Sede_Passaggio) = True Then
            Me.Check2.CheckState = System.Windows.Forms.CheckState.Checked
        End If

        ' Carica_Conti and Carica_Conti_C run last, after all ids and texts above have been set.
        Carica_Conti()
        Carica_Conti_C()

        ' Stops normal flow here so the Errore block runs only when an error jumps to it.
        Exit Sub
Errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    Private Sub ComboLingua_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboLingua.SelectedIndexChanged
        ' Choosing a non-empty language hides the combo and relabels the form.
        If ComboLingua.Text <> "" Then ComboLingua.Visible = False : TraduciFormTransfersAcquistoValutaCorr()
    End Sub

    Private Sub ComboLingua_Enter(sender As Object, e As EventArgs) Handles ComboLingua.Enter
        On Error Resume Next

        With ComboLingua
            ' The list is cleared before it is filled, so entering the combo repeatedly does not
            ' add the three codes again.
            .Items.Clear()
            .Items.Add("EN")
            .Items.Add("ES")
            .Items.Add("IT")
        End With

        ' Shows the language returned by F_Lingua and selects the whole text, so typing replaces
        ' it rather than appending.
        ComboLingua.Text = F_Lingua("")

        With ComboLingua
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub ComboLingua_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ComboLingua.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' Enter (13) or Tab (9) confirms the language in the same way as a selection, but only
        ' when some text is present.
        If KeyAscii = 13 Or KeyAscii = 9 Then If Not ComboLingua.Text = "" Then ComboLingua.Visible = False : TraduciFormTransfersAcquistoValutaCorr()
        ' The key is written back unchanged, and it is swallowed only if its code is 0.
        e.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Sets every caption from Id_LinguaClient rather than from the combo text. Any code other than
    ''' EN, ES, PO or FR falls to the Italian captions in Case Else, and Label27 reads BADGE in
    ''' every language.
    ''' </summary>
    Private Sub TraduciFormTransfersAcquistoValutaCorr()

        ' A label that fails to update is skipped, so the rest still get their captions.
        On Error Resume Next

        'indica al programma che se c’è un errore, deve riprendere con l’istruzione successiva
        Select Case Id_LinguaClient
            Case "EN"
                Label1.Text = "Date"
                Label10.Text = "Field"
                Label14.Text = "Account to be debited"
                Label15.Text = "Transaction No"
                Label18.Text = "Expend. in €"
                Label2.Text = "Project"
                Label20.Text = "Gross received"
                Label21.Text = "Purchase of foreign currency"
                Label22.Text = "Branch"
                Label23.Text = "Currency"
                Label24.Text = "Expenditures"
                Label25.Text = "Account to be credited"
                Label26.Text = "Transaction No"
                Label27.Text = "BADGE"
                Label3.Text = "Net €"
                Label6.Text = "Amount in €"
            Case "ES"
                Label1.Text = "Fecha"
                Label10.Text = "Rama Adm."
                Label14.Text = "La cuenta de adeudo"
                Label15.Text = "Número de transacción"
                Label18.Text = "Gastos €"
                Label2.Text = "Proyecto"
                Label20.Text = "Recibida bruto"
                Label21.Text = "Compra de divisas"
                Label22.Text = "Rama Principal"
                Label23.Text = "Moneda"
                Label24.Text = "Cuenta de los gastos"
                Label25.Text = "Cuenta C/partida"
                Label26.Text = "Número de transacción"
                Label27.Text = "BADGE"
                Label3.Text = "€ netos"
                Label6.Text = "Importe en euros"
            Case "PO"
                Label1.Text = "Data"
                Label10.Text = "Filial debitado"
                Label14.Text = "Conta a ser debitada"
                Label15.Text = "Transação Não"
                Label18.Text = "Despesas €"
                Label2.Text = "Projeto"
                Label20.Text = "Bruta recebida"
                Label21.Text = "Compra de moeda"
                Label22.Text = "Filial Comp."
                Label23.Text = "Moeda"
                Label24.Text = "Conta de despesas"
                Label25.Text = "Conta a ser creditada"
                Label26.Text = "Transação Não"
                Label27.Text = "BADGE"
                Label3.Text = "€ Net"
                Label6.Text = "Montante em €"
            Case "FR"
                Label1.Text = "Date"
                Label10.Text = "Branche Adm"
                Label14.Text = "Compte à débiter"
                Label15.Text = "Numéro de transaction"
                Label18.Text = "Dépenses €"
                Label2.Text = "Projet"
                Label20.Text = "Brut reçu"
                Label21.Text = "Achat devise"
                Label22.Text = "Branche Compétence"
                Label23.Text = "Devise"
                Label24.Text = "Compte de dépenses"
                Label25.Text = "Compte à créditer"
                Label26.Text = "Numéro de transaction"
                Label27.Text = "BADGE"
                Label3.Text = "€ net"
                Label6.Text = "Montant en €"
            Case Else
                Label1.Text = "Data"
                Label10.Text = "Sede Amministrativa"
                Label14.Text = "Conto da addebitare"
                Label15.Text = "N° transazione"
                Label18.Text = "Spese in €"
                Label2.Text = "Progetto"
                Label20.Text = "Lordo ricevuto"
                Label21.Text = "Acquisto valuta"
                Label22.Text = "Sede Competenza"
                Label23.Text = "Valuta"
                Label24.Text = "Conto delle spese"
                Label25.Text = "Conto da accreditare"
                Label26.Text = "N° transazione"
                Label27.Text = "BADGE"
                Label3.Text = "Netto €"
                Label6.Text = "Ammontare in €"
        End Select

    End Sub
End Class
