' Serves as the start screen for branch synchronisation. On load it adds missing columns and
' tables to the database, removes orphaned allocation rows and fills a grid of branches whose
' closing date can be edited in place. Before control passes to the import or export form through
' TreatForms, the Import and Export buttons rebuild the per-branch key columns:
' AggornaTabellaContatori prunes tabellecontatori, then AggiornaTutteLeTabelleLista walks what is
' left while driving ProgressBar1. Grid edits follow a fixed order: CellBeginEdit stores the
' scroll position, the row, the IdSede and the old value in the form fields, and CellEndEdit reads
' them back to either save a valid date or restore the old text.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Syvabex.ModuleTraduzioni
Partial Public Class Avvio_Synchro
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Holds the rows of the branch query and is bound to DataGrDataSede through a BindingSource;
	''' each reload clears it first so rows are replaced, not appended.
	''' </summary>
	Public WithEvents RigheDTR As New DataTable
	Dim Nome As String
    ''' <summary>
    ''' IdSede of the row being edited, taken in CellBeginEdit and CellEndEdit and used in the WHERE
    ''' of the elencosedi update; it is reset to 0 after a save or an empty entry.
    ''' </summary>
    Dim C_RigaSede As Double
    ''' <summary>
    ''' Built on the cs connection for the branch query, then disposed and passed to Cs_close once
    ''' the rows are loaded.
    ''' </summary>
    Dim CommandSede As New SqlClient.SqlCommand
    ''' <summary>
    ''' First visible row index, saved before an edit or double-click so RidimensionaDataGrDataSede
    ''' can scroll back to it after a reload.
    ''' </summary>
    Dim PosStart1 As Integer
    ''' <summary>
    ''' Index of the row being edited; CellEndEdit reads and writes the cell through it, and
    ''' RidimensionaDataGrDataSede clears that row's selection.
    ''' </summary>
    Dim PosDgv1 As Integer
    ''' <summary>
    ''' Cell text captured before an edit, written back by CellEndEdit when the new value is cleared
    ''' or is not a valid date.
    ''' </summary>
    Dim SalvaValore As String
    ''' <summary>
    ''' Export: rebuilds the key columns and regroups contacts before opening the export form and
    ''' hiding this one.
    ''' </summary>
    Private Sub Command6_Click(sender As Object, e As EventArgs) Handles Command6.Click
        AggornaTabellaContatori()
        RigeneraContattiRaggruppa()
        TreatForms.LoadForm("Avvio_esporta", True)
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Import: shows the progress bar, because AggornaTabellaContatori advances it while walking
    ''' the table list, then sets Fine on the CambiInfoEuro row whose Inizio matches a fixed value
    ''' and opens the import form.
    ''' </summary>
    Private Sub Command9_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command9.Click
        Me.Cursor = Cursors.AppStarting
        ProgressBar1.Visible = True
        AggornaTabellaContatori()
        cn.Execute("Update CambiInfoEuro Set Fine = CONVERT(DATETIME, '2024-04-30 00:00:00', 102) WHERE(Inizio = Convert(DateTime, '2024-04-01 00:00:00', 102))")
        TreatForms.LoadForm("Avvio_importa", False)
        '==================================
        Me.Cursor = Cursors.Default
        ' The shared Errore flag chosen by the import path decides whether this form stays visible
        ' or is hidden.
        If Errore = True Then
            Me.Visible = True
        Else
            Me.Hide()
        End If
    End Sub
    Private Sub Avvio_Synchro_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' Ripeti is a shared one-shot flag: it is cleared here so the title is set only on the
        ' first activation after it was raised.
        If Ripeti = True Then
            Ripeti = False
            Me.Text = "Fabrikam Suite"
            On Error Resume Next
        End If
    End Sub
	Private Sub AvvioSynchro_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
        Me.Text = "Fabrikam Suite"
        ' Under Resume Next each failing statement is skipped and the next one runs, so adding a
        ' column that already exists does not stop the load and the whole sequence can run on
        ' every start.
        On Error Resume Next
        '==========================
        AggiornaDateTime()
        '========================================

        TraduciFormAvvio_Synchro()

        RidimensionaDataGrDataSede()

        sql = "Alter Table contatti add Chiuso bit not Null default '0'"
        cn.Execute(sql)
        ' Runs on every load, marking as closed each contact that has a contract expiry date,
        ' whether or not the column was just added.
        sql = "UPDATE contatti SET Chiuso =1 where not DataScaContr is null"
        cn.Execute(sql)


        sql = "Alter Table contatti add ID_Card Nvarchar(20) Null "
        cn.Execute(sql)

        sql = "Alter Table contatti add ID_NSSF Nvarchar(20) Null "
        cn.Execute(sql)

        sql = "Alter Table contatti add ID_WHI Nvarchar(20) Null "
        cn.Execute(sql)
        sql = "Alter Table Elencosedi add DataDefPSlip smalldatetime NULL"
        cn.Execute(sql)

        On Error Resume Next

        sql = "alter table progetti ADD "
        sql = sql & " NomeOld   nvarchar(50) Null"
        cn.Execute(sql)

        ' The Old columns are filled only where still null, so the value copied on the first run
        ' survives later changes to Description, Type or Number.
        sql = "Update progetti set NomeOld  =Description WHERE NomeOld IS NULL"
        cn.Execute(sql)

        sql = "alter table progetti ADD "
        sql = sql & " TypeOld   nvarchar(10) Null"
        cn.Execute(sql)

        sql = "Update progetti set TypeOld  =Type WHERE TypeOld IS NULL"
        cn.Execute(sql)

        sql = "alter table progetti ADD "
        sql = sql & " NumberOld   nvarchar(30) Null"
        cn.Execute(sql)

        sql = "Update progetti set NumberOld  =Number WHERE NumberOld IS NULL"
        cn.Execute(sql)

        VerSql = F_SqlVersion()
        VerSqlTmp = F_SqlVersionTmp()

        ' Fails harmlessly under Resume Next once the table exists.
        sql = " CREATE TABLE  StoriaSynchro("
        sql = sql & vbCrLf & " ID int NOT NULL identity(1,1),"
        sql = sql & vbCrLf & " Descrizione nvarchar(255)  NULL,"
        sql = sql & vbCrLf & " Data smalldatetime NULL,"
        sql = sql & vbCrLf & " DataFine smalldatetime NULL,"
        sql = sql & vbCrLf & " IdOrigine int NULL,"
        sql = sql & vbCrLf & " IdSede int NULL"
        sql = sql & vbCrLf & " )"

        cn.Execute(sql)
        On Error Resume Next
        ' Removes allocation rows whose own transaction (numerotransazione, idsede) no longer
        ' exists in Partitadoppia; the next statement does the same for the origin pair
        ' (NumeroTransazioneOrigine, IdSedeOrigine).
        sql = " delete FROM PartitaDoppiaRipartizioni"
        sql = sql & vbCrLf & " WHERE  not exists (Select numerotransazione from Partitadoppia"
        sql = sql & vbCrLf & " where numerotransazione = PartitaDoppiaRipartizioni.numerotransazione  "
        sql = sql & vbCrLf & " and idsede = PartitaDoppiaRipartizioni.idsede)"
        cn.Execute(sql)

        sql = "delete FROM PartitaDoppiaRipartizioni"
        sql = sql & vbCrLf & " WHERE    not exists (Select numerotransazione from Partitadoppia "
        sql = sql & vbCrLf & " where numerotransazione = PartitaDoppiaRipartizioni.NumeroTransazioneOrigine "
        sql = sql & vbCrLf & " and idsede = PartitaDoppiaRipartizioni.IdSedeOrigine)"

        cn.Execute(sql)

        ' Both the combo and the text box show the current company name, set last so the grid and
        ' schema work happen first.
        Combo1.Text = Nome_Azienda
        Text1.Text = Nome_Azienda

    End Sub
    Private Sub AvvioSynchro_FormClosed(ByVal eventSender As Object, ByVal eventArgs As FormClosedEventArgs) Handles MyBase.FormClosed
        ' Closing the form hands navigation back through TreatForms.Back_Form, including when
        ' Command7 calls Me.Close.
        TreatForms.Back_Form()
    End Sub
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        TreatForms.LoadForm("CaricaTrainingBak", True)
        Me.Hide()
    End Sub

    Private Sub Command7_Click_1(sender As Object, e As EventArgs) Handles Command7.Click
        AggiornaDateTime()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Removes from tabellecontatori every listed table name, so AggiornaTutteLeTabelleLista, which
    ''' walks every remaining row, never updates those tables.
    ''' </summary>
    Private Sub AggornaTabellaContatori()
        ' A failing delete jumps to L0, which shows the error text and resumes at the next
        ' statement, so one bad row does not stop the rest.
        On Error GoTo L0
        sql = "delete FROM tabellecontatori where nomi = 'Altridebiti'"
        cn.Execute("delete FROM tabellecontatori where nomi = 'AltriPagamenti'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'Banca'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'BaseConti'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'BudgetPagamenti'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'BudgetVenditeIncassi'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'BudgetVenditeMensili'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'ClientiCrediti'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'ClientiIncassi'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'CodiciTributo'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'DatiGenerali'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'F24Pagamenti'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'FornitoriAcquisti'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'FornitoriAcquistiPagamenti'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'FornitoriDebiti'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'FornitoriPagamenti'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'IndiceStagionalità'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'IvaMensile'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'IvaTipoTrattamento'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'IvaTrattamento'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'Mutui'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'MutuiRate'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'ParametriValoriStorici'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'PortafoglioCrediti'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'PortafoglioDisponibile'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'PortafoglioSbf'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'ProgettiDettaglioImmobilizziPagamenti'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'Scadenze'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'ScadenzeIncassi'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'ScadenzeMensili'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'ScadenzePagamenti'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'StagionalitàMesi'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'ValoriStartUp'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'valoristorici'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'ValoriStoriciParametri'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'ValoriStoriciTemp'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'AbilitazioneAccessi'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'CollegamentoBanche'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'CollegamentoContiEvdarex'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'CollegamentoProgettiEvdarex'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'ContiDipendenze'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'DatiAzienda'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'FatturaDettaglio'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'FatturaIntestazione'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'FatturaPiede'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'GruppiCogeRiclCee'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'IvaSezionale'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'Lotti'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'LottiDettaglio'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'NaturaServizi'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'OrdineBilancio'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'OrdineDettaglio'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'ordineIntestazione'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'OrdinePiede'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'PDoppiaDipendenze'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'tabellecontatori'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'ZoneGeografiche'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'BilancioRiassunto'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'BilancioRiassuntoDettagliato'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'BilancioRiassuntoMcs'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'BilancioRiassuntoMcsDettagliato'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'BudgetMensili'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'CodiceRegione'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'CubiBItem'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'dtproperties'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'ElaborazioniBilanci'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'ElencoFiles'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'ElencoFilesScadenze'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'ElencoTabelle'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'ElencoTabelleInstallazione'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'F24Debiti'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'F24Gruppi'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'F24Riclassifica'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'GruppiCogeRiclCeeNew'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'link_programma'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'PartitaDoppiaCDO'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'TmpBilancio'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'TmpBilancioRiassunto'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'TmpBilancioRiassuntoA3'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'TmpBilancioTmp'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'TmpBilancioTmp'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'budgetscofinanziati'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'budgetscofinanziatori'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'Cambiun'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'ContabilitaProgettoadministrator'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'PropostaECHOcomp125'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'CollegamentoProgettiEvdarex'")
        cn.Execute("delete FROM tabellecontatori where nomi = 'AltriDebiti'")
        cn.Execute("delete from tabellecontatori where nomi = 'AltriDebitiPagamenti'")
        ' Runs after the pruning so the walk sees only the remaining table names.
        AggiornaTutteLeTabelleLista()
        ' From here on errors no longer reach the L0 message box; a failing dictionary cleanup is
        ' skipped silently.
        On Error Resume Next
        ' Where a budgetitem and NomeTabella pair occurs more than once, deletes every copy but the
        ' first (lowest IdAutoNumber). Rows with a null budgetitem are never counted or matched, so
        ' they stay.
        sql = " DELETE"
        sql = sql & vbCrLf & " FROM   dizionario"
        sql = sql & vbCrLf & " WHERE        ((SELECT        COUNT(budgetitem) AS Expr1"
        sql = sql & vbCrLf & "           FROM   dizionario AS D"
        sql = sql & vbCrLf & "WHERE      (budgetitem = Dizionario.budgetitem) AND (NomeTabella = Dizionario.Nometabella)"
        sql = sql & vbCrLf & "           AND (IdAutoNumber < Dizionario.IdAutoNumber)) > 0)"
        cn.Execute(sql)
        Exit Sub
L0:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Walks every row of tabellecontatori and, for each named table, fills idsedelocale and the
    ''' comodoautonumbersede key, then applies fixed key rules to a set of named tables, advancing
    ''' ProgressBar1 as it goes.
    ''' </summary>
    Private Sub AggiornaTutteLeTabelleLista()
        TblOutput = "select * from tabellecontatori"
        rrcd10.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset,
                  ADODB.LockTypeEnum.adLockPessimistic)
        Passo_attuale = 0
        ' Moves to the last row and back before reading RecordCount. An empty table skips this, so
        ' no division by zero occurs and the loop never runs. Example: Maximum 100 with 40 rows
        ' gives a step of 2.5.
        If rrcd10.EOF = False Then
            rrcd10.MoveLast()
            Passi = (ProgressBar1.Maximum) / rrcd10.RecordCount
            rrcd10.MoveFirst()
        End If
        Passo_attuale = 0
        Dim Nome As String
        Do While rrcd10.EOF = False
            ' L1 only resumes at the next statement, so any failing update for one table is
            ' skipped and the walk goes on; this handler also stays active for every statement
            ' after the loop.
            On Error GoTo L1
            Nome = rrcd10.Fields("Nomi").Value
            If Nome = "partitadoppia" Then
                ' For partitadoppia the two updates together make idsedelocale equal idsede: the
                ' first fills null or zero values, the second overwrites any that differ.
                sql = "Update " & Nome
                sql = sql & " set idsedelocale = idsede"
                sql = sql & " where  idsedelocale is null OR idsedelocale =0"
                cn.Execute(sql)

                sql = "Update " & Nome
                sql = sql & " set idsedelocale = idsede"
                sql = sql & " where  NOT idsedelocale = idsede"
                cn.Execute(sql)

                ' When this row has no autonumber column name (as judged by IsNt), the jump to L0
                ' skips the key fill and column drop and goes straight to the progress step.
                If IsNt(rrcd10.Fields("NomeAutonumber").Value) Then GoTo L0
                ' Unlike other tables, the key here is idtransazione itself, with no branch
                ' offset, and only rows with both idsede and idtransazione set are filled.
                sql = "Update " & Nome
                sql = sql & " set comodoautonumbersede = (idtransazione"
                sql = sql & " )"
                sql = sql & " where comodoautonumbersede is null and not idsede is null  and not idtransazione is null"
                cn.Execute(sql)
                sql = "alter table " & Nome & " DROP COLUMN UnicoIdent "
                cn.Execute(sql)

            Else
                ' Other tables: rows with no local branch are claimed for the current branch
                ' Id_SedeGlobale.
                sql = "Update " & Nome
                sql = sql & " set idsedelocale = " & Id_SedeGlobale
                sql = sql & " where  idsedelocale is null OR idsedelocale =0"
                cn.Execute(sql)

                If Not IsNt(rrcd10.Fields("NomeAutonumber").Value) Then
                    ' The key is the autonumber times 1000 plus the branch id, filled only for
                    ' this branch's rows that still lack one. Example: autonumber 57 in branch 3
                    ' gives 57003. Branch ids of 1000 or more would overlap the next autonumber.
                    sql = "Update " & Nome
                    sql = sql & " set comodoautonumbersede = (" & rrcd10.Fields("NomeAutonumber").Value
                    sql = sql & " * 1000) + " & Id_SedeGlobale
                    sql = sql & " where (comodoautonumbersede is null and idsedelocale = " & Id_SedeGlobale & ") and not " & rrcd10.Fields("NomeAutonumber").Value & " is null"
                    cn.Execute(sql)
                End If

            End If
