' Fills read-only counters on the form with row counts from the database, and switches the form's
' layout when its check boxes are clicked. ContaRighe runs a series of COUNT queries through the
' shared connection cn, building each one in the shared sql string from the fiscal-year date
' Id_DataEsercizio, the opening account Id_contoApertura and the per-machine table suffix NomePC.
' It writes each count into a text box, then derives TBoxCheck and TBox12 by subtracting values
' already shown in other boxes. ContaRigheDopo repeats one of those counts into TBox13. Every
' click handler looks only at Check1 to choose between RidimensionaSaldi and Ridimensiona.
Partial Friend Class Movimenti_Apertura
    Inherits System.Windows.Forms.Form

    Private Sub ContaRighe()
        ' On any error the errore block shows the message, passes the current sql text to
        ' SalvaInTxtComando and resumes at the next statement, so one failing query does not stop
        ' the remaining counters.
        On Error GoTo errore

        Dim Vt As Integer
        Dim rs As ADODB.Recordset

        Vt = 0
        sql = "Select Count(numeroTransazione) AS C  "
        sql = sql & vbCrLf & "FROM partitadoppiaApertureCanc P"
        ' Counts rows of the cancelled-openings table dated on the fiscal-year date, leaving out
        ' the opening account's own rows.
        sql = sql & vbCrLf & "WHere DataTransazione = " & StringaData(Id_DataEsercizio)
        sql = sql & vbCrLf & " AND NOT IdConto =" & Id_contoApertura
        rs = cn.Execute(sql)
        If Not rs.EOF Then
            Vt = rs.Fields(0).Value
        End If
        rs.Close()
        rs = Nothing
        '----
        TBox8.Text = FormatNumber(Vt, 0, , , )
        '--------------------------------
        Vt = 0
        sql = "Select Count(numeroTransazione) AS C  "
        sql = sql & vbCrLf & "FROM PartitaDoppia P"
        sql = sql & vbCrLf & "WHere DataTransazione = " & StringaData(Id_DataEsercizio)
        ' The Exists test keeps only rows of transactions that also have a row on the opening
        ' account at the same IdSede. Those rows are then counted without the opening-account row
        ' itself.
        sql = sql & vbCrLf & "AND Exists(Select NumeroTransazione From Partitadoppia B"
        sql = sql & vbCrLf & "              WHere NumeroTransazione= p.NumeroTransazione"
        sql = sql & vbCrLf & "              AND IdSede=P.IdSede      "
        sql = sql & vbCrLf & "              AND IdConto =" & Id_contoApertura
        sql = sql & vbCrLf & "            )"
        sql = sql & vbCrLf & " AND NOT IdConto =" & Id_contoApertura
        rs = cn.Execute(sql)
        If Not rs.EOF Then
            Vt = rs.Fields(0).Value
        End If
        rs.Close()
        rs = Nothing
        '----
        TBox9.Text = FormatNumber(Vt, 0, , , )

        Vt = 0
        sql = "Select Count(numeroTransazione) AS C  "
        ' The table name is the base name with NomePC appended, so each machine reads its own work
        ' table. This count has no filter.
        sql = sql & vbCrLf & "FROM TABApertureDaCancellare" & NomePC
        rs = cn.Execute(sql)
        If Not rs.EOF Then
            Vt = rs.Fields(0).Value
        End If
        rs.Close()
        rs = Nothing
        '----
        TBox10.Text = FormatNumber(Vt, 0, , , )

        Vt = 0
        sql = "Select Count(IdTransazione) AS C  "
        ' Only rows marked with Seleziona=1 are counted, again excluding the opening account.
        sql = sql & vbCrLf & "FROM TempAperture" & NomePC & "  WHERE Seleziona=1 "
        sql = sql & vbCrLf & " And not idconto = " & Id_contoApertura
        rs = cn.Execute(sql)
        If Not rs.EOF Then
            Vt = rs.Fields(0).Value
        End If
        rs.Close()
        rs = Nothing
        '----
        TBox11.Text = FormatNumber(Vt, 0, , , )

        Vt = 0
        sql = "Select Count(NumeroTransazione) AS C  "
        sql = sql & vbCrLf & "FROM    Partitadoppia "
        ' Counts PartitaDoppia rows whose transaction number appears in this machine's to-delete
        ' table, limited to IdSede 1 and to accounts other than the opening one.
        sql = sql & vbCrLf & " where exists (Select NumeroTransazione FROM   TABApertureDaCancellare" & NomePC & ""
        sql = sql & vbCrLf & " where numeroTransazione = partitadoppia.numeroTransazione ) and idsede = 1"
        sql = sql & vbCrLf & " And not idconto = " & Id_contoApertura
        rs = cn.Execute(sql)
        If Not rs.EOF Then
            Vt = rs.Fields(0).Value
        End If
        rs.Close()
        rs = Nothing
        '----
        TBox14.Text = FormatNumber(Vt, 0, , , )

        Vt = 0
        '--------------------------------
        Vt = 0
        ' TBox2 is filled elsewhere. Each value is read back with CInt from the formatted text.
        ' Example: TBox2 100, TBox8 10, TBox9 85 gives TBoxCheck 5.
        Vt = CInt(TBox2.Text)

        Vt = Vt - CInt(TBox8.Text)
        '----
        Vt = Vt - CInt(TBox9.Text)
        TBoxCheck.Text = FormatNumber(Vt, 0, , , )
        '-------------------
        Vt = 0

        '----
        Vt = CInt(TBox9.Text)

        ' TBox12 is the number of opening rows not selected in the temp table. Example: TBox9 85
        ' minus TBox11 80 gives 5.
        Vt = Vt - CInt(TBox11.Text)

        '----
        TBox12.Text = FormatNumber(Vt, 0, , , )

        Vt = 0
        ' The next five counts all read this machine's balances table and leave out the opening
        ' account. They split its rows by SaldoTot and IDContatto: zero total with IDContatto 0,
        ' zero total with IDContatto above 0, any zero total, all three other balances zero, and a
        ' non-zero total.
        sql = "Select Count(Id) AS C  "
        sql = sql & vbCrLf & "FROM  TempSaldiAperture" & NomePC & " AS P"
        sql = sql & vbCrLf & "WHere   NOT IdConto =" & Id_contoApertura
        sql = sql & vbCrLf & " AND (SaldoTot = 0 AND IDContatto=0 )"
        rs = cn.Execute(sql)
        If Not rs.EOF Then
            Vt = rs.Fields(0).Value
        End If
        rs.Close()
        rs = Nothing
        '----
        TBox3.Text = FormatNumber(Vt, 0, , , )

        Vt = 0
        sql = "Select Count(Id) AS C  "
        sql = sql & vbCrLf & "FROM  TempSaldiAperture" & NomePC & " AS P"
        sql = sql & vbCrLf & "WHere   NOT IdConto =" & Id_contoApertura
        sql = sql & vbCrLf & " AND (SaldoTot = 0 AND IDContatto>0)"
        rs = cn.Execute(sql)
        If Not rs.EOF Then
            Vt = rs.Fields(0).Value
        End If
        rs.Close()
        rs = Nothing
        '----
        TBox4.Text = FormatNumber(Vt, 0, , , )

        Vt = 0
        sql = "Select Count(Id) AS C  "
        sql = sql & vbCrLf & "FROM  TempSaldiAperture" & NomePC & " AS P"
        sql = sql & vbCrLf & "WHere   NOT IdConto =" & Id_contoApertura
        sql = sql & vbCrLf & " AND (SaldoTot = 0)"
        rs = cn.Execute(sql)
        If Not rs.EOF Then
            Vt = rs.Fields(0).Value
        End If
        rs.Close()
        rs = Nothing
        '----
        TBox5.Text = FormatNumber(Vt, 0, , , )

        Vt = 0
        sql = "Select Count(Id) AS C  "
        sql = sql & vbCrLf & "FROM  TempSaldiAperture" & NomePC & " AS P"
        sql = sql & vbCrLf & "WHere   NOT IdConto =" & Id_contoApertura
        sql = sql & vbCrLf & " AND (SaldoVal = 0) AND (SaldoProg = 0) AND (SaldoSedeC = 0)"
        rs = cn.Execute(sql)
        If Not rs.EOF Then
            Vt = rs.Fields(0).Value
        End If
        rs.Close()
        rs = Nothing
        '----
        TBox6.Text = FormatNumber(Vt, 0, , , )

        Vt = 0
        sql = "Select Count(Id) AS C  "
        sql = sql & vbCrLf & "FROM  TempSaldiAperture" & NomePC & " AS P"
        sql = sql & vbCrLf & "WHere   NOT IdConto =" & Id_contoApertura
        sql = sql & vbCrLf & " AND NOT (SaldoTot = 0)"
        rs = cn.Execute(sql)
        If Not rs.EOF Then
            Vt = rs.Fields(0).Value
        End If
        rs.Close()
        rs = Nothing
        '----
        TBox7.Text = FormatNumber(Vt, 0, , , )

        Vt = 0

        Exit Sub
