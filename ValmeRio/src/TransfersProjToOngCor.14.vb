' Posts a transfer between two reporting projects as four double-entry rows in the partitadoppia
' table. Aggiorna_Lgg_Sede takes the amounts, date, description, check state and transaction
' numbers from the form's controls. It shares state with the rest of the program through variables
' declared elsewhere, such as the project ids, currencies, sede ids, C_received and Id_Progetto.
' Rows one and two form a withdrawal/deposit pair on the source project under Numerotransazione_C.
' Rows three and four form a second pair on the target project under Numerotransazione_S, using
' the F_ContoTransfers and F_ContoInvii accounts in swapped order. Any runtime error goes to one
' handler that cancels the pending row and reports the message.
Partial Class TransfersProjToOngCor
    Inherits Form

#Disable Warning BC42105 ' La funzione non restituisce mai un valore
#Disable Warning BC42105 ' La funzione non restituisce mai un valore
#Disable Warning BC42105 ' La funzione non restituisce mai un valore
#Disable Warning BC42105 ' La funzione non restituisce mai un valore
    ''' <summary>
    ''' Rows are written only when the two projects differ and the exchange-rate box holds a number.
    ''' The sede variables, C_received and Id_Progetto are assigned before the numeric check, so
    ''' they change even when that check stops the method.
    ''' </summary>
    Private Sub Aggiorna_Lgg_Sede()
        ' When both sides name the same project there is nothing to transfer, so the method
        ' returns before touching any state.
        If C_progetto_Crendiconto_C = C_ProgettoRendiconto Then Exit Sub
        ' From here on, a failing statement jumps to Err_Sede, which reports the error and closes
        ' the recordset.
        On Error GoTo Err_Sede
        ' The sede lookup runs only for ids above 10000001. A null or lower id leaves
        ' C_SedeCompetenza_C (and C_SedeC below) with whatever it already held, and that value
        ' still goes into IdSedeCompetenza.
        If IsNt(C_progetto_Crendiconto_C) = False And C_progetto_Crendiconto_C > 10000001 Then
            C_SedeCompetenza_C = Sede_progetto(C_progetto_Crendiconto_C)
        End If
        If IsNt(C_ProgettoRendiconto) = False And C_ProgettoRendiconto > 10000001 Then
            C_SedeC = Sede_progetto(C_ProgettoRendiconto)
        End If

        ' Captured once and used as the euro amount for rows one, two and four; row three reads
        ' NetTransferred.Text again directly.
        C_received = NetTransferred.Text

        Id_Progetto = C_progetto_Crendiconto_C

        ' This exit comes before the recordset is opened, so no cleanup is needed here.
        If IsNumeric(ExchangeRate_C.Text) = False Then Exit Sub

        Dim num_t As Double
        ' The text is converted to Double; text that cannot be converted raises an error that goes
        ' to Err_Sede before any row is added.
        num_t = Numerotransazione_C.Text
        TblOutput = "select * from partitadoppia where idtransazione =0"
        ' The select only serves to open an updatable keyset recordset with pessimistic locking,
        ' so that AddNew can append rows; all four rows go through this one recordset.
        rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' Row one is the withdrawal on the F_ContoTransfers account, in currency C_ValutaC,
        ' reported on project C_progetto_Crendiconto_C.
        rrcd4.AddNew()
        rrcd4!idprogetto = 10000001
        rrcd4!dataTransazione = Iddate.Text
        rrcd4!dataFattura = Iddate.Text
        rrcd4!Description = Description.Text
        rrcd4!Ref_Nr = ""
        rrcd4!idConto = F_ContoTransfers()


        rrcd4!IdGruppo = Conto_Collegato(rrcd4!idconto)
        rrcd4!DataReport = Iddate.Text
        rrcd4!DataFattura = Iddate.Text
        rrcd4!idContatto = 0
        rrcd4!importodepositi = 0

        ' For currency id 1001 the native amount is left at zero here and filled from the euro
        ' columns further down.
        If C_ValutaC = 1001 Then
            rrcd4!importoprelievi = 0
        Else
            rrcd4!importoprelievi = grossbirr.Text
        End If
        rrcd4!eurodepositi = 0
        rrcd4!europrelievi = C_received
        ' A negative amount is moved to the opposite column as a positive one: importoprelievi =
        ' -50 becomes importodepositi = 50 and importoprelievi = 0. The same four checks are
        ' repeated for every row.
        If rrcd4!importodepositi < 0 Then
            rrcd4!importoprelievi = rrcd4!importodepositi * (-1)
            rrcd4!importodepositi = 0
        End If
        If rrcd4!importoprelievi < 0 Then
            rrcd4!importodepositi = rrcd4!importoprelievi * (-1)
            rrcd4!importoprelievi = 0
        End If
        If rrcd4!eurodepositi < 0 Then
            rrcd4!europrelievi = rrcd4!eurodepositi * (-1)
            rrcd4!eurodepositi = 0
        End If
        If rrcd4!europrelievi < 0 Then
            rrcd4!eurodepositi = rrcd4!europrelievi * (-1)
            rrcd4!europrelievi = 0
        End If
        rrcd4!IdValuta = C_ValutaC
        rrcd4!Spunta = Check2.CheckState
        rrcd4!Definito = True
        rrcd4!Correzione = 0
        rrcd4!idsede = Sede_Passaggio
        rrcd4!numerotransazione = num_t
        rrcd4!idprogettorendiconto = C_progetto_Crendiconto_C
        Id_Progetto = C_progetto_Crendiconto_C
        rrcd4!IdSedeCompetenza = C_SedeCompetenza_C
        ' When C_SedeAmm1 is null it takes this row's competence sede; because the variable is
        ' shared, row two then reuses that value.
        If IsNt(C_SedeAmm1) = True Then C_SedeAmm1 = rrcd4!IdSedeCompetenza
        On Error GoTo Err_Sede
        rrcd4!IdSedeAmm = C_SedeAmm1
        On Error GoTo Err_Sede

        rrcd4!DValuta = 0
        rrcd4!AValuta = 0
        ' This runs after sign normalization, so for currency 1001 the native columns copy the
        ' already normalized euro columns.
        If rrcd4!IdValuta = 1001 Then
            rrcd4!importodepositi = rrcd4!eurodepositi
            rrcd4!importoprelievi = rrcd4!europrelievi
        End If
        rrcd4!DValuta = rrcd4!importodepositi * 0
        rrcd4!AValuta = rrcd4!importoprelievi * 0

        ' Report amounts are the native amounts times F_TassoRendiconto for the row's currency,
        ' report date and project, while TassoCambio holds the reciprocal. With 100 deposited and
        ' a rate of 0.5, DareRendiconto is 50 and TassoCambio is 2.
        rrcd4!DareRendiconto = rrcd4!importodepositi * F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
        rrcd4!AvereRendiconto = rrcd4!importoprelievi * F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
        rrcd4!IsoValuta = F_ValutaIso(F_ValutaReport(rrcd4!idprogettorendiconto))
        rrcd4!TassoCambio = 1 / F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
        rrcd4.Update()


        ' Row two is the matching deposit on the F_ContoInvii account, with the same currency,
        ' project and transaction number as row one.
        rrcd4.AddNew()
        rrcd4!idprogetto = 10000001
        rrcd4!dataTransazione = Iddate.Text
        rrcd4!dataFattura = Iddate.Text
        rrcd4!Description = Description.Text
        rrcd4!Ref_Nr = ""
        rrcd4!idConto = F_ContoInvii()

        rrcd4!IdGruppo = Conto_Collegato(rrcd4!idconto)
        rrcd4!DataReport = Iddate.Text
        rrcd4!DataFattura = Iddate.Text
        rrcd4!idContatto = 0
        rrcd4!IdValuta = C_ValutaC
        rrcd4!Spunta = Check2.CheckState
        rrcd4!Definito = True
        rrcd4!Correzione = 0
        If C_ValutaC = 1001 Then
            rrcd4!importodepositi = 0
        Else
            rrcd4!importodepositi = grossbirr.Text
        End If
        rrcd4!importoprelievi = 0
        rrcd4!eurodepositi = C_received
        rrcd4!europrelievi = 0
        If rrcd4!importodepositi < 0 Then
            rrcd4!importoprelievi = rrcd4!importodepositi * (-1)
            rrcd4!importodepositi = 0
        End If
        If rrcd4!importoprelievi < 0 Then
            rrcd4!importodepositi = rrcd4!importoprelievi * (-1)
            rrcd4!importoprelievi = 0
        End If
        If rrcd4!eurodepositi < 0 Then
            rrcd4!europrelievi = rrcd4!eurodepositi * (-1)
            rrcd4!eurodepositi = 0
        End If
        If rrcd4!europrelievi < 0 Then
            rrcd4!eurodepositi = rrcd4!europrelievi * (-1)
            rrcd4!europrelievi = 0
        End If
        rrcd4!idsede = Sede_Passaggio
        rrcd4!numerotransazione = num_t
        rrcd4!idprogettorendiconto = C_progetto_Crendiconto_C
        Id_Progetto = C_progetto_Crendiconto_C
        rrcd4!IdSedeCompetenza = C_SedeCompetenza_C
        If IsNt(C_SedeAmm1) = True Then C_SedeAmm1 = rrcd4!IdSedeCompetenza
        rrcd4!IdSedeAmm = C_SedeAmm1
        On Error GoTo Err_Sede


        rrcd4!DValuta = 0
        rrcd4!AValuta = 0
        If rrcd4!IdValuta = 1001 Then
            rrcd4!importodepositi = rrcd4!eurodepositi
            rrcd4!importoprelievi = rrcd4!europrelievi
        End If
        rrcd4!DValuta = rrcd4!importodepositi * 0
        rrcd4!AValuta = rrcd4!importoprelievi * 0

        rrcd4!DareRendiconto = rrcd4!importodepositi * F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
        rrcd4!AvereRendiconto = rrcd4!importoprelievi * F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
        rrcd4!IsoValuta = F_ValutaIso(F_ValutaReport(rrcd4!idprogettorendiconto))
        rrcd4!TassoCambio = 1 / F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
        rrcd4.Update()

        ' Rows three and four use this transaction number, together with currency C_ValutaSC,
        ' project C_ProgettoRendiconto and sede C_SedeC.
        num_t = Numerotransazione_S.Text

        ' Row three is the withdrawal on the F_ContoInvii account for the AmountInCurrency amount.
        rrcd4.AddNew()
        rrcd4!idprogetto = 10000001
        rrcd4!dataTransazione = Iddate.Text
        rrcd4!dataFattura = Iddate.Text
        rrcd4!Description = Description.Text
        rrcd4!Ref_Nr = ""
        rrcd4!idConto = F_ContoInvii()

        rrcd4!IdGruppo = Conto_Collegato(rrcd4!idconto)
        rrcd4!DataReport = Iddate.Text
        rrcd4!DataFattura = Iddate.Text
        rrcd4!idContatto = 0
        rrcd4!importodepositi = 0

        If C_ValutaSC = 1001 Then
            rrcd4!importoprelievi = 0
        Else
            rrcd4!importoprelievi = AmountInCurrency.Text
        End If
        rrcd4!eurodepositi = 0
        rrcd4!europrelievi = NetTransferred.Text
        If rrcd4!importodepositi < 0 Then
            rrcd4!importoprelievi = rrcd4!importodepositi * (-1)
            rrcd4!importodepositi = 0
        End If
        If rrcd4!importoprelievi < 0 Then
            rrcd4!importodepositi = rrcd4!importoprelievi * (-1)
            rrcd4!importoprelievi = 0
        End If
        If rrcd4!eurodepositi < 0 Then
            rrcd4!europrelievi = rrcd4!eurodepositi * (-1)
            rrcd4!eurodepositi = 0
        End If
        If rrcd4!europrelievi < 0 Then
            rrcd4!eurodepositi = rrcd4!europrelievi * (-1)
            rrcd4!europrelievi = 0
        End If
        rrcd4!IdValuta = C_ValutaSC
        rrcd4!Spunta = Check2.CheckState
        rrcd4!Definito = True
        rrcd4!Correzione = 0
        rrcd4!idsede = Sede_Passaggio
        rrcd4!numerotransazione = num_t
        rrcd4!idprogettorendiconto = C_ProgettoRendiconto
        Id_Progetto = C_ProgettoRendiconto
        rrcd4!IdSedeCompetenza = C_SedeC
        On Error GoTo Err_Sede
        ' Same null defaulting as for C_SedeAmm1, but with its own variable, so the target side's
        ' administrative sede does not depend on the source side's.
        If IsNt(C_SedeAmm) = True Then C_SedeAmm = rrcd4!IdSedeCompetenza
        rrcd4!IdSedeAmm = C_SedeAmm
        On Error GoTo Err_Sede


        rrcd4!DValuta = 0
        rrcd4!AValuta = 0
        If rrcd4!IdValuta = 1001 Then
            rrcd4!importodepositi = rrcd4!eurodepositi
            rrcd4!importoprelievi = rrcd4!europrelievi
        End If
        rrcd4!DValuta = rrcd4!importodepositi * 0
        rrcd4!AValuta = rrcd4!importoprelievi * 0

        rrcd4!DareRendiconto = rrcd4!importodepositi * F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
        rrcd4!AvereRendiconto = rrcd4!importoprelievi * F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
        rrcd4!IsoValuta = F_ValutaIso(F_ValutaReport(rrcd4!idprogettorendiconto))
        rrcd4!TassoCambio = 1 / F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
        rrcd4.Update()
        ' Row four is the deposit on the F_ContoTransfers account and completes the second pair.
        rrcd4.AddNew()
        rrcd4!idprogetto = 10000001
        rrcd4!dataTransazione = Iddate.Text
        rrcd4!dataFattura = Iddate.Text
        rrcd4!Description = Description.Text
        rrcd4!Ref_Nr = ""
        rrcd4!idConto = F_ContoTransfers()


        rrcd4!IdGruppo = Conto_Collegato(rrcd4!idconto)
        rrcd4!DataReport = Iddate.Text
        rrcd4!DataFattura = Iddate.Text
        rrcd4!idContatto = 0

        rrcd4!IdValuta = C_ValutaSC
        rrcd4!Spunta = Check2.CheckState
        rrcd4!Definito = True
        rrcd4!Correzione = 0
        If C_ValutaSC = 1001 Then
            rrcd4!importodepositi = 0
        Else
            rrcd4!importodepositi = AmountInCurrency.Text
        End If
        rrcd4!importoprelievi = 0
        rrcd4!eurodepositi = C_received
        rrcd4!europrelievi = 0
        If rrcd4!importodepositi < 0 Then
            rrcd4!importoprelievi = rrcd4!importodepositi * (-1)
            rrcd4!importodepositi = 0
        End If
        If rrcd4!importoprelievi < 0 Then
            rrcd4!importodepositi = rrcd4!importoprelievi * (-1)
            rrcd4!importoprelievi = 0
        End If
        If rrcd4!eurodepositi < 0 Then
            rrcd4!europrelievi = rrcd4!eurodepositi * (-1)
            rrcd4!eurodepositi = 0
        End If
        If rrcd4!europrelievi < 0 Then
            rrcd4!eurodepositi = rrcd4!europrelievi * (-1)
            rrcd4!europrelievi = 0
        End If
        rrcd4!idsede = Sede_Passaggio
        rrcd4!numerotransazione = num_t
        rrcd4!idprogettorendiconto = C_ProgettoRendiconto
        Id_Progetto = C_ProgettoRendiconto
        rrcd4!IdSedeCompetenza = C_SedeC
        If IsNt(C_SedeAmm) = True Then C_SedeAmm = rrcd4!IdSedeCompetenza
        rrcd4!IdSedeAmm = C_SedeAmm
        On Error GoTo Err_Sede


        rrcd4!DValuta = 0
        rrcd4!AValuta = 0
        If rrcd4!IdValuta = 1001 Then
            rrcd4!importodepositi = rrcd4!eurodepositi
            rrcd4!importoprelievi = rrcd4!europrelievi
        End If
        rrcd4!DValuta = rrcd4!importodepositi * 0
        rrcd4!AValuta = rrcd4!importoprelievi * 0

        rrcd4!DareRendiconto = rrcd4!importodepositi * F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
        rrcd4!AvereRendiconto = rrcd4!importoprelievi * F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
        rrcd4!IsoValuta = F_ValutaIso(F_ValutaReport(rrcd4!idprogettorendiconto))
        rrcd4!TassoCambio = 1 / F_TassoRendiconto(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!idprogettorendiconto)
        rrcd4.Update()

' Success and error paths both end here, so Close_rrcd runs in either case.
Finestra:
        Close_rrcd()
        Exit Sub
Err_Sede:
        ' Only the row still being edited is cancelled. Rows already passed to Update stay
        ' written, so an error on a later row leaves only part of the set in place.
        If rrcd4.State = ADODB.ObjectStateEnum.adStateOpen AndAlso rrcd4.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
        MsgBox(Err.Description)
        ' Resume clears the error and continues at the shared exit.
        Resume Finestra
    End Sub
#Enable Warning BC42105 ' La funzione non restituisce mai un valore
#Enable Warning BC42105 ' La funzione non restituisce mai un valore
#Enable Warning BC42105 ' La funzione non restituisce mai un valore
#Enable Warning BC42105 ' La funzione non restituisce mai un valore
End Class
