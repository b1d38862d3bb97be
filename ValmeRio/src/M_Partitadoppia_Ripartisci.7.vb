' Splits a partitadoppia transaction across projects. VisualizzaOrigine reads the source record by
' Id_Transazione into the "Origine" fields and boxes. Ridimensiona fills DataGrid1 from the table
' named TempLgg followed by NomePc, joined with Conti and gruppicoge, and Visualizza loads the
' grid's current row back from that table into the edit controls. Prepara_inserimento clears the
' edit state for a new row. All these methods share state held outside them, such as N_riga,
' C_Conto, C_IdGruppo and the sede and project ids. Ridimensiona picks its amount columns from
' C_ValutaOrigine, which VisualizzaOrigine sets, so the grid follows whatever currency was loaded
' last.
Imports System.Data.SqlClient
Partial Friend Class M_Partitadoppia_Ripartisci
    Inherits System.Windows.Forms.Form

    Public WithEvents SedeCompetenzaOrigine As TextBox

    Public WithEvents BudgetItemOrigine As TextBox

    Public WithEvents sedeAmmOriginale As TextBox

    Public WithEvents Label21 As Label

    ''' <summary>
    ''' Rebuilds DataGrid1 from the TempLgg table, then restores the earlier scroll and selection.
    ''' Because of On Error Resume Next, any failing step, such as touching Rows(0) on an empty
    ''' grid, is skipped and the rest still runs, so no error here reaches the caller.
    ''' </summary>
    Private Sub Ridimensiona()
        On Error Resume Next

        ' The branch only changes the label and which amount pair is selected:
        ' euroDepositi/euroPrelievi when C_ValutaOrigine is 1001, and
        ' ImportoDepositi/ImportoPrelievi otherwise. Both SELECTs yield nine columns in the same
        ' order, and the index-based column setup below relies on that.
        If C_ValutaOrigine = 1001 Then
            Label21.Text = "Ripartizione spese tra i progetti  -  €"
            Stringa_sql = "SELECT " & "TempLgg" & NomePc & ".IDTransazione,  "
            Stringa_sql = Stringa_sql & " gruppicoge.BudgetItem  +' ' + gruppicoge.Dettagli as budgetitem, "
            Stringa_sql = Stringa_sql & " conti.NomeConto + ' ' +  Conti.contoreport as NomeConto, "
            Stringa_sql = Stringa_sql & " " & "TempLgg" & NomePc & ".Badge, "
            Stringa_sql = Stringa_sql & " " & "TempLgg" & NomePc & ".Description, "
            Stringa_sql = Stringa_sql & " " & "TempLgg" & NomePc & ".Ref_Nr, "

            Stringa_sql = Stringa_sql & " " & "TempLgg" & NomePc & ".euroDepositi, "
            Stringa_sql = Stringa_sql & " " & "TempLgg" & NomePc & ".euroPrelievi, "

            Stringa_sql = Stringa_sql & " " & "TempLgg" & NomePc & ".DataReport"

            ' The LEFT JOINs keep every temp-table row even when its IDConto or idGruppo has no
            ' match; the joined text columns are then null for that row.
            Stringa_sql = Stringa_sql & " FROM (" & "TempLgg" & NomePc & " LEFT JOIN Conti ON "
            Stringa_sql = Stringa_sql & " " & "TempLgg" & NomePc & ".IDConto = Conti.IdConto) "

            Stringa_sql = Stringa_sql & " LEFT JOIN gruppicoge ON "
            Stringa_sql = Stringa_sql & " " & "TempLgg" & NomePc & ".idGruppo = gruppicoge.IDGruppo"
        Else

            Label21.Text = "Ripartizione spese tra i progetti  - Valute diverse da €"
            Stringa_sql = "SELECT " & "TempLgg" & NomePc & ".IDTransazione, "
            Stringa_sql = Stringa_sql & " gruppicoge.BudgetItem +' ' + gruppicoge.Dettagli as budgetitem, "
            Stringa_sql = Stringa_sql & " conti.NomeConto + ' ' +  Conti.contoreport as NomeConto,"
            Stringa_sql = Stringa_sql & " " & "TempLgg" & NomePc & ".Badge, "
            Stringa_sql = Stringa_sql & " " & "TempLgg" & NomePc & ".Description, "
            Stringa_sql = Stringa_sql & " " & "TempLgg" & NomePc & ".Ref_Nr, "
            Stringa_sql = Stringa_sql & " " & "TempLgg" & NomePc & ".ImportoDepositi, "
            Stringa_sql = Stringa_sql & " " & "TempLgg" & NomePc & ".ImportoPrelievi, "


            Stringa_sql = Stringa_sql & " " & "TempLgg" & NomePc & ".DataReport"
            Stringa_sql = Stringa_sql & " FROM (" & "TempLgg" & NomePc & " "
            Stringa_sql = Stringa_sql & " LEFT JOIN Conti ON " & "TempLgg" & NomePc & ".IDConto = Conti.IdConto) "
            Stringa_sql = Stringa_sql & " LEFT JOIN gruppicoge ON " & "TempLgg" & NomePc & ".idGruppo = gruppicoge.IDGruppo"

        End If
        Apri_Cs()

        Dim MyTable As New DataTable
        Command01 = cs.CreateCommand
        Command01.CommandText = Stringa_sql


        ' The exact query text is kept in StringaExportDataGrid1, so the grid contents can be
        ' reproduced outside this method.
        StringaExportDataGrid1 = Command01.CommandText


        MyTable.Clear()

        MyTable.Load(Command01.ExecuteReader)

        Command01.Dispose()

        DataGrid1.InitializeLifetimeService()

        Dim MyBindingSource As New BindingSource(MyTable, Nothing)
        DataGrid1.ReadOnly = False

        DataGrid1.DataSource = MyBindingSource
        If DataGrid1.DataSource IsNot Nothing Then
            For Each column As DataGridViewColumn In DataGrid1.Columns
                ' Each column's existing header is wrapped in an auto-filter header cell, which
                ' lets the grid be filtered column by column.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)

                'FONT DELLE COLONNE
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If


        'ALTEZZA RIGHE DATAGRID 
        DataGrid1.RowTemplate.Height = 19



        Cs_close(cs, Command01)

        ' The grid is display-only; values are edited through the form controls that Visualizza
        ' fills.
        DataGrid1.ReadOnly = True

        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next

        ' Indices follow the SELECT order: 0 IDTransazione (hidden, but read by Visualizza as the
        ' row key), 1 budgetitem, 2 NomeConto, 3 Badge, 4 Description, 5 Ref_Nr, 6 deposits, 7
        ' withdrawals, 8 DataReport. Adding or reordering a SELECT column shifts every index here.
        DataGrid1.Columns(0).Visible = False

        DataGrid1.Columns(1).HeaderText = "Conto"
        DataGrid1.Columns(1).Visible = False

        DataGrid1.Columns(2).HeaderText = "Budget Item"
        DataGrid1.Columns(2).Width = 200

        DataGrid1.Columns(4).HeaderText = "Descrizione"
        DataGrid1.Columns(4).Width = 200

        DataGrid1.Columns(5).HeaderText = "Ref_Nr"
        DataGrid1.Columns(5).Width = 70


        DataGrid1.Columns(6).HeaderText = "DARE"
        DataGrid1.Columns(7).HeaderText = "AVERE"
        DataGrid1.Columns(8).Width = 90

        ' Only the two amount columns get the "#,##0.00" format; for example, 1234.5 shows as
        ' 1,234.50 under an English locale.
        For i = 6 To 7
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 90
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next


        For i = 1 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next
        On Error Resume Next

        DataGrid1.Rows(0).Selected = False

        ' When IsNt(PosDgv1) is False, the grid scrolls back to PosStart1 and reselects row
        ' PosDgv1. If either index is out of range, the error is swallowed and the grid keeps its
        ' default position.
        If IsNt(PosDgv1) = False Then

            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If
    End Sub

    ''' <summary>
    ''' Azzera runs first, then the ids are zeroed; N_riga 0 means no existing temp row is being
    ''' edited. Focus then moves to the project picker.
    ''' </summary>
    Private Sub Prepara_inserimento()
        Azzera()
        N_riga = 0

        C_Conto = 0
        C_IdGruppo = 0

        DcProgetto.Focus()

    End Sub

    ''' <summary>
    ''' The key is cell 0 of the current row, the hidden IDTransazione. That row is then looked up
    ''' again in the TempLgg table rather than read from the grid cells.
    ''' </summary>
    Private Sub Visualizza()
        Dim Rs As New ADODB.Recordset

        If IsNt(DataGrid1.Rows.Count) = True Then Exit Sub
        N_riga = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value
        If IsNt(N_riga) = True Then Exit Sub

        Rs.Open("Select * from TempLgg" & NomePc & " where idtransazione=" & N_riga, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If IsNt(Rs.Fields("idgruppo").Value) = False Then
            C_IdGruppo = Rs.Fields("idgruppo").Value
        End If

        ' C_Contatto is zeroed so that a row without a badge does not inherit the previous row's
        ' contact. C_IdGruppo, C_Conto and the sede and project ids are not reset, so they keep
        ' earlier values when their column is null.
        C_Contatto = 0
        If IsNt(Rs.Fields("badge").Value) = False Then
            C_Contatto = CaricaLikeValore("contatti", "IdContatto", "Badge", Rs.Fields("badge").Value)
        End If

        If IsNt(Rs.Fields("Description").Value) = False Then
            Text1.Text = Rs.Fields("Description").Value
        End If

        If IsNt(C_Contatto) = False Then
            On Error Resume Next
            DataCombo2.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
        End If


        ' The net of the Importo columns is shown; for example, 150 deposited and 40 withdrawn
        ' gives 110.00. This reads the Importo pair regardless of C_ValutaOrigine.
        Dim MyImporto As Double = Rs.Fields("Importodepositi").Value - Rs.Fields("Importoprelievi").Value

        Importo.Text = FormatNumber(MyImporto, 2)

        If IsNt(Rs.Fields("idprogettorendiconto").Value) = False Then
            ' The same id goes into both C_Progetto and C_ProgettoRendiconto, and the combo shows
            ' its titolobreve.
            C_Progetto = Rs.Fields("idprogettorendiconto").Value
            C_ProgettoRendiconto = Rs.Fields("idprogettorendiconto").Value

            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
        End If

        If IsNt(Rs.Fields("idsedeamm").Value) = False Then
            C_SedeAmm = Rs.Fields("idsedeamm").Value
            If IsNt(C_SedeAmm) = False Then
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            End If
        End If

        If IsNt(Rs.Fields("idsedecompetenza").Value) = False Then
            C_SedeC = Rs.Fields("idsedecompetenza").Value
            If IsNt(C_SedeC) = False Then
                ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
            End If
        End If

        If IsNt(Rs.Fields("idconto").Value) = False Then
            C_Conto = Rs.Fields("idconto").Value
        End If

        ' CaricaDcBItem runs after C_Conto and C_IdGruppo have been set from this row.
        CaricaDcBItem()

        Rs.Close()
    End Sub
    ''' <summary>
    ''' CaricaDcBItem runs before the N_riga check, so it runs even when the method then exits
    ''' early.
    ''' </summary>
    Private Sub VisualizzaOrigine()
        Dim Rs As New ADODB.Recordset

        CaricaDcBItem()

        If IsNt(N_riga) = True Then Exit Sub

        ' The record is looked up by Id_Transazione, not by N_riga; N_riga only decides whether
        ' the lookup happens at all.
        Rs.Open("Select * from partitadoppia where idtransazione=" & Id_Transazione, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If IsNt(Rs.Fields("IdGruppo").Value) = False Then
            C_IdGruppoOrigine = Rs.Fields("IdGruppo").Value
            ' Non_Possibile becomes True when the group's idmacro is greater than 1 and less than
            ' 4, which for whole numbers means only 2 and 3; an idmacro of 1 or 4 leaves it False.
            ' When IdGruppo is null, the flag is left untouched and keeps its prior value.
            Non_Possibile = False
            If CaricaValore("gruppicoge", "idmacro", "idgruppo", C_IdGruppoOrigine) > 1 And CaricaValore("gruppicoge", "idmacro", "idgruppo", C_IdGruppoOrigine) < 4 Then
                Non_Possibile = True
            End If
        End If

        If IsNt(Rs.Fields("idconto").Value) = False Then
            C_ContoOrigine = Rs.Fields("idconto").Value
            BudgetItemOrigine.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoOrigine)

        End If
        If IsNt(Rs.Fields("IdValuta").Value) = False Then
            ' Ridimensiona tests this value to choose between the euro and Importo columns. It is
            ' also copied into C_Valuta, which picks the amount columns below.
            C_ValutaOrigine = Rs.Fields("IdValuta").Value
            ValutaOrigine.Text = CaricaValore("valute", "descrizione", "id", C_ValutaOrigine)
            C_Valuta = C_ValutaOrigine
        End If


        C_Contatto = 0
        C_contattoOrigine = 0

        C_Donor = 0
        If IsNt(Rs.Fields("idprogettoadmin").Value) = False Then
            C_Donor = Rs.Fields("idprogettoadmin").Value
        End If


        ' DareOrigine is filled from the withdrawal column and AvereOrigine from the deposit
        ' column. IsNumeric skips a null value, so the box keeps its previous text.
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


        If IsNt(Rs.Fields("Description").Value) = False Then
            C_descrizione = Rs.Fields("Description").Value
            Description.Text = Rs.Fields("Description").Value
        End If

        If IsNt(Rs.Fields("idprogettorendiconto").Value) = False Then
            C_Progetto = Rs.Fields("idprogettorendiconto").Value
        End If

        If IsNt(Rs.Fields("idsedeamm").Value) = False Then
            ' The administrative sede becomes both the origin value and the current C_SedeAmm, so
            ' the edit combo starts from the source sede.
            C_sedeAmmOrigine = Rs.Fields("idsedeamm").Value
            C_SedeAmm = C_sedeAmmOrigine
            If IsNt(C_sedeAmmOrigine) = False Then
                sedeAmmOriginale.Text = CaricaValore("elencosedi", "città", "idsede", C_sedeAmmOrigine)


                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_sedeAmmOrigine)
            End If
        End If
        ' C_SedeCompetenzaOrigine is not read from this record; the box shows whatever value that
        ' field already holds.
        If IsNt(C_SedeCompetenzaOrigine) = False Then
            SedeCompetenzaOrigine.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenzaOrigine)
        End If

        Rs.Close()
    End Sub
End Class
