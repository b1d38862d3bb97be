' Shows and edits the double-entry rows of one transaction, and steers the entry controls around
' them. Ridimensiona reads the rows of transaction N_transizione at site C_Sede into DataGrid2.
' FormattaDatagrid and the index-based settings that follow then shape its 17 columns. Check3
' flips the definito flag for the whole transaction and reloads the grid. Key, focus and selection
' handlers move the user through the project, site, account and currency fields, reading and
' writing shared variables such as C_SedeComp, C_SedeAmm and C_Valuta. CaricaDcBItem fills the
' account list according to which option button is checked, and the currency helpers fill DCValute
' and reselect its value.
Partial Friend Class M_Partitadoppia_errori
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so that the Handles clauses of the DCValute handlers below bind to it;
    ''' CaricaCB fills it with valute ids as values and descriptions as display text.
    ''' </summary>
    Public WithEvents DCValute As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Rebuilds DataGrid2 from the database, then restores the earlier scroll position and
    ''' selection. On Error Resume Next covers the whole method, so a failed query, a missing column
    ''' or an out-of-range row index is skipped and the remaining steps still run.
    ''' </summary>
    Private Sub Ridimensiona()
        On Error Resume Next

        ' The column order in this select fixes the grid indexes used below: 0 idtransazione, 1
        ' BudgetItem, 2 NomeConto, 3 Description, 4 Ref_Nr, 5 to 8 the four amounts, 9 DataReport,
        ' 10 idsede, 11 idprogetto, 12 Spunta, 13 Badge, 14 NrRes, 15 NrPr, 16 Quantita. Adding or
        ' moving a column here shifts every index in this method and in FormattaDatagrid.
        Stringa_sql = "Select "
        Stringa_sql = Stringa_sql + " partitadoppia.idtransazione, "
        Stringa_sql = Stringa_sql + " gruppicoge.BudgetItem , "
        Stringa_sql = Stringa_sql + " conti.NomeConto, "
        Stringa_sql = Stringa_sql + " partitadoppia.Description, "
        Stringa_sql = Stringa_sql + " partitadoppia.Ref_Nr, "
        Stringa_sql = Stringa_sql + " partitadoppia.ImportoDepositi,"
        Stringa_sql = Stringa_sql + " partitadoppia.ImportoPrelievi, "
        Stringa_sql = Stringa_sql + " partitadoppia.euroDepositi,"
        Stringa_sql = Stringa_sql + " partitadoppia.euroPrelievi,"
        Stringa_sql = Stringa_sql + " partitadoppia.DataReport, "
        Stringa_sql = Stringa_sql + " partitadoppia.idsede, "
        Stringa_sql = Stringa_sql + " partitadoppia.idprogetto, "
        ' The cast to bit makes the loaded column Boolean, which the grid shows as a check box
        ' column.
        Stringa_sql = Stringa_sql + " Cast((partitadoppia.spunta) As Bit ) As Spunta,"
        Stringa_sql = Stringa_sql + " partitadoppia.Badge,"
        Stringa_sql = Stringa_sql + " partitadoppia.NrRes,"
        Stringa_sql = Stringa_sql + " partitadoppia.NrPr,"
        Stringa_sql = Stringa_sql + " partitadoppia.Quantita"


        Stringa_sql = Stringa_sql + " FROM "

        ' Left joins keep rows whose account or group has no match; for those rows NomeConto or
        ' BudgetItem is null instead of the row being dropped.
        Stringa_sql = Stringa_sql + " (partitadoppia LEFT JOIN "

        Stringa_sql = Stringa_sql + " Conti" _
        + " On partitadoppia.IDConto = Conti.IdConto) "
        Stringa_sql = Stringa_sql + " left JOIN gruppicoge" _
        + " On partitadoppia.idGruppo = " _
        + " gruppicoge.IDGruppo    "

        Stringa_sql = Stringa_sql + " where "
        Stringa_sql = Stringa_sql + " partitadoppia.NumeroTransazione=" & N_transizione
        Stringa_sql = Stringa_sql + " And "
        Stringa_sql = Stringa_sql + " partitadoppia.idsede=" & C_Sede

        Apri_Cs2()
        Dim tabella As New DataTable
        Command02 = cs2.CreateCommand()
        Command02.CommandText = Stringa_sql

        ' Keeps the exact query text in the shared StringaExportDataGrid2 for use outside this
        ' method.
        StringaExportDataGrid2 = Command02.CommandText

        tabella.Clear()
        ' Load reads the whole result into memory, so the table stays usable after the command and
        ' connection are released below.
        tabella.Load(Command02.ExecuteReader)
        Command02.Dispose()
        DataGrid2.InitializeLifetimeService()
        ' The table is wrapped in a BindingSource because the auto-filter header cells set below
        ' filter through the bound source rather than through the table directly.
        Dim tabella1 As New BindingSource(tabella, Nothing)

        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = tabella1

        If (Not DataGrid2.DataSource Is Nothing) Then
            Dim column As DataGridViewColumn
            For Each column In DataGrid2.Columns
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next column
        End If

        DataGrid2.RowTemplate.Height = 19

        ' The connection is closed only after loading; from here on the grid works from the
        ' in-memory table.
        Cs_close(cs2, Command02)

        ' Colours and read-only flags are applied before the headers and widths below, and both
        ' steps rely on the same column indexes.
        FormattaDatagrid()
        DataGrid2.Columns(0).Visible = False
        DataGrid2.Columns(1).HeaderText = "Budget Item"
        DataGrid2.Columns(1).Width = 80
        DataGrid2.Columns(2).HeaderText = "Conto"
        DataGrid2.Columns(2).Width = 240

        DataGrid2.Columns(3).HeaderText = "Descrizione"
        DataGrid2.Columns(3).Width = 250

        DataGrid2.Columns(4).HeaderText = "Ref_Nr"
        DataGrid2.Columns(4).Width = 100
        DataGrid2.Columns(5).HeaderText = "DARE"
        DataGrid2.Columns(5).HeaderText = "DARE"
        DataGrid2.Columns(6).HeaderText = "AVERE"
        DataGrid2.Columns(7).HeaderText = "€ DARE"
        DataGrid2.Columns(8).HeaderText = "€ AVERE"
        DataGrid2.Columns(6).Visible = True
        ' DataReport, idsede and idprogetto are hidden here, like idtransazione at index 0, but
        ' they stay in the bound table.
        DataGrid2.Columns(9).Visible = False
        DataGrid2.Columns(10).Visible = False
        DataGrid2.Columns(11).Visible = False
        DataGrid2.Columns(13).Visible = True
        DataGrid2.Columns(12).Width = 50
        DataGrid2.Columns(13).Width = 65
        ' When V_vellalor is set, NrRes and Quantita are hidden by name, so this step does not
        ' depend on column positions.
        If V_vellalor Then

            DataGrid2.Columns("NrRes").Visible = False
            DataGrid2.Columns("Quantita").Visible = False
        End If
        ' Indexes 5 to 8 are the amount columns; the format shows 1234.5 as 1,234.50, using the
        ' current culture's separators.
        For i = 5 To 8
            DataGrid2.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid2.Columns(i).Width = 90
            DataGrid2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

        ' Index 16 is Quantita; it gets the same two-decimal format in a narrower column.
        For i = 16 To 16
            DataGrid2.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid2.Columns(i).Width = 60
            DataGrid2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

        TraduciFormDataGrid_M_Partitadoppia_errori()


        On Error Resume Next

        ' Clears the default selection of the first row. When PosDgv1 holds a saved row, the grid
        ' scrolls back to PosStart1 and reselects that row; a saved position beyond the new row
        ' count raises an error that is skipped.
        DataGrid2.Rows(0).Selected = False
        If IsNt(PosDgv1) = False Then
            DataGrid2.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid2.Rows(DataGrid2.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid2.Rows(0).Selected = False

            DataGrid2.Rows(PosDgv1).Selected = True
        End If
    End Sub

    ''' <summary>
    ''' Marks editable columns white and read-only columns light yellow, using the same index sets
    ''' in both passes: 3 to 9, 12 and 14 to 16 are white and editable, while 0 to 2, 10, 11 and 13
    ''' are yellow and locked. If the grid has fewer columns, On Error Resume Next skips the missing
    ''' indexes.
    ''' </summary>
    Private Sub FormattaDatagrid()
        On Error Resume Next
        With DataGrid2
            For i = 0 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next i
            For i = 3 To 9
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next i
            For i = 12 To 12
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next i
            For i = 14 To 16
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next i
        End With
        ' The grid itself must be writable, or the per-column ReadOnly = False settings below have
        ' no effect.
        DataGrid2.ReadOnly = False
        With DataGrid2
            For i = 0 To 2 'numero colonne readonly
                .Columns(i).ReadOnly = True
            Next
            For i = 3 To 9
                .Columns(i).ReadOnly = False
            Next
            For i = 10 To 11
                .Columns(i).ReadOnly = True
            Next
            For i = 12 To 12
                .Columns(i).ReadOnly = False
            Next
            For i = 13 To 13
                .Columns(i).ReadOnly = True
            Next
            For i = 14 To 16
                .Columns(i).ReadOnly = False
            Next

        End With

    End Sub

    ''' <summary>
    ''' A checked box (CheckState 1) writes definito = 0 and an unchecked box writes 1, so the
    ''' stored flag is the inverse of the box. The update hits every row of the transaction at
    ''' Sede_Passaggio, and Ridimensiona then reloads the grid.
    ''' </summary>
    Private Sub Check3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check3.Click
        tblinput1 = "update PartitaDoppia set "



        If Check3.CheckState = 1 Then
            tblinput1 = tblinput1 + " definito = 0"

        Else

            tblinput1 = tblinput1 + " definito = 1"
        End If
        tblinput1 = tblinput1 + " Where PartitaDoppia.numerotransazione = " & N_transizione & " and idsede = " & Sede_Passaggio
        EseguiSqlComm(tblinput1)

        ' Only errors from the reload are skipped; EseguiSqlComm above runs before this statement
        ' and is not covered by it.
        On Error Resume Next

        Ridimensiona()


    End Sub

    ''' <summary>
    ''' Enter (13) and Tab (9) are consumed so the combo does not process them. The currency list is
    ''' then loaded and the site text refreshed from C_SedeComp. For a project above 10000001, focus
    ''' skips ComboSede and goes to ComboSedeAmm when UsaSedeAmm returns True, otherwise to DcBItem;
    ''' any other project goes to ComboSede.
    ''' </summary>
    Private Sub DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True

            Carica_Valuta()
            ComboSede.Text = ""
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeComp)
            If C_ProgettoRendiconto > 10000001 Then
                If UsaSedeAmm() Then
                    ComboSedeAmm.Focus()
                Else
                    DcBItem.Focus()
                End If

            Else
                ComboSede.Focus()

            End If
            End If
    End Sub

    ''' <summary>
    ''' Selecting all the text on entry makes the first keystroke replace the field's whole content.
    ''' </summary>
    Private Sub DataFattura_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataFattura.Enter
        With DataFattura
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub

    ''' <summary>
    ''' A commit with no selected value is ignored. Otherwise the site is stored in C_SedeComp,
    ''' copied into C_SedeAmm if that is still unset, and focus moves on.
    ''' </summary>
    Private Sub ComboSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles ComboSede.SelectionChangeCommitted
        If ComboSede.SelectedValue Is Nothing Then
            Exit Sub
        Else
            C_SedeComp = ComboSede.SelectedValue
            ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)
            ' VB evaluates = before And, so this reads IsNt(C_SedeAmm) And (IsNt(C_SedeComp) =
            ' False): the copy happens only when C_SedeAmm is empty and C_SedeComp is set.
            If IsNt(C_SedeAmm) And IsNt(C_SedeComp) = False Then
                C_SedeAmm = C_SedeComp
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            End If

            If UsaSedeAmm() Then
                ComboSedeAmm.Focus()
            Else
                DcBItem.Focus()
            End If
        End If
    End Sub


    ''' <summary>
    ''' For a project above 10000001, for example 10000002, the site comes from Sede_progetto and
    ''' focus leaves ComboSede at once, so the site cannot be picked by hand. With project 10000001
    ''' or no project, the combo keeps focus.
    ''' </summary>
    Private Sub ComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Enter

        If IsNt(C_ProgettoRendiconto) = False And C_ProgettoRendiconto > 10000001 Then
            C_SedeComp = Sede_progetto(C_ProgettoRendiconto)
            ' If the project has no site, the combo text is left unchanged, but focus still moves
            ' on below.
            If IsNt(C_SedeComp) = False Then

                If IsNt(C_SedeAmm) And IsNt(C_SedeComp) = False Then
                    C_SedeAmm = C_SedeComp
                    ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

                    End If
                ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeComp)
            End If

            If UsaSedeAmm() Then
                ComboSedeAmm.Focus()
            Else
                DcBItem.Focus()
            End If

        End If

    End Sub
    ''' <summary>
    ''' Enter or Tab confirms the typed site. C_SedeAmm is defaulted from C_SedeComp, as in the
    ''' selection handler, and focus moves on only when C_SedeComp is set; otherwise the key is
    ''' consumed and focus stays here.
    ''' </summary>
    Private Sub ComboSede_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If IsNt(C_SedeAmm) And IsNt(C_SedeComp) = False Then
                C_SedeAmm = C_SedeComp
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            End If

            If IsNt(C_SedeComp) = False Then
                ' Shows C_SedeAmm, which after the step above equals C_SedeComp unless it was
                ' already set.
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                If UsaSedeAmm() Then
                    ComboSedeAmm.Focus()
                Else
                    DcBItem.Focus()
                End If


            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills DcBItem from conti; the checked option button chooses the display text, the projects
    ''' and the filters. Every branch drops accounts whose ContoReport ends in .0, .00, .000 or
    ''' .0000, and the patterns are separate because '%.0' matches 4.0 but not 4.00.
    ''' </summary>
    Private Sub CaricaDcBItem()
        If Option12.Checked Then
            ' Option12 lists project 10000001 plus C_ProgettoRendiconto when set, and it is the
            ' only branch that keeps accounts referenced by tipoanagrafica.
            sql = "SELECT  "
            sql = sql + ControlChars.CrLf + " Idconto, "
            sql = sql + ControlChars.CrLf + " NomeConto + ' ' + ContoReport as NomeConto "

            sql = sql + ControlChars.CrLf + " From conti "
            sql = sql + ControlChars.CrLf + " where ("
            sql = sql + ControlChars.CrLf + " (idprogetto = 10000001) "
            sql = sql + ControlChars.CrLf + " and not (contoreport like '%.0')"
            sql = sql + ControlChars.CrLf + " and not (contoreport like '%.00')"
            sql = sql + ControlChars.CrLf + " and not (contoreport like '%.000')"
            sql = sql + ControlChars.CrLf + " and not (contoreport like '%.0000')"
            sql = sql + ControlChars.CrLf + " )"

            ' Accounts of the selected project are OR-ed in with only the '%.0' exclusion, so a
            ' project account such as 5.00 stays in the list.
            If IsNt(C_ProgettoRendiconto) = False Then
                sql = sql + ControlChars.CrLf + " or "
                sql = sql + ControlChars.CrLf + " ("
                sql = sql + ControlChars.CrLf + " (idprogetto =  " & C_ProgettoRendiconto & ") "
                sql = sql + ControlChars.CrLf + " and not (contoreport like '%.0')"
                sql = sql + ControlChars.CrLf + " )"
            End If

            sql = sql + ControlChars.CrLf + " ORDER BY NomeConto + ' ' + ContoReport"
        ElseIf Option10.Checked Then
            ' Option10 puts ContoReport first and sorts by it, and it lists a single project:
            ' C_ProgettoRendiconto, or 10000001 when none is set.
            sql = "SELECT  "
            sql = sql + ControlChars.CrLf + " Idconto, "
            sql = sql + ControlChars.CrLf + " ContoReport + ' ' + NomeConto as NomeConto "
            sql = sql + ControlChars.CrLf + " From conti "
            sql = sql + ControlChars.CrLf + " where ("
            sql = sql + ControlChars.CrLf + " idprogetto =  "
            If IsNt(C_ProgettoRendiconto) Then
                sql = sql + ControlChars.CrLf + " 10000001"
            Else : sql = sql & C_ProgettoRendiconto

            End If
            ' Accounts that have a row in tipoanagrafica are left out.
            sql = sql + ControlChars.CrLf + " and not exists (select idconto from tipoanagrafica T"
            sql = sql + ControlChars.CrLf + " where t.idconto = conti.idconto)"
            sql = sql + ControlChars.CrLf + " and not (contoreport like '%.0')"
            sql = sql + ControlChars.CrLf + " and not (contoreport like '%.00')"
            sql = sql + ControlChars.CrLf + " and not (contoreport like '%.000')"
            sql = sql + ControlChars.CrLf + " and not (contoreport like '%.0000')"
            sql = sql + ControlChars.CrLf + " )"

            sql = sql + ControlChars.CrLf + " ORDER BY ContoReport + ' ' + NomeConto"
        ElseIf Option11.Checked Then
            ' Option11 uses the same single-project filter as Option10 but puts NomeConto first.
            sql = "SELECT  "
            sql = sql + ControlChars.CrLf + " Idconto, "
            sql = sql + ControlChars.CrLf + " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql + ControlChars.CrLf + " From conti "
            sql = sql + ControlChars.CrLf + " where ("
            sql = sql + ControlChars.CrLf + " idprogetto =  "
            If IsNt(C_ProgettoRendiconto) Then
                sql = sql + ControlChars.CrLf + " 10000001"
            Else : sql = sql & C_ProgettoRendiconto

            End If
            sql = sql + ControlChars.CrLf + " and not exists (select idconto from tipoanagrafica T"
            sql = sql + ControlChars.CrLf + " where t.idconto = conti.idconto)"
            sql = sql + ControlChars.CrLf + " and not (contoreport like '%.0')"
            sql = sql + ControlChars.CrLf + " and not (contoreport like '%.00')"
            sql = sql + ControlChars.CrLf + " and not (contoreport like '%.000')"
            sql = sql + ControlChars.CrLf + " and not (contoreport like '%.0000')"
            sql = sql + ControlChars.CrLf + " )"

            sql = sql + ControlChars.CrLf + " ORDER BY NomeConto + ' ' + ContoReport"
        Else
            ' The default branch combines the two-project rule of Option12 with the tipoanagrafica
            ' exclusion of Option10 and Option11.
            sql = "SELECT  "
            sql = sql + ControlChars.CrLf + " Idconto, "
            sql = sql + ControlChars.CrLf + " NomeConto + ' ' + ContoReport as NomeConto "

            sql = sql + ControlChars.CrLf + " From conti "
            sql = sql + ControlChars.CrLf + " where ("
            sql = sql + ControlChars.CrLf + " (idprogetto = 10000001) "
            sql = sql + ControlChars.CrLf + " and not exists (select idconto from tipoanagrafica T"
            sql = sql + ControlChars.CrLf + " where t.idconto = conti.idconto)"
            sql = sql + ControlChars.CrLf + " and not (contoreport like '%.0')"
            sql = sql + ControlChars.CrLf + " and not (contoreport like '%.00')"
            sql = sql + ControlChars.CrLf + " and not (contoreport like '%.000')"
            sql = sql + ControlChars.CrLf + " and not (contoreport like '%.0000')"
            sql = sql + ControlChars.CrLf + " )"

            If IsNt(C_ProgettoRendiconto) = False Then
                sql = sql + ControlChars.CrLf + " or "
                sql = sql + ControlChars.CrLf + " ("
                sql = sql + ControlChars.CrLf + " (idprogetto =  " & C_ProgettoRendiconto & ") "
                sql = sql + ControlChars.CrLf + " and not exists (select idconto from tipoanagrafica T"
                sql = sql + ControlChars.CrLf + " where t.idconto = conti.idconto)"
                sql = sql + ControlChars.CrLf + " and not (contoreport like '%.0')"
                sql = sql + ControlChars.CrLf + " )"
            End If

            sql = sql + ControlChars.CrLf + " ORDER BY NomeConto + ' ' + ContoReport"
        End If



        ' Each query aliases its display text as NomeConto, which CaricaCB uses as the display
        ' member, with Idconto as the value.
        CaricaCB(DcBItem, sql, "Nomeconto", "idconto")
        ' Reselects the stored account by its text in the same order as the listed items, and a
        ' failed lookup is skipped.
        On Error Resume Next
        If IsNt(C_Conto) = False Then
            If Not Option12.Checked AndAlso Option10.Checked Then
                DcBItem.Text = CaricaValore("conti", "contoreport + ' ' + nomeconto", "idconto", C_Conto)
            Else
                DcBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
            End If
        End If

    End Sub


    ''' <summary>
    ''' Shows the current currency, or takes it from the transaction's own rows when none is set.
    ''' The grouping returns each non-null idValuta once and only the first is used, so a
    ''' transaction with several currencies takes whichever the database returns first.
    ''' </summary>
    Private Sub Visualizza_Valuta()

        If IsNt(C_Valuta) = False Then

            DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)

        Else
            TblInput = "Select idValuta from partitadoppia where not idValuta is null and NumeroTransazione = " & N_transizione & " and idsede = " & Sede_Passaggio & "  group by idValuta"

            rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' When no row has a currency, MoveFirst and the field read fail and are skipped, so
            ' C_Valuta stays unset for the lookup below. Errors from Open above are not covered by
            ' this statement.
            On Error Resume Next
            rrcd0.MoveFirst()
            C_Valuta = rrcd0.Fields("IdValuta").Value
            rrcd0.Close()

            DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)

        End If

    End Sub


    ''' <summary>
    ''' Fills DCValute with every currency ordered by description and reselects C_Valuta when it is
    ''' set; the site text is refreshed first only when a project is set.
    ''' </summary>
    Private Sub Carica_Valuta()
        If IsNt(C_ProgettoRendiconto) = False Then
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeComp)
        End If
        CaricaCB(DCValute, "select id,descrizione from valute order by descrizione", "Descrizione", "ID")
        If IsNt(C_Valuta) = False Then

            DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)

        End If

    End Sub

    ''' <summary>
    ''' A commit with no selected value is ignored. A chosen currency enables Importodepositi and
    ''' moves focus to it.
    ''' </summary>
    Private Sub DCValute_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DCValute.SelectionChangeCommitted
        If DCValute.SelectedValue Is Nothing Then
            Exit Sub
        Else
            C_Valuta = DCValute.SelectedValue
            DCValute.Text = DCValute.GetItemText(DCValute.SelectedItem)
            If IsNt(C_Valuta) = False Then
                Importodepositi.Enabled = True
                Importodepositi.Focus()

            End If
        End If
    End Sub

    ''' <summary>
    ''' Entering the combo resolves the currency in order: the stored one, else the first one found
    ''' in the transaction, else id 1001. All the text is then selected, so typing replaces it.
    ''' </summary>
    Private Sub DCValute_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCValute.Enter
        Visualizza_Valuta()
        If IsNt(C_Valuta) Then C_Valuta = 1001
        DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
        With DCValute
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    ''' <summary>
    ''' Enter or Tab moves on to Importodepositi only when a currency is set; without one the key is
    ''' consumed and focus stays in the combo.
    ''' </summary>
    Private Sub DCValute_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DCValute.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True


            If IsNt(C_Valuta) = False Then
                Importodepositi.Enabled = True
                Importodepositi.Focus()

            End If



        End If


    End Sub
End Class
