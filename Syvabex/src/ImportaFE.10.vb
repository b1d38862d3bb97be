' Clears, reloads and edits an imported electronic invoice held in per-workstation tables whose
' names end in NomePc. Button2_Click resets the form state, recreates the FatturaEl_ and
' RIFatturaEl_ tables, loads the chosen XML file, then runs PulisciTestoXML and SpezzaTestoXML
' before LeggiFE reads the rows. The DataGrid3 cell events store the edited row ID in N_riga and
' the column name in NomeCella. The combo handler later uses those values to write the chosen
' account or badge into FE_Temp. Most steps share the module-level sql, cn and recordset
' variables.
Imports System.Math
Imports System.Management
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Xml
Partial Public Class ImportaFE
    Inherits System.Windows.Forms.Form

    Private Sub ComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' PulisciTestoXML assigns its own value to Stringa before using it, so this text never
        ' reaches that routine.
        Stringa = "Row: " & DataGrid3.CurrentCell.RowIndex & ", Column: " & DataGrid3.CurrentCell.ColumnIndex
        On Error Resume Next
        Dim Box As ComboBox
        ' If sender is not a ComboBox, DirectCast throws, Resume Next skips the assignment, Box
        ' stays Nothing, and the next check exits.
        Box = DirectCast(sender, ComboBox)

        If Box Is Nothing Then
            Exit Sub
        End If
        On Error Resume Next
        Dim i As Integer
        Dim C_Badge As Double
        i = DataGrid3.CurrentRow.Index
        If DataGrid3.Columns("BLine") Is Nothing = False Then

            If Not Box Is Nothing And Not Box.SelectedValue.ToString Is Nothing Then
                ' While a bound combo is loading, SelectedValue can be the DataRowView itself,
                ' whose ToString is the type name, so that case is ignored.
                If Box.SelectedValue.ToString Like "System.Data.DataRowView" = True Then
                    Exit Sub
                End If

                ' NomeCella and N_riga were set by CellEnter or CellBeginEdit, so they identify
                ' the cell whose combo changed.
                If NomeCella = "BLine" Then
                    C_Conto = Box.SelectedValue.ToString
                    If IsNt(C_Conto) Then Exit Sub
                    If IsNt(C_Conto) = False Then

                        On Error GoTo errori
                        sql = "Update FE_Temp" & NomePc & " Set IdConto = " & C_Conto & " where ID = " & N_riga
                        cn.Execute(sql)

                        sql = "Update FE_Temp" & NomePc & " Set IdProgetto = (Select IdProgetto from CONTI Where idconto = FE_Temp" & NomePc & ".idconto)   where ID = " & N_riga
                        cn.Execute(sql)

                        ' Copies the account to every row whose AliquotaIVA equals the edited
                        ' row's AliquotaIVAT; for example, if row 5 has AliquotaIVAT 22, every row
                        ' with AliquotaIVA 22 gets the same IdConto.
                        sql = "Update FE_Temp" & NomePc & " Set IdConto = " & C_Conto
                        sql = sql & vbCrLf & " where AliquotaIVA = (Select AliquotaIVAT from FE_Temp" & NomePc & "  Where ID = " & N_riga & ")"
                        cn.Execute(sql)

                        ' Refreshes the project for every row that has an account, because the
                        ' previous update may have changed many rows.
                        sql = "Update FE_Temp" & NomePc & " Set IdProgetto = (Select IdProgetto from CONTI Where idconto = FE_Temp" & NomePc & ".idconto)   where IDConto > 0 "
                        cn.Execute(sql)
                        ' With no WHERE clause, every row's group is recomputed; a row whose
                        ' account has no CONTI match gets NULL from the subquery.
                        sql = "Update FE_Temp" & NomePc & " Set IdGruppo = (Select IdGruppocoge from Conti where IDConto = FE_Temp" & NomePc & ".idconto)"
                        cn.Execute(sql)

                        If DataGrid3.Columns("CBadge") Is Nothing = False Then
                            If IsNt(C_Conto) = False And IsDBNull(i) = False Then
                                ' For an account that does not use badges, the badge cell is
                                ' tinted and any badge already stored on the row is cleared.
                                If F_UsaBadge(C_Conto) = False Then
                                    DataGrid3.Rows(i).Cells("CBadge").Style.BackColor = Color.LightYellow
                                    sql = "Update FE_Temp" & NomePc & " Set Badge = NULL, IdContattobadge=0   where ID = " & N_riga
                                    cn.Execute(sql)
                                End If
                            End If
                        End If

                    End If
                    ' For an account that uses badges, the badge combo column is added and the
                    ' cells are refilled.
                    If F_UsaBadge(C_Conto) = True Then
                        L_BadgeCol = True
                        AddComboBadge()
                        FillCella()
                    End If

                    ' Reset so a later selection does not reuse this account id.
                    C_Conto = 0
                    RidimensionaDettaglio()
                End If


                If NomeCella = "CBadge" Then
                    ' The selected contact id is written as IdContattoBadge, and its text, found
                    ' through F_Badge, goes into Badge with single quotes doubled to keep the SQL
                    ' literal valid.
                    C_Badge = Box.SelectedValue.ToString
                    If IsNt(C_Badge) Then Exit Sub
                    If IsNt(C_Badge) = False Then
                        C_BadgeO = F_Badge(C_Badge)
                        On Error GoTo errori
                        sql = "Update FE_Temp" & NomePc & " Set IdContattoBadge = " & C_Badge & " where ID = " & N_riga
                        cn.Execute(sql)
                        sql = "Update FE_Temp" & NomePc & " Set Badge = '" & Replace(C_BadgeO, "'", "''") & "'" & " where ID = " & N_riga
                        cn.Execute(sql)
                    End If
                    C_Badge = 0
                    RidimensionaDettaglio()
                End If
            End If

        End If
        On Error Resume Next
        Exit Sub
