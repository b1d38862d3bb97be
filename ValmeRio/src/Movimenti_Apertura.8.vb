' Ridimensiona rebuilds the rows shown in DataGrid1 from the TempAperture table named with the
' NomePc suffix. It assembles a SELECT joined to the lookup tables for currency, project, offices,
' contacts and accounts, then adds filters from the five check boxes, the C_ selection fields, the
' amount box and Text1. The check box filters look up the same transaction id in TempSaldiAperture
' with the same suffix, so that table must already hold balances for these rows. The result is
' loaded into Elenco and bound to the grid, styled, and the earlier scroll position and selected
' row are restored.
Imports System.Data.SqlClient

Partial Class Movimenti_Apertura
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Search box: its text is matched as a substring against account, project, currency, badge,
    ''' contact and office names.
    ''' </summary>
    Public WithEvents Text1 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Holds the rows of the last rebuild. A new table is created on every call and bound to
    ''' DataGrid1 through a BindingSource.
    ''' </summary>
    Public WithEvents Elenco As System.Data.DataTable


    Private Sub Ridimensiona()
        ' With this in force, a failing statement stops the rebuild and its message is shown to
        ' the user.
        On Error GoTo ErroreRidimensiona
        DataGrid1.Visible = True
        DataGridSaldi.Visible = False
        sql = " SELECT "
        sql = sql & vbCrLf & " P.IDTransazione "
        ' The flag is cast to BIT so that column 1 arrives as a Boolean, the only column later
        ' left editable.
        sql = sql & vbCrLf & " , CAST(CASE WHEN P.Seleziona=1  THEN 1 ELSE 0 END AS BIT) as Seleziona "
        sql = sql & vbCrLf & " , P.DataTransazione "
        sql = sql & vbCrLf & " , C.Contoreport "
        sql = sql & vbCrLf & " , C.NomeConto "
        sql = sql & vbCrLf & " , cc.nomesocietà as nome"
        sql = sql & vbCrLf & " , Progetti.TitoloBreve as Progetto  "
        sql = sql & vbCrLf & " , EE.Città AS Competenza"
        sql = sql & vbCrLf & " , EEE.Città AS Field"
        sql = sql & vbCrLf & " , V.Descrizione As Curr "
        sql = sql & vbCrLf & " , P.Badge "
        sql = sql & vbCrLf & " , P.ImportoDepositi "
        sql = sql & vbCrLf & " , P.ImportoPrelievi"
        sql = sql & vbCrLf & " , P.EuroDepositi"
        sql = sql & vbCrLf & " , P.EuroPrelievi "
        sql = sql & vbCrLf & " , P.NumeroTransazione"
        sql = sql & vbCrLf & " , P.IdSede "
        sql = sql & vbCrLf & " , P.IdConto "
        sql = sql & vbCrLf & " , P.IdContatto"
        sql = sql & vbCrLf & " , P.idprogettorendiconto"
        sql = sql & vbCrLf & " , P.IdSedeCompetenza "
        sql = sql & vbCrLf & " , P.IdSedeAmm "
        sql = sql & vbCrLf & " , P.IdValuta "
        ' Every row comes from the temporary table for this NomePc value; the joins are LEFT so
        ' that rows with missing lookups still appear, with null names.
        sql = sql & vbCrLf & " FROM TempAperture" & NomePc & " AS P "
        sql = sql & vbCrLf & " LEFT JOIN Valute AS V ON P.IdValuta = V.Id"
        sql = sql & vbCrLf & " LEFT JOIN Progetti  ON P.idprogettorendiconto = Progetti.ID "
        sql = sql & vbCrLf & " LEFT JOIN ElencoSedi AS E ON P.IdSede = E.IdSede "
        sql = sql & vbCrLf & " LEFT JOIN ElencoSedi AS EE ON P.IdSedecompetenza = EE.IdSede "
        sql = sql & vbCrLf & " LEFT JOIN ElencoSedi AS EEE ON P.IdSedeAmm = EEE.IdSede "
        sql = sql & vbCrLf & " LEFT JOIN contatti CC  ON cc.IdContatto = P.IdContatto "
        sql = sql & vbCrLf & " LEFT JOIN conti AS C ON P.idconto = C.Idconto"
        sql = sql & vbCrLf & " where "
        ' The base query already contains lowercase "where", so each later optional filter finds
        ' it through InStr and is joined with " And ".
        sql = sql & vbCrLf & " Not (P.idconto = " & Id_contoApertura() & ")"
        ' Keeps rows whose transaction has a TempSaldiAperture row with SaldoTot = 0 and no
        ' contact (IDContatto = 0), leaving out the listed accounts. Checked boxes combine with
        ' AND.
        If CheckBox1.Checked = True Then
            sql = sql & vbCrLf & " And  Exists (Select id From TempSaldiAperture" & NomePc & " SA WHERE   id = P.IdTransazione"
            sql = sql & vbCrLf & " And (SaldoTot = 0 And SA.IDContatto=0 ))"

            sql = sql & vbCrLf & " and NOT ("
            sql = sql & vbCrLf & "      P.IdConto =  " & F_ContoInvii()
            sql = sql & vbCrLf & "      OR P.IdConto =  " & F_ContoTransfersDaLoco()
            sql = sql & vbCrLf & "      OR P.IdConto =  " & F_ContoTransfers()
            sql = sql & vbCrLf & "       OR P.IdConto =  " & F_ContoPrestitiAProgetti()
            sql = sql & vbCrLf & "       OR P.IdConto =  " & F_ContoTransfersDaLoco()
            sql = sql & vbCrLf & "       OR P.IdConto =  " & F_ContoInviiDaloco()
            sql = sql & vbCrLf & "       OR P.IdConto =  " & F_ContoInviiTraloco()
            sql = sql & vbCrLf & "       OR P.IdConto =  " & Id_ContoIntroiti()
            sql = sql & vbCrLf & "      ) "
        End If
        ' Keeps rows whose transaction has zero SaldoVal, SaldoProg and SaldoSedeC at once.
        If CheckBox2.Checked = True Then
            sql = sql & vbCrLf & " And  Exists (Select id From TempSaldiAperture" & NomePc & " WHERE   id = P.IdTransazione"
            sql = sql & vbCrLf & " And (SaldoVal = 0) And (SaldoProg = 0) And (SaldoSedeC = 0))"
        End If

        If CheckBox3.Checked = True Then
            sql = sql & vbCrLf & " And  Exists (Select id From TempSaldiAperture" & NomePc & " WHERE   id = P.IdTransazione"
            sql = sql & vbCrLf & " And (SaldoProg = 0))"
        End If
        ' Same as CheckBox1, except the balance row must belong to a contact (IDContatto > 0).
        If CheckBox4.Checked = True Then
            sql = sql & vbCrLf & " And  Exists (Select id From TempSaldiAperture" & NomePc & " SA WHERE   id = P.IdTransazione"
            sql = sql & vbCrLf & " And (SaldoTot = 0 And SA.IDContatto>0))"

            sql = sql & vbCrLf & " and NOT ("
            sql = sql & vbCrLf & "      P.IdConto =  " & F_ContoInvii()
            sql = sql & vbCrLf & "      OR P.IdConto =  " & F_ContoTransfersDaLoco()
            sql = sql & vbCrLf & "      OR P.IdConto =  " & F_ContoTransfers()
            sql = sql & vbCrLf & "       OR P.IdConto =  " & F_ContoPrestitiAProgetti()
            sql = sql & vbCrLf & "       OR P.IdConto =  " & F_ContoTransfersDaLoco()
            sql = sql & vbCrLf & "       OR P.IdConto =  " & F_ContoInviiDaloco()
            sql = sql & vbCrLf & "       OR P.IdConto =  " & F_ContoInviiTraloco()
            sql = sql & vbCrLf & "       OR P.IdConto =  " & Id_ContoIntroiti()
            sql = sql & vbCrLf & "      ) "

        End If
        ' The reverse of the account test in CheckBox1 and CheckBox4: only the listed accounts are
        ' kept, and SaldoTot must be zero.
        If CheckBox5.Checked = True Then
            sql = sql & vbCrLf & " AND (SaldoTot = 0 )"

            sql = sql & vbCrLf & " and  ("
            sql = sql & vbCrLf & "      P.IDConto =  " & F_ContoInvii()
            sql = sql & vbCrLf & "      OR P.IdConto =  " & F_ContoTransfersDaLoco()
            sql = sql & vbCrLf & "      OR P.IdConto =  " & F_ContoTransfers()
            sql = sql & vbCrLf & "       OR P.IdConto =  " & F_ContoPrestitiAProgetti()
            sql = sql & vbCrLf & "       OR P.IdConto =  " & F_ContoTransfersDaLoco()
            sql = sql & vbCrLf & "       OR P.IdConto =  " & F_ContoInviiDaloco()
            sql = sql & vbCrLf & "       OR P.IdConto =  " & F_ContoInviiTraloco()
            sql = sql & vbCrLf & "       OR P.IdConto =  " & Id_ContoIntroiti()
            sql = sql & vbCrLf & "      ) "
        End If

        ' The C_ filters are applied only when IsNothing.IsNt reports a value. Each value is
        ' pasted into the SQL as it stands and is compared by equality with one id column of P.
        If Not IsNothing.IsNt(C_Conto) Then
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo ne1
            End If
            sql = sql & vbCrLf & " And "
