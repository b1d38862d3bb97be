' Builds the balance grid for opening entries and computes the totals shown under the form's two
' grids: DataGrid1 for movements and DataGridSaldi for balances. RidimensionaSaldi builds a SELECT
' over the per-machine TempSaldiAperture table from the check boxes and the C_ filter fields. It
' loads the result through the cs connection into Elenco and lays out DataGridSaldi.
' Calcola_totali reads sums through the ADO connection cn into the shared Saldo_ fields and the
' labels. It also saves the balance grid's scroll position and current row in PosStartS and
' PosDgvS, which RidimensionaSaldi reads after reloading to restore the view. Both methods write
' the shared sql field.
Imports System.Data
Imports System.Data.SqlClient
Imports ADODB
Partial Friend Class Movimenti_Apertura
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Reloads DataGridSaldi from the temp balance table, applying the check-box and C_ filters,
    ''' then formats the grid and restores the saved row position.
    ''' </summary>
    Private Sub RidimensionaSaldi()

        ' Any failing statement, such as a query error or an out-of-range column index, is skipped
        ' and execution goes on, so the grid can end up partly set up with no message.
        On Error Resume Next


        ' Calcola_totali picks which totals to compute by which grid is visible, so this switch
        ' also changes the totals it produces.
        DataGrid1.Visible = False
        DataGridSaldi.Visible = True
        ' The SELECT order fixes the grid column indexes used below: 0 is Seleziona, 1 to 9 run
        ' from ContoReport to Badge, 10 to 16 are the seven balances and 17 to 23 are the IDs.
        sql = " SELECT   "
        sql = sql & vbCrLf & " SA.Seleziona"
        sql = sql & vbCrLf & " , C.ContoReport"
        sql = sql & vbCrLf & " , C.NomeConto"
        sql = sql & vbCrLf & " , CC.NomeSocietà"
        sql = sql & vbCrLf & " , PR.TitoloBreve"
        sql = sql & vbCrLf & " , PR.IdDateProroga"
        sql = sql & vbCrLf & " , SC.Città AS Comp"
        sql = sql & vbCrLf & " , SEA.Città AS Amm"
        sql = sql & vbCrLf & " , V.Descrizione AS Valuta"
        sql = sql & vbCrLf & " , SA.Badge"

        sql = sql & vbCrLf & " , SA.SaldoTot"
        sql = sql & vbCrLf & " , SA.Saldo"
        sql = sql & vbCrLf & " , SA.SaldoProg"
        sql = sql & vbCrLf & " , SA.SaldoSedeC"
        sql = sql & vbCrLf & " , SA.SaldoSedeAmm"
        sql = sql & vbCrLf & " , SA.SaldoVal"
        sql = sql & vbCrLf & " , SA.SaldoBadge"

        sql = sql & vbCrLf & " , SA.ID"
        sql = sql & vbCrLf & " , SA.IDConto"
        sql = sql & vbCrLf & " , SA.IDContatto"
        sql = sql & vbCrLf & " , SA.idprogettorendiconto"
        sql = sql & vbCrLf & " , SA.IdSedeCompetenza"
        sql = sql & vbCrLf & " , SA.IdSedeAmm"
        sql = sql & vbCrLf & " , SA.IdValuta"
        ' The table name is formed by appending NomePc, so each value of NomePc reads its own temp
        ' table.
        sql = sql & vbCrLf & " FROM  TempSaldiAperture" & NomePc & " AS SA "
        sql = sql & vbCrLf & " INNER JOIN conti AS C ON SA.IDConto = C.IdConto "
        ' Only the contact join is LEFT, so rows whose IDContatto has no match still appear with
        ' an empty NomeSocietà. The INNER joins drop rows that lack a matching account, project,
        ' site or currency.
        sql = sql & vbCrLf & " LEFT OUTER JOIN contatti AS CC ON SA.IDContatto = CC.IdContatto "
        sql = sql & vbCrLf & " INNER JOIN progetti AS PR ON SA.idprogettorendiconto = PR.ID "
        sql = sql & vbCrLf & " INNER JOIN elencosedi AS SC ON SA.IdSedeCompetenza = SC.IdSede "
        sql = sql & vbCrLf & " INNER JOIN elencosedi AS SEA ON SA.IdSedeAmm = SEA.IdSede "
        sql = sql & vbCrLf & " INNER JOIN valute AS V ON SA.IdValuta = V.Id"

        sql = sql & vbCrLf & " where "

        ' The WHERE clause always opens with this exclusion of the opening account, so every later
        ' condition starts with AND.
        sql = sql & vbCrLf & " NOT (SA.idconto = " & Id_contoApertura() & ")"
        ' CheckBox1 keeps rows with zero SaldoTot and no contact whose account is none of the
        ' accounts returned by the functions listed below.
        If CheckBox1.Checked = True Then


            sql = sql & vbCrLf & " AND (SaldoTot = 0 AND SA.IDContatto=0 )"

            sql = sql & vbCrLf & " and NOT ("
            sql = sql & vbCrLf & "      SA.IdConto =  " & F_ContoInvii()
            sql = sql & vbCrLf & "      OR SA.IdConto =  " & F_ContoTransfersDaLoco()
            sql = sql & vbCrLf & "      OR SA.IdConto =  " & F_ContoTransfers()
            sql = sql & vbCrLf & "       OR SA.IdConto =  " & F_ContoPrestitiAProgetti()
            sql = sql & vbCrLf & "       OR SA.IdConto =  " & F_ContoTransfersDaLoco()
            sql = sql & vbCrLf & "       OR SA.IdConto =  " & F_ContoInviiDaloco()
            sql = sql & vbCrLf & "       OR SA.IdConto =  " & F_ContoInviiTraloco()
            sql = sql & vbCrLf & "       OR SA.IdConto =  " & Id_ContoIntroiti()
            sql = sql & vbCrLf & "      ) "
        End If

        ' CheckBox2 requires the currency, project and competence-site balances to be zero
        ' together.
        If CheckBox2.Checked = True Then
            sql = sql & vbCrLf & " AND (SaldoVal = 0) AND (SaldoProg = 0) AND (SaldoSedeC = 0)"

        End If
        If CheckBox3.Checked = True Then
            sql = sql & vbCrLf & " AND (SaldoProg = 0)"

        End If

        ' CheckBox4 is the CheckBox1 test for rows that have a contact (IDContatto > 0).
        If CheckBox4.Checked = True Then


            sql = sql & vbCrLf & " AND (SaldoTot = 0 AND SA.IDContatto>0)"
            sql = sql & vbCrLf & " and NOT ("
            sql = sql & vbCrLf & "      SA.IdConto =  " & F_ContoInvii()
            sql = sql & vbCrLf & "      OR SA.IdConto =  " & F_ContoTransfersDaLoco()
            sql = sql & vbCrLf & "      OR SA.IdConto =  " & F_ContoTransfers()
            sql = sql & vbCrLf & "       OR SA.IdConto =  " & F_ContoPrestitiAProgetti()
            sql = sql & vbCrLf & "       OR SA.IdConto =  " & F_ContoTransfersDaLoco()
            sql = sql & vbCrLf & "       OR SA.IdConto =  " & F_ContoInviiDaloco()
            sql = sql & vbCrLf & "       OR SA.IdConto =  " & F_ContoInviiTraloco()
            sql = sql & vbCrLf & "       OR SA.IdConto =  " & Id_ContoIntroiti()
            sql = sql & vbCrLf & "      ) "

        End If

        ' CheckBox5 inverts the account test: it keeps only the listed accounts, with zero Saldo.
        ' The boxes combine with AND, so ticking 1 and 4 together asks for IDContatto = 0 and > 0
        ' and returns no rows.
        If CheckBox5.Checked = True Then

            sql = sql & vbCrLf & " AND (Saldo = 0 )"

            sql = sql & vbCrLf & " and  ("
            sql = sql & vbCrLf & "      SA.IdConto =  " & F_ContoInvii()
            sql = sql & vbCrLf & "      OR SA.IdConto =  " & F_ContoTransfersDaLoco()
            sql = sql & vbCrLf & "      OR SA.IdConto =  " & F_ContoTransfers()
            sql = sql & vbCrLf & "       OR SA.IdConto =  " & F_ContoPrestitiAProgetti()
            sql = sql & vbCrLf & "       OR SA.IdConto =  " & F_ContoTransfersDaLoco()
            sql = sql & vbCrLf & "       OR SA.IdConto =  " & F_ContoInviiDaloco()
            sql = sql & vbCrLf & "       OR SA.IdConto =  " & F_ContoInviiTraloco()
            sql = sql & vbCrLf & "       OR SA.IdConto =  " & Id_ContoIntroiti()
            sql = sql & vbCrLf & "      ) "
        End If

        ' Each optional filter follows this pattern. The query already contains "where", so InStr
        ' is nonzero and " and " goes before the condition. The values are concatenated into the
        ' SQL text as they stand.
        If Not IsNt(C_Conto) Then
            If InStr(1, sql, "where") <> 0 Then

            Else
                sql = sql & vbCrLf & " where "
                GoTo 1
            End If
            sql = sql & vbCrLf & " and "
