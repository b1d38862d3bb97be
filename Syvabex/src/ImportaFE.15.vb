' Posts the settlement of an imported invoice as two balancing double-entry lines, and lets the
' user pick a registered transaction to split. LggRegistraPag reads the first named row of this
' PC's FE_Temp staging table and takes a new registration number. It then appends a deposit line
' and a matching withdrawal line to Partitadoppia in one database transaction, and runs the
' dependent updates after the commit. RidimensionaRipartisci fills DataGrid6 with the lines of the
' transaction in N_transizioneRipartita, and a double-click copies a row's keys into shared
' variables. Command2_Click reads those variables to open one of two split forms, and hides this
' form only while the shared Errore flag stays False.
Imports System.Data.SqlClient
Imports System.Data.Sql
Imports System.Object


Partial Public Class ImportaFE
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Both Partitadoppia lines share the number N_RegInserita. The first puts the document total
    ''' on the contact's account and the second puts it on the payment account C_contoPag, so the
    ''' pair balances. Only the first FE_Temp row in ID order is used.
    ''' </summary>
    Private Sub LggRegistraPag()
        Dim N_RegInserita As Long
        On Error GoTo Errore
        Dim IdConto As Double
        Dim Ref_Nr As String
        Dim Posizione As Integer
        Dim Posizione1 As Integer
        Dim VI_Sta As String
        Dim VI_Arr1 As String
        Dim valuta_allot As Double
        Dim tasso As Double
        Dim IdProgRend As Double
        Dim InTransazione As Boolean

        ' The sede is resolved before anything is written, because both lines and all the later
        ' update calls take id_SedeGlobale.
        If IsNothing.IsNt(id_SedeGlobale) Then IdSedeGlobal()

        ' The number obtained here is shown to the user and written to both lines as
        ' numerotransazione.
        Call AggiornaProgressivoPrimaNota(N_RegInserita)

        MsgBox("Num. Reg. " & N_RegInserita)

        Call Close_rrcd()
        On Error GoTo Errore

        ' NomePc is appended to the table name, so each workstation reads its own staging table,
        ' and rows with no company name are skipped.
        sql = " Select "
        sql = sql & vbCrLf & " *"
        sql = sql & vbCrLf & " FROM FE_Temp" & NomePc & " As F"
        sql = sql & vbCrLf & " WHERE Not F.NomeSocietà Is NULL"
        sql = sql & vbCrLf & " ORDER BY ID"
        rrcd0.Open(sql, CN, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' This reads Numero from the current row, so an empty staging set raises here and control
        ' goes to Errore before any transaction starts. The description is cut to 60 characters.
        C_Description = Strings.Left("Saldo Fatt." & C_NomeSocietà & " Fatt." & rrcd0.Fields("Numero").Value & " " & DataDoc.Text, 60)


        ' This recordset is opened only to append the two lines. Each AddNew is saved by its
        ' own Update, and both lines are committed together in one transaction.
        CN.BeginTrans()
        InTransazione = True
        ' The idtransazione = 0 filter only yields an updatable recordset to append into, and the
        ' rows it returns are not read.
        rrcd4.Open("select * from partitadoppia where idtransazione =0", CN, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rrcd4.AddNew()
        rrcd4.Fields("dataTransazione").Value = DataPag.Text
        rrcd4.Fields("dataFattura").Value = DataDoc.Text
        rrcd4.Fields("DataReport").Value = DataPag.Text
        rrcd4.Fields("NumerofatturaAcquisto").Value = rrcd0.Fields("Numero").Value
        rrcd4.Fields("idsede").Value = id_SedeGlobale
        rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
        rrcd4.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeComp").Value
        rrcd4.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value

        rrcd4.Fields("numerotransazione").Value = N_RegInserita

        rrcd4.Fields("idContatto").Value = rrcd0.Fields("idcontatto").Value
        ' The account comes from C_Contatto, and the group and project are both derived from that
        ' account.
        IdConto = IdContoRiLeggi(C_Contatto)
        rrcd4.Fields("idconto").Value = IdConto
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(IdConto)
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(IdConto)
        ' idPagamento is set from C_Pagamento and then overwritten by the staging row's value, so
        ' the staged value is the one saved.
        rrcd4.Fields("idPagamento").Value = C_Pagamento
        rrcd4.Fields("idPagamento").Value = rrcd0.Fields("idPagamento").Value
        rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value

        rrcd4.Fields("Description").Value = C_Description
        VI_Sta = NomeFileImp.Text
        ' Posizione steps from one backslash to the next, and the jump to Seguita ends the walk
        ' when the next InStr result fails the IsNt test. Right then keeps the text after the last
        ' backslash reached, which is the imported file's name.
        Posizione = InStr(1, VI_Sta, "\")
        Posizione1 = 0
        While IsNothing.IsNt(Posizione) = False
            Posizione1 = InStr(Posizione + 1, VI_Sta, "\")
            If IsNothing.IsNt(Posizione1) = False Then
                Posizione = Posizione1
            Else
                GoTo Seguita
            End If
        End While
Seguita:
        VI_Sta = Strings.Right(VI_Sta, Len(VI_Sta) - Posizione)

        ' Ref_Nr keeps at most 40 characters of that name, and the second line reuses it.
        VI_Sta = Strings.Left(VI_Sta, 40)

        Ref_Nr = VI_Sta
        rrcd4.Fields("Ref_Nr").Value = Ref_Nr
        rrcd4.Fields("NrPr").Value = ""
        rrcd4.Fields("Quantita").Value = 0
        rrcd4.Fields("IdProgettoAdmin").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        ' The euro total goes on the deposit side. The currency amounts importodepositi and
        ' importoprelievi stay 0 unless IdValuta is 1001, in which case they carry the total too.
        rrcd4.Fields("eurodepositi").Value = rrcd0.Fields("ImportoTotaleDocumento").Value
        rrcd4.Fields("europrelievi").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd0.Fields("ImportoTotaleDocumento").Value
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        ' These four checks move a negative amount to the other side as a positive one. For
        ' example, a total of -250 lands in eurodepositi; the second check then sets europrelievi
        ' to 250 and eurodepositi to 0.
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4.Fields("europrelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
            rrcd4.Fields("eurodepositi").Value = 0
        End If
        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
            rrcd4.Fields("importodepositi").Value = 0
        End If
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("definito").Value = 0
        rrcd4.Fields("Correzione").Value = 0

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        ' For IdValuta 1001 the currency amounts are copied again from the already normalised euro
        ' amounts, so both pairs end on the same side.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        ' The ISO code of the project's reporting currency goes to IsoValuta. The rate tasso is
        ' looked up for the line's own currency at the invoice date DataDoc.
        valuta_allot = F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value)
        VI_Arr1 = F_ValutaIso(valuta_allot)
        VI_Sta = StringaValuta(rrcd4.Fields("IdValuta").Value)
        IdProgRend = rrcd4.Fields("idprogettorendiconto").Value
        tasso = F_TassoRendiconto(VI_Sta, CDate(DataDoc.Text), IdProgRend)

        ' Report amounts are the currency amounts times tasso, and TassoCambio stores 1/tasso. For
        ' example, 100 at tasso 0.8 gives Darerendiconto 80 and TassoCambio 1.25. When IdValuta is
        ' not 1001 both currency amounts are 0, so both report amounts are 0 too.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * tasso
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * tasso
        rrcd4.Fields("IsoValuta").Value = VI_Arr1

        rrcd4.Fields("TassoCambio").Value = 1 / tasso

        ' The first line is saved before the second AddNew starts.
        rrcd4.Update()


        ' The second line copies the first's number, dates, project and description onto
        ' C_contoPag, with idContatto 0 and project 10000001. It reuses tasso and VI_Arr1, since
        ' it has the same idprogettorendiconto and IdValuta.
        rrcd4.AddNew()
        rrcd4.Fields("dataTransazione").Value = DataPag.Text
        rrcd4.Fields("dataFattura").Value = DataDoc.Text
        rrcd4.Fields("DataReport").Value = DataPag.Text
        rrcd4.Fields("NumerofatturaAcquisto").Value = rrcd0.Fields("Numero").Value
        rrcd4.Fields("idsede").Value = id_SedeGlobale
        rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
        rrcd4.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeComp").Value
        rrcd4.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value

        rrcd4.Fields("numerotransazione").Value = N_RegInserita

        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("idconto").Value = C_contoPag
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(C_contoPag)
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("idPagamento").Value = C_Pagamento
        rrcd4.Fields("idPagamento").Value = rrcd0.Fields("idPagamento").Value
        rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value

        rrcd4.Fields("Description").Value = C_Description

        rrcd4.Fields("Ref_Nr").Value = Ref_Nr
        rrcd4.Fields("NrPr").Value = ""
        rrcd4.Fields("Quantita").Value = 0
        rrcd4.Fields("IdProgettoAdmin").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        ' Here the total starts on the withdrawal side. After the same sign checks, a total of 250
        ' gives the first line a deposit and this line a withdrawal, while -250 swaps them, so the
        ' two lines always balance.
        rrcd4.Fields("europrelievi").Value = rrcd0.Fields("ImportoTotaleDocumento").Value
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = rrcd0.Fields("ImportoTotaleDocumento").Value
        End If
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4.Fields("europrelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
            rrcd4.Fields("eurodepositi").Value = 0
        End If
        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
            rrcd4.Fields("importodepositi").Value = 0
        End If
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("definito").Value = 0
        rrcd4.Fields("Correzione").Value = 0

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * tasso
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * tasso
        rrcd4.Fields("IsoValuta").Value = VI_Arr1

        rrcd4.Fields("TassoCambio").Value = 1 / tasso

        rrcd4.Update()
        ' The commit comes only after both Update calls succeed. Clearing InTransazione keeps the
        ' handler from rolling back work that is already committed.
        CN.CommitTrans()
        InTransazione = False
        rrcd4.Close()
        rrcd0.Close()

        ' These updates run outside the transaction, keyed by the new number and sede. A failure
        ' here goes to Errore but leaves the two committed lines in place.
        Call P_AggiornaLoco(N_RegInserita, id_SedeGlobale)
        'Calcola le Scadenze in Scadenziario
        AggiornaScadenziari(N_RegInserita, id_SedeGlobale, False)


        Call CheckDifferenceReportNTransazione(N_RegInserita, id_SedeGlobale)

        Me.Cursor = System.Windows.Forms.Cursors.Default

        Call Close_rrcd()
        On Error GoTo Errore
        ' This delete covers the whole table, removing any line that lacks a transaction date,
        ' report date or number, not only the lines added by this run.
        sql = "Delete from Partitadoppia where datatransazione is NULL or datareport is null or numerotransazione is null"
        CN.Execute(sql)

        Exit Sub
' After an error is shown and the command logged, any open transaction is rolled back and the
' routine stops. The remaining steps do not run.
Errore:
        MsgBox(Err.Description)
        ' sql holds whichever statement was built last, which is not necessarily the one that
        ' failed.
        SalvaInTxtComando(sql)
        If InTransazione Then CN.RollbackTrans()
        Call Close_rrcd()
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Exit Sub
    End Sub
    ''' <summary>
    ''' Lists the transaction's lines on mastro 1 or 4 accounts, with Importo equal to eurodepositi
    ''' minus europrelievi, so a 120 withdrawal shows as -120. Under Resume Next a failing step is
    ''' skipped, so the grid can end up only partly configured.
    ''' </summary>
    Private Sub RidimensionaRipartisci()
        On Error Resume Next

        Dim DTable As DataTable
        Dim Bs As BindingSource
        ' Nothing is loaded unless both the sede and the transaction number are set.
        If IsNothing.IsNt(id_SedeGlobale) Then
            Exit Sub
        End If
        If IsNothing.IsNt(N_transizioneRipartita) Then
            Exit Sub
        End If
        TblInput = "SELECT "
        TblInput = TblInput & " NumeroTransazione, "
        TblInput = TblInput & " DataTransazione, "
        TblInput = TblInput & " Datareport, "
        TblInput = TblInput & " Partitadoppia.Description, "
        TblInput = TblInput & " Partitadoppia.IdSede, "
        TblInput = TblInput & " progetti.titolobreve,"
        TblInput = TblInput & " tipoiva, "
        TblInput = TblInput & " seziva, "
        TblInput = TblInput & " IdTransazione,(eurodepositi-europrelievi) as Importo "
        TblInput = TblInput & " From Partitadoppia"
        TblInput = TblInput & " inner join conti on conti.idconto = Partitadoppia.idconto"
        TblInput = TblInput & " inner join progetti on progetti.id = Partitadoppia.idprogettorendiconto"
        TblInput = TblInput & "  where "
        TblInput = TblInput & "  (conti.idmastro = 1 or conti.idmastro = 4) "
        ' Both values are concatenated straight into the SQL text, so the query only parses when
        ' they render as numbers.
        TblInput = TblInput & " and (Partitadoppia.IdSede = " & id_SedeGlobale & ")"
        TblInput = TblInput & "  and  (NumeroTransazione = " & N_transizioneRipartita & ")"
        TblInput = TblInput & " ORDER BY NumeroTransazione, DataTransazione"

        Call Apri_Cs()
        DTable = New DataTable
        Command06 = cs.CreateCommand
        Command06.CommandText = TblInput
        DTable.Clear()
        ' Load reads every row into DTable, so the grid keeps its data after Cs_close closes the
        ' connection below.
        DTable.Load(Command06.ExecuteReader)
        Command06.Dispose()
        Me.DataGrid6.InitializeLifetimeService()

        Bs = New BindingSource(DTable, Nothing)
        DataGrid6.ReadOnly = False
        DataGrid6.DataSource = Bs


        If Not DataGrid6.DataSource Is Nothing Then
            Dim column As DataGridViewColumn
            For Each column In DataGrid6.Columns
                ' Each header cell is replaced by an auto-filter header cell built from the
                ' existing one.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Drawing.Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid6.RowTemplate.Height = 19

        ' Close connection.
        Call Cs_close(cs, Command06)

        DataGrid6.ReadOnly = True
        On Error Resume Next
        For i = 0 To DataGrid6.Columns.Count - 1
            DataGrid6.Columns(i).ReadOnly = True
        Next
        ' Indexes follow the SELECT order: 0 number, 1 date, 2 report date, 3 description, 4
        ' IdSede, 5 titolobreve, 6 tipoiva, 7 seziva, 8 IdTransazione and 9 Importo.
        DataGrid6.Columns(0).HeaderText = "N.Registrazione"
        DataGrid6.Columns(0).Width = 100
        DataGrid6.Columns(1).HeaderText = "Data Reg."
        DataGrid6.Columns(1).Width = 100
        DataGrid6.Columns(2).HeaderText = "Data Rep."
        DataGrid6.Columns(2).Width = 100
        DataGrid6.Columns(3).HeaderText = "Descrizione movimento"
        DataGrid6.Columns(3).Width = 350
        DataGrid6.Columns(5).Width = 250
        DataGrid6.Columns(5).HeaderText = "Progetto"
        DataGrid6.Columns(4).Visible = False
        DataGrid6.Columns(6).Visible = False
        DataGrid6.Columns(6).Visible = False
        DataGrid6.Columns(7).Visible = False
        DataGrid6.Columns(8).Visible = False
        DataGrid6.Columns(10).Visible = False
        ' This format shows Importo with group separators and two decimals, so 1234.5 appears as
        ' 1,234.50 under a comma-grouping culture.
        DataGrid6.Columns(9).DefaultCellStyle.Format = "#,##0.00"
        DataGrid6.Columns(9).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        On Error Resume Next
        ' With no rows, this raises and is skipped under Resume Next.
        DataGrid6.Rows(0).Selected = False

    End Sub

    Private Sub DataGrid6_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid6.KeyUp
        On Error Resume Next
        If DataGrid6 Is Nothing = True Then Exit Sub
        ' F12 resets the template and every existing row to 19 pixels, the same height
        ' RidimensionaRipartisci sets.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
            DataGrid6.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid6.Rows
                r.Height = 19
            Next
        Else

        End If
    End Sub

    Private Sub DataGrid6_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid6.DoubleClick
        On Error Resume Next
        If IsNothing.IsNt(DataGrid6.Rows.Count) Then Exit Sub
        On Error Resume Next
        ' The scroll position and current row index are kept in the shared PosStart1 and PosDgv1.
        PosStart1 = DataGrid6.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid6.CurrentRow.Index
        If Not IsNothing.IsNt(DataGrid6.Rows.Count) Then
            ' Cells are read by the query's column names. These shared values are the ones
            ' Command2_Click checks before opening a split form.
            N_transizioneRipartita = DataGrid6.Rows(DataGrid6.CurrentRow.Index).Cells("numerotransazione").Value
            Sede_PassaggioRipartita = DataGrid6.Rows(DataGrid6.CurrentRow.Index).Cells("idsede").Value
            Id_Transazione = DataGrid6.Rows(DataGrid6.CurrentRow.Index).Cells("idtransazione").Value
            Command2.Focus()
        End If
    End Sub

    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        ' The sede read from the grid on double-click is overwritten here, so the split always
        ' uses id_SedeGlobale.
        Sede_PassaggioRipartita = id_SedeGlobale
        'Ripartisce una transazione di costi
        If IsNothing.IsNt(N_transizioneRipartita) Or IsNothing.IsNt(Sede_PassaggioRipartita) Then Exit Sub
        ' Errore is reset before a form is loaded, and the check at the end reads it after the
        ' load, so only a False value hides this form.
        Errore = False
        If Not IsNothing.IsNt(Id_Transazione) Then
            ' With a line chosen (Id_Transazione set), Yes opens M_Partitadoppia_Ripartisci and No
            ' opens m_Ripartisci. With no line chosen, m_Ripartisci opens directly.
            If MsgBox(S_AskDistrRiga(), MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then
                TreatForms.LoadForm("m_Ripartisci", True)
            Else
                TreatForms.LoadForm("M_Partitadoppia_Ripartisci", True)
            End If
        Else
            TreatForms.LoadForm("m_Ripartisci", True)
        End If


        If Errore = False Then Me.Hide()
        Errore = False
    End Sub
End Class
