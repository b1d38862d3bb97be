' Edits a per-workstation staging table of ledger lines with currency and euro amounts, named
' TempLgg followed by NomePc, from this form. Salvataggio checks the entry fields in a fixed order
' and stops at the first failure with a message and focus on the offending control, setting Errore
' for most checks. It then adds a row, or rewrites the row whose idtransazione is N_riga, and
' stamps the report project and both sedi on every staged row. Finally it resets the entry state
' so the next save starts a new row, and rebuilds the account combo through CaricaDcBitem with
' Option12 selected. The other handlers switch language, refresh the grid while keeping its
' position, or hide this form after opening related forms, some only after permission or
' configuration checks.
Partial Friend Class I_partita_doppia_ConValuta
	Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Before the explicit handler further down, errors are skipped by On Error Resume Next, so a
    ''' failing lookup or field assignment does not stop the save; only the writes from idsede
    ''' through Update route errors to gesterrore.
    ''' </summary>
    Private Sub Salvataggio()

        ' Salvataggio

        On Error Resume Next
        If IsNothing.IsNt(C_SedeCompetenza) = True Then
            MsgBox(S_MancaSede)
            Errore = True
            Exit Sub
        End If

        ' With no administrative sede set, C_SedeAmm defaults to Id_SedeGlobale and the combo
        ' shows its città. When UsaSedeAmm is on, the save stops here without setting Errore and
        ' leaves focus on the combo, so a second save goes ahead with the defaulted value.
        If IsNothing.IsNt(C_SedeAmm) = True Then
            C_SedeAmm = Id_SedeGlobale
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            If UsaSedeAmm = True Then
                ComboSedeAmm.Focus()
                Exit Sub
            End If

        End If

        ' Reached only if the default above still left C_SedeAmm empty; focus goes to whichever
        ' sede combo is in use.
        If IsNothing.IsNt(C_SedeAmm) = True Then
            MsgBox(S_MancaSede)
            Errore = True
            If UsaSedeAmm = True Then
                ComboSedeAmm.Focus()
            Else
                ComboSede.Focus()
            End If
            Exit Sub
        End If


        '' controllo di aver selezionato una valuta
        If IsNumeric(C_Valuta) = False Then

            MsgBox(S_SelCurr)
            DataCombo3.Enabled = True
            DataCombo3.Focus()
        End If

        If IsDate(Data.Text) = False Then
            MsgBox(S_WrongDate)
            Data.Focus()
            Errore = True
            Exit Sub
        End If

        If IsDate(Data_report.Text) = False Then
            MsgBox(S_WrongDate)
            Data_report.Focus()
            Errore = True
            Exit Sub
        End If


        If IsDate(DataFattura.Text) = False Then
            MsgBox(S_WrongDate)
            DataFattura.Focus()
            Errore = True
            Exit Sub
        End If

        If IsNumeric(Eurodepositi.Text) = False Then
            MsgBox(S_WrongAmount)
            Eurodepositi.Focus()
            Errore = True
            Exit Sub
        End If
        If IsNumeric(Europrelievi.Text) = False Then
            MsgBox(S_WrongAmount)
            Europrelievi.Focus()
            Errore = True
            Exit Sub
        End If

        ' The save is rejected only when all four amount boxes are empty; one filled box is enough
        ' to pass.
        If (IsNothing.IsNt(Eurodepositi.Text) And IsNothing.IsNt(Europrelievi.Text) And IsNothing.IsNt(ImportoDepositi.Text) And IsNothing.IsNt(ImportoPrelievi.Text)) Then
            MsgBox(S_WrongAmount)
            Errore = True
            Exit Sub
        End If

        ' With Check3 ticked (saved as definito = 1), a currency amount needs its euro
        ' counterpart. For example, ImportoDepositi 100 with Eurodepositi empty stops here, and
        ' Errore is not set.
        If Check3.CheckState = CheckState.Checked Then
            If (Not IsNothing.IsNt(ImportoDepositi.Text) And IsNothing.IsNt(Eurodepositi.Text)) Then
                MsgBox(S_WrongBalance)
                Exit Sub
            End If
            If (Not IsNothing.IsNt(ImportoPrelievi.Text) And IsNothing.IsNt(Europrelievi.Text)) Then
                MsgBox(S_WrongBalance)
                Exit Sub
            End If
        End If


        ' Only the first 60 characters are kept, then trimmed, so a description of spaces ends up
        ' empty and fails the next check.
        If IsNothing.IsNt(Description.Text) = False Then C_descrizione = Trim(Microsoft.VisualBasic.Left(Description.Text, 60)) Else C_descrizione = ""

        If IsNothing.IsNt(C_descrizione) = True Then
            MsgBox(S_WrongDescription)
            Description.Focus()
            Errore = True
            Exit Sub
        End If

        ' Both the account and its group must be set; if either is missing the save stops.
        If (IsNothing.IsNt(C_Conto) Or IsNothing.IsNt(C_IdGruppo)) Then
            MsgBox(S_MancaConto)
            Errore = True
            Exit Sub
        End If

        '' controllo di aver selezionato una valuta ideale
        If IsNothing.IsNt(C_Valuta) = True Then
            MsgBox(S_MancaValuta)
            Errore = True
            Exit Sub
        End If


        ' Accounts for which F_UsaBadge returns True need a contact, and that contact's badge goes
        ' into N_Badge, which is written to the row further down.
        If F_UsaBadge(C_Conto) = True Then
            If IsNothing.IsNt(C_Contatto) = True Then
                MsgBox(S_WarnBadge)
                DataCombo2.Focus()
                Errore = True
                Exit Sub

            Else
                N_Badge = F_Badge(C_Contatto)
            End If

        End If


        ' Variabile_passaggio and Variabile_passaggio1 carry the account and group into
        ' IdContoLeggi; when it returns True, a contact is required as well.
        If (Not IsNothing.IsNt(C_Conto) And Not IsNothing.IsNt(C_IdGruppo)) Then
            Variabile_passaggio = C_Conto
            Variabile_passaggio1 = C_IdGruppo

            If F_UsaBadge(C_Conto) = True Then
                If IsNothing.IsNt(C_Contatto) = True Then
                    MsgBox(S_WarnBadge)
                    DataCombo2.Focus()
                    Errore = True
                    Exit Sub
                End If

            End If

            If IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) = True Then
                If IsNothing.IsNt(C_Contatto) = True Then
                    MsgBox(S_MancaDebitor)
                    DataCombo2.Focus()
                    Errore = True
                    Exit Sub
                End If
            End If
        End If

        On Error Resume Next
        ' With no N_riga, a new row is appended. Otherwise the existing row is reopened after its
        ' nrRes is cleared, so nrRes stays NULL unless NrRes has text below. The keyset cursor
        ' with pessimistic lock lets the fields be assigned and then saved by Update.
        If IsNothing.IsNt(N_riga) = True Then

            TblInput = "Select * from TempLgg" & NomePc & " "
            rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            rrcd1.AddNew()
        Else
            cn.Execute("UPDATE TempLgg" & NomePc & " set nrRes = NULL where idtransazione=" & N_riga)
            TblInput = "Select * from TempLgg" & NomePc & " where idtransazione=" & N_riga
            rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


        End If

        Dim idc As Double
        ' The account id is read back from the field so Progetto_Collegato and Conto_Collegato
        ' receive it as a Double. idprogetto is assigned again from C_Progetto further down, and
        ' that later value is the one stored.
        rrcd1.Fields("idconto").Value = C_Conto
        idc = rrcd1.Fields("idconto").Value
        rrcd1.Fields("idprogetto").Value = Progetto_Collegato(idc)
      rrcd1.Fields("IdGruppo").Value = Conto_Collegato(idc)
      ' Amounts are stored as text with two decimals and no leading zero: 7.5 becomes 7.50 and 0.5
      ' becomes .50. Thousands grouping follows the regional settings.
      rrcd1.Fields("importodepositi").Value = FormatNumber(ImportoDepositi.Text, 2, TriState.False)
      rrcd1.Fields("importoprelievi").Value = FormatNumber(ImportoPrelievi.Text, 2, TriState.False)
      rrcd1.Fields("eurodepositi").Value = FormatNumber(Eurodepositi.Text, 2, TriState.False)
      rrcd1.Fields("europrelievi").Value = FormatNumber(Europrelievi.Text, 2, TriState.False)

      ' Check3 decides definito: 1 when ticked, 0 otherwise.
      If Check3.CheckState <> CheckState.Checked Then
            rrcd1.Fields("definito").Value = 0
        Else
            rrcd1.Fields("definito").Value = 1
        End If


        If Len(C_descrizione) > 60 Then C_descrizione = Mid(C_descrizione, 1, 60)
        rrcd1.Fields("Description").Value = C_descrizione

        rrcd1.Fields("Ref_Nr").Value = Ref_Nr.Text
        If Not IsDBNull(NrPr.Text) Then

            rrcd1.Fields("NrPr").Value = NrPr.Text
        End If
        If Not IsDBNull(Quantita.Text) Then

            rrcd1.Fields("Quantita").Value = Quantita.Text
        End If
        rrcd1.Fields("DataReport").Value = Data_report.Text
        rrcd1.Fields("idprogetto").Value = C_Progetto
        rrcd1.Fields("IdSedeCompetenza").Value = C_SedeCompetenza
        rrcd1.Fields("IdSedeAmm").Value = C_SedeAmm
        rrcd1.Fields("IdProgettoAdmin").Value = 0
        rrcd1.Fields("idContatto").Value = C_Contatto
        rrcd1.Fields("IdValuta").Value = C_Valuta

        ' When the currency id is 1001, the currency columns are overwritten with the euro
        ' columns, so both pairs hold the same figures.
        If rrcd1.Fields("IdValuta").Value = 1001 Then
            rrcd1.Fields("importodepositi").Value = rrcd1.Fields("eurodepositi").Value
            rrcd1.Fields("importoprelievi").Value = rrcd1.Fields("europrelievi").Value
        End If

        ' From here to Update, any error jumps to gesterrore, which cancels the pending row
        ' instead of saving it half filled.
        On Error GoTo gesterrore
        rrcd1.Fields("idsede").Value = Id_SedeGlobale
        rrcd1.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
        rrcd1.Fields("dataTransazione").Value = Data.Text
        ' dataFattura starts as the transaction date and is replaced just below by DataFattura's
        ' text when that box is not empty.
        rrcd1.Fields("dataFattura").Value = Data.Text
        If IsNothing.IsNt(NrRes.Text) = False Then rrcd1.Fields("nrRes").Value = NrRes.Text
        If IsNothing.IsNt(DataFattura.Text) = False Then rrcd1.Fields("DataFattura").Value = DataFattura.Text
        If IsNothing.IsNt(NumeroFattura.Text) = False Then rrcd1.Fields("NumerofatturaAcquisto").Value = NumeroFattura.Text

        If F_UsaBadge(C_Conto) = True And Not IsDBNull(N_Badge) Then

            rrcd1.Fields("Badge").Value = N_Badge

        End If


        ' After Update, errors are skipped again, so the cleanup below always runs.
        rrcd1.Update()
        On Error Resume Next
        rrcd1.Close()
        ' These three statements have no WHERE clause. Every row in the staging table, not only
        ' the one just saved, takes the current report project and both sedi.
        cn.Execute("update TempLgg" & NomePc & " set idprogettorendiconto = " & C_ProgettoRendiconto)
        cn.Execute("update TempLgg" & NomePc & " set IdSedeCompetenza = " & C_SedeCompetenza)
        cn.Execute("update TempLgg" & NomePc & " set idsedeamm = " & C_SedeAmm)
        ' Clearing contact, account and N_riga makes the next Salvataggio append a new row.
        ' Option12 is selected before CaricaDcBitem runs, so the combo is rebuilt with that
        ' branch's query.
        C_Contatto = 0
        C_Conto = 0
        Ridimensiona()
        Calcola_balance()
        Option12.Checked = True
        CaricaDcBitem()
        DCBItem.Text = "Seleziona"
        Id_Fornitore = 0
        ' IsLd guards the close, so nothing happens when Partitario is not loaded.
        If IsLd("Partitario") = True Then Partitario.Close()
        N_riga = 0
        Exit Sub

' Resume annulla clears the error state before cleanup. CancelUpdate discards the half-filled row
' and Close frees rrcd1 for its next Open. Errore = True marks the save as failed.
gesterrore:
        MsgBox(Err.Description)
        Errore = True
        Resume annulla
annulla:
        On Error Resume Next
        rrcd1.CancelUpdate()
        rrcd1.Close()

    End Sub
    ''' <summary>
    ''' Builds the DCBItem account list from conti, choosing the filter, label and order from the
    ''' option buttons, then reselects the current account.
    ''' </summary>
    Private Sub CaricaDcBitem()
        On Error Resume Next
        ' Option12, and the final fallthrough branch, list accounts of project 10000001 plus
        ' C_ProgettoRendiconto when it is set. They are labelled name then report code and sorted
        ' by name.
        If Option12.Checked = True Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("

            sql = sql & vbCrLf & " (idprogetto = 10000001) "
            If IsNothing.IsNt(C_ProgettoRendiconto) = False Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " (idprogetto =  " & C_ProgettoRendiconto & ") "
            End If
            sql = sql & vbCrLf & " )"
            ' Report codes ending in a dot and one to four zeros are excluded: 4.00 is dropped,
            ' while 4.10 and 4.01 stay.
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " and not (contoreport like '%.00')"
            sql = sql & vbCrLf & " and not (contoreport like '%.000')"
            sql = sql & vbCrLf & " and not (contoreport like '%.0000')"
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"


        Else
            ' Option10 restricts the list to a single project, C_ProgettoRendiconto, or 10000001
            ' when that is empty. It puts the report code first in the label and sorts by it.
            If Option10.Checked = True Then
                sql = "SELECT  "
                sql = sql & vbCrLf & " Idconto, "
                sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
                sql = sql & vbCrLf & " From conti "
                sql = sql & vbCrLf & " where ("
                sql = sql & vbCrLf & " idprogetto =  "
                If IsNothing.IsNt(C_ProgettoRendiconto) = True Then
                    sql = sql & vbCrLf & " 10000001"
                Else
                    sql = sql & C_ProgettoRendiconto
                End If

                sql = sql & vbCrLf & " )"
                sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                sql = sql & vbCrLf & " and not (contoreport like '%.00')"
                sql = sql & vbCrLf & " and not (contoreport like '%.000')"
                sql = sql & vbCrLf & " and not (contoreport like '%.0000')"

                sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
            Else
                ' Option11 uses the same single-project filter as Option10 but labels and sorts by
                ' name first.
                If Option11.Checked = True Then
                    sql = "SELECT  "
                    sql = sql & vbCrLf & " Idconto, "
                    sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
                    sql = sql & vbCrLf & " From conti "
                    sql = sql & vbCrLf & " where ("
                    sql = sql & vbCrLf & " idprogetto =  "
                    If IsNothing.IsNt(C_ProgettoRendiconto) = True Then
                        sql = sql & vbCrLf & " 10000001"
                    Else
                        sql = sql & C_ProgettoRendiconto
                    End If
                    sql = sql & vbCrLf & " )"
                    sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                    sql = sql & vbCrLf & " and not (contoreport like '%.00')"
                    sql = sql & vbCrLf & " and not (contoreport like '%.000')"
                    sql = sql & vbCrLf & " and not (contoreport like '%.0000')"
                    sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
                Else
                    sql = "SELECT  "
                    sql = sql & vbCrLf & " Idconto, "
                    sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
                    sql = sql & vbCrLf & " From conti "
                    sql = sql & vbCrLf & " where ("

                    sql = sql & vbCrLf & " (idprogetto = 10000001) "
                    If IsNothing.IsNt(C_ProgettoRendiconto) = False Then
                        sql = sql & vbCrLf & " or "
                        sql = sql & vbCrLf & " (idprogetto =  " & C_ProgettoRendiconto & ") "
                    End If
                    sql = sql & vbCrLf & " )"
                    sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                    sql = sql & vbCrLf & " and not (contoreport like '%.00')"
                    sql = sql & vbCrLf & " and not (contoreport like '%.000')"
                    sql = sql & vbCrLf & " and not (contoreport like '%.0000')"
                    sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
                End If
            End If
        End If

        ' CaricaCB2 fills the combo with NomeConto as text and Idconto as value. The text is then
        ' set by looking up C_Conto's name and report code; right after a save C_Conto is 0.
        Call CaricaCB2(DCBItem, sql, "NomeConto", "Idconto")

        On Error Resume Next
        DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
    End Sub


    ''' <summary>
    ''' An empty selection is ignored. Otherwise the picker hides itself and the form's captions are
    ''' translated.
    ''' </summary>
    Private Sub ComboLingua_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.SelectedIndexChanged
        If ComboLingua.Text = "" Then Exit Sub
        ComboLingua.Visible = False
        Call TraduciFormI_partita_doppia_ConValuta()
    End Sub

    ''' <summary>
    ''' Handles Button8's click. The first visible row and the current row of DataGrid2 are saved to
    ''' PosStart1 and PosDgv1 before VisualizzaDivert runs. PosDgv1 is zeroed first, so it stays 0
    ''' if there is no current row and the read fails under Resume Next.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button8.Click
        If IsNothing.IsNt(DataGrid2.Rows.Count) = True Then Exit Sub
        On Error Resume Next
        PosStart1 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid2.CurrentRow.Index
        Me.Cursor = Cursors.Default
        Call VisualizzaDivert()
        Me.Cursor = Cursors.Default

        DCBItem.Focus()

    End Sub

    ''' <summary>
    ''' Both AB_Inserisci and AB_Progetta must be granted before S_Partita_doppia_Dare opens; this
    ''' form is then hidden, not closed.
    ''' </summary>
    Private Sub Command23_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Command23.Click
        If (AB_Inserisci = False) Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        If (AB_Progetta = False) Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If

        Me.Cursor = Cursors.AppStarting
        LoadForm("S_Partita_doppia_Dare", True)

        Me.Hide()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Same permission checks as Command23, but it opens S_Partita_doppia_Avere instead.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        If (AB_Inserisci = False) Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        If (AB_Progetta = False) Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If

        Me.Cursor = Cursors.AppStarting
        LoadForm("S_Partita_doppia_Avere", True)

        Me.Hide()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Keeps C_descrizione in step with the box as typed; Salvataggio re-reads Description.Text and
    ''' trims and truncates it itself.
    ''' </summary>
    Private Sub Description_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Description.LostFocus
        If IsNothing.IsNt(Description.Text) = False Then C_descrizione = Description.Text

    End Sub

    ''' <summary>
    ''' Id_Transferhq, Id_Progetto, N_transizione and Sede_Passaggio are zeroed before
    ''' TransferhqIncassoDonor opens, so it starts with no values carried over from earlier.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        Id_Transferhq = 0
        Id_Progetto = 0
        N_transizione = 0
        Sede_Passaggio = 0
        LoadForm("TransferhqIncassoDonor", True)
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Same reset as Button2, but TransfersHQCompensazioni opens only when IsNothing.IsNt returns
    ''' False for both F_ContoTransfers and F_ContoCompensazioni. Each missing one has its own
    ''' warning.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        Id_Transferhq = 0
        Id_Progetto = 0
        N_transizione = 0
        Sede_Passaggio = 0
        If IsNothing.IsNt(F_ContoTransfers) = True Then
            MsgBox(S_WarnAccTransfers)
            Exit Sub
        End If

        If IsNothing.IsNt(F_ContoCompensazioni) = True Then
            MsgBox(S_WarnAccCompensazioni)
            Exit Sub
        End If
        LoadForm("TransfersHQCompensazioni", True)

        Me.Hide()
    End Sub

End Class
