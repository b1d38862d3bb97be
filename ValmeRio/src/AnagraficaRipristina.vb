' Lists the rows kept in ContattiSalva in an editable, filterable grid and copies the rows the
' user marks back into Contatti. Ridimensiona does the central work. It builds the query from the
' combo filters held in C_Tipoanagrafica, C_Stato and C_Sede, the two search boxes and the check
' boxes. It then rebinds the grid and restores the scroll position and row saved in PosStart1 and
' PosDgv1. The grid handlers save that position and write a flag or an edited value straight to
' ContattiSalva; flag clicks and key commands then call Ridimensiona. RecuperaAnagrafica inserts
' the marked rows into Contatti with a zero id, removes them here and assigns new ids.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class AnagraficaRipristina
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Ridimensiona reassigns this from cs.CreateCommand on each reload, so the instance created
	''' here is replaced before it is used.
	''' </summary>
	Dim Command As New SqlClient.SqlCommand
	''' <summary>
	''' PosDgv1 is a grid row index and PosStart1 the index of the first displayed row. The handlers
	''' save both before a reload, and Ridimensiona applies them after the grid is rebound.
	''' </summary>
	Dim PosDgv1 As Integer
	Dim PosStart1 As Integer
	''' <summary>
	''' Holds the text of the last query Ridimensiona ran.
	''' </summary>
	Dim StringaExportDataGrid1 As String
	''' <summary>
	''' Holds the cell's value as it was when editing began, set in CellBeginEdit. CellEndEdit puts
	''' it back when a date is rejected or the save fails, then clears it.
	''' </summary>
	Dim SalvaValore As String
	''' <summary>
	''' These filter ids are taken from the combos' SelectedValue, and the Delete key handlers set
	''' them to 0 to clear the filter. Ridimensiona and the Ctrl+Z command add a condition for each
	''' one that IsNt does not treat as empty.
	''' </summary>
	Dim C_Stato As Double
	Dim C_Sede As Double
	Dim C_Tipoanagrafica As Double
	''' <summary>
	''' Id of the row being opened or saved. CellEndEdit reads it from the IdContatto cell and sets
	''' it back to 0 after each save.
	''' </summary>
	Dim C_Fornitore As Double

    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")

    ''' <summary>
    ''' Purges rows that were already restored, loads the grid once through Ridimensiona and then
    ''' fills the combos, so the type combo is built from ContattiSalva after the purge.
    ''' </summary>
    Private Sub AnagraficaRipristina_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Close_rrcd()
        ' From here on a failing statement is skipped, so a failed purge or combo load still lets
        ' the form open.
        On Error Resume Next
        ' Removes saved rows whose IdContatto is present again in Contatti, leaving only the rows
        ' still missing from it.
        sql = "DELETE FROM ContattiSalva"
        sql = sql & vbCrLf & "WHERE EXISTS (SELECT IdContatto from Contatti C WHERE IdContatto = ContattiSalva.IdContatto)"
        cn.Execute(sql)
        Call Ridimensiona()
        ' The type combo lists only types that occur in ContattiSalva, one entry per type because
        ' of the GROUP BY, sorted by name.
        sql = "SELECT"
        sql = sql & vbCrLf & "TA.IdTipoAnagrafica"
        sql = sql & vbCrLf & ", TA.TipoAnagrafe"
        sql = sql & vbCrLf & " From TipoAnagrafica TA "
        sql = sql & vbCrLf & "INNER JOIN ContattiSalva C On TA.IdTipoAnagrafica=C.IdTipoAnagrafica  "
        sql = sql & vbCrLf & "GROUP BY "
        sql = sql & vbCrLf & "TA.IdTipoAnagrafica"
        sql = sql & vbCrLf & ", TA.TipoAnagrafe"
        sql = sql & vbCrLf & "ORDER BY TA.TipoAnagrafe"
        CaricaCB(DataCombo1, sql, "TipoAnagrafe", "idTipoAnagrafica")
        On Error Resume Next
        ' The state combo lists every row of stati, showing descstato and returning idstato, which
        ' DataCombo2_SelectionChangeCommitted stores in C_Stato.
        CaricaCB(DataCombo2, "Select * FROM stati order by descstato", "descstato", "idstato")
        TraduciFormAnagraficaRipristina()
    End Sub
    Private Sub AnagraficaRipristina_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Effettuare qui le operazioni di chiusura del Form...
        On Error Resume Next
        Back_Form()
    End Sub
    Private Sub AnagraficaRipristina_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        On Error Resume Next
        Label21.Width = Me.Width
        ' Height is passed as 0, but BoundsSpecified leaves it out, so only X, Y and Width change
        ' and the title label keeps its height.
        Label21.SetBounds(0, 0, Me.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
        ' Fixed margins keep the grid inside the form: it is 25 pixels narrower than the form and
        ' ends 55 pixels above its bottom edge.
        DataGrid1.Width = Me.Width - 25
        DataGrid1.Height = Me.Height - DataGrid1.Top - 55
    End Sub
    ''' <summary>
    ''' Builds the SELECT from the current filters, loads it into Elenco and rebinds DataGrid1. It
    ''' then formats and sizes the columns and scrolls back to the saved row. Every handler that
    ''' changes data or filters calls it.
    ''' </summary>
    Private Sub Ridimensiona()
        On Error Resume Next
        ' The column order here fixes the grid indexes used below and in FormattaDatagrid and
        ' TraduciFormAnagraficaRipristina. Sel is 0, NomeSocietà 1, Badge 2, Il 11, descstato 12,
        ' Branch 13, Chiuso 14 and I_Proj 31, and IdContatto through idpagamento are 32 to 36.
        ' Inserting a column shifts all of these.
        sql = "Select "
        sql = sql & vbCrLf & "       C.Sel"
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
        sql = sql & vbCrLf & "       , elencosedi.città As Branch"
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
        sql = sql & vbCrLf & "      ,  IdContatto"
        sql = sql & vbCrLf & "       , C.IdStato"
        sql = sql & vbCrLf & "       , C.IdTipoAnagrafica"
        sql = sql & vbCrLf & "       , C.IdSede"
        sql = sql & vbCrLf & "       , C.idpagamento"
        sql = sql & vbCrLf & " from ContattiSalva As C "
        ' The left joins keep rows whose idstato or idsede has no match; descstato and Branch are
        ' then null for those rows.
        sql = sql & vbCrLf & " left join stati On C.idstato = stati.idstato"
        sql = sql & vbCrLf & "  left join elencosedi On C.idsede = elencosedi.idsede "
        '-----------
        If Not IsNt(C_Tipoanagrafica) Then
            If InStr(1, sql, "where") <> 0 Then
                sql = sql & vbCrLf & " And (("
            Else
                sql = sql & vbCrLf & " where (("
            End If
            sql = sql & vbCrLf & " C.IdTipoAnagrafica=" & C_Tipoanagrafica & ")"
            sql = sql & vbCrLf & " OR( C.Sel = 1 ))"
        End If
        ' When Check2 is checked, only rows with no DataScaContr or with Chiuso other than 1 are
        ' kept, plus the marked rows.
        If Check2.CheckState = 1 Then
            If InStr(1, sql, "where") <> 0 Then
                sql = sql & vbCrLf & " And (("
            Else
                sql = sql & vbCrLf & " where (("
            End If
            sql = sql & vbCrLf & "  DataScaContr Is Null Or Not Chiuso =1)"
            sql = sql & vbCrLf & " OR( C.Sel = 1 ))"
        End If
        If Not IsNt(C_Sede) Then
            If InStr(1, sql, "where") <> 0 Then
                sql = sql & vbCrLf & " And (("
            Else
                sql = sql & vbCrLf & " where (("
            End If
            On Error Resume Next
            sql = sql & vbCrLf & "  C.idsede = " & C_Sede
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " OR( C.Sel = 1 ))"
        End If


        ' The text in Nome is matched anywhere inside the name, the badge or the e-mail address,
        ' so one search string can hit any of the three columns.
        If Not IsNt(Nome.Text) Then
            If InStr(1, sql, "where") <> 0 Then
                sql = sql & vbCrLf & " And (("
            Else
                sql = sql & vbCrLf & " where (("
            End If
            On Error Resume Next
            ' Apostrofo's result is kept in NomeCerca, so Nome.Text keeps the text as typed and
            ' each reload processes it once.
            Dim NomeCerca As String = Apostrofo(Nome.Text)
            sql = sql & vbCrLf & "  C.NomeSocietà Like '%" & Controlla_Likestringa(NomeCerca) & "%'"
            sql = sql & vbCrLf & "  or C.badge like '%" & Controlla_Likestringa(NomeCerca) & "%'"
            sql = sql & vbCrLf & "  or C.IndirizzoPostaElettronica like '%" & Controlla_Likestringa(NomeCerca) & "%'"
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " OR( C.Sel = 1 ))"
        End If

        ' The PIva text is matched anywhere inside either PartitaIva or Codicefiscale.
        If Not IsNt(PIva.Text) Then
            If InStr(1, sql, "where") <> 0 Then
                sql = sql & vbCrLf & " and (("
            Else
                sql = sql & vbCrLf & " where (("
            End If
            sql = sql & vbCrLf & "  (C.PartitaIva like '%" & Controlla_Likestringa(Apostrofo(PIva.Text)) & "%' or C.Codicefiscale like '%" & Controlla_Likestringa(Apostrofo(PIva.Text)) & "%')"
            sql = sql & vbCrLf & " OR( C.Sel = 1 ))"
        End If

        ' Unlike the filters above, the state filter has no C.Sel exemption, so a marked row from
        ' another state is hidden while this filter is set.
        If Not IsNt(C_Stato) Then
            If InStr(1, sql, "where") <> 0 Then
                sql = sql & vbCrLf & " and ("
            Else
                sql = sql & vbCrLf & " where ("
            End If
            sql = sql & vbCrLf & "  C.idstato =" & C_Stato & ")"
        End If

        ' The correlated count keeps only names that occur more than once in ContattiSalva. Two
        ' rows named "Rossi" give a count of 2 and both show; a single row gives 1 and is dropped
        ' unless it is marked.
        If CheckDoubled.CheckState = 1 Then
            If InStr(1, sql, "where") <> 0 Then
                sql = sql & vbCrLf & " and ("
            Else
                sql = sql & vbCrLf & " where ("
            End If

            sql = sql & vbCrLf & " (SELECT Count(nomesocietà) from ContattiSalva C1 where nomesocietà=C.nomesocietà) > 1"

            sql = sql & vbCrLf & " OR ( C.Sel = 1 ))"
        End If
        ' Sel Desc puts the marked rows at the top, and the rest follow by name.
        sql = sql & vbCrLf & " order by C.Sel Desc, nomesocietà"
        ' From here an error shows its message and execution resumes at the next line, so one
        ' failed column setting does not stop the rest of the layout.
        On Error GoTo errore
        Apri_Cs()


        ' A fresh DataTable and a new command on cs are used on each reload, so the grid always
        ' shows what ContattiSalva holds at that moment.
        Elenco = New DataTable
        Command = cs.CreateCommand
        Command.CommandText = sql
        StringaExportDataGrid1 = Command.CommandText
        Elenco.Clear()
        Elenco.Load(Command.ExecuteReader())
        Command.Dispose()

        Me.DataGrid1.InitializeLifetimeService()
        ' The grid is bound through a BindingSource over Elenco. The grid itself is made editable
        ' here, and the per-column rules are set in FormattaDatagrid.
        Dim mBs As New BindingSource(Elenco, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = mBs
        If DataGrid1.DataSource IsNot Nothing Then
            ' Each header is wrapped in a DataGridViewAutoFilterColumnHeaderCell built around the
            ' existing header cell, and the cell text is given a 10.2 pixel font.
            For Each column As DataGridViewColumn In DataGrid1.Columns
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid1.RowTemplate.ReadOnly = False
        Me.DataGrid1.RowTemplate.Height = 19

        ' cs and the command are closed once the reader's data sits in Elenco, which the grid
        ' keeps using.
        Cs_close(cs, Command)
        Call FormattaDatagrid()

        ' Widths and alignment are set by index, so they follow the SELECT order. Columns 0, 14
        ' and 31 hold the Sel, Chiuso and I_Proj flags and are centred.
        DataGrid1.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGrid1.Columns(0).Width = 50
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
        DataGrid1.Columns(14).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGrid1.Columns(15).Width = 40
        DataGrid1.Columns(16).Width = 120
        DataGrid1.Columns(17).Width = 100
        DataGrid1.Columns(18).Width = 100
        DataGrid1.Columns(19).Width = 70
        DataGrid1.Columns(20).Width = 70
        DataGrid1.Columns(21).Width = 50
        DataGrid1.Columns(22).Width = 80
        DataGrid1.Columns(23).Width = 150
        DataGrid1.Columns(24).Width = 150
        DataGrid1.Columns(25).Width = 120
        DataGrid1.Columns(26).Width = 150
        DataGrid1.Columns(27).Width = 150
        DataGrid1.Columns(28).Width = 150
        DataGrid1.Columns(29).Width = 100
        DataGrid1.Columns(30).Width = 100
        DataGrid1.Columns(31).Width = 50
        DataGrid1.Columns(31).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        ' Columns 32 to 36 carry IdContatto and the other ids. They stay in the grid, hidden,
        ' because the handlers read IdContatto from each row by name.
        DataGrid1.Columns(32).Visible = False
        DataGrid1.Columns(33).Visible = False
        DataGrid1.Columns(34).Visible = False
        DataGrid1.Columns(35).Visible = False
        DataGrid1.Columns(36).Visible = False
        ' Restoring the position can fail, for example when the reload returns fewer rows than
        ' PosDgv1, or none at all. Errors are skipped from here so the form stays usable.
        On Error Resume Next
        ' Clears the selection the grid gives to the first row after binding.
        DataGrid1.Rows(0).Selected = False

        ' Scrolls back to PosStart1 and selects the row at index PosDgv1. Marked rows sort first,
        ' so marking a row can move it, and the selection then stays on the saved index rather
        ' than on the same record.
        If Not IsNt(PosDgv1) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If


        ' Headers are set again after each rebind so the grid shows the translated titles.
        TraduciFormAnagraficaRipristina()
        Exit Sub
errore:
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Colours and read-only state are set by column index, matching the SELECT order in
    ''' Ridimensiona.
    ''' </summary>
    Private Sub FormattaDatagrid()
        On Error Resume Next
        With DataGrid1
            ' Every column starts light yellow. The ranges 0–1, 3–11 and 14–32 are then turned
            ' white, which leaves Badge (2), descstato (12), Branch (13) and the columns from 33
            ' on yellow.
            For i = 0 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next i
            For i = 0 To 1
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next i
            For i = 3 To 11
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next i
            For i = 14 To 32
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next i
        End With
        ' The grid-level ReadOnly must be False; otherwise it would override the per-column
        ' settings below and no cell could be edited.
        DataGrid1.ReadOnly = False
        With DataGrid1
            ' All columns start read-only, and then 0–1, 4–11 and 14–32 are opened for editing,
            ' while 2–3, 12–13 and 33 onward stay read-only. The last range runs to ColumnCount,
            ' so columns added at the end of the SELECT stay read-only.
            For i = 0 To .ColumnCount - 1
                .Columns(i).ReadOnly = True
            Next i
            For i = 0 To 1
                .Columns(i).ReadOnly = False
            Next i
            For i = 2 To 3
                .Columns(i).ReadOnly = True
            Next i
            For i = 4 To 11
                .Columns(i).ReadOnly = False
            Next i
            For i = 12 To 13
                .Columns(i).ReadOnly = True
            Next i
            For i = 14 To 32
                .Columns(i).ReadOnly = False
            Next i
            For i = 33 To .ColumnCount - 1
                .Columns(i).ReadOnly = True
            Next i

        End With

    End Sub


	''' <summary>
	''' A single click starts editing in the text columns, with the text selected. On the Sel,
	''' Chiuso and I_Proj columns it stores a new flag value in the database, and clicks on any
	''' other column are ignored.
	''' </summary>
	Private Sub DataGrid1_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGrid1.CellMouseClick
        On Error Resume Next
        ' Header clicks (RowIndex -1) and rows without an IdContatto, such as an empty new row,
        ' are ignored.
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        If e.RowIndex < 0 Then Exit Sub
        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idContatto").Value) Then Exit Sub
        Dim C1 As String = DataGrid1.Columns(e.ColumnIndex).Name
        Dim scelta As Integer
        Select Case C1
            Case "NomeSocietà"
                DataGrid1.BeginEdit(True)
                Exit Sub
            Case "Indirizzo"
                DataGrid1.BeginEdit(True)
                Exit Sub
            Case "Città"
                DataGrid1.BeginEdit(True)
                Exit Sub
            Case "StatoOProvincia"
                DataGrid1.BeginEdit(True)
                Exit Sub
            Case "CAP"
                DataGrid1.BeginEdit(True)
                Exit Sub
            Case "Codicefiscale"
                DataGrid1.BeginEdit(True)
                Exit Sub
            Case "PartitaIva"
                DataGrid1.BeginEdit(True)
                Exit Sub
            Case "Natoa"
                DataGrid1.BeginEdit(True)
                Exit Sub
            Case "ProvinciaNascita"
                DataGrid1.BeginEdit(True)
                Exit Sub
            Case "Il"
                DataGrid1.BeginEdit(True)
                Exit Sub
            Case "Sesso"
                DataGrid1.BeginEdit(True)
                Exit Sub
            Case "TelefonoUfficio"
                DataGrid1.BeginEdit(True)
                Exit Sub
            Case "NumeroFax"
                DataGrid1.BeginEdit(True)
                Exit Sub
            Case "IndirizzoPostaElettronica"
                DataGrid1.BeginEdit(True)
                Exit Sub
            Case "ABI"
                DataGrid1.BeginEdit(True)
                Exit Sub
            Case "CAB"
                DataGrid1.BeginEdit(True)
                Exit Sub
            Case "CCORRENTE"
                DataGrid1.BeginEdit(True)
                Exit Sub
            Case "cin"
                DataGrid1.BeginEdit(True)
                Exit Sub
            Case "Iban"
                DataGrid1.BeginEdit(True)
                Exit Sub
            Case "Bic"
                DataGrid1.BeginEdit(True)
                Exit Sub
            Case "Banca"
                DataGrid1.BeginEdit(True)
                Exit Sub
            Case "Intestatario"
                DataGrid1.BeginEdit(True)
                Exit Sub
            Case "Mnemo"
                DataGrid1.BeginEdit(True)
                Exit Sub
            Case "ID_Card"
                DataGrid1.BeginEdit(True)
                Exit Sub
            Case "ID_NSSF"
                DataGrid1.BeginEdit(True)
                Exit Sub
            Case "ID_WHI"
                DataGrid1.BeginEdit(True)
                Exit Sub
            ' The three flag columns fall through to the update below.
            Case "Sel", "Chiuso", "I_Proj"
                'OK si entra
            Case Else
                Exit Sub
        End Select

        ' The value from ControllaCheckCell for the clicked column is negated and written into
        ' that column for the current row's idcontatto. The position is saved first so that
        ' Ridimensiona can return to it after the reload at the end.
        scelta = ControllaCheckCell(DataGrid1, e.ColumnIndex)
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        scelta = scelta * -1
        If C1 = "Sel" Then
            sql = "update ContattiSalva Set Sel= " & scelta
            sql = sql & vbCrLf & " where  idcontatto=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idcontatto").Value
            EseguiSqlComm(sql)
        End If

        If C1 = "Chiuso" Then
            sql = "update ContattiSalva Set Chiuso= " & scelta
            sql = sql & vbCrLf & " where  idcontatto=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idcontatto").Value
            EseguiSqlComm(sql)
        End If

        On Error Resume Next
        If C1 = "I_Proj" Then
            sql = "update ContattiSalva Set I_Proj= " & scelta
            sql = sql & vbCrLf & " where  idcontatto=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idcontatto").Value
            EseguiSqlComm(sql)
        End If

        ' The grid is rebuilt from the database, so the flag shown is the one just stored. A
        ' change to Sel can move the row, because marked rows sort first.
        Call Ridimensiona()


	End Sub


	''' <summary>
	''' Double-clicking a row that has an IdContatto saves the position and stores the row's id. It
	''' then opens the form named "anagrafica" through LoadForm and hides this one, with a busy
	''' cursor while the form loads.
	''' </summary>
	Private Sub DataGrid1_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        On Error Resume Next
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index

		If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdContatto").Value) Then
			C_Fornitore = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdContatto").Value
		End If
        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdContatto").Value) Then
            Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            C_Fornitore = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value
            LoadForm("anagrafica", True)
            Me.Hide()
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If
	End Sub
	''' <summary>
	''' Saves the position and the cell's value before editing, so CellEndEdit can restore that
	''' value.
	''' </summary>
	Private Sub DataGrid1_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles DataGrid1.CellBeginEdit
		Dim C1 As String
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        C1 = DataGrid1.Columns(e.ColumnIndex).Name
        On Error Resume Next
        ' A DBNull cell cannot be converted to String; the error is skipped and SalvaValore keeps
        ' whatever it held before.
        SalvaValore = DataGrid1.Rows(PosDgv1).Cells(C1).Value

    End Sub
    '
    Private Sub DataGrid1_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGrid1.CellEndEdit
        ' Writes the edited cell back to ContattiSalva for the row's IdContatto. The date column
        ' Il is validated and written with an UPDATE; the other text columns are cut to a maximum
        ' length and written through an ADODB recordset.
        Dim Lunghezza_stringa As Integer
        Dim ControlloValoreDaSalvare As Boolean
        Dim ColonnaOggetto As Integer
        Dim C1 As String
        Dim Cosa_Scrivo As String
        Dim StringaDaSalvare As String
        Dim ErroreSalvataggio As Boolean
        ' Nothing is saved for an empty grid or for a row without an IdContatto.
        If DataGrid1 Is Nothing Then Exit Sub
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idContatto").Value) Then Exit Sub
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        C1 = DataGrid1.Columns(e.ColumnIndex).Name
        ' Lookup columns, Badge and the three flag columns are not written here; the click handler
        ' stores the flags.
        If C1 = "descstato" Then Exit Sub
        If C1 = "Branch" Then Exit Sub
        If C1 = "Badge" Then Exit Sub
        If C1 = "Sel" Or C1 = "Chiuso" Or C1 = "I_Proj" Then Exit Sub
        ColonnaOggetto = e.ColumnIndex
        Cosa_Scrivo = ""
        ' A DBNull cell is treated as an empty string.
        If Not IsDBNull(DataGrid1.Rows(PosDgv1).Cells(C1).Value) Then Cosa_Scrivo = DataGrid1.Rows(PosDgv1).Cells(C1).Value
        C_Fornitore = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdContatto").Value
        ' For Il, a cleared cell gets its old value back and an empty text saves nothing. A
        ' non-empty value rejected by Formatta_data is replaced with the old one, so only an
        ' accepted date reaches the UPDATE.
        If C1 = "Il" Then
            If IsDBNull(DataGrid1.Rows(PosDgv1).Cells(C1).Value) Then
                DataGrid1.Rows(PosDgv1).Cells(C1).Value = SalvaValore
                SalvaValore = ""
                C_Fornitore = 0
                Exit Sub
            End If
            If IsNt(Cosa_Scrivo) Then
                PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
                PosDgv1 = 0
                PosDgv1 = DataGrid1.CurrentRow.Index
                SalvaValore = ""
                C_Fornitore = 0
                Exit Sub
            End If
            ' Formatta_data works on Val_Data and sets ControlloValoreDaSalvare. A False flag with
            ' a non-empty Val_Data counts as a rejected date.
            Val_Data = Cosa_Scrivo
            Formatta_data(Val_Data, ControlloValoreDaSalvare)
            If ControlloValoreDaSalvare = False And Not IsNt(Val_Data) Then
                DataGrid1.Rows(PosDgv1).Cells(ColonnaOggetto).Value = SalvaValore
                PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
                PosDgv1 = 0
                PosDgv1 = DataGrid1.CurrentRow.Index
                SalvaValore = ""
                C_Fornitore = 0
                Exit Sub
            End If

            sql = "Update ContattiSalva Set "
            ' The date's SQL text comes from StringaData applied to Val_Data, not from the raw
            ' cell text.
            sql = sql & vbCrLf & " IL = " & StringaData(Val_Data)
            sql = sql & vbCrLf & "where IdContatto = " & C_Fornitore
            cn.Execute(sql)
            C_Fornitore = 0
            Exit Sub
        Else
            ' Each column is cut to its maximum length and then trimmed. A 60-character
            ' NomeSocietà keeps its first 50, ProvinciaNascita keeps 2 characters and Sesso 1. A
            ' column without a line here is saved as an empty string, so a new editable column
            ' needs its own line.
            StringaDaSalvare = ""
            If C1 = "NomeSocietà" Then StringaDaSalvare = Trim(VB.Left(Cosa_Scrivo, 50))
            If C1 = "Indirizzo" Then StringaDaSalvare = Trim(VB.Left(Cosa_Scrivo, 255))
            If C1 = "Città" Then StringaDaSalvare = Trim(VB.Left(Cosa_Scrivo, 50))
            If C1 = "StatoOProvincia" Then StringaDaSalvare = Trim(VB.Left(Cosa_Scrivo, 20))
            If C1 = "CAP" Then StringaDaSalvare = Trim(VB.Left(Cosa_Scrivo, 20))
            If C1 = "TelefonoUfficio" Then StringaDaSalvare = Trim(VB.Left(Cosa_Scrivo, 30))
            If C1 = "NumeroFax" Then StringaDaSalvare = Trim(VB.Left(Cosa_Scrivo, 30))
            If C1 = "IndirizzoPostaElettronica" Then StringaDaSalvare = Trim(VB.Left(Cosa_Scrivo, 50))
            If C1 = "ChiamatoDa" Then StringaDaSalvare = Trim(VB.Left(Cosa_Scrivo, 50))
            If C1 = "Natoa" Then StringaDaSalvare = Trim(VB.Left(Cosa_Scrivo, 35))
            If C1 = "ProvinciaNascita" Then StringaDaSalvare = Trim(VB.Left(Cosa_Scrivo, 2))
            If C1 = "Codicefiscale" Then StringaDaSalvare = Trim(VB.Left(Cosa_Scrivo, 16))
            If C1 = "PartitaIva" Then StringaDaSalvare = Trim(VB.Left(Cosa_Scrivo, 13))
            If C1 = "CCORRENTE" Then StringaDaSalvare = Trim(VB.Left(Cosa_Scrivo, 20))
            If C1 = "cin" Then StringaDaSalvare = Trim(VB.Left(Cosa_Scrivo, 5))
            If C1 = "Iban" Then StringaDaSalvare = Trim(VB.Left(Cosa_Scrivo, 50))
            If C1 = "Bic" Then StringaDaSalvare = Trim(VB.Left(Cosa_Scrivo, 12))
            If C1 = "Banca" Then StringaDaSalvare = Trim(VB.Left(Cosa_Scrivo, 100))
            If C1 = "Intestatario" Then StringaDaSalvare = Trim(VB.Left(Cosa_Scrivo, 50))
            If C1 = "Mnemo" Then StringaDaSalvare = Trim(VB.Left(Cosa_Scrivo, 50))
            If C1 = "Sesso" Then StringaDaSalvare = Trim(VB.Left(Cosa_Scrivo, 1))
            If C1 = "Badge" Then StringaDaSalvare = Trim(VB.Left(Cosa_Scrivo, 20))
            If C1 = "Sito" Then StringaDaSalvare = Trim(VB.Left(Cosa_Scrivo, 255))
            If C1 = "ID_Card" Then StringaDaSalvare = Trim(VB.Left(Cosa_Scrivo, 20))
            If C1 = "ID_NSSF" Then StringaDaSalvare = Trim(VB.Left(Cosa_Scrivo, 20))
            If C1 = "ID_WHI" Then StringaDaSalvare = Trim(VB.Left(Cosa_Scrivo, 20))
            If C1 = "ABI" Then StringaDaSalvare = Trim(VB.Left(Cosa_Scrivo, 8))
            If C1 = "CAB" Then StringaDaSalvare = Trim(VB.Left(Cosa_Scrivo, 6))

            ' eh reports the first failure and resumes at the next line, so the cell gets back its
            ' value from before editing and the fields below are still reset.
            On Error GoTo eh
            ' Only the field C1 of the edited row is opened, with a keyset cursor and a
            ' pessimistic lock, then set and updated. C1 is the grid column name, which equals the
            ' database column name because the grid columns come from the SELECT.
            With rrcd1
                sql = "Select  " & C1 & " from ContattiSalva"
                sql = sql & vbCrLf & "where IdContatto = " & C_Fornitore
                .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If IsDBNull(StringaDaSalvare) Then StringaDaSalvare = ""
                .Fields(0).Value = StringaDaSalvare
                .Update()
                .Close()
            End With
            ' ErroreSalvataggio is set only by the eh handler.
            If ErroreSalvataggio Then DataGrid1.Rows(PosDgv1).Cells(C1).Value = SalvaValore

            ' C_Fornitore and SalvaValore are cleared after every save so the next edit starts
            ' fresh. The grid is not reloaded, so the cell keeps the text as typed rather than the
            ' trimmed value that was stored.
            C_Fornitore = 0
            Cosa_Scrivo = ""
            PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
            PosDgv1 = 0

            PosDgv1 = DataGrid1.CurrentRow.Index
            C_Fornitore = 0
            Cosa_Scrivo = ""
            SalvaValore = ""
            Exit Sub
eh:
            If Not ErroreSalvataggio Then MsgBox(Err.Description)
            ErroreSalvataggio = True
            Resume Next
        End If


	End Sub

	''' <summary>
	''' Setting ThrowException to False stops grid conversion errors, such as text typed into a cell
	''' of another type, from raising an exception.
	''' </summary>
	Private Sub DataGrid1_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGrid1.DataError
		Dim origine As String
        origine = e.ToString
        e.ThrowException = False
    End Sub

    ''' <summary>
    ''' Copies the marked rows back into Contatti and then reloads, so the restored rows leave the
    ''' list.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        C_Fornitore = 0
        RecuperaAnagrafica()
        Call Ridimensiona()
    End Sub

    ''' <summary>
    ''' Only a committed user choice changes the filter. The value goes into C_Tipoanagrafica, the
    ''' grid reloads, and focus moves to the search box.
    ''' </summary>
    Private Sub DataCombo1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo1.SelectionChangeCommitted
        If DataCombo1.SelectedValue Is Nothing Then Exit Sub
        C_Tipoanagrafica = DataCombo1.SelectedValue
        DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        Ridimensiona()
        Nome.Focus()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    ''' <summary>
    ''' Selects the whole combo text on entry, so typing replaces it.
    ''' </summary>
    Private Sub DataCombo1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo1.Enter
        DataCombo1.Select(0, Len(DataCombo1.Text))
    End Sub
    ''' <summary>
    ''' Stores the chosen idstato in C_Stato and reloads.
    ''' </summary>
    Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted
        If DataCombo2.SelectedValue Is Nothing Then Exit Sub
        C_Stato = DataCombo2.SelectedValue
        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
        Ridimensiona()
    End Sub
    ''' <summary>
    ''' Stores the chosen branch id in C_Sede and reloads.
    ''' </summary>
    Private Sub DataCombo3_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo3.SelectionChangeCommitted
        If DataCombo3.SelectedValue Is Nothing Then Exit Sub
        C_Sede = DataCombo3.SelectedValue
        DataCombo3.Text = DataCombo3.GetItemText(DataCombo3.SelectedItem)
        Ridimensiona()
    End Sub
    ''' <summary>
    ''' Enter (13) in the name box runs the search; the character is written back unchanged, so
    ''' other keys pass through.
    ''' </summary>
    Private Sub Nome_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Nome.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            Call Ridimensiona()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Enter in the VAT/tax code box runs the search in the same way.
    ''' </summary>
    Private Sub PIva_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles PIva.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            Call Ridimensiona()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Delete clears the type filter by setting C_Tipoanagrafica to 0 and emptying the text. The
    ''' grid keeps its rows until the next reload.
    ''' </summary>
    Private Sub DataCombo1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo1.KeyUp
        Dim myKeyCode As Short = eventArgs.KeyCode
        If myKeyCode = System.Windows.Forms.Keys.Delete Then
            C_Tipoanagrafica = 0
            DataCombo1.Text = ""
            Exit Sub
        Else
        End If
    End Sub
    ''' <summary>
    ''' Delete clears the state filter in the same way, taking effect at the next reload.
    ''' </summary>
    Private Sub DataCombo2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo2.KeyUp
        Dim myKeyCode As Short = eventArgs.KeyCode
        If myKeyCode = System.Windows.Forms.Keys.Delete Then
            C_Stato = 0
            DataCombo2.Text = ""
            Exit Sub
        Else
        End If
    End Sub
    ''' <summary>
    ''' Delete clears the branch filter in the same way, taking effect at the next reload.
    ''' </summary>
    Private Sub DataCombo3_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo3.KeyUp
        Dim myKeyCode As Short = eventArgs.KeyCode
        If myKeyCode = System.Windows.Forms.Keys.Delete Then
            C_Sede = 0
            DataCombo3.Text = ""
            Exit Sub
        Else
        End If
    End Sub

    ''' <summary>
    ''' Keyboard commands on the grid change Sel in bulk and then reload; the position is saved
    ''' first.
    ''' </summary>
    Private Sub DataGrid1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index

        ' Ctrl+D and Ctrl+X both clear Sel on every row of ContattiSalva, not only on the rows
        ' shown.
        If e.KeyCode = Keys.D And e.Control Then
            'DeselezionaTutto
            sql = "Update ContattiSalva Set sel =0 "
            cn.Execute(sql)
            Ridimensiona()
            Exit Sub
        End If
        If e.KeyCode = Keys.X And e.Control Then
            'DeselezionaTutto
            sql = "Update ContattiSalva Set sel =0 "
            cn.Execute(sql)
            Ridimensiona()
            Exit Sub
        End If
        ' Ctrl+Z sets Sel to 1 on the rows that match the current filters. The conditions mirror
        ' Ridimensiona but without the OR Sel = 1 parts and without the C alias. With type 3 and
        ' state 5 the statement becomes "Update ContattiSalva Set sel =1 where IdTipoAnagrafica=3
        ' and idstato =5".
        If e.Control And e.KeyCode = Keys.Z Then
            sql = "Update ContattiSalva Set sel =1"
            ' The type filter is always the first condition, so it opens the WHERE clause
            ' directly.
            If Not IsNt(C_Tipoanagrafica) Then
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
            If Not IsNt(C_Sede) Then
                If InStr(1, sql, "where") <> 0 Then
                    sql = sql & vbCrLf & " and ("
                Else
                    sql = sql & vbCrLf & " where ("
                End If
                On Error Resume Next
                sql = sql & vbCrLf & "  idsede = " & C_Sede
                sql = sql & vbCrLf & ")"
            End If
            If Not IsNt(Nome.Text) Then
                If InStr(1, sql, "where") <> 0 Then
                    sql = sql & vbCrLf & " and ("
                Else
                    sql = sql & vbCrLf & " where ("
                End If
                On Error Resume Next
                Dim NomeCerca As String = Apostrofo(Nome.Text)
                sql = sql & vbCrLf & "  NomeSocietà like '%" & Controlla_Likestringa(NomeCerca) & "%'"
                sql = sql & vbCrLf & "  or badge like '%" & Controlla_Likestringa(NomeCerca) & "%'"
                sql = sql & vbCrLf & "  or IndirizzoPostaElettronica like '%" & Controlla_Likestringa(NomeCerca) & "%'"
                sql = sql & vbCrLf & ")"
            End If

            If Not IsNt(PIva.Text) Then
                If InStr(1, sql, "where") <> 0 Then
                    sql = sql & vbCrLf & " and ("
                Else
                    sql = sql & vbCrLf & " where ("
                End If
                sql = sql & vbCrLf & "  (PartitaIva like '%" & Controlla_Likestringa(Apostrofo(PIva.Text)) & "%' or Codicefiscale like '%" & Controlla_Likestringa(Apostrofo(PIva.Text)) & "%')"
            End If
            If Not IsNt(C_Stato) Then
                If InStr(1, sql, "where") <> 0 Then
                    sql = sql & vbCrLf & " and "
                Else
                    sql = sql & vbCrLf & " where "
                End If
                sql = sql & vbCrLf & "  idstato =" & C_Stato
            End If
            If CheckDoubled.CheckState = 1 Then
                If InStr(1, sql, "where") <> 0 Then
                    sql = sql & vbCrLf & " and "
                Else
                    sql = sql & vbCrLf & " where "
                End If

                ' Without an alias, the correlated count refers to the outer table by its name,
                ' ContattiSalva.
                sql = sql & vbCrLf & " (SELECT Count(nomesocietà) from ContattiSalva C1 where nomesocietà=ContattiSalva.nomesocietà) > 1"
            End If
            ' Runs the update and reloads, so the newly marked rows sort to the top.
            cn.Execute(sql)
            Ridimensiona()
        End If
    End Sub
    ''' <summary>
    ''' Reloads the grid.
    ''' </summary>
    Private Sub CheckFiltered_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckFiltered.Click
        Call Ridimensiona()
    End Sub

    ''' <summary>
    ''' Closing the form runs the FormClosed handler.
    ''' </summary>
    Private Sub Command4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Command4.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Reloads with the duplicate-name condition switched on or off.
    ''' </summary>
    Private Sub CheckDoubled_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckDoubled.Click
        Call Ridimensiona()
    End Sub

    ''' <summary>
    ''' Reloads with the open-contract condition switched on or off.
    ''' </summary>
    Private Sub Check2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Check2.Click
        Call Ridimensiona()
    End Sub

    ''' <summary>
    ''' Moves the marked rows of ContattiSalva back into Contatti in three steps that must run in
    ''' this order. First the rows are inserted with IdContatto 0, then the marked rows whose name
    ''' now exists in Contatti are deleted here, and finally every Contatti row with IdContatto 0
    ''' gets a new id. A marked row "Rossi" is copied with id 0, removed here because "Rossi" is now
    ''' in Contatti, and then numbered by Id_NuovoContatto.
    ''' </summary>
    Private Sub RecuperaAnagrafica()
        Err.Clear()
        sql = ""
        ' The target list and the SELECT list are paired by position, so a column added to one
        ' must be added at the same place in the other.
        sql = sql & vbCrLf & "INSERT INTO Contatti ("
        sql = sql & vbCrLf & "NomeSocietà"
        sql = sql & vbCrLf & " ,Indirizzo"
        sql = sql & vbCrLf & " ,Città"
        sql = sql & vbCrLf & " ,StatoOProvincia"
        sql = sql & vbCrLf & " ,CAP"
        sql = sql & vbCrLf & " ,IdStato"
        sql = sql & vbCrLf & " ,TelefonoUfficio"
        sql = sql & vbCrLf & " ,NumeroFax"
        sql = sql & vbCrLf & " ,IndirizzoPostaElettronica"
        sql = sql & vbCrLf & " ,ChiamatoDa"
        sql = sql & vbCrLf & " ,Note"
        sql = sql & vbCrLf & " ,Settore1"
        sql = sql & vbCrLf & " ,Settore2"
        sql = sql & vbCrLf & " ,Settore3"
        sql = sql & vbCrLf & " ,IdTipoAnagrafica"
        sql = sql & vbCrLf & " ,Natoa"
        sql = sql & vbCrLf & " ,ProvinciaNascita"
        sql = sql & vbCrLf & " ,Il"
        sql = sql & vbCrLf & " ,Codicefiscale"
        sql = sql & vbCrLf & " ,PartitaIva"
        sql = sql & vbCrLf & " ,ABI"
        sql = sql & vbCrLf & " ,CAB"
        sql = sql & vbCrLf & " ,CCORRENTE"
        sql = sql & vbCrLf & " ,ImpHConsulente"
        sql = sql & vbCrLf & " ,ImportoMensile"
        sql = sql & vbCrLf & " ,ProvvigioniPM"
        sql = sql & vbCrLf & " ,ProvvigioniADV"
        sql = sql & vbCrLf & " ,DataInContr"
        sql = sql & vbCrLf & " ,DataScaContr"
        sql = sql & vbCrLf & " ,IdSede"
        sql = sql & vbCrLf & " ,IdContatto"
        sql = sql & vbCrLf & " ,ComodoAutoNumberSede"
        sql = sql & vbCrLf & " ,idSedeLocale"
        sql = sql & vbCrLf & " ,idpagamento"
        sql = sql & vbCrLf & " ,IdGruppo"
        sql = sql & vbCrLf & " ,cin"
        sql = sql & vbCrLf & " ,Iban"
        sql = sql & vbCrLf & " ,Bic"
        sql = sql & vbCrLf & " ,Banca"
        sql = sql & vbCrLf & " ,Sportello"
        sql = sql & vbCrLf & " ,Intestatario"
        sql = sql & vbCrLf & " ,Mnemo"
        sql = sql & vbCrLf & " ,Sesso"
        sql = sql & vbCrLf & " ,Badge"
        sql = sql & vbCrLf & " ,Sito"
        sql = sql & vbCrLf & " ,Chiuso"
        sql = sql & vbCrLf & " ,ID_Card "
        sql = sql & vbCrLf & " , ID_NSSF "
        sql = sql & vbCrLf & " ,ID_WHI "
        sql = sql & vbCrLf & " ,I_Proj"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & " NomeSocietà"
        sql = sql & vbCrLf & " ,Indirizzo"
        sql = sql & vbCrLf & " ,Città"
        sql = sql & vbCrLf & " ,StatoOProvincia"
        sql = sql & vbCrLf & " ,CAP"
        sql = sql & vbCrLf & " ,IdStato"
        sql = sql & vbCrLf & " ,TelefonoUfficio"
        sql = sql & vbCrLf & " ,NumeroFax"
        sql = sql & vbCrLf & " ,IndirizzoPostaElettronica"
        sql = sql & vbCrLf & " ,ChiamatoDa"
        sql = sql & vbCrLf & " ,Note"
        sql = sql & vbCrLf & " ,Settore1"
        sql = sql & vbCrLf & " ,Settore2"
        sql = sql & vbCrLf & " ,Settore3"
        sql = sql & vbCrLf & " ,IdTipoAnagrafica"
        sql = sql & vbCrLf & " ,Natoa"
        sql = sql & vbCrLf & " ,ProvinciaNascita"
        sql = sql & vbCrLf & " ,Il"
        sql = sql & vbCrLf & " ,Codicefiscale"
        sql = sql & vbCrLf & " ,PartitaIva"
        sql = sql & vbCrLf & " ,ABI"
        sql = sql & vbCrLf & " ,CAB"
        sql = sql & vbCrLf & " ,CCORRENTE"
        sql = sql & vbCrLf & " ,ImpHConsulente"
        sql = sql & vbCrLf & " ,ImportoMensile"
        sql = sql & vbCrLf & " ,ProvvigioniPM"
        sql = sql & vbCrLf & " ,ProvvigioniADV"
        sql = sql & vbCrLf & " ,DataInContr"
        sql = sql & vbCrLf & " ,DataScaContr"
        sql = sql & vbCrLf & " ,IdSede"
        ' IdContatto and ComodoAutoNumberSede are written as 0 and idSedeLocale as Id_SedeGlobale.
        ' The 0 id marks the rows that the renumbering loop picks up.
        sql = sql & vbCrLf & " ,0"
        sql = sql & vbCrLf & " ,0"
        sql = sql & vbCrLf & " ," & Id_SedeGlobale
        sql = sql & vbCrLf & " ,idpagamento"
        sql = sql & vbCrLf & " ,IdGruppo"
        sql = sql & vbCrLf & " ,cin"
        sql = sql & vbCrLf & " ,Iban"
        sql = sql & vbCrLf & " ,Bic"
        sql = sql & vbCrLf & " ,Banca"
        sql = sql & vbCrLf & " ,Sportello"
        sql = sql & vbCrLf & " ,Intestatario"
        sql = sql & vbCrLf & " ,Mnemo"
        sql = sql & vbCrLf & " ,Sesso"
        sql = sql & vbCrLf & " ,Badge"
        sql = sql & vbCrLf & " ,Sito"
        sql = sql & vbCrLf & " ,Chiuso"
        sql = sql & vbCrLf & " ,ID_Card "
        sql = sql & vbCrLf & " ,ID_NSSF "
        sql = sql & vbCrLf & " ,ID_WHI "
        sql = sql & vbCrLf & " ,I_Proj "
        sql = sql & vbCrLf & " from  ContattiSalva"
        ' Rows whose name already sits in Contatti with IdContatto 0, still waiting for an id, are
        ' not copied again.
        sql = sql & vbCrLf & " WHERE NOT EXISTS (Select NomeSocietà From   Contatti C where NomeSocietà = ContattiSalva.NomeSocietà And IdContatto =0)"
        sql = sql & vbCrLf & " AND Sel = 1"

        On Error GoTo error_Renamed
        cn.Execute(sql)
        ' Matching is by NomeSocietà rather than by id, because the copies in Contatti do not
        ' carry the saved IdContatto. A marked row whose name was already in Contatti with id 0 is
        ' removed here too, even though it was not inserted.
        sql = " DELETE FROM ContattiSalva"
        sql = sql & vbCrLf & " WHERE  EXISTS (Select NomeSocietà From   Contatti C where NomeSocietà = ContattiSalva.NomeSocietà)"
        sql = sql & vbCrLf & " AND Sel = 1"
        cn.Execute(sql)

        'Risistemiamo gli id ...
        rrcd1.Open("Select * from contatti where idContatto =0", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' Each Contatti row with IdContatto 0, including any left by an earlier run, gets a value
        ' from Id_NuovoContatto and is updated one at a time under the pessimistic lock.
        Do While rrcd1.EOF = False
            rrcd1.Fields("idcontatto").Value = Id_NuovoContatto()
            rrcd1.Update()
            rrcd1.MoveNext()
        Loop

        rrcd1.Close()
        Exit Sub
' The failing statement text goes to SalvaInTxtComando, the error is shown, and Resume Next
' continues with the following line. So a failed insert still runs the delete and the renumbering.
error_Renamed:
        SalvaInTxtComando((sql))
        MsgBox(Err.Description)
        Resume Next
    End Sub
	''' <summary>
	''' Sets labels and grid headers for Id_LinguaClient. EN, ES, PO and FR have their own texts,
	''' and any other value gets Italian. Errors are skipped, so a header index missing from the
	''' grid does not stop the rest.
	''' </summary>
	Private Sub TraduciFormAnagraficaRipristina()
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Label5.Text = "Doubled"
                Label7.Text = "Filtered"
                Label23.Text = "Not Locked"
            Case "ES"
                Label5.Text = "Duplicada"
                Label7.Text = "Filtrado"
                Label23.Text = "Desbloqueado"
            Case "PO"
                Label5.Text = "Duplicado"
                Label7.Text = "Filtrado"
                Label23.Text = "Desbloqueado"
            Case "FR"
                Label5.Text = "Doblé"
                Label7.Text = "Filtré"
                Label23.Text = "Débloqué"
            Case Else
                Label5.Text = "Duplicati"
                Label7.Text = "Filtrati"
                Label23.Text = "Solo Attivi"
        End Select
        ' Label23 is set again in this block, so its text here replaces the one from the block
        ' above.
        Select Case Id_LinguaClient
            Case "EN"
                Label1.Text = "Find String"
                Label2.Text = "Contract Kind"
                Label21.Text = "Restore Deb/Creditor"
                Label23.Text = "Unlocked"
                Label3.Text = "VAT/Tin Number"
                Label4.Text = "Branch"
                Label6.Text = "Country"
            Case "ES"
                Label1.Text = "Búsqueda un valor"
                Label2.Text = "Tipo contrato"
                Label21.Text = "Búsque da Registro"
                Label23.Text = "Sólo activos"
                Label3.Text = "Núm. IVA/Número Estaño"
                Label4.Text = "ID Rama"
                Label6.Text = "Pays"
            Case "PO"
                Label1.Text = "Pesquisar"
                Label2.Text = "Tipo contrato"
                Label21.Text = "Pesquisa Registro"
                Label23.Text = "Usado apenas"
                Label3.Text = "Vat/C.Fisc."
                Label4.Text = "Filial"
                Label6.Text = "Paìs"
            Case "FR"
                Label1.Text = "Recherche Chaîne"
                Label2.Text = "Type de contrat"
                Label21.Text = "Recherche registre"
                Label23.Text = "Uniquement utilisé"
                Label3.Text = "Vat/C.Fisc."
                Label4.Text = "Branche"
                Label6.Text = "Pays"
            Case Else
                Label1.Text = "Cerca Stringa"
                Label2.Text = "Tipo contratto"
                Label21.Text = "Ricerca e Ripristina anagrafica"
                Label23.Text = "Solo attivi"
                Label3.Text = "P. Iva / C.Fisc."
                Label4.Text = "Sede"
                Label6.Text = "Stato"
        End Select
        ' Headers are set by index and follow the SELECT order in Ridimensiona. Where a branch
        ' sets no text for a column, that header keeps its current text.
        Select Case Id_LinguaClient
            Case "EN"
                DataGrid1.Columns(0).HeaderText = "Sel"
                DataGrid1.Columns(1).HeaderText = "Name"
                DataGrid1.Columns(2).HeaderText = "Badge"
                DataGrid1.Columns(3).HeaderText = "Address"
                DataGrid1.Columns(4).HeaderText = "City"
                DataGrid1.Columns(5).HeaderText = "County"
                DataGrid1.Columns(6).HeaderText = "POSTAL CODE"
                DataGrid1.Columns(7).HeaderText = "Tax Code"
                DataGrid1.Columns(8).HeaderText = "VAT number"
                DataGrid1.Columns(9).HeaderText = "Born in"
                DataGrid1.Columns(10).HeaderText = "County"
                DataGrid1.Columns(11).HeaderText = "At"
                DataGrid1.Columns(12).HeaderText = "State"
                DataGrid1.Columns(13).HeaderText = "Branch"
                DataGrid1.Columns(14).HeaderText = "Locked"
                DataGrid1.Columns(15).HeaderText = "Gender"
                DataGrid1.Columns(16).HeaderText = "Office phone"
                DataGrid1.Columns(17).HeaderText = "Fax"
                DataGrid1.Columns(18).HeaderText = "E-mail"
                DataGrid1.Columns(19).HeaderText = "ABI"
                DataGrid1.Columns(20).HeaderText = "CAB"
                DataGrid1.Columns(21).HeaderText = "Bank account"
                DataGrid1.Columns(22).HeaderText = "Cin"
                DataGrid1.Columns(23).HeaderText = "IBAN"
                DataGrid1.Columns(24).HeaderText = "BIC/Swift"
                DataGrid1.Columns(25).HeaderText = "Bank"
                DataGrid1.Columns(26).HeaderText = "Accountholder"
                DataGrid1.Columns(27).HeaderText = "Mnemo"
                DataGrid1.Columns(28).HeaderText = "Identity card"
                DataGrid1.Columns(29).HeaderText = "NSSF id"
                DataGrid1.Columns(30).HeaderText = "ID WHI"
                DataGrid1.Columns(31).HeaderText = "Project Staff"
            Case "ES"
                DataGrid1.Columns(1).HeaderText = "Nombre"
                DataGrid1.Columns(2).HeaderText = "BADGE"
                DataGrid1.Columns(3).HeaderText = "Dirección"
                DataGrid1.Columns(4).HeaderText = "Ciudad"
                DataGrid1.Columns(5).HeaderText = "Prov."
                DataGrid1.Columns(6).HeaderText = "CÓDIGO POSTAL"
                DataGrid1.Columns(7).HeaderText = "Código de impuestos"
                DataGrid1.Columns(8).HeaderText = "Numero VAT "
                DataGrid1.Columns(9).HeaderText = "Nacido en"
                DataGrid1.Columns(10).HeaderText = "Provincia"
                DataGrid1.Columns(11).HeaderText = "LA"
                DataGrid1.Columns(12).HeaderText = "Estado"
                DataGrid1.Columns(13).HeaderText = "Sitio"
                DataGrid1.Columns(14).HeaderText = "Bloqueado"
                DataGrid1.Columns(16).HeaderText = "Telefono de oficina"
                DataGrid1.Columns(17).HeaderText = "Fax"
                DataGrid1.Columns(18).HeaderText = "Correo electrónico"
                DataGrid1.Columns(19).HeaderText = "ABI"
                DataGrid1.Columns(20).HeaderText = "CAB"
                DataGrid1.Columns(21).HeaderText = "Cuenta bancaria"
                DataGrid1.Columns(22).HeaderText = "CIN"
                DataGrid1.Columns(23).HeaderText = "IBAN"
                DataGrid1.Columns(24).HeaderText = "BIC/Swift"
                DataGrid1.Columns(25).HeaderText = "Banco"
                DataGrid1.Columns(26).HeaderText = "Titular de la cuenta"
                DataGrid1.Columns(27).HeaderText = "Mnemo"
                DataGrid1.Columns(28).HeaderText = "Tarjeta de identificación"
                DataGrid1.Columns(29).HeaderText = "Identificación de NSSF"
                DataGrid1.Columns(30).HeaderText = "DNI WHI"
                DataGrid1.Columns(31).HeaderText = "El personal del proyecto"
            Case "PO"
                DataGrid1.Columns(1).HeaderText = "Nombre"
                DataGrid1.Columns(2).HeaderText = "BADGE"
                DataGrid1.Columns(3).HeaderText = "Dirección"
                DataGrid1.Columns(4).HeaderText = "Ciudad"
                DataGrid1.Columns(5).HeaderText = "Prueba"
                DataGrid1.Columns(6).HeaderText = "CÓDIGO POSTAL"
                DataGrid1.Columns(7).HeaderText = "Código de impuestos"
                DataGrid1.Columns(8).HeaderText = "Numero VAT "
                DataGrid1.Columns(9).HeaderText = "Nacido en"
                DataGrid1.Columns(10).HeaderText = "Prov."
                DataGrid1.Columns(11).HeaderText = "LA"
                DataGrid1.Columns(12).HeaderText = "Estado"
                DataGrid1.Columns(13).HeaderText = "Sitio"
                DataGrid1.Columns(14).HeaderText = "Bloqueado"
                DataGrid1.Columns(15).HeaderText = "Sexo"
                DataGrid1.Columns(16).HeaderText = "Telefono de oficina"
                DataGrid1.Columns(17).HeaderText = "Fax"
                DataGrid1.Columns(18).HeaderText = "Correo electrónico"
                DataGrid1.Columns(19).HeaderText = "ABI"
                DataGrid1.Columns(20).HeaderText = "CAB"
                DataGrid1.Columns(21).HeaderText = "Cuenta bancaria"
                DataGrid1.Columns(22).HeaderText = "CIN"
                DataGrid1.Columns(23).HeaderText = "IBAN"
                DataGrid1.Columns(24).HeaderText = "BIC/Swift"
                DataGrid1.Columns(25).HeaderText = "Banco"
                DataGrid1.Columns(26).HeaderText = "Titular de la cuenta"
                DataGrid1.Columns(27).HeaderText = "Mnemo"
                DataGrid1.Columns(28).HeaderText = "Tarjeta de identificación"
                DataGrid1.Columns(29).HeaderText = "Identificación de NSSF"
                DataGrid1.Columns(30).HeaderText = "DNI WHI"
                DataGrid1.Columns(31).HeaderText = "El personal del proyecto"
            Case "FR"
                DataGrid1.Columns(1).HeaderText = "Nom de l'entreprise"
                DataGrid1.Columns(2).HeaderText = "Insignes"
                DataGrid1.Columns(3).HeaderText = "Adresse"
                DataGrid1.Columns(4).HeaderText = "Ville"
                DataGrid1.Columns(5).HeaderText = "Pro."
                DataGrid1.Columns(6).HeaderText = "CAP"
                DataGrid1.Columns(7).HeaderText = "Code fiscal"
                DataGrid1.Columns(8).HeaderText = "Numéro de TVA"
                DataGrid1.Columns(9).HeaderText = "Né en"
                DataGrid1.Columns(10).HeaderText = "Prov."
                DataGrid1.Columns(11).HeaderText = "LA"
                DataGrid1.Columns(12).HeaderText = "L'état"
                DataGrid1.Columns(13).HeaderText = "Placer"
                DataGrid1.Columns(14).HeaderText = "Verrouillé"
                DataGrid1.Columns(15).HeaderText = "Sexe"
                DataGrid1.Columns(16).HeaderText = "Téléphone de bureau"
                DataGrid1.Columns(17).HeaderText = "Fax"
                DataGrid1.Columns(18).HeaderText = "E-mail"
                DataGrid1.Columns(19).HeaderText = "ABI"
                DataGrid1.Columns(20).HeaderText = "TAXI"
                DataGrid1.Columns(21).HeaderText = "Compte bancaire"
                DataGrid1.Columns(22).HeaderText = "Cin"
                DataGrid1.Columns(23).HeaderText = "IBAN"
                DataGrid1.Columns(24).HeaderText = "BIC/Swift"
                DataGrid1.Columns(25).HeaderText = "Banque"
                DataGrid1.Columns(26).HeaderText = "Titulaire de compte"
                DataGrid1.Columns(27).HeaderText = "Mnémo"
                DataGrid1.Columns(28).HeaderText = "Carte d'identité"
                DataGrid1.Columns(29).HeaderText = "Identifiant NSSF"
                DataGrid1.Columns(30).HeaderText = "ID WHI"
                DataGrid1.Columns(31).HeaderText = "Personnel du projet"
            Case Else
                DataGrid1.Columns(1).HeaderText = "Nome"
                DataGrid1.Columns(2).HeaderText = "Badge"
                DataGrid1.Columns(3).HeaderText = "Indirizzo"
                DataGrid1.Columns(4).HeaderText = "Città"
                DataGrid1.Columns(5).HeaderText = "Prov"
                DataGrid1.Columns(6).HeaderText = "CAP"
                DataGrid1.Columns(7).HeaderText = "Cod. Fiscale"
                DataGrid1.Columns(8).HeaderText = "Partita Iva"
                DataGrid1.Columns(9).HeaderText = "Nato a"
                DataGrid1.Columns(10).HeaderText = "Prov"
                DataGrid1.Columns(11).HeaderText = "IL"
                DataGrid1.Columns(12).HeaderText = "Stato"
                DataGrid1.Columns(13).HeaderText = "Sede"
                DataGrid1.Columns(14).HeaderText = "Chiuso"
                DataGrid1.Columns(15).HeaderText = "Sesso"
                DataGrid1.Columns(16).HeaderText = "Tel Ufficio"
                DataGrid1.Columns(17).HeaderText = "Fax"
                DataGrid1.Columns(18).HeaderText = "E-Mail"
                DataGrid1.Columns(19).HeaderText = "ABI"
                DataGrid1.Columns(20).HeaderText = "CAB"
                DataGrid1.Columns(21).HeaderText = "c/Corrente"
                DataGrid1.Columns(22).HeaderText = "Cin"
                DataGrid1.Columns(23).HeaderText = "IBAN"
                DataGrid1.Columns(24).HeaderText = "BIC/Swift"
                DataGrid1.Columns(25).HeaderText = "Banca"
                DataGrid1.Columns(26).HeaderText = "Intestatario"
                DataGrid1.Columns(27).HeaderText = "Mnemo"
                DataGrid1.Columns(28).HeaderText = "Carta Identità"
                DataGrid1.Columns(29).HeaderText = "Id NSSF"
                DataGrid1.Columns(30).HeaderText = "Id WHI"
                DataGrid1.Columns(31).HeaderText = "Staff di Prog."
        End Select

    End Sub

End Class
