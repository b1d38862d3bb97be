' Lets the user pick a start and end date and then, depending on the shared
' VariabiliComuni.Id_Scelta, either passes the range to another form or builds SQL Server views
' over the range and opens an Access report on them. The confirm handler is one long If/ElseIf
' chain. Form branches open the target through ReplForm and copy both text boxes into its
' DataInizio and DataFine. Report branches drop and recreate a view, or for choices 9, 10 and 11
' fill a temp table row by row, before calling AccessReport. Load pre-fills the range, and
' pressing Enter in either box normalises the date through Formatta_data, stores it in DateContab
' and moves focus on. Every SQL text is built in the shared VariabiliComuni.sql, so each branch
' overwrites whatever that variable held before.
Imports System.Data.SqlClient
Imports ADODB
''' <summary>
''' The form keeps little state of its own: connections (cn, cn_temp), recordsets (rrcd0, rrcd1) and
''' the selected choice all come from shared module variables, so their state before and after a
''' click matters.
''' </summary>
Friend Class Scegli_date
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Shared by both KeyPress handlers. It is passed to Formatta_data and read straight after the
    ''' call to decide whether the typed date is accepted or the box is reselected for another try.
    ''' </summary>
    Dim valida As Boolean

    ''' <summary>
    ''' Field initialiser, so CreateCommand on cs runs while the form instance is constructed; cs
    ''' must already be non-null at that moment or constructing the form fails.
    ''' </summary>
    Dim Command As SqlCommand = cs.CreateCommand
    ''' <summary>
    ''' Holds the TrovaVIEW result captured before a view is dropped; once the view has been
    ''' recreated it decides whether RefreshLinks is called.
    ''' </summary>
    Dim Risultato As Boolean
    ''' <summary>
    ''' Running progress total; the bar shows CInt(PP). It is reset to 0 before the copy loop and
    ''' also whenever the next step would pass the bar's Maximum.
    ''' </summary>
    Dim PP As Double
    ''' <summary>
    ''' Progress step per copied row: ProgressBar1.Maximum divided by the number of rows read for
    ''' certificates (choices 9 to 11).
    ''' </summary>
    Dim P As Double
    ''' <summary>
    ''' Confirm button. After validating both boxes it dispatches on VariabiliComuni.Id_Scelta. Any
    ''' error after an On Error GoTo Errore lands on the Errore label, which shows the message and
    ''' resumes at the next statement, so a failed step does not stop the rest of the branch.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        '///verifica che non ci siano date vuote
        If Not IsDate(Datainizio.Text) Then
            Datainizio.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(Datainizio.Text) Then
            Datainizio.Focus()
            Exit Sub
        End If

        If Not IsDate(Datafine.Text) Then
            Datafine.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(Datafine.Text) Then
            Datafine.Focus()
            Exit Sub
        End If
        ' The busy cursor is set before the branches; the common exit near the end restores
        ' Default, but a branch that leaves through Exit Sub skips that reset.
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        Dim dataa As Date
        Dim i As Integer
        ' Checked before any numeric comparison, so an Id_Scelta that fails the IsNothing.IsNt
        ' test takes this branch and never reaches the comparisons below.
        If IsNothing.IsNt(VariabiliComuni.Id_Scelta) Then
            ReplForm("MovimentiFiltri_pd")
            ' The dates are copied after ReplForm and before Me.Close; the My.Forms default
            ' instance is created on first access, so writing to its text boxes works even if
            ' ReplForm has not shown it yet.
            My.Forms.MovimentiFiltri_Pd.DataInizio.Text = Datainizio.Text
            My.Forms.MovimentiFiltri_Pd.DataFine.Text = Datafine.Text
            Me.Close()
        ElseIf VariabiliComuni.Id_Scelta = 39 Then
            Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            ReplForm("movimentiBadge_filtra")
            My.Forms.MovimentiBadge_filtra.DataInizio.Text = Datainizio.Text
            My.Forms.MovimentiBadge_filtra.DataFine.Text = Datafine.Text
            Me.Close()
            Me.Cursor = System.Windows.Forms.Cursors.Default
        ElseIf VariabiliComuni.Id_Scelta = 22 Then
            Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            ReplForm("movimenti_Ripartizione2")
            My.Forms.Movimenti_Ripartizione2.DataInizio.Text = Datainizio.Text
            My.Forms.Movimenti_Ripartizione2.DataFine.Text = Datafine.Text
            Me.Close()
            Me.Cursor = System.Windows.Forms.Cursors.Default
        ElseIf VariabiliComuni.Id_Scelta = 49 Then
            Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            ReplForm("movimenti_contoImport")
            My.Forms.Movimenti_contoImport.DataInizio.Text = Datainizio.Text
            My.Forms.Movimenti_contoImport.DataFine.Text = Datafine.Text
            Me.Close()
            Me.Cursor = System.Windows.Forms.Cursors.Default
        ElseIf VariabiliComuni.Id_Scelta = 47 Then
            Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            ReplForm("movimenti_contoExtra")
            My.Forms.Movimenti_contoExtra.DataInizio.Text = Datainizio.Text
            My.Forms.Movimenti_contoExtra.DataFine.Text = Datafine.Text
            Me.Close()
            Me.Cursor = System.Windows.Forms.Cursors.Default
        ElseIf VariabiliComuni.Id_Scelta = 1 Then
            ' TOP 100 PERCENT is needed because SQL Server refuses an ORDER BY inside a view
            ' definition unless the SELECT has TOP; without it the create view below would fail.
            VariabiliComuni.sql = "select TOP 100 PERCENT"
            VariabiliComuni.sql &= vbCrLf & "  progetti.ID, "
            VariabiliComuni.sql &= vbCrLf & "  progetti.IDfinanziatore, "
            VariabiliComuni.sql &= vbCrLf & "  progetti.titolobreve, "
            VariabiliComuni.sql &= vbCrLf & "  progettitermine.IDstato, "
            VariabiliComuni.sql &= vbCrLf & "  progetti.IdDateStart, "
            VariabiliComuni.sql &= vbCrLf & "  progetti.IdDateProroga, "
            VariabiliComuni.sql &= vbCrLf & "  progetti.IdDateEnd, "
            VariabiliComuni.sql &= vbCrLf & "  progetti.Infoeuro,"
            VariabiliComuni.sql &= vbCrLf & "  progetti.quotaong,"
            VariabiliComuni.sql &= vbCrLf & "  progettitermine.Giorni, "
            VariabiliComuni.sql &= vbCrLf & "  progettitermine.Audit, "
            VariabiliComuni.sql &= vbCrLf & "  progettitermine.dataAudit, "
            VariabiliComuni.sql &= vbCrLf & "  progettitermine.UltimoReport,"
            VariabiliComuni.sql &= vbCrLf & "  progettitermine.dataRendiconto , "
            VariabiliComuni.sql &= vbCrLf & "  datereport.IdData, "
            VariabiliComuni.sql &= vbCrLf & "  datereport.KindOfReport,"
            VariabiliComuni.sql &= vbCrLf & "  datereport.Periodo"
            VariabiliComuni.sql &= vbCrLf & "  FROM "
            ' Inner joins on ID: a project appears only if it has rows in both progettitermine and
            ' datereport, and it appears once per matching datereport row.
            VariabiliComuni.sql &= vbCrLf & "  progetti INNER JOIN"
            VariabiliComuni.sql &= vbCrLf & "  progettitermine ON progetti.ID = progettitermine.ID "
            VariabiliComuni.sql &= vbCrLf & "  INNER JOIN"
            VariabiliComuni.sql &= vbCrLf & "  datereport ON progetti.ID = datereport.ID"
            VariabiliComuni.sql &= vbCrLf & "  where    "
            VariabiliComuni.sql &= vbCrLf & "  datereport.IdData between "
            ' CDate is safe here because both boxes passed IsDate above; StringaData turns each
            ' Date into the literal spliced into the BETWEEN.
            dataa = CDate(Datainizio.Text)
            VariabiliComuni.sql &= StringaData(dataa)
            dataa = CDate(Datafine.Text)
            VariabiliComuni.sql &= vbCrLf & "  and    "
            VariabiliComuni.sql &= StringaData(dataa)
            ' Only datereport rows whose kindofreport is exactly 'Report' are kept.
            VariabiliComuni.sql &= vbCrLf & "  and  kindofreport ='Report'  "
            VariabiliComuni.sql &= vbCrLf & "  order by "
            VariabiliComuni.sql &= vbCrLf & "  datereport.IdData"
            ' Resume Next stays active for the rest of this branch: if the view does not exist the
            ' drop fails silently, and a failing create is silently skipped as well, so the report
            ' may then open over an old or missing view.
            On Error Resume Next
            EseguiSqlComm("drop view ScadenzeInterimProgetti ")
            On Error Resume Next
            EseguiSqlComm("create view [ScadenzeInterimProgetti] as (" & VariabiliComuni.sql & ")")
            ' Unlike the other report branches, this one calls RefreshLinks on every run without
            ' checking TrovaVIEW first.
            RefreshLinks()
            Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            AccessReport(VariabiliComuni.Percorso_db, "NoteDiDebitoEmesse", 2)
            Me.Cursor = System.Windows.Forms.Cursors.Default
        ElseIf VariabiliComuni.Id_Scelta = 2 Then
            Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            ReplForm("MovimentiFiltri_pd")
            My.Forms.MovimentiFiltri_Pd.DataInizio.Text = Datainizio.Text
            My.Forms.MovimentiFiltri_Pd.DataFine.Text = Datafine.Text
            Me.Close()
            Me.Cursor = System.Windows.Forms.Cursors.Default
        ElseIf VariabiliComuni.Id_Scelta = 24 Then
            Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            ' In this branch VariabiliComuni.sql holds the project id as text rather than a query,
            ' and it is set before ReplForm opens the next form.
            VariabiliComuni.sql = CStr(VariabiliComuni.Id_Progetto)
            ReplForm("MovimentiFiltri_pd")
            My.Forms.MovimentiFiltri_Pd.DataInizio.Text = Datainizio.Text
            My.Forms.MovimentiFiltri_Pd.DataFine.Text = Datafine.Text
            Me.Close()
            Me.Cursor = System.Windows.Forms.Cursors.Default
        ElseIf VariabiliComuni.Id_Scelta = 34 Then
            Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            VariabiliComuni.sql = CStr(VariabiliComuni.Id_Progetto)
            ReplForm("MovimentiFiltri_pd")
            My.Forms.MovimentiFiltri_Pd.DataInizio.Text = Datainizio.Text
            My.Forms.MovimentiFiltri_Pd.DataFine.Text = Datafine.Text
            Me.Close()
            Me.Cursor = System.Windows.Forms.Cursors.Default
        ElseIf VariabiliComuni.Id_Scelta = 25 Then
            Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            ReplForm("MovimentiFiltri_pd")
            My.Forms.MovimentiFiltri_Pd.DataInizio.Text = Datainizio.Text
            My.Forms.MovimentiFiltri_Pd.DataFine.Text = Datafine.Text
            Me.Close()
            Me.Cursor = System.Windows.Forms.Cursors.Default
        ElseIf VariabiliComuni.Id_Scelta = 3 Or VariabiliComuni.Id_Scelta = 99 Then
            ' Users without AB_Progetta get Movimenti_Mae instead of the filter form, and the
            ' handler returns from inside this branch.
            If Not AbilitazioneUtente.AB_Progetta Then
                ReplForm("Movimenti_Mae")
                My.Forms.Movimenti_Mae.DataInizio.Text = Datainizio.Text
                My.Forms.Movimenti_Mae.DataFine.Text = Datafine.Text
                Me.Close()
                ' When Id_Progetto fails the IsNothing.IsNt check, S_budget on Movimenti_Mae is
                ' set to zero formatted with two decimals ("0.00" or "0,00" depending on the
                ' locale).
                If Not IsNothing.IsNt(VariabiliComuni.Id_Progetto) Then
                    My.Forms.Movimenti_Mae.S_budget.Text = FormatNumber(0, 2)
                End If
                Exit Sub
            End If
            ReplForm("MovimentiFiltri_pd")
            My.Forms.MovimentiFiltri_Pd.DataInizio.Text = Datainizio.Text
            My.Forms.MovimentiFiltri_Pd.DataFine.Text = Datafine.Text
            Me.Close()
            Me.Cursor = System.Windows.Forms.Cursors.Default
        ElseIf VariabiliComuni.Id_Scelta = 4 Then
            Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            ' Id_Progetto is cleared to 0 before the filter form opens; choice 44 below does the
            ' same.
            VariabiliComuni.Id_Progetto = 0
            ReplForm("MovimentiFiltri_pd")
            My.Forms.MovimentiFiltri_Pd.DataInizio.Text = Datainizio.Text
            My.Forms.MovimentiFiltri_Pd.DataFine.Text = Datafine.Text
            Me.Close()
            Me.Cursor = System.Windows.Forms.Cursors.Default
        ElseIf VariabiliComuni.Id_Scelta = 44 Then
            Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            VariabiliComuni.Id_Progetto = 0
            ReplForm("MovimentiFiltri_pd")
            My.Forms.MovimentiFiltri_Pd.DataInizio.Text = Datainizio.Text
            My.Forms.MovimentiFiltri_Pd.DataFine.Text = Datafine.Text
            Me.Close()
            Me.Cursor = System.Windows.Forms.Cursors.Default
        ElseIf VariabiliComuni.Id_Scelta = 5 Then
            Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            ReplForm("MovimentiFiltri_pd")
            My.Forms.MovimentiFiltri_Pd.DataInizio.Text = Datainizio.Text
            My.Forms.MovimentiFiltri_Pd.DataFine.Text = Datafine.Text
            Me.Close()
            Me.Cursor = System.Windows.Forms.Cursors.Default
        ElseIf VariabiliComuni.Id_Scelta = 7 Or VariabiliComuni.Id_Scelta = 73 Then
            Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            ' TrovaVIEW is asked before the drop, so Risultato records whether the Certificazione
            ' view existed before this run; that answer is used after the create.
            Risultato = False
            Risultato = TrovaVIEW("Certificazione")
            ' Resume Next covers only the drop, so a missing view is ignored; the handler then
            ' switches back to Errore for the create.
            On Error Resume Next
            VariabiliComuni.sql = "drop view Certificazione "
            EseguiSqlComm(VariabiliComuni.sql)
            On Error GoTo Errore
            ModuleTraduzioni.ITA = "Vuoi solo la stampa dei residenti in Italia?"
            ModuleTraduzioni.ENG = "You want to print only residents in Italy?"
            ModuleTraduzioni.ESP = "Usted desea imprimir sólo los residentes en Italia?"
            ModuleTraduzioni.POR = "Você quer imprimir apenas os residentes na Itália?"
            ModuleTraduzioni.FRA = "Vous voulez imprimer seulement les résidents en Italie?"
            ' YesNoCancel with the second button as default, so No is preselected. Cancel returns
            ' 2 and ends the handler after the old view has already been dropped. Yes returns 6
            ' and adds the contatti idstato = 1 filter below; No builds the view without that
            ' filter.
            i = MsgBox(S_Ask(), MsgBoxStyle.YesNoCancel Or MsgBoxStyle.DefaultButton2)
            If i = 2 Then
                Exit Sub
            End If
            VariabiliComuni.sql = "create view Certificazione as ("
            VariabiliComuni.sql &= vbCrLf & " SELECT     "
            ' One row per group of contact, report date, transaction, office, description and
            ' project. Donazione is computed per transaction, not per row.
            VariabiliComuni.sql &= vbCrLf & " IDContatto, "
            VariabiliComuni.sql &= vbCrLf & " cast(( "
            ' Correlated subquery: it sums EuroPrelievi minus EuroDepositi over every line of the
            ' same transaction (same NumeroTransazione and idsede) posted to an account whose
            ' IdMastro is 1 or 4, then casts the sum to decimal(18,2). Example: for lines of 0/100
            ' and 0/20 on such accounts, the sum is (0-100)+(0-20) = -120.00.
            VariabiliComuni.sql &= vbCrLf & "  select SUM(EuroPrelievi - EuroDepositi)as exprr1 "
            VariabiliComuni.sql &= vbCrLf & "  FROM partitadoppia as z  INNER JOIN"
            VariabiliComuni.sql &= vbCrLf & "  conti"
            VariabiliComuni.sql &= vbCrLf & "  ON conti.IdConto = z.IDConto "
            ' The outer partitadoppia is referenced by its table name, while the inner copies use
            ' the aliases z and P; this is how each subquery is tied to the current outer row.
            VariabiliComuni.sql &= vbCrLf & "  where (partitadoppia.NumeroTransazione =z.numerotransazione) "
            VariabiliComuni.sql &= vbCrLf & "  and (partitadoppia.idsede = z.idsede)"
            VariabiliComuni.sql &= vbCrLf & "  and (conti.IdMastro = 1 or conti.IdMastro = 4) "
            VariabiliComuni.sql &= vbCrLf & "  )"
            VariabiliComuni.sql &= vbCrLf & "  AS decimal(18, 2)) "
            VariabiliComuni.sql &= vbCrLf & " As Donazione,"
            VariabiliComuni.sql &= vbCrLf & " DataReport as datatransazione, "
            VariabiliComuni.sql &= vbCrLf & " NumeroTransazione, "
            VariabiliComuni.sql &= vbCrLf & " idsede, "
            VariabiliComuni.sql &= vbCrLf & " Description, "
            VariabiliComuni.sql &= vbCrLf & " idprogettorendiconto"
            VariabiliComuni.sql &= vbCrLf & " From partitadoppia"
            ' A transaction qualifies only if at least one of its lines posts to an IdMastro 1
            ' account whose idgruppi starts with 'A.1.'; the N prefix makes the pattern a Unicode
            ' literal.
            VariabiliComuni.sql &= vbCrLf & " Where Exists"
            VariabiliComuni.sql &= vbCrLf & " (SELECT     conti.idgruppi, conti.IdMastro"
            VariabiliComuni.sql &= vbCrLf & "  FROM partitadoppia as P  INNER JOIN"
            VariabiliComuni.sql &= vbCrLf & "  conti"
            VariabiliComuni.sql &= vbCrLf & "  ON conti.IdConto = p.IDConto "
            VariabiliComuni.sql &= vbCrLf & "  where (partitadoppia.NumeroTransazione =P.numerotransazione) "
            VariabiliComuni.sql &= vbCrLf & "  and (partitadoppia.idsede = p.idsede)"
            VariabiliComuni.sql &= vbCrLf & "  and      (conti.IdMastro = 1) "
            VariabiliComuni.sql &= vbCrLf & "  AND (conti.idgruppi  like N'A.1.%' ))"
            ' Only deposit lines (eurodepositi > 0) that carry a contact (idcontatto > 0) become
            ' rows of the view.
            VariabiliComuni.sql &= vbCrLf & " and partitadoppia.eurodepositi > 0 and partitadoppia.idcontatto > 0"
            If i = 6 Then
                VariabiliComuni.sql &= vbCrLf & " and Exists"
                VariabiliComuni.sql &= vbCrLf & " (SELECT     c.idstato"
                VariabiliComuni.sql &= vbCrLf & "  FROM contatti C"
                VariabiliComuni.sql &= vbCrLf & "  where (partitadoppia.idcontatto =c.idcontatto) "
                VariabiliComuni.sql &= vbCrLf & "  and (c.idstato = 1))"
            End If
            VariabiliComuni.sql &= vbCrLf & " GROUP BY "
            VariabiliComuni.sql &= vbCrLf & " IDContatto, "
            VariabiliComuni.sql &= vbCrLf & " DataReport, "
            VariabiliComuni.sql &= vbCrLf & " NumeroTransazione, "
            VariabiliComuni.sql &= vbCrLf & " idsede, "
            VariabiliComuni.sql &= vbCrLf & " Description, "
            VariabiliComuni.sql &= vbCrLf & " idprogettorendiconto"
            VariabiliComuni.sql &= vbCrLf & " HAVING      "
            ' The date range is applied in HAVING on the grouped DataReport column; because
            ' DataReport is a grouping column, this keeps the same rows a WHERE filter would.
            VariabiliComuni.sql &= vbCrLf & " (DataReport BETWEEN "
            VariabiliComuni.sql &= StringaData(CDate(Datainizio.Text))
            VariabiliComuni.sql &= vbCrLf & " AND "
            VariabiliComuni.sql &= StringaData(CDate(Datafine.Text))
            VariabiliComuni.sql &= vbCrLf & " )  "
            VariabiliComuni.sql &= vbCrLf & " )"
            On Error GoTo Errore
            EseguiSqlComm(VariabiliComuni.sql)
            ' RefreshLinks runs only when TrovaVIEW reported False before the drop. If the view
            ' existed, its links are left as they were.
            If Not Risultato Then
                RefreshLinks()
            End If
            Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            ' Choice 7 prints the report certificazioni and choice 73 prints certificazioni1; both
            ' read from Npw_personalizzate.mdb in the temp folder, not from Percorso_db.
            If VariabiliComuni.Id_Scelta = 7 Then
                AccessReport(VariabiliComuni.NomeFolderTemp & "\Npw_personalizzate.mdb", "certificazioni", 2)
            Else
                AccessReport(VariabiliComuni.NomeFolderTemp & "\Npw_personalizzate.mdb", "certificazioni1", 2)
            End If
        ElseIf VariabiliComuni.Id_Scelta = 71 Then
            Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            Risultato = False
            Risultato = TrovaVIEW("Certificazione")
            On Error Resume Next
            VariabiliComuni.sql = "drop view Certificazione "
            EseguiSqlComm(VariabiliComuni.sql)
            On Error GoTo Errore
            ' Same view as choices 7 and 73, with three differences: it joins contatti, it keeps
            ' the column name DataReport instead of the alias datatransazione, and it adds a
            ' mailing-selection filter. There is also no Italy question here.
            VariabiliComuni.sql = "create view Certificazione as ("
            VariabiliComuni.sql &= vbCrLf & " SELECT     "
            ' IDContatto is qualified with partitadoppia because contatti also has an idcontatto
            ' column after the join; an unqualified name would be ambiguous.
            VariabiliComuni.sql &= vbCrLf & " partitadoppia.IDContatto, "
            VariabiliComuni.sql &= vbCrLf & " cast(( "
            VariabiliComuni.sql &= vbCrLf & "  select SUM(EuroPrelievi - EuroDepositi)as exprr1 "
            VariabiliComuni.sql &= vbCrLf & "  FROM partitadoppia as z  INNER JOIN"
            VariabiliComuni.sql &= vbCrLf & "  conti"
            VariabiliComuni.sql &= vbCrLf & "  ON conti.IdConto = z.IDConto "
            VariabiliComuni.sql &= vbCrLf & "  where (partitadoppia.NumeroTransazione =z.numerotransazione) "
            VariabiliComuni.sql &= vbCrLf & "  and (partitadoppia.idsede = z.idsede)"
            VariabiliComuni.sql &= vbCrLf & "  and (conti.IdMastro = 1 or conti.IdMastro = 4) "
            VariabiliComuni.sql &= vbCrLf & "  )"
            VariabiliComuni.sql &= vbCrLf & "  AS decimal(18, 2)) "
            VariabiliComuni.sql &= vbCrLf & " As Donazione,"
            VariabiliComuni.sql &= vbCrLf & " DataReport, "
            VariabiliComuni.sql &= vbCrLf & " NumeroTransazione, "
            VariabiliComuni.sql &= vbCrLf & " partitadoppia.idsede, "
            VariabiliComuni.sql &= vbCrLf & " Description, "
            VariabiliComuni.sql &= vbCrLf & " idprogettorendiconto"
            VariabiliComuni.sql &= vbCrLf & " From partitadoppia inner join contatti on contatti.idcontatto = partitadoppia.idcontatto"
            VariabiliComuni.sql &= vbCrLf & " Where Exists"
            VariabiliComuni.sql &= vbCrLf & " (SELECT     conti.idgruppi, conti.IdMastro"
            VariabiliComuni.sql &= vbCrLf & "  FROM partitadoppia as P  INNER JOIN"
            VariabiliComuni.sql &= vbCrLf & "  conti"
            VariabiliComuni.sql &= vbCrLf & "  ON conti.IdConto = p.IDConto "
            VariabiliComuni.sql &= vbCrLf & "  where (partitadoppia.NumeroTransazione =P.numerotransazione) "
            VariabiliComuni.sql &= vbCrLf & "  and (partitadoppia.idsede = p.idsede)"
            VariabiliComuni.sql &= vbCrLf & "  and      (conti.IdMastro = 1) "
            VariabiliComuni.sql &= vbCrLf & "  AND (conti.idgruppi  like N'A.1.%' ))"
            VariabiliComuni.sql &= vbCrLf & " and partitadoppia.eurodepositi > 0 and partitadoppia.idcontatto > 0"
            ' Keeps only contacts that, through Donatori.idautonumber, have a DonatoriMailing row
            ' with seleziona = 1. If nobody is selected, the view is empty.
            VariabiliComuni.sql &= vbCrLf & " and Exists (select donatori.idcontatto from donatorimailing "
            VariabiliComuni.sql &= vbCrLf & " inner join  Donatori ON Donatori.idautonumber = DonatoriMailing.idContatto"
            VariabiliComuni.sql &= vbCrLf & " where Donatori.idcontatto = partitadoppia.idContatto and DonatoriMailing.seleziona = 1)"
            VariabiliComuni.sql &= vbCrLf & " GROUP BY "
            VariabiliComuni.sql &= vbCrLf & " partitadoppia.IDContatto, "
            VariabiliComuni.sql &= vbCrLf & " DataReport, "
            VariabiliComuni.sql &= vbCrLf & " NumeroTransazione, "
            VariabiliComuni.sql &= vbCrLf & " partitadoppia.idsede, "
            VariabiliComuni.sql &= vbCrLf & " Description, "
            VariabiliComuni.sql &= vbCrLf & " idprogettorendiconto"
            VariabiliComuni.sql &= vbCrLf & " HAVING      "
            VariabiliComuni.sql &= vbCrLf & " (DataReport BETWEEN "
            VariabiliComuni.sql &= StringaData(CDate(Datainizio.Text))
            VariabiliComuni.sql &= vbCrLf & " AND "
            VariabiliComuni.sql &= StringaData(CDate(Datafine.Text))
            VariabiliComuni.sql &= vbCrLf & " )  "
            VariabiliComuni.sql &= vbCrLf & " )"
            On Error GoTo Errore
            EseguiSqlComm(VariabiliComuni.sql)
            If Not Risultato Then
                RefreshLinks()
            End If
            AccessReport(VariabiliComuni.NomeFolderTemp & "\Npw_personalizzate.mdb", "certificazioni", 2)
            Me.Cursor = System.Windows.Forms.Cursors.Default
        ElseIf VariabiliComuni.Id_Scelta = 8 Or VariabiliComuni.Id_Scelta = 12 Or VariabiliComuni.Id_Scelta = 13 Then
            Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            Risultato = False
            ' One view, EstrazioneF24, serves choices 8, 12 and 13; the choice only changes the
            ' contact filter and the report that is opened at the end.
            Risultato = TrovaVIEW("EstrazioneF24")
            On Error Resume Next
            VariabiliComuni.sql = "drop view EstrazioneF24 "
            EseguiSqlComm(VariabiliComuni.sql)
            On Error GoTo Errore
            VariabiliComuni.sql = "create view EstrazioneF24 as ("
            VariabiliComuni.sql &= vbCrLf & " SELECT"
            ' The start and end dates become constant columns of the view, so the report can print
            ' the chosen period without being given parameters.
            VariabiliComuni.sql = VariabiliComuni.sql & StringaData(CDate(Datainizio.Text)) & " As DataInizio,"
            VariabiliComuni.sql = VariabiliComuni.sql & StringaData(CDate(Datafine.Text)) & " As Datafine,"
            VariabiliComuni.sql &= vbCrLf & " GruppiCogeRiclCee.IdCodice, "
            VariabiliComuni.sql &= vbCrLf & " GruppiCogeRiclCee.Conto, "
            VariabiliComuni.sql &= vbCrLf & " GruppiCogeRiclCee.IDMacroContiCoge, "
            VariabiliComuni.sql &= vbCrLf & " gruppicoge.Dettagli,"
            VariabiliComuni.sql &= vbCrLf & " partitadoppia.NumeroTransazione, "
            VariabiliComuni.sql &= vbCrLf & " partitadoppia.DataTransazione, "
            VariabiliComuni.sql &= vbCrLf & " partitadoppia.description, "
            VariabiliComuni.sql &= vbCrLf & " cast(partitadoppia.EuroDepositi  AS decimal(18, 2) ) as eurodepositi, "
            VariabiliComuni.sql &= vbCrLf & " cast(partitadoppia.EuroPrelievi  AS decimal(18, 2) ) as EuroPrelievi, "
            VariabiliComuni.sql &= vbCrLf & " partitadoppia.idprogettorendiconto"
            VariabiliComuni.sql &= vbCrLf & " FROM         "
            VariabiliComuni.sql &= vbCrLf & " GruppiCogeRiclCee "
            ' The join uses both the code and the macro account: IdCodice must match
            ' gruppicoge.IdGruppi, and IDMacroContiCoge must match IDMacro.
            VariabiliComuni.sql &= vbCrLf & " INNER JOIN gruppicoge ON GruppiCogeRiclCee.IdCodice = gruppicoge.IdGruppi "
            VariabiliComuni.sql &= vbCrLf & " AND GruppiCogeRiclCee.IDMacroContiCoge = gruppicoge.IDMacro "
            VariabiliComuni.sql &= vbCrLf & " INNER JOIN"
            VariabiliComuni.sql &= vbCrLf & " partitadoppia ON gruppicoge.IDGruppo = partitadoppia.idgruppo"
            VariabiliComuni.sql &= vbCrLf & " WHERE     "
            ' Keeps lines in macro account 2 whose code starts with D.XI or D.XII, and only
            ' accounts with Number1 greater than 0.
            VariabiliComuni.sql &= vbCrLf & " (GruppiCogeRiclCee.IDMacroContiCoge = 2) "
            VariabiliComuni.sql &= vbCrLf & " AND (GruppiCogeRiclCee.IdCodice LIKE N'D.XI%' OR"
            VariabiliComuni.sql &= vbCrLf & " GruppiCogeRiclCee.IdCodice LIKE N'D.XII%') "
            VariabiliComuni.sql &= vbCrLf & " AND (gruppicoge.Number1 > 0)"
            ' Choices 8 and 12 keep only transactions that have at least one line with a contact.
            ' Choice 13 skips this filter and includes every matching line.
            If Not VariabiliComuni.Id_Scelta = 13 Then
                VariabiliComuni.sql &= vbCrLf & " AND EXISTS"
                VariabiliComuni.sql &= vbCrLf & " (SELECT     idcontatto"
                VariabiliComuni.sql &= vbCrLf & " FROM          partitadoppia M"
                VariabiliComuni.sql &= vbCrLf & " WHERE      "
                VariabiliComuni.sql &= vbCrLf & " m.idcontatto > 0 "
                VariabiliComuni.sql &= vbCrLf & " AND partitadoppia.numerotransazione = M.numerotransazione AND Partitadoppia.idsede = M.idsede)"
            End If
            ' Unlike the certificate views, the date range here filters the line's own
            ' DataTransazione in the WHERE clause.
            VariabiliComuni.sql &= vbCrLf & " and      "
            VariabiliComuni.sql &= vbCrLf & " (partitadoppia.DataTransazione BETWEEN "
            VariabiliComuni.sql &= StringaData(CDate(Datainizio.Text))
            VariabiliComuni.sql &= vbCrLf & " AND "
            VariabiliComuni.sql &= StringaData(CDate(Datafine.Text))
            VariabiliComuni.sql &= vbCrLf & " )"
            VariabiliComuni.sql &= vbCrLf & " )"
            EseguiSqlComm(VariabiliComuni.sql)
            If Not Risultato Then
                RefreshLinks()
            End If
            ' Exactly one of the three reports runs, because the branch is entered only for 8, 12
            ' or 13.
            If VariabiliComuni.Id_Scelta = 8 Then
                AccessReport(VariabiliComuni.Percorso_db, "F24", 2)
            End If
            If VariabiliComuni.Id_Scelta = 12 Then
                AccessReport(VariabiliComuni.Percorso_db, "F24Mensile", 2)
            End If
            If VariabiliComuni.Id_Scelta = 13 Then
                AccessReport(VariabiliComuni.Percorso_db, "F24MensileDettaglio", 2)
            End If
            Me.Cursor = System.Windows.Forms.Cursors.Default
        ElseIf VariabiliComuni.Id_Scelta = 14 Then
            Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            Risultato = False
            Risultato = TrovaVIEW("EstrazioneF24Loco")
            On Error Resume Next
            VariabiliComuni.sql = "drop view EstrazioneF24Loco "
            EseguiSqlComm(VariabiliComuni.sql)
            On Error GoTo Errore
            ' A variant of EstrazioneF24 without the contact filter. It adds the currency
            ' (IdValuta), the amounts in both original and euro columns, and idsedecompetenza.
            VariabiliComuni.sql = "create view EstrazioneF24Loco as ("
            VariabiliComuni.sql &= vbCrLf & " SELECT"
            VariabiliComuni.sql = VariabiliComuni.sql & StringaData(CDate(Datainizio.Text)) & " As DataInizio,"
            VariabiliComuni.sql = VariabiliComuni.sql & StringaData(CDate(Datafine.Text)) & " As Datafine,"
            VariabiliComuni.sql &= vbCrLf & " partitadoppia.IdValuta, "
            VariabiliComuni.sql &= vbCrLf & " GruppiCogeRiclCee.IdCodice, "
            VariabiliComuni.sql &= vbCrLf & " GruppiCogeRiclCee.Conto, "
            VariabiliComuni.sql &= vbCrLf & " GruppiCogeRiclCee.IDMacroContiCoge, "
            VariabiliComuni.sql &= vbCrLf & " gruppicoge.Dettagli,"
            VariabiliComuni.sql &= vbCrLf & " partitadoppia.NumeroTransazione, "
            VariabiliComuni.sql &= vbCrLf & " partitadoppia.DataTransazione, "
            VariabiliComuni.sql &= vbCrLf & " partitadoppia.description, "
            VariabiliComuni.sql &= vbCrLf & " cast(partitadoppia.ImportoDepositi  AS decimal(18, 2) ) as ImportoDepositi, "
            VariabiliComuni.sql &= vbCrLf & " cast(partitadoppia.ImportoPrelievi  AS decimal(18, 2) ) as ImportoPrelievi, "
            VariabiliComuni.sql &= vbCrLf & " cast(partitadoppia.EuroDepositi  AS decimal(18, 2) ) as eurodepositi, "
            VariabiliComuni.sql &= vbCrLf & " cast(partitadoppia.EuroPrelievi  AS decimal(18, 2) ) as EuroPrelievi, "
            VariabiliComuni.sql &= vbCrLf & " partitadoppia.idsedecompetenza,"
            VariabiliComuni.sql &= vbCrLf & " partitadoppia.idprogettorendiconto"
            VariabiliComuni.sql &= vbCrLf & " FROM         "
            VariabiliComuni.sql &= vbCrLf & " GruppiCogeRiclCee "
            VariabiliComuni.sql &= vbCrLf & " INNER JOIN gruppicoge ON GruppiCogeRiclCee.IdCodice = gruppicoge.IdGruppi "
            VariabiliComuni.sql &= vbCrLf & " AND GruppiCogeRiclCee.IDMacroContiCoge = gruppicoge.IDMacro "
            VariabiliComuni.sql &= vbCrLf & " INNER JOIN"
            VariabiliComuni.sql &= vbCrLf & " partitadoppia ON gruppicoge.IDGruppo = partitadoppia.idgruppo"
            VariabiliComuni.sql &= vbCrLf & " WHERE     "
            VariabiliComuni.sql &= vbCrLf & " (GruppiCogeRiclCee.IDMacroContiCoge = 2) "
            VariabiliComuni.sql &= vbCrLf & " AND (GruppiCogeRiclCee.IdCodice LIKE N'D.XI%' OR"
            VariabiliComuni.sql &= vbCrLf & " GruppiCogeRiclCee.IdCodice LIKE N'D.XII%') "
            VariabiliComuni.sql &= vbCrLf & " AND (gruppicoge.Number1 > 0)"
            VariabiliComuni.sql &= vbCrLf & " and      "
            VariabiliComuni.sql &= vbCrLf & " (partitadoppia.DataTransazione BETWEEN "
            VariabiliComuni.sql &= StringaData(CDate(Datainizio.Text))
            VariabiliComuni.sql &= vbCrLf & " AND "
            VariabiliComuni.sql &= StringaData(CDate(Datafine.Text))
            VariabiliComuni.sql &= vbCrLf & " )"
            VariabiliComuni.sql &= vbCrLf & " )"
            EseguiSqlComm(VariabiliComuni.sql)
            If Not Risultato Then
                RefreshLinks()
            End If
            If VariabiliComuni.Id_Scelta = 14 Then
                AccessReport(VariabiliComuni.Percorso_db, "F24Loco", 2)
            End If
            Me.Cursor = System.Windows.Forms.Cursors.Default
        ElseIf VariabiliComuni.Id_Scelta = 9 Or VariabiliComuni.Id_Scelta = 10 Or VariabiliComuni.Id_Scelta = 11 Then
            ' These checks repeat the IsDate test done at the top; they pass IsNothing.IsNt the
            ' text box controls themselves rather than their Text.
            If Not IsDate(Datainizio.Text) Then
                Exit Sub
            End If
            If Not IsDate(Datafine.Text) Then
                Exit Sub
            End If
            If IsNothing.IsNt(Datainizio) Then
                Exit Sub
            End If
            If IsNothing.IsNt(Datafine) Then
                Exit Sub
            End If
            ' Existing recordsets are closed before rrcd0 and rrcd1 are reopened below.
            ' Apri_SCTemp is called before any statement that goes through EseguiSqlCommTmp or
            ' cn_temp.
            Close_rrcd()
            Apri_SCTemp()
            ' Resume Next covers dropping the temp table, so a missing table is ignored on the
            ' first run; the table is then rebuilt empty each time.
            On Error Resume Next
            VariabiliComuni.sql = "drop table CertificatiEstrazioneF24 "
            EseguiSqlCommTmp(VariabiliComuni.sql)
            VariabiliComuni.sql = "create Table CertificatiEstrazioneF24  ("
            ' Every amount column is NOT NULL with a default of 0, so an amount the loop does not
            ' set is stored as 0.
            VariabiliComuni.sql &= vbCrLf & " idautonumber int not null identity(1,1), "
            VariabiliComuni.sql &= vbCrLf & " DataInizio smalldatetime null,"
            VariabiliComuni.sql &= vbCrLf & " Datafine smalldatetime null,"
            VariabiliComuni.sql &= vbCrLf & " ImportoTotale decimal(18,2) not null default 0,"
            VariabiliComuni.sql &= vbCrLf & " idContatto int not null default 0,"
            VariabiliComuni.sql &= vbCrLf & " numerotransazione int not null default 0,"
            VariabiliComuni.sql &= vbCrLf & " idsede int not null default 0,"
            VariabiliComuni.sql &= vbCrLf & " DataTransazione smalldatetime null,"
            VariabiliComuni.sql &= vbCrLf & " DataPagamento smalldatetime null,"
            VariabiliComuni.sql &= vbCrLf & " ImportoErario decimal(18,2) not null default 0,"
            VariabiliComuni.sql &= vbCrLf & " ImportoPrevidenza decimal(18,2) not null default 0,"
            VariabiliComuni.sql &= vbCrLf & " ImportoIva decimal(18,2) not null default 0, "
            VariabiliComuni.sql &= vbCrLf & " Aliquota decimal(18,2) not null default 0, "
            VariabiliComuni.sql &= vbCrLf & " Descrizione nvarchar(255) null , "
            VariabiliComuni.sql &= vbCrLf & " ImportoCompensi decimal(18,2) not null default 0,"
            VariabiliComuni.sql &= vbCrLf & " ImportoOneriP decimal(18,2) not null default 0,"
            VariabiliComuni.sql &= vbCrLf & " ImportoQuiescenza decimal(18,2) not null default 0,"
            VariabiliComuni.sql &= vbCrLf & " ImportoAltriOneri decimal(18,2) not null default 0,"
            VariabiliComuni.sql &= vbCrLf & " ImportoRimborsi decimal(18,2) not null default 0 )"
            On Error GoTo Errore
            EseguiSqlCommTmp(VariabiliComuni.sql)
            ' This drop runs under the Errore handler. If EstrazioneRitenute does not exist, its
            ' message is shown and execution resumes with the create that follows.
            VariabiliComuni.sql = "drop view EstrazioneRitenute "
            EseguiSqlComm(VariabiliComuni.sql)
            ' EstrazioneRitenute lists each (NumeroTransazione, IdSede) pair once. It uses the
            ' same D.XI/D.XII, macro 2, Number1 and contact filters as EstrazioneF24, over the
            ' chosen DataTransazione range.
            VariabiliComuni.sql = "create view EstrazioneRitenute as ("
            VariabiliComuni.sql &= vbCrLf & " SELECT"
            VariabiliComuni.sql &= vbCrLf & " partitadoppia.NumeroTransazione, "
            VariabiliComuni.sql &= vbCrLf & " partitadoppia.IdSede"
            VariabiliComuni.sql &= vbCrLf & " FROM         "
            VariabiliComuni.sql &= vbCrLf & " partitadoppia "
            VariabiliComuni.sql &= vbCrLf & " INNER JOIN gruppicoge ON partitadoppia.Idgruppo = gruppicoge.IdGruppo "
            VariabiliComuni.sql &= vbCrLf & " WHERE     "
            VariabiliComuni.sql &= vbCrLf & " (gruppicoge.IDMacro = 2) "
            VariabiliComuni.sql &= vbCrLf & " AND (gruppicoge.Idgruppi LIKE N'D.XI%' OR"
            VariabiliComuni.sql &= vbCrLf & " gruppicoge.Idgruppi LIKE N'D.XII%') "
            VariabiliComuni.sql &= vbCrLf & " AND (gruppicoge.Number1 > 0)"
            VariabiliComuni.sql &= vbCrLf & " AND EXISTS"
            VariabiliComuni.sql &= vbCrLf & " (SELECT     idcontatto"
            VariabiliComuni.sql &= vbCrLf & " FROM          partitadoppia M"
            VariabiliComuni.sql &= vbCrLf & " WHERE      "
            VariabiliComuni.sql &= vbCrLf & " m.idcontatto > 0 "
            VariabiliComuni.sql &= vbCrLf & " AND partitadoppia.numerotransazione = M.numerotransazione AND Partitadoppia.idsede = M.idsede)"
            VariabiliComuni.sql &= vbCrLf & " and      "
            VariabiliComuni.sql &= vbCrLf & " (partitadoppia.DataTransazione BETWEEN "
            VariabiliComuni.sql &= StringaData(CDate(Datainizio.Text))
            VariabiliComuni.sql &= vbCrLf & " AND "
            VariabiliComuni.sql &= StringaData(CDate(Datafine.Text))
            VariabiliComuni.sql &= vbCrLf & " )"
            VariabiliComuni.sql &= vbCrLf & " group by"
            VariabiliComuni.sql &= vbCrLf & " partitadoppia.NumeroTransazione, "
            VariabiliComuni.sql &= vbCrLf & " partitadoppia.IdSede"
            VariabiliComuni.sql &= vbCrLf & " )"
            On Error GoTo Errore
            EseguiSqlComm(VariabiliComuni.sql)
            ' The query is built in two halves. sql starts as " SELECT". If the user answers Yes,
            ' the payroll select is added, ending in "Union SELECT". Either way, the recipient
            ' column list completes the last SELECT, so a No answer gives a single select over
            ' Percipientitesta.
            VariabiliComuni.sql = " SELECT"
            ModuleTraduzioni.ITA = "Vuoi comprendere le buste paga?"
            ModuleTraduzioni.ENG = "You want to include Payrolls?"
            ModuleTraduzioni.ESP = "Usted desea incluir Payrolls?"
            ModuleTraduzioni.POR = "Você deseja incluir folhas de pagamento?"
            ModuleTraduzioni.FRA = "Vous voulez inclure la rémunération?"
            If MsgBox(S_Ask(), MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                ' The payroll select and the recipient select return columns in the same order, so
                ' UNION lines them up by position. UNION also drops rows that are identical in
                ' every column.
                VariabiliComuni.sql &= vbCrLf & " bustetesta.IDContatto,"
                VariabiliComuni.sql &= vbCrLf & " bustetesta.IdBusta,"
                VariabiliComuni.sql &= vbCrLf & " bustetesta.Debito_Credito,"
                VariabiliComuni.sql &= vbCrLf & " bustetesta.DataBusta,"
                VariabiliComuni.sql &= vbCrLf & " bustetesta.NumeroTransazione,"
                VariabiliComuni.sql &= vbCrLf & " BusteTestaPagamento.Datapagamento,"
                VariabiliComuni.sql &= vbCrLf & " bustetesta.IdSede,"
                VariabiliComuni.sql &= vbCrLf & " bustetesta.idSedeLocale"
                VariabiliComuni.sql &= vbCrLf & " From bustetesta"
                VariabiliComuni.sql &= vbCrLf & " INNER JOIN  BusteTestaPagamento ON bustetesta.IdBusta = BusteTestaPagamento.IdBusta"
                VariabiliComuni.sql &= vbCrLf & " where "
                VariabiliComuni.sql &= vbCrLf & "  "
                VariabiliComuni.sql &= vbCrLf & " (BusteTestaPagamento.Datapagamento BETWEEN "
                VariabiliComuni.sql &= StringaData(CDate(Datainizio.Text))
                VariabiliComuni.sql &= vbCrLf & " AND "
                VariabiliComuni.sql &= StringaData(CDate(Datafine.Text))
                VariabiliComuni.sql &= vbCrLf & " )"
                VariabiliComuni.sql &= vbCrLf & " and Exists"
                VariabiliComuni.sql &= vbCrLf & " (SELECT     numerotransazione"
                VariabiliComuni.sql &= vbCrLf & "  FROM          partitadoppia P"
                ' A payroll header is kept only if its transaction has at least one partitadoppia
                ' line, matched on the transaction number and the header's idsedelocale.
                VariabiliComuni.sql &= vbCrLf & "  WHERE      P.numerotransazione = bustetesta.numerotransazione AND P.idsede = bustetesta.idsedelocale)"
                VariabiliComuni.sql &= vbCrLf & " Union"
                VariabiliComuni.sql &= vbCrLf & " SELECT"
            End If
            VariabiliComuni.sql &= vbCrLf & " Percipientitesta.IDContatto,"
            ' The aliases idbusta and DataBusta give the recipient rows the same column names as
            ' the payroll rows, so the copy loop reads both kinds of row by one set of names.
            VariabiliComuni.sql &= vbCrLf & " Percipientitesta.IdPercipienti as idbusta,"
            VariabiliComuni.sql &= vbCrLf & " Percipientitesta.Debito_Credito,"
            VariabiliComuni.sql &= vbCrLf & " Percipientitesta.DataPercipienti as DataBusta,"
            VariabiliComuni.sql &= vbCrLf & " Percipientitesta.NumeroTransazione,"
            VariabiliComuni.sql &= vbCrLf & " PercipientiTestaPagamento.Datapagamento,"
            VariabiliComuni.sql &= vbCrLf & " Percipientitesta.IdSede,"
            VariabiliComuni.sql &= vbCrLf & " Percipientitesta.idSedeLocale"
            VariabiliComuni.sql &= vbCrLf & " From Percipientitesta"
            VariabiliComuni.sql &= vbCrLf & " INNER JOIN  PercipientiTestaPagamento ON Percipientitesta.IdPercipienti = PercipientiTestaPagamento.IdPercipienti"
            VariabiliComuni.sql &= vbCrLf & " where "
            VariabiliComuni.sql &= vbCrLf & "  "
            ' Recipients are selected by payment date (Datapagamento), not by document date.
            VariabiliComuni.sql &= vbCrLf & " (PercipientiTestaPagamento.Datapagamento BETWEEN "
            VariabiliComuni.sql &= StringaData(CDate(Datainizio.Text))
            VariabiliComuni.sql &= vbCrLf & " AND "
            VariabiliComuni.sql &= StringaData(CDate(Datafine.Text))
            VariabiliComuni.sql &= vbCrLf & " )"
            VariabiliComuni.sql &= vbCrLf & " and Exists"
            VariabiliComuni.sql &= vbCrLf & " (SELECT     numerotransazione"
            VariabiliComuni.sql &= vbCrLf & "  FROM          partitadoppia M"
            VariabiliComuni.sql &= vbCrLf & "  WHERE      M.numerotransazione = Percipientitesta.numerotransazione AND M.idsede = Percipientitesta.idsedelocale)"
            On Error GoTo Errore
            ' Keyset cursor, so RecordCount is available after MoveLast; it is used only to size
            ' the progress step.
            rrcd0.Open(VariabiliComuni.sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
            If Not rrcd0.EOF Then
                rrcd0.MoveLast()
                P = 0
                PP = 0
                ' Example: with a Maximum of 100 and 8 rows, P is 12.5. The bar then shows CInt of
                ' 12.5, 25, 37.5 and so on, and after the eighth row PP is 100.
                P = ProgressBar1.Maximum / rrcd0.RecordCount
                rrcd0.MoveFirst()
                ProgressBar1.Visible = True
            End If
            ' The temp table is opened by name on cn_temp. Each source row becomes one new row
            ' through AddNew and Update.
            rrcd1.Open("CertificatiEstrazioneF24", cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
            Do While Not rrcd0.EOF
                With rrcd1
                    .AddNew()
                    ' The date range text goes into the smalldatetime columns, leaving ADO to
                    ' convert it. The row's office is taken from idsedelocale, not from idsede.
                    .Fields("Datainizio").Value = Datainizio.Text
                    .Fields("DataFine").Value = Datafine.Text
                    .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
                    .Fields("numerotransazione").Value = rrcd0.Fields("numerotransazione").Value
                    .Fields("idsede").Value = rrcd0.Fields("idsedelocale").Value
                    .Fields("dataTransazione").Value = rrcd0.Fields("databusta").Value
                    .Fields("DataPagamento").Value = rrcd0.Fields("DataPagamento").Value
                    ' This default text is kept unless F_IdTipoAnagrafica for the contact returns
                    ' 4 (lavoro dipendente) or 3 or 5 (rapporto di collaborazione). Any other
                    ' value keeps prestazione professionale.
                    .Fields("descrizione").Value = "Causale: prestazione professionale"
                    If F_IdTipoAnagrafica(rrcd0.Fields("idContatto").Value) = 4 Then
                        .Fields("descrizione").Value = "Causale: lavoro dipendente"
                    End If
                    If F_IdTipoAnagrafica(rrcd0.Fields("idContatto").Value) = 3 Then
                        .Fields("descrizione").Value = "Causale: rapporto di collaborazione"
                    End If
                    If F_IdTipoAnagrafica(rrcd0.Fields("idContatto").Value) = 5 Then
                        .Fields("descrizione").Value = "Causale: rapporto di collaborazione"
                    End If
                    ' Only the exact value "Debito" takes the positive branch; any other value,
                    ' including an empty one, makes every amount negative.
                    Select Case rrcd0.Fields("Debito_Credito").Value
                        Case "Debito"
                            .Fields("ImportoPrevidenza").Value = F24DebitiPrevidenza(rrcd0.Fields("idContatto").Value, rrcd0.Fields("IdBusta").Value)
                            .Fields("ImportoIva").Value = F24IVA(rrcd0.Fields("idContatto").Value, rrcd0.Fields("IdBusta").Value)
                            .Fields("ImportoErario").Value = F24Irpef(rrcd0.Fields("idContatto").Value, rrcd0.Fields("IdBusta").Value)
                            .Fields("ImportoOneriP").Value = F24OneriPrevidenziali(rrcd0.Fields("idContatto").Value, rrcd0.Fields("IdBusta").Value)
                            ' Quiescenza is looked up by transaction and by the row's idsede. The
                            ' other amounts are looked up by contact and document id (IdBusta).
                            .Fields("ImportoQuiescenza").Value = F24Quiescenza(rrcd0.Fields("numerotransazione").Value, rrcd0.Fields("idsede").Value)
                            .Fields("ImportoAltriOneri").Value = 0
                            .Fields("ImportoRimborsi").Value = F24RimborsiCoCoPro(rrcd0.Fields("idContatto").Value, rrcd0.Fields("IdBusta").Value)
                            ' Compensi is stored net of Quiescenza, and the total adds Quiescenza
                            ' back, so the total includes the full F24Compensi amount.
                            .Fields("ImportoCompensi").Value = F24Compensi(rrcd0.Fields("idContatto").Value, rrcd0.Fields("IdBusta").Value) - .Fields("ImportoQuiescenza").Value
                            ' Total = Compensi + Rimborsi + AltriOneri + Quiescenza + Iva - Erario
                            ' - OneriP. Example: 800 + 50 + 0 + 200 + 0 - 200 - 100 = 750.
                            ' ImportoPrevidenza is stored but is not part of the total.
                            .Fields("ImportoTotale").Value = .Fields("ImportoCompensi").Value + .Fields("ImportoRimborsi").Value + .Fields("ImportoAltriOneri").Value + .Fields("ImportoQuiescenza").Value + .Fields("ImportoIva").Value - .Fields("ImportoErario").Value - .Fields("ImportoOneriP").Value + 0
                        Case Else
                            ' Mirrors the Debito case with every looked-up amount negated. The
                            ' total therefore comes out as the negative of the Debito total for
                            ' the same figures.
                            .Fields("ImportoPrevidenza").Value = F24DebitiPrevidenza(rrcd0.Fields("idContatto").Value, rrcd0.Fields("IdBusta").Value) * -1
                            .Fields("ImportoIva").Value = F24IVA(rrcd0.Fields("idContatto").Value, rrcd0.Fields("IdBusta").Value) * -1
                            .Fields("ImportoErario").Value = F24Irpef(rrcd0.Fields("idContatto").Value, rrcd0.Fields("IdBusta").Value) * -1
                            .Fields("ImportoOneriP").Value = F24OneriPrevidenziali(rrcd0.Fields("idContatto").Value, rrcd0.Fields("IdBusta").Value) * -1
                            .Fields("ImportoQuiescenza").Value = F24Quiescenza(rrcd0.Fields("numerotransazione").Value, rrcd0.Fields("idsede").Value) * -1
                            .Fields("ImportoAltriOneri").Value = 0
                            .Fields("ImportoRimborsi").Value = F24RimborsiCoCoPro(rrcd0.Fields("idContatto").Value, rrcd0.Fields("IdBusta").Value) * -1
                            ' This branch calls F24Quiescenza again instead of reading the field
                            ' just set, and negates the whole difference.
                            .Fields("ImportoCompensi").Value = (F24Compensi(rrcd0.Fields("idContatto").Value, rrcd0.Fields("IdBusta").Value) - F24Quiescenza(rrcd0.Fields("numerotransazione").Value, rrcd0.Fields("idsede").Value)) * -1
                            .Fields("ImportoTotale").Value = .Fields("ImportoCompensi").Value + .Fields("ImportoRimborsi").Value + .Fields("ImportoAltriOneri").Value + .Fields("ImportoQuiescenza").Value + .Fields("ImportoIva").Value - .Fields("ImportoErario").Value - .Fields("ImportoOneriP").Value + 0
                    End Select
                    ' The rate is filled after the Select Case, so it is never negated.
                    .Fields("Aliquota").Value = F24Aliquota(rrcd0.Fields("idContatto").Value, rrcd0.Fields("IdBusta").Value)
                    .Update()
                End With
                ' Keeps the bar within its Maximum: when the next step would pass it, PP restarts
                ' at 0. Example: with a Maximum of 100 and P = 30, the values are 30, 60, 90, then
                ' back to 30.
                If P + PP > ProgressBar1.Maximum Then
                    PP = 0
                End If
                PP += P
                ProgressBar1.Value = CInt(PP)
                rrcd0.MoveNext()
            Loop
            ' Both recordsets are closed before AccessReport, so all added rows have been written
            ' through Update and the temp table is no longer held open.
            Close_rrcd()
            If VariabiliComuni.Id_Scelta = 9 Then
                AccessReport(VariabiliComuni.Percorso_db, "F24CertificatiPercipienti", 2)
            End If
            If VariabiliComuni.Id_Scelta = 10 Then
                AccessReport(VariabiliComuni.Percorso_db, "F24CertificatiRiep1", 2)
            End If
            If VariabiliComuni.Id_Scelta = 11 Then
                AccessReport(VariabiliComuni.Percorso_db, "F24Certificati101", 2)
            End If
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Exit Sub
' Shared error handler. Resume Next continues with the statement after the one that failed, so a
' failed create or open is reported and the branch carries on.
Errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Selecting the whole text on entry means the first key typed replaces the previous date.
    ''' </summary>
    Private Sub DataFine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Datafine.Enter
        With Datafine
            .Select(0, Len(Datafine.Text))
        End With
    End Sub

    Private Sub Datafine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Datafine.KeyPress
        ' Enter (code 13) triggers validation; other keys pass through untouched.
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            ' Formatta_data receives the text through VariabiliComuni.Val_Data; afterwards both
            ' Val_Data and valida are read back, as the normalised text and as the accept flag.
            If Not IsNothing.IsNt(Datafine.Text) Then
                VariabiliComuni.Val_Data = Datafine.Text
                Formatta_data(Val_Data, valida)
                If valida = False Then
                    Datafine.SelectionStart = 0
                    Datafine.SelectionLength = Len(Datafine.Text)
                    Datafine.Focus()
                    GoTo EventExitSub
                End If
                Datafine.Text = Val_Data
                Datafine.Text = Val_Data
                ' DateContab(1) holds the end date; DateContab(0) is set by the start box. Both
                ' are set only when the date is confirmed with Enter.
                DateContab(1) = CDate(Datafine.Text)
                ' After the end date, focus moves to the confirm button, so pressing Enter twice
                ' moves from one box to the next and then to confirming.
                Command1.Focus()
            End If
        End If
