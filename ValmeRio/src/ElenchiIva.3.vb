' Fills the temporary StampaIvaOr table with VAT totals per rate. Each routine sums one
' transaction's movements from a view on cn, grouped by Aliquota and QuotaDeduzione, and writes
' each group's total into a StampaIvaOr row on cn_temp with the same Progressivo and rate. The
' deductible routines read EstraiTotIvaDeducibile and fill ivadeducibile; the non-deductible ones
' read EstraiTotIvaNonDeducibile and fill ivanondeducibile. The Cur variants total DValuta and
' AValuta instead of the euro columns. All four reuse the module-level Ssql string and the rrcd1
' recordset, so each call overwrites whatever a previous call left in them.
Partial Module ElenchiIva
    ''' <summary>
    ''' Totals the non-deductible VAT of one transaction in euro; the parameters are ByRef but none
    ''' is assigned here.
    ''' </summary>
    Public Sub Sub_IvaNonDed(ByRef SezIva As Integer, ByRef tipoiva As String, ByRef numerotransazione As String, ByRef Progressivo As Integer, ByRef Pagina As Double)

        Dim K As New ADODB.Recordset
        With K
            ' The sign follows whether tipoiva contains the letter a: with eurodepositi 100 and
            ' europrelievi 30 the total is 70 when it does, and without an a, europrelievi 100 and
            ' eurodepositi 30 also give 70.
            If tipoiva Like "*a*" Then
                Ssql = "select sum(importodepositi-importoprelievi) as imponibile,sum(eurodepositi-europrelievi) as imponibileEuro, Aliquota,QuotaDeduzione  FROM "
            Else
                Ssql = "select sum(importoprelievi-importodepositi) as imponibile,sum(europrelievi-eurodepositi) as imponibileEuro, Aliquota,QuotaDeduzione  FROM "
            End If
            Ssql = Ssql & " EstraiTotIvaNonDeducibile "
            Ssql = Ssql & " where"
            Ssql = Ssql & " SezIva = " & SezIva
            ' Single quotes are doubled so tipoiva can be embedded as an SQL string literal.
            Ssql = Ssql & " and tipoiva = '" & Replace(tipoiva, "'", "''") & "'"
            ' Val keeps only the leading number of the text, so "12abc" becomes 12 and an empty or
            ' non-numeric string becomes 0, which then selects transaction 0.
            Ssql = Ssql & " and numerotransazione = " & Val(numerotransazione)
            ' One row per rate and deduction quota pair, in rate order; the same rate with two
            ' quotas yields two rows that both target the same StampaIvaOr filter.
            Ssql = Ssql & " group By Aliquota,QuotaDeduzione order by Aliquota"

            ' Cursor type 3 and lock type 3 are ADO's static cursor and optimistic locking.
            .Open(Ssql, cn, 3, 3)

            Do While Not .EOF
                ' rrcd1 is shared module state and is closed before each reopen so it can point at
                ' the next rate's query.
                rrcd1.Close()

                Ssql = "Select * FROM StampaIvaOr where progressivo = " & Progressivo
                ' Only rows carrying a non-zero, non-null non-deductible taxable amount are
                ' candidates to receive the VAT figure.
                Ssql = Ssql & " and not ImponibileNDEuro is null"
                Ssql = Ssql & " and not ImponibileNDEuro =0"

                ' The rate goes in through its text form, with the comma decimal separator turned
                ' into a dot, so 22,5 becomes the numeric literal 22.5.
                Ssql = Ssql & " and aliquota =" & Replace(.Fields("Aliquota").Value, ",", ".")
                Ssql = Ssql & " Order by id"

                ' The handler is armed only from here on, so a failure in the first query or in
                ' the first close of rrcd1 reaches the caller instead of the message box.
                On Error GoTo errato
                rrcd1.Open(Ssql, cn_temp, 3, 3)

                ' Only the first row by id is examined: if there is none, or IsNt returns False
                ' for its ivanondeducibile, a new row is added; otherwise that first row is
                ' updated in place.
                If rrcd1.EOF OrElse Not IsNt(rrcd1.Fields("ivanondeducibile").Value) Then
                    rrcd1.AddNew()

                    rrcd1.Fields("Pagina").Value = Pagina
                    rrcd1.Fields("Progressivo").Value = Progressivo
                End If

                ' The euro total is stored, not the imponibile sum.
                rrcd1.Fields("ivanondeducibile").Value = .Fields("ImponibileEuro").Value
                rrcd1.Fields("Aliquota").Value = .Fields("Aliquota").Value
                rrcd1.Fields("QuotaDeduzione").Value = .Fields("QuotaDeduzione").Value
                ' Saves the new or edited row before the next group closes and reopens rrcd1.
                rrcd1.Update()

                .MoveNext()
            Loop
            .Close()
        End With
