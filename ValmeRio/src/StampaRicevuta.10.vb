' These functions build SQL text in the shared Ssql or sql string, run it on connection cn and
' read back one aggregated value. Most of them reuse the shared recordset rc, so each closes rc
' after reading, and calling one while rc is already open elsewhere makes its Open fail. The
' ledger totals sum AvereRendiconto minus DareRendiconto over the table named by NomeContabilità
' for one project. When S_Unione is set, Stringa_Unione widens that project filter. StampaBudget
' instead drops and recreates the StampaBudget view, and F_FondoApportoOng returns a WHERE-clause
' fragment for other queries to embed.
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.FileIO
Imports System.Windows.Forms

Partial Module StampaRicevuta



    ' questa è la pecentuale quanto è concessa di quota forfait 
    Public Function F_PercForfait(ByRef C_Progetto As Integer) As Double

        ' The result starts at 0 so that a project with no forfait rows returns 0 rather than an
        ' unset value.
        F_PercForfait = 0

        ' The SUM covers every ContiForfait row whose account belongs to the project, so two
        ' accounts with QuotaForfait 30 and 20 give 50.
        Ssql = " SELECT "

        Ssql += vbCrLf & " SUM(D.QuotaForfait) AS Percen"
        Ssql += vbCrLf & " FROM  ContiForfait D INNER JOIN"
        Ssql += vbCrLf & " conti ON D.IDconto = conti.IdConto"
        Ssql += vbCrLf & " WHERE      "
        Ssql += " Conti.idprogetto  = " & C_Progetto

        With rc
            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If .EOF = False Then
                ' SUM over no matching rows still returns one row whose value is NULL, so this
                ' check, not the EOF test, is what leaves the result at 0 in that case.
                If IsNt(.Fields("Percen").Value) = False Then
                    F_PercForfait = .Fields("Percen").Value
                End If
            End If
            .Close()
        End With


    End Function
    ' questa è la pecentuale quanto è concessa di quota forfait nel conto del qual stiamo lavorando 
    Public Function F_PercForfaitConto(ByRef C_Conto As Integer) As Double

        F_PercForfaitConto = 0

        Ssql = " SELECT "

        ' No SUM here, so the value comes from the first row read for the account, and an account
        ' with no row hits EOF and returns 0.
        Ssql += vbCrLf & " D.QuotaForfait AS Percen"
        Ssql += vbCrLf & " FROM  ContiForfait D "
        Ssql += vbCrLf & " WHERE      "
        Ssql += " D.IDconto = " & C_Conto

        With rc
            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If .EOF = False Then
                If IsNt(.Fields("Percen").Value) = False Then
                    F_PercForfaitConto = .Fields("Percen").Value
                End If
            End If
            .Close()
        End With


    End Function

    Public Function F_ApportoTerzi(ByRef C_Progetto As Double,
                          Optional ByRef Anno As Integer = Nothing) As Double

        ' Returns 0 when there is no project or when the query yields nothing.
        F_ApportoTerzi = 0
        Dim Recordset As ADODB.Recordset

        If IsNt(C_Progetto) Then Exit Function


        Recordset = rc

        Ssql = "SELECT "
        Ssql += vbCrLf & " SUM( M.AvereRendiconto - M.DareRendiconto )  "
        Ssql += vbCrLf & " AS Totale"
        Ssql += " FROM         " & NomeContabilità & " M"
        Ssql += vbCrLf & " WHERE  "
        ' Only movements on the account returned by Id_ContoProventiTerzi are counted.
        Ssql += " (idconto= " & Id_ContoProventiTerzi() & ")"
        Ssql += vbCrLf & " and "
        Ssql += vbCrLf & " ("
        Ssql += " idprogettorendiconto = " & C_Progetto
        ' Stringa_Unione goes inside the same parentheses as the project condition, so whatever it
        ' adds is grouped with that condition and not with the account filter.
        If S_Unione = True Then
            Ssql += Stringa_Unione
        End If
        Ssql += vbCrLf & " )"

        Ssql += vbCrLf & " and     "
        ' The NOT EXISTS drops every movement whose transaction, matched on numerotransazione and
        ' idsede, also touches the economic closing, patrimonial closing or opening account, so
        ' closing and opening entries do not enter the total.
        Ssql += vbCrLf & " (NOT EXISTS"
        Ssql += vbCrLf & " (SELECT    Z.idconto"
        Ssql += " FROM          " & NomeContabilità & " AS Z"
        Ssql += vbCrLf & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede) AND ("
        Ssql += " Z.idconto = " & Id_contoChiusuraE()
        Ssql += vbCrLf & " or"
        Ssql += " Z.idconto = " & Id_contoChiusuraP()
        Ssql += vbCrLf & " or"
        Ssql += " Z.idconto = " & Id_contoApertura()
        Ssql += vbCrLf & " ))) "
        ' The limit is cumulative: with Anno 2021 the condition is Year < 2022, so every earlier
        ' year is summed along with 2021.
        If IsNt(Anno) = False Then
            Ssql += " AND Year(M.datatransazione) < " & Anno + 1
        End If

        On Error Resume Next
        ' From here an error jumps to AncoraP, which shows Err.Description in a message box and
        ' resumes at the statement after the one that failed.
        On Error GoTo AncoraP

        rc = Recordset
        With rc


            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

            If .EOF = False Then
                If IsNt(.Fields("Totale").Value) = False Then
                    ' Avere minus Dare makes credit balances positive: 500 in Avere and 120 in
                    ' Dare give 380.
                    F_ApportoTerzi = .Fields("Totale").Value
                Else
                    F_ApportoTerzi = 0
                End If
            End If
            .Close()
        End With
        Exit Function
AncoraP:
        MsgBox(Err.Description)
        Resume Next


    End Function


    Public Function F_ImportoFondoApportoterzi(ByRef C_Progetto As Double, Optional ByRef Anno As Integer = Nothing) As Double

        Dim Recordset As ADODB.Recordset

        F_ImportoFondoApportoterzi = 0

        If IsNt(C_Progetto) Then Exit Function
        Recordset = rc

        Ssql = "SELECT "
        Ssql += vbCrLf & " SUM( M.AvereRendiconto - M.DareRendiconto ) "
        Ssql += vbCrLf & " As Totale"
        Ssql += " FROM         " & NomeContabilità & " M"
        Ssql += vbCrLf & " WHERE  "
        ' The query matches F_ApportoTerzi except for the account, which here comes from
        ' Id_PatrApportoTerzi, so both share the same project, union, closing-entry and year
        ' rules.
        Ssql += " (idconto= " & Id_PatrApportoTerzi() & ")"
        Ssql += vbCrLf & " and "
        Ssql += vbCrLf & " ("
        Ssql += " idprogettorendiconto = " & C_Progetto
        If S_Unione = True Then
            Ssql += Stringa_Unione
        End If
        Ssql += vbCrLf & " )"
        Ssql += vbCrLf & " and     "
        Ssql += vbCrLf & " (NOT EXISTS"
        Ssql += vbCrLf & " (SELECT    Z.idconto"
        Ssql += " FROM          " & NomeContabilità & " AS Z"
        Ssql += vbCrLf & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede) AND ("
        Ssql += " Z.idconto = " & Id_contoChiusuraE()
        Ssql += vbCrLf & " or"
        Ssql += " Z.idconto = " & Id_contoChiusuraP()
        Ssql += vbCrLf & " or"
        Ssql += " Z.idconto = " & Id_contoApertura()
        Ssql += vbCrLf & " ))) "
        If IsNt(Anno) = False Then
            ' With Anno 2021 every movement up to the end of 2021 is included.
            Ssql += " AND Year(M.datatransazione) < " & Anno + 1
        End If

        On Error Resume Next
        On Error GoTo AncoraP
        rc = Recordset
        With rc
            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

            If .EOF = False Then
                If IsNt(.Fields("Totale").Value) = False Then
                    F_ImportoFondoApportoterzi = .Fields("Totale").Value
                Else
                    F_ImportoFondoApportoterzi = 0
                End If
            End If
            .Close()
        End With
        Exit Function
AncoraP:
        MsgBox(Err.Description)
        Resume Next

    End Function

    Public Function F_DebitoSad(ByRef C_Progetto As Double, Optional ByRef Anno As Integer = Nothing) As Double

        Dim Recordset As ADODB.Recordset

        F_DebitoSad = 0
        Recordset = rc

        If IsNt(C_Progetto) Then Exit Function
        ' With no debit account from F_DebitiSad, the function returns 0 without querying.
        If IsNt(F_DebitiSad()) Then Exit Function
        Ssql = "SELECT "
        Ssql += vbCrLf & " SUM( M.AvereRendiconto - M.DareRendiconto ) "
        Ssql += vbCrLf & " As Totale"
        ' The left join to conti is needed only so the third branch below can test the account's
        ' idmastro.
        Ssql += " FROM         " & NomeContabilità & " M left join conti C on C.idconto= m.idconto"
        Ssql += vbCrLf & " WHERE  "
        Ssql += vbCrLf & " ("
        Ssql += vbCrLf & " ("
        Ssql += vbCrLf & " ("
        ' The first branch counts the debit account, plus the credit account when F_CreditiSad
        ' gives one, for the project's rendiconto, with the union string applied.
        Ssql += " m.idconto= " & F_DebitiSad()
        If IsNt(F_CreditiSad()) = False Then
            Ssql += " or m.idconto= " & F_CreditiSad()
        End If
        Ssql += vbCrLf & " )"
        Ssql += vbCrLf & " and "
        Ssql += vbCrLf & " ("
        Ssql += " idprogettorendiconto = " & C_Progetto
        ' Stringa_Unione widens only this first branch, not the two branches below.
        If S_Unione = True Then
            Ssql += Stringa_Unione
        End If
        Ssql += vbCrLf & " )"
        If IsNt(Anno) = False Then
            Ssql += " AND (Year(M.datatransazione) < " & Anno + 1 & ")"
        End If
        Ssql += vbCrLf & " )"
        Ssql += vbCrLf & " or ("
        ' The second branch takes every movement whose idprogetto is the project, whatever its
        ' account.
        Ssql += " M.idprogetto = " & C_Progetto
        If IsNt(Anno) = False Then
            Ssql += " AND (Year(M.datatransazione) < " & Anno + 1 & ")"
        End If
        Ssql += vbCrLf & " )"
        Ssql += vbCrLf & " or ("
        Ssql += " M.idprogettorendiconto = " & C_Progetto
        ' The third branch takes rendiconto movements on accounts in mastro 1 or 4, and with a
        ' year it keeps only that exact year.
        Ssql += vbCrLf & " and (C.idmastro= " & "1 or " & "c.idmastro=4" & ")"
        If IsNt(Anno) = False Then
            Ssql += " AND (Year(M.datatransazione) = " & Anno & ")"
        End If
        Ssql += vbCrLf & " )"
        Ssql += vbCrLf & " )"
        ' This outer limit wraps all three branches. With Anno 2021, branches one and two keep
        ' 2021 and earlier, and branch three still keeps only 2021, because Year = 2021 already
        ' satisfies Year < 2022.
        If IsNt(Anno) = False Then
            Ssql += " AND (Year(M.datatransazione) < " & Anno + 1 & ")"
        End If

        ' Unlike the two functions above, an error here shows no message, and the handler returns
        ' 0.
        On Error GoTo Exception_Handler
        With rc
            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)

            If .EOF = False Then
                If IsNt(.Fields("Totale").Value) = False Then
                    F_DebitoSad = .Fields("Totale").Value
                Else
                    F_DebitoSad = 0
                End If
            End If
            .Close()
        End With

        Exit Function

