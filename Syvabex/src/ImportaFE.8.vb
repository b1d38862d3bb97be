' Loads rows from the per-workstation table FE_Temp plus NomePc into two grids: line rows with
' quantity, prices and VAT go into DataGrid1, and VAT summary rows with taxable amount and tax go
' into DataGrid3. Each loader builds a SELECT, opens cs2 through Apri_Cs2 and fills a DataTable.
' It then binds the table through a BindingSource, closes cs2 and runs a formatting routine before
' setting columns by index. Column positions follow the SELECT order, so reordering the SELECT
' changes which column each index refers to. Option10 sets the order of the account text, and
' IsNt(C_ProgettoR) decides whether the project columns show.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Management
Imports System.Windows.Forms.DataGridView

Partial Public Class ImportaFE
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Reloads DataGrid1 from scratch, keeping only rows that have an Id and a non-zero gross
    ''' total.
    ''' </summary>
    Sub RidimensionaDettaglio()
        On Error Resume Next


        DataGrid1.Columns.Clear()

        ' From here ERR1 shows the error and resumes, so a failed query leaves the grid empty.
        On Error GoTo ERR1

        ' Resulting column indexes: 0 ID, 1 IdProgetto, 2 IdConto, 3 IdContoIva, 4 NumeroLinea, 5
        ' Descrizione, 6 Quantita, 7 PrezzoUnitario, 8 PrezzoTotale, 9 AliquotaIVA, 10 QuotaIVA,
        ' 11 Totale, 12 Progetto, 13 Check1.
        sql = " SELECT"
        sql += vbCrLf & " F.ID"
        sql += vbCrLf & " , F.IdProgetto"
        sql += vbCrLf & " , F.IdConto"
        sql += vbCrLf & " , F.IdContoIva"
        sql += vbCrLf & " , F.NumeroLinea"
        sql += vbCrLf & " , F.Descrizione"
        sql += vbCrLf & " , F.Quantita"
        sql += vbCrLf & " , F.PrezzoUnitario"
        sql += vbCrLf & " , F.PrezzoTotale"
        sql += vbCrLf & " , F.AliquotaIVA"
        sql += vbCrLf & " , F.QuotaIVA"
        sql += vbCrLf & " , F.PrezzoTotale+F.QuotaIVA as Totale"
        sql += vbCrLf & " , P.TitoloBreve As Progetto"
        ' Option10 only swaps which part comes first in Check1: account report code before name
        ' when checked, name before code otherwise.
        If Option10.Checked Then
            sql += vbCrLf & "  , C.ContoReport +' '+C.NomeConto as Check1"
        Else
            sql += vbCrLf & "  , C.NomeConto +' '+C.ContoReport as Check1"
        End If
        ' The table name is built from NomePc, so with NomePc "PC1" the query reads FE_TempPC1.
        sql += vbCrLf & " FROM FE_Temp" & NomePc & " AS F"
        sql += vbCrLf & " Left Join Conti C ON C.IdConto = F.IdConto"
        sql += vbCrLf & " Left Join PROGETTI P ON P.Id = F.IdProgetto"
        sql += vbCrLf & " WHERE "
        sql += vbCrLf & " (NOT (F.Id IS NULL))"
        ' NOT binds looser than the comparison, so a row with PrezzoTotale 22 and QuotaIVA -22
        ' sums to 0 and is dropped. A null in either value also drops the row.
        sql += vbCrLf & " AND NOT F.PrezzoTotale+F.QuotaIVA =0"
        sql += vbCrLf & " ORDER BY F.ID"

        Apri_Cs2()

        Dim MyTable1 As DataTable = New DataTable
        Command01 = cs2.CreateCommand

        Command01.CommandText = sql

        MyTable1.Clear()
        MyTable1.Load(Command01.ExecuteReader)
        Command01.Dispose()
        DataGrid1.InitializeLifetimeService()
        Dim myBindingSource As New BindingSource(MyTable1, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = myBindingSource
        If DataGrid1.DataSource IsNot Nothing Then
            For Each MyDataColumn As DataGridViewColumn In DataGrid1.Columns
                ' Runs after DataSource is set, because the columns exist only once binding has
                ' generated them; each header becomes a filter dropdown.
                MyDataColumn.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(MyDataColumn.HeaderCell)
                MyDataColumn.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, Drawing.GraphicsUnit.Pixel)
            Next
        End If
        DataGrid1.RowTemplate.Height = 19

        ' The rows are already copied into MyTable1, so the grid keeps its data after the
        ' connection closes.
        cs2.Close()

        DataGrid1.Refresh()

        FormattaDettaglio(DataGrid1)
        ' From here a missing column index is skipped silently rather than reported.
        On Error Resume Next
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Visible = False
        DataGrid1.Columns(2).Visible = False
        DataGrid1.Columns(3).Visible = False
        DataGrid1.Columns(4).Visible = False

        ' The widths for columns 6, 9 and 10 are replaced by the loops below, which run later: 90,
        ' 60 and 70.
        DataGrid1.Columns(5).Width = 280
        DataGrid1.Columns(6).Width = 50
        DataGrid1.Columns(7).Width = 90
        DataGrid1.Columns(8).Width = 90
        DataGrid1.Columns(9).Width = 70
        DataGrid1.Columns(10).Width = 80
        DataGrid1.Columns(11).Width = 90
        DataGrid1.Columns(12).Width = 150
        DataGrid1.Columns(13).Width = 250
        ' These lines run after FormattaDettaglio, so columns 12 and 13 are shown only when
        ' IsNt(C_ProgettoR) is false, as there.
        If Not IsNt(C_ProgettoR) Then
            DataGrid1.Columns(12).Visible = True
            DataGrid1.Columns(13).Visible = True
        End If
        DataGrid1.Columns(12).HeaderText = "Progetto"
        DataGrid1.Columns(13).HeaderText = "Budget Line"
        DataGrid1.Columns(4).HeaderText = "NumeroLinea"
        DataGrid1.Columns(5).HeaderText = "Descrizione"
        DataGrid1.Columns(6).HeaderText = "Quantita"
        DataGrid1.Columns(7).HeaderText = "Pr. Unitario"
        DataGrid1.Columns(8).HeaderText = "Imponibile"
        DataGrid1.Columns(9).HeaderText = "Al. IVA"
        DataGrid1.Columns(10).HeaderText = "IVA"

        ' "#,##0.00" shows 1234.5 with digit grouping and two decimals, using the current
        ' culture's separators.
        For i = 6 To 6
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 90
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        For i = 7 To 8
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 90
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        For i = 9 To 9
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 60
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        For i = 10 To 10
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 70
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        For i = 11 To 11
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 90
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

        ' Keeps the normal path from falling into the error handler.
        Exit Sub
