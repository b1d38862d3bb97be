' Rebuilds two SQL Server views that reports read. IntestazioneFattura joins company data with the
' name of its state. QueryBilancioCee totals TmpBilancio amounts for each chart-of-accounts group
' and project, in balance-sheet order. For each view the old one is dropped before the new one is
' created, because CREATE VIEW fails while a view with that name still exists.
Imports ADODB
Partial Module StampeBilanci1_14
    Dim IdCassa As Double
    Dim IdBanca As Double
    Dim IdTerzi As Double
    Dim IdTerzi1 As Double
    Dim IdDonor As Integer
    Dim idTransf As Double
    Dim idTransf1 As Double
    Dim C_Stato As Integer
    Dim Ssql As String
    ''' <summary>
    ''' As New creates this recordset when the module is initialised, and every procedure of the
    ''' module shares it.
    ''' </summary>
    Dim rc As New ADODB.Recordset
    Dim NonEsiste As Boolean
    ''' <summary>
    ''' Both views read their tables at query time, so they show the rows present when a report
    ''' runs, not the rows present when this method ran.
    ''' </summary>
    Public Sub PreparaQueryBilancioCee()

        ' The drop fails when the view does not exist yet. Execution then moves on, so the create
        ' still runs, and a failed create is raised to the caller.
        On Error Resume Next


        sql = "drop view IntestazioneFattura"
        EseguiSqlComm(sql)
        On Error GoTo 0
        sql = " CREATE VIEW [IntestazioneFattura] AS "
        sql = sql & vbCrLf & " SELECT TOP 100 PERCENT"
        sql = sql & vbCrLf & " DatiAzienda.*, stati.DescStato AS DescStato"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " DatiAzienda INNER JOIN"
        ' Because this is an inner join, a DatiAzienda row whose IdStato has no match in stati is
        ' absent from the view.
        sql = sql & vbCrLf & " stati ON DatiAzienda.IdStato = stati.IdStato"
        cn.Execute(sql)

        On Error Resume Next
        sql = "drop view QueryBilancioCee"
        EseguiSqlComm(sql)
        On Error GoTo 0
        'parte uguale a quella normale: qbilancioCoge

        sql = " CREATE VIEW [QueryBilancioCee] AS ("
        sql = sql & vbCrLf & " SELECT TOP 100 PERCENT"
        sql = sql & vbCrLf & " OrdineBilancio.ordine, "
        sql = sql & vbCrLf & " OrdineBilancio.IDMacro, "
        sql = sql & vbCrLf & " OrdineBilancio.Natura, "
        sql = sql & vbCrLf & " gruppicoge.BudgetItem, "
        sql = sql & vbCrLf & " gruppicoge.IdGruppi, "
        sql = sql & vbCrLf & " gruppicoge.Gruppi, "
        sql = sql & vbCrLf & " gruppicoge.Sottogruppi, "
        sql = sql & vbCrLf & " gruppicoge.Dettagli, "
        sql = sql & vbCrLf & " Sum(TmpBilancio.Apertura) AS Apertura, "
        sql = sql & vbCrLf & " Sum(TmpBilancio.MovDare) AS Dare, "
        sql = sql & vbCrLf & " Sum(TmpBilancio.MovAvere) AS Avere, "
        sql = sql & vbCrLf & " Sum(TmpBilancio.Saldo) AS Saldo,"
        sql = sql & vbCrLf & " Sum(TmpBilancio.annoprecedente) AS annoprecedente"

        sql = sql & vbCrLf & " ,  progetti.titolobreve"

        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " GruppiCoge "
        ' Left joins keep every group, including groups with no TmpBilancio rows; the HAVING
        ' clause then removes those groups.
        sql = sql & vbCrLf & " left JOIN TmpBilancio ON TmpBilancio.IDgruppocoge = gruppicoge.IDGruppo "
        ' Grouping includes the project title, so a group posted to two projects gives two rows,
        ' and rows with no project share a null title.
        sql = sql & vbCrLf & " left JOIN progetti ON progetti.ID = TmpBilancio.IDprogettorendiconto "
        ' Groups whose IDMacro has no OrdineBilancio entry are dropped.
        sql = sql & vbCrLf & " INNER JOIN  OrdineBilancio ON gruppicoge.IDMacro = "
        sql = sql & vbCrLf & " OrdineBilancio.IDMacroContiCoge"
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " OrdineBilancio.ordine, "
        sql = sql & vbCrLf & " OrdineBilancio.IDMacro, "
        sql = sql & vbCrLf & " OrdineBilancio.Natura, "
        sql = sql & vbCrLf & " gruppicoge.IDMacro, "
        sql = sql & vbCrLf & " gruppicoge.BudgetItem, "
        sql = sql & vbCrLf & " gruppicoge.IdGruppi, "
        sql = sql & vbCrLf & " gruppicoge.Gruppi, "
        sql = sql & vbCrLf & " gruppicoge.Sottogruppi, "
        sql = sql & vbCrLf & " gruppicoge.Dettagli"

        sql = sql & vbCrLf & " ,  progetti.titolobreve"

        sql = sql & vbCrLf & " having"
        ' A group with no TmpBilancio rows gets null for all four sums and is removed, while a
        ' single row with Saldo 0 sums to 0 and stays; annoprecedente is not checked.
        sql = sql & vbCrLf & " not Sum(TmpBilancio.Apertura) is null "
        sql = sql & vbCrLf & " or not Sum(TmpBilancio.MovDare)  is null "
        sql = sql & vbCrLf & " or not Sum(TmpBilancio.MovAvere)  is null "
        sql = sql & vbCrLf & " or not Sum(TmpBilancio.Saldo)  is null"
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " OrdineBilancio.ordine, "
        sql = sql & vbCrLf & " OrdineBilancio.IDMacro, "
        sql = sql & vbCrLf & " gruppicoge.BudgetItem, "
        sql = sql & vbCrLf & " gruppicoge.IdGruppi, "
        sql = sql & vbCrLf & " gruppicoge.Gruppi, "
        sql = sql & vbCrLf & " gruppicoge.Sottogruppi, "
        sql = sql & vbCrLf & " gruppicoge.Dettagli, "
        sql = sql & vbCrLf & " progetti.titolobreve, "
        ' Within equal keys, larger balances come first.
        sql = sql & vbCrLf & " Sum(TmpBilancio.Saldo) DESC)"
        cn.Execute(sql)


    End Sub

 End Module
