' Shows the movements of one account from the extra-accounting ledger table in a grid, with
' filters and balances. Load reads the account header and fills the currency, project and site
' pickers; it does not fill the grid. Each filter handler then calls Ridimensiona, which builds
' one SQL query from the form state and shared globals (Id_conto, Id_Progetto, C_SedeCompetenza,
' NomeContabilità), puts SElab's optional carry-forward row in front of it, and reloads the grid.
' Ridimensiona ends with Calcola_totali, which runs an aggregate query with the same filters to
' fill the balance boxes. Row actions pass the selected transaction number and site to other forms
' through globals, and flag or delete commands write to the table before reloading.
Option Strict Off
Option Explicit On
Imports System.Data.SqlClient
Partial Friend Class Movimenti_contoExtra
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Period totals filled by Calcola_totali: the sums of euro deposits and withdrawals, and their
	''' difference as the balance.
	''' </summary>
	Dim Saldo_euro,Ricevuto_euro,Pagato_euro As Double
	''' <summary>
	''' Currency filter for both the grid and the totals queries; it is set from DCValute and set
	''' back to 0 on load, by Command7 and by Delete in DCValute.
	''' </summary>
	Dim C_Valuta As Double
	
	Dim StringaCs As String
	Dim StringaExportDataGrid2 As String
	''' <summary>
	''' Receives the full text of the grid query each time Ridimensiona runs.
	''' </summary>
	Dim StringaExportDataGrid1 As String
	
	''' <summary>
	''' Reassigned from cs.CreateCommand on every grid reload and disposed once the reader has been
	''' loaded, so the object created here is replaced before any shown use.
	''' </summary>
	Dim Command As SqlCommand = New SqlCommand()
	
    ''' <summary>
    ''' First visible row and current row index. They are saved before each action that reloads the
    ''' grid, and Ridimensiona restores them so the user keeps their place.
    ''' </summary>
    Dim PosStart1, PosDgv1 As Double
    ''' <summary>
    ''' Sums of DareRendiconto and AvereRendiconto and their difference, filled by Calcola_totali.
    ''' </summary>
    Dim Ricevuto_Rendiconto, Pagato_Rendiconto, Saldo_Rendiconto As Double
    ''' <summary>
    ''' Same sums and difference over the ImportoDepositi and ImportoPrelievi amount columns.
    ''' </summary>
    Dim Saldo_locale, Ricevuto_locale, Pagato_locale As Double
    Dim Id_Conto_Nuovo, Id_Gruppo_Nuovo As Double
    ''' <summary>
    ''' Project id in effect when the form loaded.
    ''' </summary>
    Dim C_progettorendiconto_old As Double
    ''' <summary>
    ''' periodo is the day before DataInizio and is used by the open-ended start filter;
    ''' InizioPeriodo keeps the start date itself.
    ''' </summary>
    Dim InizioPeriodo, periodo, datac As Date
    ''' <summary>
    ''' When True, SElab may put a carry-forward row in front of the grid query; Load sets it True
    ''' and the DataInizio Enter handler sets it from the user's answer.
    ''' </summary>
    Dim Ricalcolo As Boolean

    ''' <summary>
    ''' Reloads the grid only on the first activation after the shared Ripeti flag is raised, and
    ''' clears the flag so later activations do not run the query again. Load does not fill the
    ''' grid, so this is one of the paths that does.
    ''' </summary>
    Private Sub Movimenti_contoExtra_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Activated
		If Ripeti Then
			Ripeti = False
			Ridimensiona()
		End If
	End Sub
	Private Sub Movimenti_contoExtra_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
		
        ' Any layout error is skipped so that a resize never stops the form.
        On Error Resume Next
		
		DataGrid1.Width = Me.Width - 19
		DataGrid1.Height = Me.Height - 30

        Label21.Width = Me.Width
        ' Only X, Y and Width are applied, so the label keeps its own height and spans the top
        ' edge of the form.
        Label21.SetBounds(0, 0, Me.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
	End Sub
    ''' <summary>
    ''' Copies the grid into an Excel worksheet through the clipboard, fixes row heights and column
    ''' widths, removes column A and saves the workbook under the form's name.
    ''' </summary>
    Private Sub EsportaInExcel()
        Dim NomeFileExcel, NomeForm As String

        If DataGrid1 Is Nothing Then Exit Sub


        ' The workbook sits in the temp folder under a fixed name, so every export reuses the same
        ' path.
        NomeFileExcel = NomeFolderTemp + "\ExpForm.xlsx"
        GetExcel(NomeFileExcel)
        MyXl.Application.Visible = True

        FocusSheet("ExpForm")

        ' SelectAll followed by GetClipboardContent puts the grid's visible cells on the
        ' clipboard, and Paste at A1 lays them out cell by cell. Columns hidden in Ridimensiona
        ' are not copied.
        DataGrid1.SelectAll()
        System.Windows.Forms.Clipboard.SetDataObject(DataGrid1.GetClipboardContent())

        xlSheet.Range("A1").Activate()

        ' Paste data in worksheet.
        xlSheet.Paste()

        xlSheet.Cells.Select()
        ' A fixed row height is set first, then AutoFit sizes columns and rows to their content.
        xlSheet.Cells.RowHeight = 14.4
        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()

        ' Cancella Prima Colonna
        xlSheet.Columns("A:A").Select()
        ' xlToLeft shifts the remaining columns left, so the data starts at column A again.
        MyXl.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToLeft)
        NomeForm = Name
        SalvaXls(NomeForm)

    End Sub

    ''' <summary>
    ''' Sets the ledger table, shows the account header and fills the three filter pickers.
    ''' </summary>
    Private Sub Movimenti_contoExtra_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim rs As ADODB.Recordset

        TraduciFormMovimenti_contoExtra()

        ' C_Valuta starts at 0 and the ledger table is set to partitadoppiaextra. Every query in
        ' this form reads the table named here, and the grid's double-click and key commands check
        ' it before acting.
        C_Valuta = 0
        'carica il database
        NomeContabilità = "partitadoppiaextra"

        rs = New ADODB.Recordset
        rs.let_ActiveConnection(S_C_sql)

        ' Reads the conti row for Id_conto to fill the header fields.
        rs.Open("select * from conti where idconto=" & Id_conto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        C_Valuta = 0

        ' The first load asks for the carry-forward row without prompting the user.
        Ricalcolo = True

        ' When no account row exists, the header fields are left as they are.
        If rs.EOF Then

        Else
            On Error Resume Next 'un errore sulla formattazione non deve bloccare tutto 
            Idconto.Text = rs.Fields("idconto").Value
            Descrizione.Text = rs.Fields("nomeconto").Value
            Numero.Text = rs.Fields("numeroconto").Value
            figlio.Text = rs.Fields("ContoReport").Value

            ' Budget shows 0 unless the account's Idmastro is 4, in which case Valore_budget
            ' supplies the value for its project and account.
            S_budget.Text = 0


            If rs.Fields("Idmastro").Value = 4 Then
                S_budget.Text = FormatNumber(Valore_budget(rs.Fields("idprogetto").Value, rs.Fields("idconto").Value), 2)
            End If

        End If
        rs.Close()


        ' The currency picker lists only currencies that occur in this account's rows, limited to
        ' the current project when one is set. GROUP BY returns each currency once.
        sql = " SELECT  " & _
            "P.IdValuta as idValuta ,"
        sql = sql & vbCrLf & " " &
            "valute.Descrizione as descrizione"
        sql = sql & vbCrLf & " FROM  " _
            & NomeContabilità & " as p  left JOIN"
        sql = sql & vbCrLf & " " & _
            "valute ON valute.Id = P.IdValuta"

        sql = sql & vbCrLf & " where P.idconto=" & Id_conto

        If Not IsNt(Id_Progetto) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " idprogettorendiconto = "
            sql = sql & Id_Progetto
        End If
        sql = sql & vbCrLf & " GROUP BY P.IdValuta, "
        sql = sql & vbCrLf & " valute.Descrizione"
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " valute.Descrizione"

        CaricaCB(DCValute, sql, "Descrizione", "IdValuta")

        On Error Resume Next
        ' The inner join keeps only projects that this account's rows reference as
        ' idprogettorendiconto.
        sql = "SELECT id, titolobreve,V.idsede from progetti as V "
        sql = sql & vbCrLf & " inner join " _
            & NomeContabilità & " as P  ON P.Idprogettorendiconto  = V.Id "

        sql = sql & vbCrLf & " where P.idconto=" & Id_conto

        sql = sql & vbCrLf & " group by id, titolobreve,V.idsede "
        sql = sql & vbCrLf & " order by titolobreve "
        CaricaCB(DataCombo1, sql, "titolobreve", "id")

        On Error Resume Next
        ' Site picker. The WHERE on P.idconto keeps only sites that match Idsedecompetenza on this
        ' account's rows, so the left join to P acts as an inner join. The P1 and P2 joins only
        ' repeat rows, which GROUP BY folds back to one per site.
        sql = "SELECT  V.idsede,Città from elencosedi as V "

        sql = sql & vbCrLf & " left join " _
            & NomeContabilità & " as P  ON P.Idsedecompetenza  = V.idsede "

        sql = sql & vbCrLf & " left join " _
            & NomeContabilità & " as P1  ON P1.Idsede  = V.idsede "

        sql = sql & vbCrLf & " left join " _
            & NomeContabilità & " as P2  ON P2.Idsedeamm  = V.idsede "

        sql = sql & vbCrLf & " where P.idconto=" & Id_conto
        sql = sql & vbCrLf & " group by V.idsede,Città "
        sql = sql & vbCrLf & " order by città "

        CaricaCB(DataCombo2, sql, "Città", "IdSede")

        On Error Resume Next
        ' Keeps the starting project id. The site picker is enabled whatever project is set.
        C_progettorendiconto_old = Id_Progetto
        DataCombo2.Enabled = True
    End Sub
	
	''' <summary>
	''' Builds the grid query from the current filters, loads it, formats the columns by position,
	''' restores the saved scroll position and refreshes the totals. Every filter change ends here.
	''' </summary>
	Private Sub Ridimensiona()
        Dim Tabella As DataTable
        Dim Sorgente As BindingSource
        Dim Colonna As DataGridViewColumn
        Dim Cerca As String

        On Error Resume Next
		
		' SElab runs here for its result and its side effects. It may fill an empty DataInizio with
		' F_DataBilancio(), and it clears sql. Its result, empty or a carry-forward SELECT, starts the query text.
		Dim Riporto As String = SElab()
        ' This column list and its order must match SElab's carry-forward SELECT one for one,
        ' because UNION pairs columns by position and the formatting below addresses columns by
        ' index.
        sql = Riporto & " SELECT P.IDTransazione, "
        sql = sql & vbCrLf & " P.DataTransazione, "
        sql = sql & vbCrLf & " P.Datareport, "
        sql = sql & vbCrLf & " cast(P.Spunta as Bit) as Spunta, "
        sql = sql & vbCrLf & " P.NumeroTransazione," & _
            vbCrLf & " P.Description," & _
            vbCrLf & " P.Ref_Nr, "
        sql = sql & vbCrLf & " P.IdValuta, "

        sql = sql & vbCrLf & " V.Descrizione, "
        sql = sql & vbCrLf & " P.ImportoDepositi, "
        sql = sql & vbCrLf & " P.ImportoPrelievi," & _
            vbCrLf & "  P.EuroDepositi," & _
            vbCrLf & "  P.EuroPrelievi, "
        ' Exchange rate for each row: local amounts divided by euro amounts. For example, 150
        ' local over 100 euro gives 1.5. A zero euro sum yields 1 instead of a division by zero.
        sql = sql & vbCrLf & " case when (P.EuroDepositi+P.EuroPrelievi) =0 then 1 else (P.ImportoDepositi+ P.ImportoPrelievi)/ (P.EuroDepositi+P.EuroPrelievi) end as Tasso, "

        sql = sql & vbCrLf & "  P.IsoValuta," & _
                    vbCrLf & "  P.DareRendiconto," & _
                    vbCrLf & "  P.AvereRendiconto," & _
                    vbCrLf & " P.idprogettorendiconto," & _
                    vbCrLf & " PP.titolobreve,  " & _
                    vbCrLf & " P.IdSede, " & _
                    vbCrLf & " E.Città," & _
                    vbCrLf & " P.seziva "

        sql = sql & vbCrLf & ", P.NumeroFatturaAcquisto "
        sql = sql & vbCrLf & ", P.DataFattura "
        sql = sql & vbCrLf & ",  C.Nomesocietà "


        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " " & NomeContabilità & " AS P "
        sql = sql & vbCrLf & " LEFT JOIN Valute AS V ON P.IdValuta = V.Id"
        sql = sql & vbCrLf & " LEFT JOIN Progetti  ON P.idprogettorendiconto = Progetti.ID "
        sql = sql & vbCrLf & " LEFT JOIN ElencoSedi AS E ON P.IdSede = E.IdSede "
        ' The project title shown comes from the row's originating transaction in partitadoppia,
        ' reached through idorigine, not from the row's own project.
        sql = sql & vbCrLf & " LEFT JOIN partitadoppia   ON P.idorigine = partitadoppia.IDtransazione "
        sql = sql & vbCrLf & " LEFT JOIN progetti PP   ON PP.id = partitadoppia.IDprogettorendiconto "
        sql = sql & vbCrLf & " LEFT JOIN Contatti AS C ON P.IdContatto = C.IdContatto"

        sql = sql & vbCrLf & " where "

        ' Check1 drops every row whose transaction, identified by number and site, also has a line
        ' on the closing or opening accounts.
        If Check1.CheckState = 1 Then
            sql = sql & vbCrLf & " (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
            sql = sql & vbCrLf & " " & " WHERE"
            sql = sql & vbCrLf & " (B.numerotransazione = P.numerotransazione"
            sql = sql & vbCrLf & " and B.idsede = P.idsede)"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            sql = sql & vbCrLf & "))) and "
        End If

        ' The account filter is always present, so each optional clause below can start with AND.
        sql = sql & vbCrLf & " P.idconto = " & Id_conto

        ' Check2 picks the date column: DataTransazione when checked, DataReport otherwise. With
        ' both dates the filter is a BETWEEN range. With only an end date it is a strict upper
        ' bound. With only a start date it compares against the day before the start.
        If Not IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then

            If Check2.CheckState = 1 Then
                sql = sql & vbCrLf & "  and  P.DataTransazione between "
            Else
                sql = sql & vbCrLf & " and P.DataReport between "
            End If

            sql = sql & StringaData(CDate(DataInizio.Text))
            sql = sql & vbCrLf & " and "
            sql = sql & StringaData(CDate(DataFine.Text))

        ElseIf Not IsNt(DataFine.Text) Then
            sql = sql & vbCrLf & " and "
            If Check2.CheckState = 1 Then
                sql = sql & vbCrLf & " P.DataTransazione < "
            Else
                sql = sql & vbCrLf & " P.DataReport < "
            End If
            sql = sql & MinoreStringaData(CDate(DataFine.Text))
        ElseIf Not IsNt(DataInizio.Text) Then
            ' DateSerial with day minus 1 rolls back across months and years, so a start on the
            ' 1st of a month compares against the last day of the previous month. The test >
            ' periodo therefore includes the start day itself.
            InizioPeriodo = DateSerial(Year(CDate(DataInizio.Text)), Month(CDate(DataInizio.Text)), Day(CDate(DataInizio.Text)))
            periodo = DateSerial(Year(CDate(DataInizio.Text)), Month(CDate(DataInizio.Text)), Day(CDate(DataInizio.Text)) - 1)
            If Check2.CheckState = 1 Then
                sql = sql & vbCrLf & "  and  P.DataTransazione > "
            Else
                sql = sql & vbCrLf & " and P.DataReport > "
            End If
            sql = sql & StringaData(periodo)
        End If

        If Not IsNt(Id_Progetto) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " P.idprogettorendiconto = "
            sql = sql & Id_Progetto
        End If

        If Not IsNt(C_Valuta) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " p.idValuta = " & C_Valuta
        End If

        ' For project ids above 10000001, the site filter is replaced by the project's site from
        ' Sede_progetto, overriding any site picked in DataCombo2.
        If Not IsNt(Id_Progetto) And Id_Progetto > 10000001 Then
            C_SedeCompetenza = Sede_progetto(Id_Progetto)
        End If

        ' A row passes when either idsedecompetenza or idsedeamm equals the chosen site.
        If Not IsNt(C_SedeCompetenza) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( P.idsedecompetenza = "
            sql = sql & C_SedeCompetenza
            sql = sql & vbCrLf & " or "
            sql = sql & vbCrLf & " P.idsedeamm = "
            sql = sql & C_SedeCompetenza
            sql = sql & vbCrLf & ") "
        End If

        ' The amount search multiplies by 100 on both sides and checks all four amount columns.
        ' For example, 12.5 becomes 1250 and matches a deposit or withdrawal of 12.50 in euro or
        ' in the local amounts.
        If Not IsNt(Europrelievi.Text) Then
            SVal = CDbl(Europrelievi.Text + 0) * 100
            sql = sql & vbCrLf & " and (P.eurodepositi *100 = " & SVal & " or P.europrelievi  *100 = " & SVal
            sql = sql & vbCrLf & "  or P.importodepositi  *100 = " & SVal & " or P.importoprelievi  *100 = " & SVal & ")"
        End If

        If Not IsNt(Text1.Text) Then
            ' Single quotes are doubled so the search text stays inside the SQL string literal. It
            ' matches anywhere in description, Ref_Nr or badge.
            Cerca = Replace(Text1.Text, "'", "''")
            sql = sql & vbCrLf & "  and (P.description like '%" & Cerca & "%' or P.Ref_Nr like '%" & Cerca & "%' or P.badge like '%" & Cerca & "%')"
        End If

        sql = sql & vbCrLf & " ORDER BY "
        ' Rows sort by the date Check2 selects, with the transaction number breaking ties. ORDER BY
        ' on a UNION can only use names from the first SELECT, which SElab's aliases keep valid.
        If Check2.CheckState = 1 Then
            sql = sql & vbCrLf & " dataTransazione, DataReport,NumeroTransazione"
        Else
            sql = sql & vbCrLf & " DataReport, NumeroTransazione"
        End If

        ' Apri_Cs must run before cs.CreateCommand. The reader is fully loaded into the DataTable
        ' before the command is disposed and Cs_close runs.
        Apri_Cs()
        Tabella = New DataTable
        Command = cs.CreateCommand()
        Command.CommandText = sql
        StringaExportDataGrid1 = Command.CommandText
        Tabella.Clear()
        Tabella.Load(Command.ExecuteReader())
        Command.Dispose()
        DataGrid1.InitializeLifetimeService()
        Sorgente = New BindingSource(Tabella, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = Sorgente

        If DataGrid1.DataSource IsNot Nothing Then
            For Each Colonna In DataGrid1.Columns
                ' Each header is wrapped in a DataGridViewAutoFilterColumnHeaderCell built from
                ' the existing header cell, and the cells get a fixed 10.2-pixel font.
                Colonna.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(Colonna.HeaderCell)
                Colonna.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.GraphicsUnit.Pixel)
            Next
        End If

        ' The grid is writable only while the source is bound and the headers are replaced, then
        ' locked again; each column is also set read-only below.
        DataGrid1.RowTemplate.Height = 19
        Cs_close(cs, Command)
        DataGrid1.ReadOnly = True

        On Error Resume Next
        On Error Resume Next
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next

        ' Column indices follow the SELECT list: 0 IDTransazione, 1 DataTransazione, 2 Datareport,
        ' 3 Spunta, 4 NumeroTransazione, 5 Description, 6 Ref_Nr, 7 IdValuta, 8 currency name,
        ' 9–12 local and euro deposits and withdrawals, 13 Tasso, 14 IsoValuta, 15–16
        ' DareRendiconto and AvereRendiconto, 17 project id, 18 project title, 19 IdSede, 20
        ' Città, 21 seziva, 22–24 invoice number, invoice date and company. Adding or moving a
        ' column shifts all of them.
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(0).Visible = False
        ' DataTransazione is shown only when Check2 filters by it; DataReport is always shown.
        If Check2.CheckState = 1 Then
            DataGrid1.Columns(1).Visible = True
            DataGrid1.Columns(1).Width = 100
            DataGrid1.Columns(2).Width = 100
        Else
            DataGrid1.Columns(1).Visible = False
            DataGrid1.Columns(2).Width = 100
        End If
        DataGrid1.Columns(4).Width = 70
        DataGrid1.Columns(5).Width = 300
        DataGrid1.Columns(6).Width = 130
        DataGrid1.Columns(7).Visible = False
        DataGrid1.Columns(8).Width = 70
        DataGrid1.Columns(9).Width = 120
        DataGrid1.Columns(10).Width = 120
        DataGrid1.Columns(11).Width = 120
        DataGrid1.Columns(12).Width = 120
        DataGrid1.Columns(9).HeaderText = "Dare in Valuta"
        DataGrid1.Columns(10).HeaderText = "Avere in Valuta"
        DataGrid1.Columns(11).HeaderText = "Dare in €"
        DataGrid1.Columns(12).HeaderText = "Avere in €"
        ' The name of column 18 depends on which SELECT comes first (titolobreve, or Origine when
        ' SElab adds its row), so the column is addressed by index and given a fixed header.
        DataGrid1.Columns(17).Visible = False
        DataGrid1.Columns(18).Width = 220
        DataGrid1.Columns(18).HeaderText = "Progetto Origine"
        DataGrid1.Columns(3).Width = 70
        DataGrid1.Columns(20).Width = 100
        DataGrid1.Columns(20).HeaderText = "Sede Reg."
        DataGrid1.Columns(19).Visible = False

        ' Amount columns 9–12 and 15–16, and Tasso in column 13, get a two-decimal thousands
        ' format and right alignment.
        For i = 9 To 12
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 100
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        For i = 13 To 13
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 80
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        For i = 15 To 16
            DataGrid1.Columns(i).Visible = True
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 80
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        DataGrid1.Columns(24).Visible = True

        TraduciFormDataGrid_movimenti_contoExtra()

        On Error Resume Next
        ' Restores the selection saved by the last row action. Errors, such as a saved index
        ' beyond the new row count, are skipped.
        DataGrid1.Rows(0).Selected = False
        If Not IsNt(PosDgv1) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If

        ' Totals are recomputed with the same filters on every reload.
        Calcola_totali()
    End Sub

    ''' <summary>
    ''' For accounts where ContoEconomico() is False, builds a carry-forward row followed by UNION;
    ''' otherwise it returns an empty string. The row is dated DataInizio and sums every amount
    ''' column for this account over the span that ends at DataInizio.
    ''' </summary>
    Private Function SElab() As String
        Dim StringaSql As String = ""
        Dim DataRiporto As Date

        sql = ""
        If ContoEconomico() Then
        Else
            If IsNt(DataInizio.Text) Then DataInizio.Text = F_DataBilancio()
            If Ricalcolo Then
                If Not IsNt(DataInizio.Text) Then
                    ' No row is added when DataInizio is the day after F_DataBilancio(), since the
                    ' period then starts right after the balance date. A start left empty and
                    ' filled with F_DataBilancio() itself still gets a row.
                    If CDate(DataInizio.Text) <> DateSerial(Year(F_DataBilancio()), Month(F_DataBilancio()), Day(F_DataBilancio()) + 1) Then
                        ' An aggregate without GROUP BY always returns exactly one row, so the
                        ' carry-forward line appears even when no earlier movements exist, with
                        ' NULL sums.
                        StringaSql &= "SELECT "
                        ' IDTransazione 0 and NumeroTransazione 0 mark this synthetic row. Its
                        ' texts and ids are blank or zero, and its 25 columns line up with the
                        ' main SELECT.
                        StringaSql &= " 0 as IDTransazione, "
                        StringaSql = StringaSql & StringaData(CDate(DataInizio.Text)) & " AS DataTransazione,"
                        StringaSql = StringaSql & StringaData(CDate(DataInizio.Text)) & " AS Datareport, "
                        StringaSql &= " 0 as Spunta, "
                        StringaSql &= " 0 As NumeroTransazione,"
                        StringaSql &= " 'Riporto dal periodo precedente' as Description,"
                        StringaSql &= " ' ' as Ref_Nr,"
                        StringaSql &= " 0 as IdValuta, "
                        StringaSql &= " '' as Descrizione, "
                        StringaSql &= " cast(Sum(P.ImportoDepositi)  AS decimal(18, 2)) AS ImportoDepositi,"
                        StringaSql &= " cast(Sum(P.ImportoPrelievi)  AS decimal(18, 2)) AS importoprelievi,"
                        StringaSql &= " cast(Sum(P.EuroDepositi)  AS decimal(18, 2)) AS eurodepositi,"
                        StringaSql &= " cast(Sum(P.EuroPrelievi)  AS decimal(18, 2)) AS EuroPrelievi,"
                        StringaSql &= " 0 as Tasso,"
                        StringaSql &= " ' ' as IsoValuta,"
                        StringaSql &= " cast(Sum(P.DareRendiconto)  AS decimal(18, 2)) AS DareRendiconto,"
                        StringaSql &= " cast(Sum(P.AvereRendiconto)  AS decimal(18, 2)) AS AvereRendiconto,"
                        StringaSql &= " 0 as idprogettorendiconto,"
                        StringaSql &= "  '' as Origine, "
                        StringaSql &= " 0 as IdSede, "
                        StringaSql &= " '' as Città,"
                        StringaSql &= " 1 as seziva, "
                        StringaSql &= " '' as NumeroFatturaAcquisto,"
                        StringaSql &= " '' as DataFattura,"
                        StringaSql &= " '' as NomeSocietà"
                        StringaSql &= " FROM "
                        StringaSql = StringaSql & " " & NomeContabilità & " AS P "
                        StringaSql &= " where "
                        ' Applies the same exclusion of closing and opening transactions as the
                        ' main query, so the carry-forward agrees with the rows that follow it.
                        If Check1.CheckState = CheckState.Checked Then
                            StringaSql &= " (NOT EXISTS"
                            StringaSql = StringaSql & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                            StringaSql &= "  WHERE"
                            StringaSql &= " (B.NumeroTransazione = P.NumeroTransazione"
                            StringaSql &= " and B.idsede = P.idsede)"
                            StringaSql &= " and ("
                            StringaSql = StringaSql & " b.idconto = " & Id_contoApertura()
                            StringaSql &= " or"
                            StringaSql = StringaSql & " b.idconto = " & Id_contoChiusuraP()
                            StringaSql &= " or"
                            StringaSql = StringaSql & " b.idconto = " & Id_contoChiusuraE()
                            StringaSql &= "))) and "
                        End If
                        StringaSql = StringaSql & " P.idconto = " & Id_conto

                        If Not IsNt(DataInizio.Text) Then
                            If Check2.CheckState = CheckState.Checked Then
                                StringaSql &= " and datatransazione  "
                            Else
                                StringaSql &= " and DataReport  "
                            End If
                            DataRiporto = CDate(DataInizio.Text)

                            ' When the start is after the balance date, the sum runs from the
                            ' balance date to DataInizio; otherwise it runs from 1 January of
                            ' DataInizio's year to DataInizio. MinoreStringaData and
                            ' MaggioreStringaData set how the bounds are compared.
                            If DataRiporto > F_DataBilancio() Then
                                StringaSql &= "  between "
                                StringaSql = StringaSql & MinoreStringaData(F_DataBilancio()) & " and " & MaggioreStringaData(CDate(DataInizio.Text))
                            Else
                                StringaSql &= "  between "
                                StringaSql = StringaSql & StringaData(DateSerial(Year(CDate(DataInizio.Text)), 1, 1)) & " and " & MaggioreStringaData(CDate(DataInizio.Text))
                            End If
                        End If

                        ' Project and site filters apply to the carry-forward only when IsLd holds
                        ' for either name; otherwise the row sums the account across all projects
                        ' and sites.
                        If IsLd("VisualizzaSaldi_Bi") Or IsLd("VisualizzaSaldi_BilancioProgetto") Then
                            If Not IsNt(Id_Progetto) Then
                                StringaSql &= " and "
                                StringaSql &= " idprogettorendiconto = "
                                StringaSql = StringaSql & Id_Progetto
                            End If

                            ' As in the main query, a project id above 10000001 sets the site from
                            ' Sede_progetto. This runs before Ridimensiona's own check, which
                            ' repeats it.
                            If Not IsNt(Id_Progetto) And Id_Progetto > 10000001 Then
                                C_SedeCompetenza = Sede_progetto(Id_Progetto)
                            End If

                            If Not IsNt(C_SedeCompetenza) Then
                                StringaSql &= " and "
                                StringaSql &= " ( idsedecompetenza = "
                                StringaSql = StringaSql & C_SedeCompetenza
                                StringaSql &= " or "
                                StringaSql &= " P.idsedeamm = "
                                StringaSql = StringaSql & C_SedeCompetenza
                                StringaSql &= ") "
                            End If

                        End If

                        ' UNION places this row before the main SELECT, so its aliases name the
                        ' result columns.
                        StringaSql &= " UNION "
                    End If
                End If
            End If
        End If

        Return StringaSql

    End Function
	
	''' <summary>
	''' Sends the selected transaction to Correggi_Contabilità through the shared N_transizione and
	''' Sede_Passaggio, after saving the grid position.
	''' </summary>
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub

        On Error Resume Next
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index

        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        N_transizione = DataGrid1().Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
        Sede_Passaggio = DataGrid1().Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value

        ' A row without a transaction number or site clears both globals and stops, so no stale
        ' values are passed on.
        If IsNt(Sede_Passaggio) Or IsNt(N_transizione) Then
            N_transizione = 0
            Sede_Passaggio = 0
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If

        Close_rrcd()
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        ' Errore is reset before the call and read after it. When it is set, Sm_Conti is loaded
        ' and this form is hidden.
        Errore = False
        ChiamaCorrezioneContabilità.Correggi_Contabilità()
        Me.Cursor = System.Windows.Forms.Cursors.Default
        If Errore Then

            LoadForm("Sm_Conti", True)
            Me.Hide()
            Me.Cursor = System.Windows.Forms.Cursors.Default

            Exit Sub
        End If

    End Sub
	
	
	''' <summary>
	''' Clears the shared account id before closing; FormClosed then calls Back_Form.
	''' </summary>
	Private Sub Command18_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command18.Click
		Id_conto = 0
        Me.Close()
		
	End Sub
	
	
	''' <summary>
	''' After confirmation, clears the project, site, currency and amount filters and reloads. The
	''' dates, the text search and both check boxes stay as they are.
	''' </summary>
	Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click
        If MsgBox(S_RemoveFilter, vbQuestion + vbYesNo) = MsgBoxResult.Yes Then
            Id_Progetto = 0
            C_SedeCompetenza = 0
            C_Valuta = 0
            Europrelievi.Text = ""
            Ridimensiona()
        End If

    End Sub
	
	Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click
        EsportaInExcel()
    End Sub

    ''' <summary>
    ''' Sets the project filter. For ids above 10000001 the site follows the project and its city is
    ''' shown in DataCombo2; otherwise the site picker is enabled and focused for a manual choice.
    ''' </summary>
    Private Sub DataCombo1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DataCombo1.SelectionChangeCommitted
        If DataCombo1.SelectedValue Is Nothing Then Exit Sub

        Id_Progetto = DataCombo1.SelectedValue
        DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)

        If Id_Progetto > 10000001 Then
            If Id_Progetto > 10000001 Then
                C_SedeCompetenza = Sede_progetto(Id_Progetto)
            End If

            DataCombo2.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
        Else
            DataCombo2.Enabled = True
            DataCombo2.Focus()
            DataCombo2.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
        End If

        Ridimensiona()
    End Sub


    ''' <summary>
    ''' Enter repeats the project-to-site step using the Id_Progetto already set, then reloads.
    ''' Other keys pass through unchanged.
    ''' </summary>
    Private Sub DataCombo1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            If Id_Progetto > 10000001 Then
                C_SedeCompetenza = Sede_progetto(Id_Progetto)
                DataCombo2.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
            Else
                On Error Resume Next

            End If

            Ridimensiona()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub

    ''' <summary>
    ''' Sets the site filter and reloads. For projects above 10000001, Ridimensiona replaces it with
    ''' the project's site.
    ''' </summary>
    Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DataCombo2.SelectionChangeCommitted

        If DataCombo2.SelectedValue Is Nothing Then Exit Sub
        C_SedeCompetenza = DataCombo2.SelectedValue
        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
        Ridimensiona()
    End Sub

    Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter
        With DataCombo2
            DataCombo2.Select(0, Len(DataCombo2.Text))
        End With
    End Sub
    ''' <summary>
    ''' Enter or Tab reloads with the current site filter.
    ''' </summary>
    Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress
        If Asc(eventArgs.KeyChar) = 13 Or Asc(eventArgs.KeyChar) = 9 Then
            Ridimensiona()
        End If
    End Sub
    ''' <summary>
    ''' Delete without Shift clears the site filter but does not reload; the filter drops out at the
    ''' next reload.
    ''' </summary>
    Private Sub DataCombo2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo2.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
            C_SedeCompetenza = 0
        End If
    End Sub

    Private Sub DataFine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataFine.Enter
        With DataFine
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Enter with an empty end date reloads straight away.
    ''' </summary>
    Private Sub Datafine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataFine.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim ok As Boolean
        Dim s As String
        If KeyAscii = 13 Then

            If IsNt(DataFine.Text) Then
            Else
                s = DataFine.Text
                ' Formatta_data rewrites s in place and reports success in ok. The list reloads
                ' only when the date was accepted.
                Formatta_data(s, ok)
                If ok = False Then
                    Exit Sub
                Else
                    DataFine.Text = s
                    s = DateSerial(Year(DataFine.Text), Month(DataFine.Text), Day(DataFine.Text) + 1)
                End If
            End If
            Ridimensiona()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub

    ''' <summary>
    ''' Runs one aggregate query with the grid's filters, but without the carry-forward row, and
    ''' shows received minus paid for the euro, DareRendiconto/AvereRendiconto and local amount
    ''' pairs. It reads C_SedeCompetenza as Ridimensiona left it.
    ''' </summary>
    Private Sub Calcola_totali()
        Dim Cerca As String

        On Error Resume Next

        ' The boxes show zero first, so a failed query leaves zero balances.
        S_Rendiconto.Text = FormatNumber(0, 2)

        s_euro.Text = FormatNumber(0, 2)
        s_locale.Text = FormatNumber(0, 2)

        sql = " SELECT "
        sql = sql & vbCrLf & "  Sum(P.ImportoDepositi)  AS ImportoDepositi,"
        sql = sql & vbCrLf & "  Sum(P.ImportoPrelievi)  AS importoprelievi,"
        sql = sql & vbCrLf & "  Sum(P.EuroDepositi)  AS eurodepositi,"
        sql = sql & vbCrLf & "  Sum(P.EuroPrelievi)  AS EuroPrelievi,"

        sql = sql & vbCrLf & "  Sum(P.DareRendiconto)  AS DareRendiconto,"
        sql = sql & vbCrLf & "  Sum(P.AvereRendiconto)  AS AvereRendiconto"
        sql = sql & vbCrLf & " from " & NomeContabilità & " as P"
        sql = sql & vbCrLf & " where "
        If Check1.CheckState = 1 Then
            sql = sql & vbCrLf & " (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " (B.numerotransazione = P.numerotransazione"
            sql = sql & vbCrLf & " and B.idsede = P.idsede)"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            sql = sql & vbCrLf & "))) and "
        End If
        sql = sql & vbCrLf & " P.idconto = " & Id_conto

        If Not IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then

            If Check2.CheckState = 1 Then
                sql = sql & vbCrLf & "  and  P.DataTransazione between "
            Else
                sql = sql & vbCrLf & " and P.DataReport between "
            End If

            sql = sql & StringaData(CDate(DataInizio.Text))
            sql = sql & vbCrLf & " and "
            sql = sql & StringaData(CDate(DataFine.Text))

        ElseIf Not IsNt(DataFine.Text) Then
            sql = sql & vbCrLf & " and "
            If Check2.CheckState = 1 Then
                sql = sql & vbCrLf & " P.DataTransazione < "
            Else
                sql = sql & vbCrLf & " P.DataReport < "
            End If
            sql = sql & MinoreStringaData(CDate(DataFine.Text))
        ElseIf Not IsNt(DataInizio.Text) Then
            InizioPeriodo = DateSerial(Year(CDate(DataInizio.Text)), Month(CDate(DataInizio.Text)), Day(CDate(DataInizio.Text)))
            periodo = DateSerial(Year(CDate(DataInizio.Text)), Month(CDate(DataInizio.Text)), Day(CDate(DataInizio.Text)) - 1)
            If Check2.CheckState = 1 Then
                sql = sql & vbCrLf & "  and  P.DataTransazione > "
            Else
                sql = sql & vbCrLf & " and P.DataReport > "
            End If
            sql = sql & StringaData(periodo)
        End If

        If Not IsNt(Id_Progetto) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " P.idprogettorendiconto = "
            sql = sql & Id_Progetto
        End If

        If Not IsNt(C_Valuta) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " p.idValuta = " & C_Valuta
        End If


        If Not IsNt(C_SedeCompetenza) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( P.idsedecompetenza = "
            sql = sql & C_SedeCompetenza
            sql = sql & vbCrLf & " or "
            sql = sql & vbCrLf & " P.idsedeamm = "
            sql = sql & C_SedeCompetenza
            sql = sql & vbCrLf & ") "
        End If

        If Not IsNt(Europrelievi.Text) Then
            SVal = CDbl(Europrelievi.Text + 0) * 100
            sql = sql & vbCrLf & " and (P.eurodepositi *100 = " & SVal & " or P.europrelievi  *100 = " & SVal
            sql = sql & vbCrLf & "  or P.importodepositi  *100 = " & SVal & " or P.importoprelievi  *100 = " & SVal & ")"
        End If

        If Not IsNt(Text1.Text) Then
            Cerca = Replace(Text1.Text, "'", "''")
            sql = sql & vbCrLf & "  and (P.description like '%" & Cerca & "%' or P.Ref_Nr like '%" & Cerca & "%' or P.badge like '%" & Cerca & "%')"
        End If

        ' idconto is fixed by the WHERE, so grouping gives at most one row. When no rows match,
        ' EOF holds and every balance stays 0.
        sql = sql & vbCrLf & " group by P.idconto "

        With rrcd0
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            Ricevuto_euro = 0
            Pagato_euro = 0

            Ricevuto_Rendiconto = 0
            Pagato_Rendiconto = 0

            Ricevuto_locale = 0
            Pagato_locale = 0

            Saldo_euro = 0
            Saldo_locale = 0
            Saldo_Rendiconto = 0

            If Not .EOF Then


                ' NULL sums are skipped, so each total stays 0 instead of failing the addition.
                If Not IsNt(.Fields("eurodepositi").Value) Then
                    Ricevuto_euro = Ricevuto_euro + .Fields("eurodepositi").Value
                End If
                If Not IsNt(.Fields("europrelievi").Value) Then
                    Pagato_euro = Pagato_euro + .Fields("europrelievi").Value
                End If

                If Not IsNt(.Fields("Darerendiconto").Value) Then
                    Ricevuto_Rendiconto = Ricevuto_Rendiconto + .Fields("Darerendiconto").Value
                End If
                If Not IsNt(.Fields("AvereRendiconto").Value) Then
                    Pagato_Rendiconto = Pagato_Rendiconto + .Fields("AvereRendiconto").Value
                End If

                If Not IsNt(.Fields("importodepositi").Value) Then
                    Ricevuto_locale = Ricevuto_locale + .Fields("importodepositi").Value
                End If
                If Not IsNt(.Fields("importoprelievi").Value) Then
                    Pagato_locale = Pagato_locale + .Fields("importoprelievi").Value
                End If
            End If

            .Close()
        End With

        ' Balance is received minus paid; for example, 500 deposited and 200 withdrawn give 300.
        Saldo_euro = Ricevuto_euro - Pagato_euro
        Saldo_Rendiconto = Ricevuto_Rendiconto - Pagato_Rendiconto
        Saldo_locale = Ricevuto_locale - Pagato_locale

        s_euro.Text = FormatNumber(Saldo_euro, 2)
        S_Rendiconto.Text = FormatNumber(Saldo_Rendiconto, 2)
        s_locale.Text = FormatNumber(Saldo_locale, 2)

    End Sub
    ''' <summary>
    ''' Opens the selected transaction in M_Partitadoppia_Extra through N_transizione and
    ''' Sede_Passaggio and hides this form. It acts only on the partitadoppiaextra table and only on
    ''' rows that have a transaction number.
    ''' </summary>
    Private Sub DataGrid1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick

        If LCase(NomeContabilità) <> "partitadoppiaextra" Then
            MsgBox(S_WarnNonCorrTempPD())

            Exit Sub
        End If
        On Error Resume Next
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub

        On Error Resume Next
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index

        If Not IsNt(DataGrid1.Rows.Count) Then

            If IsNt(DataGrid1().Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value) Then Exit Sub

            N_transizione = DataGrid1().Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
            Sede_Passaggio = DataGrid1().Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value

            LoadForm("M_Partitadoppia_Extra", True)
            Me.Hide()
            Exit Sub
        End If

    End Sub
	
	''' <summary>
	''' Grid keyboard commands. The position is saved first so the reloads below keep the user's
	''' place. F12 resets the row height, F3 or Ctrl+[ shows the key help, and the remaining Ctrl
	''' keys act on the current row or on every row in the grid.
	''' </summary>
	Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
		
		On Error Resume Next
		If DataGrid1 Is Nothing Then Exit Sub
		

		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = DataGrid1.CurrentRow.Index

		If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
			DataGrid1.RowTemplate.Height = 19 '19 is for my regular row height it fit in my form
            Exit Sub
        End If

        If LCase(NomeContabilità) <> "partitadoppiaextra" Then
            Exit Sub
        End If
        On Error Resume Next
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub

        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index

        If IsNt(eventArgs.KeyCode) Then Exit Sub

        ' And binds tighter than Or, so F3 alone shows the help while [ needs Ctrl.
        If eventArgs.Control And eventArgs.KeyCode = Keys.OemOpenBrackets Or eventArgs.KeyCode = Keys.F3 Then

            MsgBox(S_InfoCtrlA_Checked() & vbCrLf &
                   S_InfoCtrlB_UnChecked() & vbCrLf &
                   S_InfoCtrlE_All() & vbCrLf & vbCrLf &
                   S_InfoCtrlF_Project() & vbCrLf & vbCrLf &
                   S_InfoCtrlD_Delete() & vbCrLf &
                   S_InfoCtrlR_RemFilters() & vbCrLf &
                   S_InfoCtrlZ_FlagtAll() & vbCrLf &
                   S_InfoCtrlX_UnFlagAll())

            Exit Sub
        End If


        If Not eventArgs.Control Then
            Exit Sub
        End If

        ' The Ctrl commands below need a current row whose transaction number is present and not
        ' negative.
        If IsNt(DataGrid1().Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value) Then Exit Sub
        If DataGrid1().Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value < 0 Then Exit Sub

        ' Ctrl+P prints the cover through StampeBilanci1_14, using the row's transaction and site.
        If eventArgs.Control And eventArgs.KeyCode = Keys.P Then
            N_transizione = DataGrid1().Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
            Sede_Passaggio = DataGrid1().Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value
            StampeBilanci1_14.StampaCover()
            Exit Sub

        End If

        ' Ctrl+F reloads only when a project filter is set.
        If eventArgs.Control And eventArgs.KeyCode = Keys.F Then

            If Not IsNt(Id_Progetto) Then
                Ridimensiona()
            End If

            Exit Sub
        End If


        ' Ctrl+A sets the shared Spuntati to 1, and Ctrl+B and Ctrl+E set it to 0; each then
        ' reloads.
        If eventArgs.Control And eventArgs.KeyCode = Keys.A Then
            Spuntati = 1
            Ridimensiona()
            Exit Sub

        End If
        If eventArgs.Control And eventArgs.KeyCode = Keys.B Then
            Spuntati = 0
            Ridimensiona()
            Exit Sub

        End If

        If eventArgs.Control And eventArgs.KeyCode = Keys.E Then
            Spuntati = 0
            Ridimensiona()
            Exit Sub

        End If

        ' Ctrl+D needs AB_Cancella and a confirmation. It deletes every partitadoppiaextra row
        ' with the current row's transaction number, site and project, so all lines of that
        ' transaction go, not only the selected one.
        If eventArgs.Control And eventArgs.KeyCode = Keys.D Then
            If AB_Cancella = False Then
                MsgBox(S_NonAutorizzato)
                Exit Sub
            End If

            If IsNt(DataGrid1.Rows.Count) Then Exit Sub
            If MsgBox(S_Delete, vbQuestion + vbYesNo) = vbNo Then
                Close_rrcd()
                Exit Sub
            End If
            sql = "delete from partitadoppiaextra"
            sql = sql & vbCrLf & " where numerotransazione = " & DataGrid1().Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
            sql = sql & vbCrLf & " and idsede = " & DataGrid1().Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value
            sql = sql & vbCrLf & " and idprogettorendiconto = " & DataGrid1().Rows(DataGrid1.CurrentRow.Index).Cells("idprogettorendiconto").Value
            EseguiSqlComm(sql)
            Ridimensiona()

        End If

        ' Ctrl+Z flags every row shown in the grid, with one UPDATE per row by idtransazione. Rows
        ' removed by the filters are left untouched, and failed updates are skipped.
        If eventArgs.Control And eventArgs.KeyCode = Keys.Z Then
            If IsNt(DataGrid1.Rows.Count) Then Exit Sub
            If MsgBox(S_Ask_FlagAll(), vbQuestion + vbYesNo) = vbNo Then Exit Sub
            On Error Resume Next
            C_rig = 0
            Do Until C_rig = DataGrid1.Rows.Count
                sql = "update partitadoppiaextra set Spunta=1 where  idtransazione=" & DataGrid1().Rows(C_rig).Cells("idtransazione").Value
                EseguiSqlComm(sql)
                C_rig = C_rig + 1
            Loop


            Ridimensiona()

        End If

        ' Ctrl+X clears the flag on every shown row in the same way.
        If eventArgs.Control And eventArgs.KeyCode = Keys.X Then
            If IsNt(DataGrid1.Rows.Count) Then Exit Sub
            If MsgBox(S_Ask_UnFlagtAll(), vbQuestion + vbYesNo) = vbNo Then Exit Sub
            On Error Resume Next
            C_rig = 0
            Do Until C_rig = DataGrid1.Rows.Count
                sql = "update partitadoppiaextra set spunta=0 where  idtransazione=" & DataGrid1().Rows(C_rig).Cells("idtransazione").Value
                EseguiSqlComm(sql)
                C_rig = C_rig + 1
            Loop


            Ridimensiona()

        End If

	End Sub
	
	''' <summary>
	''' A click in the Spunta column writes the new flag to the database at once and reloads. Clicks
	''' on headers or other columns do nothing.
	''' </summary>
	Private Sub DataGrid1_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGrid1.CellMouseClick
        On Error Resume Next
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        If e.RowIndex < 0 Then Exit Sub

        Select Case DataGrid1.Columns(e.ColumnIndex).Name
            Case "Spunta"
                Dim Spunta As Integer

                ' ControllaCheckCell supplies the new flag value for the clicked column.
                Spunta = ControllaCheckCell(DataGrid1, e.ColumnIndex)

                PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
                PosDgv1 = DataGrid1.CurrentRow.Index

                sql = "update partitadoppiaextra set Spunta=" & Spunta
                sql = sql & vbCrLf & " where " & " idtransazione=" & DataGrid1().Rows(DataGrid1.CurrentRow.Index).Cells("idtransazione").Value
                EseguiSqlComm(sql)
                On Error Resume Next
                Ridimensiona()
        End Select
    End Sub
	
	Private Sub DataInizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataInizio.Enter
		With DataInizio
			.Select(0, Len(.Text))
		End With
	End Sub
	
	''' <summary>
	''' Enter with an empty start date reloads, and SElab may then fill the date. A valid date is
	''' written back, the user chooses whether to include the carry-forward row, and focus moves to
	''' DataFine without a reload.
	''' </summary>
	Private Sub DataInizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataInizio.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		Dim ok As Boolean
		If KeyAscii = 13 Then
			If IsNt(DataInizio.Text) Then

                Ridimensiona()

            Else
                Val_Data = DataInizio.Text
                Formatta_data(Val_Data, ok)
				If ok Then
                    DataInizio.Text = Val_Data

                    ' Ricalcolo is True only after a Yes answer, and it stays that way for later
                    ' reloads until a start date is entered again.
                    Ricalcolo = False
                    If MsgBox(S_AskPrevBalances, vbQuestion + vbYesNo) = vbYes Then
                        Ricalcolo = True
                    End If
                    DataFine.Focus()

                End If
            End If
        End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then eventArgs.Handled = True
	End Sub

    ''' <summary>
    ''' Sets the currency filter from the picker's value and reloads.
    ''' </summary>
    Private Sub DCValute_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DCValute.SelectionChangeCommitted


        If DCValute.SelectedValue Is Nothing Then Exit Sub
        C_Valuta = DCValute.SelectedValue

        DCValute.Text = DCValute.GetItemText(DCValute.SelectedItem)
        Ridimensiona()
    End Sub


    Private Sub DCValute_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCValute.Enter
        With DCValute
            DCValute.Select(0, Len(DCValute.Text))
        End With
    End Sub

    Private Sub DCValute_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DCValute.KeyPress
        If Asc(eventArgs.KeyChar) = 13 Then
            Ridimensiona()
        End If
    End Sub

    ''' <summary>
    ''' Delete without Shift clears the currency filter and reloads at once, whereas the site picker
    ''' waits for the next reload.
    ''' </summary>
    Private Sub DCValute_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCValute.KeyUp
        If eventArgs.Shift = False And eventArgs.KeyCode = Keys.Delete Then
            C_Valuta = 0
            Ridimensiona()
        End If
    End Sub


    ''' <summary>
    ''' Enter normalises the amount to two decimals after ControllaVirgola. Non-numeric text becomes
    ''' zero, so the CDbl in Ridimensiona always gets a number.
    ''' </summary>
    Private Sub Europrelievi_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Europrelievi.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim ss As String
        If KeyAscii = 13 Then
            If IsNumeric(Europrelievi.Text) Then
                ss = Europrelievi.Text
                ControllaVirgola(ss)
                Europrelievi.Text = FormatNumber(ss, 2)
            Else
                Europrelievi.Text = FormatNumber(0, 2)
            End If
            Ridimensiona()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub


	''' <summary>
	''' Back_Form runs when the form closes; any error from it is skipped.
	''' </summary>
	Private Sub Movimenti_contoExtra_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		On Error Resume Next
		Back_Form()
		
	End Sub
	
	Private Sub Text1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text1.Enter
		With Text1
			.Select(0, Len(.Text))
		End With
	End Sub
	
	''' <summary>
	''' Enter applies the text search.
	''' </summary>
	Private Sub Text1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			Ridimensiona()
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then eventArgs.Handled = True
	End Sub

    ''' <summary>
    ''' Either check box reloads at once. Check1 changes the closing-transaction exclusion in both
    ''' queries, and Check2 changes the date column and the sort order.
    ''' </summary>
    Private Sub Check1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Check1.Click
        Ridimensiona()
    End Sub
    Private Sub Check2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Check2.Click
        Ridimensiona()
    End Sub


    ''' <summary>
    ''' Sets the label texts for the client language. Codes other than EN, ES, PO and FR get the
    ''' Italian texts, and errors from missing labels are skipped.
    ''' </summary>
    Private Sub TraduciFormMovimenti_contoExtra()
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"


                Label1.Text = "Find Amount"
                Label11.Text = "String"
                Label15.Text = "Project"
                Label2.Text = "Name"
                Label21.Text = "Account transactions - Cash flow Extra-Accounting"
                Label22.Text = "Branch"
                Label3.Text = "Currency"
                Label4.Text = "Account"
                Label5.Text = "Balances"
                Label6.Text = "Date"
                Label7.Text = "Use Summary Date"
                Label8.Text = "Budget"
                Label9.Text = "Exclude Closures"
            Case "ES"


                Label1.Text = "Buscar Monto"
                Label11.Text = "Cadena"
                Label15.Text = "Proyecto"
                Label2.Text = "Nombre"
                Label21.Text = "Transacciones de la Cuenta - El flujo de caja extra-Contabilidad"
                Label22.Text = "Rama"
                Label3.Text = "Moneda"
                Label4.Text = "Cuenta"
                Label5.Text = "Saldos"
                Label6.Text = "Fecha"
                Label7.Text = "Use Fecha Balance"
                Label8.Text = "Presupuesto"
                Label9.Text = "Excluir Cierres"
            Case "PO"


                Label1.Text = "Pesquisa Montante"
                Label11.Text = "Corda"
                Label15.Text = "Projeto"
                Label2.Text = "Nome"
                Label21.Text = "Transações de contas - O fluxo de caixa Extra-Contabilidade"
                Label22.Text = "Filial"
                Label3.Text = "Moeda"
                Label4.Text = "Conta"
                Label5.Text = "Saldos"
                Label6.Text = "Data"
                Label7.Text = "Selecione com Data Balanço"
                Label8.Text = "Orçamento"
                Label9.Text = "Excluir Escrituras fechamento"
            Case "FR"


                Label1.Text = "Recherche Montant"
                Label11.Text = "Chaîne"
                Label15.Text = "Projet"
                Label2.Text = "Nom"
                Label21.Text = "Transactions du compte - Flux de trésorerie extra-comptable"
                Label22.Text = "Branche"
                Label3.Text = "Devise"
                Label4.Text = "Compte"
                Label5.Text = "Soldes"
                Label6.Text = "Date"
                Label7.Text = "Sélectionnez avec date Bilan"
                Label8.Text = "Budget"
                Label9.Text = "Exclure fermeture Écritures"
            Case Else

                Label1.Text = "Cerca Importo"
                Label11.Text = "Stringa"
                Label15.Text = "Progetto"
                Label2.Text = "Nome"
                Label21.Text = "Movimenti del conto - Rendiconto Extra-Contabile"
                Label22.Text = "Sede"
                Label3.Text = "Valuta"
                Label4.Text = "Conto"
                Label5.Text = "Saldi"
                Label6.Text = "Data"
                Label7.Text = "Seleziona con Data Bilancio"
                Label8.Text = "Budget"
                Label9.Text = "Escludi Scritture di chiusura"

        End Select

    End Sub
End Class
