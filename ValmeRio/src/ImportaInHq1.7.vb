' Copies budget account rows of the BudgetOng table from a source database into a target database,
' keeping only the rows of the sites allowed by the module-level values Id_SedeGlobale,
' Is_Coordinamento and Id_sede. It first builds one cross-database INSERT ... SELECT that adds
' only accounts whose IDConto is not yet in the target, and hands that text to CreaEseguiSpImport.
' If errorImp is True afterwards, it repeats the copy row by row through ADODB, reading on CnS and
' writing on cn, and shows progress on the ImportaParziale form. Both paths end by calling
' AggiornaSynchro to record the run.
Partial Module ImportaInHq1
    ''' <summary>
    ''' DbOut and DbSource are database names placed inside bracketed three-part names; they are
    ''' ByRef but never reassigned here. The row-by-row path ignores them and relies on whatever
    ''' databases CnS and cn point to, so DbOut there only appears in the AggiornaSynchro text.
    ''' </summary>
    Sub Import_BudgetOng(ByRef DbOut As String, ByRef DbSource As String)
        'setta campi
        Dim perc As Double, inc As Double
        ' Any runtime error shows its message, then Resume Next continues with the following
        ' statement. A failed field copy or row therefore does not stop the loop, and
        ' AggiornaSynchro is still reached.
        On Error GoTo ERR1

        Err.Clear()
        'sposto i conti

        sSql = ""

        ' Doubling every "]" keeps a database name containing a closing bracket inside its
        ' delimited identifier instead of ending it early.
        sSql = sSql & vbCrLf & "INSERT INTO [" & Replace(DbOut, "]", "]]") & "].[dbo].[BudgetOng] ("
        sSql = sSql & vbCrLf & "IDConto"
        sSql = sSql & vbCrLf & " ,IDValuta"
        sSql = sSql & vbCrLf & " ,NumeroConto"
        sSql = sSql & vbCrLf & " ,NomeConto"
        sSql = sSql & vbCrLf & " ,IdTipoConto"
        sSql = sSql & vbCrLf & " ,ContoReport"
        sSql = sSql & vbCrLf & " ,Expenses_1_1"
        sSql = sSql & vbCrLf & " ,Expenses_2_1"
        sSql = sSql & vbCrLf & " ,Expenses_1_2"
        sSql = sSql & vbCrLf & " ,Expenses_2_2"
        sSql = sSql & vbCrLf & " ,Expenses_1_3"
        sSql = sSql & vbCrLf & " ,Expenses_2_3"
        sSql = sSql & vbCrLf & " ,Expenses_1_4"
        sSql = sSql & vbCrLf & " ,Expenses_2_4"
        sSql = sSql & vbCrLf & " ,Expenses_1_5"
        sSql = sSql & vbCrLf & " ,Expenses_2_5"
        sSql = sSql & vbCrLf & " ,euroexpenses_1_1"
        sSql = sSql & vbCrLf & " ,euroexpenses_2_1"
        sSql = sSql & vbCrLf & " ,euroexpenses_1_2"
        sSql = sSql & vbCrLf & " ,euroexpenses_2_2"
        sSql = sSql & vbCrLf & " ,euroexpenses_1_3"
        sSql = sSql & vbCrLf & " ,euroexpenses_2_3"
        sSql = sSql & vbCrLf & " ,euroexpenses_1_4"
        sSql = sSql & vbCrLf & " ,euroexpenses_2_4"
        sSql = sSql & vbCrLf & " ,euroexpenses_1_5"
        sSql = sSql & vbCrLf & " ,euroexpenses_2_5"
        sSql = sSql & vbCrLf & " ,Budget_1_1"
        sSql = sSql & vbCrLf & " ,Budget_2_1"
        sSql = sSql & vbCrLf & " ,Budget_1_2"
        sSql = sSql & vbCrLf & " ,Budget_2_2"
        sSql = sSql & vbCrLf & " ,Budget_1_3"
        sSql = sSql & vbCrLf & " ,Budget_2_3"
        sSql = sSql & vbCrLf & " ,Budget_1_4"
        sSql = sSql & vbCrLf & " ,Budget_2_4"
        sSql = sSql & vbCrLf & " ,Budget_1_5"
        sSql = sSql & vbCrLf & " ,Budget_2_5"
        sSql = sSql & vbCrLf & " ,BudgetApproved"
        sSql = sSql & vbCrLf & " ,BudgetProposal"
        sSql = sSql & vbCrLf & " ,Revision1"
        sSql = sSql & vbCrLf & " ,Revision2"
        sSql = sSql & vbCrLf & " ,Revision3"
        sSql = sSql & vbCrLf & " ,Revision4"
        sSql = sSql & vbCrLf & " ,Revision5"
        sSql = sSql & vbCrLf & " ,BudgetRevised1"
        sSql = sSql & vbCrLf & " ,BudgetRevised2"
        sSql = sSql & vbCrLf & " ,BudgetRevised3"
        sSql = sSql & vbCrLf & " ,BudgetRevised4"
        sSql = sSql & vbCrLf & " ,BudgetRevised5"
        sSql = sSql & vbCrLf & " ,Pcontribution"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        ' INSERT ... SELECT matches columns by position, not by name, so this list must stay in
        ' the same order as the SELECT list below. Both lists put euroexpenses_2_6 before
        ' euroexpenses_1_6; change the two together.
        sSql = sSql & vbCrLf & " ,expenses_1_6"
        sSql = sSql & vbCrLf & " ,expenses_2_6"
        sSql = sSql & vbCrLf & " ,euroexpenses_2_6"
        sSql = sSql & vbCrLf & " ,euroexpenses_1_6"
        sSql = sSql & vbCrLf & " ,Budget_1_6"
        sSql = sSql & vbCrLf & " ,Budget_2_6"
        sSql = sSql & vbCrLf & " ,O_contribution"

        sSql = sSql & vbCrLf & " )"

        ' Same columns, same order, as the target list above.
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "IDConto"
        sSql = sSql & vbCrLf & " ,IDValuta"
        sSql = sSql & vbCrLf & " ,NumeroConto"
        sSql = sSql & vbCrLf & " ,NomeConto"
        sSql = sSql & vbCrLf & " ,IdTipoConto"
        sSql = sSql & vbCrLf & " ,ContoReport"
        sSql = sSql & vbCrLf & " ,Expenses_1_1"
        sSql = sSql & vbCrLf & " ,Expenses_2_1"
        sSql = sSql & vbCrLf & " ,Expenses_1_2"
        sSql = sSql & vbCrLf & " ,Expenses_2_2"
        sSql = sSql & vbCrLf & " ,Expenses_1_3"
        sSql = sSql & vbCrLf & " ,Expenses_2_3"
        sSql = sSql & vbCrLf & " ,Expenses_1_4"
        sSql = sSql & vbCrLf & " ,Expenses_2_4"
        sSql = sSql & vbCrLf & " ,Expenses_1_5"
        sSql = sSql & vbCrLf & " ,Expenses_2_5"
        sSql = sSql & vbCrLf & " ,euroexpenses_1_1"
        sSql = sSql & vbCrLf & " ,euroexpenses_2_1"
        sSql = sSql & vbCrLf & " ,euroexpenses_1_2"
        sSql = sSql & vbCrLf & " ,euroexpenses_2_2"
        sSql = sSql & vbCrLf & " ,euroexpenses_1_3"
        sSql = sSql & vbCrLf & " ,euroexpenses_2_3"
        sSql = sSql & vbCrLf & " ,euroexpenses_1_4"
        sSql = sSql & vbCrLf & " ,euroexpenses_2_4"
        sSql = sSql & vbCrLf & " ,euroexpenses_1_5"
        sSql = sSql & vbCrLf & " ,euroexpenses_2_5"
        sSql = sSql & vbCrLf & " ,Budget_1_1"
        sSql = sSql & vbCrLf & " ,Budget_2_1"
        sSql = sSql & vbCrLf & " ,Budget_1_2"
        sSql = sSql & vbCrLf & " ,Budget_2_2"
        sSql = sSql & vbCrLf & " ,Budget_1_3"
        sSql = sSql & vbCrLf & " ,Budget_2_3"
        sSql = sSql & vbCrLf & " ,Budget_1_4"
        sSql = sSql & vbCrLf & " ,Budget_2_4"
        sSql = sSql & vbCrLf & " ,Budget_1_5"
        sSql = sSql & vbCrLf & " ,Budget_2_5"
        sSql = sSql & vbCrLf & " ,BudgetApproved"
        sSql = sSql & vbCrLf & " ,BudgetProposal"
        sSql = sSql & vbCrLf & " ,Revision1"
        sSql = sSql & vbCrLf & " ,Revision2"
        sSql = sSql & vbCrLf & " ,Revision3"
        sSql = sSql & vbCrLf & " ,Revision4"
        sSql = sSql & vbCrLf & " ,Revision5"
        sSql = sSql & vbCrLf & " ,BudgetRevised1"
        sSql = sSql & vbCrLf & " ,BudgetRevised2"
        sSql = sSql & vbCrLf & " ,BudgetRevised3"
        sSql = sSql & vbCrLf & " ,BudgetRevised4"
        sSql = sSql & vbCrLf & " ,BudgetRevised5"
        sSql = sSql & vbCrLf & " ,Pcontribution"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " ,expenses_1_6"
        sSql = sSql & vbCrLf & " ,expenses_2_6"
        sSql = sSql & vbCrLf & " ,euroexpenses_2_6"
        sSql = sSql & vbCrLf & " ,euroexpenses_1_6"
        sSql = sSql & vbCrLf & " ,Budget_1_6"
        sSql = sSql & vbCrLf & " ,Budget_2_6"
        sSql = sSql & vbCrLf & " ,O_contribution"

        sSql = sSql & vbCrLf & " from [" & Replace(DbSource, "]", "]]") & "].[dbo].[BudgetOng]"
        sSql = sSql & vbCrLf & " where "

        'se Coordinamento metto solo sedi ; altrimenti non copio sedi
        If Id_SedeGlobale = 1 Then
            ' Each filter ends with " and " because the NOT Exists clause always follows. When
            ' both filters apply, with Id_SedeGlobale = 1, Is_Coordinamento True and Id_sede = 3,
            ' the text reads "where idsedelocale > 1 and idsedelocale > 1 and not idsedelocale = 1
            ' and NOT Exists(...)".
            sSql = sSql & vbCrLf & " idsedelocale > 1 "
            sSql = sSql & vbCrLf & " and "
        Else
            'prudenziale
        End If
        ' When neither condition holds, the WHERE holds only the NOT Exists test and every site is
        ' copied. With Is_Coordinamento True, Id_SedeGlobale = 4 and Id_sede = 1, rows of site 1
        ' and site 4 are left out.
        If Is_Coordinamento = True And Not Id_SedeGlobale = Id_sede Then
            sSql = sSql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            sSql = sSql & vbCrLf & " and "
        End If

        ' The correlated subquery compares each source row's IDConto with the target table.
        ' Accounts already present are skipped, not updated, so a second run over the same data
        ' inserts nothing.
        sSql = sSql & vbCrLf & " NOT Exists ( select IDConto  "
        sSql = sSql & vbCrLf & " from [" & Replace(DbOut, "]", "]]") & "].[dbo].[BudgetOng]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " IDConto = [" & Replace(DbSource, "]", "]]") & "].[dbo].[BudgetOng].IDConto"

        sSql = sSql & vbCrLf & ")"

        ' The shown code only reads errorImp after this call to decide whether the row-by-row copy
        ' below runs.
        CreaEseguiSpImport(sSql)

        ' Unlike the set-based insert, this path updates accounts that already exist in the target
        ' as well as adding missing ones. It also applies only the site filters, with no NOT
        ' Exists test.
        If errorImp = True Then

            CnS.Open(StringaSynchro)

            sSql = "select * from BudgetOng"
            If Id_SedeGlobale = 1 Then
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " idsedelocale > 1"
            End If
            If Is_Coordinamento = True And Not Id_SedeGlobale = Id_sede Then
                ' The first filter may already have opened the WHERE clause, so the connector is
                ' chosen from the same test. With Id_SedeGlobale = 1 it appends " and ...";
                ' otherwise this filter starts the clause with " where ...".
                sSql = sSql & vbCrLf & If(Id_SedeGlobale = 1, " and", " where") & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            End If
            ' A keyset cursor is used so that RecordCount, read below after MoveLast, gives the
            ' real row count.
            rrcd0.Open(sSql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' The progress setup is guarded by EOF, so the division below never runs with zero
            ' rows.
            If rrcd0.EOF = False Then

                ImportaParziale.Comunica.Text = "BudgetOng"
                ImportaParziale.Refresh()

                ImportaParziale.ProgressBar1.Visible = True

                rrcd0.MoveLast()
                ' The bar's Maximum is split evenly across the rows. With Maximum 100 and 40 rows,
                ' inc is 2.5.
                inc = (ImportaParziale.ProgressBar1.Maximum) / rrcd0.RecordCount
                perc = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = CInt(perc)
            End If
            ' AndAlso stops the check before EOF is read if the recordset failed to open, because
            ' the error handler has then resumed past the Open.
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF

                sSql = "select * from "
                sSql = sSql & vbCrLf & " BudgetOng"
                sSql = sSql & vbCrLf & " where "

                ' The lookup runs on cn, which this sub never opens or closes, so cn must already
                ' be open on the target database.
                sSql = sSql & vbCrLf & " IDConto = " & rrcd0.Fields("idconto").Value
                rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                ' No matching row means a new record is added. Otherwise the first matching row is
                ' overwritten field by field with the source values.
                If rrcd1.EOF = True Then
                    rrcd1.AddNew()
                End If

                rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                rrcd1.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                rrcd1.Fields("numeroconto").Value = rrcd0.Fields("numeroconto").Value
                rrcd1.Fields("nomeconto").Value = rrcd0.Fields("nomeconto").Value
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
                rrcd1.Fields("PContribution").Value = rrcd0.Fields("PContribution").Value
                rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
                rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
                rrcd1.Fields("expenses_1_6").Value = rrcd0.Fields("expenses_1_6").Value
                rrcd1.Fields("expenses_2_6").Value = rrcd0.Fields("expenses_2_6").Value
                rrcd1.Fields("euroexpenses_2_6").Value = rrcd0.Fields("euroexpenses_2_6").Value
                rrcd1.Fields("euroexpenses_1_6").Value = rrcd0.Fields("euroexpenses_1_6").Value
                rrcd1.Fields("Budget_1_6").Value = rrcd0.Fields("Budget_1_6").Value
                rrcd1.Fields("Budget_2_6").Value = rrcd0.Fields("Budget_2_6").Value
                rrcd1.Fields("O_contribution").Value = rrcd0.Fields("O_contribution").Value
                ' The recordset is saved and then closed on every pass so that the same rrcd1
                ' object can be opened again for the next IDConto.
                rrcd1.Update()
                rrcd1.Close()

                ' If adding the next step would pass Maximum, perc restarts from 0. This keeps
                ' Value inside the bar's range even when rounding piles up.
                If perc + inc > ImportaParziale.ProgressBar1.Maximum Then
                    perc = 0
                End If
                perc = perc + inc
                ' CInt rounds half to even. With inc 2.5, the third row gives perc 7.5 and shows
                ' 8.
                ImportaParziale.ProgressBar1.Value = CInt(perc)

                rrcd0.MoveNext()
            Loop
            ' Closing the source recordset before its connection frees both, so CnS can be opened
            ' again by a later call.
            rrcd0.Close()
            CnS.Close()

        End If

        ' Caso speciale -----------------------------
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Budget ONG", "")
        ' Exit Sub keeps normal flow from falling into the error handler below.
        Exit Sub
ERR1:
        MsgBox(Err.Description)
        ' Resume Next goes back to the statement after the one that failed. Inside the loop this
        ' can leave rrcd1 open or a row partly assigned before the next statement runs.
        Resume Next
    End Sub

End Module
