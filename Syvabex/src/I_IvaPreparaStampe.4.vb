' Aggregates ledger movements flagged intra = 1 for one month or one quarter into the
' LiquidazioneIva table, keyed by a short code and the VAT section. ElaboraIntraMensile builds a
' grouped SQL query from the form's Anno and Mese text and the Liquidazione setting. It then walks
' the grouped rows, finding or creating the matching LiquidazioneIva row and adding signed sums to
' its A-side or V-side columns. The period end passes through the shared ApriDbSede.Stringa and is
' kept in Mese_Ultimo, which stamps newly created rows. The connection cn must be open before the
' call; rrcd1 is opened and closed once per grouped row.
Option Strict Off
Option Explicit On
Imports ADODB
Partial Friend Class I_IvaPreparaStampe
    Inherits System.Windows.Forms.Form

    Private Sub ElaboraIntraMensile()

        ' Deposits and withdrawals are summed per treatment, section, VAT type, rate and deduction
        ' quota, so each row the loop reads is one such grouping.
        TblInput = " SELECT  IvaTrattamento.Sigla as Sigla, " & " partitadoppiaIntra.SezIva, " & " partitadoppiaIntra.TipoIva, " & " partitadoppiaIntra.TraIva, " & " partitadoppiaIntra.Aliquota, " & " partitadoppiaIntra.QuotaDeduzione, " & " Sum(partitadoppiaIntra.ImportoDepositi) AS [SommaDiImportoDepositi], " & " Sum(partitadoppiaIntra.ImportoPrelievi) AS [SommaDiImportoPrelievi], " & " Sum(partitadoppiaIntra.EuroDepositi) AS [SommaDiEuroDepositi], " & " Sum(partitadoppiaIntra.EuroPrelievi) AS [SommaDiEuroPrelievi], " & " IvaTrattamento.Sigla, IvaTipoTrattamento.Sigla, " & " IvaTipoTrattamento.Tipo, " & " IvaTipoTrattamento.Descrizione, " & " IvaTipoTrattamento.DetrazioneIva"
        TblInput = TblInput & " FROM partitadoppiaIntra "
        TblInput = TblInput & " INNER JOIN IvaTrattamento ON partitadoppiaIntra.TraIva = "
        TblInput = TblInput & " IvaTrattamento.IdAutoNumber "
        TblInput = TblInput & " INNER JOIN IvaTipoTrattamento ON IvaTrattamento.Tipo = IvaTipoTrattamento.Tipo"
        TblInput = TblInput & " inner join ivasezionale on partitadoppiaIntra.SezIva=ivasezionale.id"
        ' The date clause is left open here; every branch below appends both bounds plus the
        ' parenthesis that pairs with "((DataTransazione".
        TblInput = TblInput & " where " & " intra =1 and ((DataTransazione BETWEEN"
        ' Unless IsNt reports Liquidazione as empty, the value 1 selects a monthly period and any
        ' other value a quarterly one, where Mese.Text holds the quarter number.
        If Not IsNt(Liquidazione) Then
            If Liquidazione = 1 Then
                Mese_Prima = DateSerial(CInt(Anno.Text), CInt(Mese.Text), 1)
                ' Dates are written as year-month-day without zero padding, and CONVERT style 102
                ' reads them on the server.
                TblInput = TblInput & " CONVERT(DATETIME,'" & Year(Mese_Prima) & "-" & Month(Mese_Prima) & "-" & Day(Mese_Prima) & "',102) "

                ' Day 0 of the next month is the last day of the chosen month: for Mese 2 in a
                ' non-leap year, DateSerial(Anno, 3, 0) is 28 February, and for Mese 12 month 13
                ' rolls back to 31 December. With Option Strict Off, Mese.Text + 1 converts the
                ' text to a number before adding.
                ApriDbSede.Stringa = DateSerial(CInt(Anno.Text), CInt(Mese.Text + 1), 0)
                TblInput = TblInput & " and " & "CONVERT(DATETIME, " & " '" & Year(CDate(ApriDbSede.Stringa)) & "-" & Month(CDate(ApriDbSede.Stringa)) & "-" & Day(CDate(ApriDbSede.Stringa)) & "',102))"
            Else
                ' Quarter 2 runs from 1 April to 30 June (day 0 of July), 3 from July to
                ' September, 4 from October to 31 December; any other text, including 1, falls
                ' back to January through March.
                Select Case Mese.Text
                    Case 2
                        Mese_Prima = DateSerial(CInt(Anno.Text), 4, 1)
                        TblInput = TblInput & " CONVERT(DATETIME,'" & Year(Mese_Prima) & "-" & Month(Mese_Prima) & "-" & Day(Mese_Prima) & "',102) "
                        ApriDbSede.Stringa = DateSerial(CInt(Anno.Text), 7, 0)
                        TblInput = TblInput & " and " & "CONVERT(DATETIME, " & " '" & Year(CDate(ApriDbSede.Stringa)) & "-" & Month(CDate(ApriDbSede.Stringa)) & "-" & Day(CDate(ApriDbSede.Stringa)) & "',102))"
                    Case 3
                        Mese_Prima = DateSerial(CInt(Anno.Text), 7, 1)
                        TblInput = TblInput & " CONVERT(DATETIME,'" & Year(Mese_Prima) & "-" & Month(Mese_Prima) & "-" & Day(Mese_Prima) & "',102) "
                        ApriDbSede.Stringa = DateSerial(CInt(Anno.Text), 10, 0)
                        TblInput = TblInput & " and " & "CONVERT(DATETIME, " & " '" & Year(CDate(ApriDbSede.Stringa)) & "-" & Month(CDate(ApriDbSede.Stringa)) & "-" & Day(CDate(ApriDbSede.Stringa)) & "',102))"
                    Case 4
                        Mese_Prima = DateSerial(CInt(Anno.Text), 10, 1)
                        TblInput = TblInput & " CONVERT(DATETIME,'" & Year(Mese_Prima) & "-" & Month(Mese_Prima) & "-" & Day(Mese_Prima) & "',102) "
                        ApriDbSede.Stringa = DateSerial(CInt(Anno.Text), 12, 31)
                        TblInput = TblInput & " and " & "CONVERT(DATETIME, " & " '" & Year(CDate(ApriDbSede.Stringa)) & "-" & Month(CDate(ApriDbSede.Stringa)) & "-" & Day(CDate(ApriDbSede.Stringa)) & "',102))"
                    Case Else
                        Mese_Prima = DateSerial(CInt(Anno.Text), 1, 1)
                        TblInput = TblInput & " CONVERT(DATETIME,'" & Year(Mese_Prima) & "-" & Month(Mese_Prima) & "-" & Day(Mese_Prima) & "',102) "
                        ApriDbSede.Stringa = DateSerial(CInt(Anno.Text), 4, 0)
                        TblInput = TblInput & " and " & "CONVERT(DATETIME, " & " '" & Year(CDate(ApriDbSede.Stringa)) & "-" & Month(CDate(ApriDbSede.Stringa)) & "-" & Day(CDate(ApriDbSede.Stringa)) & "',102))"
                End Select
            End If
        Else
            ' With no Liquidazione setting, the period is the single month, but the start bound is
            ' written straight from the text fields rather than from a DateSerial.
            TblInput = TblInput & " CONVERT(DATETIME,'" & CInt(Anno.Text) & "-" & CInt(Mese.Text) & "-1',102) "
            ApriDbSede.Stringa = DateSerial(CInt(Anno.Text), CInt(Mese.Text + 1), 0)
            TblInput = TblInput & " and " & "CONVERT(DATETIME, " & " '" & Year(CDate(ApriDbSede.Stringa)) & "-" & Month(CDate(ApriDbSede.Stringa)) & "-" & Day(CDate(ApriDbSede.Stringa)) & "',102))"
        End If

        ' Every branch has set ApriDbSede.Stringa to the period's last day, so this is the period
        ' end given to new rows.
        Mese_Ultimo = CDate(ApriDbSede.Stringa)

        ' Rows with no section, or with TraIva of 1 or less, are dropped; the extra parenthesis
        ' closes the where group.
        TblInput = TblInput & "  AND (Not (partitadoppiaIntra.SezIva) Is Null) AND ((partitadoppiaIntra.TraIva)>1))"

        TblInput = TblInput & " GROUP BY " & " IvaTrattamento.Sigla, partitadoppiaIntra.SezIva, " & " partitadoppiaIntra.TipoIva, " & " partitadoppiaIntra.TraIva, " & " partitadoppiaIntra.Aliquota, " & " partitadoppiaIntra.QuotaDeduzione, " & " IvaTrattamento.Sigla, " & " IvaTipoTrattamento.Sigla, " & " IvaTipoTrattamento.Tipo, " & " IvaTipoTrattamento.Descrizione, " & " IvaTipoTrattamento.DetrazioneIva"
        TblInput = TblInput & " order BY partitadoppiaIntra.TraIva"

        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        Do While Not rrcd0.EOF

            ' The default key is the treatment code, an underscore and the rate.
            Sigla = CStr(rrcd0.Fields("Sigla").Value & "_" & rrcd0.Fields("Aliquota").Value)

            ' PD rows get "P_" plus the rate. ND rows get "F_" when no deduction quota is set and
            ' "P_" otherwise, so they share a key with PD rows of the same rate. Treatment codes
            ' starting "IVA" become "I_". Example: an ND row at rate 22 with a null quota gives
            ' "F_22".
            If rrcd0.Fields("TraIva").Value = Tipo_IvaPD() Then
                Sigla = "P_" & rrcd0.Fields("Aliquota").Value
            ElseIf rrcd0.Fields("TraIva").Value = Tipo_IvaND() Then
                If IsNt(rrcd0.Fields("QuotaDeduzione").Value) Then
                    Sigla = "F_" & rrcd0.Fields("Aliquota").Value
                Else
                    Sigla = "P_" & rrcd0.Fields("Aliquota").Value
                End If
            ElseIf Strings.Left(Sigla, 3) = "IVA" Then
                Sigla = "I_" & rrcd0.Fields("Aliquota").Value
            End If

            TblInput = " select * from LiquidazioneIva"
            ' Only the first five characters are matched, so longer keys sharing a prefix land in
            ' one row; single quotes in the key are doubled.
            TblInput = TblInput & " where sigla = '" & Replace(Mid(Sigla, 1, 5), "'", "''") & "' and SezIva = " & rrcd0.Fields("SezIva").Value
            ' For treatment type 7, the deduction quota is also matched, so different quotas keep
            ' separate rows.
            If rrcd0.Fields("Tipo").Value = 7 Then
                TblInput = TblInput & " and QuotaDeduzione = " & rrcd0.Fields("QuotaDeduzione").Value
            End If

            rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            ' A new row has its amounts zeroed so the additions below start from zero. An existing
            ' row keeps its periodo and descriptive fields and only has its amounts added to.
            If rrcd1.EOF Then
                rrcd1.AddNew()

                ' Once reached, this handler stays active for the rest of the procedure, including
                ' all later loop passes.
                On Error GoTo ErroreAggiornamento1
                rrcd1.Fields("periodo").Value = CDate(Mese_Ultimo)
                ' Only the first five characters of the key are stored, as the lookup above uses.
                rrcd1.Fields("Sigla").Value = Mid(Sigla, 1, 5)
                rrcd1.Fields("SezIva").Value = rrcd0.Fields("SezIva").Value
                rrcd1.Fields("TraIva").Value = rrcd0.Fields("TraIva").Value
                If Not IsNt(rrcd0.Fields("descrizione").Value) Then
                    rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value
                End If
                If Not IsNt(rrcd0.Fields("Aliquota").Value) Then
                    ' DetrazioneDiretta is only ever set to True here, never cleared in this
                    ' procedure, and only when a row is created.
                    If rrcd0.Fields("Aliquota").Value = 41 Or rrcd0.Fields("Aliquota").Value = 74 Then
                        DetrazioneDiretta = True
                    End If
                End If
                rrcd1.Fields("Aliquota").Value = rrcd0.Fields("Aliquota").Value
                rrcd1.Fields("QuotaDeduzione").Value = rrcd0.Fields("QuotaDeduzione").Value

                rrcd1.Fields("AImponibileValuta").Value = 0
                rrcd1.Fields("AImponibileEuro").Value = 0
                rrcd1.Fields("AIvaDeducibile").Value = 0
                rrcd1.Fields("AIvaNonDeducibile").Value = 0

                rrcd1.Fields("VImponibileValuta").Value = 0
                rrcd1.Fields("VImponibileEuro").Value = 0
                rrcd1.Fields("VIvaDebito").Value = 0

            Else
                rrcd1.MoveFirst()
            End If

            ' A type code starting with "A", or exactly "RA", adds depositi minus prelievi to the
            ' A columns. Any other code puts the opposite sign into the V columns. Example: with
            ' euro deposits of 100 and withdrawals of 30, AImponibileEuro gains 70, or
            ' VImponibileEuro gains -70.
            If Strings.Left(CStr(rrcd0.Fields("tipoiva").Value), 1) = "A" Or rrcd0.Fields("tipoiva").Value = "RA" Then

                If rrcd0.Fields("TraIva").Value <> Tipo_IvaND() And rrcd0.Fields("TraIva").Value <> Tipo_IvaPD() And rrcd0.Fields("TraIva").Value <> Tipo_Iva() Then 'Non è IVA

                    ' A null sum is skipped, so it leaves the stored amount unchanged.
                    If Not IsNt(rrcd0.Fields("SommaDiImportoDepositi").Value) Then rrcd1.Fields("AImponibileValuta").Value = rrcd1.Fields("AImponibileValuta").Value + rrcd0.Fields("SommaDiImportoDepositi").Value
                    If Not IsNt(rrcd0.Fields("SommaDiImportoPrelievi").Value) Then rrcd1.Fields("AImponibileValuta").Value = rrcd1.Fields("AImponibileValuta").Value - rrcd0.Fields("SommaDiImportoPrelievi").Value

                    If Not IsNt(rrcd0.Fields("SommaDiEuroDepositi").Value) Then rrcd1.Fields("AImponibileEuro").Value = rrcd1.Fields("AImponibileEuro").Value + rrcd0.Fields("SommaDiEuroDepositi").Value
                    If Not IsNt(rrcd0.Fields("SommaDiEuroPrelievi").Value) Then rrcd1.Fields("AImponibileEuro").Value = rrcd1.Fields("AImponibileEuro").Value - rrcd0.Fields("SommaDiEuroPrelievi").Value

                ElseIf rrcd0.Fields("TraIva").Value = Tipo_Iva() Then 'Iva
                    ' Tipo_Iva and Tipo_IvaPD rows both feed AIvaDeducibile, and only their euro
                    ' sums are used.
                    If Not IsNt(rrcd0.Fields("SommaDiEuroDepositi").Value) Then rrcd1.Fields("AIvaDeducibile").Value = rrcd1.Fields("AIvaDeducibile").Value + rrcd0.Fields("SommaDiEuroDepositi").Value
                    If Not IsNt(rrcd0.Fields("SommaDiEuroPrelievi").Value) Then rrcd1.Fields("AIvaDeducibile").Value = rrcd1.Fields("AIvaDeducibile").Value - rrcd0.Fields("SommaDiEuroPrelievi").Value
                ElseIf rrcd0.Fields("TraIva").Value = Tipo_IvaPD() Then 'Ivapd
                    If Not IsNt(rrcd0.Fields("SommaDiEuroDepositi").Value) Then rrcd1.Fields("AIvaDeducibile").Value = rrcd1.Fields("AIvaDeducibile").Value + rrcd0.Fields("SommaDiEuroDepositi").Value
                    If Not IsNt(rrcd0.Fields("SommaDiEuroPrelievi").Value) Then rrcd1.Fields("AIvaDeducibile").Value = rrcd1.Fields("AIvaDeducibile").Value - rrcd0.Fields("SommaDiEuroPrelievi").Value
                ElseIf rrcd0.Fields("TraIva").Value = Tipo_IvaND() Then  'Iva nd
                    If Not IsNt(rrcd0.Fields("SommaDiEuroDepositi").Value) Then rrcd1.Fields("AIvaNonDeducibile").Value = rrcd1.Fields("AIvaNonDeducibile").Value + rrcd0.Fields("SommaDiEuroDepositi").Value
                    If Not IsNt(rrcd0.Fields("SommaDiEuroPrelievi").Value) Then rrcd1.Fields("AIvaNonDeducibile").Value = rrcd1.Fields("AIvaNonDeducibile").Value - rrcd0.Fields("SommaDiEuroPrelievi").Value
                End If
            Else
                ' On the V side, PD and ND rows match neither branch, so they add nothing, though
                ' their row is still created and saved.
                If rrcd0.Fields("TraIva").Value <> Tipo_IvaND() And rrcd0.Fields("TraIva").Value <> Tipo_IvaPD() And rrcd0.Fields("TraIva").Value <> Tipo_Iva() Then
                    If Not IsNt(rrcd0.Fields("SommaDiImportoDepositi").Value) Then rrcd1.Fields("VImponibileValuta").Value = rrcd1.Fields("VImponibileValuta").Value - rrcd0.Fields("SommaDiImportoDepositi").Value
                    If Not IsNt(rrcd0.Fields("SommaDiImportoPrelievi").Value) Then rrcd1.Fields("VImponibileValuta").Value = rrcd1.Fields("VImponibileValuta").Value + rrcd0.Fields("SommaDiImportoPrelievi").Value

                    If Not IsNt(rrcd0.Fields("SommaDiEuroDepositi").Value) Then rrcd1.Fields("VImponibileEuro").Value = rrcd1.Fields("VImponibileEuro").Value - rrcd0.Fields("SommaDiEuroDepositi").Value
                    If Not IsNt(rrcd0.Fields("SommaDiEuroPrelievi").Value) Then rrcd1.Fields("VImponibileEuro").Value = rrcd1.Fields("VImponibileEuro").Value + rrcd0.Fields("SommaDiEuroPrelievi").Value
                ElseIf rrcd0.Fields("TraIva").Value = Tipo_Iva() Then 'Iva
                    If Not IsNt(rrcd0.Fields("SommaDiEuroDepositi").Value) Then rrcd1.Fields("VIvaDebito").Value = rrcd1.Fields("VIvaDebito").Value - rrcd0.Fields("SommaDiEuroDepositi").Value
                    If Not IsNt(rrcd0.Fields("SommaDiEuroPrelievi").Value) Then rrcd1.Fields("VIvaDebito").Value = rrcd1.Fields("VIvaDebito").Value + rrcd0.Fields("SommaDiEuroPrelievi").Value
                End If
            End If

            ' Each grouped row is written at once; closing rrcd1 lets the next pass reopen it with
            ' a new query.
            rrcd1.Update()
            rrcd1.Close()

            rrcd0.MoveNext()
        Loop
        ' Exit Sub keeps normal completion from running into the error handler.
        Exit Sub
ErroreAggiornamento1:
        MsgBox(Err.Description)
        ' After the message, execution resumes at the statement after the failing one, so the loop
        ' carries on with the remaining rows.
        Resume Next

    End Sub
End Class
