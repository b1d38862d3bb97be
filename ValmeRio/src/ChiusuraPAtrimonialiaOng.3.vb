' Loads a work table, named by NomeTabellaCPO, into DataGridCPO, totals its amounts, exports the
' grid to Excel and runs project closing operations. RidimensionaCPO queries and binds the table,
' then lays out the columns by their position in the select list. CalcolaTotaliCPO fills the
' totals labels from the same table. The button handlers check the shared C_Progetto, C_Sede, the
' date boxes and the description, call the closing routine, then reload through
' CaricaChiusureCPONEW. Errore is set on failed checks and read by Prepara_inserimentoCPO.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports ADODB
Imports System.Data.SqlClient
Partial Friend Class ChiusuraPAtrimonialiaOng
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every later step runs under On Error Resume Next, so a failing query, a missing column index
    ''' or an empty grid skips that statement and the rest of the layout still runs.
    ''' </summary>
    Private Sub RidimensionaCPO()
        On Error Resume Next

        sql = "select IDTransazione,"
        sql = sql & vbCrLf & "  gruppicoge.budgetitem ,"
        ' Casting Spunta to bit gives the grid a Boolean column, which DataGridView shows as a
        ' check box.
        sql = sql & vbCrLf & " Cast (( " & NomeTabellaCPO & ".Spunta) as Bit) As Spunta ,"
        sql = sql & vbCrLf & "  conti.nomeconto ,"
        sql = sql & vbCrLf & "  contatti.NomeSocietà ,"
        sql = sql & vbCrLf & "  valute.descrizione ,"
        sql = sql & vbCrLf & "  ImportoDepositi  ,"
        sql = sql & vbCrLf & "  ImportoPrelievi  ,"
        sql = sql & vbCrLf & "  EuroDepositi ,"
        sql = sql & vbCrLf & "  EuroPrelievi , "
        sql = sql & vbCrLf & "  DValuta ,"
        sql = sql & vbCrLf & "  AValuta , "
        sql = sql & vbCrLf & "  SaldoOngValuta,"
        sql = sql & vbCrLf & "  SaldoOng,"
        ' The select order fixes the ordinals used below: 0 IDTransazione, 1 budgetitem, 2 Spunta,
        ' 3 nomeconto, 4 NomeSocietà, 5 descrizione, 6-9 the four amounts, 10-11 DValuta/AValuta,
        ' 12-13 the two Ong balances, 14-21 the ids, 22 Comp, 23 Field, 24 badge. That is 25
        ' columns in all.
        sql = sql & vbCrLf & "" & NomeTabellaCPO & ".IdProgetto  ,"
        sql = sql & vbCrLf & "" & NomeTabellaCPO & ".idgruppo ,"
        sql = sql & vbCrLf & "" & NomeTabellaCPO & ".IDConto,"
        sql = sql & vbCrLf & "" & NomeTabellaCPO & ".IDContatto ,"
        sql = sql & vbCrLf & "" & NomeTabellaCPO & ".IdValuta,"
        sql = sql & vbCrLf & "" & NomeTabellaCPO & ".idprogettorendiconto ,"
        sql = sql & vbCrLf & "" & NomeTabellaCPO & ".IdSedeCompetenza,"
        sql = sql & vbCrLf & "" & NomeTabellaCPO & ".IdSedeAmm,"
        ' Elencosedi is joined twice: alias E resolves the competence site and EE the
        ' administrative site.
        sql = sql & vbCrLf & " E.città as Comp,"
        sql = sql & vbCrLf & " EE.città as Field,"
        sql = sql & vbCrLf & "" & NomeTabellaCPO & ".badge"
        sql = sql & vbCrLf & " from "
        sql = sql & vbCrLf & "" & NomeTabellaCPO
        ' Inner joins drop any row whose account, group, currency or either site has no match.
        ' Only contacts is a left join, so rows without a contact stay in with a null NomeSocietà.
        sql = sql & vbCrLf & "  inner join conti on "
        sql = sql & "" & NomeTabellaCPO & ".idconto = conti.idconto"
        sql = sql & vbCrLf & "  left join contatti on "
        sql = sql & "" & NomeTabellaCPO & ".idcontatto = contatti.idcontatto"
        sql = sql & vbCrLf & "  inner join gruppicoge on "
        sql = sql & "" & NomeTabellaCPO & ".idgruppo = gruppicoge.idgruppo"
        sql = sql & vbCrLf & "  inner join valute on "
        sql = sql & "" & NomeTabellaCPO & ".idValuta = valute.id"
        sql = sql & vbCrLf & "  inner join Elencosedi E on "
        sql = sql & "" & NomeTabellaCPO & ".idsedecompetenza = E.idsede"
        sql = sql & vbCrLf & "  inner join Elencosedi EE on "
        sql = sql & "" & NomeTabellaCPO & ".idsedeAmm = EE.idsede"

        sql = sql & vbCrLf & " order by "
        sql = sql & vbCrLf & "  gruppicoge.budgetitem ,"
        sql = sql & vbCrLf & "  conti.nomeconto ,"
        sql = sql & vbCrLf & "  contatti.NomeSocietà "

        Apri_Cs()
        Dim DTCPO As New DataTable
        CommandCPO = cs.CreateCommand
        CommandCPO.CommandText = sql
        ' The exact query text is kept in StringaExportCPO1 as well as run.
        StringaExportCPO1 = CommandCPO.CommandText
        DTCPO.Clear()
        DTCPO.Load(CommandCPO.ExecuteReader)

        CommandCPO.Dispose()
        DataGridCPO.InitializeLifetimeService()

        Dim DVGcpo = New BindingSource(DTCPO, Nothing)
        DataGridCPO.ReadOnly = False
        DataGridCPO.DataSource = DVGcpo
        If Not DataGridCPO.DataSource Is Nothing Then
            For Each columnInCpo As DataGridViewColumn In DataGridCPO.Columns

                ' Each header cell is replaced by an auto-filter cell built from the existing one,
                ' so the header text carries over.
                columnInCpo.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(columnInCpo.HeaderCell)
                columnInCpo.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 12.2!, GraphicsUnit.Pixel)
            Next
        End If
        DataGridCPO.RowTemplate.Height = 18
        Cs_close(cs, CommandCPO)

        DataGridCPO.ReadOnly = False
        On Error Resume Next

        On Error Resume Next
        ' Columns 6-9, the four amounts, are made editable.
        For i = 6 To 9
            DataGridCPO.Columns(i).ReadOnly = False
        Next i
        DataGridCPO.Columns(0).Visible = False
        DataGridCPO.Columns(1).Width = 90
        DataGridCPO.Columns(2).Width = 70
        DataGridCPO.Columns(3).Width = 250
        DataGridCPO.Columns(4).Width = 200
        DataGridCPO.Columns(6).Width = 100
        DataGridCPO.Columns(7).Width = 100
        DataGridCPO.Columns(8).Width = 100
        DataGridCPO.Columns(9).Width = 100

        ' With 25 columns these are Field (23) and badge (24). The loop at 113 widens them again
        ' to 120.
        DataGridCPO.Columns(DataGridCPO.Columns.Count - 2).Width = 50
        DataGridCPO.Columns(DataGridCPO.Columns.Count - 1).Width = 50
        DataGridCPO.Columns(6).HeaderText = "Saldo D Val"
        DataGridCPO.Columns(7).HeaderText = "Saldo A Val"
        DataGridCPO.Columns(8).HeaderText = "Saldo D €"
        DataGridCPO.Columns(9).HeaderText = "Saldo A €"
        DataGridCPO.Columns(12).HeaderText = "Saldo Ong"
        DataGridCPO.Columns(13).HeaderText = "Saldo Ong"

        ' With 25 columns this hides ordinals 12 through 21: the two Ong balances and the eight id
        ' columns. Comp, Field and badge stay visible.
        For i = 12 To DataGridCPO.Columns.Count - 4
            DataGridCPO.Columns(i).Visible = False
        Next

        For i = DataGridCPO.Columns.Count - 2 To DataGridCPO.Columns.Count - 1
            DataGridCPO.Columns(i).Width = 120
        Next


        For i = 6 To 9
            DataGridCPO.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGridCPO.Columns(i).Width = 100
            DataGridCPO.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next i
        For i = 12 To 13
            DataGridCPO.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGridCPO.Columns(i).Width = 100
            DataGridCPO.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next i
        ' DValuta and AValuta get a number format but stay hidden.
        For i = 10 To 11
            DataGridCPO.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGridCPO.Columns(i).Visible = False
            DataGridCPO.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next i


        On Error Resume Next
        ' y holds the row to reselect and z the first row to show. When y is set, the grid scrolls
        ' to z, the default selection on row 0 is cleared and row y is selected.
        DataGridCPO.Rows(0).Selected = False
        PosDgvCPO1 = y
        PosStartCPO1 = z
        If Not IsNothing.IsNt(PosDgvCPO1) Then
            DataGridCPO.FirstDisplayedScrollingRowIndex = PosStartCPO1
            DataGridCPO.Rows(DataGridCPO.FirstDisplayedScrollingRowIndex).Selected = False
            DataGridCPO.Rows(0).Selected = False
            DataGridCPO.Rows(PosDgvCPO1).Selected = True
        End If

        TraduciPFormsCondDG_14.TraduciFormDataGrid_ChiusuraPAtrimonialiaOng()
    End Sub

    ''' <summary>
    ''' Zeroing the four labels first means they read 0.00 whenever a query fails or a sum is null.
    ''' SUM returns NULL when no row matches.
    ''' </summary>
    Private Sub CalcolaTotaliCPO()
        On Error Resume Next
        TDareCPO.Text = FormatNumber(0, 2)
        TAvereCPO.Text = FormatNumber(0, 2)
        SaldoCPO.Text = FormatNumber(0, 2)
        BalanceCPO.Text = FormatNumber(0, 2)

        With rrcd1
            ' Only flagged rows (spunta not 0) count here. For example, flagged deposits of
            ' 1,500.00 and withdrawals of 400.00 give a Saldo of 1,100.00.
            .Open("select sum(Eurodepositi) as dare, sum(europrelievi) as avere from " & NomeTabellaCPO & " where not spunta = 0", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then

                If Not IsNothing.IsNt(.Fields("dare").Value) Then TDareCPO.Text = FormatNumber(.Fields("dare").Value, 2)
                If Not IsNothing.IsNt(.Fields("avere").Value) Then TAvereCPO.Text = FormatNumber(.Fields("avere").Value, 2)
                ' The balance is computed back from the formatted label text, so CDbl must parse
                ' the current culture's grouping and decimal marks.
                SaldoCPO.Text = FormatNumber(CDbl(TDareCPO.Text) + 0 - (CDbl(TAvereCPO.Text) + 0), 2)
            End If
            .Close()
        End With

        With rrcd1
            ' This sum covers every row whatever its flag, giving BalanceCPO = all deposits minus
            ' all withdrawals.
            .Open("select sum(Eurodepositi) as dare, sum(europrelievi) as avere from " & NomeTabellaCPO, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then

                If Not IsNothing.IsNt(.Fields("dare").Value) Then BalanceCPO.Text = FormatNumber(.Fields("dare").Value, 2)
                ' If dare is null but avere is not, BalanceCPO still holds 0.00, so the result is
                ' the negated withdrawals.
                If Not IsNothing.IsNt(.Fields("avere").Value) Then BalanceCPO.Text = FormatNumber(CDbl(BalanceCPO.Text) + 0 - .Fields("avere").Value, 2)
            End If
            .Close()
        End With

    End Sub

    ''' <summary>
    ''' Runs only when Errore is False. It resets the project, the dates, the selector text and the
    ''' row counter, and deletes every row of the work table.
    ''' </summary>
    Private Sub Prepara_inserimentoCPO()

        If Errore = True Then
        Else
            C_Progetto = 0
            DataFine.Text = ""
            DataReg.Text = ""
            DcProgettoL.Text = "Seleziona"
            N_rigaCPO = 0
            EseguiSqlComm("delete from " & NomeTabellaCPO)
            On Error Resume Next
            DcProgettoL.Focus()

        End If
    End Sub

    Private Sub ButCPO1_Click(sender As Object, e As EventArgs) Handles ButCPO1.Click

        If DataGridCPO Is Nothing Then Exit Sub

        Dim nf As String

        ' The workbook ExpForm.xlsx is opened from the temp folder and made visible. The whole
        ' grid is then copied through the clipboard and pasted from A1.
        GetExcel(NomeFolderTemp & "\ExpForm.xlsx")
        MyXl.Application.Visible = True
        FocusSheet("ExpForm")

        DataGridCPO.SelectAll()
        Clipboard.SetDataObject(DataGridCPO.GetClipboardContent())

        xlSheet("A1").Activate()
        xlSheet.Paste()
        xlSheet.Cells.Select()
        xlSheet.Cells.RowHeight = 14.4
        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()

        ' The first pasted column is removed before saving.
        xlSheet.Columns("A:A").Select()
        MyXl.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToLeft)
        nf = "ChiusuraProgetto"
        ' A TextBox's Text is never DBNull, so the project text is always appended to the file
        ' name.
        If Not IsDBNull(DcProgettoL.Text) Then nf = nf & DcProgettoL.Text

        SalvaXls(nf)

    End Sub

    ''' <summary>
    ''' After the user confirms, every row is unflagged and the grid reloaded. Only the flagged
    ''' totals are zeroed, because BalanceCPO covers all rows and does not change.
    ''' </summary>
    Private Sub ButCPO2_Click(eventSender As Object, eventArgs As EventArgs) Handles ButCPO2.Click
        If MsgBox(S_Ask_UnFlagtAll(), MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then Exit Sub
        sql = "update " & NomeTabellaCPO & " set spunta = 0"
        EseguiSqlComm(sql)
        RidimensionaCPO()
        TDareCPO.Text = FormatNumber(0, 2)
        TAvereCPO.Text = FormatNumber(0, 2)
        SaldoCPO.Text = FormatNumber(0, 2)
        On Error Resume Next
    End Sub

    ''' <summary>
    ''' A project, both dates as valid dates and a description are required. An empty description
    ''' only moves the focus. Project 10000001 also needs a site, checked after the confirmation.
    ''' </summary>
    Private Sub ButCPO3_Click(eventSender As Object, eventArgs As EventArgs) Handles ButCPO3.Click
        If IsNothing.IsNt(C_Progetto) Then MsgBox(S_WrongData()) : Exit Sub
        If IsNothing.IsNt(DataFine.Text) Then MsgBox(S_WrongData()) : Exit Sub
        If IsNothing.IsNt(DataReg.Text) Then MsgBox(S_WrongData()) : Exit Sub
        If Not IsDate(DataReg.Text) Then MsgBox(S_WrongData()) : Exit Sub
        If Not IsDate(DataFine.Text) Then MsgBox(S_WrongData()) : Exit Sub

        If IsNothing.IsNt(DescrizioneCPO.Text) Then DescrizioneCPO.Focus() : Exit Sub

        If MsgBox(S_Sicuro(), MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then Exit Sub

        If IsNothing.IsNt(C_Sede) And C_Progetto = 10000001 Then
            DCSede.Focus() : Exit Sub
        End If

        ' The closing call runs first, then CreaQueryBilanci, then CaricaChiusureCPONEW reloads.
        Aggiorna_Lgg_Trasf(C_Progetto, CDate(DataFine.Text), CDate(DataReg.Text), DescrizioneCPO.Text, C_Sede)
        CreaQueryBilanci()
        CaricaChiusureCPONEW()
    End Sub

    ''' <summary>
    ''' Uses the same checks as ButCPO3, plus ControllaDate. Every failure after the first group
    ''' sets Errore, which makes a later Prepara_inserimentoCPO skip its reset.
    ''' </summary>
    Private Sub ButCPO4_Click(eventSender As Object, eventArgs As EventArgs) Handles ButCPO4.Click
        If IsNothing.IsNt(C_Progetto) Then MsgBox(S_WrongData()) : Exit Sub
        If IsNothing.IsNt(DataFine.Text) Then MsgBox(S_WrongData()) : Exit Sub
        If IsNothing.IsNt(DataReg.Text) Then MsgBox(S_WrongData()) : Exit Sub
        If Not IsDate(DataReg.Text) Then MsgBox(S_WrongData()) : Exit Sub
        If Not IsDate(DataFine.Text) Then MsgBox(S_WrongData()) : Exit Sub

        If IsNothing.IsNt(DescrizioneCPO.Text) Then DescrizioneCPO.Focus() : Exit Sub

        If IsNothing.IsNt(C_Progetto) Then
            Errore = True
            MsgBox(S_SelProj())
            Exit Sub
        End If

        If IsNothing.IsNt(C_Sede) And C_Progetto = 10000001 Then
            DCSede.Focus() : Exit Sub
        End If


        If IsNothing.IsNt(DataFine.Text) Or Not IsDate(DataFine.Text) Then
            Errore = True
            MsgBox(S_WrongDate()) : DataFine.Focus() : Exit Sub
        End If

        ' The registration date is passed as both bounds. DataFine is checked only for being a
        ' valid date.
        If Not ControllaDate(CDate(DataReg.Text), CDate(DataReg.Text), C_Progetto, 0) Then Errore = True : DataFine.Focus() : Exit Sub


        If MsgBox(S_Sicuro(), MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then Exit Sub

        ' nr_recordCPO is zeroed before Aggiorna_CTransito, and whatever value it holds afterwards
        ' is shown in Nr_RecordTCPO.
        nr_recordCPO = 0
        Aggiorna_CTransito(C_Progetto, CDate(DataFine.Text), CDate(DataReg.Text), DescrizioneCPO.Text, Me.Name, nr_recordCPO)
        Nr_RecordTCPO.Text = nr_recordCPO
        CaricaChiusureCPONEW()
    End Sub

    ''' <summary>
    ''' Here the confirmation comes before any check. Errore is cleared only once ControllaDate has
    ''' passed.
    ''' </summary>
    Private Sub ButCPO6_Click(eventSender As Object, eventArgs As EventArgs) Handles ButCPO6.Click
        If MsgBox(S_Sicuro(), MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then Exit Sub

        If IsNothing.IsNt(C_Progetto) Then
            Errore = True
            MsgBox(S_SelProj())
            Exit Sub
        End If

        If IsNothing.IsNt(DescrizioneCPO.Text) Then DescrizioneCPO.Focus() : Exit Sub

        If IsNothing.IsNt(DataReg.Text) Then
            DataReg.Focus()
            Errore = True
            MsgBox(S_SelProj())
            Exit Sub
        End If

        If IsNothing.IsNt(DataReg.Text) Or Not IsDate(DataReg.Text) Then
            DataReg.Focus()
            Errore = True
            MsgBox(S_SelProj())
            Exit Sub
        End If


        If IsNothing.IsNt(DataFine.Text) Or Not IsDate(DataFine.Text) Then
            Errore = True
            MsgBox(S_WrongDate()) : DataFine.Focus() : Exit Sub
        End If
        If Not ControllaDate(CDate(DataReg.Text), CDate(DataReg.Text), C_Progetto, 0) Then Errore = True : DataFine.Focus() : Exit Sub

        Errore = False

        If IsNothing.IsNt(DataFine.Text) Or Not IsDate(DataFine.Text) Then
            Errore = True
            MsgBox(S_WrongDate()) : DataFine.Focus() : Exit Sub
        End If

        nr_recordCPO = 0
        If IsNothing.IsNt(C_Sede) And C_Progetto = 10000001 Then
            DCSede.Focus() : Exit Sub
        End If

        ' CBool of the CheckState gives False for Unchecked and True for both Checked and
        ' Indeterminate.
        EmptyEuro(C_Progetto, CDate(DataFine.Text), CDate(DataReg.Text), DescrizioneCPO.Text, Me.Name, nr_recordCPO, CBool(Check2CPO.CheckState))
        Nr_RecordTCPO.Text = nr_recordCPO
        CaricaChiusureCPONEW()
    End Sub

End Class
