' Creates a new double-entry transaction that posts the IVA debit for a source transaction.
' Addebita_IvaIntra obtains a new transaction number and copies into it the partitadoppiaintra
' rows posted on account IdContoiva, summing their net amount in Pd_1. It then adds one row for
' the IVA total, or for Pd_1 when there is no IVA total, and a further row for the taxable amount
' when that differs from Pd_1. Finally it links the source and new transaction numbers in
' partitadoppiaCollegate and passes the new number to follow-up routines. All queries share the
' form's connection cn, the recordsets rrcd0, rrcd1 and rrcd4, and the sql string, so each
' recordset must be closed before it is opened on a new query.
Imports ADODB

Partial Friend Class I_IvaIntra
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Builds transaction Nr_ContatorePdGC from source transaction Nr_ContatorePd of sede
    ''' Id_SedeGlobale. Errors never abort it: the L1 handler resumes at the next statement. Once
    ''' the copy loop has run, On Error Resume Next is in force, so failing statements are skipped
    ''' silently until the block for the taxable amount re-arms L1.
    ''' </summary>
    Private Sub Addebita_IvaIntra()
        On Error GoTo L1

        Dim Pd_1 As Double
        Dim Pd_2 As Double
        Dim Iva_Reg As Double
        Dim Descr As String

        Dim IvaReg As Double
        Dim Imponibile As Double

        ' The description includes the text selected in DataCombo2 and is cut to 60 characters.
        ' The same text is written to every row created here.
        Descr = "IVA A Debito " & DataCombo2.Text
        Descr = Microsoft.VisualBasic.Left(Descr, 60)

        ' The counter is reset, and AggiornaProgressivoPrimaNotaserie is called again for as long
        ' as IsNothing.IsNt holds for it. There is no retry limit, so execution stays in this loop
        ' until a number is obtained.
        Nr_ContatorePdGC = 0

