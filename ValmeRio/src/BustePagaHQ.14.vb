' Fills in and normalises the per-workstation payslip-line table (TempLggBusta followed by NomePc)
' before prices are recalculated. AggiornaBLines and AggiornaBLinesONG both copy the header values
' onto every row and then assign IdConto row by row, keyed on Ordine. Each then derives IdProgetto
' and IdGruppo from Conti and ends with BPNCalcolaPrezzo, so the account assignment has to happen
' before that derivation. F_NBlines and F_ContoPr read the same table through the shared recordset
' rrcd0 and both overwrite the shared field C_ContoPr. Every statement is built in the shared sql
' string and run on cn.
Imports ADODB
Imports System.Math
Imports System.Data.SqlClient
Imports System.Data.OleDb
Partial Class BustePagaHQ
    Inherits System.Windows.Forms.Form


    Private Sub AggiornaBLines()
        ' With Resume Next, a failing UPDATE is skipped and the statements after it still run.
        On Error Resume Next
        ' NULL flags become 0 so that later tests such as = 0 match them, because a NULL never
        ' satisfies an equality test.
        sql = "Update TempLggBusta" & NomePc & "  set Correzione = 0 where Correzione IS NULL"
        cn.Execute(sql)
        sql = "Update TempLggBusta" & NomePc & "  set Spunta = 0 where Spunta IS NULL"
        cn.Execute(sql)
        sql = "Update TempLggBusta" & NomePc & "  set definito = 0 where definito IS NULL"
        cn.Execute(sql)

        ' Each header value is written to every row only when IsNt reports it as set; otherwise
        ' the column keeps whatever it already holds.
        If IsNt(C_ProgettoRendiconto) = False Then
            sql = "UPDATE TempLggBusta" & NomePc & " "
            sql = sql & vbCrLf & " SET IdProgettoRendiconto = " & C_ProgettoRendiconto
            cn.Execute(sql)
        End If

        If IsNt(C_SedeCompetenza) = False Then
            sql = "UPDATE TempLggBusta" & NomePc & " "
            sql = sql & vbCrLf & " SET IdSedeCompetenza = " & C_SedeCompetenza
            cn.Execute(sql)
        End If
        If IsNt(C_SedeAmm) = False Then
            sql = "UPDATE TempLggBusta" & NomePc & " "
            sql = sql & vbCrLf & " SET IdSedeAmm = " & C_SedeAmm
            cn.Execute(sql)
        End If
        If IsNt(C_Valuta) = False Then
            sql = "UPDATE TempLggBusta" & NomePc & " "
            sql = sql & vbCrLf & " SET IdValuta = " & C_Valuta
            cn.Execute(sql)
        End If

        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbCrLf & " SET DataTransazione = " & StringaData(BPNData.Text)
        cn.Execute(sql)

        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbCrLf & " SET DataReport = " & StringaData(BPNDataBusta.Text)
        cn.Execute(sql)

        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbCrLf & " SET DataFattura = " & StringaData(BPNDataBusta.Text)
        cn.Execute(sql)

        ' When CheckFC is checked, rows keep their current IdConto and only the derivation at
        ' Nessuno runs.
        If CheckFC.CheckState = CheckState.Checked Then
            GoTo Nessuno
        End If

        ' F_NBlines, called in each condition below, recomputes C_ContoPr with the same query, so
        ' the value stays consistent.
        C_ContoPr = F_ContoPr()
        ' The branches need F_NBlines = 1 and are tried in order. With C_Conto set and
        ' C_ProgettoRendiconto = 10000001 the first branch runs. With C_Conto set and 10000005 the
        ' second runs. With C_Conto unset, 10000005 and C_ContoPr non-zero the third runs. If none
        ' matches, no account is assigned.
        If F_NBlines() = 1 And IsNt(C_Conto) = False And C_ProgettoRendiconto = 10000001 Then
            sql = "UPDATE TempLggBusta" & NomePc & " "
            sql = sql & vbCrLf & " SET IdConto = " & C_Conto
            sql = sql & vbCrLf & " WHERE ORDINE BETWEEN 1 and 1"
            cn.Execute(sql)

            ' Ordine 2 takes the smallest IdContoD for its own IdGruppo, but only while the Ordine
            ' 1 row has IdProgetto 10000001. If no group matches, IdConto becomes NULL.
            sql = "UPDATE TempLggBusta" & NomePc
            sql = sql & vbCrLf & "SET IdConto="
            sql = sql & vbCrLf & "  (SELECT Min(IdContoD) FROM  BustePagaStd2024 TM"
            sql = sql & vbCrLf & "              WHERE IdGruppoD =   TempLggBusta" & NomePc & ".IdGruppo"
            sql = sql & vbCrLf & "               )"
            sql = sql & vbCrLf & "Where Ordine = 2"
            sql = sql & vbCrLf & "AND  (SELECT Max(IdProgetto) FROM TempLggBusta" & NomePc & " TM"
            sql = sql & vbCrLf & "              WHERE  Ordine = 1 )= 10000001"
            cn.Execute(sql)

            ' F_ContoArrotondamento is evaluated while the string is built, and its result goes to
            ' the Ordine 10 row under the same guard.
            sql = "UPDATE TempLggBusta" & NomePc
            sql = sql & vbCrLf & "SET IdConto=" & F_ContoArrotondamento()
            sql = sql & vbCrLf & "Where Ordine = 10"
            sql = sql & vbCrLf & "AND  (SELECT Max(IdProgetto) FROM TempLggBusta" & NomePc & " TM"
            sql = sql & vbCrLf & "              WHERE  Ordine = 1 )= 10000001"
            cn.Execute(sql)

        ElseIf F_NBlines() = 1 And IsNt(C_Conto) = False And C_ProgettoRendiconto > 10000001 And CheckFC.CheckState <> CheckState.Checked Then
            sql = "UPDATE TempLggBusta" & NomePc & " "
            sql = sql & vbCrLf & " SET IdConto = " & C_Conto
            sql = sql & vbCrLf & " WHERE ORDINE BETWEEN 1 and 2 OR Ordine = 10"
            cn.Execute(sql)

            ' Ordine 8 gets C_Conto only if Conti lists that account under IdMastro 4.
            sql = "UPDATE TempLggBusta" & NomePc & " "
            sql = sql & vbCrLf & " SET IdConto = " & C_Conto
            sql = sql & vbCrLf & " WHERE ORDINE = 8"
            sql = sql & vbCrLf & " AND EXISTS (SELECT IdConto From Conti Where IdMastro = 4 and IdConto = " & C_Conto & ")"
            cn.Execute(sql)

        ElseIf F_NBlines() = 1 And IsNt(C_ContoPr) = False And C_ProgettoRendiconto > 10000001 And CheckFC.CheckState <> CheckState.Checked Then
            sql = "UPDATE TempLggBusta" & NomePc & " "
            sql = sql & vbCrLf & " SET IdConto = " & C_ContoPr
            sql = sql & vbCrLf & " WHERE ORDINE BETWEEN 1 and 2 OR Ordine = 10"
            cn.Execute(sql)

            ' Here EXISTS tests the row's current IdConto rather than C_ContoPr.
            sql = "UPDATE TempLggBusta" & NomePc & " "
            sql = sql & vbCrLf & " SET IdConto = " & C_ContoPr
            sql = sql & vbCrLf & " WHERE ORDINE = 8"
            sql = sql & vbCrLf & " AND EXISTS (SELECT IdConto From Conti Where IdMastro = 4 and IdConto =TempLggBusta" & NomePc & ".IdConto )"
            cn.Execute(sql)

        End If