ERR1:
        MsgBox(Err.Description)
        ' Continues at the statement after the one that failed, so the remaining layout steps
        ' still run.
        Resume Next
    End Sub
    ''' <summary>
    ''' Takes the grid as Object, so every member access is late-bound. It sets the colours, shows
    ''' or hides the project columns and locks editing.
    ''' </summary>
    Private Sub FormattaDettaglio(ByVal DataGrid1 As Object)
        On Error GoTo ERR1
        With DataGrid1
            For i = 0 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next
            ' Column 11 is Totale in the detail query and is set apart in gray.
            For i = 11 To 11
                .Columns(i).DefaultCellStyle.BackColor = Color.LightGray
            Next
            ' Column 12 is addressed by index and the others by name. BLineD is touched only when
            ' a column with that name exists.
            If IsNt(C_ProgettoR) Then
                DataGrid1.Columns(12).Visible = False
                DataGrid1.Columns("Check1").visible = False
            Else
                DataGrid1.Columns("Progetto").Visible = True
                DataGrid1.Columns("Check1").visible = True
                If .Columns("BLineD") IsNot Nothing Then
                    .Columns("BLineD").Visible = True
                End If
            End If
            If .Columns("BLineD") IsNot Nothing Then
                .Columns("BLineD").DefaultCellStyle.BackColor = Color.White
            End If
        End With
        ' The grid-level flag is cleared so the per-column ReadOnly values below decide what can
        ' be edited.
        DataGrid1.ReadOnly = False
        With DataGrid1
            ' Expects at least 14 columns. With 12 columns, indexes 12 and 13 each fail, and
            ' Resume Next returns into the loop, so two message boxes appear.
            For i = 0 To 13
                .Columns(i).ReadOnly = True
            Next
            If .Columns("BLineD") IsNot Nothing Then
                .Columns("BLineD").ReadOnly = False
            End If
        End With

        Exit Sub
