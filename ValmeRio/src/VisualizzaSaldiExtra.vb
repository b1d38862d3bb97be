' Lets the user compare the account balances of projects linked to a main project (Id_Progetto,
' through progettitermine.IdProgettoPrincipale), copy their ledger lines from partitadoppia into
' partitadoppiaExtra for that main project, and import chosen linked accounts as budget lines.
' Ridimensiona fills DataGrid1 for the one project picked in DcProgetto (Id_ProgettoImport).
' RidimensionaFigli fills DataGrid2 with the linked balances still to copy, and DataGrid3 with the
' linked accounts whose ContoReport the main project lacks. Command1 walks DataGrid2 to delete and
' re-insert the copies, while ticking Seleziona in DataGrid3 (or pressing Ctrl+Z) runs
' AggiungiBlines, which adds titles, accounts and budget-table rows to the main project and then
' clears the flags. State is passed through shared globals (Id_Progetto, Id_ProgettoImport,
' Id_ContoImport, Ripeti, sql, cn) and through the date range on Gestione_BudgetReportAndSALExtra;
' when IsNt holds for its start date, the loaders close this form.
#Region "Imports"
Imports ADODB
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop
#End Region

Friend Class VisualizzaSaldiExtra
#Region "Dichiarazione Variabili"

    ''' <summary>
    ''' Shared loop counter for the column-formatting loops in RidimensionaFigli and Ridimensiona;
    ''' because it is a field, each loop overwrites the value the previous loop left.
    ''' </summary>
    Private i As Integer
    Private Pagato_euro As Double
    Private Ricevuto_euro As Double
    Private Saldo_euro As Double
    ''' <summary>
    ''' Holds the idconto of the main project's account whose ContoReport matches the DataGrid2 row
    ''' being copied in Command1_Click. It is reset to 0 at the start of each row and becomes the
    ''' idConto of that row's copied lines.
    ''' </summary>
    Private C_Conto As Double
    Private Command01 As New SqlCommand
    ''' <summary>
    ''' Row index and first visible row of DataGrid1, saved by DataGrid1_DoubleClick before the form
    ''' is hidden. After Ridimensiona rebinds the grid, it scrolls back to PosStart1 and reselects
    ''' PosDgv1.
    ''' </summary>
    Private PosDgv1 As Integer
    Private PosStart1 As Integer
    ''' <summary>
    ''' Text of the last query bound to DataGrid1, copied from the command in Ridimensiona; the
    ''' matching fields for grids 2 and 3 are filled the same way in RidimensionaFigli.
    ''' </summary>
    Private StringaExportDataGrid1 As String
    Private Command02 As New SqlCommand
    ''' <summary>
    ''' Scroll and selection pair for DataGrid2, read by RidimensionaFigli after it rebinds that
    ''' grid.
    ''' </summary>
    Private PosDgv2 As Integer
    Private PosStart2 As Integer
    Private StringaExportDataGrid2 As String
    Private Command03 As New SqlCommand
    ''' <summary>
    ''' Scroll and selection pair for DataGrid3, saved by the cell-click and key-up handlers before
    ''' they trigger a reload, so RidimensionaFigli can put the user back on the same row.
    ''' </summary>
    Private PosDgv3 As Integer
    Private PosStart3 As Integer
    Private StringaExportDataGrid3 As String
    ''' <summary>
    ''' Short title of the main project (Id_Progetto), read once in the Load handler and shown in
    ''' the AggiungiBlines confirmation question.
    ''' </summary>
    Private Titolo As String
    Private C_Progetto As Double
    Private Pagato_locale As Double
    Private Ricevuto_locale As Double
    Private Saldo_locale As Double
    Private C_Valuta As Double
    Private WithEvents ShowAllLabel As ToolStripStatusLabel = New ToolStripStatusLabel("Show &All")
#End Region

#Region "chiudi Form"
    ''' <summary>
    ''' The Load handler only queries DataGrid1 when Id_ProgettoImport passes IsNt's test, so
    ''' clearing it here keeps the next opening from reusing the project picked this time;
    ''' TreatForms.Back_Form then takes over the navigation.
    ''' </summary>
    Private Sub VisualizzaSaldiExtra_FormClosed(ByVal eventSender As Object, ByVal eventArgs As FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next

        Id_ProgettoImport = 0
        TreatForms.Back_Form()
    End Sub
#End Region
    ''' <summary>
    ''' DataGrid1_DoubleClick sets Ripeti before hiding this form behind the movements form. The
    ''' first activation afterwards clears the flag and reloads DataGrid1, so balances changed there
    ''' show up; later activations skip the query.
    ''' </summary>
    Private Sub VisualizzaSaldiExtra_Activated(sender As System.Object, e As System.EventArgs) Handles MyBase.Activated

        If Ripeti = True Then
            Ripeti = False
            Ridimensiona()
        End If
    End Sub
