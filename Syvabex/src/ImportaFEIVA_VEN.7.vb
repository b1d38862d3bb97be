' Shows and checks an imported electronic invoice held in a per-workstation temporary table, whose
' name is FE_Temp followed by NomePc. FineImport totals the invoice's line amounts and its summary
' amounts next to the document total, then warns if Partitadoppia already has a matching entry.
' RidimensionaIntestazione fills the header grid DataGrid2 and then calls
' RidimensionaIntestazioneB, which fills the payment grid DataGrid4, where only the Causale column
' can be edited. The Enter handlers of Data and Data_report send focus back until Tipoiva,
' Sezionale_Iva and C_ProgettoR are set, so the registration date comes before the report date,
' and Enter or Tab confirms each one. The routines take turns reusing the shared fields sql,
' rrcd0, rrcd1, cn, cs2 and Command02.
Imports VB = Microsoft.VisualBasic
Imports ADODB
Partial Public Class ImportaFEIVA_VEN
	Inherits System.Windows.Forms.Form

    Private Sub FineImport()
        ' With errors skipped, a query or conversion that fails leaves its boxes at the "0" set
        ' below, and execution still reaches every Close call.
        On Error Resume Next
        ' Resets all six computed boxes first, so totals from an earlier import cannot survive a
        ' failing query; TFatt shows the declared document total beside the two sums.
        TDettaglio.Text = "0" : TPiede.Text = "0" : TImpDett.Text = "0" : TIvaDett.Text = "0" : TFatt.Text = FormatNumber(C_ImportoTotaleDocumento, 2) : TImpPiede.Text = "0" : TIvaPiede.Text = "0"

        ' Line-level totals from PrezzoTotale and QuotaIVA over every row of the temp table. For
        ' example, lines of 100 and 50 with VAT of 22 and 11 give TotImp 150,00, TIva 33,00 and
        ' Totale 183,00.
        sql = " SELECT"
        sql = sql & vbCrLf & "Sum (F.PrezzoTotale) as TotImp"
        sql = sql & vbCrLf & ", Sum(F.QuotaIVA) as TIva"
        sql = sql & vbCrLf & ", Sum(F.PrezzoTotale+F.QuotaIVA) as Totale"
        sql = sql & vbCrLf & " FROM FE_Temp" & NomePc & " AS F"
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd0.EOF = False Then
            TImpDett.Text = FormatNumber(rrcd0.Fields("TotImp").Value, 2)
            TIvaDett.Text = FormatNumber(rrcd0.Fields("TIva").Value, 2)
            TDettaglio.Text = FormatNumber(rrcd0.Fields("Totale").Value, 2)
        End If
        ' rrcd0 is reused by the next query, so it has to be closed before it is opened again.
        rrcd0.Close()

        ' Summary-level totals from ImponibileImporto and Imposta, shown in the Piede boxes. When
        ' the invoice summary agrees with its lines, these equal the three Dett boxes.
        sql = " SELECT"
        sql = sql & vbCrLf & "Sum (F.ImponibileImporto) as TotImp"
        sql = sql & vbCrLf & ", Sum(F.Imposta) as TIva"
        sql = sql & vbCrLf & ", Sum(F.ImponibileImporto+F.Imposta) as Totale"
        sql = sql & vbCrLf & " FROM FE_Temp" & NomePc & " AS F"
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd0.EOF = False Then
            TImpPiede.Text = FormatNumber(rrcd0.Fields("TotImp").Value, 2)
            TIvaPiede.Text = FormatNumber(rrcd0.Fields("TIva").Value, 2)
            TPiede.Text = FormatNumber(rrcd0.Fields("Totale").Value, 2)
        End If
        rrcd0.Close()

        ' Duplicate check: it matches on contact, invoice date and invoice number, with the number
        ' compared against NumeroFatturaAcquisto. A match only shows a warning and does not stop
        ' anything.
        With rrcd1
            sql = "SELECT * FROM FE_Temp" & NomePc & " AS F"
            sql = sql & vbCrLf & " where exists"
            sql = sql & vbCrLf & "(Select idcontatto from Partitadoppia"
            sql = sql & vbCrLf & "      Where idcontatto = F.idcontatto"
            sql = sql & vbCrLf & "      And datafattura = F.data"
            sql = sql & vbCrLf & "      And NumeroFatturaAcquisto = F.Numero)"
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF = False Then
                ' The recordset is closed before the modal box, so it is not held open while the
                ' message waits.
                .Close()
                MsgBox("Fattura già registrata!!!!")
            Else
                .Close()
            End If
        End With
    End Sub

    ''' <summary>
    ''' The registration date can be entered only after the VAT type, the VAT register and the
    ''' project are chosen. Until then focus jumps to the first missing one, in that order.
    ''' </summary>
    Private Sub Data_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data.Enter
        If IsNt(Tipoiva) Then
            Combo4.Focus()
        Else
            If IsNt(Sezionale_Iva) Then
                DCSezionale.Focus()
            Else
                If IsNt(C_ProgettoR) Then
                    DCProgetti.Focus()
                Else
                    CaricaDataReg()
                    ' An empty registration date takes the document date.
                    If IsNt(Data.Text) = True And IsNt(DataDoc.Text) = False Then Data.Text = DataDoc.Text
                    ' The registration date may not precede the document date: Data 01/03 with
                    ' DataDoc 05/03 becomes 05/03.
                    If IsDate(Data.Text) AndAlso IsDate(DataDoc.Text) AndAlso CDate(Data.Text) < CDate(DataDoc.Text) Then Data.Text = DataDoc.Text
                    ' This runs after the document-date rule, so when the document predates
                    ' Id_DataEsercizio the fiscal-year date wins.
                    If IsDate(Data.Text) AndAlso CDate(Data.Text) < Id_DataEsercizio Then Data.Text = Id_DataEsercizio ' la mette obbligatoriamente in base ediazione esercizio
                    If UsaSedeAmm() = False And IsNt(C_SedeComp) = False Then C_SedeAmm = C_SedeComp
                    ' Selecting the whole text lets typing replace it.
                    With Data : .Select(0, Len(.Text)) : End With
                End If
            End If
        End If
    End Sub
    
    ''' <summary>
    ''' Only Enter (13) and Tab (9) confirm the date; every other key reaches the box unchanged.
    ''' </summary>
    Private Sub Data_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Risultato1 As Boolean
        If KeyAscii = 13 Or KeyAscii = 9 Then
            ' Marking the key handled keeps the Enter or Tab character out of the box.
            eventArgs.Handled = True
            Dim TestoData As String = Data.Text
            Formatta_data(TestoData, Risultato1)
            ' If formatting fails, the text is selected for retyping and focus stays here; on
            ' success the rewritten TestoData replaces the box text.
            If Risultato1 = False Then
                With Data : .Select(0, Len(.Text)) : End With
                Exit Sub
            End If
            Data.Text = TestoData
            ' With a project chosen, DataDefinitivaLeggi must accept the date; otherwise the error
            ' is shown and focus stays on Data.
            If IsNt(C_ProgettoR) = False Then
                If DataDefinitivaLeggi(CDate(Data.Text)) Then
                Else
                    MsgBox(S_WrongDate(), vbCritical)
                    Data.Focus()
                    Exit Sub
                End If
            End If
            ' Repeats the document-date floor from Data_Enter, because the user may have typed an
            ' earlier date.
            If CDate(Data.Text) < CDate(DataDoc.Text) Then Data.Text = DataDoc.Text
            ' Focus then moves on to the report date.
            Data_report.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Applies the same three prerequisites as Data_Enter, then checks that a valid registration
    ''' date exists before any report date is offered.
    ''' </summary>
    Private Sub Data_report_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data_report.Enter
        On Error Resume Next
        If IsNt(Tipoiva) Then
            Combo4.Focus()
        Else
            If IsNt(Sezionale_Iva) Then
                DCSezionale.Focus()
            Else
                If IsNt(C_ProgettoR) Then
                    DCProgetti.Focus()
                Else
                    If IsDate(Data.Text) = False Then
                        MsgBox(S_WrongDate(), vbCritical)
                        Data.Focus()
                        Exit Sub
                    End If
                    ' ControllaDate is given a one-day range, from Data to Data, together with the
                    ' project and the global site, so the registration date alone is validated
                    ' here.
                    If ControllaDate(CDate(Data.Text), CDate(Data.Text), C_ProgettoR, Id_SedeGlobale) = False Then
                        MsgBox(S_WrongDate(), vbCritical)
                        Data.Focus()
                        Exit Sub
                    End If
                    ' The report date defaults to the registration date when it is not a valid
                    ' date or still equals today. For example, a report date of today with Data
                    ' 05/03 becomes 05/03.
                    If IsDate(Data_report.Text) = False OrElse CDate(Data_report.Text) = CDate(CStr(Today)) Then Data_report.Text = Data.Text
                    ' If the registration date was empty as well, C_Data is used instead.
                    If IsNt(Data_report.Text) Then Data_report.Text = C_Data
                    With Data_report : .Select(0, Len(.Text)) : End With
                End If
            End If
        End If
    End Sub

    Private Sub Data_report_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data_report.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter or Tab confirms the report date, the same way as in Data_KeyPress.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            Dim Risultato11 As Boolean
            Dim TestoData As String = Data_report.Text
            Formatta_data(TestoData, Risultato11)
            If Risultato11 = False Then
                Data_report.Focus()
                Exit Sub
            Else
                Data_report.Text = TestoData
                ' Checks the range from the registration date to the report date. On failure focus
                ' returns to Data, not to this box, because the registration date is the one to
                ' correct.
                If ControllaDate(CDate(Data.Text), CDate(Data_report.Text), C_ProgettoR, Id_SedeGlobale) = False Then
                    MsgBox(S_WrongDate(), vbCritical)
                    Data.Focus()
                    Exit Sub
                End If
                ' A report date outside the project's validity only warns; focus still moves on to
                ' the contact.
                If DataValiditaProgetto(CDate(Data_report.Text), C_ProgettoR) = False Then
                    MsgBox(S_NonElDate(), vbCritical)
                End If
                DcContatti.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads the header data of each temp row that has a company name, ordered by Id. Check1 places
    ''' the name stored in Contatti for the linked contact beside the name read from the file, and
    ''' the joins add descriptions for the document type and the transmission format.
    ''' </summary>
    Public Sub RidimensionaIntestazione()
        ' The errore handler shows the message and resumes at the next statement, so one failing
        ' step does not stop the rest of the layout.
        On Error GoTo errore

        sql = " Select "
        sql = sql & vbCrLf & " F.Id"
        sql = sql & vbCrLf & " , F.FormatoTrasmissione"
        sql = sql & vbCrLf & " , FETD1.Descrizione"
        sql = sql & vbCrLf & " , F.TipoDocumento"
        sql = sql & vbCrLf & " , FETD.Descrizione"
        sql = sql & vbCrLf & " , F.Data"
        sql = sql & vbCrLf & " , DataTransazione"
        sql = sql & vbCrLf & " , DataReport"
        sql = sql & vbCrLf & " , IdPaese"
        sql = sql & vbCrLf & " , IdCodice"
        sql = sql & vbCrLf & " , F.NomeSocietà"
        sql = sql & vbCrLf & " , C.NomeSocietà As Check1"
        sql = sql & vbCrLf & " , F.Indirizzo"
        sql = sql & vbCrLf & " , F.CAP"
        sql = sql & vbCrLf & " , F.Città"
        sql = sql & vbCrLf & " , F.StatoOProvincia"
        sql = sql & vbCrLf & " , F.Nazione"
        sql = sql & vbCrLf & " , F.PartitaIva"
        sql = sql & vbCrLf & " , F.CodiceFiscale"
        sql = sql & vbCrLf & " FROM FE_Temp" & NomePc & " As F"
        sql = sql & vbCrLf & " LEFT Join Valute V On V.id = F.IdValuta"
        sql = sql & vbCrLf & " Left Join Contatti C On C.IdContatto = F.IdContatto"
        sql = sql & vbCrLf & " Left Join PROGETTI P On P.Id = F.IdProgettoRendiconto"
        sql = sql & vbCrLf & " Left Join FE_TipoDoc FETD On FETD.Codice = F.TipoDocumento"
        sql = sql & vbCrLf & " Left Join FE_FormatoTrasmissione FETD1 On FETD1.Codice = F.FormatoTrasmissione"
        sql = sql & vbCrLf & " WHERE Not F.NomeSocietà Is NULL"
        sql = sql & vbCrLf & " ORDER BY ID"


        ' DataTable.Load reads every row before cs2 is closed further down, so the grid works from
        ' memory and not from the connection.
        Apri_Cs2()
        Dim TabellaTemporanea As New DataTable
        Command02 = cs2.CreateCommand
        Command02.CommandText = sql
        TabellaTemporanea.Clear()
        TabellaTemporanea.Load(Command02.ExecuteReader())
        Command02.Dispose()
        DataGrid2.InitializeLifetimeService()
        ' The bound grid generates its columns in SELECT order, which is why the code below
        ' addresses them by index: 0 Id, 1 FormatoTrasmissione, 2 its description, 3
        ' TipoDocumento, 4 its description, 5 Data, and so on.
        Dim bindingSource1 As New BindingSource(TabellaTemporanea, Nothing)
        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = bindingSource1


        If (Not (DataGrid2.DataSource) Is Nothing) Then

            ' Each header gets an auto-filter header cell and a 10.2-pixel font; the enumerator is
            ' disposed if it supports that.
            Dim Colonna As IEnumerator = DataGrid2.Columns.GetEnumerator
            Do While Colonna.MoveNext
                With CType(Colonna.Current, DataGridViewColumn)
                    .HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(.HeaderCell)
                    .DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
                End With
            Loop : If (TypeOf Colonna Is IDisposable) Then CType(Colonna, IDisposable).Dispose()
        End If
        DataGrid2.RowTemplate.Height = 19
        cs2.Close()

        DataGrid2.Refresh()


        ' Colours and read-only flags are set before widths and captions. Columns 5 to 7 hold the
        ' three dates, which are hidden here and shown in DataGrid4 instead.
        FormattaIntestazione()
        ' From here on, any column access that fails is skipped silently instead of going to
        ' errore.
        On Error Resume Next
        With DataGrid2
            .Columns(0).Visible = False
            .Columns(1).Width = 45
            .Columns(2).Width = 120
            .Columns(3).Width = 40
            .Columns(4).Width = 100
            .Columns(5).Visible = False
            .Columns(6).Visible = False
            .Columns(7).Visible = False
            .Columns(8).Width = 30
            .Columns(9).Width = 100
            .Columns(10).Width = 180
            .Columns(11).Width = 180
            .Columns(12).Width = 150
            .Columns(13).Width = 40
            .Columns(14).Width = 90
            .Columns(15).Width = 40
            .Columns(16).Width = 40
            .Columns(17).Width = 80
            .Columns(18).Width = 80
        End With
        On Error Resume Next
        With DataGrid2
            .Columns(1).HeaderText = "Formato"
            .Columns(2).HeaderText = "Formato"
            .Columns(3).HeaderText = "Tipo D"
            .Columns(4).HeaderText = "Tipo Documento"
            .Columns(5).HeaderText = "Data Fatt."
            .Columns(6).HeaderText = "Data Reg"
            .Columns(7).HeaderText = "Data Report"
            .Columns(8).HeaderText = "Id"
            .Columns(9).HeaderText = "Id Emittente"
            .Columns(10).HeaderText = "Nome Cliente"
            .Columns(11).HeaderText = "Check1"
            .Columns(15).HeaderText = "Prov"
            .Columns(16).HeaderText = "Stato"
            .Columns(17).HeaderText = "P.Iva Cliente"
            .Columns(18).HeaderText = "Cod. Fisc. Vliente"
            .Columns(19).HeaderText = "Paese"
            .Columns(20).HeaderText = "P.Iva "
            .Columns(21).HeaderText = "Val"
            .Columns(22).HeaderText = "Causale"
            .Columns(232).HeaderText = "Check2"
            .Columns(24).HeaderText = "Nr. Fatt."
            .Columns(25).HeaderText = "Totale Fatt."
            .Columns(26).HeaderText = "Progetto"
        End With

        ' A single-column loop: column 25 gets two decimals with grouping, right-aligned, so
        ' 1234.5 displays as 1,234.50 or 1.234,50 depending on the culture.
        For i = 25 To 25
            DataGrid2.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid2.Columns(i).Width = 90
            DataGrid2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next


        ' Loads the payment grid straight after, so both grids show the same temp table together.
        RidimensionaIntestazioneB()

        Exit Sub
