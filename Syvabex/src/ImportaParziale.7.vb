' Builds a per-workstation table that compares each project's budget figures on the cn_Synchro
' connection with those on the cn connection, then marks which projects need importing.
' CaricaBudgetSynchro drops and recreates the TempNomiBudget scratch table on cn and reads the
' qualifying projects from cn_Synchro. For each project it adds one row with totals, row counts
' and revision sums taken from that project's budget table on both sides. Along the way it
' rewrites FirstBudget and Revisions in conti on cn. Once every row exists, set-based updates
' raise the SelBudget, Sel, ImpIdWhat and ImpCambi flags, and NomeTabellaSql bracket-quotes the
' table names spliced into several of these statements.
Partial Class ImportaParziale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The scratch table is rebuilt from nothing on each call, so it holds only this run's rows.
    ''' All per-project rows must be added before the closing flag updates, because those compare
    ''' columns filled from both connections.
    ''' </summary>
    Private Sub CaricaBudgetSynchro()
        ' Ignores the error from the drop when this workstation has no scratch table yet. Later
        ' errors are shown by Gest_no_budget.
        On Error Resume Next
        ' Quoted through NomeTabellaSql so that a workstation name containing ] still yields a
        ' valid identifier.
        sql = "drop table " & NomeTabellaSql("TempNomiBudget" & NomePc)
        cn.Execute(sql)
        ' From here on, any failure shows Err.Description and Resume Next continues with the
        ' statement after the one that failed, so one bad project or query does not stop the rest.
        On Error GoTo Gest_no_budget
        ' The BIT columns default to 0, so any flag not set during the loop reads as cleared. The
        ' money and count columns start as NULL.
        sql = "create table [TempNomiBudget" & NomePc & "] ("
        sql = sql & vbCrLf & " [IDAutonumber] int Not NULL identity(1,1),"
        sql = sql & vbCrLf & " [Descrizione] nvarchar (50) NULL,"
        sql = sql & vbCrLf & " [Id] int NULL,"
        sql = sql & vbCrLf & " [SelBudget] BIT NOT NULL Default '0',"
        sql = sql & vbCrLf & " [Sel] BIT NOT NULL Default '0',"
        sql = sql & vbCrLf & " [FieldPrev] BIT NOT NULL Default '0',"
        sql = sql & vbCrLf & " [IdWhat] int NULL,"
        sql = sql & vbCrLf & " [RigheHq] int NULL,"
        sql = sql & vbCrLf & " [RigheImport] int NULL,"
        sql = sql & vbCrLf & " [ImpIdWhat] BIT NOT NULL Default '0',"
        sql = sql & vbCrLf & " [ImpCambi] BIT NOT NULL Default '0',"
        sql = sql & vbCrLf & " [Curr] nvarchar(5) NULL,"
        sql = sql & vbCrLf & " [Budget] Decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [BudgetSql] Decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [AumentiRev1] Decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [StornoRev1] Decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [AumentiSql1] Decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [StornoSql1] Decimal(18,2) NULL"
        sql = sql & vbCrLf & " ,  [IsoValReportLoco] NVarchar(5) NULL"
        sql = sql & vbCrLf & " ,  [IsoValReportHq] NVarchar(5) NULL"
        sql = sql & vbCrLf & " ,  [ReportLoco] Decimal(18, 2) NULL"
        sql = sql & vbCrLf & " ,  [ReportHQ] Decimal(18, 2) NULL"
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)
        ' Projects come from cn_Synchro and are joined to valute, so Descrizione carries the
        ' report currency name that is later copied into Curr.
        sql = "SELECT "
        sql = sql & vbCrLf & " P.ID"
        sql = sql & vbCrLf & " , P.TitoloBreve"
        sql = sql & vbCrLf & " , P.Description"
        sql = sql & vbCrLf & " , P.IdValutaReport"
        sql = sql & vbCrLf & " , V.Descrizione"
        sql = sql & vbCrLf & " , P.FieldPrev"
        sql = sql & vbCrLf & " , P.IdWhat "
        sql = sql & vbCrLf & " FROM  "
        sql = sql & vbCrLf & " progetti P "
        sql = sql & vbCrLf & " INNER JOIN valute V ON P.IdValutaReport = V.Id "
        sql = sql & vbCrLf & " where  "
        sql = sql & vbCrLf & "  P.id > 10000001 "
        ' The list is limited to the sede's own projects only when the sede is above 1 and
        ' F_Coordinamento rejects it. Otherwise every project above the id threshold is loaded.
        If Id_sede > 1 Then
            If Not F_Coordinamento(Id_sede) Then
                sql = sql & vbCrLf & "  AND P.idSede =" & Id_sede
            End If
        End If
        ' Both cursors are keyset cursors: rrcd2 is walked once, and rrcd1 receives one AddNew per
        ' project.
        rrcd2.Open(sql, cn_Synchro, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rrcd1.Open("TempNomiBudget" & NomePc, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


        ' When either recordset failed to open, Gest_no_budget has shown why and the loop is skipped.
        Do While rrcd2.State = ADODB.ObjectStateEnum.adStateOpen AndAlso rrcd1.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd2.EOF
            ' The trimmed Description names the project's own budget table, which is looked up on
            ' both connections below.
            Nomebudget = Trim("" & rrcd2!Description)
            On Error GoTo Gest_no_budget
            With rrcd1
                .AddNew()

                ' The three FieldPrev-derived columns start equal to the project's FieldPrev. The
                ' closing updates set ImpIdWhat and ImpCambi again for rows where FieldPrev is 1.
                .Fields("descrizione").Value = rrcd2!TitoloBreve
                .Fields("id").Value = rrcd2!ID
                .Fields("IdWhat").Value = rrcd2!IdWhat
                .Fields("ImpCambi").Value = rrcd2!FieldPrev
                .Fields("ImpIdWhat").Value = rrcd2!FieldPrev
                .Fields("FieldPrev").Value = rrcd2!FieldPrev
                .Fields("curr").Value = rrcd2!Descrizione

                ' Import side, with figures read through cn_Synchro. A project whose table is
                ' missing here keeps NULL in Budget and RigheImport.
                If VerificaTabellaInLoco(Nomebudget) Then
                    sql = "select "
                    ' An IdValutaReport above 1001 selects BudgetProposal as the base, otherwise
                    ' BudgetApproved. The same choice recurs in the main-side branch and in the
                    ' conti update.
                    If rrcd2!IdValutaReport > 1001 Then
                        sql = sql & vbCrLf & " sum(BudgetProposal+Revision1+Revision2+Revision3+Revision4+Revision5) as Budget "
                    Else
                        sql = sql & vbCrLf & " sum(BudgetApproved+Revision1+Revision2+Revision3+Revision4+Revision5) as Budget "
                    End If
                    sql = sql & vbCrLf & ", Count(IdConto) as Righe "
                    sql = sql & vbCrLf & " From " & NomeTabellaSql(Nomebudget)
                    rrcd0.Open(sql, cn_Synchro, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    ' An aggregate without GROUP BY returns one row even for an empty table, with
                    ' Budget NULL and Righe 0.
                    If Not rrcd0.EOF Then
                        .Fields("budget").Value = rrcd0!budget
                        .Fields("AumentiRev1").Value = 0
                        .Fields("StornoRev1").Value = 0
                        .Fields("budgetSql").Value = 0
                        .Fields("AumentiSql1").Value = 0
                        .Fields("StornoSql1").Value = 0
                        .Fields("RigheHq").Value = 0
                        .Fields("RigheImport").Value = 0
                        .Fields("RigheImport").Value = rrcd0!Righe
                    End If
                    rrcd0.Close()

                    ' Positive and negative Revisions in Conti are summed separately. With
                    ' revisions +100, -30 and +50, AumentiRev1 becomes 150, and the next query
                    ' sets StornoRev1 to 30 because the negative sum -30 is multiplied by -1. With
                    ' no matching rows SUM is NULL, so the zero stored above stays.
                    sql = "select "
                    sql = sql & vbCrLf & " sum(Revisions) as Rev1"
                    sql = sql & vbCrLf & " From Conti"
                    sql = sql & vbCrLf & " WHERE Revisions> 0"
                    sql = sql & vbCrLf & " And IdProgetto =" & rrcd2!ID
                    rrcd0.Open(sql, cn_Synchro, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    If Not rrcd0.EOF Then
                        If Not IsDBNull(rrcd0!Rev1) Then
                            .Fields("AumentiRev1").Value = rrcd0!Rev1
                        End If
                        .Fields("StornoRev1").Value = 0
                        .Fields("budgetSql").Value = 0
                        .Fields("AumentiSql1").Value = 0
                        .Fields("StornoSql1").Value = 0
                    End If
                    rrcd0.Close()

                    sql = "select "
                    sql = sql & vbCrLf & " sum(Revisions) *-1 as Rev1"
                    sql = sql & vbCrLf & " From Conti"
                    sql = sql & vbCrLf & " WHERE Revisions< 0"
                    sql = sql & vbCrLf & " And IdProgetto =" & rrcd2!ID
                    rrcd0.Open(sql, cn_Synchro, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    If Not rrcd0.EOF Then
                        If Not IsDBNull(rrcd0!Rev1) Then
                            .Fields("StornoRev1").Value = rrcd0!Rev1
                        End If
                        .Fields("budgetSql").Value = 0
                        .Fields("AumentiSql1").Value = 0
                        .Fields("StornoSql1").Value = 0
                    End If
                    rrcd0.Close()
                End If

                ' Main side. The conti table on cn is rewritten from the project's budget table
                ' before its sums are read, so the figures below reflect that table rather than
                ' the earlier conti values.
                If VerificaTabellaInMainDB(Nomebudget) Then
                    ' The correlated subqueries fill every account of this project. An account
                    ' with no matching idconto gets NULL, which the two following updates turn
                    ' into 0 across the whole of Conti.
                    sql = "Update conti Set FirstBudget = (Select "
                    If rrcd2!IdValutaReport > 1001 Then
                        sql = sql & vbCrLf & " sum(BudgetProposal) "
                    Else
                        sql = sql & vbCrLf & " sum(BudgetApproved) "
                    End If
                    sql = sql & vbCrLf & " from " & NomeTabellaSql(Nomebudget) & " where idconto = conti.idconto ) "
                    sql = sql & vbCrLf & " where idprogetto = " & rrcd2!ID
                    cn.Execute(sql)


                    sql = "Update conti Set Revisions = (Select  "
                    sql = sql & vbCrLf & " sum(Revision1+Revision2+Revision3+Revision4+Revision5) As Rev "
                    sql = sql & vbCrLf & " from " & NomeTabellaSql(Nomebudget) & " where idconto = conti.idconto ) "
                    sql = sql & vbCrLf & " where idprogetto = " & rrcd2!ID
                    cn.Execute(sql)
                    sql = " Update Conti  set FirstBudget = 0 WHERE FirstBudget IS NULL"
                    cn.Execute(sql)
                    sql = " Update Conti  set Revisions = 0 WHERE Revisions IS NULL"
                    cn.Execute(sql)

                    ' Computes the same totals as the import side, but read on cn, giving
                    ' BudgetSql and RigheHq to compare with Budget and RigheImport.
                    sql = "select "
                    If rrcd2!IdValutaReport > 1001 Then
                        sql = sql & vbCrLf & " sum(Budgetproposal+Revision1+Revision2+Revision3+Revision4+Revision5) as Budget "
                    Else
                        sql = sql & vbCrLf & " sum(BudgetApproved+Revision1+Revision2+Revision3+Revision4+Revision5) as Budget "
                    End If
                    sql = sql & vbCrLf & ", Count(IdConto) as Righe "
                    sql = sql & vbCrLf & " From " & NomeTabellaSql(Nomebudget)
                    rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    If Not rrcd0.EOF Then
                        .Fields("budgetSql").Value = rrcd0!budget
                        .Fields("AumentiSql1").Value = 0
                        .Fields("StornoSql1").Value = 0
                        .Fields("RigheHq").Value = rrcd0!Righe
                    End If
                    rrcd0.Close()

                    ' Reads the conti Revisions just written, split into increases and negated
                    ' decreases in the same way as AumentiRev1 and StornoRev1.
                    sql = "select "
                    sql = sql & vbCrLf & " sum(Revisions) as Rev1"
                    sql = sql & vbCrLf & " From Conti"
                    sql = sql & vbCrLf & " WHERE Revisions> 0"
                    sql = sql & vbCrLf & " And IdProgetto =" & rrcd2!ID
                    rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    If Not rrcd0.EOF Then
                        If Not IsDBNull(rrcd0!Rev1) Then
                            .Fields("AumentiSql1").Value = rrcd0!Rev1
                        End If
                    End If
                    rrcd0.Close()

                    sql = "select "
                    sql = sql & vbCrLf & " sum(Revisions) *-1 as Rev1"
                    sql = sql & vbCrLf & " From Conti"
                    sql = sql & vbCrLf & " WHERE Revisions< 0"
                    sql = sql & vbCrLf & " And IdProgetto =" & rrcd2!ID
                    rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    If Not rrcd0.EOF Then
                        If Not IsDBNull(rrcd0!Rev1) Then
                            .Fields("StornoSql1").Value = rrcd0!Rev1
                        End If
                    End If
                    rrcd0.Close()

                End If
                ' The row is committed once, holding whichever branches ran. A project whose table
                ' exists on neither side is still added, with only its descriptive columns filled.
                .Update()
            End With

            rrcd2.MoveNext()
        Loop

        rrcd1.Close()
        rrcd2.Close()
        sql = sql & vbCrLf & " [Budget] Decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [BudgetSql] Decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [AumentiRev1] Decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [StornoRev1] Decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [AumentiSql1] Decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [StornoSql1] Decimal(18,2) NULL"
        sql = sql & vbCrLf & " [RigheHq] int NULL,"
        sql = sql & vbCrLf & " [RigheImport] int NULL,"

        ' Each of the four updates sets SelBudget when the main-side figure is below the
        ' import-side one. For example, RigheHq 40 against RigheImport 42 selects the project. A
        ' NULL on either side makes that comparison unknown, so it selects nothing.
        sql = " UPDATE TempNomiBudget" & NomePc & " "
        sql = sql & vbCrLf & " SET SelBudget = 1"
        sql = sql & vbCrLf & " WHERE RigheHq< RigheImport"
        cn.Execute(sql)

        sql = " UPDATE TempNomiBudget" & NomePc & " "
        sql = sql & vbCrLf & " SET SelBudget = 1"
        sql = sql & vbCrLf & " WHERE BudgetSql< Budget"
        cn.Execute(sql)

        sql = " UPDATE TempNomiBudget" & NomePc & " "
        sql = sql & vbCrLf & " SET SelBudget = 1"
        sql = sql & vbCrLf & " WHERE AumentiSql1< AumentiRev1"
        cn.Execute(sql)

        sql = " UPDATE TempNomiBudget" & NomePc & " "
        sql = sql & vbCrLf & " SET SelBudget = 1"
        sql = sql & vbCrLf & " WHERE StornoSql1<StornoRev1"
        cn.Execute(sql)

        ' Projects flagged FieldPrev are preselected for import with both ImpIdWhat and ImpCambi
        ' on, regardless of the budget comparisons.
        sql = " UPDATE TempNomiBudget" & NomePc & " "
        sql = sql & vbCrLf & " SET ImpIdWhat = 1, ImpCambi = 1"
        sql = sql & vbCrLf & " WHERE FieldPrev =1"
        cn.Execute(sql)
        sql = " UPDATE TempNomiBudget" & NomePc & " "
        sql = sql & vbCrLf & " SET Sel= 1"
        sql = sql & vbCrLf & " WHERE FieldPrev =1"
        cn.Execute(sql)


        Exit Sub
' Shared handler for the On Error GoTo above. It reports the error and resumes at the next
' statement, including inside the loop.
Gest_no_budget:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Wraps a name in brackets and doubles any ], so "a]b" becomes "[a]]b]". The result is meant
    ''' for splicing in as an identifier, not as a value.
    ''' </summary>
    Private Shared Function NomeTabellaSql(ByVal nome As String) As String
        Return "[" & Replace(nome, "]", "]]") & "]"
    End Function


End Class
