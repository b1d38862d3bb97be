' Searches the contatti table, shows the matching contacts in an editable grid, and writes each
' cell change straight back to the database. Ridimensiona is the centre of the form. Combo
' selections, Enter in the text boxes, the check boxes, the flag toggles and the reset button all
' call it. It rebuilds the query from C_Tipoanagrafica, C_Sede, C_Stato, the Nome and PIva boxes
' and the check boxes, reloads the grid, and scrolls back to the row saved in PosStart1 and
' PosDgv1. Editing depends on call order: CellBeginEdit stores the old value in SalvaValore, then
' CellEndEdit either saves the new value or puts SalvaValore back. Id_Fornitore is set to the
' chosen contact's id before detail forms open through LoadForm. The Sel flag marks contacts for
' the Excel export, which clears Sel on every contact afterwards.
Imports ADODB
Imports System.Drawing.Color
Imports System.Numerics
Imports System.Data.SqlClient

''' <summary>
''' Filter state and grid position live in the form-level fields below. The result rows live in
''' Elenco, which is not declared here and is replaced by a new DataTable on every reload.
''' </summary>
Friend Class Ric_anagrafica
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Replaced by cs.CreateCommand on every reload in Ridimensiona, so the instance created here
    ''' is only a starting value.
    ''' </summary>
    Dim Command As New SqlCommand
    ''' <summary>
    ''' Index of the grid row that was current before the last reload or edit. Ridimensiona selects
    ''' the row at this index again after refilling the grid, and the edit handlers use it to reach
    ''' the edited cell.
    ''' </summary>
    Dim PosDgv1 As Integer
    ''' <summary>
    ''' Index of the first visible grid row, saved together with PosDgv1. It is given back to
    ''' FirstDisplayedScrollingRowIndex after a reload, so the view does not jump to the top.
    ''' </summary>
    Dim PosStart1 As Integer
    ''' <summary>
    ''' Exact SELECT text last run by Ridimensiona, filters included; Command8 opens the same query
    ''' again.
    ''' </summary>
    Dim StringaExportDataGrid1 As String
    ''' <summary>
    ''' Value the cell held when editing began, stored by CellBeginEdit. CellEndEdit writes it back
    ''' into the cell when a date is refused or the save fails, and empties it on the paths that
    ''' finish an edit.
    ''' </summary>
    Dim SalvaValore As String
    ''' <summary>
    ''' Country id chosen in DataCombo2. Delete in that combo and the reset button set it to 0.
    ''' Ridimensiona and the Ctrl+Z update add the idstato filter only when IsNt returns False for
    ''' it.
    ''' </summary>
    Dim C_Stato As Integer
    ''' <summary>
    ''' Branch id chosen in DataCombo3, set to 0 by Delete in that combo. The reset button leaves it
    ''' unchanged, so the branch filter survives a reset.
    ''' </summary>
    Dim C_Sede As Integer
    ''' <summary>
    ''' Type id chosen in DataCombo1 and used by Ridimensiona as the first filter, on
    ''' IdTipoAnagrafica. Delete in the combo and the reset button set it back to 0.
    ''' </summary>
    Dim C_Tipoanagrafica As Integer
    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")
    ''' <summary>
    ''' Opening order: the first grid load comes before any combo box has its list, and the captions
    ''' are translated last.
    ''' </summary>
    Private Sub Ric_anagrafica_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        '----------------------------------------------------------------------------------------------------------------------------------------------------
        'Carica della finestra associata al form di ricerca anagrafica
        '----------------------------------------------------------------------------------------------------------------------------------------------------
        If Identificasede.V_vellalor = False Then
            ' Button1 is hidden unless Identificasede.V_vellalor is True.
            Button1.Visible = False
        End If
        ' Runs ahead of the first query this form sends, which is the grid load on the next line.
        Close_rrcd()
        ' The grid is filled before the combo boxes get their lists, using whatever the filter
        ' fields and check boxes hold when the form opens.
        Ridimensiona()
        ' Reads the type ids and names, sorted by name. The selected value of DataCombo1 is later
        ' read as an integer into C_Tipoanagrafica.
        CaricaCB(DataCombo1, "SELECT TipoAnagrafica.IdTipoAnagrafica, TipoAnagrafica.TipoAnagrafe From TipoAnagrafica ORDER BY TipoAnagrafica.TipoAnagrafe", "TipoAnagrafe", "idTipoAnagrafica")
        ' From here to the end of Load every error is skipped, so a failure while filling the
        ' country list or translating the captions does not stop the form from opening. The calls
        ' above run before this takes effect.
        On Error Resume Next
        ' Countries are listed by description; the selected value of DataCombo2 becomes C_Stato.
        CaricaCB(DataCombo2, "SELECT * FROM stati order by descstato", "descstato", "idstato")

        ' Captions are set after the combos are filled, chosen by Id_LinguaClient.
        TraduciFormRic_anagrafica()
    End Sub

    Private Sub Ric_anagrafica_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        '----------------------------------------------------------------------------------------------------------------------------------------------------
        'Chiusura della finestra associata al form di ricerca anagrafica
        '----------------------------------------------------------------------------------------------------------------------------------------------------
        On Error Resume Next
        ' Errors from Back_Form are skipped, so closing the form always completes.
        Back_Form()
    End Sub
    Private Sub Ric_anagrafica_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        '----------------------------------------------------------------------------------------------------------------------------------------------------
        'Evento Resize della finestra associata al form di ricerca anagrafica.
        '----------------------------------------------------------------------------------------------------------------------------------------------------
        On Error Resume Next
        Label21.Width = Width
        ' With only X, Y and Width in the flags, SetBounds moves the label to the top left corner
        ' and stretches it across the form. The height argument 0 is ignored, so the label keeps
        ' its own height.
        Label21.SetBounds(0, 0, Me.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
        ' The grid fills the form less fixed margins. For example, a form 1000 wide and 700 high,
        ' with the grid's Top at 120, gives a grid 975 wide and 700 - 120 - 55 = 525 high.
        DataGrid1.Width = Me.Width - 25
        DataGrid1.Height = Me.Height - DataGrid1.Top - 55
    End Sub
    ''' <summary>
    ''' Rebuilds the whole query from the current filter state, reloads the grid, then restores
    ''' colours, widths, selection and translated headers. The column list fixes the grid's column
    ''' order, and everything after the load addresses columns by that order.
    ''' </summary>
    Private Sub Ridimensiona()
        '----------------------------------------------------------------------------------------------------------------------------------------------------
        'Funzione comprendente la query per le impostazioni del DataGrid1 e per la visualizzazione delle anagrafiche.
        '---------------------------------------------------------------------------------------------------------------------------------------------------
        On Error Resume Next
        ' sql is not declared in this class and is rebuilt from scratch on each call, so the
        ' statement it held before is lost.
        sql = "SELECT "
        ' Order matters: IdContatto is column 0, NomeSocietà 1, Badge 2, and so on. Sel and Chiuso
        ' land at 14 and 15, and IdStato, IdTipoAnagrafica, IdSede and idpagamento are 33 to 36.
        sql = sql & vbCrLf & "        IdContatto"
        sql = sql & vbCrLf & "       , C.NomeSocietà"
        sql = sql & vbCrLf & "       , C.Badge"
        sql = sql & vbCrLf & "       , C.Indirizzo"
        sql = sql & vbCrLf & "       , C.Città"
        sql = sql & vbCrLf & "       , C.StatoOProvincia"
        sql = sql & vbCrLf & "       , C.CAP"
        sql = sql & vbCrLf & "       , C.Codicefiscale"
        sql = sql & vbCrLf & "       , C.PartitaIva"
        sql = sql & vbCrLf & "       , C.Natoa"
        sql = sql & vbCrLf & "       , C.ProvinciaNascita"
        sql = sql & vbCrLf & "       , C.Il"
        sql = sql & vbCrLf & "       , descstato "
        sql = sql & vbCrLf & "       , elencosedi.città as Branch"
        sql = sql & vbCrLf & "       , C.Sel"
        sql = sql & vbCrLf & "       , C.Chiuso"
        sql = sql & vbCrLf & "       , C.Sesso"
        sql = sql & vbCrLf & "       , C.TelefonoUfficio"
        sql = sql & vbCrLf & "       , C.NumeroFax"
        sql = sql & vbCrLf & "       , C.IndirizzoPostaElettronica"
        sql = sql & vbCrLf & "       , C.ABI"
        sql = sql & vbCrLf & "       , C.CAB"
        sql = sql & vbCrLf & "       , C.CCORRENTE"
        sql = sql & vbCrLf & "       , C.cin"
        sql = sql & vbCrLf & "       , C.Iban"
        sql = sql & vbCrLf & "       , C.Bic"
        sql = sql & vbCrLf & "       , C.Banca"
        sql = sql & vbCrLf & "       , C.Intestatario"
        sql = sql & vbCrLf & "       , C.Mnemo"
        sql = sql & vbCrLf & "       , C.ID_Card"
        sql = sql & vbCrLf & "       , C.ID_NSSF"
        sql = sql & vbCrLf & "       , C.ID_WHI"
        sql = sql & vbCrLf & "       , C.I_Proj"
        sql = sql & vbCrLf & "       , C.IdStato"
        sql = sql & vbCrLf & "       , C.IdTipoAnagrafica"
        sql = sql & vbCrLf & "       , C.IdSede"
        sql = sql & vbCrLf & "       , C.idpagamento"
        sql = sql & vbCrLf & " from contatti AS C "
        ' Left joins keep contacts that have no state or no branch; their descstato and Branch
        ' cells are then empty.
        sql = sql & vbCrLf & " left join stati on C.idstato = stati.idstato"
        sql = sql & vbCrLf & "  left join elencosedi on C.idsede = elencosedi.idsede "
        '---------------------------------------------------------------------------------------
        'Analizza Variabili e stato attuale dei controlli per impostare il filtro di ricerca
        '---------------------------------------------------------------------------------------	
        If IsNt(C_Tipoanagrafica) = False Then
            ' The base query holds no where, so the type filter, being first, always opens the
            ' clause. Each later block looks for where in the text built so far and starts with
            ' and instead. With type 3 and a name filter, the tail reads where (
            ' C.IdTipoAnagrafica=3) and ( C.NomeSocietà like ...).
            If InStr(1, sql, "where") <> 0 Then
                sql = sql & vbCrLf & " and ("
            Else
                sql = sql & vbCrLf & " where ("
            End If
            sql = sql & vbCrLf & " C.IdTipoAnagrafica=" & C_Tipoanagrafica & ")"
        End If
        ' CheckState 1 is Checked; the same test is used for CheckDoubled and CheckFiltered.
        If Check2.CheckState = 1 Then
            If InStr(1, sql, "where") <> 0 Then
                sql = sql & vbCrLf & " and ("
            Else
                sql = sql & vbCrLf & " where ("
            End If
            ' Keeps contacts that have no DataScaContr or are not marked closed. When Chiuso is
            ' NULL, Not Chiuso =1 is unknown in SQL, so that row passes only if DataScaContr is
            ' also Null.
            sql = sql & vbCrLf & "  DataScaContr is Null OR Not Chiuso =1)"
        End If
        If IsNt(C_Sede) = False Then
            If InStr(1, sql, "where") <> 0 Then
                sql = sql & vbCrLf & " and ("
            Else
                sql = sql & vbCrLf & " where ("
            End If
            On Error Resume Next
            ' C_Sede is an Integer, so the number goes into the text as it is; with C_Sede = 4 the
            ' clause becomes ( C.idsede = 4 ).
            sql = sql & vbCrLf & "  C.idsede = " & C_Sede
            sql = sql & vbCrLf & ")"
        End If
        If IsNt(Nome.Text) = False Then
            If InStr(1, sql, "where") <> 0 Then
                sql = sql & vbCrLf & " and ("
            Else
                sql = sql & vbCrLf & " where ("
            End If
            On Error Resume Next
            ' The converted text is kept apart from the box, so the box keeps what was typed and
            ' the next search starts from it again.
            Dim NomeCerca As String = Apostrofo(Nome.Text)
            ' One search string is matched anywhere in the company name, the badge or the e-mail
            ' address. The three likes are joined with or inside this block's own parentheses, so
            ' the block as a whole still combines with the other filters through and.
            sql = sql & vbCrLf & "  C.NomeSocietà like '%" & Controlla_Likestringa(NomeCerca) & "%'"
            sql = sql & vbCrLf & "  or C.badge like '%" & Controlla_Likestringa(NomeCerca) & "%'"
            sql = sql & vbCrLf & "  or C.IndirizzoPostaElettronica like '%" & Controlla_Likestringa(NomeCerca) & "%'"
            sql = sql & vbCrLf & ")"
        End If
        If IsNt(PIva.Text) = False Then
            If InStr(1, sql, "where") <> 0 Then
                sql = sql & vbCrLf & " and ("
            Else
                sql = sql & vbCrLf & " where ("
            End If
            ' The same PIva text is searched in both PartitaIva and Codicefiscale, so one box
            ' serves both kinds of number.
            sql = sql & vbCrLf & "  (C.PartitaIva like '%" & Controlla_Likestringa(Apostrofo(PIva.Text)) & "%' or C.Codicefiscale like '%" & Controlla_Likestringa(Apostrofo(PIva.Text)) & "%'))"
        End If
        If IsNt(C_Stato) = False Then
            If InStr(1, sql, "where") <> 0 Then
                sql = sql & vbCrLf & " and ("
            Else
                sql = sql & vbCrLf & " where ("
            End If
            ' With C_Stato = 7 the clause is ( C.idstato =7).
            sql = sql & vbCrLf & "  C.idstato =" & C_Stato & ")"
        End If
        ' Unlike the blocks above, this clause gets no parentheses of its own.
        If CheckDoubled.CheckState = 1 Then
            If InStr(1, sql, "where") <> 0 Then
                sql = sql & vbCrLf & " and "
            Else
                sql = sql & vbCrLf & " where "
            End If
            ' Correlated count: for each row, C1 counts the contacts with the same nomesocietà,
            ' and only names found more than once remain. Two contacts both named Rossi both
            ' appear; a lone Bianchi does not. Rows with a NULL nomesocietà never match, since =
            ' with NULL is not true in SQL.
            sql = sql & vbCrLf & " (SELECT Count(nomesocietà) from Contatti C1 where nomesocietà=C.nomesocietà) > 1"
        End If
        If CheckFiltered.CheckState = 1 Then
            If InStr(1, sql, "where") <> 0 Then
                ' When a filter is already present, this block joins with OR. SQL gives and
                ' priority over or, so the result is every row matching all the other filters plus
                ' every row with Sel = 1. With no other filter, only rows with Sel = 1 are shown.
                sql = sql & vbCrLf & " OR ("
            Else
                sql = sql & vbCrLf & " where ("
            End If
            sql = sql & vbCrLf & " C.Sel = 1)"
        End If
        ' Row order after a reload comes only from this sort. Contacts with equal names have no
        ' fixed order among themselves, which matters because the restore below works by row
        ' index.
        sql = sql & vbCrLf & " order by nomesocietà"
        ' From here an error shows its message, and Resume Next continues after the failing
        ' statement. A failing query still lets the formatting steps run against whatever the grid
        ' holds.
        On Error GoTo Errore_Ridimensiona

        Apri_Cs()
        Elenco = New DataTable
        Command = cs.CreateCommand
        Command.CommandText = sql
        ' Stored so Command8 can run the same filtered query later.
        StringaExportDataGrid1 = Command.CommandText
        Elenco.Clear()
        ' Load reads every row of the reader into Elenco, so the grid keeps its data after the
        ' command is disposed.
        Elenco.Load(Command.ExecuteReader)
        Command.Dispose()
        DataGrid1.InitializeLifetimeService()

        ' The grid is bound through a BindingSource over Elenco instead of to the table directly.
        Dim sour As New BindingSource(Elenco, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = sour
        If Not DataGrid1.DataSource Is Nothing Then
            For Each clm As DataGridViewColumn In DataGrid1.Columns
                ' Each column's header cell is replaced by an auto-filter header cell built from
                ' the current one. This repeats on every reload, because the new binding brings
                ' new columns.
                clm.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(clm.HeaderCell)
                ' Font size 10.2 is given in pixels, not points.
                clm.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid1.RowTemplate.ReadOnly = False
        ' The height of 19 applies to rows through the row template.
        DataGrid1.RowTemplate.Height = 19
        Cs_close(cs, Command)

        ' FormattaDatagrid and the lines below address columns only by position. Adding or moving
        ' a field in the SELECT shifts every index after it, so widths, colours and read-only
        ' flags would land on other columns.
        FormattaDatagrid()
        ' Column 0 is IdContatto. It is hidden but still read by the handlers through Cells(0) and
        ' Cells("IdContatto").
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Width = 180
        DataGrid1.Columns(2).Width = 70
        DataGrid1.Columns(3).Width = 150
        DataGrid1.Columns(4).Width = 120
        DataGrid1.Columns(5).Width = 50
        DataGrid1.Columns(6).Width = 50
        DataGrid1.Columns(7).Width = 130
        DataGrid1.Columns(8).Width = 100
        DataGrid1.Columns(9).Width = 100
        DataGrid1.Columns(10).Width = 70
        DataGrid1.Columns(11).Width = 80
        DataGrid1.Columns(12).Width = 100
        DataGrid1.Columns(13).Width = 100
        DataGrid1.Columns(14).Width = 50
        ' Columns 14 and 15 are Sel and Chiuso, centred.
        DataGrid1.Columns(14).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGrid1.Columns(15).Width = 50
        DataGrid1.Columns(15).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGrid1.Columns(16).Width = 50
        DataGrid1.Columns(17).Width = 100
        DataGrid1.Columns(18).Width = 100
        DataGrid1.Columns(19).Width = 120
        DataGrid1.Columns(20).Width = 50
        DataGrid1.Columns(21).Width = 50
        DataGrid1.Columns(22).Width = 80
        DataGrid1.Columns(23).Width = 40
        DataGrid1.Columns(24).Width = 150
        DataGrid1.Columns(25).Width = 120
        DataGrid1.Columns(26).Width = 150
        DataGrid1.Columns(27).Width = 150
        DataGrid1.Columns(28).Width = 150
        DataGrid1.Columns(29).Width = 100
        DataGrid1.Columns(30).Width = 100
        DataGrid1.Columns(31).Width = 100
        DataGrid1.Columns(32).Width = 50
        DataGrid1.Columns(33).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        ' Columns 33 to 36 hold IdStato, IdTipoAnagrafica, IdSede and idpagamento; they are loaded
        ' but not shown.
        DataGrid1.Columns(33).Visible = False
        DataGrid1.Columns(34).Visible = False
        DataGrid1.Columns(35).Visible = False
        DataGrid1.Columns(36).Visible = False
        ' Errors are skipped again from here. On an empty result Rows(0) does not exist, and the
        ' restore lines fail one by one without a message.
        On Error Resume Next
        DataGrid1.Rows(0).Selected = False
        ' Position is restored by index, not by IdContatto. If the reload returns fewer rows, an
        ' out-of-range index raises an error that is skipped. If it returns other rows, the row at
        ' the same index is selected even when it holds another contact.
        If IsNt(PosDgv1) = False Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If
        ' Header texts are translated after every reload, since the columns were rebuilt by the
        ' new binding.
        TraduciFormDataGrid_ric_anagrafica()
        Exit Sub


Errore_Ridimensiona:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Makes each column editable or locked by position and colours it to match: white columns are
    ''' editable, light yellow ones are locked. With the column order from Ridimensiona, the locked
    ''' columns are 0 (IdContatto), 2 (Badge), 12 (descstato), 13 (Branch) and 33 onward.
    ''' </summary>
    Private Sub FormattaDatagrid()
        '----------------------------------------------------------------------------------------------------------------------------------------------
        'Formattazione dell'aspetto del DataGrid1.
        '----------------------------------------------------------------------------------------------------------------------------------------------
        On Error Resume Next
        ' If the grid has fewer than 33 columns, indices past the end raise errors that are
        ' skipped.
        With DataGrid1
            ' Every column starts light yellow; the loops below turn the editable ranges white.
            For i = 0 To DataGrid1.ColumnCount - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next
            For i = 1 To 1
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next
            For i = 3 To 11
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next
            For i = 14 To 32
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next
        End With
        ' The grid itself must not be read-only, because a column cannot be made editable while
        ' the whole grid is read-only.
        DataGrid1.ReadOnly = False
        With DataGrid1
            ' All columns are locked first, then the ranges 1, 3 to 11 and 14 to 32 are unlocked.
            ' These are the same ranges painted white above, so colour and lock must change
            ' together when an index changes.
            For i = 0 To DataGrid1.ColumnCount - 1
                .Columns(i).ReadOnly = True
            Next
            For i = 1 To 1
                .Columns(i).ReadOnly = False
            Next
            For i = 2 To 2
                .Columns(i).ReadOnly = True
            Next
            For i = 3 To 11
                .Columns(i).ReadOnly = False
            Next
            For i = 12 To 13
                .Columns(i).ReadOnly = True
            Next
            For i = 14 To 32
                .Columns(i).ReadOnly = False
            Next
            ' Everything from 33 to the last column stays read-only, including any column added
            ' after idpagamento.
            For i = 33 To DataGrid1.ColumnCount - 1
                .Columns(i).ReadOnly = True
            Next
        End With
    End Sub
    ''' <summary>
    ''' A single click on an editable text column opens its editor at once. A click on Sel or Chiuso
    ''' writes the flipped flag to contatti and reloads the grid. Clicks on other columns do
    ''' nothing.
    ''' </summary>
    Private Sub DataGrid1_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGrid1.CellMouseClick
        '----------------------------------------------------------------------------------------------------------------------------------------------
        'CellMouseClick del DataGrid1.
        'Gestione dell'evento clic di tipo Mouse su ogni cella dell'insieme DataGrid1
        '----------------------------------------------------------------------------------------------------------------------------------------------
        On Error Resume Next
        '---------------------------------------------------------------------------------------
        'Se il Dataset non contiene righe esce
        '---------------------------------------------------------------------------------------
        If IsNt(DataGrid1.Rows.Count) Then
            Exit Sub
        End If
        '---------------------------------------------------------------------------------------
        'Se l'idContatto non è valorizzato esce
        '---------------------------------------------------------------------------------------
        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idContatto").Value) Then
            Exit Sub
        End If
        '---------------------------------------------------------------------------------------
        'Rende editabili le celle corrispondenti al valore della colonna corredata un check true
        '---------------------------------------------------------------------------------------
        Select Case DataGrid1.Columns(e.ColumnIndex).Name
            ' These cases name exactly the columns FormattaDatagrid unlocks, apart from Sel and
            ' Chiuso, which are handled below. A new editable column needs a case here as well as
            ' an unlocked index. BeginEdit(True) selects the whole content, so typing replaces it,
            ' and it raises CellBeginEdit, which saves the old value.
            Case Is = "NomeSocietà"
                DataGrid1.BeginEdit(True)
            Case Is = "Indirizzo"
                DataGrid1.BeginEdit(True)
            Case Is = "Città"
                DataGrid1.BeginEdit(True)
            Case Is = "StatoOProvincia"
                DataGrid1.BeginEdit(True)
            Case Is = "CAP"
                DataGrid1.BeginEdit(True)
            Case Is = "Codicefiscale"
                DataGrid1.BeginEdit(True)
            Case Is = "PartitaIva"
                DataGrid1.BeginEdit(True)
            Case Is = "Natoa"
                DataGrid1.BeginEdit(True)
            Case Is = "ProvinciaNascita"
                DataGrid1.BeginEdit(True)
            Case Is = "Il"
                DataGrid1.BeginEdit(True)
            Case Is = "Sesso"
                DataGrid1.BeginEdit(True)
            Case Is = "TelefonoUfficio"
                DataGrid1.BeginEdit(True)
            Case Is = "NumeroFax"
                DataGrid1.BeginEdit(True)
            Case Is = "IndirizzoPostaElettronica"
                DataGrid1.BeginEdit(True)
            Case Is = "ABI"
                DataGrid1.BeginEdit(True)
            Case Is = "CAB"
                DataGrid1.BeginEdit(True)
            Case Is = "CCORRENTE"
                DataGrid1.BeginEdit(True)
            Case Is = "cin"
                DataGrid1.BeginEdit(True)
            Case Is = "Iban"
                DataGrid1.BeginEdit(True)
            Case Is = "Bic"
                DataGrid1.BeginEdit(True)
            Case Is = "Banca"
                DataGrid1.BeginEdit(True)
            Case Is = "Intestatario"
                DataGrid1.BeginEdit(True)
            Case Is = "Mnemo"
                DataGrid1.BeginEdit(True)
            Case Is = "ID_Card"
                DataGrid1.BeginEdit(True)
            Case Is = "ID_NSSF"
                DataGrid1.BeginEdit(True)
            Case Is = "ID_WHI"
                DataGrid1.BeginEdit(True)
            Case Is = "I_Proj"
                DataGrid1.BeginEdit(True)
            ' Sel and Chiuso are not edited in the grid: the click itself is the change, and it is
            ' written straight to contatti.
            Case Is = "Sel", "Chiuso"
                ' ControllaCheckCell returns a number for the clicked check cell, and multiplying
                ' it by -1 gives the value written. For example, a return of -1 becomes 1, so the
                ' statement sets the flag to 1 for this contact.
                Dim ctrl As Integer = ControllaCheckCell(DataGrid1, e.ColumnIndex)
                ' Position is saved before the reload, so Ridimensiona can scroll back to this row
                ' and select it again.
                PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
                PosDgv1 = DataGrid1.CurrentRow.Index
                ctrl = ctrl * -1
                If DataGrid1.Columns(e.ColumnIndex).Name = "Sel" Then
                    sql = "update contatti Set Sel= " & ctrl
                    ' The id comes from CurrentRow rather than from e.RowIndex, so the update goes
                    ' to whichever row is current when the click is handled.
                    sql = sql & vbCrLf & " where  idcontatto=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idcontatto").Value
                    ' The update runs before the reload, so the reload reads the new flag.
                    EseguiSqlComm(sql)
                End If
                If DataGrid1.Columns(e.ColumnIndex).Name = "Chiuso" Then
                    sql = "update contatti Set Chiuso= " & ctrl
                    sql = sql & vbCrLf & " where  idcontatto=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idcontatto").Value
                    EseguiSqlComm(sql)
                End If
                On Error Resume Next
                ' Reloading makes the cell show the value now stored in the database.
                Ridimensiona()
                On Error Resume Next
                Exit Sub
            Case Else
                Exit Sub
        End Select
    End Sub

    ''' <summary>
    ''' Opens the full contact form for the current row and hides this search form. The empty-grid
    ''' check runs before any error trapping is set.
    ''' </summary>
    Private Sub DataGrid1_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick
        '
        '----------------------------------------------------------------------------------------------------------------------------------------------
        'DblClick() dell'evento DoubleClick sulla cella della datagrid DataGrid1
        'Apre la scheda associata al contatto selezionato al fine di modificarne i dati
        '----------------------------------------------------------------------------------------------------------------------------------------------
        '
        '---------------------------------------------------------------------------------------
        'Se il Dataset non contiene righe esce
        '---------------------------------------------------------------------------------------
        If IsNt(DataGrid1.Rows.Count) Then
            Exit Sub
        End If
        On Error Resume Next
        ' Saved so a later Ridimensiona call can bring the view back to this row.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdContatto").Value) = False Then
            Id_Fornitore = CDbl(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdContatto").Value)
        End If
        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdContatto").Value) = False Then
            Cursor = System.Windows.Forms.Cursors.AppStarting
            ' Cells(0) and Cells("IdContatto") are the same column, so Id_Fornitore gets the same
            ' id as above, turned into a number by CDbl before LoadForm opens the form.
            Id_Fornitore = CDbl(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value)
            LoadForm("anagrafica", True)
            ' The form is hidden, not closed, so its filters and grid stay as they are.
            Me.Hide()
            Cursor = System.Windows.Forms.Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Runs before any cell enters edit mode and stores what CellEndEdit needs to undo a change:
    ''' the row, the scroll position and the old value.
    ''' </summary>
    Private Sub DataGrid1_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles DataGrid1.CellBeginEdit
        '-------------------------------------------------------------------------------------------------------------------------------------------------------
        'Stato precedente del campo per eventuale ripristino
        '-------------------------------------------------------------------------------------------------------------------------------------------------------
        '---------------------------------------------------------------------------------------
        'Posiziona il focus un una determinata riga del Dataset per aggiornarlo
        '---------------------------------------------------------------------------------------
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        ' The value is read by column name, not by index. If the cell holds DBNull, converting it
        ' into the String SalvaValore raises an error that is skipped, and SalvaValore keeps
        ' whatever it held before.
        Dim Colonna1 As String = DataGrid1.Columns(e.ColumnIndex).Name
        'Stringa di salvataggio valore precedente della cella
        On Error Resume Next
        '---------------------------------------------------------------------------------------
        'Assegna ad una variabile stringa il valore contenuto nella cella della datagrid
        '---------------------------------------------------------------------------------------
        SalvaValore = DataGrid1.Rows(PosDgv1).Cells(Colonna1).Value
    End Sub

    ''' <summary>
    ''' Saves one edited cell to contatti. Text that survives a numeric round trip is normalised.
    ''' The date column Il goes through Formatta_data and a direct update. Every other column is cut
    ''' to its length and written through rrcd1 under a pessimistic lock. A failed save shows its
    ''' message and puts SalvaValore back into the cell.
    ''' </summary>
    Private Sub DataGrid1_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGrid1.CellEndEdit
        '--------------------------------------------------------------------------------------------------------------------------------------------------------
        'Controlla che i dati inseriti nella datagrid1 siano conformi ai requisiti
        'e provvede all'aggiornamento della tabella dei Contatti
        '--------------------------------------------------------------------------------------------------------------------------------------------------------
        If DataGrid1 Is Nothing Then
            Exit Sub
        End If
        '---------------------------------------------------------------------------------------
        'Se il Dataset non contiene righe esce
        '---------------------------------------------------------------------------------------
        If IsNt(DataGrid1.Rows.Count) Then
            Exit Sub
        End If
        '---------------------------------------------------------------------------------------
        'Se l'idContatto non è valorizzato esce
        '---------------------------------------------------------------------------------------
        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idContatto").Value) Then
            Exit Sub
        End If
        Dim Elem As String, mcheck As Boolean
        '--------------------------------------------------------------------------------------------------------------------------------------------
        'Posiziona il focus un una determinata riga del Dataset per aggiornarlo
        '--------------------------------------------------------------------------------------------------------------------------------------------
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        Dim Colonna1 As String = DataGrid1.Columns(e.ColumnIndex).Name
        '----------------------------------------------------------------------------------------------------------------------------------------------
        'Se l'indice della colonna corrisponde ad una cella non editabile esce
        '----------------------------------------------------------------------------------------------------------------------------------------------
        Select Case Colonna1
            ' These columns are never written from here. Any name not listed, Sel included, goes
            ' on to the save below.
            Case Is = "descstato"
                Exit Sub
            Case Is = "Branch"
                Exit Sub
            Case Is = "Badge"
                Exit Sub
            Case Is = "Chiuso"
                Exit Sub
            Case Else

        End Select
        Dim e1 As Integer = e.ColumnIndex
        Dim A As String = ""
        '----------------------------------------------------------------------------------------------------------------------------------------------
        'Toglie gli spazi prima dell'ultimo carattere diverso da spazio
        'NB - Il valore Null non va bene, ma serve per pulire una data
        '----------------------------------------------------------------------------------------------------------------------------------------------
        If IsDBNull(DataGrid1.Rows(PosDgv1).Cells(Colonna1).Value) = False Then
            ' A stays empty when the cell holds DBNull, so from here on an emptied cell counts as
            ' an empty string.
            A = DataGrid1.Rows(PosDgv1).Cells(Colonna1).Value
        End If
        ' Text that IsNumeric accepts goes through Double and back to a string only when that
        ' gives the same text, so a CAP typed as 00184 or a value typed as 1e3 is kept as typed.
        If IsNumeric(A) = True AndAlso CStr(CDbl(A)) = A Then
            Dim temp As Double = CDbl(A)
            A = temp
        End If
        ' Id_Fornitore is set from column 0 here and reset to 0 on every path from here on. After
        ' any saved or refused edit, Command1 and Command5 find it at 0.
        Id_Fornitore = CDbl(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value)
        '----------------------------------------------------------------------------------------------
        'Controllo input della colonna data ('Il' sql server è il campo di tipo datetime automatico)
        '----------------------------------------------------------------------------------------------
        If Colonna1 = "Il" Then
            '------------------------------------------------------------------------------
            'Se il dato inserito è NULL ed il precedente era NULL esce
            '-----------------------------------------------------------------------------
            If IsDBNull(DataGrid1.Rows(PosDgv1).Cells(Colonna1).Value) Then
                ' An emptied date is not saved: the cell gets SalvaValore back, and the database
                ' keeps its date.
                DataGrid1.Rows(PosDgv1).Cells(Colonna1).Value = SalvaValore
                SalvaValore = ""
                Id_Fornitore = 0
                Exit Sub
            End If
            ' When IsNt reports A as unset, the edit ends without writing and without restoring
            ' the old value.
            If IsNt(A) Then
                PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
                PosDgv1 = 0
                PosDgv1 = DataGrid1.CurrentRow.Index
                SalvaValore = ""
                Id_Fornitore = 0
                Exit Sub
            End If
            Val_Data = A
            ' Formatta_data receives Val_Data, which is not declared in this class, and mcheck.
            ' Both are read after the call.
            Formatta_data(Val_Data, mcheck)
            ' A refused date is undone only while Val_Data still holds something. When IsNt
            ' reports Val_Data unset, the update below still runs with StringaData of that value.
            If mcheck = False And IsNt(Val_Data) = False Then
                DataGrid1.Rows(PosDgv1).Cells(e1).Value = SalvaValore
                PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
                PosDgv1 = 0
                PosDgv1 = DataGrid1.CurrentRow.Index
                SalvaValore = ""
                Id_Fornitore = 0
                Exit Sub
            End If
            sql = "Update Contatti Set "
            sql = sql & vbCrLf & " IL = " & StringaData(Val_Data)
            sql = sql & vbCrLf & "where IdContatto = " & Id_Fornitore
            ' The date goes through cn.Execute rather than rrcd1, and no error handler is set in
            ' this method yet, so a failure here is not handled inside this method.
            cn.Execute(sql)
            Id_Fornitore = 0
            Exit Sub
        End If
        ' A column with no branch below is saved trimmed but not cut, so an editable column added
        ' to the query needs its own branch here to limit its length.
        Elem = Trim(A)

        ' Each branch cuts before trimming, so leading spaces count against the limit: "  Roma" in
        ' a column limited to 5 becomes "  Rom" and then "Rom". ABI, CAB and I_Proj have no branch
        ' here.
        If Colonna1 = "NomeSocietà" Then
            Elem = Trim(Microsoft.VisualBasic.Left(A, 50))
        End If

        If Colonna1 = "Indirizzo" Then
            Elem = Trim(Microsoft.VisualBasic.Left(A, 255))
        End If

        If Colonna1 = "Città" Then
            Elem = Trim(Microsoft.VisualBasic.Left(A, 50))
        End If

        If Colonna1 = "StatoOProvincia" Then
            Elem = Trim(Microsoft.VisualBasic.Left(A, 20))
        End If

        If Colonna1 = "CAP" Then
            Elem = Trim(Microsoft.VisualBasic.Left(A, 20))
        End If

        If Colonna1 = "TelefonoUfficio" Then
            Elem = Trim(Microsoft.VisualBasic.Left(A, 30))
        End If

        If Colonna1 = "NumeroFax" Then
            Elem = Trim(Microsoft.VisualBasic.Left(A, 30))
        End If

        If Colonna1 = "IndirizzoPostaElettronica" Then
            Elem = Trim(Microsoft.VisualBasic.Left(A, 50))
        End If

        If Colonna1 = "ChiamatoDa" Then
            Elem = Trim(Microsoft.VisualBasic.Left(A, 50))
        End If

        If Colonna1 = "Natoa" Then
            Elem = Trim(Microsoft.VisualBasic.Left(A, 35))
        End If

        If Colonna1 = "ProvinciaNascita" Then
            ' Two characters at most: a province typed as ROMA is saved as RO.
            Elem = Trim(Microsoft.VisualBasic.Left(A, 2))
        End If

        If Colonna1 = "Codicefiscale" Then
            ' Codicefiscale keeps its first 16 characters; anything typed beyond them is dropped
            ' from the saved value.
            Elem = Trim(Microsoft.VisualBasic.Left(A, 16))
        End If

        If Colonna1 = "PartitaIva" Then
            Elem = Trim(Microsoft.VisualBasic.Left(A, 13))
        End If

        If Colonna1 = "CCORRENTE" Then
            Elem = Trim(Microsoft.VisualBasic.Left(A, 20))
        End If

        If Colonna1 = "cin" Then
            Elem = Trim(Microsoft.VisualBasic.Left(A, 5))
        End If

        If Colonna1 = "Iban" Then
            Elem = Trim(Microsoft.VisualBasic.Left(A, 50))
        End If

        If Colonna1 = "Bic" Then
            Elem = Trim(Microsoft.VisualBasic.Left(A, 12))
        End If

        If Colonna1 = "Banca" Then
            Elem = Trim(Microsoft.VisualBasic.Left(A, 100))
        End If

        If Colonna1 = "Intestatario" Then
            Elem = Trim(Microsoft.VisualBasic.Left(A, 50))
        End If

        If Colonna1 = "Mnemo" Then
            Elem = Trim(Microsoft.VisualBasic.Left(A, 50))
        End If

        If Colonna1 = "Sesso" Then
            ' Only the first character is kept, so MALE is saved as M.
            Elem = Trim(Microsoft.VisualBasic.Left(A, 1))
        End If

        If Colonna1 = "Badge" Then
            Elem = Trim(Microsoft.VisualBasic.Left(A, 20))
        End If

        If Colonna1 = "Sito" Then
            Elem = Trim(Microsoft.VisualBasic.Left(A, 255))
        End If

        If Colonna1 = "ID_Card" Then
            Elem = Trim(Microsoft.VisualBasic.Left(A, 20))
        End If

        If Colonna1 = "ID_NSSF" Then
            Elem = Trim(Microsoft.VisualBasic.Left(A, 20))
        End If

        If Colonna1 = "ID_WHI" Then
            Elem = Trim(Microsoft.VisualBasic.Left(A, 20))
        End If


        ' Only the edited column is selected, so Fields(0) is always the column being saved. From
        ' here an error shows its message, drops the pending change and puts the previous value
        ' back in the cell. The grid keeps showing the
        ' text as typed, while the database holds the cut and trimmed value until the next reload.
        On Error GoTo Errore_Update_colonne
        With rrcd1
            ' The grid column's name becomes the field name in the query, so each grid column name
            ' must match a contatti field exactly.
            sql = "Select  " & Colonna1 & " from Contatti"
            sql = sql & vbCrLf & "where IdContatto = " & Id_Fornitore
            ' Keyset cursor with pessimistic locking, so the single field can be changed and
            ' written back through Update.
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If IsDBNull(Elem) Then
                Elem = ""
            End If
            ' If the id matches no row, the recordset is empty, and setting Fields(0) raises an
            ' error that goes to Errore_Update_colonne.
            .Fields(0).Value = Elem
            .Update()
            .Close()
        End With
        Id_Fornitore = 0

        A = ""
        '---------------------------------------------------------------------------------------
        'Posiziona il focus un una determinata riga del Dataset per aggiornarlo
        '---------------------------------------------------------------------------------------
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index
        Id_Fornitore = 0

        A = ""
        SalvaValore = ""
        Exit Sub
Errore_Update_colonne:
        MsgBox(Err.Description)
        ' On Error GoTo -1 ends the active error handler. Without it, the On Error Resume Next
        ' below would not take effect, and an error from CancelUpdate or Close would leave the
        ' method.
        On Error GoTo -1
        On Error Resume Next
        rrcd1.CancelUpdate()
        rrcd1.Close()
        ' The cell shows the value it had before the edit again.
        DataGrid1.Rows(PosDgv1).Cells(Colonna1).Value = SalvaValore
        SalvaValore = ""
        Id_Fornitore = 0
    End Sub
    ''' <summary>
    ''' Conversion and format errors raised by the grid are absorbed here. ThrowException False
    ''' stops the grid from throwing them, so bad input in a typed cell does not stop the form.
    ''' </summary>
    Private Sub DataGrid1_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGrid1.DataError
        Dim Stringa1 As String = e.ToString
        e.ThrowException = False
    End Sub
    ''' <summary>
    ''' Works only after Id_Fornitore has been set, for example by double-clicking a row; a saved or
    ''' refused cell edit sets it back to 0.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        '---------------------------------------------------------------------------------------------------------------------------------------------------------
        'Pulsante Modifica
        'Apre la scheda anagrafica associata al contatto selezionato al fine di modificarne i dati
        '---------------------------------------------------------------------------------------------------------------------------------------------------------
        '---------------------------------------------------------------------------------------
        'Se l'idContatto non è valorizzato esce
        '---------------------------------------------------------------------------------------
        If IsNt(Id_Fornitore) Then
            Exit Sub
        End If
        Cursor = System.Windows.Forms.Cursors.AppStarting
        LoadForm("anagrafica", True)
        Me.Hide()
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        '---------------------------------------------------------------------------------------------------------------------------------------------------------
        'Pulsante Inserisci
        'Apre il form delle anagrafiche al fine di Inserire un nuovo contatto
        '---------------------------------------------------------------------------------------------------------------------------------------------------------
        Id_Fornitore = 0
        Id_Cliente = 0
        LoadForm("anagrafica", True)
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Clears DataCombo1, DataCombo2, PIva and Nome and their ids. DataCombo3, C_Sede and the three
    ''' check boxes keep their state, so those filters stay active in the reload.
    ''' </summary>
    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        '---------------------------------------------------------------------------------------------------------------------------------------------------------
        'Pulsante Reset Filtro
        'Azzera i filtri e carica la datagrid con l'insieme di tutti i contatti
        '---------------------------------------------------------------------------------------------------------------------------------------------------------
        Cursor = System.Windows.Forms.Cursors.AppStarting
        DataCombo1.Text = ""
        DataCombo2.Text = ""
        PIva.Text = ""
        C_Stato = 0
        C_Tipoanagrafica = 0
        Nome.Text = ""
        Ridimensiona()
        Cursor = System.Windows.Forms.Cursors.Default
        ' Focus goes back to the name box, ready for a new search.
        Nome.Focus()
    End Sub
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        '---------------------------------------------------------------------------------------------------------------------------------------------------------
        'Pulsante di uscita dalla maschera
        '---------------------------------------------------------------------------------------------------------------------------------------------------------
        Me.Close()
    End Sub
    ''' <summary>
    ''' Same check on Id_Fornitore as Command1, but opens Anagrafica_Nato.
    ''' </summary>
    Private Sub Command5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command5.Click
        '---------------------------------------------------------------------------------------------------------------------------------------------------------
        'Pulsante Nati a...
        'Apre la scheda associata al contatto selezionato al fine di modificarne i dati
        '---------------------------------------------------------------------------------------------------------------------------------------------------------
        If IsNt(Id_Fornitore) Then
            Exit Sub
        End If
        Cursor = System.Windows.Forms.Cursors.AppStarting
        LoadForm("Anagrafica_Nato", True)
        Me.Hide()
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    ''' <summary>
    ''' A committed selection becomes the type filter and reloads the grid at once; the Nothing
    ''' check skips commits that leave no item selected.
    ''' </summary>
    Private Sub DataCombo1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo1.SelectionChangeCommitted
        If DataCombo1.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_Tipoanagrafica = CInt(DataCombo1.SelectedValue)
        ' The box is set to the shown item's text, so it displays the chosen name rather than
        ' partly typed text.
        DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)
        Cursor = System.Windows.Forms.Cursors.AppStarting
        Ridimensiona()
        Nome.Focus()
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    ''' <summary>
    ''' Selecting all text on entry lets typing replace the previous name.
    ''' </summary>
    Private Sub DataCombo1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo1.Enter
        '------------------------------------------------------------------------------------------------------------------------------------------
        'Su Evento Enter nella DataCombo1 setta tutto il testo presente nella casella
        'come stringa selezionata
        '------------------------------------------------------------------------------------------------------------------------------------------
        DataCombo1.Select(0, Len(DataCombo1.Text))
    End Sub
    ''' <summary>
    ''' Only C_Stato changes here; the reload applies it together with every other active filter.
    ''' </summary>
    Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted
        '--------------------------------------------------------------------------------------------------------------------------------------------------
        'Su evento Selection Change Commited nella DataCombo2
        'il contenuto delle altre combo si filtra in base al valore selezionato.
        'La Datagrid viene riaggiornata con le anagrafiche che soddisfano le condizioni
        'create dai filtri attivi.
        '--------------------------------------------------------------------------------------------------------------------------------------------------
        If DataCombo2.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_Stato = CInt(DataCombo2.SelectedValue)
        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
        Ridimensiona()
    End Sub
    ''' <summary>
    ''' The selected value becomes the branch filter C_Sede, then the grid reloads with all active
    ''' filters.
    ''' </summary>
    Private Sub DataCombo3_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo3.SelectionChangeCommitted
        '--------------------------------------------------------------------------------------------------------------------------------------------------
        'Su evento Selection Change Commited nella DataCombo3
        'il contenuto delle altre combo si filtra in base al valore selezionato.
        'La Datagrid viene riaggiornata con le anagrafiche che soddisfano le condizioni
        'create dai filtri attivi.
        '--------------------------------------------------------------------------------------------------------------------------------------------------
        If DataCombo3.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_Sede = CInt(DataCombo3.SelectedValue)
        DataCombo3.Text = DataCombo3.GetItemText(DataCombo3.SelectedItem)
        Ridimensiona()
    End Sub
    ''' <summary>
    ''' Enter (13) reruns the search with all current filters. KeyChar is set back to the same
    ''' character, so every key still reaches the box.
    ''' </summary>
    Private Sub Nome_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Nome.KeyPress
        '--------------------------------------------------------------------------------------------------------------------------------------------------
        'Sull'evento KeyPress nella TextBox
        'Se l'utente preme invio all'interno della TextBox di ricerca per nome, la funzione
        'Riaggiorna la tabella secondo i filtri impostati
        '--------------------------------------------------------------------------------------------------------------------------------------------------
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            Ridimensiona()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Same handling as the name box: Enter reruns the search, including the PartitaIva and
    ''' Codicefiscale filter built from this text.
    ''' </summary>
    Private Sub PIva_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles PIva.KeyPress
        '--------------------------------------------------------------------------------------------------------------------------------------------------
        'Sull'evento KeyPress nella TextBox
        'Se l'utente preme invio all'interno della TextBox di ricerca per partita iva, la funzione
        'Riaggiorna la tabella secondo i filtri impostati
        '--------------------------------------------------------------------------------------------------------------------------------------------------
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            Ridimensiona()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Delete only clears the filter; the grid keeps its rows until the next reload.
    ''' </summary>
    Private Sub DataCombo1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo1.KeyUp
        '------------------------------------------------------------------------------------------------------------------------------------------
        'Su Evento KeyUp della ComboBox 1, se l'utente eseguendo l'accesso nella casella con letture vede che
        'non esistono caratteri uguali a quelle inserire, puo premere il pulsante Canc che svuota il contenuto della combo
        'ed assegna 0 alla relativa variabile.
        '---------------------------------------------------------------------------------------------------------------
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete Then
            C_Tipoanagrafica = 0
            DataCombo1.Text = ""
            Exit Sub
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' As in DataCombo1: clearing C_Stato takes effect only at the next reload.
    ''' </summary>
    Private Sub DataCombo2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo2.KeyUp
        '------------------------------------------------------------------------------------------------------------------------------------------
        'Su Evento KeyUp della ComboBox 2, se l'utente eseguendo l'accesso nella casella con lettere vede che
        'non esistono caratteri uguali a quelli inseriti, puo premere il pulsante Canc che svuota il contenuto della combo
        'ed associa 0 alla relativa variabile.
        '---------------------------------------------------------------------------------------------------------------
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete Then
            C_Stato = 0
            DataCombo2.Text = ""
            Exit Sub
        Else
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' As in DataCombo1: clearing C_Sede takes effect only at the next reload.
    ''' </summary>
    Private Sub DataCombo3_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo3.KeyUp
        '------------------------------------------------------------------------------------------------------------------------------------------
        'Su Evento KeyUp della ComboBox 3, se l'utente eseguendo l'accesso nella casella con lettere vede che
        'non esistono caratteri uguali a quelle inserite, puo premere il pulsante Canc che svuota il contenuto della combo
        'ed associa 0 alla relativa variabile.
        '---------------------------------------------------------------------------------------------------------------
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete Then
            C_Sede = 0
            DataCombo3.Text = ""
            Exit Sub
        Else
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Grid shortcuts change the Sel flag in bulk and then reload. Ctrl+D and Ctrl+X clear it;
    ''' Ctrl+Z sets it on the contacts matching the current filters. Sel drives both the Filtered
    ''' check box and the export in Button5.
    ''' </summary>
    Private Sub DataGrid1_KeyUp(sender As Object, e As KeyEventArgs) Handles DataGrid1.KeyUp
        '-----------------------------------------------------------------------------------------------------------------------------------------------------------
        'Inserisce un filtro per la riga corrente del ricetto per selezionarne 
        'Le anagrafiche.
        '-----------------------------------------------------------------------------------------------------------------------------------------------------------
        On Error Resume Next
        If IsNt(DataGrid1.Rows.Count) Then
            Exit Sub
        End If
        ' Position is saved before any shortcut, so the reload keeps the view.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        If e.KeyCode = Keys.D And e.Control = True Then
            ' With no where clause, this clears Sel on every contact in the table, not only the
            ' rows shown.
            sql = "Update contatti Set sel =0 "
            cn.Execute(sql)
            Ridimensiona()
        End If
        ' Ctrl+X does the same as Ctrl+D.
        If e.KeyCode = Keys.X And e.Control = True Then
            sql = "Update contatti Set sel =0 "
            cn.Execute(sql)
            Ridimensiona()
        End If
        ' Repeats the filters of Ridimensiona in a single UPDATE, using plain field names because
        ' the table has no alias here. The Filtered check box has no counterpart, so its OR branch
        ' does not widen the set of rows marked.
        If e.Control = True And e.KeyCode = Keys.Z Then
            sql = "Update contatti Set sel =1"
            If IsNt(C_Tipoanagrafica) = False Then
                ' The type filter is the first clause, so it opens the where directly, without
                ' parentheses.
                sql = sql & vbCrLf & " where IdTipoAnagrafica=" & C_Tipoanagrafica
            End If
            If Check2.CheckState = 1 Then
                If InStr(1, sql, "where") <> 0 Then
                    sql = sql & vbCrLf & " and ("
                Else
                    sql = sql & vbCrLf & " where ("
                End If
                sql = sql & vbCrLf & "  DataScaContr is Null OR Not Chiuso =1)"
            End If
            If IsNt(C_Sede) = False Then
                If InStr(1, sql, "where") <> 0 Then
                    sql = sql & vbCrLf & " and ("
                Else
                    sql = sql & vbCrLf & " where ("
                End If
                On Error Resume Next
                sql = sql & vbCrLf & "  idsede = " & C_Sede
                sql = sql & vbCrLf & ")"
            End If
            If IsNt(Nome.Text) = False Then
                If InStr(1, sql, "where") <> 0 Then
                    sql = sql & vbCrLf & " and ("
                Else
                    sql = sql & vbCrLf & " where ("
                End If
                On Error Resume Next
                ' Unlike in Ridimensiona, the box itself receives the output of Apostrofo. After
                ' Ctrl+Z the search box shows the converted text, and the next search starts from
                ' it.
                Nome.Text = Apostrofo(Nome.Text)
                sql = sql & vbCrLf & "  NomeSocietà like '%" & Controlla_Likestringa(Nome.Text) & "%'"
                sql = sql & vbCrLf & "  or badge like '%" & Controlla_Likestringa(Nome.Text) & "%'"
                sql = sql & vbCrLf & "  or IndirizzoPostaElettronica like '%" & Controlla_Likestringa(Nome.Text) & "%'"
                sql = sql & vbCrLf & ")"
            End If
            If IsNt(PIva.Text) = False Then
                If InStr(1, sql, "where") <> 0 Then
                    sql = sql & vbCrLf & " and ("
                Else
                    sql = sql & vbCrLf & " where ("
                End If
                sql = sql & vbCrLf & "  (PartitaIva like '%" & Controlla_Likestringa(Apostrofo(PIva.Text)) & "%' or Codicefiscale like '%" & Controlla_Likestringa(Apostrofo(PIva.Text)) & "%'))"
            End If
            If IsNt(C_Stato) = False Then
                If InStr(1, sql, "where") <> 0 Then
                    sql = sql & vbCrLf & " and "
                Else
                    sql = sql & vbCrLf & " where "
                End If
                ' Joined without parentheses, unlike the country filter in Ridimensiona.
                sql = sql & vbCrLf & "  idstato =" & C_Stato
            End If
            If CheckDoubled.CheckState = 1 Then
                If InStr(1, sql, "where") <> 0 Then
                    sql = sql & vbCrLf & " and "
                Else
                    sql = sql & vbCrLf & " where "
                End If
                ' The correlated count refers to the outer table by its name Contatti, since the
                ' UPDATE has no alias.
                sql = sql & vbCrLf & " (SELECT Count(nomesocietà) from Contatti C1 where nomesocietà=Contatti.nomesocietà) > 1"
            End If
            ' The update runs first, then the reload shows the new Sel values.
            cn.Execute(sql)
            Ridimensiona()
        End If
    End Sub

    ''' <summary>
    ''' Opens the merge form and hides this one, so the search state is kept.
    ''' </summary>
    Private Sub Command6_Click(sender As Object, e As EventArgs) Handles Command6.Click
        '-----------------------------------------------------------------------------------------------------------------------------------------------------------
        'Consente di caricare la maschera Anagrafiche Unisci
        '-----------------------------------------------------------------------------------------------------------------------------------------------------------
        LoadForm("anagrafica_unisci", True)
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Fills ExpContatti.xlsx from NomeFolderTemp. Sheet Filtri gets lookup lists, and sheet
    ''' ExpForm gets the contacts marked with Sel. After the file is saved, Sel is cleared on every
    ''' contact.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        '-----------------------------------------------------------------------------------------------------------------------------------------------
        'Click sul bottone Exp2
        '-----------------------------------------------------------------------------------------------------------------------------------------------
        GetExcel(NomeFolderTemp & "\" & "ExpContatti" & ".xlsx")
        MyXl.Application.Visible = True
        FocusSheet("Filtri")
        ' Countries with their branches go to Filtri starting at A2. The left join keeps a country
        ' that has no branch, with an empty Città.
        sql = "SELECT "
        sql = sql & vbCrLf & " stati.DescStato"
        sql = sql & vbCrLf & " , stati.IdNazionaleStato"
        sql = sql & vbCrLf & " , E.Città"
        sql = sql & vbCrLf & " FROM         stati "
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
        ' Contact type names go to column D of the same sheet, beside the country list.
        ExportRsetInXls("D2", sql)
        '---------------------------------------------------------------------------------------
        'Crea e popola il foglio Export Anagrafiche (Excel).xlsx 
        '---------------------------------------------------------------------------------------
        FocusSheet("ExpForm")
        MyXl.Application.Cells(1, 1).Font.Bold = True
        sql = " SELECT"
        sql = sql & vbCrLf & "       stati.DescStato"
        sql = sql & vbCrLf & "       , stati.IdNazionaleStato"
        ' An empty string keeps the third column of the exported rows blank.
        sql = sql & vbCrLf & "       , ''"
        sql = sql & vbCrLf & "       , tipoanagrafica.TipoAnagrafe"
        sql = sql & vbCrLf & "       , E.Città"
        ' Chiuso is written as Y for closed contacts and left empty otherwise.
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
        ' Inner joins leave out any marked contact with no matching state, type or branch, unlike
        ' the left joins the grid uses.
        sql = sql & vbCrLf & "              INNER JOIN         stati ON C.IdStato = stati.IdStato "
        sql = sql & vbCrLf & "              INNER JOIN         tipoanagrafica ON C.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica"
        sql = sql & vbCrLf & "              INNER JOIN         Elencosedi E ON C.Idsede = E.IdSede"
        ' Only contacts with Sel = 1 are exported, marked by clicking the Sel column or with
        ' Ctrl+Z.
        sql = sql & vbCrLf & " WHERE    Sel=1"
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & "  C.NomeSocietà"
        sql = sql & vbCrLf & " , C.Badge"
        sql = sql & vbCrLf & " , stati.DescStato"
        sql = sql & vbCrLf & " , stati.IdNazionaleStato"
        sql = sql & vbCrLf & " , C.Città"
        ExportRsetInXls("A2", sql)
        Stringa = "A2:P" & N_RigheRset + 4
        xlSheet.Cells.Select()
        ' The fixed width and height are followed by AutoFit on every column and row, which sizes
        ' them to their content.
        xlSheet.Cells.ColumnWidth = 100.4
        xlSheet.Cells.RowHeight = 14.4

        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()
        xlSheet.Columns("A:A").Select()
        ' Saving happens before Sel is cleared, so the marked rows are already in the workbook.
        SalvaXls("ElencoContatti")
        ' Clears Sel on every contact, so the next export starts with nothing marked. The grid is
        ' not reloaded here, so its Sel column shows the old marks until the next reload.
        sql = "UPDATE Contatti  SET Sel =0"
        cn.Execute(sql)
    End Sub

    ''' <summary>
    ''' Toggling Filtered adds or removes the OR branch that brings in rows with Sel = 1.
    ''' </summary>
    Private Sub CheckFiltered_Click(sender As Object, e As EventArgs) Handles CheckFiltered.Click
        Ridimensiona()
    End Sub

    ''' <summary>
    ''' Toggling Doubled adds or removes the duplicate-name filter.
    ''' </summary>
    Private Sub CheckDoubled_Click(sender As Object, e As EventArgs) Handles CheckDoubled.Click
        Ridimensiona()
    End Sub

    ''' <summary>
    ''' Reachable only when Identificasede.V_vellalor is True, since Load hides the button
    ''' otherwise. Both ids are cleared before the form opens.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Id_Fornitore = 0
        Id_Cliente = 0
        LoadForm("AnagraficaRipristina", True)
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Exports what the grid shows by copying it through the clipboard into ExpForm.xlsx.
    ''' </summary>
    Private Sub Command8_Click(sender As Object, e As EventArgs) Handles Command8.Click
        '------------------------------------------------------------------------------------------------------------------------------------------
        'Click su bottone Datagrid
        'Esporta la datagrid in ExpForm.xlsx
        '------------------------------------------------------------------------------------------------------------------------------------------
        On Error Resume Next
        ' Reopens the last grid query through rrcd1 and reads its record count; errors here are
        ' skipped.
        With rrcd1
            .Open(StringaExportDataGrid1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            .MoveLast()
            Dim n_rec As Integer = .RecordCount
            .Close()
        End With
        ' The workbook is opened before the grid is copied; from the next line on, failures show a
        ' message.
        GetExcel(NomeFolderTemp & "\" & "ExpForm.xlsx")
        On Error GoTo Errore_Command8
        MyXl.Application.Visible = True
        FocusSheet("ExpForm")
        DataGrid1.SelectAll()
        ' SelectAll followed by GetClipboardContent puts the grid's cells on the system clipboard,
        ' replacing whatever was there.
        Clipboard.SetDataObject(DataGrid1.GetClipboardContent())
        xlSheet("A1").Activate()
        xlSheet.Paste()
        xlSheet.Cells.Select()
        xlSheet.Cells.RowHeight = 14.4
        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()
        xlSheet.Columns("A:A").Select()
        ' Deletes column A of the sheet after the paste, shifting the remaining columns left.
        MyXl.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToLeft)
        ' The workbook is saved under the form's Name.
        SalvaXls(Me.Name)
        Exit Sub

' Each failing step shows its message, and the export goes on with the next one.
Errore_Command8:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Check2 toggles the filter on DataScaContr and Chiuso, and the grid reloads at once.
    ''' </summary>
    Private Sub Check2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check2.Click
        '------------------------------------------------------------------------------------------------------------------------------------------
        'Click su check2
        '------------------------------------------------------------------------------------------------------------------------------------------
        Ridimensiona()
    End Sub
    ''' <summary>
    ''' Sets captions for the language in Id_LinguaClient. EN, ES, PO and FR have their own texts,
    ''' and any other code gets the Italian ones. Two separate Select blocks run one after the
    ''' other.
    ''' </summary>
    Private Sub TraduciFormRic_anagrafica()
        '----------------------------------------------------------------------------------------------
        'Traduzione Form - 12/03/2020
        '----------------------------------------------------------------------------------------------
        On Error Resume Next
        Select Case Id_LinguaClient
            '-------------------------------------------------------------------------------------------------------------------------------------------------------------
            'Label Lingua Inglese
            '-------------------------------------------------------------------------------------------------------------------------------------------------------------
            Case Is = "EN"
                '--------------------------------------------------------------------------------------------------------
                Label5.Text = "Doubled"
                Label7.Text = "Filtered"
                Button5.Text = "Sel. for Import"
                Label23.Text = "Not Locked"
                '-------------------------------
            Case Is = "ES"
                '--------------------------------------------------------------------------------------------------------
                Label5.Text = "Duplicada"
                Label7.Text = "Filtrado"
                Button5.Text = "Sel. para importar"
                Label23.Text = "Desbloqueado"
                '--------------------------------------------------------------------------------------------------------------------------------------------------------------
            Case Is = "PO"
                '--------------------------------------------------------------------------------------------------------
                Label5.Text = "Duplicado"
                Label7.Text = "Filtrado"
                Button5.Text = "Sel.Para importação"
                Label23.Text = "Desbloqueado"
                '------------------------------------------------------------------------
                '-----------------------------------------------------------------------------------------------------------------------------------------------------------
            Case Is = "FR"
                '--------------------------------------------------------------------------------------------------------
                Label5.Text = "Doblé"
                Label7.Text = "Filtré"
                Button5.Text = "Sél.pour import."
                Label23.Text = "Débloqué"
                '-------------------------------
            Case Else
                '-------------------------------------------------
                Label5.Text = "Duplicati"
                Label7.Text = "Filtrati"
                Button5.Text = "Sel. X Import"
                Label23.Text = "Solo Attivi"
                '-------------------------------
        End Select
        '------------------------------------------------------------------------------------------------------------------------------------------------------------------
        'Select case per assegnare le etichette dei pulsanti in base all'attributo Caption
        'del pulsante per la lingua selezionata
        '------------------------------------------------------------------------------------------------------------------------------------------------------------------
        Select Case Id_LinguaClient
            ' Label23 is set again in this block for every language, so the text set here replaces
            ' the one from the block above.
            Case Is = "EN"
                Button1.Text = "Restore Names"
                Command1.Text = "Edit data"
                Command3.Text = "Reset filter"
                Command5.Text = "Birth"
                Command6.Text = "Merge"
                Label1.Text = "Find String"
                Label2.Text = "Contract Kind"
                Label21.Text = "Find Deb/Creditor"
                Label23.Text = "Unlocked"
                Label3.Text = "VAT/Tin Number"
                Label4.Text = "Branch"
                Label6.Text = "Country"
            Case Is = "ES"
                Button1.Text = "Restaurar Nombre"
                Command1.Text = "Modificar los datos"
                Command3.Text = "Reajusta filtro"
                Command5.Text = "Nacimiento"
                Command6.Text = "Unir"
                Label1.Text = "Búsqueda un valor"
                Label2.Text = "Tipo contrato"
                Label21.Text = "Búsque da Registro"
                Label23.Text = "Sólo activos"
                Label3.Text = "Núm. IVA/Número Estaño"
                Label4.Text = "ID Rama"
                Label6.Text = "Pays"
            Case Is = "PO"
                Button1.Text = "Restaurar Nome"
                Command1.Text = "Dados incorretos"
                Command3.Text = "Filtro de reset"
                Command5.Text = "Nascimento"
                Command6.Text = "Mesclar"
                Label1.Text = "Pesquisar"
                Label2.Text = "Tipo contrato"
                Label21.Text = "Pesquisa Registro"
                Label23.Text = "Usado apenas"
                Label3.Text = "Vat/C.Fisc."
                Label4.Text = "Filial"
                Label6.Text = "Paìs"
            Case Is = "FR"
                Button1.Text = "Restaurer Nome"
                Command1.Text = "Données incorrectes"
                Command3.Text = "Initialiser filtre"
                Command5.Text = "Naissance"
                Command6.Text = "Fusionner"
                Label1.Text = "Recherche Chaîne"
                Label2.Text = "Type de contrat"
                Label21.Text = "Recherche registre"
                Label23.Text = "Uniquement utilisé"
                Label3.Text = "Vat/C.Fisc."
                Label4.Text = "Branche"
                Label6.Text = "Pays"
            Case Else
                Button1.Text = "Ripristina Nome"
                Command1.Text = "Correggi Dati"
                Command3.Text = "Azzera filtro"
                Command5.Text = "Nascita"
                Command6.Text = "Unisci"
                Label1.Text = "Cerca Stringa"
                Label2.Text = "Tipo contratto"
                Label21.Text = "Ricerca anagrafica"
                Label23.Text = "Solo attivi"
                Label3.Text = "P. Iva / C.Fisc."
                Label4.Text = "Id sede"
                Label6.Text = "Stato"
        End Select
    End Sub
End Class
