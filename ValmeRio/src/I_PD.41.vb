' Manages the detail rows of the table named by Tabella_Percipienti: it fills the account combo,
' shows the rows in RADataGrid1, copies the selected row into the edit controls, saves edits or
' new rows, and recomputes the gross, Irpef and net figures. A save runs RASalvaDett, which writes
' through the shared ADODB recordset rrcd1, then reloads the grid and calls RATotale_Percipienti.
' That in turn stores the Irpef total in the per-PC temporary table through RASalvaIrpefTemp,
' which expects RACaricaIrpefTemp to have created that table. Each method that opens rrcd1 closes
' it before the next one opens it. The module-level sql, PD_ProgR, PD_ContoSpese and PD_IdPerDett
' carry state between the methods.
Imports System.Math
Imports ADODB
Imports System.IO.StreamReader
Imports System.Data.SqlClient


Partial Class I_PD
    Inherits System.Windows.Forms.Form

    '-----------------------------------

    Private Sub RACaricaBItem()
        '-------------+
        '| CARICA CB |
        '-------------+

        If RAOption12.Checked = True Then
            ' RAOption12 and the final Else branch build the same query: accounts of project
            ' 10000001, plus those of PD_ProgR when it is set, labelled name first. Accounts
            ' listed in TipoAnagrafica and accounts whose ContoReport ends in '.0' are excluded.
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " (idprogetto = 10000001) "
            sql = sql & vbCrLf & " and not exists (select idconto from TipoAnagrafica T"
            sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " )"

            ' The OR adds a second parenthesised group with the same exclusions, so both projects
            ' are filtered alike; e.g. a PD_ProgR of 10000005 lists the accounts of 10000001 and
            ' of 10000005.
            If Not IsNt(PD_ProgR) Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " ("
                sql = sql & vbCrLf & " (idprogetto =  " & PD_ProgR & ") "
                sql = sql & vbCrLf & " and not exists (select idconto from TipoAnagrafica T"
                sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
                sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                sql = sql & vbCrLf & " )"
            End If
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        Else
            ' RAOption10 labels and sorts by ContoReport first and limits the list to one project:
            ' PD_ProgR, or 10000001 when PD_ProgR is unset.
            If RAOption10.Checked = True Then
                sql = "SELECT  "
                sql = sql & vbCrLf & " Idconto, "
                sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
                sql = sql & vbCrLf & " From conti "

                sql = sql & vbCrLf & " where ("
                sql = sql & vbCrLf & " idprogetto =  "
                If IsNt(PD_ProgR) Then
                    sql = sql & vbCrLf & " 10000001"
                Else
                    ' Appended right after 'idprogetto =' so the number completes that comparison.
                    sql = sql & PD_ProgR
                End If
                sql = sql & vbCrLf & " and not exists (select idconto from TipoAnagrafica T"
                sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
                sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                sql = sql & vbCrLf & " )"
                sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
            Else
                ' RAOption11 uses the same single-project filter as RAOption10 but keeps the
                ' name-first label and order.
                If RAOption11.Checked = True Then
                    sql = "SELECT  "
                    sql = sql & vbCrLf & " Idconto, "
                    sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
                    sql = sql & vbCrLf & " From conti "
                    sql = sql & vbCrLf & " where ("
                    sql = sql & vbCrLf & " idprogetto =  "
                    If IsNt(PD_ProgR) Then
                        sql = sql & vbCrLf & " 10000001"
                    Else
                        sql = sql & PD_ProgR
                    End If
                    sql = sql & vbCrLf & " and not exists (select idconto from TipoAnagrafica T"
                    sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
                    sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                    sql = sql & vbCrLf & " )"
                    sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"


                Else
                    sql = "SELECT  "
                    sql = sql & vbCrLf & " Idconto, "
                    sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
                    sql = sql & vbCrLf & " From conti "
                    sql = sql & vbCrLf & " where ("
                    sql = sql & vbCrLf & " (idprogetto = 10000001) "
                    sql = sql & vbCrLf & " and not exists (select idconto from TipoAnagrafica T"
                    sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
                    sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                    sql = sql & vbCrLf & " )"

                    If Not IsNt(PD_ProgR) Then
                        sql = sql & vbCrLf & " or "
                        sql = sql & vbCrLf & " ("
                        sql = sql & vbCrLf & " (idprogetto =  " & PD_ProgR & ") "
                        sql = sql & vbCrLf & " and not exists (select idconto from TipoAnagrafica T"
                        sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
                        sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                        sql = sql & vbCrLf & " )"
                    End If

                    sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
                End If
            End If
        End If

        ' The combo displays the NomeConto alias and keys on idconto; its text is then set to the
        ' label of PD_ContoSpese.
        CaricaCB(RADcBItem, sql, "NomeConto", "idconto")
        On Error Resume Next
        RADcBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoSpese)

    End Sub
    ''' <summary>
    ''' Resets the Irpef state and rebuilds the per-PC table PercipientiIrpef plus NomePc from
    ''' scratch, leaving it with one zeroed row.
    ''' </summary>
    Private Sub RACaricaIrpefTemp()
        '--------------------------------
        On Error Resume Next
        PD_ArrIrpef = 0
        RAIrpef.Text = FormatNumber(0, 2)
        '--------------------------------
        For i = 0 To 0
            PD_ArrIrpef = 0
        Next
        On Error Resume Next
        ' The drop fails when the table does not exist yet; On Error Resume Next lets the create
        ' still run.
        sql = "drop TABLE PercipientiIrpef" & NomePc
        EseguiSqlComm(sql)
        sql = "CREATE TABLE PercipientiIrpef" & NomePc
        sql = sql & vbCrLf & " ("
        ' IDENTITY(1,1) on a freshly created table gives the seed row IdAutonumber 1, the key
        ' RASalvaIrpefTemp selects.
        sql = sql & vbCrLf & " IdAutonumber int NOT NULL IDENTITY (1, 1),"
        sql = sql & vbCrLf & " IdPercipienti int NULL ,"
        sql = sql & vbCrLf & " idConto int not NULL default 0,"
        sql = sql & vbCrLf & " ImportoDare decimal(18,2) not NULL default 0,"
        sql = sql & vbCrLf & " ImportoAvere decimal(18,2) not NULL default 0,"
        sql = sql & vbCrLf & "  RANrTr int NULL ,"
        sql = sql & vbCrLf & "  idSede int NULL ,"
        sql = sql & vbCrLf & " Comodoautonumbersede int  NULL,"
        sql = sql & vbCrLf & " idsedelocale int  NULL "
        sql = sql & vbCrLf & " ) "
        EseguiSqlComm(sql)
        i = -1

        With rrcd1
            .Open("select * from PercipientiIrpef" & NomePc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' The loop runs once, inserting a single row; RANrTr and idSede are not set and stay
            ' NULL.
            For i = 0 To 0
                .AddNew()

                .Fields("IdPercipienti").Value = 0
                .Fields("idconto").Value = 0
                .Fields("ImportoDare").Value = 0
                .Fields("ImportoAvere").Value = 0
                .Fields("ComodoAutoNumberSede").Value = 0
                .Fields("idsedelocale").Value = 0

                .Update()
            Next
            .Close()
        End With
    End Sub
'======================================================================
    Private Sub RASalvaIrpefTemp()
        '----------------------------------
        On Error Resume Next

        ' Selects the seed row created by RACaricaIrpefTemp.
        TblInput = "select * from PercipientiIrpef" & NomePc & " where idautonumber = 1"

        With rrcd1
            .Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            ' If that row is missing, a new one is added so the assignments below still have a
            ' record to write.
            If .EOF Then
                .AddNew()
            End If

            .Fields("idconto").Value = PD_ArrIrpef
            .Fields("ImportoAvere").Value = 0
            .Fields("ImportoDare").Value = 0

            ' The displayed text is parsed with CDbl under the current culture, then held as
            ' Decimal.
            Dim importoIrpef As Decimal = CDec(CDbl(RAIrpef.Text))
            ' Positive Irpef is booked as Avere; zero or negative goes to Dare with its sign
            ' flipped, e.g. 150.00 gives Avere 150.00, and -20.00 gives Dare 20.00.
            Select Case importoIrpef
                Case Is > 0

                    .Fields("ImportoDare").Value = 0
                    .Fields("ImportoAvere").Value = importoIrpef

                Case Else

                    .Fields("ImportoDare").Value = importoIrpef * (-1)
                    .Fields("ImportoAvere").Value = 0

            End Select

            .Update()

            .Close()
        End With


    End Sub
    ''' <summary>
    ''' Copies the grid's current row into the edit controls and shared fields, storing its
    ''' IdAutonumber in PD_IdPerDett, the key RASalvaDett uses to pick the row to update.
    ''' </summary>
    Private Sub RAVisualizza_dettaglio()

        On Error Resume Next
        ' Cleared first, so a row without IdAutonumber leaves it at 0 and loads nothing else.
        PD_IdPerDett = 0

        If RADataGrid1 Is Nothing Then Exit Sub

        If Not IsNt(RADataGrid1.Rows(RADataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value) Then
            PD_IdPerDett = RADataGrid1.Rows(RADataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value
        Else
            Exit Sub
        End If

        If Not IsNt(RADataGrid1.Rows(RADataGrid1.CurrentRow.Index).Cells("idconto").Value) Then
            PD_ContoSpese = RADataGrid1.Rows(RADataGrid1.CurrentRow.Index).Cells("idconto").Value

            ' PD_ProgR is taken from the row, then replaced by the account's linked project only
            ' when Progetto_Collegato returns more than 10000001.
            PD_ProgR = RADataGrid1.Rows(RADataGrid1.CurrentRow.Index).Cells("idprogetto").Value
            ' A local copy is passed and written back, so any change the call makes to its
            ' argument reaches PD_ContoSpese.
            Dim conto As Double = PD_ContoSpese
            Dim Progetto As Double = Progetto_Collegato(conto)
            PD_ContoSpese = conto

            If Progetto > 10000001 Then
                PD_ProgR = Progetto
            End If

            ' The combo is reloaded after PD_ProgR is settled because RACaricaBItem filters
            ' accounts by that project.
            RACaricaBItem()
            RADcBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoSpese)
            RADcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
        End If

        If Not IsNt(RADataGrid1.Rows(RADataGrid1.CurrentRow.Index).Cells("eurodepositi").Value) Then
            RAImporto.Text = FormatNumber(RADataGrid1.Rows(RADataGrid1.CurrentRow.Index).Cells("eurodepositi").Value, 2)
        End If

        If Not IsNt(RADataGrid1.Rows(RADataGrid1.CurrentRow.Index).Cells("AliquotaIrpef").Value) Then
            RAAlIrpef.Text = FormatNumber(RADataGrid1.Rows(RADataGrid1.CurrentRow.Index).Cells("AliquotaIrpef").Value, 2)
        End If
        If Not IsNt(RADataGrid1.Rows(RADataGrid1.CurrentRow.Index).Cells("Description").Value) Then
            RADescription.Text = RADataGrid1.Rows(RADataGrid1.CurrentRow.Index).Cells("Description").Value
        End If

        On Error Resume Next

        ' Multiplying by -1 turns a True value (-1 in Visual Basic) into 1, CheckState.Checked,
        ' and False into Unchecked; RASalvaDett applies the reverse mapping.
        RACheck1.CheckState = RADataGrid1.Rows(RADataGrid1.CurrentRow.Index).Cells("impiva").Value * (-1)

        If Not IsNt(RADataGrid1.Rows(RADataGrid1.CurrentRow.Index).Cells("Ref_Nr").Value) Then
            RARef_Nr.Text = RADataGrid1.Rows(RADataGrid1.CurrentRow.Index).Cells("Ref_Nr").Value
        End If
    End Sub

    ''' <summary>
    ''' Enables the controls used to enter or edit a detail row.
    ''' </summary>
    Private Sub RAPrepara_inserimento()

        RADcBItem.Enabled = True
        RADescription.Enabled = True
        RAImporto.Enabled = True
        RARef_Nr.Enabled = True


    End Sub


    ''' <summary>
    ''' Reloads RADataGrid1 from Tabella_Percipienti. The inner joins drop any row whose account,
    ''' project or account group has no match, so such rows are neither shown nor selectable.
    ''' </summary>
    Private Sub RARidimensionaDett()

        sql = "SELECT T.IdPercipientiPaga, "
        sql = sql & vbCrLf & " T.idprogetto, "
        sql = sql & vbCrLf & " P.titolobreve, "
        sql = sql & vbCrLf & " T.idconto, "
        sql = sql & vbCrLf & " C.nomeconto,"
        sql = sql & vbCrLf & " T.PercentualeProgetto,"
        sql = sql & vbCrLf & " T.eurodepositi, "
        sql = sql & vbCrLf & " T.AliquotaIrpef, "
        sql = sql & vbCrLf & " T.impiva,"
        sql = sql & vbCrLf & " T.description, "
        sql = sql & vbCrLf & " T.Ref_Nr, "
        sql = sql & vbCrLf & " T.IDConto1,"
        sql = sql & vbCrLf & " G.IDGruppo, "
        sql = sql & vbCrLf & " G.BudgetItem, "
        sql = sql & vbCrLf & " G.Dettagli,"
        sql = sql & vbCrLf & " T.idautonumber,T.idprogettoadmin "
        sql = sql & vbCrLf & " FROM ((" & Tabella_Percipienti & " AS T "
        sql = sql & vbCrLf & " inner join Conti AS C on  T.IDConto = C.IdConto)"
        sql = sql & vbCrLf & " inner join Progetti AS P on T.IdProgetto = P.ID) "
        sql = sql & vbCrLf & " inner join gruppicoge as G  "
        sql = sql & vbCrLf & " on C.idGruppoCoge= g.idgruppo "

        ' Apri_Cs opens the cs connection used for the reader; Cs_close releases it after the
        ' table is loaded.
        Apri_Cs()


        Dim dt As DataTable = New DataTable()

        RACommand = cs.CreateCommand()
        RACommand.CommandText = sql
        dt.Clear()
        ' DataTable.Load consumes the whole reader, so the rows are held in memory before the
        ' connection is closed.
        dt.Load(RACommand.ExecuteReader())
        RACommand.Dispose()

        RADataGrid1.InitializeLifetimeService()

        Dim bs As New BindingSource(dt, Nothing)

        RADataGrid1.ReadOnly = False
        RADataGrid1.DataSource = bs

        If Not RADataGrid1.DataSource Is Nothing Then
            For Each column As DataGridViewColumn In RADataGrid1.Columns
                ' Each header cell is swapped for an auto-filter header cell wrapping the existing
                ' one.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If

        RADataGrid1.RowTemplate.Height = 19
        Cs_close(cs, RACommand)
        ' The grid is read-only for display and selection; edits go through the form controls and
        ' RASalvaDett.
        RADataGrid1.ReadOnly = True
        '----------------------------------------
        '      Nascondo colonne griglia
        '----------------------------------------
        On Error Resume Next
        ' Indexes follow the SELECT order (0 IdPercipientiPaga, 4 nomeconto, 6 eurodepositi, 7
        ' AliquotaIrpef, 8 impiva, 9 description, 10 Ref_Nr, up to 16 idprogettoadmin), so
        ' reordering the SELECT shifts every setting below. Hidden columns stay in the grid, so
        ' RAVisualizza_dettaglio can still read them by name.
        RADataGrid1.Columns(0).Visible = False
        RADataGrid1.Columns(1).Visible = False

        RADataGrid1.Columns(2).HeaderText = "Progetto"
        RADataGrid1.Columns(2).Visible = False
        RADataGrid1.Columns(2).Width = 200
        RADataGrid1.Columns(3).Visible = False

        RADataGrid1.Columns(4).HeaderText = "Budget item"
        RADataGrid1.Columns(4).Width = 300

        RADataGrid1.Columns(5).HeaderText = "% Progetto"
        RADataGrid1.Columns(5).Visible = False
        RADataGrid1.Columns(5).DefaultCellStyle.Format = "#,##0.00"

        RADataGrid1.Columns(6).DefaultCellStyle.Format = "#,##0.00"
        RADataGrid1.Columns(6).HeaderText = "     €"
        RADataGrid1.Columns(6).Width = 100
        RADataGrid1.Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        RADataGrid1.Columns(7).HeaderText = "Al.Irpef"
        RADataGrid1.Columns(7).Width = 80
        RADataGrid1.Columns(7).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        RADataGrid1.Columns(8).Width = 70
        RADataGrid1.Columns(8).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        RADataGrid1.Columns(8).HeaderText = "Imp.Iva"
        RADataGrid1.Columns(9).HeaderText = "Descrizione"
        RADataGrid1.Columns(9).Width = 300

        RADataGrid1.Columns(10).Visible = True
        RADataGrid1.Columns(10).Width = 250

        RADataGrid1.Columns(11).Visible = False

        RADataGrid1.Columns(12).Visible = False

        RADataGrid1.Columns(13).Width = 50

        RADataGrid1.Columns(14).HeaderText = "Piano Conti"
        ' This assignment replaces the previous header text, and the column is hidden further
        ' down.
        RADataGrid1.Columns(14).HeaderText = "Descrizione Conto"
        RADataGrid1.Columns(14).Width = 250

        RADataGrid1.Columns(13).Visible = False
        RADataGrid1.Columns(14).Visible = False
        RADataGrid1.Columns(15).Visible = False

        ' With 17 selected columns these are 15 (idautonumber) and 16 (idprogettoadmin).
        RADataGrid1.Columns(RADataGrid1.Columns.Count - 2).Visible = False
        RADataGrid1.Columns(RADataGrid1.Columns.Count - 1).Visible = False

        RADataGrid1.Columns(6).DefaultCellStyle.Format = "#,##0.00"
        RADataGrid1.Columns(7).DefaultCellStyle.Format = "#,##0.00"


        On Error Resume Next
        ' On an empty grid these row accesses throw and On Error Resume Next skips them.
        RADataGrid1.Rows(0).Selected = False
        ' Restores the earlier scroll position RAPosStart1 and selected row RAPosDgv1; an index
        ' beyond the reloaded rows fails and is skipped.
        If IsNt(RAPosDgv1) = False Then
            RADataGrid1.FirstDisplayedScrollingRowIndex = RAPosStart1
            RADataGrid1.Rows(RADataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            RADataGrid1.Rows(0).Selected = False
            RADataGrid1.Rows(RAPosDgv1).Selected = True
        End If


    End Sub

    ''' <summary>
    ''' Writes the edit controls to Tabella_Percipienti, updating the row keyed by PD_IdPerDett or
    ''' appending a new one, then refreshes grid and totals.
    ''' </summary>
    Private Sub RASalvaDett()
        On Error GoTo RASalvaDettErr

        If IsNt(PD_IdPerDett) = False Then

            TblInput = "Select * from " & Tabella_Percipienti & " where idautonumber=" & PD_IdPerDett

            rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' MoveFirst fails on an empty result, sending control to the error handler.
            rrcd1.MoveFirst()

        Else
            ' The whole table is opened only to have a recordset to AddNew into.
            TblInput = "Select * from " & Tabella_Percipienti

            rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            rrcd1.AddNew()
        End If

        rrcd1.Fields("idconto").Value = PD_ContoSpese
        Dim conto As Double = PD_ContoSpese
        ' idconto1 receives the account linked to the chosen one; the local copy is written back
        ' so any change the call makes to its argument reaches PD_ContoSpese.
        rrcd1.Fields("idconto1").Value = Conto_Collegato(conto)
        PD_ContoSpese = conto


        Dim Progetto As Double
        Dim cosi As Double = PD_ContoSpese
        Progetto = Progetto_Collegato(cosi)
        PD_ContoSpese = cosi

        ' The project saved comes from the account's link, not from RADcProgetto.
        rrcd1.Fields("idprogetto").Value = Progetto

        rrcd1.Fields("percentualeprogetto").Value = 0
        rrcd1.Fields("importodepositi").Value = 0
        rrcd1.Fields("importoprelievi").Value = 0
        rrcd1.Fields("eurodepositi").Value = RAImporto.Text
        rrcd1.Fields("europrelievi").Value = 0
        rrcd1.Fields("impiva").Value = RACheck1.CheckState * (-1)
        ' A VAT-flagged row has its Irpef rate forced to 0, so it adds nothing to the Irpef total
        ' in RATotale_Percipienti.
        If RACheck1.CheckState = CheckState.Checked Then
            RAAlIrpef.Text = 0
        End If
        rrcd1.Fields("AliquotaIrpef").Value = RAAlIrpef.Text

        ' Cut to 60 and 50 characters; the description comes from PD_Descrizione, not from
        ' RADescription.
        rrcd1.Fields("Description").Value = Strings.Left(PD_Descrizione, 60)
        rrcd1.Fields("Ref_Nr").Value = Mid(RARef_Nr.Text, 1, 50)
        rrcd1.Fields("DataReport").Value = RADataReport.Text
        rrcd1.Fields("idprogettoadmin").Value = 0

        rrcd1.Update()

        rrcd1.Close()

        On Error Resume Next
        PD_IdPerDett = 0

        ' Grid and totals are rebuilt only after rrcd1 is closed, since RATotale_Percipienti
        ' reopens it.
        RARidimensionaDett()
        RATotale_Percipienti()
        Exit Sub

' Cancels any pending edit and closes rrcd1 so the shared recordset can be reopened, then rethrows
' to the caller.
RASalvaDettErr:
        Dim ex As Exception = Err.GetException()
        If rrcd1.State <> ObjectStateEnum.adStateClosed Then
            If rrcd1.EditMode <> EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
        Throw ex
    End Sub
    ''' <summary>
    ''' Recomputes gross, Irpef and net over the whole table and stores the Irpef in the temporary
    ''' table.
    ''' </summary>
    Private Sub RATotale_Percipienti()
        On Error Resume Next

        ' Non-numeric or empty text is reset to 0,00 first so the subtraction at the end has
        ' numbers to work on.
        If Not IsNumeric(RAEmLordo.Text) Then
            RAEmLordo.Text = "0,00"
        End If

        If IsNt(RAEmLordo.Text) = True Then
            RAEmLordo.Text = "0,00"
        End If

        If IsNt(RAIrpef.Text) = True Then
            RAIrpef.Text = "0,00"
        End If

        If IsNumeric(RAEmLordo.Text) Then
            RAEmLordo.Text = FormatNumber(RAEmLordo.Text, 2)
        End If

        With rrcd1
            ' Irpef is rounded once on the summed products, not per row; e.g. rows of 1000.00 at
            ' 20% and 500.00 at 0% give Totale 1500.00 and Irpef 200.00, so the net below is
            ' 1300.00.
            .Open("Select sum (Eurodepositi) as Totale, ROUND(SUM((EuroDepositi - EuroPrelievi) * AliquotaIrpef / 100),2) AS Irpef from " & Tabella_Percipienti, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If .EOF = False Then
                ' On an empty table SUM returns NULL and the previous text is kept.
                If IsDBNull(.Fields("Totale").Value) = False Then
                    RAEmLordo.Text = FormatNumber(.Fields("Totale").Value, 2)
                End If
                If IsDBNull(.Fields("Irpef").Value) = False Then
                    RAIrpef.Text = FormatNumber(.Fields("Irpef").Value, 2)
                End If
            End If

            .Close()
        End With


        ' Subtracting the two texts relies on Visual Basic converting them to numbers under the
        ' current culture.
        RANettPercip.Text = FormatNumber(RAEmLordo.Text - RAIrpef.Text, 2)
        RANettoPagato.Text = RANettPercip.Text

        ' Called after rrcd1 is closed, since it reopens the same recordset.
        RASalvaIrpefTemp()

    End Sub

End Class
