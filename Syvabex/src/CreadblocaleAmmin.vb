' Lists branches with an id above 1 that appear in AreeGeografiche neither as their own id nor as
' a principal branch, in a filterable grid. Clicking a row copies that branch's id, city and send
' date into the text boxes and the shared Id_Sede. Command1 then sets the export flags, makes sure
' the counters table exists, stores indices and opens the "creadblocale" form. Check2 saves its
' check state for the selected branch in ElencoSediBilanci. The form depends on shared state
' (Id_Sede, cn, cs, sql), so a branch must be picked before Command1 or Check2 can do anything.
Imports System.Data.SqlClient

Friend Class CreadblocaleAmmin
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Rows shown in DataGrid1; Ridimensiona replaces the whole table on each load instead of
	''' refreshing it.
	''' </summary>
	Public WithEvents Elenco As System.Data.DataTable = New System.Data.DataTable

	Private ii As Integer
	Private iii As Integer

	Private Posizione As Double
    Private StringaExportXls As String
    Private Command As SqlCommand
    ''' <summary>
    ''' PosStart1 and PosDgv1 hold the grid's first visible row and current row from the last click,
    ''' so Ridimensiona can restore them.
    ''' </summary>
    Private PosStart1 As Double
    Private PosDgv1 As Double


	Private Sub Check2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check2.Click
		Dim sql As String

		' Nothing is written until a branch has been chosen from the grid.
		If IsNothing.IsNt(Id_Sede) Then Exit Sub

		sql = "select * from ElencoSediBilanci"
		sql = sql & " where"
		sql = sql & " id=" & Id_sede
		Dim rs As ADODB.Recordset = New ADODB.Recordset
			With rs
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
    ' Works as an upsert: a branch with no row gets a new one keyed by its id, and then the flag
    ' is set in either case.
    If .EOF Then
                .AddNew()
            .Fields("id").Value = Id_Sede
        End If
        ' CheckState is stored as its enum value: 0 unchecked, 1 checked, 2 indeterminate.
        .Fields("flag").Value = Check2.CheckState
        .Update()
		.Close()
		End With
        Exit Sub

    End Sub

	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

		If IsNothing.IsNt(Idsede.Text) Then
			Exit Sub
		End If
		' Ids below 2 are refused, which matches the grid query (IdSede > 1) and the click handler
		' ignoring id 1.
		If CDbl(Idsede.Text) < 2 Then
			Exit Sub
		End If

		Id_sede = CDbl(Idsede.Text)

		' All four export flags are cleared, then only ExportField is set again, so the next form
		' sees just the field export enabled.
		ExportField = False
		ExportCountry = False
		ExportBranch = False
		ExportArea = False

		ExportField = True
		ExportCountry = False

		CondividiSedi = False
		EliminoPd = False

        ' The counters table must exist and the indices must be stored before the export form
        ' opens.
        AggiornaIndiceTabelle()
        LoadForm("creadblocale", True)
		Me.Hide()
		Exit Sub
