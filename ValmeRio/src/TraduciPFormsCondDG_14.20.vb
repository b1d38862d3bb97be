' Relabels the column headers of three data grids to match the client language held in
' Id_LinguaClient: a correction grid, an insertion grid and a payments grid. Each public Sub
' stands alone. It resumes past errors and checks IsLd with its form's name, exiting if that check
' fails. It then picks a branch by language code and writes header text by column position. Codes
' EN, ES, PO and FR have their own branches, and every other value, including an empty one, takes
' the Italian default; running a Sub again simply rewrites the same text.
Partial Module TraduciPFormsCondDG_14
    ''' <summary>
    ''' Sets headers on PercipientiCorrezione_14.DataGrid1; columns 0, 1, 3, 8 and 10 through 13 are
    ''' never touched here and keep whatever header the grid already has.
    ''' </summary>
    Public Sub TraduciFormDataGrid_PercipientiCorrezione()

        ' Any error, such as an index past the grid's column count, is skipped and the next
        ' assignment still runs, so one bad index leaves only its own header unchanged; no error
        ' ever reaches the caller.
        On Error Resume Next

        Dim NomeForm As String = "PercipientiCorrezione"

        ' The name given to IsLd must be the one for this grid's form; when IsLd returns False the
        ' Sub exits before writing any header.
        If Not IsLd(NomeForm) Then Return

        ' Codes are matched as whole strings: "EN" picks the English branch, while any code not
        ' listed here, such as "DE" or an empty value, lands in Case Else.
        Select Case Id_LinguaClient
            Case "EN"
                ' Columns are addressed by index, not by name, so inserting or reordering grid
                ' columns shifts which header each text lands on; the order of these lines does
                ' not matter because each writes a different column.
                PercipientiCorrezione_14.DataGrid1.Columns(14).HeaderText = "Description"
                PercipientiCorrezione_14.DataGrid1.Columns(2).HeaderText = "Project"
                PercipientiCorrezione_14.DataGrid1.Columns(4).HeaderText = "Budget Ltem"
                PercipientiCorrezione_14.DataGrid1.Columns(5).HeaderText = "% Project"
                PercipientiCorrezione_14.DataGrid1.Columns(7).HeaderText = "Tax Rate"
                PercipientiCorrezione_14.DataGrid1.Columns(9).HeaderText = "Description"


            Case "ES"
                PercipientiCorrezione_14.DataGrid1.Columns(14).HeaderText = "Descripción Cuenta"
                PercipientiCorrezione_14.DataGrid1.Columns(2).HeaderText = "Proyecto"
                PercipientiCorrezione_14.DataGrid1.Columns(4).HeaderText = "Rubro"
                PercipientiCorrezione_14.DataGrid1.Columns(5).HeaderText = "Proyecto%"
                PercipientiCorrezione_14.DataGrid1.Columns(7).HeaderText = "Tasa Emp."
                PercipientiCorrezione_14.DataGrid1.Columns(9).HeaderText = "Descripción"
            Case "PO"
                PercipientiCorrezione_14.DataGrid1.Columns(14).HeaderText = "Descrição Conta"
                PercipientiCorrezione_14.DataGrid1.Columns(2).HeaderText = "Projeto"
                PercipientiCorrezione_14.DataGrid1.Columns(4).HeaderText = "Rubrica orçamental"
                PercipientiCorrezione_14.DataGrid1.Columns(5).HeaderText = "Projeto%"
                PercipientiCorrezione_14.DataGrid1.Columns(7).HeaderText = "Taxa Imp."
                PercipientiCorrezione_14.DataGrid1.Columns(9).HeaderText = "Descrição"

            Case "FR"
                PercipientiCorrezione_14.DataGrid1.Columns(14).HeaderText = "Description de compte"
                PercipientiCorrezione_14.DataGrid1.Columns(2).HeaderText = "Projet"
                PercipientiCorrezione_14.DataGrid1.Columns(4).HeaderText = "Poste budgétaire"
                PercipientiCorrezione_14.DataGrid1.Columns(5).HeaderText = "Projet%"
                PercipientiCorrezione_14.DataGrid1.Columns(7).HeaderText = "Taux tax"
                PercipientiCorrezione_14.DataGrid1.Columns(9).HeaderText = "Description"

            ' Italian default, also used for unknown codes; it is the only branch that writes
            ' column 6, so after switching from Italian to another language column 6 keeps the
            ' euro sign set here.
            Case Else
                PercipientiCorrezione_14.DataGrid1.Columns(14).HeaderText = "Descrizione Conto"
                PercipientiCorrezione_14.DataGrid1.Columns(2).HeaderText = "Progetto"
                PercipientiCorrezione_14.DataGrid1.Columns(4).HeaderText = "Budget Line"
                PercipientiCorrezione_14.DataGrid1.Columns(5).HeaderText = "% Progetto"
                PercipientiCorrezione_14.DataGrid1.Columns(6).HeaderText = "€"
                PercipientiCorrezione_14.DataGrid1.Columns(7).HeaderText = "Al.Irpef"
                PercipientiCorrezione_14.DataGrid1.Columns(9).HeaderText = "Descrizione"
        End Select

    End Sub
    ''' <summary>
    ''' Same steps and same index-to-text table as the correction Sub, applied to
    ''' PercipientiInserimento_14.DataGrid1 with its own form name, so a header change made in one
    ''' must be repeated in the other to keep both grids alike.
    ''' </summary>
    Public Sub TraduciFormDataGrid_PercipientiInserimento()

        On Error Resume Next

        Dim NomeForm As String = "PercipientiInserimento"

        ' Returns quietly when IsLd rejects this form name, leaving every header as it was.
        If Not IsLd(NomeForm) Then Return

        Select Case Id_LinguaClient
            Case "EN"
                PercipientiInserimento_14.DataGrid1.Columns(14).HeaderText = "Description"
                PercipientiInserimento_14.DataGrid1.Columns(2).HeaderText = "Project"
                PercipientiInserimento_14.DataGrid1.Columns(4).HeaderText = "Budget Ltem"
                PercipientiInserimento_14.DataGrid1.Columns(5).HeaderText = "% Project"
                PercipientiInserimento_14.DataGrid1.Columns(7).HeaderText = "Tax Rate"
                PercipientiInserimento_14.DataGrid1.Columns(9).HeaderText = "Description"


            Case "ES"
                PercipientiInserimento_14.DataGrid1.Columns(14).HeaderText = "Descripción Cuenta"
                PercipientiInserimento_14.DataGrid1.Columns(2).HeaderText = "Proyecto"
                PercipientiInserimento_14.DataGrid1.Columns(4).HeaderText = "Rubro"
                PercipientiInserimento_14.DataGrid1.Columns(5).HeaderText = "Proyecto%"
                PercipientiInserimento_14.DataGrid1.Columns(7).HeaderText = "Tasa Emp."
                PercipientiInserimento_14.DataGrid1.Columns(9).HeaderText = "Descripción"
            Case "PO"
                PercipientiInserimento_14.DataGrid1.Columns(14).HeaderText = "Descrição Conta"
                PercipientiInserimento_14.DataGrid1.Columns(2).HeaderText = "Projeto"
                PercipientiInserimento_14.DataGrid1.Columns(4).HeaderText = "Rubrica orçamental"
                PercipientiInserimento_14.DataGrid1.Columns(5).HeaderText = "Projeto%"
                PercipientiInserimento_14.DataGrid1.Columns(7).HeaderText = "Taxa Imp."
                PercipientiInserimento_14.DataGrid1.Columns(9).HeaderText = "Descrição"

            Case "FR"
                PercipientiInserimento_14.DataGrid1.Columns(14).HeaderText = "Description de compte"
                PercipientiInserimento_14.DataGrid1.Columns(2).HeaderText = "Projet"
                PercipientiInserimento_14.DataGrid1.Columns(4).HeaderText = "Poste budgétaire"
                PercipientiInserimento_14.DataGrid1.Columns(5).HeaderText = "Projet%"
                PercipientiInserimento_14.DataGrid1.Columns(7).HeaderText = "Taux tax"
                PercipientiInserimento_14.DataGrid1.Columns(9).HeaderText = "Description"

            Case Else
                PercipientiInserimento_14.DataGrid1.Columns(14).HeaderText = "Descrizione Conto"
                PercipientiInserimento_14.DataGrid1.Columns(2).HeaderText = "Progetto"
                PercipientiInserimento_14.DataGrid1.Columns(4).HeaderText = "Budget Line"
                PercipientiInserimento_14.DataGrid1.Columns(5).HeaderText = "% Progetto"
                ' As in the correction grid, only this default branch labels column 6, with the
                ' euro sign.
                PercipientiInserimento_14.DataGrid1.Columns(6).HeaderText = "€"
                PercipientiInserimento_14.DataGrid1.Columns(7).HeaderText = "Al.Irpef"
                PercipientiInserimento_14.DataGrid1.Columns(9).HeaderText = "Descrizione"
        End Select
    End Sub
    ''' <summary>
    ''' Relabels PercipientiPagamenti.DataGrid1, whose layout differs from the other two grids: nine
    ''' indexes between 2 and 13 are written in every branch, and columns 0, 1, 6, 7 and 12 are left
    ''' alone.
    ''' </summary>
    Public Sub TraduciFormDataGrid_PercipientiPagamenti()

        ' Errors are swallowed here as well; a missing column only skips its own line.
        On Error Resume Next

        Dim NomeForm As String = "PercipientiPagamenti"

        ' The name checked by IsLd matches the grid object written below, which, unlike the other
        ' two, carries no _14 suffix.
        If Not IsLd(NomeForm) Then Return

        Select Case Id_LinguaClient
            Case "EN"
                ' Every branch writes the same nine indexes, so switching language replaces all of
                ' this grid's translated headers with none left over from the previous language.
                PercipientiPagamenti.DataGrid1.Columns(10).HeaderText = "Net Amount"
                PercipientiPagamenti.DataGrid1.Columns(11).HeaderText = "Payment?"
                PercipientiPagamenti.DataGrid1.Columns(13).HeaderText = "Project"
                PercipientiPagamenti.DataGrid1.Columns(2).HeaderText = "Payment?"
                PercipientiPagamenti.DataGrid1.Columns(3).HeaderText = "Debit or Credit"
                PercipientiPagamenti.DataGrid1.Columns(4).HeaderText = "Date"
                PercipientiPagamenti.DataGrid1.Columns(5).HeaderText = "Inv. Date"
                PercipientiPagamenti.DataGrid1.Columns(8).HeaderText = "Gross amount"
                PercipientiPagamenti.DataGrid1.Columns(9).HeaderText = "Witholding"

            Case "ES"
                PercipientiPagamenti.DataGrid1.Columns(10).HeaderText = "Importe neto"
                PercipientiPagamenti.DataGrid1.Columns(11).HeaderText = "Pago?"
                PercipientiPagamenti.DataGrid1.Columns(13).HeaderText = "Proyecto"
                PercipientiPagamenti.DataGrid1.Columns(2).HeaderText = "Pago?"
                PercipientiPagamenti.DataGrid1.Columns(3).HeaderText = "Débito o Crédito"
                PercipientiPagamenti.DataGrid1.Columns(4).HeaderText = "Fecha"
                PercipientiPagamenti.DataGrid1.Columns(5).HeaderText = "Fecha Fact."
                PercipientiPagamenti.DataGrid1.Columns(8).HeaderText = "Importe bruto"
                PercipientiPagamenti.DataGrid1.Columns(9).HeaderText = "Retenciones"

            Case "PO"
                PercipientiPagamenti.DataGrid1.Columns(10).HeaderText = "Valor Pago"
                PercipientiPagamenti.DataGrid1.Columns(11).HeaderText = "Pagamento?"
                PercipientiPagamenti.DataGrid1.Columns(13).HeaderText = "Projeto"
                PercipientiPagamenti.DataGrid1.Columns(2).HeaderText = "Pagamento?"
                PercipientiPagamenti.DataGrid1.Columns(3).HeaderText = "Dívida ou Reversão"
                PercipientiPagamenti.DataGrid1.Columns(4).HeaderText = "Data"
                PercipientiPagamenti.DataGrid1.Columns(5).HeaderText = "Data Fatura"
                PercipientiPagamenti.DataGrid1.Columns(8).HeaderText = "Valor bruto"
                PercipientiPagamenti.DataGrid1.Columns(9).HeaderText = "Da retenção"

            Case "FR"
                PercipientiPagamenti.DataGrid1.Columns(10).HeaderText = "Montant net"
                PercipientiPagamenti.DataGrid1.Columns(11).HeaderText = "Paiement?"
                PercipientiPagamenti.DataGrid1.Columns(13).HeaderText = "Projet"
                PercipientiPagamenti.DataGrid1.Columns(2).HeaderText = "Paiement?"
                PercipientiPagamenti.DataGrid1.Columns(3).HeaderText = "Dette ou Reversal"
                PercipientiPagamenti.DataGrid1.Columns(4).HeaderText = "Date"
                PercipientiPagamenti.DataGrid1.Columns(5).HeaderText = "Date F."
                PercipientiPagamenti.DataGrid1.Columns(8).HeaderText = "Montant brut"
                PercipientiPagamenti.DataGrid1.Columns(9).HeaderText = "RETENUE"


            ' Italian headers used for any code other than EN, ES, PO or FR; since this branch
            ' serves unknown codes too, a newly supported language needs its own Case above,
            ' otherwise its users see these labels.
            Case Else
                PercipientiPagamenti.DataGrid1.Columns(10).HeaderText = "Importo Netto"
                PercipientiPagamenti.DataGrid1.Columns(11).HeaderText = "Pagamento ?"
                PercipientiPagamenti.DataGrid1.Columns(13).HeaderText = "Progetto"
                PercipientiPagamenti.DataGrid1.Columns(2).HeaderText = "Percipiente"
                PercipientiPagamenti.DataGrid1.Columns(3).HeaderText = "Debito o Storno"
                PercipientiPagamenti.DataGrid1.Columns(4).HeaderText = "Data"
                PercipientiPagamenti.DataGrid1.Columns(5).HeaderText = "Data Fattura"
                PercipientiPagamenti.DataGrid1.Columns(8).HeaderText = "Importo Lordo"
                PercipientiPagamenti.DataGrid1.Columns(9).HeaderText = "Rit. Fisc."

        End Select
    End Sub
End Module