#Region "Carica Form"
    ''' <summary>
    ''' Fills the project combo, clears the selection flags on the main and linked projects'
    ''' accounts, and translates the captions. It then loads DataGrid1 when a project to import is
    ''' already set, and loads DataGrid2 and DataGrid3 when Check1 is ticked.
    ''' </summary>
    Private Sub VisualizzaSaldiExtra_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
        CaricaDcProgettiL()


        On Error Resume Next
        Titolo = CaricaValore("Progetti", "TitoloBreve", "id", Id_Progetto)
        ' First clears Seleziona on the main project's own accounts, then (next statement) on
        ' every account of a project linked through progettitermine.IdProgettoPrincipale. This way
        ' DataGrid3 opens with no ticks and AggiungiBlines cannot act on flags left from an
        ' earlier session.
        VariabiliComuni.sql = "UPDATE conti Set Seleziona =0"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & _
            " WHERE IdProgetto = " & Id_Progetto & ""
        cn.Execute(sql)

        VariabiliComuni.sql = "UPDATE conti Set Seleziona =0 "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & _
            " WHERE EXISTS (SELECT ID  "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & _
            "              FROM progettitermine "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & _
            "              WHERE  IdProgettoPrincipale = " & Id_Progetto
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & _
            "              And Id  = Conti.idProgetto) "
        cn.Execute(sql)
        ' Command1 stays disabled until the linked-project grids are loaded, because its copy loop
        ' reads DataGrid2's rows.
        Command1.Enabled = False
        On Error Resume Next
        ComboLingua.Visible = False
        ' The combo is hidden and only mirrors the client language; the captions themselves are
        ' chosen from Id_LinguaClient in TraduciFormVisualizzaSaldiExtra.
        ComboLingua.Text = Id_LinguaClient
        TraduciFormVisualizzaSaldiExtra()
        If Not IsNt(Id_ProgettoImport) Then
            Ridimensiona()
        End If
        If Check1.CheckState = CheckState.Checked Then
            RidimensionaFigli()
            Command1.Enabled = True
        Else
            Command1.Enabled = False
        End If
        ' Reset so that the error-editing button (Command24) does nothing until a DataGrid1 row is
        ' double-clicked again.
        Id_ContoImport = 0
    End Sub
#End Region

#Region "Check"
    ''' <summary>
    ''' Ticking reloads DataGrid2 and DataGrid3 and enables the copy button; unticking only disables
    ''' the button, and both grids keep showing their last data.
    ''' </summary>
    Private Sub Check1_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Check1.Click
        If Check1.CheckState = CheckState.Checked Then
            RidimensionaFigli()
            Command1.Enabled = True
        Else
            Command1.Enabled = False

        End If
    End Sub
#End Region
#Region "Command1"
    ''' <summary>
    ''' Copies the ledger lines behind each DataGrid2 row into partitadoppiaExtra for the main
    ''' project. It first turns nulls into zeros. Then, per row, it finds the main project's account
    ''' with the same ContoReport, deletes earlier copies of the affected transactions in the date
    ''' range, inserts the row's own lines under that account, and inserts the other lines of the
    ''' same transactions with their own accounts.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command1.Click
        If IsNt(Id_Progetto) Then
            Exit Sub
        End If
        If Not Check1.CheckState = CheckState.Checked Then Exit Sub
        If Not Check1.CheckState = CheckState.Checked Then Exit Sub
        ' The date range comes from the open Gestione_BudgetReportAndSALExtra form. When IsNt
        ' holds for its start date, the form closes instead of copying, the same guard the two
        ' loaders use.
        If IsNt(Gestione_BudgetReportAndSALExtra.dataInizio.Text) Then
            Me.Close()
            Exit Sub
        End If
        ' Nothing in the database changes unless the user answers Yes.
        If MsgBox(S_Sicuro, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then Exit Sub
        On Error Resume Next
        ' Nulls in idpagamento and seleziona are turned into 0 across partitadoppia before
        ' anything is copied, because both columns are carried into partitadoppiaExtra by the
        ' inserts below.
        cn.Execute("update partitadoppia Set idpagamento =0 where idpagamento Is null")
        cn.Execute("update partitadoppia Set seleziona =0 where seleziona Is null")

        ' Self-check on partitadoppiaExtra: each row finds itself in P whenever numerotransazione
        ' and idsede are both non-null. So only rows with a NULL in either key fail the equality
        ' and are deleted.
        sql = " delete from partitadoppiaextra"
        sql = sql & vbCrLf & _
        " where  "
        sql = sql & vbCrLf & _
        " Not exists ( "
        sql = sql & vbCrLf & _
           "           Select numerotransazione from partitadoppiaextra P                 "
        sql = sql & vbCrLf & _
           "           where partitadoppiaextra.numerotransazione= P.numerotransazione        "
        sql = sql & vbCrLf & _
           "           And partitadoppiaextra.idsede= P.idsede        "
        sql = sql & vbCrLf & _
           " )"
        ' From here on, an error shows its description and Resume Next continues with the
        ' following statement, so a failure on one grid row does not stop the rows after it.
        On Error GoTo L0
        EseguiSqlComm(sql)
        C_rig = 0

        ' Walks DataGrid2 in its displayed order; with zero rows the body never runs and only the
        ' refresh at the end happens.
        Do Until C_rig = DataGrid2.Rows.Count

            ' Reset per row so that a row with no matching main-project account cannot reuse the
            ' id found for the previous row.
            C_Conto = 0
            ' Looks up the main project's account with the same ContoReport. Quotes in the code
            ' are doubled for the SQL literal, so a report code O'1 becomes 'O''1'; an empty cell
            ' yields an empty string through the & concatenation.
            sql = "Select * from conti where idprogetto = " & Id_Progetto
            sql = sql & vbCrLf & _
            " And contoreport = '" & Replace(DataGrid2.Rows(C_rig).Cells("ContoReport").Value & "", "'", "''") & "'"
            ' rrcd1 is a shared recordset, opened and closed for every row; if several accounts
            ' match, only the first record's idconto is used.
            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not rrcd1.EOF Then
                C_Conto = rrcd1("idconto").Value
            End If
            rrcd1.Close()

           If Not IsNt(C_Conto) Then

                ' Removes earlier copies before re-inserting: every partitadoppiaExtra line whose
                ' numerotransazione and idsede match a copy line that sits on C_Conto, carries the
                ' grid row's idprogetto in IdProgettoAdmin and has a DataReport in the range.
                ' Whole transactions go, counter-lines included, so the not-exists tests in the
                ' inserts below let them be copied again.
                sql = " delete from partitadoppiaextra"
                    sql = sql & vbCrLf & _
                    " where  "
                    sql = sql & vbCrLf & _
            " exists (select idconto from partitadoppiaextra PE"
            sql = sql & vbCrLf & _
               "       where idconto = " & C_Conto
            sql = sql & vbCrLf & _
               "           and partitadoppiaextra.numerotransazione= Pe.numerotransazione        "
            sql = sql & vbCrLf & _
               "           and partitadoppiaextra.idsede= Pe.idsede        "
            sql = sql & vbCrLf & _
               "           and pe.IdProgettoAdmin =" & DataGrid2.Rows(C_rig).Cells("idprogetto").Value & ""
            sql = sql & vbCrLf & _
               "           and pe.DataReport between " & StringaData(Gestione_BudgetReportAndSALExtra.dataInizio.Text) & ""
            sql = sql & vbCrLf & _
               "           and  " & StringaData(Gestione_BudgetReportAndSALExtra.dataFine.Text) & vbCrLf & _
               ")"
            On Error GoTo L0
            cn.Execute(sql)

            ' First insert: the grid account's own lines. The select list is matched by position
            ' against the 44 target columns, so a column added to one list must be added at the
            ' same place in the other.
            sql = "INSERT INTO partitadoppiaExtra"
            sql = sql & vbCrLf & _
               " (NumeroTransazioneTemp"
            sql = sql & vbCrLf & _
               " ,NumeroTransazione"
            sql = sql & vbCrLf & _
               " ,DataTransazione"
            sql = sql & vbCrLf & _
               " ,idConto"
            sql = sql & vbCrLf & _
               " ,IDContatto"
            sql = sql & vbCrLf & _
               " ,IdValuta"
            sql = sql & vbCrLf & _
               " ,ImportoDepositi"
            sql = sql & vbCrLf & _
               " ,ImportoPrelievi"
            sql = sql & vbCrLf & _
               " ,Description"
            sql = sql & vbCrLf & _
               " ,Ref_Nr"
            sql = sql & vbCrLf & _
               " ,EuroDepositi"
            sql = sql & vbCrLf & _
               " ,EuroPrelievi"
            sql = sql & vbCrLf & _
               " ,IsoValuta"
            sql = sql & vbCrLf & _
               " ,DareRendiconto"
            sql = sql & vbCrLf & _
               " ,AvereRendiconto"
            sql = sql & vbCrLf & _
               " ,Dividi"
            sql = sql & vbCrLf & _
               " ,Loco"
            sql = sql & vbCrLf & _
               " ,IdProgetto"
            sql = sql & vbCrLf & _
               " ,DataReport"
            sql = sql & vbCrLf & _
               " ,Spunta"
            sql = sql & vbCrLf & _
               " ,Correzione"
            sql = sql & vbCrLf & _
               " ,Definito"
            sql = sql & vbCrLf & _
               " ,IdSede"
            sql = sql & vbCrLf & _
               " ,IdProgettoAdmin"
            sql = sql & vbCrLf & _
               " ,ComodoAutoNumberSede"
            sql = sql & vbCrLf & _
               " ,idSedeLocale"
            sql = sql & vbCrLf & _
               " ,idprogettorendiconto"
            sql = sql & vbCrLf & _
               " ,idgruppo"
            sql = sql & vbCrLf & _
               " ,SezIva"
            sql = sql & vbCrLf & _
               " ,TipoIva"
            sql = sql & vbCrLf & _
               " ,NumeroFattura"
            sql = sql & vbCrLf & _
               " ,NumeroFatturaAcquisto"
            sql = sql & vbCrLf & _
               " ,DataFattura"
            sql = sql & vbCrLf & _
               " ,TraIva"
            sql = sql & vbCrLf & _
               " ,Aliquota"
            sql = sql & vbCrLf & _
               " ,QuotaDeduzione"
            sql = sql & vbCrLf & _
               " ,TassoCambio"
            sql = sql & vbCrLf & _
               " ,IdSedeCompetenza"
            sql = sql & vbCrLf & _
               " ,IdSedeAmm"
            sql = sql & vbCrLf & _
               " ,idpagamento"
            sql = sql & vbCrLf & _
               " ,IdImpegnoDettaglio"
            sql = sql & vbCrLf & _
               " ,IdOrigine"
            sql = sql & vbCrLf & _
               " ,Seleziona"
            sql = sql & vbCrLf & _
               " ,Badge)"
            sql = sql & vbCrLf & _
               " select"
            sql = sql & vbCrLf & _
                 " NumeroTransazioneTemp"
            sql = sql & vbCrLf & _
                " ,NumeroTransazione"
            sql = sql & vbCrLf & _
                " ,DataTransazione"
            ' The copy is booked on the main project's matching account instead of the linked
            ' project's idConto.
            sql = sql & vbCrLf & _
                " ," & C_Conto
            sql = sql & vbCrLf & _
                " ,IDContatto"
            sql = sql & vbCrLf & _
                " ,IdValuta"
            sql = sql & vbCrLf & _
                " ,ImportoDepositi"
            sql = sql & vbCrLf & _
                " ,ImportoPrelievi"
            sql = sql & vbCrLf & _
                " ,Description"
            sql = sql & vbCrLf & _
                " ,Ref_Nr"
            sql = sql & vbCrLf & _
                " ,EuroDepositi"
            sql = sql & vbCrLf & _
                " ,EuroPrelievi"
            sql = sql & vbCrLf & _
                " ,IsoValuta"
            sql = sql & vbCrLf & _
                " ,DareRendiconto"
            sql = sql & vbCrLf & _
                " ,AvereRendiconto"
            sql = sql & vbCrLf & _
                " ,Dividi"
            sql = sql & vbCrLf & _
                " ,Loco"
            ' The copy's IdProgetto becomes the main project.
            sql = sql & vbCrLf & _
                " ," & Id_Progetto
            sql = sql & vbCrLf & _
                " ,dataReport"
            sql = sql & vbCrLf & _
                " ,Spunta"
            ' These two zeros fill Correzione and Definito.
            sql = sql & vbCrLf & _
                " ,0"
            sql = sql & vbCrLf & _
                " ,0"
            sql = sql & vbCrLf & _
                " ,IdSede"
            ' By position, the source's idprogettorendiconto lands in IdProgettoAdmin, the column
            ' the delete above compares with the grid row's idprogetto.
            sql = sql & vbCrLf & _
                " ,idprogettorendiconto"
            sql = sql & vbCrLf & _
                " ,ComodoAutoNumberSede"
            sql = sql & vbCrLf & _
                " ,idSedeLocale"
            ' Id_Progetto fills idprogettorendiconto, the column every "already copied" test in
            ' this form filters on.
            sql = sql & vbCrLf & _
                " ," & Id_Progetto
            sql = sql & vbCrLf & _
                " ,idgruppo"
            sql = sql & vbCrLf & _
                " ,SezIva"
            sql = sql & vbCrLf & _
                " ,TipoIva"
            sql = sql & vbCrLf & _
                " ,NumeroFattura"
            sql = sql & vbCrLf & _
                " ,NumeroFatturaAcquisto"
            sql = sql & vbCrLf & _
                " ,DataFattura"
            sql = sql & vbCrLf & _
                " ,TraIva"
            sql = sql & vbCrLf & _
                " ,Aliquota"
            sql = sql & vbCrLf & _
                " ,QuotaDeduzione"
            sql = sql & vbCrLf & _
                " ,TassoCambio"
            ' IdSedeCompetenza is taken from F_SedeProgetto for the main project rather than from
            ' the source line.
            sql = sql & vbCrLf & _
                " ," & F_SedeProgetto(Id_Progetto)
            sql = sql & vbCrLf & _
                " ,IdSedeAmm"
            sql = sql & vbCrLf & _
                " ,idpagamento"
            sql = sql & vbCrLf & _
                " ,IdImpegnoDettaglio"
            ' The source IdTransazione is stored as IdOrigine. This link is what the not-exists
            ' tests here and the loaders' queries use to tell whether a line has already been
            ' copied.
            sql = sql & vbCrLf & _
                " ,IdTransazione"
            sql = sql & vbCrLf & _
                " ,Seleziona"
            sql = sql & vbCrLf & _
                " ,Badge"
            sql = sql & vbCrLf & _
                " from partitadoppia P"
            sql = sql & vbCrLf & _
                " where  "
            ' Source lines are those on the grid row's own idconto with a DataReport inside the
            ' inclusive BETWEEN range, skipping any whose IdTransazione already has a copy for
            ' Id_Progetto.
            sql = sql & vbCrLf & _
                "  p.idconto = " & DataGrid2.Rows(C_rig).Cells("idconto").Value & ""
            sql = sql & vbCrLf & _
                " and DataReport between " & StringaData(Gestione_BudgetReportAndSALExtra.dataInizio.Text) & ""
            sql = sql & vbCrLf & _
                " and  " & StringaData(Gestione_BudgetReportAndSALExtra.dataFine.Text) & vbCrLf & _
            " and not exists ( "
            sql = sql & vbCrLf & _
               "           select idorigine from partitadoppiaextra Pe    "
            sql = sql & vbCrLf & _
               "           where Pe.idorigine= P.IdTransazione        "
            sql = sql & vbCrLf & _
               "           and pe.idprogettorendiconto= " & Id_Progetto & ""
            sql = sql & vbCrLf & _
               " )"
            On Error GoTo L0
            EseguiSqlComm(sql)

            ' Second insert: the other lines of the same transactions. It uses the same 44-column
            ' layout, but idConto and IdProgetto are kept from the source line, so counter-entries
            ' stay on their own accounts.
            sql = "INSERT INTO partitadoppiaExtra"
            sql = sql & vbCrLf & _
               " (NumeroTransazioneTemp"
            sql = sql & vbCrLf & _
               " ,NumeroTransazione"
            sql = sql & vbCrLf & _
               " ,DataTransazione"
            sql = sql & vbCrLf & _
               " ,idConto"
            sql = sql & vbCrLf & _
               " ,IDContatto"
            sql = sql & vbCrLf & _
               " ,IdValuta"
            sql = sql & vbCrLf & _
               " ,ImportoDepositi"
            sql = sql & vbCrLf & _
               " ,ImportoPrelievi"
            sql = sql & vbCrLf & _
               " ,Description"
            sql = sql & vbCrLf & _
               " ,Ref_Nr"
            sql = sql & vbCrLf & _
               " ,EuroDepositi"
            sql = sql & vbCrLf & _
               " ,EuroPrelievi"
            sql = sql & vbCrLf & _
               " ,IsoValuta"
            sql = sql & vbCrLf & _
               " ,DareRendiconto"
            sql = sql & vbCrLf & _
               " ,AvereRendiconto"
            sql = sql & vbCrLf & _
               " ,Dividi"
            sql = sql & vbCrLf & _
               " ,Loco"
            sql = sql & vbCrLf & _
               " ,IdProgetto"
            sql = sql & vbCrLf & _
               " ,DataReport"
            sql = sql & vbCrLf & _
               " ,Spunta"
            sql = sql & vbCrLf & _
               " ,Correzione"
            sql = sql & vbCrLf & _
               " ,Definito"
            sql = sql & vbCrLf & _
               " ,IdSede"
            sql = sql & vbCrLf & _
               " ,IdProgettoAdmin"
            sql = sql & vbCrLf & _
               " ,ComodoAutoNumberSede"
            sql = sql & vbCrLf & _
               " ,idSedeLocale"
            sql = sql & vbCrLf & _
               " ,idprogettorendiconto"
            sql = sql & vbCrLf & _
               " ,idgruppo"
            sql = sql & vbCrLf & _
               " ,SezIva"
            sql = sql & vbCrLf & _
               " ,TipoIva"
            sql = sql & vbCrLf & _
               " ,NumeroFattura"
            sql = sql & vbCrLf & _
               " ,NumeroFatturaAcquisto"
            sql = sql & vbCrLf & _
               " ,DataFattura"
            sql = sql & vbCrLf & _
               " ,TraIva"
            sql = sql & vbCrLf & _
               " ,Aliquota"
            sql = sql & vbCrLf & _
               " ,QuotaDeduzione"
            sql = sql & vbCrLf & _
               " ,TassoCambio"
            sql = sql & vbCrLf & _
               " ,IdSedeCompetenza"
            sql = sql & vbCrLf & _
               " ,IdSedeAmm"
            sql = sql & vbCrLf & _
               " ,idpagamento"
            sql = sql & vbCrLf & _
               " ,IdImpegnoDettaglio"
            sql = sql & vbCrLf & _
               " ,IdOrigine"
            sql = sql & vbCrLf & _
               " ,Seleziona"
            sql = sql & vbCrLf & _
               " ,Badge)"
            sql = sql & vbCrLf & _
               " select"
            sql = sql & vbCrLf & _
                 " NumeroTransazioneTemp"
            sql = sql & vbCrLf & _
                " ,NumeroTransazione"
            sql = sql & vbCrLf & _
                " ,DataTransazione"
            sql = sql & vbCrLf & _
                " ,idConto"
            sql = sql & vbCrLf & _
                " ,IDContatto"
            sql = sql & vbCrLf & _
                " ,IdValuta"
            sql = sql & vbCrLf & _
                " ,ImportoDepositi"
            sql = sql & vbCrLf & _
                " ,ImportoPrelievi"
            sql = sql & vbCrLf & _
                " ,Description"
            sql = sql & vbCrLf & _
                " ,Ref_Nr"
            sql = sql & vbCrLf & _
                " ,EuroDepositi"
            sql = sql & vbCrLf & _
                " ,EuroPrelievi"
            sql = sql & vbCrLf & _
                " ,IsoValuta"
            sql = sql & vbCrLf & _
                " ,DareRendiconto"
            sql = sql & vbCrLf & _
                " ,AvereRendiconto"
            sql = sql & vbCrLf & _
                " ,Dividi"
            sql = sql & vbCrLf & _
                " ,Loco"
            ' Unlike the first insert, IdProgetto here is the source line's own project.
            sql = sql & vbCrLf & _
                " ,IdProgetto"
            sql = sql & vbCrLf & _
                " ,dataReport"
            sql = sql & vbCrLf & _
                " ,Spunta"
            sql = sql & vbCrLf & _
                " ,0"
            sql = sql & vbCrLf & _
                " ,0"
            sql = sql & vbCrLf & _
                " ,IdSede"
            sql = sql & vbCrLf & _
                " ,idprogettorendiconto"
            sql = sql & vbCrLf & _
                " ,ComodoAutoNumberSede"
            sql = sql & vbCrLf & _
                " ,idSedeLocale"
            sql = sql & vbCrLf & _
                " ," & Id_Progetto
            sql = sql & vbCrLf & _
                " ,idgruppo"
            sql = sql & vbCrLf & _
                " ,SezIva"
            sql = sql & vbCrLf & _
                " ,TipoIva"
            sql = sql & vbCrLf & _
                " ,NumeroFattura"
            sql = sql & vbCrLf & _
                " ,NumeroFatturaAcquisto"
            sql = sql & vbCrLf & _
                " ,DataFattura"
            sql = sql & vbCrLf & _
                " ,TraIva"
            sql = sql & vbCrLf & _
                " ,Aliquota"
            sql = sql & vbCrLf & _
                " ,QuotaDeduzione"
            sql = sql & vbCrLf & _
                " ,TassoCambio"
            sql = sql & vbCrLf & _
                " ," & F_SedeProgetto(Id_Progetto)
            sql = sql & vbCrLf & _
                " ,IdSedeAmm"
            sql = sql & vbCrLf & _
                " ,idpagamento"
            sql = sql & vbCrLf & _
                " ,IdImpegnoDettaglio"
            sql = sql & vbCrLf & _
                " ,IdTransazione"
            sql = sql & vbCrLf & _
                " ,Seleziona"
            sql = sql & vbCrLf & _
                " ,Badge"
            sql = sql & vbCrLf & _
                " from partitadoppia P"
            sql = sql & vbCrLf & _
                "  where  "
            ' Picks every line whose transaction (numerotransazione plus idsede) has at least one
            ' line on the grid row's idconto.
            sql = sql & vbCrLf & _
                "  exists ( "
            sql = sql & vbCrLf & _
               "           select numerotransazione from partitadoppia Pd    "
            sql = sql & vbCrLf & _
               "           where Pd.numerotransazione= P.numerotransazione        "
            sql = sql & vbCrLf & _
               "           and Pd.idsede= P.idsede        "
            sql = sql & vbCrLf & _
               "           and   pd.idconto = " & DataGrid2.Rows(C_rig).Cells("idconto").Value & ""
            sql = sql & vbCrLf & _
              " )"
            ' The grid account's own lines were copied by the first insert and now have a copy
            ' with a matching IdOrigine, so this test skips them. If the two inserts ran in the
            ' other order, those lines would be copied with their original idConto, and the first
            ' insert would then find them already copied.
            sql = sql & vbCrLf & _
             " and not exists ( "
            sql = sql & vbCrLf & _
               "           select idorigine from partitadoppiaextra Pe    "
            sql = sql & vbCrLf & _
               "           where Pe.idorigine= P.idtransazione        "
            sql = sql & vbCrLf & _
               "           and Pe.idsede= P.idsede        "
            sql = sql & vbCrLf & _
               "           and pe.idprogettorendiconto= " & Id_Progetto & ""
            sql = sql & vbCrLf & _
            " )"
            sql = sql & vbCrLf & _
                " and DataReport between " & StringaData(Gestione_BudgetReportAndSALExtra.dataInizio.Text) & ""
            sql = sql & vbCrLf & _
                " and  " & StringaData(Gestione_BudgetReportAndSALExtra.dataFine.Text)
            On Error GoTo L0
            EseguiSqlComm(sql)
            End If

                C_rig += 1
        Loop
        ' After the loop, the import project is cleared and only DataGrid2 and DataGrid3 are
        ' reloaded; DataGrid1 keeps its earlier contents until Ridimensiona runs again.
        Id_ProgettoImport = 0
        RidimensionaFigli()
        Exit Sub
' Shared error exit for the copy: shows the message and resumes at the statement after the one
' that failed.
L0:
        MsgBox(Err().Description)
        Resume Next
    End Sub
#End Region
    ''' <summary>
    ''' Opens the error-editing form only after DataGrid1_DoubleClick has set Id_ContoImport; the
    ''' Load handler resets it to 0.
    ''' </summary>
    Private Sub Command24_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command24.Click
        If Not IsNt(Id_ContoImport) Then
        TreatForms.LoadForm("movimenti_contoExtraErrori", True)
        End If

        On Error Resume Next

    End Sub

#Region "CaricaComboProgetto"
    ''' <summary>
    ''' Stores the picked project id in the shared Id_ProgettoImport, which Ridimensiona uses as the
    ''' project whose accounts fill DataGrid1.
    ''' </summary>
    Private Sub DcProgetto_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DcProgetto.SelectionChangeCommitted
        If DcProgetto.SelectedValue Is Nothing Then
            Exit Sub
        End If
        Id_ProgettoImport = DcProgetto.SelectedValue
        DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)
        Ridimensiona()
    End Sub
    ''' <summary>
    ''' Selects the whole text so that typing replaces it.
    ''' </summary>
    Private Sub DcProgetto_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DcProgetto.Enter
        DcProgetto.Select(0, Len(DcProgetto.Text))
    End Sub
    ''' <summary>
    ''' Enter (13) or Tab (9) reloads DataGrid1 for the project already in Id_ProgettoImport; typing
    ''' alone does not change that id.
    ''' </summary>
    Private Sub DcProgetto_KeyPress(ByVal eventSender As Object, ByVal e As KeyPressEventArgs) Handles DcProgetto.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            On Error Resume Next
            Ridimensiona()
        End If
    End Sub
