' Imports a per-workstation staging table of contacts, TMP_Contatti suffixed with NomePc, into
' Contatti. On load, CaricaValori resolves lookup ids in the staging rows and Ridimensiona shows
' them beside the resolved values. Command1_Click adds missing cities, merges contacts through
' MoveToNew, then writes each eligible staging row into Contatti and deletes it once written, so
' the grid ends up showing only the rows that were left behind. On close, any rows still in the
' grid are exported to an Excel sheet. The methods share the form-level sql string and the
' recordsets rrcd0 and rrcd1, so each one reopens them only after the previous user has closed
' them.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Excel = Microsoft.Office.Interop.Excel

Public Class ImportContatti
    ''' <summary>
    ''' Replaced by a new command on every Ridimensiona call, so the instance created here is never
    ''' the one that runs a query.
    ''' </summary>
    Dim Command As New SqlClient.SqlCommand

    ''' <summary>
    ''' Holds the SELECT text last used to fill DataGrid1, assigned just before the reader is
    ''' loaded.
    ''' </summary>
    Dim StringaExportDataGrid1 As String
    ''' <summary>
    ''' First visible row index, saved before a reload so that Ridimensiona can scroll back to it.
    ''' </summary>
    Dim PosStartSC As Double
    ''' <summary>
    ''' Index of the row that was current, re-selected by Ridimensiona after a reload; both
    ''' positions stay 0 until the Chiuso column is clicked.
    ''' </summary>
    Dim PosDgvSc As Double
    ''' <summary>
    ''' Fills derived columns in the staging table with UPDATE statements whose order matters,
    ''' because later updates overwrite or keep the defaults set by earlier ones: IdStaff and Chiuso
    ''' are set to 0 first, then replaced only where a match is found.
    ''' </summary>
    Private Sub CaricaValori()
        On Error GoTo L0
        sql = "UPDATE TMP_Contatti" & NomePc & " SET "
        sql = sql & vbCrLf & "  IdStaff = 0"
        cn.Execute(sql)

        sql = "UPDATE TMP_Contatti" & NomePc & " SET "
        sql = sql & vbCrLf & "  Chiuso = 0"
        cn.Execute(sql)

        sql = "UPDATE TMP_Contatti" & NomePc & " SET "
        ' Any non-empty ChiusoA makes Chiuso 1; NULL or an empty string leave the 0 set just
        ' above.
        sql = sql & vbCrLf & "  Chiuso = 1 where ChiusoA > ''"
        cn.Execute(sql)

        sql = "UPDATE TMP_Contatti" & NomePc & " SET "
        ' MAX picks one state when several share a national id; with no match IdStato stays NULL,
        ' and such rows are skipped by the import, which reads only IdStato > 0.
        sql = sql & vbCrLf & "  IdStato = (Select max(Idstato) from stati where IdNazionaleStato = TMP_Contatti" & NomePc & ".IdNazionaleStato)"
        cn.Execute(sql)

        sql = "UPDATE TMP_Contatti" & NomePc & " SET "
        ' LIKE lets wildcards in Sede match several cities, with MIN taking the lowest id; with no
        ' match IdSede becomes NULL and the next statement sets it to 1.
        sql = sql & vbCrLf & "  IdSede = (Select Min(IdSede) from Elencosedi where Città LIKE TMP_Contatti" & NomePc & ".Sede)"
        cn.Execute(sql)

        sql = "UPDATE TMP_Contatti" & NomePc & " SET IdSede = 1 where IdSede is null"
        cn.Execute(sql)

        ' Every staging row gets payment id 1, whatever the source data holds.
        sql = "UPDATE TMP_Contatti" & NomePc & " SET   idpagamento = 1"
        cn.Execute(sql)

        sql = sql & vbCrLf & ", IdStaff  int  NULL"
        sql = sql & vbCrLf & ", idDonatore  int  NULL"
        sql = sql & vbCrLf & ", IdStaffMoveTo  int  NULL"
        sql = sql & vbCrLf & ", IdDonatoreMoveTo  int  NULL"

        sql = "UPDATE TMP_Contatti" & NomePc & " SET "
        ' The WHERE repeats the subquery so unmatched badges keep IdStaff 0 instead of NULL; the
        ' import loop then looks up IdContatto 0 for them, finds nothing and creates a new
        ' contact.
        sql = sql & vbCrLf & " IdStaff = (Select Min(idContatto) from Contatti where Badge = TMP_Contatti" & NomePc & ".badge)"
        sql = sql & vbCrLf & " WHERE NOT (Select Min(idContatto) from Contatti where Badge = TMP_Contatti" & NomePc & ".badge) is null"
        cn.Execute(sql)

        sql = "UPDATE TMP_Contatti" & NomePc & " SET "
        ' Unmatched BadgeMoveTo leaves IdStaffMoveTo unchanged, and MoveToNew only handles rows
        ' where it is above 0.
        sql = sql & vbCrLf & " IdStaffMoveTo = (Select Min(idContatto) from Contatti where Badge = TMP_Contatti" & NomePc & ".BadgeMoveTo)"
        sql = sql & vbCrLf & " WHERE NOT (Select Min(idContatto) from Contatti where Badge = TMP_Contatti" & NomePc & ".BadgeMoveTo) is null"
        cn.Execute(sql)


        sql = "UPDATE TMP_Contatti" & NomePc & " SET "
        ' The subquery has no aggregate, so the statement needs at most one tipoanagrafica row per
        ' TipoAnagrafe; otherwise it raises an error and the handler below takes over.
        sql = sql & vbCrLf & " IdTipoAnagrafica = (Select IdTipoAnagrafica from tipoanagrafica where TipoAnagrafe = TMP_Contatti" & NomePc & ".TipoAnagrafe)"
        sql = sql & vbCrLf & " WHERE NOT (Select IdTipoAnagrafica from tipoanagrafica where TipoAnagrafe = TMP_Contatti" & NomePc & ".TipoAnagrafe) is null"
        cn.Execute(sql)
        Exit Sub
