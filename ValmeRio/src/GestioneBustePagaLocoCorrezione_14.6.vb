' Records the outgoing payment of a pay-slip advance as a double entry in PartitaDoppia. One row
' goes on the payment account C_contoCp with no contact, and one on the contact's own account,
' with the debit and credit sides mirrored. Registra calls it after the slip tables are saved and
' before AggiornaTabellaPagamento, which then uses the payment number this method may put in
' N_Pagamento. Clearing the advance while a payment number exists deletes that payment instead.
' Both legs use the one recordset rrcd4 in turn, and errors while saving are handed back to the
' caller after Close_rrcd.
Imports ADODB
Partial Class GestioneBustePagaLocoCorrezione_14
    Inherits System.Windows.Forms.Form

    'Registra uscita  pagamenti cedolino fornitori
    Private Sub RegistraPagamento()

        Dim C_ID_TRansazione As Double

        ' Nothing is written unless the payment date, payment account, payment currency and
        ' description are all set and at least one of advance amount and payment number is given.
        ' A missing report date falls back to the payment date.
        If IsNt(DataPagamento.Text) Then Exit Sub
        If IsNt(C_contoCp) Then Exit Sub
        If IsNt(C_valutaPagamento) Then Exit Sub
        If IsNt(Acconti.Text) And IsNt(N_Pagamento.Text) Then Exit Sub
        If IsNt(DescrizionePagamento.Text) Then Exit Sub
        If IsNt(DataReportPag.Text) Then DataReportPag.Text = DataPagamento.Text


        Dim C_importo As Decimal = 0
        Dim C_ImportoDare As Double = 0
        Dim C_Cambio As Double = 0
        Dim CAmbioRendiconto As Double = 0
        Dim C_Percentuale_Iva As Double = 0
        Dim C_ImportoIva As Double = 0
        Dim Tesmp As Double = 0
        Dim C_Tasso_Cambio_Competenza As Double


        C_importo = CDbl(IrpefLorda.Text)

        C_importo = C_importo + 0

        C_Tasso_Cambio_Competenza = 0


        ' C_Cambio holds the advance with its sign removed. The sign is read again from
        ' Acconti.Text below to choose the side, so for example -150 gives C_Cambio 150 booked on
        ' the opposite side.
        If Not IsNt(Acconti.Text) Then C_Cambio = CDbl(Acconti.Text)

        If C_Cambio < 0 Then C_Cambio = C_Cambio * -1

        If IsNt(Acconti.Text) And IsNt(N_Pagamento.Text) Then
            Close_rrcd()
            Exit Sub
        End If

        ' DateSerial rolls an overflowing day into the next month, so a payment on 31 January
        ' gives 1 February here. DataInizio is set back to the payment date itself before the
        ' amounts are written.
        DataInizio = CType(DataPagamento.Text, Date)
        DataInizio = DateSerial(Year(CType(DataPagamento.Text, Date)), Month(CType(DataPagamento.Text, Date)), (Day(CType(DataPagamento.Text, Date)) + 1))
        ' This currency text is what Cambio converts from in both legs.
        TextValuta = DataCombo3.Text

        ' An emptied advance with an existing payment number removes that payment. Its
        ' payment-table rows are matched on idsedelocale and its PartitaDoppia rows on idsede,
        ' both against Sede_Passaggio_Pagamento.
        If IsNt(Acconti.Text) And Not IsNt(N_Pagamento.Text) Then

            sql = "delete from bustetestapagamento"
            sql = sql & vbNewLine & " WHERE NumeroTransazione = "
            sql = sql & N_Pagamento.Text
            sql = sql & vbNewLine & " and idsedelocale = "
            sql = sql & CStr(Sede_Passaggio_Pagamento)
            cn.Execute(sql)

            sql = "delete from PartitaDoppia"
            sql = sql & vbNewLine & " WHERE NumeroTransazione = "
            sql = sql & N_Pagamento.Text
            sql = sql & vbNewLine & " and idsede = "
            sql = sql & CStr(Sede_Passaggio_Pagamento)
            cn.Execute(sql)



            Close_rrcd()
            Exit Sub

        End If

        ' Without a payment number, a new transaction number is taken from
        ' AggiornaProgressivoPrimaNota and the payment is tied to the global office. An existing
        ' number keeps the office already in Sede_Passaggio_Pagamento.
        If IsNt(N_Pagamento.Text) Then
            Call AggiornaProgressivoPrimaNota(C_ID_TRansazione)
            N_Pagamento.Text = C_ID_TRansazione
            Sede_Passaggio_Pagamento = Id_SedeGlobale
        Else

            C_ID_TRansazione = N_Pagamento.Text

        End If


        ' rs and rrcd4 refer to the same Recordset object. The rrcd4 field reads and the
        ' Cn_rcd1Update call below therefore act on the row being built in rs, and rs must be
        ' closed before the second leg reopens it.
        Dim rs As ADODB.Recordset
        rs = rrcd4

        ' First leg: the row of this transaction with no contact, the side on the payment account
        ' C_contoCp. The first matching row is reused, otherwise a new one is added.
        sql = "Select * from PartitaDoppia"
        sql = sql & vbNewLine & " WHERE NumeroTransazione = "
        sql = sql & CStr(C_ID_TRansazione)
        sql = sql & vbNewLine & " and idsede = "
        sql = sql & CStr(Sede_Passaggio_Pagamento)
        sql = sql & vbNewLine & " and (not idcontatto >0  or idcontatto is null) "


        rs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


        If rs.EOF = True Then
            rs.AddNew()
            rs.Fields("idsede").Value = Sede_Passaggio_Pagamento
            rs.Fields("numerotransazione").Value = N_Pagamento.Text
            rs.Fields("Correzione").Value = 0

        Else
            rs.MoveFirst()
        End If

        rs.Fields("idContatto").Value = 0

        rs.Fields("IdSedeCompetenza").Value = C_SedeCompetenza
        rs.Fields("IdSedeAmm").Value = C_SedeAmmPag

        rs.Fields("idprogetto").Value = 10000001
        rs.Fields("dataTransazione").Value = DataPagamento.Text
        rs.Fields("dataFattura").Value = DataPagamento.Text

        rs.Fields("Description").Value = DescrizionePagamento.Text
        rs.Fields("Ref_nr").Value = Ref_nr.Text
        rs.Fields("idconto").Value = C_contoCp


        ' The badge number is stored only for accounts for which F_UsaBadge returns True.
        If F_UsaBadge(rs.Fields("idconto").Value) = True Then
            rs.Fields("Badge").Value = N_Badge
        End If
        rs.Fields("IdGruppo").Value = Conto_Collegato(rs.Fields("idconto").Value)
        rs.Fields("datareport").Value = DataReportPag.Text
        rs.Fields("importodepositi").Value = 0
        rs.Fields("importoprelievi").Value = 0
        rs.Fields("eurodepositi").Value = 0
        rs.Fields("europrelievi").Value = 0

        DataInizio = CType(DataPagamento.Text, Date)


        ' Currency ids above 1001 keep the amount in the importo columns and get euro values
        ' through Cambio, dated with the slip's datareport rather than DataReportPag. Other
        ' currencies write the amount straight to the euro columns. A positive advance is a
        ' withdrawal on this leg and a negative one a deposit.
        If C_valutaPagamento > 1001 Then


            If CDbl(Acconti.Text) + 0 < 0 Then
                rs.Fields("importodepositi").Value = C_Cambio
                rs.Fields("importoprelievi").Value = 0
                rs.Fields("europrelievi").Value = 0
                rs.Fields("eurodepositi").Value = 0
            Else
                rs.Fields("europrelievi").Value = 0
                rs.Fields("eurodepositi").Value = 0
                rs.Fields("importodepositi").Value = 0
                rs.Fields("importoprelievi").Value = C_Cambio
            End If

            rs.Fields("europrelievi").Value = Cambio(TextValuta, rs.Fields("importoprelievi").Value, datareport.Text)
            rs.Fields("eurodepositi").Value = Cambio(TextValuta, rs.Fields("importodepositi").Value, datareport.Text)

        Else

            If CDbl(Acconti.Text) + 0 < 0 Then
                rs.Fields("eurodepositi").Value = C_Cambio
                rs.Fields("europrelievi").Value = 0
                rs.Fields("importoprelievi").Value = 0
                rs.Fields("importodepositi").Value = 0
            Else
                rs.Fields("importodepositi").Value = 0
                rs.Fields("importoprelievi").Value = 0
                rs.Fields("eurodepositi").Value = 0
                rs.Fields("europrelievi").Value = C_Cambio

            End If

        End If

        ' Any negative value is moved, with its sign flipped, to the opposite column of the same
        ' pair. For example europrelievi -30 becomes eurodepositi 30 and europrelievi 0.
        If rs.Fields("europrelievi").Value < 0 Then
            rs.Fields("eurodepositi").Value = rs.Fields("europrelievi").Value * -1
            rs.Fields("europrelievi").Value = 0
        End If
        If rs.Fields("eurodepositi").Value < 0 Then
            rs.Fields("europrelievi").Value = rs.Fields("eurodepositi").Value * -1
            rs.Fields("eurodepositi").Value = 0
        End If

        If rs.Fields("importoprelievi").Value < 0 Then
            rs.Fields("importodepositi").Value = rs.Fields("importoprelievi").Value * -1
            rs.Fields("importoprelievi").Value = 0
        End If
        If rs.Fields("importodepositi").Value < 0 Then
            rs.Fields("importoprelievi").Value = rs.Fields("importodepositi").Value * -1
            rs.Fields("importodepositi").Value = 0
        End If
        rs.Fields("IdValuta").Value = C_valutaPagamento
        rs.Fields("idprogettorendiconto").Value = Cd_Progetto

        ' From here a failure jumps to ErrPagamento, which raises the error again for the caller.
        On Error GoTo ErrPagamento
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        ' For currency 1001 the euro amounts are copied into the importo columns, so the report
        ' totals below are computed from them.
        If rrcd4.Fields("IdValuta").Value = 1001 Then

            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value

            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value

        End If

        ' DValuta and AValuta always end at zero.
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

        With rrcd4
            ' Report totals multiply the importo amounts by the F_TassoRendiconto rate for the
            ' currency, report date and project, and TassoCambio stores the reciprocal. With a
            ' rate of 0.8, an importodepositi of 100 gives Darerendiconto 80 and TassoCambio 1.25.
            .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("datareport").Value, .Fields("idprogettorendiconto").Value)
            .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("datareport").Value, .Fields("idprogettorendiconto").Value)
            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))

            .Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("datareport").Value, .Fields("idprogettorendiconto").Value)

        End With
        Cn_rcd1Update(rrcd4)

        ' After saving, every row after the first one that matched is deleted, so each transaction
        ' keeps a single row per leg.
        While rs.EOF = False
            rs.MoveNext()
            If rs.EOF = False Then rs.Delete()
        End While
        rs.Close()
        rs = Nothing

        rs = rrcd4

        ' Second leg: the row with a contact, booked on the contact's own account. That account is
        ' read again and also left in C_Conto.
        sql = "Select * from PartitaDoppia"
        sql = sql & vbNewLine & " WHERE NumeroTransazione = "
        sql = sql & CStr(C_ID_TRansazione)
        sql = sql & vbNewLine & " and idsede = "
        sql = sql & CStr(Sede_Passaggio_Pagamento)
        sql = sql & vbNewLine & " and  idcontatto >0  "
        rs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rs.EOF = True Then
            rs.AddNew()
            rs.Fields("idsede").Value = Sede_Passaggio_Pagamento
            rs.Fields("numerotransazione").Value = N_Pagamento.Text
            rs.Fields("Correzione").Value = 0

        Else
            rs.MoveFirst()
        End If

        rs.Fields("IdSedeCompetenza").Value = C_SedeCompetenza
        rs.Fields("IdSedeAmm").Value = C_SedeAmmPag

        rs.Fields("idprogetto").Value = 10000001
        rs.Fields("dataTransazione").Value = DataPagamento.Text
        rs.Fields("dataFattura").Value = DataPagamento.Text

        rs.Fields("Description").Value = DescrizionePagamento.Text
        rs.Fields("Ref_nr").Value = Ref_nr.Text
        rs.Fields("idContatto").Value = C_Contatto
        C_Conto = IdContoRiLeggi(rs.Fields("idContatto").Value)
        rs.Fields("idconto").Value = C_Conto
        rs.Fields("IdGruppo").Value = Conto_Collegato(rs.Fields("idconto").Value)
        rs.Fields("datareport").Value = DataReportPag.Text
        rs.Fields("importodepositi").Value = 0
        rs.Fields("importoprelievi").Value = 0
        rs.Fields("eurodepositi").Value = 0
        rs.Fields("europrelievi").Value = 0



        ' The sides mirror the first leg: a positive advance is a deposit here and a negative one
        ' a withdrawal. With Acconti 200 in euro, the first leg has europrelievi 200 and this one
        ' eurodepositi 200.
        If C_valutaPagamento > 1001 Then


            If CDbl(Acconti.Text) + 0 < 0 Then
                rs.Fields("importodepositi").Value = 0
                rs.Fields("importoprelievi").Value = C_Cambio
                rs.Fields("europrelievi").Value = 0
                rs.Fields("eurodepositi").Value = 0
            Else
                rs.Fields("europrelievi").Value = 0
                rs.Fields("eurodepositi").Value = 0
                rs.Fields("importodepositi").Value = C_Cambio
                rs.Fields("importoprelievi").Value = 0
            End If

            rs.Fields("europrelievi").Value = Cambio(TextValuta, rs.Fields("importoprelievi").Value, datareport.Text)
            rs.Fields("eurodepositi").Value = Cambio(TextValuta, rs.Fields("importodepositi").Value, datareport.Text)

        Else

            If CDbl(Acconti.Text) + 0 < 0 Then
                rs.Fields("eurodepositi").Value = 0
                rs.Fields("europrelievi").Value = C_Cambio
                rs.Fields("importoprelievi").Value = 0
                rs.Fields("importodepositi").Value = 0
            Else
                rs.Fields("importodepositi").Value = 0
                rs.Fields("importoprelievi").Value = 0
                rs.Fields("eurodepositi").Value = C_Cambio
                rs.Fields("europrelievi").Value = 0
            End If

        End If

        If rs.Fields("europrelievi").Value < 0 Then
            rs.Fields("eurodepositi").Value = rs.Fields("europrelievi").Value * -1
            rs.Fields("europrelievi").Value = 0
        End If
        If rs.Fields("eurodepositi").Value < 0 Then
            rs.Fields("europrelievi").Value = rs.Fields("eurodepositi").Value * -1
            rs.Fields("eurodepositi").Value = 0
        End If

        If rs.Fields("importoprelievi").Value < 0 Then
            rs.Fields("importodepositi").Value = rs.Fields("importoprelievi").Value * -1
            rs.Fields("importoprelievi").Value = 0
        End If
        If rs.Fields("importodepositi").Value < 0 Then
            rs.Fields("importoprelievi").Value = rs.Fields("importodepositi").Value * -1
            rs.Fields("importodepositi").Value = 0
        End If
        rs.Fields("IdValuta").Value = C_valutaPagamento
        rs.Fields("idprogettorendiconto").Value = Cd_Progetto

        On Error GoTo ErrPagamento

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        If rrcd4.Fields("IdValuta").Value = 1001 Then

            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value

            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value

        End If

        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

        With rrcd4
            .Fields("Darerendiconto").Value = .Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("datareport").Value, .Fields("idprogettorendiconto").Value)
            .Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("datareport").Value, .Fields("idprogettorendiconto").Value)
            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))

            .Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(.Fields("IdValuta").Value), .Fields("datareport").Value, .Fields("idprogettorendiconto").Value)

        End With
        Cn_rcd1Update(rrcd4)
        While rs.EOF = False
            rs.MoveNext()
            If rs.EOF = False Then rs.Delete()
        End While
        rs = Nothing


10:     Close_rrcd()
        Exit Sub
' The error details are copied before Close_rrcd runs, so the original number, source and
' description are what gets raised again.
ErrPagamento:
        Dim ErrNumero As Integer = Err.Number
        Dim ErrFonte As String = Err.Source
        Dim ErrDescrizione As String = Err.Description
        Close_rrcd()
        Err.Raise(ErrNumero, ErrFonte, ErrDescrizione)
        Resume 10
    End Sub




End Class
