' Backs a year-end closing form, covering four jobs: building a project balance as a database
' view, running the balance reports, opening two related forms, and editing one column of a grid.
' StampaBilancioProgettoValutaReport builds one SQL string and runs it on cn. The string is a
' CREATE VIEW of three SELECTs joined by UNION ALL, each taking its FROM clause from a helper
' function or from inline text. Command62_Click checks the date boxes and then chooses one report
' path. The DataGridDiffC handlers share fields: CellEnter and CellBeginEdit store the row
' position, IdTransazione and the old cell value in SalvaValore, and CellEndEdit either writes the
' new value back to NomeTabellaUFC or restores SalvaValore.
Partial Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form

    Public Sub StampaBilancioProgettoValutaReport(DataIni As Date, DataFin As Date, C_Progetto As Double)
        If IsNt(DataIni) = True Then Return
        If IsNt(DataFin) = True Then Return
        If IsNt(C_Progetto) = True Then Return

        On Error Resume Next

        ' The old view is dropped before it is created, because CREATE VIEW fails if the name
        ' already exists. The Resume Next set above means a failed drop, such as on the first run,
        ' passes silently.
        Dim cmd As String = "drop view EstrazioneBilancioProgetto "
        cn.Execute(cmd)

        ' The opening parenthesis is closed only at the end of the third SELECT, so all three
        ' UNION ALL branches form one view body.
        cmd = "Create view EstrazioneBilancioProgetto as ("

        cmd += vbCrLf & " SELECT "
        cmd += vbCrLf & "P.IsoValuta , "
        ' Inizio and Fine are embedded as quoted text through VB's implicit Date-to-String
        ' conversion, so their format follows the current culture. Every row of all three branches
        ' carries the same pair.
        cmd += vbCrLf & "'" & DataIni & "' as Inizio , "
        cmd += vbCrLf & "'" & DataFin & "' as Fine , "
        cmd += vbCrLf & " AreaBilProgetti.IdAreaBil, "
        cmd += vbCrLf & " OrdineBilancio.Ordine, "
        cmd += vbCrLf & " OrdineBilancio.IDMacro, "
        cmd += vbCrLf & " gruppicoge.IdGruppi, "
        cmd += vbCrLf & " OrdineBilancio.Natura, "
        cmd += vbCrLf & " gruppicoge.Gruppi, "
        cmd += vbCrLf & " gruppicoge.Sottogruppi, "
        cmd += vbCrLf & " gruppicoge.category,  "
        cmd += vbCrLf & " gruppicoge.Number, "
        cmd += vbCrLf & " conti.Contoreport, "
        cmd += vbCrLf & " conti.NomeConto AS Dettagli, "
        ' Saldo is debit minus credit summed per group and cast to two decimals. For example, rows
        ' (100, 0) and (50, 40.25) in one group give 150 - 40.25 = 109.75.
        cmd += vbCrLf & " cast(Sum((DareRendiconto-AvereRendiconto)) AS decimal(18, 2)) As Saldo, "
        cmd += " P.idprogettorendiconto "
        cmd += vbCrLf & ", GruppiCogeRiclCee.conto"

        ' Takes the FROM clause from F_AreaBilProg, so this branch reads IdAreaBil from
        ' AreaBilProgetti, keyed by project.
        cmd += vbCrLf & F_AreaBilProg()

        ' This INNER JOIN drops any group that has no GruppiCogeRiclCee row. The second branch
        ' uses a LEFT JOIN instead and keeps such groups with a NULL conto.
        cmd += vbCrLf & "        INNER JOIN GruppiCogeRiclCee ON gruppicoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge AND"
        cmd += vbCrLf & "                             GruppiCoge.IdGruppi = GruppiCogeRiclCee.IdCodice"

        cmd += vbCrLf & " WHERE "
        ' The first two branches take mastro 1 or 4, and the third takes 2, 3 and anything above
        ' 4. Each positive mastro value therefore goes to exactly one side.
        cmd += vbCrLf & " (conti.idmastro = 1 or  conti.idmastro = 4 ) and  "
        ' Projects above 10000001 are handled here and project 10000001 itself in the second
        ' branch. Projects below 10000001 get no mastro 1 or 4 rows.
        cmd += vbCrLf & "( P.idprogetto > 10000001) and "
        ' In this branch and the next, the range comes from the DataInizio and DataFine text
        ' boxes. DataIni and DataFin only fill the Inizio and Fine columns here.
        cmd += vbCrLf & " ( P.DataTransazione BETWEEN " & StringaData(CDate(DataInizio.Text))
        cmd += vbCrLf & " AND " & StringaData(CDate(DataFine.Text))

        cmd += vbCrLf & " )"


        ' Excludes any posting whose account AreaBilOng maps to area 4 or 5, whatever its project.
        cmd += vbCrLf & " and not ( EXISTS"
        cmd += vbCrLf & " (SELECT  idconto FROM  AreaBilOng ABO "
        cmd += vbCrLf & "  WHERE"
        cmd += vbCrLf & " ABO.idconto =  P.IdConto"
        cmd += vbCrLf & " and (ABO.idAreaBil = 4 or ABO.idAreaBil = 5)"
        cmd += vbCrLf & " ))  "


        ' With Check3 checked, a posting is kept only if its transaction, matched on both
        ' NumeroTransazione and idsede, also has a row on the opening account.
        If Check3.CheckState = 1 Then  'Solo Apertura
            cmd += vbCrLf & " and ( EXISTS"

            cmd += vbCrLf & " (SELECT  numerotransazione FROM   " & NomeContabilità & " AS B "
            cmd += vbCrLf & "  WHERE"
            cmd += vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            cmd += vbCrLf & " and B.idsede =  P.idsede"
            cmd += vbCrLf & " and ("
            cmd += vbCrLf & " b.idconto = " & Id_contoApertura()
            cmd += vbCrLf & " )))  "
        Else
            ' Otherwise the balance leaves out every transaction that also posts to either closing
            ' account. The same two alternatives are repeated in each branch.
            cmd += vbCrLf & " and (NOT EXISTS"

            cmd += vbCrLf & " (SELECT  numerotransazione FROM   " & NomeContabilità & " AS B "
            cmd += vbCrLf & "  WHERE"
            cmd += vbCrLf & " (B.NumeroTransazione =  P.NumeroTransazione"
            cmd += vbCrLf & " and B.idsede =  P.idsede"
            cmd += vbCrLf & " ) and ("
            cmd += vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            cmd += vbCrLf & " or"
            cmd += vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            cmd += vbCrLf & " )))  "
        End If
        cmd += vbCrLf & " GROUP BY "
        cmd += vbCrLf & " AreaBilProgetti.IdAreaBil, "
        cmd += vbCrLf & "P.IsoValuta , "
        cmd += vbCrLf & " OrdineBilancio.Ordine, "
        cmd += vbCrLf & " OrdineBilancio.IDMacro, "
        cmd += vbCrLf & " gruppicoge.IdGruppi, "
        cmd += vbCrLf & " OrdineBilancio.Natura, "
        cmd += vbCrLf & " gruppicoge.Gruppi, "
        cmd += vbCrLf & " gruppicoge.Sottogruppi, "
        cmd += vbCrLf & " gruppicoge.category,  "
        cmd += vbCrLf & " gruppicoge.Number, "
        cmd += vbCrLf & " conti.Contoreport, "
        cmd += vbCrLf & " conti.NomeConto, "
        cmd += " P.idprogettorendiconto "
        cmd += vbCrLf & ", GruppiCogeRiclCee.conto"
        ' idprogettorendiconto is a GROUP BY column, so this HAVING filters whole groups exactly
        ' as a WHERE on the project would. C_Progetto is concatenated as the text form of a
        ' Double.
        cmd += vbCrLf & " HAVING ((( P.idprogettorendiconto)=" & C_Progetto & "))"

        ' UNION ALL, not UNION, so two rows that match in every column, Saldo included, both
        ' stay in the view.
        cmd += vbCrLf & " UNION ALL " ' inizio progetto 1 avanzi
        ' Second branch: project 10000001, with the balance area taken from AreaBilOng per account
        ' rather than per project.
        cmd += vbCrLf & " SELECT "
        cmd += vbCrLf & "P.IsoValuta , "
        cmd += vbCrLf & "'" & DataIni & "' as Inizio , "
        cmd += vbCrLf & "'" & DataFin & "' as Fine , "
        cmd += vbCrLf & " AreaBilOng.IdAreaBil, "
        cmd += vbCrLf & " OrdineBilancio.Ordine, "
        cmd += vbCrLf & " OrdineBilancio.IDMacro, "
        cmd += vbCrLf & " gruppicoge.IdGruppi, "
        cmd += vbCrLf & " OrdineBilancio.Natura, "
        cmd += vbCrLf & " gruppicoge.Gruppi, "
        cmd += vbCrLf & " gruppicoge.Sottogruppi, "
        cmd += vbCrLf & " gruppicoge.category,  "
        cmd += vbCrLf & " gruppicoge.Number, "
        cmd += vbCrLf & " conti.Contoreport, "
        cmd += vbCrLf & " conti.NomeConto AS Dettagli, "
        cmd += vbCrLf & " cast(Sum((DareRendiconto-AvereRendiconto)) AS decimal(18, 2)) As Saldo, "
        cmd += " P.idprogettorendiconto "
        cmd += vbCrLf & ", GruppiCogeRiclCee.conto"

        cmd += vbCrLf & F_AreaBilONG()

        ' A LEFT JOIN keeps groups without a reclassification row. For those groups
        ' GruppiCogeRiclCee.conto is NULL in the view.
        cmd += vbCrLf & "        LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        cmd += vbCrLf & "        GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"

        cmd += vbCrLf & " WHERE "
        cmd += vbCrLf & " ( "

        cmd += vbCrLf & " ((conti.idmastro = 1 or conti.idmastro = 4) and  "
        cmd += vbCrLf & " ( P.idprogetto = 10000001) ) "

        cmd += vbCrLf & " ) and  "

        cmd += vbCrLf & " ( P.DataTransazione BETWEEN " & StringaData(CDate(DataInizio.Text))
        cmd += vbCrLf & " AND " & StringaData(CDate(DataFine.Text))

        cmd += vbCrLf & " )"

        If Check3.CheckState = 1 Then  'Solo Apertura
            cmd += vbCrLf & " and ( EXISTS"

            cmd += vbCrLf & " (SELECT  numerotransazione FROM   " & NomeContabilità & " AS B "
            cmd += vbCrLf & "  WHERE"
            cmd += vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            cmd += vbCrLf & " and B.idsede =  P.idsede"
            cmd += vbCrLf & " and ("
            cmd += vbCrLf & " b.idconto = " & Id_contoApertura()
            cmd += vbCrLf & " )))  "
        Else
            cmd += vbCrLf & " and (NOT EXISTS"

            cmd += vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            cmd += vbCrLf & "  WHERE"
            cmd += vbCrLf & " (B.NumeroTransazione =  P.NumeroTransazione"
            cmd += vbCrLf & " and B.idsede =  P.idsede"
            cmd += vbCrLf & " ) and ("
            cmd += vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            cmd += vbCrLf & " or"
            cmd += vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            cmd += vbCrLf & " )))  "
        End If

        cmd += vbCrLf & " GROUP BY "
        cmd += vbCrLf & "P.IsoValuta , "
        cmd += vbCrLf & " AreaBilOng.IdAreaBil, "
        cmd += vbCrLf & " OrdineBilancio.Ordine, "
        cmd += vbCrLf & " OrdineBilancio.IDMacro, "
        cmd += vbCrLf & " gruppicoge.IdGruppi, "
        cmd += vbCrLf & " OrdineBilancio.Natura, "
        cmd += vbCrLf & " gruppicoge.Gruppi, "
        cmd += vbCrLf & " gruppicoge.Sottogruppi, "
        cmd += vbCrLf & " gruppicoge.category,  "
        cmd += vbCrLf & " gruppicoge.Number, "
        cmd += vbCrLf & " conti.Contoreport, "
        cmd += vbCrLf & " conti.NomeConto, "
        cmd += " P.idprogettorendiconto "
        cmd += vbCrLf & ", GruppiCogeRiclCee.conto"
        cmd += vbCrLf & " HAVING ((( P.idprogettorendiconto)=" & C_Progetto & "))"

        cmd += vbCrLf & " UNION ALL"
        cmd += vbCrLf & " SELECT "

        cmd += vbCrLf & "P.IsoValuta , "
        cmd += vbCrLf & "'" & DataIni & "' as Inizio , "
        cmd += vbCrLf & "'" & DataFin & "' as Fine , "
        cmd += vbCrLf & " AreeBilanci.IdAreaBil, "
        cmd += vbCrLf & " OrdineBilancio.Ordine, "
        cmd += vbCrLf & " OrdineBilancio.IDMacro, "
        cmd += vbCrLf & " gruppicoge.IdGruppi, "
        cmd += vbCrLf & " OrdineBilancio.Natura, "
        cmd += vbCrLf & " gruppicoge.Gruppi, "
        cmd += vbCrLf & " gruppicoge.Sottogruppi, "
        cmd += vbCrLf & " gruppicoge.category,  "
        cmd += vbCrLf & " gruppicoge.Number, "
        cmd += vbCrLf & " conti.Contoreport, "
        cmd += vbCrLf & " conti.NomeConto AS Dettagli, "
        cmd += vbCrLf & " cast(Sum((DareRendiconto-AvereRendiconto)) AS decimal(18, 2)) As Saldo, "
        cmd += vbCrLf & " P.idprogettorendiconto"
        cmd += vbCrLf & ", GruppiCogeRiclCee.conto"

        ' The third branch writes out the same joins as F_AreaBilONG and then adds an INNER JOIN
        ' to GruppiCogeRiclCee. Accounts missing from AreaBilOng still appear, with a NULL
        ' IdAreaBil.
        cmd += vbCrLf & " FROM "
        cmd += vbCrLf & "        conti INNER JOIN"
        cmd += vbCrLf & "        OrdineBilancio INNER JOIN"
        cmd += vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        cmd += vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        cmd += vbCrLf & "        INNER JOIN " & NomeContabilità & " P ON conti.IdConto = P.IDConto "
        cmd += vbCrLf & "        LEFT JOIN  AreaBilOng "
        cmd += vbCrLf & "        LEFT JOIN  AreeBilanci ON AreaBilOng.IdAreaBil = AreeBilanci.IdAreaBil "
        cmd += vbCrLf & "           ON P.IDConto = AreaBilOng.IdConto"
        cmd += vbCrLf & "           INNER JOIN GruppiCogeRiclCee ON gruppicoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge AND"
        cmd += vbCrLf & "                             GruppiCoge.IdGruppi = GruppiCogeRiclCee.IdCodice"
        cmd += vbCrLf & " WHERE "

        ' Covers the mastri left out by the first two branches, for every project, with the
        ' project filtered below.
        cmd += vbCrLf & " (conti.idmastro = 2 or conti.idmastro = 3 or conti.idmastro > 4) and  "

        cmd += vbCrLf & " (P.DataTransazione BETWEEN "
        ' Compares only the years. If DataIni's year is earlier than the year of
        ' F_DataEsercizio(), the range starts at DataIni. Otherwise, even when DataIni falls later
        ' in the same year, it starts at F_DataEsercizio().
        If Year(DataIni) < Year(F_DataEsercizio()) Then
            cmd += StringaData(DataIni)
        Else
            cmd += StringaData(F_DataEsercizio())
        End If
        ' Unlike the first two branches, the end date here is the DataFin parameter.
        cmd += vbCrLf & " AND " & StringaData(DataFin)
        cmd += vbCrLf & " )"

        If Check3.CheckState = 1 Then  'Solo Apertura
            cmd += vbCrLf & " and ( EXISTS"

            cmd += vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            cmd += vbCrLf & "  WHERE"
            cmd += vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            cmd += vbCrLf & " and B.idsede = P.idsede"
            cmd += vbCrLf & " and ("
            cmd += vbCrLf & " b.idconto = " & Id_contoApertura()
            cmd += vbCrLf & " )))  "
        Else
            cmd += vbCrLf & " and (NOT EXISTS"

            cmd += vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            cmd += vbCrLf & "  WHERE"
            cmd += vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
            cmd += vbCrLf & " and B.idsede = P.idsede"
            cmd += vbCrLf & " ) and ("
            cmd += vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            cmd += vbCrLf & " or"
            cmd += vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            cmd += vbCrLf & " )))  "

        End If

        If IsNt(C_Progetto) = False Then
            cmd += vbCrLf & " and ("
            cmd += vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            cmd += vbCrLf & "   )"
        End If

        cmd += vbCrLf & " GROUP BY "
        cmd += vbCrLf & "P.IsoValuta , "
        cmd += vbCrLf & " OrdineBilancio.Ordine, "
        cmd += vbCrLf & " OrdineBilancio.IDMacro, "
        cmd += vbCrLf & " gruppicoge.IdGruppi, "
        cmd += vbCrLf & " AreeBilanci.IdAreaBil, "
        cmd += vbCrLf & " OrdineBilancio.Natura, "
        cmd += vbCrLf & " gruppicoge.Gruppi, "
        cmd += vbCrLf & " gruppicoge.Sottogruppi, "
        cmd += vbCrLf & " gruppicoge.category,  "
        cmd += vbCrLf & " gruppicoge.Number, "
        cmd += vbCrLf & " conti.Contoreport, "
        cmd += vbCrLf & " conti.NomeConto, "
        cmd += vbCrLf & " P.idprogettorendiconto"
        cmd += vbCrLf & ", GruppiCogeRiclCee.conto"

        ' Closes the third SELECT and then the parenthesis opened after "as".
        cmd += vbCrLf & " HAVING (((P.idprogettorendiconto)=" & C_Progetto & "))"
        cmd += vbCrLf & " )"

        ' A failed CREATE VIEW is reported and ends the routine. After it any error resumes at
        ' the following line.
        Err.Clear()

        cn.Execute(cmd)
        If Err.Number <> 0 Then
            MsgBox(Err.Description)
            Exit Sub
        End If
        On Error GoTo lblerr

        ' RefreshLinks is reached only when the CREATE VIEW succeeded.
        RefreshLinks()
        Exit Sub
