' Builds a per-workstation summary table of donor project figures for a date range, with one row
' per reporting project. It drops and recreates the table, then seeds the rows with an INSERT ...
' SELECT. A series of correlated UPDATE statements then fills one column each by summing signed
' ledger amounts per project; the choice of accounts and the sign of the sum decide what each
' column holds. Every statement repeats the same optional filters, read from the fields C_Sede,
' C_Coord, Escluso, C_Progetto and Id_Area, so the rows and their column sums cover the same set
' of ledger lines. A final pass turns NULL sums into zero and derives ChiusuraProventi from
' columns already filled, so the statements have to run in the order written.
Imports ADODB
Partial Friend Class Avvia_Bilanci
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills ExpStatoDonor plus NomePc for the range XDataInizio to XDataFine. The start date also
    ''' acts as the opening-entry date: ApProventi and DebitiDonorAp match it exactly rather than as
    ''' a range. Once the table is created, any failing statement is reported by the L0 handler and
    ''' execution moves on to the next statement. The method can therefore finish with some columns
    ''' left as the seeding step or the zeroing pass set them.
    ''' </summary>
    Private Sub CaricaDonorJ(ByVal XDataInizio As Date, ByVal XDataFine As Date, ByVal X_sede As Double, ByVal X_Coord As Double, ByVal X_Progetto As Double)
        'cancello e ricreo la tabellla 
        On Error Resume Next
        ' The table name is suffixed with NomePc, so each workstation builds and reads its own
        ' copy and runs on different machines do not overwrite each other's rows.
        sql = " DROP TABLE [ExpStatoDonor" + NomePc + "] "
        EseguiSqlComm(sql)
        ' From here on, any error jumps to L0, shows its description and resumes at the next
        ' statement.
        On Error GoTo L0

        ' Each amount column is a nullable Decimal(18,2). The UPDATEs below assign the raw SUM of
        ' a correlated subquery, which is NULL when no ledger line matches, and the clean-up at
        ' the end replaces most of those NULLs with 0.
        sql = " CREATE TABLE [ExpStatoDonor" + NomePc + "]  ("
        sql = sql + vbCrLf + "[ID] [int] IDENTITY(1,1) NOT NULL,"
        sql = sql + vbCrLf + "[idprogettorendiconto] [int] NULL"
        sql = sql + vbCrLf + ",[ApProventi] [Decimal](18,2) NULL"
        sql = sql + vbCrLf + ",[ProventiNoRatei] [Decimal](18,2) NULL"
        sql = sql + vbCrLf + ",[Proventi] [Decimal](18,2) NULL"
        sql = sql + vbCrLf + ",[Costs] [Decimal](18,2) NULL"
        sql = sql + vbCrLf + ",[ChiusuraProventi] [Decimal](18,2) NULL"
        sql = sql + vbCrLf + ",[DeferredIncomeCF] [Decimal](18,2) NULL"
        sql = sql + vbCrLf + ",[DebitiDonorAp] [Decimal](18,2) NULL"
        sql = sql + vbCrLf + ",[DebitiDonorChiusura] [Decimal](18,2) NULL"
        sql = sql + vbCrLf + ",[CashDonor] [Decimal](18,2) NULL"
        sql = sql + vbCrLf + ",[FundsReceived] [Decimal](18,2) NULL"
        sql = sql + vbCrLf + ",[FundsTransferredOtherMissions] [Decimal](18,2) NULL"
        sql = sql + vbCrLf + ",[FundsTransferredHQ] [Decimal](18,2) NULL"
        sql = sql + vbCrLf + ",[GrantIncome] [Decimal](18,2) NULL"
        sql = sql + vbCrLf + ")"

        ' The table must exist before the INSERT and the UPDATEs, which all name it directly.
        EseguiSqlComm(sql)

        '       Inserimento numeri progetti 
        sql = "Insert into  ExpStatoDonor" + NomePc + " ("
        ' Seeds one row per reporting project. ID is filled by the IDENTITY column and every
        ' amount column starts as NULL.
        sql = sql + vbCrLf + " idprogettorendiconto "
        sql = sql + vbCrLf + ") "
        sql = sql + vbCrLf + "select  "
        sql = sql + vbCrLf + "IdProgettorendiconto "

        ' The ledger is the table whose name is held in NomeContabilità, aliased P. The inner join
        ' to progetti drops lines whose reporting project has no progetti row, so such a project
        ' never gets a row and never appears in any later column.
        sql = sql + vbCrLf + " from " + NomeContabilità + " AS P"
        sql = sql + vbCrLf + " inner join progetti PR on p.idprogettorendiconto = Pr.ID "

        ' AreeGeografiche is joined only when IsNt returns False for C_Coord, because only the
        ' coordination filter tests AreeGeografiche.IdSedePrincipale. Being an inner join, it also
        ' drops lines whose IdSedeAmm has no AreeGeografiche row, even when the sede filter is the
        ' one that ends up applied.
        If IsNt(C_Coord) = False Then sql = sql + vbCrLf + "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        sql = sql + vbCrLf + " WHERE     "
        ' BETWEEN is inclusive at both ends, so lines dated on XDataInizio or on XDataFine are
        ' included. StringaData turns each Date into the literal embedded in the SQL text.
        sql = sql + vbCrLf + " (P.DataTransazione BETWEEN "
        sql = sql + vbCrLf + "  " & StringaData(XDataInizio)
        sql = sql + vbCrLf + " AND "
        sql = sql + vbCrLf + " " & StringaData(XDataFine)
        sql = sql + vbCrLf + " )"

        ' When IsNt returns False for C_Sede, the sede filter is used and the coordination filter
        ' is skipped, even if C_Coord is set too.
        If IsNt(C_Sede) = False Then
            ' With Escluso, a line qualifies by competence sede only if its administrative sede is
            ' not 1, or by its administrative sede alone. For example, with C_Sede = 5, a line
            ' with idsedecompetenza 5 and idsedeamm 1 is dropped, while a line with idsedeamm 5 is
            ' kept whatever its competence sede.
            If IsNt(C_Sede) = False And Escluso Then
                sql = sql + vbCrLf + " and ("
                sql = sql + vbCrLf + " (P.idsedecompetenza= " & C_Sede & " and not p.idsedeamm = 1)"
                sql = sql + vbCrLf + "  Or  ( P.idsedeamm= " & C_Sede & ")"
                sql = sql + vbCrLf + "   )"
            Else
                ' Without Escluso, a line qualifies when either its competence sede or its
                ' administrative sede equals C_Sede.
                If IsNt(C_Sede) = False Then
                    sql = sql + vbCrLf + " AND"
                    sql = sql + vbCrLf + " (P.IdSedeCompetenza = " & C_Sede & " OR  P.idsedeamm= " & C_Sede & "   )"
                End If
            End If
        Else
            ' The coordination filter matches a line when its competence sede, its administrative
            ' sede, or the IdSedePrincipale of its administrative sede's AreeGeografiche row
            ' equals C_Coord.
            If IsNt(C_Coord) = False Then
                sql = sql + vbCrLf + " and ("
                sql = sql + vbCrLf + "P.idsedecompetenza= " & C_Coord
                sql = sql + vbCrLf + " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                sql = sql + vbCrLf + "  Or "
                sql = sql + vbCrLf + "P.idsedeamm= " & C_Coord
                sql = sql + vbCrLf + "   )"
            End If
        End If

        ' Escluso also keeps only lines flagged Loco = 1. Every later statement repeats this
        ' condition, so the seeded rows and the column sums are drawn from the same lines.
        If Escluso Then
            sql = sql + vbCrLf + " AND (P.Loco = 1)"
        End If

        ' Project 10000001 is excluded only in this INSERT. The later UPDATEs only touch rows that
        ' already exist, so that project never appears in the table.
        sql = sql + vbCrLf + " AND (NOT P.idprogettorendiconto = 10000001)"

        ' When IsNt returns False for C_Progetto, the table is narrowed to that single reporting
        ' project.
        If IsNt(C_Progetto) = False Then
            sql = sql + vbCrLf + " and ("
            sql = sql + vbCrLf + "P.idprogettorendiconto= " & C_Progetto
            sql = sql + vbCrLf + "   )"
        End If

        ' The area filter keeps only projects listed in AreaBilProgetti under Id_Area. It uses a
        ' correlated EXISTS rather than a join, so a project listed more than once does not
        ' multiply ledger lines.
        If IsNt(Id_Area) = False Then
            sql = sql + vbCrLf + " and exists ( Select idprogetto from AreaBilProgetti "
            sql = sql + vbCrLf + " where IdAreaBil =" & Id_Area
            sql = sql + vbCrLf + " and  "
            sql = sql + vbCrLf + "P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sql = sql + vbCrLf + "  ) "
        End If

        ' GROUP BY makes the INSERT produce exactly one row per qualifying idprogettorendiconto,
        ' however many ledger lines that project has in the range.
        sql = sql + vbCrLf + " GROUP BY  P.idprogettorendiconto"


        ' Unlike the DROP and the CREATE, this and all later statements run straight through the
        ' connection cn.
        cn.Execute(sql)

        ' ApProventi is the credit-minus-debit total of mastro 1 accounts whose group starts with
        ' A.1, taken only from lines dated exactly XDataInizio.
        sql = "UPDATE ExpStatoDonor" + NomePc + " SET "
        sql = sql + vbCrLf + " ApProventi = "
        sql = sql + vbCrLf + " (Select sum (AvereBLoco-DareBLoco) As Impo  "

        sql = sql + vbCrLf + " from " + NomeContabilità + " AS P"
        sql = sql + vbCrLf + " inner join Conti C  on P.idConto = C.idconto "

        If IsNt(C_Coord) = False Then sql = sql + vbCrLf + "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        sql = sql + vbCrLf + " WHERE     "
        ' Correlating on idprogettorendiconto makes the subquery run once per table row, so each
        ' project gets its own sum. A project with no matching lines gets NULL.
        sql = sql + vbCrLf + " (ExpStatoDonor" + NomePc + ".idprogettorendiconto = P.idprogettorendiconto)"
        sql = sql + vbCrLf + " AND "
        sql = sql + vbCrLf + " (C.idmastro=1) AND (C.idgruppi like 'A.1%')"

        sql = sql + vbCrLf + " AND "
        ' Here the date is an equality, not a range, so lines dated after XDataInizio never count
        ' toward ApProventi.
        sql = sql + vbCrLf + " (P.DataTransazione = "
        sql = sql + vbCrLf + "  " & StringaData(XDataInizio)
        sql = sql + vbCrLf + " )"

        ' A line counts only if its transaction also has a line on a mastro 2 account of group
        ' E.I. In this and every later EXISTS, a transaction is identified by NumeroTransazione
        ' together with idsede.
        sql = sql + vbCrLf + " AND EXISTS"
        sql = sql + vbCrLf + " (Select CC.idconto from " + NomeContabilità + " B "
        sql = sql + vbCrLf + " inner join Conti CC  on B.idConto = CC.idconto "
        sql = sql + vbCrLf + " WHERE     "
        sql = sql + vbCrLf + " B.NumeroTransazione = P.numerotransazione and B.idsede=P.idsede     "
        sql = sql + vbCrLf + " AND "
        sql = sql + vbCrLf + " (CC.idmastro=2) AND (CC.idgruppi = 'E.I')"
        sql = sql + vbCrLf + " )"

        ' These are the same sede or coordination conditions as in the seeding INSERT, applied
        ' here to the lines being summed.
        If IsNt(C_Sede) = False Then
            If IsNt(C_Sede) = False And Escluso Then
                sql = sql + vbCrLf + " and ("
                sql = sql + vbCrLf + " (P.idsedecompetenza= " & C_Sede & " and not p.idsedeamm = 1)"
                sql = sql + vbCrLf + "  Or  ( P.idsedeamm= " & C_Sede & ")"
                sql = sql + vbCrLf + "   )"
            Else
                If IsNt(C_Sede) = False Then
                    sql = sql + vbCrLf + " AND"
                    sql = sql + vbCrLf + " (P.IdSedeCompetenza = " & C_Sede & " OR  P.idsedeamm= " & C_Sede & "   )"
                End If
            End If
        Else
            If IsNt(C_Coord) = False Then
                sql = sql + vbCrLf + " and ("
                sql = sql + vbCrLf + "P.idsedecompetenza= " & C_Coord
                sql = sql + vbCrLf + " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                sql = sql + vbCrLf + "  Or "
                sql = sql + vbCrLf + "P.idsedeamm= " & C_Coord
                sql = sql + vbCrLf + "   )"
            End If
        End If

        ' The Loco restriction is repeated so that the sum uses the same lines as the seeding
        ' step.
        If Escluso Then
            sql = sql + vbCrLf + " and (P.Loco = 1)"
        End If

        ' This single-project condition is redundant with the correlation when it applies, but it
        ' keeps the same shape as the other statements.
        If IsNt(C_Progetto) = False Then
            sql = sql + vbCrLf + " and ("
            sql = sql + vbCrLf + "P.idprogettorendiconto= " & C_Progetto
            sql = sql + vbCrLf + "   )"
        End If

        ' The area restriction is repeated for the same reason as the sede filter.
        If IsNt(Id_Area) = False Then
            sql = sql + vbCrLf + " and exists ( Select idprogetto from AreaBilProgetti "
            sql = sql + vbCrLf + " where IdAreaBil =" & Id_Area
            sql = sql + vbCrLf + " and  "
            sql = sql + vbCrLf + "P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sql = sql + vbCrLf + "  ) "
        End If

        ' Closes the scalar subquery that was opened right after "ApProventi =".
        sql = sql + vbCrLf + "  ) "
        cn.Execute(sql)


        ' ProventiNoRatei uses the same accounts and sign as ApProventi, but over the whole range
        ' and only for transactions with no E.I line. Since one uses EXISTS and the other NOT
        ' EXISTS, no line counts in both. For example, an E.I-linked line of 1,000 on XDataInizio
        ' goes to ApProventi only, and an income line of 4,000 later in the range with no E.I line
        ' goes to ProventiNoRatei only.
        sql = "UPDATE ExpStatoDonor" + NomePc + " SET "
        sql = sql + vbCrLf + " ProventiNoRatei = "
        sql = sql + vbCrLf + " (Select sum (AvereBLoco-DareBLoco) As Impo  "

        sql = sql + vbCrLf + " from " + NomeContabilità + " AS P"
        sql = sql + vbCrLf + " inner join Conti C  on P.idConto = C.idconto "

        If IsNt(C_Coord) = False Then sql = sql + vbCrLf + "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        sql = sql + vbCrLf + " WHERE     "
        sql = sql + vbCrLf + " (ExpStatoDonor" + NomePc + ".idprogettorendiconto = P.idprogettorendiconto)"
        sql = sql + vbCrLf + " AND "
        sql = sql + vbCrLf + " (C.idmastro=1) AND (C.idgruppi like 'A.1%')"

        sql = sql + vbCrLf + " AND "
        sql = sql + vbCrLf + " (P.DataTransazione BETWEEN "
        sql = sql + vbCrLf + "  " & StringaData(XDataInizio)
        sql = sql + vbCrLf + " AND "
        sql = sql + vbCrLf + " " & StringaData(XDataFine)
        sql = sql + vbCrLf + " )"

        ' NOT EXISTS removes every line whose transaction touches an E.I account, whatever that
        ' line's own date.
        sql = sql + vbCrLf + " AND NOT EXISTS"
        sql = sql + vbCrLf + " (Select B.idconto from " + NomeContabilità + " B "
        sql = sql + vbCrLf + " inner join Conti CC  on B.idConto = CC.idconto "
        sql = sql + vbCrLf + " WHERE     "
        sql = sql + vbCrLf + " B.NumeroTransazione = P.numerotransazione and B.idsede=P.idsede     "
        sql = sql + vbCrLf + " AND "
        sql = sql + vbCrLf + " (CC.idmastro=2) AND (CC.idgruppi = 'E.I')"
        sql = sql + vbCrLf + " )"

        ' Same sede or coordination conditions as above.
        If IsNt(C_Sede) = False Then
            If IsNt(C_Sede) = False And Escluso Then
                sql = sql + vbCrLf + " and ("
                sql = sql + vbCrLf + " (P.idsedecompetenza= " & C_Sede & " and not p.idsedeamm = 1)"
                sql = sql + vbCrLf + "  Or  ( P.idsedeamm= " & C_Sede & ")"
                sql = sql + vbCrLf + "   )"
            Else
                If IsNt(C_Sede) = False Then
                    sql = sql + vbCrLf + " AND"
                    sql = sql + vbCrLf + " (P.IdSedeCompetenza = " & C_Sede & " OR  P.idsedeamm= " & C_Sede & "   )"
                End If
            End If
        Else
            If IsNt(C_Coord) = False Then
                sql = sql + vbCrLf + " and ("
                sql = sql + vbCrLf + "P.idsedecompetenza= " & C_Coord
                sql = sql + vbCrLf + " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                sql = sql + vbCrLf + "  Or "
                sql = sql + vbCrLf + "P.idsedeamm= " & C_Coord
                sql = sql + vbCrLf + "   )"
            End If
        End If

        ' Same Loco restriction as above.
        If Escluso Then
            sql = sql + vbCrLf + " and (P.Loco=1)"
        End If

        If IsNt(C_Progetto) = False Then
            sql = sql + vbCrLf + " and ("
            sql = sql + vbCrLf + "P.idprogettorendiconto= " & C_Progetto
            sql = sql + vbCrLf + "   )"
        End If

        If IsNt(Id_Area) = False Then
            sql = sql + vbCrLf + " and exists ( Select idprogetto from AreaBilProgetti "
            sql = sql + vbCrLf + " where IdAreaBil =" & Id_Area
            sql = sql + vbCrLf + " and  "
            sql = sql + vbCrLf + "P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sql = sql + vbCrLf + "  ) "
        End If

        sql = sql + vbCrLf + ") "
        cn.Execute(sql)

        ' Proventi sums the same accounts over the whole range with no E.I condition. It therefore
        ' includes the lines of both ApProventi and ProventiNoRatei. An E.I-linked line dated
        ' after XDataInizio counts here but in neither of those two columns.
        sql = "UPDATE ExpStatoDonor" + NomePc + " SET "
        sql = sql + vbCrLf + " Proventi = "
        sql = sql + vbCrLf + " (Select sum (AvereBLoco-DareBLoco) As Impo  "
        sql = sql + vbCrLf + " from " + NomeContabilità + " AS P"
        sql = sql + vbCrLf + " inner join Conti C  on p.idConto = c.idconto "
        If IsNt(C_Coord) = False Then sql = sql + vbCrLf + "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        sql = sql + vbCrLf + " WHERE     "
        sql = sql + vbCrLf + " (ExpStatoDonor" + NomePc + ".idprogettorendiconto = P.idprogettorendiconto)"
        sql = sql + vbCrLf + " AND "
        sql = sql + vbCrLf + " (C.idmastro=1) AND (C.idgruppi like 'A.1%')"
        sql = sql + vbCrLf + " AND "
        sql = sql + vbCrLf + " (P.DataTransazione BETWEEN "
        sql = sql + vbCrLf + "  " & StringaData(XDataInizio)
        sql = sql + vbCrLf + " AND "
        sql = sql + vbCrLf + " " & StringaData(XDataFine)
        sql = sql + vbCrLf + " )"


        ' Same sede or coordination conditions as above.
        If IsNt(C_Sede) = False Then
            If IsNt(C_Sede) = False And Escluso Then
                sql = sql + vbCrLf + " and ("
                sql = sql + vbCrLf + " (P.idsedecompetenza= " & C_Sede & " and not p.idsedeamm = 1)"
                sql = sql + vbCrLf + "  Or  ( P.idsedeamm= " & C_Sede & ")"
                sql = sql + vbCrLf + "   )"
            Else
                If IsNt(C_Sede) = False Then
                    sql = sql + vbCrLf + " AND"
                    sql = sql + vbCrLf + " (P.IdSedeCompetenza = " & C_Sede & " OR  P.idsedeamm= " & C_Sede & "   )"
                End If
            End If
        Else
            If IsNt(C_Coord) = False Then
                sql = sql + vbCrLf + " and ("
                sql = sql + vbCrLf + "P.idsedecompetenza= " & C_Coord
                sql = sql + vbCrLf + " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                sql = sql + vbCrLf + "  Or "
                sql = sql + vbCrLf + "P.idsedeamm= " & C_Coord
                sql = sql + vbCrLf + "   )"
            End If
        End If

        ' Same Loco restriction as above.
        If Escluso Then
            sql = sql + vbCrLf + " and (P.Loco=1)"
        End If

        If IsNt(C_Progetto) = False Then
            sql = sql + vbCrLf + " and ("
            sql = sql + vbCrLf + "P.idprogettorendiconto= " & C_Progetto
            sql = sql + vbCrLf + "   )"
        End If

        If IsNt(Id_Area) = False Then
            sql = sql + vbCrLf + " and exists ( Select idprogetto from AreaBilProgetti "
            sql = sql + vbCrLf + " where IdAreaBil =" & Id_Area
            sql = sql + vbCrLf + " and  "
            sql = sql + vbCrLf + "P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sql = sql + vbCrLf + "  ) "
        End If

        sql = sql + vbCrLf + "  ) "
        cn.Execute(sql)

        ' ============= Popolo Costi
        sql = "UPDATE ExpStatoDonor" + NomePc + " SET "
        ' Costs is debit minus credit, so net spending comes out positive. It takes every ledger
        ' line of the project in the range, with no account filter. Lines are matched on
        ' P.idprogetto instead of idprogettorendiconto.
        sql = sql + vbCrLf + " Costs = "
        sql = sql + vbCrLf + " (Select sum (DareBLoco-AvereBLoco) As Impo  "
        sql = sql + vbCrLf + " from " + NomeContabilità + " AS P"
        ' With no Conti join in this statement, AreeGeografiche is the only join that can be
        ' added.
        If IsNt(C_Coord) = False Then sql = sql + vbCrLf + "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        sql = sql + vbCrLf + " WHERE     "
        sql = sql + vbCrLf + " (P.idprogetto =ExpStatoDonor" + NomePc + ".idprogettorendiconto)"
        sql = sql + vbCrLf + " AND "
        sql = sql + vbCrLf + " (P.DataTransazione BETWEEN " & StringaData(XDataInizio) & " AND " & StringaData(XDataFine) & " )"

        ' Same sede or coordination conditions as above.
        If IsNt(C_Sede) = False Then
            If IsNt(C_Sede) = False And Escluso Then
                sql = sql + vbCrLf + " and ("
                sql = sql + vbCrLf + " (P.idsedecompetenza= " & C_Sede & " and not p.idsedeamm = 1)"
                sql = sql + vbCrLf + "  Or  ( P.idsedeamm= " & C_Sede & ")"
                sql = sql + vbCrLf + "   )"
            Else
                If IsNt(C_Sede) = False Then
                    sql = sql + vbCrLf + " AND"
                    sql = sql + vbCrLf + " (P.IdSedeCompetenza = " & C_Sede & " OR  P.idsedeamm= " & C_Sede & "   )"

                End If
            End If
        Else
            If IsNt(C_Coord) = False Then
                sql = sql + vbCrLf + " and ("
                sql = sql + vbCrLf + "P.idsedecompetenza= " & C_Coord
                sql = sql + vbCrLf + " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                sql = sql + vbCrLf + "  Or "
                sql = sql + vbCrLf + "P.idsedeamm= " & C_Coord
                sql = sql + vbCrLf + "   )"
            End If
        End If

        If Escluso Then
            sql = sql + vbCrLf + " and (P.Loco=1)"
        End If

        ' The single-project condition here also tests P.idprogetto, in line with the correlation
        ' used for this column.
        If IsNt(C_Progetto) = False Then
            sql = sql + vbCrLf + " and ("
            sql = sql + vbCrLf + " P.idprogetto= " & C_Progetto
            sql = sql + vbCrLf + "   )"
        End If

        ' The area condition still compares AreaBilProgetti with P.idprogettorendiconto.
        If IsNt(Id_Area) = False Then
            sql = sql + vbCrLf + " and exists ( Select idprogetto from AreaBilProgetti "
            sql = sql + vbCrLf + " where IdAreaBil =" & Id_Area
            sql = sql + vbCrLf + " and  "
            sql = sql + vbCrLf + " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sql = sql + vbCrLf + "  ) "
        End If

        sql = sql + vbCrLf + ") "
        cn.Execute(sql)


        '===================================== Carico Cash Donor 

        sql = "UPDATE ExpStatoDonor" + NomePc + " SET "

        ' CashDonor is debit minus credit on mastro 3 accounts, so money coming into those
        ' accounts is positive.
        sql = sql + vbCrLf + " CashDonor = "
        sql = sql + vbCrLf + " (Select sum (DareBLoco-AvereBLoco) As Impo  "
        sql = sql + vbCrLf + " from " + NomeContabilità + " AS P"
        sql = sql + vbCrLf + " INNER JOIN Conti C on C.idconto = P.idconto"
        If IsNt(C_Coord) = False Then sql = sql + vbCrLf + "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        sql = sql + vbCrLf + " WHERE     "
        sql = sql + vbCrLf + " (P.idprogettorendiconto =ExpStatoDonor" + NomePc + ".idprogettorendiconto  )"
        ' With Escluso, only groups matching 'C.IV%.2' count: for example 'C.IV.1.2' matches but
        ' 'C.IV.1.1' does not. Without Escluso, any group starting with C.IV counts. The same
        ' choice is repeated in the next three statements.
        If Escluso Then
            sql = sql + vbCrLf + " and (C.idmastro = 3) and (C.idgruppi like 'C.IV%.2') "
        Else
            sql = sql + vbCrLf + " and (c.idmastro = 3) and (C.idgruppi like 'C.IV%') "
        End If
        sql = sql + vbCrLf + " AND "
        sql = sql + vbCrLf + " (P.DataTransazione BETWEEN "
        sql = sql + vbCrLf + "  " & StringaData(XDataInizio)
        sql = sql + vbCrLf + " AND "
        sql = sql + vbCrLf + " " & StringaData(XDataFine)
        sql = sql + vbCrLf + " )"

        ' Only transactions that also post to the account returned by Id_ContoIntroiti count. That
        ' account is left out of FundsReceived below, so those lines are not counted twice.
        sql = sql + vbCrLf + " and ( EXISTS"
        sql = sql + vbCrLf + " (SELECT  numerotransazione FROM  " + NomeContabilità + " AS B "
        sql = sql + vbCrLf + "          WHERE"
        sql = sql + vbCrLf + "          B.NumeroTransazione = p.NumeroTransazione"
        sql = sql + vbCrLf + "          and B.idsede = p.idsede"
        sql = sql + vbCrLf + "          AND "
        sql = sql + vbCrLf + "          (B.idconto=" & Id_ContoIntroiti() & ")"
        sql = sql + vbCrLf + "           ))  "


        ' Same sede or coordination conditions as above.
        If IsNt(C_Sede) = False Then
            If IsNt(C_Sede) = False And Escluso Then
                sql = sql + vbCrLf + " and ("
                sql = sql + vbCrLf + " (P.idsedecompetenza= " & C_Sede & " and not p.idsedeamm = 1)"
                sql = sql + vbCrLf + "  Or  ( P.idsedeamm= " & C_Sede & ")"
                sql = sql + vbCrLf + "   )"
            Else
                If IsNt(C_Sede) = False Then
                    sql = sql + vbCrLf + " AND"
                    sql = sql + vbCrLf + " (P.IdSedeCompetenza = " & C_Sede & " OR  P.idsedeamm= " & C_Sede & "   )"
                End If
            End If
        Else
            If IsNt(C_Coord) = False Then
                sql = sql + vbCrLf + " and ("
                sql = sql + vbCrLf + "P.idsedecompetenza= " & C_Coord
                sql = sql + vbCrLf + " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                sql = sql + vbCrLf + "  Or "
                sql = sql + vbCrLf + "P.idsedeamm= " & C_Coord
                sql = sql + vbCrLf + "   )"
            End If
        End If

        If Escluso Then
            sql = sql + vbCrLf + " and (P.Loco=1)"
        End If


        ' Same single-project condition, tested on idprogettorendiconto.
        If IsNt(C_Progetto) = False Then
            sql = sql + vbCrLf + " and ("
            sql = sql + vbCrLf + " P.idprogettorendiconto= " & C_Progetto
            sql = sql + vbCrLf + "   )"
        End If

        If IsNt(Id_Area) = False Then
            sql = sql + vbCrLf + " and exists ( Select idprogetto from AreaBilProgetti "
            sql = sql + vbCrLf + " where IdAreaBil =" & Id_Area
            sql = sql + vbCrLf + " and  "
            sql = sql + vbCrLf + " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sql = sql + vbCrLf + "  ) "
        End If

        ' Closes the scalar subquery for CashDonor.
        sql = sql + vbCrLf + ") "


        cn.Execute(sql)

        ' ============================= Carico le altre Missions 
        sql = "UPDATE ExpStatoDonor" + NomePc + " SET "
        ' FundsTransferredOtherMissions uses the same mastro 3 accounts as CashDonor, but as
        ' credit minus debit, so money leaving them is positive. It only counts transactions that
        ' also touch F_ContoInviiTraloco.
        sql = sql + vbCrLf + " FundsTransferredOtherMissions  = "
        sql = sql + vbCrLf + " (Select sum (AvereBLoco-DareBLoco) As Impo  "
        sql = sql + vbCrLf + " from " + NomeContabilità + " AS P"
        sql = sql + vbCrLf + " INNER JOIN Conti C on C.idconto = P.idconto"
        If IsNt(C_Coord) = False Then sql = sql + vbCrLf + "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        sql = sql + vbCrLf + " WHERE     "
        sql = sql + vbCrLf + " (P.idprogettorendiconto =ExpStatoDonor" + NomePc + ".idprogettorendiconto  )"
        If Escluso Then
            sql = sql + vbCrLf + " and (C.idmastro = 3) and (C.idgruppi like 'C.IV%.2') "
        Else
            sql = sql + vbCrLf + " and (c.idmastro = 3) and (C.idgruppi like 'C.IV%') "
        End If
        sql = sql + vbCrLf + " and ( EXISTS"
        sql = sql + vbCrLf + " (SELECT  numerotransazione FROM  " + NomeContabilità + " AS B "
        sql = sql + vbCrLf + "  WHERE"
        sql = sql + vbCrLf + " B.NumeroTransazione = p.NumeroTransazione"
        sql = sql + vbCrLf + " and B.idsede = p.idsede"
        sql = sql + vbCrLf + " and ("
        sql = sql + vbCrLf + " (b.idconto = " & F_ContoInviiTraloco() & ")"
        ' F_ContoPrestitiAProgetti is added as an alternative account only when IsNt returns False
        ' for it; otherwise only F_ContoInviiTraloco qualifies a transaction.
        If IsNt(F_ContoPrestitiAProgetti()) = False Then
            sql = sql + vbCrLf + "  OR (b.idconto = " & F_ContoPrestitiAProgetti() & ")"
        End If
        ' The three closing parentheses end, in order, the OR group, the subquery and the EXISTS
        ' wrapper.
        sql = sql + vbCrLf + " )))  "
        ' Here the date condition comes after the EXISTS, unlike in CashDonor; the order of AND
        ' terms does not change the result.
        sql = sql + vbCrLf + " AND "
        sql = sql + vbCrLf + " (P.DataTransazione BETWEEN "
        sql = sql + vbCrLf + "  " & StringaData(XDataInizio)
        sql = sql + vbCrLf + " AND "
        sql = sql + vbCrLf + " " & StringaData(XDataFine)
        sql = sql + vbCrLf + " )"


        ' Same sede or coordination conditions as above.
        If IsNt(C_Sede) = False Then
            If IsNt(C_Sede) = False And Escluso Then
                sql = sql + vbCrLf + " and ("
                sql = sql + vbCrLf + " (P.idsedecompetenza= " & C_Sede & " and not p.idsedeamm = 1)"
                sql = sql + vbCrLf + "  Or  ( P.idsedeamm= " & C_Sede & ")"
                sql = sql + vbCrLf + "   )"
            Else
                If IsNt(C_Sede) = False Then
                    sql = sql + vbCrLf + " AND"
                    sql = sql + vbCrLf + " (P.IdSedeCompetenza = " & C_Sede & " OR  P.idsedeamm= " & C_Sede & "   )"
                End If
            End If
        Else
            If IsNt(C_Coord) = False Then
                sql = sql + vbCrLf + " and ("
                sql = sql + vbCrLf + "P.idsedecompetenza= " & C_Coord
                sql = sql + vbCrLf + " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                sql = sql + vbCrLf + "  Or "
                sql = sql + vbCrLf + "P.idsedeamm= " & C_Coord
                sql = sql + vbCrLf + "   )"
            End If
        End If

        If Escluso Then
            sql = sql + vbCrLf + " and (P.loco=1)"
        End If

        If IsNt(C_Progetto) = False Then
            sql = sql + vbCrLf + " and ("
            sql = sql + vbCrLf + " P.idprogettorendiconto= " & C_Progetto
            sql = sql + vbCrLf + "   )"
        End If

        If IsNt(Id_Area) = False Then
            sql = sql + vbCrLf + " and exists ( Select idprogetto from AreaBilProgetti "
            sql = sql + vbCrLf + " where IdAreaBil =" & Id_Area
            sql = sql + vbCrLf + " and  "
            sql = sql + vbCrLf + " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sql = sql + vbCrLf + "  ) "
        End If

        sql = sql + vbCrLf + ") "
        cn.Execute(sql)

        ' ============================= Carico le head quarter
        sql = "UPDATE ExpStatoDonor" + NomePc + " SET "
        ' FundsTransferredHQ is credit minus debit on the same mastro 3 accounts. It counts
        ' transactions that also touch any of F_ContoTransfersDaLoco, F_ProgettiCreditiOng or
        ' F_ProgettiDebiti_V_Ong.
        sql = sql + vbCrLf + " FundsTransferredHQ   = "
        sql = sql + vbCrLf + " (Select sum (AvereBLoco-DareBLoco) As Impo  "
        sql = sql + vbCrLf + " from " + NomeContabilità + " AS P"
        sql = sql + vbCrLf + " INNER JOIN Conti C on C.idconto = P.idconto"
        If IsNt(C_Coord) = False Then sql = sql + vbCrLf + "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        sql = sql + vbCrLf + " WHERE     "
        sql = sql + vbCrLf + " (P.idprogettorendiconto =ExpStatoDonor" + NomePc + ".idprogettorendiconto  )"
        If Escluso Then
            sql = sql + vbCrLf + " and (C.idmastro = 3) and (C.idgruppi like 'C.IV%.2') "
        Else
            sql = sql + vbCrLf + " and (c.idmastro = 3) and (C.idgruppi like 'C.IV%') "
        End If
        sql = sql + vbCrLf + " and ( EXISTS"
        sql = sql + vbCrLf + " (SELECT  numerotransazione FROM  " + NomeContabilità + " AS B "
        sql = sql + vbCrLf + "  WHERE"
        sql = sql + vbCrLf + " B.NumeroTransazione = p.NumeroTransazione"
        sql = sql + vbCrLf + " and B.idsede = p.idsede"
        sql = sql + vbCrLf + " and ("
        sql = sql + vbCrLf + "      (B.idconto=" & F_ContoTransfersDaLoco() & ")"
        sql = sql + vbCrLf + "      OR (B.idconto=" & F_ProgettiCreditiOng() & ")"
        sql = sql + vbCrLf + "      OR (B.idconto=" & F_ProgettiDebiti_V_Ong() & ")"
        ' Closes the OR group, the subquery and the EXISTS, as in the previous statement.
        sql = sql + vbCrLf + " )))  "
        sql = sql + vbCrLf + " AND "
        sql = sql + vbCrLf + " (P.DataTransazione BETWEEN "
        sql = sql + vbCrLf + "  " & StringaData(XDataInizio)
        sql = sql + vbCrLf + " AND "
        sql = sql + vbCrLf + " " & StringaData(XDataFine)
        sql = sql + vbCrLf + " )"

        ' Same sede or coordination conditions as above.
        If IsNt(C_Sede) = False Then
            If IsNt(C_Sede) = False And Escluso Then
                sql = sql + vbCrLf + " and ("
                sql = sql + vbCrLf + " (P.idsedecompetenza= " & C_Sede & " and not p.idsedeamm = 1)"
                sql = sql + vbCrLf + "  Or  ( P.idsedeamm= " & C_Sede & ")"
                sql = sql + vbCrLf + "   )"
            Else
                If IsNt(C_Sede) = False Then
                    sql = sql + vbCrLf + " AND"
                    sql = sql + vbCrLf + " (P.IdSedeCompetenza = " & C_Sede & " OR  P.idsedeamm= " & C_Sede & "   )"
                End If
            End If
        Else
            If IsNt(C_Coord) = False Then
                sql = sql + vbCrLf + " and ("
                sql = sql + vbCrLf + "P.idsedecompetenza= " & C_Coord
                sql = sql + vbCrLf + " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                sql = sql + vbCrLf + "  Or "
                sql = sql + vbCrLf + "P.idsedeamm= " & C_Coord
                sql = sql + vbCrLf + "   )"
            End If
        End If
        If Escluso Then
            sql = sql + vbCrLf + " and (P.Loco=1)"
        End If

        If IsNt(C_Progetto) = False Then
            sql = sql + vbCrLf + " and ("
            sql = sql + vbCrLf + " P.idprogettorendiconto= " & C_Progetto
            sql = sql + vbCrLf + "   )"
        End If

        If IsNt(Id_Area) = False Then
            sql = sql + vbCrLf + " and exists ( Select idprogetto from AreaBilProgetti "
            sql = sql + vbCrLf + " where IdAreaBil =" & Id_Area
            sql = sql + vbCrLf + " and  "
            sql = sql + vbCrLf + " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sql = sql + vbCrLf + "  ) "
        End If

        sql = sql + vbCrLf + ") "
        cn.Execute(sql)

        ' AREA DONOR CASH FUNDS RECEIVED
        sql = "UPDATE ExpStatoDonor" + NomePc + " SET "
        ' FundsReceived is debit minus credit on the mastro 3 accounts. The summed lines are read
        ' from Partitadoppia by name rather than from the table named in NomeContabilità, while
        ' both EXISTS subqueries below still look in NomeContabilità.
        sql = sql + vbCrLf + " FundsReceived  = "
        sql = sql + vbCrLf + " (Select sum (DareBLoco-AvereBLoco) As Impo  "
        sql = sql + vbCrLf + " from Partitadoppia AS P"
        sql = sql + vbCrLf + " INNER JOIN Conti C on C.idconto = P.idconto"
        If IsNt(C_Coord) = False Then sql = sql + vbCrLf + "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        sql = sql + vbCrLf + " WHERE     "
        sql = sql + vbCrLf + " (P.idprogettorendiconto =ExpStatoDonor" + NomePc + ".idprogettorendiconto  )"
        If Escluso Then
            sql = sql + vbCrLf + " and (C.idmastro = 3) and (C.idgruppi like 'C.IV%.2') "
        Else
            sql = sql + vbCrLf + " and (c.idmastro = 3) and (C.idgruppi like 'C.IV%') "
        End If
        sql = sql + vbCrLf + " AND "
        sql = sql + vbCrLf + " (P.DataTransazione BETWEEN "
        sql = sql + vbCrLf + "  " & StringaData(XDataInizio)
        sql = sql + vbCrLf + " AND "
        sql = sql + vbCrLf + " " & StringaData(XDataFine)
        sql = sql + vbCrLf + " )"

        ' A transaction qualifies only if it posts to the F_ContoTransfers account.
        sql = sql + vbCrLf + " and ( EXISTS"
        sql = sql + vbCrLf + " (SELECT  numerotransazione FROM  " + NomeContabilità + " AS B "
        sql = sql + vbCrLf + "          INNER JOIN Conti C on C.idconto = B.idconto"
        sql = sql + vbCrLf + "          WHERE"
        sql = sql + vbCrLf + "          B.NumeroTransazione = P.NumeroTransazione"
        sql = sql + vbCrLf + "          and B.idsede = P.idsede"
        sql = sql + vbCrLf + "          AND  ("
        sql = sql + vbCrLf + "          (B.idconto=" & F_ContoTransfers() & ")"
        sql = sql + vbCrLf + "           )  "
        sql = sql + vbCrLf + "           ))  "

        ' It is then rejected if it also posts to any account that selects lines for CashDonor,
        ' FundsTransferredOtherMissions or FundsTransferredHQ, to the two income accounts, or to
        ' any mastro 4 or mastro 1 account. This keeps those movements out of FundsReceived.
        sql = sql + vbCrLf + " and NOT ( EXISTS"
        sql = sql + vbCrLf + " (SELECT  numerotransazione FROM  " + NomeContabilità + " AS B "
        ' Inside this subquery the alias C is redefined for B's account, so C.idmastro below tests
        ' B's account, not P's.
        sql = sql + vbCrLf + "          INNER JOIN Conti C on C.idconto = B.idconto"
        sql = sql + vbCrLf + "          WHERE"
        sql = sql + vbCrLf + "          B.NumeroTransazione = P.NumeroTransazione"
        sql = sql + vbCrLf + "          and B.idsede = P.idsede"
        sql = sql + vbCrLf + "          AND  ("
        sql = sql + vbCrLf + "          (B.idconto=" & Id_ContoIntroiti() & ")"
        sql = sql + vbCrLf + "          OR ( b.idconto = " & F_AvereIntroitiDonor() & ")"
        sql = sql + vbCrLf + "          OR ( b.idconto = " & F_AvereIntroitiLocoDonor() & ")"
        sql = sql + vbCrLf + "          OR (b.idconto = " & F_ContoInviiTraloco() & ")"
        ' Same optional account as in FundsTransferredOtherMissions, so both statements agree on
        ' which transactions belong there.
        If IsNt(F_ContoPrestitiAProgetti()) = False Then
            sql = sql + vbCrLf + "      OR (b.idconto = " & F_ContoPrestitiAProgetti() & ")"
        End If
        sql = sql + vbCrLf + "          OR (B.idconto=" & F_ContoTransfersDaLoco() & ")"
        sql = sql + vbCrLf + "          OR (B.idconto=" & F_ProgettiCreditiOng() & ")"
        sql = sql + vbCrLf + "          OR (B.idconto=" & F_ProgettiDebiti_V_Ong() & ")"
        sql = sql + vbCrLf + "          OR (C.idmastro=4)"
        sql = sql + vbCrLf + "          OR (C.idmastro=1)"
        sql = sql + vbCrLf + "           )  "
        sql = sql + vbCrLf + "           ))  "
        ' Same sede or coordination conditions as above.
        If IsNt(C_Sede) = False Then
            If IsNt(C_Sede) = False And Escluso Then
                sql = sql + vbCrLf + " and ("
                sql = sql + vbCrLf + " (P.idsedecompetenza= " & C_Sede & " and not p.idsedeamm = 1)"
                sql = sql + vbCrLf + "  Or  ( P.idsedeamm= " & C_Sede & ")"
                sql = sql + vbCrLf + "   )"
            Else
                If IsNt(C_Sede) = False Then
                    sql = sql + vbCrLf + " AND"
                    sql = sql + vbCrLf + " (P.IdSedeCompetenza = " & C_Sede & " OR  P.idsedeamm= " & C_Sede & "   )"
                End If
            End If
        Else
            If IsNt(C_Coord) = False Then
                sql = sql + vbCrLf + " and ("
                sql = sql + vbCrLf + "P.idsedecompetenza= " & C_Coord
                sql = sql + vbCrLf + " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                sql = sql + vbCrLf + "  Or "
                sql = sql + vbCrLf + "P.idsedeamm= " & C_Coord
                sql = sql + vbCrLf + "   )"
            End If
        End If

        If Escluso Then
            sql = sql + vbCrLf + " and (P.Loco=1)"
        End If


        If IsNt(C_Progetto) = False Then
            sql = sql + vbCrLf + " and ("
            sql = sql + vbCrLf + " P.idprogettorendiconto= " & C_Progetto
            sql = sql + vbCrLf + "   )"
        End If

        If IsNt(Id_Area) = False Then
            sql = sql + vbCrLf + " and exists ( Select idprogetto from AreaBilProgetti "
            sql = sql + vbCrLf + " where IdAreaBil =" & Id_Area
            sql = sql + vbCrLf + " and  "
            sql = sql + vbCrLf + " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sql = sql + vbCrLf + "  ) "
        End If

        sql = sql + vbCrLf + ") "


        ' If this statement fails, FundsReceived stays NULL and is set to 0 in the clean-up below.
        cn.Execute(sql)

        ' ============================= Carico Debiti Verso Donor All'apertura
        sql = "UPDATE ExpStatoDonor" + NomePc + " SET "
        ' DebitiDonorAp is the opening balance of the F_AvereIntroitiLocoDonor account: credit
        ' minus debit from Partitadoppia on lines dated exactly XDataInizio, in transactions that
        ' also post to Id_contoApertura.
        sql = sql + vbCrLf + " DebitiDonorAp = "
        sql = sql + vbCrLf + " (Select sum (AvereBLoco-DareBLoco) As Impo  "
        sql = sql + vbCrLf + " from Partitadoppia AS P"
        ' There is no Conti join, because the account is picked by its id directly.
        If IsNt(C_Coord) = False Then sql = sql + vbCrLf + "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        sql = sql + vbCrLf + " WHERE     "
        sql = sql + vbCrLf + " (ExpStatoDonor" + NomePc + ".idprogettorendiconto = P.idprogettorendiconto)"
        sql = sql + vbCrLf + " AND "
        sql = sql + vbCrLf + " (p.idconto = " & F_AvereIntroitiLocoDonor() & ")"
        sql = sql + vbCrLf + " AND "
        sql = sql + vbCrLf + " (P.DataTransazione = "
        sql = sql + vbCrLf + "  " & StringaData(XDataInizio)
        sql = sql + vbCrLf + " )"
        sql = sql + vbCrLf + " and ( EXISTS"
        sql = sql + vbCrLf + " (SELECT  numerotransazione FROM  " + NomeContabilità + " AS B "
        sql = sql + vbCrLf + "  WHERE"
        sql = sql + vbCrLf + " B.NumeroTransazione = p.NumeroTransazione"
        sql = sql + vbCrLf + " and B.idsede = p.idsede"
        sql = sql + vbCrLf + " and ("
        sql = sql + vbCrLf + " b.idconto = " & Id_contoApertura()
        sql = sql + vbCrLf + " )))  "

        ' Same sede or coordination conditions as above.
        If IsNt(C_Sede) = False Then
            If IsNt(C_Sede) = False And Escluso Then
                sql = sql + vbCrLf + " and ("
                sql = sql + vbCrLf + " (P.idsedecompetenza= " & C_Sede & " and not p.idsedeamm = 1)"
                sql = sql + vbCrLf + "  Or  ( P.idsedeamm= " & C_Sede & ")"
                sql = sql + vbCrLf + "   )"
            Else
                If IsNt(C_Sede) = False Then
                    sql = sql + vbCrLf + " AND"
                    sql = sql + vbCrLf + " (P.IdSedeCompetenza = " & C_Sede & " OR  P.idsedeamm= " & C_Sede & "   )"
                End If
            End If
        Else
            If IsNt(C_Coord) = False Then
                sql = sql + vbCrLf + " and ("
                sql = sql + vbCrLf + "P.idsedecompetenza= " & C_Coord
                sql = sql + vbCrLf + " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                sql = sql + vbCrLf + "  Or "
                sql = sql + vbCrLf + "P.idsedeamm= " & C_Coord
                sql = sql + vbCrLf + "   )"
            End If
        End If


        If Escluso Then
            sql = sql + vbCrLf + " and (P.Loco=1)"
        End If


        If IsNt(C_Progetto) = False Then
            sql = sql + vbCrLf + " and ("
            sql = sql + vbCrLf + " P.idprogettorendiconto= " & C_Progetto
            sql = sql + vbCrLf + "   )"
        End If

        If IsNt(Id_Area) = False Then
            sql = sql + vbCrLf + " and exists ( Select idprogetto from AreaBilProgetti "
            sql = sql + vbCrLf + " where IdAreaBil =" & Id_Area
            sql = sql + vbCrLf + " and  "
            sql = sql + vbCrLf + " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sql = sql + vbCrLf + "  ) "
        End If

        sql = sql + vbCrLf + "  ) "

        cn.Execute(sql)

        sql = "UPDATE ExpStatoDonor" + NomePc + " SET "
        ' DebitiDonorChiusura uses the same account and sign as DebitiDonorAp, but over the whole
        ' range, and it leaves out transactions that post to Id_contoChiusuraP.
        sql = sql + vbCrLf + " DebitiDonorChiusura = "
        sql = sql + vbCrLf + " (Select sum (AvereBLoco-DareBLoco) As Impo  "
        sql = sql + vbCrLf + " from partitadoppia AS P"
        If IsNt(C_Coord) = False Then sql = sql + vbCrLf + "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        sql = sql + vbCrLf + " WHERE     "
        sql = sql + vbCrLf + " (ExpStatoDonor" + NomePc + ".idprogettorendiconto = P.idprogettorendiconto)"
        sql = sql + vbCrLf + " AND "
        sql = sql + vbCrLf + " (p.idconto = " & F_AvereIntroitiLocoDonor() & ")"
        sql = sql + vbCrLf + " AND "
        sql = sql + vbCrLf + " (P.DataTransazione BETWEEN "
        sql = sql + vbCrLf + "  " & StringaData(XDataInizio)
        sql = sql + vbCrLf + " AND "
        sql = sql + vbCrLf + " " & StringaData(XDataFine)
        sql = sql + vbCrLf + " )"

        ' NOT EXISTS drops every line of a transaction that touches Id_contoChiusuraP, including
        ' that transaction's line on the summed account.
        sql = sql + vbCrLf + " and  NOT ( EXISTS"
        sql = sql + vbCrLf + " (SELECT  numerotransazione FROM  " + NomeContabilità + " AS B "
        sql = sql + vbCrLf + "  WHERE"
        sql = sql + vbCrLf + " B.NumeroTransazione = p.NumeroTransazione"
        sql = sql + vbCrLf + " and B.idsede = p.idsede"
        sql = sql + vbCrLf + " and ("
        sql = sql + vbCrLf + " b.idconto = " & Id_contoChiusuraP()
        sql = sql + vbCrLf + " )))  "


        ' Same sede or coordination conditions as above.
        If IsNt(C_Sede) = False Then
            If IsNt(C_Sede) = False And Escluso Then
                sql = sql + vbCrLf + " and ("
                sql = sql + vbCrLf + " (P.idsedecompetenza= " & C_Sede & " and not p.idsedeamm = 1)"
                sql = sql + vbCrLf + "  Or  ( P.idsedeamm= " & C_Sede & ")"
                sql = sql + vbCrLf + "   )"
            Else
                If IsNt(C_Sede) = False Then
                    sql = sql + vbCrLf + " AND"
                    sql = sql + vbCrLf + " (P.IdSedeCompetenza = " & C_Sede & " OR  P.idsedeamm= " & C_Sede & "   )"
                End If
            End If
        Else
            If IsNt(C_Coord) = False Then
                sql = sql + vbCrLf + " and ("
                sql = sql + vbCrLf + "P.idsedecompetenza= " & C_Coord
                sql = sql + vbCrLf + " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                sql = sql + vbCrLf + "  Or "
                sql = sql + vbCrLf + "P.idsedeamm= " & C_Coord
                sql = sql + vbCrLf + "   )"
            End If
        End If

        If Escluso Then
            sql = sql + vbCrLf + " and (P.Loco=1)"
        End If


        If IsNt(C_Progetto) = False Then
            sql = sql + vbCrLf + " and ("
            sql = sql + vbCrLf + " P.idprogettorendiconto= " & C_Progetto
            sql = sql + vbCrLf + "   )"
        End If

        If IsNt(Id_Area) = False Then
            sql = sql + vbCrLf + " and exists ( Select idprogetto from AreaBilProgetti "
            sql = sql + vbCrLf + " where IdAreaBil =" & Id_Area
            sql = sql + vbCrLf + " and  "
            sql = sql + vbCrLf + " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sql = sql + vbCrLf + "  ) "
        End If
        ' Only this statement applies the donor filter, matching the project's financer name
        ' through progetti and finanziatore. Replace doubles single quotes so a name containing an
        ' apostrophe stays inside the string literal. Because the comparison is LIKE, any % or _
        ' in C_Donor acts as a wildcard.
        If IsNt(C_Donor) = False Then
            sql = sql + vbCrLf + "  and (EXISTS (SELECT id FROM progetti PR inner join finanziatore F on PR.idFinanziatore = F.idFinanziatore WHERE PR.id = P.idprogettorendiconto and"
            sql = sql + vbCrLf + "        F.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            sql = sql + vbCrLf + "   ))  "
        End If
        sql = sql + vbCrLf + ") "


        ' Rows whose project fails the donor filter get NULL here, which the clean-up then turns
        ' into 0.
        cn.Execute(sql)


        ' The NULL-to-zero updates for ApProventi, ProventiNoRatei and Costs must run before
        ' ChiusuraProventi is computed, because a single NULL operand would make the whole
        ' expression NULL.
        cn.Execute("UPDATE ExpStatoDonor" + NomePc + " SET ApProventi = 0 where ApProventi is null")
        cn.Execute("UPDATE ExpStatoDonor" + NomePc + " SET ProventiNoRatei = 0 where ProventiNoRatei is null")
        cn.Execute("UPDATE ExpStatoDonor" + NomePc + " SET Proventi = 0 where Proventi is null")
        cn.Execute("UPDATE ExpStatoDonor" + NomePc + " SET Costs = 0 where Costs is null")
        ' This update has no WHERE clause, so it overwrites every row. For example, ApProventi
        ' 1,000, ProventiNoRatei 4,000 and Costs 3,500 give ChiusuraProventi 1,500. Proventi plays
        ' no part in it.
        cn.Execute("UPDATE ExpStatoDonor" + NomePc + " SET ChiusuraProventi = ApProventi+ProventiNoRatei-Costs")
        ' No statement above assigns DeferredIncomeCF or GrantIncome, so this update and the
        ' GrantIncome one leave them at 0 on every row. CashDonor is not in this list, so it stays
        ' NULL for projects with no matching lines.
        cn.Execute("UPDATE ExpStatoDonor" + NomePc + " SET DeferredIncomeCF = 0 where DeferredIncomeCF is null")
        cn.Execute("UPDATE ExpStatoDonor" + NomePc + " SET DebitiDonorAp = 0 where DebitiDonorAp is null")
        cn.Execute("UPDATE ExpStatoDonor" + NomePc + " SET DebitiDonorChiusura = 0 where DebitiDonorChiusura is null")
        cn.Execute("UPDATE ExpStatoDonor" + NomePc + " SET FundsReceived = 0 where FundsReceived is null")
        cn.Execute("UPDATE ExpStatoDonor" + NomePc + " SET FundsTransferredOtherMissions = 0 where FundsTransferredOtherMissions is null")
        cn.Execute("UPDATE ExpStatoDonor" + NomePc + " SET FundsTransferredHQ = 0 where FundsTransferredHQ is null")

        cn.Execute("UPDATE ExpStatoDonor" + NomePc + " SET GrantIncome = 0 where GrantIncome is null")

        ' Exit Sub stops normal completion from falling through into the error handler.
        Exit Sub
L0:
        ' Shows the error text, then Resume Next continues with the statement after the failing
        ' one. Later columns are still computed even if an earlier statement failed.
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Class
