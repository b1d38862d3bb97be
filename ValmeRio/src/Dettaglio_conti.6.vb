' Saves a five-level account title (codes T1–T5 with descriptions Dt1–Dt5) for the current project
' into ContiTitoli, and loads the grids that display accounts and titles. SalvataggioTitoli
' validates the form and spreads each edited description to every row that shares the same code
' path. It then writes the title row through an ADODB recordset, fills empty descriptions from
' matching rows, and reloads DataGrid2 through RidimensionaTitoli. Ridimensiona fills DataGrid1
' from the tempConti table named with NomePc. All methods share the form-level sql, cn,
' Id_Progetto and grid-position fields, which must be set before they run.
Imports ADODB
Imports System.Data.SqlClient
Imports ValmeRio.TraduciPFormsCondDG_14

Partial Friend Class Dettaglio_conti
    Inherits System.Windows.Forms.Form

    Private Sub SalvataggioTitoli()
        ' Each failed check shows a message, sets Errore to True and returns before any database
        ' write. Errore is only set to True here, never cleared, so the caller must reset it
        ' before testing it.
        If IsNothing.IsNt(T1.Text) Then
            MsgBox(S_NonCompleto(), MsgBoxStyle.Critical)
            Errore = True
            Exit Sub
        End If
        If IsNothing.IsNt(Dt1.Text) Then
            MsgBox(S_MancaPdC(), MsgBoxStyle.Critical)
            Errore = True
            Exit Sub
        End If
        ' Titolo is checked only after ComponiTitolo runs, so the check sees whatever that call
        ' leaves in Titolo.
        Call ComponiTitolo()
        If IsNothing.IsNt(Titolo.Text) Then
            MsgBox(S_NonCompleto(), MsgBoxStyle.Critical)
            Errore = True
            Exit Sub
        End If

        If IsNothing.IsNt(Category.Text) Then
            MsgBox(S_NonCompleto(), MsgBoxStyle.Critical)
            Errore = True
            Exit Sub
        End If


        ' The descriptions are normalised once here, so the UPDATE statements and the recordset
        ' below store the same values.
        Dt1.Text = Controlla_stringa_spazio(Dt1.Text)
        Dt2.Text = Controlla_stringa_spazio(Dt2.Text)
        Dt3.Text = Controlla_stringa_spazio(Dt3.Text)
        Dt4.Text = Controlla_stringa_spazio(Dt4.Text)
        Dt5.Text = Controlla_stringa_spazio(Dt5.Text)

        ' Copies Dt1 to every row of this project with the same T1, so all titles under one
        ' level-1 code share its description. Single quotes are doubled to keep text inside the
        ' SQL literal; for example Dell'Acqua becomes 'Dell''Acqua'. Id_Progetto is concatenated
        ' without quotes, as a number.
        sql = "Update contititoli SET DT1='" & Replace(Dt1.Text, "'", "''") & "'"
        sql = sql & vbCrLf & " where"
        sql = sql & vbCrLf & " idprogetto =" & Id_Progetto
        sql = sql & vbCrLf & " and"
        sql = sql & vbCrLf & " T1 = '" & Replace(T1.Text, "'", "''") & "'"
        cn.Execute(sql)
        ' A level-2 description is spread only when T2 is filled, and only to rows matching both
        ' T1 and T2, so other branches keep their own text.
        If Not IsNothing.IsNt(T2.Text) Then
            sql = "Update contititoli SET DT2='" & Replace(Dt2.Text, "'", "''") & "'"
            sql = sql & vbCrLf & " where"
            sql = sql & vbCrLf & " idprogetto =" & Id_Progetto
            sql = sql & vbCrLf & " and"
            sql = sql & vbCrLf & " T1 = '" & Replace(T1.Text, "'", "''") & "'"
            sql = sql & vbCrLf & " and"
            sql = sql & vbCrLf & " T2 = '" & Replace(T2.Text, "'", "''") & "'"
            cn.Execute(sql)
        End If
        ' Level n is spread only when every code from T2 to Tn is filled. For example, if T2 is
        ' empty and T3 is filled, no DT3 update runs. T1 is not tested again because the checks
        ' above already require it.
        If Not IsNothing.IsNt(T3.Text) And Not IsNothing.IsNt(T2.Text) Then
            sql = "Update contititoli SET DT3='" & Replace(Dt3.Text, "'", "''") & "'"
            sql = sql & vbCrLf & " where"
            sql = sql & vbCrLf & " idprogetto =" & Id_Progetto
            sql = sql & vbCrLf & " and"
            sql = sql & vbCrLf & " T1 = '" & Replace(T1.Text, "'", "''") & "'"
            sql = sql & vbCrLf & " and"
            sql = sql & vbCrLf & " T2 = '" & Replace(T2.Text, "'", "''") & "'"
            sql = sql & vbCrLf & " and"
            sql = sql & vbCrLf & " T3 = '" & Replace(T3.Text, "'", "''") & "'"
            cn.Execute(sql)
        End If
        If Not IsNothing.IsNt(T4.Text) And Not IsNothing.IsNt(T3.Text) And Not IsNothing.IsNt(T2.Text) Then
            sql = "Update contititoli SET DT4='" & Replace(Dt4.Text, "'", "''") & "'"
            sql = sql & vbCrLf & " where"
            sql = sql & vbCrLf & " idprogetto =" & Id_Progetto
            sql = sql & vbCrLf & " and"
            sql = sql & vbCrLf & " T1 = '" & Replace(T1.Text, "'", "''") & "'"
            sql = sql & vbCrLf & " and"
            sql = sql & vbCrLf & " T2 = '" & Replace(T2.Text, "'", "''") & "'"
            sql = sql & vbCrLf & " and"
            sql = sql & vbCrLf & " T3 = '" & Replace(T3.Text, "'", "''") & "'"
            sql = sql & vbCrLf & " and"
            sql = sql & vbCrLf & " T4 = '" & Replace(T4.Text, "'", "''") & "'"
            cn.Execute(sql)
        End If
        If Not IsNothing.IsNt(T5.Text) And Not IsNothing.IsNt(T4.Text) And Not IsNothing.IsNt(T3.Text) And Not IsNothing.IsNt(T2.Text) Then
            sql = "Update contititoli SET DT5='" & Replace(Dt5.Text, "'", "''") & "'"
            sql = sql & vbCrLf & " where"
            sql = sql & vbCrLf & " idprogetto =" & Id_Progetto
            sql = sql & vbCrLf & " and"
            sql = sql & vbCrLf & " T1 = '" & Replace(T1.Text, "'", "''") & "'"
            sql = sql & vbCrLf & " and"
            sql = sql & vbCrLf & " T2 = '" & Replace(T2.Text, "'", "''") & "'"
            sql = sql & vbCrLf & " and"
            sql = sql & vbCrLf & " T3 = '" & Replace(T3.Text, "'", "''") & "'"
            sql = sql & vbCrLf & " and"
            sql = sql & vbCrLf & " T4 = '" & Replace(T4.Text, "'", "''") & "'"
            sql = sql & vbCrLf & " and"
            sql = sql & vbCrLf & " T5 = '" & Replace(T5.Text, "'", "''") & "'"
            cn.Execute(sql)

        End If

        ' With no current row in C_Riga, the query uses idtitolo=0. If no row matches, the EOF
        ' branch below adds one. A keyset cursor with pessimistic locking lets the row be edited
        ' in place.
        If IsNothing.IsNt(C_Riga) Then
            TblInput = "Select * from ContiTitoli where idtitolo=0"
            rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Else
            TblInput = "Select * from ContiTitoli where idtitolo=" & C_Riga
            rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        End If
        If rrcd1.EOF Then
            ' A new row starts with idtitolo 0. GiveIdTitolo is called only after the recordset is
            ' closed.
            rrcd1.AddNew()
            rrcd1.Fields("idtitolo").Value = 0
        End If
        ' All ten code and description fields are written even when empty, so clearing a lower
        ' level on the form also clears it in the stored row.
        rrcd1.Fields("t1").Value = T1.Text
        rrcd1.Fields("Dt1").Value = Dt1.Text
        rrcd1.Fields("t2").Value = T2.Text
        rrcd1.Fields("Dt2").Value = Dt2.Text
        rrcd1.Fields("t3").Value = T3.Text
        rrcd1.Fields("Dt3").Value = Dt3.Text
        rrcd1.Fields("t4").Value = T4.Text
        rrcd1.Fields("Dt4").Value = Dt4.Text
        rrcd1.Fields("t5").Value = T5.Text
        rrcd1.Fields("Dt5").Value = Dt5.Text
        rrcd1.Fields("BudgetItem").Value = Category.Text
        rrcd1.Fields("Titolo").Value = Titolo.Text
        rrcd1.Fields("idprogetto").Value = Id_Progetto

        rrcd1.Update()

        If IsNothing.IsNt(rrcd1.Fields("idtitolo").Value) Then
        End If

        rrcd1.Update()

