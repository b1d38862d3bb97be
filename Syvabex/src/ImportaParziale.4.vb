' Lists projects from a per-workstation temporary budget table in one grid and dated source rows
' from a second per-workstation table in another grid. Ridimensiona builds its query with a
' language-dependent pair of rate columns, loads the rows into Elenco and then styles the grid by
' fixed column position, so the SELECT order and the styling code must change together.
' RidimensionaDT fills the second grid the same way over the cs1 connection. Closing the form
' closes connections, deletes incomplete OrdineBilancio and dictionary rows, runs the cleanup
' routines and truncates the time part of partitadoppia dates before calling Back_Form.
Option Strict Off
Option Explicit On
Imports ADODB
Partial Friend Class ImportaParziale
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Holds the text of the last project query, copied before it runs, so it is set even when
	''' execution fails.
	''' </summary>
	Private StringaExportXls As String

    ''' <summary>
    ''' Used only against cs in Ridimensiona; it is disposed after loading and then still handed to
    ''' cs_close.
    ''' </summary>
    Private Command As SqlClient.SqlCommand
    ''' <summary>
    ''' Counterpart of Command for the cs1 connection used by RidimensionaDT.
    ''' </summary>
    Private CommandD As SqlClient.SqlCommand
    ''' <summary>
    ''' Ridimensiona replaces this with a new DataTable on every call; being WithEvents, any Handles
    ''' clauses on it follow the new instance.
    ''' </summary>
    Public WithEvents Elenco As DataTable

    Private Sub Ridimensiona()
        ' Any failure here, including a missing column index, shows its message once, saves the
        ' query text, and the next statement runs.
        On Error GoTo Errore
        Dim Segnalato As Boolean
        sql = " SELECT  "
        sql &= vbCrLf & "  TP.IDAutonumber"
        sql &= vbCrLf & "       ,Descrizione"
        sql &= vbCrLf & "       ,TP.SelBudget"
        sql &= vbCrLf & "       ,TP.FieldPrev"
        sql &= vbCrLf & "       ,PR.FieldPrev AS FieldPrevHQ"
        ' The language picks which column of CambiWhat is read, twice: TW through the temporary
        ' row's IdWhat and CW through the project's IdWhat. An empty or unlisted code falls to IT.
        ' Either way the two columns land at positions 5 and 6, which the index-based styling
        ' below depends on.
        Select Case Id_LinguaClient
            Case "EN"
                sql &= vbCrLf & " , TW.EN"
                sql &= vbCrLf & " , CW.EN"
            Case "ES"
                sql &= vbCrLf & " , TW.ES"
                sql &= vbCrLf & " , CW.ES"
            Case "PO"
                sql &= vbCrLf & " , TW.PO"
                sql &= vbCrLf & " , CW.PO"
            Case "FR"
                sql &= vbCrLf & " , TW.FR"
                sql &= vbCrLf & " , CW.FR"
            Case Else
                sql &= vbCrLf & " , TW.IT"
                sql &= vbCrLf & " , CW.IT"
        End Select
        sql &= vbCrLf & "       ,Curr"
        sql &= vbCrLf & "       ,Budget"
        sql &= vbCrLf & "       ,BudgetSql"
        sql &= vbCrLf & " ,AumentiRev1"
        sql &= vbCrLf & " ,AumentiSql1"
        sql &= vbCrLf & " ,StornoRev1"
        sql &= vbCrLf & " ,StornoSql1"
        sql &= vbCrLf & " ,RigheImport"
        sql &= vbCrLf & " ,RigheHq"
        sql &= vbCrLf & "       ,ImpIdWhat"
        sql &= vbCrLf & "       ,ImpCambi"
        sql &= vbCrLf & "       ,TP.Id"
        ' NomePc is appended verbatim to the table name, giving each workstation its own temporary
        ' table. The INNER JOIN drops temporary rows whose Id has no project; the LEFT JOINs keep
        ' rows without a matching rate and leave those columns null.
        sql &= vbCrLf & " From TempNomiBudget" & NomePc & " TP"
        sql &= vbCrLf & " INNER Join Progetti PR on Pr.id=TP.Id"
        sql &= vbCrLf & " LEFT JOIN CambiWhat TW on TW.ID=TP.IdWhat"
        sql &= vbCrLf & " LEFT JOIN CambiWhat CW on CW.ID=PR.IdWhat"
        sql &= vbCrLf & " Order By descrizione"

        ' Apri_Cs must leave cs open, because CreateCommand is called on it directly.
        Apri_Cs()
        Elenco = New DataTable
        Command = cs.CreateCommand
        Command.CommandText = sql
        StringaExportXls = Command.CommandText
        Elenco.Clear()
        Elenco.Load(Command.ExecuteReader)
        Command.Dispose()
        DataGrid1.InitializeLifetimeService()
        ' With no DataMember the grid binds to Elenco's rows themselves.
        Dim df As New BindingSource(Elenco, Nothing)

        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = df
        ' Setting DataSource generates one grid column per query column, 19 in the order of the
        ' SELECT. Each header is then replaced by an auto-filter header cell built from the old
        ' one, and the font is sized in pixels.
        If DataGrid1.DataSource IsNot Nothing Then
            Dim EnumColumns As System.Collections.IEnumerator

            EnumColumns = DataGrid1.Columns.GetEnumerator()
            While EnumColumns.MoveNext()
                With CType(EnumColumns.Current, DataGridViewColumn)
                    .HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(.HeaderCell)
                    .DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
                End With
            End While
            ' The column enumerator is released by hand because it is walked with MoveNext instead
            ' of For Each.
            If TypeOf EnumColumns Is IDisposable Then
                TryCast(EnumColumns, IDisposable).Dispose()
            End If
        End If

        DataGrid1.RowTemplate.Height = 19
        cs_close(cs, Command)
        DataGrid1.Refresh()
        ' Colours go by position, not name: for example, index 2 is SelBudget in antique white and
        ' index 8 is Budget in light yellow.
        DataGrid1.Columns(0).DefaultCellStyle.BackColor = Color.LightYellow
        DataGrid1.Columns(1).DefaultCellStyle.BackColor = Color.LightYellow
        DataGrid1.Columns(2).DefaultCellStyle.BackColor = Color.AntiqueWhite
        DataGrid1.Columns(3).DefaultCellStyle.BackColor = Color.AntiqueWhite
        DataGrid1.Columns(4).DefaultCellStyle.BackColor = Color.LightYellow
        DataGrid1.Columns(5).DefaultCellStyle.BackColor = Color.LightYellow
        DataGrid1.Columns(6).DefaultCellStyle.BackColor = Color.AntiqueWhite
        DataGrid1.Columns(7).DefaultCellStyle.BackColor = Color.LightYellow
        DataGrid1.Columns(8).DefaultCellStyle.BackColor = Color.LightYellow
        DataGrid1.Columns(9).DefaultCellStyle.BackColor = Color.AntiqueWhite
        DataGrid1.Columns(10).DefaultCellStyle.BackColor = Color.LightYellow
        DataGrid1.Columns(11).DefaultCellStyle.BackColor = Color.AntiqueWhite
        DataGrid1.Columns(12).DefaultCellStyle.BackColor = Color.LightYellow
        DataGrid1.Columns(13).DefaultCellStyle.BackColor = Color.AntiqueWhite
        DataGrid1.Columns(14).DefaultCellStyle.BackColor = Color.LightYellow
        DataGrid1.Columns(15).DefaultCellStyle.BackColor = Color.AntiqueWhite


        ' The grid allows editing, but the four loops below cover indices 0 to Count-1 with no
        ' gap, so every column ends up read-only.
        DataGrid1.ReadOnly = False

        For i = 0 To 1

            DataGrid1.Columns(i).ReadOnly = True
        Next
        For i = 2 To 6

            DataGrid1.Columns(i).ReadOnly = True
        Next
        For i = 7 To 13

            DataGrid1.Columns(i).ReadOnly = True
        Next
        For i = 14 To DataGrid1.Columns.Count - 1

            DataGrid1.Columns(i).ReadOnly = True
        Next

        ' Column 0 is IDAutonumber and stays hidden, but it remains in Elenco.
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Visible = True
        DataGrid1.Columns(1).Width = 180
        DataGrid1.Columns(2).Width = 50
        DataGrid1.Columns(7).Width = 40

        ' Only columns 1, 3 to 6 and 8 to 15 get translated headers here. Column 7 (Curr) keeps
        ' its database name, and column 2 is set just below.
        Select Case Id_LinguaClient
            Case "EN"
                DataGrid1.Columns(1).HeaderText = "Project -Double Click to Import Budget"
                DataGrid1.Columns(3).HeaderText = "ImportField on Field is Prevalent"
                DataGrid1.Columns(4).HeaderText = "Field in HQ is Prevalent"
                DataGrid1.Columns(5).HeaderText = "Apply Rates on field"
                DataGrid1.Columns(6).HeaderText = "Apply Rates Available"
                DataGrid1.Columns(8).HeaderText = "Budget Source"
                DataGrid1.Columns(9).HeaderText = "Budget Output"
                DataGrid1.Columns(10).HeaderText = "Increase Source"
                DataGrid1.Columns(11).HeaderText = "Increase Output"
                DataGrid1.Columns(12).HeaderText = "Decrease Source"
                DataGrid1.Columns(13).HeaderText = "Decrease Output"
                DataGrid1.Columns(14).HeaderText = "Budgets Rows Source"
                DataGrid1.Columns(15).HeaderText = "Budgets Rows HQ"
            Case "ES"
                DataGrid1.Columns(1).HeaderText = "Proyecto - Haga doble clic para importar presupuesto"
                DataGrid1.Columns(3).HeaderText = "Field en Field es predominante"
                DataGrid1.Columns(4).HeaderText = "Field en HQ es predominante"
                DataGrid1.Columns(5).HeaderText = "Aplicar tarifas en el campo"
                DataGrid1.Columns(6).HeaderText = "Aplicar tarifas Outputs"
                DataGrid1.Columns(8).HeaderText = "Presupuesto Source"
                DataGrid1.Columns(9).HeaderText = "Presupuesto Output"
                DataGrid1.Columns(10).HeaderText = "Aumentar Source"
                DataGrid1.Columns(11).HeaderText = "Aumentar Output"
                DataGrid1.Columns(12).HeaderText = "Disminuir Source"
                DataGrid1.Columns(13).HeaderText = "Disminuir Output"
                DataGrid1.Columns(14).HeaderText = "Filas Presupuestos Source"
                DataGrid1.Columns(15).HeaderText = "Filas Presupuestos HQ"
            Case "PO"
                DataGrid1.Columns(1).HeaderText = "Projeto - Clique duas vezes para importar orçamento"
                DataGrid1.Columns(3).HeaderText = "Campona Campo é predominante"
                DataGrid1.Columns(4).HeaderText = "Campo na sede é prevalente"
                DataGrid1.Columns(5).HeaderText = "Aplicar taxas no campo"
                DataGrid1.Columns(6).HeaderText = "Aplicar taxas disponíveis"
                DataGrid1.Columns(8).HeaderText = "Orçamento Source"
                DataGrid1.Columns(9).HeaderText = "Orçamento Output"
                DataGrid1.Columns(10).HeaderText = "Aumentar o controlo Source"
                DataGrid1.Columns(11).HeaderText = "Aumento Output"
                DataGrid1.Columns(12).HeaderText = "Diminuir Source"
                DataGrid1.Columns(13).HeaderText = "Diminuir Output"
                DataGrid1.Columns(14).HeaderText = "Orçamentos Linhas Source"
                DataGrid1.Columns(15).HeaderText = "Orçamentos Linhas HQ"
            Case "FR"
                DataGrid1.Columns(1).HeaderText = "Projet - Double-cliquez pour importer le budget"
                DataGrid1.Columns(3).HeaderText = "Le champ en Champ est prévalent"
                DataGrid1.Columns(4).HeaderText = "Le champ en HQ est prévalent"
                DataGrid1.Columns(5).HeaderText = "Appliquer les tarifs sur le champ"
                DataGrid1.Columns(6).HeaderText = "Appliquer les tarifs Outputs"
                DataGrid1.Columns(8).HeaderText = "Budget à distance"
                DataGrid1.Columns(9).HeaderText = "Budget Output"
                DataGrid1.Columns(10).HeaderText = "Augmenter à distance"
                DataGrid1.Columns(11).HeaderText = "Augmenter Output"
                DataGrid1.Columns(12).HeaderText = "Diminuer à distance"
                DataGrid1.Columns(13).HeaderText = "Diminuer Output"
                DataGrid1.Columns(14).HeaderText = "Lignes de budgets Source"
                DataGrid1.Columns(15).HeaderText = "Lignes de budgets QG"
            Case Else


                DataGrid1.Columns(1).HeaderText = "Progetto - Fai doppio clic per importare il budget"
                DataGrid1.Columns(3).HeaderText = "Field sul Field è prevalente"
                DataGrid1.Columns(4).HeaderText = "Field in HQ è prevalente"
                DataGrid1.Columns(5).HeaderText = "Tasso  in Loco"
                DataGrid1.Columns(6).HeaderText = "Tasso Presente"
                DataGrid1.Columns(8).HeaderText = "Budget Source"
                DataGrid1.Columns(9).HeaderText = "Budget Output"
                DataGrid1.Columns(10).HeaderText = "Aumenti Source"
                DataGrid1.Columns(11).HeaderText = "Aumenti Output"
                DataGrid1.Columns(12).HeaderText = "Diminuzioni Source"
                DataGrid1.Columns(13).HeaderText = "Diminuzioni Output"
                DataGrid1.Columns(14).HeaderText = "Righe budget Source"
                DataGrid1.Columns(15).HeaderText = "Righe budget HQ"
        End Select
        DataGrid1.Columns(2).HeaderText = "Import" & vbCrLf & "(Ctrl + Z/X)"

        ' Every non-Italian language gets the same English header for column 2; only the default
        ' branch uses Italian.
        Select Case Id_LinguaClient
            Case "EN"
                DataGrid1.Columns(2).HeaderText = "Import Budget"
            Case "ES"
                DataGrid1.Columns(2).HeaderText = "Import Budget"
            Case "PO"
                DataGrid1.Columns(2).HeaderText = "Import Budget"
            Case "FR"
                DataGrid1.Columns(2).HeaderText = "Import Budget"
            Case Else
                DataGrid1.Columns(2).HeaderText = "Importa Budget"
        End Select

        DataGrid1.Columns(2).Width = 90
        DataGrid1.Columns(3).Width = 90
        DataGrid1.Columns(4).Width = 90
        DataGrid1.Columns(5).Width = 120
        DataGrid1.Columns(6).Width = 120
        ' Columns 3 to 6, the FieldPrev flags and the two rate columns, are hidden after their
        ' widths are set, so those widths matter only if the columns are shown again.
        For i = 3 To 6
            DataGrid1.Columns(i).Visible = False
        Next

        ' Columns 8 to 13 hold source and output amounts. Under an English culture, 1234.5 shows
        ' as 1,234.50; other cultures use their own separators.
        For i = 8 To 13

            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 100
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        ' Row counts show without grouping, so 1234 stays 1234.
        For i = 14 To 15

            DataGrid1.Columns(i).DefaultCellStyle.Format = "###0"
            DataGrid1.Columns(i).Width = 50
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Next

        ' Indices 16 onward are ImpIdWhat, ImpCambi and TP.Id, kept in the data but not shown.
        For i = 16 To DataGrid1.Columns.Count - 1

            DataGrid1.Columns(i).Visible = False

        Next

        ' From here every error is silently skipped. On an empty grid, for example, Rows(0) throws
        ' and the next line simply runs.
        On Error Resume Next

        DataGrid1.Rows(0).Selected = False
        Cursor.Current = Cursors.Default
        ' The saved scroll row PosStart1 and selected row PosDgv1 are restored only when PosDgv1
        ' is set and PosDaGrid refers to this grid. An index that no longer exists after the
        ' reload is skipped through Resume Next.
        If IsNt(PosDgv1) = False And PosDaGrid Is DataGrid1 Then


            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If
        Exit Sub
Errore:
        ' Segnalato starts False on each call, so only the first error per call shows a message
        ' box and saves the query; later ones only resume.
        If Not Segnalato Then MsgBox(Err.Description) : SalvaInTxtComando(sql)
        Segnalato = True
        Resume Next

    End Sub
    ''' <summary>
    ''' Fills DataGridD with source, city, transaction number and date rows, ordered by city, then
    ''' source, then date.
    ''' </summary>
    Private Sub RidimensionaDT()
        ' This covers Apri_Cs1 too, so a failure to open cs1 is not reported; the handler only
        ' takes over afterwards.
        On Error Resume Next
        sql = " Select"
        sql &= vbCrLf & "  Source "
        sql &= vbCrLf & " , Città  "
        sql &= vbCrLf & " , NumeroTransazione  "
        sql &= vbCrLf & " , data "
        ' The LEFT JOIN keeps rows whose IdSede has no matching site, leaving Città null; those
        ' sort together under the city ordering.
        sql &= vbCrLf & " FROM TempDatePD" & NomePc & " As T"
        sql &= vbCrLf & " LEFT JOIN ElencoSedi E On E.idSede= T.IdSede"
        sql &= vbCrLf & "Order BY"
        sql &= vbCrLf & "  Città  "
        sql &= vbCrLf & ",  Source "
        sql &= vbCrLf & " , data "

        Apri_Cs1()
        On Error GoTo Errore
        Dim ElencoD As DataTable
        ElencoD = New DataTable

        CommandD = cs1.CreateCommand
        CommandD.CommandText = sql


        ElencoD.Clear()
        ElencoD.Load(CommandD.ExecuteReader)
        CommandD.Dispose()


        DataGridD.InitializeLifetimeService()
        Dim df As New BindingSource(ElencoD, Nothing)

        DataGridD.ReadOnly = False
        DataGridD.DataSource = df
        If DataGridD.DataSource IsNot Nothing Then
            Dim EnumColumns As System.Collections.IEnumerator

            EnumColumns = DataGridD.Columns.GetEnumerator()
            While EnumColumns.MoveNext()
                With CType(EnumColumns.Current, DataGridViewColumn)
                    .HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(.HeaderCell)
                    .DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
                End With
            End While
            If TypeOf EnumColumns Is IDisposable Then
                TryCast(EnumColumns, IDisposable).Dispose()
            End If
        End If
        ' Columns are auto-sized first; column 2 then gets a fixed width of 70 that overrides its
        ' auto size.
        DataGridD.AutoResizeColumns()
        DataGridD.RowTemplate.Height = 19
        cs_close(cs1, CommandD)


        ' Column 2 is NumeroTransazione, shown with grouping and no decimals, so 12345 reads
        ' 12,345 in an English culture; column 3, data, is centred.
        For i = 2 To 2

            DataGridD.Columns(i).DefaultCellStyle.Format = "#,##0"
            DataGridD.Columns(i).Width = 70
            DataGridD.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Next

        For i = 3 To 3

            DataGridD.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        Next
        Exit Sub
' Unlike Ridimensiona there is no once-only flag, so every failing statement shows its own message
' box and saves the query again.
Errore:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next

    End Sub
    Private Sub ImportaParziale_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' All errors are ignored, so each later cleanup step still runs when a close or a query
        ' fails.
        On Error Resume Next
        cn_Synchro.Close()

        Close_rrcd()
        cn_Synchro.Close()
        cn_temp.Close()
        CnS.Close()
        ' Rows with IDMacro outside 1 to 6 or with no Ordine are removed. A null IDMacro makes the
        ' BETWEEN test unknown, so such a row is deleted only when Ordine is also null.
        cn.Execute("DELETE From OrdineBilancio WHERE Not IDMacro  Between 1 AND 6 OR Ordine IS NULL")
        ' Removes dictionary entries for OrdineBilancio that have no budgetitem.
        cn.Execute("DELETE FROM dizionario WHERE (NomeTabella = N'OrdineBilancio') AND (budgetitem IS NULL)")

        ' PuliziaContatti runs both before and after SostituisciPL.
        PuliziaContatti()
        SostituisciPL()

        PuliziaContatti()

        ' One batch of three UPDATEs sets each of the three dates to midnight of its own day; a
        ' value at 14:30 becomes 00:00. Rows already at midnight and null dates fail the time test
        ' and are left untouched.
        sql = " UPDATE  partitadoppia    SET     DataTransazione =cast(DataTransazione as date)"
        sql &= vbCrLf & " WHERE cast(DataTransazione as time) > '00:00'"

        sql &= vbCrLf & " UPDATE  partitadoppia    SET     DataReport =cast(DataReport as date)"
        sql &= vbCrLf & " WHERE cast(DataReport as time) > '00:00'"
        sql &= vbCrLf & " UPDATE  partitadoppia    SET     DataFattura=cast(DataFattura as date)"
        sql &= vbCrLf & " WHERE cast(DataFattura as time) > '00:00'"
        cn.Execute(sql)
        Close_rrcd()


        Back_Form()
        Exit Sub
        Resume Next

    End Sub
    ''' <summary>
    ''' Returns the row count of the table or expression N, which is concatenated into the query
    ''' unchanged; the result is 0 when IsNt(N) holds or no row comes back.
    ''' </summary>
    Private Function ContaRighe(ByVal N As String) As Integer
        Dim Rs As ADODB.Recordset

        ContaRighe = 0
        If IsNt(N) Then Exit Function
        Rs = New ADODB.Recordset

        sql = "Select COUNT(*) As Conta FROM  " & N
        With Rs
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' COUNT(*) always returns one row, so the EOF test only matters if the open yields an
            ' empty recordset.
            If Not .EOF Then ContaRighe = .Fields("Conta").Value
            .Close()

        End With
        Rs = Nothing
    End Function

    ''' <summary>
    ''' Load does nothing, so neither grid is filled until Ridimensiona or RidimensionaDT is called.
    ''' </summary>
    Private Sub ImportaParziale_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
    End Sub
End Class
