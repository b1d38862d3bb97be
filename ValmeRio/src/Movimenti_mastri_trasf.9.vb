' Lists double-entry lines dated after the balance date, in currencies with Id above 1001, that
' belong to transactions with no matching Transfershq record, and shows them read-only in
' DataGrid1. CercaErroriTrasf first calls three CreaViewes_14 routines. It then builds one UNION
' query of three branches that share the same columns, joins and optional filters on project,
' competence site and administrative site, and differ only in which accounts the transaction must
' touch. It loads the result into Elenco over the shared connection cs, binds it to the grid,
' formats the columns by position and restores the earlier scroll and selection.
Partial Friend Class Movimenti_mastri_trasf
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Errors up to the column setup jump to Err_Form1. That handler reports them and resumes at
    ''' the next statement, so the rest of the method still runs after a failed query.
    ''' </summary>
    Private Sub CercaErroriTrasf()
        On Error GoTo Err_Form1
        CreaViewes_14.CercaErroriTransfers1()
        CreaViewes_14.CercaErroriTransfers2()
        CreaViewes_14.CercaErroriTransfers3()

        ' First UNION branch. It keeps lines whose transaction, with the same NumeroTransazione
        ' and IdSede, has a line on the F_ContoTransfers account and a line on a C.IV group
        ' account. All three branches must keep the same column count and order, because UNION
        ' matches by position and the grid setup below addresses columns by index 0 to 20.
        sql = "  SELECT "
        sql = sql & vbCrLf & "  P.IDTransazione,"
        sql = sql & vbCrLf & "  P.DataTransazione,"
        sql = sql & vbCrLf & "  P.NumeroTransazione,"
        sql = sql & vbCrLf & "  P.Description,"
        sql = sql & vbCrLf & "  P.Ref_Nr,"
        sql = sql & vbCrLf & "  P.IdValuta,"
        sql = sql & vbCrLf & "  V.Descrizione,"
        sql = sql & vbCrLf & "  P.ImportoDepositi,"
        sql = sql & vbCrLf & "  P.ImportoPrelievi,"
        sql = sql & vbCrLf & "  P.EuroDepositi,"
        sql = sql & vbCrLf & "  P.EuroPrelievi,"
        ' The rate is the net currency amount divided by the net euro amount. Example:
        ' ImportoDepositi 1100, ImportoPrelievi 0, EuroDepositi 1000, EuroPrelievi 0 gives
        ' 1100/1000 = 1.1. When the euro net is zero the CASE returns 1 instead of dividing, so a
        ' line with 500 in both euro columns shows tasso 1.
        sql = sql & vbCrLf & "  case when"
        sql = sql & vbCrLf & "  ( P.EuroDepositi- P.EuroPrelievi) =0 then"
        sql = sql & vbCrLf & "  1 else"
        sql = sql & vbCrLf & "  (P.ImportoDepositi-P.ImportoPrelievi)/( P.EuroDepositi- P.EuroPrelievi)"
        sql = sql & vbCrLf & "  end as tasso,"
        sql = sql & vbCrLf & "  P.IdProgettorendiconto,"
        sql = sql & vbCrLf & "  Progetti.TitoloBreve as Progetto,"
        ' Spunta becomes a bit: both 1 and -1 count as set, and any other value, NULL included,
        ' becomes 0.
        sql = sql & vbCrLf & "  CAST(CASE WHEN P.Spunta=1 or P.Spunta=-1 THEN 1 ELSE 0 END AS BIT) as Spunta,"
        sql = sql & vbCrLf & "  P.IdSede,"
        ' The three ElencoSedi joins give the cities of the registering, competence and
        ' administrative sites. All three share the name Città, so the grid tells them apart by
        ' index 16, 17 and 18.
        sql = sql & vbCrLf & "  E.Città,"
        sql = sql & vbCrLf & "  EE.Città,"
        sql = sql & vbCrLf & "  EEE.Città,"
        sql = sql & vbCrLf & "  C.ContoReport + ' ' + C.Nomeconto As Conto,"
        sql = sql & vbCrLf & "  P.seziva "
        ' The LEFT JOINs keep a line even when its currency, project, site or account has no
        ' matching row. The joined columns are then NULL.
        sql = sql & vbCrLf & "  FROM  PartitaDoppia AS P"
        sql = sql & vbCrLf & "  LEFT JOIN Valute AS V ON P.IdValuta = V.Id "
        sql = sql & vbCrLf & "  LEFT JOIN Progetti  ON P.idprogettorendiconto = Progetti.ID "
        sql = sql & vbCrLf & "  LEFT JOIN ElencoSedi AS E ON P.IdSede = E.IdSede "
        sql = sql & vbCrLf & "  LEFT JOIN ElencoSedi AS EE ON P.IdSedecompetenza = EE.IdSede "
        sql = sql & vbCrLf & "  LEFT JOIN ElencoSedi AS EEE ON P.IdSedeAmm = EEE.IdSede "
        sql = sql & vbCrLf & "  LEFT JOIN Conti AS C ON P.IdConto = C.Idconto "
        sql = sql & vbCrLf & "  WHERE"
        ' This double parenthesis opens a group that is closed by the ')' appended after the
        ' optional filters, so any filter text must be added in between. The date must be strictly
        ' after F_DataBilancio, formatted through StringaData.
        sql = sql & vbCrLf & "  ((P.DataTransazione > " & StringaData(F_DataBilancio()) & ")"
        sql = sql & vbCrLf & "  AND   (P.Idvaluta > 1001)"

        ' Each filter is added only when IsNt reports its selector as not null. The value goes
        ' into the SQL as unquoted text, so it is compared as a number. With all three selectors
        ' unset, only the date and currency conditions apply.
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and (p.idprogettorendiconto = " & C_Progetto & ")"
        End If

        If IsNt(C_Sede) = False Then
            sql = sql & vbCrLf & " and (p.idsedecompetenza = " & C_Sede & ")"
        End If

        If IsNt(C_SedeAmm) = False Then
            sql = sql & vbCrLf & " and (p.idsedeamm = " & C_SedeAmm & ")"
        End If

        sql = sql & vbCrLf & "  )"
        sql = sql & vbCrLf & "  AND "
        ' This EXISTS needs a line on the F_ContoTransfers account within the same transaction and
        ' site. P itself can be any line of that transaction, so every line of a qualifying
        ' transaction is listed.
        sql = sql & vbCrLf & "    EXISTS"
        sql = sql & vbCrLf & "      (SELECT NumeroTransazione"
        sql = sql & vbCrLf & "           FROM  partitadoppia AS B1"
        sql = sql & vbCrLf & "           WHERE (NumeroTransazione = P.NumeroTransazione)"
        sql = sql & vbCrLf & "           AND (IdSede = P.IdSede) "
        sql = sql & vbCrLf & "           AND  (IDConto = " & F_ContoTransfers() & ")) "

        ' This EXISTS needs a line of the same transaction on an account whose IdGruppi begins
        ' with 'C.IV'.
        sql = sql & vbCrLf & "    AND EXISTS"
        sql = sql & vbCrLf & "               (SELECT NumeroTransazione"
        sql = sql & vbCrLf & "                  FROM  partitadoppia AS B2"
        sql = sql & vbCrLf & "                  INNER JOIN Conti C on C.IdConto = B2.idconto"
        sql = sql & vbCrLf & "                  WHERE (NumeroTransazione = P.NumeroTransazione)"
        sql = sql & vbCrLf & "                  AND (B2.IdSede = P.IdSede) "
        sql = sql & vbCrLf & "                  AND (C.IdGruppi like 'C.IV%') ) "
        ' Transactions already present in Transfershq under the same number, with IdSede1 equal to
        ' the line's site, are dropped.
        sql = sql & vbCrLf & "   And  Not EXISTS"
        sql = sql & vbCrLf & "                  (Select NumeroTransazione"
        sql = sql & vbCrLf & "                      FROM       Transfershq As T"
        sql = sql & vbCrLf & "                      WHERE        (NumeroTransazione = P.NumeroTransazione) And (IdSede1 = P.IdSede))"

        ' UNION without ALL removes duplicate rows, so a line that meets more than one branch
        ' appears once.
        sql = sql & vbCrLf & "UNION SELECT"
        sql = sql & vbCrLf & "   P.IDTransazione,"
        sql = sql & vbCrLf & "   P.DataTransazione,"
        sql = sql & vbCrLf & "   P.NumeroTransazione,"
        sql = sql & vbCrLf & "   P.Description,"
        sql = sql & vbCrLf & "   P.Ref_Nr,"
        sql = sql & vbCrLf & "   P.IdValuta,"
        sql = sql & vbCrLf & "   V.Descrizione,"
        sql = sql & vbCrLf & "   P.ImportoDepositi,"
        sql = sql & vbCrLf & "   P.ImportoPrelievi,"
        sql = sql & vbCrLf & "   P.EuroDepositi,"
        sql = sql & vbCrLf & "   P.EuroPrelievi,"
        sql = sql & vbCrLf & "   case when"
        sql = sql & vbCrLf & "   ( P.EuroDepositi- P.EuroPrelievi) =0 then"
        sql = sql & vbCrLf & "   1 else"
        sql = sql & vbCrLf & "   (P.ImportoDepositi-P.ImportoPrelievi)/( P.EuroDepositi- P.EuroPrelievi)"
        sql = sql & vbCrLf & "   end as tasso,"
        sql = sql & vbCrLf & "   P.IdProgettorendiconto,"
        sql = sql & vbCrLf & "   Progetti.TitoloBreve as Progetto,"
        sql = sql & vbCrLf & "   CAST(CASE WHEN P.Spunta=1 or P.Spunta=-1 THEN 1 ELSE 0 END AS BIT) as Spunta,"
        sql = sql & vbCrLf & "   P.IdSede,"
        sql = sql & vbCrLf & "   E.Città,"
        sql = sql & vbCrLf & "   EE.Città,"
        sql = sql & vbCrLf & "   EEE.Città,"
        sql = sql & vbCrLf & "   C.ContoReport + ' ' + C.Nomeconto As Conto,"
        sql = sql & vbCrLf & "   P.seziva "
        sql = sql & vbCrLf & "   FROM  PartitaDoppia AS P"
        sql = sql & vbCrLf & "   LEFT JOIN Valute AS V ON P.IdValuta = V.Id "
        sql = sql & vbCrLf & "   LEFT JOIN Progetti  ON P.idprogettorendiconto = Progetti.ID "
        sql = sql & vbCrLf & "   LEFT JOIN ElencoSedi AS E ON P.IdSede = E.IdSede "
        sql = sql & vbCrLf & "   LEFT JOIN ElencoSedi AS EE ON P.IdSedecompetenza = EE.IdSede "
        sql = sql & vbCrLf & "   LEFT JOIN ElencoSedi AS EEE ON P.IdSedeAmm = EEE.IdSede "
        sql = sql & vbCrLf & "   LEFT JOIN Conti AS C ON P.IdConto = C.Idconto "
        sql = sql & vbCrLf & "   WHERE"
        sql = sql & vbCrLf & "   ((P.DataTransazione > " & StringaData(F_DataBilancio()) & ")"
        sql = sql & vbCrLf & "   AND   (P.Idvaluta > 1001)"

        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and (p.idprogettorendiconto = " & C_Progetto & ")"
        End If

        If IsNt(C_Sede) = False Then
            sql = sql & vbCrLf & " and (p.idsedecompetenza = " & C_Sede & ")"
        End If

        If IsNt(C_SedeAmm) = False Then
            sql = sql & vbCrLf & " and (p.idsedeamm = " & C_SedeAmm & ")"
        End If

        sql = sql & vbCrLf & "   )"
        sql = sql & vbCrLf & "   AND "
        sql = sql & vbCrLf & "     EXISTS"
        sql = sql & vbCrLf & "      (SELECT        NumeroTransazione"
        sql = sql & vbCrLf & "           FROM  partitadoppia AS B1"
        sql = sql & vbCrLf & "           WHERE (NumeroTransazione = P.NumeroTransazione)"
        sql = sql & vbCrLf & "           AND (IdSede = P.IdSede) "
        ' The second branch differs from the first only here: the transaction needs a line on
        ' either the F_ProgettiDebiti_V_Ong or the F_ProgettiCreditiOng account.
        sql = sql & vbCrLf & "           AND  ((IDConto = " & F_ProgettiDebiti_V_Ong() & ")  "
        sql = sql & vbCrLf & "              OR (IDConto = " & F_ProgettiCreditiOng() & ") )) "

        sql = sql & vbCrLf & "       AND EXISTS"
        sql = sql & vbCrLf & "            (SELECT        NumeroTransazione"
        sql = sql & vbCrLf & "              FROM  partitadoppia AS B2"
        sql = sql & vbCrLf & "              INNER JOIN Conti C on C.IdConto = B2.idconto"
        sql = sql & vbCrLf & "              WHERE (NumeroTransazione = P.NumeroTransazione)"
        sql = sql & vbCrLf & "              AND (B2.IdSede = P.IdSede) "
        sql = sql & vbCrLf & "              AND (C.IdGruppi like 'C.IV%') ) "
        sql = sql & vbCrLf & "       And  Not EXISTS"
        sql = sql & vbCrLf & "                   (Select NumeroTransazione"
        sql = sql & vbCrLf & "                       FROM       Transfershq As T"
        sql = sql & vbCrLf & "                       WHERE        (NumeroTransazione = P.NumeroTransazione) And (IdSede1 = P.IdSede))"

        sql = sql & vbCrLf & "UNION SELECT"
        sql = sql & vbCrLf & "   P.IDTransazione,"
        sql = sql & vbCrLf & "   P.DataTransazione,"
        sql = sql & vbCrLf & "   P.NumeroTransazione,"
        sql = sql & vbCrLf & "   P.Description,"
        sql = sql & vbCrLf & "   P.Ref_Nr,"
        sql = sql & vbCrLf & "   P.IdValuta,"
        sql = sql & vbCrLf & "   V.Descrizione,"
        sql = sql & vbCrLf & "   P.ImportoDepositi,"
        sql = sql & vbCrLf & "   P.ImportoPrelievi,"
        sql = sql & vbCrLf & "   P.EuroDepositi,"
        sql = sql & vbCrLf & "   P.EuroPrelievi,"
        sql = sql & vbCrLf & "   case when"
        sql = sql & vbCrLf & "   ( P.EuroDepositi- P.EuroPrelievi) =0 then"
        sql = sql & vbCrLf & "   1 else"
        sql = sql & vbCrLf & "   (P.ImportoDepositi-P.ImportoPrelievi)/( P.EuroDepositi- P.EuroPrelievi)"
        sql = sql & vbCrLf & "   end as tasso,"
        sql = sql & vbCrLf & "   P.IdProgettorendiconto,"
        sql = sql & vbCrLf & "   Progetti.TitoloBreve as Progetto,"
        sql = sql & vbCrLf & "   CAST(CASE WHEN P.Spunta=1 or P.Spunta=-1 THEN 1 ELSE 0 END AS BIT) as Spunta,"
        sql = sql & vbCrLf & "   P.IdSede,"
        sql = sql & vbCrLf & "   E.Città,"
        sql = sql & vbCrLf & "   EE.Città,"
        sql = sql & vbCrLf & "   EEE.Città,"
        sql = sql & vbCrLf & "   C.ContoReport + ' ' + C.Nomeconto As Conto,"
        sql = sql & vbCrLf & "   P.seziva "
        sql = sql & vbCrLf & "   FROM  PartitaDoppia AS P"
        sql = sql & vbCrLf & "   LEFT JOIN Valute AS V ON P.IdValuta = V.Id "
        sql = sql & vbCrLf & "   LEFT JOIN Progetti  ON P.idprogettorendiconto = Progetti.ID "
        sql = sql & vbCrLf & "   LEFT JOIN ElencoSedi AS E ON P.IdSede = E.IdSede "
        sql = sql & vbCrLf & "   LEFT JOIN ElencoSedi AS EE ON P.IdSedecompetenza = EE.IdSede "
        sql = sql & vbCrLf & "   LEFT JOIN ElencoSedi AS EEE ON P.IdSedeAmm = EEE.IdSede "
        sql = sql & vbCrLf & "   LEFT JOIN Conti AS C ON P.IdConto = C.Idconto "
        sql = sql & vbCrLf & "   WHERE"
        sql = sql & vbCrLf & "   ((P.DataTransazione > " & StringaData(F_DataBilancio()) & ")"
        sql = sql & vbCrLf & "   AND   (P.Idvaluta > 1001)"

        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and (p.idprogettorendiconto = " & C_Progetto & ")"
        End If

        If IsNt(C_Sede) = False Then
            sql = sql & vbCrLf & " and (p.idsedecompetenza = " & C_Sede & ")"
        End If

        If IsNt(C_SedeAmm) = False Then
            sql = sql & vbCrLf & " and (p.idsedeamm = " & C_SedeAmm & ")"
        End If

        sql = sql & vbCrLf & "   )"
        sql = sql & vbCrLf & "   AND "
        sql = sql & vbCrLf & "     EXISTS"
        sql = sql & vbCrLf & "     (SELECT  NumeroTransazione"
        sql = sql & vbCrLf & "          FROM  partitadoppia AS B1"
        sql = sql & vbCrLf & "          WHERE (NumeroTransazione = P.NumeroTransazione)"
        sql = sql & vbCrLf & "          AND (IdSede = P.IdSede) "
        ' The third branch needs a line on any one of the four introiti accounts. The C.IV, date,
        ' currency and filter conditions are the same as in the other branches.
        sql = sql & vbCrLf & "          AND  ((IDConto = " & Id_ContoIntroiti() & ")  "
        sql = sql & vbCrLf & "             OR (IDConto = " & F_DareIntroitiDonor() & ") "
        sql = sql & vbCrLf & "             OR (IDConto = " & F_AvereIntroitiLocoDonor() & ") "
        sql = sql & vbCrLf & "             OR (IDConto = " & F_AvereIntroitiDonor() & "))) "

        sql = sql & vbCrLf & "    AND EXISTS"
        sql = sql & vbCrLf & "               (SELECT NumeroTransazione"
        sql = sql & vbCrLf & "                  FROM  partitadoppia AS B2"
        sql = sql & vbCrLf & "                  INNER JOIN Conti C on C.IdConto = B2.idconto"
        sql = sql & vbCrLf & "                  WHERE (NumeroTransazione = P.NumeroTransazione)"
        sql = sql & vbCrLf & "                  AND (B2.IdSede = P.IdSede) "
        sql = sql & vbCrLf & "                  AND (C.IdGruppi like 'C.IV%') ) "
        sql = sql & vbCrLf & "   And  Not EXISTS"
        sql = sql & vbCrLf & "                  (Select NumeroTransazione"
        sql = sql & vbCrLf & "                      FROM       Transfershq As T"
        ' This lookup uses NumeroTransazione+1. A line of transaction 120 is therefore excluded
        ' when Transfershq holds transaction 121 for the same site.
        sql = sql & vbCrLf & "                      WHERE        (NumeroTransazione = P.NumeroTransazione+1) And (IdSede1 = P.IdSede))"

        ' ORDER BY sorts the whole UNION result, using the column names of the first branch.
        sql = sql & vbCrLf & " ORDER BY   DataTransazione,  NumeroTransazione"

        On Error GoTo Err_Form1
        ' The rows are fully loaded into a new Elenco DataTable before Cs_close runs further down,
        ' so the grid works on this in-memory copy after the connection is closed.
        Apri_Cs()
        Elenco = New DataTable
        Command = cs.CreateCommand
        Command.CommandText = sql
        StringaExportDataGrid1 = Command.CommandText
        Elenco.Clear()
        Elenco.Load(Command.ExecuteReader)
        Command.Dispose()
        DataGrid1.InitializeLifetimeService()

        ' ReadOnly stays off while the header cells are replaced, and is set back to true after
        ' InitializeDataGridView.
        Dim Bind = New BindingSource(Elenco, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = Bind

        If Not DataGrid1.DataSource Is Nothing Then
            For Each column As DataGridViewColumn In DataGrid1.Columns
                ' Each header cell is replaced by a DataGridViewAutoFilterColumnHeaderCell built
                ' from the current one. Every column gets a 10.2-pixel Microsoft Sans Serif font.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
            Next
        End If

        DataGrid1.RowTemplate.Height = 19

        Cs_close(cs, Command)
        InitializeDataGridView(DataGrid1)
        DataGrid1.ReadOnly = True

        ' From here on, errors are ignored instead of reaching Err_Form1. If the result has fewer
        ' columns than the indexes below expect, the missing settings are skipped silently.
        On Error Resume Next
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next

        ' Indexes follow the SELECT list. 0 IDTransazione, 5 IdValuta, 12 IdProgettorendiconto, 15
        ' IdSede and 20 seziva are hidden; 7 to 10 are the amounts, 11 tasso, 13 Progetto, 14
        ' Spunta and 19 Conto. Reordering the SELECT means updating every index here.
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Width = 100
        DataGrid1.Columns(2).Width = 70
        DataGrid1.Columns(3).Width = 250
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

        ' The amount columns get thousands separators, two decimals and right alignment. The width
        ' of 100 set here comes after the 120 above, so columns 7 to 10 end at 100.
        For i = 7 To 10
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 100

            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next i
        ' Tasso gets four decimals so that small rate differences stay visible.
        DataGrid1.Columns(11).DefaultCellStyle.Format = "#,##0.0000"
        DataGrid1.Columns(11).Width = 70
        DataGrid1.Columns(11).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        TraduciFormDataGrid_movimenti_mastri_trasf()

        ' On an empty result DataGrid1.Rows(0) does not exist, and Resume Next skips these lines.
        On Error Resume Next
        DataGrid1.Rows(0).Selected = False
        ' When PosDgv1 holds a value, the grid scrolls to row PosStart1 and reselects row PosDgv1.
        ' Both go through CInt; an index outside the new row count fails and is skipped.
        If Not IsNt(PosDgv1) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = CInt(PosStart1)
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(CInt(PosDgv1)).Selected = True
        End If
        ' The list ends with none of the eight radio buttons checked.
        RadioButton1.Checked = False
        RadioButton2.Checked = False
        RadioButton3.Checked = False
        RadioButton4.Checked = False
        RadioButton5.Checked = False
        RadioButton6.Checked = False
        RadioButton7.Checked = False
        RadioButton8.Checked = False

        ' Exit Sub stops the normal flow from running into the error handler.
        Exit Sub
Err_Form1:
        ' The handler shows the error text and passes the SQL built so far to SalvaInTxtComando.
        ' Resume Next then continues after the failing statement, so the grid setup steps still
        ' run.
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

End Class
