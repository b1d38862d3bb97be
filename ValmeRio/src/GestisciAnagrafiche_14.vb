' Merges duplicate contacts into a surviving one. PuliziaContatti tidies company names, calls
' RigeneraContattiRaggruppa to deduplicate the mapping tables ContattiRaggruppa (idCancella →
' IdNuovo) and ContattiRaggruppaBadge (BadgeCancella → BadgeNuovo), then prunes invalid mappings.
' For each remaining mapping it calls RaggruppaNomiContatti, which repoints rows in many tables
' from the old contact to the new one. It then remaps ledger badges, deletes merged contacts that
' nothing in partitadoppia still references, and recomputes the Chiuso flag. All three methods
' build statements in the shared sql variable, which the error handlers save with
' SalvaInTxtComando.
Imports ADODB

Module GestisciAnagrafiche_14
    ''' <summary>
    ''' C_fornitore is the surviving contact id and C_OldF the one being merged away. The ids are
    ''' concatenated straight into the SQL as numbers. C_Conto and C_Gruppo become the account and
    ''' group of the surviving contact's ledger rows.
    ''' </summary>
    Public Sub RaggruppaNomiContatti(C_fornitore#, C_OldF#, BadgeN$, BadgeO$, C_Conto#, C_Gruppo#)
        ' On failure, L0 shows the message, saves the failing SQL and resumes at the next
        ' statement, so one bad table does not stop the others.
        On Error GoTo L0
        ' The balance date stored here is also read by PuliziaContatti's final reopening query, so
        ' it keeps the value from the last merge performed.
        Id_DataBilancio = F_DataBilancio()
        ' Badges are merged only when IsNt is false for both, so a contact without a badge leaves
        ' partitadoppia badges untouched.
        If Not IsNt(BadgeN) And Not IsNt(BadgeO) Then
            ' Both badges are trimmed and each single quote is doubled so the text stays inside
            ' the SQL literal; for example O'Neil becomes 'O''Neil'.
            sql = "update partitadoppia set Badge = '" & Replace(Trim(BadgeN), "'", "''") & "' where Badge = '" & Replace(Trim(BadgeO), "'", "''") & "'"
            EseguiSqlComm(sql)
        End If
        ' The contact id is repointed before account and group are set, so the following updates,
        ' which filter on the new id, cover both the moved rows and those already on the surviving
        ' contact.
        sql = "update partitadoppia set idcontatto = " & C_fornitore & " where idcontatto = " & C_OldF
        EseguiSqlComm(sql)
        ' Only transactions after the balance date get the new account and group; earlier rows
        ' keep the values they were booked with.
        sql = "update partitadoppia set idconto = " & C_Conto & " where idcontatto = " & C_fornitore & vbCrLf & "AND DataTransazione > " & StringaData(Id_DataBilancio)
            EseguiSqlComm(sql)
            sql = "update partitadoppia set idgruppo = " & C_Gruppo & " where idcontatto = " & C_fornitore & vbCrLf & "AND DataTransazione > " & StringaData(Id_DataBilancio)
            EseguiSqlComm(sql)
            ' The extra and currency ledger tables get the same three updates as partitadoppia:
            ' contact, then account, then group.
            sql = "update partitadoppiaextra set idcontatto = " & C_fornitore & " where idcontatto = " & C_OldF
        EseguiSqlComm(sql)
        sql = "update partitadoppiaValuta set idcontatto = " & C_fornitore & " where idcontatto = " & C_OldF
        EseguiSqlComm(sql)

        sql = "update partitadoppiaextra set idconto = " & C_Conto & " where idcontatto = " & C_fornitore & vbCrLf & "AND DataTransazione > " & StringaData(Id_DataBilancio)
        EseguiSqlComm(sql)
        sql = "update partitadoppiaValuta set idconto = " & C_Conto & " where idcontatto = " & C_fornitore & vbCrLf & "AND DataTransazione > " & StringaData(Id_DataBilancio)
        EseguiSqlComm(sql)
        sql = "update partitadoppiaextra set idgruppo = " & C_Gruppo & " where idcontatto = " & C_fornitore & vbCrLf & "AND DataTransazione > " & StringaData(Id_DataBilancio)
        EseguiSqlComm(sql)
        sql = "update partitadoppiaValuta set idgruppo = " & C_Gruppo & " where idcontatto = " & C_fornitore & vbCrLf & "AND DataTransazione > " & StringaData(Id_DataBilancio)
        EseguiSqlComm(sql)

        ' From here each document, payment, debt, site and summary table that references the
        ' contact by IDContatto or IDFornitore is repointed from the old id to the new one.
        sql = "update Acquisti set idcontatto = " & C_fornitore & " where idcontatto = " & C_OldF
        EseguiSqlComm(sql)
        sql = "update ClientiImpegniProgettiTesta set IDContatto = " & C_fornitore & " where IDContatto= " & C_OldF
        EseguiSqlComm(sql)
        sql = "update ClientiCrediti set IDFornitore = " & C_fornitore & " where IDFornitore = " & C_OldF
        EseguiSqlComm(sql)
        sql = "update ClientiIncassi set IdFornitore  = " & C_fornitore & " where IdFornitore = " & C_OldF
        EseguiSqlComm(sql)
        sql = "update bustetesta set IDContatto = " & C_fornitore & " where IDContatto= " & C_OldF
        EseguiSqlComm(sql)
        sql = "update ContattiSedi set idContatto = " & C_fornitore & " where idContatto= " & C_OldF
        EseguiSqlComm(sql)
        sql = "update FornitoriAcquisti set IDFornitore  = " & C_fornitore & " where IDFornitore = " & C_OldF
        EseguiSqlComm(sql)
        sql = "update FornitoriAcquistiPagamenti set IdFornitore  = " & C_fornitore & " where IdFornitore = " & C_OldF
        EseguiSqlComm(sql)
        sql = "update FornitoriDebiti set IDFornitore  = " & C_fornitore & " where IDFornitore = " & C_OldF
        EseguiSqlComm(sql)
        sql = "update FornitoriPagamenti set IdFornitore  = " & C_fornitore & " where IdFornitore = " & C_OldF
        EseguiSqlComm(sql)
        sql = "update ordineIntestazione set IdContatto   = " & C_fornitore & " where IdContatto  = " & C_OldF
        EseguiSqlComm(sql)
        sql = "update NotaIntestazione set IdContatto = " & C_fornitore & " where IdContatto= " & C_OldF
        EseguiSqlComm(sql)
        sql = "update FatturaIntestazione set IdContatto = " & C_fornitore & " where IdContatto= " & C_OldF
        EseguiSqlComm(sql)
        sql = "update BilancioRiassuntoMcsDettagliato set IdContatto = " & C_fornitore & " where IdContatto= " & C_OldF
        EseguiSqlComm(sql)
        sql = "update BilancioRiassuntoDettagliato set IdContatto = " & C_fornitore & " where IdContatto= " & C_OldF
        EseguiSqlComm(sql)
        ' A second pass repeats the same updates with errors ignored, so any statement that failed
        ' in the first pass gets another try without stopping the rest. This pass also covers
        ' BustePaga2024, which the first pass does not touch.
        On Error Resume Next
        sql = "update partitadoppia set idcontatto = " & C_fornitore & " where idcontatto = " & C_OldF
        EseguiSqlComm(sql)
        sql = "update partitadoppiaextra set idcontatto = " & C_fornitore & " where idcontatto = " & C_OldF
        EseguiSqlComm(sql)
        sql = "update partitadoppiaValuta set idcontatto = " & C_fornitore & " where idcontatto = " & C_OldF
        EseguiSqlComm(sql)
        sql = "update partitadoppia set idconto = " & C_Conto & " where idcontatto = " & C_fornitore & vbCrLf & "AND DataTransazione > " & StringaData(Id_DataBilancio)
        EseguiSqlComm(sql)
        sql = "update partitadoppiaextra set idconto = " & C_Conto & " where idcontatto = " & C_fornitore & vbCrLf & "AND DataTransazione > " & StringaData(Id_DataBilancio)
        EseguiSqlComm(sql)
        sql = "update partitadoppiaValuta set idconto = " & C_Conto & " where idcontatto = " & C_fornitore & vbCrLf & "AND DataTransazione > " & StringaData(Id_DataBilancio)
        EseguiSqlComm(sql)
        sql = "update partitadoppia set idgruppo = " & C_Gruppo & " where idcontatto = " & C_fornitore & vbCrLf & "AND DataTransazione > " & StringaData(Id_DataBilancio)
        EseguiSqlComm(sql)
        sql = "update partitadoppiaextra set idgruppo = " & C_Gruppo & " where idcontatto = " & C_fornitore & vbCrLf & "AND DataTransazione > " & StringaData(Id_DataBilancio)
        EseguiSqlComm(sql)
        sql = "update partitadoppiaValuta set idgruppo = " & C_Gruppo & " where idcontatto = " & C_fornitore & vbCrLf & "AND DataTransazione > " & StringaData(Id_DataBilancio)
        EseguiSqlComm(sql)

        sql = "update Acquisti set idcontatto = " & C_fornitore & " where idcontatto = " & C_OldF
        EseguiSqlComm(sql)
        sql = "update ClientiImpegniProgettiTesta set IDContatto = " & C_fornitore & " where IDContatto= " & C_OldF
        EseguiSqlComm(sql)
        sql = "update ClientiCrediti set IDFornitore = " & C_fornitore & " where IDFornitore = " & C_OldF
        EseguiSqlComm(sql)
        sql = "update ClientiIncassi set IdFornitore  = " & C_fornitore & " where IdFornitore = " & C_OldF
        EseguiSqlComm(sql)
        sql = "update bustetesta set IDContatto = " & C_fornitore & " where IDContatto= " & C_OldF
        EseguiSqlComm(sql)
        sql = "update BustePaga2024 set IDContatto = " & C_fornitore & " where IDContatto= " & C_OldF
        EseguiSqlComm(sql)
        sql = "update ContattiSedi set idContatto = " & C_fornitore & " where idContatto= " & C_OldF
        EseguiSqlComm(sql)
        sql = "update FornitoriAcquisti set IDFornitore  = " & C_fornitore & " where IDFornitore = " & C_OldF
        EseguiSqlComm(sql)
        sql = "update FornitoriAcquistiPagamenti set IdFornitore  = " & C_fornitore & " where IdFornitore = " & C_OldF
        EseguiSqlComm(sql)
        sql = "update FornitoriDebiti set IDFornitore  = " & C_fornitore & " where IDFornitore = " & C_OldF
        EseguiSqlComm(sql)
        sql = "update FornitoriPagamenti set IdFornitore  = " & C_fornitore & " where IdFornitore = " & C_OldF
        EseguiSqlComm(sql)
        sql = "update ordineIntestazione set IdContatto   = " & C_fornitore & " where IdContatto  = " & C_OldF
        EseguiSqlComm(sql)
        sql = "update NotaIntestazione set IdContatto = " & C_fornitore & " where IdContatto= " & C_OldF
        EseguiSqlComm(sql)
        sql = "update FatturaIntestazione set IdContatto = " & C_fornitore & " where IdContatto= " & C_OldF
        EseguiSqlComm(sql)
        Dim TM#
        TM = C_OldF
        sql = "update BilancioRiassuntoMcsDettagliato set IdContatto = " & C_fornitore & " where IdContatto= " & C_OldF
        EseguiSqlComm(sql)
        sql = "update BilancioRiassuntoDettagliato set IdContatto = " & C_fornitore & " where IdContatto= " & C_OldF
        EseguiSqlComm(sql)

        Exit Sub
' Resume Next continues with the statement after the one that failed.
L0:     MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub
    Public Sub PuliziaContatti()

        ' With Resume Next in force for the whole method, each failing statement is skipped and
        ' the next one runs.
        On Error Resume Next
        ' The mapping tables are deduplicated first, so each idCancella reaches the loop with a
        ' single target.
        RigeneraContattiRaggruppa()
        ' Each space followed by a non-breaking space (ChrW 160) becomes a single space.
        sql = "Update contatti set Nomesocietà = Replace (NomeSocietà,' " & ChrW(160) & "', ' ') "
        cn.Execute(sql)
        ' One Replace pass halves runs of spaces rather than collapsing them; four spaces become
        ' two.
        sql = "UPDATE Contatti set NomeSocietà =Replace(NomeSocietà, '  ',' ') "
        cn.Execute(sql)
        sql = "UPDATE Contatti set NomeSocietà = Trim(NomeSocietà) "
        cn.Execute(sql)
        ' Mappings with a zero id or mapping a contact onto itself would merge nothing, so they
        ' are dropped.
        cn.Execute("delete from ContattiRaggruppa where idcancella =0")
        cn.Execute("delete from ContattiRaggruppa where IdNuovo =0")
        cn.Execute("delete from ContattiRaggruppa where IdNuovo =idcancella")
        sql = "Delete from ContattiRaggruppa WHERE idCancella=IdNuovo"
        EseguiSqlComm(sql)
        sql = "Delete from ContattiRaggruppa WHERE IdNuovo =0 or IdNuovo Is Null"
        EseguiSqlComm(sql)
        ' A mapping is kept only if its target contact exists; otherwise the merge would point
        ' records at a missing contact.
        sql = "Delete from ContattiRaggruppa WHERE Not Exists " &
                        "(Select IdContatto from Contatti where IdContatto=ContattiRaggruppa.IdNuovo)"
        EseguiSqlComm(sql)
        ' Removes any row whose old id is itself the target of another row. With rows A→B and B→C,
        ' the row B→C is deleted and only A→B remains, so no merge target is also merged away in
        ' the same run.
        sql = "DELETE from ContattiRaggruppa WHERE Exists " &
                        "(Select IdNuovo from ContattiRaggruppa CR where IdNuovo=ContattiRaggruppa.idCancella)"
        EseguiSqlComm(sql)
        sql = "DELETE from ContattiRaggruppaBadge WHERE Exists " &
                      "(Select BadgeNuovo from ContattiRaggruppaBadge CR where BadgeNuovo=ContattiRaggruppaBadge.BadgeCancella)"
        EseguiSqlComm(sql)
        sql = "Delete from ContattiRaggruppaBadge WHERE BadgeCancella=BadgeNuovo"
        EseguiSqlComm(sql)
        ' Rows whose badge does not compare greater than the string '0', such as '0' itself, or
        ' that are null, are discarded; the same is then done for BadgeNuovo.
        sql = "Delete from ContattiRaggruppaBadge WHERE NOT BadgeCancella >'0' or BadgeCancella Is Null"
        EseguiSqlComm(sql)
        sql = "Delete from ContattiRaggruppaBadge WHERE NOT BadgeNuovo >'0' or BadgeNuovo Is Null"
        EseguiSqlComm(sql)
        ' A badge mapping survives only if some contact carries the target badge.
        sql = "Delete from ContattiRaggruppaBadge WHERE Not Exists (Select Badge from Contatti where Badge=ContattiRaggruppaBadge.BadgeNuovo)"
        EseguiSqlComm(sql)

        ' Only mappings whose old contact still exists, or still has ledger rows, need merging;
        ' already finished merges are skipped.
        sql = "Select * From ContattiRaggruppa" &
                      vbCrLf & " WHERE EXISTS (Select idContatto from Contatti where idContatto = ContattiRaggruppa.idCancella)" &
                      vbCrLf & " OR EXISTS (Select idContatto from PartitaDoppia where idContatto = ContattiRaggruppa.idCancella)"
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Do While Not rrcd0.EOF
            Dim NI#, NO#
            NI = rrcd0("IdNuovo").Value
            NO = rrcd0("IdCancella").Value
            Dim BNN$, BNO$, IDD#, IdC2#, IDG#
            ' The badges are looked up from both ids so RaggruppaNomiContatti can also remap
            ' badges in partitadoppia.
            BNN = F_Badge(rrcd0("IdNuovo").Value)
            BNO = F_Badge(rrcd0("IdCancella").Value)
            IDD = F_IdDonatoreDaBadge(BNO)
            ' The surviving contact's account is read from NI, and its linked group comes from
            ' Conto_Collegato on that account.
            IdC2 = IdContoRiLeggi(NI)
            IDG = Conto_Collegato(IdC2)
            ' The merge runs only when IsNt is false for both ids, the account and the group;
            ' other rows are passed over and left in the table.
            If Not IsNt(IDG) And Not IsNt(IdC2) And Not IsNt(NI) And Not IsNt(NO) Then RaggruppaNomiContatti(CDbl(NI), CDbl(NO), CStr(BNN), CStr(BNO), CDbl(IdC2), CDbl(IDG))
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        ' Each ledger badge with a badge mapping is replaced by its target; Max picks one target
        ' when a badge maps to several. Rows without a mapping keep their badge because of the
        ' second condition.
        sql = "update partitadoppia set Badge = (Select Max(BadgeNuovo) FROM ContattiRaggruppaBadge  where BadgeCancella =partitadoppia.Badge) " &
                vbCrLf & " WHERE NOT Badge IS NUll" &
                vbCrLf & " AND  NOT (Select Max(BadgeNuovo) FROM ContattiRaggruppaBadge  where BadgeCancella =partitadoppia.Badge) IS NUll"
        cn.Execute(sql)
        cn.Execute("delete from ContattiRaggruppa where idcancella =0")
        cn.Execute("delete from ContattiRaggruppa where IdNuovo =0")

        ' Merged contacts are physically deleted only when no partitadoppia row still refers to
        ' them by id or by badge; the rest are just closed below.
        sql = "Delete from Contatti where Exists (Select IdCancella FROM   ContattiRaggruppa Where IdCancella = Contatti.idContatto)" &
              vbCrLf & " AND Not Exists (Select IdContatto from Partitadoppia where IdContatto = contatti.idcontatto)" &
              vbCrLf & " AND Not Exists (Select Badge from Partitadoppia where Badge = contatti.Badge)"
        cn.Execute(sql)

        ' Every contact that is the source of an id or badge mapping is marked closed.
        sql = "UPDATE Contatti  SET CHIUSO = 1" &
           vbCrLf & "WHERE EXISTS (SELECT IdCancella From ContattiRaggruppa Where IdCancella=Contatti.IdContatto)"
        cn.Execute(sql)

        sql = "UPDATE Contatti  SET CHIUSO = 1" &
             vbCrLf & "WHERE EXISTS (SELECT BadgeCancella From ContattiRaggruppaBadge Where BadgeCancella=Contatti.Badge)"
        cn.Execute(sql)


        ' A contact is reopened when it has ledger rows after the balance date, no open contact
        ' shares its name, and it is not the source of an id or badge mapping.
        sql = "UPDATE Contatti  SET CHIUSO = 0" &
                 vbCrLf & "WHERE EXISTS (SELECT IdContatto From PartitaDoppia Where IdContatto=Contatti.IdContatto AND DataTransazione >  " & StringaData(Id_DataBilancio) & ")" &
                 vbCrLf & "AND NOT EXISTS (SELECT NomeSocietà tto From Contatti C Where NomeSocietà=Contatti.NomeSocietà and Chiuso=0)" &
                 vbCrLf & "And Not EXISTS (SELECT IdContatto From ContattiRaggruppa C Where idCancella=Contatti.IdContatto) " &
                  vbCrLf & "And Not EXISTS (SELECT Badge From ContattiRaggruppaBadge C Where BadgeCancella=Contatti.Badge) "
        cn.Execute(sql)
        Exit Sub
L0:     MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub
    ''' <summary>
    ''' Rebuilds both mapping tables without duplicate rows. Each table is copied with GROUP BY into
    ''' a TMP table, the original is dropped, and the copy is renamed with sp_rename. It then
    ''' collapses every idCancella that still has several targets down to its highest IdNuovo.
    ''' </summary>
    Public Sub RigeneraContattiRaggruppa()
        ' Leftover TMP tables from an earlier run are dropped; the error when none exists is
        ' ignored.
        On Error Resume Next
        sql = "DROP TABLE  ContattiRaggruppaTMP "
        cn.Execute(sql)
        sql = "DROP TABLE  ContattiRaggruppaBadgeTMP "
        cn.Execute(sql)
        On Error GoTo L0
        sql = "CREATE TABLE  ContattiRaggruppaTMP ("
        sql = sql & vbCrLf & " ID   int  IDENTITY(1,1) NOT NULL,"
        sql = sql & vbCrLf & " idCancella  Int Not Null,"
        sql = sql & vbCrLf & " IdNuovo  Int Not Null "
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)
        sql = " CREATE TABLE ContattiRaggruppaBadgeTMP ("
        sql = sql & vbCrLf & " ID int IDENTITY(1,1) NOT NULL"
        sql = sql & vbCrLf & " ,BadgeCancella NVarChar(20) NULL"
        sql = sql & vbCrLf & " ,BadgeNuovo  NVarChar(20) NOT NULL"
        sql = sql & vbCrLf & " ) "
        cn.Execute(sql)

        ' Grouping on both columns collapses identical pairs into one row, and the new IDENTITY
        ' column renumbers them from 1.
        sql = "INSERT INTO  ContattiRaggruppaTMP ("
        sql = sql & vbCrLf & " idCancella ,"
        sql = sql & vbCrLf & " IdNuovo  "
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & "SELECT"
        sql = sql & vbCrLf & " idCancella ,"
        sql = sql & vbCrLf & " IdNuovo  "
        sql = sql & vbCrLf & " FROM ContattiRaggruppa"
        sql = sql & vbCrLf & " GROUP BY"
        sql = sql & vbCrLf & " idCancella ,"
        sql = sql & vbCrLf & " IdNuovo  "
        cn.Execute(sql)

        sql = "INSERT INTO  ContattiRaggruppaBadgeTMP ("
        sql = sql & vbCrLf & " BadgeCancella ,"
        sql = sql & vbCrLf & " BadgeNuovo  "
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & "SELECT"
        sql = sql & vbCrLf & " BadgeCancella ,"
        sql = sql & vbCrLf & " BadgeNuovo  "
        sql = sql & vbCrLf & " FROM ContattiRaggruppaBadge"
        sql = sql & vbCrLf & " GROUP BY"
        sql = sql & vbCrLf & " BadgeCancella ,"
        sql = sql & vbCrLf & " BadgeNuovo  "
        cn.Execute(sql)
        sql = "DROP TABLE  ContattiRaggruppa "
        cn.Execute(sql)
        sql = "DROP TABLE  ContattiRaggruppaBadge "
        cn.Execute(sql)
        ' sp_rename is the SQL Server procedure for renaming objects; after it, the TMP copies
        ' take the original names.
        sql = "EXECUTE sp_rename N'ContattiRaggruppaTMP', N'ContattiRaggruppa', 'OBJECT'"
        cn.Execute(sql)
        sql = "EXECUTE sp_rename N'ContattiRaggruppaBadgeTMP', N'ContattiRaggruppaBadge', 'OBJECT'"
        cn.Execute(sql)

        ' Self-mappings and rows with a null badge on either side are removed from the renamed
        ' badge table.
        cn.Execute("delete from ContattiRaggruppaBadge where BadgeCancella =BadgeNuovo")
        cn.Execute("delete from ContattiRaggruppaBadge where BadgeCancella IS NULL")
        cn.Execute("delete from ContattiRaggruppaBadge where BadgeNuovo IS NULL")
        On Error Resume Next
        sql = "DROP TABLE  ContattiRaggruppaTMP "
        cn.Execute(sql)

        On Error GoTo L0
        ' The second phase resolves idCancella values that map to several different IdNuovo
        ' values.
        sql = "CREATE TABLE  ContattiRaggruppaTMP ("
        sql = sql & vbCrLf & " ID   int  IDENTITY(1,1) Not NULL,"
        sql = sql & vbCrLf & " idCancella  Int Not Null,"
        sql = sql & vbCrLf & " IdNuovo  Int Not Null "
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)
        sql = "INSERT INTO  ContattiRaggruppaTMP ("
        sql = sql & vbCrLf & " idCancella  "
        sql = sql & vbCrLf & " ,IdNuovo  "
        sql = sql & vbCrLf & ")"

        sql = sql & vbCrLf & " Select"
        sql = sql & vbCrLf & " idCancella  "
        ' Max picks one target per old id. For example, rows 5→7 and 5→9 yield the single row 5→9.
        sql = sql & vbCrLf & " ,(SELECT Max(IdNuovo) From ContattiRaggruppa C where IdCancella = ContattiRaggruppa.IdCancella) "
        sql = sql & vbCrLf & " FROM ContattiRaggruppa "
        ' Only ids counted more than once are copied. After the first phase the pairs are
        ' distinct, so a count above one means conflicting targets.
        sql = sql & vbCrLf & " WHERE (Select COUNT(idCancella) FROM  ContattiRaggruppa As C  WHERE (idCancella = ContattiRaggruppa.idCancella)) > 1 "
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " idCancella  "

        cn.Execute(sql)
        ' All rows of those conflicting ids are removed, and the resolved single rows are inserted
        ' back from TMP below.
        sql = "DELETE  FROM ContattiRaggruppa "
        sql = sql & vbCrLf & " WHERE (Select COUNT(idCancella) FROM  ContattiRaggruppa As C  WHERE (idCancella = ContattiRaggruppa.idCancella)) > 1 "
        cn.Execute(sql)

        sql = "INSERT INTO  ContattiRaggruppa ("
        sql = sql & vbCrLf & " idCancella  "
        sql = sql & vbCrLf & " ,IdNuovo  "
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " Select"
        sql = sql & vbCrLf & " idCancella  "
        sql = sql & vbCrLf & " ,IdNuovo  "
        sql = sql & vbCrLf & " FROM ContattiRaggruppaTMP "
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " idCancella  "
        sql = sql & vbCrLf & " ,IdNuovo  "
        cn.Execute(sql)
        sql = "DROP TABLE  ContattiRaggruppaTMP "
        cn.Execute(sql)
        Exit Sub
' Any failure is shown and its SQL saved, and the rebuild stops so the original tables are kept.
L0:     MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Exit Sub
    End Sub

End Module
