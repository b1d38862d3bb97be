' Copies the BudgetOng account budget rows from a source database into an output database. The
' main path builds one INSERT ... SELECT that adds only rows whose IDConto is missing from the
' target, limited by site number according to Id_SedeGlobale and the coordination check. If
' errorImp is True after that statement runs, a second path reads the same filtered rows over the
' synchro connection and copies them one at a time through ADO recordsets, moving a progress bar
' on the ImportaParziale form. Both paths end by logging the step through AggiornaSynchro. The
' method relies on shared variables declared outside it, such as Ssql, rrcd0, rrcd1, CnS and cn.
Partial Module ImportaInHq1

    ''' <summary>
    ''' DbOut names the database that receives rows and DbSource the one they are read from. Both
    ''' appear in the SQL only inside bracketed three-part names, with every ] doubled, so a name
    ''' such as a]b becomes [a]]b]. Both are ByRef but are never assigned here.
    ''' </summary>
    Public Sub Import_BudgetOng(ByRef DbOut As String, ByRef DbSource As String)

        ' f and i are Doubles so that fractional progress steps add up; for example, a bar Maximum
        ' of 100 with 8 source rows gives i = 12.5.
        Dim f As Double
        Dim i As Double

        ' Any runtime error jumps to the errori_ label at the end of the method, so a failure does
        ' not abandon the import.
        On Error GoTo errori_

        ' Clears any Err state left over from earlier code before this import begins.
        Err.Clear()

        ' Ssql is shared state declared outside this method, so it is emptied before the statement
        ' is built.
        Ssql = ""
        ' The target column list and the SELECT list below must stay in the same order, because
        ' INSERT ... SELECT matches columns by position. In both lists euroexpenses_2_6 comes
        ' before euroexpenses_1_6.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(DbOut, "]", "]]") & "].[dbo].[BudgetOng] ("
        Ssql = Ssql & vbCrLf & "IDConto"
        Ssql = Ssql & vbCrLf & " ,IDValuta"
        Ssql = Ssql & vbCrLf & " ,NumeroConto"
        Ssql = Ssql & vbCrLf & " ,NomeConto"
        Ssql = Ssql & vbCrLf & " ,IdTipoConto"
        Ssql = Ssql & vbCrLf & " ,ContoReport"
        Ssql = Ssql & vbCrLf & " ,Expenses_1_1"
        Ssql = Ssql & vbCrLf & " ,Expenses_2_1"
        Ssql = Ssql & vbCrLf & " ,Expenses_1_2"
        Ssql = Ssql & vbCrLf & " ,Expenses_2_2"
        Ssql = Ssql & vbCrLf & " ,Expenses_1_3"
        Ssql = Ssql & vbCrLf & " ,Expenses_2_3"
        Ssql = Ssql & vbCrLf & " ,Expenses_1_4"
        Ssql = Ssql & vbCrLf & " ,Expenses_2_4"
        Ssql = Ssql & vbCrLf & " ,Expenses_1_5"
        Ssql = Ssql & vbCrLf & " ,Expenses_2_5"
        Ssql = Ssql & vbCrLf & " ,euroexpenses_1_1"
        Ssql = Ssql & vbCrLf & " ,euroexpenses_2_1"
        Ssql = Ssql & vbCrLf & " ,euroexpenses_1_2"
        Ssql = Ssql & vbCrLf & " ,euroexpenses_2_2"
        Ssql = Ssql & vbCrLf & " ,euroexpenses_1_3"
        Ssql = Ssql & vbCrLf & " ,euroexpenses_2_3"
        Ssql = Ssql & vbCrLf & " ,euroexpenses_1_4"
        Ssql = Ssql & vbCrLf & " ,euroexpenses_2_4"
        Ssql = Ssql & vbCrLf & " ,euroexpenses_1_5"
        Ssql = Ssql & vbCrLf & " ,euroexpenses_2_5"
        Ssql = Ssql & vbCrLf & " ,Budget_1_1"
        Ssql = Ssql & vbCrLf & " ,Budget_2_1"
        Ssql = Ssql & vbCrLf & " ,Budget_1_2"
        Ssql = Ssql & vbCrLf & " ,Budget_2_2"
        Ssql = Ssql & vbCrLf & " ,Budget_1_3"
        Ssql = Ssql & vbCrLf & " ,Budget_2_3"
        Ssql = Ssql & vbCrLf & " ,Budget_1_4"
        Ssql = Ssql & vbCrLf & " ,Budget_2_4"
        Ssql = Ssql & vbCrLf & " ,Budget_1_5"
        Ssql = Ssql & vbCrLf & " ,Budget_2_5"
        Ssql = Ssql & vbCrLf & " ,BudgetApproved"
        Ssql = Ssql & vbCrLf & " ,BudgetProposal"
        Ssql = Ssql & vbCrLf & " ,Revision1"
        Ssql = Ssql & vbCrLf & " ,Revision2"
        Ssql = Ssql & vbCrLf & " ,Revision3"
        Ssql = Ssql & vbCrLf & " ,Revision4"
        Ssql = Ssql & vbCrLf & " ,Revision5"
        Ssql = Ssql & vbCrLf & " ,BudgetRevised1"
        Ssql = Ssql & vbCrLf & " ,BudgetRevised2"
        Ssql = Ssql & vbCrLf & " ,BudgetRevised3"
        Ssql = Ssql & vbCrLf & " ,BudgetRevised4"
        Ssql = Ssql & vbCrLf & " ,BudgetRevised5"
        Ssql = Ssql & vbCrLf & " ,Pcontribution"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,expenses_1_6"
        Ssql = Ssql & vbCrLf & " ,expenses_2_6"
        Ssql = Ssql & vbCrLf & " ,euroexpenses_2_6"
        Ssql = Ssql & vbCrLf & " ,euroexpenses_1_6"
        Ssql = Ssql & vbCrLf & " ,Budget_1_6"
        Ssql = Ssql & vbCrLf & " ,Budget_2_6"
        Ssql = Ssql & vbCrLf & " ,O_contribution"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IDConto"
        Ssql = Ssql & vbCrLf & " ,IDValuta"
        Ssql = Ssql & vbCrLf & " ,NumeroConto"
        Ssql = Ssql & vbCrLf & " ,NomeConto"
        Ssql = Ssql & vbCrLf & " ,IdTipoConto"
        Ssql = Ssql & vbCrLf & " ,ContoReport"
        Ssql = Ssql & vbCrLf & " ,Expenses_1_1"
        Ssql = Ssql & vbCrLf & " ,Expenses_2_1"
        Ssql = Ssql & vbCrLf & " ,Expenses_1_2"
        Ssql = Ssql & vbCrLf & " ,Expenses_2_2"
        Ssql = Ssql & vbCrLf & " ,Expenses_1_3"
        Ssql = Ssql & vbCrLf & " ,Expenses_2_3"
        Ssql = Ssql & vbCrLf & " ,Expenses_1_4"
        Ssql = Ssql & vbCrLf & " ,Expenses_2_4"
        Ssql = Ssql & vbCrLf & " ,Expenses_1_5"
        Ssql = Ssql & vbCrLf & " ,Expenses_2_5"
        Ssql = Ssql & vbCrLf & " ,euroexpenses_1_1"
        Ssql = Ssql & vbCrLf & " ,euroexpenses_2_1"
        Ssql = Ssql & vbCrLf & " ,euroexpenses_1_2"
        Ssql = Ssql & vbCrLf & " ,euroexpenses_2_2"
        Ssql = Ssql & vbCrLf & " ,euroexpenses_1_3"
        Ssql = Ssql & vbCrLf & " ,euroexpenses_2_3"
        Ssql = Ssql & vbCrLf & " ,euroexpenses_1_4"
        Ssql = Ssql & vbCrLf & " ,euroexpenses_2_4"
        Ssql = Ssql & vbCrLf & " ,euroexpenses_1_5"
        Ssql = Ssql & vbCrLf & " ,euroexpenses_2_5"
        Ssql = Ssql & vbCrLf & " ,Budget_1_1"
        Ssql = Ssql & vbCrLf & " ,Budget_2_1"
        Ssql = Ssql & vbCrLf & " ,Budget_1_2"
        Ssql = Ssql & vbCrLf & " ,Budget_2_2"
        Ssql = Ssql & vbCrLf & " ,Budget_1_3"
        Ssql = Ssql & vbCrLf & " ,Budget_2_3"
        Ssql = Ssql & vbCrLf & " ,Budget_1_4"
        Ssql = Ssql & vbCrLf & " ,Budget_2_4"
        Ssql = Ssql & vbCrLf & " ,Budget_1_5"
        Ssql = Ssql & vbCrLf & " ,Budget_2_5"
        Ssql = Ssql & vbCrLf & " ,BudgetApproved"
        Ssql = Ssql & vbCrLf & " ,BudgetProposal"
        Ssql = Ssql & vbCrLf & " ,Revision1"
        Ssql = Ssql & vbCrLf & " ,Revision2"
        Ssql = Ssql & vbCrLf & " ,Revision3"
        Ssql = Ssql & vbCrLf & " ,Revision4"
        Ssql = Ssql & vbCrLf & " ,Revision5"
        Ssql = Ssql & vbCrLf & " ,BudgetRevised1"
        Ssql = Ssql & vbCrLf & " ,BudgetRevised2"
        Ssql = Ssql & vbCrLf & " ,BudgetRevised3"
        Ssql = Ssql & vbCrLf & " ,BudgetRevised4"
        Ssql = Ssql & vbCrLf & " ,BudgetRevised5"
        Ssql = Ssql & vbCrLf & " ,Pcontribution"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,expenses_1_6"
        Ssql = Ssql & vbCrLf & " ,expenses_2_6"
        Ssql = Ssql & vbCrLf & " ,euroexpenses_2_6"
        Ssql = Ssql & vbCrLf & " ,euroexpenses_1_6"
        Ssql = Ssql & vbCrLf & " ,Budget_1_6"
        Ssql = Ssql & vbCrLf & " ,Budget_2_6"
        Ssql = Ssql & vbCrLf & " ,O_contribution"
        Ssql = Ssql & vbCrLf & " from [" & Replace(DbSource, "]", "]]") & "].[dbo].[BudgetOng]"
        ' Each optional site filter ends with its own "and", so the NOT EXISTS condition can
        ' always follow it directly. With Id_SedeGlobale = 4, coordination active and Id_sede = 2,
        ' the clause reads: where idsedelocale > 1 and not idsedelocale = 4 and NOT Exists (...).
        Ssql = Ssql & vbCrLf & " where "
        'è inserita la selezione per il coordinamento
        If Id_SedeGlobale = 1 Then
            ' When the global site is 1, only rows belonging to sites above 1 are copied.
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 "
            Ssql = Ssql & vbCrLf & " and "
        End If
        ' Both filters can apply together. When Id_SedeGlobale is 1 and coordination holds with a
        ' different Id_sede, idsedelocale > 1 simply appears twice, which leaves the result
        ' unchanged.
        If F_Coordinamento(Id_SedeGlobale) And Id_SedeGlobale <> Id_sede Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            Ssql = Ssql & vbCrLf & " and "
        End If
        'fine modifica
        Ssql = Ssql & vbCrLf & " NOT Exists ( select IDConto  "
        ' The subquery refers to the outer row through the source table's full three-part name. A
        ' row is therefore skipped when its IDConto already exists in the target, and existing
        ' target rows are left as they are, so rerunning the import adds no second copy of an
        ' IDConto already present.
        Ssql = Ssql & vbCrLf & " from [" & Replace(DbOut, "]", "]]") & "].[dbo].[BudgetOng]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IDConto = [" & Replace(DbSource, "]", "]]") & "].[dbo].[BudgetOng].IDConto"
        Ssql = Ssql & vbCrLf & ")"

        ' CreaEseguiSpImport receives the finished statement. errorImp is read afterwards to
        ' decide whether the row-by-row copy runs.
        CreaEseguiSpImport(Ssql)

        If errorImp = True Then

            ' The fallback reads through the connection opened with StringaSynchro and writes
            ' through cn, rather than naming DbSource and DbOut.
            CnS.Open(StringaSynchro)

            ' The site filters match those of the INSERT above, but there is no NOT EXISTS here. A
            ' row whose IDConto is already in the target is overwritten on this path instead of
            ' being skipped.
            Ssql = "select * from BudgetOng"
            If Id_SedeGlobale = 1 Then
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " idsedelocale > 1"
            End If
            'devo iserire una parte per il coordinamaneto per importare solo le sedi non coordinate
            If F_Coordinamento(Id_SedeGlobale) And Id_SedeGlobale <> Id_sede Then
                ' If the where clause was already opened for site 1, this filter is joined with
                ' "and"; otherwise it opens the where clause itself.
                Ssql = Ssql & vbCrLf & If(Id_SedeGlobale = 1, " and ", " where ") & "idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            End If
            'fine parte sincronizzazione

            rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' The EOF guard keeps an empty result from reaching the division by RecordCount, which
            ' would be zero.
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "BudgetOng"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                ' MoveLast moves to the end before RecordCount is read, and MoveFirst returns to
                ' the first row for the copy loop. For example, a Maximum of 100 with 3 rows gives
                ' i ≈ 33.33.
                rrcd0.MoveLast()
                i = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                f = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = f
            End If
            ' Checking State first skips the loop when the Open above failed and execution resumed
            ' past it.
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF


                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " BudgetOng"
                Ssql = Ssql & vbCrLf & " where "
                ' IDConto is appended to the text without quotes, so the lookup depends on it
                ' being a numeric value.
                Ssql = Ssql & vbCrLf & " IDConto = " & rrcd0.Fields("idconto").Value
                rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                ' When IDConto matches an existing row, that row is edited in place; when there is
                ' no match, AddNew starts a new one. The same field copy below therefore serves
                ' both the insert case and the update case.
                If rrcd1.EOF Then rrcd1.AddNew()

                ' Every column named in the INSERT list is copied here as well. A column added to
                ' one path must also be added to the other.
                rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                rrcd1.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                rrcd1.Fields("NumeroConto").Value = rrcd0.Fields("NumeroConto").Value
                rrcd1.Fields("NomeConto").Value = rrcd0.Fields("NomeConto").Value
                rrcd1.Fields("IDTipoConto").Value = rrcd0.Fields("IDTipoConto").Value
                rrcd1.Fields("ContoReport").Value = rrcd0.Fields("ContoReport").Value
                rrcd1.Fields("Expenses_1_1").Value = rrcd0.Fields("Expenses_1_1").Value
                rrcd1.Fields("Expenses_2_1").Value = rrcd0.Fields("Expenses_2_1").Value
                rrcd1.Fields("Expenses_1_2").Value = rrcd0.Fields("Expenses_1_2").Value
                rrcd1.Fields("Expenses_2_2").Value = rrcd0.Fields("Expenses_2_2").Value
                rrcd1.Fields("Expenses_1_3").Value = rrcd0.Fields("Expenses_1_3").Value
                rrcd1.Fields("Expenses_2_3").Value = rrcd0.Fields("Expenses_2_3").Value
                rrcd1.Fields("Expenses_1_4").Value = rrcd0.Fields("Expenses_1_4").Value
                rrcd1.Fields("Expenses_2_4").Value = rrcd0.Fields("Expenses_2_4").Value
                rrcd1.Fields("Expenses_1_5").Value = rrcd0.Fields("Expenses_1_5").Value
                rrcd1.Fields("Expenses_2_5").Value = rrcd0.Fields("Expenses_2_5").Value
                rrcd1.Fields("euroexpenses_1_1").Value = rrcd0.Fields("euroexpenses_1_1").Value
                rrcd1.Fields("euroexpenses_2_1").Value = rrcd0.Fields("euroexpenses_2_1").Value
                rrcd1.Fields("euroexpenses_1_2").Value = rrcd0.Fields("euroexpenses_1_2").Value
                rrcd1.Fields("euroexpenses_2_2").Value = rrcd0.Fields("euroexpenses_2_2").Value
                rrcd1.Fields("euroexpenses_1_3").Value = rrcd0.Fields("euroexpenses_1_3").Value
                rrcd1.Fields("euroexpenses_2_3").Value = rrcd0.Fields("euroexpenses_2_3").Value
                rrcd1.Fields("euroexpenses_1_4").Value = rrcd0.Fields("euroexpenses_1_4").Value
                rrcd1.Fields("euroexpenses_2_4").Value = rrcd0.Fields("euroexpenses_2_4").Value
                rrcd1.Fields("euroexpenses_1_5").Value = rrcd0.Fields("euroexpenses_1_5").Value
                rrcd1.Fields("euroexpenses_2_5").Value = rrcd0.Fields("euroexpenses_2_5").Value
                rrcd1.Fields("Budget_1_1").Value = rrcd0.Fields("Budget_1_1").Value
                rrcd1.Fields("Budget_2_1").Value = rrcd0.Fields("Budget_2_1").Value
                rrcd1.Fields("Budget_1_2").Value = rrcd0.Fields("Budget_1_2").Value
                rrcd1.Fields("Budget_2_2").Value = rrcd0.Fields("Budget_2_2").Value
                rrcd1.Fields("Budget_1_3").Value = rrcd0.Fields("Budget_1_3").Value
                rrcd1.Fields("Budget_2_3").Value = rrcd0.Fields("Budget_2_3").Value
                rrcd1.Fields("Budget_1_4").Value = rrcd0.Fields("Budget_1_4").Value
                rrcd1.Fields("Budget_2_4").Value = rrcd0.Fields("Budget_2_4").Value
                rrcd1.Fields("Budget_1_5").Value = rrcd0.Fields("Budget_1_5").Value
                rrcd1.Fields("Budget_2_5").Value = rrcd0.Fields("Budget_2_5").Value
                rrcd1.Fields("BudgetApproved").Value = rrcd0.Fields("BudgetApproved").Value
                rrcd1.Fields("BudgetProposal").Value = rrcd0.Fields("BudgetProposal").Value
                rrcd1.Fields("Revision1").Value = rrcd0.Fields("Revision1").Value
                rrcd1.Fields("Revision2").Value = rrcd0.Fields("Revision2").Value
                rrcd1.Fields("Revision3").Value = rrcd0.Fields("Revision3").Value
                rrcd1.Fields("Revision4").Value = rrcd0.Fields("Revision4").Value
                rrcd1.Fields("Revision5").Value = rrcd0.Fields("Revision5").Value
                rrcd1.Fields("BudgetRevised1").Value = rrcd0.Fields("BudgetRevised1").Value
                rrcd1.Fields("BudgetRevised2").Value = rrcd0.Fields("BudgetRevised2").Value
                rrcd1.Fields("BudgetRevised3").Value = rrcd0.Fields("BudgetRevised3").Value
                rrcd1.Fields("BudgetRevised4").Value = rrcd0.Fields("BudgetRevised4").Value
                rrcd1.Fields("BudgetRevised5").Value = rrcd0.Fields("BudgetRevised5").Value
                rrcd1.Fields("Pcontribution").Value = rrcd0.Fields("Pcontribution").Value
                rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
                rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
                rrcd1.Fields("expenses_1_6").Value = rrcd0.Fields("expenses_1_6").Value
                rrcd1.Fields("expenses_2_6").Value = rrcd0.Fields("expenses_2_6").Value
                rrcd1.Fields("euroexpenses_2_6").Value = rrcd0.Fields("euroexpenses_2_6").Value
                rrcd1.Fields("euroexpenses_1_6").Value = rrcd0.Fields("euroexpenses_1_6").Value
                rrcd1.Fields("Budget_1_6").Value = rrcd0.Fields("Budget_1_6").Value
                rrcd1.Fields("Budget_2_6").Value = rrcd0.Fields("Budget_2_6").Value
                rrcd1.Fields("O_contribution").Value = rrcd0.Fields("O_contribution").Value
                ' Update saves the new or changed row before rrcd1 is closed, which lets rrcd1 be
                ' reopened for the next IDConto.
                rrcd1.Update()
                rrcd1.Close()
                ' If the next step would pass Maximum, f restarts from 0, so the bar starts over
                ' instead of overflowing. With Maximum 100 and i = 40, the values go 40, 80, then
                ' 40 again.
                If f + i > ImportaParziale.ProgressBar1.Maximum Then
                    f = 0
                End If
                f = f + i
                ImportaParziale.ProgressBar1.Value = f


                rrcd0.MoveNext()
            Loop
            ' The source recordset and the synchro connection are both closed here, so they can be
            ' opened again on a later run.
            rrcd0.Close()
            CnS.Close()
        End If

        ' This line runs after either path, and also after errors, because the handler resumes
        ' instead of leaving the method. DbOut appears here unescaped, only as label text.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Budget ONG", "")

        ' Exit Sub stops normal flow from falling into the error handler below.
        Exit Sub
errori_:
        MsgBox(Err.Description)
        ' Resume Next continues at the statement after the one that failed. A failed rrcd1.Update,
        ' for example, shows one message box, and then Close and the next row still run.
        Resume Next

    End Sub

End Module
