' Prepares the local database for export by creating two tables if they are missing, dropping a
' stored procedure whose name is built from NomePc, and stamping site keys on rows in many tables.
' F_MemorizzaIndici runs these steps in a fixed order. The CREATE TABLE statements run first
' through cn.Execute, then the procedure is dropped, then a long batch of UPDATE statements is
' built up in sSql and passed as one string to CreaEseguiSpExport. The batch fills
' ComodoAutoNumberSede and idSedeLocale from the module-level Id_SedeGlobale. Errors are skipped
' at each step instead of being passed back to the caller.
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Data.OleDb


Partial Module ImportaInHq1



    ''' <summary>
    ''' Takes no arguments and returns nothing; it works only through module-level state: the open
    ''' connection cn, the shared strings sSql and sql, the machine name NomePc and the site number
    ''' Id_SedeGlobale. Most UPDATEs are guarded by IS NULL, so calling this again only stamps rows
    ''' added since the last call. The finanziatore statement is the exception and rewrites every
    ''' row each time.
    ''' </summary>
    Public Sub F_MemorizzaIndici()


        ' From here on, any runtime error skips to the next statement. When a table already
        ' exists, its CREATE TABLE fails and is skipped, and the existing table and its data stay
        ' as they are. This is what lets the routine run on every start.
        On Error Resume Next
        ' The column list ends with ComodoAutoNumberSede and idSedeLocale, which the batch below
        ' fills for this table. Because the table must exist before the batch refers to it, it is
        ' created first. IdAutonumber is an IDENTITY starting at 1 with step 1, so rows are
        ' numbered 1, 2, 3 and so on.
        sSql = "CREATE TABLE  ControlloProceduraAcquisti("
        sSql = sSql & vbCrLf & " IdAutonumber int NOT NULL  IDENTITY(1,1) "
        sSql = sSql & vbCrLf & " ,DutyDate smalldatetime NULL"
        sSql = sSql & vbCrLf & " ,IdSede int NULL"
        sSql = sSql & vbCrLf & " ,IdConto int NULL"
        sSql = sSql & vbCrLf & " ,IdFornitore int NULL"
        sSql = sSql & vbCrLf & " ,IdProcedura int NULL"
        ' Descrizione holds up to 250 Unicode characters. Quantita, Prezzo and both amount columns
        ' keep two decimals with 19 digits of precision.
        sSql = sSql & vbCrLf & " ,Descrizione nvarchar (250)  NULL"
        sSql = sSql & vbCrLf & " ,IdValuta int NULL"
        sSql = sSql & vbCrLf & " ,Quantita numeric (19,2)  NULL"
        sSql = sSql & vbCrLf & " ,Prezzo numeric (19,2)  NULL"
        sSql = sSql & vbCrLf & " ,Amount numeric (19,2)  NULL"
        sSql = sSql & vbCrLf & " ,AmountEuro numeric (19,2)  NULL"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede int NULL"
        sSql = sSql & vbCrLf & " ,idSedeLocale int NULL"
        sSql = sSql & vbCrLf & " )"

        ' Runs the CREATE TABLE straight away on cn instead of adding it to the batch. The table
        ' therefore exists before the UPDATE on ControlloProceduraAcquisti is built and sent.
        cn.Execute(sSql)




        ' Same pattern as above for a second table. IDTransazione is the IDENTITY that the batch
        ' multiplies by 1000, so as an int it limits stamped keys to transaction numbers up to
        ' 2147483; above that the product no longer fits in int.
        sSql = "CREATE TABLE  partitadoppiaFiFo("
        sSql = sSql & vbCrLf & " IDTransazione int NOT NULL  IDENTITY(1,1) "
        ' NumeroTransazioneTemp is text while NumeroTransazione is an int, so the same table can
        ' hold a text number alongside the numeric one.
        sSql = sSql & vbCrLf & " ,NumeroTransazioneTemp nvarchar (50)  NULL"
        sSql = sSql & vbCrLf & " ,NumeroTransazione int NULL"
        sSql = sSql & vbCrLf & " ,DataTransazione datetime NULL"
        sSql = sSql & vbCrLf & " ,IDConto int NULL"
        sSql = sSql & vbCrLf & " ,IDContatto int NULL"
        sSql = sSql & vbCrLf & " ,IdValuta int NULL"
        ' Amount columns use four decimals. DValuta and AValuta further down use DECIMAL(18,2),
        ' and the two rate columns TassoReport and TassoCambio keep six decimals. Narrowing any of
        ' these changes how stored values are rounded.
        sSql = sSql & vbCrLf & " ,ImportoDepositi numeric (19, 4)  NULL"
        sSql = sSql & vbCrLf & " ,ImportoPrelievi numeric (19, 4)  NULL"
        sSql = sSql & vbCrLf & " ,Description nvarchar (60)  NULL"
        sSql = sSql & vbCrLf & " ,Ref_Nr nvarchar (50)  NULL"
        sSql = sSql & vbCrLf & " ,EuroDepositi numeric (19, 4)  NULL"
        sSql = sSql & vbCrLf & " ,EuroPrelievi numeric (19, 4)  NULL"
        sSql = sSql & vbCrLf & " ,IdProgetto int NULL"
        sSql = sSql & vbCrLf & " ,DataReport datetime NULL"
        sSql = sSql & vbCrLf & " ,Spunta smallint NULL"
        sSql = sSql & vbCrLf & " ,Correzione smallint NULL"
        sSql = sSql & vbCrLf & " ,Definito smallint NULL"
        sSql = sSql & vbCrLf & " ,IdSede int NULL"
        sSql = sSql & vbCrLf & " ,IdProgettoAdmin int NULL"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede int NULL"
        sSql = sSql & vbCrLf & " ,idSedeLocale int NULL"
        sSql = sSql & vbCrLf & " ,idprogettorendiconto int NULL"
        sSql = sSql & vbCrLf & " ,idgruppo int NULL"
        sSql = sSql & vbCrLf & " ,SezIva int NULL"
        sSql = sSql & vbCrLf & " ,TipoIva nvarchar (2)  NULL"
        sSql = sSql & vbCrLf & " ,NumeroFattura int NULL"
        sSql = sSql & vbCrLf & " ,NumeroFatturaAcquisto nvarchar (15)  NULL"
        sSql = sSql & vbCrLf & " ,DataFattura datetime NULL"
        sSql = sSql & vbCrLf & " ,TraIva int NULL"
        sSql = sSql & vbCrLf & " ,Aliquota float   NULL"
        sSql = sSql & vbCrLf & " ,QuotaDeduzione float   NULL"
        sSql = sSql & vbCrLf & " ,IdSedeCompetenza int NULL"
        sSql = sSql & vbCrLf & " ,IdSedeAmm int NULL"
        sSql = sSql & vbCrLf & " ,IsoValuta nvarchar (5)  NULL"
        ' IdStato is the only NOT NULL column besides the identity. It defaults to 0, so an INSERT
        ' that leaves it out stores 0 instead of failing.
        sSql = sSql & vbCrLf & " ,IdStato int NOT NULL  DEFAULT (0)"
        sSql = sSql & vbCrLf & " ,badge nvarchar (20)  NULL"
        sSql = sSql & vbCrLf & " ,IdImpegnoDettaglio int NULL"
        sSql = sSql & vbCrLf & " ,IdOrigine int NULL"
        sSql = sSql & vbCrLf & " ,DContab numeric (19, 4)  NULL"
        sSql = sSql & vbCrLf & " ,AContab numeric (19, 4)  NULL"
        sSql = sSql & vbCrLf & " ,TassoReport numeric (19, 6)  NULL"
        sSql = sSql & vbCrLf & " ,DValuta DECIMAL (18,2)  NULL"
        sSql = sSql & vbCrLf & " ,AValuta DECIMAL (18,2)  NULL"
        sSql = sSql & vbCrLf & " ,TassoCambio numeric (19, 6)  NULL"
        sSql = sSql & vbCrLf & " ,DareRendiconto numeric (19, 4)  NULL"
        sSql = sSql & vbCrLf & " ,AvereRendiconto numeric (19, 4)  NULL"
        sSql = sSql & vbCrLf & " ,NumeroTransazioneCosto int NULL"
        sSql = sSql & vbCrLf & " ,IdSedeCosto int NULL"
        sSql = sSql & vbCrLf & " )"
        ' Executed immediately for the same reason as the first table: the batch later updates
        ' partitadoppiaFiFo, so the table has to exist before then.
        cn.Execute(sSql)


        ' Keeps skip-on-error active for the drop, so a procedure that does not exist yet does not
        ' stop the routine.
        On Error Resume Next
        ' The name is Sp_ExpTabella followed by NomePc inside square brackets. The brackets
        ' delimit the identifier, so a machine name with characters such as hyphens still forms a
        ' valid name. The trailing line break is just part of the text sent.
        sql = " DROP PROCEDURE [Sp_ExpTabella" & NomePc & "]" & vbCrLf
        cn.Execute(sql)


        ' Errors from here on jump to L0, which resumes at the statement after the one that
        ' failed. The result matches Resume Next, but it goes through the label.
        On Error GoTo L0
        ' Resets sSql before the batch is built. Each statement below starts with vbCrLf, so the
        ' batch begins with an empty line, and every UPDATE sits on its own line with no
        ' semicolons.
        sSql = ""
        ' Key pattern used for most tables: local key times 1000 plus the site number. For
        ' example, IdAutonumber 37 at site 5 gives 37005. While Id_SedeGlobale stays between 0 and
        ' 999, the last three digits give the site and the rest give the local key, so equal local
        ' keys from different sites do not collide.
        sSql = sSql & vbCrLf & "Update AreeGeografiche set ComodoAutoNumberSede= (IdAutonumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        ' The second statement of each pair records the owning site in idSedeLocale, again only on
        ' rows where it is still NULL.
        sSql = sSql & vbCrLf & "Update AreeGeografiche set  IdSedelocale=  " & Id_SedeGlobale & " Where IdSedelocale IS NULL"
        ' Id_SedeGlobale is joined into the SQL as text, so its string form must be a valid
        ' numeric literal for every statement in the batch to parse.
        sSql = sSql & vbCrLf & "Update banche set ComodoAutoNumberSede=(idBanca* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update banche set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"
        ' BancheSedi is keyed on idBanca like banche. If two BancheSedi rows share an idBanca,
        ' they get the same ComodoAutoNumberSede.
        sSql = sSql & vbCrLf & "Update BancheSedi set ComodoAutoNumberSede= (idBanca* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update BancheSedi set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"
        sSql = sSql & vbCrLf & "Update beneficiari set ComodoAutoNumberSede= (idbeneficiari* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update beneficiari set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"
        ' Tables use different key columns (idTipoConto here, idbeneficiari above). Each statement
        ' must name that table's own identity or key column for the multiply-and-add to give one
        ' value per row.
        sSql = sSql & vbCrLf & "Update bilanciomastri set ComodoAutoNumberSede= (idTipoConto* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update bilanciomastri set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"
        sSql = sSql & vbCrLf & "Update BustePagaLocoLocalCharges set Comodoautonumbersede= (idAutonumber* 1000) + " & Id_SedeGlobale & " Where Comodoautonumbersede IS NULL"
        sSql = sSql & vbCrLf & "Update BustePagaLocoLocalCharges set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"
        sSql = sSql & vbCrLf & "Update cashbalance set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update cashbalance set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"
        ' Cespiti only gets idSedeLocale. No ComodoAutoNumberSede is set for it in this batch.
        sSql = sSql & vbCrLf & "Update Cespiti set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"
        sSql = sSql & vbCrLf & "Update CespitiAmmortamenti set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update CespitiAmmortamenti set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"
        sSql = sSql & vbCrLf & "Update CespitiGareOfferte set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update CespitiGareOfferte set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"
        ' Some tables use a plain id as key. The result is the same: for example, id 4 at site 12
        ' gives 4012.
        sSql = sSql & vbCrLf & "Update CespitiProceduraAcquisti set ComodoAutoNumberSede= (id* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update CespitiProceduraAcquisti set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        sSql = sSql & vbCrLf & "Update CespitiOfferte set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"

        sSql = sSql & vbCrLf & "Update CespitiOfferte set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        sSql = sSql & vbCrLf & "Update CespitiConservazione set ComodoAutoNumberSede= (id* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"

        sSql = sSql & vbCrLf & "Update CespitiConservazione set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        sSql = sSql & vbCrLf & "Update CondizioniPagamento set ComodoAutoNumberSede= (idPagamento* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update CondizioniPagamento set  idsedelocale=  " & Id_SedeGlobale & " Where idsedelocale IS NULL"

        sSql = sSql & vbCrLf & "Update CondizioniPagamentoDecorrenza set ComodoAutoNumberSede= (idDecorrenza* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update CondizioniPagamentoDecorrenza set  idsedelocale=  " & Id_SedeGlobale & " Where idsedelocale IS NULL"

        sSql = sSql & vbCrLf & "Update CondizioniPagamentoTipoIncasso set ComodoAutoNumberSede= (idTipoRimessa* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update CondizioniPagamentoTipoIncasso set  idsedelocale=  " & Id_SedeGlobale & " Where idsedelocale IS NULL"

        ' contattidaelenco takes its stamp from idFunzione, the same column used for funzione
        ' further down. Equal idFunzione values in the two tables therefore produce equal stamps.
        sSql = sSql & vbCrLf & "Update contattidaelenco set ComodoAutoNumberSede= (idFunzione* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update contattidaelenco set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        sSql = sSql & vbCrLf & "Update ContiForfait set ComodoAutoNumberSede= (idAutonumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update ContiForfait set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        sSql = sSql & vbCrLf & "Update contributi set ComodoAutoNumberSede= (idContributo* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update contributi set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' Fills the columns of the table created at the top of this routine. For example, its
        ' first row (IdAutonumber 1) at site 7 gets 1007 and idSedeLocale 7.
        sSql = sSql & vbCrLf & "Update ControlloProceduraAcquisti set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update ControlloProceduraAcquisti set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        sSql = sSql & vbCrLf & "Update Comuni set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update Comuni set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        sSql = sSql & vbCrLf & "Update countryrapresentative set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update countryrapresentative set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        sSql = sSql & vbCrLf & "Update datereport set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update datereport set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        sSql = sSql & vbCrLf & "Update dizionario set ComodoAutoNumberSede= (id* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update dizionario set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' elencosedi rows get a stamp from idSede as well, so the site list itself follows the
        ' same key-times-1000 scheme.
        sSql = sSql & vbCrLf & "Update elencosedi set ComodoAutoNumberSede= (idSede* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update elencosedi set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        sSql = sSql & vbCrLf & "Update ElencoSediDipendenze set ComodoAutoNumberSede= (idDipendenze* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update ElencoSediDipendenze set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' This statement has no IS NULL guard and no site offset. Every finanziatore row gets
        ' ComodoAutoNumberSede equal to idFinanziatore on each run, so values set another way are
        ' overwritten.
        sSql = sSql & vbCrLf & "Update finanziatore set ComodoAutoNumberSede= idFinanziatore"
        sSql = sSql & vbCrLf & "Update finanziatore set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        sSql = sSql & vbCrLf & "Update funzione set ComodoAutoNumberSede= (idFunzione* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update funzione set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        sSql = sSql & vbCrLf & "Update indirizzomail set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update indirizzomail set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        sSql = sSql & vbCrLf & "Update info_amministrative set ComodoAutoNumberSede= (idInfoAmministrative* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update info_amministrative set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' The column is written ComodoAutonumberSede here and in other casings elsewhere. The same
        ' name is used in both SET and WHERE, so each statement checks the column it writes.
        sSql = sSql & vbCrLf & "Update macroconticoge set ComodoAutonumberSede= (idMacro* 1000) + " & Id_SedeGlobale & " Where ComodoAutonumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update macroconticoge set  IdSedeLocale=  " & Id_SedeGlobale & " Where IdSedeLocale IS NULL"

        sSql = sSql & vbCrLf & "Update NoteDiDebito set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update NoteDiDebito set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"


        ' The three partitadoppia variants are all stamped from idTransazione. partitadoppiaFiFo
        ' is the one created above, so its rows get stamps as soon as they exist.
        sSql = sSql & vbCrLf & "Update partitadoppiaExtra set ComodoAutoNumberSede= (idTransazione* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update partitadoppiaExtra set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        sSql = sSql & vbCrLf & "Update partitadoppiaFiFo set ComodoAutoNumberSede= (idTransazione* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update partitadoppiaFiFo set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        sSql = sSql & vbCrLf & "Update partitadoppiaIntra set ComodoAutoNumberSede= (idTransazione* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update partitadoppiaIntra set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' PartitaDoppiaValuta only gets idSedeLocale; no ComodoAutoNumberSede is written for it
        ' here.
        sSql = sSql & vbCrLf & "Update PartitaDoppiaValuta set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' Personale uses idPersona. Its two dependent tables below use their own idAutoNumber, so
        ' a detail row's stamp is not derived from its person's stamp.
        sSql = sSql & vbCrLf & "Update Personale set ComodoAutoNumberSede= (idPersona* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update Personale set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"
        sSql = sSql & vbCrLf & "Update PersonaleAcconti set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update PersonaleAcconti set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"
        sSql = sSql & vbCrLf & "Update Personaledettagli set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update Personaledettagli set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        sSql = sSql & vbCrLf & "Update Previsionale set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update Previsionale set  idsedelocale=  " & Id_SedeGlobale & " Where idsedelocale IS NULL"

        sSql = sSql & vbCrLf & "Update progettiarchivio set ComodoAutoNumberSede= (id* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update progettiarchivio set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' Table names with an accented à are written without brackets. T-SQL accepts Unicode
        ' letters in regular identifiers, so these names must match the server's table names
        ' exactly, accent included.
        sSql = sSql & vbCrLf & "Update ProgettiAttività set ComodoAutoNumberSede= (idAutonumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update ProgettiAttività set  idsedelocale=  " & Id_SedeGlobale & " Where idsedelocale IS NULL"

        sSql = sSql & vbCrLf & "Update ProgettiDettaglioAttività set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update ProgettiDettaglioAttività set  idsedelocale=  " & Id_SedeGlobale & " Where idsedelocale IS NULL"

        sSql = sSql & vbCrLf & "Update ProgettiDettaglioImmobilizzi set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update ProgettiDettaglioImmobilizzi set  idsedelocale=  " & Id_SedeGlobale & " Where idsedelocale IS NULL"

        sSql = sSql & vbCrLf & "Update progettiLotti set ComodoAutoNumberSede= (id* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update progettiLotti set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' Mixed names such as ProgettiProposta_AttivitàBudget (Proposta, not Proposte) refer to
        ' tables exactly as spelled. Changing a letter would point the statement at a different
        ' table name.
        sSql = sSql & vbCrLf & "Update ProgettiProposta_AttivitàBudget set ComodoAutoNumberSede= (idAutonumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update ProgettiProposta_AttivitàBudget set  idsedelocale=  " & Id_SedeGlobale & " Where idsedelocale IS NULL"

        sSql = sSql & vbCrLf & "Update Progettiproposte set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update Progettiproposte set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        sSql = sSql & vbCrLf & "Update ProgettiProposte_1ObiettivoGenerale set ComodoAutoNumberSede= (idAutonumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update ProgettiProposte_1ObiettivoGenerale set  idsedelocale=  " & Id_SedeGlobale & " Where idsedelocale IS NULL"

        sSql = sSql & vbCrLf & "Update ProgettiProposte_2ObiettivoSpecifico set ComodoAutoNumberSede= (idAutonumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update ProgettiProposte_2ObiettivoSpecifico set  idsedelocale=  " & Id_SedeGlobale & " Where idsedelocale IS NULL"

        sSql = sSql & vbCrLf & "Update ProgettiProposte_Attività set ComodoAutoNumberSede= (idAutonumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update ProgettiProposte_Attività set  idsedelocale=  " & Id_SedeGlobale & " Where idsedelocale IS NULL"

        sSql = sSql & vbCrLf & "Update ProgettiProposte_AttivitàDettaglio set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update ProgettiProposte_AttivitàDettaglio set  idsedelocale=  " & Id_SedeGlobale & " Where idsedelocale IS NULL"

        sSql = sSql & vbCrLf & "Update Progettiproposte_beneficiari set ComodoAutoNumberSede= (idautonumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update Progettiproposte_beneficiari set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' Lower-case comodoautonumbersede is used in both SET and WHERE, like the neighbouring
        ' ProgettiProposte statements.
        sSql = sSql & vbCrLf & "Update ProgettiProposte_CondizioniEsterne set comodoautonumbersede= (idAutonumber* 1000) + " & Id_SedeGlobale & " Where comodoautonumbersede IS NULL"
        sSql = sSql & vbCrLf & "Update ProgettiProposte_CondizioniEsterne set  idsedelocale=  " & Id_SedeGlobale & " Where idsedelocale IS NULL"

        sSql = sSql & vbCrLf & "Update ProgettiProposte_Conti set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update ProgettiProposte_Conti set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        sSql = sSql & vbCrLf & "Update Progettiproposte_contributi set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update Progettiproposte_contributi set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"


        sSql = sSql & vbCrLf & "Update Progettiproposte_datereport set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update Progettiproposte_datereport set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        sSql = sSql & vbCrLf & "Update ProgettiProposte_FontiVerifica set comodoautonumbersede= (idAutonumber* 1000) + " & Id_SedeGlobale & " Where comodoautonumbersede IS NULL"
        sSql = sSql & vbCrLf & "Update ProgettiProposte_FontiVerifica set  idsedelocale=  " & Id_SedeGlobale & " Where idsedelocale IS NULL"

        sSql = sSql & vbCrLf & "Update ProgettiProposte_Indicatori set comodoautonumbersede= (idAutonumber* 1000) + " & Id_SedeGlobale & " Where comodoautonumbersede IS NULL"
        sSql = sSql & vbCrLf & "Update ProgettiProposte_Indicatori set  idsedelocale=  " & Id_SedeGlobale & " Where idsedelocale IS NULL"

        sSql = sSql & vbCrLf & "Update Progettiproposte_info_amministrative set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update Progettiproposte_info_amministrative set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        sSql = sSql & vbCrLf & "Update Progettiproposte_personale set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update Progettiproposte_personale set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        sSql = sSql & vbCrLf & "Update ProgettiProposte_RisultatiAttesi set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update ProgettiProposte_RisultatiAttesi set  idsedelocale=  " & Id_SedeGlobale & " Where idsedelocale IS NULL"

        sSql = sSql & vbCrLf & "Update Progettiproposte_teamprogetti set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update Progettiproposte_teamprogetti set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        sSql = sSql & vbCrLf & "Update progettiServizi set ComodoAutoNumberSede= (id* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update progettiServizi set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        sSql = sSql & vbCrLf & "Update ProventiForfait set ComodoAutoNumberSede= (idAutonumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update ProventiForfait set  idsedelocale=  " & Id_SedeGlobale & " Where idsedelocale IS NULL"

        sSql = sSql & vbCrLf & "Update ProventiPartners set ComodoAutoNumberSede= (idAutonumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update ProventiPartners set  idsedelocale=  " & Id_SedeGlobale & " Where idsedelocale IS NULL"

        sSql = sSql & vbCrLf & "Update ProventiRicavi set ComodoAutoNumberSede= (idAutonumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update ProventiRicavi set  idsedelocale=  " & Id_SedeGlobale & " Where idsedelocale IS NULL"


        ' Lookup tables such as ruoloong, settori, sottosettori and stati each follow the same
        ' two-statement pattern with their own key columns.
        sSql = sSql & vbCrLf & "Update ruoloong set ComodoAutoNumberSede= (idRuolo* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update ruoloong set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        sSql = sSql & vbCrLf & "Update settore set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update settore set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        sSql = sSql & vbCrLf & "Update settori set ComodoAutoNumberSede= (idSettore* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update settori set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        sSql = sSql & vbCrLf & "Update sottosettori set ComodoAutoNumberSede= (idSottoTipo* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update sottosettori set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        sSql = sSql & vbCrLf & "Update stati set ComodoAutoNumberSede= (idStato* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update stati set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        sSql = sSql & vbCrLf & "Update teamprogetti set ComodoAutoNumberSede= (idTeam* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update teamprogetti set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        sSql = sSql & vbCrLf & "Update tipo_infoamministrative set ComodoAutoNumberSede= (idTipoInfoAmm* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update tipo_infoamministrative set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"


        ' From here, several header tables copy the key unchanged, with no times 1000 and no site
        ' offset. For example, IdAcquisto 37 gives 37 at every site. Rows from different sites
        ' with the same key can therefore end up with the same ComodoAutoNumberSede.
        sSql = sSql & vbCrLf & "Update Acquisti set ComodoAutoNumberSede=IdAcquisto Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update Acquisti set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"
        ' AcquistiPagamenti goes back to the site-offset pattern even though Acquisti uses the
        ' plain key, so payment rows and purchase rows follow different numbering rules.
        sSql = sSql & vbCrLf & "Update AcquistiPagamenti set ComodoAutoNumberSede=(idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update AcquistiPagamenti set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"


        ' bustetesta copies idbusta directly, while bustedettaglio below uses id times 1000 plus
        ' the site. Headers and details are therefore numbered differently.
        sSql = sSql & vbCrLf & "Update bustetesta set ComodoAutoNumberSede=idbusta Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update bustetesta set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        sSql = sSql & vbCrLf & "Update bustedettaglio set ComodoAutoNumberSede=(id* 1000) + " & Id_SedeGlobale & "  Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update bustedettaglio set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' BustePagaIrpef uses the offset pattern on idAutoNumber, like BustePagaLocoLocalCharges
        ' further up.
        sSql = sSql & vbCrLf & "Update BustePagaIrpef set Comodoautonumbersede=(idAutoNumber* 1000) + " & Id_SedeGlobale & "Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update BustePagaIrpef set  idsedelocale=  " & Id_SedeGlobale & " Where idsedelocale IS NULL"


        sSql = sSql & vbCrLf & "Update BusteTestaPagamento set ComodoAutoNumberSede=(id* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update BusteTestaPagamento set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' Contatti, conti and gruppicoge all copy their own key column directly, with the IS NULL
        ' guard.
        sSql = sSql & vbCrLf & "Update Contatti set ComodoAutoNumberSede=IdContatto Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update Contatti set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        sSql = sSql & vbCrLf & "Update conti set ComodoAutoNumberSede=IdConto Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update conti set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        sSql = sSql & vbCrLf & "Update gruppicoge set ComodoAutoNumberSede=idgruppo Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update gruppicoge set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' PercipientiTesta copies idPercipienti directly. Its detail, Irpef and payment tables
        ' below use the offset pattern.
        sSql = sSql & vbCrLf & "Update PercipientiTesta set ComodoAutoNumberSede=idPercipienti Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update PercipientiTesta set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"


        sSql = sSql & vbCrLf & "Update PercipientiDettaglio set ComodoAutoNumberSede=(id* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update PercipientiDettaglio set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        sSql = sSql & vbCrLf & "Update PercipientiIrpef set ComodoautonumberSede=(idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update PercipientiIrpef set  IdSedeLocale=  " & Id_SedeGlobale & " Where IdSedeLocale IS NULL"


        sSql = sSql & vbCrLf & "Update PercipientiTestaPagamento set ComodoAutoNumberSede=(id* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update PercipientiTestaPagamento set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"


        ' progetti copies id directly, while progettiarchivio, progettiLotti and progettiServizi
        ' above use id times 1000 plus the site.
        sSql = sSql & vbCrLf & "Update progetti set ComodoAutoNumberSede=id Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update progetti set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"


        sSql = sSql & vbCrLf & "Update tipi_di_conto set ComodoAutoNumberSede=IDTipoConto Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update tipi_di_conto set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' transfershq and valute copy their ID column directly into ComodoAutoNumberSede.
        sSql = sSql & vbCrLf & "Update transfershq set ComodoAutoNumberSede=ID Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update transfershq set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"


        sSql = sSql & vbCrLf & "Update valute set ComodoAutoNumberSede=ID Where ComodoAutoNumberSede IS NULL"
        sSql = sSql & vbCrLf & "Update valute set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"


        ' valuteLoco only gets idSedeLocale and no ComodoAutoNumberSede.
        sSql = sSql & vbCrLf & "Update valuteLoco set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' partitadoppia is the one table whose idSedeLocale comes from its own idsede column
        ' instead of Id_SedeGlobale, so each row keeps the site it already records. Rows whose
        ' idsede is NULL stay NULL.
        sSql = sSql & vbCrLf & "Update partitadoppia set  idSedeLocale=  idsede  Where idSedeLocale IS NULL"

        ' None of the UPDATEs runs before this call; the whole text is handed over at once. If
        ' this call raises an error, control passes to L0 and the routine ends.
        CreaEseguiSpExport(sSql)

        ' Leaves before the handler so normal flow does not reach Resume Next, which raises an
        ' error when no error is being handled.
        Exit Sub

' Handler for the part after On Error GoTo L0. It clears the error and continues with the
' statement after the failing one, so a failure while building or sending the batch does not reach
' the caller.
L0:
        Resume Next
    End Sub


End Module
