''' <summary>
''' These public subs each overwrite grid column headers in place for the language in
''' Id_LinguaClient, one sub per screen. None takes arguments or returns a value. Each branch
''' assigns fixed strings rather than appending, so a sub can be called again after a language
''' change and leaves no leftovers from the previous language.
''' </summary>
Module TraduciPForm1DG
#Region "FORM -  DataGrid"

    ''' <summary>
    ''' Sets the headers of columns 4, 6, 7, 8, 9 and 20 of DataGrid1 on ChiusuraDebitoriCAuto.
    ''' Every other column keeps the header it already has.
    ''' TraduciFormDataGrid_ChiusuraPatrimonialiSedeAuto uses the same indexes and texts, so a
    ''' change here should be mirrored there.
    ''' </summary>
    Public Sub TraduciFormDataGrid_ChiusuraDebitoriCAuto()
        ' Every failing statement below is skipped and the next one runs. An index past the grid's
        ' column count leaves just that header as it was, the remaining headers are still set, and
        ' no error reaches the caller.
        On Error Resume Next
        ' This name string goes only to the load check and is separate from the form reference
        ' used below. Renaming the form class does not change it, so both must be kept in step by
        ' hand.
        Dim NuForm As String = "ChiusuraDebitoriCAuto"

        ' The form is reached through its VB default instance by class name, and touching that
        ' instance creates it if none exists. This check therefore has to stay ahead of the first
        ' grid access.
        If TreatForms.IsLd(NuForm) = False Then
            ' Leaving here writes nothing. A grid on a form that fails the check keeps whatever
            ' headers it already had, possibly from an earlier language, and the sub has no return
            ' value, so the caller cannot tell a skipped call from a completed one.
            Exit Sub
        End If

        ' Only the exact codes EN, ES, PO and FR pick a translation, and Portuguese is keyed as
        ' PO. Any other value, including Nothing, falls to Case Else and gets the Italian headers.
        ' Under the default Option Compare Binary the match is case-sensitive, so a lower-case
        ' code also gets Italian.
        Select Case Id_LinguaClient
            ' Every branch of this Select writes the same six indexes: 20, 4, 6, 7, 8 and 9. After
            ' any completed call those six headers therefore come from one language, whichever
            ' code was set. A column added to one branch should be added to all five, or switching
            ' language would leave that column showing the previous language's text.
            Case "EN"
                ' Columns are addressed by position, so these texts depend on the grid's column
                ' order. If columns are added, removed or reordered, a header lands on the wrong
                ' column without any error. Each assignment stands alone, so setting column 20
                ' first has no effect on the others.
                ChiusuraDebitoriCAuto.DataGrid1.Columns(20).HeaderText = "Project" '*

                ' None of the six headers written by this sub contains a line break, in any
                ' language. They all stay on one line, unlike the two-line headers the I_Iva subs
                ' build.
                ChiusuraDebitoriCAuto.DataGrid1.Columns(4).HeaderText = "Close"
                ' Columns 6 and 7 form a pair whose headers differ only by a D or C marker, and
                ' columns 8 and 9 form a second pair marked the same way. The Italian branch uses
                ' D and A instead. When one header of a pair changes, its partner should change
                ' with it so the two columns stay distinguishable.
                ChiusuraDebitoriCAuto.DataGrid1.Columns(6).HeaderText = "D Balance Cur"
                ChiusuraDebitoriCAuto.DataGrid1.Columns(7).HeaderText = "C Balance Curr"
                ChiusuraDebitoriCAuto.DataGrid1.Columns(8).HeaderText = "Balance D"
                ChiusuraDebitoriCAuto.DataGrid1.Columns(9).HeaderText = "Balance C"

            ' The ES, PO and FR branches list the same indexes in the same order as EN. Placed
            ' side by side, the branches differ only in their texts, which makes a missing or
            ' extra index easy to spot.
            Case "ES"
                ChiusuraDebitoriCAuto.DataGrid1.Columns(20).HeaderText = "Proyecto" '*

                ChiusuraDebitoriCAuto.DataGrid1.Columns(4).HeaderText = "Cerrar"
                ChiusuraDebitoriCAuto.DataGrid1.Columns(6).HeaderText = "Equilibrar Val D"
                ChiusuraDebitoriCAuto.DataGrid1.Columns(7).HeaderText = "Un equilibrio Val"
                ' Spanish uses Equilibrio for columns 8 and 9 but Equilibrar and equilibrio with
                ' Val for 6 and 7. The currency pair and the second pair are told apart here by
                ' the Val suffix rather than by a symbol.
                ChiusuraDebitoriCAuto.DataGrid1.Columns(8).HeaderText = "Equilibrio D"
                ChiusuraDebitoriCAuto.DataGrid1.Columns(9).HeaderText = "Equilibrio C"

            Case "PO"
                ChiusuraDebitoriCAuto.DataGrid1.Columns(20).HeaderText = "Projeto" '*

                ' Accented letters such as ó, ç and í are written straight into the source
                ' literals. The file must therefore stay in an encoding that keeps them, or these
                ' headers would show substitute characters.
                ChiusuraDebitoriCAuto.DataGrid1.Columns(4).HeaderText = "Próximo"
                ChiusuraDebitoriCAuto.DataGrid1.Columns(6).HeaderText = "Equilibrar Val D"
                ChiusuraDebitoriCAuto.DataGrid1.Columns(7).HeaderText = "Um balanço Val"
                ChiusuraDebitoriCAuto.DataGrid1.Columns(8).HeaderText = "Balanço D"
                ChiusuraDebitoriCAuto.DataGrid1.Columns(9).HeaderText = "Equilíbrio C"

            Case "FR"
                ChiusuraDebitoriCAuto.DataGrid1.Columns(20).HeaderText = "Projet" '*

                ChiusuraDebitoriCAuto.DataGrid1.Columns(4).HeaderText = "Fermer"
                ' French also places accented capitals such as É at the start of a header. The
                ' same source-encoding rule applies to every literal in this branch.
                ChiusuraDebitoriCAuto.DataGrid1.Columns(6).HeaderText = "Équilibrer Val D"
                ChiusuraDebitoriCAuto.DataGrid1.Columns(7).HeaderText = "Un équilibre Val"
                ChiusuraDebitoriCAuto.DataGrid1.Columns(8).HeaderText = "Solde D"
                ChiusuraDebitoriCAuto.DataGrid1.Columns(9).HeaderText = "Solde C"

            ' Italian is the fallback for every code not matched above, not only for an explicit
            ' Italian code.
            Case Else
                ' The fallback writes the same six indexes as the translated branches. A language
                ' code with no branch of its own therefore still replaces all six headers, only
                ' with the Italian texts.
                ChiusuraDebitoriCAuto.DataGrid1.Columns(20).HeaderText = "Progetto"  '*
                ChiusuraDebitoriCAuto.DataGrid1.Columns(4).HeaderText = "Chiudi"
                ChiusuraDebitoriCAuto.DataGrid1.Columns(6).HeaderText = "Saldo D Val"
                ChiusuraDebitoriCAuto.DataGrid1.Columns(7).HeaderText = "Saldo A Val"
                ' The euro sign appears only in the Italian headers of columns 8 and 9. The four
                ' translations name those columns without any currency symbol, so whether the unit
                ' is visible on these two columns depends on the language.
                ChiusuraDebitoriCAuto.DataGrid1.Columns(8).HeaderText = "Saldo D €"
                ChiusuraDebitoriCAuto.DataGrid1.Columns(9).HeaderText = "Saldo A €"
        End Select
    End Sub


    ''' <summary>
    ''' Sets the headers of columns 4, 6, 7, 8, 9 and 20 of DataGrid1 on
    ''' ChiusuraPatrimonialiSedeAuto, with the same indexes and texts as
    ''' TraduciFormDataGrid_ChiusuraDebitoriCAuto. Columns not listed keep their existing headers.
    ''' </summary>
    Public Sub TraduciFormDataGrid_ChiusuraPatrimonialiSedeAuto()
        ' Error trapping is switched on before the load check, so a failure anywhere in the sub,
        ' including inside the check call, is absorbed rather than passed back to the caller.
        On Error Resume Next
        ' Apart from this literal and the form named in the branches, the sub matches
        ' TraduciFormDataGrid_ChiusuraDebitoriCAuto statement for statement. Both places must name
        ' the same form, or the check would guard one screen while the writes go to another.
        Dim NuForm As String = "ChiusuraPatrimonialiSedeAuto"

        ' The check must run before the first reference to the form below, for the same
        ' default-instance reason as in the other subs.
        If TreatForms.IsLd(NuForm) = False Then
            ' Leaving here is silent, as in the first sub. Code that needs to know whether the
            ' headers changed has to read them back from the grid.
            Exit Sub
        End If

        ' The Select reads Id_LinguaClient once, when it starts. The branch chosen stays fixed for
        ' the whole call even if the variable is changed while the writes run.
        Select Case Id_LinguaClient
            ' With EN set, the six writes below put Project, Close, D Balance Cur, C Balance Curr,
            ' Balance D and Balance C on indexes 20, 4, 6, 7, 8 and 9. That is exactly what the
            ' ChiusuraDebitoriCAuto grid shows for the same code.
            Case "EN"
                ChiusuraPatrimonialiSedeAuto.DataGrid1.Columns(20).HeaderText = "Project" '*

                ChiusuraPatrimonialiSedeAuto.DataGrid1.Columns(4).HeaderText = "Close"
                ChiusuraPatrimonialiSedeAuto.DataGrid1.Columns(6).HeaderText = "D Balance Cur"
                ChiusuraPatrimonialiSedeAuto.DataGrid1.Columns(7).HeaderText = "C Balance Curr"
                ChiusuraPatrimonialiSedeAuto.DataGrid1.Columns(8).HeaderText = "Balance D"
                ChiusuraPatrimonialiSedeAuto.DataGrid1.Columns(9).HeaderText = "Balance C"

            Case "ES"
                ChiusuraPatrimonialiSedeAuto.DataGrid1.Columns(20).HeaderText = "Proyecto" '*

                ChiusuraPatrimonialiSedeAuto.DataGrid1.Columns(4).HeaderText = "Cerrar"
                ChiusuraPatrimonialiSedeAuto.DataGrid1.Columns(6).HeaderText = "Equilibrar Val D"
                ChiusuraPatrimonialiSedeAuto.DataGrid1.Columns(7).HeaderText = "Un equilibrio Val"
                ChiusuraPatrimonialiSedeAuto.DataGrid1.Columns(8).HeaderText = "Equilibrio D"
                ChiusuraPatrimonialiSedeAuto.DataGrid1.Columns(9).HeaderText = "Equilibrio C"

            Case "PO"
                ChiusuraPatrimonialiSedeAuto.DataGrid1.Columns(20).HeaderText = "Projeto" '*

                ChiusuraPatrimonialiSedeAuto.DataGrid1.Columns(4).HeaderText = "Próximo"
                ChiusuraPatrimonialiSedeAuto.DataGrid1.Columns(6).HeaderText = "Equilibrar Val D"
                ChiusuraPatrimonialiSedeAuto.DataGrid1.Columns(7).HeaderText = "Um balanço Val"
                ChiusuraPatrimonialiSedeAuto.DataGrid1.Columns(8).HeaderText = "Balanço D"
                ChiusuraPatrimonialiSedeAuto.DataGrid1.Columns(9).HeaderText = "Equilíbrio C"

            Case "FR"
                ChiusuraPatrimonialiSedeAuto.DataGrid1.Columns(20).HeaderText = "Projet" '*

                ChiusuraPatrimonialiSedeAuto.DataGrid1.Columns(4).HeaderText = "Fermer"
                ChiusuraPatrimonialiSedeAuto.DataGrid1.Columns(6).HeaderText = "Équilibrer Val D"
                ChiusuraPatrimonialiSedeAuto.DataGrid1.Columns(7).HeaderText = "Un équilibre Val"
                ChiusuraPatrimonialiSedeAuto.DataGrid1.Columns(8).HeaderText = "Solde D"
                ChiusuraPatrimonialiSedeAuto.DataGrid1.Columns(9).HeaderText = "Solde C"

            ' Control arrives here for Nothing, for a lower-case code and for any code outside the
            ' four listed. The grid then shows Progetto, Chiudi, Saldo D Val, Saldo A Val, Saldo D
            ' € and Saldo A €.
            Case Else
                ChiusuraPatrimonialiSedeAuto.DataGrid1.Columns(20).HeaderText = "Progetto"  '*
                ChiusuraPatrimonialiSedeAuto.DataGrid1.Columns(4).HeaderText = "Chiudi"
                ChiusuraPatrimonialiSedeAuto.DataGrid1.Columns(6).HeaderText = "Saldo D Val"
                ChiusuraPatrimonialiSedeAuto.DataGrid1.Columns(7).HeaderText = "Saldo A Val"
                ChiusuraPatrimonialiSedeAuto.DataGrid1.Columns(8).HeaderText = "Saldo D €"
                ChiusuraPatrimonialiSedeAuto.DataGrid1.Columns(9).HeaderText = "Saldo A €"
        End Select
    End Sub


    ''' <summary>
    ''' Translates columns 0, 2 and 4 of DataGrid1 on Find_error_Iva. Columns 1 and 3 keep whatever
    ''' header they already carry.
    ''' </summary>
    Public Sub TraduciFormDataGrid_Find_error_iva()
        On Error Resume Next
        ' This literal is what the load check receives. The branches name the form by identifier,
        ' which the compiler resolves, so a typo in this string would not be caught at build time,
        ' while a typo in the form name below would be.
        Dim NuForm As String = "Find_error_iva"

        If TreatForms.IsLd(NuForm) = False Then
            Exit Sub
        End If
        ' Every branch writes only indexes 0, 2 and 4. Columns 1 and 3 therefore keep one header
        ' whatever language is active.
        Select Case Id_LinguaClient
            Case "EN"
                ' VB identifiers ignore case, so Find_error_Iva here names the same form as the
                ' lower-case spelling in the name string above.
                Find_error_Iva.DataGrid1.Columns(0).HeaderText = "Rec.Nr."
                ' Column 2 reads Branch, Rama, Filial or Branche in the translations and Sede in
                ' Italian. TraduciFormDataGrid_Iva_Visualizza_Dettagli uses the same five words
                ' for its column 11, so keeping the two screens consistent means editing both
                ' subs.
                Find_error_Iva.DataGrid1.Columns(2).HeaderText = "Branch"
                Find_error_Iva.DataGrid1.Columns(4).HeaderText = "Error"

            Case "ES"
                ' ES, PO and FR share the text N reg. with a space, EN uses Rec.Nr. and Italian
                ' uses N.reg. These are separate literals, so changing one language's abbreviation
                ' does not carry over to the others.
                Find_error_Iva.DataGrid1.Columns(0).HeaderText = "N reg."
                Find_error_Iva.DataGrid1.Columns(2).HeaderText = "Rama"
                Find_error_Iva.DataGrid1.Columns(4).HeaderText = "Error"

            Case "PO"
                Find_error_Iva.DataGrid1.Columns(0).HeaderText = "N reg."
                Find_error_Iva.DataGrid1.Columns(2).HeaderText = "Filial"
                Find_error_Iva.DataGrid1.Columns(4).HeaderText = "Erro"

            Case "FR"
                Find_error_Iva.DataGrid1.Columns(0).HeaderText = "N reg."
                Find_error_Iva.DataGrid1.Columns(2).HeaderText = "Branche"
                ' Column 4 differs in every language except that EN and ES share the word Error.
                ' Each branch still writes it, so a language change always replaces the previous
                ' text.
                Find_error_Iva.DataGrid1.Columns(4).HeaderText = "Erreur"

            Case Else
                Find_error_Iva.DataGrid1.Columns(0).HeaderText = "N.reg"
                Find_error_Iva.DataGrid1.Columns(2).HeaderText = "Sede"
                Find_error_Iva.DataGrid1.Columns(4).HeaderText = "Errore"

        End Select
    End Sub


    ''' <summary>
    ''' Sets columns 1 to 5, 7 to 12 and 14 to 17 of DataGrid2 on I_Iva. Columns 0, 6 and 13 keep
    ''' their existing headers. I_IvaIntra and I_Iva_ModificaModifica use the same indexes and
    ''' texts, so edit all three together to keep the screens matching.
    ''' </summary>
    Public Sub TraduciFormDataGrid_I_Iva()
        On Error Resume Next
        ' Two more subs hold copies of every text written below. This name string and the form
        ' named in the branches are the only parts that differ between the three.
        Dim NuForm As String = "I_Iva"

        If TreatForms.IsLd(NuForm) = False Then
            Exit Sub
        End If

        ' A branch that fails partway still leaves earlier headers in the new language and later
        ' ones set. Only the failing statement is skipped.
        Select Case Id_LinguaClient
            ' Each branch writes column 1 first, then columns 10 to 17, then columns 2 to 9. Every
            ' write targets its own index or repeats one, so the final headers do not depend on
            ' this grouping, which is kept the same in all three copies.
            Case "EN"
                ' vbCrLf inside the header text splits it onto two lines where the grid shows
                ' multi-line headers. Dropping it turns the header into one line, which can change
                ' the column's needed width.
                I_Iva.DataGrid2.Columns(1).HeaderText = "Sec. " & vbCrLf & " VAT"
                ' The line marked '@ writes the same text again to the same column. The later
                ' write is the one that remains, so if the two lines of a pair are ever given
                ' different texts, the '@ line decides what the user sees.
                I_Iva.DataGrid2.Columns(1).HeaderText = "Sec. " & vbCrLf & " VAT"  '@

                I_Iva.DataGrid2.Columns(10).HeaderText = "Budget vbcrlf Line"
                ' In the translated branches columns 11 and 12 are single words with no line
                ' break, while the Italian text for column 11 does contain one. The number of
                ' header lines on column 11 therefore depends on the language.
                I_Iva.DataGrid2.Columns(11).HeaderText = "Account"
                I_Iva.DataGrid2.Columns(12).HeaderText = "Description"
                ' Columns 14 and 15 carry the currency amounts and 16 and 17 the euro amounts.
                ' Swapping these indexes would swap the labels without any error.
                I_Iva.DataGrid2.Columns(14).HeaderText = "Debit " & vbCrLf & " Currency"
                ' Columns 14 and 15 differ only in their first word, Debit or Credit. Their second
                ' lines are the same, so the first word alone tells the two currency columns
                ' apart.
                I_Iva.DataGrid2.Columns(15).HeaderText = "Credit " & vbCrLf & " Currency"
                I_Iva.DataGrid2.Columns(16).HeaderText = "Debit"
                ' Column 17's second line is the euro sign in every language. In the translations
                ' column 16 is a single word, while in Italian it also gets a second line, made
                ' only of padding.
                I_Iva.DataGrid2.Columns(17).HeaderText = "Credit " & vbCrLf & " €"

                ' Columns 2 to 5 are written as '@ pairs, like column 1. Editing one of these
                ' headers means changing both lines of its pair.
                I_Iva.DataGrid2.Columns(2).HeaderText = "Type " & vbCrLf & " VAT"
                I_Iva.DataGrid2.Columns(2).HeaderText = "Type " & vbCrLf & " VAT"  '@
                I_Iva.DataGrid2.Columns(3).HeaderText = "Prog. " & vbCrLf & " Invoice"
                I_Iva.DataGrid2.Columns(3).HeaderText = "Prog. " & vbCrLf & " Invoice"  '@
                I_Iva.DataGrid2.Columns(4).HeaderText = "Num. " & vbCrLf & " Invoice"
                I_Iva.DataGrid2.Columns(4).HeaderText = "Num. " & vbCrLf & " Invoice"  '@
                I_Iva.DataGrid2.Columns(5).HeaderText = "Date " & vbCrLf & " Invoice"
                I_Iva.DataGrid2.Columns(5).HeaderText = "Date " & vbCrLf & " Invoice"  '@
                ' Column 7 is written once, with no '@ companion, unlike columns 8 and 9 beside
                ' it. It is still set in every branch, so it changes language along with the
                ' others.
                I_Iva.DataGrid2.Columns(7).HeaderText = "Rate " & vbCrLf & " / Art."
                I_Iva.DataGrid2.Columns(8).HeaderText = "Quote " & vbCrLf & " Deduction"
                I_Iva.DataGrid2.Columns(8).HeaderText = "Quote " & vbCrLf & " Deduction"  '@
                I_Iva.DataGrid2.Columns(9).HeaderText = "Exchange " & vbCrLf & " rate"
                I_Iva.DataGrid2.Columns(9).HeaderText = "Exchange " & vbCrLf & " rate"  '@

            ' The ES branch carries out the same assignments at the same indexes as EN. The set of
            ' translated columns does not vary between the two languages, only the texts.
            Case "ES"
                I_Iva.DataGrid2.Columns(1).HeaderText = "Sec. " & vbCrLf & " IVA"
                I_Iva.DataGrid2.Columns(1).HeaderText = "Sec. " & vbCrLf & " IVA"  '@

                I_Iva.DataGrid2.Columns(10).HeaderText = "Linea " & vbCrLf & " Presupuesto"
                I_Iva.DataGrid2.Columns(11).HeaderText = "Cuentas"
                I_Iva.DataGrid2.Columns(12).HeaderText = "Descripción"
                I_Iva.DataGrid2.Columns(14).HeaderText = "Débito " & vbCrLf & " moneda"
                I_Iva.DataGrid2.Columns(15).HeaderText = "Haber " & vbCrLf & " moneda"
                I_Iva.DataGrid2.Columns(16).HeaderText = "Débito"
                ' Spanish labels the credit side Haber on the currency column 15 but Crédito on
                ' the euro column 17, while both debit columns say Débito. A search for one credit
                ' word will not find both credit columns.
                I_Iva.DataGrid2.Columns(17).HeaderText = "Crédito " & vbCrLf & " €"

                I_Iva.DataGrid2.Columns(2).HeaderText = "Escriba " & vbCrLf & " IVA"
                I_Iva.DataGrid2.Columns(2).HeaderText = "Escriba " & vbCrLf & " IVA"  '@
                I_Iva.DataGrid2.Columns(3).HeaderText = "Prog. " & vbCrLf & " Fat."
                I_Iva.DataGrid2.Columns(3).HeaderText = "Prog. " & vbCrLf & " Fat."  '@
                I_Iva.DataGrid2.Columns(4).HeaderText = "Num. " & vbCrLf & " factura"
                I_Iva.DataGrid2.Columns(4).HeaderText = "Num. " & vbCrLf & " factura"  '@
                I_Iva.DataGrid2.Columns(5).HeaderText = "Dar " & vbCrLf & " Factura"
                I_Iva.DataGrid2.Columns(5).HeaderText = "Dar " & vbCrLf & " Factura"  '@
                ' The Spanish column 7 keeps the / Art. second line, matching the English layout
                ' of a word above and an abbreviation below.
                I_Iva.DataGrid2.Columns(7).HeaderText = "Taxa " & vbCrLf & " / Art."
                I_Iva.DataGrid2.Columns(8).HeaderText = "Cita " & vbCrLf & " Deducción"
                I_Iva.DataGrid2.Columns(8).HeaderText = "Cita " & vbCrLf & " Deducción"  '@
                I_Iva.DataGrid2.Columns(9).HeaderText = "Tipo de " & vbCrLf & " cambio"
                I_Iva.DataGrid2.Columns(9).HeaderText = "Tipo de " & vbCrLf & " cambio"  '@

            Case "PO"
                I_Iva.DataGrid2.Columns(1).HeaderText = "Sec. " & vbCrLf & " IVA"
                I_Iva.DataGrid2.Columns(1).HeaderText = "Sec. " & vbCrLf & " IVA"  '@

                I_Iva.DataGrid2.Columns(10).HeaderText = "Linha " & vbCrLf & " Orçamento"
                I_Iva.DataGrid2.Columns(11).HeaderText = "Contas"
                I_Iva.DataGrid2.Columns(12).HeaderText = "Descrição"
                I_Iva.DataGrid2.Columns(14).HeaderText = "Débito " & vbCrLf & " Moeda"
                ' Portuguese uses Débito for both debit columns, 14 and 16. Column 17 reads
                ' Crédito while column 15 uses a different word.
                I_Iva.DataGrid2.Columns(15).HeaderText = "Have " & vbCrLf & " Moeda"
                I_Iva.DataGrid2.Columns(16).HeaderText = "Débito"
                I_Iva.DataGrid2.Columns(17).HeaderText = "Crédito " & vbCrLf & " €"

                I_Iva.DataGrid2.Columns(2).HeaderText = "Escreva " & vbCrLf & " IVA"
                I_Iva.DataGrid2.Columns(2).HeaderText = "Escreva " & vbCrLf & " IVA"  '@
                I_Iva.DataGrid2.Columns(3).HeaderText = "Prog. " & vbCrLf & " Faturas"
                I_Iva.DataGrid2.Columns(3).HeaderText = "Prog. " & vbCrLf & " Faturas"  '@
                I_Iva.DataGrid2.Columns(4).HeaderText = "Num. " & vbCrLf & " Faturas"
                I_Iva.DataGrid2.Columns(4).HeaderText = "Num. " & vbCrLf & " Faturas"  '@
                I_Iva.DataGrid2.Columns(5).HeaderText = "Dê " & vbCrLf & " Fatura"
                I_Iva.DataGrid2.Columns(5).HeaderText = "Dê " & vbCrLf & " Fatura"  '@
                ' The Portuguese column 7 is a single word with no line break, while the other
                ' languages give it a second line. Only in Portuguese does this header stay on one
                ' line.
                I_Iva.DataGrid2.Columns(7).HeaderText = "Taxa"
                I_Iva.DataGrid2.Columns(8).HeaderText = "Citar " & vbCrLf & " Dedução"
                I_Iva.DataGrid2.Columns(8).HeaderText = "Citar " & vbCrLf & " Dedução"  '@
                I_Iva.DataGrid2.Columns(9).HeaderText = "Taxa de " & vbCrLf & " câmbio"
                I_Iva.DataGrid2.Columns(9).HeaderText = "Taxa de " & vbCrLf & " câmbio"  '@

            Case "FR"
                I_Iva.DataGrid2.Columns(1).HeaderText = "Sec. " & vbCrLf & " TVA"
                I_Iva.DataGrid2.Columns(1).HeaderText = "Sec. " & vbCrLf & " TVA"  '@

                ' The French column 10 is the single word Ligne, so this header has one line in
                ' French and two in Spanish and Portuguese.
                I_Iva.DataGrid2.Columns(10).HeaderText = "Ligne"
                I_Iva.DataGrid2.Columns(11).HeaderText = "Comptes"
                I_Iva.DataGrid2.Columns(12).HeaderText = "Description"
                I_Iva.DataGrid2.Columns(14).HeaderText = "Débit " & vbCrLf & " devise"
                ' French names the credit side Avoir on column 15 and Crédit on column 17. Like
                ' Spanish, the two credit columns share no word.
                I_Iva.DataGrid2.Columns(15).HeaderText = "Avoir " & vbCrLf & " devise"
                I_Iva.DataGrid2.Columns(16).HeaderText = "Débit"
                I_Iva.DataGrid2.Columns(17).HeaderText = "Crédit " & vbCrLf & " €"

                ' The French column 2 is just TVA, with no line break, while every other language
                ' spreads column 2 over two lines. Both writes of the '@ pair still land on the
                ' column.
                I_Iva.DataGrid2.Columns(2).HeaderText = "TVA"
                I_Iva.DataGrid2.Columns(2).HeaderText = "TVA"  '@
                I_Iva.DataGrid2.Columns(3).HeaderText = "Prog. " & vbCrLf & " Facture"
                I_Iva.DataGrid2.Columns(3).HeaderText = "Prog. " & vbCrLf & " Facture"  '@
                I_Iva.DataGrid2.Columns(4).HeaderText = "Num. " & vbCrLf & " Facture"
                I_Iva.DataGrid2.Columns(4).HeaderText = "Num. " & vbCrLf & " Facture"  '@
                I_Iva.DataGrid2.Columns(5).HeaderText = "Donnez " & vbCrLf & " facture"
                I_Iva.DataGrid2.Columns(5).HeaderText = "Donnez " & vbCrLf & " facture"  '@
                I_Iva.DataGrid2.Columns(7).HeaderText = "Taxe " & vbCrLf & " / Arte."
                I_Iva.DataGrid2.Columns(8).HeaderText = "Déduction " & vbCrLf & " citer"
                I_Iva.DataGrid2.Columns(8).HeaderText = "Déduction " & vbCrLf & " citer"  '@
                I_Iva.DataGrid2.Columns(9).HeaderText = "Taux " & vbCrLf & " change"
                I_Iva.DataGrid2.Columns(9).HeaderText = "Taux " & vbCrLf & " change"  '@

            Case Else
                ' ChrW(160) is a no-break space. The Italian headers put it on both sides of the
                ' line break, while the ES, PO and FR headers use plain spaces. The same column's
                ' header therefore differs in characters as well as wording between languages.
                I_Iva.DataGrid2.Columns(1).HeaderText = "Sez " & ChrW(160) & vbCrLf & " " & ChrW(160) & "Iva"
                I_Iva.DataGrid2.Columns(1).HeaderText = "Sez " & ChrW(160) & vbCrLf & " " & ChrW(160) & "Iva"  '@

                I_Iva.DataGrid2.Columns(10).HeaderText = "Budget " & ChrW(160) & vbCrLf & " Line"
                I_Iva.DataGrid2.Columns(11).HeaderText = "Conto " & ChrW(160) & vbCrLf & " Conto " & ChrW(160) & "vbCrLf"
                I_Iva.DataGrid2.Columns(12).HeaderText = "Descrizione"
                ' Columns 14 and 15 share the second line of a plain space, a no-break space and
                ' Valuta. Only the first word, Dare or Avere, separates the two columns in
                ' Italian.
                I_Iva.DataGrid2.Columns(14).HeaderText = "Dare " & ChrW(160) & vbCrLf & " " & ChrW(160) & "Valuta"
                I_Iva.DataGrid2.Columns(15).HeaderText = "Avere " & ChrW(160) & vbCrLf & " " & ChrW(160) & "Valuta"
                ' Traced out, the second line of column 16 is one plain space followed by four
                ' no-break spaces. It shows nothing visible yet still counts as a line, giving
                ' column 16 the same two-line shape as column 17 beside it.
                I_Iva.DataGrid2.Columns(16).HeaderText = "Dare " & ChrW(160) & vbCrLf & " " & ChrW(160) & ChrW(160) & ChrW(160) & ChrW(160)
                ' Column 17 has no no-break space after the break. Its second line is a plain
                ' space and the euro sign, one character fewer in indent than columns such as 3
                ' and 4.
                I_Iva.DataGrid2.Columns(17).HeaderText = "Avere " & ChrW(160) & vbCrLf & " €"

                I_Iva.DataGrid2.Columns(2).HeaderText = "Tipo " & ChrW(160) & vbCrLf & " Iva"
                I_Iva.DataGrid2.Columns(2).HeaderText = "Tipo " & ChrW(160) & vbCrLf & " Iva" '@

                ' For column 3 the joined string is Prog. and a no-break space on the first line,
                ' then a plain space, a no-break space and Fatt. on the second. Columns 4 and 5
                ' follow the same pattern with Num. and Data.
                I_Iva.DataGrid2.Columns(3).HeaderText = "Prog. " & ChrW(160) & vbCrLf & " " & ChrW(160) & "Fatt."
                I_Iva.DataGrid2.Columns(3).HeaderText = "Prog. " & ChrW(160) & vbCrLf & " " & ChrW(160) & "Fatt." '@

                I_Iva.DataGrid2.Columns(4).HeaderText = "Num. " & ChrW(160) & vbCrLf & " " & ChrW(160) & "Fatt."
                I_Iva.DataGrid2.Columns(4).HeaderText = "Num. " & ChrW(160) & vbCrLf & " " & ChrW(160) & "Fatt." '@

                I_Iva.DataGrid2.Columns(5).HeaderText = "Data " & ChrW(160) & vbCrLf & " " & ChrW(160) & "Fatt."
                I_Iva.DataGrid2.Columns(5).HeaderText = "Data " & ChrW(160) & vbCrLf & " " & ChrW(160) & "Fatt." '@

                I_Iva.DataGrid2.Columns(7).HeaderText = "Aliq. " & ChrW(160) & vbCrLf & " " & ChrW(160) & "/Art."
                I_Iva.DataGrid2.Columns(8).HeaderText = "Quota " & ChrW(160) & vbCrLf & " " & ChrW(160) & "Detr."
                I_Iva.DataGrid2.Columns(8).HeaderText = "Quota " & ChrW(160) & vbCrLf & " " & ChrW(160) & "Detr." '@

                ' Column 9's second line starts with a plain space only, with no no-break space,
                ' as do columns 2 and 10. The Italian second lines are therefore not all indented
                ' by the same amount.
                I_Iva.DataGrid2.Columns(9).HeaderText = "Tasso " & ChrW(160) & vbCrLf & " Cambio"
                I_Iva.DataGrid2.Columns(9).HeaderText = "Tasso " & ChrW(160) & vbCrLf & " Cambio" '@
        End Select
    End Sub


    ''' <summary>
    ''' Sets the same DataGrid2 columns, with the same texts, as TraduciFormDataGrid_I_Iva, but on
    ''' I_IvaIntra. Columns 0, 6 and 13 are left as they are.
    ''' </summary>
    Public Sub TraduciFormDataGrid_I_IvaIntra()
        ' This copy differs from TraduciFormDataGrid_I_Iva only in the form it names. A text
        ' changed there but not here makes the two screens show different labels for the same
        ' column.
        On Error Resume Next
        Dim NuForm As String = "I_IvaIntra"

        If TreatForms.IsLd(NuForm) = False Then
            Exit Sub
        End If

        ' The language codes follow the same rule as in the other subs: anything but EN, ES, PO or
        ' FR gets the Italian texts.
        Select Case Id_LinguaClient
            ' The writes follow the same grouping as in the I_Iva sub, so the three copies can be
            ' compared statement by statement.
            Case "EN"
                I_IvaIntra.DataGrid2.Columns(1).HeaderText = "Sec. " & vbCrLf & " VAT"
                I_IvaIntra.DataGrid2.Columns(1).HeaderText = "Sec. " & vbCrLf & " VAT"  '@

                I_IvaIntra.DataGrid2.Columns(10).HeaderText = "Budget vbcrlf Line"
                ' Account and Description are single-line headers in English. Italian is the only
                ' language in which column 11 carries a line break.
                I_IvaIntra.DataGrid2.Columns(11).HeaderText = "Account"
                I_IvaIntra.DataGrid2.Columns(12).HeaderText = "Description"
                I_IvaIntra.DataGrid2.Columns(14).HeaderText = "Debit " & vbCrLf & " Currency"
                I_IvaIntra.DataGrid2.Columns(15).HeaderText = "Credit " & vbCrLf & " Currency"
                I_IvaIntra.DataGrid2.Columns(16).HeaderText = "Debit"
                I_IvaIntra.DataGrid2.Columns(17).HeaderText = "Credit " & vbCrLf & " €"

                I_IvaIntra.DataGrid2.Columns(2).HeaderText = "Type " & vbCrLf & " VAT"
                I_IvaIntra.DataGrid2.Columns(2).HeaderText = "Type " & vbCrLf & " VAT"  '@
                I_IvaIntra.DataGrid2.Columns(3).HeaderText = "Prog. " & vbCrLf & " Invoice"
                I_IvaIntra.DataGrid2.Columns(3).HeaderText = "Prog. " & vbCrLf & " Invoice"  '@
                I_IvaIntra.DataGrid2.Columns(4).HeaderText = "Num. " & vbCrLf & " Invoice"
                I_IvaIntra.DataGrid2.Columns(4).HeaderText = "Num. " & vbCrLf & " Invoice"  '@
                I_IvaIntra.DataGrid2.Columns(5).HeaderText = "Date " & vbCrLf & " Invoice"
                I_IvaIntra.DataGrid2.Columns(5).HeaderText = "Date " & vbCrLf & " Invoice"  '@
                I_IvaIntra.DataGrid2.Columns(7).HeaderText = "Rate " & vbCrLf & " / Art."
                I_IvaIntra.DataGrid2.Columns(8).HeaderText = "Quote " & vbCrLf & " Deduction"
                I_IvaIntra.DataGrid2.Columns(8).HeaderText = "Quote " & vbCrLf & " Deduction"  '@
                I_IvaIntra.DataGrid2.Columns(9).HeaderText = "Exchange " & vbCrLf & " rate"
                I_IvaIntra.DataGrid2.Columns(9).HeaderText = "Exchange " & vbCrLf & " rate"  '@

            ' The Spanish texts are identical to those in the I_Iva sub, including the split of
            ' credit labels between Haber and Crédito.
            Case "ES"
                I_IvaIntra.DataGrid2.Columns(1).HeaderText = "Sec. " & vbCrLf & " IVA"
                I_IvaIntra.DataGrid2.Columns(1).HeaderText = "Sec. " & vbCrLf & " IVA"  '@

                I_IvaIntra.DataGrid2.Columns(10).HeaderText = "Linea " & vbCrLf & " Presupuesto"
                I_IvaIntra.DataGrid2.Columns(11).HeaderText = "Cuentas"
                I_IvaIntra.DataGrid2.Columns(12).HeaderText = "Descripción"
                I_IvaIntra.DataGrid2.Columns(14).HeaderText = "Débito " & vbCrLf & " moneda"
                I_IvaIntra.DataGrid2.Columns(15).HeaderText = "Haber " & vbCrLf & " moneda"
                I_IvaIntra.DataGrid2.Columns(16).HeaderText = "Débito"
                I_IvaIntra.DataGrid2.Columns(17).HeaderText = "Crédito " & vbCrLf & " €"

                I_IvaIntra.DataGrid2.Columns(2).HeaderText = "Escriba " & vbCrLf & " IVA"
                I_IvaIntra.DataGrid2.Columns(2).HeaderText = "Escriba " & vbCrLf & " IVA"  '@
                I_IvaIntra.DataGrid2.Columns(3).HeaderText = "Prog. " & vbCrLf & " Fat."
                I_IvaIntra.DataGrid2.Columns(3).HeaderText = "Prog. " & vbCrLf & " Fat."  '@
                I_IvaIntra.DataGrid2.Columns(4).HeaderText = "Num. " & vbCrLf & " factura"
                I_IvaIntra.DataGrid2.Columns(4).HeaderText = "Num. " & vbCrLf & " factura"  '@
                I_IvaIntra.DataGrid2.Columns(5).HeaderText = "Dar " & vbCrLf & " Factura"
                I_IvaIntra.DataGrid2.Columns(5).HeaderText = "Dar " & vbCrLf & " Factura"  '@
                I_IvaIntra.DataGrid2.Columns(7).HeaderText = "Taxa " & vbCrLf & " / Art."
                I_IvaIntra.DataGrid2.Columns(8).HeaderText = "Cita " & vbCrLf & " Deducción"
                I_IvaIntra.DataGrid2.Columns(8).HeaderText = "Cita " & vbCrLf & " Deducción"  '@
                I_IvaIntra.DataGrid2.Columns(9).HeaderText = "Tipo de " & vbCrLf & " cambio"
                I_IvaIntra.DataGrid2.Columns(9).HeaderText = "Tipo de " & vbCrLf & " cambio"  '@

            Case "PO"
                I_IvaIntra.DataGrid2.Columns(1).HeaderText = "Sec. " & vbCrLf & " IVA"
                I_IvaIntra.DataGrid2.Columns(1).HeaderText = "Sec. " & vbCrLf & " IVA"  '@

                I_IvaIntra.DataGrid2.Columns(10).HeaderText = "Linha " & vbCrLf & " Orçamento"
                I_IvaIntra.DataGrid2.Columns(11).HeaderText = "Contas"
                I_IvaIntra.DataGrid2.Columns(12).HeaderText = "Descrição"
                I_IvaIntra.DataGrid2.Columns(14).HeaderText = "Débito " & vbCrLf & " Moeda"
                I_IvaIntra.DataGrid2.Columns(15).HeaderText = "Have " & vbCrLf & " Moeda"
                I_IvaIntra.DataGrid2.Columns(16).HeaderText = "Débito"
                I_IvaIntra.DataGrid2.Columns(17).HeaderText = "Crédito " & vbCrLf & " €"

                I_IvaIntra.DataGrid2.Columns(2).HeaderText = "Escreva " & vbCrLf & " IVA"
                I_IvaIntra.DataGrid2.Columns(2).HeaderText = "Escreva " & vbCrLf & " IVA"  '@
                I_IvaIntra.DataGrid2.Columns(3).HeaderText = "Prog. " & vbCrLf & " Faturas"
                I_IvaIntra.DataGrid2.Columns(3).HeaderText = "Prog. " & vbCrLf & " Faturas"  '@
                I_IvaIntra.DataGrid2.Columns(4).HeaderText = "Num. " & vbCrLf & " Faturas"
                I_IvaIntra.DataGrid2.Columns(4).HeaderText = "Num. " & vbCrLf & " Faturas"  '@
                I_IvaIntra.DataGrid2.Columns(5).HeaderText = "Dê " & vbCrLf & " Fatura"
                I_IvaIntra.DataGrid2.Columns(5).HeaderText = "Dê " & vbCrLf & " Fatura"  '@
                ' In this copy too, the Portuguese column 7 is the single word Taxa, so its header
                ' stays on one line.
                I_IvaIntra.DataGrid2.Columns(7).HeaderText = "Taxa"
                I_IvaIntra.DataGrid2.Columns(8).HeaderText = "Citar " & vbCrLf & " Dedução"
                I_IvaIntra.DataGrid2.Columns(8).HeaderText = "Citar " & vbCrLf & " Dedução"  '@
                I_IvaIntra.DataGrid2.Columns(9).HeaderText = "Taxa de " & vbCrLf & " câmbio"
                I_IvaIntra.DataGrid2.Columns(9).HeaderText = "Taxa de " & vbCrLf & " câmbio"  '@

            Case "FR"
                I_IvaIntra.DataGrid2.Columns(1).HeaderText = "Sec. " & vbCrLf & " TVA"
                I_IvaIntra.DataGrid2.Columns(1).HeaderText = "Sec. " & vbCrLf & " TVA"  '@

                I_IvaIntra.DataGrid2.Columns(10).HeaderText = "Ligne"
                I_IvaIntra.DataGrid2.Columns(11).HeaderText = "Comptes"
                I_IvaIntra.DataGrid2.Columns(12).HeaderText = "Description"
                I_IvaIntra.DataGrid2.Columns(14).HeaderText = "Débit " & vbCrLf & " devise"
                ' As in the I_Iva copy, the two French credit columns are labelled Avoir and
                ' Crédit.
                I_IvaIntra.DataGrid2.Columns(15).HeaderText = "Avoir " & vbCrLf & " devise"
                I_IvaIntra.DataGrid2.Columns(16).HeaderText = "Débit"
                I_IvaIntra.DataGrid2.Columns(17).HeaderText = "Crédit " & vbCrLf & " €"

                I_IvaIntra.DataGrid2.Columns(2).HeaderText = "TVA"
                I_IvaIntra.DataGrid2.Columns(2).HeaderText = "TVA"  '@
                I_IvaIntra.DataGrid2.Columns(3).HeaderText = "Prog. " & vbCrLf & " Facture"
                I_IvaIntra.DataGrid2.Columns(3).HeaderText = "Prog. " & vbCrLf & " Facture"  '@
                I_IvaIntra.DataGrid2.Columns(4).HeaderText = "Num. " & vbCrLf & " Facture"
                I_IvaIntra.DataGrid2.Columns(4).HeaderText = "Num. " & vbCrLf & " Facture"  '@
                I_IvaIntra.DataGrid2.Columns(5).HeaderText = "Donnez " & vbCrLf & " facture"
                I_IvaIntra.DataGrid2.Columns(5).HeaderText = "Donnez " & vbCrLf & " facture"  '@
                I_IvaIntra.DataGrid2.Columns(7).HeaderText = "Taxe " & vbCrLf & " / Arte."
                I_IvaIntra.DataGrid2.Columns(8).HeaderText = "Déduction " & vbCrLf & " citer"
                I_IvaIntra.DataGrid2.Columns(8).HeaderText = "Déduction " & vbCrLf & " citer"  '@
                I_IvaIntra.DataGrid2.Columns(9).HeaderText = "Taux " & vbCrLf & " change"
                I_IvaIntra.DataGrid2.Columns(9).HeaderText = "Taux " & vbCrLf & " change"  '@

            ' Any code other than the four listed, such as a lower-case en, lands here and
            ' receives the Italian headers with their no-break-space padding.
            Case Else
                I_IvaIntra.DataGrid2.Columns(1).HeaderText = "Sez " & ChrW(160) & vbCrLf & " " & ChrW(160) & "Iva"
                I_IvaIntra.DataGrid2.Columns(1).HeaderText = "Sez " & ChrW(160) & vbCrLf & " " & ChrW(160) & "Iva"  '@

                I_IvaIntra.DataGrid2.Columns(10).HeaderText = "Budget " & ChrW(160) & vbCrLf & " Line"
                I_IvaIntra.DataGrid2.Columns(11).HeaderText = "Conto " & ChrW(160) & vbCrLf & " Conto " & ChrW(160) & "vbCrLf"
                I_IvaIntra.DataGrid2.Columns(12).HeaderText = "Descrizione"
                I_IvaIntra.DataGrid2.Columns(14).HeaderText = "Dare " & ChrW(160) & vbCrLf & " " & ChrW(160) & "Valuta"
                I_IvaIntra.DataGrid2.Columns(15).HeaderText = "Avere " & ChrW(160) & vbCrLf & " " & ChrW(160) & "Valuta"
                ' The padding on column 16 again ends with four no-break spaces after a plain
                ' space, so its second line is blank yet present, as in the I_Iva copy.
                I_IvaIntra.DataGrid2.Columns(16).HeaderText = "Dare " & ChrW(160) & vbCrLf & " " & ChrW(160) & ChrW(160) & ChrW(160) & ChrW(160)
                I_IvaIntra.DataGrid2.Columns(17).HeaderText = "Avere " & ChrW(160) & vbCrLf & " €"

                ' Column 2 in Italian has a no-break space before the break but only a plain space
                ' after it. Its second line reads space then Iva, without the extra indent that
                ' columns 1 and 3 have.
                I_IvaIntra.DataGrid2.Columns(2).HeaderText = "Tipo " & ChrW(160) & vbCrLf & " Iva"
                I_IvaIntra.DataGrid2.Columns(2).HeaderText = "Tipo " & ChrW(160) & vbCrLf & " Iva" '@

                I_IvaIntra.DataGrid2.Columns(3).HeaderText = "Prog. " & ChrW(160) & vbCrLf & " " & ChrW(160) & "Fatt."
                I_IvaIntra.DataGrid2.Columns(3).HeaderText = "Prog. " & ChrW(160) & vbCrLf & " " & ChrW(160) & "Fatt." '@

                I_IvaIntra.DataGrid2.Columns(4).HeaderText = "Num. " & ChrW(160) & vbCrLf & " " & ChrW(160) & "Fatt."
                I_IvaIntra.DataGrid2.Columns(4).HeaderText = "Num. " & ChrW(160) & vbCrLf & " " & ChrW(160) & "Fatt." '@

                I_IvaIntra.DataGrid2.Columns(5).HeaderText = "Data " & ChrW(160) & vbCrLf & " " & ChrW(160) & "Fatt."
                I_IvaIntra.DataGrid2.Columns(5).HeaderText = "Data " & ChrW(160) & vbCrLf & " " & ChrW(160) & "Fatt." '@

                I_IvaIntra.DataGrid2.Columns(7).HeaderText = "Aliq. " & ChrW(160) & vbCrLf & " " & ChrW(160) & "/Art."
                I_IvaIntra.DataGrid2.Columns(8).HeaderText = "Quota " & ChrW(160) & vbCrLf & " " & ChrW(160) & "Detr."
                I_IvaIntra.DataGrid2.Columns(8).HeaderText = "Quota " & ChrW(160) & vbCrLf & " " & ChrW(160) & "Detr." '@

                I_IvaIntra.DataGrid2.Columns(9).HeaderText = "Tasso " & ChrW(160) & vbCrLf & " Cambio"
                I_IvaIntra.DataGrid2.Columns(9).HeaderText = "Tasso " & ChrW(160) & vbCrLf & " Cambio" '@
        End Select
    End Sub


    ''' <summary>
    ''' Sets columns 2 and 3 of DataGrid1 by fixed index and the last two columns by position from
    ''' the end. Columns added after index 3 therefore shift which column counts as last without
    ''' touching the first two headers.
    ''' </summary>
    Public Sub TraduciFormDataGrid_I_Iva_Modifica()
        ' This is the only sub in the module that works on DataGrid1 of an I_Iva screen and the
        ' only one that computes indexes from Columns.Count.
        On Error Resume Next
        Dim NuForm As String = "I_Iva_Modifica"

        If TreatForms.IsLd(NuForm) = False Then
            Exit Sub
        End If

        Select Case Id_LinguaClient
            ' In every branch the writes run in the order column 2, column 3, last,
            ' second-to-last. On a short grid this order matters: the from-end writes come last
            ' and overwrite whatever the fixed writes put on a shared index.
            Case "EN"
                I_Iva_Modifica.DataGrid1.Columns(2).HeaderText = "Nr.Rep. " & vbCrLf & " Invoice"
                I_Iva_Modifica.DataGrid1.Columns(3).HeaderText = "Date " & vbCrLf & " Insertion Invoice"

                ' Counting from the end keeps these two headers on the last and second-to-last
                ' columns however many columns the grid has. With 12 columns they land on indexes
                ' 11 and 10. With fewer than two columns the index goes negative, the assignment
                ' raises, and On Error Resume Next skips it.
                I_Iva_Modifica.DataGrid1.Columns(I_Iva_Modifica.DataGrid1.Columns.Count - 1).HeaderText =
                    "Date " & vbCrLf & " Invoice"
                ' With exactly 4 columns, Count minus 1 is 3 and Count minus 2 is 2, so these two
                ' writes replace the headers just set on columns 2 and 3. With 5 columns only
                ' column 3 is overwritten. From 6 columns upward the four writes reach four
                ' different columns.
                I_Iva_Modifica.DataGrid1.Columns(I_Iva_Modifica.DataGrid1.Columns.Count - 2).HeaderText =
                    "N. " & vbCrLf & " Invoice"

            Case "ES"
                I_Iva_Modifica.DataGrid1.Columns(2).HeaderText = "Nr.Rep. " & vbCrLf & " Factura"
                I_Iva_Modifica.DataGrid1.Columns(3).HeaderText = "Dar " & vbCrLf & " Inserción Factura"

                ' Each from-end index is worked out from Columns.Count when that statement runs,
                ' not stored beforehand. The target follows the grid's column count at the moment
                ' of the call.
                I_Iva_Modifica.DataGrid1.Columns(I_Iva_Modifica.DataGrid1.Columns.Count - 1).HeaderText =
                    "Fecha " & vbCrLf & " Factura"
                I_Iva_Modifica.DataGrid1.Columns(I_Iva_Modifica.DataGrid1.Columns.Count - 2).HeaderText =
                    "N. " & vbCrLf & " Factura"

            Case "PO"
                I_Iva_Modifica.DataGrid1.Columns(2).HeaderText = "Nr.Rep. " & vbCrLf & " Faturas"
                I_Iva_Modifica.DataGrid1.Columns(3).HeaderText = "Dê " & vbCrLf & " de Inclusão Fatura"

                I_Iva_Modifica.DataGrid1.Columns(I_Iva_Modifica.DataGrid1.Columns.Count - 1).HeaderText =
                    "Data " & vbCrLf & " Fatura"
                I_Iva_Modifica.DataGrid1.Columns(I_Iva_Modifica.DataGrid1.Columns.Count - 2).HeaderText =
                    "N. " & vbCrLf & " Faturas"

            ' The French texts put facture in lower case in all four headers, while the other
            ' translations capitalise the invoice word.
            Case "FR"
                I_Iva_Modifica.DataGrid1.Columns(2).HeaderText = "Nr.Rep. " & vbCrLf & " facture"
                I_Iva_Modifica.DataGrid1.Columns(3).HeaderText = "Donnez " & vbCrLf & " insertion facture"

                I_Iva_Modifica.DataGrid1.Columns(I_Iva_Modifica.DataGrid1.Columns.Count - 1).HeaderText =
                    "Date " & vbCrLf & " facture"
                I_Iva_Modifica.DataGrid1.Columns(I_Iva_Modifica.DataGrid1.Columns.Count - 2).HeaderText =
                    "N. " & vbCrLf & " facture"

            Case Else
                ' Several no-break spaces follow the line break, so the second line starts
                ' indented. Plain spaces would give a different string.
                I_Iva_Modifica.DataGrid1.Columns(2).HeaderText = "Nr.Rep. " & ChrW(160) & vbCrLf & " " & ChrW(160) & ChrW(160) & ChrW(160) & ChrW(160) & ChrW(160) & "Fatt."
                ' The Italian column 3 reads Data on the first line and Reg.Fatt. on the second,
                ' after a plain space and one no-break space.
                I_Iva_Modifica.DataGrid1.Columns(3).HeaderText = "Data " & ChrW(160) & vbCrLf & " " & ChrW(160) & "Reg.Fatt."

                ' The Italian last column reads Data over Fatt. and the second-to-last N. over
                ' Fatt. Both second lines start with a plain space and one no-break space, four
                ' fewer than column 2's five.
                I_Iva_Modifica.DataGrid1.Columns(I_Iva_Modifica.DataGrid1.Columns.Count - 1).HeaderText =
                    "Data " & ChrW(160) & vbCrLf & " " & ChrW(160) & "Fatt."
                I_Iva_Modifica.DataGrid1.Columns(I_Iva_Modifica.DataGrid1.Columns.Count - 2).HeaderText =
                    "N. " & ChrW(160) & vbCrLf & " " & ChrW(160) & "Fatt."
        End Select
    End Sub


    ''' <summary>
    ''' Sets the same DataGrid2 columns and texts as TraduciFormDataGrid_I_Iva, on
    ''' I_Iva_ModificaModifica. Keep it in step with I_Iva and I_IvaIntra.
    ''' </summary>
    Public Sub TraduciFormDataGrid_I_Iva_ModificaModifica()
        ' This is the third copy of the I_Iva texts on DataGrid2. Unlike I_Iva_Modifica it uses
        ' only fixed indexes, so its targets do not move when the grid's column count changes.
        On Error Resume Next
        Dim NuForm As String = "I_Iva_ModificaModifica"

        If TreatForms.IsLd(NuForm) = False Then
            Exit Sub
        End If


        ' The language is read once here. All assignments below come from a single branch even if
        ' Id_LinguaClient is changed during the call.
        Select Case Id_LinguaClient
            Case "EN"
                I_Iva_ModificaModifica.DataGrid2.Columns(1).HeaderText = "Sec. " & vbCrLf & " VAT"
                I_Iva_ModificaModifica.DataGrid2.Columns(1).HeaderText = "Sec. " & vbCrLf & " VAT"  '@

                I_Iva_ModificaModifica.DataGrid2.Columns(10).HeaderText = "Budget vbcrlf Line"
                I_Iva_ModificaModifica.DataGrid2.Columns(11).HeaderText = "Account"
                I_Iva_ModificaModifica.DataGrid2.Columns(12).HeaderText = "Description"
                I_Iva_ModificaModifica.DataGrid2.Columns(14).HeaderText = "Debit " & vbCrLf & " Currency"
                I_Iva_ModificaModifica.DataGrid2.Columns(15).HeaderText = "Credit " & vbCrLf & " Currency"
                I_Iva_ModificaModifica.DataGrid2.Columns(16).HeaderText = "Debit"
                ' The English texts for columns 10 to 17 match the I_Iva and I_IvaIntra copies
                ' exactly. A change to any of them belongs in all three subs.
                I_Iva_ModificaModifica.DataGrid2.Columns(17).HeaderText = "Credit " & vbCrLf & " €"

                I_Iva_ModificaModifica.DataGrid2.Columns(2).HeaderText = "Type " & vbCrLf & " VAT"
                I_Iva_ModificaModifica.DataGrid2.Columns(2).HeaderText = "Type " & vbCrLf & " VAT"  '@
                I_Iva_ModificaModifica.DataGrid2.Columns(3).HeaderText = "Prog. " & vbCrLf & " Invoice"
                I_Iva_ModificaModifica.DataGrid2.Columns(3).HeaderText = "Prog. " & vbCrLf & " Invoice"  '@
                I_Iva_ModificaModifica.DataGrid2.Columns(4).HeaderText = "Num. " & vbCrLf & " Invoice"
                I_Iva_ModificaModifica.DataGrid2.Columns(4).HeaderText = "Num. " & vbCrLf & " Invoice"  '@
                I_Iva_ModificaModifica.DataGrid2.Columns(5).HeaderText = "Date " & vbCrLf & " Invoice"
                I_Iva_ModificaModifica.DataGrid2.Columns(5).HeaderText = "Date " & vbCrLf & " Invoice"  '@
                I_Iva_ModificaModifica.DataGrid2.Columns(7).HeaderText = "Rate " & vbCrLf & " / Art."
                I_Iva_ModificaModifica.DataGrid2.Columns(8).HeaderText = "Quote " & vbCrLf & " Deduction"
                I_Iva_ModificaModifica.DataGrid2.Columns(8).HeaderText = "Quote " & vbCrLf & " Deduction"  '@
                I_Iva_ModificaModifica.DataGrid2.Columns(9).HeaderText = "Exchange " & vbCrLf & " rate"
                I_Iva_ModificaModifica.DataGrid2.Columns(9).HeaderText = "Exchange " & vbCrLf & " rate"  '@

            Case "ES"
                I_Iva_ModificaModifica.DataGrid2.Columns(1).HeaderText = "Sec. " & vbCrLf & " IVA"
                I_Iva_ModificaModifica.DataGrid2.Columns(1).HeaderText = "Sec. " & vbCrLf & " IVA"  '@

                I_Iva_ModificaModifica.DataGrid2.Columns(10).HeaderText = "Linea " & vbCrLf & " Presupuesto"
                I_Iva_ModificaModifica.DataGrid2.Columns(11).HeaderText = "Cuentas"
                I_Iva_ModificaModifica.DataGrid2.Columns(12).HeaderText = "Descripción"
                I_Iva_ModificaModifica.DataGrid2.Columns(14).HeaderText = "Débito " & vbCrLf & " moneda"
                I_Iva_ModificaModifica.DataGrid2.Columns(15).HeaderText = "Haber " & vbCrLf & " moneda"
                I_Iva_ModificaModifica.DataGrid2.Columns(16).HeaderText = "Débito"
                I_Iva_ModificaModifica.DataGrid2.Columns(17).HeaderText = "Crédito " & vbCrLf & " €"

                I_Iva_ModificaModifica.DataGrid2.Columns(2).HeaderText = "Escriba " & vbCrLf & " IVA"
                I_Iva_ModificaModifica.DataGrid2.Columns(2).HeaderText = "Escriba " & vbCrLf & " IVA"  '@
                I_Iva_ModificaModifica.DataGrid2.Columns(3).HeaderText = "Prog. " & vbCrLf & " Fat."
                I_Iva_ModificaModifica.DataGrid2.Columns(3).HeaderText = "Prog. " & vbCrLf & " Fat."  '@
                I_Iva_ModificaModifica.DataGrid2.Columns(4).HeaderText = "Num. " & vbCrLf & " factura"
                I_Iva_ModificaModifica.DataGrid2.Columns(4).HeaderText = "Num. " & vbCrLf & " factura"  '@
                I_Iva_ModificaModifica.DataGrid2.Columns(5).HeaderText = "Dar " & vbCrLf & " Factura"
                I_Iva_ModificaModifica.DataGrid2.Columns(5).HeaderText = "Dar " & vbCrLf & " Factura"  '@
                I_Iva_ModificaModifica.DataGrid2.Columns(7).HeaderText = "Taxa " & vbCrLf & " / Art."
                I_Iva_ModificaModifica.DataGrid2.Columns(8).HeaderText = "Cita " & vbCrLf & " Deducción"
                I_Iva_ModificaModifica.DataGrid2.Columns(8).HeaderText = "Cita " & vbCrLf & " Deducción"  '@
                I_Iva_ModificaModifica.DataGrid2.Columns(9).HeaderText = "Tipo de " & vbCrLf & " cambio"
                I_Iva_ModificaModifica.DataGrid2.Columns(9).HeaderText = "Tipo de " & vbCrLf & " cambio"  '@

            ' The Portuguese branch repeats the single-line Taxa header for column 7 found in the
            ' other two copies.
            Case "PO"
                I_Iva_ModificaModifica.DataGrid2.Columns(1).HeaderText = "Sec. " & vbCrLf & " IVA"
                I_Iva_ModificaModifica.DataGrid2.Columns(1).HeaderText = "Sec. " & vbCrLf & " IVA"  '@

                I_Iva_ModificaModifica.DataGrid2.Columns(10).HeaderText = "Linha " & vbCrLf & " Orçamento"
                I_Iva_ModificaModifica.DataGrid2.Columns(11).HeaderText = "Contas"
                I_Iva_ModificaModifica.DataGrid2.Columns(12).HeaderText = "Descrição"
                I_Iva_ModificaModifica.DataGrid2.Columns(14).HeaderText = "Débito " & vbCrLf & " Moeda"
                I_Iva_ModificaModifica.DataGrid2.Columns(15).HeaderText = "Have " & vbCrLf & " Moeda"
                I_Iva_ModificaModifica.DataGrid2.Columns(16).HeaderText = "Débito"
                I_Iva_ModificaModifica.DataGrid2.Columns(17).HeaderText = "Crédito " & vbCrLf & " €"

                I_Iva_ModificaModifica.DataGrid2.Columns(2).HeaderText = "Escreva " & vbCrLf & " IVA"
                I_Iva_ModificaModifica.DataGrid2.Columns(2).HeaderText = "Escreva " & vbCrLf & " IVA"  '@
                I_Iva_ModificaModifica.DataGrid2.Columns(3).HeaderText = "Prog. " & vbCrLf & " Faturas"
                I_Iva_ModificaModifica.DataGrid2.Columns(3).HeaderText = "Prog. " & vbCrLf & " Faturas"  '@
                I_Iva_ModificaModifica.DataGrid2.Columns(4).HeaderText = "Num. " & vbCrLf & " Faturas"
                I_Iva_ModificaModifica.DataGrid2.Columns(4).HeaderText = "Num. " & vbCrLf & " Faturas"  '@
                I_Iva_ModificaModifica.DataGrid2.Columns(5).HeaderText = "Dê " & vbCrLf & " Fatura"
                I_Iva_ModificaModifica.DataGrid2.Columns(5).HeaderText = "Dê " & vbCrLf & " Fatura"  '@
                I_Iva_ModificaModifica.DataGrid2.Columns(7).HeaderText = "Taxa"
                I_Iva_ModificaModifica.DataGrid2.Columns(8).HeaderText = "Citar " & vbCrLf & " Dedução"
                I_Iva_ModificaModifica.DataGrid2.Columns(8).HeaderText = "Citar " & vbCrLf & " Dedução"  '@
                I_Iva_ModificaModifica.DataGrid2.Columns(9).HeaderText = "Taxa de " & vbCrLf & " câmbio"
                I_Iva_ModificaModifica.DataGrid2.Columns(9).HeaderText = "Taxa de " & vbCrLf & " câmbio"  '@

            Case "FR"
                I_Iva_ModificaModifica.DataGrid2.Columns(1).HeaderText = "Sec. " & vbCrLf & " TVA"
                I_Iva_ModificaModifica.DataGrid2.Columns(1).HeaderText = "Sec. " & vbCrLf & " TVA"  '@

                I_Iva_ModificaModifica.DataGrid2.Columns(10).HeaderText = "Ligne"
                I_Iva_ModificaModifica.DataGrid2.Columns(11).HeaderText = "Comptes"
                I_Iva_ModificaModifica.DataGrid2.Columns(12).HeaderText = "Description"
                I_Iva_ModificaModifica.DataGrid2.Columns(14).HeaderText = "Débit " & vbCrLf & " devise"
                I_Iva_ModificaModifica.DataGrid2.Columns(15).HeaderText = "Avoir " & vbCrLf & " devise"
                I_Iva_ModificaModifica.DataGrid2.Columns(16).HeaderText = "Débit"
                I_Iva_ModificaModifica.DataGrid2.Columns(17).HeaderText = "Crédit " & vbCrLf & " €"

                I_Iva_ModificaModifica.DataGrid2.Columns(2).HeaderText = "TVA"
                I_Iva_ModificaModifica.DataGrid2.Columns(2).HeaderText = "TVA"  '@
                I_Iva_ModificaModifica.DataGrid2.Columns(3).HeaderText = "Prog. " & vbCrLf & " Facture"
                I_Iva_ModificaModifica.DataGrid2.Columns(3).HeaderText = "Prog. " & vbCrLf & " Facture"  '@
                I_Iva_ModificaModifica.DataGrid2.Columns(4).HeaderText = "Num. " & vbCrLf & " Facture"
                I_Iva_ModificaModifica.DataGrid2.Columns(4).HeaderText = "Num. " & vbCrLf & " Facture"  '@
                I_Iva_ModificaModifica.DataGrid2.Columns(5).HeaderText = "Donnez " & vbCrLf & " facture"
                I_Iva_ModificaModifica.DataGrid2.Columns(5).HeaderText = "Donnez " & vbCrLf & " facture"  '@
                I_Iva_ModificaModifica.DataGrid2.Columns(7).HeaderText = "Taxe " & vbCrLf & " / Arte."
                I_Iva_ModificaModifica.DataGrid2.Columns(8).HeaderText = "Déduction " & vbCrLf & " citer"
                I_Iva_ModificaModifica.DataGrid2.Columns(8).HeaderText = "Déduction " & vbCrLf & " citer"  '@
                I_Iva_ModificaModifica.DataGrid2.Columns(9).HeaderText = "Taux " & vbCrLf & " change"
                I_Iva_ModificaModifica.DataGrid2.Columns(9).HeaderText = "Taux " & vbCrLf & " change"  '@

            ' The Italian fallback here is written over continued lines in two places, but the
            ' joined strings match those of the other two copies character for character.
            Case Else
                I_Iva_ModificaModifica.DataGrid2.Columns(1).HeaderText = "Sez " & ChrW(160) & vbCrLf & " " & ChrW(160) & "Iva"
                I_Iva_ModificaModifica.DataGrid2.Columns(1).HeaderText = "Sez " & ChrW(160) & vbCrLf & " " & ChrW(160) & "Iva"  '@

                I_Iva_ModificaModifica.DataGrid2.Columns(10).HeaderText = "Budget " & ChrW(160) & vbCrLf & " Line"
                ' The expression continues on the next line after the trailing ampersand. Both
                ' parts form one header string.
                I_Iva_ModificaModifica.DataGrid2.Columns(11).HeaderText = "Conto " & ChrW(160) & vbCrLf & " Conto " &
                                                                          ChrW(160) & "vbCrLf"
                I_Iva_ModificaModifica.DataGrid2.Columns(12).HeaderText = "Descrizione"
                I_Iva_ModificaModifica.DataGrid2.Columns(14).HeaderText = "Dare " & ChrW(160) & vbCrLf & " " & ChrW(160) & "Valuta"
                I_Iva_ModificaModifica.DataGrid2.Columns(15).HeaderText = "Avere " & ChrW(160) & vbCrLf & " " & ChrW(160) & "Valuta"
                ' The padding for column 16 is split across two source lines by the trailing
                ' ampersand. The joined string is still Dare, a no-break space, a line break, a
                ' plain space and four no-break spaces, the same as in the other two copies.
                I_Iva_ModificaModifica.DataGrid2.Columns(16).HeaderText = "Dare " & ChrW(160) & vbCrLf & " " & ChrW(160) &
                                                                          ChrW(160) & ChrW(160) & ChrW(160)
                I_Iva_ModificaModifica.DataGrid2.Columns(17).HeaderText = "Avere " & ChrW(160) & vbCrLf & " €"

                I_Iva_ModificaModifica.DataGrid2.Columns(2).HeaderText = "Tipo " & ChrW(160) & vbCrLf & " Iva"
                I_Iva_ModificaModifica.DataGrid2.Columns(2).HeaderText = "Tipo " & ChrW(160) & vbCrLf & " Iva" '@

                I_Iva_ModificaModifica.DataGrid2.Columns(3).HeaderText = "Prog. " & ChrW(160) & vbCrLf & " " & ChrW(160) & "Fatt."
                I_Iva_ModificaModifica.DataGrid2.Columns(3).HeaderText = "Prog. " & ChrW(160) & vbCrLf & " " & ChrW(160) & "Fatt." '@

                I_Iva_ModificaModifica.DataGrid2.Columns(4).HeaderText = "Num. " & ChrW(160) & vbCrLf & " " & ChrW(160) & "Fatt."
                I_Iva_ModificaModifica.DataGrid2.Columns(4).HeaderText = "Num. " & ChrW(160) & vbCrLf & " " & ChrW(160) & "Fatt." '@

                I_Iva_ModificaModifica.DataGrid2.Columns(5).HeaderText = "Data " & ChrW(160) & vbCrLf & " " & ChrW(160) & "Fatt."
                I_Iva_ModificaModifica.DataGrid2.Columns(5).HeaderText = "Data " & ChrW(160) & vbCrLf & " " & ChrW(160) & "Fatt." '@

                I_Iva_ModificaModifica.DataGrid2.Columns(7).HeaderText = "Aliq. " & ChrW(160) & vbCrLf & " " & ChrW(160) & "/Art."
                I_Iva_ModificaModifica.DataGrid2.Columns(8).HeaderText = "Quota " & ChrW(160) & vbCrLf & " " & ChrW(160) & "Detr."
                I_Iva_ModificaModifica.DataGrid2.Columns(8).HeaderText = "Quota " & ChrW(160) & vbCrLf & " " & ChrW(160) & "Detr." '@

                I_Iva_ModificaModifica.DataGrid2.Columns(9).HeaderText = "Tasso " & ChrW(160) & vbCrLf & " Cambio"
                I_Iva_ModificaModifica.DataGrid2.Columns(9).HeaderText = "Tasso " & ChrW(160) & vbCrLf & " Cambio" '@
        End Select
    End Sub


    ''' <summary>
    ''' Sets columns 1 to 5 of DataGrid1 on I_Iva_stamparegistri. Columns 2 and 3 receive the same
    ''' header in every language, so on screen they are told apart only by position.
    ''' </summary>
    Public Sub TraduciFormDataGrid_I_Iva_stamparegistri()
        ' Every header this sub writes stays on a single line in every language, unlike the
        ' multi-line headers of the I_Iva grids.
        On Error Resume Next
        Dim NuForm As String = "I_Iva_stamparegistri"

        If TreatForms.IsLd(NuForm) = False Then
            Exit Sub
        End If

        ' All five branches write columns 1 to 5 and nothing else. Column 0 and any column after 5
        ' keep their existing headers.
        Select Case Id_LinguaClient
            Case "EN"
                ' Column 1's English text has two spaces between Branches and VAT. That gap is
                ' part of the stored header.
                I_Iva_stamparegistri.DataGrid1.Columns(1).HeaderText = "Branches  VAT"
                I_Iva_stamparegistri.DataGrid1.Columns(2).HeaderText = "Sectional"
                I_Iva_stamparegistri.DataGrid1.Columns(3).HeaderText = "Sectional"
                ' Two literals are joined here with no line break between them, so this header
                ' stays on one line.
                I_Iva_stamparegistri.DataGrid1.Columns(4).HeaderText = "Date " & " Definitive Buying"
                ' The joined result is Date, two spaces, then Definitive Sales, because the first
                ' literal ends with a space and the second begins with one. Column 4 gets the same
                ' double space.
                I_Iva_stamparegistri.DataGrid1.Columns(5).HeaderText = "Date " & " Definitive Sales"


            Case "ES"
                ' The Spanish branch joins Ramas and IVA the same way, leaving a double space, and
                ' does the same for columns 4 and 5.
                I_Iva_stamparegistri.DataGrid1.Columns(1).HeaderText = "Ramas " & " IVA"
                I_Iva_stamparegistri.DataGrid1.Columns(2).HeaderText = "Seccional"
                I_Iva_stamparegistri.DataGrid1.Columns(3).HeaderText = "Seccional"
                I_Iva_stamparegistri.DataGrid1.Columns(4).HeaderText = "Dar " & " Compra Definitivo"
                I_Iva_stamparegistri.DataGrid1.Columns(5).HeaderText = "Dar " & " final Ventas"


            Case "PO"
                I_Iva_stamparegistri.DataGrid1.Columns(1).HeaderText = "Ramos " & " IVA"
                I_Iva_stamparegistri.DataGrid1.Columns(2).HeaderText = "Secional"
                I_Iva_stamparegistri.DataGrid1.Columns(3).HeaderText = "Secional"
                ' Portuguese columns 4 and 5 are single literals rather than joined pieces, with a
                ' single space between the words.
                I_Iva_stamparegistri.DataGrid1.Columns(4).HeaderText = "Dê Compra Definitive"
                I_Iva_stamparegistri.DataGrid1.Columns(5).HeaderText = "Do final das vendas"


            Case "FR"
                I_Iva_stamparegistri.DataGrid1.Columns(1).HeaderText = "Branches de la TVA"
                I_Iva_stamparegistri.DataGrid1.Columns(2).HeaderText = "En coupe"
                I_Iva_stamparegistri.DataGrid1.Columns(3).HeaderText = "En coupe"
                ' The French texts also carry a double space, but written directly inside the
                ' literal instead of produced by joining two pieces.
                I_Iva_stamparegistri.DataGrid1.Columns(4).HeaderText = "Donnez  achat définitif"
                I_Iva_stamparegistri.DataGrid1.Columns(5).HeaderText = "Donnez  ventes finales"

            Case Else
                I_Iva_stamparegistri.DataGrid1.Columns(1).HeaderText = "Sede Gest.Iva"
                I_Iva_stamparegistri.DataGrid1.Columns(2).HeaderText = "Sez. "
                ' Italian columns 2 and 3 end with a space after Sez. That space is part of
                ' HeaderText, so a comparison against Sez. without it would not match.
                I_Iva_stamparegistri.DataGrid1.Columns(3).HeaderText = "Sez. "
                ' No line break appears in this header. The no-break spaces only pad the gap
                ' between the two words.
                I_Iva_stamparegistri.DataGrid1.Columns(4).HeaderText = "Data " & ChrW(160) & " " & ChrW(160) & "Def.Acq."
                ' Column 5 mirrors column 4: Data, a no-break space, a plain space, a no-break
                ' space, then the abbreviation. That puts three space characters between the words
                ' on one line.
                I_Iva_stamparegistri.DataGrid1.Columns(5).HeaderText = "Data " & ChrW(160) & " " & ChrW(160) & "Def.Vend."
        End Select
    End Sub


    ''' <summary>
    ''' Sets columns 1, 4, 5 and 6 of DataGrid1 on I_IvaPreparaStampe. Other columns keep their
    ''' existing headers.
    ''' </summary>
    Public Sub TraduciFormDataGrid_I_IvaPreparaStampe()
        On Error Resume Next
        Dim NuForm As String = "I_IvaPreparaStampe"

        If TreatForms.IsLd(NuForm) = False Then
            Exit Sub
        End If

        ' The sub writes columns 1, 4, 5 and 6 in every branch. Columns 0, 2 and 3 keep whatever
        ' headers they already carry.
        Select Case Id_LinguaClient
            Case "EN"
                ' EN and FR both write Description to column 1, and ES and PO use Descripción and
                ' Descrição. Column 1 is a one-line header in every language.
                I_IvaPreparaStampe.DataGrid1.Columns(1).HeaderText = "Description"
                I_IvaPreparaStampe.DataGrid1.Columns(4).HeaderText = "Credit " & vbCrLf & " Balance"
                I_IvaPreparaStampe.DataGrid1.Columns(4).HeaderText = "Credit " & vbCrLf & " Balance"  '@
                ' Column 5 is a single word in every language: Deposit, Depósito, Dépôt or
                ' Versamento.
                I_IvaPreparaStampe.DataGrid1.Columns(5).HeaderText = "Deposit"
                ' The English header for column 6 pads the line break with no-break spaces, as the
                ' Italian one does. The ES, PO and FR texts for the same column use plain spaces.
                I_IvaPreparaStampe.DataGrid1.Columns(6).HeaderText = "Date " & ChrW(160) & vbCrLf & " " & ChrW(160) & "paym."
                I_IvaPreparaStampe.DataGrid1.Columns(6).HeaderText = "Date " & ChrW(160) & vbCrLf & " " & ChrW(160) & "paym."  '@

            Case "ES"
                I_IvaPreparaStampe.DataGrid1.Columns(1).HeaderText = "Descripción"
                I_IvaPreparaStampe.DataGrid1.Columns(4).HeaderText = "Saldo " & vbCrLf & " Crédito"
                I_IvaPreparaStampe.DataGrid1.Columns(4).HeaderText = "Saldo " & vbCrLf & " Crédito"  '@
                I_IvaPreparaStampe.DataGrid1.Columns(5).HeaderText = "Depósito"
                ' ES puts Fecha over Vers. and PO puts Data over Vers., each with plain spaces
                ' around the break. The English and Italian texts for column 6 use no-break spaces
                ' instead.
                I_IvaPreparaStampe.DataGrid1.Columns(6).HeaderText = "Fecha " & vbCrLf & " Vers."
                I_IvaPreparaStampe.DataGrid1.Columns(6).HeaderText = "Fecha " & vbCrLf & " Vers."  '@

            Case "PO"
                I_IvaPreparaStampe.DataGrid1.Columns(1).HeaderText = "Descrição"
                I_IvaPreparaStampe.DataGrid1.Columns(4).HeaderText = "Saldo " & vbCrLf & " crédito"
                I_IvaPreparaStampe.DataGrid1.Columns(4).HeaderText = "Saldo " & vbCrLf & " crédito"  '@
                I_IvaPreparaStampe.DataGrid1.Columns(5).HeaderText = "Depósito"
                I_IvaPreparaStampe.DataGrid1.Columns(6).HeaderText = "Data " & vbCrLf & " Vers."
                I_IvaPreparaStampe.DataGrid1.Columns(6).HeaderText = "Data " & vbCrLf & " Vers."  '@

            Case "FR"
                I_IvaPreparaStampe.DataGrid1.Columns(1).HeaderText = "Description"
                ' The French column 4 puts créditeur on the second line, while ES and PO place
                ' Crédito or crédito there after Saldo.
                I_IvaPreparaStampe.DataGrid1.Columns(4).HeaderText = "Solde " & vbCrLf & " créditeur"
                I_IvaPreparaStampe.DataGrid1.Columns(4).HeaderText = "Solde " & vbCrLf & " créditeur"  '@
                I_IvaPreparaStampe.DataGrid1.Columns(5).HeaderText = "Dépôt"
                I_IvaPreparaStampe.DataGrid1.Columns(6).HeaderText = "Date " & vbCrLf & " payment"
                I_IvaPreparaStampe.DataGrid1.Columns(6).HeaderText = "Date " & vbCrLf & " payment"  '@

            Case Else
                I_IvaPreparaStampe.DataGrid1.Columns(1).HeaderText = "Descrizione"
                ' Two no-break spaces come before the line break here, unlike the single one used
                ' in the other Italian headers.
                I_IvaPreparaStampe.DataGrid1.Columns(4).HeaderText = "Saldo " & ChrW(160) & ChrW(160) & vbCrLf & " " & ChrW(160) & "Credito"
                I_IvaPreparaStampe.DataGrid1.Columns(4).HeaderText = "Saldo " & ChrW(160) & ChrW(160) & vbCrLf & " " & ChrW(160) & "Credito"  '@
                I_IvaPreparaStampe.DataGrid1.Columns(5).HeaderText = "Versamento"
                ' The Italian column 6 uses one no-break space on each side of the break, the same
                ' padding as the English header for this column.
                I_IvaPreparaStampe.DataGrid1.Columns(6).HeaderText = "Data " & ChrW(160) & vbCrLf & " " & ChrW(160) & "Vers."
                I_IvaPreparaStampe.DataGrid1.Columns(6).HeaderText = "Data " & ChrW(160) & vbCrLf & " " & ChrW(160) & "Vers."  '@
        End Select
    End Sub


    ''' <summary>
    ''' Only column 10 of DataGrid1 on Iva_Visualizza is translated. Every other column keeps its
    ''' existing header in all languages.
    ''' </summary>
    Public Sub TraduciFormDataGrid_Iva_Visualizza()
        ' Only one column is written here. An error on index 10, for example on a grid with fewer
        ' than eleven columns, leaves this grid exactly as it was.
        On Error Resume Next
        Dim NuForm As String = "Iva_Visualizza"

        If TreatForms.IsLd(NuForm) = False Then
            Exit Sub
        End If

        Select Case Id_LinguaClient
            Case "EN"
                ' The English text has no space after Tot., like the Italian Tot.Fattura, while
                ' ES, PO and FR put a space after the abbreviation.
                Iva_Visualizza.DataGrid1.Columns(10).HeaderText = "Tot.Invoice"

            Case "ES"
                Iva_Visualizza.DataGrid1.Columns(10).HeaderText = "Tot. Factura"

            Case "PO"
                Iva_Visualizza.DataGrid1.Columns(10).HeaderText = "Tot. Fatura"

            Case "FR"
                Iva_Visualizza.DataGrid1.Columns(10).HeaderText = "Tot. Facturer"

            Case Else
                Iva_Visualizza.DataGrid1.Columns(10).HeaderText = "Tot.Fattura"
        End Select
    End Sub


    ''' <summary>
    ''' Sets columns 1, 2, 3, 5, 10, 11 and 13 of DataGrid1 on Iva_Visualizza_Dettagli. Columns 4, 6
    ''' to 9 and 12 keep their existing headers.
    ''' </summary>
    Public Sub TraduciFormDataGrid_Iva_Visualizza_Dettagli()
        On Error Resume Next
        Dim NuForm As String = "Iva_Visualizza_Dettagli"

        If TreatForms.IsLd(NuForm) = False Then
            Exit Sub
        End If

        ' Each branch writes columns 1, 10, 11 and 13 first and then 2, 3 and 5. The split has no
        ' effect on the result, because every index is written once per branch.
        Select Case Id_LinguaClient
            Case "EN"
                Iva_Visualizza_Dettagli.DataGrid1.Columns(1).HeaderText = "Kind"
                Iva_Visualizza_Dettagli.DataGrid1.Columns(10).HeaderText = "Currency"
                Iva_Visualizza_Dettagli.DataGrid1.Columns(11).HeaderText = "Branch"
                Iva_Visualizza_Dettagli.DataGrid1.Columns(13).HeaderText = "Project"

                Iva_Visualizza_Dettagli.DataGrid1.Columns(2).HeaderText = "Date"
                ' Column 3 receives Prot. in all five branches, so a language change rewrites it
                ' with the same text.
                Iva_Visualizza_Dettagli.DataGrid1.Columns(3).HeaderText = "Prot."
                ' Column 5's invoice-number header differs in every language: Inv. Nr., N Factura,
                ' N Invoice, N facture and, in Italian, N.Fatt.
                Iva_Visualizza_Dettagli.DataGrid1.Columns(5).HeaderText = "Inv. Nr."

                ' Each language branch returns here. Any code later added after End Select would
                ' run only for the Italian branch.
                Exit Sub

            Case "ES"
                Iva_Visualizza_Dettagli.DataGrid1.Columns(1).HeaderText = "Tipo"
                Iva_Visualizza_Dettagli.DataGrid1.Columns(10).HeaderText = "Moneda"
                Iva_Visualizza_Dettagli.DataGrid1.Columns(11).HeaderText = "Rama"
                Iva_Visualizza_Dettagli.DataGrid1.Columns(13).HeaderText = "Proyecto"

                Iva_Visualizza_Dettagli.DataGrid1.Columns(2).HeaderText = "Fecha"
                Iva_Visualizza_Dettagli.DataGrid1.Columns(3).HeaderText = "Prot."
                Iva_Visualizza_Dettagli.DataGrid1.Columns(5).HeaderText = "N Factura"
                Exit Sub

            Case "PO"
                Iva_Visualizza_Dettagli.DataGrid1.Columns(1).HeaderText = "Tipo"
                Iva_Visualizza_Dettagli.DataGrid1.Columns(10).HeaderText = "Moeda"
                Iva_Visualizza_Dettagli.DataGrid1.Columns(11).HeaderText = "Filial"
                Iva_Visualizza_Dettagli.DataGrid1.Columns(13).HeaderText = "Projeto"

                Iva_Visualizza_Dettagli.DataGrid1.Columns(2).HeaderText = "Data"
                Iva_Visualizza_Dettagli.DataGrid1.Columns(3).HeaderText = "Prot."
                Iva_Visualizza_Dettagli.DataGrid1.Columns(5).HeaderText = "N Invoice"
                Exit Sub

            Case "FR"
                ' French writes Types in the plural for column 1, while ES, PO and Italian all use
                ' Tipo.
                Iva_Visualizza_Dettagli.DataGrid1.Columns(1).HeaderText = "Types"
                Iva_Visualizza_Dettagli.DataGrid1.Columns(10).HeaderText = "Monnaie"
                Iva_Visualizza_Dettagli.DataGrid1.Columns(11).HeaderText = "Branche"
                Iva_Visualizza_Dettagli.DataGrid1.Columns(13).HeaderText = "Projet"

                Iva_Visualizza_Dettagli.DataGrid1.Columns(2).HeaderText = "Date"
                Iva_Visualizza_Dettagli.DataGrid1.Columns(3).HeaderText = "Prot."
                Iva_Visualizza_Dettagli.DataGrid1.Columns(5).HeaderText = "N facture"
                Exit Sub

            ' The fallback has no Exit Sub, but it reaches End Sub right after End Select, so it
            ' currently ends the same way as the other four branches.
            Case Else
                Iva_Visualizza_Dettagli.DataGrid1.Columns(1).HeaderText = "Tipo"
                Iva_Visualizza_Dettagli.DataGrid1.Columns(10).HeaderText = "Valuta"
                Iva_Visualizza_Dettagli.DataGrid1.Columns(11).HeaderText = "Sede"
                Iva_Visualizza_Dettagli.DataGrid1.Columns(13).HeaderText = "Progetto"

                Iva_Visualizza_Dettagli.DataGrid1.Columns(2).HeaderText = "Data"
                Iva_Visualizza_Dettagli.DataGrid1.Columns(3).HeaderText = "Prot."
                ' As in every branch of this sub, column 5 is the last one written. Columns 4, 6
                ' to 9 and 12 are never touched here.
                Iva_Visualizza_Dettagli.DataGrid1.Columns(5).HeaderText = "N.Fatt."
        End Select
    End Sub

#End Region
End Module
