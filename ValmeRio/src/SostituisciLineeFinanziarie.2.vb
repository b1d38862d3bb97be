' Cleans up budget names in the progetti table and removes fixed sets of rows from Finanziatore,
' working through the module-level connection cn, recordset rrcd0, and the shared variables sql,
' Stringa and i. The renaming routines first copy Type from the matching finanziatore row and
' rebuild Description as Type_Number. They then reopen, as an updatable keyset, only the rows
' whose Description is still shared by more than one row, and rewrite Number and Description in
' place. The three deletion routines each send one DELETE listing fixed IdFinanziatore values.
' Every routine sends errors to the same handler, which reports the error, saves the current sql
' text and carries on with the next statement.
Partial Module SostituisciLineeFinanziarie

    Public Sub ControllaNomiBudget()
        ' With Resume Next in the handler, a failing statement does not stop the routine. Later
        ' steps still run, including the row loops, on whatever state the failure left behind.
        On Error GoTo Errore
        ' The correlated subquery needs at most one finanziatore row per idFinanziatore, or the
        ' update fails. A project with no matching finanziatore row gets a NULL Type, which
        ' includes projects whose financer one of the EliminaRigheFin routines deleted.
        cn.Execute("Update progetti set Type = (Select type from finanziatore where idFinanziatore= progetti.idfinanziatore) where ID > 10000001")

        ' The Conta subquery counts the rows sharing each row's Description, and the WHERE repeats
        ' it to keep only shared names. Ordering by Description and then ID places each group's
        ' rows next to each other, lowest ID first.
        sql = "SELECT ID, Type, Number,TitoloBreve, Description, (SELECT COUNT(Description) AS Expr1  FROM   progetti AS p   WHERE (Description = progetti.Description)) AS Conta"
        sql = sql & vbCrLf & " FROM progetti"
        sql = sql & vbCrLf & " WHERE   "
        sql = sql & vbCrLf & " (SELECT COUNT(Description) AS Expr1  FROM   progetti AS p   WHERE (Description = progetti.Description)) > 1 "
        sql = sql & vbCrLf & " AND ID > 10000001   "
        sql = sql & vbCrLf & " ORDER BY   Description, ID "

        ' A keyset cursor with pessimistic locking lets each row be changed and saved in place.
        ' Its membership is fixed when it opens, so a row stays in the loop even after an update
        ' makes its name unique.
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Dim tp, nu, as0, nu1 As String

        ' The State test skips the loop when Open failed, because after Resume Next the recordset
        ' is left closed.
        While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
            tp = Trim(rrcd0.Fields("Type").Value)
            nu = Trim(rrcd0.Fields("Number").Value)
            nu1 = Trim(rrcd0.Fields("TitoloBreve").Value)
            as0 = rrcd0.Fields("Description").Value
            ' Only Number goes through Controlla_stringa here. Type keeps just the Trim applied
            ' when it was read.
            Stringa = Controlla_stringa(nu)
            nu = Stringa
            ' The new Description is the trimmed Type, an underscore and the cleaned Number. For
            ' example, Type "ABC" and Number "12" give "ABC_12" if Controlla_stringa returns "12"
            ' unchanged.
            as0 = tp & "_" & nu
            rrcd0.Fields("Type").Value = tp
            rrcd0.Fields("Number").Value = nu
            rrcd0.Fields("Description").Value = as0
            ' This saves all three fields of the current row before moving on. If the save fails,
            ' the handler resumes at MoveNext, so the next row is still processed.
            rrcd0.Update()
            rrcd0.MoveNext()
        End While
        rrcd0.Close()

        ' This rebuilds Description from the stored Type and Number for every row above the ID
        ' threshold, not only the duplicates just edited. The second pass therefore looks for
        ' clashes in these recomputed names.
        cn.Execute("Update progetti set Description = Type+'_'+ Number where ID > 10000001")
        ' OldNumber holds the Description of the group being numbered. Starting empty, it lets the
        ' first row read reset the counter.
        Dim OldNumber As String = ""
        ' This reruns the duplicate query so that only names still shared after the first pass and
        ' the bulk rebuild are suffixed.
        sql = "SELECT ID, Type, Number,TitoloBreve, Description, (SELECT COUNT(Description) AS Expr1  FROM   progetti AS p   WHERE (Description = progetti.Description)) AS Conta"
        sql = sql & vbCrLf & " FROM progetti"
        sql = sql & vbCrLf & " WHERE   "
        sql = sql & vbCrLf & " (SELECT COUNT(Description) AS Expr1  FROM   progetti AS p   WHERE (Description = progetti.Description)) > 1 "
        sql = sql & vbCrLf & " AND ID > 10000001   "
        sql = sql & vbCrLf & " ORDER BY   Description, ID "

        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Dim tp1, nu2, as1, nu11 As String

        While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
            tp1 = Trim(rrcd0.Fields("Type").Value)
            nu2 = Trim(rrcd0.Fields("Number").Value)
            nu11 = Trim(rrcd0.Fields("TitoloBreve").Value)
            as1 = rrcd0.Fields("Description").Value
            ' The Description is compared before this row is changed, so rows that shared a name
            ' stay in one group thanks to the ORDER BY. When a new name appears, the shared
            ' counter i goes back to 1.
            If Not OldNumber = rrcd0.Fields("Description").Value Then
                OldNumber = rrcd0.Fields("Description").Value
                i = 1
            End If
            ' i is incremented before it is used, so the first row of each group gets Lettera(2).
            ' For example, three rows named "ABC_12" get Lettera(2), Lettera(3) and Lettera(4) in
            ' ID order.
            i = i + 1
            Stringa = Controlla_stringa(tp1)
            tp1 = Stringa
            Stringa = Controlla_stringa(nu2)
            ' The suffix separates rows that share a name. Number becomes the cleaned Number, an
            ' underscore, and whatever Lettera returns for the row's position in its group.
            nu2 = Stringa & "_" & Lettera(i)
            ' Numbers longer than 30 characters are replaced by "IDC_" and their last 25
            ' characters, 29 in all. For example, a 34-character value keeps its final 25
            ' characters, so the suffix survives.
            If Len(nu2) > 30 Then nu2 = "IDC_" & Right(nu2, 25)
            ' The cleaned Type is used only inside Description. The Type column itself is not
            ' written back in this pass.
            as1 = tp1 & "_" & nu2
            rrcd0.Fields("Number").Value = nu2
            rrcd0.Fields("Description").Value = as1
            rrcd0.Update()
            rrcd0.MoveNext()
        End While
        rrcd0.Close()
        Exit Sub
