' Lets the user correct an existing Ri.Ba. collection slip (distinta), identified by the shared
' Id_Distinta. On load, the form fills a grid with the slip's ribadistinte rows and shows header
' data taken from the current grid row and from partitadoppia. A double-click on a row copies it
' into the edit controls, and C_insoluta then holds that row's id. Saving a row rewrites
' ribadistinte and then reconciles the clientiriba and clientiincassi schedule rows. Export copies
' the bank codes onto the slip, builds the fixed-width RB/14/20/30/40/50/51/70/EF record
' structures through the shared TIRB, TI14 to TI70 and TIEF variables and opens a report. Closing
' the form always rebuilds the slip's double-entry lines in PartitaDoppia.
Option Explicit On
Partial Class Correggi_DistintaRiba
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Id of the debtor contact for the row being edited, set from the grid or from DataCombo1; 0
	''' after Azzera_Riga.
	''' </summary>
	Dim C_Contatto As Double
    Dim Command As New SqlClient.SqlCommand
    Dim StringaExportDataGrid2 As String
    ''' <summary>
    ''' Id of the bank's SBF account chosen in DataCombo3. It drives the header, the bank-code
    ''' lookups, the IdBanca updates and the bank line in PartitaDoppia.
    ''' </summary>
    Dim C_contoCp As Double
	Dim c_conto1 As Integer
	Dim Cd_conto As Double
	Dim C_IdGruppoC As Double
	Dim TipoAnagrafica As Integer
	Dim Cd_descrizione As String
	Dim Stringa As String
	Dim ImportoConVirgola As String
	''' <summary>
	''' Set when export or registration finds missing header data; Command7_Click refuses to close
	''' while it is True.
	''' </summary>
	Dim Errore_Dati As Boolean
	Dim Registrato As Boolean
	Dim NumeroRiba As Double
	''' <summary>
	''' IdAutonumber of the ribadistinte row selected in the grid; 0 means no row is selected, so
	''' saving, deleting and entering the amount are all blocked.
	''' </summary>
	Dim C_insoluta As Double
	Dim MioCCorrente, CodAbi, CodCab, CodiceSia As String
	Dim dirSelected As String
	''' <summary>
	''' Count of ribe actually written to the export, skipping rows whose amount is zero or
	''' negative; it numbers the 14 to 70 records and feeds the EF totals.
	''' </summary>
	Dim NumeroRibaDistinta As Integer
	Dim NumeroDistinta As Double
	Dim NumeroFattura As String
	''' <summary>
	''' Total rows read for the slip, including the ones the export skips.
	''' </summary>
	Dim QuanteRiba As Integer
	''' <summary>
	''' Contact id right-aligned to 12 characters, set per riba in Emissione and padded into the 14
	''' record.
	''' </summary>
	Dim idCliente As String
	Dim DataComodo As Date
	Dim StringaFattura As String
	''' <summary>
	''' Full company name saved by CaricaRB20 so that CaricaRB51 can reuse its first 20 characters;
	''' the 20 record must therefore be built before the 51 record.
	''' </summary>
	Dim Firma As String
	''' <summary>
	''' Slip label shared by the RB and EF records: bank name, year, month, day, an underscore and
	''' the six-digit slip number, cut to 20 characters.
	''' </summary>
	Dim StringaDistinta As String

    ''' <summary>
    ''' Fills the header from the grid's current row, so it must run after the grid is bound and has
    ''' a current row.
    ''' </summary>
    Private Sub VisualizzaIntestazione()


        Dim rs As New ADODB.Recordset


        'Caricaconti
        C_contoCp = CDbl(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idBancaSbf").Value)
        If Not IsNt(C_contoCp) Then DataCombo3.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto", "idconto", C_contoCp)


        ' NomeTabella is shared and also carries the WHERE clause, so the text after "from" picks
        ' only this slip's rows.
        NomeTabella = " ribadistinte where numerodistinta = " & Id_Distinta

        sql = "select "
        sql &= vbCrLf & " cast(sum(ImportoRiba)  AS decimal(18, 2)) as ImportoRiba"
        sql &= vbCrLf & " from "
        sql &= NomeTabella
        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ImportoDistinta.Text = CStr(0)
        ' SUM returns a single row, so the loop simply leaves the last value in the box.
        Do While Not rs.EOF

            ImportoDistinta.Text = FormatNumber(rs.Fields("ImportoRiba").Value, 2)
            rs.MoveNext()
        Loop
        rs.Close()
        ' The transaction number also keys the partitadoppia lookup below and, later, the rebuild
        ' of the accounting lines.
        N_Pagamento.Text = CStr(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("numerotransazione").Value)

        sql = "select "
        sql &= vbCrLf & " description, datatransazione"
        sql &= vbCrLf & " from partitadoppia"
        sql &= vbCrLf & " where "
        ' Only the bank-account line of the transaction is read, so description and date come from
        ' the line posted on C_contoCp.
        sql &= vbCrLf & " numerotransazione =" & DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("numerotransazione").Value
        sql &= vbCrLf & " and"
        sql &= vbCrLf & " idconto =" & C_contoCp

        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            DescrizionePagamento.Text = rs.Fields("Description").Value
            DataTransazione.Text = rs.Fields("dataTransazione").Value
        End If
        rs.Close()
        rs = Nothing


    End Sub
	
	
	
	
	
	''' <summary>
	''' Spreads the riba amount across the clientiriba rows of the same customer, transaction and
	''' riba number, in invoice number and date order. Ricevuto starts at ImportoRiba and each row's
	''' ImportoPagamento is subtracted in turn. Example with rows of 200, 250 and 100: an amount of
	''' 450 reaches exactly 0 on the second row, so the third row is detached. An amount of 500 goes
	''' negative by 50 on the third row, which then keeps 50 as its payment.
	''' </summary>
	Private Sub Registra_Scadenziario()
		
		Dim Ricevuto As Decimal
		
		' Adding 0 and converting through Double makes the text a numeric starting balance;
		' non-numeric text raises an error before the handler is set.
		Ricevuto = CDec(CDbl(ImportoRiba.Text) + 0)
		
		On Error GoTo errori
		' From here on NomeTabella names the clientiincassi table used for the linked schedule
		' rows.
		NomeTabella = "clientiincassi"
		
		On Error GoTo errori
		sql = "select * from clientiriba "
		sql = sql & vbCrLf & " where "
		sql = sql & vbCrLf & " idfornitore = " & DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idFornitore").Value
		sql = sql & vbCrLf & " and"
		sql = sql & vbCrLf & " idtransazione = " & N_Pagamento.Text
		sql = sql & vbCrLf & " and"
		sql = sql & vbCrLf & " numeroriba = " & DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("NumeroRiba").Value
		sql = sql & vbCrLf & " order by "
		sql = sql & vbCrLf & " numerofattura, datafattura "
		
		' rrcd0 is a shared recordset opened keyset/pessimistic so that ImportoPagamento can be
		' updated in place.
		rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Do While rrcd0.EOF = False
            Ricevuto = Ricevuto - Math.Round(rrcd0.Fields("ImportoPagamento").Value, 2)
            'Verifica sufficienza pagamento senza scritture di assestamento
            Select Case Ricevuto

                ' Money is still left after this row, so the row stays fully paid and the walk
                ' moves to the next invoice.
                Case Is > 0
                    If rrcd0.EOF = True Then Exit Do

                    rrcd0.MoveNext()
                    Continue Do

                ' The amount covers the rows up to this one exactly. Every later row is released
                ' from the riba: it gets a null presentation date, presentata 0, riba number 0 and
                ' transaction 0.
                Case 0
                    Do While rrcd0.EOF = False
                        If rrcd0.EOF = True Then Exit Do
                        On Error GoTo lasciato
                        ' The step past the current row comes first, so the row that was fully
                        ' covered keeps its link.
                        rrcd0.MoveNext()
                        If rrcd0.EOF = True Then Exit Do
                        sql = "update clientiriba set DataPresentazione = null where id = " & rrcd0.Fields("id").Value
                        EseguiSqlComm(sql)

                        sql = "update clientiriba set presentata=0 where id = " & rrcd0.Fields("id").Value
                        EseguiSqlComm(sql)

                        sql = "update clientiriba set numeroriba=0 where id = " & rrcd0.Fields("id").Value
                        EseguiSqlComm(sql)
                        sql = "update clientiriba set idtransazione=0 where id = " & rrcd0.Fields("id").Value
                        EseguiSqlComm(sql)

                        sql = "select "
                        sql = sql & vbCrLf & " * "
                        sql = sql & vbCrLf & " from "
                        sql = sql & NomeTabella
                        sql = sql & vbCrLf & " where "
                        sql = sql & vbCrLf & " id = " & rrcd0.Fields("IdScadenziario").Value

                        ' The linked clientiincassi row, found through IdScadenziario, loses its
                        ' transaction link and paid amount, so it can be presented again.
                        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                        Do While Not rrcd1.EOF

                            rrcd1.Fields("idtransazione").Value = 0
                            rrcd1.Fields("ImportoPagato").Value = 0

                            rrcd1.Update()
                            sql = "update clientiincassi set DataPresentazione = null where id = " & rrcd0.Fields("IdScadenziario").Value
                            EseguiSqlComm(sql)


                            ' Only the first matching clientiincassi row is reset.
                            Exit Do
                        Loop
                        rrcd1.Close()

                    Loop
                    Call Close_rrcd()
                    Exit Sub

                ' This row is only partly covered: its payment is reduced by the shortfall, and
                ' the rows after it are released as in the zero case.
                Case Is < 0

                    ' Ricevuto is negative here. Example: a row of 100 with Ricevuto -50 keeps 50.
                    rrcd0.Fields("ImportoPagamento").Value = Math.Round(rrcd0.Fields("ImportoPagamento").Value, 2) + Ricevuto

                    rrcd0.Update()

                    sql = "select "
                    sql = sql & vbCrLf & " * "
                    sql = sql & vbCrLf & " from "
                    sql = sql & NomeTabella
                    sql = sql & vbCrLf & " where "
                    sql = sql & vbCrLf & " id = " & rrcd0.Fields("IdScadenziario").Value
                    rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    With rrcd1
                        If Not .EOF = True Then

                            ' The schedule row's paid amount is set to the reduced payment just
                            ' stored on the riba row.
                            .Fields("ImportoPagato").Value = Math.Round(rrcd0.Fields("ImportoPagamento").Value, 2)
                            .Update()
                        End If
                        .Close()
                    End With
                    Do While rrcd0.EOF = False
                        If rrcd0.EOF = True Then Exit Do
                        On Error GoTo lasciato
                        rrcd0.MoveNext()

                        ' A reminder naming the debtor is shown for each row that is about to be
                        ' released.
                        MsgBox(S_Info_Remind & DataCombo1.Text)

                        If rrcd0.EOF = True Then Exit Do
                        sql = "update clientiriba set DataPresentazione = null where id = " & rrcd0.Fields("id").Value
                        EseguiSqlComm(sql)

                        sql = "update clientiriba set presentata=0 where id = " & rrcd0.Fields("id").Value
                        EseguiSqlComm(sql)


                        sql = "update clientiriba set numeroriba=0 where id = " & rrcd0.Fields("id").Value
                        EseguiSqlComm(sql)

                        sql = "update clientiriba set idtransazione=0 where id = " & rrcd0.Fields("id").Value
                        EseguiSqlComm(sql)

                        sql = "select "
                        sql = sql & vbCrLf & " * "
                        sql = sql & vbCrLf & " from "
                        sql = sql & NomeTabella
                        sql = sql & vbCrLf & " where "
                        sql = sql & vbCrLf & " id = " & rrcd0.Fields("IdScadenziario").Value

                        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                        Do While Not rrcd1.EOF

                            rrcd1.Fields("idtransazione").Value = 0
                            rrcd1.Fields("ImportoPagato").Value = 0

                            rrcd1.Update()
                            sql = "update clientiincassi set DataPresentazione = null where id = " & rrcd0.Fields("IdScadenziario").Value
                            EseguiSqlComm(sql)


                            Exit Do
                        Loop
                        rrcd1.Close()

                    Loop
                    Call Close_rrcd()
                    Exit Sub

            End Select


            rrcd0.MoveNext()

        Loop


        ' The rows ran out with money still left: the surplus is added to the last row, and its
        ' schedule row is updated to the same paid amount.
        If Not IsNt(Ricevuto) Then

            ' MoveLast is needed because the loop stopped at EOF.
            rrcd0.MoveLast()

            rrcd0.Fields("ImportoPagamento").Value = Math.Round(rrcd0.Fields("ImportoPagamento").Value, 2) + Ricevuto
            rrcd0.Update()

            ' Trova se la fattura è saldata

            sql = "select "
            sql = sql & vbCrLf & " * "
            sql = sql & vbCrLf & " from "
            sql = sql & NomeTabella
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " id = " & rrcd0.Fields("IdScadenziario").Value
            rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            With rrcd1
                If Not .EOF = True Then

                    .Fields("ImportoPagato").Value = Math.Round(rrcd0.Fields("ImportoPagamento").Value, 2)
                    .Update()
                End If
                .Close()
            End With

        End If

