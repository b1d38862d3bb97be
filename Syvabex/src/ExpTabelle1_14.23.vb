' Copies project-related tables from a source database into the same-named tables of a target
' database. The source name is read from ApriDbSede.Nome_Db and the target name is passed in as
' Nome_Database. Each public routine builds one INSERT ... SELECT statement in the shared Ssql
' variable, listing the same columns in the same order on both sides, and then passes the finished
' text to ImportaInHq1.CreaEseguiSpExport. Most routines copy a child row only when its project id
' already exists in the target Progetti table, so Progetti has to be filled before they run.
' Errors are shown in a message box, and execution then continues instead of aborting the export.
Imports System.Data.SqlClient
Partial Module ExpTabelle1_14

    ''' <summary>
    ''' Copies ProgettiDipendenze rows whose Id matches a project already present in the target
    ''' Progetti. Rows of projects missing there are skipped rather than failing the insert, and
    ''' C_Sede does not appear in this statement.
    ''' </summary>
    Public Sub Export_ProgettiDipendenze(ByRef Nome_Database As String, ByRef C_Sede As Double)

        ' On any error the handler at Err_Renamed shows the description, and Resume Next continues
        ' with the statement after the failing one. A failed execution therefore still reaches
        ' Exit Sub instead of raising to the caller.
        On Error GoTo Err_Renamed
        ' Err.Clear discards any error left by earlier code, so the handler reports only what
        ' happens in this routine.
        Err.Clear()
        ' Ssql is module-level and every line below appends to it, so it is emptied first to drop
        ' text left by a previous routine.
        Ssql = ""

        ' Both database names are spliced into bracketed three-part names. The single statement
        ' therefore depends on both databases being addressable from the connection that runs it.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[ProgettiDipendenze] ("
        Ssql = Ssql & vbCrLf & "Id"
        Ssql = Ssql & vbCrLf & " ,IDSede" '2
        Ssql = Ssql & vbCrLf & " )"
        ' The SELECT list mirrors the INSERT list position by position. A new column must be added
        ' to both lists at the same place, otherwise values land in the wrong columns or the
        ' column counts disagree.
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "Id"
        Ssql = Ssql & vbCrLf & " ,IDSede" '2
        Ssql = Ssql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[ProgettiDipendenze]"

        ' The correlated EXISTS compares target Progetti.ID with the current source row. For
        ' example, a source row with Id 42 is inserted only if the target Progetti already holds
        ' ID 42.
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " Exists ( select ID  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[Progetti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " ID = [" & ApriDbSede.Nome_Db & "].[dbo].[ProgettiDipendenze].ID"
        Ssql = Ssql & vbCrLf & ")"

        ' No result of the call is examined here; a raised error is the only failure this routine
        ' reacts to.
        Call ImportaInHq1.CreaEseguiSpExport(Ssql)




        Exit Sub

Err_Renamed:
        ' MsgBox is modal, so a run of exports pauses at each failure until the user dismisses it,
        ' and then Resume Next carries on.
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Copies the ten listed ProgettiReports columns for reports whose ID matches a project already
    ''' in the target Progetti.
    ''' </summary>
    Public Sub Export_ProgettiReports(ByRef Nome_Database As String, ByRef C_Sede As Double)

        On Error GoTo Err_Renamed
        Err.Clear()
        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[ProgettiReports] ("
        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,StartDate" '2
        Ssql = Ssql & vbCrLf & " ,EndDate" '3
        Ssql = Ssql & vbCrLf & " ,ReportDate" '4
        Ssql = Ssql & vbCrLf & " ,CashDate" '5
        Ssql = Ssql & vbCrLf & " ,IdValuta" '6
        Ssql = Ssql & vbCrLf & " ,Spent" '7
        Ssql = Ssql & vbCrLf & " ,SpentEuro" '8
        Ssql = Ssql & vbCrLf & " ,FundsRequest" '9
        Ssql = Ssql & vbCrLf & " ,CashRequest" '10
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,StartDate" '2
        Ssql = Ssql & vbCrLf & " ,EndDate" '3
        Ssql = Ssql & vbCrLf & " ,ReportDate" '4
        Ssql = Ssql & vbCrLf & " ,CashDate" '5
        Ssql = Ssql & vbCrLf & " ,IdValuta" '6
        Ssql = Ssql & vbCrLf & " ,Spent" '7
        Ssql = Ssql & vbCrLf & " ,SpentEuro" '8
        Ssql = Ssql & vbCrLf & " ,FundsRequest" '9
        Ssql = Ssql & vbCrLf & " ,CashRequest" '10
        Ssql = Ssql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[ProgettiReports]"

        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " Exists ( select ID  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[Progetti]"
        Ssql = Ssql & vbCrLf & " where "
        ' The correlation uses the report row's own ID as the project key, the same pattern as
        ' ProgettiDipendenze.
        Ssql = Ssql & vbCrLf & " ID = [" & ApriDbSede.Nome_Db & "].[dbo].[ProgettiReports].id"
        Ssql = Ssql & vbCrLf & ")"

        Call ImportaInHq1.CreaEseguiSpExport(Ssql)




        Exit Sub

Err_Renamed:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Copies the five listed ProgettiResponsabili columns, keyed by the project ID, only for
    ''' projects present in the target.
    ''' </summary>
    Public Sub Export_ProgettiResponsabili(ByRef Nome_Database As String, ByRef C_Sede As Double)

        On Error GoTo Err_Renamed
        Err.Clear()
        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[ProgettiResponsabili] ("
        Ssql = Ssql & vbCrLf & "ID" '1
        Ssql = Ssql & vbCrLf & " ,IDGeoProvenienza" '2
        Ssql = Ssql & vbCrLf & " ,IDRespGruppo" '3
        Ssql = Ssql & vbCrLf & " ,IdRespProgetto" '4
        Ssql = Ssql & vbCrLf & " ,Anno" '5
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "ID" '1
        Ssql = Ssql & vbCrLf & " ,IDGeoProvenienza" '2
        Ssql = Ssql & vbCrLf & " ,IDRespGruppo" '3
        Ssql = Ssql & vbCrLf & " ,IdRespProgetto" '4
        Ssql = Ssql & vbCrLf & " ,Anno" '5
        Ssql = Ssql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[ProgettiResponsabili]"

        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " Exists ( select ID  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[Progetti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " ID = [" & ApriDbSede.Nome_Db & "].[dbo].[ProgettiResponsabili].ID"
        Ssql = Ssql & vbCrLf & " ) "

        Call ImportaInHq1.CreaEseguiSpExport(Ssql)




        Exit Sub

Err_Renamed:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Unlike most neighbours, this copies every ProgettiSedi row with no project filter. The
    ''' INSERT is wrapped between text returned by F_Accendi and F_Spegni for the same target table.
    ''' </summary>
    Public Sub Export_ProgettiSedi(ByRef Nome_Database As String, ByRef C_Sede As Double)

        On Error GoTo Err_Renamed
        Err.Clear()
        Ssql = ""
        ' This assignment replaces the empty string set just above, so the batch starts with the
        ' F_Accendi text. idAutonumber is then inserted explicitly, and target rows receive the
        ' source's idAutonumber values.
        Ssql = vbCrLf & F_Accendi(Nome_Database, "ProgettiSedi")

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[ProgettiSedi] ("
        Ssql = Ssql & vbCrLf & " idAutonumber"
        Ssql = Ssql & vbCrLf & " ,idProgetto"
        Ssql = Ssql & vbCrLf & " ,idSede"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & " idAutonumber"
        Ssql = Ssql & vbCrLf & " ,idProgetto"
        Ssql = Ssql & vbCrLf & " ,idSede"
        Ssql = Ssql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[ProgettiSedi]"

        ' The F_Spegni text follows the INSERT in the same batch. Keep the two calls paired and
        ' naming the same table when the table changes.
        Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "ProgettiSedi") & vbCrLf

        Call ImportaInHq1.CreaEseguiSpExport(Ssql)

        Exit Sub

Err_Renamed:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' progettiServizi refers to its project through Idprogetto, not through an ID column. The
    ''' EXISTS therefore compares Progetti.ID with idProgetto, and services of projects not yet in
    ''' the target are left behind.
    ''' </summary>
    Public Sub Export_progettiServizi(ByRef Nome_Database As String, ByRef C_Sede As Double)

        On Error GoTo Err_Renamed
        Err.Clear()
        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[progettiServizi] ("
        Ssql = Ssql & vbCrLf & "Idprogetto"
        Ssql = Ssql & vbCrLf & " ,IdNatura" '2
        ' ComodoAutoNumberSede and idSedeLocale are copied unchanged, so the target keeps the
        ' source's values for them.
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "Idprogetto"
        Ssql = Ssql & vbCrLf & " ,IdNatura" '2
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[progettiServizi]"

        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " Exists ( select ID  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[Progetti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " ID = [" & ApriDbSede.Nome_Db & "].[dbo].[progettiServizi].idProgetto"
        Ssql = Ssql & vbCrLf & ")"

        Call ImportaInHq1.CreaEseguiSpExport(Ssql)

        Exit Sub

Err_Renamed:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Copies the ten listed progettitermine columns, keyed by project ID, for projects already
    ''' present in the target Progetti.
    ''' </summary>
    Public Sub Export_progettitermine(ByRef Nome_Database As String, ByRef C_Sede As Double)

        On Error GoTo Err_Renamed
        Err.Clear()
        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[progettitermine] ("
        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,Giorni" '2
        Ssql = Ssql & vbCrLf & " ,Audit" '3
        Ssql = Ssql & vbCrLf & " ,dataAudit" '4
        Ssql = Ssql & vbCrLf & " ,UltimoReport" '5
        Ssql = Ssql & vbCrLf & " ,dataRendiconto" '6
        Ssql = Ssql & vbCrLf & " ,IDstato" '7
        Ssql = Ssql & vbCrLf & " ,TassoBudget" '8
        Ssql = Ssql & vbCrLf & " ,Rendiconto" '9
        Ssql = Ssql & vbCrLf & " ,IdProgettoPrincipale" '11
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,Giorni" '2
        Ssql = Ssql & vbCrLf & " ,Audit" '3
        Ssql = Ssql & vbCrLf & " ,dataAudit" '4
        Ssql = Ssql & vbCrLf & " ,UltimoReport" '5
        Ssql = Ssql & vbCrLf & " ,dataRendiconto" '6
        Ssql = Ssql & vbCrLf & " ,IDstato" '7
        Ssql = Ssql & vbCrLf & " ,TassoBudget" '8
        Ssql = Ssql & vbCrLf & " ,Rendiconto" '9
        Ssql = Ssql & vbCrLf & " ,IdProgettoPrincipale" '11

        Ssql = Ssql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[progettitermine]"

        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " Exists ( select ID  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[Progetti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " ID = [" & ApriDbSede.Nome_Db & "].[dbo].[progettitermine].ID"
        Ssql = Ssql & vbCrLf & ")"

        Call ImportaInHq1.CreaEseguiSpExport(Ssql)

        Exit Sub

Err_Renamed:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Copies ProgettiTermineHq rows whose IdProgetto matches a target project. The key column here
    ''' is IdProgetto, so the correlation compares Progetti.ID with IDProgetto rather than with an
    ''' ID column.
    ''' </summary>
    Public Sub Export_ProgettiTermineHq(ByRef Nome_Database As String, ByRef C_Sede As Double)

        On Error GoTo Err_Renamed
        Err.Clear()
        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[ProgettiTermineHq] ("
        Ssql = Ssql & vbCrLf & "IdProgetto"
        Ssql = Ssql & vbCrLf & " ,GiorniValutazione" '2
        Ssql = Ssql & vbCrLf & " ,GiorniMonitoraggio" '3
        Ssql = Ssql & vbCrLf & " ,DataAudit" '4
        Ssql = Ssql & vbCrLf & " ,GiorniFinalReport" '5
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdProgetto"
        Ssql = Ssql & vbCrLf & " ,GiorniValutazione" '2
        Ssql = Ssql & vbCrLf & " ,GiorniMonitoraggio" '3
        Ssql = Ssql & vbCrLf & " ,DataAudit" '4
        Ssql = Ssql & vbCrLf & " ,GiorniFinalReport" '5
        Ssql = Ssql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[ProgettiTermineHq]"

        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " Exists ( select ID  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[Progetti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " ID = [" & ApriDbSede.Nome_Db & "].[dbo].[progettitermineHQ].IDProgetto"
        Ssql = Ssql & vbCrLf & ")"

        Call ImportaInHq1.CreaEseguiSpExport(Ssql)

        Exit Sub

Err_Renamed:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Copies ProgettiTitoli rows, including idfinanziatore, Type, Number, Description and NomePc,
    ''' when their id equals an id in the target Progetti.
    ''' </summary>
    Public Sub Export_ProgettiTitoli(ByRef Nome_Database As String, ByRef C_Sede As Double)

        On Error GoTo Err_Renamed
        Err.Clear()
        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[ProgettiTitoli] ("
        Ssql = Ssql & vbCrLf & "id"
        Ssql = Ssql & vbCrLf & " ,idfinanziatore" '2
        Ssql = Ssql & vbCrLf & " ,Type" '3
        Ssql = Ssql & vbCrLf & " ,Number" '4
        Ssql = Ssql & vbCrLf & " ,Description" '5
        Ssql = Ssql & vbCrLf & " ,NomePc" '6
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "id"
        Ssql = Ssql & vbCrLf & " ,idfinanziatore" '2
        Ssql = Ssql & vbCrLf & " ,Type" '3
        Ssql = Ssql & vbCrLf & " ,Number" '4
        Ssql = Ssql & vbCrLf & " ,Description" '5
        Ssql = Ssql & vbCrLf & " ,NomePc" '6
        Ssql = Ssql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[ProgettiTitoli]"

        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " Exists ( select id  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[Progetti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " id = [" & ApriDbSede.Nome_Db & "].[dbo].[ProgettiTitoli].id"
        Ssql = Ssql & vbCrLf & " ) "

        Call ImportaInHq1.CreaEseguiSpExport(Ssql)




        Exit Sub

Err_Renamed:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Prepares the ProgettiTransfers schema through cn, then copies transfers with all fourteen
    ''' Spese columns set to zero. Rows are chosen either by the existence of their project in the
    ''' target or, for project id 10000001 alone, by C_Sede and the flags ExportField, ExportBranch,
    ''' ExportArea and CondividiSedi.
    ''' </summary>
    Public Sub Export_ProgettiTransfers(ByRef Nome_Database As String, ByRef C_Sede As Double)


        ' On Error Resume Next makes these schema statements best-effort: when a column already
        ' exists, the ALTER fails and the error is ignored, so repeated calls still proceed. The
        ' table name is unqualified, so the change applies to whichever database cn currently
        ' points at.
        On Error Resume Next

        ' In SQL Server, adding a NOT NULL column with DEFAULT (1) fills existing rows with 1 as
        ' the column is created.
        sql = "alter table ProgettiTransfers ADD"
        sql = sql & vbCrLf & " IdSedeDestino int NOT NULL " & " DEFAULT (1)"
        cn.Execute(sql)

        ' Any IdSedeDestino still NULL is set to 1, so the later filter and copy find a value in
        ' every row.
        sql = "UPDATE ProgettiTransfers SET " & " IdSedeDestino =1 " & "where IdSedeDestino IS NULL"

        cn.Execute(sql)

        On Error Resume Next

        ' dataInizio is added as nullable, so existing rows just hold NULL and need no backfill.
        sql = "alter table ProgettiTransfers ADD"
        sql = sql & vbCrLf & " dataInizio smalldatetime NULL"
        cn.Execute(sql)


        ' From here, errors go back to the message-box handler. Err.Clear discards any error left
        ' by the ignored schema statements so it cannot be reported later.
        On Error GoTo Err_Renamed
        Err.Clear()


        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[ProgettiTransfers] ("
        Ssql = Ssql & vbCrLf & "IdValuta"
        Ssql = Ssql & vbCrLf & " ,IdProgetto" '2
        Ssql = Ssql & vbCrLf & " ,IdSedeInvio" '3
        Ssql = Ssql & vbCrLf & " ,Descrizione" '4
        Ssql = Ssql & vbCrLf & " ,Importo" '5
        Ssql = Ssql & vbCrLf & " ,ImportoEuro" '6
        Ssql = Ssql & vbCrLf & " ,Tasso" '7
        Ssql = Ssql & vbCrLf & " ,Anno" '8
        Ssql = Ssql & vbCrLf & " ,Precedente" '9
        Ssql = Ssql & vbCrLf & " ,Mese1" '10
        Ssql = Ssql & vbCrLf & " ,Mese2" '11
        Ssql = Ssql & vbCrLf & " ,Mese3" '12
        Ssql = Ssql & vbCrLf & " ,Mese4" '13
        Ssql = Ssql & vbCrLf & " ,Mese5" '14
        Ssql = Ssql & vbCrLf & " ,Mese6" '15
        Ssql = Ssql & vbCrLf & " ,Mese7" '16
        Ssql = Ssql & vbCrLf & " ,Mese8" '17
        Ssql = Ssql & vbCrLf & " ,Mese9" '18
        Ssql = Ssql & vbCrLf & " ,Mese10" '19
        Ssql = Ssql & vbCrLf & " ,Mese11" '20
        Ssql = Ssql & vbCrLf & " ,Mese12" '21
        Ssql = Ssql & vbCrLf & " ,Successivo" '22
        Ssql = Ssql & vbCrLf & " ,IdConto" '23
        ' The fourteen Spese columns (Spese1 to Spese12, SpeseP, SpeseD) are not read from the
        ' source. Each one receives a literal 0 from the SELECT below, so every copied transfer
        ' starts with zeroed expenses in the target.
        Ssql = Ssql & vbCrLf & "  ,Spese1  "
        Ssql = Ssql & vbCrLf & "  ,Spese2  "
        Ssql = Ssql & vbCrLf & "  ,Spese3  "
        Ssql = Ssql & vbCrLf & "  ,Spese4  "
        Ssql = Ssql & vbCrLf & "  ,Spese5  "
        Ssql = Ssql & vbCrLf & "  ,Spese6  "
        Ssql = Ssql & vbCrLf & "  ,Spese7  "
        Ssql = Ssql & vbCrLf & "  ,Spese8  "
        Ssql = Ssql & vbCrLf & "  ,Spese9  "
        Ssql = Ssql & vbCrLf & "  ,Spese10  "
        Ssql = Ssql & vbCrLf & "  ,Spese11  "
        Ssql = Ssql & vbCrLf & "  ,Spese12  "
        Ssql = Ssql & vbCrLf & "  ,SpeseP  "
        Ssql = Ssql & vbCrLf & "  ,SpeseD  "
        Ssql = Ssql & vbCrLf & " ,IdSedeDestino" '23
        Ssql = Ssql & vbCrLf & " ,dataInizio " '23

        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdValuta"
        Ssql = Ssql & vbCrLf & " ,IdProgetto" '2
        Ssql = Ssql & vbCrLf & " ,IdSedeInvio" '3
        Ssql = Ssql & vbCrLf & " ,Descrizione" '4
        Ssql = Ssql & vbCrLf & " ,Importo" '5
        Ssql = Ssql & vbCrLf & " ,ImportoEuro" '6
        Ssql = Ssql & vbCrLf & " ,Tasso" '7
        Ssql = Ssql & vbCrLf & " ,Anno" '8
        Ssql = Ssql & vbCrLf & " ,Precedente" '9
        Ssql = Ssql & vbCrLf & " ,Mese1" '10
        Ssql = Ssql & vbCrLf & " ,Mese2" '11
        Ssql = Ssql & vbCrLf & " ,Mese3" '12
        Ssql = Ssql & vbCrLf & " ,Mese4" '13
        Ssql = Ssql & vbCrLf & " ,Mese5" '14
        Ssql = Ssql & vbCrLf & " ,Mese6" '15
        Ssql = Ssql & vbCrLf & " ,Mese7" '16
        Ssql = Ssql & vbCrLf & " ,Mese8" '17
        Ssql = Ssql & vbCrLf & " ,Mese9" '18
        Ssql = Ssql & vbCrLf & " ,Mese10" '19
        Ssql = Ssql & vbCrLf & " ,Mese11" '20
        Ssql = Ssql & vbCrLf & " ,Mese12" '21
        Ssql = Ssql & vbCrLf & " ,Successivo" '22
        Ssql = Ssql & vbCrLf & " ,IdConto" '23
        ' Exactly fourteen zeros must stay here, one for each Spese column above. A different
        ' count would shift IdSedeDestino and dataInizio into the wrong columns or make the column
        ' counts disagree.
        Ssql = Ssql & vbCrLf & "  ,0  "
        Ssql = Ssql & vbCrLf & "  ,0  "
        Ssql = Ssql & vbCrLf & "  ,0  "
        Ssql = Ssql & vbCrLf & "  ,0  "
        Ssql = Ssql & vbCrLf & "  ,0  "
        Ssql = Ssql & vbCrLf & "  ,0  "
        Ssql = Ssql & vbCrLf & "  ,0  "
        Ssql = Ssql & vbCrLf & "  ,0  "
        Ssql = Ssql & vbCrLf & "  ,0  "
        Ssql = Ssql & vbCrLf & "  ,0  "
        Ssql = Ssql & vbCrLf & "  ,0  "
        Ssql = Ssql & vbCrLf & "  ,0  "
        Ssql = Ssql & vbCrLf & "  ,0  "
        Ssql = Ssql & vbCrLf & "  ,0  "
        Ssql = Ssql & vbCrLf & " ,IdSedeDestino" '23
        Ssql = Ssql & vbCrLf & " ,dataInizio " '23

        Ssql = Ssql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[ProgettiTransfers]"

        ' SQL evaluates AND before OR, so the filter reads: a matching target project that is not
        ' 10000001, OR idprogetto equals 10000001 and the office condition below holds.
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " Exists ( select ID  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[Progetti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " ID = [" & ApriDbSede.Nome_Db & "].[dbo].[ProgettiTransfers].idprogetto"
        ' Excluding 10000001 inside the subquery keeps that project out of the existence branch
        ' even when the target has it. Its transfers are decided only by the office conditions,
        ' and they bypass the existence check entirely.
        Ssql = Ssql & vbCrLf & " and not ID = 10000001)"

        Ssql = Ssql & vbCrLf & " OR "

        'PROGETTO 10000001
        Ssql = Ssql & vbCrLf & " (idprogetto= 10000001 and ("


        ' Field export takes both transfers sent by C_Sede and transfers destined to it. With
        ' C_Sede = 7, this adds (idsedeinvio = 7) OR (IdSedeDestino = 7), with line breaks inside;
        ' a whole-valued Double concatenates as plain digits.
        If ExportField = True Then
            Ssql = Ssql & vbCrLf & " (idsedeinvio = " & C_Sede & vbCrLf & ")"
            Ssql = Ssql & vbCrLf & " OR (IdSedeDestino = " & C_Sede & vbCrLf & ")"

        ElseIf ExportBranch = True Then

            ' With CondividiSedi, the two office conditions are followed by a StringaSedeExport
            ' fragment for each column. The fragments are appended with no connector of their own,
            ' so each must be empty or begin with its own boolean operator to keep the expression
            ' valid.
            If CondividiSedi = True Then

                Ssql = Ssql & vbCrLf & " (idsedeinvio = " & C_Sede & vbCrLf & ")"
                Ssql = Ssql & vbCrLf & " OR (IdSedeDestino = " & C_Sede & vbCrLf & ")"

                Ssql = Ssql & vbCrLf & StringaSedeExport("progettiTransfers", "idsedeinvio", C_Sede)
                Ssql = Ssql & vbCrLf & StringaSedeExport("progettiTransfers", "IdSedeDestino", C_Sede)
            Else
                ' Without shared offices, only transfers sent by C_Sede qualify, and transfers
                ' merely received by it are excluded. The first append adds nothing but a line
                ' break.
                Ssql = Ssql & vbCrLf & "" & ""
                Ssql = Ssql & vbCrLf & "("
                Ssql = Ssql & vbCrLf & "[idsedeinvio] = " & C_Sede & ""
                Ssql = Ssql & vbCrLf & ")"

            End If

        Else

            ' When neither the field flag nor the branch flag is set, area export adds
            ' StringaSedeExportAreaGeo fragments. That function receives only the table and column
            ' names, not C_Sede.
            If ExportArea = True Then 'AREA

                Ssql = Ssql & vbCrLf & " (idsedeinvio = " & C_Sede & vbCrLf & ")"
                Ssql = Ssql & vbCrLf & " OR (IdSedeDestino = " & C_Sede & vbCrLf & ")"

                Ssql = Ssql & vbCrLf & StringaSedeExportAreaGeo("ProgettiTransfers", "IdSedeInvio")
                Ssql = Ssql & vbCrLf & StringaSedeExportAreaGeo("ProgettiTransfers", "IdSedeDestino")

            ElseIf CondividiSedi = True Then

                ' This is the same text as the shared-office case under branch export.
                Ssql = Ssql & vbCrLf & " (idsedeinvio = " & C_Sede & vbCrLf & ")"
                Ssql = Ssql & vbCrLf & " OR (IdSedeDestino = " & C_Sede & vbCrLf & ")"

                Ssql = Ssql & vbCrLf & StringaSedeExport("progettiTransfers", "idsedeinvio", C_Sede)
                Ssql = Ssql & vbCrLf & StringaSedeExport("progettiTransfers", "IdSedeDestino", C_Sede)
            Else
                ' This is the same fallback as under branch export: only transfers sent by C_Sede.
                Ssql = Ssql & vbCrLf & "" & ""
                Ssql = Ssql & vbCrLf & "("
                Ssql = Ssql & vbCrLf & "[idsedeinvio] = " & C_Sede & ""
                Ssql = Ssql & vbCrLf & ")"

            End If
        End If

        ' These two parentheses close the "(idprogetto= 10000001 and (" group opened above. Every
        ' branch must leave its own parentheses balanced for the statement to parse.
        Ssql = Ssql & vbCrLf & "))"
        Call ImportaInHq1.CreaEseguiSpExport(Ssql)

        Exit Sub

Err_Renamed:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Copies all twenty-five listed ProjectFlussi columns with no WHERE clause. Every source row
    ''' is inserted whether or not its project exists in the target.
    ''' </summary>
    Public Sub Export_ProjectFlussi(ByRef Nome_Database As String, ByRef C_Sede As Double)

        On Error GoTo Err_Renamed
        Err.Clear()
        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[ProjectFlussi] ("
        Ssql = Ssql & vbCrLf & "IdProgetto"
        Ssql = Ssql & vbCrLf & " ,IdSede" '2
        Ssql = Ssql & vbCrLf & " ,IdValutaOrigine" '3
        Ssql = Ssql & vbCrLf & " ,IdValuta" '4
        Ssql = Ssql & vbCrLf & " ,IdTipocontributo" '5
        Ssql = Ssql & vbCrLf & " ,IdConto" '6
        Ssql = Ssql & vbCrLf & " ,idTipoMov" '7
        Ssql = Ssql & vbCrLf & " ,Data" '8
        Ssql = Ssql & vbCrLf & " ,category" '9
        Ssql = Ssql & vbCrLf & " ,ContoReport" '10
        Ssql = Ssql & vbCrLf & " ,NomeConto" '11
        Ssql = Ssql & vbCrLf & " ,TipoContributo" '12
        Ssql = Ssql & vbCrLf & " ,Città" '13
        Ssql = Ssql & vbCrLf & " ,ValBudgetEntrate" '14
        Ssql = Ssql & vbCrLf & " ,ValBudgetUscite" '15
        Ssql = Ssql & vbCrLf & " ,ValEntrate" '16
        Ssql = Ssql & vbCrLf & " ,ValUscite" '17
        Ssql = Ssql & vbCrLf & " ,BudgetEntrate" '18
        Ssql = Ssql & vbCrLf & " ,BudgetUscite" '19
        Ssql = Ssql & vbCrLf & " ,BudgetEntrateValorizzati" '20
        Ssql = Ssql & vbCrLf & " ,BudgetUsciteValorizzati" '21
        Ssql = Ssql & vbCrLf & " ,Entrate" '22
        Ssql = Ssql & vbCrLf & " ,Uscite" '23
        Ssql = Ssql & vbCrLf & " ,EntrateValorizzati" '24
        Ssql = Ssql & vbCrLf & " ,UsciteValorizzati" '25
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdProgetto"
        Ssql = Ssql & vbCrLf & " ,IdSede" '2
        Ssql = Ssql & vbCrLf & " ,IdValutaOrigine" '3
        Ssql = Ssql & vbCrLf & " ,IdValuta" '4
        Ssql = Ssql & vbCrLf & " ,IdTipocontributo" '5
        Ssql = Ssql & vbCrLf & " ,IdConto" '6
        Ssql = Ssql & vbCrLf & " ,idTipoMov" '7
        Ssql = Ssql & vbCrLf & " ,Data" '8
        Ssql = Ssql & vbCrLf & " ,category" '9
        Ssql = Ssql & vbCrLf & " ,ContoReport" '10
        Ssql = Ssql & vbCrLf & " ,NomeConto" '11
        Ssql = Ssql & vbCrLf & " ,TipoContributo" '12
        Ssql = Ssql & vbCrLf & " ,Città" '13
        Ssql = Ssql & vbCrLf & " ,ValBudgetEntrate" '14
        Ssql = Ssql & vbCrLf & " ,ValBudgetUscite" '15
        Ssql = Ssql & vbCrLf & " ,ValEntrate" '16
        Ssql = Ssql & vbCrLf & " ,ValUscite" '17
        Ssql = Ssql & vbCrLf & " ,BudgetEntrate" '18
        Ssql = Ssql & vbCrLf & " ,BudgetUscite" '19
        Ssql = Ssql & vbCrLf & " ,BudgetEntrateValorizzati" '20
        Ssql = Ssql & vbCrLf & " ,BudgetUsciteValorizzati" '21
        Ssql = Ssql & vbCrLf & " ,Entrate" '22
        Ssql = Ssql & vbCrLf & " ,Uscite" '23
        Ssql = Ssql & vbCrLf & " ,EntrateValorizzati" '24
        Ssql = Ssql & vbCrLf & " ,UsciteValorizzati" '25
        Ssql = Ssql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[ProjectFlussi]"

        Call ImportaInHq1.CreaEseguiSpExport(Ssql)

        Exit Sub

Err_Renamed:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Copies the eight listed ProventiForfait columns for rows whose IdProgetto matches an ID in
    ''' the target Progetti.
    ''' </summary>
    Public Sub Export_ProventiForfait(ByRef Nome_Database As String, ByRef C_Sede As Double)

        On Error GoTo Err_Renamed
        Err.Clear()
        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[ProventiForfait] ("

        Ssql = Ssql & vbCrLf & "IdProgetto"
        Ssql = Ssql & vbCrLf & " ,idData" '2
        Ssql = Ssql & vbCrLf & " ,IdConto" '3
        Ssql = Ssql & vbCrLf & " ,percentuale" '4
        Ssql = Ssql & vbCrLf & " ,Descrizione" '5
        Ssql = Ssql & vbCrLf & " ,Importo" '6
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede" '7
        Ssql = Ssql & vbCrLf & " ,idsedelocale" '8
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdProgetto"
        Ssql = Ssql & vbCrLf & " ,idData" '2
        Ssql = Ssql & vbCrLf & " ,IdConto" '3
        Ssql = Ssql & vbCrLf & " ,percentuale" '4
        Ssql = Ssql & vbCrLf & " ,Descrizione" '5
        Ssql = Ssql & vbCrLf & " ,Importo" '6
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede" '7
        Ssql = Ssql & vbCrLf & " ,idsedelocale" '8
        Ssql = Ssql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[ProventiForfait]"

        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " Exists ( select ID  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[Progetti]"
        Ssql = Ssql & vbCrLf & " where "
        ' The key column here is IdProgetto, so the correlation uses it rather than an ID of the
        ' ProventiForfait row.
        Ssql = Ssql & vbCrLf & " ID = [" & ApriDbSede.Nome_Db & "].[dbo].[ProventiForfait].IdProgetto"
        Ssql = Ssql & vbCrLf & " ) "

        Call ImportaInHq1.CreaEseguiSpExport(Ssql)


        Exit Sub

Err_Renamed:
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Module
