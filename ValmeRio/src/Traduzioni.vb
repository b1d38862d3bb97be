' Lets a user view and edit the translations held in the dizionario table. Ridimensiona builds a
' query filtered by three check boxes and binds the result to DataGrid1. It runs on load and after
' every save. Double-clicking a grid row puts its id in C_Riga, its five language texts in the
' text boxes, and remembers the scroll and row positions. Pressing Enter in the English, French,
' Spanish or Portuguese box writes that text back and reloads the grid, which then returns to the
' remembered position.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Printing
Imports System.Data.SqlClient
Friend Class Traduzioni
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Holds the rows from the last Ridimensiona call. Each reload replaces it with a new table,
    ''' which becomes the grid's data source.
    ''' </summary>
    Public WithEvents Elenco As System.Data.DataTable = New System.Data.DataTable
    Dim Command01 As SqlClient.SqlCommand = cs.CreateCommand
    ''' <summary>
    ''' Hold the first visible row and the current row at the last double-click. Ridimensiona reuses
    ''' them to put the grid back in place after a reload.
    ''' </summary>
    Dim PosDgv1, PosStart1 As Integer
    ''' <summary>
    ''' Holds the text of the last query run by Ridimensiona.
    ''' </summary>
    Dim StringaExportDataGrid1 As String
    ''' <summary>
    ''' Holds the id of the row last double-clicked. The save handlers use it to also update that
    ''' single row by id.
    ''' </summary>
    Dim C_Riga As Integer
    Private Sub DataGrid1_DoubleClick(ByVal eventSender As System.Object, ByVal EventArgs As System.EventArgs) Handles DataGrid1.DoubleClick
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        ' A cell holding DBNull is shown as an empty string, so no box keeps the previous row's
        ' contents.
        On Error Resume Next
        ' The positions are saved before the boxes are filled, so a later reload can restore them.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        With DataGrid1.Rows(DataGrid1.CurrentRow.Index)
            C_Riga = .Cells("id").Value
            IT.Text = Convert.ToString(.Cells("Italiano").Value)
            EN.Text = Convert.ToString(.Cells("Inglese").Value)
            FR.Text = Convert.ToString(.Cells("Francese").Value)
            ES.Text = Convert.ToString(.Cells("Spagnolo").Value)
            PO.Text = Convert.ToString(.Cells("Portoghese").Value)
        End With
    End Sub

    Private Sub EN_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles EN.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Only Enter triggers a save. An empty box leaves the stored text unchanged.
        If KeyAscii = 13 Then
            If IsNt(EN.Text) Then
            Else
                Stringa = EN.Text
                If IsNt(C_Riga) Then
                    ' Single quotes are doubled so the text stays inside the SQL string literal.
                    ' For example, l'anno becomes 'l''anno'.
                    sql = "update dizionario set inglese = '" & Replace(Stringa, "'", "''") & "' where italiano = '" & Replace(IT.Text, "'", "''") & "'"
                    EseguiSqlComm(sql)
                Else
                    ' The translation is first written to every row whose Italian text matches IT,
                    ' then again to the picked row by id. Rows sharing the Italian word stay in
                    ' step, and the picked row is updated even if its Italian text no longer
                    ' matches IT.
                    sql = "update dizionario set inglese = '" & Replace(Stringa, "'", "''") & "' where italiano = '" & Replace(IT.Text, "'", "''") & "'"
                    EseguiSqlComm(sql)
                    sql = "update dizionario set inglese = '" & Replace(Stringa, "'", "''") & "' where id = " & C_Riga
                    EseguiSqlComm(sql)
                End If
                ' Reloading shows the saved text and brings the grid back to the remembered row.
                Ridimensiona()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub


    ''' <summary>
    ''' Follows the same save flow as EN_KeyPress, but writes the spagnolo column.
    ''' </summary>
    Private Sub ES_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ES.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            If IsNt(ES.Text) Then
            Else
                Stringa = ES.Text
                If IsNt(C_Riga) Then
                    sql = "update dizionario set spagnolo = '" & Replace(Stringa, "'", "''") & "' where italiano = '" & Replace(IT.Text, "'", "''") & "'"
                    EseguiSqlComm(sql)
                Else
                    sql = "update dizionario set spagnolo = '" & Replace(Stringa, "'", "''") & "' where italiano = '" & Replace(IT.Text, "'", "''") & "'"
                    EseguiSqlComm(sql)
                    sql = "update dizionario set spagnolo = '" & Replace(Stringa, "'", "''") & "' where id = " & C_Riga
                    EseguiSqlComm(sql)
                End If
                Ridimensiona()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub


    Private Sub Traduzioni_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Ridimensiona()
    End Sub
    Private Sub Ridimensiona()
        ' The select list fixes the column order: 0 is Id, 1 to 5 are the five languages, 6 is
        ' NomeTabella and 7 is BudgetItem. The layout code below relies on these indexes.
        sql = "select Id,"
        sql = sql & vbCrLf & " Italiano,"
        sql = sql & vbCrLf & " Inglese,"
        sql = sql & vbCrLf & " Francese,"
        sql = sql & vbCrLf & " Spagnolo,"
        sql = sql & vbCrLf & " Portoghese,"
        sql = sql & vbCrLf & " NomeTabella,"
        sql = sql & vbCrLf & " BudgetItem from dizionario "

        If Check3.CheckState = 1 Then
            ' The select list holds no "where", so the first ticked filter opens the where clause
            ' and any later filter is joined to it.
            If InStr(1, sql, "where") = 0 Then
                sql = sql & vbCrLf & " where "
            Else
                sql = sql & vbCrLf & " and "
            End If
            sql = sql & vbCrLf & " nometabella like 'gruppicoge' "
        End If
        ' Check1 and Check2 are joined with OR. With both ticked, the query keeps rows whose
        ' nometabella matches tipi_di_conto or conti. The patterns have no wildcards, so each LIKE
        ' acts as a plain match.
        If Check1.CheckState = 1 Then
            If InStr(1, sql, "where") = 0 Then
                sql = sql & vbCrLf & " where "
            Else
                sql = sql & vbCrLf & " OR "
            End If
            sql = sql & vbCrLf & " nometabella like 'tipi_di_conto' "
        End If
        If Check2.CheckState = 1 Then
            If InStr(1, sql, "where") = 0 Then
                sql = sql & vbCrLf & " where "
            Else
                sql = sql & vbCrLf & " OR "
            End If
            sql = sql & vbCrLf & " nometabella like 'conti' "
        End If


        ' Sorting by the Italian text keeps the grid order stable across reloads, so the saved row
        ' positions point at the same entries.
        sql = sql & vbCrLf & " Order by Italiano"

        Apri_Cs()
        ' A fresh table is bound each time, so no rows from an earlier filter remain.
        Elenco = New System.Data.DataTable
        Command01 = cs.CreateCommand
        Command01.CommandText = sql
        StringaExportDataGrid1 = Command01.CommandText
        Elenco.Clear()
        Elenco.Load(Command01.ExecuteReader)
        Command01.Dispose()
        DataGrid1.InitializeLifetimeService()
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = Elenco
        DataGrid1.Refresh()
        Cs_close(cs, Command01)
        DataGrid1.ReadOnly = True
        ' Errors in the layout steps below are skipped, for example when the result has fewer
        ' columns than these indexes expect.
        On Error Resume Next
        DataGrid1.Columns(0).Visible = False
        ' Columns 1 to 5 are the five language columns, each 300 wide.
        For i = 1 To 5
            DataGrid1.Columns(i).Width = 300
        Next i
        DataGrid1.Columns(6).Visible = False

        DataGrid1.Columns(7).Width = 150
        DataGrid1.Columns(1).ReadOnly = True
        On Error Resume Next
        DataGrid1.Rows(0).Selected = False
        ' Restores the scroll position and the selection saved at the last double-click. Row 0 and
        ' the top visible row are deselected first, so only the remembered row ends up selected.
        If Not IsNt(PosDgv1) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If
    End Sub

    ''' <summary>
    ''' Follows the same save flow as EN_KeyPress, but writes the francese column.
    ''' </summary>
    Private Sub FR_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles FR.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            If IsNt(FR.Text) Then
            Else
                Stringa = FR.Text
                If IsNt(C_Riga) Then
                    sql = "update dizionario set francese = '" & Replace(Stringa, "'", "''") & "' where italiano = '" & Replace(IT.Text, "'", "''") & "'"
                    EseguiSqlComm(sql)
                Else
                    sql = "update dizionario set francese = '" & Replace(Stringa, "'", "''") & "' where italiano = '" & Replace(IT.Text, "'", "''") & "'"
                    EseguiSqlComm(sql)
                    sql = "update dizionario set francese = '" & Replace(Stringa, "'", "''") & "' where id = " & C_Riga
                    EseguiSqlComm(sql)
                End If
                Ridimensiona()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Follows the same save flow as EN_KeyPress, but writes the Portoghese column.
    ''' </summary>
    Private Sub PO_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles PO.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            If IsNt(PO.Text) Then
            Else
                Stringa = PO.Text
                If IsNt(C_Riga) Then
                    sql = "update dizionario set Portoghese = '" & Replace(Stringa, "'", "''") & "' where italiano = '" & Replace(IT.Text, "'", "''") & "'"
                    EseguiSqlComm(sql)
                Else
                    sql = "update dizionario set Portoghese = '" & Replace(Stringa, "'", "''") & "' where italiano = '" & Replace(IT.Text, "'", "''") & "'"
                    EseguiSqlComm(sql)
                    sql = "update dizionario set Portoghese = '" & Replace(Stringa, "'", "''") & "' where id = " & C_Riga
                    EseguiSqlComm(sql)
                End If
                Ridimensiona()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

End Class
