' Posts an exchange-rate difference as a pair of balancing double-entry rows in the partitadoppia
' table, and handles entry of the gross transferred amount that produces that difference. The
' grossbirr Enter handler fills empty amount boxes with defaults. The KeyPress handler turns the
' gross amount into a converted amount in CambiatiInforEuro and a difference in
' DiffCambioCambiati. Aggiorna_LggDiffCambi reads DiffCambioCambiati and writes both rows under
' one transaction number. The close handler clears shared module-level transfer state before
' leaving the form.
Imports ADODB

Partial Public Class TransfersProjToOng
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes two rows that share one transaction number: the first puts the difference on the
    ''' account from F_ProgettiDebiti_V_Ong, the second puts it on the opposite side against
    ''' C_ContoDiffC. Nothing is written when DiffCambioCambiati is not numeric or IsNt reports it
    ''' empty. salvataggio_pn becomes True only after both rows are saved. On any trapped error, a
    ''' pending row is cancelled, the recordset is closed and the message is shown.
    ''' </summary>
    Private Sub Aggiorna_LggDiffCambi()

        Dim rc As New ADODB.Recordset
        Dim Id_trans As Double
        ' The competence site is looked up only for project codes above 10000001; otherwise
        ' C_SedeCompetenza_C keeps its current value.
        If Not IsNothing.IsNt(C_progetto_Crendiconto_C) And C_progetto_Crendiconto_C > 10000001 Then
            C_SedeCompetenza_C = Funzioni.Sede_progetto(C_progetto_Crendiconto_C)
        End If
        On Error GoTo Errore

        Id_Progetto = C_progetto_Crendiconto_C

        ' Id_trans, as left after this call, becomes numerotransazione on both rows and is shown
        ' in Numerotransazione_D.
        AggiornaProgressivoPrimaNota(Id_trans)
        Numerotransazione_D.Text = Id_trans
        Numerotransazione_D.Text = Id_trans

        If IsNumeric(DiffCambioCambiati.Text) = False Then
        Else
            If IsNothing.IsNt(DiffCambioCambiati.Text) Then

            Else

                ' The filter idtransazione = 0 opens an updatable keyset that serves only to
                ' append the new rows, with pessimistic locking.
                TblOutput = "select * from partitadoppia where idtransazione =0"
                rrcd4.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                rrcd4.AddNew()

                rrcd4!idprogetto = 10000001
                rrcd4!dataTransazione = Iddate.Text
                rrcd4!dataFattura = Iddate.Text
                rrcd4!Description = "Differenze cambio"
                rrcd4!Ref_Nr = ""

                rrcd4!idconto = F_ProgettiDebiti_V_Ong()
                rrcd4!IdGruppo = Conto_Collegato(rrcd4!idconto)

                rrcd4!DataReport = Iddate.Text
                rrcd4!DataFattura = Iddate.Text
                rrcd4!idContatto = 0
                rrcd4!eurodepositi = 0
                ' The difference goes on the withdrawal side here. For example, -12.50 is stored
                ' as europrelievi -12.50; the fourth sign check below then sets eurodepositi to
                ' 12.50 and europrelievi to 0, so a negative difference reverses direction.
                rrcd4!europrelievi = DiffCambioCambiati.Text
                rrcd4!importodepositi = 0
                rrcd4!importoprelievi = 0
                If rrcd4!importodepositi < 0 Then
                    rrcd4!importoprelievi = rrcd4!importodepositi * -1
                    rrcd4!importodepositi = 0
                End If

                If rrcd4!importoprelievi < 0 Then
                    rrcd4!importodepositi = rrcd4!importoprelievi * -1
                    rrcd4!importoprelievi = 0
                End If

                If rrcd4!eurodepositi < 0 Then
                    rrcd4!europrelievi = rrcd4!eurodepositi * -1
                    rrcd4!eurodepositi = 0
                End If

                If rrcd4!europrelievi < 0 Then
                    rrcd4!eurodepositi = rrcd4!europrelievi * -1
                    rrcd4!europrelievi = 0
                End If

                rrcd4!IdValuta = 1001
                rrcd4!Definito = 0
                rrcd4!idsede = Id_SedeGlobale
                rrcd4!numerotransazione = Id_trans

                rrcd4!idprogettorendiconto = C_progetto_Crendiconto_C
                rrcd4!IdSedeCompetenza = C_SedeCompetenza_C
                If IsNothing.IsNt(C_SedeAmm1) Then C_SedeAmm1 = C_SedeCompetenza_C
                rrcd4!IdSedeAmm = C_SedeAmm1

                ' With Resume Next, failures while filling the currency and rate fields are
                ' skipped, and the row is still saved with whatever was set.
                On Error Resume Next
                rrcd4!DValuta = 0
                rrcd4!AValuta = 0

                ' IdValuta was just set to 1001, so the euro amounts are always copied into the
                ' importo fields; DValuta and AValuta stay 0 because they are multiplied by zero.
                If rrcd4!IdValuta = 1001 Then
                    rrcd4!importodepositi = rrcd4!eurodepositi
                    rrcd4!importoprelievi = rrcd4!europrelievi
                End If
                rrcd4!DValuta = rrcd4!importodepositi * 0
                rrcd4!AValuta = rrcd4!importoprelievi * 0


                ' Report-currency amounts are the importo values times the F_TassoRendiconto rate
                ' for the report date and project. TassoCambio below stores that rate's
                ' reciprocal.
                rrcd4!Darerendiconto = rrcd4!importodepositi * F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
                rrcd4!AvereRendiconto = rrcd4!importoprelievi * F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)


                rrcd4!IsoValuta = F_ValutaIso(F_ValutaReport(rrcd4!idprogettorendiconto))
                rrcd4!TassoCambio = 1 / F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)


                ' The error trap is restored before Update, so a failed insert reaches the
                ' handler, which cancels the pending row.
                On Error GoTo Errore
                rrcd4.Update()

                ' The second row mirrors the first but carries the amount on the deposit side
                ' against C_ContoDiffC, so the two rows balance each other.
                rrcd4.AddNew()


                rrcd4!idprogetto = 10000001
                rrcd4!dataTransazione = Iddate.Text
                rrcd4!dataFattura = Iddate.Text
                rrcd4!Description = "Differenze cambio"
                rrcd4!Ref_Nr = ""
                rrcd4!idconto = C_ContoDiffC
                rrcd4!IdGruppo = Conto_Collegato(rrcd4!idconto)
                rrcd4!DataReport = Iddate.Text
                rrcd4!DataFattura = Iddate.Text
                rrcd4!idContatto = 0

                rrcd4!IdValuta = 1001
                rrcd4!Definito = 0

                rrcd4!importodepositi = 0
                rrcd4!importoprelievi = 0
                rrcd4!importodepositi = 0
                ' For example, 12.50 gives eurodepositi 12.50 here. The value -12.50 is moved by
                ' the sign checks to europrelievi 12.50, which is always opposite to the first
                ' row.
                rrcd4!eurodepositi = DiffCambioCambiati.Text
                rrcd4!europrelievi = 0

                If rrcd4!importodepositi < 0 Then
                    rrcd4!importoprelievi = rrcd4!importodepositi * -1
                    rrcd4!importodepositi = 0
                End If

                If rrcd4!importoprelievi < 0 Then
                    rrcd4!importodepositi = rrcd4!importoprelievi * -1
                    rrcd4!importoprelievi = 0
                End If

                If rrcd4!eurodepositi < 0 Then
                    rrcd4!europrelievi = rrcd4!eurodepositi * -1
                    rrcd4!eurodepositi = 0
                End If

                If rrcd4!europrelievi < 0 Then
                    rrcd4!eurodepositi = rrcd4!europrelievi * -1
                    rrcd4!europrelievi = 0
                End If

                rrcd4!idsede = Id_SedeGlobale
                rrcd4!numerotransazione = Id_trans

                rrcd4!idprogettorendiconto = C_progetto_Crendiconto_C
                rrcd4!IdSedeCompetenza = C_SedeCompetenza_C
                If IsNothing.IsNt(C_SedeAmm1) Then C_SedeAmm1 = C_SedeCompetenza_C

                rrcd4!IdSedeAmm = C_SedeAmm1

                On Error Resume Next
                rrcd4!DValuta = 0
                rrcd4!AValuta = 0
                If rrcd4!IdValuta = 1001 Then
                    rrcd4!importodepositi = rrcd4!eurodepositi
                    rrcd4!importoprelievi = rrcd4!europrelievi
                End If
                rrcd4!DValuta = rrcd4!importodepositi * 0
                rrcd4!AValuta = rrcd4!importoprelievi * 0

                rrcd4!Darerendiconto = rrcd4!importodepositi * F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
                rrcd4!AvereRendiconto = rrcd4!importoprelievi * F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)


                rrcd4!IsoValuta = F_ValutaIso(F_ValutaReport(rrcd4!idprogettorendiconto))
                rrcd4!TassoCambio = 1 / F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)

                On Error GoTo Errore
                rrcd4.Update()
                ' The recordset is closed only after both inserts. P_AggiornaLoco then receives
                ' the shared transaction number and the global site.
                rrcd4.Close()

                Numerotransazione_D.Text = Id_trans
                P_AggiornaLoco(Id_trans, Id_SedeGlobale)

                salvataggio_pn = True

            End If
        End If

ultima:
        Exit Sub
Errore:
        ' A row still in edit mode is cancelled before closing, so a half-filled record is not
        ' left pending.
        If rrcd4.State = ObjectStateEnum.adStateOpen Then
            If rrcd4.EditMode <> EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
            rrcd4.Close()
        End If
        MsgBox(Err.Description)
        Resume ultima

    End Sub

    ''' <summary>
    ''' Clears the shared transfer globals before Back_Form. Resume Next lets the form close even if
    ''' a step fails.
    ''' </summary>
    Private Sub TransfersProjToOng_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        N_transizione = 0
        Sede_Passaggio = 0
        Id_Transferhq = 0
        Back_Form()
    End Sub

    ''' <summary>
    ''' Empty boxes become 0.00, and the gross amount defaults to AmountInCurrency. When C_ValutaC
    ''' is 1001, the converted amount is simply the net amount. All text is selected for overtyping.
    ''' </summary>
    Private Sub Grossbirr_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles grossbirr.Enter
        If IsNothing.IsNt(NetTransferred.Text) Then NetTransferred.Text = FormatNumber(0, 2)
        If IsNothing.IsNt(CambiatiInforEuro.Text) Then CambiatiInforEuro.Text = FormatNumber(0, 2)
        If IsNothing.IsNt(DiffCambioCambiati.Text) Then DiffCambioCambiati.Text = FormatNumber(0, 2)
        If IsNothing.IsNt(grossbirr.Text) Then grossbirr.Text = FormatNumber(AmountInCurrency.Text, 2)
        If C_ValutaC = 1001 Then
            CambiatiInforEuro.Text = NetTransferred.Text
        End If
        With grossbirr
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Acts only on Enter (13) or Tab (9), which are consumed. A zero gross amount keeps the focus,
    ''' and non-numeric input is reselected for correction.
    ''' </summary>
    Private Sub Grossbirr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles grossbirr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            'added processing code here for the keypress event
            eventArgs.Handled = True
            If IsNumeric(grossbirr.Text) Then
                If grossbirr.Text = 0 Then
                    grossbirr.Focus()
                Else
                    Dim nr_totale As String
                    nr_totale = grossbirr.Text
                    ' ControllaVirgola works on the raw text before it is formatted to two
                    ' decimals.
                    ControllaVirgola(nr_totale)
                    grossbirr.Text = FormatNumber(nr_totale, 2)
                    ' When checked, the converted amount comes from Cambio using the DataCombo2
                    ' currency, the gross amount and the date, and both result boxes become
                    ' editable. For example, net 1000.00 and converted 980.00 give a difference of
                    ' 20.00.
                    If Check1.CheckState = CheckState.Checked Then
                        DiffCambioCambiati.ReadOnly = False
                        DiffCambioCambiati.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
                        CambiatiInforEuro.ReadOnly = False
                        CambiatiInforEuro.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
                        CambiatiInforEuro.Focus()

                        CambiatiInforEuro.Text = FormatNumber(Cambio(DataCombo2.Text, CDbl(grossbirr.Text) + 0, Iddate.Text), 2)
                        DiffCambioCambiati.Text = FormatNumber(CDbl(NetTransferred.Text) + 0 - (CDbl(CambiatiInforEuro.Text) + 0), 2)

                        Bankcharges.Focus()
                    Else
                        ' When unchecked, the converted amount equals the net amount, so the
                        ' difference is 0.00. For C_ValutaC 1001 the difference is instead net
                        ' minus gross; for example, net 1000.00 and gross 1005.00 give -5.00.
                        CambiatiInforEuro.ReadOnly = True
                        CambiatiInforEuro.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
                        DiffCambioCambiati.ReadOnly = True
                        DiffCambioCambiati.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)

                        CambiatiInforEuro.Text = FormatNumber(NetTransferred.Text, 2)

                        DiffCambioCambiati.Text = FormatNumber(CDbl(NetTransferred.Text) + 0 - (CDbl(CambiatiInforEuro.Text) + 0), 2)

                        If C_ValutaC = 1001 Then
                            DiffCambioCambiati.Text = FormatNumber(CDbl(NetTransferred.Text) + 0 - (CDbl(grossbirr.Text) + 0), 2)

                        End If
                        Bankcharges.Focus()
                    End If

                End If
            Else
                With grossbirr
                    .Select(0, Len(.Text))
                End With
                grossbirr.Focus()
            End If
        Else
        End If
        ' KeyAscii is never changed above, so the key is suppressed here only when the typed
        ' character itself has code 0.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
End Class
