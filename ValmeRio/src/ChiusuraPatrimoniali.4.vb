' Closes out the rows ticked in a work table by posting each row's net amounts as accounting
' entries. The three command handlers run the same sequence. First they check the registration
' date against each ticked row's project from the grid query and then against a fixed project.
' Next they read the ticked rows of NomeTabella into rrcd0 and pass each row's differences to
' ChiudiAEco or ChiudiAEuro, which share rrcd4 and the Inizio/Fine range. Finally they hand that
' range to P_AggiornaLocoSerie, empty the table through Prepara_inserimento and reload it with
' CaricaChiusure.
Imports ADODB

Partial Friend Class ChiusuraPatrimoniali
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Project picker. Its committed selection sets C_Progetto, which Command10 and Command9 pass
    ''' to ChiudiAEco, and its text is refilled from that id.
    ''' </summary>
    Public WithEvents DcProgettoL As System.Windows.Forms.ComboBox


    ''' <summary>
    ''' Resets the form after a run or when nothing was ticked. It empties the work table and
    ''' redisplays the current project, seat and account from their stored ids.
    ''' </summary>
    Private Sub Prepara_inserimento()
        ' A pending error flag leaves the table and the combos as they are.
        If Errore Then
            Exit Sub
        End If
        N_riga = 0
        ' Emptying the whole table means rows just posted are not selected again by the next
        ' click.
        EseguiSqlComm("delete from " & NomeTabella)
        DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
        DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
        ' The account label is built in SQL as the report code, a space, then the account name.
        DataCombo2.Text = CaricaValore("conti", "ContoReport + ' ' + NomeConto", "idconto", C_Conto)
        ' A failure in the focus call is ignored so the reset still counts as complete.
        On Error Resume Next
        DataCombo2.Focus()
    End Sub

    Private Sub Check1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1.Click
        CaricaChiusure()
        ' Totals are computed after the reload so they cover the rows just loaded.
        CalcolaTotali()
        DataReg.Focus()
    End Sub

    ''' <summary>
    ''' Posts every ticked row through ChiudiAEco using that row's own seats and currency and the
    ''' project chosen in DcProgettoL, then reports the registered range.
    ''' </summary>
    Private Sub Command10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command10.Click
        ' rrcdVerifica is the same object as the shared rrcd3, so opening and closing it here
        ' opens and closes rrcd3.
        Dim rrcdVerifica As Recordset

        'Controllo se le date ricadono all'interno dell'esercizio inserito.

        rrcdVerifica = rrcd3
        ' Without a grid query there are no rows to check, so the click does nothing.
        If IsNt(StringaExportDataGrid1) Then Exit Sub
        ' IsDate must pass before any CDate call below, or the conversion would raise an error.
        If IsNt(DataReg.Text) Or IsDate(DataReg.Text) = False Then
            Errore = True
            MsgBox(S_WrongDate)
            DataReg.Focus()
            Exit Sub
        End If
        rrcdVerifica.Open(StringaExportDataGrid1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' Any checked row that fails the date check stops the whole run before anything is posted.
        ' Each ticked row is checked against its own project, C_ProgettoTemp, which the message names.
        Do Until rrcdVerifica.EOF = True

            C_ProgettoTemp = rrcdVerifica.Fields("idprogettorendiconto").Value

            ' And does not short-circuit, so ControllaDate runs for every row, ticked or not. Only
            ' a row whose Spunta is -1 can stop the run.
            If rrcdVerifica.Fields("Spunta").Value = -1 And ControllaDate(CDate(DataReg.Text), CDate(DataReg.Text), C_ProgettoTemp, 0) = False Then


                MsgBox(S_WrongDate & " " & CaricaValore("Progetti", "titolobreve", "id", C_ProgettoTemp))
                DataReg.Focus()
                rrcdVerifica.Close()
                Exit Sub

            End If

            rrcdVerifica.MoveNext()

        Loop
        rrcdVerifica.Close()
        rrcdVerifica = Nothing

        ' The confirmation is asked only after every ticked row's project accepted the date.
        If MsgBox(S_Sicuro, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then
            Exit Sub
        End If

        ' An empty description only moves focus, with no message, unlike the date failures.
        If IsNt(Descrizione.Text) Then
            Descrizione.Focus()
            Exit Sub
        ElseIf IsNt(Data.Text) Or IsDate(Data.Text) = False Then
            Errore = True
            MsgBox(S_WrongDate)
            Data.Focus()
            Exit Sub
        ElseIf IsNt(DataReg.Text) Or IsDate(DataReg.Text) = False Then
            Errore = True
            MsgBox(S_WrongDate)
            DataReg.Focus()
            Exit Sub
        End If


        ' From here on, runtime errors, including any raised in the posting calls, skip to the
        ' next statement instead of stopping the handler.
        On Error Resume Next

        On Error Resume Next

        Ridimensiona()

        If IsNt(DataGrid1.Rows.Count) Then Exit Sub

        On Error Resume Next

        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        ' CurrentRow can be Nothing. In that case the error is skipped and PosDgv1 keeps the 0 set
        ' just above.
        PosDgv1 = DataGrid1.CurrentRow.Index

        ' This overwrites the global Id_Progetto, so the registration date must also pass
        ' ControllaDate for this fixed project id.
        Id_Progetto = 10000001

        If ControllaDate(CDate(DataReg.Text), CDate(DataReg.Text), Id_Progetto, 0) = False Then
            MsgBox(S_WrongDate)
            DataReg.Focus()
            Exit Sub
        Else
            ProgressBar1.Visible = True
        End If



        ' Any non-zero Spunta counts as ticked here, while the check loop above tests for -1
        ' exactly.
        sql = "select * from " & NomeTabella & " where not spunta = 0"

        Call rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' When no rows are ticked, the recordsets are closed and the table is reset without
        ' posting or any message.
        If rrcd0.EOF = True Then
            Call Close_rrcd()
            Prepara_inserimento()
            Exit Sub
        End If

        ' Both go to ChiudiAEco on every row, and the values they hold after the loop are the
        ' range sent to P_AggiornaLocoSerie and shown to the user.
        Inizio = 0
        Fine = 0

        Do Until rrcd0.EOF = True

            ' Net per row: importoprelievi 500 and importodepositi 200 give importo 300, while a
            ' net deposit gives a negative amount. DValuta takes AValuta minus DValuta.
            importo = rrcd0.Fields("importoprelievi").Value - rrcd0.Fields("importodepositi").Value
            Euro = rrcd0.Fields("europrelievi").Value - rrcd0.Fields("eurodepositi").Value
            DValuta = rrcd0.Fields("AValuta").Value - rrcd0.Fields("DValuta").Value

            ' Reset per row so that Nr_RecordT shows the count for the latest posting only.
            Nr_Rec = 0

            'PartitadoppiaTBloutput
            Tbloutput1 = "select * from partitadoppia where idtransazione =0"
            ' rrcd4 is the shared output recordset for new double-entry rows. It is opened here
            ' before each row's posting call.
            rrcd4.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


            ChiudiAEco(rrcd0.Fields("IdSedeCompetenza").Value, rrcd0.Fields("IdSedeAmm").Value, rrcd0.Fields("IdValuta").Value, importo, Euro, DValuta, _
                    C_Progetto, CDate(Data.Text), CDate(DataReg.Text), Descrizione.Text, Me.Name, Nr_Rec, Check2.CheckState, Inizio, Fine)

            Nr_RecordT.Text = Nr_Rec

            ' The bar cycles rather than measuring progress. With Maximum 100 and PassiBarra 30 it
            ' shows 30, 60 and 90, then 120 is not below 100 so it drops to 0.
            If PosizioneBarra + PassiBarra < ProgressBar1.Maximum Then
                PosizioneBarra = PosizioneBarra + PassiBarra
            Else
                PosizioneBarra = 0
            End If

            ProgressBar1.Value = PosizioneBarra

            rrcd0.MoveNext()


        Loop

        ' The shared recordsets are released before the series update and before
        ' Prepara_inserimento empties the table.
        Call Close_rrcd()
        CreaViewes_14.P_AggiornaLocoSerie(Inizio, Fine, Id_SedeGlobale)
        Sede_Passaggio = 0
        Call MsgBox(S_InfoRegTra & Inizio & S_InfoAnd & Fine)

        ProgressBar1.Visible = False

        ' The table is emptied first, then CaricaChiusure refills the list for the next selection.
        Prepara_inserimento()
        CaricaChiusure()

    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        ' These globals are cleared on close so their values do not carry into the next use of the
        ' form.
        N_transizione = 0
        Sede_Passaggio = 0
        N_riga = 0
        Me.Close()
    End Sub

    Private Sub Command24_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command24.Click
        ' The filter form gets the account only through the global Id_conto, so no account means
        ' nothing opens.
        If IsNt(C_Conto) Then Exit Sub
        Id_conto = C_Conto
        LoadForm("MovimentiFiltri_Pd", False)

    End Sub


    ''' <summary>
    ''' Same checks as Command10, but there is no confirmation and no grid query test. It posts
    ''' through ChiudiAEuro only and shows no final message. rrcd4 is opened once before the loop.
    ''' </summary>
    Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click
        Dim rrcdVerifica As Recordset
        Dim C_SedeCompetenza As Double
        Dim C_Valuta As Double


        'Controllo se le date ricadono all'interno dell'esercizio inserito.

        rrcdVerifica = rrcd3
        If IsNt(DataReg.Text) Or IsDate(DataReg.Text) = False Then
            Errore = True
            MsgBox(S_WrongDate)
            DataReg.Focus()
            Exit Sub
        End If
        ' With StringaExportDataGrid1 empty this open fails and raises, because no error handler
        ' is active yet.
        rrcdVerifica.Open(StringaExportDataGrid1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        Do Until rrcdVerifica.EOF = True
            C_ProgettoTemp = rrcdVerifica.Fields("idprogettorendiconto").Value
            If rrcdVerifica.Fields("Spunta").Value = -1 And ControllaDate(CDate(DataReg.Text), CDate(DataReg.Text), C_ProgettoTemp, 0) = False Then
                MsgBox(S_WrongDate & " " & CaricaValore("Progetti", "titolobreve", "id", C_ProgettoTemp))
                DataReg.Focus()
                rrcdVerifica.Close()
                Exit Sub
            End If

            rrcdVerifica.MoveNext()
        Loop
        rrcdVerifica.Close()
        rrcdVerifica = Nothing


        If IsNt(Descrizione.Text) Then
            Descrizione.Focus()
            Exit Sub

        ElseIf IsNt(Data.Text) Or IsDate(Data.Text) = False Then
            Errore = True
            MsgBox(S_WrongDate)
            Data.Focus()
            Exit Sub


        ElseIf IsNt(DataReg.Text) Or IsDate(DataReg.Text) = False Then
            Errore = True
            MsgBox(S_WrongDate)
            DataReg.Focus()
            Exit Sub

        End If


        If IsNt(Data.Text) Or IsDate(Data.Text) = False Then
            Errore = True
            MsgBox(S_WrongDate)
            Data.Focus()
            Exit Sub

        ElseIf IsNt(DataReg.Text) Or IsDate(DataReg.Text) = False Then
            Errore = True
            MsgBox(S_WrongDate)
            DataReg.Focus()
            Exit Sub
        End If


        On Error Resume Next

        On Error Resume Next


        Ridimensiona()

        If IsNt(DataGrid1.Rows.Count) Then Exit Sub

        On Error Resume Next

        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index

        Id_Progetto = 10000001

        If ControllaDate(CDate(DataReg.Text), CDate(DataReg.Text), Id_Progetto, 0) = False Then
            MsgBox(S_WrongDate)
            DataReg.Focus()
            Exit Sub
        Else
            ' SalvaSC and SalvaSA are set here, on this path only, just before posting starts.
            SalvaSC = True
            SalvaSA = False

            ProgressBar1.Visible = True
        End If


        sql = "select * from " & NomeTabella & " where not spunta = 0"

        Call rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' rrcd4 is opened once for the whole loop, and only when there is at least one ticked row.
        If rrcd0.EOF = True Then
            Call Close_rrcd()
            Prepara_inserimento()
            Exit Sub
        Else
            'PartitadoppiaTBloutput
            Tbloutput1 = "select * from partitadoppia where idtransazione =0"
            rrcd4.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        End If

        Inizio = 0
        Fine = 0

        Do Until rrcd0.EOF = True

            importo = rrcd0.Fields("importoprelievi").Value - rrcd0.Fields("importodepositi").Value
            Euro = rrcd0.Fields("europrelievi").Value - rrcd0.Fields("eurodepositi").Value
            DValuta = rrcd0.Fields("AValuta").Value - rrcd0.Fields("DValuta").Value

            Nr_Rec = 0

            ' A row posts only with a non-zero Euro difference and different seats. For example,
            ' Euro 0, or seats 3 and 3, skip the row, though the progress bar still advances.
            If Euro <> 0 AndAlso Not (rrcd0.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeAmm").Value) Then

                'Causale Scarto

                C_SedeCompetenza = rrcd0.Fields("IdSedeCompetenza").Value
                C_Valuta = rrcd0.Fields("IdValuta").Value

                ' Both seat arguments receive the competence seat, and no project is passed.
                ChiudiAEuro(C_SedeCompetenza, C_SedeCompetenza, C_Valuta, importo, Euro, DValuta, _
                CDate(Data.Text), CDate(DataReg.Text), Descrizione.Text, Me.Name, Nr_Rec, Check2.CheckState, Inizio, Fine)

                ' Nr_RecordT changes only for rows that were actually posted.
                Nr_RecordT.Text = Nr_Rec

            End If


            If PosizioneBarra + PassiBarra < ProgressBar1.Maximum Then
                PosizioneBarra = PosizioneBarra + PassiBarra
            Else
                PosizioneBarra = 0
            End If

            ProgressBar1.Value = PosizioneBarra

            rrcd0.MoveNext()


        Loop

        Call Close_rrcd()
        CreaViewes_14.P_AggiornaLocoSerie(Inizio, Fine, Id_SedeGlobale)
        Sede_Passaggio = 0
        ProgressBar1.Visible = False
        Prepara_inserimento()
        CaricaChiusure()

    End Sub


    ''' <summary>
    ''' Same checks and flow as Command10, except that every row posts with the fixed seats 1 and 1
    ''' and currency 1001 instead of the row's own values. rrcd4 opens once before the loop.
    ''' </summary>
    Private Sub Command9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command9.Click
        Dim rrcdVerifica As Recordset


        'Controllo se le date ricadono all'interno dell'esercizio inserito.

        rrcdVerifica = rrcd3
        If IsNt(DataReg.Text) Or IsDate(DataReg.Text) = False Then
            Errore = True
            MsgBox(S_WrongDate)
            DataReg.Focus()
            Exit Sub
        End If
        rrcdVerifica.Open(StringaExportDataGrid1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        Do Until rrcdVerifica.EOF = True
            C_ProgettoTemp = rrcdVerifica.Fields("idprogettorendiconto").Value
            If rrcdVerifica.Fields("Spunta").Value = -1 And ControllaDate(CDate(DataReg.Text), CDate(DataReg.Text), C_ProgettoTemp, 0) = False Then
                MsgBox(S_WrongDate & " " & CaricaValore("Progetti", "titolobreve", "id", C_ProgettoTemp))
                DataReg.Focus()
                rrcdVerifica.Close()
                Exit Sub
            End If

            rrcdVerifica.MoveNext()
        Loop
        rrcdVerifica.Close()
        rrcdVerifica = Nothing

        If MsgBox(S_Sicuro, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then
            Exit Sub
        End If


        If IsNt(Descrizione.Text) Then
            Descrizione.Focus()
            Exit Sub
        ElseIf IsNt(Data.Text) Or IsDate(Data.Text) = False Then
            Errore = True
            MsgBox(S_WrongDate)
            Data.Focus()
            Exit Sub
        ElseIf IsNt(DataReg.Text) Or IsDate(DataReg.Text) = False Then
            Errore = True
            MsgBox(S_WrongDate)
            DataReg.Focus()
            Exit Sub
        End If


        On Error Resume Next

        On Error Resume Next

        Ridimensiona()

        If IsNt(DataGrid1.Rows.Count) Then Exit Sub

        On Error Resume Next

        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index

        Id_Progetto = 10000001


        If ControllaDate(CDate(DataReg.Text), CDate(DataReg.Text), Id_Progetto, 0) = False Then
            MsgBox(S_WrongDate)
            DataReg.Focus()
            Exit Sub
        Else
            ProgressBar1.Visible = True
        End If


        sql = "select * from " & NomeTabella & " where not spunta = 0"

        Call rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd0.EOF = True Then
            Call Close_rrcd()
            Prepara_inserimento()
            Exit Sub
        End If

        Inizio = 0
        Fine = 0

        'PartitadoppiaTBloutput
        Tbloutput1 = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        Do Until rrcd0.EOF = True

            importo = rrcd0.Fields("importoprelievi").Value - rrcd0.Fields("importodepositi").Value
            Euro = rrcd0.Fields("europrelievi").Value - rrcd0.Fields("eurodepositi").Value
            DValuta = rrcd0.Fields("AValuta").Value - rrcd0.Fields("DValuta").Value


            ' Nr_Rec is not reset before this call and Nr_RecordT is not updated, so Nr_Rec
            ' carries its value from one row to the next.
            ChiudiAEco(1, 1, 1001, importo, Euro, DValuta, C_Progetto, _
                    CDate(Data.Text), CDate(DataReg.Text), Descrizione.Text, Me.Name, Nr_Rec, Check2.CheckState, Inizio, Fine)


            If PosizioneBarra + PassiBarra < ProgressBar1.Maximum Then
                PosizioneBarra = PosizioneBarra + PassiBarra
            Else
                PosizioneBarra = 0
            End If

            ProgressBar1.Value = PosizioneBarra

            rrcd0.MoveNext()


        Loop

        Call Close_rrcd()
        CreaViewes_14.P_AggiornaLocoSerie(Inizio, Fine, Id_SedeGlobale)
        Sede_Passaggio = 0
        Call MsgBox(S_InfoRegTra & Inizio & S_InfoAnd & Fine)

        ProgressBar1.Visible = False

        Prepara_inserimento()
        CaricaChiusure()

    End Sub


    Private Sub DcProgettoL_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgettoL.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' Enter (code 13) moves on to the seat combo.
        If KeyAscii = 13 Then
            DCSede.Focus()
        End If

    End Sub

    Private Sub DcProgettoL_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcProgettoL.SelectionChangeCommitted
        ' With no selected item, C_Progetto keeps its previous value.
        If DcProgettoL.SelectedValue Is Nothing Then Exit Sub

        ' The project is stored even if the date check below fails, so it is already in use when
        ' the date is fixed.
        C_Progetto = DcProgettoL.SelectedValue
        DcProgettoL.Text = DcProgettoL.GetItemText(DcProgettoL.SelectedItem)

        ' A missing date sends focus to Data instead of moving on to the seat.
        If IsNt(Data.Text) Then

            MsgBox(S_WrongDate)
            Data.Focus()

        Else

            Me.Cursor = System.Windows.Forms.Cursors.Default
            DCSede.Focus()
        End If

    End Sub

    Private Sub DcProgettoL_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgettoL.Enter
        ' An empty project id becomes 0 before the lookup, so CaricaValore always receives a
        ' number.
        If IsNt(C_Progetto) Then
            C_Progetto = 0
        End If
        DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
        With DcProgettoL
            ' Selecting all the text makes the next keystroke replace the shown title.
            .Select(0, Len(.Text))
        End With
    End Sub

End Class