lblerr:
        Resume Next

    End Sub
    ''' <summary>
    ''' Returns the FROM clause used by the second branch. The nested syntax pairs OrdineBilancio
    ''' with gruppicoge first, then joins that pair to conti. Likewise AreaBilOng is left-joined to
    ''' AreeBilanci and then to P by account. The first fragments have no line breaks, so the
    ''' leading spaces in each fragment are what keep the SQL keywords apart.
    ''' </summary>
    Private Function F_AreaBilONG() As String
        Dim cmd As String = " FROM "
        cmd += "        conti INNER JOIN"
        cmd += "        OrdineBilancio INNER JOIN"
        cmd += "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        cmd += "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        cmd += "        INNER JOIN " & NomeContabilità & " P ON conti.IdConto = P.IDConto "
        cmd += vbCrLf & "        LEFT JOIN  AreaBilOng "
        cmd += vbCrLf & "        LEFT JOIN AreeBilanci ON AreaBilOng.IdAreaBil = AreeBilanci.IdAreaBil "
        cmd += vbCrLf & "           ON P.IDConto = AreaBilOng.IdConto"

        Return cmd
    End Function
    ''' <summary>
    ''' Returns the FROM clause of the first branch. Here the balance area comes from
    ''' AreaBilProgetti keyed by P.idprogettorendiconto, and progetti and AreeBilanci are both
    ''' left-joined, so missing matches become NULLs rather than dropped rows.
    ''' </summary>
    Private Function F_AreaBilProg() As String
        Dim cmd As String = vbCrLf & " FROM "
        cmd += vbCrLf & "        conti INNER JOIN"
        cmd += vbCrLf & vbCrLf & "        OrdineBilancio INNER JOIN"
        cmd += vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        cmd += vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        cmd += vbCrLf & "        INNER JOIN " & NomeContabilità & " P ON conti.IdConto = P.IDConto "
        cmd += vbCrLf & "        LEFT JOIN progetti ON progetti.id =  P.IDprogettorendiconto  "
        cmd += vbCrLf & "        LEFT JOIN  AreaBilProgetti "
        cmd += vbCrLf & "        ON P.idprogettorendiconto = AreaBilProgetti.Idprogetto"
        cmd += vbCrLf & "        LEFT JOIN  AreeBilanci ON AreaBilProgetti.IdAreaBil = AreeBilanci.IdAreaBil "


        Return cmd
    End Function

    ''' <summary>
    ''' Same joins as F_AreaBilONG, except the journal P is LEFT OUTER joined. Accounts with no
    ''' postings therefore still yield a row, with NULL journal columns.
    ''' </summary>
    Private Function F_AreaBilPatr() As String
        Dim cmd As String = vbCrLf & " FROM "
        cmd += vbCrLf & "        conti INNER JOIN"
        cmd += vbCrLf & "        OrdineBilancio INNER JOIN"
        cmd += vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        cmd += vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        cmd += vbCrLf & "        LEFT OUTER JOIN " & NomeContabilità & " P ON conti.IdConto = P.IDConto "
        cmd += vbCrLf & "        LEFT JOIN  AreaBilOng "
        cmd += vbCrLf & "        LEFT JOIN AreeBilanci ON AreaBilOng.IdAreaBil = AreeBilanci.IdAreaBil "
        cmd += vbCrLf & "           ON P.IDConto = AreaBilOng.IdConto"

        Return cmd
    End Function

    ''' <summary>
    ''' Builds and prints the balance chosen by the current selection: project first, then sede,
    ''' then the overall balance.
    ''' </summary>
    Private Sub Command62_Click(sender As System.Object, e As System.EventArgs) Handles Command62.Click

        If IsNt(DataInizio.Text) = True Or
            IsNt(DataFine.Text) = True Then
            MsgBox(S_NonCompleto())
            DataInizio.Focus()
            Exit Sub
        End If

        If IsNt(DataInizio.Text) = True Or
          IsNt(DataFine.Text) = True Then
            MsgBox(S_NonCompleto())
            DataInizio.Focus()
            Exit Sub
        End If

        ' An unparseable date only moves focus to the bad box, with no message.
        If IsDate(DataInizio.Text) = False Then
            DataInizio.Focus()
            Exit Sub
        End If

        If IsDate(DataFine.Text) = False Then
            DataFine.Focus()

            Exit Sub
        End If

        ' The wait cursor is reset only at the end of the routine.
        Cursor = Cursors.WaitCursor

        ' With a project selected, the project balance is built in euro. A set Id_Area is tested
        ' first and chooses BilancioPr even when C_Sede is also set. Only a sede alone chooses
        ' BilancioPrHq.
        If IsNt(C_Progetto) = False Then

            StampaBilancioProgettoValuta(DataInizio.Text,
                                 DataFine.Text, C_Progetto, "Euro", True)
            If IsNt(Id_Area) = False Then
                AccessReport(Percorso_db, "BilancioPr", 2)
            ElseIf IsNt(C_Sede) = False Then
                AccessReport(Percorso_db, "BilancioPrHq", 2)
            Else
                AccessReport(Percorso_db, "BilancioPr", 2)
            End If

        Else

            ' With no project but a sede, the sede balance is built in euro and printed as
            ' BilancioHqVal.
            If IsNt(C_Sede) = False Then
                StampaBilancioBisValuta(DataInizio.Text,
                                  DataFine.Text, C_Sede, "Euro", True)
                AccessReport(Percorso_db, "BilancioHqVal", 2)

            Else

                ' With neither a project nor a sede, the balance table is rebuilt and filled.
                ' Check3 is passed as a Boolean meaning checked or indeterminate, and the links
                ' are refreshed before BilancioVal is opened.
                CreaTabellaBilanci()

                CaricaValoriBilanci("Euro", DataInizio.Text, DataFine.Text,
                                     True, Check3.CheckState <> 0,
                                   False, 0, C_Progetto, C_Sede, 0, 0, True)

                RefreshLinks()
                AccessReport(Percorso_db, "BilancioVal", 2)

            End If

        End If

        Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Opens SitgenCaDC only when Id_SedeGlobale is 1 or less and AB_Inserisci is True, then hides
    ''' this form rather than closing it.
    ''' </summary>
    Private Sub Button38_Click(sender As System.Object, e As System.EventArgs) Handles Button38.Click
        If Id_SedeGlobale > 1 Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If
        If AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If

        LoadForm("SitgenCaDC", 1)
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Same permission checks as Button38_Click, but opens ContiSpesoItalia.
    ''' </summary>
    Private Sub Button37_Click(sender As System.Object, e As System.EventArgs) Handles Button37.Click
        If Id_SedeGlobale > 1 Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If
        If AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If

        LoadForm("ContiSpesoItalia", 1)

        Me.Hide()
    End Sub

    ''' <summary>
    ''' Before an edit, stores the scroll position, the row index, the row's IdTransazione and the
    ''' cell's current value. CellEndEdit uses SalvaValore to undo a rejected edit.
    ''' </summary>
    Private Sub DataGridDiffC_CellBeginEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles DataGridDiffC.CellBeginEdit
        PosStartDCPO1 = DataGridDiffC.FirstDisplayedScrollingRowIndex
        PosDgvDCPO1 = 0
        PosDgvDCPO1 = DataGridDiffC.CurrentRow.Index
        N_RigaGDC = DataGridDiffC.Rows(DataGridDiffC.CurrentRow.Index).Cells("IdTransazione").Value
        Dim MFieldName As String = DataGridDiffC.Columns(e.ColumnIndex).Name
        On Error Resume Next
        ' Errors are ignored from here on, so an unreadable value leaves SalvaValore as it was set
        ' in CellEnter.
        SalvaValore = DataGridDiffC.Rows(PosDgvDCPO1).Cells(MFieldName).Value

    End Sub

    ''' <summary>
    ''' Persists edits to the SaldoGiroconto column only. Every other column gets its old value put
    ''' back, so edits to them are undone on screen.
    ''' </summary>
    Private Sub DataGridDiffC_CellEndEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridDiffC.CellEndEdit

        If DataGridDiffC Is Nothing Then Exit Sub
        If IsNt(DataGridDiffC.Rows.Count) = True Then Exit Sub

        PosStartDCPO1 = DataGridDiffC.FirstDisplayedScrollingRowIndex
        PosDgvDCPO1 = DataGridDiffC.CurrentRow.Index

        ' A row with no IdTransazione has no record to update, so the typed value is left on
        ' screen unsaved.
        If IsNt(DataGridDiffC.Rows(PosDgvDCPO1).Cells("IdTransazione").Value) = True Then Exit Sub

        N_RigaGDC = DataGridDiffC.Rows(PosDgvDCPO1).Cells("IdTransazione").Value

        Dim MFieldName As String = DataGridDiffC.Columns(e.ColumnIndex).Name

        On Error Resume Next
        Dim ValoreDaSalvare As String = DataGridDiffC.Rows(PosDgvDCPO1).Cells(MFieldName).Value
        ' Dots become commas before the numeric check. Under a culture with a comma decimal
        ' separator, "12.5" becomes "12,5" and then the Double 12.5.
        ValoreDaSalvare = Replace(ValoreDaSalvare, ".", ",")

        On Error GoTo lblerr

        If MFieldName <> "SaldoGiroconto" Then
            DataGridDiffC.Rows(PosDgvDCPO1).Cells(MFieldName).Value = SalvaValore
            SalvaValore = ""


            Exit Sub
        End If

        ' Non-numeric text, including an empty cell, is rejected and the previous value is
        ' restored.
        If IsNumeric(ValoreDaSalvare) = True Then
            ValoreDaSalvare = Replace(ValoreDaSalvare, ".", ",")
        Else
            DataGridDiffC.Rows(PosDgvDCPO1).Cells(MFieldName).Value = SalvaValore
            SalvaValore = ""
            Exit Sub
        End If

        Dim valore As Double = ValoreDaSalvare

        With rrcd1

            ' This opens a single-column recordset for the edited row, keyed by IdTransazione,
            ' with ADODB keyset cursor (1) and pessimistic lock (2). If no row matches, Fields(0)
            ' fails and the edit is reverted.
            sql = "Select  " & MFieldName & " from " & NomeTabellaUFC
            sql += vbCrLf & " where  IdTransazione=" & N_RigaGDC

            On Error Resume Next
            Err.Clear()
            .Open(sql, cn, 1, 2)

            ' The new value is written and updated in one step. Any error, from the Open, the
            ' Fields(0) access or the Update, cancels, closes the recordset and restores the cell.
            .Fields(0).Value = valore
            .Update()
            If Err.Number <> 0 Then
                MsgBox(Err.Description)
                .CancelUpdate()
                If .State <> 0 Then .Close()
                DataGridDiffC.Rows(PosDgvDCPO1).Cells(MFieldName).Value = SalvaValore
                SalvaValore = ""
                Exit Sub
            End If
            .Close()
            On Error GoTo lblerr

        End With
        ' After a successful save the grid is re-sized and its totals are recalculated. The
        ' position fields are then read again from the grid.
        RidimensionaDataGridDiffC()
        CalcolaTotaliGDC()


        PosStartDCPO1 = DataGridDiffC.FirstDisplayedScrollingRowIndex
        PosDgvDCPO1 = 0
        PosDgvDCPO1 = DataGridDiffC.CurrentRow.Index
        Exit Sub
