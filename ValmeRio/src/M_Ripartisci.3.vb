' Event handlers of a form that splits a transaction walk the user through project, administrative
' site, account, contact and two dates, storing each choice in shared fields such as
' C_ProgettoRendiconto, C_SedeAmm, C_Conto and C_Contatto before moving focus to the next control.
' Choosing an account reads its Conti row through the shared recordset rrcd0 on the connection cn,
' then fills the budget and spent fields. Command13 rebuilds the table RiepilogoRipartizioni on
' cn_temp from the split rows of the transaction in N_transizioneRipartita and opens a report on
' it, while Command2 saves through Aggiorna. Because rrcd0 is shared across handlers, each handler
' closes it before another handler opens it.
Option Strict Off
Option Explicit On

Imports ADODB

Partial Friend Class M_Ripartisci
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs when the user commits an account in DcBItem; it loads the account's linked data and
    ''' sends focus to the contact combo or to the description.
    ''' </summary>
    Private Sub DCBItem_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DcBItem.SelectionChangeCommitted


        If DcBItem.SelectedValue Is Nothing Then Exit Sub

        C_Conto = DcBItem.SelectedValue
        ' Shows the display text of the chosen item rather than its key value.
        DcBItem.Text = DcBItem.GetItemText(DcBItem.SelectedItem)

        If IsNt(C_Conto) Then DcBItem.Focus() : Exit Sub

        ' C_IdGruppo is set here, and DCBItem_KeyPress needs it before it moves focus on.
        C_IdGruppo = Conto_Collegato(C_Conto)
        C_Progetto = Progetto_Collegato(C_Conto)


        ' C_Conto is joined straight into the SQL, so it must hold a numeric idconto, and the
        ' account row is expected to exist for MoveFirst.
        sql = "select * from Conti where idconto = " & C_Conto
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rrcd0.MoveFirst()

        ' Resetting to 0 first keeps an earlier account's budget from staying on screen when the
        ' new account is not in mastro 4.
        S_budget.Text = 0

        ' Only accounts whose Idmastro is 4 show a budget, formatted to two decimals, for example
        ' 1234.5 becomes 1,234.50 under the current culture.
        If rrcd0.Fields("Idmastro").Value = 4 Then S_budget.Text = FormatNumber(Valore_budget(C_Progetto, C_Conto), 2)

        Saldo1.Text = Speso_budget(0, C_Conto, C_Progetto, 0, 0)
        ' rrcd0 is closed before Carica_Badge runs, so the shared recordset is free again.
        rrcd0.Close()

        If Not IsNt(C_Conto) Then
            ' Accounts for which F_UsaBadge is true enable and load the contact combo; the others
            ' skip straight to the description.
            If F_UsaBadge(C_Conto) Then
                DataCombo2.Enabled = True
                Carica_Badge()

                DataCombo2.Focus()
            Else
                DescrMovimento.Focus()
            End If
        End If


    End Sub
    Private Sub DCBItem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcBItem.Enter
        ' A failed lookup is ignored and leaves the current text in place.
        On Error Resume Next
        If Not IsNt(C_Conto) Then
            ' Rebuilds the label from nomeconto and ContoReport joined by a space, so the box
            ' shows the full account text on entry.
            DcBItem.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_Conto)
        Else
            DcBItem.Text = ""

        End If
        ' Selecting the whole text lets typing replace it.
        DcBItem.Select(0, Len(DcBItem.Text))

    End Sub
    Private Sub DCBItem_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcBItem.KeyPress

        ' Enter (13) and Tab (9) both confirm; setting Handled stops the key from reaching the
        ' combo.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True

            If IsNt(C_Conto) Then Exit Sub

            sql = "select * from Conti where idconto = "
            sql = sql & C_Conto
            rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            rrcd0.MoveFirst()

            ' Overwrites C_Progetto with the account's own idprogetto, replacing the value that
            ' Progetto_Collegato gave at selection time.
            C_Progetto = rrcd0.Fields("idprogetto").Value

            Call Close_rrcd()
            ' Unlike the selection handler, this one also requires C_IdGruppo, which is filled
            ' when an account is selected, so pressing Enter before any selection does not move
            ' focus on.
            If Not IsNt(C_Conto) And Not IsNt(C_IdGruppo) Then

                If F_UsaBadge(C_Conto) Then
                    DataCombo2.Enabled = True
                    Carica_Badge()

                    DataCombo2.Focus()
                Else
                    DescrMovimento.Focus()
                End If

            End If

        End If
    End Sub

    Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcProgetto.SelectionChangeCommitted

        If DcProgetto.SelectedValue Is Nothing Then Exit Sub

        C_ProgettoRendiconto = DcProgetto.SelectedValue
        DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)


        ' Project ids above 10000001 take their site from Sede_progetto; for example 10000002
        ' follows this branch, while 10000001 or less falls back to C_SedeCompetenzaOrigine.
        If Not IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then

            C_SedeC = Sede_progetto(C_ProgettoRendiconto)

            ' An unset administrative site defaults to the origin one; this branch always rewrites
            ' ComboSedeAmm, while the else branch rewrites it only when the default is applied.
            If IsNt(C_SedeAmm) And Not IsNt(C_sedeAmmOrigine) Then C_SedeAmm = C_sedeAmmOrigine
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
            ' The account list is reloaded after every project change, so it matches the new
            ' project and site.
            CaricaConti()
            ComboSede.Focus()

        Else
            C_SedeC = C_SedeCompetenzaOrigine

            If IsNt(C_SedeAmm) And Not IsNt(C_sedeAmmOrigine) Then
                C_SedeAmm = C_sedeAmmOrigine
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            End If

            If Not IsNt(C_SedeC) Then
                ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
            End If
            CaricaConti()
            ComboSede.Focus()


        End If
    End Sub

    Private Sub ComboSedeAmm_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted

        If ComboSedeAmm.SelectedValue Is Nothing Then Exit Sub

        ' The combo's value is kept as the administrative site id, and focus moves to the account
        ' only once it is set.
        C_SedeAmm = ComboSedeAmm.SelectedValue
        ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)

        If Not IsNt(C_SedeAmm) Then DcBItem.Focus()


    End Sub

    Private Sub ComboSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm.Enter

        ' A project must be chosen first, so entering this combo without one sends focus back to
        ' DcProgetto.
        If IsNt(C_ProgettoRendiconto) Then
            DcProgetto.Focus()
            Exit Sub
        End If

        ' Applies the same origin-site default as the project handler, so the site shown here
        ' matches C_SedeAmm.
        If IsNt(C_SedeAmm) And Not IsNt(C_sedeAmmOrigine) Then C_SedeAmm = C_sedeAmmOrigine


        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

        ComboSedeAmm.Select(0, Len(ComboSedeAmm.Text))


    End Sub
    Private Sub ComboSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm.KeyPress

        ' Enter or Tab moves on to the account box without reading the text, so the site in effect
        ' is the last committed selection.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True


            If Not IsNt(C_SedeAmm) Then DcBItem.Focus()

        End If
    End Sub

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        ' Closes without calling Aggiorna, so nothing is saved.
        Me.Close()
    End Sub

    Private Sub Command13_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command13.Click

        Me.Cursor = Cursors.AppStarting
        ' Without a split transaction there is nothing to summarize, so the cursor is restored
        ' before the handler leaves.
        If IsNt(N_transizioneRipartita) Then Me.Cursor = Cursors.Default : Exit Sub

        ' Up to the summary query, errors are ignored. The drop on a table that does not exist yet, and the
        ' adds of columns the create already made, do not stop the run.
        On Error Resume Next

        ' Must run before the table commands and before rrcd1 opens on cn_temp.
        Call Apri_SCTemp()

        ' Dropping and then recreating the table gives each run an empty table, so rows from
        ' earlier runs do not build up.
        sql = " drop TABLE RiepilogoRipartizioni"
        EseguiSqlCommTmp(sql)

        sql = " CREATE TABLE RiepilogoRipartizioni"
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " IDAutonumber int not NULL identity(1,1),"
        sql = sql & vbCrLf & " idtransazione int NULL,"
        sql = sql & vbCrLf & " NumeroTransazione int NULL,"
        sql = sql & vbCrLf & " IdSede int NULL,"
        sql = sql & vbCrLf & " NumeroTransazioneOrigine int NULL,"
        sql = sql & vbCrLf & " IdSedeOrigine int NULL,"
        sql = sql & vbCrLf & " IdConto int NULL,"
        sql = sql & vbCrLf & " Importo Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " DataTransazione smalldatetime NULL,"
        sql = sql & vbCrLf & " Descrizione nvarchar(100) NULL"
        sql = sql & vbCrLf & " )"

        Call EseguiSqlCommTmp(sql)

        sql = " alter TABLE RiepilogoRipartizioni"
        sql = sql & vbCrLf & " add idtransazione int NULL"

        Call EseguiSqlCommTmp(sql)

        sql = " alter TABLE RiepilogoRipartizioni"
        sql = sql & vbCrLf & " add Descrizione nvarchar(100) NULL"

        Call EseguiSqlCommTmp(sql)

        ' From here on, any error jumps to Errore_Riepilogo, which reports it and closes the
        ' recordsets.
        On Error GoTo Errore_Riepilogo

        sql = "SELECT "
        sql = sql & vbCrLf & " partitadoppia.Description,"
        ' Each group's amount is deposits minus withdrawals; for example, rows of 100/30 and 0/20
        ' in one group give 50.
        sql = sql & vbCrLf & " SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi) AS Importo,"
        sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.NumeroTransazione, "
        sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.IdSede, "
        sql = sql & vbCrLf & " PartitaDoppia.idtransazione, "
        sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.NumeroTransazioneOrigine,"
        sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.IdSedeOrigine ,"
        sql = sql & vbCrLf & " partitadoppia.dataTransazione, "
        sql = sql & vbCrLf & " conti.idconto, "
        sql = sql & vbCrLf & " conti.IdMastro"

        sql = sql & vbCrLf & " FROM         PartitaDoppiaRipartizioni "
        sql = sql & vbCrLf & " INNER JOIN partitadoppia "
        sql = sql & vbCrLf & " ON PartitaDoppiaRipartizioni.NumeroTransazione = partitadoppia.NumeroTransazione "
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.IdSede = partitadoppia.IdSede "
        sql = sql & vbCrLf & " INNER JOIN conti "
        sql = sql & vbCrLf & " ON partitadoppia.IDConto = conti.IdConto"

        sql = sql & vbCrLf & " GROUP BY partitadoppia.Description, "
        sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.NumeroTransazione, "
        sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.IdSede,"
        sql = sql & vbCrLf & " PartitaDoppia.idtransazione, "
        sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.NumeroTransazioneOrigine, "
        sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.IdSedeOrigine, "
        sql = sql & vbCrLf & " partitadoppia.DataTransazione, "
        sql = sql & vbCrLf & " conti.IdConto,"
        sql = sql & vbCrLf & " conti.IdMastro"

        ' Keeps only the rows of the split transaction and its origin site, and only accounts in
        ' mastro 1 or 4; both ids are joined into the SQL as numbers.
        sql = sql & vbCrLf & " HAVING "
        sql = sql & vbCrLf & " NumeroTransazioneOrigine = " & N_transizioneRipartita
        sql = sql & vbCrLf & " and IdSedeOrigine = " & Sede_PassaggioRipartita
        sql = sql & vbCrLf & " AND (conti.IdMastro = 1 OR conti.IdMastro = 4)"

        ' Opening the table by name on cn_temp gives an updatable recordset, so rows can be added
        ' with AddNew.
        rrcd1.Open("RiepilogoRipartizioni", cn_temp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' Both variables are Double, because one As clause types every name in the list.
        Dim Passo1, Conta1 As Double
        With rrcd0
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not .EOF Then
                ProgressBar1.Visible = True
                ' Moving to the last row first makes RecordCount reliable; with a Maximum of 100
                ' and 8 rows, each row advances the bar by 12.5.
                .MoveLast()
                Passo1 = ProgressBar1.Maximum / .RecordCount
                Conta1 = 0
                .MoveFirst()
            End If
            Do While Not .EOF

                rrcd1.AddNew()
                rrcd1.Fields("idtransazione").Value = .Fields("idtransazione").Value
                rrcd1.Fields("idsede").Value = .Fields("idsede").Value
                ' The column holds 100 characters, but Mid keeps at most the first 60 characters
                ' of the description; a row without one gets an empty description.
                rrcd1.Fields("Descrizione").Value = Mid(.Fields("Description").Value & "", 1, 60)
                rrcd1.Fields("numerotransazione").Value = .Fields("numerotransazione").Value
                rrcd1.Fields("Numerotransazioneorigine").Value = .Fields("Numerotransazioneorigine").Value
                rrcd1.Fields("idsedeorigine").Value = .Fields("idsedeorigine").Value
                rrcd1.Fields("idconto").Value = .Fields("idconto").Value
                ' Importo is the summed amount of the group, not a single row's value.
                rrcd1.Fields("Importo").Value = .Fields("Importo").Value
                rrcd1.Fields("dataTransazione").Value = .Fields("dataTransazione").Value
                rrcd1.Update()


                ' Wraps back to zero when the next step would pass Maximum, so Value stays in
                ' range; in the 8-row example the eighth row lands exactly on 100 without
                ' wrapping.
                If Conta1 + Passo1 > ProgressBar1.Maximum Then Conta1 = 0
                Conta1 = Conta1 + Passo1
                ProgressBar1.Value = Conta1

                .MoveNext()

            Loop
            .Close()
        End With
        rrcd1.Close()

        ' Errors while the report opens are ignored; the table is already filled at this point.
        On Error Resume Next

        Me.Cursor = Cursors.AppStarting
        Call AccessReport(Percorso_db, "RiepilogoRipartizioni", 2)

        Me.Cursor = Cursors.Default


        Me.Cursor = Cursors.Default
        Exit Sub

Errore_Riepilogo:
        Me.Cursor = Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Critical)
        On Error Resume Next
        ' Each cleanup step runs under Resume Next, because the error may have come before a
        ' recordset was opened or an AddNew was started.
        rrcd1.CancelUpdate()
        rrcd1.Close()
        rrcd0.Close()

    End Sub

    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click

        ' Saving goes ahead only when PropOrigine has a value; the empty branch is that path.
        If Not IsNt(PropOrigine.Text) Then
        Else
            MsgBox(S_WrongBalance)
            Data.Focus()
            Call Prepara_inserimento()
            ' When isLd returns True for M_RipartisciCor, Ripeti is set so that form can act on
            ' the rejected save.
            If isLd("M_RipartisciCor") Then
                Ripeti = True
            End If
            Exit Sub
        End If


        Me.Cursor = Cursors.AppStarting
        ' Shared recordsets are closed before Aggiorna, so it starts with none of them open.
        Call Close_rrcd()

        Call Aggiorna()
        Me.Cursor = Cursors.Default

        Me.Close()

    End Sub

    ''' <summary>
    ''' Checks the registration date with DataDefinitivaLeggi, then checks it against the report
    ''' date; on a failure it only warns and refocuses, and does not block.
    ''' </summary>
    Private Sub Controlla_data()
        If Not IsNt(Data.Text) Then
            If DataDefinitivaLeggi(CDate(Data.Text)) = False Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                Data.Focus()
            Else
                If Not IsNt(Data_report.Text) Then 'Controllare che la data di registrazione sia uguale o anteriore alla data di transazione
                    If ControllaDate(CDate(Data.Text), CDate(Data_report.Text), C_ProgettoRendiconto, Id_SedeGlobale) = False Then
                        MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                        Data.Focus()
                    Else
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub Data_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data.Enter

        ' An empty registration date defaults to the origin transaction's date.
        If IsNt(Data.Text) Then Data.Text = DataOrigine.Text
        With Data
            .Select(0, Len(.Text))
        End With

    End Sub

    Private Sub Data_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim vTipoData As Boolean
        Dim Messaggio As String
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True

            Messaggio = Data.Text
            ' Formatta_data returns the normalized text in Messaggio and its validity in
            ' vTipoData; only valid text is written back.
            Formatta_data(Messaggio, vTipoData)
            If vTipoData Then

                Data.Text = Messaggio

                ' The same date is passed as both arguments, so this checks the registration date
                ' on its own before the report date exists.
                If ControllaDate(CDate(Data.Text), CDate(Data.Text), C_ProgettoRendiconto, Id_SedeGlobale) = False Then
                    MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                    Data.Focus()
                Else

                    Data_report.Focus()
                End If
            Else
                With Data
                    .Select(0, Len(.Text))
                End With
                Data.Focus()
            End If
        End If
    End Sub


    Private Sub Data_report_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data_report.Enter

        On Error Resume Next

        ' The report date needs a valid registration date first, so focus goes back to Data.
        If Not IsDate(Data.Text) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Data.Focus()
            Exit Sub
        Else

            ' An empty report date starts out equal to the registration date.
            If IsNt(Data_report.Text) And Not IsNt(Data.Text) Then Data_report.Text = Data.Text
            With Data_report
                .Select(0, Len(.Text))
            End With

        End If
    End Sub
    Private Sub Data_report_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data_report.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim vTipoData As Boolean
        Dim Messaggio As String

        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            Messaggio = Data_report.Text
            Formatta_data(Messaggio, vTipoData)
            If vTipoData = False Then
                With Data_report
                    .Select(0, Len(.Text))
                End With
                Data_report.Focus()
            Else
                Data_report.Text = Messaggio
                If ControllaDate(CDate(Data.Text), CDate(Data_report.Text), C_ProgettoRendiconto, Id_SedeGlobale) = False Then
                    MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                    Data_report.Focus()
                    Exit Sub
                End If

                If ControllaDate(CDate(Data.Text), CDate(Data_report.Text), C_ProgettoRendiconto, Id_SedeGlobale) = False Then
                    MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                    Data_report.Focus()
                    Exit Sub
                End If

                ' Beyond the date-order check, the report date must also fall within the project's
                ' validity, which gives the separate S_NonElDate message.
                If DataValiditaProgetto(CDate(Data_report.Text), C_ProgettoRendiconto) = False Then
                    MsgBox(S_NonElDate, MsgBoxStyle.Critical)
                    Data_report.Focus()
                    Exit Sub
                End If

                Perc.Focus()


            End If
        End If
    End Sub


    Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted

        If DataCombo2.SelectedValue Is Nothing Then Exit Sub

        ' The contact is stored first and kept only for accounts where F_UsaBadge is true; for
        ' other accounts it is reset to 0 and the text is cleared.
        C_Contatto = DataCombo2.SelectedValue
        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)


        If Not IsNt(C_Conto) Then
            If F_UsaBadge(C_Conto) Then
                DescrMovimento.Focus()
            Else
                C_Contatto = 0
                DataCombo2.Text = ""
            End If
        End If


    End Sub

    Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter

        If IsNt(C_Conto) Then Exit Sub
        If Not IsNt(C_Conto) Then
            ' For accounts without badges the contact field is skipped and focus goes to the
            ' description.
            If F_UsaBadge(C_Conto) Then
                Carica_Badge()
            Else
                DescrMovimento.Focus()
            End If
        End If

    End Sub

    Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress

        ' Only Enter is handled here, not Tab; every path ends on the description.
        If Asc(e.KeyChar) = 13 Then
            e.Handled = True

            On Error Resume Next
            If Not IsNt(C_Conto) Then
                If F_UsaBadge(C_Conto) = True Then
                    DescrMovimento.Focus()
                    Exit Sub
                End If
            End If
            DescrMovimento.Focus()

        End If

    End Sub

    Private Sub DataGrid1_DoubleClick(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DataGrid1.DoubleClick
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        On Error Resume Next

        ' The scroll position and the current row are recorded before Visualizza, so the grid
        ' position can be restored later.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        ' PosDgv1 is set to 0 first, so if reading CurrentRow fails under Resume Next, the index
        ' stays at 0.
        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index()

        Me.Cursor = Cursors.AppStarting
        Call Visualizza()
        Me.Cursor = Cursors.Default
        ' After a row is loaded, editing restarts from the project choice.
        DcProgetto.Focus()

    End Sub

    Private Sub DataOrigine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataOrigine.Enter
        With DataOrigine
            ' Selecting the whole origin date lets typing replace it.
            .Select(0, Len(.Text))
        End With
    End Sub

End Class
