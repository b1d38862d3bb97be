' Lets the user pick a branch office from a grid and start building that branch's local database,
' with options about payslips and financial statements. On load, the grid is filled with every
' office whose id is above 1 and which has no geographic-area row. A grid click copies the chosen
' office into shared globals and into the form's fields. Command1 then sets the export flags,
' makes sure the counter table exists, and hands over to the "creadblocale" form. Check2 adds or
' removes the whole selected state's offices in ElencoSediBilanci as soon as it is toggled.
Imports ADODB
Partial Friend Class CreadblocaleStato
    Public WithEvents Elenco As New DataTable
    Dim ii As Integer
    Dim iii As Integer
    Dim Posizione As Double
    Dim StringaExportXls As String
    Dim Command As SqlClient.SqlCommand
    ''' <summary>
    ''' Scroll offset and row index saved on each grid click, so that Ridimensiona can bring the
    ''' view back to the same row.
    ''' </summary>
    Dim PosStart1 As Double
    Dim PosDgv1 As Double
    Private Sub Check1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1.Click
        I_NonExportBuste = False
        If Check1.CheckState = 1 Then I_NonExportBuste = True
    End Sub
    ''' <summary>
    ''' Works on every office of the current state at once: checking it adds them to
    ''' ElencoSediBilanci, unchecking removes them.
    ''' </summary>
    Private Sub Check2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check2.Click
        On Error GoTo ErroreCheck2
        If IsNothing.IsNt(Id_Stato) Then Exit Sub

        Dim a

        If Check2.CheckState = 1 Then
            ' Inserts a row with Flag 1 for each office of the state. The NOT EXISTS filter skips
            ' ids already in the table, so ticking the box twice adds no duplicates. For example,
            ' offices 5 and 7 in the state with 5 already listed inserts only 7. The ADODB option
            ' 128 runs the statement without returning records.
            sql = "INSERT INTO  ElencoSediBilanci (Id,Flag) SELECT IdSede, " & "1" & " from elencosedi where IdStato = " & Id_Stato
            sql = sql & " and not exists (select E.Id from ElencoSediBilanci E where E.Id = elencosedi.IdSede)"
            cn.Execute(sql, a, 128)
        Else
            sql = "DELETE FROM  ElencoSediBilanci "
            ' Deletes only the ElencoSediBilanci rows whose id belongs to an office of the
            ' selected state. Rows for other states are left alone.
            sql = sql & " where exists (select idSede from ElencoSedi E where idSede = ElencoSediBilanci.Id and IdStato = " & Id_Stato & ")"
            cn.Execute(sql, a, 128)
        End If

        Exit Sub
