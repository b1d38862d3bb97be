' Fills a read-only grid with rows from a per-machine temporary ledger table, joined to projects
' and two site lookups, and copies values into the editing controls from the selected grid row,
' from a row of a second grid, or from a source record in partitadoppia. RidimensionaTemp builds
' the query and lays out DataGrid1 by column position, choosing euro or other-currency amount
' columns from C_ValutaOrigine, which VisualizzaOrigine sets from the source record along with
' C_Valuta. Visualizza and VisualizzaDebito then fill Importo, project and site controls, sharing
' N_riga, C_Progetto, C_SedeC and C_SedeAmm with the rest of the form. Reads through ADODB use the
' connection cn, while the grid load uses the ADO.NET connection cs.
Imports System.Data
Imports System.Data.SqlClient
Imports ADODB

Partial Friend Class M_Partitadoppia_RipartisciPatr
    Inherits System.Windows.Forms.Form

    'posizionamento Data1
    'variabile per stampare la tabella con le opzione filtro.

    Private Sub RidimensionaTemp()
        '*************************************************************
        'IMPOSTAZIONI PROGRAMMATORE
        'Routine che gestisce l'aspetto del data set. Inserire i campi della query
        'Select nel datagrid , mettere le intestazioni etc....
        '*************************************************************

        On Error Resume Next
        'Disabilito il refresh del datagrid e metto in lettura
        'per poter utilizzare i cambi colore
        DataGrid2.ReadOnly = True

        ' When C_ValutaOrigine is 1001 the query reads the euro amount columns, and any other
        ' value reads the Importo columns. Both branches keep the same column order, so the
        ' index-based grid setup below works for either.
        If C_ValutaOrigine = 1001 Then
            Label21.Text = "Ripartizione pagamenti tra i progetti  -  €"
            TblInput = "SELECT "
            ' The table name is TempLgg with NomePc appended, so each machine works on its own
            ' temporary table.
            TblInput = TblInput & " TempLgg" & NomePc & ".IDTransazione, "
            TblInput = TblInput & " Progetti.titolobreve, "
            TblInput = TblInput & " B.città as Sede, "
            TblInput = TblInput & " C.città as SedeAmm, "
            TblInput = TblInput & " TempLgg" & NomePc & ".Description, "
            TblInput = TblInput & " TempLgg" & NomePc & ".Ref_Nr, "
            TblInput = TblInput & " TempLgg" & NomePc & ".euroDepositi, "
            TblInput = TblInput & " TempLgg" & NomePc & ".euroPrelievi, "
            TblInput = TblInput & " TempLgg" & NomePc & ".DataReport"
            TblInput = TblInput & " FROM "
            TblInput = TblInput & " TempLgg" & NomePc & " "
            ' LEFT JOINs keep temp rows that have no project or site, which show blank cells.
            ' elencosedi is joined twice, as B for the site of competence and C for the
            ' administrative site.
            TblInput = TblInput & " LEFT JOIN progetti ON TempLgg" & NomePc & ".IDprogettorendiconto = progetti.id "
            TblInput = TblInput & " LEFT JOIN elencosedi B ON TempLgg" & NomePc & ".idsedecompetenza = B.IDsede"
            TblInput = TblInput & " LEFT JOIN elencosedi C ON TempLgg" & NomePc & ".idsedeamm = C.IDsede"
        Else
            Label21.Text = "Ripartizione pagamenti tra i progetti  - Valute diverse da €"
            TblInput = "SELECT "
            TblInput = TblInput & " TempLgg" & NomePc & ".IDTransazione, "
            TblInput = TblInput & " Progetti.titolobreve, "
            TblInput = TblInput & " B.città as Sede, "
            TblInput = TblInput & " C.città as SedeAmm, "
            TblInput = TblInput & " TempLgg" & NomePc & ".Description, "
            TblInput = TblInput & " TempLgg" & NomePc & ".Ref_Nr, "
            TblInput = TblInput & " TempLgg" & NomePc & ".ImportoDepositi, "
            TblInput = TblInput & " TempLgg" & NomePc & ".ImportoPrelievi, "
            TblInput = TblInput & " TempLgg" & NomePc & ".DataReport"
            TblInput = TblInput & " FROM "
            TblInput = TblInput & " TempLgg" & NomePc & " "
            TblInput = TblInput & " LEFT JOIN progetti ON TempLgg" & NomePc & ".IDprogettorendiconto = progetti.id "
            TblInput = TblInput & " LEFT JOIN elencosedi B ON TempLgg" & NomePc & ".idsedecompetenza = B.IDsede"
            TblInput = TblInput & " LEFT JOIN elencosedi C ON TempLgg" & NomePc & ".idsedeamm = C.IDsede"
        End If
        ' The ordering is added after the If, so it applies to both currency branches.
        TblInput = TblInput & " Order by "
        TblInput = TblInput & " Progetti.titolobreve, "
        TblInput = TblInput & " B.città , "
        TblInput = TblInput & " C.città  "

        ' From here errors jump to L0, which shows the message and resumes at the next statement,
        ' so a failing step is skipped rather than ending the routine.
        On Error GoTo L0
        Apri_Cs()
        Dim PrimoTable1 As DataTable = New DataTable
        Command01 = cs.CreateCommand
        Command01.CommandText = TblInput
        ' Keeps a copy of the SQL text in StringaExportDataGrid1 before the command is disposed.
        StringaExportDataGrid1 = Command01.CommandText

        PrimoTable1.Clear()
        ' Load reads the whole result into the DataTable, so the command can be disposed and the
        ' connection closed without emptying the grid.
        PrimoTable1.Load(Command01.ExecuteReader())
        Command01.Dispose()

        DataGrid1.InitializeLifetimeService()
        Dim bindingSource1 As BindingSource = New BindingSource()
        bindingSource1.DataSource = PrimoTable1
        'rendo modificabili le colonne
        DataGrid1.ReadOnly = False

        ' Binding through a BindingSource gives the auto-filter header cells a source they can
        ' filter.
        DataGrid1.DataSource = bindingSource1

        If (Not DataGrid1.DataSource Is Nothing) Then
            For Each column As DataGridViewColumn In DataGrid1.Columns
                ' Each header cell is wrapped in an auto-filter cell built from the original
                ' header.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid1.RowTemplate.Height = 19

        Cs_close(cs, Command01)
        Dim UltimoP As Integer = DataGrid1.Columns.Count - 1
        ' Every column is locked right after the grid is set editable, so no cell can be edited
        ' even though the grid itself is not read-only.
        For i = 0 To UltimoP
            DataGrid1.Columns(i).ReadOnly = True
        Next
        ' Indexes follow the SELECT order: 0 is IDTransazione, hidden but read as Cells(0) by
        ' Visualizza. 6 and 7 are the deposit and withdrawal amounts shown as DARE and AVERE, and
        ' 8 is DataReport, hidden.
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).HeaderText = "Progetto"
        DataGrid1.Columns(1).Width = 160
        DataGrid1.Columns(2).HeaderText = "Sede"
        DataGrid1.Columns(2).Width = 120
        DataGrid1.Columns(3).HeaderText = "Sede Amm."
        DataGrid1.Columns(3).Width = 120
        DataGrid1.Columns(4).HeaderText = "Descrizione"
        DataGrid1.Columns(4).Visible = False
        DataGrid1.Columns(5).HeaderText = "Ref_Nr"
        DataGrid1.Columns(5).Visible = False
        DataGrid1.Columns(6).HeaderText = "DARE"
        DataGrid1.Columns(7).HeaderText = "AVERE"
        DataGrid1.Columns(8).Visible = False

        For i = 6 To 7
            ' Two decimals with grouping in the current culture, e.g. 1234.5 shows as 1,234.50
            ' with English separators.
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 90
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next i
        'Disabilito l'inserimento
        For i = 1 To 8
            DataGrid1.Columns(i).ReadOnly = True
        Next i
        'Posiziono sulla riga precedente
        On Error Resume Next
        ' With Resume Next active, an empty grid makes these row accesses fail silently instead of
        ' stopping the routine.
        DataGrid1.Rows(0).Selected = False

        ' Restores the earlier scroll position from PosStart1 and reselects row PosDgv1.
        ' Out-of-range values are skipped by the error handler.
        If Not IsNt(PosDgv1) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex()).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If
        ' Translation runs after headers are set, so it acts on the final column layout.
        TraduciFormDataGrid_M_Partitadoppia_RipartisciPatr()
        Exit Sub
