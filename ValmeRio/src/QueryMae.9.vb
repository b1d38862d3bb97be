' Rebuilds two scratch tables on the SQL Server connection cn for report printing: one named after
' the workstation through NomePc, and one fixed-name table that every caller shares. Each routine
' first drops its table with errors ignored, so a missing table is no obstacle. It then builds a
' CREATE TABLE statement in the shared sql variable and runs it on cn. Both layouts hold project,
' account and quota columns, plus twelve numbered slots each for budget, realised and committed
' amounts and for period dates. The per-workstation layout also carries currency, contact and
' supplier balance columns. A failing CREATE is shown in a message box rather than raised to the
' caller.
Partial Module QueryMae

    ''' <summary>
    ''' Drops and recreates TabellaUn followed by NomePc, so each workstation name gets its own
    ''' table and one machine's rebuild leaves the other machines' tables alone; rows from an
    ''' earlier print on the same machine are lost on every call.
    ''' </summary>
    Public Sub CreaTabellaStampaUn()

        ' Errors are ignored until the handler is set further down, so a DROP of a table that does
        ' not exist yet, as on the first run on a machine, is passed over silently.
        On Error Resume Next

        ' Fills in a default for the shared NomeContabilità when IsNothing.IsNt returns True for
        ' it.
        If IsNothing.IsNt(NomeContabilità) Then
            NomeContabilità = "Partitadoppia"


        End If

        ' Brackets delimit the built name, so a NomePc containing spaces or hyphens still forms
        ' one identifier; for example NomePc "PC-01" gives [TabellaUnPC-01].
        sql = "drop TABLE [TabellaUn" & NomePc & "]"
        cn.Execute(sql)
        ' The vbCrLf breaks only make the statement easier to read and count as whitespace to SQL
        ' Server; every column line except the last ends with a comma.
        sql = "CREATE TABLE [TabellaUn" & NomePc & "] ("
        ' identity(1,1) numbers inserted rows from 1 upward in steps of 1, so idautonumber records
        ' the order of insertion.
        sql = sql & vbCrLf & " idautonumber int not null identity(1,1), "
        sql = sql & vbCrLf & "  IDprogetto int null, "
        sql = sql & vbCrLf & "  DataInizio smalldatetime null, "
        sql = sql & vbCrLf & "  datafine smalldatetime null, "
        sql = sql & vbCrLf & "  idconto int null, "
        ' idValuta, together with IdContatto and the supplier columns further down, exists only in
        ' this per-workstation layout and not in TabellaMae.
        sql = sql & vbCrLf & "  idValuta int null, "
        sql = sql & vbCrLf & "  BudgetItem nvarchar(255) null, "
        sql = sql & vbCrLf & "  category nvarchar(255) null, "
        sql = sql & vbCrLf & "  idtipoconto int null, "
        sql = sql & vbCrLf & "  ContoReport nvarchar(255) null, "
        sql = sql & vbCrLf & "  NomeConto nvarchar(255) null, "
        ' The bit defaults are written as the string '0', which SQL Server converts to bit 0, so
        ' rows that omit these flags read as false rather than NULL.
        sql = sql & vbCrLf & "  PContribution bit not null default '0', "
        sql = sql & vbCrLf & "  O_Contribution bit not null default '0',"
        ' numeric(9,2) keeps two decimals and at most seven integer digits: 12.345 is stored as
        ' 12.35, while 10000000 overflows and makes the insert fail.
        sql = sql & vbCrLf & " QuotaOng numeric(9,2) not null default '0'," ' è la quota Ong rispetto al progetto
        sql = sql & vbCrLf & " QuotaTerzi numeric(9,2) not null default '0',"
        sql = sql & vbCrLf & " QuotaAltri numeric(9,2) not null default '0',"
        sql = sql & vbCrLf & " FirstBudgetApproved numeric(18,2) null,"
        sql = sql & vbCrLf & " revision numeric(18,2) null,"
        sql = sql & vbCrLf & " BudgetApproved numeric(18,2) null, "

        ' Budget1 to Budget12 are twelve fixed slots, matched one for one by the BudgetRealizzato,
        ' BudgetImpegnato and dataPerido groups, so code filling the table has at most twelve
        ' periods per group.
        sql = sql & vbCrLf & " Budget1 numeric(18,2) null,"
        sql = sql & vbCrLf & " Budget2 numeric(18,2) null,"
        sql = sql & vbCrLf & " Budget3 numeric(18,2) null,"
        sql = sql & vbCrLf & " Budget4 numeric(18,2) null,"
        sql = sql & vbCrLf & " Budget5 numeric(18,2) null,"
        sql = sql & vbCrLf & " Budget6 numeric(18,2) null,"
        sql = sql & vbCrLf & " Budget7 numeric(18,2) null,"
        sql = sql & vbCrLf & " Budget8 numeric(18,2) null,"
        sql = sql & vbCrLf & " Budget9 numeric(18,2) null,"
        sql = sql & vbCrLf & " Budget10  numeric(18,2) null,"
        sql = sql & vbCrLf & " Budget11 numeric(18,2) null,"
        sql = sql & vbCrLf & " Budget12 numeric(18,2) null,"
        sql = sql & vbCrLf & " BudgetRealizzato1 numeric(18,2) null, "
        sql = sql & vbCrLf & " BudgetRealizzato2 numeric(18,2) null, "
        sql = sql & vbCrLf & " BudgetRealizzato3 numeric(18,2) null, "
        sql = sql & vbCrLf & " BudgetRealizzato4 numeric(18,2) null, "
        sql = sql & vbCrLf & " BudgetRealizzato5 numeric(18,2) null, "
        sql = sql & vbCrLf & " BudgetRealizzato6 numeric(18,2) null, "
        sql = sql & vbCrLf & " BudgetRealizzato7 numeric(18,2) null, "
        sql = sql & vbCrLf & " BudgetRealizzato8 numeric(18,2) null, "
        sql = sql & vbCrLf & " BudgetRealizzato9 numeric(18,2) null, "
        sql = sql & vbCrLf & " BudgetRealizzato10 numeric(18,2) null, "
        sql = sql & vbCrLf & " BudgetRealizzato11 numeric(18,2) null, "
        sql = sql & vbCrLf & " BudgetRealizzato12 numeric(18,2) null, "
        sql = sql & vbCrLf & " BudgetImpegnato1 numeric(18,2) null, "
        sql = sql & vbCrLf & " BudgetImpegnato2 numeric(18,2) null, "
        sql = sql & vbCrLf & " BudgetImpegnato3 numeric(18,2) null, "
        sql = sql & vbCrLf & " BudgetImpegnato4 numeric(18,2) null, "
        sql = sql & vbCrLf & " BudgetImpegnato5 numeric(18,2) null, "
        sql = sql & vbCrLf & " BudgetImpegnato6 numeric(18,2) null, "
        sql = sql & vbCrLf & " BudgetImpegnato7 numeric(18,2) null, "
        sql = sql & vbCrLf & " BudgetImpegnato8 numeric(18,2) null, "
        sql = sql & vbCrLf & " BudgetImpegnato9 numeric(18,2) null, "
        sql = sql & vbCrLf & " BudgetImpegnato10 numeric(18,2) null, "
        sql = sql & vbCrLf & " BudgetImpegnato11 numeric(18,2) null, "
        sql = sql & vbCrLf & " BudgetImpegnato12 numeric(18,2) null, "

        sql = sql & vbCrLf & " IdContatto int not NULL default 0,"
        ' The supplier amounts reject NULL and default to 0, unlike the budget columns, so an
        ' insert that leaves them out stores 0.00 in each.
        sql = sql & vbCrLf & " CostoFornitori decimal(18,2) not NULL default 0,"
        sql = sql & vbCrLf & " FornitoriPrecedente decimal(18,2) not NULL default 0,"
        sql = sql & vbCrLf & " FornitoriIncrementi decimal(18,2) not NULL default 0,"
        sql = sql & vbCrLf & " FornitoriDecrementi decimal(18,2) not NULL default 0,"
        sql = sql & vbCrLf & " FornitoriSaldo decimal(18,2) not NULL default 0,"
        ' smalldatetime stores values to the minute, so any seconds in a period date are rounded
        ' away.
        sql = sql & vbCrLf & " dataPerido1 smalldatetime null,"
        sql = sql & vbCrLf & " dataPerido2 smalldatetime null,"
        sql = sql & vbCrLf & " dataPerido3 smalldatetime null,"
        sql = sql & vbCrLf & " dataPerido4 smalldatetime null,"
        sql = sql & vbCrLf & " dataPerido5 smalldatetime null,"
        sql = sql & vbCrLf & " dataPerido6 smalldatetime null,"
        sql = sql & vbCrLf & " dataPerido7 smalldatetime null,"
        sql = sql & vbCrLf & " dataPerido8 smalldatetime null,"
        sql = sql & vbCrLf & " dataPerido9 smalldatetime null,"
        sql = sql & vbCrLf & " dataPerido10 smalldatetime null,"
        sql = sql & vbCrLf & " dataPerido11 smalldatetime null,"
        sql = sql & vbCrLf & " dataPerido12 smalldatetime null,"

        ' This last column carries no trailing comma and closes the column list with the
        ' parenthesis.
        sql = sql & vbCrLf & " BudgetRealizzato numeric(18,2) null )"

        ' Setting a new handler clears Err, so the message below comes from the CREATE alone and
        ' not from an ignored DROP failure.
        On Error GoTo Chiudi
        cn.Execute(sql)
        Exit Sub
Chiudi:
        ' Resume Next continues at the line after the failed Execute, which is Exit Sub. After the
        ' message the routine returns without raising, and since the DROP has already run, this
        ' NomePc is left with no table.
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Runs the same drop-and-create sequence with a fixed name, so every caller rebuilds the one
    ''' shared TabellaMae and removes rows left by any other caller; this layout has no idValuta,
    ''' IdContatto or supplier columns.
    ''' </summary>
    Public Sub CreaTabellaStampaMae()
        On Error Resume Next

        If IsNothing.IsNt(NomeContabilità) Then
            NomeContabilità = "Partitadoppia"
        End If

        ' The DROP runs under Resume Next, so a missing TabellaMae on first use is passed over
        ' silently.
        sql = "drop TABLE [TabellaMae]"
        cn.Execute(sql)
        sql = "CREATE TABLE [TabellaMae] ("
        sql = sql & vbCrLf & " idautonumber int not null identity(1,1), "
        sql = sql & vbCrLf & "  IDprogetto int null, "
        sql = sql & vbCrLf & "  DataInizio smalldatetime null, "
        sql = sql & vbCrLf & "  datafine smalldatetime null, "
        sql = sql & vbCrLf & "  idconto int null, "
        sql = sql & vbCrLf & "  BudgetItem nvarchar(255) null, "
        sql = sql & vbCrLf & "  category nvarchar(255) null, "
        sql = sql & vbCrLf & "  idtipoconto int null, "
        sql = sql & vbCrLf & "  ContoReport nvarchar(255) null, "
        sql = sql & vbCrLf & "  NomeConto nvarchar(255) null, "
        sql = sql & vbCrLf & "  PContribution bit not null default '0', "
        sql = sql & vbCrLf & "  O_Contribution bit not null default '0',"
        sql = sql & vbCrLf & " QuotaOng numeric(9,2) not null default '0'," ' è la quota Ong rispetto al progetto
        sql = sql & vbCrLf & " QuotaTerzi numeric(9,2) not null default '0',"
        sql = sql & vbCrLf & " QuotaAltri numeric(9,2) not null default '0',"
        sql = sql & vbCrLf & " FirstBudgetApproved numeric(18,2) null,"
        sql = sql & vbCrLf & " revision numeric(18,2) null,"
        sql = sql & vbCrLf & " BudgetApproved numeric(18,2) null, "

        sql = sql & vbCrLf & " Budget1 numeric(18,2) null,"
        sql = sql & vbCrLf & " Budget2 numeric(18,2) null,"
        sql = sql & vbCrLf & " Budget3 numeric(18,2) null,"
        sql = sql & vbCrLf & " Budget4 numeric(18,2) null,"
        sql = sql & vbCrLf & " Budget5 numeric(18,2) null,"
        sql = sql & vbCrLf & " Budget6 numeric(18,2) null,"
        sql = sql & vbCrLf & " Budget7 numeric(18,2) null,"
        sql = sql & vbCrLf & " Budget8 numeric(18,2) null,"
        sql = sql & vbCrLf & " Budget9 numeric(18,2) null,"
        sql = sql & vbCrLf & " Budget10  numeric(18,2) null,"
        sql = sql & vbCrLf & " Budget11 numeric(18,2) null,"
        sql = sql & vbCrLf & " Budget12 numeric(18,2) null,"
        sql = sql & vbCrLf & " BudgetRealizzato1 numeric(18,2) null, "
        sql = sql & vbCrLf & " BudgetRealizzato2 numeric(18,2) null, "
        sql = sql & vbCrLf & " BudgetRealizzato3 numeric(18,2) null, "
        sql = sql & vbCrLf & " BudgetRealizzato4 numeric(18,2) null, "
        sql = sql & vbCrLf & " BudgetRealizzato5 numeric(18,2) null, "
        sql = sql & vbCrLf & " BudgetRealizzato6 numeric(18,2) null, "
        sql = sql & vbCrLf & " BudgetRealizzato7 numeric(18,2) null, "
        sql = sql & vbCrLf & " BudgetRealizzato8 numeric(18,2) null, "
        sql = sql & vbCrLf & " BudgetRealizzato9 numeric(18,2) null, "
        sql = sql & vbCrLf & " BudgetRealizzato10 numeric(18,2) null, "
        sql = sql & vbCrLf & " BudgetRealizzato11 numeric(18,2) null, "
        sql = sql & vbCrLf & " BudgetRealizzato12 numeric(18,2) null, "
        sql = sql & vbCrLf & " BudgetImpegnato1 numeric(18,2) null, "
        sql = sql & vbCrLf & " BudgetImpegnato2 numeric(18,2) null, "
        sql = sql & vbCrLf & " BudgetImpegnato3 numeric(18,2) null, "
        sql = sql & vbCrLf & " BudgetImpegnato4 numeric(18,2) null, "
        sql = sql & vbCrLf & " BudgetImpegnato5 numeric(18,2) null, "
        sql = sql & vbCrLf & " BudgetImpegnato6 numeric(18,2) null, "
        sql = sql & vbCrLf & " BudgetImpegnato7 numeric(18,2) null, "
        sql = sql & vbCrLf & " BudgetImpegnato8 numeric(18,2) null, "
        sql = sql & vbCrLf & " BudgetImpegnato9 numeric(18,2) null, "
        sql = sql & vbCrLf & " BudgetImpegnato10 numeric(18,2) null, "
        sql = sql & vbCrLf & " BudgetImpegnato11 numeric(18,2) null, "
        sql = sql & vbCrLf & " BudgetImpegnato12 numeric(18,2) null, "
        sql = sql & vbCrLf & " dataPerido1 smalldatetime null,"
        sql = sql & vbCrLf & " dataPerido2 smalldatetime null,"
        sql = sql & vbCrLf & " dataPerido3 smalldatetime null,"
        sql = sql & vbCrLf & " dataPerido4 smalldatetime null,"
        sql = sql & vbCrLf & " dataPerido5 smalldatetime null,"
        sql = sql & vbCrLf & " dataPerido6 smalldatetime null,"
        sql = sql & vbCrLf & " dataPerido7 smalldatetime null,"
        sql = sql & vbCrLf & " dataPerido8 smalldatetime null,"
        sql = sql & vbCrLf & " dataPerido9 smalldatetime null,"
        sql = sql & vbCrLf & " dataPerido10 smalldatetime null,"
        sql = sql & vbCrLf & " dataPerido11 smalldatetime null,"
        sql = sql & vbCrLf & " dataPerido12 smalldatetime null,"

        sql = sql & vbCrLf & " BudgetRealizzato numeric(18,2) null )"

        ' Only the CREATE is covered by this handler; errors from the DROP above stay ignored and
        ' are cleared here.
        On Error GoTo Chiudi
        cn.Execute(sql)
        Exit Sub
Chiudi:
        ' As in the per-workstation routine, a failing CREATE shows a message and the routine
        ' then returns.
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Module
