' Fills DataGrid1 with the rows of a table whose name is ChiusuraAutoOng followed by
' ApriDbSede.NomePc. Only account and contact pairs with more than one movement are shown, and
' only one account when C_Conto is set. The SQL is built in the shared sql field, run on the
' connection cs, and also stored in StringaExportDataGrid1. The result is bound through a
' BindingSource and each column gets an auto-filter header. Visibility, widths, captions and
' number formats are then set by fixed column position, so they depend on the order of the select
' list, and a saved row selection is restored.
Imports System.Data.SqlClient

Partial Friend Class ChiusuraPatrimonialiCAuto
    Inherits System.Windows.Forms.Form


    Private Sub Ridimensiona()
        ' The same name serves as the table and as the prefix that qualifies its columns in the
        ' joins, the filter and the sort, so every part of the query concatenates it.
        NomeTabella = "ChiusuraAutoOng" & ApriDbSede.NomePc
        sql = "select IDTransazione,"
        sql = sql + vbCrLf + "  conti.contoreport ,"
        sql = sql + vbCrLf + "  conti.nomeconto ,"
        sql = sql + vbCrLf + "  Contatti.NomeSocietà ,"
        sql = sql + vbCrLf + "  " & NomeTabella & ".Spunta ,"
        sql = sql + vbCrLf + "  valute.descrizione as Curr,"
        sql = sql + vbCrLf + "  ImportoDepositi  ,"
        sql = sql + vbCrLf + "  ImportoPrelievi  ,"
        sql = sql + vbCrLf + "  EuroDepositi ,"
        sql = sql + vbCrLf + "  EuroPrelievi , "
        sql = sql + vbCrLf + "  DValuta ,"
        sql = sql + vbCrLf + "  AValuta , "
        sql = sql + vbCrLf + "  " & NomeTabella & ".IdProgetto  ,"
        sql = sql + vbCrLf + "  " & NomeTabella & ".idgruppo ,"
        sql = sql + vbCrLf + "  " & NomeTabella & ".IDConto,"
        sql = sql + vbCrLf + "  " & NomeTabella & ".IDContatto ,"
        sql = sql + vbCrLf + "  " & NomeTabella & ".IdValuta,"
        sql = sql + vbCrLf + "  " & NomeTabella & ".idprogettorendiconto ,"
        sql = sql + vbCrLf + "  " & NomeTabella & ".IdSedeCompetenza,"
        sql = sql + vbCrLf + "  " & NomeTabella & ".IdSedeamm"
        sql = sql + vbCrLf + ", progetti.titolobreve"
        sql = sql + vbCrLf + ", E.Città as Competenza"
        sql = sql + vbCrLf + ", EE.Città as Field,"
        sql = sql + vbCrLf + "  C_Valuta ,"
        sql = sql + vbCrLf + "  C_Progetto ,"
        sql = sql + vbCrLf + "  C_Amm,"
        sql = sql + vbCrLf + "  C_Comp,"
        sql = sql + vbCrLf + "  Min_Valuta ,"
        sql = sql + vbCrLf + "  Min_Progetto ,"
        sql = sql + vbCrLf + "  Min_Comp,"
        sql = sql + vbCrLf + "  Min_Amm,"
        sql = sql + vbCrLf + "  " & NomeTabella & ".badge"
        sql = sql + vbCrLf + " from "
        sql = sql + NomeTabella
        ' Inner joins drop movements whose account, group, currency or reporting project has no
        ' match. The left joins keep movements that have no contact or no site and show nulls
        ' there.
        sql = sql + vbCrLf + "  inner join conti         on " & NomeTabella & ".idconto = conti.idconto"
        sql = sql + vbCrLf + "  left join contatti       on " & NomeTabella & ".idcontatto = contatti.idcontatto"
        sql = sql + vbCrLf + "  inner join gruppicoge    on " & NomeTabella & ".idgruppo = gruppicoge.idgruppo"
        sql = sql + vbCrLf + "  inner join valute        on " & NomeTabella & ".idValuta = valute.id"
        sql = sql + vbCrLf + "  inner join progetti      on " & NomeTabella & ".idprogettorendiconto = progetti.id"
        sql = sql + vbCrLf + "  left join elencosedi E   on " & NomeTabella & ".idsedecompetenza = E.idsede"
        sql = sql + vbCrLf + "  left join elencosedi EE  on " & NomeTabella & ".idsedeamm = EE.idsede"
        'tramite la condizione seguente mostro solo i conti con più di un movimento per conto e contatto
        sql = sql + vbCrLf + " where exists ("
        ' The correlated count matches idcontatto with equality, so rows whose contact is null
        ' never pass. For example, two rows for account 5 and contact 8 pass, while a single such
        ' row does not.
        sql = sql + vbCrLf + " Select Count(idconto) as Conta from " & NomeTabella & " P "
        sql = sql + vbCrLf + " where "
        sql = sql + vbCrLf + " P.idconto =" & NomeTabella & ".idConto and P.idcontatto =" & NomeTabella & ".idContatto"
        sql = sql + vbCrLf + " group by idconto, idcontatto"
        sql = sql + vbCrLf + " having Count(idconto)> 1 "
        sql = sql + vbCrLf + " ) "
        ' The account filter is added only when IsNt(C_Conto) is false, and the number is inserted
        ' as text through CStr.
        If Not IsNt(C_Conto) Then
            sql = sql + vbCrLf + " AND "
            sql = sql & NomeTabella & ".idconto = "
            sql = sql + CStr(C_Conto)

        End If
        ' Sorting by account and then company keeps the movements of each pair next to each other
        ' in the grid.
        sql = sql + vbCrLf + " order by "
        sql = sql + vbCrLf + "  conti.nomeconto ,"
        sql = sql + vbCrLf + "  contatti.NomeSocietà ,"
        sql = sql + vbCrLf + "progetti.titolobreve,"
        sql = sql + vbCrLf + NomeTabella & ".badge ,"
        sql = sql & NomeTabella & ".Spunta ,"
        sql = sql + vbCrLf + " E.Città,"
        sql = sql + vbCrLf + " EE.Città"


