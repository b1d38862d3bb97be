' Supports closing a project by splitting its total credit into shares for the donor, third
' parties, the partner, an ONG fund and a residual share, each shown in its own text box.
' CaricaCredito reads the total from the Partitadoppia ledger for C_Progetto up to the date in
' DataChiusura, and Totali then derives the residual so that all shares add back to that total.
' The combo handlers write the selected account and contact ids into shared module fields
' (C_ContoTerzi, C_ContoPL, C_ContattoPl and others), and CaricaValore then turns those ids back
' into display text. Load must run first: it builds a database view, fills the combos and resets
' every id to zero before Carica_Conti displays them.
Imports ADODB
Partial Friend Class ChiusuraProgettiUltima
    Inherits System.Windows.Forms.Form
    '  Set Chiusura Progetti =========================================================
    Private Sub Totali()
        '==============================================================================================
        On Error Resume Next
        '========================================================================================================
        TotaleSpeseEuro = CDbl(CreditoTotale.Text)
        ' With On Error Resume Next active, a box whose text CDbl cannot convert leaves its
        ' variable at the previous value, and execution continues.
        SpeseDonorEuro = CDbl(QuotaDonor.Text)
        SpeseTerziEuro = CDbl(QuotaTerzi.Text)
        SpesePartnerEuro = CDbl(QuotaPl.Text)
        SpeseFOngEuro = CDbl(QuotaOng.Text)
        ' The ONG residual is whatever the other shares leave of the total. For example, a total
        ' of 1000 with donor 600, third parties 100, partner 50 and fund 50 gives 1000 - 100 - 600
        ' - 50 - 50 = 200.
        SpeseOngEuro = TotaleSpeseEuro - SpeseTerziEuro - SpeseDonorEuro - SpesePartnerEuro - SpeseFOngEuro
        ' Writing the parsed values back with two decimals normalises whatever the user typed into
        ' the same display format that the other methods write.
        QuotaDonor.Text = FormatNumber(SpeseDonorEuro, 2)
        QuotaTerzi.Text = FormatNumber(SpeseTerziEuro, 2)
        QuotaPl.Text = FormatNumber(SpesePartnerEuro, 2)
        QuotaOng.Text = FormatNumber(SpeseFOngEuro, 2)
        QuotaAltriF.Text = FormatNumber(SpeseOngEuro, 2)
        ' The residual is part of the sum, so this box reproduces TotaleSpeseEuro. With the
        ' example above, 600 + 100 + 50 + 50 + 200 = 1000.
        TotaledaReg.Text = FormatNumber(SpeseDonorEuro + SpeseTerziEuro + SpesePartnerEuro + SpeseFOngEuro + SpeseOngEuro, 2)
        '========================================================================================================
    End Sub

    ''' <summary>
    ''' Azzera Tutti I dati
    ''' </summary>
    Private Sub Azzera()
        '======================================================================================================
        On Error Resume Next
        ' Clears the selected project and the closing date, and zeroes every amount. Each box then
        ' shows FormatNumber of zero, so the form looks the same as when no project has been
        ' chosen.
        C_Progetto = 0
        DataChiusura.Text = ""
        TotaleSpeseEuro = 0
        SpeseDonorEuro = 0
        SpeseTerziEuro = 0
        SpesePartnerEuro = 0
        SpeseFOngEuro = 0
        SpeseOngEuro = 0
        ' The literal "0,00" uses a comma as the decimal separator, in the same form that
        ' FormatNumber produces for the other boxes below.
        CreditoTotale.Text = "0,00"

        QuotaDonor.Text = FormatNumber(SpeseDonorEuro, 2)
        QuotaTerzi.Text = FormatNumber(SpeseTerziEuro, 2)
        QuotaPl.Text = FormatNumber(SpesePartnerEuro, 2)
        QuotaOng.Text = FormatNumber(SpeseFOngEuro, 2)
        QuotaAltriF.Text = FormatNumber(SpeseOngEuro, 2)
        TotaledaReg.Text = FormatNumber(SpeseDonorEuro + SpeseTerziEuro + SpesePartnerEuro + SpeseFOngEuro + SpeseOngEuro, 2)
    End Sub

    ''' <summary>
    ''' Recomputes CreditoTotale from the ledger and clears all the shares. The user then splits the
    ''' new total, and Totali works out the residual.
    ''' </summary>
    Private Sub CaricaCredito()
        '=============================================================================
        'Carica lo storico delle partite Aperte
        '=================================================================================================
        On Error Resume Next
        ' The total box is re-enabled on every call, before any early exit, so the user can still
        ' type a total when no project or date is available.
        CreditoTotale.Enabled = True
        '=================================================================================================
        If IsNothing.IsNt(C_Progetto) Then
            ' With no project selected, every box and variable is set to zero and the method stops
            ' before building any query.
            QuotaDonor.Text = "0,00"
            QuotaPl.Text = "0,00"
            QuotaTerzi.Text = "0,00"
            QuotaOng.Text = "0,00"
            QuotaAltriF.Text = "0,00"
            CreditoTotale.Text = "0,00"
            TotaleSpeseEuro = 0
            SpeseDonorEuro = 0
            SpeseTerziEuro = 0
            SpesePartnerEuro = 0
            SpeseFOngEuro = 0
            SpeseOngEuro = 0
            SpeseOngEuro = 0
            Exit Sub
        End If
        '==================================================================================================
        QuotaDonor.Text = "0,00"
        ' The shares are cleared here too, so values left from an earlier project or date cannot
        ' carry into the new total.
        QuotaPl.Text = "0,00"
        QuotaTerzi.Text = "0,00"
        QuotaOng.Text = "0,00"
        QuotaAltriF.Text = "0,00"
        CreditoTotale.Text = "0,00"
        TotaleSpeseEuro = 0
        SpeseDonorEuro = 0
        SpeseTerziEuro = 0
        SpesePartnerEuro = 0
        SpeseFOngEuro = 0
        SpeseOngEuro = 0
        '=============================================================
        'acquisisco il credito totale
        '==============================================================
        If IsNothing.IsNt(DataChiusura.Text) Then
            ' Without a closing date the query has no upper bound, so the total stays at "0,00".
            Exit Sub
        End If
        ' Text that IsDate rejects would break StringaData and the SQL, so the method stops and
        ' leaves the total at zero.
        If IsDate(DataChiusura.Text) = False Then
            Exit Sub
        End If
        '========================================================================================================================
        'ESCLUDO EVENTUALI CHUSURE SU chiusure provvisorie
        '========================================================================================================================
        sql = "select sum(eurodepositi-Europrelievi) as Credito"
        ' The query sums deposits minus withdrawals on the account from
        ' Id_CreditiProgettiRealizzati. It covers only this project, from the fiscal-year start
        ' given by F_DataEsercizio up to the closing date. For example, deposits of 500 and
        ' withdrawals of 200 give 300.
        sql &= vbCrLf & " FROM Partitadoppia P  "
        sql &= vbCrLf & " where datatransazione between " & StringaData(F_DataEsercizio()) & " AND " & StringaData(DataChiusura.Text)
        sql = sql & vbCrLf & " and idprogettorendiconto = " & C_Progetto
        sql = sql & vbCrLf & " and idconto = " & Id_CreditiProgettiRealizzati()
        ' The NOT EXISTS clause leaves out any row whose transaction, matched by NumeroTransazione
        ' and idsede, also holds a line on the Id_contoChiusuraP account. This keeps entries that
        ' belong to earlier closings out of the credit.
        sql &= vbCrLf & " and  (NOT EXISTS"
        sql &= vbCrLf & " (SELECT idconto FROM  Partitadoppia AS B "
        sql &= vbCrLf & "  WHERE"
        sql &= vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
        sql &= vbCrLf & " and B.idsede = P.idsede)"
        sql &= vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql &= vbCrLf & ")))  "

        With rrcd1

            ' From this point on, errors jump to the handler below instead of being ignored
            ' silently, so a failing query is reported to the user.
            On Error GoTo errore
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If .EOF = False Then
                ' SUM returns NULL when no row matches. In that case the box keeps its "0,00"
                ' instead of receiving a null value.
                If IsNothing.IsNt(.Fields("Credito").Value) = False Then
                    CreditoTotale.Text = .Fields("Credito").Value
                End If
            End If
            .Close()
            ' The raw value from the database is reformatted to two decimals so that CDbl in
            ' Totali reads it in the same format as the other boxes.
            CreditoTotale.Text = FormatNumber(CreditoTotale.Text, 2)
        End With

        Exit Sub
' The handler shows the error text, and Resume Next continues with the statement after the one
' that failed. A failed Open therefore still reaches Close and the formatting of the total.
errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Only key code 123, which is F12, resizes the grid rows to fit their content. Every other key
    ''' returns without doing anything.
    ''' </summary>
    Private Sub DataGrid5_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid5.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        On Error Resume Next
        If DataGrid5 Is Nothing = True Then Exit Sub
        If KeyCode = 123 Then 'F12 al dataGrid
            DataGrid5.AutoResizeRows()
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Prepares the form in a fixed order: translation and start date, then the view, then the
    ''' combo lists, then zeroed ids shown through Carica_Conti, and finally the contact lists.
    ''' </summary>
    Private Sub ChiusuraProgettiUltima_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '=================================================================================================================================
        On Error Resume Next
        '==========================================================================================
        'aggiunto 6/4/18
        '==========================================================================================
        ComboLingua.Visible = False
        ' The language combo is hidden, but it still receives the client language, presumably for
        ' TraduciFormChiusuraProgettiUltima to use.
        ComboLingua.Text = Id_LinguaClient
        TraduciFormChiusuraProgettiUltima()
        Call DataInizioElaborazione()
        '==========================================================================================
        '========================================================================================================================================
        sql = "CREATE VIEW EstraiContiPatrProgetti AS (SELECT "
        ' The view joins the row with ID 7 from tabellacontiutili to the listed Id rows of
        ' TabellaContiUtiliTransfersHq, adding each account's report code and name. Because On
        ' Error Resume Next is active, a failing CREATE VIEW, for example when the view already
        ' exists, does not stop the load.
        sql &= vbCrLf & " TOP (100) PERCENT "
        sql &= vbCrLf & " T.ID"
        sql &= vbCrLf & " , T.Description"
        sql &= vbCrLf & " , conti.ContoReport"
        sql &= vbCrLf & " , conti.NomeConto"
        sql &= vbCrLf & " , T.IDConto"
        sql &= vbCrLf & " FROM  tabellacontiutili AS T "
        sql &= vbCrLf & " INNER Join  conti ON T.IDConto = conti.IdConto"
        sql &= vbCrLf & " WHERE(T.ID = 7)"
        sql &= vbCrLf & " UNION SELECT"
        sql &= vbCrLf & " TOP (100) PERCENT "
        sql &= vbCrLf & " T1.ID"
        sql &= vbCrLf & " , T1.Description"
        sql &= vbCrLf & " , conti.ContoReport"
        sql &= vbCrLf & " , conti.NomeConto"
        sql &= vbCrLf & " , T1.IDConto"
        '=========================================================================================================================================
        'Per Variare i conti di appoggio per la chiusura OFF clic dalla tabella TabellaValoriDiDefault capogruppo Off->Off->Id_ContoAppoggioChiusure
        'default capogruppo Off->OFF->Id_ContoAppoggioChiusure Non viene messo automaticamente nel conto di appoggio per la chiusura questo viene visualizzato se
        'il progetto rimane incompleto e nell'anno in cui viene fatta la chiusura vengono inserite delle spese.
        '=========================================================================================================================================
        sql &= vbCrLf & " FROM  TabellaContiUtiliTransfersHq AS T1 "
        ' Adding or removing an account here changes the set the view exposes. The view is only
        ' created, never altered, by this code.
        sql &= vbCrLf & " INNER JOIN conti ON T1.IDConto = conti.IdConto"
        sql &= vbCrLf & " WHERE (T1.Id = 25"
        sql &= vbCrLf & " Or T1.Id = 26"
        sql &= vbCrLf & " Or T1.Id = 23"
        sql &= vbCrLf & " Or T1.Id = 21"
        sql &= vbCrLf & " Or T1.Id = 33"
        sql &= vbCrLf & " Or T1.Id = 34"
        sql &= vbCrLf & " Or T1.Id = 35"
        sql &= vbCrLf & " Or T1.Id = 16"
        sql &= vbCrLf & " Or T1.Id = 24"
        sql &= vbCrLf & " )"
        sql &= vbCrLf & " )"
        ' cn.Execute runs the DDL directly on the shared connection, with no recordset involved.
        cn.Execute(sql)

        '=======================================================================================================
        DataComodo = DateSerial(Year(DataDef), Month(DataDef), Day(DataDef) + 1)
        '==========================================================================================================
        On Error Resume Next
        ' DateSerial carries day overflow into the next month and year. For example, a DataDef of
        ' 31 December gives DataComodo as 1 January of the following year.
        Call CaricaDcProgettiL()
        Call CaricaDcBitem()
        '=========================================================================================
        C_ContattoDonor = 0
        ' All account and contact ids start at zero, so Carica_Conti shows empty descriptions
        ' until the user picks something.
        C_ContattoTerzi = 0 'Variabile Contatto Terzi
        C_ContattoPl = 0
        C_ContoDonor = 0
        C_ContoPL = 0
        C_ContoAltriF = 0
        C_ContoTerzi = 0
        C_ContoOng = 0
        Call Carica_Conti()
        '==============================================================================================================================================================
        sql = "SELECT  "
        ' One query feeds all three contact combos, showing the company name and storing the
        ' contact id as the value.
        sql &= vbCrLf & " IdContatto,"
        sql &= vbCrLf & " NomeSocietà "
        sql &= vbCrLf & " From contatti "
        sql &= vbCrLf & " where "
        '==============================================================================================================================================================
        'voglio escludere solo i sottocontorelativi a Id_PartnerL()
        sql &= vbCrLf & " not (idtipoanagrafica = 7"
        ' Contacts whose idtipoanagrafica is one of these five values are left out of the partner,
        ' donor and third-party lists.
        sql &= vbCrLf & " or idtipoanagrafica = 12"
        sql &= vbCrLf & " or idtipoanagrafica = 13"
        sql &= vbCrLf & " or idtipoanagrafica = 17"
        sql &= vbCrLf & " or idtipoanagrafica = 18"
        sql &= vbCrLf & " )"
        '==============================================================================================================================================================
        sql &= vbCrLf & " ORDER BY NomeSocietà"
        ' CaricaCB is given the display column first and the value column second. The
        ' SelectionChangeCommitted handlers read that value back as the contact id.
        Call CaricaCB(DataComboPl, sql, "nomesocietà", "idcontatto")
        Call CaricaCB(DataComboD, sql, "nomesocietà", "idcontatto")
        Call CaricaCB(DataComboT, sql, "nomesocietà", "idcontatto")
        '=======================================================================================================
    End Sub

    ''' <summary>
    ''' Clears the shown amounts, reloads the account combos, then fills each combo's text from the
    ''' id currently held in its shared field.
    ''' </summary>
    Private Sub Carica_Conti()
        On Error Resume Next
        '==========================================================================================
        'Carico il Credito Totale
        '==========================================================================================
        QuotaDonor.Text = "0,00"
        QuotaPl.Text = "0,00"
        QuotaTerzi.Text = "0,00"
        QuotaOng.Text = "0,00"
        QuotaAltriF.Text = "0,00"
        CreditoTotale.Text = "0,00"
        Call CaricaDcBitem()
        '=====================================================================================
        'Viene Usato come Conto di giro
        '=====================================================================================
        DCBItemPL.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoPL)
        ' The expression passed to CaricaValore joins the account name and report code with a
        ' space, so every account combo shows text in the same shape.
        DCBItemD.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoDonor)
        DCBItemT.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoTerzi)
        DcBitemAF.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoAltriF)
        DCBitemOng.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoOng)
        DataComboPl.Text = CaricaValore("contatt1", "nomeesocietà", "idcontatto", C_ContattoPl)
        DataComboD.Text = CaricaValore("contatt1", "nomeesocietà", "idcontatto", C_ContattoDonor)
        DataComboT.Text = CaricaValore("contatt1", "nomeesocietà", "idcontatto", C_ContattoTerzi)
        '==========================================================================================================================================================
    End Sub

    ''' <summary>
    ''' Records the chosen third-party account. When the share box is empty, it is pre-filled from
    ''' StampaRicevuta.F_FondoData for this project, date and account.
    ''' </summary>
    Private Sub DCBItemT_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCBItemT.SelectionChangeCommitted
        If DCBItemT.SelectedValue Is Nothing Then Exit Sub
        '==========================================================================================================================================================
        C_ContoTerzi = CDbl(DCBItemT.SelectedValue)
        DCBItemT.Text = DCBItemT.GetItemText(DCBItemT.SelectedItem)
        '=========================================================================================================================================================
        If IsNothing.IsNt(QuotaTerzi.Text) = True Then
            QuotaTerzi.Text = StampaRicevuta.F_FondoData(0, C_Progetto, DataChiusura.Text, C_ContoTerzi)
        End If
        If Not IsNothing.IsNt(C_ContoTerzi) Then
            DCBItemT.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoTerzi) 'nomeconto & " " & contoreport
            '=========================================================================================================================================================
            Variabile_passaggio = C_ContoTerzi
            ' Conto_Collegato supplies the linked account. When IdContoLeggi returns False for the
            ' pair, the contact is cleared and focus moves to the amount. Otherwise the contact
            ' combo is shown so a contact can be chosen.
            Variabile_passaggio1 = Conto_Collegato(C_ContoTerzi)
            If Not IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) Then
                C_ContattoTerzi = 0
                QuotaTerzi.Focus()
            Else
                '====================================================================================
                DataComboT.Visible = True
                DataComboT.Enabled = True
                DataComboT.Focus()
            End If
        End If
    End Sub

    Private Sub DCBItemT_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItemT.Enter

        ' The account combo cannot be used before a project is chosen, so focus is sent back to
        ' the project combo.
        If IsNothing.IsNt(C_Progetto) = True Then
            DCProgettoL.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(C_ContoTerzi) = True Then
            ' With no account chosen yet, the field defaults to the account from
            ' Id_PatrApportoTerzi. Its description is then shown and fully selected so typing
            ' replaces it.
            C_ContoTerzi = Id_PatrApportoTerzi()
        End If
        With DCBItemT
            .Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoTerzi) 'nomeconto & " " & contoreport
            .Select(0, Len(DCBItemT.Text))
        End With
    End Sub

    Private Sub DCBItemT_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItemT.KeyPress
        '==========================================================================================================================================================
        Dim KeyAscii As Short = Asc(e.KeyChar)
        '=========================================================================================================================================================
        If KeyAscii = 13 Then
            ' Pressing Enter repeats the linked-account check from SelectionChangeCommitted but
            ' does not pre-fill the share. When no account is set, the contact combo is opened
            ' directly.
            If Not IsNothing.IsNt(C_ContoTerzi) Then
                C_ContoTerzi = CDbl(DCBItemT.SelectedValue)
                '=========================================================================================================================================================
                Variabile_passaggio = C_ContoTerzi
                Variabile_passaggio1 = Conto_Collegato(C_ContoTerzi)
                If Not IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) Then
                    C_ContattoTerzi = 0
                    QuotaTerzi.Focus()
                Else
                    '====================================================================================
                    DataComboT.Visible = True
                    DataComboT.Enabled = True
                    DataComboT.Focus()
                End If
            Else
                DataComboT.Visible = True
                DataComboT.Enabled = True
                DataComboT.Focus()
            End If
        Else
        End If
    End Sub

    Private Sub DCBItemAf_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcBitemAF.SelectionChangeCommitted
        If DCBItemAF.SelectedValue Is Nothing Then Exit Sub
        ' The other-funds account needs no contact, so after the optional pre-fill from
        ' F_FondoData, focus goes straight to its amount box.
        C_ContoAltriF = CDbl(DCBItemAF.SelectedValue)
        DCBItemAF.Text = DCBItemAF.GetItemText(DCBItemAF.SelectedItem)
        '=========================================================================================================================================================
        If IsNothing.IsNt(QuotaAltriF.Text) = True Then
            QuotaAltriF.Text = StampaRicevuta.F_FondoData(0, C_Progetto, DataChiusura.Text, C_ContoAltriF)
        End If
        QuotaAltriF.Focus()
    End Sub

    Private Sub DCBItemAf_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcBitemAF.Enter
        If IsNothing.IsNt(C_ContoAltriF) = True Then
            ' Unlike the third-party combo, this one has no default account, so an unset id is
            ' shown as zero.
            C_ContoAltriF = 0
        End If
        With DCBItemAf
            .Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoAltriF) 'nomeconto & " " & contoreport
            .Select(0, Len(DCBItemAf.Text))
        End With
    End Sub

    Private Sub DCBItemAf_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcBitemAF.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            QuotaAltriF.Focus()
        Else
        End If
    End Sub

    Private Sub DataComboPl_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataComboPl.Enter
        ' As with the account combos, the partner contact can be entered only once a project has
        ' been chosen.
        If IsNothing.IsNt(C_Progetto) = True Then
            DCProgettoL.Focus()
            Exit Sub
        End If
        With DataComboPl
            .Select(0, Len(DataComboPl.Text))
        End With
    End Sub

    Private Sub DataComboPl_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataComboPl.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' Both Enter (13) and Tab (9) confirm the typed partner contact.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            On Error Resume Next

            If Not IsNothing.IsNt(C_ContattoPl) Then
                ' The partner account comes from the IDConto column of the tipoanagrafica row for
                ' the contact's type, so the account follows the contact's category. The refreshed
                ' combo texts below then show that pair.
                TblInput = "SELECT tipoanagrafica.IdTipoAnagrafica, tipoanagrafica.TipoAnagrafe,  tipoanagrafica.IDConto,  tipoanagrafica.idconto1,  contatti.IdContatto  FROM contatti INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica  where idcontatto = " & C_ContattoPl
                rrcd21.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If rrcd21.EOF = False Then
                    C_ContoPL = rrcd21.Fields("idconto").Value
                End If
            Else
                C_ContattoPl = 0
            End If

            rrcd21.Close()

            QuotaPl.Focus()
            Me.DCBItemPL.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoPL)
            Me.DataComboPl.Text = CaricaValore("contatt1", "nomeesocietà", "idcontatto", C_ContattoPl)
        End If
    End Sub

    Private Sub DataComboPl_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataComboPl.SelectionChangeCommitted
        If DataComboPl.SelectedValue Is Nothing Then
            Exit Sub
        End If
        On Error Resume Next
        ' The selected value is the idcontatto supplied by CaricaCB in Load. It drives the same
        ' tipoanagrafica lookup as the KeyPress handler, so choosing with the mouse or the
        ' keyboard gives the same account.
        C_ContattoPl = CDbl(DataComboPl.SelectedValue)
        DataComboPl.Text = DataComboPl.GetItemText(DataComboPl.SelectedItem)
        '======================================================================================================================
        If Not IsNothing.IsNt(C_ContattoPl) Then
            TblInput = "SELECT tipoanagrafica.IdTipoAnagrafica, tipoanagrafica.TipoAnagrafe,  tipoanagrafica.IDConto,  tipoanagrafica.idconto1,  contatti.IdContatto  FROM contatti INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica  where idcontatto = " & C_ContattoPl
            rrcd21.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd21.EOF = False Then
                C_ContoPL = rrcd21.Fields("idconto").Value
            End If

        Else
            C_ContattoPl = 0
        End If
        rrcd21.Close()
        DCBItemPL.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoPL)
        DataComboPl.Text = CaricaValore("contatt1", "nomeesocietà", "idcontatto", C_ContattoPl)
        ' Focus moves to the partner share box once the account and contact texts have been
        ' refreshed.
        QuotaPl.Focus()
    End Sub
End Class
