' Lists ledger transactions from Partitadoppia for one chosen sede and prints them as a series of
' registration receipts. The user picks a sede in DataCombo1. They then give either a start/end
' transaction number (Text1/Text2) or a date range (DataInCover/DataFinCover), and Ridimensiona
' reloads DataGrid1 with the matching rows. Command1 turns the same filter into a number range and
' hands it to the report routines. It can then store the highest printed number in CoverList.
' CaricaNumero reads that stored number back, so the next run proposes the number that follows it.
Imports System.Drawing
Imports System.Data.SqlClient

Friend Class StampaCovers
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Selected sede id, shared by every query and the CoverList update; set from the combo and
    ''' also overwritten by a grid double-click.
    ''' </summary>
    Dim C_Sede As Double

    Dim Command01 As New SqlClient.SqlCommand
    ''' <summary>
    ''' Current row and first visible row saved on double-click, so Ridimensiona can scroll back to
    ''' the same place after reloading.
    ''' </summary>
    Dim PosDgv1 As Integer
    Dim PosStart1 As Integer

    ''' <summary>
    ''' Keeps the last SQL text run for the grid.
    ''' </summary>
    Dim StringaExportDataGrid1 As String
    Dim N_Start As Double
    Dim N_End As Double
    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")
    ''' <summary>
    ''' Proposes a start number one past the last stored in CoverList for the sede, e.g. a stored
    ''' 250 gives 251; with no stored value i stays 0 and the proposal is 1.
    ''' </summary>
    Private Sub CaricaNumero()

        If IsNt(C_Sede) = True Then Exit Sub
        i = 0
        If Not IsNt(CaricaValore("CoverList", "numerotransazione", "idsede", C_Sede)) Then i = CaricaValore("CoverList", "numerotransazione", "idsede", C_Sede)

        Text1.Text = i + 1

    End Sub
    ''' <summary>
    ''' Rebuilds and runs the grid query from the form's filters, then rebinds and formats
    ''' DataGrid1.
    ''' </summary>
    Private Sub Ridimensiona()
        On Error Resume Next
        If IsNt(C_Sede) = True Then Exit Sub
        ' Nothing to filter on: returns when neither a start number nor a start date is given, or
        ' when a start date is given without an end date.
        If IsNt(Text1.Text) = True And IsNt(DataInCover.Text) = True Then Exit Sub
        If IsNt(DataInCover.Text) = False And IsNt(DataFinCover.Text) Then Exit Sub

        sql = "SELECT "
        sql = sql & vbCrLf & " NumeroTransazione, "
        sql = sql & vbCrLf & " DataTransazione, "
        sql = sql & vbCrLf & " Datareport, "
        sql = sql & vbCrLf & " Description, "
        sql = sql & vbCrLf & " Partitadoppia.IdSede, "
        sql = sql & vbCrLf & " idprogettorendiconto,"
        sql = sql & vbCrLf & " Idtransazione"
        sql = sql & vbCrLf & " From Partitadoppia inner join conti on conti.idconto=partitadoppia.idconto"
        Dim FiltroDate As Boolean = False
        sql = sql & vbCrLf & " Where "
        ' Number filters take precedence over dates; the date range is used only when Text1 is
        ' empty. Text1 = 100 alone gives NumeroTransazione > 99, that is 100 onward.
        If IsNt(Text1.Text) = False And IsNt(Text2.Text) = True Then
            sql = sql & " (NumeroTransazione > " & Text1.Text - 1 & ")"
            sql = sql & vbCrLf & " AND "
        ElseIf IsNt(Text1.Text) = False And IsNt(Text2.Text) = False Then
            sql = sql & " (NumeroTransazione between " & CDbl(Text1.Text) & " and " & CDbl(Text2.Text) & ")"
            sql = sql & vbCrLf & " AND "
        ElseIf IsNt(Text1.Text) = True And IsNt(DataInCover.Text) = False And IsNt(DataFinCover.Text) = False Then
            sql = sql & " (DataTransazione between @DataIn and @DataFin)"
            FiltroDate = True
            sql = sql & vbCrLf & " AND "
        End If
        'inizio sede
        If IsNt(C_Sede) = False Then
            sql = sql & " (Partitadoppia.idsede = " & C_Sede & ")"
            sql = sql & vbCrLf & " AND "
        End If
        ' With Check3 ticked, rows are further limited to accounts with idmastro 4, or idmastro 3
        ' with idgruppi starting with B.
        If Check3.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " (( Importodepositi >0)"
            sql = sql & vbCrLf & " and ((conti.idmastro= 4) OR " & " ((conti.IdMastro = 3) AND (conti.idgruppi LIKE 'B%'))))"
        Else
            sql = sql & vbCrLf & " (  Importodepositi >0)"
        End If
        sql = sql & vbCrLf & " ORDER BY NumeroTransazione, DataReport"

        Apri_Cs()
        Dim Elemento_2 As New DataTable

        Command01 = cs.CreateCommand()
        ' From here an error jumps to Errore_Command1, whose Resume Next continues at the
        ' statement after the one that failed.
        On Error GoTo Errore_Command1
        Command01.CommandText = sql
        If FiltroDate Then
            Command01.Parameters.Add("@DataIn", SqlDbType.DateTime).Value = CDate(DataInCover.Text)
            Command01.Parameters.Add("@DataFin", SqlDbType.DateTime).Value = CDate(DataFinCover.Text)
        End If
        StringaExportDataGrid1 = Command01.CommandText

        Elemento_2.Clear()
        Elemento_2.Load(Command01.ExecuteReader)

        Command01.Dispose()

        DataGrid1.InitializeLifetimeService()
        Dim BS_1 As New BindingSource(Elemento_2, Nothing)

        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = BS_1

        If Not DataGrid1.DataSource Is Nothing Then
            ' Replaces every header with an auto-filter header cell, so columns can be filtered
            ' from the grid header.
            For Each C As DataGridViewColumn In DataGrid1.Columns
                C.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(C.HeaderCell)
                'style used for weird font settings
                C.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If

        DataGrid1.RowTemplate.Height = 19

        Cs_close(cs, Command01)

        ' The grid is set writable while binding and locked again afterwards, along with each
        ' column.
        DataGrid1.ReadOnly = True
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns.Item(i).ReadOnly = True
        Next i

        ' Column indexes follow the SELECT list order; reordering the SELECT would mislabel these
        ' columns. Sede, booking and transaction id stay hidden but are still read by name
        ' elsewhere.
        DataGrid1.Columns(0).HeaderText = "N.Registrazione"
        DataGrid1.Columns(0).Width = 120
        DataGrid1.Columns(1).HeaderText = "Data Reg."
        DataGrid1.Columns(1).Width = 120
        DataGrid1.Columns(2).HeaderText = "Data Rep."
        DataGrid1.Columns(2).Width = 120
        DataGrid1.Columns(3).HeaderText = "Descrizione movimento"
        DataGrid1.Columns(3).Width = 350
        DataGrid1.Columns(4).Visible = False
        DataGrid1.Columns(4).HeaderText = "Sede"
        DataGrid1.Columns(5).Visible = False
        DataGrid1.Columns(5).HeaderText = "Nr.Booking"
        DataGrid1.Columns(6).Visible = False
        DataGrid1.Columns(6).HeaderText = "Tipo"
        On Error Resume Next
        ' Clears the default selection of the first row, then restores the scroll position and row
        ' saved by the last double-click.
        DataGrid1.Rows(0).Selected = False
        If IsNt(PosDgv1) = False Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If
        Exit Sub
Errore_Command1:
        Resume Next

    End Sub
    ''' <summary>
    ''' Choosing a sede loads its next proposed number and enables the grid and the print button.
    ''' </summary>
    Private Sub DataCombo1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DataCombo1.SelectionChangeCommitted

        If DataCombo1.SelectedValue Is Nothing Then Exit Sub
        C_Sede = DataCombo1.SelectedValue
        DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)
        If IsNt(C_Sede) = True Then Exit Sub
        CaricaNumero()
        Text1.Focus()
        DataGrid1.Enabled = True
        Command1.Enabled = True
        Text1.Focus()

    End Sub
    ''' <summary>
    ''' Enter (13) or Tab (9) confirms the sede like a selection, and also reloads the grid.
    ''' </summary>
    Private Sub DataCombo1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            e.Handled = True
            If IsNt(C_Sede) = True Then DataCombo1.Focus() : Exit Sub
            If IsNt(C_Sede) = False Then CaricaNumero()
            Ridimensiona()
            Cursor = Cursors.Default
            DataGrid1.Enabled = True
            Command1.Enabled = True
            Text1.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Prints the receipts for the current filter, then optionally records the last printed number
    ''' for the sede.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        If IsNt(DataGrid1.Rows.Count) = True Then Exit Sub
        If IsNt(C_Sede) = True Then Exit Sub
        If IsNt(Text1) = True And IsNt(DataInCover.Text) = True Then Exit Sub
        If IsNt(DataInCover.Text) = False And IsNt(DataFinCover.Text) Then Exit Sub
        ' Reloads first so the grid reflects the filters, since the end number may be taken from
        ' its last row.
        Ridimensiona()
        N_Start = 0
        N_End = 0
        If IsNt(DataGrid1.Rows.Count) = True Then Exit Sub
        If IsNt(Text2.Text) = False Then
            N_Start = Text1.Text + 0
            N_End = Text2.Text + 0
        Else
            If IsNt(Text1.Text) = False Then
                N_Start = Text1.Text + 0
                C_rig = 0
                C_rig = DataGrid1.Rows.Count - 1
                N_riga = DataGrid1.Rows(C_rig).Cells("numerotransazione").Value
                N_End = N_riga
            End If
        End If
        Dim BooleanCheck3 As Boolean
        BooleanCheck3 = (Check3.CheckState <> 0)
        Cursor = Cursors.AppStarting
        ' The date strings are passed only when both dates are set; otherwise zeros and empty
        ' strings go in their place.
        If IsNt(DataInCover.Text) = False And IsNt(DataFinCover.Text) = False Then
            CreaStampaSerieRegistrazionePdDataTransazione(N_Start, N_End, BooleanCheck3, C_Sede, Nothing, Nothing, DataInCover.Text, DataFinCover.Text)
            RefreshLinksTable("StampaRegistrazione")
        Else
            CreaStampaSerieRegistrazionePdDataTransazione(N_Start, N_End, BooleanCheck3, C_Sede, 0, 0, "", "")
            RefreshLinksTable("StampaRegistrazione")
        End If
        ' V_vellalor chooses which of the two receipt report objects is opened.
        If V_vellalor = True Then
            AccessReport(Percorso_db, "dbo_StampaRicevutaTabellaVellalor", 2)
        Else
            AccessReport(Percorso_db, "dbo_StampaRicevutaTabella", 2)
        End If
        Cursor = Cursors.Default

        If IsNt(N_End) = True Or IsNt(C_Sede) = True Then Exit Sub

        ' Saving is optional; answering No leaves CoverList unchanged.
        If MsgBox(S_Salvo, MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        sql = "select * from  CoverList"
        sql = sql & vbCrLf & "  where"
        sql = sql & vbCrLf & "  idsede=" & C_Sede

        ' One CoverList row per sede is kept: created on first save, and otherwise only ever
        ' raised, so printing an older range never lowers the stored number.
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd1.EOF Then
            rrcd1.AddNew()
            rrcd1.Fields("numerotransazione").Value = N_End
            rrcd1.Fields("idprogetto").Value = 0
            rrcd1.Fields("idsede").Value = C_Sede
        Else
            If rrcd1.Fields("numerotransazione").Value < N_End Then rrcd1.Fields("numerotransazione").Value = N_End
        End If
        rrcd1.Update()
        rrcd1.Close()
    End Sub
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Remembers the clicked row and takes its transaction number and sede, so a following print
    ''' and grid reload use them.
    ''' </summary>
    Private Sub DataGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid1.DoubleClick
        If IsNt(DataGrid1.Rows.Count) = True Then Exit Sub
        On Error Resume Next
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
        C_Sede = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value
        Command1.Focus()
    End Sub


    ''' <summary>
    ''' Reloads the combo with only the sedi that have rows in Partitadoppia, grouped so each
    ''' appears once, and shows the name of the current sede.
    ''' </summary>
    Private Sub CaricaSedi()
        sql = "SELECT P.IdSede, Città "
        sql = sql & vbCrLf & " From ElencoSedi ES inner join partitadoppia P on Es.idsede = P.idsede"
        sql = sql & vbCrLf & " Group By P.IdSede, Città ORDER BY Città"

        CaricaCB(DataCombo1, sql, "Città", "idSede")
        DataCombo1.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)

    End Sub

    ''' <summary>
    ''' The combo is first filled from all sedi, and CaricaSedi below fills it again with the
    ''' narrower list.
    ''' </summary>
    Private Sub StampaCovers_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Me.Text = F_Versione()
        CaricaCB(DataCombo1, "SELECT IdSede, Città, IdStato From ElencoSedi ORDER BY Città", "Città", "idSede")

        ' CoverList is created on each load; if the CREATE fails, for example because the table
        ' already exists, Resume Next carries on with the load.
        On Error Resume Next
        sql = "CREATE TABLE [CoverList]("
        sql = sql & vbCrLf & "   [Id] [int] IDENTITY(1,1) NOT NULL,"
        sql = sql & vbCrLf & "   [idProgetto] [int] NULL,"
        sql = sql & vbCrLf & "   [idSede] [int] NULL,"
        sql = sql & vbCrLf & "   [NumeroTransazione] [int] NULL"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)
        On Error Resume Next

        TraduciFormStampaCovers()
        CaricaSedi()
        Ridimensiona()
        Close_rrcd()

    End Sub
    Private Sub StampaCovers_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next

        Back_Form()

    End Sub

    ''' <summary>
    ''' Selecting the whole text on entry lets typing replace the value.
    ''' </summary>
    Private Sub Text1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text1.Enter

        With Text1
            .Select(0, Len(.Text))
        End With
        On Error Resume Next
    End Sub

    ''' <summary>
    ''' Enter or Tab reloads the grid and moves on to the end number; Text2 then moves to the start
    ''' date, giving a fixed focus chain.
    ''' </summary>
    Private Sub Text1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            Ridimensiona()
            Text2.Focus()
        End If
    End Sub

    Private Sub Text2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text2.Enter

        On Error Resume Next
        With Text2
            .Select(0, Len(.Text))
        End With

    End Sub

    Private Sub Text2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text2.KeyPress

        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            Ridimensiona()
            DataInCover.Focus()
        End If

    End Sub

    ''' <summary>
    ''' F12 resets every row to the 19-pixel height set in Ridimensiona.
    ''' </summary>
    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp

        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        If eventArgs.KeyCode <> Keys.F12 Then
        Else
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        End If

    End Sub

    Private Sub DataInCover_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataInCover.Enter

        With DataInCover
            .Select(0, Len(.Text))
        End With

    End Sub

    ''' <summary>
    ''' Enter or Tab validates the start date through FormatData. If it is valid, the date is copied
    ''' into both date fields and the number filters are cleared, since Ridimensiona would otherwise
    ''' prefer them.
    ''' </summary>
    Private Sub DataInCover_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataInCover.KeyPress

        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            DataFinCover.Enabled = True
            Val_Data = DataInCover.Text
            FormatData(Val_Data, Risultato_Data)
            If Risultato_Data = True Then
                DataInCover.Text = Val_Data
                DataFinCover.Text = Val_Data
                Text1.Text = ""
                Text2.Text = ""
            End If

            DataFinCover.Focus()
        End If

    End Sub

    Private Sub DataFinCover_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataFinCover.Enter

        With DataFinCover
            .Select(0, Len(.Text))
        End With

    End Sub

    ''' <summary>
    ''' Reloads only when an end date is present; a valid date also clears the number filters so the
    ''' date range is used.
    ''' </summary>
    Private Sub DataFinCover_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataFinCover.KeyPress

        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If IsNt(DataFinCover.Text) = False Then
                Val_Data = DataFinCover.Text
                FormatData(Val_Data, Risultato_Data)
                If Risultato_Data = True Then
                    DataFinCover.Text = Val_Data
                    Text1.Text = ""
                    Text2.Text = ""
                End If
                Ridimensiona()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Sets the labels from the client language code; any code other than the four listed gets the
    ''' Case Else texts.
    ''' </summary>
    Private Sub TraduciFormStampaCovers()

        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Label1.Text = "Start"
                Label14.Text = "Only Expenditures"
                Label2.Text = "Branch"
                Label21.Text = "Records"
                Label38.Text = "From"
                Label39.Text = "To"
                Label4.Text = "End"

            Case "ES"
                Label1.Text = "Começar"
                Label14.Text = "Sólo gastos"
                Label2.Text = " Filial"
                Label21.Text = "Registros"
                Label38.Text = "De"
                Label39.Text = "Para"
                Label4.Text = "Fim"

            Case "PO"
                Label1.Text = "Comenzar"
                Label14.Text = "Apenas despesas"
                Label2.Text = "Rama"
                Label21.Text = "Registros"
                Label38.Text = "De"
                Label39.Text = "A"
                Label4.Text = "Fin"
            Case "FR"
                Label1.Text = "Commencer"
                Label14.Text = "Seulement les dépenses"
                Label2.Text = "Oficine"
                Label21.Text = "Enregistrements"
                Label38.Text = "Depuis"
                Label39.Text = "À"
                Label4.Text = "Fin"

            Case Else
                Label1.Text = "Start"
                Label14.Text = "Only Expenditures"
                Label2.Text = "Sede"
                Label21.Text = "Records"
                Label38.Text = "Da"
                Label39.Text = "To"
                Label4.Text = "Fine"
        End Select

    End Sub

End Class
