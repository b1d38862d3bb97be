' Keeps each project's budget table in step with the Conti account table, and stores some
' per-project option columns in PROGETTI. PuliziaBudget works in two passes through cn. First it
' deletes budget rows whose account no longer belongs to the project in Conti. Then it rewrites
' Conti.FirstBudget and Conti.Revisions from the budget table, and finally turns any remaining
' NULLs into 0. PuliziaBudgetSynchro runs the same steps through cn_Synchro, checks tables with
' VerificaTabellaInLoco, and has no date filter in its delete pass. The two Salva routines each
' write PROGETTI columns for a single project through cn.
Partial Module FunzioniBudget


    Public Sub PuliziaBudget()
        Dim n As Double
        Dim nome As String
        Dim pm2_8 As Decimal
        ' Errors are skipped silently until the first DELETE is reached. From then on, for the
        ' rest of the routine, L0 shows each error and execution carries on.
        On Error Resume Next
        Dim rsProgetti As ADODB.Recordset

        rsProgetti = rrcd0
        ' The delete pass covers only ids above 10000001 whose IdDateProroga is after the balance
        ' date, and it takes the Description column as the name of the budget table.
        sql = "SELECT ID,  Description From Progetti " & "WHERE Id  > 10000001 and  IdDateProroga >  " &
                StringaData(Id_DataBilancio)
        rsProgetti.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Dim idprogetto As Double

        While Not rsProgetti.EOF
            idprogetto = rsProgetti.Fields("ID").Value
            nome = rsProgetti.Fields("Description").Value

            ' A row is kept only if Conti has the same IdConto under this same project. For
            ' example, a row with IdConto 5 survives only if Conti holds IdConto 5 with IdProgetto
            ' equal to this ID.
            If VerificaEsistenzaBudget.VerificaBudgetNome(nome) = True Then
                sql = "DELETE FROM " & nome & " WHERE NOT exists (Select IdConto From Conti"
                sql = sql & vbCrLf & " WHERE IdConto =" & nome & ".IdConto"

                sql = sql & vbCrLf & " AND IdProgetto =" & idprogetto & ")"
                On Error GoTo L0
                cn.Execute(sql)


            End If
            rsProgetti.MoveNext()
        End While

        rsProgetti.Close()
        rsProgetti = Nothing
        'Check di sicurezza sul valore dei Budget

        rsProgetti = rrcd0

        ' This pass excludes only 10000001 itself, so lower ids are processed too, and the table
        ' name comes from F_TabBudget instead of Description.
        sql = "SELECT * From Progetti  "

        sql = sql & vbCrLf & " WHERE  progetti.IdDateProroga >" & StringaData(Id_DataBilancio)

        sql = sql & vbCrLf & " AND NOT ID = 10000001"
        sql = sql & vbCrLf & " ORDER BY TitoloBreve"

        rsProgetti.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


        While Not rsProgetti.EOF
            Id_Progetto = rsProgetti.Fields("ID").Value
            nome = F_TabBudget(Id_Progetto)

            If VerificaEsistenzaBudget.VerificaBudgetNome(nome) = False Then

                GoTo prossimo
            End If

            ' The result picks the column that is summed. For example, 1002 sums BudgetProposal,
            ' while 1001 or any lower value sums BudgetApproved.
            n = F_ValutaReport(Id_Progetto)

            If n = 1001 Then

                pm2_8 = "1,0000"
            End If
            ' This is a correlated subquery per Conti row of the project. An account with no
            ' budget rows gets SUM over nothing, which is NULL until the final updates.
            sql = "Update conti Set FirstBudget = (Select "
            If n > 1001 Then
                sql = sql & vbCrLf & " sum(BudgetProposal) "

            Else
                sql = sql & vbCrLf & " sum(BudgetApproved) "

            End If
            sql = sql & vbCrLf & " from " & nome & " where idconto = conti.idconto ) "

            sql = sql & vbCrLf & " where idprogetto = " & Id_Progetto
            cn.Execute(sql)
            sql = "Update conti Set Revisions = (Select  "
            ' Each budget row contributes the total of its five revision columns, and these totals
            ' are summed across the account's rows.
            sql = sql & vbCrLf & " sum(Revision1+Revision2+Revision3+Revision4+Revision5) As Rev "


            sql = sql & vbCrLf & " from " & nome & " where idconto = conti.idconto ) "

            sql = sql & vbCrLf & " where idprogetto = " & Id_Progetto
            cn.Execute(sql)
prossimo:
            rsProgetti.MoveNext()
        End While

        rsProgetti.Close()
        rsProgetti = Nothing

        ' This runs over the whole Conti table, not just the projects processed above.
        sql = " Update Conti  set FirstBudget = 0 WHERE FirstBudget IS NULL"
        cn.Execute(sql)

        sql = " Update Conti  set Revisions = 0 WHERE Revisions IS NULL"
        cn.Execute(sql)
        Exit Sub

