' Sets the column header captions of three data grids, on forms that must already be loaded, to
' the language named by the shared Id_LinguaClient code. Each sub first calls IsLd with the form's
' name as a string and exits at once when it returns False. Otherwise it assigns HeaderText by
' fixed column index: EN, ES, PO and FR get their own branch, and any other code falls to the
' Italian texts in Case Else. The subs do not depend on one another and keep no state of their
' own. Nothing here watches Id_LinguaClient, so a sub must be called again after that value
' changes for its grid to follow. Under On Error Resume Next a failing assignment is skipped, and
' the caller never sees an error.
Partial Module TraduciPFormsCondDG_14

    ''' <summary>
    ''' Relabels nine distinct columns of MovimentiSAL.DataGrid1 (7, 8, 9, 11, 12, 13, 18, 19 and
    ''' 20) in English, or in Italian for any code that is not EN, ES, PO or FR. The ES, PO and FR
    ''' branches contain no statements, so for those codes the existing captions stay as they are.
    ''' That means they keep whatever an earlier call or the form itself put there, rather than
    ''' being reset to Italian.
    ''' </summary>
    Public Sub TraduciFormDataGrid_MovimentiSAL()
        ' With Resume Next, each assignment fails or succeeds on its own. For example, a grid with
        ' 19 columns (indices 0 to 18) throws on Columns(19) and Columns(20); those lines are
        ' skipped and every other header is still set.
        On Error Resume Next

        ' The IsLd guard runs before MovimentiSAL is first referenced, so when it returns False no
        ' caption of this grid is changed.
        If Not IsLd("MovimentiSAL") Then Exit Sub
        ' The match is an exact string comparison under the project's Option Compare setting. With
        ' the default binary compare, a code of "en" is not "EN", so it lands in Case Else and
        ' gets the Italian captions.
        Select Case Id_LinguaClient
            Case "EN"
                ' Column 19 is assigned here and again below; the later assignment is the one that
                ' remains. In English both texts are "Branch", so the final caption is the same
                ' either way.
                MovimentiSAL.DataGrid1.Columns(19).HeaderText = "Branch"  'sede 
                MovimentiSAL.DataGrid1.Columns(8).HeaderText = "Debit currency"  'dare 
                MovimentiSAL.DataGrid1.Columns(9).HeaderText = "Credit currency"  'avere 
                MovimentiSAL.DataGrid1.Columns(11).HeaderText = "Report Debit"  'report dare 
                MovimentiSAL.DataGrid1.Columns(12).HeaderText = "Report Credit"  'report avere 
                MovimentiSAL.DataGrid1.Columns(13).HeaderText = "Rate"  'tasso 
                MovimentiSAL.DataGrid1.Columns(18).HeaderText = "BK.Branch"  'sede reg. 
                MovimentiSAL.DataGrid1.Columns(19).HeaderText = "Branch"  'sede comp. 
                MovimentiSAL.DataGrid1.Columns(20).HeaderText = "Field"  'sede amm. 
                MovimentiSAL.DataGrid1.Columns(7).HeaderText = "Curr"  'val. 

            ' These three cases end the Select without any assignment, which is different from
            ' Case Else. A grid first shown in English and then switched to ES keeps its English
            ' captions.
            Case "ES"
            Case "PO"
            Case "FR"
            ' Italian is the fallback for every code not matched above, so an unrecognised
            ' language still receives a complete set of captions for these columns.
            Case Else
                MovimentiSAL.DataGrid1.Columns(19).HeaderText = "Sede"
                MovimentiSAL.DataGrid1.Columns(8).HeaderText = "Dare in Valuta"
                MovimentiSAL.DataGrid1.Columns(9).HeaderText = "Avere in Valuta"
                MovimentiSAL.DataGrid1.Columns(11).HeaderText = "Report Dare"
                MovimentiSAL.DataGrid1.Columns(12).HeaderText = "Report Avere"
                MovimentiSAL.DataGrid1.Columns(13).HeaderText = "Tasso"
                MovimentiSAL.DataGrid1.Columns(18).HeaderText = "Sede Reg."
                ' Column 19 was set to "Sede" two lines earlier; this assignment replaces it, so
                ' the Italian grid ends up showing "Sede Comp." for that column.
                MovimentiSAL.DataGrid1.Columns(19).HeaderText = "Sede Comp."
                MovimentiSAL.DataGrid1.Columns(20).HeaderText = "Sede Amm."
                MovimentiSAL.DataGrid1.Columns(7).HeaderText = "Val."
        End Select
        Exit Sub

    End Sub
    ''' <summary>
    ''' Relabels ten columns of NoteDebitoProgetto.DataGrid2 (1, 2, 3, 5, 7, 8, 9, 10, 11 and 12),
    ''' with a full set of captions in every language branch. Columns 0, 4 and 6 are never touched
    ''' here.
    ''' </summary>
    Public Sub TraduciFormDataGrid_NoteDebitoProgetto()
        On Error Resume Next

        ' Only the name "NoteDebitoProgetto" is checked. If IsLd returns False, the sub leaves
        ' before the grid is referenced.
        If Not IsLd("NoteDebitoProgetto") Then Exit Sub
        Select Case Id_LinguaClient
            Case "EN"
                ' The assignments are not in index order (1, 10, 11, 12, 2, …). Each one sets a
                ' separate caption, so reordering them changes nothing, and a skipped line under
                ' Resume Next does not affect the rest.
                NoteDebitoProgetto.DataGrid2.Columns(1).HeaderText = "Project"
                ' ChrW(160) is the Unicode non-breaking space. The caption is "Taxable", an
                ' ordinary space, a non-breaking space, two ordinary spaces, another non-breaking
                ' space, then "Lump sum". The ES, PO and FR versions of this column use ordinary
                ' spaces only.
                NoteDebitoProgetto.DataGrid2.Columns(10).HeaderText = "Taxable " & ChrW(160) & "  " & ChrW(160) & "Lump sum"
                NoteDebitoProgetto.DataGrid2.Columns(11).HeaderText = "Amount"
                NoteDebitoProgetto.DataGrid2.Columns(12).HeaderText = "Description"
                NoteDebitoProgetto.DataGrid2.Columns(2).HeaderText = "DN Nr."
                NoteDebitoProgetto.DataGrid2.Columns(3).HeaderText = "Issue"
                NoteDebitoProgetto.DataGrid2.Columns(5).HeaderText = "Budget Ltem"
                NoteDebitoProgetto.DataGrid2.Columns(7).HeaderText = "Budget Line  C / account"
                NoteDebitoProgetto.DataGrid2.Columns(8).HeaderText = "Date Note"
                NoteDebitoProgetto.DataGrid2.Columns(9).HeaderText = "Lumpsum  package"
            Case "ES"
                NoteDebitoProgetto.DataGrid2.Columns(1).HeaderText = "Proyecto"
                NoteDebitoProgetto.DataGrid2.Columns(10).HeaderText = "Suma global   imponible"
                NoteDebitoProgetto.DataGrid2.Columns(11).HeaderText = "Importe"
                NoteDebitoProgetto.DataGrid2.Columns(12).HeaderText = "Descripción"
                NoteDebitoProgetto.DataGrid2.Columns(2).HeaderText = "N Nota"
                NoteDebitoProgetto.DataGrid2.Columns(3).HeaderText = "Edición"
                NoteDebitoProgetto.DataGrid2.Columns(5).HeaderText = "Rubro"
                NoteDebitoProgetto.DataGrid2.Columns(7).HeaderText = "Partida C /compte"
                NoteDebitoProgetto.DataGrid2.Columns(8).HeaderText = "Fecha Nota"
                NoteDebitoProgetto.DataGrid2.Columns(9).HeaderText = "Paquete   lumpsum"
            Case "PO"
                NoteDebitoProgetto.DataGrid2.Columns(1).HeaderText = "Projeto"
                NoteDebitoProgetto.DataGrid2.Columns(10).HeaderText = "Montante fixo   tributável"
                NoteDebitoProgetto.DataGrid2.Columns(11).HeaderText = "Valor"
                NoteDebitoProgetto.DataGrid2.Columns(12).HeaderText = "Descrição"
                NoteDebitoProgetto.DataGrid2.Columns(2).HeaderText = "N Nota"
                NoteDebitoProgetto.DataGrid2.Columns(3).HeaderText = "Questão"
                NoteDebitoProgetto.DataGrid2.Columns(5).HeaderText = "Rubrica orçamental"
                NoteDebitoProgetto.DataGrid2.Columns(7).HeaderText = "Rubrica   C /conto"
                NoteDebitoProgetto.DataGrid2.Columns(8).HeaderText = "Data Nota"
                NoteDebitoProgetto.DataGrid2.Columns(9).HeaderText = "Pacote   Lumpsum"
            Case "FR"
                NoteDebitoProgetto.DataGrid2.Columns(1).HeaderText = "Projet"
                NoteDebitoProgetto.DataGrid2.Columns(10).HeaderText = "Imposable   forfaitaire"
                NoteDebitoProgetto.DataGrid2.Columns(11).HeaderText = "Montant"
                NoteDebitoProgetto.DataGrid2.Columns(12).HeaderText = "Description"
                NoteDebitoProgetto.DataGrid2.Columns(2).HeaderText = "N Nota"
                NoteDebitoProgetto.DataGrid2.Columns(3).HeaderText = "Question"
                NoteDebitoProgetto.DataGrid2.Columns(5).HeaderText = "Poste budgétaire"
                NoteDebitoProgetto.DataGrid2.Columns(7).HeaderText = "Budget  C / cont"
                NoteDebitoProgetto.DataGrid2.Columns(8).HeaderText = "Date Note"
                NoteDebitoProgetto.DataGrid2.Columns(9).HeaderText = "Forfait   Lumpsum"
            ' Italian fallback for any code not listed. Columns 10 and 9 repeat the pattern from
            ' the English column 10: space, non-breaking space, two spaces, non-breaking space.
            ' Column 7 has a single non-breaking space before two ordinary spaces.
            Case Else
                NoteDebitoProgetto.DataGrid2.Columns(1).HeaderText = "Progetto"
                NoteDebitoProgetto.DataGrid2.Columns(10).HeaderText = "Imponibile " & ChrW(160) & "  " & ChrW(160) & "forfait"
                NoteDebitoProgetto.DataGrid2.Columns(11).HeaderText = "Importo"
                NoteDebitoProgetto.DataGrid2.Columns(12).HeaderText = "Descrizione"
                NoteDebitoProgetto.DataGrid2.Columns(2).HeaderText = "N.Nota"
                NoteDebitoProgetto.DataGrid2.Columns(3).HeaderText = "Emetti"
                NoteDebitoProgetto.DataGrid2.Columns(5).HeaderText = "Budget Line"
                ' Here the non-breaking space comes right after "Budget Line", with no ordinary
                ' space before it. That differs from the pattern used in columns 9 and 10.
                NoteDebitoProgetto.DataGrid2.Columns(7).HeaderText = "Budget Line" & ChrW(160) & "  C/partita"
                NoteDebitoProgetto.DataGrid2.Columns(8).HeaderText = "Data Nota"
                NoteDebitoProgetto.DataGrid2.Columns(9).HeaderText = "Quota " & ChrW(160) & "  " & ChrW(160) & "forfait"
        End Select


    End Sub
    ''' <summary>
    ''' Applies the same column indices and, language by language, the same texts as
    ''' TraduciFormDataGrid_NoteDebitoProgetto, but to NoteDebitoProgettoCorreggi.DataGrid2. The
    ''' captions are written out again rather than shared, so for the grids to stay alike, a change
    ''' to one text has to be made in each sub that carries it.
    ''' </summary>
    Public Sub TraduciFormDataGrid_NoteDebitoProgettoCorreggi()
        ' As in the other subs, an index the grid does not have is skipped silently. The captions
        ' that do exist are still set.
        On Error Resume Next

        ' The guard names this form only. Whether NoteDebitoProgetto is loaded has no effect on
        ' this sub, and this sub never touches that form's grid.
        If Not IsLd("NoteDebitoProgettoCorreggi") Then Exit Sub
        ' The branches are matched exactly as in the other subs: EN, ES, PO and FR each get full
        ' texts, and every other code gets Italian.
        Select Case Id_LinguaClient
            Case "EN"
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(1).HeaderText = "Project"
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(10).HeaderText = "Taxable " & ChrW(160) & "  " & ChrW(160) & "Lump sum"
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(11).HeaderText = "Amount"
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(12).HeaderText = "Description"
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(2).HeaderText = "DN Nr."
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(3).HeaderText = "Issue"
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(5).HeaderText = "Budget Ltem"
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(7).HeaderText = "Budget Line  C / account"
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(8).HeaderText = "Date Note"
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(9).HeaderText = "Lumpsum  package"
            Case "ES"
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(1).HeaderText = "Proyecto"
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(10).HeaderText = "Suma global   imponible"
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(11).HeaderText = "Importe"
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(12).HeaderText = "Descripción"
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(2).HeaderText = "N Nota"
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(3).HeaderText = "Edición"
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(5).HeaderText = "Rubro"
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(7).HeaderText = "Partida C /compte"
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(8).HeaderText = "Fecha Nota"
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(9).HeaderText = "Paquete   lumpsum"
            Case "PO"
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(1).HeaderText = "Projeto"
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(10).HeaderText = "Montante fixo   tributável"
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(11).HeaderText = "Valor"
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(12).HeaderText = "Descrição"
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(2).HeaderText = "N Nota"
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(3).HeaderText = "Questão"
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(5).HeaderText = "Rubrica orçamental"
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(7).HeaderText = "Rubrica   C /conto"
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(8).HeaderText = "Data Nota"
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(9).HeaderText = "Pacote   Lumpsum"
            Case "FR"
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(1).HeaderText = "Projet"
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(10).HeaderText = "Imposable   forfaitaire"
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(11).HeaderText = "Montant"
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(12).HeaderText = "Description"
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(2).HeaderText = "N Nota"
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(3).HeaderText = "Question"
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(5).HeaderText = "Poste budgétaire"
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(7).HeaderText = "Budget  C / cont"
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(8).HeaderText = "Date Note"
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(9).HeaderText = "Forfait   Lumpsum"
            ' Italian fallback, identical in text and index to the Case Else of
            ' TraduciFormDataGrid_NoteDebitoProgetto, including the non-breaking spaces in columns
            ' 9, 10 and 7.
            Case Else
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(1).HeaderText = "Progetto"
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(10).HeaderText = "Imponibile " & ChrW(160) & "  " & ChrW(160) & "forfait"
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(11).HeaderText = "Importo"
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(12).HeaderText = "Descrizione"
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(2).HeaderText = "N.Nota"
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(3).HeaderText = "Emetti"
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(5).HeaderText = "Budget Line"
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(7).HeaderText = "Budget Line" & ChrW(160) & "  C/partita"
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(8).HeaderText = "Data Nota"
                NoteDebitoProgettoCorreggi.DataGrid2.Columns(9).HeaderText = "Quota " & ChrW(160) & "  " & ChrW(160) & "forfait"
        End Select


    End Sub
    ''' <summary>
    ''' Applies the TraduciFormDataGrid_NoteDebitoProgetto texts and indices, unchanged, to
    ''' NoteDebitoProgetto.DataGrid2.
    ''' </summary>
    Public Sub TraduciFormDataGrid_NoteDebitoProgettoInser()
        ' Errors are passed over here too. A call made while the grid has fewer than 13 columns
        ' leaves the higher-index captions unchanged and raises nothing.
        On Error Resume Next

        ' This uses the same guard name as TraduciFormDataGrid_NoteDebitoProgetto, and both subs
        ' write the same grid. Calling one and then the other gives the same result as calling
        ' either once for the current Id_LinguaClient.
        If Not IsLd("NoteDebitoProgetto") Then Exit Sub
        ' Every code, including ES, PO and FR, sets all ten columns. Switching language therefore
        ' always overwrites the previous captions, unlike the empty branches for MovimentiSAL.
        Select Case Id_LinguaClient
            Case "EN"
                NoteDebitoProgetto.DataGrid2.Columns(1).HeaderText = "Project"
                ' Same mix of ordinary and non-breaking spaces as the English column 10 in the
                ' other two NoteDebito subs. Typing plain spaces here would make this caption
                ' differ from theirs.
                NoteDebitoProgetto.DataGrid2.Columns(10).HeaderText = "Taxable " & ChrW(160) & "  " & ChrW(160) & "Lump sum"
                NoteDebitoProgetto.DataGrid2.Columns(11).HeaderText = "Amount"
                NoteDebitoProgetto.DataGrid2.Columns(12).HeaderText = "Description"
                NoteDebitoProgetto.DataGrid2.Columns(2).HeaderText = "DN Nr."
                NoteDebitoProgetto.DataGrid2.Columns(3).HeaderText = "Issue"
                NoteDebitoProgetto.DataGrid2.Columns(5).HeaderText = "Budget Ltem"
                NoteDebitoProgetto.DataGrid2.Columns(7).HeaderText = "Budget Line  C / account"
                NoteDebitoProgetto.DataGrid2.Columns(8).HeaderText = "Date Note"
                NoteDebitoProgetto.DataGrid2.Columns(9).HeaderText = "Lumpsum  package"
            Case "ES"
                NoteDebitoProgetto.DataGrid2.Columns(1).HeaderText = "Proyecto"
                NoteDebitoProgetto.DataGrid2.Columns(10).HeaderText = "Suma global   imponible"
                NoteDebitoProgetto.DataGrid2.Columns(11).HeaderText = "Importe"
                NoteDebitoProgetto.DataGrid2.Columns(12).HeaderText = "Descripción"
                NoteDebitoProgetto.DataGrid2.Columns(2).HeaderText = "N Nota"
                NoteDebitoProgetto.DataGrid2.Columns(3).HeaderText = "Edición"
                NoteDebitoProgetto.DataGrid2.Columns(5).HeaderText = "Rubro"
                NoteDebitoProgetto.DataGrid2.Columns(7).HeaderText = "Partida C /compte"
                NoteDebitoProgetto.DataGrid2.Columns(8).HeaderText = "Fecha Nota"
                NoteDebitoProgetto.DataGrid2.Columns(9).HeaderText = "Paquete   lumpsum"
            Case "PO"
                NoteDebitoProgetto.DataGrid2.Columns(1).HeaderText = "Projeto"
                NoteDebitoProgetto.DataGrid2.Columns(10).HeaderText = "Montante fixo   tributável"
                NoteDebitoProgetto.DataGrid2.Columns(11).HeaderText = "Valor"
                NoteDebitoProgetto.DataGrid2.Columns(12).HeaderText = "Descrição"
                NoteDebitoProgetto.DataGrid2.Columns(2).HeaderText = "N Nota"
                NoteDebitoProgetto.DataGrid2.Columns(3).HeaderText = "Questão"
                NoteDebitoProgetto.DataGrid2.Columns(5).HeaderText = "Rubrica orçamental"
                NoteDebitoProgetto.DataGrid2.Columns(7).HeaderText = "Rubrica   C /conto"
                NoteDebitoProgetto.DataGrid2.Columns(8).HeaderText = "Data Nota"
                NoteDebitoProgetto.DataGrid2.Columns(9).HeaderText = "Pacote   Lumpsum"
            Case "FR"
                NoteDebitoProgetto.DataGrid2.Columns(1).HeaderText = "Projet"
                NoteDebitoProgetto.DataGrid2.Columns(10).HeaderText = "Imposable   forfaitaire"
                NoteDebitoProgetto.DataGrid2.Columns(11).HeaderText = "Montant"
                NoteDebitoProgetto.DataGrid2.Columns(12).HeaderText = "Description"
                NoteDebitoProgetto.DataGrid2.Columns(2).HeaderText = "N Nota"
                NoteDebitoProgetto.DataGrid2.Columns(3).HeaderText = "Question"
                NoteDebitoProgetto.DataGrid2.Columns(5).HeaderText = "Poste budgétaire"
                NoteDebitoProgetto.DataGrid2.Columns(7).HeaderText = "Budget  C / cont"
                NoteDebitoProgetto.DataGrid2.Columns(8).HeaderText = "Date Note"
                NoteDebitoProgetto.DataGrid2.Columns(9).HeaderText = "Forfait   Lumpsum"
            ' Italian fallback for any code not matched above. It assigns exactly the strings of
            ' the other two subs' Case Else, so all three leave the same captions for a given
            ' code.
            Case Else
                NoteDebitoProgetto.DataGrid2.Columns(1).HeaderText = "Progetto"
                NoteDebitoProgetto.DataGrid2.Columns(10).HeaderText = "Imponibile " & ChrW(160) & "  " & ChrW(160) & "forfait"
                NoteDebitoProgetto.DataGrid2.Columns(11).HeaderText = "Importo"
                NoteDebitoProgetto.DataGrid2.Columns(12).HeaderText = "Descrizione"
                NoteDebitoProgetto.DataGrid2.Columns(2).HeaderText = "N.Nota"
                NoteDebitoProgetto.DataGrid2.Columns(3).HeaderText = "Emetti"
                NoteDebitoProgetto.DataGrid2.Columns(5).HeaderText = "Budget Line"
                NoteDebitoProgetto.DataGrid2.Columns(7).HeaderText = "Budget Line" & ChrW(160) & "  C/partita"
                NoteDebitoProgetto.DataGrid2.Columns(8).HeaderText = "Data Nota"
                NoteDebitoProgetto.DataGrid2.Columns(9).HeaderText = "Quota " & ChrW(160) & "  " & ChrW(160) & "forfait"
        End Select

    End Sub

End Module
