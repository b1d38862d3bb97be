' Main menu form of the accounting program: each module button opens another form through
' TreatForms.LoadForm and usually hides the menu, while the form events maintain the database
' around a session. Load reads the financial dates and, when V_vellalor is already set, prunes
' Finanziatore. Shown then sets the site, language and flags; for a site id above 1 it cleans
' project and dependency tables and may rebuild AreeGeografiche and Elencocoordinamenti once.
' Activated resets the shared selection ids and form stack each time the menu becomes active
' again, and closing flattens transaction timestamps, calls AccessProcessKill and runs a backup.
' Load, Activated, Shown and both closing handlers run under On Error Resume Next, so a failing
' statement is skipped and the next one runs.
Option Strict Off
Option Explicit On
Imports ADODB
Imports ADODB.CursorLocationEnum
Imports ADODB.CursorOptionEnum
Imports ADODB.CursorTypeEnum
Imports ADODB.EventStatusEnum
Imports System.Data.OleDb
Imports System.Management
Friend Class Avvio_1
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Folder path string, assigned "C:\Coge" during Shown.
	''' </summary>
	Dim Nome As String
    ''' <summary>
    ''' Shows the busy cursor while the anagrafica form loads; here the menu is hidden before the
    ''' load, while several other buttons hide it after the load call.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting

        Me.Hide()
        Call TreatForms.LoadForm("avvio_anagrafica", True)

        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
	''' <summary>
	''' Synchronisation is refused while Id_SedeGlobale is 1; for any other site the Avvio_Synchro
	''' form is loaded and the menu hidden.
	''' </summary>
	Private Sub Command10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command10.Click
		If Identificasede.Id_SedeGlobale = 1 Then
			' All five language variants are assigned to the shared message variables before the
			' box is shown; only S_Ask is passed to MsgBox.
			ITA = "Sei connesso al DataBase Principale!!!!" & vbCrLf & "questa attività non è consentita!!!!!"
			ENG = "You are connected to Main Database," & vbCrLf & "this activity is not allowed!!!!!!!!"
			ESP = "Está conectado a la base de datos principal," & vbCrLf & "esta actividad no está permitida !!!!!!!!"
			POR = "Você está conectado ao banco de dados principal," & vbCrLf & "esta atividade não é permitido !!!!!!!!"
			FRA = "Vous êtes connecté à la base de données principale," & vbCrLf & "Cette activité est pas autorisé !!!!!!!!"
			MsgBox(S_Ask)
		Else
            Call TreatForms.LoadForm("Avvio_Synchro", True)
            Me.Hide()
		End If
	End Sub

	''' <summary>
	''' Opens the company form and hides the menu; no cursor change here.
	''' </summary>
	Private Sub Command15_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command15.Click
        Call TreatForms.LoadForm("Avvio_Azienda", True)

        Me.Hide()
	End Sub

	''' <summary>
	''' Same busy-cursor pattern as the other module buttons, with the menu hidden after the
	''' currencies form is loaded.
	''' </summary>
	Private Sub Command17_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command17.Click
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting

        Call TreatForms.LoadForm("Avvio_Cambi", True)

        Me.Hide()
        Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub

	''' <summary>
	''' Id_conto, Id_Progetto and Id_Fornitore are shared ids; they are zeroed before the views form
	''' loads, so values left from earlier use are not carried into it.
	''' </summary>
	Private Sub Command24_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command24.Click
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting

		Id_conto = 0
		Id_Progetto = 0
		Id_Fornitore = 0

        Call TreatForms.LoadForm("Avvio_contabilita_visualizzazioni", True)

        Me.Hide()

        Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub

	''' <summary>
	''' Opens the orders form, then hides the menu.
	''' </summary>
	Private Sub Command28_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command28.Click
        Call TreatForms.LoadForm("avvio_Impegni", True)
        Me.Hide()
	End Sub

	''' <summary>
	''' Busy cursor while the budget form loads; the menu is hidden after the load call.
	''' </summary>
	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting

        Call TreatForms.LoadForm("avvio_budget", True)

        Me.Hide()

        Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub

	''' <summary>
	''' Same pattern for the book-keeping form: cursor set, form loaded, menu hidden, cursor
	''' restored.
	''' </summary>
	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting

        Call TreatForms.LoadForm("Avvio_contabilita", True)

        Me.Hide()

        Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub

	''' <summary>
	''' Opens the prints form without changing the cursor.
	''' </summary>
	Private Sub Command5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command5.Click

        Call TreatForms.LoadForm("Avvio_stampe", True)

        Me.Hide()
	End Sub

	''' <summary>
	''' Opens the utilities form under the busy cursor.
	''' </summary>
	Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting

		 Call TreatForms.LoadForm("avvio_utilities", True)
        Me.Hide()
        Me.Cursor = System.Windows.Forms.Cursors.Default

	End Sub

	''' <summary>
	''' Opens the balances form and hides the menu.
	''' </summary>
	Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click
        Call TreatForms.LoadForm("Avvia_Bilanci", True)

        Me.Hide()
	End Sub

	''' <summary>
	''' Me.Close raises FormClosing, which performs the timestamp cleanup, AccessProcessKill and the
	''' backup.
	''' </summary>
	Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click
		Me.Close()
        Avvio.Close()

	End Sub

	''' <summary>
	''' SendMail opens without hiding the menu, unlike the module buttons, so both forms stay
	''' visible.
	''' </summary>
	Private Sub Command86_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command86.Click

        Call TreatForms.LoadForm("SendMail", True)

    End Sub

    ''' <summary>
    ''' Opens the financial-plan form and hides the menu.
    ''' </summary>
    Private Sub Command9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command9.Click
        Call TreatForms.LoadForm("Avvio_Previsionali", True)

        Me.Hide()
    End Sub

    ''' <summary>
    ''' A new selection re-derives Id_LinguaClient through F_Lingua and relabels the buttons; an
    ''' empty text is ignored, so nothing changes while the box shows no code.
    ''' </summary>
    Private Sub ComboLingua_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
  Handles ComboLingua.SelectedIndexChanged
        If ComboLingua.Text = "" Then
            Exit Sub
        End If
        Id_LinguaClient = F_Lingua(ComboLingua.Text)
        Call TraduciFormAvvio_1()

    End Sub

    ''' <summary>
    ''' Each time focus enters, the list is rebuilt with the five codes, the text reset to
    ''' F_Lingua("") and its first two characters selected, so a typed code replaces the current
    ''' one.
    ''' </summary>
    Private Sub ComboLingua_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
    Handles ComboLingua.Enter
        On Error Resume Next

        With ComboLingua
            .Items.Clear()
            .Items.Add("EN")
            .Items.Add("ES")
            .Items.Add("FR")
            .Items.Add("IT")
            .Items.Add("PO")

        End With

        ComboLingua.Text = F_Lingua("")
        With ComboLingua
            .SelectionStart = 0 'Seleziona la prima parola e vai sopra
            .SelectionLength = 2
        End With

    End Sub

    ''' <summary>
    ''' Enter (character 13) and Tab (character 9) apply the typed code exactly as a selection
    ''' change does; other keys pass on.
    ''' </summary>
    Private Sub ComboLingua_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) _
    Handles ComboLingua.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If (KeyAscii = System.Windows.Forms.Keys.Enter) Or (KeyAscii = System.Windows.Forms.Keys.Tab) Then

            If ComboLingua.Text = "" Then Exit Sub
            Id_LinguaClient = F_Lingua(ComboLingua.Text)
            Call TraduciFormAvvio_1()

        End If
        ' The character is written back unchanged, and the key is suppressed only when its code is
        ' 0.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Runs on every activation, not only the first, so each time the menu becomes the active
    ''' window the form stack L_Form is reset to this form alone and the shared selection ids and
    ''' CondividiSedi are cleared.
    ''' </summary>
    Private Sub MascheraAttivata(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
Handles MyBase.Activated
        On Error Resume Next

        ReDim L_Form(0)
        I_load = 0
        L_Form(I_load) = "avvio_1"
        Id_Progetto = 0
        Sede_Passaggio = 0
        N_transizione = 0
        ' Text1 is refreshed only when IsNt(Nome_Azienda) is false; otherwise it keeps its earlier
        ' text.
        If Not IsNt(Nome_Azienda) Then
            Text1.Text = Nome_Azienda
        End If
        Id_Scelta = 0
        Id_Fornitore = 0
        Id_Cliente = 0
        Id_Progetto = 0
        CondividiSedi = False
        ' Both names are lower-cased before comparing, so casing never matters: a login of
        ' formazione on a database whose name lacks "training" (e.g. "Coge_Main") is sent to
        ' Avvio_Azienda, while "Coge_Training" keeps the menu.
        If LCase(UserName) = "formazione" And
            Not LCase(Nome_Db) Like "*training*" Then
            Avvio_Azienda.Show()
            Me.Hide()
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Startup work done once the form is visible; DoEvents lets the window paint before the
    ''' language setup and queries below run, and IdSedeGlobal runs before Id_SedeGlobale is tested.
    ''' </summary>
    Private Sub Avvio_1_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim rSql As String
        Application.DoEvents()
        Call IdSedeGlobal()

        ' The language code from F_Lingua("") is used both for Id_LinguaClient and as the combo
        ' text, and the buttons are relabelled before any database work.
        Id_LinguaClient = F_Lingua("")
        With ComboLingua
            .Items.Clear()
            .Items.Add("EN")
            .Items.Add("ES")
            .Items.Add("FR")
            .Items.Add("IT")
            .Items.Add("PO")
        End With

        ComboLingua.Text = F_Lingua("")
        Call TraduciFormAvvio_1()
        Stringa = F_DataEsercizio()
        ' From here on errors are skipped statement by statement, so a failing query or missing
        ' table does not stop the rest of startup.
        On Error Resume Next

        V_vellalor = F_vellalor()

        NomeContabilità = "Partitadoppia"
        ' Only site ids above 1 get the cleanup pass over project and dependency tables; site 1
        ' goes straight to the CONTITITOLI cleanup.
        If Id_SedeGlobale > 1 Then

            ' Keeps at most one IdAreaBil = 0 row per project, and only if it has the smallest
            ' IdAutonumber among all rows of that project. Example: project 7 with zero rows 12
            ' and 15 loses 15; if it also had row 10 with area 3, both zero rows go.
            sql = "Delete From  AreaBilProgetti where idareabil=0 and not idautonumber = (select min(idautonumber) as Minimo" &
                    " from areabilprogetti P where idprogetto= areabilprogetti.idprogetto)"
            Call EseguiSqlComm(sql)


            ' Any zero row that survived the delete is moved to area 1, so after this pair no
            ' AreaBilProgetti row has IdAreaBil = 0.
            sql = "update areabilprogetti  set IdAreaBil = 1 WHERE  idareabil=0"
            Call EseguiSqlComm(sql)

            ' The subquery returns the project of each row's account; a row whose account is
            ' missing from conti gives NULL and is kept, since NULL never compares greater.
            sql = "delete from   contidipendenze where (Select idprogetto from conti where idconto=contiDipendenze.idconto) > 10000001"
            cn.Execute(sql)

            ' Dependency rows without a site are removed before the duplicate check below.
            sql = "delete from   contidipendenze where idsede = 0 or idsede is null"
            cn.Execute(sql)


            ' A site-specific row is dropped when the same account also has a site-1 row: account
            ' 55 with rows for sites 1 and 4 keeps only site 1, while an account with only sites 3
            ' and 4 keeps both.
            sql = "delete from   contidipendenze where idsede > 1 and exists (Select IdSede from contidipendenze C where idconto = contidipendenze.idconto and idsede = 1)"
            cn.Execute(sql)

            ' Accounts listed in tabellacontiutili, tipoanagrafica or TabellaContiUtiliTransfersHq
            ' lose all their dependency rows, whatever the site.
            sql = "delete from   contidipendenze where exists (Select Idconto from tabellacontiutili C where idconto = contidipendenze.idconto)"
            cn.Execute(sql)

            sql = "delete from   contidipendenze where exists (Select Idconto from tipoanagrafica C where idconto = contidipendenze.idconto)"
            cn.Execute(sql)

            sql = "delete from   contidipendenze where exists (Select Idconto from TabellaContiUtiliTransfersHq C where idconto = contidipendenze.idconto)"
            cn.Execute(sql)

            ' Bank-site links without a site are removed the same way as the dependency rows.
            sql = "delete from banchesedi where idsede = 0 or idsede is null "
            cn.Execute(sql)

            ' The AreaBilProgetti pair runs again, so AggiornaApertura and Agg_BudgetStoria start
            ' with no IdAreaBil = 0 rows.
            sql = "Delete From  AreaBilProgetti where idareabil=0 and not idautonumber = (select min(idautonumber) as Minimo" &
                " from areabilprogetti P where idprogetto= areabilprogetti.idprogetto)"

            Call EseguiSqlComm(sql)

            sql = "update areabilprogetti  set IdAreaBil = 1 WHERE  idareabil=0"

            Call EseguiSqlComm(sql)
            Call AggiornaApertura()
            Call Agg_BudgetStoria()

            ' The rebuild is guarded by F_EseguitaSP on the name AggElencocoordinamenti; when that
            ' returns False, F_EseguoSP is called with the same name before both tables are
            ' rebuilt.
            rSql = "AggElencocoordinamenti"
            If Not F_EseguitaSP(rSql) Then
                rSql = "AggElencocoordinamenti"
                F_EseguoSP(rSql)
                Call AggElencocoordinamenti()
            End If

        End If
        ' Runs for every site: CONTITITOLI rows with no BudgetItem are removed at each start, and
        ' again in FormClosed.
        sql = "DELETE FROM CONTITITOLI WHERE  (BudgetItem IS NULL)"
        cn.Execute(sql)

        lblVersion.Text = F_Versione()
        Database_in_sql = True
        On Error Resume Next
        ' The data path is fixed under C:\Coge\Files: with NomeDataBaseDati "Dati.mdf",
        ' Percorso_db becomes "C:\Coge\Files\Dati.mdf".
        NomeFolderTemp = "C:\Coge\Files"
        Percorso_db = NomeFolderTemp & "\" & NomeDataBaseDati

        ' Whatever F_vellalor returns, a company name containing "vellalor" turns on both
        ' V_vellalor and Id_TassoUsd. Otherwise Id_TassoUsd stays False.
        V_vellalor = F_vellalor()

        Id_TassoUsd = False
        If Nome_Azienda Like "*vellalor*" Then
            Id_TassoUsd = True
            V_vellalor = True
        End If

        On Error Resume Next
        Nome = "C:\Coge"
        Id_Progetto = 0
        On Error Resume Next

        Stringa = UsaSedeAmm()

        ' Both transaction strings are set to three blanks rather than transaction keywords.
        StringaBeginTrans = "   "
        StringaCommitTrans = "   "
        NomeContabilità = "Partitadoppia"

        Me.Cursor = System.Windows.Forms.Cursors.Default

        ' ScadenziarioYN is read once here and kept in the shared variable for the rest of the
        ' session.
        ScadenziarioYN = F_Scadenziari()
        On Error Resume Next
        ' conti rows whose idConto is NULL are removed before Azzera_Variabili runs.
        Call EseguiSqlComm("DELETE FROM conti Where (idConto Is Null)")

        Call Azzera_Variabili()

        ' IdSedeGlobal is called a second time; its result is written to Text1 and at once
        ' replaced by Nome_Azienda, so the box shows the company name.
        Text1.Text = IdSedeGlobal()
        Text1.Text = Nome_Azienda

        On Error Resume Next

        ' Is_Coordinamento is True for any non-zero value F_Coordinamento returns for this site: 0
        ' gives False, 5 gives True.
        Is_Coordinamento = (F_Coordinamento(Id_SedeGlobale) <> 0)

    End Sub
    ''' <summary>
    ''' Shutdown maintenance, run as soon as this form starts to close, whether through Command8 or
    ''' the window.
    ''' </summary>
    Private Sub Avvio_1_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) _
    Handles MyBase.FormClosing
        On Error Resume Next

        ' Three UPDATE statements go to the server as one batch; each sets a datetime column to
        ' midnight where it has a time part, so 14:30 on a day becomes 00:00 of that day and rows
        ' already at midnight are untouched.
        sql = " UPDATE  partitadoppia    SET     DataTransazione =cast(DataTransazione as date)"
        sql = sql & vbCrLf & " WHERE cast(DataTransazione as time) > '00:00'"
        sql = sql & vbCrLf & " UPDATE  partitadoppia    SET     DataReport =cast(DataReport as date)"
        sql = sql & vbCrLf & " WHERE cast(DataReport as time) > '00:00'"
        sql = sql & vbCrLf & " UPDATE  partitadoppia    SET     DataFattura=cast(DataFattura as date)"
        sql = sql & vbCrLf & " WHERE cast(DataFattura as time) > '00:00'"
        cn.Execute(sql)

        ' EliminaTabTempo and AccessProcessKill run before the backup, and the backup outcome is
        ' reported either way.
        Call EliminaTabTempo()
        AccessProcessKill()
        If BackupDatabase.BackupDb Then


            MsgBox("Backup Done!!")
        Else
            MsgBox("Error Backup!!!")
        End If


        Dim Cancel As Short = eventArgs.Cancel
        Dim UnloadMode As Short = eventArgs.CloseReason
        ' Avvio is closed, then End stops the whole application immediately.
        Avvio.Close()
        End
    End Sub

    ''' <summary>
    ''' Repeats the CONTITITOLI cleanup from Shown, AccessProcessKill and the backup, then closes
    ''' About and Avvio.
    ''' </summary>
    Private Sub Avvio_1_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) _
    Handles MyBase.FormClosed
        On Error Resume Next
        sql = "DELETE FROM CONTITITOLI WHERE  (BudgetItem IS NULL)"

        cn.Execute(sql)
        AccessProcessKill()
        If BackupDatabase.BackupDb Then
            MsgBox("Backup Done!!")
        Else
            MsgBox("Error Backup!!!")
        End If

        About.Close()
        Avvio.Close()
    End Sub
    ''' <summary>
    ''' On-demand backup: BackupDb is tested as a Boolean, True showing Done and False the error
    ''' message.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If BackupDatabase.BackupDb Then
            MsgBox("Done!!")
        Else
            MsgBox("Error Backup!!!")

        End If

    End Sub

    ''' <summary>
    ''' Runs before Shown, so the SQL version label and the balance, year and year-end dates are in
    ''' their shared variables before startup maintenance begins.
    ''' </summary>
    Private Sub Avvio_1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        On Error Resume Next
        Label3.Text = "SQL Ver.:   " & VerSql

        Id_DataBilancio = F_DataBilancio()

        Id_DataEsercizio = F_DataEsercizio()
        Id_DataChiusuraEsercizio = F_DataChiusuraEsercizio()


        NomeContabilità = "PartitaDoppia"
        ' Load runs before Shown, so this test sees V_vellalor as it was before Shown assigns it
        ' from F_vellalor and the company name.
        If V_vellalor Then
            ' Maps each financier to a local site from its id: 312345 / 100000 gives 3, and the
            ' next statement then deletes that row, so only financiers whose result is 1 remain.
            sql = "UPDATE Finanziatore set idSedeLocale = Round(idFinanziatore/100000, 0)"
            cn.Execute(sql)
            sql = "Delete from Finanziatore where not IdSedelocale =1 "
            cn.Execute(sql)
        End If
    End Sub
    ''' <summary>
    ''' Drops and recreates AreeGeografiche and Elencocoordinamenti with the same 14 columns and
    ''' fills each with the same 22 fixed rows in five IdAreaGeo groups. Only the eight listed
    ''' columns get values; idDipendenza, Dipendenza, idstatoDipendenza, ComodoAutoNumberSede and
    ''' IdSedelocale stay NULL, and IdAutonumber is numbered 1 to 22 by IDENTITY in insertion order.
    ''' </summary>
    Private Sub AggElencocoordinamenti()

        ' There is no error handler here, so if this DROP or any later statement fails, control
        ' returns to Shown's Resume Next and the rest of this routine is skipped.
        sql = " DROP TABLE AreeGeografiche"
        cn.Execute(sql)
        sql = " CREATE TABLE AreeGeografiche ("
        sql = sql & vbCrLf & " IdAutonumber int IDENTITY(1,1) NOT NULL,"
        sql = sql & vbCrLf & " IdAreaGeo int NULL,"
        sql = sql & vbCrLf & " Descrizione char(50) NULL,"
        sql = sql & vbCrLf & " IdSede int NULL,"
        sql = sql & vbCrLf & " IdSedePrincipale int NOT NULL,"
        sql = sql & vbCrLf & " idstatoCoordinamento int NULL,"
        sql = sql & vbCrLf & " Coordinamento nvarchar(255) NULL,"
        sql = sql & vbCrLf & " idstatoSede int NULL,"
        sql = sql & vbCrLf & " Sede nvarchar(255) NULL,"
        sql = sql & vbCrLf & " idDipendenza int NULL,"
        sql = sql & vbCrLf & " Dipendenza nvarchar(255) NULL,"
        sql = sql & vbCrLf & " idstatoDipendenza int NULL,"
        sql = sql & vbCrLf & " ComodoAutoNumberSede int NULL,"
        sql = sql & vbCrLf & " IdSedelocale int NULL"
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)

        ' Rows of one IdAreaGeo share Descrizione and IdSedePrincipale, each row repeats
        ' idstatoSede in idstatoCoordinamento, and only IdSede, the state ids and Sede differ.
        ' Group 10 has five rows.
        sql = " INSERT INTO AreeGeografiche (IdAreaGeo, Descrizione, IdSede, IdSedePrincipale, idstatoCoordinamento, Coordinamento, idstatoSede, Sede) VALUES (10, 'COORDINAMENTO ECA', 2, 33, 141, 'COORDINAMENTO ECA', 141, 'NAIROBI')"
        cn.Execute(sql)
        sql = " INSERT INTO AreeGeografiche (IdAreaGeo, Descrizione, IdSede, IdSedePrincipale, idstatoCoordinamento, Coordinamento, idstatoSede, Sede) VALUES (10, 'COORDINAMENTO ECA', 39, 33, 289, 'COORDINAMENTO ECA', 289, 'DUNGU')"
        cn.Execute(sql)
        sql = " INSERT INTO AreeGeografiche (IdAreaGeo, Descrizione, IdSede, IdSedePrincipale, idstatoCoordinamento, Coordinamento, idstatoSede, Sede) VALUES (10, 'COORDINAMENTO ECA', 43, 33, 304, 'COORDINAMENTO ECA', 304, 'JUBA')"
        cn.Execute(sql)
        sql = " INSERT INTO AreeGeografiche (IdAreaGeo, Descrizione, IdSede, IdSedePrincipale, idstatoCoordinamento, Coordinamento, idstatoSede, Sede) VALUES (10, 'COORDINAMENTO ECA', 66, 33, 127, 'COORDINAMENTO ECA', 127, 'BANGUI')"
        cn.Execute(sql)
        sql = " INSERT INTO AreeGeografiche (IdAreaGeo, Descrizione, IdSede, IdSedePrincipale, idstatoCoordinamento, Coordinamento, idstatoSede, Sede) VALUES (10, 'COORDINAMENTO ECA', 90, 33, 145, 'COORDINAMENTO ECA', 145, 'TRIPOLI')"
        cn.Execute(sql)

        ' Group 13 has five rows, all with the same IdSedePrincipale.
        sql = " INSERT INTO AreeGeografiche (IdAreaGeo, Descrizione, IdSede, IdSedePrincipale, idstatoCoordinamento, Coordinamento, idstatoSede, Sede) VALUES (13, 'COORDINAMENTO ME', 11, 34, 88, 'COORDINAMENTO ME', 88, 'TIRO')"
        cn.Execute(sql)
        sql = " INSERT INTO AreeGeografiche (IdAreaGeo, Descrizione, IdSede, IdSedePrincipale, idstatoCoordinamento, Coordinamento, idstatoSede, Sede) VALUES (13, 'COORDINAMENTO ME', 19, 34, 105, 'COORDINAMENTO ME', 105, 'ADEN')"
        cn.Execute(sql)
        sql = " INSERT INTO AreeGeografiche (IdAreaGeo, Descrizione, IdSede, IdSedePrincipale, idstatoCoordinamento, Coordinamento, idstatoSede, Sede) VALUES (13, 'COORDINAMENTO ME', 54, 34, 79, 'COORDINAMENTO ME', 79, 'AMMAN JOR')"
        cn.Execute(sql)
        sql = " INSERT INTO AreeGeografiche (IdAreaGeo, Descrizione, IdSede, IdSedePrincipale, idstatoCoordinamento, Coordinamento, idstatoSede, Sede) VALUES (13, 'COORDINAMENTO ME', 63, 34, 84, 'COORDINAMENTO ME', 84, 'ERBIL')"
        cn.Execute(sql)
        sql = " INSERT INTO AreeGeografiche (IdAreaGeo, Descrizione, IdSede, IdSedePrincipale, idstatoCoordinamento, Coordinamento, idstatoSede, Sede) VALUES (13, 'COORDINAMENTO ME', 101, 34, 99, 'COORDINAMENTO ME', 99, 'DAMASCO')"
        cn.Execute(sql)

        ' Group 11 has six rows, the largest group.
        sql = " INSERT INTO AreeGeografiche (IdAreaGeo, Descrizione, IdSede, IdSedePrincipale, idstatoCoordinamento, Coordinamento, idstatoSede, Sede) VALUES (11, 'COORDINAMENTO WA', 28, 51, 128, 'COORDINAMENTO WA', 128, 'NDJAMENA')"
        cn.Execute(sql)
        sql = " INSERT INTO AreeGeografiche (IdAreaGeo, Descrizione, IdSede, IdSedePrincipale, idstatoCoordinamento, Coordinamento, idstatoSede, Sede) VALUES (11, 'COORDINAMENTO WA', 73, 51, 125, 'COORDINAMENTO WA', 125, 'YAOUNDE')"
        cn.Execute(sql)
        sql = " INSERT INTO AreeGeografiche (IdAreaGeo, Descrizione, IdSede, IdSedePrincipale, idstatoCoordinamento, Coordinamento, idstatoSede, Sede) VALUES (11, 'COORDINAMENTO WA', 75, 51, 154, 'COORDINAMENTO WA', 154, 'ABUJA')"
        cn.Execute(sql)
        sql = " INSERT INTO AreeGeografiche (IdAreaGeo, Descrizione, IdSede, IdSedePrincipale, idstatoCoordinamento, Coordinamento, idstatoSede, Sede) VALUES (11, 'COORDINAMENTO WA', 97, 51, 153, 'COORDINAMENTO WA', 153, 'NIAMEY')"
        cn.Execute(sql)
        sql = " INSERT INTO AreeGeografiche (IdAreaGeo, Descrizione, IdSede, IdSedePrincipale, idstatoCoordinamento, Coordinamento, idstatoSede, Sede) VALUES (11, 'COORDINAMENTO WA', 104, 51, 173, 'COORDINAMENTO WA', 173, 'OUAGADOUGOU')"
        cn.Execute(sql)
        sql = " INSERT INTO AreeGeografiche (IdAreaGeo, Descrizione, IdSede, IdSedePrincipale, idstatoCoordinamento, Coordinamento, idstatoSede, Sede) VALUES (11, 'COORDINAMENTO WA', 180, 51, 162, 'COORDINAMENTO WA', 162, 'DAKAR')"
        cn.Execute(sql)

        ' Group 15 has four rows.
        sql = " INSERT INTO AreeGeografiche (IdAreaGeo, Descrizione, IdSede, IdSedePrincipale, idstatoCoordinamento, Coordinamento, idstatoSede, Sede) VALUES (15, 'COORDINAMENTO ERRO', 164, 158, 83, 'COORDINAMENTO  ERRO', 83, 'TEHRAN')"
        cn.Execute(sql)
        sql = " INSERT INTO AreeGeografiche (IdAreaGeo, Descrizione, IdSede, IdSedePrincipale, idstatoCoordinamento, Coordinamento, idstatoSede, Sede) VALUES (15, 'COORDINAMENTO ERRO', 173, 158, 42, 'COORDINAMENTO  ERRO', 42, 'CHISINAU')"
        cn.Execute(sql)
        sql = " INSERT INTO AreeGeografiche (IdAreaGeo, Descrizione, IdSede, IdSedePrincipale, idstatoCoordinamento, Coordinamento, idstatoSede, Sede) VALUES (15, 'COORDINAMENTO ERRO', 4, 158, 59, 'COORDINAMENTO  ERRO', 59, 'KABUL')"
        cn.Execute(sql)
        sql = " INSERT INTO AreeGeografiche (IdAreaGeo, Descrizione, IdSede, IdSedePrincipale, idstatoCoordinamento, Coordinamento, idstatoSede, Sede) VALUES (15, 'COORDINAMENTO ERRO', 176, 158, 40, 'COORDINAMENTO  ERRO', 40, 'KIEV')"
        cn.Execute(sql)

        ' Group 14 has two rows.
        sql = " INSERT INTO AreeGeografiche (IdAreaGeo, Descrizione, IdSede, IdSedePrincipale, idstatoCoordinamento, Coordinamento, idstatoSede, Sede) VALUES (14, 'COORDINAMENTO SA', 103, 159, 231, 'COORDINAMENTO  SA', 231, 'BOGOTA')"
        cn.Execute(sql)
        sql = " INSERT INTO AreeGeografiche (IdAreaGeo, Descrizione, IdSede, IdSedePrincipale, idstatoCoordinamento, Coordinamento, idstatoSede, Sede) VALUES (14, 'COORDINAMENTO SA', 118, 159, 241, 'COORDINAMENTO  SA', 241, 'CARACAS')"
        cn.Execute(sql)

        ' Elencocoordinamenti gets the identical schema and the identical rows, so both tables
        ' start out as copies.
        sql = " DROP TABLE Elencocoordinamenti"
        cn.Execute(sql)
        sql = " CREATE TABLE Elencocoordinamenti ("
        sql = sql & vbCrLf & " IdAutonumber int IDENTITY(1,1) NOT NULL,"
        sql = sql & vbCrLf & " IdAreaGeo int NULL,"
        sql = sql & vbCrLf & " Descrizione char(50) NULL,"
        sql = sql & vbCrLf & " IdSede int NULL,"
        sql = sql & vbCrLf & " IdSedePrincipale int NOT NULL,"
        sql = sql & vbCrLf & " idstatoCoordinamento int NULL,"
        sql = sql & vbCrLf & " Coordinamento nvarchar(255) NULL,"
        sql = sql & vbCrLf & " idstatoSede int NULL,"
        sql = sql & vbCrLf & " Sede nvarchar(255) NULL,"
        sql = sql & vbCrLf & " idDipendenza int NULL,"
        sql = sql & vbCrLf & " Dipendenza nvarchar(255) NULL,"
        sql = sql & vbCrLf & " idstatoDipendenza int NULL,"
        sql = sql & vbCrLf & " ComodoAutoNumberSede int NULL,"
        sql = sql & vbCrLf & " IdSedelocale int NULL"
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)

        sql = " INSERT INTO Elencocoordinamenti (IdAreaGeo, Descrizione, IdSede, IdSedePrincipale, idstatoCoordinamento, Coordinamento, idstatoSede, Sede) VALUES (10, 'COORDINAMENTO ECA', 2, 33, 141, 'COORDINAMENTO ECA', 141, 'NAIROBI')"
        cn.Execute(sql)
        sql = " INSERT INTO Elencocoordinamenti (IdAreaGeo, Descrizione, IdSede, IdSedePrincipale, idstatoCoordinamento, Coordinamento, idstatoSede, Sede) VALUES (10, 'COORDINAMENTO ECA', 39, 33, 289, 'COORDINAMENTO ECA', 289, 'DUNGU')"
        cn.Execute(sql)
        sql = " INSERT INTO Elencocoordinamenti (IdAreaGeo, Descrizione, IdSede, IdSedePrincipale, idstatoCoordinamento, Coordinamento, idstatoSede, Sede) VALUES (10, 'COORDINAMENTO ECA', 43, 33, 304, 'COORDINAMENTO ECA', 304, 'JUBA')"
        cn.Execute(sql)
        sql = " INSERT INTO Elencocoordinamenti (IdAreaGeo, Descrizione, IdSede, IdSedePrincipale, idstatoCoordinamento, Coordinamento, idstatoSede, Sede) VALUES (10, 'COORDINAMENTO ECA', 66, 33, 127, 'COORDINAMENTO ECA', 127, 'BANGUI')"
        cn.Execute(sql)
        sql = " INSERT INTO Elencocoordinamenti (IdAreaGeo, Descrizione, IdSede, IdSedePrincipale, idstatoCoordinamento, Coordinamento, idstatoSede, Sede) VALUES (10, 'COORDINAMENTO ECA', 90, 33, 145, 'COORDINAMENTO ECA', 145, 'TRIPOLI')"
        cn.Execute(sql)

        sql = " INSERT INTO Elencocoordinamenti (IdAreaGeo, Descrizione, IdSede, IdSedePrincipale, idstatoCoordinamento, Coordinamento, idstatoSede, Sede) VALUES (13, 'COORDINAMENTO ME', 11, 34, 88, 'COORDINAMENTO ME', 88, 'TIRO')"
        cn.Execute(sql)
        sql = " INSERT INTO Elencocoordinamenti (IdAreaGeo, Descrizione, IdSede, IdSedePrincipale, idstatoCoordinamento, Coordinamento, idstatoSede, Sede) VALUES (13, 'COORDINAMENTO ME', 19, 34, 105, 'COORDINAMENTO ME', 105, 'ADEN')"
        cn.Execute(sql)
        sql = " INSERT INTO Elencocoordinamenti (IdAreaGeo, Descrizione, IdSede, IdSedePrincipale, idstatoCoordinamento, Coordinamento, idstatoSede, Sede) VALUES (13, 'COORDINAMENTO ME', 54, 34, 79, 'COORDINAMENTO ME', 79, 'AMMAN JOR')"
        cn.Execute(sql)
        sql = " INSERT INTO Elencocoordinamenti (IdAreaGeo, Descrizione, IdSede, IdSedePrincipale, idstatoCoordinamento, Coordinamento, idstatoSede, Sede) VALUES (13, 'COORDINAMENTO ME', 63, 34, 84, 'COORDINAMENTO ME', 84, 'ERBIL')"
        cn.Execute(sql)
        sql = " INSERT INTO Elencocoordinamenti (IdAreaGeo, Descrizione, IdSede, IdSedePrincipale, idstatoCoordinamento, Coordinamento, idstatoSede, Sede) VALUES (13, 'COORDINAMENTO ME', 101, 34, 99, 'COORDINAMENTO ME', 99, 'DAMASCO')"
        cn.Execute(sql)

        sql = " INSERT INTO Elencocoordinamenti (IdAreaGeo, Descrizione, IdSede, IdSedePrincipale, idstatoCoordinamento, Coordinamento, idstatoSede, Sede) VALUES (11, 'COORDINAMENTO WA', 28, 51, 128, 'COORDINAMENTO WA', 128, 'NDJAMENA')"
        cn.Execute(sql)
        sql = " INSERT INTO Elencocoordinamenti (IdAreaGeo, Descrizione, IdSede, IdSedePrincipale, idstatoCoordinamento, Coordinamento, idstatoSede, Sede) VALUES (11, 'COORDINAMENTO WA', 73, 51, 125, 'COORDINAMENTO WA', 125, 'YAOUNDE')"
        cn.Execute(sql)
        sql = " INSERT INTO Elencocoordinamenti (IdAreaGeo, Descrizione, IdSede, IdSedePrincipale, idstatoCoordinamento, Coordinamento, idstatoSede, Sede) VALUES (11, 'COORDINAMENTO WA', 75, 51, 154, 'COORDINAMENTO WA', 154, 'ABUJA')"
        cn.Execute(sql)
        sql = " INSERT INTO Elencocoordinamenti (IdAreaGeo, Descrizione, IdSede, IdSedePrincipale, idstatoCoordinamento, Coordinamento, idstatoSede, Sede) VALUES (11, 'COORDINAMENTO WA', 97, 51, 153, 'COORDINAMENTO WA', 153, 'NIAMEY')"
        cn.Execute(sql)
        sql = " INSERT INTO Elencocoordinamenti (IdAreaGeo, Descrizione, IdSede, IdSedePrincipale, idstatoCoordinamento, Coordinamento, idstatoSede, Sede) VALUES (11, 'COORDINAMENTO WA', 104, 51, 173, 'COORDINAMENTO WA', 173, 'OUAGADOUGOU')"
        cn.Execute(sql)
        sql = " INSERT INTO Elencocoordinamenti (IdAreaGeo, Descrizione, IdSede, IdSedePrincipale, idstatoCoordinamento, Coordinamento, idstatoSede, Sede) VALUES (11, 'COORDINAMENTO WA', 180, 51, 162, 'COORDINAMENTO WA', 162, 'DAKAR')"
        cn.Execute(sql)

        sql = " INSERT INTO Elencocoordinamenti (IdAreaGeo, Descrizione, IdSede, IdSedePrincipale, idstatoCoordinamento, Coordinamento, idstatoSede, Sede) VALUES (15, 'COORDINAMENTO ERRO', 164, 158, 83, 'COORDINAMENTO  ERRO', 83, 'TEHRAN')"
        cn.Execute(sql)
        sql = " INSERT INTO Elencocoordinamenti (IdAreaGeo, Descrizione, IdSede, IdSedePrincipale, idstatoCoordinamento, Coordinamento, idstatoSede, Sede) VALUES (15, 'COORDINAMENTO ERRO', 173, 158, 42, 'COORDINAMENTO  ERRO', 42, 'CHISINAU')"
        cn.Execute(sql)
        sql = " INSERT INTO Elencocoordinamenti (IdAreaGeo, Descrizione, IdSede, IdSedePrincipale, idstatoCoordinamento, Coordinamento, idstatoSede, Sede) VALUES (15, 'COORDINAMENTO ERRO', 4, 158, 59, 'COORDINAMENTO  ERRO', 59, 'KABUL')"
        cn.Execute(sql)
        sql = " INSERT INTO Elencocoordinamenti (IdAreaGeo, Descrizione, IdSede, IdSedePrincipale, idstatoCoordinamento, Coordinamento, idstatoSede, Sede) VALUES (15, 'COORDINAMENTO ERRO', 176, 158, 40, 'COORDINAMENTO  ERRO', 40, 'KIEV')"
        cn.Execute(sql)

        sql = " INSERT INTO Elencocoordinamenti (IdAreaGeo, Descrizione, IdSede, IdSedePrincipale, idstatoCoordinamento, Coordinamento, idstatoSede, Sede) VALUES (14, 'COORDINAMENTO SA', 103, 159, 231, 'COORDINAMENTO  SA', 231, 'BOGOTA')"
        cn.Execute(sql)
        sql = " INSERT INTO Elencocoordinamenti (IdAreaGeo, Descrizione, IdSede, IdSedePrincipale, idstatoCoordinamento, Coordinamento, idstatoSede, Sede) VALUES (14, 'COORDINAMENTO SA', 118, 159, 241, 'COORDINAMENTO  SA', 241, 'CARACAS')"
        cn.Execute(sql)

    End Sub
    ''' <summary>
    ''' Relabels thirteen controls from Id_LinguaClient: EN, ES, PO and FR have their own texts, and
    ''' any other value, including IT or empty, gets the Italian ones. Command8, Command10 and
    ''' Command86 are not touched, and lblLabels0 reads DataBase in every case.
    ''' </summary>
    Private Sub TraduciFormAvvio_1()
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"

                Button1.Text = "Backups"
                Command1.Text = "Basic Tables"
                Command15.Text = "Change Company"
                Command17.Text = "Currencies"
                Command24.Text = "Views"
                Command28.Text = "Orders"
                Command3.Text = "Budgets"
                Command4.Text = "Book-Keeping"
                Command5.Text = "Prints"
                Command6.Text = "Utilities"
                Command7.Text = "Trial Balances"
                Command9.Text = "Financial Plan"
                lblLabels0.Text = "DataBase"

            Case "ES"

                Button1.Text = "Copias de seguridad"
                Command1.Text = "Base de datos maestros"
                Command15.Text = "Cambio de empresa"
                Command17.Text = "Monedas"
                Command24.Text = "Vistas"
                Command28.Text = "Pedidos"
                Command3.Text = "Presupuestos"
                Command4.Text = "Escrituração"
                Command5.Text = "Imprime"
                Command6.Text = "Utilidades"
                Command7.Text = "Balances"
                Command9.Text = "Plan financiero"
                lblLabels0.Text = "DataBase"

            Case "PO"

                Button1.Text = "Cópias de segurança"
                Command1.Text = "Base de dados mestre"
                Command15.Text = "Mude banco de dados"
                Command17.Text = "Moedas"
                Command24.Text = "Visualizações"
                Command28.Text = "Pedidos"
                Command3.Text = "Orçamentos"
                Command4.Text = "Teneduría de libros"
                Command5.Text = "Impressões"
                Command6.Text = "Utilities"
                Command7.Text = "Balanço"
                Command9.Text = "Plano financeiro"
                lblLabels0.Text = "DataBase"

            Case "FR"

                Button1.Text = "Sauvegardes"
                Command1.Text = "Base de données de base"
                Command15.Text = "Change Company"
                Command17.Text = "Devises"
                Command24.Text = "Vues"
                Command28.Text = "Ordres"
                Command3.Text = "Budgets"
                Command4.Text = "Tenue de livre compte"
                Command5.Text = "Affiches"
                Command6.Text = "Utilitaires"
                Command7.Text = "Balances"
                Command9.Text = "Plan financier"
                lblLabels0.Text = "DataBase"

            Case Else

                Button1.Text = "Backup"
                Command1.Text = "Tabelle di Base"
                Command15.Text = "Cambia Database"
                Command17.Text = "Valute"
                Command24.Text = "Visualizzazioni"
                Command28.Text = "Orders"
                Command3.Text = "Budgets"
                Command4.Text = "Contabilità"
                Command5.Text = "Stampe"
                Command6.Text = "Utilities"
                Command7.Text = "Bilanci"
                Command9.Text = "Piano Finanziario"
                lblLabels0.Text = "DataBase"

        End Select

    End Sub

End Class
