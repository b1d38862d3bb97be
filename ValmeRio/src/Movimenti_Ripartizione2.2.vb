' Computes euro and local-currency balances for split transactions and lets the user open
' "Sm_Conti" from a selected grid row. Two routines build an ADODB SQL query that sums deposits
' and withdrawals over partitadoppia rows joined to PartitaDoppiaRipartizioni and conti. The query
' is narrowed by the form's transaction number and date boxes and by the shared C_Sede, C_Valuta
' and C_Progetto values, and each routine writes received minus paid into s_euro and s_locale. The
' summary routine also filters on N_transizione and Sede_Passaggio, which the three grid buttons
' fill before opening "Sm_Conti" and hiding this form. Closing the form resets both values to 0.
Imports ADODB

Partial Class Movimenti_Ripartizione2
    Inherits Form

    ''' <summary>
    ''' Reaches its result only through s_euro and s_locale; the six totals are shared fields reset
    ''' here, so a query that yields nothing usable leaves both balances at 0.00. Under On Error
    ''' Resume Next a failing statement is skipped, so a non-numeric transaction number makes CLng
    ''' fail and the query runs without that filter.
    ''' </summary>
    Private Sub Calcola_totaliControllo()
        On Error Resume Next
        Ricevuto_euro = 0
        Pagato_euro = 0
        Ricevuto_locale = 0
        Pagato_locale = 0
        Saldo_euro = 0
        Saldo_locale = 0


        sql = "SELECT"
        sql = sql & vbCrLf & " SUM(partitadoppia.ImportoDepositi) AS ImportoDepositi,"
        sql = sql & vbCrLf & " SUM(partitadoppia.ImportoPrelievi) AS ImportoPrelievi,"
        sql = sql & vbCrLf & " SUM(partitadoppia.EuroDepositi) AS EuroDepositi,"
        sql = sql & vbCrLf & " SUM(partitadoppia.EuroPrelievi) AS EuroPrelievi"

        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " PartitaDoppiaRipartizioni"
        sql = sql & vbCrLf & " INNER JOIN partitadoppia ON PartitaDoppiaRipartizioni.NumeroTransazione = partitadoppia.NumeroTransazione and "

        ' The join matches on both NumeroTransazione and idsede, so a split row is paired only
        ' with the entry of the same number at the same site.
        sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.idsede = partitadoppia.idsede INNER JOIN conti ON conti.Idconto = partitadoppia.Idconto"

        ' Because " Where " is always written here, the later InStr checks for "Where" always find
        ' it and append " and ", never a second where.
        sql = sql & vbCrLf & " Where "

        sql = sql & vbCrLf & "  (Not (partitadoppia.idconto = " & C_F_IdContoTransitorio & "))"

        'importante perchè escude automaticamente le ripartizioni di passaggio
        sql = sql & vbCrLf & "   and     (conti.idmastro = 1 OR  conti.idmastro = 4)"

        ' The origin filter is added only when IsNothing.IsNt does not flag the transaction number
        ' box.
        If Not IsNothing.IsNt(Numerotransazione.Text) Then
            sql = sql & vbCrLf & "  and PartitaDoppiaRipartizioni.NumeroTransazioneOrigine=" & CLng(Numerotransazione.Text)
        End If

        If Not IsNothing.IsNt(C_Sede) Then
            sql = sql & vbCrLf & "  and PartitaDoppiaRipartizioni.idsedeorigine=" & C_Sede
        End If


        Dim DataA As Date
        Dim DataB As String

        ' When both dates are present, BETWEEN includes both ends and filters on DataTransazione,
        ' as a single date does.
        If IsDate(DataInizio.Text) And Not IsNothing.IsNt(DataFine.Text) Then
            sql = sql & vbCrLf & " and partitadoppia.DataTransazione between "
            sql = sql & StringaData(CDate(DataInizio.Text))
            sql = sql & vbCrLf & " and "
            sql = sql & StringaData(CDate(DataFine.Text))
        Else
            ' Only the end date is used, either when it is the sole date or when the start box
            ' holds no valid date. The bound is the day after with a strict <, so the whole end
            ' day passes. DateSerial rolls day overflow into the next month, so day 31 of month 1
            ' gives day 1 of month 2.
            If Not IsNothing.IsNt(DataFine.Text) Then
                DataA = DateSerial(Year(DataFine.Text), Month(DataFine.Text), Day(DataFine.Text))
                ' DataB is a String, so the date is turned into text here and Year, Month and Day
                ' parse it back; month and day are written without zero padding.
                DataB = DateSerial(Year(DataFine.Text), Month(DataFine.Text), Day(DataFine.Text) + 1)
                If InStr(1, sql, "Where", vbBinaryCompare) = 0 Then
                    sql = sql & vbCrLf & "  where "
                Else
                    sql = sql & vbCrLf & " and "
                End If
                sql = sql & vbCrLf & " partitadoppia.DataTransazione < "
                sql = sql & vbCrLf & "  CONVERT(DATETIME, '"
                sql = sql & Year(DataB) & "-"
                sql = sql & Month(DataB) & "-"
                sql = sql & Day(DataB) & "', 102)"
            Else
                If Not IsNothing.IsNt(DataInizio.Text) Then
                    DataA = DateSerial(Year(DataInizio.Text), Month(DataInizio.Text), Day(DataInizio.Text))
                    ' Only a start date: the bound is the day before with a strict >. Day 0 rolls
                    ' back to the last day of the previous month, so day 1 of month 3 gives the
                    ' last day of month 2.
                    DataB = DateSerial(Year(DataInizio.Text), Month(DataInizio.Text), Day(DataInizio.Text) - 1)
                    If InStr(1, sql, "Where", vbBinaryCompare) = 0 Then
                        sql = sql & vbCrLf & "  where "
                    Else
                        sql = sql & vbCrLf & " and "
                    End If
                    sql = sql & vbCrLf & " partitadoppia.DataTransazione > "
                    sql = sql & vbCrLf & "  CONVERT(DATETIME, '"
                    sql = sql & Year(DataB) & "-"
                    sql = sql & Month(DataB) & "-"
                    sql = sql & Day(DataB) & "', 102)"
                End If
            End If
        End If

        ' Currency and project filters apply only when the shared values are set, each adding an
        ' AND condition.
        If Not IsNothing.IsNt(C_Valuta) Then
            sql = sql & vbCrLf & " and partitadoppia.idValuta = " & C_Valuta
        End If

        If Not IsNothing.IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and partitadoppia.idprogettorendiconto = " & C_Progetto
        End If

        ' rrcd0 and cn are shared; the recordset is closed after reading so the next Open, from
        ' either routine, starts on a closed recordset.
        With rrcd0
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' An aggregate with no GROUP BY returns one row even when no rows match, with NULL
            ' sums; the IsNt checks below keep the zeroed totals in that case.
            If Not .EOF Then
                If Not IsNothing.IsNt(.Fields("eurodepositi").Value) Then
                    Ricevuto_euro = .Fields("eurodepositi").Value
                End If
                If Not IsNothing.IsNt(.Fields("europrelievi").Value) Then
                    ' Pagato_euro is 0 at this point, so the addition gives the same result as a
                    ' plain assignment.
                    Pagato_euro = Pagato_euro + .Fields("europrelievi").Value
                End If

                If Not IsNothing.IsNt(.Fields("importodepositi").Value) Then
                    Ricevuto_locale = .Fields("importodepositi").Value
                End If
                If Not IsNothing.IsNt(.Fields("importoprelievi").Value) Then
                    Pagato_locale = Pagato_locale + .Fields("importoprelievi").Value
                End If
            End If
            .Close()
        End With

        ' Balance is received minus paid; deposits of 150 and withdrawals of 40.5 give 109.5,
        ' shown by FormatNumber with two decimals.
        Saldo_euro = Ricevuto_euro - Pagato_euro
        Saldo_locale = Ricevuto_locale - Pagato_locale

        s_euro.Text = FormatNumber(Saldo_euro, 2)
        s_locale.Text = FormatNumber(Saldo_locale, 2)
        Exit Sub
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Builds the same query as Calcola_totaliControllo, adds the N_transizione and Sede_Passaggio
    ''' filter, and writes to the same two balance boxes.
    ''' </summary>
    Private Sub Calcola_totaliRiassunto()
        On Error Resume Next
        Ricevuto_euro = 0
        Pagato_euro = 0
        Ricevuto_locale = 0
        Pagato_locale = 0
        Saldo_euro = 0
        Saldo_locale = 0


        sql = "SELECT"
        sql = sql & vbCrLf & " SUM(partitadoppia.ImportoDepositi) AS ImportoDepositi,"
        sql = sql & vbCrLf & " SUM(partitadoppia.ImportoPrelievi) AS ImportoPrelievi,"
        sql = sql & vbCrLf & " SUM(partitadoppia.EuroDepositi) AS EuroDepositi,"
        sql = sql & vbCrLf & " SUM(partitadoppia.EuroPrelievi) AS EuroPrelievi"

        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " PartitaDoppiaRipartizioni"
        sql = sql & vbCrLf & " INNER JOIN partitadoppia ON PartitaDoppiaRipartizioni.NumeroTransazione = partitadoppia.NumeroTransazione and "

        sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.idsede = partitadoppia.idsede INNER JOIN conti ON conti.Idconto = partitadoppia.Idconto"

        sql = sql & vbCrLf & " Where "

        sql = sql & vbCrLf & "  (Not (partitadoppia.idconto = " & C_F_IdContoTransitorio & "))"

        'importante perchè escude automaticamente le ripartizioni di passaggio
        sql = sql & vbCrLf & "   and     (conti.idmastro = 1 OR  conti.idmastro = 4)"

        If Not IsNothing.IsNt(Numerotransazione.Text) Then
            sql = sql & vbCrLf & "  and PartitaDoppiaRipartizioni.NumeroTransazioneOrigine=" & CLng(Numerotransazione.Text)
        End If

        If Not IsNothing.IsNt(C_Sede) Then
            sql = sql & vbCrLf & "  and PartitaDoppiaRipartizioni.idsedeorigine=" & C_Sede
        End If

        Dim DataA As Date
        Dim DataB As String

        If IsDate(DataInizio.Text) And Not IsNothing.IsNt(DataFine.Text) Then
            sql = sql & vbCrLf & " and partitadoppia.DataTransazione between "
            sql = sql & StringaData(CDate(DataInizio.Text))
            sql = sql & vbCrLf & " and "
            sql = sql & StringaData(CDate(DataFine.Text))
        Else
            If Not IsNothing.IsNt(DataFine.Text) Then
                DataA = DateSerial(Year(DataFine.Text), Month(DataFine.Text), Day(DataFine.Text))
                DataB = DateSerial(Year(DataFine.Text), Month(DataFine.Text), Day(DataFine.Text) + 1)
                If InStr(1, sql, "Where", vbBinaryCompare) = 0 Then
                    sql = sql & vbCrLf & "  where "
                Else
                    sql = sql & vbCrLf & " and "
                End If
                sql = sql & vbCrLf & " partitadoppia.DataTransazione < "
                sql = sql & vbCrLf & "  CONVERT(DATETIME, '"
                sql = sql & Year(DataB) & "-"
                sql = sql & Month(DataB) & "-"
                sql = sql & Day(DataB) & "', 102)"
            Else
                If Not IsNothing.IsNt(DataInizio.Text) Then
                    DataA = DateSerial(Year(DataInizio.Text), Month(DataInizio.Text), Day(DataInizio.Text))
                    DataB = DateSerial(Year(DataInizio.Text), Month(DataInizio.Text), Day(DataInizio.Text) - 1)
                    If InStr(1, sql, "Where", vbBinaryCompare) = 0 Then
                        sql = sql & vbCrLf & "  where "
                    Else
                        sql = sql & vbCrLf & " and "
                    End If
                    sql = sql & vbCrLf & " partitadoppia.DataTransazione > "
                    sql = sql & vbCrLf & "  CONVERT(DATETIME, '"
                    sql = sql & Year(DataB) & "-"
                    sql = sql & Month(DataB) & "-"
                    sql = sql & Day(DataB) & "', 102)"
                End If
            End If
        End If
        ' The filter is added only when both values pass IsNt. It can stack with the transaction
        ' number filter above; since both compare NumeroTransazioneOrigine, differing values match
        ' no rows and the balances show 0.00.
        If Not IsNothing.IsNt(N_transizione) And Not IsNothing.IsNt(Sede_Passaggio) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.NumeroTransazioneOrigine = " & N_transizione
            sql = sql & vbCrLf & " and PartitaDoppiaRipartizioni.IdSedeOrigine = " & Sede_Passaggio
        End If


        If Not IsNothing.IsNt(C_Valuta) Then
            sql = sql & vbCrLf & " and  partitadoppia.idValuta = " & C_Valuta
        End If

        If Not IsNothing.IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and  partitadoppia.idprogettorendiconto = " & C_Progetto
        End If

        With rrcd0
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsNothing.IsNt(.Fields("eurodepositi").Value) Then
                    Ricevuto_euro = .Fields("eurodepositi").Value
                End If
                If Not IsNothing.IsNt(.Fields("europrelievi").Value) Then
                    Pagato_euro = Pagato_euro + .Fields("europrelievi").Value
                End If

                If Not IsNothing.IsNt(.Fields("importodepositi").Value) Then
                    Ricevuto_locale = .Fields("importodepositi").Value
                End If
                If Not IsNothing.IsNt(.Fields("importoprelievi").Value) Then
                    Pagato_locale = Pagato_locale + .Fields("importoprelievi").Value
                End If
            End If
            .Close()
        End With

        Saldo_euro = Ricevuto_euro - Pagato_euro
        Saldo_locale = Ricevuto_locale - Pagato_locale

        s_euro.Text = FormatNumber(Saldo_euro, 2)
        s_locale.Text = FormatNumber(Saldo_locale, 2)
        Exit Sub
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Clears the shared transaction and site so a later open of this form or of "Sm_Conti" does
    ''' not reuse the old selection, then calls Back_Form.
    ''' </summary>
    Private Sub Movimenti_Ripartizione2_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next

        N_transizione = 0
        Sede_Passaggio = 0
        Back_Form()
    End Sub

    ''' <summary>
    ''' Selects the whole text on entry so typing replaces the previous number.
    ''' </summary>
    Private Sub Numerotransazione_Enter(sender As Object, e As EventArgs) Handles Numerotransazione.Enter
        With Numerotransazione
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Enter (13) or Tab (9) moves focus to DataCombo2; the key is otherwise passed through
    ''' unchanged.
    ''' </summary>
    Private Sub Numerotransazione_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Numerotransazione.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            DataCombo2.Focus()
        End If
        e.KeyChar = Chr(KeyAscii)
        ' KeyAscii is never changed above, so the key is swallowed only when its character code is
        ' already 0.
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Reads the origin transaction and site from the current row of DataGridContollo, records the
    ''' scroll and row position in PosStart1 and PosDgv1 for later restoring, then opens "Sm_Conti"
    ''' and hides this form.
    ''' </summary>
    Private Sub Command1_Click_1(sender As Object, e As EventArgs) Handles Command1.Click
        N_transizione = 0
        Sede_Passaggio = 0

        If IsNothing.IsNt(DataGridContollo.Rows.Count) Then Exit Sub
        On Error Resume Next
        '** Controllo x la posizione x ripristino
        PosStart1 = DataGridContollo.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGridContollo.CurrentRow.Index

        ' An empty origin cell ends the handler before any value is copied, leaving both shared
        ' values at 0.
        If IsNothing.IsNt(DataGridContollo.Rows(DataGridContollo.CurrentRow.Index).Cells.Item("numerotransazioneorigine").Value) Then Exit Sub
        N_transizione = DataGridContollo.Rows(DataGridContollo.CurrentRow.Index).Cells.Item("numerotransazioneorigine").Value
        Sede_Passaggio = DataGridContollo.Rows(DataGridContollo.CurrentRow.Index).Cells.Item("IdSedeOrigine").Value

        On Error Resume Next
        ' Opening "Sm_Conti" needs both transaction and site; if either is flagged by IsNt the
        ' form stays open and nothing else happens.
        If IsNothing.IsNt(N_transizione) Or IsNothing.IsNt(Sede_Passaggio) Then Exit Sub
        LoadForm("Sm_Conti", True)
        Me.Hide()
    End Sub


    ''' <summary>
    ''' Works like Command1_Click_1 but reads from DataGridRiassunto, using its numerotransazione
    ''' and IdSede columns instead of the origin columns.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        N_transizione = 0
        Sede_Passaggio = 0

        If IsNothing.IsNt(DataGridRiassunto.Rows.Count) Then Exit Sub
        On Error Resume Next
        '** Controllo x la posizione x ripristino
        PosStart1 = DataGridRiassunto.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGridRiassunto.CurrentRow.Index

        If IsNothing.IsNt(DataGridRiassunto.Rows(DataGridRiassunto.CurrentRow.Index).Cells.Item("numerotransazione").Value) Then Exit Sub

        N_transizione = DataGridRiassunto.Rows(DataGridRiassunto.CurrentRow.Index).Cells.Item("numerotransazione").Value
        Sede_Passaggio = DataGridRiassunto.Rows(DataGridRiassunto.CurrentRow.Index).Cells.Item("IdSede").Value


        On Error Resume Next
        If IsNothing.IsNt(N_transizione) Or IsNothing.IsNt(Sede_Passaggio) Then Exit Sub

        LoadForm("Sm_Conti", True)
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Same flow for DataGridDett, also taking numerotransazione and IdSede from the current row.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        N_transizione = 0
        Sede_Passaggio = 0

        If IsNothing.IsNt(DataGridDett.Rows.Count) Then Exit Sub
        On Error Resume Next
        '** Controllo x la posizione x ripristino
        PosStart1 = DataGridDett.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGridDett.CurrentRow.Index

        If IsNothing.IsNt(DataGridDett.Rows(DataGridDett.CurrentRow.Index).Cells.Item("numerotransazione").Value) Then Exit Sub
        N_transizione = DataGridDett.Rows(DataGridDett.CurrentRow.Index).Cells.Item("numerotransazione").Value
        Sede_Passaggio = DataGridDett.Rows(DataGridDett.CurrentRow.Index).Cells.Item("IdSede").Value


        On Error Resume Next
        If IsNothing.IsNt(N_transizione) Or IsNothing.IsNt(Sede_Passaggio) Then Exit Sub

        LoadForm("Sm_Conti", True)
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Runs one resize routine, chosen by the first checked box in the order Check1, Check2,
    ''' Check3; with none checked nothing runs.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        If Check1.CheckState = CheckState.Checked Then
            RidimensionaControllo()
        ElseIf Check2.CheckState = CheckState.Checked Then
            RidimensionaRiassunto()
        ElseIf Check3.CheckState = CheckState.Checked Then
            RidimensionaDett()
        End If
    End Sub


End Class
