' Assembles the text of a grouped ledger-balance query in the shared VariabiliComuni.sql, choosing
' columns, joins, group keys and sort keys from the state of the form's check boxes. The ledger
' table named by NomeContabilità is reached from OrdineBilancio through gruppicoge. It is narrowed
' by F_Filtra and a date filter, and, when C_Progetto is set and Check7 is off, by dropping
' transactions that touch the accounts given by Id_contoApertura, Id_contoChiusuraP or
' Id_contoChiusuraE. One grouped SELECT is written when DataInizio.Text equals F_DataEsercizio();
' otherwise a SELECT for gruppicoge.idmacro 4 is joined by UNION to a SELECT for the other groups,
' each with its own date filter, GROUP BY and HAVING. One ORDER BY closes both forms. Each option
' is tested separately in the column list, the joins, the group keys and the sort keys, so those
' places must change together.
Imports System.Data.OleDb
Partial Friend Class EsportaInExcel
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Takes no arguments and returns nothing; its whole result is the text left in
    ''' VariabiliComuni.sql. Both branches begin by assigning "SELECT " to that field, so any query
    ''' text it held before the call is replaced. The check boxes, DataInizio and C_Progetto are
    ''' read at the moment of the call.
    ''' </summary>
    Private Sub RidimensionaSaldi()

        ' With Resume Next active, any statement that raises, including one of the F_ or Id_
        ' calls, is skipped and building carries on. VariabiliComuni.sql can then be missing a
        ' piece, and no error reaches the caller.
        On Error Resume Next
        ' Holds the GROUP BY key list of the SELECT being built, and sometimes its HAVING clause
        ' too. It is cleared before each SELECT gathers its keys and is spliced in after that
        ' SELECT's filters, so the two UNION arms never share a list.
        Dim RaggruppamentoRicerca As String

        ' Reference length for the leading-comma test. While group keys are gathered it is 0, and
        ' for ORDER BY it becomes the query length just after the ORDER BY keyword. Being a Short,
        ' it holds values up to 32767.
        Dim lunghezza As Short
        ' This test picks the query shape. When the start date equals F_DataEsercizio(), one
        ' SELECT covers every group, dated by F_FiltraDateSaldi. Otherwise two SELECTs are joined
        ' by UNION: one for gruppicoge.idmacro = 4 and one for every other idmacro, the second
        ' dated by F_FiltraDateSaldiPatrimoniali.
        If DataInizio.Text = F_DataEsercizio() Then
            ' The query is only built here, into the shared VariabiliComuni.sql, and is run
            ' elsewhere. Each option must be applied the same way in SELECT, JOIN, GROUP BY and
            ' ORDER BY. Otherwise the query refers to an alias that was never joined, or to a
            ' selected column that is neither grouped nor aggregated.
            VariabiliComuni.sql = "SELECT "


            'se ci sono consolidamenti metto ordine vuoto
            If Check17.CheckState = System.Windows.Forms.CheckState.Unchecked Then
                ' Every option writes either a real column or a constant under the same alias, so
                ' the column count and order never change. The UNION in the other branch needs
                ' both arms to line up column by column, and anything reading the result can rely
                ' on fixed positions.
                VariabiliComuni.sql += "" & vbCrLf & " OrdineBilancio.Ordine"
                ' Each fragment starts with vbCrLf, and every column after the first also starts
                ' with a comma. The first column after SELECT, Ordine here or the constant 0 as
                ' Ordine below, is the only one written without a comma.
                VariabiliComuni.sql += "" & vbCrLf & ", OrdineBilancio.IDMacro"
                VariabiliComuni.sql += "" & vbCrLf & ", OrdineBilancio.Natura "
                ' IdGruppi, BudgetItem, Gruppi and Sottogruppi come from gruppicoge through a LEFT
                ' JOIN. For a balance-order row with no matching group they come out NULL, and
                ' that row's sums are NULL too, since no ledger row can join to it.
                VariabiliComuni.sql += "" & vbCrLf & ", gruppicoge.IdGruppi "
                VariabiliComuni.sql += "" & vbCrLf & ", gruppicoge.BudgetItem "
                VariabiliComuni.sql += "" & vbCrLf & ", gruppicoge.Gruppi "
                VariabiliComuni.sql += "" & vbCrLf & ", gruppicoge.Sottogruppi "
                ' Check15 splits the result per account. contoreport and nomeconto are read from
                ' alias C, which exists only because the conti join further down is added under
                ' this same check.
                If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                    VariabiliComuni.sql += "" & vbCrLf & ", C.contoreport"
                    VariabiliComuni.sql += "" & vbCrLf & ", C.nomeconto  as nomeconto"

                Else
                    VariabiliComuni.sql += "" & vbCrLf & ", '' as contoreport"
                    VariabiliComuni.sql += "" & vbCrLf & ", '' as nomeconto"

                End If
            Else
                ' With Check17 checked, the balance-order and group fields become constants. Rows
                ' from different groups are then no longer told apart and collapse into one row
                ' per remaining grouping key.
                VariabiliComuni.sql += "" & vbCrLf & " 0 as Ordine"
                ' Ordine and IDMacro become the number 0, while Natura and the four group fields
                ' become empty strings. The UNION arms below write the very same constants, so
                ' with Check17 checked both arms agree column by column in value as well as in
                ' position.
                VariabiliComuni.sql += "" & vbCrLf & ", 0 as IDMacro"
                VariabiliComuni.sql += "" & vbCrLf & ", '' as Natura "
                VariabiliComuni.sql += "" & vbCrLf & ", '' as IdGruppi "
                VariabiliComuni.sql += "" & vbCrLf & ", '' as BudgetItem "
                VariabiliComuni.sql += "" & vbCrLf & ", '' as Gruppi "
                VariabiliComuni.sql += "" & vbCrLf & ", '' as Sottogruppi "
                ' Check15 keeps its effect under Check17. The group fields are collapsed, but the
                ' account columns stay real, so the result comes out as one row per account rather
                ' than one row per group.
                If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                    VariabiliComuni.sql += "" & vbCrLf & ", C.contoreport"
                    VariabiliComuni.sql += "" & vbCrLf & ", C.nomeconto  as nomeconto"

                Else
                    VariabiliComuni.sql += "" & vbCrLf & ", '' as contoreport"
                    VariabiliComuni.sql += "" & vbCrLf & ", '' as nomeconto"

                End If
            End If

            ' badge is a real column when Check17 is unchecked or Check15 is checked, and the
            ' GROUP BY below uses the same condition. The two must stay identical, because a
            ' selected P.badge that isn't grouped makes the query invalid.
            If Check17.CheckState = System.Windows.Forms.CheckState.Unchecked Or Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & ", P.badge  "
            Else
                VariabiliComuni.sql += "" & vbCrLf & ", '' as badge  "
            End If
            ' Check14 brings in the counterpart's company name, nomesocietà from contatti via
            ' alias CC. The column is named Deb_Creditor whether it holds that name or the empty
            ' string.
            If Check14.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & ", CC.nomesocietà as Deb_Creditor"
            Else
                VariabiliComuni.sql += "" & vbCrLf & ", '' as Deb_Creditor "
            End If
            ' Check8 shows the currency description from Valute via alias V under the name Curr.
            ' The matching IdValuta column and the V join are added under the same check further
            ' down.
            If Check8.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & ", V.Descrizione as Curr"
            Else
                VariabiliComuni.sql += "" & vbCrLf & ", '' as Curr "
            End If


            ' Currency nets deposits against withdrawals on the Importo amounts, and Euro does the
            ' same on the euro amounts. For example, two rows with deposits 100 and 0 and
            ' withdrawals 0 and 30 give 70.
            VariabiliComuni.sql += "" & vbCrLf & ", Sum(P.ImportoDepositi-P.ImportoPrelievi) as Currency "
            VariabiliComuni.sql += "" & vbCrLf & ", Sum(P.EuroDepositi-P.EuroPrelievi) as Euro "


            ' Without Check16 the rows are not split by ISO code, so the Currency sum spans every
            ' currency in the group. The column therefore carries the literal 'Many' instead of a
            ' code.
            If Check16.CheckState = System.Windows.Forms.CheckState.Checked Then
                ' With Check16, P.IsoValuta is both selected and grouped, so each ISO code gets
                ' its own row and Currency adds amounts of one code only. For example, 100 in one
                ' code and 50 in another give two rows instead of a single 150.
                VariabiliComuni.sql += "" & vbCrLf & ", P.IsoValuta "
            Else
                VariabiliComuni.sql += "" & vbCrLf & ", 'Many' as IsoValuta "
            End If
            ' Report is the sum of DareRendiconto minus AvereRendiconto over the grouped rows.
            VariabiliComuni.sql += "" & vbCrLf & ", Sum(P.DareRendiconto-P.AvereRendiconto) as Report "
            ' TassoCambio is a plain average of the row rates, not weighted by amount. Rates 1.10
            ' and 1.20 give 1.15 whether the rows hold 10 or 10,000.
            VariabiliComuni.sql += "" & vbCrLf & ", Avg(P.TassoCambio) as TassoCambio "
            ' Check10 selects the short project title. Progetti is joined without an alias, so the
            ' table name itself qualifies the column here and in the GROUP BY.
            If Check10.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & ", Progetti.TitoloBreve as Progetto "
            Else
                VariabiliComuni.sql += "" & vbCrLf & ", '' as Progetto "
            End If
            ' Check11 adds the city of the competence site as Comp, read through alias EE.
            If Check11.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & ", EE.Città as Comp "
            Else
                VariabiliComuni.sql += "" & vbCrLf & ", '' as Comp "
            End If

            ' Check12 adds the city of the administrative site as Field, read through alias EEE.
            If Check12.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & ", EEE.Città as Field "
            Else
                VariabiliComuni.sql += "" & vbCrLf & ", '' as Field"
            End If

            ' IdConto is a real column only with Check15, in step with contoreport, nomeconto and
            ' the join to conti.
            If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & ", P.IdConto "
            Else
                VariabiliComuni.sql += "" & vbCrLf & ", 0 as idconto"
            End If

            ' IdGruppo follows Check17 like the balance-order fields. With Check17 checked it is
            ' the constant 0 and is not grouped.
            If Check17.CheckState = System.Windows.Forms.CheckState.Unchecked Then
                VariabiliComuni.sql += "" & vbCrLf & ", P.IdGruppo "
            Else
                VariabiliComuni.sql += "" & vbCrLf & ", 0 as IdGruppo "
            End If
            ' The id columns come after the descriptive columns, one per option, so each shown
            ' name travels with its key. Under Check10, for example, Progetto is followed further
            ' on by IdProgettorendiconto.
            If Check10.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & ", P.IdProgettorendiconto "
            Else
                VariabiliComuni.sql += "" & vbCrLf & ", 0 as IdProgettorendiconto "
            End If
            If Check11.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & ", P.IdSedeCompetenza "
            Else
                VariabiliComuni.sql += "" & vbCrLf & ", 0 as IdSedeCompetenza "
            End If
            If Check12.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & ", P.IdSedeAmm "
            Else
                VariabiliComuni.sql += "" & vbCrLf & ", 0 as IdSedeAmm "
            End If

            ' Under Check8 both V.Descrizione and P.IdValuta are selected and grouped, so two
            ' currencies that share a description still stay in separate rows.
            If Check8.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & ", P.IdValuta "
            Else
                VariabiliComuni.sql += "" & vbCrLf & ", 0 as IdValuta "
            End If

            ' Under Check14 both the company name and P.idcontatto are grouped, so two contacts
            ' with the same company name give two rows.
            If Check14.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & ", P.idcontatto"
            Else
                VariabiliComuni.sql += "" & vbCrLf & ", 0 as IdContatto "

            End If

            ' The join chain starts at OrdineBilancio and reaches P only through
            ' gruppicoge.IDGruppo. Ledger rows whose idgruppo has no gruppicoge entry never enter
            ' the sums.
            VariabiliComuni.sql += "" & vbCrLf & " FROM "
            ' OrdineBilancio drives the query. Every join that follows is a LEFT JOIN, so the
            ' joins alone drop none of its rows; whether a row survives is decided by the WHERE
            ' conditions added later.
            VariabiliComuni.sql += "" & vbCrLf & " OrdineBilancio "
            ' One balance-order row can match many gruppicoge rows through IDMacroContiCoge =
            ' IDMacro, and each of those can match many ledger rows. The sums are taken over this
            ' fan-out.
            VariabiliComuni.sql += "" & vbCrLf & " LEFT JOIN gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro"
            ' NomeContabilità is pasted in as the table name and aliased P. The NOT EXISTS below
            ' reads the same table again as B.
            VariabiliComuni.sql += "" & vbCrLf & " LEFT JOIN " & NomeContabilità & "  AS P  ON gruppicoge.IDGruppo = P.idgruppo"
            ' Each lookup join is added only when its option is on, matching the SELECT above. V,
            ' Progetti, EE, EEE, C and CC are referenced only under the same checks, so a check
            ' test changed in one place must be changed in all of them.
            If Check8.CheckState = System.Windows.Forms.CheckState.Checked Then
                ' Valute is matched on P.IdValuta = V.Id. A ledger row whose currency id has no
                ' match keeps its amounts in the sums, with Curr NULL.
                VariabiliComuni.sql += "" & vbCrLf & " LEFT JOIN Valute AS V ON P.IdValuta = V.Id "
            End If
            If Check10.CheckState = System.Windows.Forms.CheckState.Checked Then
                ' Progetti is matched on its ID column. A ledger row with no matching project
                ' still counts, grouped under a NULL title.
                VariabiliComuni.sql += "" & vbCrLf & " LEFT JOIN Progetti  ON P.IdProgettorendiconto = Progetti.ID "
            End If
            If Check11.CheckState = System.Windows.Forms.CheckState.Checked Then
                ' ElencoSedi is joined twice under two aliases, EE on IdSedecompetenza and EEE on
                ' IdSedeAmm, so Comp and Field can hold different cities for the same row.
                VariabiliComuni.sql += "" & vbCrLf & " LEFT JOIN ElencoSedi AS EE ON P.IdSedecompetenza = EE.IdSede "
            End If
            If Check12.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & " LEFT JOIN ElencoSedi AS EEE ON P.IdSedeamm = EEE.IdSede "
            End If

            If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                ' conti supplies contoreport and nomeconto through P.Idconto = C.idconto. An
                ' account id missing from conti leaves its amounts grouped under NULL names.
                VariabiliComuni.sql += "" & vbCrLf & " LEFT JOIN conti AS C ON P.Idconto = C.idconto "
            End If
            If Check14.CheckState = System.Windows.Forms.CheckState.Checked Then
                ' The contatti join feeds Deb_Creditor. With Check14 off, neither this join nor
                ' any CC reference is written, so the query does not read contatti at all.
                VariabiliComuni.sql += "" & vbCrLf & " LEFT JOIN contatti CC ON P.Idcontatto = CC.idcontatto "
            End If

            ' The filters are appended straight after the joins and before GROUP BY. The
            ' conditions added next start with AND, so they depend on these calls having written
            ' the WHERE.
            VariabiliComuni.sql &= F_Filtra()
            ' F_FiltraDateSaldi sets the date window for the single query. In the UNION branch it
            ' is used only by the idmacro 4 arm.
            VariabiliComuni.sql &= F_FiltraDateSaldi()

            ' When C_Progetto is set and Check7 is off, every row of a transaction that has any
            ' line on Id_contoApertura(), Id_contoChiusuraP() or Id_contoChiusuraE() is left out.
            ' A transaction is matched on NumeroTransazione together with idsede, so equal numbers
            ' at different sites stay separate.
            If Not IsNothing.IsNt(C_Progetto) And Check7.CheckState <> System.Windows.Forms.CheckState.Checked Then
                ' The exclusion opens with AND after both filters, so it only narrows the rows
                ' they already kept. It is written only when Not IsNothing.IsNt(C_Progetto) holds
                ' and Check7 is not checked; with Check7 checked every transaction stays.
                VariabiliComuni.sql += "" & vbCrLf & " and "
                VariabiliComuni.sql += "" & vbCrLf & " (NOT EXISTS"
                ' The subquery reads the same ledger table again as B. It is tied to the outer row
                ' P only through the correlated conditions that follow, so its answer depends on
                ' each outer row.
                VariabiliComuni.sql += "" & vbCrLf & " (SELECT Numerotransazione FROM  " & NomeContabilità & " AS B "
                VariabiliComuni.sql += "" & vbCrLf & "  WHERE"
                VariabiliComuni.sql += "" & vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
                VariabiliComuni.sql += "" & vbCrLf & " and B.idsede = P.idsede)"
                ' The account tests are ORed inside one bracket and joined to the transaction
                ' match by AND. A transaction is therefore excluded if any one of its lines uses
                ' any one of the listed accounts.
                VariabiliComuni.sql += "" & vbCrLf & " and ("
                ' The account ids are concatenated as text into the subquery. Each Id_ call must
                ' therefore return something that reads as a valid SQL value.
                VariabiliComuni.sql += "" & vbCrLf & " b.idconto = " & Id_contoApertura()
                VariabiliComuni.sql += "" & vbCrLf & " or"
                VariabiliComuni.sql += "" & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
                VariabiliComuni.sql += "" & vbCrLf & " or"
                VariabiliComuni.sql += "" & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
                ' Three closing brackets end, in order, the account group, the subquery and the
                ' NOT EXISTS group. Any bracket added above needs a matching one here.
                VariabiliComuni.sql += "" & vbCrLf & "))) "

            End If

            ' lunghezza stays 0 here, so Len(RaggruppamentoRicerca) > lunghezza just means a key
            ' is already in the list. That decides whether the next key needs a leading comma.
            RaggruppamentoRicerca = ""
            lunghezza = 0
            ' Only real columns are grouped. The constant placeholders written in the SELECT need
            ' no GROUP BY entry.
            If Check17.CheckState = System.Windows.Forms.CheckState.Unchecked Then
                ' Ordine and IDMacro are grouped under their table-qualified names, the same way
                ' they are selected.
                RaggruppamentoRicerca += "" & vbCrLf & " OrdineBilancio.Ordine"
                RaggruppamentoRicerca += "" & vbCrLf & ", OrdineBilancio.IDMacro"


                RaggruppamentoRicerca += "" & vbCrLf & ", OrdineBilancio.Natura "
                ' The four gruppicoge fields are grouped because each is selected without
                ' aggregation. Dropping one here while it stays a real column in the SELECT makes
                ' the query invalid.
                RaggruppamentoRicerca += "" & vbCrLf & ", gruppicoge.IdGruppi "
                RaggruppamentoRicerca += "" & vbCrLf & ", gruppicoge.BudgetItem "
                RaggruppamentoRicerca += "" & vbCrLf & ", gruppicoge.Gruppi "
                RaggruppamentoRicerca += "" & vbCrLf & ", gruppicoge.Sottogruppi "
                If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                    ' Account keys are grouped only under Check15, the same condition that makes
                    ' contoreport, nomeconto and IdConto real columns.
                    RaggruppamentoRicerca += "" & vbCrLf & ", C.contoreport"
                    RaggruppamentoRicerca += "" & vbCrLf & ", C.nomeconto"
                    RaggruppamentoRicerca += "" & vbCrLf & ", P.IdConto "
                End If
                RaggruppamentoRicerca += "" & vbCrLf & ", P.badge  "
            Else
                ' With Check17 checked and Check15 off this block adds nothing. The list may then
                ' still be empty, and the keys below take the form without a comma.
                If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                    ' With Check17 checked the first account key has no leading comma, since
                    ' nothing is in the list before it.
                    RaggruppamentoRicerca += "" & vbCrLf & " C.contoreport"
                    RaggruppamentoRicerca += "" & vbCrLf & ", C.nomeconto"
                    RaggruppamentoRicerca += "" & vbCrLf & ", P.IdConto "
                    RaggruppamentoRicerca += "" & vbCrLf & ", P.badge  "
                End If
            End If
            If Check17.CheckState = System.Windows.Forms.CheckState.Unchecked Or Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
            End If
            If Check17.CheckState = System.Windows.Forms.CheckState.Unchecked Or Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                If Len(RaggruppamentoRicerca) > lunghezza Then
                    RaggruppamentoRicerca += "" & vbCrLf & ", P.badge  "
                Else
                    RaggruppamentoRicerca += "" & vbCrLf & " P.badge  "


                End If
            End If

            ' IsoValuta is grouped only under Check16. Otherwise the SELECT writes the constant
            ' 'Many', which needs no key.
            If Check16.CheckState = System.Windows.Forms.CheckState.Checked Then
                If Len(RaggruppamentoRicerca) > lunghezza Then
                    RaggruppamentoRicerca += "" & vbCrLf & ", P.IsoValuta "
                Else
                    RaggruppamentoRicerca += "" & vbCrLf & " P.IsoValuta "
                End If
            End If
            ' V.Descrizione is grouped because Curr is selected from it under the same check.
            If Check8.CheckState = System.Windows.Forms.CheckState.Checked Then
                If Len(RaggruppamentoRicerca) > lunghezza Then
                    RaggruppamentoRicerca += "" & vbCrLf & ", V.Descrizione "
                Else
                    RaggruppamentoRicerca += "" & vbCrLf & " V.Descrizione "
                End If
            End If
            ' CC.nomesocietà is grouped because Deb_Creditor is selected from it under the same
            ' check.
            If Check14.CheckState = System.Windows.Forms.CheckState.Checked Then
                If Len(RaggruppamentoRicerca) > lunghezza Then
                    RaggruppamentoRicerca += "" & vbCrLf & ", CC.nomesocietà "
                Else
                    RaggruppamentoRicerca += "" & vbCrLf & " CC.nomesocietà "
                End If
            End If
            ' Each descriptive column is grouped together with its matching id added further down,
            ' such as Progetti.TitoloBreve with P.IdProgettorendiconto, because both are selected.
            If Check10.CheckState = System.Windows.Forms.CheckState.Checked Then
                If Len(RaggruppamentoRicerca) > lunghezza Then
                    RaggruppamentoRicerca += "" & vbCrLf & ", Progetti.TitoloBreve "
                Else
                    RaggruppamentoRicerca += "" & vbCrLf & " Progetti.TitoloBreve "
                End If
            End If
            ' EE.Città and EEE.Città are separate keys, one per alias, so each pair of competence
            ' city and administrative city forms its own group.
            If Check11.CheckState = System.Windows.Forms.CheckState.Checked Then
                If Len(RaggruppamentoRicerca) > lunghezza Then
                    RaggruppamentoRicerca += "" & vbCrLf & ", EE.Città "
                Else
                    RaggruppamentoRicerca += "" & vbCrLf & " EE.Città "
                End If
            End If
            If Check12.CheckState = System.Windows.Forms.CheckState.Checked Then
                If Len(RaggruppamentoRicerca) > lunghezza Then
                    RaggruppamentoRicerca += "" & vbCrLf & ", EEE.Città "
                Else
                    RaggruppamentoRicerca += "" & vbCrLf & " EEE.Città "
                End If
            End If
            ' P.IdGruppo is grouped under the same Check17 test that makes it a real column
            ' instead of 0 in the SELECT.
            If Check17.CheckState = System.Windows.Forms.CheckState.Unchecked Then
                If Len(RaggruppamentoRicerca) > lunghezza Then
                    RaggruppamentoRicerca += "" & vbCrLf & ", P.IdGruppo "
                Else
                    RaggruppamentoRicerca += "" & vbCrLf & " P.IdGruppo "
                End If
            End If
            ' The id keys follow the same option order as the id columns of the SELECT. Key order
            ' in GROUP BY does not change which groups form, but keeping both lists parallel makes
            ' a missing pair easy to see.
            If Check10.CheckState = System.Windows.Forms.CheckState.Checked Then
                If Len(RaggruppamentoRicerca) > lunghezza Then
                    RaggruppamentoRicerca += "" & vbCrLf & ", P.IdProgettorendiconto "
                Else
                    RaggruppamentoRicerca += "" & vbCrLf & " P.IdProgettorendiconto "
                End If
            End If
            If Check11.CheckState = System.Windows.Forms.CheckState.Checked Then
                If Len(RaggruppamentoRicerca) > lunghezza Then
                    RaggruppamentoRicerca += "" & vbCrLf & ", P.IdSedeCompetenza "
                Else
                    RaggruppamentoRicerca += "" & vbCrLf & " P.IdSedeCompetenza "
                End If
            End If
            If Check12.CheckState = System.Windows.Forms.CheckState.Checked Then
                If Len(RaggruppamentoRicerca) > lunghezza Then
                    RaggruppamentoRicerca += "" & vbCrLf & ", P.IdSedeAmm "
                Else
                    RaggruppamentoRicerca += "" & vbCrLf & " P.IdSedeAmm "
                End If
            End If
            If Check8.CheckState = System.Windows.Forms.CheckState.Checked Then
                If Len(RaggruppamentoRicerca) > lunghezza Then
                    RaggruppamentoRicerca += "" & vbCrLf & ", P.IdValuta "
                Else
                    RaggruppamentoRicerca += "" & vbCrLf & " P.IdValuta "

                End If
            End If
            If Check14.CheckState = System.Windows.Forms.CheckState.Checked Then
                If Len(RaggruppamentoRicerca) > lunghezza Then
                    RaggruppamentoRicerca += "" & vbCrLf & ", P.idcontatto "
                Else
                    RaggruppamentoRicerca += "" & vbCrLf & " P.idcontatto "
                End If
            End If
            ' When there are grouping keys, HAVING is appended to the group list text, so it lands
            ' after the last grouping key; it must stay after every key has been added. With no
            ' keys it is written straight into the query and no GROUP BY follows. A group is kept
            ' when either sum is non-zero. For example, Euro 0 with Currency 5 is kept, while both
            ' at 0 is dropped.
            If Check9.CheckState = System.Windows.Forms.CheckState.Checked Then
                ' With an empty key list every non-aggregate column of the SELECT is a constant.
                ' The query then forms a single group over all filtered rows, and this HAVING
                ' keeps or drops that one row.
                If Len(RaggruppamentoRicerca) = lunghezza Then
                    VariabiliComuni.sql += "" & vbCrLf & " having not SUM(P.EuroDepositi - P.EuroPrelievi)  =0 "
                    VariabiliComuni.sql += "" & vbCrLf & " or not SUM(P.ImportoDepositi - P.ImportoPrelievi) =0 "
                Else
                    RaggruppamentoRicerca += "" & vbCrLf & " having not SUM(P.EuroDepositi - P.EuroPrelievi)  =0 "
                    RaggruppamentoRicerca += "" & vbCrLf & " or not SUM(P.ImportoDepositi - P.ImportoPrelievi) =0 "
                End If
            End If
            ' GROUP BY is written only when the group text passes the IsNothing.IsNt test.
            If Not IsNothing.IsNt(RaggruppamentoRicerca) Then

                ' GROUP BY is placed after all WHERE conditions, so every filter above must
                ' already be appended when this line runs.
                VariabiliComuni.sql += vbCrLf & " GROUP BY " & vbCrLf & "" & RaggruppamentoRicerca
            End If
        Else
            '--------------------------------------------------------------------------------------------------------------------------------------------
            '---------------------------Parte conto economico se data inizio e' diversa dalla data  di apertura dell'esercizio
            '--------------------------------------------------------------------------------------------------------------------------------------------
            VariabiliComuni.sql = "SELECT "


            'se ci sono consolidamenti metto ordine vuoto
            If Check17.CheckState = System.Windows.Forms.CheckState.Unchecked Then
                ' This first arm repeats the single-query SELECT. Any column added here must also
                ' go into the second arm and into the single query, in the same position.
                VariabiliComuni.sql += "" & vbCrLf & " OrdineBilancio.Ordine"
                VariabiliComuni.sql += "" & vbCrLf & ", OrdineBilancio.IDMacro"
                VariabiliComuni.sql += "" & vbCrLf & ", OrdineBilancio.Natura "
                VariabiliComuni.sql += "" & vbCrLf & ", gruppicoge.IdGruppi "
                VariabiliComuni.sql += "" & vbCrLf & ", gruppicoge.BudgetItem "
                VariabiliComuni.sql += "" & vbCrLf & ", gruppicoge.Gruppi "
                VariabiliComuni.sql += "" & vbCrLf & ", gruppicoge.Sottogruppi "

                If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                    VariabiliComuni.sql += "" & vbCrLf & ", C.contoreport"
                    VariabiliComuni.sql += "" & vbCrLf & ", C.nomeconto  as nomeconto"

                Else
                    VariabiliComuni.sql += "" & vbCrLf & ", '' as contoreport"
                    VariabiliComuni.sql += "" & vbCrLf & ", '' as nomeconto"

                End If
            Else
                ' The consolidated form of the first arm uses the same constants as the single
                ' query and as the second arm.
                VariabiliComuni.sql += "" & vbCrLf & " 0 as Ordine"
                VariabiliComuni.sql += "" & vbCrLf & ", 0 as IDMacro"
                VariabiliComuni.sql += "" & vbCrLf & ", '' as Natura "
                VariabiliComuni.sql += "" & vbCrLf & ", '' as IdGruppi "
                VariabiliComuni.sql += "" & vbCrLf & ", '' as BudgetItem "
                VariabiliComuni.sql += "" & vbCrLf & ", '' as Gruppi "
                VariabiliComuni.sql += "" & vbCrLf & ", '' as Sottogruppi "

                If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                    VariabiliComuni.sql += "" & vbCrLf & ", C.contoreport"
                    VariabiliComuni.sql += "" & vbCrLf & ", C.nomeconto  as nomeconto"

                Else
                    VariabiliComuni.sql += "" & vbCrLf & ", '' as contoreport"
                    VariabiliComuni.sql += "" & vbCrLf & ", '' as nomeconto"

                End If
            End If


            If Check17.CheckState = System.Windows.Forms.CheckState.Unchecked Or Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & ", P.badge  "
            Else
                VariabiliComuni.sql += "" & vbCrLf & ", '' as badge  "
            End If
            If Check14.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & ", CC.nomesocietà as Deb_Creditor"
            Else
                VariabiliComuni.sql += "" & vbCrLf & ", '' as Deb_Creditor "
            End If
            If Check8.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & ", V.Descrizione as Curr"
            Else
                VariabiliComuni.sql += "" & vbCrLf & ", '' as Curr "
            End If
            ' In this arm Currency, Euro and Report cover only the rows admitted by
            ' F_FiltraDateSaldi, since that is the date filter this arm uses.
            VariabiliComuni.sql += "" & vbCrLf & ", Sum(P.ImportoDepositi-P.ImportoPrelievi) as Currency "
            VariabiliComuni.sql += "" & vbCrLf & ", Sum(P.EuroDepositi-P.EuroPrelievi) as Euro "

            If Check16.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & ", P.IsoValuta "
            Else
                VariabiliComuni.sql += "" & vbCrLf & ", 'Many' as IsoValuta "
            End If
            VariabiliComuni.sql += "" & vbCrLf & ", Sum(P.DareRendiconto-P.AvereRendiconto) as Report "
            VariabiliComuni.sql += "" & vbCrLf & ", Avg(P.TassoCambio) as TassoCambio "
            If Check10.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & ", Progetti.TitoloBreve as Progetto "
            Else
                VariabiliComuni.sql += "" & vbCrLf & ", '' as Progetto "
            End If
            If Check11.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & ", EE.Città as Comp "
            Else
                VariabiliComuni.sql += "" & vbCrLf & ", '' as Comp "
            End If

            If Check12.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & ", EEE.Città as Field "
            Else
                VariabiliComuni.sql += "" & vbCrLf & ", '' as Field"
            End If

            If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & ", P.IdConto "
            Else
                VariabiliComuni.sql += "" & vbCrLf & ", 0 as idconto"
            End If

            If Check17.CheckState = System.Windows.Forms.CheckState.Unchecked Then
                VariabiliComuni.sql += "" & vbCrLf & ", P.IdGruppo "
            Else
                VariabiliComuni.sql += "" & vbCrLf & ", 0 as IdGruppo "
            End If
            If Check10.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & ", P.IdProgettorendiconto "
            Else
                VariabiliComuni.sql += "" & vbCrLf & ", 0 as IdProgettorendiconto "
            End If
            If Check11.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & ", P.IdSedeCompetenza "
            Else
                VariabiliComuni.sql += "" & vbCrLf & ", 0 as IdSedeCompetenza "
            End If
            If Check12.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & ", P.IdSedeAmm "
            Else
                VariabiliComuni.sql += "" & vbCrLf & ", 0 as IdSedeAmm "
            End If
            If Check8.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & ", P.IdValuta "
            Else
                VariabiliComuni.sql += "" & vbCrLf & ", 0 as IdValuta "
            End If
            If Check14.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & ", P.idcontatto"
            Else
                VariabiliComuni.sql += "" & vbCrLf & ", 0 as IdContatto "

            End If

            VariabiliComuni.sql += "" & vbCrLf & " FROM "
            VariabiliComuni.sql += "" & vbCrLf & " OrdineBilancio "
            VariabiliComuni.sql += "" & vbCrLf & " LEFT JOIN gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro"
            ' Both arms join the ledger under the alias P, as the single query does, so every P.
            ' reference in the column list, the keys and the exclusion carries over unchanged.
            VariabiliComuni.sql += "" & vbCrLf & " LEFT JOIN " & NomeContabilità & "  AS P  ON gruppicoge.IDGruppo = P.idgruppo"
            If Check8.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & " LEFT JOIN Valute AS V ON P.IdValuta = V.Id "
            End If
            If Check10.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & " LEFT JOIN Progetti  ON P.IdProgettorendiconto = Progetti.ID "
            End If
            If Check11.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & " LEFT JOIN ElencoSedi AS EE ON P.IdSedecompetenza = EE.IdSede "
            End If
            If Check12.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & " LEFT JOIN ElencoSedi AS EEE ON P.IdSedeamm = EEE.IdSede "
            End If
            If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & " LEFT JOIN conti AS C ON P.Idconto = C.idconto "
            End If
            If Check14.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & " LEFT JOIN contatti CC ON P.Idcontatto = CC.idcontatto "
            End If
            ' This arm applies the same F_Filtra and F_FiltraDateSaldi as the single query. Only
            ' the idmacro condition and the shorter account list below set it apart.
            VariabiliComuni.sql &= F_Filtra()
            VariabiliComuni.sql &= F_FiltraDateSaldi()
            ' This arm keeps only gruppicoge.idmacro = 4, and the second arm keeps NOT idmacro =
            ' 4. A row whose idmacro is NULL, for example an OrdineBilancio row with no gruppicoge
            ' match, passes neither test and appears in neither arm. This filter starts with AND,
            ' so F_Filtra or F_FiltraDateSaldi must already have opened the WHERE clause.
            VariabiliComuni.sql += "" & vbCrLf & " AND gruppicoge.idmacro = 4"


            ' Unlike the single query and the second arm, this NOT EXISTS leaves
            ' Id_contoApertura() out of the list. Transactions whose only such line is on that
            ' account still count in this arm.
            If Not IsNothing.IsNt(C_Progetto) And Check7.CheckState <> System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & " and "
                VariabiliComuni.sql += "" & vbCrLf & " (NOT EXISTS"
                VariabiliComuni.sql += "" & vbCrLf & " (SELECT Numerotransazione FROM  " & NomeContabilità & " AS B "
                VariabiliComuni.sql += "" & vbCrLf & "  WHERE"
                VariabiliComuni.sql += "" & vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
                VariabiliComuni.sql += "" & vbCrLf & " and B.idsede = P.idsede)"
                VariabiliComuni.sql += "" & vbCrLf & " and ("
                ' With two accounts listed there is one OR instead of two, and the three closing
                ' brackets stay the same.
                VariabiliComuni.sql += "" & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
                VariabiliComuni.sql += "" & vbCrLf & " or"
                VariabiliComuni.sql += "" & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
                VariabiliComuni.sql += "" & vbCrLf & "))) "

            End If

            ' Same rule as the single query: lunghezza is 0, so the length test only decides the
            ' comma.
            RaggruppamentoRicerca = ""
            lunghezza = 0

            ' The key lists of both UNION arms are built by the same steps as the single query, so
            ' a key added to one of the three lists must be added to the other two as well.
            If Check17.CheckState = System.Windows.Forms.CheckState.Unchecked Then
                RaggruppamentoRicerca += "" & vbCrLf & " OrdineBilancio.Ordine"
                RaggruppamentoRicerca += "" & vbCrLf & ", OrdineBilancio.IDMacro"


                RaggruppamentoRicerca += "" & vbCrLf & ", OrdineBilancio.Natura "
                RaggruppamentoRicerca += "" & vbCrLf & ", gruppicoge.IdGruppi "
                RaggruppamentoRicerca += "" & vbCrLf & ", gruppicoge.BudgetItem "
                RaggruppamentoRicerca += "" & vbCrLf & ", gruppicoge.Gruppi "
                RaggruppamentoRicerca += "" & vbCrLf & ", gruppicoge.Sottogruppi "
                If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                    RaggruppamentoRicerca += "" & vbCrLf & ", C.contoreport"
                    RaggruppamentoRicerca += "" & vbCrLf & ", C.nomeconto"
                    RaggruppamentoRicerca += "" & vbCrLf & ", P.IdConto "
                End If
                RaggruppamentoRicerca += "" & vbCrLf & ", P.badge  "
            Else
                If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                    RaggruppamentoRicerca += "" & vbCrLf & " C.contoreport"
                    RaggruppamentoRicerca += "" & vbCrLf & ", C.nomeconto"
                    RaggruppamentoRicerca += "" & vbCrLf & ", P.IdConto "
                    RaggruppamentoRicerca += "" & vbCrLf & ", P.badge  "
                End If
            End If
            If Check17.CheckState = System.Windows.Forms.CheckState.Unchecked Or Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
            End If

            If Check17.CheckState = System.Windows.Forms.CheckState.Unchecked Or Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                If Len(RaggruppamentoRicerca) > lunghezza Then
                    RaggruppamentoRicerca += "" & vbCrLf & ", P.badge  "
                Else
                    RaggruppamentoRicerca += "" & vbCrLf & " P.badge  "
                End If
            End If

            If Check16.CheckState = System.Windows.Forms.CheckState.Checked Then
                If Len(RaggruppamentoRicerca) > lunghezza Then
                    RaggruppamentoRicerca += "" & vbCrLf & ", P.IsoValuta "
                Else
                    RaggruppamentoRicerca += "" & vbCrLf & " P.IsoValuta "
                End If
            End If
            If Check8.CheckState = System.Windows.Forms.CheckState.Checked Then
                If Len(RaggruppamentoRicerca) > lunghezza Then
                    RaggruppamentoRicerca += "" & vbCrLf & ", V.Descrizione "
                Else
                    RaggruppamentoRicerca += "" & vbCrLf & " V.Descrizione "
                End If
            End If

            If Check14.CheckState = System.Windows.Forms.CheckState.Checked Then
                If Len(RaggruppamentoRicerca) > lunghezza Then
                    RaggruppamentoRicerca += "" & vbCrLf & ", CC.nomesocietà "
                Else
                    RaggruppamentoRicerca += "" & vbCrLf & " CC.nomesocietà "

                End If
            End If
            If Check10.CheckState = System.Windows.Forms.CheckState.Checked Then
                If Len(RaggruppamentoRicerca) > lunghezza Then
                    RaggruppamentoRicerca += "" & vbCrLf & ", Progetti.TitoloBreve "
                Else
                    RaggruppamentoRicerca += "" & vbCrLf & " Progetti.TitoloBreve "
                End If
            End If
            If Check11.CheckState = System.Windows.Forms.CheckState.Checked Then
                If Len(RaggruppamentoRicerca) > lunghezza Then
                    RaggruppamentoRicerca += "" & vbCrLf & ", EE.Città "
                Else
                    RaggruppamentoRicerca += "" & vbCrLf & " EE.Città "
                End If
            End If
            If Check12.CheckState = System.Windows.Forms.CheckState.Checked Then
                If Len(RaggruppamentoRicerca) > lunghezza Then
                    RaggruppamentoRicerca += "" & vbCrLf & ", EEE.Città "
                Else
                    RaggruppamentoRicerca += "" & vbCrLf & " EEE.Città "
                End If
            End If
            ' As in the single query, IdGruppo is a key only while Check17 is unchecked.
            If Check17.CheckState = System.Windows.Forms.CheckState.Unchecked Then
                If Len(RaggruppamentoRicerca) > lunghezza Then
                    RaggruppamentoRicerca += "" & vbCrLf & ", P.IdGruppo "
                Else
                    RaggruppamentoRicerca += "" & vbCrLf & " P.IdGruppo "
                End If
            End If
            If Check10.CheckState = System.Windows.Forms.CheckState.Checked Then
                If Len(RaggruppamentoRicerca) > lunghezza Then
                    RaggruppamentoRicerca += "" & vbCrLf & ", P.IdProgettorendiconto "
                Else
                    RaggruppamentoRicerca += "" & vbCrLf & " P.IdProgettorendiconto "
                End If
            End If
            If Check11.CheckState = System.Windows.Forms.CheckState.Checked Then
                If Len(RaggruppamentoRicerca) > lunghezza Then
                    RaggruppamentoRicerca += "" & vbCrLf & ", P.IdSedeCompetenza "
                Else
                    RaggruppamentoRicerca += "" & vbCrLf & " P.IdSedeCompetenza "
                End If
            End If
            If Check12.CheckState = System.Windows.Forms.CheckState.Checked Then
                If Len(RaggruppamentoRicerca) > lunghezza Then
                    RaggruppamentoRicerca += "" & vbCrLf & ", P.IdSedeAmm "
                Else
                    RaggruppamentoRicerca += "" & vbCrLf & " P.IdSedeAmm "
                End If
            End If
            If Check8.CheckState = System.Windows.Forms.CheckState.Checked Then
                If Len(RaggruppamentoRicerca) > lunghezza Then
                    RaggruppamentoRicerca += "" & vbCrLf & ", P.IdValuta "
                Else
                    RaggruppamentoRicerca += "" & vbCrLf & " P.IdValuta "
                End If
            End If
            If Check14.CheckState = System.Windows.Forms.CheckState.Checked Then
                If Len(RaggruppamentoRicerca) > lunghezza Then
                    RaggruppamentoRicerca += "" & vbCrLf & ", P.idcontatto "
                Else
                    RaggruppamentoRicerca += "" & vbCrLf & " P.idcontatto "
                End If
            End If

            ' HAVING again follows the last key of this arm, so it filters only this arm's groups.
            If Check9.CheckState = System.Windows.Forms.CheckState.Checked Then
                ' With no keys in this arm, HAVING goes straight after its filters, before the
                ' UNION keyword, and the arm collapses to at most one row.
                If Len(RaggruppamentoRicerca) = lunghezza Then
                    VariabiliComuni.sql += "" & vbCrLf & " having not SUM(P.EuroDepositi - P.EuroPrelievi)  =0 "
                    VariabiliComuni.sql += "" & vbCrLf & " or not SUM(P.ImportoDepositi - P.ImportoPrelievi) =0 "
                Else
                    RaggruppamentoRicerca += "" & vbCrLf & " having not SUM(P.EuroDepositi - P.EuroPrelievi)  =0 "
                    RaggruppamentoRicerca += "" & vbCrLf & " or not SUM(P.ImportoDepositi - P.ImportoPrelievi) =0 "
                End If
            End If
            ' The first arm's GROUP BY is written before UNION, so it groups this arm alone. The
            ' UNION SELECT that follows starts the second arm.
            If Not IsNothing.IsNt(RaggruppamentoRicerca) Then

                VariabiliComuni.sql += vbCrLf & " GROUP BY " & vbCrLf & "" & RaggruppamentoRicerca
            End If

            '---------------------------Parte stato patrimoniale se data inizio e' diversa dalla data  di apertura dell'esercizio
            VariabiliComuni.sql += vbCrLf & "UNION SELECT "

            'se ci sono consolidamenti metto ordine vuoto
            If Check17.CheckState = System.Windows.Forms.CheckState.Unchecked Then
                ' UNION without ALL merges rows that come out identical in both arms into one.
                VariabiliComuni.sql += "" & vbCrLf & " OrdineBilancio.Ordine"
                VariabiliComuni.sql += "" & vbCrLf & ", OrdineBilancio.IDMacro"
                VariabiliComuni.sql += "" & vbCrLf & ", OrdineBilancio.Natura "
                VariabiliComuni.sql += "" & vbCrLf & ", gruppicoge.IdGruppi "
                VariabiliComuni.sql += "" & vbCrLf & ", gruppicoge.BudgetItem "
                VariabiliComuni.sql += "" & vbCrLf & ", gruppicoge.Gruppi "
                VariabiliComuni.sql += "" & vbCrLf & ", gruppicoge.Sottogruppi "
                If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                    VariabiliComuni.sql += "" & vbCrLf & ", C.contoreport"
                    VariabiliComuni.sql += "" & vbCrLf & ", C.nomeconto  as nomeconto"

                Else
                    VariabiliComuni.sql += "" & vbCrLf & ", '' as contoreport"
                    VariabiliComuni.sql += "" & vbCrLf & ", '' as nomeconto"

                End If
            Else
                ' With Check17 checked both arms hold the same constants in these positions. The
                ' same account can then come out once from each arm as two rows, unless every
                ' column including the sums is equal, in which case the UNION keeps one.
                VariabiliComuni.sql += "" & vbCrLf & " 0 as Ordine"
                VariabiliComuni.sql += "" & vbCrLf & ", 0 as IDMacro"
                VariabiliComuni.sql += "" & vbCrLf & ", '' as Natura "
                VariabiliComuni.sql += "" & vbCrLf & ", '' as IdGruppi "
                VariabiliComuni.sql += "" & vbCrLf & ", '' as BudgetItem "
                VariabiliComuni.sql += "" & vbCrLf & ", '' as Gruppi "
                VariabiliComuni.sql += "" & vbCrLf & ", '' as Sottogruppi "

                If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                    VariabiliComuni.sql += "" & vbCrLf & ", C.contoreport"
                    VariabiliComuni.sql += "" & vbCrLf & ", C.nomeconto  as nomeconto"

                Else
                    VariabiliComuni.sql += "" & vbCrLf & ", '' as contoreport"
                    VariabiliComuni.sql += "" & vbCrLf & ", '' as nomeconto"

                End If
            End If


            If Check17.CheckState = System.Windows.Forms.CheckState.Unchecked Or Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & ", P.badge  "
            Else
                VariabiliComuni.sql += "" & vbCrLf & ", '' as badge  "
            End If
            If Check14.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & ", CC.nomesocietà as Deb_Creditor"
            Else
                VariabiliComuni.sql += "" & vbCrLf & ", '' as Deb_Creditor "
            End If
            If Check8.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & ", V.Descrizione as Curr"
            Else
                VariabiliComuni.sql += "" & vbCrLf & ", '' as Curr "
            End If


            ' Here Currency, Euro and Report cover only the rows admitted by
            ' F_FiltraDateSaldiPatrimoniali, so the two arms can span different date windows.
            VariabiliComuni.sql += "" & vbCrLf & ", Sum(P.ImportoDepositi-P.ImportoPrelievi) as Currency "
            VariabiliComuni.sql += "" & vbCrLf & ", Sum(P.EuroDepositi-P.EuroPrelievi) as Euro "


            If Check16.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & ", P.IsoValuta "
            Else
                VariabiliComuni.sql += "" & vbCrLf & ", 'Many' as IsoValuta "
            End If
            VariabiliComuni.sql += "" & vbCrLf & ", Sum(P.DareRendiconto-P.AvereRendiconto) as Report "
            ' TassoCambio is averaged within each arm separately. The UNION returns both arms'
            ' rows as they are and does not average them again.
            VariabiliComuni.sql += "" & vbCrLf & ", Avg(P.TassoCambio) as TassoCambio "
            If Check10.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & ", Progetti.TitoloBreve as Progetto "
            Else
                VariabiliComuni.sql += "" & vbCrLf & ", '' as Progetto "
            End If
            If Check11.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & ", EE.Città as Comp "
            Else
                VariabiliComuni.sql += "" & vbCrLf & ", '' as Comp "
            End If

            If Check12.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & ", EEE.Città as Field "
            Else
                VariabiliComuni.sql += "" & vbCrLf & ", '' as Field"
            End If

            If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & ", P.IdConto "
            Else
                VariabiliComuni.sql += "" & vbCrLf & ", 0 as idconto"
            End If

            If Check17.CheckState = System.Windows.Forms.CheckState.Unchecked Then
                VariabiliComuni.sql += "" & vbCrLf & ", P.IdGruppo "
            Else
                VariabiliComuni.sql += "" & vbCrLf & ", 0 as IdGruppo "
            End If
            If Check10.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & ", P.IdProgettorendiconto "
            Else
                VariabiliComuni.sql += "" & vbCrLf & ", 0 as IdProgettorendiconto "
            End If
            If Check11.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & ", P.IdSedeCompetenza "
            Else
                VariabiliComuni.sql += "" & vbCrLf & ", 0 as IdSedeCompetenza "
            End If
            If Check12.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & ", P.IdSedeAmm "
            Else
                VariabiliComuni.sql += "" & vbCrLf & ", 0 as IdSedeAmm "
            End If

            If Check8.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & ", P.IdValuta "
            Else
                VariabiliComuni.sql += "" & vbCrLf & ", 0 as IdValuta "
            End If

            If Check14.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & ", P.idcontatto"
            Else
                VariabiliComuni.sql += "" & vbCrLf & ", 0 as IdContatto "

            End If

            VariabiliComuni.sql += "" & vbCrLf & " FROM "
            VariabiliComuni.sql += "" & vbCrLf & " OrdineBilancio "
            VariabiliComuni.sql += "" & vbCrLf & " LEFT JOIN gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro"
            ' The second arm repeats the joins of the first, so every alias its column list and
            ' keys use is defined here too.
            VariabiliComuni.sql += "" & vbCrLf & " LEFT JOIN " & NomeContabilità & "  AS P  ON gruppicoge.IDGruppo = P.idgruppo"
            If Check8.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & " LEFT JOIN Valute AS V ON P.IdValuta = V.Id "
            End If
            If Check10.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & " LEFT JOIN Progetti  ON P.IdProgettorendiconto = Progetti.ID "
            End If
            If Check11.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & " LEFT JOIN ElencoSedi AS EE ON P.IdSedecompetenza = EE.IdSede "
            End If
            If Check12.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & " LEFT JOIN ElencoSedi AS EEE ON P.IdSedeamm = EEE.IdSede "
            End If

            If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & " LEFT JOIN conti AS C ON P.Idconto = C.idconto "
            End If
            If Check14.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & " LEFT JOIN contatti CC ON P.Idcontatto = CC.idcontatto "
            End If

            ' F_Filtra is applied in both arms, so its conditions hold on both sides of the UNION.
            VariabiliComuni.sql &= F_Filtra()
            ' The date window for this arm comes from F_FiltraDateSaldiPatrimoniali, not
            ' F_FiltraDateSaldi. The following AND again relies on the WHERE already being open.
            VariabiliComuni.sql &= F_FiltraDateSaldiPatrimoniali()
            ' This is the negation of the first arm's condition, so a given ledger row can be
            ' counted in at most one arm.
            VariabiliComuni.sql += "" & vbCrLf & " AND NOT gruppicoge.idmacro = 4"

            If Not IsNothing.IsNt(C_Progetto) And Check7.CheckState <> System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & " and "
                VariabiliComuni.sql += "" & vbCrLf & " (NOT EXISTS"
                VariabiliComuni.sql += "" & vbCrLf & " (SELECT Numerotransazione FROM  " & NomeContabilità & " AS B "
                VariabiliComuni.sql += "" & vbCrLf & "  WHERE"
                VariabiliComuni.sql += "" & vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
                VariabiliComuni.sql += "" & vbCrLf & " and B.idsede = P.idsede)"
                VariabiliComuni.sql += "" & vbCrLf & " and ("
                VariabiliComuni.sql += "" & vbCrLf & " b.idconto = " & Id_contoApertura()
                VariabiliComuni.sql += "" & vbCrLf & " or"
                VariabiliComuni.sql += "" & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
                VariabiliComuni.sql += "" & vbCrLf & " or"
                VariabiliComuni.sql += "" & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
                VariabiliComuni.sql += "" & vbCrLf & "))) "

            End If

            ' The group list is rebuilt from empty for this arm; it must match this arm's SELECT,
            ' not the first arm's.
            RaggruppamentoRicerca = ""
            lunghezza = 0

            If Check17.CheckState = System.Windows.Forms.CheckState.Unchecked Then
                RaggruppamentoRicerca += "" & vbCrLf & " OrdineBilancio.Ordine"
                RaggruppamentoRicerca += "" & vbCrLf & ", OrdineBilancio.IDMacro"


                RaggruppamentoRicerca += "" & vbCrLf & ", OrdineBilancio.Natura "
                RaggruppamentoRicerca += "" & vbCrLf & ", gruppicoge.IdGruppi "
                RaggruppamentoRicerca += "" & vbCrLf & ", gruppicoge.BudgetItem "
                RaggruppamentoRicerca += "" & vbCrLf & ", gruppicoge.Gruppi "
                RaggruppamentoRicerca += "" & vbCrLf & ", gruppicoge.Sottogruppi "
                If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                    RaggruppamentoRicerca += "" & vbCrLf & ", C.contoreport"
                    RaggruppamentoRicerca += "" & vbCrLf & ", C.nomeconto"
                    RaggruppamentoRicerca += "" & vbCrLf & ", P.IdConto "
                End If
                RaggruppamentoRicerca += "" & vbCrLf & ", P.badge  "
            Else
                If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                    RaggruppamentoRicerca += "" & vbCrLf & " C.contoreport"
                    RaggruppamentoRicerca += "" & vbCrLf & ", C.nomeconto"
                    RaggruppamentoRicerca += "" & vbCrLf & ", P.IdConto "
                    RaggruppamentoRicerca += "" & vbCrLf & ", P.badge  "
                End If
            End If
            If Check17.CheckState = System.Windows.Forms.CheckState.Unchecked Or Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
            End If

            If Check17.CheckState = System.Windows.Forms.CheckState.Unchecked Or Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                If Len(RaggruppamentoRicerca) > lunghezza Then
                    RaggruppamentoRicerca += "" & vbCrLf & ", P.badge  "
                Else
                    RaggruppamentoRicerca += "" & vbCrLf & " P.badge  "
                End If
            End If

            If Check16.CheckState = System.Windows.Forms.CheckState.Checked Then
                If Len(RaggruppamentoRicerca) > lunghezza Then
                    RaggruppamentoRicerca += "" & vbCrLf & ", P.IsoValuta "
                Else
                    RaggruppamentoRicerca += "" & vbCrLf & " P.IsoValuta "
                End If
            End If
            If Check8.CheckState = System.Windows.Forms.CheckState.Checked Then
                If Len(RaggruppamentoRicerca) > lunghezza Then
                    RaggruppamentoRicerca += "" & vbCrLf & ", V.Descrizione "
                Else
                    RaggruppamentoRicerca += "" & vbCrLf & " V.Descrizione "
                End If
            End If

            If Check14.CheckState = System.Windows.Forms.CheckState.Checked Then
                If Len(RaggruppamentoRicerca) > lunghezza Then
                    RaggruppamentoRicerca += "" & vbCrLf & ", CC.nomesocietà "
                Else
                    RaggruppamentoRicerca += "" & vbCrLf & " CC.nomesocietà "

                End If
            End If
            If Check10.CheckState = System.Windows.Forms.CheckState.Checked Then
                If Len(RaggruppamentoRicerca) > lunghezza Then
                    RaggruppamentoRicerca += "" & vbCrLf & ", Progetti.TitoloBreve "
                Else
                    RaggruppamentoRicerca += "" & vbCrLf & " Progetti.TitoloBreve "
                End If
            End If
            If Check11.CheckState = System.Windows.Forms.CheckState.Checked Then
                If Len(RaggruppamentoRicerca) > lunghezza Then
                    RaggruppamentoRicerca += "" & vbCrLf & ", EE.Città "
                Else
                    RaggruppamentoRicerca += "" & vbCrLf & " EE.Città "
                End If
            End If
            If Check12.CheckState = System.Windows.Forms.CheckState.Checked Then
                If Len(RaggruppamentoRicerca) > lunghezza Then
                    RaggruppamentoRicerca += "" & vbCrLf & ", EEE.Città "
                Else
                    RaggruppamentoRicerca += "" & vbCrLf & " EEE.Città "
                End If
            End If
            If Check17.CheckState = System.Windows.Forms.CheckState.Unchecked Then
                If Len(RaggruppamentoRicerca) > lunghezza Then
                    RaggruppamentoRicerca += "" & vbCrLf & ", P.IdGruppo "
                Else
                    RaggruppamentoRicerca += "" & vbCrLf & " P.IdGruppo "
                End If
            End If
            If Check10.CheckState = System.Windows.Forms.CheckState.Checked Then
                If Len(RaggruppamentoRicerca) > lunghezza Then
                    RaggruppamentoRicerca += "" & vbCrLf & ", P.IdProgettorendiconto "
                Else
                    RaggruppamentoRicerca += "" & vbCrLf & " P.IdProgettorendiconto "
                End If
            End If
            If Check11.CheckState = System.Windows.Forms.CheckState.Checked Then
                If Len(RaggruppamentoRicerca) > lunghezza Then
                    RaggruppamentoRicerca += "" & vbCrLf & ", P.IdSedeCompetenza "
                Else
                    RaggruppamentoRicerca += "" & vbCrLf & " P.IdSedeCompetenza "
                End If
            End If
            If Check12.CheckState = System.Windows.Forms.CheckState.Checked Then
                If Len(RaggruppamentoRicerca) > lunghezza Then
                    RaggruppamentoRicerca += "" & vbCrLf & ", P.IdSedeAmm "
                Else
                    RaggruppamentoRicerca += "" & vbCrLf & " P.IdSedeAmm "
                End If
            End If
            If Check8.CheckState = System.Windows.Forms.CheckState.Checked Then
                If Len(RaggruppamentoRicerca) > lunghezza Then
                    RaggruppamentoRicerca += "" & vbCrLf & ", P.IdValuta "
                Else
                    RaggruppamentoRicerca += "" & vbCrLf & " P.IdValuta "
                End If
            End If
            If Check14.CheckState = System.Windows.Forms.CheckState.Checked Then
                If Len(RaggruppamentoRicerca) > lunghezza Then
                    RaggruppamentoRicerca += "" & vbCrLf & ", P.idcontatto "
                Else
                    RaggruppamentoRicerca += "" & vbCrLf & " P.idcontatto "
                End If
            End If

            ' This HAVING applies only to the second arm, before the two arms are merged.
            If Check9.CheckState = System.Windows.Forms.CheckState.Checked Then
                ' With no keys in the second arm, HAVING lands straight after its filters, and the
                ' ORDER BY written below follows it.
                If Len(RaggruppamentoRicerca) = lunghezza Then
                    VariabiliComuni.sql += "" & vbCrLf & " having not SUM(P.EuroDepositi - P.EuroPrelievi)  =0 "
                    VariabiliComuni.sql += "" & vbCrLf & " or not SUM(P.ImportoDepositi - P.ImportoPrelievi) =0 "
                Else
                    RaggruppamentoRicerca += "" & vbCrLf & " having not SUM(P.EuroDepositi - P.EuroPrelievi)  =0 "
                    RaggruppamentoRicerca += "" & vbCrLf & " or not SUM(P.ImportoDepositi - P.ImportoPrelievi) =0 "
                End If
            End If
            ' This GROUP BY follows the second arm's WHERE, so each arm is grouped on its own
            ' before the UNION combines them.
            If Not IsNothing.IsNt(RaggruppamentoRicerca) Then

                VariabiliComuni.sql += vbCrLf & " GROUP BY " & vbCrLf & "" & RaggruppamentoRicerca
            End If
        End If

        ' ORDER BY is written once, after both branches. In the UNION case it sorts the combined
        ' rows of both arms.
        VariabiliComuni.sql += vbCrLf & " ORDER BY "

        ' lunghezza now holds the length of the query up to " ORDER BY ". Len(sql) > lunghezza
        ' therefore tells whether a sort key has already been written and the next one needs a
        ' comma.
        lunghezza = Len(VariabiliComuni.sql)
        ' With Check17 unchecked the sort begins with Ordine, then the macro, group and budget
        ' item. Rows are therefore laid out by Ordine before any other key applies.
        If Check17.CheckState = System.Windows.Forms.CheckState.Unchecked Then
            VariabiliComuni.sql += "" & vbCrLf & " Ordine"
            VariabiliComuni.sql += "" & vbCrLf & ",  OrdineBilancio.IDMacro"


            ' IdGruppi and BudgetItem are sort keys, but Gruppi and Sottogruppi are not.
            VariabiliComuni.sql += "" & vbCrLf & ", IdGruppi "
            VariabiliComuni.sql += "" & vbCrLf & ", BudgetItem "
            If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & ", contoreport "
                VariabiliComuni.sql += "" & vbCrLf & ", nomeconto "

            End If
            ' badge is sorted whenever it is a real column: here with Check17 unchecked, and in
            ' the other branch under Check15.
            VariabiliComuni.sql += "" & vbCrLf & ", badge  "
        Else
            ' With Check17 checked and Check15 off this block writes nothing. Len(sql) then still
            ' equals lunghezza, and the next key goes in without a comma.
            If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
                VariabiliComuni.sql += "" & vbCrLf & " contoreport "
                VariabiliComuni.sql += "" & vbCrLf & ", nomeconto "
                VariabiliComuni.sql += "" & vbCrLf & ", badge  "
            End If
        End If
        ' For example, with Check17 checked and only Check14 and Check10 on, nomesocietà goes in
        ' bare because nothing follows ORDER BY yet. TitoloBreve then gets the comma because the
        ' length has grown past lunghezza.
        If Check14.CheckState = System.Windows.Forms.CheckState.Checked Then
            If Len(VariabiliComuni.sql) > lunghezza Then
                VariabiliComuni.sql += "" & vbCrLf & ", nomesocietà "
            Else
                VariabiliComuni.sql += "" & vbCrLf & " nomesocietà "
            End If
        End If
        If Check10.CheckState = System.Windows.Forms.CheckState.Checked Then
            If Len(VariabiliComuni.sql) > lunghezza Then
                VariabiliComuni.sql += "" & vbCrLf & ", TitoloBreve "
            Else
                VariabiliComuni.sql += "" & vbCrLf & " TitoloBreve "
            End If
        End If

        ' Sort keys follow their own order: counterpart, project, ISO code, currency, then the two
        ' sites. This differs from the GROUP BY order, which has no effect on how rows are
        ' grouped.
        If Check16.CheckState = System.Windows.Forms.CheckState.Checked Then
            If Len(VariabiliComuni.sql) > lunghezza Then
                VariabiliComuni.sql += "" & vbCrLf & ", IsoValuta "
            Else
                VariabiliComuni.sql += "" & vbCrLf & " IsoValuta "
            End If
        End If
        ' Curr is the description, so currencies sort by their text rather than by IdValuta.
        If Check8.CheckState = System.Windows.Forms.CheckState.Checked Then
            If Len(VariabiliComuni.sql) > lunghezza Then
                VariabiliComuni.sql += "" & vbCrLf & ",  Curr"
            Else
                VariabiliComuni.sql += "" & vbCrLf & "  Curr"
            End If
        End If

        ' Comp and Field are the city columns, so sites sort by city name.
        If Check11.CheckState = System.Windows.Forms.CheckState.Checked Then
            If Len(VariabiliComuni.sql) > lunghezza Then
                VariabiliComuni.sql += "" & vbCrLf & ", Comp "
            Else
                VariabiliComuni.sql += "" & vbCrLf & " Comp "
            End If
        End If
        If Check12.CheckState = System.Windows.Forms.CheckState.Checked Then
            If Len(VariabiliComuni.sql) > lunghezza Then
                VariabiliComuni.sql += "" & vbCrLf & ", Field "
            Else
                VariabiliComuni.sql += "" & vbCrLf & " Field "
            End If
        End If
        ' If no option added a sort key, Euro becomes the key so that ORDER BY is never left
        ' empty. For example, Check17 checked with Check15, 14, 10, 16, 8, 11 and 12 all off sorts
        ' by Euro.
        If Len(VariabiliComuni.sql) = lunghezza Then
            VariabiliComuni.sql += "" & vbCrLf & " Euro "
        End If

        ' Once the query text is complete, error handling switches from Resume Next to the errori
        ' label for the rest of the sub.
        On Error GoTo errori
        ' Exit Sub ends the normal path here, so control does not run on into the handler below.
        Exit Sub
errori:
        ' Resume Next in the handler continues with the statement after the one that raised the
        ' error.
        Resume Next

    End Sub

End Class
