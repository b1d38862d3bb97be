' Maintains the definito flag of transfer entries and a FIFO copy of one project's ledger rows,
' using SQL text built in the module-level sql and run on the shared connection cn.
' AggiornaTrasferimenti marks transactions that touch the transfer account after the date from
' LaDataDef. InsertPDFiFo rebuilds the PartitaDoppiaFiFo rows of one project and date range from
' the ledger table named in NomeContabilità. AggiornaNumFifo then gives each copied transaction
' that lacks a temporary number the next value of the module-level counter NumFifo, so it is meant
' to run after the copy.
Imports ADODB

Partial Module GestionecambiProgetto

    Public Sub AggiornaTrasferimenti(ByRef C_Progetto As Double)
        Dim rs As ADODB.Recordset

        If IsNt(C_Progetto) Then Exit Sub

        ' The default is written into the module variable, so it stays set and InsertPDFiFo reads
        ' the same table name afterwards.
        If IsNt(NomeContabilità) Then
            NomeContabilità = "PartitaDoppia"
        End If

        rs = rrcd10
        ' Picks the project's rows on the account from IdContoTransfers that are dated strictly
        ' after LaDataDef; rows on or before that date are left as they are.
        rs.Open("select * from " & NomeContabilità _
                             & " where  idprogettorendiconto = " & C_Progetto _
                             & " and  idconto = " & IdContoTransfers() _
                             & " and datatransazione > " & StringaData(LaDataDef()), cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


        ' Each row found marks its whole transaction, because the update filters only on number
        ' and office. Every leg with that pair gets definito = 1, whatever its project or account.
        ' For example, a transfer numbered 40 at office 3 with a second leg on a cost account sets
        ' both legs. A transaction with two transfer-account legs is simply updated twice.
        Do While Not rs.EOF

            sql = "Update " & NomeContabilità & " set"

            sql = sql & vbCrLf & " definito = 1"
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " numerotransazione = " & rs!numerotransazione
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " idsede = " & rs!idsede

            cn.Execute(sql)

            rs.MoveNext()
        Loop
        rs.Close()
        rs = Nothing

        ' From here errors are ignored, so if the final update fails the marks made by the loop
        ' remain and the sub returns normally.
        On Error Resume Next

        ' Second pass: a project row dated after LaDataDef gets definito = 1 when any row with the
        ' same number and office already has definito -1 or 1. The subquery's unqualified columns
        ' belong to PP, and the table-named ones refer to the outer row. For example, legs A
        ' (definito -1) and B (definito 0) of one transaction both end at 1, since A also matches
        ' itself.
        sql = "update     " & NomeContabilità & " set definito = 1 where exists (select definito from " & NomeContabilità & " PP"
        sql = sql & vbCrLf & " where numerotransazione = " & NomeContabilità & ".numerotransazione and idsede= " & NomeContabilità & ".idsede and (definito = -1 OR  definito = 1))"

        sql = sql & vbCrLf & " and  "
        sql = sql & vbCrLf & " idprogettorendiconto = " & C_Progetto
        sql = sql & vbCrLf & " and  "
        sql = sql & vbCrLf & " datatransazione > " & StringaData(LaDataDef())

        cn.Execute(sql)

    End Sub

    ''' <summary>
    ''' Option5 picks the date that bounds the range, DataReport when True and datatransazione
    ''' otherwise. The same choice is applied to both deletes and to the insert, so all three cover
    ''' one set of rows.
    ''' </summary>
    Public Sub InsertPDFiFo(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef Check2 As Boolean, ByRef Option5 As Boolean _
                            , ByRef C_Progetto As Double, ByRef C_Valuta As Double)


        On Error GoTo ERR_Gestion_cambiDati

        ' Clears the project's FIFO rows inside the range. For example, C_Progetto 12 with Option5
        ' True gives where idprogettorendiconto = 12 and DataReport between start and end, with
        ' both ends included.
        sql = "delete  FROM PartitaDoppiaFiFo "

        sql = sql & vbCrLf & " where  "
        sql = sql & vbCrLf & " idprogettorendiconto = " & C_Progetto
        sql = sql & vbCrLf & " and  "

        If Option5 Then

            sql = sql & vbCrLf & " DataReport between "

        Else

            sql = sql & vbCrLf & " datatransazione between "

        End If

        sql = sql & StringaData(DataInizio)

        sql = sql & vbCrLf & " and"
        sql = sql & StringaData(DataFine)

        cn.Execute(sql)


        ' Only FIFO rows of this project inside the range are looked at, so the copies of other
        ' projects and ranges stay. Such a row goes when its IdOrigine no longer matches a
        ' partitadoppia row of this project inside the range.
        sql = " delete from partitadoppiaFiFo"
        sql = sql & vbCrLf & " where NOT exists ( select idtransazione from partitadoppia"
        sql = sql & vbCrLf & " where idtransazione=partitadoppiaFiFo.idorigine"
        sql = sql & vbCrLf & " and  "
        sql = sql & vbCrLf & " idprogettorendiconto = " & C_Progetto
        sql = sql & vbCrLf & " and  "

        If Option5 Then

            sql = sql & vbCrLf & " DataReport between "

        Else

            sql = sql & vbCrLf & " datatransazione between "

        End If

        sql = sql & StringaData(DataInizio)

        sql = sql & vbCrLf & " and"
        sql = sql & StringaData(DataFine)

        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " and idprogettorendiconto = " & C_Progetto
        sql = sql & vbCrLf & " and " & If(Option5, "DataReport", "datatransazione") & " between " & StringaData(DataInizio) & " and " & StringaData(DataFine)


        cn.Execute(sql)


        ' Copies the ledger rows of the same project and range into the FIFO table, putting the
        ' source idTransazione in IdOrigine and 0 in DareRendiconto and AvereRendiconto. The
        ' column list and the select list match by position, so a column added to one needs its
        ' partner at the same place in the other. numerotransazionetemp is not listed, so new rows
        ' take the column default, and those left null or 0 are the ones AggiornaNumFifo numbers.
        sql = "Insert into PartitaDoppiaFiFo "

        sql = sql & vbCrLf & "           (IdOrigine"
        sql = sql & vbCrLf & "           ,[NumeroTransazione]"
        sql = sql & vbCrLf & "           ,[DataTransazione]"
        sql = sql & vbCrLf & "           ,[IDConto]"
        sql = sql & vbCrLf & "           ,[IDContatto]"
        sql = sql & vbCrLf & "           ,[IdValuta]"
        sql = sql & vbCrLf & "           ,[ImportoDepositi]"
        sql = sql & vbCrLf & "           ,[ImportoPrelievi]"
        sql = sql & vbCrLf & "           ,[Description]"
        sql = sql & vbCrLf & "           ,[Ref_Nr]"
        sql = sql & vbCrLf & "           ,[EuroDepositi]"
        sql = sql & vbCrLf & "           ,[EuroPrelievi]"
        sql = sql & vbCrLf & "           ,[DareRendiconto]"
        sql = sql & vbCrLf & "           ,[AvereRendiconto]"
        sql = sql & vbCrLf & "           ,[IdProgetto]"
        sql = sql & vbCrLf & "           ,[DataReport]"
        sql = sql & vbCrLf & "           ,[Spunta]"
        sql = sql & vbCrLf & "           ,[Correzione]"
        sql = sql & vbCrLf & "           ,[Definito]"
        sql = sql & vbCrLf & "           ,[IdSede]"
        sql = sql & vbCrLf & "           ,[IdProgettoAdmin]"
        sql = sql & vbCrLf & "           ,[ComodoAutoNumberSede]"
        sql = sql & vbCrLf & "           ,[idSedeLocale]"
        sql = sql & vbCrLf & "           ,[idprogettorendiconto]"
        sql = sql & vbCrLf & "           ,[idgruppo]"
        sql = sql & vbCrLf & "           ,[SezIva]"
        sql = sql & vbCrLf & "           ,[TipoIva]"
        sql = sql & vbCrLf & "           ,[NumeroFattura]"
        sql = sql & vbCrLf & "           ,[NumeroFatturaAcquisto]"
        sql = sql & vbCrLf & "           ,[DataFattura]"
        sql = sql & vbCrLf & "           ,[TraIva]"
        sql = sql & vbCrLf & "           ,[Aliquota]"
        sql = sql & vbCrLf & "           ,[QuotaDeduzione]"
        sql = sql & vbCrLf & "           ,[TassoCambio]"
        sql = sql & vbCrLf & "           ,[IdSedeCompetenza]"
        sql = sql & vbCrLf & "           ,[IdSedeAmm]"
        sql = sql & vbCrLf & "           ,[IsoValuta]"
        sql = sql & vbCrLf & "           ,[badge]"
        sql = sql & vbCrLf & "           ,[IdImpegnoDettaglio]"
        sql = sql & vbCrLf & "           ,[DValuta]"
        sql = sql & vbCrLf & "           ,[AValuta])"
        sql = sql & vbCrLf & " SELECT     "
        sql = sql & vbCrLf & "          idTransazione"
        sql = sql & vbCrLf & "           ,[NumeroTransazione]"
        sql = sql & vbCrLf & "           ,[DataTransazione]"
        sql = sql & vbCrLf & "           ,[IDConto]"
        sql = sql & vbCrLf & "           ,[IDContatto]"
        sql = sql & vbCrLf & "           ,[IdValuta]"
        sql = sql & vbCrLf & "           ,[ImportoDepositi]"
        sql = sql & vbCrLf & "           ,[ImportoPrelievi]"
        sql = sql & vbCrLf & "           ,[Description]"
        sql = sql & vbCrLf & "           ,[Ref_Nr]"
        sql = sql & vbCrLf & "           ,[EuroDepositi]"
        sql = sql & vbCrLf & "           ,[EuroPrelievi]"
        sql = sql & vbCrLf & "           ,0"
        sql = sql & vbCrLf & "           ,0"
        sql = sql & vbCrLf & "           ,[IdProgetto]"
        sql = sql & vbCrLf & "           ,[DataReport]"
        sql = sql & vbCrLf & "           ,[Spunta]"
        sql = sql & vbCrLf & "           ,[Correzione]"
        sql = sql & vbCrLf & "           ,[Definito]"
        sql = sql & vbCrLf & "           ,[IdSede]"
        sql = sql & vbCrLf & "           ,[IdProgettoAdmin]"
        sql = sql & vbCrLf & "           ,[ComodoAutoNumberSede]"
        sql = sql & vbCrLf & "           ,[idSedeLocale]"
        sql = sql & vbCrLf & "           ,[idprogettorendiconto]"
        sql = sql & vbCrLf & "           ,[idgruppo]"
        sql = sql & vbCrLf & "           ,[SezIva]"
        sql = sql & vbCrLf & "           ,[TipoIva]"
        sql = sql & vbCrLf & "           ,[NumeroFattura]"
        sql = sql & vbCrLf & "           ,[NumeroFatturaAcquisto]"
        sql = sql & vbCrLf & "           ,[DataFattura]"
        sql = sql & vbCrLf & "           ,[TraIva]"
        sql = sql & vbCrLf & "           ,[Aliquota]"
        sql = sql & vbCrLf & "           ,[QuotaDeduzione]"
        sql = sql & vbCrLf & "           ,[TassoCambio]"
        sql = sql & vbCrLf & "           ,[IdSedeCompetenza]"
        sql = sql & vbCrLf & "           ,[IdSedeAmm]"
        sql = sql & vbCrLf & "           ,[IsoValuta]"
        sql = sql & vbCrLf & "           ,[badge]"
        sql = sql & vbCrLf & "           ,[IdImpegnoDettaglio]"
        sql = sql & vbCrLf & "           ,[DValuta]"
        sql = sql & vbCrLf & "           ,[AValuta]"

        sql = sql & vbCrLf & " From " & NomeContabilità

        sql = sql & vbCrLf & " where  "
        sql = sql & vbCrLf & " idprogettorendiconto = " & C_Progetto
        sql = sql & vbCrLf & " and  "

        If Option5 Then

            sql = sql & vbCrLf & " DataReport between "

        Else

            sql = sql & vbCrLf & " datatransazione between "

        End If

        sql = sql & StringaData(DataInizio)

        sql = sql & vbCrLf & " and"
        sql = sql & StringaData(DataFine)


        On Error GoTo ERR_Gestion_cambiDati

        ' The insert runs last, so the rows just copied are not removed by the deletes above.
        cn.Execute(sql)


        Exit Sub

' After a failed statement the message is shown and the routine ends, so a failed delete
' does not let the insert run.
ERR_Gestion_cambiDati:
        MsgBox(Err.Description)
        Exit Sub

    End Sub

    ''' <summary>
    ''' Gives each transaction (number and office) that has no temporary number (null or 0) the
    ''' next value of NumFifo. NumFifo is module-level and is not reset here. For example, three
    ''' transactions get 1, 2, 3, and a later call with two more gives 4, 5.
    ''' </summary>
    Public Sub AggiornaNumFifo(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef Check2 As Boolean, ByRef Option5 As Boolean _
                            , ByRef C_Progetto As Double, ByRef C_Valuta As Double)
        ' On an error the handler shows the message; NumFifo keeps the increments already made,
        ' and rows already updated keep their numbers.
        On Error GoTo ERR_AggiornaNumFifo

        Dim RR As New ADODB.Recordset

        ' A counter that IsNt reports as unset starts from 0, so the first transaction numbered
        ' gets 1.
        If IsNt(NumFifo) Then
            NumFifo = 0
        End If

        ' Grouping on number and office gives one row per transaction, however many legs it has,
        ' so all legs share one number. Rows that already have a temporary number are skipped, so
        ' transactions numbered by an earlier call keep theirs. There is no ORDER BY, so which
        ' transaction gets which number follows the order in which the database returns the
        ' groups.
        sql = "select numerotransazione, idsede from partitadoppiafifo "
        sql = sql & vbCrLf & " where (numerotransazionetemp is null or numerotransazionetemp = 0 ) "
        sql = sql & vbCrLf & " and idprogettorendiconto=" & C_Progetto
        sql = sql & vbCrLf & " group by numerotransazione, idsede"
        RR.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Do While Not RR.EOF
            NumFifo = NumFifo + 1
            ' The update filters on numerotransazione, office and project. Every FIFO row of this
            ' project with that number and office gets the value.
            sql = "update partitadoppiafifo set numerotransazionetemp = " & NumFifo & " where numerotransazione = " & RR!numerotransazione & " and idsede = " & RR!idsede & " and idprogettorendiconto=" & C_Progetto
            cn.Execute(sql)
            RR.MoveNext()
        Loop
        RR.Close()
        Exit Sub

' CalcolaCambiFiFo calls this under On Error Resume Next, so the error is shown here.
ERR_AggiornaNumFifo:
        MsgBox(Err.Description)
    End Sub

End Module
