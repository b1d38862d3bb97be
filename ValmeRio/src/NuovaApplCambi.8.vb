' Recomputes exchange rates for a project's currency periods from its ledger and stores them,
' using SQL UPDATE statements built in the shared sql string and run on cn. CalcolaCambiMPXls
' works on the Cambi table and overwrites Tasso with each non-zero computed rate.
' CalcolaCambiDirettiDiretti runs the same calculation on CambiDiretti, then moves period start
' dates and fills only empty rates. Both read the ledger table named by the module-level
' NomeContabilità, and when S_Unione is set they append the Stringa_Unione texts to the project
' filters. The statements run in order, and a failure shows its message before execution resumes
' with the next statement.
Partial Module NuovaApplCambi

    Public Sub CalcolaCambiMPXls(C_Progetto As Double, DataInizio As String, DataFine As String, Option5 As Boolean)
        ' When IsNt holds for NomeContabilità, the ledger table defaults to PartitaDoppia. The
        ' assignment stays in the shared variable for later calls, and the name is spliced into
        ' every FROM clause below.
        If IsNt(NomeContabilità) Then
            NomeContabilità = "PartitaDoppia"
        End If
        sql = "  UPDATE Cambi  Set TassoCalcolato=("
        sql = sql + vbCrLf + "  SELECT"
        ' The rate is net local amount over net euro amount. For example, deposits of 1100 in the
        ' currency that were worth 1000 euro give 1.1. A zero euro net gives 0, and a period with
        ' no matching rows gives NULL because SUM over no rows is NULL.
        sql = sql + vbCrLf + "  CASE WHEN SUM(EuroDepositi - EuroPrelievi)  =0 THEN 0 ELSE SUM(ImportoDepositi  - ImportoPrelievi)/SUM(EuroDepositi - EuroPrelievi) END AS NetTransferred"
        sql = sql + vbCrLf + "  From "
        sql = sql + vbCrLf + "  " & NomeContabilità & " AS PD "
        sql = sql + vbCrLf + "  inner join conti on conti.idconto=PD.idconto"
        sql = sql + vbCrLf + "  INNER JOIN  progetti As PR On   PR.ID =PD.idprogettorendiconto"
        sql = sql + vbCrLf + "  WHERE"
        ' This is a correlated subquery, so each Cambi row gets a rate from its own project,
        ' currency and Inizio/Fine window.
        sql = sql + vbCrLf + "  (idprogettorendiconto = Cambi.idprogetto)"
        sql = sql + vbCrLf + "  AND  (idValuta =Cambi.idValuta  ) "
        sql = sql + vbCrLf + "  AND (conti.IdMastro = 3) AND (conti.idgruppi LIKE N'C.IV%')"
        sql = sql + vbCrLf + "  AND ("
        ' Rows dated before the period start always count. Rows inside the window count only if
        ' their transaction, matched on NumeroTransazione and idsede, also posts to one of the
        ' accounts listed below.
        sql = sql + vbCrLf + "          ( DataReport < Cambi.Inizio)"
        sql = sql + vbCrLf + "      OR"
        sql = sql + vbCrLf + "          (( DataReport between Cambi.Inizio and Cambi.Fine)"
        sql = sql + vbCrLf + "          AND (EXISTS"

        sql = sql & vbCrLf & "              (SELECT NumeroTransazione FROM  " & NomeContabilità & " AS BB "
        sql = sql + vbCrLf + "                WHERE"
        sql = sql + vbCrLf + "                (BB.NumeroTransazione = PD.NumeroTransazione"
        sql = sql + vbCrLf + "                    and BB.idsede = PD.idsede)"


        sql = sql & vbCrLf & "                AND ( BB.idconto = " & F_ContoTransfers()
        sql = sql & vbCrLf & "                       OR BB.idconto = " & F_ContoInvii()
        sql = sql & vbCrLf & "                       OR BB.idconto = " & F_DareIntroitiDonor()
        sql = sql & vbCrLf & "                       OR BB.idconto = " & F_DareIntroitiDonor()
        sql = sql & vbCrLf & "                       OR BB.idconto = " & F_ProgettiDebiti_V_Ong()
        sql = sql & vbCrLf & "                       OR BB.idconto = " & Id_ContoIntroiti() & " )"

        sql = sql + vbCrLf + "        )))  "
        sql = sql + vbCrLf + " )"
        ' This NOT EXISTS sits outside the date OR. Any transaction that touches the opening or
        ' closing account is dropped, whatever its date.
        sql = sql + vbCrLf + "   and (NOT EXISTS"

        sql = sql & vbCrLf & "            (SELECT idconto FROM  " & NomeContabilità & " AS B "
        sql = sql + vbCrLf + "                               WHERE"
        sql = sql + vbCrLf + "                              (B.NumeroTransazione = PD.NumeroTransazione"
        sql = sql + vbCrLf + "                              and B.idsede = PD.idsede)"

        sql = sql + vbCrLf + "                              and ("
        sql = sql & vbCrLf & "                              b.idconto = " & Id_contoApertura()
        sql = sql + vbCrLf + "                              or"
        sql = sql & vbCrLf & "                              b.idconto = " & Id_contoChiusuraP()
        sql = sql + vbCrLf + "                                  ) "
        sql = sql + vbCrLf + "        ))  "
        sql = sql + vbCrLf + " )"
        ' C_Progetto is concatenated straight into the text, and Stringa_UnioneIDProg is appended
        ' inside the same parentheses to widen the project filter.
        sql = sql & vbCrLf & " WHERE (idprogetto = " & C_Progetto
        If S_Unione Then
            sql = sql & Stringa_UnioneIDProg
        End If
        sql = sql + vbCrLf + ")"
        ' The error handler is armed only after the text is built, so it covers the Execute calls.
        On Error GoTo err_

        cn.Execute(sql)
        ' The second statement runs only after TassoCalcolato has been refreshed. It copies the
        ' computed rate into Tasso.
        sql = "  UPDATE CAMBI Set Tasso=TassoCalcolato"
        sql = sql & vbCrLf & " WHERE (idprogetto = " & C_Progetto
        If S_Unione Then
            sql = sql & Stringa_UnioneIDProg
        End If
        sql = sql + vbCrLf + ")"
        ' NULL or zero computed rates are skipped, so those periods keep their previous Tasso.
        sql = sql + vbCrLf + " AND NOT (TassoCalcolato IS NULL OR TassoCalcolato =0)"
        cn.Execute(sql)



        Exit Sub
