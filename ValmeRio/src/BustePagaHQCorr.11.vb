' Fills in and normalizes the per-workstation temporary table of pay-slip lines, whose name is
' TempLggBusta followed by NomePc, by running batches of UPDATE statements through the shared
' connection cn. Each statement is built in the shared sql variable. The statements take their
' values from form-level C_ fields and date boxes. AggiornaBLines and AggiornaBLinesONG are the
' two fill-in paths. F_NBlines and F_ContoPr query the same table, and both overwrite the shared
' C_ContoPr. AggiornaBLines reads the derived account before its branch checks, then hands over to
' BPNAggiornariga and BPNCalcolaPrezzo.
Partial Class BustePagaHQCorr
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Uses On Error Resume Next, so a failing statement is skipped and every later update still
    ''' runs.
    ''' </summary>
    Private Sub AggiornaBLines()
        On Error Resume Next
        ' Turns NULL flags into 0, so later code sees 0 instead of NULL.
        sql = "Update TempLggBusta" & NomePc & "  set Correzione = 0 where Correzione IS NULL"
        cn.Execute(sql)
        sql = "Update TempLggBusta" & NomePc & "  set Spunta = 0 where Spunta IS NULL"
        cn.Execute(sql)
        sql = "Update TempLggBusta" & NomePc & "  set definito = 0 where definito IS NULL"
        cn.Execute(sql)

        ' Zeroes the quantity on every row whose Ordine is not 1, 2 or 10. For example, an Ordine
        ' 8 row gets 0 and the price update below skips it.
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET Quantita =0"
        sql = sql & vbCrLf & "Where NOT Ordine Between 1 and 2 and NOT Ordine =10"
        cn.Execute(sql)

        sql = "UPDATE TempLggBusta" & NomePc
        ' The price is the net amount divided by the quantity, for example (1200 - 200) / 2 = 500.
        ' Rows with zero quantity are filtered out so the division never meets zero.
        sql = sql & vbCrLf & "SET Prezzo = (IMportoDepositi-ImportoPrelici)/Quantita"
        sql = sql & vbCrLf & "Where NOT Quantita =0"
        cn.Execute(sql)
        Close_rrcd()
        ' Each header value is copied to all rows only when it is set; otherwise the existing
        ' column values stay.
        If Not IsNt(C_ProgettoRendiconto) Then
            sql = "UPDATE TempLggBusta" & NomePc & " "
            sql = sql & vbCrLf & " SET IdProgettoRendiconto = " & C_ProgettoRendiconto
            cn.Execute(sql)
        End If
        If Not IsNt(C_SedeCompetenza) Then
            sql = "UPDATE TempLggBusta" & NomePc & " "
            sql = sql & vbCrLf & " SET IdSedeCompetenza = " & C_SedeCompetenza
            cn.Execute(sql)
        End If
        If Not IsNt(C_SedeAmm) Then
            sql = "UPDATE TempLggBusta" & NomePc & " "
            sql = sql & vbCrLf & " SET IdSedeAmm = " & C_SedeAmm
            cn.Execute(sql)
        End If
        If Not IsNt(C_Valuta) Then
            sql = "UPDATE TempLggBusta" & NomePc & " "
            sql = sql & vbCrLf & " SET IdValuta = " & C_Valuta
            cn.Execute(sql)
        End If

        ' These dates are overwritten unconditionally. Both DataReport and DataFattura come from
        ' BPNDataBusta.
        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbCrLf & " SET DataTransazione = " & StringaData(BPNData.Text)
        cn.Execute(sql)
        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbCrLf & " SET DataReport = " & StringaData(BPNDataBusta.Text)
        cn.Execute(sql)
        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbCrLf & " SET DataFattura = " & StringaData(BPNDataBusta.Text)
        cn.Execute(sql)

        ' F_NBlines, called in each test below, resets C_ContoPr and reloads it with the same
        ' query.
        C_ContoPr = F_ContoPr()

        ' Picks at most one branch. With one IdTipoR 99 line, C_Conto set and project 10000001,
        ' the first branch runs. Project 10000005 with C_Conto set takes the second. If C_Conto is
        ' empty but C_ContoPr is found, the third runs.
        If F_NBlines() = 1 And Not IsNt(C_Conto) And C_ProgettoRendiconto = 10000001 Then
            sql = "UPDATE TempLggBusta" & NomePc & " "
            sql = sql & vbCrLf & " SET IdConto = " & C_Conto
            sql = sql & vbCrLf & " WHERE ORDINE BETWEEN 1 and 1"
            cn.Execute(sql)
            ' Gives Ordine 2 rows the smallest IdContoD in BustePagaStd2024 for the row's
            ' IdGruppo. This happens only while the Ordine 1 project is 10000001. A group with no
            ' match yields NULL.
            sql = "UPDATE TempLggBusta" & NomePc
            sql = sql & vbCrLf & "SET IdConto="
            sql = sql & vbCrLf & "  (SELECT Min(IdContoD) FROM  BustePagaStd2024 TM"
            sql = sql & vbCrLf & "              WHERE IdGruppoD =   TempLggBusta" & NomePc & ".IdGruppo"
            sql = sql & vbCrLf & "               )"
            sql = sql & vbCrLf & "Where Ordine = 2"
            sql = sql & vbCrLf & "AND  (SELECT Max(IdProgetto) FROM TempLggBusta" & NomePc & " TM"
            sql = sql & vbCrLf & "              WHERE  Ordine = 1 )= 10000001"
            cn.Execute(sql)
            ' Ordine 10 rows get the account returned by F_ContoArrotondamento, under the same
            ' project condition.
            sql = "UPDATE TempLggBusta" & NomePc
            sql = sql & vbCrLf & "SET IdConto=" & F_ContoArrotondamento()
            sql = sql & vbCrLf & "Where Ordine = 10"
            sql = sql & vbCrLf & "AND  (SELECT Max(IdProgetto) FROM TempLggBusta" & NomePc & " TM"
            sql = sql & vbCrLf & "              WHERE  Ordine = 1 )= 10000001"
            cn.Execute(sql)
        ElseIf F_NBlines() = 1 And Not IsNt(C_Conto) And C_ProgettoRendiconto > 10000001 Then
            sql = "UPDATE TempLggBusta" & NomePc & " "
            sql = sql & vbCrLf & " SET IdConto = " & C_Conto
            sql = sql & vbCrLf & " WHERE ORDINE BETWEEN 1 and 2 OR Ordine = 10 "
            cn.Execute(sql)
            ' Ordine 8 rows take C_Conto only when Conti lists it under IdMastro 4.
            sql = "UPDATE TempLggBusta" & NomePc & " "
            sql = sql & vbCrLf & " SET IdConto = " & C_Conto
            sql = sql & vbCrLf & " WHERE ORDINE = 8"
            sql = sql & vbCrLf & " AND EXISTS (SELECT IdConto From Conti Where IdMastro = 4 and IdConto = " & C_Conto & ")"
            cn.Execute(sql)
        ElseIf F_NBlines() = 1 And Not IsNt(C_ContoPr) And C_ProgettoRendiconto > 10000001 Then
            sql = "UPDATE TempLggBusta" & NomePc & " "
            sql = sql & vbCrLf & " SET IdConto = " & C_ContoPr
            sql = sql & vbCrLf & " WHERE ORDINE BETWEEN 1 and 2 OR Ordine = 10 "
            cn.Execute(sql)
            sql = "UPDATE TempLggBusta" & NomePc & " "
            sql = sql & vbCrLf & " SET IdConto = " & C_ContoPr
            sql = sql & vbCrLf & " WHERE ORDINE = 8"
            ' Here EXISTS tests the row's current IdConto rather than C_ContoPr.
            sql = sql & vbCrLf & " AND EXISTS (SELECT IdConto From Conti Where IdMastro = 4 and IdConto =TempLggBusta" & NomePc & ".IdConto )"
            cn.Execute(sql)
        End If

        If Not IsNt(C_riga) Then
            BPNAggiornariga()
        End If

        ' Re-derives every row's project from its account, after all account assignments. An
        ' IdConto absent from Conti leaves IdProgetto NULL.
        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbCrLf & " SET IdProgetto = (SELECT IdProgetto from Conti where IdConto = TempLggBusta" & NomePc & ".IdConto)"
        cn.Execute(sql)

        ' Ordine 2 is excluded because its IdGruppo is the key used to look up its standard
        ' account.
        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbCrLf & " SET IdGruppo = (Select IdGruppoCoge from Conti where IdConto =TempLggBusta" & NomePc & ".idconto)"
        sql = sql & vbCrLf & "WHERE NOT Ordine = 2"

        cn.Execute(sql)
        ' Runs last, once accounts, projects and groups are settled.
        BPNCalcolaPrezzo()

    End Sub
    ''' <summary>
    ''' Variant that leaves quantities, prices and dates untouched. It applies the standard and
    ''' rounding accounts to every Ordine 2 and 10 row, with no project test.
    ''' </summary>
    Private Sub AggiornaBLinesONG()
        On Error Resume Next

        sql = "Update TempLggBusta" & NomePc & "  set Correzione = 0 where Correzione IS NULL"
        cn.Execute(sql)
        sql = "Update TempLggBusta" & NomePc & "  set Spunta = 0 where Spunta IS NULL"
        cn.Execute(sql)
        sql = "Update TempLggBusta" & NomePc & "  set definito = 0 where definito IS NULL"
        cn.Execute(sql)
        If Not IsNt(C_ProgettoRendiconto) Then
            sql = "UPDATE TempLggBusta" & NomePc & " "
            sql = sql & vbCrLf & " SET IdProgettoRendiconto = " & C_ProgettoRendiconto
            cn.Execute(sql)
        End If
        If Not IsNt(C_SedeCompetenza) Then
            sql = "UPDATE TempLggBusta" & NomePc & " "
            sql = sql & vbCrLf & " SET IdSedeCompetenza = " & C_SedeCompetenza
            cn.Execute(sql)
        End If
        If Not IsNt(C_SedeAmm) Then
            sql = "UPDATE TempLggBusta" & NomePc & " "
            sql = sql & vbCrLf & " SET IdSedeAmm = " & C_SedeAmm
            cn.Execute(sql)
        End If
        If Not IsNt(C_Valuta) Then
            sql = "UPDATE TempLggBusta" & NomePc & " "
            sql = sql & vbCrLf & " SET IdValuta = " & C_Valuta
            cn.Execute(sql)
        End If

        ' Clears accounts on Ordine 1 and 2 rows whose project is above 10000001 and differs from
        ' the report project. The next statement then clears every such Ordine 1 row anyway.
        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbCrLf & " SET IdConto = 0"
        sql = sql & vbCrLf & " WHERE ORDINE BETWEEN 1 and 2"
        sql = sql & vbCrLf & " AND IdProgetto > 10000001"
        sql = sql & vbCrLf & " AND NOT IdProgetto =" & C_ProgettoRendiconto
        cn.Execute(sql)

        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbCrLf & " SET IdConto = 0"
        sql = sql & vbCrLf & " WHERE ORDINE BETWEEN 1 and 1"
        sql = sql & vbCrLf & " AND IdProgetto > 10000001"
        cn.Execute(sql)

        ' Ordine 2 lookup without the Ordine 1 project check used in AggiornaBLines.
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET IdConto="
        sql = sql & vbCrLf & "  (SELECT Min(IdContoD) FROM  BustePagaStd2024 TM"
        sql = sql & vbCrLf & "              WHERE IdGruppoD =   TempLggBusta" & NomePc & ".IdGruppo"
        sql = sql & vbCrLf & "               )"
        sql = sql & vbCrLf & "Where Ordine = 2"
        cn.Execute(sql)

        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET IdConto=" & F_ContoArrotondamento()
        sql = sql & vbCrLf & "Where Ordine = 10"

        cn.Execute(sql)

        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbCrLf & " SET IdProgetto = (SELECT IdProgetto from Conti where IdConto = TempLggBusta" & NomePc & ".IdConto)"
        cn.Execute(sql)
        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbCrLf & " SET IdGruppo = (Select IdGruppoCoge from Conti where IdConto =TempLggBusta" & NomePc & ".idconto)"
        sql = sql & vbCrLf & "WHERE NOT Ordine = 2"
        cn.Execute(sql)

    End Sub
    ''' <summary>
    ''' Returns the highest IdProg among IdTipoR 99 rows, or 0 when there are none or it is NULL. As
    ''' a side effect, it sets C_ContoPr to the smallest such row's account whose project is above
    ''' 10000001. On error it shows the message and saves the SQL through SalvaInTxtComando, keeping
    ''' whatever was set before the failure.
    ''' </summary>
    Private Function F_NBlines() As Integer
        On Error GoTo L0
        F_NBlines = 0
        C_ContoPr = 0

        ' rTmp refers to the shared rrcd0 recordset. It is closed after each query because an ADO
        ' recordset must be closed before it is opened again.
        Dim rTmp As ADODB.Recordset = rrcd0
        sql = "Select Max(IdProg) AS IdProg FROM TempLggBusta" & NomePc & " WHERE IdTipoR = 99"
        rTmp.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rTmp.EOF Then
            If Not IsNt(rTmp.Fields("IdProg").Value) Then
                F_NBlines = rTmp.Fields("IdProg").Value
            End If
        End If
        rTmp.Close()
        sql = "Select Min(IdConto) as IdConto FROM TempLggBusta" & NomePc & " WHERE idProgetto > 10000001 and IdTipoR = 99"
        rTmp.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If Not rTmp.EOF Then
            If Not IsNt(rTmp.Fields("IdConto").Value) Then
                C_ContoPr = rTmp.Fields("IdConto").Value
            End If
        End If
        rTmp.Close()
        rTmp = Nothing
        Exit Function
L0:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
    End Function
    ''' <summary>
    ''' Runs the same account query as F_NBlines and returns C_ContoPr, or 0 when nothing matches.
    ''' If an error occurs it returns the 0 assigned at the start, even though C_ContoPr may already
    ''' have been set.
    ''' </summary>
    Private Function F_ContoPr() As Double
        On Error GoTo L0
        F_ContoPr = 0
        C_ContoPr = 0
        Dim rTmp As ADODB.Recordset = rrcd0
        sql = "Select Min(IdConto) as IdConto FROM TempLggBusta" & NomePc & " WHERE idProgetto > 10000001 and IdTipoR = 99"
        rTmp.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If Not rTmp.EOF Then
            If Not IsDBNull(rTmp.Fields("IdConto").Value) Then
                C_ContoPr = rTmp.Fields("IdConto").Value
            End If
        End If
        rTmp.Close()
        rTmp = Nothing
        Return C_ContoPr
L0:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
    End Function

End Class
