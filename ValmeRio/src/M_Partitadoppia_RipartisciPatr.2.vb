' Code-behind for a double-entry form that splits an origin amount across a project and its sites.
' Amounts typed into DareOrigine or AvereOrigine are kept one-sided: entering one side zeroes the
' other. Each entry refreshes the percentage of the original total (VisualizzaProporzione) and the
' balance. The project and site combos share C_ProgettoRendiconto, C_SedeC and C_SedeAmm, default
' the administrative site to the project's site, and push focus along project, site,
' administrative site, then Data. Command2 checks dates and a zero balance before Aggiorna and
' clears the per-machine templgg table. Command13 rebuilds a summary table in the temporary
' database and opens a report on it.
Option Strict Off
Option Explicit On
Imports System.IO.File
Imports System.Math
Imports System.Type
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb

Partial Friend Class M_Partitadoppia_RipartisciPatr
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Receives focus once an Avere amount has been entered or forced to zero, ending the amount
    ''' entry for the row.
    ''' </summary>
    Public WithEvents Description As System.Windows.Forms.TextBox
    Public WithEvents Command14 As System.Windows.Forms.Button

    ''' <summary>
    ''' Shows Dare plus Avere as a percentage of TotaleOriginale, with four decimals. For example,
    ''' Dare 250, Avere 0 and total 1000 give 25, shown as 25.0000 in the current number format.
    ''' </summary>
    Private Sub VisualizzaProporzione()
        ' Nothing is shown unless at least one of the two sides holds text.
        If IsNothing.IsNt(DareOrigine.Text) And IsNothing.IsNt(AvereOrigine.Text) Then
            Exit Sub
        End If

        If IsNothing.IsNt(TotaleOriginale.Text) Then
            Exit Sub
        End If

        Dim TotaleAvere As Decimal

        TotaleAvere = DareOrigine.Text

        ' Option Strict is off, so the text boxes are converted implicitly. The + 0 keeps the
        ' expression numeric instead of string concatenation.
        TotaleAvere = TotaleAvere + AvereOrigine.Text + 0

        PropOrigine.Text = (TotaleAvere / (TotaleOriginale.Text + 0)) * 100

        PropOrigine.Text = FormatNumber(PropOrigine.Text, 4)


    End Sub


    ''' <summary>
    ''' Selects the whole value so typing replaces it. When Dare already holds an amount, Avere is
    ''' set to 0.00 and focus skips to Description, so a row never carries both sides.
    ''' </summary>
    Private Sub AvereOrigine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AvereOrigine.Enter
        With AvereOrigine
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With

        If Not IsNothing.IsNt(DareOrigine.Text) Then
            AvereOrigine.Text = FormatNumber(0, 2)
            Description.Focus()
        End If
    End Sub
    Private Sub AvereOrigine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles AvereOrigine.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Only Enter (13) and Tab (9) confirm the amount; any other key passes through unchanged.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            ' A numeric amount is normalised through ControllaVirgola and shown with two decimals,
            ' and Dare is zeroed to keep the row one-sided. Anything else becomes 0.00.
            If IsNumeric(AvereOrigine.Text) And Not IsNothing.IsNt(AvereOrigine.Text) Then
                ImportoConVirgola = AvereOrigine.Text
                ControllaVirgola(ImportoConVirgola)
                AvereOrigine.Text = FormatNumber(ImportoConVirgola, 2)
                DareOrigine.Text = FormatNumber(0, 2)
            Else
                AvereOrigine.Text = FormatNumber(0, 2)
            End If
            Description.Focus()
            ' The proportion and the balance are recomputed only after both sides hold their final
            ' formatted values.
            VisualizzaProporzione()
            Calcola_balance()
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Mirrors the origin Avere into the avere field. Under Resume Next, text that FormatNumber
    ''' cannot convert leaves avere as it was instead of raising.
    ''' </summary>
    Private Sub AvereOrigine_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AvereOrigine.Leave
        On Error Resume Next

        If Not IsNothing.IsNt(AvereOrigine.Text) Then
            avere.Text = FormatNumber(AvereOrigine.Text, 2)
        Else
            avere.Text = FormatNumber(0, 2)

        End If
    End Sub


    Private Sub DcProgetto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Enter
        ' Entering the project combo while ImportoDaRipartire is empty closes the form, so nothing
        ' is split without an amount.
        If IsNothing.IsNt(ImportoDaRipartire) Then
            On Error Resume Next
            Me.Close()

        End If

    End Sub
    Private Sub DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            ' Only project codes above 10000001 look up their site through Funzioni.Sede_progetto.
            ' A found site also becomes the administrative site when none is set yet.
            If Not IsNothing.IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then
                C_SedeC = Funzioni.Sede_progetto(C_ProgettoRendiconto)
                If Not IsNothing.IsNt(C_SedeC) Then
                    If IsNothing.IsNt(C_SedeAmm) And Not IsNothing.IsNt(C_SedeC) Then
                        C_SedeAmm = C_SedeC
                    End If
                Else
                    ComboSede.Text = ""
                End If
            End If
            ' Both combo captions are reloaded from elencosedi by id, whether or not the lookup
            ' ran.
            ComboSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeC)
            ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            ComboSede.Focus()

        End If

    End Sub
    ''' <summary>
    ''' Stores the chosen site id and shows its display text. It defaults the administrative site to
    ''' it when that one is still empty.
    ''' </summary>
    Private Sub ComboSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSede.SelectionChangeCommitted
        If ComboSede.SelectedValue Is Nothing Then Exit Sub
        C_SedeC = ComboSede.SelectedValue
        ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)
        If IsNothing.IsNt(C_SedeAmm) And Not IsNothing.IsNt(C_SedeC) Then
            C_SedeAmm = C_SedeC
        End If
        ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

        ' Funzioni.UsaSedeAmm decides whether the administrative site is asked for or skipped
        ' straight to Data.
        If Funzioni.UsaSedeAmm = True Then
            ComboSedeAmm.Focus()
        Else
            Data.Focus()
        End If
    End Sub
    ''' <summary>
    ''' For projects above 10000001, entering this combo only applies the administrative-site
    ''' default and moves focus on. The site already comes from the project, so the combo is passed
    ''' through.
    ''' </summary>
    Private Sub ComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Enter

        If Not IsNothing.IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then
            If IsNothing.IsNt(C_SedeAmm) And Not IsNothing.IsNt(C_SedeC) Then
                C_SedeAmm = C_SedeC
            End If
            ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

            If Funzioni.UsaSedeAmm = True Then
                ComboSedeAmm.Focus()
            Else
                Data.Focus()

            End If
        End If

    End Sub
    Private Sub ComboSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress

        ' Enter or Tab advances only once a site is set; with no site, focus stays here.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If IsNothing.IsNt(C_SedeAmm) And Not IsNothing.IsNt(C_SedeC) Then
                C_SedeAmm = C_SedeC
            End If
            If Not IsNothing.IsNt(C_SedeC) Then
                ComboSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeC)
                ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

                If Funzioni.UsaSedeAmm = True Then
                    ComboSedeAmm.Focus()
                Else
                    Data.Focus()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same lookup as DcProgetto_KeyPress when a project is picked with the mouse, but focus is
    ''' left where it is.
    ''' </summary>
    Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcProgetto.SelectionChangeCommitted
        If DcProgetto.SelectedValue Is Nothing Then Exit Sub
        C_ProgettoRendiconto = DcProgetto.SelectedValue
        DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)
        If Not IsNothing.IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then
            C_SedeC = Funzioni.Sede_progetto(C_ProgettoRendiconto)

            If Not IsNothing.IsNt(C_SedeC) Then
                If IsNothing.IsNt(C_SedeAmm) And Not IsNothing.IsNt(C_SedeC) Then
                    C_SedeAmm = C_SedeC
                End If

            End If

            ComboSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeC)
            ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

        End If

    End Sub
    ''' <summary>
    ''' Selecting an administrative site stores its id and moves straight to Data.
    ''' </summary>
    Private Sub ComboSedeAmm_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted
        If ComboSedeAmm.SelectedValue Is Nothing Then Exit Sub
        C_SedeAmm = ComboSedeAmm.SelectedValue
        ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)
        If Not IsNothing.IsNt(C_SedeAmm) Then
            Data.Focus()
        End If

    End Sub
    Private Sub ComboSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm.Enter
        ' Without a project, focus is sent back to DcProgetto, so the project is always chosen
        ' before the administrative site.
        If IsNothing.IsNt(C_ProgettoRendiconto) Then
            DcProgetto.Focus()

        Else

            If IsNothing.IsNt(C_SedeAmm) And Not IsNothing.IsNt(C_SedeC) Then
                C_SedeAmm = C_SedeC
            End If
            ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            ' Selects the whole caption so typing replaces it.
            ComboSedeAmm.Select(0, Len(ComboSedeAmm.Text))


        End If
    End Sub
    Private Sub ComboSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            ' Enter or Tab leaves for Data only once an administrative site is set.
            If Not IsNothing.IsNt(C_SedeAmm) Then

                Data.Focus()


            End If
        End If

    End Sub

    ''' <summary>
    ''' Empties this machine's temporary table, whose name is templgg followed by NomePc, and closes
    ''' the shared recordsets before closing the form.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click


        EseguiSqlComm("delete  from templgg" & NomePc)
        Close_rrcd()
        Me.Close()


    End Sub

    ''' <summary>
    ''' Builds RiepilogoRipartizioni from the entries split off the current origin transaction, then
    ''' opens a report on it. It does nothing when N_transizioneRipartita is empty.
    ''' </summary>
    Private Sub Command13_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command13.Click
        Dim Passo As Double
        Dim Rip As Double

        Me.Cursor = Cursors.AppStarting


        If Not IsNothing.IsNt(N_transizioneRipartita) Then


            ' Until the summary query, errors are skipped. A DROP of a table that does not exist, or a CREATE
            ' of one that still does, does not stop the summary.
            On Error Resume Next
            Apri_SCTemp()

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
            EseguiSqlCommTmp(sql)

            ' When the DROP failed and the surviving table lacks these two columns, the ALTERs add
            ' them. On a freshly created table they fail and the error is skipped.
            sql = " alter TABLE RiepilogoRipartizioni"
            sql = sql & vbCrLf & " add idtransazione int NULL"
            EseguiSqlCommTmp(sql)

            sql = " alter TABLE RiepilogoRipartizioni"
            sql = sql & vbCrLf & " add Descrizione nvarchar(100) NULL"
            EseguiSqlCommTmp(sql)

            On Error GoTo ErroreRiepilogo

            ' Sums deposits minus withdrawals per description, transaction, site, date and
            ' account. Split rows are matched to their entries on both NumeroTransazione and
            ' IdSede. The HAVING clause keeps only rows from the current origin transaction and
            ' origin site on accounts whose IdMastro is 1 or 4.
            sql = "SELECT "
            sql = sql & vbCrLf & " partitadoppia.Description,"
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


            sql = sql & vbCrLf & " HAVING "
            sql = sql & vbCrLf & " NumeroTransazioneOrigine = " & N_transizioneRipartita
            sql = sql & vbCrLf & " and IdSedeOrigine = " & Sede_PassaggioRipartita
            sql = sql & vbCrLf & " AND (conti.IdMastro = 1 OR conti.IdMastro = 4)"

            ' The summary table is written through its own recordset on the temporary connection,
            ' while the query reads through cn.
            rrcd1.Open("RiepilogoRipartizioni", cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


            With rrcd0
                .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If Not .EOF Then

                    ProgressBar1.Visible = True
                    ' Moving to the last row before reading RecordCount gives the full count for
                    ' the keyset cursor. For example, Maximum 100 and 8 rows give a step of 12.5.
                    .MoveLast()
                    Passo = ProgressBar1.Maximum / .RecordCount
                    Rip = 0
                    .MoveFirst()
                End If
                ' Each grouped row becomes one summary row. IdMastro is used only for filtering
                ' and is not copied.
                Do While Not .EOF

                    rrcd1.AddNew()

                    rrcd1.Fields("idtransazione").Value = .Fields("idtransazione").Value
                    rrcd1.Fields("idsede").Value = .Fields("idsede").Value


                    rrcd1.Fields("descrizione").Value = .Fields("Description").Value
                    rrcd1.Fields("numerotransazione").Value = .Fields("numerotransazione").Value

                    rrcd1.Fields("Numerotransazioneorigine").Value = .Fields("Numerotransazioneorigine").Value

                    rrcd1.Fields("idsedeorigine").Value = .Fields("idsedeorigine").Value
                    rrcd1.Fields("idconto").Value = .Fields("idconto").Value

                    rrcd1.Fields("Importo").Value = .Fields("Importo").Value

                    rrcd1.Fields("dataTransazione").Value = .Fields("dataTransazione").Value


                    rrcd1.Update()


                    ' Rip restarts from 0 when the next step would pass Maximum, so the value
                    ' given to the progress bar stays within range.
                    If Rip + Passo > ProgressBar1.Maximum Then
                        Rip = 0
                    End If

                    Rip = Rip + Passo

                    ProgressBar1.Value = Rip

                    .MoveNext()
                Loop
                .Close()
            End With
            rrcd1.Close()


            ' Errors from here on are skipped, so a failed report shows no message and only the
            ' cursor is reset.
            On Error Resume Next
            Me.Cursor = Cursors.AppStarting
            AccessReport(Percorso_db, "RiepilogoRipartizioni", 2)
            Me.Cursor = System.Windows.Forms.Cursors.Default

            Me.Cursor = Cursors.Default
        Else
            Me.Cursor = Cursors.Default
            Exit Sub

        End If
        Exit Sub
ErroreRiepilogo:
        ' Both recordsets are released before the message, so the next run can open them again.
        If rrcd0.State <> ADODB.ObjectStateEnum.adStateClosed Then rrcd0.Close()
        ' A failed Update leaves the new row pending, and Close refuses a recordset with a pending edit.
        If rrcd1.State <> ADODB.ObjectStateEnum.adStateClosed Then rrcd1.CancelUpdate() : rrcd1.Close()
        Me.Cursor = Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Critical)
    End Sub

    ''' <summary>
    ''' Saves the split after validation. The origin date and report date are checked against
    ''' project 10000001, then against C_progettoOrigine. A report date outside the project's
    ''' validity period only warns and does not stop the save.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click

        If Funzioni_datadefinitiva.ControllaDate(CDate(DataOrigine.Text), CDate(DatareportOrigine.Text), 10000001, Id_SedeGlobale) = False Then
            MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
            DataOrigine.Focus()
            Exit Sub
        Else
            If Funzioni_datadefinitiva.ControllaDate(CDate(DataOrigine.Text), CDate(DatareportOrigine.Text), C_progettoOrigine, Id_SedeGlobale) = False Then
                MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
                DataOrigine.Focus()
                Exit Sub
            Else
                If Funzioni_datadefinitiva.ControllaDate(CDate(DataOrigine.Text), CDate(DatareportOrigine.Text), C_progettoOrigine, Id_SedeGlobale) = False Then
                    MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
                    DatareportOrigine.Focus()
                    Exit Sub
                Else

                    If Funzioni_datadefinitiva.DataValiditaProgetto(CDate(DatareportOrigine.Text), C_progettoOrigine) = False Then
                        MsgBox(S_NonElDate(), MsgBoxStyle.Critical)

                    End If
                End If
            End If

        End If

        ' Option Strict is off, so the balance text is compared to 0 as a number. Any non-zero
        ' balance shows S_WrongBalance, calls Prepara_inserimento and returns to Data without
        ' saving.
        If saldoeuro.Text = 0 Then

        Else
            MsgBox(S_WrongBalance)
            Data.Focus()
            Prepara_inserimento()
            Exit Sub
        End If

        Me.Cursor = System.Windows.Forms.Cursors.AppStarting

        ' The per-machine templgg rows are deleted only after Aggiorna has returned.
        Call Aggiorna()

        EseguiSqlComm("delete from templgg" & NomePc)


        On Error Resume Next
        Ridimensiona()
        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Returns focus to the report date when it is empty. Formatta_data gets a copy of its text and
    ''' a flag: a False flag selects the report date for correction, otherwise the formatted text
    ''' replaces it.
    ''' </summary>
    Private Sub DareOrigine_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles DareOrigine.Enter
        If IsNothing.IsNt(DatareportOrigine.Text) Then
            DatareportOrigine.Focus()
        End If

        Dim Valido As Boolean
        Dim DataFormattata As String = DatareportOrigine.Text

        Formatta_data(DataFormattata, Valido)

        If Valido = False Then
            With DatareportOrigine
                .SelectionStart = 0
                .SelectionLength = Len(.Text)
            End With
            DatareportOrigine.Focus()

        Else
            DatareportOrigine.Text = DataFormattata
        End If

        ' Id_Progetto is set to the origin project each time the Dare box is entered.
        Id_Progetto = C_progettoOrigine


        With DareOrigine
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With

    End Sub
    ''' <summary>
    ''' Checks Data with DataDefinitivaLeggi, then checks Data and Data_report together against
    ''' C_ProgettoRendiconto and Id_SedeGlobale. An empty Data or Data_report ends the check
    ''' silently at that stage.
    ''' </summary>
    Private Sub Controlla_data()

        If IsNothing.IsNt(Data.Text) Then Exit Sub
        If Funzioni_datadefinitiva.DataDefinitivaLeggi(CDate(Data.Text)) = False Then
            MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
            Data.Focus()
            Exit Sub
        End If


        If IsNothing.IsNt(Data_report.Text) Then Exit Sub
        If Funzioni_datadefinitiva.ControllaDate(CDate(Data.Text), CDate(Data_report.Text), C_ProgettoRendiconto, Id_SedeGlobale) = False Then
            MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
            Data.Focus()
            Exit Sub
        Else

        End If

    End Sub



End Class
