' Rebuilds three database views that list transaction-and-site pairs from PartitaDoppia meeting
' all of these: dated after the balance date, Idvaluta above 1001, touching a given set of
' accounts and also an account whose group starts with 'C.IV', and having no matching row in
' Transfershq. Each procedure drops its view, builds the CREATE text in the shared sql variable
' and runs it on cn. The three differ only in which account ids the first EXISTS checks. None
' depends on another, so they can run in any order.
Partial Module CreaViewes_14
    Public Sub CercaErroriTransfers1()


        ' Resume Next stays active for the CREATE as well, so a failed CREATE here leaves no view
        ' and reports nothing.
        On Error Resume Next

        ' The view is dropped first because CREATE VIEW fails if the name already exists; any
        ' error from dropping a missing view is ignored.
        sql = "DROP VIEW Pd_FindErrTransf1  "
        cn.Execute(sql)
        sql = "CREATE view Pd_FindErrTransf1 AS ( "
        sql = sql & vbCrLf & " SELECT "
        ' There is no DISTINCT, so a pair repeats once per matching ledger line. For example, a
        ' transaction with three lines at one site yields three identical rows.
        sql = sql & vbCrLf & "  P.NumeroTransazione,"
        sql = sql & vbCrLf & "  P.IdSede "
        sql = sql & vbCrLf & "  FROM  PartitaDoppia AS P"
        sql = sql & vbCrLf & "  WHERE"
        ' The comparison is strictly greater, so transactions dated exactly on the balance date
        ' are left out.
        sql = sql & vbCrLf & "  ((P.DataTransazione > " & StringaData(F_DataBilancio) & ")"
        sql = sql & vbCrLf & "  AND   (P.Idvaluta > 1001)"
        sql = sql & vbCrLf & "  )"
        sql = sql & vbCrLf & "  AND "
        ' Each subquery matches on both NumeroTransazione and IdSede, so the same number under
        ' another site does not satisfy it.
        sql = sql & vbCrLf & "    EXISTS"
        sql = sql & vbCrLf & "      (SELECT NumeroTransazione"
        sql = sql & vbCrLf & "           FROM  partitadoppia AS B1"
        sql = sql & vbCrLf & "           WHERE (NumeroTransazione = P.NumeroTransazione)"
        sql = sql & vbCrLf & "           AND (IdSede = P.IdSede) "
        ' The account id is joined into the SQL text when the view is created, so the view keeps
        ' that fixed value until this procedure runs again.
        sql = sql & vbCrLf & "           AND  (IDConto = " & F_ContoTransfers() & ")) "
        sql = sql & vbCrLf & "    AND EXISTS"
        sql = sql & vbCrLf & "               (SELECT NumeroTransazione"
        sql = sql & vbCrLf & "                  FROM  partitadoppia AS B2"
        sql = sql & vbCrLf & "                  INNER JOIN Conti C on C.IdConto = B2.idconto"
        sql = sql & vbCrLf & "                  WHERE (NumeroTransazione = P.NumeroTransazione)"
        sql = sql & vbCrLf & "                  AND (B2.IdSede = P.IdSede) "
        sql = sql & vbCrLf & "                  AND (C.IdGruppi like 'C.IV%') ) "
        ' Transfershq holds the site in IdSede1. Pairs with no row there are the ones reported.
        sql = sql & vbCrLf & "   And  Not EXISTS"
        sql = sql & vbCrLf & "                  (Select NumeroTransazione"
        sql = sql & vbCrLf & "                      FROM       Transfershq As T"
        sql = sql & vbCrLf & "                      WHERE        (NumeroTransazione = P.NumeroTransazione) And (IdSede1 = P.IdSede))"
        ' Closes the parenthesis opened after AS.
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)


    End Sub
    Public Sub CercaErroriTransfers2()


        On Error Resume Next
        sql = "DROP VIEW Pd_FindErrTransf2  "
        cn.Execute(sql)
        ' From here on, errors go to L0, so a failed CREATE is shown instead of silently lost.
        On Error GoTo L0
        sql = "CREATE VIEW Pd_FindErrTransf2 AS ( "
        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & "  P.NumeroTransazione,"
        sql = sql & vbCrLf & "  P.IdSede "
        sql = sql & vbCrLf & "  FROM  PartitaDoppia AS P"
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & "  ((P.DataTransazione > " & StringaData(F_DataBilancio) & ")"
        sql = sql & vbCrLf & "  AND   (P.Idvaluta > 1001)  )"
        sql = sql & vbCrLf & "   AND "
        sql = sql & vbCrLf & "     EXISTS"
        sql = sql & vbCrLf & "      (SELECT        NumeroTransazione"
        sql = sql & vbCrLf & "           FROM  partitadoppia AS B1"
        sql = sql & vbCrLf & "           WHERE (NumeroTransazione = P.NumeroTransazione)"
        sql = sql & vbCrLf & "           AND (IdSede = P.IdSede) "
        sql = sql & vbCrLf & "           AND  ((IDConto = " & F_ProgettiDebiti_V_Ong() & ")  "
        ' A match on either of the two accounts is enough.
        sql = sql & vbCrLf & "              OR (IDConto = " & F_ProgettiCreditiOng() & ") )) "
        sql = sql & vbCrLf & "       AND EXISTS"
        sql = sql & vbCrLf & "            (SELECT        NumeroTransazione"
        sql = sql & vbCrLf & "              FROM  partitadoppia AS B2"
        sql = sql & vbCrLf & "              INNER JOIN Conti C on C.IdConto = B2.idconto"
        sql = sql & vbCrLf & "              WHERE (NumeroTransazione = P.NumeroTransazione)"
        sql = sql & vbCrLf & "              AND (B2.IdSede = P.IdSede) "
        sql = sql & vbCrLf & "              AND (C.IdGruppi like 'C.IV%') ) "
        sql = sql & vbCrLf & "    And  Not EXISTS"
        sql = sql & vbCrLf & "                   (Select NumeroTransazione"
        sql = sql & vbCrLf & "                       FROM       Transfershq As T"
        sql = sql & vbCrLf & "                       WHERE        (NumeroTransazione = P.NumeroTransazione) And (IdSede1 = P.IdSede))"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)
        Exit Sub
