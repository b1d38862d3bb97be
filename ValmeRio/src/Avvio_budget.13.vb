' Tidies the budget tables through a shared connection, then lists projects whose extension date
' does not match any of their report dates, and opens a project from that list. RecuperaTitles
' strips spaces and resets links so that account rows can be matched to budget titles by text
' within the same project, then deletes titles that no account uses. RidimensionaDateErrate fills
' DataGridView4 with the mismatched projects, and a double click there takes the hidden Id column
' to open the project form and hide this one.
Option Strict Off
Option Explicit On
Imports System
Imports System.Data
Imports System.Drawing.Font
Imports System.Resources.ResourceManager

Partial Friend Class Avvio_budget
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The order of the statements matters: spaces are removed before Category is compared with
    ''' BudgetItem so that the match is not missed, links are set to 0 before rows are matched
    ''' again, and unused titles are deleted only after accounts have been linked.
    ''' </summary>
    Private Sub RecuperaTitles()

        ' Avert2 shows the message and resumes at the next statement, so one failing UPDATE does
        ' not stop the later ones.
        On Error GoTo Avert2
        sql = " UPDATE conti Set IdSede =  " & Identificasede.Id_SedeGlobale & " Where idsede is null or idsede =0"
        cn.Execute(sql)
        sql = " UPDATE conti Set idSedeLocale =  " & Identificasede.Id_SedeGlobale & " Where idSedeLocale is null or idSedeLocale =0"
        cn.Execute(sql)
        ' The count has no project filter. For example, if two title rows share IdTitolo 5 and
        ' both have IdProgetto above 10000001, both are set to 0, while a row at or below that
        ' threshold keeps 5.
        sql = " UPDATE    contiTitoli Set IdTitolo =0 "
        sql = sql & vbCrLf & " WHERE   ( (SELECT  COUNT(IdTitolo) AS Expr1"
        sql = sql & vbCrLf & "                   FROM  contiTitoli AS T2"
        sql = sql & vbCrLf & "                 WHERE  (IdTitolo = Contititoli.IdTitolo)) > 1)"
        sql = sql & vbCrLf & " and IdProgetto > 10000001"
        cn.Execute(sql)
        sql = " UPDATE    contiTitoli Set "
        sql = sql & vbCrLf & " T1  =REPLACE(T1,' ','')"
        sql = sql & vbCrLf & "  , T2  =REPLACE(T2,' ','')"
        sql = sql & vbCrLf & "  , T3  =REPLACE(T3,' ','')"
        sql = sql & vbCrLf & "  , T4  =REPLACE(T4,' ','')"
        sql = sql & vbCrLf & "  , T5  =REPLACE(T5,' ','')"
        sql = sql & vbCrLf & "  , BudgetItem  =REPLACE(BudgetItem,' ','') "
        cn.Execute(sql)

        sql = " UPDATE    conti  Set "
        sql = sql & vbCrLf & " Category  =REPLACE(Category,' ','')"
        sql = sql & vbCrLf & "  , ContoReport  =REPLACE(ContoReport,' ','')"
        sql = sql & vbCrLf & "  , IdChiave  =REPLACE(IdChiave  ,' ','') "
        cn.Execute(sql)
        ' This runs after the space removal, so IdChiave takes the value of ContoReport with its
        ' spaces already stripped.
        sql = " UPDATE    conti  Set "
        sql = sql & vbCrLf & "   IdChiave  =ContoReport "
        cn.Execute(sql)

        ' An account keeps its IdTitolo only if a title with that Id exists in the same project.
        ' Otherwise it is set to 0, which makes it a candidate for the matching by category below.
        sql = " UPDATE    conti  Set idTitolo = 0 where not exists (Select IdTitolo "
        sql = sql & vbCrLf & " FROM ContiTitoli "
        sql = sql & vbCrLf & " where IdTitolo = Conti.IdTitolo "
        sql = sql & vbCrLf & " AND IdProgetto = Conti.IdProgetto) "
        cn.Execute(sql)
        GiveIdTitolo()


        ' This only fills rows whose IdTitolo is 0 or Null. The lowest matching IdTitolo is used
        ' when several titles share a BudgetItem, and rows with no matching title keep their
        ' current value.
        sql = " UPDATE    conti  Set idTitolo = " & vbCrLf &
        " (Select Min(IdTitolo) " & vbCrLf &
        "             FROM ContiTitoli " & vbCrLf &
        "             where BudgetItem = Conti.Category " & vbCrLf &
        "             AND IdProgetto = Conti.IdProgetto) " & vbCrLf &
        " WHERE NOT (Select Min(IdTitolo) " & vbCrLf &
        "             FROM ContiTitoli " & vbCrLf &
        "             where BudgetItem = Conti.Category " & vbCrLf &
        "             AND IdProgetto = Conti.IdProgetto) IS NULL " & vbCrLf &
        " AND (IdTitolo =0 OR IdTitolo IS Null)"

        cn.Execute(sql)

        ' Title rows that no account in the same project refers to are removed, including the ones
        ' set to 0 above that no account points at.
        sql = "DELETE FROM ContiTitoli " & vbCrLf &
        "  WHERE NOT EXISTS (Select IdTitolo " & vbCrLf &
        "             FROM Conti  " & vbCrLf &
        "             where IdTitolo = ContiTitoli.IdTitolo " & vbCrLf &
        "             AND IdProgetto = ContiTitoli.IdProgetto  )"
        cn.Execute(sql)
        Exit Sub

Avert2:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    Private Sub RidimensionaDateErrate()
        On Error Resume Next

        ' Fine is the latest Report date on or before IdDateProroga. For example, with reports on
        ' days 10, 15 and 25 and IdDateProroga 20, Fine is 15, so the project is listed. A project
        ' with no such report gives a Null comparison and is left out.
        sql = " SELECT  TitoloBreve" & vbCrLf &
             ",         (SELECT  MAX(IdData) AS Expr1" & vbCrLf &
             "         FROM   datereport" & vbCrLf &
             "         WHERE  (ID = progetti.ID) " & vbCrLf &
             "         AND (KindOfReport ='Report')" & vbCrLf &
             "         AND (IdData <= progetti.IdDateProroga)) AS Fine" & vbCrLf &
             " , IdDateProroga" & vbCrLf &
             " , Id" & vbCrLf &
             " FROM   progetti" & vbCrLf &
             " WHERE  (NOT" & vbCrLf &
          "         ((SELECT  MAX(IdData) AS Expr1" & vbCrLf &
          "          FROM   datereport AS datereport_1" & vbCrLf &
          "          WHERE  (ID = progetti.ID) " & vbCrLf &
          "          AND (KindOfReport ='Report')" & vbCrLf &
          "          AND (IdData <= progetti.IdDateProroga)) = IdDateProroga))" & vbCrLf &
          " ORDER BY TitoloBreve"


        Apri_Cs()
        Dim MyDataTable As New DataTable
        ' The handler is switched on only after Apri_Cs, so a failure inside Apri_Cs is ignored
        ' under Resume Next.
        On Error GoTo errore
        Command = cs.CreateCommand
        Command.CommandText = sql
        MyDataTable.Clear()
        MyDataTable.Load(Command.ExecuteReader)
        Command.Dispose()
        DataGridView4.InitializeLifetimeService()
        Dim Bsrc As BindingSource = New BindingSource(MyDataTable, Nothing)
        DataGridView4.ReadOnly = False
        DataGridView4.DataSource = Bsrc
        Dim Col As DataGridViewColumn
        If DataGridView4.DataSource IsNot Nothing Then
            ' Set The Header Cells to Our Custom Header Cell
            For Each Col In DataGridView4.Columns
                ' Each header cell is wrapped in the auto-filter header cell, which is built from
                ' the original header cell.
                Col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(Col.HeaderCell)
                Col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, _
                GraphicsUnit.Pixel)
            Next Col
        End If
        DataGridView4.AutoResizeColumns()
        DataGridView4.AutoResizeRows()

        ' The rows are already loaded into MyDataTable, so the grid keeps its data after the
        ' command and connection are closed.
        Cs_close(cs, Command)
        DataGridView4.Refresh()
        DataGridView4.Columns.Item(0).Width = 180
        ' Column 3 is Id. It is hidden here, but the double-click handler still reads it.
        DataGridView4.Columns.Item(3).Visible = False

        For i = 1 To 2
            DataGridView4.Columns.Item(i).Width = 70
            DataGridView4.Columns.Item(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        Next

        ' Column 1 holds Fine, the report date, and column 2 holds IdDateProroga.
        DataGridView4.Columns(0).HeaderText = "Project"
        DataGridView4.Columns(1).HeaderText = "Wrong Date"
        DataGridView4.Columns(2).HeaderText = "End Date"


        Exit Sub
errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub


    Private Sub DataGridView4_DblClick(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles DataGridView4.DoubleClick
        On Error Resume Next
        If IsNothing.IsNt(DataGridView4.Rows.Count) = True Then
            Exit Sub
        End If
        On Error Resume Next

        ' The first visible row and the selected row are saved in PosStart1 and PosDgv1 before
        ' this form is hidden.
        PosStart1 = DataGridView4.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGridView4.CurrentRow.Index

        ' Nothing is opened when the selected row has no ID value.
        If IsNothing.IsNt(DataGridView4.Rows(DataGridView4.CurrentRow.Index).Cells("ID").Value) = False Then
            Id_Progetto = DataGridView4.Rows(DataGridView4.CurrentRow.Index).Cells("ID").Value
            DcProg1.Text = CaricaValore("progetti", "titolobreve", "id", Id_Progetto)

            ' CheckBox3 on Project is checked before LoadForm is called, and this form is hidden
            ' afterwards.
            Project.CheckBox3.CheckState = CheckState.Checked
            LoadForm("project", True)
            Hide()
            Cursor = Cursors.Default

        End If

    End Sub
End Class
