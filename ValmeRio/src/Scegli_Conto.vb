' Lets the user pick an account from a dropdown and writes it into one row of a table whose name
' and row Id come from the NomeTabella and N_riga controls, also storing the linked account that
' Conto_Collegato returns for it. On load the form translates its captions, closes itself if
' either control is empty, fills the dropdown with accounts of project 10000001 and shows the
' row's Description. Choosing an item saves at once and moves focus to Command4, whose Enter
' handler closes the form. Command1 instead rebuilds a per-computer temporary account table and
' hands over to the "dettaglio_conti" form. The recordsets, connection and sql string are shared
' globals, so each routine closes what it opens before another reuses it.
Option Strict Off
Option Explicit On
Friend Class Scegli_Conto
	Inherits System.Windows.Forms.Form
	
	Dim valida As Boolean
	''' <summary>
	''' Idconto of the chosen account: zeroed on load, set by the dropdown and read by Salvataggio.
	''' </summary>
	Dim C_Conto As Double
	
	''' <summary>
	''' Opens the target row with a keyset, pessimistic cursor so it can be edited, sets idconto and
	''' idconto1 and writes them back with a single Update.
	''' </summary>
	Private Sub Salvataggio()
		sql = "select "
        sql = sql & vbCrLf & " * from "
		sql = sql & NomeTabella.Text
		sql = sql & vbCrLf & " where "
		' Val turns text such as "12abc" into 12 and empty text into 0, so the query stays numeric
		' whatever the control holds.
		sql = sql & vbCrLf & " Id = " & Val(N_riga.Text)
		rrcd1.Open((sql), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		' No matching row means nothing to update; rrcd1 is closed so the next caller can reopen
		' it.
		If rrcd1.EOF Then
			rrcd1.Close()
			Exit Sub
		End If
		
		
		rrcd1.Fields("idconto").Value = C_Conto
		' The linked account is looked up from the value just stored in the field, so both columns
		' always come from the same idconto.
		rrcd1.Fields("idconto1").Value = Conto_Collegato(rrcd1.Fields("idconto").Value)
		
		
		rrcd1.Update()
		rrcd1.Close()
    End Sub

    Private Sub DCBItem_SelectionChangeCommitted(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem.SelectionChangeCommitted
        ' SelectedValue is Nothing when the user commits without a real item, and nothing is saved
        ' then.
        If DCBItem.SelectedValue Is Nothing Then Exit Sub
        C_Conto = DCBItem.SelectedValue
        DCBItem.Text = DCBItem.GetItemText(DCBItem.SelectedItem)
        ' The save only runs when IsNt reports a value. Moving focus to Command4 then fires its
        ' Enter handler, which closes the form right after the save.
        If (Not IsNothing.IsNt(CDbl(C_Conto))) Then
            Salvataggio()
            Command4.Focus()
        End If

    End Sub

    Private Sub DCBItem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem.Enter
        Dim NotC_Conto As Boolean
        ' An empty C_Conto becomes 0 so CaricaValore always gets a number.
        NotC_Conto = IsNothing.IsNt(C_Conto)
        If NotC_Conto = True Then C_Conto = 0
        ' Shows the current account as its name and report code joined by a space, then selects
        ' the whole text so typing replaces it.
        DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
        With DCBItem
            .Select(0, Len(DCBItem.Text))
        End With
    End Sub


    Private Sub DCBItem_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem.KeyPress
        If Asc(eventArgs.KeyChar) = 13 Or Asc(eventArgs.KeyChar) = 9 Then
            If (Not IsNothing.IsNt(C_Conto)) Then
            End If
        End If
    End Sub

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        ' Sets the shared project id to the same value the dropdown filter uses, so the rebuilt
        ' list matches the one shown here.
        Id_Progetto = 10000001
        Me.Cursor = Cursors.AppStarting
        Aggiorna_piano_dei_conti()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Builds tempConti plus the computer name in four stages: create and empty the table, copy the
    ''' project's rows from Conti, add selected items from the project's "&lt;Type&gt;Conti" table
    ''' that are not yet present by ContoReport, and fall back to Tipi_di_conto when the table is
    ''' still empty. Whichever path runs, it ends at primo, which opens the detail form.
    ''' </summary>
    Private Sub Aggiorna_piano_dei_conti()
        Dim idsede As Double
        Dim idFinanziatore As Integer

            'creo la tabella temporanea col computer name -------------------------------------------
            sql = "CREATE TABLE [tempConti" & NomePc & "] ("
            sql = sql & vbCrLf & " [IdConto] int NULL,"
            sql = sql & vbCrLf & " [NumeroConto] nvarchar (80) NULL,"
            sql = sql & vbCrLf & " [NomeConto] nvarchar (100) NULL,"
            sql = sql & vbCrLf & " [IDTipoConto] int NULL,"
            sql = sql & vbCrLf & " [IDTitolo] int NULL,"
            sql = sql & vbCrLf & " [ContoReport] nvarchar (50) NULL,"
            sql = sql & vbCrLf & " [IdProgetto] int NULL,"
            sql = sql & vbCrLf & " [IdGruppoCoge] int NULL,"
            sql = sql & vbCrLf & " [IdChiave] nvarchar (50) NULL,"
            sql = sql & vbCrLf & " [Category] nvarchar (30) NULL,"
            sql = sql & vbCrLf & " [Number] nvarchar (20) NULL,"
            sql = sql & vbCrLf & " [Descrizione] nvarchar (100) NULL,"
            sql = sql & vbCrLf & " [IdSede] int NULL,"
            ' IdAutoNumber is filled by the database, so rows added below never set it.
            sql = sql & vbCrLf & " [IdAutoNumber] int NOT NULL identity(1,1),"
            sql = sql & vbCrLf & " [IdMastro] int NULL,"
            sql = sql & vbCrLf & " [idGruppi] nvarchar (80) NULL,"
            sql = sql & vbCrLf & " [IdGruppoCogeold] int NULL"
            sql = sql & vbCrLf & " ,[FirstBudget] numeric(19, 2) NULL"
            sql = sql & vbCrLf & " ,[Revisions] numeric(19, 2) NULL"
            sql = sql & vbCrLf & " ,[UnMisura] nvarchar (20) NULL "
            sql = sql & vbCrLf & " ,[Quant] Decimal (18,2) NULL  "
            sql = sql & vbCrLf & " ,[Price] Decimal (18,2) NULL  "
            sql = sql & vbCrLf & " ,[IdAreaBil] [int] NULL "
            sql = sql & vbCrLf & " ,[IdQuadro] [int] NULL "
            sql = sql & vbCrLf & " ,[IdAreaEts] [numeric](3, 1) NULL "
            sql = sql & vbCrLf & " ,[IdGruppiEts] [nvarchar](25) NULL "
            sql = sql & vbCrLf & " ,[IDBilETS] [int] NULL "
            sql = sql & vbCrLf & " ,[IdSedeLocale] int NULL"
            sql = sql & vbCrLf & " )"


            ' Ignoring errors lets the CREATE fail harmlessly when the table already exists from
            ' an earlier run.
            On Error Resume Next

            EseguiSqlComm((sql))
            ' Clears rows left over from a previous rebuild, so the table holds only this
            ' project's accounts.
            EseguiSqlComm("Delete  From tempConti" & NomePc)

            'apro la tabella temporanea col computer name -------------------------------------------
            TblOutput = "tempConti" & NomePc
            ' The bare table name opens the whole temporary table as an updatable recordset so
            ' rows can be appended with AddNew.
            rrcd1.Open((TblOutput), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            'prendo la sede
            TblInput = "Select * from Progetti where Id = "
            TblInput = TblInput & Id_Progetto
            rrcd2.Open((TblInput), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd2.EOF = True Then
                rrcd2.Close()
            Else
                rrcd2.MoveFirst()
                ' Sede and financier are read once and stamped on every row written below. If the
                ' project is missing, idFinanziatore stays 0.
                idsede = CDbl(rrcd2.Fields("idsede").Value)
                idFinanziatore = CInt(rrcd2.Fields("IdFinanziatore").Value)
                rrcd2.Close()

                TblInput = "Select * from Conti where idprogetto = "
                TblInput = TblInput & Id_Progetto

                rrcd0.Open((TblInput), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If rrcd0.EOF = True Then
                    rrcd0.Close()
                Else
                    rrcd0.MoveFirst()
                    Do While rrcd0.EOF = False

                        rrcd1.AddNew()
                        rrcd1.Fields("idsede").Value = idsede
                        rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                        rrcd1.Fields("numeroconto").Value = rrcd0.Fields("numeroconto").Value
                        ' Empty account names are not copied and stay Null in the temporary table;
                        ' category follows the same rule below.
                        If rrcd0.Fields("nomeconto").Value <> "" Then rrcd1.Fields("nomeconto").Value = rrcd0.Fields("nomeconto").Value

                        rrcd1.Fields("IdTipoConto").Value = rrcd0.Fields("IdTipoConto").Value
                        rrcd1.Fields("ContoReport").Value = rrcd0.Fields("ContoReport").Value
                        rrcd1.Fields("Idmastro").Value = rrcd0.Fields("Idmastro").Value
                        rrcd1.Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
                        rrcd1.Fields("IdGruppoCoge").Value = rrcd0.Fields("IdGruppoCoge").Value
                        rrcd1.Fields("idchiave").Value = rrcd0.Fields("idchiave").Value
                        If rrcd0.Fields("category").Value <> "" Then rrcd1.Fields("category").Value = rrcd0.Fields("category").Value
                        ' A missing number is stored as the text "0" rather than left Null.
                        If Not IsNothing.IsNt(rrcd0.Fields("number").Value) Then
                            rrcd1.Fields("number").Value = rrcd0.Fields("number").Value
                        Else
                            rrcd1.Fields("number").Value = "0"
                        End If

                        If Not IsNothing.IsNt(rrcd0.Fields("descrizione").Value) Then rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value
                        rrcd1.Fields("FirstBudget").Value = rrcd0.Fields("FirstBudget").Value
                        rrcd1.Fields("Revisions").Value = rrcd0.Fields("Revisions").Value
                        rrcd1.Fields("IdSedeLocale").Value = rrcd0.Fields("IdSedeLocale").Value
                        rrcd1.Update()
                        rrcd0.MoveNext()
                    Loop
                End If
                'prendo la sede
                TblInput = "Select * from Progetti where Id = "
                TblInput = TblInput & Id_Progetto
                ' The project is read again here to get its Type, which names the source table.
                rrcd2.Open((TblInput), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If rrcd2.EOF = True Then
                    rrcd2.Close()
                Else
                    rrcd2.MoveFirst()
                    ' From here an error shows its message and execution resumes at the next
                    ' statement instead of passing silently.
                    On Error GoTo Errore2
                    ' The source table name is the project's Type followed by "Conti"; for
                    ' example, Type "Budget" reads from BudgetConti.
                    TblInput2 = rrcd2.Fields("Type").Value & "Conti"
                    TblInput = "Select * from " & TblInput2 & " where " & "seleziona <> 0 "
                    rrcd20.Open((TblInput), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    rrcd2.Close()
                    If rrcd20.EOF = True Then
                        rrcd20.Close()
                    Else
                        ' rrcd1 is closed so it can be reopened for each budget item as a filtered
                        ' query on the temporary table.
                        rrcd1.Close()
                        Do While rrcd20.EOF = False

                            'controllo il conto
                            If rrcd20.Fields("Seleziona").Value = False Then GoTo passo1

                            ' Appending "" turns a Null BudgetItem into empty text, and doubling
                            ' single quotes keeps a value like A'B valid as the literal 'A''B'.
                            TblOutput = "select * from tempConti" & NomePc & " where contoreport = '" & Replace(rrcd20.Fields("BudgetItem").Value & "", "'", "''") & "'"
                            rrcd1.Open((TblOutput), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                            ' A row is added only when no account with that ContoReport exists
                            ' yet, so items already copied from Conti are not duplicated.
                            If rrcd1.EOF Then
                                rrcd1.AddNew()
                                rrcd1.Fields("idsede").Value = idsede

                                rrcd1.Fields("category").Value = rrcd20.Fields("category").Value

                                If Not IsNothing.IsNt(rrcd20.Fields("number").Value) Then
                                    rrcd1.Fields("number").Value = rrcd20.Fields("number").Value
                                Else
                                    rrcd1.Fields("number").Value = "0"
                                End If

                                ' BudgetItem serves as both account number and report code, and
                                ' Description as both name and description.
                                rrcd1.Fields("numeroconto").Value = rrcd20.Fields("BudgetItem").Value
                                rrcd1.Fields("ContoReport").Value = rrcd20.Fields("BudgetItem").Value
                                rrcd1.Fields("nomeconto").Value = rrcd20.Fields("Description").Value
                                rrcd1.Fields("descrizione").Value = rrcd20.Fields("Description").Value
                                rrcd1.Fields("IdTipoConto").Value = rrcd20.Fields("IdTipoConto").Value
                                rrcd1.Fields("IdGruppoCoge").Value = rrcd20.Fields("IdGruppoCoge").Value
                                rrcd1.Fields("idprogetto").Value = Id_Progetto
                                rrcd1.Update()
                            End If
                            rrcd1.Close()
passo1:
                            rrcd20.MoveNext()
                        Loop
                        ' After the budget items are processed, the Tipi_di_conto fallback is
                        ' skipped.
                        GoTo primo
                    End If
                End If
            End If

            ' Any error from here on jumps straight to the hand-over, so the detail form still
            ' opens.
            On Error GoTo primo
            rrcd1.MoveLast()
            ' The financier's account types are used only when the temporary table holds no rows.
            If rrcd1.RecordCount > 0 Then
                GoTo primo
            Else
                TblInput = "Select * from Tipi_di_conto where Tipi_di_conto.IdFinanziatore = "
                TblInput = TblInput & idFinanziatore
                rrcd21.Open((TblInput), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If rrcd21.EOF = True Then
                    GoTo primo
                Else
                    rrcd21.MoveFirst()
                    Do While rrcd21.EOF = False
                        rrcd1.AddNew()
                        ' Category and number are joined and number becomes "0"; for example,
                        ' category "B" with number 2 gives "B2", and BudgetItem "B2" gives account
                        ' number "B2.0".
                        rrcd1.Fields("category").Value = rrcd21.Fields("category").Value & rrcd21.Fields("number").Value
                        rrcd1.Fields("number").Value = "0"
                        rrcd1.Fields("numeroconto").Value = rrcd21.Fields("BudgetItem").Value & ".0"
                        rrcd1.Fields("ContoReport").Value = rrcd21.Fields("BudgetItem").Value
                        rrcd1.Fields("nomeconto").Value = rrcd21.Fields("tipoconto").Value
                        rrcd1.Fields("descrizione").Value = rrcd21.Fields("tipoconto").Value
                        rrcd1.Fields("IdTipoConto").Value = rrcd21.Fields("IdTipoConto").Value
                        rrcd1.Fields("idprogetto").Value = Id_Progetto
                        rrcd1.Fields("idsede").Value = idsede
                        rrcd1.Update()
                        rrcd21.MoveNext()
                    Loop
                End If
            End If
' Releases the shared recordsets before the detail form opens. This form is hidden, not closed, so
' its FormClosed handler does not run yet.
primo:
            Close_rrcd()
            Me.Cursor = Cursors.AppStarting
            LoadForm("dettaglio_conti", True)
            Me.Hide()
            Me.Cursor = Cursors.Default
            Exit Sub
Errore2:
            ' Shows the error and carries on with the next statement, so one failing budget item
            ' does not stop the loop.
            MsgBox(Err.Description)
            Resume Next
    End Sub
	
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Me.Close()
    End Sub
	
    Private Sub Command4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Enter
        ' Entering the button also closes the form, which is how the save in the dropdown handler
        ' ends the dialog.
        Me.Close()
    End Sub

    Private Sub Scegli_Conto_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormScegli_Conto()
        ' Starts with no account chosen, so the Enter handler first shows the account with idconto
        ' 0.
        C_Conto = 0
        On Error Resume Next

        ' The caller must set the row Id and table name before showing the form; if either is
        ' empty the form closes at once.
        If IsNothing.IsNt(N_riga.Text) Then

            Me.Close()
            Exit Sub
        End If

        If IsNothing.IsNt(NomeTabella.Text) Then
            Me.Close()
            Exit Sub
        End If

        sql = "Select "
        sql = sql & vbCrLf & " idconto,"
        sql = sql & vbCrLf & " nomeconto "
        sql = sql & vbCrLf & " from "
        sql = sql & vbCrLf & " conti "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " idprogetto = 10000001 "
        ' Leaves out accounts whose key ends in a dot followed by one to five zeros, such as
        ' "12.00". Keys such as "12.05" or "12.10" stay in the list.
        sql = sql & vbCrLf & " and not idchiave like '%.0' "
        sql = sql & vbCrLf & " and not idchiave like '%.00'"
        sql = sql & vbCrLf & " and not idchiave like '%.000'"
        sql = sql & vbCrLf & " and not idchiave like '%.0000'"
        sql = sql & vbCrLf & " and not idchiave like '%.00000'"
        sql = sql & vbCrLf & " order by nomeconto"
        ' NomeConto is displayed and idconto is the value, so SelectedValue gives the idconto that
        ' Salvataggio stores.
        CaricaCB((Me.DCBItem), (sql), "NomeConto", "idconto")

        On Error Resume Next
        sql = "select "
        sql = sql & vbCrLf & " * from "
        sql = sql & NomeTabella.Text
        sql = sql & vbCrLf & " where "
        ' Uses the same table and Id as Salvataggio, so the label describes the row that will be
        ' updated.
        sql = sql & vbCrLf & " Id = " & Val(N_riga.Text)

        rrcd0.Open((sql), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd0.EOF = False Then
            Label2.Text = rrcd0.Fields("Description").Value
        Else
            ' When the row is missing, the label shows the text from S_NoRcd instead of a
            ' description.
            Label2.Text = S_NoRcd()
        End If

        rrcd0.Close()
    End Sub

    Private Sub Scegli_Conto_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        ' Closes any recordset still open before control returns to the previous form through
        ' Back_Form.
        Close_rrcd()
        Back_Form()
    End Sub

    Private Sub TraduciFormScegli_Conto()
        On Error Resume Next
        ' The captions are set for the codes EN, ES, PO and FR; any other code gets the Italian
        ' captions.
        Select Case Id_LinguaClient
            Case "EN"

                Command1.Text = "Chart of Accounts"
                Label21.Text = "Select Account"
            Case "ES"
                Command1.Text = "Catálogo de cuentas"
                Label21.Text = "Seleccione Cuenta"
            Case "PO"

                Command1.Text = "Plano de Contas"
                Label21.Text = "Escolha Conta"

            Case "FR"

                Command1.Text = "Plan comptable"
                Label21.Text = "Choix compte"

            Case Else
                Command1.Text = "Piano dei Conti"
                Label21.Text = "Scelta Conto"
        End Select
    End Sub

End Class