L_OK:
        rrcd1.Close()


        Call GiveIdTitolo()
        ' Backfill: every row of the project whose Dt1 is null takes the largest Dt1 among rows
        ' with the same T1. For example, rows A/'Costi' and A/null make the null one 'Costi'. MAX
        ' ignores nulls, so if every sibling is null the value stays null.
        sql = "Update Contititoli set Dt1 = "
        sql = sql & vbCrLf & " (Select max(dt1) from contititoli CT "
        sql = sql & vbCrLf & "where t1 = ContiTitoli.t1 "
        sql = sql & vbCrLf & "And idprogetto = " & Id_Progetto & " )"
        sql = sql & vbCrLf & " where idprogetto = " & Id_Progetto & " And dt1 Is null"
        cn.Execute(sql)
        ' Deeper levels match on the whole code prefix. A row whose t2 is null never matches,
        ' because t2 = null is not true in SQL, so its Dt2 stays null.
        sql = "Update Contititoli Set Dt2 = "
        sql = sql & vbCrLf & " (Select max(dt2) from contititoli CT  "
        sql = sql & vbCrLf & "where t1 = ContiTitoli.t1 "
        sql = sql & vbCrLf & "AND t2 = ContiTitoli.t2 "
        sql = sql & vbCrLf & "And idprogetto = " & Id_Progetto & " ) "
        sql = sql & vbCrLf & " where idprogetto = " & Id_Progetto & " And dt2 Is null"
        cn.Execute(sql)
        sql = "Update Contititoli Set Dt3 = "
        sql = sql & vbCrLf & " (Select max(dt3) from contititoli CT "
        sql = sql & vbCrLf & "where t1 = ContiTitoli.t1 "
        sql = sql & vbCrLf & "AND t2 = ContiTitoli.t2 "
        sql = sql & vbCrLf & "AND t3 = ContiTitoli.t3 "
        sql = sql & vbCrLf & "And idprogetto = " & Id_Progetto & " ) "
        sql = sql & vbCrLf & " where idprogetto = " & Id_Progetto & " And dt3 Is null"
        cn.Execute(sql)
        sql = "Update Contititoli Set Dt4 = "
        sql = sql & vbCrLf & " (Select max(dt4) from contititoli CT "
        sql = sql & vbCrLf & "where t1 = ContiTitoli.t1 "
        sql = sql & vbCrLf & "AND t2 = ContiTitoli.t2 "
        sql = sql & vbCrLf & "AND t3 = ContiTitoli.t3 "
        sql = sql & vbCrLf & "AND t4 = ContiTitoli.t4 "
        sql = sql & vbCrLf & "And idprogetto = " & Id_Progetto & " ) "
        sql = sql & vbCrLf & " where idprogetto = " & Id_Progetto & " And dt4 Is null"
        cn.Execute(sql)
        sql = "Update Contititoli Set Dt5 = "
        sql = sql & vbCrLf & " (Select max(dt5) from contititoli CT "
        sql = sql & vbCrLf & "where t1 = ContiTitoli.t1 "
        sql = sql & vbCrLf & "AND t2 = ContiTitoli.t2 "
        sql = sql & vbCrLf & "AND t3 = ContiTitoli.t3 "
        sql = sql & vbCrLf & "AND t4 = ContiTitoli.t4 "
        sql = sql & vbCrLf & "AND t5 = ContiTitoli.t5 "
        sql = sql & vbCrLf & "And idprogetto = " & Id_Progetto & " ) "
        sql = sql & vbCrLf & " where idprogetto = " & Id_Progetto & " And dt5 Is null"
        cn.Execute(sql)

        ' The titles grid is reloaded only after the backfill, so it shows the values completed by
        ' those statements.
        Call RidimensionaTitoli()

        Me.Cursor = Cursors.Default
        Exit Sub
