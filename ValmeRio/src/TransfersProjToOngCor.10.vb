' Records a currency-exchange difference as a pair of balancing double-entry lines in
' partitadoppia, and handles two events of the same transfer form. Aggiorna_LggDiffCambi reads the
' amount from DiffCambioCambiati and picks or reuses a transaction number and site. It then writes
' both lines in one database transaction, or deletes lines when the box is empty. It relies on
' shared state: the connection cn, the recordset rrcd4, Sede_Passaggio and the project and site
' variables, and it sets salvataggio_pn only after a commit. Closing the form resets the transfer
' identifiers, and entering the gross box fills empty amount boxes with zero.
Option Strict Off
Option Explicit On
Imports ADODB
Partial Friend Class TransfersProjToOngCor
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes, replaces or removes the exchange-difference pair for the transaction number shown in
    ''' Numerotransazione_D, using the site held in Sede_Passaggio.
    ''' </summary>
    Private Sub Aggiorna_LggDiffCambi()
        Dim Numerotransazione_DP As Double
        ' InTrans is True only between BeginTrans and CommitTrans, so the error handler rolls back
        ' only when a transaction is really open.
        Dim InTrans As Boolean

        ' A failing statement, other than a currency field, or a failing Update shows its error
        ' and ends the save before it is counted as done; a line already written is rolled back.
        On Error GoTo ERR_Renamed
        ' Only project ids strictly above 10000001 look up their own competence site. Otherwise
        ' C_SedeCompetenza_C keeps whatever value it already holds.
        If Not IsNt(C_progetto_Crendiconto_C) And C_progetto_Crendiconto_C > 10000001 Then
            C_SedeCompetenza_C = Sede_progetto(C_progetto_Crendiconto_C)
        End If
        ' Non-numeric text, other than an empty box, leaves the stored lines untouched and writes nothing.
        If Not IsNumeric(DiffCambioCambiati.Text) And Not IsNt(DiffCambioCambiati.Text) Then Exit Sub

        ' An empty box means no difference, so existing lines are deleted and nothing is written.
        ' This needs both a number and a site.
        If IsNt(DiffCambioCambiati.Text) Then
            If Not IsNt(Numerotransazione_D.Text) And Not IsNt(Sede_Passaggio) Then
                ' This delete has no description filter, so every line with this number and site
                ' goes, not only the exchange-difference pair.
                sql = "delete from partitadoppia where numerotransazione = " & Val(Numerotransazione_D.Text) & " and idsede = " & Sede_Passaggio
                cn.Execute(sql)
            End If
        Else
