' Copies reference data from one SQL Server database into another by building T-SQL text and
' running it through CreaEseguiSpImport. The Update_ subs refresh existing target rows column by
' column from the source row with the same ID. They add no rows and delete none, and they share
' the join condition built by StringaFiltro1Synchro. Import_BustePagaStd2024 replaces rows
' instead: it checks that the synchro connection has rows for the site's state, deletes the
' target's rows for that state, then inserts the source's rows. Every sub builds its SQL in the
' shared Ssql string, and the Update_ subs show the table name on ImportaParziale before running.
Imports ADODB

Partial Module ImportaInHq1
     


    ''' <summary>
    ''' Returns a two-line condition that matches a source row to the target row with the same
    ''' NomeCampo value and drops source rows where that value is NULL. With DbOut "A", DbSource
    ''' "B", NomeTabDest "T" and NomeCampo "ID" it yields ( [B].[dbo].[T].ID  = [A].[dbo].[T].ID)
    ''' AND NOT ( [B].[dbo].[T].ID IS NULL). The target table is named in full, so inside a subquery
    ''' the condition refers to the row the outer UPDATE is processing.
    ''' </summary>
    Public Function StringaFiltro1Synchro(ByRef DbOut As String, ByRef DbSource As String, ByRef NomeDabella As String, ByRef NomeTabDest As String, ByRef NomeCampo As String) As String
        Dim strapp As String
        strapp = vbNewLine & " ( [" & DbSource & "].[dbo].[" & NomeTabDest & "]." & NomeCampo & "  = [" & DbOut & "].[dbo].[" & NomeTabDest & "]." & NomeCampo & ")"
        strapp = strapp & vbNewLine & " AND NOT  ( [" & DbSource & "].[dbo].[" & NomeTabDest & "]." & NomeCampo & " IS NULL)"
        StringaFiltro1Synchro = strapp
    End Function

    Public Sub Update_tabellacontiutili(ByRef DbOut As String, ByRef DbSource As String, Optional ByRef C_Sede As Double = 0)
        ' Returns at once for site 1 and for any site whose F_Coordinamento value differs from
        ' Id_sede. VB's Or evaluates both sides, so F_Coordinamento is called even when
        ' Id_SedeGlobale is 1.
        If Id_SedeGlobale = 1 Or F_Coordinamento(Id_SedeGlobale) <> Id_sede Then Exit Sub

        ' Shows the table name on the progress form, and Refresh repaints it at once so the label
        ' is visible while the work below runs.
        ImportaParziale.Comunica.Text = "tabellacontiutili"
        ImportaParziale.Refresh()
        ' From here a runtime error jumps to Errore_Import; Err.Clear drops any error left over
        ' from earlier code.
        On Error GoTo Errore_Import
        Err.Clear()

        ' Ssql is not declared in this sub, so it is emptied first; otherwise text left by an
        ' earlier call would be sent with these statements.
        Ssql = ""
        ' Each UPDATE touches only the target rows whose ID the source also holds, and each takes
        ' the value from the source row with the same ID. The subquery must find at most one source row per ID, or SQL
        ' Server rejects the whole statement. All four statements go in one string and are sent by
        ' a single CreaEseguiSpImport call.
        Ssql = Ssql & vbNewLine & "Update [" & DbOut & "].[dbo].[tabellacontiutili] SET "

        ' The scalar subquery takes the source Description for the target row's ID through the
        ' correlated condition.
        Ssql = Ssql & vbNewLine & "Description = (Select Description FROM "
        Ssql = Ssql & vbNewLine & " [" & DbSource & "].[dbo].[tabellacontiutili] "
        Ssql = Ssql & " where " & StringaFiltro1Synchro(DbOut, DbSource, "tabellacontiutili", "tabellacontiutili", "ID")
        Ssql = Ssql & vbNewLine & ")"
        ' Without this EXISTS filter, target rows whose ID has no source row would also be
        ' updated, and the scalar subquery would set their column to NULL. Example: with target
        ' IDs 1, 2, 3 and source IDs 1, 2, only rows 1 and 2 change and row 3 keeps its value.
        Ssql = Ssql & vbNewLine & " where exists (Select ID FROM [" & DbSource & "].[dbo].[tabellacontiutili] where " & StringaFiltro1Synchro(DbOut, DbSource, "tabellacontiutili", "tabellacontiutili", "ID") & ")"

        ' Same pattern for IDConto. Each statement sets a single column and none of them changes
        ' ID, so their order does not affect the result.
        Ssql = Ssql & vbNewLine & "Update [" & DbOut & "].[dbo].[tabellacontiutili] SET "

        Ssql = Ssql & vbNewLine & "IDConto = (Select IDConto FROM "
        Ssql = Ssql & vbNewLine & " [" & DbSource & "].[dbo].[tabellacontiutili] "
        Ssql = Ssql & " where " & StringaFiltro1Synchro(DbOut, DbSource, "tabellacontiutili", "tabellacontiutili", "ID")
        Ssql = Ssql & vbNewLine & ")"
        Ssql = Ssql & vbNewLine & " where exists (Select ID FROM [" & DbSource & "].[dbo].[tabellacontiutili] where " & StringaFiltro1Synchro(DbOut, DbSource, "tabellacontiutili", "tabellacontiutili", "ID") & ")"

        Ssql = Ssql & vbNewLine & "Update [" & DbOut & "].[dbo].[tabellacontiutili] SET "

        Ssql = Ssql & vbNewLine & "IdProgetto = (Select IdProgetto FROM "
        Ssql = Ssql & vbNewLine & " [" & DbSource & "].[dbo].[tabellacontiutili] "
        Ssql = Ssql & " where " & StringaFiltro1Synchro(DbOut, DbSource, "tabellacontiutili", "tabellacontiutili", "ID")
        Ssql = Ssql & vbNewLine & ")"
        Ssql = Ssql & vbNewLine & " where exists (Select ID FROM [" & DbSource & "].[dbo].[tabellacontiutili] where " & StringaFiltro1Synchro(DbOut, DbSource, "tabellacontiutili", "tabellacontiutili", "ID") & ")"

        Ssql = Ssql & vbNewLine & "Update [" & DbOut & "].[dbo].[tabellacontiutili] SET "

        Ssql = Ssql & vbNewLine & "IDConto1 = (Select IDConto1 FROM "
        Ssql = Ssql & vbNewLine & " [" & DbSource & "].[dbo].[tabellacontiutili] "
        Ssql = Ssql & " where " & StringaFiltro1Synchro(DbOut, DbSource, "tabellacontiutili", "tabellacontiutili", "ID")
        Ssql = Ssql & vbNewLine & ")"
        Ssql = Ssql & vbNewLine & " where exists (Select ID FROM [" & DbSource & "].[dbo].[tabellacontiutili] where " & StringaFiltro1Synchro(DbOut, DbSource, "tabellacontiutili", "tabellacontiutili", "ID") & ")"

        ' The batch of four UPDATE statements is executed in one call; a failure there sends
        ' control to the handler below.
        CreaEseguiSpImport(Ssql)
        Exit Sub

Errore_Import:
        ' After the message, Resume Next continues at the statement after the one that failed, so
        ' a failed execution still reaches Exit Sub and returns normally.
        MsgBox(Err.Description)
        Resume Next
    End Sub


    ''' <summary>
    ''' Same as Update_tabellacontiutili, but for TabellaContiUtiliContributi and with the same site
    ''' check. Only the order of the four columns differs, which does not change the outcome.
    ''' </summary>
    Public Sub Update_TabellaContiUtiliContributi(ByRef DbOut As String, ByRef DbSource As String, Optional ByRef C_Sede As Double = 0)
        If Id_SedeGlobale = 1 Or F_Coordinamento(Id_SedeGlobale) <> Id_sede Then Exit Sub

        ImportaParziale.Comunica.Text = "TabellaContiUtiliContributi"
        ImportaParziale.Refresh()
        On Error GoTo Errore_Import
        Err.Clear()

        Ssql = ""

        Ssql = Ssql & vbNewLine & "Update [" & DbOut & "].[dbo].[TabellaContiUtiliContributi] SET "

        Ssql = Ssql & vbNewLine & "IDConto = (Select IDConto FROM "
        Ssql = Ssql & vbNewLine & " [" & DbSource & "].[dbo].[TabellaContiUtiliContributi] "
        Ssql = Ssql & " where " & StringaFiltro1Synchro(DbOut, DbSource, "TabellaContiUtiliContributi", "TabellaContiUtiliContributi", "ID")
        Ssql = Ssql & vbNewLine & ")"
        Ssql = Ssql & vbNewLine & " where exists (Select ID FROM [" & DbSource & "].[dbo].[TabellaContiUtiliContributi] where " & StringaFiltro1Synchro(DbOut, DbSource, "TabellaContiUtiliContributi", "TabellaContiUtiliContributi", "ID") & ")"

        Ssql = Ssql & vbNewLine & "Update [" & DbOut & "].[dbo].[TabellaContiUtiliContributi] SET "

        Ssql = Ssql & vbNewLine & "IdProgetto = (Select IdProgetto FROM "
        Ssql = Ssql & vbNewLine & " [" & DbSource & "].[dbo].[TabellaContiUtiliContributi] "
        Ssql = Ssql & " where " & StringaFiltro1Synchro(DbOut, DbSource, "TabellaContiUtiliContributi", "TabellaContiUtiliContributi", "ID")
        Ssql = Ssql & vbNewLine & ")"
        Ssql = Ssql & vbNewLine & " where exists (Select ID FROM [" & DbSource & "].[dbo].[TabellaContiUtiliContributi] where " & StringaFiltro1Synchro(DbOut, DbSource, "TabellaContiUtiliContributi", "TabellaContiUtiliContributi", "ID") & ")"

        Ssql = Ssql & vbNewLine & "Update [" & DbOut & "].[dbo].[TabellaContiUtiliContributi] SET "

        Ssql = Ssql & vbNewLine & "Description = (Select Description FROM "
        Ssql = Ssql & vbNewLine & " [" & DbSource & "].[dbo].[TabellaContiUtiliContributi] "
        Ssql = Ssql & " where " & StringaFiltro1Synchro(DbOut, DbSource, "TabellaContiUtiliContributi", "TabellaContiUtiliContributi", "ID")
        Ssql = Ssql & vbNewLine & ")"
        Ssql = Ssql & vbNewLine & " where exists (Select ID FROM [" & DbSource & "].[dbo].[TabellaContiUtiliContributi] where " & StringaFiltro1Synchro(DbOut, DbSource, "TabellaContiUtiliContributi", "TabellaContiUtiliContributi", "ID") & ")"

        Ssql = Ssql & vbNewLine & "Update [" & DbOut & "].[dbo].[TabellaContiUtiliContributi] SET "

        Ssql = Ssql & vbNewLine & "IDConto1 = (Select IDConto1 FROM "
        Ssql = Ssql & vbNewLine & " [" & DbSource & "].[dbo].[TabellaContiUtiliContributi] "
        Ssql = Ssql & " where " & StringaFiltro1Synchro(DbOut, DbSource, "TabellaContiUtiliContributi", "TabellaContiUtiliContributi", "ID")
        Ssql = Ssql & vbNewLine & ")"
        Ssql = Ssql & vbNewLine & " where exists (Select ID FROM [" & DbSource & "].[dbo].[TabellaContiUtiliContributi] where " & StringaFiltro1Synchro(DbOut, DbSource, "TabellaContiUtiliContributi", "TabellaContiUtiliContributi", "ID") & ")"

        ' All four statements go to the server in one call, as in the sub above.
        CreaEseguiSpImport(Ssql)
        Exit Sub

Errore_Import:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Refreshes IDConto, IdProgetto, Description and IDConto1 in TabellaContiUtiliTransfersHq by
    ''' ID. Unlike the two subs above it has no site check, so it runs for every site, including
    ''' site 1.
    ''' </summary>
    Public Sub Update_TabellaContiUtiliTransfersHq(ByRef DbOut As String, ByRef DbSource As String, Optional ByRef C_Sede As Double = 0)
        ImportaParziale.Comunica.Text = "TabellaContiUtiliTransfersHq"
        ImportaParziale.Refresh()
        On Error GoTo Errore_Import
        Err.Clear()

        Ssql = ""

        Ssql = Ssql & vbNewLine & "Update [" & DbOut & "].[dbo].[TabellaContiUtiliTransfersHq] SET "

        Ssql = Ssql & vbNewLine & "IDConto = (Select IDConto FROM "
        Ssql = Ssql & vbNewLine & " [" & DbSource & "].[dbo].[TabellaContiUtiliTransfersHq] "
        Ssql = Ssql & " where " & StringaFiltro1Synchro(DbOut, DbSource, "TabellaContiUtiliTransfersHq", "TabellaContiUtiliTransfersHq", "ID")
        Ssql = Ssql & vbNewLine & ")"
        Ssql = Ssql & vbNewLine & " where exists (Select ID FROM [" & DbSource & "].[dbo].[TabellaContiUtiliTransfersHq] where " & StringaFiltro1Synchro(DbOut, DbSource, "TabellaContiUtiliTransfersHq", "TabellaContiUtiliTransfersHq", "ID") & ")"

        Ssql = Ssql & vbNewLine & "Update [" & DbOut & "].[dbo].[TabellaContiUtiliTransfersHq] SET "

        Ssql = Ssql & vbNewLine & "IdProgetto = (Select IdProgetto FROM "
        Ssql = Ssql & vbNewLine & " [" & DbSource & "].[dbo].[TabellaContiUtiliTransfersHq] "
        Ssql = Ssql & " where " & StringaFiltro1Synchro(DbOut, DbSource, "TabellaContiUtiliTransfersHq", "TabellaContiUtiliTransfersHq", "ID")
        Ssql = Ssql & vbNewLine & ")"
        Ssql = Ssql & vbNewLine & " where exists (Select ID FROM [" & DbSource & "].[dbo].[TabellaContiUtiliTransfersHq] where " & StringaFiltro1Synchro(DbOut, DbSource, "TabellaContiUtiliTransfersHq", "TabellaContiUtiliTransfersHq", "ID") & ")"

        Ssql = Ssql & vbNewLine & "Update [" & DbOut & "].[dbo].[TabellaContiUtiliTransfersHq] SET "

        Ssql = Ssql & vbNewLine & "Description = (Select Description FROM "
        Ssql = Ssql & vbNewLine & " [" & DbSource & "].[dbo].[TabellaContiUtiliTransfersHq] "
        Ssql = Ssql & " where " & StringaFiltro1Synchro(DbOut, DbSource, "TabellaContiUtiliTransfersHq", "TabellaContiUtiliTransfersHq", "ID")
        Ssql = Ssql & vbNewLine & ")"
        Ssql = Ssql & vbNewLine & " where exists (Select ID FROM [" & DbSource & "].[dbo].[TabellaContiUtiliTransfersHq] where " & StringaFiltro1Synchro(DbOut, DbSource, "TabellaContiUtiliTransfersHq", "TabellaContiUtiliTransfersHq", "ID") & ")"

        Ssql = Ssql & vbNewLine & "Update [" & DbOut & "].[dbo].[TabellaContiUtiliTransfersHq] SET "

        Ssql = Ssql & vbNewLine & "IDConto1 = (Select IDConto1 FROM "
        Ssql = Ssql & vbNewLine & " [" & DbSource & "].[dbo].[TabellaContiUtiliTransfersHq] "
        Ssql = Ssql & " where " & StringaFiltro1Synchro(DbOut, DbSource, "TabellaContiUtiliTransfersHq", "TabellaContiUtiliTransfersHq", "ID")
        Ssql = Ssql & vbNewLine & ")"
        Ssql = Ssql & vbNewLine & " where exists (Select ID FROM [" & DbSource & "].[dbo].[TabellaContiUtiliTransfersHq] where " & StringaFiltro1Synchro(DbOut, DbSource, "TabellaContiUtiliTransfersHq", "TabellaContiUtiliTransfersHq", "ID") & ")"

        CreaEseguiSpImport(Ssql)
        Exit Sub

