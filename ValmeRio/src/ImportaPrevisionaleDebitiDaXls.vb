' Loads rows staged in a per-workstation table (tempPrevImportazione plus NomePc) into a debt
' forecast for a chosen year. Load translates the labels and fills DataGrid2 through Ridimensiona.
' Pressing Enter in anno stamps the year, runs AggiornaValori to turn text columns into ids, rates
' and donor types, and then reveals Command1. Command1 calls AggiornaPrevisionale, which replaces
' the matching PrevisionaleDebiti records using the hidden id columns of the grid. All methods
' share the global sql string, the rrcd1 recordset and anno.Text, so the grid must be reloaded
' before it is read.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient

Friend Class ImportaPrevisionaleDebitiDaXls
    Inherits System.Windows.Forms.Form

    Dim Passi, Passo_attuale, i As Integer
    ''' <summary>
    ''' Ridimensiona replaces this command with cs.CreateCommand on each call, so the instance
    ''' created here only serves as a placeholder.
    ''' </summary>
    Dim Command02 As SqlCommand = New SqlCommand
    ''' <summary>
    ''' Read at the end of Ridimensiona to restore the scroll position and to clear the row
    ''' selection after a reload.
    ''' </summary>
    Dim PosDgv2, PosStart2 As Integer
    ''' <summary>
    ''' Holds the text of the last query that filled DataGrid2.
    ''' </summary>
    Dim StringaExportDataGrid2, Tabella As String
    Dim C_Valuta As Double
    Dim iii As Integer
    Dim Absolute_Position As Decimal
    Dim C_Fin, C_tipo, C_Gruppo As Double
    Dim Chiave As String
    Dim ii, Livello2, Livello1, Livello3 As Integer
    Dim Risultato As Boolean
    Private WithEvents ShowAllLabel As ToolStripStatusLabel = New ToolStripStatusLabel("Show &All")

    ''' <summary>
    ''' Cleans the staged rows, then resolves site, currency, project and account text into ids
    ''' through grouped distinct values, one UPDATE per value. It sets rates when a year is given,
    ''' assigns donor types by PaydBy pattern and reloads the grid.
    ''' </summary>
    Private Sub AggiornaValori()
        On Error Resume Next
        ' The On Error Resume Next above is replaced at once. A failing step shows its message at
        ' L0 and execution resumes with the next statement, so the later steps still run.
        On Error GoTo L0

        sql = "update tempPrevImportazione" & NomePc & " set tasso  = 1 where tasso = 0 or tasso is null"

        EseguiSqlComm(sql)

        ' In SQL a sum with any NULL operand is NULL, so this removes each row where any one of
        ' the fourteen columns is null. For example, a row with mese3 null and every other column
        ' at 100 is deleted.
        sql = "delete from  tempPrevImportazione" & NomePc & "  where (mese1+mese2+mese3+mese4+mese5+Mese6+mese7+mese8+mese9+Mese10+mese11+mese12+Precedente+Successivo) is null"
        EseguiSqlComm(sql)

        ' Successivo is left out of this sum, so a row that is zero everywhere except Successivo =
        ' 50 is also deleted.
        sql = "delete from  tempPrevImportazione" & NomePc & "  where (mese1+mese2+mese3+mese4+mese5+Mese6+mese7+mese8+mese9+Mese10+mese11+mese12+Precedente) =0"
        EseguiSqlComm(sql)
        Dim numerocomune As Integer

        Dim rsConti As New ADODB.Recordset
        Dim rsd = rrcd1
        ' rsd is the shared rrcd1 recordset; it is reopened with a new query for each lookup
        ' block, and each block closes it first.
        rsd.Open("select sede from tempPrevImportazione" & NomePc & " where not sede is null group by sede", cn, 1, 2)
        Do While Not rsd.EOF
            numerocomune = CaricaLikeValore("elencosedi", "idsede", "città", rsd.Fields("sede").Value)
            ' This match has no wildcard; any pattern characters come from the value as returned
            ' by Controlla_Likestringa.
            sql = "update tempPrevImportazione" & NomePc & " set idsedecompetenza = " & numerocomune & " where sede like '" & Controlla_Likestringa(rsd.Fields("sede").Value) & "'"
            EseguiSqlComm(sql)

            rsd.MoveNext()
        Loop
        rsd.Close()


        rsd.Open("select isoValuta from tempPrevImportazione" & NomePc & " where not isoValuta is null group by isoValuta", cn, 1, 2)
        Do While Not rsd.EOF
            numerocomune = CaricaLikeValore("valute", "id", "descrizione", rsd.Fields("IsoValuta").Value)
            ' The trailing % makes this a prefix match, so a distinct value 'US' also updates rows
            ' holding 'USD'. Whichever group runs last sets the id of those rows.
            sql = "update tempPrevImportazione" & NomePc & " set idValuta = " & numerocomune & " where isoValuta like '" & Replace(CStr(rsd.Fields("IsoValuta").Value), "'", "''") & "%'"
            EseguiSqlComm(sql)

            rsd.MoveNext()
        Loop
        rsd.Close()


        rsd.Open("select Progetto from tempPrevImportazione" & NomePc & " where not Progetto is null group by Progetto", cn, 1, 2)
        Do While Not rsd.EOF
            numerocomune = CaricaLikeValore("progetti", "id", "titolobreve", rsd.Fields("Progetto").Value)
            sql = "update tempPrevImportazione" & NomePc & " set idprogetto = " & numerocomune & " where Progetto like '" & Replace(CStr(rsd.Fields("Progetto").Value), "'", "''") & "%'"
            EseguiSqlComm(sql)

            rsd.MoveNext()
        Loop
        rsd.Close()
        ' Rows without a project get 10000001. The account lookup below and the default
        ' description in AggiornaPrevisionale both key on this id.
        sql = "update tempPrevImportazione" & NomePc & " set idprogetto = 10000001 where Progetto is null"
        EseguiSqlComm(sql)

        rsd.Open("select ContoReport from tempPrevImportazione" & NomePc & " where not ContoReport is null group by ContoReport", cn, 1, 2)
        Do While Not rsd.EOF

            ' Accounts are searched only among those with idprogetto 10000001. The first match
            ' gives idconto, and a report code with no match leaves idconto as it was.
            sql = "select * from conti where idprogetto = 10000001"
            sql = sql & vbCrLf & " and contoreport like '" & Replace(CStr(rsd.Fields("ContoReport").Value), "'", "''") & "'"
            rsConti.Open(sql, cn, 1, 2)
            If Not rsConti.EOF Then
                numerocomune = rsConti.Fields("idconto").Value

                sql = "update tempPrevImportazione" & NomePc & " set idconto = " & numerocomune & " where contoreport like '" & Replace(CStr(rsd.Fields("ContoReport").Value), "'", "''") & "'"
                EseguiSqlComm(sql)
            End If
            rsConti.Close()
            rsd.MoveNext()
        Loop
        rsd.Close()


        If Not IsNt(anno.Text) Then
            sql = "update tempPrevImportazione" & NomePc & " set anno = " & anno.Text
            EseguiSqlComm(sql)

            ' Keyset cursor (1) with pessimistic locking (2). In ADO, a field edited on the
            ' current record is saved when MoveNext leaves that record.
            rsd.Open("select * from tempPrevImportazione" & NomePc, cn, 1, 2)
            Do While Not rsd.EOF
                If IsNt(rsd.Fields("IdValuta").Value) Then
                    rsd.Fields("Tasso").Value = 1
                Else
                    ' Rows with no currency, or with currency id 1001, get a rate of 1 without any
                    ' lookup.
                    If rsd.Fields("IdValuta").Value = 1001 Then
                        rsd.Fields("Tasso").Value = 1
                    Else
                        ' Asks for the rate at 31 December of the year. If that call returns
                        ' exactly 1, F_CambioMedioInforEuro is used instead; otherwise the first
                        ' function is called a second time to store its value.
                        If Not F_TassoMedioInforEuro(rsd.Fields("IdValuta").Value, DateSerial(CInt(anno.Text), 12, 31)) = 1 Then
                            rsd.Fields("Tasso").Value = F_TassoMedioInforEuro(rsd.Fields("IdValuta").Value, DateSerial(CInt(anno.Text), 12, 31))
                        Else
                            rsd.Fields("Tasso").Value = F_CambioMedioInforEuro(CDbl(anno.Text), rsd.Fields("IdValuta").Value)
                        End If
                    End If
                End If
                rsd.MoveNext()
            Loop
            rsd.Close()
        End If

        rsd = Nothing

        ' The donor updates run as a cascade in which a later pattern overwrites an earlier one.
        ' For example, PaydBy "Partner Altri Forfait" goes 1, then 2, then 7 (Forfait), then back
        ' to 2 (Altri), and ends at 2.
        sql = "update tempPrevImportazione" & NomePc & " set iddonor = 1 "
        EseguiSqlComm(sql)
        sql = "update tempPrevImportazione" & NomePc & " set iddonor = 1 where PaydBy like '%cash%'"
        EseguiSqlComm(sql)
        sql = "update tempPrevImportazione" & NomePc & " set iddonor = 1 where PaydBy is null"
        EseguiSqlComm(sql)

        sql = "update tempPrevImportazione" & NomePc & " set iddonor = 2 where PaydBy like '%Partner%Altri%'"
        EseguiSqlComm(sql)
        sql = "update tempPrevImportazione" & NomePc & " set iddonor = 7 where PaydBy like '%Forfait%'"
        EseguiSqlComm(sql)
        EseguiSqlComm(sql)
        sql = "update tempPrevImportazione" & NomePc & " set iddonor = 2 where PaydBy like '%Altri%'"
        EseguiSqlComm(sql)
        sql = "update tempPrevImportazione" & NomePc & " set iddonor = 3 where PaydBy like '%Reuperi%'"
        EseguiSqlComm(sql)

        ' Reloads the grid so it shows the resolved ids and rates.
        Ridimensiona()

        Exit Sub
