' Lets a user filter purchase records (acquisti) by date range, project, branch, administrative
' branch, contact type and contact, shows them in DataGrid1 and copies them to Excel. The combo
' handlers store the chosen IDs in the C_ fields, and some of them clear or reload the lists that
' depend on them: a project choice reloads the branch list, and a branch choice reloads the
' administrative-branch list. Ridimensiona, run by Command1, reads those fields and the two date
' boxes, builds one SQL query, loads it into Elenco and binds that table to the grid. The last
' clicked row and scroll position are kept in PosDgv1 and PosStart1 so that a refresh can return
' to them. Command8 pastes the current grid into a worksheet.
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop
Partial Friend Class VisualizzaAcquisti
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the rows of the last query; Ridimensiona assigns a new table to it before each load
    ''' and binds the grid to it through a BindingSource.
    ''' </summary>
    Public WithEvents Elenco As DataTable = New DataTable
    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")
    ''' <summary>
    ''' Reassigned from cs.CreateCommand() in Ridimensiona; it is the command passed to Cs_close
    ''' both after a successful load and in the error path.
    ''' </summary>
    Dim Command As New SqlCommand
    Private Const MARGIN_SIZE As Short = 60
    ''' <summary>
    ''' Keeps the SQL text of the last grid load, set just before the query runs.
    ''' </summary>
    Dim StringaExportDataGrid1 As String
    Private M_bDragOK As Boolean
    Private M_iDragCol As Short
    ''per lo spostamento da una cella ad un altra
    Dim xdn, ydn As Short
    'selezione automatica del 'idsede
    Dim C_Sede As Double
    ''' <summary>
    ''' Scroll index and current row index from the last click on DataGrid1; after a reload,
    ''' Ridimensiona uses them to scroll back and reselect that row.
    ''' </summary>
    Dim PosStart1, PosDgv1 As Double
    ''' <summary>
    ''' Filter IDs chosen in the combos, held as Double and set to 0 when cleared: C_SedeAmm for the
    ''' administrative branch, C_Progetto for the project and C_tipo for the contact type.
    ''' Ridimensiona adds a condition for each one that IsNt does not report as empty, and
    ''' CaricaSede and CaricaSedeAmm also use C_Progetto to narrow their lists.
    ''' </summary>
    Dim C_SedeAmm As Double
    Dim C_Progetto As Double
    Dim C_tipo As Double
    Dim Riga, TotRighe As Double
    ''' <summary>
    ''' ID of the chosen contact, set by DCContatto and cleared by Delete in that box.
    ''' </summary>
    Dim C_Contatto As Double
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        ' Refresh: rebuilds the query from the current filters and reloads the grid. A database
        ' error is rethrown from Ridimensiona and is not caught in this handler.
        Ridimensiona()
    End Sub

    Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click
        Riga = 0
        ' EsportaInExcel already ends with SalvaXls(Me.Name), so the call below runs SalvaXls a
        ' second time with the same name.
        EsportaInExcel()
        Dim NomeFile As String
        NomeFile = Me.Name
        SalvaXls(NomeFile)
    End Sub

    Private Sub DataCombo1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo1.Enter
        ' Entering the project box drops both the project and the branch filters, so until a
        ' project is committed again, neither the query nor the branch list is narrowed by
        ' project.
        C_Sede = 0
        C_Progetto = 0
        With DataCombo1
            DataCombo1.Select(0, Len(DataCombo1.Text))
        End With
    End Sub

    Private Sub DataCombo1_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo1.SelectionChangeCommitted
        If DataCombo1.SelectedValue Is Nothing = False Then
            C_Sede = 0
            ' The branch chosen before belongs to the earlier project, so C_Sede is cleared and
            ' CaricaSede reloads DataCombo2 with only the branches found for this project in
            ' Bustetesta.
            C_Progetto = DataCombo1.SelectedValue
            DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)
            CaricaSede()
            DataCombo2.Focus()
        End If
    End Sub

    Private Sub DataCombo1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress
        ' Asc gives 13 for Enter, which equals Keys.Enter. Pressing Enter keeps C_Progetto as it
        ' is; it only clears the branch and reloads the branch list.
        If Asc(e.KeyChar) = System.Windows.Forms.Keys.Enter Then
            C_Sede = 0
            CaricaSede()
            DataCombo2.Focus()
        End If
    End Sub

    Private Sub DataCombo1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo1.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        ' Delete clears the filter value but leaves the text in the box, so the box can still show
        ' a project that the query no longer uses.
        If KeyCode = System.Windows.Forms.Keys.Delete Then
            C_Progetto = 0
        End If
    End Sub

    Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress
        If Asc(e.KeyChar) = System.Windows.Forms.Keys.Enter Then
            ' CaricaSedeAmm sets C_SedeAmm to 0 before loading, so moving on from the branch box
            ' also drops any administrative-branch filter chosen earlier.
            CaricaSedeAmm()
            DataSedeAmm.Focus()
        End If
    End Sub

    Private Sub DataCombo2_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo2.SelectionChangeCommitted
        If DataCombo2.SelectedValue Is Nothing = False Then
            Id_Progetto = 0
            ' C_Progetto is not touched here, so a branch choice adds to the project filter rather
            ' than replacing it; C_Sede then holds the branch ID for Ridimensiona.
            C_Sede = DataCombo2.SelectedValue
            DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
            CaricaSedeAmm()
            DataSedeAmm.Focus()
        End If
    End Sub
    Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter
        With DataCombo2
            DataCombo2.Select(0, Len(DataCombo2.Text))
        End With
    End Sub

    Private Sub DataCombo2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo2.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        If KeyCode = System.Windows.Forms.Keys.Delete Then
            C_Sede = 0
        End If
    End Sub

    Private Sub DataCombo3_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo3.SelectionChangeCommitted
        If DataCombo3.SelectedValue Is Nothing = False Then
            C_tipo = DataCombo3.SelectedValue
            DataCombo3.Text = DataCombo3.GetItemText(DataCombo3.SelectedItem)
            DataInizio.Focus()
        End If
    End Sub


    Private Sub DataCombo3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo3.Enter
        ' Entering the type box clears C_tipo at once, so leaving it without committing a choice
        ' removes the contact-type filter.
        C_tipo = 0
        With DataCombo3
            DataCombo3.Select(0, Len(DataCombo3.Text))
        End With
    End Sub


    Private Sub DataCombo3_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo3.KeyPress
        If Asc(e.KeyChar) = System.Windows.Forms.Keys.Enter Then DataInizio.Focus()
    End Sub
    Private Sub DataCombo3_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo3.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        If KeyCode = System.Windows.Forms.Keys.Delete Then
            C_tipo = 0
        End If
    End Sub
    Private Sub DataInizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataInizio.Enter
        With DataInizio
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DataInizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataInizio.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Valido As Boolean
        ' Only Enter (13) triggers the check, and an empty box leaves focus where it is.
        ' Formatta_data receives the text in Val_Data together with Valido; only when Valido is
        ' True after the call is the box rewritten with Val_Data and focus moved to DataFine.
        If KeyAscii = 13 Then
            If IsNt(DataInizio.Text) Then Exit Sub
            Val_Data = DataInizio.Text
            Formatta_data(Val_Data, Valido)
            If Valido Then
                DataInizio.Text = Val_Data
                DataFine.Focus()
            End If
        End If
        ' KeyAscii is not changed in this handler, so the key goes through as typed; Handled is
        ' set only for the null character, whose code is 0.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub DataFine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataFine.Enter
        With DataFine
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Datafine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataFine.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Valido As Boolean
        Dim Val_Giorno As String
        If KeyAscii = 13 Then
            ' Unlike DataInizio, Enter here moves focus to DataCombo1 in every case: an empty box
            ' stays empty, an unusable date is cleared, and a valid one is rewritten with the text
            ' from Formatta_data.
            If IsNt(DataFine.Text) = False Then
                Val_Giorno = DataFine.Text
                Formatta_data(Val_Giorno, Valido)
                If Valido = False Then
                    DataFine.Text = ""
                Else
                    DataFine.Text = Val_Giorno
                    ' Val_Giorno gets the day after the end date. DateSerial rolls an overflowing
                    ' day into the next month, so day 31 of January plus 1 gives 1 February.
                    Val_Giorno = CStr(DateSerial(Year(DataFine.Text), Month(DataFine.Text), Day(DataFine.Text) + 1))
                End If
            End If
            DataCombo1.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub DataSedeAmm_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataSedeAmm.SelectionChangeCommitted
        If DataSedeAmm.SelectedValue Is Nothing = False Then
            C_SedeAmm = DataSedeAmm.SelectedValue
            DataSedeAmm.Text = DataSedeAmm.GetItemText(DataSedeAmm.SelectedItem)
        End If
    End Sub
    Private Sub DataSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataSedeAmm.Enter
        ' Shows the city for the current C_SedeAmm each time the box is entered, so the text
        ' matches the value Ridimensiona will use, even after CaricaSedeAmm has reset it to 0.
        DataSedeAmm.Text = CaricaValore("elencosedi", "città", "idSede", C_SedeAmm)

        With DataSedeAmm
            DataSedeAmm.Select(0, Len(DataSedeAmm.Text))
        End With
    End Sub
    Private Sub DataSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataSedeAmm.KeyPress
        If Asc(e.KeyChar) = System.Windows.Forms.Keys.Enter Then
            ' On Error Resume Next stays in force for the rest of the handler, so a failing
            ' CaricaValore lookup leaves the text as it was.
            On Error Resume Next
            If IsNt(C_SedeAmm) = False Then
                DataSedeAmm.Text = CaricaValore("elencosedi", "città", "idSede", C_SedeAmm)
            End If
        End If
    End Sub

    Private Sub DataSedeAmm_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataSedeAmm.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        If KeyCode = System.Windows.Forms.Keys.Delete Then
            ' Only the ID is cleared; the text stays until the box is entered again, when it is
            ' looked up for ID 0.
            C_SedeAmm = 0
        End If
    End Sub

    Private Sub VisualizzaAcquisti_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' The labels are translated before any error trapping is set here;
        ' TraduciFormVisualizzaAcquisti traps its own errors.
        TraduciFormVisualizzaAcquisti()
        ' Once set, On Error Resume Next stays active to the end of the procedure, so a failing
        ' list load is skipped and the next one still runs; the later repeats of the statement
        ' change nothing.
        On Error Resume Next
        CaricaCB(DataCombo1, "SELECT TitoloBreve,ID, idsede  From progetti ORDER BY TitoloBreve", "Titolobreve", "id")
        On Error Resume Next
        CaricaCB(DataCombo3, "SELECT TipoAnagrafica.IdTipoAnagrafica, TipoAnagrafica.TipoAnagrafe From TipoAnagrafica ORDER BY TipoAnagrafica.TipoAnagrafe", "TipoAnagrafe", "idTipoAnagrafica")
        On Error Resume Next
        ' The contact list is built only from contacts that have at least one purchase, grouped so
        ' that each appears once and shown as company name and badge joined by a space.
        sql = "select "
        sql &= vbCrLf & "  contatti.IdContatto as idcontatto, contatti.NomeSocietà + ' ' + contatti.Badge as nomesocietà"
        sql &= vbCrLf & "  FROM "
        sql &= vbCrLf & "  acquisti INNER JOIN"
        sql &= vbCrLf & "  contatti ON acquisti.IdContatto = contatti.IdContatto"
        sql &= vbCrLf & "  group by contatti.IdContatto, contatti.NomeSocietà + ' ' + contatti.Badge"
        sql &= vbCrLf & "  order by contatti.NomeSocietà + ' ' + contatti.Badge"
        CaricaCB(DCContatto, sql, "nomesocietà", "idcontatto")
        On Error Resume Next
        ' C_Progetto and C_Sede still hold 0 here, the default for a Double field, when both
        ' branch lists are first loaded.
        CaricaSedeAmm()
        CaricaSede()
    End Sub

    Private Sub VisualizzaAcquisti_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        Back_Form()
    End Sub
    Private Sub CmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdClose.Click
        Me.Close()
    End Sub

    Private Sub Ridimensiona()
        Dim Rigadr As Short

        Dim sqlDeb As String
        ' These updates write to the database on every refresh: NULL amounts become 0 so that
        ' ImportoAcquisto+IVA below does not come out NULL. For example, ImportoAcquisto 100 with
        ' IVA NULL would give a NULL Netto; after the update it gives 100.
        sqlDeb = "update acquisti set ImportoAcquisto=0 where ImportoAcquisto is null"
        EseguiSqlComm(sqlDeb)
        sqlDeb = "update acquisti set IVA=0 where iva is null"
        EseguiSqlComm(sqlDeb)

        sqlDeb = "update AcquistiPagamenti set ImportoPrelievi=0 where ImportoPrelievi is null"
        EseguiSqlComm(sqlDeb)
        sqlDeb = "update AcquistiPagamenti set EuroPrelievi=0 where EuroPrelievi is null"
        EseguiSqlComm(sqlDeb)
        ' The SUM subqueries give NULL for a purchase with no AcquistiPagamenti rows, so Pag Curr
        ' and Pagamento stay empty for it. The inner joins keep only purchases that match a
        ' contact, a currency and all three elencosedi rows (idsede, idsedeamm, IdSedeLocale).
        sqlDeb = "select "
        sqlDeb &= " Datatransazione,"
        sqlDeb &= " Nomesocietà,"
        sqlDeb &= " C.Badge,"
        sqlDeb &= " SC.Città as competenza,"
        sqlDeb &= " Sa.Città as Field,"
        sqlDeb &= " NumeroTransazione,"
        sqlDeb &= " SI.Città as Sede,"
        sqlDeb &= " V.descrizione,"
        sqlDeb &= " (ImportoAcquisto+IVA) as Netto "
        sqlDeb &= " ,IVA as Fisco"
        sqlDeb &= " ,ImportoAcquisto  as [Costi Curr]"
        sqlDeb &= " ,cast((SELECT sum([ImportoPrelievi])  FROM AcquistiPagamenti BP where BP.idAcquisto = BT.idAcquisto) as Decimal(18,2)) as [Pag Curr]"
        sqlDeb &= " ,cast((SELECT sum([EuroPrelievi])  FROM AcquistiPagamenti BP where BP.idAcquisto = BT.idAcquisto) as Decimal(18,2)) as Pagamento"
        sqlDeb &= " from "
        sqlDeb &= " acquisti BT"
        sqlDeb &= " inner join contatti C on c.idcontatto=bt.idcontatto"
        sqlDeb &= " inner join Valute V on V.id=bt.idValuta"
        sqlDeb &= " inner join elencosedi SC on SC.idsede=bt.idsede"
        sqlDeb &= " inner join elencosedi SA on SA.idsede=bt.idsedeamm"
        sqlDeb &= " inner join elencosedi SI on SI.idsede=BT.IdSedeLocale"

        ' The base query already contains the word where inside its payment subqueries. InStr
        ' starts its search at Rigadr, the last character of the base text, so only the filters
        ' appended later decide whether the next filter begins with where or and.
        Rigadr = Len(sqlDeb)

        ' Nothing in this method traps errors before the later On Error, so a date box holding
        ' text that CDate cannot parse raises out of the click handler. With both dates filled,
        ' BETWEEN is used; with only one, > or < is compared with the date that MaggioreStringaData
        ' or MinoreStringaData gives.
        If IsNt(DataFine.Text) = False And IsNt(DataInizio.Text) = False Then
            If InStr(Rigadr, sqlDeb, "where") <> 0 Then
                sqlDeb &= " and "
            Else
                sqlDeb &= " where "
            End If
            sqlDeb &= " Datatransazione between " & StringaData(CDate(DataInizio.Text)) & " and " & StringaData(CDate(DataFine.Text))
        Else
            If IsNt(DataInizio.Text) = False Then
                If InStr(Rigadr, sqlDeb, "where") <> 0 Then
                    sqlDeb &= " and "
                Else
                    sqlDeb &= " where "
                End If
                sqlDeb &= " Datatransazione > " & MaggioreStringaData(CDate(DataInizio.Text))
            Else
                If IsNt(DataFine.Text) = False Then
                    If InStr(Rigadr, sqlDeb, "where") <> 0 Then
                        sqlDeb &= " and "
                    Else
                        sqlDeb &= " where "
                    End If
                    sqlDeb &= " Datatransazione < " & MinoreStringaData(CDate(DataFine.Text))
                End If
            End If
        End If
        ' The filters that follow are appended in a fixed order: project, contact, branch,
        ' administrative branch, contact type. With only project 5 and contact type 2 counted as
        ' set and no dates, the tail reads where BT.idprogetto = 5 and c.idtipoanagrafica = 2,
        ' followed by the ordering.
        If IsNt(C_Progetto) = False Then
            If InStr(Rigadr, sqlDeb, "where") <> 0 Then
                sqlDeb &= " and "
            Else
                sqlDeb &= " where "
            End If
            sqlDeb &= " BT.idprogetto = " & " " & C_Progetto

        End If

        If IsNt(C_Contatto) = False Then
            If InStr(Rigadr, sqlDeb, "where") <> 0 Then
                sqlDeb &= " and "
            Else
                sqlDeb &= " where "
            End If
            sqlDeb &= " BT.idcontatto = " & " " & C_Contatto

        End If

        If IsNt(C_Sede) = False Then
            If InStr(Rigadr, sqlDeb, "where") <> 0 Then
                sqlDeb &= " and "
            Else
                sqlDeb &= " where "
            End If
            sqlDeb &= " BT.idsede = " & " " & C_Sede
        End If

        If IsNt(C_SedeAmm) = False Then
            If InStr(Rigadr, sqlDeb, "where") <> 0 Then
                sqlDeb &= " and "
            Else
                sqlDeb &= " where "
            End If
            sqlDeb &= " BT.idsedeamm = " & " " & C_SedeAmm
        End If

        If IsNt(C_tipo) = False Then
            If InStr(Rigadr, sqlDeb, "where") <> 0 Then
                sqlDeb &= " and "
            Else
                sqlDeb &= " where "
            End If
            sqlDeb &= " c.idtipoanagrafica = " & " " & C_tipo
        End If

        sqlDeb &= " Order "
        sqlDeb &= " by Datatransazione"

        Apri_Cs()
        ' From here, any error jumps to ChiudiCs, which closes the connection and command and
        ' rethrows.
        On Error GoTo ChiudiCs
        ' A new table and a new BindingSource are used for each refresh, so rows from the previous
        ' filter do not carry over.
        Elenco = New DataTable
        Command = cs.CreateCommand()
        Command.CommandText = sqlDeb
        StringaExportDataGrid1 = Command.CommandText
        Elenco.Clear()
        Elenco.Load(Command.ExecuteReader())
        Command.Dispose()
        DataGrid1.InitializeLifetimeService()
        Dim bs As New BindingSource(Elenco, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = bs
        If Not DataGrid1.DataSource Is Nothing Then
            Dim col As DataGridViewColumn
            For Each col In DataGrid1.Columns
                col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
                col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If

        ' RowTemplate changes only rows created after this point, so rows already loaded keep
        ' their height; F12 in DataGrid1_KeyUp applies 19 to them as well.
        DataGrid1.RowTemplate.Height = 19
        Cs_close(cs, Command)
        DataGrid1.ReadOnly = True

        ' This replaces the ChiudiCs handler; from here, layout errors such as a missing column
        ' index are skipped instead of rethrown.
        On Error Resume Next
        With DataGrid1
            ' The loop runs once, for column 1, the company name.
            For i = 1 To 1
                .Columns.Item(i).Width = 250
            Next i
        End With

        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next i
        ' Indexes 8 to 12 are the five money columns in select order: Netto, Fisco, Costi Curr,
        ' Pag Curr and Pagamento. Reordering the select list means changing this range.
        For i = 8 To 12
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns.Item(i).Width = 120
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next i
        On Error Resume Next
        ' Restores the scroll position and selection saved by DataGrid1_Click. If the new result
        ' has fewer rows than PosDgv1 expects, the failing index is skipped by the active Resume
        ' Next.
        If IsNt(PosDgv1) = False Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If

        Exit Sub
ChiudiCs:
        ' The exception is taken before Cs_close runs, so the error rethrown to the caller is the
        ' one raised by the query work.
        Dim errCs As Exception = Err.GetException()
        Cs_close(cs, Command)
        Throw errCs
    End Sub

    Private Sub CaricaSedeAmm()
        ' Lists each administrative branch that appears as IdSedeAmm in Bustetesta, once per
        ' branch through the GROUP BY, and only for the chosen project when C_Progetto counts as
        ' set.
        sql = "SELECT  "
        sql &= vbCrLf & " eee.Idsede, "
        sql &= vbCrLf & " città "
        sql &= vbCrLf & " FROM Bustetesta AS P"
        sql &= vbCrLf & " inner JOIN ElencoSedi AS EEE ON P.IdSedeAmm = EEE.IdSede "
        If IsNt(C_Progetto) = False Then
            sql &= vbCrLf & " where idprogetto = " & C_Progetto
        End If
        sql &= vbCrLf & " group by  "
        sql &= vbCrLf & " eee.Idsede, "
        sql &= vbCrLf & " città "
        sql &= vbCrLf & " ORDER BY città"
        ' Reloading this list clears the chosen administrative branch every time, and the text is
        ' then looked up for ID 0.
        C_SedeAmm = 0
        CaricaCB(DataSedeAmm, sql, "Città", "idsede")
        On Error Resume Next
        DataSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
    End Sub

    Private Sub CaricaSede()
        ' Same list as in CaricaSedeAmm but joined on IdSede. Unlike CaricaSedeAmm, this method
        ' does not clear C_Sede, so the callers that change the project clear it first.
        sql = "SELECT  "
        sql &= vbCrLf & " eee.Idsede, "
        sql &= vbCrLf & " città "
        sql &= vbCrLf & " FROM Bustetesta AS P"
        sql &= vbCrLf & " inner JOIN ElencoSedi AS EEE ON P.IdSede = EEE.IdSede "
        If IsNt(C_Progetto) = False Then
            sql &= vbCrLf & " where idprogetto = " & C_Progetto
        End If
        sql &= vbCrLf & " group by  "
        sql &= vbCrLf & " eee.Idsede, "
        sql &= vbCrLf & " città "
        sql &= vbCrLf & " ORDER BY città"
        CaricaCB(DataCombo2, sql, "Città", "idsede")
        On Error Resume Next
        DataCombo2.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
    End Sub

    Private Sub EsportaInExcel()
        Dim NomeFile, stringa As String
        If DataGrid1 Is Nothing Then Exit Sub
        ' The workbook path is fixed under NomeFolderTemp, so each export uses the same
        ' ExpForm.xlsx name.
        stringa = NomeFolderTemp & "\" & "ExpForm" & ".xlsx"
        GetExcel(stringa)
        MyXl.Application.Visible = True
        stringa = "ExpForm"
        FocusSheet(stringa)
        ' The grid is copied through the Windows clipboard, so whatever the clipboard held before
        ' is replaced by the grid contents.
        DataGrid1.SelectAll()
        Clipboard.SetDataObject(DataGrid1.GetClipboardContent())
        xlSheet.Range("A1").Activate()
        xlSheet.Paste()
        xlSheet.Cells.Select()
        xlSheet.Cells.RowHeight = 14.4
        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()
        ' The pasted column A is deleted, and the remaining columns shift left.
        xlSheet.Columns("A:A").Select()
        MyXl.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)
        NomeFile = Me.Name
        SalvaXls(NomeFile)
    End Sub
    Private Sub DcContatto_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCContatto.SelectionChangeCommitted
        If DCContatto.SelectedValue Is Nothing = False Then
            On Error Resume Next
            C_Contatto = DCContatto.SelectedValue
            DCContatto.Text = DCContatto.GetItemText(DCContatto.SelectedItem)
        End If
    End Sub
    Private Sub DcContatto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCContatto.Enter
        ' When a contact type is set, the contact list is reloaded with only the purchasing
        ' contacts of that type; with no type, the list stays as it was last loaded.
        If IsNt(C_tipo) = False Then
            sql = "select "
            sql &= vbCrLf & "  contatti.IdContatto as idcontatto, contatti.NomeSocietà + ' ' + contatti.Badge as nomesocietà"
            sql &= vbCrLf & "  FROM "
            sql &= vbCrLf & "  Acquisti INNER JOIN"
            sql &= vbCrLf & "  contatti ON Acquisti.IdContatto = contatti.IdContatto"
            sql &= vbCrLf & "  where "
            sql &= vbCrLf & " contatti.idtipoanagrafica = " & C_tipo
            sql &= vbCrLf & " group by contatti.IdContatto, contatti.NomeSocietà + ' ' + contatti.Badge"
            sql &= vbCrLf & " order by contatti.NomeSocietà + ' ' + contatti.Badge"
            CaricaCB(DCContatto, sql, "NomeSocietà", "IdContatto")
        End If
        ' The box text is then set from C_Contatto, so it shows the contact that the query filter
        ' will use.
        If IsNt(C_Contatto) = False Then
            On Error Resume Next
            DCContatto.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_Contatto)
        End If
        With DCContatto
            DCContatto.Select(0, Len(DCContatto.Text))
        End With
    End Sub
    Private Sub DcContatto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCContatto.KeyPress
        If Asc(e.KeyChar) = System.Windows.Forms.Keys.Enter Then
            On Error Resume Next
        End If
    End Sub
    Private Sub DCContatto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCContatto.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        ' Delete without Shift clears the contact filter and reloads the text for ID 0.
        If KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
            C_Contatto = 0
            On Error Resume Next
            DCContatto.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_Contatto)
        End If
    End Sub
    Private Sub DataGrid1_Click(sender As Object, e As EventArgs) Handles DataGrid1.Click
        ' Saves the scroll and row position that Ridimensiona restores after a refresh; with no
        ' current row, the error is skipped and the older values stay.
        On Error Resume Next
        If IsNt(DataGrid1.Rows.Count) = True Then Exit Sub
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
    End Sub

    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        Dim KeyCode As Short = eventArgs.KeyCode

        ' F12 puts the height of the rows shown, and of rows created later, back to 19.
        If KeyCode = System.Windows.Forms.Keys.F12 Then
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
            Exit Sub
        End If

    End Sub

    Private Sub TraduciFormVisualizzaAcquisti()
        On Error Resume Next
        With Me
            ' The codes EN, ES, PO and FR choose a translation; any other value of Id_LinguaClient
            ' falls to the Italian labels in Case Else.
            Select Case Id_LinguaClient
                Case "EN"
                    Label13.Text = "Field"
                    Label2.Text = "Kind Deb/Creditor"
                    Label4.Text = "Branch"
                    Label5.Text = "Deb/Creditor"
                    Label6.Text = "Date"
                    Label9.Text = "Project"
                Case "ES"
                    Label13.Text = "Rama Adm"
                    Label2.Text = "Tipo Deb/Acreedores"
                    Label4.Text = "Rama"
                    Label5.Text = "Deb/Acreedor"
                    Label6.Text = "Fecha"
                    Label9.Text = "Proyecto"
                Case "PO"
                    Label13.Text = "Filial debitado"
                    Label2.Text = "Type Cre/Devedores"
                    Label4.Text = "Filial"
                    Label5.Text = "Cre/Devedores"
                    Label6.Text = "Data"
                    Label9.Text = "Projeto"
                Case "FR"
                    Label13.Text = "Branche Adm"
                    Label2.Text = "Type Déb/Créancier"
                    Label4.Text = "Branche"
                    Label5.Text = "Déb/Créancier"
                    Label6.Text = "Date"
                    Label9.Text = "Projet"
                Case Else
                    Label13.Text = "Sede Amm"
                    Label2.Text = "Tipo contatto"
                    Label4.Text = "Sede"
                    Label5.Text = "Fornitore"
                    Label6.Text = "Data"
                    Label9.Text = "Progetto"
            End Select
        End With
    End Sub

End Class
