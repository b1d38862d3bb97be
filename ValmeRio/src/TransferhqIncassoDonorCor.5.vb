' Shows one donor-cashing funds transfer read from the double-entry tables and lets the user
' switch the form's captions between languages. Visualizza takes the module-level transaction
' number and branch and loads the row posted on the donor-credit account. It then loads the
' counterpart row of the same transaction and the linked transaction number, and fills the
' controls and the module-level C_ variables from them. The ComboLingua handlers fill the language
' list when the combo is entered. When a choice is made, by selection or by Enter/Tab, they hide
' the combo and call TraduciFormTransferHqIncassoDonorCor, which relabels the controls. Option
' Strict Off lets database values go into text and numeric variables without explicit conversion.
Option Strict Off
Option Explicit On

Imports ADODB
Partial Friend Class TransferhqIncassoDonorCor
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' N_transizione and Sede_Passaggio must be set before this is called; if IsNt holds for
    ''' either, both are reset to 0 and no control is filled. The three queries run in a fixed
    ''' order, and each later one overwrites the module-level values the earlier one set.
    ''' </summary>
    Private Sub Visualizza()
        Dim rs As ADODB.Recordset
        If IsNt(N_transizione) Or IsNt(Sede_Passaggio) Then
            N_transizione = 0
            Sede_Passaggio = 0
        Else
            rs = New ADODB.Recordset
            NumerotransazioneIncasso.Text = N_transizione
            With rs
                ' First query: the row of this transaction and branch posted on the account that
                ' F_AvereIntroitiDonor returns, the donor credit side; only the first returned row
                ' is read.
                sql = "select * from partitadoppia"
                sql = sql & vbCrLf & " where "
                sql = sql & vbCrLf & " idconto = " & F_AvereIntroitiDonor
                sql = sql & vbCrLf & " and "
                sql = sql & vbCrLf & " numerotransazione = " & N_transizione
                sql = sql & vbCrLf & " and "
                sql = sql & vbCrLf & " idsede = " & Sede_Passaggio
                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If Not .EOF Then
                    Iddate.Text = rs.Fields("dataTransazione").Value
                    Description.Text = rs.Fields("Description").Value
                    C_Contatto = rs.Fields("idContatto").Value
                    ' Overwrites Iddate with DataReport, so the dataTransazione value set just
                    ' above is not what stays shown.
                    Iddate.Text = rs.Fields("DataReport").Value
                    If Not IsNt(rs.Fields("Badge").Value) Then
                        N_Badge = rs.Fields("Badge").Value
                    End If
                    C_Valuta_2 = rs.Fields("IdValuta").Value
                    ' Rows in currency 1001 show a gross amount of 0, while every other currency
                    ' shows importoprelievi.
                    If C_Valuta_2 <> 1001 Then
                        Grossbirr.Text = rs.Fields("importoprelievi").Value
                    Else
                        Grossbirr.Text = 0
                    End If
                    NetTransferred.Text = rs.Fields("europrelievi").Value
                    C_ProgettoRendiconto = rs.Fields("idprogettorendiconto").Value
                    C_SedeCompetenza = rs.Fields("IdSedeCompetenza").Value
                    C_SedeAmm = rs.Fields("IdSedeAmm").Value
                End If
                .Close()
            End With
            With rs
                ' Second query: any row of the same transaction and branch on another account, the
                ' counterpart side. Because it runs second, its values replace those from the
                ' first row when a row is found. It is the only place C_contobanca is set, so with
                ' no row that variable keeps its previous value.
                sql = "select * from partitadoppia"
                sql = sql & vbCrLf & " where "
                sql = sql & vbCrLf & " not idconto = " & F_AvereIntroitiDonor()
                sql = sql & vbCrLf & " and "
                sql = sql & vbCrLf & " numerotransazione = " & N_transizione
                sql = sql & vbCrLf & " and "
                sql = sql & vbCrLf & " idsede = " & Sede_Passaggio
                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If Not .EOF Then
                    Iddate.Text = rs.Fields("dataTransazione").Value
                    Description.Text = rs.Fields("Description").Value
                    ' Unlike the first query, the contact is replaced here only when the
                    ' counterpart row has one, so a null here keeps the first row's contact.
                    If Not IsNt(rs.Fields("idContatto").Value) Then
                        C_Contatto = rs.Fields("idContatto").Value
                    End If
                    C_contobanca = rs.Fields("idconto").Value
                    Iddate.Text = rs.Fields("DataReport").Value
                    If Not IsNt(rs.Fields("Badge").Value) Then
                        N_Badge = rs.Fields("Badge").Value
                    End If
                    C_Valuta_2 = rs.Fields("IdValuta").Value
                    C_ProgettoRendiconto = rs.Fields("idprogettorendiconto").Value
                    C_SedeCompetenza = rs.Fields("IdSedeCompetenza").Value
                    C_SedeAmm = rs.Fields("IdSedeAmm").Value
                End If
                .Close()
            End With
            With rs
                sql = "select * from partitadoppiacollegate"
                sql = sql & vbCrLf & " where "
                sql = sql & vbCrLf & " numerotransazione = " & N_transizione
                sql = sql & vbCrLf & " and "
                sql = sql & vbCrLf & " idsede = " & Sede_Passaggio
                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If Not .EOF Then
                    Numerotransazione.Text = rs.Fields("NumeroTransazione1").Value
                End If
                .Close()
            End With
            Check2.CheckState = System.Windows.Forms.CheckState.Unchecked
            ' The box is ticked when F_Spuntato reports either the linked transaction or the
            ' cashing transaction as marked for this branch.
            If F_Spuntato(CDbl(Numerotransazione.Text), Sede_Passaggio) Or F_Spuntato(CDbl(NumerotransazioneIncasso.Text), Sede_Passaggio) Then Check2.CheckState = System.Windows.Forms.CheckState.Checked
            ' CaricaValore is called with a table, the column to show, the key column and the key
            ' value, and turns each stored id into display text.
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            C_ContoDebitoAppoggio = F_AvereIntroitiDonor
            C_ContoDebito = F_AvereIntroitiDonor()
            ContoAvereDonor.Text = CaricaValore("conti", "Nomeconto", "idconto", C_ContoDebito)
            DCBanca1.Text = CaricaValore("conti", "Nomeconto", "idconto", C_contobanca)
            Combo7.Text = CaricaValore("conti", "nomeconto", "idconto", F_AvereIntroitiDonor)
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
            DataCombo3.Text = CaricaValore("valute", "descrizione", "id", C_Valuta_2)
            ' Formatting runs after both queries, so the final amounts get two decimals, for
            ' example 1234.5 becomes 1,234.50 under a culture that groups with commas.
            Grossbirr.Text = FormatNumber(Grossbirr.Text, 2)
            NetTransferred.Text = FormatNumber(NetTransferred.Text, 2)
            'SUL Contatto principale
            If Not IsNt(N_Badge) Then
                ' N_Badge is only assigned when a row has a badge, so it can still hold a value
                ' from an earlier call. When set, the contact id that F_IdBadge returns replaces
                ' the idContatto read above.
                C_Contatto = F_IdBadge(N_Badge)
                DataCombo2.Text = CaricaValore("contatti", "nomesocietà + ' ' + badge", "idcontatto", F_IdBadge(N_Badge))
            End If
        End If
    End Sub

    Private Sub ComboLingua_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.SelectedIndexChanged

        ' An empty choice is ignored; hiding the combo means it offers one choice per showing.
        If ComboLingua.Text = "" Then Exit Sub
        ComboLingua.Visible = False
        TraduciFormTransferHqIncassoDonorCor()

    End Sub
    Private Sub ComboLingua_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.Enter

        ' With On Error Resume Next, a failure in F_Lingua or Select leaves the combo partly
        ' filled without raising an error.
        On Error Resume Next
        With ComboLingua
            ' The list is rebuilt on every entry, so repeated entries do not add duplicates.
            ' Select then highlights the whole text, so typing replaces it.
            .Items.Clear()
            .Items.Add("EN")
            .Items.Add("ES")
            .Items.Add("IT")

            .Text = F_Lingua("")
            .Select(0, Len(.Text))
        End With

    End Sub

    Private Sub ComboLingua_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboLingua.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Enter (13) and Tab (9) confirm the typed language the same way a list selection does.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If ComboLingua.Text = "" Then Exit Sub
            ComboLingua.Visible = False
            TraduciFormTransferHqIncassoDonorCor()

        End If
        ' KeyAscii is never changed above, so the same character is written back, and Handled is
        ' only set when the typed character is NUL.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' The switch is on Id_LinguaClient, not on the combo's text. The combo offers EN, ES and IT,
    ''' while the cases are EN, ES, PO and FR, so IT and any other code get the Italian captions. On
    ''' Error Resume Next lets a failing assignment skip to the next label.
    ''' </summary>
    Private Sub TraduciFormTransferHqIncassoDonorCor()

        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"

                Label1.Text = "Date"
                Label11.Text = "Transaction No"
                Label13.Text = "Account to be credited"
                Label18.Text = "Currency"
                Label19.Text = "Rate computed"
                Label2.Text = "Project"
                Label20.Text = "Account funds transfer"
                Label21.Text = "Cashed Donor"
                Label22.Text = "Branch"
                Label24.Text = "Field"
                Label3.Text = "Account Loans received"
                Label4.Text = "Transaction No"
                Label5.Text = "Donor"
                Label6.Text = "Checked"
                Label7.Text = "€ cashed"
                Label8.Text = "Net received"
                Label9.Text = "Description"

            Case "ES"

                Label1.Text = "Fecha"
                Label11.Text = "Número de transacción"
                Label13.Text = "Cuenta C/partida"
                Label18.Text = "Moneda"
                Label19.Text = "Tasa calculada"
                Label2.Text = "Proyecto"
                Label20.Text = "Cuenta Transferencias de fondos"
                Label21.Text = "Cobrado Donantes"
                Label22.Text = "Rama Principal"
                Label24.Text = "Rama Adm."
                Label3.Text = "Cuenta Donantes recibidos"
                Label4.Text = "Número de transacción"
                Label5.Text = "Donante"
                Label6.Text = "Comprobado"
                Label7.Text = "€ cobrado"
                Label8.Text = "Neta recibida"
                Label9.Text = "Descripción"

            Case "PO"

                Label1.Text = "Data"
                Label11.Text = "Transação Não"
                Label13.Text = "Conta a ser creditada"
                Label18.Text = "Moeda"
                Label19.Text = "Taxa de câmbio calculada"
                Label2.Text = "Projeto"
                Label20.Text = "Cuenta  Transferências de fundos"
                Label21.Text = "Doador - sacado"
                Label22.Text = "Filial Comp."
                Label24.Text = "Filial debitado"
                Label3.Text = "Conta Donor  recebido"
                Label4.Text = "Transação Não"
                Label5.Text = "Doador"
                Label6.Text = "Verificado"
                Label7.Text = "€ descontou"
                Label8.Text = "Líquido recebido"
                Label9.Text = "Descrição"

            Case "FR"

                Label1.Text = "Date"
                Label11.Text = "Numéro de transaction"
                Label13.Text = "Compte à créditer"
                Label18.Text = "Devise"
                Label19.Text = "Taux de change calculé"
                Label2.Text = "Projet"
                Label20.Text = "Compte Transfère des fonds"
                Label21.Text = "Donateurs Collection de tr"
                Label22.Text = "Branche Compétence"
                Label24.Text = "Branche Adm"
                Label3.Text = "Compte Donateur reçus"
                Label4.Text = "Numéro de transaction"
                Label5.Text = "Donateur"
                Label6.Text = "Vérifié"
                Label7.Text = "€ encaissé"
                Label8.Text = "Net reçu"
                Label9.Text = "Description"

            ' Italian captions, used for IT and for every code not matched above.
            Case Else
                Label1.Text = "Data"
                Label11.Text = "N° transazione"
                Label13.Text = "Conto da accreditare"
                Label18.Text = "Valuta"
                Label19.Text = "Tasso calcolato"
                Label2.Text = "Progetto"
                Label20.Text = "Conto dei trasferimenti fondi"
                Label21.Text = "Incasso Donor"
                Label22.Text = "Sede Competenza"
                Label24.Text = "Sede Amministrativa"
                Label3.Text = "Conto dei Finanziamenti ricevuti"
                Label4.Text = "N° transazione"
                Label5.Text = "Donor"
                Label6.Text = "Checked"
                Label7.Text = "€ incassati"
                Label8.Text = "Netto ricevuto"
                Label9.Text = "Descrizione"

        End Select

    End Sub

End Class
