' Emits a batch of supplier payment rows flagged Emetti = 1 and Manuale = 2 for the chosen bank.
' The click handler first checks the bank and the typed date, and refuses a batch whose rows fall
' into more than one grouped combination. It then gives every matching row a payment number, the
' batch number and the typed date. All reads and writes go through the shared ADODB recordset
' rrcd0 over connection cn, so each step closes it before the next query reopens it. After the
' rows are written, SalvataggioDistinta runs and a series of updates copies the bank's coordinates
' onto FornitoriEmettiPagamenti rows with the same batch number.
Imports ADODB

Partial Class PagamentiEmissione4
    Inherits System.Windows.Forms.Form

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim C_numeropagamento As Double
        ' C_progetto and C_sedecompetenza remember the project and sede of the previous row in the
        ' loop below, so that a change between consecutive rows can be detected.
        Dim C_progetto As Double
        Dim C_sedecompetenza As Double
        ' Both checks return before any query runs, so nothing is read or written without a bank
        ' and a date that IsDate accepts.
        If IsNt(C_BancaFiltra) = True Then
            MsgBox("Scegli la banca !!!")
            DataGrid2.Focus()
            Exit Sub
        End If
        If IsNt(TextBox2.Text) = True Or IsDate(TextBox2.Text) = False Then
            MsgBox("Data Errata!!!")
            DataGrid2.Focus()
            Exit Sub
        End If
        TextBox1.Text = TextBox2.Text
        ' DateSerial rolls overflowing days into the next month or year: day 29 of December plus 5
        ' gives day 3 of January of the following year.
        TextBox3.Text = DateSerial(Year(TextBox2.Text), Month(TextBox2.Text), Day(TextBox2.Text) + 5)

        If IsNt(C_numerodistinta) = True Then

            Exit Sub
        End If

        ' Totals the batch's rows for each combination of bank, account, currency and flags, using
        ' the presentation date of the grid row at PosDgv2 as formatted by StringaData. Rows that
        ' differ in any grouped column, such as a euro row and a foreign-currency row, form
        ' separate groups.
        sql = " SELECT"

        sql = sql & vbCrLf & " FEPT.CodiceSia  "
        sql = sql & vbCrLf & " ,BS.nomeconto"
        sql = sql & vbCrLf & " , FEPT.MioAbi  "
        sql = sql & vbCrLf & " , FEPT.MioCab  "
        sql = sql & vbCrLf & " , FEPT.MioCCorrente  "
        sql = sql & vbCrLf & " , FEPT.MioIBAN"
        sql = sql & vbCrLf & " , V.Descrizione"
        sql = sql & vbCrLf & " , Sum(FEPT.ImportoPagamento) As Importo  "
        sql = sql & vbCrLf & " , Sum(FEPT.ImportoRitenuta) as Ritenuta  "
        sql = sql & vbCrLf & " , Sum(FEPT.ImportoPagamentoVal) ImportoVal  "
        sql = sql & vbCrLf & " , Sum(FEPT.ImportoRitenutaVal) AS RitenutaVal  "
        sql = sql & vbCrLf & " , FEPT.NumeroDistinta  "
        sql = sql & vbCrLf & " , FEPT.DataPresentazione  "
        sql = sql & vbCrLf & " , FEPT.Estero  "
        sql = sql & vbCrLf & " , FEPT.Manuale  "
        sql = sql & vbCrLf & " , FEPT.Sepa  "
        sql = sql & vbCrLf & " , FEPT.Emetti  "
        sql = sql & vbCrLf & " , FEPT.IDBanca  "
        sql = sql & vbCrLf & " , FEPT.IdValuta"
        sql = sql & vbCrLf & " FROM"
        sql = sql & vbCrLf & " FornitoriPreparaPagamentiManServer FEPT"
        sql = sql & vbCrLf & " Left Join Valute V on V.ID = FEPT.IdValuta"
        sql = sql & vbCrLf & " INNER JOIN BancheSedi BS ON FEPT.IDBanca = BS.IDConto"
        sql = sql & vbCrLf & " Where Emetti = 1"
        sql = sql & vbCrLf & " AND Manuale = 2"
        sql = sql & vbCrLf & " And NumeroDistinta = " & C_numerodistinta
        sql = sql & vbCrLf & " And FEPT.IDBanca=" & C_BancaFiltra
        sql = sql & vbCrLf & " And DataPresentazione = " & StringaData(DataGrid2.Rows.Item(PosDgv2).Cells("DataPresentazione").Value)
        sql = sql & vbCrLf & "GROUP BY "
        sql = sql & vbCrLf & " FEPT.CodiceSia  "
        sql = sql & vbCrLf & " ,BS.nomeconto"
        sql = sql & vbCrLf & " , FEPT.MioAbi  "
        sql = sql & vbCrLf & " , FEPT.MioCab  "
        sql = sql & vbCrLf & " , FEPT.MioCCorrente  "
        sql = sql & vbCrLf & " , FEPT.MioIBAN"
        sql = sql & vbCrLf & " , V.Descrizione"
        sql = sql & vbCrLf & " , FEPT.NumeroDistinta  "
        sql = sql & vbCrLf & " , FEPT.DataPresentazione  "
        sql = sql & vbCrLf & " , FEPT.Estero  "
        sql = sql & vbCrLf & " , FEPT.Manuale  "
        sql = sql & vbCrLf & " , FEPT.Sepa  "
        sql = sql & vbCrLf & " , FEPT.Emetti  "
        sql = sql & vbCrLf & " , FEPT.IDBanca  "
        sql = sql & vbCrLf & " , FEPT.IdValuta"

        With rrcd0
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If .EOF = False Then
                ' With a keyset cursor, moving to the last row and back makes RecordCount reflect
                ' the whole result before it is tested.
                .MoveLast()
                .MoveFirst()
                ' More than one group means the selection mixes accounts, currencies or flags. The
                ' click stops with rrcd0 already closed, so a later Open on it does not fail.
                If .RecordCount > 1 Then
                    MsgBox("Sono state selezionate più distinte, correggere!!!!")
                    .Close()
                    Exit Sub
                End If
            End If
            .Close()
        End With

        Azzera()
        ' From here on, an error shows its message, logs the last SQL and stops the emission.
        ' Later steps do not run after a failure.
        On Error GoTo ErroriEmissioneDistinta
        ' Id_Distinta keeps the batch number for the bank-detail updates at the end of the method.
        Id_Distinta = C_numerodistinta
        Dim Numerodistinta As Integer = C_numerodistinta
        Dim datapresentazione As Date = CDate(TextBox2.Text)
        With rrcd0
            sql = "SELECT IdBanca, NumeroDistinta , datapresentazione FROM " _
        & "FornitoriPreparaPagamentiManServer"
            sql = sql & vbCrLf & " Where Emetti = 1"
            sql = sql & vbCrLf & " AND Manuale = 2"
            sql = sql & vbCrLf & " AND NumeroDistinta = " & Numerodistinta
            sql = sql & vbCrLf & " and IdBanca = " & C_BancaFiltra
            ' P_Sepa and P_euro each keep only currency 1001 rows, P_Sepa also requires Sepa = 1,
            ' and P_Estero requires Estero = 1. The row query below repeats the same filters, so
            ' both queries see the same rows.
            If P_Sepa = True Then
                sql = sql & vbCrLf & " And Sepa = 1"
                sql = sql & vbCrLf & " and idvaluta = 1001"
            End If
            If P_Estero = True Then
                sql = sql & vbCrLf & " and Estero = 1"
            End If
            If P_euro = True Then
                sql = sql & vbCrLf & " and idvaluta = 1001"
            End If
            sql = sql & vbCrLf & " Group By IdBanca, NumeroDistinta, datapresentazione"
            With rrcd0
                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' When the filters leave no rows, the method stops before any row is changed and
                ' closes rrcd0 first.
                If .EOF = True Then
                    .Close()
                    MsgBox("Nulla da registrare !!!")
                    Exit Sub
                End If
                .MoveLast()
                .MoveFirst()
                Dim records As Integer = .RecordCount

                ' The batch number is taken from the first grouped row. It and the typed date are
                ' passed to SalvataggioDistinta.
                Numerodistinta = .Fields("NumeroDistinta").Value
                datapresentazione = CDate(TextBox2.Text)
                .Close()
            End With
        End With
        ' Opens the matching rows with a keyset cursor and pessimistic locking, so each one can be
        ' edited in place and written back with Update.
        sql = "select * from " _
                    & "FornitoriPreparaPagamentiManServer"
        sql = sql & vbCrLf & " Where Emetti = 1"
        sql = sql & vbCrLf & " AND Manuale = 2"
        sql = sql & vbCrLf & " AND NumeroDistinta = " & Numerodistinta
        sql = sql & vbCrLf & " and IdBanca = " & C_BancaFiltra
        If P_Sepa = True Then
            sql = sql & vbCrLf & " And Sepa = 1"
            sql = sql & vbCrLf & " and idvaluta = 1001"
        End If
        If P_Estero = True Then
            sql = sql & vbCrLf & " and Estero = 1"
        End If
        If P_euro = True Then
            sql = sql & vbCrLf & " and idvaluta = 1001"
        End If
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ProgressBar1.Visible = True

        With rrcd0
            If Not .EOF Then
                .MoveLast()
                PP = 0
                P = 0

                ' Each row advances the bar by Maximum divided by the row count: with Maximum 100
                ' and 8 rows the step is computed as 100 / 8 = 12.5.
                P = ProgressBar1.Maximum / .RecordCount
                .MoveFirst()
            End If
        End With


        With rrcd0

            Dim Numeropagamento As Integer
            Dim C_fornitori As String = ""
            Do While Not .EOF
                ' For each row the stored NumeroPagamento is used, and F_NumeroPagamento is called
                ' only when that field is null.
                Numeropagamento = If(IsDBNull(.Fields("NumeroPagamento").Value), F_NumeroPagamento(), .Fields("NumeroPagamento").Value)
                If IsNt(C_numeropagamento) = True Then
                    If IsNt(Numeropagamento) = True Then
                        Numeropagamento = F_NumeroPagamento()
                    End If
                    C_progetto = .Fields("idprogettoRendiconto").Value
                    C_sedecompetenza = .Fields("idSedeCompetenza").Value
                    C_fornitori = "Invio Fondi "
                End If

                ' When either the project or the sede differs from the previous row, the number is
                ' looked up again in the same way and the trackers move to the new row's values.
                If Not (C_progetto = .Fields("idprogettoRendiconto").Value) Or Not (C_sedecompetenza = .Fields("idSedeCompetenza").Value) Then
                    Numeropagamento = If(IsDBNull(.Fields("NumeroPagamento").Value), F_NumeroPagamento(), .Fields("NumeroPagamento").Value)
                    If IsNt(Numeropagamento) = True Then
                        Numeropagamento = F_NumeroPagamento()
                    End If
                    C_progetto = .Fields("idprogettoRendiconto").Value
                    C_sedecompetenza = .Fields("idSedeCompetenza").Value
                End If
                If IsNt(Numeropagamento) = True Then
                    Numeropagamento = F_NumeroPagamento()
                End If
                ' Every matched row gets the payment number, the batch number read above, today's
                ' date as DataFattura and the fixed note. Update then writes the row back under
                ' the pessimistic lock.
                .Fields("NumeroPagamento").Value = Numeropagamento
                .Fields("NumeroDistinta").Value = Numerodistinta
                ' Each record gets the typed date text, the same date the batch is saved with.
                .Fields("Datapresentazione").Value = TextBox2.Text
                .Fields("DataFattura").Value = Today
                .Fields("Note").Value = "Invio Fondi"


                .Update()
                ' When another step would pass Maximum, PP restarts at 0, so the value given to
                ' ProgressBar1 stays within its range.
                If PP + P > ProgressBar1.Maximum Then
                    PP = 0
                End If
                PP = PP + P
                ProgressBar1.Value = PP
                .MoveNext()
            Loop
            .Close()
        End With

        ' SalvataggioDistinta runs only after the loop has written every row, and it receives the
        ' batch number and the typed date.
        SalvataggioDistinta(Numerodistinta, datapresentazione)
        ProgressBar1.Visible = False


        ' These six updates copy each bank coordinate from BancheSedi onto
        ' FornitoriEmettiPagamenti rows of batch Id_Distinta. Each subquery follows that row's own
        ' IDBanca, and the NOT ... IS NULL test leaves a field untouched when the bank has no
        ' value for it. The filter is on batch number only, so rows of that batch under other
        ' banks are refreshed too, each from its own bank.
        sql = "Update FornitoriEmettiPagamenti set"
        sql = sql & vbCrLf & " MioIban = (SELECT Iban from Banchesedi where idconto = FornitoriEmettiPagamenti.IDBanca)"
        sql = sql & vbCrLf & " WHERE  NumeroDistinta  =  " & Id_Distinta
        sql = sql & vbCrLf & " AND NOT (SELECT Iban from Banchesedi where idconto = FornitoriEmettiPagamenti.IDBanca) IS NULL"

        ' Each Execute stands alone. If one fails, the handler stops the method, and the
        ' coordinates already copied stay in place.
        cn.Execute(sql)

        sql = "Update FornitoriEmettiPagamenti set"
        sql = sql & vbCrLf & " MioSwift = (SELECT Swift from Banchesedi where idconto = FornitoriEmettiPagamenti.IDBanca)"
        sql = sql & vbCrLf & " WHERE  NumeroDistinta  =  " & Id_Distinta
        sql = sql & vbCrLf & " AND NOT (SELECT Swift from Banchesedi where idconto = FornitoriEmettiPagamenti.IDBanca) IS NULL"

        cn.Execute(sql)

        sql = "Update FornitoriEmettiPagamenti set"
        sql = sql & vbCrLf & " MioAbi = (SELECT ABi from Banchesedi where idconto = FornitoriEmettiPagamenti.IDBanca)"
        sql = sql & vbCrLf & " WHERE  NumeroDistinta  =  " & Id_Distinta
        sql = sql & vbCrLf & " AND NOT (SELECT ABi from Banchesedi where idconto = FornitoriEmettiPagamenti.IDBanca) IS NULL"

        cn.Execute(sql)

        sql = "Update FornitoriEmettiPagamenti set"
        sql = sql & vbCrLf & " MioCin = (SELECT Cin from Banchesedi where idconto = FornitoriEmettiPagamenti.IDBanca)"
        sql = sql & vbCrLf & " WHERE  NumeroDistinta  =  " & Id_Distinta
        sql = sql & vbCrLf & " AND NOT (SELECT Cin from Banchesedi where idconto = FornitoriEmettiPagamenti.IDBanca) IS NULL"

        cn.Execute(sql)

        sql = "Update FornitoriEmettiPagamenti set"
        sql = sql & vbCrLf & " MioCab = (SELECT CAB from Banchesedi where idconto = FornitoriEmettiPagamenti.IDBanca)"
        sql = sql & vbCrLf & " WHERE  NumeroDistinta  =  " & Id_Distinta
        sql = sql & vbCrLf & " AND NOT (SELECT CAB from Banchesedi where idconto = FornitoriEmettiPagamenti.IDBanca) IS NULL"

        cn.Execute(sql)
        sql = "Update FornitoriEmettiPagamenti set"
        sql = sql & vbCrLf & " MioCCorrente = (SELECT ccorrente from Banchesedi where idconto = FornitoriEmettiPagamenti.IDBanca)"
        sql = sql & vbCrLf & " WHERE  NumeroDistinta  =  " & Id_Distinta
        sql = sql & vbCrLf & " AND NOT (SELECT ccorrente from Banchesedi where idconto = FornitoriEmettiPagamenti.IDBanca) IS NULL"

        cn.Execute(sql)

        ' After the emission, Azzera and the resizing routines run again, and TabPage3 is selected
        ' before RidimensionaEmissione, in that order.
        Azzera()
        RidimensioBanche()
        Ridimensiona()
        TabControl2.SelectedTab = TabPage3
        RidimensionaEmissione()
' This exit keeps the successful path out of the error handler below.
Exit Sub

ErroriEmissioneDistinta:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        ' ADO raises an error when Close is called while an edit is pending. CancelUpdate
        ' therefore drops the half-set row first, so the recordset can be closed and reopened on
        ' the next click.
        If rrcd0.State = ObjectStateEnum.adStateOpen Then
            If rrcd0.EditMode <> EditModeEnum.adEditNone Then rrcd0.CancelUpdate()
            rrcd0.Close()
        End If
        Exit Sub
    End Sub
End Class
