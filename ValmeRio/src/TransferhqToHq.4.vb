' Loads, displays and saves a transfer between headquarters stored in the Transfershq table.
' Visualizza fills the amount boxes, account, site, contact and currency combos from one record,
' and fills Description from the matching partitadoppia row. The received and exchange-rate boxes
' are derived from the gross, net and charge amounts as the user edits them. Salva_Trasf_HqToHq
' writes the boxes back and builds the record id from the site and the autonumber. InvertiSegno is
' called around loading and saving, so the sign shown on screen can differ from the stored one.
Option Strict Off
Option Explicit On
Partial Friend Class TransferhqToHq
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Filled from the record's numerotransazione and set to 0 when that column is empty; Command1
    ''' is enabled only when it and the site are both set.
    ''' </summary>
    Public WithEvents Numerotransazione As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Checked when ControllaCambio returns False after loading; unchecked otherwise.
    ''' </summary>
    Public WithEvents Check3 As System.Windows.Forms.CheckBox
    Public WithEvents Description As System.Windows.Forms.TextBox
    Public WithEvents DataCombo2 As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Shows the account returned by F_ContoTransfersDaLoco, not a value read from the record.
    ''' </summary>
    Public WithEvents DcTransfer As System.Windows.Forms.ComboBox
    Public WithEvents Iddate As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Set to False by Visualizza when an existing record is shown; nothing else in this file reads
    ''' or sets it.
    ''' </summary>
    Dim Inserimento As Boolean

    ''' <summary>
    ''' Receives the Valuta column on load; saving writes C_Valuta_2_C to both Valuta and
    ''' ValutaCaricata instead.
    ''' </summary>
    Dim C_Valuta_1_C As Double
    ''' <summary>
    ''' Origin and destination site ids are only read on load and written back on save, so an edited
    ''' record keeps the stored values.
    ''' </summary>
    Dim C_SedeOrigine As Double
    Dim C_SedeDestino As Double


    ''' <summary>
    ''' Recomputes the derived boxes on entering Received, after first forcing any non-numeric
    ''' amount to "0,00" so the CDbl calls cannot fail.
    ''' </summary>
    Private Sub Received_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles received.Enter

        If Not IsNumeric(grossbirr.Text) Then
            grossbirr.Text = "0,00"
        End If
        If Not IsNumeric(NetTransferred.Text) Then
            NetTransferred.Text = "0,00"
        End If
        If Not IsNumeric(Bankcharges.Text) Then
            Bankcharges.Text = "0,00"
        End If
        ' Received = gross minus charges, e.g. gross 1000 and charges 15 give 985,00.
        received.Text = FormatNumber(CDbl(grossbirr.Text) - CDbl(Bankcharges.Text), 2)
        ' Rate = gross / net to six places, e.g. 1000 / 50 gives 20,000000; when IsNt holds for
        ' the net box the rate falls back to 1.
        If Not IsNt(NetTransferred.Text) Then
            ExchangeRate.Text = FormatNumber(CDbl(grossbirr.Text) / CDbl(NetTransferred.Text), 6)
        Else
            ExchangeRate.Text = FormatNumber(1, 6)
        End If

    End Sub


    Private Sub Received_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles received.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Only Enter (13) and Tab (9) are acted on, and they are consumed so the key itself is not
        ' typed into the box.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If IsNumeric(received.Text) Then
                ' A zero amount keeps focus in Received, so the user cannot move on without a
                ' non-zero value.
                If CDbl(received.Text) = 0 Then
                    received.Focus()
                Else
                    Dim Valore As String = received.Text
                    ControllaVirgola(Valore)
                    received.Text = FormatNumber(Valore, 2)
                    Description.Focus()
                End If
            Else
                ' Non-numeric text is selected in full so the next keystroke replaces it.
                With received
                    .Select(0, Len(.Text))
                End With
                received.Focus()
            End If
        End If
    End Sub

    Private Sub Received_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles received.Leave
        ' On leaving, an empty box becomes 0,00 rather than staying blank.
        If Not IsNt(received.Text) Then
            received.Text = FormatNumber(received.Text, 2)
        Else
            received.Text = FormatNumber(0, 2)
        End If

    End Sub

    ''' <summary>
    ''' Does nothing when Id_Transferhq is empty. Otherwise it reads that one row and fills the
    ''' controls and module-level ids that Salva_Trasf_HqToHq later writes back.
    ''' </summary>
    Private Sub Visualizza()
        If Not IsNt(Id_Transferhq) Then
            Inserimento = False

            Me.Cursor = System.Windows.Forms.Cursors.AppStarting

            Dim rs As New ADODB.Recordset

            rs.Open("Select * from Transfershq where id=" & Id_Transferhq, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            ' No matching row leaves every control as it was and the cursor stays AppStarting.
            If rs.EOF Then
                rs.Close()
            Else

                If Not IsNt(rs.Fields("Iddate").Value) Then
                    Iddate.Text = rs.Fields("Iddate").Value
                    IdDataBilancio.Text = rs.Fields("Iddate").Value


                End If

                If Not IsNt(rs.Fields("NetTransferred").Value) Then
                    NetTransferred.Text = FormatNumber(rs.Fields("NetTransferred").Value, 2)
                End If
                If Not IsNt(rs.Fields("grossbirr").Value) Then
                    grossbirr.Text = FormatNumber(rs.Fields("grossbirr").Value, 2)
                End If
                If Not IsNt(rs.Fields("bankcharges").Value) Then
                    Bankcharges.Text = FormatNumber(rs.Fields("bankcharges").Value, 2)
                End If
                If Not IsNt(rs.Fields("Received").Value) Then
                    received.Text = FormatNumber(rs.Fields("Received").Value, 2)

                End If
                If Not IsNt(rs.Fields("ExchangeRate").Value) Then
                    ExchangeRate.Text = FormatNumber(rs.Fields("ExchangeRate").Value, 6)

                End If


                If Not IsNt(rs.Fields("numerotransazione").Value) Then
                    Numerotransazione.Text = rs.Fields("numerotransazione").Value
                Else
                    ' An empty transaction number is shown as 0.
                    Numerotransazione.Text = 0
                End If
                ' parte2

                If Not IsNt(rs.Fields("IdSedeAmm").Value) Then
                    C_SedeAmm = rs.Fields("IdSedeAmm").Value
                End If
                If Not IsNt(C_SedeAmm) Then
                    ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                End If
                If Not IsNt(rs.Fields("idorigine").Value) Then
                    C_SedeOrigine = rs.Fields("idorigine").Value
                End If
                If Not IsNt(rs.Fields("IdDestinazione").Value) Then
                    C_SedeDestino = rs.Fields("IdDestinazione").Value
                End If

                If Not IsNt(rs.Fields("idprogetto").Value) Then
                    C_progetto_Crendiconto_C = rs.Fields("idprogetto").Value
                    DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Crendiconto_C)
                Else
                    C_progetto_Crendiconto_C = 0
                End If


                ' Reset before reading so a previously shown record's contact is not carried over
                ' when this one has none.
                C_Contatto = 0
                If Not IsNt(rs.Fields("IdProgettoAdmin").Value) Then
                    C_Contatto = rs.Fields("IdProgettoAdmin").Value
                End If
                ' Account lists are loaded before the bank account's name is shown, and again
                ' later after the expense accounts are loaded.
                Carica_Conti_C()
                If Not IsNt(rs.Fields("IDContoBanca").Value) Then
                    C_ContoBanca_C = rs.Fields("IDContoBanca").Value
                    If Not IsNt(C_ContoBanca_C) Then
                        DCBanca1.Text = CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", C_ContoBanca_C)
                    End If
                End If
                If Not IsNt(rs.Fields("IdProgettoAdmin").Value) Then
                    C_Contatto = rs.Fields("IdProgettoAdmin").Value
                End If
                If Not IsNt(C_Contatto) Then
                    DataCombo2.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
                    ' From here on, if this line runs, any runtime error in the method skips to
                    ' the next statement instead of stopping the load.
                    On Error Resume Next
                End If


                If Not IsNt(rs.Fields("IDContoSpese").Value) Then
                    C_ContoSpese_C = rs.Fields("IDContoSpese").Value
                    Carica_Conti_C_spese()
                    If Not IsNt(C_ContoSpese_C) Then
                        DcSpese.Text = CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", C_ContoSpese_C)
                    End If
                End If
                Carica_Conti_C()
                If Not IsNt(rs.Fields("idsede").Value) Then
                    C_SedeC = rs.Fields("idsede").Value
                    If Not IsNt(C_SedeC) Then
                        ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
                    End If
                End If
                If Not IsNt(rs.Fields("Valuta").Value) Then
                    C_Valuta_1_C = rs.Fields("Valuta").Value
                Else
                    C_Valuta_1_C = 0
                End If

                If Not IsNt(rs.Fields("ValutaCaricata").Value) Then
                    C_Valuta_2_C = rs.Fields("ValutaCaricata").Value
                Else
                    C_Valuta_2_C = 0
                End If

                ' The currency list depends on the site just read. It is loaded before the
                ' currency name is set so the text can match an entry.
                CaricaCB(DataCombo3, StringaCaricaValute(C_SedeC), "descrizione", "id")

                ' When the project id equals 10000000#, the currency list is reloaded for
                ' Id_SedeGlobale instead of the record's site.
                If C_progetto_Crendiconto_C = 10000000# Then
                    CaricaCB(DataCombo3, StringaCaricaValute(Id_SedeGlobale), "descrizione", "id")
                End If

                ' Enables resume-next unconditionally, so failures in the lookups and queries
                ' below are silently skipped.
                On Error Resume Next
                DataCombo3.Text = CaricaValore("valute", "descrizione", "id", C_Valuta_2_C)


                ' Overwrites C_SedeC with IdSede1 after the site combo and currency list were
                ' already filled from idsede, so the id saved later is IdSede1's value.
                If Not IsNt(rs.Fields("IdSede1").Value) Then
                    C_SedeC = rs.Fields("IdSede1").Value
                End If
                rs.Close()

                'SELECT PER LA DESCRIZIONE PER TRASFERIMENTI INTERNI
                On Error Resume Next

                ' Looks up the double-entry line for N_transizione at Sede_Passaggio on the
                ' transfer account to take its Description.
                Dim rrcb1 As New ADODB.Recordset

                With rrcb1

                    TblInput = "select * from partitadoppia"

                    TblInput = TblInput & " where "
                    TblInput = TblInput & " numerotransazione = " & N_transizione
                    TblInput = TblInput & " and idsede = " & Sede_Passaggio
                    TblInput = TblInput & " and ( "
                    TblInput = TblInput & " idconto = " & F_ContoTransfersDaLoco()
                    TblInput = TblInput & ") "

                    .Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                    If Not .EOF Then
                        Description.Text = .Fields("Description").Value
                    End If
                    .Close()

                End With

                ' CONTI E SEDI DEL TRANSFERS INTERNI
                DcTransfer.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", F_ContoTransfersDaLoco())

                ' When ControllaCambio is not False and the loaded gross is negative, all four
                ' amounts are flipped so they are shown positive.
                If ControllaCambio() = False Then
                    Check3.CheckState = System.Windows.Forms.CheckState.Checked
                Else
                    Check3.CheckState = System.Windows.Forms.CheckState.Unchecked
                    If CDbl(grossbirr.Text) + 0 < 0 Then
                        InvertiSegno()
                    End If
                End If
                Me.Cursor = System.Windows.Forms.Cursors.Default
                If Not IsNt(C_Contatto) Then
                    DataCombo2.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
                    On Error Resume Next
                End If
                ' The save/action button is enabled only when both a transaction number and a site
                ' are present.
                If Not IsNt(Numerotransazione.Text) And Not IsNt(C_SedeC) Then
                    Command1.Enabled = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Negates each amount box that is not empty and reformats it to two decimals, e.g. 150 becomes
    ''' -150,00. Calling it twice restores the original values.
    ''' </summary>
    Private Sub InvertiSegno()
        If Not IsNt(NetTransferred.Text) Then
            NetTransferred.Text = FormatNumber((CDbl(NetTransferred.Text) + 0) * -1, 2)
        End If
        If Not IsNt(grossbirr.Text) Then
            grossbirr.Text = FormatNumber((CDbl(grossbirr.Text) + 0) * -1, 2)
        End If

        If Not IsNt(Bankcharges.Text) Then
            Bankcharges.Text = FormatNumber((CDbl(Bankcharges.Text) + 0) * -1, 2)
        End If

        If Not IsNt(received.Text) Then
            received.Text = FormatNumber((CDbl(received.Text) + 0) * -1, 2)
        End If

    End Sub


    Private Sub InvertiSegnoSalvataggio()
    End Sub


    ''' <summary>
    ''' Runs entirely under resume-next, so a failed open, field write or update does not raise an
    ''' error to the caller.
    ''' </summary>
    Private Sub Salva_Trasf_HqToHq()

        On Error Resume Next

        Dim rrr As New ADODB.Recordset

        ' With no current id a new row is added and stamped with the global site. Otherwise the
        ' existing row is opened and positioned on it.
        If IsNt(Id_Transferhq) Then
            TblInput = "Select * from Transfershq "
            rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


            'INSERIMENTO
            rrcd1.AddNew()
            rrcd1.Fields("IdSede1").Value = Id_SedeGlobale


        Else
            TblInput = "Select * from Transfershq where id=" & Id_Transferhq
            rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            'modifica
            rrcd1.MoveFirst()
        End If
        With rrcd1

            ' Amounts are sign-flipped before being written and flipped back after the update, so
            ' the stored values carry the opposite sign to what the form shows.
            InvertiSegno()
            .Fields("Iddate").Value = Iddate.Text
            ' grossTransferred takes the net amount and Transfercharges is fixed at 0, so only the
            ' net and birr-side amounts come from user input.
            .Fields("grossTransferred").Value = NetTransferred.Text
            .Fields("Transfercharges").Value = 0
            .Fields("NetTransferred").Value = NetTransferred.Text
            .Fields("grossbirr").Value = grossbirr.Text
            .Fields("bankcharges").Value = Bankcharges.Text
            .Fields("Received").Value = received.Text
            .Fields("ExchangeRate").Value = CDbl(ExchangeRate.Text)

            If Not IsNt(Numerotransazione.Text) Then
                .Fields("numerotransazione").Value = Numerotransazione.Text
            End If

            .Fields("idprogetto").Value = C_progetto_Crendiconto_C

            .Fields("IDContoBanca").Value = C_ContoBanca_C
            .Fields("IDContoSpese").Value = C_ContoSpese_C

            ' Both currency columns receive C_Valuta_2_C, the currency picked from the list loaded
            ' for the site.
            .Fields("Valuta").Value = C_Valuta_2_C
            .Fields("ExchangeRateAltraValuta").Value = 1
            .Fields("AmountInCurrency").Value = 0
            .Fields("TransferChargesAV").Value = 0
            .Fields("ValutaCaricata").Value = C_Valuta_2_C
            .Fields("idsede").Value = C_SedeC
            .Fields("idgruppo1").Value = 0
            .Fields("idgruppo2").Value = 0
            .Fields("idgruppo3").Value = 0
            .Fields("IdSedeAmm").Value = C_SedeAmm
            .Fields("IdProgettoAdmin").Value = C_Contatto
            .Fields("idorigine").Value = C_SedeOrigine
            .Fields("IdDestinazione").Value = C_SedeDestino

        End With
        ' The first update assigns IdAutonumber, which the id below needs.
        rrcd1.Update()

        ' Id = IdSede1 × 10000000 + autonumber, e.g. site 3 and autonumber 42 give 30000042; the
        ' second update persists it.
        rrcd1.Fields("id").Value = (rrcd1.Fields("IdSede1").Value * 10000000#) + rrcd1.Fields("IdAutonumber").Value
        rrcd1.Update()
        ' Restores the on-screen signs flipped before writing.
        InvertiSegno()
        Close_rrcd()


    End Sub

End Class
