Partial Module I_PD_Contab
  Public Sub GCAggLgg_Debito()
    Dim T_Indenni As New ADODB.Recordset
    ' Any failing assignment, update or call jumps to Errore_Agg, which undoes the pending rows
    ' so the routine never ends with only one of the two rows written, and passes the error to
    ' GCCommand1_Click, which then posts no credit side.
    On Error GoTo Errore_Agg
    ' The number obtained from AggiornaProgressivoPrimaNota is written into the form and into both
    ' rows, so the two rows of one posting share a single transaction number.
    Dim lTransazione As Double
    ' This flag records whether BeginTrans has run. The error handler rolls back only when it is
    ' set, so a failure in numbering or in the message box, which come before BeginTrans, leaves
    ' nothing to roll back.
    Dim bTransazioneAperta As Boolean = False

    ' This runs before cn.BeginTrans, so it sits outside the transaction that covers the two rows.
    AggiornaProgressivoPrimaNota(lTransazione)


    I_PD.GCNumerotransazione_S.Text = lTransazione


    MsgBox(S_InfoRcdNr() & lTransazione)

    ' The filter idtransazione = 0 only opens a keyset, pessimistically locked recordset on
    ' partitadoppia. Both rows are then added to it with AddNew.
    TblOutput = "select * from partitadoppia where idtransazione =0"
    cn.BeginTrans()
    bTransazioneAperta = True
    rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
    ' This first row books the amount on account PD_ContoD on the deposit side. The second row
    ' mirrors it on PD_ContoAppoggio.
    rrcd4.AddNew()

    rrcd4.Fields("DataTransazione").Value = I_PD.IGCddate.Text
    rrcd4.Fields("DataFattura").Value = I_PD.IGCddate.Text
    rrcd4.Fields("DataReport").Value = I_PD.IGCddate.Text
    rrcd4.Fields("Spunta").Value = 0
    rrcd4.Fields("Correzione").Value = 0
    rrcd4.Fields("ReportLocked").Value = 0
    rrcd4.Fields("EtsLocked").Value = 0
    rrcd4.Fields("definito").Value = 0

    If I_PD.GCCheck3.CheckState = CheckState.Checked Then
      rrcd4.Fields("definito").Value = True
    End If

    rrcd4.Fields("Description").Value = I_PD.GCDescrizione.Text
    rrcd4.Fields("Ref_Nr").Value = ""

    rrcd4.Fields("idconto").Value = PD_ContoD
    rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

    rrcd4.Fields("idContatto").Value = 0

    ' A contact is stored only for accounts that use contacts. A badge account overrides this,
    ' stores PD_BadgeD and resets idContatto to 0.
    If F_UsaContatto(PD_ContoD) = True Then
      rrcd4.Fields("idContatto").Value = PD_ContattoD
    End If

    If F_UsaBadge(PD_ContoD) = True Then
      rrcd4.Fields("Badge").Value = PD_BadgeD
      rrcd4.Fields("idContatto").Value = 0
    End If

    rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)

    rrcd4.Fields("IdValuta").Value = PD_Val

    rrcd4.Fields("importoprelievi").Value = 0
    rrcd4.Fields("europrelievi").Value = 0
    rrcd4.Fields("importodepositi").Value = 0
    rrcd4.Fields("eurodepositi").Value = 0
    ' Currencies above 1001 take the foreign-currency text GCV_Valuta for the importo columns, and
    ' all others take GCV_Euro. The euro columns always take GCV_Euro.
    If PD_Val > 1001 Then
      rrcd4.Fields("importodepositi").Value = I_PD.GCV_Valuta.Text
      rrcd4.Fields("importoprelievi").Value = 0
    Else
      rrcd4.Fields("importodepositi").Value = I_PD.GCV_Euro.Text
      rrcd4.Fields("importoprelievi").Value = 0
    End If
    rrcd4.Fields("eurodepositi").Value = I_PD.GCV_Euro.Text
    rrcd4.Fields("europrelievi").Value = 0

    ' These checks turn negative amounts into positive ones on the opposite side. For example,
    ' GCV_Euro "-50" gives eurodepositi -50, which becomes europrelievi 50 and eurodepositi 0.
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


    rrcd4.Fields("idpagamento").Value = 0
    rrcd4.Fields("idsede").Value = Id_SedeGlobale
    rrcd4.Fields("numerotransazione").Value = lTransazione
    rrcd4.Fields("idProgettoRendiconto").Value = PD_ProgR
    ' Project ids above 10000001 take their competence seat from F_SedeProgetto. Otherwise
    ' PD_SedeCom is used.
    If rrcd4.Fields("idProgettoRendiconto").Value > 10000001 Then
      rrcd4.Fields("idsedecompetenza").Value = F_SedeProgetto(rrcd4.Fields("idProgettoRendiconto").Value)
    Else
      rrcd4.Fields("idsedecompetenza").Value = PD_SedeCom
    End If

    ' The fallback changes the shared PD_SedeAmm itself, so the second row and later callers see
    ' the substituted value.
    If IsNt(PD_SedeAmm) Then PD_SedeAmm = PD_SedeCom
    rrcd4.Fields("idsedeamm").Value = PD_SedeAmm

    On Error GoTo Errore_Agg
    rrcd4.Fields("DValuta").Value = 0
    rrcd4.Fields("AValuta").Value = 0
    ' For currency 1001 the importo columns are overwritten with the already sign-corrected euro
    ' columns, so both pairs end up equal.
    If rrcd4.Fields("IdValuta").Value = 1001 Then
      rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
      rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
    End If
    rrcd4.Fields("DValuta").Value = 0
    rrcd4.Fields("AValuta").Value = 0


    ' This writes the first row. The same open recordset and transaction are then reused for the
    ' second row.
    Cn_rcd1Update(rrcd4)
    rrcd4.AddNew()

    rrcd4.Fields("DataTransazione").Value = I_PD.IGCddate.Text
    rrcd4.Fields("DataFattura").Value = I_PD.IGCddate.Text
    rrcd4.Fields("DataReport").Value = I_PD.IGCddate.Text
    rrcd4.Fields("Spunta").Value = 0
    rrcd4.Fields("Correzione").Value = 0
    rrcd4.Fields("ReportLocked").Value = 0
    rrcd4.Fields("EtsLocked").Value = 0
    rrcd4.Fields("definito").Value = 0

    If I_PD.GCCheck3.CheckState = CheckState.Checked Then
      rrcd4.Fields("definito").Value = True
    End If

    rrcd4.Fields("Description").Value = I_PD.GCDescrizione.Text
    rrcd4.Fields("Ref_Nr").Value = ""

    ' The counter row uses PD_ContoAppoggio and sets no contact. If that account uses badges, it
    ' still receives the first row's badge PD_BadgeD.
    rrcd4.Fields("idconto").Value = PD_ContoAppoggio
    rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

    rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)

    rrcd4.Fields("IdValuta").Value = PD_Val
    If I_PD.GCCheck3.CheckState = CheckState.Checked Then
      rrcd4.Fields("definito").Value = True
    End If

    rrcd4.Fields("idContatto").Value = 0
    If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
      rrcd4.Fields("Badge").Value = PD_BadgeD
      rrcd4.Fields("idContatto").Value = 0
    End If

    rrcd4.Fields("idpagamento").Value = 0

    rrcd4.Fields("importoprelievi").Value = 0
    rrcd4.Fields("europrelievi").Value = 0
    rrcd4.Fields("importodepositi").Value = 0
    rrcd4.Fields("eurodepositi").Value = 0
    ' The amount goes to the withdrawal side here, so the rows balance. For example, euro 100
    ' gives eurodepositi 100 on the first row and europrelievi 100 on the second.
    If PD_Val > 1001 Then
      rrcd4.Fields("importodepositi").Value = 0
      rrcd4.Fields("importoprelievi").Value = I_PD.GCV_Valuta.Text
    Else
      rrcd4.Fields("importodepositi").Value = 0
      rrcd4.Fields("importoprelievi").Value = I_PD.GCV_Euro.Text
    End If
    rrcd4.Fields("europrelievi").Value = I_PD.GCV_Euro.Text
    ' With a negative amount such as -100, europrelievi -100 is swapped to eurodepositi 100. This
    ' mirrors the first row's europrelievi 100.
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


    rrcd4.Fields("idsede").Value = Id_SedeGlobale
    rrcd4.Fields("numerotransazione").Value = lTransazione
    rrcd4.Fields("idProgettoRendiconto").Value = PD_ProgR
    If rrcd4.Fields("idProgettoRendiconto").Value > 10000001 Then
      rrcd4.Fields("idsedecompetenza").Value = F_SedeProgetto(rrcd4.Fields("idProgettoRendiconto").Value)
    Else
      rrcd4.Fields("idsedecompetenza").Value = PD_SedeCom
    End If
    If IsNt(PD_SedeAmm) Then PD_SedeAmm = PD_SedeCom
    rrcd4.Fields("idsedeamm").Value = PD_SedeAmm

    rrcd4.Fields("DValuta").Value = 0
    rrcd4.Fields("AValuta").Value = 0
    If rrcd4.Fields("IdValuta").Value = 1001 Then
      rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
      rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
    End If
    rrcd4.Fields("DValuta").Value = 0
    rrcd4.Fields("AValuta").Value = 0

    Cn_rcd1Update(rrcd4)
    ' The recordset is closed before the commit. The flag is cleared right after, so errors from
    ' the follow-up calls below reach the handler without a rollback and the committed rows
    ' remain.
    rrcd4.Close()
    cn.CommitTrans()
    bTransazioneAperta = False


    I_PD.GCNumerotransazione_S.Text = lTransazione


    ' These follow-up updates run only after a successful commit, keyed by transaction number and
    ' seat.
    P_AggiornaLoco(lTransazione, Id_SedeGlobale)

    AggiornaScadenziari(lTransazione, Id_SedeGlobale, False)


    Exit Sub
Errore_Agg:
    ' The error number and description are saved first, because the cleanup below can reset the
    ' Err object.
    Dim ErrNum As Integer = Err.Number
    Dim ErrDesc As String = Err.Description
    ' A pending AddNew is cancelled before closing, so the unsaved row is discarded rather than
    ' kept.
    If rrcd4.State <> ADODB.ObjectStateEnum.adStateClosed Then
      If rrcd4.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
      rrcd4.Close()
    End If
    If bTransazioneAperta Then cn.RollbackTrans()

    ' The error is raised again with its original number and description, so the caller sees the
    ' first failure and not any error from the cleanup.
    Err.Raise(ErrNum, , ErrDesc)


  End Sub


End Module
