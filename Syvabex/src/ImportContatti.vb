' Stages imported contacts in a per-workstation table (TMP_Contatti followed by NomePc), fills its
' lookup columns, lets the user correct them in an editable grid, and on confirmation merges,
' inserts or updates the rows in Contatti and re-points ledger rows. On load, CaricaValori derives
' ids with set-based UPDATEs and Ridimensiona rebinds the grid from a joined SELECT. Grid edits
' write each cell back to the staging row keyed by IdStaff, then reload. The handlers share the
' module-level sql, cn, cs, rrcd0 and rrcd1, the saved positions PosStart1/PosDgv1, and
' SalvaValore, which carries a cell's pre-edit value from CellBeginEdit to CellEndEdit.
' Command1_Click runs MoveToNew before its upsert loop, and closing the form exports the remaining
' grid rows to Excel.
Imports ADODB
Imports Microsoft.Office.Interop

Public Class ImportContatti
    ''' <summary>
    ''' ADO.NET command used by Ridimensiona to fill the grid; each reload replaces it with a new
    ''' command from cs and disposes it after loading.
    ''' </summary>
    Dim Command As New SqlClient.SqlCommand
    ''' <summary>
    ''' Holds the text of the last SELECT used to fill DataGrid1.
    ''' </summary>
    Dim StringaExportDataGrid1 As String

    Dim PosStartSC As Double
    Dim PosDgvSc As Double
    ''' <summary>
    ''' PosStart1 is the first visible row index and PosDgv1 the current row index, captured before
    ''' a reload so that Ridimensiona can scroll back and reselect the same row.
    ''' </summary>
    Dim PosStart1 As Integer
    Dim PosDgv1 As Integer
    ''' <summary>
    ''' Cell value read when editing starts; CellEndEdit writes it back when the edited value comes
    ''' out empty, and clears it after each edit.
    ''' </summary>
    Dim SalvaValore As String
    ''' <summary>
    ''' Fills the derived columns of the staging table, and the order of the statements matters.
    ''' IdStaff is zeroed before it is resolved from Contatti by badge, so rows with no matching
    ''' contact keep 0. IdTipoAnagraficaOld and BadgeOLD are read through IdStaff, so they must run
    ''' after it. On any error the handler shows the message, logs the SQL text and resumes with the
    ''' next statement, so later updates still run.
    ''' </summary>
    Private Sub CaricaValori()

        On Error GoTo Errore


        ' Resets IdStaff on every row so that values left over from an earlier pass do not survive
        ' when a badge no longer matches.
        sql = "UPDATE TMP_Contatti" + NomePc + " SET "
        sql = sql & vbCrLf & "  IdStaff = 0"
        cn.Execute(sql)

        sql = "UPDATE TMP_Contatti" + NomePc + " SET "
        sql = sql & vbCrLf & "  Chiuso = 0"
        cn.Execute(sql)

        ' Chiuso follows ChiusoA: any non-empty text counts as closed. For example, 'Y' gives 1,
        ' while '' or NULL keeps the 0 set just above. CellClick keeps ChiusoA in step for this
        ' reason.
        sql = "UPDATE TMP_Contatti" + NomePc + " SET "
        sql = sql & vbCrLf & "  Chiuso = 1 where ChiusoA > ''"
        cn.Execute(sql)

        ' A row that targets its own badge is not a move. For example, Badge 'A1' with BadgeMoveTo
        ' 'A1' is cleared here, and the next statement then zeroes its target ids.
        sql = "Update TMP_Contatti" + NomePc + " set BadgeMoveTo = NULL Where BadgeMoveTo = Badge"
        cn.Execute(sql)

        sql = "Update TMP_Contatti" + NomePc + " set IdStaffMoveTo = 0, IdDonatoreMoveTo =0 where BadgeMoveTo IS NULL"
        cn.Execute(sql)

        ' Takes the highest IdStato among states sharing the national code; a code with no match
        ' leaves IdStato NULL, which later shows as an empty Check4 and keeps the row out of the
        ' save loop (IdStato > 0).
        sql = "UPDATE TMP_Contatti" + NomePc + " SET "
        sql = sql & vbCrLf & "  IdStato = (Select max(Idstato) from stati where IdNazionaleStato = TMP_Contatti" + NomePc + ".IdNazionaleStato)"
        cn.Execute(sql)

        sql = "UPDATE TMP_Contatti" + NomePc + " SET "
        ' Matches the site by LIKE against the Sede text, so wildcard characters in Sede widen the
        ' match, and the lowest IdSede wins among several matches; no match gives NULL, which the
        ' next statement turns into 1.
        sql = sql & vbCrLf & "  IdSede = (Select Min(IdSede) from Elencosedi where Città LIKE TMP_Contatti" + NomePc + ".Sede)"
        cn.Execute(sql)

        sql = "UPDATE TMP_Contatti" + NomePc + " SET IdSede = 1 where IdSede is null"
        cn.Execute(sql)

        ' Every row gets payment id 1, with no condition.
        sql = "UPDATE TMP_Contatti" + NomePc + " SET   idpagamento = 1"
        cn.Execute(sql)

        sql = sql & vbCrLf & ", IdStaff  int  NULL"
        sql = sql & vbCrLf & ", idDonatore  int  NULL"
        sql = sql & vbCrLf & ", IdStaffMoveTo  int  NULL"
        sql = sql & vbCrLf & ", IdDonatoreMoveTo  int  NULL"
        sql = "UPDATE TMP_Contatti" + NomePc + " SET "
        ' The WHERE repeats the subquery so that rows whose badge is not in Contatti keep the 0
        ' from the reset instead of becoming NULL; Min picks the lowest id when a badge belongs to
        ' several contacts.
        sql = sql & vbCrLf & " IdStaff = (Select Min(idContatto) from Contatti where Badge = TMP_Contatti" + NomePc + ".badge)"
        sql = sql & vbCrLf & " WHERE NOT (Select Min(idContatto) from Contatti where Badge = TMP_Contatti" + NomePc + ".badge) is null"
        cn.Execute(sql)

        sql = "UPDATE TMP_Contatti" + NomePc + " SET "
        ' Same resolution for the merge target: IdStaffMoveTo keeps 0 when BadgeMoveTo is NULL or
        ' matches no contact.
        sql = sql & vbCrLf & " IdStaffMoveTo = (Select Min(idContatto) from Contatti where Badge = TMP_Contatti" + NomePc + ".BadgeMoveTo)"
        sql = sql & vbCrLf & " WHERE NOT (Select Min(idContatto) from Contatti where Badge = TMP_Contatti" + NomePc + ".BadgeMoveTo) is null"
        cn.Execute(sql)

        sql = "UPDATE TMP_Contatti" + NomePc + " SET "
        ' Maps the type name to its id and leaves the column unchanged when the name is unknown; a
        ' name matching more than one type makes the statement fail, which the handler reports
        ' before moving on.
        sql = sql & vbCrLf & " IdTipoAnagrafica = (Select IdTipoAnagrafica from tipoanagrafica where TipoAnagrafe = TMP_Contatti" + NomePc + ".TipoAnagrafe)"
        sql = sql & vbCrLf & " WHERE NOT (Select IdTipoAnagrafica from tipoanagrafica where TipoAnagrafe = TMP_Contatti" + NomePc + ".TipoAnagrafe) is null"
        cn.Execute(sql)

        sql = "UPDATE TMP_Contatti" + NomePc + " SET "
        ' Copies the type currently stored on the matched contact so that the save can compare the
        ' old type with the imported one.
        sql = sql & vbCrLf & " IdTipoAnagraficaOld = (Select IdTipoAnagrafica from Contatti where IdContatto = TMP_Contatti" + NomePc + ".IdStaff)"
        sql = sql & vbCrLf & " WHERE NOT IdStaff is null"
        cn.Execute(sql)

        ' Current badge of the matched contact; rows whose IdStaff finds no contact get NULL here,
        ' which the save loop treats as a new contact.
        sql = "UPDATE TMP_Contatti" + NomePc + " Set BadgeOLD = (Select Badge from Contatti where IdContatto = TMP_Contatti" + NomePc + ".IdStaff)"

        cn.Execute(sql)
