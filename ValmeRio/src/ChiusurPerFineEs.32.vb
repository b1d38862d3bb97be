' Lets the user edit only the four amount columns of DataGridCPO, saves each edited amount to the
' table named by NomeTabellaCPO, and opens a filtered movements form on double-click. CellEnter
' must run before CellEndEdit, because it fills the shared fields PosDgvCPO1, C_rigaCPO,
' NomeCellaCPO and SalvaValoreCPO that CellEndEdit reads. An edit to any other column is undone
' from the saved value. The double-click first shows two sets of totals: one for ticked rows and
' one for the whole table. It then fills the shared ids and the MovimentiFiltri_Pd checkboxes,
' opens that form and hides this one. Button5 loads data only once its required filters are
' present.
Partial Friend Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form

    Private Sub DataGridCPO_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridCPO.CellEndEdit

        If DataGridCPO Is Nothing Then Exit Sub
        If IsNt(DataGridCPO.Rows.Count) Then Exit Sub

        '//// DICHIARAZIONE VARIABILI ////
        '*******************************************************************
        Dim MioCampo As Object
        '*******************************************************************
        Dim MioNumero As Double
        Dim MiaStringa As String
        '*******************************************************************
        Dim NomeColonna As String
        Dim DatoFormattato As String
        Dim rss As ADODB.Recordset
        '*******************************************************************

        If IsNt(DataGridCPO.Rows(PosDgvCPO1).Cells("IdTransazione").Value) Then
            Exit Sub
        End If

        NomeColonna = DataGridCPO.Columns(e.ColumnIndex).Name


        ' The Like patterns contain no wildcard characters, so each test is an exact match against
        ' the column name.
        Select Case True

            ' The case is left empty on purpose, so these amount columns fall through to the save
            ' below.
            Case NomeColonna Like "ImportoDepositi", NomeColonna Like "ImportoPrelievi", NomeColonna Like "EuroDepositi", NomeColonna Like "EuroPrelievi"

            Case Else
                ' For any other column, the value captured on CellEnter is put back into the cell
                ' recorded on CellEnter and nothing is written to the database.
                DataGridCPO.Rows(PosDgvCPO1).Cells(NomeCellaCPO).Value = SalvaValoreCPO


                Exit Sub
        End Select

        If NomeColonna Like "ImportoDepositi" Or NomeColonna Like "ImportoPrelievi" Or NomeColonna Like "EuroDepositi" Or NomeColonna Like "EuroPrelievi" Then
            On Error Resume Next
            MiaStringa = DataGridCPO.Rows(PosDgvCPO1).Cells(NomeColonna).Value
            On Error GoTo L0
            If IsNumeric(MiaStringa) Then
                MioNumero = MiaStringa
                MiaStringa = MioNumero
            End If

        End If

        y = DataGridCPO.FirstDisplayedScrollingRowIndex
        x = DataGridCPO.CurrentRow.Index


        On Error Resume Next
        MiaStringa = Replace(DataGridCPO.Rows(PosDgvCPO1).Cells(NomeColonna).Value, ".", ",")


        MiaStringa = DataGridCPO.Rows(PosDgvCPO1).Cells(NomeColonna).Value

        ' From here on, errors jump to L0, which reports the error and leaves without going on
        ' with the save.
        On Error GoTo L0
        If IsNumeric(MiaStringa) Then

        End If


        sql = sql & vbNewLine & "  ImportoDepositi  ,"
        sql = sql & vbNewLine & "  ImportoPrelievi  ,"
        sql = sql & vbNewLine & "  EuroDepositi ,"
        sql = sql & vbNewLine & "  EuroPrelievi , "

        If NomeColonna Like "ImportoDepositi" Or NomeColonna Like "ImportoPrelievi" Or NomeColonna Like "EuroDepositi" Or NomeColonna Like "EuroPrelievi" Then
            Dim ConvertoDouble As Double
            ' Raising error 13 (type mismatch) sends control to L0, which shows the message, so
            ' text that is not numeric is never written.
            If Not IsNumeric(MiaStringa) Then Err.Raise(13)
            ConvertoDouble = MiaStringa


            rss = rrcd1

            ' The record is chosen by C_rigaCPO, which was captured on CellEnter, not by the
            ' current row. For example, editing EuroDepositi on transaction 57 selects only
            ' EuroDepositi where IdTransazione=57.
            sql = "Select  " & NomeColonna & " from " & NomeTabellaCPO
            sql = sql & vbNewLine & " where  IdTransazione=" & C_rigaCPO

            ' A keyset cursor with pessimistic locking makes the single field writable, so the new
            ' value can be assigned and saved with Update.
            rss.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            ' The cell text is stored as a Double, so "1250" is saved as the number 1250.
            rss.Fields(0).Value = ConvertoDouble

            rss.Update()
            rss.Close()
            rss = Nothing

        End If


        RidimensionaCPO()

        With TextBox1CPO
            .Text = "0"
            .Visible = False
        End With
        Label43.Visible = False

        ' The positions are refreshed from the grid after the save, so the next edit starts from
        ' the current row.
        PosStartCPO1 = DataGridCPO.FirstDisplayedScrollingRowIndex
        PosDgvCPO1 = 0
        PosDgvCPO1 = DataGridCPO.CurrentRow.Index

        Exit Sub
