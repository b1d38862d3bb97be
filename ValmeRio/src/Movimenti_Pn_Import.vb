' Lists double-entry movements from PartitaDoppia that can be imported into the extra accounting
' table partitadoppiaextra of the current reporting project, and copies the ones the user flags.
' Ridimensiona is the central reload: it fills the currency grid (DataGrid3), the movement grid
' (DataGrid1) filtered by the date boxes and the chosen currency, and the totals. Each handler
' that changes a flag, a filter or the data calls it afterwards. Flags live in the Seleziona
' column of the database, not in the grid, so they survive every reload. The handlers share the
' sql string, the rrcd0 recordset, Id_Progetto, C_Valuta and the saved grid positions.
Imports ADODB
Imports Microsoft.Office.Interop
Imports System.Data.SqlClient

Partial Friend Class Movimenti_Pn_Import
    Inherits System.Windows.Forms.Form

    Public WithEvents Valuta As DataTable = New DataTable
    Public WithEvents Elenco As DataTable = New DataTable
    Dim Saldo_euro As Double
    Dim Ricevuto_euro As Double
    Dim Pagato_euro As Double
    Dim StringaCs As String
    ''' <summary>
    ''' These two hold the last SQL text Ridimensiona ran for DataGrid3 and DataGrid1.
    ''' </summary>
    Dim StringaExportDatagrid3 As String
    Dim StringaExportDatagrid1 As String
    ''' <summary>
    ''' Ridimensiona replaces this with a new command from cs for each query and disposes it once
    ''' the reader has been loaded.
    ''' </summary>
    Dim Command As SqlCommand = New SqlCommand
    ''' <summary>
    ''' PosStart1 and PosDgv1 hold DataGrid1's first visible row and current row; handlers fill them
    ''' before calling Ridimensiona, which scrolls back and reselects that row after rebinding. Of
    ''' the DataGrid3 pair, only PosDgv3 is read, to find the clicked currency.
    ''' </summary>
    Dim PosStart1 As Double
    Dim PosDgv1 As Double
    Dim PosStart3 As Double
    Dim PosDgv3 As Double
    Dim C_Progetto As Double
    Dim Pagato_locale As Double
    Dim Ricevuto_locale As Double
    Dim Saldo_locale As Double
    ''' <summary>
    ''' IdValuta of the currency picked in DataGrid3. Load sets it to 0, and the currency filter in
    ''' Ridimensiona and Calcola_totali is added only when IsNt reports it as set.
    ''' </summary>
    Dim C_Valuta As Double
    Private WithEvents ShowAllLabel As System.Windows.Forms.ToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel("Show &All")

    ''' <summary>
    ''' Sums the local-currency and euro debit and credit columns over every PartitaDoppia row whose
    ''' idprogettorendiconto is the current project, optionally limited to C_Valuta, and shows the
    ''' sums with two decimals. It applies neither the date boxes nor the import conditions of the
    ''' grid query, so the totals are those of the project's own rows, not of the listed rows.
    ''' </summary>
    Private Sub Calcola_totali()

        sql = "Select cast(sum(ImportoDepositi) AS decimal(18, 2)) as LocaleDare, " & _
                "  cast(sum(ImportoPrelievi) AS decimal(18, 2)) as LocaleAvere, " & _
                " cast(sum(EuroDepositi) AS decimal(18, 2)) as EuroDare, " & _
                " cast(sum(Europrelievi) AS decimal(18, 2)) as EuroAvere " & _
                "from PartitaDoppia "
        sql = sql & vbCrLf & " where idprogettorendiconto = " & Id_Progetto
        If IsNt(C_Valuta) = False Then
            sql = sql & vbCrLf & " and idValuta = " & C_Valuta
        End If

        ' rrcd0 is opened here and closed by Close_rrcd, so it must be closed when this runs; that
        ' is why Command1_Click closes it before calling Ridimensiona.
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' With no matching rows the sums come back as NULL, FormatNumber raises an error, and
        ' under Resume Next the labels keep their previous text.
        On Error Resume Next
        rrcd0.MoveFirst()

        s_Dare_locale.Text = FormatNumber(rrcd0.Fields("LocaleDare").Value, 2, TriState.False)
        S_Avere_Locale.Text = FormatNumber(rrcd0.Fields("LocaleAvere").Value, 2, TriState.False)

        s_Dare_euro.Text = FormatNumber(rrcd0.Fields("eurodare").Value, 2, TriState.False)
        S_Avere_Euro.Text = FormatNumber(rrcd0.Fields("euroavere").Value, 2, TriState.False)
        Close_rrcd()

    End Sub

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

        ' Without a current project there is nothing to import into.
        If IsNt(Id_Progetto) = True Then Exit Sub
        If MsgBox(S_Sicuro(), vbQuestion + vbYesNo) = vbNo Then Exit Sub

        ' Picks candidate transactions with the same three conditions as the grid query in
        ' Ridimensiona. The movement's project must appear as idprogettoadmin in some
        ' partitadoppiaextra row of this project. The transaction (numerotransazione plus idsede)
        ' must not already be in partitadoppiaextra for this project, and none of its rows may be
        ' posted to an account of mastro 4. The date and currency filters of the grid are not
        ' applied, so flagged rows hidden by those filters are imported too.
        sql = "select numerotransazione,idsede,seleziona from partitadoppia P"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " exists (Select idprogettorendiconto from partitadoppiaextra E where"
        sql = sql & vbCrLf & " P.idprogettorendiconto = E.idprogettoadmin "
        sql = sql & vbCrLf & " and e.idprogettorendiconto = " & Id_Progetto & " )"
        sql = sql & vbCrLf & " and not  "
        sql = sql & vbCrLf & " exists (Select idprogettorendiconto from partitadoppiaextra E "
        sql = sql & vbCrLf & " where E.numerotransazione  = P.numerotransazione "
        sql = sql & vbCrLf & " and  E.idsede  = P.idsede "
        sql = sql & vbCrLf & " and e.idprogettorendiconto = " & Id_Progetto & " )"
        sql = sql & vbCrLf & " and not "
        sql = sql & vbCrLf & " exists (Select B.idconto from partitadoppia B inner join conti on conti.idconto = b.idconto where"
        sql = sql & vbCrLf & " conti.idmastro = 4 "
        sql = sql & vbCrLf & " and b.numerotransazione = P.numerotransazione and  b.idsede = P.idsede )"
        sql = sql & vbCrLf & " and not seleziona =0"
        ' Grouping gives one recordset row per transaction, site and flag value instead of one per
        ' posting row.
        sql = sql & vbCrLf & " group by  numerotransazione,idsede,seleziona "
        On Error Resume Next
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        While rrcd0.EOF = False
            ' Any nonzero Seleziona counts as flagged.
            If rrcd0.Fields("Seleziona").Value Then
                ' The INSERT copies every row of the transaction, not just the flagged one. The
                ' column lists are matched by position, so both lists must change together.
                sql = "INSERT INTO partitadoppiaExtra"
                sql = sql & vbCrLf & " (NumeroTransazioneTemp"
                sql = sql & vbCrLf & " ,NumeroTransazione"
                sql = sql & vbCrLf & " ,DataTransazione"
                sql = sql & vbCrLf & " ,IDConto"
                sql = sql & vbCrLf & " ,IDContatto"
                sql = sql & vbCrLf & " ,IdValuta"
                sql = sql & vbCrLf & " ,ImportoDepositi"
                sql = sql & vbCrLf & " ,ImportoPrelievi"
                sql = sql & vbCrLf & " ,Description"
                sql = sql & vbCrLf & " ,Ref_Nr"
                sql = sql & vbCrLf & " ,EuroDepositi"
                sql = sql & vbCrLf & " ,EuroPrelievi"
                sql = sql & vbCrLf & " ,IsoValuta"
                sql = sql & vbCrLf & " ,DareRendiconto"
                sql = sql & vbCrLf & " ,AvereRendiconto"
                sql = sql & vbCrLf & " ,IdProgetto"
                sql = sql & vbCrLf & " ,DataReport"
                sql = sql & vbCrLf & " ,Spunta"
                sql = sql & vbCrLf & " ,Correzione"
                sql = sql & vbCrLf & " ,Definito"
                sql = sql & vbCrLf & " ,IdSede"
                sql = sql & vbCrLf & " ,IdProgettoAdmin"
                sql = sql & vbCrLf & " ,ComodoAutoNumberSede"
                sql = sql & vbCrLf & " ,idSedeLocale"
                sql = sql & vbCrLf & " ,idprogettorendiconto"
                sql = sql & vbCrLf & " ,idgruppo"
                sql = sql & vbCrLf & " ,SezIva"
                sql = sql & vbCrLf & " ,TipoIva"
                sql = sql & vbCrLf & " ,NumeroFattura"
                sql = sql & vbCrLf & " ,NumeroFatturaAcquisto"
                sql = sql & vbCrLf & " ,DataFattura"
                sql = sql & vbCrLf & " ,TraIva"
                sql = sql & vbCrLf & " ,Aliquota"
                sql = sql & vbCrLf & " ,QuotaDeduzione"
                sql = sql & vbCrLf & " ,TassoCambio"
                sql = sql & vbCrLf & " ,IdSedeCompetenza"
                sql = sql & vbCrLf & " ,IdSedeAmm"
                sql = sql & vbCrLf & " ,idpagamento"
                sql = sql & vbCrLf & " ,IdImpegnoDettaglio"
                sql = sql & vbCrLf & " ,IdOrigine"
                sql = sql & vbCrLf & " ,Seleziona"
                sql = sql & vbCrLf & " ,Badge, Loco)"
                sql = sql & vbCrLf & " select"
                sql = sql & vbCrLf & " NumeroTransazioneTemp"
                sql = sql & vbCrLf & " ,NumeroTransazione"
                sql = sql & vbCrLf & " ,DataTransazione"
                sql = sql & vbCrLf & " ,idconto"
                sql = sql & vbCrLf & " ,IDContatto"
                sql = sql & vbCrLf & " ,IdValuta"
                sql = sql & vbCrLf & " ,ImportoDepositi"
                sql = sql & vbCrLf & " ,ImportoPrelievi"
                sql = sql & vbCrLf & " ,Description"
                sql = sql & vbCrLf & " ,Ref_Nr"
                sql = sql & vbCrLf & " ,EuroDepositi"
                sql = sql & vbCrLf & " ,EuroPrelievi"
                sql = sql & vbCrLf & " ,IsoValuta"
                sql = sql & vbCrLf & " ,DareRendiconto"
                sql = sql & vbCrLf & " ,AvereRendiconto"
                sql = sql & vbCrLf & " ,IdProgetto"
                sql = sql & vbCrLf & " ,DataReport"
                sql = sql & vbCrLf & " ,Spunta"
                sql = sql & vbCrLf & " ,Correzione"
                sql = sql & vbCrLf & " ,Definito"
                sql = sql & vbCrLf & " ,IdSede"
                ' By position, the source idprogettorendiconto lands in IdProgettoAdmin. Once a
                ' transaction from a source project is imported, the first EXISTS in the listing
                ' queries matches that project's other movements as well.
                sql = sql & vbCrLf & " ,idprogettorendiconto"
                sql = sql & vbCrLf & " ,ComodoAutoNumberSede"
                sql = sql & vbCrLf & " ,idSedeLocale"
                sql = sql & vbCrLf & " ," & Id_Progetto
                sql = sql & vbCrLf & " ,idgruppo"
                sql = sql & vbCrLf & " ,SezIva"
                sql = sql & vbCrLf & " ,TipoIva"
                sql = sql & vbCrLf & " ,NumeroFattura"
                sql = sql & vbCrLf & " ,NumeroFatturaAcquisto"
                sql = sql & vbCrLf & " ,DataFattura"
                sql = sql & vbCrLf & " ,TraIva"
                sql = sql & vbCrLf & " ,Aliquota"
                sql = sql & vbCrLf & " ,QuotaDeduzione"
                sql = sql & vbCrLf & " ,TassoCambio"
                ' IdSedeCompetenza receives the site that F_SedeProgetto returns for the current
                ' project, and IdOrigine below receives the source row's IdTransazione.
                sql = sql & vbCrLf & " ," & F_SedeProgetto(Id_Progetto)
                sql = sql & vbCrLf & " ,IdSedeAmm"
                sql = sql & vbCrLf & " ,idpagamento"
                sql = sql & vbCrLf & " ,IdImpegnoDettaglio"
                sql = sql & vbCrLf & " ,IdTransazione"
                sql = sql & vbCrLf & " ,Seleziona"
                sql = sql & vbCrLf & " ,Badge, Loco"
                sql = sql & vbCrLf & " from partitadoppia Pe"
                sql = sql & vbCrLf & " where  "
                sql = sql & vbCrLf & " numerotransazione  = " & rrcd0.Fields("numerotransazione").Value
                sql = sql & vbCrLf & " and idsede = " & rrcd0.Fields("idsede").Value

                ' From here a failing statement jumps to Errore, which shows the message and
                ' resumes at the following statement. If the insert fails, the flag reset below
                ' still runs and the loop goes on.
                On Error GoTo Errore
                EseguiSqlComm(sql)
                ' Clearing the flag keeps the next import from picking the transaction up again;
                ' the copied rows also drop out of the list through the second NOT EXISTS.
                sql = "update partitadoppia set seleziona = 0  "
                sql = sql & vbCrLf & " where numerotransazione  = " & rrcd0.Fields("numerotransazione").Value
                sql = sql & vbCrLf & " and idsede = " & rrcd0.Fields("idsede").Value
                EseguiSqlComm(sql)
            End If
            rrcd0.MoveNext()

        End While


        ' rrcd0 has to be closed here because Ridimensiona calls Calcola_totali, which opens it
        ' again.
        rrcd0.Close()
        EseguiSqlComm(sql)

        Call Ridimensiona()
        Exit Sub