errore:
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Every column gets a light-yellow background and is marked read-only. The grid itself stays
    ''' editable, but with all its columns locked no cell of DataGrid2 can be changed.
    ''' </summary>
    Private Sub FormattaIntestazione()
        On Error Resume Next

        With DataGrid2
            For i = 0 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next
        End With

        DataGrid2.ReadOnly = False


        With DataGrid2
            For i = 0 To DataGrid2.ColumnCount - 1
                .Columns(i).ReadOnly = True
            Next
        End With
    End Sub
    ''' <summary>
    ''' Loads the payment and description data of the same rows, those with a company name, with no
    ''' ORDER BY. The joins turn the payment condition and payment mode codes into descriptions,
    ''' giving 15 columns: 0 Id up to 14 IBAN, with 7 Causale and 13 ImportoPagamento.
    ''' </summary>
    Public Sub RidimensionaIntestazioneB()

        On Error GoTo errore

        sql = " SELECT"
        sql = sql & vbCrLf & " F.Id"
        sql = sql & vbCrLf & " , F.IdPaesePIVA"
        sql = sql & vbCrLf & " , F.IdParIvaC"
        sql = sql & vbCrLf & " , F.Data"
        sql = sql & vbCrLf & " , F.DataTransazione"
        sql = sql & vbCrLf & " , F.DataReport"
        sql = sql & vbCrLf & " , F.Numero"
        sql = sql & vbCrLf & " , F.Causale"
        sql = sql & vbCrLf & " , F.CondizioniPagamento"
        sql = sql & vbCrLf & " , FMT.Descrizione As CondPagamento"
        sql = sql & vbCrLf & " , F.ModalitaPagamento"
        sql = sql & vbCrLf & " , FMD.Descrizione"
        sql = sql & vbCrLf & " , F.DataScadenzaPagamento"
        sql = sql & vbCrLf & " , F.ImportoPagamento"
        sql = sql & vbCrLf & " , F.IBAN"
        sql = sql & vbCrLf & " FROM   FE_Temp" & NomePc & " As F "
        sql = sql & vbCrLf & " LEFT JOIN FE_ModoPagamento As FMD On F.ModalitaPagamento = FMD.CODICE "
        sql = sql & vbCrLf & " LEFT JOIN FE_TipoPagamento As FMT On F.CondizioniPagamento = FMT.CODICE"
        sql = sql & vbCrLf & " WHERE Not F.NomeSocietà Is NULL"

        Apri_Cs2()
        Dim TabellaTemporanea As New DataTable
        Command02 = cs2.CreateCommand
        Command02.CommandText = sql
        TabellaTemporanea.Clear()
        TabellaTemporanea.Load(Command02.ExecuteReader())
        Command02.Dispose()
        DataGrid4.InitializeLifetimeService()
        Dim bindingSource1 As New BindingSource(TabellaTemporanea, Nothing)
        DataGrid4.ReadOnly = False
        DataGrid4.DataSource = bindingSource1


        If (Not (DataGrid4.DataSource) Is Nothing) Then

            Dim Colonna As IEnumerator = DataGrid4.Columns.GetEnumerator
            Do While Colonna.MoveNext
                With CType(Colonna.Current, DataGridViewColumn)
                    .HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(.HeaderCell)
                    .DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
                End With
            Loop : If (TypeOf Colonna Is IDisposable) Then CType(Colonna, IDisposable).Dispose()
        End If
        DataGrid4.RowTemplate.Height = 19
        cs2.Close()

        DataGrid4.Refresh()
        ' Read-only flags and colours are applied before the widths and captions below.
        FormattaIntestazioneB()

        ' Here errors are skipped without any message, and the errore handler also just resumes.
        On Error Resume Next
        With DataGrid4
            .Columns(0).Visible = False
            .Columns(1).Width = 50
            .Columns(2).Width = 80
            .Columns(3).Width = 70
            .Columns(4).Width = 70
            .Columns(5).Width = 70
            .Columns(6).Width = 70
            .Columns(7).Width = 295
            .Columns(8).Width = 50
            .Columns(9).Width = 90
            .Columns(10).Width = 50
            .Columns(11).Width = 90
            .Columns(12).Width = 70
            .Columns(13).Width = 90
            .Columns(14).Width = 170
        End With
        With DataGrid4
            ' Column 0 is the hidden Id, so it gets an empty caption.
            .Columns(0).HeaderText = ""
            .Columns(1).HeaderText = "Stato C."
            .Columns(2).HeaderText = "P.IVA Emittente"
            .Columns(3).HeaderText = "Data Fatt."
            .Columns(4).HeaderText = "Data Reg."
            .Columns(5).HeaderText = "Data Report"

            .Columns(6).HeaderText = "Num. Fattura"
            .Columns(7).HeaderText = "Descrizione operazione"
            .Columns(8).HeaderText = "C.Pag."
            .Columns(9).HeaderText = "Condiz. Pagamento"
            .Columns(10).HeaderText = "Mod."
            .Columns(11).HeaderText = "Modalità Pag."
            .Columns(12).HeaderText = "Scad. Pagamento"
            .Columns(13).HeaderText = "Importo Debito"
            .Columns(14).HeaderText = "IBAN"
        End With

        ' Only column 13, the payment amount, gets the two-decimal number format and right
        ' alignment.
        For i = 13 To 13
            DataGrid4.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid4.Columns(i).Width = 90
            DataGrid4.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

        Exit Sub
errore:
        Resume Next
    End Sub
    ''' <summary>
    ''' The background colours mark what can be done: white column 7 (Causale) is the only editable
    ''' one, light-gray column 13 is the amount, and the rest are light yellow.
    ''' </summary>
    Private Sub FormattaIntestazioneB()

        On Error Resume Next

        With DataGrid4
            For i = 0 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next

            For i = 7 To 7
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next
            For i = 13 To 13
                .Columns(i).DefaultCellStyle.BackColor = Color.LightGray
            Next
        End With

        ' The grid as a whole stays editable; the column flags below decide, locking columns 0 to
        ' 6 and 8 to the end so that only column 7 is open.
        DataGrid4.ReadOnly = False

        With DataGrid4
            For i = 0 To 6
                .Columns(i).ReadOnly = True
            Next
            For i = 7 To 7
                .Columns(i).ReadOnly = False
            Next

            For i = 8 To DataGrid4.ColumnCount - 1
                .Columns(i).ReadOnly = True
            Next
        End With
    End Sub

    ''' <summary>
    ''' A single click on the Causale cell starts editing at once, with the cell text selected;
    ''' clicks on any other column do nothing.
    ''' </summary>
    Private Sub DataGrid4_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGrid4.CellMouseClick
        Dim NomeCampo As String
        On Error Resume Next

        If DataGrid4 Is Nothing Then Exit Sub
        If IsNt(DataGrid4.Rows.Count) = True Then Exit Sub

        NomeCampo = DataGrid4.Columns(e.ColumnIndex).Name
        Select Case NomeCampo
            Case "Causale"
                DataGrid4.BeginEdit(True)
            Case Else
                Exit Sub
        End Select
    End Sub

    ''' <summary>
    ''' Before an edit starts, records the first visible row and the current row index in PosStart1
    ''' and PosDgv1, then the cell's current value in SalvaValore.
    ''' </summary>
    Private Sub DataGrid4_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles DataGrid4.CellBeginEdit
        Dim NomeCampo As String

        PosStart1 = DataGrid4.FirstDisplayedScrollingRowIndex : PosDgv1 = 0
        PosDgv1 = DataGrid4.CurrentRow.Index
        PosStart1 = DataGrid4.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid4.CurrentRow.Index
        ' A row with an empty id leaves before SalvaValore is set, so that field keeps the value
        ' from the previous edit.
        If IsNt(DataGrid4.Rows(DataGrid4.CurrentRow.Index).Cells("id").Value) Then Exit Sub
        NomeCampo = DataGrid4.Columns(e.ColumnIndex).Name

        On Error Resume Next

        SalvaValore = DataGrid4.Rows(PosDgv1).Cells(NomeCampo).Value
    End Sub

End Class