' Resume Next continues at the statement after the failing one, so one failing table does not stop
' the loop.
L0:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    Public Sub PuliziaBudgetSynchro()
        Dim n As Double
        Dim nome As String
        Dim pm2_8 As Decimal
        On Error Resume Next
        Dim rsProgetti As ADODB.Recordset

        rsProgetti = rrcd0
        ' Unlike PuliziaBudget, every id above 10000001 is considered here, whatever its
        ' IdDateProroga.
        sql = "SELECT ID,  Description From Progetti " & "WHERE Id  > 10000001"
        rsProgetti.Open(sql, cn_Synchro, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Dim idprogetto As Double

        While Not rsProgetti.EOF
            idprogetto = rsProgetti.Fields("ID").Value
            nome = rsProgetti.Fields("Description").Value

            If VerificaTabellaInLoco(nome) = True Then
                sql = "DELETE FROM " & nome & " WHERE NOT exists (Select IdConto From Conti"
                sql = sql & vbCrLf & " WHERE IdConto =" & nome & ".IdConto"

                sql = sql & vbCrLf & " AND IdProgetto =" & idprogetto & ")"
                On Error GoTo L0
                cn_Synchro.Execute(sql)


            End If
            rsProgetti.MoveNext()
        End While

        rsProgetti.Close()
        rsProgetti = Nothing
        'Check di sicurezza sul valore dei Budget

        rsProgetti = rrcd0

        sql = "SELECT * From Progetti  "

        ' The recalculation pass still filters on Id_DataBilancio, exactly as the cn version does.
        sql = sql & vbCrLf & " WHERE progetti.IdDateProroga >" & StringaData(Id_DataBilancio)

        sql = sql & vbCrLf & " AND NOT ID = 10000001"
        sql = sql & vbCrLf & " ORDER BY TitoloBreve"

        rsProgetti.Open(sql, cn_Synchro, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


        While Not rsProgetti.EOF
            Id_Progetto = rsProgetti.Fields("ID").Value
            nome = F_TabBudget(Id_Progetto)

            If VerificaTabellaInLoco(nome) = False Then

                GoTo prossimo
            End If

            n = F_ValutaReport(Id_Progetto)

            If n = 1001 Then

                pm2_8 = "1,0000"
            End If
            sql = "Update conti Set FirstBudget = (Select "
            If n > 1001 Then
                sql = sql & vbCrLf & " sum(BudgetProposal) "

            Else
                sql = sql & vbCrLf & " sum(BudgetApproved) "

            End If
            sql = sql & vbCrLf & " from " & nome & " where idconto = conti.idconto ) "

            sql = sql & vbCrLf & " where idprogetto = " & Id_Progetto
            cn_Synchro.Execute(sql)
            sql = "Update conti Set Revisions = (Select  "
            sql = sql & vbCrLf & " sum(Revision1+Revision2+Revision3+Revision4+Revision5) As Rev "


            sql = sql & vbCrLf & " from " & nome & " where idconto = conti.idconto ) "

            sql = sql & vbCrLf & " where idprogetto = " & Id_Progetto
            cn_Synchro.Execute(sql)
prossimo:
            rsProgetti.MoveNext()
        End While

        rsProgetti.Close()
        rsProgetti = Nothing

        sql = " Update Conti  set FirstBudget = 0 WHERE FirstBudget IS NULL"
        cn_Synchro.Execute(sql)

        sql = " Update Conti  set Revisions = 0 WHERE Revisions IS NULL"
        cn_Synchro.Execute(sql)
        Exit Sub

L0:
        MsgBox(Err.Description)
        Resume Next

    End Sub


    ''' <summary>
    ''' UseDDoc is taken from Check2 and UseDReport from Option51. Both are late-bound Object
    ''' parameters, so they must expose CheckState and Checked at run time.
    ''' </summary>
    Public Sub SalvaDataCambiProgetto(ByVal C_Progetto As Double, ByVal Option51 As Object, ByVal Check2 As Object)

        If IsNt(C_Progetto) Then Exit Sub

        Dim temp As Integer
        Dim sql As String
        temp = Check2.CheckState
        ' The sign is inverted: Checked (1) is stored as -1, Unchecked as 0, and Indeterminate (2)
        ' as -2.
        temp = temp * -1
        sql = "UPDATE PROGETTI Set " _
               & " UseDDoc = " & temp _
               & " WHERE Id=" & C_Progetto
        cn.Execute(sql)

        temp = 0
        ' UseDReport follows a different convention from UseDDoc: 1 when selected, otherwise 0.
        If Option51.Checked Then temp = 1
        sql = "UPDATE PROGETTI Set " _
               & " UseDReport = " & temp _
               & " WHERE Id=" & C_Progetto
        cn.Execute(sql)

    End Sub

    ''' <summary>
    ''' Returns without writing when IsNt is True for either the project id or the IdWhat value.
    ''' </summary>
    Public Sub SalvaQualeCambioProgetto(ByVal C_Progetto As Double, ByVal C_What As Double)

        Dim sql As String

        If IsNt(C_Progetto) Then Exit Sub
        If IsNt(C_What) = True Then Exit Sub

        sql = "UPDATE PROGETTI Set " _
                   & " IdWhat = " & C_What _
                   & " WHERE Id=" & C_Progetto
        cn.Execute(sql)

    End Sub

End Module
