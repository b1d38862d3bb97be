' Posts a currency exchange difference as a balanced pair of double-entry rows, and clears shared
' state when the form closes. Aggiorna_LggDiffCambi reads the difference box, the two transaction
' number boxes and several shared variables. It picks a transaction number and office, removes
' earlier difference rows, then appends one row on the transfer account and one on the difference
' account through the shared recordset rrcd4. It sets salvataggio_pn to report success or failure
' and passes any error back to its caller. The FormClosed handler zeroes the shared transfer
' identifiers before Back_Form runs.
Imports VB = Microsoft.VisualBasic
Partial Friend Class TransfersHQCompensazioniCorr
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Its CheckState is copied into the Spunta field of both difference rows.
    ''' </summary>
    Public WithEvents Check2 As System.Windows.Forms.CheckBox


    ''' <summary>
    ''' Writes the same amount into opposite columns of two rows. A difference of -25 sets
    ''' europrelievi to -25 on the transfer-account row, which sign normalisation turns into
    ''' eurodepositi 25. It sets eurodepositi to -25 on the difference-account row, which becomes
    ''' europrelievi 25, so the pair stays balanced for either sign.
    ''' </summary>
    Private Sub Aggiorna_LggDiffCambi()
        Dim Rs3 As ADODB.Recordset
        Rs3 = New ADODB.Recordset
        Dim numtran1 As Double

        ' Project ids above 10000001 take their competence office from Sede_progetto. Other ids
        ' keep the current C_SedeCompetenza_C, which later fills IdSedeCompetenza.
        If Not IsNt(C_progetto_Crendiconto_C) And C_progetto_Crendiconto_C > 10000001 Then C_SedeCompetenza_C = Sede_progetto(C_progetto_Crendiconto_C)


        'Controesmi
        On Error GoTo ErrDiffCambi
        ' A non-numeric difference leaves the postings untouched. After the next statement, a
        ' failing statement stops the save and shows the error.
        If IsNumeric(DiffCambioCambiati.Text) = False Then Exit Sub
        ' When IsNt is true for the difference, no rows are written. Only an earlier separate D
        ' transaction is removed.
        If IsNt(DiffCambioCambiati.Text) = True Then  'aggiorno scrittura prima nota
            If Not IsNt(Numerotransazione_D.Text) And Not IsNt(Sede_Passaggio) Then
                ' The delete runs only when D differs from C, so the rows of the C transaction
                ' itself are never removed. D must be numeric because it is converted with CDbl
                ' into the SQL text.
                If Numerotransazione_D.Text <> Numerotransazione_C.Text And IsNumeric(Numerotransazione_D.Text) Then
                    sql = "delete from partitadoppia where numerotransazione = " & CDbl(Numerotransazione_D.Text) & " and idsede = " & Sede_Passaggio
                    cn.Execute(sql)
                End If
            End If
        Else
            If IsNt(Numerotransazione_D.Text) = True Then
                ' Away from the global office, the difference rows join the C transaction under
                ' Sede_Passaggio and no new number is drawn.
                If Sede_Passaggio <> Identificasede.Id_SedeGlobale Then
                    numtran1 = Numerotransazione_C.Text
                    Sede_PassaggioT = Sede_Passaggio
                Else
                    ' The value numtran1 holds after this call becomes the new number. It is shown
                    ' in the D box and in a message, and its rows go under the global office.
                    AggiornaProgressivoPrimaNota(numtran1)
                    Numerotransazione_D.Text = numtran1
                    MsgBox(S_InfoRcdNr() & numtran1)
                    Sede_PassaggioT = Identificasede.Id_SedeGlobale
                End If
            Else
                ' A number already in D is reused, so repeated saves target the same transaction.
                numtran1 = Numerotransazione_D.Text
                Sede_PassaggioT = Sede_Passaggio
                ' Existing difference rows for this number and office are deleted first, so saving again
                ' replaces the pair instead of adding another.
                sql = "delete from partitadoppia where numerotransazione = " & numtran1 & " and idsede = " & Sede_PassaggioT & " and idconto in (" & C_ContoTransfers & ", " & C_ContoDiffC & ") and Description = 'Differenze cambio'"
                cn.Execute(sql)
            End If
            ' The recordset is opened keyset and pessimistic on this transaction's rows, so AddNew
            ' can append both rows to it.
            TblOutput = "select * from partitadoppia where numerotransazione = " & numtran1 & " and idsede = " & Sede_PassaggioT
            'Aggiornamento movimento prima nota conto diferenziale cambio cambiati
            rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            rrcd4.AddNew()
            rrcd4.Fields("idprogetto").Value = 10000001
            rrcd4.Fields("dataTransazione").Value = Iddate.Text
            rrcd4.Fields("dataFattura").Value = Iddate.Text
            rrcd4.Fields("Description").Value = "Differenze cambio"
            rrcd4.Fields("Ref_Nr").Value = ""
            rrcd4.Fields("idconto").Value = C_ContoTransfers
            ' The account group comes from the account through Conto_Collegato.
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("DataReport").Value = Iddate.Text
            rrcd4.Fields("DataFattura").Value = Iddate.Text
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0
            rrcd4.Fields("europrelievi").Value = DiffCambioCambiati.Text
            ' Each negative amount moves as a positive value into the opposite column of the same
            ' pair, deposits against withdrawals. Here only the euro pair has been filled, so only
            ' those checks can fire.
            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                rrcd4.Fields("importodepositi").Value = 0
            End If
            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                rrcd4.Fields("importoprelievi").Value = 0
            End If
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If
            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If
            ' The currency comes from the shared C_ValutaC, so both rows carry the same currency.
            rrcd4.Fields("IdValuta").Value = C_ValutaC
            rrcd4.Fields("Spunta").Value = Check2.CheckState
            rrcd4.Fields("Definito").Value = True
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("idsede").Value = Sede_PassaggioT
            rrcd4.Fields("numerotransazione").Value = numtran1
            rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C
            ' A project id above 10000001 takes its competence office from F_SedeProgetto.
            ' Otherwise the shared C_SedeCompetenza_C is used.
            If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
                rrcd4.Fields("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4.Fields("idprogettorendiconto").Value)
            Else
                rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza_C
            End If
            ' An empty administrative office is defaulted once in the shared variable, so it stays
            ' set for the second row and later calls.
            If IsNt(C_SedeAmm1) = True Then C_SedeAmm1 = C_SedeCompetenza_C
            rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm1
            On Error GoTo ErrDiffCambi
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            ' Only with currency id 1001 are the local amounts copied from the euro amounts. With
            ' any other currency they stay 0, so Darerendiconto and AvereRendiconto also come out
            ' 0.
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If
            rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
            ' Report amounts are the local amounts times the report rate for the currency, report
            ' date and project. TassoCambio stores the reciprocal of that same rate.
            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
            rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
            rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
            ' The first row is committed before AddNew starts the second. Both rows share numtran1
            ' and Sede_PassaggioT.
            rrcd4.Update()

            'aggiornamento conto diferenziale cambio generico
            rrcd4.AddNew()
            rrcd4.Fields("idprogetto").Value = 10000001
            rrcd4.Fields("dataTransazione").Value = Iddate.Text
            rrcd4.Fields("dataFattura").Value = Iddate.Text
            rrcd4.Fields("Description").Value = "Differenze cambio"
            rrcd4.Fields("Ref_Nr").Value = ""
            ' This second row goes to the exchange-difference account and mirrors the first with
            ' the amount in the deposit column.
            rrcd4.Fields("idconto").Value = C_ContoDiffC
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("DataReport").Value = Iddate.Text
            rrcd4.Fields("DataFattura").Value = Iddate.Text
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("IdValuta").Value = C_ValutaC
            rrcd4.Fields("Spunta").Value = Check2.CheckState
            rrcd4.Fields("Definito").Value = True
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0
            ' The europrelievi reset below keeps a clean start before the sign swap. A negative
            ' difference then ends up as a positive withdrawal.
            rrcd4.Fields("eurodepositi").Value = DiffCambioCambiati.Text
            rrcd4.Fields("europrelievi").Value = 0
            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                rrcd4.Fields("importodepositi").Value = 0
            End If
            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                rrcd4.Fields("importoprelievi").Value = 0
            End If
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If
            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If
            rrcd4.Fields("idsede").Value = Sede_PassaggioT
            rrcd4.Fields("numerotransazione").Value = numtran1
            rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C
            If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
                rrcd4.Fields("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4.Fields("idprogettorendiconto").Value)
            Else
                rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza_C
            End If
            If IsNt(C_SedeAmm1) = True Then C_SedeAmm1 = C_SedeCompetenza_C
            rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm1
            On Error GoTo ErrDiffCambi
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If
            rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
            rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
            rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
            ' The recordset is closed only after both rows are updated, leaving the shared rrcd4
            ' ready to be opened again.
            rrcd4.Update()
            rrcd4.Close()
            ' P_AggiornaLoco gets the same number and office that the two rows were written under.
            P_AggiornaLoco(numtran1, Sede_PassaggioT)
            ' Keeping the number in D sends the next save down the reuse path, so rows are
            ' replaced instead of added.
            Numerotransazione_D.Text = numtran1
            salvataggio_pn = True
L0:
            ' Leaves before the handler label, so a successful run never reaches the cleanup
            ' below.
            Exit Sub
ErrDiffCambi:
            ' The error goes back to Command1_Click, which shows it and stops the save.
            Dim nErrDiff As Integer = Err.Number
            Dim sErrDiff As String = Err.Description
            salvataggio_pn = False
            ' An open recordset with a pending AddNew is cancelled and closed, so the next call
            ' can open rrcd4 again without an unfinished row.
            If rrcd4.State <> ADODB.ObjectStateEnum.adStateClosed Then
                If rrcd4.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
                rrcd4.Close()
            End If
            Err.Raise(nErrDiff, , sErrDiff)
        End If
    End Sub


    Private Sub TransfersHQCambiaValutaIECorr_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Errors here are ignored so that closing the form always goes on to Back_Form.
        On Error Resume Next
        ' Zeroing the shared transfer number, passage office and transfer id stops the next form
        ' from picking up this transfer's values.
        N_transizione = 0
        Sede_Passaggio = 0
        Id_Transferhq = 0


        N_transizione = 0
        Sede_Passaggio = 0
        Id_Transferhq = 0
        ' Returns to the previous form once the shared values are cleared.
        Back_Form()
    End Sub

End Class
