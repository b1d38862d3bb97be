' Rebuilds the forecast cost rows of the current project and measures what was actually spent in a
' given month. AggiornaPrevisionaleProgetto deletes the project's Previsionale rows and
' regenerates them by grouping ProgettiDettaglioAttività joined to progetti. It then walks the new
' rows and sets each due date from Calcola_Data_scadenza. F_SpesoOng separately sums net
' double-entry movements for one group, office, month and year. Both build their queries in the
' shared sql string and run them on cn, and the due-date step reads DataPagamento after each
' Calcola_Data_scadenza call.
Partial Module CaricaProgettiInAttività
    Private F As Integer
    Private i As Integer
    Private DateArray() As Date
    Private tempIdProgetto As Integer
    Private Nome_tabella As String
    Private PrezzoBudget As Double
    ''' <summary>
    ''' Returns deposits minus withdrawals summed over partitadoppia rows matching the year, month,
    ''' group and office, and starts from 0 so that a month with no movements yields 0.
    ''' </summary>
    Private Function F_SpesoOng(ByRef C_Gruppo As Double, ByRef C_Sede As Double, ByRef Mese As Integer, ByRef Anno As Integer) As Double
        'Calcola il costo effettivamente speso dall'ONG per lo stipendio del dipendente nel mese corrispondente.
        F_SpesoOng = 0

        sql = " SELECT "
        sql = sql & vbCrLf & "  SUM(eurodepositi - europrelievi) As Mese"
        sql = sql & vbCrLf & "  From partitadoppia PP"
        sql = sql & vbCrLf & "  Where"
        sql = sql & vbCrLf & "  (Year(dataTransazione) = " & Anno & ")"
        sql = sql & vbCrLf & "   and (MONTH(DataTransazione) = " & Mese & ")"
        sql = sql & vbCrLf & "  and (PP.idgruppo=" & C_Gruppo & ")"
        sql = sql & vbCrLf & "  and (PP.Idsedeamm=" & C_Sede & " )"
        ' Only in December, the NOT EXISTS drops every transaction number that, within the same
        ' office, also has a line on either closing account returned by Id_contoChiusuraE or
        ' Id_contoChiusuraP.
        If Mese = 12 Then
            ' Bisogna verificare se la transazione è stata chiusa col  giro dell'utile / perdita  
            ' In quel caso non si cita la transazione di addebito della quota di competenza dell'addetto  
            ' nell'anno di competenza del premio aziendale.  
            sql = sql & vbCrLf & "  and not exists "
            sql = sql & vbCrLf & "        (select numerotransazione from partitadoppia b"
            sql = sql & vbCrLf & "            where b.numerotransazione = pp.numerotransazione "
            sql = sql & vbCrLf & "            and b.idsede = PP.idsede "
            sql = sql & vbCrLf & "            and ("
            sql = sql & vbCrLf & "             b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & "             or b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbCrLf & "            ))"
        End If

        Dim rsIncentive As New ADODB.Recordset
        With rsIncentive
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                ' SUM gives NULL when no row matches, so this check keeps the default 0 instead of
                ' assigning DBNull to a Double.
                If Not IsDBNull(rsIncentive.Fields("Mese").Value) Then
                    F_SpesoOng = rsIncentive.Fields("Mese").Value
                End If
            End If
            .Close()
        End With
        rsIncentive = Nothing
    End Function

    Public Sub AggiornaPrevisionaleProgetto()
        ' Aggiorna la tabella dei costi previsionali in base alle spese 
        ' effettivamente sostenute dall'ONG dovute a questo progetto 
        ' e previste nel ProgettiDettaglioAttività

        If IsNt(Id_Progetto) Then Exit Sub
        ' Deleting first means a repeated call replaces the project's forecast rows rather than
        ' duplicating them.
        sql = "delete from previsionale where idprogetto = " & Id_Progetto
        EseguiSqlComm(sql)

        sql = "INSERT INTO "
        sql = sql & vbCrLf & " Previsionale"
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " IdProgetto,"
        sql = sql & vbCrLf & " StartDate, "
        sql = sql & vbCrLf & " EndDate, "
        sql = sql & vbCrLf & " IdPagamento,"
        sql = sql & vbCrLf & " idrisorsa,"
        sql = sql & vbCrLf & " IdValuta, "
        sql = sql & vbCrLf & " tasso,"
        sql = sql & vbCrLf & " BudgetEuro,"
        sql = sql & vbCrLf & " idsedecompetenza,"
        sql = sql & vbCrLf & " idsede,"
        sql = sql & vbCrLf & " Budget"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " SELECT"
        sql = sql & vbCrLf & " IdProposta,"
        sql = sql & vbCrLf & " StartDate,"
        sql = sql & vbCrLf & " EndDate,"
        sql = sql & vbCrLf & " IdPagamento,"
        sql = sql & vbCrLf & " idrisorsa, "
        sql = sql & vbCrLf & " IdValuta,"
        ' tasso is written as 1 and both BudgetEuro and Budget receive the summed PrezzoBudget;
        ' e.g. two detail lines of 100 and 250 that share every grouping column become one row
        ' with BudgetEuro 350 and Budget 350, while differing source tasso values still split them
        ' into separate rows.
        sql = sql & vbCrLf & " 1,"
        sql = sql & vbCrLf & " SUM(PrezzoBudget * 1) AS PrezzoBudget, "
        sql = sql & vbCrLf & " idsedecompetenza, "
        sql = sql & vbCrLf & " progetti.idsede, "
        sql = sql & vbCrLf & " SUM(PrezzoBudget) As Expr1"
        sql = sql & vbCrLf & " From ProgettiDettaglioAttività"
        sql = sql & vbCrLf & " inner join progetti on progetti.id = ProgettiDettaglioAttività.IdProposta"
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " IdProposta, "
        sql = sql & vbCrLf & " StartDate, "
        sql = sql & vbCrLf & " EndDate, "
        sql = sql & vbCrLf & " IdPagamento,"
        sql = sql & vbCrLf & " idrisorsa, "
        sql = sql & vbCrLf & " IdValuta, "
        sql = sql & vbCrLf & " tasso,"
        sql = sql & vbCrLf & " progetti.idsede, "
        sql = sql & vbCrLf & " idsedecompetenza"
        ' HAVING filters after grouping, but since IdProposta is a grouping column the result
        ' equals filtering the detail rows to this project.
        sql = sql & vbCrLf & " HAVING"
        sql = sql & vbCrLf & " (IdProposta = " & Id_Progetto & " )"

        EseguiSqlComm(sql)


        sql = "select * from "
        sql = sql & vbCrLf & " Previsionale"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " IdProgetto = " & Id_Progetto
        ' The keyset cursor with pessimistic locking lets each row be edited and saved in place
        ' through the shared rrcd1 recordset.
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        Do While Not rrcd1.EOF
            ' Rows lacking a budget, end date or payment id get no computed due date, yet Update
            ' still runs for every row.
            If Not IsNt(rrcd1.Fields("BudgetEuro").Value) And Not IsNt(rrcd1.Fields("EndDate").Value) And Not IsNt(rrcd1.Fields("IDPagamento").Value) Then
                Calcola_Data_scadenza(rrcd1.Fields("BudgetEuro").Value, rrcd1.Fields("EndDate").Value, rrcd1.Fields("IDPagamento").Value)
                ' If Calcola_Data_scadenza leaves no date in DataPagamento(1), the due date falls
                ' back to the row's EndDate.
                If IsDate(DataPagamento(1)) Then
                    rrcd1.Fields("DataScadenza").Value = DataPagamento(1)
                Else
                    rrcd1.Fields("DataScadenza").Value = rrcd1.Fields("EndDate").Value
                End If
            End If
            rrcd1.Update()
            rrcd1.MoveNext()
        Loop
        rrcd1.Close()
        Close_rrcd()
    End Sub
End Module
