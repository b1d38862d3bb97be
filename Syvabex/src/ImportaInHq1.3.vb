' Stamps rows in many tables reached through the cn_Synchro connection with a site-qualified key
' and the local site number. The single routine builds one long batch of UPDATE statements in the
' shared Ssql string and runs it through cn_Synchro in one Execute call. It then drops a stored
' procedure whose name ends in NomePc, ignoring any error that drop raises. Nearly every UPDATE is
' guarded by an IS NULL test, so running the routine again touches only rows not yet stamped; the
' finanziatore key is the one assignment with no such guard. cn_Synchro must be open before the
' call, and NomePc must already hold the name suffix the drop is meant to target.
Imports ADODB
Imports System.Security.Cryptography
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports System.Net.Mail
Imports System.Web.HttpUtility

Partial Module ImportaInHq1


    ''' <summary>
    ''' C_Sede is the site number written into idSedeLocale and appended as the low part of the
    ''' composite key. For example, a row whose key column holds 42 with C_Sede = 7 gets
    ''' ComodoAutoNumberSede = 42 * 1000 + 7 = 42007. Because the key is multiplied by 1000, sites
    ''' numbered 0 to 999 cannot give the same composite value for different key values. The row's
    ''' key and site can be read back as 42007 \ 1000 = 42 and 42007 Mod 1000 = 7. A site number of
    ''' 1000 or more, or a fractional one, no longer splits that way.
    ''' </summary>
    Public Sub F_MemorizzaIndiciSynchro(ByVal C_Sede As Double)


        ' Ssql is shared state, so it is cleared first. Otherwise text left from an earlier build
        ' would be prepended and executed again inside this batch.
        Ssql = ""


        ' Each table normally gets a pair of statements. The first fills the composite key from
        ' the table's own identifier column, and the second fills idSedeLocale with C_Sede. The IS
        ' NULL filters keep values written by an earlier run, even one made with a different site
        ' number. Each statement is prefixed with vbCrLf, and that line break is the only
        ' separator between statements in the batch.
        Ssql = Ssql & vbCrLf & "Update AreeGeografiche set ComodoAutoNumberSede= (IdAutonumber* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"

        Ssql = Ssql & vbCrLf & "Update AreeGeografiche set  IdSedelocale=  " & C_Sede & " Where IdSedelocale IS NULL"


        ' The identifier column differs from table to table (idBanca, idbeneficiari, idAutoNumber,
        ' id and so on), and each statement must name the column that actually exists in its
        ' table. If a column name is wrong, the whole Execute fails.
        Ssql = Ssql & vbCrLf & "Update banche set ComodoAutoNumberSede=(idBanca* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"

        Ssql = Ssql & vbCrLf & "Update banche set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"


        ' BancheSedi also derives its composite key from idBanca rather than from a column of its
        ' own. Any rows sharing one idBanca therefore end up with the same ComodoAutoNumberSede
        ' value.
        Ssql = Ssql & vbCrLf & "Update BancheSedi set ComodoAutoNumberSede= (idBanca* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"

        Ssql = Ssql & vbCrLf & "Update BancheSedi set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update beneficiari set ComodoAutoNumberSede= (idbeneficiari* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update beneficiari set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"


        ' bilanciomastri builds its composite from idTipoConto. Further down, tipi_di_conto stores
        ' IDTipoConto unchanged, so the two tables hold differently shaped values for that
        ' identifier. For example, with C_Sede = 7, idTipoConto 3 gives 3007 here and 3 there.
        Ssql = Ssql & vbCrLf & "Update bilanciomastri set ComodoAutoNumberSede= (idTipoConto* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update bilanciomastri set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"
        Ssql = Ssql & vbCrLf & "Update BustePagaLocoLocalCharges set Comodoautonumbersede= (idAutonumber* 1000) + " & C_Sede & " Where Comodoautonumbersede IS NULL"
        Ssql = Ssql & vbCrLf & "Update BustePagaLocoLocalCharges set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"
        Ssql = Ssql & vbCrLf & "Update cashbalance set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update cashbalance set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"
        ' Cespiti receives only the site number. No statement in this batch fills a
        ' ComodoAutoNumberSede column for it.
        Ssql = Ssql & vbCrLf & "Update Cespiti set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"
        Ssql = Ssql & vbCrLf & "Update CespitiAmmortamenti set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update CespitiAmmortamenti set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"
        Ssql = Ssql & vbCrLf & "Update CespitiGareOfferte set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update CespitiGareOfferte set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"



        ' CespitiProceduraAcquisti, CespitiConservazione, progettiarchivio, progettiLotti and
        ' progettiServizi key their composite on a column named id. The same times-1000-plus-site
        ' formula applies to them.
        Ssql = Ssql & vbCrLf & "Update CespitiProceduraAcquisti set ComodoAutoNumberSede= (id* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update CespitiProceduraAcquisti set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"



        Ssql = Ssql & vbCrLf & "Update CespitiOfferte set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update CespitiOfferte set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"
        Ssql = Ssql & vbCrLf & "Update CespitiConservazione set ComodoAutoNumberSede= (id* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update CespitiConservazione set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"
        ' The three CondizioniPagamento tables each use their own identifier (idPagamento,
        ' idDecorrenza, idTipoRimessa). As elsewhere, each gets the pair of composite-key and
        ' site-number updates.
        Ssql = Ssql & vbCrLf & "Update CondizioniPagamento set ComodoAutoNumberSede= (idPagamento* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update CondizioniPagamento set  idsedelocale=  " & C_Sede & " Where idsedelocale IS NULL"
        Ssql = Ssql & vbCrLf & "Update CondizioniPagamentoDecorrenza set ComodoAutoNumberSede= (idDecorrenza* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update CondizioniPagamentoDecorrenza set  idsedelocale=  " & C_Sede & " Where idsedelocale IS NULL"
        Ssql = Ssql & vbCrLf & "Update CondizioniPagamentoTipoIncasso set ComodoAutoNumberSede= (idTipoRimessa* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"

        Ssql = Ssql & vbCrLf & "Update CondizioniPagamentoTipoIncasso set  idsedelocale=  " & C_Sede & " Where idsedelocale IS NULL"

        ' contattidaelenco builds its composite from idFunzione, the same column name that
        ' funzione uses below. Equal idFunzione values in the two tables therefore produce equal
        ' composite values.
        Ssql = Ssql & vbCrLf & "Update contattidaelenco set ComodoAutoNumberSede= (idFunzione* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update contattidaelenco set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update ContiForfait set ComodoAutoNumberSede= (idAutonumber* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update ContiForfait set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"
        Ssql = Ssql & vbCrLf & "Update contributi set ComodoAutoNumberSede= (idContributo* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update contributi set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"


        Ssql = Ssql & vbCrLf & "Update ControlloProceduraAcquisti set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"

        Ssql = Ssql & vbCrLf & "Update ControlloProceduraAcquisti set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update Comuni set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update Comuni set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"
        Ssql = Ssql & vbCrLf & "Update countryrapresentative set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update countryrapresentative set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update datereport set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update datereport set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update dizionario set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update dizionario set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"
        Ssql = Ssql & vbCrLf & "Update elencosedi set ComodoAutoNumberSede= (idSede* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update elencosedi set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"
        Ssql = Ssql & vbCrLf & "Update ElencoSediDipendenze set ComodoAutoNumberSede= (idDipendenze* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"

        Ssql = Ssql & vbCrLf & "Update ElencoSediDipendenze set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"
        ' finanziatore copies idFinanziatore unchanged and has no IS NULL filter. Every run
        ' rewrites ComodoAutoNumberSede on all of its rows, including ones already set. The stored
        ' value carries no site number, so dividing it by 1000 does not recover a site.
        Ssql = Ssql & vbCrLf & "Update finanziatore set ComodoAutoNumberSede= idFinanziatore"
        Ssql = Ssql & vbCrLf & "Update finanziatore set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"
        Ssql = Ssql & vbCrLf & "Update funzione set ComodoAutoNumberSede= (idFunzione* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update funzione set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"
        Ssql = Ssql & vbCrLf & "Update indirizzomail set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update indirizzomail set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"


        Ssql = Ssql & vbCrLf & "Update info_amministrative set ComodoAutoNumberSede= (idInfoAmministrative* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update info_amministrative set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"


        Ssql = Ssql & vbCrLf & "Update macroconticoge set ComodoAutonumberSede= (idMacro* 1000) + " & C_Sede & " Where ComodoAutonumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update macroconticoge set  IdSedeLocale=  " & C_Sede & " Where IdSedeLocale IS NULL"


        ' NoteDiDebito copies IdNota unchanged, so its ComodoAutoNumberSede holds the plain note
        ' number with no site part added.
        Ssql = Ssql & vbCrLf & "Update NoteDiDebito set ComodoAutoNumberSede= IdNota Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update NoteDiDebito set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"
        ' partitadoppiaExtra receives the constant 0 in every row still unset. Those rows
        ' therefore share one value and cannot be told apart by this column.
        Ssql = Ssql & vbCrLf & "Update partitadoppiaExtra set ComodoAutoNumberSede= 0 Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update partitadoppiaExtra set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"
        ' partitadoppiaFiFo and partitadoppiaIntra both build their composite from idTransazione.
        ' For example, with C_Sede = 7, transaction 12 becomes 12007 in each table.
        Ssql = Ssql & vbCrLf & "Update partitadoppiaFiFo set ComodoAutoNumberSede= (idTransazione* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update partitadoppiaFiFo set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"
        Ssql = Ssql & vbCrLf & "Update partitadoppiaIntra set ComodoAutoNumberSede= (idTransazione* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update partitadoppiaIntra set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"


        ' The casing of column names varies across statements (ComodoautonumberSede,
        ' ComodoAutonumberSede, comodoautonumbersede). The statements therefore depend on the
        ' database matching these identifiers without regard to case.
        Ssql = Ssql & vbCrLf & "Update partitadoppiaMae set ComodoautonumberSede= (idAutonumber* 1000) + " & C_Sede & " Where ComodoautonumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update partitadoppiaMae set  IdSedeLocale=  " & C_Sede & " Where IdSedeLocale IS NULL"

        ' PartitaDoppiaValuta, like Cespiti, only gets idSedeLocale filled. No statement in this
        ' batch sets a composite key for it.
        Ssql = Ssql & vbCrLf & "Update PartitaDoppiaValuta set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update Personale set ComodoAutoNumberSede= (idPersona* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update Personale set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"
        Ssql = Ssql & vbCrLf & "Update PersonaleAcconti set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update PersonaleAcconti set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"
        Ssql = Ssql & vbCrLf & "Update Personaledettagli set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update Personaledettagli set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"
        Ssql = Ssql & vbCrLf & "Update Previsionale set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update Previsionale set  idsedelocale=  " & C_Sede & " Where idsedelocale IS NULL"
        Ssql = Ssql & vbCrLf & "Update progettiarchivio set ComodoAutoNumberSede= (id* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update progettiarchivio set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"

        ' Several table names contain the accented letter à. The command text must reach the
        ' server with that character intact, or these statements will not find their tables and
        ' the batch fails.
        Ssql = Ssql & vbCrLf & "Update ProgettiAttività set ComodoAutoNumberSede= (idAutonumber* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update ProgettiAttività set  idsedelocale=  " & C_Sede & " Where idsedelocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update ProgettiDettaglioAttività set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update ProgettiDettaglioAttività set  idsedelocale=  " & C_Sede & " Where idsedelocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update ProgettiDettaglioImmobilizzi set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update ProgettiDettaglioImmobilizzi set  idsedelocale=  " & C_Sede & " Where idsedelocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update progettiLotti set ComodoAutoNumberSede= (id* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update progettiLotti set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"

        ' The ProgettiProposte family below, covering budgets, objectives, activities, conditions,
        ' indicators, sources, results and teams, all use the same pair pattern. Their key column
        ' is idAutonumber or idAutoNumber.
        Ssql = Ssql & vbCrLf & "Update ProgettiProposta_AttivitàBudget set ComodoAutoNumberSede= (idAutonumber* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update ProgettiProposta_AttivitàBudget set  idsedelocale=  " & C_Sede & " Where idsedelocale IS NULL"


        Ssql = Ssql & vbCrLf & "Update Progettiproposte set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update Progettiproposte set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"
        Ssql = Ssql & vbCrLf & "Update ProgettiProposte_1ObiettivoGenerale set ComodoAutoNumberSede= (idAutonumber* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update ProgettiProposte_1ObiettivoGenerale set  idsedelocale=  " & C_Sede & " Where idsedelocale IS NULL"
        Ssql = Ssql & vbCrLf & "Update ProgettiProposte_2ObiettivoSpecifico set ComodoAutoNumberSede= (idAutonumber* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update ProgettiProposte_2ObiettivoSpecifico set  idsedelocale=  " & C_Sede & " Where idsedelocale IS NULL"
        Ssql = Ssql & vbCrLf & "Update ProgettiProposte_Attività set ComodoAutoNumberSede= (idAutonumber* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update ProgettiProposte_Attività set  idsedelocale=  " & C_Sede & " Where idsedelocale IS NULL"
        Ssql = Ssql & vbCrLf & "Update ProgettiProposte_AttivitàDettaglio set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update ProgettiProposte_AttivitàDettaglio set  idsedelocale=  " & C_Sede & " Where idsedelocale IS NULL"
        Ssql = Ssql & vbCrLf & "Update Progettiproposte_beneficiari set ComodoAutoNumberSede= (idautonumber* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update Progettiproposte_beneficiari set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"
        Ssql = Ssql & vbCrLf & "Update ProgettiProposte_CondizioniEsterne set comodoautonumbersede= (idAutonumber* 1000) + " & C_Sede & " Where comodoautonumbersede IS NULL"
        Ssql = Ssql & vbCrLf & "Update ProgettiProposte_CondizioniEsterne set  idsedelocale=  " & C_Sede & " Where idsedelocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update ProgettiProposte_Conti set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update ProgettiProposte_Conti set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update Progettiproposte_contributi set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update Progettiproposte_contributi set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"


        Ssql = Ssql & vbCrLf & "Update Progettiproposte_datereport set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update Progettiproposte_datereport set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update ProgettiProposte_FontiVerifica set comodoautonumbersede= (idAutonumber* 1000) + " & C_Sede & " Where comodoautonumbersede IS NULL"
        Ssql = Ssql & vbCrLf & "Update ProgettiProposte_FontiVerifica set  idsedelocale=  " & C_Sede & " Where idsedelocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update ProgettiProposte_Indicatori set comodoautonumbersede= (idAutonumber* 1000) + " & C_Sede & " Where comodoautonumbersede IS NULL"
        Ssql = Ssql & vbCrLf & "Update ProgettiProposte_Indicatori set  idsedelocale=  " & C_Sede & " Where idsedelocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update Progettiproposte_info_amministrative set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"

        Ssql = Ssql & vbCrLf & "Update Progettiproposte_info_amministrative set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"


        Ssql = Ssql & vbCrLf & "Update Progettiproposte_personale set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update Progettiproposte_personale set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"


        Ssql = Ssql & vbCrLf & "Update ProgettiProposte_RisultatiAttesi set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update ProgettiProposte_RisultatiAttesi set  idsedelocale=  " & C_Sede & " Where idsedelocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update Progettiproposte_teamprogetti set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update Progettiproposte_teamprogetti set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"
        Ssql = Ssql & vbCrLf & "Update progettiServizi set ComodoAutoNumberSede= (id* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update progettiServizi set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"

        ' ProventiForfait, ProventiPartners and ProventiRicavi each derive the composite from
        ' idAutonumber. With C_Sede = 7, identifier 250 becomes 250007.
        Ssql = Ssql & vbCrLf & "Update ProventiForfait set ComodoAutoNumberSede= (idAutonumber* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update ProventiForfait set  idsedelocale=  " & C_Sede & " Where idsedelocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update ProventiPartners set ComodoAutoNumberSede= (idAutonumber* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update ProventiPartners set  idsedelocale=  " & C_Sede & " Where idsedelocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update ProventiRicavi set ComodoAutoNumberSede= (idAutonumber* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update ProventiRicavi set  idsedelocale=  " & C_Sede & " Where idsedelocale IS NULL"

        ' ruoloong, settore, settori, sottosettori, stati, teamprogetti and
        ' tipo_infoamministrative follow the standard pair. Each uses its own identifier column as
        ' the multiplicand.
        Ssql = Ssql & vbCrLf & "Update ruoloong set ComodoAutoNumberSede= (idRuolo* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update ruoloong set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"
        Ssql = Ssql & vbCrLf & "Update settore set ComodoAutoNumberSede= (idAutoNumber* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update settore set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update settori set ComodoAutoNumberSede= (idSettore* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update settori set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update sottosettori set ComodoAutoNumberSede= (idSottoTipo* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update sottosettori set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"
        Ssql = Ssql & vbCrLf & "Update stati set ComodoAutoNumberSede= (idStato* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update stati set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update teamprogetti set ComodoAutoNumberSede= (idTeam* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update teamprogetti set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update tipo_infoamministrative set ComodoAutoNumberSede= (idTipoInfoAmm* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update tipo_infoamministrative set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"

        ' From here on, header-style tables (Acquisti, bustetesta, Contatti, conti, gruppicoge,
        ' PercipientiTesta, progetti, tipi_di_conto, Transfershq, valute) copy their identifier
        ' unchanged. Their related tables (AcquistiPagamenti, bustedettaglio, BustePagaIrpef,
        ' BusteTestaPagamento, PercipientiDettaglio, PercipientiIrpef, PercipientiTestaPagamento,
        ' valuteLoco) use key * 1000 + site. Only the composite values can be split back into key
        ' and site.
        Ssql = Ssql & vbCrLf & "Update Acquisti set ComodoAutoNumberSede=IdAcquisto Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update Acquisti set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"
        Ssql = Ssql & vbCrLf & "Update AcquistiPagamenti set ComodoAutoNumberSede=(idAutoNumber* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update AcquistiPagamenti set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"
        ' bustetesta stores idbusta as is, whereas bustedettaglio just below multiplies its own id
        ' by 1000 and adds the site. With C_Sede = 7, idbusta 9 stays 9, while detail row id 9
        ' becomes 9007.
        Ssql = Ssql & vbCrLf & "Update bustetesta set ComodoAutoNumberSede=idbusta Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update bustetesta set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"
        Ssql = Ssql & vbCrLf & "Update bustedettaglio set ComodoAutoNumberSede=(id* 1000) + " & C_Sede & "  Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update bustedettaglio set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"
        Ssql = Ssql & vbCrLf & "Update BustePagaIrpef set Comodoautonumbersede=(idAutoNumber* 1000) + " & C_Sede & "Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update BustePagaIrpef set  idsedelocale=  " & C_Sede & " Where idsedelocale IS NULL"
        Ssql = Ssql & vbCrLf & "Update BusteTestaPagamento set ComodoAutoNumberSede=(id* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update BusteTestaPagamento set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"
        Ssql = Ssql & vbCrLf & "Update Contatti set ComodoAutoNumberSede=IdContatto Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update Contatti set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"
        Ssql = Ssql & vbCrLf & "Update conti set ComodoAutoNumberSede=IdConto Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update conti set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"
        Ssql = Ssql & vbCrLf & "Update gruppicoge set ComodoAutoNumberSede=idgruppo Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update gruppicoge set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"

        ' PercipientiTesta mirrors bustetesta by storing idPercipienti unchanged. Its detail,
        ' IRPEF and payment tables get composite keys built from their own id or idAutoNumber
        ' columns.
        Ssql = Ssql & vbCrLf & "Update PercipientiTesta set ComodoAutoNumberSede=idPercipienti Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update PercipientiTesta set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"
        Ssql = Ssql & vbCrLf & "Update PercipientiDettaglio set ComodoAutoNumberSede=(id* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update PercipientiDettaglio set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"
        Ssql = Ssql & vbCrLf & "Update PercipientiIrpef set ComodoautonumberSede=(idAutoNumber* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update PercipientiIrpef set  IdSedeLocale=  " & C_Sede & " Where IdSedeLocale IS NULL"
        Ssql = Ssql & vbCrLf & "Update PercipientiTestaPagamento set ComodoAutoNumberSede=(id* 1000) + " & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update PercipientiTestaPagamento set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"


        ' progetti keeps its plain id, unlike progettiarchivio, progettiLotti and progettiServizi
        ' above, which all multiply id by 1000 and add the site.
        Ssql = Ssql & vbCrLf & "Update progetti set ComodoAutoNumberSede=id Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update progetti set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"

        Ssql = Ssql & vbCrLf & "Update tipi_di_conto set ComodoAutoNumberSede=IDTipoConto Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update tipi_di_conto set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"

        ' Transfershq and valute copy their ID column unchanged, so with the filter in place their
        ' values never gain a site part on later runs either.
        Ssql = Ssql & vbCrLf & "Update Transfershq set ComodoAutoNumberSede=ID Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update Transfershq set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"


        Ssql = Ssql & vbCrLf & "Update valute set ComodoAutoNumberSede=ID Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update valute set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"
        ' This line has no parentheses, but multiplication binds tighter than addition, so the
        ' result matches the other composite statements. For example, IdAutoNumber 5 with C_Sede 7
        ' gives 5 * 1000 + 7 = 5007.
        Ssql = Ssql & vbCrLf & "Update valuteLoco set ComodoAutoNumberSede=IdAutoNumber *1000 +" & C_Sede & " Where ComodoAutoNumberSede IS NULL"
        Ssql = Ssql & vbCrLf & "Update valuteLoco set  idSedeLocale=  " & C_Sede & " Where idSedeLocale IS NULL"

        ' partitadoppia takes its site number from the row's own idsede column rather than from
        ' C_Sede, so each row keeps the site it already records. No composite key is set for this
        ' table in the batch.
        Ssql = Ssql & vbCrLf & "Update partitadoppia set  idSedeLocale=  idsede  Where idSedeLocale IS NULL"


        ' The whole batch goes to the server in one Execute call on cn_Synchro, so the provider
        ' must accept several statements separated only by line breaks. No error handler is active
        ' yet at this point. A failure here leaves the sub with the error passed to the caller,
        ' and the drop below is then never attempted.
        cn_Synchro.Execute(Ssql)

        ' Error suppression starts only here, so it covers just the drop that follows and not the
        ' batch above.
        On Error Resume Next

        ' The procedure name is built from NomePc and wrapped in square brackets, so characters
        ' that are not allowed in a bare identifier can still appear in the name. If no procedure
        ' with that name exists, the resulting error is ignored because of the Resume Next mode
        ' set above.
        sql = " DROP PROCEDURE [Sp_ExpTabella" & NomePc & "]" & vbCrLf
        cn_Synchro.Execute(sql)

        Exit Sub
        Resume Next

    End Sub

End Module