' Reached from any failing statement. Resume Next returns to the statement after the one that
' raised the error.
errore:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next

    End Sub
    ''' <summary>
    ''' Runs the same opening-transaction count that ContaRighe puts in TBox9, but writes it to
    ''' TBox13, so the two boxes can be compared after a step has run between the calls.
    ''' </summary>
    Private Sub ContaRigheDopo()
        On Error GoTo errore

        Dim Vt As Integer
        Dim rs As ADODB.Recordset
        '--------------------------------
        Vt = 0
        sql = "Select Count(numeroTransazione) AS C  "
        sql = sql & vbCrLf & "FROM PartitaDoppia P"
        sql = sql & vbCrLf & "WHere DataTransazione = " & StringaData(Id_DataEsercizio)
        sql = sql & vbCrLf & "AND Exists(Select NumeroTransazione From Partitadoppia B"
        sql = sql & vbCrLf & "              WHere NumeroTransazione= p.NumeroTransazione"
        sql = sql & vbCrLf & "              AND IdSede=P.IdSede      "
        sql = sql & vbCrLf & "              AND IdConto =" & Id_contoApertura
        sql = sql & vbCrLf & "            )"
        sql = sql & vbCrLf & " AND NOT IdConto =" & Id_contoApertura
        rs = cn.Execute(sql)
        If Not rs.EOF Then
            Vt = rs.Fields(0).Value
        End If
        rs.Close()
        rs = Nothing
        '----
        TBox13.Text = FormatNumber(Vt, 0, , , )

        Vt = 0

        Exit Sub
