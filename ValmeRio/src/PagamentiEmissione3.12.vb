' Records manual supplier payments for a payment run and shows their totals. SalvaAnagrafica
' writes the supplier's details from the form to contatti, creating the contact when needed, and
' sets C_Fornitore and C_contoF. Salvataggio then saves the payment line in
' FornitoriPreparaPagamentiManServer with Manuale = 1, recomputes its Sepa flag and refreshes the
' grids. CalcolaTotali and RidimensioBanche read back those Manuale rows as totals and per-bank
' summaries. Azzera and AzzeraBanca clear the form and class fields that these methods share, so
' the next entry starts empty.
Imports Npgsql

Imports System.Management
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic
Imports System.Math
Partial Friend Class PagamentiEmissione3
    Inherits Form
#Disable Warning IDE1006 ' Naming Styles



    ''' <summary>
    ''' Saves the supplier to contatti, updating the row for C_Fornitore or adding a new one, and
    ''' leaves C_Fornitore and C_contoF pointing at the saved contact.
    ''' </summary>
    Private Sub SalvaAnagrafica()
        'Conegiamente Siamo entrati in una fornitura SENZA specificare il dettaglio giusto

        On Error GoTo errSub

        sql = "Select * from contatti "
        If IsNt(C_Fornitore) = False Then
            sql = sql & vbCrLf & "where IdContatto =" & C_Fornitore
        Else
            ' Selecting IdContatto 0 gives an empty recordset when no contact has that id, so EOF
            ' is true and AddNew creates the contact.
            sql = sql & vbCrLf & "where IdContatto =0"

        End If


        ' A keyset cursor with pessimistic locking allows the row to be edited and saved in place
        ' with Update.
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd1.EOF Then

            rrcd1.AddNew()
            ' The new id is written at once and copied to C_Fornitore, so the id is known before
            ' Update.
            rrcd1.Fields("idcontatto").Value = Id_NuovoContatto()
            C_Fornitore = rrcd1.Fields("idcontatto").Value
            ' A temporary badge is generated only when contact type and site are both set and the
            ' Badge box is empty, so a badge typed by the user is kept.
            If IsNt(C_tipo_contatto) = False And IsNt(Id_SedeGlobale) = False And IsNt(Badge.Text) = True Then
                Badge.Text = F_NewBadgeTemp(C_tipo_contatto, Id_SedeGlobale)

            End If
            rrcd1.Fields("Badge").Value = Badge.Text

        End If


        ' From here on, a failing field assignment is skipped without any message, so a missing
        ' column or a bad value leaves that field unchanged.
        On Error Resume Next

        ' The company name is cut to 50 characters, and the same value goes into Id_NomeD.
        rrcd1.Fields("nomesocietà").Value = Mid(NomeSocietà.Text, 1, 50)
        Id_NomeD = Mid(NomeSocietà.Text, 1, 50)
        rrcd1.Fields("Indirizzo").Value = Indirizzo.Text
        rrcd1.Fields("Città").Value = DataCombo1.Text
        rrcd1.Fields("statooprovincia").Value = statooprovincia.Text
        rrcd1.Fields("cap").Value = Cap.Text



        rrcd1.Fields("IdStato").Value = 0
        rrcd1.Fields("IdStato").Value = C_Stato
        rrcd1.Fields("IDPagamento").Value = C_Pagamento
        rrcd1.Fields("IdGruppo").Value = 0
        rrcd1.Fields("IdGruppo").Value = 0
        rrcd1.Fields("Idtipoanagrafica").Value = C_tipo_contatto
        rrcd1.Fields("idsede").Value = C_sede
        rrcd1.Fields("Codicefiscale").Value = Codice_fiscale.Text
        rrcd1.Fields("PartitaIva").Value = p_iva.Text
        rrcd1.Fields("IDPagamento").Value = C_Pagamento
        If IsNt(IBAN.Text) = False Then

            ' Bank codes are copied only when VerificaIban returns True. Then P_Cin always
            ' replaces C_Cin, and each of P_Abi, P_Cab and P_CCorr replaces its C_ value only when
            ' IsNt returns False for it.
            If VerificaIban(IBAN.Text) Then

                'iniziliazzo i campi
                Dim C_Iban As String = IBAN.Text

                C_Cin = P_Cin
                If IsNt(P_Abi) = False Then
                    C_Abi = P_Abi
                End If


                If IsNt(P_Cab) = False Then
                    C_Cab = P_Cab
                End If

                If IsNt(P_CCorr) = False Then
                    C_Ccorrente = P_CCorr
                End If

            End If
            ' The IBAN text is stored even when verification fails; the Cin, Abi, Cab and account
            ' fields then keep the values already held in the C_ fields.
            rrcd1.Fields("IBAN").Value = IBAN.Text
            rrcd1.Fields("Cin").Value = C_Cin

            If IsNt(C_Abi) = False Then
                rrcd1.Fields("Abi").Value = C_Abi
            End If

            If IsNt(C_Cab) = False Then
                rrcd1.Fields("Cab").Value = C_Cab
            End If

            If IsNt(C_Ccorrente) = False Then
                rrcd1.Fields("ccorrente").Value = C_Ccorrente

            End If


        End If
        If IsNt(Intestatario.Text) = False Then
            rrcd1.Fields("Intestatario").Value = Intestatario.Text
        End If
        ' Banca is blanked first, so an empty Banca box clears the stored bank. Intestatario,
        ' Sportello and SWIFT are written only when filled, so empty boxes leave their old values.
        rrcd1.Fields("Banca").Value = ""
        If IsNt(Banca.Text) = False Then
            rrcd1.Fields("Banca").Value = Banca.Text
        End If

        If IsNt(Sportello.Text) = False Then
            rrcd1.Fields("Sportello").Value = Sportello.Text
        End If
        If IsNt(SWIFT.Text) = False Then
            rrcd1.Fields("BIC").Value = SWIFT.Text
            rrcd1.Fields("SWIFT").Value = SWIFT.Text

        End If

        On Error Resume Next
        ' Mnemo takes the name already truncated to 50 characters.
        rrcd1.Fields("Mnemo").Value = rrcd1.Fields("nomesocietà").Value


        rrcd1.Fields("I_Proj").Value = 0

        rrcd1.Update()

        ' The id is read again after Update, so C_Fornitore holds the saved row's id for both new
        ' and existing contacts.
        C_Fornitore = rrcd1.Fields("Idcontatto").Value

        rrcd1.Close()


        ' The supplier's account is looked up from the saved contact. The item box below shows
        ' C_Conto, not this account.
        C_contoF = F_IdContoContatti(C_Fornitore)

        DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
        Exit Sub