L0:
        ErrorHandling.AggiornaProgressivoPrimaNotaserie(Nr_ContatorePdGC)
        If IsNothing.IsNt(Nr_ContatorePdGC) Then GoTo L0

        ' Source rows are the intra-table entries on account IdContoiva in the source transaction
        ' of this sede. The values are concatenated into the SQL text, so they must be numeric.
        sql = "Select * from partitadoppiaintra "
        sql = sql & vbCrLf & " where idconto = " & IdContoiva
        sql = sql & vbCrLf & " and idsede = " & Id_SedeGlobale
        sql = sql & vbCrLf & " AND Numerotransazione =" & Nr_ContatorePd
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' rrcd4 serves only as the insert target for partitadoppia; the filter on transaction 0
        ' limits the rows it loads to those with that number.
        rrcd4.Open("select * from partitadoppia where numerotransazione =0", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' Each source row produces one new row in the new transaction, copying dates, currency,
        ' exchange rate and amounts from the source row.
        Do While Not rrcd0.EOF
            rrcd4.AddNew()
            ' From here on, a failing field assignment or Update is skipped and the loop
            ' continues. This mode stays in force for the rest of the method unless the
            ' taxable-amount block re-arms L1.
            On Error Resume Next
            rrcd4.Fields("numerotransazione").Value = Nr_ContatorePdGC
            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            ' ref_nr and NumerofatturaAcquisto both hold the source number, which ties each new
            ' row back to the source transaction.
            rrcd4.Fields("ref_nr").Value = Nr_ContatorePd
            If Not IsDBNull(NrPr.Text) Then
                rrcd4.Fields("NrPr").Value = NrPr.Text
            End If
            rrcd4.Fields("NumerofatturaAcquisto").Value = Nr_ContatorePd
            rrcd4.Fields("idconto").Value = rrcd0.Fields("idconto").Value
            ' In this loop, group and project are looked up from the account. The single rows
            ' added later copy them from a template row instead.
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("idcontatto").Value = 0
            If Not IsDBNull(rrcd0.Fields("idContatto").Value) Then
                rrcd4.Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
            End If
            rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("DataReport").Value = rrcd0.Fields("DataReport").Value
            rrcd4.Fields("DataTransazione").Value = rrcd0.Fields("DataTransazione").Value
            rrcd4.Fields("Description").Value = Descr
            rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
            rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
            ' The fixed values mark each new row as Correzione and Definito and unchecked, with no
            ' IVA treatment, rate, invoice number, deduction or payment.
            rrcd4.Fields("NumeroTransazioneTemp").Value = 0
            rrcd4.Fields("SezIva").Value = 0
            rrcd4.Fields("Spunta").Value = False
            rrcd4.Fields("Correzione").Value = True
            rrcd4.Fields("Definito").Value = True
            rrcd4.Fields("Aliquota").Value = 0
            rrcd4.Fields("DataFattura").Value = rrcd0.Fields("DataFattura").Value
            rrcd4.Fields("NumeroFattura").Value = 0
            rrcd4.Fields("QuotaDeduzione").Value = 0
            rrcd4.Fields("TassoCambio").Value = rrcd0.Fields("TassoCambio").Value
            rrcd4.Fields("tipoiva").Value = ""
            rrcd4.Fields("TraIva").Value = 0
            rrcd4.Fields("idsedecompetenza").Value = rrcd0.Fields("idsedecompetenza").Value
            rrcd4.Fields("idsedeamm").Value = rrcd0.Fields("idsedeamm").Value
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("IDPagamento").Value = 0
            rrcd4.Fields("eurodepositi").Value = rrcd0.Fields("eurodepositi").Value
            rrcd4.Fields("europrelievi").Value = rrcd0.Fields("europrelievi").Value
            rrcd4.Fields("importodepositi").Value = rrcd0.Fields("importodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd0.Fields("importoprelievi").Value
            ' Pd_1 accumulates withdrawals minus deposits over all copied rows. For example, one
            ' row with a deposit of 100 and one with a withdrawal of 22 give -100 + 22 = -78. It
            ' uses the euro columns, which the currency adjustment below leaves unchanged.
            Pd_1 = Pd_1 - rrcd4.Fields("eurodepositi").Value + rrcd4.Fields("europrelievi").Value
            ' The badge is taken from contact C_Contatto, not from the row's own contact.
            If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                rrcd4.Fields("Badge").Value = CaricaValore("contatti", "badge", "idcontatto", C_Contatto)
            End If
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            'Forziamo a zero i fuori euro se la valuta e euro
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            ' Report amounts are the currency amounts multiplied by C_TassoRend, and TassoReport
            ' stores the inverse rate. For example, C_TassoRend = 2 and importodepositi = 50 give
            ' Darerendiconto 100 and TassoReport 0.5.
            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * C_TassoRend
            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * C_TassoRend
            rrcd4.Fields("IsoValuta").Value = C_ValRend
            rrcd4.Fields("TassoReport").Value = 1 / C_TassoRend

            rrcd4.Update()

            rrcd0.MoveNext()
        Loop

        ' Both shared recordsets are closed here so the next queries can reopen them.
        rrcd4.Close()
        rrcd0.Close()

        sql = "Select * from partitadoppiaintra "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " idsede = " & Id_SedeGlobale
        sql = sql & vbCrLf & " AND Numerotransazione =" & Nr_ContatorePd
        sql = sql & vbCrLf & " AND TraIva = 1"

        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' Only the first TraIva = 1 row of the intra table contributes to Iva_Reg, as deposits
        ' minus withdrawals.
        If Not rrcd0.EOF Then Iva_Reg = Iva_Reg + rrcd0.Fields("eurodepositi").Value - rrcd0.Fields("europrelievi").Value

        rrcd0.Close()

        sql = "Select * from partitadoppia "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " idsede = " & Id_SedeGlobale
        sql = sql & vbCrLf & " AND Numerotransazione =" & Nr_ContatorePd
        sql = sql & vbCrLf & " AND TraIva = 1"
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' Pd_2 takes the first TraIva = 1 row of partitadoppia for the source transaction, as
        ' withdrawals minus deposits, which is the same sign convention as Pd_1.
        If Not rrcd0.EOF Then Pd_2 = Pd_2 - rrcd0.Fields("eurodepositi").Value + rrcd0.Fields("europrelievi").Value
        rrcd0.Close()

        IvaReg = 0
        ' IvaReg is the net deposits minus withdrawals of the source rows whose IVA treatment has
        ' a Tipo between 97 and 99. With no matching rows, SUM returns a single Null row, so EOF
        ' is false and the assignment fails. Under either error mode, IvaReg then stays 0, with at
        ' most a message from L1.
        sql = "Select Sum(EuroDepositi-Europrelievi) as Iva from partitadoppia " &
              "INNER JOIN  IvaTrattamento ON partitadoppia.TraIva = IvaTrattamento.IdAutoNumber "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " IvaTrattamento.Tipo Between 97 and 99 "
        sql = sql & vbCrLf & " AND partitadoppia.idsede = " & Id_SedeGlobale
        sql = sql & vbCrLf & " AND Numerotransazione =" & Nr_ContatorePd

        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then IvaReg = rrcd0.Fields("Iva").Value

        rrcd0.Close()
        ' Imponibile is Pd_1 minus IvaReg, rounded to cents with the default banker's rounding of
        ' Math.Round. For example, Pd_1 = 122 and IvaReg = 22 give 100.
        Imponibile = Pd_1 - IvaReg
        Imponibile = System.Math.Round(Imponibile, 2)

        'Sottraggo i soldi dell'iva
        If Not IsNothing.IsNt(IvaReg) Then
            sql = "Select * from partitadoppia "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " idsede = " & Id_SedeGlobale
            sql = sql & vbCrLf & " AND Numerotransazione =" & Nr_ContatorePd
            sql = sql & vbCrLf & " AND TraIva = 1"
            rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            rrcd4.Open("select * from partitadoppia where numerotransazione =0", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' If there is no TraIva = 1 row, nothing is added here, even though IvaReg is set.
            If Not rrcd0.EOF Then
                rrcd4.AddNew()

                ' Setting the mode again here means the branch runs the same way whether or not
                ' the copy loop ran.
                On Error Resume Next
                rrcd4.Fields("numerotransazione").Value = Nr_ContatorePdGC
                rrcd4.Fields("idsede").Value = Id_SedeGlobale
                rrcd4.Fields("ref_nr").Value = Nr_ContatorePd

                If Not IsDBNull(NrPr.Text) Then
                    rrcd4.Fields("NrPr").Value = NrPr.Text
                End If
                rrcd4.Fields("NumerofatturaAcquisto").Value = Nr_ContatorePd
                rrcd4.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                rrcd4.Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
                rrcd4.Fields("idcontatto").Value = 0
                If Not IsDBNull(rrcd0.Fields("idContatto").Value) Then
                    rrcd4.Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
                End If
                rrcd4.Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
                rrcd4.Fields("DataReport").Value = rrcd0.Fields("DataReport").Value
                rrcd4.Fields("DataTransazione").Value = rrcd0.Fields("DataTransazione").Value
                rrcd4.Fields("Description").Value = Descr
                rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
                rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                rrcd4.Fields("NumeroTransazioneTemp").Value = 0
                rrcd4.Fields("SezIva").Value = 0
                rrcd4.Fields("Spunta").Value = False
                rrcd4.Fields("Correzione").Value = True
                rrcd4.Fields("Definito").Value = True
                rrcd4.Fields("Aliquota").Value = 0
                rrcd4.Fields("DataFattura").Value = rrcd0.Fields("DataFattura").Value
                rrcd4.Fields("NumeroFattura").Value = 0
                rrcd4.Fields("QuotaDeduzione").Value = 0
                rrcd4.Fields("TassoCambio").Value = rrcd0.Fields("TassoCambio").Value
                rrcd4.Fields("tipoiva").Value = ""
                rrcd4.Fields("TraIva").Value = 0
                rrcd4.Fields("idsedecompetenza").Value = rrcd0.Fields("idsedecompetenza").Value
                rrcd4.Fields("idsedeamm").Value = rrcd0.Fields("idsedeamm").Value
                rrcd4.Fields("IDPagamento").Value = 0
                ' The amount is first written as a deposit, and the checks below move a negative
                ' value to the withdrawal side as a positive one. For example, IvaReg = -22 ends
                ' as europrelievi 22 and eurodepositi 0.
                rrcd4.Fields("eurodepositi").Value = IvaReg
                rrcd4.Fields("europrelievi").Value = 0
                rrcd4.Fields("importodepositi").Value = IvaReg
                rrcd4.Fields("importoprelievi").Value = 0

                'Cambio al segno
                If rrcd4.Fields("europrelievi").Value < 0 Then
                    rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                    rrcd4.Fields("europrelievi").Value = 0
                End If
                If rrcd4.Fields("eurodepositi").Value < 0 Then
                    rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                    rrcd4.Fields("eurodepositi").Value = 0
                End If

                'Cambio al segno
                If rrcd4.Fields("importoprelievi").Value < 0 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                    rrcd4.Fields("importoprelievi").Value = 0
                End If
                If rrcd4.Fields("importodepositi").Value < 0 Then
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                    rrcd4.Fields("importodepositi").Value = 0
                End If


                If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                    rrcd4.Fields("Badge").Value = CaricaValore("contatti", "badge", "idcontatto", C_Contatto)
                End If
                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0
                'Forziamo a zero i fuori euro se la valuta e euro
                If rrcd4.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                End If
                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0
                rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * C_TassoRend
                rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * C_TassoRend
                rrcd4.Fields("IsoValuta").Value = C_ValRend
                rrcd4.Fields("TassoReport").Value = 1 / C_TassoRend

                rrcd4.Update()
            End If
        Else
            ' Without IvaReg, the template is the row of the source transaction that is not TraIva
            ' = 1 and has the largest Eurodepositi, then the largest EuroPrelievi. The EXISTS
            ' admits the transaction only when one of its rows is on an account with
            ' Conti.idMastro 1 or 4. It does not restrict which row is picked.
            sql = "Select * from partitadoppia "
            sql = sql & vbCrLf & " where EXISTS (Select conti.idconto From Partitadoppia B INNER JOIN Conti on Conti.idconto=b.Idconto"
            sql = sql & vbCrLf & " WHERE B.idsede = partitadoppia.idsede"
            sql = sql & vbCrLf & " AND B.Numerotransazione =partitadoppia.Numerotransazione"
            sql = sql & vbCrLf & " AND (Conti.idMastro = 4 OR Conti.idMastro = 1))"
            sql = sql & vbCrLf & " AND NOT TraIva = 1"
            sql = sql & vbCrLf & " AND partitadoppia.idsede = " & Id_SedeGlobale
            sql = sql & vbCrLf & " AND partitadoppia.Numerotransazione =" & Nr_ContatorePd
            sql = sql & vbCrLf & " ORDER BY"
            sql = sql & vbCrLf & " Eurodepositi DESC"
            sql = sql & vbCrLf & " , EuroPrelievi Desc"

            rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            rrcd4.Open("select * from partitadoppia where numerotransazione =0", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not rrcd0.EOF Then
                rrcd4.AddNew()

                On Error Resume Next
                rrcd4.Fields("numerotransazione").Value = Nr_ContatorePdGC
                rrcd4.Fields("idsede").Value = Id_SedeGlobale
                rrcd4.Fields("ref_nr").Value = Nr_ContatorePd

                If Not IsDBNull(NrPr.Text) Then
                    rrcd4.Fields("NrPr").Value = NrPr.Text
                End If
                rrcd4.Fields("NumerofatturaAcquisto").Value = Nr_ContatorePd
                rrcd4.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                rrcd4.Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
                rrcd4.Fields("idcontatto").Value = 0
                If Not IsDBNull(rrcd0.Fields("idContatto").Value) Then
                    rrcd4.Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
                End If
                rrcd4.Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
                rrcd4.Fields("DataReport").Value = rrcd0.Fields("DataReport").Value
                rrcd4.Fields("DataTransazione").Value = rrcd0.Fields("DataTransazione").Value
                rrcd4.Fields("Description").Value = Descr
                rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
                rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                rrcd4.Fields("NumeroTransazioneTemp").Value = 0
                rrcd4.Fields("SezIva").Value = 0
                rrcd4.Fields("Spunta").Value = False
                rrcd4.Fields("Correzione").Value = True
                rrcd4.Fields("Definito").Value = True
                rrcd4.Fields("Aliquota").Value = 0
                rrcd4.Fields("DataFattura").Value = rrcd0.Fields("DataFattura").Value
                rrcd4.Fields("NumeroFattura").Value = 0
                rrcd4.Fields("QuotaDeduzione").Value = 0
                rrcd4.Fields("TassoCambio").Value = rrcd0.Fields("TassoCambio").Value
                rrcd4.Fields("tipoiva").Value = ""
                rrcd4.Fields("TraIva").Value = 0
                rrcd4.Fields("idsedecompetenza").Value = rrcd0.Fields("idsedecompetenza").Value
                rrcd4.Fields("idsedeamm").Value = rrcd0.Fields("idsedeamm").Value
                rrcd4.Fields("IDPagamento").Value = 0
                ' Here the whole net Pd_1 is posted as a single row, with the same sign handling
                ' as in the IVA branch.
                rrcd4.Fields("eurodepositi").Value = Pd_1
                rrcd4.Fields("europrelievi").Value = 0
                rrcd4.Fields("importodepositi").Value = Pd_1
                rrcd4.Fields("importoprelievi").Value = 0

                'Cambio al segno
                If rrcd4.Fields("europrelievi").Value < 0 Then
                    rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                    rrcd4.Fields("europrelievi").Value = 0
                End If
                If rrcd4.Fields("eurodepositi").Value < 0 Then
                    rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                    rrcd4.Fields("eurodepositi").Value = 0
                End If


                'Cambio al segno
                If rrcd4.Fields("importoprelievi").Value < 0 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                    rrcd4.Fields("importoprelievi").Value = 0
                End If
                If rrcd4.Fields("importodepositi").Value < 0 Then
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                    rrcd4.Fields("importodepositi").Value = 0
                End If

                If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                    rrcd4.Fields("Badge").Value = CaricaValore("contatti", "badge", "idcontatto", C_Contatto)
                End If
                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0
                'Forziamo a zero i fuori euro se la valuta e euro
                If rrcd4.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                End If
                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0
                rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * C_TassoRend
                rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * C_TassoRend
                rrcd4.Fields("IsoValuta").Value = C_ValRend
                rrcd4.Fields("TassoReport").Value = 1 / C_TassoRend
                rrcd4.Update()
            End If
        End If

        ' Both recordsets were opened by whichever branch ran, so both are closed before the next
        ' block reuses them.
        rrcd0.Close()
        rrcd4.Close()

        ' A row for the taxable amount is added when Imponibile is set and differs from Pd_1. That
        ' happens when IvaReg is non-zero, or when rounding changed Pd_1; for example, Pd_1 =
        ' 10.123 gives Imponibile 10.12.
        If Not IsNothing.IsNt(Imponibile) And Imponibile <> Pd_1 Then
            ' Errors in this block go to L1 again, so each one shows a message and logs sql before
            ' execution continues with the next statement.
            On Error GoTo L1

            ' This is the same template query as in the Else branch: the row with the largest
            ' Eurodepositi supplies account, group, project and dates for the taxable-amount row.
            sql = "Select * from partitadoppia "
            sql = sql & vbCrLf & " where EXISTS (Select conti.idconto From Partitadoppia B INNER JOIN Conti on Conti.idconto=b.Idconto"
            sql = sql & vbCrLf & " WHERE B.idsede = partitadoppia.idsede"
            sql = sql & vbCrLf & " AND B.Numerotransazione =partitadoppia.Numerotransazione"
            sql = sql & vbCrLf & " AND (Conti.idMastro = 4 OR Conti.idMastro = 1))"
            sql = sql & vbCrLf & " AND NOT TraIva = 1"
            sql = sql & vbCrLf & " AND partitadoppia.idsede = " & Id_SedeGlobale
            sql = sql & vbCrLf & " AND partitadoppia.Numerotransazione =" & Nr_ContatorePd
            sql = sql & vbCrLf & " ORDER BY"
            sql = sql & vbCrLf & " Eurodepositi DESC"
            sql = sql & vbCrLf & " , EuroPrelievi Desc"

            rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            rrcd4.Open("select * from partitadoppia where numerotransazione =0", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not rrcd0.EOF Then
                rrcd4.AddNew()
                rrcd4.Fields("numerotransazione").Value = Nr_ContatorePdGC
                rrcd4.Fields("idsede").Value = Id_SedeGlobale
                rrcd4.Fields("ref_nr").Value = Nr_ContatorePd
                If Not IsDBNull(NrPr.Text) Then rrcd4.Fields("NrPr").Value = NrPr.Text
                rrcd4.Fields("NumerofatturaAcquisto").Value = Nr_ContatorePd
                rrcd4.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                rrcd4.Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
                rrcd4.Fields("idcontatto").Value = 0
                If Not IsDBNull(rrcd0.Fields("idContatto").Value) Then
                    rrcd4.Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
                End If
                rrcd4.Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
                rrcd4.Fields("DataReport").Value = rrcd0.Fields("DataReport").Value
                rrcd4.Fields("DataTransazione").Value = rrcd0.Fields("DataTransazione").Value
                rrcd4.Fields("Description").Value = Descr
                rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
                rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                rrcd4.Fields("NumeroTransazioneTemp").Value = 0
                rrcd4.Fields("SezIva").Value = 0
                rrcd4.Fields("Spunta").Value = False
                rrcd4.Fields("Correzione").Value = True
                rrcd4.Fields("Definito").Value = True
                rrcd4.Fields("Aliquota").Value = 0
                rrcd4.Fields("DataFattura").Value = rrcd0.Fields("DataFattura").Value
                rrcd4.Fields("NumeroFattura").Value = 0
                rrcd4.Fields("QuotaDeduzione").Value = 0
                rrcd4.Fields("TassoCambio").Value = rrcd0.Fields("TassoCambio").Value
                rrcd4.Fields("tipoiva").Value = ""
                rrcd4.Fields("TraIva").Value = 0
                rrcd4.Fields("idsedecompetenza").Value = rrcd0.Fields("idsedecompetenza").Value
                rrcd4.Fields("idsedeamm").Value = rrcd0.Fields("idsedeamm").Value
                rrcd4.Fields("IDPagamento").Value = 0
                ' Imponibile is posted as a deposit and moved to the withdrawal side when it is
                ' negative, as in the earlier blocks.
                rrcd4.Fields("eurodepositi").Value = Imponibile
                rrcd4.Fields("europrelievi").Value = 0
                rrcd4.Fields("importodepositi").Value = Imponibile
                rrcd4.Fields("importoprelievi").Value = 0
                If rrcd4.Fields("europrelievi").Value < 0 Then
                    rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                    rrcd4.Fields("europrelievi").Value = 0
                End If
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

                If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                    rrcd4.Fields("Badge").Value = CaricaValore("contatti", "badge", "idcontatto", C_Contatto)
                End If
                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0
                If rrcd4.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                End If
                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0
                rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * C_TassoRend
                rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * C_TassoRend
                rrcd4.Fields("IsoValuta").Value = C_ValRend
                rrcd4.Fields("TassoReport").Value = 1 / C_TassoRend
                rrcd4.Update()
            End If
        End If
        ' When the block above did not run, both recordsets are already closed here, so each is
        ' closed only while still open.
        If rrcd0.State <> ObjectStateEnum.adStateClosed Then rrcd0.Close()
        If rrcd4.State <> ObjectStateEnum.adStateClosed Then rrcd4.Close()

        ' partitadoppiaCollegate records that the source and new transactions belong together. An
        ' existing link row for the source number is reused; otherwise a new one is added with the
        ' sede and the form name cut to 100 characters.
        sql = "select * from partitadoppiaCollegate"
        sql = sql & vbCrLf & " where numerotransazione = " & Nr_ContatorePd
        sql = sql & vbCrLf & " and  idsede = " & Id_SedeGlobale

        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            rrcd1.AddNew()
            rrcd1.Fields("idsede").Value = Id_SedeGlobale
            rrcd1.Fields("Form").Value = Microsoft.VisualBasic.Left(Me.Name, 100)
        End If
        ' All four numbers are cleared first, so a reused row keeps no earlier links and
        ' NumeroTransazione2 and NumeroTransazione3 end as 0. Then the first two slots receive the
        ' source number and the new number, each only when IsNothing.IsNt does not hold for it.
        rrcd1.Fields("numerotransazione").Value = 0
        rrcd1.Fields("NumeroTransazione1").Value = 0
        rrcd1.Fields("NumeroTransazione2").Value = 0
        rrcd1.Fields("NumeroTransazione3").Value = 0
        If Not IsNothing.IsNt(Nr_ContatorePd) Then rrcd1.Fields("numerotransazione").Value = Nr_ContatorePd
        If Not IsNothing.IsNt(Nr_ContatorePdGC) Then rrcd1.Fields("NumeroTransazione1").Value = Nr_ContatorePdGC

        rrcd1.Update()
        rrcd1.Close()

        ' The follow-up routines run only after all rows and the link row are written, and each
        ' receives the new transaction number. P_AggiornaNrPr is given Sede_Passaggio rather than
        ' Id_SedeGlobale.
        P_AggiornaLoco(Nr_ContatorePdGC, Id_SedeGlobale)

        P_AggiornaNrPr(Nr_ContatorePdGC, Sede_Passaggio)

        AggiornaScadenziari(Nr_ContatorePdGC, Id_SedeGlobale, False)

        CheckDifferenceReportNTransazione(Nr_ContatorePdGC, Id_SedeGlobale)

        Exit Sub
' The handler shows the error text, saves the current sql string through SalvaInTxtComando and
' resumes at the statement after the failing one, so the method keeps going. The saved sql is the
' last query built, which need not be the statement that failed.
L1:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

End Class