Errore:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Copies DataGrid1 to Excel through the clipboard, which replaces whatever the clipboard held,
    ''' and saves the workbook.
    ''' </summary>
    Private Sub EsportaInExcel()

        Dim Nome_file As String

        If DataGrid1 Is Nothing Then Exit Sub

        ' GetExcel works on this workbook path in the temp folder, and FocusSheet then selects the
        ' sheet named ExpForm that the following xlSheet calls use.
        Nome_file = NomeFolderTemp & "\ExpForm.xlsx"
        GetExcel(Nome_file)
        MyXl.Application.Visible = True
        Nome_file = "ExpForm"
        FocusSheet(Nome_file)

        DataGrid1.SelectAll()
        Clipboard.SetDataObject(DataGrid1.GetClipboardContent)
        xlSheet("A1").Activate()
        xlSheet.Paste()
        xlSheet.Cells.Select()
        xlSheet.Cells.RowHeight = 14.4
        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()


        ' Column A of the pasted block is deleted and the remaining columns shift left before the
        ' workbook is saved under the form's Name.
        xlSheet.Columns("A:A").Select()
        MyXl.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)

        Nome_file = Name
        SalvaXls(Nome_file)


    End Sub

    Private Sub Command18_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command18.Click
        Close()
    End Sub

    Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click
        EsportaInExcel()
    End Sub


    Private Sub DataFine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataFine.Enter
        With DataFine
            ' Selecting the whole text lets a new date overwrite the old one as it is typed.
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Datafine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataFine.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Txt As String
        Dim data_ok As Boolean

        ' Enter here reloads when the end date is empty or valid.
        If KeyAscii = 13 Then
            If IsNt(DataFine.Text) = True Then
            Else
                Txt = DataFine.Text
                ' The text and the flag are read back after Formatta_data; an invalid date leaves
                ' without reloading, so the grid keeps its previous filter.
                Call Formatta_data(Txt, data_ok)
                If data_ok = False Then
                    Exit Sub
                Else
                    DataFine.Text = Txt
                    Txt = DateSerial(Year(CDate(DataFine.Text)), Month(CDate(DataFine.Text)), Day(CDate(DataFine.Text)) + 1)
                End If
            End If
            Ridimensiona()


        End If

        ' The key is written back unchanged and is marked handled only when its code is 0.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' A click on the Seleziona checkbox writes the new flag to the database and reloads, because
    ''' the grid columns are read-only.
    ''' </summary>
    Private Sub DataGrid1_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGrid1.CellMouseClick
        On Error Resume Next
        If IsNt(DataGrid1.Rows.Count) = True Then Exit Sub

        Select Case DataGrid1.Columns(e.ColumnIndex).Name
            Case "Seleziona"
                Dim rc As Integer
                ' The value ControllaCheckCell returns is stored as the new Seleziona value.
                rc = ControllaCheckCell(DataGrid1, e.ColumnIndex)

                ' Position is saved so Ridimensiona can restore the scroll and selection after
                ' rebinding.
                PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
                PosDgv1 = DataGrid1.CurrentRow.Index

                ' The update is keyed by numerotransazione and idsede, so every row of the same
                ' transaction at the same site gets the flag. This matches Command1_Click, which
                ' copies whole transactions.
                sql = "update partitadoppia set Seleziona = " & rc & "  where  numerotransazione=" & DataGrid1.Rows(e.RowIndex).Cells("numerotransazione").Value
                sql = sql & vbCrLf & " and  idsede=" & DataGrid1.Rows(e.RowIndex).Cells("idsede").Value
                EseguiSqlComm(sql)

                On Error Resume Next
                Call Ridimensiona()

            Case Else
        End Select

    End Sub

    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp

        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub

        ' Position is saved on every key, so a later reload returns to the row the user last moved
        ' to.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index

        ' F12 only puts the height of the rows shown, and of rows created later, back to 19. It is
        ' checked before the Ctrl test so it works without Ctrl.
        If eventArgs.KeyCode = Keys.F12 Then
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
            Exit Sub
        End If

        ' Keys that IsNt reports as empty are ignored.
        If IsNt(eventArgs.KeyCode) Then Exit Sub

        On Error Resume Next
        If IsNt(DataGrid1.Rows.Count) = True Then Exit Sub

        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index

        ' Ctrl+[ or F3 only shows the help text for the two bulk shortcuts below.
        If (eventArgs.Control And (eventArgs.KeyCode = Keys.OemOpenBrackets)) Or eventArgs.KeyCode = Keys.F3 Then
            MsgBox(S_InfoCtrlZ_SelectAll() & vbCrLf & S_InfoCtrlX_UnSelectAll())
            Exit Sub
        End If

        If eventArgs.Control = False Then Exit Sub

        ' Ctrl+Z runs one UPDATE per grid row, keyed by idtransazione, so only the rows present in
        ' the grid change, one posting each. For example, a grid of 40 rows sends 40 statements,
        ' then one reload.
        If eventArgs.Control And eventArgs.KeyCode = Keys.Z Then
            If MsgBox(S_Ask_FlagAll(), vbQuestion + vbYesNo) = vbNo Then Exit Sub
            On Error Resume Next
            C_rig = 0
            Do While C_rig <> DataGrid1.Rows.Count
                sql = "update partitadoppia set Seleziona = 1 where  idtransazione=" & DataGrid1.Rows(C_rig).Cells("idtransazione").Value
                EseguiSqlComm(sql)
                C_rig = C_rig + 1
            Loop
            On Error Resume Next
            Call Ridimensiona()
        End If

        ' Ctrl+X works like Ctrl+Z but clears the flag.
        If eventArgs.Control And eventArgs.KeyCode = Keys.X Then
            If MsgBox(S_Ask_UnFlagtAll(), vbQuestion + vbYesNo) = vbNo Then Exit Sub
            On Error Resume Next
            C_rig = 0
            Do While C_rig <> DataGrid1.Rows.Count
                sql = "update partitadoppia set seleziona=0 where  idtransazione=" & DataGrid1.Rows(C_rig).Cells("idtransazione").Value
                EseguiSqlComm(sql)
                C_rig = C_rig + 1
            Loop
            On Error Resume Next
            Call Ridimensiona()
        End If



    End Sub

    Private Sub DataGrid3_Click(sender As Object, e As System.EventArgs) Handles DataGrid3.Click

        If IsNt(DataGrid3.Rows.Count) Then Exit Sub

        On Error Resume Next

        PosStart3 = DataGrid3.FirstDisplayedScrollingRowIndex
        PosDgv3 = DataGrid3.CurrentRow.Index

        ' Cell 0 is IdValuta from the currency query. An empty value sets C_Valuta to 0, which
        ' drops the currency filter and shows every currency again.
        If IsNt(DataGrid3.Rows(PosDgv3).Cells(0).Value) = False Then
            C_Valuta = DataGrid3.Rows(PosDgv3).Cells(0).Value
        Else
            C_Valuta = 0
        End If

        Cursor = System.Windows.Forms.Cursors.Default
        Ridimensiona()

    End Sub

    Private Sub DataInizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataInizio.Enter
        With DataInizio
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DataInizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataInizio.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim data_ok As Boolean

        If KeyAscii = 13 Then
            If IsNt(DataInizio.Text) = True Then
                Ridimensiona()
            Else
                Val_Data = DataInizio.Text
                Call Formatta_data(Val_Data, data_ok)
                If data_ok = False Then
                Else
                    DataInizio.Text = Val_Data
                    DataFine.Focus()
                End If
            End If
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds both grids from the database, formats them, refreshes the totals and restores
    ''' DataGrid1's scroll position and selected row. Every change of flags, filters or data ends
    ''' here.
    ''' </summary>
    Private Sub Ridimensiona()

        If IsNt(Id_Progetto) = True Then Exit Sub


        ' Lists each IdValuta used by the project's PartitaDoppia rows. The left join keeps a
        ' currency id with no match in valute, with an empty description.
        sql = " SELECT  partitadoppia.IdValuta, "
        sql = sql & vbCrLf & " valute.Descrizione"
        sql = sql & vbCrLf & " FROM partitadoppia left JOIN"


        sql = sql & vbCrLf & " valute ON valute.Id = partitadoppia.IdValuta"
        sql = sql & vbCrLf & " where idprogettorendiconto = " & Id_Progetto
        sql = sql & vbCrLf & " GROUP BY partitadoppia.IdValuta, "
        sql = sql & vbCrLf & " valute.Descrizione"
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " valute.Descrizione"
        ' Apri_Cs opens the SqlClient connection cs, and Cs_close closes it together with the
        ' command once the grid is bound.
        Apri_Cs()
        Dim dt3 As New DataTable
        Command = cs.CreateCommand
        Command.CommandText = sql
        StringaExportDatagrid3 = Command.CommandText

        dt3.Clear()
        dt3.Load(Command.ExecuteReader())
        Command.Dispose()

        DataGrid3.InitializeLifetimeService()
        Dim objectBindingSource3 As New BindingSource(dt3, Nothing)

        DataGrid3.ReadOnly = False
        DataGrid3.DataSource = objectBindingSource3


        ' Each column gets an auto-filter header cell and a fixed pixel font.
        If DataGrid3.DataSource IsNot Nothing Then
            For Each c As DataGridViewColumn In DataGrid3.Columns
                'AutoFilter Experimental
                c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)

                c.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)

            Next
        End If

        DataGrid3.RowTemplate.Height = 19
        Cs_close(cs, Command)
        DataGrid3.Refresh()
        DataGrid3.ReadOnly = True

        On Error Resume Next

        ' This local Date holds each date bound as it is converted for the WHERE clause.
        Dim Val_Data As Date

        ' The order of the selected columns fixes the column indices used for widths and formats
        ' further down, so columns must be added at the end.
        sql = "SELECT "
        sql = sql & vbCrLf & " P.IDTransazione,"
        sql = sql & vbCrLf & " P.DataTransazione, "
        sql = sql & vbCrLf & " P.NumeroTransazione, "
        sql = sql & vbCrLf & " P.Description,"
        sql = sql & vbCrLf & " P.Ref_Nr, "
        sql = sql & vbCrLf & " P.IdValuta, "
        sql = sql & vbCrLf & " V.Descrizione, "
        sql = sql & vbCrLf & " P.ImportoDepositi, "
        sql = sql & vbCrLf & " P.ImportoPrelievi, "
        sql = sql & vbCrLf & " P.EuroDepositi, "
        sql = sql & vbCrLf & " P.EuroPrelievi, "
        ' Rate of local amount to euro amount, e.g. a local total of 1500 against 1000 euro gives
        ' 1.5; when the euro side is 0 the rate is shown as 1 instead of dividing by zero.
        sql = sql & vbCrLf & " case when (P.EuroDepositi+P.EuroPrelievi) =0 then 1 else (P.ImportoDepositi+ P.ImportoPrelievi)/ (P.EuroDepositi+P.EuroPrelievi) end as Tasso, "
        sql = sql & vbCrLf & " P.IdProgettorendiconto, "
        sql = sql & vbCrLf & " Progetti.TitoloBreve as Progetto, "
        ' The cast to bit makes the grid show a checkbox; any nonzero flag shows as checked.
        sql = sql & vbCrLf & " cast((P.Seleziona) as bit) as Seleziona, "
        sql = sql & vbCrLf & " C.contoreport, "
        ' Shows the contact's company name when the movement has a contact, otherwise the account
        ' name; this column has no alias and sits at index 16.
        sql = sql & vbCrLf & " case when P.idcontatto > 0 then Contatti.nomesocietà else C.nomeconto end, "
        sql = sql & vbCrLf & " P.IdSede, "
        sql = sql & vbCrLf & " E.Città, "
        sql = sql & vbCrLf & " P.seziva "
        sql = sql & vbCrLf & ", P.NumeroFatturaAcquisto "
        sql = sql & vbCrLf & ", P.DataFattura "
        sql = sql & vbCrLf & ", P.Datareport "


        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " ((PartitaDoppia AS P LEFT JOIN Valute AS V ON P.IdValuta = V.Id) "
        sql = sql & vbCrLf & " LEFT JOIN Progetti  ON P.IdProgettorendiconto = Progetti.ID) "
        sql = sql & vbCrLf & " LEFT JOIN ElencoSedi AS E ON P.IdSede = E.IdSede "
        sql = sql & vbCrLf & " LEFT JOIN conti AS C ON P.Idconto = C.idconto "
        sql = sql & vbCrLf & " LEFT JOIN contatti  ON P.Idcontatto = Contatti.idcontatto "


        ' These conditions match those in Command1_Click, so the grid lists exactly what an import
        ' can pick up, apart from the date and currency filters added below.
        sql = sql & vbCrLf & " where "

        sql = sql & vbCrLf & " exists (Select idprogettorendiconto from partitadoppiaextra E where"
        sql = sql & vbCrLf & " P.idprogettorendiconto = E.idprogettoadmin "
        sql = sql & vbCrLf & " and e.idprogettorendiconto = " & Id_Progetto & " )"
        sql = sql & vbCrLf & " and not  "
        sql = sql & vbCrLf & " exists (Select idprogettorendiconto from partitadoppiaextra E "
        sql = sql & vbCrLf & " where E.numerotransazione  = P.numerotransazione "
        sql = sql & vbCrLf & " and  E.idsede  = P.idsede "
        sql = sql & vbCrLf & " and e.idprogettorendiconto = " & Id_Progetto & " )"
        sql = sql & vbCrLf & " and not  "
        sql = sql & vbCrLf & " exists (Select B.idconto from partitadoppia B inner join conti on conti.idconto = b.idconto where"
        sql = sql & vbCrLf & " conti.idmastro = 4 "
        sql = sql & vbCrLf & " and b.numerotransazione = P.numerotransazione and  b.idsede = P.idsede )"

        ' With both dates set, BETWEEN keeps both ends, as produced by StringaData.
        If IsNt(DataInizio.Text) = False And IsNt(DataFine.Text) = False Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " P.datatransazione between "
            Val_Data = CDate(DataInizio.Text)

            sql = sql & StringaData(Val_Data)

            Val_Data = CDate(DataFine.Text)

            sql = sql & vbCrLf & " and "
            sql = sql & StringaData(Val_Data)


        ElseIf IsNt(DataInizio.Text) = True And IsNt(DataFine.Text) = False Then
            ' With only an end date, the bound is strictly before the following day, so the whole
            ' end day is included; DateSerial rolls a day 32 into the first of the next month.
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " P.datatransazione < "
            Val_Data = DateSerial(Year(CDate(DataFine.Text)), Month(CDate(DataFine.Text)), Day(CDate(DataFine.Text)) + 1)

            sql = sql & StringaData(Val_Data)

        ElseIf IsNt(DataInizio.Text) = False And IsNt(DataFine.Text) = True Then
            ' With only a start date, the bound is strictly after the previous day; DateSerial
            ' turns day 0 into the last day of the previous month.
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " P.datatransazione > "
            Val_Data = DateSerial(Year(CDate(DataInizio.Text)), Month(CDate(DataInizio.Text)), Day(CDate(DataInizio.Text)) - 1)

            sql = sql & StringaData(Val_Data)

        End If
        If IsNt(C_Valuta) = False Then
            sql = sql & vbCrLf & "  and P.IdValuta = " & C_Valuta
        End If


        ' Ordering by date and number keeps the rows of one transaction next to each other.
        sql = sql & vbCrLf & " ORDER BY P.DataTransazione, P.NumeroTransazione"
        Apri_Cs()
        Dim dt1 As New DataTable
        Command = cs.CreateCommand
        Command.CommandText = sql
        StringaExportDatagrid1 = Command.CommandText

        dt1.Clear()
        dt1.Load(Command.ExecuteReader())
        Command.Dispose()

        DataGrid1.InitializeLifetimeService()
        Dim objectBindingSource1 As New BindingSource(dt1, Nothing)

        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = objectBindingSource1


        If DataGrid1.DataSource IsNot Nothing Then
            For Each c As DataGridViewColumn In DataGrid1.Columns
                'AutoFilter Experimental
                c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)

                c.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If

        DataGrid1.RowTemplate.Height = 19
        Cs_close(cs, Command)

        DataGrid1.ReadOnly = True

        On Error Resume Next

        On Error Resume Next


        ' The translations and totals run here and again after the column layout below.
        TraduciFormDataGrid_movimenti_Pn_Import()
        Calcola_totali()

        ' All columns are read-only; flag changes go through DataGrid1_CellMouseClick, which
        ' writes the database and reloads.
        For i = 0 To DataGrid1.Columns.Count - 1

            DataGrid1.Columns(i).ReadOnly = True
        Next
        For i = 0 To DataGrid3.Columns.Count - 1

            DataGrid3.Columns(i).ReadOnly = True
        Next
        ' Index 0 is IDTransazione, which is kept for the bulk flag updates but hidden.
        DataGrid1.Columns(0).Visible = False

        DataGrid1.Columns(1).Width = 90 'datatransazione
        DataGrid1.Columns(2).Width = 70 'numerotransazione
        DataGrid1.Columns(3).Width = 250 'description
        DataGrid1.Columns(4).Width = 130 'refnr
        DataGrid1.Columns(5).Visible = False 'idvaluta
        DataGrid1.Columns(6).Width = 70 'valuta

        DataGrid1.Columns(7).Width = 120 'importodepositi
        DataGrid1.Columns(8).Width = 120 'importoprelievi
        DataGrid1.Columns(9).Width = 120 'eurodepositi
        DataGrid1.Columns(10).Width = 120 'europrelievi


        DataGrid1.Columns(7).HeaderText = "Dare in Valuta"
        DataGrid1.Columns(8).HeaderText = "Avere in Valuta"
        DataGrid1.Columns(9).HeaderText = "Dare in €"
        DataGrid1.Columns(10).HeaderText = "Avere in €"
        DataGrid1.Columns(12).Visible = False 'idprogettorendiconto
        DataGrid1.Columns(13).Visible = False 'Progetto
        DataGrid1.Columns(14).Width = 70 'Seleziona
        DataGrid1.Columns(15).Width = 120 'ContoReport
        DataGrid1.Columns(16).Width = 250 'Nomeconto
        DataGrid1.Columns(17).Visible = False 'idSede
        DataGrid1.Columns(18).Width = 80 'Citta
        DataGrid1.Columns(19).Visible = False 'SezIva
        ' Columns 7 to 10 are the four amounts; column 11 is Tasso, shown with four decimals.
        For i = 7 To 10

            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 100
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

        For i = 11 To 11

            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.0000"
            DataGrid1.Columns(i).Width = 100
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next


        ' In DataGrid3, column 0 is IdValuta (hidden) and column 1 is the currency description.
        DataGrid3.Columns(0).Visible = False
        DataGrid3.Columns(1).Width = 58
        DataGrid3.Columns(2).Visible = False
        DataGrid3.Columns(3).Visible = False
        DataGrid3.Columns(4).Width = 220

        On Error Resume Next


        TraduciFormDataGrid_movimenti_Pn_Import()
        Calcola_totali()

        On Error Resume Next

        ' Restores the saved scroll start and current row after rebinding; if the row no longer
        ' exists, the error is skipped and nothing is selected.
        DataGrid1.Rows(0).Selected = False


        If IsNt(PosDgv1) = False Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True

        End If

    End Sub

    ''' <summary>
    ''' Loads with the period taken from the budget report form and no currency filter.
    ''' </summary>
    Private Sub Movimenti_Pn_Import_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        TraduciFormMovimenti_Pn_Import()
        On Error Resume Next

        ' The date boxes are copied from Gestione_BudgetReportAndSALExtra so the list starts on
        ' the same period as that form.
        DataFine.Text = Gestione_BudgetReportAndSALExtra.DataFine.Text
        DataInizio.Text = Gestione_BudgetReportAndSALExtra.DataInizio.Text
        C_Valuta = 0
        Call Ridimensiona()

        Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub Movimenti_Pn_Import_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        ' On close, Back_Form is called to return from this form.
        Call Back_Form()

    End Sub

    Private Sub Movimenti_Pn_Import_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
        On Error Resume Next
        ' The title label spans the form, and DataGrid1 grows with it, keeping 25 pixels on the
        ' right and 60 at the bottom.
        Label21.Width = Me.Width
        Label21.SetBounds(0, 0, Me.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
        DataGrid1.Width = Me.Width - 25 - DataGrid1.Left
        DataGrid1.Height = Me.Height - DataGrid1.Top - 60

    End Sub

    Private Sub TraduciFormMovimenti_Pn_Import()

        On Error Resume Next
        ' Sets the label texts for the client language code; any code not listed gets the Italian
        ' texts.
        Select Case Id_LinguaClient
            Case "EN"
                Label13.Text = "Debit"
                Label14.Text = "Credit"
                Label21.Text = "B-Keeping - Import in Extra Accounting"
                Label5.Text = "Euro"
                Label6.Text = "Date"
                Label7.Text = "Currency"

            Case "ES"
                Label13.Text = "Débito"
                Label14.Text = "Haber"
                Label21.Text = "Importación en Extra-Contabilidad"
                Label5.Text = "Euro"
                Label6.Text = "Fecha"
                Label7.Text = "Moneda"
            Case "PO"
                Label13.Text = "Débito"
                Label14.Text = "Have"
                Label21.Text = "Movimientos - Importação Extra-Contabilidade"
                Label5.Text = "Euro"
                Label6.Text = "Data"
                Label7.Text = "Moeda"
            Case "FR"
                Label13.Text = "Donner"
                Label14.Text = "Crédit"
                Label21.Text = "Contabilitè - Import record extra-comptable"
                Label5.Text = "Euro"
                Label6.Text = "Date"
                Label7.Text = "Devise"

            Case Else
                Label13.Text = "Dare"
                Label14.Text = "Avere"
                Label21.Text = "Movimenti contabili - Importazione Rendiconto Extra-Contabile"
                Label5.Text = "Euro"
                Label6.Text = "Data"
                Label7.Text = "Valuta"


        End Select

    End Sub

End Class
