' Computes actual budget figures and budget-item labels by building SQL strings against the ledger
' table named by NomeContabilità and the Contititoli table. Each function reads its single result
' through an ADODB recordset on the shared connection cn. The sum functions share one pattern:
' they filter ledger rows by account or project and optionally by year and month, and they drop
' every transaction that also posts to the closing or opening accounts. Most of them also require
' that the same transaction touch a C.IV group account or a contact. The title functions return
' one column of the first Contititoli row matching a project and budget item, while F_ContaTitoli
' reports how many title levels a project uses. Each function returns its starting value (0, an
' empty string or 1) when its key argument fails the IsNt check or the query finds nothing.
Partial Module FunzioniBudget

    ''' <summary>
    ''' Sums receipts posted to the account given by Id_ContoIntroiti, scoped to a project when one
    ''' is set and otherwise to a sede, and keeps only transactions that also move a C.IV.%.2 group
    ''' account; the CAST rounds the total to two decimals.
    ''' </summary>
    Function F_IntroitiRealiLocoSede(ByRef C_Sede As Double, ByRef Anno As Integer, ByRef Mese As Integer, Optional ByRef C_Progetto As Double = 0) As Double
        'basata sui conti 
        F_IntroitiRealiLocoSede = 0
        ' Even when a project is passed, the sede must pass IsNt or the function returns the
        ' initial 0.
        If IsNt(C_Sede) = True Then Exit Function

        Dim rscontoo As ADODB.Recordset
        Dim sql As String
        sql = " SELECT "


        ' The company name decides the sign rule: when it contains the tested text, in any case,
        ' only Avere is summed, otherwise Avere minus Dare. With one receipts row of Avere 100 and
        ' another of Dare 30, the first branch gives 100 and the second 70.
        If LCase(ApriDbSede.Nome_Azienda) Like "*evdarex*" Then
            sql = sql & "   cast(SUM(M.AvereRendiconto)  AS decimal(18, 2)) "

        Else
            sql = sql & "   CAST(SUM(M.AvereRendiconto -  M.DareRendiconto)  AS decimal(18, 2)) "

        End If
        sql = sql & " AS Introiti"

        sql = sql & " FROM         " & NomeContabilità & " M"
        sql = sql & " WHERE  "

        ' Only rows of the receipts account are summed; the other rows of the same transaction are
        ' reached only through the subqueries below.
        sql = sql & "  (M.idconto = " & Id_ContoIntroiti() & ") "


        ' Project takes precedence over sede: with project 5 and sede 3 the query filters on
        ' idprogettorendiconto = 5 alone, so that project's receipts from every sede are summed.
        If IsNt(C_Progetto) = False Then
            sql = sql & " and  (M.idprogettorendiconto = " & C_Progetto & ") "
        ElseIf IsNt(C_Sede) = False Then
            sql = sql & " and  (M.idsedeamm = " & C_Sede & ") "

        End If

        ' Year and month filters are independent, so a month without a year sums that month across
        ' all years.
        If IsNt(Anno) = False Then
            sql = sql & " AND Year(M.datatransazione) = " & Anno
        End If

        If IsNt(Mese) = False Then
            sql = sql & " AND month(M.datatransazione) = " & Mese
        End If


        ' A transaction is identified by numerotransazione together with idsede; this NOT EXISTS
        ' drops the whole transaction if any of its rows hits the closing P, closing E or opening
        ' account, so period-end and opening entries never enter the total.
        sql = sql & " and     "
        sql = sql & " (NOT EXISTS"
        sql = sql & " (SELECT    Z.idconto"
        sql = sql & " FROM          " & NomeContabilità & " AS Z"
        sql = sql & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede)"

        'non li prendo
        sql = sql & " and ("
        sql = sql & " z.idconto = " & Id_contoChiusuraP()
        sql = sql & " or"
        sql = sql & " z.idconto = " & Id_contoChiusuraE()
        sql = sql & " or"
        sql = sql & " z.idconto = " & Id_contoApertura()
        sql = sql & " ))) "

        ' The transaction must also contain a row whose account group matches C.IV.%.2, where % is
        ' any run of characters in the LIKE pattern and the dots are literal.
        sql = sql & " and ( EXISTS"
        sql = sql & " (SELECT idconto FROM  " & NomeContabilità & " AS B inner join conti on conti.idconto = B.idconto"
        sql = sql & "  WHERE"
        sql = sql & " (B.numerotransazione = M.numerotransazione"
        sql = sql & " and B.idsede = M.idsede)"
        sql = sql & " and "
        sql = sql & " conti.idgruppi like 'C.IV.%.2'"
        sql = sql & ")) "
        rscontoo = New ADODB.Recordset
        ' Cursor type 1 and lock type 2 are the ADO keyset and pessimistic constants; the query
        ' returns one aggregate row.
        rscontoo.Open(sql, cn, 1, 2)
        ' An aggregate without GROUP BY yields one row even when nothing matches, with a NULL sum,
        ' so the IsNt check on the value is what keeps the 0 default.
        If rscontoo.EOF = False Then
            If IsNt(rscontoo.Fields.Item("Introiti").Value) = False Then

                F_IntroitiRealiLocoSede = rscontoo.Fields("Introiti").Value

            End If

        End If

        rscontoo.Close()
        rscontoo = Nothing
    End Function
    ''' <summary>
    ''' Net charges (Dare minus Avere) on the given account for the chosen period, excluding opening
    ''' and closing transactions and keeping only transactions that touch a C.IV.%.2 account or
    ''' carry a contact with idstato above 1. The alias Introiti is reused and read by that name.
    ''' </summary>
    Function F_OneriRealiLoco(ByRef C_Conto As Double, ByRef Anno As Integer, ByRef Mese As Integer) As Double
        'basata sul conto locale  
        F_OneriRealiLoco = 0
        If IsNt(C_Conto) = True Then Exit Function
        Dim rscontoo As ADODB.Recordset
        Dim sql As String
        sql = " SELECT "

        sql = sql & "   SUM(M.DareRendiconto -  M.AvereRendiconto)  "
        sql = sql & " AS Introiti"
        sql = sql & " FROM         " & NomeContabilità & " M"
        sql = sql & " WHERE  "

        ' The account is the caller's C_Conto rather than a fixed one, so the same query serves
        ' any cost account.
        sql = sql & "  (M.idconto = " & C_Conto & ") "
        If IsNt(Anno) = False Then
            sql = sql & " AND Year(M.datatransazione) = " & Anno
        End If

        If IsNt(Mese) = False Then
            sql = sql & " AND month(M.datatransazione) = " & Mese
        End If

        sql = sql & " and     "
        sql = sql & " (NOT EXISTS"
        sql = sql & " (SELECT    Z.idconto"
        sql = sql & " FROM          " & NomeContabilità & " AS Z"
        sql = sql & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede)"

        'non li prendo
        sql = sql & " and ("
        sql = sql & " z.idconto = " & Id_contoChiusuraP()
        sql = sql & " or"
        sql = sql & " z.idconto = " & Id_contoChiusuraE()
        sql = sql & " or"
        sql = sql & " z.idconto = " & Id_contoApertura()
        sql = sql & " ))) "

        ' The two EXISTS tests are ORed inside one outer parenthesis; without that pair the OR
        ' would escape the preceding AND conditions and admit rows of other accounts and periods.
        sql = sql & " and ("
        sql = sql & " ( EXISTS"
        sql = sql & " (SELECT idconto FROM  " & NomeContabilità & " AS B inner join conti on conti.idconto = B.idconto"
        sql = sql & "  WHERE"
        sql = sql & " (B.numerotransazione = M.numerotransazione"
        sql = sql & " and B.idsede = M.idsede)"
        sql = sql & " and "
        sql = sql & " conti.idgruppi like 'C.IV.%.2')"

        sql = sql & "  ) "

        'per contatto
        sql = sql & " or "
        sql = sql & " ( EXISTS"
        ' This branch joins contatti instead of conti, so no account group is needed: a
        ' transaction qualifies if any of its rows names a contact whose idstato exceeds 1.
        sql = sql & " (SELECT idconto FROM  " & NomeContabilità & " AS B inner join contatti on contatti.idcontatto = B.idcontatto"
        sql = sql & "  WHERE"
        sql = sql & " (B.numerotransazione = M.numerotransazione"
        sql = sql & " and B.idsede = M.idsede)"
        sql = sql & " and "
        sql = sql & " contatti.idstato > 1)"

        sql = sql & "  ) "
        sql = sql & "  ) "

        rscontoo = New ADODB.Recordset
        rscontoo.Open(sql, cn, 1, 2)
        If rscontoo.EOF = False Then
            If IsNt(rscontoo.Fields.Item("Introiti").Value) = False Then

                F_OneriRealiLoco = rscontoo.Fields("Introiti").Value

            End If

        End If

        rscontoo.Close()
        rscontoo = Nothing
    End Function
    ''' <summary>
    ''' Same net Dare minus Avere sum as F_OneriRealiLoco but with no condition on the other rows of
    ''' the transaction, so every row counted there is counted here too.
    ''' </summary>
    Function F_OneriReali(ByRef C_Conto As Double, ByRef Anno As Integer, ByRef Mese As Integer) As Double

        F_OneriReali = 0
        If IsNt(C_Conto) = True Then Exit Function

        Dim rscontoo As ADODB.Recordset
        Dim sql As String

        sql = " SELECT "

        sql = sql & "   SUM(M.DareRendiconto -  M.AvereRendiconto)  "
        sql = sql & " AS Introiti"
        sql = sql & " FROM         " & NomeContabilità & " M"
        sql = sql & " WHERE  "

        sql = sql & "  (M.idconto = " & C_Conto & ") "
        If IsNt(Anno) = False Then
            sql = sql & " AND Year(M.datatransazione) = " & Anno
        End If

        If IsNt(Mese) = False Then
            sql = sql & " AND month(M.datatransazione) = " & Mese
        End If

        ' Only the opening and closing exclusion applies, giving the account's whole movement for
        ' the period net of those entries.
        sql = sql & " and     "
        sql = sql & " (NOT EXISTS"
        sql = sql & " (SELECT    Z.idconto"
        sql = sql & " FROM          " & NomeContabilità & " AS Z"
        sql = sql & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede)"
        'non li prendo
        sql = sql & " and ("
        sql = sql & " Z.idconto = " & Id_contoChiusuraP()
        sql = sql & " or"
        sql = sql & " Z.idconto = " & Id_contoChiusuraE()
        sql = sql & " or"
        sql = sql & " Z.idconto = " & Id_contoApertura()
        sql = sql & " ))) "


        rscontoo = New ADODB.Recordset
        rscontoo.Open(sql, cn, 1, 2)
        If rscontoo.EOF = False Then
            If IsNt(rscontoo.Fields.Item("Introiti").Value) = False Then

                F_OneriReali = rscontoo.Fields("Introiti").Value

            End If

        End If

        rscontoo.Close()
        rscontoo = Nothing
    End Function
    ''' <summary>
    ''' Net Dare minus Avere over rows tagged with the project, in the chosen period, keeping
    ''' transactions whose rows include any C.IV group account or a contact reference.
    ''' </summary>
    Function F_PagamentiReali(ByRef C_Progetto As Double, ByRef Anno As Integer, ByRef Mese As Integer) As Double

        F_PagamentiReali = 0
        If IsNt(C_Progetto) = True Then Exit Function

        Dim rscontoo As ADODB.Recordset
        Dim sql As String

        sql = " SELECT "

        sql = sql & "   SUM(M.DareRendiconto -  M.AvereRendiconto)  "
        sql = sql & " AS Introiti"
        sql = sql & " FROM         " & NomeContabilità & " M "
        sql = sql & " WHERE  "

        ' Filters on idprogetto, not on the idprogettorendiconto column used by
        ' F_IntroitiRealiLocoSede.
        sql = sql & "  (M.idprogetto = " & C_Progetto & ") "
        If IsNt(Anno) = False Then
            sql = sql & " AND Year(M.datatransazione) = " & Anno
        End If

        If IsNt(Mese) = False Then
            sql = sql & " AND month(M.datatransazione) = " & Mese
        End If

        sql = sql & " and     "
        sql = sql & " (NOT EXISTS"
        sql = sql & " (SELECT    Z.idconto"
        sql = sql & " FROM          " & NomeContabilità & " AS Z"
        sql = sql & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede)"

        'non li prendo
        sql = sql & " and ("
        sql = sql & " z.idconto = " & Id_contoChiusuraP()
        sql = sql & " or"
        sql = sql & " z.idconto = " & Id_contoChiusuraE()
        sql = sql & " or"
        sql = sql & " z.idconto = " & Id_contoApertura()
        sql = sql & " ))) "

        'la transazione deve   essere nel piano del progetto ossia ha viaggiato con un conto  C.IV>..o contatto
        sql = sql & " and  EXISTS"
        ' Because of the inner join to conti, a row counted for its idcontatto must still have an
        ' account present in conti; C.IV.% accepts every subgroup under C.IV.
        sql = sql & " (SELECT  B.idconto FROM  " & NomeContabilità & " AS B inner join conti on conti.idconto = B.idconto"
        sql = sql & "  WHERE"
        sql = sql & " (B.numerotransazione = M.numerotransazione"
        sql = sql & " and B.idsede = M.idsede"
        sql = sql & "  ) "
        sql = sql & " and "
        sql = sql & " (conti.idgruppi like 'C.IV.%'"
        sql = sql & " or B.idcontatto > 0)"

        sql = sql & "  ) "
        rscontoo = New ADODB.Recordset
        rscontoo.Open(sql, cn, 1, 2)
        If rscontoo.EOF = False Then
            If IsNt(rscontoo.Fields.Item("Introiti").Value) = False Then

                F_PagamentiReali = rscontoo.Fields("Introiti").Value

            End If

        End If

        rscontoo.Close()
        rscontoo = Nothing
    End Function
    ''' <summary>
    ''' Differs from F_PagamentiReali only in the account pattern, C.IV.%.2 instead of C.IV.%, so it
    ''' counts a subset of those transactions; the contact alternative is unchanged.
    ''' </summary>
    Function F_PagamentiRealiLoco(ByRef C_Progetto As Double, ByRef Anno As Integer, ByRef Mese As Integer) As Double
        'basata sul conto c.iv )
        F_PagamentiRealiLoco = 0
        If IsNt(C_Progetto) = True Then Exit Function


        Dim rscontoo As ADODB.Recordset
        Dim sql As String

        sql = " SELECT "

        sql = sql & "   SUM(M.DareRendiconto -  M.AvereRendiconto)  "
        sql = sql & " AS Introiti"
        sql = sql & " FROM         " & NomeContabilità & " M "
        sql = sql & " WHERE  "

        sql = sql & "  (M.idprogetto = " & C_Progetto & ") "
        If IsNt(Anno) = False Then
            sql = sql & " AND Year(M.datatransazione) = " & Anno
        End If

        If IsNt(Mese) = False Then
            sql = sql & " AND month(M.datatransazione) = " & Mese
        End If

        sql = sql & " and     "
        sql = sql & " (NOT EXISTS"
        sql = sql & " (SELECT    Z.idconto"
        sql = sql & " FROM          " & NomeContabilità & " AS Z"
        sql = sql & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede)"

        'non li prendo
        sql = sql & " and ("
        sql = sql & " z.idconto = " & Id_contoChiusuraP()
        sql = sql & " or"
        sql = sql & " z.idconto = " & Id_contoChiusuraE()
        sql = sql & " or"
        sql = sql & " z.idconto = " & Id_contoApertura()
        sql = sql & " ))) "

        'la transazione deve   essere nel piano del progetto ossia ha viaggiato con un conto  C.IV>..o contatto


        sql = sql & " and  EXISTS"
        sql = sql & " (SELECT  B.idconto FROM  " & NomeContabilità & " AS B inner join conti on conti.idconto = B.idconto"
        sql = sql & "  WHERE"
        sql = sql & " (B.numerotransazione = M.numerotransazione"
        sql = sql & " and B.idsede = M.idsede"
        sql = sql & "  ) "
        sql = sql & " and "
        ' An idgruppi of C.IV.1.2 matches here, while C.IV.1.1 qualifies only in F_PagamentiReali
        ' unless the transaction also carries a contact.
        sql = sql & " (conti.idgruppi like 'C.IV.%.2'"
        sql = sql & " or B.idcontatto > 0)"

        sql = sql & "  ) "
        rscontoo = New ADODB.Recordset
        rscontoo.Open(sql, cn, 1, 2)
        If rscontoo.EOF = False Then
            If IsNt(rscontoo.Fields.Item("Introiti").Value) = False Then

                F_PagamentiRealiLoco = rscontoo.Fields("Introiti").Value

            End If

        End If

        rscontoo.Close()
        rscontoo = Nothing
    End Function

    ''' <summary>
    ''' Returns the Dt1 text of the first Contititoli row for the project whose budgetitem matches
    ''' Stringa, or an empty string when an argument fails IsNt, nothing matches or Dt1 is null.
    ''' </summary>
    Function F_DesLiv1(ByRef idprogetto As Integer, ByRef Stringa As String) As String
        F_DesLiv1 = ""
        Dim Mr As ADODB.Recordset
        Mr = New ADODB.Recordset
        ' The recordset is created before these checks, so on an early exit it is left unopened.
        If IsNt(idprogetto) = True Then Exit Function
        If IsNt(Stringa) = True Then Exit Function

        ' sql is not declared in this function, so this assigns the variable of that name from an
        ' enclosing scope and replaces its content.
        sql = "select * from Contititoli"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " Idprogetto =" & idprogetto
        sql = sql & vbCrLf & " and"
        ' Single quotes are doubled to keep the literal intact, but LIKE still treats % and _ in
        ' Stringa as wildcards, so several items can match and only the first row returned is
        ' read.
        sql = sql & vbCrLf & " budgetitem like '" & Replace(Stringa, "'", "''") & "'"
        Mr.Open(sql, cn, 1, 2)
        If Mr.EOF = False AndAlso IsNt(Mr.Fields("BudgetItem").Value) = False AndAlso IsNt(Mr.Fields("Dt1").Value) = False Then
            F_DesLiv1 = Mr.Fields("Dt1").Value
        End If

        Mr.Close()
        Mr = Nothing
    End Function

    ''' <summary>
    ''' Same lookup as F_DesLiv1, reading the Dt2 column.
    ''' </summary>
    Function F_DesLiv2(ByRef idprogetto As Integer, ByRef Stringa As String) As String
        F_DesLiv2 = ""
        Dim Mr As ADODB.Recordset
        Mr = New ADODB.Recordset
        If IsNt(idprogetto) = True Then Exit Function
        If IsNt(Stringa) = True Then Exit Function

        sql = "select * from Contititoli"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " Idprogetto =" & idprogetto
        sql = sql & vbCrLf & " and"
        sql = sql & vbCrLf & " budgetitem like '" & Replace(Stringa, "'", "''") & "'"
        Mr.Open(sql, cn, 1, 2)
        If Mr.EOF = False AndAlso IsNt(Mr.Fields("BudgetItem").Value) = False AndAlso IsNt(Mr.Fields("Dt2").Value) = False Then
            F_DesLiv2 = Mr.Fields("Dt2").Value
        End If

        Mr.Close()
        Mr = Nothing
    End Function

    ''' <summary>
    ''' Same lookup as F_DesLiv1, reading the Dt3 column.
    ''' </summary>
    Function F_DesLiv3(ByRef idprogetto As Integer, ByRef Stringa As String) As String
        F_DesLiv3 = ""
        Dim Mr As ADODB.Recordset
        Mr = New ADODB.Recordset
        If IsNt(idprogetto) = True Then Exit Function
        If IsNt(Stringa) = True Then Exit Function

        sql = "select * from Contititoli"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " Idprogetto =" & idprogetto
        sql = sql & vbCrLf & " and"
        sql = sql & vbCrLf & " budgetitem like '" & Replace(Stringa, "'", "''") & "'"
        Mr.Open(sql, cn, 1, 2)
        If Mr.EOF = False AndAlso IsNt(Mr.Fields("BudgetItem").Value) = False AndAlso IsNt(Mr.Fields("Dt3").Value) = False Then
            F_DesLiv3 = Mr.Fields("Dt3").Value
        End If

        Mr.Close()
        Mr = Nothing
    End Function


    ''' <summary>
    ''' Same lookup, returning column t1 of the first matching row, or an empty string when no row
    ''' matches.
    ''' </summary>
    Function F_Liv1(ByRef idprogetto As Integer, ByRef Stringa As String) As String
        F_Liv1 = ""
        Dim Mr As ADODB.Recordset
        Mr = New ADODB.Recordset
        If IsNt(idprogetto) = True Then Exit Function
        If IsNt(Stringa) = True Then Exit Function

        sql = "select * from Contititoli"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " Idprogetto =" & idprogetto
        sql = sql & vbCrLf & " and"
        sql = sql & vbCrLf & " budgetitem like '" & Replace(Stringa, "'", "''") & "'"
        Mr.Open(sql, cn, 1, 2)
        If Mr.EOF = False AndAlso IsNt(Mr.Fields("BudgetItem").Value) = False Then
            F_Liv1 = Mr.Fields("t1").Value
        End If

        Mr.Close()
        Mr = Nothing
    End Function

    ''' <summary>
    ''' Same lookup returning column t2, or an empty string when no row matches or t2 is null.
    ''' </summary>
    Function F_liv2(ByRef idprogetto As Integer, ByRef Stringa As String) As String
        F_liv2 = ""
        Dim Mr As ADODB.Recordset
        Mr = New ADODB.Recordset
        If IsNt(idprogetto) = True Then Exit Function
        If IsNt(Stringa) = True Then Exit Function

        sql = "select * from Contititoli"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " Idprogetto =" & idprogetto
        sql = sql & vbCrLf & " and"
        sql = sql & vbCrLf & " budgetitem like '" & Replace(Stringa, "'", "''") & "'"
        Mr.Open(sql, cn, 1, 2)
        If Mr.EOF = False AndAlso IsNt(Mr.Fields("BudgetItem").Value) = False AndAlso IsNt(Mr.Fields("t2").Value) = False Then
            F_liv2 = Mr.Fields("t2").Value
        End If

        Mr.Close()
        Mr = Nothing
    End Function

    ''' <summary>
    ''' Same lookup returning column t3, or an empty string when no row matches or t3 is null.
    ''' </summary>
    Function F_liv3(ByRef idprogetto As Integer, ByRef Stringa As String) As String
        F_liv3 = ""
        Dim Mr As ADODB.Recordset
        Mr = New ADODB.Recordset
        If IsNt(idprogetto) = True Then Exit Function
        If IsNt(Stringa) = True Then Exit Function

        sql = "select * from Contititoli"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " Idprogetto =" & idprogetto
        sql = sql & vbCrLf & " and"
        sql = sql & vbCrLf & " budgetitem like '" & Replace(Stringa, "'", "''") & "'"
        Mr.Open(sql, cn, 1, 2)
        If Mr.EOF = False AndAlso IsNt(Mr.Fields("BudgetItem").Value) = False AndAlso IsNt(Mr.Fields("t3").Value) = False Then
            F_liv3 = Mr.Fields("t3").Value
        End If

        Mr.Close()
        Mr = Nothing
    End Function

    ''' <summary>
    ''' Returns how many title levels a project's Contititoli rows use: 3 if any row has T3,
    ''' otherwise 2 if any has T2, otherwise the default 1.
    ''' </summary>
    Function F_ContaTitoli(ByRef idprogetto As Double) As Integer
        F_ContaTitoli = 1
        Dim Mr As ADODB.Recordset
        Mr = New ADODB.Recordset
        ' With a project that fails IsNt, the default 1 is returned.
        If IsNt(idprogetto) = True Then Exit Function


        sql = "select * from Contititoli"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " Idprogetto =" & idprogetto
        sql = sql & vbCrLf & " and"
        ' The WHERE already excludes a null T3, so any returned row settles the answer at 3; the
        ' IsNt check repeats that test on the value.
        sql = sql & vbCrLf & " not T3 is null "
        Mr.Open(sql, cn, 1, 2)
        If Mr.EOF = False Then
            If IsNt(Mr.Fields("t3").Value) = False Then
                F_ContaTitoli = 3
            End If
            Mr.Close()

        Else
            Mr.Close()

            sql = "select * from Contititoli"
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " Idprogetto =" & idprogetto
            sql = sql & vbCrLf & " and"
            sql = sql & vbCrLf & " not T2 is null "
            Mr.Open(sql, cn, 1, 2)
            If Mr.EOF = False Then
                If IsNt(Mr.Fields("t2").Value) = False Then
                    F_ContaTitoli = 2
                End If
            End If
            Mr.Close()
            Mr = Nothing
        End If


    End Function


End Module
