' Loads the rows of a per-workstation table whose contact appears more than once into DataGrid1 as
' a read-only grid, then lays out its columns. Ridimensiona builds one SQL query over the table
' named from NomePc, optionally narrowed by C_Contatto and C_FiltraComp. It runs the query on the
' shared connection cs opened by Apri_Cs and binds the result through a BindingSource. The query
' text is kept in StringaExportDataGrid1. Column formatting depends on the position of each column
' in the select list, and the earlier scroll position and selected row are restored from PosStart1
' and PosDgv1.
Partial Friend Class ChiusuraDebitoriCAuto
    Inherits System.Windows.Forms.Form

    Private Sub Ridimensiona()


        ' Each workstation reads its own table, so the table name is rebuilt from NomePc on every
        ' call and repeated as the column prefix throughout the query.
        NomeTabella = "ChiusuraAutoOng" & NomePc

        sql = "select IDTransazione,"
        sql = sql & vbCrLf & "  conti.contoreport ,"
        sql = sql & vbCrLf & "  conti.nomeconto ,"
        sql = sql & vbCrLf & "  contatti.NomeSocietà ,"
        ' Casting Spunta to Bit makes the column load as Boolean, so the grid shows it as a
        ' checkbox column, later headed "Chiudi".
        sql = sql & vbCrLf & " cast(" & NomeTabella & ".Spunta as Bit) as Spunta ,"
        sql = sql & vbCrLf & "  valute.descrizione as Curr,"

        sql = sql & vbCrLf & "  ImportoDepositi  ,"
        sql = sql & vbCrLf & "  ImportoPrelievi  ,"

        sql = sql & vbCrLf & "  EuroDepositi ,"
        sql = sql & vbCrLf & "  EuroPrelievi , "

        sql = sql & vbCrLf & "  DValuta as Saldo,"
        sql = sql & vbCrLf & "  AValuta , "
        sql = sql & vbCrLf & NomeTabella & ".IdProgetto  ,"
        sql = sql & vbCrLf & NomeTabella & ".idgruppo ,"
        sql = sql & vbCrLf & NomeTabella & ".IDConto," 'ritorna il conto originario
        sql = sql & vbCrLf & NomeTabella & ".IDContatto ,"
        sql = sql & vbCrLf & NomeTabella & ".IdValuta," 'ritorna l'id valuta
        sql = sql & vbCrLf & NomeTabella & ".idprogettorendiconto ,"
        sql = sql & vbCrLf & NomeTabella & ".IdSedeCompetenza,"
        sql = sql & vbCrLf & NomeTabella & ".IdSedeamm"

        sql = sql & vbCrLf & ", progetti.titolobreve"
        sql = sql & vbCrLf & ", E.Città as Competenza"
        sql = sql & vbCrLf & ", EE.Città as Field,"


        sql = sql & vbCrLf & "  C_Valuta ,"
        sql = sql & vbCrLf & "  C_Progetto ,"
        sql = sql & vbCrLf & "  C_Amm,"
        sql = sql & vbCrLf & "  C_Comp,"

        sql = sql & vbCrLf & "  Min_Valuta ,"
        sql = sql & vbCrLf & "  Min_Progetto ,"
        sql = sql & vbCrLf & "  Min_Comp,"
        sql = sql & vbCrLf & "  Min_Amm,"

        sql = sql & vbCrLf & NomeTabella & ".badge"


        sql = sql & vbCrLf & " from "
        sql = sql & NomeTabella


        ' Inner joins drop any row whose account, group, currency or report project has no match.
        ' The left joins keep rows that have no contact or no site.
        sql = sql & vbCrLf & "  inner join conti         on " & NomeTabella & ".idconto = conti.idconto"
        sql = sql & vbCrLf & "  left join contatti       on " & NomeTabella & ".idcontatto = contatti.idcontatto"
        sql = sql & vbCrLf & "  inner join gruppicoge    on " & NomeTabella & ".idgruppo = gruppicoge.idgruppo"
        sql = sql & vbCrLf & "  inner join valute        on " & NomeTabella & ".idValuta = valute.id"
        sql = sql & vbCrLf & "  inner join progetti      on " & NomeTabella & ".idprogettorendiconto = progetti.id"

        sql = sql & vbCrLf & "  left join elencosedi E   on " & NomeTabella & ".idsedecompetenza = E.idsede"
        sql = sql & vbCrLf & "  left join elencosedi EE  on " & NomeTabella & ".idsedeamm = EE.idsede"

        Dim aa As Short = Len(sql)


        ' Keeps a row only when its IDContatto occurs at least twice in the table. For example, a
        ' contact with a single row is excluded. A row with a null contact is also excluded,
        ' because the equality inside the subquery never holds for null.
        sql = sql & vbCrLf & " where exists ("
        sql = sql & vbCrLf & " Select Count(idcontatto) as Conta from " & NomeTabella & " P "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " P.idcontatto =" & NomeTabella & ".idcontatto "
        sql = sql & vbCrLf & " group by idcontatto"
        sql = sql & vbCrLf & " having Count(idcontatto)> 1 "
        sql = sql & vbCrLf & " ) "

        ' Both optional filters are added to the where clause with AND, and each value is written
        ' directly into the query text.
        If Not IsNt(C_Contatto) Then
            sql = sql & " AND " & NomeTabella & ".IDContatto = " & C_Contatto
        End If

        If Not IsNt(C_FiltraComp) Then
            sql = sql & " AND " & NomeTabella & ".IdSedeCompetenza = " & C_FiltraComp
        End If

        ' Sorting by company and then by account keeps all rows of the same contact next to each
        ' other in the grid.
        sql = sql & vbCrLf & " order by "
        sql = sql & vbCrLf & "  contatti.NomeSocietà ," 'ex conto
        sql = sql & vbCrLf & "  conti.contoreport ," 'ex contatto
        sql = sql & vbCrLf & "progetti.titolobreve,"

        sql = sql & vbCrLf & "  " & NomeTabella & ".Spunta "

        sql = sql & vbCrLf & ", E.Città"
        sql = sql & vbCrLf & ", EE.Città"


        Apri_Cs()

        Dim Command2 As New SqlClient.SqlCommand
        Dim Tabella2 As DataTable

        Command2 = cs.CreateCommand

        Command2.CommandText = sql

        StringaExportDataGrid1 = Command2.CommandText

        Tabella2 = New DataTable
        Tabella2.Clear()
        Tabella2.Load(Command2.ExecuteReader())
        Command2.Dispose()

        DataGrid1.InitializeLifetimeService()
        DataGrid1.ReadOnly = False
        DataGrid1.RowTemplate.ReadOnly = False
        DataGrid1.RowTemplate.Height = 19
        DataGrid1.RowTemplate.ReadOnly = True

        Dim bindingSource1 As New BindingSource
        bindingSource1.DataSource = Tabella2
        DataGrid1.DataSource = bindingSource1
        DataGrid1.ReadOnly = True

        Cs_close(cs, Command2)

        ' From here on, a failing column statement is skipped and execution continues. This lets
        ' the layout tolerate a result with fewer columns than expected.
        On Error Resume Next
        Dim kl As Integer

        For kl = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(kl).ReadOnly = True
        Next

        ' These indexes follow the select list. Columns 0 to 2 are the transaction id, report
        ' account and account name.
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Visible = False
        DataGrid1.Columns(2).Visible = False

        DataGrid1.Columns(3).Width = 255

        DataGrid1.Columns(4).HeaderText = "Chiudi"
        DataGrid1.Columns(4).Width = 70

        DataGrid1.Columns(5).Width = 70

        DataGrid1.Columns(6).Width = 100
        DataGrid1.Columns(7).Width = 100
        DataGrid1.Columns(8).Width = 100
        DataGrid1.Columns(9).Width = 100

        ' Column 6 holds ImportoDepositi and is shown as "Saldo Val". Columns 8 and 9 hold
        ' EuroDepositi and EuroPrelievi.
        DataGrid1.Columns(6).HeaderText = "Saldo  Val"
        DataGrid1.Columns(7).Visible = False

        DataGrid1.Columns(8).HeaderText = "Saldo €"
        DataGrid1.Columns(9).HeaderText = "Saldo Compl.vo"

        Dim ccb As Integer
        For ccb = 10 To 11
            DataGrid1.Columns(ccb).Visible = False
        Next

        ' With the 32 columns of the select list, this hides columns 12 to 19, which hold the id
        ' fields from IdProgetto through IdSedeamm.
        For ccb = 12 To DataGrid1.Columns.Count - 13
            DataGrid1.Columns(ccb).Visible = False
        Next

        DataGrid1.Columns(20).HeaderText = "Progetto"
        DataGrid1.Columns(20).Width = 270

        DataGrid1.Columns(21).Width = 150
        DataGrid1.Columns(22).Width = 150


        ' Columns from 23 onward hold the C_ and Min_ values and badge, and all of them are
        ' hidden.
        For ccb = 23 To DataGrid1.ColumnCount - 1
            DataGrid1.Columns(ccb).Visible = False
        Next


        ' This styles the six amount columns, 6 to 11. With comma grouping, a value of 1234.5 is
        ' shown as 1,234.50, right-aligned.
        For ccb = 6 To 11
            DataGrid1.Columns(ccb).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(ccb).Width = 100
            DataGrid1.Columns(ccb).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

        On Error Resume Next
        DataGrid1.Rows(0).Selected = False
        ' Unless IsNt holds for PosDgv1, the grid scrolls back to PosStart1 and reselects row
        ' PosDgv1, after clearing the default selection on the first rows.
        If Not IsNt(PosDgv1) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True

        End If
        Exit Sub

Errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Class
