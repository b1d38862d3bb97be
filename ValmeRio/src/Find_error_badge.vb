' Lists double-entry transactions whose badge does not fit the ContiBadge account list, and lets
' the user open one for correction, delete it with Ctrl+D, or export the grid to Excel. Load trims
' ContiBadge and reads two account ids. Each activation, and each Check1 click, rebuilds the grid
' through Estrai and then Ridimensiona. The edit button and a double click share one path: the
' selected transaction number and site go into the shared N_transizione and Sede_Passaggio, the
' stored dates are checked with ControllaDate on rrcd0, and then the work is handed on and this
' form is hidden.
Option Strict Off
Option Explicit On
Imports ADODB

Friend Class Find_error_badge
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Replaced in Estrai by a command created from cs, so the instance built here is not the one
	''' that runs the query.
	''' </summary>
	Dim Command As SqlClient.SqlCommand = New SqlClient.SqlCommand

	''' <summary>
	''' Holds the SQL text of the most recent extraction.
	''' </summary>
	Dim StringaExportDataGrid1 As String
	''' <summary>
	''' Index of the first visible row, saved by the click and key handlers before they act.
	''' </summary>
	Dim PosStart1 As Double

	''' <summary>
	''' Index of the current row, saved alongside PosStart1.
	''' </summary>
	Dim PosDgv1 As Double

	''' <summary>
	''' Shared loop counter used by Ridimensiona.
	''' </summary>
	Dim i As Integer
    ''' <summary>
    ''' Filled in Load from the first two rows of TabellaContiUtiliTransfersHq with id below 3, from
    ''' their idconto1 column.
    ''' </summary>
    Dim mastro1 As Double
    Dim Mastro2 As Double

    Private WithEvents ShowAllLabel As ToolStripStatusLabel = New ToolStripStatusLabel("Show &All")

    ''' <summary>
    ''' Check1 chooses which query Estrai builds. The layout step runs under Resume Next, so a
    ''' column missing from the new result does not raise.
    ''' </summary>
    Private Sub Check1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1.Click
        Estrai()
        On Error Resume Next
        Ridimensiona()
    End Sub

    ''' <summary>
    ''' Opens the selected transaction in the M_Partitadoppia_errori form, unless ControllaDate
    ''' rejects its stored dates.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        On Error Resume Next
        ' The guard on the row count stops the handler before any cell is read.
        If IsNt(DataGrid1.Rows.Count) Then

            Exit Sub
        End If
        On Error Resume Next
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex ' riprendo la riga che stavo guardando
        PosDgv1 = DataGrid1.CurrentRow.Index

        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value) Then


            N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
            Sede_Passaggio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value

            ' With numerotransazione 125 and idsede 3 the text becomes "select * from
            ' partitadoppia  where numerotransazione = 125 and  idsede = 3".
            tblinput1 = "select * from partitadoppia "
            tblinput1 = tblinput1 & " where numerotransazione = " & N_transizione
            tblinput1 = tblinput1 & " and  idsede = " & Sede_Passaggio

            rrcd0.Open(tblinput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)

            ' Only the first matching row's dates are checked. When no row matches, the date check
            ' is skipped and the edit form still opens.
            If Not rrcd0.EOF Then
                Dim Data1 As Date = rrcd0.Fields("dataTransazione").Value
                Dim DataR As Date = rrcd0.Fields("DataReport").Value
                Dim Progetto As Double = rrcd0.Fields("idprogettorendiconto").Value

                ' On rejection both shared ids are reset to 0 before leaving, so they do not keep
                ' the refused selection.
                If Not ControllaDate(Data1, DataR, Progetto, Sede_Passaggio) Then
                    N_transizione = 0
                    Sede_Passaggio = 0
                    MsgBox(S_WrongDate())
                    Close_rrcd()
                    Exit Sub
                End If

            End If

            Id_Transferhq = 0


            Close_rrcd()


            ' The pair is read again from the grid after the recordset is closed, and is left in
            ' the shared variables while the named form loads.
            N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
            Sede_Passaggio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value
            TreatForms.LoadForm("M_Partitadoppia_errori", True)

            Close_rrcd()
            ' Hide does not raise FormClosed, so Back_Form does not run. When the form is shown
            ' again, Activated reruns Estrai and the list refreshes.
            Me.Hide()

        End If

    End Sub

    ''' <summary>
    ''' Closing raises FormClosed, which calls Back_Form.
    ''' </summary>
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Me.Close()
    End Sub

    Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click

        EsportaInExcel()

    End Sub

    ''' <summary>
    ''' Same selection and date check as Command1, but the correction runs through
    ''' Correggi_Contabilità in this form instead of loading the edit form.
    ''' </summary>
    Private Sub DataGrid1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick
        If IsNt(DataGrid1.Rows.Count) Then

            Exit Sub
        End If

        On Error Resume Next
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex ' riprendo la riga che stavo guardando
        PosDgv1 = DataGrid1.CurrentRow.Index

        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value) Then

            N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
            Sede_Passaggio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value

            tblinput1 = "select * from partitadoppia "
            tblinput1 = tblinput1 & " where numerotransazione = " & N_transizione
            tblinput1 = tblinput1 & " and  idsede = " & Sede_Passaggio

            rrcd0.Open(tblinput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
            If Not rrcd0.EOF Then
                Dim Data1 As Date = rrcd0.Fields("dataTransazione").Value
                Dim DataR As Date = rrcd0.Fields("DataReport").Value
                Dim Progetto As Double = rrcd0.Fields("idprogettorendiconto").Value

                If Not ControllaDate(Data1, DataR, Progetto, Sede_Passaggio) Then
                    N_transizione = 0
                    Sede_Passaggio = 0
                    MsgBox(S_WrongDate())
                    Close_rrcd()
                    Exit Sub
                End If

            End If

            Id_Transferhq = 0

            Close_rrcd()


            N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
            Sede_Passaggio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value


            Correggi_Contabilità()
            Close_rrcd()

            ' The form stays visible while Errore is True after the correction.
            If Not Errore Then Me.Hide()


        End If


    End Sub
    ''' <summary>
    ''' F12 clears the header filters. Ctrl+[ shows the usage hints. Ctrl+D deletes the selected
    ''' transaction after the permission, VAT and date checks and a confirmation. The scroll
    ''' position and current row are saved for every key.
    ''' </summary>
    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If DataGrid1 Is Nothing Then

            Exit Sub
        End If

        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex ' riprendo la riga che stavo guardando
        PosDgv1 = DataGrid1.CurrentRow.Index
        If eventArgs.KeyCode = Keys.F12 Then
            ' Removes the filters applied through the auto-filter header cells that Estrai
            ' installs.
            DataGridViewAutoFilterColumnHeaderCell.RemoveFilter(DataGrid1)
            ' 19 matches the row template height that Estrai sets, so the rows look as they did
            ' after a fresh load.
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next

        Else

            On Error Resume Next
            If IsNt(DataGrid1.Rows.Count) Then

                Exit Sub
            End If

            PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex ' riprendo la riga che stavo guardando
            PosDgv1 = DataGrid1.CurrentRow.Index

            If eventArgs.KeyCode = (Keys.OemOpenBrackets) And eventArgs.Control Then
                MsgBox(S_Info_DblClick() & vbCrLf & S_InfoCtrlD_Delete())
            Else

                ' Deletion needs both AB_Cancella and AB_Progetta. Either one being False stops it
                ' before anything is read.
                If eventArgs.Control And eventArgs.KeyCode = Keys.D Then

                    If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value) Then


                        If AB_Cancella = False Then


                            MsgBox(S_NonAutorizzato())
                            Exit Sub
                        End If

                        If AB_Progetta = False Then


                            MsgBox(S_NonAutorizzato())
                            Exit Sub
                        End If


                        N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
                        Sede_Passaggio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value


                        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value) And
                           Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value) Then
                            If Not AB_Cancella Then

                                MsgBox(S_NonAutorizzato())
                                Exit Sub

                            End If

                            ' Reads only the fields needed for the VAT and date checks of this
                            ' transaction and site.
                            TblInput = "select datatransazione,DataReport,idprogettorendiconto,seziva from partitadoppia"
                            TblInput = TblInput & " where numerotransazione = " &
                                       DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
                            TblInput = TblInput & " and idsede = " &
                                       DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value

                            rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
                            If Not rrcd0.EOF Then
                                ' A transaction whose SezIva field IsNt does not flag is refused
                                ' with S_NotDelVat, before the dates are looked at.
                                If Not IsNt(rrcd0.Fields("SezIva").Value) Then
                                    MsgBox(S_NotDelVat(), MsgBoxStyle.Critical)
                                    rrcd0.Close()
                                    Exit Sub
                                End If
                                Dim Data1 As Date = rrcd0.Fields("dataTransazione").Value
                                Dim DataR As Date = rrcd0.Fields("DataReport").Value
                                Dim Progetto As Double = rrcd0.Fields("idprogettorendiconto").Value

                                If Not ControllaDate(Data1, DataR, Progetto, Sede_Passaggio) Then
                                    MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
                                    rrcd0.Close()
                                    Exit Sub
                                End If

                            End If

                            rrcd0.Close()

                            ' The keys are taken as numbers before the prompt and passed to
                            ' CancellaPn.
                            Dim a1 As Double = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
                            Dim a2 As Double = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value
                            ' Answering No leaves without deleting anything.
                            If MsgBox(S_Delete(), MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then

                                Close_rrcd()
                                Exit Sub
                            End If
                            On Error Resume Next

                            CancellaPn(a1, a2)

                            Close_rrcd()
                            On Error Resume Next
                            ' Only the layout is reapplied here; this handler does not reload the
                            ' grid, so the list refreshes at the next Estrai.
                            Ridimensiona()

                        End If

                        Close_rrcd()

                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs each time the form gains focus, including on return from the edit form, so the query
    ''' runs again each time.
    ''' </summary>
    Private Sub Find_error_badge_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated


        On Error Resume Next
        Estrai()
        On Error Resume Next
        Ridimensiona()

    End Sub
    ''' <summary>
    ''' Copies the whole grid through the clipboard into the ExpForm sheet, autofits it, drops the
    ''' first column and saves the workbook under the form's name.
    ''' </summary>
    Private Sub EsportaInExcel()
        Dim NomeForm As String
        GetExcel(NomeFolderTemp & "\ExpForm.xlsx")
        MyXl.Application.Visible = True
        FocusSheet("ExpForm")
        ' GetClipboardContent covers only the selected cells, so selecting all first makes the
        ' copy include every row and column.
        DataGrid1.SelectAll()

        Clipboard.SetDataObject(DataGrid1.GetClipboardContent())
        xlSheet.Range("A1").Activate()
        xlSheet.Paste()

        xlSheet.Cells.Select()
        ' The fixed height is set first and then autofit adjusts each row and column to its
        ' content.
        xlSheet.Cells.RowHeight = 14.4
        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()

        xlSheet.Columns("A:A").Select()
        ' Removes pasted column A, shifting the remaining columns left.
        MyXl.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToLeft)

        NomeForm = Name
        SalvaXls(NomeForm)

    End Sub
    ''' <summary>
    ''' Translates the captions, then permanently deletes from ContiBadge every row whose idconto
    ''' also appears in tipoanagrafica. The inner join and the not-exists tests in Estrai therefore
    ''' only see the remaining accounts.
    ''' </summary>
    Private Sub Find_error_badge_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        TraduciFormFind_error_Badge()

        sql = "delete  FROM  ContiBadge " &
              "where exists(Select idconto from tipoanagrafica " &
              "where idconto= contibadge.idconto)"

        cn.Execute(sql)
        ' The first matching row gives mastro1 and the next gives Mastro2.
        tblinput = "Select * from TabellaContiUtiliTransfersHq where id <3"
        rrcd0.Open(tblinput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
        If Not rrcd0.EOF Then
            mastro1 = rrcd0.Fields("idconto1").Value
            rrcd0.MoveNext()
            Mastro2 = rrcd0.Fields("idconto1").Value

        End If
        rrcd0.Close()

    End Sub
    ''' <summary>
    ''' Makes every column read-only and sets widths, headers and formats by position. The positions
    ''' follow the SELECT order in Estrai: date, number, site (hidden), city, project title,
    ''' difference, currency, badge. Reordering that list means updating these indices.
    ''' </summary>
    Private Sub Ridimensiona()
        ' Errors are ignored, so a result with fewer columns only skips the settings it cannot
        ' apply.
        On Error Resume Next
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next i

        DataGrid1.Columns(0).Width = 100
        DataGrid1.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        DataGrid1.Columns(1).Width = 100
        DataGrid1.Columns(0).HeaderText = "Data"
        DataGrid1.Columns(1).HeaderText = "NumRegistrazione"

        DataGrid1.Columns(2).Visible = False
        DataGrid1.Columns(3).HeaderText = "Sede"

        DataGrid1.Columns(4).Width = 120
        DataGrid1.Columns(4).Width = 120
        DataGrid1.Columns(6).Width = 50
        DataGrid1.Columns(7).Width = 60
        DataGrid1.Columns(5).HeaderText = "Errore"

        DataGrid1.Columns(6).HeaderText = "Valuta"


        ' Only column 5, the summed difference, gets the number format. For example, 1234.5 shows
        ' as 1,234.50, with the separators following the current culture.
        For i = 5 To 5
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid1.Columns(i).Width = 90

        Next i
        ' Runs after the fixed Italian headers are set.
        TraduciFormDataGrid_Find_error_Badge()
    End Sub

    ''' <summary>
    ''' Errors from Back_Form are ignored while closing.
    ''' </summary>
    Private Sub Find_error_badge_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        Back_Form()
    End Sub

    ''' <summary>
    ''' Builds the query chosen by Check1, loads the result into a DataTable and binds it, installs
    ''' the filter headers and font, then applies the layout. The form is disabled with a busy
    ''' cursor while this runs, and the error path restores both.
    ''' </summary>
    Private Sub Estrai()
        On Error GoTo ErroreEstrai

        Cursor = Cursors.AppStarting
        Enabled = False
        ' CheckState 1 is Checked. Any other state runs both halves joined by UNION; Checked runs
        ' only the second half.
        If Check1.CheckState <> 1 Then


            sql = "SELECT "
            sql = sql + vbCrLf & " E.DataTransazione,"
            sql = sql + vbCrLf & " E.NumeroTransazione,"
            sql = sql + vbCrLf & " E.IdSede,"
            sql = sql + vbCrLf & " ES.Città,"
            sql = sql + vbCrLf & " progetti.titolobreve,"
            ' Summed per group, so a transaction with deposits of 100 and withdrawals of 60 shows
            ' a difference of 40.
            sql = sql + vbCrLf & " sum(eurodepositi-europrelievi) as differenza,"
            sql = sql + vbCrLf & " valute.Descrizione"
            sql = sql + vbCrLf & ", E.badge"
            sql = sql + vbCrLf & " FROM PartitaDoppia as E "
            sql = sql + vbCrLf & " LEFT JOIN ElencoSedi AS ES " & " ON E.IdSede = ES.IdSede"
            sql = sql + vbCrLf & " LEFT JOIN valute " & "ON valute.id = E.IdValuta "
            sql = sql + vbCrLf & " LEFT JOIN progetti " & "ON E.idprogettorendiconto = progetti.Id "

            ' First half: lines on accounts listed in ContiBadge.
            sql = sql + vbCrLf & " INNER JOIN contibadge " & " ON E.idconto = contibadge.Idconto "
            sql = sql + vbCrLf & " where ( e.seziva = 0 or e.seziva is null) "
            sql = sql + vbCrLf & " and (E.datatransazione > " & StringaData(LaDataDef()) & ")"
            ' The badge counts as missing when it is null, when it does not sort above '0' (an
            ' empty string, for example), or when no Contatti row has that badge.
            sql = sql + vbCrLf & " and ( (E.badge is null or not E.badge > '0')"
            sql = sql + vbCrLf & "       or not exists (select badge from Contatti CC where cc.badge = E.badge)"
            sql = sql + vbCrLf & "     )"
            sql = sql + vbCrLf & " group BY "
            sql = sql + vbCrLf & " E.DataTransazione,"
            sql = sql + vbCrLf & " E.NumeroTransazione,"
            sql = sql + vbCrLf & " E.IdSede,"
            sql = sql + vbCrLf & " ES.Città,"
            ' This half also groups by account, currency and project fields, so one transaction
            ' can appear on several rows.
            sql = sql + vbCrLf & " E.idconto,"
            sql = sql + vbCrLf & " E.idValuta,"
            sql = sql + vbCrLf & " E.idprogetto,"
            sql = sql + vbCrLf & " E.idgruppo,"
            sql = sql + vbCrLf & " E.idprogettorendiconto,"
            sql = sql + vbCrLf & " progetti.titolobreve,"
            sql = sql + vbCrLf & " valute.Descrizione"
            sql = sql + vbCrLf & ", E.badge"

            ' Second half: lines with a non-empty badge on an account that ContiBadge does not
            ' list. UNION also drops rows repeated between the two halves.
            sql = sql + vbCrLf & " UNION SELECT "
            sql = sql + vbCrLf & " E.DataTransazione,"
            sql = sql + vbCrLf & " E.NumeroTransazione,"
            sql = sql + vbCrLf & " E.IdSede,"
            sql = sql + vbCrLf & " ES.Città,"
            sql = sql + vbCrLf & " progetti.titolobreve,"
            sql = sql + vbCrLf & " sum(eurodepositi-europrelievi) as differenza,"
            sql = sql + vbCrLf & " valute.Descrizione"
            sql = sql + vbCrLf & ", E.badge"
            sql = sql + vbCrLf & " FROM PartitaDoppia as E "
            sql = sql + vbCrLf & " LEFT JOIN ElencoSedi AS ES " & "ON E.IdSede = ES.IdSede"
            sql = sql + vbCrLf & " LEFT JOIN valute " & "ON valute.id = E.IdValuta "
            sql = sql + vbCrLf & " LEFT JOIN progetti " & "ON E.idprogettorendiconto = progetti.Id "
            ' Both halves exclude lines with a nonzero seziva and lines dated on or before
            ' LaDataDef.
            sql = sql + vbCrLf & " where   (e.seziva = 0 or e.seziva is null) "
            sql = sql + vbCrLf & " and ( Badge > '') "
            sql = sql + vbCrLf & " and (NOT Badge IS NULL) "
            sql = sql + vbCrLf & " and not exists  (select idconto from contibadge C where C.idconto = E.idconto) "
            sql = sql + vbCrLf & " and E.datatransazione > " & StringaData(LaDataDef())
            sql = sql + vbCrLf & " group BY "
            sql = sql + vbCrLf & " E.DataTransazione,"
            sql = sql + vbCrLf & " E.NumeroTransazione,"
            sql = sql + vbCrLf & " E.IdSede,"
            sql = sql + vbCrLf & " ES.Città,"
            sql = sql + vbCrLf & " progetti.titolobreve,"

            sql = sql + vbCrLf & " valute.Descrizione"
            sql = sql + vbCrLf & ", E.badge"

        Else


            sql = "SELECT  "
            sql = sql + vbCrLf & " E.DataTransazione,"
            sql = sql + vbCrLf & " E.NumeroTransazione,"
            sql = sql + vbCrLf & " E.IdSede,"
            sql = sql + vbCrLf & " ES.Città,"

            sql = sql + vbCrLf & " progetti.titolobreve,"

            sql = sql + vbCrLf & " sum(eurodepositi-europrelievi) as differenza,"
            sql = sql + vbCrLf & " valute.Descrizione"
            sql = sql + vbCrLf & ", E.badge"
            sql = sql + vbCrLf & " FROM PartitaDoppia as E "
            sql = sql + vbCrLf & " LEFT JOIN ElencoSedi AS ES "
            sql = sql + vbCrLf & " ON E.IdSede = ES.IdSede"
            sql = sql + vbCrLf & " LEFT JOIN valute  "
            sql = sql + vbCrLf & " ON valute.id = E.IdValuta "
            sql = sql + vbCrLf & " LEFT JOIN progetti  "
            sql = sql + vbCrLf & " ON E.idprogettorendiconto = progetti.Id "

            sql = sql + vbCrLf & " where   (e.seziva = 0 or e.seziva is null) "
            sql = sql + vbCrLf & " and ( Badge > '') "
            sql = sql + vbCrLf & " and (NOT Badge IS NULL) "
            sql = sql + vbCrLf & " and not exists "
            sql = sql + vbCrLf & "                (select idconto from contibadge C where C.idconto = E.idconto) "
            sql = sql + vbCrLf & " and E.datatransazione > " & StringaData(LaDataDef())
            sql = sql + vbCrLf & " group BY "
            sql = sql + vbCrLf & " E.DataTransazione,"
            sql = sql + vbCrLf & " E.NumeroTransazione,"
            sql = sql + vbCrLf & " E.IdSede,"
            sql = sql + vbCrLf & " ES.Città,"

            sql = sql + vbCrLf & " progetti.titolobreve,"

            sql = sql + vbCrLf & " valute.Descrizione"
            sql = sql + vbCrLf & ", E.badge"
        End If

        ' The ordering applies to the whole union result.
        sql = sql + vbCrLf & " ORDER BY "
        sql = sql + vbCrLf & " E.NumeroTransazione,"
        sql = sql + vbCrLf & " E.idsede"
        SalvaInTxtComando(sql)

        Apri_Cs()

        Dim dt As New DataTable
        Command = cs.CreateCommand()
        Command.CommandText = sql
        StringaExportDataGrid1 = Command.CommandText
        dt.Clear()
        dt.Load(Command.ExecuteReader())

        Command.Dispose()


        DataGrid1.InitializeLifetimeService()
        ' The auto-filter header cells filter through a BindingSource, so the table is bound
        ' through one rather than directly.
        Dim bs As New BindingSource(dt, Nothing)

        DataGrid1.ReadOnly = False

        DataGrid1.DataSource = bs

        If DataGrid1.DataSource IsNot Nothing Then
            For Each col As DataGridViewColumn In DataGrid1.Columns
                ' Each header is wrapped in an auto-filter cell built from the existing one, so
                ' its settings carry over.
                col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
                ' A pixel-unit font keeps the cell text size fixed against display scaling.
                col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid1.RowTemplate.Height = 19

        Cs_close(cs, Command)

        DataGrid1.ReadOnly = True
        ' From here errors are ignored, so a layout problem does not jump to the error path and
        ' leave the form disabled.
        On Error Resume Next
        Enabled = True
        Ridimensiona()
        Cursor = Cursors.Default
        Exit Sub

' Resume clears the error and jumps to the cleanup, which closes the command and re-enables the
' form. When the failure happens before binding, the grid keeps its previous rows.
ErroreEstrai:
        Resume RipristinaEstrai
RipristinaEstrai:
        On Error Resume Next
        Cs_close(cs, Command)
        Enabled = True
        Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Sets the caption texts from Id_LinguaClient: EN, ES, PO and FR get their own texts, and any
    ''' other value gets the Italian ones.
    ''' </summary>
    Private Sub TraduciFormFind_error_Badge()
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Command1.Text = "Edit"
                Label21.Text = "Find Errors by BADGE"
                Label9.Text = "BADGE superfluous"
            Case "ES"
                Command1.Text = "Enmendar"
                Label21.Text = "Buscar errores por BADGE"
                Label9.Text = "BADGE superflua"

            Case "PO"
                Command1.Text = "Fixar"
                Label21.Text = "Pesquisa Erros BADGEs"
                Label9.Text = "BADGE supérfluo"

            Case "FR"
                Command1.Text = "Fixer"
                Label21.Text = "Recherche erreurs BADGE"
                Label9.Text = "Insigne superflu"

            Case Else
                Command1.Text = "Correggi"
                Label21.Text = "Ricerca Errori BADGE"
                Label9.Text = "BADGE superfluo"

        End Select
    End Sub
End Class
