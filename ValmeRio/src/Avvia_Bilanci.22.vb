' Builds and runs one SQL statement that recreates the EstrazioneBilancioProgetto view. The view
' sums ledger movements per account group for a period and a currency label, filtered by the
' form's current selections. The statement is assembled as text from three UNION ALL branches.
' Their FROM clauses come from F_AreaBilProg, F_AreaBilONG and F_AreaBilPatr, and their filters
' read form fields and the Check3 and Check7 boxes. The old view is dropped first, then the new
' text is passed to cn.Execute, and RefreshLinks follows when a report is requested. Any failure
' shows the error and saves the statement text through SalvaInTxtComando.
Imports Microsoft.VisualBasic.ApplicationServices


Imports Microsoft.VisualBasic
Imports System.Data.OleDb
Imports VB = Microsoft.VisualBasic


Partial Friend Class Avvia_Bilanci
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Vero adds a per-currency sum and splits rows by P.idValuta, C_Sede narrows the rows to one
    ''' site, and Report decides whether RefreshLinks runs after the create. Apart from the
    ''' parameters, the filters come from form-level fields and checkboxes read while the text is
    ''' built.
    ''' </summary>
    Private Sub StampaBilancioBisValuta(ByVal DataIni As Date, ByVal DataFin As Date, ByVal C_Sede As Double, ByVal IsoValuta As String, ByVal Vero As Boolean, ByVal Report As Boolean)
        ' These checks return before any SQL is sent, so the view left by an earlier run stays in
        ' place unchanged.
        If IsNt(DataIni) = True Then Exit Sub
        If IsNt(DataFin) = True Then Exit Sub
        If IsNt(IsoValuta) = True Then Exit Sub

        ' Errors are ignored only for the drop, so a run where the view does not exist yet still
        ' goes on. The handler is switched back to L0 before the create text is built.
        On Error Resume Next
        Dim St As String
        St = "drop view EstrazioneBilancioProgetto "

        cn.Execute(St)

        On Error GoTo L0
        ' First branch: project movements, grouped by account group and, when no area is chosen,
        ' by area.
        St = "Create view EstrazioneBilancioProgetto as ("
        St = St & vbCrLf & " SELECT "
        ' Single quotes are doubled so the value stays one SQL literal; for example O'X becomes
        ' 'O''X'.
        St = St & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        ' Inizio and Fine take the dates through the default Date-to-String conversion, so their
        ' text follows the regional format. The WHERE filters use StringaData instead.
        St = St & vbCrLf & "'" & DataIni & "' as Inizio , "
        St = St & vbCrLf & "'" & DataFin & "' as Fine , "
        ' With an area chosen, its number becomes a constant column and AreaBilProgetti.IdAreaBil
        ' is left out of the GROUP BY. Otherwise the area comes from the joined table and has to
        ' be grouped.
        If IsNt(Id_Area) = False Then
            St = St & vbCrLf & Id_Area & " as IdAreaBil, "
        Else
            St = St & vbCrLf & " AreaBilProgetti.IdAreaBil, "
        End If

        ' Each column from here to Dettagli has to reappear in the GROUP BY below, because every
        ' non-aggregated select column must be grouped.
        St = St & vbCrLf & " OrdineBilancio.Ordine, "
        St = St & vbCrLf & " OrdineBilancio.IDMacro, "
        St = St & vbCrLf & " gruppicoge.IdGruppi, "
        St = St & vbCrLf & " OrdineBilancio.Natura, "
        St = St & vbCrLf & " gruppicoge.Gruppi, "
        St = St & vbCrLf & " gruppicoge.Sottogruppi, "
        St = St & vbCrLf & " gruppicoge.category,  "
        St = St & vbCrLf & " gruppicoge.Number, "
        St = St & vbCrLf & "  gruppicoge.BudgetItem as ContoReport, "
        St = St & vbCrLf & "  gruppicoge.Dettagli AS Dettagli, "

        ' Vero adds the currency-amount sum, and the matching P.idValuta column splits the totals
        ' by currency. Two currencies on one account group therefore give two rows.
        If Vero = True Then
            St = St & vbCrLf & " cast(Sum(importoDepositi-importoprelievi) AS decimal(18, 2)) As Valuta, "
        End If
        ' Saldo is always present, cast to two decimals: the net of eurodepositi minus
        ' EuroPrelievi. For example, 120 deposited and 45.5 withdrawn give 74.50.
        St = St & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo "
        St = St & vbCrLf & ", GruppiCogeRiclCee.conto"
        If Vero = True Then
            St = St & vbCrLf & ", P.idValuta "
        End If

        ' C_Sede takes precedence over C_Coord for this constant column. With neither set, no
        ' idSedeCompetenza column is produced at all, and the same rule must hold in every branch.
        If IsNt(C_Sede) = False Then
            St = St & vbCrLf & ", " & C_Sede & " as idSedeCompetenza"
        Else
            If IsNt(C_Coord) = False Then
                St = St & vbCrLf & ", " & C_Coord & " as idSedeCompetenza"
            End If
        End If
        ' The Donor and IdStato constants appear only when their filters are set, matching the
        ' EXISTS conditions added further down.
        If IsNt(C_Donor) = False Then
            St = St & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If
        If IsNt(C_Stato) = False Then
            St = St & vbCrLf & ", " & C_Stato & " as IdStato"
        End If

        ' The WHERE below refers to P, conti, AreeGeografiche and AreaBilProgetti, so the text
        ' F_AreaBilProg returns has to provide those names.
        St = St & vbCrLf & F_AreaBilProg()
        St = St & vbCrLf & "       LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        St = St & vbCrLf & "       GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        St = St & vbCrLf & " WHERE "
        ' Project rows need idmastro 1 or 4, a project id above 10000001 and a date in the period.
        ' Accounts that AreaBilOng files under area 4 or 5 are excluded here and picked up by the
        ' second branch.
        St = St & vbCrLf & " (conti.idmastro = 1 or conti.idmastro = 4) and  "
        St = St & vbCrLf & "(P.idprogettorendiconto > 10000001) and "

        St = St & vbCrLf & " P.DataTransazione Between " & StringaData(DataIni)
        St = St & vbCrLf & "And " & StringaData(DataFin)
        St = St & vbCrLf & " and not ( EXISTS"
        St = St & vbCrLf & " (SELECT  idconto FROM  AreaBilOng ABO "
        St = St & vbCrLf & "  WHERE"
        St = St & vbCrLf & " ABO.idconto = P.IdConto"
        St = St & vbCrLf & " and (ABO.idAreaBil = 4 or ABO.idAreaBil = 5)"
        St = St & vbCrLf & " ))  "

        On Error GoTo L0
        ' Check3 switches the mode. Checked keeps only transactions with a line on the opening
        ' account; unchecked drops transactions with a line on either closing account. The match
        ' is on NumeroTransazione plus idsede, so one such line affects every line of that
        ' transaction.
        If Check3.CheckState = CheckState.Checked Then
            St = St & vbCrLf & " and ( EXISTS"
            St = St & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            St = St & vbCrLf & "  WHERE"
            St = St & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            St = St & vbCrLf & " and B.idsede = P.idsede"
            St = St & vbCrLf & " and ("
            St = St & vbCrLf & " b.idconto = " & Id_contoApertura()
            St = St & vbCrLf & " )))  "
        Else
            St = St & vbCrLf & " and (NOT EXISTS"
            St = St & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            St = St & vbCrLf & "  WHERE"
            St = St & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            St = St & vbCrLf & " and B.idsede = P.idsede"
            St = St & vbCrLf & " and ("
            St = St & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            St = St & vbCrLf & " or"
            St = St & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            St = St & vbCrLf & " )))  "
        End If

        ' Narrows the rows to a single reporting project when C_Progetto is set.
        If IsNt(C_Progetto) = False Then
            St = St & vbCrLf & " and ("
            St = St & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            St = St & vbCrLf & "   )"
        End If

        ' With a site set, Check7 checked filters on the administrative site idsedeamm; otherwise
        ' the filter is on the competence site.
        If IsNt(C_Sede) = False Then
            If Check7.CheckState = CheckState.Checked Then
                St = St & vbCrLf & " and  ("
                St = St & vbCrLf & " P.idsedeamm= " & C_Sede
                St = St & vbCrLf & "   )"
            Else
                If Escluso = True Then
                    St = St & vbCrLf & " and ("
                    St = St & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    St = St & vbCrLf & "   )"
                Else
                    St = St & vbCrLf & " and ("
                    St = St & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    St = St & vbCrLf & "   )"
                End If
            End If
        Else
            ' Without a site, a coordination id matches rows whose competence site, administrative
            ' site or AreeGeografiche main site equals it.
            If IsNt(C_Coord) = False Then
                St = St & vbCrLf & " and ("
                St = St & vbCrLf & " P.idsedecompetenza= " & C_Coord
                St = St & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                St = St & vbCrLf & "  Or "
                St = St & vbCrLf & " P.idsedeamm= " & C_Coord
                St = St & vbCrLf & "   )"
            End If
        End If

        ' The EXISTS keeps only projects linked to the area. The trailing equality also filters
        ' the joined AreaBilProgetti rows to that same area.
        If IsNt(Id_Area) = False Then
            St = St & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            St = St & vbCrLf & " where IdAreaBil =" & Id_Area
            St = St & vbCrLf & " and  "
            St = St & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            St = St & vbCrLf & "  ) "
            St = St & vbCrLf & " and AreaBilProgetti.IdAreaBil =" & Id_Area
        End If

        ' A row passes when either its competence site or its administrative site belongs to the
        ' given state in elencosedi.
        If IsNt(C_Stato) = False Then
            St = St & vbCrLf & " and ( EXISTS"
            St = St & vbCrLf & "   (SELECT  idstato FROM  elencosedi ES  "
            St = St & vbCrLf & "    WHERE"
            St = St & vbCrLf & "       (Es.idsede = P.idsedecompetenza"
            St = St & vbCrLf & "          or es.idsede = P.idsedeamm)"
            St = St & vbCrLf & "       and ("
            St = St & vbCrLf & "        ES.idstato = " & C_Stato
            St = St & vbCrLf & "   )))  "
        End If

        ' LIKE is used with no wildcards added, so the donor name must match exactly unless
        ' C_Donor itself contains % or _.
        If IsNt(C_Donor) = False Then
            St = St & vbCrLf & " and ( EXISTS"
            St = St & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            St = St & vbCrLf & "    WHERE"
            St = St & vbCrLf & "       (PR.id= P.idprogettorendiconto)"
            St = St & vbCrLf & "       and ("
            St = St & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            St = St & vbCrLf & "   )))  "
        End If

        ' The Then branch is empty on purpose: a constant IdAreaBil column needs no grouping.
        St = St & vbCrLf & " GROUP BY "
        If IsNt(Id_Area) = False Then
        Else

            St = St & vbCrLf & " AreaBilProgetti.IdAreaBil, "

        End If
        St = St & vbCrLf & " OrdineBilancio.Ordine, "
        St = St & vbCrLf & " OrdineBilancio.IDMacro, "
        St = St & vbCrLf & " gruppicoge.IdGruppi, "
        St = St & vbCrLf & " OrdineBilancio.Natura, "
        St = St & vbCrLf & " gruppicoge.Gruppi, "
        St = St & vbCrLf & " gruppicoge.Sottogruppi, "
        St = St & vbCrLf & " gruppicoge.category,  "
        St = St & vbCrLf & " gruppicoge.Number, "
        St = St & vbCrLf & "  gruppicoge.BudgetItem, "
        St = St & vbCrLf & "  gruppicoge.Dettagli "
        St = St & vbCrLf & ", GruppiCogeRiclCee.conto"
        If Vero = True Then
            St = St & vbCrLf & ",P.idValuta "
        End If


        ' The three UNION branches must keep the same column count and order. Every optional
        ' column (Valuta, idValuta, idSedeCompetenza, Donor, IdStato and the literal IdAreaBil)
        ' must be added under the same conditions in all three, or the create fails. UNION ALL
        ' keeps rows that come out identical across branches.
        St = St & vbCrLf & " UNION ALL SELECT "
        ' Second branch: the same columns in the same order. When no Id_Area is set, the area
        ' comes from AreaBilOng.
        St = St & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        St = St & vbCrLf & "'" & DataIni & "' as Inizio , "
        St = St & vbCrLf & "'" & DataFin & "' as Fine , "
        If IsNt(Id_Area) = False Then
            St = St & Id_Area & " as IdAreaBil, "
        Else
            St = St & vbCrLf & " AreaBilOng.IdAreaBil, "
        End If

        St = St & vbCrLf & " OrdineBilancio.Ordine, "
        St = St & vbCrLf & " OrdineBilancio.IDMacro, "
        St = St & vbCrLf & " gruppicoge.IdGruppi, "
        St = St & vbCrLf & " OrdineBilancio.Natura, "
        St = St & vbCrLf & " gruppicoge.Gruppi, "
        St = St & vbCrLf & " gruppicoge.Sottogruppi, "
        St = St & vbCrLf & " gruppicoge.category,  "
        St = St & vbCrLf & " gruppicoge.Number, "
        St = St & vbCrLf & "   gruppicoge.BudgetItem as ContoReport, "
        St = St & vbCrLf & "  gruppicoge.Dettagli AS Dettagli, "

        If Vero = True Then
            St = St & vbCrLf & " cast(Sum(importoDepositi-importoprelievi) AS decimal(18, 2)) As Valuta, "
        End If
        St = St & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo "
        St = St & vbCrLf & ", GruppiCogeRiclCee.conto"
        If Vero = True Then
            St = St & vbCrLf & ",P.idValuta "
        End If


        If IsNt(C_Sede) = False Then
            St = St & vbCrLf & ", " & C_Sede & " as idSedeCompetenza"
        Else
            If IsNt(C_Coord) = False Then
                St = St & vbCrLf & ", " & C_Coord & " as idSedeCompetenza"
            End If
        End If
        If IsNt(C_Donor) = False Then
            St = St & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If
        If IsNt(C_Stato) = False Then
            St = St & vbCrLf & ", " & C_Stato & " as IdStato"
        End If
        On Error GoTo L0
        ' The filters below rely on P, conti and AreeGeografiche, so the text F_AreaBilONG returns
        ' has to provide them together with AreaBilOng.
        St = St & vbCrLf & F_AreaBilONG()
        St = St & vbCrLf & "       LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        St = St & vbCrLf & "       GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        St = St & vbCrLf & " WHERE "
        ' Rows enter here with a project id of exactly 10000001, or on accounts filed under area 4
        ' or 5 for any project. The first branch requires an id above 10000001 and excludes those
        ' accounts, so the two branches' conditions never both hold for one row.
        St = St & vbCrLf & " ( "
        St = St & vbCrLf & " ((conti.idmastro = 1 or conti.idmastro = 4) and  "
        St = St & vbCrLf & " (P.idprogettorendiconto = 10000001) ) "
        St = St & vbCrLf & " Or ( (conti.idmastro = 1 or conti.idmastro = 4) and EXISTS"
        St = St & vbCrLf & " (    SELECT  idconto FROM  AreaBilOng ABO "
        St = St & vbCrLf & "      WHERE"
        St = St & vbCrLf & "      ABO.idconto = P.IdConto"
        St = St & vbCrLf & "      and (ABO.idAreaBil = 4 or ABO.idAreaBil = 5)"
        St = St & vbCrLf & "  ))  "
        St = St & vbCrLf & " ) and  "
        St = St & vbCrLf & " P.DataTransazione Between " & StringaData(DataIni)
        St = St & vbCrLf & "And " & StringaData(DataFin)
        On Error GoTo L0
        ' Same opening/closing rule as in the first branch, so all branches read the same set of
        ' transactions.
        If Check3.CheckState = CheckState.Checked Then
            St = St & vbCrLf & " and ( EXISTS"
            St = St & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            St = St & vbCrLf & "  WHERE"
            St = St & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            St = St & vbCrLf & " and B.idsede = P.idsede"
            St = St & vbCrLf & " and ("
            St = St & vbCrLf & " b.idconto = " & Id_contoApertura()
            St = St & vbCrLf & " )))  "
        Else
            St = St & vbCrLf & " and (NOT EXISTS"
            St = St & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            St = St & vbCrLf & "  WHERE"
            St = St & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            St = St & vbCrLf & " and B.idsede = P.idsede"
            St = St & vbCrLf & " and ("
            St = St & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            St = St & vbCrLf & " or"
            St = St & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            St = St & vbCrLf & " )))  "
        End If

        If IsNt(C_Progetto) = False Then
            St = St & vbCrLf & " and ("
            St = St & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            St = St & vbCrLf & "   )"
        End If

        If IsNt(C_Sede) = False Then
            If Check7.CheckState = CheckState.Checked Then
                St = St & vbCrLf & " and  ("
                St = St & vbCrLf & " P.idsedeamm= " & C_Sede
                St = St & vbCrLf & "   )"
            Else
                If Escluso = True Then
                    St = St & vbCrLf & " and ("
                    St = St & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    St = St & vbCrLf & "   )"
                Else
                    St = St & vbCrLf & " and ("
                    St = St & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    St = St & vbCrLf & "   )"
                End If
            End If
        Else
            If IsNt(C_Coord) = False Then
                St = St & vbCrLf & " and ("
                St = St & vbCrLf & " P.idsedecompetenza= " & C_Coord
                St = St & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                St = St & vbCrLf & "  Or "
                St = St & vbCrLf & " P.idsedeamm= " & C_Coord
                St = St & vbCrLf & "   )"
            End If
        End If

        ' Unlike the first branch, only the EXISTS is added here; the joined AreaBilOng rows are
        ' not narrowed to Id_Area.
        If IsNt(Id_Area) = False Then
            St = St & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            St = St & vbCrLf & " where IdAreaBil =" & Id_Area
            St = St & vbCrLf & " and  "
            St = St & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            St = St & vbCrLf & "  ) "
        End If

        If IsNt(C_Stato) = False Then
            St = St & vbCrLf & " and ( EXISTS"
            St = St & vbCrLf & "   (SELECT  idstato FROM  elencosedi ES  "
            St = St & vbCrLf & "    WHERE"
            St = St & vbCrLf & "       (Es.idsede = P.idsedecompetenza"
            St = St & vbCrLf & "          or es.idsede = P.idsedeamm)"
            St = St & vbCrLf & "       and ("
            St = St & vbCrLf & "        ES.idstato = " & C_Stato
            St = St & vbCrLf & "   )))  "
        End If

        If IsNt(C_Donor) = False Then
            St = St & vbCrLf & " and ( EXISTS"
            St = St & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            St = St & vbCrLf & "    WHERE"
            St = St & vbCrLf & "       (PR.id= P.idprogettorendiconto)"
            St = St & vbCrLf & "       and ("
            St = St & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            St = St & vbCrLf & "   )))  "
        End If

        On Error GoTo L0
        ' The GROUP BY mirrors this branch's select list, with AreaBilOng.IdAreaBil grouped only
        ' when the area is not a constant.
        St = St & vbCrLf & " GROUP BY "
        If IsNt(Id_Area) = False Then
        Else

            St = St & vbCrLf & " AreaBilOng.IdAreaBil, "

        End If
        St = St & vbCrLf & " OrdineBilancio.Ordine, "
        St = St & vbCrLf & " OrdineBilancio.IDMacro, "
        St = St & vbCrLf & " gruppicoge.IdGruppi, "
        St = St & vbCrLf & " OrdineBilancio.Natura, "
        St = St & vbCrLf & " gruppicoge.Gruppi, "
        St = St & vbCrLf & " gruppicoge.Sottogruppi, "
        St = St & vbCrLf & " gruppicoge.category,  "
        St = St & vbCrLf & " gruppicoge.Number, "
        St = St & vbCrLf & "  gruppicoge.BudgetItem, "
        St = St & vbCrLf & "  gruppicoge.Dettagli"
        St = St & vbCrLf & ", GruppiCogeRiclCee.conto"

        If Vero = True Then
            St = St & vbCrLf & ",P.idValuta "
        End If

        On Error GoTo L0
        ' Third branch: accounts outside mastro 1 and 4. When no Id_Area is set, the area comes
        ' from AreeBilanci.
        St = St & vbCrLf & " UNION ALL SELECT "
        St = St & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        St = St & vbCrLf & "'" & DataIni & "' as Inizio , "
        St = St & vbCrLf & "'" & DataFin & "' as Fine , "
        If IsNt(Id_Area) = False Then
            St = St & Id_Area & " as IdAreaBil, "
        Else
            St = St & vbCrLf & " AreeBilanci.IdAreaBil, "
        End If


        St = St & vbCrLf & " OrdineBilancio.Ordine, "
        St = St & vbCrLf & " OrdineBilancio.IDMacro, "
        St = St & vbCrLf & " gruppicoge.IdGruppi, "
        St = St & vbCrLf & " OrdineBilancio.Natura, "
        St = St & vbCrLf & " gruppicoge.Gruppi, "
        St = St & vbCrLf & " gruppicoge.Sottogruppi, "
        St = St & vbCrLf & " gruppicoge.category,  "
        St = St & vbCrLf & " gruppicoge.Number, "
        St = St & vbCrLf & "   gruppicoge.BudgetItem as ContoReport, "
        St = St & vbCrLf & "  gruppicoge.Dettagli AS Dettagli, "

        If Vero = True Then
            St = St & vbCrLf & " cast(Sum(importoDepositi-importoprelievi) AS decimal(18, 2)) As Valuta, "
        End If

        St = St & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo"
        St = St & vbCrLf & ", GruppiCogeRiclCee.conto"

        If Vero = True Then
            St = St & vbCrLf & ",P.idValuta "
        End If

        If IsNt(C_Sede) = False Then
            St = St & vbCrLf & ", " & C_Sede & " as idSedeCompetenza"
        Else
            If IsNt(C_Coord) = False Then
                St = St & vbCrLf & ", " & C_Coord & " as idSedeCompetenza"
            End If
        End If
        If IsNt(C_Donor) = False Then
            St = St & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        End If
        If IsNt(C_Stato) = False Then
            St = St & vbCrLf & ", " & C_Stato & " as IdStato"
        End If
        ' F_AreaBilPatr supplies the FROM for this branch; the filters below reference the same P,
        ' conti and AreeGeografiche names.
        St = St & vbCrLf & F_AreaBilPatr()
        St = St & vbCrLf & "       LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        St = St & vbCrLf & "       GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        St = St & vbCrLf & " WHERE "
        ' Mastro 2, 3 or above 4 covers every positive mastro the first two branches leave out, so
        ' each such account falls into exactly one branch.
        St = St & vbCrLf & " (conti.idmastro between 2 and 3 or conti.idmastro> 4) and  "
        St = St & vbCrLf & " (P.DataTransazione BETWEEN "
        ' Only years are compared. DataIni is kept when its year is earlier than the year of
        ' F_DataEsercizio(); otherwise the range starts at F_DataEsercizio(). For example, DataIni
        ' in year 5 against an exercise year 6 keeps DataIni, while DataIni anywhere in year 6 is
        ' replaced by the exercise date.
        If Year(DataIni) < Year(F_DataEsercizio()) Then
            St = St & StringaData(DataIni)
        Else
            St = St & StringaData(F_DataEsercizio())
        End If
        St = St & vbCrLf & " AND " & StringaData(DataFin)
        St = St & vbCrLf & " )"

        ' Same opening/closing rule again, applied to these accounts over the widened date range.
        If Check3.CheckState = CheckState.Checked Then
            St = St & vbCrLf & " and ( EXISTS"
            St = St & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            St = St & vbCrLf & "  WHERE"
            St = St & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            St = St & vbCrLf & " and B.idsede = P.idsede"
            St = St & vbCrLf & " and ("
            St = St & vbCrLf & " b.idconto = " & Id_contoApertura()
            St = St & vbCrLf & " )))  "
        Else
            St = St & vbCrLf & " and (NOT EXISTS"
            St = St & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            St = St & vbCrLf & "  WHERE"
            St = St & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            St = St & vbCrLf & " and B.idsede = P.idsede"
            St = St & vbCrLf & " and ("
            St = St & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            St = St & vbCrLf & " or"
            St = St & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            St = St & vbCrLf & " )))  "
        End If

        If IsNt(C_Progetto) = False Then
            St = St & vbCrLf & " and ("
            St = St & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            St = St & vbCrLf & "   )"
        End If

        ' The site, coordination, area, state and donor filters repeat the earlier branches, so
        ' all three branches are narrowed by the same selections.
        If IsNt(C_Sede) = False Then
            If Check7.CheckState = CheckState.Checked Then
                St = St & vbCrLf & " and  ("
                St = St & vbCrLf & " P.idsedeamm= " & C_Sede
                St = St & vbCrLf & "   )"
            Else
                If Escluso = True Then
                    St = St & vbCrLf & " and ("
                    St = St & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    St = St & vbCrLf & "   )"
                Else
                    St = St & vbCrLf & " and ("
                    St = St & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    St = St & vbCrLf & "   )"
                End If
            End If
        Else
            If IsNt(C_Coord) = False Then
                St = St & vbCrLf & " and ("
                St = St & vbCrLf & " P.idsedecompetenza= " & C_Coord
                St = St & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                St = St & vbCrLf & "  Or "
                St = St & vbCrLf & " P.idsedeamm= " & C_Coord
                St = St & vbCrLf & "   )"
            End If
        End If

        If IsNt(Id_Area) = False Then
            St = St & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            St = St & vbCrLf & " where IdAreaBil =" & Id_Area
            St = St & vbCrLf & " and  "
            St = St & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            St = St & vbCrLf & "  ) "
        End If

        If IsNt(C_Stato) = False Then
            St = St & vbCrLf & " and ( EXISTS"
            St = St & vbCrLf & "   (SELECT  idstato FROM  elencosedi ES  "
            St = St & vbCrLf & "    WHERE"
            St = St & vbCrLf & "       (Es.idsede = P.idsedecompetenza"
            St = St & vbCrLf & "          or es.idsede = P.idsedeamm)"
            St = St & vbCrLf & "       and ("
            St = St & vbCrLf & "        ES.idstato = " & C_Stato
            St = St & vbCrLf & "   )))  "
        End If

        If IsNt(C_Donor) = False Then
            St = St & vbCrLf & " and ( EXISTS"
            St = St & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            St = St & vbCrLf & "    WHERE"
            St = St & vbCrLf & "       (PR.id= P.idprogettorendiconto)"
            St = St & vbCrLf & "       and ("
            St = St & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            St = St & vbCrLf & "   )))  "
        End If

        ' Filtra per Area di Bilancio
        If IsNt(Id_Area) = False Then
            St = St & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            St = St & vbCrLf & " where IdAreaBil =" & Id_Area
            St = St & vbCrLf & " and  "
            St = St & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            St = St & vbCrLf & "  ) "
        End If


        ' Here IdAreaBil is listed after IdGruppi. Order inside GROUP BY does not change the
        ' result; only the select lists must line up across the branches.
        St = St & vbCrLf & " GROUP BY "
        St = St & vbCrLf & " OrdineBilancio.Ordine, "
        St = St & vbCrLf & " OrdineBilancio.IDMacro, "
        St = St & vbCrLf & " gruppicoge.IdGruppi, "
        If IsNt(Id_Area) = False Then
        Else

            St = St & vbCrLf & " AreeBilanci.IdAreaBil, "

        End If

        St = St & vbCrLf & " OrdineBilancio.Natura, "
        St = St & vbCrLf & " gruppicoge.Gruppi, "
        St = St & vbCrLf & " gruppicoge.Sottogruppi, "
        St = St & vbCrLf & " gruppicoge.category,  "
        St = St & vbCrLf & " gruppicoge.Number, "
        St = St & vbCrLf & "  gruppicoge.BudgetItem, "
        St = St & vbCrLf & "  gruppicoge.Dettagli"
        St = St & vbCrLf & ", GruppiCogeRiclCee.conto"
        ' BExcl is grouped so that the HAVING clause can test it for each group.
        St = St & vbCrLf & ", gruppicoge.BExcl"
        If Vero = True Then
            St = St & vbCrLf & ",P.idValuta "
        End If
        ' A group is kept when its sum is nonzero, or when the sum is zero or NULL and BExcl is
        ' not 1. For example, sum 0 with BExcl 0 is kept and with BExcl 1 is dropped. A NULL BExcl
        ' makes NOT BExcl = 1 unknown, so such a group is kept only with a nonzero sum.
        St = St & vbCrLf & " HAVING  "
        St = St & vbCrLf & " ((Sum(Eurodepositi-EuroPrelievi) <>0) "
        St = St & vbCrLf & " OR (Sum(Eurodepositi-EuroPrelievi) IS NULL and NOT BExcl =1) "
        St = St & vbCrLf & " OR (Sum(Eurodepositi-EuroPrelievi) =0 and NOT BExcl =1))"
        ' Closes the parenthesis opened after "as" in the CREATE VIEW text.
        St = St & vbCrLf & " ) "
        On Error GoTo L0

        ' The statement text goes to cn.Execute; a failure jumps to L0.
        cn.Execute(St)


        ' This check also runs after a failed create, because the handler resumes at the statement
        ' that follows the failure.
        If Report = True Then
            RefreshLinks()
        End If

        ' Stops the normal path before it falls into the handler.
        Exit Sub
L0:
        ' Shows the error text and passes the statement built so far to SalvaInTxtComando. Resume
        ' Next then continues after the statement that raised the error.
        MsgBox(Err.Description)
        SalvaInTxtComando(St)
        Resume Next
    End Sub


End Class
