' Recalculates two derived amounts in the previsionaleanno table, SpeseD and Successivo, for one
' proposal or for every row, through a fixed series of UPDATE statements sent with cn.Execute.
' SpeseD is Budget minus SpeseP minus the twelve Spese columns, and Successivo is Budget minus
' Precedente minus the twelve Mese columns; each is a running subtraction that has to start from
' its reset statement. A year boundary, taken from today or from Id_DataBilancio depending on
' PChiusi, splits the rows: rows at or after it keep the computed Successivo, and earlier rows get
' Successivo copied from SpeseD. NULL results are set to zero, rows with IdRisorsa 1 in the year
' of their project's IdDateProroga get Successivo 0, and any failing statement is passed to
' SalvaInTxtComando and rethrown.
Partial Module UpdatePrevisionali

    ''' <summary>
    ''' C_Progetto selects the proposal: when IsNt(C_Progetto) is False each statement gets an
    ''' idProposta condition, otherwise it runs over the whole table. PChiusi picks the year
    ''' boundary: True uses the current calendar year, False uses the year of Id_DataBilancio. Each
    ''' statement is built in sql and run at once, so the order of the calls is the calculation
    ''' itself.
    ''' </summary>
    Public Sub Update_SuccessiviOpenY(ByVal C_Progetto As Double, ByVal PChiusi As Boolean)
        'assegno allo speseD il valore delle spese preventivato
        'bisogna scorrere tutti i mesi
        On Error GoTo SICVAATANICULOVOI
        'aggiorno con il preventivato tutti gli speseD
        sql = "Update previsionaleanno Set SpeseD = Budget -SpeseP "
        ' Without a proposal the UPDATE has no WHERE at all, so it rewrites SpeseD on every row of
        ' every year; this first pass has no year condition either.
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & "  WHERE  idProposta = " & C_Progetto
        End If

        ' If this or any later Execute fails, On Error sends control to the label at the end with
        ' sql still holding the statement that failed.
        cn.Execute(sql)

        ' Each month is subtracted in its own statement, and SQL arithmetic gives NULL when any
        ' operand is NULL, so one NULL in Budget, SpeseP or any Spese column leaves SpeseD NULL
        ' for that row from then on.
        sql = "Update previsionaleanno Set SpeseD = SpeseD -Spese1  "
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & "  WHERE  idProposta = " & C_Progetto
        End If
        cn.Execute(sql)

        sql = "Update previsionaleanno Set SpeseD = SpeseD -Spese2  "
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & "  WHERE  idProposta = " & C_Progetto
        End If
        cn.Execute(sql)

        sql = "Update previsionaleanno Set SpeseD = SpeseD -Spese3  "
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & "  WHERE  idProposta = " & C_Progetto
        End If
        cn.Execute(sql)

        sql = "Update previsionaleanno Set SpeseD = SpeseD -Spese4  "
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & "  WHERE  idProposta = " & C_Progetto
        End If
        cn.Execute(sql)

        sql = "Update previsionaleanno Set SpeseD = SpeseD -Spese5  "
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & "  WHERE  idProposta = " & C_Progetto
        End If
        cn.Execute(sql)

        sql = "Update previsionaleanno Set SpeseD = SpeseD -Spese6  "
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & "  WHERE  idProposta = " & C_Progetto
        End If
        cn.Execute(sql)

        sql = "Update previsionaleanno Set SpeseD = SpeseD -Spese7  "
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & "  WHERE  idProposta = " & C_Progetto
        End If
        cn.Execute(sql)

        sql = "Update previsionaleanno Set SpeseD = SpeseD -Spese8  "
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & "  WHERE  idProposta = " & C_Progetto
        End If
        cn.Execute(sql)

        sql = "Update previsionaleanno Set SpeseD = SpeseD -Spese9  "
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & "  WHERE  idProposta = " & C_Progetto
        End If
        cn.Execute(sql)

        sql = "Update previsionaleanno Set SpeseD = SpeseD -Spese10  "
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & "  WHERE  idProposta = " & C_Progetto
        End If
        cn.Execute(sql)

        sql = "Update previsionaleanno Set SpeseD = SpeseD -Spese11  "
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & "  WHERE  idProposta = " & C_Progetto
        End If
        cn.Execute(sql)
        sql = "Update previsionaleanno Set SpeseD = SpeseD -Spese12  "

        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & "  WHERE  idProposta = " & C_Progetto
        End If
        cn.Execute(sql)

        'sistemo quelli a null
        sql = "Update previsionaleanno Set SpeseD = 0   WHERE SpeseD IS NULL"
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & "  AND  idProposta = " & C_Progetto
        End If
        cn.Execute(sql)

        'FINE PRIMA PARTE SIAMO NEL PRIMO BLOCCO
        'SIAMO NEL secondo blocco 
        'QUI devo fare i bilanci    SON CAMBIATI I CRITERI
        'BUDGET - PRECEDENTE= SUCCESSIVO
        'SUCCESSIVO - MESE1 = SUCCESSIVO
        sql = "Update previsionaleanno Set Successivo = Budget -Precedente "
        ' The boundary decides which years are recalculated: with PChiusi True and today in year
        ' Y, rows with ANNO Y and later are included; with PChiusi False and Id_DataBilancio in
        ' year B, only rows with ANNO after B. The later copy into Successivo uses the exact
        ' complement, so the two steps never touch the same row.
        If PChiusi = True Then
            sql = sql & vbCrLf & " WHERE (ANNO >=" & Year(Today) & ")"
        Else
            sql = sql & vbCrLf & " WHERE ANNO > " & Year(Id_DataBilancio)
        End If
        If IsNt(C_Progetto) = False Then
            ' The project condition is appended with AND because the year condition above always
            ' supplies the WHERE.
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "Update previsionaleanno Set Successivo = Successivo -Mese1  "
        If PChiusi = True Then
            sql = sql & vbCrLf & " WHERE (ANNO >=" & Year(Today) & ")"
        Else
            sql = sql & vbCrLf & " WHERE ANNO > " & Year(Id_DataBilancio)
        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)
        'Successivo - MESE2 = SUCCESSIVO
        'e cosi via
        sql = "Update previsionaleanno Set Successivo = Successivo -Mese2  "
        If PChiusi = True Then
            sql = sql & vbCrLf & " WHERE (ANNO >=" & Year(Today) & ")"
        Else
            sql = sql & vbCrLf & " WHERE ANNO > " & Year(Id_DataBilancio)
        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "Update previsionaleanno Set Successivo = Successivo -Mese3  "
        If PChiusi = True Then
            sql = sql & vbCrLf & " WHERE (ANNO >=" & Year(Today) & ")"
        Else
            sql = sql & vbCrLf & " WHERE ANNO > " & Year(Id_DataBilancio)
        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "Update previsionaleanno Set Successivo = Successivo -Mese4  "
        If PChiusi = True Then
            sql = sql & vbCrLf & " WHERE (ANNO >=" & Year(Today) & ")"
        Else
            sql = sql & vbCrLf & " WHERE ANNO > " & Year(Id_DataBilancio)
        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "Update previsionaleanno Set Successivo = Successivo -Mese5  "
        If PChiusi = True Then
            sql = sql & vbCrLf & " WHERE (ANNO >=" & Year(Today) & ")"
        Else
            sql = sql & vbCrLf & " WHERE ANNO > " & Year(Id_DataBilancio)
        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "Update previsionaleanno Set Successivo = Successivo -Mese6  "
        If PChiusi = True Then
            sql = sql & vbCrLf & " WHERE (ANNO >=" & Year(Today) & ")"
        Else
            sql = sql & vbCrLf & " WHERE ANNO > " & Year(Id_DataBilancio)
        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "Update previsionaleanno Set Successivo = Successivo -Mese7  "
        If PChiusi = True Then
            sql = sql & vbCrLf & " WHERE (ANNO >=" & Year(Today) & ")"
        Else
            sql = sql & vbCrLf & " WHERE ANNO > " & Year(Id_DataBilancio)
        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "Update previsionaleanno Set Successivo = Successivo -Mese8  "
        If PChiusi = True Then
            sql = sql & vbCrLf & " WHERE (ANNO >=" & Year(Today) & ")"
        Else
            sql = sql & vbCrLf & " WHERE ANNO > " & Year(Id_DataBilancio)
        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "Update previsionaleanno Set Successivo = Successivo -Mese9  "
        If PChiusi = True Then
            sql = sql & vbCrLf & " WHERE (ANNO >=" & Year(Today) & ")"
        Else
            sql = sql & vbCrLf & " WHERE ANNO > " & Year(Id_DataBilancio)
        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "Update previsionaleanno Set Successivo = Successivo -Mese10  "
        If PChiusi = True Then
            sql = sql & vbCrLf & " WHERE (ANNO >=" & Year(Today) & ")"
        Else
            sql = sql & vbCrLf & " WHERE ANNO > " & Year(Id_DataBilancio)
        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "Update previsionaleanno Set Successivo = Successivo -Mese11  "
        If PChiusi = True Then
            sql = sql & vbCrLf & " WHERE (ANNO >=" & Year(Today) & ")"
        Else
            sql = sql & vbCrLf & " WHERE ANNO > " & Year(Id_DataBilancio)
        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "Update previsionaleanno Set Successivo = Successivo -Mese12  "
        If PChiusi = True Then
            sql = sql & vbCrLf & " WHERE (ANNO >=" & Year(Today) & ")"
        Else
            sql = sql & vbCrLf & " WHERE ANNO > " & Year(Id_DataBilancio)
        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        'sistemo quelli a null
        sql = "Update previsionaleanno Set Successivo = 0   WHERE Successivo IS NULL"
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
        End If

        cn.Execute(sql)


        'ESEGUITO 2019

        sql = "Update previsionaleanno Set SUCCESSIVO = SpeseD  "
        If PChiusi = True Then
            sql = sql & vbCrLf & " WHERE (ANNO <" & Year(Today) & ")"
        Else
            sql = sql & vbCrLf & " WHERE ANNO <= " & Year(Id_DataBilancio)
        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        'ESEGUITO 2018

        sql = "UPDATE PrevisionaleAnno set SpeseD =budget  -SpeseP"
        If PChiusi = True Then
            sql = sql & vbCrLf & " WHERE (ANNO >=" & Year(Today) & ")"
        Else
            sql = sql & vbCrLf & " WHERE ANNO > " & Year(Id_DataBilancio)
        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)


        ' ESEGUITO 2018 ONE MESE1 = SpeseD - mese1

        sql = "Update previsionaleanno Set SpeseD = SpeseD -Spese1  "
        If PChiusi = True Then
            sql = sql & vbCrLf & " WHERE (ANNO >=" & Year(Today) & ")"
        Else
            sql = sql & vbCrLf & " WHERE ANNO > " & Year(Id_DataBilancio)
        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)



        'ESEGUITO 2018 TWO MESE2 = SpeseD - mese2
        sql = "Update previsionaleanno Set SpeseD = SpeseD -Spese2  "
        If PChiusi = True Then
            sql = sql & vbCrLf & " WHERE (ANNO >=" & Year(Today) & ")"
        Else
            sql = sql & vbCrLf & " WHERE ANNO > " & Year(Id_DataBilancio)
        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "Update previsionaleanno Set SpeseD = SpeseD -Spese3  "
        If PChiusi = True Then
            sql = sql & vbCrLf & " WHERE (ANNO >=" & Year(Today) & ")"
        Else
            sql = sql & vbCrLf & " WHERE ANNO > " & Year(Id_DataBilancio)
        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "Update previsionaleanno Set SpeseD = SpeseD -Spese4  "
        If PChiusi = True Then
            sql = sql & vbCrLf & " WHERE (ANNO >=" & Year(Today) & ")"
        Else
            sql = sql & vbCrLf & " WHERE ANNO > " & Year(Id_DataBilancio)
        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "Update previsionaleanno Set SpeseD = SpeseD -Spese5  "
        If PChiusi = True Then
            sql = sql & vbCrLf & " WHERE (ANNO >=" & Year(Today) & ")"
        Else
            sql = sql & vbCrLf & " WHERE ANNO > " & Year(Id_DataBilancio)
        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "Update previsionaleanno Set SpeseD = SpeseD -Spese6  "
        If PChiusi = True Then
            sql = sql & vbCrLf & " WHERE (ANNO >=" & Year(Today) & ")"
        Else
            sql = sql & vbCrLf & " WHERE ANNO > " & Year(Id_DataBilancio)
        End If

        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
        End If

        cn.Execute(sql)

        sql = "Update previsionaleanno Set SpeseD = SpeseD -Spese7  "
        If PChiusi = True Then
            sql = sql & vbCrLf & " WHERE (ANNO >=" & Year(Today) & ")"
        Else
            sql = sql & vbCrLf & " WHERE ANNO > " & Year(Id_DataBilancio)
        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "Update previsionaleanno Set SpeseD = SpeseD -Spese8  "
        If PChiusi = True Then
            sql = sql & vbCrLf & " WHERE (ANNO >=" & Year(Today) & ")"
        Else
            sql = sql & vbCrLf & " WHERE ANNO > " & Year(Id_DataBilancio)
        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "Update previsionaleanno Set SpeseD = SpeseD -Spese9  "
        If PChiusi = True Then
            sql = sql & vbCrLf & " WHERE (ANNO >=" & Year(Today) & ")"
        Else
            sql = sql & vbCrLf & " WHERE ANNO > " & Year(Id_DataBilancio)
        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "Update previsionaleanno Set SpeseD = SpeseD -Spese10  "
        If PChiusi = True Then
            sql = sql & vbCrLf & " WHERE (ANNO >=" & Year(Today) & ")"
        Else
            sql = sql & vbCrLf & " WHERE ANNO > " & Year(Id_DataBilancio)
        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        sql = "Update previsionaleanno Set SpeseD = SpeseD -Spese11  "
        If PChiusi = True Then
            sql = sql & vbCrLf & " WHERE (ANNO >=" & Year(Today) & ")"
        Else
            sql = sql & vbCrLf & " WHERE ANNO > " & Year(Id_DataBilancio)
        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
        End If

        cn.Execute(sql)
        sql = "Update previsionaleanno Set SpeseD = SpeseD -Spese12  "
        If PChiusi = True Then
            sql = sql & vbCrLf & " WHERE (ANNO >=" & Year(Today) & ")"
        Else
            sql = sql & vbCrLf & " WHERE ANNO > " & Year(Id_DataBilancio)
        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        'sistemo quelli a null
        sql = "Update previsionaleanno Set SpeseD = 0   WHERE SpeseD IS NULL"
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " AND  "
            sql = sql & vbCrLf & "  IdProposta=" & C_Progetto
        End If
        cn.Execute(sql)

        ' This statement carries no project condition, so even when C_Progetto selects one
        ' proposal it sets NULL Successivo to 0 across every proposal in the table.
        sql = "UPDATE PrevisionaleAnno set Successivo = 0 where Successivo Is NULL"
        cn.Execute(sql)

        ' Last override: rows with IdRisorsa = 1 get Successivo 0, but only in the single year
        ' chosen by the subquery below, after all the calculations above have run.
        sql = "UPDATE PrevisionaleAnno set Successivo = 0"
        sql = sql & vbCrLf & " WHERE ( IdRisorsa = 1) "
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and IdProposta=" & C_Progetto
        End If
        ' The correlated subquery reads the Progetti row whose id matches the row's idproposta and
        ' takes the year of its IdDateProroga; if no such project exists or that date is NULL the
        ' subquery gives NULL, ANNO = NULL is never true, and the row keeps its computed
        ' Successivo.
        sql = sql & vbCrLf & " and ANNO =  (Select Year(IdDateProroga) from Progetti P Where  id  = Previsionaleanno.idproposta)"
        cn.Execute(sql)
        ' Leaves before the label so a run with no errors does not fall into the error handling.
        Exit Sub
SICVAATANICULOVOI:
        ' The error is kept first: SalvaInTxtComando calls IsNt, which clears Err.
        Dim ErrEccezione As Exception = Err.GetException()
        ' sql still holds the text of the statement that raised the error, so that is what gets
        ' saved; statements that already ran are not undone by this method.
        Call SalvaInTxtComando(sql)

        ' The error is passed on to the caller, so the steps after the failing one do not run
        ' and the caller sees the failure.
        Throw ErrEccezione
    End Sub


End Module
