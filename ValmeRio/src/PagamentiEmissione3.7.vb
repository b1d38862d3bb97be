' Manual supplier payments are keyed into this form and then issued as payment batches (distinte).
' SalvataggioDistinta runs three statements in a fixed order on the shared connection cn, all
' built in the shared sql string. It copies the chosen batch from the staging table
' FornitoriPreparaPagamentiManServer into FornitoriEmettiPagamenti, deletes the same rows from
' staging, then gives the manual rows still in staging a fresh batch number. The key handlers pass
' focus along the entry fields in a set order: Description, NumeroFattura, DataFattura, DcValute,
' Importo or ImportoVal, DcBitemRF. The chosen currency travels between handlers in C_Valuta, and
' Button2_Click moves staged rows from bank C_banca to C_BancaFiltra.
Imports System.Runtime.InteropServices
Imports ADODB 'importa la libreria ADODB (tasto dx del mouse su References, Add Reference, scheda COM
'ed cliccare su microsoft activex data objects x.x library
Partial Friend Class PagamentiEmissione3
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' NrDistinta and DataDistinta, with the bank in C_BancaFiltra, pick out the batch. The same
    ''' filters pick the rows for both the INSERT and the DELETE, so exactly the copied rows leave
    ''' staging. If one filter list is changed and the other is not, rows are either lost or left to
    ''' be issued twice. The three check boxes, CheckEstero, CheckEuro and CheckSepa, are read at
    ''' call time and shape both the filters and the copied values.
    ''' </summary>
    Private Sub SalvataggioDistinta(ByVal NrDistinta As Integer, ByVal DataDistinta As Date)


        On Error GoTo errori
        'copio da FornitoriPreparaPagamentiManServer a FornitoriEmettiPagamenti
        sql = "INSERT INTO FornitoriEmettiPagamenti (  "
        sql = sql & vbCrLf & " IdScadenziario   "
        sql = sql & vbCrLf & "  , Iddebito   "
        sql = sql & vbCrLf & "  , idTransazione   "
        sql = sql & vbCrLf & "  , IdFornitore   "
        sql = sql & vbCrLf & "  , idprogettoRendiconto   "
        sql = sql & vbCrLf & "  , IdSedeCompetenza   "
        sql = sql & vbCrLf & "  , NumeroFattura   "
        sql = sql & vbCrLf & "  , DataFattura"
        sql = sql & vbCrLf & "  , DataEmissione"
        sql = sql & vbCrLf & "  , DataPresentazione"
        sql = sql & vbCrLf & "  , DataScadenza"
        sql = sql & vbCrLf & "  , ImportoPagamento"
        sql = sql & vbCrLf & "  , ImportoRitenuta"
        sql = sql & vbCrLf & "  , ImportoPagamentoVal"
        sql = sql & vbCrLf & "  , ImportoRitenutaVal"
        sql = sql & vbCrLf & "  , IDValuta   "
        sql = sql & vbCrLf & "  , IDValutaOr   "
        sql = sql & vbCrLf & "  , PagInEuro   "
        sql = sql & vbCrLf & "  , TassoC   "
        sql = sql & vbCrLf & "  , IDBanca   "
        sql = sql & vbCrLf & "  , Pagato"
        sql = sql & vbCrLf & "  , Presentata"
        sql = sql & vbCrLf & "  , NumeroPagamento   "
        sql = sql & vbCrLf & "  , NumeroDistinta   "
        sql = sql & vbCrLf & "  , Abi   "
        sql = sql & vbCrLf & "  , Cab   "
        sql = sql & vbCrLf & "  , CCorrente   "
        sql = sql & vbCrLf & "  , Cin   "
        sql = sql & vbCrLf & "  , Iban   "
        sql = sql & vbCrLf & "  , SWIFT   "
        sql = sql & vbCrLf & "  , Banca   "
        sql = sql & vbCrLf & "  , Sportello   "
        sql = sql & vbCrLf & "  , Intestatario"
        sql = sql & vbCrLf & "  , Emetti "
        sql = sql & vbCrLf & "  , Note "
        sql = sql & vbCrLf & "  , Estero "
        sql = sql & vbCrLf & "  , Manuale "
        sql = sql & vbCrLf & "  , NomeSocietà "
        sql = sql & vbCrLf & "  , Indirizzo "
        sql = sql & vbCrLf & "  , Città "
        sql = sql & vbCrLf & "  , StatoOProvincia "
        sql = sql & vbCrLf & "  , CAP "
        sql = sql & vbCrLf & "  , IdStato "
        sql = sql & vbCrLf & "  , Codicefiscale "
        sql = sql & vbCrLf & "  , PartitaIva "
        sql = sql & vbCrLf & "  , MioIBAN "
        sql = sql & vbCrLf & "  , MioAbi "
        sql = sql & vbCrLf & "  , MioCab "
        sql = sql & vbCrLf & "  , MioCin "
        sql = sql & vbCrLf & "  , MioCCorrente "
        sql = sql & vbCrLf & "  , MIOSwift "
        sql = sql & vbCrLf & "  , CodiceSia "
        sql = sql & vbCrLf & "  , ContoAnticipi "
        sql = sql & vbCrLf & "  , IdContoD   "
        sql = sql & vbCrLf & "  , IdContoF   "
        sql = sql & vbCrLf & "  , IdContoRF   "
        sql = sql & vbCrLf & "  , BancaCVS  "
        sql = sql & vbCrLf & "  , CausCVS  "
        sql = sql & vbCrLf & "  , DataDocCVS  "
        sql = sql & vbCrLf & "  , DataDogana  "
        sql = sql & vbCrLf & "  , ImpScaricoCVS  "
        sql = sql & vbCrLf & "  , IndDechiarazione  "
        sql = sql & vbCrLf & "  , PaeseBen  "
        sql = sql & vbCrLf & "  , SpeseCif  "
        sql = sql & vbCrLf & "  , TariffaDog  "
        sql = sql & vbCrLf & "  , TipoDocS  "
        sql = sql & vbCrLf & "  , TipoResa  "
        sql = sql & vbCrLf & "  , NumCVS  "
        sql = sql & vbCrLf & "  , Sepa  "
        sql = sql & vbCrLf & "  , Description  "
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " SELECT"
        sql = sql & vbCrLf & " IdScadenziario   "
        sql = sql & vbCrLf & "  , Iddebito   "
        sql = sql & vbCrLf & "  , idTransazione   "
        sql = sql & vbCrLf & "  , IdFornitore   "
        sql = sql & vbCrLf & "  , idprogettoRendiconto   "
        sql = sql & vbCrLf & "  , IdSedeCompetenza   "
        sql = sql & vbCrLf & "  , NumeroFattura   "
        sql = sql & vbCrLf & "  , DataFattura"
        sql = sql & vbCrLf & "  , DataEmissione"
        sql = sql & vbCrLf & "  , DataPresentazione"
        sql = sql & vbCrLf & "  , DataScadenza"
        sql = sql & vbCrLf & "  , ImportoPagamento"
        sql = sql & vbCrLf & "  , ImportoRitenuta"
        ' The batch counts as non-foreign when CheckEstero is unchecked or CheckEuro is checked.
        ' In that case the currency amount columns get the plain amounts. For example, with
        ' CheckEstero unchecked, ImportoPagamentoVal receives the row's ImportoPagamento. In the
        ' other case, a foreign non-euro batch, the row's own Val amounts are copied.
        If CheckEstero.CheckState <> CheckState.Checked Or CheckEuro.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & "  , ImportoPagamento"
            sql = sql & vbCrLf & "  , ImportoRitenuta"
        Else
            sql = sql & vbCrLf & "  , ImportoPagamentoVal"
            sql = sql & vbCrLf & "  , ImportoRitenutaVal"
        End If
        ' Under that same test, IDValuta and IDValutaOr are both written as the literal 1001
        ' instead of being copied from the row.
        If CheckEstero.CheckState <> CheckState.Checked Or CheckEuro.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & "  , 1001"
            sql = sql & vbCrLf & "  , 1001"
        Else
            sql = sql & vbCrLf & "  , IDValuta   "
            sql = sql & vbCrLf & "  , IDValutaOr   "
        End If
        ' Under that test, PagInEuro and TassoC are both set to 1. Otherwise PagInEuro is 0 and
        ' the row's own TassoC is kept. The three If blocks must keep the same condition, or one
        ' issued row would mix plain amounts with foreign currency ids.
        If CheckEstero.CheckState <> CheckState.Checked Or CheckEuro.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & "  , 1"
            sql = sql & vbCrLf & "  , 1"
        Else
            sql = sql & vbCrLf & "  , 0   "

            sql = sql & vbCrLf & "  , TassoC   "
        End If

        sql = sql & vbCrLf & "  , IDBanca   "
        sql = sql & vbCrLf & "  , Pagato"
        sql = sql & vbCrLf & "  , Presentata"
        sql = sql & vbCrLf & "  , NumeroPagamento   "
        sql = sql & vbCrLf & "  , NumeroDistinta   "
        sql = sql & vbCrLf & "  , Abi   "
        sql = sql & vbCrLf & "  , Cab   "
        sql = sql & vbCrLf & "  , CCorrente   "
        sql = sql & vbCrLf & "  , Cin   "
        sql = sql & vbCrLf & "  , Iban   "
        sql = sql & vbCrLf & "  , SWIFT   "
        sql = sql & vbCrLf & "  , Banca   "
        sql = sql & vbCrLf & "  , Sportello   "
        sql = sql & vbCrLf & "  , Intestatario"
        sql = sql & vbCrLf & "  , Emetti "
        sql = sql & vbCrLf & "  , Note "
        sql = sql & vbCrLf & "  , Estero "
        sql = sql & vbCrLf & "  , Manuale "
        sql = sql & vbCrLf & "  , NomeSocietà "
        sql = sql & vbCrLf & "  , Indirizzo "
        sql = sql & vbCrLf & "  , Città "
        sql = sql & vbCrLf & "  , StatoOProvincia "
        sql = sql & vbCrLf & "  , CAP "
        sql = sql & vbCrLf & "  , IdStato "
        sql = sql & vbCrLf & "  , Codicefiscale "
        sql = sql & vbCrLf & "  , PartitaIva "
        sql = sql & vbCrLf & "  , MioIBAN "
        sql = sql & vbCrLf & "  , MioAbi "
        sql = sql & vbCrLf & "  , MioCab "
        sql = sql & vbCrLf & "  , MioCin "
        sql = sql & vbCrLf & "  , MioCCorrente "
        sql = sql & vbCrLf & "  , MIOSwift "
        sql = sql & vbCrLf & "  , CodiceSia "
        sql = sql & vbCrLf & "  , ContoAnticipi "
        sql = sql & vbCrLf & "  , IdContoD   "
        sql = sql & vbCrLf & "  , IdContoF   "
        sql = sql & vbCrLf & "  , IdContoRF   "
        sql = sql & vbCrLf & "  , BancaCVS  "
        sql = sql & vbCrLf & "  , CausCVS  "
        sql = sql & vbCrLf & "  , DataDocCVS  "
        sql = sql & vbCrLf & "  , DataDogana  "
        sql = sql & vbCrLf & "  , ImpScaricoCVS  "
        sql = sql & vbCrLf & "  , IndDechiarazione  "
        sql = sql & vbCrLf & "  , PaeseBen  "
        sql = sql & vbCrLf & "  , SpeseCif  "
        sql = sql & vbCrLf & "  , TariffaDog  "
        sql = sql & vbCrLf & "  , TipoDocS  "
        sql = sql & vbCrLf & "  , TipoResa  "
        sql = sql & vbCrLf & "  , NumCVS  "
        sql = sql & vbCrLf & "  , Sepa  "
        sql = sql & vbCrLf & "  , Description  "

        ' Only rows flagged with both Emetti = 1 and Manuale = 1 are copied. The numeric values
        ' are concatenated straight into the text, while the date is turned into a literal by
        ' StringaData.
        sql = sql & vbCrLf & " FROM FornitoriPreparaPagamentiManServer"
        sql = sql & vbCrLf & " Where Emetti = 1"
        sql = sql & vbCrLf & " AND Manuale = 1"
        sql = sql & vbCrLf & " And NumeroDistinta = " & NrDistinta
        sql = sql & vbCrLf & " And idBanca=" & C_BancaFiltra
        sql = sql & vbCrLf & " And DataPresentazione = " & StringaData(DataDistinta)
        ' With CheckSepa checked, only Sepa rows with currency id 1001 are issued. If CheckEuro is
        ' also checked, the idvaluta condition simply appears twice.
        If CheckSepa.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " And Sepa = 1"
            sql = sql & vbCrLf & " and idvaluta = 1001"
        End If

        ' CheckEstero limits the copy to rows with Estero = 1, so a foreign batch never takes
        ' domestic rows with it.
        If CheckEstero.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " and Estero = 1"
        End If
        If CheckEuro.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " and idvaluta = 1001"
        Else
        End If


        cn.Execute(sql)


        'cancello  la distinta appena emessa dalla tabella FornitoriPreparaPagamentiManServer
        sql = "DELETE   FROM FornitoriPreparaPagamentiManServer"
        sql = sql & vbCrLf & " Where Emetti = 1"
        sql = sql & vbCrLf & " AND Manuale = 1"
        If CheckSepa.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " And Sepa = 1"
            sql = sql & vbCrLf & " and idvaluta = 1001"
        End If
        If CheckEstero.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " and Estero = 1"
        End If
        If CheckEuro.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " and idvaluta = 1001"
        End If
        sql = sql & vbCrLf & " And NumeroDistinta = " & NrDistinta
        sql = sql & vbCrLf & " And idBanca=" & C_BancaFiltra
        sql = sql & vbCrLf & " And DataPresentazione = " & StringaData(DataDistinta)
        cn.Execute(sql)

        ' The new number from F_NumeroDistintaPagamento is kept in C_numerodistinta. The UPDATE
        ' below writes it to every row with Manuale = 1 still in staging, whatever its bank, date
        ' or Emetti flag.
        C_numerodistinta = F_NumeroDistintaPagamento()


        sql = "UPDATE FornitoriPreparaPagamentiManServer"
        sql = sql & vbCrLf & " SET NumeroDistinta=" & C_numerodistinta
        sql = sql & vbCrLf & " WHERE Manuale = 1"
        cn.Execute(sql)

        Exit Sub

' After an error the remaining statements are skipped, so a failed INSERT does not let the DELETE
' and the renumbering run. The failing statement is kept by SalvaInTxtComando.
errori:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Exit Sub

    End Sub

    ''' <summary>
    ''' If no account (C_Conto) has been chosen yet, focus is sent back to DCBItem, so a description
    ''' cannot be typed first. Otherwise the whole text is selected, so typing replaces it.
    ''' </summary>
    Private Sub Description_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Description.Enter
        If IsNothing.IsNt(C_Conto) Then
            DCBItem.Focus()
        Else
            With Description
                .Select(0, Len(Description.Text))
            End With
        End If
    End Sub

    ''' <summary>
    ''' Asc gives 13 for Enter and 9 for Tab, the same values as Keys.Enter and Keys.Tab. Setting
    ''' Handled keeps the key out of the text box. An empty description leaves focus where it is,
    ''' and NumeroFattura is only enabled once text is present.
    ''' </summary>
    Private Sub Description_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Description.KeyPress
        If Asc(e.KeyChar) = System.Windows.Forms.Keys.Enter Or Asc(e.KeyChar) = System.Windows.Forms.Keys.Tab Then
            e.Handled = True
            If IsNothing.IsNt(Description.Text) Then Exit Sub

            NumeroFattura.Enabled = True
            NumeroFattura.Focus()

        End If

    End Sub

    ''' <summary>
    ''' The selected currency id is stored in C_Valuta, which the amount handlers read later. Id
    ''' 1001 sends focus to Importo, and any other id to ImportoVal, so the amount in the currency
    ''' is typed first.
    ''' </summary>
    Private Sub DcValute_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcValute.SelectionChangeCommitted
        If DcValute.SelectedValue Is Nothing Then Exit Sub
        On Error GoTo Saven
Saven:
        C_Valuta = DcValute.SelectedValue
        DcValute.Text = DcValute.GetItemText(DcValute.SelectedItem)
        If IsNothing.IsNt(C_Valuta) Then Exit Sub
        If C_Valuta = 1001 Then
            Importo.Enabled = True
            Importo.Focus()
        Else
            ImportoVal.Focus()
        End If

    End Sub

    ''' <summary>
    ''' In Sepa mode (P_Sepa) the currency is forced to 1001, its description is loaded through
    ''' CaricaValore, and focus jumps to Importo. The user therefore cannot pick another currency
    ''' for a Sepa payment.
    ''' </summary>
    Private Sub DcValute_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcValute.Enter
        If P_Sepa = True Then
            C_Valuta = 1001
            DcValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
            Importo.Enabled = True
            Importo.Focus()
        Else
            With DcValute
                .Select(0, Len(DcValute.Text))
            End With
            Cursor = System.Windows.Forms.Cursors.Default
        End If


    End Sub

    ''' <summary>
    ''' Selecting the whole text on entry lets typing replace the current bank text. The other Enter
    ''' handlers in this form do the same.
    ''' </summary>
    Private Sub DCBanca_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCBanca.Enter
        With DCBanca
            .Select(0, Len(DCBanca.Text))
        End With
    End Sub

    ''' <summary>
    ''' This handler routes focus the same way as DcValute_SelectionChangeCommitted, but it uses the
    ''' C_Valuta already stored. While no currency has been committed, Enter or Tab does nothing.
    ''' </summary>
    Private Sub DcValute_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcValute.KeyPress
        If Asc(e.KeyChar) = System.Windows.Forms.Keys.Enter Or Asc(e.KeyChar) = System.Windows.Forms.Keys.Tab Then
            e.Handled = True
            If IsNothing.IsNt(C_Valuta) Then Exit Sub
            If C_Valuta = 1001 Then
                Importo.Enabled = True
                Importo.Focus()
            Else
                ImportoVal.Focus()
            End If
        End If
    End Sub

    Private Sub NumeroFattura_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NumeroFattura.Enter
        With NumeroFattura
            .Select(0, Len(NumeroFattura.Text))
        End With
    End Sub

    ''' <summary>
    ''' The invoice number is not checked here. An empty value still moves focus on to DataFattura.
    ''' </summary>
    Private Sub NumeroFattura_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NumeroFattura.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = System.Windows.Forms.Keys.Enter Or KeyAscii = System.Windows.Forms.Keys.Tab Then
            eventArgs.Handled = True
            DataFattura.Focus()


        End If
    End Sub


    Private Sub DataFattura_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataFattura.Enter
        On Error Resume Next
        With DataFattura
            .Select(0, Len(DataFattura.Text))
        End With
    End Sub


    ''' <summary>
    ''' The move needs two non-zero, different bank ids: C_banca as source and C_BancaFiltra as
    ''' target. Because of On Error Resume Next, a failing statement is skipped and the handler
    ''' carries on with the next one.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        On Error Resume Next


        If C_banca = 0 Then Exit Sub
        If C_BancaFiltra = 0 Then Exit Sub
        If IsDBNull(C_banca) Then Exit Sub
        If C_banca = C_BancaFiltra Then Exit Sub
        Dim NomeContoDa, NomeContoA As String


        NomeContoDa = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_banca)
        NomeContoA = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_BancaFiltra)
        Dim risposta As Short


        risposta = MsgBox("Sposto " & NomeContoDa & " in " & NomeContoA & " ?", MsgBoxStyle.YesNo)
        If risposta = MsgBoxResult.No Then Exit Sub


        ' Every staged row of the source bank is moved, not only the manual or flagged ones.
        sql = "UPDATE  FornitoriPreparaPagamentiManServer SET idBanca=" & C_BancaFiltra
        sql = sql & vbCrLf & " where  IdBanca=" & C_banca
        cn.Execute(sql)

        Dim Iban As String

        ' The target bank's IBAN is read from BancheSedi, and only the first returned row is used.
        sql = " SELECT  "
        sql = sql & vbCrLf & " FEP.IDBanca"
        sql = sql & vbCrLf & " , FEP.nomeconto AS NomeConto"
        sql = sql & vbCrLf & " , FEP.ABI"
        sql = sql & vbCrLf & " , FEP.CAB"
        sql = sql & vbCrLf & " , FEP.ccorrente"
        sql = sql & vbCrLf & " , FEP.cin"
        sql = sql & vbCrLf & " , FEP.IBAN"
        sql = sql & vbCrLf & " , FEP.Swift"
        sql = sql & vbCrLf & " , FEP.IDValuta"
        sql = sql & vbCrLf & " , Fep.IDSede"
        sql = sql & vbCrLf & " FROM  "
        sql = sql & vbCrLf & " BancheSedi FEP "
        sql = sql & vbCrLf & " Where  "
        sql = sql & vbCrLf & " FEP.IdConto = " & C_BancaFiltra

        CheckEstero.CheckState = System.Windows.Forms.CheckState.Unchecked


        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


        ' When no row comes back the IBAN is empty, and the handler exits before the grids and
        ' totals below are refreshed.
        If rrcd0.EOF = False Then Iban = Trim(rrcd0.Fields("Iban").Value) Else Iban = ""
        rrcd0.Close()

        If IsNothing.IsNt(Iban) Then Exit Sub

        ' Before AggiornaDistinte is called, the own-account fields are cleared and then filled
        ' from the P_ values. MIOCin takes P_Cin even when P_Cin is empty.
        If VerificaIban(Iban) = True Then

            MIOCcorrente = ""
            MioCab = ""
            MIOAbi = ""
            MIOCin = ""
            MIOCcorrente = ""
            MIOCin = P_Cin
            If Not IsNothing.IsNt(P_Abi) Then MIOAbi = P_Abi

            If Not IsNothing.IsNt(P_Cab) Then MioCab = P_Cab

            If Not IsNothing.IsNt(P_CCorr) Then MIOCcorrente = P_CCorr

            If Not IsNothing.IsNt(P_Cin) Then MIOCin = P_Cin


            AggiornaDistinte(C_BancaFiltra, Iban, MIOAbi, MioCab, MIOCin, MIOCcorrente)

        End If

        ' These calls redraw the grids and recompute the totals so the form shows the rows under
        ' their new bank.
        Ridimensiona()
        RidimensioBanche()
        RidimensionaCsv()
        CalcolaTotali()

    End Sub


    ''' <summary>
    ''' Formatta_data rewrites DataDa in place and reports success through bb. Invalid non-empty
    ''' text clears the field and keeps focus there. An empty field goes to the Else branch, so the
    ''' user can move on to DcValute with no invoice date.
    ''' </summary>
    Private Sub DataFattura_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataFattura.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim bb As Boolean
        If KeyAscii = System.Windows.Forms.Keys.Enter Or KeyAscii = System.Windows.Forms.Keys.Tab Then


            eventArgs.Handled = True


            Dim DataDa As String
            DataDa = DataFattura.Text
            Formatta_data(DataDa, bb)
            If bb = False And Not IsNothing.IsNt(DataFattura.Text) Then
                DataFattura.Text = ""
                Exit Sub
            Else
                DataFattura.Text = DataDa
                DcValute.Focus()
            End If

        End If
    End Sub


    ''' <summary>
    ''' The selected grid row is loaded back into the entry fields by VisualizzaDGridRow. N_riga is
    ''' reset to 0 before focus goes to DcProgetto.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click


        If IsDBNull(PosDgv2) Then Exit Sub
        VisualizzaDGridRow()
        N_riga = 0
        DcProgetto.Focus()
    End Sub

    Private Sub Importo_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Importo.Enter
        With Importo
            .Select(0, Len(Importo.Text))
        End With
    End Sub

    ''' <summary>
    ''' Non-numeric text is ignored, and focus stays in the box. A numeric value passes through
    ''' ControllaVirgola and is shown with two decimals. TriState.False drops the leading zero, so
    ''' 0.5 is shown as .50 with the locale's separator. For currency 1001 the same value is copied
    ''' to ImportoVal, and focus always ends on DcBitemRF.
    ''' </summary>
    Private Sub Importo_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Importo.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = System.Windows.Forms.Keys.Enter Or KeyAscii = System.Windows.Forms.Keys.Tab Then


            eventArgs.Handled = True


            If IsNumeric(Importo.Text) Then
                ImportoConVirgola = Importo.Text
                ControllaVirgola(ImportoConVirgola)
                Importo.Text = FormatNumber(ImportoConVirgola, 2, TriState.False)


                If C_Valuta = 1001 Then
                    ImportoVal.Text = FormatNumber(ImportoConVirgola, 2, TriState.False)

                    DcBitemRF.Focus()
                End If
                DcBitemRF.Focus()

            End If

        End If
    End Sub

    Private Sub ImportoVal_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImportoVal.Enter
        With ImportoVal
            .Select(0, Len(ImportoVal.Text))
        End With
    End Sub

    ''' <summary>
    ''' For currency 1001, or for the currency in C_ValutaB, the amount is copied into Importo and
    ''' focus skips ahead to DcBitemRF. For any other currency, focus goes to Importo so the
    ''' converted amount can be typed by hand.
    ''' </summary>
    Private Sub ImportoVal_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ImportoVal.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = System.Windows.Forms.Keys.Enter Or KeyAscii = System.Windows.Forms.Keys.Tab Then


            eventArgs.Handled = True


            If IsNumeric(ImportoVal.Text) Then

                ImportoConVirgola = ImportoVal.Text
                ControllaVirgola(ImportoConVirgola)
                ImportoVal.Text = FormatNumber(ImportoConVirgola, 2, TriState.False)

                If C_Valuta = 1001 Then
                    Importo.Text = FormatNumber(ImportoConVirgola, 2, TriState.False)

                    DcBitemRF.Focus()
                Else

                    If C_Valuta = C_ValutaB Then
                        Importo.Text = FormatNumber(ImportoConVirgola, 2, TriState.False)

                        DcBitemRF.Focus()
                    Else
                        Importo.Focus()
                    End If

                End If

            End If

        End If
    End Sub

    Private Sub RitenutaFiscale_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RitenutaFiscale.Enter
        With RitenutaFiscale
            .Select(0, Len(RitenutaFiscale.Text))
        End With
    End Sub

    ''' <summary>
    ''' The withholding amount is checked and formatted the same way as Importo. When the text is
    ''' not numeric, focus does not move on to Command2.
    ''' </summary>
    Private Sub RitenutaFiscale_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles RitenutaFiscale.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = System.Windows.Forms.Keys.Enter Or KeyAscii = System.Windows.Forms.Keys.Tab Then


            eventArgs.Handled = True


            If IsNumeric(RitenutaFiscale.Text) Then
                ImportoConVirgola = RitenutaFiscale.Text
                ControllaVirgola(ImportoConVirgola)
                RitenutaFiscale.Text = FormatNumber(ImportoConVirgola, 2, TriState.False)

                Command2.Focus()
            End If

        End If

    End Sub
    ''' <summary>
    ''' The currency list is chosen by sede. When Id_SedeGlobale is 1, C_sedeCom is used if set and
    ''' otherwise sede 1. Any other sede uses its own id, so Id_SedeGlobale = 3 calls
    ''' StringaCaricaValute(3).
    ''' </summary>
    Private Function StringaDcValute() As String
        If Id_SedeGlobale = 1 Then
            If Not IsNothing.IsNt(C_sedeCom) Then
                StringaDcValute = StringaCaricaValute(C_sedeCom)
            Else
                StringaDcValute = StringaCaricaValute(1)
            End If
        Else
            StringaDcValute = StringaCaricaValute(Id_SedeGlobale)
        End If


    End Function
End Class
