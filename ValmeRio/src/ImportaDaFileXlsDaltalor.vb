' Imports expense rows from an Excel file into a per-workstation staging table
' (ContabilitaProgetto followed by NomePc), shows them in DataGrid2 and posts them as pairs of
' double-entry records in partitadoppia. On load the file is read, zero-expense rows are dropped,
' and the currency and cash-field lists are filled from what remains. The user then picks project,
' sites, currency, cash-field value and the cash, bank and contribution accounts, each choice
' moving focus to the next control, and choosing the project or an account reruns AggiornaValori
' to write account ids into the staging rows. Command2 checks the choices and calls Spese_new,
' which posts each eligible row and deletes it from staging, while Command4 exports what is left
' to Excel. Most state lives in form fields and in shared module variables such as sql, the rrcd
' recordsets and VariabiliComuni.C_SedeCompetenza.
Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop
Imports System.Data.SqlClient


''' <summary>
''' The form's fields carry the user's choices from one event to the next; Command2_Click and
''' Spese_new read them all at posting time.
''' </summary>
Friend Class ImportaDaFileXlsDaltalor
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Site id read from the chosen project's row in progetti during Command2_Click.
    ''' </summary>
    Private C_Sede As Double
    ''' <summary>
    ''' Account id found by F_IdcontoBusteLoco for the budget item being processed in
    ''' AggiornaValori; 0 when nothing matches.
    ''' </summary>
    Private C_Conto As Double
    ''' <summary>
    ''' SqlClient command reused by Ridimensiona to read the staging rows into Campi_xls; replaced
    ''' by cs.CreateCommand on each call.
    ''' </summary>
    Private Command02 As New SqlCommand
    ''' <summary>
    ''' Index of the grid row that was current before a reload; Ridimensiona selects it again after
    ''' rebinding.
    ''' </summary>
    Dim PosDgv2 As Integer
    ''' <summary>
    ''' First displayed row before a reload, restored by Ridimensiona so the view does not jump back
    ''' to the top.
    ''' </summary>
    Dim PosStart2 As Integer
    ''' <summary>
    ''' Text of the last query Ridimensiona ran against the staging table.
    ''' </summary>
    Dim StringaExportDataGrid2 As String
    ''' <summary>
    ''' Progress-bar step, set in AggiornaValori as Maximum divided by the number of distinct budget
    ''' items and reused by Spese_new for each grid row.
    ''' </summary>
    Dim Passi As Double
    ''' <summary>
    ''' Running progress value, kept at or below ProgressBar1.Maximum.
    ''' </summary>
    Dim PP As Double
    ''' <summary>
    ''' Chosen project id; 0 means none. The value 10000001 is handled apart from larger ids in the
    ''' site and account logic.
    ''' </summary>
    Dim C_Progetto As Double
    ''' <summary>
    ''' Debit account for the row being handled: in Spese_new the grid's idconto, in AggiornaValori
    ''' the account picked from the budget item's text.
    ''' </summary>
    Dim C_spese As Double
    ''' <summary>
    ''' Group returned by Conto_Collegato for the contribution account, passed with it to
    ''' IdContoLeggi to decide whether a contact is needed.
    ''' </summary>
    Dim C_IdGruppo As Double
    Dim iii As Double
    ''' <summary>
    ''' Account chosen in DcBItem3, used as counterpart when a row's Cash text starts with neither
    ''' 'c' nor 'b'.
    ''' </summary>
    Dim C_pcontribution As Double
    ''' <summary>
    ''' Contact chosen in DataCombo2; forced to 0 when IdContoLeggi reports that the contribution
    ''' account needs none.
    ''' </summary>
    Dim C_Contatto As Double
    Dim comodoConto As Integer
    ''' <summary>
    ''' ADODB recordset used during Load to read the distinct currency and cash values from the
    ''' staging table.
    ''' </summary>
    Dim Connessione As New ADODB.Recordset
    ''' <summary>
    ''' Trimmed currency text chosen in Valuta. It filters the grid by the staging Currency column
    ''' and is looked up by description in valute, so it must match both; 'euro' in any letter case
    ''' maps to id 1001.
    ''' </summary>
    Dim ValutaCaricata As String
    ''' <summary>
    ''' Earliest and latest Date in the staging table, read during Load.
    ''' </summary>
    Dim MinDate As Date
    Dim MaxDate As Date
    ''' <summary>
    ''' Administrative site written to idsedeamm on both posted records; when still empty it is
    ''' filled from VariabiliComuni.C_SedeCompetenza.
    ''' </summary>
    Private C_SedeAmm As Double
    ''' <summary>
    ''' Cash account chosen in DCBItem1; the default counterpart account in Spese_new.
    ''' </summary>
    Dim C_cash As Integer
    ''' <summary>
    ''' Bank account chosen in DcBitem2; counterpart when a row's Cash text starts with 'b'.
    ''' </summary>
    Dim C_bank As Integer
    ''' <summary>
    ''' Row cursor shared by the loops in Spese_new and AggiornaValori; each loop resets it to 0 and
    ''' stops when it equals DataGrid2.Rows.Count.
    ''' </summary>
    Dim C_rig As Integer
    ''' <summary>
    ''' Currency id resolved in Command2_Click and written as IdValuta on both posted records; 1001
    ''' selects the euro branches in Spese_new.
    ''' </summary>
    Dim C_Valuta As Double
    ''' <summary>
    ''' First and last transaction numbers issued by Spese_new, shown in its closing message;
    ''' NrInizio is reset to 0 before posting so the first issued number is the one kept.
    ''' </summary>
    Dim NrInizio As Integer
    Dim NrFine As Integer
    Private WithEvents ShowAllLabel As New System.Windows.Forms.ToolStripStatusLabel("Show &All")

    ''' <summary>
    ''' Opens the workbook named in txtFileZippato, adds a sheet, renames Foglio1 to
    ''' ErroriImportazione and sets the font of every cell. Nothing happens when the name is empty;
    ''' an error after GetExcel jumps to the end and leaves the workbook as far as it got. The
    ''' second With block repeats the first and also sets the size to 8.
    ''' </summary>
    Public Sub Apri_Excel()
        If IsNt(Me.txtFileZippato.Text) = True Then Exit Sub
        Call GetExcel(txtFileZippato.Text)
        On Error GoTo errl
        Call AddWorksheet()
        Call FocusSheet("Foglio1")
        Call ChangeName("ErroriImportazione")
        ' All cells are selected so the font settings below, which act on the selection, cover the
        ' whole sheet.
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate() 'cella in alto a sx
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With

        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With

errl:

    End Sub


    ''' <summary>
    ''' Combo2 holds the distinct Cash values found in the staging file; Spese_new posts only rows
    ''' whose Cash matches this text. Picking one moves on to the cash account.
    ''' </summary>
    Private Sub Combo2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo2.SelectedIndexChanged
        If IsNt(Combo2.Text) = False Then
            DCBItem1.Focus()
        End If
    End Sub
    Private Sub Combo2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Combo2.KeyPress
        ' Enter (13) and Tab (9) move focus on; the key is written back unchanged, and a KeyAscii
        ' of 0 marks the key as handled so it does not reach the combo.
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            DCBItem1.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Stores the chosen administrative site and shows its display text before moving on to the
    ''' currency.
    ''' </summary>
    Private Sub ComboSedeAmm_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted
        If ComboSedeAmm.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_SedeAmm = CDbl(ComboSedeAmm.SelectedValue)
        ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)
        Valuta.Focus()
    End Sub
    ''' <summary>
    ''' On entry an empty administrative site defaults to the shared competence site, and both site
    ''' combos show the city looked up in elencosedi by idsede; the text is then selected so typing
    ''' replaces it.
    ''' </summary>
    Private Sub ComboSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm.Enter
        If IsNt(C_SedeAmm) = True Then
            C_SedeAmm = VariabiliComuni.C_SedeCompetenza
        End If
        ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
        If IsNt(C_SedeAmm) = False Then
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        End If
        ComboSedeAmm.Select(0, Len(ComboSedeAmm.Text))
    End Sub
    ''' <summary>
    ''' Enter or Tab moves to the currency only once a site has been stored, so an empty site keeps
    ''' focus here.
    ''' </summary>
    Private Sub ComboSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If IsNt(C_SedeAmm) = False Then
                Valuta.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores the cash account. When a project is already chosen AggiornaValori runs again, so
    ''' staging rows whose budget item starts with 'c' pick up this account.
    ''' </summary>
    Private Sub DCBItem1_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCBItem1.SelectionChangeCommitted
        If DCBItem1.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_cash = CInt(DCBItem1.SelectedValue)
        DCBItem1.Text = DCBItem1.GetItemText(DCBItem1.SelectedItem)
        If IsNt(C_Progetto) = False Then
            Call AggiornaValori()
        End If
        DcBitem2.Focus()
    End Sub
    ''' <summary>
    ''' Same as the cash handler, for the bank account used by rows whose budget item starts with
    ''' 'b'.
    ''' </summary>
    Private Sub DCBItem2_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DcBitem2.SelectionChangeCommitted
        If DcBitem2.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_bank = CInt(DcBitem2.SelectedValue)
        DcBitem2.Text = DcBitem2.GetItemText(DcBitem2.SelectedItem)
        If IsNt(C_Progetto) = False Then
            Call AggiornaValori()
        End If
        DcBItem3.Focus()
    End Sub
    ''' <summary>
    ''' Stores the contribution account, reruns AggiornaValori when a project is set, and picks the
    ''' next step: if IdContoLeggi returns False for the account and its group, no contact is
    ''' needed, C_Contatto is cleared and Import is enabled; otherwise the contact combo is enabled
    ''' and focused.
    ''' </summary>
    Private Sub DcBItem3_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DcBItem3.SelectionChangeCommitted
        If DcBItem3.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_pcontribution = CDbl(DcBItem3.SelectedValue)
        DcBItem3.Text = DcBItem3.GetItemText(DcBItem3.SelectedItem)
        If IsNt(C_Progetto) = False Then
            Call AggiornaValori()
        End If
        If IsNt(C_pcontribution) = False Then
            ' IdContoLeggi receives its arguments through the shared Variabile_passaggio fields,
            ' so both are set just before the call.
            Variabile_passaggio = C_pcontribution
            C_IdGruppo = Conto_Collegato(C_pcontribution)
            Variabile_passaggio1 = C_IdGruppo
            If IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) = False Then
                C_Contatto = 0
                Command2.Enabled = True
                Command2.Visible = True
                Command2.TabStop = True
                Command2.Focus()
            Else
                DataCombo2.Enabled = True
                DataCombo2.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Stores the project and remaps the staging rows to its accounts. Projects above 10000001 go
    ''' on to the administrative site; 10000001 and lower go straight to the cash-field combo.
    ''' </summary>
    Private Sub DcProgetto_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DcProgetto.SelectionChangeCommitted
        If DcProgetto.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_Progetto = CDbl(DcProgetto.SelectedValue)
        DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)
        If IsNt(C_Progetto) = False Then
            Call AggiornaValori()
        End If

        If Me.C_Progetto > 10000001 Then
            ComboSedeAmm.Focus()
        Else
            Combo2.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Keyboard path matching the selection handler; it does nothing until a project is stored.
    ''' </summary>
    Private Sub DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If IsNt(C_Progetto) = False Then
                If Me.C_Progetto > 10000001 Then
                    ComboSedeAmm.Focus()
                Else
                    Combo2.Focus()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Delete clears the chosen project. F8 reloads the list with open projects whose short title
    ''' contains the typed text; F9 reloads every project, closed ones included. After either reload
    ''' the combo shows the stored project's title again.
    ''' </summary>
    Private Sub DcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
            C_Progetto = 0
        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve from progetti"
            ' The base query has no where clause, so this test is always false and the jump adds '
            ' where ' before the title filter.
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo ANCORA
            End If
            sql = sql & vbCrLf & " and "