1:

            sql = sql & vbCrLf & " SA.idconto = " & C_Conto
        End If


        If Not IsNt(C_Contatto) Then
            If InStr(1, sql, "where") <> 0 Then

            Else
                sql = sql & vbCrLf & " where "
                GoTo 2
            End If
            sql = sql & vbCrLf & " and "
2:

            sql = sql & vbCrLf & " SA.idcontatto = " & C_Contatto
        End If

        If Not IsNt(C_progetto) Then
            If InStr(1, sql, "where") <> 0 Then

            Else
                sql = sql & vbCrLf & " where "
                GoTo 10
            End If
            sql = sql & vbCrLf & " and "
10:

            sql = sql & vbCrLf & " (SA.idprogettorendiconto = " & C_progetto & " )"
        End If

        If Not IsNt(C_SedeComp) Then
            If InStr(1, sql, "where") <> 0 Then

            Else
                sql = sql & vbCrLf & " where "
                GoTo 3
            End If
            sql = sql & vbCrLf & " and "
3:

            sql = sql & vbCrLf & " ( SA.idsedecompetenza = " & C_SedeComp & " )"
        End If

        If Not IsNt(C_SedeAmm) Then
            If InStr(1, sql, "where") <> 0 Then

            Else
                sql = sql & vbCrLf & " where "
                GoTo 4
            End If
            sql = sql & vbCrLf & " and "