ErrGestione: 
		MsgBox(Err.Description)
		Resume Next
	End Sub


	Sub AggiornaIndiceTabelle()
        ' If the table already exists, CREATE TABLE raises an error. The error is ignored and
        ' F_MemorizzaIndici still runs.
        On Error Resume Next

        sql = "CREATE TABLE [tabellecontatori] ("
        sql = sql & vbCrLf & " [Id] int  NOT NULL identity(1,1), " & vbCrLf
        sql = sql & vbCrLf & " [Nomi] nvarchar (255) NULL, " & vbCrLf
        sql = sql & vbCrLf & " [NomeAutonumber] nvarchar (50) NULL, " & vbCrLf
        sql = sql & vbCrLf & " [NumeroContatore] int NULL, " & vbCrLf
        sql = sql & vbCrLf & " [Pkey] nvarchar (50) NULL, " & vbCrLf
        sql = sql & vbCrLf & " [NomeSedeLocale] nvarchar (50) NULL" & vbCrLf
        sql = sql & vbCrLf & ") "
        cn.Execute(sql)

        F_MemorizzaIndici()
        On Error GoTo 0
        Exit Sub
        Resume Next
    End Sub



    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click

		Close()

	End Sub

	Private Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid1.Click
		Dim rs As ADODB.Recordset = New ADODB.Recordset
		' Cleared first, so a click that loads no branch leaves no earlier branch selected in
		' Id_Sede.
		Id_sede = 0

		If IsNothing.IsNt(DataGrid1.Rows.Count) Then
			Exit Sub
		End If

		On Error Resume Next
			' The scroll and row positions are saved here so the grid can return to the same place
			' after it is rebuilt.
			PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
			PosDgv1 = DataGrid1.CurrentRow.Index

		On Error Resume Next
			' Cell 0 is IdSede, the first column the grid query selects.
			Dim cellValore As Integer = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value
			If cellValore = 1 Then
				Exit Sub
			End If
			TblInput = "Select * from ElencoSedi where IdSede = "
			TblInput = TblInput & cellValore
			With rs
            .Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
    ' When no record matches, the text boxes keep whatever they showed before.
    If .EOF Then
            Else
            Id_Sede = cellValore
            Id_Stato = .Fields("IdStato").Value


            Idsede.Text = Id_Sede


            Città_Db = .Fields("Città").Value
            Città.Text = .Fields("Città").Value
            ' An empty send date falls back to LaDataDef. The box is then locked so the loaded
            ' date cannot be edited here.
            If Not IsNothing.IsNt(.Fields("idDataInvio").Value) Then
                DataInvio.Text = .Fields("idDataInvio").Value
            Else
                DataInvio.Text = LaDataDef()
            End If
            DataInvio.ReadOnly = True
            End If
            .Close()
		End With
        Exit Sub


    End Sub

    Private Sub DataInvio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataInvio.Enter
        ' An empty box gets today's date. The whole text is selected so typing replaces it.
        If IsNothing.IsNt(DataInvio.Text) Then DataInvio.Text = Today
        With DataInvio
            .Select(0, Len(.Text))
        End With
    End Sub

	Private Sub DataInvio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataInvio.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim Data As String
		Dim Risultato As Boolean
		' Only Return or Tab triggers validation. Formatta_data is expected to hand back the
		' normalised date in Data and success in Risultato.
		If KeyAscii = System.Windows.Forms.Keys.Return Or KeyAscii = System.Windows.Forms.Keys.Tab Then
            Data = DataInvio.Text
            Formatta_data(Data, Risultato)
			' Invalid, non-empty text is reselected so the user retypes it. Empty text is left
			' alone.
			If Not Risultato And Data <> "" Then
                DataInvio.SelectionStart = 0
                DataInvio.SelectionLength = Len(DataInvio.Text)
                DataInvio.Focus()
            ElseIf Risultato Then
                DataInvio.Text = Data
                If Command1.Visible Then
                    Command1.Focus()
                End If
            End If
        End If
        ' KeyAscii is never changed above, so the typed character passes through unchanged and
        ' Handled stays False.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub CreadblocaleAmmin_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormCreadblocaleAmmin()
        Text = "Charity Desk - Example Org"
        ' When a branch database is open, the method exits before Ridimensiona, so the grid stays
        ' empty.
        If Id_Sede_Aperta > 1 Then
            MsgBox("Non è possibile esportare dal DB della sede che è aperta attualmente!!" & vbCrLf & "Aprire la sede centrale e ritentare.")
            Exit Sub
        End If
        I_NonExportBuste = True
        Ridimensiona()
        ProgressBar1.Value = 0
    End Sub

    Private Sub Ridimensiona()

        'sedi di cui non ci sono già strutture salvate
        sql = "SELECT "
        sql = sql & vbCrLf & " E.IdSede, "
        sql = sql & vbCrLf & " E.Città, "
        sql = sql & vbCrLf & " E.Indirizzo, "
        sql = sql & vbCrLf & " E.StatoOProvincia, "
        sql = sql & vbCrLf & " E.IdStato, "
        ' Both IdStato columns are selected, which fixes the grid layout: 0 IdSede, 1 Città, 2
        ' Indirizzo, 3 StatoOProvincia, 4 E.IdStato, 5 S.IdStato, 6 DescStato, 7 iddatainvio.
        sql = sql & vbCrLf & " S.IdStato, "
        sql = sql & vbCrLf & " S.DescStato, "
        sql = sql & vbCrLf & " E.iddatainvio "
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " elencosedi AS E left JOIN Stati AS S ON E.IdStato = S.IdStato "
        sql = sql & vbCrLf & " where E.IdSede > 1 "
        ' These two NOT EXISTS tests drop any branch already present in AreeGeografiche, either as
        ' a branch or as a principal branch.
        sql = sql & vbCrLf & " and NOT exists ( select idsede from [AreeGeografiche] as zZZ where zzz.idsede = e.idsede ) "
        sql = sql & vbCrLf & " AND NOT  exists ( select IdSedePrincipale from [AreeGeografiche] as ZZ where zz.IdSedePrincipale = e.idsede ) "
        sql = sql & vbCrLf & " order by "
        sql = sql & vbCrLf & " E.IdSede"

        Apri_Cs()
        Elenco = New DataTable
        Command = cs.CreateCommand
        Command.CommandText = sql
        Elenco.Clear()
        Elenco.Load(Command.ExecuteReader)
        Command.Dispose()
        DataGrid1.InitializeLifetimeService()

        Dim _BindingSource As New BindingSource(Elenco, Nothing)

        DataGrid1.ReadOnly = False

        DataGrid1.DataSource = _BindingSource

        If DataGrid1.DataSource IsNot Nothing Then
            For Each column As DataGridViewColumn In DataGrid1.Columns
                ' Each existing header cell is wrapped in an auto-filter header cell, which adds
                ' per-column filtering to the bound table.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If

        DataGrid1.RowTemplate.Height = 19
        'imposto la altezza delle righe

        Cs_close(cs, Command)

        'inizializzazione della griglia

        On Error Resume Next
            DataGrid1.Columns(0).Visible = True
            ' Hides both state id columns (4 and 5), leaving only the state description visible.
            DataGrid1.Columns(4).Visible = False
            DataGrid1.Columns(5).Visible = False

        ' Columns 1 to 6 are locked. Column 0 and column 7 stay editable because the grid itself
        ' is not read-only.
        For i = 1 To 6
            DataGrid1.Columns(i).ReadOnly = True
        Next

        DataGrid1.Columns(2).HeaderText = "Indirizzo"
        DataGrid1.Columns(3).HeaderText = "Provincia"
        DataGrid1.Columns(6).HeaderText = "Stato"
        DataGrid1.Columns(7).HeaderText = "Data Agg."
        DataGrid1.Columns(1).Width = 200
        DataGrid1.Columns(2).Width = 280
        DataGrid1.Columns(3).Width = 70
        DataGrid1.Columns(6).Width = 180
        DataGrid1.Columns(7).Width = 100

