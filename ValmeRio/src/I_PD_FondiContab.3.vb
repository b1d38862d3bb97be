' Records a donor receipt as double-entry rows in partitadoppia. It reads dates, description,
' gross amount and net amount from the I_PD_Fondi form, and account, currency, office and contact
' settings from module-level values. One transaction number from AggiornaProgressivoPrimaNota
' covers the donor income row, an optional pair of rows on Id_ContoIntroiti and
' F_DareIntroitiDonor, and the bank row on PD_ContoBanca. When PD_Val is not 1001, that group is
' closed and passed to P_AggiornaLoco, and a second number covers a row on IDC_ContoTransfers and
' a row on F_ContoInvii. The numbers kept in IDNumTrIncasso and IDNumTr are then linked in one
' partitadoppiaCollegate row, and every row goes through the same sign, currency and rate rules
' before its Update.
Imports System.Data.OleDb
Imports System.Data.SqlTypes
Imports System.Management
Partial Module I_PD_FondiContab


    ''' <summary>
    ''' Takes no arguments and reads everything from the I_PD_Fondi controls and the module-level
    ''' values PD_Val, PD_Contatto, PD_ProgR, PD_SedeCom, PD_SedeAmm, PD_ContoBanca, N_Badge and
    ''' Id_SedeGlobale. The shared recordsets rrcd4 and rrcd3 are opened here, so they must be
    ''' closed on entry. An Open on an already open ADO recordset raises an error that goes to
    ''' errore.
    ''' </summary>
    Public Sub IDLggIncassoDonor_Hq()

        ' Any error outside the short Resume Next stretches jumps to errore. That path only
        ' cancels the row still being edited. Rows already passed to Update are not removed by
        ' this method.
        On Error GoTo errore

        ' Starts as the receipt group's number. When PD_Val is not 1001 it is replaced by the
        ' transfer group's number, so after the branches it always names the last group written.
        Dim xidtrans As Double

        ' ISO code of the reporting currency, filled once and written to IsoValuta on every row.
        Dim xisostr As String
        ' Reporting rate from F_TassoRendiconto. It is computed once and then multiplied into
        ' Darerendiconto and AvereRendiconto and inverted into TassoCambio for every row of both
        ' groups.
        Dim xrif As Double
        ' Currency id of the reporting project, used only to look up xisostr.
        Dim xidvalutar As Double
        ' Account id of the row being built, passed to F_UsaContatto and F_UsaBadge to decide
        ' contact and badge.
        Dim ctipo As Double

        ' The filter only serves to get an updatable keyset recordset with pessimistic locking on
        ' partitadoppia. The rows it returns are never read, and the method only appends with
        ' AddNew.
        TblOutput = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

' Numbering loop: control comes back here until a transaction number is present, so no row is
' added without one.
unrec:

        ' Control returns to unrec as long as IsNothing.IsNt reports xidtrans as empty after
        ' AggiornaProgressivoPrimaNota. If no number ever appears, the method stays in this loop.
        Call ErrorHandling.AggiornaProgressivoPrimaNota(xidtrans)
        If IsNothing.IsNt(xidtrans) Then
            GoTo unrec

        End If


        ' The receipt number is kept on the form because xidtrans may later hold the second
        ' group's number. The link row at the end reads this field back.
        I_PD_Fondi.IDNumTrIncasso.Text = xidtrans

        ' First row: the donor income account from F_AvereIntroitiDonor, with both amounts on the
        ' prelievi side.
        rrcd4.AddNew()


        ' Every row in this method carries the fixed idprogetto 10000001. The project used for
        ' reporting goes separately into idprogettorendiconto from PD_ProgR.
        rrcd4.Fields("idprogetto").Value = 10000001


        ' The single form date fills the transaction, invoice and report dates of every row.
        rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.IDIddate.Text
        rrcd4.Fields("dataFattura").Value = I_PD_Fondi.IDIddate.Text
        rrcd4.Fields("DataReport").Value = I_PD_Fondi.IDIddate.Text

        rrcd4.Fields("Description").Value = I_PD_Fondi.IDDescription.Text


        rrcd4.Fields("Ref_Nr").Value = ""

        'rif mittente 
        rrcd4.Fields("idconto").Value = F_AvereIntroitiDonor()

        ' IdGruppo is looked up from the account just stored, so this assignment must stay after
        ' idconto. The same order is kept in every row.
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

        ' idContatto defaults to 0. It gets PD_Contatto only when PD_Contatto is not empty and
        ' F_UsaContatto accepts this row's account.
        rrcd4.Fields("idContatto").Value = 0
        ctipo = rrcd4.Fields("idconto").Value
        If Not IsNothing.IsNt(PD_Contatto) Then
            If F_UsaContatto(ctipo) Then
                rrcd4.Fields("idContatto").Value = PD_Contatto
            End If

        End If

        ' The badge check runs after the contact check. An account for which F_UsaBadge is true
        ' therefore ends with idContatto 0 and Badge N_Badge, even when F_UsaContatto also
        ' matched.
        If F_UsaBadge(ctipo) Then
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("Badge").Value = N_Badge
        End If


        ' All four amount fields are zeroed first, so any field not assigned below is stored as 0.
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0

        ' The gross amount from IDGrossBirr and the net amount from IdNetTransferred both go on
        ' the prelievi side. The bank row puts the same two values on the depositi side, so each
        ' group's depositi total matches its prelievi total.
        rrcd4.Fields("importoprelievi").Value = I_PD_Fondi.IDGrossBirr.Text
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = I_PD_Fondi.IdNetTransferred.Text

        ' IdValuta comes from PD_Val and is read back below to choose the currency 1001 rule.
        rrcd4.Fields("IdValuta").Value = PD_Val
        ' Every row is written with Definito True and with Spunta, Correzione and both lock fields
        ' at 0.
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        ' The same Id_SedeGlobale is later passed to P_AggiornaLoco and stored on the link row.
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        ' numerotransazione ties all rows of a group together. Every row up to the bank row uses
        ' the receipt number.
        rrcd4.Fields("numerotransazione").Value = xidtrans
        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR

        rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom

        ' On Error Resume Next covers the optional IdSedeAmm, DValuta and AValuta assignments of
        ' each row. The errore handler is restored right after them, so any other failing
        ' assignment, Update or Open reaches errore.
        On Error Resume Next
        rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm
        On Error Resume Next
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        On Error GoTo errore


        ' A negative amount is moved to the opposite column as a positive value. For example,
        ' europrelievi -50 becomes eurodepositi 50 with europrelievi 0. Because prelievi is
        ' checked first, the depositi check only acts on a value that was itself negative.
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4.Fields("europrelievi").Value = 0
        End If

        'senza segni
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
            rrcd4.Fields("eurodepositi").Value = 0
        End If

        ' The same swap for the importo pair: a gross of -1000 in importoprelievi becomes
        ' importodepositi 1000 and importoprelievi 0.
        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
            rrcd4.Fields("importoprelievi").Value = 0
        End If

        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
            rrcd4.Fields("importodepositi").Value = 0
        End If
        'end senza segni
        'codice comune("idbusiness").value"

        'non gestiamo le tasse da qui
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            ' For currency 1001 the importo columns are overwritten with the euro columns, so the
            ' gross amount is dropped and the net amount is used for both. Gross 1000 and net 950
            ' on this row give importoprelievi 950. This runs after the sign swap, so the copied
            ' values are already non-negative.
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value

        End If
        'end non gestiamo le tasse da qui
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value

        End If

        ' The rate is taken once from the combo text, the form date and PD_ProgR, and then reused
        ' unchanged for every later row. All rows of both groups therefore share one TassoCambio.
        xrif = F_TassoRendiconto(I_PD_Fondi.IDDataCombo3.Text, I_PD_Fondi.IDIddate.Text, PD_ProgR)

        ' The reporting currency comes from the project just stored in idprogettorendiconto, which
        ' is PD_ProgR. F_ValutaIso turns that id into the code written to IsoValuta.
        xidvalutar = F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value)
        xisostr = F_ValutaIso(xidvalutar) ' valore passato per ottenere la sigla ISO


        ' Reporting amounts are the importo amounts times xrif. With xrif 0.5 and importoprelievi
        ' 950, AvereRendiconto is 475 and Darerendiconto is 0.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * xrif
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * xrif

        rrcd4.Fields("IsoValuta").Value = xisostr
        ' TassoCambio stores the inverse of xrif, so a rate of 0.5 is stored as 2.
        rrcd4.Fields("TassoCambio").Value = 1 / xrif
        rrcd4.Fields("Dividi").Value = 1


        ' The row is written before the next AddNew reuses rrcd4 for another row.
        rrcd4.Update()
        'introito operativo
        If F_AvereIntroitiDonor() <> Id_ContoIntroiti() And Not IsNothing.IsNt(Id_ContoIntroiti()) Then


            ' Runs only when the donor account differs from Id_ContoIntroiti and Id_ContoIntroiti
            ' is not empty. The pair repeats the row-one amounts on Id_ContoIntroiti on the
            ' prelievi side and on F_DareIntroitiDonor on the depositi side, so the two offset
            ' each other under the same number.
            rrcd4.AddNew()


            rrcd4.Fields("idprogetto").Value = 10000001


            rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.IDIddate.Text
            rrcd4.Fields("dataFattura").Value = I_PD_Fondi.IDIddate.Text
            rrcd4.Fields("DataReport").Value = I_PD_Fondi.IDIddate.Text

            rrcd4.Fields("Description").Value = I_PD_Fondi.IDDescription.Text


            rrcd4.Fields("Ref_Nr").Value = ""


            'rif mittente 
            rrcd4.Fields("idconto").Value = Id_ContoIntroiti

            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)


            rrcd4.Fields("idContatto").Value = 0
            ctipo = rrcd4.Fields("idconto").Value
            If Not IsNothing.IsNt(PD_Contatto) Then
                If F_UsaContatto(ctipo) Then
                    rrcd4.Fields("idContatto").Value = PD_Contatto
                End If

            End If
            If F_UsaBadge(ctipo) Then
                rrcd4.Fields("idContatto").Value = 0
                rrcd4.Fields("Badge").Value = N_Badge
            End If


            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0


            ' Same prelievi placement as the first row: gross in importoprelievi and net in
            ' europrelievi.
            rrcd4.Fields("importoprelievi").Value = I_PD_Fondi.IDGrossBirr.Text
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = I_PD_Fondi.IdNetTransferred.Text

            rrcd4.Fields("IdValuta").Value = PD_Val
            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("Definito").Value = True
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("ReportLocked").Value = 0
            rrcd4.Fields("EtsLocked").Value = 0
            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = xidtrans
            rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR

            rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom

            On Error Resume Next
            rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm
            On Error Resume Next
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            On Error GoTo errore


            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If

            'senza segni
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If

            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                rrcd4.Fields("importoprelievi").Value = 0
            End If

            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                rrcd4.Fields("importodepositi").Value = 0
            End If
            'end senza segni
            'codice comune("idbusiness").value"


            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value

            End If


            ' xrif and xisostr are not recomputed here. The values taken after the first row
            ' apply.
            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * xrif
            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * xrif

            rrcd4.Fields("IsoValuta").Value = xisostr
            rrcd4.Fields("TassoCambio").Value = 1 / xrif
            rrcd4.Fields("Dividi").Value = 1


            ' Writes the Id_ContoIntroiti row before its counter row is started.
            rrcd4.Update()

            ' Counter row on the F_DareIntroitiDonor account, with the same gross and net values.
            rrcd4.AddNew()


            rrcd4.Fields("idprogetto").Value = 10000001


            rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.IDIddate.Text
            rrcd4.Fields("dataFattura").Value = I_PD_Fondi.IDIddate.Text
            rrcd4.Fields("Description").Value = I_PD_Fondi.IDDescription.Text
            rrcd4.Fields("DataReport").Value = I_PD_Fondi.IDIddate.Text


            rrcd4.Fields("Ref_Nr").Value = ""

            rrcd4.Fields("idconto").Value = F_DareIntroitiDonor()

            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)


            rrcd4.Fields("idContatto").Value = 0
            ctipo = rrcd4.Fields("idconto").Value
            If Not IsNothing.IsNt(PD_Contatto) Then
                If F_UsaContatto(ctipo) Then
                    rrcd4.Fields("idContatto").Value = PD_Contatto
                End If

            End If
            If F_UsaBadge(ctipo) Then
                rrcd4.Fields("idContatto").Value = 0
                rrcd4.Fields("Badge").Value = N_Badge
            End If


            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0


            ' Depositi side: gross in importodepositi and net in eurodepositi, mirroring the
            ' Id_ContoIntroiti row.
            rrcd4.Fields("importodepositi").Value = I_PD_Fondi.IDGrossBirr.Text
            rrcd4.Fields("eurodepositi").Value = I_PD_Fondi.IdNetTransferred.Text
            rrcd4.Fields("europrelievi").Value = 0

            rrcd4.Fields("IdValuta").Value = PD_Val
            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("Definito").Value = True
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("ReportLocked").Value = 0
            rrcd4.Fields("EtsLocked").Value = 0
            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = xidtrans
            rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR

            rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom


            On Error Resume Next
            rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm
            ' ctipo is read again while Resume Next is active. A badge account gets the same
            ' N_Badge again, and a failure in F_UsaBadge here is ignored instead of reaching
            ' errore.
            ctipo = rrcd4.Fields("idconto").Value
            If F_UsaBadge(ctipo) Then

                rrcd4.Fields("Badge").Value = N_Badge

            End If

            On Error Resume Next
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            On Error GoTo errore


            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If

            'senza segni
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If

            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                rrcd4.Fields("importoprelievi").Value = 0
            End If

            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                rrcd4.Fields("importodepositi").Value = 0
            End If
            'end senza segni
            'codice comune("idbusiness").value"


            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value

            End If


            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * xrif
            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * xrif
            rrcd4.Fields("IsoValuta").Value = xisostr
            rrcd4.Fields("TassoCambio").Value = 1 / xrif
            rrcd4.Fields("Dividi").Value = 1
            rrcd4.Update()
        End If
        'end introito operativo


        If PD_Val = 1001 Then

            ' Bank row when PD_Val is 1001: the amounts go on the depositi side of PD_ContoBanca.
            ' This branch writes no transfer rows and keeps the single number, so IDNumTr later
            ' equals IDNumTrIncasso.
            rrcd4.AddNew()


            rrcd4.Fields("idprogetto").Value = 10000001


            rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.IDIddate.Text
            rrcd4.Fields("dataFattura").Value = I_PD_Fondi.IDIddate.Text


            rrcd4.Fields("Description").Value = I_PD_Fondi.IDDescription.Text


            rrcd4.Fields("Ref_Nr").Value = ""

            'riferimento Ammittente(deve uscire dalla contabilita creare un origine per portafoglio utenza e conto fornitori)
            rrcd4.Fields("idconto").Value = PD_ContoBanca
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

            rrcd4.Fields("DataReport").Value = I_PD_Fondi.IDIddate.Text


            rrcd4.Fields("idContatto").Value = 0

            ctipo = rrcd4.Fields("idconto").Value
            If Not IsNothing.IsNt(PD_Contatto) Then
                If F_UsaContatto(ctipo) Then
                    rrcd4.Fields("idContatto").Value = PD_Contatto
                End If

            End If
            If F_UsaBadge(ctipo) Then
                rrcd4.Fields("idContatto").Value = 0
                rrcd4.Fields("Badge").Value = N_Badge
            End If


            rrcd4.Fields("IdValuta").Value = PD_Val
            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("Definito").Value = True
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("ReportLocked").Value = 0
            rrcd4.Fields("EtsLocked").Value = 0

            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0


            ' IdValuta is 1001 in this branch, so the copy below replaces importodepositi with the
            ' net value. Gross 1000 and net 950 end as importodepositi 950.
            rrcd4.Fields("importodepositi").Value = I_PD_Fondi.IDGrossBirr.Text
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = I_PD_Fondi.IdNetTransferred.Text
            rrcd4.Fields("europrelievi").Value = 0


            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = xidtrans

            rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR

            rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom

            On Error Resume Next
            rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm

            On Error Resume Next
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            On Error GoTo errore


            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If

            'senza segni
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If

            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                rrcd4.Fields("importoprelievi").Value = 0
            End If

            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                rrcd4.Fields("importodepositi").Value = 0
            End If
            'end senza segni
            'codice comune("idbusiness").value"


            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value

            End If

            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * xrif
            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * xrif
            rrcd4.Fields("IsoValuta").Value = xisostr
            rrcd4.Fields("TassoCambio").Value = 1 / xrif
            rrcd4.Fields("Dividi").Value = 1
            ' After this Update control falls through to rl with rrcd4 still open.
            rrcd4.Update()
        Else
            ' Bank row for every other currency. It has the same amounts as the 1001 case but is
            ' followed by a second transaction group.
            rrcd4.AddNew()


            rrcd4.Fields("idprogetto").Value = 10000001


            rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.IDIddate.Text
            rrcd4.Fields("dataFattura").Value = I_PD_Fondi.IDIddate.Text


            rrcd4.Fields("Description").Value = I_PD_Fondi.IDDescription.Text


            rrcd4.Fields("Ref_Nr").Value = ""
            'riferimento Ammittente(deve uscire dalla contabilita creare un origine per portafoglio utenza e conto fornitori)
            rrcd4.Fields("idconto").Value = PD_ContoBanca

            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

            rrcd4.Fields("idContatto").Value = 0

            ctipo = rrcd4.Fields("idconto").Value
            If Not IsNothing.IsNt(PD_Contatto) Then
                If F_UsaContatto(ctipo) Then
                    rrcd4.Fields("idContatto").Value = PD_Contatto
                End If

            End If

            If F_UsaBadge(ctipo) Then
                rrcd4.Fields("idContatto").Value = 0
                rrcd4.Fields("Badge").Value = N_Badge
            End If

            rrcd4.Fields("DataReport").Value = I_PD_Fondi.IDIddate.Text


            rrcd4.Fields("IdValuta").Value = PD_Val
            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("Definito").Value = True
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("ReportLocked").Value = 0
            rrcd4.Fields("EtsLocked").Value = 0

            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0


            rrcd4.Fields("importodepositi").Value = I_PD_Fondi.IDGrossBirr.Text
            rrcd4.Fields("importoprelievi").Value = 0
            ' IdValuta is not 1001 here, so importodepositi keeps the gross value and eurodepositi
            ' the net value. Gross 1000 and net 950 stay 1000 and 950, and with xrif 0.5
            ' Darerendiconto is 500.
            rrcd4.Fields("eurodepositi").Value = I_PD_Fondi.IdNetTransferred.Text
            rrcd4.Fields("europrelievi").Value = 0


            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = xidtrans

            rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR

            rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom

            On Error Resume Next
            ' This Resume Next also covers the ctipo read and the badge check below, so a failure
            ' in them is skipped rather than sent to errore.
            rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm
            ctipo = rrcd4.Fields("idconto").Value


            If F_UsaBadge(ctipo) Then

                rrcd4.Fields("Badge").Value = N_Badge

            End If


            On Error Resume Next
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            On Error GoTo errore

            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If

            'senza segni
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If

            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                rrcd4.Fields("importoprelievi").Value = 0
            End If

            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                rrcd4.Fields("importodepositi").Value = 0
            End If
            'end senza segni
            'codice comune("idbusiness").value"


            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value

            End If

            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * xrif
            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * xrif
            rrcd4.Fields("IsoValuta").Value = xisostr
            rrcd4.Fields("TassoCambio").Value = 1 / xrif
            rrcd4.Fields("Dividi").Value = 1
            ' Completes the receipt group. For this currency no link row has been written yet.
            rrcd4.Update()

            ' The first group is announced, rrcd4 is closed and the group is passed to
            ' P_AggiornaLoco before xidtrans is reused. The closing block later does the same for
            ' the second group.
            MsgBox(S_InfoRcdNr & xidtrans)


            rrcd4.Close()


            P_AggiornaLoco(xidtrans, Id_SedeGlobale)

            'passo 2 riga per pagamento ai trasportatori uno dare cassa(avere contatto) uno avere Contatto Fornitori (omissis)
            TblOutput = "select * from partitadoppia where idtransazione =0"
            ' rrcd4 is reopened with the same empty filter so the second group can be appended.
            rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' xidtrans is cleared before the second numbering loop. From here on the receipt
            ' number survives only in IDNumTrIncasso.
            xidtrans = 0
' Same numbering loop as unrec. The second group receives its own number.
unrex:

            Call ErrorHandling.AggiornaProgressivoPrimaNota(xidtrans)
            If IsNothing.IsNt(xidtrans) Then
                GoTo unrex

            End If

            ' Transfer row on IDC_ContoTransfers, prelievi side: gross in importoprelievi and net
            ' in europrelievi.
            rrcd4.AddNew()


            rrcd4.Fields("idprogetto").Value = 10000001


            rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.IDIddate.Text
            rrcd4.Fields("dataFattura").Value = I_PD_Fondi.IDIddate.Text
            rrcd4.Fields("Description").Value = I_PD_Fondi.IDDescription.Text


            rrcd4.Fields("Ref_Nr").Value = ""
            'riferimento Ammittente(deve uscire dalla contabilita creare un origine per portafoglio utenza e conto fornitori)
            rrcd4.Fields("idconto").Value = IDC_ContoTransfers

            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

            rrcd4.Fields("idContatto").Value = 0
            ctipo = rrcd4.Fields("idconto").Value
            If Not IsNothing.IsNt(PD_Contatto) Then
                If F_UsaContatto(ctipo) Then
                    rrcd4.Fields("idContatto").Value = PD_Contatto
                End If

            End If
            If F_UsaBadge(ctipo) Then
                rrcd4.Fields("idContatto").Value = 0
                rrcd4.Fields("Badge").Value = N_Badge
            End If

            rrcd4.Fields("DataReport").Value = I_PD_Fondi.IDIddate.Text


            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0


            rrcd4.Fields("importoprelievi").Value = I_PD_Fondi.IDGrossBirr.Text
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = I_PD_Fondi.IdNetTransferred.Text

            rrcd4.Fields("IdValuta").Value = PD_Val
            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("Definito").Value = True
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("ReportLocked").Value = 0
            rrcd4.Fields("EtsLocked").Value = 0
            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = xidtrans
            rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR

            rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom


            On Error Resume Next
            rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm
            ' As in the earlier rows, this badge check runs under Resume Next, so its failure is
            ' skipped.
            ctipo = rrcd4.Fields("idconto").Value
            If F_UsaBadge(ctipo) Then

                rrcd4.Fields("Badge").Value = N_Badge

            End If

            On Error Resume Next
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            On Error GoTo errore


            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If

            'senza segni
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If

            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                rrcd4.Fields("importoprelievi").Value = 0
            End If

            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                rrcd4.Fields("importodepositi").Value = 0
            End If
            'end senza segni
            'codice comune("idbusiness").value"


            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value

            End If


            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * xrif
            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * xrif
            rrcd4.Fields("IsoValuta").Value = xisostr
            rrcd4.Fields("TassoCambio").Value = 1 / xrif
            rrcd4.Fields("Dividi").Value = 1
            rrcd4.Update()
            'passo 3 pagamento ai trasportatori dare spese trasf e avere cassa netto
            rrcd4.AddNew()


            ' Counter row on the F_ContoInvii account, placing the same amounts on the depositi
            ' side to balance the transfer row.
            rrcd4.Fields("idprogetto").Value = 10000001


            rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.IDIddate.Text
            rrcd4.Fields("dataFattura").Value = I_PD_Fondi.IDIddate.Text
            rrcd4.Fields("Description").Value = I_PD_Fondi.IDDescription.Text


            rrcd4.Fields("Ref_Nr").Value = ""
            'riferimento Ammittente(deve uscire dalla contabilita creare un origine per portafoglio utenza e conto fornitori)
            rrcd4.Fields("idconto").Value = F_ContoInvii()

            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

            rrcd4.Fields("idContatto").Value = 0

            ctipo = rrcd4.Fields("idconto").Value
            If Not IsNothing.IsNt(PD_Contatto) Then
                If F_UsaContatto(ctipo) Then
                    rrcd4.Fields("idContatto").Value = PD_Contatto
                End If

            End If
            If F_UsaBadge(ctipo) Then
                rrcd4.Fields("idContatto").Value = 0
                rrcd4.Fields("Badge").Value = N_Badge
            End If

            rrcd4.Fields("DataReport").Value = I_PD_Fondi.IDIddate.Text


            rrcd4.Fields("IdValuta").Value = PD_Val
            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("Definito").Value = True
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("ReportLocked").Value = 0
            rrcd4.Fields("EtsLocked").Value = 0
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0
            ' This code sits in the branch where PD_Val is not 1001, so importodepositi receives
            ' the gross amount here.
            If Not PD_Val = 1001 Then

                rrcd4.Fields("importodepositi").Value = I_PD_Fondi.IDGrossBirr.Text
            Else
                rrcd4.Fields("importodepositi").Value = 0
            End If
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = I_PD_Fondi.IdNetTransferred.Text
            rrcd4.Fields("europrelievi").Value = 0

            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = xidtrans

            rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR

            rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom

            On Error Resume Next
            rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm

            On Error Resume Next
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            On Error GoTo errore


            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If

            'senza segni
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If

            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                rrcd4.Fields("importoprelievi").Value = 0
            End If

            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                rrcd4.Fields("importodepositi").Value = 0
            End If
            'end senza segni
            'codice comune("idbusiness").value"


            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value

            End If

            ' Rates use the xrif computed for the receipt group, so both groups report at the same
            ' rate.
            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * xrif
            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * xrif
            rrcd4.Fields("IsoValuta").Value = xisostr
            rrcd4.Fields("TassoCambio").Value = 1 / xrif
            rrcd4.Fields("Dividi").Value = 1
            ' After this Update control reaches rl, where xidtrans holds the transfer group's
            ' number.
            rrcd4.Update()
        End If
' Reached after all rows are written. errore does not come here: it releases the cursors and
' ends the method, so no further number is registered, announced or linked after a failure.
rl:
        ' IDNumTr gets the last group's number. For currency 1001 it matches IDNumTrIncasso;
        ' otherwise it is the transfer group's number.
        I_PD_Fondi.IDNumTr.Text = xidtrans
        ' Closing, passing to P_AggiornaLoco and announcing the number apply to the last group
        ' only. For other currencies the receipt group went through the same steps earlier.
        rrcd4.Close()

        P_AggiornaLoco(xidtrans, Id_SedeGlobale)

        MsgBox(S_InfoRcdNr & xidtrans)

        'APERTURA rrcbierchie
        sql = "select * from partitadoppiaCollegate where numerotransazione = 0"
        ' The link table is opened with an empty filter, like partitadoppia, only to append one
        ' row.
        rrcd3.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        rrcd3.AddNew()
        rrcd3.Fields("Form").Value = "TransferhqIncassoDonor"
        'modifica del 08/01/14
        rrcd3.Fields("numerotransazione").Value = 0
        ' The numbers default to 0 and are filled only when the form field is not empty according
        ' to IsNothing.IsNt. NumeroTransazione2 and NumeroTransazione3 stay 0. For example,
        ' currency 1001 with number 57 stores 57, 57, 0 and 0.
        rrcd3.Fields("NumeroTransazione1").Value = 0
        rrcd3.Fields("NumeroTransazione2").Value = 0
        rrcd3.Fields("NumeroTransazione3").Value = 0
        If Not IsNothing.IsNt(I_PD_Fondi.IDNumTrIncasso.Text) Then
            rrcd3.Fields("numerotransazione").Value = I_PD_Fondi.IDNumTrIncasso.Text
        End If
        If Not IsNothing.IsNt(I_PD_Fondi.IDNumTr.Text) Then
            rrcd3.Fields("NumeroTransazione1").Value = I_PD_Fondi.IDNumTr.Text
        End If


        rrcd3.Fields("idsede").Value = Id_SedeGlobale
        ' The link row is written and its cursor closed before the shared cursors are released.
        rrcd3.Update()
        rrcd3.Close()


        ' Close_rrcd runs here and again in the fine block, so both exits release the shared
        ' cursors. Exit Sub keeps the normal path out of errore.
        Close_rrcd()
        Exit Sub
errore:
        ' The error text is shown, the open cursors are released and the method ends.
        MsgBox(Err.Description)
        ' Resume fine clears the error state before the cleanup runs, and fine is only reached
        ' this way.
        Resume fine
fine:
        ' Resume Next is needed because either cursor may already be closed or have no pending
        ' row. CancelUpdate and Close then fail quietly instead of raising a new error inside the
        ' handler.
        On Error Resume Next
        rrcd4.CancelUpdate()
        rrcd4.Close()
        rrcd3.CancelUpdate()
        rrcd3.Close()
        Close_rrcd()


    End Sub

End Module