L0:
        ' Shows the error and saves the failing sql text through SalvaInTxtComando. Resume Next
        ' then continues after cn.Execute, at Exit Sub.
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next


    End Sub
    Public Sub CercaErroriTransfers3()


        On Error Resume Next
        sql = "DROP VIEW Pd_FindErrTransf3  "
        cn.Execute(sql)
        On Error GoTo L0
        sql = "CREATE VIEW Pd_FindErrTransf3 AS ( "
        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & "  P.NumeroTransazione,"
        sql = sql & vbCrLf & "  P.IdSede "
        sql = sql & vbCrLf & "  FROM  PartitaDoppia AS P"
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & "  ((P.DataTransazione > " & StringaData(F_DataBilancio) & ")"
        sql = sql & vbCrLf & "  AND   (P.Idvaluta > 1001)  )"
        sql = sql & vbCrLf & "  AND "
        sql = sql & vbCrLf & "    EXISTS"
        sql = sql & vbCrLf & "     (SELECT        NumeroTransazione"
        sql = sql & vbCrLf & "          FROM  partitadoppia AS B1"
        sql = sql & vbCrLf & "          WHERE (NumeroTransazione = P.NumeroTransazione)"
        sql = sql & vbCrLf & "          AND (IdSede = P.IdSede) "
        ' Any one of these four account ids satisfies this test.
        sql = sql & vbCrLf & "          AND  ((IDConto = " & Id_ContoIntroiti() & ")  "
        sql = sql & vbCrLf & "             OR (IDConto = " & F_DareIntroitiDonor() & ") "
        sql = sql & vbCrLf & "             OR (IDConto = " & F_AvereIntroitiLocoDonor() & ") "
        sql = sql & vbCrLf & "             OR (IDConto = " & F_AvereIntroitiDonor() & "))) "
        sql = sql & vbCrLf & "    AND EXISTS"
        sql = sql & vbCrLf & "               (SELECT NumeroTransazione"
        sql = sql & vbCrLf & "                  FROM  partitadoppia AS B2"
        sql = sql & vbCrLf & "                  INNER JOIN Conti C on C.IdConto = B2.idconto"
        sql = sql & vbCrLf & "                  WHERE (NumeroTransazione = P.NumeroTransazione)"
        sql = sql & vbCrLf & "                  AND (B2.IdSede = P.IdSede) "
        sql = sql & vbCrLf & "                  AND (C.IdGruppi like 'C.IV%') ) "
        sql = sql & vbCrLf & "   And  Not EXISTS"
        sql = sql & vbCrLf & "                  (Select NumeroTransazione"
        sql = sql & vbCrLf & "                      FROM       Transfershq As T"
        sql = sql & vbCrLf & "                      WHERE        (NumeroTransazione = P.NumeroTransazione) And (IdSede1 = P.IdSede))"
        sql = sql & vbCrLf & ")"

        cn.Execute(sql)
        Exit Sub
L0:
        ' Same handling as in CercaErroriTransfers2: the message is shown, the command text is
        ' saved, and the procedure ends.
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next


    End Sub
End Module
