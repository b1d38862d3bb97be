' Closes balance-sheet accounts through a scratch table, named "ChiusuraOng" plus the machine
' name, that the Load handler drops and rebuilds, and that the grid handlers then update row by
' row through the idtransazione key and the Spunta flag. DataCombo2 lists the accounts to close,
' and its function keys reload that list in other orders and with other filters. DataReg holds the
' registration date, which is checked on Enter against a fixed project id and then against the
' project of every flagged row in the StringaExportDataGrid1 recordset. The handlers share
' module-level state such as sql, NomeTabella, C_Conto, C_Sede, Id_Progetto, PosStart1 and
' PosDgv1, so the Load handler must run before any grid edit writes to NomeTabella.
Partial Friend Class ChiusuraPatrimoniali
    Inherits System.Windows.Forms.Form

    Private Sub DataCombo2_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataCombo2.KeyUp
        ' Shift compares as 0 when it is not held, so each branch only fires for the bare key. F7
        ' and F8 list only accounts that appear in ContaPatrimonialiOng, labelled code-first and
        ' name-first respectively.
        If eventArgs.KeyCode = Keys.F7 And eventArgs.Shift = 0 Then
            sql = "SELECT     P.IdConto, P.ContoReport + ' ' + P.NomeConto AS nomeconto"
            sql = sql & vbCrLf & " FROM conti AS P "
            sql = sql & vbCrLf & " where exists (select idconto "
            sql = sql & vbCrLf & "  from ContaPatrimonialiOng where ContaPatrimonialiOng.idconto = P.IdConto)"
            sql = sql & vbCrLf & " order by  P.ContoReport + ' ' + P.NomeConto"
            CaricaCB(DataCombo2, sql, "nomeconto", "IdConto")
            ' This stays in effect for the rest of the handler, so if C_Conto cannot be looked up
            ' the combo keeps its reloaded contents and no error is raised.
            On Error Resume Next
            DataCombo2.Text = CaricaValore("conti", "ContoReport + ' ' + NomeConto", "idconto", C_Conto)
        End If
        If eventArgs.KeyCode = Keys.F8 And eventArgs.Shift = 0 Then
            sql = "SELECT     P.IdConto, P.NomeConto + ' ' +  P.ContoReport AS nomeconto"
            sql = sql & vbCrLf & " FROM conti AS P "
            sql = sql & vbCrLf & " where exists (select idconto "
            sql = sql & vbCrLf & "  from ContaPatrimonialiOng where ContaPatrimonialiOng.idconto = P.IdConto)"
            sql = sql & vbCrLf & " order by  P.NomeConto + ' ' +  P.ContoReport"
            CaricaCB(DataCombo2, sql, "nomeconto", "IdConto")
            On Error Resume Next
            DataCombo2.Text = CaricaValore("conti", "NomeConto + ' ' + ContoReport", "idconto", C_Conto)
        End If
        ' F3 adds, through the Union, accounts with idmastro 2 or 3 that are not in
        ' ContaPatrimonialiOng but have postings in partitadoppia whose administrative and
        ' competence sites differ and whose net balance is nonzero. For example, euro deposits 100
        ' and withdrawals 100 with currency deposits 50 and withdrawals 40 still qualifies,
        ' because the currency net is 10.
        If eventArgs.KeyCode = Keys.F3 And eventArgs.Shift = 0 Then

            sql = "SELECT     P.IdConto, P.ContoReport + ' ' + P.NomeConto AS nomeconto"
            sql = sql & vbCrLf & " FROM conti AS P "
            sql = sql & vbCrLf & " where exists (select idconto "
            sql = sql & vbCrLf & "  from ContaPatrimonialiOng where ContaPatrimonialiOng.idconto = P.IdConto)"
            sql = sql & vbCrLf & " Union"
            sql = sql & vbCrLf & " SELECT     C.IdConto, C.ContoReport + ' ' + C.NomeConto AS nomeconto"
            sql = sql & vbCrLf & " FROM        conti AS C "
            sql = sql & vbCrLf & " where exists (select idconto From "
            sql = sql & vbCrLf & " partitadoppia AS P "
            sql = sql & vbCrLf & " where idconto = C.IdConto"
            sql = sql & vbCrLf & " and  (NOT (IdSedeAmm = IdSedeCompetenza))    "
            sql = sql & vbCrLf & " GROUP BY IDConto"
            sql = sql & vbCrLf & " HAVING      (NOT (SUM(EuroDepositi - EuroPrelievi) = 0) OR NOT (SUM(ImportoDepositi - ImportoPrelievi) = 0)) "
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " AND "
            sql = sql & vbCrLf & " (c.idmastro between 2 and 3)"
            sql = sql & vbCrLf & "   AND (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT     idconto"
            sql = sql & vbCrLf & " From ContaPatrimonialiOng"
            sql = sql & vbCrLf & " WHERE      (idconto = C.IDConto)))"
            sql = sql & vbCrLf & " order by Nomeconto"

            CaricaCB(DataCombo2, sql, "nomeconto", "IdConto")
            On Error Resume Next
            DataCombo2.Text = CaricaValore("conti", "ContoReport + ' ' + NomeConto", "idconto", C_Conto)
        End If
        ' F10 applies the same filter as F3 but builds the label as name then code and orders by
        ' that label, matching the F8 ordering.
        If eventArgs.KeyCode = Keys.F10 And eventArgs.Shift = 0 Then
            sql = "SELECT     "
            sql = sql & vbCrLf & " P.IdConto as idconto, "
            sql = sql & vbCrLf & " P.NomeConto + ' ' +  P.ContoReport AS nomeconto"
            sql = sql & vbCrLf & " FROM conti AS P "
            sql = sql & vbCrLf & " where exists (select idconto "
            sql = sql & vbCrLf & "  from ContaPatrimonialiOng where ContaPatrimonialiOng.idconto = P.IdConto)"
            sql = sql & vbCrLf & " Union"
            sql = sql & vbCrLf & " SELECT     "
            sql = sql & vbCrLf & " C.IdConto, C.NomeConto + ' ' +  C.ContoReport AS nomeconto"
            sql = sql & vbCrLf & " FROM        conti AS C "
            sql = sql & vbCrLf & " where exists (select idconto from partitadoppia AS P "
            sql = sql & vbCrLf & " where idconto = C.IdConto"
            sql = sql & vbCrLf & " and    (NOT (IdSedeAmm = IdSedeCompetenza)) "
            sql = sql & vbCrLf & "  "
            sql = sql & vbCrLf & " GROUP BY IDConto"
            sql = sql & vbCrLf & " HAVING  (NOT (SUM(EuroDepositi - EuroPrelievi) = 0) OR NOT (SUM(ImportoDepositi - ImportoPrelievi) = 0))"
            sql = sql & vbCrLf & " ) "
            sql = sql & vbCrLf & " AND "
            sql = sql & vbCrLf & " (c.idmastro between 2 and 3)"
            sql = sql & vbCrLf & "   AND (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT     idconto"
            sql = sql & vbCrLf & "       From ContaPatrimonialiOng"
            sql = sql & vbCrLf & " WHERE      (idconto = C.IDConto)))"
            sql = sql & vbCrLf & " order by Nomeconto"

            CaricaCB(DataCombo2, sql, "nomeconto", "IdConto")
            On Error Resume Next
            DataCombo2.Text = CaricaValore("conti", "NomeConto + ' ' + ContoReport", "idconto", C_Conto)
        End If
    End Sub

    ''' <summary>
    ''' Only clicks on the column named "spunta" (case-insensitive) count. The value from
    ''' ControllaCheckCell is written straight to the scratch table for the clicked row's
    ''' idtransazione, then Ridimensiona runs.
    ''' </summary>
    Private Sub DataGrid1_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGrid1.CellMouseClick
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        Dim k2 As String
        k2 = DataGrid1.Columns(e.ColumnIndex).Name
        If LCase(k2) <> "spunta" Then Exit Sub
        Dim oldvalue As Integer

        oldvalue = ControllaCheckCell(DataGrid1, e.ColumnIndex)
        ' The first visible row and the current row are stored in the shared position fields
        ' before the table is rewritten.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index

        N_riga = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idtransazione").Value
        sql = "update " & NomeTabella & " set spunta = " & oldvalue
        sql = sql & vbCrLf & "  where idtransazione = " & N_riga
        EseguiSqlComm(sql)

        Ridimensiona()
    End Sub
    ''' <summary>
    ''' The scroll and current-row positions are captured on every key release, before any branch
    ''' runs.
    ''' </summary>
    Private Sub DataGrid1_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        If eventArgs.KeyCode = Keys.F12 Then
            ' The template height is set as well, so rows added later also get height 19, not just
            ' the existing ones.
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
            Exit Sub
        End If
        On Error Resume Next
        If eventArgs.KeyCode = Keys.C And eventArgs.Control Then
            Exit Sub
        End If
        ' And binds tighter than Or, so this matches Ctrl+[ or F3 with any modifiers, and it only
        ' shows the help text for the select/unselect shortcuts.
        If eventArgs.Control And eventArgs.KeyCode = Keys.OemOpenBrackets Or eventArgs.KeyCode = Keys.F3 Then
            MsgBox(S_InfoCtrlZ_SelectAll & vbCrLf & S_InfoCtrlX_UnSelectAll)
            Exit Sub
        End If
        ' Ctrl+X clears Spunta on every grid row after confirmation, issuing one UPDATE per row by
        ' idtransazione. With zero rows the loop ends at once, because C_rig starts equal to
        ' Rows.Count.
        If eventArgs.Control And eventArgs.KeyCode = Keys.X Then
            If MsgBox(S_Ask_UnFlagtAll, MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.No Then Exit Sub
            C_rig = 0
            Do Until C_rig = DataGrid1.Rows.Count
                DataGrid1.Rows(C_rig).Selected = True
                N_riga = DataGrid1.Rows(C_rig).Cells("idtransazione").Value
                sql = "update " & NomeTabella & " set spunta = 0 where idtransazione = " & N_riga
                EseguiSqlComm(sql)
                DataGrid1.Rows(C_rig).Selected = True
                C_rig = C_rig + 1
            Loop
            On Error Resume Next
            Ridimensiona()
        End If
        ' Ctrl+Z is the mirror of Ctrl+X and sets Spunta to 1 on every row.
        If eventArgs.Control And eventArgs.KeyCode = Keys.Z Then
            If MsgBox(S_Ask_FlagAll, MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.No Then Exit Sub
            C_rig = 0
            Do Until C_rig = DataGrid1.Rows.Count
                DataGrid1.Rows(C_rig).Selected = True
                N_riga = DataGrid1.Rows(C_rig).Cells("idtransazione").Value
                sql = "update " & NomeTabella & " set spunta = 1 where idtransazione = " & N_riga
                EseguiSqlComm(sql)
                DataGrid1.Rows(C_rig).Selected = True
                C_rig = C_rig + 1
            Loop
            On Error Resume Next
            Ridimensiona()
        End If
    End Sub

    ''' <summary>
    ''' An empty date field is filled with today's date, and the whole text is selected so typing
    ''' replaces it.
    ''' </summary>
    Private Sub Datareg_Enter(eventSender As Object, eventArgs As EventArgs) Handles DataReg.Enter
        If IsNt(DataReg.Text) Then DataReg.Text = Today

        With DataReg
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' On Enter the date is normalised by Formatta_data, which reports validity through valida. An
    ''' invalid date keeps focus here with the text selected, while a valid one is written back in
    ''' its formatted form.
    ''' </summary>
    Private Sub Datareg_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles DataReg.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If (KeyAscii = 13) Then
            If IsNt(DataReg.Text) Then GoTo esci
            Val_Data = DataReg.Text
            Formatta_data(Val_Data, valida)
            If valida = False Then
                With DataReg
                    .Select(0, Len(.Text))
                End With
                DataReg.Focus()
            Else
                DataReg.Text = Val_Data
                On Error Resume Next
                PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
                PosDgv1 = 0
                PosDgv1 = DataGrid1.CurrentRow.Index

                ' A first ControllaDate check runs against this fixed project id, with the typed
                ' date as both bounds, before any flagged row is examined.
                Id_Progetto = 10000001

                If Not ControllaDate(CDate(DataReg.Text), CDate(DataReg.Text), Id_Progetto, 0) Then
                    MsgBox(S_WrongDate)
                    DataReg.Focus()
                    GoTo esci
                End If

                ' Each row of the StringaExportDataGrid1 query is scanned, and a flagged row
                ' (Spunta read as -1) whose idprogettorendiconto rejects the date stops the scan.
                ' That project's titolobreve is shown and the recordset is closed before leaving.
                With rrcd3
                    .Open(StringaExportDataGrid1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    Do While Not .EOF

                        Id_Progetto = rrcd3.Fields("idprogettorendiconto").Value

                        If .Fields("Spunta").Value = -1 And Not ControllaDate(CDate(DataReg.Text), CDate(DataReg.Text), Id_Progetto, 0) Then
                            MsgBox(S_WrongDate & " " & rrcd3.Fields("titolobreve").Value)
                            DataReg.Focus()
                            .Close()
                            Exit Sub
                        End If
                        .MoveNext()
                    Loop
                    .Close()
                End With
            End If

            ' Focus moves on to Command1 only when a date was entered; an empty field jumps
            ' straight to esci.
            Command1.Focus()
        End If
esci:
        ' KeyAscii is never set to 0 in this handler, so the key is always passed through
        ' unchanged.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub

    Private Sub DcProgettoL_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DcProgettoL.KeyUp
        ' Delete without Shift clears the selected project id kept in C_Progetto.
        If eventArgs.KeyCode = Keys.Delete And eventArgs.Shift = 0 Then C_Progetto = 0
    End Sub

    ''' <summary>
    ''' The committed site id goes into C_Sede, then focus moves on to the account combo.
    ''' </summary>
    Private Sub DCSede_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCSede.SelectionChangeCommitted
        If DCSede.SelectedValue Is Nothing Then Exit Sub
        C_Sede = DCSede.SelectedValue
        DCSede.Text = DCSede.GetItemText(DCSede.SelectedItem)
        DCSede.Focus()
        DataCombo2.Focus()
    End Sub
    ''' <summary>
    ''' The site combo can only be entered once Data holds a valid date; otherwise focus is sent
    ''' back to Data.
    ''' </summary>
    Private Sub DCSede_Enter(eventSender As Object, eventArgs As EventArgs) Handles DCSede.Enter
        If IsNt(Data.Text) Then
            Data.Focus()
            Exit Sub
        End If
        If Not IsDate(Data.Text) Then
            MsgBox(S_WrongDate)
            Data.Focus()
            Exit Sub

        End If
        With DCSede
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub DCSede_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles DCSede.KeyPress

        ' Keys.Enter is 13, so this compares against a carriage return. The displayed text is then
        ' reloaded from elencosedi for the stored C_Sede, undoing any partial typing.
        If Asc(e.KeyChar) <> System.Windows.Forms.Keys.Enter Then Exit Sub
        If Not IsNt(C_Sede) Then DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
        DataCombo2.Focus()
    End Sub
    Private Sub DCSede_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DCSede.KeyUp
        ' Delete clears the site filter and calls CaricaChiusure.
        If eventArgs.KeyCode = Keys.Delete And IsNt(eventArgs.Shift) Then
            C_Sede = 0
            CaricaChiusure()
            If IsNt(Data.Text) Then Exit Sub
            If IsNt(C_Conto) Then Exit Sub
        End If
    End Sub

    Private Sub Descrizione_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles Descrizione.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Both Enter (13) and Tab (9) send focus to Command1.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            On Error Resume Next
            Command1.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub

    Private Sub ChiusuraPatrimoniali_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load

        C_Progetto = 0
        ' The project combo is filled before the error handler is turned on, so a failure here is
        ' not suppressed.
        CaricaCB(DcProgettoL, "SELECT ID, titolobreve From progetti ORDER BY Titolobreve", "TitoloBreve", "id")
        On Error Resume Next
        If F_UsaCaEconomico() Then Check2.CheckState = CheckState.Checked

        ComboLingua.Visible = False
        ComboLingua.Text = Id_LinguaClient
        TraduciFormChiusuraPatrimoniali()

        On Error Resume Next
        CaricaDcSedi()

        ' The scratch table name includes NomePc, so each workstation gets its own table. The drop
        ' fails harmlessly under On Error Resume Next when the table does not exist yet.
        NomeTabella = "ChiusuraOng" & NomePc
        cn.Execute("drop table " & NomeTabella)
        sql = "CREATE TABLE [" & NomeTabella & "] ("
        sql = sql & vbCrLf & "  [IDTransazione] [int] IDENTITY (1, 1) NOT NULL ,"
        sql = sql & vbCrLf & "  [idgruppo] [int] NULL ,"
        sql = sql & vbCrLf & "  [IDConto] [int] NULL ,"
        sql = sql & vbCrLf & "  [IDContatto] [int] NULL ,"
        sql = sql & vbCrLf & "  [IdValuta] [int] NULL ,"
        sql = sql & vbCrLf & "  [ImportoDepositi] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [ImportoPrelievi] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [EuroDepositi] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [EuroPrelievi] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [DValuta] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [AValuta] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [IdProgetto] [int] NULL ,"
        ' Spunta is a non-null bit that defaults to 0, so new rows start unflagged. IDTransazione
        ' is the identity key that every grid UPDATE uses.
        sql = sql & vbCrLf & "  [Spunta] [Bit] not NULL default '0' ,"
        sql = sql & vbCrLf & "  [idprogettorendiconto] [int] NULL ,"
        sql = sql & vbCrLf & "  [IdSedeCompetenza] [int] NULL,"
        sql = sql & vbCrLf & "  [IdSedeamm] [int] NULL,"
        sql = sql & vbCrLf & "  [Badge] nvarchar(20) NULL"
        sql = sql & vbCrLf & ") "
        EseguiSqlComm(sql)

        ' The closing date defaults to the last day of the year after the year of LaDataDef.
        Data.Text = "31/12/" & CStr(Year(LaDataDef()) + 1)


        On Error Resume Next

        ' The join with GROUP BY yields each account once even if ContaPatrimonialiOng has several
        ' rows for it. That is the same set the F7 key gives through EXISTS.
        sql = "SELECT     P.IdConto, P.ContoReport + ' ' + P.NomeConto AS nomeconto"
        sql = sql & vbCrLf & " FROM        conti AS P INNER JOIN"
        sql = sql & vbCrLf & " ContaPatrimonialiOng ON ContaPatrimonialiOng.idconto = P.IdConto"
        sql = sql & vbCrLf & " GROUP BY P.IdConto, P.ContoReport + ' ' + P.NomeConto"
        sql = sql & vbCrLf & " order by  P.ContoReport + ' ' + P.NomeConto"


        CaricaCB(DataCombo2, sql, "nomeconto", "IdConto")
        On Error Resume Next

        CalcolaTotali()
        ' The economic transitory account is checked first; if it is set, the patrimonial one is
        ' checked next, and a missing one of either kind closes the form straight from Load.
        If IsNt(F_IdContoTransitorioE) Then
            MsgBox(S_WarnTransitorioEco)
            Me.Close()
        Else
            If IsNt(F_IdContoTransitorio()) Then
                MsgBox(S_WarnTransitorioPatr)
                Me.Close()
            End If
        End If


    End Sub
    Private Sub ChiusuraPatrimoniali_FormClosed(eventSender As Object, eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        On Error Resume Next
        ' The shared project id is reset to 0 before returning through Back_Form, so a value left
        ' over from the date checks does not carry over.
        Id_Progetto = 0
        Back_Form()
    End Sub

End Class
