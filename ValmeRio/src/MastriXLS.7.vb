' Builds SQL Server views, one set per workstation, that summarise accounting movements by group
' and contact between two dates, ready for a spreadsheet export. Each function first drops its old
' views with errors ignored, then builds SELECT text whose filters come from shared module state
' (Id_Progetto, Id_sede, Id_SedeAmm, Id_Valuta, Escluso), and creates the views through the shared
' connection cn. The final view ExpRiepVar reads the intermediate views, so they must be created
' first. Each view name ends with ApriDbSede.NomePc, so each workstation gets its own copy.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports ADODB

Partial Module MastriXLS

    ''' <summary>
    ''' Creates three intermediate views and then ExpRiepVar. EstraiElencoMov holds the
    ''' group/contact pairs with movements in the range. EstraiAperture holds the net amounts of
    ''' opening entries dated DateStart. EstraiVariazioni holds deposits and withdrawals in the
    ''' range, excluding opening and closing entries. ExpRiepVar joins them with gruppicoge and
    ''' contatti and computes a balance. DateStart is passed ByRef but is only read here.
    ''' </summary>
    Public Function F_ExpStrApertura(ByRef DateStart As Date, DateEnd As Date) As Boolean

        ' The result stays False unless the last CREATE succeeds; any error after On Error GoTo
        ' jumps to Errori.
        F_ExpStrApertura = False

        ' A DROP fails when the view does not exist yet, for example on the first run, and Resume
        ' Next lets that failure pass silently.
        On Error Resume Next


        Ssql = "DROP View EstraiElencoMov" & ApriDbSede.NomePc
        cn.Execute(Ssql)

        Ssql = "DROP View EstraiAperture" & ApriDbSede.NomePc
        cn.Execute(Ssql)


        Ssql = "DROP view EstraiVariazioni" & ApriDbSede.NomePc
        cn.Execute(Ssql)

        'Elenco Movimenti
        '-----------------------------------------------------------------------------------------------------------------
        Ssql = " SELECT  "

        ' Grouping by idgruppo and idContatto gives one row per pair; a NULL contact forms its own
        ' group and is output as 0.
        Ssql = Ssql & vbCrLf & " idgruppo"
        Ssql = Ssql & vbCrLf & ", Case when  idContatto IS NULL THEN 0 ELSE IdContatto END as IdContatto"


        Ssql = Ssql & vbCrLf & " FROM " & NomeContabilità & " AS P"


        Ssql = Ssql & vbCrLf & " WHERE"
        ' BETWEEN includes both ends, so movements dated DateStart or DateEnd are counted; the
        ' date literal text comes from StringaData.
        Ssql = Ssql & vbCrLf & " (DataTransazione between " & StringaData(DateStart) & " and " & StringaData(DateEnd) & ")"

        ' Each filter is added only when IsNt does not return True for the value, and the value is
        ' concatenated without quotes, so SQL reads it as a number literal.
        If Not IsNt(Id_Progetto) = True Then

            Ssql = Ssql & vbCrLf & " AND "
            Ssql = Ssql & vbCrLf & " (Idprogettorendiconto = "
            Ssql = Ssql & vbCrLf & Id_Progetto
            Ssql = Ssql & vbCrLf & ") "

        End If

        ' Matches either the competence office or the administrative office; the parentheses keep
        ' the OR from escaping the chain of ANDs.
        If Not IsNt(Id_sede) = True Then

            Ssql = Ssql & vbCrLf & " AND"
            Ssql = Ssql & vbCrLf & " (IdSedeCompetenza = "
            Ssql = Ssql & vbCrLf & Id_sede

            Ssql = Ssql & vbCrLf & " OR "
            Ssql = Ssql & vbCrLf & " idsedeamm= " & Id_sede
            Ssql = Ssql & vbCrLf & "   )"

        End If

        ' This can combine with the Id_sede filter above, and then a row must satisfy both
        ' conditions.
        If Not IsNt(Id_SedeAmm) = True Then

            Ssql = Ssql & vbCrLf & " AND"
            Ssql = Ssql & vbCrLf & " (IdSedeamm = "
            Ssql = Ssql & vbCrLf & Id_SedeAmm
            Ssql = Ssql & vbCrLf & ")"

        End If


        If Not IsNt(Id_Valuta) = True Then

            Ssql = Ssql & vbCrLf & " AND"
            Ssql = Ssql & vbCrLf & " (IdValuta = "
            Ssql = Ssql & vbCrLf & Id_Valuta
            Ssql = Ssql & vbCrLf & ")"

        End If


        Ssql = Ssql & vbCrLf & " GROUP BY "

        Ssql = Ssql & vbCrLf & " idgruppo"
        Ssql = Ssql & vbCrLf & ", idContatto"


        ' The SELECT is wrapped in parentheses inside CREATE VIEW, so Ssql must hold a single
        ' complete query at this point.
        sql = "CREATE View EstraiElencoMov" & ApriDbSede.NomePc & " as ("
        sql = sql & Ssql
        sql = sql & vbCrLf & " )"

        'Attenzione da errori prima della linea so Srilvialo su file Is
        On Error GoTo Errori

        SalvaInTxtComando(sql)
        cn.Execute(sql)


        '-----------------------------------------------------------------------------------------------------------------------------


        'Cifre Aperture
        '---------------------------------------------------------------------------------------------------------------------------
        Ssql = " SELECT  "

        Ssql = Ssql & vbCrLf & " idgruppo"
        Ssql = Ssql & vbCrLf & ", Case when  idContatto IS NULL THEN 0 ELSE IdContatto END as IdContatto"

        ' AmountEuro is the net of deposits minus withdrawals; for example, deposits of 100 and
        ' withdrawals of 30 give 70, and an empty sum becomes 0.
        Ssql = Ssql & vbCrLf & ", Case when Sum(EuroDepositi-EuroPrelievi) is NULL THEN 0 ELSE  Sum(EuroDepositi-EuroPrelievi) END As AmountEuro "

        Ssql = Ssql & vbCrLf & " FROM  " & NomeContabilità & " as P"

        Ssql = Ssql & vbCrLf & " WHERE"
        ' Only rows dated exactly DateStart count here, unlike the range used by the other two
        ' views.
        Ssql = Ssql & vbCrLf & " (DataTransazione = " & StringaData(DateStart) & ")"

        If Not IsNt(Id_Progetto) = True Then

            Ssql = Ssql & vbCrLf & " AND "
            Ssql = Ssql & vbCrLf & " (Idprogettorendiconto = "
            Ssql = Ssql & vbCrLf & Id_Progetto
            Ssql = Ssql & vbCrLf & ") "

        End If

        If Not IsNt(Id_sede) = True Then

            Ssql = Ssql & vbCrLf & " AND"
            Ssql = Ssql & vbCrLf & " (IdSedeCompetenza = "
            Ssql = Ssql & vbCrLf & Id_sede

            Ssql = Ssql & vbCrLf & " OR "
            Ssql = Ssql & vbCrLf & " idsedeamm= " & Id_sede
            Ssql = Ssql & vbCrLf & "   )"

        End If

        If Not IsNt(Id_SedeAmm) = True Then

            Ssql = Ssql & vbCrLf & " AND"
            Ssql = Ssql & vbCrLf & " (IdSedeamm = "
            Ssql = Ssql & vbCrLf & Id_SedeAmm
            Ssql = Ssql & vbCrLf & ")"

        End If


        If Not IsNt(Id_Valuta) = True Then

            Ssql = Ssql & vbCrLf & " AND"
            Ssql = Ssql & vbCrLf & " (IdValuta = "
            Ssql = Ssql & vbCrLf & Id_Valuta
            Ssql = Ssql & vbCrLf & ")"

        End If

        Ssql = Ssql & vbCrLf & " AND "

        ' EXISTS keeps every line of any transaction (same NumeroTransazione and idsede) that has
        ' a line on the opening account. That way the other legs of the opening entry are summed,
        ' not only the opening-account line.
        Ssql = Ssql & vbCrLf & " ( EXISTS"

        Ssql = Ssql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B "

        Ssql = Ssql & vbCrLf & "  WHERE"
        Ssql = Ssql & vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
        Ssql = Ssql & vbCrLf & " and B.idsede = P.idsede)"

        Ssql = Ssql & vbCrLf & " and ("


        Ssql = Ssql & vbCrLf & " b.idconto = " & Id_contoApertura()

        Ssql = Ssql & vbCrLf & ")))  "

        Ssql = Ssql & vbCrLf & " GROUP BY "

        Ssql = Ssql & vbCrLf & " idgruppo"
        Ssql = Ssql & vbCrLf & ", idContatto"

        On Error GoTo Errori


        sql = "CREATE view EstraiAperture" & ApriDbSede.NomePc & " AS ("
        sql = sql & Ssql
        sql = sql & vbCrLf & " )"


        cn.Execute(sql)


        'variazioni 

        Ssql = "CREATE view EstraiVariazioni" & ApriDbSede.NomePc & " AS ("

        '------------------------------------------------------------------------------------------------------------------------------
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & " idgruppo"
        Ssql = Ssql & vbCrLf & ", Case when  idContatto IS NULL THEN 0 ELSE IdContatto END as IdContatto"
        ' Deposits and withdrawals are summed separately here, so ExpRiepVar can show increases
        ' and decreases as their own columns.
        Ssql = Ssql & vbCrLf & ", Case when Sum(EuroDepositi) is NULL THEN 0 ELSE  Sum(EuroDepositi) END As Incrementi "
        Ssql = Ssql & vbCrLf & ", Case when Sum(EuroPrelievi) is NULL THEN 0 ELSE  Sum(EuroPrelievi) END As Decrementi "


        Ssql = Ssql & vbCrLf & " FROM " & NomeContabilità & " AS P "

        Ssql = Ssql & vbCrLf & " WHERE"
        Ssql = Ssql & vbCrLf & " (P.DataTransazione BETWEEN " & StringaData(DateStart)
        Ssql = Ssql & vbCrLf & " AND " & StringaData(DateEnd) & ")"

        ' NOT EXISTS drops every transaction that touches the opening account or either closing
        ' account, so opening and closing entries are not counted as variations.
        Ssql = Ssql & vbCrLf & " and (NOT EXISTS"
        Ssql = Ssql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B "

        Ssql = Ssql & vbCrLf & "  WHERE"

        Ssql = Ssql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
        Ssql = Ssql & vbCrLf & " and B.idsede = P.idsede"
        Ssql = Ssql & vbCrLf & " and ("
        Ssql = Ssql & vbCrLf & " b.idconto = " & Id_contoApertura()
        Ssql = Ssql & vbCrLf & " or"
        Ssql = Ssql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        Ssql = Ssql & vbCrLf & " or"
        Ssql = Ssql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()


        Ssql = Ssql & vbCrLf & " )))"

        If Not IsNt(Id_Progetto) = True Then

            Ssql = Ssql & vbCrLf & " AND "
            Ssql = Ssql & vbCrLf & " (Idprogettorendiconto = "
            Ssql = Ssql & vbCrLf & Id_Progetto
            Ssql = Ssql & vbCrLf & ") "

        End If

        If Not IsNt(Id_sede) = True Then

            Ssql = Ssql & vbCrLf & " AND"
            Ssql = Ssql & vbCrLf & " (IdSedeCompetenza = "
            Ssql = Ssql & vbCrLf & Id_sede

            Ssql = Ssql & vbCrLf & " OR "
            Ssql = Ssql & vbCrLf & " idsedeamm= " & Id_sede
            Ssql = Ssql & vbCrLf & "   )"

        End If

        If Not IsNt(Id_SedeAmm) = True Then

            Ssql = Ssql & vbCrLf & " AND"
            Ssql = Ssql & vbCrLf & " (IdSedeamm = "
            Ssql = Ssql & vbCrLf & Id_SedeAmm
            Ssql = Ssql & vbCrLf & ")"

        End If


        If Not IsNt(Id_Valuta) = True Then

            Ssql = Ssql & vbCrLf & " AND"
            Ssql = Ssql & vbCrLf & " (IdValuta = "
            Ssql = Ssql & vbCrLf & Id_Valuta
            Ssql = Ssql & vbCrLf & ")"

        End If


        ' Only this view gets the text returned by ESoloLocoRifatta(Id_sede) when Escluso is True;
        ' it is appended after the other WHERE conditions and before GROUP BY.
        If Escluso = True Then
            Ssql = Ssql & ESoloLocoRifatta(Id_sede)
        End If

        Ssql = Ssql & vbCrLf & " GROUP BY "

        Ssql = Ssql & vbCrLf & " idgruppo"
        Ssql = Ssql & vbCrLf & ", idContatto"

        ' Closes the parenthesis opened by the CREATE text at the start of this block; this Ssql
        ' is executed directly rather than being wrapped in sql.
        Ssql = Ssql & vbCrLf & " )"
        SalvaInTxtComando(Ssql)

        cn.Execute(Ssql)

        ' Errors are ignored again only for this DROP, because ExpRiepVar may not exist yet.
        On Error Resume Next


        Ssql = "DROP View ExpRiepVar" & ApriDbSede.NomePc
        cn.Execute(Ssql)

        On Error GoTo Errori

        Ssql = "Create View ExpRiepVar" & ApriDbSede.NomePc & " as ("
        Ssql = Ssql & vbCrLf & " Select "
        Ssql = Ssql & vbCrLf & " gruppicoge.Category"
        Ssql = Ssql & vbCrLf & ",  gruppicoge.Gruppi "
        ' Number keeps the first Mastro_lungo()+Conto_lungo()+1 characters of BudgetItem; for
        ' example, if those return 2 and 3, Left keeps six characters.
        Ssql = Ssql & vbCrLf & ",  Left(gruppicoge.BudgetItem," & Mastro_lungo() + Conto_lungo() + 1 & ")  As Number"
        Ssql = Ssql & vbCrLf & ",  gruppicoge.Sottogruppi"
        Ssql = Ssql & vbCrLf & ",  gruppicoge.BudgetItem "
        Ssql = Ssql & vbCrLf & ",  gruppicoge.Dettagli "


        Ssql = Ssql & vbCrLf & " , contatti.BADGE"
        Ssql = Ssql & vbCrLf & " , contatti.NomeSocietà"


        Ssql = Ssql & vbCrLf & " , AmountEuro"
        Ssql = Ssql & vbCrLf & " , Incrementi"
        Ssql = Ssql & vbCrLf & " , Decrementi"

        ' COALESCE treats a missing opening or variation row as 0; for example, an opening of 70,
        ' increases of 50 and decreases of 20 give a saldo of 100.
        Ssql = Ssql & vbCrLf & " , COALESCE(AmountEuro,0)+COALESCE(Incrementi,0)-COALESCE(Decrementi,0) as saldo"

        ' EstraiElencoMov drives the rows. The INNER JOIN drops pairs whose group is not in
        ' gruppicoge, while the LEFT JOINs keep pairs with no contact, opening or variation,
        ' leaving those columns NULL.
        Ssql = Ssql & vbCrLf & " FROM EstraiElencoMov" & ApriDbSede.NomePc

        Ssql = Ssql & vbCrLf & " INNER JOIN               gruppicoge ON EstraiElencoMov" & ApriDbSede.NomePc & ".idgruppo = gruppicoge.IDGruppo "
        Ssql = Ssql & vbCrLf & " LEFT OUTER JOIN          contatti ON  EstraiElencoMov" & ApriDbSede.NomePc & ".idContatto = contatti.IdContatto"

        ' The join uses both idgruppo and idContatto. Both views map NULL contacts to 0, so rows
        ' without a contact still match each other.
        Ssql = Ssql & vbCrLf & " Left OUTER JOIN  EstraiAperture" & ApriDbSede.NomePc & "  ON EstraiElencoMov" & ApriDbSede.NomePc & ".idgruppo = EstraiAperture" & ApriDbSede.NomePc & ".IDGruppo"
        Ssql = Ssql & vbCrLf & " AND   EstraiElencoMov" & ApriDbSede.NomePc & ".idContatto = EstraiAperture" & ApriDbSede.NomePc & ".idContatto"

        Ssql = Ssql & vbCrLf & " LEFT OUTER JOIN  EstraiVariazioni" & ApriDbSede.NomePc & "  ON EstraiVariazioni" & ApriDbSede.NomePc & ".idgruppo = EstraiElencoMov" & ApriDbSede.NomePc & ".idgruppo"
        Ssql = Ssql & vbCrLf & " AND   EstraiElencoMov" & ApriDbSede.NomePc & ".idContatto = EstraiVariazioni" & ApriDbSede.NomePc & ".idContatto "

        Ssql = Ssql & vbCrLf & " )"

        cn.Execute(Ssql)
        ' This is reached only after every CREATE VIEW has succeeded.
        F_ExpStrApertura = True


        Exit Function


' The error is shown in a message box and the function returns False; any views created before the
' failure remain in the database.
Errori:
        MsgBox(Err.Description)

    End Function


    ''' <summary>
    ''' Builds one grouped view, EstraiElencoMov, holding group data, contact name, Badge, the
    ''' opening amount from a correlated subquery, and range totals. ExpRiepVar then removes the
    ''' opening amount from the increase or decrease columns. This function reads PartitaDoppia
    ''' directly instead of NomeContabilità, and it neither drops nor creates EstraiAperture or
    ''' EstraiVariazioni.
    ''' </summary>
    Public Function F_ExpStrAperturaNew(ByRef DateStart As Date, DateEnd As Date) As Boolean

        'Ho modificato il metodo che ricavara i dati per apertura chiusura e variazioni
        '-------------------------------------------------------------------------

        F_ExpStrAperturaNew = False

        ' Only EstraiElencoMov is dropped here, and ExpRiepVar is dropped later; missing views are
        ' ignored.
        On Error Resume Next

        Ssql = "DROP View EstraiElencoMov" & ApriDbSede.NomePc
        cn.Execute(Ssql)

        '------------------------------------------------------------------------------------------------------------------------------

        On Error GoTo Errori

        Ssql = "Create View EstraiElencoMov" & ApriDbSede.NomePc & " as ("

        Ssql = Ssql & vbCrLf & " Select "

        Ssql = Ssql & vbCrLf & " gruppicoge.Category"
        Ssql = Ssql & vbCrLf & " , gruppicoge.Gruppi "
        Ssql = Ssql & vbCrLf & " , gruppicoge.Sottogruppi"
        Ssql = Ssql & vbCrLf & " , gruppicoge.Dettagli "
        Ssql = Ssql & vbCrLf & " , gruppicoge.BudgetItem "

        ' A pair with no matching contact gets an empty company name instead of NULL.
        Ssql = Ssql & vbCrLf & " , CASE WHEN C.NomeSocietà IS NULL THEN  '' ELSE C.NomeSocietà END AS NomeSocietà"

        Ssql = Ssql & vbCrLf & " , P.IdGruppo"
        Ssql = Ssql & vbCrLf & " , P.IDContatto"
        Ssql = Ssql & vbCrLf & " , P.Badge"

        ' For each group, contact and badge, this sums the net of transactions dated DateStart
        ' that include an opening-account line. Because it compares with =, a NULL IdContatto or
        ' Badge never matches, and Apertura is then NULL. The project, office and currency filters
        ' below apply only to the outer query.
        Ssql = Ssql & vbCrLf & " , (SELECT Sum(P2.EuroDepositi-P2.EuroPrelievi) as Saldo FROM PartitaDoppia P2"
        Ssql = Ssql & vbCrLf & "          Where   (DataTransazione = " & StringaData(DateStart) & " )"
        Ssql = Ssql & vbCrLf & "          AND P2.IdGruppo = P.IdGruppo"
        Ssql = Ssql & vbCrLf & "          AND P2.IdContatto = P.IdContatto"
        Ssql = Ssql & vbCrLf & "          AND P2.Badge = P.Badge"

        Ssql = Ssql & vbCrLf & "          AND  ( EXISTS  (SELECT IdConto FROM  Partitadoppia AS B "
        Ssql = Ssql & vbCrLf & "                 WHERE (B.NumeroTransazione = P2.NumeroTransazione and B.idsede = P2.idsede) "

        Ssql = Ssql & vbCrLf & "                                and ( b.idconto = " & Id_contoApertura() & ")) ) ) AS Apertura"

        ' The range starts at DateStart, so these totals already include the opening entries; that
        ' is why ExpRiepVar subtracts Apertura.
        Ssql = Ssql & vbCrLf & " , Sum(EuroDepositi) As Incrementi"

        Ssql = Ssql & vbCrLf & " , Sum(EuroPrelievi) as Decrementi"
        Ssql = Ssql & vbCrLf & " , Sum(EuroDepositi-EuroPrelievi) as Saldo"


        Ssql = Ssql & vbCrLf & "  FROM PartitaDoppia P"

        Ssql = Ssql & vbCrLf & "   Inner JOIN GruppiCoge On P.idGruppo = gruppicoge.idGruppo"
        Ssql = Ssql & vbCrLf & "   LEFT JOIN Contatti C on C.IdContatto = P.IDContatto"

        Ssql = Ssql & vbCrLf & "   Where   (DataTransazione BETWEEN " & StringaData(DateStart) & " AND " & StringaData(DateEnd) & ")"


        If Not IsNt(Id_Progetto) = True Then

            Ssql = Ssql & vbCrLf & " AND "
            Ssql = Ssql & vbCrLf & " (Idprogettorendiconto = "
            Ssql = Ssql & vbCrLf & Id_Progetto
            Ssql = Ssql & vbCrLf & ") "

        End If

        If Not IsNt(Id_sede) = True Then

            Ssql = Ssql & vbCrLf & " AND"
            Ssql = Ssql & vbCrLf & " (IdSedeCompetenza = "
            Ssql = Ssql & vbCrLf & Id_sede

            Ssql = Ssql & vbCrLf & " OR "
            Ssql = Ssql & vbCrLf & " idsedeamm= " & Id_sede
            Ssql = Ssql & vbCrLf & "   )"

        End If

        If Not IsNt(Id_SedeAmm) = True Then

            Ssql = Ssql & vbCrLf & " AND"
            Ssql = Ssql & vbCrLf & " (IdSedeamm = "
            Ssql = Ssql & vbCrLf & Id_SedeAmm
            Ssql = Ssql & vbCrLf & ")"

        End If


        If Not IsNt(Id_Valuta) = True Then

            Ssql = Ssql & vbCrLf & " AND"
            Ssql = Ssql & vbCrLf & " (IdValuta = "
            Ssql = Ssql & vbCrLf & Id_Valuta
            Ssql = Ssql & vbCrLf & ")"

        End If

        If Escluso = True Then
            Ssql = Ssql & ESoloLocoRifatta(Id_sede)
        End If

        ' Every non-aggregated column, including the P columns used by the correlated subquery,
        ' must appear here for SQL Server to accept the query.
        Ssql = Ssql & vbCrLf & "   GROUP BY"

        Ssql = Ssql & vbCrLf & " gruppicoge.Category"
        Ssql = Ssql & vbCrLf & " , gruppicoge.Gruppi "
        Ssql = Ssql & vbCrLf & " , gruppicoge.Sottogruppi"
        Ssql = Ssql & vbCrLf & " , gruppicoge.Dettagli "
        Ssql = Ssql & vbCrLf & " , gruppicoge.BudgetItem "
        Ssql = Ssql & vbCrLf & " , P.BADGE"
        Ssql = Ssql & vbCrLf & " , C.NomeSocietà"
        Ssql = Ssql & vbCrLf & " , P.IdGruppo"
        Ssql = Ssql & vbCrLf & " , P.IDContatto"

        Ssql = Ssql & vbCrLf & " )"

        cn.Execute(Ssql)

        '-------------------------------------------------------------------------------------


        On Error Resume Next

        Ssql = "DROP View ExpRiepVar" & ApriDbSede.NomePc
        cn.Execute(Ssql)

        On Error GoTo Errori

        Ssql = "Create View ExpRiepVar" & ApriDbSede.NomePc & " as ("

        Ssql = Ssql & vbCrLf & " Select "

        Ssql = Ssql & vbCrLf & "  Category"
        Ssql = Ssql & vbCrLf & ", Gruppi "
        Ssql = Ssql & vbCrLf & ", Left(BudgetItem," & Mastro_lungo() + Conto_lungo() + 1 & ")  As Number"


        Ssql = Ssql & vbCrLf & ", Sottogruppi"
        Ssql = Ssql & vbCrLf & ", BudgetItem "
        Ssql = Ssql & vbCrLf & ", Dettagli "


        ' The BADGE column is filled with the company name of the contact matched on Badge. It is
        ' empty when Badge is NULL, and NULL when no contact has that badge.
        Ssql = Ssql & vbCrLf & " , CASE WHEN P.BADGE IS NULL THEN  '' ELSE C1.NomeSocietà END AS BADGE"
        Ssql = Ssql & vbCrLf & " , P.NomeSocietà"

        Ssql = Ssql & vbCrLf & " , CASE WHEN Apertura IS NULL THEN  0 ELSE Apertura END AS Apertura"


        ' A positive opening was counted as a deposit, so it is removed; for example, Incrementi
        ' 500 and Apertura 200 give 300. A negative or missing opening leaves Incrementi
        ' unchanged.
        Ssql = Ssql & vbCrLf & " , CASE WHEN Apertura Is NULL Or Apertura < 0 THEN Incrementi ELSE Incrementi - Apertura END AS Incrementi"
        ' A negative opening was counted as a withdrawal; for example, Decrementi 400 and Apertura
        ' -150 give 400 - 150 = 250. An opening of 0 leaves both columns unchanged.
        Ssql = Ssql & vbCrLf & " , CASE WHEN Apertura Is NULL Or  Apertura > 0 THEN Decrementi ELSE Decrementi - (Apertura * - 1) END AS Decrementi"

        ' Saldo is the net of the whole range, opening included, and is not adjusted.
        Ssql = Ssql & vbCrLf & " , Saldo"

        Ssql = Ssql & vbCrLf & " FROM EstraiElencoMov" & ApriDbSede.NomePc & " AS P"
        ' If more than one contact shares the same Badge, the pair appears once for each of them.
        Ssql = Ssql & vbCrLf & " LEFT JOIN Contatti C1 on C1.Badge = P.Badge"

        Ssql = Ssql & vbCrLf & " )"

        cn.Execute(Ssql)
        ' This is set only after both views have been created.
        F_ExpStrAperturaNew = True

        Exit Function


' Shows the error text; the function keeps False.
Errori:
        MsgBox(Err.Description)


    End Function

End Module
