' Handles the registration side of importing an invoice that has been staged in the per-machine
' table FE_Temp plus NomePc. The date handlers move focus through Data, then Data_report, then
' DcContatti, but first send the user back to Combo4, DCSezionale or DCProgetti while Tipoiva,
' Sezionale_Iva or C_ProgettoR is still IsNt. RidimensionaIntestazione loads the header view into
' DataGrid2 and then calls RidimensionaIntestazioneB for the payment view in DataGrid4. FineImport
' totals the staged rows and warns on a duplicate in Partitadoppia. All of these reuse the
' form-level sql string, the ADODB recordsets rrcd0 and rrcd1, and the cs2 connection with
' Command02.
Partial Public Class ImportaFEIVA_ACQ
    Inherits System.Windows.Forms.Form

    Private Sub FineImport()

        ' Every step here is best effort: if a query or a format fails, execution continues and
        ' the preset zeros stay on screen.
        On Error Resume Next

        ' The fields are zeroed first, so a query that returns no row leaves 0 rather than figures
        ' from an earlier import. TFatt always shows the document total held in
        ' C_ImportoTotaleDocumento.
        TDettaglio.Text = "0"
        TPiede.Text = "0"
        TImpDett.Text = "0"
        TIvaDett.Text = "0"
        TFatt.Text = FormatNumber(C_ImportoTotaleDocumento, 2)
        TImpPiede.Text = "0"
        TIvaPiede.Text = "0"

        ' These are line-level totals from PrezzoTotale and QuotaIVA. The query at the next step
        ' takes totals from the summary fields ImponibileImporto and Imposta of the same table, so
        ' the two sets can be set against each other and against TFatt.
        sql = " SELECT"
        sql = sql & vbCrLf & "Sum (F.PrezzoTotale) as TotImp"
        sql = sql & vbCrLf & ", Sum(F.QuotaIVA) as TIva"
        sql = sql & vbCrLf & ", Sum(F.PrezzoTotale+F.QuotaIVA) as Totale"
        sql = sql & vbCrLf & " FROM FE_Temp" & NomePc & " AS F"
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
        If Not rrcd0.EOF Then
            TImpDett.Text = FormatNumber(rrcd0.Fields("TotImp").Value, 2)
            TIvaDett.Text = FormatNumber(rrcd0.Fields("TIva").Value, 2)
            TDettaglio.Text = FormatNumber(rrcd0.Fields("Totale").Value, 2)
        End If
        rrcd0.Close()

        sql = " SELECT"
        sql = sql & vbCrLf & "Sum (F.ImponibileImporto) as TotImp"
        sql = sql & vbCrLf & ", Sum(F.Imposta) as TIva"
        sql = sql & vbCrLf & ", Sum(F.ImponibileImporto+F.Imposta) as Totale"
        sql = sql & vbCrLf & " FROM FE_Temp" & NomePc & " AS F"
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
        If Not rrcd0.EOF Then
            TImpPiede.Text = FormatNumber(rrcd0.Fields("TotImp").Value, 2)
            TIvaPiede.Text = FormatNumber(rrcd0.Fields("TIva").Value, 2)
            TPiede.Text = FormatNumber(rrcd0.Fields("Totale").Value, 2)
        End If
        rrcd0.Close()

        ' A staged row counts as already registered when Partitadoppia holds an entry with the
        ' same contact, invoice date and purchase invoice number. The user is only warned; nothing
        ' is stopped or deleted here.
        With rrcd1
            sql = "SELECT * FROM FE_Temp" & NomePc & " AS F"
            sql = sql & vbCrLf & " where exists"
            sql = sql & vbCrLf & "(Select idcontatto from Partitadoppia"
            sql = sql & vbCrLf & "      Where idcontatto = F.idcontatto"
            sql = sql & vbCrLf & "      And datafattura = F.data"
            sql = sql & vbCrLf & "      And NumeroFatturaAcquisto = F.Numero)"

            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
            If Not .EOF Then
                .Close()
                MsgBox("Fattura già registrata!!!!")
            Else
                .Close()
            End If
        End With


    End Sub

    ''' <summary>
    ''' The three guards run in a fixed order, so the first missing choice (VAT type, then VAT
    ''' register, then project) gets the focus and the date is not touched until all three are set.
    ''' </summary>
    Private Sub Data_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data.Enter
        If IsNt(Tipoiva) Then
            Combo4.Focus()
            Exit Sub
        End If
        If IsNt(Sezionale_Iva) Then
            DCSezionale.Focus()
            Exit Sub
        End If
        If IsNt(C_ProgettoR) Then
            DCProgetti.Focus()
            Exit Sub
        End If
        CaricaDataReg()
        ' The defaults and clamps run in this order, so the financial-year start wins last.
        ' Example: DataDoc 10/01, Data empty, Id_DataEsercizio 01/02 gives Data 10/01 from the
        ' document date, then 01/02 from the year start.
        If IsNt(Data.Text) And Not IsNt(DataDoc.Text) Then
            Data.Text = DataDoc.Text
        End If
        If IsDate(Data.Text) AndAlso IsDate(DataDoc.Text) AndAlso CDate(Data.Text) < CDate(DataDoc.Text) Then
            Data.Text = DataDoc.Text
        End If
        If IsDate(Data.Text) AndAlso CDate(Data.Text) < Id_DataEsercizio Then Data.Text = Id_DataEsercizio
        ' When UsaSedeAmm is false, the administrative office C_SedeAmm takes the value of
        ' C_SedeComp, provided that one is set.
        If Not UsaSedeAmm() And Not IsNt(C_SedeComp) Then C_SedeAmm = C_SedeComp
        With Data
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Only Enter (13) and Tab (9) are acted on, and they are marked handled so the key is not
    ''' passed on.
    ''' </summary>
    Private Sub Data_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Cancel As Boolean, Messaggio As String
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            Messaggio = Data.Text
            ' Formatta_data may rewrite Messaggio. The date is processed further only when it sets
            ' Cancel to True; otherwise the text is reselected and focus stays in Data.
            Formatta_data(Messaggio, Cancel)
            If Not Cancel Then
                With Data
                    .Select(0, Len(.Text))
                End With
                Exit Sub
            End If
            Data.Text = Messaggio
            ' With a project chosen, DataDefinitivaLeggi must accept the date, or the user is kept
            ' in Data with an error.
            If Not IsNt(C_ProgettoR) Then
                If DataDefinitivaLeggi(CDate(Data.Text)) Then
                Else
                    MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                    Data.Focus()
                    Exit Sub
                End If
            End If
            ' The registration date is never left earlier than the document date; an earlier entry
            ' is replaced by DataDoc.
            If CDate(Data.Text) < CDate(DataDoc.Text) Then
                Data.Text = DataDoc.Text
            End If
            Data_report.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Repeats the guards of Data_Enter, so the report date cannot be reached by clicking past the
    ''' registration date.
    ''' </summary>
    Private Sub Data_report_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data_report.Enter
        On Error Resume Next

        If IsNt(Tipoiva) Then  ' per non far scegliere se non è stato scelto tipoiva
            Combo4.Focus()
            Exit Sub
        End If

        If IsNt(Sezionale_Iva) Then
            DCSezionale.Focus()
            Exit Sub
        End If

        If IsNt(C_ProgettoR) Then
            DCProgetti.Focus()
            Exit Sub
        End If
        ' se non è una data
        If Not IsDate(Data.Text) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Data.Focus()
            Exit Sub
        End If
        ' ControllaDate is called with the registration date as both arguments, so only that
        ' single date is checked against project and site at this point.
        If Not ControllaDate(CDate(Data.Text), CDate(Data.Text), C_ProgettoR, Id_SedeGlobale) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Data.Focus()
            Exit Sub
        End If

        ' When the report date is not a date, or still equals today's date, it is replaced by the
        ' registration date. C_Data is the fallback if the text is still not a date after that.
        If Not IsDate(Data_report.Text) Or CDate(Data_report.Text) = CDate(CStr(Today)) Then
            Data_report.Text = Data.Text
        End If
        If Not IsDate(Data_report.Text) Then Data_report.Text = C_Data
        With Data_report
            .Select(0, Len(.Text))
        End With

    End Sub


    Private Sub Data_report_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data_report.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Cancel As Boolean, Messaggio As String
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            Messaggio = Data_report.Text
            ' Same Cancel rule as in Data_KeyPress: the date is processed further only when
            ' Formatta_data sets Cancel to True.
            Formatta_data(Messaggio, Cancel)
            If Not Cancel Then
                Data_report.Focus()
            Else
                Data_report.Text = Messaggio
                ' A failed range check from registration date to report date sends the user back
                ' to Data, not to Data_report.
                If Not ControllaDate(CDate(Data.Text), CDate(Data_report.Text), C_ProgettoR, Id_SedeGlobale) Then
                    MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                    Data.Focus()
                    Exit Sub
                End If
                ' A report date outside the project's validity only raises a warning; focus still
                ' moves on to DcContatti.
                If Not DataValiditaProgetto(CDate(Data_report.Text), C_ProgettoR) Then
                    MsgBox(S_NonElDate, MsgBoxStyle.Critical)
                End If
                DcContatti.Focus()
            End If
        End If
    End Sub


    ''' <summary>
    ''' The column positions set further down follow the SELECT order exactly. This query yields 19
    ''' columns, indexed 0 to 18, so adding or moving a field shifts every index that follows it.
    ''' </summary>
    Sub RidimensionaIntestazione()
        ' Until the handler is switched off further down, an error shows its description and
        ' execution continues at the next statement.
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
        ' Only rows that carry a supplier name are listed, ordered by Id.
        sql = sql & vbCrLf & " WHERE Not F.NomeSocietà Is NULL"
        sql = sql & vbCrLf & " ORDER BY ID"

        Apri_Cs2()

        Dim GSTable1 As DataTable = New DataTable
        'qui si dice al suo adattatore che userà la connessione cs2

        Command02 = cs2.CreateCommand
        Command02.CommandText = sql

        GSTable1.Clear()
        ' The whole result is copied into the DataTable, so cs2 can be closed once the grid is
        ' bound.
        GSTable1.Load(Command02.ExecuteReader())
        Command02.Dispose()


        '08/11/2018
        DataGrid2.InitializeLifetimeService()
        Dim BindingSource1 As BindingSource = New BindingSource(GSTable1, Nothing)
        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = BindingSource1


        If (DataGrid2.DataSource IsNot Nothing) Then
            Dim column As DataGridViewColumn
            For Each column In DataGrid2.Columns
                ' Each header is wrapped in an auto-filter header cell, and a fixed 10.2-pixel
                ' font is set on each column.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid2.RowTemplate.Height = 19


        cs2.Close()



        DataGrid2.Refresh()
        '31/10/2010
        FormattaIntestazione()

        '08/10/18
        On Error Resume Next
        DataGrid2.Columns.Item(0).Visible = False
        DataGrid2.Columns.Item(1).Width = 45
        DataGrid2.Columns.Item(2).Width = 120
        DataGrid2.Columns.Item(3).Width = 40
        DataGrid2.Columns.Item(4).Width = 100
        DataGrid2.Columns.Item(5).Visible = False  ' nascosto
        DataGrid2.Columns.Item(6).Visible = False  ' nascosto
        DataGrid2.Columns.Item(7).Visible = False  'nascosto
        DataGrid2.Columns.Item(8).Width = 30

        DataGrid2.Columns.Item(9).Width = 100
        DataGrid2.Columns.Item(10).Width = 180
        DataGrid2.Columns.Item(11).Width = 180
        DataGrid2.Columns.Item(12).Width = 150
        DataGrid2.Columns.Item(13).Width = 40
        DataGrid2.Columns.Item(14).Width = 90
        DataGrid2.Columns.Item(15).Width = 40
        DataGrid2.Columns.Item(16).Width = 40
        DataGrid2.Columns.Item(17).Width = 80
        DataGrid2.Columns.Item(18).Width = 80

        On Error Resume Next
        DataGrid2.Columns.Item(1).HeaderText = "Formato"
        DataGrid2.Columns.Item(2).HeaderText = "Formato"
        DataGrid2.Columns.Item(3).HeaderText = "Tipo D"
        DataGrid2.Columns.Item(4).HeaderText = "Tipo Documento"

        DataGrid2.Columns.Item(5).HeaderText = "Data Fatt."
        DataGrid2.Columns.Item(6).HeaderText = "Data Reg"
        DataGrid2.Columns.Item(7).HeaderText = "Data Report"

        DataGrid2.Columns.Item(8).HeaderText = "Id"
        DataGrid2.Columns.Item(9).HeaderText = "Id Emittente"

        DataGrid2.Columns.Item(10).HeaderText = "Nome Fornitore"
        DataGrid2.Columns.Item(11).HeaderText = "Check1"

        DataGrid2.Columns.Item(15).HeaderText = "Prov"
        DataGrid2.Columns.Item(16).HeaderText = "Stato"

        DataGrid2.Columns.Item(17).HeaderText = "P.Iva emitt."
        DataGrid2.Columns.Item(18).HeaderText = "Cod. Fisc. Emitt."
        DataGrid2.Columns.Item(19).HeaderText = "Paese"
        DataGrid2.Columns.Item(20).HeaderText = "P.Iva Cliente"

        DataGrid2.Columns.Item(21).HeaderText = "Val"
        DataGrid2.Columns.Item(22).HeaderText = "Causale"
        DataGrid2.Columns.Item(232).HeaderText = "Check2"
        DataGrid2.Columns.Item(24).HeaderText = "Nr. Fatt."

        DataGrid2.Columns.Item(25).HeaderText = "Totale Fatt."

        DataGrid2.Columns.Item(26).HeaderText = "Progetto"

        For i = 25 To 25
            DataGrid2.Columns.Item(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid2.Columns.Item(i).Width = 90
            DataGrid2.Columns.Item(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        ' DataGrid4 is loaded only after DataGrid2 has been filled and formatted.
        RidimensionaIntestazioneB()


        Exit Sub
errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Sets the grid-level ReadOnly to False and then locks each column one by one; the B variant
    ''' relies on the same pattern to unlock a single column.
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
            For i = 0 To .ColumnCount - 1
                .Columns(i).ReadOnly = True
            Next
        End With

    End Sub

    ''' <summary>
    ''' Builds the payment view. This query yields 15 columns, indexed 0 to 14, and the index-based
    ''' captions, widths and read-only ranges below depend on that order. There is no ORDER BY, so
    ''' the row order is not tied to DataGrid2.
    ''' </summary>
    Sub RidimensionaIntestazioneB()
        ' Unlike in RidimensionaIntestazione, an error here is skipped without any message.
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

        Dim GSTable1 As DataTable = New DataTable
        'qui si dice al suo adattatore che userà la connessione cs2

        Command02 = cs2.CreateCommand
        Command02.CommandText = sql

        GSTable1.Clear()
        GSTable1.Load(Command02.ExecuteReader())
        Command02.Dispose()


        '08/11/2018
        DataGrid4.InitializeLifetimeService()
        Dim BindingSource1 As BindingSource = New BindingSource(GSTable1, Nothing)
        DataGrid4.ReadOnly = False
        DataGrid4.DataSource = BindingSource1


        If (DataGrid4.DataSource IsNot Nothing) Then
            Dim column As DataGridViewColumn
            For Each column In DataGrid4.Columns
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid4.RowTemplate.Height = 19


        cs2.Close()


        DataGrid4.Refresh()
        '31/10/2010
        FormattaIntestazioneB()

        '08/10/18
        On Error Resume Next
        DataGrid4.Columns.Item(0).Visible = False
        DataGrid4.Columns.Item(1).Width = 50
        DataGrid4.Columns.Item(2).Width = 80


        DataGrid4.Columns.Item(3).Width = 70
        DataGrid4.Columns.Item(4).Width = 70
        DataGrid4.Columns.Item(5).Width = 70
        DataGrid4.Columns.Item(6).Width = 70
        DataGrid4.Columns.Item(7).Width = 295

        DataGrid4.Columns.Item(8).Width = 50
        DataGrid4.Columns.Item(9).Width = 90

        DataGrid4.Columns.Item(10).Width = 50
        DataGrid4.Columns.Item(11).Width = 90

        DataGrid4.Columns.Item(12).Width = 70

        DataGrid4.Columns.Item(13).Width = 90
        DataGrid4.Columns.Item(14).Width = 170


        DataGrid4.Columns.Item(0).HeaderText = ""
        DataGrid4.Columns.Item(1).HeaderText = "Stato C."
        DataGrid4.Columns.Item(2).HeaderText = "P.IVA Cliente"
        DataGrid4.Columns.Item(3).HeaderText = "Data Fatt."

        DataGrid4.Columns.Item(4).HeaderText = "Data Reg."
        DataGrid4.Columns.Item(5).HeaderText = "Data Report"
        DataGrid4.Columns.Item(6).HeaderText = "Num. Fattura"
        DataGrid4.Columns.Item(7).HeaderText = "Descrizione operazione"
        DataGrid4.Columns.Item(8).HeaderText = "C.Pag."
        DataGrid4.Columns.Item(9).HeaderText = "Condiz. Pagamento"
        DataGrid4.Columns.Item(10).HeaderText = "Mod."
        DataGrid4.Columns.Item(11).HeaderText = "Modalità Pag."
        DataGrid4.Columns.Item(12).HeaderText = "Scad. Pagamento"
        DataGrid4.Columns.Item(13).HeaderText = "Importo Debito"
        DataGrid4.Columns.Item(14).HeaderText = "IBAN"


        ' Column 13 is ImportoPagamento. It is shown with thousands grouping and two decimals in
        ' the current culture, right-aligned.
        For i = 13 To 13
            DataGrid4.Columns.Item(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid4.Columns.Item(i).Width = 90
            DataGrid4.Columns.Item(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

        Exit Sub
errore:
        Resume Next
    End Sub

    Private Sub FormattaIntestazioneB()
        On Error Resume Next
        With DataGrid4
            For i = 0 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next



            'imposta le colonne
            'da i a j impostare il colore bianco vedi codice sotto
            'impostare il resto a lightyellow

            For i = 7 To 7
                ' Column 7 (Causale) is white because it is the only editable column, and column
                ' 13 (the amount) is shaded grey.
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next
            For i = 13 To 13
                .Columns(i).DefaultCellStyle.BackColor = Color.LightGray
            Next

        End With
        DataGrid4.ReadOnly = False
        With DataGrid4
            ' The three ranges cover every column: 0 to 6 and 8 onward are locked and only 7 is
            ' editable. They must stay in step with the SELECT order of RidimensionaIntestazioneB.
            For i = 0 To 6
                .Columns(i).ReadOnly = True
            Next
            For i = 7 To 7
                .Columns(i).ReadOnly = False
            Next

            For i = 8 To .ColumnCount - 1
                .Columns(i).ReadOnly = True
            Next

        End With

    End Sub

    ''' <summary>
    ''' A single click in the Causale column starts editing at once with the text selected. Clicks
    ''' in other columns do nothing, and any error, such as a click outside a column, simply ends
    ''' the handler.
    ''' </summary>
    Private Sub DataGrid4_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGrid4.CellMouseClick
        Dim NomeColonna As String
        On Error GoTo uscitaNotValidate
        If DataGrid4 Is Nothing Then Exit Sub
        If IsNt(DataGrid4.Rows.Count) Then Exit Sub

        NomeColonna = DataGrid4.Columns(e.ColumnIndex).Name

        If NomeColonna = "Causale" Then
            DataGrid4.BeginEdit(True)
        Else
            Exit Sub
        End If
        Exit Sub
uscitaNotValidate:


    End Sub


    ''' <summary>
    ''' Before each edit, this stores the first visible row in PosStart1, the current row in PosDgv1
    ''' and the cell's prior value in SalvaValore, all form-level fields that other code can read.
    ''' If the row's id cell is IsNt, nothing is saved.
    ''' </summary>
    Private Sub DataGrid4_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles DataGrid4.CellBeginEdit
        Dim i As Object
        PosStart1 = DataGrid4.FirstDisplayedScrollingRowIndex
        On Error GoTo uscitaNotValidate
        PosDgv1 = 0
        PosDgv1 = DataGrid4.CurrentRow.Index
        PosStart1 = DataGrid4.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid4.CurrentRow.Index
        i = DataGrid4.Rows.Item(DataGrid4.CurrentRow.Index).Cells("id").Value()

        If IsNt((i)) Then Exit Sub
        Dim NomeColonna As String

        NomeColonna = DataGrid4.Columns(e.ColumnIndex).Name

        On Error Resume Next
        SalvaValore = DataGrid4.Rows(PosDgv1).Cells(NomeColonna).Value
        Exit Sub
uscitaNotValidate:
    End Sub


End Class
