' Shows the ledger of a single contact, whose id is taken from the shared Id_Fornitore, as a grid
' of PartitaDoppia entries with a running euro balance, plus received and paid totals. Load fills
' the contact header through ADODB and then calls Ridimensiona, which runs the grid query through
' SqlClient and then calls Calcola_totali for the totals. Check3 switches between all entries and
' only those after a cutoff date, and each change reloads everything. Double-clicking a row passes
' that row's transaction through shared variables to Correggi_Contabilità. The shared Ripeti flag
' makes the next Activated event reload the grid once.
Imports stdole
Imports system.io

Imports System.Runtime.InteropServices.Marshal
Imports VB = Microsoft.VisualBasic
Friend Class Partitario
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Replaced with a new table on every reload, and bound to DataGrid1 through a fresh
    ''' BindingSource.
    ''' </summary>
    Public WithEvents Elenco As New System.Data.DataTable
    ''' <summary>
    ''' Set by Calcola_totali to Ricevuto_euro minus Pagato_euro.
    ''' </summary>
    Dim Saldo_euro As Double
    Dim Ricevuto_euro As Double
    Dim Pagato_euro As Double
        ''' <summary>
        ''' Recreated from cs on each reload and disposed once its reader has been loaded.
        ''' </summary>
        Private Command01 As New SqlClient.SqlCommand

        ''' <summary>
        ''' Current row index and first visible row, saved on click and double-click so Ridimensiona
        ''' can restore the view after a reload.
        ''' </summary>
        Dim PosDgv1 As Integer, PosStart1 As Integer
    Dim StringaExportDataGrid1 As String
    Dim Val_Data As String
    Dim valida As Boolean
    ''' <summary>
    ''' Contact id copied once at Load. Every query in the form concatenates it straight into the
    ''' SQL text.
    ''' </summary>
    Dim I_fornitore As Double
    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")

    Private Sub Command18_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command18.Click
        Me.Close()
    End Sub

    Private Sub Partitario_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        On Error Resume Next
        ' Keeps a fixed margin, so a form 800 pixels wide gives a grid 771 pixels wide.
        DataGrid1.Width = Me.Width - 29
        DataGrid1.Height = Me.Height - DataGrid1.Top - 68
        Label21.Width = Me.Width
        ' Height is left out of the BoundsSpecified mask, so only the position and width of the
        ' title label change.
        Label21.SetBounds(0, 0, Me.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
    End Sub

    Private Sub Partitario_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormPartitario()
        Me.Left = 0
        On Error Resume Next
        I_fornitore = Id_Fornitore
        ' When IsNt flags the id, the shared id is reset to 0 and the form stays empty, because
        ' Ridimensiona is never reached.
        If IsNt(I_fornitore) = True Then
            Id_Fornitore = 0
            Exit Sub
        End If
        Dim RRsx As New ADODB.Recordset
        sql = "Select "
        sql = sql & vbCrLf & "idcontatto"
        sql = sql & vbCrLf & ",nomesocietà"
        sql = sql & vbCrLf & ",città"
        sql = sql & vbCrLf & ",Badge"
        sql = sql & vbCrLf & ",C.idtipoanagrafica"
        sql = sql & vbCrLf & ",T.tipoanagrafe"
        sql = sql & vbCrLf & " from contatti AS C "
        sql = sql & vbCrLf & "left join tipoanagrafica AS T on  C.idtipoanagrafica=T.idtipoanagrafica "
        sql = sql & vbCrLf & "where idcontatto=" & I_fornitore

        RRsx.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, ADODB.CommandTypeEnum.adCmdUnspecified)
        ' If no contact row is found, the header fields keep their designer values, but the ledger
        ' is still loaded below.
        If RRsx.EOF Then
            RRsx.Close()

        Else
            Idconto.Text = RRsx.Fields("Badge").Value
            Nomesocieta.Text = RRsx.Fields("Nomesocietà").Value
            If IsNt(RRsx.Fields("Città").Value) = False Then Citta.Text = RRsx.Fields("Città").Value

            RRsx.Close()

        End If

        Call Ridimensiona()
    End Sub
    Private Sub Ridimensiona()

        If IsNt(I_fornitore) = True Then Exit Sub

        On Error Resume Next
        '
        sql = "SELECT "
        sql = sql & vbCrLf & " P.DataTransazione,"
        sql = sql & vbCrLf & " P.datafattura, "
        sql = sql & vbCrLf & " p.tipoiva,"
        sql = sql & vbCrLf & " P.NumeroTransazione,"
        sql = sql & vbCrLf & " P.Description,"
        sql = sql & vbCrLf & " V.Descrizione as Val ,"
        ' Columns 6 and 7 have no name: they hold the net amount in the entry's currency and in
        ' euro.
        sql = sql & vbCrLf & " P.ImportoDepositi-P.ImportoPrelievi, "
        sql = sql & vbCrLf & " P.EuroDepositi-P.EuroPrelievi, "
        ' Correlated subquery that sums the contact's net euro of every entry dated on or before
        ' this row. Example: +100 on day 1, then -30 and +10 on day 2, gives 100, 80, 80, because
        ' rows with the same date share one balance. The subquery ignores the cutoff, so earlier
        ' hidden entries still count.
        sql = sql & vbCrLf & " (Select sum(P1.EuroDepositi-P1.EuroPrelievi) "
        sql = sql & vbCrLf & "            From PartitaDoppia P1 "
        sql = sql & vbCrLf & "            Where"

        sql = sql & vbCrLf & "                 (IDContatto =" & I_fornitore & ")"
        sql = sql & vbCrLf & "                 And (DataTransazione <= P.DataTransazione)"
        sql = sql & vbCrLf & "                 ) AS Saldo,"
        ' Both 1 and -1 count as ticked, giving a BIT column that the grid shows as a checkbox.
        sql = sql & vbCrLf & " CAST(CASE WHEN P.Spunta=1 or P.Spunta=-1 THEN 1 ELSE 0 END AS BIT) as Spunta, "
        sql = sql & vbCrLf & " PP.titolobreve, "
        sql = sql & vbCrLf & " P.IdSede, "
        sql = sql & vbCrLf & " P.Seziva "
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " PartitaDoppia AS P "
        ' Inner joins drop any entry that has no matching project or currency.
        sql = sql & vbCrLf & " inner join progetti AS PP on pp.id=p.idprogettorendiconto "
        sql = sql & vbCrLf & " inner join Valute V   on V.id=p.idValuta "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " P.idcontatto=" & I_fornitore
        ' With Check3 unchecked, only entries after LaDataDef are listed.
        If Check3.Checked = False Then sql = sql & vbCrLf & " and P.DataTransazione >" & StringaData(LaDataDef)

        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " P.DataTransazione "
        sql = sql & vbCrLf & ", P.NumeroTransazione"

        Apri_Cs()
        Elenco = New DataTable
        Command01 = cs.CreateCommand
        Command01.CommandText = sql
        StringaExportDataGrid1 = Command01.CommandText
        Elenco.Clear()

        Elenco.Load(Command01.ExecuteReader)
        Command01.Dispose()

        DataGrid1.InitializeLifetimeService()

        Dim SourceBind = New BindingSource(Elenco, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = SourceBind


        If DataGrid1.DataSource IsNot Nothing Then
            For Each column As DataGridViewColumn In DataGrid1.Columns
                ' Wraps each header in an auto-filter cell, so users can filter the loaded rows.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid1.AutoResizeColumns()
        DataGrid1.RowTemplate.Height = 19
        DataGrid1.AutoResizeRows()

        ' The connection can close here because Elenco already holds every row.
        Call Cs_close(cs, Command01)

        DataGrid1.ReadOnly = True

        On Error Resume Next
        ' Column indexes follow the SELECT order: 0 date, 1 document date, 2 VAT type, 3 number, 4
        ' description, 5 currency, 6 net amount, 7 net euro, 8 balance, 9 tick, 10 project, 11
        ' site, 12 VAT section. Reordering the query means updating these indexes.
        DataGrid1.Columns(0).HeaderText = " Data"

        DataGrid1.Columns(1).HeaderText = "Data Doc."
        DataGrid1.Columns(1).Width = 70
        DataGrid1.Columns(1).Width = 70

        DataGrid1.Columns(0).DefaultCellStyle.Alignment =
            DataGridViewContentAlignment.MiddleCenter
        DataGrid1.Columns(1).DefaultCellStyle.Alignment =
            DataGridViewContentAlignment.MiddleRight

        DataGrid1.Columns(2).HeaderText = "IVA"


        DataGrid1.Columns(2).Visible = False


        DataGrid1.Columns(3).HeaderText = "Num. Reg."
        DataGrid1.Columns(3).Width = 70


        DataGrid1.Columns(4).Width = 150


        DataGrid1.Columns(5).Width = 50

        DataGrid1.Columns(6).HeaderText = "Valuta"


        DataGrid1.Columns(7).HeaderText = "Euro"

        DataGrid1.Columns(9).Width = 50
        DataGrid1.Columns(9).DefaultCellStyle.Alignment =
            DataGridViewContentAlignment.MiddleCenter

        DataGrid1.Columns(10).Width = 120

        For i = 6 To 8

            ' Money format, so 1234.5 shows as 1,234.50 with English separators.
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 80
            DataGrid1.Columns(i).DefaultCellStyle.Alignment =
                DataGridViewContentAlignment.MiddleRight

        Next

        'Nascondo le colonne non usate
        For I = DataGrid1.Columns.Count - 3 To DataGrid1.Columns.Count - 1

            ' With 13 columns this hides indexes 10 to 12, which are needed only by the
            ' double-click handler.
            DataGrid1.Columns(I).Visible = False
        Next

        Call Calcola_totali()

        On Error Resume Next
        ' Restores the saved scroll position and clears the default selection. Errors from indexes
        ' past the new row count are ignored.
        DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
        DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
        DataGrid1.Rows(0).Selected = False
        DataGrid1.Rows(PosDgv1).Selected = False
        TraduciFormDataGrid_Partitario()

    End Sub
    Private Sub Calcola_totali()
        On Error GoTo errore

        ' Dare and Avere totals use different joins (elencosedi instead of Valute) and a different
        ' cutoff (Id_DataBilancio), so they can differ from the grid's last balance.
        sql = "Select sum(EuroDepositi) as EuroDare,  sum(Europrelievi) as EuroAvere"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " PartitaDoppia AS P "

        sql = sql & vbCrLf & " inner join progetti AS PP on pp.id=p.idprogettorendiconto "
        sql = sql & vbCrLf & " inner join elencosedi AS e on e.idsede=p.idsedecompetenza "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " P.idcontatto=" & I_fornitore
        If Check3.Checked = False Then sql = sql & vbCrLf & " and P.DataTransazione >" & StringaData(Id_DataBilancio)


        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, ADODB.CommandTypeEnum.adCmdUnspecified)

        On Error Resume Next
        Saldo_euro = 0
        Ricevuto_euro = 0
        Pagato_euro = 0
        '
        If IsNt((rrcd0.Fields("EuroDare").Value)) = False Then
            Ricevuto_euro = (rrcd0.Fields("EuroDare").Value)
        End If
        If IsNt((rrcd0.Fields("EuroAvere").Value)) = False Then
            Pagato_euro = (rrcd0.Fields("EuroAvere").Value)
        End If

        rrcd0.Close()
        ' Example: received 1000 and paid 250 give a balance of 750 and a paid percentage of
        ' 25.00.
        Saldo_euro = Ricevuto_euro - Pagato_euro

        ' The percentage is skipped when nothing was received, which avoids dividing by zero.
        If Ricevuto_euro <> 0 Then
            PercS_Euro.Text = FormatNumber(Pagato_euro / Ricevuto_euro * 100, 2)
        Else
            PercS_Euro.Text = ""
        End If

        s_euro.Text = FormatNumber(Saldo_euro, 2)
        Exit Sub