L_1:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    Private Sub Ridimensiona()
        ' Any error shows its message, and Resume Next continues with the following statement, so
        ' grid setup goes on even after a failed step.
        On Error GoTo L0

        ' The LEFT JOINs keep accounts that have no title or no CoGe group; those accounts show
        ' null in the joined columns. The column order of this SELECT fixes the grid indices used
        ' below.
        sql = "SELECT tempConti" & NomePc & ".IdConto, "
        sql = sql & vbCrLf & " contiTitoli.Titolo AS Livello, "
        sql = sql & vbCrLf & " tempConti" & NomePc & ".Category as Category, "
        sql = sql & vbCrLf & " tempConti" & NomePc & ".Number, "
        sql = sql & vbCrLf & " tempConti" & NomePc & ".ContoReport AS Chiave, "
        sql = sql & vbCrLf & " tempConti" & NomePc & ".NomeConto AS Descrizione_conto, "
        sql = sql & vbCrLf & " GruppiCoGe.budgetitem, "
        sql = sql & vbCrLf & " GruppiCoGe.Dettagli, "
        sql = sql & vbCrLf & " tempConti" & NomePc & ".IDTitolo as IDTipoConto, "
        sql = sql & vbCrLf & " tempConti" & NomePc & ".IdGruppoCoge, "
        sql = sql & vbCrLf & " tempConti" & NomePc & ".Idautonumber"
        sql = sql & vbCrLf & "  , UnMisura "
        sql = sql & vbCrLf & "  , Quant "
        sql = sql & vbCrLf & "  , Price"
        sql = sql & vbCrLf & " , FirstBudget"
        sql = sql & vbCrLf & " , Revisions"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " tempConti" & NomePc & " "
        sql = sql & vbCrLf & " LEFT JOIN ContiTitoli ON tempConti" & NomePc & ".IDTitolo = contiTitoli.IDTitolo "
        sql = sql & vbCrLf & " LEFT JOIN GruppiCoGe ON tempConti" & NomePc & ".IdGruppoCoge = GruppiCoGe.IDGruppo"

        sql = sql & vbCrLf & " ORDER BY tempConti" & NomePc & ".ContoReport"
        Call Apri_Cs()
        ' Elenco here is the form-level table, whereas RidimensionaTitoli declares its own local
        ' Elenco. The query text is kept in StringaExportDataGrid1.
        Elenco = New DataTable
        Command = cs.CreateCommand()
        Command.CommandText = sql
        StringaExportDataGrid1 = Command.CommandText
        Elenco.Clear()
        Elenco.Load(Command.ExecuteReader)
        Command.Dispose()

        DataGrid1.InitializeLifetimeService()

        Dim TableGrid As New BindingSource(Elenco, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = TableGrid
        If Not DataGrid1.DataSource Is Nothing Then
            For Each column As DataGridViewColumn In DataGrid1.Columns

                ' Each header is wrapped in an auto-filter header cell, and each column gets a
                ' 10.2-pixel font.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next

        End If
        DataGrid1.RowTemplate.Height = 19


        ' The connection can be closed at this point because Load has already copied all rows into
        ' Elenco.
        Cs_close(cs, Command)
        DataGrid1.ReadOnly = True
        rcdcount.Text = DataGrid1.Rows.Count
        ' Indices follow the SELECT: 0 IdConto, 8 IDTipoConto, 9 IdGruppoCoge and 10 Idautonumber
        ' are hidden, and 11 to 15 are UnMisura, Quant, Price, FirstBudget and Revisions.
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).HeaderText = "Livello"
        DataGrid1.Columns(1).Width = 300
        DataGrid1.Columns(2).Width = 90
        DataGrid1.Columns(3).Width = 70
        DataGrid1.Columns(4).HeaderText = "Chiave"
        DataGrid1.Columns(4).Width = 150
        DataGrid1.Columns(5).HeaderText = "Descrizione B.Item"
        DataGrid1.Columns(5).Width = 250
        DataGrid1.Columns(6).Width = 90
        DataGrid1.Columns(6).HeaderText = "Conto"

        DataGrid1.Columns(7).HeaderText = "Class.Piano Dei Conti"
        DataGrid1.Columns(7).Width = 250
        DataGrid1.Columns(8).Visible = False
        DataGrid1.Columns(9).Visible = False
        DataGrid1.Columns(10).Visible = False
        DataGrid1.Columns(11).Width = 100
        DataGrid1.Columns(12).Width = 80
        DataGrid1.Columns(13).Width = 80

        ' Columns 12–15 (Quant to Revisions) are reset to width 90, which overrides the widths
        ' just given to 12 and 13. They are right-aligned with two decimals and grouping, so
        ' 1234.5 shows as 1,234.50 under a culture that uses those separators.
        For i = 12 To 15
            DataGrid1.Columns(i).Width = 90
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Next i

        ' Errors in restoring the saved position, such as PosDgv1 beyond the last row, are
        ' skipped. The grid scrolls to PosStart1, then PosDgv1 is reselected.
        On Error Resume Next
        DataGrid1.Rows(0).Selected = False
        If Not IsNothing.IsNt(PosDgv1) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If

        TraduciFormDataGrid_dettaglio_conti()
        Exit Sub
