' Shows the budget accounts of the current project (Id_Progetto) in a read-only grid with
' filterable column headers, along with the report currency, its exchange rate and the total
' budget. On load it translates the labels and reads the stored budget rate. If the project has a
' description, it then recomputes each account's FirstBudget and Revisions from the project's
' budget table. Next, Ridimensiona fills the grid, CaricaCambio sets currency and rate, and
' Calcola_totali writes the total. The shared sql string and the rrcd1 recordset are reused by one
' query after another, so each recordset is closed before the next Open.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class Gestione_budgetVisualizza
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Row index that Ridimensiona scrolls to and selects after binding; Load sets it to 0.
    ''' </summary>
    Dim Absolute_Position As Double
    Dim Passo_attuale As Double
    Dim Passi As Double
    Dim iii As Double
    ''' <summary>
    ''' Replaced in Ridimensiona by a command created from cs, then disposed after its reader is
    ''' loaded.
    ''' </summary>
    Dim Command As SqlClient.SqlCommand = New SqlClient.SqlCommand
    ''' <summary>
    ''' Keeps the text of the query that produced the grid rows.
    ''' </summary>
    Dim StringaExportDataGrid1 As String
    Dim DateArray(13) As Date
    Dim Colonne_Renamed As Integer
    Dim Id_conto As Integer
    Dim Durata As Decimal
    Dim DurataMassima As Decimal
    Dim LastPeriod As Integer
    Dim SommaColonne As Double
    Dim CalcoloPeriodo As Decimal
    Dim C_Valuta As Integer
    Dim ImportoConVirgola As String
    Dim C_Progetto As Double
    Private WithEvents ShowAllLabel As ToolStripStatusLabel = New ToolStripStatusLabel("Show &All")
    ''' <summary>
    ''' Errors are ignored here so a resize before the controls exist does not raise. The grid is
    ''' the form width minus 29. The label's SetBounds leaves Height alone because BoundsSpecified
    ''' omits it, so the 0 passed for height is ignored.
    ''' </summary>
    Private Sub Gestione_budgetVisualizza_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        On Error Resume Next
        DataGrid1.Width = Me.Width - 29
        Label25.Width = Me.Width
        Label25.SetBounds(0, 0, Me.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)

    End Sub
    ''' <summary>
    ''' Sets Combo4 and RateOfExchange for the project's report currency. If the currency is empty,
    ''' it falls back to Euro with id 1001, which gets a fixed rate of 1. Any other currency takes
    ''' the stored TassoBudget first. If that is missing or equal to 1, the rate is looked up in a
    ''' monthly table for the project's start month.
    ''' </summary>
    Private Sub CaricaCambio()
        C_Valuta = F_ValutaReport(Id_Progetto) : On Error Resume Next
        Reof = 0 : C_rig = 0 : C_Valuta = F_ValutaReport(Id_Progetto)
        If IsNt(C_Valuta) Then
            Combo4.Text = "Euro" : C_Valuta = 1001
        Else
            Combo4.Text = CaricaValore("Valute", "descrizione", "id", C_Valuta)
        End If

        ' Id 1001 is treated as Euro, so no lookup is needed.
        If C_Valuta = 1001 Then
            RateOfExchange.Text = "1,0000"
        Else
            ''vedi se esiste un tasso di cambio
            sql = "Select "
            sql = sql & vbCrLf & " TassoBudget "
            sql = sql & vbCrLf & " from progettitermine"
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " id = " & Id_Progetto
            rrcd1.Open(sql, cn, 1, 2)
            ' The rate is shown with 4 decimals. The "1,0000" checks work only when the current
            ' culture uses a comma as the decimal separator.
            If rrcd1.EOF = False Then RateOfExchange.Text = FormatNumber(rrcd1.Fields("TassoBudget").Value, 4)
            rrcd1.Close()
            C_Valuta = F_ValutaReport(Id_Progetto)

            If RateOfExchange.Text = "1,0000" Or IsNt(RateOfExchange.Text) Then
                sql = "select iddatestart from progetti where id = " & Id_Progetto
                rrcd1.Open(sql, cn, 1, 2)
                ' Truncates the start date to the 1st of its month, so a start on the 17th looks
                ' up the row whose inizio is the 1st of that month.
                Dim DataInizio As Date = DateSerial(Year(rrcd1.Fields("iddatestart").Value), Month(rrcd1.Fields("iddatestart").Value), 1)
                rrcd1.Close()
                sql = "Select "
                sql = sql & vbCrLf & " tasso "
                sql = sql & vbCrLf & " from "
                ' F_UsaUic decides which of the two rate tables is read; both are queried the same
                ' way.
                If F_UsaUic() Then
                    sql = sql & vbCrLf & " CambiUIC  "
                Else
                    sql = sql & vbCrLf & " CambiInfoEuro  "
                End If
                sql = sql & vbCrLf & " where "
                ' The currency name from the combo is lowercased and its apostrophes are doubled
                ' so the SQL literal stays intact.
                sql = sql & vbCrLf & " isoValuta like '" + Replace(LCase(Combo4.Text), "'", "''") + "'"
                sql = sql & vbCrLf & " and "
                sql = sql & vbCrLf & " inizio = " & StringaData(DataInizio)
                rrcd1.Open(sql, cn, 1, 2)
                If rrcd1.EOF = False Then RateOfExchange.Text = FormatNumber(rrcd1.Fields("Tasso").Value, 4)
                rrcd1.Close()
                C_Valuta = F_ValutaReport(Id_Progetto)
            End If
        End If
    End Sub
    ''' <summary>
    ''' The order matters. The account totals are updated in the database before Ridimensiona reads
    ''' them, so the grid and the total show the refreshed values.
    ''' </summary>
    Private Sub Gestione_budgetVisualizza_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        TraduciFormgestione_budgetVisualizza()
        Absolute_Position = 0 : On Error Resume Next
        C_Valuta = F_ValutaReport(Id_Progetto) : C_Progetto = Id_Progetto : Dim Pagina As String = ""
        revisione.Text = Seleziona_revisione(C_Progetto)

        On Error Resume Next
        sql = "select * from progettitermine  "
        sql = sql & vbCrLf & "  where id = " & Id_Progetto
        rrcd1.Open(sql, cn, 1, 2)
        If rrcd1.EOF = False Then RateOfExchange.Text = FormatNumber(rrcd1.Fields("TassoBudget").Value, 4)
        rrcd1.Close()

        sql = "select * from progetti  "
        sql = sql & vbCrLf & "  where id = " & Id_Progetto
        rrcd1.Open(sql, cn, 1, 2)
        If rrcd1.EOF = False Then Pagina = rrcd1.Fields("Description").Value
        rrcd1.Close()
        On Error Resume Next
        ' The updates run only when the project row has a non-empty Description.
        If Not IsNt(Pagina) Then
            Nome_tabella = F_TabBudget(Id_Progetto)
            sql = "Update conti set FirstBudget = (select "
            ' Report currencies above 1001 take the proposal amounts, and the Euro id 1001 takes
            ' the approved ones.
            If F_ValutaReport(Id_Progetto) > 1001 Then
                sql = sql & vbCrLf & " sum(BudgetProposal) "
            Else
                sql = sql & vbCrLf & " sum(BudgetApproved) "
            End If
            ' Correlated subquery per account. An account with no rows in the budget table gets
            ' NULL rather than 0.
            sql = sql & vbCrLf & " from " & Nome_tabella & " where idconto = conti.idconto ) "
            sql = sql & vbCrLf & " where idprogetto = " & Id_Progetto

            cn.Execute(sql)

            ' Revisions becomes the sum of the five revision columns over the account's budget
            ' rows.
            sql = "Update conti set Revisions = (select  "
            sql = sql & vbCrLf & " sum(Revision1+Revision2+Revision3+Revision4+Revision5) as Rev "
            sql = sql & vbCrLf & " from " & Nome_tabella & " where idconto = conti.idconto ) "
            sql = sql & vbCrLf & " where idprogetto = " & Id_Progetto
            cn.Execute(sql)
        End If
        Ridimensiona()
        CaricaCambio()
        ' Ridimensiona already computes the total, so this call repeats it once the exchange rate
        ' is set.
        Calcola_totali()
    End Sub
    ''' <summary>
    ''' Builds the account query, loads it into a DataTable, binds it through a BindingSource and
    ''' formats the columns by position.
    ''' </summary>
    Private Sub Ridimensiona()

        ' Any error shows its message, and Resume Next continues with the statement after the
        ' failing one, so loading goes on.
        On Error GoTo Ridim
        C_Valuta = F_ValutaReport(Id_Progetto)
        sql = "Select   "
        sql = sql & vbCrLf & " C.category"
        sql = sql & vbCrLf & " , C.Number"
        sql = sql & vbCrLf & " , C.ContoReport"
        sql = sql & vbCrLf & " , C.NomeConto"
        sql = sql & vbCrLf & " , GC.BudgetItem"
        sql = sql & vbCrLf & " , GC.Dettagli"
        sql = sql & vbCrLf & " , GC.IdGruppi"
        sql = sql & vbCrLf & " , V.Descrizione"
        sql = sql & vbCrLf & " , ES.Città"
        sql = sql & vbCrLf & " , C.FirstBudget"
        sql = sql & vbCrLf & " , C.Revisions "
        ' If FirstBudget or Revisions is NULL, the computed Budget is NULL too.
        sql = sql & vbCrLf & " , (C.FirstBudget + C.Revisions) AS Budget"
        sql = sql & vbCrLf & " FROM conti AS C "
        sql = sql & vbCrLf & " LEFT JOIN " _
                  & "              progetti AS P ON C.IdProgetto = P.ID "
        sql = sql & vbCrLf & " LEFT JOIN " _
                  & "              gruppicoge AS GC ON C.IdGruppoCoge = GC.IDGruppo "
        sql = sql & vbCrLf & " LEFT JOIN " _
                  & "              valute AS V ON P.IdValutaReport = V.Id "
        sql = sql & vbCrLf & " LEFT JOIN " _
                  & "              elencosedi AS ES ON P.IdSede = ES.IdSede"
        sql = sql & vbCrLf & " where C.idprogetto = " & Id_Progetto
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " C.ContoReport"

        Apri_Cs()
        Dim rs As DataTable = New DataTable
        Command = cs.CreateCommand
        Command.CommandText = sql
        StringaExportDataGrid1 = Command.CommandText
        rs.Clear()
        ' All rows are read into the table before the command is disposed, so the grid does not
        ' depend on the open reader.
        rs.Load(Command.ExecuteReader)
        Command.Dispose()


        DataGrid1.InitializeLifetimeService()
        Dim BindingSource1 As BindingSource = New BindingSource(rs, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = BindingSource1
        If DataGrid1.DataSource IsNot Nothing Then
            For Each dgvc As DataGridViewColumn In DataGrid1.Columns
                ' Each header cell is wrapped in an auto-filter header cell, which gives the
                ' columns their filter drop-downs.
                dgvc.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(dgvc.HeaderCell)
                dgvc.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid1.RowTemplate.Height = 19
        Cs_close(cs, Command)
        DataGrid1.ReadOnly = True
        ' The widths assume the SELECT column order. Indexes 9 to 11 are FirstBudget, Revisions
        ' and Budget, which are right-aligned with two decimals. A missing column is skipped
        ' silently.
        On Error Resume Next
        DataGrid1.Columns(0).Width = 50
        DataGrid1.Columns(1).Width = 50
        DataGrid1.Columns(2).Width = 90
        DataGrid1.Columns(3).Width = 250
        DataGrid1.Columns(4).Width = 120
        DataGrid1.Columns(5).Width = 250
        DataGrid1.Columns(6).Width = 60
        DataGrid1.Columns(7).Width = 40
        DataGrid1.Columns(8).Width = 80
        For i = 9 To 11
            DataGrid1.Columns(i).Width = 90
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next


        ' Scrolls to and selects the saved row. With position 0 this clears any other selection
        ' and selects only the first row.
        DataGrid1.FirstDisplayedScrollingRowIndex = Absolute_Position
        DataGrid1.Rows.Item(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
        DataGrid1.Rows.Item(0).Selected = False
        DataGrid1.Rows.Item(Absolute_Position).Selected = True

        Calcola_totali()
        Exit Sub
Ridim:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        Me.Close()
    End Sub

    Private Sub Gestione_budgetVisualizza_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        Back_Form()
    End Sub
	
	''' <summary>
	''' Writes the sum of FirstBudget plus Revisions over the project's accounts into Totaleudget.
	''' SQL SUM skips accounts where either value is NULL. If every account is NULL, the total stays
	''' 0.
	''' </summary>
	Private Sub Calcola_totali()
		
		Dim Rs As ADODB.Recordset = New ADODB.Recordset
		Dim Rs1 As ADODB.Recordset = New ADODB.Recordset
		On Error Resume Next
		With Rs
			sql = "Select sum(FirstBudget + Revisions) as spese from Conti where idprogetto = " & Id_Progetto
			.Open(sql, cn, 1, 2)
            Dim spese As Double = 0
			If .EOF = False Then
				If IsNt(.Fields("Spese").Value) = False Then
					spese = .Fields("Spese").Value
				End If
			End If
			.Close()
            Totaleudget.Text = FormatNumber(spese, 2)
        End With
		On Error Resume Next
		Exit Sub
