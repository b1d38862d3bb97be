' Copies the BudgetsAttività table from a source database into a destination database, adding rows
' whose IdConto and IdContatto pair is not yet in the destination. The first attempt is a single
' INSERT ... SELECT that is built as text and handed to CreaEseguiSpImport. If errorImp is True
' after that call, a row-by-row fallback runs instead. The fallback reads every row through CnS,
' finds or adds the matching row through cn, and copies all columns while advancing the
' ImportaParziale progress bar. On success the import is recorded with AggiornaSynchro. Any
' runtime error shows its message and closes open recordsets through ChiudiRecordsetImportHq1.
Partial Module ImportaInHq1
    Public Sub Import_BudgetsAttività(ByRef DbOut As String, ByRef DbSource As String)
        Dim myPct As Double, passo As Double

        ' From here on, any raised error, including one from a called routine, jumps to the errori
        ' label instead of propagating to the caller.
        On Error GoTo errori

        Err.Clear()

        ' sSql is not declared in this method. It is reset here and reused later for the per-row
        ' lookup queries, so its earlier content does not matter.
        sSql = ""
        ' Doubling every closing bracket keeps a database name as one bracketed identifier. For
        ' example, a name a]b becomes [a]]b] rather than ending the identifier early.
        sSql = sSql & vbCrLf & "INSERT INTO [" & Replace(DbOut, "]", "]]") & "].[dbo].[BudgetsAttività] ("

        ' The INSERT column list and the SELECT list below are matched by position, not by name.
        ' Both hold 53 columns: four leading fields, twelve groups of Unita, Prezzo, Budget and
        ' PercLoco, then Idtipo. Any column added or moved must change both lists in the same
        ' place.
        sSql = sSql & vbCrLf & "IdConto"
        sSql = sSql & vbCrLf & " ,IdContatto"
        sSql = sSql & vbCrLf & " ,Descrizione"
        sSql = sSql & vbCrLf & " ,UnitaMisura"
        sSql = sSql & vbCrLf & " ,Unita1"
        sSql = sSql & vbCrLf & " ,Prezzo1"
        sSql = sSql & vbCrLf & " ,Budget1"
        sSql = sSql & vbCrLf & " ,PercLoco1"
        sSql = sSql & vbCrLf & " ,Unita2"
        sSql = sSql & vbCrLf & " ,Prezzo2"
        sSql = sSql & vbCrLf & " ,Budget2"
        sSql = sSql & vbCrLf & " ,PercLoco2"
        sSql = sSql & vbCrLf & " ,Unita3"
        sSql = sSql & vbCrLf & " ,Prezzo3"
        sSql = sSql & vbCrLf & " ,Budget3"
        sSql = sSql & vbCrLf & " ,PercLoco3"
        sSql = sSql & vbCrLf & " ,Unita4"
        sSql = sSql & vbCrLf & " ,Prezzo4"
        sSql = sSql & vbCrLf & " ,Budget4"
        sSql = sSql & vbCrLf & " ,PercLoco4"
        sSql = sSql & vbCrLf & " ,Unita5"
        sSql = sSql & vbCrLf & " ,Prezzo5"
        sSql = sSql & vbCrLf & " ,Budget5"
        sSql = sSql & vbCrLf & " ,PercLoco5"
        sSql = sSql & vbCrLf & " ,Unita6"
        sSql = sSql & vbCrLf & " ,Prezzo6"
        sSql = sSql & vbCrLf & " ,Budget6"
        sSql = sSql & vbCrLf & " ,PercLoco6"
        sSql = sSql & vbCrLf & " ,Unita7"
        sSql = sSql & vbCrLf & " ,Prezzo7"
        sSql = sSql & vbCrLf & " ,Budget7"
        sSql = sSql & vbCrLf & " ,PercLoco7"
        sSql = sSql & vbCrLf & " ,Unita8"
        sSql = sSql & vbCrLf & " ,Prezzo8"
        sSql = sSql & vbCrLf & " ,Budget8"
        sSql = sSql & vbCrLf & " ,PercLoco8"
        sSql = sSql & vbCrLf & " ,Unita9"
        sSql = sSql & vbCrLf & " ,Prezzo9"
        sSql = sSql & vbCrLf & " ,Budget9"
        sSql = sSql & vbCrLf & " ,PercLoco9"
        sSql = sSql & vbCrLf & " ,Unita10"
        sSql = sSql & vbCrLf & " ,Prezzo10"
        sSql = sSql & vbCrLf & " ,Budget10"
        sSql = sSql & vbCrLf & " ,PercLoco10"
        sSql = sSql & vbCrLf & " ,Unita11"
        sSql = sSql & vbCrLf & " ,Prezzo11"
        sSql = sSql & vbCrLf & " ,Budget11"
        sSql = sSql & vbCrLf & " ,PercLoco11"
        sSql = sSql & vbCrLf & " ,Unita12"
        sSql = sSql & vbCrLf & " ,Prezzo12"
        sSql = sSql & vbCrLf & " ,Budget12"
        sSql = sSql & vbCrLf & " ,PercLoco12"
        sSql = sSql & vbCrLf & " ,Idtipo"

        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "

        ' This must stay in the same order as the INSERT column list above.
        sSql = sSql & vbCrLf & "IdConto"
        sSql = sSql & vbCrLf & " ,IdContatto"
        sSql = sSql & vbCrLf & " ,Descrizione"
        sSql = sSql & vbCrLf & " ,UnitaMisura"
        sSql = sSql & vbCrLf & " ,Unita1"
        sSql = sSql & vbCrLf & " ,Prezzo1"
        sSql = sSql & vbCrLf & " ,Budget1"
        sSql = sSql & vbCrLf & " ,PercLoco1"
        sSql = sSql & vbCrLf & " ,Unita2"
        sSql = sSql & vbCrLf & " ,Prezzo2"
        sSql = sSql & vbCrLf & " ,Budget2"
        sSql = sSql & vbCrLf & " ,PercLoco2"
        sSql = sSql & vbCrLf & " ,Unita3"
        sSql = sSql & vbCrLf & " ,Prezzo3"
        sSql = sSql & vbCrLf & " ,Budget3"
        sSql = sSql & vbCrLf & " ,PercLoco3"
        sSql = sSql & vbCrLf & " ,Unita4"
        sSql = sSql & vbCrLf & " ,Prezzo4"
        sSql = sSql & vbCrLf & " ,Budget4"
        sSql = sSql & vbCrLf & " ,PercLoco4"
        sSql = sSql & vbCrLf & " ,Unita5"
        sSql = sSql & vbCrLf & " ,Prezzo5"
        sSql = sSql & vbCrLf & " ,Budget5"
        sSql = sSql & vbCrLf & " ,PercLoco5"
        sSql = sSql & vbCrLf & " ,Unita6"
        sSql = sSql & vbCrLf & " ,Prezzo6"
        sSql = sSql & vbCrLf & " ,Budget6"
        sSql = sSql & vbCrLf & " ,PercLoco6"
        sSql = sSql & vbCrLf & " ,Unita7"
        sSql = sSql & vbCrLf & " ,Prezzo7"
        sSql = sSql & vbCrLf & " ,Budget7"
        sSql = sSql & vbCrLf & " ,PercLoco7"
        sSql = sSql & vbCrLf & " ,Unita8"
        sSql = sSql & vbCrLf & " ,Prezzo8"
        sSql = sSql & vbCrLf & " ,Budget8"
        sSql = sSql & vbCrLf & " ,PercLoco8"
        sSql = sSql & vbCrLf & " ,Unita9"
        sSql = sSql & vbCrLf & " ,Prezzo9"
        sSql = sSql & vbCrLf & " ,Budget9"
        sSql = sSql & vbCrLf & " ,PercLoco9"
        sSql = sSql & vbCrLf & " ,Unita10"
        sSql = sSql & vbCrLf & " ,Prezzo10"
        sSql = sSql & vbCrLf & " ,Budget10"
        sSql = sSql & vbCrLf & " ,PercLoco10"
        sSql = sSql & vbCrLf & " ,Unita11"
        sSql = sSql & vbCrLf & " ,Prezzo11"
        sSql = sSql & vbCrLf & " ,Budget11"
        sSql = sSql & vbCrLf & " ,PercLoco11"
        sSql = sSql & vbCrLf & " ,Unita12"
        sSql = sSql & vbCrLf & " ,Prezzo12"
        sSql = sSql & vbCrLf & " ,Budget12"
        sSql = sSql & vbCrLf & " ,PercLoco12"
        sSql = sSql & vbCrLf & " ,Idtipo"

        sSql = sSql & vbCrLf & " from [" & Replace(DbSource, "]", "]]") & "].[dbo].[BudgetsAttività]"
        sSql = sSql & vbCrLf & " where "
        ' NOT EXISTS skips every source row whose IdConto and IdContatto pair is already in the
        ' destination. Existing destination rows are left unchanged, and running the import twice
        ' adds nothing the second time.
        sSql = sSql & vbCrLf & " NOT Exists ( select IdConto  "
        sSql = sSql & vbCrLf & " from [" & Replace(DbOut, "]", "]]") & "].[dbo].[BudgetsAttività]"
        sSql = sSql & vbCrLf & " where "
        ' Both tables are named BudgetsAttività. The source columns are therefore fully qualified,
        ' while the bare IdConto and IdContatto resolve to the inner destination table.
        sSql = sSql & vbCrLf & " IdConto = [" & Replace(DbSource, "]", "]]") & "].[dbo].[BudgetsAttività].IdConto"
        sSql = sSql & vbCrLf & " and "
        sSql = sSql & vbCrLf & " IdContatto = [" & Replace(DbSource, "]", "]]") & "].[dbo].[BudgetsAttività].IdContatto"
        sSql = sSql & vbCrLf & ")"

        CreaEseguiSpImport(sSql)


        ' The fallback runs only when errorImp is True at this point. A failure of the bulk
        ' statement that does not set errorImp skips it.
        If errorImp = True Then

            ' The fallback reads through CnS, opened from StringaSynchro, and writes through cn.
            ' DbOut and DbSource play no part in which databases it touches.
            CnS.Open(StringaSynchro)
            sSql = "select * from BudgetsAttività"
            ' This reads the whole table, with no filter against the destination, so every source
            ' row is visited.
            rrcd0.Open(sSql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd0.EOF = False Then
                ImportaParziale.Comunica.Text = "BudgetsAttività"
                ImportaParziale.Refresh()

                ImportaParziale.ProgressBar1.Visible = True
                ' The cursor moves to the last row before RecordCount is read, then back to the
                ' first row. For a Maximum of 100 and 40 rows, passo is 2.5 per row.
                rrcd0.MoveLast()
                passo = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                myPct = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = myPct
            End If

            ' The loop stops at the end of rrcd0. When the table is empty, the progress setup
            ' above is skipped and passo stays 0.
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso rrcd0.EOF = False

                sSql = "select * from "
                sSql = sSql & vbCrLf & " BudgetsAttività"
                sSql = sSql & vbCrLf & " where "
                ' The lookup selects on IdConto; the rows are then scanned for the same IdContatto,
                ' as in the bulk insert.
                sSql = sSql & vbCrLf & " IdConto = " & rrcd0("idconto").Value
                ' The keyset cursor with pessimistic locking lets the found row be edited, or a
                ' new row be added, through the same recordset.
                rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                ' Both sides are converted to text before comparing, so a stored number matches
                ' its text form, and two null values compare as equal.
                Do While rrcd1.State = ADODB.ObjectStateEnum.adStateOpen AndAlso rrcd1.EOF = False AndAlso Convert.ToString(rrcd1("idContatto").Value) <> Convert.ToString(rrcd0("idContatto").Value)
                    rrcd1.MoveNext()
                Loop
                ' If no row has this IdConto and IdContatto pair, a new one is added. Otherwise the
                ' matching row is updated in place.
                If rrcd1.EOF = True Then
                    rrcd1.AddNew()
                End If

                ' All columns are written, including the two key columns. An existing row gets the
                ' same key values back, while a row just added by AddNew gets its keys here.
                rrcd1("idconto").Value = rrcd0("idconto").Value
                rrcd1("idContatto").Value = rrcd0("idContatto").Value
                rrcd1("descrizione").Value = rrcd0("descrizione").Value
                rrcd1("UnitaMisura").Value = rrcd0("UnitaMisura").Value
                rrcd1("Unita1").Value = rrcd0("Unita1").Value
                rrcd1("Prezzo1").Value = rrcd0("Prezzo1").Value
                rrcd1("Budget1").Value = rrcd0("Budget1").Value
                rrcd1("PercLoco1").Value = rrcd0("PercLoco1").Value
                rrcd1("Unita2").Value = rrcd0("Unita2").Value
                rrcd1("Prezzo2").Value = rrcd0("Prezzo2").Value
                rrcd1("Budget2").Value = rrcd0("Budget2").Value
                rrcd1("PercLoco2").Value = rrcd0("PercLoco2").Value
                rrcd1("Unita3").Value = rrcd0("Unita3").Value
                rrcd1("Prezzo3").Value = rrcd0("Prezzo3").Value
                rrcd1("Budget3").Value = rrcd0("Budget3").Value
                rrcd1("PercLoco3").Value = rrcd0("PercLoco3").Value
                rrcd1("Unita4").Value = rrcd0("Unita4").Value
                rrcd1("Prezzo4").Value = rrcd0("Prezzo4").Value
                rrcd1("Budget4").Value = rrcd0("Budget4").Value
                rrcd1("PercLoco4").Value = rrcd0("PercLoco4").Value
                rrcd1("Unita5").Value = rrcd0("Unita5").Value
                rrcd1("Prezzo5").Value = rrcd0("Prezzo5").Value
                rrcd1("Budget5").Value = rrcd0("Budget5").Value
                rrcd1("PercLoco5").Value = rrcd0("PercLoco5").Value
                rrcd1("Unita6").Value = rrcd0("Unita6").Value
                rrcd1("Prezzo6").Value = rrcd0("Prezzo6").Value
                rrcd1("Budget6").Value = rrcd0("Budget6").Value
                rrcd1("PercLoco6").Value = rrcd0("PercLoco6").Value
                rrcd1("Unita7").Value = rrcd0("Unita7").Value
                rrcd1("Prezzo7").Value = rrcd0("Prezzo7").Value
                rrcd1("Budget7").Value = rrcd0("Budget7").Value
                rrcd1("PercLoco7").Value = rrcd0("PercLoco7").Value
                rrcd1("Unita8").Value = rrcd0("Unita8").Value
                rrcd1("Prezzo8").Value = rrcd0("Prezzo8").Value
                rrcd1("Budget8").Value = rrcd0("Budget8").Value
                rrcd1("PercLoco8").Value = rrcd0("PercLoco8").Value
                rrcd1("Unita9").Value = rrcd0("Unita9").Value
                rrcd1("Prezzo9").Value = rrcd0("Prezzo9").Value
                rrcd1("Budget9").Value = rrcd0("Budget9").Value
                rrcd1("PercLoco9").Value = rrcd0("PercLoco9").Value
                rrcd1("Unita10").Value = rrcd0("Unita10").Value
                rrcd1("Prezzo10").Value = rrcd0("Prezzo10").Value
                rrcd1("Budget10").Value = rrcd0("Budget10").Value
                rrcd1("PercLoco10").Value = rrcd0("PercLoco10").Value
                rrcd1("Unita11").Value = rrcd0("Unita11").Value
                rrcd1("Prezzo11").Value = rrcd0("Prezzo11").Value
                rrcd1("Budget11").Value = rrcd0("Budget11").Value
                rrcd1("PercLoco11").Value = rrcd0("PercLoco11").Value
                rrcd1("Unita12").Value = rrcd0("Unita12").Value
                rrcd1("Prezzo12").Value = rrcd0("Prezzo12").Value
                rrcd1("Budget12").Value = rrcd0("Budget12").Value
                rrcd1("PercLoco12").Value = rrcd0("PercLoco12").Value
                rrcd1("idTipo").Value = rrcd0("idTipo").Value
                ' Update saves either the new row or the edited one, whichever the branch above
                ' chose.
                rrcd1.Update()
                ' Closing here is needed because the next row reopens rrcd1. ADO raises an error
                ' when Open is called on a recordset that is still open.
                rrcd1.Close()

                ' The running total wraps to 0 instead of exceeding Maximum, which would be out of
                ' range for the progress bar. With passo 2.5 and Maximum 100, the value reaches
                ' 100 on the fortieth row.
                If myPct + passo > ImportaParziale.ProgressBar1.Maximum Then
                    myPct = 0
                End If
                myPct = myPct + passo
                ImportaParziale.ProgressBar1.Value = myPct

                ' Advancing after the write ensures each source row is handled exactly once.
                rrcd0.MoveNext()
            Loop
            ' rrcd0 is closed before its connection CnS, the reverse of the order in which they
            ' were opened.
            rrcd0.Close()
            CnS.Close()
        End If

        ' This is recorded for the current site whether the bulk insert succeeded or the fallback
        ' ran, when no error stopped the import.
        AggiornaSynchro(Identificasede.Id_SedeGlobale, "Import in " & DbOut & " Budget Attività", "")
        ' Leaving here keeps the error handler below from running after a successful import.
        Exit Sub
' Every error shows its message, closes what is open and stops the import, so it is not logged.
errori:
        MsgBox(Err.Description)
        ' This runs after the message box is dismissed, closing the recordsets that may have been
        ' left open when the error struck.
        ChiudiRecordsetImportHq1()
    End Sub

End Module