ERR1:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Reloads DataGrid3 with VAT summary rows whose taxable amount plus tax is non-zero.
    ''' </summary>
    Sub RidimensionaPiede()

        On Error Resume Next
        DataGrid3.Columns.Clear()

        On Error GoTo ERR1

        ' Resulting indexes: 0 ID, 1 EsigibilitaIVA, 2 Descrizione, 3 AliquotaIVAT, 4
        ' ImponibileImporto, 5 Imposta, 6 Totale, 7 RiferimentoNormativo, 8 Progetto, 9 Check1, 10
        ' Check2, then 11–15 the Id columns.
        sql = " SELECT"
        sql += vbCrLf & "  F.ID"
        sql += vbCrLf & "  , F.EsigibilitaIVA"
        sql += vbCrLf & "  , FETD.Descrizione"
        sql += vbCrLf & "  , F.AliquotaIVAT"
        sql += vbCrLf & "  , F.ImponibileImporto"
        sql += vbCrLf & "  , F.Imposta"
        sql += vbCrLf & "  , F.ImponibileImporto+F.Imposta As Totale"
        sql += vbCrLf & "  , F.RiferimentoNormativo"
        sql += vbCrLf & "  , P.TitoloBreve as Progetto"
        If Option10.Checked Then
            sql += vbCrLf & "  , C.ContoReport +' '+C.NomeConto as Check1"
        Else
            sql += vbCrLf & "  , C.NomeConto +' '+C.ContoReport as Check1"
        End If
        sql += vbCrLf & "  , C1.Badge + ' ' +C1.NomeSocietà As Check2"
        sql += vbCrLf & "  , F.IdProgetto"
        sql += vbCrLf & "  , F.IdConto"
        sql += vbCrLf & "  , F.IdContattoBadge"
        sql += vbCrLf & "  , F.IdContoIva"
        sql += vbCrLf & "  , F.IdTraiva"
        sql += vbCrLf & "  FROM FE_Temp" & NomePc & " AS F"
        sql += vbCrLf & "  Left Join FE_EsigIva FETD ON FETD.Codice = F.EsigibilitaIVA"
        sql += vbCrLf & "  Left Join Conti C ON C.IdConto = F.IdConto"
        sql += vbCrLf & "  Left Join Contatti C1 ON C1.IdContatto = F.IdContattoBadge"
        ' Unlike the detail grid, the project here is joined through IdProgettoRendiconto, not
        ' IdProgetto.
        sql += vbCrLf & "  Left Join PROGETTI P ON P.Id = F.IdProgettoRendiconto"
        sql += vbCrLf & "  WHERE "
        ' Rows where the sum is null, because either part is null, are excluded as well as zero
        ' totals.
        sql += vbCrLf & "  not (F.ImponibileImporto+F.Imposta) =0"
        sql += vbCrLf & "  ORDER BY F.ID"

        Apri_Cs2()

        Dim MyTable1 As DataTable = New DataTable
        Command03 = cs2.CreateCommand

        Command03.CommandText = sql

        MyTable1.Clear()
        MyTable1.Load(Command03.ExecuteReader)
        Command03.Dispose()
        DataGrid3.InitializeLifetimeService()
        Dim myBindingSource As New BindingSource(MyTable1, Nothing)
        DataGrid3.ReadOnly = False
        DataGrid3.DataSource = myBindingSource
        If DataGrid3.DataSource IsNot Nothing Then
            For Each MyDataColumn3 As DataGridViewColumn In DataGrid3.Columns
                MyDataColumn3.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(MyDataColumn3.HeaderCell)
                MyDataColumn3.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, Drawing.GraphicsUnit.Pixel)
            Next
        End If

        DataGrid3.RowTemplate.Height = 19

        cs2.Close()

        DataGrid3.Refresh()

        ' FormattaPiede and AddComboConti run before the index-based layout below, so that layout
        ' is applied last.
        FormattaPiede(DataGrid3)

        AddComboConti()

        On Error Resume Next
        DataGrid3.Columns(0).Visible = False

        ' The widths of columns 4 and 5 are later set to 85 and 60, and those values take effect.
        DataGrid3.Columns(1).Width = 35
        DataGrid3.Columns(2).Width = 130
        DataGrid3.Columns(3).Width = 50
        DataGrid3.Columns(4).Width = 90
        DataGrid3.Columns(5).Width = 90
        DataGrid3.Columns(6).Width = 90
        DataGrid3.Columns(7).Width = 150
        If Not IsNt(C_ProgettoR) Then
            DataGrid3.Columns(8).Visible = True
            DataGrid3.Columns(8).Width = 120
        Else
            DataGrid3.Columns(8).Visible = False
        End If
        ' Column 9 is Check1. It stays hidden even though its header is set to "Budget Line"
        ' further down.
        DataGrid3.Columns(9).Visible = False
        On Error Resume Next
        With DataGrid3
            ' Hides Check2, the Id columns and any later column. BLine is then shown by name, and
            ' if no such column exists, Resume Next skips that line.
            For i = 10 To .ColumnCount - 1
                .Columns(i).Visible = False
            Next
            .Columns("BLine").Visible = True
        End With
        DataGrid3.Columns(1).HeaderText = "Esigib.à Iva"
        DataGrid3.Columns(2).HeaderText = "Esigibilità Iva"
        DataGrid3.Columns(4).HeaderText = "Imponibile"
        DataGrid3.Columns(5).HeaderText = "I.v.a."
        DataGrid3.Columns(6).HeaderText = "Importo Debito"


        DataGrid3.Columns(4).DefaultCellStyle.Format = "#,##0.00"
        DataGrid3.Columns(4).Width = 85
        DataGrid3.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGrid3.Columns(5).DefaultCellStyle.Format = "#,##0.00"
        DataGrid3.Columns(5).Width = 60
        DataGrid3.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGrid3.Columns(6).DefaultCellStyle.Format = "#,##0.00"
        DataGrid3.Columns(6).Width = 90
        DataGrid3.Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGrid3.Columns(8).HeaderText = "Progetto"
        DataGrid3.Columns(9).HeaderText = "Budget Line"
        ' CBadge is sized only when a column with that name exists.
        If Not DataGrid3.Columns("CBadge") Is Nothing Then
            DataGrid3.Columns("CBadge").Width = 180
        End If
        Exit Sub
ERR1:
        MsgBox(Err.Description)
        Resume Next
    End Sub
End Class
