' Maintains the AreeGeografiche table, where each row ties a geographic area (an id and a
' description) to a main branch and a branch, and shows those rows in DataGridCoord joined to
' elencosedi and Stati. The user fills three combos in order: area, main branch, branch. Picking a
' branch, or pressing Enter on it, calls Salvataggio, which writes the row, refreshes the state
' columns, runs ControllaCoordinamento and reloads the grid. The ids the form works on live in
' C_Area, C_SedeP, C_Sede and C_Autonumber, which the combos, the grid double-click, the clear
' button and the delete button set and reset. A double-click also records the grid position so
' that RidimensionaCoord can scroll back to it after a reload.
Imports ADODB
Imports System.Data.SqlClient


Friend Class AreeGeografiche
	Inherits System.Windows.Forms.Form
	
    Public WithEvents Elenco As New DataTable
	''' <summary>
	''' Id of the branch, taken from DataSede3 or from the grid row that was double-clicked.
	''' </summary>
	Dim C_Sede As Double
	Dim Command As New SqlCommand
	''' <summary>
	''' Index of the first visible grid row at the last double-click, restored by RidimensionaCoord.
	''' </summary>
	Dim PosStart1 As Double
	''' <summary>
	''' Index of the grid row that was double-clicked, selected again by RidimensionaCoord after a
	''' reload.
	''' </summary>
	Dim PosDgv1 As Double
	''' <summary>
	''' Keeps the text of the query last used to fill the grid.
	''' </summary>
	Dim StringaExportDataGridCoord As String
	''' <summary>
	''' Id of the main branch, taken from DataSede2 or from the grid.
	''' </summary>
	Dim C_SedeP As Double
	''' <summary>
	''' Area id; Salvataggio recomputes it from the description text, so a value set by a combo can
	''' be replaced.
	''' </summary>
	Dim C_Area As Double
	''' <summary>
	''' Idautonumber of the row being edited; Salvataggio updates that row when it exists and
	''' otherwise adds one.
	''' </summary>
	Dim C_Autonumber As Double
	
    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")
    Private Sub RidimensionaCoord()

        ' Any failing step is skipped and the rest still runs, so an empty result or a bad stored
        ' position does not stop the reload.
        On Error Resume Next

        ' The branch table is joined twice, once for the main branch city (Coord) and once for the
        ' branch city (Sede). Being outer joins, they keep rows whose ids have no match, showing
        ' those with empty cities.
        sql = "SELECT     "
        sql = sql & vbCrLf & " Coo.Descrizione"
        sql = sql & vbCrLf & ", EC.Città AS Coord"
        sql = sql & vbCrLf & ", ES.Città AS Sede"
        sql = sql & vbCrLf & ", ST.DescStato AS StatoCoord"
        sql = sql & vbCrLf & ", ST1.DescStato AS Stato"
        sql = sql & vbCrLf & ", COO.IdAreaGeo"
        sql = sql & vbCrLf & ", COO.IdSedePrincipale"
        sql = sql & vbCrLf & ", COO.idsede"
        sql = sql & vbCrLf & ", COO.idstatoCoordinamento"
        sql = sql & vbCrLf & ", coo.idAutonumber"
        sql = sql & vbCrLf & ", coo.idstatoSede"
        sql = sql & vbCrLf & ", Coo.idstatoDipendenza"
        sql = sql & vbCrLf & ", coo.idDipendenza"


        sql = sql & vbCrLf & " FROM AreeGeografiche COO"
        sql = sql & vbCrLf & " LEFT OUTER JOIN elencosedi AS EC ON COO.IdSedePrincipale = EC.IdSede "
        sql = sql & vbCrLf & " LEFT OUTER JOIN elencosedi AS ES ON COO.IdSede = ES.IdSede "
        sql = sql & vbCrLf & " LEFT OUTER JOIN Stati AS ST ON COO.idstatoCoordinamento = St.IdStato "
        ' The branch's state comes from the branch's own record in elencosedi, while the
        ' coordination state uses the id stored in the row.
        sql = sql & vbCrLf & " LEFT OUTER JOIN Stati AS ST1 ON St1.IdStato = ES.IdStato "

        sql = sql & vbCrLf & " order by "
        sql = sql & vbCrLf & " Descrizione"
        sql = sql & vbCrLf & ", EC.Città"
        sql = sql & vbCrLf & ", ES.Città"

        ModuliUniversali.Apri_Cs()
        Dim dt As New DataTable
        Command = cs.CreateCommand
        Command.CommandText = sql

        StringaExportDataGridCoord = Command.CommandText

        dt.Clear()
        ' Load reads every row into memory, so the connection can be closed further down while the
        ' grid stays bound to dt.
        dt.Load(Command.ExecuteReader())
        Command.Dispose()

        DataGridCoord.InitializeLifetimeService()
        Dim bs As BindingSource
        bs = New BindingSource(dt, Nothing)


        DataGridCoord.ReadOnly = False
        DataGridCoord.DataSource = bs

        If Not DataGridCoord.DataSource Is Nothing Then
            For Each col As DataGridViewColumn In DataGridCoord.Columns
                col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
                col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)

            Next
        End If

        DataGridCoord.AutoResizeColumns()
        DataGridCoord.AutoResizeRows()

        ModuliUniversali.Cs_close(cs, Command)
        Call InitializeDataGridView(DataGridCoord)

        DataGridCoord.Refresh()
        ' The grid is made read-only so that a double-click picks a row for editing in the combos
        ' rather than editing the cell.
        DataGridCoord.ReadOnly = True
        For i = 0 To DataGridCoord.Columns.Count - 1
            DataGridCoord.Columns(i).ReadOnly = True
        Next i

        With DataGridCoord
            .Columns(0).Visible = True
            .Columns(1).Width = 150
            .Columns(2).Width = 150
        End With

        ' The select list puts the five display columns first (Descrizione, Coord, Sede,
        ' StatoCoord, Stato at indexes 0 to 4). From IdAreaGeo at index 5 onward the id columns
        ' are hidden but can still be read by name, as the double-click and delete handlers do. A
        ' column added before IdAreaGeo would shift this split.
        For i = 5 To DataGridCoord.Columns.Count - 1
            DataGridCoord.Columns(i).Visible = False

        Next i

        'Riporto il cursore alla posizione iniziale 

        On Error Resume Next
        DataGridCoord.Rows(0).Selected = False

        ' Example: double-clicking row 40 while row 30 was at the top stores 30 and 40, so after
        ' the reload row 30 is scrolled to the top and row 40 is selected. If the new data has
        ' fewer rows, the out-of-range errors are skipped.
        If Not IsNt(PosDgv1) Then
            DataGridCoord.FirstDisplayedScrollingRowIndex = PosStart1

            DataGridCoord.Rows(DataGridCoord.FirstDisplayedScrollingRowIndex).Selected = False
            DataGridCoord.Rows(0).Selected = False
            DataGridCoord.Rows(PosDgv1).Selected = True

        End If
    End Sub

    Private Sub ControllaCoordinamento()

        ' Makes sure each main branch also has a row of its own, with idsede equal to
        ' idsedeprincipale. The row is added only when that main branch has no such row yet.
        TblInput = "Select * from AreeGeografiche where idsedeprincipale = " & C_SedeP & " and idsede = " & C_SedeP
        With ModuliUniversali.rrcd1


            .Open(TblInput, ModuliUniversali.cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


            If .EOF = True Then
                .AddNew()

                .Fields("idareageo").Value = C_Area
                .Fields("descrizione").Value = DataArea.Text

                .Fields("idsede").Value = C_SedeP
                .Fields("idsedeprincipale").Value = C_SedeP


                .Update()
            End If
            .Close()

        End With
        ' These updates have no WHERE clause, so the coordination state, the branch city and the
        ' branch state are recomputed from elencosedi for every row, not just the one just saved.
        sql = "update AreeGeografiche set idstatoCoordinamento = (Select idStato from elencosedi where idSede = AreeGeografiche.IdSedePrincipale ) "

        cn.Execute(sql)

        sql = "update AreeGeografiche set Sede = (Select Città from elencosedi where idSede = AreeGeografiche.IdSede) "

        cn.Execute(sql)
        sql = "UPDATE AreeGeografiche  SET idstatoSede = (SELECT IdStato from elencosedi where idsede= AreeGeografiche.idSede)  "

        cn.Execute(sql)

        cn.Execute("Update AreeGeografiche Set idstatoCoordinamento = (Select IdStato from ElencoSedi where IdSede = AreeGeografiche.IdSedePrincipale)")

        cn.Execute("Update AreeGeografiche SET idstatoSede = (SELECT IdStato from ElencoSedi where IdSede = AreeGeografiche.IdSede)")

    End Sub

    Private Sub Salvataggio()

        ' Nothing is saved unless the branch, the main branch and the area text have values, as
        ' IsNt judges them.
        If IsNt(C_Sede) Then Exit Sub
        If IsNt(C_SedeP) Then Exit Sub
        If IsNt(DataArea.Text) Then Exit Sub
        ' Quotes are doubled so that a description such as "Val d'Aosta" stays one SQL string.
        ' Only when the description is new does the area get a fresh id of Max + 1 (for example, 7
        ' becomes 8). Otherwise C_Area takes the id of the area that has the description.
        TblInput = "Select * from AreeGeografiche where Descrizione = '" & Replace(Trim(DataArea.Text), "'", "''") & "'"
        rrcd1.Open(TblInput, ModuliUniversali.cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd1.EOF Then

            rrcd1.Close()
            C_Area = 0

            TblInput = "Select Max(idareageo) as idareageo from AreeGeografiche "
            rrcd1.Open(TblInput, ModuliUniversali.cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not rrcd1.EOF Then
                ' On an empty table Max returns Null, which the concatenation with "" turns into
                ' an empty string; Val then gives 0 and the first area id becomes 1.
                C_Area = Val(rrcd1.Fields("idareageo").Value & "")
                C_Area = C_Area + 1
            End If

        Else
            C_Area = Val(rrcd1.Fields("idareageo").Value & "")
        End If
        rrcd1.Close()

        ' A value of C_Autonumber taken from a grid double-click makes this an update of that row;
        ' when no row has the value, a new row is added.
        TblInput = "Select * from AreeGeografiche where Idautonumber = " & C_Autonumber
        rrcd1.Open(TblInput, ModuliUniversali.cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd1.EOF Then
            rrcd1.AddNew()
        End If

        sql = sql & vbCrLf & " Descrizione"
        sql = sql & vbCrLf & ", EC.Città AS Coord"


        ' The area id and the trimmed description are written together, and Coordinamento gets the
        ' same text as Descrizione.
        rrcd1.Fields("idareageo").Value = C_Area
        rrcd1.Fields("Descrizione").Value = Trim(DataArea.Text)
        rrcd1.Fields("Coordinamento").Value = Trim(DataArea.Text)
        rrcd1.Fields("idsedePrincipale").Value = C_SedeP
        rrcd1.Fields("idsede").Value = C_Sede


        rrcd1.Update()
        rrcd1.Close()

        ' First fills the branch state only where it is still empty; the two statements after it
        ' then recompute both state ids for all rows.
        sql = "UPDATE AreeGeografiche  SET idstatoSede = (SELECT IdStato from elencosedi where idsede= AreeGeografiche.idSede) where idstatoSede Is NULL"

        cn.Execute(sql)

        cn.Execute("Update AreeGeografiche Set idstatoCoordinamento = (Select IdStato from ElencoSedi where IdSede = AreeGeografiche.IdSedePrincipale)")

        cn.Execute("Update AreeGeografiche SET idstatoSede = (SELECT IdStato from ElencoSedi where IdSede = AreeGeografiche.IdSede)")
        ' Runs before the fields are reset, because it reads C_SedeP, C_Area and DataArea.Text to
        ' add the main branch's own row.
        ControllaCoordinamento()
        DataArea.Text = ""
        DataSede2.Text = ""
        DataSede3.Text = ""
        C_Area = 0
        C_Sede = 0
        C_SedeP = 0
        C_Autonumber = 0

        On Error Resume Next
        ' Reloads the area list so that a description created by this save can be picked at once.
        CaricaCB(DataArea, "Select IdAreaGeo,Descrizione from areegeografiche  group by IdAreaGeo,Descrizione order by descrizione", "Descrizione", "IdAreaGeo")

        Call RidimensionaCoord()

        On Error Resume Next
        DataArea.Text = ""
        DataSede2.Text = ""
        DataSede3.Text = ""

        On Error Resume Next

    End Sub

    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		Me.Close()
	End Sub

	''' <summary>
	''' Clears the ids and the branch combos so the next save adds a new row instead of overwriting
	''' the one last double-clicked.
	''' </summary>
	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
		C_Sede = 0
		C_Autonumber = 0
		
		C_Area = 0
		C_Autonumber = 0
		DataSede2.Text = ""
        DataSede3.Text = ""

        C_Area = 0
		C_Sede = 0
		C_SedeP = 0

        DataArea.Focus()
		
	End Sub
	
	''' <summary>
	''' Sets C_Area from the picked item, although Salvataggio later looks the id up again by the
	''' description text.
	''' </summary>
	Private Sub DataArea_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As EventArgs) Handles DataArea.SelectionChangeCommitted
        If DataArea.SelectedValue Is Nothing Then Exit Sub
        C_Area = CDbl(DataArea.SelectedValue)
        DataArea.Text = DataArea.GetItemText(DataArea.SelectedItem)
		DataSede2.Focus()

	End Sub
	
	''' <summary>
	''' Shows the description stored for the current C_Area and selects all of it, so typing
	''' replaces it.
	''' </summary>
	Private Sub DataArea_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataArea.Enter
		If IsNt(C_Area) Then C_Area = 0
        DataArea.Text = CaricaValore("areegeografiche", "Descrizione", "IdAreaGeo", C_Area)
        DataArea.Select(0, Len(DataArea.Text))
	End Sub

    ''' <summary>
    ''' Enter (13) or Tab (9) confirms the typed area. C_Area changes only when the lookup by
    ''' description finds an id; otherwise the text is kept and Salvataggio gives it a new id.
    ''' </summary>
    Private Sub DataArea_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataArea.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If Not IsNt(DataArea.Text) Then
                DataArea.Text = Controlla_stringa_S(DataArea.Text)
                If Not IsNt(CaricaLikeValore("AreeGeografiche", "IdAreaGeo", "Descrizione", DataArea.Text)) Then
                    C_Area = CaricaLikeValore("AreeGeografiche", "IdAreaGeo", "Descrizione", DataArea.Text)
                End If
            End If
            DataSede2.Focus()
        End If

    End Sub
	
    ''' <summary>
    ''' Loads the clicked row into the edit fields. The ids come from the hidden columns by name,
    ''' and the area text is looked up by IdAutonumber, so it is the description of this exact row.
    ''' </summary>
    Private Sub DataGridCoord_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGridCoord.DoubleClick

        'con click sulla data grid va a selezionare le variabili
        ' e poi carica i valori dei combo


        If IsNt(DataGridCoord.Rows.Count) Then Exit Sub


        On Error Resume Next

        ' Saved so that RidimensionaCoord can put the grid back at this row after the next reload.
        PosStart1 = DataGridCoord.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGridCoord.CurrentRow.Index

        If Not IsNt(DataGridCoord.RowCount) Then

            C_Autonumber = (DataGridCoord.Rows(DataGridCoord.CurrentRow.Index).Cells("IdAutonumber").Value)
            On Error Resume Next

            C_SedeP = DataGridCoord.Rows(DataGridCoord.CurrentRow.Index).Cells("idsedeprincipale").Value
            C_Sede = DataGridCoord.Rows(DataGridCoord.CurrentRow.Index).Cells("idsede").Value
            C_Area = DataGridCoord.Rows(DataGridCoord.CurrentRow.Index).Cells("idareageo").Value

            DataSede3.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
            DataSede2.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeP)
            DataArea.Text = CaricaValore("AreeGeografiche", "descrizione", "IdAutonumber", C_Autonumber)

            DataSede2.Focus()

        End If

    End Sub
	
	
	''' <summary>
	''' The combo items show the city followed by the state name; after a pick, the text is replaced
	''' by the city alone, looked up by the chosen id.
	''' </summary>
	Private Sub DataSede2_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As EventArgs) Handles DataSede2.SelectionChangeCommitted
		If DataSede2.SelectedValue Is Nothing Then Exit Sub
		C_SedeP = CDbl(DataSede2.SelectedValue)
        DataSede2.Text = DataSede2.GetItemText(DataSede2.SelectedItem)
        If Not IsNt(C_SedeP) Then
            DataSede2.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeP)
            DataSede3.Focus()
        End If
	End Sub
	
	Private Sub DataSede2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataSede2.Enter
		If IsNt(C_SedeP) Then C_SedeP = 0
		DataSede2.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeP)
		DataSede2.Select(0, Len(DataSede2.Text))
	End Sub
	
	''' <summary>
	''' Enter does not resolve typed text: it shows again the city of the current C_SedeP,
	''' discarding what was typed, and moves on to the branch.
	''' </summary>
	Private Sub DataSede2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataSede2.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then

            If IsNt(C_SedeP) Then
                C_SedeP = 0
            End If
            DataSede2.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeP)

            DataSede3.Focus()

        End If
	End Sub
	
	''' <summary>
	''' Picking a branch saves at once when an area is typed, then sends the user back to the area
	''' for the next entry.
	''' </summary>
	Private Sub DataSede3_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As EventArgs) Handles DataSede3.SelectionChangeCommitted
		If DataSede3.SelectedValue Is Nothing Then Exit Sub
		C_Sede = CDbl(DataSede3.SelectedValue)
        DataSede3.Text = DataSede3.GetItemText(DataSede3.SelectedItem)
        If Not IsNt(DataArea.Text) And DataArea.Text <> "" Then
            Salvataggio()
            DataArea.Focus()
        End If
	End Sub
	
	Private Sub DataSede3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataSede3.Enter
        If IsNt(C_Sede) Then C_Sede = 0
        DataSede3.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
        DataSede3.Select(0, Len(DataSede3.Text))
	End Sub

    ''' <summary>
    ''' Enter saves with the branch already held in C_Sede, but only when both an area and a main
    ''' branch are set.
    ''' </summary>
    Private Sub DataSede3_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataSede3.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then

            If Not IsNt(DataArea.Text) And DataArea.Text <> "" And Not IsNt(C_SedeP) Then
                Salvataggio()
                DataArea.Focus()
            End If


        End If

    End Sub

    ''' <summary>
    ''' Labels are translated first. The state ids are refreshed before the grid is filled, so the
    ''' state columns reflect the current branch data.
    ''' </summary>
    Private Sub Elencocoordinamenti_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load


        TraduciFormAreeGeografiche()

        On Error Resume Next
        cn.Execute("Update AreeGeografiche Set idstatoCoordinamento = (Select IdStato from ElencoSedi where IdSede = AreeGeografiche.IdSedePrincipale)")

        cn.Execute("Update AreeGeografiche SET idstatoSede = (SELECT IdStato from ElencoSedi where IdSede = AreeGeografiche.IdSede)")

        Call RidimensionaCoord()

        CaricaCB(DataArea, "Select IdAreaGeo,Descrizione from AreeGeografiche  group by IdAreaGeo,Descrizione order by descrizione", "Descrizione", "IdAreaGeo")
        On Error Resume Next
        ' Both branch combos use the same list, so any branch can be chosen as main branch or as
        ' branch.
        CaricaCB(DataSede2, "Select idsede, città + ' ' + stati.DescStato as città from elencosedi inner join stati on stati.idstato = elencosedi.idstato order by  città + ' ' + stati.DescStato", "Città", "idsede")

        CaricaCB(DataSede3, "Select idsede, città + ' ' + stati.DescStato as città from elencosedi inner join stati on stati.idstato = elencosedi.idstato order by  città + ' ' + stati.DescStato", "Città", "idsede")
        C_Area = 0
        C_Sede = 0

        DataArea.Text = ""
        DataSede2.Text = ""
        DataSede3.Text = ""
    End Sub
	
    ''' <summary>
    ''' Deletes the single row selected in the grid, by its IdAutonumber, after the user confirms.
    ''' It then reloads the grid and reloads the three fields from the zeroed ids.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        If Not IsNt(DataGridCoord.RowCount) Then

            On Error Resume Next

            If MsgBox(S_SicuroCancella, MsgBoxStyle.YesNo Or MsgBoxStyle.Question) <> MsgBoxResult.Yes Then Exit Sub


            C_Autonumber = DataGridCoord.Rows(DataGridCoord.CurrentRow.Index).Cells("IdAutonumber").Value
            EseguiSqlComm("delete  from AreeGeografiche where Idautonumber = " & C_Autonumber)

        End If

        On Error Resume Next
        Call RidimensionaCoord()

        C_Area = 0
        C_Sede = 0
        DataSede3.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
        C_SedeP = 0
        DataSede2.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeP)
        C_Area = 0
        DataArea.Text = CaricaValore("AreeGeografiche", "descrizione", "idareageo", C_Area)

    End Sub
	
	Private Sub AreeGeografiche_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		Call Back_Form()
	End Sub
	Private Sub DataGridCoord_KeyUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGridCoord.KeyUp

        On Error Resume Next
        If DataGridCoord Is Nothing Then Exit Sub


        If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then

            ' F12 puts the height of the rows shown, and of rows created later, back to 19.
            DataGridCoord.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGridCoord.Rows
                r.Height = 19
            Next
        End If


    End Sub

    Private Sub TraduciFormAreeGeografiche()
        On Error Resume Next

        ' Any language code other than EN, ES, PO or FR falls through to the Italian labels.
        Select Case Id_LinguaClient


            Case "EN"
                Label0.Text = "Main Branch"
                Label1.Text = "Geographical Area"
                Label2.Text = "Branch"
                Label25.Text = "Coordination Offices and Branches"


            Case "ES"
                Label0.Text = "Rama Principal"
                Label1.Text = "Área Geográfica"
                Label2.Text = "Rama"
                Label25.Text = "Coordinación O."


            Case "PO"
                Label0.Text = "Fialial Pr."
                Label1.Text = "Área geográfica"
                Label2.Text = "Filial"
                Label25.Text = "Coordenações O."


            Case "FR"
                Label0.Text = "Branche"
                Label1.Text = "Zone géographique"
                Label2.Text = "Branche"
                Label25.Text = "Coordinations O."

            Case Else
                Label0.Text = "Sede Principale"
                Label1.Text = "Area Geografica"
                Label2.Text = "Sede"
                Label25.Text = "Coordinamenti e Sedi"

        End Select
    End Sub
End Class
