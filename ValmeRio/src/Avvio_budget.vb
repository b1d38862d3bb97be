' Opening the form runs a series of maintenance statements on the shared connection cn. These
' delete orphan or incomplete rows, back-fill links and defaults, fill the site combo box and
' rebuild per-workstation scratch tables whose names end in NomePc. Closing the form prunes
' AreaBilProgetti rows whose idareabil is zero and then calls Back_Form. Both handlers use On
' Error Resume Next, so a failing statement is skipped and the next one still runs. They depend on
' shared variables set elsewhere, such as sql, cn, NomePc, V_vellalor and Nome_Azienda.
Imports ADODB
Imports System.Data.Odbc
Partial Friend Class Avvio_budget
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    ''' <summary>
    ''' Controls are declared WithEvents so that handlers elsewhere in the partial class can bind to
    ''' their events through Handles clauses.
    ''' </summary>
    Public WithEvents DCSede As System.Windows.Forms.ComboBox
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Button18 As System.Windows.Forms.Button
    Public WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Public WithEvents Button20 As System.Windows.Forms.Button
    Public WithEvents Button21 As System.Windows.Forms.Button
    Public WithEvents Button22 As System.Windows.Forms.Button
    Public WithEvents Button23 As System.Windows.Forms.Button
    Public WithEvents Button24 As System.Windows.Forms.Button
    Public WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    Public WithEvents Button26 As System.Windows.Forms.Button
    Public WithEvents Button27 As System.Windows.Forms.Button
    Public WithEvents Button28 As System.Windows.Forms.Button
    Public WithEvents Button29 As System.Windows.Forms.Button
    Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents DataGridView4 As System.Windows.Forms.DataGridView
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents DcMove As System.Windows.Forms.ComboBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents DcKeep As System.Windows.Forms.ComboBox
    Public WithEvents Button1 As System.Windows.Forms.Button
    Public WithEvents Button6 As System.Windows.Forms.Button
    Public WithEvents Button2 As System.Windows.Forms.Button