' The saved sql is the text last assigned to the shared variable. It may not be the statement that
' failed when the error came from a cn.Execute call with inline text.
Errore:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        ' Execution resumes just after the statement that raised the error, so one bad row or
        ' statement does not end the routine.
        Resume Next
    End Sub

    ''' <summary>
    ''' Like ControllaNomiBudget, but it rebuilds names in a single pass. For duplicates it takes
    ''' Number from TitoloBreve instead of the old Number, and adds no group suffix.
    ''' </summary>
    Public Sub ControllaNomiBudgetPrivate()
        On Error GoTo Errore
        cn.Execute("Update progetti set Type = (Select type from finanziatore where idFinanziatore= progetti.idfinanziatore) where ID > 10000001")

        ' The Description rebuild runs before the duplicate query, so the query sees Type_Number
        ' names built from the freshly copied Type.
        cn.Execute("Update progetti set Description = Type+'_'+ Number where ID > 10000001")


        ' This uses the same duplicate filter and order as ControllaNomiBudget, with the same
        ' keyset behaviour.
        sql = "SELECT ID, Type, Number,TitoloBreve, Description, (SELECT COUNT(Description) AS Expr1  FROM   progetti AS p   WHERE (Description = progetti.Description)) AS Conta"
        sql = sql & vbCrLf & " FROM progetti"
        sql = sql & vbCrLf & " WHERE   "
        sql = sql & vbCrLf & " (SELECT COUNT(Description) AS Expr1  FROM   progetti AS p   WHERE (Description = progetti.Description)) > 1 "
        sql = sql & vbCrLf & " AND ID > 10000001   "
        sql = sql & vbCrLf & " ORDER BY   Description, ID "

        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Dim tp, nu, as0, nu1 As String

        While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
            ' These values are read without Trim, so spaces reach Controlla_stringa as stored.
            tp = rrcd0.Fields("Type").Value
            nu = rrcd0.Fields("Number").Value
            nu1 = rrcd0.Fields("TitoloBreve").Value
            as0 = rrcd0.Fields("Description").Value
            Stringa = Controlla_stringa(tp)
            tp = Stringa
            ' Number is replaced by the cleaned TitoloBreve. Rows whose cleaned Type and
            ' TitoloBreve are both equal still end up with the same Description, because no
            ' counter is added here.
            Stringa = Controlla_stringa(nu1)
            nu = Stringa
            ' The same 30-character cap as above applies. The result is at most 29 characters:
            ' "IDC_" plus the last 25.
            If Len(nu) > 30 Then nu = "IDC_" & Right(nu, 25)
            as0 = tp & "_" & nu
            ' Unlike the second pass of ControllaNomiBudget, this writes the cleaned Type back
            ' along with Number and Description.
            rrcd0.Fields("Type").Value = tp
            rrcd0.Fields("Number").Value = nu
            rrcd0.Fields("Description").Value = as0
            rrcd0.Update()
            rrcd0.MoveNext()
        End While
        rrcd0.Close()
        Exit Sub
