' Rewrites rows of a temporary payslip table, whose name ends with NomePc, and sets the form's
' captions for the client language. BPNAggiornariga runs a fixed sequence of UPDATE statements
' through the shared connection cn, building each one in the shared sql variable. It refreshes
' each row's project from Conti, reassigns accounts on rows with Ordine 2 and 10, and in one
' branch computes each Ordine 1 row's share of the net amount. Later statements read columns
' written by earlier ones, so their order matters. TraduciFormBustePagaHQ only assigns label and
' button texts, choosing one language block by Id_LinguaClient.
Partial Friend Class BustePagaHQ
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Nothing is changed when IsNt reports C_riga. Otherwise the branch depends on whether
    ''' C_ProgettoRendiconto is above 10000001, the same boundary the queries use to separate rows
    ''' of project 10000001 from rows of higher project numbers.
    ''' </summary>
    Private Sub BPNAggiornariga()
        If IsNt(C_riga) Then

            Exit Sub
        End If
        ' Any database error jumps to Fine, which shows the message, saves the failing SQL with
        ' SalvaInTxtComando and resumes after the failing Execute, so the remaining updates still
        ' run.
        On Error GoTo Fine
        sql = "UPDATE TempLggBusta" & NomePc & " "
        ' The correlated subquery copies IdProgetto from the Conti row matching each temp row's
        ' IdConto. A row whose account has no match in Conti gets NULL, which none of the later
        ' IdProgetto filters match.
        sql = sql & vbCrLf & " SET IdProgetto = (SELECT IdProgetto from Conti where IdConto = TempLggBusta" & NomePc & ".IdConto)"
        cn.Execute(sql)
        If C_ProgettoRendiconto > 10000001 Then
            sql = "UPDATE TempLggBusta" & NomePc & " "
            ' Ordine 2 rows already under a project above 10000001 take the account of the Ordine
            ' 1 row with the same IdProg. The subquery must yield at most one row per IdProg, or
            ' the statement fails and goes to the handler.
            sql = sql & vbCrLf & "SET IdConto="
            sql = sql & vbCrLf & "  (SELECT IdConto FROM TempLggBusta" & NomePc & " TM"
            sql = sql & vbCrLf & "              WHERE Ordine = 1 "
            sql = sql & vbCrLf & "              AND  IdProg =TempLggBusta" & NomePc & ".IdProg )"
            sql = sql & vbCrLf & "Where Ordine = 2"
            sql = sql & vbCrLf & "AND IdProgetto > 10000001"
            cn.Execute(sql)
            sql = "UPDATE TempLggBusta" & NomePc & " "
            ' Every Ordine 10 row, whatever its project, takes the account of the Ordine 1 row
            ' whose IdProg is 1.
            sql = sql & vbCrLf & "SET IdConto="
            sql = sql & vbCrLf & "  (SELECT IdConto FROM TempLggBusta" & NomePc & " TM"
            sql = sql & vbCrLf & "              WHERE Ordine = 1 "
            sql = sql & vbCrLf & "              AND  IdProg =1 )"
            sql = sql & vbCrLf & "Where Ordine =10 "
            cn.Execute(sql)


            ' The accounts changed above, so IdProgetto is read again from Conti. The next
            ' statement selects rows by IdProgetto = 10000001 and would otherwise see the project
            ' of the old account.
            sql = "UPDATE TempLggBusta" & NomePc & " "
            sql = sql & vbCrLf & " SET IdProgetto = (SELECT IdProgetto from Conti where IdConto = TempLggBusta" & NomePc & ".IdConto)"
            cn.Execute(sql)

            sql = "UPDATE TempLggBusta" & NomePc
            ' Ordine 2 rows still on project 10000001 take the lowest IdContoD listed in
            ' BustePagaStd2024 for their IdGruppo. When the group has no entry, MIN returns NULL
            ' and IdConto becomes NULL.
            sql = sql & vbCrLf & "SET IdConto="
            sql = sql & vbCrLf & "  (SELECT Min(IdContoD) FROM  BustePagaStd2024 TM"
            sql = sql & vbCrLf & "              WHERE IdGruppoD =   TempLggBusta" & NomePc & ".IdGruppo"
            sql = sql & vbCrLf & "               )"
            sql = sql & vbCrLf & "Where Ordine = 2 AND IdProgetto = 10000001"
            cn.Execute(sql)

        Else
            ' In this branch the standard-account step runs first, on the IdProgetto values set at
            ' the top of the method.
            sql = "UPDATE TempLggBusta" & NomePc
            sql = sql & vbCrLf & "SET IdConto="
            sql = sql & vbCrLf & "  (SELECT Min(IdContoD) FROM  BustePagaStd2024 TM"
            sql = sql & vbCrLf & "              WHERE IdGruppoD =   TempLggBusta" & NomePc & ".IdGruppo"
            sql = sql & vbCrLf & "               )"
            sql = sql & vbCrLf & "Where Ordine = 2 AND IdProgetto = 10000001"

            cn.Execute(sql)

            sql = "UPDATE TempLggBusta" & NomePc
            ' An Ordine 10 row on project 10000001 takes the account of the earliest Ordine 1 row,
            ' by lowest IdTransazione, that belongs to a project above 10000001. Example: Ordine 1
            ' rows with IdTransazione 7 (project 10000001), 9 and 12 (both above) give row 9's
            ' account.
            sql = sql & vbCrLf & "SET IdConto="
            sql = sql & vbCrLf & "  (SELECT IdConto FROM TempLggBusta" & NomePc & " TM"
            sql = sql & vbCrLf & "              WHERE Ordine = 1 "
            sql = sql & vbCrLf & "              AND  IdTransazione ="
            sql = sql & vbCrLf & "              (SELECT Min(IdTransazione) FROM TempLggBusta" & NomePc & " TM1"
            sql = sql & vbCrLf & "               WHERE Ordine = 1"
            sql = sql & vbCrLf & "               AND IdProgetto > 10000001)"
            sql = sql & vbCrLf & "               )"
            sql = sql & vbCrLf & "Where "
            sql = sql & vbCrLf & "Ordine = 10 "
            sql = sql & vbCrLf & "AND IdProgetto = 10000001"
            ' The EXISTS guard leaves Ordine 10 rows unchanged when no such Ordine 1 row exists,
            ' instead of setting their account to NULL.
            sql = sql & vbCrLf & "AND Exists (SELECT  IdTransazione  FROM TempLggBusta" & NomePc & " TM1"
            sql = sql & vbCrLf & "               WHERE Ordine = 1"
            sql = sql & vbCrLf & "               AND IdProgetto > 10000001"
            sql = sql & vbCrLf & "               )"
            cn.Execute(sql)


            sql = "UPDATE TempLggBusta" & NomePc
            ' Each Ordine 1 row's PercOneri becomes its net amount, deposits minus withdrawals,
            ' divided by the net total of all Ordine 1 rows. Example: nets of 300 and 100 give
            ' 0.75 and 0.25.
            sql = sql & vbCrLf & "SET PercOneri="
            sql = sql & vbCrLf & " (ImportoDepositi-ImportoPrelievi)/(SELECT SUM(ImportoDepositi-ImportoPrelievi) FROM TempLggBusta" & NomePc & " TM"
            sql = sql & vbCrLf & "              WHERE Ordine = 1 )"
            sql = sql & vbCrLf & "Where Ordine = 1"
            ' The same ratio is repeated in the filter, so rows whose share works out to 0 keep
            ' their previous PercOneri.
            sql = sql & vbCrLf & "AND NOT  (ImportoDepositi-ImportoPrelievi)/(SELECT SUM(ImportoDepositi-ImportoPrelievi) FROM TempLggBusta" & NomePc & " TM"
            sql = sql & vbCrLf & "              WHERE Ordine = 1 ) =0"
            cn.Execute(sql)

        End If

        ' Exit Sub keeps the normal path from falling into the handler.
        Exit Sub
Fine:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)

        ' Resume Next continues with the statement after the one that raised the error. sql still
        ' holds the failed text until the next assignment replaces it.
        Resume Next
    End Sub

    ''' <summary>
    ''' Each case assigns the same set of label and button captions in one language. Any
    ''' Id_LinguaClient value other than EN, ES, PO and FR gets the Italian texts. On Error Resume
    ''' Next lets the remaining assignments run if one of them fails.
    ''' </summary>
    Private Sub TraduciFormBustePagaHQ()
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                BPNLabel1.Text = "Field"
                BPNLabel10.Text = "View: Digit B.Items"
                BPNLabel15.Text = "Budget"
                BPNLabel16.Text = "Balance"
                BPNLabel2.Text = "Date" ' "Data"
                BPNLabel20.Text = "Enter timetable automatically"
                BPNLabel21.Text = "Pay Slip"
                BPNLabel22.Text = "Branch"
                BPNLabel29.Text = "Project" ' "Progetto"
                BPNLabel3.Text = "Report and Pay Slip Date"
                BPNLabel30.Text = "Only B.Items Project A---->Z"
                BPNLabel31.Text = "Clear filters"
                BPNLabel4.Text = "Debit" ' "Dare"
                BPNLabel5.Text = "Staff (F7 - ALL)" ' "Collaboratore"
                BPNLabel6.Text = "Credit" ' "Avere"
                BPNLabel7.Text = "Currency" ' "Valuta"
                BPNLabel8.Text = "Balance"
                BPNLabel9.Text = "Record Nr" ' "Nr registrazione"
                Button3.Text = "Distribute"
                Button6.Text = "Pay Slip Standard"
                Label1.Text = "Description" ' "Descrizione"
                Label5.Text = "Receiver"
                Label68.Text = "Add Single Row"
                Label2.Text = "Local Salary"

            Case "ES"
                BPNLabel1.Text = "Rama Adm."
                BPNLabel10.Text = "Ver: Dígito Rubros"
                BPNLabel15.Text = "Presupuesto"
                BPNLabel16.Text = "Balanza"
                BPNLabel2.Text = "Fecha" ' "Data"
                BPNLabel20.Text = "Entrar Programación automáticamente"
                BPNLabel21.Text = "Salario"
                BPNLabel22.Text = "Rama Principal"
                BPNLabel29.Text = "Proyecto" ' "Progetto"
                BPNLabel3.Text = "Fecha Salario"
                BPNLabel30.Text = "Sólo B. Elementos Proyecto A---->Z"
                BPNLabel31.Text = "Limpiar Filtros"
                BPNLabel4.Text = "Débito" ' "Dare"
                BPNLabel5.Text = "Pessoal (F7 - TODOS)" ' "Collaboratore"
                BPNLabel6.Text = "Haber" ' "Avere"
                BPNLabel7.Text = "Moneda" ' "Valuta"
                BPNLabel8.Text = "Saldos"
                BPNLabel9.Text = "Nr. Registro"
                Button3.Text = "Distribuir"
                Button6.Text = "Padrão de Salario"
                Label1.Text = "Descripción"
                Label5.Text = "Receptor"
                Label68.Text = "Não tributável para F social."
                Label2.Text = "Salario En Sito"

            Case "PO"
                BPNLabel1.Text = "Filial debitado"
                BPNLabel10.Text = "Visualizar: Dígito B.Itens"
                BPNLabel15.Text = "Orçamento"
                BPNLabel16.Text = "Saldo Da Conta"
                BPNLabel2.Text = "Data" ' "Data"
                BPNLabel20.Text = "Programação Calendario automática"
                BPNLabel21.Text = "Salárioo"
                BPNLabel22.Text = "Filial Comp."
                BPNLabel29.Text = "Projeto" ' "Progetto"
                BPNLabel3.Text = "Data del Salário"
                BPNLabel30.Text = "Somente B.Items Projeto A---->Z"
                BPNLabel31.Text = "Limpar filtros"
                BPNLabel4.Text = "Débito" ' "Dare"
                BPNLabel5.Text = "Personal (F7 - TODOS)" ' "Collaboratore"
                BPNLabel6.Text = "Have" ' "Avere"
                BPNLabel7.Text = "Moeda" ' "Valuta"
                BPNLabel8.Text = "Saldos"
                BPNLabel9.Text = "Nr. Inscrição"
                Button3.Text = "Distribuir"
                Button6.Text = "Estándar de Salário"
                Label1.Text = "Descrição"
                Label5.Text = "Receptor"
                Label68.Text = "No Gravable para F social."
                Label2.Text = "Salárioo no local"

            Case "FR"
                BPNLabel1.Text = "Branche Adm"
                ' ChrW(&HA0) is a non-breaking space, so the colon stays on the same line as the
                ' words around it.
                BPNLabel10.Text = "Vue" & ChrW(&HA0) & ":" & ChrW(&HA0) & "Chiffre B.Items"
                BPNLabel15.Text = "Budget"
                BPNLabel16.Text = "Solde du compte"
                BPNLabel2.Text = "Date" ' "Data"
                BPNLabel20.Text = "Calendrier automatique"
                BPNLabel21.Text = "Salaire"
                BPNLabel22.Text = "Branche Compétence"
                BPNLabel29.Text = "Projet" ' "Progetto"
                BPNLabel3.Text = "Date Salaire"
                BPNLabel30.Text = "Uniquement le projet B.Items A---->Z"
                BPNLabel31.Text = "Effacer les filtres"
                BPNLabel4.Text = "Donner" ' "Dare"
                BPNLabel5.Text = "Personnel (F7 - TOUS)" ' "Collaboratore"
                BPNLabel6.Text = "Crédit" ' "Avere"
                BPNLabel7.Text = "Devise" ' "Valuta"
                BPNLabel8.Text = "Soldes"
                BPNLabel9.Text = "Nr inscription" ' "Nr registrazione"
                Button3.Text = "Distribuer"
                Button6.Text = "Standard Salaire"
                Label1.Text = "Description" ' "Descrizione"
                Label5.Text = "Destinataire" ' Creditore
                Label68.Text = "Non imposable pour les F sociaux."
                Label2.Text = "Salaire Locales"
            ' Italian captions, shown for any unrecognised language code.
            Case Else
                BPNLabel1.Text = "Sede Amministrativa"
                BPNLabel10.Text = "Visualizza: Digit B.Items"
                BPNLabel15.Text = "Budget"
                BPNLabel16.Text = "Saldo Conto"
                BPNLabel2.Text = "Data"
                BPNLabel20.Text = "Scadenziario Automatico"
                BPNLabel21.Text = "Busta paga"
                BPNLabel22.Text = "Sede Competenza"
                BPNLabel29.Text = "Progetto"
                BPNLabel3.Text = "Data Busta/Report"
                BPNLabel30.Text = "Solo B.Items Progetto A---->Z"
                BPNLabel31.Text = "Elimina Filtri"
                BPNLabel4.Text = "Dare"
                BPNLabel5.Text = "Collaboratore  (F7 - Tutti)"
                BPNLabel6.Text = "Avere"
                BPNLabel7.Text = "Valuta"
                BPNLabel8.Text = "Saldo"
                BPNLabel9.Text = "Nr registrazione"
                Button3.Text = "Ripartisci"
                Button6.Text = "Struttura Busta Paga"
                Label1.Text = "Descrizione"
                Label5.Text = "Creditore"
                Label68.Text = "Nuova C/Partita"
                Label2.Text = "Busta Paga Loco"
        End Select

    End Sub

End Class