Exit Sub
' Reached from any failing statement; Resume Next continues with the statement after the one that
' failed.
Errore:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

    ''' <summary>
    ''' On a click in the Chiuso column, stores the scroll and row position in PosStartSC/PosDgvSc
    ''' and reloads the grid; it returns early when IsNT is true for the row count or for the
    ''' current row's idContatto.
    ''' </summary>
    Private Sub DataGrid1_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs)

        On Error Resume Next
        If IsNT(DataGrid1.Rows.Count) = True Then
            Exit Sub
        End If

        If IsNT(DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells("idContatto").Value) = True Then
            Exit Sub
        End If


        Dim NomeCampo As String = DataGrid1.Columns(e.ColumnIndex).Name


        ' Only the Chiuso column is acted on here; clicks on other columns fall through without
        ' effect.
        Select Case NomeCampo
            Case "Chiuso"
                Dim TipoDiControllo As Integer = ControllaCheckCell(DataGrid1, e.ColumnIndex)
                PosStartSC = DataGrid1.FirstDisplayedScrollingRowIndex
                PosDgvSc = DataGrid1.CurrentRow.Index

                On Error Resume Next
                Ridimensiona()
                On Error Resume Next
        End Select

    End Sub
    ''' <summary>
    ''' Rebuilds DataGrid1 from the staging table. LEFT joins add Check2 (city of the resolved
    ''' site), Check3 (badge of the matched contact) and Check4 (description of the resolved state),
    ''' so a NULL there shows which lookup failed. It then loads translated headers, sets widths,
    ''' hides id columns and restores the saved position. FormattaDataGrid1 addresses columns by
    ''' index, so it depends on the SELECT order: 0 DescStato through 29 ChiusoA, then 30 to 32 for
    ''' Check2 to Check4.
    ''' </summary>
    Private Sub Ridimensiona()
        ' Errors are ignored while the text is built; from the GoTo onwards, a failure to query or
        ' bind jumps to the handler, which shows the message and leaves without formatting the
        ' grid.
        On Error Resume Next
        sql = ""
        sql = "SELECT "
        sql = sql & vbCrLf & " TMP_Contatti" + NomePc + ".DescStato "
        sql = sql & vbCrLf & ", TMP_Contatti" + NomePc + ".IdNazionaleStato "
        sql = sql & vbCrLf & " , TMP_Contatti" + NomePc + ".BadgeMoveTo"
        sql = sql & vbCrLf & " , TMP_Contatti" + NomePc + ".TipoAnagrafe"
        sql = sql & vbCrLf & " , TMP_Contatti" + NomePc + ".Sede"
        sql = sql & vbCrLf & " , TMP_Contatti" + NomePc + ".Badge"
        sql = sql & vbCrLf & " , TMP_Contatti" + NomePc + ".Chiuso"
        sql = sql & vbCrLf & " , TMP_Contatti" + NomePc + ".NomeSocietà"
        sql = sql & vbCrLf & " , TMP_Contatti" + NomePc + ".Indirizzo"
        sql = sql & vbCrLf & " , TMP_Contatti" + NomePc + ".CAP"
        sql = sql & vbCrLf & " , TMP_Contatti" + NomePc + ".Città"
        sql = sql & vbCrLf & " , TMP_Contatti" + NomePc + ".StatoOProvincia"
        sql = sql & vbCrLf & " , TMP_Contatti" + NomePc + ".TelefonoUfficio"
        sql = sql & vbCrLf & " , TMP_Contatti" + NomePc + ".IndirizzoPostaElettronica"
        sql = sql & vbCrLf & " , TMP_Contatti" + NomePc + ".Codicefiscale"
        sql = sql & vbCrLf & " , TMP_Contatti" + NomePc + ".ID_Card"
        sql = sql & vbCrLf & " , TMP_Contatti" + NomePc + ".Sesso"
        sql = sql & vbCrLf & " , TMP_Contatti" + NomePc + ".Natoa"
        sql = sql & vbCrLf & " , TMP_Contatti" + NomePc + ".ProvinciaNascita"
        sql = sql & vbCrLf & " , TMP_Contatti" + NomePc + ".Il"
        sql = sql & vbCrLf & " , TMP_Contatti" + NomePc + ".Banca"
        sql = sql & vbCrLf & " , TMP_Contatti" + NomePc + ".Intestatario"
        sql = sql & vbCrLf & " , TMP_Contatti" + NomePc + ".CCORRENTE"
        sql = sql & vbCrLf & " , TMP_Contatti" + NomePc + ".Iban"
        sql = sql & vbCrLf & " , TMP_Contatti" + NomePc + ".Bic"
        sql = sql & vbCrLf & " , TMP_Contatti" + NomePc + ".IdTipoAnagrafica"
        sql = sql & vbCrLf & " , TMP_Contatti" + NomePc + ".IdSede"
        sql = sql & vbCrLf & " , TMP_Contatti" + NomePc + ".idpagamento"
        sql = sql & vbCrLf & " , TMP_Contatti" + NomePc + ".idStaff"
        sql = sql & vbCrLf & " , TMP_Contatti" + NomePc + ".ChiusoA"
        sql = sql & vbCrLf & " , E.Città as Check2"
        sql = sql & vbCrLf & " , C.Badge as Check3"
        sql = sql & vbCrLf & " , stati.DescStato     as Check4"
        sql = sql & vbCrLf & " FROM TMP_Contatti" + NomePc
        ' LEFT joins keep each staging row even when its IdStato, IdStaff or IdSede has no match,
        ' so unresolved rows stay visible.
        sql = sql & vbCrLf & "LEFT JOIN  stati ON TMP_Contatti" + NomePc + ".IdStato = stati.IdStato "
        sql = sql & vbCrLf & "LEFT OUTER JOIN  contatti AS C ON TMP_Contatti" + NomePc + ".IdStaff = C.IdContatto"
        sql = sql & vbCrLf & "LEFT OUTER JOIN  Elencosedi E ON TMP_Contatti" + NomePc + ".Idsede = E.Idsede  "
        sql = sql & vbCrLf & " order by "
        sql = sql & vbCrLf & " TMP_Contatti" + NomePc + ".NomeSocietà"
        sql = sql & vbCrLf & ", TMP_Contatti" + NomePc + ".DescStato"
        On Error GoTo Errore
        ' Apri_CsIni is called before cs creates the command; Cs_close below receives the same cs
        ' and command once the table has been loaded.
        Apri_CsIni()


        Dim DT As New DataTable
        Command = cs.CreateCommand
        Command.CommandText = sql
        SalvaInTxtComando(sql)

        StringaExportDataGrid1 = Command.CommandText
        DT.Clear()
        ' DataTable.Load reads the whole result set, so the command can be disposed straight
        ' after.
        DT.Load(Command.ExecuteReader)
        Command.Dispose()

        DataGrid1.InitializeLifetimeService()
        ' Binding a DataTable makes the grid generate one column per SELECT column in the same
        ' order, which the index-based header, width and formatting code below relies on.
        Dim DS As BindingSource = New BindingSource(DT, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = DS
        If DataGrid1.DataSource IsNot Nothing Then
            For Each col As DataGridViewColumn In DataGrid1.Columns
                ' Each header cell is replaced by a DataGridViewAutoFilterColumnHeaderCell built
                ' from the existing one, and each column gets a 10.2-pixel font.
                col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
                col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next
        End If

        DataGrid1.AutoResizeColumns()
        ' RowTemplate affects rows created from the template after this point.
        DataGrid1.RowTemplate.Height = 19
        Cs_close(cs, Command)
        DataGrid1.Refresh()
        DataGrid1.ReadOnly = False
        FormattaDataGrid1()

        ' Header captions come from PSlip_Lables for table 'Contatti' in the client language. The
        ' fields are label25, the literal 'ISO', then LABEL2 to LABEL23 with NULL turned into ''.
        ' Errors from here on are skipped, so a missing row or table leaves the column names as
        ' headers.
        On Error Resume Next
        sql = "Select "
        sql = sql & vbCrLf & "label25"
        sql = sql & vbCrLf & ",'ISO'"
        ' Builds 22 CASE columns (2 to 23), giving 24 fields in all.
        For i = 2 To 23
            sql = sql & vbCrLf & ", CASE WHEN label" & i & " IS NULL THEN '' ELSE Label" & i & " END AS LABEL" & i & ""
        Next i
        sql = sql & vbCrLf & "From PSlip_Lables"
        sql = sql & vbCrLf & "WHERE"
        sql = sql & vbCrLf & "TableName ='Contatti'"
        sql = sql & vbCrLf & "AND"
        sql = sql & vbCrLf & "Language  ='" & Id_LinguaClient & "'"
        With rrcd1
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If .EOF = False Then
                ' Maps fields 0 to 13 onto columns 0 to 13. For example, column 0 (DescStato) gets
                ' label25, column 1 (IdNazionaleStato) gets 'ISO', and column 2 (BadgeMoveTo) gets
                ' label2, up to column 13, which gets label13.
                For i = 0 To 13
                    DataGrid1.Columns(i).HeaderText = .Fields(i).Value
                Next
            End If
            .Close()
        End With

        DataGrid1.Columns(0).Width = 150
        DataGrid1.Columns(1).Width = 50
        DataGrid1.Columns(2).Width = 100

        ' The id columns stay bound so that handlers can read IdStaff from the row, but they are
        ' hidden from the user.
        DataGrid1.Columns("IdTipoAnagrafica").Visible = False
        DataGrid1.Columns("IdSede").Visible = False
        DataGrid1.Columns("idpagamento").Visible = False
        DataGrid1.Columns("idStaff").Visible = False


        On Error Resume Next
        ' Clears the default selection on row 0, then scrolls to PosStart1 and selects PosDgv1
        ' when IsNT is false for the saved index. If the reload has fewer rows than the saved
        ' indexes, the out-of-range errors are skipped by Resume Next.
        DataGrid1.Rows(0).Selected = False
        If IsNT(PosDgv1) = False Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If

Exit Sub
' No Resume here, so a failed reload ends the method after logging the SQL text.
Errore:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
    End Sub


    ''' <summary>
    ''' Colours editable columns white and the rest light yellow, and sets per-column read-only
    ''' flags by index. With the Ridimensiona column order, the editable columns are 2
    ''' (BadgeMoveTo), 5 (Badge), 6 (Chiuso) and 7 to 24 (NomeSocietà to Bic). Columns 0, 1, 3, 4
    ''' and 25 to 32 are read-only. Changing the SELECT order shifts these ranges.
    ''' </summary>
    Private Sub FormattaDataGrid1()
        With DataGrid1
            For i = 0 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next
            For i = 2 To 2
                .Columns(i).DefaultCellStyle.BackColor = System.Drawing.Color.White
            Next
            For i = 5 To 5
                .Columns(i).DefaultCellStyle.BackColor = System.Drawing.Color.White
            Next
            For i = 6 To 6
                .Columns(i).DefaultCellStyle.BackColor = System.Drawing.Color.White
            Next

            For i = 7 To 24
                .Columns(i).DefaultCellStyle.BackColor = System.Drawing.Color.White
            Next
        End With
        ' The grid itself stays editable so that the per-column ReadOnly flags below decide which
        ' cells accept input.
        DataGrid1.ReadOnly = False
        With DataGrid1
            For i = 0 To 1
                .Columns(i).ReadOnly = True
            Next

            For i = 2 To 2
                .Columns(i).ReadOnly = False
            Next

            For i = 3 To 4
                .Columns(i).ReadOnly = True
            Next

            For i = 5 To 5
                .Columns(i).ReadOnly = False
            Next
            For i = 6 To 6
                .Columns(i).ReadOnly = False
            Next


            For i = 7 To 24
                .Columns(i).ReadOnly = False
            Next
            ' Columns 25 to 28 hold the resolved ids (IdTipoAnagrafica, IdSede, idpagamento,
            ' idStaff) and 29 holds ChiusoA; both ranges are read-only.
            For i = 25 To 28
                .Columns(i).ReadOnly = True
            Next
            For i = 29 To 29
                .Columns(i).ReadOnly = True
            Next

            ' From column 30 on are the Check columns built from joins, which have no staging
            ' column to write back to.
            For i = 30 To .ColumnCount - 1
                .Columns(i).ReadOnly = True
            Next
        End With
    End Sub

    ''' <summary>
    ''' A click on one of the listed text columns opens the editor at once. ChiusoA is left alone,
    ''' and a click on the Chiuso column (matched case-insensitively in Case Else) toggles the
    ''' closed flag in the staging table and reloads. Errors are ignored throughout.
    ''' </summary>
    Private Sub DataGrid1_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGrid1.CellClick
        On Error Resume Next
        If DataGrid1 Is Nothing Then
            Exit Sub
        End If
        If IsNT(DataGrid1.Rows.Count) = True Then
            Exit Sub
        End If

        ' Row-header clicks arrive with ColumnIndex -1 and are ignored here.
        If IsDBNull(e.ColumnIndex) Or e.ColumnIndex < 0 Then
            Exit Sub
        End If


        Dim NomeCampo As String = DataGrid1.Columns(e.ColumnIndex).Name

        Select Case NomeCampo
            Case "Intestatario"
                DataGrid1.BeginEdit(True)
            Case "BadgeMoveTo"
                DataGrid1.BeginEdit(True)
            Case "Badge"
                DataGrid1.BeginEdit(True)
            Case "NomeSocietà"
                DataGrid1.BeginEdit(True)
            Case "Indirizzo"
                DataGrid1.BeginEdit(True)
            Case "CAP"
                DataGrid1.BeginEdit(True)
            Case "Città"
                DataGrid1.BeginEdit(True)
            Case "StatoOProvincia"
                DataGrid1.BeginEdit(True)
            Case "TelefonoUfficio"
                DataGrid1.BeginEdit(True)
            Case "IndirizzoPostaElettronica"
                DataGrid1.BeginEdit(True)
            Case "Codicefiscale"
                DataGrid1.BeginEdit(True)
            Case "ID_Card"
                DataGrid1.BeginEdit(True)
            Case "Sesso"
                DataGrid1.BeginEdit(True)
            Case "Natoa"
                DataGrid1.BeginEdit(True)
            Case "ProvinciaNascita"
                DataGrid1.BeginEdit(True)
            Case "Il"
                DataGrid1.BeginEdit(True)
            Case "Banca"
                DataGrid1.BeginEdit(True)
            Case "Intestatario"
                DataGrid1.BeginEdit(True)
            Case "CCORRENTE"
                DataGrid1.BeginEdit(True)
            Case "Iban"
                DataGrid1.BeginEdit(True)
            Case "Bic"
                DataGrid1.BeginEdit(True)
            ' ChiusoA has an empty branch, so clicking it neither starts an edit nor toggles
            ' anything.
            Case "ChiusoA"
            Case Else
                If LCase(NomeCampo) = "chiuso" Then
                    Dim TipoDiControllo As Integer = ControllaCheckCell(DataGrid1, e.ColumnIndex)
                    ' A negative result from ControllaCheckCell is stored as 1. For example, -1
                    ' becomes 1 (closed with ChiusoA 'Y'), while 0 stays 0 (open with ChiusoA '').
                    If TipoDiControllo < 0 Then
                        TipoDiControllo = 1
                    End If
                    ' Saves the scroll and row position so that the Ridimensiona call at the end
                    ' can return to this row.
                    PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
                    PosDgv1 = DataGrid1.CurrentRow.Index

                    ' The row is addressed by IdStaff, so every staging row sharing that IdStaff
                    ' value receives the same flag.
                    sql = "update  TMP_Contatti" + NomePc + " set " + NomeCampo + "= " + CStr(TipoDiControllo)
                    sql = sql & vbCrLf & " where  IdStaff=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdStaff").Value
                    cn.Execute(sql)
                    ' ChiusoA is written together with Chiuso because CaricaValori recomputes
                    ' Chiuso from ChiusoA. Without this, a later Ctrl+X or Ctrl+Z reload would
                    ' undo the toggle.
                    If TipoDiControllo = 1 Then
                        sql = "update  TMP_Contatti" + NomePc + " set Chiusoa= 'Y'"
                        sql = sql & vbCrLf & " where  IdStaff=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdStaff").Value
                        cn.Execute(sql)
                    Else
                        sql = "update  TMP_Contatti" + NomePc + " set Chiusoa= ''"
                        sql = sql & vbCrLf & " where  IdStaff=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdStaff").Value
                        cn.Execute(sql)
                    End If
                    Ridimensiona()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Setting ThrowException to False stops the grid from raising the error for a value the bound
    ''' column cannot accept.
    ''' </summary>
    Private Sub DataGrid1_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles DataGrid1.DataError
        Dim S As String

        S = e.ToString
        e.ThrowException = False
    End Sub
    ''' <summary>
    ''' Records the row position and the cell's current value in SalvaValore before the user types,
    ''' so that CellEndEdit can restore the value if the cell is left empty. Rows for which IsNT is
    ''' true on IdStaff are skipped.
    ''' </summary>
    Private Sub DataGrid1_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles DataGrid1.CellBeginEdit
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index

        If IsNT(DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells("IdStaff").Value) = True Then
            Exit Sub
        End If


        Dim NomeCampo As String = DataGrid1.Columns(e.ColumnIndex).Name
        ' A DBNull cell cannot be assigned to a String; Resume Next then leaves SalvaValore with
        ' its previous value, which is normally the "" set at the end of the last edit.
        On Error Resume Next
        SalvaValore = DataGrid1.Rows.Item(PosDgv1).Cells(NomeCampo).Value

        Select Case NomeCampo
            Case "BadgeMoveTo"
                DataGrid1.BeginEdit(True)
            ' For Badge, the saved value is written back into the cell before editing when IsNT is
            ' false for it.
            Case "Badge"
                If IsNT(SalvaValore) = False Then
                    DataGrid1.Rows.Item(PosDgv1).Cells(NomeCampo).Value = SalvaValore
                End If
                DataGrid1.BeginEdit(True)
            Case "NomeSocietà"
                DataGrid1.BeginEdit(True)
            Case "Indirizzo"
                DataGrid1.BeginEdit(True)
            Case "CAP"
                DataGrid1.BeginEdit(True)
            Case "Città"
                DataGrid1.BeginEdit(True)
            Case "StatoOProvincia"
                DataGrid1.BeginEdit(True)
            Case "TelefonoUfficio"
                DataGrid1.BeginEdit(True)
            Case "IndirizzoPostaElettronica"
                DataGrid1.BeginEdit(True)
            Case "Codicefiscale"
                DataGrid1.BeginEdit(True)
            Case "ID_Card"
                DataGrid1.BeginEdit(True)
            Case "Sesso"
                DataGrid1.BeginEdit(True)
            Case "Natoa"
                DataGrid1.BeginEdit(True)
            Case "ProvinciaNascita"
                DataGrid1.BeginEdit(True)
            Case "Il"
                DataGrid1.BeginEdit(True)
            Case "Banca"
                DataGrid1.BeginEdit(True)
            Case "Intestatario"
                DataGrid1.BeginEdit(True)
            Case "CCORRENTE"
                DataGrid1.BeginEdit(True)
            Case "Iban"
                DataGrid1.BeginEdit(True)
            Case "Bic"
                DataGrid1.BeginEdit(True)
            Case Else
        End Select
    End Sub
    ''' <summary>
    ''' Writes an edited cell back to the staging row identified by IdStaff. An emptied BadgeMoveTo
    ''' clears the merge target. Any other emptied cell gets its old value back from SalvaValore.
    ''' Badge changes are not written. Other columns are saved through a parameterised update and
    ''' the grid is reloaded. On a database error, the old value is put back into the cell.
    ''' </summary>
    Private Sub DataGrid1_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DataGrid1.CellEndEdit
        If DataGrid1 Is Nothing Then
            Exit Sub
        End If
        If IsNT(DataGrid1.Rows.Count) = True Then
            Exit Sub
        End If

        If IsNT(DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells("IdStaff").Value) = True Then
            Exit Sub
        End If


        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index

        Dim NomeCampo As String = DataGrid1.Columns(e.ColumnIndex).Name


        ' Column index kept for the error handler, which restores the cell by index.
        Dim x As Integer = e.ColumnIndex


        If IsNT(NomeCampo) = True Then
            Exit Sub
        End If

        Select Case NomeCampo
            ' Check1 and Chiuso only reset SalvaValore; the Chiuso flag is saved by CellClick.
            Case "Check1"
                SalvaValore = ""
            Case "Chiuso"
                SalvaValore = ""
            Case Else

                Dim strdescrizione2 As String = ""
                ' DBNull is turned into "" so that the checks below treat it as empty.
                If IsDBNull(DataGrid1.Rows(PosDgv1).Cells(NomeCampo).Value) = False Then
                    strdescrizione2 = DataGrid1.Rows(PosDgv1).Cells(NomeCampo).Value
                End If

                If IsNT(strdescrizione2) = True Then
                    ' Clearing BadgeMoveTo removes the merge: both target columns become NULL for
                    ' this IdStaff, and the method exits without a reload.
                    If NomeCampo = "BadgeMoveTo" Then
                        sql = "update  TMP_Contatti" + NomePc + " set IdStaffMoveTo= NULL,BadgeMoveTo = NULL"
                        sql = sql & vbCrLf & "where  IdStaff=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdStaff").Value
                        cn.Execute(sql)
                        SalvaValore = ""
                        Exit Sub
                    End If
                End If

                If IsNT(strdescrizione2) = True Then
                    ' An emptied cell other than BadgeMoveTo is not saved; the pre-edit value goes
                    ' back into the grid, and the row's IdStaffMoveTo is set to 0.
                    DataGrid1.Rows(PosDgv1).Cells(NomeCampo).Value = SalvaValore
                    SalvaValore = ""
                    sql = "update  TMP_Contatti" + NomePc + " set IdStaffMoveTo= 0"
                    sql = sql & vbCrLf & "where  IdStaff=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdStaff").Value
                    cn.Execute(sql)
                Else
                    If NomeCampo = "Badge" Then

                        ' A non-empty Badge edit is not saved to the staging table; the new text
                        ' stays in the grid until the next reload.
                        Exit Sub
                    Else
                        On Error GoTo Errore
                        ' The column name comes from the grid column, which matches the staging
                        ' column of the same name, and the value is passed as an adVarWChar
                        ' parameter sized Len + 1. For example, "Roma" gives size 5.
                        sql = "update  TMP_Contatti" + NomePc + " set " + NomeCampo + "= ?"
                        sql = sql & vbCrLf & " where  IdStaff=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdStaff").Value
                        Dim Comando As New ADODB.Command
                        Comando.ActiveConnection = cn
                        Comando.CommandText = sql
                        Comando.Parameters.Append(Comando.CreateParameter("Valore", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, Len(strdescrizione2) + 1, strdescrizione2))
                        Comando.Execute()
                        If NomeCampo = "BadgeMoveTo" Then
                            ' After a target badge is set, its contact id is looked up; a badge
                            ' with no contact gives NULL. A badge held by several contacts makes
                            ' the subquery fail, and the error handler runs.
                            sql = "update  TMP_Contatti" + NomePc + " set IdStaffMoveTo= "
                            sql = sql & vbCrLf & "(Select IdContatto from Contatti where Badge =TMP_Contatti" + NomePc + ".BadgeMoveTo)"
                            sql = sql & vbCrLf & "where  IdStaff=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdStaff").Value
                            cn.Execute(sql)
                        End If

                        ' Position refreshed just before the reload so that the edited row is
                        ' reselected.
                        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
                        PosDgv1 = 0
                        PosDgv1 = DataGrid1.CurrentRow.Index


                        strdescrizione2 = ""
                        SalvaValore = ""

                        Ridimensiona()
                        Exit Sub
' Reached only through the GoTo above; it shows the error and puts the pre-edit value back into
' the cell.
Errore:
                        MsgBox(Err.Description)
                        DataGrid1.Rows(PosDgv1).Cells(x).Value = SalvaValore
                        SalvaValore = ""
                        N_riga = 0
                    End If
                End If
        End Select
    End Sub
    ''' <summary>
    ''' On close, SostituisciPL runs first; then, if the grid still has rows, they are copied into
    ''' the ExpForm sheet of ExpForm.xlsx in the temp folder and saved under the "ErrorAnagrafica_"
    ''' prefix. Back_Form runs last. Errors are ignored, so an Excel failure does not block closing.
    ''' </summary>
    Private Sub ImportContatti_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        On Error Resume Next
        ModUpdateDb.SostituisciPL()
        If DataGrid1.RowCount <> 0 Then
            GetExcel(NomeFolderTemp & "\ExpForm.xlsx")
            MyXl.Application.Visible = True
            FocusSheet("ExpForm")
            ' Selecting every cell and copying GetClipboardContent lets the sheet receive the grid
            ' through a paste at A1.
            DataGrid1.SelectAll()
            Clipboard.SetDataObject(DataGrid1.GetClipboardContent())
            xlSheet.Range("A1").Activate()
            xlSheet.Paste()
            xlSheet.Cells.Select()
            ' Fixed width and height are set first, then columns and rows are auto-fitted to the
            ' pasted content.
            xlSheet.Cells.ColumnWidth = 100.4
            xlSheet.Cells.RowHeight = 14.4
            xlSheet.Cells.EntireColumn.AutoFit()
            xlSheet.Cells.EntireRow.AutoFit()
            ' The first pasted column is deleted and the remaining cells shift left.
            xlSheet.Columns("A:A").Select()
            MyXl.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)
            SalvaXls("ErrorAnagrafica_")
        End If
        Back_Form()
    End Sub

    ''' <summary>
    ''' Translation first, then CaricaValori fills the derived columns that Ridimensiona selects and
    ''' joins on.
    ''' </summary>
    Private Sub ImportContatti_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        TraduciFormImportContatti()
        CaricaValori()
        Ridimensiona()
    End Sub
    ''' <summary>
    ''' Stretches the title label across the form and sizes the grid to the form, minus a 40-pixel
    ''' margin on the right and bottom.
    ''' </summary>
    Private Sub ImportContatti_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        On Error Resume Next
        Label21.Width = Me.Width
        Label21.SetBounds(0, 0, Me.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)

        DataGrid1.Width = Me.Width - 40
        DataGrid1.Height = Me.Height - DataGrid1.Top - 40
    End Sub
    Private Sub Command13_Click(sender As Object, e As EventArgs) Handles Command13.Click
        ' Closing the form runs the FormClosed handler, which does the Excel export.
        Me.Close()
    End Sub
    ''' <summary>
    ''' Ctrl+X and Ctrl+Z rewrite the merge targets of the whole staging table; each then calls
    ''' CaricaValori to re-resolve the target ids, and Ridimensiona to reload. Other keys do
    ''' nothing. Errors are ignored in both branches.
    ''' </summary>
    Private Sub DataGrid1_KeyUp(sender As Object, e As KeyEventArgs) Handles DataGrid1.KeyUp

        If (e.Control = True And e.KeyCode = Keys.X) Then
            On Error Resume Next
            ' Ctrl+X removes every merge target: BadgeMoveTo becomes NULL and IdStaffMoveTo 0 on
            ' all rows.
            sql = "Update TMP_Contatti" + NomePc + " set BadgeMoveTo = NULL"
            cn.Execute(sql)
            sql = "Update TMP_Contatti" + NomePc + " set IdStaffMoveTo = 0"
            cn.Execute(sql)
            CaricaValori()
            Ridimensiona()
        Else
            If (e.Control = True And e.KeyCode = Keys.Z) Then
                On Error Resume Next
                sql = "Update TMP_Contatti" + NomePc + " set IdStaffMoveTo = 0 where BadgeMoveTo IS NULL"
                cn.Execute(sql)
                ' Ctrl+Z suggests targets. With no WHERE, every row gets the lowest badge among
                ' open rows with the same NomeSocietà, IdTipoAnagrafica and DescStato. Rows with
                ' NULL in any of these get NULL. Badges compare as text, so 'B10' sorts before
                ' 'B2'.
                sql = "Update TMP_Contatti" + NomePc + " set BadgeMoveTo ="
                sql = sql & vbCrLf & "(SELECT Min(BADGE) FROM TMP_Contatti" & NomePc + " C "
                sql = sql & vbCrLf & "                      Where NomeSocietà= TMP_Contatti" & NomePc + ".NomeSocietà"
                sql = sql & vbCrLf & "                      AND IdTipoAnagrafica= TMP_Contatti" & NomePc + ".IdTipoAnagrafica"
                sql = sql & vbCrLf & "                      AND   (Chiuso = 0)"
                sql = sql & vbCrLf & "                      AND   (DescStato = TMP_Contatti" & NomePc + ".DescStato)"
                sql = sql & vbCrLf & ")"
                cn.Execute(sql)

                ' The lowest badge of each group points at itself, so its target is cleared. For
                ' example, with open rows B2 and B5, B2 is cleared and B5 keeps B2 as its target.
                sql = "Update TMP_Contatti" + NomePc + " set BadgeMoveTo = NULL Where BadgeMoveTo = Badge"
                cn.Execute(sql)

                CaricaValori()
                Ridimensiona()
            Else


            End If
        End If
    End Sub

    ''' <summary>
    ''' After confirmation, the save runs in this order: insert missing municipalities, merge via
    ''' MoveToNew, then upsert staging rows with a resolved state into Contatti. Next, contacts
    ''' whose type changed get a new badge, and account groups and ledger rows after Id_DataBilancio
    ''' are re-pointed. The grid is then reloaded with whatever rows are left. The handler at the
    ''' end shows each error and resumes with the next statement.
    ''' </summary>
    Private Sub Command1_Click(sender As Object, e As EventArgs) Handles Command1.Click
        Dim OnePar, EndPar As Double
        If MsgBox(S_Salvo, vbYesNo) = vbYes Then

            ' Adds each distinct city, province, CAP and state combination whose city is not
            ' already listed for that state. For example, one city imported with two CAPs adds two
            ' rows.
            sql = "INSERT INTO Comuni           "

            sql = sql & vbCrLf & " (DES_COMUNE"
            sql = sql & vbCrLf & "  ,DES_PROVIN"
            sql = sql & vbCrLf & "  ,COD_CAP"
            sql = sql & vbCrLf & "  ,IdStato"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " Select "
            sql = sql & vbCrLf & "  Città "
            sql = sql & vbCrLf & ", StatoOProvincia "
            sql = sql & vbCrLf & ", CAP  "
            sql = sql & vbCrLf & ", IdStato "
            sql = sql & vbCrLf & " FROM TMP_Contatti" + NomePc
            sql = sql & vbCrLf & " WHERE Not Exists ("
            sql = sql & vbCrLf & " Select DES_COMUNE from Comuni  "
            sql = sql & vbCrLf & " where DES_COMUNE= TMP_Contatti" + NomePc + ".Città"
            sql = sql & vbCrLf & " And IdStato= TMP_Contatti" + NomePc + ".IdStato )"
            sql = sql & vbCrLf & " GROUP BY"
            sql = sql & vbCrLf & "  Città "
            sql = sql & vbCrLf & ", StatoOProvincia "
            sql = sql & vbCrLf & ", CAP  "
            sql = sql & vbCrLf & ", IdStato "
            ' From here until the loop, errors are skipped without a message.
            On Error Resume Next
            cn.Execute(sql)

            sql = "UPDATE Contatti SET IdStaff = 0 where IdStaff is NULL"
            cn.Execute(sql)


            ' MoveToNew deletes the staging rows it merges, so the upsert loop below does not
            ' recreate those contacts.
            MoveToNew()


            sql = "SELECT "
            sql = sql & vbCrLf & " * "
            sql = sql & vbCrLf & " FROM TMP_Contatti" + NomePc
            ' Rows whose state was not resolved (NULL IdStato) are left out of the save and stay
            ' in the grid.
            sql = sql & vbCrLf & " WHERE IdStato > 0 "
            rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd0.EOF = False Then
                ' Moving to the last record gives the count used for the progress step. For
                ' example, Maximum 100 with 8 rows gives 12.5 per row.
                rrcd0.MoveLast()

                OnePar = ProgressBar1.Maximum / rrcd0.RecordCount
                EndPar = 0
                rrcd0.MoveFirst()
                ProgressBar1.Value = EndPar
            End If

            Do While rrcd0.EOF = False
                Label1.Text = "Update name " & rrcd0.Fields("Badge").Value & " " & rrcd0.Fields("NomeSocietà").Value
                Label1.Refresh()
                ' IdStaff is 0 for rows that matched no contact. When the lookup below returns
                ' nothing, or IsNT is true for the id, a new contact is added.
                Dim AppoId As Double = rrcd0.Fields("idStaff").Value
                sql = "select * from Contatti where IdContatto =" & AppoId
                On Error GoTo Errore
                With rrcd1
                    .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    Dim IdTA As Double = rrcd0.Fields("IdTipoAnagrafica").Value

                    If .EOF = True Or IsNT(AppoId) = True Then
                        ' A new contact gets a badge from F_NewBadgeTemp for its type and the
                        ' global site, an id from Id_NuovoContatto, the local site and a
                        ' 50-character Mnemo.
                        .AddNew()
                        Dim NewBadge As String

                        NewBadge = F_NewBadgeTemp(IdTA, Id_SedeGlobale)
                        .Fields("Badge").Value = NewBadge
                        .Fields("idcontatto").Value = Id_NuovoContatto()
                        .Fields("idSedeLocale").Value = Id_SedeGlobale
                        If IsDBNull(rrcd0.Fields("NomeSocietà").Value) = False Then
                            .Fields("Mnemo").Value = Strings.Left(rrcd0.Fields("NomeSocietà").Value, 50)
                        End If
                    End If
                    ' A field is copied only when the staging value is not NULL (not IsNT for
                    ' Indirizzo and Città), so an empty import cell keeps the contact's existing
                    ' value. Text is cut to the column length. For example, a 60-character
                    ' NomeSocietà keeps its first 50 characters.
                    If IsDBNull(rrcd0.Fields("IdTipoAnagrafica").Value) = False Then
                        .Fields("IdTipoAnagrafica").Value = rrcd0.Fields("IdTipoAnagrafica").Value
                    End If
                    If IsDBNull(rrcd0.Fields("NomeSocietà").Value) = False Then
                        .Fields("NomeSocietà").Value = Strings.Left(rrcd0.Fields("NomeSocietà").Value, 50)
                    End If
                    If IsNT(rrcd0.Fields("Indirizzo").Value) = False Then
                        .Fields("Indirizzo").Value = Strings.Left(rrcd0.Fields("Indirizzo").Value, 255)
                    End If


                    If IsDBNull(rrcd0.Fields("CAP").Value) = False Then
                        .Fields("CAP").Value = rrcd0.Fields("CAP").Value
                    End If
                    If IsNT(rrcd0.Fields("Città").Value) = False Then
                        .Fields("Città").Value = Strings.Left(rrcd0.Fields("Città").Value, 50)
                    End If
                    If IsDBNull(rrcd0.Fields("StatoOProvincia").Value) = False Then
                        .Fields("StatoOProvincia").Value = rrcd0.Fields("StatoOProvincia").Value
                    End If

                    If IsDBNull(rrcd0.Fields("TelefonoUfficio").Value) = False Then
                        .Fields("TelefonoUfficio").Value = rrcd0.Fields("TelefonoUfficio").Value
                    End If


                    If IsDBNull(rrcd0.Fields("IndirizzoPostaElettronica").Value) = False Then
                        .Fields("IndirizzoPostaElettronica").Value = rrcd0.Fields("IndirizzoPostaElettronica").Value
                    End If


                    If IsDBNull(rrcd0.Fields("Codicefiscale").Value) = False Then
                        .Fields("Codicefiscale").Value = rrcd0.Fields("Codicefiscale").Value
                    End If


                    If IsDBNull(rrcd0.Fields("ID_Card").Value) = False Then
                        .Fields("ID_Card").Value = rrcd0.Fields("ID_Card").Value
                    End If

                    If IsDBNull(rrcd0.Fields("Sesso").Value) = False Then
                        .Fields("Sesso").Value = rrcd0.Fields("Sesso").Value
                    End If
                    If IsDBNull(rrcd0.Fields("Natoa").Value) = False Then
                        .Fields("Natoa").Value = rrcd0.Fields("Natoa").Value
                    End If
                    If IsDBNull(rrcd0.Fields("ProvinciaNascita").Value) = False Then
                        .Fields("ProvinciaNascita").Value = rrcd0.Fields("ProvinciaNascita").Value
                    End If
                    If IsDBNull(rrcd0.Fields("Il").Value) = False Then
                        .Fields("Il").Value = rrcd0.Fields("Il").Value
                    End If
                    If IsDBNull(rrcd0.Fields("Banca").Value) = False Then
                        .Fields("Banca").Value = rrcd0.Fields("Banca").Value
                    End If
                    If IsDBNull(rrcd0.Fields("Intestatario").Value) = False Then
                        .Fields("Intestatario").Value = rrcd0.Fields("Intestatario").Value
                    End If
                    If IsDBNull(rrcd0.Fields("CCORRENTE").Value) = False Then
                        .Fields("CCORRENTE").Value = rrcd0.Fields("CCORRENTE").Value
                    End If
                    If IsDBNull(rrcd0.Fields("Iban").Value) = False Then
                        .Fields("Iban").Value = rrcd0.Fields("Iban").Value
                    End If
                    If IsDBNull(rrcd0.Fields("Bic").Value) = False Then
                        .Fields("Bic").Value = rrcd0.Fields("Bic").Value
                    End If
                    If IsDBNull(rrcd0.Fields("IdSede").Value) = False Then
                        .Fields("IdSede").Value = rrcd0.Fields("IdSede").Value
                    End If

                    If IsDBNull(rrcd0.Fields("idpagamento").Value) = False Then
                        .Fields("idpagamento").Value = rrcd0.Fields("idpagamento").Value
                    End If


                    If IsDBNull(rrcd0.Fields("Chiuso").Value) = False Then
                        .Fields("Chiuso").Value = rrcd0.Fields("Chiuso").Value
                    End If
                    If IsDBNull(rrcd0.Fields("IdStato").Value) = False Then
                        .Fields("IdStato").Value = rrcd0.Fields("IdStato").Value
                    End If

                    ' A contact left with an empty or NULL badge shows its company name in a
                    ' message box, but the update still goes ahead.
                    If Not .Fields("Badge").Value > "" Then
                        MsgBox(.Fields("Nomesocietà").Value)
                    End If
                    .Update()
                    ' A failed Update leaves the contact pending: it is dropped and the staging row kept.
                    If .EditMode <> EditModeEnum.adEditNone Then .CancelUpdate() : .Close() : rrcd0.MoveNext() : Continue Do
                    .Close()

                    ' Decides whether the staging row is kept for the second pass. The row is
                    ' deleted when the old type, the badge or the old badge is NULL, which is the
                    ' case for new contacts. It is also deleted when the type is unchanged, for
                    ' example 3 and 3. With 3 against an old 5, it is kept for re-badging.
                    If IsDBNull(rrcd0.Fields("IdTipoAnagraficaOLD").Value) = True Or
                       IsDBNull(rrcd0.Fields("Badge").Value) = True Or
                       IsDBNull(rrcd0.Fields("BadgeOld").Value) = True Or
                       IsDBNull(rrcd0.Fields("IdTipoAnagraficaOLD").Value) = True Then
                        rrcd0.Delete()
                    Else
                        If rrcd0.Fields("IdTipoAnagrafica").Value = rrcd0.Fields("IdTipoAnagraficaOLD").Value Then
                            rrcd0.Delete()
                        End If
                    End If
                End With

                ' The progress value wraps to 0 instead of going past Maximum, because ProgressBar
                ' refuses values beyond its Maximum and fractional steps can add up past it.
                If (EndPar + OnePar > ProgressBar1.Maximum) Then
                    EndPar = 0
                End If
                EndPar = EndPar + OnePar
                ProgressBar1.Value = EndPar


                rrcd0.MoveNext()
            Loop
            rrcd0.Close()

            ' Second pass: contacts that already existed, whose type changed, and whose badge
            ' still equals the old badge.
            sql = "SELECT "
            sql = sql & vbCrLf & " * "
            sql = sql & vbCrLf & " FROM TMP_Contatti" + NomePc
            sql = sql & vbCrLf & " WHERE IdTipoAnagrafica <>IdTipoAnagraficaOLD"
            sql = sql & vbCrLf & " AND NOT BadgeOld is NULL And IdStaff > 0"
            sql = sql & vbCrLf & " AND Badge = BadgeOld"
            rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd0.EOF = False Then
                rrcd0.MoveLast()

                OnePar = ProgressBar1.Maximum / rrcd0.RecordCount
                EndPar = 0
                rrcd0.MoveFirst()
                ProgressBar1.Value = EndPar
            End If

            Do While rrcd0.EOF = False


                Dim AppoId As Double = rrcd0.Fields("idStaff").Value
                sql = "select * from Contatti where IdContatto =" & AppoId
                On Error GoTo Errore
                With rrcd1
                    .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    Dim IdTA As Double = rrcd0.Fields("IdTipoAnagrafica").Value
                    If Not .EOF Then
                        Dim NewBadge As String
                        Dim OLdBadge As String

                        ' The contact gets a badge for its new type. Existing
                        ' ContattiRaggruppaBadge rows that pointed to the old badge are moved to
                        ' the new one, and an old-to-new pair is added.
                        NewBadge = F_NewBadgeTemp(IdTA, Id_SedeGlobale)
                        OLdBadge = rrcd0.Fields("BadgeOld").Value
                        .Fields("Badge").Value = NewBadge
                        .Update()
                        sql = "UPDATE ContattiRaggruppaBadge set BadgeNuovo=? where BadgeNuovo =?"
                        EseguiComando(sql, NewBadge, OLdBadge)
                        ' Parameters are positional in EseguiComando. OLdBadge fills the first ?,
                        ' NewBadge the second, and the VALUES pair gets OLdBadge and NewBadge. The
                        ' pair is inserted unless a row already uses OLdBadge or NewBadge as
                        ' BadgeCancella.
                        sql = "IF  Not EXISTS (Select BadgeCancella FROM ContattiRaggruppaBadge WHERE BadgeCancella =?)"
                        sql = sql & vbCrLf & "AND  Not EXISTS (Select BadgeNuovo FROM ContattiRaggruppaBadge WHERE BadgeCancella =?)"
                        sql = sql & vbCrLf & " INSERT INTO  ContattiRaggruppaBadge"
                        sql = sql & vbCrLf & "            (BadgeCancella"
                        sql = sql & vbCrLf & "            ,BadgeNuovo)"
                        sql = sql & vbCrLf & "      VALUES"
                        sql = sql & vbCrLf & "            (?"
                        sql = sql & vbCrLf & "             ,?)"
                        EseguiComando(sql, OLdBadge, NewBadge, OLdBadge, NewBadge)

                    End If
                    .Close()
                    ' The staging row is removed whether or not its contact was found, so the
                    ' second pass handles each row once.
                    rrcd0.Delete()
                    rrcd0.MoveNext()
                End With
            Loop
            rrcd0.Close()

            ' Refreshes each type's idconto1 from the group of its account; types whose account
            ' has no group keep their current value.
            sql = " Update tipoanagrafica "
            sql = sql & vbCrLf & " Set idconto1 = (Select IdGruppoCoge from Conti where idconto = tipoanagrafica.idConto)"
            sql = sql & vbCrLf & " WHERE NOT (Select IdGruppoCoge from Conti where idconto = tipoanagrafica.idConto) IS NULL"
            cn.Execute(sql)
            Label1.Text = "Done !!!"
            PuliziaContatti()

            ' Ledger rows dated after Id_DataBilancio take the account of their contact's current
            ' type, so the type changes saved above carry into them. Rows whose contact has no
            ' type match are left unchanged.
            sql = " UPDATE partitadoppia Set IdConto ="
            sql = sql & vbCrLf & " (SELECT TA.IdConto "
            sql = sql & vbCrLf & " from Contatti C"
            sql = sql & vbCrLf & " Inner Join tipoanagrafica TA ON C.IdTipoAnagrafica= Ta.IdTipoAnagrafica "
            sql = sql & vbCrLf & " WHERE C.IdContatto= partitadoppia.IdContatto)"
            sql = sql & vbCrLf & " WHERE NOT (SELECT TA.IdConto "
            sql = sql & vbCrLf & " from Contatti C"
            sql = sql & vbCrLf & " Inner Join tipoanagrafica TA ON C.IdTipoAnagrafica= Ta.IdTipoAnagrafica "
            sql = sql & vbCrLf & " WHERE C.IdContatto= partitadoppia.IdContatto) IS Null"
            sql = sql & vbCrLf & " AND DataTransazione > " & StringaData(Id_DataBilancio)
            cn.Execute(sql)

            ' IdGruppo is read from IdConto1, so it must run after the tipoanagrafica refresh
            ' above.
            sql = " UPDATE partitadoppia Set IdGruppo ="
            sql = sql & vbCrLf & " (SELECT TA.IdConto1 "
            sql = sql & vbCrLf & " from Contatti C"
            sql = sql & vbCrLf & " Inner Join tipoanagrafica TA ON C.IdTipoAnagrafica= Ta.IdTipoAnagrafica "
            sql = sql & vbCrLf & " WHERE C.IdContatto= partitadoppia.IdContatto)"
            sql = sql & vbCrLf & " WHERE NOT (SELECT TA.IdConto1 "
            sql = sql & vbCrLf & " from Contatti C"
            sql = sql & vbCrLf & " Inner Join tipoanagrafica TA ON C.IdTipoAnagrafica= Ta.IdTipoAnagrafica "
            sql = sql & vbCrLf & " WHERE C.IdContatto= partitadoppia.IdContatto) IS Null"
            sql = sql & vbCrLf & " AND DataTransazione > " & StringaData(Id_DataBilancio)
            cn.Execute(sql)

            Ridimensiona()

        End If
        Exit Sub
