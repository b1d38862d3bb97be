' Posts one payroll slip entered on the I_PD form as a set of double-entry rows in partitadoppia,
' then saves the slip's header and detail records. BPRegistraStipendi reads the amounts from the
' form's text boxes and resolves the contact's nomesocietà and site. It takes a transaction number
' and appends rows through the single recordset rrcd4: the net pay row, the INPS, INAIL and
' other-fund total rows, and then, after BPContabilizzaIrpef, the employer charges, either in full
' or split across the detail rows opened from PD_StrDetBusta. It then posts the rounding
' difference and writes or updates the BusteTesta header. It copies the work tables BustePagaIrpef
' & NomePc and Tabella_Buste into BustePagaIrpef and BusteDettaglio under the header's IdBusta,
' and finally empties the work tables. Every row written for one slip carries the same NrTrans,
' and the debit or credit side of every amount follows the BPCombo1 choice.
Partial Module I_PD_Contab

    ''' <summary>
    ''' All input comes from I_PD text boxes and from module-level values (PD_Contatto, PD_ProgR,
    ''' PD_Val, PD_SedeAmm, PD_StrDetBusta, Tabella_Buste, NomePc), so these must be set before the
    ''' call. Nothing is returned: the results are the rows written and the transaction number shown
    ''' in BPNrPr and BP_NrTr.
    ''' </summary>
    Private Sub BPRegistraStipendi()
        Dim NrTrans As Double
        ' With Resume Next active, a statement that raises an error is skipped and execution goes
        ' on. A text box that fails to convert leaves its Double at 0, and a failed field write
        ' leaves that field unchanged, so the posting continues instead of stopping half way.
        On Error Resume Next
        Dim xEmolIrpef As Double
        Dim xAltriFondiP As Double
        Dim xAltriFondiE As Double


        Dim xInailP As Double
        Dim xInailE As Double


        Dim xInpsP As Double
        Dim xInpsE As Double

        Dim xDonazione As Double
        Dim xImportoLordo As Double
        Dim xImportoNetto As Double


        ' TestImpPartita is the running total of employer INAIL shares already posted by the
        ' detail loop. TestImpPartitaQO holds the share being posted for whichever charge is
        ' current.
        Dim TestImpPartita As Double
        Dim TestImpPartitaQO As Double

        ' ArrotondamentoPercentuale is the sum of the gross-pay percentages of the detail rows
        ' written so far. Reaching 100 marks the row that takes the remainder of each employer
        ' charge.
        Dim ArrotondamentoPercentuale As Double = 0

        ' cur is the current detail row's share of the gross pay, in percent.
        Dim cur As Decimal


        TestImpPartita = 0
        TestImpPartitaQO = 0

        ' ImportoOneri0 is the running total of employer INPS shares posted by the detail loop. It
        ' is used for the INPS remainder the way TestImpPartita is used for INAIL.
        Dim ImportoOneri0 As Double = 0
        ' xIrpef3 is the running total of employer other-fund shares posted by the detail loop,
        ' used for that charge's remainder.
        Dim xIrpef3 As Double

        Dim ArrPrec As Decimal
        ' ArrPrec is the current rounding minus the previous one, rounded to cents. For example,
        ' ArrAttuale 0.37 and ArrPrecedente 0.12 give 0.25, which is posted at Salta through
        ' BPRegistra_arrotondamento.
        ArrPrec = FormatNumber(I_PD.BPArrAttuale.Text + 0, 2)
        ArrPrec -= FormatNumber(I_PD.BPArrPrecedente.Text + 0, 2)
        ArrPrec = Math.Round(ArrPrec, 2)

        ' Adding 0 makes VB convert the text to a number, so each field yields a Double rather
        ' than a string.
        xImportoNetto = I_PD.BPEmolumentoNetto.Text + 0


        xAltriFondiP = I_PD.BPAltriFondiDipendente.Text + 0
        xAltriFondiE = I_PD.BPAltriFondiDatore.Text + 0


        xInailE = I_PD.BPInailDatore.Text + 0
        xInailP = I_PD.BPInailDipendente.Text + 0

        xInpsP = I_PD.BPInpsDipendente.Text + 0


        xInpsE = I_PD.BPInpsDatore.Text + 0
        xDonazione = 0

        ' The gross amount is the divisor for each detail row's percentage and for the
        ' percentualeprogetto column written to BusteDettaglio.
        xImportoLordo = I_PD.BPEmolumentolordo.Text + 0
        xEmolIrpef = xImportoLordo

        On Error Resume Next

        ' The contact row supplies the name used in the charge descriptions and the default site
        ' of competence.
        sql = "select * from contatti where idcontatto = " & PD_Contatto
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset,
          ADODB.LockTypeEnum.adLockPessimistic)


        ' When the contact does not exist, nothing is posted and control jumps straight to the end
        ' at JJ, without clearing the work tables.
        If rrcd0.EOF Then
            rrcd0.Close()

            GoTo JJ

        End If


        ' PD_Collaboratore goes into the description of every INPS, INAIL and other-fund row
        ' below.
        PD_Collaboratore = rrcd0.Fields("nomesocietà").Value
        PD_SedeCom = rrcd0.Fields("idsede").Value
        rrcd0.Close()
        ' When PD_ProgR is above 10000001, for example 10000002, the site of competence comes from
        ' Sede_progetto(PD_ProgR) instead of the contact. The next test applies the same lookup
        ' when the contact's idsede is empty by IsNt.
        If IsNt(PD_ProgR) = False And PD_ProgR > 10000001 Then
            PD_SedeCom = Sede_progetto(PD_ProgR)
        End If

        If IsNt(PD_SedeCom) Then
            PD_SedeCom = Sede_progetto(PD_ProgR)
        End If

        ' NrTrans, after this call, is shown in BPNrPr and written as numerotransazione and NrPr
        ' on every row of this slip. This is what ties the rows together and lets BusteTesta find
        ' them later.
        AggiornaProgressivoPrimaNotaBP(NrTrans)

        I_PD.BPNrPr.Text = NrTrans


        On Error Resume Next


        Dim xDesc As String
        Dim xConto As Double
        Dim xIdProgetto As Double
        Dim Importo As Double
        Dim ImportoD As Double

        Dim Val1 As Double
        Dim Val2 As Double

        Dim DataTrans As Date

        Dim Errore As Integer
        Dim Scrivi As Object

        ' The net-pay description is cut to 60 characters, the same limit applied to the charge
        ' descriptions below.
        xDesc = "Emolumento " & I_PD.BPDcContatto.Text & " " & I_PD.BPDatabusta.Text
        xDesc = Left(xDesc, 60)

        ' This recordset is used only as the append target for every partitadoppia row of the
        ' slip. It stays open until after Salta, and each AddNew and Update pair below adds one
        ' row through it.
        TblOutput = "select * from partitadoppia where idtransazione =0"

        rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset,
                    ADODB.LockTypeEnum.adLockPessimistic)

        ' First row: the net pay, booked on the contact's own account.
        rrcd4.AddNew()

        rrcd4.Fields("idsedecompetenza").Value = PD_SedeCom
        rrcd4.Fields("idsedeamm").Value = PD_SedeAmm

        rrcd4.Fields("dataTransazione").Value = I_PD.BPDatabusta.Text

        rrcd4.Fields("dataFattura").Value = I_PD.BPDatabusta.Text


        rrcd4.Fields("Description").Value = xDesc
        rrcd4.Fields("Ref_Nr").Value = ""

        If Not IsDBNull(I_PD.BPNrPr.Text) Then
            rrcd4.Fields("NrPr").Value = I_PD.BPNrPr.Text
        End If


        rrcd4.Fields("idContatto").Value = PD_Contatto



        ' The contact's account is read back into xConto so that the group and project can be
        ' derived from it.
        rrcd4.Fields("idconto").Value = F_IdContoContatti(PD_Contatto)
        xConto = rrcd4.Fields("idconto").Value

        ' IdGruppo and idprogetto follow the account through Conto_Collegato and
        ' Progetto_Collegato. The same derivation is repeated for every row below.
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(xConto)
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(xConto)

        rrcd4.Fields("DataReport").Value = I_PD.BPDataReport.Text

        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("Eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0

        ' With Debito, the net pay goes to europrelievi, otherwise to Eurodepositi. The two euro
        ' columns are zeroed first, so exactly one of them holds the amount.
        If I_PD.BPCombo1.Text = "Debito" Then
            rrcd4.Fields("europrelievi").Value = xImportoNetto
        Else
            rrcd4.Fields("Eurodepositi").Value = xImportoNetto
        End If

        ' A negative amount is moved to the other column as a positive value. For example, Debito
        ' with net -50 gives europrelievi -50, which becomes Eurodepositi 50 and europrelievi 0.
        ' The second test then sees 50 and changes nothing, so at most one flip happens.
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("Eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4.Fields("europrelievi").Value = 0
        End If

        If rrcd4.Fields("Eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("Eurodepositi").Value * -1
            rrcd4.Fields("Eurodepositi").Value = 0
        End If


        rrcd4.Fields("IdValuta").Value = PD_Val


        rrcd4.Fields("idsede").Value = Id_SedeGlobale

        rrcd4.Fields("numerotransazione").Value = NrTrans
        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
        rrcd4.Fields("idprogettoadmin").Value = 0
        ' The Badge field is filled only for accounts that F_UsaBadge accepts. It is otherwise
        ' left as the new record has it.
        If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
            rrcd4.Fields("Badge").Value = F_Badge(PD_Contatto)
        End If

        On Error Resume Next
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        ' Only when IdValuta is 1001 are the euro amounts copied into importodepositi and
        ' importoprelievi. For any other currency these stay at the 0 set above.
        If rrcd4.Fields("IdValuta").Value = 1001 Then

            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("Eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value

        End If


        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        ' Every new row starts with the status flags cleared and Dividi set to 1.
        rrcd4.Fields("Definito").Value = 0
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        rrcd4.Fields("Dividi").Value = 1
        ' Update commits the row, and rrcd4 stays positioned for the next AddNew.
        rrcd4.Update()


        ' Total INPS row: the employee and employer parts are posted together, on the same side as
        ' the net pay. For example, 90 plus 300 gives 390 in europrelievi when Debito is chosen.
        If IsNt(xInpsP + xInpsE) = False Then
            rrcd4.AddNew()

            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = NrTrans
            rrcd4.Fields("idsedecompetenza").Value = PD_SedeCom
            rrcd4.Fields("idsedeamm").Value = PD_SedeAmm
            rrcd4.Fields("dataTransazione").Value = I_PD.BPDatabusta.Text
            rrcd4.Fields("dataFattura").Value = I_PD.BPDatabusta.Text
            ' PD_DescrizioneBusta is reused and overwritten by every charge row. Text of 61
            ' characters or more is cut to its first 60.
            PD_DescrizioneBusta = "INPS  " & PD_Collaboratore & "  " & I_PD.BPDataReport.Text
            If Len(PD_DescrizioneBusta) < 61 Then
                rrcd4.Fields("Description").Value = PD_DescrizioneBusta
            Else
                rrcd4.Fields("Description").Value = Mid(PD_DescrizioneBusta, 1, 60)

            End If


            rrcd4.Fields("Ref_Nr").Value = ""

            If Not IsDBNull(I_PD.BPNrPr.Text) Then
                rrcd4.Fields("NrPr").Value = I_PD.BPNrPr.Text
            End If
            ' The total INPS row goes to the account returned by FF_InpsP for the contact, and the
            ' charge rows carry idContatto 0.
            rrcd4.Fields("idconto").Value = FF_InpsP(PD_Contatto)

            xConto = rrcd4.Fields("idconto").Value


            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(xConto)
            rrcd4.Fields("idprogetto").Value = Progetto_Collegato(xConto)

            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("DataReport").Value = I_PD.BPDataReport.Text

            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("Eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0

            If I_PD.BPCombo1.Text = "Debito" Then
                rrcd4.Fields("europrelievi").Value = xInpsP + xInpsE
            Else
                rrcd4.Fields("Eurodepositi").Value = xInpsP + xInpsE
            End If

            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("Eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If

            If rrcd4.Fields("Eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("Eurodepositi").Value * -1
                rrcd4.Fields("Eurodepositi").Value = 0
            End If


            rrcd4.Fields("IdValuta").Value = PD_Val



            rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
            rrcd4.Fields("idprogettoadmin").Value = 0

            If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                rrcd4.Fields("Badge").Value = F_Badge(PD_Contatto)
            End If

            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0

            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("Eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value

            End If

            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            rrcd4.Fields("Definito").Value = 0
            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("ReportLocked").Value = 0
            rrcd4.Fields("EtsLocked").Value = 0
            rrcd4.Fields("Dividi").Value = 1
            rrcd4.Update()

        End If

        ' Total INAIL row: the employee and employer parts together, on the net-pay side, posted
        ' to the account from FF_InailP.
        If IsNt(xInailP + xInailE) = False Then
            rrcd4.AddNew()

            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = NrTrans
            rrcd4.Fields("idsedecompetenza").Value = PD_SedeCom
            rrcd4.Fields("idsedeamm").Value = PD_SedeAmm


            rrcd4.Fields("dataTransazione").Value = I_PD.BPDatabusta.Text
            rrcd4.Fields("dataFattura").Value = I_PD.BPDatabusta.Text
            PD_DescrizioneBusta = "INAIL " & PD_Collaboratore & "  " & I_PD.BPDataReport.Text
            If Len(PD_DescrizioneBusta) < 61 Then
                rrcd4.Fields("Description").Value = PD_DescrizioneBusta
            Else
                rrcd4.Fields("Description").Value = Mid(PD_DescrizioneBusta, 1, 60)

            End If


            rrcd4.Fields("Ref_Nr").Value = ""
            If Not IsDBNull(I_PD.BPNrPr.Text) Then
                rrcd4.Fields("NrPr").Value = I_PD.BPNrPr.Text
            End If

            rrcd4.Fields("idContatto").Value = 0

            rrcd4.Fields("idconto").Value = FF_InailP(PD_Contatto)


            xConto = rrcd4.Fields("idconto").Value


            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(xConto)
            rrcd4.Fields("idprogetto").Value = Progetto_Collegato(xConto)


            rrcd4.Fields("DataReport").Value = I_PD.BPDataReport.Text
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("Eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0

            If I_PD.BPCombo1.Text = "Debito" Then
                rrcd4.Fields("europrelievi").Value = xInailP + xInailE
            Else
                rrcd4.Fields("Eurodepositi").Value = xInailP + xInailE
            End If

            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("Eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If

            If rrcd4.Fields("Eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("Eurodepositi").Value * -1
                rrcd4.Fields("Eurodepositi").Value = 0
            End If


            rrcd4.Fields("IdValuta").Value = PD_Val


            rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR

            rrcd4.Fields("idprogettoadmin").Value = 0


            If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                rrcd4.Fields("Badge").Value = F_Badge(PD_Contatto)
            End If

            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0

            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("Eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value

            End If

            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            rrcd4.Fields("Definito").Value = 0
            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("ReportLocked").Value = 0
            rrcd4.Fields("EtsLocked").Value = 0
            rrcd4.Fields("Dividi").Value = 1
            rrcd4.Update()

        End If


        ' Total other-fund row: the employee and employer parts together, on the net-pay side,
        ' posted to the account from FF_AltriFondiP.
        If IsNt(xAltriFondiP + xAltriFondiE) = False Then
            rrcd4.AddNew()

            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = NrTrans
            rrcd4.Fields("idsedecompetenza").Value = PD_SedeCom
            rrcd4.Fields("idsedeamm").Value = PD_SedeAmm


            rrcd4.Fields("dataTransazione").Value = I_PD.BPDatabusta.Text
            rrcd4.Fields("dataFattura").Value = I_PD.BPDatabusta.Text
            PD_DescrizioneBusta = "AltriFondi  " & PD_Collaboratore & "  " & I_PD.BPDataReport.Text
            If Len(PD_DescrizioneBusta) < 61 Then
                rrcd4.Fields("Description").Value = PD_DescrizioneBusta
            Else
                rrcd4.Fields("Description").Value = Mid(PD_DescrizioneBusta, 1, 60)

            End If


            rrcd4.Fields("Ref_Nr").Value = ""

            If Not IsDBNull(I_PD.BPNrPr.Text) Then
                rrcd4.Fields("NrPr").Value = I_PD.BPNrPr.Text
            End If
            rrcd4.Fields("idconto").Value = FF_AltriFondiP(PD_Contatto)


            xConto = rrcd4.Fields("idconto").Value


            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(xConto)
            rrcd4.Fields("idprogetto").Value = Progetto_Collegato(xConto)

            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("DataReport").Value = I_PD.BPDataReport.Text

            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("Eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0

            If I_PD.BPCombo1.Text = "Debito" Then
                rrcd4.Fields("europrelievi").Value = xAltriFondiP + xAltriFondiE
            Else
                rrcd4.Fields("Eurodepositi").Value = xAltriFondiP + xAltriFondiE
            End If

            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("Eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If

            If rrcd4.Fields("Eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("Eurodepositi").Value * -1
                rrcd4.Fields("Eurodepositi").Value = 0
            End If


            rrcd4.Fields("IdValuta").Value = PD_Val

            rrcd4.Fields("idsede").Value = Id_SedeGlobale

            rrcd4.Fields("numerotransazione").Value = NrTrans


            rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR

            rrcd4.Fields("idprogettoadmin").Value = 0


            If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                rrcd4.Fields("Badge").Value = F_Badge(PD_Contatto)
            End If

            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0

            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("Eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value

            End If

            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("Definito").Value = 0
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("ReportLocked").Value = 0
            rrcd4.Fields("EtsLocked").Value = 0
            rrcd4.Fields("Dividi").Value = 1
            rrcd4.Update()

        End If

        ' BPContabilizzaIrpef is called with the same NrTrans, after the total rows and before the
        ' employer rows, while rrcd4 is still open.
        BPContabilizzaIrpef(NrTrans)

        ' When IsNt holds for the grid's row count or for the gross amount, the employer charges
        ' are posted whole to their fixed accounts and the detail loop is skipped through GoTo
        ' Salta. Otherwise execution continues after End If and the charges are split over the
        ' detail rows.
        If IsNt(I_PD.BPDataGrid1.Rows.Count) = True Or IsNt(xImportoLordo) Then

        ' A zero employer INAIL amount writes no row.
        If xInailE = 0 Then GoTo L_ReL
        rrcd4.AddNew()

        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = NrTrans
        rrcd4.Fields("idsedecompetenza").Value = PD_SedeCom
        rrcd4.Fields("idsedeamm").Value = PD_SedeAmm


        rrcd4.Fields("dataTransazione").Value = I_PD.BPDatabusta.Text
        rrcd4.Fields("dataFattura").Value = I_PD.BPDatabusta.Text
        PD_DescrizioneBusta = "INAIL " & PD_Collaboratore & "  " & I_PD.BPDataReport.Text
        If Len(PD_DescrizioneBusta) < 61 Then
            rrcd4.Fields("Description").Value = PD_DescrizioneBusta
        Else
            rrcd4.Fields("Description").Value = Mid(PD_DescrizioneBusta, 1, 60)

        End If


        rrcd4.Fields("Ref_Nr").Value = ""
        If Not IsDBNull(I_PD.BPNrPr.Text) Then
            rrcd4.Fields("NrPr").Value = I_PD.BPNrPr.Text
        End If

        rrcd4.Fields("idconto").Value = FF_InailE(PD_Contatto)

        xConto = rrcd4.Fields("idconto").Value

        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(xConto)
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(xConto)
        rrcd4.Fields("idContatto").Value = 0

        rrcd4.Fields("DataReport").Value = I_PD.BPDataReport.Text


        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("Eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0

        ' Employer rows go on the side opposite the totals: with Debito, the amount goes in
        ' Eurodepositi. For example, employer INAIL of 12 appears in europrelievi inside the total
        ' row and in Eurodepositi here.
        If I_PD.BPCombo1.Text = "Debito" Then
            rrcd4.Fields("Eurodepositi").Value = xInailE
        Else
            rrcd4.Fields("europrelievi").Value = xInailE
        End If

        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("Eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4.Fields("europrelievi").Value = 0
        End If

        If rrcd4.Fields("Eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("Eurodepositi").Value * -1
            rrcd4.Fields("Eurodepositi").Value = 0
        End If

        rrcd4.Fields("IdValuta").Value = PD_Val

        rrcd4.Fields("idsede").Value = Id_SedeGlobale

        rrcd4.Fields("numerotransazione").Value = NrTrans

        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR

        rrcd4.Fields("idprogettoadmin").Value = 0


        If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
            rrcd4.Fields("Badge").Value = F_Badge(PD_Contatto)
        End If

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("Eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value

        End If

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Definito").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        rrcd4.Fields("Dividi").Value = 1
        rrcd4.Update()
L_ReL:


        ' A zero employer INPS amount writes no row. Otherwise the full amount goes to the account
        ' from FF_InpsE, opposite the total row.
        If xInpsE = 0 Then GoTo L_RwL

        rrcd4.AddNew()

        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = NrTrans
        rrcd4.Fields("idsedecompetenza").Value = PD_SedeCom
        rrcd4.Fields("idsedeamm").Value = PD_SedeAmm


        rrcd4.Fields("dataTransazione").Value = I_PD.BPDatabusta.Text
        rrcd4.Fields("dataFattura").Value = I_PD.BPDatabusta.Text
        PD_DescrizioneBusta = "INPS  " & PD_Collaboratore & "  " & I_PD.BPDataReport.Text
        If Len(PD_DescrizioneBusta) < 61 Then
            rrcd4.Fields("Description").Value = PD_DescrizioneBusta
        Else
            rrcd4.Fields("Description").Value = Mid(PD_DescrizioneBusta, 1, 60)

        End If


        rrcd4.Fields("Ref_Nr").Value = ""
        If Not IsDBNull(I_PD.BPNrPr.Text) Then
            rrcd4.Fields("NrPr").Value = I_PD.BPNrPr.Text
        End If

        rrcd4.Fields("idconto").Value = FF_InpsE(PD_Contatto)

        xConto = rrcd4.Fields("idconto").Value
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(xConto)
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(xConto)

        rrcd4.Fields("idContatto").Value = 0

        rrcd4.Fields("DataReport").Value = I_PD.BPDataReport.Text


        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("Eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0

        If I_PD.BPCombo1.Text = "Debito" Then
            rrcd4.Fields("Eurodepositi").Value = xInpsE
        Else
            rrcd4.Fields("europrelievi").Value = xInpsE
        End If

        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("Eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4.Fields("europrelievi").Value = 0
        End If

        If rrcd4.Fields("Eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("Eurodepositi").Value * -1
            rrcd4.Fields("Eurodepositi").Value = 0
        End If

        rrcd4.Fields("IdValuta").Value = PD_Val


        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR

        rrcd4.Fields("idprogettoadmin").Value = 0


        If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
            rrcd4.Fields("Badge").Value = F_Badge(PD_Contatto)
        End If

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("Eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value

        End If

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("Definito").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        rrcd4.Fields("Dividi").Value = 1
        rrcd4.Update()

L_RwL:

        ' A zero employer other-fund amount writes no row. Otherwise the full amount goes to the
        ' account from FF_IdAltriFondiE.
        If xAltriFondiE = 0 Then GoTo L_ReF

        rrcd4.AddNew()

        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = NrTrans
        rrcd4.Fields("idsedecompetenza").Value = PD_SedeCom
        rrcd4.Fields("idsedeamm").Value = PD_SedeAmm


        rrcd4.Fields("dataTransazione").Value = I_PD.BPDatabusta.Text
        rrcd4.Fields("dataFattura").Value = I_PD.BPDatabusta.Text
        PD_DescrizioneBusta = "Altri Fondi  " & PD_Collaboratore & "  " & I_PD.BPDataReport.Text
        If Len(PD_DescrizioneBusta) < 61 Then
            rrcd4.Fields("Description").Value = PD_DescrizioneBusta
        Else
            rrcd4.Fields("Description").Value = Mid(PD_DescrizioneBusta, 1, 60)

        End If


        rrcd4.Fields("Ref_Nr").Value = ""
        If Not IsDBNull(I_PD.BPNrPr.Text) Then
            rrcd4.Fields("NrPr").Value = I_PD.BPNrPr.Text
        End If

        rrcd4.Fields("idconto").Value = FF_IdAltriFondiE(PD_Contatto)

        xConto = rrcd4.Fields("idconto").Value
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(xConto)
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(xConto)

        rrcd4.Fields("idContatto").Value = 0

        rrcd4.Fields("DataReport").Value = I_PD.BPDataReport.Text


        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("Eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        If I_PD.BPCombo1.Text = "Debito" Then
            rrcd4.Fields("Eurodepositi").Value = xAltriFondiE
        Else
            rrcd4.Fields("europrelievi").Value = xAltriFondiE
        End If

        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("Eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4.Fields("europrelievi").Value = 0
        End If

        If rrcd4.Fields("Eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("Eurodepositi").Value * -1
            rrcd4.Fields("Eurodepositi").Value = 0
        End If

        rrcd4.Fields("IdValuta").Value = PD_Val


        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
        rrcd4.Fields("idprogettoadmin").Value = 0


        If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
            rrcd4.Fields("Badge").Value = F_Badge(PD_Contatto)
        End If

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("Eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value

        End If

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("Definito").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        rrcd4.Fields("Dividi").Value = 1
        rrcd4.Update()

L_ReF:
        ' Skips the detail loop, which only runs in the split branch.
        GoTo Salta

        End If


        ' rrcd0 was closed after the contact lookup and is reopened here on the detail rows
        ' selected by the PD_StrDetBusta query text.
        rrcd0.Open(PD_StrDetBusta, cn, ADODB.CursorTypeEnum.adOpenKeyset,
               ADODB.LockTypeEnum.adLockPessimistic)

        On Error Resume Next



        ' Each detail row writes up to four partitadoppia rows: its own cost row and one share
        ' each of employer INAIL, INPS and other funds.
        Do While Not rrcd0.EOF
            ' A detail amount that is not numeric, or that IsNt rejects, writes no cost row and
            ' adds nothing to ArrotondamentoPercentuale. Control still goes to L_R, so the
            ' employer shares for that row are still posted.
            If Not IsNumeric(rrcd0.Fields("Eurodepositi").Value) Or IsNt(rrcd0.Fields("Eurodepositi").Value) Then GoTo L_R
            If IsNt(rrcd0.Fields("Eurodepositi").Value) Then GoTo L_R
            ' For example, a detail amount of 700 on a gross of 2000 gives cur = 35.
            cur = rrcd0.Fields("Eurodepositi").Value * 100 / xImportoLordo


            ' Cost row for this detail line, on the account stored in the detail row.
            rrcd4.AddNew()

            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = NrTrans
            rrcd4.Fields("idsedecompetenza").Value = PD_SedeCom
            rrcd4.Fields("idsedeamm").Value = PD_SedeAmm


            rrcd4.Fields("dataTransazione").Value = I_PD.BPDatabusta.Text
            rrcd4.Fields("dataFattura").Value = I_PD.BPDatabusta.Text
            ' The description comes from the detail row. When IsNt rejects it, "Emolumento" plus
            ' the contact text is used instead.
            If Not IsNt(rrcd0.Fields("Description").Value) Then
                rrcd4.Fields("Description").Value = rrcd0.Fields("Description").Value
            Else

                rrcd4.Fields("Description").Value = "Emolumento " & I_PD.BPDcContatto.Text
            End If

            rrcd4.Fields("Ref_Nr").Value = rrcd0.Fields("Ref_Nr").Value
            rrcd4.Fields("NrRes").Value = rrcd0.Fields("NrRes").Value
            rrcd4.Fields("Quantita").Value = 1

            If Not IsDBNull(I_PD.BPNrPr.Text) Then
                rrcd4.Fields("NrPr").Value = I_PD.BPNrPr.Text
            End If


            rrcd4.Fields("idconto").Value = rrcd0.Fields("idconto").Value

            xConto = rrcd4.Fields("idconto").Value

            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(xConto)
            rrcd4.Fields("idprogetto").Value = Progetto_Collegato(xConto)

            rrcd4.Fields("idContatto").Value = 0
            ' idContatto is set to the contact only for accounts that F_Anagrafica accepts. For
            ' all other accounts it stays 0.
            If F_Anagrafica(xConto) Then
                rrcd4.Fields("idContatto").Value = PD_Contatto
            End If


            rrcd4.Fields("DataReport").Value = I_PD.BPDataReport.Text

            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("Eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0

            ' Detail cost rows, like the employer rows, go to Eurodepositi with Debito, which is
            ' opposite the net-pay row.
            If I_PD.BPCombo1.Text = "Debito" Then
                rrcd4.Fields("Eurodepositi").Value = rrcd0.Fields("Eurodepositi").Value
            Else
                rrcd4.Fields("europrelievi").Value = rrcd0.Fields("Eurodepositi").Value
            End If

            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("Eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If

            If rrcd4.Fields("Eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("Eurodepositi").Value * -1
                rrcd4.Fields("Eurodepositi").Value = 0
            End If


            rrcd4.Fields("IdValuta").Value = PD_Val

            ' idprogettorendiconto and idprogettoadmin are taken from the detail row, whereas the
            ' employer share rows below use PD_ProgR for idprogettorendiconto.
            rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogetto").Value
            rrcd4.Fields("idprogettoadmin").Value = 0
            rrcd4.Fields("idprogettoadmin").Value = rrcd0.Fields("idprogettoadmin").Value


            If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                rrcd4.Fields("Badge").Value = F_Badge(PD_Contatto)
            End If

            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0

            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("Eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value

            End If

            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("Definito").Value = 0
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("ReportLocked").Value = 0
            rrcd4.Fields("EtsLocked").Value = 0
            rrcd4.Fields("Dividi").Value = 1
            rrcd4.Update()

            ' The percentage is added only after the cost row is written. With shares of 35 and
            ' 65, the total reaches 100 on the second row, and that row takes the remainders.
            ArrotondamentoPercentuale += cur

L_R:
            ' When IsNt holds for cur, it becomes 100, so the whole employer amount lands on this
            ' share.
            If IsNt(cur) Then cur = 100
            ' When IsNt holds for the product, no INAIL share row is written for this detail line,
            ' and TestImpPartita is left unchanged.
            If IsNt(xInailE * cur) Then GoTo Saltainail
            rrcd4.AddNew()

            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = NrTrans
            rrcd4.Fields("idsedecompetenza").Value = PD_SedeCom
            rrcd4.Fields("idsedeamm").Value = PD_SedeAmm


            rrcd4.Fields("dataTransazione").Value = I_PD.BPDatabusta.Text
            rrcd4.Fields("dataFattura").Value = I_PD.BPDatabusta.Text
            PD_DescrizioneBusta = "INAIL " & PD_Collaboratore & "  " & I_PD.BPDataReport.Text
            If Len(PD_DescrizioneBusta) < 61 Then
                rrcd4.Fields("Description").Value = PD_DescrizioneBusta
            Else
                rrcd4.Fields("Description").Value = Mid(PD_DescrizioneBusta, 1, 60)

            End If


            rrcd4.Fields("Ref_Nr").Value = ""
            If Not IsDBNull(I_PD.BPNrPr.Text) Then
                rrcd4.Fields("NrPr").Value = I_PD.BPNrPr.Text
            End If
            ' When PD_ProgR is exactly 10000001, the share goes to the fixed account from
            ' FF_InailE. Otherwise it goes to the detail row's own account, with the group taken
            ' from FF_GInailE.
            If PD_ProgR = 10000001 Then
                rrcd4.Fields("idconto").Value = FF_InailE(PD_Contatto)

                xConto = rrcd4.Fields("idconto").Value
                rrcd4.Fields("IdGruppo").Value = Conto_Collegato(xConto)
                rrcd4.Fields("idprogetto").Value = Progetto_Collegato(xConto)
                rrcd4.Fields("idContatto").Value = 0

            Else
                rrcd4.Fields("idconto").Value = rrcd0.Fields("idconto").Value

                rrcd4.Fields("IdGruppo").Value = FF_GInailE(PD_Contatto)
            End If

            ' idprogetto is recomputed from whichever account ended up in idconto, replacing the
            ' value set in the 10000001 branch.
            xConto = rrcd4.Fields("idconto").Value


            rrcd4.Fields("idprogetto").Value = Progetto_Collegato(xConto)

            rrcd4.Fields("idContatto").Value = 0

            rrcd4.Fields("DataReport").Value = I_PD.BPDataReport.Text


            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("Eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0

            ' FormatNumber rounds the share to cents. For example, 12.34 × 35 / 100 = 4.319
            ' becomes 4.32, and the text is then converted back into the Double.
            TestImpPartitaQO = FormatNumber(xInailE * cur / 100, 2)
            ' Shares are rounded to two decimals, so the row on which the accumulated percentage
            ' reaches exactly 100 takes the remainder instead, and the INAIL rows add up to
            ' xInailE to the cent. With a split of 35 and 65 and xInailE of 10.01, the first row
            ' gets 3.50 and the last gets 10.01 - 3.50 = 6.51. The test compares the running
            ' Double rounded to two decimals.
            If Math.Round(ArrotondamentoPercentuale, 2) = 100 Then
                TestImpPartitaQO = xInailE - TestImpPartita
            End If

            If I_PD.BPCombo1.Text = "Debito" Then
                rrcd4.Fields("Eurodepositi").Value = TestImpPartitaQO
            Else
                rrcd4.Fields("europrelievi").Value = TestImpPartitaQO
            End If

            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("Eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If

            If rrcd4.Fields("Eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("Eurodepositi").Value * -1
                rrcd4.Fields("Eurodepositi").Value = 0
            End If

            ' The running sum is what the remainder formula subtracts on the row that reaches 100
            ' percent.
            TestImpPartita += TestImpPartitaQO

            rrcd4.Fields("IdValuta").Value = PD_Val


            ' Employer share rows report on PD_ProgR, while idprogettoadmin follows the detail
            ' row.
            rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR

            rrcd4.Fields("idprogettoadmin").Value = rrcd0.Fields("idprogettoadmin").Value


            If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                rrcd4.Fields("Badge").Value = F_Badge(PD_Contatto)
            End If

            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0

            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("Eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value

            End If

            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("Definito").Value = 0
            rrcd4.Fields("ReportLocked").Value = 0
            rrcd4.Fields("EtsLocked").Value = 0
            rrcd4.Fields("Dividi").Value = 1
            rrcd4.Update()
Saltainail:

            ' The INPS share follows the same steps as the INAIL share, with its own running total
            ' in ImportoOneri0.
            If IsNt(cur) Then cur = 100
            If IsNt(xInpsE * cur) Then GoTo Saltainps
            rrcd4.AddNew()

            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = NrTrans
            rrcd4.Fields("idsedecompetenza").Value = PD_SedeCom
            rrcd4.Fields("idsedeamm").Value = PD_SedeAmm


            rrcd4.Fields("dataTransazione").Value = I_PD.BPDatabusta.Text
            rrcd4.Fields("dataFattura").Value = I_PD.BPDatabusta.Text
            PD_DescrizioneBusta = "INPS  " & PD_Collaboratore & "  " & I_PD.BPDataReport.Text
            If Len(PD_DescrizioneBusta) < 61 Then
                rrcd4.Fields("Description").Value = PD_DescrizioneBusta
            Else
                rrcd4.Fields("Description").Value = Mid(PD_DescrizioneBusta, 1, 60)

            End If


            rrcd4.Fields("Ref_Nr").Value = ""
            If Not IsDBNull(I_PD.BPNrPr.Text) Then
                rrcd4.Fields("NrPr").Value = I_PD.BPNrPr.Text
            End If
            ' When PD_ProgR is 10000001, the share goes to the account from FF_InpsE. Otherwise it
            ' goes to the detail row's account, with the group from FF_GInpsE. idprogetto is then
            ' recomputed from the final account.
            If PD_ProgR = 10000001 Then
                rrcd4.Fields("idconto").Value = FF_InpsE(PD_Contatto)

                xConto = rrcd4.Fields("idconto").Value
                rrcd4.Fields("IdGruppo").Value = Conto_Collegato(xConto)
                rrcd4.Fields("idprogetto").Value = Progetto_Collegato(xConto)
            Else
                rrcd4.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                rrcd4.Fields("IdGruppo").Value = FF_GInpsE(PD_Contatto)
            End If

            rrcd4.Fields("idContatto").Value = 0
            xConto = rrcd4.Fields("idconto").Value
            rrcd4.Fields("idprogetto").Value = Progetto_Collegato(xConto)

            rrcd4.Fields("DataReport").Value = I_PD.BPDataReport.Text


            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("Eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0

            ' For example, employer INPS of 300 with shares 35 and 65: the first row gets 105.00.
            ' On the second row the percentage total reaches 100, so it gets 300 - 105 = 195.00.
            TestImpPartitaQO = FormatNumber(xInpsE * cur / 100, 2)
            If Math.Round(ArrotondamentoPercentuale, 2) = 100 Then
                TestImpPartitaQO = xInpsE - ImportoOneri0
            End If

            If I_PD.BPCombo1.Text = "Debito" Then
                rrcd4.Fields("Eurodepositi").Value = TestImpPartitaQO
            Else
                rrcd4.Fields("europrelievi").Value = TestImpPartitaQO
            End If

            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("Eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If

            If rrcd4.Fields("Eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("Eurodepositi").Value * -1
                rrcd4.Fields("Eurodepositi").Value = 0
            End If

            ' ImportoOneri0 accumulates only INPS shares, so each charge's remainder is computed
            ' independently of the others.
            ImportoOneri0 += TestImpPartitaQO

            rrcd4.Fields("IdValuta").Value = PD_Val


            rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR

            rrcd4.Fields("idprogettoadmin").Value = rrcd0.Fields("idprogettoadmin").Value


            If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                rrcd4.Fields("Badge").Value = F_Badge(PD_Contatto)
            End If
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0

            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("Eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value

            End If

            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("Definito").Value = 0
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("ReportLocked").Value = 0
            rrcd4.Fields("EtsLocked").Value = 0
            rrcd4.Fields("Dividi").Value = 1
            rrcd4.Update()
Saltainps:
            If IsNt(cur) Then cur = 100
            ' The other-fund share follows the same steps, with its running total kept in xIrpef3.
            If IsNt(xAltriFondiE * cur) Then GoTo SaltaAltriFondi
            rrcd4.AddNew()

            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = NrTrans
            rrcd4.Fields("idsedecompetenza").Value = PD_SedeCom
            rrcd4.Fields("idsedeamm").Value = PD_SedeAmm


            rrcd4.Fields("dataTransazione").Value = I_PD.BPDatabusta.Text
            rrcd4.Fields("dataFattura").Value = I_PD.BPDatabusta.Text
            PD_DescrizioneBusta = "AltriFondi  " & PD_Collaboratore & "  " & I_PD.BPDataReport.Text
            If Len(PD_DescrizioneBusta) < 61 Then
                rrcd4.Fields("Description").Value = PD_DescrizioneBusta
            Else
                rrcd4.Fields("Description").Value = Mid(PD_DescrizioneBusta, 1, 60)

            End If


            rrcd4.Fields("Ref_Nr").Value = ""

            If Not IsDBNull(I_PD.BPNrPr.Text) Then
                rrcd4.Fields("NrPr").Value = I_PD.BPNrPr.Text
            End If
            ' Outside project 10000001, idconto is the detail row's account, but IdGruppo is
            ' derived from the fixed FF_IdAltriFondiE account through Conto_Collegato.
            If PD_ProgR = 10000001 Then
                rrcd4.Fields("idconto").Value = FF_IdAltriFondiE(PD_Contatto)
                xConto = rrcd4.Fields("idconto").Value
                rrcd4.Fields("IdGruppo").Value = Conto_Collegato(xConto)
            Else
                rrcd4.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                xConto = FF_IdAltriFondiE(PD_Contatto)
                rrcd4.Fields("IdGruppo").Value = Conto_Collegato(xConto)
            End If
            rrcd4.Fields("idContatto").Value = 0
            xConto = rrcd4.Fields("idconto").Value
            rrcd4.Fields("idprogetto").Value = Progetto_Collegato(xConto)

            rrcd4.Fields("DataReport").Value = I_PD.BPDataReport.Text


            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("Eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0

            ' Same remainder rule: the row that brings the percentage total to 100 gets
            ' xAltriFondiE minus the other-fund shares already posted.
            TestImpPartitaQO = FormatNumber(xAltriFondiE * cur / 100, 2)
            If Math.Round(ArrotondamentoPercentuale, 2) = 100 Then
                TestImpPartitaQO = xAltriFondiE - xIrpef3
            End If

            If I_PD.BPCombo1.Text = "Debito" Then
                rrcd4.Fields("Eurodepositi").Value = TestImpPartitaQO
            Else
                rrcd4.Fields("europrelievi").Value = TestImpPartitaQO
            End If

            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("Eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If

            If rrcd4.Fields("Eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("Eurodepositi").Value * -1
                rrcd4.Fields("Eurodepositi").Value = 0
            End If

            xIrpef3 += TestImpPartitaQO

            rrcd4.Fields("IdValuta").Value = PD_Val


            rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR

            rrcd4.Fields("idprogettoadmin").Value = rrcd0.Fields("idprogettoadmin").Value


            If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                rrcd4.Fields("Badge").Value = F_Badge(PD_Contatto)
            End If
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0

            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("Eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value

            End If

            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("Definito").Value = 0
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("ReportLocked").Value = 0
            rrcd4.Fields("EtsLocked").Value = 0
            rrcd4.Fields("Dividi").Value = 1
            rrcd4.Update()
SaltaAltriFondi:

            ' Advances to the next detail row. Employer shares are written for every detail row
            ' reached, including those whose cost row was skipped.
            rrcd0.MoveNext()
        Loop

        rrcd0.Close()



' Both branches meet here: the whole-amount branch through GoTo Salta, and the split branch after
' the loop.
Salta:
        ' The rounding difference is posted under the same NrTrans, while rrcd4 is still open.
        If Not IsNt(ArrPrec) Then
            BPRegistra_arrotondamento(ArrPrec, NrTrans)


        End If
        ' rrcd4 is closed only after all rows, including the rounding row, have been written.
        rrcd4.Close()


        Close_rrcd()

        'Registra agli atti del Loco
        I_PD.BP_NrTr.Text = NrTrans


        ' The transaction number is then propagated through P_AggiornaLoco and P_AggiornaNrPr for
        ' the global site.
        P_AggiornaLoco(NrTrans, Id_SedeGlobale)


        P_AggiornaNrPr(NrTrans, Id_SedeGlobale)
        ' If opening the header fails, L2 resumes at L1, which skips the header and the copies but
        ' still empties the work tables.
        On Error GoTo L2

        sql = "Select * from BusteTesta where NumeroTransazione=" & NrTrans & " and idsedelocale = " & Id_SedeGlobale
        rrcd5.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset,
             ADODB.LockTypeEnum.adLockPessimistic)
        On Error Resume Next
        ' The header is looked up by NrTrans and local site. An existing one is updated in place;
        ' otherwise a new record is appended.
        If rrcd5.EOF Then
            rrcd5.AddNew()
        End If

        rrcd5.Fields("Acconti").Value = I_PD.BPAccontiInB.Text
        rrcd5.Fields("AltreTrattenute").Value = I_PD.BPAltreTratt.Text
        ' Conguaglio, detrazione, gross IRPEF and the regional and municipal additions are stored
        ' as 0, while IrpefNetta and NettoInBusta come from the form.
        rrcd5.Fields("ConguaglioIrpef").Value = 0
        rrcd5.Fields("Databusta").Value = I_PD.BPDatabusta.Text
        If IsDate(I_PD.BPDataReport.Text) Then
            rrcd5.Fields("DataReport").Value = I_PD.BPDataReport.Text
        End If
        rrcd5.Fields("Debito_Credito").Value = I_PD.BPCombo1.Text
        rrcd5.Fields("Debito_CreditoConguaglio").Value = I_PD.BPCombo1.Text
        rrcd5.Fields("DetrazioneIrpef").Value = 0

        rrcd5.Fields("idContatto").Value = PD_Contatto
        rrcd5.Fields("Donazione").Value = xDonazione
        rrcd5.Fields("idprogetto").Value = PD_ProgR
        rrcd5.Fields("idsede").Value = PD_SedeCom

        rrcd5.Fields("IdValuta").Value = PD_Val
        rrcd5.Fields("InailDatore").Value = xInailE
        rrcd5.Fields("InailDipendente").Value = xInailP
        ' The employer other-funds amount is stored in OneriOng0 and the employee part in Oneri0.
        rrcd5.Fields("OneriOng0").Value = xAltriFondiE
        rrcd5.Fields("Oneri0").Value = xAltriFondiP
        rrcd5.Fields("InpsDatore").Value = xInpsE
        rrcd5.Fields("InpsDipendente").Value = xInpsP
        rrcd5.Fields("IrpefLorda").Value = 0
        rrcd5.Fields("NettoInBusta").Value = I_PD.BPNettoBusta.Text
        rrcd5.Fields("IrpefNetta").Value = I_PD.BPIrpefNetta.Text
        rrcd5.Fields("AddRegionale").Value = 0

        rrcd5.Fields("AddComunale").Value = 0

        rrcd5.Fields("ImponibileInps").Value = I_PD.BPImponibileInps.Text
        rrcd5.Fields("ImponibileInail").Value = I_PD.BPImponibileInail.Text


        ' The INPS rate is the total contribution over the taxable base, rounded to four decimals.
        ' For example, 390 on 1300 gives 0.3. When IsNt rejects the base, the rate stays 0.
        Dim ImpInps As Double = rrcd5.Fields("ImponibileInps").Value

        Dim AliqINps As Double = 0
        If Not IsDBNull(xInpsE + xInpsP) And Not IsNt(ImpInps) Then
            AliqINps = Math.Round((xInpsE + xInpsP) / ImpInps, 4)
        End If
        rrcd5.Fields("AlInps").Value = AliqINps

        Dim ImpInail As Double = rrcd5.Fields("ImponibileInail").Value
        Dim AliqINail As Double = 0
        ' The INAIL rate is computed the same way, and is set only when IsNt rejects neither the
        ' contribution nor the base.
        If Not IsNt(xInailE + xInailP) And Not IsNt(ImpInail) Then
            AliqINail = Math.Round((xInailE + xInailP) / ImpInail, 4)
        End If
        rrcd5.Fields("AlInail").Value = AliqINail


        rrcd5.Fields("ArrPrecedente").Value = I_PD.BPArrPrecedente.Text
        rrcd5.Fields("ArrAttuale").Value = I_PD.BPArrAttuale.Text
        rrcd5.Fields("idsedeamm").Value = PD_SedeAmm

        ' An empty AccontiPagamenti on this header is set to 0. The SQL below does the same for
        ' every header row in the table.
        If IsNt(rrcd5.Fields("AccontiPagamenti").Value) Then
            rrcd5.Fields("AccontiPagamenti").Value = 0
        End If

        rrcd5.Fields("idsedelocale").Value = Id_SedeGlobale
        rrcd5.Fields("numerotransazione").Value = NrTrans

        rrcd5.Update()

        BPMemorizzaId = 0


        ' After the first Update the record is read for IdBusta. BPMemorizzaId stays 0 when the
        ' field is DBNull.
        If Not IsDBNull(rrcd5.Fields("IdBusta").Value) Then
            BPMemorizzaId = rrcd5.Fields("IdBusta").Value

        End If
        rrcd5.Update()

        rrcd5.Close()

        ' This update has no filter on the slip, so it fills null AccontiPagamenti across all of
        ' bustetesta.
        sql = "update bustetesta set AccontiPagamenti=0 where AccontiPagamenti is null "
        EseguiSqlComm(sql)

        ' When IsNt holds for the id read back, a new one is taken from GiveIdBusteT and written
        ' to the header found by NrTrans and site.
        If IsNt(BPMemorizzaId) Then
            BPMemorizzaId = GiveIdBusteT()

            sql = "update bustetesta set idbusta= " & BPMemorizzaId & " where NumeroTransazione = " & NrTrans & " And idsedelocale = " & Id_SedeGlobale
            EseguiSqlComm(sql)

        End If

        ' The update has no WHERE, so every row of Tabella_Buste gets this IdBusta. The table is
        ' emptied at L1, so it holds only the rows staged since the last run that reached L1.
        sql = "Update " & Tabella_Buste & " Set IdBustaPaga=" & BPMemorizzaId
        cn.Execute(sql)

        ' From here on, a failing statement shows its message, has the text saved by
        ' SalvaInTxtComando, and then execution resumes at the next statement.
        On Error GoTo L3

        ' The work table BustePagaIrpef & NomePc is copied into BustePagaIrpef under this IdBusta,
        ' keeping only rows with idconto above 0.
        sql = " INSERT INTO BustePagaIrpef"
        sql = sql & vbCrLf & "            (idbusta"
        sql = sql & vbCrLf & "            ,idConto"
        sql = sql & vbCrLf & "            ,ImportoDare"
        sql = sql & vbCrLf & "            ,ImportoAvere)"
        sql = sql & vbCrLf & " SELECT"
        sql = sql & vbCrLf & "" & BPMemorizzaId
        sql = sql & vbCrLf & "            ,idConto"
        sql = sql & vbCrLf & "            ,ImportoDare"
        sql = sql & vbCrLf & "            ,ImportoAvere "
        sql = sql & vbCrLf & " FROM BustePagaIrpef" & NomePc & " where  idconto >0"
        cn.Execute(sql)


        'BUSTE DETTAGLIO CONSIDERATE PER IMPORTI EMOLUMENTO
        Dim data1 As Date
        ' The report date comes from the form, and StringaData turns it into the SQL text of the
        ' insert.
        data1 = I_PD.BPDataReport.Text


        ' Each staged detail row becomes a BusteDettaglio row under this IdBusta, stamped with the
        ' report date.
        sql = " INSERT INTO BusteDettaglio"
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " DataReport"
        sql = sql & vbCrLf & "  , Description"
        sql = sql & vbCrLf & "  , Eurodepositi"
        sql = sql & vbCrLf & "  , europrelievi"
        sql = sql & vbCrLf & "  , IdBusta"
        sql = sql & vbCrLf & "  , idconto"
        sql = sql & vbCrLf & "  , idconto1"
        sql = sql & vbCrLf & "  , idprogetto"
        sql = sql & vbCrLf & "  , importodepositi"
        sql = sql & vbCrLf & "  , importoprelievi"
        sql = sql & vbCrLf & "  , percentualeprogetto"
        sql = sql & vbCrLf & "  , Ref_Nr"
        sql = sql & vbCrLf & "  , idprogettoadmin"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " SELECT"
        sql = sql & vbCrLf & StringaData(data1)
        sql = sql & vbCrLf & "  , Description"
        sql = sql & vbCrLf & "  , Eurodepositi"
        sql = sql & vbCrLf & "  , europrelievi"
        sql = sql & vbCrLf & "  ,  " & BPMemorizzaId
        sql = sql & vbCrLf & "  , idconto"
        sql = sql & vbCrLf & "  , idconto1"
        sql = sql & vbCrLf & "  , idprogetto"
        sql = sql & vbCrLf & "  , importodepositi"
        sql = sql & vbCrLf & "  , importoprelievi"
        Dim xNew As Integer

        ' xNew is the gross in cents as an Integer: 2000 gives 200000. Concatenating an Integer
        ' puts no decimal separator into the SQL text. A detail amount of 700 then gives 700 × 100
        ' / 200000 = 0.35 in percentualeprogetto.
        xNew = xImportoLordo * 100
        sql = sql & vbCrLf & "  , Eurodepositi * 100 / " & xNew
        sql = sql & vbCrLf & "  ,  Ref_Nr"
        sql = sql & vbCrLf & "  ,  idprogettoadmin"
        sql = sql & vbCrLf & " FROM " & Tabella_Buste
        cn.Execute(sql)

        Close_rrcd()

        ' The normal path jumps over both error handlers to the cleanup.
        GoTo L1

' Reached only when opening the header fails. Resume clears the error and continues at the
' cleanup.
L2:
        Resume L1
' The handler for the header-id update and the final copies: it shows and saves the error text,
' then carries on with the next statement.
L3:

        sql = Err().Description
        MsgBox(Err().Description)

        SalvaInTxtComando(sql)
        Resume Next

L1:

        ' Both work tables are emptied on every path that reaches L1, so the next slip starts from
        ' empty tables.
        cn.Execute("delete  from BusteTesta" & NomePc)

        cn.Execute("delete  from " & Tabella_Buste)

        ' The stored slip id is reset so that it does not carry over to the next registration.
        BPMemorizzaId = 0

        On Error Resume Next
' Exit point, also reached directly when the contact lookup finds no row.
JJ:

    End Sub

End Module
