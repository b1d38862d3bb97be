' Registers exchange-difference postings from the selected rows of the work table NomeTabella and
' lets the user pick those rows in DGADataGrid1. The DGACommand3 handler checks the form and the
' date, then reads each selected row into rrcd0. For each row it works out importo and Euro, opens
' rrcd4 on partitadoppia and calls DGAChiudiSaldi. DGAChiudiSaldi writes two opposite rows under
' one new transaction number and closes rrcd4, raising any error back to the handler. A row is
' deleted from the work table only when its posting left Err.Number at 0, and the handler reports
' the posted range.
Imports ADODB

Partial Friend Class DifferenzeCambiRegistra
    Inherits System.Windows.Forms.Form


	''' <summary>
	''' Reads the current row of rrcd0 and the shared importo, Euro, DValuta and CP_Conto, and needs
	''' rrcd4 already open. It closes rrcd4 on every path, so the caller must reopen it for each
	''' row.
	''' </summary>
	Private Sub DGAChiudiSaldi(ByRef C_Progetto As Double, ByRef C_Sede As Double, ByRef C_SedeAmm As Double, ByRef C_Valuta As Double)

		' When IsNt holds for both Euro and importo, nothing is posted, but rrcd4 is still closed
		' so the next row can reopen it.
		If IsNt(Euro) And IsNt(importo) Then
			rrcd4.Close()
			Exit Sub
		End If

		' Any error shows its message, drops the pending entry, closes rrcd4 and is passed on
		' to the caller.
		On Error GoTo DiErr1
		' Both rows written below share the iii value left by this call, and that value is also
		' shown in DGANr_Record.
		Call AggiornaProgressivoPrimaNota(iii)
		DGANr_Record.Text = iii
		Sede_Passaggio = Id_SedeGlobale 


		' Inizio is set only when IsNt holds for it, while Fine follows every new number; the
		' caller reports the two as the posted range.
		If IsNt(Inizio) Then Inizio = iii
		N_TransL1 = iii
		Fine = iii

		With rrcd4
			' First leg: the amounts go on the deposit side of CP_Conto, and the group and project
			' come from that account's links.
			.AddNew()
			.Fields("idsede").Value = Id_SedeGlobale
			.Fields("numerotransazione").Value = iii
			.Fields("dataTransazione").Value = DataTransazione.Text
			.Fields("DataReport").Value = DataTransazione.Text
			.Fields("Description").Value = DGADescrizione.Text
			.Fields("Ref_Nr").Value = ""
			.Fields("idContatto").Value = 0
			.Fields("idconto").Value = CP_Conto
			.Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
			' Badge is copied only for accounts where F_UsaBadge is true.
			If F_UsaBadge(.Fields("idconto").Value) Then
				.Fields("Badge").Value = rrcd0.Fields("Badge").Value
			End If
			.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
			.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
			.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
			.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
			.Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
			.Fields("Spunta").Value = 0
			.Fields("Correzione").Value = 0
			.Fields("Definito").Value = True

			.Fields("importodepositi").Value = 0
			.Fields("importoprelievi").Value = 0
			.Fields("eurodepositi").Value = 0
			.Fields("europrelievi").Value = 0
			.Fields("DValuta").Value = 0
			.Fields("AValuta").Value = 0
			.Fields("Darerendiconto").Value = 0
			.Fields("AvereRendiconto").Value = 0

			' All amount fields are zeroed first, so any field the sign checks below do not touch
			' stays 0.
			.Fields("importodepositi").Value = importo
			.Fields("importoprelievi").Value = 0
			.Fields("eurodepositi").Value = Euro
			.Fields("europrelievi").Value = 0
			.Fields("DValuta").Value = 0
			.Fields("AValuta").Value = 0
			' A negative amount moves to the opposite side as a positive one. For example, Euro =
			' -12.50 ends as eurodepositi 0 and europrelievi 12.50.
			If .Fields("europrelievi").Value < 0 Then
				.Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
				.Fields("europrelievi").Value = 0
			End If
			If .Fields("eurodepositi").Value < 0 Then
				.Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
				.Fields("eurodepositi").Value = 0
			End If
			If .Fields("importoprelievi").Value < 0 Then
				.Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
				.Fields("importoprelievi").Value = 0
			End If
			If .Fields("importodepositi").Value < 0 Then
				.Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
				.Fields("importodepositi").Value = 0
			End If

			' When IdValuta is 1001, the currency amounts are overwritten with the already
			' normalised euro amounts, so both pairs match.
			If .Fields("IdValuta").Value = 1001 Then
				.Fields("importodepositi").Value = .Fields("eurodepositi").Value
				.Fields("importoprelievi").Value = .Fields("europrelievi").Value
			End If
			.Fields("Darerendiconto").Value = 0
			.Fields("AvereRendiconto").Value = 0

			' IsoValuta comes from the report currency of the row's project, not from IdValuta,
			' and TassoCambio is fixed at 1.
			.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))

			.Fields("TassoCambio").Value = 1


		End With

		' Saves the first leg before the second AddNew starts a new pending row.
		Cn_rcd1Update(rrcd4) ' aggiorna il data recordset    

		With rrcd4
			' Second leg: it uses the row's own account and mirrors the first leg on the
			' withdrawal side. For example, importo 100 and Euro 90 give deposits 100/90 on
			' CP_Conto and withdrawals 100/90 here.
			.AddNew()
			.Fields("idsede").Value = Id_SedeGlobale
			.Fields("numerotransazione").Value = iii
			.Fields("dataTransazione").Value = DataTransazione.Text
			.Fields("DataReport").Value = DataTransazione.Text
			.Fields("Description").Value = DGADescrizione.Text
			.Fields("Ref_Nr").Value = ""
			.Fields("idconto").Value = rrcd0.Fields("idconto").Value
			.Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
			.Fields("idContatto").Value = 0
			' The contact is carried over only when it is not null and F_Anagrafica is true for
			' the account.
			If Not IsNt(rrcd0.Fields("idContatto").Value) And F_Anagrafica(.Fields("idconto").Value) Then
				.Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
			End If
			If F_UsaBadge(.Fields("idconto").Value) Then
				.Fields("Badge").Value = rrcd0.Fields("Badge").Value
			End If
			.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
			.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
			.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
			.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
			.Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
			.Fields("Spunta").Value = 0
			.Fields("Correzione").Value = 0
			.Fields("Definito").Value = True
			.Fields("importodepositi").Value = 0
			.Fields("importoprelievi").Value = 0
			.Fields("eurodepositi").Value = 0
			.Fields("europrelievi").Value = 0
			.Fields("DValuta").Value = 0
			.Fields("AValuta").Value = 0
			.Fields("Darerendiconto").Value = 0
			.Fields("AvereRendiconto").Value = 0

			.Fields("importodepositi").Value = 0
			.Fields("importoprelievi").Value = importo
			.Fields("eurodepositi").Value = 0
			.Fields("europrelievi").Value = Euro
			' DValuta fills AValuta, and the same sign swap then runs on the DValuta/AValuta pair.
			.Fields("AValuta").Value = DValuta
			If .Fields("europrelievi").Value < 0 Then
				.Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
				.Fields("europrelievi").Value = 0
			End If
			If .Fields("eurodepositi").Value < 0 Then
				.Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
				.Fields("eurodepositi").Value = 0
			End If
			If .Fields("importoprelievi").Value < 0 Then
				.Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
				.Fields("importoprelievi").Value = 0
			End If
			If .Fields("importodepositi").Value < 0 Then
				.Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
				.Fields("importodepositi").Value = 0
			End If

			If .Fields("AValuta").Value < 0 Then
				.Fields("DValuta").Value = .Fields("AValuta").Value * -1
				.Fields("AValuta").Value = 0
			End If
			If .Fields("DValuta").Value < 0 Then
				.Fields("AValuta").Value = .Fields("DValuta").Value * -1
				.Fields("DValuta").Value = 0
			End If
			If .Fields("IdValuta").Value = 1001 Then
				.Fields("importodepositi").Value = .Fields("eurodepositi").Value
				.Fields("importoprelievi").Value = .Fields("europrelievi").Value
			End If
			.Fields("Darerendiconto").Value = 0
			.Fields("AvereRendiconto").Value = 0

			.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))

			.Fields("TassoCambio").Value = 1


		End With

		Cn_rcd1Update(rrcd4) ' aggiorna il data recordset    
		rrcd4.Close()

		' Runs after both legs are saved and rrcd4 is closed, using the same transaction number
		' and site.
		Call P_AggiornaLoco(iii, Id_SedeGlobale)

		Exit Sub


DiErr1: MsgBox(Err.Description)
		' The error number and text are saved before CancelUpdate and Close, which could reset
		' Err. Re-raising them makes the caller's Err.Number nonzero, so the source row is not
		' deleted.
		Dim NrErr As Integer = Err.Number
		Dim DescErr As String = Err.Description
		If rrcd4.State <> ObjectStateEnum.adStateClosed Then
			If rrcd4.EditMode <> EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
			rrcd4.Close()
		End If
		Err.Raise(NrErr, , DescErr)

	End Sub

	''' <summary>
	''' Resets N_riga unless an earlier validation set Errore.
	''' </summary>
	Private Sub DGAPrepara_inserimento()

		If Errore Then Exit Sub
		N_riga = 0
    End Sub
    Private Sub DGACommand3_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles DGACommand3.Click


        ' Each failed check sets Errore and moves focus to the control to fix; an empty
        ' description gives no message.
        If IsNt(DGADescrizione.Text) Then
            Errore = True
            DGADescrizione.Focus()
            Exit Sub
        End If

        If IsNt(DataFine.Text) Or Not IsDate(DataFine.Text) Then
            Errore = True
            MsgBox(S_WrongDate)
            DataFine.Focus()
            Exit Sub
        End If

        If IsNt(DataTransazione.Text) Or Not IsDate(DataTransazione.Text) Then
            Errore = True
            MsgBox(S_WrongDate)
            DataTransazione.Focus()
            Exit Sub
        End If

        If IsNt(DataFine.Text) Or Not IsDate(DataFine.Text) Then
            Errore = True
            MsgBox(S_WrongDate)
            DataFine.Focus()
            Exit Sub
        End If

        If IsNt(DataInizio.Text) Or Not IsDate(DataInizio.Text) Then
            Errore = True
            MsgBox(S_WrongDate)
            DataInizio.Focus()
            Exit Sub
        End If

        If IsNt(DataTransazione.Text) Or Not IsDate(DataTransazione.Text) Then
            Errore = True
            MsgBox(S_WrongDate)
            DataFine.Focus()
            Exit Sub
        End If

        ' From here errors do not stop the loop; the Err.Number test before Delete decides what
        ' happens to each row.
        On Error Resume Next

        iii = 0
        Inizio = 0
        Fine = 0

        ' The transaction date is passed as both the start and the end of the range being checked.
        Dim da As Date = CDate(DataTransazione.Text)
        Dim a As Date = CDate(DataTransazione.Text)
        Dim sede As Double = 10000001
        If ControllaDate(da, a, sede, Id_SedeGlobale) = False Then
            Exit Sub
        End If

        SalvaSC = True
        SalvaSA = False

        Inizio = 0


        ProgressBar1.Visible = True


        ' Only rows marked with Sel = 1 are read. DGACheck4 chooses between rows with Curr = 0 and
        ' rows with a nonzero Curr.
        sql = "select * from " & NomeTabella & " where Sel = 1 "
        If DGACheck4.Checked = True Then
            sql = sql & " and  " & NomeTabella & ".Curr  =0 "
        Else
            sql = sql & " and  NOT " & NomeTabella & ".Curr  =0 "
        End If

        sql = sql & " order by idConto"


        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' With no selected rows, the recordsets are closed and the form resets without any
        ' message.
        If rrcd0.EOF Then
            Call Close_rrcd()
            DGAPrepara_inserimento()
            Exit Sub
        End If
        ' MoveLast is done before reading RecordCount so the count is filled in. For example,
        ' Maximum 100 and 8 rows give steps of 12.5.
        rrcd0.MoveLast()
        PassiBarra = ProgressBar1.Maximum / rrcd0.RecordCount
        PosizioneBarra = 0

        rrcd0.MoveFirst()

        Do
            If rrcd0.EOF Then Exit Do
            C_Valuta = rrcd0.Fields("IdValuta").Value
            C_Progetto = rrcd0.Fields("idprogettorendiconto").Value
            C_Comp = rrcd0.Fields("IdSedeCompetenza").Value
            C_Amm = rrcd0.Fields("IdSedeAMM").Value

            'importo originario della transazione
            If IsNt(rrcd0.Fields("Curr").Value) And IsNt(rrcd0.Fields("Euro").Value) Then GoTo UltimoCliente Else importo = rrcd0.Fields("Curr").Value

            ' Rows where Curr and Euro are both null jump to UltimoCliente above. Euro is read
            ' from the row when importo is 0, when DGACheck4 is checked, or when IdValuta is 1001;
            ' otherwise it is converted.
            If importo = 0 Or DGACheck4.Checked = True Then
                Euro = rrcd0.Fields("euro").Value
            Else

                If C_Valuta = 1001 Then
                    Euro = rrcd0.Fields("euro").Value
                Else
                    Dim Tasso As Double
                    ' The rate is looked up for the ISO code and for the month and year of the
                    ' transaction date, and a null rate becomes 1. The ×100000 scaling cancels
                    ' out, so for example importo 1000 at rate 1.25 gives Euro 800.00.
                    Tasso = F_TassoInforEuroP(F_ValutaIso(C_Valuta), Month(CDate(DataTransazione.Text)), Year(CDate(DataTransazione.Text)))
                    If IsNt(Tasso) Then Tasso = 1
                    Tasso = Tasso * 100000
                    Euro = Math.Round((importo * 100000) / Tasso, 2)
                    If IsNt(Euro) Then Euro = 0.01
                End If

            End If

            ' Err is cleared so the Delete check reflects only this row's posting.
            Err.Clear()
            Tbloutput1 = "select * from partitadoppia where idtransazione =0"
            rrcd4.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            Call DGAChiudiSaldi(C_Progetto, C_Comp, C_Amm, C_Valuta)
