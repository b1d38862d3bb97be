' Sets the column header text of the DataGrid1 grid on six forms to match the language code in
' Id_LinguaClient, with one public Sub per form. Each Sub follows the same path. It turns on On
' Error Resume Next and passes the form's name to IsLd, returning at once when that gives False.
' It then picks one Select Case branch for "EN", "ES", "PO" or "FR", and every other value falls
' through to an Italian default. The Subs keep no state of their own: they read Id_LinguaClient
' and overwrite HeaderText on existing columns, so they can run in any order and be called again
' after the code changes.
Partial Module TraduciPFormsCondDG_14

    ''' <summary>
    ''' Relabels ten of the grid's columns in every branch (1, 2, 3, 5 and 7 through 12), so all
    ''' languages cover the same set of headers.
    ''' </summary>
    Public Sub TraduciFormDataGrid_NoteDebitoTutte()
        ' With On Error Resume Next, a failing assignment (for example a column index past the
        ' grid's column count) is skipped and the next header is still set, so one bad index never
        ' stops the rest and no exception reaches the caller.
        On Error Resume Next

        Dim NomeForm As String = "NoteDebitoTutte"
        ' NomeForm is the only input to this check, and a False result ends the Sub before any
        ' grid is touched; renaming the form without changing this literal changes what IsLd is
        ' asked about.
        If IsLd(NomeForm) = False Then Exit Sub


        ' Select Case compares the code as a string under the module's Option Compare setting;
        ' with the default binary comparison, only the exact upper-case codes match, so "en", an
        ' empty string or Nothing all land in Case Else.
        Select Case Id_LinguaClient
            Case "EN"
                ' Columns 0, 4 and 6 are never assigned here and keep whatever header they already
                ' had; the assignments are independent of one another, so listing them out of
                ' index order does not change the result.
                NoteDebitoTutte.DataGrid1.Columns(1).HeaderText = "Project"
                ' ChrW(160) is the Unicode non-breaking space U+00A0; it is not a line-break
                ' point, unlike the two plain spaces placed between the pair, so the gap is built
                ' from mixed characters.
                NoteDebitoTutte.DataGrid1.Columns(10).HeaderText = "Taxable " & ChrW(160) & "  " & ChrW(160) & "Lump sum"
                NoteDebitoTutte.DataGrid1.Columns(11).HeaderText = "Amount"
                NoteDebitoTutte.DataGrid1.Columns(12).HeaderText = "Description"
                NoteDebitoTutte.DataGrid1.Columns(2).HeaderText = "DN Nr."
                NoteDebitoTutte.DataGrid1.Columns(3).HeaderText = "Issue"
                NoteDebitoTutte.DataGrid1.Columns(5).HeaderText = "Budget Ltem"
                NoteDebitoTutte.DataGrid1.Columns(7).HeaderText = "Budget Line  C / account"
                NoteDebitoTutte.DataGrid1.Columns(8).HeaderText = "Date Note"
                NoteDebitoTutte.DataGrid1.Columns(9).HeaderText = "Lumpsum  package"

            Case "ES"
                NoteDebitoTutte.DataGrid1.Columns(1).HeaderText = "Proyecto"
                ' The Spanish, Portuguese and French captions write the gap between words with
                ' plain spaces only, so their spacing is not built the same way as the English and
                ' Italian ones.
                NoteDebitoTutte.DataGrid1.Columns(10).HeaderText = "Suma global   imponible"
                NoteDebitoTutte.DataGrid1.Columns(11).HeaderText = "Importe"
                NoteDebitoTutte.DataGrid1.Columns(12).HeaderText = "Descripción"
                NoteDebitoTutte.DataGrid1.Columns(2).HeaderText = "N Nota"
                NoteDebitoTutte.DataGrid1.Columns(3).HeaderText = "Edición"
                NoteDebitoTutte.DataGrid1.Columns(5).HeaderText = "Rubro"
                NoteDebitoTutte.DataGrid1.Columns(7).HeaderText = "Partida C /compte"
                NoteDebitoTutte.DataGrid1.Columns(8).HeaderText = "Fecha Nota"
                NoteDebitoTutte.DataGrid1.Columns(9).HeaderText = "Paquete   lumpsum"

            Case "PO"
                NoteDebitoTutte.DataGrid1.Columns(1).HeaderText = "Projeto"
                NoteDebitoTutte.DataGrid1.Columns(10).HeaderText = "Montante fixo   tributável"
                NoteDebitoTutte.DataGrid1.Columns(11).HeaderText = "Valor"
                NoteDebitoTutte.DataGrid1.Columns(12).HeaderText = "Descrição"
                NoteDebitoTutte.DataGrid1.Columns(2).HeaderText = "N Nota"
                NoteDebitoTutte.DataGrid1.Columns(3).HeaderText = "Questão"
                NoteDebitoTutte.DataGrid1.Columns(5).HeaderText = "Rubrica orçamental"
                NoteDebitoTutte.DataGrid1.Columns(7).HeaderText = "Rubrica   C /conto"
                NoteDebitoTutte.DataGrid1.Columns(8).HeaderText = "Data Nota"
                NoteDebitoTutte.DataGrid1.Columns(9).HeaderText = "Pacote   Lumpsum"

            Case "FR"
                NoteDebitoTutte.DataGrid1.Columns(1).HeaderText = "Projet"
                NoteDebitoTutte.DataGrid1.Columns(10).HeaderText = "Imposable   forfaitaire"
                NoteDebitoTutte.DataGrid1.Columns(11).HeaderText = "Montant"
                NoteDebitoTutte.DataGrid1.Columns(12).HeaderText = "Description"
                NoteDebitoTutte.DataGrid1.Columns(2).HeaderText = "N Nota"
                NoteDebitoTutte.DataGrid1.Columns(3).HeaderText = "Question"
                NoteDebitoTutte.DataGrid1.Columns(5).HeaderText = "Poste budgétaire"
                NoteDebitoTutte.DataGrid1.Columns(7).HeaderText = "Budget  C / cont"
                NoteDebitoTutte.DataGrid1.Columns(8).HeaderText = "Date Note"
                NoteDebitoTutte.DataGrid1.Columns(9).HeaderText = "Forfait   Lumpsum"

            ' Case Else is both the Italian caption set and the only path for any code outside the
            ' four listed, so supporting another language means adding a Case above this one.
            Case Else
                NoteDebitoTutte.DataGrid1.Columns(1).HeaderText = "Progetto"
                NoteDebitoTutte.DataGrid1.Columns(10).HeaderText = "Imponibile " & ChrW(160) & "  " & ChrW(160) & "forfait"
                NoteDebitoTutte.DataGrid1.Columns(11).HeaderText = "Importo"
                NoteDebitoTutte.DataGrid1.Columns(12).HeaderText = "Descrizione"
                NoteDebitoTutte.DataGrid1.Columns(2).HeaderText = "N.Nota"
                NoteDebitoTutte.DataGrid1.Columns(3).HeaderText = "Emetti"
                NoteDebitoTutte.DataGrid1.Columns(5).HeaderText = "Budget Line"
                ' A single ChrW(160) comes before two plain spaces here, unlike the symmetric
                ' ChrW(160) pairs used in the column 9 and 10 captions.
                NoteDebitoTutte.DataGrid1.Columns(7).HeaderText = "Budget Line" & ChrW(160) & "  C/partita"
                NoteDebitoTutte.DataGrid1.Columns(8).HeaderText = "Data Nota"
                NoteDebitoTutte.DataGrid1.Columns(9).HeaderText = "Quota " & ChrW(160) & "  " & ChrW(160) & "forfait"
        End Select
    End Sub

    ''' <summary>
    ''' Follows the same guard-then-branch pattern as the other Subs but touches only the first
    ''' three columns of its grid.
    ''' </summary>
    Public Sub TraduciFormDataGrid_NoteDiDebitoModifica()
        ' Any error in the assignments below, such as the grid having fewer than three columns, is
        ' skipped silently and the remaining headers are still attempted.
        On Error Resume Next

        Dim NomeForm As String = "NoteDiDebitoModifica"
        If IsLd(NomeForm) = False Then Exit Sub


        ' Only columns 0 to 2 are relabelled in every branch; any further columns of this grid
        ' keep their existing header text.
        Select Case Id_LinguaClient
            Case "EN"
                NoteDiDebitoModifica.DataGrid1.Columns(0).HeaderText = "Kind"
                NoteDiDebitoModifica.DataGrid1.Columns(1).HeaderText = "Date"
                NoteDiDebitoModifica.DataGrid1.Columns(2).HeaderText = "Project"

            Case "ES"
                NoteDiDebitoModifica.DataGrid1.Columns(0).HeaderText = "Tipo"
                NoteDiDebitoModifica.DataGrid1.Columns(1).HeaderText = "Fecha"
                NoteDiDebitoModifica.DataGrid1.Columns(2).HeaderText = "Proyecto"

            Case "PO"
                NoteDiDebitoModifica.DataGrid1.Columns(0).HeaderText = "Tipo"
                NoteDiDebitoModifica.DataGrid1.Columns(1).HeaderText = "Data"
                NoteDiDebitoModifica.DataGrid1.Columns(2).HeaderText = "Projeto"

            Case "FR"
                NoteDiDebitoModifica.DataGrid1.Columns(0).HeaderText = "Types"
                NoteDiDebitoModifica.DataGrid1.Columns(1).HeaderText = "Date"
                NoteDiDebitoModifica.DataGrid1.Columns(2).HeaderText = "Projet"

            ' The Italian default repeats the Portuguese "Tipo" and "Data" captions, but it is
            ' reached for every unlisted code, not only Italian.
            Case Else
                NoteDiDebitoModifica.DataGrid1.Columns(0).HeaderText = "Tipo"
                NoteDiDebitoModifica.DataGrid1.Columns(1).HeaderText = "Data"
                NoteDiDebitoModifica.DataGrid1.Columns(2).HeaderText = "Progetto"
        End Select
    End Sub

    ''' <summary>
    ''' Changes a single header, so the guard and error handling here protect one assignment per
    ''' call.
    ''' </summary>
    Public Sub TraduciFormDataGrid_PagamentiEmissione()
        On Error Resume Next

        Dim NomeForm As String = "PagamentiEmissione"
        If IsLd(NomeForm) = False Then Exit Sub


        ' Only column 1 is captioned in every branch; column 0 and any later columns keep the
        ' header text they already have.
        Select Case Id_LinguaClient
            Case "EN"
                PagamentiEmissione.DataGrid1.Columns(1).HeaderText = "Name"

            Case "ES"
                PagamentiEmissione.DataGrid1.Columns(1).HeaderText = "Nombre"

            Case "PO"
                PagamentiEmissione.DataGrid1.Columns(1).HeaderText = "Nome"

            Case "FR"
                PagamentiEmissione.DataGrid1.Columns(1).HeaderText = "Nom"

            Case Else
                ' The Italian caption carries a trailing space, so as a string it is not equal to
                ' the Portuguese "Nome" even though both display alike.
                PagamentiEmissione.DataGrid1.Columns(1).HeaderText = "Nome "
        End Select
    End Sub

    ''' <summary>
    ''' Relabels columns 0 to 5 in index order in every branch, six headers per language.
    ''' </summary>
    Public Sub TraduciFormDataGrid_PagamentiEmissione1()
        On Error Resume Next

        Dim NomeForm As String = "PagamentiEmissione1"
        If IsLd(NomeForm) = False Then Exit Sub


        ' An unlisted code, including an empty or lower-case one under binary comparison, gets the
        ' Italian captions from Case Else.
        Select Case Id_LinguaClient
            Case "EN"
                PagamentiEmissione1.DataGrid1.Columns(0).HeaderText = "Name"
                PagamentiEmissione1.DataGrid1.Columns(1).HeaderText = "Inv. Nr."
                PagamentiEmissione1.DataGrid1.Columns(2).HeaderText = "I. Date"
                PagamentiEmissione1.DataGrid1.Columns(3).HeaderText = "Due Date"
                PagamentiEmissione1.DataGrid1.Columns(4).HeaderText = "Amount"
                PagamentiEmissione1.DataGrid1.Columns(5).HeaderText = "Issue"

            Case "ES"
                PagamentiEmissione1.DataGrid1.Columns(0).HeaderText = "Nombre"
                PagamentiEmissione1.DataGrid1.Columns(1).HeaderText = "N Factura"
                PagamentiEmissione1.DataGrid1.Columns(2).HeaderText = "E. Fecha"
                PagamentiEmissione1.DataGrid1.Columns(3).HeaderText = "Fecha límite"
                PagamentiEmissione1.DataGrid1.Columns(4).HeaderText = "Importe"
                PagamentiEmissione1.DataGrid1.Columns(5).HeaderText = "Edición"

            Case "PO"
                PagamentiEmissione1.DataGrid1.Columns(0).HeaderText = "Nome"
                PagamentiEmissione1.DataGrid1.Columns(1).HeaderText = "N Invoice"
                PagamentiEmissione1.DataGrid1.Columns(2).HeaderText = "Data F."
                PagamentiEmissione1.DataGrid1.Columns(3).HeaderText = "Expiração"
                PagamentiEmissione1.DataGrid1.Columns(4).HeaderText = "Valor"
                PagamentiEmissione1.DataGrid1.Columns(5).HeaderText = "Questão"

            Case "FR"
                PagamentiEmissione1.DataGrid1.Columns(0).HeaderText = "Nom"
                PagamentiEmissione1.DataGrid1.Columns(1).HeaderText = "N facture"
                PagamentiEmissione1.DataGrid1.Columns(2).HeaderText = "F. Date"
                PagamentiEmissione1.DataGrid1.Columns(3).HeaderText = "Date Limite"
                PagamentiEmissione1.DataGrid1.Columns(4).HeaderText = "Montant"
                PagamentiEmissione1.DataGrid1.Columns(5).HeaderText = "Question"

            Case Else
                ' The Italian name caption ends with a trailing space, just as in
                ' PagamentiEmissione, while the other languages' captions do not.
                PagamentiEmissione1.DataGrid1.Columns(0).HeaderText = "Nome "
                PagamentiEmissione1.DataGrid1.Columns(1).HeaderText = "N.Fatt."
                PagamentiEmissione1.DataGrid1.Columns(2).HeaderText = "Data F."
                PagamentiEmissione1.DataGrid1.Columns(3).HeaderText = "Scadenza"
                PagamentiEmissione1.DataGrid1.Columns(4).HeaderText = "Importo"
                PagamentiEmissione1.DataGrid1.Columns(5).HeaderText = "Emetti"
        End Select
    End Sub

    ''' <summary>
    ''' Sets the same six columns as TraduciFormDataGrid_PagamentiEmissione1, but on the
    ''' PagamentiEmissione2 form.
    ''' </summary>
    Public Sub TraduciFormDataGrid_PagamentiEmissione2()
        On Error Resume Next

        Dim NomeForm As String = "PagamentiEmissione2"
        If IsLd(NomeForm) = False Then Exit Sub


        ' Every branch uses exactly the same captions, column for column, as PagamentiEmissione1,
        ' so a wording change in one Sub needs the matching change in the other to keep the two
        ' grids alike.
        Select Case Id_LinguaClient
            Case "EN"
                PagamentiEmissione2.DataGrid1.Columns(0).HeaderText = "Name"
                PagamentiEmissione2.DataGrid1.Columns(1).HeaderText = "Inv. Nr."
                PagamentiEmissione2.DataGrid1.Columns(2).HeaderText = "I. Date"
                PagamentiEmissione2.DataGrid1.Columns(3).HeaderText = "Due Date"
                PagamentiEmissione2.DataGrid1.Columns(4).HeaderText = "Amount"
                PagamentiEmissione2.DataGrid1.Columns(5).HeaderText = "Issue"

            Case "ES"
                PagamentiEmissione2.DataGrid1.Columns(0).HeaderText = "Nombre"
                PagamentiEmissione2.DataGrid1.Columns(1).HeaderText = "N Factura"
                PagamentiEmissione2.DataGrid1.Columns(2).HeaderText = "E. Fecha"
                PagamentiEmissione2.DataGrid1.Columns(3).HeaderText = "Fecha límite"
                PagamentiEmissione2.DataGrid1.Columns(4).HeaderText = "Importe"
                PagamentiEmissione2.DataGrid1.Columns(5).HeaderText = "Edición"

            Case "PO"
                PagamentiEmissione2.DataGrid1.Columns(0).HeaderText = "Nome"
                PagamentiEmissione2.DataGrid1.Columns(1).HeaderText = "N Invoice"
                PagamentiEmissione2.DataGrid1.Columns(2).HeaderText = "Data F."
                PagamentiEmissione2.DataGrid1.Columns(3).HeaderText = "Expiração"
                PagamentiEmissione2.DataGrid1.Columns(4).HeaderText = "Valor"
                PagamentiEmissione2.DataGrid1.Columns(5).HeaderText = "Questão"

            Case "FR"
                PagamentiEmissione2.DataGrid1.Columns(0).HeaderText = "Nom"
                PagamentiEmissione2.DataGrid1.Columns(1).HeaderText = "N facture"
                PagamentiEmissione2.DataGrid1.Columns(2).HeaderText = "F. Date"
                PagamentiEmissione2.DataGrid1.Columns(3).HeaderText = "Date Limite"
                PagamentiEmissione2.DataGrid1.Columns(4).HeaderText = "Montant"
                PagamentiEmissione2.DataGrid1.Columns(5).HeaderText = "Question"

            ' If the PagamentiEmissione2 grid has fewer than six columns, the assignments past its
            ' last column fail and are skipped by On Error Resume Next.
            Case Else
                PagamentiEmissione2.DataGrid1.Columns(0).HeaderText = "Nome "
                PagamentiEmissione2.DataGrid1.Columns(1).HeaderText = "N.Fatt."
                PagamentiEmissione2.DataGrid1.Columns(2).HeaderText = "Data F."
                PagamentiEmissione2.DataGrid1.Columns(3).HeaderText = "Scadenza"
                PagamentiEmissione2.DataGrid1.Columns(4).HeaderText = "Importo"
                PagamentiEmissione2.DataGrid1.Columns(5).HeaderText = "Emetti"
        End Select
    End Sub

    ''' <summary>
    ''' Relabels nine columns in every branch; because this is the widest index range in the module,
    ''' it relies most on the columns existing up to index 15.
    ''' </summary>
    Public Sub TraduciFormDataGrid_Partitario()
        On Error Resume Next

        Dim NomeForm As String = "Partitario"
        ' A False result from IsLd leaves every header of this grid unchanged, whatever language
        ' code is set.
        If IsLd(NomeForm) = False Then Exit Sub

        ' Columns 1, 2, 5, 6, 10, 11, 12, 14 and 15 are relabelled; columns 0, 3, 4, 7, 8, 9 and
        ' 13 are never assigned and keep their existing headers.
        Select Case Id_LinguaClient
            Case "EN"
                Partitario.DataGrid1.Columns(1).HeaderText = "Date"
                Partitario.DataGrid1.Columns(10).HeaderText = "Rec.Nr."
                Partitario.DataGrid1.Columns(11).HeaderText = "Inv. Nr."
                Partitario.DataGrid1.Columns(12).HeaderText = "I. Date"
                Partitario.DataGrid1.Columns(14).HeaderText = "Project"
                Partitario.DataGrid1.Columns(15).HeaderText = "Competence"
                Partitario.DataGrid1.Columns(2).HeaderText = "BookK."
                ' Columns 5 and 6 carry the debit and credit pair in every branch, for example
                ' "Debit"/"Credit" in English and "Dare"/"Avere" in the Italian default, so the
                ' two indexes stay matched across languages.
                Partitario.DataGrid1.Columns(5).HeaderText = "Debit"
                Partitario.DataGrid1.Columns(6).HeaderText = "Credit"

            Case "ES"
                Partitario.DataGrid1.Columns(1).HeaderText = "Fecha"
                Partitario.DataGrid1.Columns(10).HeaderText = "N reg."
                Partitario.DataGrid1.Columns(11).HeaderText = "N Factura"
                Partitario.DataGrid1.Columns(12).HeaderText = "E. Fecha"
                Partitario.DataGrid1.Columns(14).HeaderText = "Proyecto"
                Partitario.DataGrid1.Columns(15).HeaderText = "Competencia"
                ' This Spanish caption is much longer than the abbreviated forms used for column 2
                ' in the other branches, so the column's displayed width may need to be checked
                ' against it.
                Partitario.DataGrid1.Columns(2).HeaderText = "Teneduría de libros"
                Partitario.DataGrid1.Columns(5).HeaderText = "Débito"
                Partitario.DataGrid1.Columns(6).HeaderText = "Haber"

            Case "PO"
                Partitario.DataGrid1.Columns(1).HeaderText = "Data"
                Partitario.DataGrid1.Columns(10).HeaderText = "N reg."
                Partitario.DataGrid1.Columns(11).HeaderText = "N Invoice"
                Partitario.DataGrid1.Columns(12).HeaderText = "Data F."
                Partitario.DataGrid1.Columns(14).HeaderText = "Projeto"
                Partitario.DataGrid1.Columns(15).HeaderText = "Competência"
                Partitario.DataGrid1.Columns(2).HeaderText = "Escrituração"
                Partitario.DataGrid1.Columns(5).HeaderText = "Dar"
                Partitario.DataGrid1.Columns(6).HeaderText = "Have"

            Case "FR"
                Partitario.DataGrid1.Columns(1).HeaderText = "Date"
                Partitario.DataGrid1.Columns(10).HeaderText = "N reg."
                Partitario.DataGrid1.Columns(11).HeaderText = "N facture"
                Partitario.DataGrid1.Columns(12).HeaderText = "F. Date"
                Partitario.DataGrid1.Columns(14).HeaderText = "Projet"
                Partitario.DataGrid1.Columns(15).HeaderText = "Compétence"
                Partitario.DataGrid1.Columns(2).HeaderText = "Comptabilité"
                Partitario.DataGrid1.Columns(5).HeaderText = "Donner"
                Partitario.DataGrid1.Columns(6).HeaderText = "Avoir"

            ' Case Else supplies the Italian abbreviations and is reached by any code other than
            ' the four exact matches above.
            Case Else
                Partitario.DataGrid1.Columns(1).HeaderText = "Data"
                Partitario.DataGrid1.Columns(10).HeaderText = "N.reg"
                Partitario.DataGrid1.Columns(11).HeaderText = "N.Fatt"
                Partitario.DataGrid1.Columns(12).HeaderText = "Data F."
                Partitario.DataGrid1.Columns(14).HeaderText = "Progetto"
                Partitario.DataGrid1.Columns(15).HeaderText = "Competenza"
                Partitario.DataGrid1.Columns(2).HeaderText = "Prima N."
                Partitario.DataGrid1.Columns(5).HeaderText = "Dare"
                Partitario.DataGrid1.Columns(6).HeaderText = "Avere"

        End Select
    End Sub

End Module
