' Rewrites the display text of reference rows to English by sending fixed UPDATE statements, one
' per row, through the ADO connection cn. Values travel only from literals in the code to the
' database: nothing is read back, and no other form state is used or changed. The tables are
' walked in a fixed sequence: first the reclassification groups keyed by group number and code,
' then party types, utility accounts, contribution accounts, transfer accounts, VAT treatments and
' balance areas. Since every statement targets its own key, that sequence would only matter if two
' statements ever shared one.
Partial Friend Class Dialog
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Overwrites the display labels of fixed rows in seven lookup tables with English text. Every
    ''' statement is a plain UPDATE on an existing key, so no row is ever inserted. A key with no
    ''' matching row changes nothing, and running the method again writes the same values. The
    ''' shared connection cn must already be open on the target database.
    ''' </summary>
    Private Sub TraduciBilCeeEN()
        ' Any statement that fails, including every call when cn is Nothing or closed, is skipped
        ' and the next one runs. The caller gets no error and no count of changed rows, and a
        ' statement that fails leaves only its own row in its old text.
        On Error Resume Next
        'Lingua Ok English

        cn.Execute("update GruppicogeRiclCee SET Conto = 'Receivables from Sharholders' where IDMacroContiCoge =3 AND IdCodice ='A.'")
        ' In GruppicogeRiclCee a row is matched on IDMacroContiCoge and IdCodice together. The
        ' same code occurs under several groups: 'A.' is written under group 3 and again under
        ' group 2 with a different label. Dropping the group condition from a statement would
        ' rename every row sharing that code.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Receivables from Sharholders - Requested ' where IDMacroContiCoge =3 AND IdCodice ='A.I'")
        ' Shows why the group number matters. This row is (3, 'A.II'). The key (2, 'A.II') also
        ' exists and is renamed to 'Equity - Additional paid-in shares' in the group 2 block, and
        ' neither statement reaches the other's row.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Receivables from Sharholders - Not Requested' where IDMacroContiCoge =3 AND IdCodice ='A.II'")
        ' Codes are dot-separated levels and each level has its own statement. The parent 'B.' and
        ' its children 'B.I' to 'B.III' are renamed independently, so removing one statement
        ' leaves only that level in its old text.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Fixed assets' where IDMacroContiCoge =3 AND IdCodice ='B.'")
        ' 'B.I' to 'B.III' here are the group 3 fixed-asset levels. Group 2 owns rows with the
        ' same three codes, which become provisions labels further down, so a search for 'B.I'
        ' alone would return two rows with unrelated meanings.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Assets -  Intangible' where IDMacroContiCoge =3 AND IdCodice ='B.I'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Assets -  Tangible' where IDMacroContiCoge =3 AND IdCodice ='B.II'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Assets -  Financial fixed' where IDMacroContiCoge =3 AND IdCodice ='B.III'")
        ' The comparison is '=' and not LIKE, so renaming 'B.III.1' does not reach 'B.III.1.a',
        ' 'B.III.1.b' or 'B.III.1.c'. Each of those deeper codes is written by its own statement
        ' right after.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Investments' where IDMacroContiCoge =3 AND IdCodice ='B.III.1'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Investments in subsidiaries' where IDMacroContiCoge =3 AND IdCodice ='B.III.1.a'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Investments in associates' where IDMacroContiCoge =3 AND IdCodice ='B.III.1.b'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Investments in other companies' where IDMacroContiCoge =3 AND IdCodice ='B.III.1.c'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Financial fixed assets - Receivables' where IDMacroContiCoge =3 AND IdCodice ='B.III.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Financial fixed assets - Receivables from subsidiaries' where IDMacroContiCoge =3 AND IdCodice ='B.III.2.a'")
        ' From here the last Roman level splits an item by maturity: a final '.I' takes the 'due
        ' within 12 months' label and '.II' takes 'due after 12 months'. For example,
        ' 'B.III.2.a.I' and 'B.III.2.a.II' are the two halves of 'B.III.2.a'. A new maturity row
        ' needs its own statement with the full code.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Financial fixed assets - Receivables from subsidiaries (due within 12 months)' where IDMacroContiCoge =3 AND IdCodice ='B.III.2.a.I'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Financial fixed assets - Receivables from subsidiaries (due after 12 months)' where IDMacroContiCoge =3 AND IdCodice ='B.III.2.a.II'")
        ' The associated-company branch 'b' repeats the pattern of branch 'a': a parent row
        ' followed by its '.I' and '.II' maturity rows, three statements in all.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Financial fixed assets - Receivables from associated companies' where IDMacroContiCoge =3 AND IdCodice ='B.III.2.b'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Financial fixed assets - Receivables from associated companies (due within 12 months)' where IDMacroContiCoge =3 AND IdCodice ='B.III.2.b.I'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Financial fixed assets - Receivables from associated companies (due after 12 months)' where IDMacroContiCoge =3 AND IdCodice ='B.III.2.b.II'")
        ' The parent row of branch 'c' reads 'Receivables from parent', while its two maturity
        ' rows say 'parent companies'. Each label is an independent string, so wording on a parent
        ' is never carried down to its children.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Financial fixed assets - Receivables from parent' where IDMacroContiCoge =3 AND IdCodice ='B.III.2.c'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Financial fixed assets - Receivables from parent companies (due within 12 months)' where IDMacroContiCoge =3 AND IdCodice ='B.III.2.c.I'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Financial fixed assets - Receivables from parent companies (due after 12 months)' where IDMacroContiCoge =3 AND IdCodice ='B.III.2.c.II'")

        ' Branch 'd' differs from 'a' to 'c'. Its maturity rows carry one more numeric level for
        ' HQ, FIELD or MIX, so there is no statement for a bare 'B.III.2.d.I' or 'B.III.2.d.II'.
        ' Any rows with those exact codes keep their previous text.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Financial fixed assets - Other receivables' where IDMacroContiCoge =3 AND IdCodice ='B.III.2.d'")
        ' When a code has a final numeric level, that digit selects the label suffix: .1 is HQ, .2
        ' FIELD and .3 MIX. For example 'B.III.2.d.I.1', 'B.III.2.d.I.2' and 'B.III.2.d.I.3'. The
        ' FIELD and MIX variants are set further down in this method.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Financial fixed assets - Other receivables (due within 12 months) HQ' where IDMacroContiCoge =3 AND IdCodice ='B.III.2.d.I.1'")
        ' Within the 'd' branch the second maturity label says 'over 12 months', while branches
        ' 'a' to 'c' say 'after 12 months'. Both wordings end up stored, so code that looks labels
        ' up by text has to accept either.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Financial fixed assets - Other receivables (due over 12 months) HQ' where IDMacroContiCoge =3 AND IdCodice ='B.III.2.d.II.1'")

        ' 'B.III.3' and 'B.III.4' have no sub-codes written in this method, so each is a single
        ' row under group 3 with one statement.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Financial fixed assets - Other securities' where IDMacroContiCoge =3 AND IdCodice ='B.III.3'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Financial fixed assets - Treasury' where IDMacroContiCoge =3 AND IdCodice ='B.III.4'")
        ' Group 3 current assets begin here. 'C.' and 'C.I' are written only for group 3. Group 2
        ' has 'C.I.1' to 'C.I.3' renamed as severance rows, but no 'C.' or 'C.I' statement of its
        ' own.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Current assets (inventory, receivables and cash)' where IDMacroContiCoge =3 AND IdCodice ='C.'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Inventories' where IDMacroContiCoge =3 AND IdCodice ='C.I'")
        ' The same code has a different meaning in each group: (3, 'C.I.1') becomes 'Inventories -
        ' Raw materials and consumables' here, while (2, 'C.I.1') becomes 'Severance employment
        ' termination HQ'. If the group condition were dropped from the later severance statement,
        ' it would give both rows the severance label.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Inventories - Raw materials and consumables' where IDMacroContiCoge =3 AND IdCodice ='C.I.1'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Inventories - in progress and semifinished goods' where IDMacroContiCoge =3 AND IdCodice ='C.I.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Inventories - Work in progress on orders' where IDMacroContiCoge =3 AND IdCodice ='C.I.3'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Inventories - Finished goods' where IDMacroContiCoge =3 AND IdCodice ='C.I.4'")
        ' 'C.I.5' is the last inventory item. No deeper code under 'C.I' is written for group 3.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Inventories - Advances' where IDMacroContiCoge =3 AND IdCodice ='C.I.5'")

        ' The receivables items 'C.II.1' to 'C.II.4' use plain two-way maturity rows, '.I' for
        ' within and '.II' for after 12 months, with no HQ, FIELD or MIX digit.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Credits' where IDMacroContiCoge =3 AND IdCodice ='C.II'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Customers' where IDMacroContiCoge =3 AND IdCodice ='C.II.1'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Customers receivables (due within 12 months)' where IDMacroContiCoge =3 AND IdCodice ='C.II.1.I'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Customers receivables (due after 12 months)' where IDMacroContiCoge =3 AND IdCodice ='C.II.1.II'")


        cn.Execute("update GruppicogeRiclCee SET Conto = 'Receivables from subsidiaries' where IDMacroContiCoge =3 AND IdCodice ='C.II.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Loans to subsidiaries (due within 12 months)' where IDMacroContiCoge =3 AND IdCodice ='C.II.2.I'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Loans to subsidiaries (due after 12 months)' where IDMacroContiCoge =3 AND IdCodice ='C.II.2.II'")
        ' 'C.II.3' shows the whole pattern in three statements: the parent row, then the '.I' and
        ' '.II' maturity rows, each matched on its own exact code.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Receivables from associated companies' where IDMacroContiCoge =3 AND IdCodice ='C.II.3'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Receivables from associated companies (due within 12 months)' where IDMacroContiCoge =3 AND IdCodice ='C.II.3.I'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Receivables from associated companies (due after 12 months)' where IDMacroContiCoge =3 AND IdCodice ='C.II.3.II'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Receivables from parent companies' where IDMacroContiCoge =3 AND IdCodice ='C.II.4'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Loans to parent companies (due within 12 months)' where IDMacroContiCoge =3 AND IdCodice ='C.II.4.I'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Loans to parent companies (due after 12 months)' where IDMacroContiCoge =3 AND IdCodice ='C.II.4.II'")

        ' 'C.II.5' is the only receivables item whose children carry location digits, as in
        ' 'C.II.5.I.1': maturity level first, then location. The two-digit codes 'C.II.5.01.3' and
        ' 'C.II.5.02.3' near the end are different keys and are not affected by these statements.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Other receivables' where IDMacroContiCoge =3 AND IdCodice ='C.II.5'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Other receivables (due within 12 months)  HQ' where IDMacroContiCoge =3 AND IdCodice ='C.II.5.I.1'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Other receivables (due after 12 months) HQ' where IDMacroContiCoge =3 AND IdCodice ='C.II.5.II.1'")
        ' 'C.III.1' to 'C.III.5' are flat children of 'C.III' with no maturity or location level,
        ' so each needs exactly one statement.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Financial assets not held as fixed assets.' where IDMacroContiCoge =3 AND IdCodice ='C.III'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Financial assets not held as fixed assets. - Investments in subsidiaries' where IDMacroContiCoge =3 AND IdCodice ='C.III.1'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Financial assets not held as fixed assets. -Investments In associates' where IDMacroContiCoge =3 AND IdCodice ='C.III.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Financial assets not held as fixed assets. - Other investments' where IDMacroContiCoge =3 AND IdCodice ='C.III.3'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Financial assets not held as fixed assets. - Own actions' where IDMacroContiCoge =3 AND IdCodice ='C.III.4'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Financial assets not held as fixed assets. - Other titles' where IDMacroContiCoge =3 AND IdCodice ='C.III.5'")
        ' Liquidity children are coded 'C.IV.n.m'. Here n picks the kind (1 bank and postal
        ' accounts, 2 checks, 3 cash) and m picks the location. For example, 'C.IV.2.2' becomes
        ' 'Cash Loco - Checks'. Only m = 1 and m = 2 are written; no statement targets m = 3.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Liquidity' where IDMacroContiCoge =3 AND IdCodice ='C.IV'")

        ' Cash codes follow the same final-digit split: 'C.IV.1.1' gets the HQ label here, and
        ' 'C.IV.1.2' gets the Loco label further down.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Cash HQ - Bank and postal accounts' where IDMacroContiCoge =3 AND IdCodice ='C.IV.1.1'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Cash HQ - Checks' where IDMacroContiCoge =3 AND IdCodice ='C.IV.2.1'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Cash HQ - Cash and cash equivalents' where IDMacroContiCoge =3 AND IdCodice ='C.IV.3.1'")
        ' 'E.II' is written twice in this method with different labels, once here for group 3 and
        ' once in the group 2 block. Only the group number tells the two rows apart.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Prepayments and accrued income' where IDMacroContiCoge =3 AND IdCodice ='E.'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Accruals and prepayments various' where IDMacroContiCoge =3 AND IdCodice ='E.I'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Prepayments and accrued Revenues - Discount on loans' where IDMacroContiCoge =3 AND IdCodice ='E.II'")

        ' Group 2 starts here. Its codes reuse the letters A. to E. already written under group 3,
        ' which is why every condition keeps the group number.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Net assets' where IDMacroContiCoge =2 AND IdCodice ='A.'")
        ' Group 2 equity items use Roman levels 'A.I' to 'A.IX'. The statements are not in numeric
        ' order ('A.IX' comes before 'A.V'). This has no effect, because each statement updates a
        ' distinct key.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Equity - Endowment Fund' where IDMacroContiCoge =2 AND IdCodice ='A.I'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Equity - Additional paid-in shares' where IDMacroContiCoge =2 AND IdCodice ='A.II'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Equity - Revaluation reserve' where IDMacroContiCoge =2 AND IdCodice ='A.III'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Equity - Legal reserve' where IDMacroContiCoge =2 AND IdCodice ='A.IV'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Equity - Profit (loss) for the year' where IDMacroContiCoge =2 AND IdCodice ='A.IX'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Equity - Reserve for own shares' where IDMacroContiCoge =2 AND IdCodice ='A.V'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Equity - Statutory reserves' where IDMacroContiCoge =2 AND IdCodice ='A.VI'")
        ' 'A.VII' is the only equity item with sub-codes. 'A.VII.1' to 'A.VII.3' are separate keys
        ' and are renamed independently of their parent.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Equity - Other reserves (indicated separately)' where IDMacroContiCoge =2 AND IdCodice ='A.VII'")
        ' The doubled quote inside the literal is the SQL escape for a single apostrophe. A label
        ' containing an apostrophe needs it doubled, otherwise the statement fails and, under
        ' Resume Next, that row silently keeps its previous text.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Shareholders'' equity - Reserves Extraordinary' where IDMacroContiCoge =2 AND IdCodice ='A.VII.1'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Net assets - Advances on Capital' where IDMacroContiCoge =2 AND IdCodice ='A.VII.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Equity - Funds of reserves in tax suspension' where IDMacroContiCoge =2 AND IdCodice ='A.VII.3'")
        ' 'A.VIII' follows the 'A.VII' children here. The position of a key in the table plays no
        ' part in which row an UPDATE hits.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Equity - Gains (losses) brought forward' where IDMacroContiCoge =2 AND IdCodice ='A.VIII'")


        ' Group 2's 'B.' to 'B.III' are provisions. A fourth child, 'B.IV', is written later in
        ' the mixed block, so all four children have their English text only after both places
        ' have run.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Provisions for risks and charges' where IDMacroContiCoge =2 AND IdCodice ='B.'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Provisions for risks and charges - Provisions for pensions and similar obligations' where IDMacroContiCoge =2 AND IdCodice ='B.I'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Provisions for risks and charges - Provisions for taxes' where IDMacroContiCoge =2 AND IdCodice ='B.II'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Provisions for risks and charges - Other' where IDMacroContiCoge =2 AND IdCodice ='B.III'")
        ' Severance codes use the same suffix rule. 'C.I.1' is HQ here, while 'C.I.2' and 'C.I.3'
        ' are set near the end of the method.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Severance employment termination HQ' where IDMacroContiCoge =2 AND IdCodice ='C.I.1'")
        ' Group 2's payables start at 'D.'. Group 4 has keys 'D.18' and 'D.19' under the same
        ' letter, but those are other rows, told apart by both the group and the full code.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debts' where IDMacroContiCoge =2 AND IdCodice ='D.'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - Bonds' where IDMacroContiCoge =2 AND IdCodice ='D.I'")
        ' For 'D.I' the maturity level is a third Roman part. So 'D.I.I' means item 'I' with
        ' maturity 'I' (within 12 months), and 'D.I.II' means item 'I' with maturity 'II' (after
        ' 12 months). Read these codes one level at a time.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - Bonds (due within 12 months)' where IDMacroContiCoge =2 AND IdCodice ='D.I.I'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - Bonds (due after 12 months)' where IDMacroContiCoge =2 AND IdCodice ='D.I.II'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debt - Convertible bonds' where IDMacroContiCoge =2 AND IdCodice ='D.II'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debt - Convertible bonds (due within 12 months)' where IDMacroContiCoge =2 AND IdCodice ='D.II.I'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Debt - Convertible bonds (due after 12 months)' where IDMacroContiCoge =2 AND IdCodice ='D.II.II'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - Bank debt' where IDMacroContiCoge =2 AND IdCodice ='D.III'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - Bank debt (due within 12 months)' where IDMacroContiCoge =2 AND IdCodice ='D.III.I'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - Bank debt (due after 12 months) - MORTGAGE' where IDMacroContiCoge =2 AND IdCodice ='D.III.II'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - Other loans' where IDMacroContiCoge =2 AND IdCodice ='D.IV'")
        ' HQ rows of the payables; the matching FIELD and MIX rows for D.IV, D.V, D.VI, D.XI,
        ' D.XII and D.XIII are written in the later block.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - Other loans (due within 12 months) HQ' where IDMacroContiCoge =2 AND IdCodice ='D.IV.I.1'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - Other loans (due over 12 months) HQ' where IDMacroContiCoge =2 AND IdCodice ='D.IV.II.1'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - Advances received' where IDMacroContiCoge =2 AND IdCodice ='D.V'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - Advances received (within 12 months) HQ' where IDMacroContiCoge =2 AND IdCodice ='D.V.I.1'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - Advances received (over 12 months) HQ' where IDMacroContiCoge =2 AND IdCodice ='D.V.II.1'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Accounts payable - Trade accounts payable (Suppliers)' where IDMacroContiCoge =2 AND IdCodice ='D.VI'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - Trade payables (due within 12 months) HQ' where IDMacroContiCoge =2 AND IdCodice ='D.VI.I.1'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - Trade payables (due over 12 months) HQ' where IDMacroContiCoge =2 AND IdCodice ='D.VI.II.1'")
        ' 'D.VII' to 'D.X' follow the two-way maturity pattern without a location digit. Each of
        ' these items therefore has exactly three statements: the parent, '.I' and '.II'.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - Granted Debts' where IDMacroContiCoge =2 AND IdCodice ='D.VII'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - Granted Payables debt (due within 12 months)' where IDMacroContiCoge =2 AND IdCodice ='D.VII.I'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - Granted Payables debt (due after 12 months)' where IDMacroContiCoge =2 AND IdCodice ='D.VII.II'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - Due to subsidiaries' where IDMacroContiCoge =2 AND IdCodice ='D.VIII'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - subsidiary companies (due within 12 months)' where IDMacroContiCoge =2 AND IdCodice ='D.VIII.I'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - Due to subsidiaries (due after 12 months)' where IDMacroContiCoge =2 AND IdCodice ='D.VIII.II'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - Due to associated companies' where IDMacroContiCoge =2 AND IdCodice ='D.IX'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - Due to associated companies (due within 12 months)' where IDMacroContiCoge =2 AND IdCodice ='D.IX.I'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - Due to associated companies (due after 12 months)' where IDMacroContiCoge =2 AND IdCodice ='D.IX.II'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - Due to parent' where IDMacroContiCoge =2 AND IdCodice ='D.X'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - Due to parent (due within 12 months)' where IDMacroContiCoge =2 AND IdCodice ='D.X.I'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - Due to parent (due after 12 months)' where IDMacroContiCoge =2 AND IdCodice ='D.X.II'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - Taxes payable' where IDMacroContiCoge =2 AND IdCodice ='D.XI'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - Tax liabilities (due within 12 months) HQ' where IDMacroContiCoge =2 AND IdCodice ='D.XI.I.1'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - Tax liabilities (due over12 months) HQ' where IDMacroContiCoge =2 AND IdCodice ='D.XI.II.1'")
        ' The 'v /' in these labels is literal text and is stored as written. A slash needs no
        ' escaping inside an SQL string literal; only an apostrophe would.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - v / Social insurance Institutions' where IDMacroContiCoge =2 AND IdCodice ='D.XII'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - v / Social insurance (due within 12 m.) HQ' where IDMacroContiCoge =2 AND IdCodice ='D.XII.I.1'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - v / Social insurance (due over 12 m.) HQ' where IDMacroContiCoge =2 AND IdCodice ='D.XII.II.1'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Other debts' where IDMacroContiCoge =2 AND IdCodice ='D.XIII'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Other payables (due within 12 months) HQ' where IDMacroContiCoge =2 AND IdCodice ='D.XIII.I.1'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Other payables (due after 12 months) HQ' where IDMacroContiCoge =2 AND IdCodice ='D.XIII.II.1'")
        ' 'E.' is a key under group 3 as well; only the group 2 row takes this label.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Accrued expenses and deferred income' where IDMacroContiCoge =2 AND IdCodice ='E.'")
        ' Group 2's 'E.I' and 'E.II' receive labels that differ from the group 3 rows with the
        ' same codes.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Prepaid Revenues various' where IDMacroContiCoge =2 AND IdCodice ='E.I'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Prepaid Revenues - Aggio on loans' where IDMacroContiCoge =2 AND IdCodice ='E.II'")
        ' Group 4 receives the cost-side labels. IdCodice is compared as a quoted string, so
        ' 'B.06' matches only with its leading zero.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Production costs' where IDMacroContiCoge =4 AND IdCodice ='B.'")
        ' 'B.06' to 'B.14' form one consecutive run for group 4. The only other 'B.0x' code
        ' written is 'B.01', which appears later in the mixed block.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Production costs - for raw materials, supplies, consumables and goods' where IDMacroContiCoge =4 AND IdCodice ='B.06'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Production costs - for services' where IDMacroContiCoge =4 AND IdCodice ='B.07'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Production costs - Leases and Leasehold' where IDMacroContiCoge =4 AND IdCodice ='B.08'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Production costs - Personnel' where IDMacroContiCoge =4 AND IdCodice ='B.09'")
        ' Personnel costs split into lettered sub-codes 'B.09.a' to 'B.09.e'. Each is a separate
        ' row under group 4 with its own statement.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Production costs - Personnel Salaries and wages' where IDMacroContiCoge =4 AND IdCodice ='B.09.a'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Production costs - Personnel Social security' where IDMacroContiCoge =4 AND IdCodice ='B.09.b'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Production costs - for staff leaving indemnity' where IDMacroContiCoge =4 AND IdCodice ='B.09.c'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Production costs - Personnel Treatment of severance and similar' where IDMacroContiCoge =4 AND IdCodice ='B.09.d'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Production costs - Personnel costs Other staff' where IDMacroContiCoge =4 AND IdCodice ='B.09.e'")
        ' 'B.10' and its children 'B.10.a' to 'B.10.d' follow the same lettered pattern as 'B.09'.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Depreciation and amortization' where IDMacroContiCoge =4 AND IdCodice ='B.10'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Amortization of intangible fixed assets' where IDMacroContiCoge =4 AND IdCodice ='B.10.a'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Depreciation of fixed assets' where IDMacroContiCoge =4 AND IdCodice ='B.10.b'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Depreciation and amortization - Other write-downs of fixed assets' where IDMacroContiCoge =4 AND IdCodice ='B.10.c'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Depreciation and amortization - Writedowns. of receivables circ. and available during. Cash' where IDMacroContiCoge =4 AND IdCodice ='B.10.d'")
        ' 'B.11' to 'B.13' are single rows with no sub-codes written here.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Change in inventories' where IDMacroContiCoge =4 AND IdCodice ='B.11'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Risk provisions' where IDMacroContiCoge =4 AND IdCodice ='B.12'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Other provisions' where IDMacroContiCoge =4 AND IdCodice ='B.13'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Other operating expenses' where IDMacroContiCoge =4 AND IdCodice ='B.14'")
        ' 'B.14' and its sub-codes B.14.1 to B.14.4 all receive the same label. Sub-codes 1 to 3
        ' are set further down.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Other operating expenses' where IDMacroContiCoge =4 AND IdCodice ='B.14.4'")

        ' 'C.15' gets a parent statement, but 'C.16' does not: only its lettered and Roman
        ' children are renamed. A row keyed (4, 'C.16') would keep its earlier text.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Revenues from investments' where IDMacroContiCoge =4 AND IdCodice ='C.15'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Revenues from equity investments related to subsidiaries' where IDMacroContiCoge =4 AND IdCodice ='C.15.a'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Revenues from investments in associates' where IDMacroContiCoge =4 AND IdCodice ='C.15.b'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Revenues from other investments' where IDMacroContiCoge =4 AND IdCodice ='C.15.c'")
        ' Under 'C.16.a' the Roman level picks the counterpart, as the labels show: 'I'
        ' subsidiaries, 'II' associated companies, 'III' parent companies and 'IIII' other
        ' companies. 'C.16.d' uses the same four levels.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Revenues from other investments - From long-term receivables' where IDMacroContiCoge =4 AND IdCodice ='C.16.a'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Revenues from other investments - From long-term receivables (from subsidiaries)' where IDMacroContiCoge =4 AND IdCodice ='C.16.a.I'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Revenues from other investments - From long-term receivables (associated companies)' where IDMacroContiCoge =4 AND IdCodice ='C.16.a.II'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Revenues from other investments - From long-term receivables (from parent companies)' where IDMacroContiCoge =4 AND IdCodice ='C.16.a.III'")
        ' The code string must equal the stored value exactly, including the 'IIII' level used
        ' here.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Revenues from other investments - From long-term receivables (from other companies)' where IDMacroContiCoge =4 AND IdCodice ='C.16.a.IIII'")
        ' 'C.16.b' and 'C.16.c' are single rows, written only for group 4 in this method.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'From securities held immobilizz.ni not held partecip.ni' where IDMacroContiCoge =4 AND IdCodice ='C.16.b'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'From securities included in current assets partecip.ni' where IDMacroContiCoge =4 AND IdCodice ='C.16.c'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Revenues From receivables other than fixed assets' where IDMacroContiCoge =4 AND IdCodice ='C.16.d'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Revenues From receivables other than fixed assets - Interests from controlled' where IDMacroContiCoge =4 AND IdCodice ='C.16.d.I'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Revenues From receivables other than fixed assets - Interests from connected' where IDMacroContiCoge =4 AND IdCodice ='C.16.d.II'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Revenues From receivables other than fixed assets - Interests from controller' where IDMacroContiCoge =4 AND IdCodice ='C.16.d.III'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Revenues From receivables other than fixed assets - Interests from others' where IDMacroContiCoge =4 AND IdCodice ='C.16.d.IIII'")
        ' The financial income codes exist under group 1 as well as group 4, so the same five
        ' labels are written once for each group. Changing a label in one block does not change
        ' the other.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Revenues From receivables other than fixed assets' where IDMacroContiCoge =1 AND IdCodice ='C.16.d'")
        ' The group 1 copy covers only the 'd' branch. 'C.16.a' to 'C.16.c' and their children get
        ' no group 1 statement.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Revenues From receivables other than fixed assets - Interests from controlled' where IDMacroContiCoge =1 AND IdCodice ='C.16.d.I'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Revenues From receivables other than fixed assets - Interests from connected' where IDMacroContiCoge =1 AND IdCodice ='C.16.d.II'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Revenues From receivables other than fixed assets - Interests from controller' where IDMacroContiCoge =1 AND IdCodice ='C.16.d.III'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Revenues From receivables other than fixed assets - Interests from others' where IDMacroContiCoge =1 AND IdCodice ='C.16.d.IIII'")
        ' Interest charges 'C.17' and 'C.17.a' to 'C.17.d' are written for group 4 only. 'C.16.d',
        ' 'D.18' and 'E.20', by contrast, each have a group 1 copy.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Interest and other financial charges' where IDMacroContiCoge =4 AND IdCodice ='C.17'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Interest and other financial charges (in subsidiaries)' where IDMacroContiCoge =4 AND IdCodice ='C.17.a'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Interest and other financial charges (in associated companies)' where IDMacroContiCoge =4 AND IdCodice ='C.17.b'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Interest and other financial charges (in parent companies)' where IDMacroContiCoge =4 AND IdCodice ='C.17.c'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Interest and other financial charges (to other companies)' where IDMacroContiCoge =4 AND IdCodice ='C.17.d'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Revaluations' where IDMacroContiCoge =4 AND IdCodice ='D.18'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Revaluation of investments' where IDMacroContiCoge =4 AND IdCodice ='D.18.a'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Revaluation of financial assets' where IDMacroContiCoge =4 AND IdCodice ='D.18.b'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Revaluation of marketable securities' where IDMacroContiCoge =4 AND IdCodice ='D.18.c'")


        ' Same pairing for revaluations: group 1 and group 4 each hold their own copy of the D.18
        ' codes and are updated separately.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Revaluations' where IDMacroContiCoge =1 AND IdCodice ='D.18'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Revaluation of investments' where IDMacroContiCoge =1 AND IdCodice ='D.18.a'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Revaluation of financial assets' where IDMacroContiCoge =1 AND IdCodice ='D.18.b'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Revaluation of marketable securities' where IDMacroContiCoge =1 AND IdCodice ='D.18.c'")


        ' 'D.19' and its children have no group 1 copy; among these items only the 'D.18'
        ' revaluations are paired.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Writedowns' where IDMacroContiCoge =4 AND IdCodice ='D.19'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Losses from Equity' where IDMacroContiCoge =4 AND IdCodice ='D.19.a'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Write-downs of financial assets' where IDMacroContiCoge =4 AND IdCodice ='D.19.b'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Write-downs of marketable securities' where IDMacroContiCoge =4 AND IdCodice ='D.19.c'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Contingency - Revenues' where IDMacroContiCoge =4 AND IdCodice ='E.20'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Contingency - Other income' where IDMacroContiCoge =4 AND IdCodice ='E.20.a'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Contingency  - Other extraordinary income' where IDMacroContiCoge =4 AND IdCodice ='E.20.b'")

        ' Group 1 repeats the group 4 labels for the E.20 contingencies.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Contingency - Revenues' where IDMacroContiCoge =1 AND IdCodice ='E.20'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Contingency - Other income' where IDMacroContiCoge =1 AND IdCodice ='E.20.a'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Contingency  - Other extraordinary income' where IDMacroContiCoge =1 AND IdCodice ='E.20.b'")

        ' 'E.21' and its children exist only under group 4 here, unlike 'E.20', which is also
        ' written for group 1.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Contingency - Losses' where IDMacroContiCoge =4 AND IdCodice ='E.21'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Contingency  - Losses on disposals' where IDMacroContiCoge =4 AND IdCodice ='E.21.a'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Contingency - Other extraordinary charges' where IDMacroContiCoge =4 AND IdCodice ='E.21.b'")
        ' From 'E.G' on, group 4 uses a single letter after 'E.' rather than a number: 'E.G',
        ' 'E.H', 'E.I', 'E.K' and 'E.Z'. No statement targets any other letter, so rows with other
        ' letters keep their text.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Revenues taxes' where IDMacroContiCoge =4 AND IdCodice ='E.G'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Profit for the year' where IDMacroContiCoge =4 AND IdCodice ='E.H'")
        ' 'E.I' is also a key under group 3 and group 2, each with another label. This statement
        ' touches only the group 4 row.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Adjustments made exclusively for tax purposes' where IDMacroContiCoge =4 AND IdCodice ='E.I'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Provisions made solely for tax purposes' where IDMacroContiCoge =4 AND IdCodice ='E.K'")

        ' 'E.Z' is the last group 4 row of this block. Its label is all upper case and is stored
        ' exactly that way.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'PROFIT (LOSS)' where IDMacroContiCoge =4 AND IdCodice ='E.Z'")

        ' Group 1 takes the revenue-side labels, starting with the production value totals.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Total production value (revenues)' where IDMacroContiCoge =1 AND IdCodice ='A.'")
        ' This is the third 'A.' key in the method. Group 3 and group 2 each have their own 'A.'
        ' row with another label, and none of the three statements touches the other two rows.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Total production value (revenues) - Revenues from sales and services' where IDMacroContiCoge =1 AND IdCodice ='A.1'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Total production value (revenues) - Varian. Inventories of finished or semi-finished products' where IDMacroContiCoge =1 AND IdCodice ='A.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Total production value (revenues) - Change in work in progress' where IDMacroContiCoge =1 AND IdCodice ='A.3'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Total production value (revenues) - Increases in internal work immo.zioni' where IDMacroContiCoge =1 AND IdCodice ='A.4'")
        ' 'A.1' to 'A.5' are the group 1 production value items. 'A.1' gets further sub-codes,
        ' 'A.1.1' to 'A.1.9', in the mixed block below.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Total production value (revenues) - Other income' where IDMacroContiCoge =1 AND IdCodice ='A.5'")

        ' The statements from here to the memorandum accounts mix groups 1, 2, 3 and 4. Order
        ' carries no meaning as long as no two statements target the same group and code. If two
        ' did, the later one would win.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Provisions for risks and charges - tied funds to projects' where IDMacroContiCoge =2 AND IdCodice ='B.IV'")
        ' 'B.01' for group 4 is written here, apart from the 'B.06' to 'B.14' run above. Its
        ' position in the method does not change which row it hits.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Expenses for the Implementation of Projects' where IDMacroContiCoge =4 AND IdCodice ='B.01'")
        ' Group 1's 'A.1.x' revenue rows are written in the order 1, 3, 4 to 9, and then 2. For
        ' example, 'A.1.2' comes last but still changes only its own row.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Revenues for projects' where IDMacroContiCoge =1 AND IdCodice ='A.1.1'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Revenues from fund raising' where IDMacroContiCoge =1 AND IdCodice ='A.1.3'")
        ' 'C.IV.1.2' to 'C.IV.3.2' are the Loco counterparts of 'C.IV.1.1' to 'C.IV.3.1'. Both the
        ' kind digit and the location digit must match for the right row to be hit.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Loco Cash - Bank and postal accounts' where IDMacroContiCoge =3 AND IdCodice ='C.IV.1.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Cash Loco - Checks' where IDMacroContiCoge =3 AND IdCodice ='C.IV.2.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Cash Loco - Cash and cash equivalents' where IDMacroContiCoge =3 AND IdCodice ='C.IV.3.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Other revenues' where IDMacroContiCoge =1 AND IdCodice ='A.1.4'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Projects from Donations by Private' where IDMacroContiCoge =1 AND IdCodice ='A.1.5'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Revenues Contribution Projects Local Partner' where IDMacroContiCoge =1 AND IdCodice ='A.1.6'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Revenues Projects by Other Partners' where IDMacroContiCoge =1 AND IdCodice ='A.1.7'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Revenues Projects - Own Contribution' where IDMacroContiCoge =1 AND IdCodice ='A.1.8'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Projects Cash Contribution by Local Partner' where IDMacroContiCoge =1 AND IdCodice ='A.1.9'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Revenues from donations from private' where IDMacroContiCoge =1 AND IdCodice ='A.1.2'")
        ' 'Z.99' exists under both group 5 and group 6, and each group gets a different label.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Memorandum account' where IDMacroContiCoge =5 AND IdCodice ='Z.99'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Memorandum accounts - Closing and opening' where IDMacroContiCoge =6 AND IdCodice ='Z.99'")


        ' These are the FIELD and MIX counterparts of the HQ rows set earlier. When renaming one
        ' of the three, keep the others aligned by hand, since nothing here derives one from
        ' another.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Financial fixed assets - Other receivables (due within 12 months) FIELD' where IDMacroContiCoge =3 AND IdCodice ='B.III.2.d.I.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Financial fixed assets - Other receivables (due within 12 months) MIX' where IDMacroContiCoge =3 AND IdCodice ='B.III.2.d.I.3'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Financial fixed assets - Other receivables (due over 12 months) FIELD' where IDMacroContiCoge =3 AND IdCodice ='B.III.2.d.II.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Financial fixed assets - Other receivables (due over 12 months) MIX' where IDMacroContiCoge =3 AND IdCodice ='B.III.2.d.II.3'")

        ' Here the location suffix is written 'Field', while most other rows use 'FIELD'. The
        ' stored text follows the literal exactly, so a search by label may need to ignore case.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Other receivables (due within 12 months)  Field' where IDMacroContiCoge =3 AND IdCodice ='C.II.5.I.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Other receivables (due within 12 months)  MIX' where IDMacroContiCoge =3 AND IdCodice ='C.II.5.I.3'")

        cn.Execute("update GruppicogeRiclCee SET Conto = 'Other receivables (due after 12 months) Field' where IDMacroContiCoge =3 AND IdCodice ='C.II.5.II.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Other receivables (due after 12 months) MIX' where IDMacroContiCoge =3 AND IdCodice ='C.II.5.II.3'")

        ' Each payables item gets four statements in this block: within and after 12 months, each
        ' for location digits 2 and 3. For example, 'D.IV' gives 'D.IV.I.2', 'D.IV.I.3',
        ' 'D.IV.II.2' and 'D.IV.II.3'.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - Other loans (due within 12 months) FIELD' where IDMacroContiCoge =2 AND IdCodice ='D.IV.I.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - Other loans (due within 12 months) MIX' where IDMacroContiCoge =2 AND IdCodice ='D.IV.I.3'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - Other loans (due over 12 months) FIELD' where IDMacroContiCoge =2 AND IdCodice ='D.IV.II.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - Other loans (due over 12 months) MIX' where IDMacroContiCoge =2 AND IdCodice ='D.IV.II.3'")

        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - Advances received (within 12 months) FIELD' where IDMacroContiCoge =2 AND IdCodice ='D.V.I.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - Advances received (within 12 months) MIX' where IDMacroContiCoge =2 AND IdCodice ='D.V.I.3'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - Advances received (over 12 months) FIELD' where IDMacroContiCoge =2 AND IdCodice ='D.V.II.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - Advances received (over 12 months) MIX' where IDMacroContiCoge =2 AND IdCodice ='D.V.II.3'")

        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - Trade payables (due within 12 months) FIELD' where IDMacroContiCoge =2 AND IdCodice ='D.VI.I.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - Trade payables (due within 12 months) MIX' where IDMacroContiCoge =2 AND IdCodice ='D.VI.I.3'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - Trade payables (due over 12 months) FIELD' where IDMacroContiCoge =2 AND IdCodice ='D.VI.II.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - Trade payables (due over 12 months) MIX' where IDMacroContiCoge =2 AND IdCodice ='D.VI.II.3'")

        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - v / Social insurance (due within 12 m.) FIELD' where IDMacroContiCoge =2 AND IdCodice ='D.XII.I.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - v / Social insurance (due within 12 m.) MIX' where IDMacroContiCoge =2 AND IdCodice ='D.XII.I.3'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - v / Social insurance (due over 12 m.) FIELD' where IDMacroContiCoge =2 AND IdCodice ='D.XII.II.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - v / Social insurance (due over 12 m.) MIX' where IDMacroContiCoge =2 AND IdCodice ='D.XII.II.3'")

        cn.Execute("update GruppicogeRiclCee SET Conto = 'Other payables (due within 12 months) Field' where IDMacroContiCoge =2 AND IdCodice ='D.XIII.I.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Other payables (due within 12 months) MIX' where IDMacroContiCoge =2 AND IdCodice ='D.XIII.I.3'")

        cn.Execute("update GruppicogeRiclCee SET Conto = 'Other payables (due after 12 months) Field' where IDMacroContiCoge =2 AND IdCodice ='D.XIII.II.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Other payables (due after 12 months) MIX' where IDMacroContiCoge =2 AND IdCodice ='D.XIII.II.3'")

        ' Both codes get the same label text, but each still needs its own statement because the
        ' match is on the exact code.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Other receivables (due within 12 months)' where IDMacroContiCoge =3 AND IdCodice ='C.II.5.02.3'")
        ' 'C.II.5.01.3' and 'C.II.5.02.3' use two-digit middle levels. They are therefore separate
        ' keys from 'C.II.5.I.3' and 'C.II.5.II.3' above and are changed only by these two
        ' statements.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Other receivables (due within 12 months)' where IDMacroContiCoge =3 AND IdCodice ='C.II.5.01.3'")

        ' The 'D.XI' FIELD and MIX rows come after those for 'D.XII' and 'D.XIII'. The order has
        ' no effect, because every key in this block is distinct.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - Tax liabilities (due within 12 months) FIELD' where IDMacroContiCoge =2 AND IdCodice ='D.XI.I.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - Tax liabilities (due within 12 months) MIX' where IDMacroContiCoge =2 AND IdCodice ='D.XI.I.3'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - Tax liabilities (due over12 months) FIELD' where IDMacroContiCoge =2 AND IdCodice ='D.XI.II.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Payables - Tax liabilities (due over12 months) MIX' where IDMacroContiCoge =2 AND IdCodice ='D.XI.II.3'")


        ' These complete the severance rows. With (2, 'C.I.1') set as HQ earlier, location digits
        ' 1 to 3 all have a label.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Severance employment termination FIELD' where IDMacroContiCoge =2 AND IdCodice ='C.I.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Severance employment termination MIX' where IDMacroContiCoge =2 AND IdCodice ='C.I.3'")

        ' B.14.1 to B.14.3 join B.14 and B.14.4 under one label.
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Other operating expenses' where IDMacroContiCoge =4 AND IdCodice ='B.14.1'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Other operating expenses' where IDMacroContiCoge =4 AND IdCodice ='B.14.2'")
        cn.Execute("update GruppicogeRiclCee SET Conto = 'Other operating expenses' where IDMacroContiCoge =4 AND IdCodice ='B.14.3'")

        ' Tipoanagrafica is matched on idTipoanagrafica. Ids 14 to 16 have no statement, so those
        ' rows keep whatever text they already hold. The two-letter tag before the hyphen is part
        ' of the stored label, not a separate column.
        cn.Execute("Update Tipoanagrafica Set Tipoanagrafe = 'CL-Debitors' where idTipoanagrafica = 1")
        ' Ids 1 to 13 and 17 to 21 are written. For example, splitting 'CL-Debitors' at the hyphen
        ' gives the tag 'CL' and the text 'Debitors'.
        cn.Execute("Update Tipoanagrafica Set Tipoanagrafe = 'SL-Supplier' where idTipoanagrafica = 2")
        cn.Execute("Update Tipoanagrafica Set Tipoanagrafe = 'SC-Consultant' where idTipoanagrafica = 3")
        cn.Execute("Update Tipoanagrafica Set Tipoanagrafe = 'SD-Employee' where idTipoanagrafica = 4")
        cn.Execute("Update Tipoanagrafica Set Tipoanagrafe = 'PS-Collaborator' where idTipoanagrafica = 5")
        cn.Execute("Update Tipoanagrafica Set Tipoanagrafe = 'DI-Donor Italy' where idTipoanagrafica = 6")
        cn.Execute("Update Tipoanagrafica Set Tipoanagrafe = 'LS-Local Staff' where idTipoanagrafica = 7")
        ' The literal ends with a space, so the stored label is 'DP-Private Donor' followed by one
        ' trailing space. A comparison that does not trim will not match the value without that
        ' space.
        cn.Execute("Update Tipoanagrafica Set Tipoanagrafe = 'DP-Private Donor ' where idTipoanagrafica = 8")
        ' Ids 9 and 10 carry '(System)' in the label. Id 21 has its own tag, 'CH', and a different
        ' label from 'CI-Customer (System)'.
        cn.Execute("Update Tipoanagrafica Set Tipoanagrafe = 'CI-Customer (System)' where idTipoanagrafica = 9")
        cn.Execute("Update Tipoanagrafica Set Tipoanagrafe = 'SI-Suppliers (System)' where idTipoanagrafica = 10")
        cn.Execute("Update Tipoanagrafica Set Tipoanagrafe = 'SO-Members' where idTipoanagrafica = 11")
        cn.Execute("Update Tipoanagrafica Set Tipoanagrafe = 'VO-Volunteer' where idTipoanagrafica = 12")
        cn.Execute("Update Tipoanagrafica Set Tipoanagrafe = 'BE-Beneficiaries' where idTipoanagrafica = 13")
        cn.Execute("Update Tipoanagrafica Set Tipoanagrafe = 'ST-Donors' where idTipoanagrafica = 17")
        cn.Execute("Update Tipoanagrafica Set Tipoanagrafe = 'SP-Sponsor' where idTipoanagrafica = 18")
        cn.Execute("Update Tipoanagrafica Set Tipoanagrafe = 'ES-Expat staff' where idTipoanagrafica = 19")
        ' Here a space follows the hyphen, so splitting at the hyphen leaves ' Donor on field'
        ' with a leading space.
        cn.Execute("Update Tipoanagrafica Set Tipoanagrafe = 'DL- Donor on field' where idTipoanagrafica = 20")
        cn.Execute("Update Tipoanagrafica Set Tipoanagrafe = 'CH-Customers' where idTipoanagrafica = 21")

        ' TabellaContiUtili is matched on ID, here 1 to 35 in sequence. Only Description is
        ' written, so the IDs stay as they are.
        cn.Execute("Update TabellaContiUtili Set Description = 'Opening Balance sheets' where ID = 1")
        ' The 35 labels written to this table are all different from one another. Each ID receives
        ' exactly one statement.
        cn.Execute("Update TabellaContiUtili Set Description = 'Closing Economic Accounts' where ID = 2")
        cn.Execute("Update TabellaContiUtili Set Description = 'Profit Financial year (Income Statement)' where ID = 3")
        cn.Execute("Update TabellaContiUtili Set Description = 'Profit Financial year (Finacial Statement)' where ID = 4")
        cn.Execute("Update TabellaContiUtili Set Description = 'Closing Balance Sheet Accounts' where ID = 5")
        cn.Execute("Update TabellaContiUtili Set Description = 'Opening Warehouse (Profit and Loss Account)' where ID = 6")
        cn.Execute("Update TabellaContiUtili Set Description = 'Loans for projects (Finacial  Account)' where ID = 7")
        ' IDs 8 to 11 hold one-word party categories. Nothing in this method links them to the
        ' Tipoanagrafica rows above; the two tables are updated independently.
        cn.Execute("Update TabellaContiUtili Set Description = 'Clients' where ID = 8")
        cn.Execute("Update TabellaContiUtili Set Description = 'Suppliers' where ID = 9")
        cn.Execute("Update TabellaContiUtili Set Description = 'Staff' where ID = 10")
        cn.Execute("Update TabellaContiUtili Set Description = 'Collaborators' where ID = 11")
        cn.Execute("Update TabellaContiUtili Set Description = 'Free account' where ID = 12")
        cn.Execute("Update TabellaContiUtili Set Description = 'Cash/Safe' where ID = 13")
        cn.Execute("Update TabellaContiUtili Set Description = 'Bank' where ID = 14")
        cn.Execute("Update TabellaContiUtili Set Description = 'Banks liabilities' where ID = 15")
        cn.Execute("Update TabellaContiUtili Set Description = 'Provisional account' where ID = 16")
        cn.Execute("Update TabellaContiUtili Set Description = 'Rounding' where ID = 17")
        cn.Execute("Update TabellaContiUtili Set Description = 'Revenues from currency exchange' where ID = 18")
        cn.Execute("Update TabellaContiUtili Set Description = 'Loss from currency exchange' where ID = 19")
        cn.Execute("Update TabellaContiUtili Set Description = 'Non eligible expenditures' where ID = 20")
        cn.Execute("Update TabellaContiUtili Set Description = 'Losses  for Interest' where ID = 21")
        cn.Execute("Update TabellaContiUtili Set Description = 'Expenditure for Bank accounts' where ID = 22")
        cn.Execute("Update TabellaContiUtili Set Description = 'Cash charges' where ID = 23")
        cn.Execute("Update TabellaContiUtili Set Description = 'charges Past Due' where ID = 24")
        cn.Execute("Update TabellaContiUtili Set Description = 'Interest Expense C / C' where ID = 25")
        cn.Execute("Update TabellaContiUtili Set Description = 'Fund Risks losses on  Changes' where ID = 26")
        cn.Execute("Update TabellaContiUtili Set Description = 'Pending Exchange rates' where ID = 27")
        cn.Execute("Update TabellaContiUtili Set Description = 'Contingent - Loss for change difference' where ID = 28")
        cn.Execute("Update TabellaContiUtili Set Description = 'Contingent - Active for change difference' where ID = 29")
        cn.Execute("Update TabellaContiUtili Set Description = 'Debts for  Withholding Tax' where ID = 30")
        cn.Execute("Update TabellaContiUtili Set Description = 'Donations Received C / Economic' where ID = 31")
        cn.Execute("Update TabellaContiUtili Set Description = 'Own Quote from donations received' where ID = 32")
        cn.Execute("Update TabellaContiUtili Set Description = 'Taxes C / Economic' where ID = 33")
        cn.Execute("Update TabellaContiUtili Set Description = 'Taxes -  Debits' where ID = 34")
        ' ID 35 closes the run. A row with a higher ID would need a new statement to receive
        ' English text.
        cn.Execute("Update TabellaContiUtili Set Description = 'Withholding Tax on site' where ID = 35")

        ' TabellaContiUtiliContributi gets four rows, ids 1 to 4. The 'MA Active' and 'MA Passive'
        ' prefixes are part of the stored text.
        cn.Execute("Update TabellaContiUtiliContributi  Set Description = 'MA Active: project to be implemented' where id  = 1")
        ' Id 1 is the only 'MA Active' row; ids 2 to 4 are all 'MA Passive' and differ only in the
        ' text after the colon.
        cn.Execute("Update TabellaContiUtiliContributi  Set Description = 'MA Passive: Donor Contribution' where id  = 2")
        cn.Execute("Update TabellaContiUtiliContributi  Set Description = 'MA Passive: Contribution Ong' where id  = 3")
        cn.Execute("Update TabellaContiUtiliContributi  Set Description = 'MA Passive: Contribution Partners' where id  = 4")

        ' TabellaContiUtiliTransfersHq is matched on id 1 to 35. Several ids end up with the same
        ' label, for instance 14 and 27 both become 'Advances to expatriates'. A row therefore
        ' cannot be found by its label alone and must be looked up by id.
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Funds allocated to projects' where id  = 1")
        ' Ids 2, 7, 16, 23 to 26, 28, 29 and 32 start with 'Funds for projects' or 'Funds for
        ' Projects', which differ in case. A prefix search on the label has to ignore case to find
        ' all of them.
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Funds for projects - Funds received' where id  = 2")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Credit reports presented - Donor' where id  = 3")
        ' Ids 4, 12 and 16 store their labels with one trailing space, because that space sits
        ' inside the quotes.
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Revenues Contribution Donor ' where id  = 4")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Projects - Loans or expenses advanced' where id  = 5")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Projects - Due  for expenses anticipated' where id  = 6")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Funds for projects - loan to projects' where id  = 7")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Credit reports submitted Own Quote' where id  = 8")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Credit reports presented Quote from others' where id  = 9")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Closing -Transitory Account  (Economic)' where id  = 10")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'xx' where id  = 11")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Revenues Own contribution ' where id  = 12")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Revenues contribution Other Partners' where id  = 13")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Advances to expatriates' where id  = 14")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Revenues Own contribution - non cash' where id  = 15")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Funds for Projects - Partner Contribution ' where id  = 16")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Revenues Partner Contribution' where id  = 17")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Revenues for activities by project' where id  = 18")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'xx' where id  = 19")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Recovery of expenses from projects' where id  = 20")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Debts V / Donor - Tranche received' where id  = 21")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Advances to projects' where id  = 22")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Funds for Projects - Donor Contribution' where id  = 23")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Funds for Projects - Own Contribution' where id  = 24")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Funds for Projects - Contribution Other Partners' where id  = 25")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Funds for Projects - Contribution from Private Donor' where id  = 26")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Advances to expatriates' where id  = 27")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Funds for projects - Sending from site to site' where id  = 28")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Funds for projects - Reception on site from headquarters' where id  = 29")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Funds for own projects - Payables to Beneficiaries for Humanitarian Support' where id  = 30")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Funds for own projects - credits for losses Humanitarian Support' where id  = 31")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Funds for projects - Transfers from site to site' where id  = 32")
        ' Ids 33 and 34 share all their text except the final '(A)' and '(D)', so only the last
        ' characters tell them apart.
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Debts V / Donor - C / intake Proceeds Donor (A)' where id  = 33")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Debts V / Donor - C / intake Proceeds Donor (D)' where id  = 34")
        cn.Execute("Update TabellaContiUtiliTransfersHq   Set Description = 'Debts V / Donor - C / Cash Donor contributionson Site (A)' where id  = 35")

        ' IvaTipoTrattamento is matched on Tipo, which here takes 1 to 8 and 97 to 99. Tipo 97 is
        ' written after 98 and 99, which has no effect because each Tipo has exactly one
        ' statement.
        cn.Execute("Update IvaTipoTrattamento   Set Descrizione = 'Total Invoice' where Tipo= 1")
        ' Each Descrizione starts with a short tag before the hyphen, for example 'I' for Tipo 2
        ' and 'Es' for Tipo 5. 'E' (Tipo 4) and 'Es' (Tipo 5) share a first letter, so a tag has
        ' to be read up to the hyphen, not by its first character.
        cn.Execute("Update IvaTipoTrattamento   Set Descrizione = 'I - Taxable' where Tipo= 2")
        cn.Execute("Update IvaTipoTrattamento   Set Descrizione = 'N - Non Taxable' where Tipo= 3")
        cn.Execute("Update IvaTipoTrattamento   Set Descrizione = 'E - Exempted' where Tipo= 4")
        cn.Execute("Update IvaTipoTrattamento   Set Descrizione = 'Es- Excluded' where Tipo= 5")
        cn.Execute("Update IvaTipoTrattamento   Set Descrizione = 'F - Vat Non Ded.' where Tipo= 6")
        cn.Execute("Update IvaTipoTrattamento   Set Descrizione = 'P - Vat Partially Ded.ble' where Tipo= 7")
        ' Tipo 97 to 99 are the only values above 8 written here. The tags of 98 and 99, 'IVn' and
        ' 'IVA', differ only in their third character.
        cn.Execute("Update IvaTipoTrattamento   Set Descrizione = 'IVn - VAT Non Deduc.' where Tipo= 98")
        cn.Execute("Update IvaTipoTrattamento   Set Descrizione = 'IVA - VAT deducted' where Tipo= 99")
        cn.Execute("Update IvaTipoTrattamento   Set Descrizione = 'VAT - Ded.Perc.' where Tipo= 97")

        ' Tipo 8 comes after the 90s and is set apart by a blank line. As with Tipo 97, its
        ' position carries no meaning.
        cn.Execute("Update IvaTipoTrattamento   Set Descrizione = 'S - Iva in Sospensione' where Tipo= 8")

        ' AreeBilanci is matched on IdAreaBil. 0 is a real key in this table and is written last,
        ' after 1 to 5.
        cn.Execute("Update AreeBilanci   Set Descrizione = 'Core Activities' where IdAreaBil= 1")
        ' Only Descrizione changes. The IdAreaBil values 0 to 5 stay as they are, so anything that
        ' refers to an area by id still points to the same row.
        cn.Execute("Update AreeBilanci   Set Descrizione = 'Fund Raising' where IdAreaBil= 2")
        cn.Execute("Update AreeBilanci   Set Descrizione = 'Other activities' where IdAreaBil= 3")
        cn.Execute("Update AreeBilanci   Set Descrizione = 'Financial and Other Revenues/Losses' where IdAreaBil= 4")
        cn.Execute("Update AreeBilanci   Set Descrizione = 'General Expenditures' where IdAreaBil= 5")
        cn.Execute("Update AreeBilanci   Set Descrizione = 'Finacial accounts' where IdAreaBil= 0")

    End Sub

End Class
