''' <summary>
''' Maintains payment-condition records in CondizioniPagamento: a grid lists every record joined to
''' its decorrenza and tipo incasso descriptions, and a set of boxes edits one record at a time.
''' Double-clicking a grid row runs Visualizza, which copies the row into the boxes and puts its ids
''' into C_idPagamento, C_Decorrenza and C_tipo; picking items in the two combo boxes overwrites the
''' last two. While the user moves through RataAnticipo and Scadenza1 to Scadenza12, CalcolaRate
''' keeps the Scadenza boxes filled from the first one without gaps, counts them into NRrate and
''' rebuilds Descrizione. Enter or Tab in Descrizione runs Salvataggio, which updates the record
''' named by C_idPagamento or adds a new one, then Azzera clears the boxes and ridimensiona reloads
''' the grid and returns to the row at Absolute_Position. The grid column indexes used by Visualizza
''' and ridimensiona depend on the column order of ridimensiona's SELECT.
''' </summary>
Friend Class CondizioniPagamento
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' C_Decorrenza and C_tipo hold the ids that Salvataggio writes, filled either by the combo-box
    ''' handlers or from the grid in Visualizza; C_idPagamento decides whether Salvataggio edits an
    ''' existing row or adds one. All three are Double, so the Nothing assigned by Azzera turns them
    ''' into 0.
    ''' </summary>
    Dim C_Decorrenza, C_idPagamento, C_tipo As Double
    Dim da As New SqlClient.SqlDataAdapter
    Dim ds As New DataSet
    Dim StringaCs As String
    Dim ComTab1 As SqlClient.SqlCommand
    Dim StringaExportDataGrid1 As String
    ''' <summary>
    ''' Shared loop counter, used by the column loops in ridimensiona.
    ''' </summary>
    Dim i As Integer
    ''' <summary>
    ''' Index of the grid row last loaded by Visualizza; ridimensiona scrolls back to it and selects
    ''' it after every reload. It starts at 0, so the first load selects the first row.
    ''' </summary>
    Dim Absolute_Position As Double
    ''' <summary>
    ''' Working copy of the advance amount text. It is handed to ControllaVirgola and then formatted
    ''' with two decimals before it goes back into RataAnticipo.
    ''' </summary>
    Dim ImportoConVirgola As String
    ''' <summary>
    ''' Applied to every grid column each time ridimensiona binds the table; the size is in pixels,
    ''' not points.
    ''' </summary>
    Dim FontGriglia As New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
    ''' <summary>
    ''' The largest Short value, used as the selection length when Salvataggio selects the whole
    ''' content of each box.
    ''' </summary>
    Const MaxChars As Integer = 32767

    Private statusStrip1 As StatusStrip = New StatusStrip()
    Private filterStatusLabel As ToolStripStatusLabel = New ToolStripStatusLabel()
    Private WithEvents showAllLabel As ToolStripStatusLabel = New ToolStripStatusLabel("Show &All")

    ''' <summary>
    ''' Closing this form hands control to TreatForms.Back_Form. Hiding the form, as the decorrenza
    ''' double-click does, does not raise this event.
    ''' </summary>
    Private Sub CondizioniPagamento_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        TreatForms.Back_Form()

    End Sub

    ''' <summary>
    ''' Writes the edit boxes to CondizioniPagamento through the ADODB recordset rrcd1 on connection
    ''' cn. Nothing is saved unless IsNt reports false for C_Decorrenza, Descrizione.Text and
    ''' C_tipo. The check on C_idPagamento picks the path: one row filtered by the id, moved to and
    ''' edited in place, or the whole table opened with a new row appended.
    ''' </summary>
    Private Sub Salvataggio()
        ' The empty Then branch means a missing decorrenza, description or tipo skips the save
        ' with no message, and the boxes keep their contents.
        If IsNt(C_Decorrenza) = True Or IsNt(Descrizione.Text) = True Or IsNt(C_tipo) = True Then
        Else
            ' Runs before Open because an ADODB Recordset that is still open from an earlier use
            ' cannot be opened again with new SQL.
            Close_rrcd()


            If IsNt(C_idPagamento) = False Then
                ' C_idPagamento is a Double joined into the text, so an id of 42 gives "WHERE
                ' idpagamento = 42".
                sql = " SELECT * from CondizioniPagamento"
                sql = sql & vbNewLine & " WHERE  idpagamento = " & C_idPagamento & ""
            Else
                ' The unfiltered query only supplies an updatable recordset on which AddNew can
                ' append the new row.
                sql = " SELECT * from CondizioniPagamento"


            End If

            ' A keyset cursor with pessimistic locking gives an editable recordset; the changes
            ' reach the table only at Update.
            rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If IsNt(C_idPagamento) = False Then
                ' The edit path changes the first row the filter returns.
                rrcd1.MoveFirst()
            Else
                rrcd1.AddNew()
            End If

            Dim RateNumerico As Double
            ' NRrate.Text is converted to Double implicitly. No error handler is active yet in
            ' this method, so empty or non-numeric text raises an error to the caller before any
            ' field is written. CalcolaRate always puts at least 1 here when it runs.
            RateNumerico = NRrate.Text
            rrcd1.Fields("Descrizione").Value = Descrizione.Text

            rrcd1.Fields("NRrate").Value = RateNumerico
            rrcd1.Fields("IDDecorrenza").Value = C_Decorrenza
            ' For RataAnticipo and each Scadenza box, text that passes IsNt is assigned as typed
            ' and the column's type does the conversion; otherwise 0 is stored rather than an
            ' empty value.
            If IsNt(RataAnticipo.Text) = False Then
                rrcd1.Fields("RataAnticipo").Value = RataAnticipo.Text
            Else
                rrcd1.Fields("RataAnticipo").Value = 0
            End If
            If IsNt(Scadenza1.Text) = False Then
                rrcd1.Fields("Scadenza1").Value = Scadenza1.Text
            Else
                rrcd1.Fields("Scadenza1").Value = 0
            End If
            If IsNt(Scadenza2.Text) = False Then
                rrcd1.Fields("Scadenza2").Value = Scadenza2.Text
            Else
                rrcd1.Fields("Scadenza2").Value = 0
            End If
            If IsNt(Scadenza3.Text) = False Then
                rrcd1.Fields("Scadenza3").Value = Scadenza3.Text
            Else
                rrcd1.Fields("Scadenza3").Value = 0
            End If
            If IsNt(Scadenza4.Text) = False Then
                rrcd1.Fields("Scadenza4").Value = Scadenza4.Text
            Else
                rrcd1.Fields("Scadenza4").Value = 0
            End If
            If IsNt(Scadenza5.Text) = False Then
                rrcd1.Fields("Scadenza5").Value = Scadenza5.Text
            Else
                rrcd1.Fields("Scadenza5").Value = 0
            End If
            If IsNt(Scadenza6.Text) = False Then
                rrcd1.Fields("Scadenza6").Value = Scadenza6.Text
            Else
                rrcd1.Fields("Scadenza6").Value = 0
            End If
            If IsNt(Scadenza7.Text) = False Then
                rrcd1.Fields("Scadenza7").Value = Scadenza7.Text
            Else
                rrcd1.Fields("Scadenza7").Value = 0
            End If
            If IsNt(Scadenza8.Text) = False Then
                rrcd1.Fields("Scadenza8").Value = Scadenza8.Text
            Else
                rrcd1.Fields("Scadenza8").Value = 0
            End If
            If IsNt(Scadenza9.Text) = False Then
                rrcd1.Fields("Scadenza9").Value = Scadenza9.Text
            Else
                rrcd1.Fields("Scadenza9").Value = 0
            End If
            If IsNt(Scadenza10.Text) = False Then
                rrcd1.Fields("Scadenza10").Value = Scadenza10.Text
            Else
                rrcd1.Fields("Scadenza10").Value = 0
            End If
            If IsNt(Scadenza11.Text) = False Then
                rrcd1.Fields("Scadenza11").Value = Scadenza11.Text
            Else
                rrcd1.Fields("Scadenza11").Value = 0
            End If
            If IsNt(Scadenza12.Text) = False Then
                rrcd1.Fields("Scadenza12").Value = Scadenza12.Text
            Else
                rrcd1.Fields("Scadenza12").Value = 0
            End If
            ' The id held in C_tipo is stored, not the text shown in the combo box.
            rrcd1.Fields("IdTipoRimessa").Value = C_tipo
            rrcd1.Update()
            ' Closing right after Update releases the pessimistic lock on the row.
            Close_rrcd()

            ' After a save the next save adds a new row unless another grid row is loaded first.
            C_idPagamento = 0

            Azzera()

            ' From here on every error is skipped. Each Focus call moves focus on, so it ends on
            ' IdTipoRimessa. After Azzera most boxes are empty, so the Select calls in practice
            ' only highlight the "0,00" in RataAnticipo.
            On Error Resume Next
            IDPagamento.Focus()
            On Error Resume Next
            Descrizione.Focus()
            On Error Resume Next
            NRrate.Focus()

            On Error Resume Next
            RataAnticipo.Select(0, MaxChars)

            On Error Resume Next
            Scadenza1.Select(0, MaxChars)

            On Error Resume Next
            Scadenza2.Select(0, MaxChars)

            On Error Resume Next
            Scadenza3.Select(0, MaxChars)

            On Error Resume Next
            Scadenza4.Select(0, MaxChars)

            On Error Resume Next
            Scadenza5.Select(0, MaxChars)

            On Error Resume Next
            Scadenza6.Select(0, MaxChars)

            On Error Resume Next
            Scadenza7.Select(0, MaxChars)

            On Error Resume Next
            Scadenza8.Select(0, MaxChars)

            On Error Resume Next
            Scadenza9.Select(0, MaxChars)

            On Error Resume Next
            Scadenza10.Select(0, MaxChars)

            On Error Resume Next
            Scadenza11.Select(0, MaxChars)

            On Error Resume Next
            Scadenza12.Select(0, MaxChars)

            On Error Resume Next
            IdTipoRimessa.Focus()

            On Error Resume Next
            ' Reloads the grid so the saved row shows up, then selects the row at
            ' Absolute_Position again.
            ridimensiona()

        End If

    End Sub

    ''' <summary>
    ''' Resets the editor for a new record. RataAnticipo gets "0,00" with a comma decimal, the same
    ''' text RataAnticipo_KeyPress falls back to, and the three ids go to 0.
    ''' </summary>
    Private Sub Azzera()

        Descrizione.Text = ""
        NRrate.Text = ""
        C_Decorrenza = Nothing
        RataAnticipo.Text = "0,00"
        Scadenza1.Text = ""
        Scadenza2.Text = ""
        Scadenza3.Text = ""
        Scadenza4.Text = ""
        Scadenza5.Text = ""
        Scadenza6.Text = ""
        Scadenza7.Text = ""
        Scadenza8.Text = ""
        Scadenza9.Text = ""
        Scadenza10.Text = ""
        Scadenza11.Text = ""
        Scadenza12.Text = ""
        C_tipo = Nothing
        C_idPagamento = 0
        ' Clearing the combo text leaves the ids at 0, so a save needs a new pick in both combo
        ' boxes or a grid row loaded through Visualizza.
        IDDecorrenza.Text = ""
        IdTipoRimessa.Text = ""
    End Sub

    ''' <summary>
    ''' Copies the current grid row into the edit boxes and ids, and returns at once when no row is
    ''' current. Cells 0 and 3 are IDPagamento and IDDecorrenza, by position in ridimensiona's
    ''' SELECT; the others are read by column name.
    ''' </summary>
    Private Sub Visualizza()

        If Me.DataGrid1.CurrentRow Is Nothing Then
            Exit Sub
        End If

        ' Saved so that ridimensiona can return to this row after a save reloads the grid.
        Absolute_Position = Me.DataGrid1.CurrentRow.Index

        ' A DBNull cell cannot be converted to String or Double. With Resume Next that assignment
        ' is skipped, and the box or id keeps whatever it held before.
        On Error Resume Next

        C_idPagamento = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value
        Descrizione.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Descrizione").Value
        NRrate.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("NRrate").Value

        C_Decorrenza = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(3).Value
        ' The combo box shows the text CaricaValore returns for the id from
        ' CondizioniPagamentoDecorrenza, while C_Decorrenza keeps the numeric id that Salvataggio
        ' writes.
        IDDecorrenza.Text = CaricaValore("CondizioniPagamentoDecorrenza", "Descrizione", "Iddecorrenza", C_Decorrenza)
        RataAnticipo.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("RataAnticipo").Value

        Scadenza1.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Scadenza1").Value
        Scadenza2.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Scadenza2").Value
        Scadenza3.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Scadenza3").Value
        Scadenza4.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Scadenza4").Value
        Scadenza5.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Scadenza5").Value
        Scadenza6.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Scadenza6").Value
        Scadenza7.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Scadenza7").Value
        Scadenza8.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Scadenza8").Value
        Scadenza9.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Scadenza9").Value
        Scadenza10.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Scadenza10").Value
        Scadenza11.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Scadenza11").Value
        Scadenza12.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Scadenza12").Value
        ' The tipo id put into the box here is replaced two lines down by the text CaricaValore
        ' returns; C_tipo keeps the id.
        IdTipoRimessa.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdTipoRimessa").Value
        C_tipo = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdTipoRimessa").Value
        IdTipoRimessa.Text = CaricaValore("CondizioniPagamentoTipoIncasso", "Descrizione", "idtiporimessa", C_tipo)

        ' These blocks cascade: the first Scadenza box for which IsNt reports true is blanked
        ' together with every box after it. For example, 30, empty, 90 in the first three boxes
        ' leaves only 30, because the empty second box clears the third.
        If IsNt(Scadenza1.Text) = True Then
            Scadenza1.Text = ""
            Scadenza2.Text = ""
            Scadenza3.Text = ""
            Scadenza4.Text = ""
            Scadenza5.Text = ""
            Scadenza6.Text = ""
            Scadenza7.Text = ""
            Scadenza8.Text = ""
            Scadenza9.Text = ""
            Scadenza10.Text = ""
            Scadenza11.Text = ""
            Scadenza12.Text = ""
        End If

        If IsNt(Scadenza2.Text) = True Then
            Scadenza2.Text = ""
            Scadenza3.Text = ""
            Scadenza4.Text = ""
            Scadenza5.Text = ""
            Scadenza6.Text = ""
            Scadenza7.Text = ""
            Scadenza8.Text = ""
            Scadenza9.Text = ""
            Scadenza10.Text = ""
            Scadenza11.Text = ""
            Scadenza12.Text = ""
        End If

        If IsNt(Scadenza3.Text) = True Then
            Scadenza3.Text = ""
            Scadenza4.Text = ""
            Scadenza5.Text = ""
            Scadenza6.Text = ""
            Scadenza7.Text = ""
            Scadenza8.Text = ""
            Scadenza9.Text = ""
            Scadenza10.Text = ""
            Scadenza11.Text = ""
            Scadenza12.Text = ""
        End If

        If IsNt(Scadenza4.Text) = True Then
            Scadenza4.Text = ""
            Scadenza5.Text = ""
            Scadenza6.Text = ""
            Scadenza7.Text = ""
            Scadenza8.Text = ""
            Scadenza9.Text = ""
            Scadenza10.Text = ""
            Scadenza11.Text = ""
            Scadenza12.Text = ""
        End If

        If IsNt(Scadenza5.Text) = True Then
            Scadenza5.Text = ""
            Scadenza6.Text = ""
            Scadenza7.Text = ""
            Scadenza8.Text = ""
            Scadenza9.Text = ""
            Scadenza10.Text = ""
            Scadenza11.Text = ""
            Scadenza12.Text = ""
        End If

        If IsNt(Scadenza6.Text) = True Then
            Scadenza6.Text = ""
            Scadenza7.Text = ""
            Scadenza8.Text = ""
            Scadenza9.Text = ""
            Scadenza10.Text = ""
            Scadenza11.Text = ""
            Scadenza12.Text = ""
        End If

        If IsNt(Scadenza7.Text) = True Then
            Scadenza7.Text = ""
            Scadenza8.Text = ""
            Scadenza9.Text = ""
            Scadenza10.Text = ""
            Scadenza11.Text = ""
            Scadenza12.Text = ""
        End If

        If IsNt(Scadenza8.Text) = True Then
            Scadenza8.Text = ""
            Scadenza9.Text = ""
            Scadenza10.Text = ""
            Scadenza11.Text = ""
            Scadenza12.Text = ""
        End If

        If IsNt(Scadenza9.Text) = True Then
            Scadenza9.Text = ""
            Scadenza10.Text = ""
            Scadenza11.Text = ""
            Scadenza12.Text = ""
        End If

        If IsNt(Scadenza10.Text) = True Then
            Scadenza10.Text = ""
            Scadenza11.Text = ""
            Scadenza12.Text = ""
        End If

        If IsNt(Scadenza11.Text) = True Then
            Scadenza11.Text = ""
            Scadenza12.Text = ""
        End If

        If IsNt(Scadenza12.Text) = True Then
            Scadenza12.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the grid. It opens cs through Apri_Cs, loads the join query into a new CPAdo table
    ''' through a data reader, binds it through a fresh BindingSource, then sets fonts, read-only
    ''' flags, column visibility, widths and headers, and scrolls back to the saved row. Resume Next
    ''' covers the whole method, so a failing step is skipped and the rest still runs.
    ''' </summary>
    Private Sub ridimensiona()

        On Error Resume Next

        Apri_Cs()

        ' A new DataTable on each call drops the rows and columns of the previous load before the
        ' reader fills it again.
        CPAdo = New DataTable

        ' Command object used to populate the data table
        ComTab1 = cs.CreateCommand
        sql = "SELECT CondizioniPagamento.IDPagamento "
        sql = sql & ",CondizioniPagamento.Descrizione,"
        sql = sql & " CondizioniPagamento.NRrate,"
        sql = sql & "CondizioniPagamento.IDDecorrenza, "
        sql = sql & "CondizioniPagamentoDecorrenza.Descrizione as Decorrenza, "
        sql = sql & "CondizioniPagamento.RataAnticipo, "
        sql = sql & "CondizioniPagamento.Scadenza1, "
        sql = sql & "CondizioniPagamento.Scadenza2, "
        sql = sql & "CondizioniPagamento.Scadenza3, "
        sql = sql & "CondizioniPagamento.Scadenza4, "
        sql = sql & "CondizioniPagamento.Scadenza5, "
        sql = sql & "CondizioniPagamento.Scadenza6, "
        sql = sql & "CondizioniPagamento.Scadenza7, "
        sql = sql & "CondizioniPagamento.Scadenza8, "
        sql = sql & "CondizioniPagamento.Scadenza9, "
        sql = sql & "CondizioniPagamento.Scadenza10, "
        sql = sql & "CondizioniPagamento.Scadenza11, "
        sql = sql & "CondizioniPagamento.Scadenza12, "
        sql = sql & "CondizioniPagamento.IdTipoRimessa, "
        sql = sql & "CondizioniPagamentoTipoIncasso.Descrizione  as Tipo"
        sql = sql & " FROM (CondizioniPagamentoDecorrenza "
        ' Both joins are inner joins, so a record whose IDDecorrenza or IdTipoRimessa has no match
        ' in its lookup table does not appear in the grid.
        sql = sql & "INNER JOIN CondizioniPagamento ON CondizioniPagamentoDecorrenza.IDDecorrenza = CondizioniPagamento.IDDecorrenza) "
        sql = sql & "INNER JOIN CondizioniPagamentoTipoIncasso ON CondizioniPagamento.IdTipoRimessa = CondizioniPagamentoTipoIncasso.IdTipoRimessa"
        sql = sql & " order by CondizioniPagamento.Descrizione "

        ComTab1.CommandText = sql
        ' Keeps a copy of the query text that fills the grid.
        StringaExportDataGrid1 = ComTab1.CommandText

        CPAdo.Clear()

        ' The columns are created in SELECT order: 0 IDPagamento, 1 Descrizione, 2 NRrate, 3
        ' IDDecorrenza, 4 Decorrenza, 5 RataAnticipo, 6 to 17 Scadenza1 to Scadenza12, 18
        ' IdTipoRimessa, 19 Tipo. Every numeric column index below and in Visualizza depends on
        ' this order.
        CPAdo.Load(ComTab1.ExecuteReader())

        ComTab1.Dispose()

        DataGrid1.InitializeLifetimeService()

        Dim bs As New BindingSource

        bs.DataSource = CPAdo

        DataGrid1.ReadOnly = False

        DataGrid1.DataSource = bs

        If Me.DataGrid1.DataSource IsNot Nothing Then
            For Each col As DataGridViewColumn In DataGrid1.Columns
                col.DefaultCellStyle.Font = FontGriglia
            Next
        End If

        DataGrid1.RowTemplate.Height = 19
        ' The connection can close here because the reader's rows are already copied into CPAdo.
        cs.Close()

        ' The grid and each of its columns are made read-only, so edits go through the boxes and
        ' Salvataggio only.
        DataGrid1.ReadOnly = True
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next

        ' Hides RataAnticipo, the twelve Scadenza columns and IdTipoRimessa. With columns 0 and 3
        ' hidden below, the grid shows Descrizione, NRrate, Decorrenza and Tipo.
        For i = 5 To 18
            DataGrid1.Columns(i).Visible = False
        Next

        'compongo la stringa

        sql = "SELECT CondizioniPagamento.IDPagamento "
        sql = sql & ",CondizioniPagamento.Descrizione,"
        sql = sql & " CondizioniPagamento.NRrate,"
        sql = sql & "CondizioniPagamento.IDDecorrenza, "
        sql = sql & "CondizioniPagamentoDecorrenza.Descrizione as Decorrenza, "
        sql = sql & "CondizioniPagamento.RataAnticipo, "

        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Width = 250
        DataGrid1.Columns(2).Width = 60
        DataGrid1.Columns(3).Visible = False
        DataGrid1.Columns(4).HeaderText = "Decorrenza"
        DataGrid1.Columns(4).Width = 150
        DataGrid1.Columns(19).HeaderText = "Tipo Pagamento"

        On Error Resume Next

        ' Returns to the row last loaded by Visualizza. If the reload has fewer rows than that
        ' index, the error is skipped and nothing is selected.
        If IsNt(Absolute_Position) = False Then
            DataGrid1.FirstDisplayedScrollingRowIndex = CInt(Absolute_Position)
            DataGrid1.ClearSelection()
            DataGrid1.Rows(CInt(Absolute_Position)).Selected = True
        End If
    End Sub
    ''' <summary>
    ''' Loads the clicked row for editing and starts the edit at the decorrenza combo box.
    ''' </summary>
    Private Sub DataGrid1_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick

        Visualizza()

        IDDecorrenza.Focus()

    End Sub
    ''' <summary>
    ''' Recomputes through CalcolaRate first. When Descrizione is still empty, it builds a fallback
    ''' from the tipo text, the decorrenza text and Scadenza1 to Scadenza10, joined by double
    ''' spaces; CalcolaRate uses " a " and "-" and includes all twelve boxes.
    ''' </summary>
    Private Sub Descrizione_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Descrizione.Enter

        On Error Resume Next

        CalcolaRate()

        ' The fallback runs only when CalcolaRate left Descrizione empty, which needs
        ' IdTipoRimessa.Text to fail CalcolaRate's check. With an empty tipo, decorrenza D and
        ' boxes 30 and 60, the result is " D  30  60".
        If IsNt(Descrizione.Text) = True Then
            Descrizione.Text = IdTipoRimessa.Text
            If IsNt(IDDecorrenza.Text) = False Then
                Descrizione.Text = Descrizione.Text & " " & IDDecorrenza.Text
            End If
            If IsNt(Scadenza1.Text) = False Then
                Descrizione.Text = Descrizione.Text & "  " & Scadenza1.Text
            End If
            If IsNt(Scadenza2.Text) = False Then
                Descrizione.Text = Descrizione.Text & "  " & Scadenza2.Text
            End If
            If IsNt(Scadenza3.Text) = False Then
                Descrizione.Text = Descrizione.Text & "  " & Scadenza3.Text
            End If
            If IsNt(Scadenza4.Text) = False Then
                Descrizione.Text = Descrizione.Text & "  " & Scadenza4.Text
            End If
            If IsNt(Scadenza5.Text) = False Then
                Descrizione.Text = Descrizione.Text & "  " & Scadenza5.Text
            End If
            If IsNt(Scadenza6.Text) = False Then
                Descrizione.Text = Descrizione.Text & "  " & Scadenza6.Text
            End If
            If IsNt(Scadenza7.Text) = False Then
                Descrizione.Text = Descrizione.Text & "  " & Scadenza7.Text
            End If
            If IsNt(Scadenza8.Text) = False Then
                Descrizione.Text = Descrizione.Text & "  " & Scadenza8.Text
            End If
            If IsNt(Scadenza9.Text) = False Then
                Descrizione.Text = Descrizione.Text & "  " & Scadenza9.Text
            End If
            If IsNt(Scadenza10.Text) = False Then
                Descrizione.Text = Descrizione.Text & "  " & Scadenza10.Text
            End If
        End If

        On Error Resume Next
        ' Selecting all the text lets the user accept the built description with Enter or type
        ' over it.
        Descrizione.Select(0, Len(Descrizione.Text))
    End Sub
    ''' <summary>
    ''' Enter (13) or Tab (9) cuts the description to its first 50 characters, saves through
    ''' Salvataggio and then moves focus to IDDecorrenza for the next record.
    ''' </summary>
    Private Sub Descrizione_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Descrizione.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            If Len(Descrizione.Text) > 50 Then
                Descrizione.Text = Mid(Descrizione.Text, 1, 50)
            End If
            Salvataggio()

            IDDecorrenza.Focus()

        End If

        ' KeyChar is written back from KeyAscii, and the key is swallowed only when KeyAscii is 0;
        ' this handler leaves it as the key typed.
        eventArgs.KeyChar = Chr(KeyAscii)

        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub
    ''' <summary>
    ''' Fills the decorrenza and tipo combo boxes from their lookup tables, sorted by description,
    ''' then builds the grid. Load errors are skipped, so a failing query leaves that combo box or
    ''' the grid empty.
    ''' </summary>
    Private Sub CondizioniPagamento_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load

        On Error Resume Next

        CaricaCB(IDDecorrenza, "SELECT * from  CondizioniPagamentoDecorrenza order by Descrizione", "Descrizione", "iddecorrenza")

        CaricaCB(IdTipoRimessa, "SELECT * from  CondizioniPagamentoTipoIncasso order by descrizione", "Descrizione", "idtiporimessa")

        ridimensiona()

    End Sub
    ''' <summary>
    ''' Enter or Tab in the decorrenza combo box moves on to RataAnticipo.
    ''' </summary>
    Private Sub IDDecorrenza_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles IDDecorrenza.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            RataAnticipo.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Stores the committed tipo id in C_tipo, the value Salvataggio writes; a null SelectedValue
    ''' leaves C_tipo as it was. Moving focus to Descrizione fires Descrizione_Enter, which rebuilds
    ''' the description with the new tipo.
    ''' </summary>
    Private Sub IdTipoRimessa_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles IdTipoRimessa.SelectionChangeCommitted

        If IdTipoRimessa.SelectedValue Is Nothing Then
            Exit Sub
        Else

        End If
        C_tipo = IdTipoRimessa.SelectedValue

        Descrizione.Focus()

    End Sub
    ''' <summary>
    ''' Stores the committed decorrenza id in C_Decorrenza and sets the box text to the item's
    ''' display text, so CalcolaRate uses that text at the end of the description.
    ''' </summary>
    Private Sub IDDecorrenza_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles IDDecorrenza.SelectionChangeCommitted

        If IDDecorrenza.SelectedValue Is Nothing Then
            Exit Sub
        Else

        End If
        C_Decorrenza = IDDecorrenza.SelectedValue
        IDDecorrenza.Text = IDDecorrenza.GetItemText(IDDecorrenza.SelectedItem)

        RataAnticipo.Focus()

    End Sub

    Private Sub IDDecorrenza_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles IDDecorrenza.MouseDoubleClick

        If Asc(CStr(e.Clicks)) < 2 Then
            Exit Sub
        End If

        ' Opens the CondizioniPagamentoDecorrenza form through TreatForms and hides this one.
        ' Hiding it keeps the boxes and ids in memory and does not raise FormClosed.
        TreatForms.LoadForm("CondizioniPagamentoDecorrenza", True)

        Me.Hide()

    End Sub

    ''' <summary>
    ''' Normalises the Scadenza boxes with the same cascade as Visualizza, so the filled boxes
    ''' always start at Scadenza1 without gaps, then sets NRrate and rebuilds Descrizione. Because
    ''' the filled boxes are contiguous, the last filled index equals their count. For tipo T, boxes
    ''' 30 and 60 and decorrenza D, NRrate becomes 2 and Descrizione "T a 30-60 D".
    ''' </summary>
    Private Sub CalcolaRate()
        On Error Resume Next

        If IsNt(Scadenza1.Text) = True Then
            Scadenza1.Text = ""
            Scadenza2.Text = ""
            Scadenza3.Text = ""
            Scadenza4.Text = ""
            Scadenza5.Text = ""
            Scadenza6.Text = ""
            Scadenza7.Text = ""
            Scadenza8.Text = ""
            Scadenza9.Text = ""
            Scadenza10.Text = ""
            Scadenza11.Text = ""
            Scadenza12.Text = ""
        End If

        If IsNt(Scadenza2.Text) = True Then
            Scadenza2.Text = ""
            Scadenza3.Text = ""
            Scadenza4.Text = ""
            Scadenza5.Text = ""
            Scadenza6.Text = ""
            Scadenza7.Text = ""
            Scadenza8.Text = ""
            Scadenza9.Text = ""
            Scadenza10.Text = ""
            Scadenza11.Text = ""
            Scadenza12.Text = ""
        End If

        If IsNt(Scadenza3.Text) = True Then
            Scadenza3.Text = ""
            Scadenza4.Text = ""
            Scadenza5.Text = ""
            Scadenza6.Text = ""
            Scadenza7.Text = ""
            Scadenza8.Text = ""
            Scadenza9.Text = ""
            Scadenza10.Text = ""
            Scadenza11.Text = ""
            Scadenza12.Text = ""
        End If

        If IsNt(Scadenza4.Text) = True Then
            Scadenza4.Text = ""
            Scadenza5.Text = ""
            Scadenza6.Text = ""
            Scadenza7.Text = ""
            Scadenza8.Text = ""
            Scadenza9.Text = ""
            Scadenza10.Text = ""
            Scadenza11.Text = ""
            Scadenza12.Text = ""
        End If

        If IsNt(Scadenza5.Text) = True Then
            Scadenza5.Text = ""
            Scadenza6.Text = ""
            Scadenza7.Text = ""
            Scadenza8.Text = ""
            Scadenza9.Text = ""
            Scadenza10.Text = ""
            Scadenza11.Text = ""
            Scadenza12.Text = ""
        End If

        If IsNt(Scadenza6.Text) = True Then
            Scadenza6.Text = ""
            Scadenza7.Text = ""
            Scadenza8.Text = ""
            Scadenza9.Text = ""
            Scadenza10.Text = ""
            Scadenza11.Text = ""
            Scadenza12.Text = ""
        End If

        If IsNt(Scadenza7.Text) = True Then
            Scadenza7.Text = ""
            Scadenza8.Text = ""
            Scadenza9.Text = ""
            Scadenza10.Text = ""
            Scadenza11.Text = ""
            Scadenza12.Text = ""
        End If

        If IsNt(Scadenza8.Text) = True Then
            Scadenza8.Text = ""
            Scadenza9.Text = ""
            Scadenza10.Text = ""
            Scadenza11.Text = ""
            Scadenza12.Text = ""
        End If

        If IsNt(Scadenza9.Text) = True Then
            Scadenza9.Text = ""
            Scadenza10.Text = ""
            Scadenza11.Text = ""
            Scadenza12.Text = ""
        End If

        If IsNt(Scadenza10.Text) = True Then
            Scadenza10.Text = ""
            Scadenza11.Text = ""
            Scadenza12.Text = ""
        End If

        If IsNt(Scadenza11.Text) = True Then
            Scadenza11.Text = ""
            Scadenza12.Text = ""
        End If

        If IsNt(Scadenza12.Text) = True Then
            Scadenza12.Text = ""
        End If

        ' NRrate is 1 even when Scadenza1 is empty. When the tipo text is missing, the block below
        ' is skipped, so NRrate stays 1 whatever the Scadenza boxes hold.
        NRrate.Text = 1

        ' When a tipo is shown, any description typed by hand is overwritten. This method runs on
        ' entering NRrate, Descrizione and every Scadenza box, so a typed description survives
        ' only if it is saved before focus moves through those boxes again.
        If IsNt(IdTipoRimessa.Text) = False And IdTipoRimessa.Text <> "" Then

            Descrizione.Text = IdTipoRimessa.Text
            ' With Scadenza1 empty, the text still gets " a " and ends as "T a  D".
            Descrizione.Text = Descrizione.Text & " a " & Scadenza1.Text

            If IsNt(Scadenza2.Text) = False Then
                NRrate.Text = 2
                Descrizione.Text = Descrizione.Text & "-" & Scadenza2.Text
            End If
            If IsNt(Scadenza3.Text) = False Then
                NRrate.Text = 3
                Descrizione.Text = Descrizione.Text & "-" & Scadenza3.Text
            End If
            If IsNt(Scadenza4.Text) = False Then
                NRrate.Text = 4
                Descrizione.Text = Descrizione.Text & "-" & Scadenza4.Text
            End If
            If IsNt(Scadenza5.Text) = False Then
                NRrate.Text = 5
                Descrizione.Text = Descrizione.Text & "-" & Scadenza5.Text
            End If
            If IsNt(Scadenza6.Text) = False Then
                NRrate.Text = 6
                Descrizione.Text = Descrizione.Text & "-" & Scadenza6.Text
            End If
            If IsNt(Scadenza7.Text) = False Then
                NRrate.Text = 7
                Descrizione.Text = Descrizione.Text & "-" & Scadenza7.Text
            End If
            If IsNt(Scadenza8.Text) = False Then
                NRrate.Text = 8
                Descrizione.Text = Descrizione.Text & "-" & Scadenza8.Text
            End If
            If IsNt(Scadenza9.Text) = False Then
                NRrate.Text = 9
                Descrizione.Text = Descrizione.Text & "-" & Scadenza9.Text
            End If
            If IsNt(Scadenza10.Text) = False Then
                NRrate.Text = 10
                Descrizione.Text = Descrizione.Text & "-" & Scadenza10.Text
            End If

            If IsNt(Scadenza11.Text) = False Then
                NRrate.Text = 11
                Descrizione.Text = Descrizione.Text & "-" & Scadenza11.Text
            End If
            If IsNt(Scadenza12.Text) = False Then
                NRrate.Text = 12
                Descrizione.Text = Descrizione.Text & "-" & Scadenza12.Text
            End If

            Descrizione.Text = Descrizione.Text & " " & IDDecorrenza.Text
        End If

    End Sub

    ''' <summary>
    ''' Selects the whole text on entry, so typing replaces the current tipo.
    ''' </summary>
    Private Sub IdTipoRimessa_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles IdTipoRimessa.Enter
        IdTipoRimessa.Select(0, Len(IdTipoRimessa.Text))
    End Sub
    ''' <summary>
    ''' Enter or Tab moves to Descrizione only when IsNt reports false for C_tipo; otherwise focus
    ''' stays on the combo box.
    ''' </summary>
    Private Sub IdTipoRimessa_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles IdTipoRimessa.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If IsNt(C_tipo) = False Then
                Descrizione.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Recounts on entry so NRrate matches the Scadenza boxes as they are now.
    ''' </summary>
    Private Sub NrRate_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NRrate.Enter
        CalcolaRate()
    End Sub
    Private Sub RataAnticipo_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RataAnticipo.Enter
        On Error Resume Next
        ' Selects the whole amount on entry, so typing replaces it.
        RataAnticipo.Select(0, Len(RataAnticipo.Text))

    End Sub
    ''' <summary>
    ''' On Enter or Tab a non-empty amount goes through ControllaVirgola and FormatNumber with two
    ''' decimals, using the current culture's decimal separator: "5" becomes "5,00" under a
    ''' comma-decimal culture. An empty box stays empty and Salvataggio then stores 0. Focus moves
    ''' to Scadenza1 either way.
    ''' </summary>
    Private Sub RataAnticipo_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles RataAnticipo.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)


        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNt(RataAnticipo.Text) = False Then
                If IsNt(RataAnticipo.Text) = False Then

                    ImportoConVirgola = RataAnticipo.Text

                    ControllaVirgola(ImportoConVirgola)

                    RataAnticipo.Text = FormatNumber(ImportoConVirgola, 2)
                Else
                    RataAnticipo.Text = "0,00"
                End If

            End If

            Scadenza1.Focus()

        End If

        eventArgs.KeyChar = Chr(KeyAscii)

        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' The Scadenza KeyPress handlers all follow this pattern: on Enter or Tab they recompute
    ''' through CalcolaRate, then go to the next box, or back to IdTipoRimessa when this box is
    ''' empty, so the first empty box ends the due list.
    ''' </summary>
    Private Sub Scadenza1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Scadenza1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            CalcolaRate()

            If IsNt(Scadenza1.Text) = True Then
                IdTipoRimessa.Focus()
            Else
                Scadenza2.Focus()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Scadenza10 leads to Scadenza11, or to IdTipoRimessa when empty.
    ''' </summary>
    Private Sub Scadenza10_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Scadenza10.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            CalcolaRate()

            If IsNt(Scadenza10.Text) = True Then
                IdTipoRimessa.Focus()
            Else
                Scadenza11.Focus()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Scadenza11 leads to Scadenza12, or to IdTipoRimessa when empty.
    ''' </summary>
    Private Sub Scadenza11_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Scadenza11.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            CalcolaRate()

            If IsNt(Scadenza11.Text) = True Then
                IdTipoRimessa.Focus()
            Else
                Scadenza12.Focus()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Scadenza12 is the last box, so Enter or Tab always goes back to IdTipoRimessa after
    ''' recomputing.
    ''' </summary>
    Private Sub Scadenza12_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Scadenza12.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            CalcolaRate()
            IdTipoRimessa.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Leaving Scadenza12 by any route recomputes, and an empty Scadenza12 sends focus back to
    ''' IdTipoRimessa.
    ''' </summary>
    Private Sub Scadenza12_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Scadenza12.Leave
        CalcolaRate()

        If IsNt(Scadenza12.Text) = True Then
            IdTipoRimessa.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Scadenza2 leads to Scadenza3, or to IdTipoRimessa when empty.
    ''' </summary>
    Private Sub Scadenza2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Scadenza2.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            CalcolaRate()

            If IsNt(Scadenza2.Text) = True Then
                IdTipoRimessa.Focus()
            Else
                Scadenza3.Focus()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Scadenza3 leads to Scadenza4, or to IdTipoRimessa when empty.
    ''' </summary>
    Private Sub Scadenza3_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Scadenza3.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            CalcolaRate()

            If IsNt(Scadenza3.Text) = True Then
                IdTipoRimessa.Focus()
            Else
                Scadenza4.Focus()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Scadenza4 leads to Scadenza5, or to IdTipoRimessa when empty.
    ''' </summary>
    Private Sub Scadenza4_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Scadenza4.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            CalcolaRate()

            If IsNt(Scadenza4.Text) = True Then
                IdTipoRimessa.Focus()
            Else
                Scadenza5.Focus()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Each Scadenza Enter handler recomputes before it selects the text. Because of the cascade in
    ''' CalcolaRate, entering a box while an earlier box is empty blanks this box too: tabbing into
    ''' Scadenza3 with Scadenza2 empty clears Scadenza3.
    ''' </summary>
    Private Sub Scadenza1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Scadenza1.Enter
        CalcolaRate()
        On Error Resume Next
        Scadenza1.Select(0, Len(Scadenza1.Text)) 'seleziono form tutto il testo
    End Sub
    Private Sub Scadenza10_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Scadenza10.Enter
        CalcolaRate()
        On Error Resume Next
        Scadenza10.Select(0, Len(Scadenza10.Text)) 'seleziono form tutto il testo
    End Sub
    Private Sub Scadenza11_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Scadenza11.Enter
        CalcolaRate()
        On Error Resume Next
        Scadenza11.Select(0, Len(Scadenza11.Text)) 'seleziono form tutto il testo
    End Sub
    Private Sub Scadenza12_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Scadenza12.Enter
        CalcolaRate()
        On Error Resume Next
        Scadenza12.Select(0, Len(Scadenza12.Text)) 'seleziono form tutto il testo
    End Sub
    Private Sub Scadenza2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Scadenza2.Enter
        CalcolaRate()
        On Error Resume Next
        Scadenza2.Select(0, Len(Scadenza2.Text)) 'seleziono form tutto il testo
    End Sub
    Private Sub Scadenza3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Scadenza3.Enter
        CalcolaRate()
        On Error Resume Next
        Scadenza3.Select(0, Len(Scadenza3.Text)) 'seleziono form tutto il testo
    End Sub
    Private Sub Scadenza4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Scadenza4.Enter
        CalcolaRate()
        On Error Resume Next
        Scadenza4.Select(0, Len(Scadenza4.Text)) 'seleziono form tutto il testo
    End Sub
    Private Sub Scadenza5_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Scadenza5.Enter
        CalcolaRate()
        On Error Resume Next
        Scadenza5.Select(0, Len(Scadenza5.Text)) 'seleziono form tutto il testo
    End Sub
    Private Sub Scadenza6_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Scadenza6.Enter
        CalcolaRate()
        On Error Resume Next
        Scadenza6.Select(0, Len(Scadenza6.Text)) 'seleziono form tutto il testo
    End Sub
    Private Sub Scadenza7_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Scadenza7.Enter
        CalcolaRate()
        On Error Resume Next
        Scadenza7.Select(0, Len(Scadenza7.Text)) 'seleziono form tutto il testo
    End Sub
    Private Sub Scadenza8_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Scadenza8.Enter
        CalcolaRate()
        On Error Resume Next
        Scadenza8.Select(0, Len(Scadenza8.Text)) 'seleziono form tutto il testo
    End Sub
    Private Sub Scadenza9_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Scadenza9.Enter
        CalcolaRate()
        On Error Resume Next
        Scadenza9.Select(0, Len(Scadenza9.Text)) 'seleziono form tutto il testo
    End Sub
    ''' <summary>
    ''' Scadenza5 leads to Scadenza6, or to IdTipoRimessa when empty.
    ''' </summary>
    Private Sub Scadenza5_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Scadenza5.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            CalcolaRate()

            If IsNt(Scadenza5.Text) = True Then
                IdTipoRimessa.Focus()
            Else
                Scadenza6.Focus()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Scadenza6 leads to Scadenza7, or to IdTipoRimessa when empty.
    ''' </summary>
    Private Sub Scadenza6_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Scadenza6.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            CalcolaRate()

            If IsNt(Scadenza6.Text) = True Then
                IdTipoRimessa.Focus()
            Else
                Scadenza7.Focus()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Scadenza7 leads to Scadenza8, or to IdTipoRimessa when empty.
    ''' </summary>
    Private Sub Scadenza7_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Scadenza7.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            CalcolaRate()

            If IsNt(Scadenza7.Text) = True Then
                IdTipoRimessa.Focus()
            Else
                Scadenza8.Focus()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Scadenza8 leads to Scadenza9, or to IdTipoRimessa when empty.
    ''' </summary>
    Private Sub Scadenza8_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Scadenza8.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            CalcolaRate()

            If IsNt(Scadenza8.Text) = True Then
                IdTipoRimessa.Focus()
            Else
                Scadenza9.Focus()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Scadenza9 leads to Scadenza10, or to IdTipoRimessa when empty.
    ''' </summary>
    Private Sub Scadenza9_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Scadenza9.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            CalcolaRate()

            If IsNt(Scadenza9.Text) = True Then
                IdTipoRimessa.Focus()
            Else
                Scadenza10.Focus()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Close raises FormClosed, which hands control to TreatForms.Back_Form. An error while closing
    ''' jumps to L1, which resumes at L0 and leaves the method, so the failure is dropped without a
    ''' message.
    ''' </summary>
    Private Sub Chiudi_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Chiudi.Click

        On Error GoTo L1

        Close()

L0:     Exit Sub
L1:     Resume L0

    End Sub

    ''' <summary>
    ''' Only F12 does anything here; any other key is ignored, and errors while resizing rows are
    ''' skipped.
    ''' </summary>
    Private Sub DataGrid1_KeyUp(sender As Object, eventArgs As KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If DataGrid1 Is Nothing = True Then
            Exit Sub
        End If
        If eventArgs.KeyCode = Keys.F12 Then
            ' F12 puts the height of the rows shown, and of rows created later, back to 19.
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        Else

        End If
    End Sub
End Class
