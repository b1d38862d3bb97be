' Applies schema and data changes to the database, each routine building SQL text in the shared
' sql variable and running it through cn.Execute. SostituisciPL remaps badges on PartitaDoppia
' rows and fills their contact from the new badge. It moves those rows onto groups and accounts
' taken from each contact's Tipoanagrafica, relabels account 10150540 and group 2426001, deletes
' account 10025816 once nothing uses it and lengthens eight-character badges. The other routines
' add columns to PartitaDoppia, PartitaDoppiaExtra and Progetti, and create and fill CambiWhat.
' Each routine logs a failing statement through SalvaInTxtComando and carries on with the next
' one.
Partial Module ModUpdateDb

    ''' <summary>
    ''' Steps depend on the results of earlier ones and must keep this order: badges first, then
    ''' contacts, groups, accounts and projects, with the removal of the emptied account and group
    ''' last.
    ''' </summary>
    Public Sub SostituisciPL()
        ' The whole procedure runs only when Identificasede.V_vellalor is set.
        If Not Identificasede.V_vellalor Then Exit Sub

        ' A failing Execute jumps to Gest_Errori, which logs the current sql text and resumes
        ' after it, so later steps still run when an earlier one fails.
        On Error GoTo Gest_Errori

        ' These ten updates go to the server together in one Execute, so the error handler treats
        ' the whole batch as a single step and logs its full text.
        sql = " Update Partitadoppia SET Badge ='PI0100185' WHERE IdConto =10025816 AND Badge = 'DI0100036'"
        sql = sql & vbCrLf & " Update Partitadoppia SET Badge ='PI0100179' WHERE IdConto =10025816 AND Badge = 'SL6300930'"
        sql = sql & vbCrLf & " Update Partitadoppia SET Badge ='PL0100144' WHERE IdConto =10025816 AND Badge = 'SL7300342'"
        sql = sql & vbCrLf & " Update Partitadoppia SET Badge ='PI0100003' WHERE IdConto =10025816 AND Badge = 'DL7900015'"
        sql = sql & vbCrLf & " Update Partitadoppia SET Badge ='PL0100099' WHERE IdConto =10025816 AND Badge = 'SL10440048'"
        sql = sql & vbCrLf & " Update Partitadoppia SET Badge ='PL0100082' WHERE IdConto =10025816 AND Badge = 'SL17600086'"
        sql = sql & vbCrLf & " Update Partitadoppia SET Badge ='PL0100075' WHERE IdConto =10025816 AND Badge = 'SL17600428'"
        sql = sql & vbCrLf & " Update Partitadoppia SET Badge ='PL0100076' WHERE IdConto =10025816 AND Badge = 'SL17600429'"
        sql = sql & vbCrLf & " Update Partitadoppia SET Badge ='PI0100064' WHERE IdConto =10025816 AND Badge = 'SL17600541'"

        sql = sql & vbCrLf & " Update Partitadoppia SET Badge ='PI0100185' WHERE IdConto =10034331 AND Badge = 'DI0100036'"
        cn.Execute(sql)

        ' Badge remapping has to finish before the IdContatto step below, which looks contacts up
        ' by the new badge.
        sql = "UPDATE PartitaDoppia set Badge ='PL0100149' WHERE IdConto =10025816 AND Badge ='DI0100005'"
        cn.Execute(sql)
        sql = "UPDATE PartitaDoppia set Badge ='PL0100149' WHERE IdConto =10025816 AND Badge ='DI0100005'"
        cn.Execute(sql)
        sql = "UPDATE PartitaDoppia set Badge ='PL0100149' WHERE IdConto =10025816 AND Badge ='SI0100659'"
        cn.Execute(sql)
        sql = "UPDATE PartitaDoppia set Badge ='PL0100149' WHERE IdConto =10025816 AND Badge ='SL10440301'"
        cn.Execute(sql)

        '' correggo idcontatto
        sql = "UPDATE Partitadoppia set IdContatto ="
        ' The EXISTS filter limits the change to rows whose badge belongs to a contact of type 22
        ' or 23; the scalar subquery must find a single contact per badge, or the statement fails
        ' and is logged.
        sql = sql & vbCrLf & "                 (SELECT IdContatto from Contatti where Badge = Partitadoppia.badge) "
        sql = sql & vbCrLf & "                 where idConto = 10025816 "
        sql = sql & vbCrLf & "                 AND EXISTS (SELECT Badge From Contatti WHERE Badge = Partitadoppia.badge and idTipoAnagrafica between 22 and 23)"
        cn.Execute(sql)


        'correggi partite doppie contro partner trasformate in trasferte di prestazioni
        sql = "UPDATE Partitadoppia set IdGruppo = "
        ' Both IdGruppo passes run before the IdConto passes because they pick rows by their
        ' current IdConto; once IdConto is rewritten those rows would no longer match 10025816.
        sql = sql & vbCrLf & "                 (SELECT TA.IdConto1 from Contatti CO "
        sql = sql & vbCrLf & "                                  Inner Join Tipoanagrafica TA ON Co.IdTipoanagrafica = Ta.IdTipoanagrafica "
        sql = sql & vbCrLf & "                         where idContatto = Partitadoppia.IdContatto) "
        sql = sql & vbCrLf & "                 where idConto = 10025816  "
        sql = sql & vbCrLf & "                 and IdContatto > 0"
        sql = sql & vbCrLf & "                 AND EXISTS (SELECT Badge From Contatti WHERE Badge = Partitadoppia.badge and idTipoAnagrafica between 22 and 23)"
        ' The NOT ... IS NULL guard skips rows whose contact is missing or whose type has no
        ' IdConto1, so IdGruppo is never overwritten with NULL here.
        sql = sql & vbCrLf & "                 AND NOT (SELECT IdConto1 from Contatti CO "
        sql = sql & vbCrLf & "                                  Inner Join Tipoanagrafica TA ON Co.IdTipoanagrafica = Ta.IdTipoanagrafica "
        sql = sql & vbCrLf & "                         where idContatto = Partitadoppia.IdContatto) IS NULL "
        cn.Execute(sql)

        'correggi partite doppie contro partner
        sql = "UPDATE Partitadoppia set IdGruppo = "
        ' This pass matches on IdContatto rather than on the badge, and also takes rows with a
        ' NULL IdConto or already on 10150540, so it reaches rows the badge-based pass left out.
        sql = sql & vbCrLf & "                 (SELECT TA.IdConto1 from Contatti CO "
        sql = sql & vbCrLf & "                                  Inner Join Tipoanagrafica TA ON Co.IdTipoanagrafica = Ta.IdTipoanagrafica "
        sql = sql & vbCrLf & "                         where idContatto = Partitadoppia.IdContatto) "
        sql = sql & vbCrLf & "                 where (idConto = 10025816 OR IdConto IS NULL OR IdConto = 10150540) "
        sql = sql & vbCrLf & "                 and IdContatto > 0"
        sql = sql & vbCrLf & "                 AND EXISTS (SELECT IdContatto From Contatti WHERE IdContatto = Partitadoppia.IdContatto and idTipoAnagrafica between 22 and 23)"
        sql = sql & vbCrLf & "                 AND NOT (SELECT IdConto1 from Contatti CO "
        sql = sql & vbCrLf & "                                  Inner Join Tipoanagrafica TA ON Co.IdTipoanagrafica = Ta.IdTipoanagrafica "
        sql = sql & vbCrLf & "                         where idContatto = Partitadoppia.IdContatto) IS NULL "
        cn.Execute(sql)


        '' gestione DI0100005 correggo  idConto
        sql = "UPDATE Partitadoppia set IdConto = "
        ' Mirrors the IdGruppo passes but copies the type's IdConto instead of IdConto1; the same
        ' IS NULL guard keeps a row on its current account when the type gives none.
        sql = sql & vbCrLf & "                 (SELECT TA.IdConto from Contatti CO "
        sql = sql & vbCrLf & "                                   Inner Join Tipoanagrafica TA ON Co.IdTipoanagrafica = Ta.IdTipoanagrafica "
        sql = sql & vbCrLf & "                          where idContatto = Partitadoppia.IdContatto) "
        sql = sql & vbCrLf & "                 where idConto = 10025816  "
        sql = sql & vbCrLf & "                 and IdContatto > 0"
        sql = sql & vbCrLf & "                 AND EXISTS (SELECT Badge From Contatti WHERE Badge = Partitadoppia.badge and idTipoAnagrafica between 22 and 23)"
        sql = sql & vbCrLf & "                 AND NOT (SELECT IdConto from Contatti CO "
        sql = sql & vbCrLf & "                                   Inner Join Tipoanagrafica TA ON Co.IdTipoanagrafica = Ta.IdTipoanagrafica "
        sql = sql & vbCrLf & "                          where idContatto = Partitadoppia.IdContatto) IS NULL "
        cn.Execute(sql)


        '' correggo idconto partite contro partner in crediti
        sql = "UPDATE Partitadoppia set IdConto = "
        ' Like the second IdGruppo pass, this matches by IdContatto, so rows that carry no badge
        ' are moved too.
        sql = sql & vbCrLf & "                 (SELECT TA.IdConto from Contatti CO "
        sql = sql & vbCrLf & "                                   Inner Join Tipoanagrafica TA ON Co.IdTipoanagrafica = Ta.IdTipoanagrafica "
        sql = sql & vbCrLf & "                          where idContatto = Partitadoppia.IdContatto) "
        sql = sql & vbCrLf & "                 where (idConto = 10025816 OR IdConto IS NULL OR IdConto = 10150540) "
        sql = sql & vbCrLf & "                 and IdContatto > 0"
        sql = sql & vbCrLf & "                 AND EXISTS (SELECT IdContatto From Contatti WHERE IdContatto = Partitadoppia.IdContatto and idTipoAnagrafica between 22 and 23)"
        sql = sql & vbCrLf & "                 AND NOT (SELECT IdConto from Contatti CO "
        sql = sql & vbCrLf & "                                   Inner Join Tipoanagrafica TA ON Co.IdTipoanagrafica = Ta.IdTipoanagrafica "
        sql = sql & vbCrLf & "                          where idContatto = Partitadoppia.IdContatto) IS NULL "
        cn.Execute(sql)

        '' azzero i badge per le righe di partner sul conto crediti
        sql = "UPDATE Partitadoppia set Badge = NULL "
        sql = sql & vbCrLf & "                 where idContatto > 0  "
        sql = sql & vbCrLf & "                 AND EXISTS (SELECT Badge From Contatti WHERE Badge = Partitadoppia.badge and idTipoAnagrafica between 22 and 23) "
        sql = sql & vbCrLf & "                 AND IdConto = 10150540 "
        sql = sql & vbCrLf & "                 and NOT  Badge IS NULL"
        cn.Execute(sql)


        ' Fills a missing or zero project from the row's account, so it must follow the IdConto
        ' changes; a row whose account has no Conti entry gets NULL.
        sql = "UPDATE Partitadoppia set IdProgetto = (SELECT IdProgetto From Conti WHERE IdConto = Partitadoppia.IdConto ) "
        sql = sql & vbCrLf & "                 WHERE IdProgetto = 0 "
        sql = sql & vbCrLf & "                 OR IdProgetto IS NULL"
        cn.Execute(sql)

        sql = "UPDATE Conti Set ContoReport = 'B05.01.0015'  Where IdConto = 10150540"
        cn.Execute(sql)
        ' Copies the ContoReport value set just above, so it has to run after that update;
        ' IdChiave becomes 'B05.01.0015'.
        sql = "UPDATE Conti Set IdChiave =ContoReport  Where IdConto = 10150540"
        cn.Execute(sql)
        sql = "UPDATE Conti Set NomeConto ='Crediti vs Partner Locali'  Where IdConto = 10150540"
        cn.Execute(sql)
        sql = "UPDATE Conti Set Number = 15 Where IdConto = 10150540"
        cn.Execute(sql)

        sql = "UPDATE GruppiCoge Set BudgetItem = 'B05.01.0015'  Where IdGruppo = 2426001"
        cn.Execute(sql)
        sql = "UPDATE GruppiCoge Set Dettagli ='Crediti vs Partner Locali'   Where IdGruppo = 2426001"
        cn.Execute(sql)
        sql = "UPDATE GruppiCoge Set Number1 = 15 Where IdGruppo = 2426001"
        cn.Execute(sql)

        '' elimino conto fondo comune risorse
        sql = "DELETE FROM Conti WHERE IdConto = 10025816 and not EXISTS (Select IdConto from partitadoppia where IdConto = Conti.IdConto)"
        cn.Execute(sql)
        sql = "DELETE FROM GruppiCoge  Where IdGruppo = 1064001 and not EXISTS (Select idGruppo from partitadoppia where idGruppo = GruppiCoge.idgruppo)"
        cn.Execute(sql)


        '' unifico i badge da 8 caratteri come il 97xxxxxx
        sql = " UPDATE Contatti SET Badge=SUBSTRING(Badge, 1, 4)+'0'+SUBSTRING(Badge, 5, 4)  where len(badge) =8 and SUBSTRING(Badge, 3, 2)=97"
        ' Each statement inserts '0' after the fourth character of an eight-character value whose
        ' third and fourth characters are 97; for example 'AB971234' becomes 'AB97' + '0' + '1234'
        ' = 'AB9701234'. The result has nine characters and no longer matches, and every table
        ' holding badges gets the same rule so references stay aligned.
        sql = sql & vbCrLf & " UPDATE ContattiSalva SET Badge=SUBSTRING(Badge, 1, 4)+'0'+SUBSTRING(Badge, 5, 4)  where len(badge) =8 and SUBSTRING(Badge, 3, 2)=97"
        sql = sql & vbCrLf & " UPDATE partitadoppia SET Badge=SUBSTRING(Badge, 1, 4)+'0'+SUBSTRING(Badge, 5, 4)  where len(badge) =8 and SUBSTRING(Badge, 3, 2)=97"
        sql = sql & vbCrLf & " Update ContattiRaggruppaBadge SET BadgeCancella=SUBSTRING(BadgeCancella, 1, 4)+'0'+SUBSTRING(BadgeCancella, 5, 4)  where len(BadgeCancella) =8 and SUBSTRING(BadgeCancella, 3, 2)=97"
        sql = sql & vbCrLf & " Update ContattiRaggruppaBadge SET BadgeNuovo=SUBSTRING(BadgeNuovo, 1, 4)+'0'+SUBSTRING(BadgeNuovo, 5, 4)  where len(BadgeNuovo) =8 and SUBSTRING(BadgeNuovo, 3, 2)=97"
        cn.Execute(sql)

        Exit Sub
Gest_Errori:
        ' Logs the sql text and continues with the statement after the one that failed.
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

    ''' <summary>
    ''' Adds a Dividi flag defaulting to 1 to both tables; since the column is NOT NULL with a
    ''' default, existing rows receive 1 when it is added, and if the column already exists the
    ''' ALTER fails, is logged and the updates still run.
    ''' </summary>
    Private Sub AddDividiPD()

        On Error GoTo Gest_Errori

        sql = " ALTER Table PartitaDoppia ADD Dividi bit Not NULL  DEFAULT (1)"
        cn.Execute(sql)
        sql = " ALTER Table PartitaDoppiaExtra ADD Dividi bit Not NULL  DEFAULT (1)"
        cn.Execute(sql)
        sql = " UPDATE PartitaDoppia Set Dividi = 1 where Dividi is null"
        cn.Execute(sql)
        sql = " UPDATE PartitaDoppiaExtra Set Dividi = 1 where Dividi is null"
        cn.Execute(sql)

        Exit Sub
