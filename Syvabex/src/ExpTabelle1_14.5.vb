' Copies whole tables from the database named by the shared Nome_Db into same-named tables of the
' database the caller passes as Nome_Database. Each routine rebuilds the module-wide Ssql string
' as one T-SQL batch: text from F_Accendi for the target table, an INSERT ... SELECT that copies
' every row column for column with no filter, then text from F_Spegni. The batch goes to
' CreaEseguiSpExport in a single call. On any error the routine shows the message, calls Spegni on
' the same table and resumes. Nome_Db must be set before any routine runs, and each routine
' overwrites Ssql, so routines must not run at the same time.
Partial Module ExpTabelle1_14


    ''' <summary>
    ''' Copies every row of finanziatore, nine columns, with idFinanziatore copied as a value rather
    ''' than generated by the target; Nome_Database is ByRef but is only read here.
    ''' </summary>
    Public Sub Export_finanziatore(ByRef Nome_Database As String)
        ' Any runtime error from here on, including one raised inside CreaEseguiSpExport, jumps to
        ' errExit instead of reaching the caller.
        On Error GoTo errExit

        Err.Clear()

        ' This is an assignment, not an append, so it discards whatever the previous export left
        ' in the shared Ssql; the F_Accendi text comes first so it runs before the INSERT in the
        ' same batch.
        Ssql = vbCrLf & F_Accendi(Nome_Database, "finanziatore")

        ' The target is fully qualified as [database].[dbo].[table], so the statement does not
        ' depend on the connection's current database; the brackets let names with spaces or
        ' reserved words parse in T-SQL.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[finanziatore] ("
        Ssql = Ssql & vbCrLf & "idFinanziatore"
        Ssql = Ssql & vbCrLf & " ,Finanziatore"
        Ssql = Ssql & vbCrLf & " ,Type"
        Ssql = Ssql & vbCrLf & " ,LineaFinanziaria"
        Ssql = Ssql & vbCrLf & " ,NumeroLineaFinanziaria"
        Ssql = Ssql & vbCrLf & " ,idSottoSettore"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,IdFinanziatoreComodo"
        Ssql = Ssql & vbCrLf & " )"
        ' INSERT ... SELECT pairs columns by position, not by name, so this list must keep the
        ' same order and count as the one above; swapping LineaFinanziaria and
        ' NumeroLineaFinanziaria here would put each value into the other column.
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "idFinanziatore"
        Ssql = Ssql & vbCrLf & " ,Finanziatore"
        Ssql = Ssql & vbCrLf & " ,Type"
        Ssql = Ssql & vbCrLf & " ,LineaFinanziaria"
        Ssql = Ssql & vbCrLf & " ,NumeroLineaFinanziaria"
        Ssql = Ssql & vbCrLf & " ,idSottoSettore"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,IdFinanziatoreComodo"
        ' The source database comes from the shared Nome_Db, not a parameter; with Nome_Database
        ' "Dest" and Nome_Db "Src" this reads INSERT INTO [Dest].[dbo].[finanziatore] (...) SELECT
        ' ... from [Src].[dbo].[finanziatore].
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[finanziatore]"

        ' The F_Spegni text mirrors F_Accendi at the start, and a trailing vbCrLf ends the batch;
        ' all three pieces reach the server as one string.
        Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "finanziatore") & vbCrLf
        ' Nothing checks a row count or a return value, so the only sign of failure is an error
        ' reaching errExit.
        CreaEseguiSpExport(Ssql)

        Exit Sub
