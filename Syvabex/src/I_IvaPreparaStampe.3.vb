' Builds the yearly VAT settlement by emptying LiquidazioneIva and refilling it with one row per
' summary key and VAT section. If the user agrees, a carry-over row keyed "AP" is first added for
' each positive credit balance that IvaMensile holds for December 31 of the previous year. Ledger
' lines from partitadoppia for the chosen year are then summed by treatment, rate and deduction
' share. Each group is added into the purchase or sales columns of its matching LiquidazioneIva
' row, and the row is created when none matches. The routine ends by closing the recordsets and
' calling ElaboraIntraAnnuale.
Imports ADODB

Partial Class I_IvaPreparaStampe
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works through the connection cn, the shared recordsets rrcd0 and rrcd1 and the shared fields
    ''' Mese_Prima, Sigla, TblInput, sql and DetrazioneDiretta, so these keep the last values
    ''' written here after it returns.
    ''' </summary>
    Private Sub ElaboraAnnuale()
        ' When IsNt rejects the year text, the user is prompted and nothing is deleted or written.
        If IsNt(Anno.Text) Then
            MsgBox("Seleziona l'anno")
            Anno.Focus()

            Exit Sub
        End If
        ' Every row written in this run gets this period: for year N, December 31 of N.
        Mese_Prima = DateSerial(Anno.Text, 12, 31)
        ' The whole table is cleared, not only the chosen period, so each run rebuilds the
        ' settlement from nothing.
        EseguiSqlComm("delete  from liquidazioneiva")
        Dim DataPrima As Date
        ' December 31 of the year before is the date key of the credit balance that can be carried
        ' over.
        DataPrima = DateSerial(Anno.Text - 1, 12, 31)
        ' Answering No skips the carry-over; any other answer runs the Else branch.
        If MsgBox("Deduco il credito dell'anno precedente?", MsgBoxStyle.YesNo) = vbNo Then
        Else

            TblInput = " select * from IvaMensile where iddata = " & StringaData(DataPrima)
            Close_rrcd()
            rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            TblInput = " select * from LiquidazioneIva "
            rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Do While Not rrcd0.EOF
                ' Only positive credits are carried over, and each qualifying IvaMensile row adds
                ' its own "AP" row.
                If rrcd0.Fields("iddata").Value = DataPrima And rrcd0.Fields("SaldoCredito").Value > 0 Then
                    rrcd1.AddNew()
                    rrcd1.Fields("periodo").Value = Mese_Prima
                    rrcd1.Fields("Sigla").Value = "AP"
                    rrcd1.Fields("SezIva").Value = 0
                    rrcd1.Fields("IdValuta").Value = 1001
                    rrcd1.Fields("TraIva").Value = 0
                    rrcd1.Fields("descrizione").Value = "Riporto dal periodo precedente"
                    rrcd1.Fields("Aliquota").Value = 0
                    rrcd1.Fields("QuotaDeduzione").Value = 100
                    rrcd1.Fields("AImponibileValuta").Value = 0
                    rrcd1.Fields("AImponibileEuro").Value = 0
                    rrcd1.Fields("AIvaDeducibile").Value = 0
                    rrcd1.Fields("AIvaNonDeducibile").Value = 0
                    rrcd1.Fields("VImponibileValuta").Value = 0
                    rrcd1.Fields("VImponibileEuro").Value = 0
                    rrcd1.Fields("VIvaDebito").Value = 0


                    ' This overwrites the zero set above, so a credit of 1500 shows as
                    ' AIvaDeducibile 1500 on the purchase side.
                    rrcd1.Fields("AIvaDeducibile").Value = rrcd0.Fields("SaldoCredito").Value
                    rrcd1.Update()
                End If
                rrcd0.MoveNext()
            Loop

            rrcd0.Close()
            rrcd1.Close()
        End If

        ' Deposits and withdrawals are summed separately so that the sign can be chosen later, per
        ' side.
        sql = " SELECT "

        sql = sql & vbCrLf & " year([partitadoppia].[DataTransazione]) AS [anno],"
        sql = sql & vbCrLf & " IvaTrattamento.Sigla as Sigla,"

        sql = sql & vbCrLf & " partitadoppia.SezIva,"
        sql = sql & vbCrLf & " partitadoppia.TipoIva,"
        sql = sql & vbCrLf & " partitadoppia.TraIva,"
        sql = sql & vbCrLf & " partitadoppia.Aliquota,"
        sql = sql & vbCrLf & " partitadoppia.QuotaDeduzione,"
        sql = sql & vbCrLf & " Sum(partitadoppia.ImportoDepositi) AS [SommaDiImportoDepositi], "
        sql = sql & vbCrLf & " Sum(partitadoppia.ImportoPrelievi) AS [SommaDiImportoPrelievi],"
        sql = sql & vbCrLf & " Sum(partitadoppia.EuroDepositi) AS [SommaDiEuroDepositi], "
        sql = sql & vbCrLf & " Sum(partitadoppia.EuroPrelievi) AS [SommaDiEuroPrelievi],"

        sql = sql & vbCrLf & " IvaTrattamento.Sigla, IvaTipoTrattamento.Sigla,"
        sql = sql & vbCrLf & " IvaTipoTrattamento.Tipo,"
        sql = sql & vbCrLf & " IvaTrattamento.Descrizione,"
        sql = sql & vbCrLf & " IvaTipoTrattamento.DetrazioneIva"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " (partitadoppia "
        sql = sql & vbCrLf & " INNER JOIN IvaTrattamento "
        sql = sql & vbCrLf & " ON partitadoppia.TraIva = IvaTrattamento.IdAutoNumber) "
        sql = sql & vbCrLf & " INNER JOIN IvaTipoTrattamento "
        sql = sql & vbCrLf & " ON IvaTrattamento.Tipo = IvaTipoTrattamento.Tipo"
        sql = sql & vbCrLf & " inner join ivasezionale on partitadoppia.SezIva=ivasezionale.id"
        sql = sql & vbCrLf & " GROUP BY year([partitadoppia].[DataTransazione]),"
        sql = sql & vbCrLf & " IvaTrattamento.Sigla,"
        sql = sql & vbCrLf & " partitadoppia.SezIva,"
        sql = sql & vbCrLf & " partitadoppia.TipoIva,"
        sql = sql & vbCrLf & " partitadoppia.TraIva,"
        sql = sql & vbCrLf & " partitadoppia.Aliquota,"
        sql = sql & vbCrLf & " partitadoppia.QuotaDeduzione,"
        sql = sql & vbCrLf & " Year([partitadoppia].[DataTransazione]),"
        sql = sql & vbCrLf & " IvaTrattamento.Sigla,"
        sql = sql & vbCrLf & " IvaTipoTrattamento.Sigla,"
        sql = sql & vbCrLf & " IvaTipoTrattamento.Tipo,"
        sql = sql & vbCrLf & " IvaTrattamento.Descrizione,"
        sql = sql & vbCrLf & " IvaTipoTrattamento.DetrazioneIva"
        ' HAVING keeps only groups of the chosen year that have a VAT section and a TraIva above
        ' 1; CInt raises an error if the year text is not numeric.
        sql = sql & vbCrLf & " HAVING (((year([partitadoppia].[DataTransazione]))=" & CInt(Anno.Text) & ") AND (Not (partitadoppia.SezIva) Is Null) AND ((partitadoppia.TraIva)>1))"
        sql = sql & vbCrLf & " order BY partitadoppia.TraIva"

        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Do While Not rrcd0.EOF

            ' The default key joins treatment code and rate, so code NI at rate 0 gives "NI_0";
            ' the branches below replace it for special treatments.
            Sigla = rrcd0.Fields("Sigla").Value & "_" & rrcd0.Fields("Aliquota").Value
            If rrcd0.Fields("TraIva").Value = Tipo_IvaPD() Then
                Sigla = "P_" & rrcd0.Fields("Aliquota").Value
            ElseIf rrcd0.Fields("TraIva").Value = Tipo_IvaND() Then
                ' With no deduction share the key is F_; with a share it is P_, so those lines
                ' merge into the same row as Tipo_IvaPD lines of that rate.
                If IsNt(rrcd0.Fields("QuotaDeduzione").Value) Then
                    Sigla = "F_" & rrcd0.Fields("Aliquota").Value
                Else
                    Sigla = "P_" & rrcd0.Fields("Aliquota").Value
                End If
            ElseIf Strings.Left(Sigla, 3) = "IVA" Then
                Sigla = "I_" & rrcd0.Fields("Aliquota").Value
            End If
            TblInput = " select * from LiquidazioneIva"
            ' Single quotes are doubled so a key with an apostrophe still forms valid SQL.
            TblInput = TblInput & " where sigla = '" & Replace(Sigla, "'", "''") & "' and SezIva = " & rrcd0.Fields("SezIva").Value
            ' For Tipo 7 the deduction share is part of the match, so different shares get
            ' separate rows; otherwise groups that share key and section add into one row.
            If rrcd0.Fields("Tipo").Value = 7 Then 'ripartisce
                TblInput = TblInput & " and QuotaDeduzione = " & rrcd0.Fields("QuotaDeduzione").Value
            End If
            rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' No matching row means a new one is started and filled with the group's descriptive
            ' fields.
            If rrcd1.EOF Then
                rrcd1.AddNew()
                rrcd1.Fields("periodo").Value = Mese_Prima
                rrcd1.Fields("Sigla").Value = Sigla
                rrcd1.Fields("SezIva").Value = rrcd0.Fields("SezIva").Value
                rrcd1.Fields("TraIva").Value = rrcd0.Fields("TraIva").Value
                If Not IsNt(rrcd0.Fields("descrizione").Value) Then rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value
                If Not IsNt(rrcd0.Fields("Aliquota").Value) Then
                    ' DetrazioneDiretta is set to True only when a row is created at one of these
                    ' two rates, and this method never sets it back to False.
                    If rrcd0.Fields("Aliquota").Value = 41 Or rrcd0.Fields("Aliquota").Value = 74 Then
                        DetrazioneDiretta = True
                    End If
                End If
                rrcd1.Fields("Aliquota").Value = rrcd0.Fields("Aliquota").Value
                rrcd1.Fields("QuotaDeduzione").Value = rrcd0.Fields("QuotaDeduzione").Value
                rrcd1.Fields("AImponibileValuta").Value = 1001
                rrcd1.Fields("AImponibileEuro").Value = 0
                rrcd1.Fields("AIvaDeducibile").Value = 0
                rrcd1.Fields("AIvaNonDeducibile").Value = 0
                rrcd1.Fields("VImponibileValuta").Value = 1001
                rrcd1.Fields("VImponibileEuro").Value = 0
                rrcd1.Fields("VIvaDebito").Value = 0
            Else
                ' With an existing row, the first match becomes current and this group's amounts
                ' are added to its totals.
                rrcd1.MoveFirst()
            End If

            ' New rows restart these six amounts at zero, which also replaces the 1001 set above.
            ' Matched rows keep their amounts, so they keep adding up across groups that share a
            ' row.
            If rrcd1.EditMode = EditModeEnum.adEditAdd Then
                rrcd1.Fields("AImponibileValuta").Value = 0
                rrcd1.Fields("AImponibileEuro").Value = 0
                rrcd1.Fields("AIvaDeducibile").Value = 0
                rrcd1.Fields("AIvaNonDeducibile").Value = 0
                rrcd1.Fields("VImponibileValuta").Value = 0
                rrcd1.Fields("VImponibileEuro").Value = 0
            End If

            ' Types starting with A, plus RA (whose first letter is R), go to the purchase columns
            ' and all others to the sales columns; e.g. deposits of 1000 and withdrawals of 200
            ' add 800 to AImponibileEuro.
            If Strings.Left(rrcd0.Fields("tipoiva").Value, 1) = "A" Or rrcd0.Fields("tipoiva").Value = "RA" Then
                If rrcd0.Fields("TraIva").Value <> Tipo_IvaND() And rrcd0.Fields("TraIva").Value <> Tipo_IvaPD() And rrcd0.Fields("TraIva").Value <> Tipo_Iva() Then

                    ' On the purchase side, taxable amounts add deposits and subtract withdrawals:
                    ' the currency column uses the Importo sums and the euro column uses the Euro
                    ' sums.
                    If Not IsNt(rrcd0.Fields("SommaDiEuroDepositi").Value) Then rrcd1.Fields("AImponibileValuta").Value = rrcd1.Fields("AImponibileValuta").Value + rrcd0.Fields("SommaDiImportoDepositi").Value
                    If Not IsNt(rrcd0.Fields("SommaDiImportoPrelievi").Value) Then rrcd1.Fields("AImponibileValuta").Value = rrcd1.Fields("AImponibileValuta").Value - rrcd0.Fields("SommaDiImportoPrelievi").Value
                    If Not IsNt(rrcd0.Fields("SommaDiEuroDepositi").Value) Then rrcd1.Fields("AImponibileEuro").Value = rrcd1.Fields("AImponibileEuro").Value + rrcd0.Fields("SommaDiEuroDepositi").Value
                    If Not IsNt(rrcd0.Fields("SommaDiEuroPrelievi").Value) Then rrcd1.Fields("AImponibileEuro").Value = rrcd1.Fields("AImponibileEuro").Value - rrcd0.Fields("SommaDiEuroPrelievi").Value
                ElseIf rrcd0.Fields("TraIva").Value = Tipo_Iva() Then
                    If Not IsNt(rrcd0.Fields("SommaDiEuroDepositi").Value) Then rrcd1.Fields("AIvaDeducibile").Value = rrcd1.Fields("AIvaDeducibile").Value + rrcd0.Fields("SommaDiEuroDepositi").Value
                    If Not IsNt(rrcd0.Fields("SommaDiEuroPrelievi").Value) Then rrcd1.Fields("AIvaDeducibile").Value = rrcd1.Fields("AIvaDeducibile").Value - rrcd0.Fields("SommaDiEuroPrelievi").Value
                ElseIf rrcd0.Fields("TraIva").Value = Tipo_IvaPD() Then
                    If Not IsNt(rrcd0.Fields("SommaDiEuroDepositi").Value) Then rrcd1.Fields("AIvaDeducibile").Value = rrcd1.Fields("AIvaDeducibile").Value + rrcd0.Fields("SommaDiEuroDepositi").Value
                    If Not IsNt(rrcd0.Fields("SommaDiEuroPrelievi").Value) Then rrcd1.Fields("AIvaDeducibile").Value = rrcd1.Fields("AIvaDeducibile").Value - rrcd0.Fields("SommaDiEuroPrelievi").Value
                ElseIf rrcd0.Fields("TraIva").Value = Tipo_IvaND() Then
                    If Not IsNt(rrcd0.Fields("SommaDiEuroDepositi").Value) Then rrcd1.Fields("AIvaNonDeducibile").Value = rrcd1.Fields("AIvaNonDeducibile").Value + rrcd0.Fields("SommaDiEuroDepositi").Value
                    If Not IsNt(rrcd0.Fields("SommaDiEuroPrelievi").Value) Then rrcd1.Fields("AIvaNonDeducibile").Value = rrcd1.Fields("AIvaNonDeducibile").Value - rrcd0.Fields("SommaDiEuroPrelievi").Value
                End If
            Else
                ' The sales side reverses the sign, so deposits of 50 and withdrawals of 1050 add
                ' 1000; both taxable columns take the euro sums.
                If rrcd0.Fields("TraIva").Value <> Tipo_IvaND() And rrcd0.Fields("TraIva").Value <> Tipo_IvaPD() And rrcd0.Fields("TraIva").Value <> Tipo_Iva() Then
                    If Not IsNt(rrcd0.Fields("SommaDiEuroDepositi").Value) Then rrcd1.Fields("VImponibileValuta").Value = rrcd1.Fields("VImponibileValuta").Value - rrcd0.Fields("SommaDiEuroDepositi").Value
                    If Not IsNt(rrcd0.Fields("SommaDiEuroPrelievi").Value) Then rrcd1.Fields("VImponibileValuta").Value = rrcd1.Fields("VImponibileValuta").Value + rrcd0.Fields("SommaDiEuroPrelievi").Value
                    If Not IsNt(rrcd0.Fields("SommaDiEuroDepositi").Value) Then rrcd1.Fields("VImponibileEuro").Value = rrcd1.Fields("VImponibileEuro").Value - rrcd0.Fields("SommaDiEuroDepositi").Value
                    If Not IsNt(rrcd0.Fields("SommaDiEuroPrelievi").Value) Then rrcd1.Fields("VImponibileEuro").Value = rrcd1.Fields("VImponibileEuro").Value + rrcd0.Fields("SommaDiEuroPrelievi").Value

                ElseIf rrcd0.Fields("TraIva").Value = Tipo_Iva() Then
                    If Not IsNt(rrcd0.Fields("SommaDiEuroDepositi").Value) Then rrcd1.Fields("VIvaDebito").Value = rrcd1.Fields("VIvaDebito").Value - rrcd0.Fields("SommaDiEuroDepositi").Value
                    If Not IsNt(rrcd0.Fields("SommaDiEuroPrelievi").Value) Then rrcd1.Fields("VIvaDebito").Value = rrcd1.Fields("VIvaDebito").Value + rrcd0.Fields("SommaDiEuroPrelievi").Value
                End If


            End If
            ' Update saves either the new row or the edited totals before the next group is read.
            rrcd1.Update()



            ' rrcd1 is closed on each pass because the next group reopens it with a different
            ' filter.
            rrcd1.Close()
            rrcd0.MoveNext()

        Loop
        Close_rrcd()
        ' ElaboraIntraAnnuale runs only after the yearly rows are written, with Mese_Prima still
        ' set to the year's closing date.
        ElaboraIntraAnnuale()

    End Sub


End Class