L0:
        ' Resume Next goes on with the statement after the one that failed.
        MsgBox(Err.Description)
        Resume Next
    End Sub



    ''' <summary>
    ''' Selects the whole year so that typing replaces it.
    ''' </summary>
    Private Sub Anno_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles anno.Enter
        With anno
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Enter with a numeric year stamps that year on every staged row, resolves the lookups,
    ''' reloads the grid and then reveals Command1 and moves focus to it. Any other key, or a
    ''' non-numeric year, leaves everything unchanged.
    ''' </summary>
    Private Sub Anno_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles anno.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Then
            If IsNumeric(anno.Text) Then
                EseguiSqlComm("update tempPrevImportazione" & NomePc & " set  anno = " & anno.Text)
                AggiornaValori()
                Ridimensiona()
                Command1.Enabled = True
                Command1.Visible = True
                Command1.TabStop = True
                Command1.Focus()
            End If
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Stops with focus on anno when the year is empty or not numeric. Otherwise the grid is
    ''' reloaded for that year and the cursor is reset before the save confirmation appears.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Me.Cursor = Cursors.WaitCursor
        If IsNt(anno.Text) OrElse Not IsNumeric(anno.Text) Then
            anno.Focus()
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        Ridimensiona()
        Me.Cursor = Cursors.Default

        AggiornaPrevisionale()

    End Sub

    ''' <summary>
    ''' Turns nulls into 0 in each month column and in Precedente and Successivo of
    ''' NomeTabellaPrevisionale, one column per statement. It then drops rows with no year, closes
    ''' the shared recordset and closes the form. Resume Next lets each statement run even if an
    ''' earlier one fails.
    ''' </summary>
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        On Error Resume Next

        EseguiSqlComm("update " & NomeTabellaPrevisionale & " set mese1 =0 where mese1 is null")
        EseguiSqlComm("update " & NomeTabellaPrevisionale & " set mese2 =0 where mese2 is null")
        EseguiSqlComm("update " & NomeTabellaPrevisionale & " set mese3 =0 where mese3 is null")
        EseguiSqlComm("update " & NomeTabellaPrevisionale & " set mese4 =0 where mese4 is null")
        EseguiSqlComm("update " & NomeTabellaPrevisionale & " set mese5 =0 where mese5 is null")
        EseguiSqlComm("update " & NomeTabellaPrevisionale & " set mese6 =0 where mese6 is null")
        EseguiSqlComm("update " & NomeTabellaPrevisionale & " set mese7 =0 where mese7 is null")
        EseguiSqlComm("update " & NomeTabellaPrevisionale & " set mese8 =0 where mese8 is null")
        EseguiSqlComm("update " & NomeTabellaPrevisionale & " set mese9 =0 where mese9 is null")
        EseguiSqlComm("update " & NomeTabellaPrevisionale & " set mese10 =0 where mese10 is null")
        EseguiSqlComm("update " & NomeTabellaPrevisionale & " set mese11 =0 where mese11 is null")
        EseguiSqlComm("update " & NomeTabellaPrevisionale & " set mese12 =0 where mese12 is null")
        EseguiSqlComm("update " & NomeTabellaPrevisionale & " set precedente =0 where precedente is null")
        EseguiSqlComm("update " & NomeTabellaPrevisionale & " set successivo =0 where successivo is null")
        EseguiSqlComm("delete from  " & NomeTabellaPrevisionale & " where anno  is null")

        Close_rrcd()

        Me.Close()
    End Sub

    ''' <summary>
    ''' Keeps DataGrid2 29 px narrower than the form and 18 px short of its bottom edge.
    ''' </summary>
    Private Sub ImportaPrevisionaleDebitiDaXls_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        On Error Resume Next
        DataGrid2.Width = Me.Width - 29
        Label21.Width = Me.Width
        ' Only X, Y and Width are specified, so the zero height argument is ignored and Label21
        ' keeps its height while it is stretched across the top.
        Label21.SetBounds(0, 0, Me.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
        DataGrid2.Width = Me.Width - 29
        DataGrid2.Height = Me.Height - DataGrid2.Top - 18
    End Sub

    ''' <summary>
    ''' Builds the grid query and loads it into a fresh DataTable (Righe). The left joins keep rows
    ''' whose ids did not resolve, so an unmatched account shows an empty Controllo and nomeconto.
    ''' The column order fixes the indexes used below: 0 is IdAutonumber, 13 is Tasso, 14 is Debits,
    ''' 15 to 26 are the months and 27 to 32 are ids. A column added before 27 therefore shifts the
    ''' formats and the hidden range.
    ''' </summary>
    Private Sub Ridimensiona()
        On Error Resume Next
        sql = "SELECT     "

        sql = sql & vbCrLf & " tempPrevImportazione" & NomePc & ".IdAutonumber"
        sql = sql & vbCrLf & ",  tempPrevImportazione" & NomePc & ".Progetto"
        sql = sql & vbCrLf & ", Progetti.titolobreve"
        sql = sql & vbCrLf & ",  tempPrevImportazione" & NomePc & ".ContoReport"
        sql = sql & vbCrLf & ", conti.ContoReport as Controllo"
        sql = sql & vbCrLf & ", conti.nomeconto"
        sql = sql & vbCrLf & ",  tempPrevImportazione" & NomePc & ".DescrizioneAttività"
        sql = sql & vbCrLf & ", sede"
        sql = sql & vbCrLf & ", città"
        sql = sql & vbCrLf & ", PaydBy"
        sql = sql & vbCrLf & ", tipocontributo.TipoContributo"
        sql = sql & vbCrLf & ", IsoValuta"
        sql = sql & vbCrLf & ", Valute.descrizione as Valuta"

        sql = sql & vbCrLf & ", Tasso"
        sql = sql & vbCrLf & ", BudgetProposal as Debits"

        sql = sql & vbCrLf & ",  tempPrevImportazione" & NomePc & ".mese1"
        sql = sql & vbCrLf & ",  tempPrevImportazione" & NomePc & ".mese2"
        sql = sql & vbCrLf & ",  tempPrevImportazione" & NomePc & ".mese3"
        sql = sql & vbCrLf & ",  tempPrevImportazione" & NomePc & ".mese4"
        sql = sql & vbCrLf & ",  tempPrevImportazione" & NomePc & ".Mese5"
        sql = sql & vbCrLf & ",  tempPrevImportazione" & NomePc & ".Mese6"
        sql = sql & vbCrLf & ",  tempPrevImportazione" & NomePc & ".Mese7"
        sql = sql & vbCrLf & ",  tempPrevImportazione" & NomePc & ".Mese8"
        sql = sql & vbCrLf & ",  tempPrevImportazione" & NomePc & ".Mese9"
        sql = sql & vbCrLf & ",  tempPrevImportazione" & NomePc & ".Mese10"
        sql = sql & vbCrLf & ",  tempPrevImportazione" & NomePc & ".Mese11"
        sql = sql & vbCrLf & ",  tempPrevImportazione" & NomePc & ".Mese12"
        sql = sql & vbCrLf & ", conti.IdConto"
        sql = sql & vbCrLf & ", progetti.Id"

        sql = sql & vbCrLf & ", tempPrevImportazione" & NomePc & ".Idprogetto"
        sql = sql & vbCrLf & ", idDonor"
        sql = sql & vbCrLf & ",  tempPrevImportazione" & NomePc & ".idValuta"
        sql = sql & vbCrLf & ", tempPrevImportazione" & NomePc & ".idsedecompetenza"


        sql = sql & vbCrLf & " From tempPrevImportazione" & NomePc

        sql = sql & vbCrLf & " left join progetti on progetti.id=tempPrevImportazione" & NomePc & ".idprogetto"
        sql = sql & vbCrLf & " left join conti on conti.idconto=tempPrevImportazione" & NomePc & ".idconto"
        sql = sql & vbCrLf & " left join valute on valute.id=tempPrevImportazione" & NomePc & ".idValuta"
        sql = sql & vbCrLf & " left join elencosedi on elencosedi.idsede=tempPrevImportazione" & NomePc & ".idsedecompetenza"
        sql = sql & vbCrLf & " left join tipocontributo ON tempPrevImportazione" & NomePc & ".idDonor = tipocontributo.IdTipoContributo"
        ' With no year, every staged row is shown.
        If Not IsNt(anno.Text) Then
            sql = sql & vbCrLf & " where anno=" & anno.Text
        End If

        sql = sql & vbCrLf & " order by tempPrevImportazione" & NomePc & ".contoreport, città,Valute.descrizione"

        ' Errors while building the text above are ignored; from here on, errors show a message at
        ' L0 and execution continues.
        On Error GoTo L0

        Apri_Cs()

        Righe = New DataTable
        Command02 = cs.CreateCommand
        Command02.CommandText = sql
        StringaExportDataGrid2 = Command02.CommandText
        Righe.Clear()
        Righe.Load(Command02.ExecuteReader)
        Command02.Dispose()

        Me.DataGrid2.InitializeLifetimeService()
        Dim ds1 As New BindingSource(Righe, Nothing)

        DataGrid2.ReadOnly = False


        DataGrid2.DataSource = ds1 'scrive
        If DataGrid2.DataSource IsNot Nothing Then
            For Each col As DataGridViewColumn In DataGrid2.Columns
                ' Wraps each header in DataGridViewAutoFilterColumnHeaderCell, keeping the
                ' original header cell passed in.
                col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
                col.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If

        DataGrid2.RowTemplate.Height = 19


        Cs_close(cs, Command02)
        DataGrid2.ReadOnly = True

        ' Resume Next makes any missing column index below a silent no-op.
        On Error Resume Next
        For ii = 0 To 0
            DataGrid2.Columns(ii).Visible = False
        Next ii

        With DataGrid2


            .Columns(1).Width = 120
            .Columns(2).Width = 120
            .Columns(3).Width = 220

            .Columns(4).Width = 80
            .Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            .Columns(5).Width = 150
            .Columns(6).Width = 150
            .Columns(7).Width = 80
            .Columns(8).Width = 80

            .Columns(9).Width = 58
            .Columns(9).Width = 58
            .Columns(10).Width = 58

            ' Covers 14 columns: Tasso, Debits and the twelve months.
            For i = 13 To 26
                DataGrid2.Columns(i).DefaultCellStyle.Format = "#,##0.00"
                .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns(i).Width = 80
            Next

        End With

        ' Hides the id columns; AggiornaPrevisionale still reads them by name from the hidden
        ' cells.
        For i = 27 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).Visible = False
        Next i

        On Error Resume Next
        ' On an empty grid these statements throw and are skipped under Resume Next.
        DataGrid2.FirstDisplayedScrollingRowIndex = PosStart2
        DataGrid2.Rows(DataGrid2.FirstDisplayedScrollingRowIndex).Selected = False
        DataGrid2.Rows(0).Selected = False
        DataGrid2.Rows(PosDgv2).Selected = False
        Exit Sub
L0:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    Private Sub ImportaPrevisionaleDebitiDaXls_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        On Error Resume Next

        ' Back_Form runs whenever the form closes, including the close done by Command4.
        Back_Form()
    End Sub

    ''' <summary>
    ''' Runs only with a year and a Yes answer. It first deletes the existing PrevisionaleDebiti
    ''' records for each project/account pair staged for that year. It then writes one record per
    ''' complete grid row and finally deletes rows in NomeTabellaPrevisionale whose Precedente and
    ''' months are all zero.
    ''' </summary>
    Private Sub AggiornaPrevisionale()

        If IsNt(anno.Text) Then Exit Sub

        If MsgBox(S_Salvo, vbQuestion + vbYesNo) = vbYes Then


            On Error GoTo L1

            ' Reloads the grid filtered by the year, so the rows read below match the rows that
            ' the delete step targets.
            Ridimensiona()

            With rrcd1
                sql = "SELECT     "
                sql = sql & vbCrLf & " Progetto"
                sql = sql & vbCrLf & ", conti.IdConto"
                sql = sql & vbCrLf & ", progetti.Id"

                sql = sql & vbCrLf & "  From tempPrevImportazione" & NomePc
                sql = sql & vbCrLf & "  left join progetti on progetti.id=tempPrevImportazione" & NomePc & ".idprogetto"
                sql = sql & vbCrLf & "  left join conti on conti.idconto=tempPrevImportazione" & NomePc & ".idconto"

                sql = sql & vbCrLf & " where anno=" & anno.Text

                sql = sql & vbCrLf & " GROUP BY"
                sql = sql & vbCrLf & " Progetto"
                sql = sql & vbCrLf & ", conti.IdConto"
                sql = sql & vbCrLf & ", progetti.Id"

                .Open(sql, cn, 1, 2)
                Do While Not .EOF

                    ' Replaces the forecast for each staged project/account pair rather than
                    ' adding to it.
                    sql = "delete from Previsionaledebiti "
                    sql = sql & vbCrLf & " where anno=" & anno.Text
                    sql = sql & vbCrLf & " AND idconto=" & .Fields("idconto").Value
                    sql = sql & vbCrLf & " AND idproposta=" & .Fields("id").Value


                    cn.Execute(sql)

                    .MoveNext()
                Loop

                .Close()

            End With

            On Error Resume Next

            ' Reof and C_rig are shared counters; the loop walks the grid rows by index.
            Reof = 0
            Reof = DataGrid2.Rows.Count
            C_rig = 0
            Do While Not C_rig = Reof
                DataGrid2.Rows(C_rig).Selected = True
                ' A row missing any of the five ids jumps to L0, which only advances the loop, so
                ' that row is never written.
                If IsNt(DataGrid2.Rows(C_rig).Cells("IdDonor").Value) Then GoTo L0

                If IsNt(DataGrid2.Rows(C_rig).Cells("idprogetto").Value) Then GoTo L0
                If IsNt(DataGrid2.Rows(C_rig).Cells("idconto").Value) Then GoTo L0
                If IsNt(DataGrid2.Rows(C_rig).Cells("IdValuta").Value) Then GoTo L0
                If IsNt(DataGrid2.Rows(C_rig).Cells("IdSedeCompetenza").Value) Then GoTo L0

                ' Finds a record with the same account, project, currency, site and year, or adds
                ' one. Two grid rows sharing these five keys end as one record holding the later
                ' row's values.
                TblOutput = "select * from PrevisionaleDebiti"
                TblOutput = TblOutput & " where"
                TblOutput = TblOutput & " idconto= " & DataGrid2.Rows(C_rig).Cells("idconto").Value
                TblOutput = TblOutput & " and"
                TblOutput = TblOutput & " idproposta= " & DataGrid2.Rows(C_rig).Cells("idprogetto").Value
                TblOutput = TblOutput & " and"
                TblOutput = TblOutput & " IdValuta= " & DataGrid2.Rows(C_rig).Cells("IdValuta").Value
                TblOutput = TblOutput & " and"
                TblOutput = TblOutput & " idsedecompetenza= " & DataGrid2.Rows(C_rig).Cells("IdSedeCompetenza").Value
                TblOutput = TblOutput & " and"

                TblOutput = TblOutput & " anno= " & anno.Text


                ' From here, a failed open or update shows a message at L1 and resumes with the
                ' next statement.
                On Error GoTo L1
                rrcd1.Open(TblOutput, cn, 1, 2)
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If


                rrcd1.Fields("idRisorsa").Value = DataGrid2.Rows(C_rig).Cells("IdDonor").Value
                rrcd1.Fields("idproposta").Value = DataGrid2.Rows(C_rig).Cells("idprogetto").Value
                rrcd1.Fields("DescrizioneAttività").Value = DataGrid2.Rows(C_rig).Cells("DescrizioneAttività").Value
                ' An empty description gets a default: "Debiti struttura" for project 10000001,
                ' otherwise "Debiti progetto " plus the record's Progetto field, cut to 60
                ' characters.
                If IsNt(rrcd1.Fields("DescrizioneAttività").Value) Then

                    If rrcd1.Fields("idproposta").Value = 10000001 Then
                        rrcd1.Fields("DescrizioneAttività").Value = "Debiti struttura"
                    Else
                        rrcd1.Fields("DescrizioneAttività").Value = VB.Left("Debiti progetto " & rrcd1.Fields("Progetto").Value, 60)
                    End If
                End If

                rrcd1.Fields("idconto").Value = DataGrid2.Rows(C_rig).Cells("idconto").Value
                rrcd1.Fields("Anno").Value = anno.Text


                rrcd1.Fields("IdValuta").Value = DataGrid2.Rows(C_rig).Cells("IdValuta").Value
                rrcd1.Fields("IdSedeCompetenza").Value = DataGrid2.Rows(C_rig).Cells("IdSedeCompetenza").Value

                rrcd1.Fields("Tasso").Value = DataGrid2.Rows(C_rig).Cells("Tasso").Value
                Dim xy As String
                ' The ISO code of the record's currency is used to look up a rate for the year.
                ' When a value comes back it replaces the grid rate, and a null rate ends as 1.
                xy = ValutaIdeale.F_ValutaIso(rrcd1.Fields("IdValuta").Value)


                Dim cambio As Double

                cambio = F_CambioMaxDataInforEuro(1, CDbl(anno.Text), xy)
                If Not IsNt(cambio) Then

                    rrcd1.Fields("Tasso").Value = cambio
                Else

                    rrcd1.Fields("Tasso").Value = DataGrid2.Rows(C_rig).Cells("Tasso").Value
                End If
                If IsNt(rrcd1.Fields("Tasso").Value) Then rrcd1.Fields("Tasso").Value = 1


                ' The imported BudgetProposal column (shown as Debits) is stored as Precedente.
                rrcd1.Fields("Precedente").Value = DataGrid2.Rows(C_rig).Cells("Debits").Value

                rrcd1.Fields("mese1").Value = DataGrid2.Rows(C_rig).Cells("mese1").Value
                rrcd1.Fields("mese2").Value = DataGrid2.Rows(C_rig).Cells("mese2").Value
                rrcd1.Fields("mese3").Value = DataGrid2.Rows(C_rig).Cells("mese3").Value
                rrcd1.Fields("mese4").Value = DataGrid2.Rows(C_rig).Cells("mese4").Value
                rrcd1.Fields("Mese5").Value = DataGrid2.Rows(C_rig).Cells("Mese5").Value
                rrcd1.Fields("Mese6").Value = DataGrid2.Rows(C_rig).Cells("Mese6").Value
                rrcd1.Fields("Mese7").Value = DataGrid2.Rows(C_rig).Cells("Mese7").Value
                rrcd1.Fields("Mese8").Value = DataGrid2.Rows(C_rig).Cells("Mese8").Value
                rrcd1.Fields("Mese9").Value = DataGrid2.Rows(C_rig).Cells("Mese9").Value
                rrcd1.Fields("Mese10").Value = DataGrid2.Rows(C_rig).Cells("Mese10").Value
                rrcd1.Fields("Mese11").Value = DataGrid2.Rows(C_rig).Cells("Mese11").Value
                rrcd1.Fields("Mese12").Value = DataGrid2.Rows(C_rig).Cells("Mese12").Value

                rrcd1.Fields("Successivo").Value = 0

                On Error GoTo L1

                rrcd1.Update()
                rrcd1.Close()

' Reached both after a normal write and from the skip jumps above; it clears the selection and
' moves to the next row.
L0:
                DataGrid2.Rows(C_rig).Selected = False
                C_rig = C_rig + 1
            Loop
        End If

        Close_rrcd()

        ' Nulls never equal 0 and Successivo is not tested, so rows with a null month, or with
        ' only Successivo set, are kept.
        EseguiSqlComm("delete from " & NomeTabellaPrevisionale & " where Precedente = 0 and  Mese1 =0 and Mese2  =0 And Mese3 =0 And  Mese4 =0 And  Mese5 =0 And  Mese6 =0 And  Mese7 =0 And  Mese8 =0 And  Mese9 =0 And  Mese10 =0 And  Mese11 =0 And  Mese12=0 ")

        Ridimensiona()

        Exit Sub
L1:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Hides ComboLingua and sets it to the client language, applies the translations and fills the
    ''' grid with every staged row, since anno is still empty at this point.
    ''' </summary>
    Private Sub ImportaPrevisionaleDebitiDaXls_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        On Error Resume Next
        ComboLingua.Visible = False


        ComboLingua.Text = Id_LinguaClient
        TraduciFormImportaPrevisionaleDebitiDaXls()


        On Error GoTo L0

        Ridimensiona()

        Me.Cursor = Cursors.Default
        Exit Sub
L0:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    Private Sub DataGrid2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid2.KeyUp
        On Error Resume Next

        If DataGrid2 Is Nothing Then Exit Sub

        ' F12 resets every row, and the template for new rows, to 19 px.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
            DataGrid2.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid2.Rows
                r.Height = 19
            Next
        Else
        End If
    End Sub

    ''' <summary>
    ''' Sets the title and year label for the EN, ES, PO and FR codes; any other code gets the
    ''' Italian text.
    ''' </summary>
    Private Sub TraduciFormImportaPrevisionaleDebitiDaXls()

        On Error Resume Next

        Dim L1 As String
        L1 = Id_LinguaClient
        Select Case L1

            Case "EN"
                Label21.Text = "Fin.Plan Import Payables from Excel file"
                Label33.Text = "Year"
            Case "ES"
                Label21.Text = "Importar Pronostico de Excel"
                Label33.Text = "Año"
            Case "PO"
                Label21.Text = "Previsão - Importar do Excel"
                Label33.Text = "Ano"
            Case "FR"
                Label21.Text = "Importer Prévision d'Excel"
                Label33.Text = "Année"
            Case Else
                Label21.Text = "Importa Previsionale Debiti da file Excel"
                Label33.Text = "Anno"
        End Select
    End Sub
End Class
