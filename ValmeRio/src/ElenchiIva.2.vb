' Copies per-rate VAT totals for one transaction into the print table StampaIvaOr. Each routine
' sums movement amounts from one source view (taxable, non-taxable, exempt or excluded), grouped
' and ordered by Aliquota, and writes one print row per group. The plain routines take the second
' sum from the euro columns; the Cur routines take it from DValuta and AValuta. All of them share
' the module-level Ssql, the connections cn (source) and cn_temp (print table), and the recordset
' rrcd1. The first group overwrites the lowest-id StampaIvaOr row for the given Progressivo, so
' the caller must create that row beforehand; later groups append new rows.
Imports ADODB

Partial Module ElenchiIva
    '---------------------------------------ElenchiIva.bas---------------------------------------

    Sub Sub_ImponibileCur(ByRef SezIva As Integer, ByRef tipoiva As String, ByRef numerotransazione As String, ByRef Progressivo As Integer, ByRef Pagina As Double)
        ' Fills ImponibileValuta, ImponibileEuro and Aliquota from EstraiImponibileIvaDeducibile,
        ' taking the second sum from DValuta and AValuta rather than from the euro columns. When
        ' no rows match, nothing is written and rrcd1 is left as it was.
        Dim CaricaImponibile As New ADODB.Recordset
        With CaricaImponibile
            ' Like "*a*" on the lowercased text is true when tipoiva contains an a or A anywhere,
            ' and that flips the sign of both sums. Example: depositi 100 and prelievi 30 give 70
            ' when the test matches, and -70 when it does not, for instance with tipoiva "V".
            If LCase(tipoiva) Like "*a*" Then
                Ssql = "select sum(importodepositi-importoprelievi) as imponibile,sum(DValuta-AValuta) as imponibileEuro, Aliquota "
            Else
                Ssql = "select sum(importoprelievi-importodepositi) as imponibile,sum(AValuta-DValuta) as imponibileEuro, Aliquota "
            End If
            Ssql = Ssql & " FROM EstraiImponibileIvaDeducibile "
            Ssql = Ssql & " where"
            Ssql = Ssql & " SezIva = " & SezIva
            ' Single quotes are doubled so that a value such as O'X stays inside the SQL literal.
            Ssql = Ssql & " and tipoiva = '" & Replace(tipoiva, "'", "''") & "'"
            ' Val reads only the leading number, so "12abc" filters on 12 and an empty or
            ' non-numeric string filters on 0.
            Ssql = Ssql & " and numerotransazione = " & Val(numerotransazione)
            Ssql = Ssql & " group By Aliquota order by Aliquota"
            ' The grouped query returns one row per Aliquota value, in ascending order, and that
            ' order decides which group lands on the existing row.
            .Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                ' rrcd1 must already be open when the query returns rows, because ADO raises an
                ' error on Close of a closed recordset. Reopening it here positions it on the
                ' lowest-id row for this Progressivo.
                rrcd1.Close()
                rrcd1.Open("Select * FROM StampaIvaOr where progressivo = " & Progressivo & " Order by id", cn_temp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' The first group overwrites that existing row instead of adding one. If no row
                ' exists for Progressivo, these writes happen at EOF and raise an error.
                rrcd1!ImponibileValuta = CaricaImponibile!Imponibile
                rrcd1!ImponibileEuro = CaricaImponibile!ImponibileEuro
                rrcd1!Aliquota = CaricaImponibile!Aliquota
                rrcd1.Update()
                .MoveNext()
            End If
            ' Each further group becomes a new row, so Pagina and Progressivo are set explicitly,
            ' since only the pre-existing row already carries them. Example: groups 4, 10 and 22
            ' update one row and append two.
            Do While Not .EOF
                rrcd1.AddNew()
                rrcd1!Pagina = Pagina
                rrcd1!Pagina = Pagina
                rrcd1!Progressivo = Progressivo
                rrcd1!ImponibileValuta = CaricaImponibile!Imponibile
                rrcd1!ImponibileEuro = CaricaImponibile!ImponibileEuro
                rrcd1!Aliquota = CaricaImponibile!Aliquota
                rrcd1.Update()
                .MoveNext()
            Loop
            ' Only the source recordset is closed; rrcd1 stays open on the last written row, which
            ' the next routine's Close relies on.
            .Close
        End With
    End Sub

    Sub Sub_Imponibile(ByRef SezIva As Integer, ByRef tipoiva As String, ByRef numerotransazione As String, ByRef Progressivo As Integer, ByRef Pagina As Double)
        ' Same flow as Sub_ImponibileCur, but the euro sum comes from eurodepositi and
        ' europrelievi, with the same sign rule as the amount sum.
        Dim CaricaImponibile As New ADODB.Recordset
        With CaricaImponibile
            If LCase(tipoiva) Like "*a*" Then
                Ssql = "select sum(importodepositi-importoprelievi) as imponibile,sum(eurodepositi-europrelievi) as imponibileEuro, Aliquota "
            Else
                Ssql = "select sum(importoprelievi-importodepositi) as imponibile,sum(europrelievi-eurodepositi) as imponibileEuro, Aliquota "
            End If
            Ssql = Ssql & " FROM EstraiImponibileIvaDeducibile "
            Ssql = Ssql & " where"
            Ssql = Ssql & " SezIva = " & SezIva
            Ssql = Ssql & " and tipoiva = '" & Replace(tipoiva, "'", "''") & "'"
            Ssql = Ssql & " and numerotransazione = " & Val(numerotransazione)
            Ssql = Ssql & " group By Aliquota order by Aliquota"
            .Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' An empty result skips both the update and the loop, leaving StampaIvaOr unchanged
            ' for this Progressivo.
            If Not .EOF Then
                rrcd1.Close()
                ' Calling several routines with the same Progressivo keeps filling different
                ' columns of this same first row, because each reopen returns it again. Rows
                ' appended by different routines stay separate and are not merged.
                rrcd1.Open("Select * FROM StampaIvaOr where progressivo = " & Progressivo & " Order by id", cn_temp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                rrcd1!ImponibileValuta = CaricaImponibile!Imponibile
                rrcd1!ImponibileEuro = CaricaImponibile!ImponibileEuro
                rrcd1!Aliquota = CaricaImponibile!Aliquota
                rrcd1.Update()
                .MoveNext()
            End If
            ' The loop starts after the group already consumed by MoveNext above. With exactly one
            ' group it does not run at all.
            Do While Not .EOF
                rrcd1.AddNew()
                rrcd1!Pagina = Pagina
                rrcd1!Pagina = Pagina
                rrcd1!Progressivo = Progressivo
                rrcd1!ImponibileValuta = CaricaImponibile!Imponibile
                rrcd1!ImponibileEuro = CaricaImponibile!ImponibileEuro
                rrcd1!Aliquota = CaricaImponibile!Aliquota
                rrcd1.Update()
                .MoveNext()
            Loop
            .Close
        End With
    End Sub

    Sub Sub_NonImponibile(ByRef SezIva As Integer, ByRef tipoiva As String, ByRef numerotransazione As String, ByRef Progressivo As Integer, ByRef Pagina As Double)
        ' Reads EstraiNonImponibile and stores the euro sum in NImponibileEuro and the grouped
        ' Aliquota value in ArtNi, leaving the rate columns of the print row untouched.
        Dim CaricaImponibile As New ADODB.Recordset
        With CaricaImponibile
            ' FROM ends this string and the view name follows on the next line, so the two pieces
            ' must keep this order and spacing.
            If LCase(tipoiva) Like "*a*" Then
                Ssql = "select sum(importodepositi-importoprelievi) as imponibile,sum(eurodepositi-europrelievi) as imponibileEuro, Aliquota  FROM "
            Else
                Ssql = "select sum(importoprelievi-importodepositi) as imponibile,sum(europrelievi-eurodepositi) as imponibileEuro, Aliquota  FROM "
            End If
            Ssql = Ssql & " EstraiNonImponibile "
            Ssql = Ssql & " where"
            Ssql = Ssql & " SezIva = " & SezIva
            Ssql = Ssql & " and tipoiva = '" & Replace(tipoiva, "'", "''") & "'"
            Ssql = Ssql & " and numerotransazione = " & Val(numerotransazione)
            Ssql = Ssql & " group By Aliquota order by Aliquota"
            .Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                rrcd1.Close()
                rrcd1.Open("Select * FROM StampaIvaOr where progressivo = " & Progressivo & " Order by id", cn_temp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' Aliquota is written to ArtNi, not to Aliquota, so a row already filled by the
                ' taxable routines keeps its rate while gaining the non-taxable columns.
                rrcd1!NImponibileEuro = CaricaImponibile!ImponibileEuro
                rrcd1!ArtNi = CaricaImponibile!Aliquota
                rrcd1.Update()
                .MoveNext()
            End If
            ' Appended rows carry only Pagina, Progressivo and the non-taxable columns; every
            ' other column keeps whatever default the table gives it.
            Do While Not .EOF
                rrcd1.AddNew()
                rrcd1!Pagina = Pagina
                rrcd1!Progressivo = Progressivo
                rrcd1!NImponibileEuro = CaricaImponibile!ImponibileEuro
                rrcd1!ArtNi = CaricaImponibile!Aliquota
                rrcd1.Update()
                .MoveNext()
            Loop
            .Close
        End With
    End Sub

    Sub Sub_NonImponibileCur(ByRef SezIva As Integer, ByRef tipoiva As String, ByRef numerotransazione As String, ByRef Progressivo As Integer, ByRef Pagina As Double)
        ' Non-taxable counterpart that fills NImponibileEuro from the DValuta and AValuta sum
        ' instead of the euro columns.
        Dim CaricaImponibile As New ADODB.Recordset
        With CaricaImponibile
            If LCase(tipoiva) Like "*a*" Then
                Ssql = "select sum(importodepositi-importoprelievi) as imponibile,sum(DValuta-AValuta) as imponibileEuro, Aliquota  FROM "
            Else
                Ssql = "select sum(importoprelievi-importodepositi) as imponibile,sum(AValuta-DValuta) as imponibileEuro, Aliquota  FROM "
            End If
            Ssql = Ssql & " EstraiNonImponibile "
            Ssql = Ssql & " where"
            Ssql = Ssql & " SezIva = " & SezIva
            Ssql = Ssql & " and tipoiva = '" & Replace(tipoiva, "'", "''") & "'"
            Ssql = Ssql & " and numerotransazione = " & Val(numerotransazione)
            Ssql = Ssql & " group By Aliquota order by Aliquota"
            .Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' With a matching tipoiva of "Va", for example, the stored value is DValuta minus
            ' AValuta summed per group. Otherwise it is AValuta minus DValuta.
            If Not .EOF Then
                rrcd1.Close()
                rrcd1.Open("Select * FROM StampaIvaOr where progressivo = " & Progressivo & " Order by id", cn_temp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                rrcd1!NImponibileEuro = CaricaImponibile!ImponibileEuro
                rrcd1!ArtNi = CaricaImponibile!Aliquota
                rrcd1.Update()
                .MoveNext()
            End If
            ' Each extra group appends a row, as in the other routines, so two non-taxable groups
            ' yield one updated and one new print row.
            Do While Not .EOF
                rrcd1.AddNew()
                rrcd1!Pagina = Pagina
                rrcd1!Progressivo = Progressivo
                rrcd1!NImponibileEuro = CaricaImponibile!ImponibileEuro
                rrcd1!ArtNi = CaricaImponibile!Aliquota
                rrcd1.Update()
                .MoveNext()
            Loop
            .Close
        End With
    End Sub

    Sub Sub_Esente(ByRef SezIva As Integer, ByRef tipoiva As String, ByRef numerotransazione As String, ByRef Progressivo As Integer, ByRef Pagina As Double)
        ' Exempt totals from EstraiEsente go to Esente, with the grouped Aliquota value stored in
        ' ArtEs.
        Dim CaricaImponibile As New ADODB.Recordset
        With CaricaImponibile
            If LCase(tipoiva) Like "*a*" Then
                Ssql = "select sum(importodepositi-importoprelievi) as imponibile,sum(eurodepositi-europrelievi) as imponibileEuro, Aliquota "
            Else
                Ssql = "select sum(importoprelievi-importodepositi) as imponibile,sum(europrelievi-eurodepositi) as imponibileEuro, Aliquota "
            End If
            Ssql = Ssql & " FROM EstraiEsente "
            Ssql = Ssql & " where"
            Ssql = Ssql & " SezIva = " & SezIva
            Ssql = Ssql & " and tipoiva = '" & Replace(tipoiva, "'", "''") & "'"
            Ssql = Ssql & " and numerotransazione = " & Val(numerotransazione)
            Ssql = Ssql & " group By Aliquota order by Aliquota"
            .Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' Reopening rrcd1 discards its previous position, so any pending state from an earlier
            ' routine must already have been saved by its Update.
            If Not .EOF Then
                rrcd1.Close()
                rrcd1.Open("Select * FROM StampaIvaOr where progressivo = " & Progressivo & " Order by id", cn_temp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                rrcd1!Esente = CaricaImponibile!ImponibileEuro
                rrcd1!ArtEs = CaricaImponibile!Aliquota
                rrcd1.Update()
                .MoveNext()
            End If
            ' Extra exempt groups become separate rows rather than filling non-taxable or taxable
            ' rows appended earlier with the same Progressivo.
            Do While Not .EOF
                rrcd1.AddNew()
                rrcd1!Pagina = Pagina
                rrcd1!Progressivo = Progressivo
                rrcd1!Esente = CaricaImponibile!ImponibileEuro
                rrcd1!ArtEs = CaricaImponibile!Aliquota
                rrcd1.Update()
                .MoveNext()
            Loop
            .Close
        End With
    End Sub

    Sub Sub_EsenteCur(ByRef SezIva As Integer, ByRef tipoiva As String, ByRef numerotransazione As String, ByRef Progressivo As Integer, ByRef Pagina As Double)
        ' Exempt counterpart that fills Esente from the DValuta and AValuta sum.
        Dim CaricaImponibile As New ADODB.Recordset
        With CaricaImponibile
            If LCase(tipoiva) Like "*a*" Then
                Ssql = "select sum(importodepositi-importoprelievi) as imponibile,sum(DValuta-AValuta) as imponibileEuro, Aliquota "
            Else
                Ssql = "select sum(importoprelievi-importodepositi) as imponibile,sum(AValuta-DValuta) as imponibileEuro, Aliquota "
            End If
            Ssql = Ssql & " FROM EstraiEsente "
            Ssql = Ssql & " where"
            Ssql = Ssql & " SezIva = " & SezIva
            Ssql = Ssql & " and tipoiva = '" & Replace(tipoiva, "'", "''") & "'"
            Ssql = Ssql & " and numerotransazione = " & Val(numerotransazione)
            Ssql = Ssql & " group By Aliquota order by Aliquota"
            .Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' Same preconditions as the other routines: rrcd1 open, and a StampaIvaOr row already
            ' present for Progressivo.
            If Not .EOF Then
                rrcd1.Close()
                rrcd1.Open("Select * FROM StampaIvaOr where progressivo = " & Progressivo & " Order by id", cn_temp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                rrcd1!Esente = CaricaImponibile!ImponibileEuro
                rrcd1!ArtEs = CaricaImponibile!Aliquota
                rrcd1.Update()
                .MoveNext()
            End If
            ' Pagina comes from the caller unchanged, so every row appended in one call shares the
            ' same page value.
            Do While Not .EOF
                rrcd1.AddNew()
                rrcd1!Pagina = Pagina
                rrcd1!Progressivo = Progressivo
                rrcd1!Esente = CaricaImponibile!ImponibileEuro
                rrcd1!ArtEs = CaricaImponibile!Aliquota
                rrcd1.Update()
                .MoveNext()
            Loop
            .Close
        End With
    End Sub

    Sub Sub_Escluso(ByRef SezIva As Integer, ByRef tipoiva As String, ByRef numerotransazione As String, ByRef Progressivo As Integer, ByRef Pagina As Double)
        ' Excluded totals from EstraiEscluso go to Escluso, with the grouped Aliquota value stored
        ' in ArtFC.
        Dim CaricaImponibile As New ADODB.Recordset
        With CaricaImponibile
            If LCase(tipoiva) Like "*a*" Then
                Ssql = "select sum(importodepositi-importoprelievi) as imponibile,sum(eurodepositi-europrelievi) as imponibileEuro, Aliquota "
            Else
                Ssql = "select sum(importoprelievi-importodepositi) as imponibile,sum(europrelievi-eurodepositi) as imponibileEuro, Aliquota "
            End If
            Ssql = Ssql & " FROM EstraiEscluso "
            Ssql = Ssql & " where"
            Ssql = Ssql & " SezIva = " & SezIva
            Ssql = Ssql & " and tipoiva = '" & Replace(tipoiva, "'", "''") & "'"
            Ssql = Ssql & " and numerotransazione = " & Val(numerotransazione)
            Ssql = Ssql & " group By Aliquota order by Aliquota"
            .Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' Example: three Aliquota groups give one update of the lowest-id row and two AddNew
            ' rows, all tagged with this Progressivo.
            If Not .EOF Then
                rrcd1.Close()
                rrcd1.Open("Select * FROM StampaIvaOr where progressivo = " & Progressivo & " Order by id", cn_temp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                rrcd1!Escluso = CaricaImponibile!ImponibileEuro
                rrcd1!ArtFC = CaricaImponibile!Aliquota
                rrcd1.Update()
                .MoveNext()
            End If
            ' Each Update commits the row before the next AddNew, so a failure midway leaves the
            ' earlier rows already written.
            Do While Not .EOF
                rrcd1.AddNew()
                rrcd1!Pagina = Pagina
                rrcd1!Progressivo = Progressivo
                rrcd1!Escluso = CaricaImponibile!ImponibileEuro
                rrcd1!ArtFC = CaricaImponibile!Aliquota
                rrcd1.Update()
                .MoveNext()
            Loop
            .Close
        End With
    End Sub

    Sub Sub_EsclusoCur(ByRef SezIva As Integer, ByRef tipoiva As String, ByRef numerotransazione As String, ByRef Progressivo As Integer, ByRef Pagina As Double)
        ' Excluded counterpart that fills Escluso from the DValuta and AValuta sum.
        Dim CaricaImponibile As New ADODB.Recordset
        With CaricaImponibile
            If LCase(tipoiva) Like "*a*" Then
                Ssql = "select sum(importodepositi-importoprelievi) as imponibile,sum(DValuta-AValuta) as imponibileEuro, Aliquota "
            Else
                Ssql = "select sum(importoprelievi-importodepositi) as imponibile,sum(AValuta-DValuta) as imponibileEuro, Aliquota "
            End If
            Ssql = Ssql & " FROM EstraiEscluso "
            Ssql = Ssql & " where"
            Ssql = Ssql & " SezIva = " & SezIva
            Ssql = Ssql & " and tipoiva = '" & Replace(tipoiva, "'", "''") & "'"
            Ssql = Ssql & " and numerotransazione = " & Val(numerotransazione)
            Ssql = Ssql & " group By Aliquota order by Aliquota"
            .Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' Ssql is module-level and rebuilt on every call, so its value after return is this
            ' routine's query.
            If Not .EOF Then
                rrcd1.Close()
                rrcd1.Open("Select * FROM StampaIvaOr where progressivo = " & Progressivo & " Order by id", cn_temp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                rrcd1!Escluso = CaricaImponibile!ImponibileEuro
                rrcd1!ArtFC = CaricaImponibile!Aliquota
                rrcd1.Update()
                .MoveNext()
            End If
            Do While Not .EOF
                rrcd1.AddNew()
                rrcd1!Pagina = Pagina
                rrcd1!Progressivo = Progressivo
                rrcd1!Escluso = CaricaImponibile!ImponibileEuro
                rrcd1!ArtFC = CaricaImponibile!Aliquota
                rrcd1.Update()
                .MoveNext()
            Loop
            ' After return, rrcd1 stays open on the print table for the next routine in the
            ' sequence.
            .Close
        End With
    End Sub

    '---------------------------------------ElenchiIva.bas---------------------------------------
End Module