ANCORA:
            ' Controlla_Likestringa prepares the typed text for the LIKE pattern before it is
            ' wrapped in % on both sides.
            sql = sql & vbCrLf & " titolobreve like '%" _
                    & Controlla_Likestringa(DcProgetto.Text) & "%' "
            sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"

            CaricaCB(DcProgetto, sql, "TitoloBreve", "id")

            ' Errors from the lookup are ignored, so a missing project leaves the text as typed.
            On Error Resume Next
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
            With DcProgetto
                .Select(0, Len(.Text))
            End With
        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve from progetti"
            sql = sql & vbCrLf & "    order by titolobreve"

            CaricaCB(DcProgetto, sql, "TitoloBreve", "id")

            On Error Resume Next
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
            With DcProgetto
                .Select(0, Len(.Text))
            End With
        End If
    End Sub
    ''' <summary>
    ''' On leaving the project combo, a project above 10000001 supplies its competence site through
    ''' Sede_progetto, which also fills an empty administrative site; when the project has no site
    ''' ComboSede is enabled for a manual choice. With any project stored, the contribution account
    ''' text is then cleared while the form is disabled.
    ''' </summary>
    Private Sub DcProgetto_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Leave
        If IsNt(C_Progetto) = True Then Exit Sub
        If Me.C_Progetto > 10000001 Then
            VariabiliComuni.C_SedeCompetenza = Sede_progetto(C_Progetto)
            If IsNt(C_SedeAmm) = True And IsNt(VariabiliComuni.C_SedeCompetenza) = False Then
                C_SedeAmm = VariabiliComuni.C_SedeCompetenza
            End If
            If IsNt(VariabiliComuni.C_SedeCompetenza) = False Then
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
            Else
                ComboSede.Enabled = True
                ComboSede.Focus()
            End If
        End If
        Me.Enabled = False
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        ' Only the displayed text is cleared; C_pcontribution keeps its value.
        DcBItem3.Text = ""
        Me.Enabled = True
        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Selects the whole text on entry so typing replaces it; the other combos follow the same
    ''' pattern.
    ''' </summary>
    Private Sub DcBitem3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcBItem3.Enter
        With DcBItem3
            DcBItem3.Select(0, Len(DcBItem3.Text))
        End With
    End Sub
    ''' <summary>
    ''' Enter or Tab repeats the contact decision of DcBItem3_SelectionChangeCommitted for a
    ''' contribution account already stored.
    ''' </summary>
    Private Sub DcBitem3_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcBItem3.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If IsNt(C_pcontribution) = False Then
                Variabile_passaggio = C_pcontribution
                C_IdGruppo = Conto_Collegato(C_pcontribution)
                Variabile_passaggio1 = C_IdGruppo
                If IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) = False Then
                    C_Contatto = 0
                    Command2.Enabled = True
                    Command2.Visible = True
                    Command2.TabStop = True
                    Command2.Focus()
                Else
                    DataCombo2.Enabled = True
                    DataCombo2.Focus()
                End If
            End If
        End If
    End Sub
    Private Sub DCBItem1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem1.Enter
        With DCBItem1
            DCBItem1.Select(0, Len(DCBItem1.Text))
        End With
    End Sub
    ''' <summary>
    ''' Enter or Tab moves on only after a cash account is stored.
    ''' </summary>
    Private Sub DCBItem1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem1.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If IsNt(C_cash) = True Then Exit Sub
            DcBitem2.Focus()
        End If
    End Sub
    Private Sub DCBItem2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcBitem2.Enter
        With DcBitem2
            DcBitem2.Select(0, Len(DcBitem2.Text))
        End With
    End Sub
    ''' <summary>
    ''' Enter or Tab moves on only after a bank account is stored.
    ''' </summary>
    Private Sub DCBItem2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcBitem2.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If IsNt(C_bank) = True Then Exit Sub
            DcBItem3.Focus()
        End If
    End Sub

    Private Sub ComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Enter
        ComboSede.Select(0, Len(ComboSede.Text))
    End Sub
    ''' <summary>
    ''' Enter or Tab, once a competence site exists, fills an empty administrative site with it,
    ''' refreshes both city names and moves to the administrative site.
    ''' </summary>
    Private Sub ComboSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If IsNt(VariabiliComuni.C_SedeCompetenza) = False Then
                If IsNt(C_SedeAmm) = True And IsNt(VariabiliComuni.C_SedeCompetenza) = False Then
                    C_SedeAmm = VariabiliComuni.C_SedeCompetenza
                End If
                ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                ComboSedeAmm.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' For project 10000001 the chosen site becomes the competence site and, if none is set, the
    ''' administrative site. For other projects the selection is overridden by the site
    ''' Sede_progetto returns for the project, and the combo shows that site again.
    ''' </summary>
    Private Sub ComboSede_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboSede.SelectionChangeCommitted
        If ComboSede.SelectedValue Is Nothing Then
            Exit Sub
        End If
        If Me.C_Progetto = 10000001 Then
            VariabiliComuni.C_SedeCompetenza = CDbl(ComboSede.SelectedValue)
            ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)
            ' The item text is replaced at once by the city looked up for the stored id.
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
            If IsNt(C_SedeAmm) = True And IsNt(VariabiliComuni.C_SedeCompetenza) = False Then
                C_SedeAmm = VariabiliComuni.C_SedeCompetenza
            End If
            If IsNt(C_SedeAmm) = False Then
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            End If
            ComboSedeAmm.Focus()
        Else
            If IsNt(C_Progetto) = False Then
                VariabiliComuni.C_SedeCompetenza = Sede_progetto(C_Progetto)

                If IsNt(VariabiliComuni.C_SedeCompetenza) = False Then
                    If IsNt(C_SedeAmm) = True Then
                        C_SedeAmm = VariabiliComuni.C_SedeCompetenza
                    End If
                    ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
                    ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Import button. Checks, in order, project, currency, contribution account and contact, cash
    ''' and bank accounts and sites, sending focus to the first one missing. It then checks that the
    ''' project owns accounts, that the currency exists in valute and that each staging date is
    ''' valid for the project, before handing over to Spese_new and reloading the grid.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        If IsNt(Me.C_Progetto) = True Then
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If
        If IsNt(ValutaCaricata) = True Then
            Valuta.Focus()
            Exit Sub
        End If
        C_Valuta = 0
        ' Any currency other than 'euro' is resolved by description in valute, while euro gets id
        ' 1001; C_Valuta is reset to 0 first so the check below stops the import when no id was
        ' set.
        If LCase(Me.ValutaCaricata) <> "euro" Then
            TblInput = "select "
            TblInput = TblInput & " * "
            TblInput = TblInput & " from "
            TblInput = TblInput & " valute "
            TblInput = TblInput & " where "
            TblInput = TblInput & " ("
            TblInput = TblInput & " descrizione like  '" & Replace(ValutaCaricata, "'", "''") & "')"
            rrcd3.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            C_Valuta = rrcd3.Fields("id").Value
            rrcd3.Close()
        Else
            C_Valuta = 1001
        End If

        If IsNt(C_Valuta) = True Then
            MsgBox(S_MancaValuta)
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If

        If IsNt(C_pcontribution) = True Then
            Me.Cursor = System.Windows.Forms.Cursors.Default
            DcBItem3.Focus()
            Exit Sub
        Else

            Variabile_passaggio = C_pcontribution
            C_IdGruppo = Conto_Collegato(C_pcontribution)
            Variabile_passaggio1 = C_IdGruppo
            ' A contribution account that needs no contact clears C_Contatto; one that needs a
            ' contact stops here until DataCombo2 supplies it.
            If IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) = False Then
                C_Contatto = 0
            ElseIf IsNt(C_Contatto) = True Then
                DataCombo2.Enabled = True
                DataCombo2.Enabled = True
                DataCombo2.Focus()
                Exit Sub
            End If
        End If
        If IsNt(C_cash) = True Then
            Me.Cursor = System.Windows.Forms.Cursors.Default
            DCBItem1.Focus()
            Exit Sub
        End If
        If IsNt(C_bank) = True Then
            Me.Cursor = System.Windows.Forms.Cursors.Default
            DcBitem2.Focus()
            Exit Sub
        End If

        ' The administrative site is checked before the competence site; a missing competence site
        ' sends the user back to the project, whose Leave handler fills it.
        If IsNt(C_SedeAmm) = True Then
            ComboSedeAmm.Focus()
            Exit Sub
        ElseIf IsNt(C_SedeCompetenza) = True Then
            DcProgetto.Focus()
            Exit Sub
        End If
        ' The competence site is refreshed from the project just before posting, so a site chosen
        ' by hand is replaced by whatever Sede_progetto returns.
        VariabiliComuni.C_SedeCompetenza = Sede_progetto(C_Progetto)


        ' A missing cash-field value only shows a message and moves focus; execution continues.
        If IsNt(Combo2.Text) = True Or Combo2.Text = "Seleziona" Then
            MsgBox(ModuleTraduzioni.S_MancaConto)
            Valuta.Focus()

        End If
        If IsNt(C_Progetto) = False And Me.C_Progetto > 10000001 Then
            VariabiliComuni.C_SedeCompetenza = Sede_progetto(C_Progetto)
        End If
        If IsNt(DataGrid2.Rows.Count) = True Then Exit Sub
        ' From here errors are ignored; the current row and scroll position are saved so
        ' Ridimensiona can restore them after posting.
        On Error Resume Next
        PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv2 = 0
        ' With no current row this read fails under Resume Next and PosDgv2 stays 0.
        PosDgv2 = DataGrid2.CurrentRow.Index
        DataGrid2.Rows(0).Selected = True

        ' The project's site goes into C_Sede; the project must then own at least one account in
        ' Conti, otherwise the import ends with a message.
        TblInput = "select * from progetti where Id =" & C_Progetto
        rrcd13.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rrcd13.MoveFirst()
        C_Sede = rrcd13.Fields("idsede").Value
        rrcd13.Close()
        TblInput = "select * from Conti where IdProgetto =" & C_Progetto
        rrcd13.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd13.EOF = True Then
            MsgBox(ModuleTraduzioni.S_MancaProgetto, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)

            GoTo ENDSPESE
        End If
        rrcd13.Close()
        DataGrid2.Rows(0).Selected = True

        ' The currency is checked again against valute; for euro no lookup is made.
        If LCase(Me.ValutaCaricata) <> "euro" Then
            TblInput = "select * from Valute where descrizione like  '" & Replace(ValutaCaricata, "'", "''") & "'"
            rrcd2.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd2.EOF = True Then GoTo VALUTAFALSA
            GoTo VALUTAVERA
        Else
            GoTo VALUTAVERA
        End If
        GoTo VALUTAVERA
