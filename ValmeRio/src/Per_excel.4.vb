' Exports a project summary to the "Attivita" sheet of the Excel instance held in MyXl, using
' ADODB to read the data and Excel interop to write it. Crea_Excel2b formats the whole sheet and
' writes a title row and a 72-column header row. It then runs one grouped query over
' TabellaRiepilogoProgetti on cn_temp and copies each record into its own row, starting at row 8.
' Query field i always lands in sheet column i+1, so the SELECT list, the header order and the
' Select Case indexes must change together. Id columns become descriptions, and balances and
' totals are written as Excel formulas so the sheet recalculates them.
Imports ADODB
Imports Microsoft.Office.Interop

Partial Module Per_excel

#Region "FileExcelRelaziona"
    ''' <summary>
    ''' Fills the sheet in place and returns nothing. It depends on MyXl and xlSheet already
    ''' pointing at an open workbook that has a sheet named Attivita. It also needs rrcd1 to be
    ''' closed when the query runs, because ADO raises an error when Open is called on a recordset
    ''' that is already open.
    ''' </summary>
    Private Sub Crea_Excel2b()
        Dim MyRow As Integer
        Dim colonna As Short
        Dim m As Short
        ' When the check on Id_Anno reports no value, the current calendar year is used. The year
        ' is printed only in the title row and does not filter the query below.
        If IsNothing.IsNt(Id_Anno) Then Id_Anno = Year(Today)
        colonna = 0
        m = 0

        MyXl.Application.Visible = True
        FocusSheet("Attivita")
        ' Cells.Select selects every cell of the active sheet, so the font settings that follow
        ' apply to the whole sheet and not only to the cells written later.
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        ' The second block sets the same properties as the first and also sets size 8, which is
        ' the font the whole sheet ends up with.
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        ' Row 1 is a title row: project name in A1, year in B1, and start, end and extension dates
        ' in C1 to E1. Id_Progetto feeds only these lookups; the query does not filter on it.
        MyXl.Application.Cells(1, 2).Value = "Anno " & Id_Anno
        MyXl.Application.Cells(1, 1).Value = "Progetto " & F_TitoloProgetto(Id_Progetto)
        MyXl.Application.Cells(1, 3).Value = "Data Inizio " & F_DataInizio(Id_Progetto)
        MyXl.Application.Cells(1, 4).Value = " Data fine " & F_DataFine(Id_Progetto)
        MyXl.Application.Cells(1, 5).Value = " Data Proroga " & F_DataProroga(Id_Progetto)
        ' Apri_Temp runs before the query, which reads from cn_temp.
        Apri_Temp()
        ' m counts header columns from zero, and each label goes to column m+1 of row 2. The label
        ' in that column must match query field m, because data field i is written to column i+1.
        m = 0
        MyXl.Application.Cells(2, m + 1).Value = "Attività"

        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Date Start"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Date End "

        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Note "
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Begin at month"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = " For months"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Unit of Misureament"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Quantity"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Single Price"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Works"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Mothly Value for Work"
        m = m + 1
        ' Columns 12 to 16 (Currency to Donor) receive ids from the query, and the row loop
        ' replaces them with descriptions.
        MyXl.Application.Cells(2, m + 1).Value = "Currency"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Branch Charged"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Budget Item"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Refunded from"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Donor"
        m = m + 1
        ' Columns 17 to 21 take the previous-year sums. Column 22, Start Balance, is later
        ' overwritten with a formula from columns Q and R.
        MyXl.Application.Cells(2, m + 1).Value = "Budget Prev. Year"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Spent Prev. Year"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Donor Prev. Year"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "ONG Prev. Year"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "L/Partner Prev. Year"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Start Balance"
        m = m + 1
        ' Each month takes three columns in the order budget, spent, balance. January is W, X, Y
        ' (columns 23 to 25), so the balance of month k sits at column 22+3k, and December's
        ' balance is column 58.
        MyXl.Application.Cells(2, m + 1).Value = "Budget Jan"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Spent Jan"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Balance Jan"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Budget Feb"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Spent Feb"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Balance Feb"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Budget Mar"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Spent Mar"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Balance Mar"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Budget Apr"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Spent Apr"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Balance Apr"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Budget May"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Spent May"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Balance May"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Budget Jun"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Spent Jun"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Balance Jun"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Budget Jul"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Spent Jul"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Balance Jul"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Budget Aug"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Spent Aug"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Balance Aug"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Budget Sep"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Spent Sep"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Balance Sep"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Budget Oct"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Spent Oct"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Balance Oct"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Budget Nov"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Spent Nov"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Balance Nov"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Budget Dec"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Spent Dec"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Balance Dec"

        sql = sql & vbCrLf & " SUM(BudgetAnno) AS BudgetAnno,"
        sql = sql & vbCrLf & " SUM(BudgetAnnoDonor) AS BudgetAnnoDonor, "
        sql = sql & vbCrLf & " SUM(BudgetAnnoOng) AS BudgetAnnoOng, "
        sql = sql & vbCrLf & " SUM(BudgetAnnoPartners) AS BudgetAnnoPartners, "
        sql = sql & vbCrLf & " SUM(SpesoAnno) AS SpesoAnno,"
        sql = sql & vbCrLf & " SUM(SpesoResiduo) AS Residuo, "
        sql = sql & vbCrLf & " SUM(BudgetFuturo) AS BudgetFuturo, "
        sql = sql & vbCrLf & " SUM(SpesoFuturo) AS SpesoFuturo, "
        sql = sql & vbCrLf & " SUM(BudgetFuturoDonor) AS BudgetFuturoDonor,"
        sql = sql & vbCrLf & " SUM(BudgetFuturoONG) AS BudgetFuturoONG, "
        sql = sql & vbCrLf & " SUM(BudgetFuturoPartners) AS BudgetFuturoPartners, "
        sql = sql & vbCrLf & " SUM(FondiInviatiPrecedente) AS FondiInviatiPrecedente, "
        sql = sql & vbCrLf & " SUM(FondiRicevutiPrecedente) AS FondiRicevutiPrecedente, "
        sql = sql & vbCrLf & " SUM(ApportoOngPrecedente) AS ApportoOngPrecedente, "
        sql = sql & vbCrLf & " SUM(ApportoPartnersPrecedente) AS ApportoPartnersPrecedente, "
        sql = sql & vbCrLf & " SUM(FondiDaRicevere) AS FondiDaRicevere, "
        sql = sql & vbCrLf & " SUM(SaldoFin) AS SaldoFin"
        m = m + 1
        ' After the months m is 57, so the yearly and next-period columns start at column 59 (BG).
        ' BG, BK, BM and BN are the cells that the grand-total formulas in each row refer to.
        MyXl.Application.Cells(2, m + 1).Value = "Total Budget this year"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Donor this year"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "NGO this year"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "L/P this year"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Spent this Year"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Balance this year "
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Budget next period"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Spent next period"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Donor next period"
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "NGO next period "
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "L/P next period "
        m = m + 1
        ' Columns 70 to 72 (BR, BS, BT) get no query value. They are filled only with formulas,
        ' and only when field 68 of the record is not null.
        MyXl.Application.Cells(2, m + 1).Value = "Total spent "
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Total budget "
        m = m + 1
        MyXl.Application.Cells(2, m + 1).Value = "Balance"

        ' From here on, any error is raised again to the caller and the export stops. Errors
        ' raised before this line are not handled here.
        On Error GoTo GestioneErrore

        ' The query groups on every descriptive field and sums the amounts. Records that agree on
        ' activity, dates, unit, prices, currency, branch, account, resource and donor therefore
        ' collapse into one sheet row.
        sql = "SELECT"
        sql = sql & vbCrLf & " Attivita,"
        sql = sql & vbCrLf & " Startdate,"
        sql = sql & vbCrLf & " Enddate,"
        sql = sql & vbCrLf & " Notes, "
        sql = sql & vbCrLf & " Inizio,"
        sql = sql & vbCrLf & " Durata,"
        sql = sql & vbCrLf & " UMisura, "
        sql = sql & vbCrLf & " Quantità, "
        sql = sql & vbCrLf & " Prezzo, "
        sql = sql & vbCrLf & " QuantitaALavoro, "
        sql = sql & vbCrLf & " PrezzoALavoro, "
        sql = sql & vbCrLf & " IdValuta, "
        sql = sql & vbCrLf & " IdSedeCompetenza,"
        sql = sql & vbCrLf & " IdConto, "
        ' Fields 11 to 15 (IdValuta to IdDonor) are ids that the row loop turns into text through
        ' lookups. Their position in this list decides which lookup table each one uses.
        sql = sql & vbCrLf & " idRisorsa, "

        sql = sql & vbCrLf & " IdDonor, "
        sql = sql & vbCrLf & " SUM(BudgetPrecedente) AS BudgetPrecedente, "
        sql = sql & vbCrLf & " SUM(SpesoPrecedente) AS SpesoPrecedente, "
        sql = sql & vbCrLf & " SUM(DonorPrecedente) AS DonorPrecedente,"
        sql = sql & vbCrLf & " SUM(OngPrecedente) AS OngPrecedente, "
        sql = sql & vbCrLf & " SUM(PartnersPrecedente) AS PartnersPrecedente, "
        ' BalanceInizio is field 21. Its summed value is replaced in column V by a formula over
        ' columns Q and R.
        sql = sql & vbCrLf & " SUM(BudgetPrecedente-SpesoPrecedente) AS BalanceInizio, "
        sql = sql & vbCrLf & " SUM(Budget1) AS Budget1, "
        sql = sql & vbCrLf & " SUM(Speso1) AS Speso1, "
        ' Each month adds Budget, Speso and Balance in that order, which puts month k at indexes
        ' 22+3(k-1) to 24+3(k-1). The balance indexes 24, 27 and so on up to 57 are the ones the
        ' loop overwrites with a formula.
        sql = sql & vbCrLf & " SUM(Budget1-Speso1) AS Balance1, "
        sql = sql & vbCrLf & " SUM(Budget2) AS Budget2,"
        sql = sql & vbCrLf & " SUM(Speso2) AS Speso2, "
        sql = sql & vbCrLf & " SUM(Budget2-Speso2) AS Balance2, "
        sql = sql & vbCrLf & " SUM(Budget3) AS Budget3, "
        sql = sql & vbCrLf & " SUM(Speso3) AS Speso3, "
        sql = sql & vbCrLf & " SUM(Budget3-Speso3) AS Balance3, "
        sql = sql & vbCrLf & " SUM(Budget4) AS Budget4, "
        sql = sql & vbCrLf & " SUM(Speso4) AS Speso4, "
        sql = sql & vbCrLf & " SUM(Budget4-Speso4) AS Balance4, "
        sql = sql & vbCrLf & " SUM(Budget5) AS Budget5, "
        sql = sql & vbCrLf & " SUM(Speso5) AS Speso5, "
        sql = sql & vbCrLf & " SUM(Budget5-Speso5) AS Balance5, "
        sql = sql & vbCrLf & " SUM(Budget6) AS Budget6, "
        sql = sql & vbCrLf & " SUM(Speso6) AS Speso6, "
        sql = sql & vbCrLf & " SUM(Budget6-Speso6) AS Balance6, "
        sql = sql & vbCrLf & " SUM(Budget7) AS Budget7, "
        sql = sql & vbCrLf & " SUM(Speso7) AS Speso7,"
        sql = sql & vbCrLf & " SUM(Budget7-Speso7) AS Balance7, "
        sql = sql & vbCrLf & " SUM(Budget8) AS Budget8, "
        sql = sql & vbCrLf & " SUM(Speso8) AS Speso8, "
        sql = sql & vbCrLf & " SUM(Budget8-Speso8) AS Balance8, "
        sql = sql & vbCrLf & " SUM(Budget9) AS Budget9, "
        sql = sql & vbCrLf & " SUM(Speso9) AS Speso9, "
        sql = sql & vbCrLf & " SUM(Budget9-Speso9) AS Balance9, "
        sql = sql & vbCrLf & " SUM(Budget10) AS Budget10, "
        sql = sql & vbCrLf & " SUM(Speso10) AS Speso10, "
        sql = sql & vbCrLf & " SUM(Budget10-Speso10) AS Balance10, "
        sql = sql & vbCrLf & " SUM(Budget11) AS Budget11, "
        sql = sql & vbCrLf & " SUM(Speso11) AS Speso11, "
        sql = sql & vbCrLf & " SUM(Budget11-Speso11) AS Balance11, "
        sql = sql & vbCrLf & " SUM(Budget12) AS Budget12, "
        sql = sql & vbCrLf & " SUM(Speso12) AS Speso12, "
        sql = sql & vbCrLf & " SUM(Budget12-Speso12) AS Balance12, "
        ' Fields 58 to 68 fill the this-year and next-period columns 59 to 69 (BG to BQ).
        sql = sql & vbCrLf & " SUM(BudgetAnno) AS BudgetAnno,"
        sql = sql & vbCrLf & " SUM(BudgetAnnoDonor) AS BudgetAnnoDonor, "
        sql = sql & vbCrLf & " SUM(BudgetAnnoOng) AS BudgetAnnoOng, "
        sql = sql & vbCrLf & " SUM(BudgetAnnoPartners) AS BudgetAnnoPartners, "
        sql = sql & vbCrLf & " SUM(SpesoAnno) AS SpesoAnno,"
        sql = sql & vbCrLf & " SUM(SpesoResiduo) AS Residuo, "
        sql = sql & vbCrLf & " SUM(BudgetFuturo) AS BudgetFuturo, "
        sql = sql & vbCrLf & " SUM(SpesoFuturo) AS SpesoFuturo, "
        sql = sql & vbCrLf & " SUM(BudgetFuturoDonor) AS BudgetFuturoDonor,"
        sql = sql & vbCrLf & " SUM(BudgetFuturoONG) AS BudgetFuturoONG, "
        sql = sql & vbCrLf & " SUM(BudgetFuturoPartners) AS BudgetFuturoPartners, "
        sql = sql & vbCrLf & " SUM(FondiInviatiPrecedente) AS FondiInviatiPrecedente, "
        sql = sql & vbCrLf & " SUM(FondiRicevutiPrecedente) AS FondiRicevutiPrecedente, "
        sql = sql & vbCrLf & " SUM(ApportoOngPrecedente) AS ApportoOngPrecedente, "
        sql = sql & vbCrLf & " SUM(ApportoPartnersPrecedente) AS ApportoPartnersPrecedente, "
        sql = sql & vbCrLf & " SUM(FondiDaRicevere) AS FondiDaRicevere, "
        sql = sql & vbCrLf & " SUM(SaldoFin) AS SaldoFin"

        sql = sql & vbCrLf & " From TabellaRiepilogoProgetti"

        ' When Id_SedeGlobale is above 1, only rows whose idsedecompetenza is above 1 are read.
        ' Otherwise every row of the table is grouped.
        If Id_SedeGlobale > 1 Then sql = sql & vbCrLf & " where idsedecompetenza > 1"
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " Attivita, "
        sql = sql & vbCrLf & " Startdate, "
        sql = sql & vbCrLf & " Enddate, "
        sql = sql & vbCrLf & " Notes, "
        sql = sql & vbCrLf & " Inizio, "
        sql = sql & vbCrLf & " Durata, "
        sql = sql & vbCrLf & " UMisura, "
        sql = sql & vbCrLf & " Prezzo, "
        sql = sql & vbCrLf & " Quantità, "
        sql = sql & vbCrLf & " QuantitaALavoro, "
        sql = sql & vbCrLf & " PrezzoALavoro, "
        sql = sql & vbCrLf & " IdValuta, "
        sql = sql & vbCrLf & " IdSedeCompetenza,"
        sql = sql & vbCrLf & " IdRisorsa , "
        sql = sql & vbCrLf & " IdDonor, "
        sql = sql & vbCrLf & " idconto, "
        sql = sql & vbCrLf & " IdRisorsa"
        ' This sort decides the sheet order: by activity, then by start and end date, start month
        ' and duration.
        sql = sql & vbCrLf & " order BY "
        sql = sql & vbCrLf & " Attivita, "
        sql = sql & vbCrLf & " Startdate, "
        sql = sql & vbCrLf & " Enddate, "
        sql = sql & vbCrLf & " Inizio, "
        sql = sql & vbCrLf & " Durata "

        With rrcd1
            ' Opens a keyset cursor with pessimistic locking on cn_temp. Here the recordset is
            ' only read forward with MoveNext.
            .Open(sql, cn_temp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' MyRow is incremented before each write, so the first record lands in row 8 and rows
            ' 3 to 7 stay empty.
            MyRow = 7
            Do While Not .EOF
                ' This relative R1C1 formula takes the cell two columns left minus the cell one
                ' column left. In a monthly balance cell that is budget minus spent, e.g. 100
                ' budgeted and 30 spent gives 70. The "-+" is a minus followed by a unary plus, so
                ' it works like a plain minus.
                Stringa = "=RC[-2]-+RC[-1]"
                MyRow = MyRow + 1
                colonna = 0
                Do
                    ' Every field is first copied as it is, and the Select Case then overwrites
                    ' chosen cells. The Select Case runs only for non-null values, so a null id or
                    ' null sum keeps the raw copied value and gets no lookup or formula.
                    MyXl.Application.Cells(MyRow, colonna + 1).Value = .Fields(colonna).Value
                    If Not IsNothing.IsNt(.Fields(colonna).Value) Then
                        Select Case colonna
                            ' Ids are replaced by what CaricaValore returns when given a table, a
                            ' display column expression and the key column to match. For accounts
                            ' the expression joins contoreport and nomeconto with a space.
                            Case 11
                                MyXl.Application.Cells(MyRow, colonna + 1).Value = CaricaValore("valute", "descrizione", "id", .Fields(colonna).Value)
                            Case 12
                                MyXl.Application.Cells(MyRow, colonna + 1).Value = CaricaValore("elencosedi", "città", "idsede", .Fields(colonna).Value)
                            Case 13
                                MyXl.Application.Cells(MyRow, colonna + 1).Value = CaricaValore("conti", "contoreport + ' ' + nomeconto", "idconto", .Fields(colonna).Value)
                            Case 14
                                MyXl.Application.Cells(MyRow, colonna + 1).Value = CaricaValore("tipocontributo", "tipocontributo", "idtipocontributo", .Fields(colonna).Value)
                            Case 15
                                MyXl.Application.Cells(MyRow, colonna + 1).Value = CaricaValore("Contatti", "Nomesocietà", "idcontatto", .Fields(colonna).Value)
                            ' Column V (Start Balance) becomes previous-year budget minus
                            ' previous-year spent for the same row; for row 8 the formula is
                            ' =Q8-R8.
                            Case 21
                                MyXl.Application.Cells(MyRow, colonna + 1).Value = "=Q" & MyRow & "-R" & MyRow
                            ' Cases 24 to 57, in steps of three, are the twelve monthly balance
                            ' columns Y, AB and so on up to BF. Each one gets the relative formula
                            ' held in Stringa.
                            Case 24
                                MyXl.Application.Cells(MyRow, colonna + 1).Value = Stringa
                            Case 27
                                MyXl.Application.Cells(MyRow, colonna + 1).Value = Stringa
                            Case 30
                                MyXl.Application.Cells(MyRow, colonna + 1).Value = Stringa
                            Case 33
                                MyXl.Application.Cells(MyRow, colonna + 1).Value = Stringa
                            Case 36
                                MyXl.Application.Cells(MyRow, colonna + 1).Value = Stringa
                            Case 39
                                MyXl.Application.Cells(MyRow, colonna + 1).Value = Stringa
                            Case 42
                                MyXl.Application.Cells(MyRow, colonna + 1).Value = Stringa
                            Case 45
                                MyXl.Application.Cells(MyRow, colonna + 1).Value = Stringa
                            Case 48
                                MyXl.Application.Cells(MyRow, colonna + 1).Value = Stringa
                            Case 51
                                MyXl.Application.Cells(MyRow, colonna + 1).Value = Stringa
                            Case 54
                                MyXl.Application.Cells(MyRow, colonna + 1).Value = Stringa
                            Case 57
                                MyXl.Application.Cells(MyRow, colonna + 1).Value = Stringa
                            ' Index 68 is the last field copied, so the three grand-total formulas
                            ' go just beyond it. They are written to colonna+2 through colonna+4,
                            ' which are columns 70 to 72 (BR, BS, BT).
                            Case 68
                                ' Total spent = previous-year spent (R) + spent this year (BK) +
                                ' spent next period (BN).
                                MyXl.Application.Cells(MyRow, colonna + 2).Value = "=R" & MyRow & "+BK" & MyRow & "+BN" & MyRow
                                ' Total budget = previous-year budget (Q) + budget this year (BG)
                                ' + budget next period (BM).
                                MyXl.Application.Cells(MyRow, colonna + 3).Value = "=Q" & MyRow & "+BG" & MyRow & "+BM" & MyRow
                                ' Balance = total budget (BS) minus total spent (BR); e.g. 500
                                ' budgeted and 320 spent gives 180.
                                MyXl.Application.Cells(MyRow, colonna + 4).Value = "=BS" & MyRow & "-BR" & MyRow
                        End Select
                    End If
                    ' The inner loop covers indexes 0 to 68 inclusive, which maps to sheet columns
                    ' A to BQ.
                    colonna = colonna + 1
                Loop Until colonna > 68
                ' The outer loop ends at EOF, so an empty result leaves only the title and header
                ' rows.
                .MoveNext()
            Loop
        End With

        ' On normal completion the procedure leaves here, so the handler below runs only after an
        ' error.
        Exit Sub
GestioneErrore:
        Err.Raise(Err.Number, Err.Source, Err.Description)

    End Sub

#End Region
End Module