Errore_Import:
        MsgBox(Err.Description)
        Resume Next
    End Sub


    ''' <summary>
    ''' Refreshes only Lunghezza and Descrizione of TabellaUilityConti by matching ID. Like the sub
    ''' above, it has no site check.
    ''' </summary>
    Public Sub Update_TabellaUilityConti(ByRef DbOut As String, ByRef DbSource As String, Optional ByRef C_Sede As Double = 0)
        ImportaParziale.Comunica.Text = "TabellaUilityConti"
        ImportaParziale.Refresh()
        On Error GoTo Errore_Import
        Err.Clear()

        Ssql = ""

        Ssql = Ssql & vbNewLine & "Update [" & DbOut & "].[dbo].[TabellaUilityConti] SET "

        Ssql = Ssql & vbNewLine & "Lunghezza = (Select Lunghezza FROM "
        Ssql = Ssql & vbNewLine & " [" & DbSource & "].[dbo].[TabellaUilityConti] "
        Ssql = Ssql & " where " & StringaFiltro1Synchro(DbOut, DbSource, "TabellaUilityConti", "TabellaUilityConti", "ID")
        Ssql = Ssql & vbNewLine & ")"
        Ssql = Ssql & vbNewLine & " where exists (Select ID FROM [" & DbSource & "].[dbo].[TabellaUilityConti] where " & StringaFiltro1Synchro(DbOut, DbSource, "TabellaUilityConti", "TabellaUilityConti", "ID") & ")"

        Ssql = Ssql & vbNewLine & "Update [" & DbOut & "].[dbo].[TabellaUilityConti] SET "

        Ssql = Ssql & vbNewLine & "Descrizione = (Select Descrizione FROM "
        Ssql = Ssql & vbNewLine & " [" & DbSource & "].[dbo].[TabellaUilityConti] "
        Ssql = Ssql & " where " & StringaFiltro1Synchro(DbOut, DbSource, "TabellaUilityConti", "TabellaUilityConti", "ID")
        Ssql = Ssql & vbNewLine & ")"
        Ssql = Ssql & vbNewLine & " where exists (Select ID FROM [" & DbSource & "].[dbo].[TabellaUilityConti] where " & StringaFiltro1Synchro(DbOut, DbSource, "TabellaUilityConti", "TabellaUilityConti", "ID") & ")"

        ' Both UPDATE statements are sent together; rows missing from either side are left as they
        ' are.
        CreaEseguiSpImport(Ssql)
        Exit Sub

