' Prepares the import grids for editing. It adds two combo columns: BLine lists accounts from
' Conti, and CBadge lists contacts from Contatti. FormattaPiede colours every column, locks all
' but the combo columns, and shades each row's BLine cell by what F_UsaBadge returns for the row's
' IdConto. AddComboConti loads the account list once and, when L_BadgeCol is set, adds the badge
' column through AddComboBadge. The editing-control handler hooks ComboBox_SelectedIndexChanged to
' whichever combo is being edited and recolours the current row's CBadge cell.
Imports System.Data.SqlClient

Partial Public Class ImportaFE
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Takes the grid as Object, so every member is resolved at run time. On Error Resume Next lets
    ''' a missing column such as "Totale" or "Imposta" be skipped without stopping the rest of the
    ''' formatting.
    ''' </summary>
    Private Sub FormattaPiede(ByVal Datagrid3 As Object)
        On Error Resume Next

        ' Colours are layered: every column starts light yellow, then later assignments override
        ' it. Index 6 and Totale become gray, and the combo columns become white. Reordering these
        ' blocks changes which colour wins.
        With Datagrid3
            For i = 0 To .ColumnCount - 1
                With .Columns(i)
                    .DefaultCellStyle.BackColor = Color.LightYellow

                End With
            Next

            ' A single-pass loop that touches only the column at index 6, whatever that column
            ' happens to be.
            For i = 6 To 6

                With .Columns(i)
                    .DefaultCellStyle.BackColor = Color.LightGray

                End With
            Next

            With .Columns("ImponibileImporto")
                .DefaultCellStyle.BackColor = Color.LightYellow
            End With
            With .Columns("Imposta")
                .DefaultCellStyle.BackColor = Color.LightYellow
            End With
            With .Columns("Totale")
                .DefaultCellStyle.BackColor = Color.LightGray
            End With

            If Datagrid3.Columns("BLine") IsNot Nothing Then
                With .Columns("BLine")
                    .DefaultCellStyle.BackColor = Color.White
                End With
            End If

            If Datagrid3.Columns("CBadge") IsNot Nothing Then
                With .Columns("CBadge")
                    .DefaultCellStyle.BackColor = Color.White
                End With
            End If

        End With


        ' The grid itself stays editable while every column is made read-only. The two combo
        ' columns are then reopened, so they are the only cells a user can change.
        With Datagrid3
            .ReadOnly = False

            For i = 0 To .ColumnCount - 1
                With .Columns(i)
                    .ReadOnly = True
                End With
            Next
            If Datagrid3.Columns("BLine") IsNot Nothing Then
                With .Columns("BLine")
                    .ReadOnly = False
                End With
            End If

            If Datagrid3.Columns("CBadge") IsNot Nothing Then
                With .Columns("CBadge")
                    .ReadOnly = False
                End With
            End If

        End With
        ' Runs per row only when badge columns are enabled. For example, a row whose IdConto makes
        ' F_UsaBadge return False gets a light yellow BLine cell, while True gives white. Rows
        ' with an empty IdConto keep the column colour.
        If L_BadgeCol = True Then
            Dim i As Integer
            For i = 0 To Datagrid3.RowCount - 1
                With Datagrid3.Rows(i)
                    If Not IsNt(.Cells("IdConto").Value) Then
                        If F_UsaBadge(CDbl(.Cells("IdConto").Value)) = False Then
                            Datagrid3.Rows(i).Cells("Bline").Style.BackColor = Color.LightYellow

                        Else
                            Datagrid3.Rows(i).Cells("Bline").Style.BackColor = Color.White

                        End If

                    End If

                End With

            Next

            ' Both positions are reset to 0 after the recolouring pass.
            PosDgv3 = 0
            PosStart3 = 0

        End If

    End Sub
    ''' <summary>
    ''' Does nothing when C_ProgettoR is empty. The column check means the query runs and the column
    ''' is added only the first time, and later calls return without reloading.
    ''' </summary>
    Private Sub AddComboConti()
        If IsNt(C_ProgettoR) Then Exit Sub
        Apri_Cs()
        DtBLine = New DataTable
        Dim SqlStringC As String = ""
        If Datagrid3.Columns("BLine") Is Nothing Then

            SqlStringC = "SELECT "
            SqlStringC += vbCrLf + " IDConto"
            ' Option10 picks the label order. For ContoReport "A1" and NomeConto "Cash" the label
            ' is "A1 Cash", otherwise "Cash A1". The same choice drives the ORDER BY, so the list
            ' is sorted by what is shown.
            If Option10.Checked = True Then
                SqlStringC += vbCrLf + "  , ContoReport  + ' ' + NomeConto "
            Else
                SqlStringC += vbCrLf + "  , NomeConto + ' ' + ContoReport "
            End If
            SqlStringC += vbCrLf + " as BLine "
            SqlStringC += vbCrLf + " FROM  Conti  "

            SqlStringC += vbCrLf + " where "


            ' With a specific project, only its accounts are listed. With the value 10000001 the
            ' filter falls back to that project's Idmastro 4 accounts.
            If IsNt(C_ProgettoR) = False And C_ProgettoR <> 10000001 Then
                SqlStringC += vbCrLf + " (IdProgetto = @IdProgetto)"

            Else
                SqlStringC += vbCrLf + " (IdProgetto = 10000001 and Idmastro = 4)"
            End If

            ' Option12 adds the Idmastro 4 accounts of project 10000001 on top of a specific
            ' project's own accounts.
            If Option12.Checked = True And IsNt(C_ProgettoR) = False And C_ProgettoR <> 10000001 Then
                SqlStringC += vbCrLf + " OR (IdProgetto = 10000001 and Idmastro = 4)"
            End If

            ' These terms are ORed, so project 10000001's Idmastro 3 accounts whose IdGruppi
            ' starts with B.I. or B.II. are listed in every case.
            SqlStringC += vbCrLf + " OR (IdProgetto = 10000001 and Idmastro = 3 and (IdGruppi like 'B.I.%' OR IdGruppi like 'B.II.%'))"
            SqlStringC += vbCrLf + " ORDER by "
            If Option10.Checked = True Then
                SqlStringC += vbCrLf + " ContoReport  + ' ' + NomeConto "
            Else
                SqlStringC += vbCrLf + " NomeConto + ' ' + ContoReport "
            End If
            Dim CmdD1 As New SqlCommand(SqlStringC, cs)
            ' The parameter is added even when the SQL text has no @IdProgetto, which happens in
            ' the 10000001 branch.
            CmdD1.Parameters.AddWithValue("@IdProgetto", C_ProgettoR)
            Dim D1 As New SqlDataAdapter(CmdD1)
            DtBLine.Clear()
            DtBLine.Load(CmdD1.ExecuteReader())

            ' The combo stores IDConto as the cell value and shows the BLine text. It is bound
            ' through DataPropertyName to a "BLine" field of the grid's data source.
            ColBLine.Name = "BLine"
            ColBLine.DataSource = DtBLine
            ColBLine.DisplayMember = "BLine"
            ColBLine.DataPropertyName = "BLine"
            ColBLine.ValueMember = "IDConto"
            ColBLine.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            BsBLine.DataSource = DtBLine

            ' The connection is closed once the rows are loaded into DtBLine, before the column is
            ' attached to the grid.
            Cs_close(cs, CmdD1)

            Datagrid3.Columns.Add(ColBLine)
            ColBLine.Width = 300
            Datagrid3.Columns("BLine").Visible = True

            ' The badge column and FillCella run only after BLine exists, so both combo columns
            ' are added together on the first call.
            If L_BadgeCol = True Then
                AddComboBadge()
                FillCella()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Builds the CBadge combo once, listing every contact with no project filter.
    ''' </summary>
    Private Sub AddComboBadge()


        Apri_Cs()
        DtBadge = New DataTable
        Dim SqlStringC As String = ""
        If Datagrid3.Columns("CBadge") Is Nothing Then

            SqlStringC = "SELECT "
            SqlStringC += vbCrLf + " IDContatto"
            ' A null NomeSocietà or Badge is read as empty text, so that contact still shows the
            ' other part.
            SqlStringC += vbCrLf + "  , ISNULL(NomeSocietà, '') + ' ' + ISNULL(Badge, '') "
            SqlStringC += vbCrLf + " as CBadge "
            SqlStringC += vbCrLf + " FROM  Contatti  "

            SqlStringC += vbCrLf + " ORDER by "
            SqlStringC += vbCrLf + " NomeSocietà + ' ' + Badge "
            Dim CmdD1 As New SqlCommand(SqlStringC, cs)
            Dim D1 As New SqlDataAdapter(CmdD1)
            DtBadge.Clear()
            DtBadge.Load(CmdD1.ExecuteReader())

            ' Mirrors the BLine setup: IDContatto is the stored value and the "Société Badge" text
            ' is what the user sees.
            ColBadge.Name = "CBadge"
            ColBadge.DataSource = DtBadge
            ColBadge.DisplayMember = "CBadge"
            ColBadge.DataPropertyName = "CBadge"
            ColBadge.ValueMember = "IDContatto"
            ColBadge.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            BsBadge.DataSource = DtBadge

            Cs_close(cs, CmdD1)

            Datagrid3.Columns.Add(ColBadge)
            ColBadge.Width = 180
            Datagrid3.Columns("CBadge").Visible = True

        End If

    End Sub

    ''' <summary>
    ''' Builds a second account combo, BLineD, for DataGrid1 over the same DtBLine table. Unlike
    ''' AddComboConti, its query has no Idmastro 3 clause.
    ''' </summary>
    Private Sub AddComboContiDRimosso()
        If IsNt(C_ProgettoR) Then Exit Sub
        Apri_Cs()
        DtBLine = New DataTable
        If DataGrid1.Columns("BLine") Is Nothing Then
            Dim SqlStringC As String = ""

            SqlStringC = "SELECT "
            SqlStringC += vbCrLf + " IDConto"
            If Option10.Checked = True Then
                SqlStringC += vbCrLf + "  , ContoReport  + ' ' + NomeConto "
            Else
                SqlStringC += vbCrLf + "  , NomeConto + ' ' + ContoReport "
            End If
            SqlStringC += vbCrLf + " as BLine "
            SqlStringC += vbCrLf + " FROM  Conti  "

            SqlStringC += vbCrLf + " where "
            If IsNt(C_ProgettoR) = False And C_ProgettoR <> 10000001 Then
                SqlStringC += vbCrLf + " (IdProgetto = @IdProgetto)"

            Else
                SqlStringC += vbCrLf + " (IdProgetto = 10000001 and Idmastro = 4)"
            End If

            If Option12.Checked = True And IsNt(C_ProgettoR) = False And C_ProgettoR <> 10000001 Then
                SqlStringC += vbCrLf + " OR (IdProgetto = 10000001 and Idmastro = 4)"
            End If

            SqlStringC += vbCrLf + " ORDER by "
            If Option10.Checked = True Then
                SqlStringC += vbCrLf + " ContoReport  + ' ' + NomeConto "
            Else
                SqlStringC += vbCrLf + " NomeConto + ' ' + ContoReport "
            End If
            Dim CmdD1 As New SqlCommand(SqlStringC, cs)
            CmdD1.Parameters.AddWithValue("@IdProgetto", C_ProgettoR)
            Dim D1 As New SqlDataAdapter(CmdD1)
            DtBLine.Clear()
            DtBLine.Load(CmdD1.ExecuteReader())

            ColBLine.Name = "BLine"
            ColBLine.DataSource = DtBLine
            ColBLine.DisplayMember = "BLine"
            ColBLine.DataPropertyName = "BLine"
            ColBLine.ValueMember = "IDConto"
            ColBLine.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            BsBLine.DataSource = DtBLine

            ' ColBLineD shares DtBLine with ColBLine, so both columns offer the same account list.
            ' It binds to a separate BLineD field.
            ColBLineD.Name = "BLineD"
            ColBLineD.DataSource = DtBLine
            ColBLineD.DisplayMember = "BLine"
            ColBLineD.DataPropertyName = "BLineD"
            ColBLineD.ValueMember = "IDConto"
            ColBLineD.AutoSizeMode = DataGridViewAutoSizeColumnMode.None

            Cs_close(cs, CmdD1)

            ' Any existing BLineD column is removed first, so DataGrid1 never holds it twice.
            If DataGrid1.Columns("BLineD") IsNot Nothing Then
                DataGrid1.Columns.Remove(ColBLineD)
            End If

            DataGrid1.Columns.Add(ColBLineD)
            ColBLineD.Width = 300
            DataGrid1.Columns("BLineD").Visible = True
        End If

    End Sub

    ''' <summary>
    ''' DataGridView reuses its editing control between cells. For that reason the
    ''' SelectedIndexChanged handler is removed before being added, so one edit raises
    ''' ComboBox_SelectedIndexChanged only once.
    ''' </summary>
    Private Sub DataGrid3_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles DataGrid3.EditingControlShowing
        If NomeCella = "BLine" Then


            Dim i As ComboBox = CType(e.Control, ComboBox)

            If Not i Is Nothing Then
                'first remove the event handler if it has been previously added
                RemoveHandler i.SelectedIndexChanged, New System.EventHandler(AddressOf ComboBox_SelectedIndexChanged)

                'now add the event handler
                AddHandler i.SelectedIndexChanged, New System.EventHandler(AddressOf ComboBox_SelectedIndexChanged)
                ' While a BLine edit opens, the current row's CBadge cell gets the same F_UsaBadge
                ' colouring that FormattaPiede applies: light yellow when False, white when True.
                If DataGrid3.Columns("CBadge") IsNot Nothing Then
                    Dim R As Integer = DataGrid3.CurrentRow.Index

                    With DataGrid3
                        If Not IsNt(.Rows(R).Cells("IdConto").Value) Then

                            If F_UsaBadge(CDbl(.Rows(R).Cells("IdConto").Value)) = False Then
                                DataGrid3.Rows(R).Cells("CBadge").Style.BackColor = Color.LightYellow

                            Else
                                DataGrid3.Rows(R).Cells("CBadge").Style.BackColor = Color.White

                            End If
                        End If
                    End With

                End If

            End If
        End If

        ' A CBadge edit only rewires the selection handler and does no recolouring.
        If NomeCella = "CBadge" Then


            Dim i As ComboBox = CType(e.Control, ComboBox)

            If Not i Is Nothing Then

                RemoveHandler i.SelectedIndexChanged, New System.EventHandler(AddressOf ComboBox_SelectedIndexChanged)

                'now add the event handler
                AddHandler i.SelectedIndexChanged, New System.EventHandler(AddressOf ComboBox_SelectedIndexChanged)
            End If
        End If
    End Sub


End Class