RitornoErr:
        ' Reached on normal completion and after an error message; K is closed only if still open.
        If K.State <> 0 Then K.Close()

        Exit Sub

errato:
        ' The error is only shown, and Resume jumps to cleanup, so the remaining groups are
        ' skipped while rows already updated stay written.
        MsgBox(Err.Description)

        Resume RitornoErr
    End Sub
    ''' <summary>
    ''' Same flow as Sub_IvaNonDed, but the total comes from DValuta and AValuta instead of the euro
    ''' columns.
    ''' </summary>
    Public Sub Sub_IvaNonDedCur(ByRef SezIva As Integer, ByRef tipoiva As String, ByRef numerotransazione As String, ByRef Progressivo As Integer, ByRef Pagina As Double)

        Dim K As New ADODB.Recordset
        With K
            If tipoiva Like "*a*" Then
                ' DValuta minus AValuta pairs with the deposits-minus-withdrawals branch, keeping
                ' the same sign rule as the euro variant.
                Ssql = "select sum(importodepositi-importoprelievi) as imponibile,sum(DValuta-AValuta) as imponibileEuro, Aliquota,QuotaDeduzione  FROM "
            Else
                Ssql = "select sum(importoprelievi-importodepositi) as imponibile,sum(AValuta-DValuta) as imponibileEuro, Aliquota,QuotaDeduzione  FROM "
            End If
            Ssql = Ssql & " EstraiTotIvaNonDeducibile "
            Ssql = Ssql & " where"
            Ssql = Ssql & " SezIva = " & SezIva
            Ssql = Ssql & " and tipoiva = '" & Replace(tipoiva, "'", "''") & "'"
            Ssql = Ssql & " and numerotransazione = " & Val(numerotransazione)
            Ssql = Ssql & " group By Aliquota,QuotaDeduzione order by Aliquota"

            .Open(Ssql, cn, 3, 3)

            Do While Not .EOF
                rrcd1.Close()

                Ssql = "Select * FROM StampaIvaOr where progressivo = " & Progressivo
                Ssql = Ssql & " and not ImponibileNDEuro is null"
                Ssql = Ssql & " and not ImponibileNDEuro =0"

                Ssql = Ssql & " and aliquota =" & Replace(.Fields("Aliquota").Value, ",", ".")
                Ssql = Ssql & " Order by id"

                On Error GoTo errato
                rrcd1.Open(Ssql, cn_temp, 3, 3)

                If rrcd1.EOF OrElse Not IsNt(rrcd1.Fields("ivanondeducibile").Value) Then
                    rrcd1.AddNew()

                    rrcd1.Fields("Pagina").Value = Pagina
                    rrcd1.Fields("Progressivo").Value = Progressivo
                End If

                ' The currency total still arrives under the ImponibileEuro alias, so it lands in
                ' the same ivanondeducibile column.
                rrcd1.Fields("ivanondeducibile").Value = .Fields("ImponibileEuro").Value
                rrcd1.Fields("Aliquota").Value = .Fields("Aliquota").Value
                rrcd1.Fields("QuotaDeduzione").Value = .Fields("QuotaDeduzione").Value
                rrcd1.Update()

                .MoveNext()
            Loop
            .Close()
        End With
' After a normal loop K has already been closed, so this label only leads to Exit Sub.
RitornoErr:

        Exit Sub

