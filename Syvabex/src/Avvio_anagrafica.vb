' Serves as the start menu for master data: contacts, countries, branches, financing lines and
' fixed assets. Most buttons check the global permission flags AB_Inserisci and AB_Synchro, reset
' shared global ids such as Id_sede or Id_Fornitore, open another form by name through LoadForm
' and then hide this one. Some buttons first run SQL maintenance on the shared connection cn, for
' example rebuilding account-to-branch and bank-to-branch links. Others print Access reports
' through AccessReport, or fill Excel workbooks through GetExcel, ExportRsetInXls and SalvaXls. On
' load the captions are translated, contact names are normalised in the database, and some buttons
' are enabled or hidden from global state. Closing the form hands control back through Back_Form.
Imports Microsoft.Office.Interop
Partial Friend Class Avvio_anagrafica
    Inherits System.Windows.Forms.Form
    Public WithEvents LineaFinanziaria As New DataTable
    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")
    ''' <summary>
    ''' Reads the Finanziatore row for Id_linea_finanziatore, builds a table name from its Type
    ''' field plus "Conti" (Type "Donor" gives "DonorConti"), and creates that table with
    ''' CreaTabellaStd only when TrovaTabella reports it missing. The caller must set
    ''' Id_linea_finanziatore first, and the shared recordset rrcd0 must be closed before the call,
    ''' because it is opened again here.
    ''' </summary>
    Public Sub Execute_standard_Create()

        ' The id is concatenated into the query text. A keyset cursor with a pessimistic lock is
        ' used, although the row is only read.
        TblInput = "select * from Finanziatore where Finanziatore.IdFinanziatore = " & Id_linea_finanziatore
        rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


        ' MoveFirst is called only when the recordset is not at EOF, because ADO raises an error
        ' when MoveFirst is used on an empty recordset.
        If rrcd0.EOF = True Then

        Else
            rrcd0.MoveFirst()
        End If

        ' When no financer matches, the recordset is closed and the method returns without
        ' creating a table. On that path Close_rrcd at the end is not reached.
        If Not rrcd0.EOF Then
            Tbloutput1 = rrcd0.Fields("Type").Value & "Conti"
        Else
            rrcd0.Close()
            Exit Sub

        End If

        ' rrcd0 is closed before the table check and creation run.
        rrcd0.Close()

        ' The table name goes to TrovaTabella through the shared string Stringa_passaggio, not as
        ' a direct argument.
        Stringa_passaggio = Tbloutput1
        If TrovaTabella(Stringa_passaggio) = False Then


            CreaTabellaStd(Tbloutput1)


        End If
        ' Close_rrcd runs on every path that gets past the financer lookup, whether or not a table
        ' was created.
        Close_rrcd()
    End Sub
    ''' <summary>
    ''' This is the pattern used by most buttons. With no insert right (AB_Inserisci = 0), the
    ''' S_NonAutorizzato message is shown and nothing opens. Otherwise the target form is opened by
    ''' name, and this form is hidden, not closed, so FormClosed and Back_Form do not fire here.
    ''' </summary>
    Private Sub Command1_Click(sender As System.Object, e As System.EventArgs) Handles Command1.Click

        If AB_Inserisci = 0 Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        ' The AppStarting cursor is shown only while LoadForm runs, and is reset after the form is
        ' hidden.
        Me.Cursor = Cursors.AppStarting
        LoadForm("stati", True)
        Me.Hide()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Normalises NomeSocietà in Contatti and then closes this form. On Error Resume Next lets the
    ''' later UPDATEs run even when an earlier one fails. Command10_Click_1 is attached to the same
    ''' Click event, so it also runs.
    ''' </summary>
    Private Sub Command10_Click(sender As System.Object, e As System.EventArgs) Handles Command10.Click
        On Error Resume Next
        ' Chr(160) is the non-breaking space. It becomes an ordinary space before the double-space
        ' pass, so mixed runs of spaces are also reduced.
        sql = "Update contatti set Nomesocietà = Replace (NomeSocietà,'" & Chr(160) & "', ' ') "
        cn.Execute(sql)
        ' Replace makes a single pass over each value, so four spaces in a row become two, not
        ' one.
        sql = "UPDATE Contatti set NomeSocietà =Replace(NomeSocietà, '" & Space(2) & "',' ') "
        cn.Execute(sql)
        ' Trimming comes last, so the spaces produced by the two replacements at either end are
        ' removed as well.
        sql = "UPDATE Contatti set NomeSocietà = Trim(NomeSocietà) "
        cn.Execute(sql)
        Me.Close()

    End Sub

    ''' <summary>
    ''' Unlike Command1, there is no permission check here, so any user can open the sottosettori
    ''' form.
    ''' </summary>
    Private Sub Command11_Click(sender As System.Object, e As System.EventArgs) Handles Command11.Click

        Me.Cursor = Cursors.AppStarting
        LoadForm("sottosettori", True)
        Me.Hide()
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub Command12_Click(sender As System.Object, e As System.EventArgs) Handles Command12.Click

        LoadForm("CondizioniPagamento", True)
        Me.Hide()

    End Sub

    Private Sub Command13_Click(sender As System.Object, e As System.EventArgs) Handles Command13.Click

        Me.Cursor = Cursors.AppStarting
        LoadForm("frm_funzione", True)
        Me.Hide()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Command14_Click(sender As System.Object, e As System.EventArgs) Handles Command14.Click

        LoadForm("frmindirizzomail", True)
        Me.Hide()

    End Sub

    ''' <summary>
    ''' Needs only the insert right. This button is also disabled on load unless Id_SedeGlobale is
    ''' 1.
    ''' </summary>
    Private Sub Command15_Click(sender As System.Object, e As System.EventArgs) Handles Command15.Click
        If AB_Inserisci = 0 Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        Me.Cursor = Cursors.AppStarting
        ' Clears the shared branch id before AreeGeografiche loads. Several other handlers do the
        ' same before opening branch-related forms.
        Id_sede = 0
        LoadForm("AreeGeografiche", True)
        Me.Hide()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Command16_Click(sender As System.Object, e As System.EventArgs) Handles Command16.Click

        LoadForm("Frm_ZoneGeo", True)
        Me.Hide()

    End Sub

    ''' <summary>
    ''' Prints an Access report from the database at Percorso_db. The wait cursor covers only the
    ''' report call.
    ''' </summary>
    Private Sub Command17_Click(sender As System.Object, e As System.EventArgs) Handles Command17.Click
        Me.Cursor = Cursors.WaitCursor
        AccessReport(Percorso_db, "ContattiCompatto", 2)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Needs both the insert right and the synchro right. Before opening elenco_DipendenzeConti, it
    ''' cleans BancheSedi and ContiDipendenze so that only meaningful account-to-branch links
    ''' remain.
    ''' </summary>
    Private Sub Command18_Click(sender As System.Object, e As System.EventArgs) Handles Command18.Click
        If AB_Inserisci = 0 Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        If AB_Synchro = 0 Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        Id_sede = 0
        Me.Cursor = Cursors.WaitCursor
        ' This statement runs through EseguiSqlComm, while the statements below run directly on
        ' cn. A link whose branch is 0 or NULL has no branch to belong to.
        sql = "delete from banchesedi where idsede = 0 or idsede is null "
        EseguiSqlComm(sql)
        sql = "delete from   contidipendenze where idsede = 0 or idsede is null"
        cn.Execute(sql)
        ' When an account is already linked to branch 1, its links to higher branches are removed.
        ' For example, account 57 linked to branches 1 and 4 keeps only the row for branch 1. This
        ' depends on the branch 1 row still being there, and the earlier delete only removes rows
        ' for branch 0 or NULL.
        sql = "delete from   contidipendenze where idsede > 1 and exists (Select IdSede from contidipendenze C where idconto = contidipendenze.idconto and idsede = 1)"
        cn.Execute(sql)
        ' Accounts listed in tabellacontiutili lose all of their branch links, whatever the
        ' branch.
        sql = "delete from   contidipendenze where exists (Select Idconto from tabellacontiutili C where idconto = contidipendenze.idconto)"
        cn.Execute(sql)
        ' The same rule applies to accounts referenced by tipoanagrafica.
        sql = "delete from   contidipendenze where exists (Select Idconto from tipoanagrafica C where idconto = contidipendenze.idconto)"
        cn.Execute(sql)

        ' The same rule applies to accounts in TabellaContiUtiliTransfersHq.
        sql = "delete from   contidipendenze where exists (Select Idconto from TabellaContiUtiliTransfersHq C where idconto = contidipendenze.idconto)"
        cn.Execute(sql)


        LoadForm("elenco_DipendenzeConti", True)
        Me.Hide()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Command19_Click(sender As System.Object, e As System.EventArgs) Handles Command19.Click

        Me.Cursor = Cursors.AppStarting
        Id_sede = 0
        LoadForm("Trasforma_sede_in_Dip", True)
        Me.Hide()
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Here the cursor is reset before the form is hidden; the other handlers use the opposite
    ''' order.
    ''' </summary>
    Private Sub Command2_Click(sender As System.Object, e As System.EventArgs) Handles Command2.Click
        If AB_Inserisci = 0 Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        Me.Cursor = Cursors.AppStarting
        LoadForm("frmComuni", True)
        Me.Cursor = Cursors.Default
        Me.Hide()
    End Sub

    Private Sub Command20_Click(sender As System.Object, e As System.EventArgs) Handles Command20.Click
        Me.Cursor = Cursors.WaitCursor
        AccessReport(Percorso_db, "Contatti", 2)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Command21_Click(sender As System.Object, e As System.EventArgs) Handles Command21.Click
        Me.Cursor = Cursors.WaitCursor
        AccessReport(Percorso_db, "ContattiTipo", 2)
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub Command22_Click(sender As System.Object, e As System.EventArgs) Handles Command22.Click
        Me.Cursor = Cursors.WaitCursor
        AccessReport(Percorso_db, "ContattiStato", 2)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Command23_Click(sender As System.Object, e As System.EventArgs) Handles Command23.Click
        Me.Cursor = Cursors.WaitCursor
        AccessReport(Percorso_db, "ContattiSede", 2)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Same double permission check as Command18. It opens the list of contact-to-branch links
    ''' without any database cleanup first.
    ''' </summary>
    Private Sub Command24_Click(sender As System.Object, e As System.EventArgs) Handles Command24.Click
        If AB_Inserisci = 0 Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        If AB_Synchro = 0 Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        Id_sede = 0
        Me.Cursor = Cursors.WaitCursor
        LoadForm("elenco_DipendenzeContatti", True)

        Me.Hide()


        Me.Cursor = Cursors.Default

    End Sub

    Private Sub Command26_Click(sender As System.Object, e As System.EventArgs) Handles Command26.Click

        LoadForm("InfoAmmTipo", True)
        Me.Hide()

    End Sub

    Private Sub Command3_Click(sender As System.Object, e As System.EventArgs) Handles Command3.Click
        If AB_Inserisci = 0 Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        If AB_Synchro = 0 Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        Id_sede = 0
        Me.Cursor = Cursors.AppStarting
        LoadForm("frm_elenco_sedi", True)
        Me.Hide()
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub Command30_Click(sender As System.Object, e As System.EventArgs) Handles Command30.Click

        LoadForm("BaseContatti", True)
        Me.Hide()

    End Sub

    Private Sub Command31_Click(sender As System.Object, e As System.EventArgs) Handles Command31.Click

        LoadForm("elenco_ContiBadge", True)
        Me.Hide()

    End Sub

    ''' <summary>
    ''' Brings BancheSedi up to date before the banks form opens. Bank accounts are the Conti rows
    ''' with IdMastro 3, an idgruppi starting with "C.IV.1.", and a ContoReport not ending in ".0".
    ''' There is no permission check here.
    ''' </summary>
    Private Sub Command32_Click(sender As System.Object, e As System.EventArgs) Handles Command32.Click

        ' First insert: a bank account whose own branch is above 1 is linked to that branch,
        ' unless ContiDipendenze or BancheSedi already holds the pair. For example, account 120
        ' with idsede 5, idgruppi "C.IV.1.02" and ContoReport "1.2.3" gives the row (120, 5).
        sql = " INSERT INTO BancheSedi"
        sql = sql & vbCrLf & "        ([idConto]"
        sql = sql & vbCrLf & "        ,[idSede])"
        sql = sql & vbCrLf & "  select"
        sql = sql & vbCrLf & "        idConto,"
        sql = sql & vbCrLf & "        idSede from conti C where (idsede>1) "
        sql = sql & vbCrLf & "       and not exists"
        sql = sql & vbCrLf & "       (select idconto from ContiDipendenze Cs where idconto = c.idconto and idsede=c.idsede)"
        sql = sql & vbCrLf & "       and not exists"
        sql = sql & vbCrLf & "       (select idconto from BancheSedi B where B.idconto = c.idconto and B.idsede=c.idsede)"
        sql = sql & vbCrLf & "       and     (c.IdMastro = 3) AND (c.idgruppi LIKE N'C.IV.1.%') and not c.contoreport like '%.0'"
        EseguiSqlComm(sql)
        ' Second insert: for each branch a bank account depends on in ContiDipendenze, the pair is
        ' added when missing. Accounts with a NULL idsede of their own are skipped.
        sql = "insert into banchesedi (idconto,idsede) "
        sql = sql & vbCrLf & " select conti.idconto,D.idsede from conti inner join contidipendenze D on d.idconto=conti.idconto"
        sql = sql & vbCrLf & " where conti.idgruppi like 'C.IV.1.%' and conti.idmastro = 3 and not conti.contoreport like '%.0' and (not Conti.idsede is null)  "

        sql = sql & vbCrLf & " and not exists (select idconto from banchesedi where conti.idconto =banchesedi.idconto and D.idsede=banchesedi.idsede)"
        EseguiSqlComm(sql)
        ' Pruning runs after both inserts. It removes links whose account no longer meets the
        ' mastro 3 and "C.IV.1." rule. The ".0" filter is not repeated here, so existing rows for
        ' such accounts stay.
        sql = "delete from  BancheSedi"
        sql = sql & vbCrLf & "       where not exists"
        sql = sql & vbCrLf & "       (select idconto from Conti Cs where idconto = BancheSedi.idconto "
        sql = sql & vbCrLf & "       and     (cs.IdMastro = 3) AND (cs.idgruppi LIKE N'C.IV.1.%') )"
        EseguiSqlComm(sql)

        LoadForm("banche", True)
        Me.Hide()

    End Sub
    ''' <summary>
    ''' Requires both rights and clears Id_sede before opening the project-to-branch list.
    ''' </summary>
    Private Sub Command33_Click(sender As System.Object, e As System.EventArgs) Handles Command33.Click

        If AB_Inserisci = 0 Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        If AB_Synchro = 0 Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        Id_sede = 0

        Me.Cursor = Cursors.WaitCursor
        LoadForm("elenco_DipendenzeProgetti", True)
        Me.Hide()


        Me.Cursor = Cursors.Default
    End Sub
    Private Sub Command34_Click(sender As System.Object, e As System.EventArgs) Handles Command34.Click

        LoadForm("elenco_FlagConti", True)
        Me.Hide()
    End Sub

    Private Sub Command35_Click(sender As System.Object, e As System.EventArgs) Handles Command35.Click

        LoadForm("CespitiConservazione", True)
        Me.Hide()
    End Sub

    Private Sub Command36_Click(sender As System.Object, e As System.EventArgs) Handles Command36.Click
        LoadForm("CespitiTender", True)
        Me.Hide()
    End Sub

    Private Sub Command37_Click(sender As System.Object, e As System.EventArgs)

        ' Clears the shared asset id before opening CespitiInserimento.
        Id_Cespite = 0
        LoadForm("CespitiInserimento", True)
        Me.Hide()
    End Sub

    Private Sub Command38_Click(sender As System.Object, e As System.EventArgs) Handles Command38.Click

        LoadForm("ric_Cespiti", True)
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Opens the same form as Button5, but only after both permission checks and with Id_sede
    ''' cleared.
    ''' </summary>
    Private Sub Command39_Click(sender As System.Object, e As System.EventArgs) Handles Command39.Click
        If AB_Inserisci = 0 Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        If AB_Synchro = 0 Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        Id_sede = 0
        Me.Cursor = Cursors.AppStarting
        LoadForm("Scegli_SedeEBasta", True)
        Me.Hide()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Same guard and Id_sede reset as Command3, but it opens the branch correction form.
    ''' </summary>
    Private Sub Command4_Click(sender As System.Object, e As System.EventArgs) Handles Command4.Click
        If AB_Inserisci = 0 Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        If AB_Synchro = 0 Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        Id_sede = 0
        LoadForm("correggielencosedi", True)
        Me.Hide()

    End Sub

    ''' <summary>
    ''' Clears Id_Fornitore before opening anagrafica_unisci. Only the insert right is needed.
    ''' </summary>
    Private Sub Command40_Click(sender As System.Object, e As System.EventArgs) Handles Command40.Click

        If AB_Inserisci = 0 Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        Id_Fornitore = 0

        Me.Cursor = Cursors.AppStarting

        LoadForm("anagrafica_unisci", True)
        Me.Hide()


        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Clears Id_sede before opening the form that manages branch currencies.
    ''' </summary>
    Private Sub Command5_Click(sender As System.Object, e As System.EventArgs) Handles Command5.Click
        If AB_Inserisci = 0 Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        Me.Cursor = Cursors.AppStarting
        Id_sede = 0
        LoadForm("InsValutesede", True)
        Me.Hide()
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub Command6_Click(sender As System.Object, e As System.EventArgs) Handles Command6.Click
        Me.Cursor = Cursors.AppStarting
        LoadForm("settori", True)
        Me.Hide()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Command7_Click(sender As System.Object, e As System.EventArgs) Handles Command7.Click
        Me.Cursor = Cursors.AppStarting
        LoadForm("e_finanziatori", True)
        Me.Hide()
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Id_Fornitore = 0 means no contact is preselected when the anagrafica form opens. Command9
    ''' does the same for the search form.
    ''' </summary>
    Private Sub Command8_Click(sender As System.Object, e As System.EventArgs) Handles Command8.Click
        If AB_Inserisci = 0 Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        Me.Cursor = Cursors.AppStarting
        Id_Fornitore = 0
        LoadForm("anagrafica", True)
        Me.Hide()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Command9_Click(sender As System.Object, e As System.EventArgs) Handles Command9.Click
        If AB_Inserisci = 0 Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        Id_Fornitore = 0
        Me.Cursor = Cursors.AppStarting
        LoadForm("ric_anagrafica", True)
        Me.Hide()
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Translates the captions first. The rest of the handler then runs under On Error Resume Next,
    ''' so a failing statement does not stop the form from loading.
    ''' </summary>
    Private Sub Avvio_Anagrafica_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Call TraduciFormAvvio_anagrafica()
        On Error Resume Next

        ' The BADGE accounts button is shown only when F_UsaBadge(0) returns True.
        If F_UsaBadge(0) Then
            Command31.Visible = True
        Else
            Command31.Visible = False
        End If
        Id_Fornitore = 0
        ' Frees the shared recordset before any other code in this form reuses it.
        Close_rrcd()
        ' The same name cleanup as Command10 runs on the whole Contatti table every time this form
        ' loads.
        sql = "Update contatti set Nomesocietà = Replace (NomeSocietà,'" & Chr(160) & "', ' ') "
        cn.Execute(sql)
        ' In SQL, '''' is a literal single quote, so every apostrophe in a company name becomes a
        ' backtick. For example, "Casa dell'Acqua" becomes "Casa dell`Acqua".
        sql = "UPDATE Contatti set NomeSocietà = Replace(Nomesocietà, '''','`') "
        cn.Execute(sql)
        sql = "UPDATE Contatti set NomeSocietà = Trim(NomeSocietà) "
        cn.Execute(sql)

        ' PuliziaContatti runs after the name normalisation, so it works on the cleaned names.
        PuliziaContatti()
        Text1.Text = Nome_Azienda
        ' The Italian spent-accounts button stays usable only when the global state id is 1.
        If Id_StatoGlobale <> 1 Then
            Button1.Enabled = False
        End If
        ' Coordination management stays usable only when the global branch id is 1.
        If Id_SedeGlobale <> 1 Then
            Command15.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Fires only when the form is really closed, for example through Command10, not when the other
    ''' handlers hide it.
    ''' </summary>
    Private Sub Avvio_Anagrafica_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Call Back_Form()
    End Sub

    ''' <summary>
    ''' This second handler is also attached to Command10.Click, so a click runs both it and
    ''' Command10_Click, and both call Me.Close.
    ''' </summary>
    Private Sub Command10_Click_1(sender As Object, e As EventArgs) Handles Command10.Click
        Me.Close()
    End Sub

    Private Sub Stampa5_Click(sender As Object, e As EventArgs) Handles Stampa5.Click
        MsgBox("Work In Progress")
        Exit Sub
        'Stampa Libera dei Cespiti

        On Error Resume Next
        GetExcel(NomeFolderTemp & "\Cespiti.xlsx")
        MyXl.Application.Visible = True
        FocusSheet("Cespiti")
        MyXl.Application.Cells.Select()
        xlSheet("A1").Activate()

        sql = "SELECT     "
        sql = sql & vbCrLf & " Cespiti.IdCespite"
        sql = sql & vbCrLf & " , Cespiti.Titolo"
        sql = sql & vbCrLf & " , Cespiti.Marca"
        sql = sql & vbCrLf & " , CespitiConservazione.Descrizione"
        sql = sql & vbCrLf & " , Cespiti.Descrizione AS Expr1"
        sql = sql & vbCrLf & " , E.Città"
        sql = sql & vbCrLf & " , '' AS Expr2"
        sql = sql & vbCrLf & " , Stati.DescStato"
        sql = sql & vbCrLf & " , P2.titolobreve"
        sql = sql & vbCrLf & " , Conti.ContoReport + N' ' + Conti.NomeConto AS Asset"
        sql = sql & vbCrLf & " , Cespiti.DataInizioProcedura"
        sql = sql & vbCrLf & " , Cespiti.DataAcquisto"
        sql = sql & vbCrLf & " , Cespiti.DataInstallazione"
        sql = sql & vbCrLf & " , Contatti.NomeSocietà"
        sql = sql & vbCrLf & " , Cespiti.NumeroFattura"
        sql = sql & vbCrLf & " , Cespiti.DataTransazione AS Expr4"
        sql = sql & vbCrLf & " , Valute.Descrizione AS Expr5"
        sql = sql & vbCrLf & " , Cespiti.Importo AS Expr6"
        sql = sql & vbCrLf & " , Cespiti.Euro AS Expr7"
        sql = sql & vbCrLf & " , Cespiti.NumeroTransazione AS Expr8"
        sql = sql & vbCrLf & " , Cespiti.QuotaAmm"
        sql = sql & vbCrLf & " , Cespiti.QuotaAmmAcc"
        sql = sql & vbCrLf & " , CespitiAmmortamenti.DataFine"
        sql = sql & vbCrLf & " , CespitiAmmortamenti.Importo"
        sql = sql & vbCrLf & " , CespitiAmmortamenti.Euro"
        sql = sql & vbCrLf & " , CespitiAmmortamenti.DataTransazione"
        sql = sql & vbCrLf & " , CespitiAmmortamenti.NumeroTransazione"
        sql = sql & vbCrLf & " , GCF.BudgetItem + ' ' + GCF.Dettagli AS CFondo"
        sql = sql & vbCrLf & " , GCA.ContoReport + N' ' + GCA.NomeConto AS Expr3"
        sql = sql & vbCrLf & " FROM         Cespiti"
        sql = sql & vbCrLf & " LEFT JOIN    CespitiAmmortamenti ON Cespiti.IdCespite = CespitiAmmortamenti.IdCespite "
        sql = sql & vbCrLf & " LEFT JOIN    Elencosedi  AS E ON E.idsede = Cespiti.IdField "
        sql = sql & vbCrLf & " LEFT JOIN    Conti AS GCA ON CespitiAmmortamenti.IDCQuota = GCA.IdConto "
        sql = sql & vbCrLf & " LEFT JOIN    Gruppicoge AS GCF ON CespitiAmmortamenti.IDConto = GCF.IDGruppo "
        sql = sql & vbCrLf & " LEFT JOIN    Progetti P2 ON Cespiti.IdProgetto = P2.ID "
        sql = sql & vbCrLf & " LEFT JOIN    Progetti P1 ON CespitiAmmortamenti.IdProgetto = P1.ID "
        sql = sql & vbCrLf & " LEFT JOIN    CespitiConservazione ON Cespiti.IDCondizioni = CespitiConservazione.ID "
        sql = sql & vbCrLf & " LEFT JOIN    Stati ON Cespiti.IdOrigine = Stati.IdStato "
        sql = sql & vbCrLf & " LEFT JOIN    Conti ON Cespiti.IDConto = Conti.IDConto "
        sql = sql & vbCrLf & " LEFT JOIN    Contatti ON Cespiti.IDContatto = Contatti.IdContatto "
        sql = sql & vbCrLf & " LEFT JOIN    Valute ON Cespiti.IdValuta = Valute.Id"
        sql = sql & vbCrLf & "ORDER BY Cespiti.Titolo"
        ExportRsetInXls("A5", sql)
        On Error Resume Next
        SalvaXls("Registro_Cespiti")
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Reachable only when Id_StatoGlobale is 1, because the load handler disables Button1
    ''' otherwise.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        LoadForm("ContiSpesoItalia", True)
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Fills the ExpContatti.xlsx workbook from the temp folder with filter lists and with every
    ''' contact whose company name occurs more than once, then saves it as ElencoContatti. The
    ''' workbook is made visible before it is filled.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        GetExcel(NomeFolderTemp & "\ExpContatti.xlsx")
        MyXl.Application.Visible = True
        ' The names are cleaned before the duplicate query, so names that differed only by extra
        ' spaces or non-breaking spaces count as equal.
        PuliziaContatti()
        FocusSheet("Filtri")

        sql = "SELECT "
        sql = sql & vbCrLf & " stati.DescStato"
        sql = sql & vbCrLf & " , stati.IdNazionaleStato"
        sql = sql & vbCrLf & " , E.Città"
        sql = sql & vbCrLf & " FROM         stati "
        ' The LEFT JOIN keeps countries that have no branch. Such a country is listed once, with
        ' an empty city.
        sql = sql & vbCrLf & " LEFT JOIN    elencosedi E ON  stati.IdStato = E.IdStato "
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " stati.DescStato"
        sql = sql & vbCrLf & " , stati.IdNazionaleStato"
        sql = sql & vbCrLf & " , E.Città"
        ExportRsetInXls("A2", sql)

        sql = "SELECT "
        sql = sql & vbCrLf & " tipoanagrafica.TipoAnagrafe"
        sql = sql & vbCrLf & "FROM   tipoanagrafica"
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " tipoanagrafica.TipoAnagrafe"
        ' Contact types go in column D of the same Filtri sheet, next to the three country and
        ' city columns that start at A2.
        ExportRsetInXls("D2", sql)

        FocusSheet("ExpForm")
        MyXl.Application.Cells(1, 1).Font.Bold = True
        sql = " SELECT"
        sql = sql & vbCrLf & "       stati.DescStato"
        sql = sql & vbCrLf & "       , stati.IdNazionaleStato"
        ' The empty third column keeps the layout of the sheet: country, national id, blank, then
        ' contact type.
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
        ' INNER JOINs drop contacts that lack a matching country, type or branch. The count below
        ' still counts every row in contatti, so a duplicated name can appear here only once.
        sql = sql & vbCrLf & "              INNER JOIN         stati ON C.IdStato = stati.IdStato "
        sql = sql & vbCrLf & "              INNER JOIN         tipoanagrafica ON C.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica"
        sql = sql & vbCrLf & "              INNER JOIN         Elencosedi E ON C.Idsede = E.IdSede"
        ' A contact is listed when at least one other contact has exactly the same NomeSocietà.
        ' For example, two "Rossi Srl" rows both appear, while a unique name is left out.
        sql = sql & vbCrLf & " WHERE     ((SELECT     COUNT(NomeSocietà) AS Expr1"
        sql = sql & vbCrLf & "                         FROM         contatti AS  CCC"
        sql = sql & vbCrLf & "                         WHERE     (NomeSocietà = C.NomeSocietà)) > 1) "
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & "  C.NomeSocietà "
        sql = sql & vbCrLf & " , tipoanagrafica.TipoAnagrafe"
        sql = sql & vbCrLf & " , C.Badge"
        sql = sql & vbCrLf & " , stati.DescStato"
        sql = sql & vbCrLf & " , stati.IdNazionaleStato"
        sql = sql & vbCrLf & " , C.Città"

        ExportRsetInXls("A2", sql)

        ' The + is evaluated before &, so 10 rows give the range "A2:P14".
        Stringa = "A2:P" & N_RigheRset + 4
        xlSheet.Cells.Select()
        ' A fixed width and height are set first, and then AutoFit resizes every row and column to
        ' its content.
        xlSheet.Cells.ColumnWidth = 100.4
        xlSheet.Cells.RowHeight = 14.4
        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()
        xlSheet.Columns("A:A").Select()


        SalvaXls("ElencoContatti")

    End Sub

    ''' <summary>
    ''' Recreates the temporary contacts store with CreaTmpContatti, lets the user pick an Excel
    ''' file, and imports it. The ImportContatti form opens only when a file was chosen.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Me.Cursor = Cursors.WaitCursor
        CreaTmpContatti()
        Dim MyFile As String = ""

        ' MyFile is passed to ApriFileExcel, and that same variable is then used as the path for
        ' the import. When the call returns False, the cursor is restored and this form stays
        ' open.
        If ApriFileExcel(CD, MyFile) = True Then
            ImportaContatti(MyFile)
        Else
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        LoadForm("ImportContatti", True)
        Me.Cursor = Cursors.Default
        Me.Hide()
    End Sub

    ''' <summary>
    ''' There is no permission check or Id_sede reset here, unlike Command39, which opens the same
    ''' form.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        LoadForm("Scegli_SedeEBasta", True)
        Me.Hide()
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        LoadForm("StrutturaBustaPaga", True)
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Sets the tab and button captions from ModuleTraduzioni.Id_LinguaClient. EN, ES, PO and FR
    ''' each have their own texts, and any other code, including an empty one, gets the Italian
    ''' captions. On Error Resume Next skips any caption whose control or tab index is missing, and
    ''' later captions are still set.
    ''' </summary>
    Private Sub TraduciFormAvvio_anagrafica()
        On Error Resume Next
        Select Case ModuleTraduzioni.Id_LinguaClient
            Case "EN"

                ' Tab indexes 0 to 4 are set in every language branch. A missing page is skipped
                ' by the error trap.
                SSTab1.TabPages(0).Text = "Deb/Creditor"
                SSTab1.TabPages(1).Text = "Basic Tables"
                SSTab1.TabPages(2).Text = "Branches"
                SSTab1.TabPages(3).Text = "Lines of credit"
                SSTab1.TabPages(4).Text = "Assets"
                Button1.Text = "Management of Spent Accounts in Italy"
                Button2.Text = "Form Asset Depreciacion"
                Button3.Text = "Export Doubled Names"
                Button4.Text = "Import names"
                Button5.Text = "Export Names"
                Button6.Text = "Pay Slip Standard"
                Command1.Text = "Country"
                Command11.Text = "Lenders"
                Command12.Text = "Terms of payment"
                Command13.Text = "Functions collaborators"

                Command14.Text = "Mail addresses"
                Command15.Text = "Manage Coordination"
                Command16.Text = "Geogr. Areas"
                Command17.Text = "Compact List"
                Command18.Text = "Manage Accounts for Branchs"
                Command19.Text = "Migrate Branch to Field"
                Command2.Text = "Manage Towns"
                Command20.Text = "Deb/Creditor"
                Command21.Text = "Deb/Creditors by Kind"
                Command22.Text = "Form Names by Country"
                Command23.Text = "Form Names by Branch"
                Command24.Text = "Manage Deb/Creditor  by Branch"
                Command26.Text = "Administrative Info"
                Command3.Text = "Enter branch"
                Command30.Text = "Classification Deb/Creditor"
                Command31.Text = "Manage Accounts BADGE"
                Command32.Text = "Manage Banks"
                Command33.Text = "Manage Project Branch"
                Command34.Text = "Manage Accounts Flags"
                Command35.Text = "Operational cond."
                Command36.Text = "Purchase procedures"
                Command38.Text = "Fixed Assets - Management"
                Command39.Text = "Locali Staff Charges - Tables"
                Command4.Text = "Edit Branch"
                Command40.Text = "Group Contacts"
                Command5.Text = "Branch enter Currency"
                Command6.Text = "Sectors"
                Command7.Text = "Financial line"
                Command8.Text = "Inserting Deb/Creditor"
                Command9.Text = "Edit Deb/Creditors"
                Label21.Text = "Basic Tables"

                Stampa3.Text = "Form - Assets"
                Stampa5.Text = "Assets"
                Stampa6.Text = "Assets Journal"

            Case "ES"

                SSTab1.TabPages(0).Text = "Deu/Acreedore"
                SSTab1.TabPages(1).Text = "Tablas Básicas"
                SSTab1.TabPages(2).Text = "Ramas"
                SSTab1.TabPages(3).Text = "Líneas de crédito"
                SSTab1.TabPages(4).Text = "Bienes"

                Button1.Text = "Gestión de cuentas gastadas en Italia"
                Button2.Text = "Formulário Depreciação de Ativos"
                Button3.Text = "Exportar contactos duplicados"
                Button4.Text = "Importar nomes"
                Button5.Text = "Exportar nomes"
                Button6.Text = "Padrão de Salario"
                Command1.Text = "Pays"
                Command11.Text = "Prestamistas"
                Command12.Text = "Condiciones de pago"
                Command13.Text = "Funciones colaboradores"
                Command14.Text = "Correos el."
                Command15.Text = "Administrar Coordinación"
                Command16.Text = "Zonas geográficas"
                Command17.Text = "Lista compacto"
                Command18.Text = "Administrar cuentas para Oficinas"
                Command19.Text = "Transformar Rama en Rama Adm"
                Command2.Text = "Ciudades"
                Command20.Text = "Deu/Acreedore"
                Command21.Text = "Deb/Acreedores por Tipo"
                Command22.Text = "Form.de Nomspor país"
                Command23.Text = "Form.de Nomspor filial"
                Command24.Text = "Administrar Deu/Acreedore Oficina"
                Command26.Text = "Información Administrativa"
                Command3.Text = "Entrar Rama"
                Command30.Text = "Clasificación Deu/Acreedore"
                Command31.Text = "Administrar BADGE Cuentas"
                Command32.Text = "Administrar Bancos"
                Command33.Text = "Administrar Oficinas de Proyectos"
                Command34.Text = "Administrar cuentas de Check"
                Command35.Text = "Conservación"
                Command36.Text = "Procedimientos de compra"
                Command38.Text = "Activos fijos - Gestión"
                Command39.Text = "Tabla Cargos Personal Local"
                Command4.Text = "Enmendar Rama"
                Command40.Text = "Grupo Contactos"
                Command5.Text = "Gestión de divisas de Rama"
                Command6.Text = "Sectores"
                Command7.Text = "Línea financiera"
                Command8.Text = "Inserción de Deu/Acreedore"
                Command9.Text = "Enmendar Deu/Acreedore"
                Label21.Text = "DataBase maestros"

                Stampa3.Text = "Formulário - Ativos"
                Stampa5.Text = "Bienes"
                Stampa6.Text = "Diário de Ativos"

            Case "PO"
                SSTab1.TabPages(0).Text = "Cre/Devedores"
                SSTab1.TabPages(1).Text = "Tabelas básicas"
                SSTab1.TabPages(2).Text = "Locais"
                SSTab1.TabPages(3).Text = "Linhas Financeiras"
                SSTab1.TabPages(4).Text = "Imobilizado"

                Button1.Text = "Gestão de contas gastas na Itália"
                Button2.Text = "Formulario depreciación de activos"
                Button3.Text = "Exportar contatos duplicados"
                Button4.Text = "Importar nombres"
                Button5.Text = "Exportar nombres"
                Button6.Text = "Estándar de Salário"
                Command1.Text = "Países"
                Command11.Text = "Credores"
                Command12.Text = "Termos de pagamento"
                Command13.Text = "Funções colaboradores"
                Command14.Text = "Endereços de correio"
                Command15.Text = "Coordenação de Gestão"
                Command16.Text = "Areas geográficas"
                Command17.Text = "Lista Compact"
                Command18.Text = "Gestão de Contas Locais"
                Command19.Text = "Transforme filial em Filial Local"
                Command2.Text = "Municípios"
                Command20.Text = "Cre/Devedores"
                Command21.Text = "Cre/Devedores"
                Command22.Text = "Form.de Nombrespor país"
                Command23.Text = "Form.de Nombres por Rama"
                Command24.Text = "Gerenciamento Cre/Devedores Local"
                Command26.Text = "Informações Administrativa"
                Command3.Text = "Estações de correios"
                Command30.Text = "Cre/Devedores Classificação"
                Command31.Text = "Contas de gestão BADGEs"
                Command32.Text = "Bancos de Gestão"
                Command33.Text = "Filials de Gerenciamento de Projetos"
                Command34.Text = "Gestão de Contas Check"
                Command35.Text = "Conservação"
                Command36.Text = "Procedimentos de Compra"
                Command38.Text = "Imobilizado - Gestão"
                Command39.Text = "Tabela Encargos funcionários locais"
                Command4.Text = "Filial - correto"
                Command40.Text = "Grupo Contactos"
                Command5.Text = "Gestão moedas de Filial"
                Command6.Text = "Setores"
                Command7.Text = "Linha Financeiro"
                Command8.Text = "Inserir Cre/Devedores"
                Command9.Text = "Correção Anagrafica"
                Label21.Text = "Base de dados mestre"

                Stampa3.Text = "Formulario - Activos"
                Stampa5.Text = "Imobilizado"
                Stampa6.Text = "Diario de activos"

            Case "FR"
                SSTab1.TabPages(0).Text = "Déb/Créanciers"
                SSTab1.TabPages(1).Text = "Tables de base"
                SSTab1.TabPages(2).Text = "Branches"
                SSTab1.TabPages(3).Text = "Lignes financières"
                SSTab1.TabPages(4).Text = "Immobilisations"

                Button1.Text = "Gestion des comptes dépensés en Italie"
                Button2.Text = "Formulaire d'amortissement des actifs"
                Button3.Text = "Exporter les contacts en double"
                Button4.Text = "Importer des noms"
                Button5.Text = "Exporter les noms"
                Button6.Text = "Standard Salaire"
                Command1.Text = "Pays"
                Command11.Text = "Prêteurs"
                Command12.Text = "Conditions de paiement"
                Command13.Text = "Fonctions collaborateurs"
                Command14.Text = "Adresses de courrier"
                Command15.Text = "Coordination de la gestion"
                Command16.Text = "Zones géographiques"
                Command17.Text = "Liste compacte"
                Command18.Text = "Gestion des comptes pour Branche"
                Command19.Text = "Transformer Branche en Sus-Branche"
                Command2.Text = "Municipalités"
                Command20.Text = "Déb/Créanciers"
                Command21.Text = "Déb/Créanciers par type"
                Command22.Text = "Form.des Noms par pays"
                Command23.Text = "Form.des Noms par succursale"
                Command24.Text = "Gestion Déb/Créancier de Branche"
                Command26.Text = "Infos administratif"
                Command3.Text = "Insérez Branche"
                Command30.Text = "Classification des Déb/Créancier"
                Command31.Text = "Comptes de gestion BADGE"
                Command32.Text = "Les banques de gestion"
                Command33.Text = "Gestion de projet du Branche"
                Command34.Text = "Gestion des comptes Check"
                Command35.Text = "Conservation"
                Command36.Text = "Procédures d'achat"
                Command38.Text = "Immobilisations - Gestion"
                Command39.Text = "Tableau redevances personnel local"
                Command4.Text = "Branche - Correction"
                Command40.Text = "Contacts Groupe"
                Command5.Text = "Gestion devises des Branche"
                Command6.Text = "Secteurs"
                Command7.Text = "Ligne Financiers"
                Command8.Text = "Insertion Déb/Créancier"
                Command9.Text = "Correction Déb/Créancier"
                Label21.Text = "DataBase de base"

                Stampa3.Text = "Formulaire - Actifs"
                Stampa5.Text = "Immobilisations"
                Stampa6.Text = "Journal des actifs"
            ' The Italian texts are the fallback for every language code not listed above.
            Case Else
                SSTab1.TabPages(0).Text = "Contatti"
                SSTab1.TabPages(1).Text = "Tabelle di base"
                SSTab1.TabPages(2).Text = "Sedi"
                SSTab1.TabPages(3).Text = "Linee finanziarie"
                SSTab1.TabPages(4).Text = "Cespiti"

                Button1.Text = "Gestione Conti Speso Italia"
                Button2.Text = "Schede Amm. Cespiti"
                Button3.Text = "Esporta Contatti Duplicati"
                Button4.Text = "Importa Contatti"
                Button5.Text = "Esporta Contatti"
                Button6.Text = "Struttura Busta Paga"

                Command1.Text = "Stati"
                Command11.Text = "Finanziatori"
                Command12.Text = "Condizioni di pagamento"
                Command13.Text = "Funzioni collaboratori"
                Command14.Text = "Indirizzi Mail"
                Command15.Text = "Gestione Coordinamenti"
                Command16.Text = "Zone Geografiche"
                Command17.Text = "Elenco Compatto"
                Command18.Text = "Gestione Conti Sedi"
                Command19.Text = "Trasforma Sede in Dipendenza"
                Command2.Text = "Gestione Comuni"
                Command20.Text = "Contatti"
                Command21.Text = "Scheda Contatti per Tipo"
                Command22.Text = "Scheda Contatti per Stato"
                Command23.Text = "Scheda Contatti per Sede"
                Command24.Text = "Gestione  Contatti Sedi"
                Command26.Text = "Info Amministrative"
                Command3.Text = "Inserisci sedi"
                Command30.Text = "Classificazione Contatti"
                Command31.Text = "Gestione Conti BADGE"
                Command32.Text = "Gestione Banche"
                Command33.Text = "Gestione Progetti Sedi"
                Command34.Text = "Gestione Conti Flags"
                Command35.Text = "Stato Conservazione"
                Command36.Text = "Procedure Acquisto"
                Command38.Text = "Cespiti - Gestione"
                Command39.Text = "Tabella Oneri Locali Staff"
                Command4.Text = "Correggi sedi"
                Command40.Text = "Raggruppa Contatti"
                Command5.Text = "Gestione valute delle sedi"
                Command6.Text = "Settori"
                Command7.Text = "Donor"
                Command8.Text = "Inserimento Anagrafica"
                Command9.Text = "Correzione Anagrafica"
                Label21.Text = "Anagrafiche di base"

                Stampa3.Text = "Schede Cespiti"
                Stampa5.Text = "Cespiti"
                Stampa6.Text = "Registro Cespiti"


        End Select


    End Sub

End Class
