' Form logic for recording a transfer received from headquarters as accounting rows in a
' per-workstation entry table. Carica_Conti_C and Carica_Conti_C_spese fill the
' exchange-difference, bank and expense account combos and reselect the accounts already held in
' shared fields. The DCDestin, Description and ComboLingua handlers move focus through the entry
' fields in order and fill or translate them. SalvaRiga writes or updates the main bank row, then
' calls SalvaRigaOneri for a second bank-charges row when a charge was entered. Both writers share
' the rrcd1 recordset and the cn connection, so each closes rrcd1 before the next opens it.
Partial Friend Class Transferhq_IE
    Inherits System.Windows.Forms.Form


    Private Sub Carica_Conti_C()

        ' Errors are ignored from here on, so a failed query or combo load leaves that combo empty
        ' or unchanged and execution continues.
        On Error Resume Next
        TblInput = "select "
        TblInput = TblInput & " IdConto, "
        TblInput = TblInput & " NomeConto + ' ' +  contoreport as nomeconto,"
        TblInput = TblInput & " IdProgetto,"
        TblInput = TblInput & " IdGruppoCoge,"
        TblInput = TblInput & " conti.IDTipoConto, "
        TblInput = TblInput & " conti.idmastro,  "
        TblInput = TblInput & " gruppicoge.budgetitem"
        TblInput = TblInput & " from conti "
        TblInput = TblInput & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "

        TblInput = TblInput & " WHERE  "

        TblInput = TblInput & " ("
        ' The first list offers just the four accounts returned by the exchange-difference and
        ' currency-risk lookups, combined with OR inside one bracket.
        TblInput = TblInput & " conti.idconto = " & Id_contoDiffCambioA()

        TblInput = TblInput & " or "
        TblInput = TblInput & " conti.idconto = " & Id_contoDiffCambioP()

        TblInput = TblInput & " or "
        TblInput = TblInput & " conti.idconto = " & Id_contoSpravvRischiCambioA()

        TblInput = TblInput & " or "
        TblInput = TblInput & " conti.idconto = " & Id_contoSpravvRischiCambioP()

        TblInput = TblInput & " )"


        TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport "

        CaricaCB(DcDCambio, TblInput, "NomeConto", "idconto")

        On Error Resume Next
        IdgruppoLeggiCash(CC_Cassaloco_C, CC_Bancaloco_C, 0, 0, 0, 0, 0)
        ' Stringa drops accounts whose ContoReport ends in ".0" or ".00". It is appended after the
        ' closing bracket of the bank filter, so it applies to both the group match and the
        ' optional extra account.
        Stringa = " and not ((ContoReport like '%.0')  or (ContoReport like '%.00'))" ' leggere il libro bnk deve avere gruppocoge allineato al progetto e data

        TblInput = "select "
        TblInput = TblInput & " conti.IdConto, "
        TblInput = TblInput & " NomeConto + ' ' +  contoreport as nomeconto,"
        TblInput = TblInput & " conti.IdProgetto,"
        TblInput = TblInput & " conti.IdGruppoCoge,"
        TblInput = TblInput & " conti.IDTipoConto, "
        TblInput = TblInput & " conti.idmastro,  "
        TblInput = TblInput & " gruppicoge.budgetitem, "
        TblInput = TblInput & " conti.idchiave "

        TblInput = TblInput & " from conti "
        TblInput = TblInput & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "

        TblInput = TblInput & " where "

        '23 09 2018
        TblInput = TblInput & "( " & StringaIdGruppoCogeBanca("conti")

        ' The account from F_ContoInvii is added as an OR alternative only when it is set, so it
        ' shows next to the bank-group accounts.
        If Not IsNt(F_ContoInvii()) Then
            TblInput = TblInput & " or conti.idconto = " & F_ContoInvii()
        End If

        TblInput = TblInput & ") "

        TblInput = TblInput & Stringa


        TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport "

        CaricaCB(DCBanca1, TblInput, "NomeConto", "idconto")

        On Error Resume Next

        On Error Resume Next
        ' When a bank account is already held, its "name + report code" text is put back in the
        ' combo so the earlier choice stays visible.
        If Not IsNothing.IsNt(C_ContoBanca_C) Then
            DCBanca1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoBanca_C)
        Else

        End If
        '
        TblInput = "select "
        TblInput = TblInput & " IdConto, "
        TblInput = TblInput & " NomeConto + ' ' +  contoreport as NomeConto,"
        TblInput = TblInput & " IdProgetto,"
        TblInput = TblInput & " IdGruppoCoge,"
        TblInput = TblInput & " conti.IDTipoConto, "
        TblInput = TblInput & " conti.idmastro,  "
        TblInput = TblInput & " gruppicoge.budgetitem"
        TblInput = TblInput & " from conti "
        TblInput = TblInput & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "

        TblInput = TblInput & " WHERE  "

        'conti eur è un caso particolare
        '23 09 2018
        TblInput = TblInput & " (conti.idmastro = 4"
        ' Expense accounts always include mastro 4 of project 10000001, minus ".0" report codes.
        TblInput = TblInput & " and conti.idprogetto = 10000001"
        TblInput = TblInput & " and not conti.contoreport like '%.0')"
        ' A second OR group, for accounts of the reporting project that are not summary ".0" codes
        ' and have mastro 4 or lower, is added only for a project id above 10000001. This keeps
        ' the base project from being matched twice.
        If Not IsNothing.IsNt(C_progetto_Crendiconto_C) And C_progetto_Crendiconto_C > 10000001 Then
            TblInput = TblInput & " or ("
            TblInput = TblInput & " conti.idprogetto = " & C_progetto_Crendiconto_C
            TblInput = TblInput & " and not conti.contoreport like '%.0'"
            TblInput = TblInput & " and not conti.idmastro> 4)"
        End If

        TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport "

        CaricaCB(DcSpese, TblInput, "NomeConto", "idconto")

        On Error Resume Next

        If Not IsNothing.IsNt(C_ContoSpese_C) Then
            DcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_ContoSpese_C)

        End If


        ' Reselects the saved exchange-difference account after the list is loaded; without a
        ' saved id the combo keeps whatever text it had.
        If Not IsNothing.IsNt(C_ContoDiffC) Then
            DcDCambio.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoDiffC)

        Else

        End If
    End Sub
    '
    Private Sub Carica_Conti_C_spese()


        ' Rebuilds only the expense list, using the same layout as the third query of
        ' Carica_Conti_C but with a company-dependent first condition.
        TblInput = "select "
        TblInput = TblInput & " IdConto, "
        TblInput = TblInput & " NomeConto + ' ' +  contoreport as NomeConto,"
        TblInput = TblInput & " IdProgetto,"
        TblInput = TblInput & " IdGruppoCoge,"
        TblInput = TblInput & " conti.IDTipoConto, "
        TblInput = TblInput & " conti.idmastro,  "
        TblInput = TblInput & " gruppicoge.budgetitem"
        TblInput = TblInput & " from conti "
        TblInput = TblInput & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "

        TblInput = TblInput & " WHERE  "

        '10 giugno 2020
        If Not LCase(Nome_Azienda) Like "emergency" Then
            TblInput = TblInput & " ( conti.idmastro = 4"
        Else
            TblInput = TblInput & " ( gruppicoge.budgetitem like '050.030%'"
        End If


        TblInput = TblInput & " and conti.idprogetto = 10000001"

        TblInput = TblInput & " and not conti.contoreport like '%.0'"

        ' "not idmastro>4" inside the first group has no effect on the mastro 4 branch. In the
        ' budget-item branch it caps the mastro at 4.
        TblInput = TblInput & " and  not conti.idmastro>4) "

        If Not IsNothing.IsNt(C_progetto_Crendiconto_C) And C_progetto_Crendiconto_C > 10000001 Then
            TblInput = TblInput & " or "
            TblInput = TblInput & " (conti.idprogetto = " & C_progetto_Crendiconto_C
            TblInput = TblInput & " and not conti.contoreport like '%.0'"
            TblInput = TblInput & " and  not conti.idmastro>4)"
        End If


        TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport "

        CaricaCB(DcSpese, TblInput, "NomeConto", "idconto")

        On Error Resume Next

        If Not IsNothing.IsNt(C_ContoSpese_C) Then
            DcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_ContoSpese_C)

        End If

    End Sub

    Private Sub DCDestin_SelectionChangeCommitted(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCDestin.SelectionChangeCommitted
        ' A commit with no value leaves the current contact and badge unchanged.
        If DCDestin.SelectedValue Is Nothing Then Exit Sub
        C_Contatto = DCDestin.SelectedValue
        '
        DCDestin.Text = DCDestin.GetItemText(DCDestin.SelectedItem)
        '31 01 2015
        N_Badge = F_Badge(C_Contatto)

        DcSpese.Enabled = True
        DcSpese.Focus()

    End Sub
    Private Sub DCDestin_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCDestin.Enter

        ' If a bank account is selected and it uses no badge and IdContoLeggi returns False for it
        ' and its linked group, the contact is cleared and focus jumps to expenses. In that case
        ' the donor list is never loaded.
        If Not IsNothing.IsNt(C_ContoBanca_C) Then
            Variabile_passaggio = C_ContoBanca_C
            Variabile_passaggio1 = Conto_Collegato(C_ContoBanca_C)

            If Not F_UsaBadge(C_ContoBanca_C) _
                And Not IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) Then
                C_Contatto = 0
                N_Badge = ""
                DcSpese.Enabled = True
                DcSpese.Focus()
                Exit Sub
            End If

        End If
        ' Reached when no bank account is held or the account needs a contact. The donor list is
        ' loaded before the text is selected for overwriting.
        CaricaDonor()

        With DCDestin
            .Select(0, Len(DCDestin.Text))

        End With
    End Sub
    Private Sub DCDestin_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCDestin.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            On Error Resume Next

            e.Handled = True
            ' Enter moves on to expenses only if an exchange-difference account is chosen or its
            ' amount is empty, and an expense account is chosen or bank charges are empty.
            ' Otherwise focus stays here.
            If Not IsNothing.IsNt(C_ContoDiffC) Or IsNothing.IsNt(DiffCambioCambiati.Text) Then
                If Not IsNothing.IsNt(C_ContoSpese_C) Or IsNothing.IsNt(Bankcharges.Text) Then
                    DcSpese.Enabled = True
                    DcSpese.Focus()

                End If
            End If

        End If
    End Sub

    Private Sub SalvaRiga()

        ' Nothing is saved without a transaction number. A missing site defaults to the global
        ' site.
        If IsNothing.IsNt(Numerotransazione.Text) Then Exit Sub
        If IsNothing.IsNt(Sede_Passaggio) Then
            Sede_Passaggio = Id_SedeGlobale
        End If

        If Not IsNothing.IsNt(ExchangeRate.Text) Then
            ' Converts the received amount with the exchange rate. For example, 1100 at rate 1.1
            ' gives 1000. With no rate, C_received keeps whatever value the shared field already
            ' held.
            C_received = received.Text / ExchangeRate.Text
        End If

        C_received = Math.Round(C_received, 2)

        C_Transferred = Math.Round(CDec(NetTransferred.Text), 2)

        ' With net transferred 1010 and converted received 1000.00, C_bank is 10.00.
        C_bank = (C_Transferred - C_received)

        ' With no bank charges, the converted amount is forced to equal the net transferred amount
        ' and the difference to zero, so the row carries no unexplained gap.
        If IsNothing.IsNt(Bankcharges.Text) Then

            'aggiunto 12/4/2020
            C_received = C_Transferred
            C_bank = 0
        End If

        ' Each workstation writes to its own table, named from the PC name, so concurrent users do
        ' not touch each other's rows.
        NomeTabella = "InserimentoProgetto" & Controlla_stringa(NomePc)

        'prima riga dal conto c/transfers a HQ
        sql = "select * from " & NomeTabella & " where (numerotransazione  = " & Val(Numerotransazione.Text) & " and idsede = " & Sede_Passaggio
        ' The main row is found by the transfers account on either side. It is written with the
        ' transfers account as counter-account, so saving again updates that row instead of adding
        ' a duplicate.
        sql = sql & vbCrLf & ") and  (idconto = " & C_ContoTransfers_C & " or idcontocp = " & C_ContoTransfers_C & ")"
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        With rrcd1
            ' Key fields are set only on a new row; an existing row keeps its number and site and
            ' has every other field overwritten.
            If .EOF Then
                .AddNew()

                .Fields("numerotransazione").Value = Numerotransazione.Text
                .Fields("idsede").Value = Sede_Passaggio

            End If

            .Fields("IdSedeAmm").Value = C_SedeAmm
            .Fields("NumeroTransazioneTemp").Value = ""
            .Fields("dataTransazione").Value = Iddate.Text
            .Fields("dataFattura").Value = Iddate.Text
            .Fields("DataReport").Value = Iddate.Text

            ' The bank is the row's account and the transfers account is the counter-account set
            ' further down.
            .Fields("idconto").Value = C_ContoBanca_C '20 giugno 2019 era C_ContoTransfers_C
            .Fields("idContatto").Value = 0


            .Fields("Description").Value = Description.Text

            .Fields("IdValuta").Value = C_Valuta_2_C
            '5 oct 2017
            .Fields("importodepositi").Value = received.Text 'si usi questo xchè è nette transfer
            .Fields("eurodepositi").Value = C_received
            .Fields("importoprelievi").Value = 0
            .Fields("europrelievi").Value = 0

            ' A negative amount is stored as a withdrawal. For example, received -500 with euro
            ' -454.55 becomes 500 and 454.55 in the withdrawal columns, with zero deposits.
            If .Fields("importodepositi").Value < 0 Then
                .Fields("Description").Value = "Change of currency"
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                .Fields("importodepositi").Value = 0
                .Fields("eurodepositi").Value = 0


            End If


            .Fields("Ref_Nr").Value = ""
            .Fields("idprogetto").Value = C_progetto_Crendiconto_C
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0

            .Fields("Definito").Value = True
            .Fields("idsede").Value = Sede_Passaggio
            .Fields("IdProgettoAdmin").Value = C_Contatto 'badge o id_contatto
            .Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C
            .Fields("IDContoCp").Value = C_ContoTransfers_C
            ' The group is derived from the account just written, so it must come after idconto is
            ' set.
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("IDContattoCp").Value = 0
            .Fields("IdSedeCompetenza").Value = C_SedeC
            .Update()

            ' rrcd1 must be closed here because SalvaRigaOneri reopens the same recordset object.
            .Close()
        End With

        'II 2A RIGA

        If Not IsNothing.IsNt(Bankcharges.Text) Then

            ' The charges row is written only when a bank-charges amount was typed.
            SalvaRigaOneri()

        Else

        End If

    End Sub
    Private Sub SalvaRigaOneri()

        If IsNothing.IsNt(Numerotransazione.Text) Then Exit Sub

        If IsNothing.IsNt(Sede_Passaggio) Then
            Sede_Passaggio = Id_SedeGlobale
        End If

        NomeTabella = "InserimentoProgetto" & Controlla_stringa(NomePc)

        sql = "select * from " & NomeTabella & " where numerotransazione  = " & Val(Numerotransazione.Text) & " and idsede = " & Sede_Passaggio
        ' Picks the row for the same transaction and site where neither side is the transfers
        ' account, which separates the charges row from the main row.
        sql = sql & vbCrLf & " and not idconto = " & C_ContoTransfers_C & " and not idcontocp = " & C_ContoTransfers_C
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        With rrcd1
            If .EOF Then
                .AddNew()

                .Fields("numerotransazione").Value = Numerotransazione.Text
                .Fields("idsede").Value = Sede_Passaggio
            End If

            .Fields("IdSedeAmm").Value = C_SedeAmm
            .Fields("NumeroTransazioneTemp").Value = ""
            .Fields("dataTransazione").Value = Iddate.Text
            .Fields("dataFattura").Value = Iddate.Text
            .Fields("DataReport").Value = Iddate.Text

            ' Expense account against the bank as counter-account, so the charge is booked from
            ' the bank to expenses.
            .Fields("idconto").Value = C_ContoSpese_C
            .Fields("idContatto").Value = 0

            .Fields("Description").Value = "Expenses for Transfers from HQ"



            .Fields("IdValuta").Value = C_Valuta_2_C
            '5 oct 2017
            .Fields("importodepositi").Value = Bankcharges.Text
            ' The local amount comes from the charges field and the euro amount from ValoreBanca.
            .Fields("eurodepositi").Value = ValoreBanca
            'il campo bankcharge è già in euro.
            'lo scambio/conversione è sempre eur/dollari tranne che in argentina.

            If C_Valuta_2_C = 1001 Then
                .Fields("importodepositi").Value = 0
                .Fields("eurodepositi").Value = ValoreBanca

            End If
            .Fields("importoprelievi").Value = 0
            .Fields("europrelievi").Value = 0

            ' The same negative-to-withdrawal swap as the main row. The check runs after the
            ' currency adjustment, so a zeroed local amount never triggers it.
            If .Fields("importodepositi").Value < 0 Then
                .Fields("Description").Value = "Change of currency"
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                .Fields("importodepositi").Value = 0
                .Fields("eurodepositi").Value = 0


            End If


            .Fields("Ref_Nr").Value = ""
            .Fields("idprogetto").Value = C_progetto_Crendiconto_C
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0

            .Fields("Definito").Value = True
            .Fields("idsede").Value = Sede_Passaggio
            .Fields("IdProgettoAdmin").Value = C_Contatto 'badge o id_contatto
            .Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C
            .Fields("IDContoCp").Value = C_ContoBanca_C
            ' The group is taken from the expense account written above.
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("IDContattoCp").Value = 0
            .Fields("IdSedeCompetenza").Value = C_SedeC

            .Update()
            .Close()
        End With

    End Sub
    Private Sub Description_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Description.Enter
        ' An empty description gets a default, and checking Check3 switches it to the
        ' currency-change wording. The text is then fully selected so typing replaces it.
        If IsNothing.IsNt(Description.Text) Then
            Description.Text = "Transfers received"
            If Check3.CheckState = System.Windows.Forms.CheckState.Checked Then
                Description.Text = "Change of currency"
            End If
        End If

        With Description
            .Select(0, Len(.Text))

        End With
    End Sub


    Private Sub Description_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Description.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter or Tab leaves the field only when a description is present; an empty one keeps
        ' focus.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True

            If Not IsNothing.IsNt(Description.Text) Then

                DCBanca1.Focus()
            End If
        End If

    End Sub

    Private Sub CaricaAdcSedi()

        ' Empty origin and destination sites are set to 0.
        If IsNothing.IsNt(C_SedeOrigine) Then
            C_SedeOrigine = 0
        End If

        If IsNothing.IsNt(C_SedeDestino) Then
            C_SedeDestino = 0
        End If


        sql = "SELECT  "
        sql += vbCrLf & " Idsede, "

        sql += vbCrLf & " città "
        sql += vbCrLf & " From elencosedi "
        sql += vbCrLf & " ORDER BY città"

        ' Both site combos are loaded from the same city-ordered list of sites.
        CaricaCB(ComboSede, sql, _
                              "Città", "idsede")

        CaricaCB(ComboSedeAmm, sql, _
                             "Città", "idsede")

        On Error Resume Next

    End Sub
    Private Sub ComboLingua_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.SelectedIndexChanged

        ' Picking any language hides the selector and re-translates the form.
        If ComboLingua.Text <> "" Then
            ComboLingua.Visible = False
            TraduciFormTransferhq_IE()


        End If
    End Sub
    Private Sub ComboLingua_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.Enter
        On Error Resume Next
        With ComboLingua
            ' The list is rebuilt on each entry, so repeated visits do not add duplicate codes.
            .Items.Clear()
            .Items.Add("EN")
            .Items.Add("ES")
            .Items.Add("IT")

        End With

        ' Shows the current language from F_Lingua before the user picks one.
        ComboLingua.Text = F_Lingua("")

        With ComboLingua
            .Select(0, Len(.Text))

        End With
    End Sub
    Private Sub ComboLingua_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboLingua.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter or Tab with a language chosen does the same as selecting it from the list: hide
        ' and translate.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If ComboLingua.Text <> "" Then
                ComboLingua.Visible = False
                TraduciFormTransferhq_IE()
            End If
        End If
    End Sub
End Class
