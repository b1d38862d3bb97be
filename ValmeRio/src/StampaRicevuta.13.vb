' Builds SQL Server report views over the ledger table named by the global NomeContabilità, which
' is set to Partitadoppia when IsNt reports it. Each Stampa procedure drops its view and then
' builds a SELECT of ledger columns, including two net amounts cast to two decimals. It appends a
' FROM/WHERE fragment from StringaLoco or StringaSpeseCash and executes the text on the shared
' connection cn through the shared sql variable. StringaSpeseCash filters by date range, the
' current Id_Progetto and a cash condition from StringaFinCash, and it excludes transactions that
' touch opening or closing accounts. Execution errors are swallowed, so callers get no signal when
' a view is not created.
Imports ADODB
Imports System.Management
Partial Module StampaRicevuta
    ''' <summary>
    ''' Returns a fragment starting with FROM that completes a SELECT column list. The date and
    ''' project filters use the outer table name, while the two correlated subqueries alias it C and
    ''' B. Parentheses are opened and closed across separate appends and must stay balanced when
    ''' editing.
    ''' </summary>
    Public Function StringaSpeseCash(ByRef DataInizio As Date, ByRef DataFine As Date) As String
        If IsNt(NomeContabilità) Then
            NomeContabilità = "Partitadoppia"
        End If
        StringaSpeseCash = " FROM "
        StringaSpeseCash = StringaSpeseCash & " " & NomeContabilità
        StringaSpeseCash = StringaSpeseCash & vbCrLf & " where "
        ' DataRep chooses which date column the range applies to. Both branches also put a line
        ' break in front of the whole text, which SQL ignores.
        If DataRep = False Then
            StringaSpeseCash = vbCrLf & StringaSpeseCash & " ( " & NomeContabilità & ".datatransazione "
        Else
            StringaSpeseCash = vbCrLf & StringaSpeseCash & " ( " & NomeContabilità & ".DataReport"
        End If

        StringaSpeseCash = StringaSpeseCash & vbCrLf & " Between "
        ' Date parts are joined without zero padding, so a month or day below ten appears as one
        ' digit; style 102 makes CONVERT read the year first. Both bounds are midnight, so if the
        ' column carries a time of day, rows after midnight on the end day fall outside BETWEEN.
        StringaSpeseCash = StringaSpeseCash & " CONVERT(DATETIME, " & "'" & Year(DataInizio) & "-" & Month(DataInizio) & "-" & Day(DataInizio) & "'" & ", 102)"
        StringaSpeseCash = StringaSpeseCash & vbCrLf & " And"
        StringaSpeseCash = StringaSpeseCash & " CONVERT(DATETIME, " & "'" & Year(DataFine) & "-" & Month(DataFine) & "-" & Day(DataFine) & "'" & ", 102)"
        StringaSpeseCash = StringaSpeseCash & vbCrLf & ") "
        StringaSpeseCash = StringaSpeseCash & vbCrLf & " AND "
        StringaSpeseCash = StringaSpeseCash & vbCrLf & " ("
        StringaSpeseCash = StringaSpeseCash & NomeContabilità & ".idprogetto = " & Id_Progetto
        ' Stringa_UnioneP is appended straight after the project equality inside the same
        ' parentheses, so it must begin with its own SQL operator.
        If S_Unione = True Then
            StringaSpeseCash = StringaSpeseCash & Stringa_UnioneP
        End If
        StringaSpeseCash = StringaSpeseCash & vbCrLf & " )"

        StringaSpeseCash = StringaSpeseCash & vbCrLf & "and "
        StringaSpeseCash = StringaSpeseCash & vbCrLf & " ( "
        ' Keeps a row only if its transaction, identified by NumeroTransazione together with
        ' IdSede, has at least one row joined to conti that satisfies StringaFinCash. The extra
        ' pair of parentheses keeps any OR inside that condition from leaking out.
        StringaSpeseCash = StringaSpeseCash & vbCrLf & "EXISTS"
        StringaSpeseCash = StringaSpeseCash & vbCrLf & " ("
        StringaSpeseCash = StringaSpeseCash & "SELECT  * FROM  " & NomeContabilità & " AS C "
        StringaSpeseCash = StringaSpeseCash & " INNER JOIN conti ON C.IDConto = conti.IdConto"
        StringaSpeseCash = StringaSpeseCash & vbCrLf & " where "
        StringaSpeseCash = StringaSpeseCash & vbCrLf & "("
        StringaSpeseCash = StringaSpeseCash & vbCrLf & "("
        StringaSpeseCash = StringaSpeseCash & StringaFinCash()
        StringaSpeseCash = StringaSpeseCash & vbCrLf & ")"
        StringaSpeseCash = StringaSpeseCash & vbCrLf & " )"
        StringaSpeseCash = StringaSpeseCash & vbCrLf & " and  "
        StringaSpeseCash = StringaSpeseCash & vbCrLf & " ("
        StringaSpeseCash = StringaSpeseCash & " " & NomeContabilità & ".NumeroTransazione = c.NumeroTransazione"
        StringaSpeseCash = StringaSpeseCash & " AND " & NomeContabilità & ".IdSede = c.IdSede "
        StringaSpeseCash = StringaSpeseCash & vbCrLf & ")"

        StringaSpeseCash = StringaSpeseCash & vbCrLf & " ))"

        ' Drops every row of a transaction that has any line on the opening account or on either
        ' closing account; the ids are concatenated into the SQL as literals.
        StringaSpeseCash = StringaSpeseCash & vbCrLf & " and (" & "NOT EXISTS"
        StringaSpeseCash = StringaSpeseCash & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        StringaSpeseCash = StringaSpeseCash & vbCrLf & "  WHERE"
        StringaSpeseCash = StringaSpeseCash & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
        StringaSpeseCash = StringaSpeseCash & " and B.idsede = " & NomeContabilità & ".idsede"
        StringaSpeseCash = StringaSpeseCash & vbCrLf & " and ("
        StringaSpeseCash = StringaSpeseCash & " b.idconto = " & Id_contoApertura()
        StringaSpeseCash = StringaSpeseCash & vbCrLf & " or"
        StringaSpeseCash = StringaSpeseCash & " b.idconto = " & Id_contoChiusuraP()
        StringaSpeseCash = StringaSpeseCash & vbCrLf & " or"
        StringaSpeseCash = StringaSpeseCash & " b.idconto = " & Id_contoChiusuraE()

        ' Closes the account list, the NOT EXISTS subquery and the bracket opened with it.
        StringaSpeseCash = StringaSpeseCash & vbCrLf & " )))  "

    End Function


    ''' <summary>
    ''' Recreates PreparaStampaLoco; of the parameters, only the two dates and SiNo reach the SQL.
    ''' </summary>
    Public Sub StampaSpesoLoco(ByRef Nome_tabella As String, ByRef N_revisione As Integer,
    ByRef N_Interim As Integer, ByRef DateArray1 As Date(),
    ByRef DataFine As Date, ByRef DataInizio As Date,
    Optional ByRef SiNo As Boolean = False)
        Dim sLoco As String
        If IsNt(SiNo) Then
            SiNo = True
        End If
        C_Stato = F_Stato(Id_Progetto)
        ' Dropping a view that does not exist raises an error, which Resume Next discards so the
        ' first run still proceeds.
        On Error Resume Next
        sql = "drop view PreparaStampaLoco"
        cn.Execute(sql)
        If IsNt(NomeContabilità) Then
            NomeContabilità = "Partitadoppia"
        End If
        On Error GoTo 0
        sql = " CREATE VIEW [PreparaStampaLoco] AS "
        sql = sql & vbCrLf & " SELECT TOP 100 PERCENT "
        sql = sql & vbCrLf & " " & NomeContabilità & ".IDConto, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".idValuta, "
        ' StringaData turns each bound into a literal, so every row carries the same DataInizio
        ' and datafine, and idValutaReport repeats the global Id_Valuta.
        sql = sql & StringaData(DataInizio) & " as DataInizio, "
        sql = sql & StringaData(DataFine) & " as datafine, "
        sql = sql & Id_Valuta & " as idValutaReport, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".NumeroTransazione, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".idprogettorendiconto, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".idsedecompetenza, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".datatransazione, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".DataReport, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".description, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".Ref_Nr, "

        ' Net amount per row cast to two decimals: deposits 250 and withdrawals 75.5 give 174.50.
        ' eurodepositi does the same with Dare minus Avere.
        sql = sql & vbCrLf & " cast((" & NomeContabilità & ".importoDepositi-"
        sql = sql & vbCrLf & " " & NomeContabilità & ".importoprelievi) " & " AS decimal(18, 2)) as importoDepositi,"

        sql = sql & vbCrLf & " cast((" & NomeContabilità & ".DareRendiconto-"
        sql = sql & vbCrLf & " " & NomeContabilità & ".AvereRendiconto) " & " AS decimal(18, 2)) as eurodepositi,"

        sql = sql & vbCrLf & " " & NomeContabilità & ".idsede, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".idTransazione"
        sLoco = StringaLoco(DataInizio, DataFine)
        ' With SiNo False the filter uses the transaction date instead of DataReport. Replace
        ' compares case-sensitively by default and acts only on the fragment, so the DataReport
        ' column in the select list stays.
        If SiNo = False Then
            sLoco = Replace(sLoco, "DataReport", "DataTransazione")
        End If
        sql = sql & sLoco

        ' A failed CREATE is skipped by Resume Next and control reaches the end. Because the old
        ' view was dropped first, the view is then missing.
        On Error GoTo errori
        cn.Execute(sql)
        GoTo fineprocedura
errori:
        Resume Next
fineprocedura:
    End Sub


    ''' <summary>
    ''' Uses the same view name as StampaSpesoLoco, but without idValutaReport and idTransazione,
    ''' and it always filters through an unmodified StringaLoco. It does not default
    ''' NomeContabilità, so that global must already be set. The end date comes first in its
    ''' parameters.
    ''' </summary>
    Public Sub StampaSpesoLocoInterim(ByRef DataFine As Date, ByRef DataInizio As Date)
        IdgruppoLeggiCash(IdCassa, IdBanca, idTransf, idTransf1, IdTerzi, IdTerzi1, IdDonor)
        ' Resume Next stays active through the whole text build, until the handler below replaces
        ' it before the CREATE.
        On Error Resume Next
        sql = "drop view PreparaStampaLoco"
        cn.Execute(sql)
        sql = " CREATE VIEW [PreparaStampaLoco] AS "
        sql = sql & vbCrLf & " SELECT TOP 100 PERCENT "
        sql = sql & vbCrLf & " " & NomeContabilità & ".IDConto, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".idValuta, "
        sql = sql & StringaData(DataInizio) & " as DataInizio, "
        sql = sql & StringaData(DataFine) & " as datafine, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".NumeroTransazione, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".idprogettorendiconto, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".idsedecompetenza, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".datatransazione, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".DataReport, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".description, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".Ref_Nr, "

        sql = sql & vbCrLf & " cast((" & NomeContabilità & ".importoDepositi-"
        sql = sql & vbCrLf & " " & NomeContabilità & ".importoprelievi) " & " AS decimal(18, 2)) as importoDepositi,"

        sql = sql & vbCrLf & " cast((" & NomeContabilità & ".DareRendiconto-"
        sql = sql & vbCrLf & " " & NomeContabilità & ".AvereRendiconto) " & " AS decimal(18, 2)) as eurodepositi,"

        sql = sql & vbCrLf & " " & NomeContabilità & ".idsede "
        sql = sql & StringaLoco(DataInizio, DataFine)
        On Error GoTo errori
        cn.Execute(sql)
        Exit Sub
errori:
        Resume Next
    End Sub

    ''' <summary>
    ''' Builds PreparaStampaSpesoCash with the same columns as the interim local view, restricted by
    ''' StringaSpeseCash. The date column there follows the global DataRep, not a parameter.
    ''' </summary>
    Public Sub StampaSpesoCashInterim(ByRef DataFine As Date, ByRef DataInizio As Date)
        IdgruppoLeggiCash(IdCassa, IdBanca, idTransf, idTransf1, IdTerzi, IdTerzi1, IdDonor)
        If IsNt(NomeContabilità) Then
            NomeContabilità = "Partitadoppia"
        End If
        C_Stato = F_Stato(Id_Progetto)
        On Error Resume Next
        sql = "drop view PreparaStampaSpesoCash"
        cn.Execute(sql)
        sql = " CREATE VIEW [PreparaStampaSpesoCash] AS "
        sql = sql & vbCrLf & " SELECT TOP 100 PERCENT "
        sql = sql & vbCrLf & " " & NomeContabilità & ".IDConto, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".idValuta, "
        sql = sql & StringaData(DataInizio) & " as DataInizio, "
        sql = sql & StringaData(DataFine) & " as datafine, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".NumeroTransazione, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".idprogettorendiconto, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".idsedecompetenza, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".datatransazione, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".DataReport, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".description, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".Ref_Nr, "
        sql = sql & vbCrLf & " cast((" & NomeContabilità & ".importoDepositi-"
        sql = sql & vbCrLf & " " & NomeContabilità & ".importoprelievi) " & " AS decimal(18, 2)) as importoDepositi,"

        sql = sql & vbCrLf & " cast((" & NomeContabilità & ".DareRendiconto-"
        sql = sql & vbCrLf & " " & NomeContabilità & ".AvereRendiconto) " & " AS decimal(18, 2)) as eurodepositi,"


        sql = sql & vbCrLf & " " & NomeContabilità & ".idsede "
        ' This procedure takes the end date first while StringaSpeseCash takes the start date
        ' first. Passing them in swapped order here restores the right order, so callers must pass
        ' DataFine before DataInizio.
        sql = sql & StringaSpeseCash(DataInizio, DataFine)
        On Error GoTo errori
        cn.Execute(sql)
        Exit Sub
errori:
        Resume Next
    End Sub
End Module
