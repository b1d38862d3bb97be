' Totals ledger spending for forecast reports. Each function checks its arguments with IsNt and
' IsDate and returns 0 if any check fails. It then builds a SQL SUM query as text over the
' double-entry table, runs it through ADODB on the shared connection cn, and reads the summed
' column back. Dates enter the SQL through StringaData. Every function returns 0 when the query
' gives no row or a NULL sum, so callers cannot tell "nothing spent" apart from "invalid input".
Partial Module PerExcel_Previsionali


    ''' <summary>
    ''' Sums deposits minus withdrawals on accounts of mastro 4 for one site between DIni and DFin.
    ''' Accounts that already have a yearly forecast for Anno are left out, so the result is the
    ''' spending that no forecast covers.
    ''' </summary>
    Public Function F_SpesoPeriodoNonPrevisto(ByRef DIni As Date, ByRef DFin As Date, ByRef C_Sede As Double, ByRef Anno As Integer) As Double
        Dim Sql As String
        Dim Tabella As String
        F_SpesoPeriodoNonPrevisto = 0

        If IsNt(DIni) Then Exit Function
        If IsNt(C_Sede) Then Exit Function
        If IsNt(Anno) Then Exit Function
        If Not IsDate(DIni) Then Exit Function
        If IsNt(DFin) Then Exit Function
        If Not IsDate(DFin) Then Exit Function

        Dim XRs As New ADODB.Recordset
        Tabella = "Partitadoppia"
        ' DateSerial drops the time of day so that BETWEEN starts at midnight. Because DIni is
        ' ByRef, the caller's variable is overwritten with the truncated date; DFin keeps whatever
        ' time it carries.
        DIni = DateSerial(Year(DIni), Month(DIni), Day(DIni))

        Tabella = "Partitadoppia"
        Sql = "select "
        Sql = Sql & " sum (eurodepositi-europrelievi) As speso"
        Sql = Sql & " from " & Tabella
        Sql = Sql & " INNER JOIN CONTI ON conti.idconto=partitadoppia.idconto"
        Sql = Sql & " where conti.idmastro =4"
        Sql = Sql & " and idsedecompetenza =" & C_Sede
        Sql = Sql & " and DataReport  between  " & StringaData(DIni) & " and  " & StringaData(DFin)

        ' This correlated NOT EXISTS removes an account only if previsionaleanno holds a row for
        ' it with the same year as Anno. A forecast row for a different year does not exclude the
        ' account.
        Sql = Sql & " and not   exists (select idconto from previsionaleanno where previsionaleanno.idconto= " & Tabella & ".idconto"
        Sql = Sql & " and anno =" & Anno & ")"

        XRs.Open(Sql, cn, 3, 2)
        ' A SUM with no matching rows still returns one row whose value is NULL, which is why the
        ' NULL test is needed to keep the result at 0.
        If Not XRs.EOF Then
            If Not IsNt(XRs.Fields("Speso").Value) Then
                F_SpesoPeriodoNonPrevisto = XRs.Fields("Speso").Value
            End If
        End If
        XRs.Close()
        XRs = Nothing
    End Function


    ''' <summary>
    ''' Returns an account's movements from the first of data's month up to data's own day. For
    ''' example, data on the 17th gives the range 1 to 17 of that month.
    ''' </summary>
    Public Function F_SpesoContoValutaMese(ByRef C_Conto As Double, ByRef data As Date, ByRef C_Valuta As Double) As Double
        Dim Sql As String
        Dim NomeContabilità As String
        Dim DIni As Date
        Dim DFin As Date
        F_SpesoContoValutaMese = 0

        If IsNt(C_Conto) Then Exit Function
        If IsNt(data) Then Exit Function
        If IsNt(C_Valuta) Then Exit Function
        If IsNt(data) Then Exit Function
        If Not IsDate(data) Then Exit Function

        Dim XRs As New ADODB.Recordset
        NomeContabilità = "Partitadoppia"
        DIni = DateSerial(Year(data), Month(data), 1)
        DFin = DateSerial(Year(data), Month(data), Day(data))
        ' Both branches pick the same table, so C_Valuta only affects the early exit and never
        ' changes the query.
        Select Case C_Valuta
            Case 1001 : NomeContabilità = "Partitadoppia"
            Case Else : NomeContabilità = "Partitadoppia"
        End Select
        Sql = "select "
        Sql = Sql & " sum (Darerendiconto-avererendiconto) As spesor,"
        Sql = Sql & " sum (eurodepositi-europrelievi) As speso"
        Sql = Sql & " from " & NomeContabilità
        Sql = Sql & " where idconto = " & C_Conto

        Sql = Sql & " and DataReport  between  " & StringaData(DIni) & " and  " & StringaData(DFin)

        XRs.Open(Sql, cn, 3, 2)
        If Not XRs.EOF Then
            If Not IsNt(XRs.Fields("Speso").Value) Then
                F_SpesoContoValutaMese = XRs.Fields("Speso").Value
            End If
            ' Spesor is read after Speso and replaces it whenever it is not NULL. The euro sum is
            ' therefore returned only when the reporting-currency sum is NULL.
            If Not IsNt(XRs.Fields("Spesor").Value) Then
                F_SpesoContoValutaMese = XRs.Fields("Spesor").Value
            End If
        End If
        XRs.Close()
        XRs = Nothing
    End Function


    ''' <summary>
    ''' Sums a project's movements on mastro 1 and mastro 4 accounts, optionally filtered by year
    ''' comparison, month and administrative site. The total comes back in the project's reporting
    ''' currency.
    ''' </summary>
    Public Function F_SpesoProgMese(ByRef C_Sede As Double, ByRef C_Progetto As Double, ByRef Segno As String, ByRef Anno As Integer, ByRef Mese As Integer) As Double
        Dim Sql As String

        F_SpesoProgMese = 0

        If IsNt(C_Progetto) Then Exit Function

        Dim XRs As New ADODB.Recordset
        Sql = "select "
        Sql = Sql & " sum (Darerendiconto-avererendiconto) As spesor,"
        Sql = Sql & " sum (eurodepositi-europrelievi) As speso"
        Sql = Sql & " from partitadoppia P"
        Sql = Sql & " inner join conti C on c.idconto = p.idconto"
        Sql = Sql & " where (C.idmastro = 4 or C.idmastro = 1)"
        If Not IsNt(C_Progetto) Then Sql = Sql & " And (p.idprogetto = " & C_Progetto & ")"

        If Not IsNt(Anno) Then
            ' Segno is pasted straight into the SQL, so only the listed comparison operators are
            ' accepted. Any other value returns 0 without running the query. For example, Segno
            ' "<" and Anno N produce year(datatransazione) <N.
            Select Case Trim(Segno)
                Case "=", "<", ">", "<=", ">=", "<>", "!=", "!<", "!>"
                Case Else : Exit Function
            End Select
            Sql = Sql & " and year(datatransazione) " & Segno & Anno
        End If

        If Not IsNt(Mese) Then Sql = Sql & " and month(datatransazione)=" & Mese

        If Not IsNt(C_Sede) Then Sql = Sql & " and idsedeamm =" & C_Sede
        ' Keeps a movement only if its transaction, matched on both NumeroTransazione and IdSede,
        ' also has one of these: a line on an account whose idgruppi starts with 'C.IV.', a line
        ' linked to a contatti row with idcontatto > 0, or a row in PartitaDoppiaRipartizioni. The
        ' inner alias C shadows the outer C inside the first subquery.
        Sql = Sql & " and ("
        Sql = Sql & " ( "
        Sql = Sql & "  EXISTS"
        Sql = Sql & " ("
        Sql = Sql & "SELECT  C.idconto FROM  partitadoppia AS C "
        Sql = Sql & "inner join conti On C.idconto = conti.idconto "
        Sql = Sql & " where ("
        Sql = Sql & " conti.idgruppi like 'C.IV.%'"
        Sql = Sql & ")"
        Sql = Sql & " and  "
        Sql = Sql & " ("
        Sql = Sql & " P.NumeroTransazione = c.NumeroTransazione"
        Sql = Sql & " AND P.IdSede = c.IdSede "
        Sql = Sql & ")"
        Sql = Sql & " )"
        Sql = Sql & " )"
        Sql = Sql & " or "
        Sql = Sql & " ( "
        Sql = Sql & "  EXISTS"
        Sql = Sql & " ("
        Sql = Sql & "SELECT  Z.idcontatto FROM  partitadoppia AS Z "
        Sql = Sql & "inner join contatti On Z.idcontatto = contatti.idcontatto "
        Sql = Sql & " where ("
        Sql = Sql & " z.idcontatto > 0 "
        Sql = Sql & ")"
        Sql = Sql & " and  "
        Sql = Sql & " ("
        Sql = Sql & " P.NumeroTransazione = z.NumeroTransazione"
        Sql = Sql & " AND P.IdSede = z.IdSede "
        Sql = Sql & ")"
        Sql = Sql & " )"
        Sql = Sql & " )"

        Sql = Sql & " or "
        Sql = Sql & " ( "
        Sql = Sql & "  EXISTS"
        Sql = Sql & " ("
        Sql = Sql & "SELECT numerotransazione from   PartitaDoppiaRipartizioni AS Z "
        Sql = Sql & " where "
        Sql = Sql & " ("
        Sql = Sql & " (P.NumeroTransazione = z.NumeroTransazione"
        Sql = Sql & " AND P.IdSede = z.IdSede )"
        Sql = Sql & ")"
        Sql = Sql & " )"
        Sql = Sql & " )"

        Sql = Sql & " )"

        XRs.Open(Sql, cn, 3, 2)

        If XRs.EOF = False Then
            ' A reporting currency of 1001 returns the euro column speso; every other currency
            ' returns spesor.
            Select Case F_ValutaReport(C_Progetto)
                Case 1001
                    If Not IsNt(XRs.Fields("Speso").Value) Then F_SpesoProgMese = XRs.Fields("Speso").Value
                Case Else
                    If Not IsNt(XRs.Fields("Spesor").Value) Then F_SpesoProgMese = XRs.Fields("Spesor").Value
            End Select
        End If
        XRs.Close()
        XRs = Nothing
    End Function

    ''' <summary>
    ''' Same result as the monthly version but over a seven-day window starting at data, both ends
    ''' included.
    ''' </summary>
    Public Function F_SpesoContoValutaWeek(ByRef C_Conto As Double, ByRef data As Date, ByRef C_Valuta As Double) As Double
        Dim Sql As String
        Dim DIni As Date
        Dim DFin As Date
        F_SpesoContoValutaWeek = 0

        If IsNt(C_Conto) Then Exit Function
        If IsNt(data) Then Exit Function
        If IsNt(C_Valuta) Then Exit Function
        If IsNt(data) Then Exit Function
        If Not IsDate(data) Then Exit Function

        Dim XRs As New ADODB.Recordset
        DIni = DateSerial(Year(data), Month(data), Day(data))
        ' DateSerial carries overflowing days into the next month. For example, day 28 of a 30-day
        ' month gives an end date of the 4th of the following month.
        DFin = DateSerial(Year(data), Month(data), Day(data) + 6)

        Sql = "select "
        Sql = Sql & " sum (Darerendiconto-avererendiconto) As spesor,"
        Sql = Sql & " sum (eurodepositi-europrelievi) As speso"
        Sql = Sql & " from " & NomeContabilità
        Sql = Sql & " where idconto = " & C_Conto

        Sql = Sql & " and DataReport  between  " & StringaData(DIni) & " and  " & StringaData(DFin)

        XRs.Open(Sql, cn, 3, 2)
        If Not XRs.EOF Then
            If Not IsNt(XRs.Fields("Speso").Value) Then
                F_SpesoContoValutaWeek = XRs.Fields("Speso").Value
            End If
            ' As in the monthly function, a non-NULL spesor overrides speso.
            If Not IsNt(XRs.Fields("Spesor").Value) Then
                F_SpesoContoValutaWeek = XRs.Fields("Spesor").Value
            End If
        End If
        XRs.Close()
        XRs = Nothing
    End Function


End Module