' Shows the error, saves the failing statement through SalvaInTxtComando, and resumes with the
' statement after the one that failed.
Errori:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

    ''' <summary>
    ''' Records the clicked row's ID, the first visible row and the current row index for later use
    ''' by other routines.
    ''' </summary>
    Private Sub DataGrid3_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGrid3.CellMouseClick

        On Error Resume Next
        If IsNt(DataGrid3.Rows.Count) Then Exit Sub
        ' When IsNt flags the row's ID cell, N_riga and the positions keep their previous values.
        If IsNt(DataGrid3.Rows(DataGrid3.CurrentRow.Index).Cells("ID").Value) Then Exit Sub
        N_riga = DataGrid3.Rows(DataGrid3.CurrentRow.Index).Cells("ID").Value
        PosStart3 = DataGrid3.FirstDisplayedScrollingRowIndex
        PosDgv3 = 0
        PosDgv3 = DataGrid3.CurrentRow.Index


        Dim Nome As String

        Nome = DataGrid3.Columns(e.ColumnIndex).Name

        Exit Sub
    End Sub

    ''' <summary>
    ''' Stores the row ID, column name and pre-edit cell value before editing begins.
    ''' </summary>
    Private Sub DataGrid3_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles DataGrid3.CellBeginEdit

        PosStart3 = DataGrid3.FirstDisplayedScrollingRowIndex
        PosDgv3 = 0
        PosDgv3 = DataGrid3.CurrentRow.Index

        On Error Resume Next
        N_riga = DataGrid3.Rows(DataGrid3.CurrentRow.Index).Cells("ID").Value
        NomeCella = DataGrid3.Columns(e.ColumnIndex).Name
        ' Cleared first so that, if reading the cell fails under Resume Next, SalvaValore is empty
        ' rather than the previous cell's value.
        SalvaValore = ""
        SalvaValore = DataGrid3.Rows(e.RowIndex).Cells(NomeCella).Value

        Exit Sub
    End Sub

    ''' <summary>
    ''' Does the same work as CellBeginEdit, so N_riga and NomeCella are already set when a combo in
    ''' the cell changes.
    ''' </summary>
    Private Sub DataGrid3_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGrid3.CellEnter

        If IsNt(DataGrid3.Rows.Count) Then Exit Sub
        PosStart3 = DataGrid3.FirstDisplayedScrollingRowIndex
        PosDgv3 = 0
        PosDgv3 = DataGrid3.CurrentRow.Index

        On Error Resume Next
        N_riga = DataGrid3.Rows(DataGrid3.CurrentRow.Index).Cells("ID").Value
        NomeCella = DataGrid3.Columns(e.ColumnIndex).Name
        SalvaValore = ""
        SalvaValore = DataGrid3.Rows(e.RowIndex).Cells(NomeCella).Value

        Exit Sub
    End Sub
    ''' <summary>
    ''' Grid data errors are swallowed, so a bad cell value never raises an exception.
    ''' </summary>
    Private Sub DataGrid3_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGrid3.DataError

        Dim S As String
        S = e.ToString
        e.ThrowException = False
    End Sub

    ''' <summary>
    ''' Option10, Option11 and Option12 act as one group: checking one unchecks the other two, and
    ''' the footer and cells are refreshed only when the grid reports rows.
    ''' </summary>
    Private Sub Option10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option10.Click
        If CBool(eventSender.Checked) = True Then
            Option11.Checked = False
            Option12.Checked = False
            If IsNt(DataGrid3.Rows.Count) Then Exit Sub
            RidimensionaPiede()
            FillCella()
        End If
    End Sub


    Private Sub Option11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option11.Click
        If CBool(eventSender.Checked) = True Then
            Option10.Checked = False
            Option12.Checked = False
            If IsNt(DataGrid3.Rows.Count) Then Exit Sub
            RidimensionaPiede()
            FillCella()
        End If
    End Sub

    ''' <summary>
    ''' Resets the invoice header, payment and withholding variables, reloads the payment display
    ''' texts for id 0, and cuts each line array to a single element at index 0.
    ''' </summary>
    Private Sub Azzera()
        DataPag.Text = ""
        C_ContattoPag = 0
        C_contoPag = 0
        DcConto.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_ContattoPag)
        DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contoPag)

        L_BadgeCol = False
        C_Stato = 0
        C_ProgettoR = 0
        C_SedeComp = 0
        C_SedeAmm = 0
        C_Contatto = 0
        C_Conto = 0
        C_Valuta = 0

        C_Description = ""
        C_Codice = ""
        DcContatti.Text = ""

        C_CodiceFor = ""
        C_IdPaese = ""
        C_IdParIvaC = ""

        C_FormatoTrasmissione = ""
        C_CodiceDestinatario = ""
        C_CodiceFiscale = ""
        C_NomeSocietà = ""
        C_NomeSocietà = ""

        C_Nome = ""
        C_cognome = ""
        C_NomeCognome = ""
        C_Indirizzo = ""

        C_CAP = ""
        C_Città = ""
        C_StatoOProvincia = ""

        C_Nazione = ""
        C_IdPaese1 = ""
        C_IdCodice = ""

        C_TipoDocumento = ""
        C_ISOVal = ""

        C_Numero = ""
        C_ImportoTotaleDocumento = 0

        C_Causale = ""

        C_CondizioniPagamento = ""
        C_ModalitaPagamento = ""
        C_ImportoPagamento = 0
        C_IBAN = ""
        C_RitFisc = 0
        C_AliqRF = 0
        C_CausRF = ""
        C_TipoCassa = ""
        C_AlCassa = 0
        C_ImportoCassa = 0
        C_ImponibileCassa = 0
        C_AliquotaIVACassa = 0
        C_RitCassa = ""

        ReDim C_NumeroLinea(0)
        ReDim C_Descrizione(0)
        ReDim C_Quantita(0)
        ReDim C_PrezzoUnitario(0)
        ReDim C_PrezzoTotale(0)
        ReDim C_AliquotaIVA(0)
        ReDim C_AliquotaIVAP(0)
        ReDim C_Imposta(0)
        ReDim C_EsigibilitaIVA(0)
        ReDim C_RiferimentoNormativo(0)
        ReDim C_ImponibileImporto(0)
        ReDim C_ImpRF(0)

    End Sub

    ''' <summary>
    ''' Clears the contact form fields and ids, re-enables DataTipoAnagr and gives it the background
    ''' colour of DataPagamto.
    ''' </summary>
    Private Sub AzzeraAnagrafica()
        On Error Resume Next

        DataTipoAnagr.BackColor = DataPagamto.BackColor
        DataTipoAnagr.Enabled = True
        DataPag.Text = ""
        C_ContattoPag = 0
        C_contoPag = 0
        DcConto.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_ContattoPag)
        DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contoPag)

        C_Contatto = 0
        DcContatti.Text = ""

        C_Pagamento = 0
        Nomesocietà.Text = ""
        Indirizzo.Text = ""
        DataCombo1.Text = ""
        statooprovincia.Text = ""
        Cap.Text = ""
        DataCombo2.Text = ""
        C_Tipo_Contatto = 0

        DataTipoAnagr.Text = ""

        Indirizzopostaelettronica.Text = ""
        Fax.Text = ""
        TelefonoUfficio.Text = ""
        Codice_fiscale.Text = ""
        p_iva.Text = ""
        Badge.Text = ""

        Abi.Text = ""
        Cab.Text = ""
        C_Corrente.Text = ""

        Cin.Text = ""

        IBAN.Text = ""
        Intestatario.Text = ""

        IBAN.Text = ""
        Cin.Text = ""
        Abi.Text = ""
        Cab.Text = ""
        C_Corrente.Text = ""
        C_ContoIrpef = 0
        C_ContoCassa = 0

    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        AzzeraAnagrafica()
        Azzera()

        ' DROP fails when a table does not exist yet; Resume Next lets the CREATE run anyway.
        On Error Resume Next
        sql = "DROP TABLE FatturaEl_" & NomePc
        cn.Execute(sql)
        ' The identity id keeps text rows in insertion order, and Testo holds one piece of the XML
        ' per row.
        sql = "CREATE TABLE FatturaEl_" & NomePc & "("
        sql = sql & vbCrLf & "  id int NOT NULL Identity(1,1)"

        sql = sql & vbCrLf & ",  Testo nvarchar (MAX)  NULL "

        sql = sql & vbCrLf & ") "

        cn.Execute(sql)


        sql = "DROP TABLE RIFatturaEl_" & NomePc
        cn.Execute(sql)
        sql = "CREATE TABLE RIFatturaEl_" & NomePc & "("
        sql = sql & vbCrLf & "  id int NOT NULL Identity(1,1)"

        sql = sql & vbCrLf & ",  Testo nvarchar (MAX)  NULL "

        sql = sql & vbCrLf & ") "

        cn.Execute(sql)

        InitFE()

        TDettaglio.Text = "0"
        TPiede.Text = "0"
        TImpDett.Text = "0"
        TIvaDett.Text = "0"
        TFatt.Text = "0"
        TIvaPiede.Text = "0"

        C_ImportoTotaleDocumento = 0
        C_ImportoPagamento = 0
        C_Data = ""

        DataDoc.Text = C_Data
        Data.Text = C_Data
        Data_report.Text = C_Data

        NomeFileImp.Text = ""

        Dim ris As Integer

        ' If the user answers No, no file is read, but the steps from PulisciTestoXML onward still
        ' run on the freshly recreated tables.
        ris = MsgBox(S_AskImport, MsgBoxStyle.YesNo)
        If ris = MsgBoxResult.Yes Then
            CommonDialog1Open.FileName = "*.xml"
            CommonDialog1Open.Filter = "Text files |  *.Xml"
            If CommonDialog1Open.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
            If IsNt(CommonDialog1Open.FileName) = False Then
                On Error GoTo ERR
                NomeFileImp.Text = CommonDialog1Open.FileName
                ImportazioneXML(CommonDialog1Open.FileName)
                Me.Refresh()
                ' Confirms that ImportazioneXML wrote at least one row; an empty table stops the
                ' import before parsing.
                rrcd0.Open("select * from FatturaEl_" & NomePc, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If rrcd0.EOF Then
                    rrcd0.Close()
                    MsgBox("No records")
                    Exit Sub

                End If
                rrcd0.Close()
                On Error Resume Next


            Else

            End If


        End If


        ' The text is cleaned and split into rows before LeggiFE reads them, then the rows are
        ' saved and the grids resized.
        PulisciTestoXML()
        LeggiFE()
        SalvaRighe()

        RidimensionaIntestazione()
        RidimensionaDettaglio()
        RidimensionaPiede()
        RidimensionaXML()
        DCProgetti.Focus()

        FineImport()


        Exit Sub
' An error while the chosen file is read and stored is shown and the import stops.
ERR:
        MsgBox(Err.Description)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Rewrites every non-null Testo row, keeping only characters found in the Stringa whitelist,
    ''' then hands the result to SpezzaTestoXML.
    ''' </summary>
    Private Sub PulisciTestoXML()


        On Error GoTo Errori
        With rrcd1
            .Open("SELECT * FROM FatturaEl_" & NomePc & " WHERE Not Testo is NULL", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            Dim Riga As String
            ' Each character is looked up in lower case, so upper-case letters pass; any character
            ' not listed, such as a carriage return, line feed or tab, is dropped, and "<Numero>"
            ' CR LF "12</Numero>" becomes "<Numero>12</Numero>".
            Stringa = "1234567890ìabcdefghijklmnopqrstuvwxyz<>,  .;:-_ùàòç°§+*[]èé^?=)(/&%$£!|\@"""
            Do While .EOF = False
                Dim Valore As String, StrVal As String
                Valore = .Fields("testo").Value
                StrVal = ""
                For i = 1 To Len(Valore)
                    Riga = Mid(Valore, i, 1)
                    Dim B As Integer
                    B = InStr(1, Stringa, LCase(Riga))
                    If B Then
                        StrVal = StrVal & Riga
                    End If
                Next

                .Fields("testo").Value = StrVal
                .Update()
                .MoveNext()
            Loop
            .Close()
        End With

        ' Splitting works on the cleaned text.
        SpezzaTestoXML()

        Exit Sub
Errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Splits a single-row XML text into one row per tag group, breaking wherever a "&gt;" is
    ''' immediately followed by "&lt;".
    ''' </summary>
    Private Sub SpezzaTestoXML()
        On Error GoTo Errori
        With rrcd1
            .Open("SELECT * FROM FatturaEl_" & NomePc & " WHERE Not Testo is NULL", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' The split runs only when the whole file sits in exactly one row; zero or several
            ' rows are left as they are.
            If rrcd1.RecordCount <> 1 Then
                .Close()
                Exit Sub
            End If
            Dim Riga As String
            Do While .EOF = False
                Dim Valore As String, StrVal As String

                Valore = .Fields("testo").Value
                StrVal = ""

                For i = 1 To Len(Valore)
                    Riga = Mid(Valore, i, 1)
                    StrVal = StrVal & Riga
                    If Riga = ">" Then
                        Dim B As Integer
                        ' Searching from the ">" position, a "<" found at i+1 means the two tags
                        ' are adjacent; "<a><b>1</b></a>" becomes "<a>", "<b>1</b>" and "</a>".
                        B = InStr(i, Valore, "<")
                        If B = i + 1 Then
                            .Fields("testo").Value = StrVal
                            .Update()
                            StrVal = ""
                            ' AddNew makes the new record current, so the text gathered next is
                            ' stored in it.
                            .AddNew()

                        End If

                    End If

                Next i

                ' Stores whatever follows the last break, such as the closing tag, in the current
                ' record.
                .Fields("testo").Value = StrVal
                .Update()
                .MoveNext()
            Loop
            .Close()
        End With

        Exit Sub
' Shows the error and continues with the next statement, so the split carries on after a failure.
Errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub


End Class
