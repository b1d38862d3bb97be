' Relabels some column headers of DataGrid1 on the MovimentiContoDR_14 form to match the client
' language code in Id_LinguaClient. It first checks the "MovimentiContoDR" key with IsLd, then
' applies one branch of fixed captions for the chosen language.
Partial Module TraduciPFormsCondDG_14

    Public Sub TraduciFormDataGrid_MovimentiContoDR()

        ' Each header assignment is a separate statement, so if a column index is missing from the
        ' grid, the error is skipped and the remaining headers are still set.
        On Error Resume Next

        Dim Testo As String = "MovimentiContoDR"
        ' When IsLd returns False, the routine ends before any header is changed.
        If IsLd(Testo) = False Then Exit Sub

        ' Only columns 8 to 11, 16 and 22 to 24 are relabelled, and every other column keeps its
        ' current header. The order of assignments inside a branch does not matter. Example: with
        ' Id_LinguaClient = "FR", column 11 becomes "Crédit €" and column 24 becomes "Branche".
        Select Case Id_LinguaClient

            Case "EN" ' vede la lingua in item
                MovimentiContoDR_14.DataGrid1.Columns.Item(11).HeaderText = "Credit in €"
                MovimentiContoDR_14.DataGrid1.Columns.Item(16).HeaderText = "Field"
                MovimentiContoDR_14.DataGrid1.Columns.Item(22).HeaderText = "BK.Branch"
                MovimentiContoDR_14.DataGrid1.Columns.Item(23).HeaderText = "Branch"
                MovimentiContoDR_14.DataGrid1.Columns.Item(24).HeaderText = "Field"
                MovimentiContoDR_14.DataGrid1.Columns.Item(8).HeaderText = "Debit currency"
                MovimentiContoDR_14.DataGrid1.Columns.Item(9).HeaderText = "Credit currency"
                MovimentiContoDR_14.DataGrid1.Columns.Item(10).HeaderText = "Debit in"

            Case "ES" ' vede la lingua in item
                MovimentiContoDR_14.DataGrid1.Columns.Item(11).HeaderText = "Crédito €"
                MovimentiContoDR_14.DataGrid1.Columns.Item(16).HeaderText = "Oficina cargado"
                MovimentiContoDR_14.DataGrid1.Columns.Item(22).HeaderText = "Reg Sede."
                MovimentiContoDR_14.DataGrid1.Columns.Item(23).HeaderText = "Rama Principal"
                MovimentiContoDR_14.DataGrid1.Columns.Item(24).HeaderText = "Rama"
                MovimentiContoDR_14.DataGrid1.Columns.Item(8).HeaderText = "Moneda Débito"
                MovimentiContoDR_14.DataGrid1.Columns.Item(9).HeaderText = "Moneda Crédito"
                MovimentiContoDR_14.DataGrid1.Columns.Item(10).HeaderText = "Débito"

            Case "PO" ' vede la lingua in item
                MovimentiContoDR_14.DataGrid1.Columns.Item(11).HeaderText = "Crédito €"
                MovimentiContoDR_14.DataGrid1.Columns.Item(16).HeaderText = "Filial debitado"
                MovimentiContoDR_14.DataGrid1.Columns.Item(22).HeaderText = "Sede Reg."
                MovimentiContoDR_14.DataGrid1.Columns.Item(23).HeaderText = "Filial Comp."
                MovimentiContoDR_14.DataGrid1.Columns.Item(24).HeaderText = "Filial"
                MovimentiContoDR_14.DataGrid1.Columns.Item(8).HeaderText = "Moeda de crédito"
                MovimentiContoDR_14.DataGrid1.Columns.Item(9).HeaderText = "Moeda Crédito"
                MovimentiContoDR_14.DataGrid1.Columns.Item(10).HeaderText = "Débito"

            Case "FR" ' vede la lingua in item
                MovimentiContoDR_14.DataGrid1.Columns.Item(11).HeaderText = "Crédit €"
                MovimentiContoDR_14.DataGrid1.Columns.Item(16).HeaderText = "Branche débité"
                MovimentiContoDR_14.DataGrid1.Columns.Item(22).HeaderText = "Siège Reg."
                MovimentiContoDR_14.DataGrid1.Columns.Item(23).HeaderText = "Branche Comp."
                MovimentiContoDR_14.DataGrid1.Columns.Item(24).HeaderText = "Branche"
                MovimentiContoDR_14.DataGrid1.Columns.Item(8).HeaderText = "Monnaie de crédit"
                MovimentiContoDR_14.DataGrid1.Columns.Item(9).HeaderText = "Ayant devise"
                MovimentiContoDR_14.DataGrid1.Columns.Item(10).HeaderText = "Débit"

            ' Any code other than EN, ES, PO or FR, including an unset one, lands here and gets
            ' the Italian captions. A new language therefore needs its own Case setting all eight
            ' columns, or it will show these captions.
            Case Else

                MovimentiContoDR_14.DataGrid1.Columns.Item(11).HeaderText = "Avere in €"
                MovimentiContoDR_14.DataGrid1.Columns.Item(16).HeaderText = "Field"
                MovimentiContoDR_14.DataGrid1.Columns.Item(22).HeaderText = "Sede Reg."
                MovimentiContoDR_14.DataGrid1.Columns.Item(23).HeaderText = "Sede Comp."
                MovimentiContoDR_14.DataGrid1.Columns.Item(24).HeaderText = "Sede Amm."
                MovimentiContoDR_14.DataGrid1.Columns.Item(8).HeaderText = "Dare in Valuta"
                MovimentiContoDR_14.DataGrid1.Columns.Item(9).HeaderText = "Avere in Valuta"
                MovimentiContoDR_14.DataGrid1.Columns.Item(10).HeaderText = "Dare in €"

        End Select

    End Sub

End Module
