' Records one journal entry as a set of rows in the partitadoppia table, all carrying the number
' RALNrPn and header values taken from the I_PD form and the PD_ module variables. The number is
' advanced and shown first. One keyset recordset then receives four or five rows through repeated
' AddNew/Update. Afterwards the checks and registers are refreshed for that number and
' Id_SedeGlobale. The PD_ account variables and the form's amount fields must be set before the
' call, and any error is shown in a message box by the handler at Errore.
Imports ADODB
Imports System.Management
Imports Microsoft.Win32
Partial Module I_PD_Contab


    ''' <summary>
    ''' Rows are written in this order: PD_ContoD with RALTotaleRit plus RALPagamento as a
    ''' withdrawal, and PD_ContoD again with that total as a deposit. Then PD_ContoBanca with
    ''' RALPagamento as a withdrawal, but only when a payment is present. Then PD_ArrIrpef with
    ''' RALTotaleRit as a withdrawal, and PD_ContoSpese with RALTotCPartite as a deposit. With 30,
    ''' 70 and 100, withdrawals are 100+70+30 and deposits 100+100, both 200.
    ''' </summary>
    Public Sub RALGG_Salvataggio()
        On Error GoTo Errore
        ' The number is updated before any row exists, so the value shown in RALNrmov and in the
        ' message is the one every row below carries.
        AggiornaProgressivoPrimaNota(RALNrPn)
        I_PD.RALNrmov.Text = RALNrPn
        MsgBox(S_InfoRcdNr & RALNrPn)

        Close_rrcd()
        ' The filter only serves to open an updatable keyset cursor for AddNew; no fetched row is
        ' edited.
        TblInput = "Select * from partitadoppia where idtransazione =" & 0

        rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
        rrcd1.AddNew()
        rrcd1!idsede = Id_SedeGlobale
        rrcd1!IdValuta = PD_Val

        rrcd1!numerotransazione = RALNrPn
        rrcd1!idsedecompetenza = PD_SedeCom
        rrcd1!DataTransazione = I_PD.RALData.Text

        rrcd1!dataFattura = I_PD.RALData_report.Text

        rrcd1!Description = PD_Descrizione
        rrcd1!Ref_Nr = I_PD.RALRef_Nr.Text
        rrcd1!DataReport = I_PD.RALData_report.Text 'Data
        ' idprogetto is fixed to 10000001 on every row, whatever the form holds.
        rrcd1!idprogetto = 10000001 'partecipazione al progetto comune
        rrcd1!idContatto = PD_Contatto
        rrcd1!idconto = PD_ContoD
        ' IdGruppo is looked up from the account just stored, so idconto must be assigned first.
        rrcd1!IdGruppo = Conto_Collegato(rrcd1!idconto)
        rrcd1!IdValuta = PD_Val
        rrcd1!IdSedeCompetenza = PD_SedeCom
        rrcd1!idsedeamm = PD_SedeAmm
        rrcd1!idProgettoRendiconto = PD_ProgR
        rrcd1!TassoCambio = 1
        rrcd1!importodepositi = 0
        rrcd1!eurodepositi = 0
        ' Adding 0 forces numeric addition: "30" and "70" give 100 instead of being joined into
        ' "3070". A blank or non-numeric field fails the conversion and jumps to Errore before
        ' this row's Update.
        rrcd1!importoprelievi = I_PD.RALTotaleRit.Text + 0 + (I_PD.RALPagamento.Text + 0)
        ' Cambio takes the currency field, the amount just stored in the row and the report date,
        ' so the importo field must be set before this line.
        rrcd1!europrelievi = Cambio(I_PD.RALDcValuta.Text, rrcd1("importoprelievi"), I_PD.RALData_report.Text)
        ' From here on errors in the field assignments are skipped silently; each Update and the
        ' register updates at the end report through Errore.
        On Error Resume Next
        rrcd1!DValuta = 0
        rrcd1!AValuta = 0

        ' For IdValuta 1001 the importo columns are overwritten with the Cambio results, so both
        ' column pairs hold the same figures.
        If rrcd1!IdValuta = 1001 Then
            rrcd1!importodepositi = rrcd1!eurodepositi
            rrcd1!importoprelievi = rrcd1!europrelievi
        End If
        rrcd1!DValuta = 0
        rrcd1!AValuta = 0


        rrcd1!Aliquota = 0
        rrcd1!QuotaDeduzione = 0
        rrcd1!Definito = 0
        rrcd1!Spunta = 0
        rrcd1!Correzione = 0
        rrcd1!ReportLocked = 0
        rrcd1!EtsLocked = 0
        rrcd1!IdPagamento = 0
        On Error GoTo Errore
        rrcd1.Update()


        ' The second row repeats the first header on the same PD_ContoD account but moves the
        ' total to the deposit side.
        rrcd1.AddNew()
        rrcd1!idsede = Id_SedeGlobale
        rrcd1!IdValuta = PD_Val

        rrcd1!numerotransazione = RALNrPn
        rrcd1!idsedecompetenza = PD_SedeCom
        rrcd1!DataTransazione = I_PD.RALData.Text

        rrcd1!dataFattura = I_PD.RALData_report.Text

        rrcd1!DataReport = I_PD.RALData_report.Text
        rrcd1!Description = PD_Descrizione
        rrcd1!Ref_Nr = I_PD.RALRef_Nr.Text
        rrcd1!idprogetto = 10000001 'partecipazione al progetto comune
        rrcd1!idContatto = PD_Contatto
        rrcd1!idconto = PD_ContoD
        rrcd1!IdGruppo = Conto_Collegato(rrcd1!idconto)
        rrcd1!IdValuta = PD_Val
        rrcd1!IdSedeCompetenza = PD_SedeCom
        rrcd1!idsedeamm = PD_SedeAmm
        rrcd1!idProgettoRendiconto = PD_ProgR
        rrcd1!TassoCambio = 1
        ' This uses the same sum as the first row: 30 and 70 give a deposit of 100, matching the
        ' first row's withdrawal.
        rrcd1!importodepositi = I_PD.RALTotaleRit.Text + 0 + (I_PD.RALPagamento.Text + 0)
        rrcd1!eurodepositi = Cambio(I_PD.RALDcValuta.Text, rrcd1("importodepositi"), I_PD.RALData_report.Text)
        rrcd1!importoprelievi = 0
        rrcd1!europrelievi = 0
        On Error Resume Next
        rrcd1!DValuta = 0
        rrcd1!AValuta = 0
        If rrcd1!IdValuta = 1001 Then
            rrcd1!importodepositi = rrcd1!eurodepositi
            rrcd1!importoprelievi = rrcd1!europrelievi
        End If
        rrcd1!DValuta = 0
        rrcd1!AValuta = 0

        rrcd1!Aliquota = 0
        rrcd1!QuotaDeduzione = 0
        rrcd1!Definito = 0
        rrcd1!Spunta = 0
        rrcd1!Correzione = 0
        rrcd1!ReportLocked = 0
        rrcd1!EtsLocked = 0
        rrcd1!IdPagamento = 0
        On Error GoTo Errore
        rrcd1.Update()
        ' The bank row is written only when IsNt is false for the payment text.
        If Not IsNt(I_PD.RALPagamento.Text) Then
            rrcd1.AddNew()

            rrcd1!idsede = Id_SedeGlobale
            rrcd1!IdValuta = PD_Val
            rrcd1!numerotransazione = RALNrPn
            rrcd1!idsedecompetenza = PD_SedeCom
            rrcd1!DataTransazione = I_PD.RALData.Text
            rrcd1!dataFattura = I_PD.RALData_report.Text

            rrcd1!idconto = PD_ContoBanca
            rrcd1!IdGruppo = Conto_Collegato(rrcd1!idconto)

            ' The contact is zeroed on this row, but its badge is stored when F_UsaBadge flags the
            ' account.
            If F_UsaBadge(rrcd1!idconto) Then
                rrcd1!Badge = F_Badge(PD_Contatto)
            End If
            rrcd1!Description = PD_Descrizione
            rrcd1!Ref_Nr = I_PD.RALRef_Nr.Text
            rrcd1!DataReport = I_PD.RALData_report.Text

            rrcd1!idprogetto = 10000001 'partecipazione al progetto comune
            rrcd1!idContatto = 0
            rrcd1!IdValuta = PD_Val
            rrcd1!IdSedeCompetenza = PD_SedeCom
            rrcd1!idsedeamm = PD_SedeAmm
            rrcd1!idProgettoRendiconto = PD_ProgR

            rrcd1!TassoCambio = 1
            rrcd1!importodepositi = 0
            rrcd1!eurodepositi = 0
            ' Only the payment reaches the bank; the RALTotaleRit part goes to PD_ArrIrpef in the
            ' next row.
            rrcd1!importoprelievi = I_PD.RALPagamento.Text
            rrcd1!europrelievi = Cambio(I_PD.RALDcValuta.Text, rrcd1("importoprelievi"), I_PD.RALData_report.Text)

            rrcd1!Aliquota = 0
            rrcd1!QuotaDeduzione = 0
            rrcd1!DareRendiconto = 0
            rrcd1!AvereRendiconto = 0
            On Error Resume Next
            rrcd1!DValuta = 0
            rrcd1!AValuta = 0
            If rrcd1!IdValuta = 1001 Then
                rrcd1!importodepositi = rrcd1!eurodepositi
                rrcd1!importoprelievi = rrcd1!europrelievi
            End If
            rrcd1!DValuta = 0
            rrcd1!AValuta = 0
            rrcd1!Definito = 0
            rrcd1!Spunta = 0
            rrcd1!Correzione = 0
            rrcd1!ReportLocked = 0
            rrcd1!EtsLocked = 0
            rrcd1!IdPagamento = 0
            On Error GoTo Errore
            rrcd1.Update()
        End If

        ' The fourth row books RALTotaleRit as a withdrawal on PD_ArrIrpef, with the same badge
        ' rule as the bank row.
        rrcd1.AddNew()
        rrcd1!idsede = Id_SedeGlobale
        rrcd1!IdValuta = PD_Val
        rrcd1!numerotransazione = RALNrPn
        rrcd1!idsedecompetenza = PD_SedeCom
        rrcd1!DataTransazione = I_PD.RALData.Text
        rrcd1!dataFattura = I_PD.RALData_report.Text

        rrcd1!idconto = PD_ArrIrpef
        rrcd1!IdGruppo = Conto_Collegato(rrcd1!idconto)

        If F_UsaBadge(rrcd1!idconto) Then
            rrcd1!Badge = F_Badge(PD_Contatto)
        End If
        rrcd1!Description = PD_Descrizione

        rrcd1!Ref_Nr = I_PD.RALRef_Nr.Text
        rrcd1!DataReport = I_PD.RALData_report.Text
        rrcd1!idprogetto = 10000001
        rrcd1!idContatto = 0
        rrcd1!IdValuta = PD_Val
        rrcd1!IdSedeCompetenza = PD_SedeCom
        rrcd1!idsedeamm = PD_SedeAmm
        rrcd1!idProgettoRendiconto = PD_ProgR


        rrcd1!TassoCambio = 1
        rrcd1!importodepositi = 0
        rrcd1!eurodepositi = 0
        rrcd1!importoprelievi = I_PD.RALTotaleRit.Text
        rrcd1!europrelievi = Cambio(I_PD.RALDcValuta.Text, rrcd1("importoprelievi"), I_PD.RALData_report.Text)

        rrcd1!Aliquota = 0
        rrcd1!QuotaDeduzione = 0
        rrcd1!DareRendiconto = 0
        rrcd1!AvereRendiconto = 0
        On Error Resume Next
        rrcd1!DValuta = 0
        rrcd1!AValuta = 0
        If rrcd1!IdValuta = 1001 Then
            rrcd1!importodepositi = rrcd1!eurodepositi
            rrcd1!importoprelievi = rrcd1!europrelievi
        End If
        rrcd1!DValuta = 0
        rrcd1!AValuta = 0
        rrcd1!Definito = 0
        rrcd1!Spunta = 0
        rrcd1!Correzione = 0
        rrcd1!ReportLocked = 0
        rrcd1!EtsLocked = 0
        rrcd1!IdPagamento = 0
        On Error GoTo Errore
        rrcd1.Update()
        rrcd1.AddNew()
        rrcd1!idsede = Id_SedeGlobale
        rrcd1!IdValuta = PD_Val
        rrcd1!numerotransazione = RALNrPn
        rrcd1!idsedecompetenza = PD_SedeCom
        rrcd1!DataTransazione = I_PD.RALData.Text
        rrcd1!dataFattura = I_PD.RALData_report.Text
        rrcd1!idconto = PD_ContoSpese
        ' This lookup uses PD_ContoSpese directly, the same value just stored in idconto.
        rrcd1!IdGruppo = Conto_Collegato(PD_ContoSpese)
        rrcd1!Description = PD_Descrizione
        rrcd1!Ref_Nr = I_PD.RALRef_Nr.Text
        rrcd1!DataReport = I_PD.RALData_report.Text   'data operazione
        rrcd1!idprogetto = 10000001 'partecipazione al progetto comune
        rrcd1!idContatto = 0
        rrcd1!IdValuta = PD_Val
        rrcd1!IdSedeCompetenza = PD_SedeCom
        rrcd1!idsedeamm = PD_SedeAmm
        rrcd1!idProgettoRendiconto = PD_ProgR


        rrcd1!TassoCambio = 1
        ' The rows balance when this total equals RALTotaleRit plus RALPagamento: with 30 and 70
        ' it must be 100.
        rrcd1!importodepositi = I_PD.RALTotCPartite.Text
        rrcd1!eurodepositi = Cambio(I_PD.RALDcValuta.Text, rrcd1("importodepositi"), I_PD.RALData_report.Text)

        rrcd1!importoprelievi = 0
        rrcd1!europrelievi = 0
        rrcd1!Aliquota = 0
        rrcd1!QuotaDeduzione = 0
        rrcd1!DareRendiconto = 0
        rrcd1!AvereRendiconto = 0
        On Error Resume Next
        rrcd1!DValuta = 0
        rrcd1!AValuta = 0
        If rrcd1!IdValuta = 1001 Then
            rrcd1!importodepositi = rrcd1!eurodepositi
            rrcd1!importoprelievi = rrcd1!europrelievi
        End If
        rrcd1!DValuta = 0
        rrcd1!AValuta = 0
        rrcd1!Definito = 0
        rrcd1!Spunta = 0
        rrcd1!Correzione = 0
        rrcd1!ReportLocked = 0
        rrcd1!EtsLocked = 0
        rrcd1!IdPagamento = 0
        On Error GoTo Errore
        rrcd1.Update()

        ' The follow-up calls below take only the number and the sede, not this recordset.
        rrcd1.Close()


        ' These run in this order, and only after every row is stored; an error in any of them
        ' still reaches Errore.
        ControllaQuadraturaReg(Id_SedeGlobale, RALNrPn)
        P_AggiornaLoco(RALNrPn, Id_SedeGlobale)
        P_AggiornaNrPr(RALNrPn, Id_SedeGlobale)
        AggiornaScadenziari(RALNrPn, Id_SedeGlobale, False)

        ' Exit Sub keeps the normal path out of the handler.
        Exit Sub
Errore:
        ' The handler skips the register updates, and it does not remove rows already stored by an
        ' earlier Update.
        MsgBox(Err.Description)
        ' A row left pending would keep rrcd1 from closing, and the next entry from opening it.
        If (rrcd1.State And ObjectStateEnum.adStateOpen) <> 0 Then
            If rrcd1.EditMode <> EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
        Exit Sub

    End Sub
End Module