' Common exit: the error handler resumes here, so the shared recordsets are closed on both paths.
lasciato:

        Call Close_rrcd()

        Exit Sub
errori:

        MsgBox(Err.Description)
        Resume lasciato

    End Sub
	
	
	
	''' <summary>
	''' Saves the edit controls back into the selected ribadistinte row and then re-spreads its
	''' amount over the schedule. Each required value sends focus to its control, sets the shared
	''' Errore flag and stops on the first one that is missing.
	''' </summary>
	Private Sub SalvaRiga()


        If IsNt(DataTransazione.Text) Then
            DataTransazione.Focus()
            Errore = True
            Exit Sub
        End If

        If IsNt(C_contoCp) Then
            DataCombo3.Focus()
            Errore = True
            Exit Sub
        End If
        If IsNt(C_Contatto) Then
            DataCombo1.Focus()
            Errore = True
            Exit Sub
        End If

        If IsNt(DataScadenza.Text) Then
            Errore = True
            Exit Sub
        End If


        If IsNt(ImportoRiba.Text) Then
            Errore = True
            Exit Sub
        End If

        If IsNt(Datacombo2.Text) Then
            Datacombo2.Focus()
            Errore = True
            Exit Sub
        End If

        If IsNt(Abi.Text) Then
            Abi.Focus()
            Errore = True
            Exit Sub
        End If
        If IsNt(Cab.Text) Then
            Cab.Focus()
            Errore = True
            Exit Sub
        End If

        ' A row must have been picked with a double-click; without one the user is warned and the
        ' edit controls are cleared.
        If Not IsNt(C_insoluta) Then
            TblInput = "select * from  ribadistinte  where idautonumber= " & C_insoluta
            rrcd14.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Else
            MsgBox(S_RcdLocked)
            Call Azzera_Riga()
            Exit Sub
        End If

        ' The bank is matched on any of its four account columns, because C_contoCp may be any one
        ' of them.
        sql = "select * from banca where "
        sql = sql & vbCrLf & " idContoBanca = " & C_contoCp
        sql = sql & vbCrLf & " or idContoBancaSbf = " & C_contoCp
        sql = sql & vbCrLf & " or idContoBancaAf = " & C_contoCp
        sql = sql & vbCrLf & " or idContoBancaAc = " & C_contoCp

        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' Missing bank or company data is tolerated from here on: a failing field read leaves the
        ' previous code in place.
        On Error Resume Next
        CodAbi = rrcd0.Fields("Abi").Value
        CodAbi = FormatIntZero(CodAbi, 52, "0")

        CodCab = rrcd0.Fields("Cab").Value
        CodCab = FormatIntZero(CodCab, 5, "0")
        MioCCorrente = rrcd0.Fields("ccorrente").Value
        MioCCorrente = FormatIntZero(MioCCorrente, 12, "0")
        rrcd0.Close()


        sql = "select * from datiazienda"
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        CodiceSia = rrcd0.Fields("CodiceSia").Value
        rrcd0.Close()


        ' Every field of the row is overwritten, including slip-level data such as the date, the
        ' own bank codes and the SIA code.
        With rrcd14
            .Fields("NumeroDistinta").Value = Id_Distinta
            .Fields("DataDistinta").Value = DataTransazione.Text
            .Fields("MioABI").Value = CodAbi
            .Fields("MioCAB").Value = CodCab
            .Fields("MioCCorrente").Value = MioCCorrente
            .Fields("CodiceSia").Value = CodiceSia
            .Fields("idBancaSbf").Value = C_contoCp
            .Fields("numerotransazione").Value = N_Pagamento.Text
            .Fields("NumeroRiba").Value = NumeroRiba
            .Fields("idFornitore").Value = C_Contatto
            .Fields("DataScadenza").Value = DataScadenza.Text
            .Fields("ImportoRiba").Value = ImportoRiba.Text
            .Fields("Abi").Value = Abi.Text
            .Fields("Cab").Value = Cab.Text
            .Fields("ccorrente").Value = CCorrente.Text
            .Fields("Banca").Value = Datacombo2.Text
            .Fields("NFatture").Value = Fatture.Text
            .Update()
        End With


        ' The update is applied to the row before Registra_Scadenziario reads the amount again
        ' from ImportoRiba.Text.
        Cn_rcd1Update(rrcd14)
        rrcd14.Close()
        Call Registra_Scadenziario()

    End Sub
	
	''' <summary>
	''' Export: it checks the header, recomputes the total, copies the bank codes onto every row of
	''' the slip, writes the bank file to a chosen folder and then prints the slip. The header
	''' checks run only when ImportoDistinta has a value; an empty total simply ends the export.
	''' </summary>
	Private Sub Command2_Click()
		
        ' richiama la funzione di emissione riba


        If IsNt(ImportoDistinta.Text) Then
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If

        If Not IsNt(ImportoDistinta.Text) And IsNt(C_contoCp) Then
            DataCombo3.Focus()
            Errore_Dati = True
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If

        If Not IsNt(ImportoDistinta.Text) And IsNt(DataTransazione.Text) Then
            DataTransazione.Focus()
            Errore_Dati = True
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If

        If Not IsNt(ImportoDistinta.Text) And IsNt(DescrizionePagamento.Text) Then
            ' A missing description also sends focus to the date box, the control that precedes
            ' it.
            DataTransazione.Focus()
            Errore_Dati = True
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If

        ' Clearing the selected row first keeps a half-edited row from being treated as selected
        ' after the export.
        C_insoluta = 0
        Call Totale_distinta()


        On Error Resume Next
        Call Azzera_Riga()

        Me.Cursor = System.Windows.Forms.Cursors.Default


        Call Ridimensiona()

        ' Own ABI (5 digits), CAB (5) and account number (12) are zero-padded and then written to
        ' every row of this slip, so that each 14 record carries the same creditor codes.
        If Not IsNt(C_contoCp) Then
            sql = "select * from banca where "
            sql = sql & vbCrLf & " idContoBanca = " & C_contoCp
            sql = sql & vbCrLf & " or idContoBancaSbf = " & C_contoCp
            sql = sql & vbCrLf & " or idContoBancaAf = " & C_contoCp
            sql = sql & vbCrLf & " or idContoBancaAc = " & C_contoCp
            Call Close_rrcd()
            rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            On Error Resume Next
            CodAbi = rrcd0.Fields("Abi").Value
            CodAbi = FormatIntZero(CodAbi, 5, "0")
            On Error Resume Next


            CodCab = rrcd0.Fields("Cab").Value
            CodCab = FormatIntZero(CodCab, 5, "0")
            MioCCorrente = rrcd0.Fields("ccorrente").Value
            MioCCorrente = FormatIntZero(MioCCorrente, 12, "0")
            rrcd0.Close()

            sql = "select * from datiazienda"
            rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            CodiceSia = rrcd0.Fields("CodiceSia").Value
            rrcd0.Close()

            ' The date literal is built as year-month-day without zero padding, for example year
            ' 2024, month 3, day 5 gives '2024-3-5'.
            sql = "update ribadistinte set DataDistinta = '" & Year(CDate(DataTransazione.Text)) & "-" & Month(CDate(DataTransazione.Text)) & "-" & Microsoft.VisualBasic.DateAndTime.Day(CDate(DataTransazione.Text)) & "' where numerodistinta = " & Id_Distinta
            EseguiSqlComm(sql)
            sql = "update ribadistinte set MioABI = '" & CodAbi & "' where numerodistinta = " & Id_Distinta
            EseguiSqlComm(sql)
            sql = "update ribadistinte set MioCAB = '" & CodCab & "' where numerodistinta = " & Id_Distinta
            EseguiSqlComm(sql)
            sql = "update ribadistinte set MioCCORRENTE = '" & MioCCorrente & "' where numerodistinta = " & Id_Distinta
            EseguiSqlComm(sql)
            sql = "update ribadistinte set CodiceSia = '" & CodiceSia & "' where numerodistinta = " & Id_Distinta
            EseguiSqlComm(sql)

            sql = "update ribadistinte set idBancaSbf = " & C_contoCp & " where numerodistinta = " & Id_Distinta
            EseguiSqlComm(sql)

            ' The chosen bank is also recorded on the schedule rows (clientiincassi and
            ' clientiriba) tied to this transaction.
            sql = "update clientiincassi set IdBanca = " & C_contoCp & " where idtransazione = " & N_Pagamento.Text
            EseguiSqlComm(sql)
            sql = "update clientiriba set IdBanca = " & C_contoCp & " where idtransazione = " & N_Pagamento.Text
            EseguiSqlComm(sql)
        End If


        On Error GoTo errori
        dirSelected = ScegliFolder.BrowseFolder(FolderBrowserDialog1)
        ' A cancelled folder dialog ends the export before any file is written.
        If IsNt(dirSelected) Then Exit Sub
        ' Doubled backslashes returned by the picker are collapsed before the file name is
        ' appended.
        Stringa = Replace(dirSelected, "\\", "\")
        ' File name: the cleaned bank name, then year, month and day without padding, then an
        ' underscore, the slip number padded to six digits and .txt. For example month 3, day 5
        ' and slip 42 give ...35_000042.txt.
        dirSelected = Stringa & "\" & Controlla_stringa(DataCombo3.Text) & CStr(Microsoft.VisualBasic.DateAndTime.Year(CDate(DataTransazione.Text))) & CStr(Microsoft.VisualBasic.DateAndTime.Month(CDate(DataTransazione.Text))) & CStr(Microsoft.VisualBasic.DateAndTime.Day(CDate(DataTransazione.Text))) & "_" & FormatIntZero(Id_Distinta, 6, "0") & ".txt"
        ' CreaRiba is given the path, and Emissione then fills the records; RibaT is closed only
        ' after every record has been added.
        Call CreaRiba(dirSelected)
        Call Emissione()
        RibaT.Close()
        RibaT = Nothing
        Call CreaStampaDistintaRiba(Id_Distinta)

        Call AccessReport(Percorso_db, "DistintaStampa", 2)
        Exit Sub
errori:
        MsgBox(Err.Description)



    End Sub
	
	
	''' <summary>
	''' Stores the chosen bank account and moves on to the description once it is set; otherwise
	''' focus stays on the combo.
	''' </summary>
	Private Sub DataCombo3_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DataCombo3.SelectionChangeCommitted
        If DataCombo3.SelectedValue Is Nothing Then Exit Sub
        C_contoCp = CDbl(DataCombo3.SelectedValue)
        DataCombo3.Text = DataCombo3.GetItemText(DataCombo3.SelectedItem)

        If IsNt(C_contoCp) Then
            DataCombo3.Focus()
        Else
            DescrizionePagamento.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Enter or Tab moves on only after a bank account has been chosen.
    ''' </summary>
    Private Sub DataCombo3_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo3.KeyPress
        Dim KeyAscii As Short = Microsoft.VisualBasic.Strings.Asc(e.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNt(C_contoCp) Then
                DataCombo3.Focus()
                Exit Sub
            Else
                DescrizionePagamento.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Recalculates the slip total and clears the edit row after the same header checks as the
    ''' export, without writing any file.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

        If IsNt(ImportoDistinta.Text) Then
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If

        If Not IsNt(ImportoDistinta.Text) And IsNt(C_contoCp) Then
            DataCombo3.Focus()
            Errore_Dati = True
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If

        If Not IsNt(ImportoDistinta.Text) And IsNt(DataTransazione.Text) Then
            DataTransazione.Focus()
            Errore_Dati = True
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If

        If Not IsNt(ImportoDistinta.Text) And IsNt(DescrizionePagamento.Text) Then
            DataTransazione.Focus()
            Errore_Dati = True
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If

        ' Errore is the shared flag set by SalvaRiga, so a failed row save stops the refresh.
        If Errore Then Exit Sub
        C_insoluta = 0
        Call Totale_distinta()


        On Error Resume Next
        Call Azzera_Riga()

        Me.Cursor = System.Windows.Forms.Cursors.Default
        C_insoluta = 0
        Call Ridimensiona()
    End Sub
	
	''' <summary>
	''' Rebuilds the print data for the slip and opens the DistintaStampa report, with a busy cursor
	''' while it runs.
	''' </summary>
	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        If IsNt(Id_Distinta) Then Exit Sub
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        Call CreaStampaDistintaRiba(Id_Distinta)


        Call AccessReport(Percorso_db, "DistintaStampa", 2)

        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    ''' <summary>
    ''' Deletes the selected ribadistinte row at once, then clears the edit row and recomputes the
    ''' total. The grid keeps the rows it loaded until the form is reopened.
    ''' </summary>
    Private Sub Command5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command5.Click


        If IsNt(C_insoluta) Then
            Exit Sub
        End If
        sql = "delete from  ribadistinte  where idautonumber= " & C_insoluta
        EseguiSqlComm(sql)
        C_insoluta = 0
        On Error Resume Next
        Call Ridimensiona()
        Call Azzera_Riga()
        Call Totale_distinta()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    ''' <summary>
    ''' The close button runs the full export first and closes only when no header error is pending.
    ''' Closing raises FormClosing, which rewrites the slip header and the accounting lines.
    ''' </summary>
    Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click
        If Errore_Dati Then
            MsgBox(S_WrongBalance)
        Else
            Call Command2_Click()
            Call Close_rrcd()
            On Error Resume Next
            Me.Close()

            ' The slip and customer ids are shared, so they are reset for the next form that uses
            ' them.
            Id_Distinta = 0
            Id_Cliente = 0
        End If
    End Sub

    ''' <summary>
    ''' Selecting a grid row for editing: its id goes into C_insoluta and its index into C_rig,
    ''' which Visualizza_Riga reads.
    ''' </summary>
    Private Sub DataGrid2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid2.DoubleClick

        If IsNt(DataGrid2.Rows.Count) Then Exit Sub
        C_insoluta = CDbl(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("IdAutonumber").Value)
        C_rig = DataGrid2.CurrentRow.Index
        Visualizza_Riga()
        DataScadenza.Focus()
    End Sub
	
	''' <summary>
	''' Proposes a default description from the slip date when the box is empty, then selects all of
	''' it for overtyping.
	''' </summary>
	Private Sub DescrizionePagamento_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DescrizionePagamento.Enter
		With DescrizionePagamento
			If IsNt(DescrizionePagamento.Text) Then DescrizionePagamento.Text = "Distinta  del " & DataTransazione.Text
			.Select(0, Microsoft.VisualBasic.Len(.Text))
		End With
	End Sub
	
	''' <summary>
	''' Applies the grid layout by column position, so it depends on the column order of the SELECT
	''' in the load handler. Columns 0 to 9 are riba number, invoices, debtor, due date, amount,
	''' bank account (hidden), ABI, CAB, account and bank; every column from 10 on is hidden.
	''' </summary>
	Sub Ridimensiona()
		
		' VariabiliComuni.i is a shared counter used as the loop index; every column is made
		' read-only first.
		VariabiliComuni.i = 0
		Do While VariabiliComuni.i <= DataGrid2.Columns.Count - 1
			DataGrid2.Columns.Item(VariabiliComuni.i).ReadOnly = True
			VariabiliComuni.i = VariabiliComuni.i + 1
		Loop 
		
		With DataGrid2
            .Columns.Item(0).HeaderText = "Nr.Riba"
            .Columns.Item(0).Width = 100
            .Columns.Item(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns.Item(1).HeaderText = "Nr.fatture"
            .Columns.Item(1).Width = 250
            .Columns.Item(2).Width = 100
            .Columns.Item(2).HeaderText = "Debitore"
            .Columns.Item(2).Width = 350
            .Columns.Item(3).Width = 110
            .Columns.Item(3).HeaderText = "Scad."
            .Columns.Item(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns.Item(4).Width = 120
            .Columns.Item(4).HeaderText = "Importo"
            .Columns.Item(5).Visible = False
            .Columns.Item(6).Width = 80
            .Columns.Item(7).Width = 80
            .Columns.Item(8).Width = 80
            .Columns.Item(9).Width = 280
            ' Amounts show grouped thousands with two decimals, for example 1234.5 as 1,234.50.
            .Columns.Item(4).DefaultCellStyle.Format = "#,##0.00"
            .Columns.Item(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        End With
		VariabiliComuni.i = 10
		Do While VariabiliComuni.i <= DataGrid2.Columns.Count - 1
			DataGrid2.Columns.Item(VariabiliComuni.i).Visible = False
			VariabiliComuni.i = VariabiliComuni.i + 1
		Loop 
		
	End Sub
	
	''' <summary>
	''' Load order matters: labels are translated, the edit row is cleared, the combos are filled,
	''' the grid is loaded and laid out, and only then are the header and the total read from the
	''' grid's current row.
	''' </summary>
	Private Sub Correggi_DistintaRiba_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load


        TraduciFormCorreggi_DistintaRiba()
		
		Errore_Dati = False
		
		On Error Resume Next
		Call Azzera_Riga()
		Registrato = False
		
		' DataCombo3 is first filled with contacts and then reloaded by CaricaConti with bank
		' accounts.
		Call CaricaValoriControlli.CaricaCB(Me.DataCombo3, "SELECT  IdContatto, mnemo + ' ' + NomeSocietà as NomeSocietà, IdTipoAnagrafica From contatti  where (annullato =0 or annullato is null) ORDER BY NomeSocietà", "nomesocietà", "idcontatto")
		Call CaricaConti()
		
		
		Call CaricaValoriControlli.CaricaCB(DataCombo1, "SELECT  IdContatto, mnemo + ' ' + NomeSocietà as NomeSocietà, IdTipoAnagrafica From contatti  where (annullato =0 or annullato is null) ORDER BY NomeSocietà", "nomesocietà", "idcontatto")
		
		On Error Resume Next

        On Error Resume Next
		
		sql = "SELECT "
		sql = sql & vbCrLf & "  Numeroriba,"
		sql = sql & vbCrLf & "  Nfatture,"
		sql = sql & vbCrLf & "  C.nomesocietà,"
		sql = sql & vbCrLf & "  Datascadenza,"
		sql = sql & vbCrLf & "  ImportoRiba,"
        sql = sql & vbCrLf & "  idbancasbf,"
        sql = sql & vbCrLf & "  T.Abi,"
        sql = sql & vbCrLf & "  T.Cab,"
        sql = sql & vbCrLf & "  T.CCorrente,"
        sql = sql & vbCrLf & "  T.Banca,"
        sql = sql & vbCrLf & "  T.numerotransazione,"
        sql = sql & vbCrLf & "  T.IDfornitore,"
        sql = sql & vbCrLf & "  T.IDautonumber"

        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " ribadistinte As T "
        sql = sql & vbCrLf & " LEFT JOIN "
        sql = sql & vbCrLf & " Contatti AS C ON T.IDfornitore = C.IdContatto"
        sql = sql & vbCrLf & " where "
		' Only rows of the current slip are loaded, ordered by riba number and then by insertion
		' id.
		sql = sql & vbCrLf & " t.numerodistinta = " & Id_Distinta
        sql = sql & vbCrLf & " order by"
        sql = sql & vbCrLf & "  NumeroRiba,"
        sql = sql & vbCrLf & " T.idautonumber"
		
		
        Call Apri_Cs()

        ' The rows are read once into a DataTable through the cs connection; the grid works on
        ' that snapshot.
        Elenco = New DataTable
        Command = cs.CreateCommand
        Command.CommandText = sql
        ' The query text is kept for exporting the grid contents.
        StringaExportDataGrid2 = Command.CommandText
        Elenco.Clear()
        Elenco.Load((Command.ExecuteReader))

        Command.Dispose()
        DataGrid2.InitializeLifetimeService()

        Dim bSource As New BindingSource(Elenco, Nothing)
        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = bSource

        If DataGrid2.DataSource IsNot Nothing Then
            Dim Cols = DataGrid2.Columns.GetEnumerator
            While Cols.MoveNext
                With DirectCast(Cols.Current, DataGridViewColumn)
                    ' Each header cell is wrapped in an auto-filter header cell, which adds
                    ' per-column filtering to the grid.
                    .HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(.HeaderCell)
                    .DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
                End With
            End While
            If TypeOf Cols Is IDisposable Then
                TryCast(Cols, IDisposable).Dispose()
            End If
        End If
        DataGrid2.RowTemplate.Height = 19
        Call Cs_close(cs, Command)
        DataGrid2.ReadOnly = True
		
		On Error Resume Next
		Call Ridimensiona()
		
		Call VisualizzaIntestazione()
		
		On Error Resume Next
		
		Frame2.Visible = True
		Frame3.Visible = True
		Call Totale_distinta()
		
		' Reset again because the calls above may have set the flag while the form was still
		' loading.
		Errore_Dati = False
		
		DataTransazione.Focus()


    End Sub
	

	
	''' <summary>
	''' When a bank account is set, this repeats the export's header rewrite: own bank codes, SIA
	''' code and date on every slip row, and IdBanca on the schedule rows. In every case it then
	''' rebuilds the PartitaDoppia lines, so closing the form always re-posts the slip.
	''' </summary>
	Private Sub Correggi_DistintaRiba_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason

        If Not IsNt(C_contoCp) Then
            sql = "select * from banca where "
            sql = sql & vbCrLf & " idContoBanca = " & C_contoCp
            sql = sql & vbCrLf & " or idContoBancaSbf = " & C_contoCp
            sql = sql & vbCrLf & " or idContoBancaAf = " & C_contoCp
            sql = sql & vbCrLf & " or idContoBancaAc = " & C_contoCp
            Call Close_rrcd()
            rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            On Error Resume Next
            CodAbi = rrcd0.Fields("Abi").Value
            CodAbi = FormatIntZero(CodAbi, 5, "0")
            On Error Resume Next

            CodCab = rrcd0.Fields("Cab").Value
            CodCab = FormatIntZero(CodCab, 5, "0")
            MioCCorrente = rrcd0.Fields("ccorrente").Value
            MioCCorrente = FormatIntZero(MioCCorrente, 12, "0")
            rrcd0.Close()

            sql = "select * from datiazienda"
            rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            CodiceSia = rrcd0.Fields("CodiceSia").Value
            rrcd0.Close()
            ' The updates run under a handler that resumes at the next statement, so one failing
            ' update does not stop the others.
            On Error GoTo fine
            sql = "update ribadistinte set DataDistinta = '" & Year(CDate(DataTransazione.Text)) & "-" & Month(CDate(DataTransazione.Text)) & "-" & Microsoft.VisualBasic.DateAndTime.Day(CDate(DataTransazione.Text)) & "' where numerodistinta = " & Id_Distinta
            EseguiSqlComm(sql)

            sql = "update ribadistinte set MioABI = '" & CodAbi & "' where numerodistinta = " & Id_Distinta
            EseguiSqlComm(sql)
            sql = "update ribadistinte set MioCAB = '" & CodCab & "' where numerodistinta = " & Id_Distinta
            EseguiSqlComm(sql)
            sql = "update ribadistinte set MioCCORRENTE = '" & MioCCorrente & "' where numerodistinta = " & Id_Distinta
            EseguiSqlComm(sql)
            sql = "update ribadistinte set CodiceSia = '" & CodiceSia & "' where numerodistinta = " & Id_Distinta
            EseguiSqlComm(sql)

            sql = "update ribadistinte set idBancaSbf = " & C_contoCp & " where numerodistinta = " & Id_Distinta
            EseguiSqlComm(sql)

            sql = "update clientiincassi set IdBanca = " & C_contoCp & " where idtransazione = " & N_Pagamento.Text
            EseguiSqlComm(sql)

            sql = "update clientiriba set IdBanca = " & C_contoCp & " where idtransazione = " & N_Pagamento.Text
            EseguiSqlComm(sql)

        End If

        Call RegistraPrimaNota()
        Exit Sub

fine:
        Resume Next
        eventArgs.Cancel = Cancel

    End Sub
	
	''' <summary>
	''' Back_Form runs after the form has closed.
	''' </summary>
	Private Sub Correggi_DistintaRiba_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		
		Back_Form()
	End Sub
	
	''' <summary>
	''' Checks the slip date and the header fields, then rebuilds the accounting lines. Errore_Dati
	''' records a failure for the close button.
	''' </summary>
	Private Sub Registra()
		
		' ControllaDate receives the slip date as both ends of the range, together with the shared
		' Sede_Passaggio.
		If Not ControllaDate(CDate(DataTransazione.Text), CDate(DataTransazione.Text), 10000001, Sede_Passaggio) Then
			MsgBox(S_WrongDate, MsgBoxStyle.Critical)
			DataTransazione.Focus()
			Exit Sub
		End If
		Errore_Dati = False
		Errore = False
		
		If Not IsNt(ImportoDistinta.Text) And IsNt(C_contoCp) Then
			Errore_Dati = True
			Exit Sub
		End If
		If Not IsDate(DataTransazione.Text) Then
			MsgBox(S_WrongDate)
			DataTransazione.Focus()
			Errore_Dati = True
			Exit Sub
		End If
		
		If IsNt(DataTransazione.Text) Then
			MsgBox(S_WrongDate)
			DataTransazione.Focus()
			Errore_Dati = True
			Exit Sub
		End If
		
		If IsNt(DescrizionePagamento.Text) Then
			MsgBox(S_NonCompleto)
			DescrizionePagamento.Focus()
			Errore_Dati = True
			Exit Sub
		End If
		
		Call RegistraPrimaNota()
        C_insoluta = 0
		


End Sub

    ''' <summary>
    ''' Recomputes the slip total from ribadistinte and shows it with two decimals. The box is reset
    ''' to 0 before reading, so it shows 0 if the query yields no row.
    ''' </summary>
    Private Sub Totale_distinta()


        If IsNt(ImportoDistinta.Text) Then ImportoDistinta.Text = "0,00"
        Dim rs As New ADODB.Recordset
        NomeTabella = " ribadistinte where numerodistinta = " & CStr(Id_Distinta)
        sql = "select "
        sql = sql & vbCrLf & " cast(sum(ImportoRiba)  AS decimal(18, 2)) as ImportoRiba"
        sql = sql & vbCrLf & " from "
        sql = sql & NomeTabella
        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ImportoDistinta.Text = CStr(0)

        Do While Not rs.EOF
            ImportoDistinta.Text = FormatNumber(rs.Fields("ImportoRiba").Value, 2)
            rs.MoveNext()
        Loop

        rs.Close()
        rs = Nothing


    End Sub
	
	''' <summary>
	''' Rebuilds the double-entry lines of the slip's transaction. All existing PartitaDoppia lines
	''' for N_Pagamento are deleted. One line then puts the slip total in eurodepositi on the bank
	''' account, and one line per grid row puts the riba amount in europrelievi on the customer's
	''' account. Example: ribe of 600 and 400 give a bank line of 1000 in deposits and two lines of
	''' 600 and 400 in withdrawals.
	''' </summary>
	Private Sub RegistraPrimaNota()
		
		Dim rs As ADODB.Recordset

        ' All four header values are required, because a missing one would leave the transaction
        ' with its lines deleted and nothing re-posted.
        If IsNt(ImportoDistinta.Text) Then
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If


        If IsNt(C_contoCp) Then
            Errore_Dati = True
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If

        If IsNt(DataTransazione.Text) Then
            Errore_Dati = True
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If

        If IsNt(DescrizionePagamento.Text) Then
            Errore_Dati = True
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If


        On Error GoTo errori
        ' The delete runs first, so a repeated save replaces the lines instead of adding
        ' duplicates.
        sql = "delete from PartitaDoppia"
        sql = sql & vbCrLf & " WHERE NumeroTransazione = "
        sql = sql & N_Pagamento.Text


        EseguiSqlComm(sql)

        ' rs and rrcd4 refer to the same recordset, so the shared rrcd4 is used for the AddNew
        ' calls further down.
        rs = rrcd4
        sql = "Select * from PartitaDoppia"
        sql = sql & vbCrLf & " WHERE NumeroTransazione = "
        sql = sql & N_Pagamento.Text

        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        rs.AddNew()

        rs.Fields("Correzione").Value = 0
        rs.Fields("numerotransazione").Value = N_Pagamento.Text
        rs.Fields("dataTransazione").Value = DataTransazione.Text
        rs.Fields("DataReport").Value = DataTransazione.Text
        rs.Fields("Description").Value = DescrizionePagamento.Text
        rs.Fields("Ref_Nr").Value = ""
        rs.Fields("idContatto").Value = 0
        rs.Fields("idconto").Value = C_contoCp
        ' The group is derived from the account through Conto_Collegato.
        rs.Fields("IdGruppo").Value = Conto_Collegato(rs.Fields("idconto").Value)
        rs.Fields("importodepositi").Value = 0
        rs.Fields("importoprelievi").Value = 0
        rs.Fields("eurodepositi").Value = 0
        rs.Fields("europrelievi").Value = 0
        ' The whole slip total is posted as a deposit on the bank account.
        rs.Fields("eurodepositi").Value = CDbl(ImportoDistinta.Text) + 0
        rs.Fields("europrelievi").Value = 0
        rs.Fields("importoprelievi").Value = 0
        rs.Fields("importodepositi").Value = 0


        'Memorizza i movimenti relativi alle valute a rischio cambio
        If rs.Fields("europrelievi").Value < 0 Then
            rs.Fields("eurodepositi").Value = rs.Fields("europrelievi").Value * -1
            rs.Fields("europrelievi").Value = 0
        End If


        If rs.Fields("eurodepositi").Value < 0 Then
            rs.Fields("europrelievi").Value = rs.Fields("eurodepositi").Value * -1
            rs.Fields("eurodepositi").Value = 0
        End If


        If rs.Fields("importoprelievi").Value < 0 Then
            rs.Fields("importodepositi").Value = rs.Fields("importoprelievi").Value * -1
            rs.Fields("importoprelievi").Value = 0
        End If


        If rs.Fields("importodepositi").Value < 0 Then
            rs.Fields("importoprelievi").Value = rs.Fields("importodepositi").Value * -1
            rs.Fields("importodepositi").Value = 0
        End If

        'idvaluta  
        On Error Resume Next
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        ' For the currency id 1001 the euro amounts are also copied into the importo columns.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
        Call Cn_rcd1Update(rrcd4)
        rs = Nothing
        On Error Resume Next
        Call Ridimensiona()
        On Error Resume Next
        ' C_rig is shared with Visualizza_Riga; here it walks every grid row from 0.
        C_rig = 0
        Do Until C_rig = DataGrid2.Rows.Count

            With rrcd4
                .AddNew()

                .Fields("Correzione").Value = 0
                .Fields("numerotransazione").Value = N_Pagamento.Text
                ' The report date of each customer line is the riba's due date, while the
                ' transaction date stays the slip date.
                .Fields("DataReport").Value = DataGrid2.Rows(C_rig).Cells("DataScadenza").Value
                .Fields("dataTransazione").Value = DataTransazione.Text
                .Fields("Description").Value = "Ri.Ba. al " & DataGrid2.Rows(C_rig).Cells("DataScadenza").Value
                .Fields("Description").Value = .Fields("Description").Value & " Fatt. " & DataGrid2.Rows(C_rig).Cells("NFatture").Value
                ' Drops a trailing " - " separator: "12 - 15 - " becomes "12 - 15". Any other
                ' ending is kept as it is.
                .Fields("Description").Value = Microsoft.VisualBasic.Left(.Fields("Description").Value, Microsoft.VisualBasic.Len(.Fields("Description").Value) - 3) & Replace(Microsoft.VisualBasic.Right(.Fields("Description").Value, 3), " - ", "")
                .Fields("Ref_Nr").Value = ""
                .Fields("idContatto").Value = DataGrid2.Rows(C_rig).Cells("idFornitore").Value
                ' The customer line is posted on the account returned by IdContoRiLeggi for the
                ' riba's contact.
                .Fields("idconto").Value = ((Funzioni_leggi_conto_fornitori.IdContoRiLeggi(.Fields("idContatto").Value)))

                .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
                .Fields("importodepositi").Value = 0
                .Fields("importoprelievi").Value = 0
                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = 0
                .Fields("importodepositi").Value = 0
                .Fields("importoprelievi").Value = 0
                .Fields("eurodepositi").Value = 0
                ' Each riba amount is posted as a withdrawal, so the customer lines together
                ' balance the bank line.
                .Fields("europrelievi").Value = DataGrid2.Rows(C_rig).Cells("ImportoRiba").Value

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


                'idvaluta  
                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0
                If rrcd4.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                End If
                rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
                Call Cn_rcd1Update(rrcd4)
            End With
            C_rig = C_rig + 1
        Loop


        ' AggiornaScadCanc runs after all lines have been added.
        Call AggiornaScadCanc()

        On Error Resume Next
        Call Ridimensiona()


        Call Close_rrcd()
        Exit Sub

errori:

        MsgBox(Err.Description)
        Resume Next


    End Sub
	
	''' <summary>
	''' Copies the grid row at C_rig into the edit controls and the row-level fields. Every read is
	''' guarded so that an empty cell leaves the current control value in place.
	''' </summary>
	Private Sub Visualizza_Riga()
		On Error Resume Next
		
		If IsNt(DataGrid2.Rows.Count) Then
			Exit Sub
		End If
		
		' The row id, the contact id and the riba number set here are what SalvaRiga writes back.
		C_insoluta = DataGrid2.Rows(C_rig).Cells("IdAutonumber").Value
		
		C_Contatto = DataGrid2.Rows(C_rig).Cells("idFornitore").Value
		If Not IsNt(C_Contatto) Then
            DataCombo1.Text = F_RagioneSociale(C_Contatto)
            VariabiliComuni.Id_Cliente = 0
        End If
		
		
		If Not IsNt(DataGrid2.Rows(C_rig).Cells("europrelievi").Value) Then
			ImportoRiba.Text = FormatNumber(DataGrid2.Rows(C_rig).Cells("ImportoRiba").Value, 2)
		End If
		
		
		If Not IsNt(DataGrid2.Rows(C_rig).Cells("Abi").Value) Then
			Abi.Text = FormatIntZero(DataGrid2.Rows(C_rig).Cells("Abi").Value, 5, "0")
		End If
		
		If Not IsNt(DataGrid2.Rows(C_rig).Cells("Cab").Value) Then
			Cab.Text = FormatIntZero(DataGrid2.Rows(C_rig).Cells("Cab").Value, 5, "0")
		End If
		
		If Not IsNt(DataGrid2.Rows(C_rig).Cells("CCorrente").Value) Then
			CCorrente.Text = FormatIntZero(DataGrid2.Rows(C_rig).Cells("CCorrente").Value, 12, "0")
		End If
		
		If Not IsNt(DataGrid2.Rows(C_rig).Cells("Banca").Value) Then
			Datacombo2.Text = DataGrid2.Rows(C_rig).Cells("Banca").Value
		End If
		
		If Not IsNt(DataGrid2.Rows(C_rig).Cells("NumeroRiba").Value) Then
			NumeroRiba = DataGrid2.Rows(C_rig).Cells("NumeroRiba").Value
		End If
		
		If Not IsNt(DataGrid2.Rows(C_rig).Cells("Nfattura").Value) Then
			' The invoice list loses its trailing " - " separator in the same way as the
			' accounting descriptions.
			Fatture.Text = Microsoft.VisualBasic.Left(DataGrid2.Rows(C_rig).Cells("NFatture").Value, Microsoft.VisualBasic.Len(DataGrid2.Rows(C_rig).Cells("NFatture").Value) - 3) & Replace(Microsoft.VisualBasic.Right(DataGrid2.Rows(C_rig).Cells("NFatture").Value, 3), " - ", "")
		End If
		
		If Not IsNt(DataGrid2.Rows(C_rig).Cells("DataScadenza").Value) Then
			DataScadenza.Text = DataGrid2.Rows(C_rig).Cells("DataScadenza").Value
		End If
		
	End Sub
	
	''' <summary>
	''' Clears the row selection (C_insoluta = 0) and the edit controls, so a later save is refused
	''' until a row is picked again.
	''' </summary>
	Private Sub Azzera_Riga()
		
		C_insoluta = 0
		
		C_Contatto = 0
		Id_Cliente = 0
		DataCombo1.Text = vbNullString
		ImportoRiba.Text = FormatNumber(0, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
		Abi.Text = vbNullString
		Cab.Text = vbNullString
		CCorrente.Text = vbNullString
		Datacombo2.Text = vbNullString
		DataCombo1.Text = vbNullString
        ImportoRiba.Text = CStr(0)
		NumeroRiba = 0
		DataScadenza.Text = vbNullString
		
	End Sub
	
	''' <summary>
	''' Azzera closes the form.
	''' </summary>
	Private Sub Azzera()
		
		Me.Close()
		
	End Sub
	
	
	''' <summary>
	''' Loads DataCombo3 with the banks that have a positive SBF account; that account id is the
	''' value the combo returns.
	''' </summary>
	Private Sub CaricaConti()

        sql = "select IDContobancasbf As idconto,"
        sql = sql & vbCrLf & " NomeBanca as nomeconto"
        sql = sql & vbCrLf & " from  banca where IDContobancasbf > 0 and not IDContobancasbf is null"
        sql = sql & vbCrLf & " ORDER BY  NomeBanca "

        Call CaricaValoriControlli.CaricaCB(DataCombo3, sql, "nomeconto", "idconto")


    End Sub

	
	''' <summary>
	''' An empty slip date defaults to today.
	''' </summary>
	Private Sub Datatransazione_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataTransazione.Enter
		With DataTransazione
			
			If IsNt(DataTransazione.Text) Then DataTransazione.Text = CStr(Today)
			
			.Select(0, Microsoft.VisualBasic.Len(.Text))
		End With
	End Sub
	
	''' <summary>
	''' On Enter the typed date is normalised by Formatta_data. An invalid date stays selected for
	''' retyping; a date failing DataDefinitivaLeggi is refused; otherwise focus moves to the bank.
	''' </summary>
	Private Sub Datatransazione_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataTransazione.KeyPress
		Dim KeyAscii As Short = Microsoft.VisualBasic.Strings.Asc(eventArgs.KeyChar)
		Dim ControllaData As Boolean
		Dim MiaData As String
		If KeyAscii = 13 Then

            If IsNt(DataTransazione.Text) Then GoTo EventExitSub
            MiaData = DataTransazione.Text
            Call ModuliUniversali.Formatta_data(MiaData, ControllaData)

            If ControllaData = False Then
                DataTransazione.SelectionStart = 0
                DataTransazione.SelectionLength = Microsoft.VisualBasic.Len(DataTransazione.Text)
                DataTransazione.Focus()
                Exit Sub
            Else
                DataTransazione.Text = MiaData

            End If

            If Not Funzioni_datadefinitiva.DataDefinitivaLeggi(CDate(DataTransazione.Text)) Then
                MsgBox(S_WrongDate)
                DataTransazione.Focus()
                Exit Sub
            Else
                DataCombo3.Focus()
            End If
        End If
EventExitSub: 
		' KeyAscii is written back unchanged, so only a zero code marks the key as handled.
		eventArgs.KeyChar = Microsoft.VisualBasic.Strings.Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	''' <summary>
	''' Picking a debtor sets C_Contatto and shows their balance from
	''' GestisciBudgetTmp.Speso_budget, then moves to the bank-name box.
	''' </summary>
	Private Sub DataCombo1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DataCombo1.SelectionChangeCommitted
        If DataCombo1.SelectedValue Is Nothing Then
            Exit Sub
        End If

        C_Contatto = CDbl(DataCombo1.SelectedValue)

        DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)

        If Not IsNt(C_Contatto) Then
            ' The contact is also published in VariabiliComuni.Variabile_passaggio.
            VariabiliComuni.Variabile_passaggio = C_Contatto
            Saldo1.Text = FormatNumber(GestisciBudgetTmp.Speso_budget(C_Contatto, 0, 0, 0, 0), 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
            Datacombo2.Focus()
        End If
    End Sub

	
	Private Sub DataCombo1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo1.Enter
		
		' The contact list is reloaded every time the combo gets focus.
		Call CaricaValoriControlli.CaricaCBContatti(Me.DataCombo1)
		
		With DataCombo1
			.Select(0, Microsoft.VisualBasic.Len(.Text))
		End With
	End Sub
	
	Private Sub DataCombo1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress
        Dim KeyAscii As Short = Microsoft.VisualBasic.Strings.Asc(e.KeyChar)
        If KeyAscii = 13 Then
            If Not IsNt(C_Contatto) Then
                Saldo1.Text = FormatNumber(GestisciBudgetTmp.Speso_budget(C_Contatto, 0, 0, 0, 0), 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                Datacombo2.Focus()
            End If
        End If
    End Sub
	
	Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Datacombo2.Enter
		
		With Datacombo2
			.Select(0, Microsoft.VisualBasic.Len(.Text))
		End With
	End Sub
	
	''' <summary>
	''' On Enter, the debtor name is appended to the bank text unless it is already there, and the
	''' result is cut to 60 characters. Example: "BANK" with debtor "DEBTOR" becomes "BANK DEBTOR".
	''' </summary>
	Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Datacombo2.KeyPress
		Dim KeyAscii As Short = Microsoft.VisualBasic.Strings.Asc(eventArgs.KeyChar)
		If KeyAscii = 9 Then
			Datacombo2.Focus()
		End If
		If KeyAscii = 13 Then

            If IsNt(Datacombo2.Text) Then GoTo EventExitSub
            Cd_descrizione = Datacombo2.Text
            If Not Cd_descrizione Like "*" & DataCombo1.Text & "*" Then Cd_descrizione = Cd_descrizione & " " & DataCombo1.Text
            If Microsoft.VisualBasic.Len(Cd_descrizione) > 60 Then Cd_descrizione = Microsoft.VisualBasic.Mid(Cd_descrizione, 1, 60)

            Datacombo2.Text = Microsoft.VisualBasic.Mid(Cd_descrizione, 1, 60)
            ' The amount box is enabled only after a bank description has been confirmed.
            ImportoRiba.Enabled = True
            Abi.Focus()
        End If
EventExitSub: 
		eventArgs.KeyChar = Microsoft.VisualBasic.Strings.Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	''' <summary>
	''' Keeps the stored bank description within 60 characters when leaving the box.
	''' </summary>
	Private Sub DataCombo2_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Datacombo2.Leave
		
		On Error Resume Next
		If Microsoft.VisualBasic.Len(Cd_descrizione) Then
			Cd_descrizione = Microsoft.VisualBasic.Mid(Cd_descrizione, 1, 60)
		End If
		
	End Sub
	
	Private Sub DataScadenza_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataScadenza.Enter
		With DataScadenza
			.Select(0, Microsoft.VisualBasic.Len(.Text))
		End With
	End Sub
	
	''' <summary>
	''' Normalises the due date on Enter or Tab. A due date earlier than the slip date needs a Yes
	''' from the user before focus moves to the debtor.
	''' </summary>
	Private Sub DataScadenza_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataScadenza.KeyPress
		Dim KeyAscii As Short = Microsoft.VisualBasic.Strings.Asc(eventArgs.KeyChar)
		Dim ControllaData As Boolean
		Dim MiaData As String
        If KeyAscii = 13 Or KeyAscii = 9 Then

            MiaData = DataScadenza.Text
            Call ModuliUniversali.Formatta_data(MiaData, ControllaData)

            If ControllaData = False Then
                DataScadenza.SelectionStart = 0
                DataScadenza.SelectionLength = Microsoft.VisualBasic.Len(DataScadenza.Text)
                DataScadenza.Focus()
                Exit Sub
            Else
                DataScadenza.Text = MiaData
            End If

            If CDate(DataScadenza.Text) < CDate(DataTransazione.Text) Then
                If MsgBox(S_Sicuro, MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                    DataScadenza.SelectionStart = 0
                    DataScadenza.SelectionLength = Microsoft.VisualBasic.Len(DataScadenza.Text)
                    DataScadenza.Focus()
                    Exit Sub
                End If
            End If
            DataCombo1.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
	
	''' <summary>
	''' The amount can be edited only while a row is selected; otherwise focus is sent back to the
	''' due date.
	''' </summary>
	Private Sub ImportoRiba_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImportoRiba.Enter
		If IsNt(C_insoluta) Then
            DataScadenza.Focus()
        Else
            With ImportoRiba
                .Select(0, Microsoft.VisualBasic.Len(.Text))
            End With
        End If
        
	End Sub
	
	''' <summary>
	''' On Enter or Tab a numeric amount is normalised by ControllaVirgola and shown with two
	''' decimals. The total is then refreshed through Command1_Click, and the edit row is cleared
	''' unless ApriDbSede.Errore is set.
	''' </summary>
	Private Sub ImportoRiba_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ImportoRiba.KeyPress
		Dim KeyAscii As Short = Microsoft.VisualBasic.Strings.Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			If Not IsNumeric(ImportoRiba.Text) Or IsNt(ImportoRiba.Text) Then
				ImportoRiba.SelectionStart = 0
                ImportoRiba.SelectionLength = Microsoft.VisualBasic.Len(ImportoRiba.Text)
                ImportoRiba.Focus()

			Else

                ImportoConVirgola = ImportoRiba.Text
                ControllaVirgola(ImportoConVirgola)
                ImportoRiba.Text = FormatNumber(ImportoConVirgola, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                Call Command1_Click(Command1, New System.EventArgs())
                If Not ApriDbSede.Errore Then Call Azzera_Riga()

            End If
        End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub Abi_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Abi.Enter
		With Abi
			.Select(0, Microsoft.VisualBasic.Len(.Text))
		End With
	End Sub
	
	''' <summary>
	''' ABI must be numeric before focus can move on to CAB.
	''' </summary>
	Private Sub Abi_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Abi.KeyPress
		Dim KeyAscii As Short = Microsoft.VisualBasic.Strings.Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			If Not IsNumeric(Abi.Text) Then
				Abi.SelectionStart = 0
                Abi.SelectionLength = Microsoft.VisualBasic.Len(Abi.Text)
                Abi.Focus()

			Else
                Cab.Focus()
            End If
        End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub Cab_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cab.Enter
		With Cab
			.Select(0, Microsoft.VisualBasic.Len(.Text))
		End With
	End Sub
	
	''' <summary>
	''' CAB must be numeric before focus can move on to the account number.
	''' </summary>
	Private Sub Cab_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Cab.KeyPress
		Dim KeyAscii As Short = Microsoft.VisualBasic.Strings.Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			If Not IsNumeric(Cab.Text) Then
				Cab.SelectionStart = 0
                Cab.SelectionLength = Microsoft.VisualBasic.Len(Cab.Text)
                Cab.Focus()

			Else
                CCorrente.Focus()
            End If
        End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub Ccorrente_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CCorrente.Enter
		
		With CCorrente
			.Select(0, Microsoft.VisualBasic.Len(.Text))
		End With
	End Sub
	
	Private Sub Ccorrente_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CCorrente.KeyPress
		Dim KeyAscii As Short = Microsoft.VisualBasic.Strings.Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			ImportoRiba.Focus()
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

    ''' <summary>
    ''' Builds the RB header record. It needs rrcd1 to be positioned on a slip row, because the own
    ''' ABI is read from that row's MioABI; Emissione calls it right after MoveFirst.
    ''' </summary>
    Private Sub CaricaRBRB()
        Dim rrcd2 As New ADODB.Recordset
        'Intestazione file
        sql = "select * from datiazienda"
        rrcd2.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        CodiceSia = rrcd2.Fields("CodiceSia").Value
        rrcd2.Close()
        With TIRB
            .filler1 = " ".ToCharArray
            .RRBA = "RB".ToCharArray
            .RRBB = CodiceSia.ToCharArray
            .RRBC = rrcd1.Fields("MioABI").Value.ToCharArray
            ' Creation date as ddmmyy: day 5 and month 3 give "0503" followed by the last two
            ' digits of the year.
            .RRBD = FormatIntZero(Microsoft.VisualBasic.DateAndTime.Day(CDate(DataTransazione.Text)), 2, "0") &
                FormatIntZero(Microsoft.VisualBasic.DateAndTime.Month(CDate(DataTransazione.Text)), 2, "0") &
                Microsoft.VisualBasic.Right(FormatIntZero(Microsoft.VisualBasic.DateAndTime.Year(CDate(DataTransazione.Text)), 4, "0"), 2).ToCharArray
            .RRBE = Microsoft.VisualBasic.Space(20).ToCharArray
            ' The same pattern as the file name, but built from the raw bank text and cut to 20
            ' characters for the RB and EF records.
            StringaDistinta = DataCombo3.Text & CStr(Microsoft.VisualBasic.DateAndTime.Year(CDate(DataTransazione.Text))) & CStr(Microsoft.VisualBasic.DateAndTime.Month(CDate(DataTransazione.Text))) & CStr(Microsoft.VisualBasic.DateAndTime.Day(CDate(DataTransazione.Text))) & "_" & FormatIntZero(Id_Distinta, 6, "0") & ".txt"
            .RRBE = Microsoft.VisualBasic.Mid(StringaDistinta, 1, 20).ToCharArray
            .RRBF = Microsoft.VisualBasic.Space(6).ToCharArray
            .Filler2 = Microsoft.VisualBasic.Space(68).ToCharArray
            .RRBG = "E".ToCharArray
            .Fil3 = Microsoft.VisualBasic.Space(6).ToCharArray
            ' The filled structure is passed to Aggiungi by name.
            Aggiungi("TIRBR")
        End With
    End Sub

    Private Sub AggiornaTIRB()
        With TIRB
        End With
    End Sub
    ''' <summary>
    ''' Builds the EF trailer from values left by earlier records: the SIA code and date from the RB
    ''' record, the ABI from the last 14 record. It must therefore run after every riba has been
    ''' written.
    ''' </summary>
    Private Sub CaricaRBEF()
        Dim StringaImporto As String
        Dim StringaNumeroRecord As String
        With TIEF
            .filler16 = " ".ToCharArray
            .REFA = "EF".ToCharArray
            .REFB = TIRB.RRBB
            .REFC = TI14.R14I
            .REFD = TIRB.RRBD
            .REFE = Microsoft.VisualBasic.Space(20).ToCharArray
            .REFE = Microsoft.VisualBasic.Mid(StringaDistinta, 1, 20).ToCharArray
            .filler17 = Microsoft.VisualBasic.Space(6).ToCharArray
            .REFF = FormatIntZero(NumeroRibaDistinta, 7, "0").ToCharArray
            .REFG = CStr(0).ToCharArray
            Dim ImportoNumerico As Double
            ImportoNumerico = CDbl(ImportoDistinta.Text)
            ' The total is written in cents: 1234.56 becomes 123456, then is padded to 15 digits
            ' as 000000000123456.
            StringaImporto = CStr(Int(Math.Round(ImportoNumerico * 100)))

            .REFG = FormatIntZero(StringaImporto, 15, "0").ToCharArray
            .REFH = "000000000000000".ToCharArray
            ' Record count: one RB, one EF and seven records per riba. Example: 3 ribe give 2 + 21
            ' = 23.
            StringaNumeroRecord = CStr(2 + (NumeroRibaDistinta * 7))
            .REFI = FormatIntZero(StringaNumeroRecord, 7, "0").ToCharArray
            .filler18 = Microsoft.VisualBasic.Space(14).ToCharArray
            .REFJ = "E".ToCharArray
            .filler19 = Microsoft.VisualBasic.Space(16).ToCharArray
            Aggiungi("TIEFR")
        End With
    End Sub

    ''' <summary>
    ''' Builds the 14 record for the current riba from the ribadistinte row in rrcd1. It holds the
    ''' progressive number, due date, amount in cents and the creditor and debtor bank codes. The
    ''' records from 20 to 70 copy its riba number, so this record must be built first for each
    ''' riba.
    ''' </summary>
    Private Sub CaricaRB14()


        Dim StringaImporto As String
        Dim ImportoNumerico As Decimal

        With TI14

            .Filler3 = " ".ToCharArray
            .R14A = "14".ToCharArray
            .R14B = "000000".ToCharArray
            ' The progressive number of the riba within the file, padded to seven digits.
            .R14B = FormatIntZero(NumeroRibaDistinta, 7, "0").ToCharArray
            .R14C = TIRB.RRBD
            .R14D = Microsoft.VisualBasic.Space(6).ToCharArray
            .R14E = FormatIntZero(Microsoft.VisualBasic.DateAndTime.Day(CDate(rrcd1.Fields("DataScadenza").Value)), 2, "0") & FormatIntZero(Microsoft.VisualBasic.DateAndTime.Month(CDate(rrcd1.Fields("DataScadenza").Value)), 2, "0") & Microsoft.VisualBasic.Right(FormatIntZero(Microsoft.VisualBasic.DateAndTime.Year(CDate(rrcd1.Fields("DataScadenza").Value)), 4, "0"), 2).ToCharArray
            .R14F = "30000".ToCharArray
            On Error Resume Next
            ' Amount in cents padded to 13 digits: 250.40 becomes 25040, written as 0000000025040.
            ImportoNumerico = CDec(Int(Math.Round(rrcd1.Fields("ImportoRiba").Value, 2) * 100))
            StringaImporto = CStr(ImportoNumerico)
            .R14G = FormatIntZero(StringaImporto, 13, "0").ToCharArray
            .R14H = "-".ToCharArray
            On Error Resume Next
            ' Own (creditor) bank codes come from the Mio fields copied onto the row at export;
            ' the debtor codes come from the row's Abi and Cab.
            .R14I = FormatIntZero(rrcd1.Fields("MIOAbi").Value, 5, "0").ToCharArray
            .R14L = FormatIntZero(rrcd1.Fields("MIOCab").Value, 5, "0").ToCharArray
            .R14M = FormatIntZero(rrcd1.Fields("MioCCorrente").Value, 12, "0").ToCharArray
            .R14N = FormatIntZero(rrcd1.Fields("Abi").Value, 5, "0").ToCharArray
            .R14O = FormatIntZero(rrcd1.Fields("Cab").Value, 5, "0").ToCharArray
            .R14P = Microsoft.VisualBasic.Space(12).ToCharArray
            .R14T = rrcd1.Fields("CodiceSia").Value.ToCharArray
            .R14U = "0".ToCharArray
            ' The flag is "4" when the row has a SIA code and "0" otherwise.
            If Not IsNt(rrcd1.Fields("CodiceSia").Value) Then .R14U = "4".ToCharArray
            .R14Q = FormatIntZero(idCliente, 16, "0").ToCharArray
            .R14S = Microsoft.VisualBasic.Space(6).ToCharArray
            .R14R = "E".ToCharArray
            Aggiungi("TI14R")
        End With


    End Sub
    ''' <summary>
    ''' Builds the 20 record with the creditor's data from datiazienda: the name split over two
    ''' 24-character fields (characters 1 to 24 and 25 to 48), then street and city cut to 24.
    ''' </summary>
    Private Sub CaricaRB20()

        On Error Resume Next
        With TI20

            .filler4 = "".ToCharArray
            .R20A = "20".ToCharArray
            .R20B = RSet(TI14.R14B, Microsoft.VisualBasic.Len(.R20B)).ToCharArray
            .R20C1 = Microsoft.VisualBasic.Space(24).ToCharArray
            .R20C2 = Microsoft.VisualBasic.Space(24).ToCharArray
            .R20C3 = Microsoft.VisualBasic.Space(24).ToCharArray
            .R20C4 = Microsoft.VisualBasic.Space(24).ToCharArray
            sql = "select * from datiazienda"
            rrcd20.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            CodiceSia = rrcd20.Fields("CodiceSia").Value
            .R20C1 = Microsoft.VisualBasic.Mid(rrcd20.Fields("nome").Value, 1, 24).ToCharArray
            .R20C2 = Microsoft.VisualBasic.Mid(rrcd20.Fields("nome").Value, 25, 24).ToCharArray
            ' The full name is kept for the 51 record.
            Firma = rrcd20.Fields("nome").Value
            .R20C3 = Microsoft.VisualBasic.Mid(rrcd20.Fields("Via").Value, 1, 24).ToCharArray
            .R20C4 = Microsoft.VisualBasic.Mid(rrcd20.Fields("città").Value, 1, 24).ToCharArray
            rrcd20.Close()
            .filler5 = Microsoft.VisualBasic.Space(14).ToCharArray
            Aggiungi("TI20R")
        End With
    End Sub

    ''' <summary>
    ''' Builds the 30 record from the contact in rrcd0: the name split over two 30-character fields,
    ''' then the VAT number, or the tax code when the VAT number is empty.
    ''' </summary>
    Private Sub CaricaRB30()

        With TI30
            .filler6 = " ".ToCharArray
            .R30A = "30".ToCharArray
            .R30B = RSet(TI14.R14B, Microsoft.VisualBasic.Len(.R30B)).ToCharArray
            .R30C1 = Microsoft.VisualBasic.Space(30).ToCharArray
            .R30C2 = Microsoft.VisualBasic.Space(30).ToCharArray
            .R30C1 = Microsoft.VisualBasic.Mid(rrcd0.Fields("nomesocietà").Value, 1, 30).ToCharArray
            .R30C2 = Microsoft.VisualBasic.Mid(rrcd0.Fields("nomesocietà").Value, 31, 30).ToCharArray
            .R30C3 = Microsoft.VisualBasic.Space(16).ToCharArray
            If Not IsNt(rrcd0.Fields("PartitaIva").Value) Then
                .R30C3 = rrcd0.Fields("PartitaIva").Value.ToCharArray
            Else
                .R30C3 = rrcd0.Fields("Codicefiscale").Value.ToCharArray
            End If

            .filler7 = Microsoft.VisualBasic.Space(50).ToCharArray
            Aggiungi("TI30R")
        End With


    End Sub
    ''' <summary>
    ''' Builds the 40 record with the debtor's address from rrcd0: street cut to 30, postal code and
    ''' city cut to 25.
    ''' </summary>
    Private Sub CaricaRB40()


        On Error Resume Next
        With TI40

            .Filler8 = " ".ToCharArray
            .R40A = "40".ToCharArray
            .R40B = RSet(TI14.R14B, Microsoft.VisualBasic.Len(.R40B)).ToCharArray
            .R40C = Microsoft.VisualBasic.Space(30).ToCharArray
            .R40D = Microsoft.VisualBasic.Space(5).ToCharArray
            .R40E = Microsoft.VisualBasic.Space(25).ToCharArray
            .R40F = Microsoft.VisualBasic.Space(30).ToCharArray

            .R40C = Microsoft.VisualBasic.Left(rrcd0.Fields("Indirizzo").Value, 30).ToCharArray
            .R40D = rrcd0.Fields("cap").Value.ToCharArray
            .R40E = Microsoft.VisualBasic.Left(rrcd0.Fields("città").Value, 25).ToCharArray
            .filler9 = Microsoft.VisualBasic.Space(20).ToCharArray
            Aggiungi("TI40R")
        End With
    End Sub
    ''' <summary>
    ''' Builds the 50 record with the invoice reference. Hyphens are removed from the last two
    ''' characters of the invoice list, which then fills one 40-character field or, when longer,
    ''' two; text beyond 80 characters is dropped.
    ''' </summary>
    Private Sub CaricaRB50()


        On Error Resume Next
        With TI50

            .filler10 = " ".ToCharArray
            .R50A = "50".ToCharArray
            .R50B = RSet(TI14.R14B, Microsoft.VisualBasic.Len(.R50B)).ToCharArray
            Stringa = Microsoft.VisualBasic.Left(Microsoft.VisualBasic.Trim(rrcd1.Fields("NFatture").Value), Microsoft.VisualBasic.Len(rrcd1.Fields("NFatture").Value) - 2) & Replace(Microsoft.VisualBasic.Right(rrcd1.Fields("NFatture").Value, 2), "-", "")
            .R50C1 = Microsoft.VisualBasic.Space(40).ToCharArray
            .R50C2 = Microsoft.VisualBasic.Space(40).ToCharArray
            If Microsoft.VisualBasic.Len(Stringa) < 40 Then
                .R50C1 = Stringa.ToCharArray
                .R50C2 = Microsoft.VisualBasic.Space(40).ToCharArray
            Else
                On Error Resume Next
                .R50C1 = Microsoft.VisualBasic.Mid(Stringa, 1, 40).ToCharArray
                .R50C2 = Microsoft.VisualBasic.Mid(Stringa, 41, 40).ToCharArray
            End If
            sql = "select * from datiazienda"
            rrcd20.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' The company tax code from datiazienda goes in the Filler52 field.
            .Filler52 = rrcd20.Fields("Codicefiscale").Value.ToCharArray
            rrcd20.Close()
            .Filler51 = Microsoft.VisualBasic.Space(10).ToCharArray
            .Filler11 = Microsoft.VisualBasic.Space(4).ToCharArray
            Aggiungi("TI50R")
        End With
    End Sub
    ''' <summary>
    ''' Builds the 51 record: the riba number padded to 10 digits, the first 20 characters of the
    ''' creditor name saved in Firma, and the row's invoice number and invoice date as ddmmyy.
    ''' </summary>
    Private Sub CaricaRB51()


        With TI51
            .Filler12 = " ".ToCharArray
            .R51A = "51".ToCharArray
            .R51B = RSet(TI14.R14B, Microsoft.VisualBasic.Len(.R51B)).ToCharArray
            .R51C = FormatIntZero(NumeroRibaDistinta, 10, "0").ToCharArray
            .R51D = Microsoft.VisualBasic.Mid(Firma, 1, 20).ToCharArray
            .R51E = Microsoft.VisualBasic.Space(15).ToCharArray
            .R51F = Microsoft.VisualBasic.Space(10).ToCharArray
            .R51G = Microsoft.VisualBasic.Space(6).ToCharArray
            .R51H = FormatIntZero(rrcd1.Fields("NumeroFattura").Value, 9, "0").ToCharArray
            .R51I = FormatIntZero(Microsoft.VisualBasic.DateAndTime.Day(CDate(rrcd1.Fields("DataFattura").Value)), 2, "0") & FormatIntZero(Microsoft.VisualBasic.DateAndTime.Month(CDate(rrcd1.Fields("DataFattura").Value)), 2, "0") & Microsoft.VisualBasic.Right(FormatIntZero(Microsoft.VisualBasic.DateAndTime.Year(CDate(rrcd1.Fields("DataFattura").Value)), 4, "0"), 2).ToCharArray
            .filler13 = Microsoft.VisualBasic.Space(34).ToCharArray
            Aggiungi("TI51R")
        End With
    End Sub
    ''' <summary>
    ''' Closes the riba's record group with a 70 record that carries only the riba number.
    ''' </summary>
    Private Sub CaricaRB70()

        With TI70
            .filler14 = " ".ToCharArray
            .R70A = "70".ToCharArray
            .R70B = RSet(TI14.R14B, Microsoft.VisualBasic.Len(.R70B)).ToCharArray
            .filler15 = Microsoft.VisualBasic.Space(110).ToCharArray
            Aggiungi("TI70R")
        End With
    End Sub


    ''' <summary>
    ''' Writes the whole bank flow for the slip: one RB header, seven records per riba with a
    ''' positive amount, and one EF trailer. rrcd1 walks the slip rows in riba-number order, and
    ''' rrcd0 is opened on each riba's contact for the records that need debtor data.
    ''' </summary>
    Private Sub Emissione()
        ' emette le riba in base ai dati ricevuti

        If IsNt(dirSelected) Then Exit Sub
        If IsNt(ImportoDistinta.Text) Then Exit Sub
        If IsNt(C_contoCp) Then Exit Sub
        QuanteRiba = 0


        'Apre recordset delle riba scelte ordinate per numero di riba

        sql = "SELECT     "
        sql = sql & vbCrLf & " * "
        sql = sql & vbCrLf & " From "
        sql = sql & vbCrLf & " Ribadistinte"

        sql = sql & vbCrLf & " WHERE     "
        sql = sql & vbCrLf & " numerodistinta= " & Id_Distinta

        sql = sql & vbCrLf & " order by "
        sql = sql & vbCrLf & " numeroriba"

        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF = True Then
            MsgBox(S_NoRcd)
            Call Close_rrcd()
            Exit Sub
        End If

        ' MoveLast before RecordCount makes the keyset cursor report the full count; MoveFirst
        ' then rewinds for the header and the loop.
        rrcd1.MoveLast()
        QuanteRiba = rrcd1.RecordCount
        rrcd1.MoveFirst()
        Call CaricaRBRB()

        NumeroRibaDistinta = 0
        Do Until rrcd1.EOF = True
            ' Rows with a zero or negative amount are skipped and get no progressive number.
            If (rrcd1.Fields("ImportoRiba").Value < 0) Or (rrcd1.Fields("ImportoRiba").Value = 0) Then
            Else
                idCliente = RSet(CStr(rrcd1.Fields("idFornitore").Value), 12)
                sql = "select * from contatti where idcontatto = " & rrcd1.Fields("idFornitore").Value
                rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


                ' The counter is raised before CaricaRB14, so the first riba written is number 1.
                NumeroRibaDistinta += 1
                Call CaricaRB14()
                Call CaricaRB20()
                Call CaricaRB30()
                Call CaricaRB40()
                Call CaricaRB50()
                Call CaricaRB51()
                Call CaricaRB70()

                rrcd0.Close()
            End If
            rrcd1.MoveNext()
        Loop
        ' The trailer is added after the loop, using the final count and the header data.
        Call CaricaRBEF()
        Call Close_rrcd()
    End Sub

	''' <summary>
	''' F12 resets every grid row, and new rows, to a height of 19 pixels.
	''' </summary>
	Private Sub DataGrid2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As KeyEventArgs) Handles DataGrid2.KeyUp
        With eventArgs

            On Error Resume Next
            If DataGrid2 Is Nothing Then
                Exit Sub
            End If

            If .KeyCode = Keys.F12 Then
                DataGrid2.RowTemplate.Height = 19
                For Each r As DataGridViewRow In DataGrid2.Rows
                    r.Height = 19
                Next
            Else

            End If


        End With

    End Sub
    ''' <summary>
    ''' Sets the label texts for the client language in Id_LinguaClient; any code other than EN, ES,
    ''' PO or FR gets the Italian texts.
    ''' </summary>
    Private Sub TraduciFormCorreggi_DistintaRiba()
        On Error Resume Next


        Select Case Id_LinguaClient


            Case "EN"
                Frame3.Text = "Bank"
                Label1.Text = "Debitor"
                Label11.Text = "Amount"
                Label12.Text = "Bank"
                Label16.Text = "Balance until now"
                Label2.Text = "Bank Code"
                Label26.Text = "Amount"
                Label3.Text = "Cab"
                Label36.Text = "Edit Bill Ri.Ba."
                Label37.Text = "Due Date"
                Label4.Text = "Account Nr."
                Label5.Text = "Description"
                Label6.Text = "Rec.Nr."
                Label7.Text = "Bank"
                Label8.Text = "Bill Date"
                Label9.Text = "Inv."

            Case "ES"
                Frame3.Text = "Banco"
                Label1.Text = "Cliente"
                Label11.Text = "Importe"
                Label12.Text = "Banco"
                Label16.Text = "Saldos ahora"
                Label2.Text = "ABI"
                Label26.Text = "Importe"
                Label3.Text = "Cab"
                Label36.Text = "Enmendar Bill Ri.Ba."
                Label37.Text = "Fecha De Vencimiento"
                Label4.Text = "C/Corriente"
                Label5.Text = "Descripción"
                Label6.Text = "Rec. Nr."
                Label7.Text = "Banco"
                Label8.Text = "Bill Fecha"
                Label9.Text = "Fact."

            Case "PO"
                Frame3.Text = "Banco"
                Label1.Text = "Cliente"
                Label11.Text = "Valor"
                Label12.Text = "Banco"
                Label16.Text = "Saldo atual"
                Label2.Text = "Abi"
                Label26.Text = "Valor"
                Label3.Text = "Cab"
                Label36.Text = "Correção Bill Ri.Ba."
                Label37.Text = "Data De Validade"
                Label4.Text = "Banco C/Corrente"
                Label5.Text = "Descrição"
                Label6.Text = "Rec. Nr."
                Label7.Text = "Banco"
                Label8.Text = "Data Bill"
                Label9.Text = "Fatt."

            Case "FR"
                Frame3.Text = "Banque"
                Label1.Text = "Client"
                Label11.Text = "Montant"
                Label12.Text = "Banque"
                Label16.Text = "Soldes courante"
                Label2.Text = "Abi"
                Label26.Text = "Montant"
                Label3.Text = "Cab"
                Label36.Text = "Correction Bill Ri.Ba."
                Label37.Text = "Date D'Expiration"
                Label4.Text = "C/bancaire"
                Label5.Text = "Description"
                Label6.Text = "Rec. Nr."
                Label7.Text = "Banque"
                Label8.Text = "Date Projet de loi"
                Label9.Text = "Fatt."


            Case Else

                Frame3.Text = "Banca"
                Label1.Text = "Cliente"
                Label11.Text = "Importo"
                Label12.Text = "Banca"
                Label16.Text = "Saldo attuale"
                Label2.Text = "Abi"
                Label26.Text = "Importo"
                Label3.Text = "Cab"
                Label36.Text = "Correzione Distinta Ri.Ba."
                Label37.Text = "Data Scadenza"
                Label4.Text = "C/Corrente"
                Label5.Text = "Descrizione"
                Label6.Text = "Nr.Reg."
                Label7.Text = "Banca"
                Label8.Text = "Data Distinta"
                Label9.Text = "Fatt."

        End Select


    End Sub

End Class
