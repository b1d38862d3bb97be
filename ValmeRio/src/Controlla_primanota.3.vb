' Checks whether a journal entry is consistent by running SQL GROUP BY queries and turning the
' number of distinct groups into a Boolean. The rows come from the per-machine temporary table
' TempLgg plus NomePc, from the PartitaDoppia table filtered by transaction number and branch, or
' from the bustedettaglio and percipientidettaglio tables and their per-machine tmp copies. All
' the functions build their query in the shared string tblinput1 and run it on the shared
' connection cn. Some use the shared recordset rrcd24 and others a local one, so a caller must not
' rely on rrcd24 staying open across these calls. Controlla_progetti_tmp first writes idprogetto
' into every TempLgg row and then checks it, so its result reflects the linked projects at the
' time of the call.
Partial Module Controlla_primanota
    Public Function Controlla_CPartite_Tmp() As Boolean
        'Verifica che tutti i movimenti di prima nota appartengano a diversi soggetti
        'singolarmente gestiti
        On Error Resume Next
        Dim differente As Integer = 0
        Controlla_CPartite_Tmp = False
        ' One group per distinct account and contact pair in the temporary table; for example rows
        ' (A,X), (A,X), (B,Y) give 2 groups.
        tblinput1 = "SELECT TempLgg" & NomePc & ".Idconto, TempLgg" & NomePc & ".IdContatto"
        tblinput1 = tblinput1 & " FROM TempLgg" & NomePc & " "
        tblinput1 = tblinput1 & " GROUP BY TempLgg" & NomePc & ".Idconto, TempLgg" & NomePc & ".IdContatto"
        ' From here any error jumps to L1, which resumes at L0 and exits with the False set above.
        On Error GoTo L1
        rrcd24.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        differente = rrcd24.RecordCount
        rrcd24.Close()
        ' Exactly one distinct pair returns False; zero rows or two or more pairs return True.
        If differente = 1 Then
            Controlla_CPartite_Tmp = False
        Else
            Controlla_CPartite_Tmp = True
        End If
L0:
        Exit Function
