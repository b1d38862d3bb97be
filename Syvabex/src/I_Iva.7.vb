' Clears the VAT entry form and computes its totals from a per-PC temporary ledger table, whose
' name is TempLgg followed by ApriDbSede.NomePc. Azzera puts the fields back to defaults.
' CalcolaContropartite sums that table's deposit and withdrawal columns, in both amount and euro,
' and shows the balances. CalcolaTotaliPCP joins the same rows to IvaTrattamento and splits the
' euro totals by treatment Tipo, with signs that depend on tipoiva. It then compares the
' counterpart total with the invoice total and, if the user confirms, calls Command1_Click to
' register the invoice. Results are shared through form fields such as Totale, Totale_e,
' C_TotaleFattura, C_TotaleContropartite and OraPuoi, and the query text is built in
' VariabiliComuni.sql.
Partial Class I_Iva
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Puts the form back to its empty state: combos show "Seleziona", amounts show "0,00" with a
    ''' comma as decimal separator, and the row, badge and tuttibi counters return to zero.
    ''' </summary>
    Private Sub Azzera()
        ' Errors are skipped so that one failing control does not stop the rest of the reset.
        On Error Resume Next
        DCBItem.Text = "Seleziona"
        On Error Resume Next
        'Eurodepositi, EuroPrelievi
        Eurodepositi.Text = "0,00"
        Europrelievi.Text = "0,00"
        'Importodepositi, ImportoPrelievi
        ImportoDepositi.Text = "0,00"
        ImportoPrelievi.Text = "0,00"
        'DCIvaTrattamento,TraIva
        DCIvaTrattamento.Text = "Seleziona"
        C_traiva = 0
        ' The display routine runs with C_traiva already at zero, and C_traiva is zeroed again
        ' afterwards so it is still zero when Azzera returns.
        VisualizzaTrattamentoIva()
        C_Conto = 0
        C_traiva = 0
        TraIva.Text = ""

        N_riga = 0
        VariabiliComuni.N_Badge = ""
        tuttibi = 0
        Cursor = Cursors.Default
        ' Focus goes back to the treatment combo, where the next entry starts.
        DCIvaTrattamento.Focus()
    End Sub
    ''' <summary>
    ''' Shows the grand totals of the temporary ledger: the amount columns go to Dare and avere and
    ''' their difference to saldo, and the euro columns go to Eurodare and Euroavere and their
    ''' difference to saldoeuro.
    ''' </summary>
    Private Sub CalcolaContropartite()
        Dim importodare#
        Dim importoavere#
        Dim importoedare#
        Dim importoeavere#
        Dim rrs As New ADODB.Recordset

        On Error GoTo Err0

        ' An aggregate with no GROUP BY gives one row even when the table is empty; its sums are
        ' then null, and those are shown as "0,00".
        rrs.Open("SELECT Sum(importoDepositi) AS SommaDiDepositi, Sum(importoPrelievi) AS SommaDiPrelievi," _
            & "Sum(EuroDepositi) AS SommaDiEuroDepositi, Sum(EuroPrelievi) AS SommaDiEuroPrelievi " _
            & "FROM templgg" & ApriDbSede.NomePc, ModuliUniversali.cn, 3, 2)

        Euroavere.Text = "0,00"
        Eurodare.Text = "0,00"
        If Not IsNothing.IsNt(rrs.Fields(0).Value) Then
            Dare.Text = FormatNumber(rrs.Fields(0).Value, 2)
        Else
            Dare.Text = "0,00"
        End If
        ' Adding 0 turns the formatted text back into a number, so the value used is the one
        ' shown, rounded to 2 decimals; this relies on a locale with a comma decimal separator.
        importodare = Math.Round(Dare.Text + 0, 2)

        If Not IsNothing.IsNt(rrs.Fields(1).Value) Then
            avere.Text = FormatNumber(rrs.Fields(1).Value, 2)
        Else
            avere.Text = "0,00"
        End If
        importoavere = Math.Round(avere.Text + 0, 2)


        ' For example, deposits of 1.250,50 and withdrawals of 300,00 give Totale 950,50.
        Totale = Math.Round(importodare - importoavere, 2)

        saldo.Text = FormatNumber(Totale, 2)
        If Not IsNothing.IsNt(rrs.Fields(2).Value) Then
            Eurodare.Text = FormatNumber(rrs.Fields(2).Value, 2)
        Else
            Eurodare.Text = "0,00"
        End If
        importoedare = Math.Round(Eurodare.Text + 0, 2)

        If Not IsNothing.IsNt(rrs.Fields(3).Value) Then
            Euroavere.Text = FormatNumber(rrs.Fields(3).Value, 2)
        Else
            Euroavere.Text = "0,00"
        End If

        rrs.Close()

        importoeavere = Math.Round(Euroavere.Text + 0, 2)

        ' Same difference on the euro columns; Totale_e is kept apart from Totale so both balances
        ' stay available.
        Totale_e = Math.Round(importoedare - importoeavere, 2)

        saldoeuro.Text = FormatNumber(Totale_e, 2)
        Exit Sub

' The message is shown and execution resumes after the failing statement, so the remaining fields
' are still filled.
Err0:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Fills the invoice breakdown from the joined ledger rows. Tipo 1 gives the invoice total,
    ''' Tipo 2 to 8 the counterparts, 97 and 99 the deductible VAT, 98 the non-deductible VAT, and
    ''' any Tipo above 1 gives the overall counterpart total and the exchange rate.
    ''' </summary>
    Private Sub CalcolaTotaliPCP()
        Dim rrs As ADODB.Recordset

        On Error GoTo Err0

        VariabiliComuni.sql = "SELECT "
        ' For A and VR the invoice row counts withdrawals minus deposits, and for V and AR
        ' deposits minus withdrawals; the later queries use the opposite sign.
        If tipoiva = "A" Or tipoiva = "VR" Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & _
            "  Sum(EuroPrelievi-EuroDepositi) AS Euro"
        ElseIf tipoiva = "V" Or tipoiva = "AR" Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & _
            "  Sum(EuroDepositi-EuroPrelievi) AS Euro"
        End If
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & _
            " from TempLgg" & ApriDbSede.NomePc & " INNER JOIN IvaTrattamento IT ON TempLgg" & ApriDbSede.NomePc & _
            ".TraIva = IT.IdAutoNumber"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where IT.Tipo = 1"


        rrs = rrcd30
        rrs.Open(VariabiliComuni.sql, ModuliUniversali.cn, 3, 2)
        ' This field is reset before the EOF check, while the later fields are reset only when a
        ' row comes back.
        TotaleFattura.Text = "0,00"
        If Not rrs.EOF Then
            If Not IsNothing.IsNt(rrs.Fields("Euro").Value) Then
                TotaleFattura.Text = FormatNumber(rrs.Fields("Euro").Value, 2)
            End If
        End If
        rrs.Close()
        rrs = Nothing

        VariabiliComuni.sql = "SELECT "
        If tipoiva = "A" Or tipoiva = "VR" Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & _
            "  Sum(EuroDepositi-EuroPrelievi) AS Euro"
        ElseIf tipoiva = "V" Or tipoiva = "AR" Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & _
            "  Sum(EuroPrelievi-EuroDepositi) AS Euro"
        End If
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & _
            " from TempLgg" & ApriDbSede.NomePc & " INNER JOIN IvaTrattamento IT ON TempLgg" & ApriDbSede.NomePc & _
            ".TraIva = IT.IdAutoNumber"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where IT.Tipo  between 2 and 8"
        rrs = rrcd30
        rrs.Open(VariabiliComuni.sql, ModuliUniversali.cn, 3, 2)

        If Not rrs.EOF Then
            TotaleContropartite.Text = "0,00"
            If Not IsNothing.IsNt(rrs.Fields("Euro").Value) Then
                TotaleContropartite.Text = FormatNumber(rrs.Fields("Euro").Value, 2)
            End If
        End If
        rrs.Close()
        rrs = Nothing

        VariabiliComuni.sql = "SELECT "
        If tipoiva = "A" Or tipoiva = "VR" Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & _
            "  Sum(EuroDepositi-EuroPrelievi) AS Euro"
        ElseIf tipoiva = "V" Or tipoiva = "AR" Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & _
            "  Sum(EuroPrelievi-EuroDepositi) AS Euro"
        End If
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & _
            " from TempLgg" & ApriDbSede.NomePc & " INNER JOIN IvaTrattamento IT ON TempLgg" & ApriDbSede.NomePc & _
            ".TraIva = IT.IdAutoNumber"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & _
        " WHERE (IT.Tipo  =99 OR IT.Tipo  =97)"

        rrs = rrcd30
        rrs.Open(VariabiliComuni.sql, ModuliUniversali.cn, 3, 2)
        If Not rrs.EOF Then
            IvaDeducibile.Text = "0,00"
            If Not IsNothing.IsNt(rrs.Fields("Euro").Value) Then
                IvaDeducibile.Text = FormatNumber(rrs.Fields("Euro").Value, 2)
            End If
        End If
        rrs.Close()
        rrs = Nothing

        VariabiliComuni.sql = "SELECT "
        If tipoiva = "A" Or tipoiva = "VR" Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & _
             "  Sum(EuroDepositi-EuroPrelievi) AS Euro"
        ElseIf tipoiva = "V" Or tipoiva = "AR" Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & _
            "  Sum(EuroPrelievi-EuroDepositi) AS Euro"
        End If
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & _
            " from TempLgg" & ApriDbSede.NomePc & " INNER JOIN IvaTrattamento IT ON TempLgg" & ApriDbSede.NomePc & _
            ".TraIva = IT.IdAutoNumber"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where IT.Tipo  =98"
        rrs = rrcd30
        rrs.Open(VariabiliComuni.sql, ModuliUniversali.cn, 3, 2)
        If Not rrs.EOF Then
            IvaNonDed.Text = "0,00"
            If Not IsNothing.IsNt(rrs.Fields("Euro").Value) Then
                IvaNonDed.Text = FormatNumber(rrs.Fields("Euro").Value, 2)
            End If
        End If
        rrs.Close()
        rrs = Nothing
        VariabiliComuni.sql = "SELECT "
        If tipoiva = "A" Or tipoiva = "VR" Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & _
                "  Sum(ImportoDepositi-ImportoPrelievi) AS Valuta," & _
                vbCrLf & "  Sum(EuroDepositi-EuroPrelievi) AS Euro"
        ElseIf tipoiva = "V" Or tipoiva = "AR" Then
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & _
                "  Sum(ImportoPrelievi-ImportoDepositi) AS Valuta," & _
                vbCrLf & "  Sum(EuroPrelievi-EuroDepositi) AS Euro"
        End If
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " from TempLgg" & ApriDbSede.NomePc & " INNER JOIN " & _
            "IvaTrattamento IT ON TempLgg" & ApriDbSede.NomePc & _
            ".TraIva = IT.IdAutoNumber"
        ' Tipo above 1 covers every group summed above, so TotaleCPartite is their combined euro
        ' figure.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where IT.Tipo  >1"
        rrs = rrcd30
        rrs.Open(VariabiliComuni.sql, ModuliUniversali.cn, 3, 2)
        If Not rrs.EOF Then
            TotaleCPartite.Text = "0,00"
            TassoCambio.Text = "1,00"
            If Not IsNothing.IsNt(rrs.Fields("Euro").Value) Then
                TotaleCPartite.Text = FormatNumber(rrs.Fields("Euro").Value, 2)
            End If

            If Not IsNothing.IsNt(rrs.Fields("Euro").Value) And
               Not IsNothing.IsNt(rrs.Fields("Valuta").Value) Then
                ' The rate is currency over euro to 6 decimals; for example, 1.100,00 over
                ' 1.000,00 gives 1,100000. If either sum is null, the rate stays at 1,00.
                TassoCambio.Text = FormatNumber(rrs.Fields("Valuta").Value / rrs.Fields("Euro").Value, 6)
            End If
        End If
        rrs.Close()
        rrs = Nothing

        ' OraPuoi becomes True only when the user agrees to register the invoice below.
        OraPuoi = False
        ' For any other tipoiva no comparison is made, and the routine ends after filling the
        ' display fields.
        If tipoiva <> "A" And tipoiva <> "VR" And tipoiva <> "V" And tipoiva <> "AR" Then Exit Sub
        C_TotaleFattura = LeggiC_Totalefattura()
        C_TotaleFattura = Math.Round(C_TotaleFattura, 2)

        ' From here on, errors are skipped silently instead of going to Err0.
        On Error Resume Next
        ModuliUniversali.EseguiSqlComm("delete from " & VariabiliComuni.NomeTempTotali)
        VariabiliComuni.sql = "SELECT  " & _
              "Sum(IvaEuro) AS IvaEuro " & _
              "FROM " & VariabiliComuni.NomeTempTotali

        rrs = rrcd1
        rrs.Open(VariabiliComuni.sql, ModuliUniversali.cn, 3, 2)

        C_TotaleContropartite = 0
        If Not rrs.EOF Then
            If Not IsNothing.IsNt(rrs.Fields("IvaEuro").Value) Then
                C_TotaleContropartite = rrs.Fields("IvaEuro").Value
            Else
                C_TotaleContropartite = 0
            End If
        End If
        rrs.Close()
        rrs = Nothing
        ' A missing value is treated as zero before rounding, so the comparison below always works
        ' on a number.
        If IsNothing.IsNt(C_TotaleContropartite) Then
            C_TotaleContropartite = 0
        End If
        C_TotaleContropartite = Math.Round(C_TotaleContropartite, 2)
        If tipoiva = "A" Or tipoiva = "VR" Then
            ' The taxable amount is added to the counterpart total using the same sign rule as the
            ' counterpart queries; the Else branch serves V and AR.
            VariabiliComuni.sql = "SELECT Sum(EuroDepositi-EuroPrelievi) AS " & _
             "ImponibileEuro" & _
            " FROM " & Syvabex.VariabiliComuni.NomeTemp & "  WHERE (((" & Syvabex.VariabiliComuni.NomeTemp & " .TraIva)>1))"
        Else
            VariabiliComuni.sql = "SELECT Sum(EuroPrelievi-EuroDepositi) AS " & _
            "ImponibileEuro" & _
            " FROM " & Syvabex.VariabiliComuni.NomeTemp & "  WHERE (((" & Syvabex.VariabiliComuni.NomeTemp & " .TraIva)>1))"
        End If

        On Error Resume Next
        rrs = rrcd30
        rrs.Open(VariabiliComuni.sql, ModuliUniversali.cn, 3, 2)
        If Not rrs.EOF Then
            If Not IsNothing.IsNt(rrs.Fields(0).Value) Then
                C_TotaleContropartite = C_TotaleContropartite + rrs.Fields(0).Value
            End If
        End If
        rrs.Close()
        rrs = Nothing
        C_TotaleContropartite = Math.Round(C_TotaleContropartite, 2)
        ' Both totals are rounded to 2 decimals before this test, so an invoice of 1.220,00
        ' matched by counterparts of 1.220,00 triggers the prompt, while 1.219,99 does not.
        If C_TotaleContropartite = C_TotaleFattura And Not IsNothing.IsNt(C_TotaleFattura) Then
            If MsgBox("Desideri registrare la fattura ?", vbYesNo) = vbYes Then
                OraPuoi = True
                Command1.Focus()
                ' The click handler is called directly with OraPuoi already True, and the routine
                ' then returns without the overrun check.
                Call Command1_Click(Command1, New System.EventArgs())
                Exit Sub
            End If
        End If
        If Not IsNothing.IsNt(C_TotaleContropartite) Then
            ' The warning appears only on overrun; for example, 1.230,00 against an invoice of
            ' 1.220,00 warns, while 1.200,00 passes silently.
            If C_TotaleContropartite > C_TotaleFattura Then
                MsgBox("Hai superato il Totale fattura. ")
            End If
        End If

        Exit Sub

' This handler is reached only by errors raised before the On Error Resume Next above.
Err0:
        MsgBox(Err.Description)
        Resume Next

    End Sub
End Class
