''' <summary>
''' Computes budget and spending figures for projects and accounts. It builds SQL text against the
''' outer connection cn and reads single aggregate rows through ADODB recordsets. The spending
''' functions sum EuroDepositi minus EuroPrelievi from partitadoppia. The budget functions read a
''' per-project budget table, named by F_TabBudget, and pick the latest revision column that holds
''' data. Caller ids are mostly bound through ComandoParametri in the order their ? markers appear,
''' while table names, column names, years and currency ids are concatenated into the text.
''' Applica_Tasso converts a caller's recordset in place using rates that leggi_tassi_cambio loads
''' into the module array ArrayValute, and several functions overwrite the outer TblInput and sql
''' strings or write default rates back to the database before reading.
''' </summary>
Module GestisciBudgetTmp
    Dim Passi As Decimal
    Dim Passo_attuale As Decimal
    ''' <summary>
    ''' Rate slot index that Applica_Tasso steps through the fixed-period fields and then recomputes
    ''' for each revision date; it is a Double but is used as an array index.
    ''' </summary>
    Dim i As Double
    ''' <summary>
    ''' Position in DateArray1 of the revision date Applica_Tasso is examining, moving through 12 to
    ''' 16 for revisions 1 to 5.
    ''' </summary>
    Dim F As Double

    Dim Expenses1 As Decimal
    Dim Expenses2 As Decimal
    Dim Expenses3 As Decimal
    Dim Expenses4 As Decimal
    Dim Expenses5 As Decimal
    Dim Expenses6 As Decimal
    Dim Expenses7 As Decimal
    Dim Expenses8 As Decimal
    Dim Expenses9 As Decimal
    Dim Expenses10 As Decimal
    Dim Expenses11 As Decimal
    Dim Expenses12 As Decimal

    Dim Budget1 As Decimal
    Dim Budget2 As Decimal
    Dim Budget3 As Decimal
    Dim Budget4 As Decimal
    Dim Budget5 As Decimal
    Dim Budget6 As Decimal
    Dim Budget7 As Decimal
    Dim Budget8 As Decimal
    Dim Budget9 As Decimal
    Dim Budget10 As Decimal
    Dim Budget11 As Decimal
    Dim Budget12 As Decimal

    Dim euroexpenses1 As Decimal
    Dim euroexpenses2 As Decimal
    Dim euroexpenses3 As Decimal
    Dim euroexpenses4 As Decimal
    Dim euroexpenses5 As Decimal
    Dim euroexpenses6 As Decimal
    Dim euroexpenses7 As Decimal
    Dim euroexpenses8 As Decimal
    Dim euroexpenses9 As Decimal
    Dim euroexpenses10 As Decimal
    Dim euroexpenses11 As Decimal
    Dim euroexpenses12 As Decimal

    Dim BudgetRevised1 As Decimal
    Dim Revision1 As Decimal
    Dim BudgetRevised2 As Decimal
    Dim Revision2 As Decimal
    Dim BudgetRevised3 As Decimal
    Dim Revision3 As Decimal
    Dim BudgetRevised4 As Decimal
    Dim Revision4 As Decimal
    Dim BudgetRevised5 As Decimal
    Dim Revision5 As Decimal
    Dim BudgetApproved As Decimal
    ''' <summary>
    ''' Exchange rates for periods 1 to 12, filled by leggi_tassi_cambio and read by Applica_Tasso;
    ''' slot 0 is neither written nor read by the code in this module.
    ''' </summary>
    Dim ArrayValute(0 To 12) As Decimal

    ''' <summary>
    ''' Builds a text command on the given connection and appends one input parameter per value, in
    ''' argument order, so values must follow the order of the ? markers in the text. Each parameter
    ''' is typed adDouble with an empty name, so ids bound here travel as numbers. A call with no
    ''' values yields a command with no parameters.
    ''' </summary>
    Private Function ComandoParametri(ByVal conn As Object, ByVal testo As String, ByVal ParamArray valori() As Object) As ADODB.Command
        Dim cmd As New ADODB.Command
        cmd.ActiveConnection = conn
        cmd.CommandText = testo
        cmd.CommandType = ADODB.CommandTypeEnum.adCmdText
        For Each valore As Object In valori
            cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adDouble, ADODB.ParameterDirectionEnum.adParamInput, 0, valore))
        Next
        Return cmd
    End Function

    ''' <summary>
    ''' Returns True only when the conti row for idconto has Idmastro equal to 4; a missing row or
    ''' any other Idmastro leaves the False set on entry.
    ''' </summary>
    Public Function Spesa(ByRef idconto) As Boolean
        Spesa = False
        Dim rs As New ADODB.Recordset
        ' Assigns the outer TblInput, so any text a caller left there is replaced.
        TblInput = "Select * from conti where idconto = ?"
        ' From here runtime errors are skipped and execution continues with the next statement, so
        ' a failed open or read does not raise to the caller.
        On Error Resume Next
        rs.Open(ComandoParametri(cn, TblInput, idconto), , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF = False Then
            Select Case rs.Fields("Idmastro").Value
                Case 4
                    Spesa = True
                Case Else
            End Select
            rs.Close()
        Else
            rs.Close()
        End If
    End Function

    ''' <summary>
    ''' Returns the net movement, EuroDepositi minus EuroPrelievi, in partitadoppia for one contact,
    ''' or for one account when no contact is given, optionally limited to one project. Example:
    ''' rows with deposits 100 and withdrawals 30, and deposits 0 and withdrawals 20, give 70 minus
    ''' 20, that is 50.
    ''' </summary>
    Public Function Speso_budget_1(ByRef C_Contatto, ByRef C_id_conto, ByRef C_Progetto) As Decimal
        Dim rs As New ADODB.Recordset
        Dim valori As New System.Collections.Generic.List(Of Object)
        ' With neither a contact nor an account there is nothing to group on, so 0 is returned
        ' without any query.
        If IsNt(C_Contatto) And IsNt(C_id_conto) Then
            Speso_budget_1 = 0
            Exit Function
        End If
        TblInput = "SELECT "
        TblInput = TblInput & " Sum([partitadoppia].[EuroDepositi]-[partitadoppia].EuroPrelievi) AS budgetrealizzato"
        TblInput = TblInput & " From partitadoppia "
        ' The project marker comes first in the text, so its value is added to valori first; the
        ' grouping id below is added second to keep the positional order.
        If Not IsNt(C_Progetto) Then
            TblInput = TblInput & " where partitadoppia.idprogettorendiconto= ?"
            valori.Add(C_Progetto)
        End If
        ' The contact takes priority: when both ids are given only idcontatto is used. HAVING
        ' keeps the single group whose id matches, so at most one row returns.
        If Not IsNt(C_Contatto) Then
            TblInput = TblInput & " GROUP BY partitadoppia.idcontatto" &
                                    " HAVING (((partitadoppia.idcontatto)= ?))"
            valori.Add(C_Contatto)
        Else
            TblInput = TblInput & " GROUP BY partitadoppia.idconto" &
                                   " having (((partitadoppia.idconto)= ?))"
            valori.Add(C_id_conto)
        End If
        rs.Open(ComandoParametri(cn, TblInput, valori.ToArray()), , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' No row means no movements for that id, and a null sum is also read as 0. ADO matches
        ' field names without regard to case, so BudgetRealizzato reads the budgetrealizzato
        ' alias.
        If Not rs.EOF Then
            Speso_budget_1 = 0
            If Not IsNt(rs.Fields("BudgetRealizzato").Value) Then Speso_budget_1 = rs.Fields("BudgetRealizzato").Value
        Else
            Speso_budget_1 = 0
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Same net sum as Speso_budget_1 with an optional DataReport range. The dates are written into
    ''' the text through MaggioreStringaData, MinoreStringaData or StringaData rather than bound, so
    ''' they add nothing to valori and the markers stay project first, then contact or account.
    ''' </summary>
    Public Function Speso_budget_Date(ByRef C_Contatto As Object, ByRef C_id_conto As Object, ByRef C_Progetto As Object, ByRef Datainizio As Date, ByRef DataFine As Date) As Decimal
        Dim rs As New ADODB.Recordset
        Dim valori As New System.Collections.Generic.List(Of Object)
        If IsNt(C_Contatto) And IsNt(C_id_conto) Then
            Speso_budget_Date = 0
            Exit Function
        End If
        TblInput = "SELECT "
        TblInput = TblInput & " Sum([partitadoppia].[EuroDepositi]-[partitadoppia].EuroPrelievi) AS budgetrealizzato"
        TblInput = TblInput & " From partitadoppia "
        If Not IsNt(C_Progetto) Then
            TblInput = TblInput & " where partitadoppia.idprogettorendiconto= ?"
            valori.Add(C_Progetto)
        End If
        ' Only a start date gives DataReport > start, only an end date gives DataReport < end, and
        ' both give a BETWEEN that includes both ends; with neither, no date condition is added.
        ' Not is applied before And in each test.
        If Not IsNt(Datainizio) And IsNt(DataFine) Then
            ' The text is searched for the lowercase word where, written only by the project
            ' branch, to decide between joining with and or opening the WHERE clause.
            If InStr(1, TblInput, "where") <> 0 Then
                TblInput = TblInput & " and "
            Else
                TblInput = TblInput & " where "
            End If
            TblInput = TblInput & " DataReport > " & MaggioreStringaData(Datainizio)
        ElseIf IsNt(Datainizio) And Not IsNt(DataFine) Then
            If InStr(1, TblInput, "where") <> 0 Then
                TblInput = TblInput & " and "
            Else
                TblInput = TblInput & " where "
            End If
            TblInput = TblInput & " DataReport < " & MinoreStringaData(DataFine)
        ElseIf Not IsNt(Datainizio) And Not IsNt(DataFine) Then
            If InStr(1, TblInput, "where") <> 0 Then
                TblInput = TblInput & " and "
            Else
                TblInput = TblInput & " where "
            End If
            TblInput = TblInput & " DataReport between  " & StringaData(Datainizio)
            TblInput = TblInput & " and  " & StringaData(DataFine)
        End If

        ' GROUP BY follows any WHERE, so the project and date filters remove rows before they are
        ' summed for the contact or account.
        If Not IsNt(C_Contatto) Then
            TblInput = TblInput & " GROUP BY partitadoppia.idcontatto" &
                                    " HAVING (((partitadoppia.idcontatto)= ?))"
            valori.Add(C_Contatto)
        Else
            TblInput = TblInput & " GROUP BY partitadoppia.idconto" &
                                   " having (((partitadoppia.idconto)= ?))"
            valori.Add(C_id_conto)
        End If
        rs.Open(ComandoParametri(cn, TblInput, valori.ToArray()), , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            Speso_budget_Date = 0
            If Not IsNt(rs.Fields("BudgetRealizzato").Value) Then Speso_budget_Date = rs.Fields("BudgetRealizzato").Value
        Else
            Speso_budget_Date = 0
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Same net sum over partitadoppia, but the id test goes into WHERE instead of GROUP BY and
    ''' HAVING. The query therefore always returns one aggregate row, whose sum is null when nothing
    ''' matches and is then read as 0.
    ''' </summary>
    Public Function Speso_budget(ByRef C_Contatto As Object, ByRef C_id_conto As Object, ByRef C_Progetto As Object, Optional ByRef Id1 As Double = 0, Optional ByRef Id2 As Double = 0) As Decimal
        Dim rs As New ADODB.Recordset
        Dim valori As New System.Collections.Generic.List(Of Object)
        If IsNt(C_Contatto) And IsNt(C_id_conto) Then
            Speso_budget = 0
            Exit Function
        End If
        sql = "SELECT "
        sql = sql & vbCrLf & " Sum(EuroDepositi-EuroPrelievi) AS budgetrealizzato"
        sql = sql & vbCrLf & " From partitadoppia P "
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " where P.idprogettorendiconto= ?"
            valori.Add(C_Progetto)
        End If
        ' The contact again wins over the account. The and or where choice depends on whether the
        ' project filter already opened a WHERE clause. Example: project 7 and account 12 end the
        ' text in where P.idprogettorendiconto= ? and (P.idconto = ?) with the values bound as 7
        ' then 12.
        If Not IsNt(C_Contatto) Then
            If InStr(1, sql, "where") <> 0 Then
                sql = sql & " and "
            Else
                sql = sql & " where "
            End If
            sql = sql & vbCrLf & " ( P.idcontatto= ?)"
            valori.Add(C_Contatto)
        Else
            If InStr(1, sql, "where") <> 0 Then
                sql = sql & " and "
            Else
                sql = sql & " where "
            End If
            sql = sql & vbCrLf & "  (P.idconto = ?)"
            valori.Add(C_id_conto)
        End If
        ' From here an error shows its description in a message box, and Resume Next then
        ' continues with the statement after the one that failed.
        On Error GoTo ErrorSpeso
        rs.Open(ComandoParametri(cn, sql, valori.ToArray()), , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Speso_budget = 0
        If Not rs.EOF Then
            If Not IsNt(rs.Fields("BudgetRealizzato").Value) Then
                Speso_budget = rs.Fields("BudgetRealizzato").Value
            End If
        Else
            Speso_budget = 0
        End If
        rs.Close()
        Exit Function
ErrorSpeso:
        MsgBox(Err.Description)
        Resume Next
    End Function


    ''' <summary>
    ''' Returns the whole budget total of a project at its latest stage. That is either the base
    ''' column or the highest-numbered BudgetRevised column with a non-null total. The table name
    ''' comes from F_TabBudget and must pass VerificaBudgetNome before it is concatenated into the
    ''' SQL.
    ''' </summary>
    Public Function F_ValoreBudget(ByRef idprogetto As Double) As Decimal
        Dim rs As New ADODB.Recordset
        Dim Nome_Budget As String
        Dim Ind_Val As Short
        F_ValoreBudget = 0
        If IsNt(idprogetto) Then
            F_ValoreBudget = 0
            Exit Function
        Else
            Nome_Budget = F_TabBudget(idprogetto)
            If VerificaBudgetNome(Nome_Budget) = False Then
                F_ValoreBudget = 0
                Exit Function
            End If
            TblInput = "SELECT  "
            ' F_ValutaReport picks the base column: 1001 reads BudgetApproved and any other value
            ' reads Budgetproposal. The five revision columns are summed in both cases.
            If F_ValutaReport(idprogetto) = 1001 Then
                TblInput = TblInput & " Sum( " & Nome_Budget & ".BudgetApproved) AS BudgetPrevisto, "
            Else
                TblInput = TblInput & " Sum( " & Nome_Budget & ".Budgetproposal) AS BudgetPrevisto, "
            End If
            TblInput = TblInput & " Sum( " & Nome_Budget & ".BudgetRevised1) AS BudgetRevised1, "
            TblInput = TblInput & " Sum( " & Nome_Budget & ".BudgetRevised2) AS BudgetRevised2, "
            TblInput = TblInput & " Sum( " & Nome_Budget & ".BudgetRevised3) AS BudgetRevised3, "
            TblInput = TblInput & " Sum( " & Nome_Budget & ".BudgetRevised4) AS BudgetRevised4, "
            TblInput = TblInput & " Sum( " & Nome_Budget & ".BudgetRevised5) AS BudgetRevised5 "
            TblInput = TblInput & " FROM " & Nome_Budget

            ' An aggregate without GROUP BY yields one row, so the EOF branch is a guard. A table
            ' with no rows gives null sums and therefore a result of 0.
            rs.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' esamina tutti i record , passando per il record in cui c'è un conto corrispondente
            If rs.EOF = False Then
                rs.MoveFirst()
                ' The checks run in ascending order and each match overwrites Ind_Val, so the last
                ' non-null revision wins even past a null one. Example: totals 1000, 1200, null,
                ' 1500, null, null give Ind_Val 3 and a result of 1500.
                If Not IsNt(rs.Fields("BudgetPrevisto").Value) Then  '  ci sono quote di budget 
                    Ind_Val = 0
                End If
                If Not IsNt(rs.Fields("BudgetRevised1").Value) Then  '  ci sono revision
                    Ind_Val = 1
                End If
                If Not IsNt(rs.Fields("BudgetRevised2").Value) Then  '  ci sono revision
                    Ind_Val = 2
                End If
                If Not IsNt(rs.Fields("BudgetRevised3").Value) Then  '  ci sono revision
                    Ind_Val = 3
                End If
                If Not IsNt(rs.Fields("BudgetRevised4").Value) Then  '  ci sono revision
                    Ind_Val = 4
                End If
                If Not IsNt(rs.Fields("BudgetRevised5").Value) Then  '  ci sono revision
                    Ind_Val = 5
                End If
            Else
                F_ValoreBudget = 0
                rs.Close()
                Exit Function
            End If
        End If
' Control reaches this label by falling through, not by a jump, and errors are ignored from here
' on. Ind_Val starts at 0, so when every total is null Case 0 finds a null and the result stays 0.
ErrorF_ValoreBudget:
        On Error Resume Next
        If Not rs.EOF Then
            Select Case Ind_Val
                Case 0
                    If Not IsNt(rs.Fields("BudgetPrevisto").Value) Then F_ValoreBudget = rs.Fields("BudgetPrevisto").Value
                Case 1
                    If Not IsNt(rs.Fields("BudgetRevised1").Value) Then F_ValoreBudget = rs.Fields("BudgetRevised1").Value
                Case 2
                    If Not IsNt(rs.Fields("BudgetRevised2").Value) Then F_ValoreBudget = rs.Fields("BudgetRevised2").Value
                Case 3
                    If Not IsNt(rs.Fields("BudgetRevised3").Value) Then F_ValoreBudget = rs.Fields("BudgetRevised3").Value
                Case 4
                    If Not IsNt(rs.Fields("BudgetRevised4").Value) Then F_ValoreBudget = rs.Fields("BudgetRevised4").Value
                Case 5
                    If Not IsNt(rs.Fields("BudgetRevised5").Value) Then F_ValoreBudget = rs.Fields("BudgetRevised5").Value
                Case Else
                    F_ValoreBudget = 0
            End Select
        End If
        rs.Close()
    End Function

    ''' <summary>
    ''' Per-account form of F_ValoreBudget with the same base-column choice and latest-revision
    ''' rule. Both the revision index and the value come from the rows of that one account, so two
    ''' accounts of one project can be read at different revision levels.
    ''' </summary>
    Public Function F_ValoreBudgetConto(ByRef idprogetto, ByRef C_Conto) As Decimal
        Dim rs As New ADODB.Recordset
        Dim Nome_Budget As String
        Dim Ind_Val As Short
        F_ValoreBudgetConto = 0
        If IsNt(idprogetto) Then
            F_ValoreBudgetConto = 0
            Exit Function
        End If
        If IsNt(C_Conto) Then
            F_ValoreBudgetConto = 0
            Exit Function
        End If
        Nome_Budget = F_TabBudget(idprogetto)
        If VerificaBudgetNome(Nome_Budget) = False Then
            F_ValoreBudgetConto = 0
            Exit Function
        End If
        TblInput = "SELECT  "
        If F_ValutaReport(idprogetto) = 1001 Then
            TblInput = TblInput & " Sum( " & Nome_Budget & ".BudgetApproved) AS BudgetPrevisto, "
        Else
            TblInput = TblInput & " Sum( " & Nome_Budget & ".Budgetproposal) AS BudgetPrevisto, "
        End If
        TblInput = TblInput & " Sum( " & Nome_Budget & ".BudgetRevised1) AS BudgetRevised1, "
        TblInput = TblInput & " Sum( " & Nome_Budget & ".BudgetRevised2) AS BudgetRevised2, "
        TblInput = TblInput & " Sum( " & Nome_Budget & ".BudgetRevised3) AS BudgetRevised3, "
        TblInput = TblInput & " Sum( " & Nome_Budget & ".BudgetRevised4) AS BudgetRevised4, "
        TblInput = TblInput & " Sum( " & Nome_Budget & ".BudgetRevised5) AS BudgetRevised5 "
        TblInput = TblInput & " FROM " & Nome_Budget
        ' Only the account is bound; the table and column names are part of the text. Without
        ' GROUP BY the query still returns one row when the account has no rows, and its null sums
        ' read as 0.
        TblInput = TblInput & " where idconto = ?"
        rs.Open(ComandoParametri(cn, TblInput, C_Conto), , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' esamina tutti i record , passando per il record in cui c'è un conto corrispondente
        If rs.EOF = False Then
            ' Ind_Val reflects only this account's non-null revision totals, unlike Valore_budget,
            ' which takes it from the whole table.
            rs.MoveFirst()
            If Not IsNt(rs.Fields("BudgetPrevisto").Value) Then  '  ci sono quote di budget 
                Ind_Val = 0
            End If
            If Not IsNt(rs.Fields("BudgetRevised1").Value) Then  '  ci sono revision
                Ind_Val = 1
            End If
            If Not IsNt(rs.Fields("BudgetRevised2").Value) Then  '  ci sono revision
                Ind_Val = 2
            End If
            If Not IsNt(rs.Fields("BudgetRevised3").Value) Then  '  ci sono revision
                Ind_Val = 3
            End If
            If Not IsNt(rs.Fields("BudgetRevised4").Value) Then  '  ci sono revision
                Ind_Val = 4
            End If
            If Not IsNt(rs.Fields("BudgetRevised5").Value) Then  '  ci sono revision
                Ind_Val = 5
            End If
        Else
            F_ValoreBudgetConto = 0
            rs.Close()
            Exit Function
        End If
' As in F_ValoreBudget, control falls into this label and the column chosen by Ind_Val is
' returned, with a null value leaving 0.
ErrorF_ValoreBudgetConto:
        On Error Resume Next
        If Not rs.EOF Then
            Select Case Ind_Val
                Case 0
                    If Not IsNt(rs.Fields("BudgetPrevisto").Value) Then F_ValoreBudgetConto = rs.Fields("BudgetPrevisto").Value
                Case 1
                    If Not IsNt(rs.Fields("BudgetRevised1").Value) Then F_ValoreBudgetConto = rs.Fields("BudgetRevised1").Value
                Case 2
                    If Not IsNt(rs.Fields("BudgetRevised2").Value) Then F_ValoreBudgetConto = rs.Fields("BudgetRevised2").Value
                Case 3
                    If Not IsNt(rs.Fields("BudgetRevised3").Value) Then F_ValoreBudgetConto = rs.Fields("BudgetRevised3").Value
                Case 4
                    If Not IsNt(rs.Fields("BudgetRevised4").Value) Then F_ValoreBudgetConto = rs.Fields("BudgetRevised4").Value
                Case 5
                    If Not IsNt(rs.Fields("BudgetRevised5").Value) Then F_ValoreBudgetConto = rs.Fields("BudgetRevised5").Value
                Case Else
                    F_ValoreBudgetConto = 0
            End Select
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Like F_ValoreBudget but aimed at a euro figure. The base is always BudgetApproved. When
    ''' F_ValutaReport is not 1001, each revision total is divided by the project rate from
    ''' F_TassoBudget inside the query.
    ''' </summary>
    Public Function F_ValoreBudgetEuro(ByRef idprogetto As Double) As Decimal
        Dim rs As New ADODB.Recordset
        Dim Nome_Budget As String
        Dim Ind_Val As Short
        F_ValoreBudgetEuro = 0
        If IsNt(idprogetto) Then
            F_ValoreBudgetEuro = 0
            Exit Function
        End If
        Nome_Budget = F_TabBudget(idprogetto)
        If VerificaBudgetNome(Nome_Budget) = False Then
            F_ValoreBudgetEuro = 0
            Exit Function
        End If

        TblInput = "SELECT  "
        TblInput = TblInput & " Sum( " & Nome_Budget & ".BudgetApproved) AS BudgetPrevisto, "
        If F_ValutaReport(idprogetto) <> 1001 Then
            ' The rate is inlined as a whole number of ten-thousandths, with digits past the
            ' fourth decimal dropped by Int. Example: a rate of 1.25 becomes 12500, and a revision
            ' sum of 25000 becomes 25000 * 10000 / 12500 = 20000. F_TassoBudget runs once for each
            ' of the five columns, and each call also executes its UPDATE.
            TblInput = TblInput & " Sum( " & Nome_Budget & ".BudgetRevised1) * 10000 / " & Int(F_TassoBudget(idprogetto) * 10000) & " AS BudgetRevised1, "
            TblInput = TblInput & " Sum( " & Nome_Budget & ".BudgetRevised2) * 10000 / " & Int(F_TassoBudget(idprogetto) * 10000) & "AS BudgetRevised2, "
            TblInput = TblInput & " Sum( " & Nome_Budget & ".BudgetRevised3) * 10000 / " & Int(F_TassoBudget(idprogetto) * 10000) & "AS BudgetRevised3, "
            TblInput = TblInput & " Sum( " & Nome_Budget & ".BudgetRevised4) * 10000 / " & Int(F_TassoBudget(idprogetto) * 10000) & "AS BudgetRevised4, "
            TblInput = TblInput & " Sum( " & Nome_Budget & ".BudgetRevised5) * 10000 / " & Int(F_TassoBudget(idprogetto) * 10000) & "AS BudgetRevised5 "
        Else
            TblInput = TblInput & " Sum( " & Nome_Budget & ".BudgetRevised1) AS BudgetRevised1, "
            TblInput = TblInput & " Sum( " & Nome_Budget & ".BudgetRevised2) AS BudgetRevised2, "
            TblInput = TblInput & " Sum( " & Nome_Budget & ".BudgetRevised3) AS BudgetRevised3, "
            TblInput = TblInput & " Sum( " & Nome_Budget & ".BudgetRevised4) AS BudgetRevised4, "
            TblInput = TblInput & " Sum( " & Nome_Budget & ".BudgetRevised5) AS BudgetRevised5 "
        End If
        TblInput = TblInput & " FROM " & Nome_Budget
        rs.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' esamina tutti i record , passando per il record in cui c'è un conto corrispondente
        If rs.EOF = False Then
            rs.MoveFirst()
            If Not IsNt(rs.Fields("BudgetPrevisto").Value) Then  '  ci sono quote di budget 
                Ind_Val = 0
            End If
            If Not IsNt(rs.Fields("BudgetRevised1").Value) Then  '  ci sono revision
                Ind_Val = 1
            End If
            If Not IsNt(rs.Fields("BudgetRevised2").Value) Then  '  ci sono revision
                Ind_Val = 2
            End If
            If Not IsNt(rs.Fields("BudgetRevised3").Value) Then  '  ci sono revision
                Ind_Val = 3
            End If
            If Not IsNt(rs.Fields("BudgetRevised4").Value) Then  '  ci sono revision
                Ind_Val = 4
            End If
            If Not IsNt(rs.Fields("BudgetRevised5").Value) Then  '  ci sono revision
                Ind_Val = 5
            End If
        Else
            F_ValoreBudgetEuro = 0
            rs.Close()
            Exit Function
        End If
' Returns the column chosen by Ind_Val. In the converted case the revision values were already
' divided by the rate in the query, so no further scaling happens here.
ErrorF_ValoreBudgetEuro:
        On Error Resume Next
        If Not rs.EOF Then
            Select Case Ind_Val
                Case 0
                    If Not IsNt(rs.Fields("BudgetPrevisto").Value) Then F_ValoreBudgetEuro = rs.Fields("BudgetPrevisto").Value
                Case 1
                    If Not IsNt(rs.Fields("BudgetRevised1").Value) Then F_ValoreBudgetEuro = rs.Fields("BudgetRevised1").Value
                Case 2
                    If Not IsNt(rs.Fields("BudgetRevised2").Value) Then F_ValoreBudgetEuro = rs.Fields("BudgetRevised2").Value
                Case 3
                    If Not IsNt(rs.Fields("BudgetRevised3").Value) Then F_ValoreBudgetEuro = rs.Fields("BudgetRevised3").Value
                Case 4
                    If Not IsNt(rs.Fields("BudgetRevised4").Value) Then F_ValoreBudgetEuro = rs.Fields("BudgetRevised4").Value
                Case 5
                    If Not IsNt(rs.Fields("BudgetRevised5").Value) Then F_ValoreBudgetEuro = rs.Fields("BudgetRevised5").Value
                Case Else
                    F_ValoreBudgetEuro = 0
            End Select
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Returns the planned cost of one proposal and account from ProgettiDettaglioAttività,
    ''' optionally for one start year. Each row adds (QuantitaBudget + QuantitaALavoro) * durata /
    ''' tasso * (PrezzoBudget + PrezzoALavoro). Example: quantities 2 and 1, durata 4, tasso 2 and
    ''' prices 10 and 5 give 3 * 4 / 2 * 15 = 90.
    ''' </summary>
    Public Function F_ValorePrevisione(ByRef idprogetto As Object, ByRef idconto As Object, ByRef idsede As Object, ByRef Anno As Integer) As Decimal
        Dim rs As New ADODB.Recordset
        ' Rewrites every null or zero tasso in the table to 1 before reading, so the division in
        ' the query does not meet a zero or null tasso. This runs on each call, even when the ids
        ' are missing and 0 is returned.
        EseguiSqlComm("update ProgettiDettaglioAttività set tasso = 1 where tasso is null or tasso =0")
        F_ValorePrevisione = 0
        If IsNt(idprogetto) Or IsNt(idconto) Then
            F_ValorePrevisione = 0
            Exit Function
        Else
            sql = "SELECT  "
            sql = sql & vbCrLf & " sum((" &
                  " QuantitaBudget + QuantitaALavoro )*" &
                  " durata /" &
                  " tasso" &
                  " *(" &
                  " PrezzoBudget + PrezzoALavoro" & " ))" &
                  " as budgetprevisto"
            sql = sql & vbCrLf & " From  ProgettiDettaglioAttività "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " idproposta = ?"
            sql = sql & vbCrLf & " and"
            sql = sql & vbCrLf & " idconto = ?"
            If Not IsNt(Anno) Then
                sql = sql & vbCrLf & " and"
                ' The year is concatenated into the text rather than bound, so the two bound
                ' values stay idprogetto then idconto in marker order.
                sql = sql & vbCrLf & " year(startdate) = " & Anno
            End If
            rs.Open(ComandoParametri(cn, sql, idprogetto, idconto), , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If Not rs.EOF Then
                If Not IsNt(rs.Fields("BudgetPrevisto").Value) Then F_ValorePrevisione = rs.Fields("BudgetPrevisto").Value
            End If
            rs.Close()
        End If
    End Function

    ''' <summary>
    ''' Returns one account's budget at the revision level of the whole table. A first query over
    ''' all accounts sets Ind_Val to the highest revision column with any non-null total, and a
    ''' second query reads that same column for idconto only. Example: if any account has
    ''' BudgetRevised2 but this account's BudgetRevised2 is null, the result is 0, not an earlier
    ''' revision.
    ''' </summary>
    Public Function Valore_budget(ByRef idprogetto As Double, ByRef idconto As Object) As Decimal
        Dim rs As New ADODB.Recordset
        Dim Ind_Val As Short
        If IsNt(idprogetto) Or IsNt(idconto) Then
            Valore_budget = 0
            Exit Function
        End If
        Nome_Budget = F_TabBudget(idprogetto)
        ' A missing table name, or one VerificaBudgetNome rejects, returns 0 before any SQL is
        ' built from it.
        If IsNt(Nome_Budget) Then
            Valore_budget = 0
            Exit Function
        End If
        If VerificaBudgetNome(Nome_Budget) = False Then
            Valore_budget = 0
            Exit Function
        End If
        '   se esiste il conto
        '   se esiste la valuta del budget 
        TblInput = "SELECT  "
        ' As elsewhere, 1001 selects BudgetApproved as the base and any other value
        ' BudgetProposal; the revision columns are the same in both branches.
        If F_ValutaReport(idprogetto) = 1001 Then
            TblInput = TblInput & " Sum( " & Nome_Budget & ".BudgetApproved) AS BudgetPrevisto, "
            TblInput = TblInput & " Sum( " & Nome_Budget & ".BudgetRevised1) AS BudgetRevised1, "
            TblInput = TblInput & " Sum( " & Nome_Budget & ".BudgetRevised2) AS BudgetRevised2, "
            TblInput = TblInput & " Sum( " & Nome_Budget & ".BudgetRevised3) AS BudgetRevised3, "
            TblInput = TblInput & " Sum( " & Nome_Budget & ".BudgetRevised4) AS BudgetRevised4, "
            TblInput = TblInput & " Sum( " & Nome_Budget & ".BudgetRevised5) AS BudgetRevised5 "
        Else
            TblInput = TblInput & " Sum( " & Nome_Budget & ".BudgetProposal) AS BudgetPrevisto, "
            TblInput = TblInput & " Sum( " & Nome_Budget & ".BudgetRevised1) AS BudgetRevised1, "
            TblInput = TblInput & " Sum( " & Nome_Budget & ".BudgetRevised2) AS BudgetRevised2, "
            TblInput = TblInput & " Sum( " & Nome_Budget & ".BudgetRevised3) AS BudgetRevised3, "
            TblInput = TblInput & " Sum( " & Nome_Budget & ".BudgetRevised4) AS BudgetRevised4, "
            TblInput = TblInput & " Sum( " & Nome_Budget & ".BudgetRevised5) AS BudgetRevised5 "
        End If
        TblInput = TblInput & " FROM " & Nome_Budget
        ' determina l'indice della Revision o del Budget all'ultimo megging
        rs.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' Same ascending overwrite as in F_ValoreBudget, so the last non-null total across the
        ' whole table fixes Ind_Val for the account query.
        If rs.EOF = False Then
            rs.MoveFirst()
            If Not IsNt(rs.Fields("BudgetPrevisto").Value) Then Ind_Val = 0   '  ci sono quote di budget 
            If Not IsNt(rs.Fields("BudgetRevised1").Value) Then Ind_Val = 1  '  ci sono revision
            If Not IsNt(rs.Fields("BudgetRevised2").Value) Then Ind_Val = 2   '  ci sono revision
            If Not IsNt(rs.Fields("BudgetRevised3").Value) Then Ind_Val = 3    '  ci sono revision
            If Not IsNt(rs.Fields("BudgetRevised4").Value) Then Ind_Val = 4    '  ci sono revision
            If Not IsNt(rs.Fields("BudgetRevised5").Value) Then Ind_Val = 5    '  ci sono revision
        Else
            Valore_budget = 0
            rs.Close()
            Exit Function
        End If
        ' Closed so the same recordset object can be opened again for the per-account query.
        rs.Close()
        '  inizializza il nome del budget , esamina tutti i record , passando per il record in cui c'è un conto corrispondente
        TblInput = "SELECT   " & Nome_Budget & ".IDConto, "
        If F_ValutaReport(idprogetto) = 1001 Then
            TblInput = TblInput & " Sum( " & Nome_Budget & ".BudgetApproved) AS BudgetPrevisto, "
            TblInput = TblInput & " Sum( " & Nome_Budget & ".BudgetRevised1) AS BudgetRevised1, "
            TblInput = TblInput & " Sum( " & Nome_Budget & ".BudgetRevised2) AS BudgetRevised2, "
            TblInput = TblInput & " Sum( " & Nome_Budget & ".BudgetRevised3) AS BudgetRevised3, "
            TblInput = TblInput & " Sum( " & Nome_Budget & ".BudgetRevised4) AS BudgetRevised4, "
            TblInput = TblInput & " Sum( " & Nome_Budget & ".BudgetRevised5) AS BudgetRevised5 "
        Else
            TblInput = TblInput & " Sum( " & Nome_Budget & ".BudgetProposal) AS BudgetPrevisto, "
            TblInput = TblInput & " Sum( " & Nome_Budget & ".BudgetRevised1) AS BudgetRevised1, "
            TblInput = TblInput & " Sum( " & Nome_Budget & ".BudgetRevised2) AS BudgetRevised2, "
            TblInput = TblInput & " Sum( " & Nome_Budget & ".BudgetRevised3) AS BudgetRevised3, "
            TblInput = TblInput & " Sum( " & Nome_Budget & ".BudgetRevised4) AS BudgetRevised4, "
            TblInput = TblInput & " Sum( " & Nome_Budget & ".BudgetRevised5) AS BudgetRevised5 "
        End If

        TblInput = TblInput & " FROM " & Nome_Budget & "  "
        ' The account is the only bound value. Grouping by IDConto returns no row when the account
        ' has no budget rows, and the result then stays at the 0 set below.
        TblInput = TblInput & " where  " & Nome_Budget & ".IDConto =  ?"
        TblInput = TblInput & " GROUP BY  " & Nome_Budget & ".IDConto "
        rs.Open(ComandoParametri(cn, TblInput, idconto), , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Valore_budget = 0
        ' esamina tutti i record , passando per il record in cui c'è un conto corrispondente
        If rs.EOF = False Then
            Select Case Ind_Val
                Case 0
                    If Not IsNt(rs.Fields("BudgetPrevisto").Value) Then Valore_budget = rs.Fields("BudgetPrevisto").Value
                Case 1
                    If Not IsNt(rs.Fields("BudgetRevised1").Value) Then Valore_budget = rs.Fields("BudgetRevised1").Value
                Case 2
                    If Not IsNt(rs.Fields("BudgetRevised2").Value) Then Valore_budget = rs.Fields("BudgetRevised2").Value
                Case 3
                    If Not IsNt(rs.Fields("BudgetRevised3").Value) Then Valore_budget = rs.Fields("BudgetRevised3").Value
                Case 4
                    If Not IsNt(rs.Fields("BudgetRevised4").Value) Then Valore_budget = rs.Fields("BudgetRevised4").Value
                Case 5
                    If Not IsNt(rs.Fields("BudgetRevised5").Value) Then Valore_budget = rs.Fields("BudgetRevised5").Value
                Case Else
                    Valore_budget = 0
            End Select
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Converts a budget recordset in place, row by row, by multiplying amount fields by rates from
    ''' ArrayValute and saving each row. Fixed-period fields use rates 1 to 12 in period order. Each
    ''' revision uses the rate of the period its date in DateArray1 falls into.
    ''' </summary>
    Public Sub Applica_Tasso(ByRef rrcd1 As ADODB.Recordset, ByRef IdValuta As Integer, ByRef idprogetto As Object, ByRef DateArray1() As String)
        ' Right takes the last three characters of the id as text, which compare to 2 as a number.
        ' Example: 1002 gives 002 and exits, while 1012 gives 012 and goes on.
        If IdValuta = 1001 Or Right(IdValuta, 3) = 2 Then Exit Sub
        ' legge in ordine discendete i movimenti e nella data semplicemente modifica il tasso
        ' modifica solo se l IdContoBudget è zero
        ' per ogni riga imposta il tasso di cambio
        leggi_tassi_cambio(IdValuta, ArrayValute, idprogetto)
        ' modifica il tasso di cambio nei record del recordset
        If rrcd1.RecordCount = 0 Then Exit Sub
        ' leggi_tassi_cambio has just filled the module array ArrayValute by reference, and the
        ' loop reads those rates. The RecordCount test avoids calling MoveFirst on an empty
        ' recordset.
        rrcd1.MoveFirst()
        Do Until rrcd1.EOF
            ' imposta il tasso per ogni mese
            i = 0
            ' i is reset to 0 and raised to 1 before the first multiply, so BudgetApproved and
            ' euroexpenses_1_1 both use ArrayValute(1). Each following field takes the next slot,
            ' ending with euroexpenses_2_6 at slot 12.
            i = i + 1
            rrcd1.Fields("BudgetApproved").Value = rrcd1.Fields("BudgetApproved").Value * ArrayValute(i)

            rrcd1.Fields("euroexpenses_1_1").Value = rrcd1.Fields("euroexpenses_1_1").Value * ArrayValute(i)
            i = i + 1
            rrcd1.Fields("euroexpenses_2_1").Value = rrcd1.Fields("euroexpenses_2_1").Value * ArrayValute(i)
            i = i + 1
            rrcd1.Fields("euroexpenses_1_2").Value = rrcd1.Fields("euroexpenses_1_2").Value * ArrayValute(i)
            i = i + 1
            rrcd1.Fields("euroexpenses_2_2").Value = rrcd1.Fields("euroexpenses_2_2").Value * ArrayValute(i)
            i = i + 1
            rrcd1.Fields("euroexpenses_1_3").Value = rrcd1.Fields("euroexpenses_1_3").Value * ArrayValute(i)
            i = i + 1
            rrcd1.Fields("euroexpenses_2_3").Value = rrcd1.Fields("euroexpenses_2_3").Value * ArrayValute(i)
            i = i + 1
            rrcd1.Fields("euroexpenses_1_4").Value = rrcd1.Fields("euroexpenses_1_4").Value * ArrayValute(i)
            i = i + 1
            rrcd1.Fields("euroexpenses_2_4").Value = rrcd1.Fields("euroexpenses_2_4").Value * ArrayValute(i)
            i = i + 1
            rrcd1.Fields("euroexpenses_1_5").Value = rrcd1.Fields("euroexpenses_1_5").Value * ArrayValute(i)
            i = i + 1
            rrcd1.Fields("euroexpenses_2_5").Value = rrcd1.Fields("euroexpenses_2_5").Value * ArrayValute(i)
            i = i + 1
            rrcd1.Fields("euroexpenses_1_6").Value = rrcd1.Fields("euroexpenses_1_6").Value * ArrayValute(i)
            i = i + 1
            rrcd1.Fields("euroexpenses_2_6").Value = rrcd1.Fields("euroexpenses_2_6").Value * ArrayValute(i)

            ' The Budget fields restart at slot 1 in the same order: Budget_1_1 is 1, Budget_2_1
            ' is 2, Budget_1_2 is 3, up to Budget_2_6 at 12. This is the numbering F_BudgetInterim
            ' uses for N_Interim.
            i = 1
            rrcd1.Fields("Budget_1_1").Value = rrcd1.Fields("Budget_1_1").Value * ArrayValute(i)
            i = i + 1
            rrcd1.Fields("Budget_2_1").Value = rrcd1.Fields("Budget_2_1").Value * ArrayValute(i)
            i = i + 1
            rrcd1.Fields("Budget_1_2").Value = rrcd1.Fields("Budget_1_2").Value * ArrayValute(i)
            i = i + 1
            rrcd1.Fields("Budget_2_2").Value = rrcd1.Fields("Budget_2_2").Value * ArrayValute(i)
            i = i + 1
            rrcd1.Fields("Budget_1_3").Value = rrcd1.Fields("Budget_1_3").Value * ArrayValute(i)
            i = i + 1
            rrcd1.Fields("Budget_2_3").Value = rrcd1.Fields("Budget_2_3").Value * ArrayValute(i)
            i = i + 1
            rrcd1.Fields("Budget_1_4").Value = rrcd1.Fields("Budget_1_4").Value * ArrayValute(i)
            i = i + 1
            rrcd1.Fields("Budget_2_4").Value = rrcd1.Fields("Budget_2_4").Value * ArrayValute(i)
            i = i + 1
            rrcd1.Fields("Budget_1_5").Value = rrcd1.Fields("Budget_1_5").Value * ArrayValute(i)
            i = i + 1
            rrcd1.Fields("Budget_2_5").Value = rrcd1.Fields("Budget_2_5").Value * ArrayValute(i)
            i = i + 1
            rrcd1.Fields("Budget_1_6").Value = rrcd1.Fields("Budget_1_6").Value * ArrayValute(i)
            i = i + 1
            rrcd1.Fields("Budget_2_6").Value = rrcd1.Fields("Budget_2_6").Value * ArrayValute(i)
            'datainterim di indice 12 

            F = 12
            ' DateArray1(12) to DateArray1(16) hold the dates of revisions 1 to 5, and
            ' DateArray1(1) to DateArray1(11) are the period boundaries. An empty revision date
            ' skips the search and leaves i unchanged: 12 from the Budget loop for revision 1, or
            ' the previous revision's index for later ones.
            If IsNt(DateArray1(F)) Then
            Else
                ' i becomes 1 when the date is on or before DateArray1(1), otherwise one more than
                ' the last boundary it passes, so it stays between 1 and 12. Example: with
                ' ascending boundaries, a date after DateArray1(3) but not after DateArray1(4)
                ' gives i = 4. CDate parses the strings using the current culture.
                i = 0
                If CDate(DateArray1(F)) <= CDate(DateArray1(1)) Then i = 1
                If CDate(DateArray1(F)) > CDate(DateArray1(1)) Then i = 2
                If CDate(DateArray1(F)) > CDate(DateArray1(2)) Then i = 3
                If CDate(DateArray1(F)) > CDate(DateArray1(3)) Then i = 4
                If CDate(DateArray1(F)) > CDate(DateArray1(4)) Then i = 5
                If CDate(DateArray1(F)) > CDate(DateArray1(5)) Then i = 6
                If CDate(DateArray1(F)) > CDate(DateArray1(6)) Then i = 7
                If CDate(DateArray1(F)) > CDate(DateArray1(7)) Then i = 8
                If CDate(DateArray1(F)) > CDate(DateArray1(8)) Then i = 9
                If CDate(DateArray1(F)) > CDate(DateArray1(9)) Then i = 10
                If CDate(DateArray1(F)) > CDate(DateArray1(10)) Then i = 11
                If CDate(DateArray1(F)) > CDate(DateArray1(11)) Then i = 12
            End If

            ' A revised budget and its Revision amount share the rate chosen for that revision's
            ' date.
            rrcd1.Fields("BudgetRevised1").Value = rrcd1.Fields("BudgetRevised1").Value * ArrayValute(i)
            rrcd1.Fields("Revision1").Value = rrcd1.Fields("Revision1").Value * ArrayValute(i)
            ' The same search repeats for revisions 2 to 5, with F moving through 13 to 16.
            F = 13
            If IsNt(DateArray1(F)) Then
            Else
                i = 0
                If CDate(DateArray1(F)) <= CDate(DateArray1(1)) Then i = 1
                If CDate(DateArray1(F)) > CDate(DateArray1(1)) Then i = 2
                If CDate(DateArray1(F)) > CDate(DateArray1(2)) Then i = 3
                If CDate(DateArray1(F)) > CDate(DateArray1(3)) Then i = 4
                If CDate(DateArray1(F)) > CDate(DateArray1(4)) Then i = 5
                If CDate(DateArray1(F)) > CDate(DateArray1(5)) Then i = 6
                If CDate(DateArray1(F)) > CDate(DateArray1(6)) Then i = 7
                If CDate(DateArray1(F)) > CDate(DateArray1(7)) Then i = 8
                If CDate(DateArray1(F)) > CDate(DateArray1(8)) Then i = 9
                If CDate(DateArray1(F)) > CDate(DateArray1(9)) Then i = 10
                If CDate(DateArray1(F)) > CDate(DateArray1(10)) Then i = 11
                If CDate(DateArray1(F)) > CDate(DateArray1(11)) Then i = 12
            End If
            rrcd1.Fields("BudgetRevised2").Value = rrcd1.Fields("BudgetRevised2").Value * ArrayValute(i)
            rrcd1.Fields("Revision2").Value = rrcd1.Fields("Revision2").Value * ArrayValute(i)
            F = 14
            If IsNt(DateArray1(F)) Then
            Else
                i = 0
                If CDate(DateArray1(F)) <= CDate(DateArray1(1)) Then i = 1
                If CDate(DateArray1(F)) > CDate(DateArray1(1)) Then i = 2
                If CDate(DateArray1(F)) > CDate(DateArray1(2)) Then i = 3
                If CDate(DateArray1(F)) > CDate(DateArray1(3)) Then i = 4
                If CDate(DateArray1(F)) > CDate(DateArray1(4)) Then i = 5
                If CDate(DateArray1(F)) > CDate(DateArray1(5)) Then i = 6
                If CDate(DateArray1(F)) > CDate(DateArray1(6)) Then i = 7
                If CDate(DateArray1(F)) > CDate(DateArray1(7)) Then i = 8
                If CDate(DateArray1(F)) > CDate(DateArray1(8)) Then i = 9
                If CDate(DateArray1(F)) > CDate(DateArray1(9)) Then i = 10
                If CDate(DateArray1(F)) > CDate(DateArray1(10)) Then i = 11
                If CDate(DateArray1(F)) > CDate(DateArray1(11)) Then i = 12
            End If
            rrcd1.Fields("BudgetRevised3").Value = rrcd1.Fields("BudgetRevised3").Value * ArrayValute(i)
            rrcd1.Fields("Revision3").Value = rrcd1.Fields("Revision3").Value * ArrayValute(i)
            F = 15
            If IsNt(DateArray1(F)) Then
            Else
                i = 0
                If CDate(DateArray1(F)) <= CDate(DateArray1(1)) Then i = 1
                If CDate(DateArray1(F)) > CDate(DateArray1(1)) Then i = 2
                If CDate(DateArray1(F)) > CDate(DateArray1(2)) Then i = 3
                If CDate(DateArray1(F)) > CDate(DateArray1(3)) Then i = 4
                If CDate(DateArray1(F)) > CDate(DateArray1(4)) Then i = 5
                If CDate(DateArray1(F)) > CDate(DateArray1(5)) Then i = 6
                If CDate(DateArray1(F)) > CDate(DateArray1(6)) Then i = 7
                If CDate(DateArray1(F)) > CDate(DateArray1(7)) Then i = 8
                If CDate(DateArray1(F)) > CDate(DateArray1(8)) Then i = 9
                If CDate(DateArray1(F)) > CDate(DateArray1(9)) Then i = 10
                If CDate(DateArray1(F)) > CDate(DateArray1(10)) Then i = 11
                If CDate(DateArray1(F)) > CDate(DateArray1(11)) Then i = 12
            End If
            rrcd1.Fields("BudgetRevised4").Value = rrcd1.Fields("BudgetRevised4").Value * ArrayValute(i)
            rrcd1.Fields("Revision4").Value = rrcd1.Fields("Revision4").Value * ArrayValute(i)
            F = 16
            If IsNt(DateArray1(F)) Then
            Else
                i = 0
                If CDate(DateArray1(F)) <= CDate(DateArray1(1)) Then i = 1
                If CDate(DateArray1(F)) > CDate(DateArray1(1)) Then i = 2
                If CDate(DateArray1(F)) > CDate(DateArray1(2)) Then i = 3
                If CDate(DateArray1(F)) > CDate(DateArray1(3)) Then i = 4
                If CDate(DateArray1(F)) > CDate(DateArray1(4)) Then i = 5
                If CDate(DateArray1(F)) > CDate(DateArray1(5)) Then i = 6
                If CDate(DateArray1(F)) > CDate(DateArray1(6)) Then i = 7
                If CDate(DateArray1(F)) > CDate(DateArray1(7)) Then i = 8
                If CDate(DateArray1(F)) > CDate(DateArray1(8)) Then i = 9
                If CDate(DateArray1(F)) > CDate(DateArray1(9)) Then i = 10
                If CDate(DateArray1(F)) > CDate(DateArray1(10)) Then i = 11
                If CDate(DateArray1(F)) > CDate(DateArray1(11)) Then i = 12
            End If
            rrcd1.Fields("BudgetRevised5").Value = rrcd1.Fields("BudgetRevised5").Value * ArrayValute(i)
            rrcd1.Fields("Revision5").Value = rrcd1.Fields("Revision5").Value * ArrayValute(i)
            ' Each row is written with Update before MoveNext, so the caller must pass an
            ' updatable recordset.
            rrcd1.Update()
            rrcd1.MoveNext()
        Loop

    End Sub
    ''' <summary>
    ''' Every slot of ArrayValute starts at 1. Except for currency 1001 and ids ending in 002, the
    ''' Tasso values of the Cambi rows, ordered by inizio, are then copied into successive slots by
    ''' row position. Example: three rows with rates 1.1, 1.2 and 1.3 fill slots 1 to 3, slots 4 to
    ''' 12 stay 1, and rows after the twelfth are not read.
    ''' </summary>
    Public Sub leggi_tassi_cambio(ByRef IdValuta As Integer, ByRef ArrayValute() As Decimal, ByRef idprogetto As Object)
        ' legge tutti i tassi di cambio quali sono stati inseriti nel cambio prezzi per tutti i mesi in cui è stato modificato
        ' ottenendo un array in cui consideri per ogni mese, se non compare un mese applichi il tasso di cambio non modificato
        ' dal cambio prezzo
        Dim J As Integer
        ' Uses its own connection built from S_C_sql rather than cn, opened and closed within this
        ' call.
        Dim cnLoc As New ADODB.Connection
        cnLoc.ConnectionString = S_C_sql
        cnLoc.Open("")
        TblInput = "Select * from Cambi where Cambi.idprogetto = ?"
        ' The project is bound as a parameter, while the currency id is concatenated into the
        ' text.
        TblInput = TblInput & " and cambi.idValuta = " & IdValuta
        TblInput = TblInput & " order by cambi.inizio"
        ' rrcd10 is a recordset declared outside this module; it is opened here and closed before
        ' return, so it must not already be open when this runs.
        rrcd10.Open(ComandoParametri(cnLoc, TblInput, idprogetto), , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        J = 0
        For J = 1 To 12
            ArrayValute(J) = 1
        Next
        ' The query has already run, but for these currencies its rows are ignored and all twelve
        ' rates stay 1.
        If IdValuta = 1001 Or Right(IdValuta, 3) = 2 Then '1001 non espresso in euro o valuta ai costi
        Else
            If rrcd10.EOF = False Then
                rrcd10.MoveFirst()
                For J = 1 To 12
                    If rrcd10.EOF Then Exit For
                    ArrayValute(J) = rrcd10.Fields("Tasso").Value
                    rrcd10.MoveNext()
                Next
            End If
        End If
        rrcd10.Close()
        cnLoc.Close()
        cnLoc = Nothing
    End Sub
    ''' <summary>
    ''' Returns the TassoBudget of the project in the outer Id_Progetto, scaled by 1000000. Example:
    ''' a stored 1.25 gives 1250000, and a null value or missing row gives 1 * 1000000 = 1000000. An
    ''' Id_Progetto that IsNt rejects exits early with an unscaled 1.
    ''' </summary>
    Public Function Tasso_Budget() As Double
        Dim rs As New ADODB.Recordset
        Tasso_Budget = 1
        If IsNt(Id_Progetto) Then
            Tasso_Budget = 1
            Exit Function
        End If
        sql = "Select "
        sql = sql & vbCrLf & "  TassoBudget "
        sql = sql & vbCrLf & "  from progettitermine "
        sql = sql & vbCrLf & "  where id = ?"

        rs.Open(ComandoParametri(cn, sql, Id_Progetto), , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            If Not IsNt(rs.Fields("TassoBudget").Value) Then
                Tasso_Budget = rs.Fields("TassoBudget").Value
            Else
                Tasso_Budget = 1
            End If
        End If
        rs.Close()
        Tasso_Budget = Tasso_Budget * 1000000
    End Function
    ''' <summary>
    ''' Returns the stored TassoBudget of a project, or 1 when the id is missing or no row matches.
    ''' </summary>
    Public Function F_TassoBudget(ByRef C_Progetto) As Double
        Dim rs As New ADODB.Recordset
        Dim sqlTasso As String
        F_TassoBudget = 1
        If IsNt(C_Progetto) Then
            F_TassoBudget = 1
            Exit Function
        End If
        ' On each call every zero or null TassoBudget in progettitermine is set to 1, so a zero
        ' stored rate is read as 1. This assigns the outer sql string, while the read uses the
        ' local sqlTasso.
        sql = "UPDATE progettitermine SET TassoBudget = 1 where TassoBudget = 0 or TassoBudget IS NULL"
        cn.Execute(sql)
        sqlTasso = "Select "
        sqlTasso = sqlTasso & "  TassoBudget "
        sqlTasso = sqlTasso & "  from progettitermine "
        sqlTasso = sqlTasso & "  where id = ?"

        rs.Open(ComandoParametri(cn, sqlTasso, C_Progetto), , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            If Not IsNt(rs.Fields("TassoBudget").Value) Then
                F_TassoBudget = rs.Fields("TassoBudget").Value
            Else
                F_TassoBudget = 1
            End If
            rs.Close()
        Else
            rs.Close()
        End If
    End Function


    ''' <summary>
    ''' Returns the total of one period column for one account in the budget table NomeTab. C_Valuta
    ''' 1001 sums the Budget_ columns and anything else the Expenses_ columns. Odd N_Interim values
    ''' take the _1_ prefix and even ones _2_, with second number (N_Interim + 1) \ 2. Example:
    ''' N_Interim 7 gives Budget_1_4.
    ''' </summary>
    Public Function F_BudgetInterim(ByRef N_Interim As Integer, ByRef NomeTab As String, ByRef C_Valuta As Object, ByRef C_Conto As Object) As Double
        Dim sql As String
        Dim rsi7 As ADODB.Recordset
        F_BudgetInterim = 0
        ' N_Interim and C_Valuta are passed ByRef, so the defaults of 1 and 1001 set here and
        ' below are written back into the caller's variables.
        If IsNt(N_Interim) Then N_Interim = 1
        If IsNt(NomeTab) Then
            Exit Function
        End If
        If VerificaBudgetNome(NomeTab) = False Then
            Exit Function
        End If
        If IsNt(C_Conto) Then
            Exit Function
        Else
            If IsNt(C_Valuta) Then C_Valuta = 1001

        End If
        sql = "Select "
        sql = sql & " sum ("
        If C_Valuta = 1001 Then
            Select Case N_Interim
                Case 1
                    sql = sql & "Budget_1_1"
                Case 2
                    sql = sql & "Budget_2_1"
                Case 3
                    sql = sql & "Budget_1_2"
                Case 4
                    sql = sql & "Budget_2_2"
                Case 5
                    sql = sql & "Budget_1_3"
                Case 6
                    sql = sql & "Budget_2_3"
                Case 7
                    sql = sql & "Budget_1_4"
                Case 8
                    sql = sql & "Budget_2_4"
                Case 9
                    sql = sql & "Budget_1_5"
                Case 10
                    sql = sql & "Budget_2_5"
                Case 11
                    sql = sql & "Budget_1_6"
                Case 12
                    sql = sql & "Budget_2_6"
            End Select
        Else
            Select Case N_Interim
                Case 1
                    sql = sql & "Expenses_1_1"
                Case 2
                    sql = sql & "Expenses_2_1"
                Case 3
                    sql = sql & "Expenses_1_2"
                Case 4
                    sql = sql & "Expenses_2_2"
                Case 5
                    sql = sql & "Expenses_1_3"
                Case 6
                    sql = sql & "Expenses_2_3"
                Case 7
                    sql = sql & "Expenses_1_4"
                Case 8
                    sql = sql & "Expenses_2_4"
                Case 9
                    sql = sql & "Expenses_1_5"
                Case 10
                    sql = sql & "Expenses_2_5"
                Case 11
                    sql = sql & "Expenses_1_6"
                Case 12
                    sql = sql & "Expenses_2_6"
            End Select
        End If
        sql = sql & ") as Budget"
        sql = sql & " from " & NomeTab
        ' Only the account is bound; NomeTab and the column name go into the text after
        ' VerificaBudgetNome has accepted the name.
        sql = sql & " where idconto = ?"
        rsi7 = New ADODB.Recordset
        With rsi7
            .Open(ComandoParametri(cn, sql, C_Conto), , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' A SUM with WHERE still returns one row, whose value is null when the account has no
            ' rows; that null leaves the result at 0.
            If Not .EOF Then
                If Not IsNt(.Fields("Budget").Value) Then F_BudgetInterim = .Fields("Budget").Value
            End If
            .Close()
        End With
    End Function


    ''' <summary>
    ''' Returns the total of one period column across a project's whole budget table, with no
    ''' account filter. The prefix follows F_ValutaReport for the project rather than a passed
    ''' currency: 1001 selects Budget_ and anything else Expenses_, with the same 1 to 12 numbering
    ''' as F_BudgetInterim.
    ''' </summary>
    Public Function F_BudgetTotaleInterim(ByRef N_Interim As Integer, ByRef C_Progetto As Object) As Double
        Dim sql As String
        Dim NomeTab As String
        Dim rsi7 As ADODB.Recordset
        F_BudgetTotaleInterim = 0
        If IsNt(N_Interim) Then N_Interim = 1
        If IsNt(C_Progetto) Then
            Exit Function
        Else
            ' When VerificaBudget rejects the project, control jumps to the label at the end and
            ' the function returns the 0 set above without querying.
            If VerificaBudget(C_Progetto) Then
                NomeTab = F_TabBudget(C_Progetto)
            Else
                GoTo ErroreNonNumerico
            End If
        End If
        sql = "Select "
        sql = sql & " sum ("
        If F_ValutaReport(C_Progetto) = 1001 Then
            Select Case N_Interim
                Case 1
                    sql = sql & "Budget_1_1"
                Case 2
                    sql = sql & "Budget_2_1"
                Case 3
                    sql = sql & "Budget_1_2"
                Case 4
                    sql = sql & "Budget_2_2"
                Case 5
                    sql = sql & "Budget_1_3"
                Case 6
                    sql = sql & "Budget_2_3"
                Case 7
                    sql = sql & "Budget_1_4"
                Case 8
                    sql = sql & "Budget_2_4"
                Case 9
                    sql = sql & "Budget_1_5"
                Case 10
                    sql = sql & "Budget_2_5"
                Case 11
                    sql = sql & "Budget_1_6"
                Case 12
                    sql = sql & "Budget_2_6"
            End Select
        Else
            Select Case N_Interim
                Case 1
                    sql = sql & "Expenses_1_1"
                Case 2
                    sql = sql & "Expenses_2_1"
                Case 3
                    sql = sql & "Expenses_1_2"
                Case 4
                    sql = sql & "Expenses_2_2"
                Case 5
                    sql = sql & "Expenses_1_3"
                Case 6
                    sql = sql & "Expenses_2_3"
                Case 7
                    sql = sql & "Expenses_1_4"
                Case 8
                    sql = sql & "Expenses_2_4"
                Case 9
                    sql = sql & "Expenses_1_5"
                Case 10
                    sql = sql & "Expenses_2_5"
                Case 11
                    sql = sql & "Expenses_1_6"
                Case 12
                    sql = sql & "Expenses_2_6"
            End Select
        End If
        sql = sql & ") as Budget"
        ' No WHERE clause, so every row of the table counts toward the sum.
        sql = sql & " from " & NomeTab
        rsi7 = New ADODB.Recordset
        With rsi7
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsNt(.Fields("Budget").Value) Then F_BudgetTotaleInterim = .Fields("Budget").Value
            End If
            .Close()
        End With
' The jump target holds no statements, so reaching it just ends the function with its current
' value.
ErroreNonNumerico:
    End Function

    ''' <summary>
    ''' Returns one account's total base budget from NomeTab: budgetapproved when C_Valuta is 1001,
    ''' which is also the default when it is missing, and budgetproposal otherwise. As in
    ''' F_BudgetInterim, that default is written back through the ByRef C_Valuta.
    ''' </summary>
    Public Function F_BudgetTotale(ByRef N_Interim As Integer, ByRef NomeTab As String, ByRef C_Valuta As Object, ByRef C_Conto As Object) As Double
        Dim sql As String
        Dim rsi7 As ADODB.Recordset
        F_BudgetTotale = 0
        If IsNt(NomeTab) Then
            Exit Function
        End If
        If VerificaBudgetNome(NomeTab) = False Then
            Exit Function
        End If
        If IsNt(C_Conto) Then
            Exit Function
        Else
            If IsNt(C_Valuta) Then C_Valuta = 1001

        End If
        sql = "Select "
        sql = sql & " sum ("
        If C_Valuta = 1001 Then
            sql = sql & "budgetapproved"
        Else
            sql = sql & "budgetproposal"
        End If
        sql = sql & ") as Budget"
        sql = sql & " from " & NomeTab
        sql = sql & " where idconto = ?"
        rsi7 = New ADODB.Recordset
        With rsi7
            ' The account is the only bound parameter; an account with no rows gives a null sum,
            ' and the result stays 0.
            .Open(ComandoParametri(cn, sql, C_Conto), , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsNt(.Fields("Budget").Value) Then F_BudgetTotale = .Fields("Budget").Value
            End If
            .Close()
        End With

    End Function

End Module
