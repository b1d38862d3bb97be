' Loads the transactions of the table named by NomeTabella into DataGrid1 and, when a contact is
' set in C_Contatto, that contact's non-zero balances per project, site and currency from
' partitadoppia into DataGrid2. Ridimensiona builds each query as text, fills a DataTable through
' the shared connection cs, binds it and adds filter header cells, then sets widths, captions and
' number formats by column position. It ends by restoring the scroll position and selected row of
' DataGrid1 and translating the form. The column indexes used for layout follow the order of the
' SELECT lists, so the queries and the layout must change together.
Imports System.Data.SqlClient

Partial Class ChiusuraPatrimonialiC
    Inherits System.Windows.Forms.Form


  Private Sub Ridimensiona()
    sql = "select IDTransazione,"
    If IsNt(C_Contatto) Then
      sql = sql & vbCrLf & "  conti.contoreport ,"
      sql = sql & vbCrLf & "  conti.nomeconto ,"
      sql = sql & vbCrLf & "  contatti.NomeSocietà ,"
    Else
      sql = sql & vbCrLf & "  conti.contoreport ,"
      sql = sql & vbCrLf & "  conti.nomeconto ,"
      sql = sql & vbCrLf & "  contatti.NomeSocietà ,"
    End If
    ' No line break precedes the table name here, so the column joins the previous line of the
    ' SELECT list right after its comma.
    sql = sql & NomeTabella & ".Spunta ,"
    sql = sql & vbCrLf & "  valute.descrizione as Curr,"
    sql = sql & vbCrLf & "  ImportoDepositi  ,"
    sql = sql & vbCrLf & "  ImportoPrelievi  ,"
    sql = sql & vbCrLf & "  EuroDepositi ,"
    sql = sql & vbCrLf & "  EuroPrelievi , "
    sql = sql & NomeTabella & ".IdProgetto  ,"
    sql = sql & NomeTabella & ".idgruppo ,"
    sql = sql & NomeTabella & ".IDConto,"
    sql = sql & NomeTabella & ".IDContatto ,"
    sql = sql & NomeTabella & ".IdValuta,"
    sql = sql & NomeTabella & ".idprogettorendiconto ,"
    sql = sql & NomeTabella & ".IdSedeCompetenza,"
    sql = sql & NomeTabella & ".IdSedeamm"
    sql = sql & vbCrLf & ", progetti.titolobreve"
    sql = sql & vbCrLf & ", E.Città as Competenza"
    sql = sql & vbCrLf & ", EE.Città as Field, "
    sql = sql & NomeTabella
    sql = sql & vbCrLf & ".badge"
    sql = sql & vbCrLf & " from "
    sql = sql & NomeTabella
    ' Inner joins drop any row whose account, group, currency or reporting project has no match,
    ' while the left joins on contacts and sites keep rows and leave those columns empty.
    sql = sql & vbCrLf & "  inner join conti         on " & NomeTabella & ".idconto = conti.idconto"
    sql = sql & vbCrLf & "  left join contatti       on " & NomeTabella & ".idcontatto = contatti.idcontatto"
    sql = sql & vbCrLf & "  inner join gruppicoge    on " & NomeTabella & ".idgruppo = gruppicoge.idgruppo"
    sql = sql & vbCrLf & "  inner join valute        on " & NomeTabella & ".idValuta = valute.id"
    sql = sql & vbCrLf & "  inner join progetti      on " & NomeTabella & ".idprogettorendiconto = progetti.id"
    sql = sql & vbCrLf & "  left join elencosedi E   on " & NomeTabella & ".idsedecompetenza = E.idsede"
    sql = sql & vbCrLf & "  left join elencosedi EE  on " & NomeTabella & ".idsedeamm = EE.idsede"

    sql = sql & vbCrLf & " order by "
    sql = sql & vbCrLf & "  conti.contoreport ,"
    sql = sql & vbCrLf & " progetti.titolobreve"
    sql = sql & vbCrLf & ", E.Città"
    sql = sql & vbCrLf & ", EE.Città"

    Apri_Cs()
    Dim data1 As New DataTable
    Command01 = cs.CreateCommand
    Command01.CommandText = sql
    StringaExportDataGrid1 = Command01.CommandText

    data1.Clear()
    ' The reader is fully consumed into data1, so the grid works on this in-memory copy after the
    ' connection is closed further down.
    data1.Load(Command01.ExecuteReader)
    Command01.Dispose()

    DataGrid1.InitializeLifetimeService()

    Dim Bind1 As New BindingSource(data1, Nothing)

    DataGrid1.ReadOnly = False
    DataGrid1.DataSource = Bind1
    Dim Colonna As DataGridViewColumn
    'Aggiunge filtri
    If DataGrid1.DataSource IsNot Nothing Then
      For Each Colonna In DataGrid1.Columns
        ' Wrapping each existing header cell adds a filter drop-down to every column while keeping
        ' its caption.
        Colonna.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(Colonna.HeaderCell)
        Colonna.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
      Next
    End If
    DataGrid1.RowTemplate.Height = 19
    Cs_close(cs, Command01)
    DataGrid1.ReadOnly = True

    ' From here on, any runtime error makes execution continue with the next statement instead of
    ' leaving the method.
    On Error Resume Next
    ' When no contact is chosen, DataGrid2 is not touched and keeps whatever it showed before.
    If IsNt(C_Contatto) = False Then
      DataGrid2.DataSource = Nothing
      sql = "select "
      sql = sql & vbCrLf & "  progetti.titolobreve, "
      sql = sql & vbCrLf & "  E.Città as Competenza,"
      sql = sql & vbCrLf & "  EE.Città as Field,"
      sql = sql & vbCrLf & "  valute.descrizione as Curr ,"
      sql = sql & vbCrLf & "  sum(ImportoDepositi  -ImportoPrelievi) as Valuta  ,"
      sql = sql & vbCrLf & "  Sum(EuroDepositi -EuroPrelievi) as Euro  "
      sql = sql & vbCrLf & " from partitadoppia"
      sql = sql & vbCrLf & "  inner join conti         on partitadoppia.idconto = conti.idconto"
      sql = sql & vbCrLf & "  left join contatti       on partitadoppia.idcontatto = contatti.idcontatto"
      sql = sql & vbCrLf & "  inner join valute        on partitadoppia.idValuta = valute.id"
      sql = sql & vbCrLf & "  inner join progetti      on partitadoppia.idprogettorendiconto = progetti.id"
      sql = sql & vbCrLf & "  left join elencosedi E   on partitadoppia.idsedecompetenza = E.idsede"
      sql = sql & vbCrLf & "  left join elencosedi EE  on partitadoppia.idsedeamm = EE.idsede"
      sql = sql & vbCrLf & " where "
      ' The period runs from the date MinoreStringaData derives from F_DataBilancio up to the date
      ' typed in the Data box.
      sql = sql & vbCrLf & " datatransazione between " & MinoreStringaData(F_DataBilancio())
      sql = sql & vbCrLf & " and " & StringaData(CDate(Data.Text))
      ' Without a project in C_Progetto the balances cover every reporting project of the contact.
      If IsNt(C_Progetto) = False Then
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " idprogettorendiconto = " & C_Progetto
      End If
      sql = sql & vbCrLf & " and "
      sql = sql & vbCrLf & " ( partitadoppia.idcontatto = " & C_Contatto
      sql = sql & vbCrLf & " ) "

      sql = sql & vbCrLf & " group by "
      sql = sql & vbCrLf & "  progetti.titolobreve, "
      sql = sql & vbCrLf & "  E.Città ,"
      sql = sql & vbCrLf & "  EE.Città,"
      sql = sql & vbCrLf & "  valute.descrizione "

      ' Drops a group only when both sums are zero; for example deposits 500 and withdrawals 500
      ' in both currency and euro give 0 and 0, so that row is left out.
      sql = sql & vbCrLf & " having (SUM(partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi) <>0  "
      sql = sql & vbCrLf & " or SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi)<>0)"

      sql = sql & vbCrLf & " order by "
      sql = sql & vbCrLf & " progetti.titolobreve ,"
      sql = sql & vbCrLf & " E.Città,"
      sql = sql & vbCrLf & " EE.Città"

      Apri_Cs()
      Dim data2 As New DataTable
      Command02 = cs.CreateCommand
      Command02.CommandText = sql
      StringaExportDataGrid2 = Command02.CommandText

      data2.Clear()
      data2.Load(Command02.ExecuteReader)
      Command02.Dispose()

      DataGrid2.InitializeLifetimeService()

      Dim Bind2 As New BindingSource(data2, Nothing)

      DataGrid2.ReadOnly = False
      DataGrid2.DataSource = Bind2
      'Aggiunge filtri
      If DataGrid2.DataSource IsNot Nothing Then
        For Each Colonna In DataGrid2.Columns
          Colonna.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(Colonna.HeaderCell)
          Colonna.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
        Next
      End If
      DataGrid2.RowTemplate.Height = 19
      Cs_close(cs, Command02)
      DataGrid2.ReadOnly = True
      On Error Resume Next
    End If

    ' Each column is made read-only as well, besides the grid-level ReadOnly set above.
    For i = 0 To DataGrid1.Columns.Count - 1
      DataGrid1.Columns(i).ReadOnly = True
    Next
    For i = 0 To DataGrid2.Columns.Count - 1
      DataGrid2.Columns(i).ReadOnly = True
    Next

    ' Indexes follow the first query: 0 IDTransazione, 1 contoreport, 2 nomeconto, 3 NomeSocietà,
    ' 4 Spunta, 5 Curr, 6 to 9 the four amounts, 10 to 17 the id columns, 18 titolobreve, 19
    ' Competenza, 20 Field, 21 badge.
    DataGrid1.Columns(0).Visible = False
    DataGrid1.Columns(1).Width = 120
    DataGrid1.Columns(3).Visible = False
    DataGrid1.Columns(2).Visible = False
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


    ' With the 22 columns of the first query the upper bound is 22 - 5 = 17, so exactly the id
    ' columns 10 to 17 are hidden and badge at 21 stays visible.
    For i = 10 To DataGrid1.Columns.Count - 5
      DataGrid1.Columns(i).Visible = False
    Next

    DataGrid1.Columns(18).HeaderText = "Progetto"
    DataGrid1.Columns(18).Width = 270
    DataGrid1.Columns(19).Width = 150
    DataGrid1.Columns(20).Width = 150

    ' Columns 6 to 9 are the deposit and withdrawal amounts in currency and in euro, shown with
    ' thousands separators and two decimals.
    For i = 6 To 9
      DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
      DataGrid1.Columns(i).Width = 100
      DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
    Next

    ' Indexes follow the balance query: 0 project, 1 Competenza, 2 Field, 3 Curr, 4 Valuta, 5
    ' Euro.
    DataGrid2.Columns(0).Width = 270
    DataGrid2.Columns(1).Width = 150
    DataGrid2.Columns(2).Width = 150
    DataGrid2.Columns(3).Width = 70

    For i = 4 To 5
      DataGrid2.Columns(i).DefaultCellStyle.Format = "#,##0.00"
      DataGrid2.Columns(i).Width = 100
      DataGrid2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
    Next

    On Error Resume Next
    ' Binding selects the first row by default, so that selection is cleared before any saved one
    ' is restored.
    DataGrid1.Rows(0).Selected = False
    If IsNt(PosDgv1) = False Then

      ' PosStart1 brings back the earlier top visible row and PosDgv1 the earlier selected row, so
      ' a reload does not lose the user's place.
      DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
      DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
      DataGrid1.Rows(0).Selected = False
      DataGrid1.Rows(PosDgv1).Selected = True

    End If

    ' Captions are translated last, after the Italian headers above have been assigned.
    TraduciFormDataGrid_ChiusuraPatrimonialiC()

  End Sub

End Class