' Both paths arrive here. Every row's IdProgetto is reread from Conti, so a row whose IdConto is
' missing there gets NULL.
Nessuno:
        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbCrLf & " SET IdProgetto = (SELECT IdProgetto from Conti where IdConto = TempLggBusta" & NomePc & ".IdConto)"
        cn.Execute(sql)

        ' Ordine 2 is excluded because its account was chosen from that row's own IdGruppo.
        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbCrLf & " SET IdGruppo = (Select IdGruppoCoge from Conti where IdConto =TempLggBusta" & NomePc & ".idconto)"
        sql = sql & vbCrLf & "WHERE NOT Ordine = 2"
        cn.Execute(sql)

        BPNCalcolaPrezzo()

    End Sub

    ''' <summary>
    ''' Returns the highest IdProg among IdTipoR 99 rows, or 0 when there is none. It also sets
    ''' C_ContoPr as a side effect. On error it shows the message, saves the failing sql through
    ''' SalvaInTxtComando and returns whatever it had set so far.
    ''' </summary>
    Private Function F_NBlines() As Integer
        On Error GoTo L0
        Dim rrst As Recordset
        F_NBlines = 0
        C_ContoPr = 0
        ' rrcd0 is a single shared object, so each Open must be matched by a Close before the next
        ' Open.
        rrst = rrcd0
        sql = "Select Max(IdProg) AS IdProg FROM TempLggBusta" & NomePc & " WHERE IdTipoR = 99"
        rrst.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If Not rrst.EOF Then
            If IsNt(rrst.Fields("IdProg").Value) = True Then
                F_NBlines = 0
            Else
                F_NBlines = rrst.Fields("IdProg").Value
            End If
        End If
        rrst.Close()

        ' This query is the same one F_ContoPr runs, so both functions leave the same value in
        ' C_ContoPr.
        sql = "Select Min(IdConto) as IdConto FROM TempLggBusta" & NomePc & " WHERE idProgetto > 10000001 and IdTipoR = 99"
        rrst.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If Not rrst.EOF Then
            If IsNt(rrst.Fields("IdConto").Value) = True Then
                C_ContoPr = 0
            Else
                C_ContoPr = rrst.Fields("IdConto").Value
            End If
        End If
        rrst.Close()

        rrst = Nothing
        Exit Function
L0:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Exit Function
    End Function
    ''' <summary>
    ''' Returns the lowest IdConto among IdTipoR 99 rows whose project is above 10000001, or 0 when
    ''' there is none or it is NULL.
    ''' </summary>
    Private Function F_ContoPr() As Integer
        On Error GoTo L0
        Dim rrst As Recordset
        C_ContoPr = 0
        F_ContoPr = 0
        rrst = rrcd0

        sql = "Select Min(IdConto) as IdConto FROM TempLggBusta" & NomePc & " WHERE idProgetto > 10000001 and IdTipoR = 99"
        rrst.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If Not rrst.EOF Then
            If IsDBNull(rrst.Fields("IdConto").Value) = False Then
                C_ContoPr = rrst.Fields("IdConto").Value
            End If
        End If
        rrst.Close()

        rrst = Nothing
        F_ContoPr = CInt(C_ContoPr)
        Exit Function
L0:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Exit Function
    End Function

    ''' <summary>
    ''' Unlike AggiornaBLines, this routine sets no dates, ignores CheckFC and reassigns accounts
    ''' unconditionally.
    ''' </summary>
    Private Sub AggiornaBLinesONG()
        On Error Resume Next
        sql = "Update TempLggBusta" & NomePc & "  set Correzione = 0 where Correzione IS NULL"
        cn.Execute(sql)
        sql = "Update TempLggBusta" & NomePc & "  set Spunta = 0 where Spunta IS NULL"
        cn.Execute(sql)
        sql = "Update TempLggBusta" & NomePc & "  set definito = 0 where definito IS NULL"
        cn.Execute(sql)

        If IsNt(C_ProgettoRendiconto) = False Then
            sql = "UPDATE TempLggBusta" & NomePc & " "
            sql = sql & vbCrLf & " SET IdProgettoRendiconto = " & C_ProgettoRendiconto
            cn.Execute(sql)
        End If

        If IsNt(C_SedeCompetenza) = False Then
            sql = "UPDATE TempLggBusta" & NomePc & " "
            sql = sql & vbCrLf & " SET IdSedeCompetenza = " & C_SedeCompetenza
            cn.Execute(sql)
        End If
        If IsNt(C_SedeAmm) = False Then
            sql = "UPDATE TempLggBusta" & NomePc & " "
            sql = sql & vbCrLf & " SET IdSedeAmm = " & C_SedeAmm
            cn.Execute(sql)
        End If
        If IsNt(C_Valuta) = False Then
            sql = "UPDATE TempLggBusta" & NomePc & " "
            sql = sql & vbCrLf & " SET IdValuta = " & C_Valuta
            cn.Execute(sql)
        End If

        ' Take C_ProgettoRendiconto = 10000005. An Ordine 2 row with IdProgetto 10000007 is set to
        ' 0, while one with 10000005 is left unchanged.
        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbCrLf & " SET IdConto = 0"
        sql = sql & vbCrLf & " WHERE ORDINE BETWEEN 1 and 2"
        sql = sql & vbCrLf & " AND IdProgetto > 10000001"
        sql = sql & vbCrLf & " AND NOT IdProgetto =" & C_ProgettoRendiconto
        cn.Execute(sql)

        ' Ordine 1 rows with a project above 10000001 are zeroed whether or not their project
        ' matches.
        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbCrLf & " SET IdConto = 0"
        sql = sql & vbCrLf & " WHERE ORDINE BETWEEN 1 and 1"
        sql = sql & vbCrLf & " AND IdProgetto > 10000001"
        cn.Execute(sql)

        ' This replaces every Ordine 2 account, including the ones zeroed above, with the lowest
        ' IdContoD for the row's group. The result is NULL if no group matches.
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET IdConto="
        sql = sql & vbCrLf & "  (SELECT Min(IdContoD) FROM  BustePagaStd2024 TM"
        sql = sql & vbCrLf & "              WHERE IdGruppoD =   TempLggBusta" & NomePc & ".IdGruppo"
        sql = sql & vbCrLf & "               )"
        sql = sql & vbCrLf & "Where Ordine = 2"
        cn.Execute(sql)

        sql = "UPDATE TempLggBusta" & NomePc

        ' The Ordine 10 row always gets the rounding account here, with no project guard.
        sql = sql & vbCrLf & "SET IdConto=" & F_ContoArrotondamento()
        sql = sql & vbCrLf & "Where Ordine = 10"
        cn.Execute(sql)

        ' Rows left with IdConto 0 take the project of account 0 in Conti, or NULL if Conti has no
        ' such account.
        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbCrLf & " SET IdProgetto = (SELECT IdProgetto from Conti where IdConto = TempLggBusta" & NomePc & ".IdConto)"
        cn.Execute(sql)

        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbCrLf & " SET IdGruppo = (Select IdGruppoCoge from Conti where IdConto =TempLggBusta" & NomePc & ".idconto)"
        sql = sql & vbCrLf & "WHERE NOT Ordine = 2"
        cn.Execute(sql)

        ' The price recalculation reads the table only after all accounts and projects are final.
        BPNCalcolaPrezzo()

    End Sub

End Class