errSub:
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Saves one payment line, updating row N_riga or adding a new one when IsNt(N_riga) is True.
    ''' It then recomputes the Sepa flag and reloads the grids.
    ''' </summary>
    Private Sub Salvataggio()

        'SE STAI INSERRENDO UN NUOVO RECORD DEVE PRENDERE C_Fornitore
        C_contoF = F_IdContoContatti(C_Fornitore)
        sql = "SELECT * FROM FornitoriPreparaPagamentiManServer"
        If IsNt(N_riga) = False Then

            sql = sql & vbCrLf & " Where idnum = " & N_riga
            'inserimento record DA ACCREDITO SPEC
        Else

            ' Filtering on idnum 0 gives an empty recordset when no row has that id, so the line
            ' is added with AddNew.
            sql = sql & vbCrLf & " Where idnum = 0"
        End If
        With rrcd1
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' The Finally block cancels any pending edit and always closes rrcd1, so the shared
            ' recordset can be reopened after a failure. Errors still propagate to the caller
            ' because there is no Catch.
            Try

            If .EOF Then
                .AddNew()
            End If

            .Fields("IdScadenziario").Value = 0
            .Fields("Iddebito").Value = 0
            .Fields("idTransazione").Value = 0
            .Fields("NumeroDistinta").Value = C_numerodistinta
            .Fields("NumeroPagamento").Value = 0
            .Fields("CodiceSia").Value = F_CodSia()
            .Fields("IDBanca").Value = C_banca



            ' The payer side comes from the selected bank: MioIBAN from IbanSwift and the other
            ' Mio fields from the MIO variables that AzzeraBanca clears.
            .Fields("MioIBAN").Value = IbanSwift.Text
            .Fields("MioAbi").Value = MIOAbi
            .Fields("MioCab").Value = MioCab
            .Fields("MioCin").Value = MIOCin

            .Fields("MioCCorrente").Value = MIOCcorrente

            .Fields("IdFornitore").Value = C_Fornitore
            .Fields("IdContoRF").Value = C_ContoRF
            .Fields("IdContoD").Value = C_Conto
            .Fields("IdContoF").Value = C_contoF
            .Fields("idprogettoRendiconto").Value = C_progR
            .Fields("IdSedeCompetenza").Value = C_sedeCom

            .Fields("NumeroFattura").Value = NumeroFattura.Text
            .Fields("DataFattura").Value = DataFattura.Text
            .Fields("DataPresentazione").Value = TextBox2.Text

            .Fields("Utente").Value = UserName

            .Fields("Description").Value = Description.Text
            .Fields("IdValuta").Value = C_ValutaB
            .Fields("IdValutaOr").Value = C_Valuta
            .Fields("ImportoPagamento").Value = Importo.Text
            .Fields("ImportoRitenuta").Value = RitenutaFiscale.Text

            'Calcolo la differenaza di Cambio
            Dim ml1, ml2, ml3 As Decimal
            ml1 = Importo.Text
            ml2 = ImportoVal.Text
            ' The exchange rate is the foreign amount divided by the base amount. For example,
            ' Importo 100 and ImportoVal 110 give 1.1, stored as 1.1000. A zero Importo makes the
            ' Decimal division throw.
            ml3 = ml2 / ml1

            .Fields("TassoC").Value = Math.Round(ml3, 4)
            ' For currency 1001 both amounts are copied unchanged and the rate is forced to 1.
            ' Otherwise the withholding is converted with the rate: 20 × 1.1 gives 22.00.
            If C_Valuta = 1001 Then
                .Fields("ImportoPagamentoVal").Value = Importo.Text
                .Fields("ImportoRitenutaVal").Value = RitenutaFiscale.Text
                .Fields("TassoC").Value = 1
            Else
                .Fields("ImportoPagamentoVal").Value = ImportoVal.Text
                .Fields("ImportoRitenutaVal").Value = Math.Round(CDbl(RitenutaFiscale.Text) * Convert.ToDouble(ml3), 2)

            End If

            .Fields("NomeSocietà").Value = NomeSocietà.Text
            .Fields("Indirizzo").Value = Indirizzo.Text
            .Fields("Città").Value = DataCombo1.Text
            .Fields("StatoOProvincia").Value = statooprovincia.Text
            .Fields("CAP").Value = Cap.Text
            .Fields("IdStato").Value = C_Stato
            .Fields("ABI").Value = C_Abi
            .Fields("Cab").Value = C_Cab
            .Fields("CCorrente").Value = C_Ccorrente
            .Fields("Cin").Value = C_Cin
            .Fields("Iban").Value = IBAN.Text
            .Fields("SWIFT").Value = SWIFT.Text
            .Fields("Banca").Value = Banca.Text
            .Fields("Sportello").Value = Sportello.Text
            .Fields("Intestatario").Value = Intestatario.Text
            .Fields("Codicefiscale").Value = Codice_fiscale.Text
            .Fields("PartitaIva").Value = p_iva.Text
            .Fields("Sepa").Value = 0
            ' This Sepa value is provisional, because the updates after saving set it again from
            ' the currency and country.
            If P_Sepa = True Then
                .Fields("Sepa").Value = 1
            End If
            .Fields("Emetti").Value = 0
            ' CheckState 1 means Checked, so Estero is 1 only when the foreign-payment box is
            ' ticked.
            If CheckEstero.CheckState = 1 Then
                .Fields("Estero").Value = 1
            Else
                .Fields("Estero").Value = 0
            End If


            .Fields("Pagato").Value = 0
            .Fields("Presentata").Value = 0


            ' Manuale = 1 marks the line as manual; CalcolaTotali and RidimensioBanche select on
            ' this flag.
            .Fields("Manuale").Value = 1
            .Update()
            Finally
                If .EditMode <> ADODB.EditModeEnum.adEditNone Then .CancelUpdate()
                .Close()
            End Try
        End With
        'setto il sepa
        sql = "update FornitoriPreparaPagamentiManServer set Sepa = 1"
        sql = sql & vbCrLf & "Where IdValuta = 1001  "
        sql = sql & vbCrLf & "AND EXIsts (Select idStato From Stati where Sepa = 1 and IdStato=FornitoriPreparaPagamentiManServer.IdStato)  "
        If IsNt(N_riga) = False Then

            sql = sql & vbCrLf & " AND idnum = " & N_riga
        End If

        cn.Execute(sql)

        sql = "update FornitoriPreparaPagamentiManServer set Sepa = 0"
        ' The parentheses group the two OR conditions, so the idnum filter added after them
        ' restricts both.
        sql = sql & vbCrLf & "Where (( NOT IdValuta = 1001 ) "
        sql = sql & vbCrLf & "OR NOT EXISTS (Select idStato From Stati where Sepa = 1 and IdStato=FornitoriPreparaPagamentiManServer.IdStato))  "
        If IsNt(N_riga) = False Then

            sql = sql & vbCrLf & "AND  idnum = " & N_riga
        End If

        cn.Execute(sql)
        ' The grids are reloaded so the saved line shows up in the lists.
        Ridimensiona()
        RidimensioBanche()
        RidimensionaCsv()
    End Sub

    ''' <summary>
    ''' Clears the supplier, invoice and account fields so the next Salvataggio adds a new line. It
    ''' then recomputes Sepa for the whole table and marks every non-SEPA row as foreign.
    ''' </summary>
    Private Sub Azzera()
        RitenutaFiscale.Text = 0
        C_Fornitore = 0
        C_progR = 0
        ' N_riga 0 makes the next Salvataggio look up idnum 0 and insert a new row.
        N_riga = 0
        NumeroFattura.Text = ""
        DataFattura.Text = ""
        Description.Text = "SaldoF. "
        C_Valuta = 0
        NomeSocietà.Text = ""
        Indirizzo.Text = ""
        DataCombo1.Text = ""
        statooprovincia.Text = ""
        Cap.Text = ""
        C_Stato = 0
        C_Abi = ""
        C_Cab = ""
        C_Ccorrente = ""
        C_Cin = ""
        IBAN.Text = ""
        SWIFT.Text = ""
        Banca.Text = ""
        Sportello.Text = ""
        Intestatario.Text = ""
        Codice_fiscale.Text = ""
        p_iva.Text = ""
        C_sedeCom = 0
        C_ContoRF = 0
        C_Conto = 0
        C_contoF = 0
        DcProgetto.Text = ""
        DCBItem.Text = ""
        DcBitemRF.Text = ""

        DataCombo1.Text = ""
        DataCombo2.Text = ""
        DataTipoAnagr.Text = ""
        ComboSede.Text = ""
        DcValute.Text = ""
        ' The contact-type selector is enabled again after being reset.
        DataTipoAnagr.Enabled = True
        DataTipoAnagr.BackColor = ColorTranslator.FromOle(&HFFFFC0)
        sql = " UPDATE FornitoriPreparaPagamentiManServer SET "
        sql = sql & vbCrLf & " Sepa= 1"
        sql = sql & vbCrLf & " Where idvaluta= 1001"
        sql = sql & vbCrLf & " AND EXISTS (Select IdStato from Stati where IdStato = FornitoriPreparaPagamentiManServer.idStato and Sepa=1)"
        cn.Execute(sql)
        sql = " UPDATE FornitoriPreparaPagamentiManServer SET "
        sql = sql & vbCrLf & " Sepa= 0"
        ' This statement has no grouping or extra filter, so it resets Sepa to 0 on every row
        ' outside the SEPA rule.
        sql = sql & vbCrLf & " Where NOT idvaluta= 1001"
        sql = sql & vbCrLf & " OR NOT EXISTS (Select IdStato from Stati where IdStato = FornitoriPreparaPagamentiManServer.idStato and Sepa=1)"
        cn.Execute(sql)
        sql = " UPDATE FornitoriPreparaPagamentiManServer SET "
        sql = sql & vbCrLf & " Estero= 1  "
        ' Runs after the Sepa updates, so it uses the flags they have just set.
        sql = sql & vbCrLf & " Where Sepa=0"
        cn.Execute(sql)


    End Sub

    ''' <summary>
    ''' Clears the selected bank and the payer fields that Salvataggio copies. C_BancaFiltra returns
    ''' to 0, which changes the per-bank total in CalcolaTotali.
    ''' </summary>
    Private Sub AzzeraBanca()
        C_banca = 0
        C_BancaFiltra = 0
        DCBanca.Text = ""
        MIOCcorrente = ""
        MIOAbi = ""
        MioCab = ""
        MIOCin = ""
        NomeB.Text = ""
        IbanSwift.Text = ""

        CCorr.Text = ""
        Valuta.Text = ""
    End Sub
    ''' <summary>
    ''' Fills two totals: all manual lines, and all lines whose IdBanca equals C_BancaFiltra.
    ''' </summary>
    Private Sub CalcolaTotali()
        ' When there are no matching rows, SUM returns NULL and converting it to Decimal fails.
        ' Resume Next skips that step, so the box keeps 0.00.
        On Error Resume Next
        ImportoEmissione.Text = FormatNumber(0, 2)
        ImportoEmissioneBanca.Text = FormatNumber(0, 2)
        sql = " SELECT"
        sql = sql & vbCrLf & "  Sum(ImportoPagamento) As Importo  "
        sql = sql & vbCrLf & " FROM"
        sql = sql & vbCrLf & " FornitoriPreparaPagamentiManServer"
        sql = sql & vbCrLf & " WHERE Manuale = 1"

        With rrcd0
            OpenRSet(rrcd0, sql, cn, True)
            If .EOF = False Then
                Dim Xi As Decimal = .Fields(0).Value
                ImportoEmissione.Text = FormatNumber(Xi, 2)
            End If
            .Close()


            sql = " SELECT"
            sql = sql & vbCrLf & "  Sum(ImportoPagamento) As Importo  "
            sql = sql & vbCrLf & " FROM"
            sql = sql & vbCrLf & " FornitoriPreparaPagamentiManServer"

            ' This total filters only by bank, not by Manuale.
            sql = sql & vbCrLf & " where  IdBanca=" & C_BancaFiltra


            OpenRSet(rrcd0, sql, cn, True)
            If .EOF = False Then
                Dim Xi As Decimal = .Fields(0).Value
                ImportoEmissioneBanca.Text = FormatNumber(Xi, 2)
            End If
            .Close()
        End With

    End Sub
    ''' <summary>
    ''' Loads DataGrid2 with manual lines summed per bank, distinta, date, flags and currency. Grid
    ''' columns are then set by position, so their order must match the SELECT list.
    ''' </summary>
    Private Sub RidimensioBanche()
        On Error GoTo errSub

        sql = " SELECT"
        sql = sql & vbCrLf & " FEPT.CodiceSia  "
        sql = sql & vbCrLf & " ,BS.nomeconto"
        sql = sql & vbCrLf & " , FEPT.MioAbi  "
        sql = sql & vbCrLf & " , FEPT.MioCab  "
        sql = sql & vbCrLf & " , FEPT.MioCCorrente  "
        sql = sql & vbCrLf & " , FEPT.MioIBAN"
        sql = sql & vbCrLf & " , V.Descrizione"

        sql = sql & vbCrLf & " , Sum(FEPT.ImportoPagamento) As Importo  "
        sql = sql & vbCrLf & " , Sum(FEPT.ImportoRitenuta) as Ritenuta  "
        sql = sql & vbCrLf & " , Sum(FEPT.ImportoPagamentoVal) ImportoVal  "
        sql = sql & vbCrLf & " , Sum(FEPT.ImportoRitenutaVal) AS RitenutaVal  "
        sql = sql & vbCrLf & " , FEPT.NumeroDistinta  "
        sql = sql & vbCrLf & " , FEPT.DataPresentazione  "
        sql = sql & vbCrLf & " , FEPT.Estero  "
        sql = sql & vbCrLf & " , FEPT.Manuale  "
        sql = sql & vbCrLf & " , FEPT.Sepa  "
        sql = sql & vbCrLf & " , FEPT.IDBanca  "
        sql = sql & vbCrLf & " , FEPT.IdValuta"
        sql = sql & vbCrLf & " FROM"
        sql = sql & vbCrLf & " FornitoriPreparaPagamentiManServer FEPT"
        ' The LEFT JOIN keeps lines with no matching currency, while the INNER JOIN drops lines
        ' whose IDBanca has no row in BancheSedi.
        sql = sql & vbCrLf & " Left Join Valute V on V.ID = FEPT.IdValuta"
        sql = sql & vbCrLf & " INNER JOIN BancheSedi BS ON FEPT.IDBanca = BS.IDConto"

        sql = sql & vbCrLf & " WHERE FEPT.Manuale  = 1 "

        sql = sql & vbCrLf & "GROUP BY "
        sql = sql & vbCrLf & " FEPT.CodiceSia  "
        sql = sql & vbCrLf & " ,BS.nomeconto"
        sql = sql & vbCrLf & " , FEPT.MioAbi  "
        sql = sql & vbCrLf & " , FEPT.MioCab  "
        sql = sql & vbCrLf & " , FEPT.MioCCorrente  "
        sql = sql & vbCrLf & " , FEPT.MioIBAN"
        sql = sql & vbCrLf & " , V.Descrizione"
        sql = sql & vbCrLf & " , FEPT.NumeroDistinta  "
        sql = sql & vbCrLf & " , FEPT.DataPresentazione  "
        sql = sql & vbCrLf & " , FEPT.Estero  "
        sql = sql & vbCrLf & " , FEPT.Manuale  "
        sql = sql & vbCrLf & " , FEPT.Sepa  "
        sql = sql & vbCrLf & " , FEPT.IDBanca  "
        sql = sql & vbCrLf & " , FEPT.IdValuta"

        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " FEPT.CodiceSia  "
        sql = sql & vbCrLf & " ,BS.nomeconto"
        sql = sql & vbCrLf & " , FEPT.NumeroDistinta  "
        sql = sql & vbCrLf & " , V.Descrizione"


        Apri_Cs()
        Elenco = New DataTable
        Command02 = cs.CreateCommand
        Command02.CommandText = sql
        ' Keeps the query text in StringaExportDataGrid2.
        StringaExportDataGrid2 = Command02.CommandText
        Elenco.Clear()
        Elenco.Load(Command02.ExecuteReader())

        Command02.Dispose()

        DataGrid2.InitializeLifetimeService()
        Dim ds As New BindingSource(Elenco, Nothing)
        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = ds

        If Not DataGrid2.DataSource Is Nothing Then
            For Each columnt As DataGridViewColumn In DataGrid2.Columns
                ' Each header cell is replaced with an auto-filter header cell that wraps the
                ' original one.
                columnt.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(columnt.HeaderCell)
                columnt.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)

            Next
        End If
        DataGrid2.RowTemplate.ReadOnly = False
        DataGrid2.RowTemplate.Height = 19
        Cs_close(cs, Command02)
        DataGrid2.ReadOnly = False

        For i = 0 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).ReadOnly = False
        Next i

        FormattaDataGrid2()

        ' Positions follow the SELECT list: 0 CodiceSia, 1 nomeconto, 5 MioIBAN, 7 to 10 the four
        ' sums, 11 NumeroDistinta and 15 Sepa.
        DataGrid2.Columns(0).Width = 50
        DataGrid2.Columns(1).Width = 250
        DataGrid2.Columns(2).Width = 50
        DataGrid2.Columns(3).Width = 40
        DataGrid2.Columns(4).Width = 90
        DataGrid2.Columns(5).Width = 220

        DataGrid2.Columns(6).Width = 40
        DataGrid2.Columns(7).Width = 90
        DataGrid2.Columns(8).Width = 90
        DataGrid2.Columns(9).Visible = False
        DataGrid2.Columns(10).Visible = False


        DataGrid2.Columns(11).Width = 70
        DataGrid2.Columns(12).Width = 70
        DataGrid2.Columns(13).Width = 50
        DataGrid2.Columns(14).Width = 50
        DataGrid2.Columns(15).Width = 50

        ' Positions 16 and up are IDBanca and IdValuta, which are kept in the data but hidden.
        For i = 16 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).Visible = False
        Next
        ' The four sum columns are right-aligned with two decimals. Positions 9 and 10 stay hidden
        ' even though their width is set.
        For i = 7 To 10

            DataGrid2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid2.Columns(i).Width = 90
            DataGrid2.Columns(i).DefaultCellStyle.Format = "#,##0.00"

        Next i
        Exit Sub
errSub:
        MsgBox(Err.Description)
        ' After the message, execution carries on with the next statement, so a failed step does
        ' not stop the rest of the grid setup.
        Resume Next

    End Sub

End Class
#Enable Warning IDE1006 ' Naming Styles
