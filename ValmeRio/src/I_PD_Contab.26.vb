' Prepares the rows of a per-workstation temporary table, named TempLggBusta followed by NomePc,
' and works out their amounts, using the shared connection cn and the shared sql variable.
' BP24BAggiornaBLines replaces null flags with 0 and stamps header values from the PD_ variables
' and the form dates onto the rows. It then assigns IdConto by Ordine, re-derives IdProgetto and
' IdGruppo from Conti, and finishes with BP24CalcolaPrezzo. F_BP24NBlines and F_BP24ContoPr read
' the table through the shared recordset rrcd0, and both overwrite C_ContoPr. The error handlers
' log the sql variable, so sql must hold the statement that was running when the error occurred.
Partial Module I_PD_Contab

    Public Sub BP24BAggiornaBLines()
        ' With Resume Next, a failing UPDATE is skipped silently and the later statements still
        ' run.
        On Error Resume Next

        sql = "Update TempLggBusta" & NomePc & "  set Correzione = 0 where Correzione IS NULL"
        cn.Execute(sql)
        sql = "Update TempLggBusta" & NomePc & "  set Spunta = 0 where Spunta IS NULL"
        cn.Execute(sql)

        sql = "Update TempLggBusta" & NomePc & "  set definito = 0 where definito IS NULL"
        cn.Execute(sql)

        ' Each of these header values is written to every row, since the UPDATE has no WHERE, and
        ' is skipped when IsNt rejects it.
        If Not IsNt(PD_ProgR) Then
            sql = "UPDATE TempLggBusta" & NomePc & " "
            sql = sql & vbCrLf & " SET IdProgettoRendiconto = " & PD_ProgR
            cn.Execute(sql)

        End If

        If Not IsNt(PD_SedeCom) Then
            sql = "UPDATE TempLggBusta" & NomePc & " "
            sql = sql & vbCrLf & " SET IdSedeCompetenza = " & PD_SedeCom
            cn.Execute(sql)

        End If

        If Not IsNt(PD_SedeAmm) Then
            sql = "UPDATE TempLggBusta" & NomePc & " "
            sql = sql & vbCrLf & " SET IdSedeAmm = " & PD_SedeAmm
            cn.Execute(sql)

        End If

        If Not IsNt(PD_Val) Then
            sql = "UPDATE TempLggBusta" & NomePc & " "
            sql = sql & vbCrLf & " SET IdValuta = " & PD_Val
            cn.Execute(sql)

        End If

        ' Both DataReport and DataFattura come from BP24DataBusta, while DataTransazione comes
        ' from BP24Data.
        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbCrLf & " SET DataTransazione = " & StringaData(I_PD.BP24Data.Text)
        cn.Execute(sql)
        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbCrLf & " SET DataReport = " & StringaData(I_PD.BP24DataBusta.Text)
        cn.Execute(sql)
        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbCrLf & " SET DataFattura = " & StringaData(I_PD.BP24DataBusta.Text)
        cn.Execute(sql)


        ' When BP24CheckFC is ticked, no account is assigned, and only the Conti lookups and the
        ' price calculation below run.
        If I_PD.BP24CheckFC.CheckState = CheckState.Checked Then
        Else
            ' F_BP24ContoPr also sets C_ContoPr. Because VB's And does not short-circuit, every
            ' branch condition below re-runs F_BP24NBlines and its two queries.
            Dim ibs As Double = F_BP24ContoPr()
            ' This branch applies when the highest IdProg among IdTipoR 99 rows is 1 and PD_ProgR
            ' is exactly 10000001. In that case only Ordine 1 gets PD_Conto.
            If F_BP24NBlines() = 1 And Not IsNt(PD_Conto) And PD_ProgR = 10000001 Then
                sql = "UPDATE TempLggBusta" & NomePc & " "
                sql = sql & vbCrLf & " SET IdConto = " & PD_Conto

                sql = sql & vbCrLf & " WHERE ORDINE BETWEEN 1 and 1"
                cn.Execute(sql)

                ' Ordine 2 takes the smallest IdContoD from BustePagaStd2024 whose IdGruppoD
                ' matches the row's IdGruppo. The guard reads the IdProgetto values already stored
                ' for Ordine 1, because IdProgetto is only refreshed after this block.
                sql = "UPDATE TempLggBusta" & NomePc
                sql = sql & vbCrLf & "SET IdConto="
                sql = sql & vbCrLf & "  (SELECT Min(IdContoD) FROM  BustePagaStd2024 TM"
                sql = sql & vbCrLf & "              WHERE IdGruppoD =   TempLggBusta" & NomePc & ".IdGruppo"
                sql = sql & vbCrLf & "               )"
                sql = sql & vbCrLf & "Where Ordine = 2"
                sql = sql & vbCrLf & "AND  (SELECT Max(IdProgetto) FROM TempLggBusta" & NomePc & " TM"
                sql = sql & vbCrLf & "              WHERE  Ordine = 1 )= 10000001"
                cn.Execute(sql)

                ' The Ordine 10 row gets the account returned by F_ContoArrotondamento, under the
                ' same guard as Ordine 2.
                sql = "UPDATE TempLggBusta" & NomePc
                sql = sql & vbCrLf & "SET IdConto=" & F_ContoArrotondamento()
                sql = sql & vbCrLf & "Where Ordine = 10"
                sql = sql & vbCrLf & "AND  (SELECT Max(IdProgetto) FROM TempLggBusta" & NomePc & " TM"
                sql = sql & vbCrLf & "              WHERE  Ordine = 1 )= 10000001"
                cn.Execute(sql)

            Else
                ' When the project is above 10000001, PD_Conto goes to Ordine 1, 2 and 10. Ordine
                ' 8 gets it only when PD_Conto is an IdMastro 4 account in Conti.
                If F_BP24NBlines() = 1 And Not IsNt(PD_Conto) And PD_ProgR > 10000001 And I_PD.BP24CheckFC.CheckState <> CheckState.Checked Then
                    sql = "UPDATE TempLggBusta" & NomePc & " "
                    sql = sql & vbCrLf & " SET IdConto = " & PD_Conto

                    sql = sql & vbCrLf & " WHERE ORDINE BETWEEN 1 and 2 OR Ordine = 10"
                    cn.Execute(sql)

                    sql = "UPDATE TempLggBusta" & NomePc & " "
                    sql = sql & vbCrLf & " SET IdConto = " & PD_Conto
                    sql = sql & vbCrLf & " WHERE ORDINE = 8"
                    sql = sql & vbCrLf & " AND EXISTS (SELECT IdConto From Conti Where IdMastro = 4 and IdConto = " & PD_Conto & ")"
                    cn.Execute(sql)

                Else
                    ' This fallback uses the account found by F_BP24ContoPr when PD_Conto is
                    ' unset. Here the Ordine 8 EXISTS tests the row's current IdConto, not ibs.
                    If F_BP24NBlines() = 1 And Not IsNt(ibs) And PD_ProgR > 10000001 And I_PD.BP24CheckFC.CheckState <> CheckState.Checked Then
                        sql = "UPDATE TempLggBusta" & NomePc & " "
                        sql = sql & vbCrLf & " SET IdConto = " & ibs

                        sql = sql & vbCrLf & " WHERE ORDINE BETWEEN 1 and 2 OR Ordine = 10"
                        cn.Execute(sql)

                        sql = "UPDATE TempLggBusta" & NomePc & " "
                        sql = sql & vbCrLf & " SET IdConto = " & ibs
                        sql = sql & vbCrLf & " WHERE ORDINE = 8"
                        sql = sql & vbCrLf & " AND EXISTS (SELECT IdConto From Conti Where IdMastro = 4 and IdConto =TempLggBusta" & NomePc & ".IdConto)"
                        cn.Execute(sql)

                    End If
                End If
            End If
        End If

        ' Rows whose IdConto is missing from Conti get a null IdProgetto and IdGruppo. Ordine 2
        ' keeps its IdGruppo, which was the key used to choose its account.
        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbCrLf & " SET IdProgetto = (SELECT IdProgetto from Conti where IdConto = TempLggBusta" & NomePc & ".IdConto)"
        cn.Execute(sql)
        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbCrLf & " SET IdGruppo = (Select IdGruppoCoge from Conti where IdConto =TempLggBusta" & NomePc & ".idconto)"
        sql = sql & vbCrLf & "WHERE NOT Ordine = 2"
        cn.Execute(sql)

        ' Prices are computed last because their final step depends on each row's IdConto.
        BP24CalcolaPrezzo()

    End Sub
    ''' <summary>
    ''' Returns the highest IdProg among IdTipoR 99 rows, or 0 when there are none or it is null.
    ''' Callers compare the result with 1. As a side effect it sets C_ContoPr exactly as
    ''' F_BP24ContoPr does.
    ''' </summary>
    Public Function F_BP24NBlines() As Integer

        On Error GoTo L0

        Dim IdBl As Integer
        IdBl = 0
        C_ContoPr = 0
        With rrcd0
            sql = "Select Max(IdProg) AS IdProg FROM TempLggBusta" & NomePc & " WHERE IdTipoR = 99"
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsNt(.Fields("IdProg").Value) Then
                    IdBl = .Fields("IdProg").Value
                End If
            End If
            .Close()
            sql = "Select Min(IdConto) as IdConto FROM TempLggBusta" & NomePc & " WHERE idProgetto > 10000001 and IdTipoR = 99"
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsNt(.Fields("IdConto").Value) Then
                    C_ContoPr = .Fields("IdConto").Value
                End If
            End If
            .Close()

        End With
        Return IdBl

' On any error, including an IdProg too large for Integer, it shows the message, logs sql and
' returns the value IdBl held at that point.
L0:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Return IdBl


    End Function

    ''' <summary>
    ''' Returns the lowest IdConto among IdTipoR 99 rows whose project is above 10000001, or 0 if
    ''' there is none. The same value is left in C_ContoPr.
    ''' </summary>
    Public Function F_BP24ContoPr() As Double

        On Error GoTo L0

        Dim IdBl As Double
        IdBl = 0
        C_ContoPr = 0
        With rrcd0

            sql = "Select Min(IdConto) as IdConto FROM TempLggBusta" & NomePc & " WHERE idProgetto > 10000001 and IdTipoR = 99"
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsDBNull(.Fields("IdConto").Value) Then
                    C_ContoPr = .Fields("IdConto").Value
                End If
            End If
            .Close()

        End With

        Return C_ContoPr

L0:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Return IdBl


    End Function

    Public Sub BP24CalcolaPrezzo()

        On Error GoTo L0

        ' Each Ordine 1 row's PercOneri is its net amount divided by the total net of all Ordine 1
        ' rows. For example, nets of 300 and 100 give 0.75 and 0.25. The zero-total guard prevents
        ' division by zero.
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET PercOneri="
        sql = sql & vbCrLf & " (ImportoDepositi-ImportoPrelievi)/(SELECT SUM(ImportoDepositi-ImportoPrelievi) FROM TempLggBusta" & NomePc & " TM"
        sql = sql & vbCrLf & "              WHERE Ordine = 1  )"
        sql = sql & vbCrLf & "Where Ordine = 1"
        sql = sql & vbCrLf & "AND NOT  (SELECT SUM(ImportoDepositi-ImportoPrelievi) FROM TempLggBusta" & NomePc & " TM"
        sql = sql & vbCrLf & "              WHERE Ordine = 1 ) =0"
        cn.Execute(sql)

        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET Acconti =0"
        sql = sql & vbCrLf & "Where Acconti IS NULL "
        cn.Execute(sql)
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET Pagamento =0"
        sql = sql & vbCrLf & "Where Pagamento IS NULL"
        cn.Execute(sql)
        ' A zero Quantita becomes 1 on Ordine 1, 2 and 10, while a null Quantita stays null. Every
        ' other Ordine is forced to 0.
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET Quantita =1"
        sql = sql & vbCrLf & "Where ( Ordine Between 1 and 2 OR Ordine =10) and Quantita =0"
        cn.Execute(sql)
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET Quantita =0"
        sql = sql & vbCrLf & "Where NOT Ordine Between 1 and 2 and NOT Ordine =10"
        cn.Execute(sql)

        ' Prezzo uses deposits plus withdrawals, not their difference. For example, 250 in
        ' deposits, 0 in withdrawals and Quantita 1 give 250.
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET Prezzo = (ImportoDepositi+ImportoPrelievi)/Quantita"
        sql = sql & vbCrLf & "Where NOT Quantita =0"
        cn.Execute(sql)
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET Prezzo = 0"
        sql = sql & vbCrLf & "Where  Quantita =0 or Quantita IS NULL"
        cn.Execute(sql)

        ' Quantita is cleared after pricing for rows whose account is not IdMastro 4, so their
        ' Prezzo from above remains.
        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbCrLf & " SET Quantita = 0"
        sql = sql & vbCrLf & "WHERE "
        sql = sql & vbCrLf & "NOT Exists (Select IdConto From conti where idconto =TempLggBusta" & NomePc & ".IdConto and IdMastro =4)"
        cn.Execute(sql)
        Exit Sub
' Errors here show no message: the failing statement is logged and execution continues with the
' next line.
L0:
        SalvaInTxtComando(sql)
        Resume Next

    End Sub
    ''' <summary>
    ''' Refreshes IdProgetto from Conti and then clears IdConto on rows whose project is above
    ''' 10000001 but differs from PD_ProgR. Every row with IdConto 0 then gets IdProgetto 0,
    ''' including rows that already had IdConto 0. Rows with a null IdProgetto match neither test.
    ''' </summary>
    Public Sub BP24ControllaProgetto()

        On Error GoTo L0

        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbCrLf & " SET IdProgetto = (SELECT IdProgetto from Conti where IdConto = TempLggBusta" & NomePc & ".IdConto)"
        cn.Execute(sql)

        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbCrLf & " SET IdConto = 0"
        sql = sql & vbCrLf & " WHERE  IdProgetto > 10000001 AND Not IdProgetto =" & PD_ProgR
        cn.Execute(sql)

        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbCrLf & " SET IdProgetto = 0"
        sql = sql & vbCrLf & " WHERE IdConto =0"
        cn.Execute(sql)
        Exit Sub
L0:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next

    End Sub
End Module
