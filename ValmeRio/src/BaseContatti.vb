''' <summary>
''' Maintains the rows of the tipoanagrafica table, each pairing a description with an account from
''' conti and a linked value stored in idconto1. On load the account combo and the grid are filled;
''' double-clicking a grid row loads it into the editor through Visualizza, which sets C_Autonumber
''' and C_Conto. Salvataggio reads those two fields and checks C_Autonumber with IsNt to choose
''' between updating the loaded row and inserting one with the next id. Azzera resets both fields to
''' zero, and after a save Ridimensiona reloads the grid and restores the scroll position and
''' selection that Visualizza recorded.
''' </summary>
Friend Class BaseContatti
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Reassigned from cs.CreateCommand on every grid reload in Ridimensiona, so the instance
    ''' created here is replaced on first use.
    ''' </summary>
    Private Command As New SqlClient.SqlCommand
    Public WithEvents Elenco As New DataTable
    ''' <summary>
    ''' Holds the SQL text of the last grid load, written by Ridimensiona.
    ''' </summary>
    Private StringaExportDataGrid2 As String
    ''' <summary>
    ''' Id of the chosen account, set from the combo or from a grid row; Salvataggio refuses to save
    ''' when IsNt reports it empty.
    ''' </summary>
    Dim C_Conto As Double
    ''' <summary>
    ''' IdTipoAnagrafica of the row being edited; Azzera and Command3 reset it to zero before a new
    ''' entry.
    ''' </summary>
    Dim C_Autonumber As Double
    ''' <summary>
    ''' First visible row index and current row index captured by Visualizza, used by Ridimensiona
    ''' to put the grid back where it was after a reload.
    ''' </summary>
    Dim PosStart2 As Double
    Dim PosDgv2 As Double
    Private WithEvents ShowAllLabel As New System.Windows.Forms.ToolStripStatusLabel("Show &All")
    Private Sub Salvataggio()

        If IsNt(C_Conto) Then
            MsgBox(S_MancaConto)
            Errore = True
            Exit Sub
        End If
        If IsNt(Descrizione.Text) Then
            MsgBox(S_NonCompleto)
            Errore = True
            Exit Sub
        End If
        Id_Tipo = 0
        ' Any error from opening the recordset through Update jumps to resume_no, which shows the
        ' message, closes the recordset and sets Errore.
        On Error GoTo resume_no
        If Not IsNt(C_Autonumber) Then
            rrcd1.Open("Select * from tipoanagrafica  where IdTipoAnagrafica = " & C_Autonumber, cn, 1, 2)
        Else
            rrcd1.Open("Select * from tipoanagrafica  where IdTipoAnagrafica = 0", cn, 1, 2)
        End If
        ' When the query returns no row, a new record is started, and the id is then assigned
        ' below only if C_Autonumber is empty.
        If rrcd1.EOF Then rrcd1.AddNew()
        Dim Codice As Integer
        If IsNt(C_Autonumber) Then
            ' New id is the value F_MaxN returns for the column plus one, e.g. 25 gives 26.
            Codice = F_MaxN("tipoanagrafica", "IdTipoAnagrafica")
            Codice = Codice + 1
            rrcd1.Fields("idtipoanagrafica").Value = Codice
            Id_Tipo = rrcd1.Fields("idtipoanagrafica").Value
            rrcd1.Fields("idtipoanagrafica").Value = Id_Tipo
        End If
        ' Read back from the record so that in both the update and insert cases Id_Tipo holds the
        ' saved row's id, which Command2_Click checks.
        Id_Tipo = rrcd1.Fields("idtipoanagrafica").Value
        ' Only ids from 19 up get the typed description written; rows with lower ids keep the name
        ' already stored.
        If Id_Tipo >= 19 Then
            rrcd1.Fields("tipoanagrafe").Value = Descrizione.Text
        End If
        rrcd1.Fields("idconto").Value = C_Conto
        ' The second column is derived from the chosen account through Conto_Collegato rather than
        ' picked by the user.
        rrcd1.Fields("idconto1").Value = Conto_Collegato(rrcd1.Fields("idconto").Value)
        rrcd1.Update()
        ' The recordset is closed before Ridimensiona reloads the grid, so the reloaded grid
        ' includes the saved row.
        Close_rrcd()
        On Error GoTo 0
        Ridimensiona()
        Exit Sub
