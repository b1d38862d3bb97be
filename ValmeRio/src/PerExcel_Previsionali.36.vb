' Finds the earliest and the latest invoice date recorded for one site in the accounting table
' named by NomeContabilità, querying through the shared connection cn with the recordset rrcd1.
' Each function returns an empty string when no row matches or the date is null, and on an error
' shows the message in a box.
Partial Module PerExcel_Previsionali

    Public Function F_DataMinDocSede(C_Sede As Double) As String
        F_DataMinDocSede = ""
        On Error GoTo errori

        Dim rs1 As ADODB.Recordset
        rs1 = rrcd1
        ' Sorting ascending puts the earliest date in the first row, and only that row is read.
        rs1.Open("Select top 10 datafattura as Data  from " & NomeContabilità & " where idSedeCompetenza = " & C_Sede & " order by datafattura", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rs1.EOF Then
            ' The date value is turned into text by implicit conversion.
            If Not IsNt(rs1("data").Value) Then F_DataMinDocSede = rs1("data").Value
        End If
        rs1.Close()
        rs1 = Nothing

        Exit Function
errori:
        MsgBox(Err.Description)
        Err.Clear()
    End Function
    Public Function F_DataMaxDocSede(C_Sede As Double) As String
        F_DataMaxDocSede = ""
        On Error GoTo errori

        Dim rs1 As ADODB.Recordset
        Dim sStringaSql As String
        rs1 = rrcd1
        sStringaSql = "Select top 10 datafattura as Data  from " & NomeContabilità & " where idSedeCompetenza = " & C_Sede
        ' Rows whose transaction (same NumeroTransazione and idsede) holds a movement on the
        ' opening or either closing account are skipped, so those entries never set the latest
        ' date.
        sStringaSql = sStringaSql & " and (NOT EXISTS"
        ' non esiste un movimento che chiude
        sStringaSql = sStringaSql & " (SELECT  * FROM  " & NomeContabilità & " AS B "
        sStringaSql = sStringaSql & "  WHERE"
        sStringaSql = sStringaSql & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
        sStringaSql = sStringaSql & " and B.idsede = " & NomeContabilità & ".idsede"
        sStringaSql = sStringaSql & " and ("
        sStringaSql = sStringaSql & " b.idconto = " & Id_contoApertura()
        sStringaSql = sStringaSql & " or"
        sStringaSql = sStringaSql & " b.idconto = " & Id_contoChiusuraP()
        sStringaSql = sStringaSql & " or"
        sStringaSql = sStringaSql & " b.idconto = " & Id_contoChiusuraE()
        sStringaSql = sStringaSql & " )))  "
        ' Sorting descending makes the first row the latest remaining date.
        sStringaSql = sStringaSql & " order by datafattura desc"

        rs1.Open(sStringaSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rs1.EOF Then
            If Not IsNt(rs1("data").Value) Then F_DataMaxDocSede = rs1("data").Value
        End If
        rs1.Close()
        rs1 = Nothing


        Exit Function
errori:
        MsgBox(Err.Description)
        Err.Clear()
    End Function

End Module
