' Serves as the program's start menu. Each button checks a permission flag where needed, opens
' another start form by name through LoadForm and then hides this menu. The language combo
' retranslates every caption through TraduciFormAvvio_1. On Shown the form reads the language, the
' latest transaction date and the debit-note setting, then runs cleanup deletes and updates on
' project areas, account dependencies and branch banks before calling Azzera_Variabili. Activated
' resets the selection globals each time the menu comes to the front. Closing either calls
' Back_Form or calls GestisciExcel.AccessProcessKill and EliminaTabTempo and ends the program,
' depending on F_Version(0).
Imports VB = Microsoft.VisualBasic
Friend Class Avvio_1
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Maps the chosen edition to ApriDbSede.Stringa through F_Version. Only the three listed texts
	''' change it; any other text leaves the previous value in place.
	''' </summary>
	Private Sub Combo1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo1.SelectedIndexChanged
        If IsNt(Combo1.Text) Then Exit Sub
        '
		Select Case Combo1.Text
			Case "Gestione Iva"
                ApriDbSede.Stringa = F_Version(1)
			Case "Standard"
                ApriDbSede.Stringa = F_Version(3)
			Case "Easy" 
                ApriDbSede.Stringa = F_Version(4)
		End Select
		
	End Sub
	
	Private Sub Combo1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo1.Enter
		With Combo1
            ' Selects the whole current text on focus so that typing replaces it. For an empty
            ' text Len gives 0, which makes an empty selection.
            .Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub Combo1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Combo1.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		' Enter (13) repeats the mapping from SelectedIndexChanged so that a typed edition also
		' takes effect. Setting Handled stops the control from processing the Enter key further.
		If KeyAscii = 13 Then
			eventArgs.Handled = True
            If IsNt(Combo1.Text) Then Exit Sub

            Select Case (Combo1.Text)
                Case "Gestione Iva"
                    ApriDbSede.Stringa = F_Version(1)
                Case "Standard"
                    ApriDbSede.Stringa = F_Version(3)
                Case "Easy"
                    ApriDbSede.Stringa = F_Version(4)
            End Select
		End If
		' Writes back the same character, so every other key reaches the control unchanged.
		eventArgs.KeyChar = Chr(KeyAscii)
	End Sub
	
	
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		Dim n As String
		n = "Avvio_Anagrafica"
        ' The menu is hidden rather than closed, so Activated runs its resets again when the menu
        ' is shown later.
        LoadForm(n, True)
		Me.Hide()
	End Sub
	
	
	Private Sub Command10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command10.Click
		Dim n As String
		' AB_Bilancio gates access. When it is not set, the user sees S_NonAutorizzato and the
		' menu stays visible.
		If AB_Bilancio = False Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
		End If
		n = "Avvia_Bilanci"
        LoadForm(n, True)
		Me.Hide()
	End Sub
	
	
	Private Sub Command13_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command13.Click
		Dim n As String
		n = "Avvio_stampe"
        LoadForm(n, True)
		Me.Hide()
	End Sub
	
	
	Private Sub Command14_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command14.Click
		Dim n As String
		If AB_Iva = False Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
		End If
		n = "Avvio_Iva"
        LoadForm(n, True)
		Me.Hide()
	End Sub
	
	
	Private Sub Command15_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command15.Click
        ' Shows Avvio_Azienda directly instead of going through LoadForm.
        Avvio_Azienda.Show()
        Me.Hide()
	End Sub
	
	Private Sub Command16_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command16.Click
		Dim n As String
		n = "Avvio_Scadenziario"
        LoadForm(n, True)
		Me.Hide()
	End Sub
	
	
	Private Sub Command17_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command17.Click
        Dim n As String
        ' The wait cursor covers the time LoadForm takes and is restored only after the menu is
        ' hidden.
        Me.Cursor = Cursors.WaitCursor
        n = "Avvio_Cambi"
        LoadForm(n, True)
		Me.Hide()
		Me.Cursor = Cursors.Default
	End Sub
	
	
	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
		Dim n As String
        Me.Cursor = Cursors.WaitCursor
        ' E_UpdateDataFattura runs every time, before the budget form is loaded.
        E_UpdateDataFattura()
        n = "Avvio_budget"
        LoadForm(n, True)
        Me.Hide()
		Me.Cursor = Cursors.Default
	End Sub
	
	
	
	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		Dim n As String
        Me.Cursor = Cursors.WaitCursor
        n = "Avvio_contabilita"
        LoadForm(n, True)
        Me.Hide()
		Me.Cursor = Cursors.Default
	End Sub
	
	
	Private Sub Command5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command5.Click
		Dim n As String
		' AB_Progetta gates access in the same way AB_Bilancio does for Command10.
		If AB_Progetta = False Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
		End If
		n = "Avvio_Previsionali"
        LoadForm(n, True)
		Me.Hide()
	End Sub
	
	Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click
		Dim n As String
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		n = "Avvio_utilities"
        LoadForm(n, True)
		Me.Hide()
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click
		Dim n As String
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		' Disabling the menu while LoadForm runs keeps clicks from reaching it. It is enabled
		' again before it is hidden.
		Me.Enabled = False
		n = "Avvio_contabilita_Visualizzazioni"
        LoadForm(n, True)
		Me.Enabled = True
		Me.Hide()
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
			
	Private Sub ChiudiAzienda()
		' Errors are ignored so that each later close still runs if an earlier one fails, for
		' example when one of them is already closed.
		On Error Resume Next
		Close_rrcd()
        GestisciExcel.AccessProcessKill()
        cn.Close()
        cnn.Close()
	End Sub
	Private Sub MascheraAttivata(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		
		' Seeds L_Form with this menu as its first entry, but only while I_load holds DBNull.
		If IsDBNull(I_load) Then
			I_load = 0
			ReDim L_Form(I_load)
			L_Form(I_load) = "Avvio_1"
		End If
		
		' Clears the project, branch and selection globals so that the next form opened starts
		' without earlier choices.
		Id_Progetto = 0
		Sede_Passaggio = 0
        N_transizione = 0
		If Not IsNt(Nome_Azienda) Then Text1.Text = Nome_Azienda
        Id_Scelta = 0
		Id_Fornitore = 0
		Id_Cliente = 0
		Id_Progetto = 0
		CondividiSedi = False
		
		' Reloads the balance, fiscal-year and year-end dates on every activation, so changes made
		' in other forms show up here.
		Id_DataBilancio = F_DataBilancio
		Id_DataEsercizio = F_DataEsercizio
        Id_DataChiusuraEsercizio = F_DataChiusuraEsercizio
        '
        If LCase(UserName) = "formazione" And Not LCase(Nome_Db) Like "*training*" Then
            Avvio_Azienda.Show()
            Me.Hide()
        End If
    End Sub
	
	Private Sub Avvio_1_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		On Error Resume Next
        ' Resume Next keeps a failure in reading VerSql from stopping the load.
        Label3.Text = "SQL Ver.:   " & VerSql
        NomeContabilità = "Partitadoppia"
	End Sub
	
	Private Sub Avvio_1_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		' When F_Version(0) is 2, closing returns through Back_Form. Otherwise cleanup runs and
		' the End statement terminates the whole program, so nothing after it executes.
		If F_Version(0) = 2 Then
			On Error Resume Next
			Back_Form()
		Else
			On Error Resume Next
			EliminaTabTempo()
			GestisciExcel.AccessProcessKill()
			Dim Cancel As Boolean = eventArgs.Cancel
			Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
			End
		End If
	End Sub 
	
	Private Sub Form_Terminate_Renamed()
		On Error Resume Next
		cn.Close()
	End Sub
	
	Private Sub Avvio_1_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		On Error Resume Next
		' Uses the same split as FormClosing; the non-2 branch also closes About.
		If F_Version(0) = 2 Then
			On Error Resume Next
		Else
			GestisciExcel.AccessProcessKill()
			EliminaTabTempo()
			About.Close()
		End If
	End Sub
	
	Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
		' The permission check comes after the wait cursor is set, so the refusal path restores
		' the cursor before exiting.
		Me.Cursor = Cursors.WaitCursor
		If AB_Synchro = False Then
            MsgBox(S_NonAutorizzato)
            Me.Cursor = Cursors.Default
            Exit Sub
		End If
		Dim n As String
		n = "Avvio_synchro"
        LoadForm(n, True)
		Me.Cursor = Cursors.Default
		Me.Hide()
	End Sub
	
	Private Sub ComboLingua_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.SelectedIndexChanged
        ' An empty text is skipped, so Id_LinguaClient is not replaced by a lookup of nothing.
        If ComboLingua.Text <> "" Then
            Id_LinguaClient = F_Lingua(ComboLingua.Text)
            Call TraduciFormAvvio_1()
        End If
	End Sub
	
	Private Sub ComboLingua_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.Enter
		On Error Resume Next
		With ComboLingua
            ' The list is rebuilt on every focus to avoid duplicate items. The text is then reset
            ' to the stored language returned by F_Lingua() with no argument.
            .Items.Clear()
            .Items.Add("EN")
			.Items.Add("ES")
			.Items.Add("FR")
			.Items.Add("IT")
			.Items.Add("PO")
		End With 
		ComboLingua.Text = F_Lingua()
        With ComboLingua
            .Select(0, Len(.Text))
        End With
    End Sub
	
	Private Sub ComboLingua_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboLingua.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		' Enter (13) or Tab (9) applies the typed language code the same way SelectedIndexChanged
		' does.
		If KeyAscii = 13 Or KeyAscii = 9 Then
            If ComboLingua.Text <> "" Then
                Id_LinguaClient = F_Lingua(ComboLingua.Text)
                Call TraduciFormAvvio_1()
            End If
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		' Handled is set only for a NUL character (0); every other key passes through.
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
    End Sub

    Private Sub Avvio_1_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' The language is applied first so that captions are translated before the database work
        ' below.
        Id_LinguaClient = F_Lingua()
        With ComboLingua
            .Items.Clear()
            .Items.Add("EN")
            .Items.Add("ES")
            .Items.Add("FR")
            .Items.Add("IT")
            .Items.Add("PO")
        End With
        ComboLingua.Text = F_Lingua()
        Call TraduciFormAvvio_1()
        ' Stringa defaults to the fiscal-year date and is replaced by the latest partitadoppia
        ' transaction date when the query returns a value. Further down it is overwritten again by
        ' UsaSedeAmm.
        Stringa = F_DataEsercizio()
        On Error Resume Next
        rrcd0.Open("select max(datatransazione) as Datareport from partitadoppia", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not IsNt(rrcd0.Fields("DataReport").Value) And rrcd0.EOF = False Then
            Stringa = CDate(rrcd0.Fields("DataReport").Value)
        End If
        rrcd0.Close()

        NoteDiDebito = False
        ' Reads the debit-note setting from the datiGenerali row with id 8. If the row is missing,
        ' it is created with Contatore 0, so NoteDiDebito becomes False (0 converts to False) and
        ' later opens find the row already there.
        rrcd11.Open("select * from datiGenerali where id = 8", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd11.EOF = True Then
            rrcd11.AddNew()
            rrcd11.Fields("descrizione").Value = "Gestione Note di Debito"
            rrcd11.Fields("Contatore").Value = 0
            NoteDiDebito = rrcd11.Fields("Contatore").Value
            rrcd11.Update()
        Else
            NoteDiDebito = rrcd11.Fields("Contatore").Value
        End If
        rrcd11.Close()

        lblVersion.Text = F_Versione()

        ' Uses the same L_Form seeding as in Activated, so the list exists even before the first
        ' activation.
        If IsDBNull(I_load) Then
            I_load = 0
            ReDim L_Form(I_load)
            L_Form(I_load) = "Avvio_1"
        End If

        Database_in_sql = True
        On Error Resume Next
        NomeFolderTemp = "C:\Coge\Files"
        ' Percorso_db joins NomeFolderTemp and NomeDataBaseDati with a backslash.
        Percorso_db = NomeFolderTemp & "\" & NomeDataBaseDati

        Id_TassoUsd = False
        ' Id_TassoUsd simply mirrors V_vellalor and is False when that flag is not set.
        If V_vellalor = True Then
            Id_TassoUsd = True
        End If
        On Error Resume Next
        IdSedeGlobal()
        Id_Progetto = 0
        On Error Resume Next
        ' Only two editions are listed, so Easy can be reached only by typing it and pressing
        ' Enter in Combo1_KeyPress.
        With Combo1
            .Items.Clear()
            .Items.Add("Gestione Iva")
            .Items.Add("Standard")
        End With

        On Error Resume Next
        Stringa = UsaSedeAmm
        '
        StringaBeginTrans = "   " 'se in SQL si puo mettere questa formula, altrimenti usare la transazione

        StringaCommitTrans = "   " 'se in SQL si puo mettere questa formula, altrimenti usare la transazione

        NomeContabilità = "Partitadoppia"
        ' Rows with idareabil = 0 are deleted unless they hold the lowest idautonumber of their
        ' project, the minimum taken over all of the project's rows (as 007's Avvio_1 does): a
        ' project whose first row has a real area keeps no area-0 row. This must run before the
        ' update below, otherwise every duplicate would be remapped to area 1.
        Sql = "Delete From  AreaBilProgetti where idareabil=0 and not idautonumber = (select min(idautonumber) as Minimo from areabilprogetti P where idprogetto= areabilprogetti.idprogetto)"
        EseguiSqlComm(Sql)

        ' Example: a project with rows 5 (area 0), 7 (area 0) and 9 (area 2) keeps row 5 after the
        ' delete, and this update makes it area 1. If row 5 had area 2 and row 7 had area 0, row 7
        ' would be deleted and nothing would be remapped.
        Sql = "update areabilprogetti  set IdAreaBil = 1 WHERE  idareabil=0"
        EseguiSqlComm(Sql)

        ' Removes the dependencies of accounts whose project id is above 10000001; accounts with
        ' project ids up to that value keep theirs.
        Sql = "delete from   contidipendenze where (Select idprogetto from conti where idconto=contiDipendenze.idconto) > 10000001"
        cn.Execute(Sql)

        ' Dependency rows with no real branch (0 or NULL) are dropped before the branch-1 rule
        ' below compares branches.
        Sql = "delete from   contidipendenze where idsede = 0 or idsede is null"
        cn.Execute(Sql)

        ' When an account already has a branch-1 dependency, its rows for higher branches are
        ' removed. For example, rows for branches 1, 2 and 3 of one account leave only branch 1.
        Sql = "delete from   contidipendenze where idsede > 1 and exists (Select IdSede from contidipendenze C where idconto = contidipendenze.idconto and idsede = 1)"
        cn.Execute(Sql)

        ' Accounts listed in tabellacontiutili, tipoanagrafica or TabellaContiUtiliTransfersHq
        ' lose all their dependency rows; the three deletes differ only in the table they check.
        Sql = "delete from   contidipendenze where exists (Select Idconto from tabellacontiutili C where idconto = contidipendenze.idconto)"
        cn.Execute(Sql)

        Sql = "delete from   contidipendenze where exists (Select Idconto from tipoanagrafica C where idconto = contidipendenze.idconto)"
        cn.Execute(Sql)

        Sql = "delete from   contidipendenze where exists (Select Idconto from TabellaContiUtiliTransfersHq C where idconto = contidipendenze.idconto)"
        cn.Execute(Sql)

        ' Applies the same branch rule to banchesedi: rows with branch 0 or NULL are removed.
        Sql = "delete from banchesedi where idsede = 0 or idsede is null "
        cn.Execute(Sql)

        Call Agg_BudgetStoria()

        Me.Cursor = System.Windows.Forms.Cursors.Default
        ScadenziarioYN = F_Scadenziari()
        On Error Resume Next
        ' Removes conti rows whose idConto is NULL. This runs through EseguiSqlComm, unlike the
        ' cn.Execute deletes above.
        EseguiSqlComm("DELETE FROM conti Where (idConto Is Null)")
        '
        Call Azzera_Variabili()

        ' The IdSedeGlobal result shows only briefly, because the next line replaces it with
        ' Nome_Azienda.
        Text1.Text = IdSedeGlobal()
        Text1.Text = Nome_Azienda
        On Error Resume Next
        Exit Sub
    End Sub

    Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click
        ' In the F_Version(0) = 2 case, Me.Close first triggers FormClosing and Back_Form, then
        ' cn.Open is called with ConnServer plus DATABase=Nome_Db. Otherwise ChiudiAzienda runs,
        ' Avvio is closed and End stops the program.
        If F_Version(0) = 2 Then
            Me.Close()
            cn.Open(ConnServer & "DATABase=" & Nome_Db)
        Else
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            On Error Resume Next
            cnn.Close()
            ChiudiAzienda()
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Avvio.Close()
            End
        End If
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs)
        If F_Version(0) = 2 Then
            Me.Close()
            cn.Open(ConnServer & "DATABase=" & Nome_Db)
        Else
            On Error Resume Next
            Id_DataBilancio = F_DataBilancio()
            Id_DataEsercizio = F_DataEsercizio()
            ' Rounds the four amount columns to 2 decimals only for transactions dated after the
            ' balance date, so older entries keep their stored values; for example, 12.3456
            ' becomes 12.35. Each statement runs separately, so with errors ignored a failed
            ' update does not stop the others.
            cn.Execute("update partitadoppia Set Eurodepositi = Round(Eurodepositi, 2) where dataTransazione > " & StringaData(Id_DataBilancio))
            cn.Execute("update partitadoppia Set EuroPrelievi = Round(EuroPrelievi, 2) where dataTransazione > " & StringaData(Id_DataBilancio))
            cn.Execute("update partitadoppia Set Importodepositi = Round(Importodepositi, 2) where dataTransazione > " & StringaData(Id_DataBilancio))
            cn.Execute("update partitadoppia Set ImportoPrelievi = Round(ImportoPrelievi, 2) where dataTransazione > " & StringaData(Id_DataBilancio))
        End If
    End Sub
    ''' <summary>
    ''' Sets every caption from Id_LinguaClient. Errors are ignored so that one failing assignment
    ''' does not stop the rest.
    ''' </summary>
    Private Sub TraduciFormAvvio_1()
        On Error Resume Next
        Select Case Id_LinguaClient

            Case "EN"
                Button1.Text = "Synchro"
                Command1.Text = "Basic Tables"
                Command10.Text = "Trial B. and Masters"
                Command13.Text = "Prints"
                Command14.Text = "Manage VAT"
                Command15.Text = "Change Company"
                Command17.Text = "Manage currency"
                Command3.Text = "Chart of Accounts, Projects and Statements"

                Command4.Text = "Book-Keeping"

                Command5.Text = "F.Plan"
                Command6.Text = "Utilities"
                Command7.Text = "Views"

                Frame4.Text = "Basic Tables"
                Frame7.Text = "Timetable Deb/Credits"
                Frame8.Text = "Reporting"
                Frame9.Text = "Utilities"

                Label1.Text = "Program Version"

                Label21.Text = "Start Menu"

                ' Frame6 is blanked in every non-Italian branch and gets a caption only in the
                ' default branch.
                Frame6.Text = ""

            Case "ES"
                Button1.Text = "Synchro"
                Command1.Text = "Base Data"
                Command10.Text = "Balances y Registros"
                Command13.Text = "Imprime"
                Command14.Text = "Administrar Iva"
                Command15.Text = "Cambio de DataBase"
                Command17.Text = "Administrar moneda"
                Command3.Text = "Plan de Cuentas, Proyectos y Cuentas"

                Command4.Text = "Escrituração"

                Command5.Text = "Plan Financiero"
                Command6.Text = "Utilidades"
                Command7.Text = "Vistas"

                Frame4.Text = "DataBase maestros"
                Frame7.Text = "Programación"

                Frame8.Text = "Informes"
                Frame9.Text = "Utilidades"

                Label1.Text = "Versión del programa"

                Label21.Text = "Menu De Inicio"

                Frame6.Text = ""

            Case "PO"
                Button1.Text = "Synchro"
                Command1.Text = "Base de dados "
                Command10.Text = "Mestres e Balanço"
                Command13.Text = "Impressões"
                Command14.Text = "Gestão Iva"
                Command15.Text = "Mude DataBase"
                Command17.Text = "Gestão moedas"
                Command3.Text = "Plano de contas, projetos e cuento"

                Command4.Text = "Teneduría de libros"

                Command5.Text = "Plano Financeiro"
                Command6.Text = "Utilities"
                Command7.Text = "Visualizações"

                Frame4.Text = "Base de dados mestre"
                Frame7.Text = "Calendario"
                Frame8.Text = "Relatório"
                Frame9.Text = "Utilities"

                Label1.Text = "Versão do programa"

                Label21.Text = "Menu Iniciar"

                Frame6.Text = ""

            Case "FR"
                Button1.Text = "Synchro"
                Command1.Text = "Data  de base"
                Command10.Text = "Maîtres e Balances"
                Command13.Text = "Affiches"
                Command14.Text = "Gestion Iva"
                Command15.Text = "Change DataBase"
                Command17.Text = "Gestion des devises"
                Command3.Text = "Plan comptable, projets et compte"
                Command4.Text = "Tenue de livre compte"

                Command5.Text = "Plan financier"

                Command6.Text = "Utilitaires"
                Command7.Text = "Vues"

                Frame4.Text = "DataBase de base"
                Frame7.Text = "Calendrier"
                Frame8.Text = "Rapport"
                Frame9.Text = "Utilitaires"

                Label1.Text = "Version du programme"

                Label21.Text = "Menu Démarrer"

                Frame6.Text = ""

            ' IT and any unrecognised code fall here and get the Italian captions.
            Case Else
                Button1.Text = "Synchro"
                Command1.Text = "Anagrafiche di base"
                Command10.Text = "Bilanci e Mastri"
                Command13.Text = "Stampe"
                Command14.Text = "Gestione Iva"
                Command15.Text = "Cambia Azienda"
                Command17.Text = "Gestione  valute"
                Command3.Text = "Piano dei Conti, Progetti e Rendiconti"

                Command4.Text = "Contabilità"

                Command5.Text = "Pian Fin"
                Command6.Text = "Utilities"
                Command7.Text = "Visualizzazioni"

                Frame4.Text = "Anagrafiche di base"
                Frame6.Text = "Rilevare"
                Frame7.Text = "Scadenziari"
                Frame8.Text = "Rendicontare"
                Frame9.Text = "Utilities"

                Label1.Text = "Versione Programma"

                Label21.Text = "Start Menu"
        End Select

    End Sub

End Class