Gest_Errori:
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

    ''' <summary>
    ''' Creates CambiWhat with five rows of labels in five languages, adds IdWhat to Progetti and
    ''' sets it to 1 on every project. It then overrides that value depending on
    ''' Identificasede.V_vellalor and on the rows found in Cambi and CambiFissi.
    ''' </summary>
    Private Sub AggiornaTabCambi()
        On Error GoTo Gest_Errori
        sql = " Create Table CambiWhat ("
        sql = sql & vbCrLf & " IDNum int IDENTITY(1,1) NOT NULL"
        sql = sql & vbCrLf & " , IDEuro Int Null "
        sql = sql & vbCrLf & " , ID Int Null "
        sql = sql & vbCrLf & " , IT Nvarchar(50) NULL"
        sql = sql & vbCrLf & " , EN Nvarchar(50) NULL"
        sql = sql & vbCrLf & " , ES Nvarchar(50) NULL"
        sql = sql & vbCrLf & " , PO Nvarchar(50) NULL"
        sql = sql & vbCrLf & " , FR Nvarchar(50) NULL"
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)

        cn.Execute("INSERT INTO CambiWhat (IdEuro, ID, IT, EN, ES, PO, FR) VALUES (1,1, 'InforEuro', 'InforEuro', 'InforEuro', 'InforEuro', 'InforEuro' )")
        cn.Execute("INSERT INTO CambiWhat (IdEuro, ID, IT, EN, ES, PO, FR) VALUES (2,2, 'Banca d`Italia', 'Apply OER', 'Aplica TCO', 'Aplicar TCO', 'Appliquer TCO' )")
        cn.Execute("INSERT INTO CambiWhat (IdEuro, ID, IT, EN, ES, PO, FR) VALUES (1,5, 'Tasso UN', 'UN Rate', 'Tasa Cambio UN', 'Taxa de câmbio UN', 'Taux de change UN' )")
        cn.Execute("INSERT INTO CambiWhat (IdEuro, ID, IT, EN, ES, PO, FR) VALUES (3,3, 'Cambio fisso a Euro', 'Fixed to Euro', 'Fixado em Euro', 'Fijo en euros', 'Fixé en Euro' )")
        cn.Execute("INSERT INTO CambiWhat (IdEuro, ID, IT, EN, ES, PO, FR) VALUES (7,7, 'T.cambio Fisso Valute', 'Fixed Other Currencies', 'Outras moedas fixas', 'Otras monedas fijas', 'Autres devises fixes' )")

        sql = " ALTER TABLE progetti ADD IdWhat int NULL"
        cn.Execute(sql)
        cn.Execute("UPDATE PROGETTI Set IdWhat = 1")
        ' Outside V_vellalor only one rule applies: a project whose IdValutaReport is above 1001
        ' gets 3, and every other project keeps 1.
        If Not Identificasede.V_vellalor Then
            cn.Execute("UPDATE PROGETTI Set IdWhat = 3 where IdValutaReport > 1001")
        Else

            cn.Execute("UPDATE Progetti SET IdWhat = 3 where IdValutaReport = 1001 and  exists(Select idProgetto from Cambi where idProgetto =progetti.id)")
            ' These updates run in order, and later ones override earlier ones. A project with
            ' IdValutaReport 1005 and a CambiFissi row for 1005 is skipped by this update, set to
            ' 7 by the next and skipped by the second IdWhat = 5 update, ending at 7. With a
            ' CambiFissi row for another value only, the first two skip it and the second IdWhat =
            ' 5 update sets 5.
            cn.Execute("UPDATE Progetti SET IdWhat = 5 where IdValutaReport > 1001 and not exists(Select idProgetto from CambiFissi where idProgetto =progetti.id)")
            cn.Execute("UPDATE PROGETTI Set IdWhat = 7 where IdValutaReport > 1001 AND EXISTS (SELECT IdProgetto From CambiFissi CF where idProgetto=Progetti.id and IdValutaReport= Progetti.IdValutareport)")
            cn.Execute("UPDATE PROGETTI Set IdWhat = 5 where IdValutaReport > 1001 AND NOT EXISTS (SELECT IdProgetto From CambiFissi CF where idProgetto=Progetti.id and IdValutaReport= Progetti.IdValutareport)")
            cn.Execute("UPDATE PROGETTI Set IdWhat = 1 where IdValutaReport =1001 AND EXISTS (SELECT IdProgetto From Cambi CF where idProgetto=Progetti.id) and not IdWhat = 7 and not IdWhat = 1")
            ' UseDDoc is added by AggiornaApplicaDataCambio; if that has not run yet, only the
            ' UseDDoc statement fails and is logged.
            cn.Execute("UPDATE PROGETTI Set IdWhat = 1 where Id = 10000001 ")
            cn.Execute("UPDATE PROGETTI Set UseDDoc=1 where Id = 10000001 ")
        End If
        Exit Sub
Gest_Errori:
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

    ''' <summary>
    ''' Adds the UseDReport and UseDDoc flags defaulting to 1 and sets both to 1 on every project;
    ''' AggiornaTabCambi and AggiornaPrevaleLocoCambio write these columns, so their updates succeed
    ''' only after this routine has run.
    ''' </summary>
    Private Sub AggiornaApplicaDataCambio()
        On Error GoTo Gest_Errori

        sql = " ALTER TABLE progetti ADD UseDReport Bit Not NULL Default 1"
        cn.Execute(sql)
        sql = " ALTER TABLE progetti ADD UseDDoc Bit Not NULL Default 1"
        cn.Execute(sql)

        cn.Execute("UPDATE PROGETTI Set UseDReport = 1, UseDDoc = 1")

        Exit Sub
Gest_Errori:
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

    ''' <summary>
    ''' Adds FieldPrev defaulting to 0, sets it to 0 on every project and resets UseDReport and
    ''' UseDDoc to 1, which needs those columns from AggiornaApplicaDataCambio.
    ''' </summary>
    Private Sub AggiornaPrevaleLocoCambio()
        On Error GoTo Gest_Errori

        sql = " ALTER TABLE progetti ADD FieldPrev Bit Not NULL Default 0"
        cn.Execute(sql)

        cn.Execute("UPDATE PROGETTI Set FieldPrev = 0")
        cn.Execute("UPDATE PROGETTI Set UseDReport = 1, UseDDoc = 1")

        Exit Sub
Gest_Errori:
        SalvaInTxtComando(sql)
        Resume Next

    End Sub

End Module