errato:
        MsgBox(Err.Description)

        Resume RitornoErr
    End Sub
    ''' <summary>
    ''' Deductible counterpart of Sub_IvaNonDed: reads EstraiTotIvaDeducibile and fills
    ''' ivadeducibile.
    ''' </summary>
    Public Sub Sub_IvaDed(ByRef SezIva As Integer, ByRef tipoiva As String, ByRef numerotransazione As String, ByRef Progressivo As Integer, ByRef Pagina As Double)

        Dim K As New ADODB.Recordset
        With K
            If tipoiva Like "*a*" Then
                Ssql = "select sum(importodepositi-importoprelievi) as imponibile,sum(eurodepositi-europrelievi) as imponibileEuro, Aliquota,QuotaDeduzione  FROM "
            Else
                Ssql = "select sum(importoprelievi-importodepositi) as imponibile,sum(europrelievi-eurodepositi) as imponibileEuro, Aliquota,QuotaDeduzione  FROM "
            End If
            Ssql = Ssql & " EstraiTotIvaDeducibile "
            Ssql = Ssql & " where"
            Ssql = Ssql & " SezIva = " & SezIva
            Ssql = Ssql & " and tipoiva = '" & Replace(tipoiva, "'", "''") & "'"
            Ssql = Ssql & " and numerotransazione = " & Val(numerotransazione)
            Ssql = Ssql & " group By Aliquota,QuotaDeduzione order by Aliquota"

            .Open(Ssql, cn, 3, 3)

            Do While Not .EOF
                rrcd1.Close()

                Ssql = "Select * FROM StampaIvaOr where progressivo = " & Progressivo
                ' Candidate rows are those with a non-zero ImponibileEuro rather than
                ' ImponibileNDEuro, tying deductible VAT to the deductible taxable amount.
                Ssql = Ssql & " and not ImponibileEuro is null"
                Ssql = Ssql & " and not ImponibileEuro =0"
                Ssql = Ssql & " and aliquota =" & Replace(.Fields("Aliquota").Value, ",", ".")
                Ssql = Ssql & " Order by id"

                On Error GoTo errato
                rrcd1.Open(Ssql, cn_temp, 3, 3)

                ' Same first-row test as in the non-deductible routines, applied to ivadeducibile.
                If rrcd1.EOF OrElse Not IsNt(rrcd1.Fields("ivadeducibile").Value) Then
                    rrcd1.AddNew()

                    rrcd1.Fields("Pagina").Value = Pagina
                    rrcd1.Fields("Progressivo").Value = Progressivo
                End If

                rrcd1.Fields("ivadeducibile").Value = .Fields("ImponibileEuro").Value
                rrcd1.Fields("Aliquota").Value = .Fields("Aliquota").Value
                rrcd1.Fields("QuotaDeduzione").Value = .Fields("QuotaDeduzione").Value
                rrcd1.Update()

                .MoveNext()
            Loop
            .Close()
        End With

RitornoErr:
        If K.State <> 0 Then K.Close()

        Exit Sub

errato:
        MsgBox(Err.Description)

        Resume RitornoErr
    End Sub
    ''' <summary>
    ''' Deductible counterpart of Sub_IvaNonDedCur, totalling DValuta and AValuta into
    ''' ivadeducibile.
    ''' </summary>
    Public Sub Sub_IvaDedCur(ByRef SezIva As Integer, ByRef tipoiva As String, ByRef numerotransazione As String, ByRef Progressivo As Integer, ByRef Pagina As Double)

        Dim K As New ADODB.Recordset
        With K
            If tipoiva Like "*a*" Then
                Ssql = "select sum(importodepositi-importoprelievi) as imponibile,sum(DValuta-AValuta) as imponibileEuro, Aliquota,QuotaDeduzione  FROM "
            Else
                Ssql = "select sum(importoprelievi-importodepositi) as imponibile,sum(AValuta-DValuta) as imponibileEuro, Aliquota,QuotaDeduzione  FROM "
            End If
            Ssql = Ssql & " EstraiTotIvaDeducibile "
            Ssql = Ssql & " where"
            Ssql = Ssql & " SezIva = " & SezIva
            Ssql = Ssql & " and tipoiva = '" & Replace(tipoiva, "'", "''") & "'"
            Ssql = Ssql & " and numerotransazione = " & Val(numerotransazione)
            Ssql = Ssql & " group By Aliquota,QuotaDeduzione order by Aliquota"

            .Open(Ssql, cn, 3, 3)

            Do While Not .EOF
                rrcd1.Close()

                Ssql = "Select * FROM StampaIvaOr where progressivo = " & Progressivo
                Ssql = Ssql & " and not ImponibileEuro is null"
                Ssql = Ssql & " and not ImponibileEuro =0"
                Ssql = Ssql & " and aliquota =" & Replace(.Fields("Aliquota").Value, ",", ".")
                Ssql = Ssql & " Order by id"

                On Error GoTo errato
                rrcd1.Open(Ssql, cn_temp, 3, 3)

                If rrcd1.EOF OrElse Not IsNt(rrcd1.Fields("ivadeducibile").Value) Then
                    rrcd1.AddNew()

                    rrcd1.Fields("Pagina").Value = Pagina
                    rrcd1.Fields("Progressivo").Value = Progressivo
                End If

                rrcd1.Fields("ivadeducibile").Value = .Fields("ImponibileEuro").Value
                rrcd1.Fields("Aliquota").Value = .Fields("Aliquota").Value
                ' QuotaDeduzione is copied along with the rate, so each written row records which
                ' quota its total belongs to.
                rrcd1.Fields("QuotaDeduzione").Value = .Fields("QuotaDeduzione").Value
                rrcd1.Update()

                .MoveNext()
            Loop
            .Close()
        End With

RitornoErr:

        Exit Sub

errato:
        MsgBox(Err.Description)

        Resume RitornoErr
    End Sub
End Module
