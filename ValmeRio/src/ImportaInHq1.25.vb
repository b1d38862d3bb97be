' Copies the chart of accounts and its title rows from a source database into a target database,
' using two passes per table. The first pass is a set-based INSERT…SELECT across the two catalogs.
' The second pass walks a recordset read over the synchro connection and upserts each row through
' the cn connection. Both procedures share module-level state: the SQL buffer sSql, the
' connections cn and CnS, and the recordsets rrcd0 and rrcd1. Each must therefore be closed before
' the next step or procedure reopens it. Progress is shown on the ImportaParziale form, and any
' error is reported by a message box before execution resumes at the next statement.
Imports ADODB

Partial Module ImportaInHq1


    ''' <summary>
    ''' Runs five steps in order: default missing site ids, bulk-insert new accounts, upsert
    ''' accounts row by row from the synchro database, recopy IdGruppi and IdMastro, then delete
    ''' orphaned accounts. The two database names are spliced between brackets into every statement,
    ''' so they must be bare catalog names.
    ''' </summary>
    Public Sub Import_conti(ByRef DbOut As String, ByRef DbSource As String)
        Dim i As Double, avanza As Double
        On Error Resume Next
        ' The GoTo handler replaces the Resume Next set just above, so every error jumps to L0.
        On Error GoTo L0

        Err.Clear()
        ' Gives rows with a NULL IdSedeLocale the current site id on cn before anything is copied.
        cn.Execute("UPDATE Conti Set IdSedelocale=" & Id_SedeGlobale & " where idsedelocale is NULL")

        sSql = ""

        ' Column list and SELECT list are positional and must stay in the same order; adding a
        ' column means editing both.
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[conti] ("
        sSql = sSql & vbCrLf & "IdConto"
        sSql = sSql & vbCrLf & " ,NumeroConto"
        sSql = sSql & vbCrLf & " ,NomeConto"
        sSql = sSql & vbCrLf & " ,IDTipoConto"
        sSql = sSql & vbCrLf & " ,ContoReport"
        sSql = sSql & vbCrLf & " ,IdProgetto"
        sSql = sSql & vbCrLf & " ,IdGruppoCoge"
        sSql = sSql & vbCrLf & " ,IdChiave"
        sSql = sSql & vbCrLf & " ,Category"
        sSql = sSql & vbCrLf & " ,Number"
        sSql = sSql & vbCrLf & " ,Descrizione"
        sSql = sSql & vbCrLf & " ,IdSede"
        sSql = sSql & vbCrLf & " ,IdMastro"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"

        sSql = sSql & vbCrLf & " ,idgruppi"

        sSql = sSql & vbCrLf & " ,Seleziona"
        sSql = sSql & vbCrLf & " ,FirstBudget"
        sSql = sSql & vbCrLf & " ,Revisions"
        sSql = sSql & vbCrLf & " ,IdTitolo"
        sSql = sSql & vbCrLf & " ,UnMisura"
        sSql = sSql & vbCrLf & " ,Quant"
        sSql = sSql & vbCrLf & " ,Price"

        sSql = sSql & vbCrLf & " , IdAreaBil "
        sSql = sSql & vbCrLf & " , IdQuadro  "
        sSql = sSql & vbCrLf & " , IdAreaEts  "
        sSql = sSql & vbCrLf & " , IdGruppiEts "
        sSql = sSql & vbCrLf & " , IDBilETS "
        sSql = sSql & vbCrLf & " , IDEcon "


        sSql = sSql & vbCrLf & " )"


        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "IdConto"
        sSql = sSql & vbCrLf & " ,NumeroConto"
        sSql = sSql & vbCrLf & " ,NomeConto"
        sSql = sSql & vbCrLf & " ,IDTipoConto"
        sSql = sSql & vbCrLf & " ,ContoReport"
        sSql = sSql & vbCrLf & " ,IdProgetto"
        sSql = sSql & vbCrLf & " ,IdGruppoCoge"
        sSql = sSql & vbCrLf & " ,IdChiave"
        sSql = sSql & vbCrLf & " ,Category"
        sSql = sSql & vbCrLf & " ,Number"
        sSql = sSql & vbCrLf & " ,Descrizione"
        sSql = sSql & vbCrLf & " ,IdSede"
        sSql = sSql & vbCrLf & " ,IdMastro"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"

        sSql = sSql & vbCrLf & " ,idgruppi"

        ' Seleziona is always reset to 0 on insert rather than copied from the source.
        sSql = sSql & vbCrLf & " ,0"
        sSql = sSql & vbCrLf & " ,FirstBudget"
        sSql = sSql & vbCrLf & " ,Revisions"
        sSql = sSql & vbCrLf & " ,IdTitolo"
        sSql = sSql & vbCrLf & " ,UnMisura"
        sSql = sSql & vbCrLf & " ,Quant"
        sSql = sSql & vbCrLf & " ,Price"

        sSql = sSql & vbCrLf & " , IdAreaBil "
        sSql = sSql & vbCrLf & " , IdQuadro  "
        sSql = sSql & vbCrLf & " , IdAreaEts  "
        sSql = sSql & vbCrLf & " , IdGruppiEts "
        sSql = sSql & vbCrLf & " , IDBilETS "
        sSql = sSql & vbCrLf & " , IDEcon "

        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[conti]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " NOT Exists ( select IdConto  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[conti]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " IdConto = [" & DbSource & "].[dbo].[conti].IdConto"
        sSql = sSql & vbCrLf & ")"

        ' Skips any IdConto that occurs more than once in the source. The inner table is aliased
        ' C, so the three-part name refers to the outer row, and duplicated ids are not
        ' bulk-inserted at all.
        sSql = sSql & vbCrLf & " AND NOT ( select Count(IdConto)  "
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[conti] C"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " IdConto = [" & DbSource & "].[dbo].[conti].IdConto ) > 1"

        CreaEseguiSpImport(sSql)


        ' CnS is a second connection built from StringaSynchro; it is only the read side of the
        ' row-by-row pass.
        CnS.Open(StringaSynchro)

        sSql = "select * from conti"
        ' On site 1, only rows from other sites (idsedelocale > 1) or project 10000001 are pulled.
        ' Every other site pulls all rows.
        If Id_SedeGlobale = 1 Then
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " idsedelocale > 1 Or IdProgetto = 10000001 "
        End If

        rrcd0.Open(sSql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then

            ImportaParziale.Comunica.Text = "conti"
            ImportaParziale.Refresh()

            ImportaParziale.ProgressBar1.Visible = True
            ' MoveLast before reading RecordCount makes the keyset cursor report the full count.
            ' For example, Maximum 100 and 400 rows give a step of 0.25 per row.
            rrcd0.MoveLast()

            i = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            avanza = 0
            rrcd0.MoveFirst()

            ImportaParziale.ProgressBar1.Value = avanza
        End If

        ' The State test stops the loop cleanly when the Open above failed and the handler resumed
        ' with the recordset still closed.
        Do While rrcd0.State = ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF

            sSql = "select * from "
            sSql = sSql & vbCrLf & " conti"
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " IdConto = " & rrcd0.Fields("idconto").Value
            ' Finds the account by IdConto on cn. If it is absent, AddNew creates it, so the
            ' assignments below serve both update and insert.
            rrcd1.Open(sSql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd1.EOF Then
                rrcd1.AddNew()
            End If
            rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
            rrcd1.Fields("numeroconto").Value = rrcd0.Fields("numeroconto").Value
            rrcd1.Fields("nomeconto").Value = rrcd0.Fields("nomeconto").Value
            rrcd1.Fields("IDTipoConto").Value = rrcd0.Fields("IDTipoConto").Value
            rrcd1.Fields("ContoReport").Value = rrcd0.Fields("ContoReport").Value
            rrcd1.Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
            rrcd1.Fields("IdGruppoCoge").Value = rrcd0.Fields("IdGruppoCoge").Value
            rrcd1.Fields("idchiave").Value = rrcd0.Fields("idchiave").Value
            rrcd1.Fields("Category").Value = rrcd0.Fields("Category").Value
            rrcd1.Fields("Number").Value = rrcd0.Fields("Number").Value
            rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value
            rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value
            rrcd1.Fields("Idmastro").Value = rrcd0.Fields("Idmastro").Value
            rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
            rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
            rrcd1.Fields("IdGruppi").Value = rrcd0.Fields("IdGruppi").Value
            rrcd1.Fields("Seleziona").Value = 0
            rrcd1.Fields("FirstBudget").Value = rrcd0.Fields("FirstBudget").Value
            rrcd1.Fields("Revisions").Value = rrcd0.Fields("Revisions").Value
            rrcd1.Fields("IdTitolo").Value = rrcd0.Fields("IdTitolo").Value
            rrcd1.Fields("UnMisura").Value = rrcd0.Fields("UnMisura").Value
            rrcd1.Fields("Quant").Value = rrcd0.Fields("Quant").Value
            rrcd1.Fields("Price").Value = rrcd0.Fields("Price").Value

            ' These six columns are copied only when the source has a value, so a NULL in the
            ' synchro row never blanks a value already in the target.
            If Not IsDBNull(rrcd0.Fields("IdAreaBil").Value) Then
                rrcd1.Fields("IdAreaBil").Value = rrcd0.Fields("IdAreaBil").Value
            End If
            If Not IsDBNull(rrcd0.Fields("IdQuadro").Value) Then
                rrcd1.Fields("IdQuadro").Value = rrcd0.Fields("IdQuadro").Value
            End If
            If Not IsDBNull(rrcd0.Fields("IdAreaEts").Value) Then
                rrcd1.Fields("IdAreaEts").Value = rrcd0.Fields("IdAreaEts").Value
            End If
            If Not IsDBNull(rrcd0.Fields("IdGruppiEts").Value) Then
                rrcd1.Fields("IdGruppiEts").Value = rrcd0.Fields("IdGruppiEts").Value
            End If
            If Not IsDBNull(rrcd0.Fields("IDBilETS").Value) Then
                rrcd1.Fields("IDBilETS").Value = rrcd0.Fields("IDBilETS").Value
            End If
            If Not IsDBNull(rrcd0.Fields("IDEcon").Value) Then
                rrcd1.Fields("IDEcon").Value = rrcd0.Fields("IDEcon").Value
            End If

            rrcd1.Update()
            ' rrcd1 must be closed here because the next iteration reopens the same shared object.
            rrcd1.Close()

            ' Rounding of the fractional step can push the running total past Maximum, which the
            ' progress bar would reject. Restarting at 0 keeps the value in range.
            If avanza + i > ImportaParziale.ProgressBar1.Maximum Then
                avanza = 0
            End If

            avanza = avanza + i
            ImportaParziale.ProgressBar1.Value = avanza

            rrcd0.MoveNext()
        Loop
        ' Closing rrcd0 and CnS frees the shared objects for Import_ContiTitoli, which reopens
        ' both.
        rrcd0.Close()
        CnS.Close()



        'RICOPIO VALORI MASTRI E GRUPPI
        sSql = "UPDATE [" & DbOut & "].[dbo].[Conti] SET"
        ' MAX collapses the possibly several source rows for one IdConto into a single scalar.
        ' Target rows with no source match give NULL, and the WHERE leaves them untouched.
        sSql = sSql & vbCrLf & " IdGruppi=(Select MAX(IdGruppi) "
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[Conti]"
        sSql = sSql & vbCrLf & " where IdConto =  [" & DbOut & "].[dbo].[Conti].[IdConto])"
        sSql = sSql & vbCrLf & " WHERE NOT  (Select MAX(IdGruppi)   "
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[Conti]"
        sSql = sSql & vbCrLf & " where IdConto =  [" & DbOut & "].[dbo].[Conti].[IdConto]) IS NULL"
        CreaEseguiSpImport(sSql)

        sSql = "UPDATE [" & DbOut & "].[dbo].[Conti] SET"
        sSql = sSql & vbCrLf & " IdMastro=(Select MAX(IdMastro) "
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[Conti]"
        sSql = sSql & vbCrLf & " where IdConto =  [" & DbOut & "].[dbo].[Conti].[IdConto])"
        sSql = sSql & vbCrLf & " WHERE NOT  (Select MAX(IdMastro)   "
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[Conti]"
        sSql = sSql & vbCrLf & " where IdConto =  [" & DbOut & "].[dbo].[Conti].[IdConto]) IS NULL"
        CreaEseguiSpImport(sSql)

        ' Removes target accounts that are missing from the source and that no Partitadoppia row
        ' in the target references.
        sSql = "DELETE FROM [" & DbOut & "].[dbo].[Conti]  "
        sSql = sSql & vbCrLf & " WHERE NOT Exists (Select IdConto "
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[Conti]"
        sSql = sSql & vbCrLf & " where IdConto =  [" & DbOut & "].[dbo].[Conti].[IdConto])"
        sSql = sSql & vbCrLf & " AND NOT Exists (Select IdConto   "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[Partitadoppia]"
        sSql = sSql & vbCrLf & " where IdConto =  [" & DbOut & "].[dbo].[Conti].[IdConto])"
        ' Rows belonging to the current site are kept. A NULL IdSedeLocale makes the comparison
        ' unknown, so those rows are kept as well.
        sSql = sSql & vbCrLf & " AND NOT IdSedeLocale =  " & Id_SedeGlobale


        ' Unlike the other set-based statements, this delete runs directly on cn rather than
        ' through CreaEseguiSpImport.
        cn.Execute(sSql)

        ' Records the finished import for the current site with a descriptive label.
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Budget Lines", "")
        Exit Sub
' Shows the error text, then Resume Next continues with the statement after the one that failed. A
' failing step therefore does not stop the later ones.
L0:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Same two-pass pattern as Import_conti, applied to ContiTitoli keyed by IDTitolo. It has no
    ''' duplicate filter, no recopy of parent ids and no delete step.
    ''' </summary>
    Public Sub Import_ContiTitoli(ByRef DbOut As String, ByRef DbSource As String)
        Dim i As Double, avanza As Double
        On Error GoTo L0

        Err.Clear()

        sSql = ""

        ' Inserts source titles whose IDTitolo is not yet in the target. Unlike the account
        ' insert, duplicated source ids are not filtered out.
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[ContiTitoli] ("
        sSql = sSql & vbCrLf & " IDTitolo"
        sSql = sSql & vbCrLf & " ,IdProgetto"
        sSql = sSql & vbCrLf & " ,T1"
        sSql = sSql & vbCrLf & " ,DT1"
        sSql = sSql & vbCrLf & " ,T2"
        sSql = sSql & vbCrLf & " ,Dt2"
        sSql = sSql & vbCrLf & " ,T3"
        sSql = sSql & vbCrLf & " ,DT3"
        sSql = sSql & vbCrLf & " ,T4"
        sSql = sSql & vbCrLf & " ,Dt4"
        sSql = sSql & vbCrLf & " ,T5"
        sSql = sSql & vbCrLf & " ,Dt5"
        sSql = sSql & vbCrLf & " ,BudgetItem"
        sSql = sSql & vbCrLf & " ,Titolo"
        sSql = sSql & vbCrLf & " )"


        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & " IDTitolo"
        sSql = sSql & vbCrLf & " ,IdProgetto"
        sSql = sSql & vbCrLf & " ,T1"
        sSql = sSql & vbCrLf & " ,DT1"
        sSql = sSql & vbCrLf & " ,T2"
        sSql = sSql & vbCrLf & " ,Dt2"
        sSql = sSql & vbCrLf & " ,T3"
        sSql = sSql & vbCrLf & " ,DT3"
        sSql = sSql & vbCrLf & " ,T4"
        sSql = sSql & vbCrLf & " ,Dt4"
        sSql = sSql & vbCrLf & " ,T5"
        sSql = sSql & vbCrLf & " ,Dt5"
        sSql = sSql & vbCrLf & " ,BudgetItem"
        sSql = sSql & vbCrLf & " ,Titolo"

        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[ContiTitoli]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " NOT Exists ( select IDTitolo  "
        sSql = sSql & vbCrLf & "				from [" & DbOut & "].[dbo].[ContiTitoli]"
        sSql = sSql & vbCrLf & "				where "
        sSql = sSql & vbCrLf & "				IDTitolo = [" & DbSource & "].[dbo].[ContiTitoli].IDTitolo"
        sSql = sSql & vbCrLf & ")"

        CreaEseguiSpImport(sSql)

        CnS.Open(StringaSynchro)

        sSql = "select * from ContiTitoli"
        ' Only titles of project 10000001 are pulled from the synchro database, whatever the
        ' current site is.
        sSql = sSql & vbCrLf & " where IdProgetto = 10000001 "
        rrcd0.Open(sSql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If Not rrcd0.EOF Then

            ImportaParziale.Comunica.Text = "Titoli Budget Lines"
            ImportaParziale.Refresh()

            ImportaParziale.ProgressBar1.Visible = True
            rrcd0.MoveLast()

            i = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            avanza = 0
            rrcd0.MoveFirst()

            ImportaParziale.ProgressBar1.Value = avanza
        End If
        Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
            sSql = "select * from "
            sSql = sSql & vbCrLf & " ContiTitoli"
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " IDTitolo = " & rrcd0.Fields("IDTitolo").Value
            ' Upserts by IDTitolo on cn. Every column is overwritten, including NULLs, with no
            ' guard like the one used for accounts.
            rrcd1.Open(sSql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd1.EOF Then
                rrcd1.AddNew()
            End If
            rrcd1.Fields("IDTitolo").Value = rrcd0.Fields("IDTitolo").Value
            rrcd1.Fields("T1").Value = rrcd0.Fields("T1").Value
            rrcd1.Fields("DT1").Value = rrcd0.Fields("DT1").Value
            rrcd1.Fields("T2").Value = rrcd0.Fields("T2").Value
            rrcd1.Fields("DT2").Value = rrcd0.Fields("DT2").Value
            rrcd1.Fields("T3").Value = rrcd0.Fields("T3").Value
            rrcd1.Fields("DT3").Value = rrcd0.Fields("DT3").Value
            rrcd1.Fields("T4").Value = rrcd0.Fields("T4").Value
            rrcd1.Fields("DT4").Value = rrcd0.Fields("DT4").Value
            rrcd1.Fields("T5").Value = rrcd0.Fields("T5").Value
            rrcd1.Fields("DT5").Value = rrcd0.Fields("DT5").Value
            rrcd1.Fields("BudgetItem").Value = rrcd0.Fields("BudgetItem").Value
            rrcd1.Fields("Titolo").Value = rrcd0.Fields("Titolo").Value
            ' IdProgetto is copied too, so an existing title keeps the project value it has in the
            ' synchro row.
            rrcd1.Fields("IdProgetto").Value = rrcd0.Fields("IdProgetto").Value

            rrcd1.Update()
            rrcd1.Close()
            If avanza + i > ImportaParziale.ProgressBar1.Maximum Then
                avanza = 0
            End If

            avanza = avanza + i
            ImportaParziale.ProgressBar1.Value = avanza
            rrcd0.MoveNext()
        Loop
        ' Releases the shared recordset and connection so later imports can reopen them.
        rrcd0.Close()
        CnS.Close()

        ' This log entry is written under IdSource, while Import_conti logs under Id_SedeGlobale.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Budget Lines - Titoli", "")
        Exit Sub
' Same reporting as above: show the message, then resume at the next statement.
L0:
        MsgBox(Err.Description)
        Resume Next
    End Sub


End Module
