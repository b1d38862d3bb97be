''' <summary>
''' Each routine here relabels the columns of one grid on an open form. It picks the text by the
''' client language code and falls back to Italian for any other code.
''' </summary>
Partial Module TraduciPFormsCondDG_14
    ''' <summary>
    ''' Sets the headers of the currency and euro debit/credit columns of DataGridDett, at positions
    ''' 9 to 12.
    ''' </summary>
    Public Sub TraduciFormDataGrid_movimenti_Ripartizione()

        ' Any failing assignment is skipped and the next line still runs. If the grid has fewer
        ' columns than an index below, that header is left unchanged and no error reaches the
        ' caller.
        On Error Resume Next

        ' Nothing is relabelled unless IsLd reports the form as loaded. A nonzero result lets the
        ' routine go on.
        If IsLd("movimenti_Ripartizione2") = 0 Then Exit Sub
        '------------------
        Select Case Id_LinguaClient

            ' Columns 9 to 12 get the currency debit, currency credit, euro debit and euro credit
            ' headings, in that order. The literal 09 is the integer 9. Each line touches one
            ' column, so the four can run in any order. With an 11-column grid, only the column 12
            ' assignment fails and is skipped; 9, 10 and 11 are still set.
            Case "EN"
                With Movimenti_Ripartizione2.DataGridDett
                    .Columns(10).HeaderText = "Credit currency"
                    .Columns(11).HeaderText = "Debit in"
                    .Columns(12).HeaderText = "Credit in €"
                    .Columns(09).HeaderText = "Debit currency"
                End With
            ' ES and PO give columns 11 and 12 the same text, but each branch holds its own copy.
            ' Changing one language's wording means editing only its own branch.
            Case "ES"
                With Movimenti_Ripartizione2.DataGridDett
                    .Columns(10).HeaderText = "Moneda Crédito"
                    .Columns(11).HeaderText = "Débito"
                    .Columns(12).HeaderText = "Crédito €"
                    .Columns(09).HeaderText = "La moneda de crédito"
                End With
            Case "PO"
                With Movimenti_Ripartizione2.DataGridDett
                    .Columns(10).HeaderText = "Moeda Crédito"
                    .Columns(11).HeaderText = "Débito"
                    .Columns(12).HeaderText = "Crédito €"
                    .Columns(09).HeaderText = "Moeda de crédito"
                End With
            ' The FR text for column 10 is repeated on DataGridRiassunto column 8,
            ' DataGridContollo column 5, MovimentiFiltri_Pd column 13 and MovimentiFondi column 9.
            ' Renaming it means editing all five places.
            Case "FR"
                With Movimenti_Ripartizione2.DataGridDett
                    .Columns(10).HeaderText = "Ayant devise"
                    .Columns(11).HeaderText = "Débit"
                    .Columns(12).HeaderText = "Crédit €"
                    .Columns(09).HeaderText = "Monnaie de crédit"
                End With
            ' Handles Italian and every code not listed above, including an empty one.
            Case Else
                ' The Italian headings call the currency pair "in Valuta" and the euro pair "in
                ' €". Every routine in this file that sets these columns reuses the same four
                ' strings.
                With Movimenti_Ripartizione2.DataGridDett
                    .Columns(10).HeaderText = "Avere in Valuta"
                    .Columns(11).HeaderText = "Dare in €"
                    .Columns(12).HeaderText = "Avere in €"
                    .Columns(09).HeaderText = "Dare in Valuta"
                End With
        End Select

    End Sub


    ''' <summary>
    ''' Relabels DataGridRiassunto, which sits on the same form as DataGridDett, so the same form
    ''' check applies. Here the currency pair is at 7 and 8 and the euro pair at 9 and 10, not at
    ''' the positions used for DataGridDett.
    ''' </summary>
    Public Sub TraduciFormDataGrid_movimenti_Ripartizione1()

        ' As in the DataGridDett routine, an index beyond this grid's size fails only its own
        ' assignment, and the rest still run.
        On Error Resume Next

        ' This uses the same form name as the DataGridDett routine, so both grids are relabelled
        ' only while that form is loaded. Each routine still has to be called separately to cover
        ' its own grid.
        If IsLd("movimenti_Ripartizione2") = 0 Then Exit Sub
        '------------------
        Select Case Id_LinguaClient

            ' Each heading sits two positions lower than on DataGridDett: its column 9 maps to 7
            ' here, 10 to 8, 11 to 9 and 12 to 10. For EN, "Debit currency" is at 9 there and at 7
            ' here.
            Case "EN"
                With Movimenti_Ripartizione2.DataGridRiassunto
                    .Columns(10).HeaderText = "Credit in €"
                    .Columns(7).HeaderText = "Debit currency"
                    .Columns(8).HeaderText = "Credit currency"
                    .Columns(09).HeaderText = "Debit in"
                End With
            Case "ES"
                With Movimenti_Ripartizione2.DataGridRiassunto
                    .Columns(10).HeaderText = "Crédito €"
                    .Columns(7).HeaderText = "La moneda de crédito"
                    .Columns(8).HeaderText = "Moneda Crédito"
                    .Columns(09).HeaderText = "Débito"
                End With
            Case "PO"
                With Movimenti_Ripartizione2.DataGridRiassunto
                    .Columns(10).HeaderText = "Crédito €"
                    .Columns(7).HeaderText = "Moeda de crédito"
                    .Columns(8).HeaderText = "Moeda Crédito"
                    .Columns(09).HeaderText = "Débito"
                End With
            Case "FR"
                With Movimenti_Ripartizione2.DataGridRiassunto
                    .Columns(10).HeaderText = "Crédit €"
                    .Columns(7).HeaderText = "Monnaie de crédit"
                    .Columns(8).HeaderText = "Ayant devise"
                    .Columns(09).HeaderText = "Débit"
                End With
            ' In the Italian fallback, as in the other branches, 7 and 8 are the currency pair and
            ' 9 and 10 the euro pair.
            Case Else
                With Movimenti_Ripartizione2.DataGridRiassunto
                    .Columns(10).HeaderText = "Avere in €"
                    .Columns(7).HeaderText = "Dare in Valuta"
                    .Columns(8).HeaderText = "Avere in Valuta"
                    .Columns(09).HeaderText = "Dare in €"
                End With
        End Select
    End Sub
    ''' <summary>
    ''' Relabels DataGridContollo on the same form. Positions 4 to 7 hold the debit/credit columns
    ''' and 8 to 9 the origin columns.
    ''' </summary>
    Public Sub TraduciFormDataGrid_movimenti_Ripartizione2()

        ' Error handling and the form check are the same as in the two routines above. All three
        ' depend on the same form being loaded.
        On Error Resume Next
        If IsLd("movimenti_Ripartizione2") = 0 Then Exit Sub
        '------------------
        Select Case Id_LinguaClient

            ' Here the offset from DataGridDett is five, so its columns 9 to 12 map to 4 to 7. Of
            ' the grids in this file, only this one has the origin pair, at 8 and 9.
            Case "EN"
                With Movimenti_Ripartizione2.DataGridContollo
                    .Columns(4).HeaderText = "Debit currency"
                    .Columns(5).HeaderText = "Credit currency"
                    .Columns(6).HeaderText = "Debit in"
                    .Columns(7).HeaderText = "Credit in €"
                    ' Column 8 takes a plain origin heading and column 9 the same heading for
                    ' euro. EN and FR give column 9 the same text, so changing it means editing
                    ' both branches.
                    .Columns(8).HeaderText = "Origin"
                    .Columns(9).HeaderText = "Source €"
                End With
            Case "ES"
                With Movimenti_Ripartizione2.DataGridContollo
                    .Columns(4).HeaderText = "La moneda de crédito"
                    .Columns(5).HeaderText = "Moneda Crédito"
                    .Columns(6).HeaderText = "Débito"
                    .Columns(7).HeaderText = "Crédito €"
                    .Columns(8).HeaderText = "Origen"
                    .Columns(9).HeaderText = "Fuente €"
                End With
            Case "PO"
                With Movimenti_Ripartizione2.DataGridContollo
                    .Columns(4).HeaderText = "Moeda de crédito"
                    .Columns(5).HeaderText = "Moeda Crédito"
                    .Columns(6).HeaderText = "Débito"
                    .Columns(7).HeaderText = "Crédito €"
                    .Columns(8).HeaderText = "Origem"
                    .Columns(9).HeaderText = "Fonte €"
                End With
            Case "FR"
                With Movimenti_Ripartizione2.DataGridContollo
                    .Columns(4).HeaderText = "Monnaie de crédit"
                    .Columns(5).HeaderText = "Ayant devise"
                    .Columns(6).HeaderText = "Débit"
                    .Columns(7).HeaderText = "Crédit €"
                    .Columns(8).HeaderText = "Origine"
                    .Columns(9).HeaderText = "Source €"
                End With
            Case Else
                With Movimenti_Ripartizione2.DataGridContollo
                    .Columns(4).HeaderText = "Dare in Valuta"
                    .Columns(5).HeaderText = "Avere in Valuta"
                    .Columns(6).HeaderText = "Dare in €"
                    .Columns(7).HeaderText = "Avere in €"
                    .Columns(8).HeaderText = "Origine"
                    .Columns(9).HeaderText = "Origine in €"
                End With
        End Select
    End Sub
    ''' <summary>
    ''' Relabels DataGrid1 on MovimentiFiltri_Pd, where the debit/credit columns are at 12 to 15.
    ''' </summary>
    Public Sub TraduciFormDataGrid_MovimentiFiltri_Pd()

        ' A failing index on this grid skips only its own header, as in the routines above.
        On Error Resume Next

        ' This form is checked on its own, separately from the distribution form. Nothing is
        ' relabelled unless MovimentiFiltri_Pd is loaded.
        If IsLd("MovimentiFiltri_Pd") = 0 Then Exit Sub
        '------------------
        Select Case Id_LinguaClient

            ' These four headings are the same strings as DataGridContollo columns 4 to 7, shifted
            ' up by eight. Column 12 here matches column 4 there, and 15 matches 7.
            Case "EN"
                With MovimentiFiltri_Pd.DataGrid1
                    .Columns(12).HeaderText = "Debit currency"
                    .Columns(13).HeaderText = "Credit currency"
                    .Columns(14).HeaderText = "Debit in"
                    .Columns(15).HeaderText = "Credit in €"
                End With
            Case "ES"
                With MovimentiFiltri_Pd.DataGrid1
                    .Columns(12).HeaderText = "La moneda de crédito"
                    .Columns(13).HeaderText = "Moneda Crédito"
                    .Columns(14).HeaderText = "Débito"
                    .Columns(15).HeaderText = "Crédito €"
                End With
            Case "PO"
                With MovimentiFiltri_Pd.DataGrid1
                    .Columns(12).HeaderText = "Moeda de crédito"
                    .Columns(13).HeaderText = "Moeda Crédito"
                    .Columns(14).HeaderText = "Débito"
                    .Columns(15).HeaderText = "Crédito €"
                End With
            Case "FR"
                With MovimentiFiltri_Pd.DataGrid1
                    .Columns(12).HeaderText = "Monnaie de crédit"
                    .Columns(13).HeaderText = "Ayant devise"
                    .Columns(14).HeaderText = "Débit"
                    .Columns(15).HeaderText = "Crédit €"
                End With
            Case Else
                With MovimentiFiltri_Pd.DataGrid1
                    .Columns(12).HeaderText = "Dare in Valuta"
                    .Columns(13).HeaderText = "Avere in Valuta"
                    .Columns(14).HeaderText = "Dare in €"
                    .Columns(15).HeaderText = "Avere in €"
                End With
        End Select

    End Sub
    ''' <summary>
    ''' Relabels DataGridCBL on MovimentiFondi. Columns 17 to 19 and 20 to 22 get the same three
    ''' labels, so each trio must stay in the same order. Column 2 shares its label with 19 and 22.
    ''' </summary>
    Public Sub TraduciFormDataGrid_MovimentiFondi()

        ' The highest index set is 22, so the grid needs at least 23 columns. With a narrower
        ' grid, only the headers past its end are skipped and the lower ones still change.
        On Error Resume Next

        ' This form is checked separately from the others, so nothing changes unless
        ' MovimentiFondi is loaded.
        If IsLd("MovimentiFondi") = 0 Then Exit Sub
        '------------------
        Select Case Id_LinguaClient

            ' Columns 13 to 15 are not touched for this or the other non-Italian codes, so they
            ' keep whatever header they already had.
            Case "EN"
                ' Besides the trios, columns 1, 18 and 21 share one label in every branch, and
                ' columns 17 and 20 share another. Editing only one of them leaves the copies out
                ' of step.
                With MovimentiFondi.DataGridCBL
                    .Columns(1).HeaderText = "Branch"
                    .Columns(10).HeaderText = "Debit in"
                    .Columns(11).HeaderText = "Credit in €"
                    ' Column 12 holds the rate heading, right after the euro pair at 10 and 11.
                    ' The currency pair sits before them at 8 and 9, and setting those last in
                    ' each branch does not change the result.
                    .Columns(12).HeaderText = "Rate"
                    .Columns(20).HeaderText = "BK.Branch"
                    .Columns(17).HeaderText = "BK.Branch"
                    .Columns(21).HeaderText = "Branch"
                    .Columns(18).HeaderText = "Branch"
                    .Columns(22).HeaderText = "Field"
                    .Columns(19).HeaderText = "Field"
                    .Columns(2).HeaderText = "Field"

                    .Columns(8).HeaderText = "Debit currency"
                    .Columns(9).HeaderText = "Credit currency"

                End With
            ' ES uses "Rama" for 2, 19 and 22 and "Rama Principal" for 1, 18 and 21, so the two
            ' trios differ only by the added word.
            Case "ES"
                With MovimentiFondi.DataGridCBL
                    .Columns(1).HeaderText = "Rama Principal"
                    .Columns(10).HeaderText = "Débito"
                    .Columns(11).HeaderText = "Crédito €"
                    .Columns(12).HeaderText = "Tarifa"
                    .Columns(20).HeaderText = "Reg Sede."
                    .Columns(17).HeaderText = "Reg Sede."
                    .Columns(21).HeaderText = "Rama Principal"
                    .Columns(18).HeaderText = "Rama Principal"
                    .Columns(22).HeaderText = "Rama"
                    .Columns(19).HeaderText = "Rama"
                    .Columns(2).HeaderText = "Rama"
                    .Columns(8).HeaderText = "La moneda de crédito"
                    .Columns(9).HeaderText = "Moneda Crédito"
                End With
            Case "PO"
                With MovimentiFondi.DataGridCBL
                    .Columns(1).HeaderText = "Filial Comp."
                    .Columns(10).HeaderText = "Débito"
                    .Columns(11).HeaderText = "Crédito €"
                    .Columns(12).HeaderText = "Taxa"
                    .Columns(20).HeaderText = "Sede Reg."
                    .Columns(17).HeaderText = "Sede Reg."
                    .Columns(21).HeaderText = "Filial Comp."
                    .Columns(18).HeaderText = "Filial Comp."
                    .Columns(22).HeaderText = "Filial"
                    .Columns(19).HeaderText = "Filial"
                    .Columns(2).HeaderText = "Filial"
                    .Columns(8).HeaderText = "Moeda de crédito"
                    .Columns(9).HeaderText = "Moeda Crédito"
                End With
            Case "FR"
                With MovimentiFondi.DataGridCBL
                    .Columns(1).HeaderText = "Branche Comp."
                    .Columns(10).HeaderText = "Débit"
                    .Columns(11).HeaderText = "Crédit €"
                    .Columns(12).HeaderText = "Taux"
                    .Columns(20).HeaderText = "Siège Reg."
                    .Columns(17).HeaderText = "Siège Reg."
                    .Columns(21).HeaderText = "Branche Comp."
                    .Columns(18).HeaderText = "Branche Comp."
                    .Columns(22).HeaderText = "Branche"
                    .Columns(19).HeaderText = "Branche"
                    .Columns(2).HeaderText = "Branche"
                    .Columns(8).HeaderText = "Monnaie de crédit"
                    .Columns(9).HeaderText = "Ayant devise"
                End With
            Case Else
                With MovimentiFondi.DataGridCBL
                    .Columns(1).HeaderText = "Sede Comp."
                    ' In Italian, the report columns 13 to 15 follow the euro pair at 10 and 11
                    ' and the rate at 12. The fallback therefore sets sixteen headers, against
                    ' thirteen in each of the other branches.
                    .Columns(10).HeaderText = "Dare in €"
                    .Columns(11).HeaderText = "Avere in €"
                    .Columns(12).HeaderText = "Tasso"

                    ' Only the fallback branch sets columns 13 to 15. Switching from Italian to
                    ' another code at run time leaves the Italian text on them.
                    .Columns(13).HeaderText = "Dare Report"
                    .Columns(14).HeaderText = "Avere Report"
                    .Columns(15).HeaderText = "Tasso R."

                    .Columns(20).HeaderText = "Sede Reg."
                    .Columns(17).HeaderText = "Sede Reg."
                    .Columns(21).HeaderText = "Sede Comp."
                    .Columns(18).HeaderText = "Sede Comp."
                    .Columns(22).HeaderText = "Sede Amm."
                    .Columns(19).HeaderText = "Sede Amm."
                    .Columns(2).HeaderText = "Sede Amm."
                    ' The currency pair uses the shared Italian "in Valuta" text, matching
                    ' DataGridDett columns 9 and 10.
                    .Columns(8).HeaderText = "Dare in Valuta"
                    .Columns(9).HeaderText = "Avere in Valuta"
                End With
        End Select

    End Sub
End Module
