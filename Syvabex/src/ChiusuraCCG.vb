' Builds a per-workstation scratch table of open balances from partitadoppia and lets the user
' tick rows to be closed with giro entries. Load creates the table. ButtonCCG runs
' CaricaChiusureCCG, which fills the table for the chosen project and/or seat and date range, sets
' a monthly report rate and a converted euro amount, then RidimensionaCCG binds it to the grid.
' Grid clicks and the Ctrl+X / Ctrl+Z keys rewrite the Spunta flag row by row and refresh the
' totals through CalcolaTotaliCCG. Button3CCG validates the header fields and calls ChiudiGConti
' for each ticked row, then reloads. All of these share NomeTabellaCCG, the selection ids
' C_Progetto, C_Sede and C_ContoCCG, and the module-level sql string and recordsets, so Load must
' run before any other handler.
Imports System.Data.SqlClient
Friend Class ChiusuraCCG
	Inherits System.Windows.Forms.Form

	' segnala se chiudere con data valida o no
	Dim valida As Boolean
	Dim NomeTabellaCCG As String ' variabile uguale al nome della tabella in cui eseguo l'inserimento dati per la coerenza di conto e progetto
	Dim StringaDonCCG As String
	''' <summary>
	''' Grid index of the current row, saved before each rebind so RidimensionaCCG can select the
	''' same row again; a column-header click sets it to 0.
	''' </summary>
	Dim PosDgvCCG1 As Integer
	''' <summary>
	''' Index of the first visible grid row, saved together with PosDgvCCG1 so the rebound grid
	''' scrolls back to where the user was.
	''' </summary>
	Dim PosStartCCG1 As Integer
	''' <summary>
	''' IdTransazione of the scratch row whose Spunta is being rewritten; the grid reads it from the
	''' hidden column 0.
	''' </summary>
	Dim N_rigaCCG As Integer
	Dim CommandCCG As New SqlCommand
	Dim N_TransCCG1 As Double
	Dim N_TransCCG2 As Double
	''' <summary>
	''' SaldoEuroConv of the ticked row now being posted; ChiudiGConti receives it as the euro
	''' amount.
	''' </summary>
	Dim EuroCCG As Double
	''' <summary>
	''' SaldoValuta of the ticked row now being posted; ChiudiGConti receives it as the currency
	''' amount.
	''' </summary>
	Dim importoCCG As Double
	''' <summary>
	''' Keeps the text of the last query bound to the grid.
	''' </summary>
	Dim StringaExportDataGridCCG As String
    Dim P_CCG As Double ' calcolo per visualizzare la barra di progressione
    ''' <summary>
    ''' Running value for ProgressBar1, advanced by P_CCG for each posted row.
    ''' </summary>
    Dim PP_CCG As Double
    ''' <summary>
    ''' Row counter for the tick-all and untick-all loops in the grid KeyUp handler.
    ''' </summary>
    Dim C_rigCCG As Integer
    ''' <summary>
    ''' Counter-account id picked in DCBLineCCG and passed to ChiudiGConti for every posted row;
    ''' Button3CCG refuses to post while IsNt reports it as empty.
    ''' </summary>
    Dim C_ContoCCG As Double
    Dim Risposta As Boolean
    ''' <summary>
    ''' Selected project id. When set, CaricaChiusureCCG keeps only rows with this
    ''' idprogettorendiconto and CaricaDcSedi lists only seats that hold entries for it.
    ''' </summary>
    Dim C_Progetto As Double
    ''' <summary>
    ''' IdTransazione of the row being edited; CellBeginEdit and CellEnter set it, and CellEndEdit
    ''' writes the new value into that scratch row.
    ''' </summary>
    Dim C_RigaCCG As Double
    Dim iii As Double
    ''' <summary>
    ''' Selected seat id. When set, CaricaChiusureCCG filters on idsedecompetenza; ButtonCCG and
    ''' Button3CCG need this or C_Progetto to be set.
    ''' </summary>
    Dim C_Sede As Double
    ''' <summary>
    ''' Cell value captured when a cell is entered or editing starts.
    ''' </summary>
    Dim SalvaValore As String
    ''' <summary>
    ''' Passed to ChiudiGConti on every posting together with Fine.
    ''' </summary>
    Dim Inizio As Integer
    Dim Fine As Integer
    ''' <summary>
    ''' Passed to ChiudiGConti for each posted row and then shown in Nr_RecordTCCG; Button3CCG
    ''' resets it to 0 before the posting loop.
    ''' </summary>
    Dim nr_recordCCG As Double
    Dim y As Integer
    ''' <summary>
    ''' Report rate looked up for the current foreign-currency row in CaricaChiusureCCG; it falls
    ''' back to 1 when the lookup gives nothing.
    ''' </summary>
    Dim C_tassoOr As Double
    Dim x As Integer
    Private WithEvents ShowAllLabel As ToolStripStatusLabel = New ToolStripStatusLabel("Show &All")

    ''' <summary>
    ''' Resets the selections, fills the account and project combos, translates the labels, fills
    ''' the seat combo and recreates the scratch table. CaricaChiusureCCG and the grid handlers
    ''' depend on that table.
    ''' </summary>
    Private Sub ChiusuraCCG_Load(eventSender As System.Object, eventArgs As System.EventArgs) Handles MyBase.Load
        C_Progetto = 0
        nr_recordCCG = 0
        C_ContoCCG = 0
        C_Sede = 0
        ' carica tutti i conti da trattare
        DataI.Text = Id_DataEsercizio
        ' Counter-account list: accounts with idmastro 1 or 4 and IdProgetto 10000001. The LIKE
        ' patterns drop codes whose ContoReport ends in a dot followed only by zeros, so "3.00" is
        ' left out and "3.01" is kept.
        sql = "SELECT     P.IdConto, P.ContoReport + ' ' + P.NomeConto AS nomeconto"
        sql = sql & vbCrLf & " FROM        conti AS P "
        sql = sql & vbCrLf & " where (idmastro =1  OR idmastro  =4)"
        sql = sql & vbCrLf & " and (IdProgetto = 10000001)"
        sql = sql & vbCrLf & " and NOT (ContoReport like '%.0'"
        sql = sql & vbCrLf & "  OR ContoReport like '%.00'"
        sql = sql & vbCrLf & "  OR ContoReport like '%.000'"
        sql = sql & vbCrLf & "  OR ContoReport like '%.0000')"
        sql = sql & vbCrLf & " order by  P.ContoReport + ' ' + P.NomeConto"

        CaricaCB(DCBLineCCG, sql, "nomeconto", "IdConto")

        CaricaCB(DcProgettoL, "SELECT ID, titolobreve From progetti ORDER BY Titolobreve", "TitoloBreve", "id")
        ' From here on, runtime errors are skipped. The drop below fails when the table does not
        ' yet exist, for example on the first run on a machine, and that failure must not stop the
        ' load.
        On Error Resume Next
        On Error Resume Next

        Call TraduciFormChiusuraCCG()
        CaricaDcSedi()
        ' Crea nome Tabella
        NomeTabellaCCG = "ChiusuraOng" & NomePc
        ' Dropping first lets the CREATE below always rebuild the table with the current schema
        ' and an empty identity.
        cn.Execute("drop table " & NomeTabellaCCG)

        ' IdTransazione is the row key that every grid handler uses. Spunta defaults to 0, so
        ' inserted rows start unticked. SaldoDare and SaldoAvere are inserted as 0 by
        ' CaricaChiusureCCG.
        sql = "CREATE TABLE [" & NomeTabellaCCG & "] ("
        sql = sql & vbCrLf & "  [IdTransazione] [int] IDENTITY (1,1) NOT NULL "
        sql = sql & vbCrLf & " ,  [idgruppo] [int] NULL "
        sql = sql & vbCrLf & " ,  [IDConto] [int] NULL "
        sql = sql & vbCrLf & " ,  [IDContatto] [int] NULL "
        sql = sql & vbCrLf & " ,  [IdValuta] [int] NULL "
        sql = sql & vbCrLf & " ,  [SaldoValuta] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [SaldoEuro] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [SaldoEuroConv] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [SaldoDare] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [SaldoAvere] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [TassoReport] [Decimal] (18,6)  NULL "
		sql = sql & vbCrLf & " ,  [IdProgetto] [int] NULL "
		sql = sql & vbCrLf & " ,  [Spunta] [Bit] not NULL default '0' "
        sql = sql & vbCrLf & " ,  [idprogettorendiconto] [int] NULL "
        sql = sql & vbCrLf & " ,  [IdSedeAmm] [int] NULL"
        sql = sql & vbCrLf & " ,  [IdSedeCompetenza] [int] NULL"
        sql = sql & vbCrLf & " ,  [Badge] nvarchar(20) NULL"
        sql = sql & vbCrLf & ") "
        EseguiSqlComm(sql)
    End Sub

    Private Sub ChiusuraCCG_Resize(eventSender As System.Object, eventArgs As System.EventArgs) Handles MyBase.Resize
        ' Layout errors are skipped, so resizing to a very small form does not raise.
        On Error Resume Next
        DataGridCCG.Width = Me.Width - 29
        DataGridCCG.Height = Me.Height - DataGridCCG.Top - 45

        Label21.Width = Me.Width
        Label21.SetBounds((0), 0, Me.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
    End Sub

    Private Sub ChiusuraCCG_FormClosed(eventSender As System.Object, eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        TreatForms.Back_Form()
    End Sub

    ''' <summary>
    ''' Returns the currency balance (deposits minus withdrawals) in partitadoppia for the key of
    ''' the row rrcd1 is positioned on: account, currency, group, both seats, and badge and contact
    ''' when present. It counts only entries with idprogettorendiconto 10000001 dated before Data.
    ''' It returns 0 when Data is empty or nothing matches. rrcd1 must already be open on a
    ''' scratch-table row.
    ''' </summary>
    Private Function F_SaldoDareCCG() As Double

        F_SaldoDareCCG = 0 ' imposta default

        ' Without a date there is no upper bound, so the default 0 is returned without querying.
        If IsNt(Data.Text) Then GoTo Esci_SalCCG

        sql = "Select sum(importodepositi-importoprelievi) as Valore from partitadoppia P"
        sql = sql & vbCrLf & "       where p.idconto = " & rrcd1.Fields("idconto").Value
        sql = sql & vbCrLf & "       and p.idprogettorendiconto = 10000001"
        sql = sql & vbCrLf & "       and p.idValuta = " & rrcd1.Fields("IdValuta").Value

        sql = sql & vbCrLf & "       and p.idgruppo = " & rrcd1.Fields("IdGruppo").Value
        sql = sql & vbCrLf & "       and p.idsedecompetenza = " & rrcd1.Fields("IdSedeCompetenza").Value
        sql = sql & vbCrLf & "       and p.idsedeamm = " & rrcd1.Fields("IdSedeAmm").Value
        ' Badge and contact narrow the match only when the row has them; quotes in the badge are
        ' doubled so the text stays a valid SQL literal.
        If Not IsNt(rrcd1.Fields("Badge").Value) Then
            sql = sql & vbCrLf & "       and p.badge = '" & Replace(rrcd1.Fields("Badge").Value, "'", "''") & "'"
        End If
        If Not IsNt(rrcd1.Fields("idContatto").Value) Then
            sql = sql & vbCrLf & "       and p.idcontatto = " & rrcd1.Fields("idContatto").Value
        End If

        ' The comparison is strict, so entries dated exactly on Data are not counted.
        sql = sql & vbCrLf & " and datatransazione < " & MinoreStringaData(CDate(Data.Text))
        Dim rrT As ADODB.Recordset
        rrT = New ADODB.Recordset
        rrT.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' SUM over no rows still returns one row holding NULL, so the NULL test keeps the default
        ' 0 in that case.
        If Not rrT.EOF Then

            If Not IsNt(rrT.Fields("Valore").Value) Then
                F_SaldoDareCCG = rrT.Fields("Valore").Value
            End If

        End If
        rrT.Close()
Esci_SalCCG:
    End Function
    ' *************************************************************************************
    ' Restituisce il saldo in euro della partita aperta
    Private Function F_SaldoAvereCCG() As Double
        F_SaldoAvereCCG = 0

        If IsNt(Data.Text) Then GoTo Esci_SalCCG
        sql = " Select sum(Eurodepositi-Europrelievi) as Valore from partitadoppia P"
        sql = sql & vbCrLf & "       where p.idconto = " & rrcd1.Fields("idconto").Value
        sql = sql & vbCrLf & "       and p.idprogettorendiconto = 10000001"
        sql = sql & vbCrLf & "       and p.idValuta = " & rrcd1.Fields("IdValuta").Value

        sql = sql & vbCrLf & "       and p.idgruppo = " & rrcd1.Fields("IdGruppo").Value
        sql = sql & vbCrLf & "       and p.idsedecompetenza = " & rrcd1.Fields("IdSedeCompetenza").Value
        sql = sql & vbCrLf & "       and p.idsedeamm = " & rrcd1.Fields("IdSedeAmm").Value
        If Not IsNt(rrcd1.Fields("Badge").Value) Then
            sql = sql & vbCrLf & "       and p.badge = '" & Replace(rrcd1.Fields("Badge").Value, "'", "''") & "'"
        End If
        If Not IsNt(rrcd1.Fields("idContatto").Value) Then
            sql = sql & vbCrLf & "       and p.idcontatto = " & rrcd1.Fields("idContatto").Value
        End If

        sql = sql & vbCrLf & " and datatransazione < " & MinoreStringaData(CDate(Data.Text))
        Dim rrT As ADODB.Recordset
        rrT = New ADODB.Recordset
        rrT.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If Not rrT.EOF Then

            If Not IsNt(rrT.Fields("Valore").Value) Then
                F_SaldoAvereCCG = rrT.Fields("Valore").Value
            End If

        End If
        rrT.Close()
Esci_SalCCG:

    End Function
    ''' <summary>
    ''' Reloads the scratch table into the grid through a DataTable, adds filter headers, then sets
    ''' column widths, formats and visibility by position. The SELECT order fixes those positions: 0
    ''' IdTransazione, 5 Sel, 7-9 the three amounts, 10 TassoReport, 11-18 hidden ids, 19-21 the
    ''' seat names and badge. Reordering the select list requires moving the index-based settings
    ''' below too.
    ''' </summary>
    Private Sub RidimensionaCCG()

        ' Errors in the rebind are skipped, so a failed query or a missing column leaves the grid
        ' as it is.
        On Error Resume Next
        sql = "select IdTransazione,"
        sql = sql & vbCrLf & "  gruppicoge.budgetitem ,"
        sql = sql & vbCrLf & "  conti.nomeconto ,"
        sql = sql & vbCrLf & "  contatti.NomeSocietà ,"
        sql = sql & vbCrLf & "  TitoloBreve ,"
        ' Spunta is exposed as a column named Sel; the cell-click handler recognises the tick
        ' column by that name.
        sql = sql & vbCrLf & " Cast (( " & NomeTabellaCCG & ".Spunta) as Bit) As Sel ,"
        sql = sql & vbCrLf & "  valute.descrizione ,"
        sql = sql & vbCrLf & "  SaldoValuta , "
        sql = sql & vbCrLf & "  SaldoEuro,"
        sql = sql & vbCrLf & "  SaldoEuroConv,"
        sql = sql & vbCrLf & "  TassoReport,  "
		sql = sql & vbCrLf & "" & NomeTabellaCCG & ".IdProgetto  ,"
        sql = sql & vbCrLf & "" & NomeTabellaCCG & ".idgruppo ,"
        sql = sql & vbCrLf & "" & NomeTabellaCCG & ".IDConto,"
        sql = sql & vbCrLf & "" & NomeTabellaCCG & ".IDContatto ,"
        sql = sql & vbCrLf & "" & NomeTabellaCCG & ".IdValuta,"
        sql = sql & vbCrLf & "" & NomeTabellaCCG & ".idprogettorendiconto ,"
        sql = sql & vbCrLf & "" & NomeTabellaCCG & ".IdSedeCompetenza,"
        sql = sql & vbCrLf & "" & NomeTabellaCCG & ".IdSedeAmm,"

        sql = sql & vbCrLf & " E.città as Comp,"
        sql = sql & vbCrLf & " EE.città as Field,"

        sql = sql & vbCrLf & "" & NomeTabellaCCG & ".badge"
        sql = sql & vbCrLf & " from "
        sql = sql & vbCrLf & "" & NomeTabellaCCG & ""
        ' Inner joins drop scratch rows whose account, group, currency, either seat or reporting
        ' project has no match in its lookup table. Contacts use a left join, so rows with
        ' idcontatto 0 stay and show an empty NomeSocietà.
        sql = sql & vbCrLf & "  inner join conti on "
        sql = sql & NomeTabellaCCG & ".idconto = conti.idconto"
        sql = sql & vbCrLf & "  left join contatti on "
        sql = sql & NomeTabellaCCG & ".idcontatto = contatti.idcontatto"
        sql = sql & vbCrLf & "  inner join gruppicoge on "
        sql = sql & NomeTabellaCCG & ".idgruppo = gruppicoge.idgruppo"
        sql = sql & vbCrLf & "  inner join valute on "
        sql = sql & NomeTabellaCCG & ".idValuta = valute.id"
        sql = sql & vbCrLf & "  inner join Elencosedi E on "
        sql = sql & NomeTabellaCCG & ".idsedecompetenza = E.idsede"
        sql = sql & vbCrLf & "  inner join Elencosedi EE on "
        sql = sql & NomeTabellaCCG & ".idsedeAmm = EE.idsede"
        sql = sql & vbCrLf & "  inner join Progetti PR on "
        sql = sql & NomeTabellaCCG & ".idprogettorendiconto = PR.id"
        sql = sql & vbCrLf & " order by "
        sql = sql & vbCrLf & "  gruppicoge.budgetitem ,"
        sql = sql & vbCrLf & "  conti.nomeconto ,"
        sql = sql & vbCrLf & "  contatti.NomeSocietà , "
        sql = sql & vbCrLf & "  TitoloBreve"

        ' Apri_Cs opens cs for this read. Cs_close below runs after tb.Load has read the whole
        ' result, so the grid no longer needs the connection.
        Apri_Cs()

        Dim tb As New DataTable
        CommandCCG = cs.CreateCommand()

        CommandCCG.CommandText = sql
        StringaExportDataGridCCG = CommandCCG.CommandText
        tb.Clear()
        tb.Load(CommandCCG.ExecuteReader)

        CommandCCG.Dispose()

        DataGridCCG.InitializeLifetimeService()
        Dim bs As New BindingSource(tb, Nothing)
        DataGridCCG.ReadOnly = False
        DataGridCCG.DataSource = bs

        If DataGridCCG.DataSource IsNot Nothing Then
            ' applico il filtro per ogni colonna
            ' Assign the DataGridViewAutoFilterColumnHeaderCell 
            ' to every column in the DataGridView. 
            For Each column As DataGridViewColumn In DataGridCCG.Columns
                ' Each header is replaced by a filter header cell. The tick-all and untick-all
                ' loops walk DataGridCCG.Rows, so with a filter active they touch only the rows
                ' shown.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)

                ' riduce il carattere
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 12.2, GraphicsUnit.Pixel)

            Next
        End If

        DataGridCCG.RowTemplate.Height = 18

        Cs_close(cs, CommandCCG)

        DataGridCCG.ReadOnly = False
        ' Column indexes below are fixed; if the grid has fewer columns the failing lines are
        ' skipped rather than raising.
        On Error Resume Next
        On Error Resume Next
        ' Columns 6 to 9 are opened for editing. CellEndEdit stores a value only when the column
        ' name is SaldoValuta, SaldoEuro or SaldoEuroConv.
        For i = 6 To 9
            DataGridCCG.Columns.Item(i).ReadOnly = False
        Next i

        DataGridCCG.Columns.Item(0).Visible = False
        DataGridCCG.Columns.Item(1).Width = 90
        DataGridCCG.Columns.Item(2).Width = 180
        DataGridCCG.Columns.Item(3).Width = 180
        DataGridCCG.Columns.Item(4).Width = 150
        DataGridCCG.Columns.Item(5).Width = 50
        DataGridCCG.Columns.Item(6).Width = 70
        DataGridCCG.Columns.Item(7).Width = 90
        DataGridCCG.Columns.Item(8).Width = 90
        DataGridCCG.Columns.Item(9).Width = 90
        DataGridCCG.Columns.Item(10).Width = 90
        DataGridCCG.Columns.Item(11).Visible = False
        DataGridCCG.Columns.Item(12).Visible = False
        DataGridCCG.Columns.Item(13).Visible = False
        DataGridCCG.Columns.Item(14).Visible = False
        DataGridCCG.Columns.Item(15).Visible = False
		DataGridCCG.Columns.Item(16).Visible = False
		DataGridCCG.Columns.Item(17).Visible = False
		DataGridCCG.Columns.Item(18).Visible = False

        DataGridCCG.Columns.Item(19).Width = 90
        DataGridCCG.Columns.Item(20).Width = 90
        DataGridCCG.Columns.Item(21).Width = 90
        ' Columns 7 to 9 are the amounts, shown right-aligned with two decimals to match
        ' Decimal(18,2).
        For i = 7 To 9
            DataGridCCG.Columns.Item(i).DefaultCellStyle.Format = "#,##0.00"
            DataGridCCG.Columns.Item(i).Width = 100
            DataGridCCG.Columns.Item(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Next i

        ' Column 10 is TassoReport, shown with six decimals to match its Decimal(18,6) type.
        For i = 10 To 10
            DataGridCCG.Columns.Item(i).DefaultCellStyle.Format = "#,##0.000000"
            DataGridCCG.Columns.Item(i).Width = 100
            DataGridCCG.Columns.Item(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Next i
        On Error Resume Next
        ' After the rebind the grid scrolls back to the saved first row and selects the saved row
        ' again, so a tick or an edit does not jump the view to the top.
        DataGridCCG.Rows.Item(0).Selected = False
        If Not IsNt(PosDgvCCG1) Then
            DataGridCCG.FirstDisplayedScrollingRowIndex = PosStartCCG1
            DataGridCCG.Rows.Item(DataGridCCG.FirstDisplayedScrollingRowIndex).Selected = False
            DataGridCCG.Rows.Item(0).Selected = False
            DataGridCCG.Rows.Item(PosDgvCCG1).Selected = True

        End If
    End Sub

    ''' <summary>
    ''' Clears the dates and the project selection, resets the row key and empties the scratch
    ''' table. It does nothing while ApriDbSede.Errore is set.
    ''' </summary>
    Private Sub Prepara_inserimento()
        ' Carica i valori di default per un nuovo inserimento
        If ApriDbSede.Errore Then Exit Sub

        C_Progetto = 0

        Data.Text = ""
        DataReg.Text = ""
        DcProgettoL.Text = "Seleziona"
        N_rigaCCG = 0
        EseguiSqlComm("delete from " & NomeTabellaCCG)
        On Error Resume Next
        DcProgettoL.Focus()
    End Sub

    ''' <summary>
    ''' Totals over ticked rows only: TDare, TDareEuro and TDareConv sum SaldoValuta, SaldoEuro and
    ''' SaldoEuroConv, as the load shows them. Saldo is the sum of SaldoAvere minus SaldoDare over
    ''' the same rows.
    ''' </summary>
    Private Sub CalcolaTotaliCCG()
		On Error Resume Next
		' The labels start at 0 so they show zero when no row is ticked or a query fails.
		TDare.Text = FormatNumber(0, 2)
		TDareEuro.Text = FormatNumber(0, 2)
		Saldo.Text = FormatNumber(0, 2)
		TDareConv.Text = FormatNumber(0, 2)

		TDare.Text = FormatNumber(0, 2)
		TDareEuro.Text = FormatNumber(0, 2)
		Saldo.Text = FormatNumber(0, 2)
		TDareConv.Text = FormatNumber(0, 2)

		' ricava i totali delle partite aperte
		With rrcd1
			' Runs one aggregate query over ticked rows only. SUM over no rows gives NULL, and the
			' IsDBNull checks then leave the labels at 0.
			sql = "select sum(SaldoValuta) as dare, sum(SaldoEuro) as avere, sum(SaldoEuroConv) as conv from " & NomeTabellaCCG
			sql = sql & vbCrLf & " WHERE Spunta = 1 "

			.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			Dim imp As Double
			Dim importoE As Double
			Dim Impdare As Double
			imp = 0
			importoE = 0
			Impdare = 0

			If Not .EOF Then

				If Not IsDBNull(.Fields("dare").Value) Then
					Impdare = .Fields("dare").Value
					imp = .Fields("dare").Value
					TDare.Text = FormatNumber(Impdare, 2)
				End If
				If Not IsDBNull(.Fields("avere").Value) Then
					importoE = .Fields("avere").Value
					TDareEuro.Text = FormatNumber(importoE, 2)
				End If

			End If
			' imp is reused for the converted total; it is reset so a NULL conv sum shows 0 rather
			' than the currency total read above.
			imp = 0
			If Not .EOF AndAlso Not IsDBNull(.Fields("conv").Value) Then imp = .Fields("conv").Value
			TDareConv.Text = FormatNumber(imp, 2)
			.Close()
		End With
		' ora ricava saldo
		With rrcd1
			' CaricaChiusureCCG inserts 0 into both SaldoAvere and SaldoDare, so this sum is 0
			' unless those columns are filled afterwards.
			sql = "select sum(SaldoAvere-SaldoDare) as Saldo from " & NomeTabellaCCG
			sql = sql & vbCrLf & " WHERE Spunta = 1 "

			.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

			If Not .EOF Then
				If Not IsDBNull(.Fields("Saldo").Value) Then
					Saldo.Text = FormatNumber(.Fields("Saldo").Value, 2)
				End If

			End If
			.Close()
		End With
	End Sub

	''' <summary>
	''' Sorting or filtering from a header changes the row order, so the saved row index is reset to
	''' 0 and no longer points at a stale row.
	''' </summary>
	Private Sub DataGridCCG_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridCCG.ColumnHeaderMouseClick
		PosDgvCCG1 = 0
	End Sub

    ''' <summary>
    ''' Handles clicks on the Sel column only. It writes the flipped tick into the scratch row with
    ''' the same IdTransazione, then rebinds the grid and recomputes the totals so the labels follow
    ''' the ticks.
    ''' </summary>
    Private Sub DataGridCCG_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridCCG.CellMouseClick
        Dim Spunta As Integer

		On Error Resume Next
		If DataGridCCG Is Nothing Then Exit Sub
		If IsNt(DataGridCCG.Rows.Count) Then Exit Sub
        Dim Testo As String = DataGridCCG.Columns.Item(e.ColumnIndex).Name
        If LCase(Testo) <> "sel" Then Exit Sub
        ' The value from ControllaCheckCell is negated before being written; for example a result
        ' of -1 is stored as spunta = 1.
        Spunta = ControllaCheckCell(DataGridCCG, e.ColumnIndex)

		' The scroll and row positions are saved before the UPDATE, because RidimensionaCCG
		' rebinds and restores them afterwards.
		PosStartCCG1 = DataGridCCG.FirstDisplayedScrollingRowIndex
		PosDgvCCG1 = DataGridCCG.CurrentRow.Index

        N_rigaCCG = DataGridCCG.Rows.Item(DataGridCCG.CurrentRow.Index).Cells("IdTransazione").Value ' legge anche il valore per aggiornarla
        Spunta = Spunta * -1
        sql = "update " & NomeTabellaCCG & " set spunta = " & Spunta
        sql = sql & vbCrLf & "  where IdTransazione = " & N_rigaCCG
        EseguiSqlComm(sql)
        RidimensionaCCG()
        CalcolaTotaliCCG()
    End Sub

    ''' <summary>
    ''' Records which scratch row is being edited and the value before the edit; CellEndEdit uses
    ''' C_RigaCCG to find the row to update.
    ''' </summary>
    Private Sub DataGridCCG_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles DataGridCCG.CellBeginEdit
        Dim Y1 As String
		PosStartCCG1 = DataGridCCG.FirstDisplayedScrollingRowIndex
		PosDgvCCG1 = 0
		PosDgvCCG1 = DataGridCCG.CurrentRow.Index
		C_RigaCCG = DataGridCCG.Rows.Item(DataGridCCG.CurrentRow.Index).Cells("IdTransazione").Value
		Y1 = DataGridCCG.Columns.Item(e.ColumnIndex).Name
		On Error Resume Next
		SalvaValore = DataGridCCG.Rows.Item(PosDgvCCG1).Cells(Y1).Value
	End Sub

	''' <summary>
	''' Writes an edited amount back to the scratch table, then rebinds. Only SaldoValuta, SaldoEuro
	''' and SaldoEuroConv are stored; edits to other columns are lost at the rebind.
	''' </summary>
	Private Sub DataGridCCG_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridCCG.CellEndEdit
		Dim YY As String
		If DataGridCCG Is Nothing Then Exit Sub
		If IsNt(DataGridCCG.Rows.Count) Then Exit Sub

		PosStartCCG1 = DataGridCCG.FirstDisplayedScrollingRowIndex
		PosDgvCCG1 = DataGridCCG.CurrentRow.Index
		' A row without IdTransazione has no scratch record to update, so nothing is written.
		If IsNt(DataGridCCG.Rows.Item(PosDgvCCG1).Cells("IdTransazione").Value) Then Exit Sub
		YY = DataGridCCG.Columns.Item(e.ColumnIndex).Name
		On Error Resume Next
		Dim VEco1 As String
		VEco1 = DataGridCCG.Rows.Item(PosDgvCCG1).Cells(YY).Value
		' From here any error skips the failing statement and execution continues, so a value that
		' cannot be converted leaves the stored amount unchanged.
		On Error GoTo errori1
        If IsNumeric(VEco1) Then
            ' Under a culture with a comma as decimal separator, dots become commas before the
            ' conversion to Double, so "12.5" is read as 12.5.
            If Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = "," Then VEco1 = Replace(VEco1, ".", ",")
            ' Assigning to a Double parses the text under the current culture; assigning it back
            ' gives VEco1 its culture-formatted number text.
            Dim VEco2 As Double = VEco1
            VEco1 = VEco2
        End If

        sql = sql & vbCrLf & " ,  [SaldoDare] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [SaldoAvere] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [TassoReport] [Decimal] (18,6)  NULL "
        sql = sql & vbCrLf & "  SaldoValuta , "
        sql = sql & vbCrLf & "  SaldoEuro,"
        sql = sql & vbCrLf & "  SaldoEuroConv,"
        ' Like with a pattern that has no wildcards matches only that exact column name, so
        ' SaldoEuro does not also catch SaldoEuroConv.
        If YY Like "SaldoValuta" Then
            Dim ImpDare1 As Double = VEco1
            With rrcd1
                ' Opens just that column of the row picked by C_RigaCCG as an updatable keyset,
                ' sets the new value and saves it through the recordset.
                sql = "Select  " & YY & " from " & NomeTabellaCCG & ""
                sql = sql & vbCrLf & " where  IdTransazione=" & C_RigaCCG
                .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                .Fields(0).Value = ImpDare1
                .Update()
                .Close()
            End With
        Else
            If YY Like "SaldoEuro" Then
                Dim ImpDAvere1 As Double = VEco1
                With rrcd1
                    sql = "Select  " & YY & " from " & NomeTabellaCCG & ""
                    sql = sql & vbCrLf & " where  IdTransazione=" & C_RigaCCG
                    .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    .Fields(0).Value = ImpDAvere1
                    .Update()
                    .Close()
                End With
            Else
                If YY Like "SaldoEuroConv" Then
                    Dim importoEuro1 As Double = VEco1
                    With rrcd1
                        sql = "Select  " & YY & " from " & NomeTabellaCCG & ""
                        sql = sql & vbCrLf & " where  IdTransazione=" & C_RigaCCG
                        .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                        .Fields(0).Value = importoEuro1
                        .Update()
                        .Close()
                    End With
                End If
            End If
        End If
        RidimensionaCCG()

        ' The positions are saved again after the rebind so the next handler starts from the row
        ' the user is on.
        PosStartCCG1 = DataGridCCG.FirstDisplayedScrollingRowIndex
        PosDgvCCG1 = 0

        PosDgvCCG1 = DataGridCCG.CurrentRow.Index
        Exit Sub
errori1:
        Resume Next
    End Sub

    ''' <summary>
    ''' Keeps the current row key and its cell value up to date as the user moves through the grid;
    ''' a DBNull cell is stored as an empty string.
    ''' </summary>
    Private Sub DataGridCCG_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridCCG.CellEnter
        If IsNt(DataGridCCG.Rows.Count) Then Exit Sub

        PosStartCCG1 = DataGridCCG.FirstDisplayedScrollingRowIndex
        PosDgvCCG1 = 0
        PosDgvCCG1 = DataGridCCG.CurrentRow.Index
        C_RigaCCG = DataGridCCG.Rows.Item(DataGridCCG.CurrentRow.Index).Cells("IdTransazione").Value
        Dim xY As String
        xY = DataGridCCG.Columns.Item(e.ColumnIndex).Name
        SalvaValore = ""
        If Not IsDBNull(DataGridCCG.Rows.Item(PosDgvCCG1).Cells(xY).Value) Then
            SalvaValore = DataGridCCG.Rows.Item(PosDgvCCG1).Cells(xY).Value
        End If
    End Sub

    ''' <summary>
    ''' F12 sets every row to height 19. F3, or Ctrl with key code 219, shows the shortcut help;
    ''' Ctrl+X unticks and Ctrl+Z ticks every row in the grid after a confirmation.
    ''' </summary>
    Private Sub DataGridCCG_KeyUp(eventSender As System.Object, eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGridCCG.KeyUp
		'********************************************************************************************************************************
		' gestione tasti seleziona spunta
		On Error Resume Next
		If DataGridCCG Is Nothing Then Exit Sub

		PosStartCCG1 = DataGridCCG.FirstDisplayedScrollingRowIndex
		PosDgvCCG1 = DataGridCCG.CurrentRow.Index
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
			DataGridCCG.RowTemplate.Height = 19
			For Each r As DataGridViewRow In DataGridCCG.Rows
				r.Height = 19
			Next
		Else
			On Error Resume Next
			'*********************************************************************************************************************************

			If IsNt(DataGridCCG.Rows.Count) Then Exit Sub
			PosStartCCG1 = DataGridCCG.FirstDisplayedScrollingRowIndex
			PosDgvCCG1 = 0
			PosDgvCCG1 = DataGridCCG.CurrentRow.Index
			' And binds tighter than Or here, so F3 shows the help even without Ctrl, while key
			' code 219 needs Ctrl.
			If eventArgs.Control And eventArgs.KeyCode = 219 Or eventArgs.KeyCode = Keys.F3 Then
				MsgBox(S_InfoCtrlZ_SelectAll & vbCrLf & S_InfoCtrlX_UnSelectAll)

                ' toglie la spunta a tutte le righe
            ElseIf eventArgs.Control And eventArgs.KeyCode = Keys.X Then
                If MsgBox(S_Ask_UnFlagtAll(), vbQuestion + vbYesNo) = vbNo Then Exit Sub
                C_rigCCG = 0
                ' Issues one UPDATE per grid row, keyed by IdTransazione. Rows hidden by a column
                ' filter are not in DataGridCCG.Rows, so they keep their tick.
                Do While Not C_rigCCG = DataGridCCG.Rows.Count
                    ' Selezione per vedere la riga relativa
                    DataGridCCG.Rows.Item(C_rigCCG).Selected = True
                    N_rigaCCG = DataGridCCG.Rows.Item(C_rigCCG).Cells("IdTransazione").Value
                    DataGridCCG.Rows.Item(C_rigCCG).Selected = True
                    sql = "update " & NomeTabellaCCG & " set spunta = 0 where IdTransazione = " & N_rigaCCG
                    EseguiSqlComm(sql)
                    DataGridCCG.Rows.Item(C_rigCCG).Selected = True
                    C_rigCCG += 1
                Loop
                ' After the loop the grid is rebound and the labels are zeroed and recomputed from
                ' the new ticks.
                RidimensionaCCG()
                TDare.Text = FormatNumber(0, 2)
                TDareEuro.Text = FormatNumber(0, 2)
                Saldo.Text = FormatNumber(0, 2)
                TDareConv.Text = FormatNumber(0, 2)
                CalcolaTotaliCCG()

            ElseIf eventArgs.Control And eventArgs.KeyCode = Keys.Z Then

                If MsgBox(S_Ask_FlagAll(), vbQuestion + vbYesNo) = vbNo Then Exit Sub
                C_rigCCG = 0
                Do While Not C_rigCCG = DataGridCCG.Rows.Count
                    ' Selezione per vedere la riga relativa
                    DataGridCCG.Rows.Item(C_rigCCG).Selected = True
                    N_rigaCCG = DataGridCCG.Rows.Item(C_rigCCG).Cells("IdTransazione").Value
                    sql = "update " & NomeTabellaCCG & " set spunta = 1 where IdTransazione = " & N_rigaCCG

                    EseguiSqlComm(sql)
                    DataGridCCG.Rows.Item(C_rigCCG).Selected = True
                    C_rigCCG += 1
                Loop
                RidimensionaCCG()
                TDare.Text = FormatNumber(0, 2)
                TDareEuro.Text = FormatNumber(0, 2)
                Saldo.Text = FormatNumber(0, 2)
                TDareConv.Text = FormatNumber(0, 2)
                CalcolaTotaliCCG()

            End If
        End If
    End Sub

    ''' <summary>
    ''' KeyValue 46 clears the account selection. F9 reloads the account list, keeping only accounts
    ''' whose code or name contains the typed text; for example typing "cassa" keeps every account
    ''' with that text in ContoReport or NomeConto. The text is cleared afterwards.
    ''' </summary>
    Private Sub DCBLineCCG_KeyUp(sender As Object, e As KeyEventArgs) Handles DCBLineCCG.KeyUp
        If e.KeyValue = 46 Then
            C_ContoCCG = 0
            DCBLineCCG.Text = ""
            GoTo esci
        End If
        If e.KeyValue = 120 Then ' F9

            If Not IsNt(DCBLineCCG.Text) Then

                sql = "SELECT     P.IdConto, P.ContoReport + ' ' + P.NomeConto AS nomeconto"
                sql = sql & vbCrLf & " FROM        conti AS P "
                sql = sql & vbCrLf & " where (idmastro =1  OR idmastro  =4)"
                sql = sql & vbCrLf & " and (IdProgetto = 10000001)"
                sql = sql & vbCrLf & " and NOT (ContoReport like '%.0'"
                sql = sql & vbCrLf & "  OR ContoReport like '%.00'"
                sql = sql & vbCrLf & "  OR ContoReport like '%.000'"
                sql = sql & vbCrLf & "  OR ContoReport like '%.0000')"
                sql = sql & vbCrLf & " and ("
                ' Quotes in the typed text are doubled so it stays a valid SQL literal inside the
                ' LIKE pattern.
                sql = sql & vbCrLf & " ContoReport like '%" & Replace(DCBLineCCG.Text, "'", "''") & "%'"
                sql = sql & vbCrLf & " OR NomeConto like '%" & Replace(DCBLineCCG.Text, "'", "''") & "%'"
                sql = sql & vbCrLf & " )"
                sql = sql & vbCrLf & " order by  P.ContoReport + ' ' + P.NomeConto"
                CaricaCB(DCBLineCCG, sql, "nomeconto", "IdConto")

            End If
            DCBLineCCG.Text = ""
            GoTo esci
        End If
        If e.KeyValue = 120 Then ' F9

            If Not IsNt(DCBLineCCG.Text) Then

                sql = "SELECT     P.IdConto, P.ContoReport + ' ' + P.NomeConto AS nomeconto"
                sql = sql & vbCrLf & " FROM        conti AS P "
                sql = sql & vbCrLf & " where (idmastro =1  OR idmastro =4)"
                sql = sql & vbCrLf & " and (IdProgetto = 10000001)"
                sql = sql & vbCrLf & " and NOT (ContoReport like '%.0'"
                sql = sql & vbCrLf & "  OR ContoReport like '%.00'"
                sql = sql & vbCrLf & "  OR ContoReport like '%.000'"
                sql = sql & vbCrLf & "  OR ContoReport like '%.0000')"
                sql = sql & vbCrLf & " order by  P.ContoReport + ' ' + P.NomeConto"
                CaricaCB(DCBLineCCG, sql, "nomeconto", "IdConto")
                CaricaCB(DCBLineCCG, sql, "nomeconto", "IdConto")

            End If
            DCBLineCCG.Text = ""
            GoTo esci
        End If
esci:

    End Sub

    ''' <summary>
    ''' Stores the chosen account id and moves focus on to the load button.
    ''' </summary>
    Private Sub DCBLineCCG_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCBLineCCG.SelectionChangeCommitted
        If DCBLineCCG.SelectedValue Is Nothing Then Exit Sub
        C_ContoCCG = DCBLineCCG.SelectedValue
        DCBLineCCG.Text = DCBLineCCG.GetItemText(DCBLineCCG.SelectedItem)
        If IsNt(C_ContoCCG) Then Exit Sub
        ButtonCCG.Focus()

        Exit Sub
proc_err:

        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Shows the name and code of the selected account, or "Seleziona" when none is chosen, and
    ''' selects the text so typing replaces it.
    ''' </summary>
    Private Sub DCBLineCCG_Enter(eventSender As System.Object, eventArgs As System.EventArgs) Handles DCBLineCCG.Enter
        On Error Resume Next
        If Not IsNt(C_ContoCCG) Then
            DCBLineCCG.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoCCG)
        Else
            DCBLineCCG.Text = "Seleziona"
        End If
        DCBLineCCG.Select(0, Len(DCBLineCCG.Text))
    End Sub

    Private Sub DCBLineCCG_KeyPress(eventSender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles DCBLineCCG.KeyPress

		' Enter or Tab moves on to the load button only once an account is chosen; with no account
		' the key is swallowed and focus stays.
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			e.Handled = True
			If IsNt(C_ContoCCG) Then
                Exit Sub
            ElseIf Not IsNt(C_ContoCCG) Then
				ButtonCCG.Focus()
			End If
		End If
	End Sub

    ''' <summary>
    ''' After a confirmation, deletes every scratch row and resets account, project and seat to 0.
    ''' The combos are then refilled by looking up id 0.
    ''' </summary>
    Private Sub Button2CCG_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles Button2CCG.Click
        ' svuota la tabella scratch
        If MsgBox(S_Ask_UnFlagtAll(), vbQuestion + vbYesNo) = vbNo Then Exit Sub
        sql = "Delete FROM " & NomeTabellaCCG
        EseguiSqlComm(sql)

        C_ContoCCG = 0
        C_Progetto = 0
        C_Sede = 0

        RidimensionaCCG()
        TDare.Text = FormatNumber(0, 2)
        TDareEuro.Text = FormatNumber(0, 2)
        Saldo.Text = FormatNumber(0, 2)
        DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
        DCBLineCCG.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoCCG)
        DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)

        On Error Resume Next

    End Sub

    ''' <summary>
    ''' Checks, in order: confirmation, counter-account, description, registration date, a valid
    ''' closing date, ControllaDate on the registration date, and a project or seat. It then calls
    ''' ChiudiGConti once per ticked row and reloads the balances.
    ''' </summary>
    Private Sub Button3CCG_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles Button3CCG.Click

		If MsgBox(S_Sicuro(), vbQuestion + vbYesNo) = vbNo Then Exit Sub

		' controlla la validità del conto
		If IsNt(C_ContoCCG) Then
			ApriDbSede.Errore = True
			DCBLineCCG.Focus()
			GoTo ErrGestione
		End If
		' *************************************************************************************
		' Controlla che alcuni campi obbligatori siano compilati
		If IsNt(DescrizioneCCG.Text) Then
			DescrizioneCCG.Focus()
			GoTo ErrGestione
		End If

		If IsNt(DataReg.Text) Then
			DataReg.Focus()
			ApriDbSede.Errore = True
			MsgBox(S_SelProj())
			GoTo ErrGestione
		End If

		If IsNt(DataReg.Text) Then
			DataReg.Focus()
			ApriDbSede.Errore = True
			MsgBox(S_SelProj())
			GoTo ErrGestione
		End If
		' Controlla data se è valida
		If IsNt(Data.Text) Or Not IsDate(Data.Text) Then
			ApriDbSede.Errore = True
			MsgBox(S_WrongDate())
			Data.Focus()
			GoTo ErrGestione
		End If
		'controlla la validità della data di registrazione
		If Not ControllaDate(CDate(DataReg.Text), CDate(DataReg.Text), C_Progetto, 0) Then
			ApriDbSede.Errore = True
			Data.Focus()
			GoTo ErrGestione
		End If

		' Controlla che sia selezionato progetto o sede
		If IsNt(C_Sede) And IsNt(C_Progetto) Then
			DcProgettoL.Focus()
			GoTo ErrGestione
		End If
		ProgressBar1.Visible = True
		' not spunta = 0 selects the ticked rows; rrcd0 is closed through Close_rrcd after the
		' loop.
		sql = "select * from " & NomeTabellaCCG & " where not spunta = 0"
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

		If Not rrcd0.EOF Then
			ProgressBar1.Visible = True
			P_CCG = 0
			PP_CCG = 0
            ' Moving to the end first makes RecordCount available; P_CCG is the bar step per row,
            ' for example Maximum 100 over 8 rows gives 12.5.
            rrcd0.MoveLast()
            P_CCG = ProgressBar1.Maximum / rrcd0.RecordCount
            rrcd0.MoveFirst()
        End If
        nr_recordCCG = 0
        Do While Not rrcd0.EOF
            ' From here errors inside the loop are skipped, so a failing row does not stop the
            ' remaining postings.
            On Error Resume Next
            sql = sql & vbCrLf & "  , SaldoValuta"
            sql = sql & vbCrLf & "  , SaldoEuro"
            sql = sql & vbCrLf & "  , SaldoEuroConv"
            sql = sql & vbCrLf & "  , SaldoDare"
            sql = sql & vbCrLf & "  , SaldoAvere"

            importoCCG = rrcd0.Fields("SaldoValuta").Value
            EuroCCG = rrcd0.Fields("SaldoEuroConv").Value
            ' rrcd4 is opened on partitadoppia for IdTransazione = 0 and stays open only around
            ' the ChiudiGConti call.
            Tbloutput1 = "select * from partitadoppia where IdTransazione =0"
            rrcd4.Open(Tbloutput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' Each ticked row is posted with its currency balance and converted euro amount, the
            ' closing and registration dates, the description and the form name.
            ChiudiGConti(C_ContoCCG, importoCCG, EuroCCG, CDate(Me.Data.Text), CDate(DataReg.Text), DescrizioneCCG.Text, Me.Name, nr_recordCCG, Inizio, Fine)
            Nr_RecordTCCG.Text = nr_recordCCG
            rrcd4.Close()
            P_AggiornaLoco(nr_recordCCG, Id_SedeGlobale)
            ' The bar wraps before reaching Maximum: with steps of 12.5 and Maximum 100, the
            ' values go 12.5 up to 87.5, then 87.5 + 12.5 is not below 100, so it returns to 0.
            If PP_CCG + P_CCG < ProgressBar1.Maximum Then
                PP_CCG = PP_CCG + P_CCG
            Else
                PP_CCG = 0
            End If

            ProgressBar1.Value = PP_CCG
            rrcd0.MoveNext()
        Loop
        Call Close_rrcd()
        ProgressBar1.Visible = False
        ' Reloading rebuilds the scratch table from partitadoppia, so the list reflects the
        ' entries just posted.
        CaricaChiusureCCG()

ErrGestione:

    End Sub

	''' <summary>
	''' Rebuilds the scratch table with one row per group, badge, account, contact, currency, both
	''' seats, project and reporting project, for the period from DataI to Data. It then sets each
	''' row's report rate and converted euro amount, refreshes the totals and rebinds the grid. It
	''' does nothing when Data is empty.
	''' </summary>
	Private Sub CaricaChiusureCCG()

		If IsNt(Data.Text) Then GoTo esci
		Dim D_Data As Date
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        ' DateSerial rebuilds the date from year, month and day, so any time part in the text is
        ' dropped.
        D_Data = DateSerial(Year(CDate(Data.Text)), Month(CDate(Data.Text)), DateAndTime.Day(CDate(Data.Text)))
        Me.Cursor = Cursors.AppStarting
        ' This delete still runs under On Error Resume Next; the handler set below applies from
        ' the INSERT on.
        sql = "Delete from " & NomeTabellaCCG
        cn.Execute(sql)
        ' From here an error shows its message, saves the failing sql through SalvaInTxtComando
        ' and resumes with the next statement.
        On Error GoTo PROC_ERR
		' SaldoEuroConv, SaldoDare and SaldoAvere are inserted as 0, and Spunta as 0 so nothing
		' starts ticked. SaldoEuroConv is filled from the rate further down.
		sql = "INSERT INTO " & NomeTabellaCCG & " ("
        sql = sql & vbCrLf & "   idgruppo"
        sql = sql & vbCrLf & "  , IDConto"
        sql = sql & vbCrLf & "  , IDContatto"
        sql = sql & vbCrLf & "  , IdValuta"
        sql = sql & vbCrLf & "  , SaldoValuta"
        sql = sql & vbCrLf & "  , SaldoEuro"
        sql = sql & vbCrLf & "  , SaldoEuroConv"
        sql = sql & vbCrLf & "  , SaldoDare"
        sql = sql & vbCrLf & "  , SaldoAvere"
		sql = sql & vbCrLf & "  , IdProgetto"
		sql = sql & vbCrLf & "  , Spunta"
        sql = sql & vbCrLf & "  , idprogettorendiconto"
        sql = sql & vbCrLf & "  , IdSedeAmm"
        sql = sql & vbCrLf & "  , IdSedeCompetenza"
        sql = sql & vbCrLf & "  , Badge"
        sql = sql & vbCrLf & ") "
        sql = sql & vbCrLf & "SELECT"
        sql = sql & vbCrLf & " partitadoppia.IDgruppo, "
        sql = sql & vbCrLf & " partitadoppia.IDConto, "
        sql = sql & vbCrLf & " partitadoppia.IDContatto, "
        sql = sql & vbCrLf & " partitadoppia.IDValuta, "
        sql = sql & vbCrLf & " SUM(partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi) AS [SaldoValuta], "
        sql = sql & vbCrLf & " SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi) AS [SaldoEuro],"
        sql = sql & vbCrLf & " 0, "
        sql = sql & vbCrLf & " 0, "
        sql = sql & vbCrLf & " 0, "
		sql = sql & vbCrLf & " partitadoppia.IdProgetto, "
		sql = sql & vbCrLf & " 0, "
		sql = sql & vbCrLf & " partitadoppia.IdProgettorendiconto, "
		sql = sql & vbCrLf & " partitadoppia.IDsedeamm, "
		sql = sql & vbCrLf & " partitadoppia.IDsedecompetenza, "
		sql = sql & vbCrLf & " partitadoppia.badge "

		sql = sql & vbCrLf & " from partitadoppia inner join conti on conti.idconto = partitadoppia.idconto "

        Val_Data = DateSerial(Year(D_Data), Month(D_Data), DateAndTime.Day(D_Data))

        ' BETWEEN includes both ends, so entries dated on DataI or on the closing date are
        ' counted.
        sql = sql & vbCrLf & " where   datatransazione between " & StringaData(DataI.Text) & " and " & StringaData(D_Data)

		' Only accounts with IdMastro 2 or 3 are balanced here.
		sql = sql & vbCrLf & " and Conti.IdMastro between 2 and 3"
		' solo x la sede
		If Not IsNt(C_Progetto) Then
			sql = sql & vbCrLf & " and "
			sql = sql & vbCrLf & " (idprogettorendiconto = "
			sql = sql & C_Progetto
			sql = sql & vbCrLf & " )"
		End If
		If Not IsNt(C_Sede) Then
			sql = sql & vbCrLf & " and (idsedecompetenza=" & C_Sede
			sql = sql & vbCrLf & " )"
		End If
        ' escludi i conti di trasferimento e donor

        sql = sql & vbCrLf & " and NOT ("

        ' Leaves out the transfer, donor, loan and income accounts returned by these helper
        ' functions; the same helper may appear twice without changing the result.
        sql = sql & vbCrLf & " partitadoppia.IDConto =  " & F_ContoInvii()
        sql = sql & vbCrLf & " OR partitadoppia.IDConto =  " & F_ContoTransfersDaLoco()
        sql = sql & vbCrLf & " OR partitadoppia.IDConto =  " & F_ContoTransfers()
        sql = sql & vbCrLf & " OR partitadoppia.IDConto =  " & Id_ContoCreditiDonor()
        sql = sql & vbCrLf & " OR partitadoppia.IDConto =  " & Id_ContoCreditiDonorLoco()
        sql = sql & vbCrLf & " OR partitadoppia.IDConto =  " & Id_ContoProventiDonor()
        sql = sql & vbCrLf & " OR partitadoppia.IDConto =  " & F_ContoPrestitiAProgetti()
        sql = sql & vbCrLf & " OR partitadoppia.IDConto =  " & F_ContoTransfersDaLoco()
        sql = sql & vbCrLf & " OR partitadoppia.IDConto =  " & F_ContoInviiDaloco()
        sql = sql & vbCrLf & " OR partitadoppia.IDConto =  " & F_ContoInviiTraloco()
        sql = sql & vbCrLf & " OR partitadoppia.IDConto =  " & Id_ContoIntroiti()

        sql = sql & vbCrLf & " ) "

        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " partitadoppia.IDgruppo, "
        sql = sql & vbCrLf & " partitadoppia.badge, "
        sql = sql & vbCrLf & " partitadoppia.IDConto, "
        sql = sql & vbCrLf & " partitadoppia.IDContatto, "
        sql = sql & vbCrLf & " partitadoppia.IDValuta, "
        sql = sql & vbCrLf & " partitadoppia.IDsedecompetenza, "
        sql = sql & vbCrLf & " partitadoppia.IDsedeamm, "
        sql = sql & vbCrLf & " partitadoppia.IdProgetto, "
		sql = sql & vbCrLf & " partitadoppia.IdProgettorendiconto "
		' A group is kept when either sum is nonzero; for example a currency sum of 0 with a euro
		' sum of 3.20 still gives a row.
		sql = sql & vbCrLf & " having not SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi) =0"
		sql = sql & vbCrLf & " OR not SUM(partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi) =0"
		cn.Execute(sql)

		ProgressBar1.Visible = False

		' Contacts are set to 0 instead of NULL, so rows without a contact carry 0.
		sql = "update  " & NomeTabellaCCG & " set idcontatto = 0 where"
		sql = sql & vbCrLf & " idcontatto is null "

        ' Total conv. verrà aggiornato in procedura
        EseguiSqlComm(sql)

		sql = sql & vbCrLf & "  , SaldoValuta"
		sql = sql & vbCrLf & "  , SaldoEuro"
		sql = sql & vbCrLf & "  , SaldoEuroConv"
		sql = sql & vbCrLf & "  , SaldoDare"
		sql = sql & vbCrLf & "  , SaldoAvere"
		' Removes rows whose currency and euro balances are both 0.
		sql = "delete from " & NomeTabellaCCG & " where"
        sql = sql & vbCrLf & " SaldoValuta = 0 "
        sql = sql & vbCrLf & " and SaldoEuro = 0"

        EseguiSqlComm(sql)
        ' Rows with IdValuta 1001 get rate 1; every other currency is looked up row by row below.
        sql = "UPDATE  " & NomeTabellaCCG & "  SET TassoReport =  1"
        sql = sql & vbCrLf & "WHERE"
        sql = sql & vbCrLf & "IdValuta = 1001 "
        cn.Execute(sql)
        sql = "Select * from " & NomeTabellaCCG
        sql = sql & vbCrLf & "WHERE NOT IdValuta = 1001 "
        With rrcd1
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            Dim NomeValuta As String
            Dim Data_Op As Date
            Do While Not .EOF
                ' successione tassi per mese 01/1999 etc.
                NomeValuta = F_ValutaIso(.Fields("Idvaluta").Value)
                Data_Op = CDate(Me.Data.Text)
                C_tassoOr = F_TassoInforEuroP(NomeValuta, Month(Data_Op), Year(Data_Op))
                If IsNt(C_tassoOr) Then C_tassoOr = 1
                .Fields("TassoReport").Value = C_tassoOr
                .Update()

                .MoveNext()
            Loop
            .Close()
        End With

		On Error GoTo PROC_ERR
		sql = "UPDATE  " & NomeTabellaCCG & "  SET"
        ' SaldoEuroConv is the currency balance divided by the rate, rounded to two decimals; for
        ' example 1000 at rate 1.25 gives 800.00. Rows with a rate of 0 or NULL keep the 0 set on
        ' insert.
        sql = sql & vbCrLf & " SaldoEuroConv = Round(SaldoValuta /TassoReport,2)"
        sql = sql & vbCrLf & " WHERE NOT (TassoReport =0 or TassoReport IS NULL)"
		cn.Execute(sql)

		TDare.Text = FormatNumber(0, 2)
		TDareEuro.Text = FormatNumber(0, 2)
		Saldo.Text = FormatNumber(0, 2)
		TDareConv.Text = FormatNumber(0, 2)

		' ricava i totali delle partite aperte
		With rrcd1
			' Totals cover ticked rows only. Just after a rebuild every row has Spunta 0, so all
			' three labels stay at 0 until the user ticks rows.
			sql = "select sum(SaldoValuta) as dare from " & NomeTabellaCCG
			sql = sql & vbCrLf & " WHERE Spunta = 1 "

			.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			Dim imp As Double
			Dim importoE As Double
			Dim Impdare As Double
			imp = 0
			importoE = 0
			Impdare = 0

			If Not .EOF Then

				If Not IsDBNull(.Fields("dare").Value) Then
					Impdare = .Fields("dare").Value
					imp = .Fields("dare").Value
					TDare.Text = FormatNumber(Impdare, 2)
				End If
			End If
			.Close()
		End With
		' ora ricava il saldo in euro
		With rrcd1
            sql = "select sum(SaldoEuro) as Saldo from " & NomeTabellaCCG
			sql = sql & vbCrLf & " WHERE Spunta = 1 "

			.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

			If Not .EOF Then
				If Not IsDBNull(.Fields("Saldo").Value) Then
					TDareEuro.Text = FormatNumber(.Fields("Saldo").Value, 2)
				End If
			End If
			.Close()
		End With
		' ricava anche il saldo in euro convertito
		With rrcd1
			sql = "select sum(SaldoEuroConv) as Saldo from " & NomeTabellaCCG
            sql = sql & vbCrLf & " WHERE Spunta = 1 "

            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If Not .EOF Then
                If Not IsDBNull(.Fields("Saldo").Value) Then
                    TDareConv.Text = FormatNumber(.Fields("Saldo").Value, 2)
                End If
            End If
            .Close()
        End With
        Me.Cursor = Cursors.Default
        Call RidimensionaCCG()

        Exit Sub
PROC_ERR:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
esci:

    End Sub

	''' <summary>
	''' Enter or Tab in the description moves focus to the counter-account combo.
	''' </summary>
	Private Sub DescrizioneCCG_KeyPress(eventSender As System.Object, eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DescrizioneCCG.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			' conto di scarico
			On Error Resume Next
			DCBLineCCG.Focus()
		End If

	End Sub

	''' <summary>
	''' Needs a project or a seat. It refreshes the three combo texts from their stored ids, then
	''' rebuilds the balances through CaricaChiusureCCG.
	''' </summary>
	Private Sub Button1_Click(eventSender As Object, eventArgs As System.EventArgs) Handles ButtonCCG.Click
        Dim SS As Boolean

        SS = False
        ' *************************************************************************************
        ' controllo che sia stato selezionato un progetto o sede
        SS = IsNt(C_Progetto) And IsNt(C_Sede)
        If SS Then
            DcProgettoL.Focus()
            Exit Sub
        End If

        DCBLineCCG.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoCCG)
        DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
        DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
        CaricaChiusureCCG()
    End Sub

	''' <summary>
	''' Copies the whole grid through the clipboard into cell A1 of the ExpForm sheet in a workbook
	''' in the temp folder, sizes the rows and columns, removes the leftmost pasted column and saves
	''' the result under its own name.
	''' </summary>
	Private Sub Command8_Click(eventSender As Object, eventArgs As System.EventArgs) Handles Command8.Click
		' esporta la griglia in Excel
        Dim ss As String
		If DataGridCCG Is Nothing Then Exit Sub
        ss = NomeFolderTemp & "\ExpForm.xlsx"
        GetExcel(ss)
        MyXl.Application.Visible = True
        ss = "ExpForm"
        FocusSheet(ss)
        DataGridCCG.SelectAll()
        Clipboard.SetDataObject(DataGridCCG.GetClipboardContent())
        xlSheet("A1").Activate()
        xlSheet.Paste()
        xlSheet.Cells.Select()
        xlSheet.Cells.RowHeight = 14.4
        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()
        xlSheet.Columns("A:A").Select
        MyXl.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToLeft)

        ss = "GiroContiChiusureValuta"
        SalvaXls(ss)
    End Sub

    ''' <summary>
    ''' Stores the chosen project and clears both dates, so they are entered again for the new
    ''' project; focus moves to the seat combo.
    ''' </summary>
    Private Sub DcProgettoL_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DcProgettoL.SelectionChangeCommitted
        If DcProgettoL.SelectedValue Is Nothing Then Exit Sub
        C_Progetto = DcProgettoL.SelectedValue
        DcProgettoL.Text = DcProgettoL.GetItemText(DcProgettoL.SelectedItem)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Data.Text = ""
        DataReg.Text = ""
        DCSede.Focus()

    End Sub

    ''' <summary>
    ''' An empty project id becomes 0 before the title lookup, and the shown text is selected so
    ''' typing replaces it.
    ''' </summary>
    Private Sub DcProgettoL_Enter(eventSender As System.Object, eventArgs As System.EventArgs) Handles DcProgettoL.Enter
        If IsNt(C_Progetto) Then C_Progetto = 0
        DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
        DcProgettoL.Select(0, Len(DcProgettoL.Text))
    End Sub

    Private Sub DcProgettoL_KeyPress(eventSender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgettoL.KeyPress
        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            DCSede.Focus()
        End If
    End Sub

    ''' <summary>
    ''' An empty start date is filled with Id_DataEsercizio, as at load.
    ''' </summary>
    Private Sub DataI_Enter(eventSender As System.Object, eventArgs As System.EventArgs) Handles DataI.Enter
        If IsNt(DataI.Text) Then DataI.Text = Id_DataEsercizio
        With DataI
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' On Enter, Formatta_data checks the typed date and reports the result through valida. An
    ''' invalid date keeps focus here with the text selected. A valid one is written back in its
    ''' formatted form, and the closing date is set to 31 December of the F_DataEsercizio year.
    ''' </summary>
    Private Sub DataI_KeyPress(eventSender As System.Object, eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataI.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			If Not IsNt(DataI.Text) Then
                Val_Data = DataI.Text
                Formatta_data(Val_Data, valida)
                If Not valida Then

                    With DataI
                        .Select(0, Len(.Text))
                    End With

                    DataI.Focus()
                    Exit Sub
                Else
                    DataI.Text = Val_Data
                End If
                Data.Text = DateSerial(Year(F_DataEsercizio()), 12, 31)
                Data.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' An empty closing date defaults to 31 December of the F_DataEsercizio year.
    ''' </summary>
    Private Sub Data_Enter(eventSender As System.Object, eventArgs As System.EventArgs) Handles Data.Enter
        If IsNt(Data.Text) Then Data.Text = DateSerial(Year(F_DataEsercizio()), 12, 31)
        With Data
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Same check as DataI_KeyPress. A valid closing date also fills the registration date with 31
    ''' December of the F_DataEsercizio year and moves focus to it.
    ''' </summary>
    Private Sub Data_KeyPress(eventSender As System.Object, eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			If Not IsNt(Data.Text) Then
                Val_Data = Data.Text
                Formatta_data(Val_Data, valida)
                If Not valida Then

                    With Data
                        .Select(0, Len(.Text))
                    End With

                    Data.Focus()
                    Exit Sub
                Else
                    Data.Text = Val_Data
                End If
                DataReg.Text = DateSerial(Year(F_DataEsercizio()), 12, 31)
                DataReg.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' An empty registration date defaults to 31 December of the F_DataEsercizio year.
    ''' </summary>
    Private Sub Datareg_Enter(eventSender As System.Object, eventArgs As System.EventArgs) Handles DataReg.Enter
        If IsNt(DataReg.Text) Then DataReg.Text = DateSerial(Year(F_DataEsercizio()), 12, 31)
        With DataReg
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' After the format check, the registration date must also pass ControllaDate for the selected
    ''' project, the same check Button3CCG repeats before posting. On failure a message is shown and
    ''' focus goes to the closing date.
    ''' </summary>
    Private Sub Datareg_KeyPress(eventSender As System.Object, eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataReg.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			eventArgs.Handled = True
            If Not IsNt(DataReg.Text) Then
                Val_Data = DataReg.Text
                Formatta_data(Val_Data, valida)
                If Not valida Then

                    With DataReg
                        .Select(0, Len(.Text))
                    End With

                    DataReg.Focus()
                    Exit Sub
                Else
                    DataReg.Text = Val_Data
                    If Not ControllaDate(CDate(DataReg.Text), CDate(DataReg.Text), C_Progetto, 0) Then
                        MsgBox(S_WrongDate)
                        Data.Focus()
                        Exit Sub
                    End If
                End If
                DescrizioneCCG.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores the chosen seat id, replaces the text with the seat's city from elencosedi and moves
    ''' on to the start date.
    ''' </summary>
    Private Sub DCSede_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCSede.SelectionChangeCommitted
        If DCSede.SelectedValue Is Nothing Then Exit Sub
        C_Sede = DCSede.SelectedValue
        DCSede.Text = DCSede.GetItemText(DCSede.SelectedItem)

        If Not IsNt(C_Sede) Then
            DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)

            DataI.Focus()
        End If
    End Sub

	Private Sub DCSede_Enter(eventSender As System.Object, eventArgs As System.EventArgs) Handles DCSede.Enter
		With DCSede
            .Select(0, Len(.Text))
        End With
    End Sub

	''' <summary>
	''' Enter refreshes the seat text from its id when one is selected, and moves focus to the
	''' closing date.
	''' </summary>
	Private Sub DCSede_KeyPress(eventSender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles DCSede.KeyPress
		If Asc(e.KeyChar) = 13 Then
			e.Handled = True
            If Not IsNt(C_Sede) Then DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
            Data.Focus()
        End If
	End Sub

	Private Sub DescrizioneCCG_Enter(eventSender As System.Object, eventArgs As System.EventArgs) Handles DescrizioneCCG.Enter
        With DescrizioneCCG
            .Select(0, Len(.Text))
	    End With
	End Sub

    ''' <summary>
    ''' KeyValue 46 clears the seat selection, so the load no longer filters by seat.
    ''' </summary>
    Private Sub DCSede_KeyUp(sender As Object, e As KeyEventArgs) Handles DCSede.KeyUp
        If e.KeyValue = 46 Then
            C_Sede = 0
            DCSede.Text = ""
            GoTo esci
        End If
esci:
    End Sub

    ''' <summary>
    ''' KeyValue 46 clears the project selection, so the load no longer filters by project.
    ''' </summary>
    Private Sub DcProgettoL_KeyUp(sender As Object, e As KeyEventArgs) Handles DcProgettoL.KeyUp
        If e.KeyValue = 46 Then
            C_Progetto = 0
            DcProgettoL.Text = ""
            GoTo esci
        End If
esci:
    End Sub

    ''' <summary>
    ''' Fills the seat combo. With a project selected, only seats that appear as idsedecompetenza in
    ''' that project's partitadoppia entries are listed, grouped so each seat appears once;
    ''' otherwise every seat is listed.
    ''' </summary>
    Private Sub CaricaDcSedi()
		If IsNt(C_Sede) Then C_Sede = 0
		sql = "SELECT  "
        sql = sql & vbCrLf & " E.Idsede "
        sql = sql & vbCrLf & ", E.città "
        sql = sql & vbCrLf & " From elencosedi E"
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " INNER JOIN Partitadoppia P on P.idsedecompetenza = E.idSede"
            sql = sql & vbCrLf & " Where P.idProgettorendiconto =" & C_Progetto
            sql = sql & vbCrLf & " GROUP BY "
            sql = sql & vbCrLf & " E.Idsede "
            sql = sql & vbCrLf & ", E.città "
        End If
        sql = sql & vbCrLf & " ORDER BY città"
        CaricaCB(DCSede, sql, "Città", "idsede")
		On Error Resume Next
		DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
	End Sub

	''' <summary>
	''' Resets Sede_Passaggio and the row key, then closes the form; FormClosed then calls
	''' TreatForms.Back_Form.
	''' </summary>
	Private Sub Command4_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles Command4.Click
		Sede_Passaggio = 0

		N_rigaCCG = 0
		Me.Close()

	End Sub

	''' <summary>
	''' Sets the label captions and the default description from Id_LinguaClient; any other code
	''' gets the Italian texts. The default description fills DescrizioneCCG, which Button3CCG
	''' requires to be non-empty.
	''' </summary>
	Private Sub TraduciFormChiusuraCCG()
		On Error Resume Next
		Select Case Id_LinguaClient
			Case "EN"
				DescrizioneCCG.Text = "Diversion to losses"
				Label1.Text = "Record Date"
				Label10.Text = "Project"
				Label13.Text = "C/Account"
				Label2.Text = "Description"
				Label21.Text = "Closing Currency Financial Acc. Group on Project's Branch"
				Label3.Text = "Total Euro"
				Label4.Text = "Total Currency"
				Label5.Text = "Tot. Converted"
				Label6.Text = "Diversions"
				Label7.Text = "Period from"
				Label8.Text = "Branch"
				Label9.Text = "Last Rcd. Number"
			Case "ES"
				DescrizioneCCG.Text = "Desvio para perdas"
				Label1.Text = "Fecha de Registro"
				Label10.Text = "Proyecto"
				Label13.Text = "C/Cuenta"
				Label2.Text = "Descripción"
				Label21.Text = "Conta financeira de moeda de fechamento. Grupo na  Filial do Pr."
				Label3.Text = "Euros totais"
				Label4.Text = "Moeda total"
				Label5.Text = "Total Convertido"
				Label6.Text = "Desvios"
				Label7.Text = "Periodo de"
				Label8.Text = "Rama"
				Label9.Text = "Último Número de inscripción. Inserted"
			Case "PO"
				DescrizioneCCG.Text = "Desvío a pérdidas"
				Label1.Text = "Data de Entrada"
				Label10.Text = "Projeto"
				Label13.Text = "C/Quenta"
				Label2.Text = "Descrição"
				Label21.Text = "Moneda de cierre Cuenta financiera Grupo en la Rama de Pr."
				Label3.Text = "euros totales"
				Label4.Text = "Moneda total"
				Label5.Text = "Total Convertido"
				Label6.Text = "Desvíos"
				Label7.Text = "Periodo desde"
				Label8.Text = "Filial"
				Label9.Text = "Último Número Reg. Inserida"
			Case "FR"
				DescrizioneCCG.Text = "Détournement vers les pertes"
				Label1.Text = "Date d'inscription"
				Label10.Text = "Projet"
				Label13.Text = "C/Conte"
				Label2.Text = "Description"
				Label21.Text = "Devise de clôture Compte Financier Groupe sur la Branche du Pr."
				Label3.Text = "Total euros"
				Label4.Text = "Totale Devise"
				Label5.Text = "Tot. Converti"
				Label6.Text = "Détournements"
				Label7.Text = "Période de"
				Label8.Text = "Branche"
				Label9.Text = "Dernière Nombre Reg. Inséré"
			Case Else
				DescrizioneCCG.Text = "Giroconto a sopravvenienze"
                Label1.Text = "Data Registrazione"
				Label10.Text = "Progetto"
				Label13.Text = "C/Partita"
				Label2.Text = "Descrizione"
				Label21.Text = "Chiusura Valuta dei Conti Patrimoniali - Raggruppa su Sede Comp."
				Label3.Text = "Totale Euro"
				Label4.Text = "Totale Valuta"
                Label5.Text = "Tot. Convertito"
                Label6.Text = "Giroconti"
                Label7.Text = "Periodo dal"
                Label8.Text = "Sede"
                Label9.Text = "Ultimo Numero Reg. inserito"

        End Select
    End Sub
End Class
