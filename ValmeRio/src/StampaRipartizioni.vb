' Builds a date-filtered summary of split (distributed) ledger transactions and prints it as a
' report. On load, the date boxes are filled with the earliest origin-transaction date and the
' latest distributed-transaction date. Pressing Enter in a date box validates and normalises it,
' then moves focus on. The print button copies each grouped row of the query into the temporary
' table RiepilogoRipartizioni through the shared recordsets rrcd0 (source) and rrcd1 (target). It
' then calls RefreshLinks and AccessReport to print from that table.
Imports ADODB
Friend Class StampaRipartizioni
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Result flag filled by Formatta_data and shared by both date KeyPress handlers.
    ''' </summary>
    Dim valida As Boolean
    ''' <summary>
    ''' Progress-bar step per copied record, set once per print run.
    ''' </summary>
    Dim PP As Integer
    ''' <summary>
    ''' Current progress-bar value, reset to 0 before the copy loop.
    ''' </summary>
    Dim pos As Integer

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        ' Both dates must be present and parse as dates, otherwise the click does nothing and
        ' shows no message.
        If IsNt(Datainizio.Text) Then
            Exit Sub
        End If

        If IsNt(Datafine.Text) Then
            Exit Sub
        End If

        If Not IsDate(Datainizio.Text) Then
            Exit Sub
        End If
        If Not IsDate(Datafine.Text) Then
            Exit Sub
        End If
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting

        ' Errors are ignored from here so that dropping a table that does not exist yet does not
        ' stop the rebuild.
        On Error Resume Next
        Call Apri_SCTemp()
        ' The temp table is dropped and recreated on every run, so it holds only the rows of the
        ' latest print.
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
        sql = sql & vbCrLf & " Totale Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " DataTransazione smalldatetime NULL,"
        sql = sql & vbCrLf & " Descrizione nvarchar(100) NULL"
        sql = sql & vbCrLf & " )"
        EseguiSqlCommTmp(sql)
        ' These ALTERs only matter if the drop or create was skipped and an older table without
        ' these columns survived; on a freshly created table they fail and Resume Next passes over
        ' them.
        sql = " alter TABLE RiepilogoRipartizioni"
        sql = sql & vbCrLf & " add idtransazione int NULL"
        EseguiSqlCommTmp(sql)
        sql = " alter TABLE RiepilogoRipartizioni"
        sql = sql & vbCrLf & " add Descrizione nvarchar(100) NULL"
        EseguiSqlCommTmp(sql)

        ' Rows are grouped per description, distributed transaction, origin and account, and
        ' Importo is deposits minus withdrawals for the group. TotaleSpeso sums the origin
        ' transaction's rows on mastro 1 or 4.
        sql = "SELECT "
        sql = sql & vbCrLf & "partitadoppia.Description,"
        sql = sql & vbCrLf & "SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi) AS Importo,"
        sql = sql & vbCrLf & "PartitaDoppiaRipartizioni.NumeroTransazione, "
        sql = sql & vbCrLf & "PartitaDoppiaRipartizioni.IdSede, "
        sql = sql & vbCrLf & "PartitaDoppia.idtransazione, "
        sql = sql & vbCrLf & "PartitaDoppiaRipartizioni.NumeroTransazioneOrigine,"
        sql = sql & vbCrLf & "PartitaDoppiaRipartizioni.IdSedeOrigine ,"
        sql = sql & vbCrLf & "partitadoppia.dataTransazione, "
        sql = sql & vbCrLf & "conti.idconto, "
        sql = sql & vbCrLf & "(select  SUM(B.EuroDepositi - B.EuroPrelievi) AS Importo"
        sql = sql & vbCrLf & "  from partitadoppia B "
        sql = sql & vbCrLf & "  inner join conti on conti.idconto=b.idconto  "
        sql = sql & vbCrLf & "  where B.numerotransazione = PartitaDoppiaRipartizioni.NumeroTransazioneOrigine"
        sql = sql & vbCrLf & "  and   B.idsede = PartitaDoppiaRipartizioni.idsedeOrigine  "
        sql = sql & vbCrLf & "  and  (conti.idmastro = 1 or conti.idmastro = 4)"
        sql = sql & vbCrLf & ") as TotaleSpeso,"
        sql = sql & vbCrLf & "(select  SUM(C.EuroDepositi - C.EuroPrelievi) AS Importo"
        sql = sql & vbCrLf & "  from partitadoppia C "
        sql = sql & vbCrLf & "  inner join conti on conti.idconto= C.idconto  "
        sql = sql & vbCrLf & "  where C.numerotransazione = PartitaDoppiaRipartizioni.NumeroTransazione"
        sql = sql & vbCrLf & "  and   C.idsede = PartitaDoppiaRipartizioni.idsede  "
        sql = sql & vbCrLf & "  and  (conti.idmastro = 1 or conti.idmastro = 4)"
        sql = sql & vbCrLf & ") as TotaleRipartito,"
        sql = sql & vbCrLf & "conti.IdMastro"
        sql = sql & vbCrLf & "FROM         PartitaDoppiaRipartizioni "
        sql = sql & vbCrLf & "INNER JOIN partitadoppia "
        sql = sql & vbCrLf & "ON PartitaDoppiaRipartizioni.NumeroTransazione = partitadoppia.NumeroTransazione "
        sql = sql & vbCrLf & "and "
        sql = sql & vbCrLf & "PartitaDoppiaRipartizioni.IdSede = partitadoppia.IdSede "
        sql = sql & vbCrLf & "INNER JOIN conti "
        sql = sql & vbCrLf & "ON partitadoppia.IDConto = conti.IdConto"
        sql = sql & vbCrLf & "GROUP BY partitadoppia.Description, "
        sql = sql & vbCrLf & "PartitaDoppiaRipartizioni.NumeroTransazione, "
        sql = sql & vbCrLf & "PartitaDoppiaRipartizioni.IdSede,"
        sql = sql & vbCrLf & "PartitaDoppia.idtransazione, "
        sql = sql & vbCrLf & "PartitaDoppiaRipartizioni.NumeroTransazioneOrigine, "
        sql = sql & vbCrLf & "PartitaDoppiaRipartizioni.IdSedeOrigine, "
        sql = sql & vbCrLf & "partitadoppia.DataTransazione, "
        sql = sql & vbCrLf & "conti.IdConto,"
        sql = sql & vbCrLf & "conti.IdMastro"
        ' Date and mastro are grouping columns, so filtering them in HAVING keeps the same rows a
        ' WHERE would.
        sql = sql & vbCrLf & "HAVING "
        sql = sql & vbCrLf & "(partitadoppia.DataTransazione "
        sql = sql & vbCrLf & "BETWEEN "
        ' The dates are inserted as the text StringaData returns, not as parameters, so the boxes
        ' must already hold valid dates (checked above).
        sql = sql & StringaData(CDate(Datainizio.Text))
        sql = sql & vbCrLf & "AND "
        sql = sql & StringaData(CDate(Datafine.Text))
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & "AND (conti.IdMastro = 1 OR conti.IdMastro = 4)"

        ' The target is opened on the temp connection cn_temp, while the source query below runs
        ' on the main connection cn.
        rrcd1.Open("RiepilogoRipartizioni", cn_temp, _
              CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        On Error GoTo ErrOpen
        rrcd0.Open(sql, cn, _
              CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' If the source query failed to open, both recordsets are released and the run ends
        ' without a report.
        If rrcd0.State = ObjectStateEnum.adStateClosed Then
            rrcd1.Close()
            Call Close_rrcd()
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If

        If rrcd0.EOF = False Then

            ProgressBar1.Visible = True
            ' MoveLast before reading RecordCount forces the keyset cursor to count every row;
            ' MoveFirst then rewinds for the copy.
            rrcd0.MoveLast()
            ' The quotient is rounded to an Integer. With Maximum 100 and 40 rows, 2.5 rounds to 2
            ' and the bar ends at 80. With 3 rows the step is 33 and the bar reaches 99. With more
            ' than 200 rows the step is 0 and the bar stays empty.
            PP = ProgressBar1.Maximum / rrcd0.RecordCount
            pos = 0
            rrcd0.MoveFirst()
        End If
        ' Each source row becomes one new row in RiepilogoRipartizioni. Description maps to
        ' descrizione and TotaleSpeso maps to Totale.
        Do While rrcd0.EOF = False
            rrcd1.AddNew()

            rrcd1.Fields("idtransazione").Value = rrcd0.Fields("idtransazione").Value
            rrcd1.Fields("descrizione").Value = rrcd0.Fields("Description").Value
            rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value
            rrcd1.Fields("numerotransazione").Value = rrcd0.Fields("numerotransazione").Value
            rrcd1.Fields("Numerotransazioneorigine").Value = rrcd0.Fields("Numerotransazioneorigine").Value
            rrcd1.Fields("idsedeorigine").Value = rrcd0.Fields("idsedeorigine").Value
            rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
            rrcd1.Fields("importo").Value = rrcd0.Fields("importo").Value
            rrcd1.Fields("dataTransazione").Value = rrcd0.Fields("dataTransazione").Value
            rrcd1.Fields("Totale").Value = rrcd0.Fields("TotaleSpeso").Value
            rrcd1.Update()

            ' Wrap the bar back to 0 instead of letting the value pass Maximum, which the
            ' ProgressBar would reject.
            If pos + PP > ProgressBar1.Maximum Then
                pos = 0
            End If
            pos += PP

            ProgressBar1.Value = pos
            rrcd0.MoveNext()
        Loop

        ' Both recordsets must be closed before the report runs, so its reads see the rows just
        ' written.
        rrcd0.Close()

        rrcd1.Close()
        Call Close_rrcd()

        On Error Resume Next
        ' RefreshLinks runs before AccessReport, which reads the RiepilogoRipartizioni table from
        ' Percorso_db.
        Call RefreshLinks()


        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        Call AccessReport(Percorso_db, "RiepilogoRipartizioni", 2)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Exit Sub

ErrOpen:
        Resume Next
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Releases the shared recordsets and closes the form.
    ''' </summary>
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Call Close_rrcd()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Selects the whole text on entry, so typing replaces the previous date.
    ''' </summary>
    Private Sub DataFine_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Datafine.Enter
        With Datafine
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Datafine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Datafine.KeyPress
        ' Only Enter (13) is acted on; other keys pass through unchanged.
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Then
            If IsNt(Datafine.Text) Then
            Else
                ' Formatta_data is given the typed text in Val_Data and reports in valida whether
                ' it is a date. On success, Val_Data holds the text written back to the box.
                Val_Data = Datafine.Text

                Call Formatta_data(Val_Data, valida)
                ' An invalid date stays selected and focused so the user can retype it.
                If Not valida Then
                    Datafine.SelectionStart = 0
                    Datafine.SelectionLength = Len(Datafine.Text)
                    Datafine.Focus()
                Else
                    Datafine.Text = Val_Data
                    Datafine.Text = Val_Data
                    ' The end date is also stored in DateContab(1), and focus goes to the print
                    ' button.
                    DateContab(1) = CDate(Datafine.Text)
                    Command1.Focus()
                End If

            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub
    ''' <summary>
    ''' Selects the whole text on entry, so typing replaces the previous date.
    ''' </summary>
    Private Sub DataInizio_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Datainizio.Enter
        With Datainizio
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DataInizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Datainizio.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Then
            If IsNt(Datainizio.Text) Then
            Else
                Val_Data = Datainizio.Text

                ' Same validation as the end date. A valid start date is stored in DateContab(0)
                ' and focus goes to the end-date box.
                Call Formatta_data(Val_Data, valida)
                If Not valida Then
                    Datainizio.SelectionStart = 0
                    Datainizio.SelectionLength = Len(Datainizio.Text)
                    Datainizio.Focus()
                Else
                    Datainizio.Text = Val_Data
                    Datainizio.Text = Val_Data
                    DateContab(0) = CDate(Datainizio.Text)
                    Datafine.Focus()
                End If

            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Labels are translated first, then the date boxes are pre-filled. Errors are ignored so a
    ''' failed query leaves the boxes as they are.
    ''' </summary>
    Private Sub StampaRipartizioni_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Call TraduciFormStampaRipartizioni()

        On Error Resume Next

        ' The earliest date is taken from origin transactions, joined on NumeroTransazioneOrigine
        ' and IdSedeOrigine.
        sql = "select "
        sql = sql & vbCrLf & "min(datatransazione) as Datareport "
        sql = sql & vbCrLf & "from partitadoppia "
        sql = sql & vbCrLf & "inner join partitadoppiaripartizioni "
        sql = sql & vbCrLf & "on "
        sql = sql & vbCrLf & "PartitaDoppiaRipartizioni.NumeroTransazioneOrigine = partitadoppia.numerotransazione"
        sql = sql & vbCrLf & "and "
        sql = sql & vbCrLf & "PartitaDoppiaRipartizioni.IdSedeOrigine = partitadoppia.idsede"

        rrcd0.Open(sql, cn, _
              CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


        ' MIN over no rows returns one NULL row, so the IsNt check leaves the box unchanged when
        ' there are no distributions.
        If IsNt(rrcd0.Fields("DataReport").Value) = False And rrcd0.EOF = False Then
            Datainizio.Text = rrcd0.Fields("DataReport").Value
        End If

        rrcd0.Close()

        ' The latest date is taken from the distributed transactions themselves, joined on
        ' NumeroTransazione and IdSede.
        sql = "select "
        sql = sql & vbCrLf & "max(datatransazione) as Datareport "
        sql = sql & vbCrLf & "from partitadoppia "
        sql = sql & vbCrLf & "inner join partitadoppiaripartizioni "
        sql = sql & vbCrLf & "on "
        sql = sql & vbCrLf & "PartitaDoppiaRipartizioni.NumeroTransazione = partitadoppia.numerotransazione"
        sql = sql & vbCrLf & "and "
        sql = sql & vbCrLf & "PartitaDoppiaRipartizioni.IdSede = partitadoppia.idsede"

        rrcd0.Open(sql, cn, _
              CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


        If IsNt(rrcd0.Fields("DataReport").Value) = False And rrcd0.EOF = False Then
            Datafine.Text = rrcd0.Fields("DataReport").Value
        End If

        rrcd0.Close()
        Datainizio.Focus()

    End Sub

    ''' <summary>
    ''' Errors are ignored because Command4 may already have called Close_rrcd before the form
    ''' closed.
    ''' </summary>
    Private Sub StampaRipartizioni_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        Call Close_rrcd()
        Call Back_Form()
    End Sub

    Private Sub TraduciFormStampaRipartizioni()
        On Error Resume Next
        ' Sets label texts by the client language code. Any code not listed, including an empty
        ' one, gets the Case Else labels.
        Select Case Id_LinguaClient

            Case "EN"
                DatafinetransEtichetta.Text = "To"
                DatainiziotransEtichetta.Text = "From"
                Label21.Text = "Select Date"

            Case "ES"
                DatafinetransEtichetta.Text = "A"
                DatainiziotransEtichetta.Text = "Del"
                Label21.Text = "Seleccionar fecha"

            Case "PO"
                DatafinetransEtichetta.Text = "A"
                DatainiziotransEtichetta.Text = "De"
                Label21.Text = "Datas escolhidas"

            Case "FR"
                DatafinetransEtichetta.Text = "Un"
                DatainiziotransEtichetta.Text = "De"
                Label21.Text = "Choix Dates"

            Case Else
                DatafinetransEtichetta.Text = "Al"
                DatainiziotransEtichetta.Text = "Dal"
                Label21.Text = "Scelta date"

        End Select

    End Sub


End Class
