' Recomputes the reporting amounts darerendiconto and avererendiconto on partitadoppia rows, one
' project at a time. AggiornaRendiconto selects the matching projects from progetti and calls
' CaricaSpesoRendiconto for each one, while updating the Avvio_Previsionali progress bars when
' that form is loaded. CaricaSpesoRendiconto works in three phases: it sets null amounts to zero,
' copies the original amounts where the row currency is the project's report currency, and then
' converts the remaining zero-total rows one at a time using exchange rates. Both subs use the
' connection cn and the S_Unione/Stringa_Unione project filter, and both continue at the next
' statement after an error.
Imports ADODB
Imports System.Math
Imports stdole
Imports VB = Microsoft.VisualBasic
Partial Module UpdatePrevisionali

    ''' <summary>
    ''' Every statement is filtered the same way: by project, by Stringa_Unione when S_Unione is
    ''' set, by sede when one is given, and by a datatransazione year window only for project
    ''' 10000001.
    ''' </summary>
    Sub CaricaSpesoRendiconto(ByRef C_Progetto As Double, ByRef Anno As Integer, ByRef C_Sede As Double)

        If IsNothing.IsNt(Anno) Then Exit Sub
        If IsNothing.IsNt(C_Progetto) Then Exit Sub
        Dim rs As New Recordset
        Dim rs1 As New Recordset
        On Error GoTo lblerr


        ' If either zero-fill update fails, execution jumps to lbl2 and the rest of this phase is
        ' skipped.
        On Error GoTo lbl2
        Dim sql As String
        sql = " Update partitadoppia "
        sql = sql & "    SET darerendiconto=0"
        sql = sql & "    where  darerendiconto is null and (idprogettorendiconto=     " & C_Progetto
        If S_Unione Then
            ' Stringa_Unione is added before the closing parenthesis, so whatever it adds is
            ' grouped with the project test and the sede and year filters apply to it as well.
            sql = sql & vbCrLf & Stringa_Unione
        End If
        sql = sql & ")"
        If Not IsNothing.IsNt(C_Sede) Then
            sql = sql & "    and idsedeamm   =     " & C_Sede
        End If
        If C_Progetto = 10000001 Then
            ' With Anno = N, this keeps rows whose datatransazione year is N or N+1.
            sql = sql & "    and year(datatransazione)  between     " & Anno & " and " & Anno + 1
        End If
        cn.Execute(sql)

        sql = " Update partitadoppia "
        sql = sql & "    SET avererendiconto=0"
        sql = sql & "    where  avererendiconto is null and  (idprogettorendiconto=     " & C_Progetto
        If S_Unione Then
            sql = sql & vbCrLf & Stringa_Unione
        End If
        sql = sql & ")"
        If Not IsNothing.IsNt(C_Sede) Then
            sql = sql & "    and idsedeamm   =     " & C_Sede
        End If
        If C_Progetto = 10000001 Then
            sql = sql & "    and year(datatransazione)  between     " & Anno & " and " & Anno + 1
        End If
        cn.Execute(sql)
lbl2:
        ' A direct copy only happens when the row's idValuta equals the project's idValutareport,
        ' so these rows need no exchange rate.
        On Error GoTo lbl1

        sql = " Update partitadoppia "
        sql = sql & "         Set darerendiconto = importodepositi"
        sql = sql & "         where  exists (select idValutareport from progetti "
        sql = sql & "         where id=partitadoppia.idprogettorendiconto "
        sql = sql & "         and idValutareport=partitadoppia.idValuta )"
        ' Rows with ReportLocked set to a nonzero value keep their stored amounts in this phase.
        sql = sql & vbCrLf & " and (ReportLocked =0 or ReportLocked is null) "
        sql = sql & "         and importodepositi >0"
        sql = sql & "    and (idprogettorendiconto=     " & C_Progetto

        If S_Unione Then
            sql = sql & vbCrLf & Stringa_Unione
        End If
        sql = sql & ")"
        If Not IsNothing.IsNt(C_Sede) Then
            sql = sql & "    and idsedeamm   =     " & C_Sede
        End If
        If C_Progetto = 10000001 Then
            sql = sql & "    and year(datatransazione)  between     " & Anno & " and " & Anno + 1
        End If
        cn.Execute(sql)
lbl1:
        ' A failure here moves straight to lbl0, so the per-row conversion still runs.
        On Error GoTo lbl0
        sql = "      Update partitadoppia "
        sql = sql & "     Set avererendiconto = importoprelievi"
        sql = sql & "         where  exists (select idValutareport from progetti "
        sql = sql & "         where id=partitadoppia.idprogettorendiconto "
        sql = sql & "         and idValutareport=partitadoppia.idValuta )"
        sql = sql & "         and importoprelievi >0"
        sql = sql & vbCrLf & " and (ReportLocked =0 or ReportLocked is null) "

        sql = sql & "    and (idprogettorendiconto=     " & C_Progetto

        If S_Unione Then
            sql = sql & vbCrLf & Stringa_Unione
        End If
        sql = sql & ")"
        If Not IsNothing.IsNt(C_Sede) Then
            sql = sql & "    and idsedeamm   =     " & C_Sede
        End If
        If C_Progetto = 10000001 Then
            sql = sql & "    and year(datatransazione)  between     " & Anno & " and " & Anno + 1
        End If
        cn.Execute(sql)

lbl0:
        On Error GoTo lblerr
        sql = "select * from partitadoppia "
        sql = sql & "    where   (idprogettorendiconto=     " & C_Progetto

        If S_Unione Then
            sql = sql & vbCrLf & Stringa_Unione
        End If
        sql = sql & ")"
        ' Rows already filled by the copy phases have a nonzero sum and are left out. What remains
        ' are rows in other currencies and rows whose amounts are still zero.
        sql = sql & "    AND darerendiconto+avererendiconto=0"
        If Not IsNothing.IsNt(C_Sede) Then
            sql = sql & "    and idsedeamm   =     " & C_Sede
        End If
        If C_Progetto = 10000001 Then
            sql = sql & "    and year(datatransazione)  between     " & Anno & " and " & Anno + 1
        End If
        On Error GoTo lblerr
        ' A keyset cursor with pessimistic locking lets each row be edited and saved with
        ' rs1.Update inside the loop.
        rs1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs1.State <> ADODB.ObjectStateEnum.adStateOpen Then Exit Sub
        PP1 = 0
        Dim C_ProgettoRiferimento As Double
        C_ProgettoRiferimento = C_Progetto
        ' The cursor moves to the end and back before RecordCount is read. With 4 rows, P1 = 10000
        ' / 4 = 2500 per row. With no rows, the loop never runs.
        If Not rs1.EOF Then
            rs1.MoveLast()
            P1 = 10000 / rs1.RecordCount
            rs1.MoveFirst()
        End If
        Dim DataRend As Object
        Dim DataTr As Object
        Dim D1 As Double
        ' D1 is the project's report currency. Rows in that currency are copied without
        ' conversion.
        D1 = F_ValutaReport(C_Progetto)
        On Error GoTo lblerr
        Dim Tasso As Double
        Dim Idvaluta As String


        While Not rs1.EOF
            Idvaluta = rs1.Fields("IdValuta").Value
            DataTr = rs1.Fields("DataFattura").Value
            DataRend = rs1.Fields("DataReport").Value
            ' Id_TassoUsd selects F_TassoRendUn applied at the invoice date (DataFattura), or
            ' otherwise F_TassoRend applied at the report date (DataReport).
            If Id_TassoUsd Then
                ' The amounts are zeroed first. Because errors resume at the next statement, a
                ' failed conversion assignment leaves zero instead of the old value.
                rs1.Fields("Darerendiconto").Value = 0
                rs1.Fields("AvereRendiconto").Value = 0
                ' A currency id above 1001 uses the importodepositi/importoprelievi columns; lower
                ' ids use the eurodepositi/europrelievi columns.
                If Idvaluta > 1001 Then
                    If Idvaluta = D1 Then
                        rs1.Fields("Darerendiconto").Value = rs1.Fields("importodepositi").Value
                        rs1.Fields("AvereRendiconto").Value = rs1.Fields("importoprelievi").Value
                    Else
                        ' The rate function is called separately for each amount, so it runs twice
                        ' per converted row.
                        rs1.Fields("Darerendiconto").Value = rs1.Fields("importodepositi").Value * F_TassoRendUn(Idvaluta, DataTr, C_ProgettoRiferimento)
                        rs1.Fields("AvereRendiconto").Value = rs1.Fields("importoprelievi").Value * F_TassoRendUn(Idvaluta, DataTr, C_ProgettoRiferimento)
                    End If
                Else
                    If Idvaluta = D1 Then
                        rs1.Fields("Darerendiconto").Value = rs1.Fields("eurodepositi").Value
                        rs1.Fields("AvereRendiconto").Value = rs1.Fields("europrelievi").Value
                    Else
                        rs1.Fields("Darerendiconto").Value = rs1.Fields("eurodepositi").Value * F_TassoRendUn(Idvaluta, DataTr, C_ProgettoRiferimento)
                        rs1.Fields("AvereRendiconto").Value = rs1.Fields("europrelievi").Value * F_TassoRendUn(Idvaluta, DataTr, C_ProgettoRiferimento)
                    End If
                End If
            Else
                rs1.Fields("Darerendiconto").Value = 0
                rs1.Fields("AvereRendiconto").Value = 0
                If Idvaluta > 1001 Then
                    If Idvaluta = D1 Then
                        rs1.Fields("Darerendiconto").Value = rs1.Fields("importodepositi").Value
                        rs1.Fields("AvereRendiconto").Value = rs1.Fields("importoprelievi").Value
                    Else
                        Tasso = F_TassoRend(Idvaluta, DataRend, C_ProgettoRiferimento)
                        ' The rate is looked up with DataRend here, unlike the DataTr lookup in
                        ' the Id_TassoUsd branch.
                        rs1.Fields("Darerendiconto").Value = rs1.Fields("importodepositi").Value * F_TassoRend(Idvaluta, DataRend, C_ProgettoRiferimento)
                        rs1.Fields("AvereRendiconto").Value = rs1.Fields("importoprelievi").Value * F_TassoRend(Idvaluta, DataRend, C_ProgettoRiferimento)
                    End If
                Else
                    If Idvaluta = D1 Then
                        rs1.Fields("Darerendiconto").Value = rs1.Fields("eurodepositi").Value
                        rs1.Fields("AvereRendiconto").Value = rs1.Fields("europrelievi").Value
                    Else
                        rs1.Fields("Darerendiconto").Value = rs1.Fields("eurodepositi").Value * F_TassoRend(Idvaluta, DataRend, C_ProgettoRiferimento)
                        rs1.Fields("AvereRendiconto").Value = rs1.Fields("europrelievi").Value * F_TassoRend(Idvaluta, DataRend, C_ProgettoRiferimento)
                    End If
                End If
            End If

            On Error GoTo lblerr
            ' Each row is saved as soon as it is processed, so rows completed before an
            ' interruption keep their new amounts.
            rs1.Update()
            If IsLd("Avvio_Previsionali") Then
                ' PP1 restarts at zero instead of overflowing the bar. With Maximum 10000 and P1 =
                ' 3000, the fourth step would reach 12000, so it wraps to 0 and then becomes 3000.
                If PP1 + P1 > Avvio_Previsionali.ProgressBar4.Maximum Then PP1 = 0
                PP1 = PP1 + P1
                Avvio_Previsionali.ProgressBar4.Value = PP1

            End If
            On Error GoTo lblerr
            rs1.MoveNext()
        End While
        On Error GoTo lblerr
        rs1.Close()
        Exit Sub
lblerr:
        ' Any error continues at the statement after the one that failed. If rs1.Open fails, the
        ' State check then exits the sub.
        Resume Next
    End Sub
    ''' <summary>
    ''' Selects projects by id, sede and extension year, then reruns CaricaSpesoRendiconto for each
    ''' selected project with AnnoPrev and C_Sede.
    ''' </summary>
    Sub AggiornaRendiconto(ByRef AnnoPrev As Integer, ByRef C_Sede As Double, ByRef C_Progetto As Double)

        On Error GoTo lblerr
        ' sql, rrcd10, P and PP are not declared in this sub, so their values are shared with
        ' other code in the module.
        sql = "SELECT "

        sql = sql & vbCrLf & "   * from progetti "
        If Not IsNothing.IsNt(C_Progetto) Then
            ' The query is searched for "where" to decide whether each new condition must open the
            ' WHERE clause or be joined with "and".
            Select Case InStr(1, sql, "where", vbBinaryCompare)
                Case 0
                    sql = sql & vbCrLf & "  where "
                Case Else
                    sql = sql & vbCrLf & "  and "
            End Select
            sql = sql & vbCrLf & "  Id= " & C_Progetto
        End If
        If Not IsNothing.IsNt(C_Sede) Then
            Select Case InStr(1, sql, "where", vbBinaryCompare)
                Case 0
                    sql = sql & vbCrLf & "  where "
                Case Else
                    sql = sql & vbCrLf & "  and "
            End Select
            sql = sql & vbCrLf & "  progetti.idSede = " & C_Sede
        End If
        Select Case InStr(1, sql, "where", vbBinaryCompare)
            Case 0
                sql = sql & vbCrLf & "  where "
            Case Else
                sql = sql & vbCrLf & "  and "
        End Select
        ' With AnnoPrev = N, this keeps projects whose IdDateProroga year is N or later. AnnoPrev
        ' = 0 uses the current year instead of N.
        sql = sql & vbCrLf & "  year(IdDateProroga) >"
        Select Case AnnoPrev
            Case 0
                sql = sql & Year(Today) - 1
            Case Else
                sql = sql & AnnoPrev - 1
        End Select
        On Error GoTo lblerr
        rrcd10.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd10.State <> ADODB.ObjectStateEnum.adStateOpen Then Exit Sub
        If Not rrcd10.EOF Then
            rrcd10.MoveLast()
            ' P is the share of the progress bar per project. For example, 5 projects give P =
            ' 2000.
            P = 10000 / rrcd10.RecordCount
            rrcd10.MoveFirst()
            PP = 0

        End If
        Dim Id_Progr As Double

        While Not rrcd10.EOF
            If IsLd("Avvio_Previsionali") Then

                Avvio_Previsionali.Label7.Visible = True
                Avvio_Previsionali.Refresh()
            End If
            If IsLd("Avvio_Previsionali") Then

                Avvio_Previsionali.Label7.Text = rrcd10.Fields("titolobreve").Value
                Avvio_Previsionali.Label7.Refresh()

            End If
            If IsLd("Avvio_Previsionali") Then

                Avvio_Previsionali.Refresh()
                Avvio_Previsionali.ProgressBar3.Visible = True
                Avvio_Previsionali.ProgressBar4.Visible = True
                ' ProgressBar3 is set before PP is increased, so it shows the projects already
                ' finished.
                Avvio_Previsionali.ProgressBar3.Value = PP
            End If
            Id_Progr = rrcd10.Fields("id").Value
            On Error GoTo lblerr
            ' Id_Progr becomes C_Progetto inside CaricaSpesoRendiconto, which also drives
            ' ProgressBar4 once per row.
            CaricaSpesoRendiconto(Id_Progr, AnnoPrev, C_Sede)
            On Error GoTo lblerr
            If IsLd("Avvio_Previsionali") Then
                Avvio_Previsionali.Refresh()
                ' This uses the same wrap-around rule as PP1: PP goes back to zero when the next
                ' step would pass Maximum.
                If PP + P > Avvio_Previsionali.ProgressBar3.Maximum Then PP = 0
                PP = PP + P

            End If
            On Error GoTo lblerr
            rrcd10.MoveNext()
        End While
        On Error GoTo lblerr
        rrcd10.Close()
        ' Both progress bars are hidden only after every selected project has been processed.
        If IsLd("Avvio_Previsionali") Then
            Avvio_Previsionali.Refresh()
            Avvio_Previsionali.ProgressBar3.Visible = False
            Avvio_Previsionali.ProgressBar4.Visible = False
        End If

        Exit Sub
lblerr:
        ' Any error continues at the statement after the one that failed. A failure inside the
        ' loop therefore moves on to the next project instead of stopping the run.
        Resume Next
    End Sub

End Module