#End Region

#Region "Espandi Salvatore e DataGrid1"
    ''' <summary>
    ''' Clears Id_Fornitore and closes the form; the FormClosed handler then clears
    ''' Id_ProgettoImport as well.
    ''' </summary>
    Private Sub Command18_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command18.Click
        Id_Fornitore = 0
        Me.Close()
    End Sub
#End Region
#Region "Esporta DataGrid1"
    Private Sub Command8_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command8.Click
        EsportaInExcel()
    End Sub
#End Region

    ''' <summary>
    ''' Opens the movements form for the double-clicked account. It records the scroll position and
    ''' row, passes the idconto through Id_ContoImport and Id_Conto, hides this form, and sets
    ''' Ripeti so the Activated handler reloads DataGrid1 on return. Nothing opens when IsNt holds
    ''' for the idconto cell.
    ''' </summary>
    Private Sub DataGrid1_DoubleClick(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DataGrid1.DoubleClick
        On Error Resume Next
        If IsNt(DataGrid1.Rows.Count) Then
            Exit Sub
        End If
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        C_rig = DataGrid1.CurrentRow.Index
        If IsNt(DataGrid1.Rows(C_rig).Cells("idconto").Value) Then
        Else
            Id_ContoImport = DataGrid1.Rows(C_rig).Cells("idconto").Value
            Id_Conto = DataGrid1.Rows(C_rig).Cells("idconto").Value
            Cursor = Cursors.AppStarting
            TreatForms.LoadForm("movimenti_contoImport", True)
            Me.Hide()
            Ripeti = True
            Cursor = Cursors.Default
        End If
    End Sub
    ''' <summary>
    ''' Fills DcProgetto with every project except the main one, ordered by short title, then shows
    ''' the title of the project already chosen for import.
    ''' </summary>
    Private Sub CaricaDcProgettiL()
        ' Forces a value so the concatenated WHERE clause stays well-formed when the main project
        ' id is not set.
        If IsNt(Id_Progetto) Then Id_Progetto = 0
        sql = "Select id,titolobreve from progetti where not " & _
       "id = " & Id_Progetto & " " & _
            " order by titolobreve"

        CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
        On Error Resume Next
        DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", Id_ProgettoImport)

    End Sub

    ''' <summary>
    ''' Reloads the two linked-project grids for the date range on Gestione_BudgetReportAndSALExtra:
    ''' DataGrid2 with per-account balances still to copy, DataGrid3 with linked accounts whose
    ''' ContoReport the main project has no account for. Each grid is bound to a fresh DataTable,
    ''' restyled, and put back on its saved row.
    ''' </summary>
    Private Sub RidimensionaFigli()
        On Error Resume Next
        If IsNt(Id_Progetto) Then Exit Sub
        If IsNt(Gestione_BudgetReportAndSALExtra.dataInizio.Text) Then
            Me.Close()
            Exit Sub
        End If
        Cursor = Cursors.AppStarting


        ' DataGrid2 query: one row per linked-project account, summing currency (Importo) and euro
        ' amounts as deposits minus withdrawals, grouped by account and project and sorted by
        ' project title, then report code.
        sql = " SELECT     "
        sql = sql & vbCrLf & _
            " partitadoppia.IDConto, "
        sql = sql & vbCrLf & _
            " conti.NomeConto, "
        sql = sql & vbCrLf & _
            " conti.ContoReport,"
        sql = sql & vbCrLf & _
            " SUM(partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi) AS [Saldo in Valuta], "

        sql = sql & vbCrLf & _
            " SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi) AS [Saldo in Euro],"

        sql = sql & vbCrLf & _
            " conti.IdProgetto,"
        sql = sql & vbCrLf & _
            " Progetti.TitoloBreve as Progetto, "
        sql = sql & vbCrLf & _
            " conti.CONTOREPORT"
        sql = sql & vbCrLf & _
            " FROM    partitadoppia  "
        sql = sql & vbCrLf & _
            " INNER JOIN conti ON partitadoppia.IDConto = conti.IdConto "
        ' progettitermine ties each linked project to its main project; only accounts of projects
        ' whose IdProgettoPrincipale is Id_Progetto are included.
        sql = sql & vbCrLf & _
            " INNER JOIN progettitermine ON  conti.IdProgetto =  progettitermine.ID"
        sql = sql & vbCrLf & _
           " INNER JOIN progetti ON  progetti.Id =  progettitermine.ID"
        ' Only accounts with IdMastro 4 are summed, the same restriction Ridimensiona uses.
        sql = sql & vbCrLf & _
            " Where (conti.IdMastro = 4) "
        sql = sql & vbCrLf & _
          " and "
        ' This grid filters on datatransazione, while the copy in Command1_Click selects source
        ' lines by DataReport, so the same range can cover different lines in the two places.
        sql = sql & vbCrLf & _
            " datatransazione between " & vbCrLf & StringaData(Gestione_BudgetReportAndSALExtra.dataInizio.Text) & vbCrLf & _
                   " and " & vbCrLf & StringaData(Gestione_BudgetReportAndSALExtra.dataFine.Text) & ""
        sql = sql & vbCrLf & " and (progettitermine.IdProgettoPrincipale = " & Id_Progetto & ")"
        ' Drops whole transactions that touch any account returned by Id_contoApertura,
        ' Id_contoChiusuraE, Id_contoChiusuraP, F_ContoAvanzoEsercizioE or
        ' F_ContoAvanzoEsercizioP. For example, if transaction 50 at sede 2 has one line on such
        ' an account, every line of transaction 50 at sede 2 is left out, not just that one.
        sql = sql & vbCrLf & _
        " and not exists (select numerotransazione from partitadoppia b"
        sql = sql & vbCrLf & _
        " where b.numerotransazione = partitadoppia.numerotransazione "
        sql = sql & vbCrLf & _
        " and b.idsede = partitadoppia.idsede "
        sql = sql & vbCrLf & _
        " and ("
        sql = sql & vbCrLf & _
        " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & _
        " or b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & _
        " or b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & _
        " or b.idconto = " & F_ContoAvanzoEsercizioE()
        sql = sql & vbCrLf & _
        " or b.idconto = " & F_ContoAvanzoEsercizioP()
        sql = sql & vbCrLf & _
         "))"
        ' A line counts if it has no copy for Id_Progetto yet, or if a copy exists whose net
        ' amount (deposits minus withdrawals) is larger than the original's. For example, an
        ' original of 100 − 0 = 100 with a copy of 150 − 0 stays in the sum, while a copy of
        ' exactly 100 takes it out.
        sql = sql & vbCrLf & _
        " and (not exists (select idorigine from partitadoppiaExtra E"
        sql = sql & vbCrLf & _
           " where idorigine = partitadoppia.idtransazione"
        sql = sql & vbCrLf & _
           " and idprogettorendiconto =" & Id_Progetto & ""
        sql = sql & vbCrLf & _
           ")"
        sql = sql & vbCrLf & _
           " OR exists (select idorigine from partitadoppiaExtra PE"
        sql = sql & vbCrLf & _
           " where idorigine = partitadoppia.idtransazione"
        sql = sql & vbCrLf & _
           " and idprogettorendiconto =" & Id_Progetto & ""
        sql = sql & vbCrLf & _
           " and  (partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi) < (PE.ImportoDepositi - PE.ImportoPrelievi) "
        sql = sql & vbCrLf & _
           ")"
        sql = sql & vbCrLf & _
           ")"

        sql = sql & vbCrLf & _
            " GROUP BY partitadoppia.IDConto,"

        sql = sql & vbCrLf & _
            " conti.NomeConto,"

        sql = sql & vbCrLf & _
            " conti.ContoReport, "

        sql = sql & vbCrLf & _
            " Progetti.TitoloBreve, "

        sql = sql & vbCrLf & _
            " conti.CONTOREPORT, conti.IdProgetto"
        sql = sql & vbCrLf & _
            " ORDER BY Progetti.TitoloBreve, conti.CONTOREPORT"

        ' cs is used right after Apri_Cs, so that call must come first; the reader is fully
        ' consumed by DataTable.Load before Cs_close is called with cs and the command.
        Call Apri_Cs()
        Dim ContoDataTable2 As DataTable
        ContoDataTable2 = New DataTable
        Command02 = cs.CreateCommand
        Command02.CommandText = sql
        StringaExportDataGrid2 = Command02.CommandText
        ContoDataTable2.Clear()
        ContoDataTable2.Load(Command02.ExecuteReader)
        Command02.Dispose()
        DataGrid2.InitializeLifetimeService()
        ' Binding a fresh DataTable through a new BindingSource replaces the previous rows
        ' entirely on each reload.
        Dim Mybindingsource2 As BindingSource = New BindingSource(ContoDataTable2, Nothing)
        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = Mybindingsource2

        ' Each header cell is replaced by a DataGridViewAutoFilterColumnHeaderCell built from the
        ' existing one, and a pixel-sized font is set per column.
        If Not DataGrid2.DataSource Is Nothing Then
            For Each acolumn2 As DataGridViewColumn In DataGrid2.Columns
                acolumn2.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(acolumn2.HeaderCell)
                acolumn2.DefaultCellStyle.Font _
                    = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid2.RowTemplate.Height = 19
        Call Cs_close(cs, Command02)
        DataGrid2.ReadOnly = True
        On Error Resume Next
        For i = 0 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).ReadOnly = True
            DataGrid2.Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
        Next
        ' Column indexes follow the SELECT order: 0 IDConto, 1 NomeConto, 2 ContoReport, 3 and 4
        ' the two balances, 5 IdProgetto, 6 Progetto, 7 the second CONTOREPORT. Reordering the
        ' query shifts all of these. Command1_Click reads ContoReport, idprogetto and idconto by
        ' name, so the hidden columns must stay in the result.
        DataGrid2.Columns(0).Visible = False ' IdConto
        DataGrid2.Columns(1).Width = 300
        DataGrid2.Columns(3).HeaderText = "Saldo in Valuta"
        DataGrid2.Columns(4).HeaderText = "saldo in €"
        DataGrid2.Columns(5).Visible = False
        DataGrid2.Columns(6).Width = 250
        DataGrid2.Columns(7).Visible = False

        For i = 3 To 4
            DataGrid2.Columns(i).Width = 120

            DataGrid2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid2.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next
        
        TraduciFormDataGrid_VisualizzaSaldiExtra()
        On Error Resume Next
        ' Clears the default first-row selection, then, when a position has been saved, scrolls to
        ' it and reselects that row; On Error Resume Next covers an empty grid or an index that is
        ' now out of range.
        DataGrid2.Rows(0).Selected = False
        If Not IsNt(PosDgv2) Then
            DataGrid2.FirstDisplayedScrollingRowIndex = PosStart2
            DataGrid2.Rows(DataGrid2.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid2.Rows(0).Selected = False
            DataGrid2.Rows(PosDgv2).Selected = True
        End If
        ' DataGrid3 query: accounts of linked projects whose ContoReport has no account in the
        ' main project, with the Seleziona flag and three sums (currency, euro, and report debit
        ' minus credit).
        sql = " SELECT  "
        sql = sql & vbCrLf & _
            " progetti.TitoloBreve"
        sql = sql & vbCrLf & _
            " , C.Seleziona"
        sql = sql & vbCrLf & _
            " , C.ContoReport"
        sql = sql & vbCrLf & _
            " , C.NomeConto"

        sql = sql & vbCrLf & _
            " ,SUM(partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi) AS [Saldo in Valuta] "

        sql = sql & vbCrLf & _
            " ,SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi) AS [Saldo in Euro]"

        sql = sql & vbCrLf & _
            " ,SUM(partitadoppia.DareRendiconto - partitadoppia.AvereRendiconto) AS [Saldo Report]"

        sql = sql & vbCrLf & _
            " , progetti.ID"
        sql = sql & vbCrLf & _
            " , progettitermine.IdProgettoPrincipale"
        sql = sql & vbCrLf & _
            " , C.idConto"
        sql = sql & vbCrLf & _
            " , C.idTitolo"

        sql = sql & vbCrLf & _
            " FROM  conti AS C "
        sql = sql & vbCrLf & _
            " INNER JOIN progettitermine ON C.IdProgetto = progettitermine.ID "
        sql = sql & vbCrLf & _
            " INNER JOIN progetti ON progettitermine.ID = progetti.ID"
         ' The LEFT JOIN keeps accounts with no ledger lines; their three sums come back NULL and
         ' show as empty cells.
         sql = sql & vbCrLf & _
            " LEFT JOIN Partitadoppia ON Partitadoppia.idConto = C.idConto"

        ' The correlated test compares each candidate's ContoReport with the accounts of its main
        ' project. A linked account with report code 7.1 drops out of this grid once the main
        ' project has an account with code 7.1, which is what AggiungiBlines creates.
        sql = sql & vbCrLf & _
            " WHERE (NOT EXISTS (SELECT ContoReport"
        sql = sql & vbCrLf & _
            "                FROM conti"
        sql = sql & vbCrLf & _
            "                WHERE"
        sql = sql & vbCrLf & _
            "                (ContoReport = C.ContoReport) "
        sql = sql & vbCrLf & _
            "               AND (IdProgetto = progettitermine.IdProgettoPrincipale))) "
        sql = sql & vbCrLf & " AND (progettitermine.IdProgettoPrincipale = " & Id_Progetto & ")"
        sql = sql & vbCrLf & _
            " GROUP BY "

        sql = sql & vbCrLf & _
            " progetti.TitoloBreve"

        sql = sql & vbCrLf & _
            " , C.Seleziona"

        sql = sql & vbCrLf & _
            " , C.ContoReport"

        sql = sql & vbCrLf & _
            " , C.NomeConto"

        sql = sql & vbCrLf & _
            " , progetti.ID"

        sql = sql & vbCrLf & _
            " , progettitermine.IdProgettoPrincipale"
        sql = sql & vbCrLf & _
            " , C.idConto"
        sql = sql & vbCrLf & _
            " , C.idTitolo"
        sql = sql & vbCrLf & _
            " ORDER BY "
        sql = sql & vbCrLf & _
            " progetti.TitoloBreve"
        sql = sql & vbCrLf & _
            " , C.ContoReport"

        ' From here, errors jump to L0, which holds only Resume Next, so they are passed over
        ' silently.
        On Error GoTo L0
        Call Apri_Cs()
        Dim ContoDataTable As DataTable
        ContoDataTable = New DataTable
        Command03 = cs.CreateCommand
        Command03.CommandText = sql
        StringaExportDataGrid3 = Command03.CommandText
        ContoDataTable.Clear()
        ContoDataTable.Load(Command03.ExecuteReader)
        Command03.Dispose()
        DataGrid3.InitializeLifetimeService()
        Dim Mybindingsource As BindingSource = New BindingSource(ContoDataTable, Nothing)
        DataGrid3.ReadOnly = False
        DataGrid3.DataSource = Mybindingsource

        If Not DataGrid3.DataSource Is Nothing Then
            For Each acolumn As DataGridViewColumn In DataGrid3.Columns
                acolumn.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(acolumn.HeaderCell)
                acolumn.DefaultCellStyle.Font _
                    = New Font("Microsoft Sans Serif", 10.3F, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid3.RowTemplate.Height = 19
        Call Cs_close(cs, Command03)
        ' The grid as a whole stays editable because column 1, Seleziona, is the one column the
        ' user may change; the loop makes every other column read-only.
        DataGrid3.ReadOnly = False
        On Error Resume Next
        For i = 0 To DataGrid3.Columns.Count - 1
            If i = 1 Then
                DataGrid3.Columns(i).ReadOnly = False
                DataGrid3.Columns(i).DefaultCellStyle.BackColor = Color.White
                DataGrid3.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            Else
                DataGrid3.Columns(i).ReadOnly = True
                DataGrid3.Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            End If
        Next
        ' Visible layout: 0 project title, 1 Seleziona, 2 ContoReport, 3 NomeConto, 4 to 6 the
        ' sums. Columns 7 onward (ID, IdProgettoPrincipale, idConto, idTitolo) are hidden but
        ' still present, and the cell-click handler reads idConto by name.
        DataGrid3.Columns(0).Width = 250
        DataGrid3.Columns(1).Width = 50
        DataGrid3.Columns(2).Width = 80
        DataGrid3.Columns(3).Width = 250
        For i = 4 To 6
            DataGrid3.Columns(i).Width = 120
            DataGrid3.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid3.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next
        For i = 7 To DataGrid3.Columns.Count - 1
            DataGrid3.Columns(i).Visible = False
        Next
        On Error Resume Next
        DataGrid3.Rows(0).Selected = False
        ' Restores the row that the DataGrid3 handlers saved before triggering this reload.
        If Not IsNt(PosDgv3) Then
            DataGrid3.FirstDisplayedScrollingRowIndex = PosStart3
            DataGrid3.Rows(DataGrid3.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid3.Rows(0).Selected = False
            DataGrid3.Rows(PosDgv3).Selected = True
        End If

        Cursor = Cursors.Default
        Exit Sub
L0:
        Resume Next

    End Sub
    ''' <summary>
    ''' Reloads DataGrid1 with per-account balances of the single project in Id_ProgettoImport,
    ''' limited to IdMastro 4, against what has already been copied for the main project. Unlike
    ''' RidimensionaFigli, it applies no date filter.
    ''' </summary>
    Private Sub Ridimensiona()
        On Error Resume Next
        If IsNt(Id_ProgettoImport) Then Exit Sub
        If IsNt(Gestione_BudgetReportAndSALExtra.dataInizio.Text) Then
            Me.Close()
            Exit Sub
        End If
        Cursor = Cursors.AppStarting

        ' Columns 3 and 4 sum the lines still to copy. OrigineValuta and OrigineEuro total the
        ' account's lines, and RendValuta and RendEuro total the copies made for Id_Progetto, so
        ' source and copy can be compared per account.
        sql = " SELECT "
        sql = sql & vbCrLf & _
            " P.IDConto, "
        sql = sql & vbCrLf & _
            " conti.NomeConto, "
        sql = sql & vbCrLf & _
            " conti.ContoReport,"
        sql = sql & vbCrLf & _
            " SUM(P.ImportoDepositi - P.ImportoPrelievi) AS [Saldo Valuta], "

        sql = sql & vbCrLf & _
            " SUM(P.EuroDepositi - P.EuroPrelievi) AS [Saldo in Euro]"
        ' OrigineValuta: net currency amount over all lines of the account, leaving out
        ' transactions that touch the five excluded accounts; it has no date limit and no copy
        ' test.
        sql = sql & vbCrLf & _
        ",  (SELECT     Sum(PD.Importodepositi - PD.importoprelievi) AS Valuta"
        sql = sql & vbCrLf & _
          "      FROM          partitadoppia PD "
        sql = sql & vbCrLf & _
           "      WHERE      PD.IDCONTO = P.idConto  "
        sql = sql & vbCrLf & _
            " and not exists (select numerotransazione from partitadoppia b"
        sql = sql & vbCrLf & _
        " where b.numerotransazione = PD.numerotransazione "
        sql = sql & vbCrLf & _
        " and b.idsede = PD.idsede "
        sql = sql & vbCrLf & _
        " and ("
        sql = sql & vbCrLf & _
        " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & _
        " or b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & _
        " or b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & _
        " or b.idconto = " & F_ContoAvanzoEsercizioE()
        sql = sql & vbCrLf & _
        " or b.idconto = " & F_ContoAvanzoEsercizioP()
        sql = sql & vbCrLf & _
         "))"
        sql = sql & vbCrLf & _
          "  ) AS OrigineValuta,"

        ' RendValuta: net currency amount of the copies in partitadoppiaExtra whose IdOrigine
        ' points at a line of this account and whose idprogettorendiconto is the main project; the
        ' copies' own amounts are summed, not the originals'.
        sql = sql & vbCrLf & _
        "  (SELECT     Sum(PDE.Importodepositi - PDE.importoprelievi) AS Valuta"
        sql = sql & vbCrLf & _
          "      FROM          partitadoppia PD INNER JOIN"
        sql = sql & vbCrLf & _
          "                             partitadoppiaExtra PDE ON PD.IDTransazione = PDE.IdOrigine"
        sql = sql & vbCrLf & _
         "      WHERE      PD.IDCONTO = P.idConto AND PDE.idprogettorendiconto = " & Id_Progetto & ""

        sql = sql & vbCrLf & _
          "  ) AS RendValuta,"
        ' OrigineEuro and RendEuro repeat the two subqueries above on the euro columns.
        sql = sql & vbCrLf & _
          "  (SELECT     Sum(PD.Eurodepositi - PD.Europrelievi) AS Valuta"
        sql = sql & vbCrLf & _
          "      FROM          partitadoppia PD "
        sql = sql & vbCrLf & _
           "      WHERE      PD.IDCONTO = P.idConto  "
        sql = sql & vbCrLf & _
            " and not exists (select numerotransazione from partitadoppia b"
        sql = sql & vbCrLf & _
        " where b.numerotransazione = PD.numerotransazione "
        sql = sql & vbCrLf & _
        " and b.idsede = PD.idsede "
        sql = sql & vbCrLf & _
        " and ("
        sql = sql & vbCrLf & _
        " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & _
        " or b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & _
        " or b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & _
        " or b.idconto = " & F_ContoAvanzoEsercizioE()
        sql = sql & vbCrLf & _
        " or b.idconto = " & F_ContoAvanzoEsercizioP()
        sql = sql & vbCrLf & _
         "))"
        sql = sql & vbCrLf & _
          "  ) AS OrigineEuro,"

        sql = sql & vbCrLf & _
        "  (SELECT     Sum(PDE.Eurodepositi - PDE.Europrelievi) AS Valuta"
        sql = sql & vbCrLf & _
          "      FROM          partitadoppia PD INNER JOIN"
        sql = sql & vbCrLf & _
          "                             partitadoppiaExtra PDE ON PD.IDTransazione = PDE.IdOrigine"
        sql = sql & vbCrLf & _
         "      WHERE      PD.IDCONTO = P.idConto AND PDE.idprogettorendiconto = " & Id_Progetto & ""

        sql = sql & vbCrLf & _
          "  ) AS RendEuro,"

        sql = sql & vbCrLf & _
            " conti.IdProgetto,"
        sql = sql & vbCrLf & _
            " Progetti.TitoloBreve as Progetto, "
        sql = sql & vbCrLf & _
            " conti.IdChiave"
        sql = sql & vbCrLf & _
             " FROM "
        sql = sql & vbCrLf & _
            " partitadoppia P"
        ' The left join to the copies for the main project adds no filter; the WHERE clause below
        ' decides which lines are summed.
        sql = sql & vbCrLf & _
            " left JOIN .partitadoppiaExtra AS PE ON P.IDTransazione = PE.IdOrigine AND PE.idprogettorendiconto = " & Id_Progetto & " "
        sql = sql & vbCrLf & _
            " left JOIN conti "
        sql = sql & vbCrLf & _
            " ON P.IDConto = conti.IdConto "
        sql = sql & vbCrLf & _
            " LEFT OUTER JOIN progetti"
        sql = sql & vbCrLf & _
            " ON conti.IdProgetto = progetti.ID"
        sql = sql & vbCrLf & _
            " where "
        ' Accounts come from the project picked in DcProgetto, while every copy test uses the main
        ' project, Id_Progetto.
        sql = sql & vbCrLf & _
            " conti.idprogetto = "
        sql = sql & vbCrLf & _
            "" & Id_ProgettoImport & ""
        sql = sql & vbCrLf & _
            " and conti.idmastro = 4"
        sql = sql & vbCrLf & _
            " and not exists (select numerotransazione from partitadoppia b"
        sql = sql & vbCrLf & _
        " where b.numerotransazione = P.numerotransazione "
        sql = sql & vbCrLf & _
        " and b.idsede = P.idsede "
        sql = sql & vbCrLf & _
        " and ("
        sql = sql & vbCrLf & _
        " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & _
        " or b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & _
        " or b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & _
        " or b.idconto = " & F_ContoAvanzoEsercizioE()
        sql = sql & vbCrLf & _
        " or b.idconto = " & F_ContoAvanzoEsercizioP()
        sql = sql & vbCrLf & _
         "))"
        ' A line is summed when it has no copy for Id_Progetto yet, or when a copy's eurodepositi
        ' differs from the line's. For example, an original of 80 with a copy of 80 is left out,
        ' while a copy of 75 brings it back in. DataGrid2's test compares net currency amounts
        ' instead.
        sql = sql & vbCrLf & _
        " and (not exists (select idorigine from partitadoppiaExtra E"
        sql = sql & vbCrLf & _
           " where idorigine = P.idtransazione"
        sql = sql & vbCrLf & _
           " and idprogettorendiconto =" & Id_Progetto & ""
        sql = sql & vbCrLf & _
           ")"
        sql = sql & vbCrLf & _
           " OR exists (select idorigine from partitadoppiaExtra E"
        sql = sql & vbCrLf & _
           " where E.idorigine = P.idtransazione"
        sql = sql & vbCrLf & _
           " and E.idprogettorendiconto =" & Id_Progetto & ""
        sql = sql & vbCrLf & _
           " and not  E.eurodepositi = P.eurodepositi "
        sql = sql & vbCrLf & _
           "))"

        sql = sql & vbCrLf & _
            " GROUP BY P.IDConto,"

        sql = sql & vbCrLf & _
            " conti.NomeConto,"

        sql = sql & vbCrLf & _
            " conti.ContoReport, "

        sql = sql & vbCrLf & _
            " Progetti.TitoloBreve, "

        sql = sql & vbCrLf & _
            " conti.IdChiave, conti.IdProgetto"
        ' Sorted by project title, then IdChiave, whereas DataGrid2 sorts by ContoReport.
        sql = sql & vbCrLf & _
            " ORDER BY Progetti.TitoloBreve, conti.IdChiave"

        Call Apri_Cs()


        Dim ContoDataTable As DataTable
        ContoDataTable = New DataTable
        Command01 = cs.CreateCommand
        Command01.CommandText = sql
        StringaExportDataGrid1 = Command01.CommandText
        ContoDataTable.Clear()
        ContoDataTable.Load(Command01.ExecuteReader)
        Command01.Dispose()
        DataGrid1.InitializeLifetimeService()
        Dim Mybindingsource As BindingSource = New BindingSource(ContoDataTable, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = Mybindingsource

        If Not DataGrid1.DataSource Is Nothing Then
            For Each acolumn As DataGridViewColumn In DataGrid1.Columns
                acolumn.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(acolumn.HeaderCell)
                acolumn.DefaultCellStyle.Font _
                    = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid1.RowTemplate.Height = 19
        Call Cs_close(cs, Command01)
        DataGrid1.ReadOnly = True
        On Error Resume Next
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
            DataGrid1.Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
        Next

        ' Column map after the query: 0 IDConto, 1 NomeConto, 2 ContoReport, 3 Saldo Valuta, 4
        ' Saldo in Euro, 5 OrigineValuta, 6 RendValuta, 7 OrigineEuro, 8 RendEuro, 9 IdProgetto,
        ' 10 Progetto, 11 IdChiave; columns 3 to 8 get the numeric format below.
        DataGrid1.Columns(0).Visible = False ' IdConto
        DataGrid1.Columns(1).Width = 250
        DataGrid1.Columns(3).HeaderText = "Saldo in Valuta"
        DataGrid1.Columns(4).HeaderText = "saldo in €"

        DataGrid1.Columns(9).Visible = False
        DataGrid1.Columns(10).Width = 250
        DataGrid1.Columns(11).Visible = False
        For i = 3 To 8
            DataGrid1.Columns(i).Width = 120

            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next
        TraduciFormDataGrid_VisualizzaSaldiExtra()

        On Error Resume Next
        DataGrid1.Rows(0).Selected = False
        ' Restores the row that DataGrid1_DoubleClick saved before the form was hidden.
        If Not IsNt(PosDgv1) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If

        Cursor = Cursors.Default
        Exit Sub
        MsgBox(Err().Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Writes DataGrid1 into the Mastri sheet of Mastri.xlsx in the temp folder: field names on row
    ''' 2 and data from row 3, with only visible columns (plus one named datatransazione) packed
    ''' left to right. It then hides Excel and passes the form's name to SalvaXls.
    ''' </summary>
    Private Sub EsportaInExcel()

        Dim MyConnect As String
        Dim Colonna As Integer
        Dim Colorna1 As Integer
        Dim Riga As Integer
        Dim miastringa As String

        MyConnect = NomeFolderTemp & "\Mastri.xlsx"

        ' GetExcel is given the workbook path; everything after it works through the shared MyXl
        ' and xlSheet objects, with Excel visible while the cells are written.
        GetExcel(MyConnect)
        MyXl.Application.Visible = True
        FocusSheet("Mastri")
        ' Selects every cell of the sheet so the two font blocks below apply to the whole sheet;
        ' only the second block also sets the size to 8.
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()

        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = _
                Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With

        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = _
                Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With

        If DataGrid1.Rows.Count > 0 Then DataGrid1.Rows(0).Selected = True

        ' Row 1 is left free, and Colorna1 starts at 0, so the first column written is A.
        Riga = 2
        '' scrivo intestazione
        For Colonna = 0 To DataGrid1.Columns.Count - 1
            ' Like without wildcards is an exact match, so a hidden column is added only if its
            ' lowercased name is exactly datatransazione. With DataGrid1's layout, hidden columns
            ' 0, 9 and 11 are skipped, so NomeConto goes to column A and the nine shown columns
            ' fill A to I.
            If DataGrid1.Columns(Colonna).Visible Or LCase(DataGrid1.Columns(Colonna).Name) Like "datatransazione" Then
                Colorna1 = Colorna1 + 1
                ' The header uses each column's Name, the field name from the query, not the
                ' HeaderText set in Ridimensiona, so column C reads Saldo Valuta rather than Saldo
                ' in Valuta.
                MyXl.Application.Cells(Riga, Colorna1).Value = (DataGrid1.Columns(Colonna).Name)
            End If
        Next
        C_rig = 0
        ' Each data row starts again at column 1 with the same visibility test, so values line up
        ' under the headers written above.
        Do Until C_rig = DataGrid1.Rows.Count
            DataGrid1.Rows(C_rig).Selected = True
            Colonna = 0
            Colorna1 = 0
            Riga = Riga + 1
            For Colonna = 0 To DataGrid1.Columns.Count - 1
                If DataGrid1.Columns(Colonna).Visible Or LCase(DataGrid1.Columns(Colonna).Name) Like "datatransazione" Then
                    Colorna1 = Colorna1 + 1
                    MyXl.Application.Cells(Riga, Colorna1).Value = (DataGrid1.Rows(C_rig).Cells(Colonna).Value)
                End If
            Next
            DataGrid1.Rows(C_rig).Selected = True
            C_rig = C_rig + 1
        Loop
        ' Excel is hidden again before SalvaXls is called with this form's name.
        MyXl.Application.Visible = False
        miastringa = Me.Name
        SalvaXls(miastringa)
    End Sub
    ''' <summary>
    ''' An empty selection is ignored; otherwise the combo hides and the captions are applied again
    ''' from Id_LinguaClient rather than from the combo text.
    ''' </summary>
    Private Sub ComboLingua_SelectedIndexChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles ComboLingua.SelectedIndexChanged
        If ComboLingua.Text = "" Then Exit Sub
        ComboLingua.Visible = False
        TraduciFormVisualizzaSaldiExtra()
    End Sub
    ''' <summary>
    ''' The list is rebuilt on every entry with EN, ES and IT, and the language from F_Lingua is
    ''' preselected with its text highlighted.
    ''' </summary>
    Private Sub ComboLingua_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles ComboLingua.Enter
        On Error Resume Next
        With ComboLingua
            .Items.Clear()
            .Items.Add("EN")
            .Items.Add("ES")
            .Items.Add("IT")
        End With
        ComboLingua.Text = F_Lingua("")
        With ComboLingua
            .Select(0, Len(.Text))
        End With

    End Sub
    ''' <summary>
    ''' Enter (13) or Tab (9) with non-empty text hides the combo and applies the captions again, as
    ''' the selection handler does.
    ''' </summary>
    Private Sub ComboLingua_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles ComboLingua.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If ComboLingua.Text <> "" Then
                ComboLingua.Visible = False
                TraduciFormVisualizzaSaldiExtra()
            End If
        End If
        ' The key is written back unchanged; it is marked handled only when its code is 0.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Acts on any release of F12, with or without modifier keys.
    ''' </summary>
    Private Sub DataGrid1_KeyUp(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles DataGrid1.KeyUp

        On Error Resume Next

        If DataGrid1 Is Nothing Then Exit Sub
        ' F12 puts the height of the rows shown, and of rows created later, back to 19.
        If eventArgs.KeyCode = Keys.F12 Then
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next

        End If

    End Sub

    ''' <summary>
    ''' Imports the linked accounts flagged with Seleziona into the main project as budget lines. It
    ''' adds title rows to ContiTitoli, adds accounts whose report codes the main project lacks,
    ''' links them to their titles, copies each account's row from the linked project's budget
    ''' table, recomputes FirstBudget and Revisions, and clears the flags. Each step checks by
    ''' report code or category, so titles or accounts the main project already has are not added
    ''' again.
    ''' </summary>
    Private Sub AggiungiBlines()
        On Error GoTo L0
        ' Answering No jumps to L1, which still clears the flags, so a declined import also
        ' unticks the rows in DataGrid3.
        If MsgBox("Vuoi aggiungere il Budget a " & Titolo & " ?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            GoTo L1
        End If
        sql = "SELECT IdProgetto, IdTitolo, Category "
        sql = sql & vbCrLf & _
            " FROM conti C"
        sql = sql & vbCrLf & _
             " WHERE EXISTS (SELECT ID  "
        sql = sql & vbCrLf & _
            "              FROM progettitermine "
        sql = sql & vbCrLf & _
            "              WHERE  IdProgettoPrincipale = " & Id_Progetto
        sql = sql & vbCrLf & _
            "              And Id  = C.idProgetto) "
        sql = sql & vbCrLf & _
              " AND Seleziona = 1"

        sql = sql & vbCrLf & _
            " GROUP BY IdProgetto, IdTitolo, Category"
        On Error GoTo L0
        Err.Clear()

        sql = ""
        ' Adds title rows to ContiTitoli for the main project: one per distinct combination of
        ' T1–T5, DT1–DT5, category and Titolo among flagged linked accounts, skipping categories
        ' the main project already has as a BudgetItem. New rows get idTitolo 0 and IdProgetto set
        ' to Id_Progetto.
        sql = sql & vbCrLf & "INSERT INTO  ContiTitoli  ("
        sql = sql & vbCrLf & "idTitolo, " & " T1 "
        sql = sql & vbCrLf & ",  T2 "
        sql = sql & vbCrLf & ",  T3 "
        sql = sql & vbCrLf & ",  T4 "
        sql = sql & vbCrLf & ",  T5 "
        sql = sql & vbCrLf & ",  DT1 "
        sql = sql & vbCrLf & ",  DT2 "
        sql = sql & vbCrLf & ",  DT3 "
        sql = sql & vbCrLf & ",  DT4 "
        sql = sql & vbCrLf & ",  DT5 "
        sql = sql & vbCrLf & ",  BudgetItem"
        sql = sql & vbCrLf & ",  Titolo"
        sql = sql & vbCrLf & ",  IdProgetto"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & " 0, T1 "
        sql = sql & vbCrLf & ",  T2 "
        sql = sql & vbCrLf & ",  T3 "
        sql = sql & vbCrLf & ",  T4 "
        sql = sql & vbCrLf & ",  T5 "
        sql = sql & vbCrLf & ",  DT1 "
        sql = sql & vbCrLf & ",  DT2 "
        sql = sql & vbCrLf & ",  DT3 "
        sql = sql & vbCrLf & ",  DT4 "
        sql = sql & vbCrLf & ",  DT5 "
        sql = sql & vbCrLf & ",  conti.category"
        sql = sql & vbCrLf & ",  Titolo"
        sql = sql & vbCrLf & ",  " & Id_Progetto & ""

        sql = sql & vbCrLf & " from  ContiTitoli C"
        sql = sql & vbCrLf & " INNER JOIN conti ON Conti.idTitolo=C.idTitolo"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " NOT Exists ( select BudgetItem  "
        sql = sql & vbCrLf & "                  from ContiTitoli"
        sql = sql & vbCrLf & "                  where  BudgetItem =conti.Category"
        sql = sql & vbCrLf & "                  AND IdProgetto =" & Id_Progetto & ")"
        ' Here C is the ContiTitoli alias, so this test keeps title rows that belong to a linked
        ' project of Id_Progetto.
        sql = sql & vbCrLf & " AND EXISTS (SELECT ID  "
        sql = sql & vbCrLf & "              FROM progettitermine "
        sql = sql & vbCrLf & "              WHERE  IdProgettoPrincipale = " & Id_Progetto
        sql = sql & vbCrLf & "              And Id  = C.idProgetto) "
        sql = sql & vbCrLf & " AND conti.Seleziona = 1"
        sql = sql & vbCrLf & "GROUP BY "
        sql = sql & vbCrLf & "  T1 "
        sql = sql & vbCrLf & ",  T2 "
        sql = sql & vbCrLf & ",  T3 "
        sql = sql & vbCrLf & ",  T4 "
        sql = sql & vbCrLf & ",  T5 "
        sql = sql & vbCrLf & ",  DT1 "
        sql = sql & vbCrLf & ",  DT2 "
        sql = sql & vbCrLf & ",  DT3 "
        sql = sql & vbCrLf & ",  DT4 "
        sql = sql & vbCrLf & ",  DT5 "
        sql = sql & vbCrLf & ",  conti.category"
        sql = sql & vbCrLf & ",  Titolo"
        cn.Execute(sql)

        ' Called between the two inserts. The account insert below does not read ContiTitoli, but
        ' the IdTitolo update after GiveIdConto copies ContiTitoli.IdTitolo into the new accounts.
        GiveIdTitolo()


        sql = ""
        ' Copies each flagged linked-project account whose ContoReport the main project does not
        ' have yet, with IdConto 0, IdProgetto set to the main project, Seleziona 0 and IdTitolo
        ' 0; every other column is carried over unchanged.
        sql = sql & vbCrLf & "INSERT INTO conti  ("
        sql = sql & vbCrLf & "IdConto"
        sql = sql & vbCrLf & " ,NumeroConto"
        sql = sql & vbCrLf & " ,NomeConto"
        sql = sql & vbCrLf & " ,IDTipoConto"
        sql = sql & vbCrLf & " ,ContoReport"
        sql = sql & vbCrLf & " ,IdProgetto"
        sql = sql & vbCrLf & " ,IdGruppoCoge"
        sql = sql & vbCrLf & " ,IdChiave"
        sql = sql & vbCrLf & " ,category"
        sql = sql & vbCrLf & " ,Number"
        sql = sql & vbCrLf & " ,Descrizione"
        sql = sql & vbCrLf & " ,IdSede"
        sql = sql & vbCrLf & " ,IdMastro"
        sql = sql & vbCrLf & " ,idgruppi"
        sql = sql & vbCrLf & " ,Seleziona"
        sql = sql & vbCrLf & " ,FirstBudget"
        sql = sql & vbCrLf & " ,Revisions"
        sql = sql & vbCrLf & " ,IdTitolo"
        sql = sql & vbCrLf & " ,UnMisura"
        sql = sql & vbCrLf & " ,Quant"
        sql = sql & vbCrLf & " ,Price "
        sql = sql & vbCrLf & " , IdAreaBil"
        sql = sql & vbCrLf & " , IdQuadro "
        sql = sql & vbCrLf & " , IdAreaEts "
        sql = sql & vbCrLf & " , IdGruppiEts "
        sql = sql & vbCrLf & " , IdBilETS"
        sql = sql & vbCrLf & " , IdEcon  "
        sql = sql & vbCrLf & " )"

        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & "0"
        sql = sql & vbCrLf & " ,NumeroConto"
        sql = sql & vbCrLf & " ,NomeConto"
        sql = sql & vbCrLf & " ,IDTipoConto"
        sql = sql & vbCrLf & " ,ContoReport"
        sql = sql & vbCrLf & " ," & Id_Progetto & ""
        sql = sql & vbCrLf & " ,IdGruppoCoge"
        sql = sql & vbCrLf & " ,IdChiave"
        sql = sql & vbCrLf & " ,category"
        sql = sql & vbCrLf & " ,Number"
        sql = sql & vbCrLf & " ,Descrizione"
        sql = sql & vbCrLf & " ,IdSede"
        sql = sql & vbCrLf & " ,IdMastro"
        sql = sql & vbCrLf & " ,idgruppi"
        sql = sql & vbCrLf & " ,0"
        sql = sql & vbCrLf & " ,FirstBudget"
        sql = sql & vbCrLf & " ,Revisions"
        sql = sql & vbCrLf & " ,0"
        sql = sql & vbCrLf & " ,UnMisura"
        sql = sql & vbCrLf & " ,Quant"
        sql = sql & vbCrLf & " ,Price "
        sql = sql & vbCrLf & " , IdAreaBil"
        sql = sql & vbCrLf & " , IdQuadro "
        sql = sql & vbCrLf & " , IdAreaEts "
        sql = sql & vbCrLf & " , IdGruppiEts "
        sql = sql & vbCrLf & " , IdBilETS"
        sql = sql & vbCrLf & " , IdEcon  "

        sql = sql & vbCrLf & " from  conti"
        sql = sql & vbCrLf & " where "
        ' The outer conti rows are the sources; the inner C rows are the main project's accounts.
        ' For example, a flagged account with ContoReport 3.2 is copied only if no account of
        ' Id_Progetto has 3.2.
        sql = sql & vbCrLf & " NOT Exists ( select ContoReport  "
        sql = sql & vbCrLf & "              from Conti C"
        sql = sql & vbCrLf & "              where "
        sql = sql & vbCrLf & "              ContoReport =Conti.ContoReport"
        sql = sql & vbCrLf & "              AND IdProgetto =" & Id_Progetto & ")"
        sql = sql & vbCrLf & " AND EXISTS (SELECT ID  "
        sql = sql & vbCrLf & "              FROM progettitermine "
        sql = sql & vbCrLf & "              WHERE  IdProgettoPrincipale = " & Id_Progetto
        sql = sql & vbCrLf & "              And Id  = Conti.idProgetto) "
        sql = sql & vbCrLf & " AND conti.Seleziona = 1"
        cn.Execute(sql)
        ' Called right after the rows go in with IdConto 0, and before the budget-table update
        ' below matches accounts by ContoReport and project.
        GiveIdConto()

        ' Links main-project accounts still at IdTitolo 0 to the ContiTitoli row whose BudgetItem
        ' equals their category; an account with no such title row gets NULL from the subquery.
        sql = "Update conti Set IdTitolo ="
        sql = sql & vbCrLf & " ( select IdTitolo  "
        sql = sql & vbCrLf & "      from ContiTitoli"
        sql = sql & vbCrLf & "      where "
        sql = sql & vbCrLf & "      BudgetItem =Conti.category"
        sql = sql & vbCrLf & "     AND IdProgetto =Conti.IdProgetto)"
        sql = sql & vbCrLf & " WHERE IdProgetto =" & Id_Progetto & ""
        sql = sql & vbCrLf & " AND IdTitolo =0"
        cn.Execute(sql)

        ' Nome_tabella is the main project's budget table name from F_TabBudget; each linked
        ' project's table name is looked up per row inside the loop.
        Nome_tabella = F_TabBudget(Id_Progetto)

        ' RRCDr is a second reference to the shared rrcd0 recordset; it is closed after the loop.
        Dim RRCDr As Recordset = rrcd0

        ' Walks every flagged account of the linked projects, together with its own project id, so
        ' the right source budget table can be chosen.
        sql = "SELECT IdConto, IdProgetto FROM Conti"
        sql = sql & vbCrLf & " WHERE EXISTS (SELECT ID  "
        sql = sql & vbCrLf & "              FROM progettitermine "
        sql = sql & vbCrLf & "              WHERE  IdProgettoPrincipale = " & Id_Progetto
        sql = sql & vbCrLf & "              And Id  = Conti.idProgetto) "
        sql = sql & vbCrLf & " AND conti.Seleziona = 1"
        RRCDr.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Do While Not RRCDr.EOF
            Dim strIdProgetto As String
            Dim Id_ContoP As Object
            Dim Id_ProgettoP As Object

            Id_ProgettoP = RRCDr.Fields("IdProgetto").Value
            Id_ContoP = RRCDr.Fields("IdConto").Value
            strIdProgetto = F_TabBudget(Id_ProgettoP)
            sql = "INSERT INTO  " & Nome_tabella & " ("
            sql = sql & vbCrLf & " [ID]"
            sql = sql & vbCrLf & ", [IDConto]"
            sql = sql & vbCrLf & " ,[IDValuta]"
            sql = sql & vbCrLf & " ,[Numeroconto]"
            sql = sql & vbCrLf & " ,[Nomeconto]"
            sql = sql & vbCrLf & " ,[IDTipoConto]"
            sql = sql & vbCrLf & " ,[ContoReport]"

            sql = sql & vbCrLf & " ,[Expenses_1_1]"
            sql = sql & vbCrLf & " ,[Expenses_2_1]"
            sql = sql & vbCrLf & " ,[Expenses_1_2]"
            sql = sql & vbCrLf & " ,[Expenses_2_2]"
            sql = sql & vbCrLf & " ,[Expenses_1_3]"
            sql = sql & vbCrLf & " ,[Expenses_2_3]"
            sql = sql & vbCrLf & " ,[Expenses_1_4]"
            sql = sql & vbCrLf & " ,[Expenses_2_4]"
            sql = sql & vbCrLf & " ,[Expenses_1_5]"
            sql = sql & vbCrLf & " ,[Expenses_2_5]"
            sql = sql & vbCrLf & " ,[Expenses_1_6]"
            sql = sql & vbCrLf & " ,[Expenses_2_6]"

            sql = sql & vbCrLf & " ,[euroexpenses_1_1]"
            sql = sql & vbCrLf & " ,[euroexpenses_2_1]"
            sql = sql & vbCrLf & " ,[euroexpenses_1_2]"
            sql = sql & vbCrLf & " ,[euroexpenses_2_2]"
            sql = sql & vbCrLf & " ,[euroexpenses_1_3]"
            sql = sql & vbCrLf & " ,[euroexpenses_2_3]"
            sql = sql & vbCrLf & " ,[euroexpenses_1_4]"
            sql = sql & vbCrLf & " ,[euroexpenses_2_4]"
            sql = sql & vbCrLf & " ,[euroexpenses_1_5]"
            sql = sql & vbCrLf & " ,[euroexpenses_2_5]"
            sql = sql & vbCrLf & " ,[euroexpenses_1_6]"
            sql = sql & vbCrLf & " ,[euroexpenses_2_6]"


            sql = sql & vbCrLf & " ,[Budget_1_1]"
            sql = sql & vbCrLf & " ,[Budget_2_1]"
            sql = sql & vbCrLf & " ,[Budget_1_2]"
            sql = sql & vbCrLf & " ,[Budget_2_2]"
            sql = sql & vbCrLf & " ,[Budget_1_3]"
            sql = sql & vbCrLf & " ,[Budget_2_3]"
            sql = sql & vbCrLf & " ,[Budget_1_4]"
            sql = sql & vbCrLf & " ,[Budget_2_4]"
            sql = sql & vbCrLf & " ,[Budget_1_5]"
            sql = sql & vbCrLf & " ,[Budget_2_5]"
            sql = sql & vbCrLf & " ,[Budget_1_6]"
            sql = sql & vbCrLf & " ,[Budget_2_6]"
            sql = sql & vbCrLf & " ,[Budgetapproved]"
            sql = sql & vbCrLf & " ,[Budgetproposal]"
            sql = sql & vbCrLf & " ,[Revision1]"
            sql = sql & vbCrLf & " ,[Revision2]"
            sql = sql & vbCrLf & " ,[Revision3]"
            sql = sql & vbCrLf & " ,[Revision4]"
            sql = sql & vbCrLf & " ,[Revision5]"
            sql = sql & vbCrLf & " ,[BudgetRevised1]"
            sql = sql & vbCrLf & " ,[BudgetRevised2]"
            sql = sql & vbCrLf & " ,[BudgetRevised3]"
            sql = sql & vbCrLf & " ,[BudgetRevised4]"
            sql = sql & vbCrLf & " ,[BudgetRevised5]"
            sql = sql & vbCrLf & " ,[PContribution]"
            sql = sql & vbCrLf & " ,[O_Contribution]"
            sql = sql & vbCrLf & " ,[QuotaTerzi]"
            sql = sql & vbCrLf & " ,[QuotaOng]"
            sql = sql & vbCrLf & " ,[QuotaAltri] "
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " SELECT "
            ' [ID] receives the main project id and IDConto receives 0; after the loop, the UPDATE
            ' matches conti on ContoReport and IdProgetto = ID to fill in the real account id.
            sql = sql & vbCrLf & "" & Id_Progetto & ""     ' id interno
            sql = sql & vbCrLf & ", 0"

            sql = sql & vbCrLf & " ,[IDValuta]"

            sql = sql & vbCrLf & " ,[Numeroconto]"
            sql = sql & vbCrLf & " ,[Nomeconto]"
            sql = sql & vbCrLf & " ,[IDTipoConto]"
            sql = sql & vbCrLf & " ,[ContoReport]"

            sql = sql & vbCrLf & " ,[Expenses_1_1]"
            sql = sql & vbCrLf & " ,[Expenses_2_1]"
            sql = sql & vbCrLf & " ,[Expenses_1_2]"
            sql = sql & vbCrLf & " ,[Expenses_2_2]"
            sql = sql & vbCrLf & " ,[Expenses_1_3]"
            sql = sql & vbCrLf & " ,[Expenses_2_3]"
            sql = sql & vbCrLf & " ,[Expenses_1_4]"
            sql = sql & vbCrLf & " ,[Expenses_2_4]"
            sql = sql & vbCrLf & " ,[Expenses_1_5]"
            sql = sql & vbCrLf & " ,[Expenses_2_5]"
            sql = sql & vbCrLf & " ,[Expenses_1_6]"
            sql = sql & vbCrLf & " ,[Expenses_2_6]"

            'euro
            sql = sql & vbCrLf & " ,[euroexpenses_1_1]"
            sql = sql & vbCrLf & " ,[euroexpenses_2_1]"
            sql = sql & vbCrLf & " ,[euroexpenses_1_2]"
            sql = sql & vbCrLf & " ,[euroexpenses_2_2]"
            sql = sql & vbCrLf & " ,[euroexpenses_1_3]"
            sql = sql & vbCrLf & " ,[euroexpenses_2_3]"
            sql = sql & vbCrLf & " ,[euroexpenses_1_4]"
            sql = sql & vbCrLf & " ,[euroexpenses_2_4]"
            sql = sql & vbCrLf & " ,[euroexpenses_1_5]"
            sql = sql & vbCrLf & " ,[euroexpenses_2_5]"
            sql = sql & vbCrLf & " ,[euroexpenses_1_6]"
            sql = sql & vbCrLf & " ,[euroexpenses_2_6]"


            sql = sql & vbCrLf & " ,[Budget_1_1]"
            sql = sql & vbCrLf & " ,[Budget_2_1]"
            sql = sql & vbCrLf & " ,[Budget_1_2]"
            sql = sql & vbCrLf & " ,[Budget_2_2]"
            sql = sql & vbCrLf & " ,[Budget_1_3]"
            sql = sql & vbCrLf & " ,[Budget_2_3]"
            sql = sql & vbCrLf & " ,[Budget_1_4]"
            sql = sql & vbCrLf & " ,[Budget_2_4]"
            sql = sql & vbCrLf & " ,[Budget_1_5]"
            sql = sql & vbCrLf & " ,[Budget_2_5]"
            sql = sql & vbCrLf & " ,[Budget_1_6]"
            sql = sql & vbCrLf & " ,[Budget_2_6]"
            sql = sql & vbCrLf & " ,[Budgetapproved]"
            sql = sql & vbCrLf & " ,[Budgetproposal]"
            sql = sql & vbCrLf & " ,[Revision1]"
            sql = sql & vbCrLf & " ,[Revision2]"
            sql = sql & vbCrLf & " ,[Revision3]"
            sql = sql & vbCrLf & " ,[Revision4]"
            sql = sql & vbCrLf & " ,[Revision5]"
            sql = sql & vbCrLf & " ,[BudgetRevised1]"
            sql = sql & vbCrLf & " ,[BudgetRevised2]"
            sql = sql & vbCrLf & " ,[BudgetRevised3]"
            sql = sql & vbCrLf & " ,[BudgetRevised4]"
            sql = sql & vbCrLf & " ,[BudgetRevised5]"
            sql = sql & vbCrLf & " ,[PContribution]"
            sql = sql & vbCrLf & " ,[O_Contribution]"
            sql = sql & vbCrLf & " ,[QuotaTerzi]"
            sql = sql & vbCrLf & " ,[QuotaOng]"
            sql = sql & vbCrLf & " ,[QuotaAltri] "


            ' The source is the linked project's budget table, one account at a time. A row is
            ' inserted only when the main table has no row with that ContoReport, so running the
            ' import twice adds no second line for the same code.
            sql = sql & vbCrLf & " FROM " & strIdProgetto

            sql = sql & vbCrLf & " WHERE IdConto =" & Id_ContoP
            sql = sql & vbCrLf & " AND NOT EXISTS (SELECT IdConto FROM " & Nome_tabella
            sql = sql & vbCrLf & " WHERE ContoReport = " & strIdProgetto & ".contoReport )"
            cn.Execute(sql)
            RRCDr.MoveNext()
        Loop
        RRCDr.Close()
        RRCDr = Nothing

        ' Fills IdConto for rows inserted with 0 by looking up the conti row with the same
        ' ContoReport in the project stored in the table's ID column.
        sql = "UPDATE " & Nome_tabella & " SET IdConto ="
        sql = sql & vbCrLf & "(SELECT IdConto FROM Conti"
        sql = sql & vbCrLf & "          WHERE ContoReport = " & Nome_tabella & ".contoReport"
        sql = sql & vbCrLf & "          and IdProgetto =" & Nome_tabella & ".ID )"
        sql = sql & vbCrLf & " WHERE IdConto=0"
        cn.Execute(sql)
        ' For every account of the main project, FirstBudget becomes the sum of BudgetProposal
        ' when F_ValutaReport returns more than 1001, otherwise the sum of BudgetApproved. An
        ' account with no budget-table row gets NULL, since SUM over no rows is NULL.
        sql = "Update conti set FirstBudget = (select "
        If F_ValutaReport(Id_Progetto) > 1001 Then
            sql = sql & vbCrLf & " sum(BudgetProposal) "
        Else
            sql = sql & vbCrLf & " sum(BudgetApproved) "
        End If
        sql = sql & vbCrLf & " from " & Nome_tabella & " where idconto = conti.idconto ) "
        sql = sql & vbCrLf & " where idprogetto = " & Id_Progetto
        cn.Execute(sql)
        ' Revisions sums the five revision columns per account; a row where any of them is NULL
        ' adds to NULL, which SUM then skips.
        sql = "Update conti set Revisions = (select  "
        sql = sql & vbCrLf & " sum(Revision1+Revision2+Revision3+Revision4+Revision5) as Rev "
        sql = sql & vbCrLf & " from " & Nome_tabella & " where idconto = conti.idconto ) "
        sql = sql & vbCrLf & " where idprogetto = " & Id_Progetto
        cn.Execute(sql)
' Both the confirmed and the declined paths end here, clearing Seleziona on the main project's
' accounts and on all linked projects' accounts.
L1:

        sql = "UPDATE conti Set Seleziona =0"
        sql = sql & vbCrLf & " WHERE IdProgetto = " & Id_Progetto & "" & ""
        cn.Execute(sql)

        sql = "UPDATE conti Set Seleziona =0 "
        sql = sql & vbCrLf & " WHERE EXISTS (SELECT ID  "
        sql = sql & vbCrLf & "              FROM progettitermine "
        sql = sql & vbCrLf & "              WHERE  IdProgettoPrincipale = " & Id_Progetto
        sql = sql & vbCrLf & "              And Id  = Conti.idProgetto) "
        cn.Execute(sql)
        Exit Sub

' Error exit: shows the message, passes the failing SQL to SalvaInTxtComando, and resumes with the
' next statement, so the later steps still run.
L0:
        MsgBox(Err().Description)
        SalvaInTxtComando(sql)
        Resume Next

    End Sub


    ''' <summary>
    ''' A click in the Seleziona column stores the new flag for the current row's account, then
    ''' offers the budget import at once and reloads the grids. AggiungiBlines clears the flags
    ''' again, so a tick lasts only for that one import.
    ''' </summary>
    Private Sub DataGrid3_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGrid3.CellMouseClick
        On Error Resume Next
        If DataGrid3 Is Nothing Then Exit Sub
        If IsNt(DataGrid3.Rows.Count) Then Exit Sub
        Select Case LCase(DataGrid3.Columns(e.ColumnIndex).Name)
            Case "seleziona"
                Dim n As Integer
                ' ControllaCheckCell gives the flag value to store; any negative result is stored
                ' as 1.
                n = ControllaCheckCell(DataGrid3, e.ColumnIndex)
                PosStart3 = DataGrid3.FirstDisplayedScrollingRowIndex
                PosDgv3 = DataGrid3.CurrentRow.Index

                If n < 0 Then n = 1
                ' The account id is read from the hidden idConto column of the current row, not
                ' from the row index in the event arguments.
                sql = "update Conti set Seleziona= " & n & ""
                sql = sql & vbCrLf & " where " & _
                     " idConto=" & DataGrid3.Rows(DataGrid3.CurrentRow.Index).Cells("idConto").Value & ""

                cn.Execute(sql)
                On Error Resume Next
                AggiungiBlines()
                RidimensionaFigli()

        End Select
    End Sub


    ''' <summary>
    ''' Data errors in DataGrid3 are suppressed by setting ThrowException to False, so a bad cell
    ''' value raises no exception.
    ''' </summary>
    Private Sub DataGrid3_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGrid3.DataError
        Dim CellText As String
        CellText = e.ToString
        e.ThrowException = False
    End Sub
    ''' <summary>
    ''' Ctrl shortcuts on DataGrid3: Ctrl+OemOpenBrackets shows a help message, Ctrl+X clears every
    ''' linked account's flag and reloads, and Ctrl+Z flags them all and runs the budget import for
    ''' all of them.
    ''' </summary>
    Private Sub DataGrid3_KeyUp(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles DataGrid3.KeyUp
        On Error GoTo L0
        If DataGrid3 Is Nothing Then Exit Sub
        If IsNt(DataGrid3.Rows.Count) Then Exit Sub

        ' The position is saved on every key release, before any shortcut test, so plain
        ' navigation is also restored after the next reload.
        PosStart3 = DataGrid3.FirstDisplayedScrollingRowIndex
        PosDgv3 = DataGrid3.CurrentRow.Index
        If IsNt(eventArgs.KeyCode) Then Exit Sub
        ' Nothing further happens unless the Control key is held.
        If Not eventArgs.Control Then Exit Sub
        On Error GoTo L0
        If eventArgs.KeyCode = Keys.OemOpenBrackets Then
            MsgBox(S_InfoCtrlX_UnFlagAll & vbCrLf & S_InfoCtrlZ_FlagtAll & vbCrLf)
            Exit Sub
        End If
        If eventArgs.KeyCode = Keys.X Then
            If MsgBox(S_Ask_UnFlagtAll, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then
                Exit Sub
            End If
            ' Row 0 is selected before the bulk change; the saved PosDgv3 still drives the
            ' reselection after the reload.
            DataGrid3.Rows(0).Selected = True
            sql = "UPDATE conti Set Seleziona =0 "
            sql = sql & vbCrLf & " WHERE EXISTS (SELECT ID  "
            sql = sql & vbCrLf & "              FROM progettitermine "
            sql = sql & vbCrLf & "              WHERE  IdProgettoPrincipale = " & Id_Progetto
            sql = sql & vbCrLf & "              And Id  = Conti.idProgetto) "
            cn.Execute(sql)

            RidimensionaFigli()

            Exit Sub
        End If
        ' Ctrl+Z sets Seleziona on every account of every linked project, so AggiungiBlines
        ' imports all those the main project does not yet have, then clears the flags again.
        If eventArgs.KeyCode = Keys.Z Then
            If MsgBox(S_Ask_FlagAll, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then
                Exit Sub
            End If
            DataGrid3.Rows(0).Selected = True
            sql = "UPDATE conti Set Seleziona =1 "
            sql = sql & vbCrLf & " WHERE EXISTS (SELECT ID  "
            sql = sql & vbCrLf & "              FROM progettitermine "
            sql = sql & vbCrLf & "              WHERE  IdProgettoPrincipale = " & Id_Progetto
            sql = sql & vbCrLf & "              And Id  = Conti.idProgetto) "
            cn.Execute(sql)
            AggiungiBlines()
            RidimensionaFigli()
            Exit Sub
        End If
        Exit Sub
L0:
        Resume Next
    End Sub

    ''' <summary>
    ''' Sets captions from the shared Id_LinguaClient, not from the combo; EN, ES, PO and FR have
    ''' their own texts.
    ''' </summary>
    Private Sub TraduciFormVisualizzaSaldiExtra()
        On Error Resume Next


        ' Select Case
        Select Case Id_LinguaClient

            Case "EN"
                Check1.Text = "Projects connected"
                Command24.Text = "Edit errors"
                Label1.Text = "Project"
                Label2.Text = "Select = Import Budget Line, <Ctrl> + z = Import all Budget Lines"
                Label21.Text = "View Balances to migrate"
                TabPage1.Text = "List"
                TabPage2.Text = "Projects connected"

            Case "ES"
                Check1.Text = "Proyectos conectados"
                Command24.Text = "Enmendar errores"
                Label1.Text = "Proyecto"
                Label2.Text = "Seleccionar = Importar línea de presupuesto, <Ctrl> + z = Importar todas las líneas de presupuesto"
                Label21.Text = "Mostrar Saldos a la importación"
                TabPage1.Text = "Lista"
                TabPage2.Text = "Proyectos conectados"

            Case "PO"
                Check1.Text = "Projetos conectados"
                Command24.Text = "Correção erros"
                Label1.Text = "Projeto"
                Label2.Text = "Select = Importar Linha Orçamentária, <Ctrl> + z = Importar todas as Linhas Orçamentárias"
                Label21.Text = "Exibir saldos para importação"
                TabPage1.Text = "Lista"
                TabPage2.Text = "Projetos conectados"

            Case "FR"
                Check1.Text = "Projets connectés"
                Command24.Text = "Correction Erreurs"
                Label1.Text = "Projet"
                Label2.Text = "Sélectionner = Importer la ligne budgétaire, <Ctrl> + z = Importer toutes les lignes budgétaires"
                Label21.Text = "Afficher les soldes à l'importation"
                TabPage1.Text = "Liste"
                TabPage2.Text = "Projets connectés"

            ' Any other code, IT included, gets the Italian captions.
            Case Else
                Check1.Text = "Progetti Collegati"
                Command24.Text = "Correzione Errori"
                Label1.Text = "Progetto"
                Label2.Text = "Seleziona = Importa la Budget Line, <Ctrl> + z = Importa tutte le Budget Lines"
                Label21.Text = "Visualizzazione Saldi da importare"
                TabPage1.Text = "List"
                TabPage2.Text = "Progetti Collegati"

        End Select

    End Sub

End Class
