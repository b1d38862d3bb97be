' Rebuilds the CPO working table with the balances to be closed at the end of the financial year.
' It requires a project and an end date. One grouped query sums `partitadoppia` movements between
' `Id_DataEsercizio` and the end date for accounts whose `idmastro` is 2–3 or above 4. It empties
' the table and writes one row per group, putting each balance on its debit or credit side. It
' then deletes empty rows, shows the euro debit, credit and balance totals, and calls
' `RidimensionaCPO`. The form-level `sql`, `rrcd0`, `rrcd1`, `cn` and progress-bar counters are
' reused in sequence, so each recordset is closed before it is reopened.
Partial Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form


    'servirà per prendere le chiusure per fine esercizio 
    Private Sub CaricaChiusureCPOOLD()

        Dim Data_Inizio_Es As Date
        Dim AperturaConto As Boolean
        If IsNt(C_Progetto) Then Exit Sub
        If IsNt(DataFine.Text) Then Exit Sub

        ' Rebuilding the value from year, month and day drops any time part of the text, so the
        ' range below ends at midnight of the end date.
        Data_Inizio_Es = DateSerial(Year(DataFine.Text), Month(DataFine.Text), Day(DataFine.Text))

        Me.Cursor = Cursors.AppStarting
        sql = " SELECT"
        sql = sql & vbCrLf & " partitadoppia.IDgruppo, "
        sql = sql & vbCrLf & " partitadoppia.IDConto, "
        sql = sql & vbCrLf & " partitadoppia.badge, "
        sql = sql & vbCrLf & " partitadoppia.IDContatto, "
        sql = sql & vbCrLf & " partitadoppia.IDValuta, "
        sql = sql & vbCrLf & " partitadoppia.IDsedecompetenza, "
        sql = sql & vbCrLf & " partitadoppia.IDsedeamm, "
        sql = sql & vbCrLf & " partitadoppia.IdProgetto, "
        sql = sql & vbCrLf & " partitadoppia.IdProgettorendiconto, "
        sql = sql & vbCrLf & " SUM(partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi) AS [SaldoValuta], "
        sql = sql & vbCrLf & " SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi) AS [SaldoEuro],"
        sql = sql & vbCrLf & " SUM(partitadoppia.DValuta - partitadoppia.AValuta) AS [SaldoReport]"
        sql = sql & vbCrLf & " from partitadoppia inner join conti on conti.idconto = partitadoppia.idconto "

        sql = sql & vbCrLf & " where "


        Val_Data = DateSerial(Year(Data_Inizio_Es), Month(Data_Inizio_Es), Day(Data_Inizio_Es))

        ' `Id_DataEsercizio` is the lower bound and the end date is the upper bound; both are
        ' inclusive because of BETWEEN.
        sql = sql & vbCrLf & " datatransazione between " & StringaData(Id_DataEsercizio)

        sql = sql & vbCrLf & " and " & StringaData(Data_Inizio_Es)

        If Not IsNt(C_Progetto) Then

            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " idprogettorendiconto = " & C_Progetto

        End If


        If Not IsNt(C_Sede) Then

            sql = sql & vbCrLf & "       and idsedecompetenza=" & C_Sede

        End If


        sql = sql & vbCrLf & " and "

        sql = sql & vbCrLf & " ( conti.idmastro between 2 and 3 "

        sql = sql & vbCrLf & " or conti.idmastro > 4"
        sql = sql & vbCrLf & " ) "
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " partitadoppia.IDgruppo, "
        sql = sql & vbCrLf & " partitadoppia.badge, "
        sql = sql & vbCrLf & " partitadoppia.IDConto, "
        sql = sql & vbCrLf & " partitadoppia.IDContatto, "
        sql = sql & vbCrLf & " partitadoppia.IDValuta, "
        sql = sql & vbCrLf & " partitadoppia.IDsedecompetenza, "
        sql = sql & vbCrLf & " partitadoppia.IDsedeamm, "
        sql = sql & vbCrLf & " partitadoppia.IdProgetto, "
        sql = sql & vbCrLf & " partitadoppia.IdProgettorendiconto "
        ' Only groups with a non-zero euro balance are returned, so a group whose currency balance
        ' is non-zero but whose euro balance nets to zero is left out.
        sql = sql & vbCrLf & " having not SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi) =0"

        Me.Cursor = Cursors.AppStarting
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' The table is emptied before any row is written, so each run replaces the previous
        ' contents instead of adding to them.
        EseguiSqlComm("delete from " & NomeTabellaCPO)

        rrcd1.Open(NomeTabellaCPO, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ProgressBar1.Visible = True
        If Not rrcd0.EOF Then
            ' Moving to the last record makes the keyset cursor report `RecordCount`; the cursor
            ' then returns to the first row for the loop.
            rrcd0.MoveLast()
            ' The step is the bar width split evenly over the groups; for example, a maximum of
            ' 100 with 4 groups gives 25 per row.
            PassiBarra = ProgressBar1.Maximum / rrcd0.RecordCount
            PosizioneBarra = 0
            rrcd0.MoveFirst()
        Else
            ' With no groups, the table stays empty, but the total boxes below are not reset on
            ' this path.
            Me.Cursor = Cursors.Default
            Call RidimensionaCPO()

            Call Close_rrcd()

            Exit Sub

        End If
        ' From here to the end of the method, any failing statement is skipped and execution
        ' continues with the next one.
        On Error Resume Next
        While Not rrcd0.EOF
            With rrcd1
                .AddNew()
                ' Every amount and key is first set to 0. The side of each balance that is not
                ' filled below therefore stays 0 rather than null, and the zero-row delete at the
                ' end relies on this.
                .Fields("IdGruppo").Value = 0
                .Fields("idconto").Value = 0
                .Fields("idContatto").Value = 0
                .Fields("IdValuta").Value = 0
                .Fields("importodepositi").Value = 0
                .Fields("importoprelievi").Value = 0
                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = 0
                .Fields("europrelievi").Value = 0
                .Fields("DValuta").Value = 0
                .Fields("AValuta").Value = 0
                .Fields("SaldoOngValuta").Value = 0
                .Fields("SaldoOng").Value = 0
                .Fields("idprogetto").Value = 0
                .Fields("Spunta").Value = 0
                .Fields("idprogettorendiconto").Value = 0
                .Fields("IdSedeCompetenza").Value = 0
                .Fields("IdSedeAmm").Value = 0
                .Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
                .Fields("idconto").Value = rrcd0.Fields("idconto").Value
                .Fields("Badge").Value = rrcd0.Fields("Badge").Value
                .Fields("idContatto").Value = 0

                ' VB `And` evaluates both sides, so `F_Anagrafica` runs even when the contact is
                ' null. The contact is copied only when it is present and `F_Anagrafica` returns
                ' true for the account; otherwise it stays 0.
                AperturaConto = Not IsNt(rrcd0.Fields("idContatto").Value) And F_Anagrafica(.Fields("idconto").Value)

                If AperturaConto Then
                    .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value

                End If


                .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                .Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
                .Fields("Spunta").Value = 0
                .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
                .Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
                .Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
                ' A positive balance goes to deposits. Zero or negative goes to withdrawals with
                ' its sign flipped, so -150 becomes a withdrawal of 150, and 0 writes 0.
                If rrcd0.Fields("saldoValuta").Value > 0 Then
                    .Fields("importodepositi").Value = rrcd0.Fields("saldoValuta").Value
                Else
                    .Fields("importoprelievi").Value = rrcd0.Fields("saldoValuta").Value * -1
                End If
                If rrcd0.Fields("saldoeuro").Value > 0 Then
                    .Fields("eurodepositi").Value = rrcd0.Fields("saldoeuro").Value
                Else
                    .Fields("europrelievi").Value = rrcd0.Fields("saldoeuro").Value * -1
                End If
                If rrcd0.Fields("saldoReport").Value > 0 Then
                    .Fields("DValuta").Value = rrcd0.Fields("saldoReport").Value
                Else
                    .Fields("AValuta").Value = rrcd0.Fields("saldoReport").Value * -1
                End If
                .Fields("SaldoOngValuta").Value = F_SaldoOngCPOValutaCPO()
                .Fields("SaldoOng").Value = F_SaldoOngCPO()

                .Update()
            End With
            ' The bar restarts from 0 when the next step would reach the maximum instead of going
            ' past it.
            If PosizioneBarra + PassiBarra < ProgressBar1.Maximum Then
                PosizioneBarra = PosizioneBarra + PassiBarra
            Else
                PosizioneBarra = 0
            End If
            ProgressBar1.Value = PosizioneBarra
            rrcd0.MoveNext()
        End While
        rrcd1.Close()
        rrcd0.Close()
        ProgressBar1.Visible = False
        ' Replaces any contact still null with 0.
        sql = "update  " & NomeTabellaCPO & " set idcontatto = 0 where"
        sql = sql & vbCrLf & " idcontatto is null "

        EseguiSqlComm(sql)
        ' Rows with zero currency and euro amounts on both sides are removed; `DValuta` and
        ' `AValuta` are not checked.
        sql = "delete from " & NomeTabellaCPO & " where"
        sql = sql & vbCrLf & " importodepositi = 0 "
        sql = sql & vbCrLf & " and importoprelievi = 0"
        sql = sql & vbCrLf & " and eurodepositi = 0"
        sql = sql & vbCrLf & " and europrelievi = 0"

        EseguiSqlComm(sql)

        ' The totals start at 0.00 so that an empty table or a null sum still shows zero.
        TDareCPO.Text = FormatNumber(0, 2)
        TAvereCPO.Text = FormatNumber(0, 2)
        SaldoCPO.Text = FormatNumber(0, 2)
        BalanceCPO.Text = FormatNumber(0, 2)

        With rrcd1
            .Open("select sum(Eurodepositi) as dare, sum(europrelievi) as avere from " & NomeTabellaCPO, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If Not .EOF Then
                If Not IsNt(.Fields("dare").Value) Then TDareCPO.Text = FormatNumber(.Fields("dare").Value, 2)
                If Not IsNt(.Fields("avere").Value) Then TAvereCPO.Text = FormatNumber(.Fields("avere").Value, 2)
                ' The balance is debit minus credit: 1,200.00 debit and 950.00 credit give 250.00.
                ' The formatted text is converted back with `CDbl` before the credit is
                ' subtracted.
                If Not IsNt(.Fields("dare").Value) Then BalanceCPO.Text = FormatNumber(.Fields("dare").Value, 2)
                If Not IsNt(.Fields("avere").Value) Then BalanceCPO.Text = FormatNumber(CDbl(BalanceCPO.Text) + 0 - .Fields("avere").Value, 2)
            End If
            .Close()
        End With

        Me.Cursor = Cursors.Default
        ' The resize is called on both the empty and the filled path.
        Call RidimensionaCPO()
    End Sub
End Class
