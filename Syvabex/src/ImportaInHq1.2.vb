' Builds one batch of UPDATE statements that stamp each exported table's rows with a cross-branch
' key in ComodoAutoNumberSede and the local branch id in idSedeLocale. It then hands the batch to
' CreaEseguiSpExport and drops the procedure named after NomePc through cn. The method works
' through module-level state shared with the rest of ImportaInHq1: Ssql, sql, cn, Id_SedeGlobale
' and NomePc are read or overwritten here. So Id_SedeGlobale must already hold this branch's id,
' and cn must be open, before the call. Most tables get a key statement followed by a branch
' statement, while a few get the branch statement only. The key formula varies by table: id * 1000
' + branch, the raw id, or a constant.
Partial Module ImportaInHq1

    ''' <summary>
    ''' Stamps every exported table with two values before the data goes to headquarters:
    ''' ComodoAutoNumberSede, a key meant to stay distinct across branches, and idSedeLocale, the
    ''' branch id. All statements are collected into one text batch and run together at the end.
    ''' </summary>
    Public Sub F_MemorizzaIndici()

        ' Ssql is not local to this method, so it is cleared first; otherwise text left from an
        ' earlier build would be run along with this batch.
        Ssql = ""
        ' Key rule: own id * 1000 + branch id. Example: IdAutonumber 42 at branch 7 gives 42*1000
        ' + 7 = 42007, and key \ 1000 = 42, key Mod 1000 = 7. Keys stay apart only while
        ' Id_SedeGlobale is within 0 to 999: with branch 1000, id 41 gives 42000, the same key as
        ' id 42 at branch 0. Id_SedeGlobale is pasted into the SQL as literal text, so it must
        ' format as a plain integer.
        Ssql = Ssql & vbCrLf & "Update AreeGeografiche set ComodoAutoNumberSede= (IdAutonumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        ' Only rows still NULL are stamped, for the key and for the branch alike. Rows stamped on
        ' an earlier run keep their values, so running the batch again changes only new rows.
        Ssql = Ssql & vbCrLf & "Update AreeGeografiche set  IdSedelocale=  " & Id_SedeGlobale & " Where IdSedelocale IS NULL"

        ' For banche, idBanca 3 at branch 7 gives 3 * 1000 + 7 = 3007. The same idBanca 3 at
        ' branch 9 gives 3009, so the two rows keep distinct keys once they meet at headquarters.
        Ssql = Ssql & vbCrLf & "Update banche set ComodoAutoNumberSede=(idBanca* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        ' The branch statement does not depend on the key statement. A row whose key was already
        ' set but whose idSedeLocale is still NULL gets the branch id here.
        Ssql = Ssql & vbCrLf & "Update banche set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' This key is built from idBanca rather than from a row id of this table, so rows that
        ' share an idBanca get the same key.
        Ssql = Ssql & vbCrLf & "Update BancheSedi set ComodoAutoNumberSede= (idBanca* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        ' Within each pair, neither statement reads the column the other writes. Running the key
        ' statement before or after the branch statement gives the same result.
        Ssql = Ssql & vbCrLf & "Update BancheSedi set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"


        ' If idbeneficiari is NULL on a row, idbeneficiari * 1000 + branch is NULL in SQL. That
        ' row's key stays NULL and the row is picked up again on the next run.
        Ssql = Ssql & vbCrLf & "Update beneficiari set ComodoAutoNumberSede= (idbeneficiari* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update beneficiari set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' bilanciomastri takes its key from idTipoConto rather than from a row id. Any rows that
        ' share an idTipoConto at this branch get the same key, as in BancheSedi.
        Ssql = Ssql & vbCrLf & "Update bilanciomastri set ComodoAutoNumberSede= (idTipoConto* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update bilanciomastri set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' The key column is spelled Comodoautonumbersede here. The statement depends on column
        ' names being matched regardless of letter case, and the mixed spellings throughout this
        ' batch depend on that too.
        Ssql = Ssql & vbCrLf & "Update BustePagaLocoLocalCharges set Comodoautonumbersede= (idAutonumber* 1000) + " & Id_SedeGlobale & " Where Comodoautonumbersede IS NULL"
        Ssql = Ssql & vbCrLf & "Update BustePagaLocoLocalCharges set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' If idAutoNumber is an int column, id * 1000 leaves the int range for ids above
        ' 2,147,483, and SQL Server rejects the statement with an arithmetic overflow.
        Ssql = Ssql & vbCrLf & "Update cashbalance set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update cashbalance set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' CambiFissi, Cambi, Cespiti and PartitaDoppiaValuta get only the branch stamp; this batch
        ' gives them no ComodoAutoNumberSede.
        Ssql = Ssql & vbCrLf & "Update CambiFissi set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update Cambi set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' Cespiti rows get no key here. Import_Cespiti matches them on IdCespite, not on
        ' ComodoAutoNumberSede, both in its NOT EXISTS filter and in its per-row lookup.
        Ssql = Ssql & vbCrLf & "Update Cespiti set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' Import_CespitiAmmortamenti matches rows on this key both in its NOT EXISTS filter and in
        ' its row lookup. idAutoNumber 15 at branch 3 becomes 15003 and idAutoNumber 15 at branch
        ' 4 becomes 15004, so they are treated as two rows.
        Ssql = Ssql & vbCrLf & "Update CespitiAmmortamenti set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update CespitiAmmortamenti set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' Each key statement reads only columns of the row it updates. No statement depends on
        ' another table being stamped first, so tables can be reordered in the batch.
        Ssql = Ssql & vbCrLf & "Update CespitiGareOfferte set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update CespitiGareOfferte set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' CespitiProceduraAcquisti takes its key from a column named id rather than idAutoNumber.
        ' With the same formula, id 8 at branch 2 gives 8002.
        Ssql = Ssql & vbCrLf & "Update CespitiProceduraAcquisti set ComodoAutoNumberSede= (id* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update CespitiProceduraAcquisti set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update CespitiOfferte set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update CespitiOfferte set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' CespitiConservazione also uses id, so id 8 here at branch 2 gives 8002 as well. The two
        ' keys sit in different tables.
        Ssql = Ssql & vbCrLf & "Update CespitiConservazione set ComodoAutoNumberSede= (id* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update CespitiConservazione set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' CondizioniPagamento takes its key from idPagamento. With branch 7, idPagamento 3 becomes
        ' 3007.
        Ssql = Ssql & vbCrLf & "Update CondizioniPagamento set ComodoAutoNumberSede= (idPagamento* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        ' From here several tables spell the branch column idsedelocale in lower case. Each
        ' statement uses the same spelling in SET and in WHERE.
        Ssql = Ssql & vbCrLf & "Update CondizioniPagamento set  idsedelocale=  " & Id_SedeGlobale & " Where idsedelocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update CondizioniPagamentoDecorrenza set ComodoAutoNumberSede= (idDecorrenza* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update CondizioniPagamentoDecorrenza set  idsedelocale=  " & Id_SedeGlobale & " Where idsedelocale IS NULL"

        ' CondizioniPagamentoTipoIncasso takes its key from idTipoRimessa. Rows that share an
        ' idTipoRimessa at this branch get the same key.
        Ssql = Ssql & vbCrLf & "Update CondizioniPagamentoTipoIncasso set ComodoAutoNumberSede= (idTipoRimessa* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update CondizioniPagamentoTipoIncasso set  idsedelocale=  " & Id_SedeGlobale & " Where idsedelocale IS NULL"

        ' contattidaelenco is keyed on idFunzione, the same column funzione uses below. Inside
        ' contattidaelenco, rows with equal idFunzione share a key. Equal keys in the two tables
        ' never meet, because each lives in its own table.
        Ssql = Ssql & vbCrLf & "Update contattidaelenco set ComodoAutoNumberSede= (idFunzione* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update contattidaelenco set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update ContiForfait set ComodoAutoNumberSede= (idAutonumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update ContiForfait set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' contributi takes its key from idContributo. For example, idContributo 60 at branch 5
        ' gives 60005.
        Ssql = Ssql & vbCrLf & "Update contributi set ComodoAutoNumberSede= (idContributo* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update contributi set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update ControlloProceduraAcquisti set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update ControlloProceduraAcquisti set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update Comuni set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update Comuni set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update countryrapresentative set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update countryrapresentative set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update datereport set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update datereport set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update dizionario set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update dizionario set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' elencosedi takes its key from idSede, so idSede 12 at branch 7 gives 12007. The branch
        ' column stamped on the next line holds 7 for the same row.
        Ssql = Ssql & vbCrLf & "Update elencosedi set ComodoAutoNumberSede= (idSede* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update elencosedi set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' ElencoSediDipendenze takes its key from idDipendenze, in the same id * 1000 + branch
        ' form.
        Ssql = Ssql & vbCrLf & "Update ElencoSediDipendenze set ComodoAutoNumberSede= (idDipendenze* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update ElencoSediDipendenze set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' This statement has no WHERE clause. Every row is reset to its own idFinanziatore on each
        ' run, including rows already stamped, and the branch code is not added.
        Ssql = Ssql & vbCrLf & "Update finanziatore set ComodoAutoNumberSede= idFinanziatore"
        ' Unlike the key statement above it, this branch statement for finanziatore keeps the IS
        ' NULL guard. Branch ids already set are left alone, while keys are rewritten on every
        ' run.
        Ssql = Ssql & vbCrLf & "Update finanziatore set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"


        ' funzione is keyed on idFunzione. idFunzione 4 at branch 7 gives 4007 here, and 4007 in
        ' contattidaelenco too.
        Ssql = Ssql & vbCrLf & "Update funzione set ComodoAutoNumberSede= (idFunzione* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update funzione set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update indirizzomail set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update indirizzomail set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' info_amministrative takes its key from idInfoAmministrative, in the id * 1000 + branch
        ' form.
        Ssql = Ssql & vbCrLf & "Update info_amministrative set ComodoAutoNumberSede= (idInfoAmministrative* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update info_amministrative set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' macroconticoge spells the key ComodoAutonumberSede and the branch column IdSedeLocale.
        ' Both are matched regardless of case, as elsewhere in the batch.
        Ssql = Ssql & vbCrLf & "Update macroconticoge set ComodoAutonumberSede= (idMacro* 1000) + " & Id_SedeGlobale & " Where ComodoAutonumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update macroconticoge set  IdSedeLocale=  " & Id_SedeGlobale & " Where IdSedeLocale IS NULL"

        ' The key is the raw IdNota with no branch code. Here rows from different branches are
        ' told apart only by the key together with idSedeLocale.
        Ssql = Ssql & vbCrLf & "Update NoteDiDebito set ComodoAutoNumberSede= IdNota Where ComodoAutoNumberSede IS NULL"
        ' With this rule, IdNota 42 at branch 7 and IdNota 42 at branch 9 both get key 42. Only
        ' idSedeLocale, 7 or 9, set on this line, separates them.
        Ssql = Ssql & vbCrLf & "Update NoteDiDebito set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"


        ' Every unstamped row gets the same key, 0, so in this table ComodoAutoNumberSede does not
        ' tell rows apart.
        Ssql = Ssql & vbCrLf & "Update partitadoppiaExtra set ComodoAutoNumberSede= 0 Where ComodoAutoNumberSede IS NULL"
        ' On a later run the partitadoppiaExtra keys are already 0, not NULL, so the key statement
        ' above changes only rows added since.
        Ssql = Ssql & vbCrLf & "Update partitadoppiaExtra set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' partitadoppiaFiFo takes its key from idTransazione. Rows of the same transaction at this
        ' branch share a key.
        Ssql = Ssql & vbCrLf & "Update partitadoppiaFiFo set ComodoAutoNumberSede= (idTransazione* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update partitadoppiaFiFo set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' partitadoppiaIntra also uses idTransazione. idTransazione 5 at branch 2 gives 5002 in
        ' both FiFo and Intra, each in its own table.
        Ssql = Ssql & vbCrLf & "Update partitadoppiaIntra set ComodoAutoNumberSede= (idTransazione* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update partitadoppiaIntra set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' partitadoppiaMae spells the key ComodoautonumberSede and the branch column IdSedeLocale.
        ' The formula is the usual idAutonumber * 1000 + branch.
        Ssql = Ssql & vbCrLf & "Update partitadoppiaMae set ComodoautonumberSede= (idAutonumber* 1000) + " & Id_SedeGlobale & " Where ComodoautonumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update partitadoppiaMae set  IdSedeLocale=  " & Id_SedeGlobale & " Where IdSedeLocale IS NULL"

        ' Branch stamp only; see the note above CambiFissi.
        Ssql = Ssql & vbCrLf & "Update PartitaDoppiaValuta set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' Personale takes its key from idPersona. idPersona 250 at branch 11 gives 250011, and
        ' 250011 \ 1000 = 250 and 250011 Mod 1000 = 11 recover both parts.
        Ssql = Ssql & vbCrLf & "Update Personale set ComodoAutoNumberSede= (idPersona* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update Personale set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update PersonaleAcconti set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update PersonaleAcconti set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update Personaledettagli set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update Personaledettagli set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update Previsionale set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update Previsionale set  idsedelocale=  " & Id_SedeGlobale & " Where idsedelocale IS NULL"

        ' progettiarchivio takes its key from id rather than idAutoNumber.
        Ssql = Ssql & vbCrLf & "Update progettiarchivio set ComodoAutoNumberSede= (id* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update progettiarchivio set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' Table names containing à are sent exactly as written in the string. They must match the
        ' database object names character for character.
        Ssql = Ssql & vbCrLf & "Update ProgettiAttività set ComodoAutoNumberSede= (idAutonumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update ProgettiAttività set  idsedelocale=  " & Id_SedeGlobale & " Where idsedelocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update ProgettiDettaglioAttività set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update ProgettiDettaglioAttività set  idsedelocale=  " & Id_SedeGlobale & " Where idsedelocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update ProgettiDettaglioImmobilizzi set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update ProgettiDettaglioImmobilizzi set  idsedelocale=  " & Id_SedeGlobale & " Where idsedelocale IS NULL"


        ' progettiLotti uses id * 1000 + branch. Its header table progetti, further down, takes
        ' the raw id instead.
        Ssql = Ssql & vbCrLf & "Update progettiLotti set ComodoAutoNumberSede= (id* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update progettiLotti set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update ProgettiProposta_AttivitàBudget set ComodoAutoNumberSede= (idAutonumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update ProgettiProposta_AttivitàBudget set  idsedelocale=  " & Id_SedeGlobale & " Where idsedelocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update Progettiproposte set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update Progettiproposte set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update ProgettiProposte_1ObiettivoGenerale set ComodoAutoNumberSede= (idAutonumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update ProgettiProposte_1ObiettivoGenerale set  idsedelocale=  " & Id_SedeGlobale & " Where idsedelocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update ProgettiProposte_2ObiettivoSpecifico set ComodoAutoNumberSede= (idAutonumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update ProgettiProposte_2ObiettivoSpecifico set  idsedelocale=  " & Id_SedeGlobale & " Where idsedelocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update ProgettiProposte_Attività set ComodoAutoNumberSede= (idAutonumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update ProgettiProposte_Attività set  idsedelocale=  " & Id_SedeGlobale & " Where idsedelocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update ProgettiProposte_AttivitàDettaglio set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update ProgettiProposte_AttivitàDettaglio set  idsedelocale=  " & Id_SedeGlobale & " Where idsedelocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update Progettiproposte_beneficiari set ComodoAutoNumberSede= (idautonumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update Progettiproposte_beneficiari set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update ProgettiProposte_CondizioniEsterne set comodoautonumbersede= (idAutonumber* 1000) + " & Id_SedeGlobale & " Where comodoautonumbersede IS NULL"
        Ssql = Ssql & vbCrLf & "Update ProgettiProposte_CondizioniEsterne set  idsedelocale=  " & Id_SedeGlobale & " Where idsedelocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update ProgettiProposte_Conti set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update ProgettiProposte_Conti set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update Progettiproposte_contributi set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update Progettiproposte_contributi set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update Progettiproposte_datereport set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update Progettiproposte_datereport set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update ProgettiProposte_FontiVerifica set comodoautonumbersede= (idAutonumber* 1000) + " & Id_SedeGlobale & " Where comodoautonumbersede IS NULL"
        Ssql = Ssql & vbCrLf & "Update ProgettiProposte_FontiVerifica set  idsedelocale=  " & Id_SedeGlobale & " Where idsedelocale IS NULL"


        Ssql = Ssql & vbCrLf & "Update ProgettiProposte_Indicatori set comodoautonumbersede= (idAutonumber* 1000) + " & Id_SedeGlobale & " Where comodoautonumbersede IS NULL"
        Ssql = Ssql & vbCrLf & "Update ProgettiProposte_Indicatori set  idsedelocale=  " & Id_SedeGlobale & " Where idsedelocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update Progettiproposte_info_amministrative set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update Progettiproposte_info_amministrative set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update Progettiproposte_personale set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update Progettiproposte_personale set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update ProgettiProposte_RisultatiAttesi set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update ProgettiProposte_RisultatiAttesi set  idsedelocale=  " & Id_SedeGlobale & " Where idsedelocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update Progettiproposte_teamprogetti set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update Progettiproposte_teamprogetti set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' progettiServizi also uses id * 1000 + branch. id 17 at branch 7 gives 17007 here, while
        ' progetti id 17 gets key 17.
        Ssql = Ssql & vbCrLf & "Update progettiServizi set ComodoAutoNumberSede= (id* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update progettiServizi set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update ProventiForfait set ComodoAutoNumberSede= (idAutonumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update ProventiForfait set  idsedelocale=  " & Id_SedeGlobale & " Where idsedelocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update ProventiPartners set ComodoAutoNumberSede= (idAutonumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update ProventiPartners set  idsedelocale=  " & Id_SedeGlobale & " Where idsedelocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update ProventiRicavi set ComodoAutoNumberSede= (idAutonumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update ProventiRicavi set  idsedelocale=  " & Id_SedeGlobale & " Where idsedelocale IS NULL"


        ' ruoloong takes its key from idRuolo, in the usual multiplied form.
        Ssql = Ssql & vbCrLf & "Update ruoloong set ComodoAutoNumberSede= (idRuolo* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update ruoloong set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' settore uses idAutoNumber, while settori on the next pair uses idSettore. The two
        ' similarly named tables follow different id columns.
        Ssql = Ssql & vbCrLf & "Update settore set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update settore set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update settori set ComodoAutoNumberSede= (idSettore* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update settori set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' sottosettori takes its key from idSottoTipo. Rows that share that value at this branch
        ' share a key.
        Ssql = Ssql & vbCrLf & "Update sottosettori set ComodoAutoNumberSede= (idSottoTipo* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update sottosettori set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' stati takes its key from idStato. idStato 39 at branch 7 gives 39007.
        Ssql = Ssql & vbCrLf & "Update stati set ComodoAutoNumberSede= (idStato* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update stati set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' teamprogetti takes its key from idTeam, while Progettiproposte_teamprogetti above uses
        ' idAutoNumber.
        Ssql = Ssql & vbCrLf & "Update teamprogetti set ComodoAutoNumberSede= (idTeam* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update teamprogetti set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' tipo_infoamministrative takes its key from idTipoInfoAmm. tipi_di_conto, further down,
        ' takes a raw id instead.
        Ssql = Ssql & vbCrLf & "Update tipo_infoamministrative set ComodoAutoNumberSede= (idTipoInfoAmm* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update tipo_infoamministrative set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' From here on, header tables (Acquisti, bustetesta, Contatti, conti, gruppicoge,
        ' PercipientiTesta, progetti, tipi_di_conto, Transfershq, valute) copy their raw id as the
        ' key with no branch code. Their detail tables keep the id * 1000 + branch form.
        Ssql = Ssql & vbCrLf & "Update Acquisti set ComodoAutoNumberSede=IdAcquisto Where ComodoAutoNumberSede IS NULL"
        ' This branch stamp is the only thing that separates IdAcquisto 42 here, key 42, from
        ' IdAcquisto 42 at another branch, which also gets key 42.
        Ssql = Ssql & vbCrLf & "Update Acquisti set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' AcquistiPagamenti keeps the multiplied form. idAutoNumber 42 at branch 7 gives 42007,
        ' which is not derived from the parent Acquisti key.
        Ssql = Ssql & vbCrLf & "Update AcquistiPagamenti set ComodoAutoNumberSede=(idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update AcquistiPagamenti set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"


        ' bustetesta copies idbusta unchanged into the key. idbusta 5 gives key 5 at every branch.
        Ssql = Ssql & vbCrLf & "Update bustetesta set ComodoAutoNumberSede=idbusta Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update bustetesta set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' bustedettaglio uses id * 1000 + branch, so id 5 at branch 7 gives 5007. The extra space
        ' before Where makes no difference to the SQL.
        Ssql = Ssql & vbCrLf & "Update bustedettaglio set ComodoAutoNumberSede=(id* 1000) + " & Id_SedeGlobale & "  Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update bustedettaglio set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update BustePagaIrpef set Comodoautonumbersede=(idAutoNumber* 1000) + " & Id_SedeGlobale & "Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update BustePagaIrpef set  idsedelocale=  " & Id_SedeGlobale & " Where idsedelocale IS NULL"

        ' BusteTestaPagamento is not in the raw-id group. It uses id * 1000 + branch like the
        ' detail tables.
        Ssql = Ssql & vbCrLf & "Update BusteTestaPagamento set ComodoAutoNumberSede=(id* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update BusteTestaPagamento set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' Contatti copies IdContatto unchanged. Contacts from different branches with the same
        ' IdContatto are told apart only by idSedeLocale.
        Ssql = Ssql & vbCrLf & "Update Contatti set ComodoAutoNumberSede=IdContatto Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update Contatti set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' conti copies IdConto unchanged into the key.
        Ssql = Ssql & vbCrLf & "Update conti set ComodoAutoNumberSede=IdConto Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update conti set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' gruppicoge copies idgruppo unchanged into the key.
        Ssql = Ssql & vbCrLf & "Update gruppicoge set ComodoAutoNumberSede=idgruppo Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update gruppicoge set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"


        ' PercipientiTesta copies idPercipienti unchanged. Its detail and payment tables below use
        ' the multiplied form.
        Ssql = Ssql & vbCrLf & "Update PercipientiTesta set ComodoAutoNumberSede=idPercipienti Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update PercipientiTesta set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' PercipientiDettaglio uses id * 1000 + branch. id 3 at branch 7 gives 3007.
        Ssql = Ssql & vbCrLf & "Update PercipientiDettaglio set ComodoAutoNumberSede=(id* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update PercipientiDettaglio set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' SET names ComodoautonumberSede while WHERE tests ComodoAutoNumberSede. Both refer to the
        ' same column when names are matched regardless of case.
        Ssql = Ssql & vbCrLf & "Update PercipientiIrpef set ComodoautonumberSede=(idAutoNumber* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update PercipientiIrpef set  IdSedeLocale=  " & Id_SedeGlobale & " Where IdSedeLocale IS NULL"

        ' PercipientiTestaPagamento, like BusteTestaPagamento, uses id * 1000 + branch rather than
        ' the raw id.
        Ssql = Ssql & vbCrLf & "Update PercipientiTestaPagamento set ComodoAutoNumberSede=(id* 1000) + " & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update PercipientiTestaPagamento set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' progetti copies id unchanged. Project 17 gets key 17 here, while its rows in
        ' progettiLotti and progettiServizi at branch 7 get 17007.
        Ssql = Ssql & vbCrLf & "Update progetti set ComodoAutoNumberSede=id Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update progetti set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' tipi_di_conto copies IDTipoConto unchanged. Type 4 gets key 4 here, while bilanciomastri
        ' at branch 7 gave 4007 for the same idTipoConto.
        Ssql = Ssql & vbCrLf & "Update tipi_di_conto set ComodoAutoNumberSede=IDTipoConto Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update tipi_di_conto set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' Transfershq copies ID unchanged into the key.
        Ssql = Ssql & vbCrLf & "Update Transfershq set ComodoAutoNumberSede=ID Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update Transfershq set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' valute copies ID unchanged. valuteLoco, just below, uses the multiplied form.
        Ssql = Ssql & vbCrLf & "Update valute set ComodoAutoNumberSede=ID Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update valute set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' There are no parentheses here, but * binds before +, so the result is the same id * 1000
        ' + branch as in the other tables.
        Ssql = Ssql & vbCrLf & "Update valuteLoco set ComodoAutoNumberSede=IdAutoNumber *1000 +" & Id_SedeGlobale & " Where ComodoAutoNumberSede IS NULL"
        ' valuteLoco gets the same branch stamp as the other tables, from Id_SedeGlobale.
        Ssql = Ssql & vbCrLf & "Update valuteLoco set  idSedeLocale=  " & Id_SedeGlobale & " Where idSedeLocale IS NULL"

        ' partitadoppia gets no key. Its branch stamp comes from its own idsede column rather than
        ' from Id_SedeGlobale, so each row keeps the branch it already records.
        Ssql = Ssql & vbCrLf & "Update partitadoppia set  idSedeLocale=  idsede  Where idSedeLocale IS NULL"

        ' The whole batch runs at once as one stored procedure. Each statement sits on its own
        ' line because of the vbCrLf separators.
        CreaEseguiSpExport(Ssql)

        ' Errors are ignored from here to the end of the method, so a failed DROP, for example
        ' when the procedure does not exist, raises nothing. Any other failure on these lines is
        ' also lost silently.
        On Error Resume Next
        ' The procedure name ends with NomePc, so each PC drops only its own procedure. It is
        ' dropped after the run so that no copy is left in the database.
        sql = " DROP PROCEDURE [Sp_ExpTabella" & NomePc & "]" & vbCrLf
        ' sql is a separate variable from Ssql, so the DROP text does not overwrite the batch
        ' text. cn must point to the database where the procedure was created; otherwise the DROP
        ' fails and the error is swallowed.
        cn.Execute(sql)
    End Sub

End Module
