' Form that manages extra site links for contacts. It lists each contact with its home site
' (SedeComp) and any further site linked through the ContattiSedi table, and lets the user filter
' that list, add a contact-to-site link and delete one. Every filter change, save and delete ends
' in Ridimensiona, which rebuilds the SQL from the C_ fields, reloads DataGrid2 and resyncs the
' assignment combos. The C_ fields are the state shared between handlers. ContattiSedi rows that
' only repeat a contact's home site are purged both when the form opens and when it closes.
Option Strict Off
Option Explicit On
Imports ADODB
Friend Class Elenco_DipendenzeContatti
    Inherits System.Windows.Forms.Form
    '***************************************
    '*                                     *
    '* Gestione Dipendenze per Contatti    *
    '*                                     *
    '***************************************
    Dim Command As New SqlClient.SqlCommand
    ''' <summary>
    ''' Keeps the text of the last grid query built by Ridimensiona.
    ''' </summary>
    Dim StringaExportDataGrid2 As String
    ''' <summary>
    ''' Contact picked for a new link. Ridimensiona also uses it as a filter, so once a contact is
    ''' picked the grid shows only that contact until the value is reset to 0.
    ''' </summary>
    Dim C_Contatto As Double
    ''' <summary>
    ''' Site to assign, taken from DataCombo2 or from a grid row. Salvataggio inserts it into
    ''' ContattiSedi.
    ''' </summary>
    Dim C_Sede As Double
    ''' <summary>
    ''' IDAutonumber of the ContattiSedi row picked in the grid; Command1 deletes by this key.
    ''' </summary>
    Dim C_Autonumber As Double
    ''' <summary>
    ''' Country filter from DCStato; Ridimensiona compares it with contatti.idstato.
    ''' </summary>
    Dim C_Stato As Double
    ''' <summary>
    ''' Home-site filter from DcSede, kept apart from C_Sede so filtering never changes the site
    ''' being assigned.
    ''' </summary>
    Dim C_Sede1 As Double
    Dim PosStrart1 As Integer
    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")
    Private Sub Elenco_DipendenzeContatti_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        TraduciFormElenco_DipendenzeContatti()

        On Error Resume Next


        ' Removes every link whose site equals the contact's own IdSede, since such a link would
        ' only repeat the home site already shown as SedeComp.
        sql = " DELETE"
        sql = sql & vbCrLf & " FROM  ContattiSedi"
        sql = sql & vbCrLf & " WHERE EXISTS"
        sql = sql & vbCrLf & "         (SELECT   IdContatto"
        sql = sql & vbCrLf & "          FROM  contatti"
        sql = sql & vbCrLf & "          WHERE    (IdContatto = ContattiSedi.idContatto) AND (IdSede = ContattiSedi.idSede))"
        cn.Execute(sql)

        'Carica Valori Control DcStato

        sql = "Select "
        sql = sql & vbCrLf & " DescStato"
        sql = sql & vbCrLf & " , S.idstato "
        sql = sql & vbCrLf & " FROM stati S "
        sql = sql & vbCrLf & " INNER JOIN Contatti C on C.IdStato=S.IdStato "
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " DescStato"
        sql = sql & vbCrLf & " , S.idstato "
        sql = sql & vbCrLf & " order by descstato"


        CaricaValoriControlli.CaricaCB(DCStato, sql, "descstato", "idstato")

        'Carica Valori Control DcSede
        sql = "Select "
        sql = sql & vbCrLf & " E.idsede"
        sql = sql & vbCrLf & " ,E.Città+' ' +S.DescStato as città"
        sql = sql & vbCrLf & " , E.idstato "
        sql = sql & vbCrLf & " FROM ElencoSedi AS E "
        sql = sql & vbCrLf & " left JOIN Stati AS S ON E.IdStato = S.IdStato "
        sql = sql & vbCrLf & " INNER JOIN Contatti C on C.idsede=E.idsede "
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " E.Città+' ' +S.DescStato"
        sql = sql & vbCrLf & " ,E.idsede "
        sql = sql & vbCrLf & " , E.idstato "
        sql = sql & vbCrLf & " order by E.Città+' ' +S.DescStato"

        CaricaValoriControlli.CaricaCB(DcSede, sql, "città", "idsede")

        ' The assignment combos use the full site list and the contact list, not the filtered
        ' lists above.
        CaricaValoriControlli.CaricaCB(DataCombo2, "SELECT e.idsede,E.Città+' ' +S.DescStato as città, E.idstato FROM ElencoSedi AS E left JOIN Stati AS S ON E.IdStato = S.IdStato  order by E.Città", "Città", "idsede")
        CaricaValoriControlli.CaricaCB(DataCombo1, "SELECT IdContatto, Nomesocietà, badge FROM contatti  where not idtipoanagrafica = 13 order by nomesocietà", "nomesocietà", "idcontatto")

    End Sub
    Private Sub Elenco_DipendenzeContatti_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        sql = " DELETE"
        sql = sql & vbCrLf & " FROM  ContattiSedi"
        sql = sql & vbCrLf & " WHERE EXISTS"
        sql = sql & vbCrLf & "         (SELECT   IdContatto"
        sql = sql & vbCrLf & "          FROM  contatti"
        sql = sql & vbCrLf & "          WHERE    (IdContatto = ContattiSedi.idContatto) AND (IdSede = ContattiSedi.idSede))"
        cn.Execute(sql)
        TreatForms.Back_Form()
    End Sub

    ''' <summary>
    ''' Rebuilds and binds the grid. The base query has no WHERE, so the first active filter adds "
    ''' where " and each later one adds " and ". For example, with C_Sede1 = 5 and C_Stato = 2 the
    ''' tail is "where Contatti.idsede =5 and contatti.idstato =2". The LEFT JOINs keep contacts
    ''' that have no link, giving one row with empty Sede and IDAutonumber.
    ''' </summary>
    Private Sub Ridimensiona()
        On Error Resume Next

        sql = "SELECT "
        sql = sql & vbCrLf & " contattisedi.IDAutonumber,"
        sql = sql & vbCrLf & " ES.Città AS SedeComp, "
        sql = sql & vbCrLf & " ES1.Città AS Sede, "

        sql = sql & vbCrLf & " Contatti.nomesocietà, "
        sql = sql & vbCrLf & " Contatti.IdContatto as idContatto, "
        sql = sql & vbCrLf & " contattisedi.IDSede as idsede, "
        sql = sql & vbCrLf & " Contatti.Badge "
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " Contatti "
        ' Because this is an inner join, contacts whose home site is missing from elencosedi never
        ' appear.
        sql = sql & vbCrLf & " inner JOIN elencosedi ES ON ES.IdSede = contatti.IdSede"
        sql = sql & vbCrLf & " LEFT JOIN contattisedi ON contattisedi.IdContatto = Contatti.IdContatto  "
        sql = sql & vbCrLf & " LEFT JOIN elencosedi ES1 ON ES1.IdSede = contattisedi.IdSede"

        If IsNt(C_Sede1) = False Then
            ' InStr compares case-sensitively here (no Option Compare Text), and the base SQL
            ' contains no lowercase "where", so only an earlier filter can match.
            If InStr(1, sql, "where") <> 0 Then
                sql = sql & vbCrLf & " and"
            Else
                sql = sql & vbCrLf & " where "
            End If
            sql = sql & " Contatti.idsede =" & C_Sede1
        End If

        If IsNt(C_Contatto) = False Then
            If InStr(1, sql, "where") <> 0 Then
                sql = sql & vbCrLf & " and"
            Else
                sql = sql & vbCrLf & " where "
            End If
            sql = sql & " Contatti.idcontatto =" & C_Contatto
        End If

        If IsNt(C_Stato) = False Then
            If InStr(1, sql, "where") <> 0 Then
                sql = sql & vbCrLf & " and "
            Else
                sql = sql & vbCrLf & " where "
            End If
            sql = sql & vbCrLf & "  contatti.idstato =" & C_Stato
        End If

        sql = sql & vbCrLf & " order by"
        sql = sql & vbCrLf & " Contatti.nomesocietà "
        sql = sql & vbCrLf & ", ES.Città  "
        Apri_Cs()
        ' The command runs on the SqlClient connection cs opened by Apri_Cs; the save and delete
        ' paths use the ADODB connection cn or EseguiSqlComm instead.
        Dim dt As New DataTable
        Command = cs.CreateCommand()
        Command.CommandText = sql
        StringaExportDataGrid2 = Command.CommandText
        dt.Clear()
        dt.Load(Command.ExecuteReader)
        Command.Dispose()


        'Visualizza

        DataGrid2.InitializeLifetimeService()
        Dim bs As New BindingSource(dt, Nothing)
        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = bs

        If Not DataGrid2.DataSource Is Nothing Then
            Dim column As DataGridViewColumn
            For Each column In DataGrid2.Columns
                ' Wraps every header in an auto-filter header cell so each column can be filtered
                ' from its header.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next

        End If

        DataGrid2.RowTemplate.Height = 19
        Cs_close(cs, Command)


        ' The binding is repeated with the grid read-only, and the header cells are wrapped again
        ' for the columns as they stand after this second bind.
        DataGrid2.ReadOnly = True
        DataGrid2.DataSource = bs


        If Not DataGrid2.DataSource Is Nothing Then
            Dim column As DataGridViewColumn
            For Each column In DataGrid2.Columns
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next

        End If

        DataGrid2.RowTemplate.Height = 19
        InitializeDataGridView(DataGrid2)

        ' Column positions follow the SELECT order: 0 IDAutonumber, 1 SedeComp, 2 Sede, 3
        ' nomesocietà, 4 idContatto, 5 idsede, 6 Badge. With 7 columns the loop runs from 4 to 5,
        ' hiding only the two ids and leaving Badge visible.
        DataGrid2.Columns(0).Visible = False
        DataGrid2.Columns(1).Width = 150
        DataGrid2.Columns(2).Width = 150
        DataGrid2.Columns(3).Width = 250
        For i = 4 To DataGrid2.Columns.Count - 2
            DataGrid2.Columns(i).Visible = False
        Next i

        DataGrid2.Columns(6).Width = 120


        For i = 0 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).ReadOnly = True
        Next i

        ' Puts the names for the current C_Contatto and C_Sede back into the assignment combos
        ' after every refresh.
        DataCombo1.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
        DataCombo2.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
    End Sub
    Private Sub DCStato_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCStato.SelectionChangeCommitted
        If DCStato.SelectedValue Is Nothing Then
        Else
            ' Selecting a country filters the grid at once; the text is set explicitly so the
            ' combo shows the chosen item.
            C_Stato = DCStato.SelectedValue
            DCStato.Text = DCStato.GetItemText(DCStato.SelectedItem)

            Ridimensiona()
        End If

    End Sub
    Private Sub DCStato_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DCStato.KeyUp
        ' Key code 46 is Delete: it clears the country filter and redraws the grid.
        If e.KeyCode = 46 Then
            C_Stato = 0
            DCStato.Text = ""
            Ridimensiona()
        End If
    End Sub
    Private Sub DcSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcSede.SelectionChangeCommitted
        If DcSede.SelectedValue Is Nothing Then
        Else
            C_Sede1 = DcSede.SelectedValue
            DcSede.Text = DcSede.GetItemText(DcSede.SelectedItem)

            Ridimensiona()
        End If
    End Sub
    Private Sub DcSede_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DcSede.KeyUp
        ' Delete clears the home-site filter in the same way.
        If e.KeyCode = 46 Then
            C_Sede1 = 0
            DcSede.Text = ""
            Ridimensiona()
        End If
    End Sub
    ''' <summary>
    ''' Validates and inserts one ContattiSedi link. On a missing site or contact it sets the shared
    ''' Errore flag so callers skip Azzera. An existing identical link is not inserted twice; the
    ''' form is only cleared and refreshed.
    ''' </summary>
    Private Sub Salvataggio()
        'Controlla Correttezza
        If IsNt(C_Sede) = True Then
            MsgBox(S_SelBranch)
            Errore = True
            GoTo 1
        End If
        If IsNt(C_Contatto) = True Then
            MsgBox(S_SelName)
            Errore = True
            GoTo 1
        End If
        sql = " select * from contattisedi"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " idsede = " & C_Sede
        sql = sql & vbCrLf & " and"
        sql = sql & vbCrLf & " idContatto =" & C_Contatto
        ' The recordset is opened keyset with pessimistic locking because the same cursor is
        ' reused for AddNew when the lookup finds no row.
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If Not rrcd0.EOF Then
            rrcd0.Close()
            Azzera()
            Ridimensiona()
            GoTo 1
        End If

        'Inserisce Controllo
        rrcd0.AddNew()
        rrcd0.Fields("idsede").Value = C_Sede
        rrcd0.Fields("idContatto").Value = C_Contatto
        rrcd0.Update()
        rrcd0.Close()

        'pulisce
        C_Contatto = 0
        C_Autonumber = 0
        DataCombo1.Text = ""
        DataCombo2.Text = ""
        Ridimensiona()
