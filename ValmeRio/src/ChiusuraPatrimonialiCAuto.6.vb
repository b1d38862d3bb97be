' Fills two balance labels on the closing form with euro totals of double-entry movements.
' CalcolaTotali builds the same SQL twice in the shared sql string: once for idprogettorendiconto
' 10000001 and once for every other value. It runs each query on the shared recordset rrcd30 over
' connection cn. Both queries use one date window, from the bound given by F_DataBilancio to the
' date typed in Data, plus an optional sede filter and mastri 2 to 3.
Partial Class ChiusuraPatrimonialiCAuto
    Inherits System.Windows.Forms.Form


    Private Sub CalcolaTotali()

        sql = " SELECT"
        sql = sql & vbCrLf & " SUM(partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi) AS [SaldoValuta], "
        sql = sql & vbCrLf & " SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi)AS [SaldoEuro]"
        sql = sql & vbCrLf & " from partitadoppia  inner join conti C on c.idconto= partitadoppia.idconto"
        sql = sql & vbCrLf & " where "
        ' DateSerial rebuilds the typed date from its year, month and day, which drops any time
        ' part.
        DataComodo = DateSerial(Year(Data.Text), Month(Data.Text), Day(Data.Text))
        sql = sql & vbCrLf & " datatransazione between " & MinoreStringaData(F_DataBilancio())
        sql = sql & vbCrLf & " and " & StringaData(DataComodo)

        ' When IsNt reports C_Sede as empty, movements of every sede are summed.
        If IsNt(C_Sede) = False Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " idsedecompetenza = " & C_Sede
        End If

        sql = sql & vbCrLf & " and c.idmastro between 2 and 3"

        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " idprogettorendiconto = 10000001"

        ' Preset to 0.00 so that an empty result, or a NULL SUM when no rows match, still shows
        ' zero.
        SaldoOng.Text = FormatNumber(0, 2)
        With rrcd30
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If .EOF = False AndAlso Not IsDBNull(.Fields("saldoeuro").Value) Then
                SaldoOng.Text = FormatNumber(.Fields("saldoeuro").Value, 2)
            End If
            ' The recordset must be closed here because rrcd30 is reopened by the second query
            ' below.
            .Close()
        End With

        sql = " SELECT"
        sql = sql & vbCrLf & " SUM(partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi) AS [SaldoValuta], "
        sql = sql & vbCrLf & " SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi)AS [SaldoEuro]"
        sql = sql & vbCrLf & " from partitadoppia  inner join conti C on c.idconto= partitadoppia.idconto"
        sql = sql & vbCrLf & " where "
        DataComodo = DateSerial(Year(Data.Text), Month(Data.Text), Day(Data.Text))
        sql = sql & vbCrLf & " datatransazione between " & MinoreStringaData(F_DataBilancio())
        sql = sql & vbCrLf & " and " & StringaData(DataComodo)

        If IsNt(C_Sede) = False Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " idsedecompetenza = " & C_Sede
        End If

        sql = sql & vbCrLf & " and c.idmastro between 2 and 3"

        ' Rows whose idprogettorendiconto is NULL fail both this test and the earlier one, so they
        ' appear in neither total.
        sql = sql & vbCrLf & " and not "
        sql = sql & vbCrLf & " idprogettorendiconto = 10000001"

        saldoProgetti.Text = FormatNumber(0, 2)
        With rrcd30
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If .EOF = False AndAlso Not IsDBNull(.Fields("saldoeuro").Value) Then
                saldoProgetti.Text = FormatNumber(.Fields("saldoeuro").Value, 2)
            End If
            .Close()
        End With

    End Sub

End Class