L0:
            ' The bar advances by Passi until the next step would reach or pass Maximum, then
            ' wraps to 0. Example: Maximum 100 and Passi 30 give 30, 60, 90, then 0.
            If (Passo_attuale + Passi < ProgressBar1.Maximum) Then
                Passo_attuale = Passo_attuale + Passi
            Else
                Passo_attuale = 0
            End If
            ProgressBar1.Value = Passo_attuale

            rrcd10.MoveNext()
        Loop
        rrcd10.Close()
        '==============================================
        Nome = "DateReport"
        ' DateReport is handled here whether or not tabellecontatori lists it, and its key adds
        ' each row's own idsedelocale instead of Id_SedeGlobale.
        sql = "Update " & Nome
        sql = sql & " set idsedelocale = " & Id_SedeGlobale
        sql = sql & " where  idsedelocale is null OR idsedelocale =0"
        cn.Execute(sql)
        '================================================

        sql = "Update " & Nome
        sql = sql & " set comodoautonumbersede = (idAutonumber"
        sql = sql & " * 1000) + idsedelocale"
        sql = sql & " where (comodoautonumbersede is null ) and not idAutonumber is null"
        cn.Execute(sql)
        '================================================
        sql = "Update conti"
        sql = sql & " set comodoautonumbersede = idconto"
        cn.Execute(sql)
        '================================================
        sql = "Update valute"
        sql = sql & " set comodoautonumbersede = id"
        cn.Execute(sql)
        '========================================
        sql = "Update valute"
        sql = sql & " set idsedelocale = " & Id_SedeGlobale
        sql = sql & " where  idSedeLocale is null OR idsedelocale =0"
        cn.Execute(sql)
        '========================================
        sql = "Update valuteloco"
        sql = sql & " set comodoautonumbersede = idold"
        cn.Execute(sql)
        '================================================
        sql = "Update valuteloco"
        sql = sql & " set idsedelocale = " & Id_SedeGlobale
        sql = sql & " where  idSedeLocale is null OR idsedelocale =0"
        cn.Execute(sql)
        '========================================
        sql = "Update finanziatore"
        sql = sql & " set comodoautonumbersede = IdFinanziatoreComodo"
        sql = sql & " where comodoautonumbersede is null"
        cn.Execute(sql)
        '=========================================
        sql = "Update gruppicoge"
        sql = sql & " set comodoautonumbersede = idgruppo"
        cn.Execute(sql)
        '======================================================================================
        sql = "Update Transfershq"
        sql = sql & " set comodoautonumbersede = id"
        cn.Execute(sql)
        '======================================================================================

        sql = "Update progetti"
        sql = sql & " set comodoautonumbersede = id"
        cn.Execute(sql)
        '=========================================================================================================================
        sql = "Update contatti"
        sql = sql & " set comodoautonumbersede = idcontatto"
        cn.Execute(sql)

        '=========================================================================================================================
        sql = "Update valute"
        sql = sql & " set comodoautonumbersede = id"
        cn.Execute(sql)

        Exit Sub
