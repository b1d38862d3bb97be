' Lists VAT registrations for a chosen VAT type and sectional and lets the user pick one to
' correct. The user picks a type in Combo4, then a sectional in DCSezionale, then presses Enter or
' Tab in Numero_Ricerca, which runs Ridimensiona to fill DataGrid1. A double-click on a row stores
' the registration in C_fattura, Data_fattura, Sede_Passaggio and N_transizione and turns on
' Command2. Command2 checks the dates again, copies the registration's partitadoppia rows into the
' temporary table and opens the edit form. These selection variables, with C_TipoIva and
' C_Sezionale_Iva, are not declared in this class, so the code that runs after this form reads
' them.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class I_Iva_Modifica
    Inherits System.Windows.Forms.Form
	''' <summary>
	''' Holds the last listing bound to DataGrid1; Ridimensiona replaces it with a new table on each
	''' search.
	''' </summary>
	Public WithEvents Elenco As New DataTable
	''' <summary>
	''' SQL text built piece by piece by Ridimensiona, with one branch for type C and one for the
	''' other types.
	''' </summary>
	Dim Stringa_sql As String
	Dim Command01 As New SqlClient.SqlCommand
	''' <summary>
	''' Keeps a copy of the last listing query text once it has been run.
	''' </summary>
	Dim StringaExportDataGrid1 As String
	''' <summary>
	''' Set on Load from the UltimaDataAcquistir field of sectional 1, then overwritten in
	''' Ridimensiona with F_DataIvaDef for the chosen sectional and type before it is used as the
	''' lower date bound.
	''' </summary>
	Dim DataDefinitiva As Date
	''' <summary>
	''' Site of the double-clicked row, passed to ControllaDate; reset to 0 on Load.
	''' </summary>
	Dim C_Sede As Short
	Dim WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")
	
	
	''' <summary>
	''' Maps the English codes back to the stored ones (P to A, S to V, PD to AR, PS to VR); C and
	''' the Italian codes pass unchanged. Text of three or more characters is ignored, so C_TipoIva
	''' keeps its earlier value.
	''' </summary>
	Private Sub Combo4_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo4.SelectedIndexChanged
        If Not IsNothing.IsNt(Combo4.Text) And Len(Combo4.Text) < 3 Then
            C_TipoIva = Trim(Combo4.Text)
            If C_TipoIva = "P" Then C_TipoIva = "A"
            If C_TipoIva = "S" Then C_TipoIva = "V"
            If C_TipoIva = "PD" Then C_TipoIva = "AR"
            If C_TipoIva = "PS" Then C_TipoIva = "VR"
            DCSezionale.Focus()
        End If
    End Sub

    ''' <summary>
    ''' The empty branches accept only A, AR, C, V, VR and VD; any other one- or two-character text
    ''' is cleared. For example, an English "P" still showing is wiped when the box is entered
    ''' again. The whole text is then selected so typing replaces it.
    ''' </summary>
    Private Sub Combo4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo4.Enter
        On Error Resume Next
        If Not IsNothing.IsNt(Combo4.Text) And Len(Combo4.Text) < 3 Then
            If Combo4.Text = "A" Then
            ElseIf Combo4.Text = "AR" Then
            ElseIf Combo4.Text = "C" Then
            ElseIf Combo4.Text = "V" Then
            ElseIf Combo4.Text = "VR" Then
            ElseIf Combo4.Text = "VD" Then
            Else
                Combo4.Text = ""
            End If
        End If
        With Combo4
            .Select(0, Len(.Text))
        End With
    End Sub
	
	''' <summary>
	''' Enter (13) or Tab (9) applies the same mapping as a list selection; Handled stops the key
	''' from reaching the combo.
	''' </summary>
	Private Sub Combo4_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Combo4.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
            If Not IsNothing.IsNt(Combo4.Text) And Len(Combo4.Text) < 3 Then
                C_TipoIva = Trim(Combo4.Text)
                If C_TipoIva = "P" Then C_TipoIva = "A"
                If C_TipoIva = "S" Then C_TipoIva = "V"
                If C_TipoIva = "PD" Then C_TipoIva = "AR"
                If C_TipoIva = "PS" Then C_TipoIva = "VR"
                DCSezionale.Focus()
            End If
		End If
	End Sub
	
	''' <summary>
	''' Maps the text as the other handlers do and then checks C_TipoIva against the six accepted
	''' codes. Any other value becomes empty, so DCSezionale_Enter sends focus back here. The check
	''' also runs when the text is too long to be mapped, testing the earlier value instead.
	''' </summary>
	Private Sub Combo4_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo4.Leave
        If Not IsNothing.IsNt(Combo4.Text) And Len(Combo4.Text) < 3 Then
            C_TipoIva = Trim(Combo4.Text)
            If C_TipoIva = "P" Then C_TipoIva = "A"
            If C_TipoIva = "S" Then C_TipoIva = "V"
            If C_TipoIva = "PD" Then C_TipoIva = "AR"
            If C_TipoIva = "PS" Then C_TipoIva = "VR"
        End If
        If C_TipoIva = "A" Then
        ElseIf C_TipoIva = "AR" Then
        ElseIf C_TipoIva = "V" Then
        ElseIf C_TipoIva = "C" Then
        ElseIf C_TipoIva = "VR" Then
        ElseIf C_TipoIva = "VD" Then
            Exit Sub
        Else
            C_TipoIva = ""
        End If

	End Sub

	
	''' <summary>
	''' Stores the sectional id, not the shown text, in C_Sezionale_Iva. The shown text is set to
	''' the display member, for example the two-character id prefix followed by the description.
	''' </summary>
	Private Sub DCSezionale_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DCSezionale.SelectionChangeCommitted
        If DCSezionale.SelectedValue Is Nothing Then Exit Sub
		C_Sezionale_Iva = DCSezionale.SelectedValue
		DCSezionale.Text = DCSezionale.GetItemText(DCSezionale.SelectedItem)
        If Not IsNothing.IsNt(C_Sezionale_Iva) Then Numero_Ricerca.Focus()

    End Sub

	''' <summary>
	''' Refuses the sectional until a type has been accepted and sends focus back to Combo4.
	''' </summary>
	Private Sub DCSezionale_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCSezionale.Enter
        If IsNothing.IsNt(C_TipoIva) Then
            Combo4.Focus()
            Exit Sub
        End If
        With DCSezionale : .Select(0, Len(DCSezionale.Text)) : End With
    End Sub
	
	''' <summary>
	''' Enter or Tab moves on to the number field only once a sectional has been committed.
	''' </summary>
	Private Sub DCSezionale_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCSezionale.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If Not IsNothing.IsNt(C_Sezionale_Iva) Then Numero_Ricerca.Focus()
        End If
	End Sub
	''' <summary>
	''' Builds and runs the listing for the chosen type and sectional and sets up the grid. It
	''' returns with no change when either value is missing. On Error Resume Next makes any failing
	''' statement be skipped, such as a CDbl on a non-numeric number or row access on an empty grid.
	''' </summary>
	Private Sub Ridimensiona()
        On Error Resume Next
        If IsNothing.IsNt(C_Sezionale_Iva) Then Exit Sub
        If IsNothing.IsNt(C_TipoIva) Then Exit Sub
        ' Rows must be dated after both this final-print date and DataStartElaborazione, so
        ' registrations already printed in final form are never listed.
        DataDefinitiva = F_DataIvaDef(C_Sezionale_Iva, C_TipoIva)
        ' Like with no wildcard matches only the exact text "C". Other types join contatti for the
        ' company name and keep rows with idcontatto > 0. Type C joins conti for the account name
        ' and keeps accounts whose idgruppi starts with C.
        If Not C_TipoIva Like "C" Then
            Stringa_sql = "SELECT  "
            Stringa_sql = Stringa_sql & vbCrLf & " partitadoppia.SezIva,"
            Stringa_sql = Stringa_sql & vbCrLf & " partitadoppia.TipoIva,"
            Stringa_sql = Stringa_sql & vbCrLf & " partitadoppia.NumeroFattura,"
            Stringa_sql = Stringa_sql & vbCrLf & " partitadoppia.datatransazione,"
            Stringa_sql = Stringa_sql & vbCrLf & " partitadoppia.idsede,"
            Stringa_sql = Stringa_sql & vbCrLf & " partitadoppia.NumeroTransazione, "
            Stringa_sql = Stringa_sql & vbCrLf & " contatti.NomeSocietà,"
            Stringa_sql = Stringa_sql & vbCrLf & " partitadoppia.numerofatturaacquisto,"
            Stringa_sql = Stringa_sql & vbCrLf & " partitadoppia.DataFattura"
            Stringa_sql = Stringa_sql & vbCrLf & " FROM partitadoppia  "
            Stringa_sql = Stringa_sql & vbCrLf & " left JOIN contatti ON partitadoppia.IDContatto = contatti.IdContatto"
            ' The trailing % makes a prefix match, so type A lists both A and AR rows, and V lists
            ' V, VR and VD.
            Stringa_sql = Stringa_sql & vbCrLf & " where partitadoppia.TipoIva like '" & C_TipoIva & "%'"
            Stringa_sql = Stringa_sql & vbCrLf & " and partitadoppia.Seziva = " & C_Sezionale_Iva
            Stringa_sql = Stringa_sql & vbCrLf & " and  partitadoppia.idcontatto >0 "
            Stringa_sql = Stringa_sql & vbCrLf & " and partitadoppia.datatransazione >  " & (StringaData(DataDefinitiva))
            Stringa_sql = Stringa_sql & vbCrLf & " and partitadoppia.datatransazione > " & (DataStartElaborazione())
            ' A typed number gives a window of eleven numbers ending at it. For example, 125 gives
            ' Between 115 and 125. A blank field lists every number. Only this branch has the
            ' number filter.
            If Not IsNothing.IsNt(Numero_Ricerca.Text) Then
                Stringa_sql = Stringa_sql & vbCrLf & " and partitadoppia.NumeroFattura Between " & CDbl(Numero_Ricerca.Text) - 10
                Stringa_sql = Stringa_sql & vbCrLf & " and  " & CDbl(Numero_Ricerca.Text)
            End If
            ' The group by names every selected column, so rows that match in all nine values show
            ' as one line.
            Stringa_sql = Stringa_sql & vbCrLf & " group by  "
            Stringa_sql = Stringa_sql & vbCrLf & " partitadoppia.SezIva,"
            Stringa_sql = Stringa_sql & vbCrLf & " partitadoppia.TipoIva,"
            Stringa_sql = Stringa_sql & vbCrLf & " partitadoppia.NumeroFattura,"
            Stringa_sql = Stringa_sql & vbCrLf & " partitadoppia.DataTransazione,"
            Stringa_sql = Stringa_sql & vbCrLf & " partitadoppia.idsede,"
            Stringa_sql = Stringa_sql & vbCrLf & " partitadoppia.NumeroTransazione, "
            Stringa_sql = Stringa_sql & vbCrLf & " contatti.NomeSocietà,"
            Stringa_sql = Stringa_sql & vbCrLf & " partitadoppia.numerofatturaacquisto,"
            Stringa_sql = Stringa_sql & vbCrLf & " partitadoppia.DataFattura"
            ' The order is by registration date and then by number, so the newest matching
            ' registrations come last.
            Stringa_sql = Stringa_sql & vbCrLf & " order by "
            Stringa_sql = Stringa_sql & vbCrLf & " partitadoppia.DataTransazione,"
            Stringa_sql = Stringa_sql & vbCrLf & " partitadoppia.NumeroFattura"
        Else
            Stringa_sql = "SELECT  "
            Stringa_sql = Stringa_sql & vbCrLf & " partitadoppia.SezIva,"
            Stringa_sql = Stringa_sql & vbCrLf & " partitadoppia.TipoIva,"
            Stringa_sql = Stringa_sql & vbCrLf & " partitadoppia.NumeroFattura,"
            Stringa_sql = Stringa_sql & vbCrLf & " partitadoppia.datatransazione,"
            Stringa_sql = Stringa_sql & vbCrLf & " partitadoppia.idsede,"
            Stringa_sql = Stringa_sql & vbCrLf & " partitadoppia.NumeroTransazione, "
            Stringa_sql = Stringa_sql & vbCrLf & " conti.Nomeconto,"
            Stringa_sql = Stringa_sql & vbCrLf & " partitadoppia.numerofatturaacquisto,"
            Stringa_sql = Stringa_sql & vbCrLf & " partitadoppia.DataFattura"
            Stringa_sql = Stringa_sql & vbCrLf & " FROM partitadoppia  "
            Stringa_sql = Stringa_sql & vbCrLf & " left JOIN conti ON partitadoppia.IDConto = conti.IdConto"
            Stringa_sql = Stringa_sql & vbCrLf & " where "
            Stringa_sql = Stringa_sql & vbCrLf & " partitadoppia.TipoIva like '" & C_TipoIva & "%'"
            Stringa_sql = Stringa_sql & vbCrLf & " and partitadoppia.Seziva = " & C_Sezionale_Iva
            Stringa_sql = Stringa_sql & vbCrLf & " and partitadoppia.datatransazione >  " & (StringaData(DataDefinitiva))
            Stringa_sql = Stringa_sql & vbCrLf & " and partitadoppia.datatransazione > " & (DataStartElaborazione())
            Stringa_sql = Stringa_sql & vbCrLf & " and  conti.idgruppi like 'C%' "
            Stringa_sql = Stringa_sql & vbCrLf & " group by  "
            Stringa_sql = Stringa_sql & vbCrLf & " partitadoppia.SezIva,"
            Stringa_sql = Stringa_sql & vbCrLf & " partitadoppia.TipoIva,"
            Stringa_sql = Stringa_sql & vbCrLf & " partitadoppia.NumeroFattura,"
            Stringa_sql = Stringa_sql & vbCrLf & " partitadoppia.datatransazione,"
            Stringa_sql = Stringa_sql & vbCrLf & " partitadoppia.idsede,"
            Stringa_sql = Stringa_sql & vbCrLf & " partitadoppia.NumeroTransazione, "
            Stringa_sql = Stringa_sql & vbCrLf & " conti.Nomeconto,"
            Stringa_sql = Stringa_sql & vbCrLf & " partitadoppia.numerofatturaacquisto,"
            Stringa_sql = Stringa_sql & vbCrLf & " partitadoppia.DataFattura"
            Stringa_sql = Stringa_sql & vbCrLf & " order by "
            Stringa_sql = Stringa_sql & vbCrLf & " partitadoppia.DataTransazione,"
            Stringa_sql = Stringa_sql & vbCrLf & " partitadoppia.NumeroFattura"
        End If

        ' Apri_Cs opens cs before the command is made from it. Load reads the whole reader into
        ' the new table before the command is disposed and the connection closed.
        Apri_Cs()
        Elenco = New DataTable
        Command01 = cs.CreateCommand()
        Command01.CommandText = Stringa_sql
        StringaExportDataGrid1 = Command01.CommandText
        Elenco.Clear()
        Elenco.Load(Command01.ExecuteReader)
        Command01.Dispose()
        DataGrid1.InitializeLifetimeService()
        Dim bs As New BindingSource(Elenco, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = bs
        Cs_close(cs, Command01)
        ' Column indexes follow the SELECT order: 2 is NumeroFattura, 3 datatransazione, 7
        ' numerofatturaacquisto and 8 DataFattura. Reordering the SELECT moves these headers and
        ' the hidden columns.
        DataGrid1.Columns(2).HeaderText = "Nr.Rep.Fatt."
        DataGrid1.Columns(7).HeaderText = "N.Fatt."
        DataGrid1.Columns(8).HeaderText = "Data Fatt."
        DataGrid1.Columns(3).HeaderText = "Data Reg."
        DataGrid1.AutoResizeColumns()
        DataGrid1.RowTemplate.Height = 24
        DataGrid1.ReadOnly = True
        On Error Resume Next
        On Error Resume Next
        ' Each column is also made read-only, on top of the grid-wide ReadOnly set just above.
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next
        ' Columns 0 and 1 (SezIva and TipoIva) are hidden because the combos already show them.
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Visible = False
        DataGrid1.Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGrid1.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        ' With nine columns the loop runs from 4 to 5, hiding idsede and NumeroTransazione and
        ' leaving the name, purchase number and invoice date shown. Double-click still reads the
        ' hidden cells by name.
        For i = 4 To DataGrid1.Columns.Count - 4
            DataGrid1.Columns(i).Visible = False
        Next
        ' Clears the default selection so no row looks chosen before a double-click. With no rows
        ' these lines fail and are skipped.
        DataGrid1.Rows(0).Selected = False
        DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False

        DataGrid1.Rows(DataGrid1.CurrentRow.Index).Selected = False
        TraduciFormDataGrid_I_Iva_Modifica()

    End Sub
	
	''' <summary>
	''' Goes ahead only when a type, a sectional and a double-clicked row are set. A date that fails
	''' either check shows the message and closes the form.
	''' </summary>
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        If Not IsNothing.IsNt(C_Sezionale_Iva) And Not IsNothing.IsNt(C_TipoIva) Then
            If Not IsNothing.IsNt(C_fattura) And Not IsNothing.IsNt(Sede_Passaggio) And Not IsNothing.IsNt(N_transizione) Then
                If Not ControllaDate(Data_fattura, Data_fattura, 0, Sede_Passaggio) Then
                    MsgBox("Data inferiore alla data stampata in definitivo! ", MsgBoxStyle.Critical)
                    Close()
                    Exit Sub
                End If

                ' The date must be strictly later than the final-print date. For example, a
                ' registration dated the same day as the final print is refused.
                If Not Data_fattura > F_DataIvaDef(C_Sezionale_Iva, C_TipoIva) Then
                    MsgBox("Data inferiore alla data stampata in definitivo! ", MsgBoxStyle.Critical)
                    Close()
                    Exit Sub
                End If

                ' Type C opens its own form and hides this one without copying any rows.
                If C_TipoIva = "C" Then
                    LoadForm("I_IvaCorrispettiviCorr", True)
                    Me.Hide()
                    Exit Sub
                End If
                ' Before the copy, null idpagamento values on the chosen registration's rows are
                ' set to 0 in partitadoppia itself, so the copied rows carry 0.
                CreaTemp()
                cn.Execute("update    partitadoppia set idpagamento =0 where idpagamento is null and NumeroTransazione = " & N_transizione & "  and seziva = " & C_Sezionale_Iva & " and numerofattura = " & C_fattura)
                ' Empties the temporary table so it holds only the rows of this registration.
                EseguiSqlComm("delete  from " & NomeTemp)
                ' An error from the ALTER, such as the column already being there, is skipped and
                ' the copy goes on.
                On Error Resume Next
                EseguiSqlComm("alter table  " & NomeTemp & " add idsedeamm int null")
                ' The INSERT column list and the SELECT list pair by position, so idtransazione
                ' lands in idautonumber. A column added to one list must go at the same place in
                ' the other.
                TblInput = "INSERT "
                TblInput = TblInput & " INTO " & NomeTemp & " "
                TblInput = TblInput & " ("
                TblInput = TblInput & " NumeroTransazione, "
                TblInput = TblInput & " Aliquota, "
                TblInput = TblInput & " IdConto, "
                TblInput = TblInput & " idcontatto, "
                TblInput = TblInput & " DataTransazione, "
                TblInput = TblInput & " IdValuta,"
                TblInput = TblInput & " Description,"
                TblInput = TblInput & " QuotaDeduzione,"
                TblInput = TblInput & " ImportoDepositi, "
                TblInput = TblInput & " ImportoPrelievi, "
                TblInput = TblInput & " EuroDepositi, "
                TblInput = TblInput & " EuroPrelievi, "
                TblInput = TblInput & " IdGruppo,"
                TblInput = TblInput & " IdSede,"
                TblInput = TblInput & " IdProgettoRendiconto,"
                TblInput = TblInput & " IdProgetto, "
                TblInput = TblInput & " DataReport, "
                TblInput = TblInput & " Ref_Nr, "
                TblInput = TblInput & " TraIva,"
                TblInput = TblInput & " SezIva,"
                TblInput = TblInput & " NumeroFattura, "
                TblInput = TblInput & " tipoiva, "
                TblInput = TblInput & " DataFattura,"
                TblInput = TblInput & " NumeroFatturaAcquisto,"
                TblInput = TblInput & " TassoCambio,"
                TblInput = TblInput & " idautonumber,"
                TblInput = TblInput & " idpagamento,"
                TblInput = TblInput & " idsedecompetenza "
                TblInput = TblInput & ", idsedeamm "
                TblInput = TblInput & " )"
                TblInput = TblInput & " SELECT "
                TblInput = TblInput & " NumeroTransazione,"
                TblInput = TblInput & " Aliquota, "
                TblInput = TblInput & " IDConto, "
                TblInput = TblInput & " idcontatto, "
                TblInput = TblInput & " DataTransazione,"
                TblInput = TblInput & " IdValuta, "
                TblInput = TblInput & " Description, "
                TblInput = TblInput & " QuotaDeduzione, "
                TblInput = TblInput & " ImportoDepositi,"
                TblInput = TblInput & " ImportoPrelievi, "
                TblInput = TblInput & " EuroDepositi,"
                TblInput = TblInput & " EuroPrelievi, "
                TblInput = TblInput & " idgruppo, "
                TblInput = TblInput & " IdSede,"
                TblInput = TblInput & " idprogettorendiconto, "
                TblInput = TblInput & " IdProgetto, "
                TblInput = TblInput & " DataReport, "
                TblInput = TblInput & " Ref_Nr, "
                TblInput = TblInput & " TraIva, SezIva, "
                TblInput = TblInput & " NumeroFattura,"
                TblInput = TblInput & " tipoiva, "
                TblInput = TblInput & " DataFattura, "
                TblInput = TblInput & " NumeroFatturaAcquisto, "
                TblInput = TblInput & " TassoCambio, "
                TblInput = TblInput & " idtransazione, "
                TblInput = TblInput & " idpagamento,"
                TblInput = TblInput & " idsedecompetenza "
                TblInput = TblInput & ", idsedeamm "
                TblInput = TblInput & " From  partitadoppia"
                ' Rows are chosen by transaction number, sectional and invoice number together and
                ' copied in traiva order.
                TblInput = TblInput & " where NumeroTransazione = " & N_transizione
                TblInput = TblInput & " and seziva = " & C_Sezionale_Iva
                TblInput = TblInput & " and numerofattura = " & C_fattura
                TblInput = TblInput & " order by traiva"
                ' From here an error shows its message and leaves the routine without opening the
                ' edit form.
                On Error GoTo L0
                cn.Execute(TblInput)
                LoadForm("I_Iva_ModificaModifica", True)

                ' Command2 is turned off so the copy cannot run twice; a new double-click turns it
                ' on again.
                Command2.Enabled = False
                Me.Hide()
            End If
        End If

        Exit Sub
' Reached only from the INSERT or the opening of the edit form; shows the error text and leaves
' the form open.
L0:
        MsgBox(Err.Description)
        Exit Sub
    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Close()
    End Sub

    ''' <summary>
    ''' Reads the row's values by column name, so the hidden columns still supply them. Data_fattura
    ''' takes the registration date (datatransazione), not DataFattura. If either date check fails,
    ''' the selection is cleared and focus goes back to the type box. Otherwise Command2 is turned
    ''' on.
    ''' </summary>
    Private Sub DataGrid1_DoubleClick(sender As Object, e As EventArgs) Handles DataGrid1.DoubleClick
        On Error Resume Next
        C_fattura = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("NumeroFattura").Value
        Data_fattura = FormatDateTime(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("datatransazione").Value, DateFormat.ShortDate)
        C_Sede = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value
        Sede_Passaggio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value
        N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
        Nrmov.Text = N_transizione
        If ControllaDate(Data_fattura, Data_fattura, 10000001, C_Sede) = False Then GoTo Non_trovata
        If DataDefinitivaLeggi(Data_fattura) = False Then GoTo Non_trovata
        Command2.Enabled = True
        Command2.Focus()
        Exit Sub
Non_trovata:
        C_fattura = 0
        Close_rrcd()
        Combo4.Focus()

    End Sub
    ''' <summary>
    ''' Fills the sectional combo with its id as value and the text of the id's first two characters
    ''' plus the description. English clients get the codes C, P, PD, S and PS, which the Combo4
    ''' handlers map back.
    ''' </summary>
    Private Sub I_Iva_Modifica_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormI_Iva_Modifica()
        Me.Text = F_Versione()
        If IsNothing.IsNt(Id_SedeGlobale) Then
            IdSedeGlobal()
        End If
        CaricaCB(DCSezionale, "SELECT IvaSezionale.ID,  LEFT(CAST(id AS NVARChar(18)), 2) + ' ' + descrizione  as descrizione From IvaSezionale  ORDER BY ivasezionale.id",
           "descrizione", "id")

        On Error Resume Next
        If Id_LinguaClient = "EN" Then
            With Combo4
                .Items.Add("C")
                .Items.Add("P")
                .Items.Add("PD")
                .Items.Add("S")
                .Items.Add("PS")
            End With
        Else
            With Combo4
                .Items.Add("A")
                .Items.Add("AR")
                .Items.Add("C")
                .Items.Add("V")
                .Items.Add("VR")
            End With
        End If
        ' rrcd0 is opened on sectional 1 only to read a starting value for DataDefinitiva, and
        ' Close_rrcd releases it at once.
        TblInput = " select * from ivasezionale where id = 1"
        rrcd0.Open(TblInput, cn, 1, 2)
        If rrcd0.EOF = False Then
            DataDefinitiva = rrcd0.Fields("UltimaDataAcquistir").Value
        End If
        Close_rrcd()
        ' Clearing the row values means Command2 finds no selected registration until a
        ' double-click.
        C_fattura = 0
        C_Sede = 0
        Sede_Passaggio = 0
        N_transizione = 0
        Nrmov.Text = 0
        On Error Resume Next
    End Sub

    ''' <summary>
    ''' Back_Form runs on every close, including the closes after a failed date check in
    ''' Command2_Click.
    ''' </summary>
    Private Sub I_Iva_Modifica_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Back_Form()
    End Sub

    ''' <summary>
    ''' Entering the number field selects its text and turns off Command2, so a new search needs a
    ''' new pick from the grid.
    ''' </summary>
    Private Sub Numero_Ricerca_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Numero_Ricerca.Enter
        With Numero_Ricerca : .Select(0, Len(.Text)) : End With
        Command2.Enabled = False
    End Sub

    ''' <summary>
    ''' Enter or Tab runs the search; other keys type into the field as usual.
    ''' </summary>
    Private Sub Numero_Ricerca_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Numero_Ricerca.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            Ridimensiona()
        End If

    End Sub

    ''' <summary>
    ''' Only F12 acts here. Rows built by Ridimensiona start at height 24, and F12 makes them
    ''' smaller.
    ''' </summary>
    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        If eventArgs.KeyCode = Keys.F12 Then
            ' Sets the height of the rows shown, and of rows created later, to 19.
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        Else
        End If
    End Sub
    ''' <summary>
    ''' Sets the label and button texts from Id_LinguaClient; any code other than EN, ES, PO or FR,
    ''' including an empty one, gets the Italian texts.
    ''' </summary>
    Private Sub TraduciFormI_Iva_Modifica()
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Me.Command2.Text = "Edit"
                Me.Label18.Text = "Kind of Invoice"
                Me.Label19.Text = "Sectional Iva"
                Me.Label21.Text = "Edit Invoices"
                Me.Label22.Text = "Invoice Nr."
                Me.Label3.Text = "Record Nr. PN"
            Case "ES"
                Me.Command2.Text = "Enmendar"
                Me.Label18.Text = "Tipo Factura"
                Me.Label19.Text = "Seccional Iva"
                Me.Label21.Text = "Enmendarfaturas"
                Me.Label22.Text = "Factura Nr."
                Me.Label3.Text = "No hay registro PN"
            Case "PO"
                Me.Command2.Text = "Fixar"
                Me.Label18.Text = "Tipo de Fatura"
                Me.Label19.Text = "Corte Iva"
                Me.Label21.Text = "Correção facturas"
                Me.Label22.Text = "Factura Nr."
                Me.Label3.Text = "Nr. Inscrição PN"
            Case "FR"
                Me.Command2.Text = "Fixer"
                Me.Label18.Text = "Type facture"
                Me.Label19.Text = "Coupe Iva"
                Me.Label21.Text = "Correction les factures"
                Me.Label22.Text = "Facture Nr."
                Me.Label3.Text = "Enregistrement Nr PN"

            Case Else
                Me.Command2.Text = "Correggi"
                Me.Label18.Text = "Tipo Fattura"
                Me.Label19.Text = "Sezionale Iva"
                Me.Label21.Text = "Correzione  Fatture"
                Me.Label22.Text = "Nr. Fattura"
                Me.Label3.Text = "Nr registrazione PN"
        End Select
    End Sub
End Class