' Shows the error, logs the failing SQL, and Resume Next continues with the following UPDATE, so
' one failure does not stop the remaining lookups.
L0:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub
    ''' <summary>
    ''' A click on the Chiuso column, on a row whose idContatto cell is not empty, saves the scroll
    ''' position and current row and then reloads the grid; clicks on other columns do nothing.
    ''' </summary>
    Private Sub DataGrid1_CellMouseClick(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGrid1.CellMouseClick
        On Error Resume Next
        If IsNt(DataGrid1.Rows.Count) Then
            Exit Sub
        End If

        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idContatto").Value) Then
            Dim sNomeColonna = DataGrid1.Columns(e.ColumnIndex).Name

            Select Case sNomeColonna
                Case "Chiuso"
                    Dim vChiuso As Integer
                    vChiuso = CaricaValoriControlli.ControllaCheckCell(DataGrid1, e.ColumnIndex)
                    ' Captured before Ridimensiona rebinds the grid, since rebinding resets
                    ' scrolling and selection.
                    PosStartSC = DataGrid1.FirstDisplayedScrollingRowIndex
                    PosDgvSc = DataGrid1.CurrentRow.Index
                    On Error Resume Next
                    Ridimensiona()
                    On Error Resume Next
                Case Else
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds DataGrid1 from the staging table, then replaces header texts from PSlip_Lables,
    ''' fixes the first three column widths and restores the saved scroll position.
    ''' </summary>
    Private Sub Ridimensiona()

        On Error Resume Next
        '------------------------------------------ Inserimento dati nel datagrid -------------------------------------------------------------------------------------------------------------------------------------------------------------------
        sql = ""
        sql = "SELECT "
        sql = sql & vbCrLf & " TMP_Contatti" & NomePc & ".DescStato "
        sql = sql & vbCrLf & ", TMP_Contatti" & NomePc & ".IdNazionaleStato "
        sql = sql & vbCrLf & " , TMP_Contatti" & NomePc & ".BadgeMoveTo"
        sql = sql & vbCrLf & " , TMP_Contatti" & NomePc & ".TipoAnagrafe"
        sql = sql & vbCrLf & " , TMP_Contatti" & NomePc & ".Sede"
        sql = sql & vbCrLf & " , TMP_Contatti" & NomePc & ".Badge"
        sql = sql & vbCrLf & " , TMP_Contatti" & NomePc & ".ChiusoA"
        sql = sql & vbCrLf & " , TMP_Contatti" & NomePc & ".NomeSocietà"
        sql = sql & vbCrLf & " , TMP_Contatti" & NomePc & ".Indirizzo"
        sql = sql & vbCrLf & " , TMP_Contatti" & NomePc & ".CAP"
        sql = sql & vbCrLf & " , TMP_Contatti" & NomePc & ".Città"
        sql = sql & vbCrLf & " , TMP_Contatti" & NomePc & ".StatoOProvincia"
        sql = sql & vbCrLf & " , TMP_Contatti" & NomePc & ".TelefonoUfficio"
        sql = sql & vbCrLf & " , TMP_Contatti" & NomePc & ".IndirizzoPostaElettronica"
        sql = sql & vbCrLf & " , TMP_Contatti" & NomePc & ".Codicefiscale"
        sql = sql & vbCrLf & " , TMP_Contatti" & NomePc & ".ID_Card"
        sql = sql & vbCrLf & " , TMP_Contatti" & NomePc & ".Sesso"
        sql = sql & vbCrLf & " , TMP_Contatti" & NomePc & ".Natoa"
        sql = sql & vbCrLf & " , TMP_Contatti" & NomePc & ".ProvinciaNascita"
        sql = sql & vbCrLf & " , TMP_Contatti" & NomePc & ".Il"
        sql = sql & vbCrLf & " , TMP_Contatti" & NomePc & ".Banca"
        sql = sql & vbCrLf & " , TMP_Contatti" & NomePc & ".Intestatario"
        sql = sql & vbCrLf & " , TMP_Contatti" & NomePc & ".CCORRENTE"
        sql = sql & vbCrLf & " , TMP_Contatti" & NomePc & ".Iban"
        sql = sql & vbCrLf & " , TMP_Contatti" & NomePc & ".Bic"
        sql = sql & vbCrLf & " , TMP_Contatti" & NomePc & ".IdTipoAnagrafica"
        sql = sql & vbCrLf & " , TMP_Contatti" & NomePc & ".IdSede"
        sql = sql & vbCrLf & " , TMP_Contatti" & NomePc & ".idpagamento"
        sql = sql & vbCrLf & " , TMP_Contatti" & NomePc & ".idStaff"
        ' Check1 to Check4 come from the joined tables, so a NULL here shows that the matching id
        ' was not resolved by CaricaValori.
        sql = sql & vbCrLf & " , TMP_Contatti" & NomePc & ".Chiuso AS Check1"
        sql = sql & vbCrLf & " , E.Città as Check2"
        sql = sql & vbCrLf & " , C.Badge as Check3"
        sql = sql & vbCrLf & " , stati.DescStato     as Check4"

        sql = sql & vbCrLf & " FROM TMP_Contatti" & NomePc
        ' LEFT joins keep staging rows whose ids did not resolve, so those rows still appear with
        ' empty Check columns.
        sql = sql & vbCrLf & "LEFT JOIN  stati ON TMP_Contatti" & NomePc & ".IdStato = stati.IdStato "
        sql = sql & vbCrLf & "LEFT OUTER JOIN  contatti AS C ON TMP_Contatti" & NomePc & ".IdStaff = C.IdContatto"
        sql = sql & vbCrLf & "LEFT OUTER JOIN  Elencosedi E ON TMP_Contatti" & NomePc & ".Idsede = E.Idsede  "


        sql = sql & vbCrLf & " order by "
        sql = sql & vbCrLf & " TMP_Contatti" & NomePc & ".DescStato"
        sql = sql & vbCrLf & ", TMP_Contatti" & NomePc & ".NomeSocietà"

        ' Errors in the query and binding go to L0; the label step further down turns Resume Next
        ' back on.
        On Error GoTo L0
        Apri_CsIni()
        Dim dtr As New DataTable
        Command = cs.CreateCommand
        Command.CommandText = sql
        SalvaInTxtComando(sql)


        StringaExportDataGrid1 = Command.CommandText
        dtr.Clear()
        dtr.Load(Command.ExecuteReader)
        Command.Dispose()
        DataGrid1.InitializeLifetimeService()
        ' A null DataMember binds the whole DataTable through the BindingSource.
        Dim bsFilm As New BindingSource(dtr, Nothing)
        ' The grid is made writable only while it is being bound and styled, then set back to
        ' read-only below.
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = bsFilm

        If Not DataGrid1.DataSource Is Nothing Then

            'Attach a custom header cell that includes a DataGridViewAutoFilterColumnHeaderCell
            For Each column As DataGridViewColumn In DataGrid1.Columns


                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next column
        End If
        DataGrid1.AutoResizeColumns()
        DataGrid1.RowTemplate.Height = 19
        Cs_close(cs, Command)
        DataGrid1.Refresh()
        DataGrid1.ReadOnly = True
        ' Label loading runs under Resume Next, so a missing label row or column leaves the
        ' default headers in place.
        On Error Resume Next
        sql = "Select "
        sql = sql & vbCrLf & "label25"
        sql = sql & vbCrLf & ",'ISO'"
        ' The query returns label25, the literal 'ISO', then Label2 to Label23 with NULL turned
        ' into '', which is 24 columns in all.
        For i = 2 To 23
            sql = sql & vbCrLf & ", CASE WHEN label" & i & " IS NULL THEN '' ELSE Label" & i & " END AS LABEL" & i & ""
        Next

        sql = sql & vbCrLf & "From PSlip_Lables"
        sql = sql & vbCrLf & "WHERE"
        sql = sql & vbCrLf & "TableName ='Contatti'"
        sql = sql & vbCrLf & "AND"
        ' Single quotes in the language id are doubled so the value stays inside the SQL literal.
        sql = sql & vbCrLf & "Language  ='" & Replace(Id_LinguaClient, "'", "''") & "'"


        With rrcd1

            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If Not .EOF Then

                ' Only the first 14 fields are applied: header 0 gets label25, header 1 gets
                ' 'ISO', and headers 2 to 13 get Label2 to Label13.
                For i = 0 To 13
                    DataGrid1.Columns(i).HeaderText = rrcd1.Fields(i).Value
                Next
            End If

            .Close()

        End With
        ' Columns 0 to 2 are DescStato, IdNazionaleStato and BadgeMoveTo, following the SELECT
        ' order.
        DataGrid1.Columns(0).Width = 150
        DataGrid1.Columns(1).Width = 50
        DataGrid1.Columns(2).Width = 50
        On Error Resume Next
        DataGrid1.Rows(0).Selected = False
        ' Restores the scroll offset and selection saved by the cell click; before any click both
        ' values are 0, which scrolls to the top.
        If Not IsNt(PosDgvSc) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStartSC
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgvSc).Selected = True
        End If

        Exit Sub

