' Rewrites the display text of rows in several accounting reference tables by sending one literal
' SQL UPDATE string per target row to cn.Execute, in a single straight sequence with no loop,
' parameters or branching. On Error Resume Next is in force for the whole method, so when a call
' raises an error, control moves on to the next call and the remaining statements still run.
' GruppicogeRiclCee rows are picked by a numeric group id together with a dotted text code, while
' the other tables are picked by one numeric key each. No result of cn.Execute is kept and nothing
' is returned, so a key that matches no row goes unnoticed.
Imports ADODB
Partial Class Dialog
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets fixed Italian display text on reference rows in seven tables: GruppicogeRiclCee,
    ''' Tipoanagrafica, TabellaContiUtili, TabellaContiUtiliContributi,
    ''' TabellaContiUtiliTransfersHq, IvaTipoTrattamento and AreeBilanci. Only the label columns are
    ''' written. Keys and codes appear only in WHERE clauses, so rows that refer to these keys stay
    ''' linked to the same rows. Every SET writes a constant, so running the method again gives the
    ''' same result. No two statements target the same row, so the order of the statements does not
    ''' affect the result.
    ''' </summary>
    Private Sub TraduciBilCeeIta()
        'TRADUCO ANCHE I NOMI DELLE VOCI COGE
        On Error Resume Next
        ' Every GruppicogeRiclCee statement filters on both IDMacroContiCoge and IdCodice because
        ' the same code recurs under different groups. For example, 'A.' gets the members'
        ' receivables heading under 3, net equity under 2 and production value under 1. Without
        ' the IDMacroContiCoge condition, the last statement run for a code would overwrite all
        ' rows with that code.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Crediti  verso soci per versamenti ancora dovuti' where IDMacroContiCoge =3 AND IdCodice ='A.'")
        ' Each UPDATE sets every row that matches both conditions, not just the first. If two rows
        ' shared group 3 and code 'A.I', both would receive this text. If none match, the
        ' statement still completes without changing anything and raises no error, so On Error
        ' Resume Next plays no part in that case.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Crediti  verso soci per vers.ti ancora dovuti (già richiamati)' where IDMacroContiCoge =3 AND IdCodice ='A.I'")
        ' 'A.I' and 'A.II' are children of 'A.', formed by adding a Roman-numeral segment. Each
        ' code is its own row, so parent and child texts are written separately and no label is
        ' derived from another.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Crediti  verso soci (non ancora richiamati)' where IDMacroContiCoge =3 AND IdCodice ='A.II'")
        ' Group 3 codes under 'B.' nest up to six segments: letter, Roman numeral, Arabic number,
        ' lowercase letter, Roman numeral and a final digit, as in 'B.III.2.d.I.1'. Every level
        ' that should show text needs its own statement.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Immobilizzazioni' where IDMacroContiCoge =3 AND IdCodice ='B.'")
        ' Each SQL statement is a VB string in double quotes, with the label inside single quotes.
        ' A double quote inside a label would end the VB string itself and would have to be
        ' written as two double quotes.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Immobilizzazioni Immateriali' where IDMacroContiCoge =3 AND IdCodice ='B.I'")
        ' IDMacroContiCoge is compared to a bare number and IdCodice to a quoted string. Written
        ' unquoted, a code such as 'B.II' would not parse as an SQL value, and the statement would
        ' fail.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Immobilizzazioni materiali' where IDMacroContiCoge =3 AND IdCodice ='B.II'")
        ' The match on IdCodice is exact equality, not a prefix match. So this statement touches
        ' only the row whose code is exactly 'B.III', not the 'B.III.' children below it.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Immobilizzazioni finanziarie' where IDMacroContiCoge =3 AND IdCodice ='B.III'")
        ' Per the labels, the lowercase letters under 'B.III.1' split holdings by type of company:
        ' a for controlled, b for associated, c for other companies.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Partecipazioni' where IDMacroContiCoge =3 AND IdCodice ='B.III.1'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Partecipazioni in imprese controllate' where IDMacroContiCoge =3 AND IdCodice ='B.III.1.a'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Partecipazioni in imprese collegate' where IDMacroContiCoge =3 AND IdCodice ='B.III.1.b'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Partecipazioni in altre imprese' where IDMacroContiCoge =3 AND IdCodice ='B.III.1.c'")
        ' From 'B.III.2' on, each label repeats the parent's 'Immobilizzazioni finanziarie - '
        ' prefix as literal text. Nothing joins parent and child text, so renaming the parent here
        ' leaves every child literal as it was.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Immobilizzazioni finanziarie - Crediti' where IDMacroContiCoge =3 AND IdCodice ='B.III.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Immobilizzazioni finanziarie - Crediti verso imprese controllate' where IDMacroContiCoge =3 AND IdCodice ='B.III.2.a'")
        ' A trailing '.I' or '.II' marks amounts due within or beyond 12 months, per the labels.
        ' For example, 'B.III.2.a.I' reads 'entro 12 mesi' and 'B.III.2.a.II' reads 'oltre 12
        ' mesi'.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Immobilizzazioni finanziarie - Crediti verso imprese controllate (esigibili entro 12 mesi)' where IDMacroContiCoge =3 AND IdCodice ='B.III.2.a.I'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Immobilizzazioni finanziarie - Crediti verso imprese controllate (esigibili oltre 12 mesi)' where IDMacroContiCoge =3 AND IdCodice ='B.III.2.a.II'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Immobilizzazioni finanziarie - Crediti verso imprese collegate' where IDMacroContiCoge =3 AND IdCodice ='B.III.2.b'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Immobilizzazioni finanziarie - Crediti verso imprese collegate (esigibili entro 12 mesi)' where IDMacroContiCoge =3 AND IdCodice ='B.III.2.b.I'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Immobilizzazioni finanziarie - Crediti verso imprese collegate (esigibili oltre 12 mesi)' where IDMacroContiCoge =3 AND IdCodice ='B.III.2.b.II'")
        ' Here the letter c means controlling companies, per the label, while under 'B.III.1' the
        ' same letter meant other companies. A letter segment has no fixed meaning across
        ' branches.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Immobilizzazioni finanziarie - Crediti verso controllanti' where IDMacroContiCoge =3 AND IdCodice ='B.III.2.c'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Immobilizzazioni finanziarie - Crediti verso controllanti (esigibili entro 12 mesi)' where IDMacroContiCoge =3 AND IdCodice ='B.III.2.c.I'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Immobilizzazioni finanziarie - Crediti verso controllanti (esigibili oltre 12 mesi)' where IDMacroContiCoge =3 AND IdCodice ='B.III.2.c.II'")
        ' 'B.III.2.d' is the only branch of 'B.III.2' with a further split. Its children add a
        ' digit after the term numeral, so these codes have six segments.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Immobilizzazioni finanziarie - Crediti verso altri' where IDMacroContiCoge =3 AND IdCodice ='B.III.2.d'")
        ' The final digit 1, 2 or 3 ends the label in HQ, Loco or Mix. No statement sets
        ' 'B.III.2.d.I' or 'B.III.2.d.II' themselves, so those intermediate rows keep whatever
        ' text they hold.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Immobilizzazioni finanziarie - Crediti verso altri (esigibili entro 12 mesi) HQ' where IDMacroContiCoge =3 AND IdCodice ='B.III.2.d.I.1'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Immobilizzazioni finanziarie - Crediti verso altri (esigibili entro 12 mesi) Loco' where IDMacroContiCoge =3 AND IdCodice ='B.III.2.d.I.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Immobilizzazioni finanziarie - Crediti verso altri (esigibili entro 12 mesi) Mix' where IDMacroContiCoge =3 AND IdCodice ='B.III.2.d.I.3'")
        ' The '.II.' codes mirror the '.I.' set above, with 'oltre' in place of 'entro'. For
        ' example, 'B.III.2.d.I.2' and 'B.III.2.d.II.2' both end in Loco.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Immobilizzazioni finanziarie - Crediti verso altri (esigibili oltre 12 mesi) HQ' where IDMacroContiCoge =3 AND IdCodice ='B.III.2.d.II.1'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Immobilizzazioni finanziarie - Crediti verso altri (esigibili oltre 12 mesi) Loco' where IDMacroContiCoge =3 AND IdCodice ='B.III.2.d.II.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Immobilizzazioni finanziarie - Crediti verso altri (esigibili oltre 12 mesi) Mix' where IDMacroContiCoge =3 AND IdCodice ='B.III.2.d.II.3'")
        ' 'B.III.3' and 'B.III.4' have no deeper codes set by this method, so among the rows
        ' written here both are leaves.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Immobilizzazioni finanziarie - Altri titoli' where IDMacroContiCoge =3 AND IdCodice ='B.III.3'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Immobilizzazioni finanziarie - Azioni proprie' where IDMacroContiCoge =3 AND IdCodice ='B.III.4'")
        ' Per the labels, the current-assets block 'C.' splits into four Roman-numbered
        ' sub-blocks: C.I inventories, C.II receivables, C.III financial assets that are not
        ' fixed, and C.IV cash.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Attivo circolante (Magazzino, Crediti e Liquidità)' where IDMacroContiCoge =3 AND IdCodice ='C.'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Rimanenze' where IDMacroContiCoge =3 AND IdCodice ='C.I'")
        ' Inventory codes use a single Arabic digit, 1 to 5, with no term or location split,
        ' unlike the receivables that follow.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Rimanenze - Materie prime, sussidiarie e di consumo' where IDMacroContiCoge =3 AND IdCodice ='C.I.1'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Rimanenze - Prodotti in corso di lavorazione e semilavorati' where IDMacroContiCoge =3 AND IdCodice ='C.I.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Rimanenze - Lavori in corso su ordinazioni' where IDMacroContiCoge =3 AND IdCodice ='C.I.3'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Rimanenze - Prodotti finiti e merci' where IDMacroContiCoge =3 AND IdCodice ='C.I.4'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Rimanenze - Acconti' where IDMacroContiCoge =3 AND IdCodice ='C.I.5'")
        ' Receivables follow two patterns. 'C.II.1' to 'C.II.4' split only by term with '.I' and
        ' '.II', while 'C.II.5' also adds location digits.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Crediti' where IDMacroContiCoge =3 AND IdCodice ='C.II'")
        ' The customer branch receives three rows of text: the heading 'C.II.1' and its two term
        ' children.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Crediti verso clienti' where IDMacroContiCoge =3 AND IdCodice ='C.II.1'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Crediti verso clienti (esigibili entro 12 mesi)' where IDMacroContiCoge =3 AND IdCodice ='C.II.1.I'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Crediti verso clienti (esigibili oltre 12 mesi)' where IDMacroContiCoge =3 AND IdCodice ='C.II.1.II'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Crediti verso imprese controllate' where IDMacroContiCoge =3 AND IdCodice ='C.II.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Crediti verso imprese controllate (esigibili entro 12 mesi)' where IDMacroContiCoge =3 AND IdCodice ='C.II.2.I'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Crediti verso imprese controllate (esigibili oltre 12 mesi)' where IDMacroContiCoge =3 AND IdCodice ='C.II.2.II'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Crediti verso imprese collegate' where IDMacroContiCoge =3 AND IdCodice ='C.II.3'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Crediti verso imprese collegate (esigibili entro 12 mesi)' where IDMacroContiCoge =3 AND IdCodice ='C.II.3.I'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Crediti verso imprese collegate (esigibili oltre 12 mesi)' where IDMacroContiCoge =3 AND IdCodice ='C.II.3.II'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Crediti verso controllanti' where IDMacroContiCoge =3 AND IdCodice ='C.II.4'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Crediti verso controllanti (esigibili entro 12 mesi)' where IDMacroContiCoge =3 AND IdCodice ='C.II.4.I'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Crediti verso controllanti (esigibili oltre 12 mesi)' where IDMacroContiCoge =3 AND IdCodice ='C.II.4.II'")
        ' The heading row 'C.II.5' still receives text, even though the note below concerns its
        ' children. Headings and children are updated by separate statements.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Crediti verso altri' where IDMacroContiCoge =3 AND IdCodice ='C.II.5'")
        'i sottoconti del gruppo C.II.5 non hanno più alcuna valenza poichè i crediti verso Donor vengono inseriti nella suddivisione del GruppoC.II.1
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Crediti verso altri (esigibili entro 12 mesi) Disp Progetti' where IDMacroContiCoge =3 AND IdCodice ='C.II.5.01.3'")
        ' 'C.II.5.01.3' and 'C.II.5.02.3' use two-digit middle segments. They are therefore
        ' different strings from the '.I.' and '.II.' codes beside them, and no statement for
        ' those codes reaches these rows.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Crediti verso altri (esigibili entro 12 mesi) Contratti' where IDMacroContiCoge =3 AND IdCodice ='C.II.5.02.3'")
        ' The 'C.II.5.I.n' and 'C.II.5.II.n' rows use the same term-then-location layout as
        ' 'B.III.2.d', with 1, 2 and 3 ending in HQ, Loco and Mix.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Crediti verso altri (esigibili entro 12 mesi) HQ' where IDMacroContiCoge =3 AND IdCodice ='C.II.5.I.1'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Crediti verso altri (esigibili entro 12 mesi) Loco' where IDMacroContiCoge =3 AND IdCodice ='C.II.5.I.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Crediti verso altri (esigibili entro 12 mesi) Mix' where IDMacroContiCoge =3 AND IdCodice ='C.II.5.I.3'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Crediti verso altri (esigibili oltre 12 mesi) HQ' where IDMacroContiCoge =3 AND IdCodice ='C.II.5.II.1'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Crediti verso altri (esigibili oltre 12 mesi) Loco' where IDMacroContiCoge =3 AND IdCodice ='C.II.5.II.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Crediti verso altri (esigibili oltre 12 mesi) Mix' where IDMacroContiCoge =3 AND IdCodice ='C.II.5.II.3'")
        ' Labels under 'C.III' shorten the heading to 'immobilizz.' and repeat it before each
        ' child text. The abbreviation is part of the stored string.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Attività finanziarie che non costituiscono immobilizz.' where IDMacroContiCoge =3 AND IdCodice ='C.III'")
        ' 'C.III.1' to 'C.III.5' use single Arabic digits with no term split. The five labels
        ' differ only after the dash.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Attività finanziarie che non costituiscono immobilizz. - Partecipazioni in imprese controllate' where IDMacroContiCoge =3 AND IdCodice ='C.III.1'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Attività finanziarie che non costituiscono immobilizz. -Partecipazioni in imprese collegate' where IDMacroContiCoge =3 AND IdCodice ='C.III.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Attività finanziarie che non costituiscono immobilizz. - Altre partecipazioni' where IDMacroContiCoge =3 AND IdCodice ='C.III.3'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Attività finanziarie che non costituiscono immobilizz. - Azioni proprie' where IDMacroContiCoge =3 AND IdCodice ='C.III.4'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Attività finanziarie che non costituiscono immobilizz. - Altri titoli' where IDMacroContiCoge =3 AND IdCodice ='C.III.5'")
        ' 'C.IV' is the cash heading. Its leaf codes carry two numeric segments after the Roman
        ' numeral: the first gives the kind of holding, the second the location.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Disponibilità liquide' where IDMacroContiCoge =3 AND IdCodice ='C.IV'")
        ' Under 'C.IV' the labels use the last segment to separate Italia (.1) from Loco (.2). For
        ' example, 'C.IV.1.1' and 'C.IV.1.2' are both bank deposits. The middle codes 'C.IV.1',
        ' 'C.IV.2' and 'C.IV.3' get no text from this method.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Disponibilità liquide Italia - Depositi bancari e postali' where IDMacroContiCoge =3 AND IdCodice ='C.IV.1.1'")
        ' Each kind is set as a .1 then .2 pair: per the labels, 1 is deposits, 2 cheques and 3
        ' cash on hand. So 'C.IV.2.2' reads as Loco cheques.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Disponibilità liquide Loco - Depositi bancari e postali' where IDMacroContiCoge =3 AND IdCodice ='C.IV.1.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Disponibilità liquide Italia - Assegni' where IDMacroContiCoge =3 AND IdCodice ='C.IV.2.1'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Disponibilità liquide Loco - Assegni' where IDMacroContiCoge =3 AND IdCodice ='C.IV.2.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Disponibilità liquide Italia - Denaro e valori in cassa' where IDMacroContiCoge =3 AND IdCodice ='C.IV.3.1'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Disponibilità liquide Loco - Denaro e valori in cassa' where IDMacroContiCoge =3 AND IdCodice ='C.IV.3.2'")
        ' Under group 3 this method sets codes starting 'A.', 'B.', 'C.' and 'E.'. No statement
        ' here sets a 'D.' code under group 3.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Ratei e risconti attivi' where IDMacroContiCoge =3 AND IdCodice ='E.'")
        ' 'E.I' and 'E.II' split accrued items into general ones and a loan discount. Group 2 ends
        ' with the same two codes, where 'E.II' carries a premium label instead.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Ratei e risconti attivi vari' where IDMacroContiCoge =3 AND IdCodice ='E.I'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Ratei e risconti attivi - Disaggio su prestiti' where IDMacroContiCoge =3 AND IdCodice ='E.II'")
        ' From here on, IDMacroContiCoge 2 receives the equity and liabilities headings. It reuses
        ' the letter codes 'A.' to 'E.' already labelled under 3 for the assets. The pairing with
        ' the group id is what keeps the two sides apart.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Patrimonio netto' where IDMacroContiCoge =2 AND IdCodice ='A.'")
        ' Under group 2, 'A.I' to 'A.IX' each carry one equity item. Every label repeats
        ' 'Patrimonio netto - ' as literal text rather than building it from the parent 'A.' row.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Patrimonio netto - Fondo di dotazione' where IDMacroContiCoge =2 AND IdCodice ='A.I'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Patrimonio netto - Riserva da sovrapprezzo delle azioni' where IDMacroContiCoge =2 AND IdCodice ='A.II'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Patrimonio netto - Riserva di rivalutazione' where IDMacroContiCoge =2 AND IdCodice ='A.III'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Patrimonio netto - Riserva legale' where IDMacroContiCoge =2 AND IdCodice ='A.IV'")
        ' IdCodice is compared as text, not as a Roman numeral. 'A.IX' and 'A.V' are unrelated
        ' strings, and the statements follow the stored text order rather than numeric order. This
        ' does not change the outcome, because each statement sets its own row.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Patrimonio netto - Utile (perdita) di esercizio' where IDMacroContiCoge =2 AND IdCodice ='A.IX'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Patrimonio netto - Riserva per azioni proprie in portafoglio' where IDMacroContiCoge =2 AND IdCodice ='A.V'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Patrimonio netto - Riserve statutarie' where IDMacroContiCoge =2 AND IdCodice ='A.VI'")
        ' 'A.VII' is the only equity item with children. 'A.VII.1' to 'A.VII.3' add an Arabic
        ' digit after the Roman numeral.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Patrimonio netto - Altre riserve (distintamente indicate)' where IDMacroContiCoge =2 AND IdCodice ='A.VII'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Patrimonio netto - Riserve Straordinarie' where IDMacroContiCoge =2 AND IdCodice ='A.VII.1'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Patrimonio netto - Versamenti in conto Capitale' where IDMacroContiCoge =2 AND IdCodice ='A.VII.2'")
        ' An apostrophe inside a label is written as a backtick. A plain single quote would end
        ' the SQL string literal early, so the statement would fail. The failure would be skipped
        ' silently and the row would keep its old text. To store a real apostrophe, it would have
        ' to be doubled inside the literal.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Patrimonio netto - Fondi di riserve in sospensione d`imposta' where IDMacroContiCoge =2 AND IdCodice ='A.VII.3'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Patrimonio netto - Utili (perdite) portati a nuovo' where IDMacroContiCoge =2 AND IdCodice ='A.VIII'")
        ' Provisions under group 2 reuse code 'B.', which under group 3 holds fixed assets. The
        ' group id 2 in this WHERE is what sends this text to the provisions row.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Fondi per rischi e oneri' where IDMacroContiCoge =2 AND IdCodice ='B.'")
        ' 'B.I' to 'B.IV' have no deeper codes set here, so each is a leaf under the provisions
        ' heading.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Fondi per rischi e oneri - Fondi di trattamento di quiescenza e obblighi simili' where IDMacroContiCoge =2 AND IdCodice ='B.I'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Fondi per rischi e oneri - Fondi per imposte' where IDMacroContiCoge =2 AND IdCodice ='B.II'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Fondi per rischi e oneri - Altri' where IDMacroContiCoge =2 AND IdCodice ='B.III'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Fondi per rischi e oneri - Fondi vincolati ai progetti' where IDMacroContiCoge =2 AND IdCodice ='B.IV'")
        'MANCA GRUPPO C
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Trattamento di fine rapporto di lavoro dipendente HQ' where IDMacroContiCoge =2 AND IdCodice ='C.I.1'")
        ' The three severance rows share the stem 'C.I.' and differ only in the last digit, which
        ' ends the label in HQ, Loco or Mix.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Trattamento di fine rapporto di lavoro dipendente Loco' where IDMacroContiCoge =2 AND IdCodice ='C.I.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Trattamento di fine rapporto di lavoro dipendente Mix' where IDMacroContiCoge =2 AND IdCodice ='C.I.3'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti' where IDMacroContiCoge =2 AND IdCodice ='D.'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Obbligazioni' where IDMacroContiCoge =2 AND IdCodice ='D.I'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Obbligazioni (esigibili entro 12 mesi)' where IDMacroContiCoge =2 AND IdCodice ='D.I.I'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Obbligazioni (esigibili oltre 12 mesi)' where IDMacroContiCoge =2 AND IdCodice ='D.I.II'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Obbligazioni convertibili' where IDMacroContiCoge =2 AND IdCodice ='D.II'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Obbligazioni convertibili (esigibili entro 12 mesi)' where IDMacroContiCoge =2 AND IdCodice ='D.II.I'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Obbligazioni convertibili (esigibili oltre 12 mesi)' where IDMacroContiCoge =2 AND IdCodice ='D.II.II'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti -Debiti  verso banche' where IDMacroContiCoge =2 AND IdCodice ='D.III'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Debiti verso banche (esigibili entro 12 mesi)' where IDMacroContiCoge =2 AND IdCodice ='D.III.I'")
        ' Only this long-term bank row adds ' - MUTUI' to its label. Its within-term sibling
        ' 'D.III.I' has no such suffix.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Debiti verso banche (esigibili oltre 12 mesi) - MUTUI' where IDMacroContiCoge =2 AND IdCodice ='D.III.II'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Debiti verso altri finanziatori' where IDMacroContiCoge =2 AND IdCodice ='D.IV'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Debiti verso altri finanziatori (esigibili entro 12 mesi) HQ' where IDMacroContiCoge =2 AND IdCodice ='D.IV.I.1'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Debiti verso altri finanziatori (esigibili entro 12 mesi) Loco' where IDMacroContiCoge =2 AND IdCodice ='D.IV.I.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Debiti verso altri finanziatori (esigibili entro 12 mesi) Mix' where IDMacroContiCoge =2 AND IdCodice ='D.IV.I.3'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Debiti verso altri finanziatori (esigibili oltre 12 mesi) HQ' where IDMacroContiCoge =2 AND IdCodice ='D.IV.II.1'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Debiti verso altri finanziatori (esigibili oltre 12 mesi) Loco' where IDMacroContiCoge =2 AND IdCodice ='D.IV.II.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Debiti verso altri finanziatori (esigibili oltre 12 mesi) Mix' where IDMacroContiCoge =2 AND IdCodice ='D.IV.II.3'")
        ' 'D.IX' is set between 'D.IV' and 'D.V', while 'D.VIII' and 'D.X' come further down.
        ' Reading this list in Roman order will not lead to it.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Debiti verso imprese collegate' where IDMacroContiCoge =2 AND IdCodice ='D.IX'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Debiti verso imprese collegate (esigibili entro 12 mesi)' where IDMacroContiCoge =2 AND IdCodice ='D.IX.I'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Debiti verso imprese collegate (esigibili oltre 12 mesi)' where IDMacroContiCoge =2 AND IdCodice ='D.IX.II'")
        ' The advance-payment labels shorten the term text to '(entro 12 mesi)' and '(oltre 12
        ' mesi)', without the word 'esigibili' used by the other debt items.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Acconti ricevuti' where IDMacroContiCoge =2 AND IdCodice ='D.V'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Acconti ricevuti (entro 12 mesi) HQ' where IDMacroContiCoge =2 AND IdCodice ='D.V.I.1'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Acconti ricevuti (entro 12 mesi) Loco' where IDMacroContiCoge =2 AND IdCodice ='D.V.I.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Acconti ricevuti (entro 12 mesi) Mix' where IDMacroContiCoge =2 AND IdCodice ='D.V.I.3'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Acconti ricevuti (oltre 12 mesi) HQ' where IDMacroContiCoge =2 AND IdCodice ='D.V.II.1'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Acconti ricevuti (oltre 12 mesi) Loco' where IDMacroContiCoge =2 AND IdCodice ='D.V.II.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Acconti ricevuti (oltre 12 mesi) Mix' where IDMacroContiCoge =2 AND IdCodice ='D.V.II.3'")
        ' 'D.VI' has the same layout as 'D.IV' and 'D.V': a heading row plus six leaves, two terms
        ' times three locations.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Debiti verso fornitori' where IDMacroContiCoge =2 AND IdCodice ='D.VI'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Debiti verso fornitori (esigibili entro 12 mesi) HQ' where IDMacroContiCoge =2 AND IdCodice ='D.VI.I.1'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Debiti verso fornitori (esigibili entro 12 mesi) Loco' where IDMacroContiCoge =2 AND IdCodice ='D.VI.I.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Debiti verso fornitori (esigibili entro 12 mesi) Mix' where IDMacroContiCoge =2 AND IdCodice ='D.VI.I.3'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Debiti verso fornitori (esigibili oltre 12 mesi) HQ' where IDMacroContiCoge =2 AND IdCodice ='D.VI.II.1'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Debiti verso fornitori (esigibili oltre 12 mesi) Loco' where IDMacroContiCoge =2 AND IdCodice ='D.VI.II.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Debiti verso fornitori (esigibili oltre 12 mesi) Mix' where IDMacroContiCoge =2 AND IdCodice ='D.VI.II.3'")
        ' 'D.VII' and 'D.VIII' split by term only, so each has two leaves and no location digit.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Debiti rappresentati titoli di credito' where IDMacroContiCoge =2 AND IdCodice ='D.VII'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Debiti rappresentati titoli di credito (esigibili entro 12 mesi)' where IDMacroContiCoge =2 AND IdCodice ='D.VII.I'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Debiti rappresentati titoli di credito (esigibili oltre 12 mesi)' where IDMacroContiCoge =2 AND IdCodice ='D.VII.II'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Debiti verso imprese controllate' where IDMacroContiCoge =2 AND IdCodice ='D.VIII'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Debiti verso imprese controllate (esigibili entro 12 mesi)' where IDMacroContiCoge =2 AND IdCodice ='D.VIII.I'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Debiti verso imprese controllate (esigibili oltre 12 mesi)' where IDMacroContiCoge =2 AND IdCodice ='D.VIII.II'")
        ' 'D.X' mirrors 'D.VIII' for controlling companies, with the same two term leaves.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Debiti verso controllanti' where IDMacroContiCoge =2 AND IdCodice ='D.X'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Debiti verso controllanti (esigibili entro 12 mesi)' where IDMacroContiCoge =2 AND IdCodice ='D.X.I'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Debiti verso controllanti (esigibili oltre 12 mesi)' where IDMacroContiCoge =2 AND IdCodice ='D.X.II'")
        ' 'D.XI' to 'D.XIII' return to the six-leaf layout with location digits.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Debiti tributari' where IDMacroContiCoge =2 AND IdCodice ='D.XI'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Debiti tributari (esigibili entro 12 mesi) HQ' where IDMacroContiCoge =2 AND IdCodice ='D.XI.I.1'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Debiti tributari (esigibili entro 12 mesi) Loco' where IDMacroContiCoge =2 AND IdCodice ='D.XI.I.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Debiti tributari (esigibili entro 12 mesi) Mix' where IDMacroContiCoge =2 AND IdCodice ='D.XI.I.3'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Debiti tributari (esigibili oltre 12 mesi) HQ' where IDMacroContiCoge =2 AND IdCodice ='D.XI.II.1'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Debiti tributari (esigibili oltre 12 mesi) Loco' where IDMacroContiCoge =2 AND IdCodice ='D.XI.II.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Debiti tributari (esigibili oltre 12 mesi) Mix' where IDMacroContiCoge =2 AND IdCodice ='D.XI.II.3'")
        ' The social-security labels shorten '12 mesi' to '12 m.', and the stored text keeps the
        ' abbreviation. Labels in this branch are therefore worded differently from their
        ' siblings.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Debiti v/istituti di previd. e di sicur. sociale' where IDMacroContiCoge =2 AND IdCodice ='D.XII'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Debiti v/istituti di previd. e di sicur. sociale (esigibili entro 12 m.) HQ' where IDMacroContiCoge =2 AND IdCodice ='D.XII.I.1'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Debiti v/istituti di previd. e di sicur. sociale (esigibili entro 12 m.) Loco' where IDMacroContiCoge =2 AND IdCodice ='D.XII.I.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Debiti v/istituti di previd. e di sicur. sociale (esigibili entro 12 m.) Mix' where IDMacroContiCoge =2 AND IdCodice ='D.XII.I.3'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Debiti v/istituti di previd. e di sicur. sociale (esigibili oltre 12 m.) HQ' where IDMacroContiCoge =2 AND IdCodice ='D.XII.II.1'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Debiti v/istituti di previd. e di sicur. sociale (esigibili oltre 12 m.) Loco' where IDMacroContiCoge =2 AND IdCodice ='D.XII.II.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debiti - Debiti v/istituti di previd. e di sicur. sociale (esigibili oltre 12 m.) Mix' where IDMacroContiCoge =2 AND IdCodice ='D.XII.II.3'")
        ' 'D.XIII' and its leaves begin with 'Altri debiti' rather than the 'Debiti - ' prefix
        ' that every other debt item in this block carries.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Altri debiti' where IDMacroContiCoge =2 AND IdCodice ='D.XIII'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Altri debiti (esigibili entro 12 mesi) HQ' where IDMacroContiCoge =2 AND IdCodice ='D.XIII.I.1'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Altri debiti (esigibili entro 12 mesi) Loco' where IDMacroContiCoge =2 AND IdCodice ='D.XIII.I.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Altri debiti (esigibili entro 12 mesi) Mix' where IDMacroContiCoge =2 AND IdCodice ='D.XIII.I.3'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Altri debiti (esigibili oltre 12 mesi) HQ' where IDMacroContiCoge =2 AND IdCodice ='D.XIII.II.1'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Altri debiti (esigibili oltre 12 mesi) Loco' where IDMacroContiCoge =2 AND IdCodice ='D.XIII.II.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Altri debiti (esigibili oltre 12 mesi) Mix' where IDMacroContiCoge =2 AND IdCodice ='D.XIII.II.3'")
        ' 'E.' and 'E.I' under group 2 mirror the accrual rows under group 3, with 'passivi' in
        ' place of 'attivi'.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Ratei e risconti passivi' where IDMacroContiCoge =2 AND IdCodice ='E.'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Ratei e risconti passivi vari' where IDMacroContiCoge =2 AND IdCodice ='E.I'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Ratei e risconti passivi - Aggio su prestiti' where IDMacroContiCoge =2 AND IdCodice ='E.II'")
        'EC CEE
        'A
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Totale valore della produzione (Ricavi)' where IDMacroContiCoge =1 AND IdCodice ='A.'")
        ' Revenue headings sit under IDMacroContiCoge 1. The cost, financial, value adjustment,
        ' extraordinary and result headings that follow all sit under 4, even though their codes
        ' start with B, C, D or E.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Totale valore della produzione (Ricavi) - Ricavi delle vendite e delle prestazioni' where IDMacroContiCoge =1 AND IdCodice ='A.1'")
        ' 'A.1.1' to 'A.1.9' are children of 'A.1' with one digit each. A tenth child would have
        ' the code 'A.1.10', a separate string that would need its own statement.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Proventi dei progetti' where IDMacroContiCoge =1 AND IdCodice ='A.1.1'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Proventi da donazioni da Privati' where IDMacroContiCoge =1 AND IdCodice ='A.1.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Proventi da Fund raising' where IDMacroContiCoge =1 AND IdCodice ='A.1.3'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Proventi da attività accessorie' where IDMacroContiCoge =1 AND IdCodice ='A.1.4'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Proventi Progetti Per Donazioni da Privati' where IDMacroContiCoge =1 AND IdCodice ='A.1.5'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Proventi Progetti per Apporto Partners Locali' where IDMacroContiCoge =1 AND IdCodice ='A.1.6'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Proventi Progetti Per apporto di Altri Partners' where IDMacroContiCoge =1 AND IdCodice ='A.1.7'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Proventi Progetti Per Apporto ONG' where IDMacroContiCoge =1 AND IdCodice ='A.1.8'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Progetti per Apporto Cash di Partners Loc' where IDMacroContiCoge =1 AND IdCodice ='A.1.9'")
        ' 'A.2' to 'A.5' are siblings of 'A.1' with no children set here. Each label repeats the
        ' 'Totale valore della produzione (Ricavi) - ' prefix literally.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Totale valore della produzione (Ricavi) - Variaz. delle rimanenze Prodotti finiti o semilavorati' where IDMacroContiCoge =1 AND IdCodice ='A.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Totale valore della produzione (Ricavi) - Variazione dei lavori in corso su ordinazione' where IDMacroContiCoge =1 AND IdCodice ='A.3'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Totale valore della produzione (Ricavi) - Incrementi di immo.zioni per lavori interni' where IDMacroContiCoge =1 AND IdCodice ='A.4'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Totale valore della produzione (Ricavi) - Altri ricavi e proventi' where IDMacroContiCoge =1 AND IdCodice ='A.5'")
        'B
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Costi della produzione' where IDMacroContiCoge =4 AND IdCodice ='B.'")
        ' 'B.01' is the only code set below 'B.06' in this group. No statement sets 'B.02' to
        ' 'B.05'.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Spese Per la Realizzazione dei Progetti' where IDMacroContiCoge =4 AND IdCodice ='B.01'")
        ' Cost codes use two-digit numbers such as 'B.06' and 'B.09'. A code written as 'B.6' is a
        ' different string and would not reach these rows.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Costi della produzione - Per materie prime, sussidiarie, di consumo e di merci' where IDMacroContiCoge =4 AND IdCodice ='B.06'")
        ' 'B.07' and 'B.08' have no child codes set here, unlike 'B.09' and 'B.10', which split by
        ' lowercase letter.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Costi della produzione - Per servizi' where IDMacroContiCoge =4 AND IdCodice ='B.07'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Costi della produzione - Per godimento di beni di terzi' where IDMacroContiCoge =4 AND IdCodice ='B.08'")
        ' 'B.09' splits into 'B.09.a' to 'B.09.e'. Each child label repeats the heading text in
        ' full and adds its own item after 'Per il personale'.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Costi della produzione - Per il personale' where IDMacroContiCoge =4 AND IdCodice ='B.09'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Costi della produzione - Per il personale Salari e stipendi' where IDMacroContiCoge =4 AND IdCodice ='B.09.a'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Costi della produzione - Per il personale Oneri sociali' where IDMacroContiCoge =4 AND IdCodice ='B.09.b'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Costi della produzione - Per il personale Trattamento di fine rapporto' where IDMacroContiCoge =4 AND IdCodice ='B.09.c'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Costi della produzione - Per il personale Trattamento di quiescienza e simili' where IDMacroContiCoge =4 AND IdCodice ='B.09.d'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Costi della produzione - Per il personale Altri costi per il personale' where IDMacroContiCoge =4 AND IdCodice ='B.09.e'")
        ' Under 'B.10', children a and b carry short labels with no heading prefix, while c and d
        ' repeat 'Ammortamenti e svalutazioni - '.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Ammortamenti e svalutazioni' where IDMacroContiCoge =4 AND IdCodice ='B.10'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Ammortamento delle immobilizzazioni immateriali' where IDMacroContiCoge =4 AND IdCodice ='B.10.a'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Ammortamento delle immobilizzazioni materiali' where IDMacroContiCoge =4 AND IdCodice ='B.10.b'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Ammortamenti e svalutazioni - Altre svalutazioni delle immobilizzazioni' where IDMacroContiCoge =4 AND IdCodice ='B.10.c'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Ammortamenti e svalutazioni - Svalutaz. dei crediti dell`attivo circ. e delle disponib. liquide' where IDMacroContiCoge =4 AND IdCodice ='B.10.d'")
        ' 'B.11' to 'B.13' are leaves, with no children written by this method.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Variazione delle rimanenze' where IDMacroContiCoge =4 AND IdCodice ='B.11'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Accantonamento per rischi' where IDMacroContiCoge =4 AND IdCodice ='B.12'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Altri accantonamenti' where IDMacroContiCoge =4 AND IdCodice ='B.13'")
        ' 'B.14' splits by Arabic digit into four rows, '.1' to '.4'. Each ends in a short tag
        ' such as OH or SC, stored as written.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Oneri diversi di gestione' where IDMacroContiCoge =4 AND IdCodice ='B.14'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Oneri diversi di gestione OH' where IDMacroContiCoge =4 AND IdCodice ='B.14.1'")
        ' Double spaces inside labels, as in 'gestione  IN LOCO', 'Crediti  verso' and 'Debiti
        ' verso', are stored exactly as written. Nothing here trims or normalises the text.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Oneri diversi di gestione  IN LOCO' where IDMacroContiCoge =4 AND IdCodice ='B.14.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Oneri diversi di gestione COSTI DA DEFINIRE' where IDMacroContiCoge =4 AND IdCodice ='B.14.3'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Oneri diversi di gestione SC' where IDMacroContiCoge =4 AND IdCodice ='B.14.4'")
        'C
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Proventi da partecipazioni' where IDMacroContiCoge =4 AND IdCodice ='C.15'")
        ' Investment income under 'C.15' splits by lowercase letter, a to c. The heading and its
        ' children all sit under group 4.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Proventi da partecipazioni relativi ad imprese controllate' where IDMacroContiCoge =4 AND IdCodice ='C.15.a'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Proventi da partecipazioni relativi ad imprese collegate' where IDMacroContiCoge =4 AND IdCodice ='C.15.b'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Proventi da altre partecipazioni' where IDMacroContiCoge =4 AND IdCodice ='C.15.c'")
        ' No statement sets 'C.16' itself. The branch starts at 'C.16.a', whose four counterparty
        ' children follow below.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Proventi da altre partecipazioni - Da crediti iscritti nelle immobilizzazioni' where IDMacroContiCoge =4 AND IdCodice ='C.16.a'")
        ' The Roman suffixes I, II, III and IIII split 'C.16.a' and 'C.16.d' into four
        ' counterparties. Per the labels these are controlled, associated, controlling and other
        ' companies.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Proventi da altre partecipazioni - Da crediti iscritti nelle immobilizzazioni (da imprese controllate)' where IDMacroContiCoge =4 AND IdCodice ='C.16.a.I'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Proventi da altre partecipazioni - Da crediti iscritti nelle immobilizzazioni (da imprese collegate)' where IDMacroContiCoge =4 AND IdCodice ='C.16.a.II'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Proventi da altre partecipazioni - Da crediti iscritti nelle immobilizzazioni (da imprese controllanti)' where IDMacroContiCoge =4 AND IdCodice ='C.16.a.III'")
        ' 'C.16.a.IIII' with four I's is matched literally. Writing it as 'C.16.a.IV' would target
        ' a different code or no row at all, and the label here would stay as it was without any
        ' error.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Proventi da altre partecipazioni - Da crediti iscritti nelle immobilizzazioni (da altre imprese)' where IDMacroContiCoge =4 AND IdCodice ='C.16.a.IIII'")
        ' 'C.16.b' and 'C.16.c' have no counterparty children. Only a and d branch further.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Da titoli iscritti nelle immobilizz.ni che non costituiscono partecip.ni' where IDMacroContiCoge =4 AND IdCodice ='C.16.b'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Da titoli iscritti nell`attivo circolante che non costituiscono partecip.ni' where IDMacroContiCoge =4 AND IdCodice ='C.16.c'")
        ' All five 'C.16.d' rows share the heading text before ' - ', so the children differ only
        ' after the dash and in the final parenthesis.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Proventi diversi dai  crediti iscritti nelle immobilizzazioni' where IDMacroContiCoge =4 AND IdCodice ='C.16.d'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Proventi diversi dai  crediti iscritti nelle immobilizzazioni - Proventi finanziari diversi dai precedenti (da imprese controllate)' where IDMacroContiCoge =4 AND IdCodice ='C.16.d.I'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Proventi diversi dai  crediti iscritti nelle immobilizzazioni - Proventi finanziari diversi dai precedenti (da imprese collegate)' where IDMacroContiCoge =4 AND IdCodice ='C.16.d.II'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Proventi diversi dai  crediti iscritti nelle immobilizzazioni - Proventi finanziari diversi dai precedenti (da imprese controllanti)' where IDMacroContiCoge =4 AND IdCodice ='C.16.d.III'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Proventi diversi dai  crediti iscritti nelle immobilizzazioni - Proventi finanziari diversi dai precedenti (da altre imprese)' where IDMacroContiCoge =4 AND IdCodice ='C.16.d.IIII'")
        ' 'C.17' has no term or location split. Each of its four leaves is a single letter
        ' segment.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Interessi ed altri oneri finanziari' where IDMacroContiCoge =4 AND IdCodice ='C.17'")
        ' 'C.17' marks the same four counterparties with the letters a to d, where 'C.16' uses
        ' Roman numerals.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Interessi ed altri oneri finanziari (a imprese controllate)' where IDMacroContiCoge =4 AND IdCodice ='C.17.a'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Interessi ed altri oneri finanziari (a imprese collegate)' where IDMacroContiCoge =4 AND IdCodice ='C.17.b'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Interessi ed altri oneri finanziari (a imprese controllanti)' where IDMacroContiCoge =4 AND IdCodice ='C.17.c'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Interessi ed altri oneri finanziari (a altre imprese)' where IDMacroContiCoge =4 AND IdCodice ='C.17.d'")
        'D
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Rivalutazioni' where IDMacroContiCoge =4 AND IdCodice ='D.18'")
        ' Revaluations under 'D.18' and write-downs under 'D.19' use matching letter children a to
        ' c with parallel labels. For example, 'D.18.b' and 'D.19.b' both concern financial fixed
        ' assets.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Rivalutazioni di partecipazioni' where IDMacroContiCoge =4 AND IdCodice ='D.18.a'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Rivalutazioni di immobilizzazioni finanziarie' where IDMacroContiCoge =4 AND IdCodice ='D.18.b'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Rivalutazioni di titoli iscritti nell`attivo circolante' where IDMacroContiCoge =4 AND IdCodice ='D.18.c'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Svalutazioni' where IDMacroContiCoge =4 AND IdCodice ='D.19'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Svalutazioni di partecipazioni' where IDMacroContiCoge =4 AND IdCodice ='D.19.a'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Svalutazioni di immobilizzazioni finanziarie' where IDMacroContiCoge =4 AND IdCodice ='D.19.b'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Svalutazioni di titoli iscritti nell`attivo circolante' where IDMacroContiCoge =4 AND IdCodice ='D.19.c'")
        'E
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Proventi diversi' where IDMacroContiCoge =4 AND IdCodice ='E.20'")
        ' 'E.20' and 'E.21' split into a and b. The remaining codes in this E block put a capital
        ' letter after the dot instead of a number.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Proventi diversi - Soprravvenienze attive diverse' where IDMacroContiCoge =4 AND IdCodice ='E.20.a'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Proventi diversi - Altri proventi straordinari' where IDMacroContiCoge =4 AND IdCodice ='E.20.b'")
        ' Each 'E.21' child label repeats the heading text before ' - ' and then names its item.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Soprravvenienze passide diverse' where IDMacroContiCoge =4 AND IdCodice ='E.21'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Soprravvenienze passide diverse - Minusvalenze da alienazioni' where IDMacroContiCoge =4 AND IdCodice ='E.21.a'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Soprravvenienze passide diverse - Altri oneri straordinari' where IDMacroContiCoge =4 AND IdCodice ='E.21.b'")
        'F
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Imposte sul reddito dell`esercizio' where IDMacroContiCoge =4 AND IdCodice ='E.G'")
        ' Codes 'E.G', 'E.H', 'E.I', 'E.K' and 'E.Z' carry a capital letter after 'E.' instead of
        ' a number. No 'E.J' is set.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Risultato dell`esercizio' where IDMacroContiCoge =4 AND IdCodice ='E.H'")
        ' 'E.I' also exists under groups 3 and 2 with accrual labels. Only the row under
        ' IDMacroContiCoge 4 receives this text.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Rettifiche di valore operate esclusivamente ai fini tributari' where IDMacroContiCoge =4 AND IdCodice ='E.I'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Accantonamenti operati esclusivamente ai fini tributari' where IDMacroContiCoge =4 AND IdCodice ='E.K'")
        ' After 'E.Z', the code 'Z.99' is set twice, once under group 5 and once under group 6,
        ' each with its own text. The group 5 label ends in two spaces that are stored with it.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'UTILE (PERDITA)' where IDMacroContiCoge =4 AND IdCodice ='E.Z'")
        'G
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Conti d`ordine  ' where IDMacroContiCoge =5 AND IdCodice ='Z.99'")
        'H
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Conti d`ordine - Chiusura e apertura' where IDMacroContiCoge =6 AND IdCodice ='Z.99'")
        'TRADUCO ANCHE TIPOANAGRAFICHE
        cn.Execute("Update Tipoanagrafica Set Tipoanagrafe = 'CL-Debitori' where idTipoanagrafica = 1")
        ' Each Tipoanagrafe text starts with a two-letter code and a hyphen. Ids 14, 15 and 16 are
        ' not set here and keep whatever text they already hold.
        cn.Execute("Update Tipoanagrafica Set Tipoanagrafe = 'SL-Fornitore Loco' where idTipoanagrafica = 2")
        ' The prefix letters do not follow id order: 1 is CL, 9 is CI and 21 is CH. A list sorted
        ' by Tipoanagrafe text would show these three in the reverse of their id order.
        cn.Execute("Update Tipoanagrafica Set Tipoanagrafe = 'SC-Consulente' where idTipoanagrafica = 3")
        cn.Execute("Update Tipoanagrafica Set Tipoanagrafe = 'SD-Dipendente' where idTipoanagrafica = 4")
        cn.Execute("Update Tipoanagrafica Set Tipoanagrafe = 'PS-Collaboratore' where idTipoanagrafica = 5")
        ' 'DI' at id 6 and 'DL' at id 20 differ only in the second letter. Per the labels, that
        ' letter marks Italia versus In Loco.
        cn.Execute("Update Tipoanagrafica Set Tipoanagrafe = 'DI-Donor Italia' where idTipoanagrafica = 6")
        cn.Execute("Update Tipoanagrafica Set Tipoanagrafe = 'LS-Local Staff' where idTipoanagrafica = 7")
        cn.Execute("Update Tipoanagrafica Set Tipoanagrafe = 'DP-Donatore Privato' where idTipoanagrafica = 8")
        ' 'CI' at id 9 and 'SI' at id 10 both end in 'Italia', while 'SL' at id 2 ends in 'Loco'.
        cn.Execute("Update Tipoanagrafica Set Tipoanagrafe = 'CI-Debitori Italia' where idTipoanagrafica = 9")
        cn.Execute("Update Tipoanagrafica Set Tipoanagrafe = 'SI-Fornitori Italia' where idTipoanagrafica = 10")
        cn.Execute("Update Tipoanagrafica Set Tipoanagrafe = 'SO-Soci' where idTipoanagrafica = 11")
        cn.Execute("Update Tipoanagrafica Set Tipoanagrafe = 'VO-Volontario' where idTipoanagrafica = 12")
        cn.Execute("Update Tipoanagrafica Set Tipoanagrafe = 'BE-xxxxx' where idTipoanagrafica = 13")
        ' After id 13 the numbering resumes at 17 and runs to 21 without further gaps.
        cn.Execute("Update Tipoanagrafica Set Tipoanagrafe = 'ST-Sostenitori' where idTipoanagrafica = 17")
        cn.Execute("Update Tipoanagrafica Set Tipoanagrafe = 'SP-Sponsor' where idTipoanagrafica = 18")
        cn.Execute("Update Tipoanagrafica Set Tipoanagrafe = 'ES-Personale Espatriato' where idTipoanagrafica = 19")
        cn.Execute("Update Tipoanagrafica Set Tipoanagrafe = 'DL-Donor In Loco' where idTipoanagrafica = 20")
        ' 'CH' at id 21 is the last Tipoanagrafica row set. Any id above 21 keeps its current
        ' text.
        cn.Execute("Update Tipoanagrafica Set Tipoanagrafe = 'CH-Clienti' where idTipoanagrafica = 21")
        'TRADUCO ANCHE TABELLA CONTI UTILI PER CHIUSURE ED APERTURE
        cn.Execute("Update TabellaContiUtili Set Description = 'Apertura Conti patriminiali' where id  = 1")
        ' Rows in TabellaContiUtili are picked by id alone, covering ids 1 to 35 with no gaps. Any
        ' row with a higher id is left untouched.
        cn.Execute("Update TabellaContiUtili Set Description = 'Chiusura Conti Economici' where id  = 2")
        ' Ids 1, 2 and 5 cover opening and closing, per the labels: 1 opens balance-sheet
        ' accounts, 2 closes income-statement accounts and 5 closes balance-sheet accounts.
        cn.Execute("Update TabellaContiUtili Set Description = 'Utile Esercizio (Conto Economico)' where id  = 3")
        ' Ids 3 and 4 carry the same 'Utile Esercizio' text and differ only in the bracketed
        ' suffix, Conto Economico versus Conto Patrimoniale.
        cn.Execute("Update TabellaContiUtili Set Description = 'Utile Esercizio (Conto Patrimoniale)' where id  = 4")
        cn.Execute("Update TabellaContiUtili Set Description = 'Chiusura Conti Patrimoniali' where id  = 5")
        cn.Execute("Update TabellaContiUtili Set Description = 'Apertura Magazzino (Conto Economico)' where id  = 6")
        cn.Execute("Update TabellaContiUtili Set Description = 'Crediti per progetti realizzati (Patrimoniale)' where id  = 7")
        ' Ids 8 to 15 and 22 to 24 all receive the same 'Conto Libero' text. After this runs,
        ' Description does not tell these rows apart; only id does.
        cn.Execute("Update TabellaContiUtili Set Description = 'Conto Libero' where id  = 8")
        cn.Execute("Update TabellaContiUtili Set Description = 'Conto Libero' where id  = 9")
        cn.Execute("Update TabellaContiUtili Set Description = 'Conto Libero' where id  = 10")
        cn.Execute("Update TabellaContiUtili Set Description = 'Conto Libero' where id  = 11")
        cn.Execute("Update TabellaContiUtili Set Description = 'Conto Libero' where id  = 12")
        cn.Execute("Update TabellaContiUtili Set Description = 'Conto Libero' where id  = 13")
        cn.Execute("Update TabellaContiUtili Set Description = 'Conto Libero' where id  = 14")
        cn.Execute("Update TabellaContiUtili Set Description = 'Conto Libero' where id  = 15")
        ' Ids 16 and 17 receive short standalone labels, a transitory account and rounding per
        ' their text, and have no paired row.
        cn.Execute("Update TabellaContiUtili Set Description = 'Conto transitorio' where id  = 16")
        cn.Execute("Update TabellaContiUtili Set Description = 'Arrotondamento' where id  = 17")
        ' Exchange differences come in two pairs. At 18 and 19 the Attiva label comes first, then
        ' Passiva; at 28 and 29 the order flips, Passiva at 28 and Attiva at 29. One id rule does
        ' not fit both pairs.
        cn.Execute("Update TabellaContiUtili Set Description = 'Differenza Cambio Attiva Italia' where id  = 18")
        cn.Execute("Update TabellaContiUtili Set Description = 'Differenza Cambio Passiva Italia' where id  = 19")
        cn.Execute("Update TabellaContiUtili Set Description = 'Oneri non rendicontabili' where id  = 20")
        ' The trailing space in this description, and in 'Differenze Cambi Non Realizzate ', is
        ' stored as written. Any exact comparison on this text would need to include it.
        cn.Execute("Update TabellaContiUtili Set Description = 'Interessi Passivi Mutui ' where id  = 21")
        cn.Execute("Update TabellaContiUtili Set Description = 'Conto Libero' where id  = 22")
        cn.Execute("Update TabellaContiUtili Set Description = 'Conto Libero' where id  = 23")
        cn.Execute("Update TabellaContiUtili Set Description = 'Conto Libero' where id  = 24")
        ' Interest on loans at id 21 and on current accounts at id 25 are separate rows. 'C/C' is
        ' stored with its slash, which needs no escaping inside the quoted literal.
        cn.Execute("Update TabellaContiUtili Set Description = 'Interessi Passivi C/C' where id  = 25")
        cn.Execute("Update TabellaContiUtili Set Description = 'Fondo Rischi perdite su Cambi' where id  = 26")
        cn.Execute("Update TabellaContiUtili Set Description = 'Differenze Cambi Non Realizzate ' where id  = 27")
        ' Together with 18 and 19, ids 28 and 29 make four exchange-difference rows. Ids 26 and 27
        ' nearby hold the exchange-loss fund and the unrealised differences.
        cn.Execute("Update TabellaContiUtili Set Description = 'Differenza Cambio Passiva Loco' where id  = 28")
        cn.Execute("Update TabellaContiUtili Set Description = 'Differenza Cambio Attiva Loco' where id  = 29")
        ' Withholding-tax text appears at id 30, worded as a payable, and again at id 35 as
        ' 'Ritenute Fiscali in loco'.
        cn.Execute("Update TabellaContiUtili Set Description = 'Debiti V/erario Ritenute Fiscali' where id  = 30")
        cn.Execute("Update TabellaContiUtili Set Description = 'Donazioni Ricevute C/Economico' where id  = 31")
        cn.Execute("Update TabellaContiUtili Set Description = 'Quote Ong Donazioni SAD' where id  = 32")
        ' Ids 33 and 34 share 'I.R.A.P.' and differ only in the economic versus patrimonial
        ' suffix, as ids 3 and 4 do.
        cn.Execute("Update TabellaContiUtili Set Description = 'I.R.A.P. C/Economico' where id  = 33")
        cn.Execute("Update TabellaContiUtili Set Description = 'I.R.A.P. C/Patrimoniale' where id  = 34")
        ' Id 35 is the last row set in TabellaContiUtili. The same numbers, 1 to 35, are used
        ' again below in TabellaContiUtiliTransfersHq for unrelated rows in that table.
        cn.Execute("Update TabellaContiUtili Set Description = 'Ritenute Fiscali in loco' where id  = 35")
        'TRADUCO ANCHE TABELLA CONTITUTILICONTRIBUTI
        cn.Execute("Update TabellaContiUtiliContributi  Set Description = 'CdO Attivo: progetto da realizzare' where id  = 1")
        ' Only ids 1 to 4 of TabellaContiUtiliContributi are set. Any other rows in that table
        ' keep their current text.
        cn.Execute("Update TabellaContiUtiliContributi  Set Description = 'CdO Passivo: Contributo Donor' where id  = 2")
        ' The extra spaces between the table name and 'Set' lie outside any quotes, so SQL treats
        ' them as a single separator. Only spaces inside the quoted label end up stored.
        cn.Execute("Update TabellaContiUtiliContributi  Set Description = 'CdO Passivo: Contributo Ong' where id  = 3")
        ' Ids 2 to 4 all begin 'CdO Passivo: Contributo' and name the contributor after it. Id 1
        ' alone begins 'CdO Attivo'.
        cn.Execute("Update TabellaContiUtiliContributi  Set Description = 'CdO Passivo: Contributo Partners' where id  = 4")
        'TRADUCO ANCHE TABELLA CONTI PER CHIUSURE DEI TRANSFER SAL
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'F.di assegnati ai progetti' where id  = 1")
        ' Each table has its own label column: Conto in GruppicogeRiclCee, Tipoanagrafe in
        ' Tipoanagrafica, Description in the three TabellaContiUtili tables, and Descrizione in
        ' IvaTipoTrattamento and AreeBilanci. A wrong column name makes the statement fail, and
        ' that failure is skipped like any other.
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'F.di ai progetti - Fondi ricevuti' where id  = 2")
        ' Id 1 reads 'F.di assegnati ai progetti', while id 2 and several later rows use 'F.di ai
        ' progetti - '. The two stems differ, so a prefix match on one will not find the other.
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Crediti per rendiconti presentati Quote Donor' where id  = 3")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Proventi Contributo Donor' where id  = 4")
        ' Ids 5 and 6 form a mirror pair, credits and debts for advanced costs, with the same tail
        ' text.
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Progetti - Crediti Ong per oneri anticipati' where id  = 5")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Progetti - Debiti V/Ong per oneri anticipati' where id  = 6")
        ' Ids 2, 7, 28, 29 and 32 all start with 'F.di ai progetti - '. The tail names the
        ' movement, such as funds received at 2 or a loan at 7.
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'F.di ai progetti - prestito a progetti' where id  = 7")
        ' Ids 3, 8 and 9 share 'Crediti per rendiconti presentati' and end in Quote Donor, Quote
        ' ONG and Quote di Terzi respectively.
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Crediti per rendiconti presentati Quote ONG' where id  = 8")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Crediti per rendiconti presentati Quote di Terzi' where id  = 9")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Chiusura C/Transitorio (Economico)' where id  = 10")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Compensazione Fondi Tra Progetti' where id  = 11")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Proventi per apporto ONG' where id  = 12")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Proventi per apporto Altri Partners' where id  = 13")
        ' 'Anticipi' appears at id 14 for staff in Italy and at id 27 for expatriates. These are
        ' separate rows from 'Anticipazioni ai progetti' at id 22.
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Anticipi al Personale Italia' where id  = 14")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Proventi per apporto ONG - Valorizzati' where id  = 15")
        ' 'Fondi per Progetti - Apporto' is used at ids 16, 23, 24, 25 and 26, each with a
        ' different source after 'Apporto'. Id 17 pairs with 16 as the matching income row.
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Fondi per Progetti - Apporto C/Parte' where id  = 16")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Proventi Apporto C/Parte' where id  = 17")
        ' Ids 18 and 19 differ only by ' e chiusi' at the end of the text.
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Proventi per progetti realizzati' where id  = 18")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Proventi per progetti realizzati e chiusi' where id  = 19")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Recupero spese dai progetti' where id  = 20")
        ' 'Debiti V/ Donor - ' begins ids 21 and 33 to 35. The space after 'V/' is part of the
        ' stored text.
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Debiti V/ Donor - Tranche ricevute' where id  = 21")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Anticipazioni ai progetti' where id  = 22")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Fondi per Progetti - Apporto Donor' where id  = 23")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Fondi per Progetti - Apporto ONG' where id  = 24")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Fondi per Progetti - Apporto Altri Partners' where id  = 25")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Fondi per Progetti - Apporto da Privati' where id  = 26")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Anticipi agli espatriati' where id  = 27")
        ' Ids 28, 29 and 32 describe transfers between 'loco' and 'sede': sending to sede at 28,
        ' receiving from loco at 29, and loco to loco at 32.
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'F.di ai progetti - Invio da loco a sede' where id  = 28")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'F.di ai progetti - Ricezione in sede da loco' where id  = 29")
        ' Ids 30 and 31 begin 'Fondi Progetti Propri-', with the hyphen directly after 'Propri',
        ' and differ only in the tail.
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Fondi Progetti Propri- Debiti v/Beneficiari' where id  = 30")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Fondi Progetti Propri- Crediti per perdite Sad' where id  = 31")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'F.di ai progetti - Invio da loco a loco' where id  = 32")
        ' Ids 33 to 35 end in a bracketed capital letter: 33 and 35 both end in '(A)', and 34 in
        ' '(D)'.
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Debiti V/ Donor - C/app.Incassi Donor Italia (A)' where id  = 33")
        ' The runs of spaces in these three labels are stored verbatim. They put the final letter
        ' in parentheses at the same position in all three. After 'Donor' there are 8 characters
        ' each time: ' Italia ', eight spaces, and ' Loco   '.
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Debiti V/ Donor - C/app.Incassi Donor        (D)' where id  = 34")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Debiti V/ Donor - C/app.Incassi Donor Loco   (A)' where id  = 35")
        'TRADUCO ANCHE TABELLA IVA TIPO TRATTAMENTO
        cn.Execute("Update IvaTipoTrattamento   Set Descrizione = 'Totale Fattura' where Tipo= 1")
        ' The tags for Tipo 2 to 8 are single letters, except Tipo 5, which uses 'Es-' with no
        ' space before the hyphen. So the tag width is not fixed.
        cn.Execute("Update IvaTipoTrattamento   Set Descrizione = 'I - Imponibile' where Tipo= 2")
        cn.Execute("Update IvaTipoTrattamento   Set Descrizione = 'N - Non Imponibile' where Tipo= 3")
        cn.Execute("Update IvaTipoTrattamento   Set Descrizione = 'E - Esente' where Tipo= 4")
        cn.Execute("Update IvaTipoTrattamento   Set Descrizione = 'Es- Escl.' where Tipo= 5")
        cn.Execute("Update IvaTipoTrattamento   Set Descrizione = 'F - Iva Non Ded.' where Tipo= 6")
        ' Per the labels, 'F' at Tipo 6 and 'P' at Tipo 7 both concern VAT deduction: not
        ' deductible and partly deductible.
        cn.Execute("Update IvaTipoTrattamento   Set Descrizione = 'P - Iva Deduzione Parz.' where Tipo= 7")
        ' The Tipo keys are not contiguous: 1 to 8, then 97, 98 and 99. The statements run out of
        ' key order, which is harmless because each one sets a different row.
        cn.Execute("Update IvaTipoTrattamento   Set Descrizione = 'IVn - Iva Non Deducibile' where Tipo= 98")
        ' Tipo 98 starts with 'IVn' and Tipo 99 with 'IVA'. Tipo 97 below also starts with 'IVA',
        ' so the leading tag alone does not identify a row.
        cn.Execute("Update IvaTipoTrattamento   Set Descrizione = 'IVA - Iva Deducibile' where Tipo= 99")
        cn.Execute("Update IvaTipoTrattamento   Set Descrizione = 'IVA - Ded.Perc.' where Tipo= 97")
        ' Tipo 8 is set after 97 to 99 and carries 'S - ' for VAT in suspension, per its label.
        cn.Execute("Update IvaTipoTrattamento   Set Descrizione = 'S - Iva in Sospensione' where Tipo= 8")
        'TRADUCO ANCHE AREE DI BILANCIO
        cn.Execute("Update AreeBilanci   Set Descrizione = 'Attività Tipiche' where IdAreaBil= 1")
        ' AreeBilanci rows are picked by IdAreaBil alone. Per the labels, ids 1 to 5 name activity
        ' and charge areas, and id 0, set last, names the balance-sheet items.
        cn.Execute("Update AreeBilanci   Set Descrizione = 'Attività Promozionali e di raccolta fondi' where IdAreaBil= 2")
        cn.Execute("Update AreeBilanci   Set Descrizione = 'Attività Accessorie' where IdAreaBil= 3")
        ' Id 4 carries the longest AreeBilanci label, joining charges and income with a slash. It
        ' is stored as one string.
        cn.Execute("Update AreeBilanci   Set Descrizione = 'Oneri/Proventi Finanziari e Patrimoniali Correnti e Straordinari' where IdAreaBil= 4")
        ' Id 5 is the highest IdAreaBil set here. Any area with a larger id keeps its current
        ' Descrizione.
        cn.Execute("Update AreeBilanci   Set Descrizione = 'Oneri di supporto generale' where IdAreaBil= 5")
        ' IdAreaBil 0 is a real row here, the one that receives 'Voci Patrimoniali'. In this
        ' table, 0 is a valid area key, not a sign that no area was given.
        cn.Execute("Update AreeBilanci   Set Descrizione = 'Voci Patrimoniali' where IdAreaBil= 0")
    End Sub
End Class