Exception_Handler:
        F_DebitoSad = 0

    End Function

    ' Problema FondoOng su rendiconto 2021
    ' Trasformo la formula da N-last a last 
    ' il trasferimento deve essere su last e non su N-last
    ' ovvero il totale degli ongfunding meno quello che è stato già trasferito 
    ' in precedenza. Faccio una nuova tabella (oltre a Estrazionefondoongdebitooperativo)
    ' la tabella EstrazioneFondoApportoOng 
    ' il calcolo del fondoApporto è = agli iscritti ricevuti nell'esercizio - trasferimenti 
    '   effettuati nell'esercizio. Se non ci sono trasferimenti (essendo in ONGFUndig 
    '   ma usato in Balance Sheet fund) lla differenza è uguale al ricevuto
    '   Naturalmente i riscritti e i trasferimnenti devono essere potenziali utilizzi 
    '   o usati . Quindi è la somme dei lastFunding e FundingDebit  e non dei 
    '   lastExpenditures, che per loro natura devono avere un Apporto.

    ' In questa funzione è necessario calcolare solo il valore degli importi 
    ' iscritti in questo rendiconto e non tutta la cumulata dei progetti. 
    ' Perchè L'accantonamento è definito sull'anno e alimentato dall'anno. 
    'Collegamento con i rendiconti chiusi negativi. tutto l'ammontare 
    ' a suo tempo accantonato è stato riassorbito nell'ultimo rendiconto 
    ' positivo della stessa sede ( e quindi nello stesso progetto)
    Public Function F_ImportoFondoApportoOng(ByRef C_Progetto As Double, Optional ByRef Anno As Integer = Nothing) As Double

        Dim Recordset As ADODB.Recordset


        F_ImportoFondoApportoOng = 0
        If IsNt(C_Progetto) Then Exit Function

        Recordset = rc

        Ssql = "SELECT "
        ' The value is read from the prepared EstrazioneFondoApportoOng table, not summed from
        ' ledger movements.
        Ssql += vbCrLf & " SUM( FondoApportoOng) as Totale from EstrazioneFondoApportoOng "

        Ssql += vbCrLf & " where "
        Ssql += vbCrLf & " ("
        Ssql += " idprogettorendiconto = " & C_Progetto
        If S_Unione = True Then
            Ssql += Stringa_Unione
        End If
        Ssql += vbCrLf & " )"
        If IsNt(Anno) = False Then
            ' This is an equality on anno, not the cumulative Year < Anno + 1 of the ledger
            ' functions.
            Ssql += "  and anno = " & Anno
        End If

        On Error Resume Next
        ' Errors are reported by message box and execution resumes at the next statement, as in
        ' F_ApportoTerzi.
        On Error GoTo AncoraP


        rc = Recordset
        With rc
            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If .EOF = False Then
                If IsNt(.Fields("Totale").Value) = False Then
                    F_ImportoFondoApportoOng = .Fields("Totale").Value
                Else
                    F_ImportoFondoApportoOng = 0
                End If
            End If
            .Close()
        End With
        Exit Function
AncoraP:
        MsgBox(Err.Description)
        Resume Next


    End Function

    Public Function F_FondoApportoOng(ByRef cc As String) As String
        Dim appoggio As ADODB.Recordset

        F_FondoApportoOng = ""

        ' A dedicated recordset is used instead of rc, so this function can be called while rc is
        ' open, for example while another query string is being assembled.
        appoggio = New ADODB.Recordset
        ' Without wildcards, LIKE matches only the exact text 'B.IV.8', and only accounts in
        ' mastro 2 are taken.
        appoggio.Open("SELECT  * From conti where idgruppi like 'B.IV.8' and idmastro = 2 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
        Do While appoggio.EOF = False
            ' Each matching account adds " cc.idconto = N or ", with cc being the alias the caller
            ' uses in its own query.
            F_FondoApportoOng = (F_FondoApportoOng & " " & cc & ".idconto =  " & appoggio.Fields("idconto").Value & " or ")
            appoggio.MoveNext()
        Loop

        appoggio.Close()
        ' This drops the final "or " so the string can go straight into a WHERE clause. For
        ' accounts 10 and 12 with cc "M" it gives " M.idconto =  10 or  M.idconto =  12 ". If no
        ' account matches, the string is returned empty.
        If Len(F_FondoApportoOng) >= 3 Then
            F_FondoApportoOng = Left(F_FondoApportoOng, Len(F_FondoApportoOng) - 3)
        End If

    End Function

    Public Function F_BudgetConto(ByRef C_Conto As Double, ByRef C_Progetto As Double, ByRef Anno As Integer) As Double
        ' With Resume Next, any failing step is skipped and the function returns whatever value it
        ' held, 0 if nothing was read yet.
        On Error Resume Next

        F_BudgetConto = 0

        If IsNt(C_Progetto) Then Exit Function
        If IsNt(C_Conto) Then Exit Function


        ' A project that fails VerificaBudget gets 0 for every account.
        If VerificaBudget(C_Progetto) = False Then Exit Function

        ' The revision number is also stored in the shared N_revisione for other code to read.
        N_revisione = F_NumeroRevisionePeriodo(C_Progetto, Anno)


        Ssql = "select "
        ' For a report currency above 1001, Budgetproposal is read, and otherwise BudgetApproved.
        ' Both are aliased BudgetApproved, so the reading code below is the same either way.
        If F_ValutaReport(C_Progetto) > 1001 Then
            Ssql += vbCrLf & " cast((sum(Budgetproposal))  AS decimal(18, 2)) as BudgetApproved,"
        Else
            Ssql += vbCrLf & " cast((sum(BudgetApproved))  AS decimal(18, 2)) as BudgetApproved,"
        End If
        ' With no revision, a constant '0' fills the Revision column. Otherwise the column name is
        ' built from the number, so revision 2 reads Budgetrevised2.
        If IsNt(F_NumeroRevisionePeriodo(C_Progetto, Anno)) Then
            Ssql += vbCrLf & " '0' AS Revision"
        Else
            Ssql += " cast((sum(Budgetrevised" & F_NumeroRevisionePeriodo(C_Progetto, Anno) & "))  AS decimal(18, 2)) as  Revision"
        End If
        ' The project only chooses the budget table, and the rows are filtered by account alone.
        Ssql += " FROM " & F_TabBudget(C_Progetto)
        Ssql += " where idconto = " & C_Conto

        With rc
            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If .EOF = False Then
                ' F_NumeroRevisionePeriodo is called again here, and it must give the same answer
                ' as when the SELECT was built, so that the column read matches the one selected.
                If IsNt(F_NumeroRevisionePeriodo(C_Progetto, Anno)) Then
                    If IsNt(.Fields("BudgetApproved").Value) = False Then
                        F_BudgetConto = .Fields("BudgetApproved").Value
                    End If
                Else
                    If IsNt(.Fields("Revision").Value) = False Then
                        F_BudgetConto = .Fields("Revision").Value
                    End If
                End If
            End If
            .Close()
        End With

        Exit Function

    End Function

    Public Sub StampaBudget()
        ' Resume Next lets the DROP VIEW below pass when the view does not exist yet. It also
        ' means a failing CREATE leaves no view after the drop.
        On Error Resume Next

        If IsNt(Id_Progetto) Then Exit Sub

        If VerificaBudget(Id_Progetto) = False Then Exit Sub

        ' creo la vista Budget Item_Progetto ConfrontaRendiconti per Budget 
        ' partendo da nomeTabellaBudget se esiste e quindi da una vista creata ad hoc.
        '  oppure da F_Tabella Budget 
        ' Nota che il budetitem è preso dal conto Contititolo, in quanto ora coincide 
        ' con il titolo soppresso del piano dei conti.
        sql = "drop view StampaBudget"
        cn.Execute(sql)

        ' The grouped budget table named by Nome_TabellaBudgetRaggr is preferred, and F_TabBudget
        ' is the fallback when none is given.
        Stringa = Nome_TabellaBudgetRaggr(Id_Progetto)

        If IsNt(Stringa) Then Stringa = F_TabBudget(Id_Progetto)

        sql = " CREATE VIEW [StampaBudget] AS "

        sql += vbCrLf & " SELECT TOP 100 PERCENT "
        ' The project id is written into the view as a constant column, so the view serves only
        ' the project it was last created for.
        sql += vbCrLf & Id_Progetto & " as IDprogetto, "
        sql += vbCrLf & Stringa & ".idconto, "
        sql += vbCrLf & " ContiTitoli.BudgetItem as BudgetItem, "
        sql += vbCrLf & " Conti.IdTitolo, "
        sql += vbCrLf & Stringa & ".ContoReport, "
        sql += vbCrLf & Stringa & ".NomeConto, "
        sql += vbCrLf & Stringa & ".PContribution,  "
        sql += vbCrLf & Stringa & ".O_Contribution,  "

        ' If no currency is set yet, it is filled from the project's report currency, and that
        ' value stays in Id_Valuta for later calls.
        If IsNt(Id_Valuta) Then Id_Valuta = F_ValutaReport(Id_Progetto)

        ' Only currency 1001 reads BudgetApproved. Any other currency reads Budgetproposal under
        ' the same alias.
        If Id_Valuta = 1001 Then
            sql += vbCrLf & " cast((sum(" & Stringa & ".BudgetApproved))  AS decimal(18, 2)) as BudgetApproved,"
        Else
            sql += vbCrLf & " cast((sum(" & Stringa & ".Budgetproposal))  AS decimal(18, 2)) as BudgetApproved,"
        End If
        sql += vbCrLf & " progetti.TitoloBreve, "
        sql += vbCrLf & " progetti.IdDateStart, "
        sql += vbCrLf & " progetti.IdDateEnd, "
        sql += vbCrLf & " progetti.IdDateProroga, "
        sql += vbCrLf & " progetti.ProjectLocation,"
        sql += vbCrLf & " progetti.kindofproject,"
        sql += vbCrLf & " progetti.IdValutaReport    "


        sql += vbCrLf & " FROM " & Stringa & "  "
        sql += vbCrLf & " left JOIN conti ON " & Stringa & ".idconto = conti.idconto"
        sql += vbCrLf & " LEFT JOIN ContiTitoli  ON  Conti.IdTitolo = ContiTitoli.IdTitolo"
        ' Project details come through each account's idprogetto, so an account with no project
        ' row gets null project columns.
        sql += vbCrLf & " left JOIN progetti ON   conti.idprogetto = progetti.id"

        ' QuotaTerzi, QuotaOng and QuotaAltri are grouped on without being selected, so rows that
        ' differ only in those columns stay as separate rows in the view.
        sql += vbCrLf & " group by "
        sql += vbCrLf & Stringa & ".idconto, "
        sql += vbCrLf & " ContiTitoli.BudgetItem, "
        sql += vbCrLf & " Conti.IdTitolo, "
        sql += vbCrLf & Stringa & ".ContoReport, "
        sql += vbCrLf & Stringa & ".NomeConto, "
        sql += vbCrLf & Stringa & ".PContribution,  "
        sql += vbCrLf & Stringa & ".O_Contribution,  "
        sql += vbCrLf & Stringa & ".QuotaTerzi,"
        sql += vbCrLf & Stringa & ".QuotaOng,"
        sql += vbCrLf & Stringa & ".QuotaAltri,"
        sql += vbCrLf & " progetti.TitoloBreve, "
        sql += vbCrLf & " progetti.IdDateStart, "
        sql += vbCrLf & " progetti.IdDateEnd, "
        sql += vbCrLf & " progetti.IdDateProroga, "
        sql += vbCrLf & " progetti.ProjectLocation,"
        sql += vbCrLf & " progetti.kindofproject,"
        sql += vbCrLf & " progetti.IdValutaReport    "


        cn.Execute(sql)


    End Sub



End Module