4:

            sql = sql & vbCrLf & "  (SA.idsedeamm = " & C_SedeAmm & ") "
        End If

        If Not IsNt(C_Valuta) Then
            If InStr(1, sql, "where") <> 0 Then

            Else
                sql = sql & vbCrLf & " where "
                GoTo 8
            End If
            sql = sql & vbCrLf & " and "
8:

            sql = sql & vbCrLf & "  (SA.idValuta = " & C_Valuta & ") "
        End If

        ' Comp, Amm and Valuta in the ORDER BY are the aliases defined in the SELECT list.
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " C.ContoReport"
        sql = sql & vbCrLf & " , CC.NomeSocietà"
        sql = sql & vbCrLf & " , PR.TitoloBreve"
        sql = sql & vbCrLf & " , Comp"
        sql = sql & vbCrLf & " , Amm"
        sql = sql & vbCrLf & " , Valuta"
        sql = sql & vbCrLf & " , SA.Badge"

        ' cs is used right after Apri_Cs and is released by Cs_close once the grid is bound.
        Apri_Cs()




        ' A fresh DataTable each time means columns or rows from an earlier load do not carry
        ' over.
        Elenco = New DataTable
        Command01 = cs.CreateCommand
        Command01.CommandText = sql
        Elenco.Clear()
        Elenco.Load(Command01.ExecuteReader)
        Command01.Dispose()


        DataGridSaldi.InitializeLifetimeService()
        ' The BindingSource wraps Elenco with no data member, so the grid shows the table's
        ' columns directly.
        Dim b As New BindingSource(Elenco, Nothing)
        DataGridSaldi.ReadOnly = False
        DataGridSaldi.DataSource = b



        If DataGridSaldi.DataSource IsNot Nothing Then
            For Each column As DataGridViewColumn In DataGridSaldi.Columns
                ' Each header cell is wrapped in an auto-filter header cell that takes the
                ' existing cell, so users can filter the loaded rows per column.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)


            Next

        End If


        ' Closing here is possible because Load has already read the whole reader into Elenco.
        Cs_close(cs, Command01)


        ' These widths follow the SELECT order; with fewer columns, the failing index is skipped
        ' by the error handler.
        DataGridSaldi.Columns(0).Width = 50
        DataGridSaldi.Columns(1).Width = 90
        DataGridSaldi.Columns(2).Width = 250
        DataGridSaldi.Columns(3).Width = 200
        DataGridSaldi.Columns(4).Width = 200
        DataGridSaldi.Columns(5).Width = 70
        DataGridSaldi.Columns(6).Width = 110
        DataGridSaldi.Columns(7).Width = 110
        DataGridSaldi.Columns(8).Width = 70
        DataGridSaldi.Columns(9).Width = 70
        With DataGridSaldi
            For i = 0 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightGray
            Next
        End With

        ' The grid itself was set editable, but read-only columns still keep every cell from being
        ' edited.
        For i = 0 To DataGridSaldi.Columns.Count - 1
            DataGridSaldi.Columns(i).ReadOnly = True
        Next

        ' The ID columns are hidden but stay in Elenco and the grid.
        For i = 17 To DataGridSaldi.Columns.Count - 1
            DataGridSaldi.Columns(i).Visible = False

        Next


        ' The balance columns are formatted and right-aligned; for example, 1234.5 shows as
        ' "1,234.50" with en-US separators.
        For i = 10 To 16
            DataGridSaldi.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGridSaldi.Columns(i).Width = 100
            DataGridSaldi.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

        On Error Resume Next
        ' Clears the default selection of the first row; with an empty result, the index error is
        ' skipped.
        DataGridSaldi.Rows(0).Selected = False


        ' Restores the scroll start and current row saved by Calcola_totali. If PosDgvS is past
        ' the new row count, selecting it fails and is skipped.
        If Not IsNt(PosDgvS) Then
            DataGridSaldi.FirstDisplayedScrollingRowIndex = PosStartS
            DataGridSaldi.Rows(DataGridSaldi.FirstDisplayedScrollingRowIndex).Selected = False
            DataGridSaldi.Rows(0).Selected = False
            DataGridSaldi.Rows(PosDgvS).Selected = True
        End If


    End Sub

    ''' <summary>
    ''' Computes the opening-account balance and the grid totals from the temp tables, then writes
    ''' them to paired labels and calls ContaRighe.
    ''' </summary>
    Private Sub Calcola_totali()

        On Error Resume Next

        ' The labels are zeroed first, so a failed query further down leaves zeros instead of the
        ' previous totals.
        s_euro.Text = FormatNumber(0, 2)
        s_locale.Text = FormatNumber(0, 2)
        S_EuroSel.Text = FormatNumber(0, 2)
        s_euro1.Text = FormatNumber(0, 2)
        s_locale1.Text = FormatNumber(0, 2)
        S_EuroSel1.Text = FormatNumber(0, 2)
        SaldoBilA.Text = FormatNumber(0, 2)
        SaldoBilA1.Text = FormatNumber(0, 2)
        ' Net euro movement of the opening account on the date given by
        ' StringaData(Id_DataEsercizio), read from Partitadoppia.
        sql = "select SUM (EuroDepositi-EuroPrelievi)  FROM  Partitadoppia"
        sql = sql & vbCrLf & " where idconto =" & Id_contoApertura()
        sql = sql & vbCrLf & " And DataTransazione  =" & StringaData(Id_DataEsercizio)
        ' s stays 0 when there are no rows, because SUM over nothing returns NULL and the DBNull
        ' test skips it.
        Dim s As Double = 0

        With rrcd0
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsDBNull(.Fields(0).Value) Then
                    s = .Fields(0).Value
                End If
            End If
            .Close()
        End With


        ' Shown with four decimals; for example, 12.5 appears as 12.5000.
        SaldoBilA.Text = FormatNumber(s, 4)
        SaldoBilA1.Text = FormatNumber(s, 4)
        If DataGrid1.Visible = True Then

            If IsNt(DataGrid1.Rows.Count) Then
                Exit Sub
            End If
            On Error Resume Next
            PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
            ' Setting 0 first means that if there is no current row, the failing read is skipped
            ' and the position stays 0.
            PosDgv1 = 0
            PosDgv1 = DataGrid1.CurrentRow.Index
            DataGrid1.Rows(0).Selected = True

            Saldo_euro = 0
            Saldo_Sel = 0
            Saldo_locale = 0


            DataGrid1.Rows(0).Selected = True

            On Error Resume Next

            C_rig = 0

            sql = "select SUM (euroDepositi-EuroPrelievi) As Saldo from    TempAperture" & NomePc


            With rrcd0
                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If Not .EOF Then
                    If Not IsDBNull(.Fields(0).Value) Then
                        Saldo_euro = .Fields(0).Value

                    End If
                End If
                .Close()
            End With


            ' Both 1 and -1 count as selected, covering either integer form of a true check value.
            sql = "select SUM (euroDepositi-EuroPrelievi) As Saldo from     TempAperture" & NomePc & " WHERE Seleziona = 1 or  Seleziona = -1"


            With rrcd0
                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If Not .EOF Then
                    If Not IsDBNull(.Fields(0).Value) Then
                        Saldo_Sel = .Fields(0).Value
                    End If
                End If
                .Close()
            End With

            ' The local-currency total is computed only for the movements grid.
            sql = "select SUM (ImportoDepositi-ImportoPrelievi) As Saldo from    TempAperture" & NomePc


            With rrcd0
                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If Not .EOF Then
                    If Not IsDBNull(.Fields(0).Value) Then
                        Saldo_locale = .Fields(0).Value
                    End If
                End If
                .Close()
            End With
        Else


            If DataGridSaldi.Visible = True Then

                If IsNt(DataGridSaldi.Rows.Count) Then
                    Exit Sub
                End If
                On Error Resume Next
                ' Saved here so that the next RidimensionaSaldi can scroll back and reselect this
                ' row.
                PosStartS = DataGridSaldi.FirstDisplayedScrollingRowIndex
                PosDgvS = 0
                PosDgvS = DataGridSaldi.CurrentRow.Index


                Saldo_Sel = 0
                Saldo_euro = 0
                Saldo_locale = 0

                DataGridSaldi.Rows(0).Selected = True

                On Error Resume Next

                C_rig = 0

                ' In this branch, Saldo_locale stays 0 and both sums use the Saldo column.
                sql = "select SUM (Saldo) As Saldo from    TempSaldiAperture" & NomePc


                With rrcd0
                    .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If Not .EOF Then
                        If Not IsDBNull(.Fields(0).Value) Then
                            Saldo_euro = .Fields(0).Value
                        End If
                    End If
                    .Close()
                End With

                sql = "select SUM (Saldo) As Saldo from    TempSaldiAperture" & NomePc & " WHERE Seleziona = 1 or  Seleziona = -1"


                With rrcd0
                    .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If Not .EOF Then
                        If Not IsDBNull(.Fields(0).Value) Then
                            Saldo_Sel = .Fields(0).Value
                        End If
                    End If
                    .Close()
                End With

            End If

        End If
        ' If neither grid is visible, the Saldo_ fields are not reset and keep the values from an
        ' earlier call.
        s_euro.Text = FormatNumber(Saldo_euro, 2)
        s_locale.Text = FormatNumber(Saldo_locale, 2)
        S_EuroSel.Text = FormatNumber(Saldo_Sel, 2)
        s_euro1.Text = FormatNumber(Saldo_euro, 2)
        s_locale1.Text = FormatNumber(Saldo_locale, 2)
        S_EuroSel1.Text = FormatNumber(Saldo_Sel, 2)
        ContaRighe()
    End Sub

End Class