ne1:
            sql = sql & vbCrLf & " P.idconto = " & C_Conto
        End If


        If Not IsNothing.IsNt(C_Contatto) Then
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo ne2
            End If
            sql = sql & vbCrLf & " And "
ne2:
            sql = sql & vbCrLf & " P.idcontatto = " & C_Contatto
        End If

        If Not IsNothing.IsNt(C_progetto) Then
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo ne3
            End If
            sql = sql & vbCrLf & " And "
ne3:
            sql = sql & vbCrLf & " (P.idprogettorendiconto = " & C_progetto & " )"
        End If
        If Not IsNothing.IsNt(C_SedeComp) Then
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo ne4
            End If
            sql = sql & vbCrLf & " And "
ne4:
            sql = sql & vbCrLf & " ( P.idsedecompetenza = " & C_SedeComp & " )"
        End If
        If Not IsNothing.IsNt(C_SedeAmm) Then
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo ne5
            End If
            sql = sql & vbCrLf & " And "
ne5:
            sql = sql & vbCrLf & "  (P.idsedeamm = " & C_SedeAmm & ") "
        End If


        If Not IsNothing.IsNt(C_Valuta) Then
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo ne6
            End If
            sql = sql & vbCrLf & " And "
ne6:
            sql = sql & vbCrLf & "  (P.idValuta = " & C_Valuta & ") "
        End If

        If Not IsNothing.IsNt(Europrelievi.Text) Then
            ' Amounts are compared after multiplying by 100. For example, 12.5 becomes 1250 and
            ' matches any of the four amount columns holding 12.50. CDbl reads the text with the
            ' current culture. Non-numeric text raises an error here, which is shown to the user
            ' and stops the rebuild.
            SVal = (CDbl(Europrelievi.Text) + 0) * 100
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo ne7
            End If
            sql = sql & vbCrLf & " And "