L1:
        Resume L0
    End Function
    Public Function Controlla_IdValuta_Tmp() As Boolean
        ' la funzione restituisce true se è rispettato il principio della
        ' singola valuta
        ' cioè per ogni operazione nei conti c'è un solo ID valuta
        On Error Resume Next
        Dim ControlloIdEsterno As Boolean
        ControlloIdEsterno = False
        ' One group per distinct currency id in the temporary table.
        tblinput1 = " SELECT TempLgg" & NomePc & ".IdValuta"
        tblinput1 = tblinput1 & " FROM TempLgg" & NomePc & " "
        tblinput1 = tblinput1 & " GROUP BY TempLgg" & NomePc & ".IdValuta"
        rrcd24.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' On an empty result the flag set here is overwritten by the RecordCount test below, which
        ' gives True for 0 rows anyway.
        If rrcd24.EOF = True Then
            ControlloIdEsterno = True
        Else
            ' Moving to the last record makes the provider count every row, so RecordCount below
            ' is complete.
            rrcd24.MoveLast()
        End If
        ' Two or more currencies return False; zero or one return True.
        If rrcd24.RecordCount > 1 Then
            ControlloIdEsterno = False
        Else
            ControlloIdEsterno = True
        End If
        rrcd24.Close()
        Controlla_IdValuta_Tmp = ControlloIdEsterno
    End Function

    Public Function Controlla_IdValuta(ByRef numerotransazione As Double, ByRef idsede As Double) As Boolean
        'la funzione restituisce true se è rispettato il principio della
        'singola valuta. cioè per ogni operazione nei conti c'è un solo ID valuta
        Dim ControlloIdEsterno As Boolean
        ControlloIdEsterno = False
        ' Same currency check as Controlla_IdValuta_Tmp, but only on the PartitaDoppia rows of one
        ' transaction at one branch.
        tblinput1 = " SELECT IdValuta, NumeroTransazione,"
        tblinput1 = tblinput1 & " IdSede FROM PartitaDoppia "
        tblinput1 = tblinput1 & " where NumeroTransazione = " & numerotransazione
        tblinput1 = tblinput1 & " and idsede = " & idsede
        tblinput1 = tblinput1 & " GROUP BY IdValuta,"
        tblinput1 = tblinput1 & " NumeroTransazione, IdSede"
        rrcd24.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd24.EOF = True Then
            ControlloIdEsterno = True
        Else
            ' Once reached, this handler stays active for the rest of the function, so later
            ' errors in RecordCount or Close are skipped.
            On Error Resume Next
            rrcd24.MoveLast()
        End If
        If rrcd24.RecordCount > 1 Then
            ControlloIdEsterno = False
        Else
            ControlloIdEsterno = True
        End If
        rrcd24.Close()
        Controlla_IdValuta = ControlloIdEsterno
    End Function

    Public Function Controlla_CPartite(ByRef numerotransazione As Double, ByRef idsede As Double) As Boolean

        'Verifica che tutti i movimenti di prima nota appartengano a diversi soggetti
        'singolarmente gestiti
        Dim differente As Integer = 0
        Controlla_CPartite = False
        ' Groups the rows of one transaction and branch by account and contact; the test below
        ' uses the same rule as Controlla_CPartite_Tmp, with False only for exactly one pair.
        tblinput1 = " SELECT Idconto, IdContatto, NumeroTransazione,"
        tblinput1 = tblinput1 & " IdSede FROM PartitaDoppia "
        tblinput1 = tblinput1 & " where NumeroTransazione = " & numerotransazione
        tblinput1 = tblinput1 & " and idsede = " & idsede
        tblinput1 = tblinput1 & " GROUP BY Idconto, IdContatto,"
        tblinput1 = tblinput1 & " NumeroTransazione, IdSede"

        Dim rs As New ADODB.Recordset
        rs.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        differente = rs.RecordCount
        rs.Close()
        If differente = 1 Then
            Controlla_CPartite = False
        Else
            Controlla_CPartite = True
        End If
    End Function
    Public Function Controlla_progetti(ByRef numerotransazione As Double, ByRef idsede As Double, ByRef C_ProgettoRendiconto As Double) As Boolean
        'Verifica che tutti i movimenti verso progetti
        'siano singolarmente gestiti e diversi tra loro
        Dim differente As Integer = 0
        Controlla_progetti = False
        tblinput1 = " SELECT idprogetto,  NumeroTransazione,"
        tblinput1 = tblinput1 & " IdSede FROM PartitaDoppia "
        tblinput1 = tblinput1 & " where NumeroTransazione = " & numerotransazione
        tblinput1 = tblinput1 & " and idsede = " & idsede
        ' Only project ids above 10000001 that differ from C_ProgettoRendiconto are counted; for
        ' example, with C_ProgettoRendiconto 10000002, rows for 10000002 and 10000001 leave 0
        ' groups, so the result is True.
        tblinput1 = tblinput1 & " and idprogetto > 10000001 "
        tblinput1 = tblinput1 & " and idprogetto <>  " & C_ProgettoRendiconto
        tblinput1 = tblinput1 & " GROUP BY idprogetto,"
        tblinput1 = tblinput1 & " NumeroTransazione, IdSede"

        Dim rs As New ADODB.Recordset
        rs.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        differente = rs.RecordCount
        rs.Close()
        ' Any remaining project returns False; True needs no project rows after the filter.
        If differente > 0 Then
            Controlla_progetti = False
        Else
            Controlla_progetti = True
        End If
    End Function
    Public Function Controlla_progetti_tmp(ByRef C_ProgettoRendiconto As Double) As Boolean
        Dim differente As Integer = 0
        Controlla_progetti_tmp = False
        Dim rs As New ADODB.Recordset
        Dim Idconto As ADODB.Field
        Dim Idprogetto As ADODB.Field
        ' An empty temporary table returns True at once, before any row is changed.
        rs.Open("select * from templgg" & NomePc, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF = True Then
            Controlla_progetti_tmp = True
            rs.Close()
            Exit Function
        End If
        ' Writes each row's linked project, taken from its account through Progetto_Collegato,
        ' into idprogetto and saves it, so the query below sees current values.
        Do Until rs.EOF = True
            Idprogetto = rs.Fields("idprogetto")
            Idconto = rs.Fields("idconto")
            Idprogetto.Value = Funzioni_base.Progetto_Collegato(Idconto.Value)
            rs.Update()
            rs.MoveNext()
        Loop
        rs.Close()
        'Verifica che tutti i movimenti verso progetti
        'siano singolarmente gestiti e diversi tra loro
        tblinput1 = " SELECT idprogetto"
        tblinput1 = tblinput1 & "  FROM TempLgg" & NomePc & " "
        tblinput1 = tblinput1 & "  where idprogetto > 10000001  "
        tblinput1 = tblinput1 & "   and "
        tblinput1 = tblinput1 & "   not idprogetto =  " & C_ProgettoRendiconto
        tblinput1 = tblinput1 & " GROUP BY idprogetto"
        differente = 0
        rs.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' No matching project returns True.
        If rs.EOF Then
            Controlla_progetti_tmp = True
            rs.Close()
            Exit Function
        End If
        ' MoveLast makes RecordCount cover all groups before it is read.
        rs.MoveLast()
        ' The count is taken only when IsNt gives False for the last group's idprogetto; otherwise
        ' differente stays 0 and the result is True.
        If IsNt(rs.Fields("idprogetto").Value) = False Then differente = rs.RecordCount
        rs.Close()
        If differente > 0 Then
            Controlla_progetti_tmp = False
        Else
            Controlla_progetti_tmp = True
        End If
    End Function
    Public Function Controlla_progetti_buste(ByRef Id_Busta As Double, ByRef C_ProgettoRendiconto As Double) As Boolean
        'Verifica che tutti i movimenti verso progetti
        'siano singolarmente gestiti e diversi tra loro
        Dim differente As Integer
        Controlla_progetti_buste = False
        ' Same project filter as Controlla_progetti, applied to the detail rows of one busta.
        tblinput1 = " SELECT idprogetto  "
        tblinput1 = tblinput1 & " FROM bustedettaglio "
        tblinput1 = tblinput1 & " where idbusta = " & Id_Busta
        tblinput1 = tblinput1 & " and idprogetto > 10000001 "
        tblinput1 = tblinput1 & " and idprogetto <>  " & C_ProgettoRendiconto
        tblinput1 = tblinput1 & " GROUP BY idprogetto"

        Dim rs As New ADODB.Recordset
        rs.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        differente = rs.RecordCount
        rs.Close()
        ' Any project left after the filter returns False.
        If differente > 0 Then
            Controlla_progetti_buste = False
        Else
            Controlla_progetti_buste = True
        End If
    End Function
    Public Function Controlla_Progetti_Percipienti(ByRef Id_Busta As Double, ByRef C_ProgettoRendiconto As Double) As Boolean
        'Verifica che tutti i movimenti verso progetti
        'siano singolarmente gestiti e diversi tra loro
        Dim differente As Integer = 0
        Controlla_Progetti_Percipienti = False
        ' Same project filter, applied to the detail rows of one percipienti record, matched on
        ' idpercipienti.
        tblinput1 = " SELECT idprogetto  "
        tblinput1 = tblinput1 & " FROM percipientidettaglio "
        tblinput1 = tblinput1 & " where idpercipienti = " & Id_Busta
        tblinput1 = tblinput1 & " and idprogetto > 10000001 "
        tblinput1 = tblinput1 & " and idprogetto <>  " & C_ProgettoRendiconto
        tblinput1 = tblinput1 & " GROUP BY idprogetto"

        Dim rs As New ADODB.Recordset
        rs.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        differente = rs.RecordCount
        rs.Close()
        ' Any project left after the filter returns False.
        If differente > 0 Then
            Controlla_Progetti_Percipienti = False
        Else
            Controlla_Progetti_Percipienti = True
        End If
    End Function
    Public Function Controlla_progetti_busteTmp(ByRef C_ProgettoRendiconto As Double) As Boolean
        'Verifica che tutti i movimenti verso progetti
        'siano singolarmente gestiti e diversi tra loro
        Dim differente As Integer = 0
        Controlla_progetti_busteTmp = False
        ' Same project filter on the per-machine bustedettagliotmp table, with no record id, so
        ' every row in the table counts.
        tblinput1 = " SELECT idprogetto  "
        tblinput1 = tblinput1 & " FROM bustedettagliotmp" & NomePc
        tblinput1 = tblinput1 & " where"
        tblinput1 = tblinput1 & " idprogetto > " & 10000001
        tblinput1 = tblinput1 & " and idprogetto <>  " & C_ProgettoRendiconto
        tblinput1 = tblinput1 & " GROUP BY idprogetto"
        ' From here errors are skipped: if the query fails, the RecordCount assignment does not
        ' happen, differente keeps 0 and the result is True.
        On Error Resume Next
        Dim rs As New ADODB.Recordset
        rs.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        differente = rs.RecordCount
        rs.Close()
        If differente > 0 Then
            Controlla_progetti_busteTmp = False
        Else
            Controlla_progetti_busteTmp = True
        End If
        ' When C_ProgettoRendiconto is 10000001 the result is True whatever the count was.
        If C_ProgettoRendiconto = 10000001 Then Controlla_progetti_busteTmp = True
    End Function
    Public Function Controlla_progetti_PercipientiTmp(ByRef C_ProgettoRendiconto As Double) As Boolean
        'Verifica che tutti i movimenti verso progetti
        'siano singolarmente gestiti e diversi tra loro
        Dim differente As Integer = 0
        Controlla_progetti_PercipientiTmp = False
        ' Same as Controlla_progetti_busteTmp, but on the per-machine Percipientidettagliotmp
        ' table.
        tblinput1 = " SELECT idprogetto  "
        tblinput1 = tblinput1 & " FROM Percipientidettagliotmp" & NomePc
        tblinput1 = tblinput1 & " where"
        tblinput1 = tblinput1 & " idprogetto > " & 10000001
        tblinput1 = tblinput1 & " and idprogetto <>  " & C_ProgettoRendiconto
        tblinput1 = tblinput1 & " GROUP BY idprogetto"
        ' A failed query leaves differente at 0, so the function returns True.
        On Error Resume Next
        Dim rs As New ADODB.Recordset
        rs.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        differente = rs.RecordCount
        rs.Close()
        If differente > 0 Then
            Controlla_progetti_PercipientiTmp = False
        Else
            Controlla_progetti_PercipientiTmp = True
        End If
        ' When C_ProgettoRendiconto is 10000001 the result is True whatever the count was.
        If C_ProgettoRendiconto = 10000001 Then Controlla_progetti_PercipientiTmp = True
    End Function

End Module