' Errors are shown and logged. The grid keeps whatever was bound before the failure.
L0:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
    End Sub

    ''' <summary>
    ''' When the grid still has rows, it copies them through the clipboard into the ExpForm sheet,
    ''' sizes the cells, removes the first pasted column and saves the workbook under the
    ''' ErrorContatti_ prefix; it then returns to the previous form in every case.
    ''' </summary>
    Private Sub ImportContatti_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        If Not DataGrid1.RowCount = 0 Then

            GetExcel(NomeFolderTemp & "\ExpForm.xlsx")

            MyXl.Application.Visible = True
            FocusSheet("ExpForm")
            DataGrid1.SelectAll()

            Clipboard.SetDataObject(DataGrid1.GetClipboardContent)

            xlSheet.Range("A1").Activate()

            xlSheet.Paste()
            xlSheet.Cells.Select()

            ' A wide fixed width is set first, and AutoFit then shrinks each column to fit its
            ' content.
            xlSheet.Cells.ColumnWidth = 100.4
            xlSheet.Cells.RowHeight = 14.4
            xlSheet.Cells.EntireColumn.AutoFit()
            xlSheet.Cells.EntireRow.AutoFit()
            xlSheet.Columns("A:A").Select()
            ' Deletes column A and shifts the remaining pasted columns left.
            MyXl.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)
            SalvaXls("ErrorContatti_")
        End If
        TreatForms.Back_Form()
    End Sub

    Private Sub ImportContatti_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        ' CaricaValori must run first so that the grid shows the resolved ids and Check columns.
        CaricaValori()
        Ridimensiona()

    End Sub

    Private Sub ImportContatti_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
        On Error Resume Next
        ' The title label spans the full form width, and the grid keeps a 40-pixel margin on the
        ' right and at the bottom.
        Label21.Width = Me.Width
        Label21.SetBounds(0, 0, Me.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)

        DataGrid1.Width = Me.Width - 40
        DataGrid1.Height = Me.Height - DataGrid1.Top - 40

    End Sub
    Private Sub Command13_Click(sender As Object, e As System.EventArgs) Handles Command13.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' After confirmation, inserts missing cities, merges contacts with MoveToNew, then updates or
    ''' creates one Contatti row per staging row that has IdStato &gt; 0. Each row that is written
    ''' is deleted from staging, and the grid is reloaded so only the remaining rows show.
    ''' </summary>
    Private Sub Command1_Click(sender As Object, e As System.EventArgs) Handles Command1.Click
        If MsgBox(S_Salvo, MsgBoxStyle.YesNo) = vbYes Then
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
            sql = sql & vbCrLf & " FROM TMP_Contatti" & NomePc

            ' A city is added only when no Comuni row has the same name and IdStato; GROUP BY
            ' folds duplicate staging rows, but one city with two CAP values still produces two
            ' inserts.
            sql = sql & vbCrLf & " WHERE NOT Exists ("
            sql = sql & vbCrLf & " Select DES_COMUNE from Comuni  "
            sql = sql & vbCrLf & " where DES_COMUNE= TMP_Contatti" & NomePc & ".Città"
            sql = sql & vbCrLf & " AND IdStato= TMP_Contatti" & NomePc & ".IdStato )"
            sql = sql & vbCrLf & " GROUP BY"
            sql = sql & vbCrLf & "  Città "
            sql = sql & vbCrLf & ", StatoOProvincia "
            sql = sql & vbCrLf & ", CAP  "
            sql = sql & vbCrLf & ", IdStato "
            ' The Comuni insert and MoveToNew run under Resume Next, so their failures do not stop
            ' the import.
            On Error Resume Next
            cn.Execute(sql)
            MoveToNew()

            On Error GoTo L0
            Dim t As Double
            Dim yincr As Double
            sql = "SELECT "
            sql = sql & vbCrLf & " * "
            sql = sql & vbCrLf & " FROM TMP_Contatti" & NomePc
            sql = sql & vbCrLf & " WHERE IdStato > 0"
            rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If Not rrcd0.EOF Then
                ' MoveLast before reading RecordCount gets the full count, and MoveFirst then
                ' restarts the loop.
                rrcd0.MoveLast()
                ' Progress step per row: with Maximum 100 and 8 rows, yincr is 12.5.
                yincr = ProgressBar1.Maximum / rrcd0.RecordCount
                t = 0
                rrcd0.MoveFirst()
                ProgressBar1.Value = t
            End If

            Do Until rrcd0.EOF

                ' IdStaff is 0 for badges that did not match, so this lookup finds no contact and
                ' a new one is added below.
                Dim idStaff As Double = rrcd0.Fields("idStaff").Value
                sql = "select * from Contatti where IdContatto =" & idStaff

                On Error GoTo L0
                rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                Dim IdTipoAnagrafica As Double = rrcd0.Fields("IdTipoAnagrafica").Value
                If rrcd1.EOF Then
                    ' Badge, idcontatto, idSedeLocale and Mnemo are set only for new contacts;
                    ' existing contacts keep their values.
                    rrcd1.AddNew()
                    Dim tb As String
                    tb = F_NewBadgeTemp(IdTipoAnagrafica, Id_SedeGlobale)
                    rrcd1.Fields("Badge").Value = tb
                    rrcd1.Fields("idcontatto").Value = Id_NuovoContatto()
                    rrcd1.Fields("idSedeLocale").Value = Id_SedeGlobale
                    rrcd1.Fields("Mnemo").Value = rrcd0.Fields("NomeSocietà").Value
                End If
                rrcd1.Fields("IdTipoAnagrafica").Value = rrcd0.Fields("IdTipoAnagrafica").Value
                rrcd1.Fields("NomeSocietà").Value = rrcd0.Fields("NomeSocietà").Value
                rrcd1.Fields("Indirizzo").Value = rrcd0.Fields("Indirizzo").Value
                rrcd1.Fields("CAP").Value = rrcd0.Fields("CAP").Value
                rrcd1.Fields("Città").Value = rrcd0.Fields("Città").Value
                rrcd1.Fields("StatoOProvincia").Value = rrcd0.Fields("StatoOProvincia").Value
                rrcd1.Fields("TelefonoUfficio").Value = rrcd0.Fields("TelefonoUfficio").Value
                rrcd1.Fields("IndirizzoPostaElettronica").Value = rrcd0.Fields("IndirizzoPostaElettronica").Value
                rrcd1.Fields("Codicefiscale").Value = rrcd0.Fields("Codicefiscale").Value
                rrcd1.Fields("ID_Card").Value = rrcd0.Fields("ID_Card").Value
                rrcd1.Fields("Sesso").Value = rrcd0.Fields("Sesso").Value
                rrcd1.Fields("Natoa").Value = rrcd0.Fields("Natoa").Value
                rrcd1.Fields("ProvinciaNascita").Value = rrcd0.Fields("ProvinciaNascita").Value
                rrcd1.Fields("Il").Value = rrcd0.Fields("Il").Value
                rrcd1.Fields("Banca").Value = rrcd0.Fields("Banca").Value
                rrcd1.Fields("Intestatario").Value = rrcd0.Fields("Intestatario").Value
                rrcd1.Fields("CCORRENTE").Value = rrcd0.Fields("CCORRENTE").Value
                rrcd1.Fields("Iban").Value = rrcd0.Fields("Iban").Value
                rrcd1.Fields("Bic").Value = rrcd0.Fields("Bic").Value
                rrcd1.Fields("IdTipoAnagrafica").Value = rrcd0.Fields("IdTipoAnagrafica").Value
                rrcd1.Fields("IdSede").Value = rrcd0.Fields("IdSede").Value
                rrcd1.Fields("idpagamento").Value = rrcd0.Fields("idpagamento").Value
                rrcd1.Fields("Chiuso").Value = rrcd0.Fields("Chiuso").Value
                rrcd1.Fields("IdStato").Value = rrcd0.Fields("IdStato").Value
                ' An empty badge only produces a message with the company name; the update still
                ' goes ahead.
                If Not rrcd1.Fields("Badge").Value > "" Then
                    MsgBox(rrcd1.Fields("Nomesocietà").Value)
                End If

                rrcd1.Update()
                ' A failed Update leaves the contact pending: it is dropped and the staging row kept.
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate() : rrcd1.Close() : rrcd0.MoveNext() : Continue Do
                rrcd1.Close()

                ' A written row is removed from staging, so the rows left for the final
                ' Ridimensiona and the Excel export are the ones not imported.
                rrcd0.Delete(ADODB.AffectEnum.adAffectCurrent)
                ' Wraps the bar back to 0 before the value could exceed Maximum; with Maximum 100
                ' and 3 rows the steps are 33.33, 66.67 and 100.
                If t + yincr > ProgressBar1.Maximum Then
                    t = 0
                End If
                t = t + yincr
                ProgressBar1.Value = t

                rrcd0.MoveNext()
            Loop
            rrcd0.Close()

            Ridimensiona()
        End If
        Exit Sub