' Jump target used when the number is still empty after the block below.
while0:
            If IsNt(Numerotransazione_D.Text) Then
                ' For a site other than the global one, the number already held in
                ' Numerotransazione_C is reused. If that box is empty, the save stops here.
                If Sede_Passaggio <> Id_SedeGlobale Then
                    If IsNt(Val(Numerotransazione_C.Text)) Then Exit Sub
                    Numerotransazione_DP = CDbl(Numerotransazione_C.Text)
                    Numerotransazione_D.Text = Numerotransazione_DP

                    Sede_PassaggioT = Sede_Passaggio
                Else
                    ' For the global site a new progressive number is requested. The value in
                    ' Numerotransazione_DP after this call is shown to the user and stamped on
                    ' both lines.
                    AggiornaProgressivoPrimaNota(Numerotransazione_DP)
                    Numerotransazione_D.Text = Numerotransazione_DP
                    MsgBox(S_InfoRcdNr & Numerotransazione_DP)
                    Sede_PassaggioT = Id_SedeGlobale
                End If
            Else
                ' An existing number is reused, and its old exchange-difference lines are deleted
                ' first. Saving again therefore replaces the pair instead of adding a second one.
                Numerotransazione_DP = CDbl(Numerotransazione_D.Text)
                Sede_PassaggioT = Sede_Passaggio
                sql = "delete from partitadoppia where numerotransazione = " & Numerotransazione_DP & " and idsede = " & Sede_PassaggioT & " and description = 'Differenze cambio'"
                cn.Execute(sql)
            End If
            ' Loops back until a number is obtained. On the next pass Numerotransazione_D already
            ' holds the value written above, so the reuse branch is taken.
            If IsNt(Numerotransazione_DP) Then GoTo while0


            ' The query serves only to get an updatable keyset cursor on partitadoppia. Rows are
            ' added with AddNew and never read.
            TblOutput = "select * from partitadoppia where idtransazione =0"
            ' The transaction starts before the recordset opens, so both lines are committed
            ' together or not at all.
            cn.BeginTrans()
            InTrans = True
            rrcd4.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


            ' First line: the amount on the withdrawal side of the account returned by
            ' F_ProgettiDebiti_V_Ong.
            rrcd4.AddNew()
            rrcd4.Fields("idprogetto").Value = 10000001
            rrcd4.Fields("dataTransazione").Value = Iddate.Text
            rrcd4.Fields("dataFattura").Value = Iddate.Text
            rrcd4.Fields("Description").Value = "Differenze cambio"
            rrcd4.Fields("Ref_Nr").Value = ""
            rrcd4.Fields("idconto").Value = F_ProgettiDebiti_V_Ong()
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("DataReport").Value = Iddate.Text
            rrcd4.Fields("DataFattura").Value = Iddate.Text
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = DiffCambioCambiati.Text
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            ' Any negative amount moves to the opposite side as a positive value. For example, a
            ' box value of -12.5 first goes to europrelievi, then becomes eurodepositi 12.5 with
            ' europrelievi 0. The importo checks see only zeros here.
            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
                rrcd4.Fields("importodepositi").Value = 0
            End If
            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
                rrcd4.Fields("importoprelievi").Value = 0
            End If
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
                rrcd4.Fields("eurodepositi").Value = 0
            End If
            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
                rrcd4.Fields("europrelievi").Value = 0
            End If
            ' VB names ignore case, so c_valutac is the same variable as C_ValutaC used on the
            ' second line.
            rrcd4.Fields("IdValuta").Value = c_valutac
            rrcd4.Fields("Spunta").Value = Check2.CheckState
            rrcd4.Fields("Definito").Value = True
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("idsede").Value = Sede_PassaggioT
            rrcd4.Fields("numerotransazione").Value = Numerotransazione_DP
            rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C
            rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza_C
            ' The fallback is stored back into C_SedeAmm1, so later saves reuse the competence
            ' site as the administrative site.
            If IsNt(C_SedeAmm1) Then C_SedeAmm1 = C_SedeCompetenza_C
            rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm1
            ' From here to the Update, a failing assignment or rate lookup is skipped. The line is
            ' still saved, with that field left unset.
            On Error Resume Next
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            ' Only for currency 1001 are the currency amounts copied from the euro amounts. For
            ' other currencies they stay 0, so Darerendiconto and AvereRendiconto come out as 0.
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If
            ' Multiplying by 0 always stores 0 in DValuta and AValuta.
            rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
            ' Report amounts are the currency amounts times the project's report rate for the
            ' line's currency and date. TassoCambio stores the reciprocal of that rate.
            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
            rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
            rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
            On Error GoTo ERR_Renamed
            rrcd4.Update()

            ' Second line: the same amount on the deposit side of C_ContoDiffC. With a box value
            ' of 25, line one has europrelievi 25 and this line has eurodepositi 25, so the pair
            ' balances.
            rrcd4.AddNew()
            rrcd4.Fields("idprogetto").Value = 10000001
            rrcd4.Fields("dataTransazione").Value = Iddate.Text
            rrcd4.Fields("dataFattura").Value = Iddate.Text
            rrcd4.Fields("Description").Value = "Differenze cambio"
            rrcd4.Fields("Ref_Nr").Value = ""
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
            rrcd4.Fields("importodepositi").Value = 0
            ' The sign swap below mirrors the first line. A negative value therefore lands on
            ' europrelievi here and on eurodepositi there.
            rrcd4.Fields("eurodepositi").Value = DiffCambioCambiati.Text
            rrcd4.Fields("europrelievi").Value = 0
            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
                rrcd4.Fields("importodepositi").Value = 0
            End If
            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
                rrcd4.Fields("importoprelievi").Value = 0
            End If
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
                rrcd4.Fields("eurodepositi").Value = 0
            End If
            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
                rrcd4.Fields("europrelievi").Value = 0
            End If
            rrcd4.Fields("idsede").Value = Sede_PassaggioT
            rrcd4.Fields("numerotransazione").Value = Numerotransazione_DP
            rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C
            rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza_C
            If IsNt(C_SedeAmm1) Then C_SedeAmm1 = C_SedeCompetenza_C
            rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm1
            On Error Resume Next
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
            On Error GoTo ERR_Renamed
            rrcd4.Update()
            ' Both Updates succeeded, so the pair becomes permanent together. Only after that is
            ' the number shown and salvataggio_pn set.
            cn.CommitTrans()
            InTrans = False
            Numerotransazione_D.Text = Numerotransazione_DP

            salvataggio_pn = True
        End If
L1:
        Exit Sub
ERR_Renamed: 
        ' A pending AddNew is cancelled before rollback, so a half-filled row is not left in the
        ' cursor.
        If rrcd4.State = ADODB.ObjectStateEnum.adStateOpen AndAlso rrcd4.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
        If InTrans Then cn.RollbackTrans() : InTrans = False
        MsgBox(Err.Description)
        ' Resuming at L1 ends the method once the error is handled, leaving salvataggio_pn
        ' unchanged.
        Resume L1

    End Sub

    ''' <summary>
    ''' Clears the transfer state shared with other code, so a later opening does not act on this
    ''' transfer's number, site or id.
    ''' </summary>
    Private Sub TransfersProjToOngCor_FormClosed(eventSender As Object, eventArgs As FormClosedEventArgs) Handles Me.FormClosed
        ' Errors are ignored here, so a failing reset still lets Back_Form run.
        On Error Resume Next
        N_transizione = 0
        Sede_Passaggio = 0

        Id_Transferhq = 0

        Back_Form()
    End Sub


    Private Sub Grossbirr_Enter(eventSender As Object, eventArgs As EventArgs) Handles grossbirr.Enter

        ' Each empty amount box gets zero formatted with two decimals, so later numeric checks see
        ' a number rather than an empty box.
        If IsNt(NetTransferred.Text) Then NetTransferred.Text = FormatNumber(0, 2)

        If IsNt(CambiatiInforEuro.Text) Then CambiatiInforEuro.Text = FormatNumber(0, 2)

        If IsNt(DiffCambioCambiati.Text) Then DiffCambioCambiati.Text = FormatNumber(0, 2)

        ' The gross amount defaults to AmountInCurrency when that is numeric, otherwise to zero.
        ' For example, 1234.5 becomes 1234.50, with the current culture's separators.
        If IsNt(grossbirr.Text) Then grossbirr.Text = FormatNumber(IIf(IsNumeric(AmountInCurrency.Text), AmountInCurrency.Text, 0), 2)

        ' For currency 1001 the euro box always copies the net box, overwriting what it held. This
        ' runs after the net box has been defaulted.
        If C_ValutaC = 1001 Then CambiatiInforEuro.Text = NetTransferred.Text

        ' Selecting all the text lets typing replace the default value instead of appending to it.
        With grossbirr
            .Select(0, Len(.Text))
        End With
    End Sub

End Class
