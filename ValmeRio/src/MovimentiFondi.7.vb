' Builds and runs a grouped SQL query over the ledger source named by NomeContabilità, then shows
' the rows in DataGridCBL3. Each row totals the local, euro and report amounts for one combination
' of project, account, currency and administrative sede. The WHERE text is assembled from form
' controls. Checked account categories form an Or group after PosL, and project, sede, currency,
' closing-entry, date, amount and text filters are appended with and. An optional UNION adds Oneri
' Progetto totals, and it resets PosL and the flag so its own WHERE is judged separately. Results
' go into Elenco3 over the shared connection cs, and totals are recomputed.
Imports System.data.Oledb
Imports System.Drawing.Printing
Imports System.ComponentModel

Partial Class MovimentiFondi
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Relies on members declared outside it, such as sql, PosL, SVal, cs and the C_ filter values.
    ''' It overwrites sql, Elenco3 and Command03 on each call.
    ''' </summary>
    Private Sub RidimensionaCBLGroupS()
        'CREA INTERROGAZIONE PER CONTO
        On Error Resume Next
        ' Errors raised before the formatting section jump to L0. L0 closes cs if it exists and
        ' shows Err.Description.
        On Error GoTo L0
        ' The nine columns come in this order: project, report code, account name, currency, local
        ' amount, euro amount, rate, report amount and administrative sede city. The formatting
        ' after binding addresses them by these positions.
        sql = "SELECT "
        sql = sql & vbCrLf & " Progetti.TitoloBreve as Progetto,"
        sql = sql & vbCrLf & " C.contoreport,"
        sql = sql & vbCrLf & " C.Nomeconto,"
        sql = sql & vbCrLf & " V.Descrizione,"
        sql = sql & vbCrLf & " Sum(P.ImportoDepositi-P.ImportoPrelievi) as Valuta,"
        sql = sql & vbCrLf & " sum(P.EuroDepositi-P.EuroPrelievi) as Euro,"
        ' For a group with 500 in local currency and 400 in euro, the rate is 1.25. A zero euro
        ' sum yields 1 instead of dividing.
        sql = sql & vbCrLf & " case when"
        sql = sql & vbCrLf & " sum( P.EuroDepositi- P.EuroPrelievi) =0 then"
        sql = sql & vbCrLf & " 1 else"
        sql = sql & vbCrLf & " sum(P.ImportoDepositi-P.ImportoPrelievi)/ sum( P.EuroDepositi- P.EuroPrelievi)"
        sql = sql & vbCrLf & " end as tasso,"
        sql = sql & vbCrLf & " sum(P.DareRendiconto-P.AvereRendiconto) as Report,"
        sql = sql & vbCrLf & " EEE.Città"
        sql = sql & vbCrLf & " FROM " & NomeContabilità & "  AS P"
        sql = sql & vbCrLf & " LEFT JOIN Valute AS V ON P.IdValuta = V.Id"
        sql = sql & vbCrLf & " LEFT JOIN Progetti  ON P.idprogettorendiconto = Progetti.ID"
        ' The account join is inner, so rows without a matching conti entry are dropped. The other
        ' joins are outer and leave nulls.
        sql = sql & vbCrLf & " INNER JOIN  conti C ON P.IDConto = C.IdConto"
        sql = sql & vbCrLf & " LEFT JOIN ElencoSedi AS EEE ON P.IdSedeAmm = EEE.IdSede "

        ' PosL is the length of the SELECT and FROM text, so InStr(PosL, sql, ...) scans only the
        ' filter text and ignores the parentheses inside the aggregates.
        PosL = Len(sql)

        sql = sql & vbCrLf & " WHERE "
        ' Starts at 0 and becomes -1 as soon as a marker is found after PosL. Case -1 then joins
        ' with Or or and, while Case Else opens a group or starts a WHERE. It is reset only before
        ' the UNION part.
        Dim ricorrenze As Double
        Dim DataCorrente As Date
        ' CaricaCBLFiltri runs with PosL for indices 0 through 44 in turn; any text it leaves
        ' after PosL is what the InStr checks below test.
        If CheckCBL70.CheckState <> CheckState.Checked Then
            For i = 0 To 44
                CaricaCBLFiltri(PosL, i)
            Next i
            ' If a P.IDConto condition, a parenthesis or Or already follows PosL, the activity
            ' group is joined with Or. Otherwise it opens the outer parenthesis that is closed
            ' after the End If below.
            If CheckCBL69.CheckState = CheckState.Checked Then
                If InStr(PosL, sql, "P.IDConto =", CompareMethod.Text) > 0 Then
                    ricorrenze = -1
                End If

                If InStr(PosL, sql, "P.IDConto =", CompareMethod.Text) > 0 Then
                    ricorrenze = -1
                End If
                If InStr(PosL, sql, "(", CompareMethod.Text) > 0 Then
                    ricorrenze = -1
                End If
                If InStr(PosL, sql, "Or", CompareMethod.Text) > 0 Then
                    ricorrenze = -1
                End If
                Select Case ricorrenze
                    Case -1
                        sql = sql & vbCrLf & " Or"
                    Case Else
                        sql = sql & vbCrLf & " ("
                End Select
                sql = sql & vbCrLf & "  ("
                sql = sql & vbCrLf & " idmastro = 1"
                sql = sql & vbCrLf & ")"
            End If
            If CheckCBL76.CheckState = CheckState.Checked Then
                If InStr(PosL, sql, "(", CompareMethod.Text) > 0 Then
                    ricorrenze = -1
                End If

                If InStr(PosL, sql, "P.IDConto =", CompareMethod.Text) > 0 Then
                    ricorrenze = -1
                End If

                If InStr(PosL, sql, "(", CompareMethod.Text) > 0 Then
                    ricorrenze = -1
                End If
                If InStr(PosL, sql, "Or", CompareMethod.Text) > 0 Then
                    ricorrenze = -1
                End If
                Select Case ricorrenze
                    Case -1
                        sql = sql & vbCrLf & " Or"
                    Case Else
                        sql = sql & vbCrLf & " ("
                End Select
                sql = sql & vbCrLf & "  ("
                ' Bank funds are mastro 3 accounts whose group code starts with C.IV.2 or C.IV.3.
                sql = sql & vbCrLf & " (C.idgruppi like 'C.IV.2%' or C.idgruppi like 'C.IV.3%') and idmastro = 3 "

                sql = sql & vbCrLf & ")"
            End If
            If CheckCBL75.CheckState = CheckState.Checked Then
                If InStr(PosL, sql, "(", CompareMethod.Text) > 0 Then
                    ricorrenze = -1
                End If

                If InStr(PosL, sql, "P.IDConto =", CompareMethod.Text) > 0 Then
                    ricorrenze = -1
                End If

                If InStr(PosL, sql, "(", CompareMethod.Text) > 0 Then
                    ricorrenze = -1
                End If
                If InStr(PosL, sql, "Or", CompareMethod.Text) > 0 Then
                    ricorrenze = -1
                End If
                Select Case ricorrenze
                    Case -1
                        sql = sql & vbCrLf & " Or"
                    Case Else
                        sql = sql & vbCrLf & " ("
                End Select
                sql = sql & vbCrLf & " ("
                ' Cash funds use the C.IV.1 prefix, so they never overlap the bank set.
                sql = sql & vbCrLf & " (C.idgruppi like 'C.IV.1%'  and idmastro = 3) "
                sql = sql & vbCrLf & ")"
            End If
            If CheckCBL74.CheckState = CheckState.Checked Then
                If InStr(PosL, sql, "P.IDConto =", CompareMethod.Text) > 0 Then
                    ricorrenze = -1
                End If
                If InStr(PosL, sql, "(", CompareMethod.Text) > 0 Then
                    ricorrenze = -1
                End If
                If InStr(PosL, sql, "Or", CompareMethod.Text) > 0 Then
                    ricorrenze = -1
                End If

                If InStr(PosL, sql, "(", CompareMethod.Text) > 0 Then
                    ricorrenze = -1
                End If
                Select Case ricorrenze
                    Case -1
                        sql = sql & vbCrLf & " Or"
                    Case Else
                        sql = sql & vbCrLf & " ("
                End Select

                ' Keeps rows on the F_ContoInvii account whose transaction, in the same sede, is
                ' not named in any of the three transaction-number columns of
                ' partitadoppiacollegate.
                sql = sql & vbCrLf & " (P.idconto = " & F_ContoInvii()
                sql = sql & vbCrLf & " and not exists (select PP.numerotransazione from partitadoppiacollegate PP  "
                sql = sql & vbCrLf & " where (pp.numerotransazione = p.numerotransazione"
                sql = sql & vbCrLf & " or pp.numerotransazione1 = p.numerotransazione"
                sql = sql & vbCrLf & " or pp.numerotransazione2 = p.numerotransazione"
                sql = sql & vbCrLf & ") and (pp.idsede = p.idsede)"
                sql = sql & vbCrLf & ")"
                ' Added only when IsNt(F_ContoTransfers) is False. It also drops transactions with
                ' a same-sede row on the transfer account or on an available transitory account.
                If IsNt(F_ContoTransfers()) = False Then
                    sql = sql & vbCrLf & " and not exists (select PPP.idconto from partitadoppia PPP  "
                    sql = sql & vbCrLf & " where ppp.numerotransazione = p.numerotransazione"
                    sql = sql & vbCrLf & " and ppp.idsede = p.idsede"
                    sql = sql & vbCrLf & " and ("
                    If IsNt(F_ContoTransfers()) = False Then
                        sql = sql & vbCrLf & "  PPP.idconto= " & F_ContoTransfers()
                    End If
                    If IsNt(F_IdContoTransitorio()) = False Then
                        sql = sql & vbCrLf & " or PPP.idconto= " & F_IdContoTransitorio()
                    End If
                    If IsNt(F_IdContoTransitorioE()) = False Then
                        sql = sql & vbCrLf & " or PPP.idconto= " & F_IdContoTransitorioE()
                    End If
                    sql = sql & vbCrLf & ")"
                    sql = sql & vbCrLf & ")"
                End If

                ' Closes the parenthesis opened before P.idconto, keeping the sends condition a
                ' single Or operand.
                sql = sql & vbCrLf & ")"
            End If
        Else
            ' With CheckCBL70 checked, the outer group holds only the project condition, with
            ' C_Progetto concatenated as it stands.
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & " P.IDprogettorendiconto = " & C_Progetto
        End If
        ' Closes the outer group opened either by the first checked category or by the CheckCBL70
        ' branch.
        sql = sql & vbCrLf & " )"

        ' Each filter adds one parenthesized equality, joined with and once WHERE is found after
        ' PosL.
        If IsNt(C_Progetto) = False Then
            If InStr(PosL, sql, "WHERE", CompareMethod.Text) > 0 Then
                ricorrenze = -1
            End If

            Select Case ricorrenze
                Case -1
                    sql = sql & vbCrLf & " and"
                Case Else
                    sql = sql & vbCrLf & " WHERE "
            End Select
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & " P.IDprogettorendiconto = " & C_Progetto
            sql = sql & vbCrLf & ")"
        End If
        If IsNt(C_SedeComp) = False Then
            If InStr(PosL, sql, "WHERE", CompareMethod.Text) > 0 Then
                ricorrenze = -1
            End If
            Select Case ricorrenze
                Case -1
                    sql = sql & vbCrLf & " and"
                Case Else
                    sql = sql & vbCrLf & " WHERE "
            End Select
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & " P.IDsedecompetenza = " & C_SedeComp
            sql = sql & vbCrLf & ")"
        End If

        If IsNt(C_SedeAmm) = False Then
            If InStr(PosL, sql, "WHERE", CompareMethod.Text) > 0 Then
                ricorrenze = -1
            End If
            Select Case ricorrenze
                Case -1
                    sql = sql & vbCrLf & " and"
                Case Else
                    sql = sql & vbCrLf & " WHERE "
            End Select
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & " P.IDsedeamm = " & C_SedeAmm
            sql = sql & vbCrLf & ")"
        End If
        If IsNt(C_Valuta) = False Then
            If InStr(PosL, sql, "WHERE", CompareMethod.Text) > 0 Then
                ricorrenze = -1
            End If
            Select Case ricorrenze
                Case -1
                    sql = sql & vbCrLf & " and"
                Case Else
                    sql = sql & vbCrLf & " WHERE "
            End Select
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & " P.IDValuta = " & C_Valuta
            sql = sql & vbCrLf & ")"
        End If
        ' Excludes a whole transaction when any of its same-sede rows posts to the opening account
        ' or to either closing account.
        If CheckCBL1_45.CheckState = CheckState.Checked Then
            If InStr(PosL, sql, "WHERE", CompareMethod.Text) > 0 Then
                ricorrenze = -1
            End If
            Select Case ricorrenze
                Case -1
                    sql = sql & vbCrLf & " and"
                Case Else
                    sql = sql & vbCrLf & " WHERE "
            End Select
            sql = sql & vbCrLf & " (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " (B.numerotransazione = P.numerotransazione"
            sql = sql & vbCrLf & " and B.idsede = P.idsede)"
            '*** controllo sui conti di apertura e chiusura coorte
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE
            sql = sql & vbCrLf & ")))  "

        End If
        ' The date clause is built in ApriDbSede.Stringa and then appended. Economic accounts
        ' (mastro 2 and 3) start the day after F_DataBilancio when DataInizio is later than it and
        ' CheckCBL10 is unchecked; otherwise they take everything before the MinoreStringaData
        ' bound. Patrimonial accounts (mastro 1 and 4) always use DataInizio to DataFine.
        If IsNt(DataInizio.Text) = False And IsNt(DataFine.Text) = False Then
            If InStr(PosL, sql, "WHERE", CompareMethod.Text) > 0 Then
                ricorrenze = -1
            End If
            ApriDbSede.Stringa = ""
            Select Case ricorrenze
                Case -1
                    ApriDbSede.Stringa = ApriDbSede.Stringa & " and ("
                Case Else
                    ApriDbSede.Stringa = ApriDbSede.Stringa & " WHERE ("
            End Select
            If CDate(DataInizio.Text) > F_DataBilancio() And CheckCBL10.CheckState <> CheckState.Checked Then
                ' DateSerial rolls day overflow forward, so day 31 of month 12 plus one becomes
                ' day 1 of month 1 of the next year.
                DataCorrente = DateSerial(Year(F_DataBilancio()), Month(F_DataBilancio()), Day(F_DataBilancio()) + 1)
                ApriDbSede.Stringa = ApriDbSede.Stringa & "  ((datatransazione between " & StringaData(DataCorrente) & " and  "
                ApriDbSede.Stringa = ApriDbSede.Stringa & StringaData(CDate(DataFine.Text)) & ") and (c.idmastro between 2 and 3) ) "
            Else
                ApriDbSede.Stringa = ApriDbSede.Stringa & "  ((datatransazione < " & MinoreStringaData(CDate(DataFine.Text)) & ") and (c.idmastro between 2 and 3) )  "
            End If
            ApriDbSede.Stringa = ApriDbSede.Stringa & " or ((datatransazione between " & StringaData(CDate(DataInizio.Text)) & " and  "
            ApriDbSede.Stringa = ApriDbSede.Stringa & StringaData(CDate(DataFine.Text)) & ") and (c.idmastro = 1 or c.idmastro = 4)) "
            ApriDbSede.Stringa = ApriDbSede.Stringa & ")"
            sql = sql & ApriDbSede.Stringa
        Else
            ' With only DataFine, one condition covers all accounts under the same balance-date
            ' rule. With only DataInizio, no date filter is added.
            If IsNt(DataFine.Text) = False Then
                If InStr(PosL, sql, "WHERE", CompareMethod.Text) > 0 Then
                    ricorrenze = -1
                End If
                Select Case ricorrenze
                    Case -1
                        sql = sql & vbCrLf & " and"
                    Case Else
                        sql = sql & vbCrLf & " WHERE "
                End Select
                If CDate(DataFine.Text) > F_DataBilancio() And CheckCBL10.CheckState <> CheckState.Checked Then
                    DataCorrente = DateSerial(Year(F_DataBilancio()), Month(F_DataBilancio()), Day(F_DataBilancio()) + 1)
                    sql = sql & vbCrLf & "  (datatransazione between " & StringaData(DataCorrente) & " and  "
                    sql = sql & StringaData(CDate(DataFine.Text)) & ") "
                Else
                    sql = sql & vbCrLf & "  (datatransazione < " & MinoreStringaData(CDate(DataFine.Text)) & ") "
                End If
            End If
        End If
        If IsNt(Europrelievi.Text) = False Then
            If InStr(PosL, sql, "WHERE", CompareMethod.Text) > 0 Then
                ricorrenze = -1
            End If
            Select Case ricorrenze
                Case -1
                    sql = sql & vbCrLf & " and"
                Case Else
                    sql = sql & vbCrLf & " WHERE "
            End Select
            ' The amount is matched in hundredths on all four amount columns, so input read as
            ' 12.5 gives SVal 1250.
            SVal = (CDbl(Europrelievi.Text) + 0) * 100
            sql = sql & vbCrLf & "  (P.eurodepositi *100 = " & SVal & " or P.europrelievi  *100 = " & SVal & ""
            sql = sql & vbCrLf & "  or P.importodepositi  *100 = " & SVal & " or P.importoprelievi  *100 = " & SVal & ")"
        End If

        If IsNt(Text1.Text) = False Then
            If InStr(PosL, sql, "WHERE", CompareMethod.Text) > 0 Then
                ricorrenze = -1
            End If
            Select Case ricorrenze
                Case -1
                    sql = sql & vbCrLf & " and"
                Case Else
                    sql = sql & vbCrLf & " WHERE "
            End Select
            ' Matches the text anywhere in the description or reference, with single quotes
            ' doubled so the SQL literal stays closed.
            sql = sql & vbCrLf & "  (P.description like '%" & Replace(Text1.Text, "'", "''") & "%' or P.Ref_Nr like '%" & Replace(Text1.Text, "'", "''") & "%' )"
        End If


        ' The grouping columns equal the non-aggregate select columns, so each row sums one
        ' account, currency, project and administrative sede.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " C.contoreport,"
        sql = sql & vbCrLf & " C.Nomeconto,"
        sql = sql & vbCrLf & " V.Descrizione,"
        sql = sql & vbCrLf & " EEE.Città,"
        sql = sql & vbCrLf & " Progetti.TitoloBreve"
        ' Adds one row per project, currency and administrative city over mastro 4 accounts,
        ' labelled ZZ and Oneri Progetto. Its nine columns line up by position with the main
        ' select.
        If CheckCBL68.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " UNION SELECT"
            ' PosL moves to the start of the union part and ricorrenze returns to 0, so the checks
            ' below see only the union's own text. With C_Progetto empty, no WHERE follows PosL
            ' and WHERE conti.idmastro = 4 is written; with a project set, the condition becomes
            ' and conti.idmastro = 4.
            PosL = Len(sql)
            ricorrenze = 0
            sql = sql & vbCrLf & " Progetti.TitoloBreve as Progetto,"
            sql = sql & vbCrLf & " 'ZZ' as contoreport,"
            sql = sql & vbCrLf & " 'Oneri Progetto' as Nomeconto,"
            sql = sql & vbCrLf & " V.Descrizione,"
            sql = sql & vbCrLf & " Sum(P.ImportoDepositi-P.ImportoPrelievi) as Valuta,"
            sql = sql & vbCrLf & " sum(P.EuroDepositi-P.EuroPrelievi) as Euro,"
            sql = sql & vbCrLf & " case when"
            sql = sql & vbCrLf & " sum( P.EuroDepositi- P.EuroPrelievi) =0 then"
            sql = sql & vbCrLf & " 1 else"
            sql = sql & vbCrLf & " sum(P.ImportoDepositi-P.ImportoPrelievi)/ sum( P.EuroDepositi- P.EuroPrelievi)"
            sql = sql & vbCrLf & " end as tasso,"
            sql = sql & vbCrLf & " sum(P.DareRendiconto-P.AvereRendiconto) as Report, "
            sql = sql & vbCrLf & " EEE.Città"

            sql = sql & vbCrLf & " FROM " & NomeContabilità & "  AS P"
            sql = sql & vbCrLf & " LEFT JOIN Valute AS V ON P.IdValuta = V.Id"
            ' conti has no alias here, so the mastro test names conti.idmastro. Projects are
            ' matched through P.idprogetto, and the inner join keeps only rows that have one.
            sql = sql & vbCrLf & " INNER JOIN conti  ON P.Idconto = conti.idconto"
            sql = sql & vbCrLf & " INNER JOIN Progetti  ON P.idprogetto = Progetti.ID"
            sql = sql & vbCrLf & " LEFT JOIN ElencoSedi AS EEE ON P.IdSedeAmm = EEE.IdSede "

            If IsNt(C_Progetto) = False Then
                sql = sql & vbCrLf & " where ("
                sql = sql & vbCrLf & " P.IDprogetto = " & C_Progetto
                sql = sql & vbCrLf & ")"
            End If
            If InStr(PosL, sql, "WHERE", CompareMethod.Text) > 0 Then
                ricorrenze = -1
            End If
            Select Case ricorrenze
                Case -1
                    sql = sql & vbCrLf & " and conti.idmastro = 4"
                Case Else
                    sql = sql & vbCrLf & " WHERE conti.idmastro = 4"
            End Select
            ' One plain range applies to every union row. Both dates give a BETWEEN, only
            ' DataInizio gives a lower bound, and only DataFine gives the MinoreStringaData upper
            ' bound.
            If IsNt(DataInizio.Text) = False And IsNt(DataFine.Text) = False Then
                If InStr(PosL, sql, "WHERE", CompareMethod.Text) > 0 Then
                    ricorrenze = -1
                End If
                Select Case ricorrenze
                    Case -1
                        sql = sql & vbCrLf & " and"
                    Case Else
                        sql = sql & vbCrLf & " WHERE "
                End Select
                sql = sql & vbCrLf & "  (datatransazione between " & StringaData(CDate(DataInizio.Text)) & " and  "
                sql = sql & StringaData(CDate(DataFine.Text)) & ") "
            Else
                If IsNt(DataInizio.Text) = False Then
                    If InStr(PosL, sql, "WHERE", CompareMethod.Text) > 0 Then
                        ricorrenze = -1
                    End If
                    Select Case ricorrenze
                        Case -1
                            sql = sql & vbCrLf & " and"
                        Case Else
                            sql = sql & vbCrLf & " WHERE "
                    End Select
                    sql = sql & vbCrLf & "  (datatransazione >= " & StringaData(CDate(DataInizio.Text)) & ") "
                Else
                    If IsNt(DataFine.Text) = False Then
                        If InStr(PosL, sql, "WHERE", CompareMethod.Text) > 0 Then
                            ricorrenze = -1
                        End If
                        Select Case ricorrenze
                            Case -1
                                sql = sql & vbCrLf & " and"
                            Case Else
                                sql = sql & vbCrLf & " WHERE "
                        End Select
                        sql = sql & vbCrLf & "  (datatransazione < " & MinoreStringaData(CDate(DataFine.Text)) & ") "
                    End If
                End If
            End If
            sql = sql & vbCrLf & " GROUP BY "
            sql = sql & vbCrLf & " Progetti.TitoloBreve,"
            sql = sql & vbCrLf & " V.Descrizione,"
            sql = sql & vbCrLf & " EEE.Città"

        End If
        ' This ORDER BY sorts the whole result, including any UNION rows.
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " Progetti.TitoloBreve,"
        sql = sql & vbCrLf & " C.contoreport,"
        sql = sql & vbCrLf & " C.Nomeconto"
        DataGridCBL3.Visible = True
        ' Apri_Cs runs first because the command is created from cs.
        Apri_Cs()
        Elenco3 = New DataTable
        Command03 = cs.CreateCommand
        Command03.CommandText = sql
        StringaExportDataGrid3 = Command03.CommandText
        Elenco3.Clear()
        ' The reader is held in a SqlClient.SqlDataReader variable and closed once Load has copied
        ' every row, so the grid keeps its data after Cs_close.
        Dim myReader6 As SqlClient.SqlDataReader = Command03.ExecuteReader()
        Elenco3.Load(myReader6)
        myReader6.Close()
        Command03.Dispose()
        DataGridCBL3.InitializeLifetimeService()
        Dim Sorter As New BindingSource(Elenco3, Nothing)
        DataGridCBL3.ReadOnly = False
        DataGridCBL3.DataSource = Sorter
        If Not DataGridCBL3.DataSource Is Nothing Then
            For Each c As DataGridViewColumn In DataGridCBL3.Columns
                ' Each header becomes an auto-filter cell, giving every column a drop-down filter
                ' over the BindingSource.
                c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)
                c.DefaultCellStyle.Font = New Drawing.Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next
        End If
        DataGridCBL3.RowTemplate.Height = 19
        Cs_close(cs, Command03)
        DataGridCBL3.Refresh()
        DataGridCBL3.ReadOnly = True
        ' From here on, errors are skipped rather than sent to L0, so a missing column or row
        ' index below is ignored.
        On Error Resume Next

        For i = 0 To DataGridCBL3.Columns.Count - 1
            DataGridCBL3.Columns(i).ReadOnly = True
        Next
        ' The width settings run in order, so column 3, the currency, ends at 60 after first being
        ' set to 85.
        DataGridCBL3.Columns(0).Width = 180
        DataGridCBL3.Columns(3).Width = 85
        DataGridCBL3.Columns(2).Width = 220
        DataGridCBL3.Columns(3).Width = 60
        DataGridCBL3.Columns(4).Width = 120
        DataGridCBL3.Columns(5).Width = 120
        DataGridCBL3.Columns(6).Width = 90
        ' Columns 4 to 7 (local, euro, rate and report) get two decimals, width 95 and right
        ' alignment, which replaces the widths just set. Column 6, the rate, is then switched to
        ' four decimals and width 70.
        For i = 4 To 7
            DataGridCBL3.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGridCBL3.Columns(i).Width = 95
            DataGridCBL3.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next i
        DataGridCBL3.Columns(6).DefaultCellStyle.Format = "#,##0.0000"
        DataGridCBL3.Columns(6).Width = 70
        DataGridCBL3.Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        On Error Resume Next
        ' When PosDgv3 holds a value, the grid scrolls to PosStart3, clears the default selections
        ' and reselects row PosDgv3.
        If IsNt(PosDgv3) = False Then
            DataGridCBL3.FirstDisplayedScrollingRowIndex = PosStart3

            DataGridCBL3.Rows(DataGridCBL3.FirstDisplayedScrollingRowIndex).Selected = False
            DataGridCBL3.Rows(0).Selected = False
            DataGridCBL3.Rows(PosDgv3).Selected = True
        End If
        ' Called only after the grid is bound and formatted.
        Calcola_totaliCBL()
        Exit Sub
' Reached from errors before the On Error Resume Next. The connection is closed here because the
' normal Cs_close call may not have run.
L0:
        If Not cs Is Nothing Then cs.Close()
        MsgBox(Err.Description)
    End Sub
End Class
