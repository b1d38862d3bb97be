' Posts closing entries for every row of the working table NomeTabella whose spunta is not zero,
' with one button handler for each way of closing. Each handler validates the description and both
' dates, lets DateAperte check each ticked project's date, and checks the registration date with
' ControllaDate. It then walks the ticked rows in rrcd0, computing net currency, euro and DValuta
' amounts. For each row it reopens rrcd4 on an empty partitadoppia selection and hands the amounts
' to Estingui or ChiudiAEuro. After the loop it passes Inizio and Fine to P_AggiornaLocoSerie,
' resets Sede_Passaggio and reloads the list through CaricaChiusure.
Partial Friend Class ChiusuraPatrimoniali
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Extinguishes each ticked balance to the NGO project at site 1 (Estingui), as the twin
    ''' ChiusuraPatrimonialiC's Command1 does with its own Estingui(1, 1).
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        If MsgBox(S_Sicuro, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
        ' Inizio and Fine start at 0 on each run, so P_AggiornaLocoSerie and the closing message
        ' get only the range from this run.
        Inizio = 0
        Fine = 0
        ' Each check sets Errore, moves the focus to the field at fault and leaves before anything
        ' is posted. A date must also be text that IsDate accepts.
        If IsNt(Descrizione.Text) Then Errore = True : Descrizione.Focus() : Exit Sub
        If IsNt(Data.Text) Or IsDate(Data.Text) = False Then Errore = True : MsgBox(S_WrongDate) : Data.Focus() : Exit Sub
        If IsNt(DataReg.Text) Or IsDate(DataReg.Text) = False Then Errore = True : MsgBox(S_WrongDate) : DataReg.Focus() : Exit Sub

        ' From here on, a statement that fails is skipped and execution goes on with the next one.
        On Error Resume Next
        ' DateAperte checks the date for every ticked project before the check below, so one
        ' project with a closed date stops the whole run.
        If Not DateAperte() Then Exit Sub
        Ridimensiona()
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        ' PosDgv1 is zeroed first, so if reading CurrentRow fails on the next line, it stays 0.
        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index
        Id_Progetto = 10000001

        ' DataReg.Text is passed as both bounds, so one day is checked against the project just
        ' set and Id_SedeGlobale.
        If ControllaDate(DataReg.Text, DataReg.Text, Id_Progetto, Id_SedeGlobale) = False Then
            MsgBox(S_WrongDate)
            DataReg.Focus()
        Else
            DataGrid1.Rows(0).Selected = True
            ProgressBar1.Visible = True
            ' An empty result closes the recordsets and resets the entry fields without posting
            ' anything.
            sql = "select * from " & NomeTabella & " where not spunta = 0"
            rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd0.EOF Then
                Close_rrcd()
                Prepara_inserimento()
            Else
                Do While Not rrcd0.EOF
                    ' Nets are withdrawals minus deposits. For example, importoprelievi 500 and
                    ' importodepositi 200 give importo 300. Euro follows the same rule, and
                    ' DValuta is AValuta minus DValuta.
                    importo = rrcd0.Fields("importoprelievi").Value - rrcd0.Fields("importodepositi").Value
                    Euro = rrcd0.Fields("europrelievi").Value - rrcd0.Fields("eurodepositi").Value
                    DValuta = rrcd0.Fields("AValuta").Value - rrcd0.Fields("DValuta").Value
                    ' Nr_Rec is reset for each row, so Nr_RecordT shows the value left by the last
                    ' call.
                    Nr_Rec = 0
                    ' Estingui closes rrcd4 when it is done, so it is opened for each row.
                    Tbloutput1 = "select * from partitadoppia where idtransazione =0"
                    rrcd4.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    ' The control values are wrapped in parentheses, which in VB passes a copy, so
                    ' the callee can never write back into the text boxes or the check box.
                    ' Nr_Rec, Inizio and Fine are passed bare so their values can come back.
                    Estingui(1, 1, importo, Euro, DValuta, (Data.Text), (DataReg.Text), (Descrizione.Text), Name, Nr_Rec, (Check2.CheckState), Inizio, Fine)
                    Nr_RecordT.Text = Nr_Rec
                    ' The bar wraps instead of reaching Maximum. For example, with Maximum 100 and
                    ' step 30 it shows 30, 60 and 90, then 90 + 30 = 120 is not below 100, so it
                    ' goes back to 0.
                    If PosizioneBarra + PassiBarra < ProgressBar1.Maximum Then
                        PosizioneBarra += PassiBarra
                    Else
                        PosizioneBarra = 0
                    End If
                    ProgressBar1.Value = PosizioneBarra
                    rrcd0.MoveNext()
                Loop
                Close_rrcd()
                ' The series update runs once, after all rows, with the final Inizio and Fine.
                P_AggiornaLocoSerie(Inizio, Fine, Id_SedeGlobale)
                Sede_Passaggio = 0
                MsgBox(S_InfoRegTra & Inizio & S_InfoAnd & Fine)
                ProgressBar1.Visible = False
                Prepara_inserimento()
                ' The layout is redone before CaricaChiusure rebuilds the list from the data just
                ' posted.
                Ridimensiona()
                CaricaChiusure()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves each ticked balance with a euro amount into euro (currency 1001), keeping its project
    ''' and sites (ChiudiAEuro), as the twin's Command2 does.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        If IsNt(Descrizione.Text) Then Errore = True : Descrizione.Focus() : Exit Sub
        If IsNt(Data.Text) Or IsDate(Data.Text) = False Then Errore = True : MsgBox(S_WrongDate) : Data.Focus() : Exit Sub
        If IsNt(DataReg.Text) Or IsDate(DataReg.Text) = False Then Errore = True : MsgBox(S_WrongDate) : DataReg.Focus() : Exit Sub
        On Error Resume Next
        If Not DateAperte() Then Exit Sub
        Ridimensiona()
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index
        Id_Progetto = 10000001

        If ControllaDate(DataReg.Text, DataReg.Text, Id_Progetto, Id_SedeGlobale) = False Then
            MsgBox(S_WrongDate)
            DataReg.Focus()
        Else
            DataGrid1.Rows(0).Selected = True
            ' Both flags are set before the loop, so every row uses the same answer. SalvaSC is
            ' always True, and SalvaSA becomes True only on a Yes.
            SalvaSC = True
            SalvaSA = False
            ITA = "Conservo la sede Amministrativa?"
            ENG = "Should I keep Competence office?"
            ESP = "Debo mantener Competencia oficina? "
            POR = "Devo manter Competência escritório? "
            FRA = "Gardez Bureau compétence?"
            If MsgBox(S_Ask, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then SalvaSA = True
            ProgressBar1.Visible = True
            sql = "select * from " & NomeTabella & " where not spunta = 0"
            rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd0.EOF Then
                Close_rrcd()
                Prepara_inserimento()
            Else
                Do While Not rrcd0.EOF
                    importo = rrcd0.Fields("importoprelievi").Value - rrcd0.Fields("importodepositi").Value
                    Euro = rrcd0.Fields("europrelievi").Value - rrcd0.Fields("eurodepositi").Value
                    DValuta = rrcd0.Fields("AValuta").Value - rrcd0.Fields("DValuta").Value
                    Nr_Rec = 0
                    ' Rows with a zero euro net post nothing but still advance the progress bar.
                    If Euro <> 0 Then
                        ' ChiudiAEuro closes rrcd4 when it is done, so it is opened for each row.
                        Tbloutput1 = "select * from partitadoppia where idtransazione =0"
                        rrcd4.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                        ' The two sites are read from the current ticked row, so each posting
                        ' keeps that row's own sites.
                        ChiudiAEuro((rrcd0.Fields("IdSedeCompetenza").Value), (rrcd0.Fields("IdSedeAmm").Value), 1001, importo, Euro, DValuta, _
                                    (Data.Text), (DataReg.Text), (Descrizione.Text), Name, Nr_Rec, (Check2.CheckState), Inizio, Fine)
                        Nr_RecordT.Text = Nr_Rec
                    End If
                    If PosizioneBarra + PassiBarra < ProgressBar1.Maximum Then
                        PosizioneBarra += PassiBarra
                    Else
                        PosizioneBarra = 0
                    End If
                    ProgressBar1.Value = PosizioneBarra
                    rrcd0.MoveNext()
                Loop
                Close_rrcd()
                P_AggiornaLocoSerie(Inizio, Fine, Id_SedeGlobale)
                ' Only this handler calls CreaQueryBilanci after the series update, and it shows
                ' no range message.
                CreaQueryBilanci()
                Sede_Passaggio = 0
                ProgressBar1.Visible = False
                Prepara_inserimento()
                Ridimensiona()
                CaricaChiusure()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Extinguishes each ticked balance of a project other than the NGO's to the NGO project,
    ''' keeping its competence and administrative sites (Estingui), as the twin's Command3 does.
    ''' </summary>
    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        ' These hold the current row's sites, read before the project test so Estingui gets the
        ' row's own values.
        Dim Id_sedeCompetenza As Double
        Dim Id_SedeAmm As Double

        If MsgBox(S_Sicuro, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
        Inizio = 0
        Fine = 0
        If IsNt(Descrizione.Text) Then Errore = True : Descrizione.Focus() : Exit Sub
        If IsNt(Data.Text) Or IsDate(Data.Text) = False Then Errore = True : MsgBox(S_WrongDate) : Data.Focus() : Exit Sub
        If IsNt(DataReg.Text) Or IsDate(DataReg.Text) = False Then Errore = True : MsgBox(S_WrongDate) : DataReg.Focus() : Exit Sub

        On Error Resume Next
        If Not DateAperte() Then Exit Sub
        Ridimensiona()
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index
        Id_Progetto = 10000001
        ' Here the dates go through CDate and the site passed is 0. On failure the handler exits
        ' at once instead of using an Else branch.
        If ControllaDate(CDate(DataReg.Text), CDate(DataReg.Text), Id_Progetto, 0) = False Then
            MsgBox(S_WrongDate)
            DataReg.Focus() : Exit Sub
        End If

        DataGrid1.Rows(0).Selected = True
        ProgressBar1.Visible = True
        sql = "select * from " & NomeTabella & " where not spunta = 0"
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd0.EOF Then
            Close_rrcd()
            Prepara_inserimento() : Exit Sub
        End If

        Do While Not rrcd0.EOF
            importo = rrcd0.Fields("importoprelievi").Value - rrcd0.Fields("importodepositi").Value
            Euro = rrcd0.Fields("europrelievi").Value - rrcd0.Fields("eurodepositi").Value
            DValuta = rrcd0.Fields("AValuta").Value - rrcd0.Fields("DValuta").Value
            Id_sedeCompetenza = rrcd0.Fields("IdSedeCompetenza").Value
            Id_SedeAmm = rrcd0.Fields("IdSedeAmm").Value
            Nr_Rec = 0
            ' Rows already on project 10000001 are skipped, but they still move the bar and the
            ' cursor.
            If Not rrcd0.Fields("idprogettorendiconto").Value = 10000001 Then
                ' Estingui closes rrcd4 when it is done, so it is opened for each row.
                Tbloutput1 = "select * from partitadoppia where idtransazione =0"
                rrcd4.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                Estingui(Id_sedeCompetenza, Id_SedeAmm, importo, Euro, DValuta, (Data.Text), (DataReg.Text), (Descrizione.Text), Name, Nr_Rec, (Check2.CheckState), Inizio, Fine)
                Nr_RecordT.Text = Nr_Rec
            End If
            If PosizioneBarra + PassiBarra < ProgressBar1.Maximum Then
                PosizioneBarra += PassiBarra
            Else
                PosizioneBarra = 0
            End If
            ProgressBar1.Value = PosizioneBarra
            rrcd0.MoveNext()
        Loop
        Close_rrcd()
        P_AggiornaLocoSerie(Inizio, Fine, Id_SedeGlobale)
        MsgBox(S_InfoRegTra & Inizio & S_InfoAnd & Fine)
        Sede_Passaggio = 0
        ProgressBar1.Visible = False
        Prepara_inserimento()
        Ridimensiona()
        CaricaChiusure()
    End Sub

    ''' <summary>
    ''' Whether the registration date is open for the project of every ticked balance, as each
    ''' button checks before it posts; else it names the project and sends the focus to the date.
    ''' </summary>
    Private Function DateAperte() As Boolean
        With rrcd3
            ' The rows come from the query text in StringaExportDataGrid1. The recordset is closed
            ' on both exits, so the next call can open rrcd3 again.
            .Open(StringaExportDataGrid1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Do While .EOF = False
                C_ProgettoTemp = .Fields("idprogettorendiconto").Value
                ' Only rows whose Spunta reads -1, the value VB gives True, are checked. Each is
                ' checked with the registration date as both bounds and site 0.
                If .Fields("Spunta").Value = -1 And ControllaDate(CDate(DataReg.Text), CDate(DataReg.Text), C_ProgettoTemp, 0) = False Then
                    ' The project's short title is read from Progetti by id and appended, so the
                    ' message names the project that blocks the run.
                    MsgBox(S_WrongDate & " " & CaricaValore("Progetti", "titolobreve", "id", C_ProgettoTemp))
                    DataReg.Focus() : .Close() : Return False
                End If
                .MoveNext()
            Loop
            .Close()
        End With
        Return True
    End Function
End Class
