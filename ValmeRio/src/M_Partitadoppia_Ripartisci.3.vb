' Handles a form that lists and edits the split parts of a double-entry transaction, prints a
' summary report of them, and saves edits held in a per-machine temporary table. The summary
' button rebuilds the RiepilogoRipartizioni table on the temporary connection from a grouped query
' on the main connection, then opens a report over it. The save button checks the TempLgg rows and
' the euro balance before calling Aggiorna and emptying that table. The remaining handlers
' validate date and amount boxes on Enter or Tab and move focus along fixed chains, such as
' DataOrigine to DatareportOrigine to DareOrigine/AvereOrigine to Description to DcProgetto, and
' Data to Data_report to Text1. Data passes between handlers through shared module variables such
' as C_descrizione, C_Conto, C_Contatto, N_Badge and the sql string, and the recordsets rrcd0 and
' rrcd1 are reused across methods.
Imports ADODB

Partial Friend Class M_Partitadoppia_Ripartisci
    Inherits System.Windows.Forms.Form

    Public WithEvents Importo As System.Windows.Forms.TextBox
    Public WithEvents Dare As System.Windows.Forms.TextBox
    Public WithEvents saldoeuro As System.Windows.Forms.TextBox
    Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    ''' <summary>
    ''' Supplies the default date: Data_Enter copies it into an empty Data box, and
    ''' DatareportOrigine_Enter copies it into DatareportOrigine.
    ''' </summary>
    Public WithEvents DataOrigine As System.Windows.Forms.TextBox
    Public WithEvents DatareportOrigine As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Builds the split summary report for the transaction stored in Controlla_correzione_Buste. It
    ''' returns at once, with the cursor restored, when IsNt reports that transaction number as
    ''' empty.
    ''' </summary>
    Private Sub Command13_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command13.Click
        Dim f As Double
        Dim N As Double

        Cursor = System.Windows.Forms.Cursors.AppStarting
        If IsNt(Controlla_correzione_Buste.N_transizioneRipartita) Then
            Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If

        ' From here, errors are resumed. A DROP on a missing table and an ALTER that adds a column
        ' that already exists fail without stopping the run.
        On Error Resume Next
        Apri_SCTemp()
        ' The table is dropped and recreated so each report starts empty, and the IDAutonumber
        ' identity starts again from 1.
        sql = " drop TABLE RiepilogoRipartizioni"
        EseguiSqlCommTmp(sql)

        sql = " CREATE TABLE RiepilogoRipartizioni"
        sql = sql + vbCrLf + " ("
        sql = sql + vbCrLf + " IDAutonumber int not NULL identity(1,1),"
        sql = sql + vbCrLf + " idtransazione int NULL,"
        sql = sql + vbCrLf + " NumeroTransazione int NULL,"
        sql = sql + vbCrLf + " IdSede int NULL,"
        sql = sql + vbCrLf + " NumeroTransazioneOrigine int NULL,"
        sql = sql + vbCrLf + " IdSedeOrigine int NULL,"
        sql = sql + vbCrLf + " IdConto int NULL,"
        sql = sql + vbCrLf + " Importo Decimal (18,2) NULL ,"
        sql = sql + vbCrLf + " DataTransazione smalldatetime NULL,"
        sql = sql + vbCrLf + " Descrizione nvarchar(100) NULL"
        sql = sql + vbCrLf + " )"
        EseguiSqlCommTmp(sql)

        ' The CREATE above already declares these two columns. So these ALTERs only take effect
        ' when the CREATE did not run and an older table without them is still there.
        sql = " alter TABLE RiepilogoRipartizioni"
        sql = sql + vbCrLf + " add idtransazione int NULL"
        EseguiSqlCommTmp(sql)

        sql = " alter TABLE RiepilogoRipartizioni"
        sql = sql + vbCrLf + " add Descrizione nvarchar(100) NULL"
        EseguiSqlCommTmp(sql)

        ' Sums EuroDepositi minus EuroPrelievi for each group, so a group with 100 deposited and
        ' 30 withdrawn gives Importo 70. HAVING keeps only the rows whose origin transaction and
        ' origin site match the values in Controlla_correzione_Buste and whose account belongs to
        ' IdMastro 1 or 4. The two values are concatenated straight into the SQL text.
        sql = "SELECT "
        sql = sql + vbCrLf & " partitadoppia.Description,"
        sql = sql + vbCrLf + " SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi) AS Importo,"
        sql = sql + vbCrLf + " PartitaDoppiaRipartizioni.NumeroTransazione, "
        sql = sql + vbCrLf + " PartitaDoppiaRipartizioni.IdSede, "
        sql = sql + vbCrLf + " PartitaDoppia.idtransazione, "
        sql = sql + vbCrLf + " PartitaDoppiaRipartizioni.NumeroTransazioneOrigine,"
        sql = sql + vbCrLf + " PartitaDoppiaRipartizioni.IdSedeOrigine ,"
        sql = sql + vbCrLf + " partitadoppia.dataTransazione, "
        sql = sql + vbCrLf + " conti.idconto, "
        sql = sql + vbCrLf + " conti.IdMastro"
        sql = sql + vbCrLf + " FROM         PartitaDoppiaRipartizioni "
        sql = sql + vbCrLf + " INNER JOIN partitadoppia "
        sql = sql + vbCrLf + " ON PartitaDoppiaRipartizioni.NumeroTransazione = partitadoppia.NumeroTransazione "
        sql = sql + vbCrLf + " and "
        sql = sql + vbCrLf + " PartitaDoppiaRipartizioni.IdSede = partitadoppia.IdSede "
        sql = sql + vbCrLf + " INNER JOIN conti "
        sql = sql + vbCrLf + " ON partitadoppia.IDConto = conti.IdConto"
        sql = sql + vbCrLf + " GROUP BY partitadoppia.Description, "
        sql = sql + vbCrLf + " PartitaDoppiaRipartizioni.NumeroTransazione, "
        sql = sql + vbCrLf + " PartitaDoppiaRipartizioni.IdSede,"
        sql = sql + vbCrLf + " PartitaDoppia.Description, "
        sql = sql + vbCrLf + " PartitaDoppia.idtransazione, "
        sql = sql + vbCrLf + " PartitaDoppiaRipartizioni.NumeroTransazioneOrigine, "
        sql = sql + vbCrLf + " PartitaDoppiaRipartizioni.IdSedeOrigine, "
        sql = sql + vbCrLf + " partitadoppia.DataTransazione, "
        sql = sql + vbCrLf + " conti.IdConto,"
        sql = sql + vbCrLf + " conti.IdMastro"
        sql = sql + vbCrLf + " HAVING "
        sql = sql + vbCrLf + " NumeroTransazioneOrigine = " & Controlla_correzione_Buste.N_transizioneRipartita
        sql = sql + vbCrLf + " and IdSedeOrigine = " & Controlla_correzione_Buste.Sede_PassaggioRipartita
        sql = sql + vbCrLf + " AND (conti.IdMastro = 1 OR conti.IdMastro = 4)"

        'apro la connessione
        rrcd1.Open("RiepilogoRipartizioni", cn_temp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' rrcd1 was opened on the temporary table through cn_temp, while rrcd0 reads the grouped
        ' query through cn. Each source row is copied across by field name.
        With rrcd0
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            ''ecco la barra

            If Not .EOF Then
                ProgressBar1.Visible = True
                .MoveLast()
                ' MoveLast makes RecordCount known before the loop, and f is the bar step for each
                ' row. With Maximum 100 and 8 rows, f is 12.5, and the bar reaches 100 on the
                ' eighth row.
                f = ProgressBar1.Maximum / .RecordCount
                N = 0
                .MoveFirst()
            End If
            ''fine barra

            'e anche qua riavvolgo il recordset e lo setaccio
            'alla ricerca di tutto ciò che mi serve
            While Not .EOF

                ' Each grouped row becomes one new temporary row. Its IDAutonumber is filled by
                ' the identity column.
                rrcd1.AddNew()

                rrcd1.Fields("idtransazione").Value = .Fields("idtransazione").Value
                rrcd1.Fields("idsede").Value = .Fields("idsede").Value
                rrcd1.Fields("numerotransazione").Value = .Fields("numerotransazione").Value
                rrcd1.Fields("Numerotransazioneorigine").Value = .Fields("Numerotransazioneorigine").Value
                ' Only the first 60 characters of the description are kept, the same limit
                ' Description_Leave applies to C_descrizione, although the column allows 100.
                rrcd1.Fields("descrizione").Value = Mid$(.Fields("Description").Value, 1, 60)
                rrcd1.Fields("idsedeorigine").Value = .Fields("idsedeorigine").Value
                rrcd1.Fields("idconto").Value = .Fields("idconto").Value
                rrcd1.Fields("Importo").Value = .Fields("Importo").Value
                rrcd1.Fields("dataTransazione").Value = .Fields("dataTransazione").Value
                rrcd1.Update()
                ''e aggiorno la barra di stato
                If N + f > ProgressBar1.Maximum Then
                    N = 0
                End If
                N = N + f
                ProgressBar1.Value = N
                .MoveNext()
            End While
            .Close()
        End With
        rrcd1.Close()

        On Error Resume Next
        Cursor = System.Windows.Forms.Cursors.AppStarting

        ' Opens the report over the table just filled, using Percorso_db. The cursor returns to
        ' normal when the call comes back.
        AccessReport(Percorso_db, "RiepilogoRipartizioni", 2)
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Saves the edited split. Errore ends up True when any check stops the save and False when the
    ''' save ran. The checks run in order: every temporary row must have positive ids, then the
    ''' balance must be zero.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        Errore = False

        With rrcd1
            ' The table name ends with NomePc, so each machine works on its own copy. The query
            ' selects rows where any of the four ids is zero or negative.
            .Open("select * from TempLgg" & NomePc & " where not idconto> 0 or not idprogettorendiconto> 0 or not idsedecompetenza > 0 or not idgruppo > 0", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                ' Only the first bad row is reported, as four message boxes in a row, one for each
                ' id value.
                MsgBox(S_WrongData & .Fields("idsedecompetenza").Value)
                MsgBox(S_WrongData & .Fields("IdGruppo").Value)
                MsgBox(S_WrongData & .Fields("idprogettorendiconto").Value)
                MsgBox(S_WrongData & .Fields("idconto").Value)
                Errore = True
                .Close()

                Exit Sub

            End If
            .Close()


        End With

        ' The displayed euro balance must be exactly zero before anything is written. Otherwise
        ' focus returns to the Data box, and the temporary rows are kept for correction.
        If saldoeuro.Text <> 0 Then
            MsgBox(S_WrongBalance)
            Data.Focus()
            Errore = True
            Exit Sub
        End If

        Cursor = System.Windows.Forms.Cursors.AppStarting
        ' The temporary rows are deleted only after Aggiorna returns and only on this path, so a
        ' failed check leaves them in place.
        Aggiorna()

        EseguiSqlComm("delete from templgg" & NomePc)

        On Error Resume Next

        On Error Resume Next

        Ridimensiona()

        Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' When the origin amount box gains focus, the report date above it is checked first. If
    ''' Formatta_data finds it invalid, the date text is selected and focus goes back there.
    ''' Otherwise the normalised date is written back.
    ''' </summary>
    Private Sub DareOrigine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DareOrigine.Enter
        Dim L_Data_Valida As Boolean
        Dim ritorno As String

        If IsNt(DatareportOrigine.Text) Then
            DatareportOrigine.Focus()
        End If

        With DatareportOrigine
            ritorno = .Text
            Formatta_data(ritorno, L_Data_Valida)
            If L_Data_Valida = False Then
                With DatareportOrigine
                    .Select(0, Len(.Text))
                End With
                DatareportOrigine.Focus()
            Else
                .Text = ritorno
            End If
        End With
        ' Selects the whole amount so typing replaces it. This runs even after focus was sent back
        ' to the date box.
        With DareOrigine
            .Select(0, Len(.Text))
        End With

    End Sub

    ''' <summary>
    ''' Checks the Data box: DataDefinitivaLeggi must accept the date, then ControllaDate must
    ''' accept the pair Data and Data_report for C_ProgettoRendiconto and Id_SedeGlobale. An empty
    ''' Data, or an empty Data_report after the first check, ends the method silently.
    ''' </summary>
    Private Sub Controlla_data()
        Dim G As Object

        If IsNt(Data.Text) Then
            Exit Sub
        Else
            'controllo che la data sia valida:
            G = CDate(Data.Text)
            If DataDefinitivaLeggi(G) = False Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                Data.Focus()
                Exit Sub
            Else
                If IsNt(Data_report.Text) Then Exit Sub
                If ControllaDate(CDate(Data.Text), CDate(Data_report.Text), C_ProgettoRendiconto, Id_SedeGlobale) = False Then
                    MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                    Data.Focus()
                    Exit Sub
                Else

                End If
            End If
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Enter (13) or Tab (9) commits the amount. Numeric, non-empty text goes through
    ''' ControllaVirgola and is shown with two decimals, then focus moves to Description. Anything
    ''' else becomes 0 with two decimals, and focus stays.
    ''' </summary>
    Private Sub DareOrigine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DareOrigine.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True

            If IsNumeric(DareOrigine.Text) And Not IsNt(DareOrigine.Text) Then
                ImportoConVirgola = DareOrigine.Text
                ControllaVirgola(ImportoConVirgola)

                DareOrigine.Text = FormatNumber(ImportoConVirgola, 2)
                Description.Focus()
            Else
                DareOrigine.Text = FormatNumber(0, 2)
                DareOrigine.Focus()
            End If
            ' Runs on both branches, so the proportion and the balance are recalculated even when
            ' the amount was reset to zero.
            VisualizzaProporzione()
            Calcola_balance()

        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Copies the origin amount into Dare with two decimals when focus leaves, or a zero with two
    ''' decimals when the box is empty.
    ''' </summary>
    Private Sub DareOrigine_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DareOrigine.Leave
        If Not IsNt(DareOrigine.Text) Then
            Dare.Text = FormatNumber(DareOrigine.Text, 2)
        Else
            Dare.Text = FormatNumber(0, 2)
        End If
    End Sub

    ''' <summary>
    ''' An empty Data box takes the origin date, and then the whole text is selected for
    ''' overwriting.
    ''' </summary>
    Private Sub Data_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data.Enter
        If IsNt(Data.Text) Then
            Data.Text = DataOrigine.Text
        End If

        With Data
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' On Enter or Tab, Formatta_data normalises the typed text in ritorno and sets L_Data_Valida.
    ''' An invalid date keeps focus here with the text selected.
    ''' </summary>
    Private Sub Data_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim ritorno As String
        Dim L_Data_Valida As Boolean
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True


            'data


            ritorno = Data.Text
            Formatta_data(ritorno, L_Data_Valida)
            If L_Data_Valida = False Then
                With Data
                    .Select(0, Len(.Text))
                End With
                Data.Focus()
                Exit Sub
            Else
                Data.Text = ritorno
                ' The same date is passed as both start and end, so only that single day is
                ' checked against the project and site before moving on to Data_report.
                If ControllaDate(CDate(Data.Text), CDate(Data.Text), C_ProgettoRendiconto, Id_SedeGlobale) = False Then
                    MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                    Data.Focus()
                    Exit Sub
                Else
                    Data_report.Focus()
                End If
            End If
        End If
        Exit Sub

    End Sub

    ''' <summary>
    ''' Errors are resumed here. If Data does not hold a date, the user is sent back to it.
    ''' Otherwise an empty report date defaults to Data and is selected.
    ''' </summary>
    Private Sub Data_report_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data_report.Enter
        On Error Resume Next

        If Not IsDate(Data.Text) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)

            Data.Focus()
        Else
            If IsNt(Data_report.Text) And Not IsNt(Data.Text) Then
                Data_report.Text = Data.Text
            End If

            With Data_report
                .Select(0, Len(.Text))
            End With
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' On Enter or Tab, the report date is normalised and then must pass ControllaDate for the pair
    ''' Data and Data_report and DataValiditaProgetto for C_ProgettoRendiconto. Any failure keeps
    ''' focus here, and success moves on to Text1.
    ''' </summary>
    Private Sub Data_report_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data_report.KeyPress
        Dim L_Data_Valida As Boolean
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then

            eventArgs.Handled = True

            'data

            Dim ritorno = Data_report.Text
            Formatta_data(ritorno, L_Data_Valida)
            If L_Data_Valida = False Then
                With Data_report
                    .Select(0, Len(.Text))
                End With
                Data_report.Focus()
                Exit Sub
            Else
                Data_report.Text = ritorno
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


                If DataValiditaProgetto(CDate(Data_report.Text), C_ProgettoRendiconto) = False Then
                    MsgBox(S_NonElDate, MsgBoxStyle.Critical)
                    Data_report.Focus()
                    Exit Sub
                Else
                    Text1.Focus()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores the chosen contact in C_Contatto, and looks up N_Badge when the current account uses
    ''' badges. When F_UsaBadge is False for the account, the contact and the combo text are cleared
    ''' afterwards, so no contact stays chosen.
    ''' </summary>
    Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted

        If (DataCombo2.SelectedValue) Is Nothing Then
            Exit Sub
        End If
        C_Contatto = DataCombo2.SelectedValue
        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)

        If Not IsNt(C_Conto) Then
            If F_UsaBadge(C_Conto) Then
                N_Badge = F_Badge(C_Contatto)
            End If
        End If

        ' Close_rrcd is called before the badge check below, with errors resumed from that point.
        Close_rrcd()


        On Error Resume Next
        If F_UsaBadge(C_Conto) = False Then
            C_Contatto = 0
            DataCombo2.Text = ""
        End If

        Data.Focus()
    End Sub


    ''' <summary>
    ''' Skips the contact combo by sending focus to Data when the account does not use badges.
    ''' Otherwise CaricaBadge fills it. With no account set, nothing happens.
    ''' </summary>
    Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter
        If IsNt(C_Conto) Then
            Exit Sub
        Else
            If Not IsNt(C_Conto) Then
                If F_UsaBadge(C_Conto) = False Then
                    Data.Focus()
                    Exit Sub
                Else
                    CaricaBadge()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reacts only to Enter, not Tab. With an account set, focus moves to Data only when the
    ''' account uses badges and a contact is chosen. With no account set, it always moves.
    ''' </summary>
    Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress
        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            On Error Resume Next
            If Not IsNt(C_Conto) Then
                If F_UsaBadge(C_Conto) And Not IsNt(C_Contatto) Then
                    N_Badge = F_Badge(C_Contatto)
                Else
                    Exit Sub
                End If
            End If
            Data.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Refills the description box with the last confirmed description, so it carries over between
    ''' entries.
    ''' </summary>
    Private Sub Description_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Description.Enter
        If Not IsNt(C_descrizione) Then
            Description.Text = C_descrizione
        End If
    End Sub

    ''' <summary>
    ''' Enter or Tab stores the text in C_descrizione. An empty description keeps focus here, and
    ''' any other moves on to DcProgetto.
    ''' </summary>
    Private Sub Description_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Description.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            C_descrizione = Description.Text
            If IsNt(C_descrizione) Then
                Exit Sub
            End If
            DcProgetto.Focus()

        End If
    End Sub

    ''' <summary>
    ''' Trims only the stored variable to 60 characters, and the text box keeps what was typed. For
    ''' example, a 75-character description is stored as its first 60.
    ''' </summary>
    Private Sub Description_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Description.Leave
        If Not IsNt(C_descrizione) Then
            If Len(C_descrizione) > 60 Then
                C_descrizione = Mid(C_descrizione, 1, 60)
            End If
        End If
        Exit Sub
    End Sub

    ''' <summary>
    ''' Saves the grid's first visible row in PosStart1 and the current row in PosDgv1 before
    ''' Visualizza, then focuses DcBItem. PosDgv1 is set to 0 first, so with errors resumed and no
    ''' current row, it stays 0.
    ''' </summary>
    Private Sub DataGrid1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        On Error Resume Next
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = CInt(DataGrid1.CurrentRow.Index)
        Cursor = System.Windows.Forms.Cursors.AppStarting
        Visualizza()
        Cursor = System.Windows.Forms.Cursors.Default
        DcBItem.Focus()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Selects the whole date so typing replaces it.
    ''' </summary>
    Private Sub DataOrigine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataOrigine.Enter
        With DataOrigine
            .Select(0, Len(.Text))
        End With


    End Sub

    ''' <summary>
    ''' On Enter or Tab, the date is normalised by Formatta_data. Valid text is written back and
    ''' focus moves to DatareportOrigine, while invalid text is selected and keeps focus.
    ''' </summary>
    Private Sub DataOrigine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataOrigine.KeyPress
        Dim L_Data_Valida As Boolean
        Dim ritorno As String
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True


            'data

            ritorno = DataOrigine.Text
            Formatta_data(ritorno, L_Data_Valida)
            If L_Data_Valida = False Then
                With DataOrigine
                    .Select(0, Len(.Text))
                End With
                DataOrigine.Focus()
                Exit Sub
            Else
                DataOrigine.Text = ritorno
                DatareportOrigine.Focus()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Requires a valid origin date, otherwise focus returns to it. A report date that is empty or
    ''' equal to today is replaced by the origin date. For example, an origin date of the 10th with
    ''' today's date in the box gives the 10th.
    ''' </summary>
    Private Sub DatareportOrigine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DatareportOrigine.Enter
        If Not IsDate(DataOrigine.Text) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            DataOrigine.Focus()
            Exit Sub
        End If

        If IsNt(DatareportOrigine.Text) OrElse CDate(DatareportOrigine.Text) = Today Then
            DatareportOrigine.Text = DataOrigine.Text
        End If

        ' A failed range check for C_progettoOrigine sends focus to the origin date. A failed
        ' DataValiditaProgetto only shows a warning, and the date stays selected.
        If ControllaDate(CDate(DataOrigine.Text), CDate(DatareportOrigine.Text), C_progettoOrigine, Id_SedeGlobale) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            DataOrigine.Focus()
            Exit Sub
        Else
            If ControllaDate(CDate(DataOrigine.Text), CDate(DatareportOrigine.Text), C_progettoOrigine, Id_SedeGlobale) = False Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                DatareportOrigine.Focus()
                Exit Sub
            Else

                If DataValiditaProgetto(CDate(DatareportOrigine.Text), C_progettoOrigine) = False Then
                    MsgBox(S_NonElDate, MsgBoxStyle.Critical)
                End If

                With DatareportOrigine
                    .Select(0, Len(.Text))
                End With
            End If
        End If
    End Sub


    ''' <summary>
    ''' On Enter or Tab, the report date is normalised and written back. Focus then moves to
    ''' AvereOrigine if enabled, but DareOrigine is checked second, so when both are enabled,
    ''' DareOrigine ends up with focus.
    ''' </summary>
    Private Sub DatareportOrigine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DatareportOrigine.KeyPress
        Dim L_Data_Valida As Boolean
        Dim ritorno As String
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True

            ritorno = DatareportOrigine.Text
            Formatta_data(ritorno, L_Data_Valida)
            If L_Data_Valida = False Then
                With DatareportOrigine
                    .Select(0, Len(.Text))
                End With
                DatareportOrigine.Focus()
                Exit Sub
            End If

            DatareportOrigine.Text = ritorno

            If AvereOrigine.Enabled Then
                AvereOrigine.Focus()
            End If

            If DareOrigine.Enabled Then
                DareOrigine.Focus()
                Exit Sub
            End If


        End If
    End Sub


End Class