ne7:
            sql = sql & vbCrLf & "  (P.eurodepositi *100 = " & SVal & " Or P.europrelievi  *100 = " & SVal & "" & ""
            sql = sql & vbCrLf & "  Or P.importodepositi  *100 = " & SVal & " Or P.importoprelievi  *100 = " & SVal & ")"

        End If
        If Not IsNothing.IsNt(Text1.Text) Then
            ' Single quotes are doubled so that the text stays inside the SQL literal. For
            ' example, O'Neil becomes O''Neil. Any % or _ typed by the user keeps its LIKE
            ' meaning.
            Dim TestoCercato As String = Replace(Text1.Text, "'", "''")
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo ne8
            End If
            sql = sql & vbCrLf & " And "
ne8:
            sql = sql & vbCrLf & "    (C.ContoReport Like '%" & TestoCercato & "%'"
            sql = sql & vbCrLf & "  Or C.NomeConto Like '%" & TestoCercato & "%'"
            sql = sql & vbCrLf & "  Or Progetti.titolobreve Like '%" & TestoCercato & "%'"
            sql = sql & vbCrLf & "  Or V.descrizione Like '%" & TestoCercato & "%'"
            sql = sql & vbCrLf & "  Or cc.badge  like '%" & TestoCercato & "%'"
            sql = sql & vbCrLf & "  Or P.badge like '%" & TestoCercato & "%'"
            sql = sql & vbCrLf & "  Or cc.nomesocietà like '%" & TestoCercato & "%'"
            sql = sql & vbCrLf & "  OR EE.Città like '%" & TestoCercato & "%'"
            sql = sql & vbCrLf & "  OR EEE.Città like '%" & TestoCercato & "%'"


            ' The closing parenthesis groups all the OR tests, so the search text narrows the
            ' other filters rather than widening them.
            sql = sql & vbCrLf & " )"

        End If
        ' Sorting by display names rather than ids lists rows with the same account, contact and
        ' project next to each other.
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " C.Contoreport "
        sql = sql & vbCrLf & " , cc.nomesocietà"
        sql = sql & vbCrLf & " , Progetti.TitoloBreve   "
        sql = sql & vbCrLf & " , EE.Città "
        sql = sql & vbCrLf & " , EEE.Città"
        sql = sql & vbCrLf & " , V.Descrizione "
        sql = sql & vbCrLf & " , P.Badge "
        Apri_Cs()

        Elenco = New DataTable
        Command01 = cs.CreateCommand
        Command01.CommandText = sql
        ' The exact query text is kept in StringaExportDataGrid1 next to the grid it filled.
        StringaExportDataGrid1 = Command01.CommandText

        Elenco.Clear()

        ' Load reads every row from the reader into the table, so the data stays in the grid after
        ' the connection is closed below.
        Elenco.Load(Command01.ExecuteReader())
        Command01.Dispose()

        DataGrid1.InitializeLifetimeService()
        Dim bs As New BindingSource(Elenco, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = bs


        ' Runs after binding, over the columns the grid now has. Each header cell is wrapped in a
        ' DataGridViewAutoFilterColumnHeaderCell built from the existing one, and a 10.2-pixel
        ' font is set for the cells.
        If DataGrid1.DataSource IsNot Nothing Then
            For Each column As DataGridViewColumn In DataGrid1.Columns
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.GraphicsUnit.Pixel)
            Next
        End If

        Cs_close(cs, Command01)
        With DataGrid1
            ' Column 1 (Seleziona) is white and all others light yellow, marking the one cell
            ' users can change.
            For i = 0 To 0
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next
            For i = 1 To 1
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next
            For i = 2 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next
        End With

        ' Every column except 1 is made read-only, so only the selection flag can be toggled in
        ' the grid.
        For i = 0 To 0
            DataGrid1.Columns(i).ReadOnly = True
        Next
        For i = 2 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next

        ' With the SELECT order, columns from 15 on are NumeroTransazione and the raw ids. They
        ' and the IDTransazione key in column 0 stay in the table for other code but are hidden.
        For i = 15 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).Visible = False
        Next
        DataGrid1.Columns(0).Visible = False

        DataGrid1.Columns(1).Width = 50
        DataGrid1.Columns(2).Width = 80
        DataGrid1.Columns(3).Width = 80
        DataGrid1.Columns(4).Width = 250
        DataGrid1.Columns(5).Width = 200
        DataGrid1.Columns(6).Width = 200
        DataGrid1.Columns(7).Width = 110
        DataGrid1.Columns(8).Width = 110
        DataGrid1.Columns(9).Width = 70
        DataGrid1.Columns(10).Width = 70
        DataGrid1.Columns(15).Width = 70
        ' Columns 11 to 14 are ImportoDepositi, ImportoPrelievi, EuroDepositi and EuroPrelievi.
        ' They are shown with two decimals and thousands separators, right-aligned.
        For i = 11 To 14

            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 100
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Next
        ' From here on, errors are skipped instead of reaching the message box. With an empty
        ' result Rows(0) does not exist, and a stored position may now be out of range.
        On Error Resume Next
        DataGrid1.Rows(0).Selected = False

        ' Scrolls back to row PosStart1 and selects row PosDgv1 alone, clearing the default
        ' selection first, so the user returns to the same place after a rebuild.
        If Not IsNothing.IsNt(PosDgv1) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If
        ' Exit Sub keeps a successful run from falling into the error handler below.
        Exit Sub

ErroreRidimensiona:
        ' Only errors raised before the On Error Resume Next above reach here. The message is
        ' shown and the grid keeps whatever state it had reached.
        MsgBox(Err.Description, MsgBoxStyle.Exclamation)
    End Sub

End Class