' The failing statement is skipped and Resume Next carries on from the next line, so the loop
' continues.
L0:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next

    End Sub
    ''' <summary>
    ''' Merges each staged contact into the contact named by BadgeMoveTo and records each pair in
    ''' ContattiRaggruppa as idCancella (source) and IdNuovo (target). The pair table is cleaned
    ''' before and after the merge, and the merged-away contacts and their staging rows are then
    ''' deleted.
    ''' </summary>
    Private Sub MoveToNew()

        On Error GoTo L0
        ' Drops older pairs whose source is one of the contacts staged now, so the pairs written
        ' below replace them.
        sql = "Delete FROM ContattiRaggruppa where exists  (Select IdStaff  FROM TMP_Contatti" & NomePc & " where IdStaff = ContattiRaggruppa.idCancella) "
        cn.Execute(sql)
        cn.Execute("delete from ContattiRaggruppa where idcancella =0")
        cn.Execute("delete from ContattiRaggruppa where IdNuovo =0")
        ' Self-pairs and zero ids are removed because they would make a contact point to itself or
        ' to no contact.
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
        ' Pairs whose target contact no longer exists are discarded.
        sql = sql & vbCrLf & " where not EXISTS(Select IdContatto from Contatti where idContatto = contattiRaggruppa.IdNuovo)"
        cn.Execute(sql)
        sql = " DELETE "
        sql = sql & vbCrLf & " from contattiRaggruppa"
        ' Drops a pair whose source is another pair's target: with A to B and B to C, the B to C
        ' pair goes, so B is kept as a merge target.
        sql = sql & vbCrLf & " where  EXISTS(Select IdNuovo from contattiRaggruppa V where IdNuovo = contattiRaggruppa.idCancella)"
        cn.Execute(sql)
        cn.Execute("delete from ContattiRaggruppa where idcancella =0")
        cn.Execute("delete from ContattiRaggruppa where IdNuovo =0")

        With rrcd0

            sql = "Select"
            sql = sql & vbCrLf & "Badge, NomeSocietà"
            sql = sql & vbCrLf & ", IdStaff"
            sql = sql & vbCrLf & ", BadgeMoveTo"
            sql = sql & vbCrLf & ", IdStaffMoveTo"

            sql = sql & vbCrLf & " FROM TMP_Contatti" & NomePc
            ' Only rows where both badges resolved to contacts take part in the merge.
            sql = sql & vbCrLf & "where  IdStaffMoveTo > 0 and IdStaff > 0"
            sql = sql & vbCrLf & "GROUP BY"
            sql = sql & vbCrLf & "Badge, NomeSocietà"
            sql = sql & vbCrLf & ", IdStaff"
            sql = sql & vbCrLf & ", BadgeMoveTo"
            sql = sql & vbCrLf & ", IdStaffMoveTo"

            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ProgressBar1.Visible = True
            Label1.Visible = True
            Label1.Text = "Move names !!!"
            Label1.Refresh()

            Dim yincr As Double
            Dim t As Double
            If Not .EOF Then
                rrcd0.MoveLast()
                yincr = ProgressBar1.Maximum / .RecordCount
                t = 0
                .MoveFirst()
                ProgressBar1.Value = t
            End If
            Do Until .EOF

                Label1.Text = "Move name " & .Fields("NomeSocietà").Value
                Label1.Refresh()
                Dim IdStaffMoveTo As Double = .Fields("IdStaffMoveTo").Value
                Dim IdStaffMoveFrom As Double = .Fields("IdStaff").Value
                Dim BadgeFrom As String = .Fields("BadgeMoveTo").Value

                Dim BadgeTo As String = .Fields("Badge").Value

                Dim idcontoRiferimento As Double
                Dim idpiavecchio As Double

                idcontoRiferimento = IdContoRiLeggi(IdStaffMoveTo)
                idpiavecchio = Conto_Collegato(idcontoRiferimento)

                ' A row that fails these checks is neither merged nor recorded, and it stays in
                ' the staging table.
                If Not IsNt(idpiavecchio) And Not IsNt(idcontoRiferimento) And Not IsNt(IdStaffMoveTo) And Not IsNt(IdStaffMoveFrom) Then

                    Call RaggruppaNomiContatti(IdStaffMoveTo, IdStaffMoveFrom, BadgeFrom, BadgeTo, idcontoRiferimento, idpiavecchio)

                    sql = "INSERT INTO ContattiRaggruppa ("
                    sql = sql & vbCrLf & " idCancella,"
                    sql = sql & vbCrLf & " IdNuovo "

                    sql = sql & vbCrLf & ") "
                    sql = sql & vbCrLf & "VALUES("
                    sql = sql & vbCrLf & IdStaffMoveFrom & ","
                    sql = sql & vbCrLf & IdStaffMoveTo
                    sql = sql & vbCrLf & ")"
                    cn.Execute(sql)

                    ' Removes the merged row from staging through the open recordset.
                    .Delete(ADODB.AffectEnum.adAffectCurrent)

                End If
                If t + yincr > ProgressBar1.Maximum Then
                    t = 0
                End If
                t = t + yincr
                ProgressBar1.Value = t
                .MoveNext()
            Loop
            .Close()

        End With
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
        ' Merged-away contacts are deleted only when Partitadoppia refers to them neither by id
        ' nor by badge; contacts still referenced are kept.
        sql = "Delete from Contatti where Exists (Select IdCancella FROM   ContattiRaggruppa Where IdCancella = Contatti.idContatto)"
        sql = sql & vbCrLf & " AND Not Exists (Select IdContatto from Partitadoppia where IdContatto = contatti.idcontatto)"
        sql = sql & vbCrLf & " AND Not Exists (Select Badge from Partitadoppia where Badge = contatti.Badge)"
        cn.Execute(sql)
        ' Staging rows whose IdStaff was merged away are removed so the import loop does not write
        ' them back into Contatti.
        sql = "Delete from TMP_Contatti" & NomePc & " Where exists (select idCancella from ContattiRaggruppa where idCancella = TMP_Contatti" & NomePc & ".idStaff) "
        cn.Execute(sql)
        Exit Sub
' Failures are not shown or logged here; Resume Next skips the failing statement and continues.
L0:
        Resume Next
    End Sub

End Class