EventExitSub:
        ' KeyAscii is not changed above, so the original character is handed back and Handled
        ' stays False.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub DataInizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Datainizio.Enter
        With Datainizio
            .Select(0, Len(Datainizio.Text))
        End With
    End Sub

    ''' <summary>
    ''' Same flow as the end-date box, but it writes DateContab(0) and sends focus to Datafine.
    ''' </summary>
    Private Sub DataInizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Datainizio.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            If Not IsNothing.IsNt(Datainizio.Text) Then
                VariabiliComuni.Val_Data = Datainizio.Text
                Formatta_data(Val_Data, valida)
                If valida = False Then
                    Datainizio.SelectionStart = 0
                    Datainizio.SelectionLength = Len(Datainizio.Text)
                    Datainizio.Focus()
                    GoTo EventExitSub
                End If
                Datainizio.Text = Val_Data
                Datainizio.Text = Val_Data
                DateContab(0) = CDate(Datainizio.Text)
                Datafine.Focus()
            End If
        End If
EventExitSub:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub Datainizio_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Datainizio.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        ' The modifier bits are extracted from KeyData but not used by the check below.
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        ' 119 is the key code for F8. Under choice 99 the key does nothing.
        If KeyCode = 119 Then 'CERCA DATE PRECEDENTI DI CONTABILITA
            '-- F8- Data di contabilità
            If Not VariabiliComuni.Id_Scelta = 99 Then
                ' Starts from F_DataEsercizio, then replaces it with DataMinimaGruppo and then
                ' with DataMinimaProgetto whenever either is earlier, so the box ends with the
                ' earliest of the three. If the group minimum is earlier than the year start but
                ' the project minimum is earlier still, the project minimum wins.
                Datainizio.Text = F_DataEsercizio()
                If DataMinimaGruppo() < CDate(Datainizio.Text) Then
                    Datainizio.Text = DataMinimaGruppo()
                End If
                If DataMinimaProgetto() < CDate(Datainizio.Text) Then
                    Datainizio.Text = DataMinimaProgetto()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Pre-fills the range: the start from F_DataEsercizio, and the end from the latest
    ''' DataTransazione in partitadoppia.
    ''' </summary>
    Private Sub Scegli_date_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormScegli_date()
        ' Resume Next stays active for the rest of Load, so a failing query, a closed connection
        ' or an empty result leaves the default end date and the form still opens.
        On Error Resume Next
        Datainizio.Text = F_DataEsercizio()
        On Error Resume Next
        rrcd0.Open("select max(datatransazione) as Datareport from partitadoppia", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, 1)
        ' VB's And evaluates both sides, so the field is read even when EOF is true; under Resume
        ' Next any error from that read is skipped.
        If Not IsNothing.IsNt(rrcd0.Fields.Item("DataReport").Value) And Not rrcd0.EOF Then
            Datafine.Text = CDate(rrcd0.Fields.Item("DataReport").Value)
        End If
        ' rrcd0 is closed here so the shared recordset is free for the next Open; Command1_Click
        ' reopens it for the certificate query.
        rrcd0.Close()
        Datainizio.Focus()
    End Sub

    Private Sub Scegli_date_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        ' Back_Form runs only when IsLd reports this form as loaded; the Then part is empty on
        ' purpose in the code as written.
        If IsLd("Scegli_date") = False Then
        Else
            Back_Form()
        End If
    End Sub

    ''' <summary>
    ''' Labels are translated from Id_LinguaClient: EN, ES, PO and FR have their own texts, and any
    ''' other code, including an empty one, gets the Italian labels.
    ''' </summary>
    Private Sub TraduciFormScegli_date()
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Me.DatafinetransEtichetta.Text = "To"
                Me.DatainiziotransEtichetta.Text = "From"
                Me.Label21.Text = "Select Date"
            Case "ES"
                Me.DatafinetransEtichetta.Text = "A"
                Me.DatainiziotransEtichetta.Text = "Del"
                Me.Label21.Text = "Seleccionar fecha"
            Case "PO"
                Me.DatafinetransEtichetta.Text = "A"
                Me.DatainiziotransEtichetta.Text = "De"
                Me.Label21.Text = "Datas escolhidas"
            Case "FR"
                Me.DatafinetransEtichetta.Text = "Un"
                Me.DatainiziotransEtichetta.Text = "De"
                Me.Label21.Text = "Choix Dates"
            Case Else
                Me.DatafinetransEtichetta.Text = "Al"
                Me.DatainiziotransEtichetta.Text = "Dal"
                Me.Label21.Text = "Scelta date"
        End Select

    End Sub


End Class