Errore_Import:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Replaces the target's BustePagaStd2024 rows for the current site's state with the source's
    ''' rows for that state. If the synchro connection has no such rows, the target is left
    ''' untouched.
    ''' </summary>
    Public Sub Import_BustePagaStd2024(ByRef DbOut As String, ByRef DbSource As String)
        Dim CampoStato As String = "idstato"
        ' On Error Resume Next covers opening the connection and reading the state, so a failed
        ' open does not stop execution here.
        On Error Resume Next
        Err.Clear()
        cn_temp.Open(StringaSynchro)
        ' In a single-line If, both statements after Then belong to the condition, so the
        ' connection is closed before leaving for site 1.
        If Id_sede = 1 Then cn_temp.Close() : Exit Sub
        Dim IdStato As Double = F_StatoSede(Id_sede)
        ' A state of 1 also ends the import without changes, again closing cn_temp first.
        If IdStato = 1 Then cn_temp.Close() : Exit Sub

        On Error GoTo Errore_Import

        ' IdStato is appended as a number; with IdStato 7 the text ends in Where idStato =7.
        Sql = "SELECT * from BustePagaStd2024 Where idStato =" & IdStato
        rrcd1.Open(Sql, cn_temp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' Only whether a row exists matters. If none exists, the sub returns before the delete, so
        ' the target keeps its current rows.
        If rrcd1.EOF Then
            rrcd1.Close()
            cn_temp.Close()
            Exit Sub

        End If
        ' The probe recordset is closed and replaced with a fresh one, and cn_temp is closed,
        ' before the writes start.
        rrcd1.Close() : rrcd1 = New Recordset
        cn_temp.Close()

        ' Runs through cn, not cn_temp. It must come before the INSERT, or rows of this state
        ' already in the target would remain next to the copied ones.
        cn.Execute("Delete from BustePagaStd2024 where idstato=" & IdStato)

        Ssql = ""
        ' The column list is named on both sides so that columns pair by position. Columns left
        ' out of the list take their default value or NULL.
        Ssql = Ssql & vbNewLine & "INSERT INTO [" & DbOut & "].[dbo].[BustePagaStd2024] ("
        Ssql = Ssql & vbNewLine & "             IdHq "
        Ssql = Ssql & vbNewLine & "            , IdContoD "
        Ssql = Ssql & vbNewLine & "            , IdGruppoD "
        Ssql = Ssql & vbNewLine & "            , IdContoA "
        Ssql = Ssql & vbNewLine & "            , Description "
        Ssql = Ssql & vbNewLine & "            , QuotaOng "
        Ssql = Ssql & vbNewLine & "            , IdStato "
        Ssql = Ssql & vbNewLine & "            , IdTipoAnagrafica "
        Ssql = Ssql & vbNewLine & "            ) "
        Ssql = Ssql & vbNewLine & "      SELECT"
        Ssql = Ssql & vbNewLine & "             IdHq "
        Ssql = Ssql & vbNewLine & "            , IdContoD "
        Ssql = Ssql & vbNewLine & "            , IdGruppoD "
        Ssql = Ssql & vbNewLine & "            , IdContoA "
        Ssql = Ssql & vbNewLine & "            , Description "
        Ssql = Ssql & vbNewLine & "            , QuotaOng "
        Ssql = Ssql & vbNewLine & "            , IdStato "
        Ssql = Ssql & vbNewLine & "            , IdTipoAnagrafica "
        Ssql = Ssql & vbNewLine & " from [" & DbSource & "].[dbo].[BustePagaStd2024]"
        ' CampoStato holds "idstato", so this filter matches the delete above: with IdStato 7,
        ' both select idstato = 7.
        Ssql = Ssql & vbNewLine & " where " & CampoStato & " =  " & IdStato

        CreaEseguiSpImport(Ssql)
        Exit Sub

Errore_Import:
        ' As in the Update subs, execution resumes at the next statement after the message, so an
        ' error in the delete still lets the INSERT run.
        MsgBox(Err.Description)
        Resume Next
    End Sub
End Module
