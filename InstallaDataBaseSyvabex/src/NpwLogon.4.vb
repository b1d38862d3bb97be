' Registers a fixed list of table names in tabellecontatori through ADO recordsets. The one method
' runs down the list in source order. For each name it reopens rrcd1 on a query for that name,
' inserts a row only when the query comes back empty, and closes rrcd1 before moving on to the
' next name. The blocks share the sql string and rrcd1, and cn is passed to every Open. Because of
' that shared state, the blocks must run strictly one after another, and each Open must be paired
' with the Close that follows it.
Imports ADODB

Partial Friend Class NpwLogon
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Makes sure tabellecontatori holds one row per listed name, with the id column in
    ''' NomeAutonumber and numerocontatore at 0. Rows are only ever added here, never changed or
    ''' deleted, so running this on every install or update is harmless: an existing row keeps its
    ''' current counter and its NomeAutonumber. Before it is called, cn must be open and rrcd1 must
    ''' be closed. If rrcd1 is still open, the first Open fails silently and the first name is
    ''' checked against whatever that recordset already holds. The blocks do not share a
    ''' transaction. Each Update is committed on its own, so if the run stops partway, the rows
    ''' added so far stay, and the next run adds only the ones still missing.
    ''' </summary>
    Private Sub AggornaTabellaContatori()

        ' Any failing statement is skipped and execution goes on with the next one, so one bad
        ' block does not stop the rest. The same rule means a failure does not reach the caller.
        ' The only way to see what was added is to read the table afterwards.
        On Error Resume Next
        ' The name sits inside a single-quoted SQL literal. A name added to this list must not
        ' contain an apostrophe, or the statement stops being valid and that block does nothing.
        sql = "select * from tabellecontatori where nomi = 'BustePagaLocoLocalCharges'"
        ' AddNew and Update need an updatable recordset, so a keyset cursor is used instead of a
        ' forward-only, read-only one. Pessimistic locking locks the row while it is being edited
        ' and releases the lock at Update.
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' Right after Open, EOF is true only when no row matched the name. One or more matching
        ' rows mean the name is already registered and nothing is written.
        If rrcd1.EOF Then
            ' Entering the With block means the query matched nothing. Every member call inside,
            ' from AddNew to Update, acts on rrcd1, the recordset that query has just opened.
            With rrcd1
                ' AddNew creates an empty record and makes it the current one, so the three field
                ' assignments below fill that new record. It stays pending in rrcd1 until Update
                ' sends it.
                .AddNew()
                ' This value must be exactly the literal in the WHERE clause above. If they ever
                ' differ, the check never finds the row it wrote, and every run adds another one.
                .Fields("Nomi").Value = "BustePagaLocoLocalCharges"
                ' This is stored exactly as written. Different blocks use different spellings and
                ' cases of the id column name, and each one is kept as given.
                .Fields("NomeAutonumber").Value = "idAutoNumber"
                ' A new counter always starts at 0. An existing row is never reset, because this
                ' line is reached only when no row exists.
                .Fields("numerocontatore").Value = 0
                ' Update writes the new row immediately. Nothing later in this method rolls it
                ' back.
                .Update()
            End With
        End If


        ' Close must come before the next Open, because rrcd1 is reused for every name and ADO
        ' will not open a recordset that is already open. Without it, that error would be
        ' swallowed, the next Open would not run, and the next name would be checked against this
        ' query's rows.
        rrcd1.Close()


        ' Every later block follows the same check-then-add pattern. Only the name and the
        ' NomeAutonumber value change.
        sql = "select * from tabellecontatori where nomi = 'acquisti'"
        ' Every block passes the same cursor and lock options. A change made here would have to be
        ' repeated in each block, or the blocks would stop behaving alike.
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' EOF alone decides the branch, with no row count. If a name already had two rows, EOF
        ' would still be false, and this block would leave both rows untouched.
        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "acquisti"
                ' This idAutoNumber label is the one that normally ends up stored for 'acquisti',
                ' because this block is the first of the two blocks that check that name.
                .Fields("NomeAutonumber").Value = "idAutoNumber"
                .Fields("numerocontatore").Value = 0
                ' After Update the new record stays current in rrcd1, but nothing reads it again.
                ' The Close below discards the recordset without touching the saved row.
                .Update()
            End With
        End If


        ' Once closed, rrcd1 holds no rows from the 'acquisti' query, so the EOF test in the next
        ' block can reflect only that block's own query.
        rrcd1.Close()

        ' As with the name above, Nomi must match this WHERE literal exactly for the check to find
        ' its own row on later runs.
        sql = "select * from tabellecontatori where nomi = 'acquistipagamenti'"
        ' Worked case: 'acquisti' is present and 'acquistipagamenti' is absent. The previous Open
        ' returned one row, so EOF was false and nothing was written. This Open returns no rows,
        ' so EOF is true and exactly one insert follows, with counter 0.
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' This name begins with the previous name. The query compares with = and not LIKE, so the
        ' existing 'acquisti' row can never satisfy this check.
        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "acquistipagamenti"
                .Fields("NomeAutonumber").Value = "idAutoNumber"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'Previsionale'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                ' 'Previsionale' starts with a capital P, unlike the lower-case names on either
                ' side. The case stored in Nomi is whatever this literal holds, because the method
                ' never changes the text.
                .Fields("Nomi").Value = "Previsionale"
                .Fields("NomeAutonumber").Value = "idAutoNumber"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        ' NomeAutonumber is not always "idAutoNumber"; it names the id column that each table
        ' uses. Here it is "IdDebito".
        sql = "select * from tabellecontatori where nomi = 'AltriDebiti'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' On an empty tabellecontatori, every check down the list takes this branch unless its
        ' name was already inserted earlier in the same run. After a run in which nothing failed,
        ' the next run finds every name and writes nothing.
        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "AltriDebiti"
                .Fields("NomeAutonumber").Value = "IdDebito"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'AltriDebitiPagamenti'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "AltriDebitiPagamenti"
                ' AltriDebitiPagamenti is paired with ID, not with the IdDebito of AltriDebiti
                ' above. Names that look related in the list do not necessarily share a label.
                .Fields("NomeAutonumber").Value = "ID"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'AltriPagamenti'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "AltriPagamenti"
                ' The existence check reads only Nomi. AltriPagamenti reuses the ID label of the
                ' block before it, and this creates no clash between the two rows.
                .Fields("NomeAutonumber").Value = "ID"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'AreeGeografiche'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "AreeGeografiche"
                ' IdAutonumber differs only in letter case from the idAutoNumber used earlier. The
                ' value is stored as typed, so a case-sensitive comparison of labels would treat
                ' the two as different text.
                .Fields("NomeAutonumber").Value = "IdAutonumber"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()

        ' 'Banca' and the following 'banche' are different names, checked by different queries, so
        ' both rows can be present. Each block only ever inserts under its own name.
        sql = "select * from tabellecontatori where nomi = 'Banca'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "Banca"
                ' IDBanca here and idBanca in the next block differ only in case, in the same way
                ' the other labels mix capitals from block to block.
                .Fields("NomeAutonumber").Value = "IDBanca"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'banche'"
        ' A lower-case name such as banche is written to Nomi in lower case. The method never
        ' normalizes case, spacing or trailing characters in either the literal or the stored
        ' value.
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "banche"
                .Fields("NomeAutonumber").Value = "idBanca"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'beneficiari'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "beneficiari"
                ' Idbeneficiari is written exactly as shown. Nothing in this method looks at the
                ' table the label refers to, so a misspelled label would be stored without any
                ' error.
                .Fields("NomeAutonumber").Value = "Idbeneficiari"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        ' The long name is fine as it is. The literal in the query and the value written to Nomi
        ' below are copies of the same text, which is all the check needs.
        sql = "select * from tabellecontatori where nomi = 'BilancioRiassuntoMcsDettagliato'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "BilancioRiassuntoMcsDettagliato"
                .Fields("NomeAutonumber").Value = "ID"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'BudgetMensili'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "BudgetMensili"
                ' BudgetMensili stores IDDebito, with an upper-case D after ID, where AltriDebiti
                ' stored IdDebito. Both spellings end up side by side in the finished table.
                .Fields("NomeAutonumber").Value = "IDDebito"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        ' BudgetOng, BudgetPagamenti and BudgetVenditeIncassi all store ID. Each still has its own
        ' query, because each Open tests one exact name.
        sql = "select * from tabellecontatori where nomi = 'BudgetOng'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "BudgetOng"
                .Fields("NomeAutonumber").Value = "ID"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'BudgetPagamenti'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' If the Open above fails, rrcd1 stays closed. Reading EOF, AddNew and Close then raise
        ' errors too, and On Error Resume Next skips each one. The block has no effect, and the
        ' next name is tried.
        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "BudgetPagamenti"
                .Fields("NomeAutonumber").Value = "ID"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'BudgetVenditeIncassi'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "BudgetVenditeIncassi"
                .Fields("NomeAutonumber").Value = "ID"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'BudgetVenditeMensili'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "BudgetVenditeMensili"
                ' BudgetVenditeMensili takes IDDebito, like BudgetMensili, and not the ID used by
                ' the Budget names just before it.
                .Fields("NomeAutonumber").Value = "IDDebito"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        ' The query literal and the Nomi value are both lower-case here. If the case changed in
        ' only one of them, whether the check still finds its own row would depend on how the
        ' database compares text.
        sql = "select * from tabellecontatori where nomi = 'bustetabellacontiutili'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "bustetabellacontiutili"
                .Fields("NomeAutonumber").Value = "ID"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'bustetesta'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "bustetesta"
                ' bustetesta stores IdBustaPaga. The name busteTestaPagamento near the end of the
                ' list is longer, is a separate entry and stores id.
                .Fields("NomeAutonumber").Value = "IdBustaPaga"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        ' cambi, CambiDiretti and CambiInfoEuro are three separate entries. The first two store ID
        ' and the third stores idAutoNumber.
        sql = "select * from tabellecontatori where nomi = 'cambi'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "cambi"
                .Fields("NomeAutonumber").Value = "ID"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        ' CambiDiretti starts with the same letters as cambi but is longer. With = in the query,
        ' neither name's row satisfies the other name's check.
        sql = "select * from tabellecontatori where nomi = 'CambiDiretti'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "CambiDiretti"
                .Fields("NomeAutonumber").Value = "ID"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'CambiInfoEuro'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "CambiInfoEuro"
                .Fields("NomeAutonumber").Value = "idAutoNumber"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'chiamate'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' Example: on a later run, the 'chiamate' row has reached numerocontatore 57. This Open
        ' returns that row, so EOF is false and the If body is skipped, and 57 stays as it is.
        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "chiamate"
                .Fields("NomeAutonumber").Value = "IDChiamata"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'ClientiCrediti'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "ClientiCrediti"
                ' ClientiCrediti uses the IdDebito spelling of AltriDebiti. FornitoriAcquisti and
                ' FornitoriDebiti further down use the same spelling.
                .Fields("NomeAutonumber").Value = "IdDebito"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        ' ClientiIncassi stores ID, not the IdDebito of ClientiCrediti, so the two rows differ in
        ' NomeAutonumber as well as in Nomi.
        sql = "select * from tabellecontatori where nomi = 'ClientiIncassi'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "ClientiIncassi"
                .Fields("NomeAutonumber").Value = "ID"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'CodiceRegione'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "CodiceRegione"
                ' CodiceRegione is paired with IdRegione. Like every label here, it is plain text
                ' handed to the Value property, with no lookup against the schema.
                .Fields("NomeAutonumber").Value = "IdRegione"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'CollegamentoBanche'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "CollegamentoBanche"
                .Fields("NomeAutonumber").Value = "Id"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()

        ' 'acquisti' is checked a second time here. Blocks run in order, so whichever one inserts
        ' first sets NomeAutonumber. This block adds a row only if the earlier 'acquisti' block
        ' did not. Moving or removing either block changes which id column name ends up stored.
        sql = "select * from tabellecontatori where nomi = 'acquisti'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "acquisti"
                .Fields("NomeAutonumber").Value = "Id"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()

        ' The same ordering rule applies to 'acquistipagamenti'. The earlier block that stores
        ' "idAutoNumber" runs first, so this block's "Id" is written only when that one added
        ' nothing.
        sql = "select * from tabellecontatori where nomi = 'acquistipagamenti'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "acquistipagamenti"
                .Fields("NomeAutonumber").Value = "Id"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()

        ' budgetscofinanziati and budgetcofinanziatori share most of their letters but are
        ' different strings. With = in the query, neither check can match the other name's row.
        sql = "select * from tabellecontatori where nomi = 'budgetscofinanziati'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "budgetscofinanziati"
                .Fields("NomeAutonumber").Value = "Id"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'budgetcofinanziatori'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "budgetcofinanziatori"
                .Fields("NomeAutonumber").Value = "Id"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'budgetsmae'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' A new row always gets all three of these fields from this block. None of Nomi,
        ' NomeAutonumber or numerocontatore is left to a database default on insert.
        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "budgetsmae"
                .Fields("NomeAutonumber").Value = "Id"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()

        ' The name contains an accented letter. The WHERE literal and the value written to Nomi
        ' must be the same string, character for character, or the row written here will not be
        ' found next time and a duplicate will be added.
        sql = "select * from tabellecontatori where nomi = 'budgetsattività'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "budgetsattività"
                .Fields("NomeAutonumber").Value = "Id"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'partitadoppiacofinanziatori'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "partitadoppiacofinanziatori"
                ' partitadoppiacofinanziatori stores Id, while partitadoppia further down stores
                ' IDTransazione. A shared prefix in the name does not tie the two rows together.
                .Fields("NomeAutonumber").Value = "Id"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        ' select * fetches every column of a matching row even though only EOF is read. On the
        ' insert path, the same column set is what lets the Fields lookups by name find Nomi,
        ' NomeAutonumber and numerocontatore.
        sql = "select * from tabellecontatori where nomi = 'CollegamentoContiEvdarex'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "CollegamentoContiEvdarex"
                .Fields("NomeAutonumber").Value = "ID"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()

        sql = "select * from tabellecontatori where nomi = 'CollegamentoProgettiEvdarex'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "CollegamentoProgettiEvdarex"
                ' CollegamentoProgettiEvdarex stores ID1 exactly as given, whereas
                ' CollegamentoContiEvdarex just above stores plain ID.
                .Fields("NomeAutonumber").Value = "ID1"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        ' The three CondizioniPagamento names each carry a different label: IDPagamento,
        ' IDDecorrenza and IdTipoRimessa. Copying a block to add another name means changing both
        ' the name, in two places, and the label.
        sql = "select * from tabellecontatori where nomi = 'CondizioniPagamento'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "CondizioniPagamento"
                .Fields("NomeAutonumber").Value = "IDPagamento"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'CondizioniPagamentoDecorrenza'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "CondizioniPagamentoDecorrenza"
                .Fields("NomeAutonumber").Value = "IDDecorrenza"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If

        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'CondizioniPagamentoTipoIncasso'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "CondizioniPagamentoTipoIncasso"
                .Fields("NomeAutonumber").Value = "IdTipoRimessa"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'contatoreND'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' EOF is read straight after Open, with no MoveFirst. This works because ADO leaves the
        ' cursor on the first matching record when there is one, and sets EOF only when there is
        ' none.
        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "contatoreND"
                .Fields("NomeAutonumber").Value = "Id"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()

        sql = "select * from tabellecontatori where nomi = 'contatti'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "contatti"
                .Fields("NomeAutonumber").Value = "IdAutoNumber"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()

        sql = "select * from tabellecontatori where nomi = 'contattidaelenco'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "contattidaelenco"
                ' contattidaelenco stores IDFunzione. The funzione block further down stores
                ' IdFunzione, the same label apart from case.
                .Fields("NomeAutonumber").Value = "IDFunzione"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'ContiDipendenze'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "ContiDipendenze"
                ' IDAutonumber is yet another casing of the auto-number label. ContiDipendenze
                ' shares it with GruppiCogeRiclCee and PDoppiaDipendenze further down.
                .Fields("NomeAutonumber").Value = "IDAutonumber"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()

        sql = "select * from tabellecontatori where nomi = 'contributi'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "contributi"
                ' contributi pairs with idContributo, and tipocontributo near the end pairs with
                ' IdTipoContributo. The two entries are independent, each checked by its own
                ' query.
                .Fields("NomeAutonumber").Value = "idContributo"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'CubiBItem'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "CubiBItem"
                ' CubiBItem stores id in lower case. The same short label is written for
                ' PropostaECHOcomp125, TabellaContiUtiliContributi, TabellaContiUtiliTransfersHq,
                ' bustedettaglio and busteTestaPagamento.
                .Fields("NomeAutonumber").Value = "id"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        ' DatiAzienda and DatiGenerali both store ID. Equal labels on different rows are normal
        ' here, because nothing in this method requires labels to differ.
        sql = "select * from tabellecontatori where nomi = 'DatiAzienda'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "DatiAzienda"
                .Fields("NomeAutonumber").Value = "ID"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'DatiGenerali'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "DatiGenerali"
                .Fields("NomeAutonumber").Value = "ID"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'Dodicesimi'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "Dodicesimi"
                .Fields("NomeAutonumber").Value = "IdPeriodo"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'ElencoFilesScadenze'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "ElencoFilesScadenze"
                ' ElencoFilesScadenze stores IdTabella. A label edited in this code reaches only
                ' databases that do not yet have the row: on later runs the branch is skipped, so
                ' a row already written keeps the old label.
                .Fields("NomeAutonumber").Value = "IdTabella"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()

        sql = "select * from tabellecontatori where nomi = 'elencosedi'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "elencosedi"
                .Fields("NomeAutonumber").Value = "IdSede"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        ' F24Debiti, F24Gruppi and F24Riclassifica are three entries. Of the three, only F24Gruppi
        ' uses a specific label, IdGruppoF24; the other two use ID.
        sql = "select * from tabellecontatori where nomi = 'F24Debiti'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "F24Debiti"
                .Fields("NomeAutonumber").Value = "ID"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()

        ' Labels can contain digits, as IdGruppoF24 does. Like every other label, it is only
        ' stored here and never parsed or checked.
        sql = "select * from tabellecontatori where nomi = 'F24Gruppi'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "F24Gruppi"
                .Fields("NomeAutonumber").Value = "IdGruppoF24"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'F24Riclassifica'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "F24Riclassifica"
                .Fields("NomeAutonumber").Value = "ID"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        ' The three Fattura names all store idAutonumber. Each block still runs its own query, so
        ' any one of the three can be inserted while the others already exist.
        sql = "select * from tabellecontatori where nomi = 'FatturaDettaglio'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "FatturaDettaglio"
                .Fields("NomeAutonumber").Value = "idAutonumber"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'FatturaIntestazione'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "FatturaIntestazione"
                .Fields("NomeAutonumber").Value = "idAutonumber"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'FatturaPiede'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "FatturaPiede"
                .Fields("NomeAutonumber").Value = "idAutonumber"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()

        ' The four Fornitori names alternate between two labels. FornitoriAcquisti and
        ' FornitoriDebiti take IdDebito, and the two Pagamenti names take ID.
        sql = "select * from tabellecontatori where nomi = 'FornitoriAcquisti'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "FornitoriAcquisti"
                .Fields("NomeAutonumber").Value = "IdDebito"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        ' FornitoriAcquistiPagamenti extends the FornitoriAcquisti name. With = in the query, the
        ' shorter name's row can never count as a match here.
        sql = "select * from tabellecontatori where nomi = 'FornitoriAcquistiPagamenti'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "FornitoriAcquistiPagamenti"
                .Fields("NomeAutonumber").Value = "ID"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'FornitoriDebiti'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "FornitoriDebiti"
                .Fields("NomeAutonumber").Value = "IdDebito"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'FornitoriPagamenti'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "FornitoriPagamenti"
                .Fields("NomeAutonumber").Value = "ID"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'funzione'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "funzione"
                .Fields("NomeAutonumber").Value = "IdFunzione"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'GruppiCogeRiclCee'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "GruppiCogeRiclCee"
                .Fields("NomeAutonumber").Value = "IDAutonumber"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        ' The underscore in info_amministrative is matched as an ordinary character. The query
        ' compares with = and not LIKE; under LIKE, an underscore would match any single
        ' character.
        sql = "select * from tabellecontatori where nomi = 'info_amministrative'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "info_amministrative"
                .Fields("NomeAutonumber").Value = "idInfoAmministrative"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        ' IvaSezionale, IvaTipoTrattamento and IvaTrattamento store IdAutoNumber, while
        ' IvaTabellaContiUtili, between them, stores ID.
        sql = "select * from tabellecontatori where nomi = 'IvaSezionale'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "IvaSezionale"
                .Fields("NomeAutonumber").Value = "IdAutoNumber"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        ' IvaTabellaContiUtili stores ID, as do bustetabellacontiutili earlier and
        ' tabellacontiutili near the end. The three remain separate rows.
        sql = "select * from tabellecontatori where nomi = 'IvaTabellaContiUtili'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "IvaTabellaContiUtili"
                .Fields("NomeAutonumber").Value = "ID"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()

        sql = "select * from tabellecontatori where nomi = 'IvaTipoTrattamento'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "IvaTipoTrattamento"
                .Fields("NomeAutonumber").Value = "IdAutoNumber"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'IvaTrattamento'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "IvaTrattamento"
                .Fields("NomeAutonumber").Value = "IdAutoNumber"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        ' Lotti and LottiDettaglio both store idAutonumber. progettiLotti further down is a
        ' separate entry and stores Id.
        sql = "select * from tabellecontatori where nomi = 'Lotti'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "Lotti"
                .Fields("NomeAutonumber").Value = "idAutonumber"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()

        sql = "select * from tabellecontatori where nomi = 'LottiDettaglio'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "LottiDettaglio"
                .Fields("NomeAutonumber").Value = "idAutonumber"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        ' macroconticoge stores IDMacro, the same label that OrdineBilancio stores further down.
        ' The two rows stay distinct because their Nomi values differ.
        sql = "select * from tabellecontatori where nomi = 'macroconticoge'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "macroconticoge"
                .Fields("NomeAutonumber").Value = "IDMacro"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()

        ' Mutui stores Id and MutuiRate stores IdAutonumber. Checking Mutui first has no effect on
        ' MutuiRate, because each check matches its own name only.
        sql = "select * from tabellecontatori where nomi = 'Mutui'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "Mutui"
                .Fields("NomeAutonumber").Value = "Id"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()

        sql = "select * from tabellecontatori where nomi = 'MutuiRate'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "MutuiRate"
                .Fields("NomeAutonumber").Value = "IdAutonumber"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'NaturaServizi'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "NaturaServizi"
                .Fields("NomeAutonumber").Value = "idAutonumber"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'OrdineBilancio'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "OrdineBilancio"
                .Fields("NomeAutonumber").Value = "IDMacro"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        ' OrdineDettaglio, ordineIntestazione and OrdinePiede mirror the three Fattura entries and
        ' store the same idAutonumber label.
        sql = "select * from tabellecontatori where nomi = 'OrdineDettaglio'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "OrdineDettaglio"
                .Fields("NomeAutonumber").Value = "idAutonumber"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        ' ordineIntestazione starts with a lower-case o, unlike its two siblings. Whatever case is
        ' used, the literal and the Nomi value below must keep the same one.
        sql = "select * from tabellecontatori where nomi = 'ordineIntestazione'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "ordineIntestazione"
                .Fields("NomeAutonumber").Value = "idAutonumber"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()

        sql = "select * from tabellecontatori where nomi = 'OrdinePiede'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "OrdinePiede"
                .Fields("NomeAutonumber").Value = "idAutonumber"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'ParametriValoriStorici'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "ParametriValoriStorici"
                .Fields("NomeAutonumber").Value = "ID"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        ' partitadoppia and PartitaDoppiaValuta both store IDTransazione. Their names differ by
        ' the Valuta suffix and not only by case, so they remain two entries.
        sql = "select * from tabellecontatori where nomi = 'partitadoppia'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "partitadoppia"
                .Fields("NomeAutonumber").Value = "IDTransazione"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()

        sql = "select * from tabellecontatori where nomi = 'PartitaDoppiaValuta'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "PartitaDoppiaValuta"
                .Fields("NomeAutonumber").Value = "IDTransazione"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'PDoppiaDipendenze'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "PDoppiaDipendenze"
                .Fields("NomeAutonumber").Value = "IDAutonumber"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'Personale'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "Personale"
                .Fields("NomeAutonumber").Value = "idPersona"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()

        ' The three Portafoglio names all store ID and sit next to each other. On a fresh table
        ' they are inserted one after another, in this order.
        sql = "select * from tabellecontatori where nomi = 'PortafoglioCrediti'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "PortafoglioCrediti"
                .Fields("NomeAutonumber").Value = "ID"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'PortafoglioDisponibile'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "PortafoglioDisponibile"
                .Fields("NomeAutonumber").Value = "ID"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'PortafoglioSbf'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "PortafoglioSbf"
                .Fields("NomeAutonumber").Value = "ID"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()

        ' progettiarchivio begins with a lower-case p, while most Progetti names here use a
        ' capital. The case in Nomi is copied from this literal as it stands.
        sql = "select * from tabellecontatori where nomi = 'progettiarchivio'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "progettiarchivio"
                .Fields("NomeAutonumber").Value = "ID"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        ' The accented name here must also appear identically in both places, as must the other
        ' names below that contain accented letters.
        sql = "select * from tabellecontatori where nomi = 'ProgettiAttività'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "ProgettiAttività"
                .Fields("NomeAutonumber").Value = "IdAutonumber"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()

        sql = "select * from tabellecontatori where nomi = 'ProgettiDettaglioAttività'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "ProgettiDettaglioAttività"
                .Fields("NomeAutonumber").Value = "IdAutoNumber"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()

        ' ProgettiDettaglioImmobilizzi and the next name, which adds Pagamenti, are separate
        ' entries. The first stores IdAutoNumber and the second stores ID.
        sql = "select * from tabellecontatori where nomi = 'ProgettiDettaglioImmobilizzi'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "ProgettiDettaglioImmobilizzi"
                .Fields("NomeAutonumber").Value = "IdAutoNumber"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()

        ' No length is checked anywhere in this code, so for a name this long, any limit comes
        ' from the Nomi column itself. A name too long for the column makes that block fail
        ' silently.
        sql = "select * from tabellecontatori where nomi = 'ProgettiDettaglioImmobilizziPagamenti'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "ProgettiDettaglioImmobilizziPagamenti"
                .Fields("NomeAutonumber").Value = "ID"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'progettiLotti'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "progettiLotti"
                .Fields("NomeAutonumber").Value = "Id"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        ' This name has Proposta in the singular, while the names after it use Proposte. The check
        ' matches the text exactly as written here.
        sql = "select * from tabellecontatori where nomi = 'ProgettiProposta_AttivitàBudget'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "ProgettiProposta_AttivitàBudget"
                .Fields("NomeAutonumber").Value = "IdAutonumber"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()

        ' Progettiproposte on its own stores IdAutoNumber. The longer names that begin with it are
        ' checked and inserted separately, and this query never matches their rows.
        sql = "select * from tabellecontatori where nomi = 'Progettiproposte'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "Progettiproposte"
                .Fields("NomeAutonumber").Value = "IdAutoNumber"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'ProgettiProposte_1ObiettivoGenerale'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "ProgettiProposte_1ObiettivoGenerale"
                .Fields("NomeAutonumber").Value = "IdAutonumber"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()

        sql = "select * from tabellecontatori where nomi = 'ProgettiProposte_2ObiettivoSpecifico'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "ProgettiProposte_2ObiettivoSpecifico"
                .Fields("NomeAutonumber").Value = "IdAutonumber"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'ProgettiProposte_Attività'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "ProgettiProposte_Attività"
                .Fields("NomeAutonumber").Value = "IdAutonumber"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'ProgettiProposte_AttivitàDettaglio'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "ProgettiProposte_AttivitàDettaglio"
                .Fields("NomeAutonumber").Value = "IdAutoNumber"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        ' Progettiproposte_beneficiari stores Idautonumber, with a lower-case a. No other
        ' ProgettiProposte entry uses that spelling.
        sql = "select * from tabellecontatori where nomi = 'Progettiproposte_beneficiari'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "Progettiproposte_beneficiari"
                .Fields("NomeAutonumber").Value = "Idautonumber"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'ProgettiProposte_CondizioniEsterne'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "ProgettiProposte_CondizioniEsterne"
                .Fields("NomeAutonumber").Value = "idAutonumber"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()

        ' From here to Progettiproposte_teamprogetti, the label varies between idAutoNumber,
        ' idAutonumber and IdAutoNumber. When imitating a block, copy the exact string from that
        ' block.
        sql = "select * from tabellecontatori where nomi = 'Progettiproposte_contributi'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "Progettiproposte_contributi"
                .Fields("NomeAutonumber").Value = "idAutoNumber"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'Progettiproposte_datereport'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "Progettiproposte_datereport"
                .Fields("NomeAutonumber").Value = "idAutoNumber"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'ProgettiProposte_FontiVerifica'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "ProgettiProposte_FontiVerifica"
                .Fields("NomeAutonumber").Value = "idAutonumber"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()

        sql = "select * from tabellecontatori where nomi = 'ProgettiProposte_Indicatori'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "ProgettiProposte_Indicatori"
                .Fields("NomeAutonumber").Value = "idAutonumber"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()

        ' Progettiproposte_info_amministrative contains info_amministrative, but = compares the
        ' whole string, so the earlier info_amministrative row is not a match here.
        sql = "select * from tabellecontatori where nomi = 'Progettiproposte_info_amministrative'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "Progettiproposte_info_amministrative"
                .Fields("NomeAutonumber").Value = "idAutoNumber"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()

        sql = "select * from tabellecontatori where nomi = 'Progettiproposte_personale'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "Progettiproposte_personale"
                .Fields("NomeAutonumber").Value = "idAutoNumber"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()
        ' This query follows the previous Close directly. The order Close, then the new sql, then
        ' Open is kept in every block, and it is the order of Close and Open that matters.
        sql = "select * from tabellecontatori where nomi = 'ProgettiProposte_RisultatiAttesi'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "ProgettiProposte_RisultatiAttesi"
                .Fields("NomeAutonumber").Value = "IdAutoNumber"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()

        ' Progettiproposte_teamprogetti and teamprogetti further down are separate entries with
        ' different labels: idAutoNumber here and IdTeam there.
        sql = "select * from tabellecontatori where nomi = 'Progettiproposte_teamprogetti'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "Progettiproposte_teamprogetti"
                .Fields("NomeAutonumber").Value = "idAutoNumber"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'progettiServizi'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "progettiServizi"
                .Fields("NomeAutonumber").Value = "Id"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'PropostaECHOcomp125'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "PropostaECHOcomp125"
                .Fields("NomeAutonumber").Value = "id"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()
        sql = "select * from tabellecontatori where nomi = 'ProventiForfait'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "ProventiForfait"
                .Fields("NomeAutonumber").Value = "IdAutonumber"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        ' ProventiForfait, ProventiPartners and ProventiRicavi share the IdAutonumber label and
        ' differ only in their names.
        sql = "select * from tabellecontatori where nomi = 'ProventiPartners'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "ProventiPartners"
                .Fields("NomeAutonumber").Value = "IdAutonumber"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'ProventiRicavi'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "ProventiRicavi"
                .Fields("NomeAutonumber").Value = "IdAutonumber"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'risorse'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "risorse"
                ' risorse stores IDFornitore. A label need not resemble the name it is paired
                ' with, and this method never relates the two.
                .Fields("NomeAutonumber").Value = "IDFornitore"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()

        sql = "select * from tabellecontatori where nomi = 'ruoloong'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "ruoloong"
                .Fields("NomeAutonumber").Value = "IdRuolo"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        ' The four Scadenze names all store ID. ElencoFilesScadenze, earlier in the list, is a
        ' different name with its own label, IdTabella.
        sql = "select * from tabellecontatori where nomi = 'Scadenze'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "Scadenze"
                .Fields("NomeAutonumber").Value = "ID"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()
        sql = "select * from tabellecontatori where nomi = 'ScadenzeIncassi'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "ScadenzeIncassi"
                .Fields("NomeAutonumber").Value = "ID"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'ScadenzeMensili'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "ScadenzeMensili"
                .Fields("NomeAutonumber").Value = "ID"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'ScadenzePagamenti'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "ScadenzePagamenti"
                .Fields("NomeAutonumber").Value = "ID"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()

        ' settori stores idSettore and sottosettori stores IdSottoTipo. sottosettori contains
        ' settori as text, but = keeps the two checks apart.
        sql = "select * from tabellecontatori where nomi = 'settori'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "settori"
                .Fields("NomeAutonumber").Value = "idSettore"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'sottosettori'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "sottosettori"
                .Fields("NomeAutonumber").Value = "IdSottoTipo"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()

        sql = "select * from tabellecontatori where nomi = 'StagionalitàMesi'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "StagionalitàMesi"
                .Fields("NomeAutonumber").Value = "ID"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()

        sql = "select * from tabellecontatori where nomi = 'stati'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "stati"
                .Fields("NomeAutonumber").Value = "IdStato"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()

        ' tabellacontiutili starts a run of four related names whose labels alternate between ID
        ' and id.
        sql = "select * from tabellecontatori where nomi = 'tabellacontiutili'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "tabellacontiutili"
                .Fields("NomeAutonumber").Value = "ID"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        sql = "select * from tabellecontatori where nomi = 'TabellaContiUtiliContributi'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "TabellaContiUtiliContributi"
                .Fields("NomeAutonumber").Value = "id"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()

        sql = "select * from tabellecontatori where nomi = 'TabellaContiUtiliFatture'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "TabellaContiUtiliFatture"
                .Fields("NomeAutonumber").Value = "ID"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()

        sql = "select * from tabellecontatori where nomi = 'TabellaContiUtiliTransfersHq'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "TabellaContiUtiliTransfersHq"
                .Fields("NomeAutonumber").Value = "id"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        ' The counter table registers itself, so its own rows can get ids from the same scheme as
        ' any other table. This check runs against the table it is about to change, but it works
        ' the same way: one matching row means nothing is added.
        sql = "select * from tabellecontatori where nomi = 'tabellecontatori'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "tabellecontatori"
                .Fields("NomeAutonumber").Value = "Id"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()

        sql = "select * from tabellecontatori where nomi = 'teamprogetti'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "teamprogetti"
                .Fields("NomeAutonumber").Value = "IdTeam"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()

        ' The underscore in tipo_infoamministrative is an ordinary character under =, just as in
        ' the info_amministrative block.
        sql = "select * from tabellecontatori where nomi = 'tipo_infoamministrative'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "tipo_infoamministrative"
                .Fields("NomeAutonumber").Value = "IdTipoInfoAmm"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()

        ' tipoanagrafica, tipocontatto and tipocontributo each store their own specific label.
        ' Their order among themselves has no effect, because each inserts under its own name
        ' only.
        sql = "select * from tabellecontatori where nomi = 'tipoanagrafica'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "tipoanagrafica"
                .Fields("NomeAutonumber").Value = "IdTipoAnagrafica"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()

        sql = "select * from tabellecontatori where nomi = 'tipocontatto'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "tipocontatto"
                .Fields("NomeAutonumber").Value = "IDTipoContatto"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()

        sql = "select * from tabellecontatori where nomi = 'tipocontributo'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "tipocontributo"
                .Fields("NomeAutonumber").Value = "IdTipoContributo"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        ' ZoneGeografiche stores idAutonumber, while AreeGeografiche near the top stores
        ' IdAutonumber. The two labels differ only in the case of the first letter.
        sql = "select * from tabellecontatori where nomi = 'ZoneGeografiche'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "ZoneGeografiche"
                .Fields("NomeAutonumber").Value = "idAutonumber"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()


        ' Names are not processed in alphabetical order. Blocks can be appended at the end, and
        ' each one depends only on its own name, apart from the repeated names above.
        sql = "select * from tabellecontatori where nomi = 'bustedettaglio'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "bustedettaglio"
                .Fields("NomeAutonumber").Value = "id"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        rrcd1.Close()

        sql = "select * from tabellecontatori where nomi = 'busteTestaPagamento'"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then
            With rrcd1
                .AddNew()
                .Fields("Nomi").Value = "busteTestaPagamento"
                .Fields("NomeAutonumber").Value = "id"
                .Fields("numerocontatore").Value = 0
                .Update()
            End With
        End If


        ' Closing here leaves rrcd1 closed on return, which is the state the method expects on
        ' entry. A second call straight after this one therefore starts cleanly.
        rrcd1.Close()

    End Sub

End Class
