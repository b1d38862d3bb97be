' Finds yearly account groups whose balance is left with a small residual, lists them for
' selection, and posts offsetting double-entry pairs that bring the selected residuals to zero.
' DGACaricaChiusure rebuilds a per-machine working table, named by NomeTabella, from
' partitadoppia. DGARidimensiona binds that table to the grid and DGACalcolaTotali totals it,
' while grid clicks and keys flip each row's Sel flag in the table. DGACommand3_Click walks the
' selected rows, works out the euro amount of each, and calls DGAChiudiSaldi, which writes the two
' rows of the pair and needs rrcd0 on the current row and rrcd4 already open. DGACheck4 switches
' every query between rows whose currency sum is zero and rows whose currency sum is not zero, so
' the grid, the total and the posting all see the same subset.
Imports System.Data.SqlClient

Friend Class ChiusuraPatrimonialiArrotondamento
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Receives the validity flag that Formatta_data reports in the date key handlers.
    ''' </summary>
    Dim valida As Boolean
    ''' <summary>
    ''' Rebuilt from cs6 on every grid load in DGARidimensiona.
    ''' </summary>
    Dim Command06 As New SqlCommand
    ''' <summary>
    ''' PosDgv1 and PosStart1 hold the selected row index and the first visible row, so
    ''' DGARidimensiona can restore the view after it rebinds the grid.
    ''' </summary>
    Dim PosDgv1 As Integer
    Dim PosStart1 As Integer
    Dim StringaExportDGADataGrid1 As String
    Dim DataComodo As Date
    Dim Risposta As Boolean
    ''' <summary>
    ''' Name of the working table, set at load to "TMPArrotonda" plus NomePc so each machine has its
    ''' own copy; every query in this form concatenates it.
    ''' </summary>
    Dim NomeTabella As String
    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")
    ''' <summary>
    ''' C_Comp, C_Valuta, C_Progetto and C_Amm are refilled from each selected row inside the
    ''' posting loop.
    ''' </summary>
    Dim C_Comp As Double
    Dim C_Valuta As Double
    Dim C_Progetto As Double
    ''' <summary>
    ''' Counter account used for the first row of every posted pair; it is set from DGADCBItem or by
    ''' double-clicking a grid row.
    ''' </summary>
    Dim CP_Conto As Double
    Dim C_Amm As Double
    ''' <summary>
    ''' Branch filter committed in DcSedi; DGACaricaChiusure does nothing while IsNt holds for it,
    ''' and the Delete key, DcSedi_Enter and DGACommand9 reset it to 0.
    ''' </summary>
    Dim C_Sede As Double
    ''' <summary>
    ''' Queries the working table joined to its lookup tables, fills a DataTable, binds it through a
    ''' BindingSource, then styles the columns by position and restores the saved row. The inner
    ''' joins drop any working row whose account, group, currency or project has no match, while
    ''' contacts and branches are left joins and may show blank. The position-based styling depends
    ''' on the select order: 0 ID, 1 contoreport, 2 nomeconto, 3 NomeSocietà, 4 Badge, 5 Sel, 6
    ''' currency description, 7 currency sum, 8 Euro, 9 Saldo, 10 titolobreve, 11 and 12 the two
    ''' branch names, and 13 onward the ids.
    ''' </summary>
    Private Sub DGARidimensiona()
        On Error Resume Next
        sql = "select TOP 100 PERCENT " & NomeTabella & ".ID"
        sql = sql & vbCrLf & ",   conti.contoreport "
        sql = sql & vbCrLf & ",   conti.nomeconto "
        sql = sql & vbCrLf & ",   Contatti.NomeSocietà "
        sql = sql & ", " & NomeTabella & ".Badge  "
        sql = sql & ", " & NomeTabella & ".Sel "
        sql = sql & vbCrLf & ", valute.descrizione as Curr"
        sql = sql & ", " & NomeTabella & ".Curr  "
        sql = sql & ", " & NomeTabella & ".Euro  "
        sql = sql & ", " & NomeTabella & ".Saldo  "
        sql = sql & vbCrLf & ", progetti.titolobreve"
        sql = sql & vbCrLf & ", E.Città as Competenza"
        sql = sql & vbCrLf & ", EE.Città as Field"
        sql = sql & ", " & NomeTabella & ".IdProgettoRendiconto  "
        sql = sql & ", " & NomeTabella & ".idgruppo "
        sql = sql & ", " & NomeTabella & ".IDConto"
        sql = sql & ", " & NomeTabella & ".IDContatto "
        sql = sql & ", " & NomeTabella & ".IdValuta"
        sql = sql & ", " & NomeTabella & ".idprogettorendiconto "
        sql = sql & ", " & NomeTabella & ".IdSedeCompetenza"
        sql = sql & ", " & NomeTabella & ".IdSedeamm"
        sql = sql & vbCrLf & " from "
        sql = sql & NomeTabella
        sql = sql & vbCrLf & "  inner join conti         on " & NomeTabella & ".idconto = conti.idconto"
        sql = sql & vbCrLf & "  left join contatti       on " & NomeTabella & ".idcontatto = contatti.idcontatto"
        sql = sql & vbCrLf & "  inner join gruppicoge    on " & NomeTabella & ".idgruppo = gruppicoge.idgruppo"
        sql = sql & vbCrLf & "  inner join valute        on " & NomeTabella & ".idValuta = valute.id"
        sql = sql & vbCrLf & "  inner join progetti      on " & NomeTabella & ".idprogettorendiconto = progetti.id"
        sql = sql & vbCrLf & "  left join elencosedi E   on " & NomeTabella & ".idsedecompetenza = E.idsede"
        sql = sql & vbCrLf & "  left join elencosedi EE  on " & NomeTabella & ".idsedeamm = EE.idsede"
        ' Same Curr split used by DGACalcolaTotali and by the posting query, so the grid shows
        ' exactly the rows those two act on.
        If DGACheck4.Checked = True Then
            sql = sql & " Where  " & NomeTabella & ".Curr  =0 "
        Else
            sql = sql & " Where  NOT " & NomeTabella & ".Curr  =0 "
        End If

        sql = sql & vbCrLf & " order by "
        sql = sql & vbCrLf & "  conti.nomeconto ,"
        sql = sql & vbCrLf & "  contatti.NomeSocietà ,"
        sql = sql & NomeTabella & ".badge,"
        sql = sql & NomeTabella & ".Sel ,"
        sql = sql & vbCrLf & " progetti.titolobreve"
        sql = sql & vbCrLf & ", E.Città"
        sql = sql & vbCrLf & ", EE.Città "
        ' The DataTable is filled completely by Load before Cs_close runs, so the bound grid does
        ' not depend on the reader or the connection staying open.
        Apri_Cs6()
        Dim DTB As New DataTable
        Command06 = cs6.CreateCommand
        Command06.CommandText = sql
        StringaExportDGADataGrid1 = Command06.CommandText
        DTB.Clear()
        DTB.Load(Command06.ExecuteReader)
        Command06.Dispose()
        DGADataGrid1.InitializeLifetimeService()

        Dim BSO As New BindingSource(DTB, Nothing)
        DGADataGrid1.ReadOnly = False
        DGADataGrid1.DataSource = BSO
        If DGADataGrid1.DataSource IsNot Nothing Then
            ' Every column gets an auto-filter header cell wrapped around its existing header and
            ' a fixed pixel font.
            For Each myCol As DataGridViewColumn In DGADataGrid1.Columns
                myCol.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(myCol.HeaderCell)

                myCol.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next
        End If

        DGADataGrid1.RowTemplate.Height = 19


        Cs_close(cs6, Command06)
        DGADataGrid1.ReadOnly = True
        ' Errors are ignored from here on, so if the result has fewer columns than expected, the
        ' index-based settings that do not fit are simply skipped.
        On Error Resume Next
        For i = 0 To DGADataGrid1.Columns.Count - 1
            DGADataGrid1.Columns(i).ReadOnly = True
        Next i
        DGADataGrid1.Columns(0).Visible = False
        DGADataGrid1.Columns(1).Visible = True
        DGADataGrid1.Columns(2).Width = 300
        DGADataGrid1.Columns(3).Width = 200
        DGADataGrid1.Columns(4).Width = 70
        ' Column 5 is the Sel flag, shown to the user as the close tick box.
        DGADataGrid1.Columns(5).HeaderText = "Chiudi"
        DGADataGrid1.Columns(5).Width = 50
        DGADataGrid1.Columns(6).Width = 100
        DGADataGrid1.Columns(7).Width = 100
        DGADataGrid1.Columns(7).HeaderText = "Saldo Val"
        DGADataGrid1.Columns(8).HeaderText = "Saldo  €"
        ' The loop below resets columns 7 to 9 to width 100, so this width of 200 does not last.
        DGADataGrid1.Columns(9).Width = 200
        DGADataGrid1.Columns(10).Width = 150
        DGADataGrid1.Columns(11).Width = 150
        ' Columns 7, 8 and 9 (currency sum, Euro and Saldo) get two-decimal thousands formatting
        ' and right alignment.
        For i = 7 To 9
            DGADataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DGADataGrid1.Columns(i).Width = 100
            DGADataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

        ' Hides every id column the select appends after the branch names.
        For i = 13 To DGADataGrid1.Columns.Count - 1
            DGADataGrid1.Columns(i).Visible = False
        Next

        On Error Resume Next
        ' Rows(0) is deselected first; the saved row is then selected only when IsNt does not hold
        ' for PosDgv1. If the table has shrunk below the saved index, the error is ignored and no
        ' row ends up selected.
        DGADataGrid1.Rows(0).Selected = False
        If IsNt(PosDgv1) = False Then 'Mentiene la posizione sulla riga stabilita

            DGADataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DGADataGrid1.Rows(DGADataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DGADataGrid1.Rows(0).Selected = False
            DGADataGrid1.Rows(PosDgv1).Selected = True

        End If

    End Sub

    ''' <summary>
    ''' Transaction number filled in by AggiornaProgressivoPrimaNota; both rows of one pair share
    ''' it.
    ''' </summary>
    Dim iii As Double
    Dim N_riga As Int32
    ''' <summary>
    ''' PassiBarra is the progress increment per selected row and PosizioneBarra is the running
    ''' position.
    ''' </summary>
    Dim PassiBarra As Double
    Dim PosizioneBarra As Decimal
    ''' <summary>
    ''' Euro and importo are set per row by DGACommand3_Click before each DGAChiudiSaldi call, and
    ''' their sign decides which side each posted row lands on.
    ''' </summary>
    Dim Euro As Double
    Dim importo As Double
    Dim DValuta As Double
    Dim ImportoD As Double
    Dim EuroD As Double
    Dim SalvaSA As Boolean
    Dim SalvaSC As Boolean
    ''' <summary>
    ''' First and last transaction numbers posted in one run; they are reported when the run ends.
    ''' </summary>
    Dim Inizio As Integer
    Dim Fine As Integer
    ''' <summary>
    ''' Appends one balanced pair to partitadoppia through rrcd4, the recordset the caller has just
    ''' opened. The first row goes to CP_Conto with importo and Euro on the deposit side. The second
    ''' row copies account, group, badge, project, branches and currency from the current rrcd0 row
    ''' and carries the same amounts as withdrawals, so the pair nets to zero. The ByRef parameters
    ''' are not read; the method relies on the form fields instead.
    ''' </summary>
    Private Sub DGAChiudiSaldi(ByRef C_Progetto As Double, ByRef C_Sede As Double, ByRef C_SedeAmm As Double, ByRef C_Valuta As Double)
         
        ' When IsNt holds for both amounts, nothing is posted, but rrcd4 is still closed because
        ' the caller opens it fresh for every row.
        If IsNt(Euro) And IsNt(importo) Then
            rrcd4.Close()
            Exit Sub
        End If

        'effettua chiusura delle partite pendenti
        On Error GoTo Errore

        ' The number placed in iii is shown on screen and stamped on both rows; P_AggiornaLoco
        ' receives it once both rows are written.
        Call AggiornaProgressivoPrimaNota(iii)
        DGANr_Record.Text = iii
        Sede_Passaggio = Id_SedeGlobale
        ' The caller zeroes Inizio before each run, so it captures the first number of the run
        ' here, while Fine moves forward with every pair.
        If IsNt(Inizio) Then
            Inizio = iii
        End If
        Fine = iii
        'aggiunta record partita doppia
        With rrcd4
            .AddNew()


            .Fields("idsede").Value = Id_SedeGlobale

            .Fields("numerotransazione").Value = iii
            .Fields("dataTransazione").Value = DataReg.Text
            .Fields("DataReport").Value = DataReg.Text
            .Fields("Description").Value = DGADescrizione.Text
            .Fields("Ref_Nr").Value = ""
            .Fields("idContatto").Value = 0
            .Fields("idconto").Value = CP_Conto
            ' The group of this row is derived from the counter account, whereas the second row
            ' copies the group of the source row.
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            ' The badge is copied only when F_UsaBadge accepts the account, so accounts without
            ' badges keep the field empty.
            If F_UsaBadge(.Fields("idconto").Value) Then .Fields("Badge").Value = rrcd0.Fields("Badge").Value
            .Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
            .Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value

            .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
            .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            ' Spunta and Correzione are cleared and Definito gets -1, the VB value of True.
            .Fields("Definito").Value = -1
            ' Each amount column is first cleared and then given its value, so no column is left
            ' unset on the new record.
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0
            .Fields("DValuta").Value = 0
            .Fields("AValuta").Value = 0
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0
            .Fields("importodepositi").Value = importo
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = Euro
            .Fields("europrelievi").Value = 0
            .Fields("DValuta").Value = 0
            .Fields("AValuta").Value = 0
            ' A negative value in any amount column is moved to its partner column as a positive
            ' value. Example: Euro = -0.37 gives eurodepositi -0.37 and europrelievi 0; the second
            ' check turns this into europrelievi 0.37 and eurodepositi 0.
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
            ' For currency id 1001 the currency columns are overwritten with the euro columns, so
            ' both sides carry the same figures whatever importo held.
            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
            End If
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0
            ' IsoValuta comes from the report currency of the row's project, and the exchange rate
            ' is written as 1.
            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1
        End With
        ' Cn_rcd1Update writes the first row before the second AddNew begins on the same
        ' recordset.
        Cn_rcd1Update(rrcd4)

        'aggiunta record partita doppia
        With rrcd4
            .AddNew()

            .Fields("idsede").Value = Id_SedeGlobale

            .Fields("numerotransazione").Value = iii
            .Fields("dataTransazione").Value = DataReg.Text
            .Fields("DataReport").Value = DataReg.Text
            .Fields("Description").Value = DGADescrizione.Text
            .Fields("Ref_Nr").Value = ""
            .Fields("idconto").Value = rrcd0.Fields("idconto").Value
            .Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
            .Fields("idContatto").Value = 0
            ' The contact is copied only when the source row has one and F_Anagrafica accepts the
            ' account; otherwise it stays 0.
            If IsNt(rrcd0.Fields("idContatto").Value) = False And F_Anagrafica(.Fields("idconto").Value) Then .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
            If F_UsaBadge(.Fields("idconto").Value) Then .Fields("Badge").Value = rrcd0.Fields("Badge").Value
            .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
            .Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
            .Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
            .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = -1
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0
            .Fields("DValuta").Value = 0
            .Fields("AValuta").Value = 0
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0
            .Fields("importodepositi").Value = 0
            ' Opposite side to the first row. With Euro = -0.37 this row ends with eurodepositi
            ' 0.37, which offsets a source group whose euro sum was -0.37 and leaves it at zero.
            .Fields("importoprelievi").Value = importo
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = Euro
            ' AValuta takes DValuta and has its sign normalised below in the same way as the
            ' amounts.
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
        Cn_rcd1Update(rrcd4)

        ' rrcd4 is closed after the pair, so the next row of the loop must reopen it.
        rrcd4.Close()
        P_AggiornaLoco(iii, Id_SedeGlobale)

        Exit Sub
' The error handler shows the message and resumes at the following statement, so a failed field or
' update does not stop the rest of the pair or the caller's loop.
Errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Returns straight away while the shared Errore flag is set; otherwise it resets N_riga.
    ''' </summary>
    Private Sub DGAPrepara_inserimento()
        If Errore Then Exit Sub


        N_riga = 0

    End Sub
    ''' <summary>
    ''' Checks the description, the two dates, the counter account and ControllaDate, then posts one
    ''' pair for every selected working row that matches the current Curr mode. Each processed row
    ''' is deleted from the working table, so it no longer appears when the grid reloads at the end.
    ''' </summary>
    Private Sub DGACommand3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DGACommand3.Click
        If IsNt(DGADescrizione.Text) Then Errore = True : DGADescrizione.Focus() : Exit Sub
        If IsNt(DataFine.Text) Or Not IsDate(DataFine.Text) Then
            Errore = True
            MsgBox(S_WrongDate)
            DataFine.Focus()
            Exit Sub
        End If
        If IsNt(DataReg.Text) Or Not IsDate(DataReg.Text) Then
            Errore = True
            MsgBox(S_WrongDate)
            DataFine.Focus()
            Exit Sub
        End If

        If IsNt(DataFine.Text) Or Not IsDate(DataFine.Text) Then
            Errore = True
            MsgBox(S_WrongDate)
            DataFine.Focus()
            Exit Sub
        End If
        If IsNt(DataReg.Text) Or Not IsDate(DataReg.Text) Then
            Errore = True
            MsgBox(S_WrongDate)
            DataFine.Focus()
            Exit Sub
        End If
        ' Without a counter account the run stops and focus moves to the account combo.
        If IsNt(CP_Conto) Then DGADCBItem.Focus() : Exit Sub
        On Error Resume Next

        On Error Resume Next
        ' Unlike the DataReg key handler, a failed ControllaDate here stops the run without
        ' showing a message.
        If ControllaDate(CDate(DataReg.Text), CDate(DataReg.Text), 10000001, Id_SedeGlobale) = False Then Exit Sub
        SalvaSC = True
        SalvaSA = False
        ' Zeroed so DGAChiudiSaldi records the first transaction number of this run.
        Inizio = 0
        ProgressBar1.Visible = True
        sql = "select * from " & NomeTabella & " where Sel = 1 "
        If DGACheck4.Checked = True Then
            sql = sql & " and  " & NomeTabella & ".Curr  =0 "
        Else
            sql = sql & " and  NOT " & NomeTabella & ".Curr  =0 "
        End If
        sql = sql & " order by idConto"
        ' Keyset cursor with pessimistic locking, so rrcd0.Delete inside the loop can remove each
        ' row after it is posted.
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd0.EOF Then
            Close_rrcd()
            DGAPrepara_inserimento()
            Exit Sub
        End If
        ' Moving to the last record makes RecordCount available for the step size. Example:
        ' Maximum 100 with 8 rows gives 12.5 per row.
        rrcd0.MoveLast()

        PassiBarra = ProgressBar1.Maximum / rrcd0.RecordCount
        PosizioneBarra = 0
        rrcd0.MoveFirst()
        Do While rrcd0.EOF = False
            C_Valuta = rrcd0.Fields("IdValuta").Value
            C_Progetto = rrcd0.Fields("idprogettorendiconto").Value
            C_Comp = rrcd0.Fields("IdSedeCompetenza").Value
            C_Amm = rrcd0.Fields("IdSedeAMM").Value

            ' A row where IsNt holds for both Curr and Euro jumps to Salta, so it is not posted
            ' but is still deleted.
            If IsNt(rrcd0.Fields("Curr").Value) And IsNt(rrcd0.Fields("Euro").Value) Then
                GoTo Salta

            End If

            importo = rrcd0.Fields("Curr").Value
            ' The stored euro sum is used when the currency sum is 0 or exchange-difference mode
            ' is on; only other currencies are converted at the monthly rate.
            If importo = 0 Or DGACheck4.Checked = True Then
                Euro = rrcd0.Fields("euro").Value

            Else
                If C_Valuta <> 1001 Then

                    Dim Tasso As Double
                    Tasso = F_TassoInforEuroP(F_ValutaIso(C_Valuta), Month(CDate(DataReg.Text)), Year(CDate(DataReg.Text)))
                    ' This is the fallback for the rate when IsNt holds for it, before it is scaled.
                    If IsNt(Tasso) Then Tasso = 1
                    Tasso = Tasso * 100000


                    ' The scaling cancels out, so this is importo divided by the rate, rounded to
                    ' cents. Example: a rate of 1.1 becomes 110000, and importo 0.55 gives 0.55 ×
                    ' 100000 / 110000 = 0.50.
                    Euro = Math.Round(importo * 100000 / Tasso, 2)
                    ' A result that rounds away, such as 0.01 at a rate of 3 (0.0033 rounds to 0),
                    ' is posted as 0.01.
                    If IsNt(Euro) Then Euro = 0.01

                Else
                    ' Currency id 1001 takes the stored euro sum unchanged.
                    Euro = rrcd0.Fields("euro").Value


                End If


            End If
            ' The idtransazione = 0 filter opens rrcd4 only as a target for AddNew inside
            ' DGAChiudiSaldi.
            tbloutput1 = "select * from partitadoppia where idtransazione =0"
            rrcd4.Open(tbloutput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            DGAChiudiSaldi(C_Progetto, C_Comp, C_Amm, C_Valuta)

' The bar goes back to 0 instead of reaching Maximum. With a step of 12.5, the eighth row gives
' 100, which is not below 100, so the position resets.
Salta:      If Convert.ToDouble(PosizioneBarra) + PassiBarra < ProgressBar1.Maximum Then
                PosizioneBarra = PosizioneBarra + PassiBarra
            Else
                PosizioneBarra = 0
            End If
            ProgressBar1.Value = Convert.ToInt32(PosizioneBarra)
            ' Delete comes before MoveNext so the row just posted is the one removed.
            rrcd0.Delete()
            rrcd0.MoveNext()

        Loop
        Close_rrcd()


        ' Reports the range of numbers posted in this run; if no row was posted, Inizio is still
        ' 0.
        MsgBox(S_InfoRegTra & Inizio & S_InfoAnd & Fine)
        ' Clears the branch that DGAChiudiSaldi set in Sede_Passaggio during posting.
        Sede_Passaggio = 0
        ProgressBar1.Visible = False
        DGAPrepara_inserimento()
        DGACalcolaTotali()
        DGARidimensiona()

    End Sub

    Private Sub DGACommand9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DGACommand9.Click

        ' Clears the branch filter and the counter account before reloading the table, the total
        ' and the grid.
        C_Sede = 0 : CP_Conto = 0 : DGACaricaChiusure() : DGACalcolaTotali()
        DGARidimensiona()
    End Sub
    ''' <summary>
    ''' Saves the view position and makes the account of the double-clicked row the counter account
    ''' for the next posting.
    ''' </summary>
    Private Sub DGADataGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGADataGrid1.DoubleClick

        On Error Resume Next
        If IsNt(DGADataGrid1.Rows.Count) Then Exit Sub
        PosStart1 = DGADataGrid1.FirstDisplayedScrollingRowIndex

        PosDgv1 = 0
        PosDgv1 = DGADataGrid1.CurrentRow.Index
        CP_Conto = DGADataGrid1.Rows(DGADataGrid1.CurrentRow.Index).Cells("idconto").Value


    End Sub
    ''' <summary>
    ''' Only a click in the Sel column does anything: ControllaCheckCell supplies the new flag, the
    ''' working row with that id is updated, and the total and grid are reloaded. The position is
    ''' saved first so DGARidimensiona can reselect the same row.
    ''' </summary>
    Private Sub DGADataGrid1_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DGADataGrid1.CellMouseClick
        On Error Resume Next
        Dim Interruttore As Integer

        If DGADataGrid1 Is Nothing Then Exit Sub
        If IsNt(DGADataGrid1.Rows.Count) Then Exit Sub
        Dim Colonna As String
        Colonna = DGADataGrid1.Columns(e.ColumnIndex).Name
        Select Case LCase(Colonna)
            Case "sel"

                Interruttore = ControllaCheckCell(DGADataGrid1, e.ColumnIndex)

                PosStart1 = DGADataGrid1.FirstDisplayedScrollingRowIndex
                PosDgv1 = DGADataGrid1.CurrentRow.Index
                N_riga = DGADataGrid1.Rows(DGADataGrid1.CurrentRow.Index).Cells("id").Value
                sql = "update " & NomeTabella & " set Sel = " & Interruttore
                sql = sql & vbCrLf & " where Id = " & DGADataGrid1.Rows(PosDgv1).Cells("id").Value
                EseguiSqlComm(sql)
                DGACalcolaTotali()
                DGARidimensiona()
            Case Else
                Exit Sub

        End Select


    End Sub
    ''' <summary>
    ''' F12 resets every row height to 19. Other keys save the position and run the shortcuts:
    ''' Ctrl+A and Ctrl+B set Sel for every row of the current account, and Ctrl+X and Ctrl+Z set it
    ''' for the whole table after a confirmation.
    ''' </summary>
    Private Sub DGADataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DGADataGrid1.KeyUp
        On Error Resume Next
        If DGADataGrid1 Is Nothing Then Exit Sub
        PosStart1 = DGADataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DGADataGrid1.CurrentRow.Index
        If eventArgs.KeyCode = Keys.F12 Then
            DGADataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DGADataGrid1.Rows
                r.Height = 19
            Next

        Else

            On Error Resume Next
            If IsNt(DGADataGrid1.Rows.Count) Then Exit Sub
            PosStart1 = DGADataGrid1.FirstDisplayedScrollingRowIndex

            PosDgv1 = 0
            PosDgv1 = DGADataGrid1.CurrentRow.Index

            ' And binds tighter than Or, so the help box opens on Ctrl+[ or on F3 alone.
            If eventArgs.Control And eventArgs.KeyCode = Keys.OemOpenBrackets Or eventArgs.KeyCode = Keys.F3 Then
                MsgBox("<Ctrl> + A - Togli il conto" & vbCrLf & "<Ctrl> + B - Aggiungi il conto" & vbCrLf & S_InfoCtrlX_UnSelectAll & vbCrLf & S_InfoCtrlZ_SelectAll & vbCrLf)


            Else
                If eventArgs.Control And eventArgs.KeyCode = Keys.A Then
                    N_riga = DGADataGrid1.Rows(DGADataGrid1.CurrentRow.Index).Cells("idtransazione").Value
                    ' Ctrl+A clears the flag on every working row that has the current row's
                    ' account, not only on the current row.
                    sql = "update " & NomeTabella & " set Sel = 0 where idConto = " & DGADataGrid1.Rows(DGADataGrid1.CurrentRow.Index).Cells("idconto").Value
                    EseguiSqlComm(sql)
                    DGACalcolaTotali()
                    DGARidimensiona()
                End If
                If eventArgs.Control And eventArgs.KeyCode = Keys.B Then
                    N_riga = DGADataGrid1.Rows(DGADataGrid1.CurrentRow.Index).Cells("idtransazione").Value

                    sql = "update " & NomeTabella & " set Sel = 1 where idConto = " & DGADataGrid1.Rows(DGADataGrid1.CurrentRow.Index).Cells("idconto").Value
                    EseguiSqlComm(sql)
                    DGACalcolaTotali()
                    DGARidimensiona()

                End If
                If eventArgs.Control And eventArgs.KeyCode = Keys.X Then
                    If MsgBox(S_Ask_UnFlagtAll, MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                        Exit Sub
                    End If

                    ' Ctrl+X clears the flag on every row in the table, including rows hidden by
                    ' the current Curr mode.
                    sql = "update " & NomeTabella & " set Sel = 0 "
                    EseguiSqlComm(sql)
                    DGACalcolaTotali()
                    DGARidimensiona()

                End If

                If eventArgs.Control And eventArgs.KeyCode = Keys.Z Then
                    If MsgBox(S_Ask_FlagAll, MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                        Exit Sub
                    End If

                    sql = "update " & NomeTabella & " set Sel = 1 "
                    EseguiSqlComm(sql)
                    DGACalcolaTotali()
                    DGARidimensiona()

                End If
            End If


            Exit Sub
Errore:
            MsgBox(Err.Description)
            Resume Next
        End If
    End Sub


    ''' <summary>
    ''' Enter or Tab in the description moves focus to the posting button; the key itself is passed
    ''' through unchanged.
    ''' </summary>
    Private Sub DGADescrizione_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DGADescrizione.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            On Error Resume Next
            DGACommand3.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Shows the sum of Euro over all working rows of the current Curr mode, whether or not they
    ''' are selected. The label starts at 0.00. With no matching rows SUM returns a NULL, the
    ''' assignment to the Double fails and is skipped, and the label stays at 0.00.
    ''' </summary>
    Private Sub DGACalcolaTotali()
        On Error Resume Next
        Dim rs5 As New ADODB.Recordset
        sql = " SELECT"
        sql = sql & vbCrLf & " SUM(Euro ) As Saldo"
        sql = sql & vbCrLf & " from " & NomeTabella
        If DGACheck4.Checked = True Then
            sql = sql & " Where  " & NomeTabella & ".Curr  =0 "
        Else
            sql = sql & " Where  NOT " & NomeTabella & ".Curr  =0 "
        End If
        Dim Saldo As Double
        DGAsaldoProgetti.Text = FormatNumber(0, 2, TriState.False)
        With rs5
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF Then
            Else

                Saldo = .Fields("saldo").Value
                DGAsaldoProgetti.Text = FormatNumber(Saldo, 2, TriState.False)
            End If
            .Close()

        End With
        rs5 = Nothing
        Me.Cursor = System.Windows.Forms.Cursors.Default


    End Sub
    ''' <summary>
    ''' Rebuilds the working table after a confirmation. It drops and recreates the table, fills it
    ''' with the yearly sums of partitadoppia grouped by eight keys, adds reference balances, and
    ''' removes empty groups. The date in DataFine and a branch are both required. Every inserted
    ''' row starts with Sel set to 1.
    ''' </summary>
    Private Sub DGACaricaChiusure()
        If IsNt(DataFine.Text) OrElse Not IsDate(DataFine.Text) Then Exit Sub
        If IsNt(C_Sede) = True Then Exit Sub

        Me.Cursor = System.Windows.Forms.Cursors.Default
        If MsgBox(S_Ricalcolo, MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        On Error Resume Next
        ' The drop may fail when the table does not exist yet; errors are ignored until the
        ' insert.
        sql = "drop TABLE [" & NomeTabella & "] "
        EseguiSqlComm(sql)
        sql = "Create TABLE [" & NomeTabella & "]"
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " Id int NOT NULL IDENTITY (1, 1)"
        sql = sql & vbCrLf & " , idgruppo Int NULL"
        sql = sql & vbCrLf & " , IDConto Int NULL"
        sql = sql & vbCrLf & " , IDContatto Int NULL"
        sql = sql & vbCrLf & " , Badge Nvarchar(25) NULL"
        sql = sql & vbCrLf & " , idprogettorendiconto Int NULL"
        sql = sql & vbCrLf & " , IdSedeCompetenza INT Null"
        sql = sql & vbCrLf & " , IdSedeAmm Int NULL"
        sql = sql & vbCrLf & " , IdValuta Int NULL"
        sql = sql & vbCrLf & " , Curr Decimal (18,2) NULL "
        sql = sql & vbCrLf & " , Euro Decimal (18,2) NULL "
        sql = sql & vbCrLf & " , Saldo Decimal (18,2) NULL "
        sql = sql & vbCrLf & " , SaldoBadge Decimal (18,2) NULL "
        ' The default of 0 only applies to rows added later; the insert below writes 1 explicitly.
        sql = sql & vbCrLf & " , Sel Bit Not NULL default '0'"
        sql = sql & vbCrLf & " ) "
        EseguiSqlComm(sql)
        sql = " INSERT INTO " & NomeTabella & "("
        sql = sql & vbCrLf & "    idgruppo"
        sql = sql & vbCrLf & " , IDConto"
        sql = sql & vbCrLf & " , IDContatto"
        sql = sql & vbCrLf & " , Badge"
        sql = sql & vbCrLf & " , idprogettorendiconto"
        sql = sql & vbCrLf & " , IdSedeCompetenza"
        sql = sql & vbCrLf & " , IdSedeAmm"
        sql = sql & vbCrLf & " , IdValuta"
        sql = sql & vbCrLf & " , Curr"
        sql = sql & vbCrLf & " , Euro"
        sql = sql & vbCrLf & " , Saldo"
        sql = sql & vbCrLf & " , SaldoBadge"
        sql = sql & vbCrLf & " , Sel"
        sql = sql & vbCrLf & ")"


        sql = sql & vbCrLf & " SELECT"
        sql = sql & vbCrLf & "  idgruppo"
        sql = sql & vbCrLf & " , IDConto"
        sql = sql & vbCrLf & " , IDContatto"
        sql = sql & vbCrLf & " , Badge"
        sql = sql & vbCrLf & " , idprogettorendiconto"
        sql = sql & vbCrLf & " , IdSedeCompetenza"
        sql = sql & vbCrLf & " , IdSedeAmm"
        sql = sql & vbCrLf & " , IdValuta"
        ' Curr and Euro are the net deposit-minus-withdrawal sums in currency and in euro for each
        ' group.
        sql = sql & vbCrLf & " , Sum(ImportoDepositi - ImportoPrelievi) AS Curr"
        sql = sql & vbCrLf & " , Sum(EuroDepositi - EuroPrelievi) AS Euro"
        sql = sql & vbCrLf & " , 0 as saldo "
        sql = sql & vbCrLf & " , 0 as saldoBadge "
        sql = sql & vbCrLf & " ,1"
        sql = sql & vbCrLf & " FROM  partitadoppia"
        ' Only accounts whose conti row has idMastro 2 or 3 are considered.
        sql = sql & vbCrLf & " Where exists(select IdMastro from conti where conti.idconto = partitadoppia.idconto and conti.idMastro between 2 and 3)"

        ' Only the calendar year of DataFine counts, not its day or month.
        sql = sql & vbCrLf & " AND (  Year(DataTransazione) = " & Year(CDate(DataFine.Text)) & ") "
        If IsNt(C_Sede) = False Then sql = sql & vbCrLf & " and  idsedecompetenza = " & C_Sede
        sql = sql & vbCrLf & " GROUP BY idgruppo, IDConto, IDContatto, Badge, idprogettorendiconto, IdSedeCompetenza, IdSedeAmm, IdValuta"
        ' Checked mode keeps groups with a zero currency sum and a non-zero euro sum. The default
        ' mode keeps groups where either sum is non-zero and between -1 and 1. Example: Curr 0.40
        ' and Euro 0.36 qualifies; Curr 5.00 and Euro 4.50 does not. Curr 0 and Euro 0.50 is
        ' inserted in default mode but hidden by the grid's Curr filter.
        If DGACheck4.Checked = True Then
            sql = sql & vbCrLf & " HAVING (SUM(ImportoDepositi - ImportoPrelievi) =0) And (Not (SUM(EuroDepositi - EuroPrelievi) = 0)) "
        Else
            sql = sql & vbCrLf & " HAVING (SUM(ImportoDepositi - ImportoPrelievi) BETWEEN - 1 And 1) And (Not (SUM(ImportoDepositi - ImportoPrelievi) = 0)) "
            sql = sql & vbCrLf & " Or              (SUM(EuroDepositi - EuroPrelievi) BETWEEN - 1 And 1) And (Not (SUM(EuroDepositi - EuroPrelievi) = 0)) "
        End If
        ' From here a failure shows the message, saves the failing SQL through SalvaInTxtComando,
        ' and carries on with the next statement.
        On Error GoTo Errore
        cn.Execute(sql)


        ' For rows without a badge, Saldo is the year's euro sum over matching postings without a
        ' badge. The subquery does not compare the project, so it spans projects. Under SQL
        ' comparison rules a NULL contact matches nothing, so such rows get NULL here and 0
        ' further on.
        sql = " UPDATE " & NomeTabella & " SET Saldo ="
        sql = sql & vbCrLf & " (SELECT        SUM(EuroDepositi - EuroPrelievi) AS Expr1"
        sql = sql & vbCrLf & "      FROM           partitadoppia AS P"
        sql = sql & vbCrLf & "       WHERE     (  Year(DataTransazione) = " & Year(CDate(DataFine.Text)) & ") "
        sql = sql & vbCrLf & "      AND (idgruppo = " & NomeTabella & ".idgruppo) "
        sql = sql & vbCrLf & "      AND (IDConto = " & NomeTabella & ".IDConto) "
        sql = sql & vbCrLf & "      AND (IDContatto = " & NomeTabella & ".IDContatto)"
        sql = sql & vbCrLf & "      AND (IDSedeCompetenza = " & NomeTabella & ".IDSedeCompetenza) "
        sql = sql & vbCrLf & "      AND (IdSedeAmm = " & NomeTabella & ".IdSedeAmm) "
        sql = sql & vbCrLf & "      AND (IdValuta = " & NomeTabella & ".IdValuta) "
        sql = sql & vbCrLf & "      AND (Badge Is Null)"
        If IsNt(C_Sede) = False Then sql = sql & vbCrLf & " and  " & NomeTabella & ".idsedecompetenza = " & C_Sede
        sql = sql & vbCrLf & "      )  "
        sql = sql & vbCrLf & "     WHERE  (Badge Is Null)"
        cn.Execute(sql)

        ' The badged counterpart: rows with a badge get SaldoBadge from postings with the same
        ' badge.
        sql = " UPDATE " & NomeTabella & " SET SaldoBadge ="
        sql = sql & vbCrLf & "  (SELECT        SUM(EuroDepositi - EuroPrelievi) AS Expr1"
        sql = sql & vbCrLf & "      FROM           partitadoppia AS P"
        sql = sql & vbCrLf & "       WHERE      ( Year(DataTransazione) = " & Year(CDate(DataFine.Text)) & ") "
        sql = sql & vbCrLf & "      AND (idgruppo = " & NomeTabella & ".idgruppo) "
        sql = sql & vbCrLf & "      AND (IDConto = " & NomeTabella & ".IDConto) "
        sql = sql & vbCrLf & "      AND (IDContatto = " & NomeTabella & ".IDContatto)"
        sql = sql & vbCrLf & "      AND (IDSedeCompetenza = " & NomeTabella & ".IDSedeCompetenza) "
        sql = sql & vbCrLf & "      AND (IdSedeAmm = " & NomeTabella & ".IdSedeAmm) "
        sql = sql & vbCrLf & "      AND (IdValuta = " & NomeTabella & ".IdValuta) "
        sql = sql & vbCrLf & "      AND (Badge = " & NomeTabella & ".Badge)"
        If IsNt(C_Sede) = False Then sql = sql & vbCrLf & " and  " & NomeTabella & ".idsedecompetenza = " & C_Sede
        sql = sql & vbCrLf & "      )  "
        sql = sql & vbCrLf & "     WHERE NOT  (Badge Is Null)"
        cn.Execute(sql)
        ' Both balances are turned from NULL into 0 before they are compared.
        sql = " UPDATE " & NomeTabella & " SET Saldo = 0 where  saldo IS NULL"
        cn.Execute(sql)
        sql = " UPDATE " & NomeTabella & " SET SaldoBadge = 0 where  SaldoBadge IS NULL"
        cn.Execute(sql)
        ' Because the two updates touch disjoint rows, badged rows end up with Saldo equal to
        ' SaldoBadge while rows without a badge keep their own Saldo.
        sql = " UPDATE " & NomeTabella & " SET Saldo = saldoBadge where (saldo =0 ) and not (SaldoBadge =0 )"
        cn.Execute(sql)

        Me.Cursor = System.Windows.Forms.Cursors.Default

        ' Removes groups where both the currency and euro sums are zero before the grid is
        ' rebound.
        sql = "delete from " & NomeTabella
        sql = sql & vbCrLf & "  where"
        sql = sql & vbCrLf & "  (Curr =0)"
        sql = sql & vbCrLf & " and  (Euro =0)"
        EseguiSqlComm(sql)
        DGARidimensiona()
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Exit Sub
Errore:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Resume Next
    End Sub
    ''' <summary>
    ''' Switching mode rebuilds the table for the new HAVING rule, which asks for confirmation, then
    ''' refreshes the grid and the total.
    ''' </summary>
    Private Sub DGACheck4_CheckedChanged(sender As Object, e As EventArgs) Handles DGACheck4.CheckedChanged
        DGACaricaChiusure()
        DGARidimensiona()
        DGACalcolaTotali()

    End Sub
    Private Sub DGADCBItem_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGADCBItem.SelectionChangeCommitted
        If DGADCBItem.SelectedValue Is Nothing Then Exit Sub


        ' Stores the chosen counter account and moves on to the description.
        CP_Conto = DGADCBItem.SelectedValue
        DGADCBItem.Text = DGADCBItem.GetItemText(DGADCBItem.SelectedItem)
        DGADescrizione.Focus()
    End Sub
    Private Sub DGADCBItem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DGADCBItem.Enter
        If IsNt(CP_Conto) = False Then


            ' Shows the name of the current counter account, looked up through CaricaValore, and
            ' selects the text for overtyping.
            DGADCBItem.Text = CaricaValore("conti", "NomeConto", "idconto", CP_Conto)
        Else
            DGADCBItem.Text = ""

        End If

        DGADCBItem.Select(0, Len(DGADCBItem.Text))

    End Sub
    Private Sub DGADCBItem_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DGADCBItem.KeyPress
        ' Enter and Tab are swallowed; focus only moves on once an account is chosen.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True

            If IsNt(CP_Conto) = False Then DGADescrizione.Focus()

        End If

    End Sub
    Private Sub DGADCBItem_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DGADCBItem.KeyUp
        ' Delete without Shift clears the counter account and reloads the table, the total and the
        ' grid.
        If e.KeyCode = System.Windows.Forms.Keys.Delete And e.Shift = 0 Then
            CP_Conto = 0
            DGACaricaChiusure()
            DGACalcolaTotali()
            DGARidimensiona()
        End If
    End Sub
    ''' <summary>
    ''' Drops the working table and clears the shared counters before closing; the close handler
    ''' tries the drop again and ignores the error.
    ''' </summary>
    Private Sub DGACommand4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DGACommand4.Click
        On Error Resume Next
        sql = "drop TABLE [" & NomeTabella & "] "
        EseguiSqlComm(sql)
        N_transizione = 0
        Sede_Passaggio = 0
        N_riga = 0
        Me.Close()
    End Sub
    ''' <summary>
    ''' Copies all grid cells through the clipboard into sheet ExpForm of a new Excel workbook,
    ''' resizes the rows and columns, deletes column A, and saves the workbook under the form's
    ''' name.
    ''' </summary>
    Private Sub DGACommand8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DGACommand8.Click
        If DGADataGrid1 Is Nothing Then Exit Sub
        Dim NF As String
        'CREA EXCEL
        GetExcel(NomeFolderTemp & "\ExpForm.xlsx")
        MyXl.Application.Visible = True
        FocusSheet("ExpForm")
        DGADataGrid1.SelectAll()
        Clipboard.SetDataObject(DGADataGrid1.GetClipboardContent()) 'Copia i dati nella clipboard

        xlSheet.Range("A1").Activate() 'posiziona il cursore sulla riga 1 colonna A dell'excell attivo
        xlSheet.Paste() 'Ingolla i dati dalla clipboard
        xlSheet.Cells.Select()
        xlSheet.Cells.RowHeight = 14.4
        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()

        xlSheet.Columns("A:A").Select()
        MyXl.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToLeft)
        NF = Me.Name

        SalvaXls(NF)
    End Sub
    Private Sub DataFine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataFine.Enter
        Me.Cursor = System.Windows.Forms.Cursors.Default


        ' An empty end date defaults to 31 December of the year after F_DataBilancio; a balance
        ' date in year Y gives 31 December of Y+1.
        If IsNt(DataFine.Text) = True Then DataFine.Text = DateSerial(Year(F_DataBilancio()) + 1, 12, 31)
        With DataFine
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub DataFine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataFine.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' On Enter, Formatta_data normalises the text and sets valida. An invalid date is
        ' reselected; a valid one is copied to both date boxes, CreaViewConta is run from 1
        ' January after the balance year up to the end date, and focus moves to DataReg.
        If KeyAscii = 13 Then
            If IsNt(DataFine.Text) = False Then
                Val_Data = DataFine.Text
                Formatta_data(Val_Data, valida)
                If valida = False Then
                    DataFine.SelectionStart = 0
                    DataFine.SelectionLength = Len(DataFine.Text)
                    DataFine.Focus()
                    GoTo Fine
                End If
                DataFine.Text = Val_Data
                DataReg.Text = Val_Data
                CreaViewConta(DateSerial(Year(F_DataBilancio()) + 1, 1, 1), CDate(DataFine.Text), 0)
                DataReg.Focus()

            End If
        End If
Fine:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub Datareg_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataReg.Enter

        ' The registration date needs an end date first and defaults to it when empty.
        If IsNt(DataFine.Text) = True Then DataFine.Focus() : Exit Sub
        If IsNt(DataReg.Text) = True Then DataReg.Text = DataFine.Text

        With DataReg
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Datareg_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataReg.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' On Enter, the registration date is normalised and checked with ControllaDate before
        ' focus moves to the branch combo; a failed check keeps focus on the date.
        If KeyAscii = 13 Then


            If IsNt(DataReg.Text) = False Then
                Val_Data = DataReg.Text
                Formatta_data(Val_Data, valida)
                If valida = False Then
                    DataReg.SelectionStart = 0
                    DataReg.SelectionLength = Len(DataReg.Text)
                    DataReg.Focus()

                Else

                    DataReg.Text = Val_Data
                    If ControllaDate(CDate(DataReg.Text), CDate(DataReg.Text), 10000001, Id_SedeGlobale) = False Then
                        MsgBox(S_WrongDate)
                        DataReg.Focus()
                        GoTo prova1
                    End If

                End If

                DcSedi.Focus()
            End If
        End If
prova1:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub DcSedi_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcSedi.KeyPress
        ' Enter or Tab requires a branch and an end date, then checks the registration date as the
        ' DataReg handler does before moving to the posting button.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then

            If IsNt(C_Sede) = True Then DcSedi.Focus() : Exit Sub
            If IsNt(DataFine.Text) = True Then DataFine.Focus() : Exit Sub
            If IsNt(DataReg.Text) = False Then
                Val_Data = DataReg.Text
                Formatta_data(Val_Data, valida)
                If valida = False Then
                    DataReg.SelectionStart = 0
                    DataReg.SelectionLength = Len(DataReg.Text)
                    DataReg.Focus()

                Else
                    DataReg.Text = Val_Data
                    If IsNt(C_Sede) = True Then Exit Sub
                    If ControllaDate(CDate(DataReg.Text), CDate(DataReg.Text), 10000001, Id_SedeGlobale) = False Then
                        MsgBox(S_WrongDate)

                        DataReg.Focus()
                        Exit Sub
                    End If


                End If

                DGACommand3.Focus()
            End If
        End If

    End Sub

    Private Sub DcSedi_KeyUp(sender As Object, e As KeyEventArgs) Handles DcSedi.KeyUp
        ' Delete without Shift clears the branch and reloads the table, the total and the grid.
        If e.KeyCode = System.Windows.Forms.Keys.Delete And e.Shift = 0 Then
            C_Sede = 0
            DGACaricaChiusure()
            DGACalcolaTotali()
            DGARidimensiona()
        End If
    End Sub
    ''' <summary>
    ''' Commits the branch only when both dates are filled in, then moves focus to the account
    ''' combo.
    ''' </summary>
    Private Sub DcSedi_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcSedi.SelectionChangeCommitted
        If DcSedi.SelectedValue Is Nothing Then Exit Sub

        If IsNt(DataFine.Text) = True Then DataFine.Focus() : Exit Sub

        If IsNt(DataReg.Text) = True Then DataReg.Focus() : Exit Sub

        Me.Cursor = System.Windows.Forms.Cursors.Default
        C_Sede = DcSedi.SelectedValue
        DcSedi.Text = DcSedi.GetItemText(DcSedi.SelectedItem)

        DGADCBItem.Focus()

        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    Private Sub DcSedi_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcSedi.Enter
        ' Entering the combo clears the branch filter until a new selection is committed.
        C_Sede = 0
        DcSedi.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)

        DcSedi.Select(0, Len(DcSedi.Text))
    End Sub
    ''' <summary>
    ''' Every time the combo loses focus the table is rebuilt, and DGACaricaChiusure asks for
    ''' confirmation each time.
    ''' </summary>
    Private Sub DcSedi_Leave(sender As Object, e As EventArgs) Handles DcSedi.Leave
        DGACaricaChiusure()
        DGACalcolaTotali()
        DGARidimensiona()
    End Sub
    ''' <summary>
    ''' Translates the labels and fills the branch combo with branches that have postings after
    ''' F_DataBilancio. It then fills the account combo with accounts where idprogetto is 10000001,
    ''' idmastro is 4 and idgruppi starts with D., E. or B.14. Last, it names the working table and
    ''' defaults the end date.
    ''' </summary>
    Private Sub ChiusuraPatrimonialiArrotondamento_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        C_Sede = 0
        TraduciFormChiusuraPatrimonialiArrotondamento()
        On Error Resume Next
        Dim DataDefinitiva As Date = F_DataBilancio()
        sql = "SELECT  "
        sql = sql & vbCrLf & " E.Idsede, "
        sql = sql & vbCrLf & " E.città "
        sql = sql & vbCrLf & " From elencosedi E inner join partitadoppia P on P.idsedecompetenza= e.idsede"
        sql = sql & vbCrLf & " where p.datatransazione > " & StringaData(DataDefinitiva)
        sql = sql & vbCrLf & " GROUP BY E.Idsede,E.città"
        sql = sql & vbCrLf & " ORDER BY E.città"
        CaricaCB6(DcSedi, sql, "città", "idsede")
        '
        sql = "Select idconto, NomeConto from conti"
        sql = sql & vbCrLf & " where idprogetto = 10000001 and idmastro = 4 "
        sql = sql & vbCrLf & " and (idgruppi like 'D.%' OR idgruppi like 'E.%' or Idgruppi like 'B.14%') "
        sql = sql & vbCrLf & " ORDER BY NomeConto"
        CaricaCB6(DGADCBItem, sql, "Nomeconto", "idconto")
        NomeTabella = "TMPArrotonda" & NomePc

        On Error Resume Next
        ComboLingua.Visible = False
        ComboLingua.Text = Id_LinguaClient
        C_Sede = 0
        If IsNt(DataFine.Text) Then DataFine.Text = DateSerial(Year(DataDefinitiva) + 1, 12, 31)
        DataFine.Focus()

        Exit Sub
        ERRORE:
        MsgBox(Err.Description)


    End Sub
    ''' <summary>
    ''' Stretches the grid, the progress bar and the title label to the form width, and the grid to
    ''' the remaining height.
    ''' </summary>
    Private Sub ChiusuraPatrimonialiArrotondamento_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        On Error Resume Next
        DGADataGrid1.Width = Me.Width - 29
        ProgressBar1.Width = Me.Width - 29
        Label21.Width = Me.Width
        Label21.SetBounds(0, 0, Me.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
        DGADataGrid1.Height = Me.Height - DGADataGrid1.Top - 40

    End Sub
    ''' <summary>
    ''' Drops the working table, ignoring errors, and hands back to the previous form through
    ''' TreatForms.
    ''' </summary>
    Private Sub ChiusuraPatrimonialiArrotondamento_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        sql = "drop TABLE [" & NomeTabella & "] "
        cn.Execute(sql)
        TreatForms.Back_Form()

    End Sub
    ''' <summary>
    ''' Sets the label texts for Id_LinguaClient, with the Else branch as the default. The
    ''' description text set here becomes the Description of every posted row unless the user edits
    ''' it.
    ''' </summary>
    Private Sub TraduciFormChiusuraPatrimonialiArrotondamento()
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                DGADescrizione.Text = "Rounding"

                Label5.Text = "Branch"
                Label7.Text = "Date"
                Label3.Text = "Account"
                Label9.Text = "Last Rcd. Number"
                Label1.Text = "Record Date"
                Label2.Text = "Description"

                Label4.Text = "Total"
                Label21.Text = "Closing Roundings"
                Label27.Text = "Exchange differences"
            Case "ES"
                DGADescrizione.Text = "Arredondamento"

                Label5.Text = "Filial"
                Label7.Text = "Fecha"
                Label3.Text = "Conta"
                Label9.Text = "Último Número de inscripción. Inserted"
                Label1.Text = "Fecha de Registro"
                Label2.Text = "Descripción"

                Label4.Text = "Total"
                Label21.Text = "Redondeos de cierre"
                Label27.Text = "Diferencias de cambio"
            Case "PO"

                DGADescrizione.Text = "Redondeo"

                Label5.Text = "Rama"
                Label7.Text = "Data"
                Label3.Text = "Cuenta"
                Label9.Text = "Último Número Reg. Inserida"
                Label1.Text = "Data de Entrada"
                Label2.Text = "Descrição"

                Label4.Text = "Total"
                Label21.Text = "Fechando Rodadas"
                Label27.Text = "Diferenças de câmbio"


            Case "FR"
                DGADescrizione.Text = "Arrondi"

                Label5.Text = "Oficine"
                Label7.Text = "Date"
                Label3.Text = "Compte"
                Label9.Text = "Dernière Nombre Reg. Inséré"
                Label1.Text = "Date d'inscription"
                Label2.Text = "Description"

                Label4.Text = "Total"
                Label21.Text = "Clôture Arrondis"
                Label27.Text = "Différ. d'échange"

            Case Else

                DGADescrizione.Text = "Arrotondamento"
                Label5.Text = "Sede Competenza"

                Label7.Text = "Data"
                Label3.Text = "Conto " & ChrW(160)
                Label9.Text = "Ultimo Numero Reg. inserito"
                Label1.Text = "Data Registrazione"
                Label2.Text = "Descrizione movimento"

                Label4.Text = "Totali"
                Label21.Text = "Chiusura Arrotondamenti"
                Label27.Text = "Differenze Cambio"


        End Select

    End Sub

End Class