L1: 
        MsgBox(Err.Description)
        On Error Resume Next
    End Sub

    ''' <summary>
    ''' F12 resets the template and every existing row to a height of 19 pixels.
    ''' </summary>
    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        If eventArgs.KeyCode = Keys.F12 Then
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        Else

        End If
    End Sub
    Private Sub Command4_Click(sender As Object, e As EventArgs) Handles Command4.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Sets the label captions from Id_LinguaClient. Codes EN, ES, PO and FR have their own texts,
    ''' and any other value, including an empty one, gets the Italian captions.
    ''' </summary>
    Private Sub TraduciFormgestione_budgetVisualizza()

        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN" ' Inglese
                Etichetta14.Text = "Currency"
                Label11.Text = "Total Budget"
                Label25.Text = "Budget for the period"
                Label4.Text = "Revision"
                Label9.Text = "Exch.Rate to €"
                t_spese.Text = "Total expenses"
            Case "ES" ' Spagnolo
                Etichetta14.Text = "Moeda"
                Label11.Text = "Presupuesto total"
                Label25.Text = "Presupuesto a plazo"
                Label4.Text = "Revisión"
                Label9.Text = "Tasa cambio en €"
                t_spese.Text = "Los gastos totales €"
            Case "PO" ' Portoghese
                Etichetta14.Text = "Divisa"
                Label11.Text = "Orçamento total"
                Label25.Text = "Orçamento para o período"
                Label4.Text = "Revisão"
                Label9.Text = "Taxa de câmbio em €"
                t_spese.Text = "Total de despesas €"
            Case "FR" ' Francese
                Etichetta14.Text = "Devise"
                Label11.Text = "Budget total"
                Label25.Text = "Budget pour la période"
                Label4.Text = "Révision"
                Label9.Text = "Taux de change en €"
                t_spese.Text = "Total Euro"
            Case Else ' Italiano
                Etichetta14.Text = "Valuta"
                Label11.Text = "Totale Budget"
                Label25.Text = "Budget di periodo"
                Label4.Text = "Revisione"
                Label9.Text = "Tasso di cambio in  €"
                t_spese.Text = "Totale Spese"

        End Select
    End Sub
End Class