Errore:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub


    ''' <summary>
    ''' This builds one DELETE whose WHERE joins fixed IdFinanziatore values with OR, so all of them
    ''' are removed by a single statement.
    ''' </summary>
    Public Sub EliminaRigheFin1()
        On Error GoTo Errore
        sql = "DELETE FROM  Finanziatore WHERE    IdFinanziatore = 100662"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100665"
        ' An ID that appears twice only repeats a condition and does not change which rows are
        ' deleted.
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100665"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100168"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100668"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100685"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100687"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100599"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100632"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100634"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 7300409"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1900277"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300265"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 8500459"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100497"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100510"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100532"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100533"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100552"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100545"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100577"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 6600424"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 7500328"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 2800216"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300258"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 5400411"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 6300396"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 6300400"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 200191"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 6600396"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 6300267"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 6300263"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 5400244"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 5400248"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 400232"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300246"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1100242"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100158"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100159"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100160"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100150"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100146"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 400237"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100148"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1800185"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1900205"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1900204"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100589"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1900209"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100664"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 165"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 200396"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1900258"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 5400225"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 2100243"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300245"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1900261"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1900262"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 200196"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 200197"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1100244"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1900272"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 6300398"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300262"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300261"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300255"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1900211"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300233"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300237"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100520"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300264"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 200394"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 7300410"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1900280"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100496"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100509"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100629"
        ' The whole list runs as one statement. If it fails, the handler reports it and the
        ' routine exits with no partial retry.
        cn.Execute(sql)
        Exit Sub
Errore:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

    ''' <summary>
    ''' Same pattern as EliminaRigheFin1 with a different fixed list of IdFinanziatore values.
    ''' </summary>
    Public Sub EliminaRigheFin2()
        On Error GoTo Errore
        sql = "DELETE FROM  Finanziatore WHERE    IdFinanziatore = 100646"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100657"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 200291"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300248"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 200350"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 200395"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100176"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 400190"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 6300397"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 6600329"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 200244"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1900278"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1900288"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100525"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100590"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100604"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1900210"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1200235"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100566"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100558"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100553"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100563"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100689"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 400370"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 2800217"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1900276"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 7500331"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1200222"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1200232"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100187"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1800194"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1200436"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100688"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 7300332"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300251"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 7300333"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 6300401"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1900284"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 7300412"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 2100192"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 2100193"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 6600287"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 2100242"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 6600395"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100674"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100641"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100611"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 400372"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300211"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300232"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100170"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100171"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100172"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1100243"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 5400245"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1900207"
        ' Projects that pointed to these financers will have a NULL Type the next time a renaming
        ' routine copies Type from finanziatore.
        cn.Execute(sql)
        Exit Sub
Errore:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

    ''' <summary>
    ''' Same pattern as the other deletion routines, with a third fixed list.
    ''' </summary>
    Public Sub EliminaRigheFin3()
        On Error GoTo Errore
        sql = "DELETE FROM  Finanziatore WHERE    IdFinanziatore = 5400253"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 7500334"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 5400241"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 400233"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100156"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 5400250"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 5400251"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 6300269"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 6300399"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 5400414"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 6300260"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 400234"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1900275"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1900271"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 3900259"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1900289"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1900283"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300270"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 4300271"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100499"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100500"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100503"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1900281"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100556"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100557"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100583"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100567"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100568"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100515"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100516"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100526"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100527"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100528"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100699"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100670"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100678"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100679"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100596"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100597"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100651"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100649"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100637"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100586"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1900260"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100537"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100538"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100539"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100540"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 1900212"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100182"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 200263"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100184"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 400189"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100495"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100606"
        sql = sql & vbCrLf & " OR  IdFinanziatore = 100607"
        ' On failure, SalvaInTxtComando receives this full DELETE text, because sql was assigned
        ' just before the call.
        cn.Execute(sql)
        Exit Sub
Errore:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

End Module
