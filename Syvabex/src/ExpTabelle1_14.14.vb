' Copies rows, table by table, from the database named by the module-level Nome_Db into the
' database passed as Nome_Database. Each Sub builds one or more INSERT ... SELECT statements in
' the shared Ssql string and hands each one to CreaEseguiSpExport. Most statements copy a row only
' when a correlated Exists finds its parent key already in the target (Contatti, Conti, Progetti,
' GruppiCoge or FornitoriAcquisti). Those parent tables must therefore be filled before the
' dependent Subs run, or the dependent Subs copy nothing. Every Sub shows a failure with MsgBox
' and resumes at the next statement, so an error never reaches the caller.
Partial Module ExpTabelle1_14

    ''' <summary>
    ''' Copies contattidaelenco rows into the target, keeping their IDContatto. The copy depends on
    ''' the target Contatti table already holding those contacts.
    ''' </summary>
    Public Sub Export_contattidaelenco(ByRef Nome_Database As String, ByRef C_Sede As Double)

        ' On any error the handler at errore shows the message, and Resume Next continues with the
        ' statement after the one that failed. The same pattern recurs in every Sub here, so a
        ' failed statement does not stop the rest.
        On Error GoTo errore

        Err.Clear()
        ' Ssql is shared outside this Sub, and resetting it keeps text left by an earlier export
        ' out of this statement.
        Ssql = ""

        ' The INSERT column list and the SELECT list below must keep the same count and order,
        ' since INSERT ... SELECT pairs columns by position and not by name.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[contattidaelenco] ("
        Ssql = Ssql & vbCrLf & "IDContatto"
        Ssql = Ssql & vbCrLf & " ,TelefonoUfficio"
        Ssql = Ssql & vbCrLf & " ,TelefonoCellulare"
        Ssql = Ssql & vbCrLf & " ,NumeroFax"
        Ssql = Ssql & vbCrLf & " ,IndirizzoPostaElettronica"
        Ssql = Ssql & vbCrLf & " ,Nome"
        Ssql = Ssql & vbCrLf & " ,Cognome"
        Ssql = Ssql & vbCrLf & " ,Funzione"
        Ssql = Ssql & vbCrLf & " ,ChiamatoDa"
        Ssql = Ssql & vbCrLf & " ,Note"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " Select "
        Ssql = Ssql & vbCrLf & "IDContatto"
        Ssql = Ssql & vbCrLf & " ,TelefonoUfficio"
        Ssql = Ssql & vbCrLf & " ,TelefonoCellulare"
        Ssql = Ssql & vbCrLf & " ,NumeroFax"
        Ssql = Ssql & vbCrLf & " ,IndirizzoPostaElettronica"
        Ssql = Ssql & vbCrLf & " ,Nome"
        Ssql = Ssql & vbCrLf & " ,Cognome"
        Ssql = Ssql & vbCrLf & " ,Funzione"
        Ssql = Ssql & vbCrLf & " ,ChiamatoDa"
        Ssql = Ssql & vbCrLf & " ,Note"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        ' Rows are read from the database in Nome_Db and written to Nome_Database, and both names
        ' are placed inside brackets in the statement text.
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[contattidaelenco]"
        Ssql = Ssql & vbCrLf & " where "
        ' The correlated Exists keeps only rows whose IDContatto is already in the target
        ' Contatti. The unqualified IDContatto inside it resolves to Contatti, because the outer
        ' table is named in full.
        Ssql = Ssql & vbCrLf & " Exists ( Select IDContatto  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[Contatti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IDContatto = [" & Nome_Db & "].[dbo].[contattidaelenco].IDContatto"
        Ssql = Ssql & vbCrLf & ")"
        ' With Resume Next, a failure inside CreaEseguiSpExport still lets the Sub reach Exit Sub
        ' normally.
        CreaEseguiSpExport(Ssql)

        Exit Sub

