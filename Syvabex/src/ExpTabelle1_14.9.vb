' Copies rows of several project, bank and payroll tables from the database named by
' ApriDbSede.Nome_Db into the same-named dbo tables of the database passed as Nome_Database. Each
' procedure builds one INSERT ... SELECT statement in the shared Ssql string and hands it to
' CreaEseguiSpExport to run. Most procedures copy only rows whose parent key already exists in the
' target table Progetti, Conti, BusteTesta or partitadoppia, so those parent tables must be filled
' first or the child rows are skipped with no error. AreeProgetti, BustePagaLocoLocalCharges and
' BustePagaStd2024 copy every source row. Each procedure traps its own errors, shows the message
' and carries on, so one failing table does not stop the caller from moving on to the next.
Partial Module ExpTabelle1_14
    ''' <summary>
    ''' Copies the links between balance areas and projects, but only for projects the target
    ''' database already holds. Nome_Database is only read here even though it is passed ByRef.
    ''' </summary>
    Public Sub Export_AreaBilProgetti(ByRef Nome_Database As String, ByRef C_Sede As Double)
        ' Any runtime error jumps to the label below, which shows Err.Description and then uses
        ' Resume Next to continue after the failing statement. If CreaEseguiSpExport raises, that
        ' next statement is Exit Sub, so the procedure simply ends.
        On Error GoTo Errore_Export_AreaBilProgetti
        ' Clears any error left in Err by earlier calls, so the handler reports only an error
        ' raised inside this procedure.
        Err.Clear()
        'tabella:AreaBilProgetti
        'Determina il progetto di costruzione del bilancio con il cofinanziatore
        'id progetto chiave primaria (comodoAutoNumberSede)
        'CofIn : Confinanziatore

        Ssql = ""
        ' The INSERT column list and the SELECT list are matched by position, not by name. A
        ' column added, removed or moved in one list must change at the same place in the other,
        ' or values land in the wrong columns.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[AreaBilProgetti] ("
        Ssql = Ssql & vbCrLf & "Idprogetto"
        Ssql = Ssql & vbCrLf & " ,IdAreaBil"
        Ssql = Ssql & vbCrLf & " ,CoFin"
        Ssql = Ssql & vbCrLf & " ,IdAreaEts "
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "Idprogetto"
        Ssql = Ssql & vbCrLf & " ,IdAreaBil"
        Ssql = Ssql & vbCrLf & " ,CoFin"
        Ssql = Ssql & vbCrLf & " ,IdAreaEts "
        ' Source and target differ only in the database part of the three-part name, since both
        ' use dbo and the same table name. Both databases must therefore sit on the same SQL
        ' Server instance that CreaEseguiSpExport runs against.
        Ssql = Ssql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[AreaBilProgetti]"
        Ssql = Ssql & vbCrLf & " where "
        ' Filters on the target's Progetti table. For example, a source row with idProgetto 42 is
        ' copied only if the target Progetti already has id 42; otherwise it is left out silently.
        Ssql = Ssql & vbCrLf & " Exists ( select id  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[Progetti]"
        Ssql = Ssql & vbCrLf & " where "
        ' The correlated subquery refers to the outer source row by its full three-part table name
        ' because the outer FROM has no alias. If an alias is ever added there, this reference
        ' must switch to the alias.
        Ssql = Ssql & vbCrLf & " id = [" & ApriDbSede.Nome_Db & "].[dbo].[AreaBilProgetti].idProgetto"
        Ssql = Ssql & vbCrLf & ")"
        CreaEseguiSpExport(Ssql)

        ' Keeps a successful run from falling through into the error handler below.
        Exit Sub
