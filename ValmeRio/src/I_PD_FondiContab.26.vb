' Posts an exchange-rate difference as a pair of rows in partitadoppia inside one database
' transaction. It takes the amount from TCOMDifCChanged on the I_PD_Fondi form and the date from
' TCOMIddate. The first row books that amount as a euro withdrawal on the transfer account. The
' second row books it as a euro deposit on PD_ContoDiffC. Both rows share the number d1 from
' AggiornaProgressivoPrimaNota and the rate looked up once for the first row. Any error shows a
' message, cancels the pending row and rolls back both.
Partial Module I_PD_FondiContab

    Public Sub TCOMLggDifferenzaCambio()

        Dim d1 As Double
        Dim TInteresse As Decimal

        ' Only a project id above 10000001 replaces the module-level PD_SedeComDiv. Otherwise its
        ' earlier value is written to both rows.
        If IsNt(PD_ProgR) = False And PD_ProgR > 10000001 Then PD_SedeComDiv = Sede_progetto(PD_ProgR)

        On Error GoTo Trap

        ' d1 is filled before the amount is checked, so a later early exit still leaves the number
        ' shown on the form.
        Call AggiornaProgressivoPrimaNota(d1)

        I_PD_Fondi.TCOMNumTrGc_Dc.Text = d1

        ' These exits happen before BeginTrans, so there is nothing to roll back.
        If IsNumeric(I_PD_Fondi.TCOMDifCChanged.Text) = False Then Exit Sub
        If IsNt(I_PD_Fondi.TCOMDifCChanged.Text) Then Exit Sub

        TblOutput = "select * from partitadoppia where idtransazione =0"
        cn.BeginTrans()
        ' The filter on idtransazione 0 opens a recordset used only for adding. ADO cursor type 1
        ' is keyset and lock type 2 is pessimistic.
        rrcd4.Open(TblOutput, cn, 1, 2)
        rrcd4.AddNew()

        rrcd4!idprogetto = 10000001
        rrcd4!DataTransazione = I_PD_Fondi.TCOMIddate.Text
        rrcd4!DataFattura = I_PD_Fondi.TCOMIddate.Text
        rrcd4!Description = "Differenze cambio"
        rrcd4!Ref_Nr = ""
        rrcd4!idconto = TCOMC_ContoTransfers
        rrcd4!IdGruppo = Conto_Collegato(rrcd4!idconto)
        rrcd4!DataReport = I_PD_Fondi.TCOMIddate.Text
        rrcd4!DataFattura = I_PD_Fondi.TCOMIddate.Text
        rrcd4!idContatto = 0
        rrcd4!eurodepositi = 0
        rrcd4!europrelievi = I_PD_Fondi.TCOMDifCChanged.Text
        rrcd4!importodepositi = 0
        rrcd4!Importoprelievi = 0


        If rrcd4!importodepositi < 0 Then rrcd4!Importoprelievi = rrcd4!importodepositi * -1 : rrcd4!importodepositi = 0
        If rrcd4!Importoprelievi < 0 Then rrcd4!importodepositi = rrcd4!Importoprelievi * -1 : rrcd4!Importoprelievi = 0

        ' A negative amount moves to the opposite column. For example, -12.5 in europrelievi
        ' becomes 12.5 in eurodepositi, and the second row flips the same way, so the pair stays
        ' balanced.
        If rrcd4!eurodepositi < 0 Then rrcd4!europrelievi = rrcd4!eurodepositi * -1 : rrcd4!eurodepositi = 0
        If rrcd4!europrelievi < 0 Then rrcd4!eurodepositi = rrcd4!europrelievi * -1 : rrcd4!europrelievi = 0


        rrcd4!IdValuta = PD_ValCr
        rrcd4!Definito = True
        rrcd4!Spunta = 0
        rrcd4!Correzione = 0
        rrcd4!ReportLocked = 0
        rrcd4!EtsLocked = 0

        rrcd4!idsede = Id_SedeGlobale

        rrcd4!numerotransazione = d1

        rrcd4!IdProgettoRendiconto = PD_ProgRDiv

        rrcd4!IdSedeCompetenza = PD_SedeComDiv

        ' This assigns the shared variable itself, so the default stays in place after the call
        ' returns.
        If IsNt(PD_SedeAmmDiv) Then PD_SedeAmmDiv = PD_SedeComDiv

        rrcd4!IdSedeAmm = PD_SedeAmmDiv

        On Error GoTo Trap

        rrcd4!DValuta = 0
        rrcd4!AValuta = 0

        rrcd4!DValuta = rrcd4!importodepositi * 0
        rrcd4!AValuta = rrcd4!importoprelievi * 0


        ' The rate depends on currency, report date and project. The second row reuses it without
        ' a new lookup.
        TInteresse = F_TassoPd(StringaValuta(rrcd4!IdValuta), rrcd4!DataReport, rrcd4!IdProgettoRendiconto)

        ' The import columns were zeroed above, so both of these come out as zero.
        rrcd4!DareRendiconto = rrcd4!importodepositi * TInteresse
        rrcd4!AvereRendiconto = rrcd4!importoprelievi * TInteresse

        rrcd4!IsoValuta = C_valR
        ' A zero rate raises a division error here, which goes to Trap and rolls back.
        rrcd4!TassoCambio = 1 / TInteresse

        Call Cn_rcd1Update(rrcd4)

        rrcd4.AddNew()

        rrcd4!idprogetto = 10000001
        rrcd4!DataTransazione = I_PD_Fondi.TCOMIddate.Text
        rrcd4!DataFattura = I_PD_Fondi.TCOMIddate.Text
        rrcd4!Description = "Differenze cambio"
        rrcd4!Ref_Nr = ""
        rrcd4!idconto = PD_ContoDiffC
        rrcd4!IdGruppo = Conto_Collegato(rrcd4!idconto)
        rrcd4!DataReport = I_PD_Fondi.TCOMIddate.Text
        rrcd4!DataFattura = I_PD_Fondi.TCOMIddate.Text
        rrcd4!idContatto = 0

        rrcd4!IdValuta = PD_ValCr
        rrcd4!Definito = True
        rrcd4!Spunta = 0
        rrcd4!Correzione = 0
        rrcd4!ReportLocked = 0
        rrcd4!EtsLocked = 0
        rrcd4!importodepositi = 0
        rrcd4!Importoprelievi = 0
        rrcd4!eurodepositi = 0
        rrcd4!europrelievi = 0

        rrcd4!eurodepositi = I_PD_Fondi.TCOMDifCChanged.Text
        rrcd4!europrelievi = 0


        If rrcd4!importodepositi < 0 Then rrcd4!Importoprelievi = rrcd4!importodepositi * -1 : rrcd4!importodepositi = 0
        If rrcd4!Importoprelievi < 0 Then rrcd4!importodepositi = rrcd4!Importoprelievi * -1 : rrcd4!Importoprelievi = 0

        If rrcd4!eurodepositi < 0 Then rrcd4!europrelievi = rrcd4!eurodepositi * -1 : rrcd4!eurodepositi = 0
        If rrcd4!europrelievi < 0 Then rrcd4!eurodepositi = rrcd4!europrelievi * -1 : rrcd4!europrelievi = 0

        rrcd4!idsede = Id_SedeGlobale

        rrcd4!numerotransazione = d1

        rrcd4!IdProgettoRendiconto = PD_ProgRDiv

        rrcd4!IdSedeCompetenza = PD_SedeComDiv

        If IsNt(PD_SedeAmmDiv) Then PD_SedeAmmDiv = PD_SedeComDiv

        rrcd4!IdSedeAmm = PD_SedeAmmDiv

        On Error GoTo Trap

        rrcd4!DValuta = 0
        rrcd4!AValuta = 0

        rrcd4!DValuta = rrcd4!importodepositi * 0
        rrcd4!AValuta = rrcd4!importoprelievi * 0


        rrcd4!DareRendiconto = rrcd4!importodepositi * TInteresse
        rrcd4!AvereRendiconto = rrcd4!importoprelievi * TInteresse

        rrcd4!IsoValuta = C_valR
        rrcd4!TassoCambio = 1 / TInteresse

        rrcd4!Dividi = 1

        rrcd4.Update()
        ' Both rows are committed together, and only here.
        cn.CommitTrans()

        On Error Resume Next

        rrcd4.Close()

        I_PD_Fondi.TCOMNumTrGc_Dc.Text = d1

        ' This runs after the commit and under Resume Next, so a failure here does not undo the
        ' posting.
        Call P_AggiornaLoco(d1, Id_SedeGlobale)

Uscita:
        Exit Sub

Trap:

        MsgBox(Err.Description)
        ' Resume clears the error state before the cleanup runs.
        Resume Annulla
Annulla:
        ' Neither line stays written without the other.
        On Error Resume Next
        ' State 0 means the recordset is closed. When it is open, the pending AddNew is cancelled
        ' before closing.
        If rrcd4.State <> 0 Then rrcd4.CancelUpdate() : rrcd4.Close()
        cn.RollbackTrans()

    End Sub

End Module
