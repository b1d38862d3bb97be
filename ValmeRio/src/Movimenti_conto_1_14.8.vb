' Lists the rows of the TempMov table named by NomePc in DataGrid1, joined to currency, project
' and branch names, and lets the user tick rows through the Sel column. Ridimensiona is the single
' reload path: it builds the query from shared filter ids and the form's date and search boxes,
' loads the grid, lays out the columns, then translates captions and computes totals. The grid's
' click and key handlers first write Sel values to the same table, store PosStart1 and PosDgv1,
' and then call Ridimensiona, which uses those two values to restore the scroll position and the
' selected row.
Option Strict Off
Option Explicit On
Imports System.Data.SqlClient

Partial Friend Class Movimenti_conto_1_14
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The font is created once and shared by every column style on every instance of the form,
    ''' rather than creating a new Font for each column on each reload.
    ''' </summary>
    Private Shared ReadOnly FontColonneGriglia As New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)

    Private Sub Ridimensiona()
        ' Column order in this SELECT fixes the grid column indexes used below, so column 0 is
        ' Sel, 6 is IdValuta, 8 to 11 are the amounts and 19 to 21 are seziva, IDConto and
        ' IDContatto.
        sql = "SELECT "

        sql += vbCrLf & " Sel "
        sql += vbCrLf & ",  P.IDTransazione "
        sql += vbCrLf & ",  P.DataTransazione "
        sql += vbCrLf & ",  P.NumeroTransazione"
        sql += vbCrLf & ",  P.Description"
        sql += vbCrLf & ",  P.Ref_Nr "
        sql += vbCrLf & ",  P.IdValuta "
        sql += vbCrLf & ",  V.Descrizione "

        sql += vbCrLf & ",  P.ImportoDepositi "
        sql += vbCrLf & ",  P.ImportoPrelievi"
        sql += vbCrLf & ",   P.EuroDepositi"
        sql += vbCrLf & ",   P.EuroPrelievi "
        sql += vbCrLf & ",  P.idprogettorendiconto"
        sql += vbCrLf & ",  Progetti.TitoloBreve as Progetto "
        sql += vbCrLf & ",  (P.spunta) as Spunta "
        sql += vbCrLf & ",  P.IdSede "
        sql += vbCrLf & ",  SA.Città"
        sql += vbCrLf & ",  E.Città"
        sql += vbCrLf & ",  p.badge"
        sql += vbCrLf & ",  P.seziva"
        sql += vbCrLf & ",  p.IDConto"
        sql += vbCrLf & ",  p.IDContatto "
        sql += vbCrLf & "FROM "
        ' The table name is built from NomePc, so a NomePc of "PC01" reads from [TempMovPC01].
        sql += vbCrLf & "[TempMov" & NomePc & "] AS P "

        sql += vbCrLf & "LEFT JOIN Valute AS V ON P.IdValuta = V.Id"
        sql += vbCrLf & "LEFT JOIN Progetti  ON P.idprogettorendiconto = Progetti.ID "
        sql += vbCrLf & "LEFT JOIN ElencoSedi AS E ON E.IdSede = P.IdSedeCompetenza"
        sql += vbCrLf & "LEFT JOIN ElencoSedi AS SA ON SA.IdSede = P.IdSedeamm "

        '<TUTTO PER CONTO O CONTATTO>
        If Not IsNt(Id_Fornitore) Then
            ' The parenthesis opened here stays open through every filter up to the date range and
            ' is closed at the line after the date block, so the search text and exact badge
            ' conditions fall outside it.
            sql += vbCrLf & " where ("
            sql += vbCrLf & " P.datatransazione > " & DataStartElaborazione()
            sql += vbCrLf & " and "
            sql += vbCrLf & " (P.idcontatto=" & Id_Fornitore
        Else
            sql += vbCrLf & " where ("
            sql += vbCrLf & " P.datatransazione > " & DataStartElaborazione()
            sql += vbCrLf & " and ("
            sql += vbCrLf & " P.idconto=" & Id_conto
        End If
        sql += vbCrLf & " ) "
        '</TUTTO PER CONTO O CONTATTO>

        '#02<progetto>
        If Not IsNt(Id_FiltraP) Then
            sql += vbCrLf & " and "
            sql += vbCrLf & "( idprogettorendiconto = " & Id_FiltraP
            sql += vbCrLf & " ) "
        End If
        '</progetto>

        If Not IsNt(C_Badge) Then
            sql += vbCrLf & " and "
            sql += vbCrLf & "( P.badge like '" & C_Badge
            sql += "' ) "
        End If

        '#03<CompetenzaGlobal>
        If Not IsNt(Id_FiltraC) Then
            sql += vbCrLf & " and "
            sql += vbCrLf & "( idsedecompetenza = " & Id_FiltraC
            sql += vbCrLf & " ) "

        End If

        '#04<AmministrazioneGlobal>
        If Not IsNt(Id_FiltraA) Then
            sql += vbCrLf & " and "
            sql += vbCrLf & "( idsedeamm = " & Id_FiltraA
            sql += vbCrLf & " ) "

        End If

        '#05<InvioGlobal>
        If Not IsNt(Id_FiltraI) Then
            sql += vbCrLf & " and "
            sql += vbCrLf & "( P.idsede = " & Id_FiltraI
            sql += vbCrLf & " ) "

        End If

        If Not IsNt(C_Valuta) Then
            sql += vbCrLf & " and "
            sql += vbCrLf & "( idValuta = " & C_Valuta
            sql += vbCrLf & " ) "

        End If

        ' Only a start date gives "> MaggioreStringaData(start)", both dates give a BETWEEN of the
        ' two StringaData values, and only an end date gives "< MinoreStringaData(end)".
        If Not IsNt(DataInizio.Text) And IsNt(DataFine.Text) Then
            sql += vbCrLf & " and "
            sql += vbCrLf & "( datatransazione > " & MaggioreStringaData(DataInizio.Text) & ")"
        Else
            If Not IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then
                sql += vbCrLf & " and "
                sql += vbCrLf & "( datatransazione  between" & StringaData(DataInizio.Text)
                sql += vbCrLf & "  and " & StringaData(DataFine.Text)
                sql += vbCrLf & " ) "
            Else
                If Not IsNt(DataFine.Text) Then
                    sql += vbCrLf & " and "
                    sql += vbCrLf & "( datatransazione < " & MinoreStringaData(DataFine.Text) & ")"
                End If
            End If
        End If
        sql += vbCrLf & ") "

        If Not IsNt(Text1.Text) Then

            ' Punctuation in the search text becomes LIKE wildcards, so "A-12/B" searches as
            ' '%A%12%B%'. The badge comparison on the next lines uses the raw text with quotes
            ' doubled instead.
            Stringa = PulisciTestoRicerca(Text1.Text)

            sql += vbCrLf & " and (  "
            sql += vbCrLf & " p.description like  " & "'%" & Stringa & "%'"
            sql += vbCrLf & " or "
            sql += vbCrLf & " p.Ref_Nr like  " & "'%" & Stringa & "%' or P.badge like '%" & Replace(Text1.Text, "'", "''") & "%'"
            sql += vbCrLf & " ) "
        End If

        If Not IsNt(S_Badge) Then
            sql += vbCrLf & " and "
            sql += vbCrLf & " ( p.badge = '" & Replace(S_Badge, "'", "''") & "' ) "
        End If

        sql += vbCrLf & "  ORDER BY P.DataTransazione, P.NumeroTransazione"

        SalvaInTxtComando(sql)

        Apri_Cs()

        Elenco = New DataTable
        Command = cs.CreateCommand
        Command.CommandText = sql
        StringaExportDataGrid1 = Command.CommandText
        Elenco.Clear()
        ' Load fills the fresh DataTable from the reader, including its column schema, so the grid
        ' columns follow the SELECT list.
        Elenco.Load(Command.ExecuteReader)
        Command.Dispose()

        DataGrid1.InitializeLifetimeService()
        Dim bindingSource = New BindingSource(Elenco, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = bindingSource

        If DataGrid1.DataSource IsNot Nothing Then
            For Each column As DataGridViewColumn In DataGrid1.Columns
                ' Each header is wrapped in an auto-filter header cell, which must happen after
                ' the DataSource is set so the columns exist.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = FontColonneGriglia
            Next
        End If

        DataGrid1.RowTemplate.Height = 19

        Cs_close(cs, Command)

        DataGrid1.ReadOnly = True

        ' From here a column index that does not exist skips only that setting instead of aborting
        ' the layout.
        On Error Resume Next

        For i = 0 To DataGrid1.Columns.Count - 1

            DataGrid1.Columns(i).ReadOnly = True

        Next

        ' Only the Sel column stays editable. DataGrid1_CellMouseClick then stores each change in
        ' the table.
        DataGrid1.Columns(0).ReadOnly = False

        DataGrid1.Columns(0).Width = 70
        DataGrid1.Columns(1).Width = 70
        DataGrid1.Columns(2).Width = 95
        DataGrid1.Columns(3).Width = 95
        DataGrid1.Columns(4).Width = 350
        DataGrid1.Columns(5).Width = 200
        DataGrid1.Columns(6).Visible = False
        DataGrid1.Columns(7).Width = 70
        DataGrid1.Columns(8).Width = 120
        DataGrid1.Columns(9).Width = 120
        DataGrid1.Columns(10).Width = 120
        DataGrid1.Columns(11).Width = 120
        DataGrid1.Columns(12).Visible = False
        DataGrid1.Columns(13).Width = 220
        DataGrid1.Columns(14).Width = 70
        DataGrid1.Columns(15).Visible = False
        DataGrid1.Columns(16).HeaderText = "Field"
        DataGrid1.Columns(16).Width = 80
        DataGrid1.Columns(17).Width = 80
        DataGrid1.Columns(18).Width = 80
        For i = 19 To 21
            DataGrid1.Columns(i).Visible = False
        Next

        ' These settings override the 120-pixel widths set just above for the four amount columns.
        ' In an English culture 1234.5 shows as 1,234.50.
        For i = 8 To 11
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 90
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

        ' When IsNt of the row count is true, translation and totals are skipped.
        If IsNt(DataGrid1.Rows.Count) Then
            Exit Sub
        End If

        TraduciFormDataGrid_movimenti_conto_1()

        Calcola_totali()

        On Error Resume Next
        ' PosStart1 and PosDgv1 come from the click and key handlers, so after a reload the grid
        ' scrolls back to the same first visible row and reselects the same row index.
        DataGrid1.Rows(0).Selected = False 'tolgo la selezione automatica della prima riga
        If Not IsNt(PosDgv1) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False

            DataGrid1.Rows(PosDgv1).Selected = True
        End If

    End Sub
    Private Function PulisciTestoRicerca(ByVal testo As String) As String
        ' The single quote is in this list, so it never reaches the LIKE literals in the query.
        For Each car As String In New String() {",", "!", "\", """", "£", "$", "&", "/", "(", ")", "=", "?", "^", "'", "*", "+", "[", "]", "#", "@", "§", ".", ";", ":", "-"}
            testo = Replace(testo, car, "%")
        Next
        Return testo
    End Function
    Private Sub Text1_Enter(sender As Object, e As EventArgs) Handles Text1.Enter
        With Text1
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Text1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Text1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)

        ' Enter (13) or Tab (9) in the search box reruns the query with the current text.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            Ridimensiona()
        End If
        ' KeyChar is written back from KeyAscii, and a code of 0 marks the key as handled so the
        ' box does not receive it.
        e.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub DataGrid1_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGrid1.CellMouseClick

        Dim R As Integer
        Dim c As String

        On Error Resume Next
        If DataGrid1 Is Nothing Then
            Exit Sub
        End If

        If IsNt(DataGrid1.Rows.Count) Then
            Exit Sub
        End If
        ' The column name is compared in lower case, so only the column named Sel (any case)
        ' reacts to a click.
        c = (DataGrid1.Columns.Item(e.ColumnIndex).Name)

        Select Case LCase(c)

            Case "sel"
                On Error GoTo L0
                ' ControllaCheckCell supplies the value written to Sel, and it is stored for the
                ' current row's idtransazione.
                R = ControllaCheckCell(DataGrid1, e.ColumnIndex)

                ' Scroll and row positions are saved before the reload so Ridimensiona can restore
                ' them.
                PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
                PosDgv1 = DataGrid1.CurrentRow.Index

                sql = "update [TempMov" & NomePc & "] set Sel= " & R

                sql += vbCrLf & " where " & " idtransazione=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idtransazione").Value

                EseguiSqlComm(sql)

                On Error GoTo L0
                Ridimensiona()
        End Select
        Exit Sub
L0:
        MsgBox(Err.Description)
    End Sub
    Private Sub DataGrid1_KeyUp(sender As Object, e As KeyEventArgs) Handles DataGrid1.KeyUp
        Dim ans As MsgBoxResult

        On Error Resume Next

        If DataGrid1 Is Nothing Then
            Exit Sub
        End If
        If IsNt(DataGrid1.Rows.Count) Then
            Exit Sub
        End If
        ' Positions are saved on every key release, before any shortcut runs, so a reload
        ' triggered below restores the view.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        C_rig = PosDgv1

        ' F12 resets every row to the 19-pixel template height and works without Ctrl.
        If e.KeyCode = Keys.F12 Then

            DataGrid1.RowTemplate.ReadOnly = False
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
            DataGrid1.RowTemplate.ReadOnly = True

            Exit Sub
        End If

        If IsNt(e.KeyCode) Then
            Exit Sub
        End If

        If e.Control = False Then
            Exit Sub
        End If

        On Error Resume Next

        ' Ctrl+[ only shows the help text for the two selection shortcuts.
        If e.KeyCode = Keys.OemOpenBrackets Then
            MsgBox(S_InfoCtrlX_UnFlagAll() + vbNewLine + S_InfoCtrlZ_FlagtAll() + vbNewLine)
            Exit Sub

        End If
        '###########################################################################
        If e.KeyCode = Keys.X Then
            ans = MsgBox(S_Ask_UnFlagtAll(), MsgBoxStyle.Question + MsgBoxStyle.YesNo)

            If ans = MsgBoxResult.No Then Exit Sub

            ' Ctrl+X clears Sel on every row of the table after confirmation, ignoring the
            ' filters.
            sql = "update [TempMov" & NomePc & "] set Sel=0 "
            EseguiSqlComm(sql)

            C_rig = C_rig + 1
            Ridimensiona()

            Exit Sub
        End If
        '###########################################################################
        If e.KeyCode = Keys.Z Then
            ans = MsgBox(S_Ask_FlagAll(), MsgBoxStyle.Question + MsgBoxStyle.YesNo)

            If ans = MsgBoxResult.No Then Exit Sub

            ' Ctrl+Z first clears all flags, then sets Sel=1 only on rows matching the same
            ' project, badge, branch, currency, date and search filters as Ridimensiona. The
            ' contact or account condition is not part of this statement.
            sql = "update [TempMov" & NomePc & "] set Sel=0 "
            EseguiSqlComm(sql)

            sql = "update [TempMov" & NomePc & "] set Sel=1 "
            sql += vbCrLf & " where "
            sql += vbCrLf & " (datatransazione > " & DataStartElaborazione() & ")"
            '#02<progetto>
            If Not IsNt(Id_FiltraP) Then
                sql += vbCrLf & " and "
                sql += vbCrLf & "( idprogettorendiconto = " & Id_FiltraP
                sql += " ) "
            End If
            '</progetto>

            If Not IsNt(C_Badge) Then
                sql += vbCrLf & " and "
                sql += vbCrLf & "( badge like '" & C_Badge
                sql += "' ) "
            End If

            '#03<CompetenzaGlobal>
            If Not IsNt(Id_FiltraC) Then
                sql += vbCrLf & " and "
                sql += vbCrLf & "( idsedecompetenza = " & Id_FiltraC
                sql += vbCrLf & " ) "
            End If

            '#04<AmministrazioneGlobal>
            If Not IsNt(Id_FiltraA) Then
                sql += vbCrLf & " and "
                sql += vbCrLf & "( idsedeamm = " & Id_FiltraA
                sql += vbCrLf & " ) "
            End If

            '#05<InvioGlobal>
            If Not IsNt(Id_FiltraI) Then
                sql += vbCrLf & " and "
                sql += vbCrLf & "( idsede = " & Id_FiltraI
                sql += vbCrLf & " ) "
            End If

            If Not IsNt(C_Valuta) Then
                sql += vbCrLf & " and "
                sql += vbCrLf & "( idValuta = " & C_Valuta
                sql += vbCrLf & " ) "
            End If
            If Not IsNt(DataInizio.Text) And IsNt(DataFine.Text) Then
                sql += vbCrLf & " and "
                sql += vbCrLf & "( datatransazione > " & MaggioreStringaData(DataInizio.Text) & ")"
            Else
                If Not IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then
                    sql += vbCrLf & " and "
                    sql += vbCrLf & "( datatransazione  between " & StringaData(DataInizio.Text)
                    sql += vbCrLf & "  and " & StringaData(DataFine.Text)
                    sql += vbCrLf & " ) "
                Else
                    If Not IsNt(DataFine.Text) Then
                        sql += vbCrLf & " and "
                        sql += vbCrLf & "( datatransazione < " & MinoreStringaData(DataFine.Text) & ")"
                    End If
                End If
            End If

            If Not IsNt(Text1.Text) Then
                Dim testoRicerca As String = PulisciTestoRicerca(Text1.Text)
                sql += vbCrLf & " and (  "
                sql += vbCrLf & " description like  " & "'%" & testoRicerca & "%'"
                sql += vbCrLf & " or "
                ' As in Ridimensiona, description and Ref_Nr use the wildcard form of the text
                ' while badge uses the raw text with quotes doubled.
                sql += vbCrLf & " Ref_Nr like  " & "'%" & testoRicerca & "%' or badge like '%" & Replace(Text1.Text, "'", "''") & "%'"
                sql += vbCrLf & " ) "
            End If

            If Not IsNt(S_Badge) Then
                sql += vbCrLf & " and "
                sql += vbCrLf & " ( badge = '" & Replace(S_Badge, "'", "''") & "' ) "
            End If

            ' From here an error shows its message and Resume Next continues after the failing
            ' statement, so Ridimensiona can still run.
            On Error GoTo L0
            EseguiSqlComm(sql)
            Ridimensiona()
            Exit Sub
        End If
        '###########################################################################

        Exit Sub
L0:
        MsgBox(Err.Description)

        Resume Next
    End Sub
    Private Sub ComboBox1_Enter(sender As Object, e As EventArgs) Handles ComboBox1.Enter
        With ComboBox1
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub ComboBox1_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboBox1.SelectionChangeCommitted
        ' The chosen project id becomes the shared Id_FiltraP, which both Ridimensiona and the
        ' Ctrl+Z update read, and focus then moves on to DataCombo3.
        If ComboBox1.SelectedValue Is Nothing Then Exit Sub
        On Error Resume Next
        Id_FiltraP = ComboBox1.SelectedValue
        ComboBox1.Text = ComboBox1.GetItemText(ComboBox1.SelectedItem)
        Ridimensiona()
        DataCombo3.Focus()
    End Sub
End Class
