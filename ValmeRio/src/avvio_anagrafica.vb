' A launch menu for master-data screens. Most buttons follow one pattern: an optional permission
' or site check, a LoadForm call, then Me.Hide(). Hiding leaves FormClosed and its Back_Form call
' for when the menu is actually closed. Each handler works through shared globals, chiefly sql and
' the connection cn, and Load and ComAnagr10 run the same three statements that tidy company names
' in contatti. All captions come from TraduciFormAvvio_anagrafica, which picks its texts from
' Id_LinguaClient.
Option Strict Off
Option Explicit On
Partial Friend Class avvio_anagrafica
	Inherits System.Windows.Forms.Form
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		' The menu is hidden, not closed, so FormClosed does not fire and Back_Form is not called
		' on this path.
		LoadForm("ric_Cespiti", True)
		Me.Hide()
	End Sub
	
	Private Sub Avvio_anagrafica_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' The caption is set before On Error Resume Next, so a failure here still raises.
		Me.Text = F_Versione
		' From here on, errors are skipped, so a failed translation, combo assignment or SQL
		' statement does not stop the form from loading.
		On Error Resume Next
		
		ComboLingua.Visible = False
		' The language combo starts hidden but is seeded with the client language code.
		ComboLingua.Text = Id_LinguaClient
		
		Call TraduciFormAvvio_anagrafica()
		Combo1.Text = Nome_Azienda
		
		
		On Error Resume Next
		' Each Replace turns every pair of spaces into one, so two passes shrink runs of up to
		' four spaces to a single space. For example, four spaces become two and then one, and
		' three become two and then one. Trim then strips leading and trailing spaces.
		sql = "Update contatti set Nomesocietà = Replace (NomeSocietà,'  ', ' ') "
		cn.Execute(sql)
		sql = "UPDATE Contatti set NomeSocietà =Replace(NomeSocietà, '  ',' ') "
		cn.Execute(sql)
		sql = "UPDATE Contatti set NomeSocietà = Trim(NomeSocietà) "
		cn.Execute(sql)

	End Sub
	
	Private Sub Avvio_anagrafica_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		' Errors raised by Back_Form are ignored, so closing never stops on them.
		On Error Resume Next
		Back_Form()
	End Sub
	
	Private Sub ComAnagr1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComAnagr1.Click

		' The shared site id is copied to F_sede. Site 1 gets the S_WarnNoSedePrincipale message
		' and the table form is not opened.
		F_sede = Id_SedeGlobale
		If F_sede = 1 Then
			MsgBox(S_WarnNoSedePrincipale)
			Exit Sub
		End If
		LoadForm("LocalStaffBasicTable", True)
		Me.Hide()
		
	End Sub
	
	Private Sub ComAnagr10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComAnagr10.Click
		On Error Resume Next
		
		' The same name cleanup as on load runs with errors ignored. Close then triggers
		' FormClosed and Back_Form.
		sql = "Update contatti set Nomesocietà = Replace (NomeSocietà,'  ', ' ') "
		cn.Execute(sql)
		sql = "UPDATE Contatti set NomeSocietà =Replace(NomeSocietà, '  ',' ') "
		cn.Execute(sql)
		sql = "UPDATE Contatti set NomeSocietà = Trim(NomeSocietà) "
		cn.Execute(sql)

		Close()
	End Sub
	
	Private Sub ComAnagr12_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComAnagr12.Click
		' When AB_Inserisci is False, only the S_NonAutorizzato message is shown and the menu
		' stays visible. ComAnagr2, ComAnagr8 and ComAnagr9 repeat this gate.
		If AB_Inserisci = False Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		End If
		LoadForm("CondizioniPagamento", True)
		Me.Hide()
	End Sub
	
	Private Sub ComAnagr13_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComAnagr13.Click
		' The AppStarting cursor shows while the target form loads and is reset only after the
		' menu is hidden.
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		LoadForm("frm_funzione", True)
		Me.Hide()
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	Private Sub ComAnagr2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComAnagr2.Click
		If AB_Inserisci = False Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		End If
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		LoadForm("frmComuni", True)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Hide()
	End Sub
	
	Private Sub ComAnagr20_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		AccessReport(Percorso_db, "Contatti", 2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	Private Sub ComAnagr21_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		AccessReport(Percorso_db, "ContattiTipo", 2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	Private Sub ComAnagr32_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComAnagr32.Click
        ' Adds to banchesedi every account in conti whose idgruppi starts with 'C.IV.1.', whose
        ' idmastro is 3 and whose contoreport does not contain '.0'. The NOT EXISTS clause skips
        ' accounts already present, so repeated clicks add no duplicates. No error handler is
        ' active, so a failing insert raises before the banche form opens.
        sql = "insert into banchesedi (idconto) "
        sql = sql & vbCrLf & " select idconto from conti"
        sql = sql & vbCrLf & " where conti.idgruppi like 'C.IV.1.%' and idmastro = 3 and not conti.contoreport like '%.0%'"
        sql = sql & vbCrLf & " and not exists (select idconto from banchesedi where conti.idconto =banchesedi.idconto)"
        cn.Execute(sql)

        LoadForm("banche", True)
        Me.Hide()
    End Sub
	
	Private Sub ComAnagr8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComAnagr8.Click
		If AB_Inserisci = False Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		End If
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		' The shared Id_Fornitore is set to 0 before the form opens, so a value left by earlier
		' use is not carried into it.
		Id_Fornitore = 0
		LoadForm("anagrafica", True)
		Me.Hide()
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	Private Sub ComAnagr9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComAnagr9.Click


        If AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        ' Same reset of Id_Fornitore as for the entry form, done after the permission check.
        Id_Fornitore = 0
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        LoadForm("ric_anagrafica", True)
        Me.Hide()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
	
	Private Sub ComboLingua_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.SelectedIndexChanged
		' An empty selection is ignored. Otherwise the combo hides and captions are rebuilt, but
		' from Id_LinguaClient, not from the combo text.
		If ComboLingua.Text <> "" Then
			ComboLingua.Visible = False
			Call TraduciFormAvvio_anagrafica()
		End If
	End Sub
	
	Private Sub ComboLingua_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.Enter
		On Error Resume Next
		With ComboLingua
			' The list is rebuilt on every focus, so entries never accumulate.
			.Items.Clear()
			.Items.Add("EN")
			.Items.Add("ES")
			.Items.Add("IT")
		End With
		' Both characters of the code from F_Lingua("") are selected, so typing replaces them.
		ComboLingua.Text = F_Lingua("")
		With ComboLingua
			.SelectionStart = 0
			.SelectionLength = 2
		End With
	End Sub
	
	Private Sub ComboLingua_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboLingua.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Enter (13) or Tab (9) confirms a non-empty language choice.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			If ComboLingua.Text <> "" Then
				ComboLingua.Visible = False
				Call TraduciFormAvvio_anagrafica()
			End If
		End If
		' KeyAscii is not changed in between, so the character goes back as typed. A key is
		' swallowed only when its own code is 0.
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Opens the ExpContatti.xlsx workbook in the temp folder, makes Excel visible and moves to
        ' sheet ExpForm before writing.
        GetExcel(NomeFolderTemp & "\ExpContatti.xlsx")
        MyXl.Application.Visible = True
        FocusSheet("ExpForm")
        MyXl.Application.Cells(1, 1).Font.Bold = True
        ' Lists every contact whose NomeSocietà occurs more than once. For example, three contacts
        ' named alike all appear, while a name used once does not. The inner joins drop contacts
        ' with no matching state, type or site row. Sorting by name first keeps duplicates next to
        ' each other. The empty '' column fills the third position.
        sql = " SELECT"
        sql = sql & vbCrLf & "       stati.DescStato"
        sql = sql & vbCrLf & "       , stati.IdNazionaleStato"
        sql = sql & vbCrLf & "       , ''"
        sql = sql & vbCrLf & "       , tipoanagrafica.TipoAnagrafe"
        sql = sql & vbCrLf & "       , E.Città"
        sql = sql & vbCrLf & "       , CASE WHEN C.Chiuso = 1 THEN 'Y' ELSE '' END AS Chiuso "
        sql = sql & vbCrLf & "       , C.Badge"
        sql = sql & vbCrLf & "       , C.NomeSocietà"
        sql = sql & vbCrLf & "       , C.Indirizzo"
        sql = sql & vbCrLf & "       , C.CAP"
        sql = sql & vbCrLf & "       , C.Città"
        sql = sql & vbCrLf & "       , C.StatoOProvincia"
        sql = sql & vbCrLf & "       , C.TelefonoUfficio"
        sql = sql & vbCrLf & "       , C.IndirizzoPostaElettronica"
        sql = sql & vbCrLf & "       , C.Codicefiscale"
        sql = sql & vbCrLf & "       , C.ID_Card"
        sql = sql & vbCrLf & "       , C.Sesso"
        sql = sql & vbCrLf & "       , C.Natoa"
        sql = sql & vbCrLf & "       , C.ProvinciaNascita"
        sql = sql & vbCrLf & "       , C.Il"
        sql = sql & vbCrLf & "       , C.Banca"
        sql = sql & vbCrLf & "       , C.Intestatario"
        sql = sql & vbCrLf & "       , C.CCORRENTE"
        sql = sql & vbCrLf & "       , C.Iban"
        sql = sql & vbCrLf & "       , C.Bic"
        sql = sql & vbCrLf & " FROM         contatti C "
        sql = sql & vbCrLf & "              INNER JOIN         stati ON C.IdStato = stati.IdStato "
        sql = sql & vbCrLf & "              INNER JOIN         tipoanagrafica ON C.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica"
        sql = sql & vbCrLf & "              INNER JOIN         Elencosedi E ON C.Idsede = E.IdSede"
        sql = sql & vbCrLf & " WHERE     ((SELECT     COUNT(NomeSocietà) AS Expr1"
        sql = sql & vbCrLf & "                         FROM         contatti AS  CCC"
        sql = sql & vbCrLf & "                         WHERE     (NomeSocietà = C.NomeSocietà)) > 1) "
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & "  C.NomeSocietà"
        sql = sql & vbCrLf & " , C.Badge"
        sql = sql & vbCrLf & " , stati.DescStato"
        sql = sql & vbCrLf & " , stati.IdNazionaleStato"
        sql = sql & vbCrLf & " , C.Città"
        ' Data starts at A2, leaving row 1 for the bolded heading.
        ExportRsetInXls("A2", sql)
        ' Addition binds tighter than &, so 10 rows gives "A2:P14".
        Stringa = "A2:P" & N_RigheRset + 4
        xlSheet.Cells.Select()
        ' Columns are first set very wide, then AutoFit shrinks them to their content.
        xlSheet.Cells.ColumnWidth = 100.4
        xlSheet.Cells.RowHeight = 14.4
        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()
        xlSheet.Columns("A:A").Select()
        ' The workbook is saved under the name ElencoContatti.
        SalvaXls("ElencoContatti")
    End Sub
	
	Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        ' The temporary contacts table is prepared before the file dialog. If ApriFileExcel
        ' returns False, the cursor is restored and the menu stays open with nothing imported.
        Call CreaTmpContatti()
        Dim Percorso As String = ""
        If ApriFileExcel(CD, Percorso) Then
            ' The chosen workbook is read into the import data before the ImportContatti form
            ' opens.
            Call ImportaContatti(Percorso)
        Else
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If
        LoadForm("ImportContatti", True)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Hide()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Unlike the insert and edit buttons, this one has no AB_Inserisci check.
        LoadForm("StrutturaBustaPaga", True)
        Me.Hide()
    End Sub

    Private Sub TraduciFormAvvio_anagrafica()
        ' A missing control does not stop the remaining captions from being set.
        On Error Resume Next

        ' Any code other than EN, ES, PO or FR, including an empty one, falls through to the
        ' Italian texts. Label1 reads "DataBase" in every branch.
        Select Case Id_LinguaClient
            Case "EN"
                Button1.Text = "Imp. Deb/Creditors"
                Button3.Text = "Exp. Deb/Creditors"
                ComAnagr1.Text = "Locali Staff Charges - Tables"
                Button2.Text = "Locali Staff Charges - Std"
                ComAnagr12.Text = "Terms of payment"
                ComAnagr13.Text = "Modify Positions"
                ComAnagr2.Text = "Town"
                ComAnagr32.Text = "Bank Accounts"
                ComAnagr8.Text = "Insert Deb/Creditor"
                ComAnagr9.Text = "Amend  Deb/Creditors"
                Command1.Text = "Assets"
                Label1.Text = "DataBase"
                Label21.Text = "Basic Tables"
            Case "ES"
                Button1.Text = "Imp Deud/Acreedores"
                Button3.Text = "Exp.Deud./Acreedores"
                ComAnagr1.Text = "Tabla Cargos Personal Local"
                Button2.Text = "Tabla Cargos Personal Standard"
                ComAnagr12.Text = "Condiciones de pago"
                ComAnagr13.Text = "Cambiar posición"
                ComAnagr2.Text = "Ciudad"
                ComAnagr32.Text = "Bancos"
                ComAnagr8.Text = "Inserción de Contactos"
                ComAnagr9.Text = "Enmendar Contactos"
                Command1.Text = "Ativos"
                Label1.Text = "DataBase"
                Label21.Text = "Base de datos"
            Case "PO"
                Button1.Text = "Imp. Dev/Credores"
                Button3.Text = "Exp Dev/Credores"
                ComAnagr1.Text = "Tabela Encargos Staff locais"
                Button2.Text = "Tabela Encargos Staff Standard"
                ComAnagr12.Text = "Termos de pagamento"
                ComAnagr13.Text = "Mudar posição"
                ComAnagr2.Text = "Cidade"
                ComAnagr32.Text = "Bancos"
                ComAnagr8.Text = "Inserir Anagrafica"
                ComAnagr9.Text = "Correção Anagrafica"
                Command1.Text = "Activos"
                Label1.Text = "DataBase"
                Label21.Text = "Base de dados"
            Case "FR"
                Button1.Text = "Imp. Déb/Créanciers"
                Button3.Text = "Exp. Deb/Creditors"
                ComAnagr1.Text = "Tableau redevances personnel local"
                Button2.Text = "Tableau redevances Staff Standard"
                ComAnagr12.Text = "Conditions de paiement"
                ComAnagr13.Text = "Modify Positions"
                ComAnagr2.Text = "Ville"
                ComAnagr32.Text = "Banques"
                ComAnagr8.Text = "Insertion Anagrafica"
                ComAnagr9.Text = "Correction Anagrafica"
                Command1.Text = "Actifs"
                Label1.Text = "DataBase"
                Label21.Text = "Tableau  de base"
            Case Else 'IT
                Button1.Text = "Imp. Deb/Creditori"
                Button3.Text = "Exp. Deb/Creditori"
                ComAnagr1.Text = "Tabella base Local Staff"
                Button2.Text = "Tabella Standard payroll"
                ComAnagr12.Text = "Tabella Pagamenti"
                ComAnagr13.Text = "Cambia Descr.Posizione"
                ComAnagr2.Text = "Città"
                ComAnagr32.Text = "Conti Bancari"
                ComAnagr8.Text = "Nuovo Nome"
                ComAnagr9.Text = "Aggiorna Anagrafica"
                Command1.Text = "Immobilizzaz."
                Label1.Text = "DataBase"
                Label21.Text = "Tabelle di Base"
        End Select

    End Sub

End Class
