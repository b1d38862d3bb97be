' Sums debit minus credit in the rendiconto columns for one account of mastro 4 over a period set
' relative to DataInizio, optionally narrowed by site and currency. The query is built as text in
' the shared sql variable and run on the shared connection cn. It leaves out every transaction
' that also posts to the opening or closing accounts. With SpCash it keeps only transactions that
' also involve a C.IV.% account, a contact, or an allocation row. The column read back is chosen
' by the report currency of the account's linked project.
Imports System.Data.OleDb
Imports System.Management
Partial Module StampaRicevuta

    ''' <summary>
    ''' Returns 0 when no row comes back or the sum is null. Prima wins over Dopo when both are set;
    ''' with neither, only the month of DataInizio is summed.
    ''' </summary>
    Public Function F_SpesoMensileRendiconto(ByRef C_Conto As Double, ByRef DataInizio As Date, ByRef Prima As Boolean, ByRef Dopo As Boolean, ByRef SpCash As Boolean, ByRef C_Valuta As Double, ByRef C_Sede As Double) As Double
        Dim Rs As ADODB.Recordset
        F_SpesoMensileRendiconto = 0
        sql = "Select "
        sql = sql & vbCrLf & " sum (Darerendiconto-avererendiconto) As darer,"
        sql = sql & vbCrLf & " sum (Darerendiconto-avererendiconto) As dare"
        sql = sql & vbCrLf & " from partitadoppia inner join conti on conti.idconto= partitadoppia.idconto"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " partitadoppia.idconto = " & C_Conto
        sql = sql & vbCrLf & " and conti.idmastro = 4 "
        ' Site and currency filters are added only when IsNt does not flag the value, so a flagged
        ' value sums across all sites or currencies.
        If Not IsNt(C_Sede) Then sql = sql & vbCrLf & " AND idsedeamm = " & C_Sede
        If Not IsNt(C_Valuta) Then sql = sql & vbCrLf & " AND idValuta = " & C_Valuta
        ' For a DataInizio in year Y, Prima gives years before Y, narrowed to exactly Y-1 when
        ' Id_Progetto is 10000001.
        If Prima Then
            If Id_Progetto = 10000001 Then
                sql = sql & vbCrLf & " and year(datatransazione) = " & (Year(DataInizio) - 1)
            Else
                sql = sql & vbCrLf & " and year(datatransazione) < " & Year(DataInizio)
            End If
        ElseIf Dopo Then
            ' Dopo gives years after Y, narrowed to exactly Y+1 when Id_Progetto is 1001.
            If Id_Progetto = 1001 Then
                sql = sql & vbCrLf & " and year(datatransazione) = " & (Year(DataInizio) + 1)
            Else
                sql = sql & vbCrLf & " and year(datatransazione) > " & Year(DataInizio)
            End If
        Else
            ' For a March DataInizio this runs from DateSerial(y,3,1) to DateSerial(y,4,0), where
            ' day 0 of April resolves to the last day of March.
            sql = sql & vbCrLf & " and datatransazione between " & StringaData(DateSerial(Year(DataInizio), Month(DataInizio), 1))
            sql = sql & vbCrLf & " and " & StringaData(DateSerial(Year(DataInizio), Month(DataInizio) + 1, 0))
        End If
        'controllo che non sia un giroconto
        sql = sql & vbCrLf & " and  (NOT EXISTS"
        ' The match is on transaction number and site together, so equal transaction numbers at
        ' different sites do not exclude each other.
        sql = sql & vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " (B.NumeroTransazione =  partitadoppia.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede =  partitadoppia.idsede)"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " or b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & ")))  "

        ' The three EXISTS branches are joined by OR, so a transaction passes if it meets any one
        ' of them.
        If SpCash Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " ( "
            sql = sql & vbCrLf & "  EXISTS"
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & "SELECT  C.idconto FROM  " & NomeContabilità & " AS C "
            sql = sql & vbCrLf & "inner join conti On C.idconto = conti.idconto "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " conti.idgruppi like 'C.IV.%'"
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " ("
            ' Each subquery links back to the outer row through the table name held in
            ' NomeContabilità.
            sql = sql & vbCrLf & " " & NomeContabilità & ".NumeroTransazione = c.NumeroTransazione"
            sql = sql & vbCrLf & " AND " & NomeContabilità & ".IdSede = c.IdSede "
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " or "
            sql = sql & vbCrLf & " ( "
            sql = sql & vbCrLf & "  EXISTS"
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & "SELECT  Z.idcontatto FROM  " & NomeContabilità & " AS Z "
            sql = sql & vbCrLf & "inner join contatti On Z.idcontatto = contatti.idcontatto "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " z.idcontatto > 0 "
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & " " & NomeContabilità & ".NumeroTransazione = z.NumeroTransazione"
            sql = sql & vbCrLf & " AND " & NomeContabilità & ".IdSede = z.IdSede "
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " or "
            sql = sql & vbCrLf & " ( "
            sql = sql & vbCrLf & "  EXISTS"
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & "SELECT numerotransazione from   PartitaDoppiaRipartizioni AS Z "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & " (" & NomeContabilità & ".NumeroTransazione = z.NumeroTransazione"
            sql = sql & vbCrLf & " AND " & NomeContabilità & ".IdSede = z.IdSede )"
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " )"
        End If

        Rs = New ADODB.Recordset
        ' The query has no GROUP BY, so it returns a single row that holds null sums when nothing
        ' matches.
        Rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
        If Not Rs.EOF Then
            ' dare is read when F_ValutaReport of the linked project returns 1001, and darer in
            ' every other case.
            If F_ValutaReport(Progetto_Collegato(C_Conto)) = 1001 Then
                If Not IsNt(Rs.Fields("dare").Value) Then F_SpesoMensileRendiconto = CDbl(Rs.Fields("dare").Value)
            Else
                If Not IsNt(Rs.Fields("darer").Value) Then F_SpesoMensileRendiconto = CDbl(Rs.Fields("darer").Value)
            End If
        End If
        Rs.Close()

    End Function

End Module