resume_no:
        MsgBox(Err.Description)
        Close_rrcd()
        Errore = True
    End Sub


    ''' <summary>
    ''' Errore is reset first because Salvataggio only ever sets it to True. An empty description
    ''' returns silently here, before Salvataggio could show its message; on success the
    ''' TabelleBustePaga form is loaded, the editor cleared and this form hidden.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        Errore = False
        If IsNt(Descrizione.Text) Then Exit Sub

        Salvataggio()
        If Not Errore Then
            If Not IsNt(Id_Tipo) Then
                LoadForm("TabelleBustePaga", True)
                Azzera()
                Me.Hide()
            Else
                Exit Sub
            End If
        Else
            Exit Sub
        End If


    End Sub

    ''' <summary>
    ''' Starts a new entry: with C_Autonumber at zero the next save inserts a row instead of
    ''' updating one.
    ''' </summary>
    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        C_Autonumber = 0
        Azzera()
        Descrizione.Focus()
    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Me.Close()
    End Sub

    Private Sub DataCombo3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo3.Enter
        ' Selecting all text on entry lets typing replace the current value.
        With DataCombo3
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DataCombo3_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo3.KeyPress
        ' Enter and Tab (character 9) are swallowed; focus moves to the save button only once an
        ' account has been chosen.
        If Asc(e.KeyChar) = Keys.Enter Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If IsNt(C_Conto) Then Exit Sub
            Command2.Focus()
        End If
    End Sub

    Private Sub DataCombo3_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles DataCombo3.KeyUp
        ' F8 without Shift reloads the combo with accounts whose name or report code contains the
        ' typed text, quotes doubled for the SQL literal. Unlike Load and F9, it excludes 'A.%'
        ' groups only when idmastro is 2.
        If e.KeyCode = Keys.F8 And e.Shift = 0 Then
            sql = "SELECT IdConto,ContoReport + ' ' +  NomeConto as NomeConto From Conti "
            sql = sql & vbCrLf & " where   (NomeConto like '%" & Replace(DataCombo3.Text, "'", "''") & "%'"
            sql = sql & vbCrLf & " OR Contoreport like '%" & Replace(DataCombo3.Text, "'", "''") & "%')"
            sql = sql & vbCrLf & " AND idprogetto = 10000001 "
            sql = sql & vbCrLf & " and idmastro between 2 and 3 "
            sql = sql & vbCrLf & " and not number = '0' "
            sql = sql & vbCrLf & " and not idgruppi like 'C.IV%' "
            sql = sql & vbCrLf & " and not (idgruppi like 'A.%' and idmastro =2) "


            ' Drops accounts that have a PartitaDoppia entry dated after Id_DataBilancio with
            ' IdContatto 0.
            sql = sql & vbCrLf & " " + " AND NOT EXISTS (SELECT IdConto "
            sql = sql & vbCrLf & " " + " From PartitaDoppia "
            sql = sql & vbCrLf & " " + " where "
            sql = sql & vbCrLf & "  DataTransazione > " + StringaData(Id_DataBilancio)
            sql = sql & vbCrLf & "  AND idConto = Conti.IdConto and IdContatto = 0)"

            sql = sql & vbCrLf & " ORDER BY NomeConto"
            CaricaCB(DataCombo3, sql, "NomeConto", "IdConto")
        End If
        ' F9 without Shift restores the unfiltered list, built with the same conditions as in
        ' Load.
        If e.KeyCode = Keys.F9 And e.Shift = 0 Then
            sql = "SELECT "
            sql = sql & vbCrLf & " IdConto"
            sql = sql & vbCrLf & " , (contoreport + ' ' + NomeConto) as NomeConto "
            sql = sql & vbCrLf & " FROM conti  "
            sql = sql & vbCrLf & " where idprogetto = 10000001 "
            sql = sql & vbCrLf & " and idmastro between 2 and 3 "
            sql = sql & vbCrLf & " and not number = '0' "
            sql = sql & vbCrLf & " and not idgruppi like 'C.IV%' "
            sql = sql & vbCrLf & " and not idgruppi like 'A.%' "

            sql = sql & vbCrLf & " " + " AND NOT EXISTS (SELECT IdConto "
            sql = sql & vbCrLf & " " + " From PartitaDoppia "
            sql = sql & vbCrLf & " " + " where "
            sql = sql & vbCrLf & "  DataTransazione > " + StringaData(Id_DataBilancio)
            sql = sql & vbCrLf & "  AND idConto = Conti.IdConto and IdContatto = 0)"

            sql = sql & vbCrLf & " order by nomeconto"
            CaricaCB(DataCombo3, sql, "NomeConto", "idconto")
        End If
    End Sub

    Private Sub DataCombo3_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles DataCombo3.SelectionChangeCommitted
        ' C_Conto is updated only on a committed choice; any error in this block jumps to the end
        ' and leaves C_Conto unchanged.
        If DataCombo3.SelectedValue Is Nothing Then
            Exit Sub
        Else
            On Error GoTo click_err
            C_Conto = DataCombo3.SelectedValue
            DataCombo3.Text = DataCombo3.GetItemText(DataCombo3.SelectedItem)
            Command2.Focus()
        End If
