' Builds, for each workstation, a chain of SQL views over the Partitadoppia ledger that summarise
' each group and contact between two dates. EstraiElencoMov lists the group/contact pairs with
' movements in the period. EstraiAperture gives their opening amounts booked on the start date,
' and EstraiVariazioni gives their other debits and credits in the period. ExpRiepVar then joins
' all three to group and contact data and computes a balance. Every view name carries the NomePc
' suffix, and the three source views must exist before ExpRiepVar is created.
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports System.Math
Imports Microsoft.VisualBasic
Partial Module MastriXLS


    Public Function F_ExpStrAperturaCurr(ByRef DateStart As Date, ByVal DateEnd As Date) As Boolean

        ' When Escluso is set, the ledger name switches to PN_loco and each source query below is
        ' also restricted to rows with loco = 1.
        If Escluso = True Then
            NomeContabilità = "PN_loco"
        Else

            NomeContabilità = "Partitadoppia"

        End If
        ' The result starts False and becomes True only after the last view is created, so any
        ' jump to Errore_ returns False.
        F_ExpStrAperturaCurr = False
        ' Old views are dropped with errors ignored, since on a first run or after a failed run
        ' some of them may not exist.
        On Error Resume Next

        Ssql = "DROP View EstraiElencoMov" & NomePc
        cn.Execute(Ssql)
        Ssql = "DROP View EstraiAperture" & NomePc
        cn.Execute(Ssql)

        Ssql = "DROP view EstraiVariazioni" & NomePc
        cn.Execute(Ssql)

        ' First query: one row per group and contact with any movement between the two dates, both
        ' included. It decides which rows appear in the final view.
        Ssql = " SELECT  "
        Ssql = Ssql & vbCrLf & "idgruppo"
        ' A missing contact becomes 0 in all three source views, so pairs without a contact can
        ' still match each other in the later joins, where NULL would never equal NULL.
        Ssql = Ssql & vbCrLf & ", Case when  idContatto IS NULL THEN 0 ELSE IdContatto END as IdContatto"
        Ssql = Ssql & vbCrLf & "FROM Partitadoppia as P "
        Ssql = Ssql & vbCrLf & "WHERE"
        Ssql = Ssql & vbCrLf & " (DataTransazione between " & StringaData(DateStart) & " and " & StringaData(DateEnd) & ")"


        If Escluso = True Then

            Ssql = Ssql & " And (P.loco = 1 )"
        End If



        ' Each filter is added only when IsNt reports that its global value is set; the same
        ' filters are repeated in all three source queries.
        If IsNt(Id_Progetto) = False Then
            Ssql = Ssql & vbCrLf & " AND "
            Ssql = Ssql & vbCrLf & "(Idprogettorendiconto = "
            Ssql = Ssql & vbCrLf & Id_Progetto
            Ssql = Ssql & vbCrLf & ") "
        End If
        ' With Escluso and a seat, a row matches when its administrative seat is that seat, or
        ' when its competence seat is that seat and its administrative seat isn't 1. Without
        ' Escluso, either seat matching is enough.
        If IsNt(Id_sede) = False And Escluso = True Then
            Ssql = Ssql & vbCrLf & "and ("
            Ssql = Ssql & vbCrLf & "(P.idsedecompetenza= " & Id_sede & " and not p.idsedeamm = 1)"
            Ssql = Ssql & vbCrLf & " " & " Or  ( P.idsedeamm= " & Id_sede & ")"
            Ssql = Ssql & vbCrLf & "  )"
        Else
            If IsNt(Id_sede) = False Then
                Ssql = Ssql & vbCrLf & " AND"
                Ssql = Ssql & vbCrLf & "(P.IdSedeCompetenza = " & Id_sede & " OR " & " P.idsedeamm= " & Id_sede & "  )"
            End If
        End If

        If IsNt(Id_SedeAmm) = False Then
            Ssql = Ssql & vbCrLf & " AND"
            Ssql = Ssql & vbCrLf & "(IdSedeamm = "
            Ssql = Ssql & vbCrLf & Id_SedeAmm
            Ssql = Ssql & vbCrLf & ")"
        End If
        If IsNt(Id_Valuta) = False Then
            Ssql = Ssql & vbCrLf & " AND"
            Ssql = Ssql & vbCrLf & "(IdValuta = "
            Ssql = Ssql & vbCrLf & Id_Valuta
            Ssql = Ssql & vbCrLf & ")"
        End If
        Ssql = Ssql + vbCrLf + "GROUP BY "
        Ssql = Ssql + vbCrLf + "idgruppo"
        Ssql = Ssql + vbCrLf + ", idContatto"



        sql = "CREATE View EstraiElencoMov" & NomePc & " as ("
        sql = sql & Ssql
        sql = sql + vbCrLf + ")"

        ' From here errors are no longer ignored: a failed CREATE shows the message and the
        ' function ends with False.
        On Error GoTo Errore_
        cn.Execute(sql)
        ' Second query: the opening amount per pair, as debit minus credit, from rows dated
        ' exactly on the start date. For example, debits of 100 and credits of 20 on that date
        ' give 80.
        Ssql = " SELECT  "
        Ssql = Ssql & vbCrLf & "idgruppo"
        Ssql = Ssql & vbCrLf & ", Case when  idContatto IS NULL THEN 0 ELSE IdContatto END as IdContatto"
        Ssql = Ssql & vbCrLf & ", Case when Sum(DareBLoco-AvereBLoco) is NULL THEN 0 ELSE  Sum(DareBLoco-AvereBLoco) END As AmountEuro "


        Ssql = Ssql & vbCrLf & "FROM  Partitadoppia as P"
        Ssql = Ssql & vbCrLf & "WHERE"
        Ssql = Ssql & vbCrLf & " (DataTransazione = " & StringaData(DateStart) & ")"


        If IsNt(Id_Progetto) = False Then
            Ssql = Ssql & vbCrLf & " AND "
            Ssql = Ssql & vbCrLf & "(Idprogettorendiconto = "
            Ssql = Ssql & vbCrLf & Id_Progetto
            Ssql = Ssql & vbCrLf & ") "
        End If
        If IsNt(Id_sede) = False And Escluso = True Then
            Ssql = Ssql & vbCrLf & "and ("
            Ssql = Ssql & vbCrLf & "(P.idsedecompetenza= " & Id_sede & " and not p.idsedeamm = 1)"
            Ssql = Ssql & vbCrLf & " " & " Or  ( P.idsedeamm= " & Id_sede & ")"
            Ssql = Ssql & vbCrLf & "  )"
        Else
            If IsNt(Id_sede) = False Then
                Ssql = Ssql & vbCrLf & " AND"
                Ssql = Ssql & vbCrLf & "(P.IdSedeCompetenza = " & Id_sede & " OR " & " P.idsedeamm= " & Id_sede & "  )"
            End If
        End If

        If IsNt(Id_SedeAmm) = False Then
            Ssql = Ssql & vbCrLf & " AND"
            Ssql = Ssql & vbCrLf & "(IdSedeamm = "
            Ssql = Ssql & vbCrLf & Id_SedeAmm
            Ssql = Ssql & vbCrLf & ")"
        End If
        If IsNt(Id_Valuta) = False Then
            Ssql = Ssql & vbCrLf & " AND"
            Ssql = Ssql & vbCrLf & "(IdValuta = "
            Ssql = Ssql & vbCrLf & Id_Valuta
            Ssql = Ssql & vbCrLf & ")"
        End If


        If Escluso = True Then

            Ssql = Ssql & " And (P.loco = 1 )"
        End If

        ' Only rows whose transaction, matched on NumeroTransazione and idsede, also has a line on
        ' the opening account are counted. Other postings on the start date are left to the
        ' variations view.
        Ssql = Ssql & vbCrLf & " AND "
        Ssql = Ssql & vbCrLf & " ( EXISTS"
        Ssql = Ssql & vbCrLf & "(SELECT idconto FROM partitadoppia AS B "
        Ssql = Ssql & vbCrLf & " " & " WHERE"
        Ssql = Ssql & vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
        Ssql = Ssql & vbCrLf & " and B.idsede = P.idsede)"
        Ssql = Ssql & vbCrLf & " and ("
        Ssql = Ssql & vbCrLf & " b.idconto = " & Id_contoApertura()
        Ssql = Ssql & vbCrLf & "))) "


        Ssql = Ssql + vbCrLf + "GROUP BY "
        Ssql = Ssql + vbCrLf + "idgruppo"
        Ssql = Ssql + vbCrLf + ", idContatto"
        On Error GoTo Errore_
        sql = "CREATE view EstraiAperture" & NomePc & " AS ("
        sql = sql & Ssql
        sql = sql + vbCrLf + ")"
        cn.Execute(sql)

        ' Third query: debits as Incrementi and credits as Decrementi per pair over the whole
        ' period; here the CREATE statement is built directly in Ssql.
        Ssql = "CREATE view EstraiVariazioni" & NomePc & " AS ("
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "idgruppo"
        Ssql = Ssql & vbCrLf & ", Case when  idContatto IS NULL THEN 0 ELSE IdContatto END as IdContatto"
        Ssql = Ssql & vbCrLf & ", Case when Sum(DareBLoco) is NULL THEN 0 ELSE  Sum(DareBLoco) END As Incrementi "
        Ssql = Ssql & vbCrLf & ", Case when Sum(AvereBLoco) is NULL THEN 0 ELSE  Sum(AvereBLoco) END As Decrementi "


        Ssql = Ssql & vbCrLf & "FROM Partitadoppia P "
        Ssql = Ssql & vbCrLf & "WHERE"
        ' BETWEEN includes both dates, so non-opening postings dated on the start date count as
        ' variations.
        Ssql = Ssql + vbCrLf & " (P.DataTransazione BETWEEN " & StringaData(DateStart)
        Ssql = Ssql + vbCrLf & " AND " & vbCrLf & "" & StringaData(DateEnd) + ")"

        If Escluso = True Then

            Ssql = Ssql & " And (P.loco = 1 )"
        End If
        ' A whole transaction is left out if any of its lines is on the opening account or either
        ' closing account. This way opening entries, already in EstraiAperture, aren't counted
        ' twice, and closing entries don't enter the movements.
        Ssql = Ssql & vbCrLf & "and (NOT EXISTS"

        Ssql = Ssql & vbCrLf & "(SELECT idconto FROM  Partitadoppia AS B "
        Ssql = Ssql & vbCrLf & " " & " WHERE"
        Ssql = Ssql & vbCrLf & "B.NumeroTransazione = P.NumeroTransazione"
        Ssql = Ssql & vbCrLf & "and B.idsede = P.idsede"
        Ssql = Ssql & vbCrLf & "and ("
        Ssql = Ssql & vbCrLf & "b.idconto = " & Id_contoApertura()
        Ssql = Ssql & vbCrLf & "or"
        Ssql = Ssql & vbCrLf & "b.idconto = " & Id_contoChiusuraE()
        Ssql = Ssql & vbCrLf & "or"
        Ssql = Ssql & vbCrLf & "b.idconto = " & Id_contoChiusuraP()
        Ssql = Ssql & vbCrLf & "))) "

        If IsNt(Id_Progetto) = False Then
            Ssql = Ssql & vbCrLf & "AND "
            Ssql = Ssql & vbCrLf & "(Idprogettorendiconto ="
            Ssql = Ssql & vbCrLf & "" & Id_Progetto
            Ssql = Ssql & vbCrLf & ") "
        End If
        If IsNt(Id_sede) = False And Escluso = True Then
            Ssql = Ssql & vbCrLf & "and ("
            Ssql = Ssql & vbCrLf & "(P.idsedecompetenza= " & Id_sede & " and not p.idsedeamm = 1)"
            Ssql = Ssql & vbCrLf & " " & " Or  ( P.idsedeamm= " & Id_sede & ")"
            Ssql = Ssql & vbCrLf & "  )"
        Else
            If IsNt(Id_sede) = False Then
                Ssql = Ssql & vbCrLf & " AND"
                Ssql = Ssql & vbCrLf & "(P.IdSedeCompetenza = " & Id_sede & " OR " & " P.idsedeamm= " & Id_sede & "  )"
            End If
        End If

        If IsNt(Id_SedeAmm) = False Then
            Ssql = Ssql & vbCrLf & "AND"
            Ssql = Ssql & vbCrLf & "(IdSedeamm ="
            Ssql = Ssql & vbCrLf & "" & Id_SedeAmm
            Ssql = Ssql & vbCrLf & ")"
        End If
        If IsNt(Id_Valuta) = False Then
            Ssql = Ssql & vbCrLf & "AND"
            Ssql = Ssql & vbCrLf & "(IdValuta ="
            Ssql = Ssql & vbCrLf & "" & Id_Valuta
            Ssql = Ssql & vbCrLf & ")"
        End If

        Ssql = Ssql + vbCrLf + "GROUP BY "
        Ssql = Ssql + vbCrLf + "idgruppo"
        Ssql = Ssql + vbCrLf + ", idContatto"
        ' This parenthesis closes the CREATE view statement begun in this same string.
        Ssql = Ssql + vbCrLf + ")"


        cn.Execute(Ssql)
        ' ExpRiepVar is dropped only now, again ignoring a missing view, and error trapping is
        ' restored before the view is recreated.
        On Error Resume Next
        Ssql = "DROP View ExpRiepVar" & NomePc
        cn.Execute(Ssql)
        On Error GoTo Errore_

        Ssql = "Create View ExpRiepVar" & NomePc & " as ("
        Ssql = Ssql + vbCrLf + " Select "
        Ssql = Ssql + vbCrLf + "gruppicoge.Category"
        Ssql = Ssql + vbCrLf + ",  gruppicoge.Gruppi "
        ' Number keeps a BudgetItem prefix whose length is Mastro_lungo plus Conto_lungo plus one.
        ' For example, if they return 2 and 3, the prefix is 6 characters.
        Ssql = Ssql + vbCrLf + ",  Left(gruppicoge.BudgetItem," & Mastro_lungo() + Conto_lungo() + 1 & ")  As Number"

        Ssql = Ssql + vbCrLf + ",  gruppicoge.Sottogruppi"

        Ssql = Ssql + vbCrLf + ",  gruppicoge.BudgetItem "
        Ssql = Ssql + vbCrLf + ",  gruppicoge.Dettagli "
        Ssql = Ssql + vbCrLf + " , contatti.BADGE"
        Ssql = Ssql + vbCrLf + " , contatti.NomeSocietà"
        Ssql = Ssql + vbCrLf + " , AmountEuro"
        Ssql = Ssql + vbCrLf + " , Incrementi"
        Ssql = Ssql + vbCrLf + " , Decrementi"
        ' For example, an opening of 100 with 50 of increases and 30 of decreases gives 120. A
        ' pair with no row in either joined view counts that missing part as 0.
        Ssql = Ssql + vbCrLf + " , Case when AmountEuro IS NULL THEN 0 ELSE AmountEuro END + Case when Incrementi IS NULL THEN 0 ELSE Incrementi END - Case when Decrementi IS NULL THEN 0 ELSE Decrementi END as saldo"
        ' EstraiElencoMov drives the result: each pair that moved in the period gives one row,
        ' dropped only when its group has no match in gruppicoge. Contacts are outer-joined, so
        ' pairs whose contact has no row in contatti keep null contact fields.
        Ssql = Ssql + vbCrLf + "FROM EstraiElencoMov" & NomePc
        Ssql = Ssql + vbCrLf + "INNER JOIN               gruppicoge ON EstraiElencoMov" & NomePc & ".idgruppo = gruppicoge.IDGruppo "
        Ssql = Ssql + vbCrLf + "LEFT OUTER JOIN          contatti ON  EstraiElencoMov" & NomePc & ".idContatto = contatti.IdContatto"
        ' Both left joins match on group and contact together, so an opening or variation is
        ' attached only to the same pair that moved in the period.
        Ssql = Ssql + vbCrLf + "Left JOIN  EstraiAperture" & NomePc & "  ON EstraiElencoMov" & NomePc & ".idgruppo = EstraiAperture" & NomePc & ".IDGruppo"
        Ssql = Ssql + vbCrLf + "AND   EstraiElencoMov" & NomePc & ".idContatto = EstraiAperture" & NomePc & ".idContatto"

        Ssql = Ssql + vbCrLf + "LEFT OUTER JOIN  EstraiVariazioni" & NomePc & "  ON EstraiVariazioni" & NomePc & ".idgruppo = EstraiElencoMov" & NomePc & ".IDGruppo"

        Ssql = Ssql + vbCrLf + "AND   EstraiElencoMov" & NomePc & ".idContatto = EstraiVariazioni" & NomePc & ".idContatto "


        Ssql = Ssql + vbCrLf + ")"

        ' Success is reported only once ExpRiepVar has been created.
        cn.Execute(Ssql)
        F_ExpStrAperturaCurr = True

        Exit Function
' Any trapped error shows its description, and the function returns the False set at the start.
' Views created before the failure are left in place.
Errore_:
        MsgBox(Err.Description)

    End Function

End Module
