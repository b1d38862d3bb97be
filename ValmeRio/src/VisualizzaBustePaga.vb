' Shows payroll postings in a read-only grid, filtered by payslip date range, project, site,
' administrative site, contact and contact type, and exports the grid to an Excel workbook. The
' filter combos and date boxes keep their choices in the C_ fields, which their Enter, Delete and
' list-refill handlers clear to zero. Pressing Enter or committing a choice moves focus from the
' dates to the type, project, site and administrative site boxes. Command1 calls Ridimensiona,
' which builds one union query, appends the same F_Filtra clauses to each part, loads the result
' into Elenco and formats the grid columns by position. Clicking the grid records the scroll and
' row positions that the next reload restores.
Imports System.Windows
Imports System.Drawing

Partial Friend Class VisualizzaBustePaga
    Inherits System.Windows.Forms.Form
    Private Const MARGIN_SIZE As Short = 60
    Private datPrimaryRS As ADODB.Recordset
    Dim M_bDragOK As Boolean

    Dim M_iDragCol As Short
    Dim xdn As Short
    Dim ydn As Short
    ''' <summary>
    ''' Selected site id, which F_Filtra turns into a BP.idsede clause. The project and site
    ''' handlers clear it to 0.
    ''' </summary>
    Dim C_Sede As Double
    ''' <summary>
    ''' Replaced in Ridimensiona by a command created from cs, and disposed once the reader has been
    ''' loaded.
    ''' </summary>
    Dim Command As New SqlClient.SqlCommand
    ''' <summary>
    ''' Holds the full text of the last query built by Ridimensiona.
    ''' </summary>
    Dim StringaExportDataGrid1 As String
    ''' <summary>
    ''' Index of the first visible grid row at the last click, used as the scroll position after a
    ''' reload.
    ''' </summary>
    Dim PosStart1 As Double
    ''' <summary>
    ''' Index of the row that was current at the last click, selected again after a reload.
    ''' </summary>
    Dim PosDgv1 As Double
    ''' <summary>
    ''' Administrative site id. CaricaSedeAmm resets it to 0 each time it refills its list.
    ''' </summary>
    Dim C_SedeAmm As Double
    ''' <summary>
    ''' Project id taken from DataCombo1. Besides filtering the query, it narrows the lists built by
    ''' CaricaSede and CaricaSedeAmm.
    ''' </summary>
    Dim C_Progetto As Double
    ''' <summary>
    ''' TotRighe receives the grid's row count after each load.
    ''' </summary>
    Dim TotRighe, Riga As Double
    ''' <summary>
    ''' Contact type id from DataCombo3. It filters the query and also narrows DCContatto's list
    ''' when that box gets focus.
    ''' </summary>
    Dim C_tipo As Double
    ''' <summary>
    ''' Contact id from DCContatto.
    ''' </summary>
    Dim C_Contatto As Double

    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")

    ''' <summary>
    ''' Builds the filter as a run of clauses, each starting with a line break and "and", so it must
    ''' be appended after a WHERE that is already present. With nothing chosen it returns an empty
    ''' string. Every clause refers to the alias BP, so each query part that uses it must give its
    ''' main table that alias.
    ''' </summary>
    Private Function F_Filtra() As String
        Dim s As String

        s = ""
        F_Filtra = ""
        ' filtro
        Dim NumeroValoreCondizione As Integer
        NumeroValoreCondizione = 1

        ' Both dates give an inclusive BETWEEN, and a single date gives a strict comparison
        ' through MaggioreStringaData or MinoreStringaData. CDate parses the text with the current
        ' culture, so a text that is not a date raises an error inside the caller.
        If Not IsNt(DataFine.Text) And Not IsNt(DataInizio.Text) Then
            s = s & vbCrLf & "and "
            s = s & " DataFattura between " & StringaData(CDate(DataInizio.Text)) & " and " & StringaData(CDate(DataFine.Text))
        Else
            If Not IsNt(DataInizio.Text) Then
                s = s & vbCrLf & "and "
                s = s & " DataFattura > " & MaggioreStringaData(CDate(DataInizio.Text))
            End If
            If Not IsNt(DataFine.Text) Then
                s = s & vbCrLf & "and "
                s = s & " DataFattura < " & MinoreStringaData(CDate(DataFine.Text))
            End If
        End If

        ' Compares against idprogettoRendiconto, the same column that the query joins to Progetti.
        If Not IsNt(C_Progetto) Then
            s = s & vbCrLf & "and "
            s = s & " BP.idprogettoRendiconto =  " & C_Progetto
        End If

        ' Keeps every row of any transaction at the same site that has at least one row for the
        ' chosen contact. Rows without a contact in that transaction therefore stay in the result
        ' too.
        If Not IsNt(C_Contatto) Then
            s = s & vbCrLf & "and "
            s = s & " EXISTS (SELECT NumeroTransazione FROM BustePaga2024 "
            s = s & " where IdSede = BP.IdSede"
            s = s & " AND NumeroTransazione = BP.NumeroTransazione"
            s = s & " AND idcontatto =  " & C_Contatto
            s = s & " )"
        End If

        If Not IsNt(C_Sede) Then
            s = s & vbCrLf & "and "
            s = s & " BP.idsede =  " & C_Sede
        End If

        If Not IsNt(C_SedeAmm) Then
            s = s & vbCrLf & "and "
            s = s & " BP.idsedeamm =  " & C_SedeAmm
        End If

        ' Uses the same whole-transaction rule as the contact filter, matched on the contact type
        ' of any row in the transaction through Contatti.
        If Not IsNt(C_tipo) Then
            s = s & vbCrLf & "and "

            s = s & " EXISTS (SELECT NumeroTransazione "
            s = s & " FROM BustePaga2024 BPs "
            s = s & " INNER JOIN Contatti C On BPs.IdContatto=C.idContatto"
            s = s & " where BPS.IdSede = BP.IdSede"
            s = s & " AND BPS.NumeroTransazione = BP.NumeroTransazione"
            s = s & " AND  C.idtipoanagrafica =  " & C_tipo
            s = s & " )"

        End If
        F_Filtra = s

    End Function

    ''' <summary>
    ''' Rebuilds the grid by running five query parts joined by set operators, each with the same
    ''' joins and the same F_Filtra clauses, then one ORDER BY over the combined rows. The DataTable
    ''' takes its column names from the first part's aliases, since later parts leave most columns
    ''' unnamed.
    ''' </summary>
    Private Sub Ridimensiona()
        ' Errors while the query text is built, such as a failing CDate in F_Filtra, also go to
        ' errtab.
        On Error GoTo errtab


        sql = " SELECT"
        sql = sql & vbCrLf & " NumeroTransazione"
        sql = sql & vbCrLf & " , ESI.Città AS Sede"
        sql = sql & vbCrLf & " , BP.DataFattura"
        sql = sql & vbCrLf & " , C.Badge"
        sql = sql & vbCrLf & " , C.NomeSocietà"
        sql = sql & vbCrLf & " , GCC.IdCodice"
        sql = sql & vbCrLf & " , GCC.Conto"
        sql = sql & vbCrLf & " , BP.Ordine As OrdineBP"
        sql = sql & vbCrLf & " , V.Descrizione As Val"
        ' Rows with IdValuta above 1001 show their TassoCambio and all others show 1. For example,
        ' IdValuta 1002 shows its rate and 1001 shows 1. TassoCambio is also grouped, so one
        ' transaction with two rates yields two rows.
        sql = sql & vbCrLf & " , CASE WHEN BP.IdValuta > 1001 Then TassoCambio Else 1 END as Cambio"
        sql = sql & vbCrLf & " , Sum(ImportoDepositi) Debit"
        sql = sql & vbCrLf & " , Sum(ImportoPrelievi) Credit"
        sql = sql & vbCrLf & " , Sum(EuroDepositi) [Debit Euro]"
        sql = sql & vbCrLf & " , Sum(EuroPrelievi) [Credit Euro]"
        ' Running balance for the row's contact: every PartitaDoppia movement of that contact up
        ' to and including this row's transaction date, with none of the form's filters applied.
        ' Deposits of 100 and 50 and a withdrawal of 30 on or before that date give 120.
        sql = sql & vbCrLf & " , (SELECT Sum(EuroDepositi-Europrelievi) From PartitaDoppia P where "
        sql = sql & vbCrLf & " P.IdContatto = Bp.idcontatto "
        sql = sql & vbCrLf & " and  dataTRansazione<=BP.dataTransazione) AS Saldo"
        sql = sql & vbCrLf & " , PR.TitoloBreve AS Progetto"
        sql = sql & vbCrLf & " , ESC.Città AS Competenza"
        sql = sql & vbCrLf & " , ESA.Città AS Field"
        sql = sql & vbCrLf & " , BP.IdContatto"
        sql = sql & vbCrLf & " , BP.DataTransazione"
        ' OrdineVista tags each part as 0, 1, 3, 3 or 5, so the final sort places the rows of one
        ' transaction in part order.
        sql = sql & vbCrLf & " , 0 as OrdineVista"
        sql = sql & vbCrLf & " From BustePaga2024 BP"
        sql = sql & vbCrLf & " LEFT JOIN Contatti C ON BP.IdContatto = C.IdContatto"
        sql = sql & vbCrLf & " INNER JOIN valute V on V.Id=BP.IdValuta"
        sql = sql & vbCrLf & " INNER JOIN Progetti PR on PR.Id=BP.IdProgettoRendiconto"
        sql = sql & vbCrLf & " INNER JOIN ElencoSedi ESI on ESI.IdSede=BP.IdSede"
        sql = sql & vbCrLf & " INNER JOIN ElencoSedi ESC on ESC.IdSede=BP.IdSedeCompetenza"
        sql = sql & vbCrLf & " INNER JOIN ElencoSedi ESA on ESA.IdSede=BP.idSedeAmm"
        sql = sql & vbCrLf & " INNER JOIN GruppiCoge GC ON BP.IdGruppo = GC.IdGruppo"
        sql = sql & vbCrLf & " INNER JOIN GruppiCogeRiclCee GCC ON Gcc.IdCodice=GC.IdGruppi AND GCC.IDMacroContiCoge= GC.IDMacro"
        ' Only rows with a positive contact id go in this part; the following parts take rows
        ' without one.
        sql = sql & vbCrLf & " WHERE BP.IdContatto > 0"

        sql = sql & F_Filtra()

        ' Gives one output row per combination of transaction, contact, transaction date and
        ' account, with the four amount columns summed over the matching payslip rows.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " NumeroTransazione"
        sql = sql & vbCrLf & " , BP.DataFattura"
        sql = sql & vbCrLf & " , PR.TitoloBreve"
        sql = sql & vbCrLf & " , ESI.Città "
        sql = sql & vbCrLf & " , ESC.Città "
        sql = sql & vbCrLf & " , ESA.Città "
        sql = sql & vbCrLf & " , C.Badge"
        sql = sql & vbCrLf & " , C.NomeSocietà"
        sql = sql & vbCrLf & " , GCC.IdCodice"
        sql = sql & vbCrLf & " , GCC.Conto"
        sql = sql & vbCrLf & " , BP.Ordine"
        sql = sql & vbCrLf & " , V.Descrizione"
        sql = sql & vbCrLf & " , BP.IdValuta"
        sql = sql & vbCrLf & " , TassoCambio"
        sql = sql & vbCrLf & " , BP.IdContatto"
        sql = sql & vbCrLf & " , BP.DataTransazione"
        ' UNION, not UNION ALL, so identical rows from the first four parts collapse into one. Every
        ' part must return the same 21 columns in the same order, and the grid code addresses them
        ' by index.
        sql = sql & vbCrLf & " UNION"
        sql = sql & vbCrLf & " SELECT"
        sql = sql & vbCrLf & " NumeroTransazione"
        sql = sql & vbCrLf & " , ESI.Città "
        sql = sql & vbCrLf & " , BP.DataFattura"
        sql = sql & vbCrLf & " , C.Badge"
        sql = sql & vbCrLf & " , C.NomeSocietà"
        sql = sql & vbCrLf & " , GCC.IdCodice"
        sql = sql & vbCrLf & " , GCC.Conto"
        sql = sql & vbCrLf & " , BP.Ordine As OrdineBP"
        sql = sql & vbCrLf & " , V.Descrizione As Val"
        sql = sql & vbCrLf & " , CASE WHEN BP.IdValuta > 1001 Then TassoCambio Else 1 END as Cambio"
        sql = sql & vbCrLf & " , Sum(ImportoDepositi) Debit"
        sql = sql & vbCrLf & " , Sum(ImportoPrelievi) Credit"
        sql = sql & vbCrLf & " , Sum(EuroDepositi) [Debit Euro]"
        sql = sql & vbCrLf & " , Sum(EuroPrelievi) [Credit Euro]"
        ' This part has no contact, so Saldo, IdContatto and DataTransazione are filled with 0
        ' here and in the next two parts.
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , PR.TitoloBreve AS Progetto"
        sql = sql & vbCrLf & " , ESC.Città "
        sql = sql & vbCrLf & " , ESA.Città "
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 1 as OrdineVista"
        sql = sql & vbCrLf & " From BustePaga2024 BP"
        sql = sql & vbCrLf & " LEFT JOIN Contatti C ON BP.IdContatto = C.IdContatto"
        sql = sql & vbCrLf & " INNER JOIN valute V on V.Id=BP.IdValuta"
        sql = sql & vbCrLf & " INNER JOIN Progetti PR on PR.Id=BP.IdProgettoRendiconto"
        sql = sql & vbCrLf & " INNER JOIN ElencoSedi ESI on ESI.IdSede=BP.IdSede"
        sql = sql & vbCrLf & " INNER JOIN ElencoSedi ESC on ESC.IdSede=BP.IdSedeCompetenza"
        sql = sql & vbCrLf & " INNER JOIN ElencoSedi ESA on ESA.IdSede=BP.idSedeAmm"
        sql = sql & vbCrLf & " INNER JOIN GruppiCoge GC ON BP.IdGruppo = GC.IdGruppo"
        sql = sql & vbCrLf & " INNER JOIN GruppiCogeRiclCee GCC ON Gcc.IdCodice=GC.IdGruppi AND GCC.IDMacroContiCoge= GC.IDMacro"
        ' Takes rows without a positive contact that have IdTipoR 99 and Ordine 9. A NULL
        ' IdContatto makes NOT BP.IdContatto > 0 unknown, so such rows fall into none of the first
        ' four parts.
        sql = sql & vbCrLf & " WHERE NOT BP.IdContatto > 0 AND IdTipoR = 99 AND BP.Ordine = 9"
        sql = sql & F_Filtra()
        ' Contact and date are left out of the grouping, so amounts are summed across every
        ' matching row of the transaction that shares site, project, account and currency.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " NumeroTransazione"
        sql = sql & vbCrLf & " , BP.DataFattura"
        sql = sql & vbCrLf & " , PR.TitoloBreve"
        sql = sql & vbCrLf & " , ESI.Città "
        sql = sql & vbCrLf & " , ESC.Città "
        sql = sql & vbCrLf & " , ESA.Città "
        sql = sql & vbCrLf & " , C.Badge"
        sql = sql & vbCrLf & " , C.NomeSocietà"
        sql = sql & vbCrLf & " , GCC.IdCodice"
        sql = sql & vbCrLf & " , GCC.Conto"
        sql = sql & vbCrLf & " , BP.Ordine"
        sql = sql & vbCrLf & " , V.Descrizione"
        sql = sql & vbCrLf & " , BP.IdValuta"
        sql = sql & vbCrLf & " , TassoCambio"
        sql = sql & vbCrLf & " UNION"
        sql = sql & vbCrLf & " SELECT"
        sql = sql & vbCrLf & " NumeroTransazione"
        sql = sql & vbCrLf & " , ESI.Città "
        sql = sql & vbCrLf & " , BP.DataFattura"
        sql = sql & vbCrLf & " , C.Badge"
        sql = sql & vbCrLf & " , C.NomeSocietà"
        sql = sql & vbCrLf & " , GCC.IdCodice"
        ' This part shows the row's own Description in the Conto column and groups by it, so rows
        ' with different descriptions stay separate.
        sql = sql & vbCrLf & " , BP.Description"
        sql = sql & vbCrLf & " , BP.Ordine As OrdineBP"
        sql = sql & vbCrLf & " , V.Descrizione As Val"
        sql = sql & vbCrLf & " , CASE WHEN BP.IdValuta > 1001 Then TassoCambio Else 1 END as Cambio"
        sql = sql & vbCrLf & " , Sum(ImportoDepositi) Debit"
        sql = sql & vbCrLf & " , Sum(ImportoPrelievi) Credit"
        sql = sql & vbCrLf & " , Sum(EuroDepositi) [Debit Euro]"
        sql = sql & vbCrLf & " , Sum(EuroPrelievi) [Credit Euro]"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , PR.TitoloBreve AS Progetto"
        sql = sql & vbCrLf & " , ESC.Città "
        sql = sql & vbCrLf & " , ESA.Città "
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 3 as OrdineVista"
        sql = sql & vbCrLf & " From BustePaga2024 BP"
        sql = sql & vbCrLf & " LEFT JOIN Contatti C ON BP.IdContatto = C.IdContatto"
        sql = sql & vbCrLf & " INNER JOIN valute V on V.Id=BP.IdValuta"
        sql = sql & vbCrLf & " INNER JOIN Progetti PR on PR.Id=BP.IdProgettoRendiconto"
        sql = sql & vbCrLf & " INNER JOIN ElencoSedi ESI on ESI.IdSede=BP.IdSede"
        sql = sql & vbCrLf & " INNER JOIN ElencoSedi ESC on ESC.IdSede=BP.IdSedeCompetenza"
        sql = sql & vbCrLf & " INNER JOIN ElencoSedi ESA on ESA.IdSede=BP.idSedeAmm"
        sql = sql & vbCrLf & " INNER JOIN GruppiCoge GC ON BP.IdGruppo = GC.IdGruppo"
        sql = sql & vbCrLf & " INNER JOIN GruppiCogeRiclCee GCC ON Gcc.IdCodice=GC.IdGruppi AND GCC.IDMacroContiCoge= GC.IDMacro"
        ' Takes rows with IdTipoR 1 and Ordine 10. It shares OrdineVista 3 with the next part, so
        ' within a transaction their rows are ordered only by the later sort keys.
        sql = sql & vbCrLf & " WHERE NOT BP.IdContatto > 0 AND IdTipoR = 1 AND BP.Ordine = 10"
        sql = sql & F_Filtra()
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " NumeroTransazione"
        sql = sql & vbCrLf & " , BP.DataFattura"
        sql = sql & vbCrLf & " , PR.TitoloBreve"
        sql = sql & vbCrLf & " , ESI.Città "
        sql = sql & vbCrLf & " , ESC.Città "
        sql = sql & vbCrLf & " , ESA.Città "
        sql = sql & vbCrLf & " , C.Badge"
        sql = sql & vbCrLf & " , C.NomeSocietà"
        sql = sql & vbCrLf & " , GCC.IdCodice"
        sql = sql & vbCrLf & " , BP.Description"
        sql = sql & vbCrLf & " , BP.Ordine"
        sql = sql & vbCrLf & " , V.Descrizione"
        sql = sql & vbCrLf & " , BP.IdValuta"
        sql = sql & vbCrLf & " , TassoCambio"
        sql = sql & vbCrLf & " UNION"

        sql = sql & vbCrLf & " SELECT"
        sql = sql & vbCrLf & " NumeroTransazione"
        sql = sql & vbCrLf & " , ESI.Città "
        sql = sql & vbCrLf & " , BP.DataFattura"
        sql = sql & vbCrLf & " , C.Badge"
        sql = sql & vbCrLf & " , C.NomeSocietà"
        sql = sql & vbCrLf & " , GCC.IdCodice"
        sql = sql & vbCrLf & " , GCC.Conto"
        sql = sql & vbCrLf & " , BP.Ordine As OrdineBP"
        sql = sql & vbCrLf & " , V.Descrizione As Val"
        sql = sql & vbCrLf & " , CASE WHEN BP.IdValuta > 1001 Then TassoCambio Else 1 END as Cambio"
        sql = sql & vbCrLf & " , Sum(ImportoDepositi) Debit"
        sql = sql & vbCrLf & " , Sum(ImportoPrelievi) Credit"
        sql = sql & vbCrLf & " , Sum(EuroDepositi) [Debit Euro]"
        sql = sql & vbCrLf & " , Sum(EuroPrelievi) [Credit Euro]"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , PR.TitoloBreve AS Progetto"
        sql = sql & vbCrLf & " , ESC.Città "
        sql = sql & vbCrLf & " , ESA.Città "
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " , 3 as OrdineVista"
        sql = sql & vbCrLf & " From BustePaga2024 BP"
        sql = sql & vbCrLf & " LEFT JOIN Contatti C ON BP.IdContatto = C.IdContatto"
        sql = sql & vbCrLf & " INNER JOIN valute V on V.Id=BP.IdValuta"
        sql = sql & vbCrLf & " INNER JOIN Progetti PR on PR.Id=BP.IdProgettoRendiconto"
        sql = sql & vbCrLf & " INNER JOIN ElencoSedi ESI on ESI.IdSede=BP.IdSede"
        sql = sql & vbCrLf & " INNER JOIN ElencoSedi ESC on ESC.IdSede=BP.IdSedeCompetenza"
        sql = sql & vbCrLf & " INNER JOIN ElencoSedi ESA on ESA.IdSede=BP.idSedeAmm"
        sql = sql & vbCrLf & " INNER JOIN GruppiCoge GC ON BP.IdGruppo = GC.IdGruppo"
        sql = sql & vbCrLf & " INNER JOIN GruppiCogeRiclCee GCC ON Gcc.IdCodice=GC.IdGruppi AND GCC.IDMacroContiCoge= GC.IDMacro"
        ' A row is excluded here only when it matches the 99/9 or the 1/10 pair, so a row with
        ' IdTipoR 99 but Ordine other than 9 is shown in this part.
        sql = sql & vbCrLf & " WHERE NOT BP.IdContatto > 0 AND NOT (IdTipoR = 99 AND BP.Ordine = 9) AND NOT (IdTipoR =1 AND BP.Ordine = 10)"
        sql = sql & F_Filtra()
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " NumeroTransazione"
        sql = sql & vbCrLf & " , BP.DataFattura"
        sql = sql & vbCrLf & " , PR.TitoloBreve"
        sql = sql & vbCrLf & " , ESI.Città "
        sql = sql & vbCrLf & " , ESC.Città "
        sql = sql & vbCrLf & " , ESA.Città "
        sql = sql & vbCrLf & " , C.Badge"
        sql = sql & vbCrLf & " , C.NomeSocietà"
        sql = sql & vbCrLf & " , GCC.IdCodice"
        sql = sql & vbCrLf & " , GCC.Conto"
        sql = sql & vbCrLf & " , BP.Ordine"
        sql = sql & vbCrLf & " , V.Descrizione"
        sql = sql & vbCrLf & " , BP.IdValuta"
        sql = sql & vbCrLf & " , TassoCambio"

        ' UNION ALL keeps every ledger row of the last part, even one identical to another, unlike
        ' the deduplicated parts before it.
        sql = sql & vbCrLf & " UNION ALL"
        sql = sql & vbCrLf & " SELECT"
        sql = sql & vbCrLf & "  NumeroTransazione"
        sql = sql & vbCrLf & "  , ESI.Città AS Sede"
        sql = sql & vbCrLf & "  , BP.DataFattura"
        sql = sql & vbCrLf & "  , C.Badge"
        sql = sql & vbCrLf & "  , C.NomeSocietà"
        sql = sql & vbCrLf & "  , GCC.IdCodice"
        sql = sql & vbCrLf & "  , GCC.Conto"
        ' Ledger rows are not grouped; each appears with OrdineBP 0 and its own amounts.
        sql = sql & vbCrLf & "  , 0 As OrdineBP"
        sql = sql & vbCrLf & "  , V.Descrizione As Val"
        sql = sql & vbCrLf & "  , CASE WHEN BP.IdValuta > 1001 Then TassoCambio Else 1 END as Cambio"
        sql = sql & vbCrLf & "  , ImportoDepositi  Debit"
        sql = sql & vbCrLf & "  , ImportoPrelievi Credit"
        sql = sql & vbCrLf & "  , EuroDepositi  [Debit Euro]"
        sql = sql & vbCrLf & "  , EuroPrelievi  [Credit Euro]"
        sql = sql & vbCrLf & "  , 0 AS Saldo"
        sql = sql & vbCrLf & "  , PR.TitoloBreve AS Progetto"
        sql = sql & vbCrLf & "  , ESC.Città AS Competenza"
        sql = sql & vbCrLf & "  , ESA.Città AS Field"
        sql = sql & vbCrLf & "  , BP.IdContatto"
        sql = sql & vbCrLf & "  , BP.DataTransazione"
        sql = sql & vbCrLf & "  , 5 as OrdineVista"
        sql = sql & vbCrLf & "  From PartitaDoppia BP"
        sql = sql & vbCrLf & "  LEFT JOIN Contatti C ON BP.IdContatto = C.IdContatto"
        sql = sql & vbCrLf & "  INNER JOIN valute V on V.Id=BP.IdValuta"
        sql = sql & vbCrLf & "  INNER JOIN Progetti PR on PR.Id=BP.IdProgettoRendiconto"
        sql = sql & vbCrLf & "  INNER JOIN ElencoSedi ESI on ESI.IdSede=BP.IdSede"
        sql = sql & vbCrLf & "  INNER JOIN ElencoSedi ESC on ESC.IdSede=BP.IdSedeCompetenza"
        sql = sql & vbCrLf & "  INNER JOIN ElencoSedi ESA on ESA.IdSede=BP.idSedeAmm"
        sql = sql & vbCrLf & "  INNER JOIN GruppiCoge GC ON BP.IdGruppo = GC.IdGruppo"
        sql = sql & vbCrLf & "  INNER JOIN GruppiCogeRiclCee GCC ON Gcc.IdCodice=GC.IdGruppi AND GCC.IDMacroContiCoge= GC.IDMacro"
        ' A ledger row is included when its Ref_Nr equals the text of some payslip transaction
        ' number, so NumeroTransazione 1234 matches Ref_Nr '1234'. The test does not compare
        ' sites.
        sql = sql & vbCrLf & "  WHERE  EXISTS (SELECT NumeroTransazione "
        sql = sql & vbCrLf & "  FROM BustePaga2024 PP"
        sql = sql & vbCrLf & "  WHERE Convert(varchar(20), NumeroTransazione )=BP.Ref_Nr"
        sql = sql & vbCrLf & "  )"

        ' Here the alias BP names PartitaDoppia, so each filtered column must exist in that table
        ' too. The contact and type EXISTS clauses match on its IdSede and NumeroTransazione.
        sql = sql & vbCrLf & F_Filtra()

        ' The sort applies to the whole union: transaction, invoice date and the three site names,
        ' then part order, then larger euro debits first, then account code and name.
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " NumeroTransazione"
        sql = sql & vbCrLf & " , BP.DataFattura"
        sql = sql & vbCrLf & " , ESI.Città "
        sql = sql & vbCrLf & " , ESC.Città "
        sql = sql & vbCrLf & " , ESA.Città "
        sql = sql & vbCrLf & " , OrdineVista"

        sql = sql & vbCrLf & " ,[Debit Euro] DESC"
        sql = sql & vbCrLf & " , GCC.IdCodice"
        sql = sql & vbCrLf & " , GCC.Conto"



        ' A failing statement from here to the handler change shows its error and ends the load.
        On Error GoTo errtab

        ' Apri_Cs runs before cs.CreateCommand, which uses the connection it prepares.
        Apri_Cs()
        ' A new table on each run, so the previous result is dropped rather than merged.
        Elenco = New DataTable
        Command = cs.CreateCommand()
        Command.CommandText = sql
        StringaExportDataGrid1 = Command.CommandText
        Elenco.Clear()

        ' Reads the whole result set into Elenco before the command is disposed.
        Elenco.Load(Command.ExecuteReader())
        Command.Dispose()

        DataGrid1.InitializeLifetimeService()
        ' The grid builds its columns from Elenco's column order, which the index-based formatting
        ' below relies on.
        Dim bs As New BindingSource(Elenco, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = bs

        ' Wraps each column's header cell so the column offers a filter drop-down over the bound
        ' data; the cell font is set per column as well.
        If (Not DataGrid1.DataSource Is Nothing) Then
            'Install the autocomplete filtering feature
            For Each c As DataGridViewColumn In DataGrid1.Columns
                'Replace the header cell.
                c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)
                'Optional - set the font style to indicate that the column is filtered.
                c.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2F, System.Drawing.GraphicsUnit.Pixel)
            Next
        End If

        DataGrid1.RowTemplate.Height = 19
        ' The connection is closed after binding; Elenco already holds every row, so the grid no
        ' longer needs it.
        Cs_close(cs, Command)

        ' The grid is left read-only; editing is enabled only while the data source and header
        ' cells are replaced.
        DataGrid1.ReadOnly = True

        ' From here on a failing statement is skipped, so a column index the result lacks does not
        ' stop the rest of the formatting.
        On Error Resume Next
        TotRighe = 0
        If Not IsNt(DataGrid1.Rows.Count) Then TotRighe = DataGrid1.Rows.Count

        ' Headers are set by position and match the first part's SELECT order; column 5 holds
        ' GCC.IdCodice and column 7, OrdineBP, gets no header because it is hidden below.
        DataGrid1.Columns.Item(0).HeaderText = "Nr.Reg"
        DataGrid1.Columns.Item(1).HeaderText = "Sede"
        DataGrid1.Columns.Item(2).HeaderText = "Data Busta"
        DataGrid1.Columns.Item(3).HeaderText = "Badge"
        DataGrid1.Columns.Item(4).HeaderText = "Staff"
        DataGrid1.Columns.Item(5).HeaderText = "Bank Ref"
        DataGrid1.Columns.Item(6).HeaderText = "Conto"
        DataGrid1.Columns.Item(8).HeaderText = "Val"
        DataGrid1.Columns.Item(9).HeaderText = "Cambio"
        DataGrid1.Columns.Item(10).HeaderText = "Dare"
        DataGrid1.Columns.Item(11).HeaderText = "Avere"
        DataGrid1.Columns.Item(12).HeaderText = "Dare Euro"
        DataGrid1.Columns.Item(13).HeaderText = "Avere Euro"
        DataGrid1.Columns.Item(14).HeaderText = "Saldo Creditore"
        DataGrid1.Columns.Item(15).HeaderText = "Progetto"
        DataGrid1.Columns.Item(16).HeaderText = "Sede Comp."
        DataGrid1.Columns.Item(17).HeaderText = "Field"

        With DataGrid1
            ' Column 9 is Cambio, shown with four decimals; columns 10 to 13 hold the local and
            ' euro amounts with two.
            For i = 9 To 9
                DataGrid1.Columns.Item(i).DefaultCellStyle.Format = "#,##0.0000"
                DataGrid1.Columns.Item(i).Width = 75
                DataGrid1.Columns.Item(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Next i

            For i = 10 To 13
                DataGrid1.Columns.Item(i).DefaultCellStyle.Format = "#,##0.00"
                DataGrid1.Columns.Item(i).Width = 80
                DataGrid1.Columns.Item(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Next i
        End With

        On Error Resume Next
        DataGrid1.Columns.Item(0).Width = 70
        DataGrid1.Columns.Item(1).Width = 80
        DataGrid1.Columns.Item(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGrid1.Columns.Item(2).Width = 80
        DataGrid1.Columns.Item(3).Width = 70
        DataGrid1.Columns.Item(4).Width = 150
        DataGrid1.Columns.Item(5).Width = 60
        DataGrid1.Columns.Item(6).Width = 380
        ' Hides 7 OrdineBP, 14 Saldo, 18 IdContatto, 19 DataTransazione and 20 OrdineVista. They
        ' remain in Elenco and in the bound data.
        DataGrid1.Columns.Item(7).Visible = False
        DataGrid1.Columns.Item(8).Width = 40
        DataGrid1.Columns.Item(14).Visible = False
        DataGrid1.Columns.Item(15).Width = 150
        DataGrid1.Columns.Item(16).Width = 120
        DataGrid1.Columns.Item(17).Width = 120
        DataGrid1.Columns.Item(18).Visible = False
        DataGrid1.Columns.Item(19).Visible = False
        DataGrid1.Columns.Item(20).Visible = False
        DataGrid1.Columns.Item(23).Visible = False

        ' Restores the view saved by DataGrid1_Click: scrolls back to the saved first row, clears
        ' any selection on that row and on row 0, then selects the saved row. If the new result
        ' has fewer rows, the failing steps are skipped.
        If Not IsNt(PosDgv1) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If

        Exit Sub
' When the failure comes before DataSource is set, the grid keeps its previous binding.
errtab:
        MsgBox(Err.Description)
        Exit Sub

    End Sub

    ''' <summary>
    ''' Copies the whole grid through the clipboard into the ExpForm sheet of the workbook that
    ''' GetExcel opens in the temp folder, then formats it and saves it through SalvaXls. The user's
    ''' previous clipboard content is replaced.
    ''' </summary>
    Private Sub EsportaInExcel()

        If DataGrid1 Is Nothing Then
            Exit Sub
        End If

        Dim sFile As String
        sFile = NomeFolderTemp & "\ExpForm.xlsx"
        GetExcel(sFile)
        MyXl.Application.Visible = True
        FocusSheet("ExpForm")

        'copio la griglia su excel

        DataGrid1.SelectAll()
        ' SelectAll must come first, because GetClipboardContent copies only the selected cells.
        Clipboard.SetDataObject(DataGrid1.GetClipboardContent())

        xlSheet.Range("A1").Activate()

        ' Pasting after activating A1 puts the grid's top-left copied cell there.
        xlSheet.Paste()

        'formatto celle e fogli

        xlSheet.Cells.Select()
        ' set rowheight in points, same as screen height...
        xlSheet.Cells.RowHeight = 14.4
        ' AutoFit runs after the fixed 14.4 point height is set, so the row heights end up fitted
        ' to their content.
        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()
        xlSheet.Columns("A:A").Select
        ' Deletes column A and shifts the rest left, dropping the first pasted column.
        MyXl.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToLeft)


        ' saves file
        sFile = Me.Name
        SalvaXls(sFile)

    End Sub


    ''' <summary>
    ''' Reruns the query with the current filter fields.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Ridimensiona()
    End Sub

    ''' <summary>
    ''' Exports what the grid already shows; it does not rerun the query.
    ''' </summary>
    Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click
        Riga = 0
        EsportaInExcel()
    End Sub

    ''' <summary>
    ''' Entering the project box clears both project and site, so leaving without a new selection
    ''' sets neither filter. The local variable shadows the control only to select its text, so
    ''' typing replaces it.
    ''' </summary>
    Private Sub DataCombo1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo1.Enter
        Dim DataCombo1 As System.Windows.Forms.ComboBox

        C_Sede = 0 ' resetto la sede
        C_Progetto = 0 ' resetto il Progetto

        DataCombo1 = Me.DataCombo1
        DataCombo1.Select(0, Len(DataCombo1.Text))
    End Sub


    ''' <summary>
    ''' Committing a project clears the site, refills the site list for that project and moves on to
    ''' the site box.
    ''' </summary>
    Private Sub DataCombo1_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo1.SelectionChangeCommitted

        If DataCombo1.SelectedValue Is Nothing Then Exit Sub


        C_Sede = 0 ' resetto la sede
        C_Progetto = DataCombo1.SelectedValue
        DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)

        CaricaSede()
        DataCombo2.Focus()

    End Sub

    ''' <summary>
    ''' Enter clears the site and refills the site list. Then, on any key, a positive project
    ''' refills it again, so Enter with a project set reloads the list twice.
    ''' </summary>
    Private Sub DataCombo1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress
        Select Case Asc(e.KeyChar)
            Case 13
                C_Sede = 0 ' resetto la sede
                CaricaSede()
                DataCombo2.Focus()
        End Select

        If Not IsNt(C_Progetto) And IsNumeric(C_Progetto) And C_Progetto > 0 Then
            CaricaSede()
        End If
    End Sub


    ''' <summary>
    ''' Delete clears only the project filter; the site lists keep their contents until they are
    ''' reloaded.
    ''' </summary>
    Private Sub DataCombo1_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataCombo1.KeyUp
        Dim KeyCode As Integer = eventArgs.KeyCode

        Select Case KeyCode
            Case Keys.Delete
            C_Progetto = 0
        End Select

    End Sub


    ''' <summary>
    ''' Enter refills the administrative site list, which also clears C_SedeAmm, then moves focus
    ''' there.
    ''' </summary>
    Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress
        Select Case Asc(e.KeyChar)
            Case 13
                CaricaSedeAmm()
                DataSedeAmm.Focus()

        End Select
    End Sub

    ''' <summary>
    ''' Committing a site resets Id_Progetto, refills the administrative site list (which resets
    ''' C_SedeAmm) and moves to that box.
    ''' </summary>
    Private Sub DataCombo2_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo2.SelectionChangeCommitted

        If DataCombo2.SelectedValue Is Nothing Then Exit Sub

        Id_Progetto = 0

        C_Sede = DataCombo2.SelectedValue()
        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)

        CaricaSedeAmm()
        DataSedeAmm.Focus()
    End Sub

    Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter
        Dim DataCombo2 As System.Windows.Forms.ComboBox
        DataCombo2 = Me.DataCombo2
        DataCombo2.Select(0, Len(DataCombo2.Text))
    End Sub


    ''' <summary>
    ''' Delete clears the site filter.
    ''' </summary>
    Private Sub DataCombo2_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataCombo2.KeyUp
        Dim KeyCode As Integer = eventArgs.KeyCode

        Select Case KeyCode
            Case Keys.Delete
                C_Sede = 0
        End Select

    End Sub


    ''' <summary>
    ''' A committed type feeds F_Filtra and the contact list narrowing in DcContatto_Enter; focus
    ''' then jumps to the project box.
    ''' </summary>
    Private Sub DataCombo3_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo3.SelectionChangeCommitted
        'Gestione Originatore
        If DataCombo3.SelectedValue Is Nothing Then Exit Sub
        C_tipo = 0
        C_tipo = DataCombo3.SelectedValue
        DataCombo3.Text = DataCombo3.GetItemText(DataCombo3.SelectedItem)
        DataCombo1.Focus()
    End Sub

    ''' <summary>
    ''' Entering the type box clears the type filter until a type is committed again.
    ''' </summary>
    Private Sub DataCombo3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo3.Enter
        Dim DataCombo3 As System.Windows.Forms.ComboBox
        C_tipo = 0 ' resetto tipo
        DataCombo3 = Me.DataCombo3
        DataCombo3.Select(0, Len(DataCombo3.Text))
    End Sub

    ''' <summary>
    ''' Enter moves on to the project box without changing the type.
    ''' </summary>
    Private Sub DataCombo3_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo3.KeyPress
        Select Case Asc(e.KeyChar)
            Case 13
                DataCombo1.Focus()
        End Select
    End Sub
    ''' <summary>
    ''' Delete clears the type filter.
    ''' </summary>
    Private Sub DataCombo3_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataCombo3.KeyUp
        Dim KeyCode As Integer = eventArgs.KeyCode

        Select Case KeyCode
            Case Keys.Delete
                C_tipo = 0 ' resetto tipo

        End Select

    End Sub

    ''' <summary>
    ''' Selects the whole text so typing replaces it.
    ''' </summary>
    Private Sub DataInizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataInizio.Enter
        Dim DataInizio As System.Windows.Forms.TextBox
        DataInizio = Me.DataInizio
        DataInizio.Select(0, Len(DataInizio.Text))
    End Sub
    ''' <summary>
    ''' Enter is consumed and the text goes through Formatta_data. The formatted value is written
    ''' back and focus moves to the end date only when bCancel comes back set; otherwise the text
    ''' and focus stay as they are.
    ''' </summary>
    Private Sub DataInizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataInizio.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim bCancel As Boolean

        Select Case KeyAscii
            Case System.Windows.Forms.Keys.Return
                eventArgs.Handled = True
                If Not IsNt(DataInizio.Text) Then
                    Val_Data = DataInizio.Text
                    Formatta_data(Val_Data, bCancel)
                    If bCancel Then
                        DataInizio.Text = Val_Data
                        DataFine.Focus()
                    End If
                End If

        End Select

    End Sub

    Private Sub DataFine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataFine.Enter
        Dim DataFine As System.Windows.Forms.TextBox
        DataFine = Me.DataFine
        DataFine.Select(0, Len(DataFine.Text))
    End Sub
    ''' <summary>
    ''' Enter is consumed. A text Formatta_data accepts (bCancel set) is replaced by its formatted
    ''' form and one it rejects is cleared. Focus moves to the type box in both cases, and also when
    ''' the box is empty.
    ''' </summary>
    Private Sub Datafine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataFine.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Val_Data As String
        Dim bCancel As Boolean
        Select Case KeyAscii
            Case System.Windows.Forms.Keys.Return
                eventArgs.Handled = True
                If Not IsNt(DataFine.Text) Then
                    Val_Data = DataFine.Text
                    Formatta_data(Val_Data, bCancel)
                    If Not bCancel Then
                        DataFine.Text = ""
                    Else
                        DataFine.Text = Val_Data
                        Val_Data = CStr(DateSerial(Year(CDate(DataFine.Text)), Month(CDate(DataFine.Text)), Day(CDate(DataFine.Text)) + 1))
                    End If
                End If

                DataCombo3.Focus()
        End Select

    End Sub

    ''' <summary>
    ''' Stores the committed administrative site for F_Filtra.
    ''' </summary>
    Private Sub DataSedeAmm_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataSedeAmm.SelectionChangeCommitted
        If DataSedeAmm.SelectedValue Is Nothing Then Exit Sub
        C_SedeAmm = DataSedeAmm.SelectedValue
        DataSedeAmm.Text = DataSedeAmm.GetItemText(DataSedeAmm.SelectedItem)
        If Not IsNt(C_SedeAmm) Then

        End If
    End Sub

    ''' <summary>
    ''' Entering the box sets C_SedeAmm to 0 when IsNt flags it, then shows the name looked up for
    ''' the stored id, so the text reflects the stored id rather than what was typed.
    ''' </summary>
    Private Sub DataSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataSedeAmm.Enter

        Dim ricsedeammval As Boolean
        ricsedeammval = IsNt(C_SedeAmm)
        If ricsedeammval = True Then
            C_SedeAmm = 0 ' resetto la minore
        End If

        DataSedeAmm.Text = CaricaValore("elencosedi", "città", "idSede", C_SedeAmm)
        DataSedeAmm.Select(0, Len(DataSedeAmm.Text))

    End Sub


    ''' <summary>
    ''' Enter refreshes the text from the stored id; a lookup error is skipped.
    ''' </summary>
    Private Sub DataSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataSedeAmm.KeyPress
        Select Case Asc(e.KeyChar)
            Case 13
                On Error Resume Next
                If Not IsNt(C_SedeAmm) Then
                    DataSedeAmm.Text = CaricaValore("elencosedi", "città", "idSede", C_SedeAmm)
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Delete clears the administrative site filter.
    ''' </summary>
    Private Sub DataSedeAmm_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataSedeAmm.KeyUp
        Dim KeyCode As Integer = eventArgs.KeyCode

        Select Case KeyCode
            Case Keys.Delete
                C_SedeAmm = 0

        End Select

    End Sub


    ''' <summary>
    ''' Translates the labels, runs the migration, fills the project, type and contact lists and
    ''' then both site lists, and finally sets the start date.
    ''' </summary>
    Private Sub VisualizzaBustePaga_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        TraduciFormVisualizzaBustePaga()


        ' The migration runs only when F_EseguitaSP reports it has not been done yet, and is
        ' recorded only when every step ran, so a failed one runs again at the next opening. It
        ' runs before the combos are filled so their lists reflect the migrated rows.
        On Error Resume Next
        If F_EseguitaSP("MigraBusteHQ") = False Then
            If MigraBusteHQ() Then F_EseguoSP("MigraBusteHQ")
        End If

        ' The project list shows TitoloBreve and returns the project ID.
        CaricaCB(DataCombo1, "SELECT TitoloBreve,ID  From progetti ORDER BY TitoloBreve", "Titolobreve", "id")


        'carica tipo anagrafica
        On Error Resume Next
        ' Lists only types held by at least one contact who appears in BustePaga2024; GROUP BY
        ' collapses the repeats the joins produce.
        sql = "SELECT "
        sql = sql & vbCrLf & " TipoAnagrafica.IdTipoAnagrafica"
        sql = sql & vbCrLf & " , TipoAnagrafica.TipoAnagrafe "
        sql = sql & vbCrLf & " From TipoAnagrafica "
        sql = sql & vbCrLf & " INNER JOIN contatti ON TipoAnagrafica.IdTipoAnagrafica = contatti.IdTipoAnagrafica"
        sql = sql & vbCrLf & " INNER JOIN BustePaga2024 ON BustePaga2024.IdContatto = contatti.IdContatto"
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " TipoAnagrafica.IdTipoAnagrafica"
        sql = sql & vbCrLf & " , TipoAnagrafica.TipoAnagrafe "
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " TipoAnagrafica.TipoAnagrafe"

        CaricaCB(DataCombo3, sql, "TipoAnagrafe", "idTipoAnagrafica")

        On Error Resume Next
        ' Lists contacts that have payslip rows, one entry each, shown as name and badge joined by
        ' a space.
        sql = "select "
        sql = sql & vbCrLf & "  contatti.IdContatto as idcontatto, contatti.NomeSocietà + ' ' + contatti.Badge as nomesocietà"
        sql = sql & vbCrLf & "  FROM "
        sql = sql & vbCrLf & "  BustePaga2024 INNER JOIN"
        sql = sql & vbCrLf & "  contatti ON BustePaga2024.IdContatto = contatti.IdContatto"
        sql = sql & vbCrLf & "  group by contatti.IdContatto, contatti.NomeSocietà + ' ' + contatti.Badge"
        sql = sql & vbCrLf & "  order by contatti.NomeSocietà + ' ' + contatti.Badge"

        CaricaCB(DCContatto, sql, "nomesocietà", "idcontatto")

        On Error Resume Next
        ' Loads the administrative site list, then the site list, with C_Progetto still at its
        ' starting value.
        CaricaSedeAmm()
        CaricaSede()


        ' The start date defaults to Id_DataEsercizio; the end date is left as designed.
        DataInizio.Text = Id_DataEsercizio

    End Sub

    ''' <summary>
    ''' Errors from Back_Form are skipped, so closing always completes.
    ''' </summary>
    Private Sub VisualizzaBustePaga_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        Back_Form()

    End Sub


    Private Sub CmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Lists the administrative sites that occur in BustePaga2024, narrowed to the chosen project.
    ''' It resets C_SedeAmm to 0, so each refill drops a previously chosen administrative site, and
    ''' then sets the box text from the lookup of that reset id.
    ''' </summary>
    Private Sub CaricaSedeAmm()

        sql = "SELECT  "
        sql = sql & vbCrLf & " eee.Idsede, "
        sql = sql & vbCrLf & " città "
        sql = sql & vbCrLf & " FROM BustePaga2024 AS P"
        sql = sql & vbCrLf & " inner JOIN ElencoSedi AS EEE ON P.IdSedeAmm = EEE.IdSede "
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " where idprogetto = " & C_Progetto
        End If
        sql = sql & vbCrLf & " group by  "
        sql = sql & vbCrLf & " eee.Idsede, "
        sql = sql & vbCrLf & " città "
        sql = sql & vbCrLf & " ORDER BY città"
        C_SedeAmm = 0


        CaricaCB(DataSedeAmm, sql, "Città", "idsede")


        On Error Resume Next
        DataSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

    End Sub

    ''' <summary>
    ''' Builds the same kind of list for the payslip site (IdSede), but it keeps C_Sede; callers
    ''' that want it cleared set it to 0 first. The box text is then restored from the lookup of the
    ''' stored site.
    ''' </summary>
    Private Sub CaricaSede()

        sql = "SELECT  "
        sql = sql & vbCrLf & " eee.Idsede, "
        sql = sql & vbCrLf & " città "
        sql = sql & vbCrLf & " FROM BustePaga2024 AS P"
        sql = sql & vbCrLf & " inner JOIN ElencoSedi AS EEE ON P.IdSede = EEE.IdSede "
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " where idprogetto = " & C_Progetto
        End If
        sql = sql & vbCrLf & " group by  "
        sql = sql & vbCrLf & " eee.Idsede, "
        sql = sql & vbCrLf & " città "
        sql = sql & vbCrLf & " ORDER BY città"

        CaricaCB(DataCombo2, sql, "Città", "idsede")


        On Error Resume Next
        DataCombo2.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)


    End Sub

    ''' <summary>
    ''' Stores the committed contact for F_Filtra; errors are skipped.
    ''' </summary>
    Private Sub DcContatto_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCContatto.SelectionChangeCommitted
        'Gestione Originatore
        If DCContatto.SelectedValue Is Nothing Then Exit Sub
        On Error Resume Next

        C_Contatto = DCContatto.SelectedValue
        DCContatto.Text = DCContatto.GetItemText(DCContatto.SelectedItem)

    End Sub

    ''' <summary>
    ''' With a type chosen, the list is narrowed to contacts of that type that have payslip rows;
    ''' otherwise it keeps its current entries. The stored contact's label is then shown and
    ''' selected, even when that contact is not in the narrowed list.
    ''' </summary>
    Private Sub DcContatto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCContatto.Enter

        If Not IsNt(C_tipo) Then
            sql = "select "
            sql = sql & vbCrLf & "  contatti.IdContatto as idcontatto, contatti.NomeSocietà + ' ' + contatti.Badge as nomesocietà"
            sql = sql & vbCrLf & "  FROM "
            sql = sql & vbCrLf & "  BustePaga2024 INNER JOIN"
            sql = sql & vbCrLf & "  contatti ON BustePaga2024.IdContatto = contatti.IdContatto"
            sql = sql & vbCrLf & "  where "
            sql = sql & vbCrLf & " contatti.idtipoanagrafica = " & C_tipo
            sql = sql & vbCrLf & "  group by contatti.IdContatto, contatti.NomeSocietà + ' ' + contatti.Badge"
            sql = sql & vbCrLf & " order by contatti.NomeSocietà + ' ' + contatti.Badge"

            CaricaCB(DCContatto, sql, "nomesocietà", "IdContatto")
        End If


        If Not IsNt(C_Contatto) Then
            On Error Resume Next

            DCContatto.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_Contatto)
        End If

        DCContatto.Select(0, Len(DCContatto.Text))
    End Sub

    ''' <summary>
    ''' Enter moves on to the project box.
    ''' </summary>
    Private Sub DcContatto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCContatto.KeyPress
        Select Case Asc(e.KeyChar)
            Case 13
                DataCombo1.Focus()
        End Select

    End Sub


    ''' <summary>
    ''' eventArgs.Shift is a Boolean that converts to 0 when Shift is not held, so each key below
    ''' acts only without Shift.
    ''' </summary>
    Private Sub DCContatto_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DCContatto.KeyUp
        Dim KeyCode As Integer = eventArgs.KeyCode
        Dim Shift As Integer = eventArgs.Shift

        ' Delete clears the contact filter and shows the lookup result for id 0.
        If KeyCode = Keys.Delete And Shift = 0 Then
            C_Contatto = 0
            On Error Resume Next
            DCContatto.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_Contatto)
        End If


        ' F8 narrows the list to contacts whose name or badge contains the typed text after
        ' Controlla_Likestringa. For example, typing 12 matches a badge A123 and any name
        ' containing 12. The text is then set back to the stored contact's label.
        If KeyCode = Keys.F8 And Shift = 0 Then
            sql = "select "
            sql = sql & vbCrLf & "  contatti.IdContatto as idcontatto, contatti.NomeSocietà + ' ' + contatti.Badge as nomesocietà"
            sql = sql & vbCrLf & "  FROM "
            sql = sql & vbCrLf & "  BustePaga2024 INNER JOIN"
            sql = sql & vbCrLf & "  contatti ON BustePaga2024.IdContatto = contatti.IdContatto"
            sql = sql & vbCrLf & " WHERE"
            sql = sql & vbCrLf & " contatti.NomeSocietà like '%" & Controlla_Likestringa(DCContatto.Text) & "%' "
            sql = sql & vbCrLf & " OR contatti.Badge like '%" & Controlla_Likestringa(DCContatto.Text) & "%' "
            sql = sql & vbCrLf & "  group by contatti.IdContatto, contatti.NomeSocietà + ' ' + contatti.Badge"
            sql = sql & vbCrLf & "  order by contatti.NomeSocietà + ' ' + contatti.Badge"
            CaricaCB(DCContatto, sql, "nomesocietà", "idcontatto")
            DCContatto.Text = CaricaValore("Contatti", "NomeSocietà + ' ' + Badge", "idContatto", C_Contatto)
            Dim swdcc As System.Windows.Forms.ComboBox
            swdcc = Me.DCContatto
            swdcc.Select(0, Len(swdcc.Text))

            Exit Sub
        End If


        ' F9 restores the full list of contacts with payslip rows, ignoring the chosen type.
        If KeyCode = Keys.F9 And Shift = 0 Then
            sql = "select "
            sql = sql & vbCrLf & "  contatti.IdContatto as idcontatto, contatti.NomeSocietà + ' ' + contatti.Badge as nomesocietà"
            sql = sql & vbCrLf & "  FROM "
            sql = sql & vbCrLf & "  BustePaga2024 INNER JOIN"
            sql = sql & vbCrLf & "  contatti ON BustePaga2024.IdContatto = contatti.IdContatto"
            sql = sql & vbCrLf & "  group by contatti.IdContatto, contatti.NomeSocietà + ' ' + contatti.Badge"
            sql = sql & vbCrLf & "  order by contatti.NomeSocietà + ' ' + contatti.Badge"

            CaricaCB(DCContatto, sql, "nomesocietà", "idcontatto")
            DCContatto.Text = CaricaValore("Contatti", "NomeSocietà + ' ' + Badge", "idContatto", C_Contatto)
            Dim swdcc As System.Windows.Forms.ComboBox
            swdcc = Me.DCContatto
            swdcc.Select(0, Len(swdcc.Text))
            Exit Sub
        End If


    End Sub



    ''' <summary>
    ''' Saves the first visible row and the current row so Ridimensiona can restore them after the
    ''' next reload; errors, such as having no current row, are skipped.
    ''' </summary>
    Private Sub DataGrid1_Click(sender As Object, e As EventArgs) Handles DataGrid1.Click
        On Error Resume Next
        If IsNt(DataGrid1.Rows.Count) Then
            Exit Sub
        End If
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex

        PosDgv1 = DataGrid1.CurrentRow.Index
    End Sub

    Private Sub DataGrid1_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataGrid1.KeyUp

        On Error Resume Next
        If DataGrid1 Is Nothing Then
            Exit Sub
        End If

        Dim KeyCode As Integer = eventArgs.KeyCode

        If KeyCode = Keys.F12 Then
            ' Affects the rows shown and rows created after this call.
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next

        Else

        End If

    End Sub

    ''' <summary>
    ''' Keeps the grid sized to the form: 28 narrower than the form, reaching 40 above the form's
    ''' bottom edge. A 1000 by 700 form with the grid at top 120 gives a 972 by 540 grid.
    ''' </summary>
    Private Sub VisualizzaBustePaga_Resize(sender As Object, e As EventArgs) Handles Me.Resize

        DataGrid1.Width = Me.Width - 28
        DataGrid1.Height = Me.Height - DataGrid1.Top - 40

    End Sub

    ''' <summary>
    ''' Sets six filter labels for the client language code Id_LinguaClient; any code other than EN,
    ''' ES, PO or FR, empty included, gets the Case Else texts. An error on any label is skipped.
    ''' </summary>
    Private Sub TraduciFormVisualizzaBustePaga()
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Label13.Text = "Field"
                Label2.Text = "Creditor type"
                Label4.Text = "Branch"
                Label5.Text = "Deb/Creditor"
                Label6.Text = "Payslip Date"
                Label9.Text = "Project"

            Case "ES"
                Label13.Text = "Rama Adm"
                Label2.Text = "Tipo de acreedor"
                Label4.Text = "Rama"
                Label5.Text = "Deb/Acreedor"
                Label6.Text = "Fecha B.Pago"
                Label9.Text = "Proyecto"

            Case "PO"
                Label13.Text = "Filial debitado"
                Label2.Text = "Tipo de credor"
                Label4.Text = "Filial"
                Label5.Text = "Cre/Devedores"
                Label6.Text = "Data Folha de p."
                Label9.Text = "Projeto"

            Case "FR"
                Label13.Text = "Branche Adm"
                Label2.Text = "Type de créancier"
                Label4.Text = "Branche"
                Label5.Text = "Déb/Créancier"
                Label6.Text = "Date Bulletin"
                Label9.Text = "Projet"

            Case Else
                Label13.Text = "Sede Amm"
                Label2.Text = "Tipo creditore"
                Label4.Text = "Sede"
                Label5.Text = "Staff"
                Label6.Text = "Data busta"
                Label9.Text = "Progetto"


        End Select

    End Sub


End Class
