' Each function builds one SQL aggregate over the double-entry ledger, runs it through ADODB on
' the shared cn connection, and returns a single Double. The first three functions sum
' DareRendiconto minus AvereRendiconto for a project over one calendar month, or over all years
' before or after a given year. They drop transactions that touch the accounts returned by
' Id_contoApertura, Id_contoChiusuraE and Id_contoChiusuraP. They can also keep only transactions
' that have a C.IV account row or a contact. The last three sum a single year for a project by
' conti.idmastro. Every function returns 0 when the sum is null, and each call overwrites the
' non-local sql or Ssql text.
Imports ADODB

Partial Module StampaRicevuta

    ''' <summary>
    ''' Sums mastri 4 and 1 for rows matched on IdProgettorendiconto. Prima takes precedence over
    ''' Dopo when both are True. When neither is True, only the month of DataInizio is used.
    ''' </summary>
    Public Function F_SpesoMensileProgettoFieldE(ByRef C_Progetto As Double, ByRef DataInizio As Date, ByRef Prima As Boolean, ByRef Dopo As Boolean, ByRef SpCash As Boolean, ByRef C_Sede As Double) As Double
        Dim myRs As Recordset
        F_SpesoMensileProgettoFieldE = 0
        sql = "Select "
        sql = sql & vbCrLf & " sum (DareRendiconto- AvereRendiconto) As dare"
        sql = sql & vbCrLf & " from partitadoppia inner join conti on conti.idconto= partitadoppia.idconto"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " ("
        ' Stringa_Unione is appended without a line break and inside the bracket opened just
        ' above. Any OR terms it carries therefore stay grouped with the project test, before the
        ' AND filters that follow.
        sql = sql & vbCrLf & " IdProgettorendiconto=" & C_Progetto
        If S_Unione = True Then
            sql = sql & Stringa_Unione
        End If
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " and (conti.idmastro = 4 or conti.idmastro =1)"
        ' importato npw
        If IsNt(C_Sede) = False Then
            ' The sede filter is added only when IsNt is False for C_Sede. The idsedeamm column is
            ' written unqualified.
            sql = sql + vbCrLf & "               AND idsedeamm = " & C_Sede
        End If
        ' end importato npw

        If Prima = True Then
            sql = sql & vbCrLf & " and year(datatransazione) < " & Year(DataInizio)
        ElseIf Dopo = True Then
            sql = sql & vbCrLf & " and year(datatransazione) > " & Year(DataInizio)
        Else
            ' The month window runs from day 1 to DateSerial(year, month + 1, 0), where day 0
            ' rolls back to the last day of the previous month. For month 2 of a non-leap year
            ' this gives day 28. For month 12 it gives DateSerial(year, 13, 0), the last day of
            ' December of the same year. BETWEEN includes both ends.
            sql = sql & vbCrLf & " and datatransazione between " & StringaData(DateSerial(Year(DataInizio), Month(DataInizio), 1))
            sql = sql & vbCrLf & " and " & StringaData(DateSerial(Year(DataInizio), Month(DataInizio) + 1, 0))
        End If
        ' Whole transactions are excluded here. A row is dropped if any row with the same
        ' NumeroTransazione and idsede is posted on one of the three accounts, so all rows of such
        ' a transaction go together.
        sql = sql & vbCrLf & " and  (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " (B.NumeroTransazione =  partitadoppia.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede =  partitadoppia.idsede)"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " or b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & ")))  "
        ' When SpCash is set, a transaction is kept only if the table named by NomeContabilità
        ' has, for the same NumeroTransazione and IdSede, either a row on an account whose
        ' idgruppi starts with 'C.IV.' or a row with idcontatto above 0. These alternatives are
        ' ORed inside one bracket, which is closed just before the query is opened.
        If SpCash = True Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " ( "
            sql = sql & vbCrLf & "  EXISTS"
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & "SELECT  c.idconto FROM  " & NomeContabilità & " AS C "
            sql = sql & vbCrLf & "inner join conti On C.idconto = conti.idconto "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " conti.idgruppi like 'C.IV.%'"
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & " " & NomeContabilità & ".NumeroTransazione = c.NumeroTransazione"
            sql = sql & vbCrLf & " AND " & NomeContabilità & ".IdSede = c.IdSede "
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " or "
            sql = sql & vbCrLf & " ( "
            sql = sql & vbCrLf & "  EXISTS"
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & "SELECT  idcontatto FROM  " & NomeContabilità & " AS Z "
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

            ' Project codes above 10000001 get a third alternative, which accepts any transaction
            ' with a row in PartitaDoppiaRipartizioni. For example, 10000002 gets it and 10000001
            ' does not.
            If C_Progetto > 10000001 Then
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
            End If

            sql = sql & vbCrLf & " )"

        End If
        ' A SUM with no GROUP BY returns one row even when nothing matches, with a null value. So
        ' it is the IsNt test, not EOF, that normally turns an empty match into 0.
        myRs = New Recordset
        myRs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
        F_SpesoMensileProgettoFieldE = 0
        If myRs.EOF = False Then
            If IsNt(myRs!dare.Value) = False Then
                F_SpesoMensileProgettoFieldE = myRs!dare.Value
            End If
        End If
        myRs.Close()
    End Function

    ''' <summary>
    ''' Follows the same steps as F_SpesoMensileProgettoFieldE with these differences: it matches
    ''' partitadoppia.IdProgetto, takes only mastro 4, appends Stringa_UnioneP, and has no
    ''' PartitaDoppiaRipartizioni alternative. C_Sede defaults to 0, and whether 0 skips the sede
    ''' filter is decided by IsNt.
    ''' </summary>
    Public Function F_SpesoMensileProgetto(ByRef C_Progetto As Double, ByRef DataInizio As Date, ByRef Prima As Boolean, ByRef Dopo As Boolean, ByRef SpCash As Boolean, Optional ByRef C_Sede As Double = 0) As Double
        Dim myRs As Recordset
        Dim Sp As String
        sql = "Select "
        sql = sql & vbCrLf & " sum (DareRendiconto- AvereRendiconto) As dare"
        sql = sql & vbCrLf & " from partitadoppia inner join conti on conti.idconto= partitadoppia.idconto"
        sql = sql & vbCrLf & " where "
        ' Qualifies column names that follow a space and begin with lowercase "id", so they refer
        ' to partitadoppia and not to conti, which also has idconto. For example, " or
        ' idprogetto=7" becomes " or partitadoppia.idprogetto=7". Replace compares by case by
        ' default, so " IdProgetto" is left unchanged.
        Sp = Replace(Stringa_UnioneP, " id", " partitadoppia.id")
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " partitadoppia.IdProgetto=" & C_Progetto
        If S_Unione = True Then
            sql = sql & Sp
        End If
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " and conti.idmastro = 4 "
        ' importato npw
        If IsNt(C_Sede) = False Then
            sql = sql + vbCrLf & "               AND idsedeamm = " & C_Sede
        End If
        ' end importato npw

        If Prima = True Then
            sql = sql & vbCrLf & " and year(datatransazione) < " & Year(DataInizio)
        ElseIf Dopo = True Then
            sql = sql & vbCrLf & " and year(datatransazione) > " & Year(DataInizio)
        Else
            sql = sql & vbCrLf & " and datatransazione between " & StringaData(DateSerial(Year(DataInizio), Month(DataInizio), 1))
            sql = sql & vbCrLf & " and " & StringaData(DateSerial(Year(DataInizio), Month(DataInizio) + 1, 0))
        End If
        sql = sql & vbCrLf & " and  (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " (B.NumeroTransazione =  partitadoppia.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede =  partitadoppia.idsede)"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " or b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & ")))  "
        ' This is the same cash-or-contact filter as in the first function. Its outer bracket
        ' closes on the last appended line of the block.
        If SpCash = True Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " ( "
            sql = sql & vbCrLf & "  EXISTS"
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & "SELECT  c.idconto FROM  " & NomeContabilità & " AS C "
            sql = sql & vbCrLf & "inner join conti On C.idconto = conti.idconto "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " conti.idgruppi like 'C.IV.%'"
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & " " & NomeContabilità & ".NumeroTransazione = c.NumeroTransazione"
            sql = sql & vbCrLf & " AND " & NomeContabilità & ".IdSede = c.IdSede "
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " or "
            sql = sql & vbCrLf & " ( "
            sql = sql & vbCrLf & "  EXISTS"
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & "SELECT  idcontatto FROM  " & NomeContabilità & " AS Z "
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
            sql = sql & vbCrLf & " )"
        End If
        myRs = New Recordset
        myRs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
        F_SpesoMensileProgetto = 0
        If myRs.EOF = False Then
            If IsNt(myRs!dare.Value) = False Then
                F_SpesoMensileProgetto = myRs!dare.Value
            End If
        End If
        myRs.Close()
    End Function

    ''' <summary>
    ''' C_Conto is compared with partitadoppia.IdProgetto. The sede filter comes from the shared
    ''' F_sede value tested against idsedecompetenza, not from a parameter.
    ''' </summary>
    Public Function F_SpesoMensileProgettoLoco(ByRef C_Conto As Double, ByRef DataInizio As Date, ByRef Prima As Boolean, ByRef Dopo As Boolean, ByRef SpCash As Boolean) As Double
        Dim myRs As Recordset
        Dim Sp As String
        sql = "Select "
        sql = sql & vbCrLf & " sum (DareRendiconto- AvereRendiconto) As dare"
        sql = sql & vbCrLf & " from partitadoppia inner join conti on conti.idconto= partitadoppia.idconto"
        sql = sql & vbCrLf & " where "
        Sp = Replace(Stringa_UnioneP, " id", " partitadoppia.id")
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " partitadoppia.IdProgetto=" & C_Conto
        If S_Unione = True Then
            sql = sql & Sp
        End If
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " and conti.idmastro = 4 "
        ' F_sede is read at call time, so changing it elsewhere changes what this query returns.
        If IsNt(F_sede) = False Then
            sql = sql & vbCrLf & " AND idsedecompetenza = " & F_sede
        End If
        If Prima = True Then
            sql = sql & vbCrLf & " and year(datatransazione) < " & Year(DataInizio)
        ElseIf Dopo = True Then
            sql = sql & vbCrLf & " and year(datatransazione) > " & Year(DataInizio)
        Else
            sql = sql & vbCrLf & " and datatransazione between " & StringaData(DateSerial(Year(DataInizio), Month(DataInizio), 1))
            sql = sql & vbCrLf & " and " & StringaData(DateSerial(Year(DataInizio), Month(DataInizio) + 1, 0))
        End If
        sql = sql & vbCrLf & " and  (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " (B.NumeroTransazione =  partitadoppia.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede =  partitadoppia.idsede)"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " or b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & ")))  "
        If SpCash = True Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " ( "
            sql = sql & vbCrLf & "  EXISTS"
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & "SELECT  C.idconto FROM  " & NomeContabilità & " AS C "
            sql = sql & vbCrLf & "inner join conti On C.idconto = conti.idconto "
            sql = sql & vbCrLf & " where ("
            ' This pattern requires idgruppi to begin with 'C.IV.' and end with '.2'. For example,
            ' 'C.IV.1.2' matches and 'C.IV.1' does not, which is narrower than the 'C.IV.%' used
            ' in the other two functions.
            sql = sql & vbCrLf & " conti.idgruppi like 'C.IV.%.2'"
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " ("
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
            ' The contact alternative joins contatti and also requires idstato above 1, so a
            ' contact with idstato 0 or 1 does not qualify the transaction.
            sql = sql & vbCrLf & "inner join contatti On Z.idcontatto = contatti.idcontatto "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " z.idcontatto > 0 and contatti.idstato > 1"
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & " " & NomeContabilità & ".NumeroTransazione = z.NumeroTransazione"
            sql = sql & vbCrLf & " AND " & NomeContabilità & ".IdSede = z.IdSede "
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " )"
        End If
        myRs = New Recordset
        myRs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
        F_SpesoMensileProgettoLoco = 0
        If myRs.EOF = False Then
            If IsNt(myRs!dare.Value) = False Then
                F_SpesoMensileProgettoLoco = myRs!dare.Value
            End If
        End If
        myRs.Close()
    End Function

    ''' <summary>
    ''' Sums Dare minus Avere for year Anno on mastro 3 rows whose idgruppi falls in the listed
    ''' groups. Only transactions that contain a row on the Id_contoApertura account are counted.
    ''' </summary>
    Public Function F_AperturaCrediti(ByRef Anno As Integer, ByRef C_Progetto As Double) As Double

        F_AperturaCrediti = 0

        ' If IsNt flags Anno or C_Progetto, the function returns the 0 set above without querying.
        If IsNt(Anno) = True Then
            Exit Function
        End If
        If IsNt(C_Progetto) = True Then
            Exit Function
        End If

        ' Assigning NomeContabilità here changes the shared value for every later caller too,
        ' including the cash filters of the monthly functions.
        If IsNt(NomeContabilità) = True Then
            NomeContabilità = "Partitadoppia"
        End If

        ' Under On Error Resume Next, a failing Open or field read does not raise. Execution moves
        ' to the next statement and the result normally stays at the 0 already assigned.
        On Error Resume Next
        Ssql = " SELECT "
        Ssql = Ssql & vbCrLf & " CAST(SUM(M.DareRendiconto-M.AvereRendiconto)  AS decimal(18, 2)) "
        Ssql = Ssql & vbCrLf & " AS BudgetRealizzato"
        Ssql = Ssql & " FROM         " & NomeContabilità & " M"
        Ssql = Ssql & vbCrLf & " inner join conti on conti.idconto= M.idconto "
        Ssql = Ssql & vbCrLf & " where exists "
        Ssql = Ssql & " (select numerotransazione  from " & NomeContabilità & " P "
        Ssql = Ssql & vbCrLf & " where p.numerotransazione = m.numerotransazione"
        Ssql = Ssql & vbCrLf & " and p.idsede = m.idsede"
        Ssql = Ssql & " and  p.idconto =" & Id_contoApertura()
        Ssql = Ssql & vbCrLf & " )"
        ' Anno and C_Progetto are concatenated into the text as they are. The year test applies to
        ' every matched row, so an opening transaction is counted only in the year of its own
        ' date.
        Ssql = Ssql & " and  Year(M.datatransazione) = " & Anno
        Ssql = Ssql & " and  M.idprogettorendiconto = " & C_Progetto
        Ssql = Ssql & vbCrLf & " and  conti.idmastro = 3"
        ' How the patterns work: 'C.I' has no wildcard and matches only 'C.I' exactly. 'C.I.%'
        ' matches subgroups such as 'C.I.2'. 'C.II%' already matches 'C.III' values as well.
        ' 'C.IV' and its subgroups match none of these patterns.
        Ssql = Ssql & vbCrLf & " and  (conti.idgruppi like 'C.I'"
        Ssql = Ssql & vbCrLf & " or conti.idgruppi like 'C.I.%'"
        Ssql = Ssql & vbCrLf & " or conti.idgruppi like 'C.II%'"
        Ssql = Ssql & vbCrLf & " or conti.idgruppi like 'C.III%'"
        Ssql = Ssql & vbCrLf & ")"
        ' Reads through the shared rc recordset rather than a local one. It closes rc before
        ' returning so the next function can reopen it.
        With rc
            .Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            If .EOF = False Then
                If IsNt(.Fields!BudgetRealizzato.Value) = False Then
                    F_AperturaCrediti = .Fields!BudgetRealizzato.Value
                End If
            End If
            .Close()
        End With

    End Function

    ''' <summary>
    ''' Credit-positive sum, Avere minus Dare, for year Anno on mastro 1 rows matched on
    ''' idprogettorendiconto. There are no sede, union or opening/closing filters. For example, a
    ''' row with Avere 500 and Dare 0 adds 500, and the CAST rounds the total to two decimals.
    ''' </summary>
    Public Function F_ProventiDonaz(ByRef Anno As Integer, ByRef C_Progetto As Double) As Double

        F_ProventiDonaz = 0

        If IsNt(Anno) = True Then
            Exit Function
        End If
        If IsNt(C_Progetto) = True Then
            Exit Function
        End If

        ' This has the same fallback as in F_AperturaCrediti, so the shared table name stays set
        ' after the call.
        If IsNt(NomeContabilità) = True Then
            NomeContabilità = "Partitadoppia"
        End If

        On Error Resume Next
        Ssql = " SELECT "
        Ssql = Ssql & vbCrLf & " CAST(SUM(M.AvereRendiconto - M.DareRendiconto)  AS decimal(18, 2)) "
        Ssql = Ssql & vbCrLf & " AS BudgetRealizzato"
        Ssql = Ssql & " FROM         " & NomeContabilità & " M"
        Ssql = Ssql & vbCrLf & " inner join conti on conti.idconto= M.idconto "
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & "  Year(M.datatransazione) = " & Anno
        Ssql = Ssql & " and  M.idprogettorendiconto = " & C_Progetto
        Ssql = Ssql & vbCrLf & " and  conti.idmastro = 1"
        With rc
            .Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            If .EOF = False Then
                If IsNt(.Fields!BudgetRealizzato.Value) = False Then
                    F_ProventiDonaz = .Fields!BudgetRealizzato.Value
                End If
            End If
            .Close()
        End With
    End Function

    ''' <summary>
    ''' Follows F_ProventiDonaz but takes mastro 4 and matches idprogetto rather than
    ''' idprogettorendiconto. The sign is still Avere minus Dare, so a row with Dare 200 and Avere 0
    ''' contributes -200. This is the opposite sign to the Dare minus Avere sums of the monthly
    ''' functions.
    ''' </summary>
    Public Function F_OneriDonaz(ByRef Anno As Integer, ByRef C_Progetto As Double) As Double

        F_OneriDonaz = 0

        If IsNt(Anno) = True Then
            Exit Function
        End If
        If IsNt(C_Progetto) = True Then
            Exit Function
        End If

        If IsNt(NomeContabilità) = True Then
            NomeContabilità = "Partitadoppia"
        End If

        On Error Resume Next
        Ssql = " SELECT "
        Ssql = Ssql & vbCrLf & " CAST(SUM(M.AvereRendiconto - M.DareRendiconto)  AS decimal(18, 2)) "
        Ssql = Ssql & vbCrLf & " AS BudgetRealizzato"
        Ssql = Ssql & " FROM         " & NomeContabilità & " M"
        Ssql = Ssql & vbCrLf & " inner join conti on conti.idconto= M.idconto "
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & "  Year(M.datatransazione) = " & Anno
        Ssql = Ssql & " and  M.idprogetto = " & C_Progetto
        Ssql = Ssql & vbCrLf & " and  conti.idmastro = 4"
        ' The null check covers a year with no matching rows, where the single aggregate row holds
        ' a null and the result stays 0.
        With rc
            .Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            If .EOF = False Then
                If IsNt(.Fields!BudgetRealizzato.Value) = False Then
                    F_OneriDonaz = .Fields!BudgetRealizzato.Value
                End If
            End If
            .Close()
        End With
    End Function

End Module