lblerr:
        Resume Next
    End Sub

    ''' <summary>
    ''' On entering a cell, stores the row position, IdTransazione and IdProgetto. SalvaValore is
    ''' reset to "" and then takes the cell's value unless that value is DBNull.
    ''' </summary>
    Private Sub DataGridDiffC_CellEnter(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridDiffC.CellEnter

        If DataGridDiffC Is Nothing Then Exit Sub
        If IsNt(DataGridDiffC.Rows.Count) = True Then Exit Sub

        PosStartDCPO1 = DataGridDiffC.FirstDisplayedScrollingRowIndex
        PosDgvDCPO1 = 0
        PosDgvDCPO1 = DataGridDiffC.CurrentRow.Index
        N_RigaGDC = DataGridDiffC.Rows(DataGridDiffC.CurrentRow.Index).Cells("IdTransazione").Value
        Id_Progetto = DataGridDiffC.Rows(DataGridDiffC.CurrentRow.Index).Cells("IdProgetto").Value
        Dim MFieldName As String = DataGridDiffC.Columns(e.ColumnIndex).Name
        SalvaValore = ""
        If IsDBNull(DataGridDiffC.Rows(PosDgvDCPO1).Cells(MFieldName).Value) = False Then
            SalvaValore = DataGridDiffC.Rows(PosDgvDCPO1).Cells(MFieldName).Value
        End If
    End Sub
End Class
