' Records and edits one row of the Transfershq table for a donor receipt, sharing its state with
' the rest of the program through module variables such as C_SedeCompetenza, C_SedeAmm, C_Valuta_2
' and Id_Transferhq. The Load handler fills the combo boxes and then picks one of three modes:
' show a project through Visualizza_G when Id_Progetto is set, load an existing row through
' Visualizza when Id_Transferhq is nonzero, or reset the state for a new entry. The grossbirr and
' NetTransferred amount fields are linked through the currency in C_Valuta_2, and Enter or Tab
' moves focus from field to field. SalvataggioIncassoDonor writes the row keyed by its transaction
' number, and closing the form clears the shared ids before calling Back_Form.
Option Strict Off
Option Explicit On

Partial Friend Class TransferhqIncassoDonor
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
#End Region

    Private Sub TransferhqIncassoDonor_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Errors are skipped rather than raised, so a failing lookup or combo fill leaves that
        ' part blank and the form still opens.
        On Error Resume Next

        If UsaSedeAmm() Then
            ComboSedeAmm.Visible = True
            Label24.Visible = True
        Else
            ComboSedeAmm.Visible = False
            Label24.Visible = False
        End If
        ' Both account variables get the same value from F_AvereIntroitiDonor, and the label shows
        ' that account's name looked up in conti.
        C_ContoDebitoAppoggio = F_AvereIntroitiDonor()
        C_ContoDebito = F_AvereIntroitiDonor()
        ContoAvereDonor.Text = CaricaValore("conti", "Nomeconto", "idconto", C_ContoDebito)
        ' The display column joins the company name and the badge with a space, and the query
        ' aliases it so CaricaCB can use it as the display field.
        sql = "SELECT  IdContatto, NomeSocietà  + ' ' + Badge as nomesocietà From contatti "
        sql = sql & vbCrLf & " where idtipoanagrafica = 6 "
        ' Contacts of type 6 are always listed; type 20 is added only when V_vellalor is set.
        If V_vellalor = True Then sql = sql & vbCrLf & " or idtipoanagrafica = 20 "
        sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
        CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")
        On Error Resume Next
        ' Every branch makes DataCombo2 visible and enabled; only Label5 changes. It is shown when
        ' any of the six contact or badge checks on the three accounts is true, and hidden only
        ' when all of them are false. The checks stop at the first true one.
        If F_UsaContatto(F_AvereIntroitiDonor) = True Then
            DataCombo2.Visible = True
            DataCombo2.Enabled = True
            Label5.Visible = True
        Else
            If F_UsaContatto(F_DareIntroitiDonor) = True Then
                DataCombo2.Visible = True
                DataCombo2.Enabled = True
                Label5.Visible = True
            Else
                If F_UsaContatto(Id_ContoIntroiti) = True Then
                    DataCombo2.Visible = True
                    DataCombo2.Enabled = True
                    Label5.Visible = True
                Else
                    If F_UsaBadge(F_AvereIntroitiDonor) = True Then
                        DataCombo2.Visible = True
                        DataCombo2.Enabled = True
                        Label5.Visible = True
                    Else
                        If F_UsaBadge(F_DareIntroitiDonor) = True Then
                            DataCombo2.Visible = True
                            DataCombo2.Enabled = True
                            Label5.Visible = True
                        Else
                            If F_UsaBadge(Id_ContoIntroiti) = True Then
                                DataCombo2.Visible = True
                                DataCombo2.Enabled = True
                                Label5.Visible = True
                            Else
                                DataCombo2.Visible = True
                                DataCombo2.Enabled = True
                                Label5.Visible = False
                            End If
                        End If
                    End If
                End If
            End If
        End If
        ' Clears any contact left over from an earlier use of the form.
        C_Contatto = 0
        Carica_Conti()
        C_ContoInvio = F_ContoInvii()
        ' Only projects whose chiuso flag is 0 or NULL are offered.
        CaricaCB(DcProgetto, "SELECT ID,titolobreve, Description, Type, Number From progetti  where chiuso=0 or chiuso is null  ORDER BY Titolobreve", "TitoloBreve", "id")
        On Error Resume Next
        TblInput = "SELECT Valute.Id, Valute.Descrizione From Valute "
        TblInput = TblInput & " ORDER BY Valute.Descrizione"
        CaricaCB(DataCombo3, TblInput, "descrizione", "id")
        On Error Resume Next
        CaricaCB(ComboSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaCB(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")
        On Error Resume Next

        On Error Resume Next

        ' The placeholder text stays only when no competence sede is set.
        ComboSede.Text = "Seleziona"
        If IsNt(C_SedeCompetenza) = False Then
            ' An empty administrative sede takes the competence sede's value, and its combo shows
            ' the matching city.
            If IsNt(C_SedeAmm) = True And IsNt(C_SedeCompetenza) = False Then
                C_SedeAmm = C_SedeCompetenza
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            End If
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)

        End If
        C_ContoTransfers = F_ContoTransfers
        ' When a project id is set, the project view wins even if Id_Transferhq is also set. With
        ' neither set, the project, sede and bank account are zeroed and the transaction number
        ' shows 0.
        If IsNt(Id_Progetto) = False Then
            C_ProgettoRendiconto = Id_Progetto
            C_Progetto = Id_Progetto
            Visualizza_G()

        Else
            If Id_Transferhq <> 0 Then
                Visualizza()
            Else
                C_SedeCompetenza = 0
                C_ProgettoRendiconto = 0
                C_Progetto = 0

                C_Progetto = 0
                C_contobanca = 0
                Numerotransazione.Text = 0
            End If
        End If
        Frame4.Enabled = False

        C_SedeAmm = 0
        ComboLingua.Visible = False
        ' The language combo is hidden but still gets the client language before the form's text
        ' is translated.
        ComboLingua.Text = Id_LinguaClient
        TraduciFormTransferhqIncassoDonor()
        On Error Resume Next
        N_Badge = ""

        Iddate.Focus()
    End Sub
    ''' <summary>
    ''' Resetting these shared ids means the next opening of the form does not reload this row or
    ''' transaction.
    ''' </summary>
    Private Sub TransferhqIncassoDonor_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        N_transizione = 0
        Sede_Passaggio = 0
        Id_Transferhq = 0

        Back_Form()
    End Sub
    ''' <summary>
    ''' Selecting all the text on entry makes typing replace the old amount.
    ''' </summary>
    Private Sub Grossbirr_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles grossbirr.Enter
        With grossbirr
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Enter (13) or Tab (9) commits the amount. A zero value keeps focus here, and a non-numeric
    ''' value is selected again. A valid value is passed through ControllaVirgola and shown with 2
    ''' decimals; when the currency is 1001 it is also copied to NetTransferred.
    ''' </summary>
    Private Sub Grossbirr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles grossbirr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNumeric(grossbirr.Text) Then
                If grossbirr.Text = 0 Then
                    grossbirr.Focus()
                    Exit Sub
                End If
                Dim i As String = grossbirr.Text
                ControllaVirgola(i)
                grossbirr.Text = FormatNumber(i, 2)
                If C_Valuta_2 = 1001 Then
                    NetTransferred.Text = grossbirr.Text
                End If
                NetTransferred.Focus()
            Else
                With grossbirr
                    .Select(0, Len(.Text))
                End With
                grossbirr.Focus()
            End If
        End If

        ' The key is written back unchanged; a key code of 0 would mark the key as handled so the
        ' control ignores it.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Non-numeric text becomes "0,00" with a comma decimal separator. NetTransferred is changed
    ''' only when it is non-numeric, never reformatted.
    ''' </summary>
    Private Sub Grossbirr_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles grossbirr.Leave
        If IsNumeric(grossbirr.Text) = False Then
            grossbirr.Text = "0,00"
        Else
            grossbirr.Text = FormatNumber(grossbirr.Text, 2)
        End If
        If IsNumeric(NetTransferred.Text) = False Then
            NetTransferred.Text = "0,00"
        End If
    End Sub

    Private Sub Iddate_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Iddate.Enter
        With Iddate
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' On Enter or Tab, an empty date does nothing. Otherwise Formatta_data normalises Val_Data and
    ''' sets valida. A non-empty invalid date keeps focus with the text selected, and a valid one is
    ''' written back in normalised form before focus moves to the project combo.
    ''' </summary>
    Private Sub Iddate_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Iddate.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNt(Iddate.Text) Then Exit Sub
            Val_Data = Iddate.Text
            Formatta_data(Val_Data, valida)
            If valida = False And IsNt(Val_Data) = False Then
                With Iddate
                    .Select(0, Len(.Text))
                End With
                Iddate.Focus()
                Exit Sub
            Else
                If valida = True Then
                    Iddate.Text = Val_Data
                    DcProgetto.Focus()

                End If
            End If
            DcProgetto.Focus()
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' The net amount is recalculated on every entry into the field, so a value typed earlier is
    ''' overwritten. With currency 1001 it equals the gross amount; otherwise it comes from Cambio
    ''' using the currency description, the gross amount and the date.
    ''' </summary>
    Private Sub NetTransferred_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NetTransferred.Enter
        If IsNumeric(grossbirr.Text) = False Then grossbirr.Text = "0,00"
        If IsNt(NetTransferred.Text) Then NetTransferred.Text = "0,00"
        On Error Resume Next
        If C_Valuta_2 = 1001 Then
            NetTransferred.Text = FormatNumber(grossbirr.Text, 2)
        Else
            NetTransferred.Text = FormatNumber(Cambio(DataCombo3.Text, grossbirr.Text, Iddate.Text), 2)
            grossbirr.Text = FormatNumber(grossbirr.Text, 2)

        End If

        With NetTransferred
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' On Enter or Tab, a numeric value is normalised to 2 decimals and focus moves to Description;
    ''' non-numeric text becomes 0 and focus stays. For a currency above 1001 the rate is gross
    ''' divided by net, rounded to 6 decimals: for example 1000,00 / 20,00 gives 50,000000.
    ''' Otherwise grossbirr is reset to "0,00" and the rate to 1.
    ''' </summary>
    Private Sub NetTransferred_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NetTransferred.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNumeric(NetTransferred.Text) Then
                Dim i As String = NetTransferred.Text
                ControllaVirgola(i)
                NetTransferred.Text = FormatNumber(i, 2)

                Description.Focus()
            Else
                NetTransferred.Text = FormatNumber(0, 2)
            End If
            If IsNt(NetTransferred.Text) = False And C_Valuta_2 > 1001 Then
                xRate = Math.Round(grossbirr.Text / NetTransferred.Text, 6)
                ExchangeRate.Text = FormatNumber(xRate, 6)

            Else
                grossbirr.Text = "0,00"
                ExchangeRate.Text = FormatNumber(1, 6)
            End If
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Shows project C_ProgettoRendiconto and runs DcProgetto_Leave as if the user had left that
    ''' combo, then reloads the accounts and the sede combos. The busy cursor is restored at the
    ''' end, because errors are skipped.
    ''' </summary>
    Private Sub Visualizza_G()
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        On Error Resume Next
        DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
        DcProgetto_Leave(DcProgetto, New System.EventArgs())
        Carica_Conti()
        If IsNt(C_SedeCompetenza) = False Then



            If IsNt(C_SedeAmm) = True And IsNt(C_SedeCompetenza) = False Then
                C_SedeAmm = C_SedeCompetenza
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            End If
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)

        End If
        ' The currency list is filled for the competence sede and then for sede 1, before
        ' C_Valuta_2 is selected by its description.
        CaricaCB(DataCombo3, StringaCaricaValute(C_SedeCompetenza), "descrizione", "id")
        CaricaCB(DataCombo3, StringaCaricaValute(1), "descrizione", "id")
        On Error Resume Next
        DataCombo3.Text = CaricaValore("valute", "descrizione", "id", C_Valuta_2)

        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Fields are read mostly by position (1, 4, 5, 8, 9, 10, 11, 17, 18, 20), so these controls
    ''' depend on the column order of Transfershq; only IdSedeAmm is read by name.
    ''' </summary>
    Private Sub Visualizza()
        Dim rs As ADODB.Recordset
        If IsNt(Id_Transferhq) Then Exit Sub
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting

        rs = New ADODB.Recordset
        rs.Open("Select * from Transfershq where id=" & Id_Transferhq, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' If no row matches, the cursor is restored and nothing on the form changes.
        If rs.EOF = True Then
            rs.Close()
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If
        If IsNt(rs.Fields(1).Value) = False Then Iddate.Text = rs.Fields(1).Value
        If IsNt(rs.Fields(4).Value) = False Then NetTransferred.Text = FormatNumber(rs.Fields(4).Value, 2)
        If IsNt(rs.Fields(5).Value) = False Then
            grossbirr.Text = FormatNumber(rs.Fields(5).Value, 2)
        End If

        If IsNt(rs.Fields(8).Value) = False Then ExchangeRate.Text = FormatNumber(rs.Fields(8).Value, 6)
        ' A NULL transaction number is shown as 0.
        If IsNt(rs.Fields(9).Value) = False Then
            Numerotransazione.Text = rs.Fields(9).Value
        Else
            Numerotransazione.Text = 0
        End If

        If IsNt(rs.Fields(10).Value) = False Then
            C_ProgettoRendiconto = rs.Fields(10).Value
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)

        Else
            C_ProgettoRendiconto = 0
        End If
        If IsNt(rs.Fields(11).Value) = False Then
            C_contobanca = rs.Fields(11).Value
        End If
        ' When a bank account is stored, the accounts are reloaded before its name and contoreport
        ' are shown.
        If IsNt(rs.Fields(11).Value) = False Then
            Carica_Conti()
            C_contobanca = rs.Fields(11).Value
            DCBItem2.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contobanca)
        End If

        Carica_Conti()
        ' The stored administrative sede is kept; the inner copy from the competence sede applies
        ' only when that value is empty.
        If IsNt(rs.Fields("IdSedeAmm").Value) = False Then
            C_SedeAmm = rs.Fields("IdSedeAmm").Value
            If IsNt(C_SedeCompetenza) = False Then



                If IsNt(C_SedeAmm) = True And IsNt(C_SedeCompetenza) = False Then
                    C_SedeAmm = C_SedeCompetenza
                End If

            End If
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

        End If
        ' The competence sede also fills an empty administrative sede, and both sede combos show
        ' city names.
        If IsNt(rs.Fields(18).Value) = False Then
            C_SedeCompetenza = rs.Fields(18).Value
            If IsNt(C_SedeCompetenza) = False Then
                If IsNt(C_SedeAmm) = True And IsNt(C_SedeCompetenza) = False Then
                    C_SedeAmm = C_SedeCompetenza
                    ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                End If
                ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)

            End If
        End If
        ' A NULL currency becomes 0, which drives the 1001 checks in the amount handlers and in
        ' saving.
        If IsNt(rs.Fields(17).Value) = False Then
            C_Valuta_2 = rs.Fields(17).Value
        Else
            C_Valuta_2 = 0
        End If

        CaricaCB(DataCombo3, StringaCaricaValute(C_SedeCompetenza), "descrizione", "id")
        CaricaCB(DataCombo3, StringaCaricaValute(1), "descrizione", "id")
        On Error Resume Next
        DataCombo3.Text = CaricaValore("valute", "descrizione", "id", C_Valuta_2)
        If IsNt(rs.Fields(20).Value) = False Then C_sede_1 = rs.Fields(20).Value
        rs.Close()

        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub
    ''' <summary>
    ''' Nothing is written when the currency is 1001. The row is looked up by transaction number
    ''' through a parameter whose size is at least 1, so empty text still gives a valid size. A
    ''' match is updated in place; otherwise a new row is added to the shared recordset rrcd1.
    ''' </summary>
    Private Sub SalvataggioIncassoDonor()
        Dim xRs As ADODB.Recordset
        If C_Valuta_2 = 1001 Then Exit Sub
        xRs = New ADODB.Recordset
        TblInput = "Select * from Transfershq where numerotransazione = ?"
        Dim cmdCerca As New ADODB.Command
        cmdCerca.ActiveConnection = cn
        cmdCerca.CommandText = TblInput
        cmdCerca.Parameters.Append(cmdCerca.CreateParameter("numerotransazione", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, Len(Numerotransazione.Text)), Numerotransazione.Text))
        rrcd1.Open(cmdCerca, , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Try
        If rrcd1.EOF = True Then rrcd1.AddNew()
        With rrcd1

            .Fields("Iddate").Value = Iddate.Text
            ' grossTransferred and NetTransferred both take the net field, Received takes
            ' grossbirr, and all charge fields are stored as 0.
            .Fields("grossTransferred").Value = NetTransferred.Text
            .Fields("Transfercharges").Value = 0
            .Fields("NetTransferred").Value = NetTransferred.Text
            .Fields("grossbirr").Value = grossbirr.Text
            .Fields("bankcharges").Value = 0
            .Fields("Received").Value = grossbirr.Text

            ' If the rate text cannot be converted, CDbl fails and the Catch block runs.
            .Fields("ExchangeRate").Value = Math.Round(CDbl(ExchangeRate.Text), 6)

            If IsNt(Numerotransazione.Text) = False Then
                .Fields("numerotransazione").Value = Numerotransazione.Text

            End If
            .Fields("idprogetto").Value = C_ProgettoRendiconto
            ' The bank account is read from F_ContoInvii at save time, not from the value captured
            ' at load.
            .Fields("IDContoBanca").Value = F_ContoInvii()
            .Fields("IDContoSpese").Value = 0
            .Fields("Valuta").Value = 0
            .Fields("ExchangeRateAltraValuta").Value = 1
            .Fields("AmountInCurrency").Value = 0
            .Fields("TransferChargesAV").Value = 0
            .Fields("ValutaCaricata").Value = C_Valuta_2

            .Fields("idsede").Value = C_SedeCompetenza
            .Fields("IdSede1").Value = Id_SedeGlobale
            .Fields("IdSedeAmm").Value = C_SedeAmm

            .Fields("idgruppo1").Value = 0
            .Fields("idgruppo2").Value = 0
            .Fields("idgruppo3").Value = 0
            .Fields("idorigine").Value = C_SedeAmm
            .Fields("IdDestinazione").Value = C_SedeAmm
        End With
        rrcd1.Update()
        ' The id is computed after the first Update so that IdAutonumber can be read back, and a
        ' second Update stores it. For example, IdSede1 3 and IdAutonumber 42 give 3 × 10000000 +
        ' 42 = 30000042.
        rrcd1.Fields("id").Value = rrcd1.Fields("IdSede1").Value * 10000000 + rrcd1.Fields("IdAutonumber").Value
        rrcd1.Update()
        Catch
            ' On failure, any pending edit is cancelled and the recordset is closed before the
            ' error goes back to the caller.
            If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            Close_rrcd()
            Throw
        End Try
        Close_rrcd()
    End Sub
End Class