errExit:
        ' The message is shown and not rethrown, so the caller cannot tell that the copy failed.
        MsgBox(Err.Description)

        ' Spegni is called on the same target table named in F_Spegni, here as a direct call from
        ' the handler rather than as text inside the batch.
        Spegni(Nome_Database, "finanziatore")
        ' Resume Next continues after the failing statement: a failure in CreaEseguiSpExport lands
        ' on Exit Sub, while one during string building lets the build go on and the batch still
        ' run.
        Resume Next

    End Sub

    ''' <summary>
    ''' Same copy pattern for funzione, with four columns and IdFunzione copied as a value.
    ''' </summary>
    Public Sub Export_funzione(ByRef Nome_Database As String)
        On Error GoTo errExit

        Err.Clear()

        Ssql = vbCrLf & F_Accendi(Nome_Database, "funzione")

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[funzione] ("
        Ssql = Ssql & vbCrLf & "IdFunzione"
        Ssql = Ssql & vbCrLf & " ,DescrizioneFunzione"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " )"
        ' The SELECT list repeats the four insert columns in the same order, which is what maps
        ' each source column onto its target.
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdFunzione"
        Ssql = Ssql & vbCrLf & " ,DescrizioneFunzione"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        ' Reads from Nome_Db, so a wrong or empty Nome_Db surfaces only as a server error caught
        ' by errExit.
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[funzione]"

        Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "funzione") & vbCrLf
        CreaEseguiSpExport(Ssql)

        Exit Sub
errExit:
        MsgBox(Err.Description)

        ' Spegni gets the same table name that F_Accendi and F_Spegni received, so the handler's
        ' call matches the batch wrapper.
        Spegni(Nome_Database, "funzione")
        Resume Next

    End Sub

    ''' <summary>
    ''' Copies GruppiCogeRiclCee with thirteen columns, the widest of the two GruppiCogeRiclCee
    ''' routines.
    ''' </summary>
    Public Sub Export_GruppiCogeRiclCee(ByRef Nome_Database As String)
        On Error GoTo errExit

        Err.Clear()

        Ssql = vbCrLf & F_Accendi(Nome_Database, "GruppiCogeRiclCee")

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[GruppiCogeRiclCee] ("
        Ssql = Ssql & vbCrLf & " IDAutonumber"
        Ssql = Ssql & vbCrLf & " ,IDMacro"
        Ssql = Ssql & vbCrLf & " ,IdCodice"
        ' Trailing spaces inside these column strings, as after Ledger and Master, do not matter,
        ' because SQL ignores whitespace between tokens; only the order of names must match
        ' between the two lists.
        Ssql = Ssql & vbCrLf & " ,Ledger "
        Ssql = Ssql & vbCrLf & " ,Master "
        Ssql = Ssql & vbCrLf & " ,Conto"
        Ssql = Ssql & vbCrLf & " ,IDMacroContiCoge"
        Ssql = Ssql & vbCrLf & " ,Ordine"
        Ssql = Ssql & vbCrLf & " ,IdGroup"
        Ssql = Ssql & vbCrLf & " ,IdGruppoC"
        Ssql = Ssql & vbCrLf & " ,IdGruppoC1 "
        Ssql = Ssql & vbCrLf & " ,IdGruppoC2  "
        Ssql = Ssql & vbCrLf & " ,IdGruppoC3  "
        Ssql = Ssql & vbCrLf & " )"
        ' The thirteen names below mirror the insert list one for one, from IDAutonumber through
        ' IdGruppoC3.
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & " IDAutonumber"
        Ssql = Ssql & vbCrLf & " ,IDMacro"
        Ssql = Ssql & vbCrLf & " ,IdCodice"
        Ssql = Ssql & vbCrLf & " ,Ledger  "
        Ssql = Ssql & vbCrLf & " ,Master  "
        Ssql = Ssql & vbCrLf & " ,Conto"
        Ssql = Ssql & vbCrLf & " ,IDMacroContiCoge"
        Ssql = Ssql & vbCrLf & " ,Ordine"
        Ssql = Ssql & vbCrLf & " ,IdGroup"
        Ssql = Ssql & vbCrLf & " ,IdGruppoC"
        Ssql = Ssql & vbCrLf & " ,IdGruppoC1 "
        Ssql = Ssql & vbCrLf & " ,IdGruppoC2 "
        Ssql = Ssql & vbCrLf & " ,IdGruppoC3 "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[GruppiCogeRiclCee]"

        Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "GruppiCogeRiclCee") & vbCrLf
        CreaEseguiSpExport(Ssql)

        Exit Sub
errExit:
        MsgBox(Err.Description)

        Spegni(Nome_Database, "GruppiCogeRiclCee")
        Resume Next

    End Sub

    ''' <summary>
    ''' Copies GruppiCogeRiclCeeNew with six columns, a subset of those in GruppiCogeRiclCee,
    ''' without Ledger, Master, IdGroup or the IdGruppoC columns.
    ''' </summary>
    Public Sub Export_GruppiCogeRiclCeeNew(ByRef Nome_Database As String)
        On Error GoTo errExit

        Err.Clear()

        Ssql = vbCrLf & F_Accendi(Nome_Database, "GruppiCogeRiclCeeNew")

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[GruppiCogeRiclCeeNew] ("
        Ssql = Ssql & vbCrLf & "IDAutonumber"
        Ssql = Ssql & vbCrLf & " ,IDMacro"
        Ssql = Ssql & vbCrLf & " ,IdCodice"
        Ssql = Ssql & vbCrLf & " ,Conto"
        Ssql = Ssql & vbCrLf & " ,IDMacroContiCoge"
        Ssql = Ssql & vbCrLf & " ,Ordine"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IDAutonumber"
        Ssql = Ssql & vbCrLf & " ,IDMacro"
        Ssql = Ssql & vbCrLf & " ,IdCodice"
        Ssql = Ssql & vbCrLf & " ,Conto"
        Ssql = Ssql & vbCrLf & " ,IDMacroContiCoge"
        Ssql = Ssql & vbCrLf & " ,Ordine"
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[GruppiCogeRiclCeeNew]"

        Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "GruppiCogeRiclCeeNew") & vbCrLf
        CreaEseguiSpExport(Ssql)

        Exit Sub
errExit:
        MsgBox(Err.Description)

        Spegni(Nome_Database, "GruppiCogeRiclCeeNew")
        Resume Next

    End Sub

    ''' <summary>
    ''' Copies indirizzomail with nine columns; the list starts with IndirizzoMail rather than
    ''' IdAutoNumber, which SQL allows as long as both lists agree.
    ''' </summary>
    Public Sub Export_indirizzomail(ByRef Nome_Database As String)
        On Error GoTo errExit

        Err.Clear()

        Ssql = vbCrLf & F_Accendi(Nome_Database, "indirizzomail")

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[indirizzomail] ("
        Ssql = Ssql & vbCrLf & "IndirizzoMail"
        Ssql = Ssql & vbCrLf & " ,IdAutoNumber"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,NomeCognome"
        Ssql = Ssql & vbCrLf & " ,Area"
        Ssql = Ssql & vbCrLf & " ,Includi"
        Ssql = Ssql & vbCrLf & " ,idsede"
        Ssql = Ssql & vbCrLf & " ,idprogetto"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IndirizzoMail"
        Ssql = Ssql & vbCrLf & " ,IdAutoNumber"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,NomeCognome"
        Ssql = Ssql & vbCrLf & " ,Area"
        Ssql = Ssql & vbCrLf & " ,Includi"
        Ssql = Ssql & vbCrLf & " ,idsede"
        Ssql = Ssql & vbCrLf & " ,idprogetto"
        ' The source table name is written out again here, so renaming the table means editing
        ' this line, the INSERT line and all three helper calls.
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[indirizzomail]"

        Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "indirizzomail") & vbCrLf
        CreaEseguiSpExport(Ssql)

        Exit Sub
errExit:
        MsgBox(Err.Description)

        Spegni(Nome_Database, "indirizzomail")
        Resume Next

    End Sub

    ''' <summary>
    ''' Copies IvaAliquotaStandard with five columns, following the same wrapper, batch and handler
    ''' sequence as the routines above.
    ''' </summary>
    Public Sub Export_IvaAliquotaStandard(ByRef Nome_Database As String)
        On Error GoTo errExit

        Err.Clear()

        Ssql = vbCrLf & F_Accendi(Nome_Database, "IvaAliquotaStandard")

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[IvaAliquotaStandard] ("
        Ssql = Ssql & vbCrLf & "IdAutoNumber"
        Ssql = Ssql & vbCrLf & " ,idtipo"
        Ssql = Ssql & vbCrLf & " ,aliquota"
        Ssql = Ssql & vbCrLf & " ,Sigla"
        Ssql = Ssql & vbCrLf & " ,detrazione"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdAutoNumber"
        Ssql = Ssql & vbCrLf & " ,idtipo"
        Ssql = Ssql & vbCrLf & " ,aliquota"
        Ssql = Ssql & vbCrLf & " ,Sigla"
        Ssql = Ssql & vbCrLf & " ,detrazione"
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[IvaAliquotaStandard]"

        Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "IvaAliquotaStandard") & vbCrLf
        CreaEseguiSpExport(Ssql)

        Exit Sub
errExit:
        MsgBox(Err.Description)

        Spegni(Nome_Database, "IvaAliquotaStandard")
        Resume Next

    End Sub

    ''' <summary>
    ''' Copies IvaMensile with twelve columns but, unlike the other routines here, without F_Accendi
    ''' or F_Spegni text and without a Spegni call in the handler; the batch is the bare INSERT ...
    ''' SELECT.
    ''' </summary>
    Public Sub Export_IvaMensile(ByRef Nome_Database As String)
        On Error GoTo errExit

        Err.Clear()


        ' Ssql starts directly with vbCrLf and the INSERT, since there is no F_Accendi text to put
        ' before it.
        Ssql = vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[IvaMensile] ("
        Ssql = Ssql & vbCrLf & "IdData"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,Debito"
        Ssql = Ssql & vbCrLf & " ,Credito"
        Ssql = Ssql & vbCrLf & " ,SaldoCredito"
        Ssql = Ssql & vbCrLf & " ,Versamento"
        Ssql = Ssql & vbCrLf & " ,DataPagamento"
        Ssql = Ssql & vbCrLf & " ,IDPagamento"
        Ssql = Ssql & vbCrLf & " ,IDBanca"
        Ssql = Ssql & vbCrLf & " ,IdDebito"
        Ssql = Ssql & vbCrLf & " ,IdCredito"
        Ssql = Ssql & vbCrLf & " ,Note"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdData"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,Debito"
        Ssql = Ssql & vbCrLf & " ,Credito"
        Ssql = Ssql & vbCrLf & " ,SaldoCredito"
        Ssql = Ssql & vbCrLf & " ,Versamento"
        Ssql = Ssql & vbCrLf & " ,DataPagamento"
        Ssql = Ssql & vbCrLf & " ,IDPagamento"
        Ssql = Ssql & vbCrLf & " ,IDBanca"
        Ssql = Ssql & vbCrLf & " ,IdDebito"
        Ssql = Ssql & vbCrLf & " ,IdCredito"
        Ssql = Ssql & vbCrLf & " ,Note"
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[IvaMensile]"

        ' The batch goes straight from the source list to execution, with no F_Spegni text
        ' appended.
        CreaEseguiSpExport(Ssql)

        Exit Sub
errExit:
        MsgBox(Err.Description)


        ' With no cleanup call before it, the handler only shows the message and resumes after the
        ' failing statement.
        Resume Next

    End Sub

    ''' <summary>
    ''' Copies IvaSezionale with thirty-five columns, the longest list in the module; adding a
    ''' column means inserting it at the same position in both lists.
    ''' </summary>
    Public Sub Export_IvaSezionale(ByRef Nome_Database As String)
        On Error GoTo errExit

        Err.Clear()

        Ssql = vbCrLf & F_Accendi(Nome_Database, "IvaSezionale")

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[IvaSezionale] ("
        Ssql = Ssql & vbCrLf & "IdAutoNumber"
        Ssql = Ssql & vbCrLf & " ,id"
        Ssql = Ssql & vbCrLf & " ,idSede"
        Ssql = Ssql & vbCrLf & " ,UltimaDataAcquisti"
        Ssql = Ssql & vbCrLf & " ,UltimaDataVendite"
        Ssql = Ssql & vbCrLf & " ,UltimaFatturaAcquisti"
        Ssql = Ssql & vbCrLf & " ,UltimaResoAcquisti"
        Ssql = Ssql & vbCrLf & " ,UltimaFatturavendite"
        Ssql = Ssql & vbCrLf & " ,UltimaResiVendite"
        Ssql = Ssql & vbCrLf & " ,UltimoProgressivoAcquisti"
        Ssql = Ssql & vbCrLf & " ,UltimoProgressivoVendite"
        Ssql = Ssql & vbCrLf & " ,UltimaDataAcquistiR"
        Ssql = Ssql & vbCrLf & " ,UltimaDataVenditeR"
        ' The twelve ImportoDefinitivo columns, numbered 1 to 12, are each copied as is; none is
        ' computed or summed here.
        Ssql = Ssql & vbCrLf & " ,ImportoDefinitivo1"
        Ssql = Ssql & vbCrLf & " ,ImportoDefinitivo2"
        Ssql = Ssql & vbCrLf & " ,ImportoDefinitivo3"
        Ssql = Ssql & vbCrLf & " ,ImportoDefinitivo4"
        Ssql = Ssql & vbCrLf & " ,ImportoDefinitivo5"
        Ssql = Ssql & vbCrLf & " ,ImportoDefinitivo6"
        Ssql = Ssql & vbCrLf & " ,ImportoDefinitivo7"
        Ssql = Ssql & vbCrLf & " ,ImportoDefinitivo8"
        Ssql = Ssql & vbCrLf & " ,ImportoDefinitivo9"
        Ssql = Ssql & vbCrLf & " ,ImportoDefinitivo10"
        Ssql = Ssql & vbCrLf & " ,ImportoDefinitivo11"
        Ssql = Ssql & vbCrLf & " ,ImportoDefinitivo12"
        Ssql = Ssql & vbCrLf & " ,Liquidazione"
        Ssql = Ssql & vbCrLf & " ,ImportoDefinitivoAnno"
        Ssql = Ssql & vbCrLf & " ,UltimaPaginaAcquisti"
        Ssql = Ssql & vbCrLf & " ,UltimaPaginaVendite"
        Ssql = Ssql & vbCrLf & " ,Intra"
        Ssql = Ssql & vbCrLf & " ,descrizione"
        Ssql = Ssql & vbCrLf & " ,UltimaDataCorrispettiviV"
        Ssql = Ssql & vbCrLf & " ,UltimaDataCorrispettiviR"
        Ssql = Ssql & vbCrLf & " ,UltimoCorrispVendite"
        Ssql = Ssql & vbCrLf & " ,AreaAttivita"
        Ssql = Ssql & vbCrLf & " )"
        ' From here the thirty-five source names repeat the insert list in the same order, ending
        ' with AreaAttivita.
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdAutoNumber"
        Ssql = Ssql & vbCrLf & " ,id"
        Ssql = Ssql & vbCrLf & " ,idSede"
        Ssql = Ssql & vbCrLf & " ,UltimaDataAcquisti"
        Ssql = Ssql & vbCrLf & " ,UltimaDataVendite"
        Ssql = Ssql & vbCrLf & " ,UltimaFatturaAcquisti"
        Ssql = Ssql & vbCrLf & " ,UltimaResoAcquisti"
        Ssql = Ssql & vbCrLf & " ,UltimaFatturavendite"
        Ssql = Ssql & vbCrLf & " ,UltimaResiVendite"
        Ssql = Ssql & vbCrLf & " ,UltimoProgressivoAcquisti"
        Ssql = Ssql & vbCrLf & " ,UltimoProgressivoVendite"
        Ssql = Ssql & vbCrLf & " ,UltimaDataAcquistiR"
        Ssql = Ssql & vbCrLf & " ,UltimaDataVenditeR"
        Ssql = Ssql & vbCrLf & " ,ImportoDefinitivo1"
        Ssql = Ssql & vbCrLf & " ,ImportoDefinitivo2"
        Ssql = Ssql & vbCrLf & " ,ImportoDefinitivo3"
        Ssql = Ssql & vbCrLf & " ,ImportoDefinitivo4"
        Ssql = Ssql & vbCrLf & " ,ImportoDefinitivo5"
        Ssql = Ssql & vbCrLf & " ,ImportoDefinitivo6"
        Ssql = Ssql & vbCrLf & " ,ImportoDefinitivo7"
        Ssql = Ssql & vbCrLf & " ,ImportoDefinitivo8"
        Ssql = Ssql & vbCrLf & " ,ImportoDefinitivo9"
        Ssql = Ssql & vbCrLf & " ,ImportoDefinitivo10"
        Ssql = Ssql & vbCrLf & " ,ImportoDefinitivo11"
        Ssql = Ssql & vbCrLf & " ,ImportoDefinitivo12"
        Ssql = Ssql & vbCrLf & " ,Liquidazione"
        Ssql = Ssql & vbCrLf & " ,ImportoDefinitivoAnno"
        Ssql = Ssql & vbCrLf & " ,UltimaPaginaAcquisti"
        Ssql = Ssql & vbCrLf & " ,UltimaPaginaVendite"
        Ssql = Ssql & vbCrLf & " ,Intra"
        Ssql = Ssql & vbCrLf & " ,descrizione"
        Ssql = Ssql & vbCrLf & " ,UltimaDataCorrispettiviV"
        Ssql = Ssql & vbCrLf & " ,UltimaDataCorrispettiviR"
        Ssql = Ssql & vbCrLf & " ,UltimoCorrispVendite"
        Ssql = Ssql & vbCrLf & " ,AreaAttivita"
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[IvaSezionale]"

        Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "IvaSezionale") & vbCrLf
        CreaEseguiSpExport(Ssql)

        Exit Sub
errExit:
        MsgBox(Err.Description)

        Spegni(Nome_Database, "IvaSezionale")
        Resume Next

    End Sub

    ''' <summary>
    ''' Copies IvaSezionaliSigle with three columns, IdAutonumber included.
    ''' </summary>
    Public Sub Export_IvaSezionaliSigle(ByRef Nome_Database As String)
        On Error GoTo errExit

        Err.Clear()

        Ssql = vbCrLf & F_Accendi(Nome_Database, "IvaSezionaliSigle")

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[IvaSezionaliSigle] ("
        Ssql = Ssql & vbCrLf & "IdAutonumber"
        Ssql = Ssql & vbCrLf & " ,IdSezionale"
        Ssql = Ssql & vbCrLf & " ,Sigla"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdAutonumber"
        Ssql = Ssql & vbCrLf & " ,IdSezionale"
        Ssql = Ssql & vbCrLf & " ,Sigla"
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[IvaSezionaliSigle]"

        Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "IvaSezionaliSigle") & vbCrLf
        CreaEseguiSpExport(Ssql)

        Exit Sub
errExit:
        MsgBox(Err.Description)

        Spegni(Nome_Database, "IvaSezionaliSigle")
        Resume Next

    End Sub

    ''' <summary>
    ''' Copies IvaTabellaContiUtili with ten columns, including both ID and IdAutonumber, so the
    ''' target receives both values exactly as they are in the source.
    ''' </summary>
    Public Sub Export_IvaTabellaContiUtili(ByRef Nome_Database As String)
        On Error GoTo errExit

        Err.Clear()

        Ssql = vbCrLf & F_Accendi(Nome_Database, "IvaTabellaContiUtili")

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[IvaTabellaContiUtili] ("
        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,idconto1"
        Ssql = Ssql & vbCrLf & " ,Tasso"
        Ssql = Ssql & vbCrLf & " ,idpagamento"
        Ssql = Ssql & vbCrLf & " ,IdAutonumber"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,idconto1"
        Ssql = Ssql & vbCrLf & " ,Tasso"
        Ssql = Ssql & vbCrLf & " ,idpagamento"
        Ssql = Ssql & vbCrLf & " ,IdAutonumber"
        ' The source is the same-named table in Nome_Db; there is no WHERE clause, so every row is
        ' copied whatever its IdProgetto or idSedeLocale.
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[IvaTabellaContiUtili]"

        Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "IvaTabellaContiUtili") & vbCrLf
        CreaEseguiSpExport(Ssql)

        Exit Sub
errExit:
        MsgBox(Err.Description)

        Spegni(Nome_Database, "IvaTabellaContiUtili")
        Resume Next

    End Sub

    ''' <summary>
    ''' Copies IvaTipoTrattamento with five columns: IdAutoNumber, Sigla, Tipo, Descrizione and
    ''' DetrazioneIva.
    ''' </summary>
    Public Sub Export_IvaTipoTrattamento(ByRef Nome_Database As String)
        On Error GoTo errExit

        Err.Clear()

        Ssql = vbCrLf & F_Accendi(Nome_Database, "IvaTipoTrattamento")

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[IvaTipoTrattamento] ("
        Ssql = Ssql & vbCrLf & "IdAutoNumber"
        Ssql = Ssql & vbCrLf & " ,Sigla"
        Ssql = Ssql & vbCrLf & " ,Tipo"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,DetrazioneIva"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdAutoNumber"
        Ssql = Ssql & vbCrLf & " ,Sigla"
        Ssql = Ssql & vbCrLf & " ,Tipo"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,DetrazioneIva"
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[IvaTipoTrattamento]"

        Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "IvaTipoTrattamento") & vbCrLf
        CreaEseguiSpExport(Ssql)

        Exit Sub
errExit:
        MsgBox(Err.Description)

        Spegni(Nome_Database, "IvaTipoTrattamento")
        Resume Next

    End Sub

    ''' <summary>
    ''' Copies IvaTraCorrispettivi with two columns; with Nome_Database "Dest" and Nome_Db "Src" the
    ''' core reads INSERT INTO [Dest].[dbo].[IvaTraCorrispettivi] ( IdAutoNumber ,idtipo ) SELECT
    ''' IdAutoNumber ,idtipo from [Src].[dbo].[IvaTraCorrispettivi].
    ''' </summary>
    Public Sub Export_IvaTraCorrispettivi(ByRef Nome_Database As String)
        On Error GoTo errExit

        Err.Clear()

        Ssql = vbCrLf & F_Accendi(Nome_Database, "IvaTraCorrispettivi")

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[IvaTraCorrispettivi] ("
        Ssql = Ssql & vbCrLf & "IdAutoNumber"
        Ssql = Ssql & vbCrLf & " ,idtipo"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdAutoNumber"
        Ssql = Ssql & vbCrLf & " ,idtipo"
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[IvaTraCorrispettivi]"

        Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "IvaTraCorrispettivi") & vbCrLf
        ' As in every routine, the whole batch, including the F_Accendi and F_Spegni text, is
        ' executed in one call.
        CreaEseguiSpExport(Ssql)

        Exit Sub
errExit:
        MsgBox(Err.Description)

        Spegni(Nome_Database, "IvaTraCorrispettivi")
        Resume Next

    End Sub

    ''' <summary>
    ''' Copies IvaTrattamento with eight columns; it adds Articolo, Aliquota and QuotaDetrazione to
    ''' the columns it shares with IvaTipoTrattamento.
    ''' </summary>
    Public Sub Export_IvaTrattamento(ByRef Nome_Database As String)
        On Error GoTo errExit

        Err.Clear()

        Ssql = vbCrLf & F_Accendi(Nome_Database, "IvaTrattamento")

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[IvaTrattamento] ("
        Ssql = Ssql & vbCrLf & "IdAutoNumber"
        Ssql = Ssql & vbCrLf & " ,Sigla"
        Ssql = Ssql & vbCrLf & " ,Tipo"
        Ssql = Ssql & vbCrLf & " ,Articolo"
        Ssql = Ssql & vbCrLf & " ,Aliquota"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,DetrazioneIva"
        Ssql = Ssql & vbCrLf & " ,QuotaDetrazione"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdAutoNumber"
        Ssql = Ssql & vbCrLf & " ,Sigla"
        Ssql = Ssql & vbCrLf & " ,Tipo"
        Ssql = Ssql & vbCrLf & " ,Articolo"
        Ssql = Ssql & vbCrLf & " ,Aliquota"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,DetrazioneIva"
        Ssql = Ssql & vbCrLf & " ,QuotaDetrazione"
        ' The source list ends here, and the eight names above match the insert list position by
        ' position.
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[IvaTrattamento]"

        Ssql = Ssql & vbCrLf & F_Spegni(Nome_Database, "IvaTrattamento") & vbCrLf
        CreaEseguiSpExport(Ssql)

        Exit Sub
errExit:
        MsgBox(Err.Description)

        Spegni(Nome_Database, "IvaTrattamento")
        ' This is the last routine's Resume Next, with the same effect as above: after an
        ' execution failure control reaches Exit Sub and the sub ends.
        Resume Next

    End Sub

End Module