errore:
        MsgBox(Err.Description)
        Call SalvaInTxtComando(sql)
        Resume Next
    End Sub

    Private Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid1.Click
        If IsNt(DataGrid1.Rows.Count) = True Then Exit Sub
        On Error Resume Next
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index

    End Sub

    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub

        If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then

            ' F12 sets every row back to 19 pixels, undoing taller rows left by AutoResizeRows.
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next

            Exit Sub

        Else

        End If

    End Sub
    Private Sub DataGrid1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick
        On Error Resume Next
        Me.Cursor = System.Windows.Forms.Cursors.Default

        ' Editing is offered only when the active accounting is "partitadoppia".
        If VB.LCase(NomeContabilità) <> "partitadoppia" Then
            Exit Sub
        End If
        If IsNt(DataGrid1.Rows.Count) = True Then Exit Sub
        On Error Resume Next
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        C_rig = PosDgv1
        ' Rows with a missing or negative transaction number are ignored.
        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value) = True Then Exit Sub
        If DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value < 0 Then
            Exit Sub

        End If
        ' N_transizione, Sede_Passaggio and C_rig are shared values that the correction routine
        ' reads.
        N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value


        Sede_Passaggio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value

        ' Only rows whose SezIva cell is flagged by IsNt open the correction.
        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("SezIva").Value) = True Then
            ' Errore is cleared before the call. If the call sets it, Ripeti is cancelled and the
            ' form stays open; otherwise the form closes.
            ApriDbSede.Errore = False
            Ripeti = True
            Call Correggi_Contabilità()
            If ApriDbSede.Errore = True Then
                Ripeti = False
                Exit Sub
            End If
            Me.Close()

        End If




    End Sub

    Private Sub Check3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check3.CheckedChanged
        Call Ridimensiona()
    End Sub

    Private Sub Partitario_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        ' The flag is cleared before reloading, so each request causes exactly one refresh.
        If Ripeti = True Then Ripeti = False : Call Ridimensiona()
    End Sub
    Private Sub TraduciFormPartitario()

        On Error Resume Next
        ' Any language code other than EN, ES, PO or FR gets the Italian labels.
        Select Case Id_LinguaClient

            Case "EN"
                Label1.Text = "ID"

                Label21.Text = "Ledgers Debitor/Creditor"
                Label25.Text = "All Records"
                Label3.Text = "Town"
                Label5.Text = "Balances"

            Case "ES"
                Label1.Text = "ID"

                Label21.Text = "Ledgers Deb/Acreedores"
                Label25.Text = "Todos Movimientos"
                Label3.Text = "Ciudad"
                Label5.Text = "Saldos"

            Case "PO"
                Label1.Text = "ID"

                Label21.Text = "Livros- Cre/Devedores"
                Label25.Text = "Todos os movimentos"
                Label3.Text = "Cidade"
                Label5.Text = "Saldos"

            Case "FR"
                Label1.Text = "ID"

                Label21.Text = "Ledgers Déb/Créancier"
                Label25.Text = "Tous Mouvements"
                Label3.Text = "Ville"
                Label5.Text = "Soldes"

            Case Else
                Label1.Text = "Id"

                Label21.Text = "Partitari Clienti/Fornitori"
                Label25.Text = "Tutti i movimenti"
                Label3.Text = "Città"
                Label5.Text = "Saldi"

        End Select

    End Sub
End Class
