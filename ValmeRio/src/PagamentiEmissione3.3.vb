' Drives a payment-issue form: it loads the bank, branch, country, town, project, registry-type
' and account combos when shown, and it keeps the SEPA and foreign check boxes in step with the
' selected bank. Every query is built in the shared buffer VariabiliComuni.sql and handed at once
' to CaricaCB, so each step overwrites the previous text. The check-box handlers read and write
' shared state: the bank id C_banca, its currency C_ValutaB, C_Valuta and the flags P_Sepa,
' P_Estero and P_euro. Currency ids above 1001 are treated as outside the SEPA set. The SIA and
' CBI boxes store their codes in DatiAzienda when Enter or Tab is pressed, then pass focus in the
' order SIA, CBI, bank.
Partial Friend Class PagamentiEmissione3
    Inherits System.Windows.Forms.Form

#Region "Dichiarazioni"

#End Region

    Public WithEvents Label28 As System.Windows.Forms.Label
    Public WithEvents MioBic As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Holds the CBI identifier; it is filled from F_CodCbi on Shown and written back by
    ''' C_CBI_KeyPress.
    ''' </summary>
    Public WithEvents C_CBI As System.Windows.Forms.TextBox
    Public WithEvents Label38 As System.Windows.Forms.Label
    ''' <summary>
    ''' Holds the SIA code; it is filled from F_CodSia on Shown and written back by C_Sia_KeyPress.
    ''' </summary>
    Public WithEvents C_SIA As System.Windows.Forms.TextBox
    Public WithEvents Label39 As System.Windows.Forms.Label

    Private Sub CheckSepa_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckSepa.Click
        ' funzione che propone o repone le banche sepa o extra sepa


        If CheckSepa.CheckState = CheckState.Checked Then
            ' The bank check runs only when a bank is selected; with no bank, the currency test
            ' below uses whatever C_ValutaB already holds.
            If Not IsNothing.IsNt(C_banca) Then
                ' verifica se la banca selezionata è Sepa altrimenti deseleziono la checkbox
                If Not FunzioniBanche.F_Sepa(C_banca) Then
                    ' The selected bank fails F_Sepa, so the form switches to foreign mode and the
                    ' shared flags follow the boxes.
                    CheckSepa.CheckState = CheckState.Unchecked
                    CheckEstero.CheckState = CheckState.Checked

                    VariabiliComuni.P_Sepa = False
                    VariabiliComuni.P_Estero = True
                End If
                ' Re-reads the bank's currency so that the currency test below and the Valuta
                ' label both use the current bank.
                C_ValutaB = FunzioniBanche.F_ValutaBanca(C_banca)
                If Not IsNothing.IsNt(C_ValutaB) Then Valuta.Text = CaricaValoriControlli.CaricaValore("Valute",
                                                                                            "Descrizione", "id", C_ValutaB)
                ' If the bank was just demoted to foreign, stop here so the bank list is not
                ' narrowed to SEPA accounts.
                If CheckSepa.CheckState = CheckState.Unchecked Then Exit Sub
            End If


            ' primo tentativo essendo della stessa area SEPA vichiderò l'Euro anche se in una valuta differente
            If C_ValutaB > 1001 Then

                ' non è un area Sepa e rimuovo la check SEPA e lascio solo la CHK_ESTERO
                C_banca = 0
                ' The currency id is above 1001 (e.g. 1002), so the selected bank was cleared just
                ' above and the user is sent back to DCBanca to choose again.
                CheckSepa.CheckState = CheckState.Unchecked
                CheckEstero.CheckState = CheckState.Checked
                VariabiliComuni.P_Sepa = False
                VariabiliComuni.P_Estero = True
                DCBanca.Focus()
                Exit Sub
            Else

                ' Ids of 1001 or less take this branch; the three boxes and the three shared flags
                ' are set together so they cannot disagree.
                CheckSepa.CheckState = CheckState.Checked
                CheckEuro.CheckState = CheckState.Checked
                CheckEstero.CheckState = CheckState.Unchecked

                VariabiliComuni.P_Sepa = True
                VariabiliComuni.P_euro = True
                VariabiliComuni.P_Estero = False

                ' The bank currency is forced to 1001 even if the bank reported a lower id.
                C_ValutaB = 1001


                ' apro i dati bancari di default, quelli con valuta 1001 

                VariabiliComuni.sql = "SELECT "
                ' Lists mastro 3 accounts in groups C.IV.1.*, skipping report codes ending in .0
                ' and excluded CoGe groups; the BancheSedi join adds one row per branch currency.
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " C.idconto "
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ,C.NomeConto+ ' ' + C.contoreport as NomeConto"
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ,C.IdGruppi"
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ,BS.IdValuta"
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " from "
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " conti C"
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " INNER JOIN GruppiCoge GC on C.idGruppocoge=Gc.IdGruppo "
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " INNER JOIN BancheSedi BS on C.idConto=BS.idConto "
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where C.idmastro = 3 and C.idgruppi like 'C.IV.1.%' and not C.contoreport like '%.0' AND not GC.BExcl = 1"
                ' This filter is the only difference from the unchecked query below: only branches
                ' in currency 1001 are offered.
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and BS.IdValuta=1001"
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " order by C.IdGruppi,BS.IdValuta, NomeConto"
                CaricaCB(DCBanca, VariabiliComuni.sql, "NomeConto", "idConto")

                ' Shows the current bank's name again after the list reload, looked up by C_banca.
                DCBanca.Text = CaricaValoriControlli.CaricaValore("conti", "NomeConto+ ' ' + contoreport", "IdConto",
                                                        C_banca)

            End If
        Else

            ' Unchecked: the same account query without a currency filter, so every currency comes
            ' back into the list.
            VariabiliComuni.sql = "SELECT "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " C.idconto "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ,C.NomeConto+ ' ' + C.contoreport as NomeConto"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ,C.IdGruppi"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ,BS.IdValuta"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " from "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " conti C"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " INNER JOIN GruppiCoge GC on C.idGruppocoge=Gc.IdGruppo "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " INNER JOIN BancheSedi BS on C.idConto=BS.idConto "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where C.idmastro = 3 and C.idgruppi like 'C.IV.1.%' and not C.contoreport like '%.0' AND not GC.BExcl = 1"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " order by C.IdGruppi,BS.IdValuta, NomeConto"
            CaricaCB(DCBanca, VariabiliComuni.sql, "NomeConto", "idConto")
            DCBanca.Text = CaricaValoriControlli.CaricaValore("conti", "NomeConto+ ' ' + contoreport", "IdConto",
                                                        C_banca)

            ' Refreshes the Valuta label from the selected bank, as the checked branch does.
            If Not IsNothing.IsNt(C_banca) Then
                C_ValutaB = FunzioniBanche.F_ValutaBanca(C_banca)
                If Not IsNothing.IsNt(C_ValutaB) Then Valuta.Text = CaricaValoriControlli.CaricaValore("Valute",
                                                                                            "Descrizione", "id", C_ValutaB)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Checked puts the form in foreign mode and reloads the currencies and the state-dependent
    ''' bank list. Unchecked limits currencies to 1001 and re-checks the selected bank against the
    ''' SEPA rules. The final refresh and CaricaDcBitem run only when checked, or when unchecked
    ''' with no bank selected.
    ''' </summary>
    Private Sub CheckEstero_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckEstero.Click
        If CheckEstero.CheckState = CheckState.Checked Then
            VariabiliComuni.P_Estero = True
            VariabiliComuni.P_Sepa = False
            CheckSepa.CheckState = CheckState.Unchecked
            ' The currency combo is filled from the query that StringaDcValute returns.
            VariabiliComuni.sql = StringaDcValute()
            CaricaCB(DcValute, VariabiliComuni.sql, "descrizione", "id")

            VariabiliComuni.sql = "SELECT "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " C.idconto "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ,C.NomeConto+ ' ' + C.contoreport as NomeConto"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ,C.IdGruppi"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ,BS.IdValuta"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " from "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " conti C"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " INNER JOIN GruppiCoge GC on C.idGruppocoge=Gc.IdGruppo "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " INNER JOIN BancheSedi BS on C.idConto=BS.idConto "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where "

            ' Id_StatoGlobale = 1 offers group C.IV.1.1, advance accounts or branch 1; any other
            ' value offers group C.IV.1.2 or branches above 1. LIKE without a wildcard here
            ' matches the group code exactly.
            If Id_StatoGlobale = 1 Then
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " (( C.idmastro = 3 and C.idgruppi like 'C.IV.1.1' ) OR (BS.contoanticipi = 1) Or (BS.Idsede = 1 ))"
            Else
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " (( C.idmastro = 3 and C.idgruppi like 'C.IV.1.2' )  Or (BS.Idsede > 1 ))"
            End If
            ' Excluded CoGe groups are always dropped, whichever state branch was chosen.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " And Not GC.BExcl = 1"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " order by C.IdGruppi,BS.IdValuta, NomeConto"
            CaricaCB(DCBanca, VariabiliComuni.sql, "NomeConto", "idConto")
            DCBanca.Text = CaricaValoriControlli.CaricaValore("conti", "NomeConto+ ' ' + contoreport", "IdConto",
                                                        C_banca)


        Else
            ' Leaving foreign mode limits the currency combo to id 1001 and sets C_Valuta to
            ' match.
            VariabiliComuni.sql = "SELECT Id,Descrizione FROM Valute WHERE Id = 1001"
            CaricaCB(DcValute, VariabiliComuni.sql, "descrizione", "id")
            C_Valuta = 1001

            ' The currency test is applied first; e.g. a bank in 1002 is pushed back into foreign
            ' mode.
            If Not IsNothing.IsNt(C_banca) Then C_ValutaB = FunzioniBanche.F_ValutaBanca(C_banca)
            ' deschekko il check sepa
            If C_ValutaB > 1001 Then
                CheckSepa.CheckState = CheckState.Unchecked
                CheckEstero.CheckState = CheckState.Checked
                VariabiliComuni.P_Sepa = False
                VariabiliComuni.P_Estero = True
            End If
            ' Then the bank's own SEPA flag is checked; either test alone is enough to restore
            ' foreign mode.
            If Not IsNothing.IsNt(C_banca) Then
                'deschekko il check sepa
                If Not FunzioniBanche.F_Sepa(C_banca) Then
                    CheckSepa.CheckState = CheckState.Unchecked
                    CheckEstero.CheckState = CheckState.Checked
                    VariabiliComuni.P_Sepa = False
                    VariabiliComuni.P_Estero = True
                End If
                C_ValutaB = FunzioniBanche.F_ValutaBanca(C_banca)
                ' With a bank selected the handler stops here, so the currency labels and
                ' CaricaDcBitem are not refreshed on this path.
                Exit Sub
            End If
        End If
        ' Both the currency combo and the Valuta label show the description of C_ValutaB.
        If Not IsNothing.IsNt(C_ValutaB) Then DcValute.Text = CaricaValoriControlli.CaricaValore("Valute",
                                                                                    "Descrizione", "id", C_ValutaB)
        If Not IsNothing.IsNt(C_ValutaB) Then Valuta.Text = CaricaValoriControlli.CaricaValore("Valute",
                                                                                    "Descrizione", "id", C_ValutaB)


        CaricaDcBitem()

    End Sub

    ''' <summary>
    ''' Selecting the whole text on entry lets typing replace the code; an empty box gives a
    ''' zero-length selection.
    ''' </summary>
    Private Sub C_CBI_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles C_CBI.Enter
        With C_CBI
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Enter (13) or Tab (9) commits the code; Handled stops the key character from reaching the
    ''' box.
    ''' </summary>
    Private Sub C_CBI_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles C_CBI.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If Not IsNothing.IsNt(C_CBI.Text) Then
                ' The trimmed value is written back to the box, so the user sees exactly what is
                ' stored.
                ApriDbSede.Stringa = Trim(C_CBI.Text)
                C_CBI.Text = ApriDbSede.Stringa
                ' The UPDATE has no WHERE clause, so it sets every row of DatiAzienda, and EnteCBI
                ' is fixed to 'CBI'.
                VariabiliComuni.sql = " UPDATE  DatiAzienda SET IdentificativoCBI = ?, EnteCBI = 'CBI'"
                Dim Cmd As New ADODB.Command
                Cmd.ActiveConnection = ModuliUniversali.cn
                Cmd.CommandText = VariabiliComuni.sql
                ' ADO needs a positive size for a variable-length parameter, so the size is at
                ' least 1; e.g. "AB12" is sent with size 4.
                Cmd.Parameters.Append(Cmd.CreateParameter("IdentificativoCBI", ADODB.DataTypeEnum.adVarWChar,
                    ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, Len(ApriDbSede.Stringa)), ApriDbSede.Stringa))
                Cmd.Execute()
            End If
            ' Focus moves to the bank combo whether or not anything was saved.
            DCBanca.Focus()
            Exit Sub

        End If
    End Sub

    ''' <summary>
    ''' Same select-all on entry as the CBI box.
    ''' </summary>
    Private Sub C_Sia_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles C_SIA.Enter
        With C_SIA
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Same commit-on-Enter/Tab rule as the CBI box, but it writes only CodiceSia and then moves
    ''' focus to the CBI box.
    ''' </summary>
    Private Sub C_Sia_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles C_SIA.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If Not IsNothing.IsNt(C_SIA.Text) Then
                ApriDbSede.Stringa = Trim(C_SIA.Text)
                C_SIA.Text = ApriDbSede.Stringa
                VariabiliComuni.sql = " UPDATE  DatiAzienda SET CodiceSia = ?"
                Dim Cmd As New ADODB.Command
                Cmd.ActiveConnection = ModuliUniversali.cn
                Cmd.CommandText = VariabiliComuni.sql
                Cmd.Parameters.Append(Cmd.CreateParameter("CodiceSia", ADODB.DataTypeEnum.adVarWChar,
                    ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, Len(ApriDbSede.Stringa)), ApriDbSede.Stringa))
                Cmd.Execute()
            End If
            C_CBI.Focus()
            Exit Sub

        End If
    End Sub

    ''' <summary>
    ''' Translates the captions, then sizes DataGrid3 inside TabControl1 with a 30-pixel margin;
    ''' e.g. an 800×600 tab with the grid top at 40 gives a 770×530 grid.
    ''' </summary>
    Private Sub PagamentiEmissione3_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormPagamentiEmissione3()

        DataGrid3.Width = TabControl1.Width - 30
        DataGrid3.Height = TabControl1.Height - 30 - DataGrid3.Top
    End Sub

    ''' <summary>
    ''' On Error Resume Next means a failing query or combo load is skipped and the rest of the
    ''' setup still runs, ending with the form re-enabled.
    ''' </summary>
    Private Sub PagamentiEmissione3_Shown(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Shown
        On Error Resume Next
        Dim Rs As ADODB.Recordset

        ' The batch number starts at 0 and stays 0 unless the query below returns a maximum.
        C_numerodistinta = 0
        C_SIA.Text = F_CodSia()
        C_CBI.Text = F_CodCbi()

        VariabiliComuni.sql = "SELECT "
        VariabiliComuni.sql += vbCrLf & " C.idconto "
        VariabiliComuni.sql += vbCrLf & " ,C.NomeConto+ ' ' + C.contoreport as NomeConto"
        VariabiliComuni.sql += vbCrLf & " ,C.IdGruppi"
        VariabiliComuni.sql += vbCrLf & " ,BS.IdValuta"
        VariabiliComuni.sql += vbCrLf & " from "
        VariabiliComuni.sql += vbCrLf & " conti C"
        VariabiliComuni.sql += vbCrLf & " INNER JOIN GruppiCoge GC on C.idGruppocoge=Gc.IdGruppo "
        VariabiliComuni.sql += vbCrLf & " INNER JOIN BancheSedi BS on C.idConto=BS.idConto "
        VariabiliComuni.sql += vbCrLf & " where C.idmastro = 3 and C.idgruppi like 'C.IV.1.%' and not C.contoreport like '%.0' AND not GC.BExcl = 1"
        VariabiliComuni.sql += vbCrLf & " order by C.IdGruppi,BS.IdValuta, NomeConto"
        ' Loads the full bank list first, with no SEPA or currency filter, the same as an
        ' unchecked SEPA box.
        CaricaCB(DCBanca, VariabiliComuni.sql, "NomeConto", "idConto")

        VariabiliComuni.sql = "Select idsede, città from elencosedi order by città"
        CaricaCB(ComboSede, VariabiliComuni.sql, "Città", "idsede")

        CaricaCB(DataCombo2, "SELECT * FROM stati order by descstato", "descstato", "idStato")
        CaricaCB(DataCombo1, "SELECT * from comuni order by des_comune", "des_comune", "IdAutoNumber")
        CaricaCB(DcProgetto, "SELECT id,titolobreve from Progetti where chiuso=0 order by titolobreve", "titolobreve",
                 "Id")
        ' Registry types are loaded last among the lookup combos and set their own default
        ' selection.
        CaricaTipoAnagr()

        'carimao tutti i bitem anche quelli standard
        VariabiliComuni.sql = "SELECT "
        VariabiliComuni.sql += vbCrLf & " idconto, "
        VariabiliComuni.sql += vbCrLf & " NomeConto+ ' ' + contoreport as NomeConto"
        VariabiliComuni.sql += vbCrLf & " from "
        VariabiliComuni.sql += vbCrLf & " conti C"
        VariabiliComuni.sql += vbCrLf & " where C.idmastro = 2 and C.idgruppi like 'D.XI.%' and not C.contoreport like '%.0' "
        VariabiliComuni.sql += vbCrLf & " order by nomeconto + ' ' + contoreport"
        ' Lists mastro 2 accounts in groups D.XI.*, again skipping report codes ending in .0.
        CaricaCB(DcBitemRF, VariabiliComuni.sql, "NomeConto", "idConto")

        ' Azzera runs only after every combo is filled.
        Azzera()

        'cerco la distinta da aggiornare
        Rs = rrcd0
        ' MAX always returns one row; when there are no manual batches its value is NULL and
        ' C_numerodistinta keeps 0.
        VariabiliComuni.sql = "SELECT Max(NumeroDistinta) as Numero from FornitoriPreparaPagamentiManServer WHERE Manuale = 1"
        Rs.Open(VariabiliComuni.sql, cn, ADODB.CursorTypeEnum.adOpenKeyset,
            ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rs.EOF Then
            If Not IsDBNull(Rs.Fields("numero").Value) Then
                C_numerodistinta = Rs.Fields("numero").Value
            End If
        End If

        ' The recordset is closed and released before the layout and totals steps.
        Rs.Close()
        Rs = Nothing



        ' The grids and panels are sized, then totals computed, only after the data has been
        ' loaded.
        RidimensioBanche()
        Ridimensiona()

        RidimensionaAnagr()
        RidimensionaCsv()
        CalcolaTotali()

        Me.Enabled = True
    End Sub
    ''' <summary>
    ''' On close, control goes back through TreatForms.Back_Form.
    ''' </summary>
    Private Sub PagamentiEmissione3_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        TreatForms.Back_Form()
    End Sub

    ''' <summary>
    ''' Fills DataTipoAnagr with registry types whose account is in mastro 2, then shows the
    ''' description of C_tipo_contatto.
    ''' </summary>
    Private Sub CaricaTipoAnagr()

        VariabiliComuni.sql = "SELECT "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "IdTipoAnagrafica"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & ",tipoanagrafe"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " from tipoanagrafica T"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " INNER JOIN conti CO ON T.IDConto = CO.IdConto"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHERE (CO.IdMastro = 2)"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " order by tipoanagrafe"
        CaricaCB(DataTipoAnagr, VariabiliComuni.sql, "TipoAnagrafe", "IdTipoAnagrafica")

        ' An empty contact type becomes 0 so that the lookup below always gets a numeric key.
        If IsNothing.IsNt(C_tipo_contatto) Then C_tipo_contatto = 0

        DataTipoAnagr.Text = CaricaValoriControlli.CaricaValore("tipoanagrafica", "TipoAnagrafe", "IdTipoAnagrafica",
                                                        C_tipo_contatto)
    End Sub

End Class
