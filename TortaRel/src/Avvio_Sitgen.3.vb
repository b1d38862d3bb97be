' Account configuration for the chart of accounts and for the accounts linked to the utility and
' VAT tables. Command31 writes the five rows of TabellaUilityConti through the shared ADODB
' recordset rrcd1. The double-click handlers on DataGrid2, DataGrid4 and DataGrid11 copy the
' chosen row's id and account into form-level fields. Command8 and DCBItems3 then write the chosen
' account back to the database and reload their grid, so a double-click must come before each
' save. The navigation buttons open another form and hide this one rather than closing it.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports Microsoft.VisualBasic
Partial Public Class Avvio_Sitgen
   Inherits System.Windows.Forms.Form

   ' Id of the row last double-clicked in DataGrid2, used by Command8.
   Private id_tabellacontiutili As Object

   ''' <summary>
   ''' Only administrators may proceed. Each of the five rows (ids 1 to 5) is upserted in the same
   ''' way: it is opened by id with a keyset cursor and a pessimistic lock, AddNew is called if none
   ''' exists, otherwise the cursor moves to the existing row, and then the fields are set, Update
   ''' is called and the recordset is closed before the next id is opened.
   ''' </summary>
   Private Sub Command31_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command31.Click
      If Not AbilitazioneUtente.Amministratore Then
         MsgBox("Utente non abilitato!" & vbCrLf & "Contattare l'amministratore di sistema")
         Exit Sub
      End If
      ' Yes writes fixed segment lengths Mastro 3, Conto 2 and S/Conto 4, with row 1 set to
      ' Lunghezza 0. No asks for each length and sets row 1 to -1, so row 1 records which of the
      ' two branches was used.
      If MsgBox("Utilizzi il Piano dei Conti Standard?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
         ' Row 1 is written only when a row with id 1 is missing, and is otherwise overwritten.
         ' Rerunning the command therefore updates the same five rows instead of adding
         ' duplicates.
         rrcd1.Open("select * from TabellaUilityConti where id = 1", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
         If (rrcd1.EOF = True) Then
            rrcd1.AddNew()
         Else
            rrcd1.MoveFirst()
         End If
         rrcd1.Fields("id").Value = 1
         rrcd1.Fields("Lunghezza").Value = 0
         rrcd1.Fields("descrizione").Value = "Standard"
         rrcd1.Update()
         rrcd1.Close()
         rrcd1.Open("select * from TabellaUilityConti where id = 2", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
         If (rrcd1.EOF = True) Then
            rrcd1.AddNew()
         Else
            rrcd1.MoveFirst()
         End If
         rrcd1.Fields("id").Value = 2
         rrcd1.Fields("Lunghezza").Value = 3
         rrcd1.Fields("descrizione").Value = "Mastro"
         rrcd1.Update()
         rrcd1.Close()
         rrcd1.Open("select * from TabellaUilityConti where id = 3", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
         If (rrcd1.EOF = True) Then
            rrcd1.AddNew()
         Else
            rrcd1.MoveFirst()
         End If
         rrcd1.Fields("id").Value = 3
         rrcd1.Fields("Lunghezza").Value = 2
         rrcd1.Fields("descrizione").Value = "Conto"
         rrcd1.Update()
         rrcd1.Close()
         rrcd1.Open("select * from TabellaUilityConti where id = 4", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
         If (rrcd1.EOF = True) Then
            rrcd1.AddNew()
         Else
            rrcd1.MoveFirst()
         End If
         rrcd1.Fields("id").Value = 4
         rrcd1.Fields("Lunghezza").Value = 4
         rrcd1.Fields("descrizione").Value = "S/Conto"
         rrcd1.Update()
         rrcd1.Close()
         rrcd1.Open("select * from TabellaUilityConti where id = 5", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
         If (rrcd1.EOF = True) Then
            rrcd1.AddNew()
         Else
            rrcd1.MoveFirst()
         End If
         rrcd1.Fields("id").Value = 5
         ' CheckState times -1 stores -1 when Check7 is checked (1 * -1) and 0 when it is
         ' unchecked, so row 5 holds the checkbox state rather than a length.
         rrcd1.Fields("Lunghezza").Value = CInt(Check7.CheckState) * (-1)
         rrcd1.Fields("descrizione").Value = "Budget Ong Automatico"
         rrcd1.Update()
         Call Close_rrcd()
      Else
         rrcd1.Open("select * from TabellaUilityConti where id = 1", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
         If (rrcd1.EOF = True) Then
            rrcd1.AddNew()
         Else
            rrcd1.MoveFirst()
         End If
         rrcd1.Fields("id").Value = 1
         rrcd1.Fields("Lunghezza").Value = -1
         rrcd1.Fields("descrizione").Value = "Standard"
         rrcd1.Update()
         rrcd1.Close()
         rrcd1.Open("select * from TabellaUilityConti where id = 2", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
         If (rrcd1.EOF = True) Then
            rrcd1.AddNew()
         Else
            rrcd1.MoveFirst()
         End If
         rrcd1.Fields("id").Value = 2
         ' The reply is stored only when it is numeric. For example, "5" is stored as 5, while a
         ' reply such as "abc" falls back to the default 3 shown in the prompt.
         valore = InputBox("Lunghezza del campo Mastro ", "Lunghezza", 3)
         If Not IsNt(valore) And IsNumeric(valore) Then
            rrcd1.Fields("Lunghezza").Value = valore
         Else
            rrcd1.Fields("Lunghezza").Value = 3
         End If
         rrcd1.Fields("descrizione").Value = "Mastro"
         rrcd1.Update()
         rrcd1.Close()
         rrcd1.Open("select * from TabellaUilityConti where id = 3", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
         If (rrcd1.EOF = True) Then
            rrcd1.AddNew()
         Else
            rrcd1.MoveFirst()
         End If
         rrcd1.Fields("id").Value = 3
         ' The same rule applies here with a default of 2.
         valore = InputBox("Lunghezza del campo Conto ", "Lunghezza", 2)
         If Not IsNt(valore) And IsNumeric(valore) Then
            rrcd1.Fields("Lunghezza").Value = valore
         Else
            rrcd1.Fields("Lunghezza").Value = 2
         End If
         rrcd1.Fields("descrizione").Value = "Conto"
         rrcd1.Update()
         rrcd1.Close()
         rrcd1.Open("select * from TabellaUilityConti where id = 4", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
         If (rrcd1.EOF = True) Then
            rrcd1.AddNew()
         Else
            rrcd1.MoveFirst()
         End If
         rrcd1.Fields("id").Value = 4
         ' The same rule applies here with a default of 3.
         valore = InputBox("Lunghezza del campo S/Conto ", "Lunghezza", 3)
         If Not IsNt(valore) And IsNumeric(valore) Then
            rrcd1.Fields("Lunghezza").Value = valore
         Else
            rrcd1.Fields("Lunghezza").Value = 3
         End If
         rrcd1.Fields("descrizione").Value = "S/Conto"
         rrcd1.Update()
         rrcd1.Close()
         rrcd1.Open("select * from TabellaUilityConti where id = 5", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
         If (rrcd1.EOF = True) Then
            rrcd1.AddNew()
         Else
            rrcd1.MoveFirst()
         End If
         rrcd1.Fields("id").Value = 5
         rrcd1.Fields("Lunghezza").Value = CInt(Check7.CheckState) * (-1)
         rrcd1.Fields("descrizione").Value = "Budget Ong Automatico"
         rrcd1.Update()
         Call Close_rrcd()
         Call Close_rrcd()
      End If
   End Sub

   Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
      ' The form is hidden rather than closed, so its fields and grids keep their values while the
      ' other form is open.
      Call LoadForm("Scegli_progetto_4", True)
      Me.Hide()
   End Sub

   ' TabelleBustePaga edits the contact type in Id_Tipo: the one double-clicked in DataGrid4
   ' while it shows tipoanagrafica.
   Private Sub Command5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command5.Click
      ' When OrigineDatiConti is anything other than 0, Id_Tipo keeps whatever value it already
      ' had.
      If OrigineDatiConti = 0 Then Id_Tipo = id_tabella
      Call LoadForm("TabelleBustePaga", True)
      Me.Hide()
   End Sub

   Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click
      Call LoadForm("Scegli_sede_Pd", True)
      Me.Hide()
   End Sub


   ''' <summary>
   ''' Saves the account chosen in DCBItem1 (C_tabellacontiutili) onto the tabellacontiutili row
   ''' last double-clicked in DataGrid2, then reloads the grid.
   ''' </summary>
   Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click
        ' The method does nothing until a DataGrid2 row has been double-clicked.
        If id_tabellacontiutili Is Nothing OrElse IsNt(id_tabellacontiutili) Then Exit Sub
        On Error Resume Next
        ' Except for row id 2, a description containing "econo" in any letter case needs
        ' F_Economico to accept the chosen account. For example, "Costi Economici" is lowercased
        ' to "costi economici" and matches "*econo*". A rejected account sends the focus back to
        ' the combo without saving.
        If id_tabellacontiutili <> 2 Then
         If LCase(descrizione.Text) Like "*econo*" And Not F_Economico(C_tabellacontiutili) Then
            DCBItem1.Focus()
            Exit Sub
         End If
      End If
      Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
      Command8.Enabled = False
      ' Clearing Err here means the check after Update sees only errors raised by opening and
      ' updating the row, because On Error Resume Next lets execution continue past them.
      Err.Clear()
      rrcd1.Open("Select * from tabellacontiutili where id = " & id_tabellacontiutili, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
      rrcd1.MoveFirst()
      rrcd1.Fields("idconto").Value = C_tabellacontiutili
      ' idconto1 is derived from the account just written to idconto, so the two fields always
      ' change together.
      rrcd1.Fields("idconto1").Value = Conto_Collegato(rrcd1.Fields("idconto").Value)
      rrcd1.Update()
      ' On any error the pending edit is cancelled and the button and cursor are restored, so the
      ' form stays usable.
      If Err.Number <> 0 Then
         MsgBox(Err.Description)
         rrcd1.CancelUpdate()
         Close_rrcd()
         Command8.Enabled = True
         Me.Cursor = System.Windows.Forms.Cursors.Default
         Exit Sub
      End If
      Close_rrcd()

      ' The comma join with WHERE acts as an inner join, so rows whose project or account has no
      ' match are left out of the grid.
      Command02.CommandText = "SELECT T.ID, T.Description, C.NomeConto, P.Type, P.Number,T.idconto FROM conti AS C ,TabellaContiUtili AS T ,progetti AS P where  T.IdProgetto = P.ID and C.IdConto = T.IDConto"
      StringaExportDataGrid2 = Command02.CommandText
      tabella_conti_utili.Clear()
      tabella_conti_utili.Load(Command02.ExecuteReader)
      Command02.Dispose()
      DataGrid2.InitializeLifetimeService()
      DataGrid2.ReadOnly = False
      DataGrid2.DataSource = tabella_conti_utili
      DataGrid2.Refresh()
      DataGrid2.ReadOnly = True
      On Error Resume Next
      Call Ridimensiona_tabellacontiutili()
      ' The selected account is cleared and Frame6 is disabled, so picking a new account needs
      ' another double-click.
      C_tabellacontiutili = 0
      C_tabellacontiutili_1 = 0
      DCBItem1.Text = "Seleziona"
      Frame6.Enabled = False
      Command8.Enabled = True
      On Error Resume Next

      Me.Cursor = System.Windows.Forms.Cursors.Default

   End Sub

   Private Sub DataGrid2_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid2.DoubleClick
      ' Rows with an empty id cell are ignored.
      If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(0).Value) Then Exit Sub
      id_tabella = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(0).Value
      ' A separate copy of the id is kept here, which the DataGrid4 handler does not touch.
      id_tabellacontiutili = id_tabella
      On Error Resume Next
      Absolute_Position = DataGrid2.CurrentRow.Index
      Frame6.Enabled = True
      descrizione.Text = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(1).Value
      If Not IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("nomeconto").Value) Then
         DCBItem1.Text = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("nomeconto").Value
      Else
         DCBItem1.Text = "Seleziona"
      End If
      C_tabellacontiutili = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idconto").Value
      ' The name set just above is replaced with the name looked up in conti for the row's
      ' idconto.
      DCBItem1.Text = CaricaValore("conti", "nomeconto", "idconto", C_tabellacontiutili)
      DCBItem1.Focus()
   End Sub
   Private Sub DataGrid4_dblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid4.DoubleClick
      ' Cell 0 holds the row id, cell 1 the description, cell 2 the linked id and cell 3 its
      ' display name. If cell 2 is empty, C_tipoanagrafica keeps its previous value.
      If Not IsNt(DataGrid4.Rows(DataGrid4.CurrentRow.Index).Cells(0).Value) Then
         DCBitem2.Text = "Seleziona"
         ' id_tabella is shared with DataGrid2; Command8 uses its own copy of the DataGrid2 id.
         id_tabella = DataGrid4.Rows(DataGrid4.CurrentRow.Index).Cells(0).Value
         Frame2.Enabled = True
         tipoanagrafe.Text = DataGrid4.Rows(DataGrid4.CurrentRow.Index).Cells(1).Value
         If Not IsNt(DataGrid4.Rows(DataGrid4.CurrentRow.Index).Cells(3).Value) Then
            DCBitem2.Text = DataGrid4.Rows(DataGrid4.CurrentRow.Index).Cells(3).Value
         End If
         If Not IsNt(DataGrid4.Rows(DataGrid4.CurrentRow.Index).Cells(2).Value) Then
            C_tipoanagrafica = DataGrid4.Rows(DataGrid4.CurrentRow.Index).Cells(2).Value
         End If
         On Error Resume Next
         Absolute_Position = DataGrid4.CurrentRow.Index
         DCBitem2.Focus()
      End If
   End Sub

   Private Sub DataGrid11_dblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid11.DoubleClick
      If Not IsNt(DataGrid11.Rows(DataGrid11.CurrentRow.Index).Cells(0).Value) Then
         ' N_riga names the ivaTabellaContiUtili row that DCBItems3_SelectionChangeCommitted will
         ' update.
         N_riga = DataGrid11.Rows(DataGrid11.CurrentRow.Index).Cells(0).Value
         DCBItems3.Enabled = True
         ' Appending "" turns a null cell into a string, so the comparison does not fail. C_Conto
         ' is only replaced when the row already has an account name.
         If DataGrid11.Rows(DataGrid11.CurrentRow.Index).Cells("NomeConto").Value & "" > "" Then
            DCBItems3.Text = DataGrid11.Rows(DataGrid11.CurrentRow.Index).Cells("NomeConto").Value
            C_Conto = DataGrid11.Rows(DataGrid11.CurrentRow.Index).Cells("idconto").Value
         End If
         On Error Resume Next
         Absolute_Position = DataGrid11.CurrentRow.Index
         DCBItems3.Focus()
      End If
   End Sub
   ''' <summary>
   ''' Reloads ivaTabellaContiUtili into ContiIva and rebinds DataGrid11. The LEFT JOINs keep rows
   ''' that have no account, project or group yet, so they can still be selected and assigned.
   ''' </summary>
   Private Sub ridimensiona()
      On Error Resume Next
      TblInput = "SELECT B.ID, B.Description, C.NomeConto, Progetti.Description,C.idconto, B.idconto1,gruppicoge.idgruppo, gruppicoge.dettagli  FROM ((ivaTabellaContiUtili AS B LEFT JOIN Conti AS C ON B.IDConto = C.IdConto) LEFT JOIN Progetti ON B.IdProgetto = Progetti.ID) left join gruppicoge on B.idconto1 = gruppicoge.idgruppo order by B.ID"
      Apri_Cs()
      Command01 = cs.CreateCommand
      Command01.CommandText = TblInput
      StringaExportDataGrid1 = Command01.CommandText
      ContiIva.Clear()
      ContiIva.Load(Command01.ExecuteReader)
      Command01.Dispose()
      DataGrid11.InitializeLifetimeService()
        Dim bs As New BindingSource(ContiIva, Nothing)
        DataGrid11.ReadOnly = False
      DataGrid11.DataSource = bs
      DataGrid11.AutoResizeColumns()
      DataGrid11.AutoResizeRows()
      ' The data has already been copied into ContiIva, so the connection can be closed before the
      ' grid is formatted.
      cs.Close()
      DataGrid11.Refresh()
      DataGrid11.ReadOnly = True
      On Error Resume Next
      ' Column indexes follow the SELECT order: 0 is the id, 1 the description, 2 the account
      ' name, 3 the project, 4 and 5 the account ids, 6 the group id and 7 its details. Changing
      ' the query means changing these indexes too.
      DataGrid11.Columns(0).Visible = False
      For i = 1 To DataGrid11.Columns.Count - 1
         DataGrid11.Columns(i).ReadOnly = True
      Next
      DataGrid11.Columns(1).HeaderText = "Descrizione"
      DataGrid11.Columns(1).Width = 150
      DataGrid11.Columns(2).HeaderText = "Conto"
      DataGrid11.Columns(2).Width = 250
      DataGrid11.Columns(3).HeaderText = "Progetto"
      DataGrid11.Columns(3).Visible = False
      DataGrid11.Columns(4).Visible = False
      DataGrid11.Columns(5).Visible = False
      DataGrid11.Columns(6).Visible = False
      DataGrid11.Columns(7).HeaderText = "M.C.S/C"
      DataGrid11.Columns(7).Visible = False

      On Error Resume Next
      If Not IsNt(Absolute_Position) Then
      End If

   End Sub

   ''' <summary>
   ''' Writes the selected account onto row N_riga with three updates: idconto, a fixed idProgetto
   ''' of 10000001, and idconto1 taken from Conto_Collegato. It then clears the selection and
   ''' reloads DataGrid11.
   ''' </summary>
   Private Sub DCBItems3_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCBItems3.SelectionChangeCommitted
      If DCBItems3.SelectedValue Is Nothing Then Exit Sub
      C_Conto = DCBItems3.SelectedValue
      DCBItems3.Text = DCBItems3.GetItemText(DCBItems3.SelectedItem)
      If IsNt(C_Conto) Then Exit Sub
      On Error Resume Next
      ' The form is disabled while the updates run. Under On Error Resume Next, execution still
      ' reaches the line that enables it again.
      Me.Enabled = False
      If Not IsNt(N_riga) Then
         sql = "update ivaTabellaContiUtili set idconto=" & C_Conto & " where id=" & N_riga
         cn.Execute(sql)
         sql = "update ivaTabellaContiUtili set idProgetto = 10000001  where id=" & N_riga
         cn.Execute(sql)
         sql = "update ivaTabellaContiUtili set idconto1=" & Conto_Collegato(C_Conto) & " where id=" & N_riga
         cn.Execute(sql)
      End If
      ' Both ids are reset, so the next selection in the combo needs a new row to be
      ' double-clicked first.
      C_Conto = 0
      N_riga = 0
      On Error Resume Next
      ridimensiona()
      DCBItems3.Text = "Seleziona"
      DCBItems3.Enabled = False
      Me.Enabled = True
      Me.Cursor = System.Windows.Forms.Cursors.Default
        On Error Resume Next

    End Sub
End Class
