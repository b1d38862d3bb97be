' Posts a closing transfer of one balance as two linked double-entry transactions. The first pair
' puts importo and Euro on the deposit side of the source account taken from rrcd0 and on the
' withdrawal side of a transitory account. The second pair reverses those directions but books
' both legs under the office, administrative office and currency passed in. Each leg is added to
' the shared recordset rrcd4, has every negative amount moved to the opposite column, is priced
' into the report currency and is passed to Cn_rcd1Update. The two transaction numbers are then
' tied together in partitadoppiaCollegate through rrcd1.
Imports System.Data.DataTable
Imports System.Data.Odbc
Imports System.Data.SqlClient
Partial Class ChiusuraPatrimonialiC
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' C_Sede, C_SedeAmm and C_Valuta are only read here, despite being ByRef, and they apply only
    ''' to the second pair. Callers must first position rrcd0 on the source row, open rrcd4, and
    ''' fill importo, Euro, DataReg and Descrizione, because every leg reads them.
    ''' </summary>
    Private Sub ChiudiAEuro(ByRef C_Sede As Double, ByRef C_SedeAmm As Double, ByRef C_Valuta As Double)

        Dim Reg1 As ADODB.Recordset
        Dim Reg2 As ADODB.Recordset
        Dim Reg3 As ADODB.Recordset
        Dim Reg4 As ADODB.Recordset

        ' A missing Euro amount stops the closing before any numbering or row is written. A Euro
        ' of zero still goes ahead and posts zero-value legs.
        If IsNothing.IsNt(Euro) Then Exit Sub

        ' Numbering for the first pair: both of its legs read iii after this call, so they share
        ' one transaction number.
        ErrorHandling.AggiornaProgressivoPrimaNota(iii)

        Nr_Record.Text = iii

        Sede_Passaggio = Identificasede.Id_SedeGlobale

        ' Inizio is filled only while it is still empty, so across repeated calls it keeps the
        ' first transaction number of the run while Fine follows the latest one.
        If IsNothing.IsNt(Inizio) Then
            Inizio = iii
        End If
        Fine = iii
        ' Kept so the link record written at the end can point back to the first transaction.
        N_TransL1 = iii
        ' Momentaneo
        Reg4 = rrcd4
        ' Reg4 is the same recordset object as rrcd4, so this AddNew creates the row that the
        ' later rrcd4 lines finish and save. This first leg uses the source account with its
        ' group, offices, report project and currency copied from rrcd0.
        Reg4.AddNew()
        Reg4.Fields("idsede").Value = Identificasede.Id_SedeGlobale
        Reg4.Fields("numerotransazione").Value = iii
        Reg4.Fields("dataTransazione").Value = DataReg.Text
        Reg4.Fields("DataReport").Value = DataReg.Text
        Reg4.Fields("Description").Value = Descrizione.Text
        Reg4.Fields("Ref_Nr").Value = ""

        Reg4.Fields("idconto").Value = rrcd0.Fields("idconto").Value
        Reg4.Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value

        Reg4.Fields("idContatto").Value = 0

        ' The badge is copied only for accounts that use badges; otherwise the field is left
        ' unset.
        If ValutaIdeale.F_UsaBadge(Reg4.Fields("idconto").Value) = True Then
            Reg4.Fields("Badge").Value = rrcd0.Fields("Badge").Value
        End If

        ' The contact is carried over only when rrcd0 has one and the account keeps a registry;
        ' otherwise the 0 set above stays. And evaluates both sides, so F_Anagrafica is called
        ' even when the contact is empty.
        If IsNothing.IsNt(rrcd0.Fields("idContatto").Value) = False And Funzioni_leggi_conto_fornitori.F_Anagrafica(Reg4.Fields("idconto").Value) = True Then
            Reg4.Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
        End If
        Reg4.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
        Reg4.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value

        ' The project is derived from the account, while the report project just below is copied
        ' from rrcd0.
        Reg4.Fields("idprogetto").Value = Funzioni_base.Progetto_Collegato(Reg4.Fields("idconto").Value)

        Reg4.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value


        Reg4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value

        ' Definito gets -1, the Visual Basic value of True. The four amount columns are cleared
        ' before the real amounts are written.
        Reg4.Fields("Spunta").Value = 0
        Reg4.Fields("Correzione").Value = 0
        Reg4.Fields("Definito").Value = -1
        Reg4.Fields("importodepositi").Value = 0
        Reg4.Fields("importoprelievi").Value = 0
        Reg4.Fields("eurodepositi").Value = 0
        Reg4.Fields("europrelievi").Value = 0


        ' The first leg carries both amounts on the deposit side.
        Reg4.Fields("importodepositi").Value = importo
        Reg4.Fields("importoprelievi").Value = 0
        Reg4.Fields("eurodepositi").Value = Euro
        Reg4.Fields("europrelievi").Value = 0

        ' These four checks move any negative amount to the opposite column as a positive value,
        ' so every column ends at zero or above. Example: Euro = -120 gives eurodepositi -120,
        ' which the second check turns into europrelievi 120 with eurodepositi 0.
        If Reg4.Fields("europrelievi").Value < 0 Then
            Reg4.Fields("eurodepositi").Value = Reg4.Fields("europrelievi").Value * -1
            Reg4.Fields("europrelievi").Value = 0
        End If

        If Reg4.Fields("eurodepositi").Value < 0 Then
            Reg4.Fields("europrelievi").Value = Reg4.Fields("eurodepositi").Value * -1
            Reg4.Fields("eurodepositi").Value = 0
        End If

        If Reg4.Fields("importoprelievi").Value < 0 Then
            Reg4.Fields("importodepositi").Value = Reg4.Fields("importoprelievi").Value * -1
            Reg4.Fields("importoprelievi").Value = 0
        End If

        If Reg4.Fields("importodepositi").Value < 0 Then
            Reg4.Fields("importoprelievi").Value = Reg4.Fields("importodepositi").Value * -1
            Reg4.Fields("importodepositi").Value = 0
        End If

        ' Only the alias is dropped; rrcd4 still sits on the new row, which the following lines
        ' complete.
        Reg4 = Nothing

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        ' For currency 1001 the currency columns are overwritten with the euro columns, so importo
        ' is ignored for that currency and the Euro figures drive the report conversion below.
        If rrcd4.Fields("IdValuta").Value = 1001 Then

            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value

        End If

        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0


        With rrcd4


            ' Each currency column is multiplied by the rate F_TassoRendiconto returns for the
            ' row's currency, report date and report project, and TassoCambio stores the
            ' reciprocal of that rate. Example: importodepositi 200 at a rate of 0.8 gives
            ' Darerendiconto 160, AvereRendiconto 0 and TassoCambio 1.25.
            .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * Funzioni_Tassi_Di_cambio.F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
            .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * Funzioni_Tassi_Di_cambio.F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
            ' IsoValuta is the ISO code of the report project's currency, not of the row's own
            ' IdValuta.
            .Fields("IsoValuta").Value = ValutaIdeale.F_ValutaIso(ValutaIdeale.F_ValutaReport(.Fields("idprogettorendiconto").Value))

            .Fields("TassoCambio").Value = 1 / Funzioni_Tassi_Di_cambio.F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)

        End With

        ' The leg is handed over only after every field, including the report amounts, has been
        ' filled.
        Cn_rcd1Update(rrcd4)

        Reg1 = rrcd4
        ' Second leg of the first transaction. It has the same number iii but uses the transitory
        ' account and puts importo and Euro on the withdrawal side, so it balances the first leg.
        Reg1.AddNew()
        Reg1.Fields("idsede").Value = Identificasede.Id_SedeGlobale
        Reg1.Fields("numerotransazione").Value = iii
        Reg1.Fields("dataTransazione").Value = DataReg.Text
        Reg1.Fields("DataReport").Value = DataReg.Text
        Reg1.Fields("Description").Value = Descrizione.Text
        Reg1.Fields("Ref_Nr").Value = ""
        Reg1.Fields("idContatto").Value = 0

        ' A CheckState of 0 selects F_IdContoTransitorio and any other state selects
        ' F_IdContoTransitorioE. The third leg repeats this choice, so both pairs pass through the
        ' same transitory account.
        If Check2.CheckState = 0 Then
            Reg1.Fields("idconto").Value = Funzioni_leggi_conto_fornitori.F_IdContoTransitorio()
        Else
            Reg1.Fields("idconto").Value = Funzioni_leggi_conto_fornitori.F_IdContoTransitorioE()
        End If

        ' The group and project come from the chosen transitory account rather than from rrcd0.
        Reg1.Fields("IdGruppo").Value = Funzioni_base.Conto_Collegato(Reg1.Fields("idconto").Value)

        Reg1.Fields("idprogetto").Value = Funzioni_base.Progetto_Collegato(Reg1.Fields("idconto").Value)

        If ValutaIdeale.F_UsaBadge(Reg1.Fields("idconto").Value) = True Then
            Reg1.Fields("Badge").Value = rrcd0.Fields("Badge").Value
        End If

        Reg1.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value

        Reg1.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
        Reg1.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
        ' The offices and currency still come from rrcd0, so this whole pair stays in the source
        ' office and currency.
        Reg1.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value


        Reg1.Fields("Spunta").Value = 0
        Reg1.Fields("Correzione").Value = 0
        Reg1.Fields("Definito").Value = -1
        Reg1.Fields("importodepositi").Value = 0
        Reg1.Fields("importoprelievi").Value = 0
        Reg1.Fields("eurodepositi").Value = 0
        Reg1.Fields("europrelievi").Value = 0


        Reg1.Fields("importodepositi").Value = 0
        Reg1.Fields("importoprelievi").Value = importo
        Reg1.Fields("eurodepositi").Value = 0
        Reg1.Fields("europrelievi").Value = Euro

        ' The same normalisation applies: Euro = 75 stays as europrelievi 75, while Euro = -75
        ' ends as eurodepositi 75.
        If Reg1.Fields("europrelievi").Value < 0 Then
            Reg1.Fields("eurodepositi").Value = Reg1.Fields("europrelievi").Value * -1
            Reg1.Fields("europrelievi").Value = 0
        End If

        If Reg1.Fields("eurodepositi").Value < 0 Then
            Reg1.Fields("europrelievi").Value = Reg1.Fields("eurodepositi").Value * -1
            Reg1.Fields("eurodepositi").Value = 0
        End If

        If Reg1.Fields("importoprelievi").Value < 0 Then
            Reg1.Fields("importodepositi").Value = Reg1.Fields("importoprelievi").Value * -1
            Reg1.Fields("importoprelievi").Value = 0
        End If

        If Reg1.Fields("importodepositi").Value < 0 Then
            Reg1.Fields("importoprelievi").Value = Reg1.Fields("importodepositi").Value * -1
            Reg1.Fields("importodepositi").Value = 0
        End If

        Reg1 = Nothing

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        If rrcd4.Fields("IdValuta").Value = 1001 Then

            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value

        End If

        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

        With rrcd4

            .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * Funzioni_Tassi_Di_cambio.F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
            .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * Funzioni_Tassi_Di_cambio.F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
            .Fields("IsoValuta").Value = ValutaIdeale.F_ValutaIso(ValutaIdeale.F_ValutaReport(.Fields("idprogettorendiconto").Value))

            .Fields("TassoCambio").Value = 1 / Funzioni_Tassi_Di_cambio.F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)

        End With

        Cn_rcd1Update(rrcd4)


        ' Numbering for the second pair: the next two legs read iii after this call and form the
        ' second transaction. Inizio and Fine are kept the same way as for the first pair.
        ErrorHandling.AggiornaProgressivoPrimaNota(iii)

        Nr_Record.Text = iii

        Sede_Passaggio = Identificasede.Id_SedeGlobale


        If IsNothing.IsNt(Inizio) Then
            Inizio = iii
        End If
        Fine = iii

        Reg2 = rrcd4
        ' Third leg: the transitory account again, now on the deposit side. It offsets the second
        ' leg's withdrawal but is booked under the office, administrative office and currency
        ' passed in.
        Reg2.AddNew()
        Reg2.Fields("idsede").Value = Identificasede.Id_SedeGlobale
        Reg2.Fields("numerotransazione").Value = iii
        Reg2.Fields("dataTransazione").Value = DataReg.Text
        Reg2.Fields("DataReport").Value = DataReg.Text
        Reg2.Fields("Description").Value = Descrizione.Text
        Reg2.Fields("Ref_Nr").Value = ""
        If Check2.CheckState = 0 Then
            Reg2.Fields("idconto").Value = Funzioni_leggi_conto_fornitori.F_IdContoTransitorio()
        Else
            Reg2.Fields("idconto").Value = Funzioni_leggi_conto_fornitori.F_IdContoTransitorioE()
        End If
        Reg2.Fields("IdGruppo").Value = Funzioni_base.Conto_Collegato(Reg2.Fields("idconto").Value)
        Reg2.Fields("idContatto").Value = 0

        If ValutaIdeale.F_UsaBadge(Reg2.Fields("idconto").Value) = True Then
            Reg2.Fields("Badge").Value = rrcd0.Fields("Badge").Value
        End If

        Reg2.Fields("idprogetto").Value = Funzioni_base.Progetto_Collegato(Reg2.Fields("idconto").Value)

        Reg2.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value


        ' From here on the parameters replace the rrcd0 offices and currency, which is what moves
        ' the balance to the target office and currency.
        Reg2.Fields("IdSedeCompetenza").Value = C_Sede
        Reg2.Fields("IdSedeAmm").Value = C_SedeAmm
        Reg2.Fields("IdValuta").Value = C_Valuta

        Reg2.Fields("Spunta").Value = 0
        Reg2.Fields("Correzione").Value = 0
        Reg2.Fields("Definito").Value = -1
        Reg2.Fields("importodepositi").Value = 0
        Reg2.Fields("importoprelievi").Value = 0
        Reg2.Fields("eurodepositi").Value = 0
        Reg2.Fields("europrelievi").Value = 0


        ' For currency 1001, importodepositi stays 0 here and the 1001 branch below fills it from
        ' eurodepositi. Example: C_Valuta 1001 and Euro 90 give importodepositi 90, whatever
        ' importo holds.
        If C_Valuta <> 1001 Then
            Reg2.Fields("importodepositi").Value = importo
        End If
        Reg2.Fields("importoprelievi").Value = 0
        Reg2.Fields("eurodepositi").Value = Euro
        Reg2.Fields("europrelievi").Value = 0


        If Reg2.Fields("europrelievi").Value < 0 Then
            Reg2.Fields("eurodepositi").Value = Reg2.Fields("europrelievi").Value * -1
            Reg2.Fields("europrelievi").Value = 0
        End If

        If Reg2.Fields("eurodepositi").Value < 0 Then
            Reg2.Fields("europrelievi").Value = Reg2.Fields("eurodepositi").Value * -1
            Reg2.Fields("eurodepositi").Value = 0
        End If

        If Reg2.Fields("importoprelievi").Value < 0 Then
            Reg2.Fields("importodepositi").Value = Reg2.Fields("importoprelievi").Value * -1
            Reg2.Fields("importoprelievi").Value = 0
        End If

        If Reg2.Fields("importodepositi").Value < 0 Then
            Reg2.Fields("importoprelievi").Value = Reg2.Fields("importodepositi").Value * -1
            Reg2.Fields("importodepositi").Value = 0
        End If

        Reg2 = Nothing


        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        ' IdValuta is now C_Valuta, so this branch depends on the target currency rather than the
        ' source one.
        If rrcd4.Fields("IdValuta").Value = 1001 Then

            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value

        End If

        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

        With rrcd4


            .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * Funzioni_Tassi_Di_cambio.F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
            .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * Funzioni_Tassi_Di_cambio.F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
            .Fields("IsoValuta").Value = ValutaIdeale.F_ValutaIso(ValutaIdeale.F_ValutaReport(.Fields("idprogettorendiconto").Value))

            .Fields("TassoCambio").Value = 1 / Funzioni_Tassi_Di_cambio.F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)

        End With

        Cn_rcd1Update(rrcd4)


        Reg3 = rrcd4
        ' Fourth leg: the source account again, on the withdrawal side and under the target office
        ' and currency. The contact and badge rules are the same as for the first leg.
        Reg3.AddNew()
        Reg3.Fields("idsede").Value = Identificasede.Id_SedeGlobale
        Reg3.Fields("numerotransazione").Value = iii
        Reg3.Fields("dataTransazione").Value = DataReg.Text
        Reg3.Fields("DataReport").Value = DataReg.Text
        Reg3.Fields("Description").Value = Descrizione.Text
        Reg3.Fields("Ref_Nr").Value = ""


        Reg3.Fields("idconto").Value = rrcd0.Fields("idconto").Value
        Reg3.Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value

        Reg3.Fields("idContatto").Value = 0

        If IsNothing.IsNt(rrcd0.Fields("idContatto").Value) = False And Funzioni_leggi_conto_fornitori.F_Anagrafica(Reg3.Fields("idconto").Value) = True Then
            Reg3.Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
        End If

        If ValutaIdeale.F_UsaBadge(Reg3.Fields("idconto").Value) = True Then
            Reg3.Fields("Badge").Value = rrcd0.Fields("Badge").Value
        End If

        Reg3.Fields("idprogetto").Value = Funzioni_base.Progetto_Collegato(Reg3.Fields("idconto").Value)


        Reg3.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value

        Reg3.Fields("IdSedeCompetenza").Value = C_Sede
        Reg3.Fields("IdSedeAmm").Value = C_SedeAmm
        Reg3.Fields("IdValuta").Value = C_Valuta

        Reg3.Fields("Spunta").Value = 0
        Reg3.Fields("Correzione").Value = 0
        Reg3.Fields("Definito").Value = -1
        Reg3.Fields("importodepositi").Value = 0
        Reg3.Fields("importoprelievi").Value = 0
        Reg3.Fields("eurodepositi").Value = 0
        Reg3.Fields("europrelievi").Value = 0

        Reg3.Fields("importodepositi").Value = 0

        ' As in the third leg, currency 1001 leaves importoprelievi at 0 until the branch below
        ' copies europrelievi into it.
        If C_Valuta <> 1001 Then
            Reg3.Fields("importoprelievi").Value = importo
        End If
        Reg3.Fields("eurodepositi").Value = 0
        Reg3.Fields("europrelievi").Value = Euro


        If Reg3.Fields("europrelievi").Value < 0 Then
            Reg3.Fields("eurodepositi").Value = Reg3.Fields("europrelievi").Value * -1
            Reg3.Fields("europrelievi").Value = 0
        End If

        If Reg3.Fields("eurodepositi").Value < 0 Then
            Reg3.Fields("europrelievi").Value = Reg3.Fields("eurodepositi").Value * -1
            Reg3.Fields("eurodepositi").Value = 0
        End If

        If Reg3.Fields("importoprelievi").Value < 0 Then
            Reg3.Fields("importodepositi").Value = Reg3.Fields("importoprelievi").Value * -1
            Reg3.Fields("importoprelievi").Value = 0
        End If

        If Reg3.Fields("importodepositi").Value < 0 Then
            Reg3.Fields("importoprelievi").Value = Reg3.Fields("importodepositi").Value * -1
            Reg3.Fields("importodepositi").Value = 0
        End If

        Reg3 = Nothing


        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        If rrcd4.Fields("IdValuta").Value = 1001 Then

            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value

        End If

        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

        With rrcd4

            .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * Funzioni_Tassi_Di_cambio.F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
            .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * Funzioni_Tassi_Di_cambio.F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
            .Fields("IsoValuta").Value = ValutaIdeale.F_ValutaIso(ValutaIdeale.F_ValutaReport(.Fields("idprogettorendiconto").Value))

            .Fields("TassoCambio").Value = 1 / Funzioni_Tassi_Di_cambio.F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)

        End With

        Cn_rcd1Update(rrcd4)


        ' N_TransL2 holds the second transaction number for the link record.
        N_TransL2 = iii
        ' Momentaneo
        Reg4 = rrcd1

        ' Looks for an existing link row keyed on the first transaction number and the current
        ' office. If one is found it is overwritten rather than duplicated.
        sql = "select * from partitadoppiaCollegate"
        sql = sql & vbCrLf & " where numerotransazione = " & N_TransL1
        sql = sql & vbCrLf & " and  idsede = " & Identificasede.Id_SedeGlobale

        ' rrcd1 is opened here and closed before the method returns, so it must not be open when
        ' this method is called.
        Reg4.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If Reg4.EOF = True Then

            Reg4.AddNew()
            Reg4.Fields("idsede").Value = Identificasede.Id_SedeGlobale
            ' A new link row records at most the first 100 characters of this form's name.
            Reg4.Fields("Form").Value = Microsoft.VisualBasic.Left(Me.Name, 100)
        End If

        ' All four number columns are reset to 0 before the known numbers are written, so a reused
        ' row loses any old NumeroTransazione2 or NumeroTransazione3 value. An empty N_TransL1 or
        ' N_TransL2 leaves its column at 0.
        Reg4.Fields("numerotransazione").Value = 0
        Reg4.Fields("NumeroTransazione1").Value = 0
        Reg4.Fields("NumeroTransazione2").Value = 0
        Reg4.Fields("NumeroTransazione3").Value = 0


        If IsNothing.IsNt(N_TransL1) = False Then Reg4.Fields("numerotransazione").Value = N_TransL1
        If IsNothing.IsNt(N_TransL2) = False Then Reg4.Fields("NumeroTransazione1").Value = N_TransL2


        ' The link is saved and the recordset closed. Clearing Reg4 drops only the local alias,
        ' and rrcd1 stays a closed recordset.
        Reg4.Update()
        Reg4.Close()
        Reg4 = Nothing

    End Sub


End Class
