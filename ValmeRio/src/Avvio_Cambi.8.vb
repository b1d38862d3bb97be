' Lists, in DataGridMiss, the invoice months of each project whose invoice currency differs from
' the project's report currency and has no exchange rate in CambiUn covering the invoice date.
' Check2 picks which missing-rate list to load from the state of several checkboxes. The query
' text, connection and command live in fields shared across the class, so RidimensionaMissUN fills
' them, runs the query and closes them in that order. Other buttons open related rate forms and
' hide this one, or import rates from an Excel workbook.
Imports System.Data.SqlClient
Partial Class Avvio_Cambi

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One result row per project, invoice year-month and currency pair, with columns in this
    ''' order: project, date text, Report, Curr, IdValuta, IdValutaReport. The column indexes used
    ''' below depend on that order.
    ''' </summary>
    Private Sub RidimensionaMissUN()

        ' Until MyError is set up below, any error while building the query or opening the
        ' connection is skipped without a message.
        On Error Resume Next

        sql = " SELECT"

        sql = sql + vbCrLf + " TitoloBreve"
        ' Month() is not zero-padded, so March 2024 gives '2024-3'. A text sort would put
        ' '2024-10' before '2024-2', so ORDER BY uses the month as yyyymm instead.
        sql = sql + vbCrLf + " ,CONVERT(nchar(4), DataFattura  , 112)+'-'+CONVERT(nchar(2), Month(DataFattura)  , 112)"
        sql = sql + vbCrLf + " , V2.Descrizione AS Report"
        sql = sql + vbCrLf + " , V.Descrizione AS Curr"
        sql = sql + vbCrLf + " , IdValuta"
        sql = sql + vbCrLf + " , PR.IdValutaReport"
        sql = sql + vbCrLf + " FROM PartitaDoppia P"
        sql = sql + vbCrLf + " INNER Join PROGETTI PR on P.IdProgetto = PR.ID"
        sql = sql + vbCrLf + " INNER JOIN Valute V On V.id = P.IdValuta"
        sql = sql + vbCrLf + " INNER JOIN Valute V2 On V2.id = PR.IdValutaReport"
        sql = sql + vbCrLf + "  where "
        sql = sql + vbCrLf + "  NOT EXISTS"
        sql = sql + vbCrLf + "  (SELECT Tasso FROM CambiUn AS Cambi"
        ' The invoice currency's Valute.Descrizione text must equal CambiUn.IsoValuta for a rate
        ' to be found.
        sql = sql + vbCrLf + "  WHERE  IsoValuta = (SELECT Descrizione from Valute V3 where id =P.idValuta)"
        ' Both bounds are inclusive, so a rate period that starts or ends on the invoice date
        ' still covers it.
        sql = sql + vbCrLf + "  AND Inizio <= P.DataFattura AND Fine >= P.DataFattura)"
        sql = sql + vbCrLf + "  AND NOT P.IdValuta = PR.IdValutaReport"
        sql = sql + vbCrLf + "  AND Not P.IdProgettoRendiconto = 10000001"
        sql = sql + vbCrLf + "  GROUP BY "
        sql = sql + vbCrLf + " TitoloBreve"
        sql = sql + vbCrLf + " ,CONVERT(nchar(4), DataFattura  , 112)+'-'+CONVERT(nchar(2), Month(DataFattura)  , 112)"
        sql = sql + vbCrLf + " , V2.Descrizione "
        sql = sql + vbCrLf + " , V.Descrizione"
        sql = sql + vbCrLf + " , IdValuta"
        sql = sql + vbCrLf + " , PR.IdValutaReport"
        sql = sql + vbCrLf + " ORDER BY "
        sql = sql + vbCrLf + "  TitoloBreve"
        ' MIN is required because DataFattura is not grouped. Every date in a group shares its
        ' year-month, so 2024-03-05 and 2024-03-28 both sort as 202403.
        sql = sql + vbCrLf + " ,CONVERT(nchar(6), MIN(DataFattura), 112)"
        sql = sql + vbCrLf + " , V2.Descrizione "
        sql = sql + vbCrLf + " , V.Descrizione"

        Apri_Cs()

        Dim MyTable As New DataTable

        Command = cs.CreateCommand

        ' From here a failure shows its message, saves the SQL through SalvaInTxtComando, and
        ' resumes at the next statement. The grid is then still bound, to an empty table.
        On Error GoTo MyError

        Command.CommandText = sql

        ' Keeps the query text in a field shared with other members of the class.
        StringaExportDataGrid2 = Command.CommandText

        MyTable.Clear()
        MyTable.Load(Command.ExecuteReader)


        Command.Dispose()
        DataGridMiss.InitializeLifetimeService()     ' BINDING DATA TO DATAGRID
        Dim BindingSource As BindingSource = New BindingSource(MyTable, Nothing)
        DataGridMiss.ReadOnly = False
        DataGridMiss.DataSource = BindingSource
        If DataGridMiss.DataSource IsNot Nothing Then
            For Each c As DataGridViewColumn In DataGridMiss.Columns
                ' Each header is wrapped in an auto-filter header cell that keeps the original
                ' cell.
                c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)
                c.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2F, System.Drawing.GraphicsUnit.Pixel)
            Next
        End If
        DataGridMiss.AutoResizeColumns()
        DataGridMiss.AutoResizeRows()

        ' The rows are already copied into MyTable, so the grid no longer needs the connection.
        Cs_close(cs, Command)

        DataGridMiss.ReadOnly = True


        ' Column setup that hits a missing index is skipped silently.
        On Error Resume Next

        ' Column 1 has no SQL alias and needs a header here. Column 2 keeps its alias "Report".
        DataGridMiss.Columns(0).HeaderText = "Project"
        DataGridMiss.Columns(1).HeaderText = "Date"
        DataGridMiss.Columns(3).HeaderText = "Curr"

        DataGridMiss.Columns(0).Width = 150
        DataGridMiss.Columns(1).Width = 70
        DataGridMiss.Columns(2).Width = 50
        DataGridMiss.Columns(3).Width = 50

        ' IdValuta and IdValutaReport stay in the table but are hidden.
        For i = 4 To DataGridMiss.Columns.Count - 1
            DataGridMiss.Columns(i).Visible = False
        Next i

        For i = 1 To 1
            DataGridMiss.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        Next i


        On Error Resume Next

        DataGridMiss.Rows(0).Selected = False

        ' When a saved row exists, the grid scrolls to PosStart1 and only row PosDgv1 is left
        ' selected. An index past the last row is ignored through Resume Next.
        If Not IsNt(PosDgv1) Then

            DataGridMiss.FirstDisplayedScrollingRowIndex = CInt(PosStart1)
            DataGridMiss.Rows(DataGridMiss.FirstDisplayedScrollingRowIndex).Selected = False
            DataGridMiss.Rows(0).Selected = False
            DataGridMiss.Rows(CInt(PosDgv1)).Selected = True

        End If
        Exit Sub

MyError:

        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next

    End Sub

    ''' <summary>
    ''' Checking 7 or 8 loads the fixed-rate list and ends the method. Otherwise each of 11, 10 and
    ''' 9 that is checked runs its load in turn, so with 11 and 10 both checked RidimensionaMiss
    ''' runs twice.
    ''' </summary>
    Private Sub Check2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check2.Click


        If CheckBox7.CheckState = 1 Or CheckBox8.CheckState = 1 Then
            RidimensionaMissFissi()
            Exit Sub
        End If

        If CheckBox11.CheckState = 1 Then
            Check2.CheckState = 1
            RidimensionaMiss()
        End If

        If CheckBox10.CheckState = 1 Then
            Check2.CheckState = 1
            RidimensionaMiss()
        End If


        If CheckBox9.CheckState = 1 Then
            Check2.CheckState = 1
            RidimensionaMissUN()
        End If

    End Sub
    ''' <summary>
    ''' Opens the named form through LoadForm and only hides this form, so it can be shown again.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim Frmname As String = "CambiApplicaEsercizioAperto"
        LoadForm(Frmname, True)
        Me.Hide()
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim Frmname As String = "Cambi_ApplicaInforEuroFree"
        LoadForm(Frmname, True)
        Me.Hide()
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim Frmname As String = "Cambi_ApplicaUICFree"
        LoadForm(Frmname, True)
        Me.Hide()
    End Sub
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' The fixed rates of the projects come from an Excel sheet into the Cambifissi table.
        If AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        OpenFileDialog1.Filter = "Excel files | *.xlsx"
        If OpenFileDialog1.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If
        ' The AppStarting cursor signals the import while it runs.
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        ImportaCambiAValuta(OpenFileDialog1.FileName)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
End Class