Errore_Export_AreaBilProgetti:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Copies the project-area catalogue as a whole, with no filter against other tables.
    ''' </summary>
    Public Sub Export_AreeProgetti(ByRef Nome_Database As String, ByRef C_Sede As Double)
        On Error GoTo Errore_Export_AreeProgetti
        Err.Clear()
        'tabella:AreeProgetti
        'codice = chiave primaria (Area1)
        'descrizione 

        Ssql = ""
        ' With no WHERE clause, every source area is inserted. If the target enforces a unique key
        ' on Codice and already holds one of the codes, SQL Server rejects the whole INSERT ...
        ' SELECT and none of the areas are copied, not just the duplicate.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[AreeProgetti] ("
        Ssql = Ssql & vbCrLf & "Codice"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "Codice"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[AreeProgetti]"
        CreaEseguiSpExport(Ssql)

        Exit Sub
Errore_Export_AreeProgetti:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Copies bank account rows whose account already exists in the target chart of accounts.
    ''' </summary>
    Public Sub Export_banche(ByRef Nome_Database As String, ByRef C_Sede As Double)
        On Error GoTo Errore_Export_banche
        Err.Clear()
        'tabella:: banche
        'DBSEDE: OK
        'IDConto chiave primaria
        'Banca 
        'Luogo 
        'CIN 
        'ABI 
        'CAB 
        'CC 
        'IBAN 
        'Swift
        'idValuta:CODICE VALUTA
        'idSede: sede fiscale
        'idProgetto 
        'idStato: stato di appartenenza (Codice ministeriale)
        Ssql = ""
        ' ComodoAutoNumberSede and idSedeLocale are copied as they are, along with the bank
        ' details, so the target keeps the source's link values.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[banche] ("
        Ssql = Ssql & vbCrLf & " IDConto ,"
        Ssql = Ssql & vbCrLf & " IDSede,"
        Ssql = Ssql & vbCrLf & " idValuta,"
        Ssql = Ssql & vbCrLf & " idProgetto,"
        Ssql = Ssql & vbCrLf & " IdStato,"
        Ssql = Ssql & vbCrLf & " Banca ,"
        Ssql = Ssql & vbCrLf & " Luogo,"
        Ssql = Ssql & vbCrLf & " CIN ,"
        Ssql = Ssql & vbCrLf & " ABI ,"
        Ssql = Ssql & vbCrLf & " CAB ,"
        Ssql = Ssql & vbCrLf & " CC ,"
        Ssql = Ssql & vbCrLf & " IBAN ,"
        Ssql = Ssql & vbCrLf & " SWIFT ,"
        Ssql = Ssql & vbCrLf & " ComodoAutoNumberSede,"
        Ssql = Ssql & vbCrLf & " idSedeLocale"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & " IDConto ,"
        Ssql = Ssql & vbCrLf & " IDSede,"
        Ssql = Ssql & vbCrLf & " idValuta,"
        Ssql = Ssql & vbCrLf & " idProgetto,"
        Ssql = Ssql & vbCrLf & " IdStato,"
        Ssql = Ssql & vbCrLf & " Banca ,"
        Ssql = Ssql & vbCrLf & " Luogo,"
        Ssql = Ssql & vbCrLf & " CIN ,"
        Ssql = Ssql & vbCrLf & " ABI ,"
        Ssql = Ssql & vbCrLf & " CAB ,"
        Ssql = Ssql & vbCrLf & " CC ,"
        Ssql = Ssql & vbCrLf & " IBAN ,"
        Ssql = Ssql & vbCrLf & " SWIFT ,"
        Ssql = Ssql & vbCrLf & " ComodoAutoNumberSede,"
        Ssql = Ssql & vbCrLf & " idSedeLocale"
        Ssql = Ssql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[banche]"
        Ssql = Ssql & vbCrLf & " where "
        ' A bank row is copied only when its IDConto is already in the target Conti table, so
        ' Conti must be exported before this procedure. Banks whose account is missing there are
        ' dropped without any message.
        Ssql = Ssql & vbCrLf & " Exists ( select idconto  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[Conti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " idconto = [" & ApriDbSede.Nome_Db & "].[dbo].[Banche].idconto"
        Ssql = Ssql & vbCrLf & ")"
        CreaEseguiSpExport(Ssql)

        Exit Sub
Errore_Export_banche:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Same pattern as Export_banche, applied to the site bank accounts table, which also carries
    ''' account name, holder, city, state and the advance-account flag.
    ''' </summary>
    Public Sub Export_BancheSedi(ByRef Nome_Database As String)
        On Error GoTo Errore_Export_BancheSedi
        Err.Clear()

        'ELABORATA
        'DBsede: OK
        'tabella:BancheSedi:
        'IDProgetto  numeric 0
        'ABI : codice abi della banca italiana
        'CAB : Codice CAB della Banca Italiana
        'ccorrente : numero conto corrente Postale
        'Cin : codice cin conto corrente postale
        'IBAN : Codice Iban Conto C.Postale Solo Italia
        'Swift : codice swift della banca del conto
        'ContoAnticipi:Indica se il conto è adibito o meno agli anticipi per la sede
        'Citta : Citta della sede.
        'ComodoAutoNumberSede bigint NULL DEFAULT 0, -- chiave di Coollegamento Database Sede-Amministrativo

        Ssql = ""
        ' Eighteen columns appear in each list. Keep both lists in the same order when editing,
        ' since the mapping is positional.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[BancheSedi] ("
        Ssql = Ssql & vbCrLf & "ABI"
        Ssql = Ssql & vbCrLf & " ,CAB"
        Ssql = Ssql & vbCrLf & " ,ccorrente"
        Ssql = Ssql & vbCrLf & " ,cin"
        Ssql = Ssql & vbCrLf & " ,IBAN"
        Ssql = Ssql & vbCrLf & " ,Swift"
        Ssql = Ssql & vbCrLf & " ,NomeConto"
        Ssql = Ssql & vbCrLf & " ,Intestatario"
        Ssql = Ssql & vbCrLf & " ,Citta"
        Ssql = Ssql & vbCrLf & " ,Stato"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,IDProgetto"
        Ssql = Ssql & vbCrLf & " ,IDSede"
        Ssql = Ssql & vbCrLf & " ,IDValuta"
        Ssql = Ssql & vbCrLf & " ,IDStato"
        Ssql = Ssql & vbCrLf & " ,ContoAnticipi"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "ABI"
        Ssql = Ssql & vbCrLf & " ,CAB"
        Ssql = Ssql & vbCrLf & " ,ccorrente"
        Ssql = Ssql & vbCrLf & " ,cin"
        Ssql = Ssql & vbCrLf & " ,IBAN"
        Ssql = Ssql & vbCrLf & " ,Swift"
        Ssql = Ssql & vbCrLf & " ,NomeConto"
        Ssql = Ssql & vbCrLf & " ,Intestatario"
        Ssql = Ssql & vbCrLf & " ,Citta"
        Ssql = Ssql & vbCrLf & " ,Stato"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,IDProgetto"
        Ssql = Ssql & vbCrLf & " ,IDSede"
        Ssql = Ssql & vbCrLf & " ,IDValuta"
        Ssql = Ssql & vbCrLf & " ,IDStato"
        Ssql = Ssql & vbCrLf & " ,ContoAnticipi"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[BancheSedi]"
        Ssql = Ssql & vbCrLf & " where "
        ' As with banche, only rows whose IDConto already exists in the target Conti are copied.
        Ssql = Ssql & vbCrLf & " Exists ( select idconto  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[Conti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " idconto = [" & ApriDbSede.Nome_Db & "].[dbo].[BancheSedi].idconto"
        Ssql = Ssql & vbCrLf & ")"
        CreaEseguiSpExport(Ssql)

        Exit Sub
Errore_Export_BancheSedi:
        MsgBox(Err.Description)
        Resume Next
    End Sub


    ''' <summary>
    ''' Copies the detail lines of the pay envelopes whose header is already in the target
    ''' BusteTesta.
    ''' </summary>
    Public Sub Export_bustedettaglio(ByRef Nome_Database As String, ByRef C_Sede As Double)
        On Error GoTo Errore_Export_bustedettaglio
        Err.Clear()

        'NOME TABELLA: bustedettaglio
        'idbusta: collegamento a tabella BusteTesta
        'idProgetto  : specifica il progetto al quale  fa riferimento l'importo(Insieme a IDContoChiave,IDBusta  costituisce la ChiavePrimaria))
        'IDConto: chiave esterna,collegamento alla tabella Conti indica il tipo di spesa (Cassa,Banca) 
        'Percentualeprogetto:Percentuale del progetto Campo Provvisorio ,DA Eliminare,Il Reale Rapporto è In Partita Doppia
        'EuroDepositi:   Importi relativi ad anticipi relativi in Euro
        'EuroPrelievi:   Importi relativi ad anticipi relativi in Euro
        'Description:    Descrizione relativa all'importo della sezione (Ref_Nr)
        'Ref_Nr: Descrizione relativa ad un Intero progetto o al pagamento di piu conti della stesso tipo
        'DataReport : data e ora del report;
        'ComodoAutoNumberSede comodo per ricollegamento datbase amministrativo periferico - database CentroOperativo Umanitaria
        'idSedeLocale : identificazione sede di lavoro.

        Ssql = ""
        ' IDConto1 and IdProgettoAdmin are copied as well, although the table notes above do not
        ' list them. Any change to this table's columns must be made in both lists.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[bustedettaglio] ("
        Ssql = Ssql & vbCrLf & "IdBusta"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,PercentualeProgetto"
        Ssql = Ssql & vbCrLf & " ,ImportoDepositi"
        Ssql = Ssql & vbCrLf & " ,ImportoPrelievi"
        Ssql = Ssql & vbCrLf & " ,EuroDepositi"
        Ssql = Ssql & vbCrLf & " ,EuroPrelievi"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,Ref_Nr"
        Ssql = Ssql & vbCrLf & " ,DataReport"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,IDConto1"
        Ssql = Ssql & vbCrLf & " ,IdProgettoAdmin"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdBusta"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,PercentualeProgetto"
        Ssql = Ssql & vbCrLf & " ,ImportoDepositi"
        Ssql = Ssql & vbCrLf & " ,ImportoPrelievi"
        Ssql = Ssql & vbCrLf & " ,EuroDepositi"
        Ssql = Ssql & vbCrLf & " ,EuroPrelievi"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,Ref_Nr"
        Ssql = Ssql & vbCrLf & " ,DataReport"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,IDConto1"
        Ssql = Ssql & vbCrLf & " ,IdProgettoAdmin"
        Ssql = Ssql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[bustedettaglio]"
        Ssql = Ssql & vbCrLf & " where "
        ' A detail line is copied only if its IdBusta already exists in the target BusteTesta.
        ' BusteTesta must therefore be exported first, and source details without a header there
        ' stay behind.
        Ssql = Ssql & vbCrLf & " Exists ( select IdBusta  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[BusteTesta]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IdBusta = [" & ApriDbSede.Nome_Db & "].[dbo].[bustedettaglio].IdBusta"
        Ssql = Ssql & vbCrLf & ")"
        CreaEseguiSpExport(Ssql)

        Exit Sub
Errore_Export_bustedettaglio:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Copies the tax lines of pay envelopes, using the same BusteTesta check as
    ''' Export_bustedettaglio.
    ''' </summary>
    Public Sub Export_BustePagaIrpef(ByRef Nome_Database As String, ByRef C_Sede As Double)
        On Error GoTo Errore_Export_BustePagaIrpef
        Err.Clear()

        'DB Sede:Ok
        'DbAmm: Ok
        'tabella:BustePagaIrpef
        'idconto
        'idbusta: chiave primaria fa rifrimento al campo ID di Tabella BusteTesta
        'ImportoDare
        'ImportoAvere
        'COMODOAUTONUMBER SEDE
        Ssql = ""
        ' ImportoDare and ImportoAvere are copied unchanged, so debit and credit amounts in the
        ' target match the source exactly.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[BustePagaIrpef] ("
        Ssql = Ssql & vbCrLf & "idbusta"
        Ssql = Ssql & vbCrLf & " ,idConto"
        Ssql = Ssql & vbCrLf & " ,ImportoDare"
        Ssql = Ssql & vbCrLf & " ,ImportoAvere"
        Ssql = Ssql & vbCrLf & " ,Comodoautonumbersede"
        Ssql = Ssql & vbCrLf & " ,idsedelocale"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "idbusta"
        Ssql = Ssql & vbCrLf & " ,idConto"
        Ssql = Ssql & vbCrLf & " ,ImportoDare"
        Ssql = Ssql & vbCrLf & " ,ImportoAvere"
        Ssql = Ssql & vbCrLf & " ,Comodoautonumbersede"
        Ssql = Ssql & vbCrLf & " ,idsedelocale"
        Ssql = Ssql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[BustePagaIrpef]"
        Ssql = Ssql & vbCrLf & " where "
        ' For example, a source line with idbusta 7 is copied only if the target BusteTesta has
        ' IdBusta 7; otherwise it is skipped with no error.
        Ssql = Ssql & vbCrLf & " Exists ( select IdBusta  "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[BusteTesta]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " idBusta = [" & ApriDbSede.Nome_Db & "].[dbo].[BustePagaIrpef].idbusta"
        Ssql = Ssql & vbCrLf & ")"
        CreaEseguiSpExport(Ssql)

        Exit Sub
Errore_Export_BustePagaIrpef:
        MsgBox(Err.Description)
        Resume Next
    End Sub


    ''' <summary>
    ''' Copies all local-charge rows, with no parent check.
    ''' </summary>
    Public Sub Export_BustePagaLocoLocalCharges(ByRef Nome_Database As String)
        On Error GoTo Errore_Export_BustePagaLocoLocalCharges
        Err.Clear()

        'DbSede : insert field comodoautonumbersede
        'tabella :BustePagaLocoLocalCharges
        'descrizione
        'idConto : conto di pagamento da utilizzare
        'idSede
        'idsedeLocale
        Ssql = ""
        ' With no WHERE clause, every source row is inserted on each call. Running the export
        ' twice on the same target either repeats the rows or fails on a key, depending on the
        ' target table's constraints.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[BustePagaLocoLocalCharges] ("
        Ssql = Ssql & vbCrLf & "Descrizione"
        Ssql = Ssql & vbCrLf & " ,idConto"
        Ssql = Ssql & vbCrLf & " ,idSede"
        Ssql = Ssql & vbCrLf & " ,idStato"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,Comodoautonumbersede"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "Descrizione"
        Ssql = Ssql & vbCrLf & " ,idConto"
        Ssql = Ssql & vbCrLf & " ,idSede"
        Ssql = Ssql & vbCrLf & " ,idStato"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,Comodoautonumbersede"
        Ssql = Ssql & vbCrLf & " from [" & ApriDbSede.Nome_Db & "].[dbo].[BustePagaLocoLocalCharges]"
        CreaEseguiSpExport(Ssql)

        Exit Sub
Errore_Export_BustePagaLocoLocalCharges:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Copies the payroll template table, wrapping the insert in extra text from ModuliUniversali.
    ''' </summary>
    Public Sub Export_BustePagaStd2024(ByRef Nome_Database As String)
        On Error GoTo Errore_Export_BustePagaStd2024
        Err.Clear()

        'tabella :BustePagaStd2024
        'Descrizione
        'idsede:Es Per I cedolini : Sede alla quale viene fatturato il servizio di Consulenza.
        'idSedeResponsabile: Sede da cui dipende il responsabile del progetto
        Ssql = ""
        ' This assignment replaces the empty string set just above. The batch starts with the text
        ' that F_Accendi returns for this database and table name.
        Ssql = vbCrLf & ModuliUniversali.F_Accendi(Nome_Database, "BustePagaStd2024")

        Ssql = Ssql & vbCrLf & " INSERT INTO [" & Nome_Database & "].[dbo].[BustePagaStd2024]"
        Ssql = Ssql & vbCrLf & "            ("
        ' Unlike the other exports, Id is supplied explicitly from the source, so copied rows keep
        ' their source Id values.
        Ssql = Ssql & vbCrLf & "            [Id]"
        Ssql = Ssql & vbCrLf & "            ,[IdHq]"
        Ssql = Ssql & vbCrLf & "            ,[IdTipoAnagrafica]"
        Ssql = Ssql & vbCrLf & "            ,[IdContoD]"
        Ssql = Ssql & vbCrLf & "            ,[IdGruppoD]"
        Ssql = Ssql & vbCrLf & "            ,[IdContoA]"
        Ssql = Ssql & vbCrLf & "            ,[Description]"
        Ssql = Ssql & vbCrLf & "            ,[QuotaOng]"
        Ssql = Ssql & vbCrLf & "            ,[IdStato])"
        Ssql = Ssql & vbCrLf & "      SELECT"
        Ssql = Ssql & vbCrLf & "            [Id]"
        Ssql = Ssql & vbCrLf & "            ,[IdHq]"
        Ssql = Ssql & vbCrLf & "            ,[IdTipoAnagrafica]"
        Ssql = Ssql & vbCrLf & "            ,[IdContoD]"
        Ssql = Ssql & vbCrLf & "            ,[IdGruppoD]"
        Ssql = Ssql & vbCrLf & "            ,[IdContoA]"
        Ssql = Ssql & vbCrLf & "            ,[Description]"
        Ssql = Ssql & vbCrLf & "            ,[QuotaOng]"
        Ssql = Ssql & vbCrLf & "            ,[IdStato]"
        ' No filter is applied, so every row of the source table is inserted.
        Ssql = Ssql & vbCrLf & "      FROM [" & ApriDbSede.Nome_Db & "].[dbo].[BustePagaStd2024]"
        ' The text from F_Spegni for the same database and table closes the batch. It must stay
        ' after the SELECT so that the single string sent to CreaEseguiSpExport holds the
        ' F_Accendi text, the insert, and then this text.
        Ssql = Ssql & vbCrLf & ModuliUniversali.F_Spegni(Nome_Database, "BustePagaStd2024") & vbCrLf

        CreaEseguiSpExport(Ssql)

        Exit Sub
Errore_Export_BustePagaStd2024:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Copies the payroll transactions that already have matching double-entry rows in the target.
    ''' </summary>
    Public Sub Export_BustePaga2024(ByRef Nome_Database As String)
        On Error GoTo Errore_Export_BustePaga2024
        Err.Clear()

        'tabella :BustePaga2024
        Ssql = "INSERT INTO [" & Nome_Database & "].[dbo].[BustePaga2024] ("
        Ssql = Ssql & vbCrLf & "             NumeroTransazione"
        Ssql = Ssql & vbCrLf & "             ,IdSede"
        Ssql = Ssql & vbCrLf & "             ,IdProg"
        Ssql = Ssql & vbCrLf & "             ,IdTipoR"
        Ssql = Ssql & vbCrLf & "             ,IdStato"
        Ssql = Ssql & vbCrLf & "             ,Ordine"
        Ssql = Ssql & vbCrLf & "             ,DataTransazione"
        Ssql = Ssql & vbCrLf & "             ,DataReport"
        Ssql = Ssql & vbCrLf & "             ,DataFattura"
        Ssql = Ssql & vbCrLf & "             ,IDConto"
        Ssql = Ssql & vbCrLf & "             ,IDContoCp"
        Ssql = Ssql & vbCrLf & "             ,IdProgetto"
        Ssql = Ssql & vbCrLf & "             ,IDContatto"
        Ssql = Ssql & vbCrLf & "             ,IdProgettoRendiconto"
        Ssql = Ssql & vbCrLf & "             ,Badge"
        Ssql = Ssql & vbCrLf & "             ,IdValuta"
        Ssql = Ssql & vbCrLf & "             ,idGruppo"
        Ssql = Ssql & vbCrLf & "             ,IdSedeCompetenza"
        Ssql = Ssql & vbCrLf & "             ,idSedeAmm"
        Ssql = Ssql & vbCrLf & "             ,idPagamento"
        Ssql = Ssql & vbCrLf & "             ,Description"
        Ssql = Ssql & vbCrLf & "             ,Ref_Nr"
        Ssql = Ssql & vbCrLf & "             ,ImportoDepositi"
        Ssql = Ssql & vbCrLf & "             ,ImportoPrelievi"
        Ssql = Ssql & vbCrLf & "             ,EuroDepositi"
        Ssql = Ssql & vbCrLf & "             ,EuroPrelievi"
        Ssql = Ssql & vbCrLf & "             ,PercOneri"
        Ssql = Ssql & vbCrLf & "             ,Dare"
        Ssql = Ssql & vbCrLf & "             ,Avere"
        Ssql = Ssql & vbCrLf & "             ,Differenza"
        Ssql = Ssql & vbCrLf & "             ,TassoCambio"
        Ssql = Ssql & vbCrLf & "             ,Spunta"
        Ssql = Ssql & vbCrLf & "             ,Correzione"
        Ssql = Ssql & vbCrLf & "             ,Definito"
        Ssql = Ssql & vbCrLf & "             ,QuotaOng"
        Ssql = Ssql & vbCrLf & "             ,NrRes"
        Ssql = Ssql & vbCrLf & "             ,Quantita"
        Ssql = Ssql & vbCrLf & "             ,Prezzo"
        ' The column names Seleziona, Acconti and Pagamento carry extra spaces. SQL Server ignores
        ' these, so they do not alter the statement.
        Ssql = Ssql & vbCrLf & "             , Seleziona "
        Ssql = Ssql & vbCrLf & "             , Acconti "
        Ssql = Ssql & vbCrLf & "             , Pagamento  "
        Ssql = Ssql & vbCrLf & "             ,NrPr)"
        Ssql = Ssql & vbCrLf & "  SELECT "
        Ssql = Ssql & vbCrLf & "        NumeroTransazione"
        Ssql = Ssql & vbCrLf & "        ,IdSede"
        Ssql = Ssql & vbCrLf & "        ,IdProg"
        Ssql = Ssql & vbCrLf & "        ,IdTipoR"
        Ssql = Ssql & vbCrLf & "        ,IdStato"
        Ssql = Ssql & vbCrLf & "        ,Ordine"
        Ssql = Ssql & vbCrLf & "        ,DataTransazione"
        Ssql = Ssql & vbCrLf & "        ,DataReport"
        Ssql = Ssql & vbCrLf & "        ,DataFattura"
        Ssql = Ssql & vbCrLf & "        ,IDConto"
        Ssql = Ssql & vbCrLf & "        ,IDContoCp"
        Ssql = Ssql & vbCrLf & "        ,IdProgetto"
        Ssql = Ssql & vbCrLf & "        ,IDContatto"
        Ssql = Ssql & vbCrLf & "        ,IdProgettoRendiconto"
        Ssql = Ssql & vbCrLf & "        ,Badge"
        Ssql = Ssql & vbCrLf & "        ,IdValuta"
        Ssql = Ssql & vbCrLf & "        ,idGruppo"
        Ssql = Ssql & vbCrLf & "        ,IdSedeCompetenza"
        Ssql = Ssql & vbCrLf & "        ,idSedeAmm"
        Ssql = Ssql & vbCrLf & "        ,idPagamento"
        Ssql = Ssql & vbCrLf & "        ,Description"
        Ssql = Ssql & vbCrLf & "        ,Ref_Nr"
        Ssql = Ssql & vbCrLf & "        ,ImportoDepositi"
        Ssql = Ssql & vbCrLf & "        ,ImportoPrelievi"
        Ssql = Ssql & vbCrLf & "        ,EuroDepositi"
        Ssql = Ssql & vbCrLf & "        ,EuroPrelievi"
        Ssql = Ssql & vbCrLf & "        ,PercOneri"
        Ssql = Ssql & vbCrLf & "        ,Dare"
        Ssql = Ssql & vbCrLf & "        ,Avere"
        Ssql = Ssql & vbCrLf & "        ,Differenza"
        Ssql = Ssql & vbCrLf & "        ,TassoCambio"
        Ssql = Ssql & vbCrLf & "        ,Spunta"
        Ssql = Ssql & vbCrLf & "        ,Correzione"
        Ssql = Ssql & vbCrLf & "        ,Definito"
        Ssql = Ssql & vbCrLf & "        ,QuotaOng"
        Ssql = Ssql & vbCrLf & "        ,NrRes"
        Ssql = Ssql & vbCrLf & "        ,Quantita"
        Ssql = Ssql & vbCrLf & "        ,Prezzo"
        ' Seleziona in the target always receives the constant 0 rather than the source value, so
        ' every copied row arrives with Seleziona = 0 whatever it held in the source. This 0 must
        ' stay in the same position as Seleziona in the INSERT list.
        Ssql = Ssql & vbCrLf & "        ,0 "
        Ssql = Ssql & vbCrLf & "        , Acconti "
        Ssql = Ssql & vbCrLf & "        , Pagamento  "
        Ssql = Ssql & vbCrLf & "        ,NrPr"
        Ssql = Ssql & vbCrLf & "    FROM"
        Ssql = Ssql & vbCrLf & "    [" & ApriDbSede.Nome_Db & "].[dbo].[BustePaga2024]"
        Ssql = Ssql & vbCrLf & "   where  "
        Ssql = Ssql & vbCrLf & "   EXISTS"
        ' A payroll row is copied only if the target partitadoppia already has a row with both the
        ' same NumeroTransazione and the same IdSede. For example, source transaction 10 for sede
        ' 2 is skipped when the target has transaction 10 only for sede 3. partitadoppia must
        ' therefore be exported before this table.
        Ssql = Ssql & vbCrLf & "   (SELECT     pp.NumeroTransazione"
        Ssql = Ssql & vbCrLf & "       FROM  [" & Nome_Database & "].[dbo].[partitadoppia] AS pp "
        Ssql = Ssql & vbCrLf & "       WHERE      "
        ' Both conditions refer to the outer source row by its full three-part name, while the
        ' inner table uses the alias pp. This keeps the two sides of each comparison unambiguous
        ' even though both tables have NumeroTransazione and IdSede columns.
        Ssql = Ssql & vbCrLf & "       (pp.NumeroTransazione = [" & ApriDbSede.Nome_Db & "].[dbo].[BustePaga2024].NumeroTransazione) "
        Ssql = Ssql & vbCrLf & "       AND (pp.IdSede = [" & ApriDbSede.Nome_Db & "].[dbo].[BustePaga2024].IdSede) "
        Ssql = Ssql & vbCrLf & "   )"

        CreaEseguiSpExport(Ssql)

        Exit Sub
Errore_Export_BustePaga2024:
        MsgBox(Err.Description)
        Resume Next
    End Sub



End Module
