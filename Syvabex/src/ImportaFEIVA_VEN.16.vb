' Records an imported payment as one registration of two mirrored rows, and lets the user pick a
' registration row to hand to a distribution form. LggRegistraInc gets a new registration number
' and reads the first row of a per-workstation temp table. It writes two rows inside one
' transaction, then runs follow-up updates keyed by that number. RidimensionaRipartisci fills
' DataGrid6 with the rows of the registration held in N_transizioneRipartita. A double-click
' stores the chosen row's number and id in shared variables, which Command2_Click then reads, so
' the grid selection must come before the button.
Imports ADODB

Partial Public Class ImportaFEIVA_VEN
    Inherits System.Windows.Forms.Form

#Region "Dichiarazioni"
	''' <summary>
	''' The text of DataPag becomes both dataTransazione and DataReport of each row LggRegistraInc
	''' adds, while DataDoc gives the invoice date and the date of the exchange-rate lookup.
	''' </summary>
	Public WithEvents DataPag As TextBox
#End Region

#Region "Metodi"

    ''' <summary>
    ''' Both rows read the current record of rrcd0, which is never advanced, so only the lowest-ID
    ''' temp row with a NomeSocietà feeds the registration.
    ''' </summary>
    Private Sub LggRegistraInc()
		Dim DProgressivo As Long

        ' With Resume Next in the handler, a failing statement shows its message, logs sql and
        ' execution continues. A failure while the two rows are written undoes both rows instead.
        On Error GoTo ERR

        If IsNt(Id_SedeGlobale) Then Call IdSedeGlobal()

		' The number shown, written as numerotransazione on both rows and passed to the follow-up
		' calls, comes from this call through DProgressivo.
		Call AggiornaProgressivoPrimaNota(DProgressivo)

        MsgBox("Num. Reg. " & DProgressivo)

        Call Close_rrcd()

		On Error GoTo ERR

		sql = " Select "
		sql = sql & vbCrLf & " *"
		' The temp table name is suffixed with NomePc, and rows with a null NomeSocietà are
		' excluded.
		sql = sql & vbCrLf & " FROM FE_Temp" & NomePc & " As F"
		sql = sql & vbCrLf & " WHERE Not F.NomeSocietà Is NULL"
        sql = sql & vbCrLf & " ORDER BY ID"
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		' The description joins C_NomeSocietà, " Fatt.", the invoice number and the DataDoc text,
		' then keeps only the first 60 characters.
		C_Description = Strings.Left(C_NomeSocietà + " Fatt." & rrcd0!Numero & " " & DataDoc.Text, 60)
        ' rrcd4 serves only as the recordset through which both new rows are added with AddNew and
        ' Update.
        rrcd4.Open("select * from partitadoppia where idtransazione =0", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Dim InTrans As Boolean
        ' InTrans marks the span in which the error handler must roll back instead of resuming.
        cn.BeginTrans()
        InTrans = True

        rrcd4.AddNew()
        rrcd4!dataTransazione = DataPag.Text
        rrcd4!dataFattura = DataDoc.Text
        rrcd4!DataReport = DataPag.Text
        rrcd4!NumerofatturaAcquisto = rrcd0!Numero
        rrcd4!idsede = Id_SedeGlobale

		rrcd4!idprogettorendiconto = rrcd0!idprogettorendiconto
		rrcd4!IdSedeCompetenza = rrcd0!IdSedeComp
        rrcd4!IdSedeAmm = rrcd0!IdSedeAmm
        rrcd4!numerotransazione = DProgressivo

        rrcd4!idContatto = rrcd0!idcontatto
		' The account comes from C_Contatto and in turn gives IdGruppo and idprogetto through
		' Conto_Collegato and Progetto_Collegato.
		Dim ContoF As Double = IdContoRiLeggi(C_Contatto)
		rrcd4!idconto = ContoF
		rrcd4!IdGruppo = Conto_Collegato(ContoF)
		rrcd4!idprogetto = Progetto_Collegato(ContoF)

		rrcd4!idPagamento = C_Pagamento
        rrcd4!idPagamento = rrcd0!idPagamento
        rrcd4!IdValuta = rrcd0!IdValuta
        rrcd4!Description = C_Description

		Dim XS As String = NomeFileImp.Text
        Dim P As Integer
		' P walks from backslash to backslash and stops when IsNT flags the next InStr result, so
		' it ends on the last one; for C:\Fatture\abc.xml P goes 3 then 11.
		P = InStr(1, XS, "\")

		Do
			If Not IsNT(P) Then
				Dim K = InStr(P + 1, XS, "\")
				If Not IsNT(K) Then
					P = K
				Else
					Exit Do
				End If
			Else
				Exit Do
			End If
		Loop

		' Keeps the text after that last backslash (the last 7 characters, abc.xml, in the example
		' above), capped at 40 characters for Ref_Nr.
		XS = Strings.Right(XS, Len(XS) - P)
		XS = Strings.Left(XS, 40)


		rrcd4!Ref_Nr = XS
		rrcd4!NrPr = ""
		rrcd4!Quantita = 0

        rrcd4!IdProgettoAdmin = 0

		rrcd4!importodepositi = 0
        rrcd4!importoprelievi = 0
		rrcd4!eurodepositi = 0
		' The first row books the amount on the prelievi side; the checks below flip a negative
		' value, so -50 ends as eurodepositi 50 and europrelievi 0.
		rrcd4!europrelievi = rrcd0!ImportoPagamento
		rrcd4!importodepositi = 0
		rrcd4!importoprelievi = rrcd0!ImportoPagamento
		If rrcd4!europrelievi < 0 Then
			rrcd4!eurodepositi = rrcd4!europrelievi * (-1)
            rrcd4!europrelievi = 0
        End If

		If rrcd4!eurodepositi < 0 Then
			rrcd4!europrelievi = rrcd4!eurodepositi * (-1)
            rrcd4!eurodepositi = 0
        End If
		If rrcd4!importoprelievi < 0 Then
			rrcd4!importodepositi = rrcd4!importoprelievi * (-1)
            rrcd4!importoprelievi = 0
        End If

		If rrcd4!importodepositi < 0 Then
			rrcd4!importoprelievi = rrcd4!importodepositi * (-1)
            rrcd4!importodepositi = 0
        End If
		rrcd4!Spunta = 0
        rrcd4!definito = 1
        rrcd4!Correzione = 0
        rrcd4!DValuta = 0
        rrcd4!AValuta = 0
		' When IdValuta is 1001 the importo fields are overwritten with the euro fields.
		If rrcd4!IdValuta = 1001 Then
			rrcd4!importodepositi = rrcd4!eurodepositi
            rrcd4!importoprelievi = rrcd4!europrelievi
        End If
		rrcd4!DValuta = 0
		rrcd4!AValuta = 0

		' The report currency code and the rate Tcambio are computed once here and reused
		' unchanged for the second row.
		Dim Isovaluta = F_ValutaIso(F_ValutaReport(rrcd4!idprogettorendiconto))
		Dim SDI_Valuta = StringaValuta(rrcd4!IdValuta)
		Dim IdRendiconto As Double = rrcd4!idprogettorendiconto
		Dim Tcambio = F_TassoRendiconto(SDI_Valuta, CDate(DataDoc.Text), IdRendiconto)

		' Report amounts are the importo fields times Tcambio, while TassoCambio stores the
		' reciprocal: with Tcambio 0.5 and importo 100, Dare is 50 and TassoCambio is 2.
		rrcd4!Darerendiconto = rrcd4!importodepositi * Tcambio
        rrcd4!AvereRendiconto = rrcd4!importoprelievi * Tcambio
        rrcd4!IsoValuta = Isovaluta
        rrcd4!TassoCambio = 1 / Tcambio
        rrcd4.Update()

		' The second row repeats the first row's dates, number, sedi and description so both rows
		' belong to the same registration.
		rrcd4.AddNew()
		rrcd4!dataTransazione = DataPag.Text
		rrcd4!dataFattura = DataDoc.Text
		rrcd4!DataReport = DataPag.Text
		rrcd4!NumerofatturaAcquisto = rrcd0!Numero
		rrcd4!idsede = Id_SedeGlobale
		rrcd4!idprogettorendiconto = rrcd0!idprogettorendiconto
		rrcd4!IdSedeCompetenza = rrcd0!IdSedeComp
		rrcd4!IdSedeAmm = rrcd0!IdSedeAmm
		rrcd4!numerotransazione = DProgressivo
		' The counter row has no contact, uses C_contoPag and fixes idprogetto at 10000001.
		rrcd4!idContatto = 0
		rrcd4!idconto = C_contoPag
		rrcd4!IdGruppo = Conto_Collegato(C_contoPag)
		rrcd4!idprogetto = 10000001
		rrcd4!idPagamento = C_Pagamento
		rrcd4!idPagamento = rrcd0!idPagamento
		rrcd4!IdValuta = rrcd0!IdValuta
		rrcd4!Description = C_Description
        rrcd4!Ref_Nr = XS
        rrcd4!NrPr = ""
		rrcd4!Quantita = 0
		rrcd4!IdProgettoAdmin = 0
        rrcd4!importodepositi = 0
        rrcd4!importoprelievi = 0
		' Here the amount goes to the depositi side, opposite to the first row; -50 becomes
		' europrelievi 50.
		rrcd4!eurodepositi = rrcd0!ImportoPagamento
		rrcd4!europrelievi = 0
		rrcd4!importodepositi = rrcd0!ImportoPagamento
		rrcd4!importoprelievi = 0
		If rrcd4!europrelievi < 0 Then
			rrcd4!eurodepositi = rrcd4!europrelievi * (-1)
            rrcd4!europrelievi = 0
        End If

		If rrcd4!eurodepositi < 0 Then
			rrcd4!europrelievi = rrcd4!eurodepositi * (-1)
            rrcd4!eurodepositi = 0
        End If
		If rrcd4!importoprelievi < 0 Then
			rrcd4!importodepositi = rrcd4!importoprelievi * (-1)
            rrcd4!importoprelievi = 0
        End If

		If rrcd4!importodepositi < 0 Then
			rrcd4!importoprelievi = rrcd4!importodepositi * (-1)
            rrcd4!importodepositi = 0
        End If
		rrcd4!Spunta = 0
        rrcd4!definito = 1
        rrcd4!Correzione = 0
        rrcd4!DValuta = 0
        rrcd4!AValuta = 0

		If rrcd4!IdValuta = 1001 Then
			rrcd4!importodepositi = rrcd4!eurodepositi
            rrcd4!importoprelievi = rrcd4!europrelievi
        End If
		rrcd4!DValuta = 0
		rrcd4!AValuta = 0

		rrcd4!Darerendiconto = rrcd4!importodepositi * Tcambio
		rrcd4!AvereRendiconto = rrcd4!importoprelievi * Tcambio
        rrcd4!IsoValuta = Isovaluta
        rrcd4!TassoCambio = 1 / Tcambio
        rrcd4.Update()
        ' Only after this commit are both rows kept; InTrans is cleared so later errors resume
        ' instead of rolling back.
        cn.CommitTrans()
        InTrans = False

		rrcd4.Close()

        rrcd0.Close()
        ' These updates run outside the transaction, so a failure in them shows a message but
        ' leaves the two committed rows in place.
        Call P_AggiornaLoco(DProgressivo, Id_SedeGlobale)

        Call AggiornaScadenziari(DProgressivo, Id_SedeGlobale, False)

        Call CheckDifferenceReportNTransazione(DProgressivo, Id_SedeGlobale)


			
		Me.Cursor = System.Windows.Forms.Cursors.Default
        Call Close_rrcd()

        On Error GoTo ERR

        ' The cleanup covers the whole table, not only this registration, and removes any row
        ' lacking a transaction date, report date or number.
        sql = "Delete from Partitadoppia where datatransazione is NULL or datareport is null or numerotransazione is null"
        cn.Execute(sql, , -1)

        Exit Sub
ERR:
        MsgBox(Err.Description)
        Call SalvaInTxtComando(sql)
        ' Errors before the commit jump to Annulla, which cancels the pending row and rolls back;
        ' other errors resume after the failing statement.
        If InTrans Then Resume Annulla
        Resume Next
Annulla:
        On Error Resume Next
        InTrans = False
        rrcd4.CancelUpdate()
        cn.RollbackTrans()
        Call Close_rrcd()
    End Sub

    ''' <summary>
    ''' Shows in DataGrid6 the rows of registration N_transizioneRipartita for the current sede, and
    ''' does nothing while either value is unset.
    ''' </summary>
    Private Sub RidimensionaRipartisci()
        On Error Resume Next

        If IsNt(Id_SedeGlobale) Then Exit Sub

        If IsNt(N_transizioneRipartita) Then Exit Sub

        TblInput = "SELECT "

        TblInput = TblInput & " NumeroTransazione, "
        TblInput = TblInput & " DataTransazione, "
        TblInput = TblInput & " Datareport, "
        TblInput = TblInput & " Partitadoppia.Description, "
        TblInput = TblInput & " Partitadoppia.IdSede, "
        TblInput = TblInput & " progetti.titolobreve,"
        TblInput = TblInput & " tipoiva, "
        TblInput = TblInput & " seziva, "
        ' Importo is eurodepositi minus europrelievi, so a row with 0 and 50 shows -50.
        TblInput = TblInput & " IdTransazione,(eurodepositi-europrelievi) as Importo "
		TblInput = TblInput & " From Partitadoppia"
		TblInput = TblInput & " inner join conti on conti.idconto = Partitadoppia.idconto"
		TblInput = TblInput & " inner join progetti on progetti.id = Partitadoppia.idprogettorendiconto"
        TblInput = TblInput & "  where "
        ' Only rows whose account has idmastro 1 or 4 are listed.
        TblInput = TblInput & "  (conti.idmastro = 1 or conti.idmastro = 4) "
        TblInput = TblInput & " and (Partitadoppia.IdSede = " & Id_SedeGlobale & ")"
        TblInput = TblInput & "  and  (NumeroTransazione = " & N_transizioneRipartita & ")"
        TblInput = TblInput & " ORDER BY NumeroTransazione, DataTransazione"

        ' The reader is loaded fully into DataTable, so the grid keeps its data after Cs_close
        ' releases the command and connection.
        Call Apri_Cs()
        Dim DataTable As New DataTable
        Command06 = cs.CreateCommand()
        Command06.CommandText = TblInput

        DataTable.Clear()
        DataTable.Load(Command06.ExecuteReader())

        Command06.Dispose()

        DataGrid6.InitializeLifetimeService()

        Dim Bsrc1 As New BindingSource(DataTable, Nothing)

        DataGrid6.ReadOnly = False

        DataGrid6.DataSource = Bsrc1

        If Not DataGrid6.DataSource Is Nothing Then
            ' Each header cell is swapped for an auto-filter cell that wraps the original one.
            For Each col As DataGridViewColumn In DataGrid6.Columns
                col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
                col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If

        DataGrid6.RowTemplate.Height = 19

        Call Cs_close(cs, Command06)

        DataGrid6.ReadOnly = True

        On Error Resume Next

        For i = 0 To DataGrid6.Columns.Count - 1
            DataGrid6.Columns.Item(i).ReadOnly = True
        Next i

        ' Column indexes follow the SELECT order (0 number, 1 date, 2 report date, 3 description,
        ' 4 sede, 5 project, 6-7 IVA fields, 8 id, 9 Importo), so reordering the query shifts
        ' these headings.
        DataGrid6.Columns.Item(0).HeaderText = "N.Registrazione"
        DataGrid6.Columns.Item(0).Width = 100
        DataGrid6.Columns.Item(1).HeaderText = "Data Reg."
        DataGrid6.Columns.Item(1).Width = 100
        DataGrid6.Columns.Item(2).HeaderText = "Data Rep."
        DataGrid6.Columns.Item(2).Width = 100
        DataGrid6.Columns.Item(3).HeaderText = "Descrizione movimento"
        DataGrid6.Columns.Item(3).Width = 350
        DataGrid6.Columns.Item(5).Width = 250
        DataGrid6.Columns.Item(5).HeaderText = "Progetto"
        DataGrid6.Columns.Item(4).Visible = False
        DataGrid6.Columns.Item(6).Visible = False
        DataGrid6.Columns.Item(6).Visible = False
        DataGrid6.Columns.Item(7).Visible = False
        DataGrid6.Columns.Item(8).Visible = False
        DataGrid6.Columns.Item(10).Visible = False


        DataGrid6.Columns(9).DefaultCellStyle.Format = "#,##0.00"
        DataGrid6.Columns(9).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        On Error Resume Next

        ' Clears the default selection of the first row; on an empty grid the error is skipped by
        ' Resume Next.
        DataGrid6.Rows(0).Selected = False

    End Sub

    Private Sub DataGrid6_KeyUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid6.KeyUp
        Dim KeyCode As Integer = eventArgs.KeyCode

        On Error Resume Next

        If DataGrid6 Is Nothing Then Exit Sub

        ' F12 resets every row and the template for new rows to 19 pixels.
        If KeyCode = System.Windows.Forms.Keys.F12 Then
            DataGrid6.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid6.Rows
                r.Height = 19
            Next
        Else

        End If
    End Sub

    Private Sub DataGrid6_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid6.DoubleClick
        On Error Resume Next

        If IsNt(DataGrid6.Rows.Count) Then Exit Sub

        On Error Resume Next
        ' The scroll position and row index are saved in shared variables along with the selected
        ' row's values.
        PosStart1 = DataGrid6.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid6.CurrentRow.Index

        If Not IsNt(DataGrid6.Rows.Count) Then

            ' The cell names match the SELECT column names; these values are what Command2_Click
            ' reads.
            N_transizioneRipartita = DataGrid6.Rows.Item(DataGrid6.CurrentRow.Index).Cells.Item("numerotransazione").Value
            Sede_PassaggioRipartita = DataGrid6.Rows.Item(DataGrid6.CurrentRow.Index).Cells.Item("idsede").Value
            Id_Transazione = DataGrid6.Rows.Item(DataGrid6.CurrentRow.Index).Cells.Item("idtransazione").Value
            Command2.Focus()

        End If

    End Sub

    Private Sub Command2_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        ' The sede taken from the double-clicked row is replaced here by the global sede.
        Sede_PassaggioRipartita = Id_SedeGlobale
        If IsNt(N_transizioneRipartita) Or IsNT(Sede_PassaggioRipartita) Then Exit Sub

        Errore = False
        If Not IsNt(Id_Transazione) Then
            ' With a row id set, No opens the whole-registration form and Yes the single-row form;
            ' without one, only the former is offered.
            If MsgBox(S_AskDistrRiga, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then
                Call LoadForm("m_Ripartisci", True)
            Else
                Call LoadForm("M_Partitadoppia_Ripartisci", True)
            End If
        Else
            Call LoadForm("m_Ripartisci", True)
        End If


        ' The form hides only if Errore was not set to True while the loaded form ran.
        If Not Errore Then Me.Hide()
        Errore = False
    End Sub
#End Region


End Class
