' Copies rows of the Percipienti, Personale and Previsionale tables from the branch database named
' in Syvabex.ApriDbSede.Nome_Db into the database passed as Nome_Database, addressing both with
' three-part names. Each public Sub resets the shared Ssql string and builds one INSERT INTO
' target SELECT FROM source statement whose two column lists pair up by position. It then hands
' that text to CreaEseguiSpExport. A WHERE EXISTS filter copies a child row only when its parent
' key is already in the target, so order matters. Contatti rows must be in the target before
' Export_PercipientiTesta and Export_Personale, Export_PercipientiTesta must run before the three
' Percipienti child exports, Export_Personale before the two Personale child exports, and Progetti
' rows must be there before Export_Previsionale. Runtime errors are shown in a message box instead
' of being raised to the caller.
Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Math

Module ExpTabelle1_14
    ''' <summary>
    ''' Buffer for the statement being built, shared by every Sub in the module; each Sub clears it
    ''' at the start, so a call never carries text over from the previous export.
    ''' </summary>
    Dim Ssql As String

    ''' <summary>
    ''' Copies detail rows whose IdPercipienti already has a header in the target PercipientiTesta,
    ''' so Export_PercipientiTesta has to run first or these rows are left out.
    ''' </summary>
    Public Sub Export_PercipientiDettaglio(ByRef Nome_Database As String, ByRef C_Sede As Double)
        ' Any runtime error jumps to errHandler, which shows the message and resumes at the
        ' statement after the failing one; after a failure inside CreaEseguiSpExport that is Exit
        ' Sub, so the caller carries on exactly as after a successful copy.
        On Error GoTo errHandler
        ' Starts with an empty Err object, so the handler can only report an error raised by this
        ' export.
        Err.Clear()
        ' Needed because Ssql is module-wide and still holds the statement of whichever export ran
        ' last.
        Ssql = ""

        ' Replace doubles each closing bracket so the name stays inside its brackets: a database
        ' called ab]c is written as [ab]]c]. Every fragment starts with vbCrLf, so the text opens
        ' with an empty line, which SQL Server ignores.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[PercipientiDettaglio] ("
        ' The INSERT list and the SELECT list below are matched by position, not by name, so a
        ' column added, removed or moved here must change the same way in the SELECT list, or
        ' values land in the wrong columns or the statement fails.
        Ssql = Ssql & vbCrLf & "IdPercipienti"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,PercentualeProgetto"
        Ssql = Ssql & vbCrLf & " ,ImportoDepositi"
        Ssql = Ssql & vbCrLf & " ,ImportoPrelievi"
        Ssql = Ssql & vbCrLf & " ,EuroDepositi"
        Ssql = Ssql & vbCrLf & " ,EuroPrelievi"
        Ssql = Ssql & vbCrLf & " ,AliquotaIrpef"
        Ssql = Ssql & vbCrLf & " ,ImpIva"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,Ref_Nr"
        Ssql = Ssql & vbCrLf & " ,DataReport"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,IDConto1"
        Ssql = Ssql & vbCrLf & " ,IdProgettoAdmin"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdPercipienti"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,PercentualeProgetto"
        Ssql = Ssql & vbCrLf & " ,ImportoDepositi"
        Ssql = Ssql & vbCrLf & " ,ImportoPrelievi"
        Ssql = Ssql & vbCrLf & " ,EuroDepositi"
        Ssql = Ssql & vbCrLf & " ,EuroPrelievi"
        Ssql = Ssql & vbCrLf & " ,AliquotaIrpef"
        Ssql = Ssql & vbCrLf & " ,ImpIva"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,Ref_Nr"
        Ssql = Ssql & vbCrLf & " ,DataReport"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,IDConto1"
        Ssql = Ssql & vbCrLf & " ,IdProgettoAdmin"
        ' The source is whatever database name ApriDbSede.Nome_Db holds when this Sub runs, while
        ' the target is always the Nome_Database argument.
        Ssql = Ssql & vbCrLf & " from [" & Replace(Syvabex.ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[PercipientiDettaglio]"
        Ssql = Ssql & vbCrLf & " where "
        ' Correlated check: inside the subquery the unqualified IdPercipienti resolves to the
        ' target PercipientiTesta, and the fully qualified name on the right points at the outer
        ' source row, so each branch row is tested against the target header table.
        Ssql = Ssql & vbCrLf & " Exists ( select IdPercipienti  "
        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[PercipientiTesta]"
        Ssql = Ssql & vbCrLf & " where "
        ' Rows with no matching header are skipped without any message, and a row whose
        ' IdPercipienti is null never matches, because NULL = value is not true.
        Ssql = Ssql & vbCrLf & " IdPercipienti = [" & Replace(Syvabex.ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[PercipientiDettaglio].IdPercipienti"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpExport(Ssql)

        Exit Sub
errHandler:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Same pattern as Export_PercipientiDettaglio, applied to PercipientiIrpef: a row is copied
    ''' only when its idPercipienti is already a header in the target.
    ''' </summary>
    Public Sub Export_PercipientiIrpef(ByRef Nome_Database As String, ByRef C_Sede As Double)
        On Error GoTo errHandler
        Err.Clear()
        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[PercipientiIrpef] ("
        Ssql = Ssql & vbCrLf & "idPercipienti"
        Ssql = Ssql & vbCrLf & " ,idConto"
        Ssql = Ssql & vbCrLf & " ,ImportoDare"
        Ssql = Ssql & vbCrLf & " ,ImportoAvere"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
        Ssql = Ssql & vbCrLf & " ,idSede"
        Ssql = Ssql & vbCrLf & " ,ComodoautonumberSede"
        Ssql = Ssql & vbCrLf & " ,IdSedeLocale"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "idPercipienti"
        Ssql = Ssql & vbCrLf & " ,idConto"
        Ssql = Ssql & vbCrLf & " ,ImportoDare"
        Ssql = Ssql & vbCrLf & " ,ImportoAvere"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
        Ssql = Ssql & vbCrLf & " ,idSede"
        Ssql = Ssql & vbCrLf & " ,ComodoautonumberSede"
        Ssql = Ssql & vbCrLf & " ,IdSedeLocale"
        Ssql = Ssql & vbCrLf & " from [" & Replace(Syvabex.ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[PercipientiIrpef]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " Exists ( select IdPercipienti  "
        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[PercipientiTesta]"
        Ssql = Ssql & vbCrLf & " where "
        ' Only the parent is checked. Nothing in the filter excludes rows already present in the
        ' target PercipientiIrpef, so a second call tries to insert the same rows again.
        Ssql = Ssql & vbCrLf & " IdPercipienti = [" & Replace(Syvabex.ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[PercipientiIrpef].IdPercipienti"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpExport(Ssql)

        Exit Sub
errHandler:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Copies header rows. Their parent is the target Contatti table, not another Percipienti
    ''' table, which is why this export sits between the contacts and the three Percipienti child
    ''' exports.
    ''' </summary>
    Public Sub Export_PercipientiTesta(ByRef Nome_Database As String, ByRef C_Sede As Double)
        On Error GoTo errHandler
        Err.Clear()
        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[PercipientiTesta] ("
        Ssql = Ssql & vbCrLf & "IDContatto"
        Ssql = Ssql & vbCrLf & " ,Debito_Credito"
        Ssql = Ssql & vbCrLf & " ,DataPercipienti"
        Ssql = Ssql & vbCrLf & " ,DataFattura"
        Ssql = Ssql & vbCrLf & " ,NumeroFattura"
        Ssql = Ssql & vbCrLf & " ,DataPagamento"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
        Ssql = Ssql & vbCrLf & " ,InpsDipendente"
        Ssql = Ssql & vbCrLf & " ,InailDipendente"
        Ssql = Ssql & vbCrLf & " ,InpsDatore"
        Ssql = Ssql & vbCrLf & " ,InailDatore"
        Ssql = Ssql & vbCrLf & " ,DetrazioneIrpef"
        Ssql = Ssql & vbCrLf & " ,ConguaglioIrpef"
        Ssql = Ssql & vbCrLf & " ,Debito_CreditoConguaglio"
        Ssql = Ssql & vbCrLf & " ,IrpefLorda"
        Ssql = Ssql & vbCrLf & " ,AltreTrattenute"
        Ssql = Ssql & vbCrLf & " ,Acconti"
        ' IdPercipienti is copied as it stands, so the target header carries the branch value; the
        ' detail, Irpef and payment exports compare their own IdPercipienti against exactly this
        ' value.
        Ssql = Ssql & vbCrLf & " ,IdPercipienti"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,DataReport"
        Ssql = Ssql & vbCrLf & " ,AccontiPagamenti"
        Ssql = Ssql & vbCrLf & " ,Donazione"
        Ssql = Ssql & vbCrLf & " ,NettoInPercipienti"
        Ssql = Ssql & vbCrLf & " ,IrpefNetta"
        Ssql = Ssql & vbCrLf & " ,AddRegionale"
        Ssql = Ssql & vbCrLf & " ,AddComunale"
        Ssql = Ssql & vbCrLf & " ,ArrPrecedente"
        Ssql = Ssql & vbCrLf & " ,ArrAttuale"
        Ssql = Ssql & vbCrLf & " ,ImportoIva"
        Ssql = Ssql & vbCrLf & " ,IdSedeAmm"
        Ssql = Ssql & vbCrLf & " ,Oneri0"
        Ssql = Ssql & vbCrLf & " ,Oneri1"
        Ssql = Ssql & vbCrLf & " ,Oneri2"
        Ssql = Ssql & vbCrLf & " ,Oneri3"
        Ssql = Ssql & vbCrLf & " ,Oneri4"
        Ssql = Ssql & vbCrLf & " ,OneriOng0"
        Ssql = Ssql & vbCrLf & " ,OneriOng1"
        Ssql = Ssql & vbCrLf & " ,OneriOng2"
        Ssql = Ssql & vbCrLf & " ,OneriOng3"
        Ssql = Ssql & vbCrLf & " ,OneriOng4"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IDContatto"
        Ssql = Ssql & vbCrLf & " ,Debito_Credito"
        Ssql = Ssql & vbCrLf & " ,DataPercipienti"
        Ssql = Ssql & vbCrLf & " ,DataFattura"
        Ssql = Ssql & vbCrLf & " ,NumeroFattura"
        Ssql = Ssql & vbCrLf & " ,DataPagamento"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
        Ssql = Ssql & vbCrLf & " ,InpsDipendente"
        Ssql = Ssql & vbCrLf & " ,InailDipendente"
        Ssql = Ssql & vbCrLf & " ,InpsDatore"
        Ssql = Ssql & vbCrLf & " ,InailDatore"
        Ssql = Ssql & vbCrLf & " ,DetrazioneIrpef"
        Ssql = Ssql & vbCrLf & " ,ConguaglioIrpef"
        Ssql = Ssql & vbCrLf & " ,Debito_CreditoConguaglio"
        Ssql = Ssql & vbCrLf & " ,IrpefLorda"
        Ssql = Ssql & vbCrLf & " ,AltreTrattenute"
        Ssql = Ssql & vbCrLf & " ,Acconti"
        Ssql = Ssql & vbCrLf & " ,IdPercipienti"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,DataReport"
        Ssql = Ssql & vbCrLf & " ,AccontiPagamenti"
        Ssql = Ssql & vbCrLf & " ,Donazione"
        Ssql = Ssql & vbCrLf & " ,NettoInPercipienti"
        Ssql = Ssql & vbCrLf & " ,IrpefNetta"
        Ssql = Ssql & vbCrLf & " ,AddRegionale"
        Ssql = Ssql & vbCrLf & " ,AddComunale"
        Ssql = Ssql & vbCrLf & " ,ArrPrecedente"
        Ssql = Ssql & vbCrLf & " ,ArrAttuale"
        Ssql = Ssql & vbCrLf & " ,ImportoIva"
        Ssql = Ssql & vbCrLf & " ,IdSedeAmm"
        Ssql = Ssql & vbCrLf & " ,Oneri0"
        Ssql = Ssql & vbCrLf & " ,Oneri1"
        Ssql = Ssql & vbCrLf & " ,Oneri2"
        Ssql = Ssql & vbCrLf & " ,Oneri3"
        Ssql = Ssql & vbCrLf & " ,Oneri4"
        Ssql = Ssql & vbCrLf & " ,OneriOng0"
        Ssql = Ssql & vbCrLf & " ,OneriOng1"
        Ssql = Ssql & vbCrLf & " ,OneriOng2"
        Ssql = Ssql & vbCrLf & " ,OneriOng3"
        Ssql = Ssql & vbCrLf & " ,OneriOng4"
        Ssql = Ssql & vbCrLf & " from [" & Replace(Syvabex.ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[PercipientiTesta]"
        Ssql = Ssql & vbCrLf & " where "
        ' The parent here is Contatti, matched on IDContatto. A header whose contact is missing
        ' from the target is skipped, and after it, so are its detail, Irpef and payment rows.
        Ssql = Ssql & vbCrLf & " Exists ( select IDContatto  "
        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[Contatti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IDContatto = [" & Replace(Syvabex.ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[PercipientiTesta].IDContatto"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpExport(Ssql)

        Exit Sub
errHandler:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Copies payment rows of a header. It uses the same parent rule as the other Percipienti
    ''' children, so it only finds rows whose header Export_PercipientiTesta has already copied.
    ''' </summary>
    Public Sub Export_PercipientiTestaPagamento(ByRef Nome_Database As String, ByRef C_Sede As Double)
        On Error GoTo errHandler
        Err.Clear()
        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[PercipientiTestaPagamento] ("
        Ssql = Ssql & vbCrLf & "IdPercipienti"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,IDgruppo"
        Ssql = Ssql & vbCrLf & " ,ImportoPrelievi"
        Ssql = Ssql & vbCrLf & " ,EuroPrelievi"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,Ref_Nr"
        Ssql = Ssql & vbCrLf & " ,DataReport"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,numerotransazione"
        Ssql = Ssql & vbCrLf & " ,Idsede"
        Ssql = Ssql & vbCrLf & " ,idValuta"
        Ssql = Ssql & vbCrLf & " ,idprogettorendiconto"
        Ssql = Ssql & vbCrLf & " ,Datapagamento"
        Ssql = Ssql & vbCrLf & " ,IdSedeAmm"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdPercipienti"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,IDgruppo"
        Ssql = Ssql & vbCrLf & " ,ImportoPrelievi"
        Ssql = Ssql & vbCrLf & " ,EuroPrelievi"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,Ref_Nr"
        Ssql = Ssql & vbCrLf & " ,DataReport"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,numerotransazione"
        Ssql = Ssql & vbCrLf & " ,Idsede"
        Ssql = Ssql & vbCrLf & " ,idValuta"
        Ssql = Ssql & vbCrLf & " ,idprogettorendiconto"
        Ssql = Ssql & vbCrLf & " ,Datapagamento"
        Ssql = Ssql & vbCrLf & " ,IdSedeAmm"
        Ssql = Ssql & vbCrLf & " from [" & Replace(Syvabex.ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[PercipientiTestaPagamento]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " Exists ( select IdPercipienti  "
        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[PercipientiTesta]"
        Ssql = Ssql & vbCrLf & " where "
        ' Example: a branch payment row with IdPercipienti 42 is inserted only if the target
        ' PercipientiTesta already holds a row with IdPercipienti 42.
        Ssql = Ssql & vbCrLf & " IdPercipienti = [" & Replace(Syvabex.ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[PercipientiTestaPagamento].IdPercipienti"
        Ssql = Ssql & vbCrLf & ")"


        CreaEseguiSpExport(Ssql)

        Exit Sub
errHandler:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Copies staff rows whose contact is already in the target Contatti. Unlike the other exports,
    ''' the INSERT is wrapped between the F_Accendi and F_Spegni texts, and all three go to
    ''' CreaEseguiSpExport in one call.
    ''' </summary>
    Public Sub Export_Personale(ByRef Nome_Database As String, ByRef C_Sede As Double)
        ' AND NOTA: tutto quello che c'è dopo il controllo di ESISTENZA tra parentesi 
        ' questa è la ragione per cui se ne fai uno uguale all'altro devi cambiare
        ' perchè deve prevedere campi legati ad un IDENTITY, quello autonumber
        ' di conseguenza non deve essere elencato e filtrato sempre il padre "If Esistente"
        ' (qui idPersona è elencato, tra F_Accendi e F_Spegni che attivano IDENTITY_INSERT)
        On Error GoTo errHandler
        Err.Clear()
        ' Cleared before F_Accendi's text is added, so the batch starts with that setting and not
        ' with the previous export's statement.
        Ssql = ""


' idPersona, the target's IDENTITY column, is copied with IDENTITY_INSERT on, so each copied row
' keeps its branch idPersona and the advance and detail exports, which copy Idpersona as it is, find
' their person in the target Personale.
Ssql = Ssql & vbCrLf & F_Accendi(Nome_Database, "Personale")
' Every column here is bracketed, unlike the other exports; the positional pairing with the SELECT
' list still applies across all of these columns.
Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[Personale] ("
Ssql = Ssql & vbCrLf & " [idProgetto]"
Ssql = Ssql & vbCrLf & " ,[Tipo1]"
Ssql = Ssql & vbCrLf & " ,[Cognome]"
Ssql = Ssql & vbCrLf & " ,[Nome]"
Ssql = Ssql & vbCrLf & " ,[IdFunzione]"
Ssql = Ssql & vbCrLf & " ,[Salario]"
Ssql = Ssql & vbCrLf & " ,[DataContratto]"
Ssql = Ssql & vbCrLf & " ,[DurataContratto]"
Ssql = Ssql & vbCrLf & " ,[DataFunzione]"
Ssql = Ssql & vbCrLf & " ,[IdTipoContributo]"
Ssql = Ssql & vbCrLf & " ,[ComodoAutoNumberSede]"
Ssql = Ssql & vbCrLf & " ,[idSedeLocale]"
Ssql = Ssql & vbCrLf & " ,[idContatto]"
Ssql = Ssql & vbCrLf & " ,[Datastart]"
Ssql = Ssql & vbCrLf & " ,[DataFine]"
Ssql = Ssql & vbCrLf & " ,[Anno]"
Ssql = Ssql & vbCrLf & " ,[SalarioPagato]"
Ssql = Ssql & vbCrLf & " ,[Diaria]"
Ssql = Ssql & vbCrLf & " ,[Giorni]"
Ssql = Ssql & vbCrLf & " ,[DiariaMax]"
Ssql = Ssql & vbCrLf & " ,[ImportoNetto]"
Ssql = Ssql & vbCrLf & " ,[DataProrogata]"
Ssql = Ssql & vbCrLf & " ,[CessateFunzioni]"
Ssql = Ssql & vbCrLf & " ,[Donazione]"
Ssql = Ssql & vbCrLf & " ,[ContrMae]"
Ssql = Ssql & vbCrLf & " ,[Annullamento]"
Ssql = Ssql & vbCrLf & " ,[idTipoContatto]"
Ssql = Ssql & vbCrLf & " ,[idValuta]"
Ssql = Ssql & vbCrLf & " ,[idConto]"
Ssql = Ssql & vbCrLf & " ,[Assicurazione]"
Ssql = Ssql & vbCrLf & " ,[tasso]"
Ssql = Ssql & vbCrLf & " ,[idsede]"
Ssql = Ssql & vbCrLf & " ,[Importo]"
Ssql = Ssql & vbCrLf & " ,[Precedente]"
Ssql = Ssql & vbCrLf & " ,[Mese1]"
Ssql = Ssql & vbCrLf & " ,[Mese2]"
Ssql = Ssql & vbCrLf & " ,[Mese3]"
Ssql = Ssql & vbCrLf & " ,[Mese4]"
Ssql = Ssql & vbCrLf & " ,[Mese5]"
Ssql = Ssql & vbCrLf & " ,[Mese6]"
Ssql = Ssql & vbCrLf & " ,[Mese7]"
Ssql = Ssql & vbCrLf & " ,[Mese8]"
Ssql = Ssql & vbCrLf & " ,[Mese9]"
Ssql = Ssql & vbCrLf & " ,[Mese10]"
Ssql = Ssql & vbCrLf & " ,[Mese11]"
Ssql = Ssql & vbCrLf & " ,[Mese12]"
Ssql = Ssql & vbCrLf & " ,[Successivo]"
Ssql = Ssql & vbCrLf & " ,[Spese1]"
Ssql = Ssql & vbCrLf & " ,[Spese2]"
Ssql = Ssql & vbCrLf & " ,[Spese3]"
Ssql = Ssql & vbCrLf & " ,[Spese4]"
Ssql = Ssql & vbCrLf & " ,[Spese5]"
Ssql = Ssql & vbCrLf & " ,[Spese6]"
Ssql = Ssql & vbCrLf & " ,[Spese7]"
Ssql = Ssql & vbCrLf & " ,[Spese8]"
Ssql = Ssql & vbCrLf & " ,[Spese9]"
Ssql = Ssql & vbCrLf & " ,[Spese10]"
Ssql = Ssql & vbCrLf & " ,[Spese11]"
Ssql = Ssql & vbCrLf & " ,[Spese12]"
Ssql = Ssql & vbCrLf & " ,[SpeseP]"
Ssql = Ssql & vbCrLf & " ,[SpeseD]"
' idPersona comes last in both lists. Dropping it from one list would break the pairing, and
' dropping it from both would leave the target to choose its own values, so the advance and detail
' exports would no longer match their person.
Ssql = Ssql & vbCrLf & " ,[idPersona]"
Ssql = Ssql & vbCrLf & " )"
Ssql = Ssql & vbCrLf & " SELECT "
Ssql = Ssql & vbCrLf & " [idProgetto]"
Ssql = Ssql & vbCrLf & " ,[Tipo1]"
Ssql = Ssql & vbCrLf & " ,[Cognome]"
Ssql = Ssql & vbCrLf & " ,[Nome]"
Ssql = Ssql & vbCrLf & " ,[IdFunzione]"
Ssql = Ssql & vbCrLf & " ,[Salario]"
Ssql = Ssql & vbCrLf & " ,[DataContratto]"
Ssql = Ssql & vbCrLf & " ,[DurataContratto]"
Ssql = Ssql & vbCrLf & " ,[DataFunzione]"
Ssql = Ssql & vbCrLf & " ,[IdTipoContributo]"
Ssql = Ssql & vbCrLf & " ,[ComodoAutoNumberSede]"
Ssql = Ssql & vbCrLf & " ,[idSedeLocale]"
Ssql = Ssql & vbCrLf & " ,[idContatto]"
Ssql = Ssql & vbCrLf & " ,[Datastart]"
Ssql = Ssql & vbCrLf & " ,[DataFine]"
Ssql = Ssql & vbCrLf & " ,[Anno]"
Ssql = Ssql & vbCrLf & " ,[SalarioPagato]"
Ssql = Ssql & vbCrLf & " ,[Diaria]"
Ssql = Ssql & vbCrLf & " ,[Giorni]"
Ssql = Ssql & vbCrLf & " ,[DiariaMax]"
Ssql = Ssql & vbCrLf & " ,[ImportoNetto]"
Ssql = Ssql & vbCrLf & " ,[DataProrogata]"
Ssql = Ssql & vbCrLf & " ,[CessateFunzioni]"
Ssql = Ssql & vbCrLf & " ,[Donazione]"
Ssql = Ssql & vbCrLf & " ,[ContrMae]"
Ssql = Ssql & vbCrLf & " ,[Annullamento]"
Ssql = Ssql & vbCrLf & " ,[idTipoContatto]"
Ssql = Ssql & vbCrLf & " ,[idValuta]"
Ssql = Ssql & vbCrLf & " ,[idConto]"
Ssql = Ssql & vbCrLf & " ,[Assicurazione]"
Ssql = Ssql & vbCrLf & " ,[tasso]"
Ssql = Ssql & vbCrLf & " ,[idsede]"
Ssql = Ssql & vbCrLf & " ,[Importo]"
Ssql = Ssql & vbCrLf & " ,[Precedente]"
Ssql = Ssql & vbCrLf & " ,[Mese1]"
Ssql = Ssql & vbCrLf & " ,[Mese2]"
Ssql = Ssql & vbCrLf & " ,[Mese3]"
Ssql = Ssql & vbCrLf & " ,[Mese4]"
Ssql = Ssql & vbCrLf & " ,[Mese5]"
Ssql = Ssql & vbCrLf & " ,[Mese6]"
Ssql = Ssql & vbCrLf & " ,[Mese7]"
Ssql = Ssql & vbCrLf & " ,[Mese8]"
Ssql = Ssql & vbCrLf & " ,[Mese9]"
Ssql = Ssql & vbCrLf & " ,[Mese10]"
Ssql = Ssql & vbCrLf & " ,[Mese11]"
Ssql = Ssql & vbCrLf & " ,[Mese12]"
Ssql = Ssql & vbCrLf & " ,[Successivo]"
Ssql = Ssql & vbCrLf & " ,[Spese1]"
Ssql = Ssql & vbCrLf & " ,[Spese2]"
Ssql = Ssql & vbCrLf & " ,[Spese3]"
Ssql = Ssql & vbCrLf & " ,[Spese4]"
Ssql = Ssql & vbCrLf & " ,[Spese5]"
Ssql = Ssql & vbCrLf & " ,[Spese6]"
Ssql = Ssql & vbCrLf & " ,[Spese7]"
Ssql = Ssql & vbCrLf & " ,[Spese8]"
Ssql = Ssql & vbCrLf & " ,[Spese9]"
Ssql = Ssql & vbCrLf & " ,[Spese10]"
Ssql = Ssql & vbCrLf & " ,[Spese11]"
Ssql = Ssql & vbCrLf & " ,[Spese12]"
Ssql = Ssql & vbCrLf & " ,[SpeseP]"
Ssql = Ssql & vbCrLf & " ,[SpeseD]"
Ssql = Ssql & vbCrLf & " ,[idPersona]"
Ssql = Ssql & vbCrLf & " from [" & Replace(Syvabex.ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[Personale]"
Ssql = Ssql & vbCrLf & " where "
' Same correlated pattern keyed on IDContatto. A person whose contact is not in the target is not
' copied, and then that person's advances and details are skipped as well.
Ssql = Ssql & vbCrLf & " Exists ( select IDContatto  "
Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[Contatti]"
Ssql = Ssql & vbCrLf & " where "
Ssql = Ssql & vbCrLf & " IDContatto = [" & Replace(Syvabex.ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[Personale].IDContatto"
Ssql = Ssql & vbCrLf & ")"
' Appended after the EXISTS subquery closes, so it follows the INSERT in the same batch; putting
' it earlier would run the insert without the setting F_Accendi made.
Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "Personale")


        ' One call sends the setting, the insert and the reset together, so they run in the order
        ' they were concatenated.
        CreaEseguiSpExport(Ssql)

        Exit Sub
errHandler:
        MsgBox(Err.Description)
        Resume Next
    End Sub


    ''' <summary>
    ''' Copies advance rows for persons already in the target Personale, so Export_Personale has to
    ''' run before this.
    ''' </summary>
    Public Sub Export_PersonaleAcconti(ByRef Nome_Database As String, ByRef C_Sede As Double)
        On Error GoTo errHandler
        Err.Clear()
        Ssql = ""


        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[PersonaleAcconti] ("
        Ssql = Ssql & vbCrLf & "Idpersona"
        Ssql = Ssql & vbCrLf & " ,Anticipi"
        Ssql = Ssql & vbCrLf & " ,SpesePersonali"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,Dataregistrazione"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "Idpersona"
        Ssql = Ssql & vbCrLf & " ,Anticipi"
        Ssql = Ssql & vbCrLf & " ,SpesePersonali"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,Dataregistrazione"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " from [" & Replace(Syvabex.ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[PersonaleAcconti]"
        Ssql = Ssql & vbCrLf & " where "
        ' The subquery's unqualified Idpersona resolves to the target Personale, the innermost
        ' table in scope.
        Ssql = Ssql & vbCrLf & " Exists ( select Idpersona  "
        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[Personale]"
        Ssql = Ssql & vbCrLf & " where "
        ' The right-hand Idpersona is the branch value. Export_Personale copies idPersona as it is,
        ' so it is found in the target Personale when the person was copied.
        Ssql = Ssql & vbCrLf & " Idpersona = [" & Replace(Syvabex.ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[PersonaleAcconti].Idpersona"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpExport(Ssql)

        Exit Sub
errHandler:
        MsgBox(Err.Description)
        Resume Next
    End Sub


    ''' <summary>
    ''' Copies detail rows per person, using the same parent rule as Export_PersonaleAcconti: the
    ''' row's Idpersona must already exist in the target Personale.
    ''' </summary>
    Public Sub Export_Personaledettagli(ByRef Nome_Database As String, ByRef C_Sede As Double)
        On Error GoTo errHandler
        Err.Clear()
        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[Personaledettagli] ("
        Ssql = Ssql & vbCrLf & "Idpersona"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,DataRientro"
        Ssql = Ssql & vbCrLf & " ,DataRipartenza"
        Ssql = Ssql & vbCrLf & " ,Giorni"
        Ssql = Ssql & vbCrLf & " ,Donazione"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,Biglietto"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "Idpersona"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,DataRientro"
        Ssql = Ssql & vbCrLf & " ,DataRipartenza"
        Ssql = Ssql & vbCrLf & " ,Giorni"
        Ssql = Ssql & vbCrLf & " ,Donazione"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,Biglietto"
        Ssql = Ssql & vbCrLf & " from [" & Replace(Syvabex.ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[Personaledettagli]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " Exists ( select Idpersona  "
        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[Personale]"
        Ssql = Ssql & vbCrLf & " where "
        ' Example: a branch detail row with Idpersona 7 is copied only if the target Personale has
        ' a row with Idpersona 7, which is true once Export_Personale has copied that person.
        Ssql = Ssql & vbCrLf & " Idpersona = [" & Replace(Syvabex.ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[Personaledettagli].Idpersona"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpExport(Ssql)

        Exit Sub
errHandler:
        MsgBox(Err.Description)
        Resume Next
    End Sub


    ''' <summary>
    ''' Takes only the target name, with no C_Sede argument. It copies Previsionale rows whose
    ''' project is already in the target Progetti.
    ''' </summary>
    Public Sub Export_Previsionale(ByRef Nome_Database As String)
        On Error GoTo errHandler
        Err.Clear()
        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[Previsionale] ("
        Ssql = Ssql & vbCrLf & "IdProgetto"
        Ssql = Ssql & vbCrLf & " ,StartDate"
        Ssql = Ssql & vbCrLf & " ,EndDate"
        Ssql = Ssql & vbCrLf & " ,IdPagamento"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,Tasso"
        Ssql = Ssql & vbCrLf & " ,Budget"
        Ssql = Ssql & vbCrLf & " ,BudgetEuro"
        Ssql = Ssql & vbCrLf & " ,DataScadenza"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idsedelocale"
        Ssql = Ssql & vbCrLf & " ,idrisorsa"
        Ssql = Ssql & vbCrLf & " ,idsede"
        Ssql = Ssql & vbCrLf & " ,idsedecompetenza"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdProgetto"
        Ssql = Ssql & vbCrLf & " ,StartDate"
        Ssql = Ssql & vbCrLf & " ,EndDate"
        Ssql = Ssql & vbCrLf & " ,IdPagamento"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,Tasso"
        Ssql = Ssql & vbCrLf & " ,Budget"
        Ssql = Ssql & vbCrLf & " ,BudgetEuro"
        Ssql = Ssql & vbCrLf & " ,DataScadenza"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idsedelocale"
        Ssql = Ssql & vbCrLf & " ,idrisorsa"
        Ssql = Ssql & vbCrLf & " ,idsede"
        Ssql = Ssql & vbCrLf & " ,idsedecompetenza"
        ' The source table is again read from the database named in ApriDbSede.Nome_Db.
        Ssql = Ssql & vbCrLf & " from [" & Replace(Syvabex.ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[Previsionale]"
        Ssql = Ssql & vbCrLf & " where "
        ' The key has a different name on each side: the target's Progetti.ID is compared with the
        ' source row's IDProgetto. A row whose IDProgetto is null never matches and is not copied.
        Ssql = Ssql & vbCrLf & " Exists ( select ID  "
        Ssql = Ssql & vbCrLf & " from [" & Replace(Nome_Database, "]", "]]") & "].[dbo].[Progetti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " ID = [" & Replace(Syvabex.ApriDbSede.Nome_Db, "]", "]]") & "].[dbo].[Previsionale].IDProgetto"
        Ssql = Ssql & vbCrLf & ")"

        ' As in the other exports, an error raised here is shown by errHandler and execution then
        ' resumes at Exit Sub.
        CreaEseguiSpExport(Ssql)

        Exit Sub
errHandler:
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Module