ChkLunghezze:
        Apri_Cs()
        Dim DataSet1 As DataTable = New DataTable 'creating dataset
        ' From here any error jumps to ErrQuery, which reports it and closes the connection.
        On Error GoTo ErrQuery
        Command01 = cs.CreateCommand
        Command01.CommandText = sql
        StringaExportDataGrid1 = Command01.CommandText
        DataSet1.Clear()
        ' Load copies the whole reader into the in-memory table, so the grid stays usable after
        ' the connection is closed below.
        DataSet1.Load(Command01.ExecuteReader())
        Command01.Dispose() 'releasing the command object
        DataGrid1.InitializeLifetimeService()
        Dim DataBindingi As BindingSource = New BindingSource(DataSet1, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = DataBindingi

        ' aggiunge il filtro automatico alle intestazioni delle colonne
        If Not DataGrid1.DataSource Is Nothing Then
            Dim i As System.Collections.IEnumerator
            Dim col As DataGridViewColumn
            i = DataGrid1.Columns.GetEnumerator()

            Do While (i.MoveNext())
                col = i.Current
                ' Each header is wrapped, not discarded, because the existing header cell is
                ' passed to the auto-filter cell.
                col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
                col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
            Loop
            If TypeOf i Is IDisposable Then
                TryCast(i, IDisposable).Dispose()
            End If
        End If
        DataGrid1.RowTemplate.Height = 19

        Cs_close(cs, Command01)
        DataGrid1.ReadOnly = True
        ' From here on, errors are skipped silently, so a missing column or row index does not
        ' stop the formatting that follows.
        On Error Resume Next
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next i
        ' The indexes follow the select list: 0 is IDTransazione, 1 is contoreport, 2 is the
        ' account name, 3 is the company and 4 is the Spunta flag.
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Visible = False
        DataGrid1.Columns(2).Width = 255
        DataGrid1.Columns(3).Width = 255
        DataGrid1.Columns(4).HeaderText = "Chiudi"
        DataGrid1.Columns(4).Width = 70
        DataGrid1.Columns(5).Width = 70
        DataGrid1.Columns(6).Width = 100
        DataGrid1.Columns(7).Width = 100
        DataGrid1.Columns(8).Width = 100
        DataGrid1.Columns(9).Width = 100
        DataGrid1.Columns(6).HeaderText = "Saldo D Val"
        DataGrid1.Columns(7).HeaderText = "Saldo A Val"
        DataGrid1.Columns(8).HeaderText = "Saldo D €"
        DataGrid1.Columns(9).HeaderText = "Saldo A €"

        For i = 10 To 11
            DataGrid1.Columns(i).Visible = False
        Next
        ' With the 32 selected columns, Count - 13 is 19, so this loop hides the id columns from
        ' 12 to 19. Column 20, the project title, stays visible.
        For i = 12 To DataGrid1.Columns.Count - 13
            DataGrid1.Columns(i).Visible = False
        Next
        ' Only the Min_ columns are hidden, so the C_ columns at 23 to 26 remain visible.
        For i = 27 To 30
            DataGrid1.Columns(i).Visible = False
        Next
        DataGrid1.Columns(20).HeaderText = "Progetto"
        DataGrid1.Columns(20).Width = 270
        DataGrid1.Columns(21).Width = 150
        DataGrid1.Columns(22).Width = 150
        DataGrid1.Columns(31).Width = 90


        ' This loop also reaches the hidden columns 10 and 11. For example, 1234.5 is shown with
        ' thousands grouping and two decimals, aligned right.
        For i = 6 To 11
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 100
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

        On Error Resume Next
        DataGrid1.Rows(0).Selected = False

        ' The scroll position comes from PosStart1 and the selected row from PosDgv1. If the grid
        ' now has fewer rows, the failing steps are skipped.
        If Not IsNt(PosDgv1) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If
        On Error Resume Next
        ' Exit Sub keeps the normal path from falling into the error handler below.
        Exit Sub
ErrQuery:
        MsgBox(Err.Description)
        ' The connection is also closed on failure. Errors raised before the handler was set are
        ' not caught here.
        Cs_close(cs, Command01)

    End Sub
End Class