err_:
        ' Resume Next continues after the failed statement. A failure in the first UPDATE
        ' therefore still lets the copy into Tasso run, using whatever TassoCalcolato holds.
        MsgBox(Err.Description)
        Resume Next
    End Sub
    Public Sub CalcolaCambiDirettiDiretti(C_Progetto As Double, Option5 As Boolean)
        If IsNt(NomeContabilità) Then
            NomeContabilità = "Partitadoppia"
        End If
        sql = "  UPDATE CambiDiretti  Set TassoCalcolato=("
        sql = sql + vbCrLf + "  SELECT"
        ' The calculation and filters are the same as in CalcolaCambiMPXls, with each Cambi
        ' reference replaced by CambiDiretti.
        sql = sql + vbCrLf + "  CASE WHEN SUM(EuroDepositi - EuroPrelievi)  =0 THEN 0 ELSE SUM(ImportoDepositi  - ImportoPrelievi)/SUM(EuroDepositi - EuroPrelievi) END AS NetTransferred"
        sql = sql + vbCrLf + "  From "
        sql = sql + vbCrLf + "  " & NomeContabilità & " AS PD "
        sql = sql + vbCrLf + "  inner join conti on conti.idconto=PD.idconto"
        sql = sql + vbCrLf + "  INNER JOIN  progetti As PR On   PR.ID =PD.idprogettorendiconto"
        sql = sql + vbCrLf + "  WHERE"
        sql = sql + vbCrLf + "  (idprogettorendiconto = CambiDiretti.idprogetto)"
        sql = sql + vbCrLf + "  AND  (idValuta =CambiDiretti.idValuta  ) "
        sql = sql + vbCrLf + "  AND (conti.IdMastro = 3) AND (conti.idgruppi LIKE N'C.IV%')"
        sql = sql + vbCrLf + "  AND ("
        sql = sql + vbCrLf + "          ( DataReport < CambiDiretti.Inizio)"
        sql = sql + vbCrLf + "      OR"
        sql = sql + vbCrLf + "          (( DataReport between CambiDiretti.Inizio and CambiDiretti.Fine)"
        sql = sql + vbCrLf + "          AND (EXISTS"

        sql = sql & vbCrLf & "              (SELECT NumeroTransazione FROM  " & NomeContabilità & " AS BB "
        sql = sql + vbCrLf + "                WHERE"
        sql = sql + vbCrLf + "                (BB.NumeroTransazione = PD.NumeroTransazione"
        sql = sql + vbCrLf + "                    and BB.idsede = PD.idsede)"


        sql = sql & vbCrLf & "                AND ( BB.idconto = " & F_ContoTransfers()
        sql = sql & vbCrLf & "                       OR BB.idconto = " & F_ContoInvii()
        sql = sql & vbCrLf & "                       OR BB.idconto = " & F_DareIntroitiDonor()
        sql = sql & vbCrLf & "                       OR BB.idconto = " & F_DareIntroitiDonor()
        sql = sql & vbCrLf & "                       OR BB.idconto = " & F_ProgettiDebiti_V_Ong()
        sql = sql & vbCrLf & "                       OR BB.idconto = " & Id_ContoIntroiti() & " )"

        sql = sql + vbCrLf + "        )))  "
        sql = sql + vbCrLf + " )"
        sql = sql + vbCrLf + "   and (NOT EXISTS"

        sql = sql & vbCrLf & "            (SELECT idconto FROM  " & NomeContabilità & " AS B "
        sql = sql + vbCrLf + "                               WHERE"
        sql = sql + vbCrLf + "                              (B.NumeroTransazione = PD.NumeroTransazione"
        sql = sql + vbCrLf + "                              and B.idsede = PD.idsede)"

        sql = sql + vbCrLf + "                              and ("
        sql = sql & vbCrLf & "                              b.idconto = " & Id_contoApertura()
        sql = sql + vbCrLf + "                              or"
        sql = sql & vbCrLf & "                              b.idconto = " & Id_contoChiusuraP()
        sql = sql + vbCrLf + "                                  ) "
        sql = sql + vbCrLf + "        ))  "
        sql = sql + vbCrLf + " )"
        sql = sql & vbCrLf & " WHERE (idprogetto = " & C_Progetto
        If S_Unione Then
            sql = sql & Stringa_UnioneIDProg
        End If
        sql = sql + vbCrLf + ")"
        On Error GoTo err_

        ' The rate is computed before the start-date updates below, so it uses the Inizio values
        ' the rows had on entry.
        cn.Execute(sql)

        ' This fills empty Inizio values with the earliest IdDatestart of the project, or of the
        ' projects added by Stringa_UnioneID. It must run before the next step, because MIN
        ' ignores NULLs and an empty start could not be found as the earliest.
        sql = " UPDATE   CambiDiretti"
        sql = sql + vbCrLf + " SET Inizio = "
        sql = sql + vbCrLf + " (Select Min(IdDatestart) from Progetti  "
        sql = sql & vbCrLf & "          WHERE  (id = " & C_Progetto
        If S_Unione Then
            sql = sql & Stringa_UnioneID
        End If
        sql = sql + vbCrLf + ") )"
        sql = sql + vbCrLf + " Where inizio IS NULL "
        sql = sql & vbCrLf & " AND (idprogetto = " & C_Progetto
        If S_Unione Then
            sql = sql & Stringa_UnioneIDProg
        End If
        sql = sql + vbCrLf + ")"
        cn.Execute(sql)

        sql = " UPDATE      cambiDiretti "
        sql = sql + vbCrLf + " SET INIzio = "
        ' The earliest DataTransazione in the ledger for the project, with Stringa_Unione
        ' appended, becomes the new start date.
        sql = sql & vbCrLf & " (Select Min(DataTransazione) from " & NomeContabilità & "  "
        sql = sql & vbCrLf & "  WHERE  (idprogettorendiconto = " & C_Progetto
        If S_Unione Then
            sql = sql & Stringa_Unione
        End If
        sql = sql + vbCrLf + ")"

        sql = sql + vbCrLf + " ) "

        ' Only the row or rows holding the minimum Inizio for their project and currency are
        ' moved. Inside the subquery, unqualified columns refer to alias C.
        sql = sql + vbCrLf + " Where inizio = (Select Min(inizio) from cambiDiretti C where idprogetto=cambiDiretti.idprogetto And idValuta = cambiDiretti.idValuta) "
        sql = sql & vbCrLf & " AND (idprogetto = " & C_Progetto
        If S_Unione Then
            sql = sql & Stringa_UnioneIDProg
        End If
        sql = sql + vbCrLf + ")"
        cn.Execute(sql)


        ' Unlike CalcolaCambiMPXls, this copy leaves any existing non-zero Tasso untouched and
        ' fills only rates that are NULL or 0.
        sql = "  UPDATE CambiDiretti  Set Tasso=TassoCalcolato"
        sql = sql & vbCrLf & " WHERE (idprogetto = " & C_Progetto
        If S_Unione Then
            sql = sql & Stringa_UnioneIDProg
        End If
        sql = sql + vbCrLf + ")"
        sql = sql + vbCrLf + " AND NOT (TassoCalcolato IS NULL OR TassoCalcolato =0)"
        sql = sql + vbCrLf + " AND  (Tasso  IS NULL OR Tasso =0)"
        cn.Execute(sql)

        Exit Sub
err_:
        MsgBox(Err.Description)
        ' sql still holds the statement that failed, so that statement's text is what gets passed
        ' to SalvaInTxtComando before Resume Next continues.
        SalvaInTxtComando(sql)

        Resume Next
    End Sub

End Module
