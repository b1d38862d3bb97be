' Relabels the column headers of the DataGrid1 grid on four account-movement forms to match the
' client language held in Id_LinguaClient. Each public sub follows the same pattern. It suppresses
' run-time errors, asks IsLd about a literal form name and quits when the answer is False. It then
' picks one branch of a Select Case on the language code and writes a fixed set of header strings
' by column index. Codes EN, ES, PO and FR get their own text, and any other value falls to Case
' Else, which writes the Italian labels. Headers of columns not named in a sub are never touched
' here, so they keep whatever text the grid already had.
Partial Module TraduciPFormsCondDG_14

    ''' <summary>
    ''' Sets the headers of Movimenti_contiNr columns 10 to 13, 16 and 18 to 20, while columns 14,
    ''' 15 and 17 keep their current text in every language. Each branch writes the same eight
    ''' indexes, so calling again after a language change overwrites every header an earlier call
    ''' set.
    ''' </summary>
    Public Sub TraduciFormDataGrid_movimenti_contiNR()
        ' With Resume Next, an assignment that fails is skipped and the following lines still run.
        ' A failure can come, for example, from an index past the grid's column count. A partly
        ' built grid therefore gets whatever headers fit, and the caller sees no error.
        On Error Resume Next
        ' The name handed to IsLd is this literal, not read from the Movimenti_contiNr object, so
        ' renaming that object does not change the value checked here.
        Const Nomeform As String = "movimenti_contiNR"
        ' When IsLd returns False the sub returns before touching the grid, leaving all headers as
        ' they were.
        If IsLd(Nomeform) = False Then Exit Sub

        ' The language code is compared against each case as a whole string. "EN" takes the first
        ' branch, while a value such as "DE" or "" matches none of the four cases and gets the
        ' Italian text from Case Else.
        Select Case Id_LinguaClient
            Case "EN"
                Movimenti_contiNr.DataGrid1.Columns.Item(11).HeaderText = "Credit currency"
                Movimenti_contiNr.DataGrid1.Columns.Item(12).HeaderText = "Debit in"
                Movimenti_contiNr.DataGrid1.Columns.Item(13).HeaderText = "Credit in €"
                Movimenti_contiNr.DataGrid1.Columns.Item(16).HeaderText = "Project competence"
                Movimenti_contiNr.DataGrid1.Columns.Item(18).HeaderText = "BK.Branch"
                Movimenti_contiNr.DataGrid1.Columns.Item(19).HeaderText = "Branch"
                Movimenti_contiNr.DataGrid1.Columns.Item(20).HeaderText = "Field"
                ' Column 10 is written last in every branch. Since each line targets a different
                ' index, the order of the eight assignments does not change the result.
                Movimenti_contiNr.DataGrid1.Columns.Item(10).HeaderText = "Debit currency"

            Case "ES"
                Movimenti_contiNr.DataGrid1.Columns.Item(11).HeaderText = "Moneda Crédito"
                Movimenti_contiNr.DataGrid1.Columns.Item(12).HeaderText = "Débito"
                Movimenti_contiNr.DataGrid1.Columns.Item(13).HeaderText = "Crédito €"
                Movimenti_contiNr.DataGrid1.Columns.Item(16).HeaderText = "Proyectos Competencia"
                Movimenti_contiNr.DataGrid1.Columns.Item(18).HeaderText = "Reg Sede."
                Movimenti_contiNr.DataGrid1.Columns.Item(19).HeaderText = "Rama Principal"
                Movimenti_contiNr.DataGrid1.Columns.Item(20).HeaderText = "Rama"
                Movimenti_contiNr.DataGrid1.Columns.Item(10).HeaderText = "La moneda de crédito"

            Case "PO"
                Movimenti_contiNr.DataGrid1.Columns.Item(11).HeaderText = "Moeda Crédito"
                Movimenti_contiNr.DataGrid1.Columns.Item(12).HeaderText = "Débito"
                Movimenti_contiNr.DataGrid1.Columns.Item(13).HeaderText = "Crédito €"
                Movimenti_contiNr.DataGrid1.Columns.Item(16).HeaderText = "Projeto Competência"
                Movimenti_contiNr.DataGrid1.Columns.Item(18).HeaderText = "Sede Reg."
                Movimenti_contiNr.DataGrid1.Columns.Item(19).HeaderText = "Filial Comp."
                Movimenti_contiNr.DataGrid1.Columns.Item(20).HeaderText = "Filial"
                Movimenti_contiNr.DataGrid1.Columns.Item(10).HeaderText = "Moeda de crédito"

            Case "FR"
                Movimenti_contiNr.DataGrid1.Columns.Item(11).HeaderText = "Ayant devise"
                Movimenti_contiNr.DataGrid1.Columns.Item(12).HeaderText = "Débit"
                Movimenti_contiNr.DataGrid1.Columns.Item(13).HeaderText = "Crédit €"
                Movimenti_contiNr.DataGrid1.Columns.Item(16).HeaderText = "Projet compétence"
                Movimenti_contiNr.DataGrid1.Columns.Item(18).HeaderText = "Siège Reg."
                Movimenti_contiNr.DataGrid1.Columns.Item(19).HeaderText = "Branche Comp."
                Movimenti_contiNr.DataGrid1.Columns.Item(20).HeaderText = "Branche"
                Movimenti_contiNr.DataGrid1.Columns.Item(10).HeaderText = "Monnaie de crédit"

            ' Default branch with the Italian labels. For example, columns 10 and 11 become "Dare
            ' in Valuta" and "Avere in Valuta", and columns 12 and 13 become "Dare in €" and
            ' "Avere in €".
            Case Else
                Movimenti_contiNr.DataGrid1.Columns.Item(11).HeaderText = "Avere in Valuta"
                Movimenti_contiNr.DataGrid1.Columns.Item(12).HeaderText = "Dare in €"
                Movimenti_contiNr.DataGrid1.Columns.Item(13).HeaderText = "Avere in €"
                Movimenti_contiNr.DataGrid1.Columns.Item(16).HeaderText = "Progetto competenza"
                Movimenti_contiNr.DataGrid1.Columns.Item(18).HeaderText = "Sede Reg."
                Movimenti_contiNr.DataGrid1.Columns.Item(19).HeaderText = "Sede Comp."
                Movimenti_contiNr.DataGrid1.Columns.Item(20).HeaderText = "Sede Amm."
                Movimenti_contiNr.DataGrid1.Columns.Item(10).HeaderText = "Dare in Valuta"
        End Select
    End Sub

    ''' <summary>
    ''' Same pattern for the grid on Movimenti_conto_1_14. Here the currency and euro debit/credit
    ''' columns sit at indexes 8 to 11 instead of 10 to 13, and the three office columns at 22 to
    ''' 24. Each branch writes eight headers.
    ''' </summary>
    Public Sub TraduciFormDataGrid_movimenti_conto_1()
        On Error Resume Next
        ' IsLd is given "movimenti_conto_1" while the grid written below belongs to
        ' Movimenti_conto_1_14, so the check and the updated object are linked only by this
        ' constant.
        Const Nomeform As String = "movimenti_conto_1"
        If IsLd(Nomeform) = False Then Exit Sub

        ' Branch choice works as in the first sub. For example, "FR" sets column 16 to "Branche
        ' débité" and column 24 to "Branche".
        Select Case Id_LinguaClient
            Case "EN"
                Movimenti_conto_1_14.DataGrid1.Columns.Item(11).HeaderText = "Credit in €"
                Movimenti_conto_1_14.DataGrid1.Columns.Item(16).HeaderText = "Field"
                Movimenti_conto_1_14.DataGrid1.Columns.Item(22).HeaderText = "BK.Branch"
                Movimenti_conto_1_14.DataGrid1.Columns.Item(23).HeaderText = "Branch"
                Movimenti_conto_1_14.DataGrid1.Columns.Item(24).HeaderText = "Field"
                Movimenti_conto_1_14.DataGrid1.Columns.Item(8).HeaderText = "Debit currency"
                Movimenti_conto_1_14.DataGrid1.Columns.Item(9).HeaderText = "Credit currency"
                Movimenti_conto_1_14.DataGrid1.Columns.Item(10).HeaderText = "Debit in"

            Case "ES"
                Movimenti_conto_1_14.DataGrid1.Columns.Item(11).HeaderText = "Crédito €"
                Movimenti_conto_1_14.DataGrid1.Columns.Item(16).HeaderText = "Oficina cargado"
                Movimenti_conto_1_14.DataGrid1.Columns.Item(22).HeaderText = "Reg Sede."
                Movimenti_conto_1_14.DataGrid1.Columns.Item(23).HeaderText = "Rama Principal"
                Movimenti_conto_1_14.DataGrid1.Columns.Item(24).HeaderText = "Rama"
                Movimenti_conto_1_14.DataGrid1.Columns.Item(8).HeaderText = "La moneda de crédito"
                Movimenti_conto_1_14.DataGrid1.Columns.Item(9).HeaderText = "Moneda Crédito"
                Movimenti_conto_1_14.DataGrid1.Columns.Item(10).HeaderText = "Débito"

            Case "PO"
                Movimenti_conto_1_14.DataGrid1.Columns.Item(11).HeaderText = "Crédito €"
                Movimenti_conto_1_14.DataGrid1.Columns.Item(16).HeaderText = "Filial debitado"
                Movimenti_conto_1_14.DataGrid1.Columns.Item(22).HeaderText = "Sede Reg."
                Movimenti_conto_1_14.DataGrid1.Columns.Item(23).HeaderText = "Filial Comp."
                Movimenti_conto_1_14.DataGrid1.Columns.Item(24).HeaderText = "Filial"
                Movimenti_conto_1_14.DataGrid1.Columns.Item(8).HeaderText = "Moeda de crédito"
                Movimenti_conto_1_14.DataGrid1.Columns.Item(9).HeaderText = "Moeda Crédito"
                Movimenti_conto_1_14.DataGrid1.Columns.Item(10).HeaderText = "Débito"

            Case "FR"
                Movimenti_conto_1_14.DataGrid1.Columns.Item(11).HeaderText = "Crédit €"
                Movimenti_conto_1_14.DataGrid1.Columns.Item(16).HeaderText = "Branche débité"
                Movimenti_conto_1_14.DataGrid1.Columns.Item(22).HeaderText = "Siège Reg."
                Movimenti_conto_1_14.DataGrid1.Columns.Item(23).HeaderText = "Branche Comp."
                Movimenti_conto_1_14.DataGrid1.Columns.Item(24).HeaderText = "Branche"
                Movimenti_conto_1_14.DataGrid1.Columns.Item(8).HeaderText = "Monnaie de crédit"
                Movimenti_conto_1_14.DataGrid1.Columns.Item(9).HeaderText = "Ayant devise"
                Movimenti_conto_1_14.DataGrid1.Columns.Item(10).HeaderText = "Débit"

            ' Unlike the ES, PO and FR branches, this branch and the EN branch give column 16 the
            ' same header text.
            Case Else
                Movimenti_conto_1_14.DataGrid1.Columns.Item(11).HeaderText = "Avere in €"
                Movimenti_conto_1_14.DataGrid1.Columns.Item(16).HeaderText = "Field"
                Movimenti_conto_1_14.DataGrid1.Columns.Item(22).HeaderText = "Sede Reg."
                Movimenti_conto_1_14.DataGrid1.Columns.Item(23).HeaderText = "Sede Comp."
                Movimenti_conto_1_14.DataGrid1.Columns.Item(24).HeaderText = "Sede Amm."
                Movimenti_conto_1_14.DataGrid1.Columns.Item(8).HeaderText = "Dare in Valuta"
                Movimenti_conto_1_14.DataGrid1.Columns.Item(9).HeaderText = "Avere in Valuta"
                Movimenti_conto_1_14.DataGrid1.Columns.Item(10).HeaderText = "Dare in €"
        End Select
    End Sub

    ''' <summary>
    ''' Handles Movimenti_conto_1B, whose indexes are each one lower than the matching columns on
    ''' Movimenti_conto_1_14. The currency and euro columns are at 7 to 10 (8 to 11 there), and the
    ''' column at 15 corresponds to 16 there. Only five headers per branch are set, and no office
    ''' columns are relabelled.
    ''' </summary>
    Public Sub TraduciFormDataGrid_movimenti_conto_1B()
        ' Errors are suppressed here as well, so if the grid has fewer than 16 columns the write
        ' to index 15 is skipped and the other four headers are still set.
        On Error Resume Next
        Const Nomeform As String = "movimenti_conto_1B"
        If IsLd(Nomeform) = False Then Exit Sub

        Select Case Id_LinguaClient

            Case "EN"
                Movimenti_conto_1B.DataGrid1.Columns.Item(10).HeaderText = "Credit in €"
                Movimenti_conto_1B.DataGrid1.Columns.Item(15).HeaderText = "Field"
                Movimenti_conto_1B.DataGrid1.Columns.Item(7).HeaderText = "Debit currency"
                Movimenti_conto_1B.DataGrid1.Columns.Item(8).HeaderText = "Credit currency"
                Movimenti_conto_1B.DataGrid1.Columns.Item(9).HeaderText = "Debit in"

            Case "ES"
                Movimenti_conto_1B.DataGrid1.Columns.Item(10).HeaderText = "Crédito €"
                Movimenti_conto_1B.DataGrid1.Columns.Item(15).HeaderText = "Oficina cargado"
                Movimenti_conto_1B.DataGrid1.Columns.Item(7).HeaderText = "La moneda de crédito"
                Movimenti_conto_1B.DataGrid1.Columns.Item(8).HeaderText = "Moneda Crédito"
                Movimenti_conto_1B.DataGrid1.Columns.Item(9).HeaderText = "Débito"

            Case "PO"
                Movimenti_conto_1B.DataGrid1.Columns.Item(10).HeaderText = "Crédito €"
                Movimenti_conto_1B.DataGrid1.Columns.Item(15).HeaderText = "Filial debitado"
                Movimenti_conto_1B.DataGrid1.Columns.Item(7).HeaderText = "Moeda de crédito"
                Movimenti_conto_1B.DataGrid1.Columns.Item(8).HeaderText = "Moeda Crédito"
                Movimenti_conto_1B.DataGrid1.Columns.Item(9).HeaderText = "Débito"

            Case "FR"
                Movimenti_conto_1B.DataGrid1.Columns.Item(10).HeaderText = "Crédit €"
                Movimenti_conto_1B.DataGrid1.Columns.Item(15).HeaderText = "Branche débité"
                Movimenti_conto_1B.DataGrid1.Columns.Item(7).HeaderText = "Monnaie de crédit"
                Movimenti_conto_1B.DataGrid1.Columns.Item(8).HeaderText = "Ayant devise"
                Movimenti_conto_1B.DataGrid1.Columns.Item(9).HeaderText = "Débit"

            ' Any language code other than the four above gives the Italian labels, so column 7
            ' becomes "Dare in Valuta" and column 9 "Dare in €".
            Case Else
                Movimenti_conto_1B.DataGrid1.Columns.Item(10).HeaderText = "Avere in €"
                Movimenti_conto_1B.DataGrid1.Columns.Item(15).HeaderText = "Field"
                Movimenti_conto_1B.DataGrid1.Columns.Item(7).HeaderText = "Dare in Valuta"
                Movimenti_conto_1B.DataGrid1.Columns.Item(8).HeaderText = "Avere in Valuta"
                Movimenti_conto_1B.DataGrid1.Columns.Item(9).HeaderText = "Dare in €"
        End Select
    End Sub

    ''' <summary>
    ''' Handles Movimenti_contoExtra, with the currency and euro columns at 9 to 12. Two pairs of
    ''' columns, 15 with 18 and 17 with 20, receive identical headers in every branch. Editing one
    ''' member of a pair without the other makes the two columns read differently.
    ''' </summary>
    Public Sub TraduciFormDataGrid_movimenti_contoExtra()
        On Error Resume Next
        Const Nomeform As String = "movimenti_contoExtra"
        ' As in the other subs, a False from IsLd leaves every header on this form unchanged.
        If IsLd(Nomeform) = False Then Exit Sub

        Select Case Id_LinguaClient

            Case "EN"
                ' In the EN, ES, PO and FR branches, columns 15 and 18 all get the same English
                ' text "Project Origin". Only Case Else writes a different value, "Progetto
                ' Origine".
                Movimenti_contoExtra.DataGrid1.Columns.Item(15).HeaderText = "Project Origin"
                Movimenti_contoExtra.DataGrid1.Columns.Item(18).HeaderText = "Project Origin"
                ' Columns 17 and 20 take the per-language text that the other subs give their
                ' first office column, e.g. "Sede Reg." in the PO and default branches.
                Movimenti_contoExtra.DataGrid1.Columns.Item(17).HeaderText = "BK.Branch"
                Movimenti_contoExtra.DataGrid1.Columns.Item(20).HeaderText = "BK.Branch"
                Movimenti_contoExtra.DataGrid1.Columns.Item(9).HeaderText = "Debit currency"
                Movimenti_contoExtra.DataGrid1.Columns.Item(10).HeaderText = "Credit currency"
                Movimenti_contoExtra.DataGrid1.Columns.Item(11).HeaderText = "Debit in"
                Movimenti_contoExtra.DataGrid1.Columns.Item(12).HeaderText = "Credit in €"

            Case "ES"
                Movimenti_contoExtra.DataGrid1.Columns.Item(15).HeaderText = "Project Origin"
                Movimenti_contoExtra.DataGrid1.Columns.Item(18).HeaderText = "Project Origin"
                Movimenti_contoExtra.DataGrid1.Columns.Item(17).HeaderText = "Reg Sede."
                Movimenti_contoExtra.DataGrid1.Columns.Item(20).HeaderText = "Reg Sede."
                Movimenti_contoExtra.DataGrid1.Columns.Item(9).HeaderText = "La moneda de crédito"
                Movimenti_contoExtra.DataGrid1.Columns.Item(10).HeaderText = "Moneda Crédito"
                Movimenti_contoExtra.DataGrid1.Columns.Item(11).HeaderText = "Débito"
                Movimenti_contoExtra.DataGrid1.Columns.Item(12).HeaderText = "Crédito €"

            Case "PO"
                Movimenti_contoExtra.DataGrid1.Columns.Item(15).HeaderText = "Project Origin"
                Movimenti_contoExtra.DataGrid1.Columns.Item(18).HeaderText = "Project Origin"
                Movimenti_contoExtra.DataGrid1.Columns.Item(17).HeaderText = "Sede Reg."
                Movimenti_contoExtra.DataGrid1.Columns.Item(20).HeaderText = "Sede Reg."
                Movimenti_contoExtra.DataGrid1.Columns.Item(9).HeaderText = "Moeda de crédito"
                Movimenti_contoExtra.DataGrid1.Columns.Item(10).HeaderText = "Moeda Crédito"
                Movimenti_contoExtra.DataGrid1.Columns.Item(11).HeaderText = "Débito"
                Movimenti_contoExtra.DataGrid1.Columns.Item(12).HeaderText = "Crédito €"

            Case "FR"
                Movimenti_contoExtra.DataGrid1.Columns.Item(15).HeaderText = "Project Origin"
                Movimenti_contoExtra.DataGrid1.Columns.Item(18).HeaderText = "Project Origin"
                Movimenti_contoExtra.DataGrid1.Columns.Item(17).HeaderText = "Siège Reg."
                Movimenti_contoExtra.DataGrid1.Columns.Item(20).HeaderText = "Siège Reg."
                Movimenti_contoExtra.DataGrid1.Columns.Item(9).HeaderText = "Monnaie de crédit"
                Movimenti_contoExtra.DataGrid1.Columns.Item(10).HeaderText = "Ayant devise"
                Movimenti_contoExtra.DataGrid1.Columns.Item(11).HeaderText = "Débit"
                Movimenti_contoExtra.DataGrid1.Columns.Item(12).HeaderText = "Crédit €"

            ' Default Italian labels. With Id_LinguaClient set to "IT" this branch runs, giving
            ' column 9 "Dare in Valuta" and column 12 "Avere in €".
            Case Else
                Movimenti_contoExtra.DataGrid1.Columns.Item(15).HeaderText = "Progetto Origine"
                Movimenti_contoExtra.DataGrid1.Columns.Item(18).HeaderText = "Progetto Origine"
                Movimenti_contoExtra.DataGrid1.Columns.Item(17).HeaderText = "Sede Reg."
                Movimenti_contoExtra.DataGrid1.Columns.Item(20).HeaderText = "Sede Reg."
                Movimenti_contoExtra.DataGrid1.Columns.Item(9).HeaderText = "Dare in Valuta"
                Movimenti_contoExtra.DataGrid1.Columns.Item(10).HeaderText = "Avere in Valuta"
                Movimenti_contoExtra.DataGrid1.Columns.Item(11).HeaderText = "Dare in €"
                Movimenti_contoExtra.DataGrid1.Columns.Item(12).HeaderText = "Avere in €"
        End Select
    End Sub

End Module
