' Relabels the column headers of DataGrid1 on six forms to match the client language held in
' Id_LinguaClient. Each Sub follows the same path. It turns on On Error Resume Next and passes the
' form's name string to IsLd, leaving at once when that returns False. It then picks a branch for
' "EN", "ES", "PO" or "FR" and writes fixed header strings into chosen column indexes, with Case
' Else supplying the labels for every other code. The Subs share no state beyond Id_LinguaClient
' and the default form instances they reach by name, so they can be called in any order relative
' to each other; because headers are set by position, each call must come after the grid's columns
' exist, or the writes are silently skipped.
Partial Module TraduciPFormsCondDG_14

    ''' <summary>
    ''' Sets seven headers on this grid; columns 0, 1 and 4 are never written here, so in every
    ''' language they keep whatever header they had before the call.
    ''' </summary>
    Sub TraduciFormDataGrid_ScadenziariRegistrazionePagamenti()
        ' With errors resumed, a failing assignment, such as an index past the last column, is
        ' passed over and the next line still runs, so one missing column costs only its own
        ' label; the same holds in each Sub below.
        On Error Resume Next

        Dim nomeform = "ScadenziariRegistrazionePagamenti"
        ' When IsLd yields False for this name string, nothing is touched and all headers stay
        ' exactly as they were.
        If IsLd(nomeform) = False Then Exit Sub

        ' Only the exact codes in the Case lines choose a translation; for example Id_LinguaClient
        ' = "EN" writes "Issue" to column 2 and "Project competence" to column 9, while a code
        ' such as "DE" lands in Case Else.
        Select Case Id_LinguaClient

            Case "EN"
                ScadenziariRegistrazionePagamenti.DataGrid1.Columns(2).HeaderText = "Issue"
                ScadenziariRegistrazionePagamenti.DataGrid1.Columns(3).HeaderText = "Inv. Nr."
                ScadenziariRegistrazionePagamenti.DataGrid1.Columns(5).HeaderText = "Dead Date"
                ScadenziariRegistrazionePagamenti.DataGrid1.Columns(6).HeaderText = "Rate"
                ScadenziariRegistrazionePagamenti.DataGrid1.Columns(7).HeaderText = "Last Paym."
                ScadenziariRegistrazionePagamenti.DataGrid1.Columns(8).HeaderText = "Advance"
                ScadenziariRegistrazionePagamenti.DataGrid1.Columns(9).HeaderText = "Project competence"
            Case "ES"
                ScadenziariRegistrazionePagamenti.DataGrid1.Columns(2).HeaderText = "Emitir"
                ScadenziariRegistrazionePagamenti.DataGrid1.Columns(3).HeaderText = "N Factura"
                ScadenziariRegistrazionePagamenti.DataGrid1.Columns(5).HeaderText = "EXP."
                ScadenziariRegistrazionePagamenti.DataGrid1.Columns(6).HeaderText = "Tarifa"
                ScadenziariRegistrazionePagamenti.DataGrid1.Columns(7).HeaderText = "Última página."
                ScadenziariRegistrazionePagamenti.DataGrid1.Columns(8).HeaderText = "Avances"
                ScadenziariRegistrazionePagamenti.DataGrid1.Columns(9).HeaderText = "Proyectos Competencia"
            Case "PO"
                ScadenziariRegistrazionePagamenti.DataGrid1.Columns(2).HeaderText = "Edição"
                ScadenziariRegistrazionePagamenti.DataGrid1.Columns(3).HeaderText = "N Invoice"
                ScadenziariRegistrazionePagamenti.DataGrid1.Columns(5).HeaderText = "EXP."
                ScadenziariRegistrazionePagamenti.DataGrid1.Columns(6).HeaderText = "Taxa"
                ScadenziariRegistrazionePagamenti.DataGrid1.Columns(7).HeaderText = "Última Página."
                ScadenziariRegistrazionePagamenti.DataGrid1.Columns(8).HeaderText = "Adiantamentos"
                ScadenziariRegistrazionePagamenti.DataGrid1.Columns(9).HeaderText = "Projeto Competência"
            Case "FR"
                ScadenziariRegistrazionePagamenti.DataGrid1.Columns(2).HeaderText = "Question"
                ScadenziariRegistrazionePagamenti.DataGrid1.Columns(3).HeaderText = "N facture"
                ScadenziariRegistrazionePagamenti.DataGrid1.Columns(5).HeaderText = "EXP."
                ScadenziariRegistrazionePagamenti.DataGrid1.Columns(6).HeaderText = "Taux"
                ScadenziariRegistrazionePagamenti.DataGrid1.Columns(7).HeaderText = "Dernière page."
                ScadenziariRegistrazionePagamenti.DataGrid1.Columns(8).HeaderText = "Avances"
                ScadenziariRegistrazionePagamenti.DataGrid1.Columns(9).HeaderText = "Projet compétence"
            ' Case Else is the fallback for every code not listed above, including an unset
            ' language, so these labels are what any unrecognised value shows.
            Case Else
                ScadenziariRegistrazionePagamenti.DataGrid1.Columns(2).HeaderText = "Emissione"
                ScadenziariRegistrazionePagamenti.DataGrid1.Columns(3).HeaderText = "N.fattura"
                ScadenziariRegistrazionePagamenti.DataGrid1.Columns(5).HeaderText = "Scad."
                ScadenziariRegistrazionePagamenti.DataGrid1.Columns(6).HeaderText = "Tasso"
                ScadenziariRegistrazionePagamenti.DataGrid1.Columns(7).HeaderText = "Ultimo Pag."
                ScadenziariRegistrazionePagamenti.DataGrid1.Columns(8).HeaderText = "Acconti"
                ScadenziariRegistrazionePagamenti.DataGrid1.Columns(9).HeaderText = "Progetto competenza"
        End Select


    End Sub

    ''' <summary>
    ''' Relabels the accounts grid by writing columns 1 through 8; column 0 is never touched. In
    ''' each branch columns 5 and 6 carry the debit and credit labels and columns 7 and 8 the
    ''' matching pair marked with €.
    ''' </summary>
    Sub TraduciFormDataGrid_Sm_Conti()
        On Error Resume Next

        Dim nomeform = "Sm_Conti"
        If IsLd(nomeform) = False Then Exit Sub

        ' Same dispatch as above; for "FR", column 5 becomes "Donner" and column 6 "Avoir", while
        ' columns 7 and 8 receive the same two strings as the "PO" branch.
        Select Case Id_LinguaClient

            Case "EN"
                Sm_Conti.DataGrid1.Columns(1).HeaderText = "Account"
                Sm_Conti.DataGrid1.Columns(2).HeaderText = "Budget Ltem"
                Sm_Conti.DataGrid1.Columns(3).HeaderText = "Description"
                Sm_Conti.DataGrid1.Columns(4).HeaderText = "Ref_Nr"
                Sm_Conti.DataGrid1.Columns(5).HeaderText = "Debit"

                Sm_Conti.DataGrid1.Columns(6).HeaderText = "Credit"
                Sm_Conti.DataGrid1.Columns(7).HeaderText = "€ DEBIT"
                Sm_Conti.DataGrid1.Columns(8).HeaderText = "€ CREDIT"
            Case "ES"
                Sm_Conti.DataGrid1.Columns(1).HeaderText = "Cuenta"
                Sm_Conti.DataGrid1.Columns(2).HeaderText = "Rubro"
                Sm_Conti.DataGrid1.Columns(3).HeaderText = "Descripción"
                Sm_Conti.DataGrid1.Columns(4).HeaderText = "Ref_Nr"
                Sm_Conti.DataGrid1.Columns(5).HeaderText = "Débito"

                Sm_Conti.DataGrid1.Columns(6).HeaderText = "Haber"
                Sm_Conti.DataGrid1.Columns(7).HeaderText = "€ DEBE"
                Sm_Conti.DataGrid1.Columns(8).HeaderText = "€ HABER"
            Case "PO"
                Sm_Conti.DataGrid1.Columns(1).HeaderText = "Conta"
                Sm_Conti.DataGrid1.Columns(2).HeaderText = "Rubrica orçamental"
                Sm_Conti.DataGrid1.Columns(3).HeaderText = "Descrição"
                Sm_Conti.DataGrid1.Columns(4).HeaderText = "Ref_Nr"
                Sm_Conti.DataGrid1.Columns(5).HeaderText = "Dar"

                Sm_Conti.DataGrid1.Columns(6).HeaderText = "Have"
                Sm_Conti.DataGrid1.Columns(7).HeaderText = "€ DARE"
                Sm_Conti.DataGrid1.Columns(8).HeaderText = "HAVE €"
            Case "FR"
                Sm_Conti.DataGrid1.Columns(1).HeaderText = "Compte"
                Sm_Conti.DataGrid1.Columns(2).HeaderText = "Poste budgétaire"
                Sm_Conti.DataGrid1.Columns(3).HeaderText = "Description"
                Sm_Conti.DataGrid1.Columns(4).HeaderText = "Ref_Nr"
                Sm_Conti.DataGrid1.Columns(5).HeaderText = "Donner"

                Sm_Conti.DataGrid1.Columns(6).HeaderText = "Avoir"
                Sm_Conti.DataGrid1.Columns(7).HeaderText = "€ DARE"
                Sm_Conti.DataGrid1.Columns(8).HeaderText = "HAVE €"
            Case Else
                Sm_Conti.DataGrid1.Columns(1).HeaderText = "Conto"
                Sm_Conti.DataGrid1.Columns(2).HeaderText = "Budget Line"
                Sm_Conti.DataGrid1.Columns(3).HeaderText = "Descrizione"
                Sm_Conti.DataGrid1.Columns(4).HeaderText = "Ref_Nr"
                Sm_Conti.DataGrid1.Columns(5).HeaderText = "Dare"

                Sm_Conti.DataGrid1.Columns(6).HeaderText = "Avere"
                Sm_Conti.DataGrid1.Columns(7).HeaderText = "€ DARE"
                Sm_Conti.DataGrid1.Columns(8).HeaderText = "€ AVERE"
        End Select
    End Sub


    ''' <summary>
    ''' Unlike the other grids, this one is written from column 0, so all eight columns 0 to 7 get a
    ''' header in each branch and no column keeps a prior label.
    ''' </summary>
    Sub TraduciFormDataGrid_StampaCovers()
        On Error Resume Next

        Dim nomeform = "StampaCovers"
        If IsLd(nomeform) = False Then Exit Sub

        ' Column 0 reads "Rec. Nr." for all four listed codes and only Case Else gives it a
        ' different text, so a change to that label must be repeated in each branch separately.
        Select Case Id_LinguaClient

            Case "EN"
                StampaCovers.DataGrid1.Columns(0).HeaderText = "Rec. Nr."
                StampaCovers.DataGrid1.Columns(1).HeaderText = "Rec. Date"
                StampaCovers.DataGrid1.Columns(2).HeaderText = "Rep. Date"
                StampaCovers.DataGrid1.Columns(3).HeaderText = "Description"
                StampaCovers.DataGrid1.Columns(4).HeaderText = "Branch"
                StampaCovers.DataGrid1.Columns(5).HeaderText = "Rec.Nr."
                StampaCovers.DataGrid1.Columns(6).HeaderText = "Kind"
                StampaCovers.DataGrid1.Columns(7).HeaderText = "Vat.S."

            Case "ES"
                StampaCovers.DataGrid1.Columns(0).HeaderText = "Rec. Nr."
                StampaCovers.DataGrid1.Columns(1).HeaderText = "Fecha Rec."
                StampaCovers.DataGrid1.Columns(2).HeaderText = "Rep.Date"
                StampaCovers.DataGrid1.Columns(3).HeaderText = "Descripción movimiento"
                StampaCovers.DataGrid1.Columns(4).HeaderText = "Rama"
                StampaCovers.DataGrid1.Columns(5).HeaderText = "N reg."
                StampaCovers.DataGrid1.Columns(6).HeaderText = "Tipo"
                StampaCovers.DataGrid1.Columns(7).HeaderText = "S.  Iva"
            Case "PO"
                StampaCovers.DataGrid1.Columns(0).HeaderText = "Rec. Nr."
                StampaCovers.DataGrid1.Columns(1).HeaderText = "Data Rec."
                StampaCovers.DataGrid1.Columns(2).HeaderText = "Rep.Date"
                StampaCovers.DataGrid1.Columns(3).HeaderText = "Descrição movimento"
                StampaCovers.DataGrid1.Columns(4).HeaderText = "Filial"
                StampaCovers.DataGrid1.Columns(5).HeaderText = "N reg."
                StampaCovers.DataGrid1.Columns(6).HeaderText = "Tipo"
                StampaCovers.DataGrid1.Columns(7).HeaderText = "S.  Iva"
            Case "FR"
                StampaCovers.DataGrid1.Columns(0).HeaderText = "Rec. Nr."
                StampaCovers.DataGrid1.Columns(1).HeaderText = "Date de Rec."
                StampaCovers.DataGrid1.Columns(2).HeaderText = "Rep.Date"
                StampaCovers.DataGrid1.Columns(3).HeaderText = "Description de mouvement"
                StampaCovers.DataGrid1.Columns(4).HeaderText = "Branche"
                StampaCovers.DataGrid1.Columns(5).HeaderText = "N reg."
                StampaCovers.DataGrid1.Columns(6).HeaderText = "Types"
                StampaCovers.DataGrid1.Columns(7).HeaderText = "S.  Iva"
            Case Else
                StampaCovers.DataGrid1.Columns(0).HeaderText = "Nr.Reg."
                StampaCovers.DataGrid1.Columns(1).HeaderText = "Data Reg."
                StampaCovers.DataGrid1.Columns(2).HeaderText = "Data Rep."
                StampaCovers.DataGrid1.Columns(3).HeaderText = "Descrizione movimento"
                StampaCovers.DataGrid1.Columns(4).HeaderText = "Sede"
                StampaCovers.DataGrid1.Columns(5).HeaderText = "Nr.Booking"
                StampaCovers.DataGrid1.Columns(6).HeaderText = "Tipo"
                StampaCovers.DataGrid1.Columns(7).HeaderText = "S.Iva"
        End Select
    End Sub

    ''' <summary>
    ''' Sets columns 1, 3, 4 and 5 of the Stati grid, leaving columns 0 and 2 as they were. The
    ''' string handed to IsLd is written in lowercase, unlike the form name used for the grid, and
    ''' must keep the spelling IsLd accepts.
    ''' </summary>
    Sub TraduciFormDataGrid_stati()
        On Error Resume Next

        Dim nomeform = "stati"
        If IsLd(nomeform) = False Then Exit Sub

        ' "ES" and "FR" give column 1 the same text, so those two branches differ only from column
        ' 3 onward.
        Select Case Id_LinguaClient

            Case "EN"
                Stati.DataGrid1.Columns(1).HeaderText = "Country"
                Stati.DataGrid1.Columns(3).HeaderText = "Country institution"
                Stati.DataGrid1.Columns(4).HeaderText = "Country suppression"
                Stati.DataGrid1.Columns(5).HeaderText = "Iso Curr"
            Case "ES"
                Stati.DataGrid1.Columns(1).HeaderText = "Pays"
                Stati.DataGrid1.Columns(3).HeaderText = "Institución del Estado"
                Stati.DataGrid1.Columns(4).HeaderText = "Supresión de Estado"
                Stati.DataGrid1.Columns(5).HeaderText = "Iso Curr"
            Case "PO"
                Stati.DataGrid1.Columns(1).HeaderText = "Paìs"
                Stati.DataGrid1.Columns(3).HeaderText = "Instituição do Estado"
                Stati.DataGrid1.Columns(4).HeaderText = "Supressão Estado"
                Stati.DataGrid1.Columns(5).HeaderText = "Iso Moeda"
            Case "FR"
                Stati.DataGrid1.Columns(1).HeaderText = "Pays"
                Stati.DataGrid1.Columns(3).HeaderText = "Institution de l'Etat"
                Stati.DataGrid1.Columns(4).HeaderText = "Suppression de l'État"
                Stati.DataGrid1.Columns(5).HeaderText = "Taux Iso"
            Case Else
                Stati.DataGrid1.Columns(1).HeaderText = "Stato"
                Stati.DataGrid1.Columns(3).HeaderText = "Istituzione Stato"
                Stati.DataGrid1.Columns(4).HeaderText = "Soppressione Stato"
                Stati.DataGrid1.Columns(5).HeaderText = "Iso Valuta"
        End Select
    End Sub

    ''' <summary>
    ''' Only columns 3 and 4 get a header, one for the balance in its own currency and one in €, as
    ''' the Case Else labels show; columns 0 to 2 keep their existing headers.
    ''' </summary>
    Sub TraduciFormDataGrid_VisualizzaSaldiExtra()
        On Error Resume Next

        Dim nomeform = "VisualizzaSaldiExtra"
        If IsLd(nomeform) = False Then Exit Sub

        ' "EN" and "FR" write identical strings here, so for this grid those two languages show
        ' the same headers.
        Select Case Id_LinguaClient

            Case "EN"
                VisualizzaSaldiExtra.DataGrid1.Columns(3).HeaderText = "Balance"
                VisualizzaSaldiExtra.DataGrid1.Columns(4).HeaderText = "Balance €"
            Case "ES"
                VisualizzaSaldiExtra.DataGrid1.Columns(3).HeaderText = "Equilibrio"
                VisualizzaSaldiExtra.DataGrid1.Columns(4).HeaderText = "Equilibrio €"
            Case "PO"
                VisualizzaSaldiExtra.DataGrid1.Columns(3).HeaderText = "Equilíbrio"
                VisualizzaSaldiExtra.DataGrid1.Columns(4).HeaderText = "Equilíbrio e"
            Case "FR"
                VisualizzaSaldiExtra.DataGrid1.Columns(3).HeaderText = "Balance"
                VisualizzaSaldiExtra.DataGrid1.Columns(4).HeaderText = "Balance €"
            Case Else
                VisualizzaSaldiExtra.DataGrid1.Columns(3).HeaderText = "Saldo in Valuta"
                VisualizzaSaldiExtra.DataGrid1.Columns(4).HeaderText = "Saldo in €"
        End Select
    End Sub

    ''' <summary>
    ''' Applies to the VisualizzaSaldiOneriNR grid the same two-column relabelling as the previous
    ''' Sub, with identical strings in every branch; a wording change for one of these two balance
    ''' grids has to be copied to the other by hand if they are to stay alike.
    ''' </summary>
    Sub TraduciFormDataGrid_VisualizzaSaldiOneriNR()
        On Error Resume Next

        Dim nomeform = "VisualizzaSaldiOneriNR"
        If IsLd(nomeform) = False Then Exit Sub

        ' With Id_LinguaClient = "PO", column 3 reads "Equilíbrio" and column 4 gets the string
        ' written beside it; any code outside the four falls to Case Else and shows "Saldo in
        ' Valuta" and "Saldo in €".
        Select Case Id_LinguaClient

            Case "EN"
                VisualizzaSaldiOneriNR.DataGrid1.Columns(3).HeaderText = "Balance"
                VisualizzaSaldiOneriNR.DataGrid1.Columns(4).HeaderText = "Balance €"
            Case "ES"
                VisualizzaSaldiOneriNR.DataGrid1.Columns(3).HeaderText = "Equilibrio"
                VisualizzaSaldiOneriNR.DataGrid1.Columns(4).HeaderText = "Equilibrio €"
            Case "PO"
                VisualizzaSaldiOneriNR.DataGrid1.Columns(3).HeaderText = "Equilíbrio"
                VisualizzaSaldiOneriNR.DataGrid1.Columns(4).HeaderText = "Equilíbrio e"
            Case "FR"
                VisualizzaSaldiOneriNR.DataGrid1.Columns(3).HeaderText = "Balance"
                VisualizzaSaldiOneriNR.DataGrid1.Columns(4).HeaderText = "Balance €"
            Case Else
                VisualizzaSaldiOneriNR.DataGrid1.Columns(3).HeaderText = "Saldo in Valuta"
                VisualizzaSaldiOneriNR.DataGrid1.Columns(4).HeaderText = "Saldo in €"
        End Select
    End Sub
End Module
