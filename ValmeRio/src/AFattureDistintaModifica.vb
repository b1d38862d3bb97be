' Lists submission batches built from ClientiFattureAnticipate, one grid row per batch number,
' date and bank account with the summed importoriba, and lets the user delete, correct or print
' the chosen batch. Ridimensiona runs the query and binds the grid, and every action reloads
' through it. A double-click copies the batch number into Id_Distinta, which is declared outside
' this class, and records the scroll and row position so the next reload can reselect that row.
' Delete, correct and print all read Id_Distinta and do nothing when IsNt flags it.
Imports System.Drawing.Printing
Imports System.Data.DataTable
Imports System.Math
Imports System.Data
Imports System.Data.SqlClient

Friend Class AFattureDistintaModifica
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reused by Ridimensiona for each reload and disposed once the reader has filled Elenco.
    ''' </summary>
    Dim Command As SqlCommand

    ''' <summary>
    ''' Keeps the text of the last grid query; the code here only writes it.
    ''' </summary>
    Dim StringaExportDataGrid1 As String
    ''' <summary>
    ''' Row index and first visible row captured on double-click; Ridimensiona uses both to restore
    ''' the view after a reload.
    ''' </summary>
    Dim PosDgv1 As Integer
	Dim PosStart1 As Integer

    ''' <summary>
    ''' On Error Resume Next means any failing step is skipped and the rest still runs, so a bad
    ''' query can leave the old grid contents in place.
    ''' </summary>
    Private Sub Ridimensiona()
        On Error Resume Next
        sql = "Select "
        sql = sql & vbCrLf & " NumeroDistinta,"
        sql = sql & vbCrLf & " DataDistinta,"
        sql = sql & vbCrLf & " conti.nomeconto,"
        sql = sql & vbCrLf & " sum(importoriba) as Importo,"
        sql = sql & vbCrLf & " idbancasbf"
        sql = sql & vbCrLf & " from "
        sql = sql & vbCrLf & " ClientiFattureAnticipate inner join conti on conti.idconto = ClientiFattureAnticipate.idbancasbf"
        ' The date bound is concatenated into the SQL text, while the batch number filter below
        ' goes through a parameter.
        sql = sql & vbCrLf & " where DataDistinta > " & DataStartElaborazione()

        If IsNt(Numero_Ricerca.Text) = False Then
            sql = sql & vbCrLf & "  and NumeroDistinta = @NumeroDistinta"
        End If

        sql = sql & vbCrLf & " group by"
        sql = sql & vbCrLf & " NumeroDistinta,"
        sql = sql & vbCrLf & " DataDistinta,"
        sql = sql & vbCrLf & " conti.nomeconto,"
        sql = sql & vbCrLf & " idbancasbf"
        sql = sql & vbCrLf & " order by"
        sql = sql & vbCrLf & " NumeroDistinta,"
        sql = sql & vbCrLf & " DataDistinta,"
        sql = sql & vbCrLf & " conti.nomeconto"

        Apri_Cs()
        Elenco = New DataTable
        Command = cs.CreateCommand
        Command.CommandText = sql
        ' Uses the same test as the WHERE clause above, so the @NumeroDistinta placeholder and its
        ' parameter are always added together.
        If IsNt(Numero_Ricerca.Text) = False Then
            Command.Parameters.AddWithValue("@NumeroDistinta", Numero_Ricerca.Text)
        End If
        StringaExportDataGrid1 = Command.CommandText
        Elenco.Clear()
        Elenco.Load(Command.ExecuteReader)
        Command.Dispose()

        DataGrid1.InitializeLifetimeService()
        ' Each column's header is replaced with an auto-filter header cell, which lets the user
        ' filter the bound table from the grid.
        Dim bs As BindingSource = New BindingSource(Elenco, Nothing)

        DataGrid1.ReadOnly = False

        DataGrid1.DataSource = bs

        If Not DataGrid1.DataSource Is Nothing Then
            For Each col As DataGridViewColumn In Me.DataGrid1.Columns
                col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
                col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If

        DataGrid1.RowTemplate.Height = 19
        Cs_close(cs, Command)

        DataGrid1.ReadOnly = True

        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next


        ' Column indexes follow the SELECT order: 0 number, 1 date, 2 account name, 3 Importo, 4
        ' idbancasbf, which is kept in the table but hidden.
        DataGrid1.Columns(0).Width = 100
        DataGrid1.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        DataGrid1.Columns(1).Width = 100
        DataGrid1.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        DataGrid1.Columns(2).Width = 450

        DataGrid1.Columns(3).Width = 100
        DataGrid1.Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        DataGrid1.Columns(4).Visible = False

        ' Uses the current culture's separators, so 1234.5 appears as 1,234.50 under en-US.
        DataGrid1.Columns(3).DefaultCellStyle.Format = "#,##0.00"

        On Error Resume Next
        DataGrid1.Rows(0).Selected = False
        ' Scrolls first, then clears the default selections and selects the remembered row; if
        ' that row no longer exists, the error is swallowed and nothing is selected.
        If IsNt(PosDgv1) = False Then

            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If
    End Sub

    ''' <summary>
    ''' Deletes a whole batch after confirmation, in two phases: reset each linked invoice, then
    ''' remove the batch rows and reload.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        If IsNt(Id_Distinta) Then Return

        Dim Rp_ As Microsoft.VisualBasic.MsgBoxResult = MsgBox(S_Sicuro(), vbQuestion + vbYesNo)
        If Rp_ = vbNo Then Return

        On Error GoTo ErroreAzzeramento
        sql = " select * FROM "
        sql = sql & vbCrLf & " ClientiFattureAnticipate  "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " NumeroDistinta = " & Id_Distinta

        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Do Until rrcd0.EOF
            sql = "UPDATE    ClientiAnticipoFatture"
            sql = sql & vbCrLf & "  SET  IDBanca = 0, Abi = NULL, Cab = NULL, idTransazione = 0, Presentata = 0"
            sql = sql & vbCrLf & " where "
            ' Each invoice in the batch gets bank 0, null Abi/Cab, transaction 0 and Presentata 0
            ' in ClientiAnticipoFatture, matched by invoice number.
            sql = sql & vbCrLf & " numerofattura = " & rrcd0.Fields("NumeroFattura").Value
            cn.Execute(sql)
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()

        ' If any update above fails, control jumps to ErroreAzzeramento and this delete is
        ' skipped, but the updates already run stay applied.
        On Error Resume Next
        sql = "delete "
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " ClientiFattureAnticipate  "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " NumeroDistinta = " & Id_Distinta
        EseguiSqlComm(sql)

        On Error Resume Next
        Ridimensiona()
        Exit Sub

' Shows the error, then resumes at AnnullaEliminazione only to close the recordset.
ErroreAzzeramento:
        MsgBox(Err.Description, vbExclamation)
        Resume AnnullaEliminazione
AnnullaEliminazione:
        On Error Resume Next
        rrcd0.Close()
    End Sub

    ''' <summary>
    ''' Opens the correction form and hides this one; the chosen batch reaches that form only
    ''' through Id_Distinta.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        If IsNt(Id_Distinta) Then Return
        LoadForm("Correggi_DistintaAFatture", True)
        Hide()

    End Sub

	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        If IsNt(Id_Distinta) Then Return

        ' Builds a SELECT of every row in the batch and uses it as the body of the
        ' EstrazioneAfDistinta view.
        sql = " SELECT "
        sql = sql & vbCrLf & " *"
        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " ClientiFattureAnticipate "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " NumeroDistinta = " & Id_Distinta

        On Error Resume Next
        ' The drop fails harmlessly when the view does not exist yet, so the create that follows
        ' always starts from no view.
        EseguiSqlComm("drop view EstrazioneAfDistinta ")

        On Error Resume Next
        EseguiSqlComm("create view [EstrazioneAfDistinta] as (" & sql & ")")
        RefreshLinks()

        Me.Cursor = Cursors.AppStarting
        ' The view is recreated before the DistintaAfStampa report is opened from the database at
        ' Percorso_db.
        AccessReport(Percorso_db, "DistintaAfStampa", vbMinimizedFocus)
        Me.Cursor = Cursors.Default


    End Sub

	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Close()
    End Sub

    ''' <summary>
    ''' Only Command1 and Command2 follow the selection; Command3 is not toggled here.
    ''' </summary>
    Private Sub DataGrid1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGrid1.DoubleClick
        On Error Resume Next
        If IsNt(DataGrid1.Rows.Count) Then Return

        If IsNt(DataGrid1.Rows.Count) = False Then
            On Error Resume Next
            PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
            PosDgv1 = DataGrid1.CurrentRow.Index
        End If

        ' An empty NumeroDistinta cell disables both buttons, so nothing can act on a blank batch.
        Id_Distinta = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("NumeroDistinta").Value
        If IsNt(Id_Distinta) Then
            Command1.Enabled = False
            Command2.Enabled = False
        Else
            Command1.Enabled = True
            Command2.Enabled = True
            Command2.Focus()
        End If
    End Sub

    Private Sub AFattureDistintaModifica_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormAFattureDistintaModifica()

        On Error Resume Next
        ' Clearing the batch at load keeps delete and correct disabled until a row is
        ' double-clicked.
        Id_Distinta = Nothing

        If IsNt(Id_Distinta) Then
            Command1.Enabled = False
            Command2.Enabled = False
        Else
            Command1.Enabled = True
            Command2.Enabled = True
            Command2.Focus()
        End If

        On Error Resume Next
        Ridimensiona()

    End Sub

    Private Sub AFattureDistintaModifica_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Back_Form()

    End Sub

    ''' <summary>
    ''' Reloads the grid and disables the buttons, then selects the whole text so typing replaces
    ''' the previous number.
    ''' </summary>
    Private Sub Numero_Ricerca_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Numero_Ricerca.Enter
        On Error Resume Next
        Ridimensiona()
        Command1.Enabled = False
        Command2.Enabled = False
        With Numero_Ricerca

            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Numero_Ricerca_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Numero_Ricerca.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter (13) or Tab (9) reloads with the typed filter; focus moves to the grid only when a
        ' number was entered.
        If KeyAscii = Keys.Return Or KeyAscii = Keys.Tab Then
            On Error Resume Next
            Ridimensiona()
            If IsNt(Numero_Ricerca.Text) = False Then
                DataGrid1.Focus()
            End If
        End If

        ' Writes back the unchanged character; the key is marked handled only when its code is 0.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Picks captions by Id_LinguaClient; any code other than EN, ES, PO or FR gets the Italian
    ''' texts.
    ''' </summary>
    Private Sub TraduciFormAFattureDistintaModifica()

        On Error Resume Next
        Select Case Id_LinguaClient

            Case "EN"

                Command2.Text = "Edit"
                Label21.Text = "Edit  O/ Invoices"
                lblLabels.Text = "Bill number"

            Case "ES"

                Command2.Text = "Enmendar"
                Label21.Text = "Enmendar O/Facturas"
                lblLabels.Text = "Número Bill"

            Case "PO"

                Command2.Text = "Fixar"
                Label21.Text = "Correção A/Faturas"
                lblLabels.Text = "Número Bill"

            Case "FR"

                Command2.Text = "Fixer"
                Label21.Text = "Correction A/Factures"
                lblLabels.Text = "Numéro de liste"

            Case Else

                Command2.Text = "Correggi"
                Label21.Text = "Correzione  A/Fatture"
                lblLabels.Text = "Numero Distinta"

        End Select

    End Sub
End Class