Errore:
        ' Shows the error, logs the SQL text and resumes after the failing statement, so the loops
        ' carry on with the next record.
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub


    ''' <summary>
    ''' Merges staging rows that carry a resolved target into that target contact. It first cleans
    ''' the id mapping table ContattiRaggruppa and the badge mapping table ContattiRaggruppaBadge,
    ''' then records badge pairs from BadgeMoveTo and calls RigeneraContattiRaggruppa. For each
    ''' staging row with both ids above 0, it calls RaggruppaNomiContatti and records the pairs.
    ''' Finally it deletes merged contacts that have no ledger rows, prunes staging and rewrites
    ''' ledger badges. Errors are shown, logged and skipped.
    ''' </summary>
    Private Sub MoveToNew()
        Dim OnePar, EndPar As Double

        On Error GoTo Errore

        ' NULL ids become 0 so that the "> 0" and "Not idStaff = 0" tests below count them as
        ' unmatched.
        sql = "UPDATE TMP_Contatti" + NomePc + " Set IdStaff =0 WHERE IdStaff Is NULL"
        cn.Execute(sql)

        ' Earlier mappings that would delete a contact being imported again are dropped.
        sql = "Delete FROM ContattiRaggruppa where exists  (Select IdStaff  FROM TMP_Contatti" + NomePc + " where IdStaff = ContattiRaggruppa.idCancella) "
        cn.Execute(sql)

        ' Removes pairs with a zero id or a contact mapped to itself.
        cn.Execute("delete from ContattiRaggruppa where idcancella =0")
        cn.Execute("delete from ContattiRaggruppa where IdNuovo =0")
        cn.Execute("delete from ContattiRaggruppa where IdNuovo =idcancella")

        sql = " DELETE "
        sql = sql & vbCrLf & " from contattiRaggruppa"
        sql = sql & vbCrLf & " where Not IdNuovo> 0 Or IdNuovo Is NULL"
        cn.Execute(sql)

        sql = " DELETE "
        sql = sql & vbCrLf & " from contattiRaggruppa"
        sql = sql & vbCrLf & " where Not idCancella> 0 Or idCancella Is NULL"
        cn.Execute(sql)

        sql = " DELETE "
        sql = sql & vbCrLf & " from contattiRaggruppa"
        ' Removes pairs whose target contact no longer exists.
        sql = sql & vbCrLf & " where Not EXISTS(Select IdContatto from Contatti where idContatto = contattiRaggruppa.IdNuovo)"
        cn.Execute(sql)



        ' Removes any pair whose deleted id is the target of another pair. For example, with A to
        ' B and B to C, the B to C row goes and A to B stays.
        sql = " DELETE "
        sql = sql & vbCrLf & " from contattiRaggruppa"
        sql = sql & vbCrLf & " where  EXISTS(Select IdNuovo from contattiRaggruppa V where IdNuovo = contattiRaggruppa.idCancella)"
        cn.Execute(sql)
        cn.Execute("delete from ContattiRaggruppa where idcancella =0")
        cn.Execute("delete from ContattiRaggruppa where IdNuovo =0")

        ' Records Badge to BadgeMoveTo for rows that have a target and an existing contact,
        ' skipping targets that already appear as a BadgeCancella.
        sql = "INSERT INTO ContattiRaggruppaBadge ("
        sql = sql & vbCrLf & " BadgeCancella,"
        sql = sql & vbCrLf & " BadgeNuovo "
        sql = sql & vbCrLf & ") "
        sql = sql & vbCrLf & "Select"
        sql = sql & vbCrLf & "Badge,"
        sql = sql & vbCrLf & "BadgeMoveTo"
        sql = sql & vbCrLf & " FROM TMP_Contatti" + NomePc
        sql = sql & vbCrLf & "where Not BadgeMoveTo Is NULL "
        sql = sql & vbCrLf & "And  Not idStaff = 0 "
        sql = sql & vbCrLf & "And Not EXISTS (Select BadgeCancella FROM ContattiRaggruppaBadge WHERE BadgeCancella =TMP_Contatti" + NomePc + ".BadgeMoveTo)"
        sql = sql & vbCrLf & "And Not EXISTS (Select Badge FROM ContattiRaggruppaBadge WHERE Badge =TMP_Contatti" + NomePc + ".Badge)"
        cn.Execute(sql)

        ' Same chain removal for badges: a pair whose BadgeCancella is some other pair's
        ' BadgeNuovo is deleted.
        sql = " DELETE "
        sql = sql & vbCrLf & " from ContattiRaggruppaBadge"
        sql = sql & vbCrLf & " where  EXISTS(Select BadgeNuovo from ContattiRaggruppaBadge V where BadgeNuovo = ContattiRaggruppaBadge.BadgeCancella)"
        cn.Execute(sql)

        sql = " DELETE "
        sql = sql & vbCrLf & " from ContattiRaggruppaBadge"
        ' The comparison is on text. '' and '0' are not greater than '0' and are deleted, while
        ' 'A12' is kept.
        sql = sql & vbCrLf & " where Not BadgeCancella> '0' OR BadgeCancella is NULL"
        cn.Execute(sql)

        sql = " DELETE "
        sql = sql & vbCrLf & " from ContattiRaggruppaBadge"
        sql = sql & vbCrLf & " where not BadgeNuovo> '0' OR BadgeNuovo is NULL"
        cn.Execute(sql)

        sql = " DELETE "
        sql = sql & vbCrLf & " from ContattiRaggruppaBadge"
        sql = sql & vbCrLf & " where BadgeCancella=BadgeNuovo"
        cn.Execute(sql)

        RigeneraContattiRaggruppa()

        With rrcd0
            ' GROUP BY collapses duplicate staging rows, so each source and target pair is merged
            ' once.
            sql = "Select"
            sql = sql & vbCrLf & "Badge, NomeSocietà"
            sql = sql & vbCrLf & ", IdStaff"
            sql = sql & vbCrLf & ", BadgeMoveTo"
            sql = sql & vbCrLf & ", IdStaffMoveTo"
            sql = sql & vbCrLf & " FROM TMP_Contatti" + NomePc
            sql = sql & vbCrLf & "where  IdStaffMoveTo > 0 and IdStaff > 0"

            sql = sql & vbCrLf & "GROUP BY"
            sql = sql & vbCrLf & "Badge, NomeSocietà"
            sql = sql & vbCrLf & ", IdStaff"
            sql = sql & vbCrLf & ", BadgeMoveTo"
            sql = sql & vbCrLf & ", IdStaffMoveTo"

            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ProgressBar1.Visible = True
            Label1.Visible = True
            Label1.Text = "Move names !!!"
            Label1.Refresh()
            If .EOF = False Then
                ' Moving to the last record gives the row count used for the progress step.
                rrcd0.MoveLast()

                OnePar = ProgressBar1.Maximum / .RecordCount
                EndPar = 0
                .MoveFirst()
                ProgressBar1.Value = EndPar
            End If

            Do While .EOF = False

                Label1.Text = "Move name " & .Fields("NomeSocietà").Value
                Label1.Refresh()
                Dim CodiceRaggruppa As Double = .Fields("IdStaffMoveTo").Value
                Dim CodiceCancella As Double = .Fields("IdStaff").Value
                Dim Badge As String = .Fields("BadgeMoveTo").Value
                Dim badgeCancella As String = .Fields("Badge").Value
                Dim idDonatore As Double = F_IdDonatoreDaBadge(badgeCancella)
                ' The target contact's account and its linked group; the merge runs only when IsNT
                ' is false for the group, the account, the target id and the source id.
                Dim idConto As Double = IdContoRiLeggi(CodiceRaggruppa)
                Dim IdGruppo As Double = Conto_Collegato(idConto)

                If (IsNT(IdGruppo) = False And IsNT(idConto) = False And IsNT(CodiceRaggruppa) = False And IsNT(CodiceCancella) = False) Then
                    RaggruppaNomiContatti(CodiceRaggruppa, CodiceCancella, Badge, badgeCancella, idConto, IdGruppo)


                    ' Records source to target by id. The next statement then re-points older
                    ' pairs that targeted the source, so an earlier 7 to 12 followed by 12 to 20
                    ' becomes 7 to 20.
                    sql = "INSERT INTO ContattiRaggruppa ("
                    sql = sql & vbCrLf & " idCancella,"
                    sql = sql & vbCrLf & " IdNuovo "
                    sql = sql & vbCrLf & ") "
                    sql = sql & vbCrLf & "VALUES("
                    sql = sql & vbCrLf & "" & CodiceCancella & ","
                    sql = sql & vbCrLf & "" & CodiceRaggruppa
                    sql = sql & vbCrLf & ")"
                    cn.Execute(sql)

                    sql = "UPDATE ContattiRaggruppa SET IdNuovo = " & CodiceRaggruppa
                    sql = sql & vbCrLf & "WHERE IdNuovo =" & CodiceCancella
                    cn.Execute(sql)

                    ' Parameters are positional: badgeCancella for the IF test, then badgeCancella
                    ' and Badge for VALUES.
                    sql = "IF NOT EXISTS (SELECT BadgeCancella FROM ContattiRaggruppaBadge WHERE BadgeCancella =?)"
                    sql = sql & vbCrLf & "INSERT INTO ContattiRaggruppaBadge ("
                    sql = sql & vbCrLf & " BadgeCancella,"
                    sql = sql & vbCrLf & " BadgeNuovo "
                    sql = sql & vbCrLf & ") "
                    sql = sql & vbCrLf & "VALUES("
                    sql = sql & vbCrLf & "?,"
                    sql = sql & vbCrLf & "?"
                    sql = sql & vbCrLf & ")"
                    EseguiComando(sql, badgeCancella, badgeCancella, Badge)

                    sql = "UPDATE ContattiRaggruppaBadge SET BadgeNuovo = ?"
                    sql = sql & vbCrLf & "WHERE BadgeNuovo =?"
                    EseguiComando(sql, Badge, badgeCancella)

                    ' The merged staging row is removed, so Command1_Click's upsert loop does not
                    ' recreate it.
                    sql = "DELETE FROM TMP_Contatti" + NomePc + " WHERE Badge = ? AND BadgeMoveTo = ?"
                    EseguiComando(sql, badgeCancella, Badge)
                End If
                ' The progress value wraps to 0 rather than exceed Maximum.
                If (EndPar + OnePar > ProgressBar1.Maximum) Then
                    EndPar = 0
                End If
                EndPar = EndPar + OnePar
                ProgressBar1.Value = EndPar

                .MoveNext()

            Loop
            .Close()
        End With

        ' The same cleaning is repeated, because the loop added new pairs.
        cn.Execute("delete from ContattiRaggruppa where idcancella =0")
        cn.Execute("delete from ContattiRaggruppa where IdNuovo =0")
        cn.Execute("delete from ContattiRaggruppa where IdNuovo =idcancella")


        sql = " DELETE "
        sql = sql & vbCrLf & " from contattiRaggruppa"
        sql = sql & vbCrLf & " where not IdNuovo> 0 OR IdNuovo is NULL"
        cn.Execute(sql)

        sql = " DELETE "
        sql = sql & vbCrLf & " from contattiRaggruppa"
        sql = sql & vbCrLf & " where not idCancella> 0 OR idCancella is NULL"
        cn.Execute(sql)

        sql = " DELETE "
        sql = sql & vbCrLf & " from contattiRaggruppa"
        sql = sql & vbCrLf & " where not EXISTS(Select IdContatto from Contatti where idContatto = contattiRaggruppa.IdNuovo)"
        cn.Execute(sql)

        sql = " DELETE "
        sql = sql & vbCrLf & " from contattiRaggruppa"
        sql = sql & vbCrLf & " where  EXISTS(Select IdNuovo from contattiRaggruppa V where IdNuovo = contattiRaggruppa.idCancella)"
        cn.Execute(sql)

        ' Contacts mapped for deletion are removed only when no partitadoppia row refers to them
        ' by id or by badge; referenced contacts remain.
        sql = "Delete from Contatti where Exists (Select IdCancella FROM   ContattiRaggruppa Where IdCancella = Contatti.idContatto)"
        sql = sql & vbCrLf & " AND Not Exists (Select IdContatto from Partitadoppia where IdContatto = contatti.idcontatto)"
        sql = sql & vbCrLf & " AND Not Exists (Select Badge from Partitadoppia where Badge = contatti.Badge)"
        cn.Execute(sql)

        ' Drops staging rows whose IdStaff has been merged away, then rows whose target badge is
        ' itself mapped to another badge.
        sql = "Delete from TMP_Contatti" + NomePc + " Where exists (select idCancella from ContattiRaggruppa where idCancella = TMP_Contatti" + NomePc + ".idStaff) "
        cn.Execute(sql)
        sql = "Delete from TMP_Contatti" + NomePc + " Where exists (select BadgeCancella from ContattiRaggruppaBadge where BadgeCancella = TMP_Contatti" + NomePc + ".BadgeMoveTo) "
        cn.Execute(sql)

        ' Ledger rows take the new badge from the mapping. For example, 'B5' mapped to 'B2' turns
        ' Badge 'B5' into 'B2'. Rows with no mapping are kept out by the WHERE.
        sql = "update partitadoppia set Badge = (Select BadgeNuovo FROM ContattiRaggruppaBadge  where BadgeCancella =partitadoppia.Badge) "
        sql = sql & vbCrLf & " WHERE NOT Badge IS NUll"
        sql = sql & vbCrLf & " AND  NOT (Select BadgeNuovo FROM ContattiRaggruppaBadge  where BadgeCancella =partitadoppia.Badge) IS NUll"

        cn.Execute(sql)

