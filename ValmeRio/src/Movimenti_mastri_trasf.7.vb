' Lists double-entry movements from PartitaDoppia in DataGrid1, filtered by the movement kind
' picked with the radio buttons and by date range, amount, project, seats, currency and free text.
' Ridimensiona first sets null Spunta flags to 0, then builds one SQL string piece by piece, loads
' its result into a DataTable bound through a BindingSource, and formats the grid columns by
' position. It then restores the earlier scroll position and selected row from PosStart1 and
' PosDgv1, and clears every radio button. It uses form-level state (sql, Elenco, Command, the C_
' filter values), so the SELECT column order and the grid's column indexes must stay in step.
Imports System.Data.SqlClient
Imports ADODB

Partial Friend Class Movimenti_mastri_trasf
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the whole query from the current filter controls and reloads the grid. Each call
    ''' replaces the previous grid contents.
    ''' </summary>
    Private Sub Ridimensiona()
        ' From here until the error handler is set, errors are ignored, so a failing UPDATE does
        ' not stop the listing.
        On Error Resume Next
        ' Nothing runs unless a project or a seat is chosen. A value in C_SedeAmm alone is not
        ' enough.
        If IsNt(C_Progetto) And IsNt(C_Sede) Then Exit Sub
        ' Null Spunta values become 0. When a project is set, only that project's rows change.
        ' When only a seat is set, every null row in the table changes.
        sql = "update partitadoppia set spunta = 0 where spunta is null "
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " idprogettorendiconto = " & C_Progetto
        End If


        cn.Execute(sql)


        ' The grid code below addresses these columns by index (0 = IDTransazione through 20 =
        ' seziva), so adding, removing or reordering a column here shifts every width, header and
        ' format assignment.
        sql = SElab() & " SELECT P.IDTransazione,"
        sql = sql & vbCrLf & " P.DataReport,"
        sql = sql & vbCrLf & " P.NumeroTransazione,"
        sql = sql & vbCrLf & " P.Description,"
        sql = sql & vbCrLf & " P.Ref_Nr,"
        sql = sql & vbCrLf & " P.IdValuta,"
        sql = sql & vbCrLf & " V.Descrizione,"
        sql = sql & vbCrLf & " P.ImportoDepositi,"
        sql = sql & vbCrLf & " P.ImportoPrelievi,"
        sql = sql & vbCrLf & " P.EuroDepositi,"
        sql = sql & vbCrLf & " P.EuroPrelievi,"
        ' The rate is the net currency amount divided by the net euro amount. For example, 1500
        ' deposited in currency against 1000 euro gives 1.5. A zero euro net returns 1 instead of
        ' dividing by zero.
        sql = sql & vbCrLf & " case when"
        sql = sql & vbCrLf & " ( P.EuroDepositi- P.EuroPrelievi) =0 then"
        sql = sql & vbCrLf & " 1 else"
        sql = sql & vbCrLf & " (P.ImportoDepositi-P.ImportoPrelievi)/( P.EuroDepositi- P.EuroPrelievi)"
        sql = sql & vbCrLf & " end as tasso,"
        sql = sql & vbCrLf & " P.IdProgettorendiconto,"
        sql = sql & vbCrLf & " Progetti.TitoloBreve as Progetto,"
        ' Both 1 and -1 count as checked and anything else as unchecked, so the grid always gets a
        ' plain boolean.
        sql = sql & vbCrLf & " CAST(CASE WHEN P.Spunta=1 or P.Spunta=-1 THEN 1 ELSE 0 END AS BIT) as Spunta,"
        sql = sql & vbCrLf & " P.IdSede,"
        sql = sql & vbCrLf & " E.Città,"
        sql = sql & vbCrLf & " EE.Città,"
        sql = sql & vbCrLf & " EEE.Città,"
        sql = sql & vbCrLf & " C.ContoReport + ' ' + C.Nomeconto As Conto,"

        sql = sql & vbCrLf & " P.seziva, "
        sql = sql & vbCrLf & " P.DataTransazione"

        ' Access-style nested joins. The three ElencoSedi aliases give the city of the
        ' registration, competence and administrative seat, which become grid columns 16, 17 and
        ' 18.
        sql = sql & vbCrLf & " FROM ((PartitaDoppia AS P"
        sql = sql & vbCrLf & " LEFT JOIN Valute AS V ON P.IdValuta = V.Id)"
        sql = sql & vbCrLf & " LEFT JOIN Progetti  ON P.idprogettorendiconto = Progetti.ID)"

        sql = sql & vbCrLf & " LEFT JOIN ElencoSedi AS E ON P.IdSede = E.IdSede "
        sql = sql & vbCrLf & " LEFT JOIN ElencoSedi AS EE ON P.IdSedecompetenza = EE.IdSede "
        sql = sql & vbCrLf & " LEFT JOIN ElencoSedi AS EEE ON P.IdSedeAmm = EEE.IdSede "
        sql = sql & vbCrLf & " LEFT JOIN Conti AS C ON P.IdConto = C.Idconto "

        sql = sql & vbCrLf & " where "

        ' This option limits the list to the single account returned by F_ProgettiDebiti_V_Ong and
        ' skips the mastro/group filter and all the form checks below.
        If RadioButton8.Checked Then


            sql = sql & vbCrLf & " (P.idconto = " & F_ProgettiDebiti_V_Ong() & ")"


        Else

            ' Every other option starts from accounts with IdMastro 3 whose group code begins with
            ' 'C.IV', then adds one EXISTS test against linked-form records.
            sql = sql & vbCrLf & "   C.IdMastro = 3 and C.IdGruppi Like 'C.IV%'"

            If RadioButton1.Checked Then
                'non inviati

                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " EXISTS (Select Numerotransazione from BKCollIdProg "
                sql = sql & vbCrLf & "              WHERE (Form ='Transferhq_IE' OR Form ='TransfersALocoCorrezione' )"
                sql = sql & vbCrLf & "              AND (idsede = P.idsede)"
                sql = sql & vbCrLf & "              AND (Numerotransazione = P.numerotransazione )"
                sql = sql & vbCrLf & "          )"

                sql = sql & vbCrLf & " AND EXISTS (Select Numerotransazione from partitadoppia B "
                sql = sql & vbCrLf & "              WHERE   (idsede = P.idsede)"
                sql = sql & vbCrLf & "              AND (Numerotransazione = P.numerotransazione)"
                sql = sql & vbCrLf & "              And ( B.idconto =   " & F_ContoTransfers() & ")"
                sql = sql & vbCrLf & "              And ( B.EuroDepositi > 0 )"
                sql = sql & vbCrLf & "              )"



            ElseIf RadioButton2.Checked Then
                'trasf cambi ie
                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " EXISTS (Select Numerotransazione from BKCollIdProg "
                sql = sql & vbCrLf & "              WHERE (idsede = P.idsede)"
                sql = sql & vbCrLf & "              AND (Numerotransazione = P.numerotransazione)"
                ' In SQL, AND binds tighter than OR, so this reads as (first form and IdPrSc3 =
                ' IdPrSc1) or (second form and IdPrSc3 = IdPrSc1). If either id is null, neither
                ' branch matches.
                sql = sql & vbCrLf & "              AND ((Form = N'TransfersHQCambiaIE') AND (IdPrSc3 = IdPrSc1) OR"
                sql = sql & vbCrLf & "                          (Form = N'TransfersHQCambiaValutaIE') AND (IdPrSc3 = IdPrSc1)) "

                sql = sql & vbCrLf & "              )"
            ElseIf RadioButton3.Checked Then
                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " EXISTS (Select Numerotransazione from BKCollIdProg "
                ' The leading wildcard matches any form name ending in IncassoDonor.
                sql = sql & vbCrLf & "              WHERE (Form Like '%IncassoDonor' )"
                sql = sql & vbCrLf & "              AND (idsede = P.idsede)"
                sql = sql & vbCrLf & "              AND (Numerotransazione = P.numerotransazione)"
                sql = sql & vbCrLf & "              )"

            ElseIf RadioButton4.Checked Then
                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " EXISTS (Select Numerotransazione from BKCollIdProg "
                ' With no wildcard, this LIKE behaves as an equality test on the form name.
                sql = sql & vbCrLf & "              WHERE (Form Like 'TransfersHQCompensazioni' )"
                sql = sql & vbCrLf & "              AND (idsede = P.idsede)"
                sql = sql & vbCrLf & "              AND (Numerotransazione = P.numerotransazione)"
                sql = sql & vbCrLf & "              )"
            ElseIf RadioButton5.Checked Then
                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " EXISTS (Select Numerotransazione from BKCollIdProg "
                sql = sql & vbCrLf & "              WHERE (idsede = P.idsede)"
                sql = sql & vbCrLf & "              AND (Numerotransazione = P.numerotransazione)"
                ' This is the RadioButton2 test with the id comparison negated. Rows where IdPrSc3
                ' or IdPrSc1 is null fall in neither list.
                sql = sql & vbCrLf & "              AND ((Form = N'TransfersHQCambiaIE') AND NOT (IdPrSc3 = IdPrSc1) OR"
                sql = sql & vbCrLf & "                          (Form = N'TransfersHQCambiaValutaIE') AND NOT (IdPrSc3 = IdPrSc1))  "

                sql = sql & vbCrLf & "              )"

            ElseIf RadioButton6.Checked Then
                'rendicontati hq
                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " EXISTS (Select Numerotransazione from BKCollIdProg "
                sql = sql & vbCrLf & "              WHERE (idsede = P.idsede)"
                sql = sql & vbCrLf & "              AND (Numerotransazione = P.numerotransazione)"
                sql = sql & vbCrLf & "              AND (Form = N'Transferhq_IE')    "
                sql = sql & vbCrLf & "              )"
            ElseIf RadioButton7.Checked Then
                'di prestito in italia (cassa hq)
                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " EXISTS (Select Numerotransazione from BKCollIdProg "
                sql = sql & vbCrLf & "              WHERE (Form ='TransfersLoanHq' ) "
                sql = sql & vbCrLf & "              AND (idsede = P.idsede)"
                sql = sql & vbCrLf & "              AND (Numerotransazione = P.numerotransazione)"
                sql = sql & vbCrLf & "              )"
            Else
                ' With no option checked, a movement qualifies if a linked record carries any of
                ' the listed forms. The transaction number may match in any of the four number
                ' columns.
                sql = sql & vbCrLf & " AND"
                sql = sql & vbCrLf & " EXISTS (Select Numerotransazione from partitadoppiaCollegate "
                sql = sql & vbCrLf & "              WHERE (Form ='Transferhq_IE' "
                sql = sql & vbCrLf & "              OR Form ='TransferhqIncassoDonor' "
                sql = sql & vbCrLf & "              OR Form ='TransferhqLocoIncassoDonor' "
                sql = sql & vbCrLf & "              OR Form ='TransferhqToHq' "

                sql = sql & vbCrLf & "              OR Form ='TransfersAcquistoValuta' "
                sql = sql & vbCrLf & "              OR Form ='TransfersHQCambiaIE' "
                sql = sql & vbCrLf & "              OR Form ='TransfersHQCambiaValutaIE' "
                sql = sql & vbCrLf & "              OR Form ='TransfersALocoCorrezione' "
                sql = sql & vbCrLf & "              OR Form ='TransfersHQCompensazioni' "
                sql = sql & vbCrLf & "              OR Form ='TransfersInviaPR' "
                sql = sql & vbCrLf & "              OR Form ='TransfersLoanHq' "
                sql = sql & vbCrLf & "              OR Form ='TransfersProjToOng' "
                sql = sql & vbCrLf & "              )"
                sql = sql & vbCrLf & "              AND (idsede = P.idsede)"
                sql = sql & vbCrLf & "              AND (Numerotransazione = P.numerotransazione"
                sql = sql & vbCrLf & "                      OR Numerotransazione1 = P.numerotransazione"
                sql = sql & vbCrLf & "                      OR Numerotransazione2 = P.numerotransazione"
                sql = sql & vbCrLf & "                      OR Numerotransazione3 = P.numerotransazione"
                sql = sql & vbCrLf & "                  )"

                sql = sql & vbCrLf & "              )"

                ' A second row of the same transaction must sit on one of the transfer-related
                ' accounts. F_ContoTransfers and F_ContoInvii are always in the list. Each other
                ' account is added only when its function returns a value, so empty settings never
                ' produce "idconto = " with nothing after it.
                sql = sql & vbCrLf & " AND EXISTS (Select Numerotransazione from partitadoppia B "
                sql = sql & vbCrLf & "              WHERE   (idsede = P.idsede)"
                sql = sql & vbCrLf & "              AND (Numerotransazione = P.numerotransazione)"
                sql = sql & vbCrLf & "              And ( B.idconto = " & F_ContoTransfers()
                sql = sql & vbCrLf & "                      Or B.idconto = " & F_ContoInvii()
                If Not IsNt(Id_ContoIntroiti()) Then
                    sql = sql & vbCrLf & "  or  B.idconto = " & Id_ContoIntroiti()

                End If
                If Not IsNt(F_AvereIntroitiLocoDonor()) Then
                    sql = sql & vbCrLf & "    or  B.idconto = " & F_AvereIntroitiLocoDonor()

                End If
                If Not IsNt(F_DareIntroitiDonor()) Then
                    sql = sql & vbCrLf & "    Or  B.idconto = " & F_DareIntroitiDonor()

                End If
                If Not IsNt(F_AvereIntroitiDonor()) Then
                    sql = sql & vbCrLf & "    or  B.idconto = " & F_AvereIntroitiDonor()

                End If
                If Not IsNt(F_ContoTransfersDaLoco()) Then
                    sql = sql & vbCrLf & "    Or  B.idconto = " & F_ContoTransfersDaLoco()

                End If
                If Not IsNt(F_ContoInviiDaloco()) Then
                    sql = sql & vbCrLf & "    Or  B.idconto = " & F_ContoInviiDaloco()

                End If
                If Not IsNt(F_ContoInviiTraloco()) Then
                    sql = sql & vbCrLf & "    Or  B.idconto = " & F_ContoInviiTraloco()

                End If
                If Not IsNt(F_ContoCompensazioni()) Then
                    sql = sql & vbCrLf & "    Or  B.idconto = " & F_ContoCompensazioni()

                End If
                If Not IsNt(F_ProgettiDebiti_V_Ong()) Then
                    sql = sql & vbCrLf & "    Or  B.idconto = " & F_ProgettiDebiti_V_Ong()

                End If

                If Not IsNt(F_ContoInvii()) Then
                    sql = sql & vbCrLf & "    Or  B.idconto = " & F_ContoInvii()

                End If

                Dim TransitorioCarico As Integer = F_IdContoTransitorio()


                sql = sql & vbCrLf & "                   )"
                sql = sql & vbCrLf & "              )"
            End If
        End If

        ' A single parenthesised date condition. Both dates give an inclusive BETWEEN. Only an end
        ' date gives "<" against MinoreStringaData, and only a start date gives ">" against
        ' MaggioreStringaData.
        If Not IsNt(DataInizio.Text) Or Not IsNt(DataFine.Text) Then
            sql = sql & vbCrLf & " and ( "
            If Not IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then


                sql = sql & vbCrLf & "  DataReport between  " & StringaData(CDate(Me.DataInizio.Text)) & " and " & StringaData(CDate(Me.DataFine.Text))

            ElseIf Not IsNt(DataFine.Text) Then
                sql = sql & vbCrLf & "  DataReport < " & MinoreStringaData(CDate(Me.DataFine.Text))

            ElseIf Not IsNt(DataInizio.Text) Then
                sql = sql & vbCrLf & "  DataReport > " & MaggioreStringaData(CDate(Me.DataInizio.Text))

            End If
            sql = sql & vbCrLf & ") "

        End If

        ' The amount filter compares in hundredths to avoid decimal mismatches. Typing 12.5 (in
        ' the current culture's format) gives Valore 1250, which matches rows where any of the
        ' four amount columns equals 12.50.
        If Not IsNt(Europrelievi.Text) Then
            ' On Error Resume Next is still active, so Err is cleared first. Then a non-numeric
            ' entry can be detected and reported, and the method leaves before any query runs.
            Err.Clear()
            Valore = CLng((CDbl(Me.Europrelievi.Text) + 0) * 100)
            If Err.Number <> 0 Then
                MsgBox(Err.Description)
                Exit Sub
            End If
            ApriDbSede.Stringa = CStr(Valore)
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, ",", ".")
            sql = sql & vbCrLf & "  and (P.eurodepositi*100 = " & Valore & " or P.europrelievi*100 = " & Valore
            sql = sql & vbCrLf & "  or P.importodepositi*100 = " & Valore & " or P.importoprelievi*100 = " & Valore & ")"

        End If

        ' The project, seat, administrative seat and currency values are concatenated as raw
        ' values. The seat filter tests the competence seat (idsedecompetenza), not the
        ' registration seat.
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " p.idprogettorendiconto = " & C_Progetto
        End If
        If Not IsNt(C_Sede) Then
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " p.idsedecompetenza = " & C_Sede
        End If
        If Not IsNt(C_SedeAmm) Then
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " p.idsedeamm = " & C_SedeAmm
        End If
        If Not IsNt(Text1.Text) Then
            ' The text is searched in both Description and Ref_Nr. Single quotes are doubled so
            ' the SQL literal stays closed.
            sql = sql & vbCrLf & "  and (P.description like '%" & Replace(Text1.Text, "'", "''") & "%' or P.Ref_Nr like '%" & Replace(Text1.Text, "'", "''") & "%' )"
        End If
        If Not IsNt(C_Valuta) Then
            sql = sql & vbCrLf & "  and P.idValuta = " & C_Valuta
        End If
        sql = sql & vbCrLf & " ORDER BY DataReport, NumeroTransazione"


        ' From here on, an error shows its message, saves the query text through
        ' SalvaInTxtComando, and resumes at the statement after the failing one.
        On Error GoTo errori

        Apri_Cs()


        ' A new DataTable is filled on each call. The exact query text is kept in
        ' StringaExportDataGrid1.
        Elenco = New DataTable
        Command = cs.CreateCommand
        Command.CommandText = sql
        StringaExportDataGrid1 = Command.CommandText
        Elenco.Clear()
        Elenco.Load(Command.ExecuteReader)
        Command.Dispose()
        DataGrid1.InitializeLifetimeService()


        Dim bs As BindingSource
        bs = New BindingSource(Elenco, Nothing)


        DataGrid1.ReadOnly = False

        DataGrid1.DataSource = bs

        If DataGrid1.DataSource IsNot Nothing Then
            For Each column As DataGridViewColumn In DataGrid1.Columns
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next column
        End If
        DataGrid1.RowTemplate.Height = 19
        ' The rows are already copied into Elenco, so the grid keeps its data after the close.
        Cs_close(cs, Command)

        InitializeDataGridView(DataGrid1)
        DataGrid1.ReadOnly = True

        ' Errors are ignored again, so if the result has fewer columns than expected, the
        ' index-based formatting below is skipped instead of aborting.
        On Error Resume Next
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next

        DataGrid1.Columns(0).Visible = False

        DataGrid1.Columns(1).Width = 100
        DataGrid1.Columns(2).Width = 70
        DataGrid1.Columns(3).Width = 300
        DataGrid1.Columns(4).Width = 70
        DataGrid1.Columns(5).Visible = False
        DataGrid1.Columns(6).Width = 70
        DataGrid1.Columns(7).Width = 120
        DataGrid1.Columns(8).Width = 120
        DataGrid1.Columns(9).Width = 120
        DataGrid1.Columns(10).Width = 120
        DataGrid1.Columns(7).HeaderText = "Dare in Valuta"
        DataGrid1.Columns(8).HeaderText = "Avere in Valuta"
        DataGrid1.Columns(9).HeaderText = "Dare in €"
        DataGrid1.Columns(10).HeaderText = "Avere in €"
        DataGrid1.Columns(11).HeaderText = "Tasso"
        DataGrid1.Columns(12).Visible = False
        DataGrid1.Columns(13).Width = 220
        DataGrid1.Columns(14).Width = 70
        DataGrid1.Columns(15).Visible = False
        DataGrid1.Columns(16).Width = 100
        DataGrid1.Columns(17).Width = 100
        DataGrid1.Columns(18).Width = 100


        DataGrid1.Columns(16).HeaderText = "Sede Reg."
        DataGrid1.Columns(17).HeaderText = "Sede Comp."
        DataGrid1.Columns(18).HeaderText = "Sede Amm."
        DataGrid1.Columns(19).Width = 150
        DataGrid1.Columns(20).Visible = False
        ' Columns 7 to 10 are the four amounts. This loop overrides the widths of 120 set above
        ' with 100 and applies a two-decimal, right-aligned format.
        For i = 7 To 10
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 100
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        ' The rate column shows four decimals, which keeps small exchange rates readable.
        DataGrid1.Columns(11).DefaultCellStyle.Format = "#,##0.0000"
        DataGrid1.Columns(11).Width = 70
        DataGrid1.Columns(11).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight


        TraduciFormDataGrid_movimenti_mastri_trasf()


        ' Clears the default selection of the first row. When a saved position exists, it scrolls
        ' back to row PosStart1 and reselects row PosDgv1. If the new result is shorter, the
        ' out-of-range steps are simply skipped.
        On Error Resume Next
        DataGrid1.Rows(0).Selected = False
        If Not IsNt(PosDgv1) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = CInt(PosStart1)
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(CInt(PosDgv1)).Selected = True
        End If


        ' All options are unchecked after each load. A later call with none checked falls into the
        ' general list of forms unless the user picks again.
        RadioButton1.Checked = False
        RadioButton2.Checked = False
        RadioButton3.Checked = False
        RadioButton4.Checked = False
        RadioButton5.Checked = False
        RadioButton6.Checked = False
        RadioButton7.Checked = False
        RadioButton8.Checked = False


        ' Exit Sub stops normal flow from running into the error handler below.
        Exit Sub
errori:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)

        Resume Next
    End Sub


End Class
