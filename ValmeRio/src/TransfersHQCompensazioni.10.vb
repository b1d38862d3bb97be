' Reckons the exchange difference on a transfer and posts it as a pair of rows. When Enter or Tab
' confirms the gross amount, Grossbirr_KeyPress fills the converted amount and the difference in
' DiffCambioCambiati, after Grossbirr_Enter has put a zero in any empty amount box.
' AggLgg_DiffCambi then reads that difference, Iddate and the shared project and office fields,
' and writes two mirrored rows into partitadoppia under one new transaction number. Closing the
' form sets the shared transfer fields back to 0 before Back_Form runs.
Option Strict Off
Option Explicit On


Partial Friend Class TransfersHQCompensazioni
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Posts the amount in DiffCambioCambiati as two rows with the same transaction number: a
    ''' withdrawal on C_ContoTransfers and a deposit on C_ContoDiffC, both in currency 1001 and
    ''' under project 10000001. Any error is raised again after rrcd4 is closed.
    ''' </summary>
    Private Sub AggLgg_DiffCambi()
		
        Dim L_Num_transazione As Double
        Dim rs As New ADODB.Recordset

        ' Only a project id above 10000001 replaces C_SedeCompetenza_C with that project's office;
        ' otherwise both rows use the value already held.
        If Not IsNothing.IsNt(C_progetto_Crendiconto_C) And C_progetto_Crendiconto_C > 10000001 Then
            C_SedeCompetenza_C = Sede_progetto(C_progetto_Crendiconto_C)
        End If


        On Error GoTo errata


        Id_Progetto = C_progetto_Crendiconto_C


        ' The transaction number is taken and shown before the amount is checked, so the two exits
        ' below happen after this call.
        Call AggiornaProgressivoPrimaNota(L_Num_transazione)

        Numerotransazione_DC.Text = L_Num_transazione
        If Not IsNumeric(DiffCambioCambiati.Text) Then Exit Sub
        If IsNothing.IsNt(DiffCambioCambiati.Text) Then Exit Sub


        'Primo RECORD


        TblOutput = "select * from partitadoppia where idtransazione =0"

        ' Opened as a keyset with pessimistic locking so AddNew and Update can write; the rows
        ' matching idtransazione = 0 are never read.
        rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rrcd4.AddNew()
        rrcd4("idprogetto").Value = 10000001
        rrcd4("dataTransazione").Value = Iddate.Text
        rrcd4("dataFattura").Value = Iddate.Text
        rrcd4("Description").Value = "Differenze cambio"
        rrcd4("Ref_Nr").Value = ""
        rrcd4("idconto").Value = C_ContoTransfers
        rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4("idconto").Value)
        rrcd4("DataReport").Value = Iddate.Text
        rrcd4("DataFattura").Value = Iddate.Text
        rrcd4("idContatto").Value = 0
        rrcd4("eurodepositi").Value = 0
        rrcd4("europrelievi").Value = DiffCambioCambiati.Text
        rrcd4("importodepositi").Value = 0
        rrcd4("importoprelievi").Value = 0
        ' Sign rule: a negative amount moves to the opposite column as a positive one. Here both
        ' importo fields are 0, so only the euro checks can act; a difference of -12.50 ends as
        ' europrelievi 0 and eurodepositi 12.50.
        If rrcd4("importodepositi").Value < 0 Then
            rrcd4("importoprelievi").Value = rrcd4("importodepositi").Value * (-1)
            rrcd4("importodepositi").Value = 0
        End If
        If rrcd4("importoprelievi").Value < 0 Then
            rrcd4("importodepositi").Value = rrcd4("importoprelievi").Value * (-1)
            rrcd4("importoprelievi").Value = 0
        End If
        If rrcd4("eurodepositi").Value < 0 Then
            rrcd4("europrelievi").Value = rrcd4("eurodepositi").Value * (-1)
            rrcd4("eurodepositi").Value = 0
        End If
        If rrcd4("europrelievi").Value < 0 Then
            rrcd4("eurodepositi").Value = rrcd4("europrelievi").Value * (-1)
            rrcd4("europrelievi").Value = 0
        End If
        rrcd4("IdValuta").Value = 1001
        rrcd4("Definito").Value = 0
        rrcd4("idsede").Value = Id_SedeGlobale
        rrcd4("numerotransazione").Value = L_Num_transazione
        rrcd4("idprogettorendiconto").Value = C_progetto_Crendiconto_C
        rrcd4("IdSedeCompetenza").Value = C_SedeCompetenza_C
        ' C_SedeAmm1 is a shared field, so the default written here stays set after the posting.
        If IsNothing.IsNt(C_SedeAmm1) Then
            C_SedeAmm1 = C_SedeCompetenza_C
        End If
        rrcd4("IdSedeAmm").Value = C_SedeAmm1
        On Error GoTo errata
        rrcd4("DValuta").Value = 0
        rrcd4("AValuta").Value = 0
        ' With currency 1001 the importo columns take the euro figures; DValuta and AValuta end up
        ' 0 whatever the amount, since both are multiplied by 0.
        If rrcd4("IdValuta").Value = 1001 Then
            rrcd4("importodepositi").Value = rrcd4("eurodepositi").Value
            rrcd4("importoprelievi").Value = rrcd4("europrelievi").Value
        End If
        rrcd4("DValuta").Value = rrcd4("importodepositi").Value * 0
        rrcd4("AValuta").Value = rrcd4("importoprelievi").Value * 0

        ' The reporting columns are the importo amounts times the project's reporting rate for the
        ' row's date; TassoCambio stores the inverse, so a rate of 1.25 gives 0.8.
        rrcd4("Darerendiconto").Value = rrcd4("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)
        rrcd4("AvereRendiconto").Value = rrcd4("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)
        rrcd4("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4("idprogettorendiconto").Value))
        rrcd4("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)
        Cn_rcd1Update(rrcd4)


        'SECONDO RECORD


        rrcd4.AddNew()
        rrcd4("idprogetto").Value = 10000001
        rrcd4("dataTransazione").Value = Iddate.Text
        rrcd4("dataFattura").Value = Iddate.Text
        rrcd4("Description").Value = "Differenze cambio"
        rrcd4("Ref_Nr").Value = ""
        rrcd4("idconto").Value = C_ContoDiffC
        rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4("idconto").Value)
        rrcd4("DataReport").Value = Iddate.Text
        rrcd4("DataFattura").Value = Iddate.Text
        rrcd4("idContatto").Value = 0
        rrcd4("IdValuta").Value = 1001
        rrcd4("Definito").Value = 0
        rrcd4("importodepositi").Value = 0
        rrcd4("importoprelievi").Value = 0
        rrcd4("eurodepositi").Value = 0
        rrcd4("europrelievi").Value = 0
        ' Mirror of the first row: the same amount goes to the deposit side, so 12.50 gives
        ' eurodepositi 12.50 here against europrelievi 12.50 on C_ContoTransfers, and -12.50 swaps
        ' both sides.
        rrcd4("eurodepositi").Value = DiffCambioCambiati.Text
        rrcd4("europrelievi").Value = 0
        If rrcd4("importodepositi").Value < 0 Then
            rrcd4("importoprelievi").Value = rrcd4("importodepositi").Value * (-1)
            rrcd4("importodepositi").Value = 0
        End If
        If rrcd4("importoprelievi").Value < 0 Then
            rrcd4("importodepositi").Value = rrcd4("importoprelievi").Value * (-1)
            rrcd4("importoprelievi").Value = 0
        End If
        If rrcd4("eurodepositi").Value < 0 Then
            rrcd4("europrelievi").Value = rrcd4("eurodepositi").Value * (-1)
            rrcd4("eurodepositi").Value = 0
        End If
        If rrcd4("europrelievi").Value < 0 Then
            rrcd4("eurodepositi").Value = rrcd4("europrelievi").Value * (-1)
            rrcd4("europrelievi").Value = 0
        End If
        rrcd4("idsede").Value = Id_SedeGlobale
        rrcd4("numerotransazione").Value = L_Num_transazione
        rrcd4("idprogettorendiconto").Value = C_progetto_Crendiconto_C
        rrcd4("IdSedeCompetenza").Value = C_SedeCompetenza_C
        If IsNothing.IsNt(C_SedeAmm1) Then
            C_SedeAmm1 = C_SedeCompetenza_C
        End If
        rrcd4("IdSedeAmm").Value = C_SedeAmm1
        On Error GoTo errata
        rrcd4("DValuta").Value = 0
        rrcd4("AValuta").Value = 0
        If rrcd4("IdValuta").Value = 1001 Then
            rrcd4("importodepositi").Value = rrcd4("eurodepositi").Value
            rrcd4("importoprelievi").Value = rrcd4("europrelievi").Value
        End If
        rrcd4("DValuta").Value = rrcd4("importodepositi").Value * 0
        rrcd4("AValuta").Value = rrcd4("importoprelievi").Value * 0

        rrcd4("Darerendiconto").Value = rrcd4("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)
        rrcd4("AvereRendiconto").Value = rrcd4("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)
        rrcd4("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4("idprogettorendiconto").Value))
        rrcd4("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)

        rrcd4.Update()

        ' From here errors in Close or P_AggiornaLoco are skipped and never reach errata.
        On Error Resume Next
        rrcd4.Close()
        Numerotransazione_DC.Text = L_Num_transazione
        P_AggiornaLoco(L_Num_transazione, Id_SedeGlobale)
L0:
        Exit Sub

errata:
        ' The error goes back to Command1_Click, which shows it and stops the remaining postings.
        Dim nErrDiff As Integer = Err.Number
        Dim sErrDiff As String = Err.Description
        ' A row still pending from AddNew is cancelled and the recordset closed, so rrcd4 can be
        ' opened again on the next call; the error number and text are saved first because a
        ' failing call here would replace them.
        If rrcd4.State = ADODB.ObjectStateEnum.adStateOpen Then
            If rrcd4.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
            rrcd4.Close()
        End If
        Err.Raise(nErrDiff, , sErrDiff)

    End Sub
    ''' <summary>
    ''' Resume Next lets each reset and Back_Form run even if an earlier step fails.
    ''' </summary>
    Private Sub TransfersHQCambiaValutaIE_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
            N_transizione = 0
            Sede_Passaggio = 0
            Id_Transferhq = 0
            Back_Form()
        End Sub
    Private Sub Grossbirr_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Grossbirr.Enter
		' Each empty amount box gets a zero formatted with two decimals, so the conversions in
		' Grossbirr_KeyPress have a number to read.
		If IsNothing.IsNt(NetTransferred.Text) Then
            NetTransferred.Text = FormatNumber(0, 2)
		End If
		If IsNothing.IsNt(CambiatiInforEuro.Text) Then
            CambiatiInforEuro.Text = FormatNumber(0, 2)
		End If
        If IsNothing.IsNt(DiffCambioCambiati.Text) Then


            DiffCambioCambiati.Text = FormatNumber(0, 2)
		End If
		
		If IsNothing.IsNt(Grossbirr.Text) Then
            Grossbirr.Text = FormatNumber(0, 2)
		End If


        ' Selecting the whole text lets the next keystroke replace it.
        With Grossbirr
            .Select(0, Len(.Text))
        End With
        ' Written as a plain 0 after the formatting above, so every entry into Grossbirr clears
        ' the converted amount.
        CambiatiInforEuro.Text = 0

    End Sub

    Private Sub Grossbirr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Grossbirr.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Only Enter (13) and Tab (9) start the calculation; any other key passes through
        ' untouched.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNumeric(Grossbirr.Text) Then
                ' A zero gross amount keeps focus here and computes nothing.
                If CDbl(Grossbirr.Text) = 0 Then
                    Grossbirr.Focus()
                Else
                    Dim GrossText As String = Grossbirr.Text
                    ControllaVirgola(GrossText)
                    Grossbirr.Text = FormatNumber(GrossText, 2)

                    ' When Check1 is ticked, the converted amount comes from Cambio for the
                    ' currency in DataCombo2 at Iddate, and the difference is net minus converted:
                    ' net 1000.00 against 985.40 gives 14.60.
                    If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
                        CambiatiInforEuro.Text = FormatNumber(Cambio((DataCombo2.Text), CDbl(Grossbirr.Text) + 0, Iddate.Text), 2)
                        DiffCambioCambiati.Text = FormatNumber(CDbl(NetTransferred.Text) + 0 - (CDbl(CambiatiInforEuro.Text) + 0), 2)
                    Else
                        ' Unticked, the converted amount equals the net amount, so the difference
                        ' is 0 unless C_ValutaC is 1001, where it becomes net minus gross: 1000.00
                        ' against 990.00 gives 10.00.
                        CambiatiInforEuro.Text = FormatNumber(NetTransferred.Text, 2)
                        DiffCambioCambiati.Text = FormatNumber((CDbl(NetTransferred.Text) + 0) - (CDbl(CambiatiInforEuro.Text) + 0), 2)
                        If C_ValutaC = 1001 Then
                            DiffCambioCambiati.Text = FormatNumber((CDbl(NetTransferred.Text) + 0) - (CDbl(Grossbirr.Text) + 0), 2)
                        End If

                    End If
                    ' The figure left in DiffCambioCambiati is the amount AggLgg_DiffCambi posts.
                    Bankcharges.Focus()
                End If
            Else
                ' Non-numeric text is selected and focus kept so the amount can be typed again.
                With Grossbirr
                    .Select(0, Len(.Text))
                End With
                Grossbirr.Focus()
            End If
        End If
        ' KeyAscii is not changed in this handler, so the key goes back as typed and Handled stays
        ' unset.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

End Class
