' Builds a cash-flow report in an open Excel sheet. It writes a filter header and column titles,
' then a fixed sequence of sections, each filled from a query that StringaFlow builds for a
' section code from 10 to 100 and that ExportRsetInXls pastes. The row counter Rg walks down the
' sheet: after each export it skips the N_RigheRset pasted rows, and the next row gets a coloured
' subtotal of debit minus credit. The row numbers of those subtotals are kept in locals and later
' stitched into formulas for the final liquidity balance, its check against bookkeeping, total
' revenues, total expenditures and their difference. The sections must run in this order because
' each summary formula refers to rows already written.
Imports Microsoft.Office.Interop
Partial Class Avvia_Bilanci
    Inherits System.Windows.Forms.Form
#Disable Warning BC42105 ' La funzione non restituisce un valore su tutti i percorsi del codice
    ''' <summary>
    ''' Every section follows one pattern. A title goes in column E and the export starts on the
    ''' next row. A subtotal row then repeats the title, puts SUM(F) minus SUM(G) over the exported
    ''' rows in column H, and puts an R1C1 counter-account subtotal in column M. The method reads
    ''' the form's filters, dates, currency, DetField, DetProj and Check8, and it writes through
    ''' xlSheet and MyXl as they stand when called.
    ''' </summary>
    Private Sub ExportaFlussi()
#Enable Warning BC42105 ' La funzione non restituisce un valore su tutti i percorsi del codice
        Dim rigafinale As Double, Rg As Double
        Dim LastRg As Integer
        Dim TxtPerAggiunta As String, TotaleUscite As Double
        ' TotaleEntrateOld, SaldoOld, Totale and the other Double locals declared here and below
        ' hold sheet row numbers of section subtotals, not amounts; they end up as H references in
        ' the summary formulas.
        Dim cella As String, TotaleEntrateOld As Double, SaldoOld As Double, Totale As Double
        Dim SaldoOld19 As Double, TotUsc19 As Double
        Dim SaldoOld22 As Double, SaldoOld250 As Double
        Dim Col As Double
        TxtPerAggiunta = ""
        ' Rg starts at row 1 and only grows. Each optional filter line takes the next row, so a
        ' missing filter leaves no gap, except that row 1 stays empty when no country is set.
        Rg = 1
        ' Bolds the top five rows only; with all four optional lines present, the column titles
        ' land on row 6.
        xlSheet.Range("A1:Z5").Select()
        xlSheet.Range("A1:Z5").Font.Bold = True
        If IsNt(C_Stato) = False Then
            MyXl.Application.Cells(Rg, 1).Value = "Counthry " & CaricaValore("stati", "DescStato", "idstato", C_Stato)
        End If
        If IsNt(C_Progetto) = False Then
            Rg = Rg + 1
            FormattaRiga(Rg)
            MyXl.Application.Cells(Rg, 1).Value = "Project " & CaricaValore("progetti", "titolobreve", "id", C_Progetto)
        End If
        If IsNt(C_Sede) = False Then
            Rg = Rg + 1
            FormattaRiga(Rg)
            MyXl.Application.Cells(Rg, 1).Value = "Branch " & CaricaValore("elencosedi", "città", "idsede", C_Sede)
        End If
        Rg = Rg + 1
        FormattaRiga(Rg)
        ' The date range is always written. With no optional filter it goes on row 2 and the
        ' titles on row 3; with every filter set, the dates go on row 4, the currency on row 5 and
        ' the titles on row 6.
        MyXl.Application.Cells(Rg, 1).Value = "Between " & DataInizio.Text & " and " & DataFine.Text
        If IsNt(Id_Valuta) = False Then
            Rg = Rg + 1
            FormattaRiga(Rg)
            MyXl.Application.Cells(Rg, 1).Value = "Curr.: " & DCValute.Text
        End If
        Rg = Rg + 1
        FormattaRiga(Rg)
        MyXl.Application.Cells(Rg, 1).Value = "Kind"
        MyXl.Application.Cells(Rg, 2).Value = "Kind "
        MyXl.Application.Cells(Rg, 3).Value = "Class."
        MyXl.Application.Cells(Rg, 4).Value = "Account"
        MyXl.Application.Cells(Rg, 5).Value = "Description"
        ' Columns 1 to 8 are fixed: E description, F debit, G credit, H balance. The
        ' counter-account block that follows moves right by two when DetField is on and by one
        ' more when DetProj is on; with neither flag, its debit and credit sit in columns 11 and
        ' 12.
        Col = 5
        Col = Col + 1
        MyXl.Application.Cells(Rg, Col).Value = "Debit"
        Col = Col + 1
        MyXl.Application.Cells(Rg, Col).Value = "Credit"
        Col = Col + 1
        MyXl.Application.Cells(Rg, Col).Value = "Balance"

        If DetField Then
            Col = Col + 1
            MyXl.Application.Cells(Rg, Col).Value = "Branch"
            Col = Col + 1
            MyXl.Application.Cells(Rg, Col).Value = "Field"
        End If
        If DetProj Then
            Col = Col + 1
            MyXl.Application.Cells(Rg, Col).Value = "Project"
        End If
        Col = Col + 1
        MyXl.Application.Cells(Rg, Col).Value = "C/Account"
        Col = Col + 1
        MyXl.Application.Cells(Rg, Col).Value = "C/Account - Description"
        Col = Col + 1
        MyXl.Application.Cells(Rg, Col).Value = "Debit"
        Col = Col + 1
        MyXl.Application.Cells(Rg, Col).Value = "Credit"

        Col = Col + 1
        Rg = Rg + 1
        FormattaRiga(Rg)
        ApriDbSede.Stringa = "A" & Rg & ":" & "I" & Rg
        MyXl.Application.Range(ApriDbSede.Stringa).Select()

        ' Col becomes a write position again; column 5 (E) holds every section title and subtotal
        ' label.
        Col = 5
        MyXl.Application.Cells(Rg, Col).Value = "Starting Balance"

        LastRg = Rg + 1
        rigafinale = Rg + 1
        ' From here on, any runtime error jumps to MyER, whose Resume Next continues with the
        ' statement after the failing one. A failed query or Excel call therefore does not stop
        ' the report, and the following rows are still written.
        On Error GoTo MyER
        Close_rrcd()
        LastRg = Rg + 1

        cella = "A" & LastRg
        ' Code 10 is the opening-balance section. The same DetField and DetProj flags that added
        ' the optional title columns are passed to the query builder.
        sql = StringaFlow(10, DetField, DetProj)
        ExportRsetInXls(cella, sql)
        ' Rg moves past the N_RigheRset pasted rows plus one, landing on the subtotal row.
        ' Example: with the title on row 7, the export starts at A8, and 4 rows put the subtotal
        ' on row 12.
        Rg = Rg + N_RigheRset
        Rg = Rg + 1
        ' Col is still 5 here, so this highlight ends at Lettera(8).
        xlSheet.Range("A" & Rg & ":" & Lettera(Col + 3) & Rg).Select()

        ' ColorIndex 45 with pattern xlBoth marks each subtotal row; it acts on the current
        ' Selection, which the Select just before sets to that row.
        With MyXl.Application.Selection.Interior
            .ColorIndex = 45
            .Pattern = Excel.Constants.xlBoth

        End With
        Col = 5
        MyXl.Application.Cells(Rg, Col).Value = "Starting Balance"
        ' Whatever Check8 says, the subtotal is F minus G written in H (column 8), as in the other
        ' sections: the flow rows always have their debit in F and credit in G.
        If Check8.CheckState <> CheckState.Unchecked Then
            ' Example: exported rows 8 to 11 give =SUM(F8:F11)-SUM(G8:G11).
            ApriDbSede.Stringa = "=SUM(F" & LastRg & ":F" & (Rg - 1) & ")-SUM(G" & LastRg & ":G" & (Rg - 1) & ")"
            Col = 8
        Else
            Col = 8
            ApriDbSede.Stringa = "=SUM(F" & LastRg & ":F" & (Rg - 1) & ")-SUM(G" & LastRg & ":G" & (Rg - 1) & ")"
        End If

        Dim SaldoIniziale As Double

        ' Saves the opening subtotal row as the first term of the final liquidity formula; it is
        ' reassigned below to the computed final-balance row.
        SaldoIniziale = Rg
        MyXl.Application.Cells(Rg, Col).Value = ApriDbSede.Stringa
        LastRg = Rg + 1
        rigafinale = Rg + 1

        Rg = Rg + 1
        FormattaRiga(Rg)
        ApriDbSede.Stringa = "A" & Rg & ":" & "I" & Rg
        MyXl.Application.Range(ApriDbSede.Stringa).Select()


        Col = 5

        MyXl.Application.Cells(Rg, Col).Value = "Incomes  Cash"

        LastRg = Rg + 1
        cella = "A" & LastRg
        sql = StringaFlow(20, DetField, DetProj)
        ExportRsetInXls(cella, sql)
        Rg = Rg + N_RigheRset
        Rg = Rg + 1
        FormattaRiga(Rg)
        ' From this section on, the highlight spans A to Lettera(17) whichever optional columns
        ' exist.
        xlSheet.Range("A" & Rg & ":" & Lettera(17) & Rg).Select()

        With MyXl.Application.Selection.Interior
            .ColorIndex = 45
            .Pattern = Excel.Constants.xlBoth

        End With
        Col = 5

        MyXl.Application.Cells(Rg, Col).Value = "Incomes  Cash"
        Col = 8
        ApriDbSede.Stringa = "=SUM(F" & LastRg & ":F" & (Rg - 1) & ")-SUM(G" & LastRg & ":G" & (Rg - 1) & ")"
        MyXl.Application.Cells(Rg, Col).Value = ApriDbSede.Stringa
        ' R1C1 formula for column M: C[-2] and C[-1] are columns K and L, the counter-account
        ' debit and credit when neither DetField nor DetProj is set. Its rows run from N_RigheRset
        ' rows above down to the row above. Example: a subtotal on row 18 with 5 exported rows
        ' gives K13:K17 minus L13:L17.
        ApriDbSede.Stringa = "=SUM(R[-" & N_RigheRset & "]C[-2]:R[-1]C[-2])-SUM(R[-" & N_RigheRset & "]C[-1]:R[-1]C[-1])"
        MyXl.Application.Cells(Rg, 13).FormulaR1C1 = ApriDbSede.Stringa
        FormattaRiga(Rg)
        ' Row of the cash-incomes subtotal, used in the final liquidity balance and again in Total
        ' Revenues.
        TotaleEntrateOld = Rg
        Rg = Rg + 1
        FormattaRiga(Rg)
        ApriDbSede.Stringa = "A" & Rg & ":" & "I" & Rg
        MyXl.Application.Range(ApriDbSede.Stringa).Select()

        Col = 5
        MyXl.Application.Cells(Rg, Col).Value = "Funds available"

        LastRg = Rg + 1
        cella = "A" & LastRg
        sql = StringaFlow(30, DetField, DetProj)
        ExportRsetInXls(cella, sql)
        Rg = Rg + N_RigheRset
        Rg = Rg + 1
        FormattaRiga(Rg)
        xlSheet.Range("A" & Rg & ":" & Lettera(17) & Rg).Select()

        With MyXl.Application.Selection.Interior
            .ColorIndex = 45
            .Pattern = Excel.Constants.xlBoth

        End With
        Col = 5
        MyXl.Application.Cells(Rg, Col).Value = "Funds Available"
        Col = 8
        ApriDbSede.Stringa = "=SUM(F" & LastRg & ":F" & (Rg - 1) & ")-SUM(G" & LastRg & ":G" & (Rg - 1) & ")"
        MyXl.Application.Cells(Rg, Col).Value = ApriDbSede.Stringa
        ApriDbSede.Stringa = "=SUM(R[-" & N_RigheRset & "]C[-2]:R[-1]C[-2])-SUM(R[-" & N_RigheRset & "]C[-1]:R[-1]C[-1])"
        MyXl.Application.Cells(Rg, 13).FormulaR1C1 = ApriDbSede.Stringa
        FormattaRiga(Rg)
        ' Row of the funds-available subtotal, added into the final liquidity balance.
        SaldoOld = Rg

        Rg = Rg + 1
        ApriDbSede.Stringa = "A" & Rg & ":" & "I" & Rg
        MyXl.Application.Range(ApriDbSede.Stringa).Select()
        Col = 5
        MyXl.Application.Cells(Rg, Col).Value = "Expenditures paid by Cash"

        LastRg = Rg + 1
        cella = "A" & LastRg
        sql = StringaFlow(40, DetField, DetProj)
        ExportRsetInXls(cella, sql)
        Rg = Rg + N_RigheRset
        Rg = Rg + 1
        FormattaRiga(Rg)
        xlSheet.Range("A" & Rg & ":" & Lettera(17) & Rg).Select()

        With MyXl.Application.Selection.Interior
            .ColorIndex = 45
            .Pattern = Excel.Constants.xlBoth

        End With
        Col = 5
        MyXl.Application.Cells(Rg, Col).Value = "Expenditures paid by Cash"
        Col = 8
        ApriDbSede.Stringa = "=SUM(F" & LastRg & ":F" & (Rg - 1) & ")-SUM(G" & LastRg & ":G" & (Rg - 1) & ")"
        MyXl.Application.Cells(Rg, Col).Value = ApriDbSede.Stringa
        ApriDbSede.Stringa = "=SUM(R[-" & N_RigheRset & "]C[-2]:R[-1]C[-2])-SUM(R[-" & N_RigheRset & "]C[-1]:R[-1]C[-1])"
        MyXl.Application.Cells(Rg, 13).FormulaR1C1 = ApriDbSede.Stringa
        FormattaRiga(Rg)
        ' Row of the cash-expenditures subtotal; it is subtracted in the liquidity balance and
        ' starts the Total Expenditures formula.
        TotaleUscite = Rg
        Totale = 0
        LastRg = Rg + 1
        rigafinale = Rg + 1
        Rg = Rg + 1
        FormattaRiga(Rg)
        ApriDbSede.Stringa = "A" & Rg & ":" & "I" & Rg
        MyXl.Application.Range(ApriDbSede.Stringa).Select()
        Col = 5
        MyXl.Application.Cells(Rg, Col).Value = "Receivebles changes by Cash"
        cmdByRoyalty.ActiveConnection = cn

        LastRg = Rg + 1
        cella = "A" & LastRg
        sql = StringaFlow(50, DetField, DetProj)
        ExportRsetInXls(cella, sql)
        Rg = Rg + N_RigheRset
        Rg = Rg + 1
        FormattaRiga(Rg)
        xlSheet.Range("A" & Rg & ":" & Lettera(17) & Rg).Select()

        With MyXl.Application.Selection.Interior
            .ColorIndex = 45
            .Pattern = Excel.Constants.xlBoth

        End With
        Col = 5
        MyXl.Application.Cells(Rg, Col).Value = "Receivebles changes by Cash"
        Col = 8
        ApriDbSede.Stringa = "=SUM(F" & LastRg & ":F" & (Rg - 1) & ")-SUM(G" & LastRg & ":G" & (Rg - 1) & ")"
        MyXl.Application.Cells(Rg, Col).Value = ApriDbSede.Stringa
        ApriDbSede.Stringa = "=SUM(R[-" & N_RigheRset & "]C[-2]:R[-1]C[-2])-SUM(R[-" & N_RigheRset & "]C[-1]:R[-1]C[-1])"
        MyXl.Application.Cells(Rg, 13).FormulaR1C1 = ApriDbSede.Stringa

        FormattaRiga(Rg)
        FormattaRiga(Rg)
        ' Row of the receivables subtotal, added into the liquidity balance.
        SaldoOld19 = Rg
        LastRg = Rg + 1
        rigafinale = Rg + 1
        Rg = Rg + 1
        FormattaRiga(Rg)
        ApriDbSede.Stringa = "A" & Rg & ":" & "I" & Rg
        MyXl.Application.Range(ApriDbSede.Stringa).Select()

        Col = 5
        MyXl.Application.Cells(Rg, Col).Value = "Payables changed by Cash"
        cmdByRoyalty.ActiveConnection = cn

        LastRg = Rg + 1
        cella = "A" & LastRg
        sql = StringaFlow(60, DetField, DetProj)
        ExportRsetInXls(cella, sql)

        Rg = Rg + N_RigheRset
        Rg = Rg + 1
        FormattaRiga(Rg)
        xlSheet.Range("A" & Rg & ":" & Lettera(17) & Rg).Select()

        With MyXl.Application.Selection.Interior
            .ColorIndex = 45
            .Pattern = Excel.Constants.xlBoth

        End With
        Col = 5
        MyXl.Application.Cells(Rg, Col).Value = "Payables changed by Cash"
        Col = 8
        ApriDbSede.Stringa = "=SUM(F" & LastRg & ":F" & (Rg - 1) & ")-SUM(G" & LastRg & ":G" & (Rg - 1) & ")"
        MyXl.Application.Cells(Rg, Col).Value = ApriDbSede.Stringa
        ApriDbSede.Stringa = "=SUM(R[-" & N_RigheRset & "]C[-2]:R[-1]C[-2])-SUM(R[-" & N_RigheRset & "]C[-1]:R[-1]C[-1])"
        MyXl.Application.Cells(Rg, 13).FormulaR1C1 = ApriDbSede.Stringa
        FormattaRiga(Rg)
        ' Row of the payables subtotal, also added into the liquidity balance.
        TotUsc19 = Rg

        ' Builds the computed final liquidity as an A1 formula over column H of the saved subtotal
        ' rows: opening balance plus cash incomes, funds available, receivables and payables
        ' changes, minus cash expenditures. Each term is appended only when IsNt reports False and
        ' its row differs from the row it is compared with. Example with subtotals on rows 12, 18,
        ' 24, 30, 36 and 42: =H12+H18+H24-H30+H36+H42, before any Totale term.
        ApriDbSede.Stringa = "=H" & SaldoIniziale
        If IsNt(TotaleEntrateOld) = False And TotaleEntrateOld <> SaldoIniziale Then
            ApriDbSede.Stringa = ApriDbSede.Stringa & "+H" & TotaleEntrateOld
        End If
        If IsNt(SaldoOld) = False And SaldoOld <> TotaleEntrateOld Then
            ApriDbSede.Stringa = ApriDbSede.Stringa & "+H" & SaldoOld
        End If
        If IsNt(TotaleUscite) = False And TotaleUscite <> TotaleEntrateOld Then
            ApriDbSede.Stringa = ApriDbSede.Stringa & "-H" & TotaleUscite
        End If
        If IsNt(Totale) = False And Totale <> TotaleUscite Then
            ApriDbSede.Stringa = ApriDbSede.Stringa & "-H" & Totale
        End If
        If IsNt(SaldoOld19) = False And SaldoOld19 <> TotaleUscite Then
            ApriDbSede.Stringa = ApriDbSede.Stringa & "+H" & SaldoOld19
        End If
        If IsNt(TotUsc19) = False And TotUsc19 <> SaldoOld19 Then
            ApriDbSede.Stringa = ApriDbSede.Stringa & "+H" & TotUsc19
        End If

        Rg = Rg + 1
        FormattaRiga(Rg)
        ' Col is 8 from the payables subtotal, so this highlight reaches Lettera(13) and the
        ' formula below lands in column H like the other balances.
        xlSheet.Range("A" & Rg & ":" & Lettera(Col + 5) & Rg).Select()

        With MyXl.Application.Selection.Interior
            .ColorIndex = 45
            .Pattern = Excel.Constants.xlBoth

        End With
        MyXl.Application.Cells(Rg, Col).Value = ApriDbSede.Stringa
        Col = 5

        MyXl.Application.Cells(Rg, Col).Value = "Liquidity Final Balance"
        FormattaRiga(Rg)
        ' SaldoIniziale now holds the computed final-balance row, which the check row compares
        ' against the bookkeeping subtotal.
        SaldoIniziale = Rg
        LastRg = Rg + 1
        rigafinale = Rg + 1
        Rg = Rg + 1
        FormattaRiga(Rg)
        ColoraRiga(Rg, 12, 46)
        ApriDbSede.Stringa = "A" & Rg & ":" & "I" & Rg
        MyXl.Application.Range(ApriDbSede.Stringa).Select()

        Col = 5
        MyXl.Application.Cells(Rg, Col).Value = "Liquidity Final Balance From bookkeeping"
        LastRg = Rg + 1
        cella = "A" & LastRg
        ' Code 70 exports the closing liquidity as recorded in the books, so it can be set against
        ' the computed figure above.
        sql = StringaFlow(70, DetField, DetProj)
        ExportRsetInXls(cella, sql)

        Rg = Rg + N_RigheRset
        Rg = Rg + 1
        FormattaRiga(Rg)
        xlSheet.Range("A" & Rg & ":" & Lettera(17) & Rg).Select()

        With MyXl.Application.Selection.Interior
            .ColorIndex = 45
            .Pattern = Excel.Constants.xlBoth

        End With
        Col = 5
        MyXl.Application.Cells(Rg, Col).Value = "Liquidity Final Balance From bookkeeping"
        Col = 8
        ApriDbSede.Stringa = "=SUM(F" & LastRg & ":F" & (Rg - 1) & ")-SUM(G" & LastRg & ":G" & (Rg - 1) & ")"
        MyXl.Application.Cells(Rg, Col).Value = ApriDbSede.Stringa
        ApriDbSede.Stringa = "=SUM(R[-" & N_RigheRset & "]C[-2]:R[-1]C[-2])-SUM(R[-" & N_RigheRset & "]C[-1]:R[-1]C[-1])"
        MyXl.Application.Cells(Rg, 13).FormulaR1C1 = ApriDbSede.Stringa

        FormattaRiga(Rg)
        Rg = Rg + 1
        FormattaRiga(Rg)
        xlSheet.Range("A" & Rg & ":" & Lettera(Col + 3) & Rg).Select()

        With MyXl.Application.Selection.Interior
            .ColorIndex = 17
            .Pattern = Excel.Constants.xlBoth

        End With
        MyXl.Application.Cells(Rg, 5).Value = "Check Liquidity Final Balance From bookkeeping"
        If Check8.CheckState = CheckState.Unchecked Then
            ' Computed final balance minus the bookkeeping subtotal on the row just above; zero
            ' means the two agree. Both balances are in column H.
            ApriDbSede.Stringa = "=H" & SaldoIniziale & "-H" & Rg - 1
            Col = 8
        Else
            Col = 8
            ApriDbSede.Stringa = "=H" & SaldoIniziale & "-H" & Rg - 1

        End If
        MyXl.Application.Cells(Rg, Col).Value = ApriDbSede.Stringa
        FormattaRiga(Rg)

        ' Three blank rows, then the title row, so the non-cash part starts four rows below the
        ' check row.
        Rg = Rg + 1
        Rg = Rg + 1
        Rg = Rg + 1
        LastRg = Rg + 1
        rigafinale = Rg + 1
        Rg = Rg + 1
        FormattaRiga(Rg)
        ApriDbSede.Stringa = "A" & Rg & ":" & "I" & Rg
        MyXl.Application.Range(ApriDbSede.Stringa).Select()

        Col = 5
        MyXl.Application.Cells(Rg, Col).Value = "Incomes  non Cash"
        On Error GoTo MyER
        Col = 5
        LastRg = Rg + 1
        cella = "A" & LastRg
        sql = StringaFlow(80, DetField, DetProj)
        ExportRsetInXls(cella, sql)
        Rg = Rg + N_RigheRset
        Rg = Rg + 1
        FormattaRiga(Rg)
        xlSheet.Range("A" & Rg & ":" & Lettera(17) & Rg).Select()

        With MyXl.Application.Selection.Interior
            .ColorIndex = 45
            .Pattern = Excel.Constants.xlBoth

        End With

        Col = 5
        MyXl.Application.Cells(Rg, Col).Value = "Incomes  non Cash"
        Col = 8
        ApriDbSede.Stringa = "=SUM(F" & LastRg & ":F" & (Rg - 1) & ")-SUM(G" & LastRg & ":G" & (Rg - 1) & ")"
        MyXl.Application.Cells(Rg, Col).Value = ApriDbSede.Stringa
        ApriDbSede.Stringa = "=SUM(R[-" & N_RigheRset & "]C[-2]:R[-1]C[-2])-SUM(R[-" & N_RigheRset & "]C[-1]:R[-1]C[-1])"
        MyXl.Application.Cells(Rg, 13).FormulaR1C1 = ApriDbSede.Stringa

        FormattaRiga(Rg)

        FormattaRiga(Rg)

        ' Row of the non-cash incomes subtotal, added into Total Revenues.
        SaldoOld22 = Rg
        LastRg = Rg + 1
        rigafinale = Rg + 1
        Rg = Rg + 1
        FormattaRiga(Rg)
        ApriDbSede.Stringa = "A" & Rg & ":" & "I" & Rg
        MyXl.Application.Range(ApriDbSede.Stringa).Select()

        Col = 5
        MyXl.Application.Cells(Rg, Col).Value = "Expeditures non Cash"
        LastRg = Rg + 1
        cella = "A" & LastRg
        sql = StringaFlow(90, DetField, DetProj)
        ExportRsetInXls(cella, sql)
        Rg = Rg + N_RigheRset
        Rg = Rg + 1
        FormattaRiga(Rg)
        xlSheet.Range("A" & Rg & ":" & Lettera(17) & Rg).Select()

        With MyXl.Application.Selection.Interior
            .ColorIndex = 45
            .Pattern = Excel.Constants.xlBoth

        End With

        Col = 5
        MyXl.Application.Cells(Rg, Col).Value = "Expeditures non Cash"
        Col = 8
        ApriDbSede.Stringa = "=SUM(F" & LastRg & ":F" & (Rg - 1) & ")-SUM(G" & LastRg & ":G" & (Rg - 1) & ")"
        MyXl.Application.Cells(Rg, Col).Value = ApriDbSede.Stringa
        ApriDbSede.Stringa = "=SUM(R[-" & N_RigheRset & "]C[-2]:R[-1]C[-2])-SUM(R[-" & N_RigheRset & "]C[-1]:R[-1]C[-1])"
        MyXl.Application.Cells(Rg, 13).FormulaR1C1 = ApriDbSede.Stringa

        FormattaRiga(Rg)
        ' Row of the non-cash expenditures subtotal, added into Total Expenditures.
        SaldoOld250 = Rg

        ' Two blank rows follow the last subtotal, and the totals block starts on the third row.
        Rg = Rg + 1
        Rg = Rg + 1
        ' Total Revenues adds the cash and non-cash incomes subtotals; with those on rows 18 and
        ' 60 it reads =H18+H60.
        ApriDbSede.Stringa = "=H" & TotaleEntrateOld
        If IsNt(SaldoOld22) = False Then
            ApriDbSede.Stringa = ApriDbSede.Stringa & "+H" & SaldoOld22

        End If
        Rg = Rg + 1
        FormattaRiga(Rg)
        ' Col is still 8, so the total goes in column H and the highlight ends at Lettera(11).
        xlSheet.Range("A" & Rg & ":" & Lettera(Col + 3) & Rg).Select()

        With MyXl.Application.Selection.Interior
            .ColorIndex = 45
            .Pattern = Excel.Constants.xlBoth

        End With
        MyXl.Application.Cells(Rg, Col).Value = ApriDbSede.Stringa

        MyXl.Application.Cells(Rg, 5).Value = "Total Revenues"
        FormattaRiga(Rg)
        ' Total Expenditures adds the cash and non-cash expenditure subtotals, for example
        ' =H30+H66, plus an H term for Totale when its test passes.
        ApriDbSede.Stringa = "=H" & TotaleUscite
        If IsNt(SaldoOld250) = False Then
            ApriDbSede.Stringa = ApriDbSede.Stringa & "+H" & SaldoOld250

        End If
        If IsNt(Totale) = False And Totale <> TotaleUscite Then
            ApriDbSede.Stringa = ApriDbSede.Stringa & "+H" & Totale
        End If


        ' Total Expenditures goes on the row directly below Total Revenues, which the Balance
        ' formula depends on.
        Rg = Rg + 1
        FormattaRiga(Rg)
        With MyXl.Application.Selection.Interior
            .ColorIndex = 45
            .Pattern = Excel.Constants.xlBoth

        End With
        xlSheet.Range("A" & Rg & ":" & Lettera(Col + 3) & Rg).Select()

        MyXl.Application.Cells(Rg, Col).Value = ApriDbSede.Stringa

        MyXl.Application.Cells(Rg, 5).Value = "Total Expenditures"
        FormattaRiga(Rg)
        ' Relative references to the two rows just above in the same column, giving Total Revenues
        ' minus Total Expenditures. These three rows must stay adjacent and in this order for the
        ' reference to hold.
        ApriDbSede.Stringa = "=R[-2]C-R[-1]C"
        Rg = Rg + 1
        FormattaRiga(Rg)
        With MyXl.Application.Selection.Interior
            .ColorIndex = 45
            .Pattern = Excel.Constants.xlBoth

        End With
        xlSheet.Range("A" & Rg & ":" & Lettera(Col + 3) & Rg).Select()

        MyXl.Application.Cells(Rg, Col).Value = ApriDbSede.Stringa

        MyXl.Application.Cells(Rg, 5).Value = "Balance"

        ' Two blank rows, then the title of the closing detail section, code 100.
        Rg = Rg + 1
        Rg = Rg + 1
        LastRg = Rg + 1
        rigafinale = Rg + 1
        Rg = Rg + 1
        FormattaRiga(Rg)
        ' The title row and the subtotal row of this last section get the same ColoraRiga call, so
        ' they match.
        ColoraRiga(Rg, 12, 37)
        ApriDbSede.Stringa = "A" & Rg & ":" & "I" & Rg
        MyXl.Application.Range(ApriDbSede.Stringa).Select()

        Col = 5
        MyXl.Application.Cells(Rg, Col).Value = "Total Expenditures"

        On Error GoTo MyER

        LastRg = Rg + 1
        cella = "A" & LastRg
        sql = StringaFlow(100, DetField, DetProj)
        ExportRsetInXls(cella, sql)
        Rg = Rg + N_RigheRset
        Rg = Rg + 1
        FormattaRiga(Rg)
        xlSheet.Range("A" & Rg & ":" & Lettera(17) & Rg).Select()

        With MyXl.Application.Selection.Interior
            .ColorIndex = 45
            .Pattern = Excel.Constants.xlBoth

        End With
        Col = 5
        MyXl.Application.Cells(Rg, Col).Value = "Expeditures - Total Amount"
        Col = 8
        ApriDbSede.Stringa = "=SUM(F" & LastRg & ":F" & (Rg - 1) & ")-SUM(G" & LastRg & ":G" & (Rg - 1) & ")"
        MyXl.Application.Cells(Rg, Col).Value = ApriDbSede.Stringa
        ApriDbSede.Stringa = "=SUM(R[-" & N_RigheRset & "]C[-2]:R[-1]C[-2])-SUM(R[-" & N_RigheRset & "]C[-1]:R[-1]C[-1])"
        MyXl.Application.Cells(Rg, 13).FormulaR1C1 = ApriDbSede.Stringa
        FormattaRiga(Rg)
        ColoraRiga(Rg, 12, 37)
        ' Leaves before the MyER label so the normal path never reaches Resume Next, which Visual
        ' Basic allows only while an error is being handled.
        Exit Sub

MyER:
        ' Resumes at the statement after the one that failed, keeping whatever row counters and
        ' counts are in place.
        Resume Next
    End Sub
End Class