Exit Sub
Errore:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next

    End Sub
    ''' <summary>
    ''' Runs a statement whose ? placeholders are bound in the order the values are given, so a
    ''' value is passed again for each repeated placeholder. Each value is an adVarWChar input sized
    ''' Len + 1; for example, "B123" gives 5. Nothing is returned, and errors go to the caller's
    ''' handler.
    ''' </summary>
    Private Sub EseguiComando(ByVal testo As String, ByVal ParamArray valori() As String)
        Dim Comando As New ADODB.Command
        Comando.ActiveConnection = cn
        Comando.CommandText = testo
        For Each v As String In valori
            Comando.Parameters.Append(Comando.CreateParameter("", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, Len(v) + 1, v))
        Next
        Comando.Execute()
    End Sub
    ''' <summary>
    ''' Sets the two title captions for the client language code. Any code not listed falls back to
    ''' the Italian caption, and nothing changes when IsLd is false for the form name.
    ''' </summary>
    Private Sub TraduciFormImportContatti()
        Dim StrControle As String
        ' SALVO IL NOME DELLA FORM DA TRADURRE
        On Error Resume Next
        StrControle = "ImportContatti"


        If IsLd(StrControle) = False Then Exit Sub


        ' IMPOSTO IL NOME DALLA FORM.

        Select Case Id_LinguaClient
            Case Is = "EN"
                Label1.Text = "Debitors/Creditors - Import"
                Label21.Text = "Debitors/Creditors - Import"
            Case Is = "ES"
                Label1.Text = "Deudores/Acreedores - Importación"
                Label21.Text = "Deudores/Acreedores - Importación"
            Case Is = "PO"
                Label1.Text = "Devedores/Credores - Importação"
                Label21.Text = "Devedores/Credores - Importação"
            Case Is = "FR"
                Label1.Text = "Débiteurs/Créanciers - Importation"
                Label21.Text = "Débiteurs/Créanciers - Importation"
            Case Else
                Label1.Text = "Importa Anagrafiche"
                Label21.Text = "Importa Anagrafiche"

        End Select
    End Sub
End Class