UltimoCliente:
            ' The bar goes back to 0 whenever the next step would reach Maximum.
            If (PosizioneBarra + PassiBarra) < ProgressBar1.Maximum Then
                PosizioneBarra += PassiBarra
            Else
                PosizioneBarra = 0
            End If
            ProgressBar1.Value = PosizioneBarra

            ' A failed posting leaves its row in the table, so it can be tried again.
            If Err.Number = 0 Then rrcd0.Delete()
            rrcd0.MoveNext()
        Loop


        Call Close_rrcd()


        MsgBox(S_InfoRegTra() & Inizio & S_InfoAnd() & Fine) : Sede_Passaggio = 0 'annulla origine trasazione passata
        ProgressBar1.Visible = False

        Call DGAPrepara_inserimento()

        Call DGACalcolaTotali()

        Call DGARidimensiona()


    End Sub
	
	
    ''' <summary>
    ''' Sets C_Sede to 0, reloads the rows through DGACaricaChiusure, then recomputes totals and
    ''' layout.
    ''' </summary>
    Private Sub DGACommand9_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles DGACommand9.Click

        C_Sede = 0
        Call DGACaricaChiusure()

        Call DGACalcolaTotali()

        Call DGARidimensiona()
    End Sub
	
	
    ''' <summary>
    ''' PosDgv1 is set to 0 first so that it stays 0 if reading CurrentRow fails under Resume Next.
    ''' The clicked row's account goes into C_ContoF.
    ''' </summary>
    Private Sub DGADataGrid1_DoubleClick(sender As Object, e As System.EventArgs) Handles DGADataGrid1.DoubleClick

        On Error Resume Next
        If IsNt(DGADataGrid1.Rows.Count) Then Exit Sub
        PosStart1 = DGADataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DGADataGrid1.CurrentRow.Index

        C_ContoF = DGADataGrid1.Rows(DGADataGrid1.CurrentRow.Index).Cells("idconto").Value

    End Sub
	
	
    Private Sub DGADataGrid1_CellMouseClick(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DGADataGrid1.CellMouseClick

        Dim Stato As String
        Dim FrameName As String

        On Error Resume Next

        If DGADataGrid1 Is Nothing Then Exit Sub
        If IsNt(DGADataGrid1.Rows.Count) Then Exit Sub

        FrameName = DGADataGrid1.Columns(e.ColumnIndex).Name ' .col
        ' LCase makes the column match case-insensitive; only the Sel column does anything.
        Stato = LCase(FrameName)

        Select Case Stato

            Case "sel" 'colonna di selezione

                Dim ValCheck As Integer

                ' The value ControllaCheckCell returns is written to Sel for the row's id, and
                ' that flag is what the query in DGACommand3_Click filters on.
                ValCheck = ControllaCheckCell(DGADataGrid1, e.ColumnIndex) ' controllo codice 0=1

                PosStart1 = DGADataGrid1.FirstDisplayedScrollingRowIndex
                PosDgv1 = DGADataGrid1.CurrentRow.Index

                N_riga = DGADataGrid1.Rows(DGADataGrid1.CurrentRow.Index).Cells("id").Value


                sql = "update " & NomeTabella & " set Sel = " & ValCheck

                sql = sql & vbCrLf & " where Id = " & DGADataGrid1.Rows(PosDgv1).Cells("id").Value

                Call EseguiSqlComm(sql)
                Call DGACalcolaTotali()
                Call DGARidimensiona()

            Case Else

        End Select
    End Sub
	
	
End Class