L0:
        MsgBox(Err.Description)
        ' If the failure happened after the recordset was opened, any pending change is cancelled
        ' and the recordset is closed, so it is not left open with an unsaved edit.
        If Not rss Is Nothing Then
            If rss.State = ADODB.ObjectStateEnum.adStateOpen Then
                If rss.EditMode <> ADODB.EditModeEnum.adEditNone Then rss.CancelUpdate()
                rss.Close()
            End If
        End If

    End Sub

    Private Sub DataGridCPO_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridCPO.CellEnter


        If IsNt(DataGridCPO.Rows.Count) Then
            Exit Sub
        End If

        ' These values are kept in shared fields so that CellEndEdit knows which record and column
        ' to save or restore.
        PosStartCPO1 = DataGridCPO.FirstDisplayedScrollingRowIndex
        PosDgvCPO1 = 0
        PosDgvCPO1 = DataGridCPO.CurrentRow.Index

        C_rigaCPO = DataGridCPO.Rows(DataGridCPO.CurrentRow.Index).Cells("IdTransazione").Value
        NomeCellaCPO = DataGridCPO.Columns(e.ColumnIndex).Name

        Dim NomeColonna As String
        Dim DatoFormattato As String

        NomeColonna = DataGridCPO.Columns(e.ColumnIndex).Name

        ' A null cell is remembered as an empty value, so undoing an edit on a non-amount column
        ' puts back an empty value rather than a null.
        SalvaValoreCPO = ""


        If IsDBNull(DataGridCPO.Rows(PosDgvCPO1).Cells(NomeColonna).Value) Then
        Else
            SalvaValoreCPO = DataGridCPO.Rows(PosDgvCPO1).Cells(NomeColonna).Value
        End If


        ' The input box is shown on each cell entry; CellEndEdit hides it again after a successful
        ' save.
        With TextBox1CPO
            .Text = "0"
            .Visible = True
        End With
        Label43.Visible = True



    End Sub

    Private Sub DataGridCPO_DoubleClick(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DataGridCPO.DoubleClick


        If IsNt(DataGridCPO.Rows.Count) Then
            Exit Sub
        End If


        PosStartCPO1 = DataGridCPO.FirstDisplayedScrollingRowIndex
        PosDgvCPO1 = 0
        PosDgvCPO1 = DataGridCPO.CurrentRow.Index

        ' Both project and site must be empty to block; either one alone is enough to go on.
        If IsNt(C_Progetto) And IsNt(C_Sede) Then
            Errore = True
            MsgBox(S_SelProj) : DcProgettoL.Focus() : Exit Sub
        End If

        ' The totals start at zero, so if a query returns no row or null sums, the fields show
        ' 0,00 instead of the old figures.
        TDareCPO.Text = FormatNumber(0, 2)
        TAvereCPO.Text = FormatNumber(0, 2)
        SaldoCPO.Text = FormatNumber(0, 2)
        BalanceCPO.Text = FormatNumber(0, 2)

        Dim rs As ADODB.Recordset

        rs = rrcd1

        ' Only rows whose spunta is not zero are summed. A SUM over no matching rows is null,
        ' which the IsNt checks skip, so the zero values stay.
        rs.Open("select sum(Eurodepositi) as dare, sum(europrelievi) as avere from " & NomeTabellaCPO & " where not spunta = 0", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF = False Then
            If IsNt(rs.Fields("dare").Value) = False Then TDareCPO.Text = FormatNumber(rs.Fields("dare").Value, 2)
            If IsNt(rs.Fields("avere").Value) = False Then TAvereCPO.Text = FormatNumber(rs.Fields("avere").Value, 2)
            ' The balance is parsed back from the formatted text: deposits of 150,00 and
            ' withdrawals of 40,00 give 110,00.
            SaldoCPO.Text = FormatNumber(CDbl(TDareCPO.Text) + 0 - (CDbl(TAvereCPO.Text) + 0), 2)
        End If
        rs.Close() : rs = Nothing

        Dim rsd As ADODB.Recordset : rsd = rrcd1

        ' Here the whole table is summed. If the deposit sum is null but withdrawals total 40, the
        ' balance becomes 0,00 minus 40, which is -40,00.
        rsd.Open("select sum(Eurodepositi) as dare, sum(europrelievi) as avere from " & NomeTabellaCPO, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rsd.EOF = False Then
            If IsNt(rsd.Fields("dare").Value) = False Then BalanceCPO.Text = FormatNumber(rsd.Fields("dare").Value, 2)
            If IsNt(rsd.Fields("avere").Value) = False Then BalanceCPO.Text = FormatNumber(CDbl(BalanceCPO.Text) + 0 - (rsd.Fields("avere").Value), 2)

        End If

        rsd.Close() : rsd = Nothing
        'Variabili Comuni
        Id_conto = 0 : Id_gruppoMastro = 0 : Id_Fornitore = 0 : N_Badge = "" : Id_Progetto = 0 : Id_SedeAmm = 0 : Id_SedeCompetenza = 0 : Id_Valuta = 0
        'Variabili Comuni

        sql = sql & vbNewLine & " , IdProgetto"
        sql = sql & vbNewLine & " , IdValuta"
        sql = sql & vbNewLine & " , IdSedeCompetenza"
        sql = sql & vbNewLine & " , IdContoCrHq"
        sql = sql & vbNewLine & " , IdContoCrLoco"
        sql = sql & vbNewLine & " , IdContoPr"

        If IsNt(C_Progetto) = False Then Id_Progetto = C_Progetto
        ' Taken from the clicked row.
        If IsNt(DataGridCPO.Rows(PosDgvCPO1).Cells("IdSedeCompetenza").Value) = False Then Id_SedeCompetenza = DataGridCPO.Rows(PosDgvCPO1).Cells("IdSedeCompetenza").Value

        Me.Cursor = Cursors.AppStarting

        ' The filters are set before LoadForm, so the loaded form starts with these dates and
        ' checks.
        MovimentiFiltri_Pd.DataInizio.Text = DataInizio.Text
        MovimentiFiltri_Pd.DataFine.Text = DataFine.Text
        MovimentiFiltri_Pd.Check14.CheckState = CheckState.Checked
        MovimentiFiltri_Pd.Check7.CheckState = CheckState.Checked
        MovimentiFiltri_Pd.DataInizio.Text = DataInizio.Text
        MovimentiFiltri_Pd.DataFine.Text = DataFine.Text
        MovimentiFiltri_Pd.Check1.CheckState = CheckState.Checked
        MovimentiFiltri_Pd.Check7.CheckState = CheckState.Checked
        MovimentiFiltri_Pd.CheckBox2.CheckState = CheckState.Checked
        MovimentiFiltri_Pd.CheckBox1.CheckState = CheckState.Checked


        MovimentiFiltri_Pd.Check14.CheckState = CheckState.Checked
        MovimentiFiltri_Pd.Check13.CheckState = CheckState.Checked
        MovimentiFiltri_Pd.Check10.CheckState = CheckState.Checked
        MovimentiFiltri_Pd.Check8.CheckState = CheckState.Checked
        MovimentiFiltri_Pd.Check17.CheckState = CheckState.Unchecked
        LoadForm("MovimentiFiltri_Pd", True)

        ' Check13 is set again after LoadForm, so it stays checked whatever LoadForm did to it.
        MovimentiFiltri_Pd.Check13.CheckState = CheckState.Checked ' Filtri AC per Progetto Mappa di Profitto
        MovimentiFiltri_Pd.Activate()
        Me.Cursor = Cursors.Default
        ' This form hides itself while the filter form is active, and it sets the shared Ripeti
        ' flag.
        Me.Hide()
        Ripeti = True

        'Variabili Comuni
        Id_conto = 0 : Id_gruppoMastro = 0 : Id_Fornitore = 0 : N_Badge = "" : Id_Progetto = 0 : Id_SedeAmm = 0 : Id_SedeCompetenza = 0 : Id_Valuta = 0

    End Sub

    ''' <summary>
    ''' When V_vellalor is set, at least one of project, site, account or currency is required. An
    ''' end date and a transaction date are always required.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button5.Click
        If Identificasede.V_vellalor = True Then
            If IsNt(C_Progetto) And IsNt(C_Sede) And IsNt(C_ContoF) And IsNt(C_valuta) Then
                DcProgettoL.Focus() : Exit Sub
            End If
        Else
        End If
        ' With either date empty, nothing is loaded and no message is shown.
        If IsNt(Me.DataFine.Text) Then Exit Sub
        If IsNt(Me.DataTransazione.Text) Then Exit Sub


        ' The check fields are loaded first, and then RidimensionaCheckLoco is called.
        Call CaricaCheckField()
        Call RidimensionaCheckLoco()

    End Sub

End Class
