' Part of a form that works on the working table named by NomeTabellaGv, whose ticked rows
' (Spunta) hold balances per account, site and currency. Double-clicking a grid row passes that
' row's ids and the form's date range to the MovimentiFiltri_Pd form through shared module
' variables, then hides this form. CalcolaTotaliGV fills the totals labels from the ticked rows,
' and Button2GV empties the table and the C_ selection criteria. Button10GV validates currencies,
' description and dates, then posts a closing entry for each ticked row through ChiudiACurr or
' ChiudiAEuro and reloads the grid. The shared sql string, connection cn and recordsets rrcd0,
' rrcd1 and rrcd4 are reused across methods, so each must be closed before the next Open.
Option Strict Off
Option Explicit On
Partial Friend Class ChiusurPerFineEs
	Inherits System.Windows.Forms.Form
	
	Private Sub DataGridGV_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGridGV.DoubleClick
		' Any error, such as having no current row, moves on to the next statement instead of
		' leaving the handler.
		On Error Resume Next

        If DataGridGV Is Nothing Then
            Exit Sub

        End If


        ' Saves the scroll position and the selected row so the grid can be put back where it was
        ' when the user returns.
        PosStart1GV = DataGridGV.FirstDisplayedScrollingRowIndex 'TROVA RIGA INIZIALE PRIMA DI CLICK DQELLA FUTURA

        PosDgv1GV = DataGridGV.CurrentRow.Index

        ' The filter ids are zeroed first so that a null cell leaves 0 rather than a value from an
        ' earlier row; N_Badge and Id_SedeAmm are not read from the row and stay cleared.
        Id_conto = 0
        Id_gruppoMastro = 0
        Id_Fornitore = 0
        N_Badge = ""
        Id_Progetto = 0
        Id_SedeAmm = 0
        Id_SedeCompetenza = 0
        Id_Valuta = 0
        If IsNt(DataGridGV.Rows(DataGridGV.CurrentRow.Index).Cells("IdSedeCompetenza").Value) = False Then Id_SedeCompetenza = DataGridGV.Rows(DataGridGV.CurrentRow.Index).Cells("IdSedeCompetenza").Value
        If IsNt(DataGridGV.Rows(DataGridGV.CurrentRow.Index).Cells("IdValuta").Value) = False Then Id_Valuta = DataGridGV.Rows(DataGridGV.CurrentRow.Index).Cells("IdValuta").Value
        If IsNt(DataGridGV.Rows(DataGridGV.CurrentRow.Index).Cells("IDgruppo").Value) = False Then Id_gruppoMastro = DataGridGV.Rows(DataGridGV.CurrentRow.Index).Cells("idgruppo").Value
        If IsNt(DataGridGV.Rows(DataGridGV.CurrentRow.Index).Cells("IDContatto").Value) = False Then Id_Fornitore = DataGridGV.Rows(DataGridGV.CurrentRow.Index).Cells("IDContatto").Value
        If IsNt(DataGridGV.Rows(DataGridGV.CurrentRow.Index).Cells("IdConto").Value) = False Then Id_conto = DataGridGV.Rows(DataGridGV.CurrentRow.Index).Cells("IdConto").Value
        If IsNt(DataGridGV.Rows(DataGridGV.CurrentRow.Index).Cells("idprogettorendiconto").Value) = False Then Id_Progetto = DataGridGV.Rows(DataGridGV.CurrentRow.Index).Cells("idprogettorendiconto").Value

        Me.Cursor = Windows.Forms.Cursors.Help

        ' Opens the movements filter on the same period and with a fixed set of check boxes.
        MovimentiFiltri_Pd.DataInizio.Text = DataInizio.Text
		MovimentiFiltri_Pd.DataFine.Text = DataFine.Text
		MovimentiFiltri_Pd.Check13.CheckState = System.Windows.Forms.CheckState.Checked
		MovimentiFiltri_Pd.Check10.CheckState = System.Windows.Forms.CheckState.Checked
		MovimentiFiltri_Pd.Check7.CheckState = System.Windows.Forms.CheckState.Checked
		MovimentiFiltri_Pd.Check14.CheckState = System.Windows.Forms.CheckState.Checked
		MovimentiFiltri_Pd.Check15.CheckState = System.Windows.Forms.CheckState.Unchecked
		MovimentiFiltri_Pd.Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
        ' The ids are set before the form is loaded so that it can read them from the shared
        ' variables.
        TreatForms.LoadForm("MovimentiFiltri_Pd", True)
		Me.Hide()
		
		' Cleared again afterwards so the row's ids do not carry into later uses of the same
		' shared variables.
		Id_conto = 0
		Id_gruppoMastro = 0
		Id_Fornitore = 0
		N_Badge = ""
		Id_Progetto = 0
		Id_SedeAmm = 0
		Id_SedeCompetenza = 0
		Id_Valuta = 0
	End Sub
	
	Private Sub CalcolaTotaliGV()
		On Error Resume Next
        TDareGV.Text = FormatNumber(0, 2)
        TAvereGV.Text = FormatNumber(0, 2)
        SaldoGV.Text = FormatNumber(0, 2)
        BalanceGV.Text = FormatNumber(0, 2)
        TDareGV.Text = FormatNumber(0, 2)
        TAvereGV.Text = FormatNumber(0, 2)
        SaldoGV.Text = FormatNumber(0, 2)
        BalanceGV.Text = FormatNumber(0, 2)

        ' The first query sums only ticked rows whose currency is not C_ValutaDest, which are the
        ' rows Button10GV converts with ChiudiACurr.
        With rrcd1
            sql = "select sum(Importodepositi) as dare, sum(Importoprelievi) as avere from " & NomeTabellaGv
            sql &= vbCrLf & " WHERE Spunta = 1 "
            sql = sql & vbCrLf & " AND NOT  IdValuta =  " & C_ValutaDest
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            Dim DareCa As Double = 0 'ANDREBBE FATTO VEDERE IL TRAFPORTO PER CIACUNA VALUTA, MA PER SEMPLICITA' FACCIAMOUN SOMMATORIO
            Dim AvereCa As Double = 0
            Dim Saldo As Double = 0
            ' If dare is null, Saldo stays 0, so the balance shows minus the avere total. Example:
            ' dare 150 and avere 40 give a balance of 110.
            If .EOF = False Then
                If IsDBNull(.Fields("dare").Value) = False Then
                    Saldo = .Fields("dare").Value
                    DareCa = .Fields("dare").Value
                    TDareGV.Text = FormatNumber(Saldo, 2)
                End If

                If IsDBNull(.Fields("avere").Value) = False Then
                    AvereCa = .Fields("avere").Value
                    TAvereGV.Text = FormatNumber(AvereCa, 2)
                End If
            End If

            DareCa = Saldo - AvereCa
            BalanceGV.Text = FormatNumber(DareCa, 2)

            .Close()
        End With

        ' The second query covers all ticked rows in every currency, and its sign is avere minus
        ' dare, the reverse of BalanceGV.
        With rrcd1
            sql = "select sum(SaldoAvere-SaldoDare) as Saldo from " & NomeTabellaGv
            sql &= vbCrLf & " WHERE Spunta = 1 "
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF = False Then
                If IsDBNull(.Fields("Saldo").Value) = False Then SaldoGV.Text = FormatNumber(.Fields("Saldo").Value, 2)
            End If
            .Close()
        End With
	End Sub
	
	
	
	
	Private Sub DescrizioneGV_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DescrizioneGV.Enter
		With DescrizioneGV
			' Selects the whole text on entry so that typing replaces the description.
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub DescrizioneGV_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DescrizioneGV.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Enter (13) and Tab (9) are swallowed and move focus to DCOr, so Enter never reaches the
		' text box.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			On Error Resume Next
			DCOr.Focus()
		End If
	End Sub
	
	
	Private Sub Button2GV_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button2GV.Click
		If MsgBox(S_Ask_UnFlagtAll, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then Exit Sub
		' Removes every row of the working table, ticked or not, and then clears the account,
		' project and site criteria that filled it.
		sql = "Delete FROM " & NomeTabellaGv
		EseguiSqlComm(sql)
		
		C_ContoF = 0
        C_Progetto = 0
        C_Sede = 0
        RidimensionaGV()
        TDareGV.Text = FormatNumber(0, 2)
        TAvereGV.Text = FormatNumber(0, 2)
        SaldoGV.Text = FormatNumber(0, 2)
		
		On Error Resume Next
		
	End Sub
	
	Private Sub Button10GV_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button10GV.Click
		
        ' With no project, site or account chosen there is nothing to close, so the user is sent
        ' to pick a project.
        If IsNt(C_Progetto) = True And IsNt(C_Sede) = True And IsNt(C_ContoF) = True Then
            DcProgettoL.Focus()
        Else
            If MsgBox(S_Sicuro(), MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
            ' Each check either stops with a message and sets the shared Errore flag, or moves
            ' focus to the field to fill. Only when all checks pass is anything posted.
            If IsNt(C_ValutaOr) Then
                Errore = True
                MsgBox(S_SelCurr)
            Else
                If IsNt(C_ValutaDest) Then
                    Errore = True
                    MsgBox(S_SelCurr)
                Else
                    If IsNt(DescrizioneGV.Text) Then
                        DescrizioneGV.Focus()
                    Else
                        If IsNt(DataTransazione.Text) Then
                            DataTransazione.Focus()
                            Errore = True
                            MsgBox(S_SelProj)
                        Else
                            If IsNt(DataTransazione.Text) Or IsDate(DataTransazione.Text) = False Then
                                DataTransazione.Focus()
                                Errore = True
                                MsgBox(S_WrongDate)
                            Else
                                If IsNt(DataFine.Text) Or IsDate(DataFine.Text) = False Then
                                    Errore = True
                                    MsgBox(S_WrongDate)
                                    DataFine.Focus()
                                Else
                                    Dim Dal As Date
                                    Dim al As Date
                                    ' Both ends of the range come from DataTransazione, so
                                    ' ControllaDate checks that single date.
                                    Dal = CDate(DataTransazione.Text)
                                    al = CDate(DataTransazione.Text)
                                    If Not ControllaDate(Dal, al, 0, 0) Then
                                        Errore = True
                                        DataFine.Focus()
                                    Else
                                        ' The project value 10000001 needs a site, so without
                                        ' C_Sede the user is sent to the site list.
                                        If IsNt(C_Sede) And C_Progetto = 10000001 Then
                                            DCSede.Focus()
                                        Else
                                            ProgressBar1.Visible = True
                                            ' Inizio starts at 0. Together with Fine it is passed
                                            ' to each closing call and then to
                                            ' P_AggiornaLocoSerie.
                                            Inizio = 0
                                            sql = "select * from " & NomeTabellaGv & " where not spunta = 0"
                                            rrcd0.open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                                            If rrcd0.EOF = False Then
                                                ProgressBar1.Visible = True
                                                PassiBarra = 0
                                                PosizioneBarra = 0
                                                ' Moves to the last record so that RecordCount is
                                                ' known, then steps the bar by Maximum divided by
                                                ' the number of ticked rows.
                                                rrcd0.MoveLast()
                                                PassiBarra = ProgressBar1.Maximum / rrcd0.RecordCount
                                                rrcd0.MoveFirst()
                                            End If
                                            While rrcd0.EOF = False
                                                ' An error on one row does not stop the loop over
                                                ' the remaining rows.
                                                On Error Resume Next

                                                ' Each amount is taken as credit minus debit, which
                                                ' is prelievi minus depositi for Importo and Euro,
                                                ' and AValuta minus DValuta.
                                                Dim saldo As Double = rrcd0.Fields("SaldoAvere").Value - rrcd0.Fields("SaldoDare").Value
                                                Importo = rrcd0.Fields("importoprelievi").Value - rrcd0.Fields("importodepositi").Value
                                                Euro = rrcd0.Fields("europrelievi").Value - rrcd0.Fields("eurodepositi").Value
                                                DValuta = rrcd0.Fields("AValuta").Value - rrcd0.Fields("DValuta").Value
                                                nr_record = 0
                                                Dim Id_SedeC, Valuta As Double
                                                Id_SedeC = rrcd0.Fields("IdSedeCompetenza").Value
                                                Valuta = rrcd0.Fields("IdValuta").Value
                                                ' Rows in a foreign currency are closed into
                                                ' C_ValutaDest. rrcd4 is opened on partitadoppia
                                                ' filtered on IdTransazione = 0 for use by the
                                                ' closing call, and the site is passed as both
                                                ' source and target.
                                                If Valuta <> C_ValutaDest Then
                                                    Tbloutput1 = "select * from partitadoppia where IdTransazione =0"
                                                    rrcd4.open(Tbloutput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                                                    ChiudiACurr(Id_SedeC, Id_SedeC, Valuta, C_ValutaDest, Importo, saldo, Euro, DValuta, CDate(DataFine.Text), CDate(DataTransazione.Text), DescrizioneGV.Text, Me.Name, nr_record, Check2.CheckState, Inizio, Fine)
                                                    Nr_RecordTGV.Text = nr_record
                                                Else
                                                    ' Rows already in the destination currency are only
                                                    ' closed when they carry a euro amount and the
                                                    ' competence site differs from the administrative
                                                    ' site.
                                                    If Euro <> 0 And Not rrcd0.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeAmm").Value Then
                                                        If Not rrcd0.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeAmm").Value Then
                                                            Tbloutput1 = "select * from partitadoppia where IdTransazione =0"
                                                            rrcd4.open(Tbloutput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                                                            ChiudiAEuro(Id_SedeC, Id_SedeC, Valuta, Importo, Euro, DValuta, CDate(DataFine.Text), CDate(DataTransazione.Text), DescrizioneGV.Text, Me.Name, nr_record, Check2.CheckState, Inizio, Fine)
                                                            Nr_RecordTGV.Text = nr_record
                                                        End If
                                                    End If
                                                End If
                                                ' The bar wraps to 0 rather than overflow. Example:
                                                ' Maximum 100 with 4 rows steps 25, 50, 75, and then
                                                ' 75+25 is not below 100, so it resets to 0.
                                                If Convert.ToDouble(PosizioneBarra) + PassiBarra < ProgressBar1.Maximum Then
                                                    PosizioneBarra += PassiBarra
                                                Else
                                                    PosizioneBarra = 0
                                                End If
                                                ProgressBar1.Value() = PosizioneBarra
                                                rrcd0.MoveNext()
                                            End While
                                            rrcd0.Close()

                                            ' Run once after the loop, over the Inizio–Fine span
                                            ' gathered by the closing calls, for the global site.
                                            P_AggiornaLocoSerie(Inizio, Fine, Identificasede.Id_SedeGlobale)

                                            ProgressBar1.Visible = False
                                            ' Reloads the grid so that it shows the state after
                                            ' posting.
                                            CaricaChiusureNEWGV()

                                            Me.Cursor = Windows.Forms.Cursors.Default
                                            Exit Sub

                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If




            Exit Sub
        End If
    End Sub

End Class