#End Region

    Private Sub Avvio_budget_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' These two assignments come before On Error Resume Next, so an error here is raised
        ' normally instead of being skipped.
        Id_DataBilancio = F_DataBilancio
        Id_DataEsercizio = F_DataEsercizio


        ' From here on, each statement that fails is skipped and execution continues with the next
        ' line; a failed clean-up step leaves its rows unchanged and stops nothing else.
        On Error Resume Next

        AggiornaDateTime()


        cn.Execute("delete FROM  stati WHERE (DescStato IS NULL)")


        ' The correlated subquery runs for every gruppicoge row; a row with no match in
        ' GruppiCogeRiclCee gets NULL in IDBilCee, and the subquery must return at most one row
        ' per group and macro pair.
        cn.Execute("UPDATE  gruppicoge  SET IDBilCee = (Select IdAutonumber FROM  GruppiCogeRiclCee WHERE gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND gruppicoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge)")


        'Elimino le valute senza descrizione e inutilizzate
        cn.Execute("Delete from valute where Descrizione is null and not exists (Select idvaluta from partitadoppia where idvaluta = valute.id)")

        ' Removes contititoli rows whose IDTitolo is not referenced by any conti row.
        sql = "DELETE From contititoli WHERE Not Exists (select  IDTitolo from conti   where IDTitolo = contititoli.IDTitolo)"
        cn.Execute(sql)

        ' This clean-up runs before the site query below, which lists only sites that still have
        ' partitadoppia rows.
        sql = "DELETE FROM Partitadoppia   where IdSede IS NULL OR IdSede =0"
        cn.Execute(sql)

        AggNumeroDC()

        ' Adds a default progettitermine row for each project that lacks one. For example, project
        ' 7 with no row gets (7, 30, 30, 0, 1, 0, 0), so its IDstato starts at 0.
        sql = "INSERT INTO progettitermine    (ID, Giorni, Audit,  IDstato, TassoBudget, Rendiconto, IdProgettoPrincipale)"
        sql += vbCrLf & "SELECT ID,30,30,0, 1,0,0"
        sql += vbCrLf & "FROM Progetti "
        sql += vbCrLf & "where not exists (select id from progettitermine    Where id=progetti.id)"
        cn.Execute(sql)

        ' This must follow the insert above: rows still at IDstato 0 take the state of their
        ' project's site. If the site has no elencosedi row, the subquery yields NULL.
        sql = "Update progettitermine set IdStato = (select idstato from elencosedi ES Inner join progetti P on ES.idsede=P.idsede where P.id=progettitermine.id) where idstato=0"
        cn.Execute(sql)

        'imposto IncLoco da set a false se è non definita
        sql = "Update progetti set IncLoco  =0 where IncLoco IS null"
        cn.Execute(sql)


        ''in caso sia solo vellalor deve inserire le righe che considerano gli
        ''scostamenti,aggiustamenti,variazioni di budget

        If V_vellalor = False And Nome_Azienda Like "*EVDAREX*" = False Then
            ' Button20 stays visible only when V_vellalor is True or Nome_Azienda contains
            ' EVDAREX, matched by Like with wildcards on both sides.
            Button20.Visible = False
        End If

        If V_vellalor = True Then ' si tratta di Vellalor
            ' With V_vellalor True, Buttons 21 and 22 are hidden while Button20 stays visible.
            Button21.Visible = False
            Button22.Visible = False

        End If

        'Setto in FunzioniBudget.S_Unione la variabile utilizzata x Vellalor in funz Bilancio Preventivo

        S_Unione = False
        ' Resets the current project to 0 so no selection carries over from an earlier opening of
        ' the form.
        Id_Progetto = 0

        '###### Setto le date dei campi dove presente solo l'anno ######
        EseguiSqlComm("delete from datereport where iddata is null")
        ' Ripeti is set to True here and set again at the end of the handler.
        Ripeti = True


        Sede_contabilita_aperta()

        E_UpdateDataFattura()
        AggiornaRendicontoEuro()
        Dim K As Integer

        ' K was only just declared, so it is passed with the Integer default of 0.
        CreaVistaSpesoProgetti(K)

        ' Lists each site that has at least one project and at least one partitadoppia row. GROUP
        ' BY collapses the duplicate rows produced by the join, so a site with three projects
        ' appears once.
        sql = "SELECT  "
        sql += vbCrLf & " E.Idsede, "
        sql += vbCrLf & " città "
        sql += vbCrLf & " From elencosedi E INNER JOIN Progetti P on E.idsede = P.idsede"
        sql += vbCrLf & " where exists(Select idsede from partitadoppia B where B.idsede = E.idsede)"
        sql += vbCrLf & " GROUP BY E.Idsede, "
        sql += vbCrLf & " città "
        sql += vbCrLf & " ORDER BY città"


        ' Fills DCSede from the query above, using its Città and IdSede columns.
        CaricaCB(DCSede, sql, "Città", "IdSede")


        ' <STAMPA BILANCIO CONSUNTIVO e BUDGET> -----------------

        On Error Resume Next

        ' The table name carries NomePc, so each workstation keeps its own scratch table. When the
        ' table does not exist the DROP fails and is skipped, and the CREATE below always starts
        ' from an empty table.
        sql = "drop TABLE [TmpRevision" & NomePc & "]"
        cn.Execute(sql)


        ' Expenses, euroexpenses and Budget each get twelve columns, suffixed _1_1 to _2_6. Money
        ' columns default to 0 and XRate to 1, so inserts that omit them store those values
        ' instead of NULL.
        sql = "CREATE TABLE [TmpRevision" & NomePc & "] ("
        sql = sql & vbCrLf & " [ID] int NOT NULL identity(1,1),"
        sql = sql & vbCrLf & " [IDConto] int NULL,"
        sql = sql & vbCrLf & " [IDValuta] int NULL,"
        sql = sql & vbCrLf & " [NumeroConto] nvarchar (80) NULL,"
        sql = sql & vbCrLf & " [NomeConto] nvarchar (100) NULL,"
        sql = sql & vbCrLf & " [TipoConto] nvarchar (40) NULL,"
        sql = sql & vbCrLf & " [IdTipoConto] int NULL,"
        sql = sql & vbCrLf & " [ContoReport] nvarchar (40) NULL,"
        sql = sql & vbCrLf & " [XRate] money NOT NULL default 1,"
        sql = sql & vbCrLf & " [Expenses_1_1] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Expenses_2_1] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Expenses_1_2] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Expenses_2_2] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Expenses_1_3] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Expenses_2_3] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Expenses_1_4] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Expenses_2_4] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Expenses_1_5] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Expenses_2_5] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Expenses_1_6] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Expenses_2_6] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [euroexpenses_1_1] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [euroexpenses_2_1] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [euroexpenses_1_2] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [euroexpenses_2_2] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [euroexpenses_1_3] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [euroexpenses_2_3] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [euroexpenses_1_4] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [euroexpenses_2_4] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [euroexpenses_1_5] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [euroexpenses_2_5] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [euroexpenses_1_6] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [euroexpenses_2_6] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Budget_1_1] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Budget_2_1] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Budget_1_2] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Budget_2_2] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Budget_1_3] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Budget_2_3] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Budget_1_4] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Budget_2_4] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Budget_1_5] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Budget_2_5] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Budget_1_6] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Budget_2_6] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [BudgetApproved] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [BudgetProposal] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Revision1] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Revision2] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Revision3] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Revision4] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [Revision5] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [BudgetRevised1] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [BudgetRevised2] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [BudgetRevised3] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [BudgetRevised4] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [BudgetRevised5] money NOT NULL default 0,"
        sql = sql & vbCrLf & " [PContribution] bit Not Null default 0,"
        sql = sql & vbCrLf & " [O_Contribution] bit Not Null default 0,"
        sql = sql & vbCrLf & " [QuotaTerzi] decimal(9, 2) not NULL default 0,"
        sql = sql & vbCrLf & " [QuotaOng] decimal(9, 2) not NULL default 0,"
        sql = sql & vbCrLf & " [QuotaAltri] decimal(9, 2) not NULL default 0"
        sql = sql & vbCrLf & " )"
        ' The CREATE goes through EseguiSqlComm, while the TmpBaseConti CREATE below uses
        ' cn.Execute.
        EseguiSqlComm(sql)

        On Error Resume Next


        TraduciFormAvvio_budget()


        On Error Resume Next

        ' No DROP precedes this CREATE, so if TmpBaseConti for this NomePc already exists the
        ' statement fails, is skipped, and the existing rows remain. Seleziona defaults to 1 for
        ' new rows.
        sql = "CREATE TABLE [TmpBaseConti" & NomePc & "] ("
        sql = sql & vbCrLf & " [ID] int NOT NULL identity(1,1),"
        sql = sql & vbCrLf & " [Category] nvarchar (30) NULL,"
        sql = sql & vbCrLf & " [Number] nvarchar (20) NULL,"
        sql = sql & vbCrLf & " [BudgetItem] nvarchar (25) NULL,"
        sql = sql & vbCrLf & " [Description] nvarchar (100) NULL,"
        sql = sql & vbCrLf & " [IdTipoConto] int  NULL,"
        sql = sql & vbCrLf & " [IdGruppoCoge] int NULL,"
        sql = sql & vbCrLf & " [IdSede] int NULL,"
        sql = sql & vbCrLf & " [IdAutoNumber] int NULL,"
        sql = sql & vbCrLf & " [Seleziona] Bit Not null default 1"
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)

        ' Opens the form on its first tab once setup is done.
        SSTab1.SelectedIndex = 0
        ' <STAMPA BILANCIO CONSUNTIVO e BUDGET> -----------------
        Ripeti = True

    End Sub

    ''' <summary>
    ''' On close, zero-area rows in AreaBilProgetti are removed before returning through Back_Form.
    ''' </summary>
    Private Sub Avvio_budget_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed


        On Error Resume Next

        ' For each project this deletes idareabil 0 rows other than the one holding the project's
        ' lowest idautonumber, counted over all its rows. For example, with rows 4 (area 5), 9 (0)
        ' and 12 (0), rows 9 and 12 go.
        sql = "Delete From  AreaBilProgetti where idareabil=0 and not idautonumber = (select min(idautonumber) as Minimo from areabilprogetti P where idprogetto= areabilprogetti.idprogetto)"
        EseguiSqlComm(sql)

        ' Then removes every remaining idareabil 0 row, including one that held its project's
        ' lowest idautonumber.
        sql = "delete from areabilprogetti  WHERE  idareabil=0"
        EseguiSqlComm(sql)

        ' Back_Form runs last and still runs if either delete fails, because errors are being
        ' skipped.
        Back_Form()

    End Sub

End Class