click_err:

    End Sub

    Private Sub DataGrid2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid2.DoubleClick
        Visualizza()
    End Sub

    Private Sub Descrizione_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Descrizione.Enter
        With Descrizione
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Descrizione_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Descrizione.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter or Tab moves focus to the account combo; the key itself is passed back unchanged
        ' and marked handled only when its code is 0.
        If KeyAscii = Keys.Enter Or KeyAscii = 9 Then
            DataCombo3.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub BaseContatti_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Order matters: labels are translated, the combo and grid filled, then the editor cleared
        ' to start in new-entry state.
        TraduciFormBaseContatti()

        sql = "SELECT "
        sql = sql & vbCrLf & " IdConto"
        sql = sql & vbCrLf & " , (contoreport + ' ' + NomeConto) as NomeConto "
        sql = sql & vbCrLf & " FROM conti  "
        sql = sql & vbCrLf & " where idprogetto = 10000001 "
        sql = sql & vbCrLf & " and idmastro between 2 and 3 "
        sql = sql & vbCrLf & " and not number = '0' "
        sql = sql & vbCrLf & " and not idgruppi like 'C.IV%' "
        sql = sql & vbCrLf & " and not idgruppi like 'A.%' "

        sql = sql & vbCrLf & " " + " AND NOT EXISTS (SELECT IdConto "
        sql = sql & vbCrLf & " " + " From PartitaDoppia "
        sql = sql & vbCrLf & " " + " where "
        sql = sql & vbCrLf & "  DataTransazione > " + StringaData(Id_DataBilancio)
        sql = sql & vbCrLf & "  AND idConto = Conti.IdConto and IdContatto = 0)"

        sql = sql & vbCrLf & " order by (contoreport + ' ' + NomeConto)"
        CaricaCB(DataCombo3, sql, "NomeConto", "idconto")
        Ridimensiona()
        Azzera()

    End Sub


    ''' <summary>
    ''' Reloads the grid from tipoanagrafica, left-joined to conti for the BLine text and to
    ''' gruppicoge through idconto1 for PDC, so rows with no matching account or group still appear.
    ''' </summary>
    Private Sub Ridimensiona()
        On Error GoTo resume_no
        sql = "SELECT "
        sql = sql & vbCrLf & " T.IdTipoAnagrafica,"
        sql = sql & vbCrLf & " T.TipoAnagrafe, "
        sql = sql & vbCrLf & " C.ContoReport+ ' ' + C.NomeConto  as BLine,gruppicoge.dettagli as PDC , "
        sql = sql & vbCrLf & " T.idconto,T.idconto1,gruppicoge.idgruppo "
        sql = sql & vbCrLf & "  "
        sql = sql & vbCrLf & " FROM "
        sql = sql + vbCrLf + " (tipoanagrafica AS T left join conti AS C  on T.idconto=C.idconto) "
        sql = sql + vbCrLf + " left join gruppicoge on T.idconto1 = gruppicoge.idgruppo "
        sql = sql + vbCrLf + " order by T.IdTipoAnagrafica"
        Apri_Cs()

        Dim DataTable1 As New DataTable

        Command = cs.CreateCommand()
        Command.CommandText = sql
        StringaExportDataGrid2 = Command.CommandText

        DataTable1.Clear()
        DataTable1.Load(Command.ExecuteReader)

        Command.Dispose()


        DataGrid2.InitializeLifetimeService()
        Dim bs As New BindingSource(DataTable1, Nothing)
        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = bs


        If DataGrid2.DataSource IsNot Nothing Then
            For Each c As DataGridViewColumn In DataGrid2.Columns
                ' Each column header is wrapped in an auto-filter header cell, keeping its
                ' existing header content.
                c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)
                c.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next
        End If

        DataGrid2.AutoResizeColumns()

        DataGrid2.RowTemplate.Height = 19

        Cs_close(cs, Command)

        DataGrid2.ReadOnly = True

        ' Columns are, in order, IdTipoAnagrafica, TipoAnagrafe, BLine, PDC, idconto, idconto1,
        ' idgruppo; hiding index 0 and 4 onward leaves only description, BLine and PDC visible.
        DataGrid2.Columns.Item(0).Visible = False
        For i = 4 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns.Item(i).Visible = False
        Next i
        For i = 0 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns.Item(i).ReadOnly = True
        Next
        ' Stored indexes may exceed the reloaded row count, so each restore step that fails is
        ' skipped rather than aborting.
        On Error Resume Next
        If Not IsNt(PosDgv2) Then
            DataGrid2.FirstDisplayedScrollingRowIndex = PosStart2
            DataGrid2.Rows(DataGrid2.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid2.Rows(0).Selected = False
            DataGrid2.Rows(PosDgv2).Selected = True
        End If
resume_no:

    End Sub

    ''' <summary>
    ''' Clears the edit state and re-enables the description box, which Visualizza locks for rows
    ''' with ids below 19.
    ''' </summary>
    Private Sub Azzera()

        C_Autonumber = 0
        C_Conto = 0

        Descrizione.Enabled = True
        Descrizione.ReadOnly = False

        Descrizione.BackColor = System.Drawing.ColorTranslator.FromOle(-2147483643)

        Descrizione.Text = ""

        DataCombo3.Text = ""

    End Sub
    Private Sub Visualizza()
        If IsNt(DataGrid2.RowCount) Then

            Exit Sub
        End If

        On Error GoTo click_err
        ' Positions are saved here so Ridimensiona can restore them after a later save reloads the
        ' grid.
        PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv2 = DataGrid2.CurrentRow.Index
        Dim riga As DataGridViewRow = DataGrid2.Rows(DataGrid2.CurrentRow.Index)


        ' Cells are read by column name, so they work even though idconto and the id column are
        ' hidden.
        C_Autonumber = riga.Cells("idtipoanagrafica").Value
        Descrizione.Text = riga.Cells("tipoanagrafe").Value


        C_Conto = riga.Cells("idconto").Value
        riga = Nothing
        ' The combo shows the account text looked up by id; C_Conto already holds the id, so no
        ' item needs selecting.
        DataCombo3.Text = CaricaValore("conti", "contoreport + ' ' +nomeconto as NomeConto", "idconto", C_Conto)

        ' Rows below id 19 get a locked description, matching Salvataggio, which writes the
        ' description only from id 19 up, and focus goes straight to the account.
        If C_Autonumber < 19 Then
            Descrizione.Enabled = False
            Descrizione.ReadOnly = True
            Descrizione.BackColor = System.Drawing.ColorTranslator.FromOle(12648447)
            DataCombo3.Focus()
        Else
            Descrizione.Enabled = True
            Descrizione.ReadOnly = False

            Descrizione.BackColor = System.Drawing.ColorTranslator.FromOle(-2147483643)

            Descrizione.Focus()
        End If

' Any error, such as no current row, lands here and leaves the editor partly filled.
click_err:

    End Sub
    Private Sub BaseContatti_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Runs Back_Form whenever this form closes, whichever control closed it.
        Back_Form()
    End Sub
    Private Sub DataGrid2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid2.KeyUp
        Dim Keycode As Short = eventArgs.KeyCode
        ' Any error while resizing is skipped silently.
        On Error GoTo resume_no
        If DataGrid2 Is Nothing Then Exit Sub
        If Keycode = 123 Then
            ' F12 puts the height of the rows shown, and of rows created later, back to 19.
            DataGrid2.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid2.Rows
                r.Height = 19
            Next
        End If
resume_no:
    End Sub
    Private Sub TraduciFormBaseContatti()
        On Error GoTo resume_no
        ' Sets the three captions for the client language; any code not listed falls through to
        ' the Else texts.
        Select Case Id_LinguaClient
            Case "EN"
                Label10.Text = "Budget Item"
                Label12.Text = "Description"
                Label21.Text = "Classification Deb/Creditor"

            Case "ES"
                Label10.Text = "Artículos presupuestarios"
                Label12.Text = "Descripción"
                Label21.Text = "Clasificación Deu/Acreedore"

            Case "PO"
                Label10.Text = "Itens de orçamento"
                Label12.Text = "Descrição"
                Label21.Text = "Cre/Devedores Classificação"

            Case "FR"
                Label10.Text = "Postes budgétaires"
                Label12.Text = "Description"
                Label21.Text = "Classification des Déb/Créancier"

            Case Else
                Label10.Text = "Budget Item"
                Label12.Text = "Descrizione"
                Label21.Text = "Classificazione Contatti"

        End Select

resume_no:
    End Sub
End Class
