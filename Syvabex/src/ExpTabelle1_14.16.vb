' Copies rows of several tables from the source database named by ApriDbSede.Nome_Db into
' same-named tables of the database passed as Nome_Database, one public method per table. Each
' method builds a single INSERT ... SELECT statement in the shared Ssql variable, lists the same
' columns in both halves, and hands the text to CreaEseguiSpExport. Except for
' Export_OrdineDettaglio, each method copies a row only when a matching row exists in a related
' table of the target database, so those related tables must be filled first;
' Export_NotaIntestazione, for example, has to run before Export_NotaDescrizone and
' Export_NotaDettaglio. Export_NotaDettaglio and Export_OrdineDettaglio first try to add a
' TrattamentoIva column through cn. Errors are shown in a message box and execution resumes, so
' callers get no failure signal.
Partial Module ExpTabelle1_14

    ''' <summary>
    ''' Copies supplier payment rows whose IdDebito already has a debt row in the target
    ''' FornitoriDebiti, so that table must be filled in the target before this runs. Neither ByRef
    ''' parameter is reassigned, so the caller's variables come back unchanged.
    ''' </summary>
    Public Sub Export_FornitoriPagamenti(ByRef Nome_Database As String, ByRef C_Sede As Double)
        ' Any runtime error jumps to the handler at the end of the method, which reports it and
        ' resumes at the statement after the one that failed.
        On Error GoTo err_Export_Riba


        Err.Clear()

        ' Ssql is shared module state, so it is reset here. Every following line prepends vbCrLf,
        ' which leaves a leading line break that SQL Server treats as whitespace.
        Ssql = ""

        ' Target columns are matched to the SELECT list by position, not by name, so any column
        ' added or moved here must be added or moved at the same place in the SELECT list below.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[FornitoriPagamenti] ("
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
        Ssql = Ssql & vbCrLf & " ,DataPagato"
        Ssql = Ssql & vbCrLf & " ,ImportoPagato"
        Ssql = Ssql & vbCrLf & " ,idprogettoRendiconto"
        Ssql = Ssql & vbCrLf & " ,idTransazione"
        Ssql = Ssql & vbCrLf & " ,idsede"
        Ssql = Ssql & vbCrLf & " ,numerofattura"
        Ssql = Ssql & vbCrLf & " ,Bloccata"
        Ssql = Ssql & vbCrLf & " ,riba"
        Ssql = Ssql & vbCrLf & " ,Presentata"
        Ssql = Ssql & vbCrLf & " ,Seleziona"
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
        Ssql = Ssql & vbCrLf & " ,DataPagato"
        Ssql = Ssql & vbCrLf & " ,ImportoPagato"
        Ssql = Ssql & vbCrLf & " ,idprogettoRendiconto"
        Ssql = Ssql & vbCrLf & " ,idTransazione"
        Ssql = Ssql & vbCrLf & " ,idsede"
        Ssql = Ssql & vbCrLf & " ,numerofattura"
        Ssql = Ssql & vbCrLf & " ,Bloccata"
        Ssql = Ssql & vbCrLf & " ,riba"
        Ssql = Ssql & vbCrLf & " ,Presentata"
        Ssql = Ssql & vbCrLf & " ,Seleziona"

        ' Source rows come from the database named in ApriDbSede.Nome_Db. Both database names are
        ' written into three-part names inside brackets, so the statement copies across databases
        ' on the same server.
        Ssql = Ssql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[FornitoriPagamenti]"

        Ssql = Ssql & vbCrLf & " where "
        ' A payment with IdDebito 7 is copied when the target FornitoriDebiti holds IdDebito 7 and
        ' is skipped otherwise. Several matching debts still yield one copy, because EXISTS does
        ' not multiply rows the way a join would.
        Ssql = Ssql & vbCrLf & " Exists ( Select IdDebito  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[FornitoriDebiti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IdDebito = [" & ApriDbSede.Nome_Db & "].[dbo].[FornitoriPagamenti].IdDebito"
        Ssql = Ssql & vbCrLf & ")"

        ' Nothing excludes rows already in the target. A second run therefore inserts the same
        ' payments again or, where a key rejects duplicates, fails the whole statement so that no
        ' rows are added.
        CreaEseguiSpExport(Ssql)

        Exit Sub
err_Export_Riba:
        ' The error text is only shown to the user; nothing is returned or rethrown.
        MsgBox(Err.Description)
        ' Resume Next continues after the failing statement. When CreaEseguiSpExport is what
        ' failed, the next statement is Exit Sub, so the method returns as if it had succeeded.
        Resume Next
    End Sub

    ''' <summary>
    ''' Copies instalment payment rows by the same rule as Export_FornitoriPagamenti: a row is taken
    ''' only when its IdDebito exists in the target FornitoriDebiti.
    ''' </summary>
    Public Sub Export_FornitoriRatePagamenti(ByRef Nome_Database As String, ByRef C_Sede As Double)
        On Error GoTo err_Export_Riba


        Err.Clear()

        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[FornitoriRatePagamenti] ("
        Ssql = Ssql & vbCrLf & "IdRata"
        Ssql = Ssql & vbCrLf & " ,IdDebito"
        Ssql = Ssql & vbCrLf & " ,IdTransazione"
        Ssql = Ssql & vbCrLf & " ,IdFornitore"
        Ssql = Ssql & vbCrLf & " ,DataPagato"
        Ssql = Ssql & vbCrLf & " ,ImportoPagato"
        Ssql = Ssql & vbCrLf & " ,IDBanca"
        Ssql = Ssql & vbCrLf & " )"

        Ssql = Ssql & vbCrLf & " Select "
        Ssql = Ssql & vbCrLf & "IdRata"
        Ssql = Ssql & vbCrLf & " ,IdDebito"
        Ssql = Ssql & vbCrLf & " ,IdTransazione"
        Ssql = Ssql & vbCrLf & " ,IdFornitore"
        Ssql = Ssql & vbCrLf & " ,DataPagato"
        Ssql = Ssql & vbCrLf & " ,ImportoPagato"
        Ssql = Ssql & vbCrLf & " ,IDBanca"

        Ssql = Ssql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[FornitoriRatePagamenti]"

        Ssql = Ssql & vbCrLf & " where "
        ' The subquery reads the target database, while its correlation names the source table.
        ' Each source instalment is therefore tested against the debts already present in the
        ' target.
        Ssql = Ssql & vbCrLf & " Exists ( Select IdDebito  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[FornitoriDebiti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IdDebito = [" & ApriDbSede.Nome_Db & "].[dbo].[FornitoriRatePagamenti].IdDebito"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpExport(Ssql)

        Exit Sub
' Every method reuses this label name, which VB allows because line labels are scoped to their own
' procedure.
err_Export_Riba:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Copies account group rows from gruppicoge, filtered through the Conti table of the target
    ''' database.
    ''' </summary>
    Public Sub Export_gruppicoge(ByRef Nome_Database As String, ByRef C_Sede As Double)
        On Error GoTo err_Export_Riba


        Err.Clear()

        Ssql = ""

        ' Both column lists must stay aligned. Some names, such as CDir and CFix, carry trailing
        ' spaces in the text, which SQL ignores.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[gruppicoge] ("
        Ssql = Ssql & vbCrLf & "IDGruppo"
        Ssql = Ssql & vbCrLf & " ,IdGruppi"
        Ssql = Ssql & vbCrLf & " ,IdSottogruppi"
        Ssql = Ssql & vbCrLf & " ,Gruppi"
        Ssql = Ssql & vbCrLf & " ,Sottogruppi"
        Ssql = Ssql & vbCrLf & " ,Dettagli"
        Ssql = Ssql & vbCrLf & " ,IDMacro"
        Ssql = Ssql & vbCrLf & " ,category"
        Ssql = Ssql & vbCrLf & " ,Number"
        Ssql = Ssql & vbCrLf & " ,Number1"
        Ssql = Ssql & vbCrLf & " ,BudgetItem"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,BExcl"
        Ssql = Ssql & vbCrLf & " ,CDir "
        Ssql = Ssql & vbCrLf & " ,CFix  "
        Ssql = Ssql & vbCrLf & " , IdQuadro "
        Ssql = Ssql & vbCrLf & " , IdAreaBil "
        Ssql = Ssql & vbCrLf & " , IDBilCee  "
        Ssql = Ssql & vbCrLf & " , IdBilETS   "
        Ssql = Ssql & vbCrLf & " , IdEcon  "
        Ssql = Ssql & vbCrLf & " , IDAreaOng"
        Ssql = Ssql & vbCrLf & " )"

        Ssql = Ssql & vbCrLf & " Select "
        Ssql = Ssql & vbCrLf & "IDGruppo"
        Ssql = Ssql & vbCrLf & " ,IdGruppi"
        Ssql = Ssql & vbCrLf & " ,IdSottogruppi"
        Ssql = Ssql & vbCrLf & " ,Gruppi"
        Ssql = Ssql & vbCrLf & " ,Sottogruppi"
        Ssql = Ssql & vbCrLf & " ,Dettagli"
        Ssql = Ssql & vbCrLf & " ,IDMacro"
        Ssql = Ssql & vbCrLf & " ,category"
        Ssql = Ssql & vbCrLf & " ,Number"
        Ssql = Ssql & vbCrLf & " ,Number1"
        Ssql = Ssql & vbCrLf & " ,BudgetItem"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,BExcl"
        Ssql = Ssql & vbCrLf & " ,CDir "
        Ssql = Ssql & vbCrLf & " ,CFix  "
        Ssql = Ssql & vbCrLf & " , IdQuadro "
        Ssql = Ssql & vbCrLf & " , IdAreaBil "
        Ssql = Ssql & vbCrLf & " , IDBilCee  "
        Ssql = Ssql & vbCrLf & " , IdBilETS   "
        Ssql = Ssql & vbCrLf & " , IdEcon  "
        Ssql = Ssql & vbCrLf & " , IDAreaOng"

        Ssql = Ssql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[gruppicoge]"

        Ssql = Ssql & vbCrLf & " where "
        ' Here the correlation names the target Conti rather than the source table. An unqualified
        ' IDGruppo binds to Conti if Conti has such a column, and otherwise to the outer source
        ' row. In the second case, a group with IDGruppo 5 is copied when some target Conti row
        ' has IDGruppoCoge 5.
        Ssql = Ssql & vbCrLf & " Exists ( Select IDGruppoCoge  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[Conti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IDGruppo = [" & Nome_Database & "].[dbo].[Conti].IDGruppoCoge"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpExport(Ssql)

        Exit Sub
err_Export_Riba:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Copies administrative info rows that belong to projects already in the target Progetti,
    ''' matching Progetti.id against idProgetto.
    ''' </summary>
    Public Sub Export_info_amministrative(ByRef Nome_Database As String, ByRef C_Sede As Double)
        On Error GoTo err_Export_Riba


        Err.Clear()

        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[info_amministrative] ("
        Ssql = Ssql & vbCrLf & "IdInfo"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,Data"
        Ssql = Ssql & vbCrLf & " ,Note"
        Ssql = Ssql & vbCrLf & " ,Montante"
        Ssql = Ssql & vbCrLf & " ,Progressivo"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & " IdInfo"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,Data"
        Ssql = Ssql & vbCrLf & " ,Note"
        Ssql = Ssql & vbCrLf & " ,Montante"
        Ssql = Ssql & vbCrLf & " ,Progressivo"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"

        Ssql = Ssql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[info_amministrative]"

        Ssql = Ssql & vbCrLf & " where "
        ' An info row with IdProgetto 12 is copied only if the target Progetti has id 12. A row
        ' whose IdProgetto is NULL never matches, because a comparison with NULL is never true.
        Ssql = Ssql & vbCrLf & " Exists ( select id  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[Progetti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " id = [" & ApriDbSede.Nome_Db & "].[dbo].[info_amministrative].idProgetto"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpExport(Ssql)

        Exit Sub
err_Export_Riba:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Copies note description rows whose IdNota already exists in the target NotaIntestazione. If
    ''' Export_NotaIntestazione has not run first, nothing is copied.
    ''' </summary>
    Public Sub Export_NotaDescrizone(ByRef Nome_Database As String, ByRef C_Sede As Double)
        On Error GoTo err_Export_Riba


        Err.Clear()

        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[NotaDescrizone] ("
        Ssql = Ssql & vbCrLf & "IdNota"
        Ssql = Ssql & vbCrLf & " ,descrizione"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdNota"
        Ssql = Ssql & vbCrLf & " ,descrizione"

        Ssql = Ssql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[NotaDescrizone]"

        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " Exists ( select IdNota  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[NotaIntestazione]"
        Ssql = Ssql & vbCrLf & " where "
        ' A description with IdNota 4 is copied once, even if the target holds several header rows
        ' with IdNota 4.
        Ssql = Ssql & vbCrLf & " IdNota = [" & ApriDbSede.Nome_Db & "].[dbo].[NotaDescrizone].IdNota"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpExport(Ssql)

        Exit Sub
err_Export_Riba:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Tries to add the TrattamentoIva column, then copies note detail rows whose IdNota exists in
    ''' the target NotaIntestazione.
    ''' </summary>
    Public Sub Export_NotaDettaglio(ByRef Nome_Database As String, ByRef C_Sede As Double)

        ' Resume Next makes the ALTER best-effort: if the column already exists, SQL Server raises
        ' an error that is skipped without a message.
        On Error Resume Next
        ' The table name is unqualified, so the column is added in whatever database cn is
        ' currently using. Nothing in this code ties that database to Nome_Database or to
        ' ApriDbSede.Nome_Db.
        sql = "alter table NotaDettaglio ADD"
        sql = sql & vbCrLf & " TrattamentoIva nvarchar(5) NULL"
        cn.Execute(sql)


        ' The handler is armed only after the ALTER, so the ALTER's expected failure never reaches
        ' the message box.
        On Error GoTo err_Export_Riba


        ' Clears any error the ALTER left behind, so Err holds nothing stale when the copy starts.
        Err.Clear()

        Ssql = ""

        ' TrattamentoIva appears in both lists, so the copy succeeds only when that column exists
        ' in both the source and the target table.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[NotaDettaglio] ("
        Ssql = Ssql & vbCrLf & "IdNota"
        Ssql = Ssql & vbCrLf & " ,PrezzoUnitario"
        Ssql = Ssql & vbCrLf & " ,AliquotaIva"
        Ssql = Ssql & vbCrLf & " ,TraIva"
        Ssql = Ssql & vbCrLf & " ,idProgetto"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,IdConto"
        Ssql = Ssql & vbCrLf & " ,QuotaDeduzione"
        Ssql = Ssql & vbCrLf & " ,TassoCambio"
        Ssql = Ssql & vbCrLf & " ,IdNotaDettaglio"
        Ssql = Ssql & vbCrLf & " ,TrattamentoIva"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdNota"
        Ssql = Ssql & vbCrLf & " ,PrezzoUnitario"
        Ssql = Ssql & vbCrLf & " ,AliquotaIva"
        Ssql = Ssql & vbCrLf & " ,TraIva"
        Ssql = Ssql & vbCrLf & " ,idProgetto"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,IdConto"
        Ssql = Ssql & vbCrLf & " ,QuotaDeduzione"
        Ssql = Ssql & vbCrLf & " ,TassoCambio"
        Ssql = Ssql & vbCrLf & " ,IdNotaDettaglio"
        Ssql = Ssql & vbCrLf & " ,TrattamentoIva"

        Ssql = Ssql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[NotaDettaglio]"

        Ssql = Ssql & vbCrLf & " where "
        ' Details are filtered through the target headers, the same way as Export_NotaDescrizone,
        ' so headers must be exported first.
        Ssql = Ssql & vbCrLf & " Exists ( select IdNota  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[NotaIntestazione]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IdNota = [" & ApriDbSede.Nome_Db & "].[dbo].[NotaDettaglio].IdNota"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpExport(Ssql)

        Exit Sub
err_Export_Riba:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Copies note headers whose IDContatto exists in the target Contatti. Export_NotaDescrizone
    ''' and Export_NotaDettaglio later filter on the headers this method writes.
    ''' </summary>
    Public Sub Export_NotaIntestazione(ByRef Nome_Database As String, ByRef C_Sede As Double)
        On Error GoTo err_Export_Riba


        Err.Clear()

        Ssql = ""

        ' Each list holds 40 columns, including names with accented letters, and the two lists
        ' must stay in matching order.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[NotaIntestazione] ("
        Ssql = Ssql & vbCrLf & "IdNota"
        Ssql = Ssql & vbCrLf & " ,IdContatto"
        Ssql = Ssql & vbCrLf & " ,NomeSocietà"
        Ssql = Ssql & vbCrLf & " ,Indirizzo"
        Ssql = Ssql & vbCrLf & " ,Città"
        Ssql = Ssql & vbCrLf & " ,StatoOProvincia"
        Ssql = Ssql & vbCrLf & " ,CAP"
        Ssql = Ssql & vbCrLf & " ,IdStato"
        Ssql = Ssql & vbCrLf & " ,NomeSocietàSpedizione"
        Ssql = Ssql & vbCrLf & " ,IndirizzoSpedizione"
        Ssql = Ssql & vbCrLf & " ,CittàSpedizione"
        Ssql = Ssql & vbCrLf & " ,StatoOProvinciaSpedizione"
        Ssql = Ssql & vbCrLf & " ,CAPSpedizione"
        Ssql = Ssql & vbCrLf & " ,IdStatoSpedizione"
        Ssql = Ssql & vbCrLf & " ,NomeSocietàAmministrazione"
        Ssql = Ssql & vbCrLf & " ,IndirizzoAmministrazione"
        Ssql = Ssql & vbCrLf & " ,CittàAmministrazione"
        Ssql = Ssql & vbCrLf & " ,StatoOProvinciaAmministrazione"
        Ssql = Ssql & vbCrLf & " ,CAPAmministrazione"
        Ssql = Ssql & vbCrLf & " ,IdStatoAmministrazione"
        Ssql = Ssql & vbCrLf & " ,Ref_Nr"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
        Ssql = Ssql & vbCrLf & " ,DataTransazione"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,ImportoNota"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,idprogettorendiconto"
        Ssql = Ssql & vbCrLf & " ,idgruppo"
        Ssql = Ssql & vbCrLf & " ,SezIva"
        Ssql = Ssql & vbCrLf & " ,TipoIva"
        Ssql = Ssql & vbCrLf & " ,NumeroNota"
        Ssql = Ssql & vbCrLf & " ,DataNota"
        Ssql = Ssql & vbCrLf & " ,TraIva"
        Ssql = Ssql & vbCrLf & " ,TassoCambio"
        Ssql = Ssql & vbCrLf & " ,IDPagamento"
        Ssql = Ssql & vbCrLf & " ,IdSedeCompetenza"
        Ssql = Ssql & vbCrLf & " ,IdBanca"
        Ssql = Ssql & vbCrLf & " ,IdAttivita"
        Ssql = Ssql & vbCrLf & " ,IdOrdine"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdNota"
        Ssql = Ssql & vbCrLf & " ,IdContatto"
        Ssql = Ssql & vbCrLf & " ,NomeSocietà"
        Ssql = Ssql & vbCrLf & " ,Indirizzo"
        Ssql = Ssql & vbCrLf & " ,Città"
        Ssql = Ssql & vbCrLf & " ,StatoOProvincia"
        Ssql = Ssql & vbCrLf & " ,CAP"
        Ssql = Ssql & vbCrLf & " ,IdStato"
        Ssql = Ssql & vbCrLf & " ,NomeSocietàSpedizione"
        Ssql = Ssql & vbCrLf & " ,IndirizzoSpedizione"
        Ssql = Ssql & vbCrLf & " ,CittàSpedizione"
        Ssql = Ssql & vbCrLf & " ,StatoOProvinciaSpedizione"
        Ssql = Ssql & vbCrLf & " ,CAPSpedizione"
        Ssql = Ssql & vbCrLf & " ,IdStatoSpedizione"
        Ssql = Ssql & vbCrLf & " ,NomeSocietàAmministrazione"
        Ssql = Ssql & vbCrLf & " ,IndirizzoAmministrazione"
        Ssql = Ssql & vbCrLf & " ,CittàAmministrazione"
        Ssql = Ssql & vbCrLf & " ,StatoOProvinciaAmministrazione"
        Ssql = Ssql & vbCrLf & " ,CAPAmministrazione"
        Ssql = Ssql & vbCrLf & " ,IdStatoAmministrazione"
        Ssql = Ssql & vbCrLf & " ,Ref_Nr"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
        Ssql = Ssql & vbCrLf & " ,DataTransazione"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,ImportoNota"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,idprogettorendiconto"
        Ssql = Ssql & vbCrLf & " ,idgruppo"
        Ssql = Ssql & vbCrLf & " ,SezIva"
        Ssql = Ssql & vbCrLf & " ,TipoIva"
        Ssql = Ssql & vbCrLf & " ,NumeroNota"
        Ssql = Ssql & vbCrLf & " ,DataNota"
        Ssql = Ssql & vbCrLf & " ,TraIva"
        Ssql = Ssql & vbCrLf & " ,TassoCambio"
        Ssql = Ssql & vbCrLf & " ,IDPagamento"
        Ssql = Ssql & vbCrLf & " ,IdSedeCompetenza"
        Ssql = Ssql & vbCrLf & " ,IdBanca"
        Ssql = Ssql & vbCrLf & " ,IdAttivita"
        Ssql = Ssql & vbCrLf & " ,IdOrdine"

        Ssql = Ssql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[NotaIntestazione]"

        Ssql = Ssql & vbCrLf & " where "
        ' A header with IDContatto 3 is copied when the target Contatti has 3. A header whose
        ' IDContatto is NULL is never copied.
        Ssql = Ssql & vbCrLf & " Exists ( select IDContatto  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[Contatti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IDContatto = [" & ApriDbSede.Nome_Db & "].[dbo].[NotaIntestazione].IDContatto"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpExport(Ssql)

        Exit Sub
err_Export_Riba:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Copies debit notes whose transaction is already recorded in the target Partitadoppia,
    ''' matching the transaction number together with the site.
    ''' </summary>
    Public Sub Export_NoteDiDebito(ByRef Nome_Database As String, ByRef C_Sede As Double)
        On Error GoTo err_Export_Riba


        Err.Clear()

        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[NoteDiDebito] ("
        Ssql = Ssql & vbCrLf & "IDNota"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,IDContoCp"
        Ssql = Ssql & vbCrLf & " ,DataTransazione"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
        Ssql = Ssql & vbCrLf & " ,IDSede"
        Ssql = Ssql & vbCrLf & " ,DataNotaDebito"
        Ssql = Ssql & vbCrLf & " ,QuotaForfait"
        Ssql = Ssql & vbCrLf & " ,EuroImponibile"
        Ssql = Ssql & vbCrLf & " ,EuroDepositi"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,Seleziona"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,IdNumeroTransazioneRegistrato"
        Ssql = Ssql & vbCrLf & " ,IdSedeRegistrato"
        Ssql = Ssql & vbCrLf & " ,idValuta"
        Ssql = Ssql & vbCrLf & " ,IdSedeAmm"
        Ssql = Ssql & vbCrLf & " ,idgruppo"
        Ssql = Ssql & vbCrLf & " ,IdProgettoAdmin"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IDNota"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,IDContoCp"
        Ssql = Ssql & vbCrLf & " ,DataTransazione"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
        Ssql = Ssql & vbCrLf & " ,IDSede"
        Ssql = Ssql & vbCrLf & " ,DataNotaDebito"
        Ssql = Ssql & vbCrLf & " ,QuotaForfait"
        Ssql = Ssql & vbCrLf & " ,EuroImponibile"
        Ssql = Ssql & vbCrLf & " ,EuroDepositi"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,Seleziona"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,IdNumeroTransazioneRegistrato"
        Ssql = Ssql & vbCrLf & " ,IdSedeRegistrato"
        Ssql = Ssql & vbCrLf & " ,idValuta"
        Ssql = Ssql & vbCrLf & " ,IdSedeAmm"
        Ssql = Ssql & vbCrLf & " ,idgruppo"
        Ssql = Ssql & vbCrLf & " ,IdProgettoAdmin"

        Ssql = Ssql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[NoteDiDebito]"

        Ssql = Ssql & vbCrLf & " where "
        ' A note with NumeroTransazione 10 and IdSede 2 is copied only if some target
        ' Partitadoppia row has 10 and 2. A Partitadoppia row with 10 and site 3 does not qualify.
        Ssql = Ssql & vbCrLf & "  EXISTS"
        Ssql = Ssql & vbCrLf & "   (SELECT     pp.NumeroTransazione"
        ' The alias pp keeps the subquery's columns apart from the outer source table, which is
        ' referred to by its three-part name.
        Ssql = Ssql & vbCrLf & "       FROM  [" & Nome_Database & "].[dbo].[Partitadoppia] AS pp "
        Ssql = Ssql & vbCrLf & "       WHERE      "
        Ssql = Ssql & vbCrLf & "       (pp.NumeroTransazione = [" & ApriDbSede.Nome_Db & "].[dbo].[NoteDiDebito].NumeroTransazione) "
        Ssql = Ssql & vbCrLf & "       AND (pp.IdSede = [" & ApriDbSede.Nome_Db & "].[dbo].[NoteDiDebito].IdSede) "
        Ssql = Ssql & vbCrLf & " )"

        CreaEseguiSpExport(Ssql)

        Exit Sub
err_Export_Riba:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Tries to add TrattamentoIva, then copies order detail rows. Unlike the other methods, it
    ''' does not check for a related row in the target.
    ''' </summary>
    Public Sub Export_OrdineDettaglio(ByRef Nome_Database As String, ByRef C_Sede As Double)
        ' This is the same best-effort ALTER as in Export_NotaDettaglio: an unqualified table
        ' through cn, with any failure skipped without a message.
        On Error Resume Next
        sql = "alter table OrdineDettaglio ADD"
        sql = sql & vbCrLf & " TrattamentoIva nvarchar(5) NULL"
        cn.Execute(sql)

        ' Arming the handler only now keeps the ALTER's failure out of the message box.
        On Error GoTo err_Export_Riba


        ' Discards an error the ALTER may have left before the copy is built.
        Err.Clear()

        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[OrdineDettaglio] ("
        Ssql = Ssql & vbCrLf & "IdOrdine"
        Ssql = Ssql & vbCrLf & " ,descrizione"
        Ssql = Ssql & vbCrLf & " ,Quantitàordinata"
        Ssql = Ssql & vbCrLf & " ,Quantità"
        Ssql = Ssql & vbCrLf & " ,QuantitàConsegnata"
        Ssql = Ssql & vbCrLf & " ,Prezzo"
        Ssql = Ssql & vbCrLf & " ,AliquotaIva"
        Ssql = Ssql & vbCrLf & " ,TraIva"
        Ssql = Ssql & vbCrLf & " ,QuotaDeduzione"
        Ssql = Ssql & vbCrLf & " ,IdAcquisizione"
        Ssql = Ssql & vbCrLf & " ,ScontoArt"
        Ssql = Ssql & vbCrLf & " ,idarticolo"
        Ssql = Ssql & vbCrLf & " ,unmisura"
        Ssql = Ssql & vbCrLf & " ,TrattamentoIva"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdOrdine"
        Ssql = Ssql & vbCrLf & " ,descrizione"
        Ssql = Ssql & vbCrLf & " ,Quantitàordinata"
        Ssql = Ssql & vbCrLf & " ,Quantità"
        Ssql = Ssql & vbCrLf & " ,QuantitàConsegnata"
        Ssql = Ssql & vbCrLf & " ,Prezzo"
        Ssql = Ssql & vbCrLf & " ,AliquotaIva"
        Ssql = Ssql & vbCrLf & " ,TraIva"
        Ssql = Ssql & vbCrLf & " ,QuotaDeduzione"
        Ssql = Ssql & vbCrLf & " ,IdAcquisizione"
        Ssql = Ssql & vbCrLf & " ,ScontoArt"
        Ssql = Ssql & vbCrLf & " ,idarticolo"
        Ssql = Ssql & vbCrLf & " ,unmisura"
        Ssql = Ssql & vbCrLf & " ,TrattamentoIva"

        Ssql = Ssql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[OrdineDettaglio]"

        ' 1 = 1 is always true, so further conditions can be appended with AND.
        Ssql = Ssql & vbCrLf & " where 1 = 1 "


        ' ExportField, ExportBranch and ExportArea are checked in that order, but each branch
        ' appends only a line break, so the flags do not change which rows are copied.
        If ExportField = True Then


            Ssql = Ssql & vbCrLf & "" & ""


        ElseIf ExportBranch = True Then


            Ssql = Ssql & vbCrLf & "" & ""



        ElseIf ExportArea = True Then


            Ssql = Ssql & vbCrLf & "" & ""



        Else


            Ssql = Ssql & vbCrLf & "" & ""


        End If


        ' Because nothing filters the rows, every source order detail is inserted, and a repeated
        ' run inserts them all again.
        CreaEseguiSpExport(Ssql)

        Exit Sub
err_Export_Riba:
        ' As in the other methods, the failure is only displayed, and execution resumes after the
        ' statement that failed.
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Module