1:
    End Sub
    Private Sub Check10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        Ridimensiona()

    End Sub
    Private Sub Check11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Ridimensiona()
    End Sub
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

        'Cancella record
        If AB_Cancella = False Then
            MsgBox(S_NonAutorizzato())
            GoTo 1
        End If
        If IsNt(C_Autonumber) = True Then GoTo 1
        If MsgBox(S_SicuroCancella, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = vbYes Then
            EseguiSqlComm("delete from Contattisedi where idautonumber = " & C_Autonumber)
        End If
        ' The reset and refresh run even if the user answers No.
        C_Contatto = 0
        C_Autonumber = 0
        Ridimensiona()
        ' Errors are ignored from here on, so an out-of-range PosStrart1 leaves the grid as it is.
        On Error Resume Next
        DataGrid2.FirstDisplayedScrollingRowIndex = PosStrart1
        DataGrid2.Rows(DataGrid2.FirstDisplayedScrollingRowIndex).Selected = False
        DataGrid2.Rows(PosStrart1).Selected = True
1:
    End Sub
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        'Salvataggio

        Errore = False
        Salvataggio()
        If Errore = False Then
            Azzera()
        End If
        Ridimensiona()
    End Sub
    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        ' Resets every filter and the pending assignment. Azzera then redraws the grid, and focus
        ' returns to the country filter.
        C_Stato = 0
        C_Sede = 0
        C_Sede1 = 0
        C_Contatto = 0
        DCStato.Text = ""
        DcSede.Text = ""
        Azzera()
        DCStato.Focus()
    End Sub
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click

        'Uscita Form

        'Cancella Errori
        EseguiSqlComm("Delete  from ElencoSediDipendenze where Città is null")

        Me.Close()

    End Sub
    Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted


        If DataCombo2.SelectedValue Is Nothing Then Exit Sub
        ' The keyboard path is site first: picking a site moves focus to the contact combo.
        C_Sede = DataCombo2.SelectedValue
        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)

        On Error Resume Next

        DataCombo1.Focus()
    End Sub
    Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress

        ' Enter (13) or Tab (9) moves on to the contact combo only once a site has been chosen.
        If Asc(eventArgs.KeyChar) = 13 Or Asc(eventArgs.KeyChar) = 9 Then
            If IsNt(C_Sede) = True Then
                Exit Sub
            End If
            On Error Resume Next

            DataCombo1.Focus()
        End If

    End Sub

    Private Sub DataCombo1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress

        ' Enter or Tab in the contact combo saves at once, skipping the save button.
        If Asc(eventArgs.KeyChar) = 13 Or Asc(eventArgs.KeyChar) = 9 Then
            If IsNt(C_Contatto) = True Then
                Exit Sub
            End If

            Errore = False
            Salvataggio()
            If Errore = False Then
                Azzera()
            End If
        End If

    End Sub
    Private Sub DataCombo1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo1.SelectionChangeCommitted


        If DataCombo1.SelectedValue Is Nothing Then Exit Sub
        ' Storing the contact and focusing Command2 readies the save; the grid is not refreshed
        ' here.
        C_Contatto = DataCombo1.SelectedValue
        DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)

        Command2.Focus()
    End Sub

    ''' <summary>
    ''' Clears the pending contact and selected link, then redraws the grid, which now runs without
    ''' the contact filter.
    ''' </summary>
    Private Sub Azzera()
        C_Autonumber = 0
        C_Contatto = 0
        DataCombo1.Text = ""
        DataCombo2.Text = ""
        Ridimensiona()

    End Sub
    ''' <summary>
    ''' Loads the current grid row into the C_ fields by column name, so it relies on the aliases
    ''' used in Ridimensiona's query.
    ''' </summary>
    Private Sub Visualizza()
        If IsNt(DataGrid2.Rows.Count) = True Then Exit Sub
        With DataGrid2.Rows(DataGrid2.CurrentRow.Index())

            On Error Resume Next
            ' It is reset first because a contact without a link has a null IdAutonumber. That
            ' conversion fails under Resume Next and leaves 0, so Command1 has nothing to delete.
            C_Autonumber = 0
            C_Autonumber = .Cells.Item("IdAutonumber").Value
            C_Sede = .Cells.Item("idsede").Value
            C_Contatto = .Cells.Item("idContatto").Value
            If IsNt(.Cells.Item("Sede").Value) = False Then DataCombo2.Text = .Cells.Item("Sede").Value
            If IsNt(.Cells.Item("NomeSocietà").Value) = False Then DataCombo1.Text = .Cells.Item("NomeSocietà").Value
        End With

    End Sub


    Private Sub DataGrid2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid2.DoubleClick

        Visualizza()

        Exit Sub

    End Sub
    Private Sub DataGrid2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid2.KeyUp

        On Error Resume Next
        If DataGrid2 Is Nothing Then Exit Sub
        ' F12 (123) sets every row back to 19 pixels high. F10 (121) passes the row's contact id
        ' in Id_Fornitore, opens the anagrafica form and hides this one.
        If eventArgs.KeyCode = 123 Then
            DataGrid2.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid2.Rows
                r.Height = 19
            Next
        ElseIf eventArgs.KeyCode = 121 Then
            Id_Fornitore = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("IdContatto").Value
            TreatForms.LoadForm("anagrafica", True)

            Me.Hide()
        End If


    End Sub

    Private Sub TraduciFormElenco_DipendenzeContatti()
        On Error Resume Next


        '*********************
        ' by Select Case       *
        '*********************

        Select Case Id_LinguaClient
            Case "EN"

                Label1.Text = "Deb/Creditor"
                Label12.Text = "Assign A"
                Label21.Text = "Management of local office contacts"
                Label3.Text = "Filter by Branch"
                Label6.Text = "Country - Filter"
                Label7.Text = "F10 to amend data"
                Exit Sub
            Case "ES"

                Label1.Text = "Deu/Acreedore"
                Label12.Text = "Asignar A"
                Label21.Text = "Gestión de contactos de oficinas locales."
                Label3.Text = "Filtrar por Rama"
                Label6.Text = "Pays - Filtro"
                Label7.Text = "F10 para corregir datos personales"
                Exit Sub
            Case "PO"

                Label1.Text = "Cre/Devedores"
                Label12.Text = "Atribuir A"
                Label21.Text = "Gestão de contatos do Filial local"
                Label3.Text = "Filtrar por Filial"
                Label6.Text = "País - Filtro"
                Label7.Text = "F10 para corrigir dados "
                Exit Sub
            Case "FR"

                Label1.Text = "Déb/Créancier"
                Label12.Text = "Attribuer un"
                Label21.Text = "Gestion des contacts locaux"
                Label3.Text = "Filtrer par succursale"
                Label6.Text = "Pays- Filtre"
                Label7.Text = "F10 pour corriger"
                Exit Sub
            Case Else

                Label1.Text = "Contatto"
                Label12.Text = "Assegna A"
                Label21.Text = "Gestione Contatti sede locale"
                Label3.Text = "Sede - Filtra"
                Label6.Text = "Stato - Filtra"
                Label7.Text = "F10 per correggere anagrafica"
                Exit Sub
        End Select



    End Sub
End Class