errore:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next

    End Sub

    ''' <summary>
    ''' A CheckState of 1 (checked) selects the balances layout. Any other state restores the plain
    ''' layout.
    ''' </summary>
    Private Sub Check1_Click(eventSender As Object, eventArgs As EventArgs) Handles Check1.Click
        If Check1.CheckState = 1 Then
            RidimensionaSaldi()
        Else
            Ridimensiona()
        End If

    End Sub
    ''' <summary>
    ''' CheckBox1 through CheckBox5 do not test their own state. Each one re-applies the layout
    ''' chosen by Check1, so clicking them only refreshes the current layout.
    ''' </summary>
    Private Sub CheckBox1_Click(eventSender As Object, eventArgs As EventArgs) Handles CheckBox1.Click
        If Check1.CheckState = 1 Then
            RidimensionaSaldi()
        Else
            Ridimensiona()
        End If

    End Sub
    Private Sub CheckBox2_Click(eventSender As Object, eventArgs As EventArgs) Handles CheckBox2.Click
        If Check1.CheckState = 1 Then
            RidimensionaSaldi()
        Else
            Ridimensiona()
        End If

    End Sub
    Private Sub CheckBox3_Click(eventSender As Object, eventArgs As EventArgs) Handles CheckBox3.Click
        If Check1.CheckState = 1 Then
            RidimensionaSaldi()
        Else
            Ridimensiona()
        End If

    End Sub
    Private Sub CheckBox4_Click(eventSender As Object, eventArgs As EventArgs) Handles CheckBox4.Click
        If Check1.CheckState = 1 Then
            RidimensionaSaldi()
        Else
            Ridimensiona()
        End If

    End Sub
    Private Sub CheckBox5_Click(eventSender As Object, eventArgs As EventArgs) Handles CheckBox5.Click
        If Check1.CheckState = 1 Then
            RidimensionaSaldi()
        Else
            Ridimensiona()
        End If

    End Sub


End Class