'posizione griglia
        On Error Resume Next
            DataGrid1.Rows(0).Selected = False

        ' PosDgv1 starts at 0, so on the first load this selects row 0. After a click it reselects
        ' the clicked row at its old scroll position.
        If IsNothing.IsNt((PosDgv1)) = False Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False

            DataGrid1.Rows(PosDgv1).Selected = True

        End If


    End Sub

	Private Sub CreadblocaleAmmin_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		' Back_Form runs on every close, whether the form was closed with Command4 or the window's
		' close button.
		Back_Form()
	End Sub

	Private Sub TraduciFormCreadblocaleAmmin()
        On Error Resume Next
            ' The client language code picks the label texts, and any unmatched code falls back to
            ' Italian. Errors are ignored, so a missing label does not stop the rest from being
            ' set.
            Select Case Id_LinguaClient
            Case "EN"
                '------- Inglese
                Label1.Text = "Branch"
                Label2.Text = "Town"
                Label21.Text = "Create Administrative Headquarters Database"
                Label6.Text = "Update date"
                Label8.Text = "Do not send any more financial statements"
			Case "ES"
				'------- Spagnolo
				Label1.Text = "Rama"
				Label2.Text = "Ciudad"
				Label21.Text = "Crear DataBase de la sede administrativa"
				Label6.Text = "Fecha de actualización"
                Label8.Text = "No enviar más estados financieros"
            Case "PO"
                '------- Portoghese
                Label1.Text = "Filial"
                Label2.Text = "Cidade"
                Label21.Text = "Criar DataBase da sede administrativa"
                Label6.Text = "Data de atualização"
                Label8.Text = "Não envie mais demonstrações financeiras"
            Case "FR"
                '------ Francese
                Label1.Text = "Branche"
                Label2.Text = "Ville"
                Label21.Text = "Créer une DataBase du siège administratif"
                Label6.Text = "Date de Actualiser "
                Label8.Text = "Ne plus envoyer d’états financiers"
			Case Else

				Label1.Text = "Sede"
				Label2.Text = "Città"
				Label21.Text = "Crea DataBase Sede Amministrativa"
				Label6.Text = "Data aggiornamento"
                Label8.Text = "Non inviare piu' i Bilanci"
        End Select
        On Error GoTo 0
    End Sub
End Class
