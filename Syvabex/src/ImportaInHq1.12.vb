' Copies BudgetsMae rows from one database into another during an import. It first runs a single
' set-based INSERT … SELECT and then, when the shared flag errorImp is True, runs a row-by-row
' insert-or-update through ADODB recordsets. Both paths treat IdConto, IdProgetto and IdContatto
' together as a row's identity. The work goes through shared state: the text in Ssql, the
' connection CnS opened with StringaSynchro, the recordsets rrcd0 and rrcd1, and progress shown on
' the ImportaParziale form. The bulk statement runs first, the row loop second, and
' AggiornaSynchro runs last, only when neither step raised an error.
Partial Module ImportaInHq1

    ''' <summary>
    ''' Copies BudgetsMae rows from DbSource into DbOut in one statement. When errorImp is True
    ''' after that, it copies row by row from the StringaSynchro database into cn. The
    ''' synchronisation step is recorded only when no error occurs.
    ''' </summary>
    Public Sub Import_BudgetsMae(ByRef DbOut As String, ByRef DbSource As String)
        ' Any error shows its message, closes what this procedure opened and leaves without
        ' reaching AggiornaSynchro.
        On Error GoTo ImpExport
        ' i and Passo are Double so that fractional progress steps can build up. For example, a
        ' bar maximum of 100 over 400 rows gives a step of 0.25.
        Dim i As Double
        Dim Passo As Double
        Dim DbOutSql As String
        Dim DbSourceSql As String

        Err.Clear()
        ' Doubling every closing bracket lets a database name that contains "]" stay inside the [
        ' ] identifier brackets used below, instead of ending them early.
        DbOutSql = Replace(DbOut, "]", "]]")
        DbSourceSql = Replace(DbSource, "]", "]]")
        ' Ssql is shared state, so it is cleared before the statement is built into it.
        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOutSql & "].[dbo].[BudgetsMae] ("
        Ssql = Ssql & vbCrLf & "IdProgetto"
        Ssql = Ssql & vbCrLf & " ,DataInizio"
        Ssql = Ssql & vbCrLf & " ,DataFine"
        Ssql = Ssql & vbCrLf & " ,Interim"
        Ssql = Ssql & vbCrLf & " ,ResiduoImpegnato"
        Ssql = Ssql & vbCrLf & " ,IdConto"
        Ssql = Ssql & vbCrLf & " ,BudgetItem"
        Ssql = Ssql & vbCrLf & " ,NomeConto"
        Ssql = Ssql & vbCrLf & " ,BudgetTotale"
        Ssql = Ssql & vbCrLf & " ,Variazioni"
        Ssql = Ssql & vbCrLf & " ,Compensazioni"
        Ssql = Ssql & vbCrLf & " ,CostoTotale"
        Ssql = Ssql & vbCrLf & " ,CostoMae"
        Ssql = Ssql & vbCrLf & " ,OngMonetario"
        Ssql = Ssql & vbCrLf & " ,OngValorizzato"
        Ssql = Ssql & vbCrLf & " ,Terzi"
        Ssql = Ssql & vbCrLf & " ,Altri"
        Ssql = Ssql & vbCrLf & " ,CostoTotaleLoco"
        Ssql = Ssql & vbCrLf & " ,CostoTotaleNonLoco"
        Ssql = Ssql & vbCrLf & " ,ImportoAmmissibile"
        Ssql = Ssql & vbCrLf & " ,ImportoNonAmmissibile"
        Ssql = Ssql & vbCrLf & " ,ResiduoAttivo"
        Ssql = Ssql & vbCrLf & " ,ResiduoImpegnato1"
        Ssql = Ssql & vbCrLf & " ,SpeseAnticipate"
        Ssql = Ssql & vbCrLf & " ,QuotaTerzi"
        Ssql = Ssql & vbCrLf & " ,QuotaOng"
        Ssql = Ssql & vbCrLf & " ,QuotaAltri"
        Ssql = Ssql & vbCrLf & " ,QuotaOngV"
        Ssql = Ssql & vbCrLf & " ,CostoTotaleCash"
        Ssql = Ssql & vbCrLf & " ,CostoTotaleRipartito"
        Ssql = Ssql & vbCrLf & " ,CostoTotaleADebito"
        Ssql = Ssql & vbCrLf & " ,IdContatto"
        Ssql = Ssql & vbCrLf & " ,CostoFornitori"
        Ssql = Ssql & vbCrLf & " ,FornitoriPrecedente"
        Ssql = Ssql & vbCrLf & " ,FornitoriIncrementi"
        Ssql = Ssql & vbCrLf & " ,FornitoriDecrementi"
        Ssql = Ssql & vbCrLf & " ,FornitoriSaldo"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,BudgetDisponibile"
        Ssql = Ssql & vbCrLf & " )"

        ' The SELECT list must name the same columns in the same order as the INSERT list above,
        ' because values are matched by position.
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdProgetto"
        Ssql = Ssql & vbCrLf & " ,DataInizio"
        Ssql = Ssql & vbCrLf & " ,DataFine"
        Ssql = Ssql & vbCrLf & " ,Interim"
        Ssql = Ssql & vbCrLf & " ,ResiduoImpegnato"
        Ssql = Ssql & vbCrLf & " ,IdConto"
        Ssql = Ssql & vbCrLf & " ,BudgetItem"
        Ssql = Ssql & vbCrLf & " ,NomeConto"
        Ssql = Ssql & vbCrLf & " ,BudgetTotale"
        Ssql = Ssql & vbCrLf & " ,Variazioni"
        Ssql = Ssql & vbCrLf & " ,Compensazioni"
        Ssql = Ssql & vbCrLf & " ,CostoTotale"
        Ssql = Ssql & vbCrLf & " ,CostoMae"
        Ssql = Ssql & vbCrLf & " ,OngMonetario"
        Ssql = Ssql & vbCrLf & " ,OngValorizzato"
        Ssql = Ssql & vbCrLf & " ,Terzi"
        Ssql = Ssql & vbCrLf & " ,Altri"
        Ssql = Ssql & vbCrLf & " ,CostoTotaleLoco"
        Ssql = Ssql & vbCrLf & " ,CostoTotaleNonLoco"
        Ssql = Ssql & vbCrLf & " ,ImportoAmmissibile"
        Ssql = Ssql & vbCrLf & " ,ImportoNonAmmissibile"
        Ssql = Ssql & vbCrLf & " ,ResiduoAttivo"
        Ssql = Ssql & vbCrLf & " ,ResiduoImpegnato1"
        Ssql = Ssql & vbCrLf & " ,SpeseAnticipate"
        Ssql = Ssql & vbCrLf & " ,QuotaTerzi"
        Ssql = Ssql & vbCrLf & " ,QuotaOng"
        Ssql = Ssql & vbCrLf & " ,QuotaAltri"
        Ssql = Ssql & vbCrLf & " ,QuotaOngV"
        Ssql = Ssql & vbCrLf & " ,CostoTotaleCash"
        Ssql = Ssql & vbCrLf & " ,CostoTotaleRipartito"
        Ssql = Ssql & vbCrLf & " ,CostoTotaleADebito"
        Ssql = Ssql & vbCrLf & " ,IdContatto"
        Ssql = Ssql & vbCrLf & " ,CostoFornitori"
        Ssql = Ssql & vbCrLf & " ,FornitoriPrecedente"
        Ssql = Ssql & vbCrLf & " ,FornitoriIncrementi"
        Ssql = Ssql & vbCrLf & " ,FornitoriDecrementi"
        Ssql = Ssql & vbCrLf & " ,FornitoriSaldo"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,BudgetDisponibile"


        Ssql = Ssql & vbCrLf & " from [" & DbSourceSql & "].[dbo].[BudgetsMae]"
        Ssql = Ssql & vbCrLf & " where "
        ' This correlated subquery skips each source row whose IdConto, IdProgetto and IdContatto
        ' together already exist in the target. Because SQL's = never matches NULL, a match is
        ' found only where all three keys are non-null.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select IdConto  "
        Ssql = Ssql & vbCrLf & " from [" & DbOutSql & "].[dbo].[BudgetsMae]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IdConto = [" & DbSourceSql & "].[dbo].[BudgetsMae].IdConto"
        Ssql = Ssql & vbCrLf & " and "
        Ssql = Ssql & vbCrLf & " IdProgetto = [" & DbSourceSql & "].[dbo].[BudgetsMae].IdProgetto"
        Ssql = Ssql & vbCrLf & " and "
        Ssql = Ssql & vbCrLf & " IdContatto = [" & DbSourceSql & "].[dbo].[BudgetsMae].IdContatto"
        Ssql = Ssql & vbCrLf & ")"


        ' The complete statement goes to CreaEseguiSpImport. Only errorImp is checked afterwards,
        ' and this procedure reads that flag without ever setting it.
        CreaEseguiSpImport(Ssql)

        If errorImp = True Then
            ' The row-by-row path reads from the database behind StringaSynchro, not from
            ' DbSource, and writes through cn. The unqualified table name therefore resolves in
            ' each connection's own database.
            CnS.Open(StringaSynchro)
            Ssql = "select * from BudgetsMae"
            rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' When the source table is empty, the progress setup is skipped and the loop below
            ' runs zero times. This also keeps the division by RecordCount away from zero.
            If Not rrcd0.EOF Then


                ImportaParziale.Comunica.Text = "BudgetsMae"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True

                ' Moving to the last row before reading RecordCount makes the count cover every
                ' row. MoveFirst then goes back to the start for the loop. With a maximum of 100
                ' and 4 rows, Passo is 25.
                rrcd0.MoveLast()
                Passo = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                i = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = i
            End If

            Do While Not rrcd0.EOF
                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " BudgetsMae"
                Ssql = Ssql & vbCrLf & " where "
                ' Matches on IdConto, IdProgetto and IdContatto, like the three-key test in the bulk
                ' insert.
                Ssql = Ssql & vbCrLf & " IdConto = " & rrcd0.Fields("idconto").Value
                ' Unlike the bulk test, a null key becomes IS NULL, so null keys can match. A row
                ' with idconto 5, null idprogetto and idcontatto 12 gives "IdConto = 5 and
                ' IdProgetto IS NULL and IdContatto = 12".
                Ssql = Ssql & vbCrLf & " and IdProgetto" & IIf(IsDBNull(rrcd0.Fields("idprogetto").Value), " IS NULL", " = " & rrcd0.Fields("idprogetto").Value)
                Ssql = Ssql & vbCrLf & " and IdContatto" & IIf(IsDBNull(rrcd0.Fields("idcontatto").Value), " IS NULL", " = " & rrcd0.Fields("idcontatto").Value)

                ' The keyset cursor with pessimistic locking gives an editable recordset, so the
                ' field assignments and Update below can write back through it.
                rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


                ' With no matching target row, a new one is added. Otherwise the current matching
                ' row is overwritten. Either way the row ends up holding the source values, which
                ' makes this an insert-or-update.
                If rrcd1.EOF Then rrcd1.AddNew()

                ' The columns copied here are the same ones the bulk INSERT lists, so both paths
                ' fill the target row alike.
                rrcd1.Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
                rrcd1.Fields("DataInizio").Value = rrcd0.Fields("DataInizio").Value
                rrcd1.Fields("DataFine").Value = rrcd0.Fields("DataFine").Value
                rrcd1.Fields("Interim").Value = rrcd0.Fields("Interim").Value
                rrcd1.Fields("ResiduoImpegnato").Value = rrcd0.Fields("ResiduoImpegnato").Value
                rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                rrcd1.Fields("BudgetItem").Value = rrcd0.Fields("BudgetItem").Value
                rrcd1.Fields("NomeConto").Value = rrcd0.Fields("NomeConto").Value
                rrcd1.Fields("BudgetTotale").Value = rrcd0.Fields("BudgetTotale").Value
                rrcd1.Fields("Variazioni").Value = rrcd0.Fields("Variazioni").Value
                rrcd1.Fields("Compensazioni").Value = rrcd0.Fields("Compensazioni").Value
                rrcd1.Fields("CostoTotale").Value = rrcd0.Fields("CostoTotale").Value
                rrcd1.Fields("CostoMae").Value = rrcd0.Fields("CostoMae").Value
                rrcd1.Fields("OngMonetario").Value = rrcd0.Fields("OngMonetario").Value
                rrcd1.Fields("OngValorizzato").Value = rrcd0.Fields("OngValorizzato").Value
                rrcd1.Fields("Terzi").Value = rrcd0.Fields("Terzi").Value
                rrcd1.Fields("Altri").Value = rrcd0.Fields("Altri").Value
                rrcd1.Fields("CostoTotaleLoco").Value = rrcd0.Fields("CostoTotaleLoco").Value
                rrcd1.Fields("CostoTotaleNonLoco").Value = rrcd0.Fields("CostoTotaleNonLoco").Value
                rrcd1.Fields("ImportoAmmissibile").Value = rrcd0.Fields("ImportoAmmissibile").Value
                rrcd1.Fields("ImportoNonAmmissibile").Value = rrcd0.Fields("ImportoNonAmmissibile").Value
                rrcd1.Fields("ResiduoAttivo").Value = rrcd0.Fields("ResiduoAttivo").Value
                rrcd1.Fields("ResiduoImpegnato1").Value = rrcd0.Fields("ResiduoImpegnato1").Value
                rrcd1.Fields("SpeseAnticipate").Value = rrcd0.Fields("SpeseAnticipate").Value
                rrcd1.Fields("QuotaTerzi").Value = rrcd0.Fields("QuotaTerzi").Value
                rrcd1.Fields("QuotaOng").Value = rrcd0.Fields("QuotaOng").Value
                rrcd1.Fields("QuotaAltri").Value = rrcd0.Fields("QuotaAltri").Value
                rrcd1.Fields("QuotaOngV").Value = rrcd0.Fields("QuotaOngV").Value
                rrcd1.Fields("CostoTotaleCash").Value = rrcd0.Fields("CostoTotaleCash").Value
                rrcd1.Fields("CostoTotaleRipartito").Value = rrcd0.Fields("CostoTotaleRipartito").Value
                rrcd1.Fields("CostoTotaleADebito").Value = rrcd0.Fields("CostoTotaleADebito").Value
                rrcd1.Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
                rrcd1.Fields("CostoFornitori").Value = rrcd0.Fields("CostoFornitori").Value
                rrcd1.Fields("FornitoriPrecedente").Value = rrcd0.Fields("FornitoriPrecedente").Value
                rrcd1.Fields("FornitoriIncrementi").Value = rrcd0.Fields("FornitoriIncrementi").Value
                rrcd1.Fields("FornitoriDecrementi").Value = rrcd0.Fields("FornitoriDecrementi").Value
                rrcd1.Fields("FornitoriSaldo").Value = rrcd0.Fields("FornitoriSaldo").Value
                rrcd1.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                rrcd1.Fields("BudgetDisponibile").Value = rrcd0.Fields("BudgetDisponibile").Value


                ' Update writes the added or edited row. The recordset is then closed so the next
                ' iteration can reopen it with a new query.
                rrcd1.Update()
                rrcd1.Close()

                ' If the next step would push the value past the bar's maximum, the counter
                ' restarts at zero, so Value never goes beyond Maximum. With Passo 25 and Maximum
                ' 100, the values are 25, 50, 75, 100.
                If i + Passo > ImportaParziale.ProgressBar1.Maximum Then i = 0
                i = i + Passo
                ImportaParziale.ProgressBar1.Value = i

                rrcd0.MoveNext()

            Loop

            ' The source recordset is closed before its connection CnS.
            rrcd0.Close()

            CnS.Close()
        End If
        ' Runs on both paths when no error occurred.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Budget Globali", "")
        ' Leaving here keeps a successful run from falling into the error handler below.
        Exit Sub


ImpExport:
        MsgBox(Err.Description)
        ' Resume ends the active error handler and jumps to the cleanup label. Only then can On
        ' Error Resume Next take effect there.
        Resume ImpFine
ImpFine:
        ' From here on, errors are ignored. Closing or cancelling an object that was never opened
        ' or is already closed does not stop the cleanup.
        On Error Resume Next
        ' CancelUpdate drops any half-filled AddNew or edit, so closing rrcd1 does not try to keep
        ' it.
        rrcd1.CancelUpdate()
        rrcd1.Close()
        rrcd0.Close()
        CnS.Close()
        ' Clearing Err means the caller does not see this procedure's error, or any error raised
        ' during cleanup, in the Err object.
        Err.Clear()

    End Sub

End Module