VALUTAFALSA:
        MsgBox(ModuleTraduzioni.S_WarnMissCurrFromXls & ValutaCaricata, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
        rrcd2.Close()
        GoTo ENDSPESE
VALUTAVERA:
        On Error Resume Next
        rrcd2.Close()

        DataGrid2.Rows(0).Selected = True
        ' Each distinct date in the staging table is checked against the project's validity
        ' period; a date outside it only raises a message and does not stop the import.
        TblOutput = "select "
        TblOutput = TblOutput & " date  "
        TblOutput = TblOutput & " from "
        TblOutput = TblOutput & " ContabilitaProgetto" & NomePc & " "
        TblOutput = TblOutput & " group by date order by date"
        rrcd10.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' An empty staging table also jumps here, so it ends with the missing-currency warning.
        If rrcd10.EOF = True Then GoTo VALUTAFALSA
        Do While rrcd10.EOF = False
            ' DataValiditaProgetto is given the shared Id_Progetto, which Spese_new sets to the
            ' chosen project for each posted row.
            If DataValiditaProgetto(rrcd10.Fields("Date").Value, Id_Progetto) = False Then
                MsgBox(rrcd10.Fields("Date").Value & " " & ModuleTraduzioni.S_NonElDate, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            End If
            rrcd10.MoveNext()
        Loop
        rrcd10.Close()
        If IsNt(C_Valuta) = True Then
            MsgBox(ModuleTraduzioni.S_MancaValuta)
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If
        ' Spese_new asks for confirmation and may still post nothing.
        Call Spese_new()
        Call Close_rrcd()
        On Error Resume Next
        Call Ridimensiona()
        Me.Cursor = System.Windows.Forms.Cursors.Default
' Common exit: restores the cursor and closes the shared recordsets whether or not posting ran.
ENDSPESE:
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Call Close_rrcd()

    End Sub
    ''' <summary>
    ''' Exports the grid to Excel, then closes the form. Because Spese_new deletes each posted row
    ''' and reloads the grid, after an import the export holds only rows that were not posted.
    ''' </summary>
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Call EsportaInExcel()
        Me.Close()

    End Sub

    ''' <summary>
    ''' Fills the three account combos: DcBItem3 with accounts of project 10000001 whose IdMastro is
    ''' not above 3, DCBItem1 with mastro 3 accounts in groups C.IV.2 and C.IV.3, DcBitem2 with
    ''' mastro 3 accounts in group C.IV.1. Each list leaves out report codes ending in '.0' and
    ''' shows the name followed by the report code. Errors after the first list show a message and
    ''' carry on.
    ''' </summary>
    Private Sub Carica_Conti()
        Call Close_rrcd()

        sql = "SELECT "
        sql = sql & vbCrLf & " IdConto,"
        sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as nomeconto,"
        sql = sql & vbCrLf & " IdChiave"
        sql = sql & vbCrLf & " From conti"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " idprogetto = 10000001 "
        sql = sql & vbCrLf & " and not IdMastro> 3 "
        sql = sql & vbCrLf & " and not ContoReport  like '%.0' "
        sql = sql & vbCrLf & " order by "
        sql = sql & vbCrLf & " nomeconto"
        Call CaricaCB(DcBItem3, sql, "NomeConto", "idconto")

        On Error Resume Next
        On Error GoTo ERR

        sql = "SELECT "
        sql = sql & vbCrLf & " IdConto,"
        sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as nomeconto,"
        sql = sql & vbCrLf & " IdChiave"
        sql = sql & vbCrLf & " From conti"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " idmastro = 3"
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " (idgruppi like 'C.IV.2%' "
        sql = sql & vbCrLf & " or idgruppi like 'C.IV.3%') "
        sql = sql & vbCrLf & " and not ContoReport  like '%.0' "
        sql = sql & vbCrLf & " order by "
        sql = sql & vbCrLf & " nomeconto"
        Call CaricaCB(DCBItem1, sql, "NomeConto", "idconto")

        On Error Resume Next


        sql = "SELECT "
        sql = sql & vbCrLf & " IdConto,"
        sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as nomeconto,"
        sql = sql & vbCrLf & " IdChiave"
        sql = sql & vbCrLf & " From conti"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " idmastro = 3"
        sql = sql & vbCrLf & " and idgruppi like 'C.IV.1%' "
        sql = sql & vbCrLf & " and not ContoReport  like '%.0' "
        sql = sql & vbCrLf & " order by "
        sql = sql & vbCrLf & " nomeconto"
        Call CaricaCB(DcBitem2, sql, "NomeConto", "idconto")

        On Error Resume Next
        Exit Sub
ERR:

        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Stores the contact for the contribution account and enables Import, the last step before
    ''' posting.
    ''' </summary>
    Private Sub DataCombo2_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo2.SelectionChangeCommitted
        If DataCombo2.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_Contatto = CDbl(DataCombo2.SelectedValue)
        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)

        Command2.Enabled = True
        Command2.Visible = True
        Command2.TabStop = True
        Command2.Focus()
    End Sub

    ''' <summary>
    ''' Keeps the grid 29 pixels narrower than the form and the title label as wide as the form;
    ''' layout errors are ignored.
    ''' </summary>
    Private Sub ImportaDaFileXlsDaltalor_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        On Error Resume Next
        DataGrid2.Width = Me.Width - 29
        Label21.Width = Me.Width
        Label21.SetBounds(0, 0, Me.Width, 0, System.Windows.Forms.BoundsSpecified.X Or System.Windows.Forms.BoundsSpecified.Y Or System.Windows.Forms.BoundsSpecified.Width)

    End Sub
    ''' <summary>
    ''' Start-up: translate captions, reset the sites, load account, contact and project lists, ask
    ''' for the Excel file and import it into the staging table. The form closes if no file is
    ''' chosen or the import reports failure. The currency and cash-field lists are then filled from
    ''' the staged rows, and Import stays disabled until the choices are made.
    ''' </summary>
    Private Sub ImportaDaFileXlsDaltalor_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Call TraduciFormImportaDaFileXlsDaltalor()
        C_SedeCompetenza = 0
        C_SedeAmm = 0
        On Error Resume Next
        Call Funzioni_datadefinitiva.DataInizioElaborazione()
        Call Carica_Conti()
        Dim NomeCampo As String = ""
        sql = "SELECT  IdContatto, NomeSocietà From contatti"
        sql = sql & vbCrLf & " ORDER BY NomeSocietà"

        Call CaricaCB(Me.DataCombo2, sql, "nomesocietà", "idcontatto")
        ComboSede.Text = ""
        ComboSedeAmm.Text = ""

        txtFileOrigine.Text = "Excel"

        Dim risultato As Boolean

        If ApriFileExcel(OpenFileDialog1, NomeCampo) = True Then
            ' The chosen path goes into both text boxes; Importa_Excel and Apri_Excel read it from
            ' txtFileZippato.
            txtFileOrigine.Text = NomeCampo
            txtFileZippato.Text = NomeCampo
        Else

            Me.Close()
            Exit Sub
        End If

        If IsNt(NomeCampo) = True Then
            Me.Close()
            Exit Sub
        End If
        ' Importa_Excel fills the staging table and reports through risultato; False closes the
        ' form.
        Call Importa_Excel(txtFileZippato.Text, 1, risultato)
        If risultato = False Then
            Me.Close()
            Exit Sub
        End If
        On Error Resume Next
        ' Zero-expense rows are removed before the lists and grid are built, so they are never
        ' shown or posted.
        Call EseguiSqlComm("delete  from ContabilitaProgetto" & NomePc _
                    & " where expenses = 0")

        sql = "SELECT  min(ContabilitaProgetto" & NomePc & ".Date) as minDate,max(ContabilitaProgetto" & NomePc & ".Date) as MaxDate  From ContabilitaProgetto" & NomePc
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If IsNt(rrcd0.Fields("MinDate").Value) = False And IsNt(rrcd0.Fields("MinDate").Value("MaxDate").Value) = False Then
            MinDate = rrcd0.Fields("MinDate").Value("MinDate").Value
            MaxDate = rrcd0.Fields("MinDate").Value("MaxDate").Value
        End If
        rrcd0.Close()
        On Error Resume Next
        ' Only open projects, with chiuso 0 or null, are offered at start.
        Call CaricaCB(DcProgetto, "SELECT ID, TitoloBreve From progetti " _
         & " where chiuso=0 or chiuso is null " _
         & " ORDER BY TitoloBreve", "TitoloBreve", "id")
        On Error Resume Next
        ' Valuta and Combo2 receive the distinct non-null currencies and cash values found in the
        ' staged rows.
        Connessione.Open("select currency from ContabilitaProgetto" & NomePc & " where not currency is null group by currency", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        i = 0
        Do While Connessione.EOF = False
            With Valuta
                .Items.Add(Connessione.Fields(0).Value)
            End With
            Connessione.MoveNext()
        Loop
        Connessione.Close()
        Connessione.Open("select cash from ContabilitaProgetto" & NomePc & " where not cash is null group by cash", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Connessione.Open()
        i = 0
        Do While Connessione.EOF = False
            i = i + 1
            With Combo2
                .Items.Add(Connessione.Fields(0).Value)
            End With
            Connessione.MoveNext()
        Loop
        Connessione.Close()

        On Error Resume Next
        Call Ridimensiona()
        Command2.Enabled = False
    End Sub

    ''' <summary>
    ''' Reloads DataGrid2 from the staging table joined with conti for the report code, limited to
    ''' the chosen currency when one is set and ordered by ID. The column layout below relies on the
    ''' select order: 0 ID, 1 Date, 2 Description, 3 BudgetItem, 4 contoreport, 5 Expenses, 6 Cash,
    ''' 7 Currency, 8 euroexpenses, 9 IDconto, 10 idautonumber.
    ''' </summary>
    Private Sub Ridimensiona()
        sql = "SELECT "
        sql = sql & vbCrLf & " ContabilitaProgetto" & NomePc & ".ID, "
        sql = sql & vbCrLf & " ContabilitaProgetto" & NomePc & ".Date, "
        sql = sql & vbCrLf & " ContabilitaProgetto" & NomePc & ".Description, "
        sql = sql & vbCrLf & " ContabilitaProgetto" & NomePc & ".BudgetItem, "
        sql = sql & vbCrLf & " conti.contoreport, "
        sql = sql & vbCrLf & " ContabilitaProgetto" & NomePc & ".Expenses, "
        sql = sql & vbCrLf & " ContabilitaProgetto" & NomePc & ".Cash, "
        sql = sql & vbCrLf & " ContabilitaProgetto" & NomePc & ".Currency, "
        sql = sql & vbCrLf & " ContabilitaProgetto" & NomePc & ".euroexpenses, "
        sql = sql & vbCrLf & " conti.IDconto, "
        sql = sql & vbCrLf & " ContabilitaProgetto" & NomePc & ".idautonumber  "
        sql = sql & vbCrLf & " From ContabilitaProgetto" & NomePc
        ' The left join keeps staging rows with no account; their contoreport and IDconto come
        ' back empty.
        sql = sql & vbCrLf & " left join conti on conti.idconto =  ContabilitaProgetto" & NomePc & ".idconto"
        ' The currency is trimmed and its quotes doubled before it goes into the filter.
        If IsNt(Trim$(ValutaCaricata)) = False Then
            sql = sql & vbCrLf & " where Currency = '" & Replace(Trim$(ValutaCaricata), "'", "''") & "'"
        End If
        sql = sql & vbCrLf & " order by ContabilitaProgetto" & NomePc & ".ID "

        Call Apri_Cs()
        Campi_xls = New DataTable
        Command02 = cs.CreateCommand
        Command02.CommandText = sql
        StringaExportDataGrid2 = Command02.CommandText
        Campi_xls.Clear()
        ' Load copies every row into the DataTable, so the grid is a snapshot: changes made to the
        ' staging table afterwards show only after the next call.
        Campi_xls.Load(Command02.ExecuteReader)
        Command02.Dispose()

        DataGrid2.InitializeLifetimeService()
        Dim src As New BindingSource(Campi_xls, Nothing)
        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = src
        Dim enumerator As System.Collections.IEnumerator
        If Not DataGrid2.DataSource Is Nothing Then
            enumerator = DataGrid2.Columns.GetEnumerator
            While enumerator.MoveNext
                Dim column As DataGridViewColumn = DirectCast(enumerator.Current, DataGridViewColumn)
                ' Each header cell is wrapped in an auto-filter header so the user can filter by
                ' column.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.GraphicsUnit.Pixel)
            End While
            If TypeOf enumerator Is IDisposable Then
                TryCast(enumerator, IDisposable).Dispose()
            End If
        End If
        ' Row height 19 matches the F12 reset in DataGrid2_KeyUp.
        DataGrid2.RowTemplate.Height = 19
        Call Cs_close(cs, Command02)
        DataGrid2.ReadOnly = True
        On Error Resume Next
        DataGrid2.Columns(0).Visible = False
        DataGrid2.Columns(1).Width = 100 'Data
        DataGrid2.Columns(2).Width = 250 'Descrizione
        DataGrid2.Columns(3).Width = 150 'Budget Items
        DataGrid2.Columns(4).Width = 150 'Conto Report
        DataGrid2.Columns(5).Width = 100 'Expenses
        DataGrid2.Columns(6).Width = 250 'Cash
        DataGrid2.Columns(7).Width = 50 'currency
        DataGrid2.Columns(8).Width = 100 'euroExpenses
        ' With eleven columns these hide IDconto and idautonumber, which Spese_new and
        ' AggiornaValori still read by name.
        DataGrid2.Columns(DataGrid2.Columns.Count - 2).Visible = False
        DataGrid2.Columns(DataGrid2.Columns.Count - 1).Visible = False
        ' Expenses and euroexpenses show thousands separators and two decimals, e.g. 1234.5 as
        ' 1,234.50, with separators following the current culture.
        DataGrid2.Columns(5).DefaultCellStyle.Format = "#,##0.00"  'tot Expenses
        DataGrid2.Columns(8).DefaultCellStyle.Format = "#,##0.00"  'EuroExpenses
        DataGrid2.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGrid2.Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        DataGrid2.Columns(8).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGrid2.Columns(9).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        On Error Resume Next
        ' Restores the saved scroll position and current row; errors from an index past the new
        ' row count are ignored.
        If IsNt(PosDgv2) = False Then
            DataGrid2.FirstDisplayedScrollingRowIndex = PosStart2
            DataGrid2.Rows(DataGrid2.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid2.Rows(0).Selected = False
            DataGrid2.Rows(PosDgv2).Selected = True
        End If

    End Sub
    ''' <summary>
    ''' Posts the grid rows. A first pass only warns about rows missing currency, date, description
    ''' or budget item. A second pass turns each eligible row into two partitadoppia records sharing
    ''' one transaction number: the expense on the row's account and the counterpart on the cash,
    ''' bank or contribution account, with amounts mirrored. Each posted row is deleted from
    ''' staging, and the grid and cash-field list are reloaded at the end.
    ''' </summary>
    Private Sub Spese_new()
        Dim Ref_Nr As Double

        If IsNt(ValutaCaricata) = True Then
            Valuta.Focus()
            Exit Sub
        End If

        Dim NrRegistrazioni As Integer
        Dim Yy As String
        Call Close_rrcd()
        ' An empty grid skips straight to the closing message and reload.
        If IsNt(DataGrid2.Rows.Count) = True Then GoTo EXIT_Sub
        ' Nothing is posted unless the user confirms.
        If MsgBox(ModuleTraduzioni.S_AskImport, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            Exit Sub
        End If
        NrInizio = 0

        TblInput = "select * from Conti where IdProgetto =" & C_Progetto
        rrcd13.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        On Error Resume Next
        ' The grid is reloaded before posting so it reflects the account ids written by
        ' AggiornaValori.
        Call Ridimensiona()
        On Error Resume Next
        PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv2 = 0
        PosDgv2 = DataGrid2.CurrentRow.Index
        C_rig = 0

        ' Validation pass: rows without Expenses are skipped, the others only produce messages
        ' naming the row's date; no row is excluded here.
        Do
            If C_rig = DataGrid2.Rows.Count Then Exit Do
            DataGrid2.Rows(C_rig).Selected = True
            DataGrid2.CurrentCell = DataGrid2.Rows(C_rig).Cells(1)

            NrRegistrazioni = NrRegistrazioni + 1
            If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Expenses").Value) Then
                GoTo PROSSIMO
            End If

            If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Currency").Value) Then
                MsgBox(ModuleTraduzioni.S_MancaValuta & ModuleTraduzioni.S_RegDel & DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Date").Value)
            End If
            If Not IsDate(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Date").Value) Then
                MsgBox(ModuleTraduzioni.S_WrongDate & " " & DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Date").Value)
            End If
            If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("description").Value) Then
                MsgBox(ModuleTraduzioni.S_NonCompleto & ModuleTraduzioni.S_RegDel & DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Date").Value)

            End If
            If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("BudgetItem").Value) Then
                MsgBox(ModuleTraduzioni.S_MancaConto & ModuleTraduzioni.S_RegDel & DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Date").Value)
            End If


            GoTo PROSSIMO


PROSSIMO:
            DataGrid2.Rows(C_rig).Selected = True
            C_rig += 1
        Loop


        On Error Resume Next
        DataGrid2.Rows(0).Selected = True
        NrRegistrazioni = 0
        ' Opened with the filter idtransazione = 0 and used as the target for the AddNew records
        ' below.
        Yy = "select * from partitadoppia where idtransazione =0"

        rrcd11.Open(Yy, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        C_rig = 0


        Do
            If C_rig = DataGrid2.Rows.Count Then Exit Do
            DataGrid2.Rows(C_rig).Selected = True
            DataGrid2.CurrentCell = DataGrid2.Rows(C_rig).Cells(1)

            ' A row is posted only if it has a Cash value matching Combo2, numeric non-zero
            ' Expenses, a budget item, and a budget item containing neither 'Change' nor 'TRANSF';
            ' any other row jumps to PROSSIMO1 and stays in staging.
            If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Cash").Value) Then
                GoTo PROSSIMO1
            End If

            If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Expenses").Value) And _
                IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("EuroExpenses").Value) Then GoTo PROSSIMO1
            If Not IsNumeric(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Expenses").Value) _
                                        Or DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Expenses").Value = 0 Then
                GoTo PROSSIMO1
            End If
            'registra addebito
            If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("BudgetItem").Value) = True Then
                GoTo PROSSIMO1
            End If


            If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Cash").Value) = True Then
                GoTo PROSSIMO1
            End If
            If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Cash").Value) = True Then
                GoTo PROSSIMO1
            End If
            If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Cash").Value) = True Then
                GoTo PROSSIMO1
            End If
            If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Cash").Value) = True Then
                GoTo PROSSIMO1
            End If

            ' Like treats Combo2's text as a pattern, so wildcard characters such as * or ? in it
            ' widen the match.
            If Not DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Cash").Value Like Combo2.Text Then

                GoTo PROSSIMO1
            End If

            ' These Like tests compare with case unless Option Compare Text is in force, so a
            ' lower-case 'change' does not cause a skip.
            If DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("BudgetItem").Value Like "*Change*" Then
                GoTo PROSSIMO1
            End If

            If DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("BudgetItem").Value Like "*TRANSF*" Then
                GoTo PROSSIMO1
            End If

            On Error Resume Next
            ' The expense account is the IdConto that AggiornaValori stored in the staging row.
            C_spese = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idconto").Value

            NrRegistrazioni = NrRegistrazioni + 1
            ' A new progressive number is taken for each posted row; the first is kept in NrInizio
            ' and the latest in NrFine for the final message.
            AggiornaProgressivoPrimaNotaserie(Ref_Nr)
            If IsNt(NrInizio) Then NrInizio = Ref_Nr
            NrFine = Ref_Nr
            On Error GoTo errore
            rrcd11.AddNew()
            rrcd11.Fields("numerotransazione").Value = Ref_Nr
            ' The expense record's Ref_Nr is 'Nr. Temp.' followed by the staging ID; the
            ' counterpart below stores the bare ID.
            rrcd11.Fields("Ref_Nr").Value = "Nr. Temp." & DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("id").Value
            ' Id_Progetto is shared and read by the date checks, so it is set to the chosen
            ' project before them.
            Id_Progetto = Me.C_Progetto
            ' Dates: the transaction date is the row date, moved to the day after DataDef when
            ' ControllaDate rejects it. The report date starts as the row date, moves to the day
            ' after DataDef when DataDefinitivaProgetto rejects it and to DataFineReport when
            ' DataValiditaProgetto rejects it, the later check winning; if still empty it copies
            ' the transaction date.
            rrcd11.Fields("dataTransazione").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Date").Value
            If Not ControllaDate(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Date").Value, DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Date").Value, Id_Progetto, Id_SedeGlobale) Then
                rrcd11.Fields("dataTransazione").Value = DateSerial(Year(DataDef), Month(DataDef), Day(DataDef) + 1)
            End If
            rrcd11.Fields("DataReport").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Date").Value
            If Not DataDefinitivaProgetto(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Date").Value, Id_Progetto) Then
                rrcd11.Fields("DataReport").Value = DateSerial(Year(DataDef), Month(DataDef), Day(DataDef) + 1)
            End If
            If Not DataValiditaProgetto(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Date").Value, Id_Progetto) Then
                rrcd11.Fields("DataReport").Value = DateSerial(Year(DataFineReport), Month(DataFineReport), Day(DataFineReport))
            End If
            If IsNt(rrcd11.Fields("DataReport").Value) = True Then
                rrcd11.Fields("DataReport").Value = rrcd11.Fields("dataTransazione").Value
            End If
            '
            rrcd11.Fields("idconto").Value = C_spese
            rrcd11.Fields("IdGruppo").Value = Conto_Collegato(rrcd11.Fields("idconto").Value)
            rrcd11.Fields("idContatto").Value = 0
            ' idprogetto comes from the account's own project, while idprogettorendiconto is the
            ' chosen project.
            rrcd11.Fields("idprogetto").Value = Progetto_Collegato(rrcd11.Fields("idconto").Value)
            rrcd11.Fields("idprogettorendiconto").Value = Me.C_Progetto
            ' Sites: competence from the shared C_SedeCompetenza, administrative from C_SedeAmm,
            ' and idsede from Id_SedeGlobale.
            rrcd11.Fields("idsedecompetenza").Value = C_SedeCompetenza
            rrcd11.Fields("idsedeamm").Value = C_SedeAmm
            ' Descriptions keep their first 60 characters, trimmed; an empty one becomes 'A'
            ' further down.
            rrcd11.Fields("description").Value = Trim$(Mid(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("description").Value, 1, 60))

            rrcd11.Fields("IdValuta").Value = C_Valuta
            'se valuta =1001 genera EUROExpenses
            rrcd11.Fields("ImportoDepositi").Value = 0
            rrcd11.Fields("ImportoPrelievi").Value = 0
            rrcd11.Fields("eurodepositi").Value = 0
            rrcd11.Fields("europrelievi").Value = 0
            ' Expense record amounts. In euro (1001) a positive expense goes to eurodepositi and a
            ' negative one, sign flipped, to europrelievi: Expenses 150 gives eurodepositi 150,
            ' Expenses -40 gives europrelievi 40. In another currency the amount goes to
            ' ImportoDepositi or ImportoPrelievi the same way, and both euro fields are converted
            ' from them with F_CambioInforEuro at the report date.
            If C_Valuta = 1001 Then
                If Not IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Expenses").Value) And DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Expenses").Value > 0 Then
                    'da inserire nella sede amm
                    rrcd11.Fields("ImportoDepositi").Value = 0
                    rrcd11.Fields("ImportoPrelievi").Value = 0
                    rrcd11.Fields("eurodepositi").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Expenses").Value
                    'dati cassa centrale
                    rrcd11.Fields("europrelievi").Value = 0

                Else
                    rrcd11.Fields("ImportoDepositi").Value = 0
                    rrcd11.Fields("ImportoPrelievi").Value = 0
                    rrcd11.Fields("eurodepositi").Value = 0
                    'dati cassa centrale
                    rrcd11.Fields("europrelievi").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Expenses").Value * (-1)

                End If

            Else
                If Not IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Expenses").Value) And DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Expenses").Value > 0 Then
                    'da inserire nella sede amm
                    rrcd11.Fields("ImportoPrelievi").Value = 0
                    rrcd11.Fields("ImportoDepositi").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Expenses").Value

                    rrcd11.Fields("europrelievi").Value = F_CambioInforEuro((rrcd11.Fields("ImportoPrelievi").Value), rrcd11.Fields("DataReport").Value, ValutaCaricata)

                    rrcd11.Fields("eurodepositi").Value = F_CambioInforEuro((rrcd11.Fields("ImportoDepositi").Value), rrcd11.Fields("DataReport").Value, ValutaCaricata)

                Else
                    rrcd11.Fields("ImportoDepositi").Value = 0
                    rrcd11.Fields("ImportoPrelievi").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Expenses").Value * (-1)

                    rrcd11.Fields("europrelievi").Value = F_CambioInforEuro((rrcd11.Fields("ImportoPrelievi").Value), rrcd11.Fields("DataReport").Value, ValutaCaricata)

                    rrcd11.Fields("eurodepositi").Value = F_CambioInforEuro((rrcd11.Fields("ImportoDepositi").Value), rrcd11.Fields("DataReport").Value, ValutaCaricata)
                End If
            End If
            '
            rrcd11.Fields("idsede").Value = Id_SedeGlobale
            If IsNt(rrcd11.Fields("description").Value) = True Then rrcd11.Fields("description").Value = "A"
            rrcd11.Fields("idsedeamm").Value = C_SedeAmm

            rrcd11.Update()

            rrcd11.Update()
            'registra il contropartita
            rrcd11.AddNew()
            ' Counterpart record: same currency, dates and transaction number as the expense
            ' record, with the amounts on the opposite side.
            rrcd11.Fields("IdValuta").Value = C_Valuta
            rrcd11.Fields("ImportoDepositi").Value = 0
            rrcd11.Fields("ImportoPrelievi").Value = 0
            rrcd11.Fields("eurodepositi").Value = 0
            'dati cassa centrale
            rrcd11.Fields("europrelievi").Value = 0
            rrcd11.Fields("Ref_Nr").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("id").Value
            rrcd11.Fields("dataTransazione").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Date").Value
            If ControllaDate(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Date").Value, DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Date").Value, Id_Progetto, Id_SedeGlobale) = False Then
                rrcd11.Fields("dataTransazione").Value = DateSerial(Year(DataDef), Month(DataDef), Day(DataDef) + 1)
            End If

            rrcd11.Fields("DataReport").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Date").Value
            If Not DataDefinitivaProgetto(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Date").Value, Id_Progetto) Then
                rrcd11.Fields("DataReport").Value = DateSerial(Year(DataDef), Month(DataDef), Day(DataDef) + 1)
            End If
            If Not DataValiditaProgetto(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Date").Value, Id_Progetto) Then
                rrcd11.Fields("DataReport").Value = DateSerial(Year(DataFineReport), Month(DataFineReport), Day(DataFineReport))
            End If
            If IsNt(rrcd11.Fields("DataReport").Value) = True Then
                rrcd11.Fields("DataReport").Value = rrcd11.Fields("dataTransazione").Value
            End If
            ' Mirror of the expense split: in euro Expenses 150 gives europrelievi 150 here
            ' against eurodepositi 150 above, and -40 gives eurodepositi 40; other currencies use
            ' ImportoPrelievi or ImportoDepositi the same way, with euro values converted as
            ' above.
            If rrcd11.Fields("IdValuta").Value = 1001 Then
                If Not IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Expenses").Value) And DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Expenses").Value > 0 Then
                    'da inserire nella sede amm
                    rrcd11.Fields("ImportoDepositi").Value = 0
                    rrcd11.Fields("ImportoPrelievi").Value = 0
                    rrcd11.Fields("eurodepositi").Value = 0
                    'dati cassa centrale
                    rrcd11.Fields("europrelievi").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Expenses").Value
                Else
                    rrcd11.Fields("ImportoDepositi").Value = 0
                    rrcd11.Fields("ImportoPrelievi").Value = 0
                    rrcd11.Fields("eurodepositi").Value = (DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Expenses").Value) * (-1)
                    'dati cassa centrale
                    rrcd11.Fields("europrelievi").Value = 0

                End If
            Else
                If Not IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Expenses").Value) And DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Expenses").Value > 0 Then
                    'da inserire nella sede amm
                    rrcd11.Fields("ImportoDepositi").Value = 0
                    rrcd11.Fields("ImportoPrelievi").Value = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Expenses").Value

                    rrcd11.Fields("europrelievi").Value = F_CambioInforEuro((rrcd11.Fields("ImportoPrelievi").Value), rrcd11.Fields("DataReport").Value, ValutaCaricata)

                    rrcd11.Fields("eurodepositi").Value = F_CambioInforEuro((rrcd11.Fields("ImportoDepositi").Value), rrcd11.Fields("DataReport").Value, ValutaCaricata)
                Else
                    rrcd11.Fields("ImportoDepositi").Value = (DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Expenses").Value) * (-1)
                    rrcd11.Fields("ImportoPrelievi").Value = 0

                    rrcd11.Fields("europrelievi").Value = F_CambioInforEuro((rrcd11.Fields("ImportoPrelievi").Value), rrcd11.Fields("DataReport").Value, ValutaCaricata)

                    rrcd11.Fields("eurodepositi").Value = F_CambioInforEuro((rrcd11.Fields("ImportoDepositi").Value), rrcd11.Fields("DataReport").Value, ValutaCaricata)

                End If
            End If
            rrcd11.Fields("numerotransazione").Value = Ref_Nr
            rrcd11.Fields("idContatto").Value = 0

            rrcd11.Fields("description").Value = Trim$(Mid(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("description").Value, 1, 60))
            If IsNt(rrcd11.Fields("description").Value) = True Then rrcd11.Fields("description").Value = "A"

            ' Counterpart account from the row's Cash text, lowercased: starting with 'b' gives
            ' the bank account, starting with 'c' keeps the cash account, anything else takes the
            ' contribution account plus the chosen contact. E.g. 'Bank USD' goes to C_bank,
            ' 'Cassa' to C_cash, 'Voucher' to C_pcontribution.
            rrcd11.Fields("idconto").Value = C_cash

            rrcd11.Fields("idContatto").Value = 0
            If Not LCase$(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Cash").Value) Like "c*" And Not LCase$(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Cash").Value) Like "b*" Then
                rrcd11.Fields("idconto").Value = C_pcontribution
                Variabile_passaggio = C_pcontribution
                C_IdGruppo = Conto_Collegato(C_pcontribution)
                Variabile_passaggio1 = C_IdGruppo
                ' A contribution account that needs no contact jumps past the contact assignment
                ' with idContatto 0.
                If IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) = False Then
                    rrcd11.Fields("idContatto").Value = 0
                    GoTo QUI
                End If
                rrcd11.Fields("idContatto").Value = C_Contatto
            End If
QUI:
            If LCase$(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Cash").Value) Like "b*" Then
                rrcd11.Fields("idconto").Value = C_bank
            End If

            ' Group and project are derived from whichever counterpart account was chosen.
            rrcd11.Fields("IdGruppo").Value = Conto_Collegato(rrcd11.Fields("idconto").Value)
            rrcd11.Fields("idprogetto").Value = Progetto_Collegato(rrcd11.Fields("idconto").Value)
            rrcd11.Fields("idprogettorendiconto").Value = Me.C_Progetto
            rrcd11.Fields("idsede").Value = Id_SedeGlobale
            rrcd11.Fields("idsedecompetenza").Value = C_SedeCompetenza
            rrcd11.Fields("idsedeamm").Value = C_SedeAmm


            rrcd11.Update()

            On Error GoTo errore
            ' The staging row is deleted by idautonumber once both records are written, so a later
            ' run will not post it again; the grid keeps showing it until Ridimensiona runs.
            Yy = "delete   from ContabilitaProgetto" & NomePc & " where idautonumber = " & DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("IdAutonumber").Value
            Call EseguiSqlComm(Yy)
            GoTo PROSSIMO1

PROSSIMO1:
            ' A step of exactly 1 fills the bar at once; otherwise PP grows by Passi and is
            ' clamped to Maximum. Passi comes from the last AggiornaValori run.
            If Passi = 1 Then
                ProgressBar1.Value = ProgressBar1.Maximum
            Else
                PP += Passi
                If PP > ProgressBar1.Maximum Then PP = ProgressBar1.Maximum
                ProgressBar1.Value = PP
            End If
            DataGrid2.Rows(C_rig).Selected = True
            C_rig += 1

        Loop
' Reached after the loop as well as from the early exit. Reports the range of transaction numbers
' used, reloads the grid and refills Combo2 with the cash values still present in staging.
EXIT_Sub:

        MsgBox(S_InfoRegTra & NrInizio & S_InfoAnd & NrFine)
        Call Close_rrcd()
        On Error Resume Next
        Call Ridimensiona()

        ' Combo2 is cleared and refilled, so cash values whose rows were all posted drop out of
        ' the list.
        rrcd0.Open("select cash from ContabilitaProgetto" & NomePc & " where not cash is null group by cash", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        i = 0

        Combo2.Items.Clear()
        Do While rrcd0.EOF = False
            With Combo2
                .Items.Add(rrcd0.Fields(0).Value)
            End With
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        Valuta.Focus()
        Exit Sub

' Shows the error and resumes at the next statement, so a failing field leaves the rest of the row
' to be written.
errore:
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Copies the whole grid through the clipboard into the ExpForm sheet of
    ''' NomeFolderTemp\ExpForm.xlsx, shown to the user, sets row height and autofits, removes the
    ''' first pasted column and saves under the name ErroriImportazione with SalvaXls. The
    ''' clipboard's previous content is replaced by the grid's.
    ''' </summary>
    Private Sub EsportaInExcel()
        If DataGrid2 Is Nothing Then Exit Sub

        Dim mmm As String

        Dim NomeCampo As String = NomeFolderTemp & "\ExpForm.xlsx"
        Call GetExcel(NomeCampo)
        MyXl.Application.Visible = True
        Call FocusSheet("ExpForm")

        DataGrid2.SelectAll()

        ' GetClipboardContent takes the selected cells, so SelectAll first makes it cover every
        ' row.
        Clipboard.SetDataObject(DataGrid2.GetClipboardContent)
        xlSheet.Range("A1").Activate() 'cella in alto a sx
        xlSheet.Paste()
        xlSheet.Cells.Select()
        With xlSheet.Cells
            .RowHeight = 14.4
        End With

        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()
        xlSheet.Columns.Item("A:A").Select

        ' Removes column A, shifting the remaining columns left.
        MyXl.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)
        mmm = "ErroriImportazione"

        Call SalvaXls(mmm)
    End Sub

    ''' <summary>
    ''' Closing releases cn_temp and returns to the previous form through TreatForms.Back_Form;
    ''' errors are ignored.
    ''' </summary>
    Private Sub ImportaDaFileXlsDaltalor_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        On Error Resume Next
        cn_temp.Close()
        Call TreatForms.Back_Form()
    End Sub

    ''' <summary>
    ''' The placeholder 'Seleziona' and empty text are ignored; otherwise the trimmed text becomes
    ''' ValutaCaricata, which filters the grid and picks the currency id at import.
    ''' </summary>
    Private Sub Valuta_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Valuta.SelectedIndexChanged

        If Me.Valuta.Text = "Seleziona" Or IsNt(Valuta.Text) = True Then Exit Sub
        ValutaCaricata = Trim$(Valuta.Text)
        Combo2.Focus()
    End Sub

    ''' <summary>
    ''' On entry the list is loaded through CaricaCB with every description in valute, ordered by
    ''' description.
    ''' </summary>
    Private Sub Valuta_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Valuta.Enter
        Call CaricaCB(Valuta, "select ID, descrizione" & " from valute order by descrizione", "Descrizione", "id")
        With Valuta
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Keyboard path for the currency, with the same checks as SelectedIndexChanged.
    ''' </summary>
    Private Sub Valuta_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Valuta.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If Me.Valuta.Text = "Seleziona" Or IsNt(Valuta.Text) = True Then Exit Sub
            ValutaCaricata = Trim$(Valuta.Text)
            Combo2.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Writes account ids into the staging rows for the chosen project. Pass one maps each distinct
    ''' budget item to a project account with F_IdcontoBusteLoco and updates the staging rows whose
    ''' budget item starts with it. Pass two walks the grid and, for rows without an account, picks
    ''' one from the budget item's text. The grid is reloaded at the end.
    ''' </summary>
    Private Sub AggiornaValori()
        If IsNt(C_Progetto) = True Then Exit Sub

        Me.ProgressBar1.Enabled = True
        Me.ProgressBar1.Visible = True


        Call Close_rrcd()
        Call Close_rrcd()

        sql = "Select "
        sql = sql & vbCrLf & " budgetitem"
        sql = sql & vbCrLf & " From "
        sql = sql & vbCrLf & " ContabilitaProgetto" & NomePc & "" & ""
        sql = sql & vbCrLf & " group By"
        sql = sql & vbCrLf & " budgetitem"

        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd0.EOF = False Then
            ' MoveLast makes RecordCount known before the step is computed: Maximum 100 with 8
            ' distinct items gives Passi 12.5.
            rrcd0.MoveLast()
            'progressBar
            Passi = (ProgressBar1.Maximum) / rrcd0.RecordCount
            rrcd0.MoveFirst()
            PP = 0
        End If

        Do While rrcd0.EOF = False
            If IsNt(rrcd0.Fields("BudgetItem").Value) = False Then
                C_Conto = F_IdcontoBusteLoco(rrcd0.Fields("BudgetItem").Value, C_Progetto)
                If IsNt(C_Conto) = False Then
                    ' The LIKE pattern ends in %, so an item also updates rows whose budget item
                    ' merely starts with it, e.g. '1.1' also matches '1.10'; a later item in the
                    ' loop overwrites an earlier item's match.
                    Call EseguiSqlComm("update ContabilitaProgetto" & NomePc & " set IdConto = " & C_Conto _
                             & " where budgetitem like '" & Controlla_Likestringa(Trim$(rrcd0.Fields("BudgetItem").Value)) _
                             & "%' ")
                End If
            End If
            ' The bar wraps to 0 instead of going past Maximum.
            If PP + Passi > ProgressBar1.Maximum Then PP = 0

            PP = PP + Passi
            ProgressBar1.Value = PP
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        Call Close_rrcd()
        Dim Mystring As String
        ' The grid still holds the rows from the last Ridimensiona, so its idconto column does not
        ' yet show the ids set by pass one.
        C_rig = 0
        Do
            If C_rig = DataGrid2.Rows.Count Then Exit Do
            DataGrid2.Rows(C_rig).Selected = True
            DataGrid2.CurrentCell = DataGrid2.Rows(C_rig).Cells(1)

            On Error Resume Next
            Mystring = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("BudgetItem").Value

            ' Checked in order, the last match winning: first letter 'c' gives cash, whole text
            ' 'onr' the non-reportable charges account, first letter 'b' bank, whole text
            ' 'voucher' the contribution account.
            If LCase$(Mid$(Mystring, 1, 1)) = "c" Or LCase$(Mid$(Mystring, 1, 3)) = "cas" Then
                C_spese = C_cash
            End If
            If LCase$(Mystring) = "onr" Then
                C_spese = Id_ContoOneriNonRendicontabili()
            End If
            If LCase$(Mid$(Mystring, 1, 1)) = "b" Or LCase$(Mid$(Mystring, 1, 2)) = "ba" Then
                C_spese = C_bank
            End If
            If LCase$(Mystring) = "voucher" Then
                C_spese = C_pcontribution
            End If
            If LCase$(Mystring) Like "P*" Then
                C_spese = C_pcontribution
            End If
            ' Only rows whose account is empty in the grid are updated, by idautonumber.
            If IsNt(C_spese) = False And IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idconto").Value) = True Then
                sql = "update contabilitaprogetto" & NomePc & " set idconto = " & C_spese & " where idautonumber = " & DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("IdAutonumber").Value
                Call EseguiSqlComm(sql)
            End If
            DataGrid2.Rows(C_rig).Selected = True
            C_rig += 1

        Loop
        Call Close_rrcd()
        Me.ProgressBar1.Visible = False
        On Error Resume Next
        Call Ridimensiona()
        Exit Sub

        Resume Next
    End Sub
    ''' <summary>
    ''' Finds the project account whose contoreport matches a budget item, trying in turn the
    ''' trimmed text and the forms from ControllaZeri3, 5, 4, 0, 1 and 2 and ControllaPunto1,
    ''' stopping at the first hit; for project 10000001 it finally tries collegamentobancheloco by
    ''' bancaloco. Returns 0 when nothing matches. The text goes into LIKE without added wildcards,
    ''' so it matches whole report codes only, apart from any % or _ it contains.
    ''' </summary>
    Private Function F_IdcontoBusteLoco(ByRef Valore As String, ByRef C_Progetto As Double) As Double
        Dim RrF_IdcontoBusteLoco As New ADODB.Recordset
        Dim TblF_IdcontoBusteLoco As String

        F_IdcontoBusteLoco = 0
        If IsNt(Valore) = True Then Exit Function


        ' The C_Progetto parameter hides the form field of the same name; with a project IsNt
        ' treats as empty nothing is searched and 0 is returned.
        If IsNt(C_Progetto) = False Then

            TblF_IdcontoBusteLoco = "SELECT "
            TblF_IdcontoBusteLoco = TblF_IdcontoBusteLoco & "  *"
            TblF_IdcontoBusteLoco = TblF_IdcontoBusteLoco & " FROM  conti"
            Stringa = Trim$(Valore)
            ' First try: the trimmed text with quotes doubled, matched as it is.
            TblF_IdcontoBusteLoco = TblF_IdcontoBusteLoco & " where contoreport like '" & Replace(Stringa, "'", "''") & "'"
            TblF_IdcontoBusteLoco = TblF_IdcontoBusteLoco & " and idprogetto =" & C_Progetto
            With RrF_IdcontoBusteLoco
                .Open(TblF_IdcontoBusteLoco, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                ' A hit whose idconto is null counts as no hit, so the search goes on.
                If .EOF = False Then If IsNt(.Fields("idconto").Value) = False Then F_IdcontoBusteLoco = .Fields("idconto").Value
                .Close()
            End With
            If IsNt(F_IdcontoBusteLoco) = False Then Exit Function

            TblF_IdcontoBusteLoco = "SELECT "
            TblF_IdcontoBusteLoco = TblF_IdcontoBusteLoco & "  *"
            TblF_IdcontoBusteLoco = TblF_IdcontoBusteLoco & " FROM  conti"
            TblF_IdcontoBusteLoco = TblF_IdcontoBusteLoco & " where "
            Stringa = ControllaZeri3(Valore)
            TblF_IdcontoBusteLoco = TblF_IdcontoBusteLoco & "  contoreport like '" & Replace(Stringa, "'", "''") & "'"
            TblF_IdcontoBusteLoco = TblF_IdcontoBusteLoco & " and idprogetto =" & C_Progetto
            With RrF_IdcontoBusteLoco
                .Open(TblF_IdcontoBusteLoco, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If .EOF = False Then If IsNt(.Fields("idconto").Value) = False Then F_IdcontoBusteLoco = .Fields("idconto").Value
                .Close()
            End With
            If IsNt(F_IdcontoBusteLoco) = False Then Exit Function

            TblF_IdcontoBusteLoco = "SELECT "
            TblF_IdcontoBusteLoco = TblF_IdcontoBusteLoco & "  *"
            TblF_IdcontoBusteLoco = TblF_IdcontoBusteLoco & " FROM  conti"
            TblF_IdcontoBusteLoco = TblF_IdcontoBusteLoco & " where "
            Stringa = ControllaZeri5(Valore)
            TblF_IdcontoBusteLoco = TblF_IdcontoBusteLoco & "  contoreport like '" & Replace(Stringa, "'", "''") & "'"
            TblF_IdcontoBusteLoco = TblF_IdcontoBusteLoco & " and idprogetto =" & C_Progetto
            With RrF_IdcontoBusteLoco
                .Open(TblF_IdcontoBusteLoco, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If .EOF = False Then If IsNt(.Fields("idconto").Value) = False Then F_IdcontoBusteLoco = .Fields("idconto").Value
                .Close()
            End With
            If IsNt(F_IdcontoBusteLoco) = False Then Exit Function

            TblF_IdcontoBusteLoco = "SELECT "
            TblF_IdcontoBusteLoco = TblF_IdcontoBusteLoco & "  *"
            TblF_IdcontoBusteLoco = TblF_IdcontoBusteLoco & " FROM  conti"
            TblF_IdcontoBusteLoco = TblF_IdcontoBusteLoco & " where "
            Stringa = ControllaZeri4(Valore)
            TblF_IdcontoBusteLoco = TblF_IdcontoBusteLoco & "  contoreport like '" & Replace(Stringa, "'", "''") & "'"
            TblF_IdcontoBusteLoco = TblF_IdcontoBusteLoco & " and idprogetto =" & C_Progetto
            With RrF_IdcontoBusteLoco
                .Open(TblF_IdcontoBusteLoco, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If .EOF = False Then If IsNt(.Fields("idconto").Value) = False Then F_IdcontoBusteLoco = .Fields("idconto").Value
                .Close()
            End With
            If IsNt(F_IdcontoBusteLoco) = False Then Exit Function


            TblF_IdcontoBusteLoco = "SELECT "
            TblF_IdcontoBusteLoco = TblF_IdcontoBusteLoco & "  *"
            TblF_IdcontoBusteLoco = TblF_IdcontoBusteLoco & " FROM  conti"
            TblF_IdcontoBusteLoco = TblF_IdcontoBusteLoco & " where "
            Stringa = ControllaZeri0(Valore)
            TblF_IdcontoBusteLoco = TblF_IdcontoBusteLoco & "  contoreport like '" & Replace(Stringa, "'", "''") & "'"
            TblF_IdcontoBusteLoco = TblF_IdcontoBusteLoco & " and idprogetto =" & C_Progetto
            With RrF_IdcontoBusteLoco
                .Open(TblF_IdcontoBusteLoco, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If .EOF = False Then If IsNt(.Fields("idconto").Value) = False Then F_IdcontoBusteLoco = .Fields("idconto").Value
                .Close()
            End With
            If IsNt(F_IdcontoBusteLoco) = False Then Exit Function

            TblF_IdcontoBusteLoco = "SELECT "
            TblF_IdcontoBusteLoco = TblF_IdcontoBusteLoco & "  *"
            TblF_IdcontoBusteLoco = TblF_IdcontoBusteLoco & " FROM  conti"
            TblF_IdcontoBusteLoco = TblF_IdcontoBusteLoco & " where "
            Stringa = ControllaZeri1(Valore)
            TblF_IdcontoBusteLoco = TblF_IdcontoBusteLoco & "  contoreport like '" & Replace(Stringa, "'", "''") & "'"
            TblF_IdcontoBusteLoco = TblF_IdcontoBusteLoco & " and idprogetto =" & C_Progetto
            With RrF_IdcontoBusteLoco
                .Open(TblF_IdcontoBusteLoco, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If .EOF = False Then If IsNt(.Fields("idconto").Value) = False Then F_IdcontoBusteLoco = .Fields("idconto").Value
                .Close()
            End With
            If IsNt(F_IdcontoBusteLoco) = False Then Exit Function


            TblF_IdcontoBusteLoco = "SELECT "
            TblF_IdcontoBusteLoco = TblF_IdcontoBusteLoco & "  *"
            TblF_IdcontoBusteLoco = TblF_IdcontoBusteLoco & " FROM  conti"
            TblF_IdcontoBusteLoco = TblF_IdcontoBusteLoco & " where "
            Stringa = ControllaZeri2(Valore)
            TblF_IdcontoBusteLoco = TblF_IdcontoBusteLoco & "  contoreport like '" & Replace(Stringa, "'", "''") & "'"
            TblF_IdcontoBusteLoco = TblF_IdcontoBusteLoco & " and idprogetto =" & C_Progetto
            With RrF_IdcontoBusteLoco
                .Open(TblF_IdcontoBusteLoco, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If .EOF = False Then If IsNt(.Fields("idconto").Value) = False Then F_IdcontoBusteLoco = .Fields("idconto").Value
                .Close()
            End With
            If IsNt(F_IdcontoBusteLoco) = False Then Exit Function

            TblF_IdcontoBusteLoco = "SELECT "
            TblF_IdcontoBusteLoco = TblF_IdcontoBusteLoco & "  *"
            TblF_IdcontoBusteLoco = TblF_IdcontoBusteLoco & " FROM  conti"
            TblF_IdcontoBusteLoco = TblF_IdcontoBusteLoco & " where "


            Stringa = ControllaZeri0(Valore)

            Stringa = ControllaZeri1(Valore)

            Stringa = ControllaZeri2(Valore)
            Stringa = ControllaZeri3(Valore)

            Stringa = ControllaZeri4(Valore)

            Stringa = ControllaZeri5(Valore)

            Stringa = ControllaPunto1(Valore)


            TblF_IdcontoBusteLoco = TblF_IdcontoBusteLoco & "  contoreport like '" & Replace(Stringa, "'", "''") & "'"
            TblF_IdcontoBusteLoco = TblF_IdcontoBusteLoco & " and idprogetto =" & C_Progetto

            With RrF_IdcontoBusteLoco
                .Open(TblF_IdcontoBusteLoco, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If .EOF = False Then If IsNt(.Fields("idconto").Value) = False Then F_IdcontoBusteLoco = .Fields("idconto").Value
                .Close()
            End With
            If IsNt(F_IdcontoBusteLoco) = False Then Exit Function

            ' The bank-link table is searched only for project 10000001.
            If C_Progetto <> 10000001 Then Exit Function

            TblF_IdcontoBusteLoco = "SELECT "
            TblF_IdcontoBusteLoco = TblF_IdcontoBusteLoco & "  *"
            TblF_IdcontoBusteLoco = TblF_IdcontoBusteLoco & " FROM  collegamentobancheloco"
            TblF_IdcontoBusteLoco = TblF_IdcontoBusteLoco & " where bancaloco like '" & Replace(Trim$(Valore), "'", "''") & "'"
            TblF_IdcontoBusteLoco = TblF_IdcontoBusteLoco & " and idprogetto =" & C_Progetto
            With RrF_IdcontoBusteLoco
                .Open(TblF_IdcontoBusteLoco, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If .EOF = False Then If IsNt(.Fields("idconto").Value) = False Then F_IdcontoBusteLoco = .Fields("idconto").Value
                .Close()
            End With


        End If


    End Function
    ''' <summary>
    ''' Pads single digits next to dots with a leading zero, then collapses runs of zeros. E.g.
    ''' '1.2': '.2' becomes '.02' giving '1.02', '1.' becomes '01.' giving '01.02', the repeated
    ''' '1.' step gives '001.02', and the '00' replacements bring it back to '01.02'. Input IsNt
    ''' treats as empty returns an empty string.
    ''' </summary>
    Public Function ControllaZeri0(ByRef Valore As String) As String
        Dim testo As String

        ControllaZeri0 = ""

        If IsNt(Valore) = True Then Exit Function
        testo = "0" & Trim$(Valore)
        testo = Trim$(Valore)
        testo = Replace(testo, ".1", ".01")
        testo = Replace(testo, ".2", ".02")
        testo = Replace(testo, ".3", ".03")
        testo = Replace(testo, ".4", ".04")
        testo = Replace(testo, ".5", ".05")
        testo = Replace(testo, ".6", ".06")
        testo = Replace(testo, ".7", ".07")
        testo = Replace(testo, ".8", ".08")
        testo = Replace(testo, ".9", ".09")

        testo = Replace(testo, "1.", "01.")
        testo = Replace(testo, "2.", "02.")
        testo = Replace(testo, "3.", "03.")
        testo = Replace(testo, "4.", "04.")
        testo = Replace(testo, "5.", "05.")
        testo = Replace(testo, "6.", "06.")
        testo = Replace(testo, "7.", "07.")
        testo = Replace(testo, "8.", "08.")
        testo = Replace(testo, "9.", "09.")

        testo = Replace(testo, "1.", "01.")

        testo = Replace(testo, "00", "0")
        testo = Replace(testo, "00", "0")
        testo = Replace(testo, "00", "0")
        testo = Replace(testo, "00", "0")
        testo = Replace(testo, "00", "0")
        testo = Replace(testo, "00", ".0")

        ControllaZeri0 = testo

    End Function
    ''' <summary>
    ''' Drops the zero after each dot, then turns any '00' into '.0'; e.g. '1.05' gives '1.5'.
    ''' </summary>
    Public Function ControllaZeri1(ByRef Valore As String) As String
        Dim testo As String

        ControllaZeri1 = ""

        If IsNt(Valore) = True Then Exit Function

        testo = Replace(Valore, ".0", ".")
        testo = Replace(testo, "00", ".0" & "")

        ControllaZeri1 = testo

    End Function
    ''' <summary>
    ''' Prefixes a zero and collapses '00' to '0'; e.g. '5.1' gives '05.1', while '0.3' becomes
    ''' '00.3' and then '0.3' again.
    ''' </summary>
    Public Function ControllaZeri2(ByRef Valore As String) As String
        Dim testo As String

        ControllaZeri2 = ""

        If IsNt(Valore) = True Then Exit Function

        testo = "0" & Valore
        testo = Replace(testo, "00", "0")
        ControllaZeri2 = testo

    End Function
    ''' <summary>
    ''' Inserts a zero before the last character, then collapses '00'; e.g. '1.2' gives '1.02', and
    ''' '1.05' gives '1.005' and then '1.05'.
    ''' </summary>
    Public Function ControllaZeri3(ByRef Valore As String) As String
        Dim testo As String

        ControllaZeri3 = ""

        If IsNt(Valore) = True Then Exit Function
        testo = Microsoft.VisualBasic.Left(Valore, Len(Valore) - 1) & "0" & Microsoft.VisualBasic.Right(Valore, 1)
        testo = Replace(testo, "00", "0")
        ControllaZeri3 = testo

    End Function
    ''' <summary>
    ''' Removes every zero, then inserts one before the last character and collapses '00'; e.g.
    ''' '10.2' becomes '1.2' and then '1.02'.
    ''' </summary>
    Public Function ControllaZeri5(ByRef Valore As String) As String
        Dim testo As String

        ControllaZeri5 = ""

        If IsNt(Valore) = True Then Exit Function
        testo = Replace(Valore, "0", "")
        testo = Microsoft.VisualBasic.Left(testo, Len(testo) - 1) & "0" & Microsoft.VisualBasic.Right(testo, 1)
        testo = Replace(testo, "00", "0")

        ControllaZeri5 = testo

    End Function
    ''' <summary>
    ''' Puts a dot after the first character; e.g. '12' gives '1.2'.
    ''' </summary>
    Public Function ControllaPunto1(ByRef Valore As String) As String
        Dim testo As String

        ControllaPunto1 = ""

        If IsNt(Valore) = True Then Exit Function
        testo = Microsoft.VisualBasic.Left(Valore, 1) & "." & Microsoft.VisualBasic.Right(Valore, Len(Valore) - 1)

        ControllaPunto1 = testo

    End Function


    ''' <summary>
    ''' Removes every zero; e.g. '1.02' gives '1.2'.
    ''' </summary>
    Public Function ControllaZeri4(ByRef Valore As String) As String
        Dim testo As String

        ControllaZeri4 = ""

        If IsNt(Valore) = True Then Exit Function
        testo = Valore
        testo = Replace(testo, "0", "")
        ControllaZeri4 = testo

    End Function

    Private Sub DataGrid2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid2.KeyUp

        On Error Resume Next
        If DataGrid2 Is Nothing Then Exit Sub
        ' F12 puts the height of the rows shown, and of rows created later, back to 19.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
            DataGrid2.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid2.Rows
                r.Height = 19
            Next
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Sets button, frame and label captions for Id_LinguaClient EN, ES, PO or FR, with Italian for
    ''' any other value; errors from missing controls are ignored.
    ''' </summary>
    Private Sub TraduciFormImportaDaFileXlsDaltalor()
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"

                Command2.Text = "Import"
                Frame4.Text = "Budget Items"
                Label1.Text = "Curr received"
                Label10.Text = "Deb/Creditor"
                Label21.Text = "Import records from Excel file"
                Label22.Text = "Branch"
                Label3.Text = "XLS files"
                Label4.Text = "C/Account to load"
                Label5.Text = "Project"
                Label6.Text = "Field"
                Label7.Text = "SAFE Account"
                Label8.Text = "Voucher/P. Contribution"
                Label9.Text = "Bank Account"
            Case "ES"
                Command2.Text = "Importación"
                Frame4.Text = "Itens de orçamento"
                Label1.Text = "Moneda se cargue"

                Label10.Text = "Deb/Acreedor"
                Label21.Text = "Importación Registros de Excel"
                Label22.Text = "Rama Principal"
                Label3.Text = "Archivos XLS"
                Label4.Text = "C/de cuenta para cargar"
                Label5.Text = "Proyecto"
                Label6.Text = "Rama Adm."
                Label7.Text = "Cuenta Caja"
                Label8.Text = "Vale P./Contribución"
                Label9.Text = "Cuenta Bancaria"
            Case "PO"
                Command2.Text = "Importação"
                Frame4.Text = "Artículos presupuestarios"
                Label1.Text = "Moeda a ser carregado"

                Label10.Text = "Cre/Devedores"
                Label21.Text = "Importação Contas de Excel"
                Label22.Text = "Filial Comp."
                Label3.Text = "Arquivos XLS"
                Label4.Text = "C/Quenta para carregar"
                Label5.Text = "Projeto"
                Label6.Text = "Filial debitado"
                Label7.Text = "Conta de Caja"
                Label8.Text = "Comprovante P/Contribuição"
                Label9.Text = "Conta bancária"
            Case "FR"
                Command2.Text = "Importation"
                Frame4.Text = "Postes budgétaires"
                Label1.Text = "Devise à être chargé"

                Label10.Text = "Déb/Créancier"
                Label21.Text = "Import Les comptes à partir d'Excel"
                Label22.Text = "Branche Compétence"
                Label3.Text = "Fichiers XLS"
                Label4.Text = "C/jeu se charge"
                Label5.Text = "Projet"
                Label6.Text = "Branche Adm"
                Label7.Text = "Compte Trésorerie"
                Label8.Text = "Voucher P/Contribution"
                Label9.Text = "Compte bancaire"
            Case Else
                Command2.Text = "Importa"
                Frame4.Text = "Budget Items"
                Label1.Text = "Valuta da caricare"

                Label10.Text = "Fornitore"
                Label21.Text = "Importa contabilità da file Excel"
                Label22.Text = "Sede Competenza"
                Label3.Text = "File XLS"
                Label4.Text = "C/Partita da caricare"
                Label5.Text = "Progetto"
                Label6.Text = "Sede Amministrativa"
                Label7.Text = "Conto Cassa"
                Label8.Text = "Voucher/P. Contribution"
                Label9.Text = "Conto Banca"


        End Select
    End Sub

End Class