ErroreCheck2:
        MsgBox(Err.Description)
    End Sub

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

        If IsNothing.IsNt(Idsede.Text) Then Exit Sub
        ' Office 1 is never accepted. The grid query also excludes it, so only ids of 2 or more
        ' reach the export.
        If Not IsNumeric(Idsede.Text) OrElse CDbl(Idsede.Text) < 2 Then Exit Sub

        Id_sede = CDbl(Idsede.Text)

        'NON level area gruppo
        ExportField = False
        ExportBranch = False
        ExportArea = False
        ExportBranch = False
        ExportCountry = True
        If PaySlip.CheckState = 1 Then ExportPSlip = True

        AggiornaIndiceTabelle()

        EliminoPd = False
        CondividiSedi = True

        I_NonExportBuste = False
        If (Check1.CheckState = 1) Then I_NonExportBuste = True
        ' Either box suppresses payslip export, so Check2 being ticked also sets I_NonExportBuste.
        If (Check2.CheckState = 1) Then I_NonExportBuste = True

        S_C_Temp = ""
        Close_rrcd()
        ' The export continues in the "creadblocale" form. This form is hidden rather than closed,
        ' so its state stays available.
        LoadForm("creadblocale", True)
        Hide()
    End Sub

    Private Sub AggiornaIndiceTabelle()

        ' Errors are ignored so that the CREATE TABLE failing on an existing tabellecontatori does
        ' not stop the counters from being stored next.
        On Error Resume Next

        sql = "CREATE TABLE [tabellecontatori] ("
        sql = sql & vbCrLf & " [Id] int  NOT NULL identity(1,1), " & vbCrLf
        sql = sql & vbCrLf & " [Nomi] nvarchar (255) NULL, " & vbCrLf
        sql = sql & vbCrLf & " [NomeAutonumber] nvarchar (50) NULL, " & vbCrLf
        sql = sql & vbCrLf & " [NumeroContatore] int NULL, " & vbCrLf
        sql = sql & vbCrLf & " [Pkey] nvarchar (50) NULL, " & vbCrLf
        sql = sql & vbCrLf & " [NomeSedeLocale] nvarchar (50) NULL" & vbCrLf
        sql = sql & vbCrLf & ") "
        With cn
            .Execute(sql, , 128)
        End With

        F_MemorizzaIndici()
    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Close()
    End Sub

    Private Sub DataGrid1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGrid1.Click

        Dim rrs As Recordset = New Recordset

        Id_sede = 0
        ' Id_sede is reset first, so a click that leaves early never carries over the previous
        ' office.
        If IsNothing.IsNt(DataGrid1.Rows.Count) Then Exit Sub

        On Error Resume Next
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index


        On Error Resume Next
        ' Cell 0 holds IdSede. A value of 1 is rejected, matching the check in Command1.
        Dim w As Integer = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value
        If w = 1 Then Exit Sub
        Id_sede = w
        ' Cells are read by column name from the query, so their position in the grid does not
        ' matter here.
        Id_Stato = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdStato").Value
        Stato_Db = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("DescStato").Value
        Città_Db = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Città").Value

        Idsede.Text = Id_sede
        Città.Text = Città_Db

        rrs.Close()


        ' Supplies defaults only when the source file name or the send date is empty. Values
        ' already entered are kept.
        If IsNothing.IsNt(NomeFileOrigine) Then NomeFileOrigine = "C:\CoGe\CogedatiHQ"

        If IsNothing.IsNt(DataInvio.Text) Then DataInvio.Text = Today

        Check1.CheckState = 1

    End Sub
    Private Sub CreadblocaleStato_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormCreadblocaleStato()
        Text = "Prireno - Sample Office Suite"
        ' When an office database other than 1 is open, the user is warned and the grid is left
        ' unfilled, so nothing can be picked.
        If Id_Sede_Aperta > 1 Then
            MsgBox("Non è possibile esportare dal DB della sede che è aperta attualmente!!" & Chr(13) & "Aprire la sede centrale e ritentare.")
            Exit Sub
        End If

        ' Payslip export starts suppressed. Command1 recalculates the flag from the checkboxes.
        I_NonExportBuste = True
        Ridimensiona()
        On Error Resume Next
        ProgressBar1.Value = 0

    End Sub

    Private Sub Ridimensiona()

        On Error Resume Next

        sql = "SELECT "
        sql = sql & vbCrLf & "E.IdSede, "
        sql = sql & vbCrLf & "E.Città, "
        sql = sql & vbCrLf & "E.Indirizzo, "
        sql = sql & vbCrLf & "E.StatoOProvincia, "
        sql = sql & vbCrLf & "E.IdStato, "
        sql = sql & vbCrLf & "S.IdStato, "
        sql = sql & vbCrLf & "S.DescStato, "
        sql = sql & vbCrLf & "E.iddatainvio "
        sql = sql & vbCrLf & "FROM "
        sql = sql & vbCrLf & "elencosedi AS E left JOIN Stati AS S ON E.IdStato = S.IdStato "
        ' Only offices with an id above 1 that have no row in AreeGeograficheSede are listed,
        ' ordered by id. The left join keeps offices with no matching state.
        sql = sql & vbCrLf & "where E.IdSede > 1 and not  exists ( select idsede from AreeGeograficheSede as zZZ where zzz.idsede = e.idsede ) "
        sql = sql & vbCrLf & "order by "
        sql = sql & vbCrLf & "E.IdSede"

        Apri_Cs()
        Elenco = New DataTable
        Command = cs.CreateCommand
        Command.CommandText = sql
        ' The query text is kept in StringaExportXls.
        StringaExportXls = Command.CommandText
        Elenco.Clear()
        Elenco.Load(Command.ExecuteReader())
        Command.Dispose()

        DataGrid1.InitializeLifetimeService()

        Dim bs As New BindingSource(Elenco, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = bs
        If DataGrid1.DataSource IsNot Nothing Then
            For Each column As DataGridViewColumn In DataGrid1.Columns
                ' Wraps each existing header cell in an auto-filter header, keeping the current
                ' header.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid1.RowTemplate.Height = 19
        Cs_close(cs, Command)
        ' Column indexes follow the SELECT order: 0 IdSede, 1 Città, 2 Indirizzo, 3
        ' StatoOProvincia, 4 and 5 the two IdStato columns (hidden), 6 DescStato, 7 iddatainvio.
        DataGrid1.Columns(0).Visible = True
        DataGrid1.Columns(4).Visible = False
        DataGrid1.Columns(5).Visible = False

        ' Columns 1 to 6 are locked. Columns 0 and 7 stay editable because the grid itself is set
        ' ReadOnly False.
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


        On Error Resume Next
        DataGrid1.Rows(0).Selected = False
        ' Brings back the scroll offset and selected row saved by the last grid click. Errors are
        ' ignored if the row no longer exists.
        If Not IsNothing.IsNt(PosDgv1) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If

    End Sub
    Private Sub CreadblocaleStato_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        Back_Form()

    End Sub
    ''' <summary>
    ''' Id_LinguaClient chooses the label texts. Any code other than EN, ES, PO or FR falls to the
    ''' Italian texts.
    ''' </summary>
    Private Sub TraduciFormCreadblocaleStato()
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Label1.Text = "Branch"
                Label21.Text = "Create Local Office Database"
                Label3.Text = "Install Pay Slip"
                Label6.Text = "Update date"
                Label7.Text = "Do not send pay slips"
                Label8.Text = "Do not send any more financial statements"
            Case "ES"
                Label1.Text = "Rama"
                Label21.Text = "Crear DataBase de oficina local"
                Label3.Text = "Instalar Salario"
                Label6.Text = "Fecha de actualización"
                Label7.Text = "No enviar nóminas"
                Label8.Text = "No enviar más estados financieros"
            Case "PO"
                Label1.Text = "Filial"
                Label21.Text = "Criar DataBase de escritório local"
                Label3.Text = "Instalar Salário"
                Label6.Text = "Data de atualização"
                Label7.Text = "Não envie recibos de pagamento"
                Label8.Text = "Não envie mais demonstrações financeiras"
            Case "FR"
                Label1.Text = "Branche"
                Label21.Text = "Créer une DataBase de bureau local"
                Label3.Text = "Installer le Salaire"
                Label6.Text = "Date de Actualiser "
                Label7.Text = "Ne pas envoyer de Salaire"
                Label8.Text = "Ne plus envoyer d’états financiers"

            Case Else
                Label1.Text = "Sede"
                Label21.Text = "Crea DataBase Sede locale"
                Label3.Text = "Installa Pay Slip"
                Label6.Text = "Data aggiornamento"
                Label7.Text = "Non inviare le Buste paga"
                Label8.Text = "Non inviare piu' i Bilanci"
        End Select

    End Sub
End Class