L0:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    Private Sub RidimensionaTitoli()

        ' Columns come out as 0 IdTitolo, 1–10 T1/DT1 to T5/DT5, 11 BudgetItem, 12 Titolo, 13 Id
        ' and 14 IdProgetto, ordered by BudgetItem.
        sql = " SELECT        "
        sql = sql & vbCrLf & " IdTitolo"
        sql = sql & vbCrLf & " , T1"
        sql = sql & vbCrLf & " , DT1"
        sql = sql & vbCrLf & " , T2"
        sql = sql & vbCrLf & " , DT2"
        sql = sql & vbCrLf & " , T3"
        sql = sql & vbCrLf & " , DT3"
        sql = sql & vbCrLf & " , T4"
        sql = sql & vbCrLf & " , DT4"
        sql = sql & vbCrLf & " , T5"
        sql = sql & vbCrLf & " , DT5"
        sql = sql & vbCrLf & " , BudgetItem"
        sql = sql & vbCrLf & " , Titolo"
        sql = sql & vbCrLf & " , Id"
        sql = sql & vbCrLf & " , IdProgetto"
        sql = sql & vbCrLf & " FROM           contiTitoli"
        sql = sql & vbCrLf & " WHERE IdProgetto =" & Id_Progetto
        sql = sql & vbCrLf & " ORDER BY"
        sql = sql & vbCrLf & " BudgetItem"

        Call Apri_Cs1()
        ' This local Elenco shadows the form-level field, so DataGrid1's table is not touched.
        Dim Elenco As New DataTable
        Command1 = cs1.CreateCommand()
        Command1.CommandText = sql
        StringaExportDataGrid2 = Command1.CommandText
        Elenco.Clear()
        Elenco.Load(Command1.ExecuteReader)
        Command1.Dispose()

        DataGrid2.InitializeLifetimeService()

        Dim TableGrid As New BindingSource(Elenco, Nothing)
        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = TableGrid
        If Not DataGrid2.DataSource Is Nothing Then
            For Each column As DataGridViewColumn In DataGrid2.Columns

                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next

        End If

        DataGrid2.RowTemplate.Height = 19

        Cs_close(cs1, Command1)
        DataGrid2.ReadOnly = True
        ' IdTitolo, Id and IdProgetto are hidden. Code columns get 70 and description columns get
        ' 200, alternating from T1 through Titolo.
        DataGrid2.Columns(0).Visible = False
        DataGrid2.Columns(13).Visible = False
        DataGrid2.Columns(14).Visible = False
        DataGrid2.Columns(0).Width = 90
        DataGrid2.Columns(1).Width = 70
        DataGrid2.Columns(2).Width = 200
        DataGrid2.Columns(3).Width = 70
        DataGrid2.Columns(4).Width = 200
        DataGrid2.Columns(5).Width = 70
        DataGrid2.Columns(6).Width = 200
        DataGrid2.Columns(7).Width = 70
        DataGrid2.Columns(8).Width = 200
        DataGrid2.Columns(9).Width = 70
        DataGrid2.Columns(10).Width = 200
        DataGrid2.Columns(11).Width = 70
        DataGrid2.Columns(12).Width = 200

        ' No error handler is active before this line, so earlier failures in this method reach
        ' the caller. Only the position restore ignores errors.
        On Error Resume Next
        DataGrid2.Rows(0).Selected = False
        If Not IsNothing.IsNt(PosDgv2) Then
            DataGrid2.FirstDisplayedScrollingRowIndex = PosStart2
            DataGrid2.Rows(DataGrid2.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid2.Rows(0).Selected = False
            DataGrid2.Rows(PosDgv2).Selected = True
        End If

    End Sub

    ''' <summary>
    ''' Creates the project's budget table only when TrovaTabella reports that the name built by
    ''' F_TabBudget does not exist; otherwise it returns without changes.
    ''' </summary>
    Public Sub Execute_Budget_Create()
        '*************crea tabella budget se non esiste
        Tbloutput1 = F_TabBudget(Id_Progetto)
        Dim Esiste As Boolean
        Dim DIR As String

        ' DIR and Tbloutput1 both come from F_TabBudget(Id_Progetto), so the name checked and the
        ' name created are derived from the same project.
        DIR = F_TabBudget(Id_Progetto)

        Esiste = TrovaTabella(DIR)
        If Esiste = False Then
        Else
            Exit Sub
        End If

        CreaTabellaBudget(Tbloutput1)

    End Sub

End Class
