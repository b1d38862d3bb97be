' Sets the column header captions of the data grids on five forms, with one public sub per form.
' Every sub takes the same path. It asks IsLd whether the named form is loaded and returns at once
' if not. It then branches on the shared Id_LinguaClient code and writes literal caption strings
' into fixed column indexes. The codes EN, ES, PO and FR each have their own label set, and any
' other value falls to Case Else and its default labels. No state is kept between calls, so the
' subs can run in any order and can run again after a form reloads or the code changes.
Partial Module TraduciPFormsCondDG_14
    Public Sub TraduciFormDataGrid_InsValute()

        ' With On Error Resume Next, a failing assignment below is skipped and execution carries
        ' on with the next caption. An index past the grid's last column is one such failure. A
        ' grid with fewer columns still gets every caption it has room for, and the caller never
        ' sees the error.
        On Error Resume Next
        ' The sub leaves before touching any grid when IsLd returns False for this form name, so
        ' header writes happen only for a form that IsLd reports as loaded.
        If IsLd("InsValute") = False Then
            Exit Sub
        End If

        ' Only the four literal codes get their own branch. Every other code, an empty one
        ' included, takes Case Else.
        Select Case Id_LinguaClient
            Case "EN"
                ' This sub labels only column 1 of each grid, and it does so in every branch.
                ' Column 0 keeps whatever header it already has.
                InsValute.DataGrid1.Columns(1).HeaderText = "Currency"
                InsValute.DataGrid2.Columns(1).HeaderText = "Country"
            Case "ES"
                InsValute.DataGrid1.Columns(1).HeaderText = "Moneda"
                InsValute.DataGrid2.Columns(1).HeaderText = "País"
            Case "PO"
                InsValute.DataGrid1.Columns(1).HeaderText = "Moeda"
                InsValute.DataGrid2.Columns(1).HeaderText = "Paìs"
            Case "FR"
                InsValute.DataGrid1.Columns(1).HeaderText = "Monnaie"
                InsValute.DataGrid2.Columns(1).HeaderText = "Pays"
            ' This is the default label set, used whenever Id_LinguaClient matches none of the
            ' four codes above.
            Case Else
                InsValute.DataGrid1.Columns(1).HeaderText = "Valuta"
                InsValute.DataGrid2.Columns(1).HeaderText = "Stato"
        End Select
    End Sub

    Public Sub TraduciFormDataGrid_m_ConciliaBadge()

        On Error Resume Next
        ' This guard works the same way as in the other subs: if IsLd returns False for the name,
        ' nothing below runs and no grid is touched.
        If IsLd("m_ConciliaBadge") = False Then
            Exit Sub
        End If

        ' This grid lists the account before the budget item. Columns 1 to 6 carry account, budget
        ' item, description, reference number, debit and credit.
        Select Case Id_LinguaClient
            Case "EN"
                ' For example, with Id_LinguaClient set to "FR" and the form loaded, column 5
                ' reads Donner and column 6 Avoir. With any unlisted code the Case Else branch
                ' runs instead, and they read Dare and Avere.
                M_ConciliaBadge.DataGrid1.Columns(1).HeaderText = "Account"
                M_ConciliaBadge.DataGrid1.Columns(2).HeaderText = "Budget Ltem"
                M_ConciliaBadge.DataGrid1.Columns(3).HeaderText = "Description"
                ' Column 4 gets the same Ref_Nr text in every branch. Only the other five captions
                ' change with the language.
                M_ConciliaBadge.DataGrid1.Columns(4).HeaderText = "Ref_Nr"
                M_ConciliaBadge.DataGrid1.Columns(5).HeaderText = "Debit"
                M_ConciliaBadge.DataGrid1.Columns(6).HeaderText = "Credit"
            Case "ES"
                M_ConciliaBadge.DataGrid1.Columns(1).HeaderText = "Cuenta"
                M_ConciliaBadge.DataGrid1.Columns(2).HeaderText = "Rubro"
                M_ConciliaBadge.DataGrid1.Columns(3).HeaderText = "Descripción"
                M_ConciliaBadge.DataGrid1.Columns(4).HeaderText = "Ref_Nr"
                M_ConciliaBadge.DataGrid1.Columns(5).HeaderText = "Débito"
                M_ConciliaBadge.DataGrid1.Columns(6).HeaderText = "Haber"
            Case "PO"
                M_ConciliaBadge.DataGrid1.Columns(1).HeaderText = "Conta"
                M_ConciliaBadge.DataGrid1.Columns(2).HeaderText = "Rubrica orçamental"
                M_ConciliaBadge.DataGrid1.Columns(3).HeaderText = "Descrição"
                M_ConciliaBadge.DataGrid1.Columns(4).HeaderText = "Ref_Nr"
                M_ConciliaBadge.DataGrid1.Columns(5).HeaderText = "Dar"
                M_ConciliaBadge.DataGrid1.Columns(6).HeaderText = "Have"
            Case "FR"
                M_ConciliaBadge.DataGrid1.Columns(1).HeaderText = "Compte"
                M_ConciliaBadge.DataGrid1.Columns(2).HeaderText = "Poste budgétaire"
                M_ConciliaBadge.DataGrid1.Columns(3).HeaderText = "Description"
                M_ConciliaBadge.DataGrid1.Columns(4).HeaderText = "Ref_Nr"
                M_ConciliaBadge.DataGrid1.Columns(5).HeaderText = "Donner"
                M_ConciliaBadge.DataGrid1.Columns(6).HeaderText = "Avoir"
            ' These are the default labels for codes other than EN, ES, PO and FR. They fill the
            ' same six columns in the same order as the branches above.
            Case Else
                M_ConciliaBadge.DataGrid1.Columns(1).HeaderText = "Conto"
                M_ConciliaBadge.DataGrid1.Columns(2).HeaderText = "Budget Line"
                M_ConciliaBadge.DataGrid1.Columns(3).HeaderText = "Descrizione"
                M_ConciliaBadge.DataGrid1.Columns(4).HeaderText = "Ref_Nr"
                M_ConciliaBadge.DataGrid1.Columns(5).HeaderText = "Dare"
                M_ConciliaBadge.DataGrid1.Columns(6).HeaderText = "Avere"
        End Select
    End Sub

    Public Sub TraduciFormDataGrid_M_MovimentiMae()

        On Error Resume Next
        ' The guard is the same as in the other subs: an unloaded form leaves the sub before any
        ' column index is read.
        If IsLd("M_MovimentiMae") = False Then
            Exit Sub
        End If

        ' Unlike ConciliaBadge, this grid puts the budget item first. Column 1 takes the budget
        ' label and column 2 the account label. Header indexes here must follow this form's own
        ' column layout, not the other grid's.
        Select Case Id_LinguaClient
            Case "EN"
                ' Column 2 is written before column 1. Each assignment is independent, so the
                ' order of these lines does not affect the result.
                M_MovimentiMae.DataGrid1.Columns(2).HeaderText = "Account"
                M_MovimentiMae.DataGrid1.Columns(1).HeaderText = "Budget Ltem"
                M_MovimentiMae.DataGrid1.Columns(3).HeaderText = "Description"
                M_MovimentiMae.DataGrid1.Columns(4).HeaderText = "Ref_Nr"
                M_MovimentiMae.DataGrid1.Columns(5).HeaderText = "Debit"
                M_MovimentiMae.DataGrid1.Columns(6).HeaderText = "Credit"
                ' Columns 7 and 8 add the two captions carrying the € sign, one for debit and one
                ' for credit. The grid is expected to have at least nine columns, counting the
                ' untouched column 0. With fewer, the extra assignments are skipped under On Error
                ' Resume Next.
                M_MovimentiMae.DataGrid1.Columns(7).HeaderText = "€ DEBIT"
                M_MovimentiMae.DataGrid1.Columns(8).HeaderText = "€ CREDIT"
            Case "ES"
                M_MovimentiMae.DataGrid1.Columns(2).HeaderText = "Cuenta"
                M_MovimentiMae.DataGrid1.Columns(1).HeaderText = "Rubro"
                M_MovimentiMae.DataGrid1.Columns(3).HeaderText = "Descripción"
                M_MovimentiMae.DataGrid1.Columns(4).HeaderText = "Ref_Nr"
                M_MovimentiMae.DataGrid1.Columns(5).HeaderText = "Débito"
                M_MovimentiMae.DataGrid1.Columns(6).HeaderText = "Haber"
                M_MovimentiMae.DataGrid1.Columns(7).HeaderText = "€ DEBE"
                M_MovimentiMae.DataGrid1.Columns(8).HeaderText = "€ HABER"
            Case "PO"
                M_MovimentiMae.DataGrid1.Columns(2).HeaderText = "Conta"
                M_MovimentiMae.DataGrid1.Columns(1).HeaderText = "Rubrica orçamental"
                M_MovimentiMae.DataGrid1.Columns(3).HeaderText = "Descrição"
                M_MovimentiMae.DataGrid1.Columns(4).HeaderText = "Ref_Nr"
                M_MovimentiMae.DataGrid1.Columns(5).HeaderText = "Dar"
                M_MovimentiMae.DataGrid1.Columns(6).HeaderText = "Have"
                ' In the PO and FR branches the € captions use the same DARE and HAVE wording,
                ' while columns 5 and 6 are translated. Changing a € caption for one language
                ' means editing each branch that uses it.
                M_MovimentiMae.DataGrid1.Columns(7).HeaderText = "€ DARE"
                M_MovimentiMae.DataGrid1.Columns(8).HeaderText = "HAVE €"
            Case "FR"
                M_MovimentiMae.DataGrid1.Columns(2).HeaderText = "Compte"
                M_MovimentiMae.DataGrid1.Columns(1).HeaderText = "Poste budgétaire"
                M_MovimentiMae.DataGrid1.Columns(3).HeaderText = "Description"
                M_MovimentiMae.DataGrid1.Columns(4).HeaderText = "Ref_Nr"
                M_MovimentiMae.DataGrid1.Columns(5).HeaderText = "Donner"
                M_MovimentiMae.DataGrid1.Columns(6).HeaderText = "Avoir"
                M_MovimentiMae.DataGrid1.Columns(7).HeaderText = "€ DARE"
                M_MovimentiMae.DataGrid1.Columns(8).HeaderText = "HAVE €"
            ' This default branch fills all eight columns, including both € captions, for any code
            ' not matched above.
            Case Else
                M_MovimentiMae.DataGrid1.Columns(2).HeaderText = "Conto"
                M_MovimentiMae.DataGrid1.Columns(1).HeaderText = "Budget Line"
                M_MovimentiMae.DataGrid1.Columns(3).HeaderText = "Descrizione"
                M_MovimentiMae.DataGrid1.Columns(4).HeaderText = "Ref_Nr"
                M_MovimentiMae.DataGrid1.Columns(5).HeaderText = "Dare"
                M_MovimentiMae.DataGrid1.Columns(6).HeaderText = "Avere"
                M_MovimentiMae.DataGrid1.Columns(7).HeaderText = "€ DARE"
                M_MovimentiMae.DataGrid1.Columns(8).HeaderText = "€ AVERE"
        End Select
    End Sub


    Public Sub TraduciFormDataGrid_M_Partitadoppia_errori()

        ' As in the other subs, any error from a missing grid or column is skipped, and the
        ' remaining captions are still attempted.
        On Error Resume Next
        If IsLd("M_Partitadoppia_errori") = False Then
            Exit Sub
        End If

        ' Only DataGrid2 on this form is relabelled. DataGrid1, if the form has one, is never
        ' touched by this sub.
        Select Case Id_LinguaClient
            Case "EN"
                ' This grid follows the ConciliaBadge order: account in column 1, budget item in
                ' column 2, then description, reference, debit and credit. Two € columns at 7 and
                ' 8 complete it.
                M_Partitadoppia_errori.DataGrid2.Columns(1).HeaderText = "Account"
                M_Partitadoppia_errori.DataGrid2.Columns(2).HeaderText = "Budget Ltem"
                M_Partitadoppia_errori.DataGrid2.Columns(3).HeaderText = "Description"
                M_Partitadoppia_errori.DataGrid2.Columns(4).HeaderText = "Ref_Nr"
                M_Partitadoppia_errori.DataGrid2.Columns(5).HeaderText = "Debit"
                M_Partitadoppia_errori.DataGrid2.Columns(6).HeaderText = "Credit"
                M_Partitadoppia_errori.DataGrid2.Columns(7).HeaderText = "€ DEBIT"
                M_Partitadoppia_errori.DataGrid2.Columns(8).HeaderText = "€ CREDIT"
            Case "ES"
                M_Partitadoppia_errori.DataGrid2.Columns(1).HeaderText = "Cuenta"
                M_Partitadoppia_errori.DataGrid2.Columns(2).HeaderText = "Rubro"
                M_Partitadoppia_errori.DataGrid2.Columns(3).HeaderText = "Descripción"
                M_Partitadoppia_errori.DataGrid2.Columns(4).HeaderText = "Ref_Nr"
                M_Partitadoppia_errori.DataGrid2.Columns(5).HeaderText = "Débito"
                M_Partitadoppia_errori.DataGrid2.Columns(6).HeaderText = "Haber"
                M_Partitadoppia_errori.DataGrid2.Columns(7).HeaderText = "€ DEBE"
                M_Partitadoppia_errori.DataGrid2.Columns(8).HeaderText = "€ HABER"
            Case "PO"
                M_Partitadoppia_errori.DataGrid2.Columns(1).HeaderText = "Conta"
                M_Partitadoppia_errori.DataGrid2.Columns(2).HeaderText = "Rubrica orçamental"
                M_Partitadoppia_errori.DataGrid2.Columns(3).HeaderText = "Descrição"
                M_Partitadoppia_errori.DataGrid2.Columns(4).HeaderText = "Ref_Nr"
                M_Partitadoppia_errori.DataGrid2.Columns(5).HeaderText = "Dar"
                M_Partitadoppia_errori.DataGrid2.Columns(6).HeaderText = "Have"
                M_Partitadoppia_errori.DataGrid2.Columns(7).HeaderText = "€ DARE"
                M_Partitadoppia_errori.DataGrid2.Columns(8).HeaderText = "HAVE €"
            Case "FR"
                M_Partitadoppia_errori.DataGrid2.Columns(1).HeaderText = "Compte"
                M_Partitadoppia_errori.DataGrid2.Columns(2).HeaderText = "Poste budgétaire"
                M_Partitadoppia_errori.DataGrid2.Columns(3).HeaderText = "Description"
                M_Partitadoppia_errori.DataGrid2.Columns(4).HeaderText = "Ref_Nr"
                M_Partitadoppia_errori.DataGrid2.Columns(5).HeaderText = "Donner"
                M_Partitadoppia_errori.DataGrid2.Columns(6).HeaderText = "Avoir"
                M_Partitadoppia_errori.DataGrid2.Columns(7).HeaderText = "€ DARE"
                M_Partitadoppia_errori.DataGrid2.Columns(8).HeaderText = "HAVE €"
            ' These default labels fill columns 1 to 8 in ascending order, in the same layout as
            ' the translated branches.
            Case Else
                M_Partitadoppia_errori.DataGrid2.Columns(1).HeaderText = "Conto"
                M_Partitadoppia_errori.DataGrid2.Columns(2).HeaderText = "Budget Line"
                M_Partitadoppia_errori.DataGrid2.Columns(3).HeaderText = "Descrizione"
                M_Partitadoppia_errori.DataGrid2.Columns(4).HeaderText = "Ref_Nr"
                M_Partitadoppia_errori.DataGrid2.Columns(5).HeaderText = "Dare"
                M_Partitadoppia_errori.DataGrid2.Columns(6).HeaderText = "Avere"
                M_Partitadoppia_errori.DataGrid2.Columns(7).HeaderText = "€ DARE"
                M_Partitadoppia_errori.DataGrid2.Columns(8).HeaderText = "€ AVERE"
        End Select
    End Sub

    Public Sub TraduciFormDataGrid_M_Partitadoppia_Extra()

        On Error Resume Next
        ' The form name given to IsLd must match the form whose grid is written below, or the
        ' guard checks one form and the captions land on another.
        If IsLd("M_Partitadoppia_Extra") = False Then
            Exit Sub
        End If

        ' This grid shares the M_MovimentiMae layout: budget item in column 1, account in column
        ' 2, and € debit and credit in columns 7 and 8.
        Select Case Id_LinguaClient
            Case "EN"
                ' The captions are the same strings used for M_MovimentiMae, repeated here rather
                ' than shared. A wording change has to be made in both subs to keep the two grids
                ' alike.
                M_Partitadoppia_Extra.DataGrid1.Columns(2).HeaderText = "Account"
                M_Partitadoppia_Extra.DataGrid1.Columns(1).HeaderText = "Budget Ltem"
                M_Partitadoppia_Extra.DataGrid1.Columns(3).HeaderText = "Description"
                M_Partitadoppia_Extra.DataGrid1.Columns(4).HeaderText = "Ref_Nr"
                M_Partitadoppia_Extra.DataGrid1.Columns(5).HeaderText = "Debit"
                M_Partitadoppia_Extra.DataGrid1.Columns(6).HeaderText = "Credit"
                M_Partitadoppia_Extra.DataGrid1.Columns(7).HeaderText = "€ DEBIT"
                M_Partitadoppia_Extra.DataGrid1.Columns(8).HeaderText = "€ CREDIT"
            Case "ES"
                M_Partitadoppia_Extra.DataGrid1.Columns(2).HeaderText = "Cuenta"
                M_Partitadoppia_Extra.DataGrid1.Columns(1).HeaderText = "Rubro"
                M_Partitadoppia_Extra.DataGrid1.Columns(3).HeaderText = "Descripción"
                M_Partitadoppia_Extra.DataGrid1.Columns(4).HeaderText = "Ref_Nr"
                M_Partitadoppia_Extra.DataGrid1.Columns(5).HeaderText = "Débito"
                M_Partitadoppia_Extra.DataGrid1.Columns(6).HeaderText = "Haber"
                M_Partitadoppia_Extra.DataGrid1.Columns(7).HeaderText = "€ DEBE"
                M_Partitadoppia_Extra.DataGrid1.Columns(8).HeaderText = "€ HABER"
            Case "PO"
                M_Partitadoppia_Extra.DataGrid1.Columns(2).HeaderText = "Conta"
                M_Partitadoppia_Extra.DataGrid1.Columns(1).HeaderText = "Rubrica orçamental"
                M_Partitadoppia_Extra.DataGrid1.Columns(3).HeaderText = "Descrição"
                M_Partitadoppia_Extra.DataGrid1.Columns(4).HeaderText = "Ref_Nr"
                M_Partitadoppia_Extra.DataGrid1.Columns(5).HeaderText = "Dar"
                M_Partitadoppia_Extra.DataGrid1.Columns(6).HeaderText = "Have"
                M_Partitadoppia_Extra.DataGrid1.Columns(7).HeaderText = "€ DARE"
                M_Partitadoppia_Extra.DataGrid1.Columns(8).HeaderText = "HAVE €"
            Case "FR"
                M_Partitadoppia_Extra.DataGrid1.Columns(2).HeaderText = "Compte"
                M_Partitadoppia_Extra.DataGrid1.Columns(1).HeaderText = "Poste budgétaire"
                M_Partitadoppia_Extra.DataGrid1.Columns(3).HeaderText = "Description"
                M_Partitadoppia_Extra.DataGrid1.Columns(4).HeaderText = "Ref_Nr"
                M_Partitadoppia_Extra.DataGrid1.Columns(5).HeaderText = "Donner"
                M_Partitadoppia_Extra.DataGrid1.Columns(6).HeaderText = "Avoir"
                M_Partitadoppia_Extra.DataGrid1.Columns(7).HeaderText = "€ DARE"
                M_Partitadoppia_Extra.DataGrid1.Columns(8).HeaderText = "HAVE €"
            ' For an unlisted code such as "DE", this branch runs. Column 1 reads Budget Line,
            ' column 2 Conto, and columns 7 and 8 read € DARE and € AVERE.
            Case Else
                M_Partitadoppia_Extra.DataGrid1.Columns(2).HeaderText = "Conto"
                M_Partitadoppia_Extra.DataGrid1.Columns(1).HeaderText = "Budget Line"
                M_Partitadoppia_Extra.DataGrid1.Columns(3).HeaderText = "Descrizione"
                M_Partitadoppia_Extra.DataGrid1.Columns(4).HeaderText = "Ref_Nr"
                M_Partitadoppia_Extra.DataGrid1.Columns(5).HeaderText = "Dare"
                M_Partitadoppia_Extra.DataGrid1.Columns(6).HeaderText = "Avere"
                M_Partitadoppia_Extra.DataGrid1.Columns(7).HeaderText = "€ DARE"
                M_Partitadoppia_Extra.DataGrid1.Columns(8).HeaderText = "€ AVERE"
        End Select
    End Sub

End Module
