' Recomputes the spending columns of ProgettiTransfers from the double-entry postings in
' partitadoppia, one project at a time, then copies the monthly results into the Mese columns.
' Update_PrevTransfers reads the distinct project ids, either all of them or only the one passed
' in. For each id it runs fifteen UPDATEs: Importo for the row's year, Spese1 to Spese12 for each
' month, SpeseP for earlier years and SpeseD for later years, each narrowed by AnnoPrev when that
' is set. ProgressBar4 on Avvio_Previsionali advances once per project. After the loop, NULL
' monthly values become zero and the trailing zero Mese months are filled from Spese. The method
' works through the shared variables sql, cn and AnnoPrev, and it logs any failing statement and
' carries on.
Imports ADODB
Imports System.Math

Partial Module UpdatePrevisionali

    ''' <summary>
    ''' Results go only to the database; nothing is returned. C_Progetto is passed ByRef but is only
    ''' read. It narrows the project list, the NULL cleanup and the Mese cascade to one project when
    ''' IsNt returns False for it.
    ''' </summary>
    Public Sub Update_PrevTransfers(ByRef C_Progetto As Double)
        ' Any runtime error, including a failing rs.Open or cn.Execute, jumps to L0. L0 logs the
        ' current sql text and resumes at the next statement, so one bad UPDATE stops neither the
        ' rest of the iteration nor the loop.
        On Error GoTo L0

        ' Holds the project id of the current loop iteration. Every UPDATE inside the loop filters
        ' on it, so an iteration touches only that project's transfer rows.
        Dim IdProgetto As Double
        ' rs refers to the shared recordset rrcd30. It is opened below and closed after the loop.
        ' Setting rs to Nothing clears only this local reference.
        Dim rs As ADODB.Recordset = rrcd30

        ' GROUP BY turns the transfer rows into one row per distinct idprogetto, so the loop runs
        ' once per project, not once per transfer row. With a project filter the result has at
        ' most one row.
        sql = "select idprogetto from ProgettiTransfers "
        ' The WHERE is appended only when IsNt returns False for C_Progetto. Otherwise every
        ' project present in ProgettiTransfers is processed.
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & "  where idprogetto = " & C_Progetto
        End If
        sql = sql & vbCrLf & "  group by idprogetto"

        ' A keyset cursor supports the MoveLast/MoveFirst pair below and gives a usable
        ' RecordCount for computing the progress step.
        rs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' If Open failed, the handler has already logged the select and resumed here. This check
        ' then leaves the method before the delete and all the updates.
        If rs.State <> ADODB.ObjectStateEnum.adStateOpen Then Exit Sub

        ' step1 is the bar increment per project and IntValoreProgressBar is the running position.
        ' Both are Double, so fractional steps add up without being cut at every iteration.
        Dim step1 As Double = 0
        Dim IntValoreProgressBar As Double = 0
        ' The step is computed only when at least one project was found. On an empty result step1
        ' stays 0, the loop is skipped, and the cleanup and Mese updates after the loop still run.
        If rs.EOF = False Then
            ' The recordset is moved to the end so that RecordCount is populated, then moved back
            ' to the first row before the loop starts.
            rs.MoveLast()
            ' For example, a Maximum of 100 and 8 projects give step1 = 12.5, so the bar reaches
            ' 12.5, 25, and so on up to 100 after the last project.
            step1 = Avvio_Previsionali.ProgressBar4.Maximum / rs.RecordCount
            rs.MoveFirst()
            IntValoreProgressBar = 0
        End If
        If (IntValoreProgressBar + step1 > Avvio_Previsionali.ProgressBar4.Maximum) Then
            IntValoreProgressBar = 0
        End If

        ' Puts the bar at its starting position, which is 0 here, before any project is processed.
        Avvio_Previsionali.ProgressBar4.Value = IntValoreProgressBar

        ' Runs once, before the loop and regardless of C_Progetto, so it removes transfer rows
        ' without an idconto from the whole table. Such rows could never match the EXISTS
        ' correlation on idconto, because a comparison with NULL is never true.
        cn.Execute("delete from progettiTransfers where idconto is null")

        ' Each iteration issues the fifteen UPDATEs in a fixed order. The subqueries read only
        ' partitadoppia, conti and the key columns IdSedeInvio, IdProgetto, anno and idconto, none
        ' of which are written, so the statements do not depend on each other's results.
        Do Until rs.EOF
            ' CDbl raises an error on a NULL id. That error goes to L0 like any other failure.
            IdProgetto = CDbl(rs.Fields("idprogetto").Value)

            ' Importo becomes the net balance of postings on conti accounts whose group code
            ' starts with C.IV. Only postings for the row's sede, the row's project and the row's
            ' year count, and only in transactions that also carry a line on the transfer row's
            ' own idconto.
            sql = "UPDATE ProgettiTransfers"
            sql += vbCrLf & " SET Importo = "
            ' The sign is Dare minus Avere. For example, one qualifying transaction with a C.IV
            ' line of Dare 500 and another with a C.IV line of Avere 120 give Importo = 380.
            sql += vbCrLf & "     (SELECT     SUM(DareRendiconto - AvereRendiconto) AS Speso"
            sql += vbCrLf & "       FROM          partitadoppia PP INNER JOIN"
            sql += vbCrLf & "       conti C ON C.idconto = pp.idconto"
            ' These columns are unqualified, so they resolve inside the subquery's tables and are
            ' compared with the outer transfer row. The sum is therefore recomputed separately for
            ' every row being updated.
            sql += vbCrLf & "       WHERE      (IdSedeAmm = ProgettiTransfers.IdSedeInvio) "
            sql += vbCrLf & "       AND (IdProgettoRendiconto = ProgettiTransfers.IdProgetto) "
            ' Year() is applied to the posting date, so a posting counts when its calendar year
            ' equals the row's anno column.
            sql += vbCrLf & "       AND Year(DataTransazione) = ProgettiTransfers.anno "
            ' LIKE with a trailing % is a prefix match. Any group code beginning with the
            ' characters C.IV qualifies, and the dot has no special meaning in LIKE.
            sql += vbCrLf & "       AND (C.IdGruppi LIKE N'C.IV%')"
            ' PP1 is a second pass over partitadoppia, joined to the outer posting by
            ' numerotransazione and idsede. A transaction qualifies only if one of its lines is
            ' booked on the transfer's idconto, while the summed lines are its C.IV lines.
            sql += vbCrLf & "       AND EXISTS    (SELECT     idconto"
            sql += vbCrLf & "           FROM          partitadoppia PP1"
            sql += vbCrLf & "           WHERE      idconto = progettitransfers.idconto AND pp1.numerotransazione = pp.numerotransazione AND pp1.idsede = pp.idsede))"
            ' IS NULL binds tighter than NOT, so this reads NOT (sum IS NULL). A row is updated
            ' only when at least one qualifying posting exists, and rows without postings keep
            ' their previous Importo. The monthly updates below have no such guard.
            sql += vbCrLf & "  WHERE NOT   (SELECT     SUM(DareRendiconto - AvereRendiconto) AS Speso"
            sql += vbCrLf & "       FROM          partitadoppia PP INNER JOIN"
            sql += vbCrLf & "       conti C ON C.idconto = pp.idconto"
            sql += vbCrLf & "       WHERE      (IdSedeAmm = ProgettiTransfers.IdSedeInvio) "
            sql += vbCrLf & "       AND (IdProgettoRendiconto = ProgettiTransfers.IdProgetto) "
            sql += vbCrLf & "       AND Year(DataTransazione) = ProgettiTransfers.anno "
            sql += vbCrLf & "       AND (C.IdGruppi LIKE N'C.IV%')"
            sql += vbCrLf & "       AND EXISTS    (SELECT     idconto"
            sql += vbCrLf & "           FROM          partitadoppia PP1"
            sql += vbCrLf & "           WHERE      idconto = progettitransfers.idconto AND pp1.numerotransazione = pp.numerotransazione AND pp1.idsede = pp.idsede)) IS NULL"

            ' Narrows the UPDATE to the current project. With AnnoPrev also set, only that year's
            ' rows of the project change, because Anno is compared to AnnoPrev.
            If IsNt(IdProgetto) = False Then
                sql += vbCrLf & " AND ProgettiTransfers.IdProgetto=" & IdProgetto
            End If
            ' AnnoPrev is not set in this method. When IsNt returns True for it, rows of every
            ' year of the project are recomputed.
            If IsNt(AnnoPrev) = False Then
                sql += vbCrLf & " AND ProgettiTransfers.Anno=" & AnnoPrev
            End If
            cn.Execute(sql)

            ' Spese1 to Spese12 repeat the Importo subquery with one extra MONTH(DataTransazione)
            ' = n test, so each column holds one calendar month of the row's anno. For a row with
            ' postings in that year, Spese1 through Spese12 add up to Importo once NULL months
            ' count as 0.
            sql = "UPDATE  ProgettiTransfers"
            sql += vbCrLf & "    SET  Spese1 ="
            sql += vbCrLf & "     (SELECT     SUM(DareRendiconto - AvereRendiconto) AS Speso"
            sql += vbCrLf & "       FROM          partitadoppia PP INNER JOIN"
            sql += vbCrLf & "          conti C ON C.idconto = pp.idconto"
            sql += vbCrLf & "       WHERE      (IdSedeAmm = ProgettiTransfers.IdSedeInvio) "
            sql += vbCrLf & "       AND (IdProgettoRendiconto = ProgettiTransfers.IdProgetto) "
            sql += vbCrLf & "       AND Year(DataTransazione) = ProgettiTransfers.anno "
            ' The month literal is the only difference between the twelve monthly statements. Any
            ' change to the shared filters has to be made in all fifteen statements to keep the
            ' columns consistent.
            sql += vbCrLf & "       AND  MONTH(DataTransazione) = 1"
            sql += vbCrLf & "       AND (C.IdGruppi LIKE N'C.IV%')"
            sql += vbCrLf & "       AND EXISTS    (SELECT     idconto"
            sql += vbCrLf & "           FROM          partitadoppia PP1"
            sql += vbCrLf & "           WHERE      idconto = progettitransfers.idconto AND pp1.numerotransazione = pp.numerotransazione AND pp1.idsede = pp.idsede))"
            ' Here the project filter opens the outer WHERE clause, and the Anno filter is
            ' appended after it with AND.
            If IsNt(IdProgetto) = False Then
                sql += vbCrLf & " where ProgettiTransfers.IdProgetto=" & IdProgetto
            End If
            If IsNt(AnnoPrev) = False Then
                sql += vbCrLf & " AND ProgettiTransfers.Anno=" & AnnoPrev
            End If
            ' Without a null guard, a month with no qualifying postings is written as NULL. The
            ' cleanup after the loop turns those NULLs into 0.
            cn.Execute(sql)

            ' Same statement for February, and the statements that follow go on in order up to
            ' December.
            sql = "UPDATE  ProgettiTransfers"
            sql += vbCrLf & "    SET              Spese2 ="
            sql += vbCrLf & "     (SELECT     SUM(DareRendiconto - AvereRendiconto) AS Speso"
            sql += vbCrLf & "          FROM          partitadoppia PP INNER JOIN"
            sql += vbCrLf & "          conti C ON C.idconto = pp.idconto"
            sql += vbCrLf & "          WHERE      (IdSedeAmm = ProgettiTransfers.IdSedeInvio) "
            sql += vbCrLf & "          AND (IdProgettoRendiconto = ProgettiTransfers.IdProgetto) "
            sql += vbCrLf & "          AND Year(DataTransazione) = ProgettiTransfers.anno "
            sql += vbCrLf & "          AND  MONTH(DataTransazione) = 2"
            sql += vbCrLf & "              AND (C.IdGruppi LIKE N'C.IV%')"
            sql += vbCrLf & "      AND EXISTS    (SELECT     idconto"
            sql += vbCrLf & "           FROM          partitadoppia PP1"
            sql += vbCrLf & "           WHERE      idconto = progettitransfers.idconto AND pp1.numerotransazione = pp.numerotransazione AND pp1.idsede = pp.idsede))"
            If IsNt(IdProgetto) = False Then
                sql += vbCrLf & " where ProgettiTransfers.IdProgetto=" & IdProgetto
            End If
            If IsNt(AnnoPrev) = False Then
                sql += vbCrLf & " AND ProgettiTransfers.Anno=" & AnnoPrev
            End If
            cn.Execute(sql)

            sql = "UPDATE  ProgettiTransfers"
            sql += vbCrLf & "    SET Spese3 ="
            sql += vbCrLf & "     (SELECT     SUM(DareRendiconto - AvereRendiconto) AS Speso"
            sql += vbCrLf & "       FROM          partitadoppia PP INNER JOIN"
            sql += vbCrLf & "          conti C ON C.idconto = pp.idconto"
            sql += vbCrLf & "           WHERE      (IdSedeAmm = ProgettiTransfers.IdSedeInvio) "
            sql += vbCrLf & "          AND (IdProgettoRendiconto = ProgettiTransfers.IdProgetto) "
            sql += vbCrLf & "          AND Year(DataTransazione) = ProgettiTransfers.anno "
            sql += vbCrLf & "          AND  MONTH(DataTransazione) = 3"
            sql += vbCrLf & "          AND (C.IdGruppi LIKE N'C.IV%')"
            sql += vbCrLf & "      AND EXISTS    (SELECT     idconto"
            sql += vbCrLf & "           FROM          partitadoppia PP1"
            sql += vbCrLf & "           WHERE      idconto = progettitransfers.idconto AND pp1.numerotransazione = pp.numerotransazione AND pp1.idsede = pp.idsede))"
            If IsNt(IdProgetto) = False Then
                sql += vbCrLf & " where ProgettiTransfers.IdProgetto=" & IdProgetto
            End If
            If IsNt(AnnoPrev) = False Then
                sql += vbCrLf & " AND ProgettiTransfers.Anno=" & AnnoPrev
            End If
            cn.Execute(sql)

            sql = "UPDATE  ProgettiTransfers"
            sql += vbCrLf & "    SET Spese4 ="
            sql += vbCrLf & "        (SELECT     SUM(DareRendiconto - AvereRendiconto) AS Speso"
            sql += vbCrLf & "               FROM          partitadoppia PP INNER JOIN"
            sql += vbCrLf & "                     conti C ON C.idconto = pp.idconto"
            sql += vbCrLf & "                     WHERE      (IdSedeAmm = ProgettiTransfers.IdSedeInvio) "
            sql += vbCrLf & "                     AND (IdProgettoRendiconto = ProgettiTransfers.IdProgetto) "
            sql += vbCrLf & "                     AND Year(DataTransazione) = ProgettiTransfers.anno "
            sql += vbCrLf & "                     AND  MONTH(DataTransazione) = 4"
            sql += vbCrLf & "                     AND (C.IdGruppi LIKE N'C.IV%')"
            sql += vbCrLf & "                     AND EXISTS    (SELECT  idconto"
            sql += vbCrLf & "                                      FROM   partitadoppia PP1"
            sql += vbCrLf & "                                      WHERE  idconto = progettitransfers.idconto AND pp1.numerotransazione = pp.numerotransazione AND pp1.idsede = pp.idsede))"
            If IsNt(IdProgetto) = False Then
                sql += vbCrLf & " where ProgettiTransfers.IdProgetto=" & IdProgetto
            End If
            If IsNt(AnnoPrev) = False Then
                sql += vbCrLf & " AND ProgettiTransfers.Anno=" & AnnoPrev
            End If
            cn.Execute(sql)

            sql = "UPDATE  ProgettiTransfers"
            sql += vbCrLf & "    SET Spese5 ="
            sql += vbCrLf & "        (SELECT     SUM(DareRendiconto - AvereRendiconto) AS Speso"
            sql += vbCrLf & "               FROM          partitadoppia PP INNER JOIN"
            sql += vbCrLf & "                     conti C ON C.idconto = pp.idconto"
            sql += vbCrLf & "                     WHERE      (IdSedeAmm = ProgettiTransfers.IdSedeInvio) "
            sql += vbCrLf & "                     AND (IdProgettoRendiconto = ProgettiTransfers.IdProgetto) "
            sql += vbCrLf & "                     AND Year(DataTransazione) = ProgettiTransfers.anno "
            sql += vbCrLf & "                     AND  MONTH(DataTransazione) = 5"
            sql += vbCrLf & "                     AND (C.IdGruppi LIKE N'C.IV%')"
            sql += vbCrLf & "                     AND EXISTS    (SELECT  idconto"
            sql += vbCrLf & "                                      FROM   partitadoppia PP1"
            sql += vbCrLf & "                                      WHERE  idconto = progettitransfers.idconto AND pp1.numerotransazione = pp.numerotransazione AND pp1.idsede = pp.idsede))"
            If IsNt(IdProgetto) = False Then
                sql += vbCrLf & " where ProgettiTransfers.IdProgetto=" & IdProgetto
            End If
            If IsNt(AnnoPrev) = False Then
                sql += vbCrLf & " AND ProgettiTransfers.Anno=" & AnnoPrev
            End If
            cn.Execute(sql)

            sql = "UPDATE  ProgettiTransfers"
            sql += vbCrLf & "    SET Spese6 ="
            sql += vbCrLf & "        (SELECT     SUM(DareRendiconto - AvereRendiconto) AS Speso"
            sql += vbCrLf & "               FROM          partitadoppia PP INNER JOIN"
            sql += vbCrLf & "                     conti C ON C.idconto = pp.idconto"
            sql += vbCrLf & "                     WHERE      (IdSedeAmm = ProgettiTransfers.IdSedeInvio) "
            sql += vbCrLf & "                     AND (IdProgettoRendiconto = ProgettiTransfers.IdProgetto) "
            sql += vbCrLf & "                     AND Year(DataTransazione) = ProgettiTransfers.anno "
            sql += vbCrLf & "                     AND  MONTH(DataTransazione) = 6"
            sql += vbCrLf & "                     AND (C.IdGruppi LIKE N'C.IV%')"
            sql += vbCrLf & "                     AND EXISTS    (SELECT  idconto"
            sql += vbCrLf & "                                      FROM   partitadoppia PP1"
            sql += vbCrLf & "                                      WHERE  idconto = progettitransfers.idconto AND pp1.numerotransazione = pp.numerotransazione AND pp1.idsede = pp.idsede))"
            If IsNt(IdProgetto) = False Then
                sql += vbCrLf & " where ProgettiTransfers.IdProgetto=" & IdProgetto
            End If
            If IsNt(AnnoPrev) = False Then
                sql += vbCrLf & " AND ProgettiTransfers.Anno=" & AnnoPrev
            End If
            cn.Execute(sql)

            sql = "UPDATE  ProgettiTransfers"
            sql += vbCrLf & "    SET Spese7 ="
            sql += vbCrLf & "        (SELECT     SUM(DareRendiconto - AvereRendiconto) AS Speso"
            sql += vbCrLf & "               FROM          partitadoppia PP INNER JOIN"
            sql += vbCrLf & "                     conti C ON C.idconto = pp.idconto"
            sql += vbCrLf & "                     WHERE      (IdSedeAmm = ProgettiTransfers.IdSedeInvio) "
            sql += vbCrLf & "                     AND (IdProgettoRendiconto = ProgettiTransfers.IdProgetto) "
            sql += vbCrLf & "                     AND Year(DataTransazione) = ProgettiTransfers.anno "
            sql += vbCrLf & "                     AND  MONTH(DataTransazione) = 7"
            sql += vbCrLf & "                     AND (C.IdGruppi LIKE N'C.IV%')"
            sql += vbCrLf & "                     AND EXISTS    (SELECT  idconto"
            sql += vbCrLf & "                                      FROM   partitadoppia PP1"
            sql += vbCrLf & "                                      WHERE  idconto = progettitransfers.idconto AND pp1.numerotransazione = pp.numerotransazione AND pp1.idsede = pp.idsede))"
            If IsNt(IdProgetto) = False Then
                sql += vbCrLf & " where ProgettiTransfers.IdProgetto=" & IdProgetto
            End If
            If IsNt(AnnoPrev) = False Then
                sql += vbCrLf & " AND ProgettiTransfers.Anno=" & AnnoPrev
            End If
            cn.Execute(sql)

            sql = "UPDATE  ProgettiTransfers"
            sql += vbCrLf & "    SET Spese8 ="
            sql += vbCrLf & "        (SELECT     SUM(DareRendiconto - AvereRendiconto) AS Speso"
            sql += vbCrLf & "               FROM          partitadoppia PP INNER JOIN"
            sql += vbCrLf & "                     conti C ON C.idconto = pp.idconto"
            sql += vbCrLf & "                     WHERE      (IdSedeAmm = ProgettiTransfers.IdSedeInvio) "
            sql += vbCrLf & "                     AND (IdProgettoRendiconto = ProgettiTransfers.IdProgetto) "
            sql += vbCrLf & "                     AND Year(DataTransazione) = ProgettiTransfers.anno "
            sql += vbCrLf & "                     AND  MONTH(DataTransazione) = 8"
            sql += vbCrLf & "                     AND (C.IdGruppi LIKE N'C.IV%')"
            sql += vbCrLf & "                     AND EXISTS    (SELECT  idconto"
            sql += vbCrLf & "                                      FROM   partitadoppia PP1"
            sql += vbCrLf & "                                      WHERE  idconto = progettitransfers.idconto AND pp1.numerotransazione = pp.numerotransazione AND pp1.idsede = pp.idsede))"
            If IsNt(IdProgetto) = False Then
                sql += vbCrLf & " where ProgettiTransfers.IdProgetto=" & IdProgetto
            End If
            If IsNt(AnnoPrev) = False Then
                sql += vbCrLf & " AND ProgettiTransfers.Anno=" & AnnoPrev
            End If
            cn.Execute(sql)

            sql = "UPDATE  ProgettiTransfers"
            sql += vbCrLf & "    SET Spese9 ="
            sql += vbCrLf & "        (SELECT     SUM(DareRendiconto - AvereRendiconto) AS Speso"
            sql += vbCrLf & "               FROM          partitadoppia PP INNER JOIN"
            sql += vbCrLf & "                     conti C ON C.idconto = pp.idconto"
            sql += vbCrLf & "                     WHERE      (IdSedeAmm = ProgettiTransfers.IdSedeInvio) "
            sql += vbCrLf & "                     AND (IdProgettoRendiconto = ProgettiTransfers.IdProgetto) "
            sql += vbCrLf & "                     AND Year(DataTransazione) = ProgettiTransfers.anno "
            sql += vbCrLf & "                     AND  MONTH(DataTransazione) = 9"
            sql += vbCrLf & "                     AND (C.IdGruppi LIKE N'C.IV%')"
            sql += vbCrLf & "                     AND EXISTS    (SELECT  idconto"
            sql += vbCrLf & "                                      FROM   partitadoppia PP1"
            sql += vbCrLf & "                                      WHERE  idconto = progettitransfers.idconto AND pp1.numerotransazione = pp.numerotransazione AND pp1.idsede = pp.idsede))"
            If IsNt(IdProgetto) = False Then
                sql += vbCrLf & " where ProgettiTransfers.IdProgetto=" & IdProgetto
            End If
            If IsNt(AnnoPrev) = False Then
                sql += vbCrLf & " AND ProgettiTransfers.Anno=" & AnnoPrev
            End If
            cn.Execute(sql)

            sql = "UPDATE  ProgettiTransfers"
            sql += vbCrLf & "    SET Spese10 ="
            sql += vbCrLf & "        (SELECT     SUM(DareRendiconto - AvereRendiconto) AS Speso"
            sql += vbCrLf & "               FROM          partitadoppia PP INNER JOIN"
            sql += vbCrLf & "                     conti C ON C.idconto = pp.idconto"
            sql += vbCrLf & "                     WHERE      (IdSedeAmm = ProgettiTransfers.IdSedeInvio) "
            sql += vbCrLf & "                     AND (IdProgettoRendiconto = ProgettiTransfers.IdProgetto) "
            sql += vbCrLf & "                     AND Year(DataTransazione) = ProgettiTransfers.anno "
            sql += vbCrLf & "                     AND  MONTH(DataTransazione) = 10"
            sql += vbCrLf & "                     AND (C.IdGruppi LIKE N'C.IV%')"
            sql += vbCrLf & "                     AND EXISTS    (SELECT  idconto"
            sql += vbCrLf & "                                      FROM   partitadoppia PP1"
            sql += vbCrLf & "                                      WHERE  idconto = progettitransfers.idconto AND pp1.numerotransazione = pp.numerotransazione AND pp1.idsede = pp.idsede))"
            If IsNt(IdProgetto) = False Then
                sql += vbCrLf & " where ProgettiTransfers.IdProgetto=" & IdProgetto
            End If
            If IsNt(AnnoPrev) = False Then
                sql += vbCrLf & " AND ProgettiTransfers.Anno=" & AnnoPrev
            End If
            cn.Execute(sql)

            sql = "UPDATE  ProgettiTransfers"
            sql += vbCrLf & "    SET Spese11 ="
            sql += vbCrLf & "        (SELECT     SUM(DareRendiconto - AvereRendiconto) AS Speso"
            sql += vbCrLf & "               FROM          partitadoppia PP INNER JOIN"
            sql += vbCrLf & "                     conti C ON C.idconto = pp.idconto"
            sql += vbCrLf & "                     WHERE      (IdSedeAmm = ProgettiTransfers.IdSedeInvio) "
            sql += vbCrLf & "                     AND (IdProgettoRendiconto = ProgettiTransfers.IdProgetto) "
            sql += vbCrLf & "                     AND Year(DataTransazione) = ProgettiTransfers.anno "
            sql += vbCrLf & "                     AND  MONTH(DataTransazione) = 11"
            sql += vbCrLf & "                     AND (C.IdGruppi LIKE N'C.IV%')"
            sql += vbCrLf & "                     AND EXISTS    (SELECT  idconto"
            sql += vbCrLf & "                                      FROM   partitadoppia PP1"
            sql += vbCrLf & "                                      WHERE  idconto = progettitransfers.idconto AND pp1.numerotransazione = pp.numerotransazione AND pp1.idsede = pp.idsede))"
            If IsNt(IdProgetto) = False Then
                sql += vbCrLf & " where ProgettiTransfers.IdProgetto=" & IdProgetto
            End If
            If IsNt(AnnoPrev) = False Then
                sql += vbCrLf & " AND ProgettiTransfers.Anno=" & AnnoPrev
            End If
            cn.Execute(sql)

            ' The December statement is the last monthly one. SpeseP and SpeseD below reuse the
            ' same subquery without a month test and compare the year instead.
            sql = "UPDATE  ProgettiTransfers"
            sql += vbCrLf & "    SET Spese12 ="
            sql += vbCrLf & "        (SELECT     SUM(DareRendiconto - AvereRendiconto) AS Speso"
            sql += vbCrLf & "               FROM          partitadoppia PP INNER JOIN"
            sql += vbCrLf & "                     conti C ON C.idconto = pp.idconto"
            sql += vbCrLf & "                     WHERE      (IdSedeAmm = ProgettiTransfers.IdSedeInvio) "
            sql += vbCrLf & "                     AND (IdProgettoRendiconto = ProgettiTransfers.IdProgetto) "
            sql += vbCrLf & "                     AND Year(DataTransazione) = ProgettiTransfers.anno "
            sql += vbCrLf & "                     AND  MONTH(DataTransazione) = 12"
            sql += vbCrLf & "                     AND (C.IdGruppi LIKE N'C.IV%')"
            sql += vbCrLf & "                     AND EXISTS    (SELECT  idconto"
            sql += vbCrLf & "                                      FROM   partitadoppia PP1"
            sql += vbCrLf & "                                      WHERE  idconto = progettitransfers.idconto AND pp1.numerotransazione = pp.numerotransazione AND pp1.idsede = pp.idsede))"
            If IsNt(IdProgetto) = False Then
                sql += vbCrLf & " where ProgettiTransfers.IdProgetto=" & IdProgetto
            End If
            If IsNt(AnnoPrev) = False Then
                sql += vbCrLf & " AND ProgettiTransfers.Anno=" & AnnoPrev
            End If
            cn.Execute(sql)

            ' SpeseP takes Year(DataTransazione) < anno with no lower bound. For a row with anno
            ' N, it sums qualifying postings from N-1, N-2 and every earlier year.
            sql = "UPDATE  ProgettiTransfers"
            sql += vbCrLf & "    SET SpeseP ="
            sql += vbCrLf & "        (SELECT     SUM(DareRendiconto - AvereRendiconto) AS Speso"
            sql += vbCrLf & "               FROM          partitadoppia PP INNER JOIN"
            sql += vbCrLf & "                     conti C ON C.idconto = pp.idconto"
            sql += vbCrLf & "                     WHERE      (IdSedeAmm = ProgettiTransfers.IdSedeInvio) "
            sql += vbCrLf & "                     AND (IdProgettoRendiconto = ProgettiTransfers.IdProgetto) "
            sql += vbCrLf & "                     AND Year(DataTransazione) < ProgettiTransfers.anno "
            sql += vbCrLf & "                     AND (C.IdGruppi LIKE N'C.IV%')"
            sql += vbCrLf & "                     AND EXISTS    (SELECT  idconto"
            sql += vbCrLf & "                                      FROM   partitadoppia PP1"
            sql += vbCrLf & "                                      WHERE  idconto = progettitransfers.idconto AND pp1.numerotransazione = pp.numerotransazione AND pp1.idsede = pp.idsede))"
            If IsNt(IdProgetto) = False Then
                sql += vbCrLf & " where ProgettiTransfers.IdProgetto=" & IdProgetto
            End If
            If IsNt(AnnoPrev) = False Then
                sql += vbCrLf & " AND ProgettiTransfers.Anno=" & AnnoPrev
            End If
            cn.Execute(sql)


            sql = "UPDATE [ProgettiTransfers]"
            sql += vbCrLf & "    SET [SpeseD] = (SELECT SUM(AvereRendiconto-DareRendiconto) AS Speso"

            ' SpeseD takes Year(DataTransazione) > anno, covering every later year. SpeseP,
            ' Importo and SpeseD together cover all years of the qualifying postings for the row.
            sql = "UPDATE  ProgettiTransfers"
            sql += vbCrLf & "    SET SpeseD ="
            sql += vbCrLf & "        (SELECT     SUM(DareRendiconto - AvereRendiconto) AS Speso"
            sql += vbCrLf & "               FROM          partitadoppia PP INNER JOIN"
            sql += vbCrLf & "                     conti C ON C.idconto = pp.idconto"
            sql += vbCrLf & "                     WHERE      (IdSedeAmm = ProgettiTransfers.IdSedeInvio) "
            sql += vbCrLf & "                     AND (IdProgettoRendiconto = ProgettiTransfers.IdProgetto) "
            sql += vbCrLf & "                     AND Year(DataTransazione) > ProgettiTransfers.anno "
            sql += vbCrLf & "                     AND (C.IdGruppi LIKE N'C.IV%')"
            sql += vbCrLf & "                     AND EXISTS    (SELECT  idconto"
            sql += vbCrLf & "                                      FROM   partitadoppia PP1"
            sql += vbCrLf & "                                      WHERE  idconto = progettitransfers.idconto AND pp1.numerotransazione = pp.numerotransazione AND pp1.idsede = pp.idsede))"

            ' Same project and AnnoPrev narrowing as the monthly statements. SpeseD, like SpeseP,
            ' is not included in the NULL-to-zero cleanup after the loop.
            If IsNt(IdProgetto) = False Then
                sql += vbCrLf & " where ProgettiTransfers.IdProgetto=" & IdProgetto
            End If
            If IsNt(AnnoPrev) = False Then
                sql += vbCrLf & " AND ProgettiTransfers.Anno=" & AnnoPrev
            End If
            cn.Execute(sql)

            ' If the next step would pass Maximum, the position restarts from 0 before the step is
            ' added, so Value is never set beyond Maximum.
            If IntValoreProgressBar + step1 > Avvio_Previsionali.ProgressBar4.Maximum Then
                IntValoreProgressBar = 0
            End If
            ' For example, a Maximum of 100 with 4 projects moves the bar to 25, 50, 75 and 100,
            ' one step after each project's fifteen updates.
            IntValoreProgressBar = IntValoreProgressBar + step1
            Avvio_Previsionali.ProgressBar4.Value = IntValoreProgressBar


            ' Advances to the next project id. Without this call the Do Until rs.EOF loop would
            ' never end.
            rs.MoveNext()
        Loop
        ' The project list is not needed after this point. The remaining statements work directly
        ' on the table through cn.
        rs.Close()
        rs = Nothing
        ' Spese1 to Spese12 NULLs, left by months without postings, become 0 so that the Mese sums
        ' below have numbers to add. The filter uses only C_Progetto, not AnnoPrev, so all years
        ' of the project are touched, or the whole table when no project is given. Importo, SpeseP
        ' and SpeseD are not changed here.
        sql = "UPDATE ProgettiTransfers set Spese1=0 where Spese1 is null"
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and IdProgetto = " & C_Progetto
        End If
        cn.Execute(sql)
        sql = "UPDATE ProgettiTransfers set Spese2=0 where Spese2 is null"
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and IdProgetto = " & C_Progetto
        End If
        cn.Execute(sql)
        sql = "UPDATE ProgettiTransfers set Spese3=0 where Spese3 is null"
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and IdProgetto = " & C_Progetto
        End If
        cn.Execute(sql)
        sql = "UPDATE ProgettiTransfers set Spese4=0 where Spese4 is null"
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and IdProgetto = " & C_Progetto
        End If
        cn.Execute(sql)
        sql = "UPDATE ProgettiTransfers set Spese5=0 where Spese5 is null"
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and IdProgetto = " & C_Progetto
        End If
        cn.Execute(sql)
        sql = "UPDATE ProgettiTransfers set Spese6=0 where Spese6 is null"
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and IdProgetto = " & C_Progetto
        End If
        cn.Execute(sql)
        sql = "UPDATE ProgettiTransfers set Spese7=0 where Spese7 is null"
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and IdProgetto = " & C_Progetto
        End If
        cn.Execute(sql)
        sql = "UPDATE ProgettiTransfers set Spese8=0 where Spese8 is null"
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and IdProgetto = " & C_Progetto
        End If
        cn.Execute(sql)
        sql = "UPDATE ProgettiTransfers set Spese9=0 where Spese9 is null"
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and IdProgetto = " & C_Progetto
        End If
        cn.Execute(sql)
        sql = "UPDATE ProgettiTransfers set Spese10=0 where Spese10 is null"
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and IdProgetto = " & C_Progetto
        End If
        cn.Execute(sql)
        sql = "UPDATE ProgettiTransfers set Spese11=0 where Spese11 is null"
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and IdProgetto = " & C_Progetto
        End If
        cn.Execute(sql)
        sql = "UPDATE ProgettiTransfers set Spese12=0 where Spese12 is null"
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and IdProgetto = " & C_Progetto
        End If
        cn.Execute(sql)

        ' The twelve statements fill the trailing run of zero Mese months from the matching Spese
        ' month. For example, with Mese5 = 40 and every other Mese at 0, months 1 to 5 fail their
        ' tests because the sum includes Mese5, and months 6 to 12 receive Spese6 to Spese12.
        sql = "UPDATE ProgettiTransfers "
        sql += vbCrLf & "  SET Mese1 =  Spese1 "
        sql += vbCrLf & " WHERE "
        ' The test is a sum, so a NULL Mese makes the whole sum NULL and the row is skipped.
        ' Offsetting values such as Mese3 = 50 and Mese4 = -50 also add to 0 and count as empty.
        sql += vbCrLf & " Mese1+Mese2+Mese3+Mese4+mese5+Mese6+Mese7+mese8+Mese9+Mese10+Mese11+Mese12 = 0"
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and IdProgetto = " & C_Progetto
        End If
        cn.Execute(sql)

        ' The Mese2 test leaves out Mese1, so a value just copied into Mese1 does not block it.
        ' Running the months in order from 1 to 12 is what lets a whole trailing run fill in a
        ' single pass.
        sql = "UPDATE ProgettiTransfers  "
        sql += vbCrLf & "  SET Mese2 =  Spese2 "
        sql += vbCrLf & " WHERE "
        sql += vbCrLf & " Mese2+Mese3+Mese4+mese5+Mese6+Mese7+mese8+Mese9+Mese10+Mese11+Mese12 = 0"
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and IdProgetto = " & C_Progetto
        End If
        cn.Execute(sql)

        sql = "UPDATE ProgettiTransfers  "
        sql += vbCrLf & "  SET Mese3 =  Spese3 "
        sql += vbCrLf & " WHERE "
        sql += vbCrLf & " Mese3+Mese4+mese5+Mese6+Mese7+mese8+Mese9+Mese10+Mese11+Mese12 = 0"
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and IdProgetto = " & C_Progetto
        End If
        cn.Execute(sql)

        sql = "UPDATE ProgettiTransfers  "
        sql += vbCrLf & "  SET Mese4 =  Spese4 "
        sql += vbCrLf & " WHERE "
        sql += vbCrLf & " Mese4+mese5+Mese6+Mese7+mese8+Mese9+Mese10+Mese11+Mese12 = 0"
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and IdProgetto = " & C_Progetto
        End If
        cn.Execute(sql)

        sql = "UPDATE ProgettiTransfers  "
        sql += vbCrLf & "  SET Mese5 =  Spese5 "
        sql += vbCrLf & " WHERE "
        sql += vbCrLf & " Mese5+Mese6+Mese7+mese8+Mese9+Mese10+Mese11+Mese12 = 0"
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and IdProgetto = " & C_Progetto
        End If
        cn.Execute(sql)

        sql = "UPDATE ProgettiTransfers  "
        sql += vbCrLf & "  SET Mese6 =  Spese6 "
        sql += vbCrLf & " WHERE "
        sql += vbCrLf & " Mese6+Mese7+mese8+Mese9+Mese10+Mese11+Mese12 = 0"
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and IdProgetto = " & C_Progetto
        End If
        cn.Execute(sql)

        sql = "UPDATE ProgettiTransfers  "
        sql += vbCrLf & "  SET Mese7 =  Spese7 "
        sql += vbCrLf & " WHERE "
        sql += vbCrLf & " Mese7+mese8+Mese9+Mese10+Mese11+Mese12 = 0"
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and IdProgetto = " & C_Progetto
        End If
        cn.Execute(sql)

        sql = "UPDATE ProgettiTransfers  "
        sql += vbCrLf & "  SET Mese8 =  Spese8 "
        sql += vbCrLf & " WHERE "
        sql += vbCrLf & " Mese8+Mese9+Mese10+Mese11+Mese12 = 0"
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and IdProgetto = " & C_Progetto
        End If
        cn.Execute(sql)

        sql = "UPDATE ProgettiTransfers  "
        sql += vbCrLf & "  SET Mese9 =  Spese9 "
        sql += vbCrLf & " WHERE "
        sql += vbCrLf & " Mese9+Mese10+Mese11+Mese12 = 0"
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and IdProgetto = " & C_Progetto
        End If
        cn.Execute(sql)

        sql = "UPDATE ProgettiTransfers  "
        sql += vbCrLf & "  SET Mese10 =  Spese10 "
        sql += vbCrLf & " WHERE "
        sql += vbCrLf & " Mese10+Mese11+Mese12 = 0"
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and IdProgetto = " & C_Progetto
        End If
        cn.Execute(sql)

        sql = "UPDATE ProgettiTransfers  "
        sql += vbCrLf & "  SET Mese11 =  Spese11 "
        sql += vbCrLf & " WHERE "
        sql += vbCrLf & " Mese11+Mese12 = 0"
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and IdProgetto = " & C_Progetto
        End If
        cn.Execute(sql)

        ' The last month checks only itself, so Mese12 is filled whenever it is 0.
        sql = "UPDATE ProgettiTransfers  "
        sql += vbCrLf & "  SET Mese12 =  Spese12 "
        sql += vbCrLf & " WHERE "
        sql += vbCrLf & " Mese12 = 0"
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and IdProgetto = " & C_Progetto
        End If
        cn.Execute(sql)

        ' Stops normal flow before L0. Reaching Resume Next without an active error would raise a
        ' new error.
        Exit Sub
' Reached only through On Error. The sql variable still holds the text of the last statement built
' before the failure.
L0:
        ' For a failing Execute or Open, the log receives exactly the failing statement. For an
        ' error on any other line, it receives whatever statement was built last.
        SalvaInTxtComando(sql)
        ' Execution continues with the statement after the one that failed. For example, a failed
        ' Spese5 UPDATE is logged and the Spese6 UPDATE still runs, and a failed Open resumes at
        ' the state check, which exits.
        Resume Next

    End Sub

End Module