L1:
        Resume Next
    End Sub
    ''' <summary>
    ''' Loads the branches (IdSede above 1, not listed in ElencoSediDipendenze, ordered by city)
    ''' into RigheDTR, binds them to the grid, styles the columns and restores the saved scroll
    ''' position.
    ''' </summary>
    Private Sub RidimensionaDataGrDataSede()

        On Error GoTo L0
        sql = " SELECT       "
        sql = sql & vbCrLf & " elencosedi.Città"
        sql = sql & vbCrLf & " , stati.DescStato"
        sql = sql & vbCrLf & " , elencosedi.idDataInvio"
        sql = sql & vbCrLf & " , elencosedi.IdSede"
        sql = sql & vbCrLf & " FROM   "
        sql = sql & vbCrLf & " elencosedi "
        sql = sql & vbCrLf & " INNER JOIN stati ON  elencosedi.IdStato =  stati.IdStato"
        sql = sql & vbCrLf & " where elencosedi.IdSede > 1 "
        sql = sql & vbCrLf & " AND NOT  exists ( select IdSede from ElencoSediDipendenze as ZZ1 where zz1.IdSede = elencosedi.idsede ) "
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " elencosedi.Città"
        ' Apri_Cs is called before cs.CreateCommand so the command is built on the second
        ' connection, which Cs_close later releases along with the command.
        Apri_Cs()

        On Error GoTo L0
        CommandSede = cs.CreateCommand
        CommandSede.CommandText = sql
        RigheDTR.Clear()
        RigheDTR.Load(CommandSede.ExecuteReader)
        '===
        CommandSede.Dispose()
        DataGrDataSede.InitializeLifetimeService()
        Dim source = New BindingSource(RigheDTR, Nothing)
        DataGrDataSede.ReadOnly = False
        DataGrDataSede.DataSource = source

        If Not DataGrDataSede.DataSource Is Nothing Then
            For Each column As DataGridViewColumn In DataGrDataSede.Columns
                ' Each header cell is wrapped in an auto-filter header cell so the user can filter
                ' the grid by column values.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 12.2F, GraphicsUnit.Pixel)
            Next
        End If
        DataGrDataSede.AutoResizeColumns()
        DataGrDataSede.RowTemplate.Height = 18
        Cs_close(cs, CommandSede)
        DataGrDataSede.ReadOnly = False

        On Error Resume Next
        With DataGrDataSede
            ' Column order follows the SELECT: 0 city and 1 state are read-only, 2 idDataInvio is
            ' the only editable column, 3 and above (IdSede) are hidden but still readable by name
            ' from the event handlers.
            For i = 0 To 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
                .Columns(i).ReadOnly = True
            Next i
            For i = 2 To 2
                .Columns(i).DefaultCellStyle.BackColor = Color.White
                .Columns(i).ReadOnly = False

            Next i
            For i = 3 To .Columns.Count - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
                .Columns(i).ReadOnly = True
                .Columns(i).Visible = False
            Next i

            .Refresh()
        End With

        DataGrDataSede.Columns(0).Width = 150
        DataGrDataSede.Columns(1).Width = 200
        DataGrDataSede.Columns(2).Width = 80
        DataGrDataSede.Columns(3).Visible = False

        DataGrDataSede.Columns(0).HeaderText = "Sede"
        DataGrDataSede.Columns(1).HeaderText = "Stato"
        DataGrDataSede.Columns(2).HeaderText = "Data Chiusura"
        On Error Resume Next
        ' Restores the position saved before the last edit. Under Resume Next an index beyond the
        ' current rows, for example after branches were removed, is ignored instead of raising an
        ' error.
        DataGrDataSede.FirstDisplayedScrollingRowIndex = PosStart1
        DataGrDataSede.Rows(DataGrDataSede.FirstDisplayedScrollingRowIndex).Selected = False
        DataGrDataSede.Rows(PosDgv1).Selected = False

        Exit Sub
L0:
        ' Shows the error, saves the failing SQL text through SalvaInTxtComando, then resumes at
        ' the next statement.
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

    Private Sub DataGrDataSede_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs) Handles DataGrDataSede.DataError
        Dim message = e.ToString
        ' Stops the grid from raising an exception for a value it cannot convert; CellEndEdit then
        ' decides what to keep.
        e.ThrowException = False
    End Sub
    Private Sub DataGrDataSede_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGrDataSede.CellMouseClick
        On Error Resume Next
        If DataGrDataSede Is Nothing Then Exit Sub
        If IsNt(DataGrDataSede.Rows.Count) Then Exit Sub
        ' Column names come from the bound DataTable, so the match uses the source field name, not
        ' the header caption.
        Dim header = DataGrDataSede.Columns(e.ColumnIndex).Name
        Select Case header
            Case "idDataInvio"
                ' A click on the closing-date column starts editing at once, with its content
                ' selected.
                DataGrDataSede.BeginEdit(True)
            Case Else

        End Select

    End Sub
    Private Sub DataGrDataSede_CellBeginEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles DataGrDataSede.CellBeginEdit
        ' Records the scroll position, row, IdSede and old text that CellEndEdit relies on; if the
        ' row has no IdSede, the old text is not captured.
        PosStart1 = DataGrDataSede.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrDataSede.CurrentRow.Index
        If IsNt(DataGrDataSede.Rows(DataGrDataSede.CurrentRow.Index).Cells("IdSede").Value) Then Exit Sub
        C_RigaSede = DataGrDataSede.Rows(DataGrDataSede.CurrentRow.Index).Cells("IdSede").Value

        Dim header = DataGrDataSede.Columns(e.ColumnIndex).Name


        On Error Resume Next
        ' CStr on a DBNull cell raises an error that Resume Next skips, leaving SalvaValore with
        ' its previous value.
        SalvaValore = CStr(DataGrDataSede.Rows(PosDgv1).Cells(header).Value)

    End Sub

    Private Sub DataGrDataSede_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrDataSede.DoubleClick
        PosStart1 = DataGrDataSede.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrDataSede.CurrentRow.Index
        If IsNt(DataGrDataSede.Rows(DataGrDataSede.CurrentRow.Index).Cells("IdSede").Value) Then Exit Sub
        ' Passes the chosen branch through the shared Id_sede to the branch form opened next, then
        ' hides this form.
        Id_sede = DataGrDataSede.Rows(DataGrDataSede.CurrentRow.Index).Cells("IdSede").Value
        Me.Cursor = Cursors.WaitCursor
        TreatForms.LoadForm("frm_elenco_sedi", True)
        Me.Hide()
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub DataGrDataSede_CellEndEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGrDataSede.CellEndEdit
        If DataGrDataSede Is Nothing Then Exit Sub
        If IsNt(DataGrDataSede.Rows.Count) Then Exit Sub
        If IsNt(DataGrDataSede.Rows(DataGrDataSede.CurrentRow.Index).Cells("IdSede").Value) Then Exit Sub
        PosStart1 = DataGrDataSede.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrDataSede.CurrentRow.Index

        Dim header = DataGrDataSede.Columns(e.ColumnIndex).Name
        Dim j As Integer = e.ColumnIndex
        ' Only the idDataInvio column is handled; edits to any other column end here without
        ' touching the database.
        Select Case header
            Case "idDataInvio"

            Case Else
                Exit Sub
        End Select
        Dim CampoNuovo As String = ""

        If Not IsDBNull(DataGrDataSede.Rows(PosDgv1).Cells(header).Value) Then
            CampoNuovo = DataGrDataSede.Rows(PosDgv1).Cells(header).Value
            C_RigaSede = DataGrDataSede.Rows(DataGrDataSede.CurrentRow.Index).Cells("IdSede").Value
        End If
        Dim Data As Boolean
        ' Three outcomes: a cleared cell gets the old text back; an empty value, as judged by
        ' IsNt, resets the saved state without saving; otherwise the text is checked as a date.
        If header = "idDataInvio" Then
            If IsDBNull(DataGrDataSede.Rows(PosDgv1).Cells(header).Value) Then
                DataGrDataSede.Rows(PosDgv1).Cells(header).Value = SalvaValore
                SalvaValore = ""
            ElseIf IsNt(CampoNuovo) Then
                PosStart1 = DataGrDataSede.FirstDisplayedScrollingRowIndex
                PosDgv1 = 0
                PosDgv1 = DataGrDataSede.CurrentRow.Index
                SalvaValore = ""
                C_RigaSede = 0
                Exit Sub
            Else
                Val_Data = CampoNuovo
                ' Formatta_data sets Data to report whether Val_Data is a valid date; when it is
                ' False and Val_Data is not empty, the cell gets the old text back and nothing is
                ' saved.
                Formatta_data(Val_Data, Data)
                If Data = False And Not IsNt(Val_Data) Then
                    DataGrDataSede.Rows(PosDgv1).Cells(j).Value = SalvaValore
                    PosStart1 = DataGrDataSede.FirstDisplayedScrollingRowIndex
                    PosDgv1 = 0
                    PosDgv1 = DataGrDataSede.CurrentRow.Index
                Else
                    sql = "Update elencosedi Set "
                    ' The date text comes from StringaData and the row is chosen by the IdSede
                    ' taken from the edited row.
                    sql = sql & vbCrLf & " idDataInvio = " & StringaData(Val_Data)
                    sql = sql & vbCrLf & "where IdSede = " & C_RigaSede

                    cn.Execute(sql)
                    SalvaValore = ""
                    C_RigaSede = 0
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets captions from Id_LinguaClient; any code other than EN, ES, PO or FR gets the Case Else
    ''' captions.
    ''' </summary>
    Private Sub TraduciFormAvvio_Synchro()
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Button1.Text = "Training"

                Command6.Text = "Export"
                Command9.Text = "Import"
                Frame4.Text = "Branches"

                Label1.Text = "Database:"
                Label21.Text = "Start Menu"

            Case "ES"
                Button1.Text = "Treinamento"

                Command6.Text = "Exportación"
                Command9.Text = "Importación"
                Frame4.Text = "Ramas"

                Label1.Text = "Database:"
                Label21.Text = "Menu De Inicio"
            Case "PO"
                Button1.Text = "Capacitación"

                Command6.Text = "Exportação"
                Command9.Text = "Importação"
                Frame4.Text = "Ramaes"

                Label1.Text = "Database:"
                Label21.Text = "Menu Iniciar"
            Case "FR"
                Button1.Text = "Entraînement"

                Command6.Text = "Exportation"
                Command9.Text = "Importation"
                Frame4.Text = "Branches"

                ' French puts a non-breaking space, ChrW(160), before the colon so the label does
                ' not wrap between the word and its colon.
                Label1.Text = "Database" & ChrW(160) & ":"
                Label21.Text = "Menu Démarrer"

            Case Else
                Button1.Text = "Training"

                Command6.Text = "Esporta"
                Command9.Text = "Importa"
                Frame4.Text = "Gestione sedi"

                Label1.Text = "DataBase:"
                Label21.Text = "Start Menu"
        End Select
    End Sub
End Class
