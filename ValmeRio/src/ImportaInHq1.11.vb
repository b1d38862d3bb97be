' Copies budget-quota rows of the BudgetsMaeQuote table from one database into another. A single
' INSERT ... SELECT adds the source rows whose IdConto is not yet in the destination, and that
' statement is passed to CreaEseguiSpImport. If errorImp is set afterwards, a second pass reads
' every row through the CnS connection and writes it through cn. That pass updates the row with
' the same IdConto or adds a new one, and advances a progress bar on ImportaParziale as it goes.
' The sub works on state declared outside it (sSql, errorImp, CnS, cn, rrcd0, rrcd1) and ends by
' recording the step with AggiornaSynchro, or, on error, by showing the message and calling
' ChiudiRecordsetImportHq1.
Partial Module ImportaInHq1


    ''' <summary>
    ''' DbOut and DbSource are database names placed between [ ] in three-part names, so whichever
    ''' connection runs the statement must reach both databases. They are passed ByRef but never
    ''' changed here.
    ''' </summary>
    Public Sub Import_BudgetsMaeQuote(ByRef DbOut As String, ByRef DbSource As String)

        ' Any runtime error shows its message, closes what is open and ends the sub without the log
        ' entry.
        On Error GoTo PrivErr

        ' Kept as Double so that fractional steps add up across records. Only the rounded value
        ' reaches the progress bar.
        Dim Avanzamento As Double
        ' Per-record step of the bar, set only when the synchro table has rows. Otherwise it stays
        ' 0 and the loop below does not run.
        Dim Incr As Double 'incremento di step

        ' Resets the Err object so a value left by earlier code does not carry into this sub.
        Err.Clear()

        ' sSql is shared outside this sub, so it is emptied before the statement is built.
        sSql = ""
        ' The destination column list must match the SELECT list below in count and order. A
        ' column added to the table needs an entry here, in the SELECT and in the field copy of
        ' the loop.
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[BudgetsMaeQuote] ("

        sSql = sSql & vbCrLf & "IdProgetto"
        sSql = sSql & vbCrLf & " ,DataInizio"
        sSql = sSql & vbCrLf & " ,DataFine"
        sSql = sSql & vbCrLf & " ,Interim"
        sSql = sSql & vbCrLf & " ,ResiduoImpegnato"
        sSql = sSql & vbCrLf & " ,IdConto"
        sSql = sSql & vbCrLf & " ,BudgetItem"
        sSql = sSql & vbCrLf & " ,NomeConto"
        sSql = sSql & vbCrLf & " ,BudgetTotale"
        sSql = sSql & vbCrLf & " ,Variazioni"
        sSql = sSql & vbCrLf & " ,Budget1"
        sSql = sSql & vbCrLf & " ,Variazioni1"
        sSql = sSql & vbCrLf & " ,QuotaPL1"
        sSql = sSql & vbCrLf & " ,QuotaOng1"
        sSql = sSql & vbCrLf & " ,QuotaOngV1"
        sSql = sSql & vbCrLf & " ,QuotaAltri1"
        sSql = sSql & vbCrLf & " ,Budget2"
        sSql = sSql & vbCrLf & " ,Variazioni2"
        sSql = sSql & vbCrLf & " ,QuotaPL2"
        sSql = sSql & vbCrLf & " ,QuotaOng2"
        sSql = sSql & vbCrLf & " ,QuotaOngV2"
        sSql = sSql & vbCrLf & " ,QuotaAltri2"
        sSql = sSql & vbCrLf & " ,Budget3"
        sSql = sSql & vbCrLf & " ,Variazioni3"
        sSql = sSql & vbCrLf & " ,QuotaPL3"
        sSql = sSql & vbCrLf & " ,QuotaOng3"
        sSql = sSql & vbCrLf & " ,QuotaOngV3"
        sSql = sSql & vbCrLf & " ,QuotaAltri3"
        sSql = sSql & vbCrLf & " ,Budget4"
        sSql = sSql & vbCrLf & " ,Variazioni4"
        sSql = sSql & vbCrLf & " ,QuotaPL4"
        sSql = sSql & vbCrLf & " ,QuotaOng4"
        sSql = sSql & vbCrLf & " ,QuotaOngV4"
        sSql = sSql & vbCrLf & " ,QuotaAltri4"
        sSql = sSql & vbCrLf & " ,Budget5"
        sSql = sSql & vbCrLf & " ,Variazioni5"
        sSql = sSql & vbCrLf & " ,QuotaPL5"
        sSql = sSql & vbCrLf & " ,QuotaOng5"
        sSql = sSql & vbCrLf & " ,QuotaOngV5"
        sSql = sSql & vbCrLf & " ,QuotaAltri5"
        sSql = sSql & vbCrLf & " ,Budget6"
        sSql = sSql & vbCrLf & " ,Variazioni6"
        sSql = sSql & vbCrLf & " ,QuotaPL6"
        sSql = sSql & vbCrLf & " ,QuotaOng6"
        sSql = sSql & vbCrLf & " ,QuotaOngV6"
        sSql = sSql & vbCrLf & " ,QuotaAltri6"
        sSql = sSql & vbCrLf & " ,Budget7"
        sSql = sSql & vbCrLf & " ,Variazioni7"
        sSql = sSql & vbCrLf & " ,QuotaPL7"
        sSql = sSql & vbCrLf & " ,QuotaOng7"
        sSql = sSql & vbCrLf & " ,QuotaOngV7"
        sSql = sSql & vbCrLf & " ,QuotaAltri7"
        sSql = sSql & vbCrLf & " ,Budget8"
        sSql = sSql & vbCrLf & " ,Variazioni8"
        sSql = sSql & vbCrLf & " ,QuotaPL8"
        sSql = sSql & vbCrLf & " ,QuotaOng8"
        sSql = sSql & vbCrLf & " ,QuotaOngV8"
        sSql = sSql & vbCrLf & " ,QuotaAltri8"
        sSql = sSql & vbCrLf & " ,Budget9"
        sSql = sSql & vbCrLf & " ,Variazioni9"
        sSql = sSql & vbCrLf & " ,QuotaPL9"
        sSql = sSql & vbCrLf & " ,QuotaOng9"
        sSql = sSql & vbCrLf & " ,QuotaOngV9"
        sSql = sSql & vbCrLf & " ,QuotaAltri9"
        sSql = sSql & vbCrLf & " ,Budget10"
        sSql = sSql & vbCrLf & " ,Variazioni10"
        sSql = sSql & vbCrLf & " ,QuotaPL10"
        sSql = sSql & vbCrLf & " ,QuotaOng10"
        sSql = sSql & vbCrLf & " ,QuotaOngV10"
        sSql = sSql & vbCrLf & " ,QuotaAltri10"
        sSql = sSql & vbCrLf & " ,Budget11"
        sSql = sSql & vbCrLf & " ,Variazioni11"
        sSql = sSql & vbCrLf & " ,QuotaPL11"
        sSql = sSql & vbCrLf & " ,QuotaOng11"
        sSql = sSql & vbCrLf & " ,QuotaOngV11"
        sSql = sSql & vbCrLf & " ,QuotaAltri11"
        sSql = sSql & vbCrLf & " ,Budget12"
        sSql = sSql & vbCrLf & " ,Variazioni12"
        sSql = sSql & vbCrLf & " ,QuotaPL12"
        sSql = sSql & vbCrLf & " ,QuotaOng12"
        sSql = sSql & vbCrLf & " ,QuotaOngV12"
        sSql = sSql & vbCrLf & " ,QuotaAltri12"

        sSql = sSql & vbCrLf & " )"

        ' Each column is read by the same name from the source table, so the values line up
        ' position by position with the INSERT list above.
        sSql = sSql & vbCrLf & " SELECT "

        sSql = sSql & vbCrLf & "IdProgetto"
        sSql = sSql & vbCrLf & " ,DataInizio"
        sSql = sSql & vbCrLf & " ,DataFine"
        sSql = sSql & vbCrLf & " ,Interim"
        sSql = sSql & vbCrLf & " ,ResiduoImpegnato"
        sSql = sSql & vbCrLf & " ,IdConto"
        sSql = sSql & vbCrLf & " ,BudgetItem"
        sSql = sSql & vbCrLf & " ,NomeConto"
        sSql = sSql & vbCrLf & " ,BudgetTotale"
        sSql = sSql & vbCrLf & " ,Variazioni"
        sSql = sSql & vbCrLf & " ,Budget1"
        sSql = sSql & vbCrLf & " ,Variazioni1"
        sSql = sSql & vbCrLf & " ,QuotaPL1"
        sSql = sSql & vbCrLf & " ,QuotaOng1"
        sSql = sSql & vbCrLf & " ,QuotaOngV1"
        sSql = sSql & vbCrLf & " ,QuotaAltri1"
        sSql = sSql & vbCrLf & " ,Budget2"
        sSql = sSql & vbCrLf & " ,Variazioni2"
        sSql = sSql & vbCrLf & " ,QuotaPL2"
        sSql = sSql & vbCrLf & " ,QuotaOng2"
        sSql = sSql & vbCrLf & " ,QuotaOngV2"
        sSql = sSql & vbCrLf & " ,QuotaAltri2"
        sSql = sSql & vbCrLf & " ,Budget3"
        sSql = sSql & vbCrLf & " ,Variazioni3"
        sSql = sSql & vbCrLf & " ,QuotaPL3"
        sSql = sSql & vbCrLf & " ,QuotaOng3"
        sSql = sSql & vbCrLf & " ,QuotaOngV3"
        sSql = sSql & vbCrLf & " ,QuotaAltri3"
        sSql = sSql & vbCrLf & " ,Budget4"
        sSql = sSql & vbCrLf & " ,Variazioni4"
        sSql = sSql & vbCrLf & " ,QuotaPL4"
        sSql = sSql & vbCrLf & " ,QuotaOng4"
        sSql = sSql & vbCrLf & " ,QuotaOngV4"
        sSql = sSql & vbCrLf & " ,QuotaAltri4"
        sSql = sSql & vbCrLf & " ,Budget5"
        sSql = sSql & vbCrLf & " ,Variazioni5"
        sSql = sSql & vbCrLf & " ,QuotaPL5"
        sSql = sSql & vbCrLf & " ,QuotaOng5"
        sSql = sSql & vbCrLf & " ,QuotaOngV5"
        sSql = sSql & vbCrLf & " ,QuotaAltri5"
        sSql = sSql & vbCrLf & " ,Budget6"
        sSql = sSql & vbCrLf & " ,Variazioni6"
        sSql = sSql & vbCrLf & " ,QuotaPL6"
        sSql = sSql & vbCrLf & " ,QuotaOng6"
        sSql = sSql & vbCrLf & " ,QuotaOngV6"
        sSql = sSql & vbCrLf & " ,QuotaAltri6"
        sSql = sSql & vbCrLf & " ,Budget7"
        sSql = sSql & vbCrLf & " ,Variazioni7"
        sSql = sSql & vbCrLf & " ,QuotaPL7"
        sSql = sSql & vbCrLf & " ,QuotaOng7"
        sSql = sSql & vbCrLf & " ,QuotaOngV7"
        sSql = sSql & vbCrLf & " ,QuotaAltri7"
        sSql = sSql & vbCrLf & " ,Budget8"
        sSql = sSql & vbCrLf & " ,Variazioni8"
        sSql = sSql & vbCrLf & " ,QuotaPL8"
        sSql = sSql & vbCrLf & " ,QuotaOng8"
        sSql = sSql & vbCrLf & " ,QuotaOngV8"
        sSql = sSql & vbCrLf & " ,QuotaAltri8"
        sSql = sSql & vbCrLf & " ,Budget9"
        sSql = sSql & vbCrLf & " ,Variazioni9"
        sSql = sSql & vbCrLf & " ,QuotaPL9"
        sSql = sSql & vbCrLf & " ,QuotaOng9"
        sSql = sSql & vbCrLf & " ,QuotaOngV9"
        sSql = sSql & vbCrLf & " ,QuotaAltri9"
        sSql = sSql & vbCrLf & " ,Budget10"
        sSql = sSql & vbCrLf & " ,Variazioni10"
        sSql = sSql & vbCrLf & " ,QuotaPL10"
        sSql = sSql & vbCrLf & " ,QuotaOng10"
        sSql = sSql & vbCrLf & " ,QuotaOngV10"
        sSql = sSql & vbCrLf & " ,QuotaAltri10"
        sSql = sSql & vbCrLf & " ,Budget11"
        sSql = sSql & vbCrLf & " ,Variazioni11"
        sSql = sSql & vbCrLf & " ,QuotaPL11"
        sSql = sSql & vbCrLf & " ,QuotaOng11"
        sSql = sSql & vbCrLf & " ,QuotaOngV11"
        sSql = sSql & vbCrLf & " ,QuotaAltri11"
        sSql = sSql & vbCrLf & " ,Budget12"
        sSql = sSql & vbCrLf & " ,Variazioni12"
        sSql = sSql & vbCrLf & " ,QuotaPL12"
        sSql = sSql & vbCrLf & " ,QuotaOng12"
        sSql = sSql & vbCrLf & " ,QuotaOngV12"
        sSql = sSql & vbCrLf & " ,QuotaAltri12"

        ' The source table is named in full, and the NOT EXISTS subquery refers back to it by that
        ' same three-part name.
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[BudgetsMaeQuote]"

        sSql = sSql & vbCrLf & " where "
        ' A source row is skipped when any destination row already has its IdConto, whatever its
        ' IdProgetto or other values. Rows already present are not updated by this statement.
        sSql = sSql & vbCrLf & " NOT Exists ( select IdConto  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[BudgetsMaeQuote]"
        sSql = sSql & vbCrLf & " where "
        ' A correlated condition: it is checked once for each source row against the whole
        ' destination table.
        sSql = sSql & vbCrLf & " IdConto = [" & DbSource & "].[dbo].[BudgetsMaeQuote].IdConto"
        sSql = sSql & vbCrLf & ")"
        ' Hands the finished statement to CreaEseguiSpImport. The value of errorImp afterwards
        ' decides whether the row-by-row pass runs.
        CreaEseguiSpImport(sSql)
        ' Only when errorImp is set does the sub re-align row by row. Otherwise it goes straight
        ' to the AggiornaSynchro call.
        If errorImp Then
            ' allineamento synchro
            CnS.Open(StringaSynchro)
            ' The table name is unqualified, so which database it comes from depends on the
            ' default catalog of StringaSynchro.
            sSql = "select * from BudgetsMaeQuote"
            ' A keyset cursor lets RecordCount be read below to size the progress steps.
            rrcd0.Open(sSql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            'sistemo
            If Not rrcd0.EOF Then
                ' The label shows the table being aligned. Refresh repaints the form before the
                ' long loop starts.
                ImportaParziale.Comunica.Text = "BudgetsMaeQuote"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                ' Moving to the last record before reading RecordCount and then back to the first
                ' makes the count cover all rows. For example, a Maximum of 100 and 400 rows give
                ' an Incr of 0.25, so the bar moves about one unit every four records.
                rrcd0.MoveLast()
                Incr = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                Avanzamento = 0
                rrcd0.MoveFirst()
                ' Assigning the Double to Value converts it to a whole number, so small steps show
                ' only once they add up.
                ImportaParziale.ProgressBar1.Value = Avanzamento
            End If

            ' Each pass reads one synchro row and writes it to the cn side. With no rows, EOF is
            ' already true and nothing is written.
            Do While Not rrcd0.EOF

                sSql = "select * from "
                sSql = sSql & vbCrLf & " BudgetsMaeQuote"
                sSql = sSql & vbCrLf & " where "
                ' The IdConto value is concatenated without quotes, so the statement works only
                ' while IdConto is numeric.
                sSql = sSql & vbCrLf & " IdConto = " & rrcd0("idconto").Value
                ' This recordset uses cn, not CnS: rows are read from the synchro connection and
                ' written through the main one.
                rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                ' With no match a new row is started. Otherwise the current, first, matching row
                ' is overwritten, and any further rows with the same IdConto are left unchanged.
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If

                ' Every column is copied, including idconto, which on an existing row is the same
                ' value it already held. ADO field names here are not case-sensitive.
                rrcd1("idprogetto").Value = rrcd0("idprogetto").Value
                rrcd1("DataInizio").Value = rrcd0("DataInizio").Value
                rrcd1("DataFine").Value = rrcd0("DataFine").Value
                rrcd1("Interim").Value = rrcd0("Interim").Value
                rrcd1("ResiduoImpegnato").Value = rrcd0("ResiduoImpegnato").Value
                rrcd1("idconto").Value = rrcd0("idconto").Value
                rrcd1("BudgetItem").Value = rrcd0("BudgetItem").Value
                rrcd1("nomeconto").Value = rrcd0("nomeconto").Value
                rrcd1("BudgetTotale").Value = rrcd0("BudgetTotale").Value
                rrcd1("Variazioni").Value = rrcd0("Variazioni").Value
                rrcd1("Budget1").Value = rrcd0("Budget1").Value
                rrcd1("Variazioni1").Value = rrcd0("Variazioni1").Value
                rrcd1("QuotaPL1").Value = rrcd0("QuotaPL1").Value
                rrcd1("QuotaOng1").Value = rrcd0("QuotaOng1").Value
                rrcd1("QuotaOngV1").Value = rrcd0("QuotaOngV1").Value
                rrcd1("QuotaAltri1").Value = rrcd0("QuotaAltri1").Value
                rrcd1("Budget2").Value = rrcd0("Budget2").Value
                rrcd1("Variazioni2").Value = rrcd0("Variazioni2").Value
                rrcd1("QuotaPL2").Value = rrcd0("QuotaPL2").Value
                rrcd1("QuotaOng2").Value = rrcd0("QuotaOng2").Value
                rrcd1("QuotaOngV2").Value = rrcd0("QuotaOngV2").Value
                rrcd1("QuotaAltri2").Value = rrcd0("QuotaAltri2").Value
                rrcd1("Budget3").Value = rrcd0("Budget3").Value
                rrcd1("Variazioni3").Value = rrcd0("Variazioni3").Value
                rrcd1("QuotaPL3").Value = rrcd0("QuotaPL3").Value
                rrcd1("QuotaOng3").Value = rrcd0("QuotaOng3").Value
                rrcd1("QuotaOngV3").Value = rrcd0("QuotaOngV3").Value
                rrcd1("QuotaAltri3").Value = rrcd0("QuotaAltri3").Value
                rrcd1("Budget4").Value = rrcd0("Budget4").Value
                rrcd1("Variazioni4").Value = rrcd0("Variazioni4").Value
                rrcd1("QuotaPL4").Value = rrcd0("QuotaPL4").Value
                rrcd1("QuotaOng4").Value = rrcd0("QuotaOng4").Value
                rrcd1("QuotaOngV4").Value = rrcd0("QuotaOngV4").Value
                rrcd1("QuotaAltri4").Value = rrcd0("QuotaAltri4").Value
                rrcd1("Budget5").Value = rrcd0("Budget5").Value
                rrcd1("Variazioni5").Value = rrcd0("Variazioni5").Value
                rrcd1("QuotaPL5").Value = rrcd0("QuotaPL5").Value
                rrcd1("QuotaOng5").Value = rrcd0("QuotaOng5").Value
                rrcd1("QuotaOngV5").Value = rrcd0("QuotaOngV5").Value
                rrcd1("QuotaAltri5").Value = rrcd0("QuotaAltri5").Value
                rrcd1("Budget6").Value = rrcd0("Budget6").Value
                rrcd1("Variazioni6").Value = rrcd0("Variazioni6").Value
                rrcd1("QuotaPL6").Value = rrcd0("QuotaPL6").Value
                rrcd1("QuotaOng6").Value = rrcd0("QuotaOng6").Value
                rrcd1("QuotaOngV6").Value = rrcd0("QuotaOngV6").Value
                rrcd1("QuotaAltri6").Value = rrcd0("QuotaAltri6").Value
                rrcd1("Budget7").Value = rrcd0("Budget7").Value
                rrcd1("Variazioni7").Value = rrcd0("Variazioni7").Value
                rrcd1("QuotaPL7").Value = rrcd0("QuotaPL7").Value
                rrcd1("QuotaOng7").Value = rrcd0("QuotaOng7").Value
                rrcd1("QuotaOngV7").Value = rrcd0("QuotaOngV7").Value
                rrcd1("QuotaAltri7").Value = rrcd0("QuotaAltri7").Value
                rrcd1("Budget8").Value = rrcd0("Budget8").Value
                rrcd1("Variazioni8").Value = rrcd0("Variazioni8").Value
                rrcd1("QuotaPL8").Value = rrcd0("QuotaPL8").Value
                rrcd1("QuotaOng8").Value = rrcd0("QuotaOng8").Value
                rrcd1("QuotaOngV8").Value = rrcd0("QuotaOngV8").Value
                rrcd1("QuotaAltri8").Value = rrcd0("QuotaAltri8").Value
                rrcd1("Budget9").Value = rrcd0("Budget9").Value
                rrcd1("Variazioni9").Value = rrcd0("Variazioni9").Value
                rrcd1("QuotaPL9").Value = rrcd0("QuotaPL9").Value
                rrcd1("QuotaOng9").Value = rrcd0("QuotaOng9").Value
                rrcd1("QuotaOngV9").Value = rrcd0("QuotaOngV9").Value
                rrcd1("QuotaAltri9").Value = rrcd0("QuotaAltri9").Value
                rrcd1("Budget10").Value = rrcd0("Budget10").Value
                rrcd1("Variazioni10").Value = rrcd0("Variazioni10").Value
                rrcd1("QuotaPL10").Value = rrcd0("QuotaPL10").Value
                rrcd1("QuotaOng10").Value = rrcd0("QuotaOng10").Value
                rrcd1("QuotaOngV10").Value = rrcd0("QuotaOngV10").Value
                rrcd1("QuotaAltri10").Value = rrcd0("QuotaAltri10").Value
                rrcd1("Budget11").Value = rrcd0("Budget11").Value
                rrcd1("Variazioni11").Value = rrcd0("Variazioni11").Value
                rrcd1("QuotaPL11").Value = rrcd0("QuotaPL11").Value
                rrcd1("QuotaOng11").Value = rrcd0("QuotaOng11").Value
                rrcd1("QuotaOngV11").Value = rrcd0("QuotaOngV11").Value
                rrcd1("QuotaAltri11").Value = rrcd0("QuotaAltri11").Value
                rrcd1("Budget12").Value = rrcd0("Budget12").Value
                rrcd1("Variazioni12").Value = rrcd0("Variazioni12").Value
                rrcd1("QuotaPL12").Value = rrcd0("QuotaPL12").Value
                rrcd1("QuotaOng12").Value = rrcd0("QuotaOng12").Value
                rrcd1("QuotaOngV12").Value = rrcd0("QuotaOngV12").Value
                rrcd1("QuotaAltri12").Value = rrcd0("QuotaAltri12").Value
                ' Writes the new or changed row to the table through cn.
                rrcd1.Update()
                ' Closing is required before the next iteration reopens the same recordset object.
                ' Opening a recordset that is already open raises an error, which would jump to
                ' PrivErr.
                rrcd1.Close()

                ' Restarts the bar from 0 rather than set a Value above Maximum, which the control
                ' would reject. For example, with a Maximum of 100 and an Incr of 33.33, the
                ' fourth record would reach 133.33, so it resets and shows 33.33. The reset also
                ' absorbs floating-point drift just past Maximum.
                If Avanzamento + Incr > ImportaParziale.ProgressBar1.Maximum Then
                    Avanzamento = 0
                End If
                Avanzamento = Avanzamento + Incr
                ImportaParziale.ProgressBar1.Value = Avanzamento

                ' Without MoveNext the loop would rewrite the same row forever.
                rrcd0.MoveNext()
            Loop
            ' Both the reader and the synchro connection are closed here, so CnS can be opened
            ' again by later imports.
            rrcd0.Close()
            CnS.Close()

        End If
        ' Runs whether or not the re-alignment took place, when no error stopped the import.
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Budget Mae - Quote", "")
        ' Leaves before the label so the normal path does not show an error box or run the
        ' cleanup.
        Exit Sub
' Control reaches here from any failing line above, including in the middle of the loop, after
' some rows may already have been written. Those rows stay as written.
PrivErr:
        ' Only the error text is shown, with no indication of which record or statement failed.
        MsgBox(Err.Description)
        ' An error closes what is open and stops the import, so it is not logged.
        ChiudiRecordsetImportHq1()

    End Sub

End Module
