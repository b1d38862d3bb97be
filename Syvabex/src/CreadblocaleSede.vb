' Lists branch offices (every IdSede above 1) in a filterable grid, fills the town and send-date
' fields from the clicked row, and saves a per-branch flag to ElencoSediBilanci when Check2 is
' clicked. Command1 then sets the export globals, makes sure the counters table exists, opens the
' "creadblocale" form and hides this one. The form shares state with other code through
' module-level globals such as Id_sede, cn, cs and sql. Load translates the labels and refuses to
' continue while a branch database other than the central one is open. Ridimensiona fills the
' grid, and the grid click must pick a branch before Command1 or Check2 can act on it.
Option Strict Off
Option Explicit On


Imports ADODB
Imports System.Data.SqlClient

Friend Class CreadblocaleSede
	Inherits System.Windows.Forms.Form
    Private ii, iii As Integer
    Private Posizione As Double
    ''' <summary>
    ''' Keeps the text of the last query Ridimensiona ran for the grid.
    ''' </summary>
    Dim StringaExportXls As String
    ''' <summary>
    ''' Replaced with a new table on every refresh and wrapped in a BindingSource before it is bound
    ''' to the grid.
    ''' </summary>
    Public WithEvents Elenco As New DataTable

    Dim Command As SqlCommand
    ''' <summary>
    ''' PosStart1 and PosDgv1 keep the first visible row and the current row from the last grid
    ''' click, so Ridimensiona can restore the scroll position and selection after it reloads the
    ''' grid.
    ''' </summary>
    Dim PosStart1 As Double
    Dim PosDgv1 As Double


    ''' <summary>
    ''' Copies the check state into the global I_NonExportBuste, which Load resets to False.
    ''' </summary>
    Private Sub Check1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1.Click
        I_NonExportBuste = False
        If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
            I_NonExportBuste = True
        End If
    End Sub
    Private Sub Check2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check2.Click
        ' If the open or update fails, the stored flag stays as it was and the checkbox is set
        ' back to its previous state.
        On Error GoTo ErrCheck2
        Dim Tabella As Recordset
        Dim TblInput As String
        ' With no branch selected, nothing is written.
        If IsNt(Id_sede) Then
            Exit Sub
        End If

        TblInput = "select * from ElencoSediBilanci"
		TblInput = TblInput & " where"
        TblInput = TblInput & " id=" & Id_sede

        Tabella = New Recordset
        With Tabella
            .Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' The first save for a branch finds no row, so it adds one keyed by the branch id.
            ' Later saves overwrite the flag on that row.
            If .EOF Then
                .AddNew()
                .Fields!id.Value = Id_sede
            End If
            ' The CheckState enum is stored as its numeric value, so Unchecked is 0 and Checked is
            ' 1.
            .Fields!flag.Value = Check2.CheckState
            .Update()
            .Close()
        End With
        Tabella = Nothing
        Exit Sub

ErrCheck2:
        MsgBox(Err.Description)
        ' Resume Next lets the cleanup calls run even when the recordset never opened or has
        ' nothing pending.
        On Error Resume Next
        Tabella.CancelUpdate()
        Tabella.Close()
        Tabella = Nothing
        If Check2.CheckState = System.Windows.Forms.CheckState.Checked Then
            Check2.CheckState = System.Windows.Forms.CheckState.Unchecked
        Else
            Check2.CheckState = System.Windows.Forms.CheckState.Checked
        End If

    End Sub
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        If IsNt(Idsede.Text) Then Exit Sub
        ' With Option Strict Off the text is converted to a number, so 0 and 1 are rejected. The
        ' grid and the click handler both exclude branch 1 as well.
        If Idsede.Text < 2 Then Exit Sub
        Id_sede = Idsede.Text
        ' ExportBranch is the only export flag left True, because the False on the earlier line is
        ' overwritten.
        ExportField = False
        ExportBranch = False
        ExportArea = False
        ExportBranch = True
        ExportCountry = False
        ' Runs before the next form loads, so the counters table and the stored indexes are in
        ' place first.
        AggiornaIndiceTabelle()

        EliminoPd = False
        CondividiSedi = False
        S_C_Temp = ""
        Close_rrcd()
        LoadForm("creadblocale", True)
        ' The form is hidden rather than closed, so the FormClosed handler and Back_Form do not
        ' run here.
        Me.Hide()
        Exit Sub
        Resume Next

    End Sub

    ''' <summary>
    ''' Attempts to create tabellecontatori. If the table already exists, the error is ignored under
    ''' Resume Next and F_MemorizzaIndici still runs.
    ''' </summary>
    Private Sub AggiornaIndiceTabelle()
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
        Exit Sub
        Resume Next

    End Sub
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click

		Me.Close()

	End Sub

    Private Sub DataGrid1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid1.Click
        Dim Ts As Recordset
        Ts = New Recordset
        ' Cleared first, so a click that does not resolve to a branch leaves no branch selected.
        Id_sede = 0
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        On Error Resume Next
        ' Saved before any lookup so a later Ridimensiona can return to this scroll position and
        ' row.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        On Error Resume Next
        ' Column 0 holds IdSede. Clicking a row for branch 1 does nothing.
        Dim XX As Integer = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value
        If XX = 1 Then Exit Sub
        TblInput = "Select * from ElencoSedi where IdSede = "
        TblInput = TblInput & CStr(XX)

        With Ts

            .Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not .EOF Then

                .MoveFirst()

                Id_sede = XX
                Id_Stato = .Fields!IdStato.Value
                Idsede.Text = CStr(Id_sede)

                Città_Db = .Fields!Città.Value
                Città.Text = .Fields!Città.Value

                ' A null send date falls back to LaDataDef, and an empty result from that falls
                ' back to today's date below.
                If Not IsNt(.Fields!idDataInvio.Value) Then
                    DataInvio.Text = .Fields!idDataInvio.Value
                Else
                    DataInvio.Text = LaDataDef()
                End If

                DataInvio.ReadOnly = True
            End If
        End With
        Ts.Close()
        ' Sets a default source path only when none has been chosen yet.
        If IsNt(NomeFileOrigine) Then NomeFileOrigine = "C:\CoGe\CogedatiHQ"
        If IsNt(DataInvio.Text) Then
            DataInvio.Text = Today
        End If
        ' Setting CheckState from code does not raise Click, so showing the stored flag does not
        ' write it back to the database.
        Check2.CheckState = System.Windows.Forms.CheckState.Unchecked
        If F_BilancioNo(Id_sede) Then
            Check2.CheckState = System.Windows.Forms.CheckState.Checked
        End If

    End Sub

    Private Sub CreadblocaleSede_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormCreadblocaleSede()

        Me.Text = "Contoso Office Suite"
        ' The grid is left empty in this case, because Ridimensiona is never reached.
        If Id_Sede_Aperta > 1 Then
            MsgBox("Non è possibile esportare dal DB della sede che è aperta attualmente!!" & vbCrLf & "Aprire la sede centrale e ritentare.")
            Exit Sub
        End If
        I_NonExportBuste = False

        Ridimensiona()
        On Error Resume Next
        ProgressBar1.Value = 0
    End Sub

    ''' <summary>
    ''' Column order in the SELECT fixes the grid column indexes used below: 0 IdSede, 1 Città, 2
    ''' Indirizzo, 3 StatoOProvincia, 4 and 5 the two IdStato columns, 6 DescStato, 7 iddatainvio.
    ''' </summary>
    Private Sub Ridimensiona()
        On Error Resume Next
        sql = "SELECT "

        sql = sql & vbCrLf & " E.IdSede, "
        sql = sql & vbCrLf & " E.Città, "
        sql = sql & vbCrLf & " E.Indirizzo, "
        sql = sql & vbCrLf & " E.StatoOProvincia, "
        sql = sql & vbCrLf & " E.IdStato, "
        sql = sql & vbCrLf & " S.IdStato, "
        sql = sql & vbCrLf & " S.DescStato, "
        sql = sql & vbCrLf & " E.iddatainvio "
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " elencosedi AS E left JOIN Stati AS S ON E.IdStato = S.IdStato "
        sql = sql & vbCrLf & " where E.IdSede > 1 "
        ' When V_vellalor is set, branches that are the main branch of a geographic area are left
        ' out.
        If V_vellalor Then
            sql = sql & vbCrLf & " AND NOT  exists ( select IdSedePrincipale from AreeGeografiche as ZZ where zz.IdSedePrincipale = e.idsede ) "
        End If
        ' Unless CheckBox1 is ticked, branches listed in ElencoSediDipendenze are hidden.
        If Not CheckBox1.Checked Then
            sql = sql & vbCrLf & " AND NOT  exists ( select IdSede from ElencoSediDipendenze as ZZ1 where zz1.IdSede = e.idsede ) "
        End If
        sql = sql & vbCrLf & " order by "
        sql = sql & vbCrLf & " E.IdSede"

        Apri_Cs()
        Elenco = New DataTable
        Command = cs.CreateCommand
        Command.CommandText = sql
        StringaExportXls = Command.CommandText
        Elenco.Clear()
        ' The reader's rows go into the new table, and the command and connection are released
        ' later by Cs_close.
        Elenco.Load(Command.ExecuteReader)

        Command.Dispose()

        DataGrid1.InitializeLifetimeService()

        Dim bs As New BindingSource(Elenco, Nothing)


        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = bs
        If DataGrid1.DataSource IsNot Nothing Then


            ' Each column gets an auto-filter header cell that wraps its existing header, plus a
            ' 10.2-pixel font.
            For Each DataGridColumn As DataGridViewColumn In DataGrid1.Columns
                DataGridColumn.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(DataGridColumn.HeaderCell)
                DataGridColumn.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid1.RowTemplate.Height = 19
        Cs_close(cs, Command)

        DataGrid1.Columns(0).Visible = True
        ' Columns 4 and 5 are the two IdStato columns. Users see the state name in column 6
        ' instead.
        DataGrid1.Columns(4).Visible = False
        DataGrid1.Columns(5).Visible = False
        ' Columns 1 to 6 are read-only. Because the grid itself is editable, columns 0 and 7 stay
        ' editable.
        For i = 1 To 6
            DataGrid1.Columns(i).ReadOnly = True
        Next

        DataGrid1.Columns(2).HeaderText = "Indirizzo"
        DataGrid1.Columns(3).HeaderText = "Provincia"
        DataGrid1.Columns(6).HeaderText = "Stato"
        DataGrid1.Columns(7).HeaderText = "Data Agg."

        DataGrid1.Columns(1).Width = 120
        DataGrid1.Columns(2).Width = 120
        DataGrid1.Columns(3).Width = 80
        DataGrid1.Columns(6).Width = 120
        DataGrid1.Columns(7).Width = 100

        ' Errors are ignored from here on, so restoring a saved row index that no longer exists
        ' after filtering does not stop the refresh.
        On Error Resume Next
        DataGrid1.Rows(0).Selected = False
        If IsNt(PosDgv1) = False Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If

    End Sub
    Private Sub CreadblocaleSede_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Back_Form()
    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        ' The list is only rebuilt while the central database is open, which matches the check in
        ' Load.
        If Id_Sede_Aperta > 1 Then Exit Sub
        Ridimensiona()
    End Sub

    Private Sub TraduciFormCreadblocaleSede()
        On Error Resume Next
        ' Any language code not listed, including an empty one, gets the Italian labels.
        Select Case Id_LinguaClient
            Case "EN"

                Label1.Text = "Branch"
                Label2.Text = "Town"
                Label21.Text = "Create Local Office Database"
                Label3.Text = "View Fields"
                Label6.Text = "Update date"
                Label7.Text = "Do not send pay slips"
                Label8.Text = "Do not send any more financial statements"

            Case "ES"

                Label1.Text = "Rama"
                Label2.Text = "Ciudad"
                Label21.Text = "Crear DataBase de oficina local"
                Label3.Text = "Ver Local"
                Label6.Text = "Fecha de actualización"
                Label7.Text = "No enviar nóminas"
                Label8.Text = "No enviar más estados financieros"

            Case "PO"

                Label1.Text = "Filial"
                Label2.Text = "Cidade"
                Label21.Text = "Criar DataBase de escritório local"
                Label3.Text = "Ver Local"
                Label6.Text = "Data de atualização"
                Label7.Text = "Não envie recibos de pagamento"
                Label8.Text = "Não envie mais demonstrações financeiras"

            Case "FR"

                Label1.Text = "Branche"
                Label2.Text = "Ville"
                Label21.Text = "Créer une DataBase de bureau local"
                Label3.Text = "Afficher les champs"
                Label6.Text = "Date de Actualiser "
                Label7.Text = "Ne pas envoyer de Salaire"
                Label8.Text = "Ne plus envoyer d’états financiers"
            Case Else

                Label1.Text = "Sede"
                Label2.Text = "Città"
                Label21.Text = "Crea DataBase Sede locale"
                Label3.Text = "Visualizza Fields"
                Label6.Text = "Data aggiornamento"
                Label7.Text = "Non inviare le Buste paga"
                Label8.Text = "Non inviare piu' i Bilanci"
        End Select
    End Sub
End Class
