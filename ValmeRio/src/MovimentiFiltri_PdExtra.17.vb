' Runs a filter form over ledger movements. On load it copies the Id_ presets set beforehand into
' the shared C_ filter variables and fills the lookup combos; Ripeti marks that a preset exists,
' so the first activation calls VisualizzaFiltri and then Ridimensiona or RidimensionaSaldi. Each
' combo handler updates one C_ variable and calls VisualizzaFiltri. The buttons switch between the
' movement grid (DataGrid1) and the balance grid (DataGrid2), and pick the Loco variants when
' CheckBox5 or CheckBox6 is ticked. State travels through shared variables such as C_*, Ripeti,
' sql and NomeContabilità, so Load must run before Activated reads them.
Partial Friend Class MovimentiFiltri_PdExtra
    Inherits System.Windows.Forms.Form

    ' The handlers of MovimentiFiltri_Pd for the controls this form shares with it, less
    ' the views it lacks (AICS, analysis, errors).
    Private Sub MovimentiFiltri_PdExtra_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' With Resume Next, a failing step below, such as a combo query, is skipped and loading
        ' carries on with the next line.
        On Error Resume Next
        ComboLingua.Visible = False
        ' The hidden ComboLingua is given the client language code before the translation routine
        ' runs.
        ComboLingua.Text = Id_LinguaClient
        TraduciFormMovimentiFiltri_PdExtra()

        DataGrid2.Visible = True
        DataGrid1.Visible = False
        DataGrid3.Visible = False
        ' Each grid fills the form less a 25-pixel right margin and a 50-pixel bottom margin. Abs
        ' keeps the size positive when the form is narrower than the grid's offset: Width 300 and
        ' Left 400 give Abs(300 - 25 - 400) = 125 rather than -125.
        DataGrid1.Width = System.Math.Abs(Me.Width - 25 - DataGrid1.Left)
        DataGrid1.Height = System.Math.Abs(Me.Height - DataGrid1.Top - 50)
        DataGrid2.Width = System.Math.Abs(Me.Width - 25 - DataGrid2.Left)
        DataGrid2.Height = System.Math.Abs(Me.Height - DataGrid2.Top - 50)
        DataGrid3.Width = System.Math.Abs(Me.Width - 25 - DataGrid3.Left)
        DataGrid3.Height = System.Math.Abs(Me.Height - DataGrid3.Top - 50)


        ' Zero is the same value Command3 uses to clear each of these filters.
        C_Sede = 0

        C_tipo = 0

        C_SedeCompetenza = 0

        C_Fornitore = 0

        C_Sede = 0

        C_Valuta = 0
        ' Ripeti becomes True only when at least one of the Id_ presets below is not empty.
        ' Activated checks it to run the listing once.
        Ripeti = False


        ' C_gruppoMastro is either taken from Id_gruppoMastro or forced to zero. The later presets
        ' have no Else, so their C_ value stays as it was when the matching Id_ is empty.
        If IsNt(Id_gruppoMastro) = False Then
            C_gruppoMastro = Id_gruppoMastro
            Ripeti = True
        Else
            C_gruppoMastro = 0
        End If

        Pos2 = 0


        ' The balance and fiscal-year dates are read once for each load of the form.
        C_DataBilancio = F_DataBilancio()
        C_DataEsercizio = F_DataEsercizio()


        If IsNt(Id_conto) = False Then
            C_Conto = Id_conto
            Ripeti = True
        End If

        If IsNt(Id_Progetto) = False Then
            C_Progetto = Id_Progetto
            Ripeti = True
        End If

        If IsNt(Id_Fornitore) = False Then
            C_Fornitore = Id_Fornitore
            Ripeti = True
        End If

        If IsNt(Id_SedeAmm) = False Then
            C_SedeAmm = Id_SedeAmm
            Ripeti = True
        End If

        If IsNt(Id_SedeCompetenza) = False Then
            C_SedeCompetenza = Id_SedeCompetenza
            Ripeti = True

        End If


        If IsNt(Id_Valuta) = False Then
            C_Valuta = Id_Valuta
            Ripeti = True
        End If

        If IsNt(N_Badge) = False Then
            C_Badge = N_Badge
            Ripeti = True
        End If

        If IsNt(Id_gruppoMastro) = False Then
            C_gruppoMastro = Id_gruppoMastro
            Ripeti = True
        End If

        ' At this point all three grids are hidden; Command2 decides which one is shown.
        DataGrid2.Visible = False


        CaricaPConti()
        CaricaIdFornitori()


        ' CaricaCB1 takes the combo, the query, the display column and the value column, in that
        ' order, as every call here shows.
        sql = "SELECT  TitoloBreve,ID From progetti ORDER BY TitoloBreve"
        CaricaCB1(DataCombo1, sql, "TitoloBreve", "ID")


        ' Only branches that appear as idsede on at least one partitadoppia row are offered. The
        ' two queries below apply the same test to idsedeamm and idsedecompetenza.
        sql = "SELECT  "
        sql = sql & vbCrLf & " Idsede, "
        sql = sql & vbCrLf & " città "
        sql = sql & vbCrLf & " From elencosedi "
        sql = sql & vbCrLf & " where exists(Select idsede from partitadoppia where idsede = elencosedi.idsede)"
        sql = sql & vbCrLf & " ORDER BY città"
        CaricaCB1(DCSede, sql, "Città", "IdSede")


        sql = "SELECT  "
        sql = sql & vbCrLf & " Idsede, "
        sql = sql & vbCrLf & " città "
        sql = sql & vbCrLf & " From elencosedi "
        sql = sql & vbCrLf & " where exists(Select idsedeamm from partitadoppia where idsedeamm = elencosedi.idsede)"
        sql = sql & vbCrLf & " ORDER BY città"
        CaricaCB1(DCSedeAmm, sql, "Città", "IdSede")


        sql = "SELECT  "
        sql = sql & vbCrLf & " Idsede, "
        sql = sql & vbCrLf & " città "
        sql = sql & vbCrLf & " From elencosedi "
        sql = sql & vbCrLf & " where exists(Select idsedecompetenza from partitadoppia where idsedecompetenza = elencosedi.idsede)"
        sql = sql & vbCrLf & " ORDER BY città"
        CaricaCB1(DCSedeComp, sql, "Città", "IdSede")


        ' Registry types, whose chosen value becomes C_tipo and narrows the contact lists.
        sql = "SELECT TipoAnagrafica.IdTipoAnagrafica, TipoAnagrafica.TipoAnagrafe From TipoAnagrafica ORDER BY TipoAnagrafica.TipoAnagrafe"
        CaricaCB1(DcTipo1, sql, "TipoAnagrafe", "IdTipoAnagrafica")

        ' Only currencies used on the entries of the ledger that the opening form named
        ' (NomeContabilità) are listed. The LEFT JOIN keeps a currency id even when valute has no
        ' matching row. Its description is then null.
        sql = " SELECT  " & NomeContabilità & " .IdValuta, "
        sql = sql & vbCrLf & " valute.Descrizione"
        sql = sql & vbCrLf & " FROM " & NomeContabilità & "  left JOIN"
        sql = sql & vbCrLf & " valute ON valute.Id = " & NomeContabilità & " .IdValuta"
        sql = sql & vbCrLf & " GROUP BY " & NomeContabilità & " .IdValuta, valute.Descrizione"
        sql = sql & vbCrLf & " ORDER BY valute.Descrizione"
        ' The value column is IdValuta. A currency with no valute row therefore still has an id,
        ' but its text is empty.
        CaricaCB1(DCValute, sql, "Descrizione", "IdValuta")

        On Error Resume Next



    End Sub
    ''' <summary>
    ''' Activated fires each time the form regains focus. Ripeti is cleared first, so the work below
    ''' runs once per load; Command3 also clears it.
    ''' </summary>
    Private Sub MovimentiFiltri_PdExtra_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        If Ripeti = True Then
            Ripeti = False

            ' The two closing-account ids are read before VisualizzaFiltri and the listing.
            C_ChiusuraP = Id_contoChiusuraP()
            C_ChiusuraE = Id_contoChiusuraE()

            VisualizzaFiltri()


            ' Check13 chooses between the balance listing and the movement listing.
            If Check13.CheckState = CheckState.Checked Then

                RidimensionaSaldi()

            Else
                Ridimensiona()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Keeps Label21 across the top and the grids at the same margins as Load, then calls
    ''' VisualizzaFiltri again after every resize.
    ''' </summary>
    Private Sub MovimentiFiltri_PdExtra_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        On Error Resume Next
        Label21.Width = Me.Width

        ' Only X, Y and Width are specified, so the height argument of 0 is ignored and Label21
        ' keeps its height.
        Label21.SetBounds(0, 0, Me.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
        DataGrid1.Width = System.Math.Abs(Me.Width - 25 - DataGrid1.Left)
        DataGrid1.Height = System.Math.Abs(Me.Height - DataGrid1.Top - 50)
        DataGrid2.Width = System.Math.Abs(Me.Width - 25 - DataGrid2.Left)
        DataGrid2.Height = System.Math.Abs(Me.Height - DataGrid2.Top - 50)
        DataGrid3.Width = System.Math.Abs(Me.Width - 25 - DataGrid3.Left)
        DataGrid3.Height = System.Math.Abs(Me.Height - DataGrid3.Top - 50)

        VisualizzaFiltri()

    End Sub
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click, Check13.Click
        ' Shows the balances (Check13) or the movements, local ones when CheckBox5 or CheckBox6 asks
        ' for them, as MovimentiFiltri_Pd's Command2 does.
        If IsNt(DataInizio.Text) Then DataInizio.Text = Id_DataEsercizio
        ' Only the grid for the chosen listing is left visible.
        If Check13.CheckState = CheckState.Checked Then
            DataGrid1.Visible = False
            DataGrid2.Visible = True
            DataGrid3.Visible = False
            If CheckBox5.CheckState = CheckState.Checked Or CheckBox6.CheckState = CheckState.Checked Then
                RidimensionaSaldiLoco()
            Else
                RidimensionaSaldi()
            End If
        Else
            DataGrid1.Visible = True
            DataGrid2.Visible = False
            DataGrid3.Visible = False
            If CheckBox5.CheckState = CheckState.Checked Or CheckBox6.CheckState = CheckState.Checked Then
                RidimensionaLoco()
            Else
                Ridimensiona()
            End If
        End If
    End Sub
	''' <summary>
	''' Clears the filter string, every C_ filter, the local totals, the filter check boxes and the
	''' text fields. It then applies the conto, progetto and fornitore presets again, so those three
	''' survive a reset when the opening form set them.
	''' </summary>
	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
		Str_Filtri = ""
		Ripeti = False
		F_FiltraInroiti = False
		C_Progetto = 0
		Pagato_locale = 0
		Ricevuto_locale = 0
		Saldo_locale = 0
		C_Valuta = 0
		C_gruppoMastro = 0
		C_SedeFiltra = 0
		C_Badge = ""
		C_Fornitore = 0
		C_Conto = 0
		C_tipo = 0
		C_Sede = 0
		C_SedeAmm = 0
		C_Fornitore = 0
		C_SedeCompetenza = 0
		C_SedeAmm = 0
		C_Progetto = 0
		C_Valuta = 0
		C_gruppoMastro = 0
		C_SedeFiltra = 0
		C_Fornitore = 0
		SVal = 0
		CheckBox1.CheckState = System.Windows.Forms.CheckState.Unchecked
		CheckBox2.CheckState = System.Windows.Forms.CheckState.Unchecked
		CheckBox5.CheckState = System.Windows.Forms.CheckState.Unchecked
		CheckBox6.CheckState = System.Windows.Forms.CheckState.Unchecked
		CheckBox7.CheckState = System.Windows.Forms.CheckState.Unchecked
		CheckBox8.CheckState = System.Windows.Forms.CheckState.Unchecked
		CheckBox10.CheckState = System.Windows.Forms.CheckState.Unchecked
		Check5.CheckState = System.Windows.Forms.CheckState.Unchecked
		Check6.CheckState = System.Windows.Forms.CheckState.Unchecked
		CheckBox3.CheckState = System.Windows.Forms.CheckState.Unchecked
		ComboBox1.Text = ""
		Text1.Text = ""
		N_Fine.Text = ""
		N_Inizio.Text = ""
        AvereRendiconto.Text = ""
        If Not IsNt(Id_conto) Then C_Conto = Id_conto
        If Not IsNt(Id_Progetto) Then C_Progetto = Id_Progetto
        If Not IsNt(Id_Fornitore) Then C_Fornitore = Id_Fornitore
		' SaldoR gets the literal text "0,00" with a comma as decimal separator; it is not
		' formatted from a number.
		SaldoR.Text = "0,00"
		
		VisualizzaFiltri()
		
		' Both grids are bound to one new, empty table through a single BindingSource, so they
		' show no rows. DataGrid1 ends editable and DataGrid2 read-only.
		Dim dt2 As DataTable = New DataTable
		
		dt2.Clear()
		
		DataGrid1.InitializeLifetimeService()
        DataGrid1.ReadOnly = False
		DataGrid2.InitializeLifetimeService()
		DataGrid2.ReadOnly = False
        Dim Data0 As New BindingSource(dt2, Nothing)

        DataGrid1.DataSource = Data0
        DataGrid2.DataSource = Data0

        DataGrid1.ReadOnly = False
        DataGrid2.ReadOnly = True
		
	End Sub
    Private Sub Command8_Click(eventSender As Object, eventArgs As EventArgs) Handles Command8.Click
        ' The grid checked is the one Check13 selects for display. The routine exits with a
        ' message when IsNt reports its row count empty.
        If Check13.CheckState = CheckState.Checked Then
            If DataGrid2 Is Nothing Or IsNt(DataGrid2.Rows.Count) Then
                MsgBox("No data to export")
                Exit Sub
            End If
        Else
            If DataGrid1 Is Nothing Or IsNt(DataGrid1.Rows.Count) Then
                MsgBox("Error - Datagrid is Nothing")
                Exit Sub
            End If
        End If
        ' From here, errors jump to errore, which shows the message and resumes at the next
        ' statement, so a failing step does not stop the rest of the export.
        On Error GoTo errore
        ' The workbook used is ExpForm.xlsx in the folder named by NomeFolderTemp.
        Call GetExcel(NomeFolderTemp & "\ExpForm.xlsx")
        MyXl.Application.Visible = True
        Call FocusSheet("ExpForm")
        If Check13.CheckState = CheckState.Checked Then
            ' The whole grid goes to the clipboard and is pasted at A1. Column A is then deleted
            ' with a left shift, so the sheet starts from the second pasted column.
            DataGrid2.SelectAll()
            Clipboard.SetDataObject(DataGrid2.GetClipboardContent())
            xlSheet.Range("A1").Activate()
            xlSheet.Paste()
            xlSheet.Cells.Select()
            ' Rows are first set to 14.4 points, then the column and row AutoFit calls size them
            ' to their content.
            xlSheet.Cells.RowHeight = 14.4
            xlSheet.Cells.EntireColumn.AutoFit()
            xlSheet.Cells.EntireRow.AutoFit()
            xlSheet.Columns("A:A").Select
            MyXl.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToLeft)
        Else
            DataGrid1.SelectAll()
            Clipboard.SetDataObject(DataGrid1.GetClipboardContent())
            xlSheet.Range("A1").Activate()
            xlSheet.Paste()
            xlSheet.Cells.Select()
            xlSheet.Cells.RowHeight = 14.4
            xlSheet.Cells.EntireColumn.AutoFit()
            xlSheet.Cells.EntireRow.AutoFit()
            xlSheet.Columns("A:A").Select
            MyXl.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToLeft)
        End If
        ' The workbook is saved under this form's name.
        Call SalvaXls(Me.Name)
        Exit Sub
errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Clicks on the text columns open the cell for editing. A click on the spunta column writes
    ''' the new check value to the database and reloads the listing. Because Like is given no
    ''' wildcard, it matches only the exact name NrPr.
    ''' </summary>
    Private Sub DataGrid1_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGrid1.CellMouseClick
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub

        'Questa if mi aiuta a verificare se dopo un filtro ho risultati, altrimenti esce senza fare nulla
        If IsNothing.IsNt(DataGrid1.Rows.Count) Then Exit Sub

        Dim c_Col As String = DataGrid1.Columns(e.ColumnIndex).Name

        If c_Col = "Datareport" Or c_Col = "Description" Then
            DataGrid1.BeginEdit(True)
        ElseIf c_Col = "Ref_Nr" Or c_Col = "DataFattura" Or c_Col = "NumeroFatturaAcquisto" Then
            DataGrid1.BeginEdit(True)
        ElseIf c_Col = "NrRes" Or c_Col Like "NrPr" Then
            DataGrid1.BeginEdit(True)
        ElseIf c_Col = "Badge" Then
            DataGrid1.BeginEdit(True)
        ElseIf LCase(c_Col) = "spunta" Then
            ' A click on the header row has RowIndex -1 and does nothing.
            If e.RowIndex < 0 Then Exit Sub
            ' When any error filter is ticked, a click on the check column changes nothing: no
            ' database write and no resize.
            ' Sino is the value written to the Spunta column for the clicked row's transaction.
            Dim Sino As Integer = CaricaValoriControlli.ControllaCheckCell(DataGrid1, e.ColumnIndex)
            ' The scroll position and the current row are saved in shared variables before the
            ' write and the reload below.
            PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
            PosDgv1 = DataGrid1.CurrentRow.Index
            ' The update targets the table named by NomeContabilità and keys on idtransazione, so
            ' every row of that transaction gets the same Spunta value.
            sql = "update " & NomeContabilità & " set Spunta= " & Sino
            sql = sql & vbCrLf & " where  idtransazione=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idtransazione").Value
            ' Err is cleared so that only a failure of Execute is caught. On failure a message is
            ' shown and the listing is not reloaded.
            Err.Clear()
            cn.Execute(sql)
            If Err.Number <> 0 Then
                MsgBox(Err.Description, MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            On Error Resume Next
            ' Ticking CheckBox5 or CheckBox6 selects the local-currency reload.
            If CheckBox5.CheckState = CheckState.Checked Or
                                CheckBox6.CheckState = CheckState.Checked Or
                                CheckBox6.CheckState = CheckState.Checked Then
                RidimensionaLoco()
            Else
                Ridimensiona()
            End If
        End If
    End Sub
	''' <summary>
	''' Clears F_FiltraInroiti before closing the form.
	''' </summary>
	Private Sub Command18_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command18.Click
		F_FiltraInroiti = False
		Me.Close()
	End Sub
	''' <summary>
	''' Opens Sm_Conti for the transaction on the current row. NomeContabilità is set to
	''' PartitaDoppiaExtra for later use, including this form's Spunta update and currency query.
	''' The form is hidden rather than closed, so its filters stay in place.
	''' </summary>
	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		If IsNt(DataGrid1.Rows.Count) Then Exit Sub
		On Error Resume Next
		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = DataGrid1.CurrentRow.Index
		
		' A row with an empty transaction number opens nothing.
		If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value) Then Exit Sub
		N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
		Sede_Passaggio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value
		NomeContabilità = "PartitaDoppiaExtra"
		
		
		On Error Resume Next
		LoadForm("Sm_Conti", True)
		Me.Hide()
	End Sub
    ''' <summary>
    ''' Reloads the account list on entry and selects all text, so typing replaces it.
    ''' </summary>
    Private Sub DataBItem_Enter(eventSender As Object, eventArgs As EventArgs) Handles DataBItem.Enter
        Call CaricaBItem()
        With DataBItem
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub DataBItem_KeyPress(eventSender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles DataBItem.KeyPress
        ' Key code 13 (Enter) is marked handled and reruns the filter.
        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            VisualizzaFiltri()
        End If
    End Sub
    Private Sub DataBItem_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataBItem.KeyUp
        ' Delete without Shift clears the account filter. F9 without Shift reloads the list and
        ' reruns the filter.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
            C_Conto = 0
            VisualizzaFiltri()
        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
            Call CaricaBItem()
            VisualizzaFiltri()
        End If
    End Sub
    Private Sub DataBItem_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataBItem.SelectionChangeCommitted
        If DataBItem.SelectedValue Is Nothing Then Return
        ' The selected value is converted to Double before it becomes the account filter.
        C_Conto = CDbl(DataBItem.SelectedValue)
        DataBItem.Text = DataBItem.GetItemText(DataBItem.SelectedItem)
        VisualizzaFiltri()
    End Sub
    ''' <summary>
    ''' On entry, the supplier list is reloaded and the box shows the current supplier. When no
    ''' supplier is set but a badge is, the name is found from the badge instead.
    ''' </summary>
    Private Sub DataContatti_Enter(eventSender As Object, eventArgs As EventArgs) Handles DataContatti.Enter
        CaricaIdFornitori()
        VisualizzaFiltri()
        ' When Badge is null the concatenation is null, so coalesce falls back to the company name
        ' alone.
        DataContatti.Text = CaricaValore("contatti", "coalesce(NomeSocietà + ' ' + Badge, NomeSocietà)", "idcontatto", C_Fornitore)
        If Not IsNt(C_Badge) And IsNt(C_Fornitore) Then
            DataContatti.Text = CaricaLikeValore("contatti", "NomeSocietà + ' ' + Badge", "badge", C_Badge)
        End If
        With DataContatti
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub DataContatti_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles DataContatti.KeyPress
        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            ' The badge is read again from the chosen supplier, and is left empty when no supplier
            ' is set.
            C_Badge = ""
            If Not IsNt(C_Fornitore) Then
                C_Badge = CaricaValore("contatti", "badge", "idcontatto", C_Fornitore)
            End If
            VisualizzaFiltri()
        End If
    End Sub
    Private Sub DataContatti_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataContatti.KeyUp
        On Error Resume Next
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " C.IdContatto, "
            sql = sql & vbCrLf & " case when NomeSocietà + ' ' + C.Badge is null THEN NomeSocietà else NomeSocietà  + ' ' + C.Badge end As nomesocietà "
            sql = sql & vbCrLf & " From contatti C "
            ' The query built above has no where, so InStr returns 0. The code then adds where and
            ' jumps to acapo, skipping the and line.
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo acapo
            End If
            sql = sql & vbCrLf & " and "
acapo:
            ' The typed text is run through Controlla_Likestringa and matched against the name,
            ' the badge, or the two joined with a space.
            sql = sql & vbCrLf & " (nomesocietà like '%" & Controlla_Likestringa(DataContatti.Text) & "%' "
            sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa(DataContatti.Text) & "%' "
            sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa(DataContatti.Text) & "%' )"
            ' When a registry type is chosen, it narrows the search with an extra AND.
            If Not IsNt(C_tipo) Then
                sql = sql & vbCrLf & " and IdTipoAnagrafica =  " & C_tipo
            End If
            sql = sql & vbCrLf & " ORDER BY NomeSocietà "
            Call CaricaCB1(DataContatti, sql, "nomesocietà", "IdContatto")
            VisualizzaFiltri()
            With DataContatti
                .Select(0, Len(.Text))
            End With
        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " C.IdContatto, "
            sql = sql & vbCrLf & " case when NomeSocietà + ' ' + C.Badge is null THEN NomeSocietà else NomeSocietà  + ' ' + C.Badge end As nomesocietà "
            sql = sql & vbCrLf & " From contatti C "
            ' In the full F9 list, the registry type is the only WHERE condition.
            If Not IsNt(C_tipo) Then
                sql = sql & vbCrLf & " where IdTipoAnagrafica =  " & C_tipo
            End If
            sql = sql & vbCrLf & " ORDER BY NomeSocietà "
            Call CaricaCB1(DataContatti, sql, "nomesocietà", "IdContatto")
            VisualizzaFiltri()
            With DataContatti
                .Select(0, Len(.Text))
            End With
        End If
        ' Back or Delete clears the supplier and badge whether or not Shift is held, so each
        ' backspace while typing also drops the filter.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Back Or eventArgs.KeyCode = System.Windows.Forms.Keys.Delete Then
            C_Fornitore = 0
            C_Badge = ""
            VisualizzaFiltri()
        End If
    End Sub
    Private Sub DataContatti_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataContatti.SelectionChangeCommitted
        If DataContatti.SelectedValue Is Nothing Then
            Exit Sub
        End If
        ' The supplier id is converted to Double. The badge and the shown name are then read again
        ' from contatti for that id.
        C_Fornitore = CDbl(DataContatti.SelectedValue)
        DataContatti.Text = DataContatti.GetItemText(DataContatti.SelectedItem)
        On Error Resume Next
        C_Badge = ""
        If Not IsNt(C_Fornitore) Then
            C_Badge = CaricaValore("contatti", "badge", "idcontatto", C_Fornitore)
        End If
        DataContatti.Text = CaricaValore("contatti", "coalesce(NomeSocietà + ' ' + Badge, NomeSocietà)", "idcontatto", C_Fornitore)
        If Not IsNt(C_Badge) And IsNt(C_Fornitore) Then
            DataContatti.Text = CaricaLikeValore("contatti", "NomeSocietà + ' ' + Badge", "badge", C_Badge)
        End If
        VisualizzaFiltri()
    End Sub
    ''' <summary>
    ''' Reruns the filter on entry and selects the text, so typing replaces it.
    ''' </summary>
    Private Sub DataConti_Enter(eventSender As Object, eventArgs As EventArgs) Handles DataConti.Enter
        VisualizzaFiltri()
        With DataConti
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub DataConti_KeyPress(eventSender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles DataConti.KeyPress
        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            VisualizzaFiltri()
            ' After Enter, focus moves on to DataCombo1.
            DataCombo1.Focus()
        End If
    End Sub
    Private Sub DataConti_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataConti.KeyUp
        On Error Resume Next
        ' Delete without Shift clears the group filter and reloads the account list through
        ' CaricaBItem.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
            C_gruppoMastro = 0
            Call CaricaBItem()
        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
            ' Groups whose number1 is zero are never listed. The base query already contains
            ' where, so InStr is non-zero and ' and (' is appended; the parenthesis closes after
            ' the budgetitem test.
            sql = "Select idgruppo, budgetitem +'  '+ Dettagli as nomeconto from gruppicoge where not number1 =0 "
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo acapo
            End If
            sql = sql & vbCrLf & " and ("

acapo:
            sql = sql & vbCrLf & " Dettagli like '%" & Controlla_Likestringa(DataConti.Text) & "%' "
            sql = sql & vbCrLf & " or  budgetitem like '%" & Controlla_Likestringa(DataConti.Text) & "%' )"
            sql = sql & vbCrLf & "  order by budgetitem +'  '+ Dettagli "
            Call CaricaCB1(DataConti, sql, "nomeconto", "idgruppo")
            On Error Resume Next
            ' After the list loads, the text is reset to the description of the current
            ' C_gruppoMastro, built as dettagli then budgetitem.
            DataConti.Text = CaricaValore("gruppicoge", "dettagli + ' ' + budgetitem", "idgruppo", C_gruppoMastro)
            With DataConti
                .Select(0, Len(.Text))
            End With
        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
            sql = "Select idgruppo, budgetitem +'  '+ Dettagli as nomeconto from gruppicoge where not number1 =0 "
            sql = sql & vbCrLf & "  order by budgetitem +'  '+ Dettagli "
            Call CaricaCB1(DataConti, sql, "nomeconto", "idgruppo")
            On Error Resume Next
            DataConti.Text = CaricaValore("gruppicoge", "dettagli + ' ' + budgetitem", "idgruppo", C_gruppoMastro)
            With DataConti
                .Select(0, Len(.Text))
            End With
        End If
    End Sub
    Private Sub DataConti_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataConti.SelectionChangeCommitted
        If DataConti.SelectedValue Is Nothing Then Return
        ' The group id is converted to Double, the filter is applied, and focus moves to
        ' DataCombo1.
        C_gruppoMastro = CDbl(DataConti.SelectedValue)
        DataConti.Text = DataConti.GetItemText(DataConti.SelectedItem)
        VisualizzaFiltri()
        DataCombo1.Focus()
    End Sub
	Private Sub DCTipo1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcTipo1.Enter
		With DcTipo1
			.Select(0, Len(.Text))
		End With
	End Sub
	Private Sub DCTipo1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcTipo1.KeyPress
		' Enter (13) or Tab (9) reloads the supplier list for the current type and reruns the
		' filter.
		Dim KeyAscii As Short = Asc(e.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			e.Handled = True
			CaricaIdFornitori()
			VisualizzaFiltri()
		End If
	End Sub
	Private Sub DCTipo1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcTipo1.KeyUp
		Dim Keycode As Short = eventArgs.KeyCode
		' Delete clears C_tipo but does not rerun the filter; the next list load or filter call
		' picks up the change.
		If Keycode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
			C_tipo = 0
		End If
	End Sub
	Private Sub DCTipo1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcTipo1.SelectionChangeCommitted
		If DcTipo1.SelectedValue Is Nothing Then Return
		' The value is assigned without conversion. The supplier list is reloaded so it follows
		' the chosen type.
		C_tipo = DcTipo1.SelectedValue
		DcTipo1.Text = DcTipo1.GetItemText(DcTipo1.SelectedItem)
		CaricaIdFornitori()
		VisualizzaFiltri()
	End Sub
End Class
