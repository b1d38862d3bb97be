' Copies the BudgetsAttività table from a source database into a target database and then logs the
' run through AggiornaSynchro. The main path is one INSERT ... SELECT passed to
' CreaEseguiSpImport, which adds only source rows whose IdConto and IdContatto pair is not yet in
' the target. If ExpTabelle1_14.errorImp is True afterwards, a row-by-row pass follows. It reads
' every row through CnS, finds or adds the matching row through cn, copies all columns and
' advances the ImportaParziale progress bar. Ssql, rrcd0 and rrcd1 are declared outside this
' routine and are reused at each step.
Imports ADODB

Partial Module ImportaInHq1
    Sub Import_BudgetsAttività(ByRef DbOut As String, ByRef DbSource As String)
        ' Any error shows its message. A row whose write fails is cancelled and skipped; other
        ' errors resume at the next statement, so a failing row does not stop the loop and the log
        ' at the end is still written.
        On Error GoTo errore
        ' Clears any error left over from earlier code, so the handler below starts from a clean
        ' Err object.
        Err.Clear()



        ' Both variables are Double. conta is the progress-bar step for each source row, and
        ' contatore1 is the running position.
        Dim conta, contatore1 As Double
        ' Doubling each closing bracket keeps a database name that contains "]" inside its [ ]
        ' delimiters. For example, "a]b" becomes [a]]b].
        Dim dbOutEsc As String = Replace(DbOut, "]", "]]")
        Dim dbSourceEsc As String = Replace(DbSource, "]", "]]")


        Ssql = ""
        ' The INSERT and SELECT lists must name the same 53 columns in the same order, because
        ' values are matched by position. A column added to one list must also be added to the
        ' other.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & dbOutEsc & "].[dbo].[BudgetsAttività] ("
        Ssql = Ssql & vbCrLf & "IdConto"
        Ssql = Ssql & vbCrLf & " ,IdContatto"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,UnitaMisura"
        Ssql = Ssql & vbCrLf & " ,Unita1"
        Ssql = Ssql & vbCrLf & " ,Prezzo1"
        Ssql = Ssql & vbCrLf & " ,Budget1"
        Ssql = Ssql & vbCrLf & " ,PercLoco1"
        Ssql = Ssql & vbCrLf & " ,Unita2"
        Ssql = Ssql & vbCrLf & " ,Prezzo2"
        Ssql = Ssql & vbCrLf & " ,Budget2"
        Ssql = Ssql & vbCrLf & " ,PercLoco2"
        Ssql = Ssql & vbCrLf & " ,Unita3"
        Ssql = Ssql & vbCrLf & " ,Prezzo3"
        Ssql = Ssql & vbCrLf & " ,Budget3"
        Ssql = Ssql & vbCrLf & " ,PercLoco3"
        Ssql = Ssql & vbCrLf & " ,Unita4"
        Ssql = Ssql & vbCrLf & " ,Prezzo4"
        Ssql = Ssql & vbCrLf & " ,Budget4"
        Ssql = Ssql & vbCrLf & " ,PercLoco4"
        Ssql = Ssql & vbCrLf & " ,Unita5"
        Ssql = Ssql & vbCrLf & " ,Prezzo5"
        Ssql = Ssql & vbCrLf & " ,Budget5"
        Ssql = Ssql & vbCrLf & " ,PercLoco5"
        Ssql = Ssql & vbCrLf & " ,Unita6"
        Ssql = Ssql & vbCrLf & " ,Prezzo6"
        Ssql = Ssql & vbCrLf & " ,Budget6"
        Ssql = Ssql & vbCrLf & " ,PercLoco6"
        Ssql = Ssql & vbCrLf & " ,Unita7"
        Ssql = Ssql & vbCrLf & " ,Prezzo7"
        Ssql = Ssql & vbCrLf & " ,Budget7"
        Ssql = Ssql & vbCrLf & " ,PercLoco7"
        Ssql = Ssql & vbCrLf & " ,Unita8"
        Ssql = Ssql & vbCrLf & " ,Prezzo8"
        Ssql = Ssql & vbCrLf & " ,Budget8"
        Ssql = Ssql & vbCrLf & " ,PercLoco8"
        Ssql = Ssql & vbCrLf & " ,Unita9"
        Ssql = Ssql & vbCrLf & " ,Prezzo9"
        Ssql = Ssql & vbCrLf & " ,Budget9"
        Ssql = Ssql & vbCrLf & " ,PercLoco9"
        Ssql = Ssql & vbCrLf & " ,Unita10"
        Ssql = Ssql & vbCrLf & " ,Prezzo10"
        Ssql = Ssql & vbCrLf & " ,Budget10"
        Ssql = Ssql & vbCrLf & " ,PercLoco10"
        Ssql = Ssql & vbCrLf & " ,Unita11"
        Ssql = Ssql & vbCrLf & " ,Prezzo11"
        Ssql = Ssql & vbCrLf & " ,Budget11"
        Ssql = Ssql & vbCrLf & " ,PercLoco11"
        Ssql = Ssql & vbCrLf & " ,Unita12"
        Ssql = Ssql & vbCrLf & " ,Prezzo12"
        Ssql = Ssql & vbCrLf & " ,Budget12"
        Ssql = Ssql & vbCrLf & " ,PercLoco12"
        Ssql = Ssql & vbCrLf & " ,Idtipo"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "

        Ssql = Ssql & vbCrLf & "IdConto"
        Ssql = Ssql & vbCrLf & " ,IdContatto"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,UnitaMisura"
        Ssql = Ssql & vbCrLf & " ,Unita1"
        Ssql = Ssql & vbCrLf & " ,Prezzo1"
        Ssql = Ssql & vbCrLf & " ,Budget1"
        Ssql = Ssql & vbCrLf & " ,PercLoco1"
        Ssql = Ssql & vbCrLf & " ,Unita2"
        Ssql = Ssql & vbCrLf & " ,Prezzo2"
        Ssql = Ssql & vbCrLf & " ,Budget2"
        Ssql = Ssql & vbCrLf & " ,PercLoco2"
        Ssql = Ssql & vbCrLf & " ,Unita3"
        Ssql = Ssql & vbCrLf & " ,Prezzo3"
        Ssql = Ssql & vbCrLf & " ,Budget3"
        Ssql = Ssql & vbCrLf & " ,PercLoco3"
        Ssql = Ssql & vbCrLf & " ,Unita4"
        Ssql = Ssql & vbCrLf & " ,Prezzo4"
        Ssql = Ssql & vbCrLf & " ,Budget4"
        Ssql = Ssql & vbCrLf & " ,PercLoco4"
        Ssql = Ssql & vbCrLf & " ,Unita5"
        Ssql = Ssql & vbCrLf & " ,Prezzo5"
        Ssql = Ssql & vbCrLf & " ,Budget5"
        Ssql = Ssql & vbCrLf & " ,PercLoco5"
        Ssql = Ssql & vbCrLf & " ,Unita6"
        Ssql = Ssql & vbCrLf & " ,Prezzo6"
        Ssql = Ssql & vbCrLf & " ,Budget6"
        Ssql = Ssql & vbCrLf & " ,PercLoco6"
        Ssql = Ssql & vbCrLf & " ,Unita7"
        Ssql = Ssql & vbCrLf & " ,Prezzo7"
        Ssql = Ssql & vbCrLf & " ,Budget7"
        Ssql = Ssql & vbCrLf & " ,PercLoco7"
        Ssql = Ssql & vbCrLf & " ,Unita8"
        Ssql = Ssql & vbCrLf & " ,Prezzo8"
        Ssql = Ssql & vbCrLf & " ,Budget8"
        Ssql = Ssql & vbCrLf & " ,PercLoco8"
        Ssql = Ssql & vbCrLf & " ,Unita9"
        Ssql = Ssql & vbCrLf & " ,Prezzo9"
        Ssql = Ssql & vbCrLf & " ,Budget9"
        Ssql = Ssql & vbCrLf & " ,PercLoco9"
        Ssql = Ssql & vbCrLf & " ,Unita10"
        Ssql = Ssql & vbCrLf & " ,Prezzo10"
        Ssql = Ssql & vbCrLf & " ,Budget10"
        Ssql = Ssql & vbCrLf & " ,PercLoco10"
        Ssql = Ssql & vbCrLf & " ,Unita11"
        Ssql = Ssql & vbCrLf & " ,Prezzo11"
        Ssql = Ssql & vbCrLf & " ,Budget11"
        Ssql = Ssql & vbCrLf & " ,PercLoco11"
        Ssql = Ssql & vbCrLf & " ,Unita12"
        Ssql = Ssql & vbCrLf & " ,Prezzo12"
        Ssql = Ssql & vbCrLf & " ,Budget12"
        Ssql = Ssql & vbCrLf & " ,PercLoco12"
        Ssql = Ssql & vbCrLf & " ,Idtipo"
        ' Unqualified column names in the SELECT list resolve to this source table.
        Ssql = Ssql & vbCrLf & " from [" & dbSourceEsc & "].[dbo].[BudgetsAttività]"
        Ssql = Ssql & vbCrLf & " where "
        ' The correlated NOT EXISTS skips source rows whose IdConto and IdContatto pair already
        ' exists in the target. Those target rows are left unchanged, whereas the row-by-row pass
        ' below overwrites them.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select IdConto  "
        Ssql = Ssql & vbCrLf & " from [" & dbOutEsc & "].[dbo].[BudgetsAttività]"
        Ssql = Ssql & vbCrLf & " where "
        ' Inside the subquery, the bare IdConto and IdContatto resolve to the target table. The
        ' source side is fully qualified so that it refers to the outer row.
        Ssql = Ssql & vbCrLf & " IdConto = [" & dbSourceEsc & "].[dbo].[BudgetsAttività].IdConto"
        Ssql = Ssql & vbCrLf & " and "
        Ssql = Ssql & vbCrLf & " IdContatto = [" & dbSourceEsc & "].[dbo].[BudgetsAttività].IdContatto"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpImport(Ssql)
        If ExpTabelle1_14.errorImp = True Then
            'conversione da access a sqlserver
            CnS.Open(StringaSynchro)

            Ssql = "select * from BudgetsAttività"
            ' The source rows come through CnS, while the target lookups below go through cn. The
            ' unqualified table name therefore resolves in each connection's own database.
            rrcd0.Open(Ssql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            ' For an empty table this block is skipped, and the loop below does not run because
            ' EOF is already True.
            If rrcd0.EOF = False Then
                ImportaParziale.Comunica.Text = "BudgetsAttività"
                ImportaParziale.Refresh()

                ImportaParziale.ProgressBar1.Visible = True

                ' MoveLast walks to the end so that RecordCount reports the full row count.
                ' MoveFirst then returns to the first row for the loop.
                rrcd0.MoveLast()
                ' For example, a Maximum of 100 with 8 rows gives a step of 12.5 per row, so the
                ' bar reaches 100 after the eighth row.
                conta = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                contatore1 = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = contatore1
            End If
            ' The State check means the loop is skipped when the Open above failed and the handler
            ' resumed at the next statement.
            Do While rrcd0.State = ObjectStateEnum.adStateOpen AndAlso rrcd0.EOF = False

                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " BudgetsAttività"
                Ssql = Ssql & vbCrLf & " where "
                ' This lookup selects on IdConto; the rows are then scanned for the same IdContatto,
                ' as in the INSERT. IdConto is placed in the SQL unquoted, so it must be numeric.
                Ssql = Ssql & vbCrLf & " IdConto = " & rrcd0("idconto").Value
                rrcd1.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' Convert.ToString turns a DBNull value into an empty string, so a null IdContatto
                ' compares equal to another null rather than raising an error. The values are
                ' compared as text.
                Do While rrcd1.State = ObjectStateEnum.adStateOpen AndAlso rrcd1.EOF = False AndAlso Convert.ToString(rrcd1("idContatto").Value) <> Convert.ToString(rrcd0("idContatto").Value)
                    rrcd1.MoveNext()
                Loop
                ' A new row is added only when no target row has this IdConto and IdContatto pair.
                ' Otherwise the matching row is overwritten with the source values.
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If
                ' For an existing match, these first two assignments write back the same key
                ' values. For a new row, they set its key.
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


                ' Update writes the new or changed row. Close is needed because rrcd1 is reopened
                ' with a new query for the next source row.
                rrcd1.Update()
                rrcd1.Close()
' The error handler jumps here after cancelling a failed write, so the progress bar still advances
' and the source cursor still moves on.
prossimo:

                ' Keeps the position from going past Maximum. With 3 rows the step is 33.33…, and
                ' rounding could make the third sum exceed 100, so the bar restarts at 0 instead.
                If contatore1 + conta > ImportaParziale.ProgressBar1.Maximum Then
                    contatore1 = 0
                End If
                contatore1 = contatore1 + conta
                ' Value is an Integer, so the Double position is rounded when it is assigned.
                ImportaParziale.ProgressBar1.Value = contatore1
                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()

        End If
        ' This runs whether the import used the single statement or the row-by-row pass.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Budget Attività", "")
        ' The Exit Sub keeps the normal path from falling into the handler.
        Exit Sub
errore:
        MsgBox(Err.Description)
        ' EditMode is not adEditNone only while an AddNew or an edited row is still pending. A
        ' failure at any other point takes the Resume Next below instead.
        If rrcd1 IsNot Nothing AndAlso rrcd1.State = ObjectStateEnum.adStateOpen AndAlso rrcd1.EditMode <> EditModeEnum.adEditNone Then
            rrcd1.CancelUpdate()
            rrcd1.Close()
            Resume prossimo
        End If
        Resume Next
    End Sub
End Module