errore:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Uses the same pattern for the ContattiSedi link table: a contact and site pair is copied
    ''' only if its contact is already in the target Contatti.
    ''' </summary>
    Public Sub Export_ContattiSedi(ByRef Nome_Database As String, ByRef C_Sede As Double)

        On Error GoTo errore

        Err.Clear()
        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[ContattiSedi] ("
        Ssql = Ssql & vbCrLf & "idContatto"
        Ssql = Ssql & vbCrLf & " ,idSede"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " Select "
        Ssql = Ssql & vbCrLf & "idContatto"
        Ssql = Ssql & vbCrLf & " ,idSede"
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[ContattiSedi]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " Exists ( Select IDContatto  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[Contatti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IDContatto = [" & Nome_Db & "].[dbo].[ContattiSedi].IDContatto"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpExport(Ssql)

        Exit Sub

errore:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Copies conti rows in two passes, then their ContiRes rows, then calls EsportaConti. Pass one
    ''' takes accounts whose project is in the target Progetti. Pass two adds accounts that the
    ''' target Partitadoppia uses and that are not yet in the target.
    ''' </summary>
    Public Sub Export_conti(ByRef Nome_Database As String, ByRef C_Sede As Double)

        On Error GoTo errore

        Err.Clear()
        Ssql = ""

        ' IdConto is copied explicitly, so each target account keeps its source id. ContiRes,
        ' ContiBadge, ContiDipendenze and ContiForfait later match on that id against the target
        ' Conti.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[conti] ("
        Ssql = Ssql & vbCrLf & "IdConto"
        Ssql = Ssql & vbCrLf & " ,NumeroConto"
        Ssql = Ssql & vbCrLf & " ,NomeConto"
        Ssql = Ssql & vbCrLf & " ,IDTipoConto"
        Ssql = Ssql & vbCrLf & " ,ContoReport"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,IdGruppoCoge"
        Ssql = Ssql & vbCrLf & " ,IdChiave"
        Ssql = Ssql & vbCrLf & " ,category"
        Ssql = Ssql & vbCrLf & " ,Number"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,IdMastro"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,idgruppi"
        Ssql = Ssql & vbCrLf & " ,Seleziona"
        Ssql = Ssql & vbCrLf & " ,FirstBudget"
        Ssql = Ssql & vbCrLf & " ,Revisions"
        Ssql = Ssql & vbCrLf & " ,IdTitolo"
        Ssql = Ssql & vbCrLf & " ,UnMisura"
        Ssql = Ssql & vbCrLf & " ,Quant"
        Ssql = Ssql & vbCrLf & " ,Price "
        Ssql = Ssql & vbCrLf & " , IdAreaBil"
        Ssql = Ssql & vbCrLf & " , IdQuadro "
        Ssql = Ssql & vbCrLf & " , IdAreaEts "
        Ssql = Ssql & vbCrLf & " , IdGruppiEts "
        Ssql = Ssql & vbCrLf & " , IdBilETS"
        Ssql = Ssql & vbCrLf & " , IdEcon  "
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " Select "
        Ssql = Ssql & vbCrLf & "IdConto"
        Ssql = Ssql & vbCrLf & " ,NumeroConto"
        Ssql = Ssql & vbCrLf & " ,NomeConto"
        Ssql = Ssql & vbCrLf & " ,IDTipoConto"
        Ssql = Ssql & vbCrLf & " ,ContoReport"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,IdGruppoCoge"
        Ssql = Ssql & vbCrLf & " ,IdChiave"
        Ssql = Ssql & vbCrLf & " ,category"
        Ssql = Ssql & vbCrLf & " ,Number"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,IdMastro"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,idgruppi"
        ' Seleziona is not copied: every exported account gets 0 in that column, whatever the
        ' source holds.
        Ssql = Ssql & vbCrLf & " ,0"
        Ssql = Ssql & vbCrLf & " ,FirstBudget"
        Ssql = Ssql & vbCrLf & " ,Revisions"
        Ssql = Ssql & vbCrLf & " ,IdTitolo"
        Ssql = Ssql & vbCrLf & " ,UnMisura"
        Ssql = Ssql & vbCrLf & " ,Quant"
        Ssql = Ssql & vbCrLf & " ,Price "
        Ssql = Ssql & vbCrLf & " , IdAreaBil"
        Ssql = Ssql & vbCrLf & " , IdQuadro "
        Ssql = Ssql & vbCrLf & " , IdAreaEts "
        Ssql = Ssql & vbCrLf & " , IdGruppiEts "
        Ssql = Ssql & vbCrLf & " , IdBilETS"
        Ssql = Ssql & vbCrLf & " , IdEcon  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[conti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " Exists ( Select id  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[Progetti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " id = [" & Nome_Db & "].[dbo].[conti].idProgetto"
        ' Accounts of project 10000001 are left out of this pass even when that project is in the
        ' target Progetti. Pass two can still copy them if Partitadoppia references them.
        Ssql = Ssql & vbCrLf & " And Not id = 10000001 "
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpExport(Ssql)

        On Error GoTo errore

        Err.Clear()
        ' Resetting Ssql before pass two is needed; without it the new INSERT would be appended to
        ' the first statement and that statement would run again.
        Ssql = ""

        ' Pass two repeats the column lists of pass one exactly, including 0 for Seleziona, so a
        ' change to the columns of one pass must be made in the other too.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[conti] ("
        Ssql = Ssql & vbCrLf & "IdConto"
        Ssql = Ssql & vbCrLf & " ,NumeroConto"
        Ssql = Ssql & vbCrLf & " ,NomeConto"
        Ssql = Ssql & vbCrLf & " ,IDTipoConto"
        Ssql = Ssql & vbCrLf & " ,ContoReport"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,IdGruppoCoge"
        Ssql = Ssql & vbCrLf & " ,IdChiave"
        Ssql = Ssql & vbCrLf & " ,category"
        Ssql = Ssql & vbCrLf & " ,Number"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,IdMastro"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,idgruppi"
        Ssql = Ssql & vbCrLf & " ,Seleziona"
        Ssql = Ssql & vbCrLf & " ,FirstBudget"
        Ssql = Ssql & vbCrLf & " ,Revisions"
        Ssql = Ssql & vbCrLf & " ,IdTitolo"
        Ssql = Ssql & vbCrLf & " ,UnMisura"
        Ssql = Ssql & vbCrLf & " ,Quant"
        Ssql = Ssql & vbCrLf & " ,Price "
        Ssql = Ssql & vbCrLf & " , IdAreaBil"
        Ssql = Ssql & vbCrLf & " , IdQuadro "
        Ssql = Ssql & vbCrLf & " , IdAreaEts "
        Ssql = Ssql & vbCrLf & " , IdGruppiEts "
        Ssql = Ssql & vbCrLf & " , IdBilETS"
        Ssql = Ssql & vbCrLf & " , IdEcon  "
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " Select "
        Ssql = Ssql & vbCrLf & "IdConto"
        Ssql = Ssql & vbCrLf & " ,NumeroConto"
        Ssql = Ssql & vbCrLf & " ,NomeConto"
        Ssql = Ssql & vbCrLf & " ,IDTipoConto"
        Ssql = Ssql & vbCrLf & " ,ContoReport"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,IdGruppoCoge"
        Ssql = Ssql & vbCrLf & " ,IdChiave"
        Ssql = Ssql & vbCrLf & " ,category"
        Ssql = Ssql & vbCrLf & " ,Number"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,IdMastro"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,idgruppi"
        Ssql = Ssql & vbCrLf & " ,0"
        Ssql = Ssql & vbCrLf & " ,FirstBudget"
        Ssql = Ssql & vbCrLf & " ,Revisions"
        Ssql = Ssql & vbCrLf & " ,IdTitolo"
        Ssql = Ssql & vbCrLf & " ,UnMisura"
        Ssql = Ssql & vbCrLf & " ,Quant"
        Ssql = Ssql & vbCrLf & " ,Price "
        Ssql = Ssql & vbCrLf & " , IdAreaBil"
        Ssql = Ssql & vbCrLf & " , IdQuadro "
        Ssql = Ssql & vbCrLf & " , IdAreaEts "
        Ssql = Ssql & vbCrLf & " , IdGruppiEts "
        Ssql = Ssql & vbCrLf & " , IdBilETS"
        Ssql = Ssql & vbCrLf & " , IdEcon  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[conti]"
        Ssql = Ssql & vbCrLf & " where "
        ' Pass two copies an account when the target Partitadoppia uses its idconto, whatever its
        ' project, including project 10000001.
        Ssql = Ssql & vbCrLf & " Exists ( Select idconto  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[Partitadoppia]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " idconto = [" & Nome_Db & "].[dbo].[conti].idconto"
        Ssql = Ssql & vbCrLf & ")"
        Ssql = Ssql & vbCrLf & " And "
        ' Not Exists skips accounts already in the target. For example, an account of a project in
        ' Progetti that Partitadoppia also uses would otherwise be inserted a second time by this
        ' pass.
        Ssql = Ssql & vbCrLf & " Not Exists ( Select idconto  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[Conti] C"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " idconto = [" & Nome_Db & "].[dbo].[conti].idconto"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpExport(Ssql)

        ' This UPDATE writes to the database in Nome_Db, not the target. NULL CDiretto values
        ' there become 0 before the ContiRes copy below reads them.
        Ssql = "UPDATE[" & Nome_Db & "].[dbo].[ContiRes] Set CDiretto =0 where CDiretto Is NULL"
        CreaEseguiSpExport(Ssql)

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[ContiRes] ("
        Ssql = Ssql & vbCrLf & "  IDConto "
        Ssql = Ssql & vbCrLf & ", CDiretto "
        Ssql = Ssql & vbCrLf & ", Partner "
        Ssql = Ssql & vbCrLf & ", NrAtt"
        ' The loop writes Res1 through Res20, twenty columns each preceded by a comma. The
        ' matching loop in the SELECT part keeps both lists in step, so a new bound has to be set
        ' in both.
        For i = 1 To 20
            Ssql = Ssql & vbCrLf & ", Res" & i
        Next
        Ssql = Ssql & vbCrLf & ", OtherRes"
        Ssql = Ssql & vbCrLf & ")"
        Ssql = Ssql & vbCrLf & "  Select "
        Ssql = Ssql & vbCrLf & "  IDConto "
        Ssql = Ssql & vbCrLf & ", CDiretto "
        Ssql = Ssql & vbCrLf & ", Partner "
        Ssql = Ssql & vbCrLf & ", NrAtt"
        For i = 1 To 20
            Ssql = Ssql & vbCrLf & ", Res" & i
        Next
        Ssql = Ssql & vbCrLf & ", OtherRes"
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[ContiRes]"
        Ssql = Ssql & vbCrLf & " where "
        ' ContiRes rows follow their account: only idConto values already in the target Conti are
        ' copied, whether the two passes above inserted them or they were there before.
        Ssql = Ssql & vbCrLf & " Exists ( Select idConto  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[Conti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " idConto = [" & Nome_Db & "].[dbo].[ContiRes].idConto"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpExport(Ssql)

        ' EsportaConti runs last, after conti and ContiRes are in the target, and receives the
        ' same database name and C_Sede.
        Call EsportaConti(Nome_Database, C_Sede)

        Exit Sub

errore:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Copies ContiBadge rows, achi and idConto, whose idConto is in the target Conti, so
    ''' Export_conti has to run before this Sub.
    ''' </summary>
    Public Sub Export_ContiBadge(ByRef Nome_Database As String, ByRef C_Sede As Double)

        On Error GoTo errore

        Err.Clear()
        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[ContiBadge] ("
        Ssql = Ssql & vbCrLf & "achi"
        Ssql = Ssql & vbCrLf & " ,idConto"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " Select "
        Ssql = Ssql & vbCrLf & "achi"
        Ssql = Ssql & vbCrLf & " ,idConto"
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[ContiBadge]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " Exists ( Select idconto  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[Conti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " idconto = [" & Nome_Db & "].[dbo].[contiBadge].idconto"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpExport(Ssql)

        Exit Sub

errore:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Copies ContiDipendenze rows whose IdConto is in the target Conti, carrying IDSede and
    ''' IDDipendenza unchanged. Export_conti has to run first.
    ''' </summary>
    Public Sub Export_ContiDipendenze(ByRef Nome_Database As String, ByRef C_Sede As Double)

        On Error GoTo errore

        Err.Clear()
        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[ContiDipendenze] ("
        Ssql = Ssql & vbCrLf & "IdConto"
        Ssql = Ssql & vbCrLf & " ,IDSede"
        Ssql = Ssql & vbCrLf & " ,IDDipendenza"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " Select "
        Ssql = Ssql & vbCrLf & "IdConto"
        Ssql = Ssql & vbCrLf & " ,IDSede"
        Ssql = Ssql & vbCrLf & " ,IDDipendenza"
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[ContiDipendenze]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " Exists ( Select idconto  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[Conti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " idconto = [" & Nome_Db & "].[dbo].[ContiDipendenze].idconto"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpExport(Ssql)

        Exit Sub

errore:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Copies ContiForfait rows with all nine listed columns unchanged, limited to accounts already
    ''' in the target Conti.
    ''' </summary>
    Public Sub Export_ContiForfait(ByRef Nome_Database As String, ByRef C_Sede As Double)

        On Error GoTo errore

        Err.Clear()
        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[ContiForfait] ("
        Ssql = Ssql & vbCrLf & "IDconto"
        Ssql = Ssql & vbCrLf & " ,Forfait"
        Ssql = Ssql & vbCrLf & " ,QuotaForfait"
        Ssql = Ssql & vbCrLf & " ,EuroDefinitivo"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,DataReportDefinitivo"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,QuotaFissa"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " Select "
        Ssql = Ssql & vbCrLf & "IDconto"
        Ssql = Ssql & vbCrLf & " ,Forfait"
        Ssql = Ssql & vbCrLf & " ,QuotaForfait"
        Ssql = Ssql & vbCrLf & " ,EuroDefinitivo"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,DataReportDefinitivo"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,QuotaFissa"
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[ContiForfait]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " Exists ( Select idconto  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[Conti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " idconto = [" & Nome_Db & "].[dbo].[ContiForfait].idconto"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpExport(Ssql)

        Exit Sub

errore:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Copies ContiOneriStruttura group ids whose IdGruppo is already in the target GruppiCoge.
    ''' Unlike the neighbouring Subs, it takes no C_Sede.
    ''' </summary>
    Public Sub Export_ContiOneriStruttura(ByRef Nome_Database As String)

        On Error GoTo errore

        Err.Clear()
        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[ContiOneriStruttura] ("
        Ssql = Ssql & vbCrLf & "IdGruppo"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " Select "
        Ssql = Ssql & vbCrLf & "IdGruppo"
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[ContiOneriStruttura]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " Exists ( Select IdGruppo  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[GruppiCoge]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IdGruppo = [" & Nome_Db & "].[dbo].[ContiOneriStruttura].IdGruppo"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpExport(Ssql)

        Exit Sub

errore:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Copies CoverList rows into the target, with their idProgetto, idSede and NumeroTransazione.
    ''' </summary>
    Public Sub Export_CoverList(ByRef Nome_Database As String, ByRef C_Sede As Double)

        On Error GoTo errore

        Err.Clear()
        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[CoverList] ("
        Ssql = Ssql & vbCrLf & "idProgetto"
        Ssql = Ssql & vbCrLf & " ,idSede"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " Select "
        Ssql = Ssql & vbCrLf & "idProgetto"
        Ssql = Ssql & vbCrLf & " ,idSede"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[CoverList]"
        Ssql = Ssql & vbCrLf & " where "
        ' ExportField, ExportBranch and ExportArea are tested in that order, and only the first
        ' one that is True picks a branch. The Else branch runs when none of them is True.
        If ExportField = True Then
            Ssql = Ssql & vbCrLf & ""
        ElseIf ExportBranch = True Then
            Ssql = Ssql & vbCrLf & ""
        ElseIf ExportArea = True Then
            Ssql = Ssql & vbCrLf & ""
        Else
            Ssql = Ssql & vbCrLf & ""
        End If

        CreaEseguiSpExport(Ssql)

        Exit Sub

errore:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Copies datereport rows, with IdData, KindOfReport and Periodo unchanged, for projects
    ''' already in the target Progetti. This means projects have to be exported first.
    ''' </summary>
    Public Sub Export_datereport(ByRef Nome_Database As String, ByRef C_Sede As Double)

        On Error GoTo errore

        Err.Clear()
        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[datereport] ("
        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,IdData"
        Ssql = Ssql & vbCrLf & " ,KindOfReport"
        Ssql = Ssql & vbCrLf & " ,Periodo"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " Select "
        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,IdData"
        Ssql = Ssql & vbCrLf & " ,KindOfReport"
        Ssql = Ssql & vbCrLf & " ,Periodo"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[datereport]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " Exists ( Select id  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[Progetti]"
        Ssql = Ssql & vbCrLf & " where "
        ' The match is on datereport.id and not on IdData: a row is copied when its ID equals a
        ' project id in the target.
        Ssql = Ssql & vbCrLf & " id = [" & Nome_Db & "].[dbo].[datereport].id"
        Ssql = Ssql & vbCrLf & " ) "

        CreaEseguiSpExport(Ssql)

        Exit Sub

errore:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Copies FornitoriAcquisti rows for suppliers that already exist as contacts in the target.
    ''' </summary>
    Public Sub Export_FornitoriAcquisti(ByRef Nome_Database As String, ByRef C_Sede As Double)

        On Error GoTo errore

        Err.Clear()
        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[FornitoriAcquisti] ("
        Ssql = Ssql & vbCrLf & "IDFornitore"
        Ssql = Ssql & vbCrLf & " ,DataEmissione"
        Ssql = Ssql & vbCrLf & " ,ImportoDebito"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,IdPagamento"
        Ssql = Ssql & vbCrLf & " ,IDBanca"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " Select "
        Ssql = Ssql & vbCrLf & "IDFornitore"
        Ssql = Ssql & vbCrLf & " ,DataEmissione"
        Ssql = Ssql & vbCrLf & " ,ImportoDebito"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,IdPagamento"
        Ssql = Ssql & vbCrLf & " ,IDBanca"
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[FornitoriAcquisti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " Exists ( Select IDContatto  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[Contatti]"
        Ssql = Ssql & vbCrLf & " where "
        ' A supplier is looked up as a contact: IDFornitore is compared with Contatti.IDContatto,
        ' so the Contatti export has to come first.
        Ssql = Ssql & vbCrLf & " IDContatto = [" & Nome_Db & "].[dbo].[FornitoriAcquisti].IDFornitore"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpExport(Ssql)

        Exit Sub

errore:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Copies FornitoriAcquistiPagamenti rows whose IdDebito exists in the target
    ''' FornitoriAcquisti, so Export_FornitoriAcquisti has to run before this Sub.
    ''' </summary>
    Public Sub Export_FornitoriAcquistiPagamenti(ByRef Nome_Database As String, ByRef C_Sede As Double)

        On Error GoTo errore

        Err.Clear()
        Ssql = ""

        ' IdDebito is copied unchanged, so each payment row keeps the debt id it had in the
        ' source.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[FornitoriAcquistiPagamenti] ("
        Ssql = Ssql & vbCrLf & "IdDebito"
        Ssql = Ssql & vbCrLf & " ,IdFornitore"
        Ssql = Ssql & vbCrLf & " ,NRrate"
        Ssql = Ssql & vbCrLf & " ,RataNr"
        Ssql = Ssql & vbCrLf & " ,IdData"
        Ssql = Ssql & vbCrLf & " ,DataPagamento"
        Ssql = Ssql & vbCrLf & " ,ImportoPagamento"
        Ssql = Ssql & vbCrLf & " ,Note"
        Ssql = Ssql & vbCrLf & " ,IDPagamento"
        Ssql = Ssql & vbCrLf & " ,IDBanca"
        Ssql = Ssql & vbCrLf & " ,Pagato"
        Ssql = Ssql & vbCrLf & " ,importopagato"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " Select "
        Ssql = Ssql & vbCrLf & "IdDebito"
        Ssql = Ssql & vbCrLf & " ,IdFornitore"
        Ssql = Ssql & vbCrLf & " ,NRrate"
        Ssql = Ssql & vbCrLf & " ,RataNr"
        Ssql = Ssql & vbCrLf & " ,IdData"
        Ssql = Ssql & vbCrLf & " ,DataPagamento"
        Ssql = Ssql & vbCrLf & " ,ImportoPagamento"
        Ssql = Ssql & vbCrLf & " ,Note"
        Ssql = Ssql & vbCrLf & " ,IDPagamento"
        Ssql = Ssql & vbCrLf & " ,IDBanca"
        Ssql = Ssql & vbCrLf & " ,Pagato"
        Ssql = Ssql & vbCrLf & " ,importopagato"
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[FornitoriAcquistiPagamenti]"
        Ssql = Ssql & vbCrLf & " where "
        ' The check uses IdDebito alone; IdFornitore is copied but is not tested against Contatti
        ' here.
        Ssql = Ssql & vbCrLf & " Exists ( Select IdDebito  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[FornitoriAcquisti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IdDebito = [" & Nome_Db & "].[dbo].[FornitoriAcquistiPagamenti].IdDebito"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpExport(Ssql)

        Exit Sub

errore:
        MsgBox(Err.Description)
        Resume Next

    End Sub

End Module
