' Form code that checks, saves and reloads one row of the partitadoppia table through ADODB.
' Salvataggio validates the currency, dates, amounts, balance and required fields. It then inserts
' a new row when N_riga is empty, or edits the row with that idtransazione, copies form values and
' shared C_ variables into it, and resets the form. SalvataggioFallito runs after the field
' assignments and after Update to pick up errors hidden by On Error Resume Next. Visualizza works
' the other way: it reads the row selected in DataGrid2, sets N_riga and the shared variables, and
' fills the controls, so the next Salvataggio updates that row.
Imports ADODB
Partial Class M_Partitadoppia_errori
    Inherits System.Windows.Forms.Form

    Public WithEvents Importoprelievi As System.Windows.Forms.TextBox

    Private Sub Salvataggio()

        If Not IsNumeric(C_Valuta) Then
            MsgBox(S_SelCurr)
            DCValute.Enabled = True
            DCValute.Focus()
        End If
        'Controllo correttezzza formato data
        '--------------------------------------------------
        If Not IsDate(Data.Text) Then
            ' Dates are checked first, then amounts; this ElseIf chain stops at the first invalid
            ' field, shows its message, focuses that field and sets Errore.
            MsgBox(S_WrongDate)
            Data.Focus()
            Errore = True
        ElseIf Not IsDate(Data_report.Text) Then
            MsgBox(S_WrongDate)
            Data_report.Focus()
            Errore = True
        ElseIf Not IsDate(DataFattura.Text) Then
            MsgBox(S_WrongDate)
            DataFattura.Focus()
            Errore = True

            'Controllo correttezzza formato Importo
            '--------------------------------------------------
        ElseIf Not IsNumeric(Eurodepositi.Text) Then
            MsgBox(S_WrongAmount)
            Eurodepositi.Focus()
            Errore = True
        ElseIf Not IsNumeric(Europrelievi.Text) Then
            MsgBox(S_WrongAmount)
            Europrelievi.Focus()
            Errore = True
        ElseIf IsNt(Eurodepositi.Text) And IsNt(Europrelievi.Text) And IsNt(Importodepositi.Text) And IsNt(Importoprelievi.Text) Then
            ' Reached only when IsNt holds for all four amount boxes, so at least one deposit or
            ' withdrawal value is needed to save.
            MsgBox(S_WrongAmount)
            Errore = True
            'Riordino i nomi dei campi per effettuare controlli sullo sbilancio
            'e sulla necessita o meno di indicare un contatto
        Else
            ' When the entry is marked definitive (Check3), a local amount without its euro
            ' counterpart counts as unbalanced; this exit leaves Errore unchanged.
            If Check3.CheckState = 1 Then
                If Not IsNt(Importodepositi.Text) And IsNt(Eurodepositi.Text) Then
                    MsgBox(S_WrongBalance)
                    Exit Sub
                ElseIf Not IsNt(Importoprelievi.Text) And IsNt(Europrelievi.Text) Then
                    MsgBox(S_WrongBalance)
                    Exit Sub
                End If
            End If

            'Controllo compilazione campi
            '-----------------------------------------
            If IsNt(C_descrizione) Then
                MsgBox(S_NonCompleto)
                Description.Focus()
                Errore = True
            Else
                ' A missing account, currency or group ends the save with no message and without
                ' setting Errore.
                If IsNt(C_Conto) Or IsNt(C_Valuta) Or IsNt(C_IdGruppo) Then
                    Exit Sub
                End If

                ' For accounts where F_UsaBadge is true a contact is required; its badge number
                ' from F_Badge is kept in N_Badge and later written to the Badge field.
                If F_UsaBadge(C_Conto) Then
                    If IsNt(C_Contatto) Then
                        MsgBox(S_NonCompleto)
                        DataCombo2.Focus()
                        Errore = True
                        Exit Sub
                    End If
                    N_Badge = F_Badge(C_Contatto)
                End If

                If Not IsNt(C_Conto) And Not IsNt(C_IdGruppo) Then
                    'Prima di utilizzare il passaggio dei dati per trovare l'id del conto
                    'se presenti nel database, ne recupero i valori in variabili supplementari
                    'per poterli riutilizzare in seguito in caso di svita
                    Variabile_passaggio = C_Conto
                    Variabile_passaggio1 = C_IdGruppo
                    'questo test avviene solo in caso di mancanza di contatto
                    '  per evitare gli imbrogli sui libri contabili
                    If F_UsaBadge(C_Conto) Then
                        If IsNt(C_Contatto) Then
                            MsgBox(S_NonCompleto)
                            DataCombo2.Focus()
                            Errore = True
                            Exit Sub
                        End If
                    End If
                    ' When IdContoLeggi returns True for the saved account and group, a contact is
                    ' likewise mandatory.
                    If IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) Then
                        If IsNt(C_Contatto) Then
                            MsgBox(S_NonCompleto)
                            DataCombo2.Focus()
                            Errore = True
                            Exit Sub
                        End If
                    End If
                End If

                'Salvataggio
                '------------------

                On Error Resume Next

                ' An empty N_riga means a new entry: the query on idtransazione=0 only opens an
                ' updatable keyset recordset for AddNew; otherwise the existing row is opened for
                ' editing.
                If IsNt(N_riga) Then
                    TblInput = "Select * from partitadoppia  where idtransazione=0"
                    rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    rrcd1.AddNew()
                Else
                    'Pulisce le correzioni quelli precedentemente inviati esatti.
                    cn.Execute("UPDATE Partitadoppia set nrRes = NULL where idtransazione=" & N_riga)
                    cn.Execute("UPDATE Partitadoppia set Quantita = NULL where idtransazione=" & N_riga)
                    cn.Execute("UPDATE Partitadoppia set NrPr = NULL where idtransazione=" & N_riga)
                    ' These three columns are cleared first because the assignments below write
                    ' them only when their boxes are not empty, so an emptied box leaves NULL in
                    ' the row.
                    TblInput = "Select * from partitadoppia where idtransazione=" & N_riga
                    rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                End If

                rrcd1.Fields("idconto").Value = C_Conto
                rrcd1.Fields("idContatto").Value = C_Contatto

                ' For badge accounts the contact id is stored as 0 and the identity goes into
                ' Badge instead.
                If F_UsaBadge(rrcd1.Fields("idconto").Value) Then
                    rrcd1.Fields("idContatto").Value = 0
                    rrcd1.Fields("Badge").Value = N_Badge
                End If
                ' The group is derived from the account through Conto_Collegato, not taken from
                ' C_IdGruppo.
                rrcd1.Fields("IdGruppo").Value = Conto_Collegato(rrcd1.Fields("idconto").Value)


                ' Amounts are written as text rounded to two decimals by FormatNumber, so 7.5 is
                ' stored as 7.50 with the current culture's separator.
                rrcd1.Fields("importodepositi").Value = FormatNumber(Importodepositi.Text, 2)
                rrcd1.Fields("importoprelievi").Value = FormatNumber(Importoprelievi.Text, 2)

                rrcd1.Fields("eurodepositi").Value = FormatNumber(Eurodepositi.Text, 2)
                rrcd1.Fields("europrelievi").Value = FormatNumber(Europrelievi.Text, 2)

                If Check3.CheckState <> 1 Then
                    rrcd1.Fields("Definito").Value = 0
                Else
                    rrcd1.Fields("Definito").Value = 1
                End If

                If Check1.CheckState <> 1 Then
                    rrcd1.Fields("Spunta").Value = False
                Else
                    rrcd1.Fields("Spunta").Value = True
                End If

                ' Descriptions are cut to their first 60 characters, so a 75-character text saves
                ' as 60, and C_descrizione itself is shortened as well.
                If Len(C_descrizione) > 60 Then
                    C_descrizione = Mid(C_descrizione, 1, 60)
                End If
                rrcd1.Fields("Description").Value = C_descrizione
                rrcd1.Fields("Ref_Nr").Value = Ref_Nr.Text
                If Not IsNt(NrPr.Text) Then rrcd1.Fields("NrPr").Value = NrPr.Text
                If Not IsNt(Quantita.Text) Then rrcd1.Fields("Quantita").Value = Quantita.Text
                rrcd1.Fields("DataReport").Value = Data_report.Text

                rrcd1.Fields("idprogetto").Value = Progetto_Collegato(rrcd1.Fields("idconto").Value)

                rrcd1.Fields("IdSedeCompetenza").Value = C_SedeComp
                rrcd1.Fields("IdSedeAmm").Value = C_SedeAmm
                rrcd1.Fields("IdProgettoAdmin").Value = 0
                If Not IsNt(NrRes.Text) Then rrcd1.Fields("nrRes").Value = NrRes.Text
                rrcd1.Fields("IdValuta").Value = C_Valuta
                ' For currency id 1001 the local amounts are overwritten with the euro amounts, so
                ' both pairs end up equal.
                If rrcd1.Fields("IdValuta").Value = 1001 Then
                    rrcd1.Fields("importodepositi").Value = rrcd1.Fields("eurodepositi").Value
                    rrcd1.Fields("importoprelievi").Value = rrcd1.Fields("europrelievi").Value
                End If
                rrcd1.Fields("idsede").Value = Sede_Passaggio
                rrcd1.Fields("numerotransazione").Value = N_transizione
                rrcd1.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
                rrcd1.Fields("dataTransazione").Value = Data.Text
                ' The invoice date defaults to the transaction date and is replaced only when the
                ' invoice date box is not empty.
                rrcd1.Fields("dataFattura").Value = Data.Text
                If Not IsNt(DataFattura.Text) Then rrcd1.Fields("DataFattura").Value = DataFattura.Text
                If Not IsNt(NumeroFattura.Text) Then rrcd1.Fields("NumerofatturaAcquisto").Value = NumeroFattura.Text
                ' With On Error Resume Next active, a failing assignment does not stop execution;
                ' checking Err here and again after Update stops the save and closes the recordset
                ' before Correggi_Valuta or the reset can run.
                If SalvataggioFallito() Then Exit Sub
                On Error Resume Next
                rrcd1.Update()
                If SalvataggioFallito() Then Exit Sub
                rrcd1.Close()

                'Correzione Valuta
                '-------------------------------
                On Error Resume Next
                ' Correggi_Valuta runs only after the row has been written and the recordset
                ' closed; any error it raises is ignored.
                Call Correggi_Valuta()


                'Azzeramento
                '----------------
                C_Contatto = 0
                ' Resetting account, contact and N_riga puts the form back into new-entry mode, so
                ' the next save inserts a row instead of updating the last one.
                C_Conto = 0
                Call Calcola_balance()
                Option12.Checked = True
                Call CaricaDcBItem()
                DcBItem.Text = "Seleziona"
                Call Ridimensiona()
                N_riga = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Err number and description are copied first so that CancelUpdate or Close cannot overwrite
    ''' them. Returns False when no error is pending; otherwise it cancels any pending AddNew or
    ''' edit, closes an open recordset, shows the saved message, sets Errore and returns True.
    ''' </summary>
    Private Function SalvataggioFallito() As Boolean
        Dim nErr As Integer = Err.Number
        Dim sErr As String = Err.Description
        If nErr = 0 Then Return False
        On Error Resume Next
        If rrcd1.State <> ObjectStateEnum.adStateClosed Then
            If rrcd1.EditMode <> EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
        MsgBox(sErr)
        Errore = True
        Return True
    End Function

    ''' <summary>
    ''' Loads the grid's selected row into the form and sets N_riga to its idtransazione, which
    ''' makes the next Salvataggio update that row instead of inserting one.
    ''' </summary>
    Private Sub Visualizza()

        Dim rrc As Recordset
        ' Nothing is loaded when the first cell of the selected row is empty.
        If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(0).Value) Then
            Exit Sub
        End If
        rrc = New Recordset

        'cerco nella tabella partitadoppia il registratore selezionato
        On Error Resume Next
        ' If CDbl or the column lookup fails, Resume Next skips this assignment and N_riga keeps
        ' its previous value.
        N_riga = CDbl(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idtransazione").Value)
        If IsNt(N_riga) Then
            Exit Sub
        End If
        rrc.Open("Select * from partitadoppia where idtransazione=" & N_riga, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        'prendo l'idgruppo e trovo il collegato
        '-----------------------------------------
        If Not IsNt(rrc.Fields("IdGruppo").Value) Then C_IdGruppo = rrc.Fields("IdGruppo").Value

        'prendo il conto ed effettuo la ricerca nella tabella conti
        '--------------------------------------------------------------

        C_Conto = 0
        DcBItem.Text = ""
        C_Conto = rrc.Fields("idconto").Value
        ' The account combo shows nomeconto and contoreport joined with a space, looked up in
        ' conti by idconto.
        DcBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)


        'prendo il contatto ed effettuo la ricerca nella tabella contatti
        '------------------------------------------------------------------
        DataCombo2.Text = ""
        C_Contatto = 0

        ' With a null contact, C_Contatto stays 0 and the contact combo stays empty.
        If Not IsNt(rrc.Fields("idContatto").Value) Then
            C_Contatto = rrc.Fields("idContatto").Value
            DataCombo2.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
        End If

        If Not IsNt(rrc.Fields("idsedeamm").Value) Then
            C_SedeAmm = rrc.Fields("idsedeamm").Value
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        End If
        '----valuta----
        DCValute.Text = ""
        C_Valuta = 0
        C_Valuta = rrc.Fields("IdValuta").Value
        DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
        NumeroFattura.Text = rrc.Fields("NumerofatturaAcquisto").Value

        Importodepositi.Text = FormatNumber(rrc.Fields("importodepositi").Value, 2)
        Importoprelievi.Text = FormatNumber(rrc.Fields("importoprelievi").Value, 2)
        Eurodepositi.Text = FormatNumber(rrc.Fields("eurodepositi").Value, 2)
        Europrelievi.Text = FormatNumber(rrc.Fields("europrelievi").Value, 2)

        C_descrizione = rrc.Fields("Description").Value
        Description.Text = rrc.Fields("Description").Value
        Ref_Nr.Text = rrc.Fields("Ref_Nr").Value
        NrPr.Text = ""
        Quantita.Text = ""
        ' NrPr, Quantita and NrRes are tested with IsDBNull, so a NULL left by the clearing in
        ' Salvataggio shows as an empty box.
        If Not IsDBNull(rrc.Fields("NrPr").Value) Then NrPr.Text = rrc.Fields("NrPr").Value
        If Not IsDBNull(rrc.Fields("Quantita").Value) Then Quantita.Text = rrc.Fields("Quantita").Value
        C_Progetto = rrc.Fields("idprogetto").Value
        C_progettorendiconto_old = rrc.Fields("idprogettorendiconto").Value

        NrRes.Text = ""
        If Not IsDBNull(rrc.Fields("NrRes").Value) Then NrRes.Text = rrc.Fields("nrRes").Value

        '----spunta-----
        If IsNt(rrc.Fields("Spunta").Value) Then
            ' The check boxes are ticked whenever IsNt is false for the stored Spunta and definito
            ' values.
            Check1.CheckState = 0
        Else
            Check1.CheckState = 1
        End If
        '----definitivo-----
        If IsNt(rrc.Fields("definito").Value) Then
            Check3.CheckState = 0
        Else
            Check3.CheckState = 1
        End If
        ' These lookups use C_ProgettoRendiconto and C_SedeComp as they stand; the row's
        ' idprogettorendiconto goes only into C_progettorendiconto_old.
        DcProgetto.Text = CaricaValore("progetti", "TitoloBreve", "id", C_ProgettoRendiconto)
        ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeComp)
        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        '----------Contatto-------------
        Dim Rag_Soc As String
        Rag_Soc = ""
        If Not IsNt(rrc.Fields("idContatto").Value) Then
            C_Contatto = rrc.Fields("idContatto").Value
            DataCombo2.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
        End If


        TestoBadge.Text = ""
        ' A stored Badge overrides the contact shown: F_IdBadge maps the badge back to a contact
        ' id, both text boxes show badge plus company name, and for badge accounts C_Contatto
        ' takes that id, matching how Salvataggio stores 0 in idContatto.
        If Not IsNt(rrc.Fields("Badge").Value) Then
            Rag_Soc = rrc.Fields("Badge").Value
            If Not IsNt(Rag_Soc) Then
                Id_Badge = F_IdBadge(Rag_Soc)
                N_Badge = Rag_Soc
                TestoBadge.Text = F_Badge(Id_Badge) & " " _
                & CaricaValore("contatti", "nomesocietà", "idcontatto", Id_Badge)

                DataCombo2.Text = F_Badge(Id_Badge) & " " _
                & CaricaValore("contatti", "nomesocietà", "idcontatto", Id_Badge)
                If F_UsaBadge(C_Conto) Then
                    C_Contatto = Id_Badge
                End If
            End If

        End If
        rrc.Close()
    End Sub
End Class