L0:
        ' Shows the error text and continues with the statement after the one that failed.
        MsgBox(Err.Description)
        Resume Next
    End Sub

    Private Sub Prepara_inserimento()
        ' Setting N_riga to 0 leaves no temp-table transaction id selected, the same state
        ' VisualizzaDebito sets.
        Azzera()
        N_riga = 0
        DcProgetto.Focus()
    End Sub

    Private Sub Visualizza()
        Dim Rs As New Recordset
        If IsNt(DataGrid1.Rows.Count) Then
            Exit Sub
        End If
        ' Takes IDTransazione from hidden column 0 of the current row, then reloads that row from
        ' the temp table to fill the controls.
        N_riga = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value
        If IsNt(N_riga) Then
            Exit Sub
        Else
            Rs.Open("Select * from TempLgg" & NomePc & " where idtransazione=" & N_riga, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            ' C_Valuta, set by VisualizzaOrigine, picks the deposit column. Only deposits go into
            ' Importo, and a null amount leaves the previous Importo text unchanged.
            If C_Valuta = 1001 Then
                If IsNumeric(Rs.Fields("euroDepositi").Value) Then
                    Importo.Text = FormatNumber(Rs.Fields("euroDepositi").Value, 2)
                End If
            Else
                If IsNumeric(Rs.Fields("ImportoDepositi").Value) Then
                    Importo.Text = FormatNumber(Rs.Fields("ImportoDepositi").Value, 2)
                End If
            End If

            ' C_ProgettoRendiconto mirrors C_Progetto. The displayed title comes from
            ' CaricaValore, given table, shown column, key column and id.
            If Not IsNt(Rs.Fields("IDprogettorendiconto").Value) Then
                C_Progetto = Rs.Fields("IDprogettorendiconto").Value
                C_ProgettoRendiconto = C_Progetto
                DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
            End If

            ' Null ids skip the lookup, so the combo keeps whatever text it had before.
            If Not IsNt(Rs.Fields("idsedecompetenza").Value) Then
                C_SedeC = Rs.Fields("idsedecompetenza").Value
                ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
            End If

            If Not IsNt(Rs.Fields("idsedeamm").Value) Then
                C_SedeAmm = Rs.Fields("idsedeamm").Value

                If Not IsNt(C_SedeAmm) Then
                    ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                End If

            End If

            Rs.Close()
        End If

    End Sub

    Private Sub VisualizzaDebito()
        If IsNt(DataGrid2.Rows.Count) Then
            Exit Sub
        End If
        On Error Resume Next
        ' Saves the scroll position and current row of DataGrid2. PosDgv2 is zeroed first so it
        ' stays 0 if CurrentRow is Nothing and the next read fails under Resume Next.
        PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv2 = 0
        PosDgv2 = DataGrid2.CurrentRow.Index
        ' Unlike Visualizza, no transaction id is kept, and the values come straight from the grid
        ' cells rather than the database.
        N_riga = 0

        On Error Resume Next
        ' The dates are copied from the Origine controls that VisualizzaOrigine filled, not from
        ' DataGrid2.
        Data.Text = DataOrigine.Text
        Data_report.Text = DatareportOrigine.Text
        ' Importo takes the row's saldo with two decimals, e.g. 1500 becomes 1,500.00 in an
        ' English culture. A non-numeric saldo leaves Importo as it was.
        If IsNumeric(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("saldo").Value) Then
            Importo.Text = FormatNumber(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("saldo").Value, 2)
        End If
        If Not IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idprogettorendiconto").Value) Then
            C_Progetto = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idprogettorendiconto").Value
            C_ProgettoRendiconto = C_Progetto
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
        End If

        If Not IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idsedecompetenza").Value) Then
            C_SedeC = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idsedecompetenza").Value

            If Not IsNt(C_SedeC) Then
                ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
            End If

        End If

        If Not IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idsedeamm").Value) Then
            C_SedeAmm = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idsedeamm").Value

            If Not IsNt(C_SedeAmm) Then
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            End If

        End If

    End Sub

    Private Sub VisualizzaOrigine()
        Dim Rs As New Recordset
        If Not IsNt(DataGrid2.Rows.Count) Then
            On Error Resume Next
            ' Saves DataGrid2's position only when it has rows. A missing current row is skipped
            ' by Resume Next.
            PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
            PosDgv2 = 0
            PosDgv2 = DataGrid2.CurrentRow.Index
        End If
        ' N_riga takes the source transaction id, and nothing is loaded when it is null.
        N_riga = Id_Transazione
        If IsNt(N_riga) Then
            Exit Sub
        Else
            Rs.Open("Select * from partitadoppia where idtransazione=" & Id_Transazione, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            ' DataReport and dataTransazione fill both the editable fields and the Origine copies.
            ' VisualizzaDebito later copies the Origine values back into the editable fields.
            Data_report.Text = Rs.Fields("DataReport").Value
            DatareportOrigine.Text = Rs.Fields("DataReport").Value

            Data.Text = Rs.Fields("dataTransazione").Value
            DataOrigine.Text = Rs.Fields("dataTransazione").Value

            If Not IsNt(Rs.Fields("IdGruppo").Value) Then
                C_IdGruppoOrigine = Rs.Fields("IdGruppo").Value
            End If

            If Not IsNt(Rs.Fields("idContatto").Value) Then
                C_contattoOrigine = Rs.Fields("idContatto").Value
                ContattoOrigine.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", Rs.Fields("idContatto").Value)
            End If

            If Not IsNt(Rs.Fields("idconto").Value) Then
                C_ContoOrigine = Rs.Fields("idconto").Value
                BudgetItemOrigine.Text = CaricaValore("conti", "nomeconto", "idconto", Rs.Fields("idconto").Value)
            End If

            If Not IsNt(Rs.Fields("IdValuta").Value) Then
                ' C_Valuta follows the source currency. This drives the amount column in
                ' Visualizza, and C_ValutaOrigine drives the query in RidimensionaTemp.
                C_ValutaOrigine = Rs.Fields("IdValuta").Value
                ValutaOrigine.Text = ""
                ValutaOrigine.Text = CaricaValore("valute", "descrizione", "id", Rs.Fields("IdValuta").Value)
                C_Valuta = C_ValutaOrigine
            End If
            ' C_Donor is reset to 0 so a previous record's value does not carry over when
            ' idprogettoadmin is null.
            C_Donor = 0
            If Not IsNt(Rs.Fields("idprogettoadmin").Value) Then
                C_Donor = Rs.Fields("idprogettoadmin").Value
            End If

            ' Withdrawals fill DareOrigine and deposits fill AvereOrigine, from the euro columns
            ' when C_Valuta is 1001 and from the Importo columns otherwise.
            If C_Valuta = 1001 Then
                If IsNumeric(Rs.Fields("europrelievi").Value) Then
                    DareOrigine.Text = FormatNumber(Rs.Fields("europrelievi").Value, 2)
                End If

                If IsNumeric(Rs.Fields("eurodepositi").Value) Then
                    AvereOrigine.Text = FormatNumber(Rs.Fields("eurodepositi").Value, 2)
                End If
            Else

                If IsNumeric(Rs.Fields("importoprelievi").Value) Then
                    DareOrigine.Text = FormatNumber(Rs.Fields("importoprelievi").Value, 2)
                End If

                If IsNumeric(Rs.Fields("importodepositi").Value) Then
                    AvereOrigine.Text = FormatNumber(Rs.Fields("importodepositi").Value, 2)
                End If
            End If

            If Not IsNt(Rs.Fields("Description").Value) Then
                C_descrizione = Rs.Fields("Description").Value
                Description.Text = Rs.Fields("Description").Value
            End If

            ' Only the id is stored here, and DcProgetto is not filled from the source record.
            If Not IsNt(Rs.Fields("idprogettorendiconto").Value) Then
                C_Progetto = Rs.Fields("idprogettorendiconto").Value
            End If


            ' The administrative site fills the original label, the editable combo and C_SedeAmm,
            ' so editing starts from the source's site.
            If Not IsNt(Rs.Fields("idsedeamm").Value) Then
                C_sedeAmmOrigine = Rs.Fields("idsedeamm").Value
                C_SedeAmm = C_sedeAmmOrigine

                If Not IsNt(C_sedeAmmOrigine) Then
                    sedeAmmOriginale.Text = CaricaValore("elencosedi", "città", "idsede", C_sedeAmmOrigine)
                    ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_sedeAmmOrigine)
                End If
            End If

            ' Uses C_SedeCompetenzaOrigine as it already stands; this record's idsedecompetenza is
            ' not read here.
            If Not IsNt(C_SedeCompetenzaOrigine) Then
                SedeCompetenzaOrigine.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenzaOrigine)
            End If

            Rs.Close()
        End If
    End Sub
End Class
