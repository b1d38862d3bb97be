' Records partner contributions for projects in the ProventiPartners table: each row holds a
' yearly amount, a previous-period value and twelve monthly values, plus account, office, currency
' and contribution type. On load, the lookup combos are filled, the grid is loaded through
' Ridimensiona, and the donor totals are refreshed through CalcolaTotali. Selection handlers copy
' each combo's SelectedValue into the C_ fields. Enter and Tab move focus along the input chain,
' and each month box feeds TotAnnuo. Saving happens through Command1 or Enter on the last month:
' Salvataggio inserts or updates, and Azzera then clears the edit state. Double-clicking a grid
' row loads it through Visualizza and sets C_Autonumber, so the next save overwrites that row
' instead of appending.
Imports VB = Microsoft.VisualBasic
Partial Friend Class ProventiPartnerPFin
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Account id chosen in DcBitem2 or read from a grid row by Visualizza; Azzera resets it to 0,
    ''' and Salvataggio checks it with IsNt before writing.
    ''' </summary>
    Dim C_Conto As Double
    ''' <summary>
    ''' Key of the record being edited. When IsNt reports it empty, Salvataggio appends a new row;
    ''' otherwise it reopens and overwrites that row. Command3 also deletes by this key, and Azzera
    ''' resets it to 0 after every save or delete.
    ''' </summary>
    Private C_Autonumber As Double
    ''' <summary>
    ''' Contribution type id, set from DcTipoContributo or from a grid row; it is written to
    ''' IdTipoContributo and is one of the fields required before saving.
    ''' </summary>
    Private C_tipocontributo As Double
    ''' <summary>
    ''' Command used by Ridimensiona to load the grid; each reload replaces it with a new command
    ''' from cs.CreateCommand and disposes it once the reader has been consumed.
    ''' </summary>
    Private Command01 As SqlClient.SqlCommand = New SqlClient.SqlCommand
    ''' <summary>
    ''' Index of the row double-clicked in DataGrid1; after a reload, Ridimensiona selects this row
    ''' again.
    ''' </summary>
    Dim PosDgv1 As Integer
    ''' <summary>
    ''' First visible row index captured together with PosDgv1, so Ridimensiona can scroll the grid
    ''' back to where the user was.
    ''' </summary>
    Dim PosStart1 As Integer
    ''' <summary>
    ''' Ridimensiona stores the text of the last grid query here.
    ''' </summary>
    Dim StringaExportDataGrid1 As String
    ''' <summary>
    ''' Currency id chosen in DcValuta; Salvataggio uses it to decide how the stored Tasso value is
    ''' obtained.
    ''' </summary>
    Dim C_Valuta As Double
    ''' <summary>
    ''' Project id shared by the grid filter in Ridimensiona, the totals in CalcolaTotali and the
    ''' idprogetto written on save. Backspace or Delete in DcProgetto set it to 0 and reload the
    ''' grid.
    ''' </summary>
    Dim C_Progetto As Double
    Dim Val_Data As String

    ''' <summary>
    ''' Fills three display controls from the current C_Progetto: Curr shows the ISO code of the
    ''' project's report currency, ContributoDonor shows the expected donor share, and
    ''' ContributoDonorInseriti shows the sum already entered for contribution type 1.
    ''' </summary>
    Private Sub CalcolaTotali()
        ' A failing step, such as a query run with no project selected, is skipped, so the
        ' controls keep their previous text instead of raising an error.
        On Error Resume Next
        Curr.Text = F_ValutaIso(ValutaIdeale.F_ValutaReport(C_Progetto))
        sql = "SELECT  Description, AmmontareTotale, ContributoEF"
        sql = sql & vbCrLf & " From progettiarchivio"
        sql = sql & vbCrLf & " where idprogetto = " & C_Progetto
        rrcd0.Open(sql, cn, 1, 2)
        If Not rrcd0.EOF Then
            ' The expected share is AmmontareTotale times the budget rate times the percentage
            ' left after the NGO, other and third-party quotas, rounded to 2 decimals. For
            ' example, 100000 at rate 1.1 with quotas 10 + 5 + 5 gives 100000 × 1.1 × 80 / 100 =
            ' 88000.00.
            ContributoDonor.Text = FormatNumber(Math.Round((rrcd0.Fields("AmmontareTotale").Value * GestisciBudgetTmp.F_TassoBudget(C_Progetto) * (100 - (FunzioniBudget.F_QuotaOng(C_Progetto) + FunzioniBudget.F_QuotaAltri(C_Progetto) + FunzioniBudget.F_QuotaTerzi(C_Progetto))) / 100), 2), 2)
        End If
        ' The recordset is closed before being reopened for the second query, because rrcd0 is
        ' reused.
        rrcd0.Close()

        ' Grouping by type and project, then filtering in HAVING, yields at most one row: the
        ' total Importo of this project's type-1 contributions.
        sql = "SELECT     SUM(Importo) AS AmmontareTotale"
        sql = sql & vbCrLf & " From ProventiPartners"
        sql = sql & vbCrLf & " GROUP BY IdTipoContributo, IdProgetto"
        sql = sql & vbCrLf & " HAVING      (IdTipoContributo = 1)"
        sql = sql & vbCrLf & " AND (IdProgetto =" & C_Progetto & ")"
        rrcd0.Open(sql, cn, 1, 2)
        ' If the project has no type-1 rows, the query returns nothing and ContributoDonorInseriti
        ' keeps whatever it showed before.
        If Not rrcd0.EOF Then
            ContributoDonorInseriti.Text = FormatNumber(rrcd0.Fields("AmmontareTotale").Value, 2)
        End If
        rrcd0.Close()

    End Sub
    ''' <summary>
    ''' Writes the form's current input to ProventiPartners, updating the row keyed by C_Autonumber
    ''' or appending a new one. It repeats Command1's required-field check because Enter on Mese11
    ''' calls it directly, without going through Command1.
    ''' </summary>
    Private Sub Salvataggio()
        If IsNt(C_SedeCompetenza) Or IsNt(C_Valuta) Or
            IsNt(C_Conto) Or IsNt(C_tipocontributo) Or
            IsNt(Descrizione.Text) Or IsNt(Anno.Text) Or IsNt(Importo.Text) Then Exit Sub

        ' Any recordsets left open are closed before rrcd1 is reopened for editing.
        Close_rrcd()
        sql = "Select * from  ProventiPartners "
        ' A set key means edit mode: the existing row is fetched by idautonumber. Otherwise a
        ' recordset over the table is opened and AddNew starts a new row.
        If Not IsNt(C_Autonumber) Then
            sql = sql & vbCrLf & "    Where idautonumber = " & C_Autonumber
            rrcd1.Open(sql, cn, 1, 2)
            If Not rrcd1.EOF Then rrcd1.MoveFirst()
        Else
            rrcd1.Open(sql, cn, 1, 2)
            rrcd1.AddNew()
        End If

        ' Keys are taken from the C_ fields, not the combo text, so what is stored depends on the
        ' last committed selection in each combo.
        rrcd1.Fields("idprogetto").Value = C_Progetto
        rrcd1.Fields("idconto").Value = C_Conto
        rrcd1.Fields("idsede").Value = C_SedeCompetenza
        rrcd1.Fields("IdValuta").Value = C_Valuta
        rrcd1.Fields("IdTipoContributo").Value = C_tipocontributo

        '*** Gestione tassi
        Dim Tasso As Double
        Dim TassoContabile As Double

        ' The stored Tasso is chosen in three cases. Currency id 1001 always stores 1. A currency
        ' equal to the project's report currency stores the project's budget rate. Any other
        ' currency stores the average rate for the year in Anno, looked up with the currency
        ' combo's display text.
        If C_Valuta = 1001 Then
            rrcd1.Fields("Tasso").Value = 1
        Else

            If C_Valuta = ValutaIdeale.F_ValutaReport(C_Progetto) Then
                rrcd1.Fields("Tasso").Value = GestisciBudgetTmp.F_TassoBudget(C_Progetto)
            Else
                rrcd1.Fields("Tasso").Value = Funzioni_Tassi_Di_cambio.F_CambioMedioInforEuro(CDbl(Anno.Text), (DcValuta.Text))
            End If
        End If

        If C_Valuta = 1001 Then
            Tasso = 1
        Else
            TassoContabile = 0
            Tasso = Funzioni_Tassi_Di_cambio.F_CambioMaxDataInforEuro(TassoContabile, CDbl(Anno.Text), F_ValutaIso(C_Valuta))
        End If

        If IsNt(Tasso) Then
            Tasso = 1
        End If
        '**** Fine gestione tassi
        rrcd1.Fields("Anno").Value = Anno.Text
        ' The text boxes Mese0 through Mese11 map to fields mese1 through mese12, shifted by one;
        ' Visualizza reads them back with the same offset, so both places must change together.
        rrcd1.Fields("Precedente").Value = Precedente.Text
        rrcd1.Fields("mese1").Value = Mese0.Text
        rrcd1.Fields("mese2").Value = Mese1.Text
        rrcd1.Fields("mese3").Value = Mese2.Text
        rrcd1.Fields("mese4").Value = Mese3.Text
        rrcd1.Fields("Mese5").Value = Mese4.Text
        rrcd1.Fields("Mese6").Value = Mese5.Text
        rrcd1.Fields("Mese7").Value = Mese6.Text
        rrcd1.Fields("Mese8").Value = Mese7.Text
        rrcd1.Fields("Mese9").Value = Mese8.Text
        rrcd1.Fields("Mese10").Value = Mese9.Text
        rrcd1.Fields("Mese11").Value = Mese10.Text
        rrcd1.Fields("Mese12").Value = Mese11.Text
        ' Importo and Descrizione come straight from their text boxes; Importo is normally the sum
        ' TotAnnuo last computed from the months.
        rrcd1.Fields("importo").Value = Importo.Text
        rrcd1.Fields("descrizione").Value = Descrizione.Text
        ' Successivo starts from Importo, and the previous-period value and each of the twelve
        ' monthly fields are subtracted from it in turn. For example, Importo 1200, Precedente 200
        ' and months totalling 960 give 1200 − 200 − 960 = 40.
        rrcd1.Fields("Successivo").Value = Importo.Text
        rrcd1.Fields("Successivo").Value = rrcd1.Fields("Successivo").Value - rrcd1.Fields("Precedente").Value
        rrcd1.Fields("Successivo").Value = rrcd1.Fields("Successivo").Value - rrcd1.Fields("mese1").Value
        rrcd1.Fields("Successivo").Value = rrcd1.Fields("Successivo").Value - rrcd1.Fields("mese2").Value
        rrcd1.Fields("Successivo").Value = rrcd1.Fields("Successivo").Value - rrcd1.Fields("mese3").Value
        rrcd1.Fields("Successivo").Value = rrcd1.Fields("Successivo").Value - rrcd1.Fields("mese4").Value
        rrcd1.Fields("Successivo").Value = rrcd1.Fields("Successivo").Value - rrcd1.Fields("mese5").Value
        rrcd1.Fields("Successivo").Value = rrcd1.Fields("Successivo").Value - rrcd1.Fields("mese6").Value
        rrcd1.Fields("Successivo").Value = rrcd1.Fields("Successivo").Value - rrcd1.Fields("mese7").Value
        rrcd1.Fields("Successivo").Value = rrcd1.Fields("Successivo").Value - rrcd1.Fields("mese8").Value
        rrcd1.Fields("Successivo").Value = rrcd1.Fields("Successivo").Value - rrcd1.Fields("mese9").Value
        rrcd1.Fields("Successivo").Value = rrcd1.Fields("Successivo").Value - rrcd1.Fields("mese10").Value
        rrcd1.Fields("Successivo").Value = rrcd1.Fields("Successivo").Value - rrcd1.Fields("mese11").Value
        rrcd1.Fields("Successivo").Value = rrcd1.Fields("Successivo").Value - rrcd1.Fields("mese12").Value

        ' Update commits the new or changed row; after the recordsets are closed, errors are
        ' ignored, so a problem reloading the grid or moving focus does not disturb the saved
        ' data.
        rrcd1.Update()
        Close_rrcd()
        On Error Resume Next
        ' The reload shows the saved row and also refreshes the totals, because Ridimensiona ends
        ' by calling CalcolaTotali.
        Ridimensiona()
        Anno.Focus()

    End Sub
    ''' <summary>
    ''' Clears the edit state so the next save inserts a new row. C_Progetto, DcProgetto, Anno and
    ''' Precedente are left untouched, so consecutive entries keep the same project, year and
    ''' previous-period value.
    ''' </summary>
    Private Sub Azzera()
        C_Autonumber = 0
        C_Conto = 0
        C_tipocontributo = 0
        DcTipoContributo.Text = ""
        Descrizione.Text = ""
        Importo.Text = ""
        DcValuta.Text = ""
        ComboSede.Text = ""
        C_Valuta = 0
        C_SedeCompetenza = 0

        DcBitem2.Text = ""

        ' The month boxes are reset to the literal text "0,00" rather than emptied, so TotAnnuo
        ' and Salvataggio always find a value in each.
        Mese0.Text = "0,00"
        Mese1.Text = "0,00"
        Mese2.Text = "0,00"
        Mese3.Text = "0,00"
        Mese4.Text = "0,00"
        Mese5.Text = "0,00"
        Mese6.Text = "0,00"
        Mese7.Text = "0,00"
        Mese8.Text = "0,00"
        Mese9.Text = "0,00"
        Mese10.Text = "0,00"
        Mese11.Text = "0,00"

        Importo.Text = "0,00"

    End Sub
    ''' <summary>
    ''' Fills the account combo DcBitem2 with rows from Conti whose idconto equals
    ''' F_AvereIntroitiDonor() and whose report code does not end in ".0". Each item is shown as the
    ''' report code followed by the account name. The combo text is then set to the name of the
    ''' current C_Conto.
    ''' </summary>
    Private Sub CaricaConti()
        On Error Resume Next
        ' C_Conto is normalised to 0 before being passed to CaricaValore for the combo text.
        If IsNt(C_Conto) Then C_Conto = 0
        sql = "Select idconto,contoreport + ' ' + nomeconto as nomeconto from Conti where idconto = " & F_AvereIntroitiDonor() & " and not contoreport like '%.0' order by contoreport + ' ' + nomeconto"
        CaricaCB(DcBitem2, sql, "nomeconto", "idconto")
        DcBitem2.Text = CaricaValore("conti", "nomeconto", "idconto", C_Conto)

    End Sub
    ''' <summary>
    ''' Copies the grid's current row into the C_ fields and the input controls, reading every cell
    ''' by column name, so reordering the columns in Ridimensiona's SELECT does not affect it but
    ''' renaming them does. It also takes C_Progetto from the row, so saving keeps the record on its
    ''' own project. At the end, TotAnnuo recomputes Importo from the months, replacing the stored
    ''' importo shown a few lines earlier.
    ''' </summary>
    Private Sub Visualizza()
        ' Ignoring errors means a cell that cannot be converted, such as a null sede from the left
        ' join, skips only that assignment; the matching C_ field keeps its previous value.
        On Error Resume Next
        C_Autonumber = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value
        C_Conto = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idconto").Value
        C_SedeCompetenza = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value
        C_Valuta = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdValuta").Value

        Descrizione.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("descrizione").Value
        C_tipocontributo = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdTipoContributo").Value
        ' Each CaricaValore call receives a table, a text column, a key column and an id, and its
        ' result becomes the combo's text, so the text matches the stored id without changing the
        ' combo's selection.
        DcTipoContributo.Text = CaricaValore("tipocontributo", "TipoContributo", "IdTipoContributo", C_tipocontributo)

        ComboSede.Text = CaricaValore("elencosedi", "città", "Idsede", C_SedeCompetenza)
        DcValuta.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)

        DcBitem2.Text = CaricaValore("conti", "nomeconto", "idconto", C_Conto)
        Importo.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("importo").Value, 2)
        Precedente.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Precedente").Value, 2)
        Mese0.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("mese1").Value, 2)
        Mese1.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("mese2").Value, 2)
        Mese2.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("mese3").Value, 2)
        Mese3.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("mese4").Value, 2)
        Mese4.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Mese5").Value, 2)
        Mese5.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Mese6").Value, 2)
        Mese6.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Mese7").Value, 2)
        Mese7.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Mese8").Value, 2)
        Mese8.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Mese9").Value, 2)
        Mese9.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Mese10").Value, 2)
        Mese10.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Mese11").Value, 2)
        Mese11.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Mese12").Value, 2)
        ' Anno is copied as-is, while money cells go through FormatNumber with 2 decimals.
        Anno.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Anno").Value
        C_Progetto = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idprogetto").Value
        DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
        TotAnnuo()

    End Sub

    ''' <summary>
    ''' Selecting the whole text on entry lets the user overwrite the year by typing; the other
    ''' Enter handlers in the form follow the same pattern.
    ''' </summary>
    Private Sub Anno_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Anno.Enter
        With Anno
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Anno_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Anno.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter is honoured only when the year is numeric: the grid is reloaded and focus moves to
        ' the project combo. Any other year text leaves focus where it is.
        If KeyAscii = 13 Then
            If IsNumeric(Anno.Text) Then
                Ridimensiona()
                DcProgetto.Focus()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Save button: it runs the same required-field check as Salvataggio.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        ' When a required field is unset nothing is saved and the input stays on screen.
        If IsNt(C_SedeCompetenza) Or IsNt(C_Valuta) Or
            IsNt(C_Conto) Or IsNt(C_tipocontributo) Or
            IsNt(Descrizione.Text) Or IsNt(Anno.Text) Or IsNt(Importo.Text) Then Exit Sub
        ' The save runs first and the reset second: Azzera clears C_Autonumber, so a following
        ' save appends instead of overwriting the row just written.
        Salvataggio()
        Azzera()
    End Sub
    ''' <summary>
    ''' A committed project choice becomes the grid filter. The text is reset to the item text, so
    ''' typed search text does not linger in the combo, and focus moves on to the contribution type.
    ''' </summary>
    Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DcProgetto.SelectionChangeCommitted
        If DcProgetto.SelectedValue Is Nothing Then Return
        C_Progetto = DcProgetto.SelectedValue
        DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)
        Ridimensiona()
        DcTipoContributo.Focus()
    End Sub
    Private Sub DcProgetto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Enter
        DcProgetto.Select(0, Len(DcProgetto.Text))
    End Sub
    ''' <summary>
    ''' Enter or Tab advances only when a project is set. Backspace clears C_Progetto to 0 and
    ''' reloads the grid, so editing the text drops the current project filter.
    ''' </summary>
    Private Sub DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then   'INVIO
            If Not IsNt(C_Progetto) Then
                Ridimensiona()
                DcTipoContributo.Focus()
            End If
        End If
        If Asc(e.KeyChar) = 8 Then  'BACK SPACE
            C_Progetto = 0
            Ridimensiona()
        End If
    End Sub
    ''' <summary>
    ''' Keys handled here, each without Shift: Delete clears the project and reloads the grid; F8
    ''' reloads the combo with open projects whose short title contains the typed text; F9 reloads
    ''' it with every project, closed ones included.
    ''' </summary>
    Private Sub DcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto.KeyUp
        If eventArgs.KeyCode = Keys.Delete And eventArgs.Shift = 0 Then
            C_Progetto = 0
            Ridimensiona()
        End If
        If eventArgs.KeyCode = Keys.F8 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve from progetti"
            ' The base text has no "where", so the Else branch appends " where " and jumps to l0,
            ' skipping the " and " line; that line is reached only when a where clause is already
            ' present.
            If InStr(1, sql, "where") Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo l0
            End If
            sql = sql & vbCrLf & " and "
l0:
            ' The typed text passes through Controlla_Likestringa before being wrapped in %
            ' wildcards, so it matches anywhere in titolobreve. Projects with chiuso 0 or null
            ' count as open.
            sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa((DcProgetto.Text)) & "%' "
            sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
            CaricaCB(DcProgetto, sql, "TitoloBreve", "id")

            ' After the list is rebuilt, the combo text is set back to the title of the project
            ' already in C_Progetto, so the filter does not change until the user commits a new
            ' selection.
            On Error Resume Next
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
            With DcProgetto
                .Select(0, Len(.Text))
            End With
        End If
        If eventArgs.KeyCode = Keys.F9 And eventArgs.Shift = 0 Then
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
    Private Sub DcTipoContributo_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcTipoContributo.Enter
        With DcTipoContributo
            DcTipoContributo.Select(0, Len(DcTipoContributo.Text))
        End With
    End Sub
    ''' <summary>
    ''' Enter or Tab moves on to the office combo, continuing the input chain: project, type,
    ''' office, description, currency, previous value, then the twelve months.
    ''' </summary>
    Private Sub DcTipoContributo_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcTipoContributo.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then   'INVIO
            ComboSede.Focus()
        End If
    End Sub
    ''' <summary>
    ''' A committed currency is stored in C_Valuta, and focus jumps to the previous-period amount.
    ''' </summary>
    Private Sub DcValuta_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DcValuta.SelectionChangeCommitted
        If DcValuta.SelectedValue Is Nothing Then Return
        C_Valuta = DcValuta.SelectedValue
        DcValuta.Text = DcValuta.GetItemText(DcValuta.SelectedItem)
        Precedente.Focus()
    End Sub
    Private Sub DcValuta_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcValuta.Enter
        DcValuta.Select(0, Len(DcValuta.Text))
    End Sub
    ''' <summary>
    ''' Enter or Tab advances only once a currency id is set, so the user cannot skip past an empty
    ''' currency with the keyboard.
    ''' </summary>
    Private Sub DcValuta_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcValuta.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then   'INVIO
            If Not IsNt(C_Valuta) Then
                Precedente.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' The office id comes from SelectedValue. Focus moves to the description only when that id is
    ''' set.
    ''' </summary>
    Private Sub ComboSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles ComboSede.SelectionChangeCommitted
        If ComboSede.SelectedValue Is Nothing Then Return
        C_SedeCompetenza = ComboSede.SelectedValue
        ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)
        If Not IsNt(C_SedeCompetenza) Then
            Descrizione.Focus()
        End If
    End Sub
    Private Sub ComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Enter
        With ComboSede
            ComboSede.Select(0, Len(ComboSede.Text))
        End With
    End Sub
    Private Sub ComboSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then   'INVIO
            If Not IsNt(C_SedeCompetenza) Then
                Descrizione.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Deletion goes through three checks in order: the AB_Cancella permission, a Yes/No
    ''' confirmation, then a loaded record. With no record loaded, the user still sees the prompt,
    ''' but nothing is deleted.
    ''' </summary>
    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        If AB_Cancella = False Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        If MsgBox(S_Delete, MsgBoxStyle.YesNo + MsgBoxStyle.Question) <> MsgBoxResult.Yes Then Exit Sub
        If IsNt(C_Autonumber) Then Exit Sub
        ' The row is removed by its key through EseguiSqlComm. Azzera then clears C_Autonumber, so
        ' the next save starts a new record instead of looking for the deleted one.
        sql = "delete from ProventiPartners where idautonumber = " & C_Autonumber
        EseguiSqlComm(sql)
        Close_rrcd()
        Azzera()
        Ridimensiona()
        DcTipoContributo.Focus()
    End Sub
    ''' <summary>
    ''' Open recordsets are closed before the form closes; the FormClosed handler then calls
    ''' Back_Form.
    ''' </summary>
    Private Sub Command35_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command35.Click
        Close_rrcd()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Loads a double-clicked row for editing. The first visible row and the current row are
    ''' remembered first, so the next Ridimensiona can restore the same view.
    ''' </summary>
    Private Sub DataGrid1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        On Error Resume Next
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        ' Cell 0 is the hidden IDautonumber column, the first column in Ridimensiona's SELECT; an
        ' empty key means nothing is loaded.
        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value) Then
            C_Autonumber = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value
            Visualizza()
            ' Totals are recalculated after Visualizza because the row may belong to a different
            ' project from the one shown before.
            CalcolaTotali()
            DcTipoContributo.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Reloads DataGrid1 from ProventiPartners, joined to offices, currencies, projects and
    ''' accounts, and filtered by C_Progetto when it is set; rows are sorted by project, then year.
    ''' The inner joins drop rows whose currency or project has no match, while the left joins keep
    ''' rows without an office or account and show those columns empty. It ends by restoring the
    ''' saved scroll position and refreshing the totals.
    ''' </summary>
    Private Sub Ridimensiona()
        On Error Resume Next
        ' The GoTo handler replaces the Resume Next just set: while loading, each error shows its
        ' message box and execution continues at the next statement.
        On Error GoTo L0
        sql = "SELECT  "
        sql = sql & vbCrLf & " proventipartners.IDautonumber, "
        sql = sql & vbCrLf & " progetti.titolobreve,"
        sql = sql & vbCrLf & " Anno, "
        sql = sql & vbCrLf & " proventipartners.descrizione as descrizione,"
        sql = sql & vbCrLf & " valute.descrizione as curr,"
        sql = sql & vbCrLf & " C.Contoreport,"
        sql = sql & vbCrLf & " importo, "
        sql = sql & vbCrLf & "  ProventiPartners.Precedente,"
        sql = sql & vbCrLf & "  ProventiPartners.Mese1,"
        sql = sql & vbCrLf & "  ProventiPartners.Mese2,"
        sql = sql & vbCrLf & "  ProventiPartners.Mese3,"
        sql = sql & vbCrLf & "  ProventiPartners.Mese4,"
        sql = sql & vbCrLf & "  ProventiPartners.Mese5,"
        sql = sql & vbCrLf & "  ProventiPartners.Mese6,"
        sql = sql & vbCrLf & "  ProventiPartners.Mese7,"
        sql = sql & vbCrLf & "  ProventiPartners.Mese8,"
        sql = sql & vbCrLf & "  ProventiPartners.Mese9,"
        sql = sql & vbCrLf & "  ProventiPartners.Mese10,"
        sql = sql & vbCrLf & "  ProventiPartners.Mese11,"
        sql = sql & vbCrLf & "  ProventiPartners.Mese12,"
        sql = sql & vbCrLf & " elencosedi.città,"
        sql = sql & vbCrLf & " proventipartners.idprogetto,"
        sql = sql & vbCrLf & " proventipartners.idValuta, "
        sql = sql & vbCrLf & " proventipartners.idtipocontributo, "
        sql = sql & vbCrLf & " proventipartners.idsede, "
        sql = sql & vbCrLf & " proventipartners.idConto "
        sql = sql & vbCrLf & " From ProventiPartners "
        sql = sql & vbCrLf & " left JOIN  elencosedi ON  ProventiPartners.Idsede = elencosedi.idsede "
        sql = sql & vbCrLf & " inner JOIN  valute ON  ProventiPartners.IdValuta = valute.id "
        sql = sql & vbCrLf & " inner JOIN  progetti ON  proventipartners.idprogetto = progetti.id "
        sql = sql & vbCrLf & " LEFT JOIN  Conti C  ON  proventipartners.idconto = C.idconto "
        ' Without a project, every contribution row is listed.
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " where proventipartners.idprogetto = " & C_Progetto
        End If
        sql = sql & vbCrLf & " order by "
        sql = sql & vbCrLf & " proventipartners.idprogetto,"
        sql = sql & vbCrLf & " Anno"

        ' Apri_Cs opens the cs connection used for the reader; CS_Close releases it once the data
        ' has been loaded.
        Apri_Cs()

        ' Each reload creates a new DataTable, so the grid never shows rows from an earlier query
        ' alongside the new ones.
        ProventiPartners = New DataTable
        Command01 = cs.CreateCommand
        Command01.CommandText = sql

        StringaExportDataGrid1 = Command01.CommandText

        ProventiPartners.Clear()
        ProventiPartners.Load(Command01.ExecuteReader)
        Command01.Dispose()
        DataGrid1.InitializeLifetimeService()
        ' Binding goes through a BindingSource. ReadOnly is switched off while the columns are set
        ' up and switched back on afterwards.
        Dim x1 = New BindingSource(ProventiPartners, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = x1
        If Not DataGrid1.DataSource Is Nothing Then
            For Each col As DataGridViewColumn In DataGrid1.Columns
                ' Each header cell is wrapped in a DataGridViewAutoFilterColumnHeaderCell, so
                ' users can filter any column from its header.
                col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
                col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next col
        End If
        ' The row height of 19 matches the value that F12 restores in DataGrid1_KeyUp.
        DataGrid1.RowTemplate.Height = 19
        CS_Close(cs, Command01)
        DataGrid1.ReadOnly = True
        ' From here on errors are ignored, so layout steps that do not apply, such as a column
        ' index beyond the result, are skipped without a message.
        On Error Resume Next
        ' Widths and visibility are set by position, following the SELECT order: 0 is the hidden
        ' key; 1 to 5 hold title, year, description, currency and account code; 6 to 19 hold
        ' importo, Precedente and Mese1 to Mese12. Adding or moving a selected column shifts every
        ' one of these indexes.
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Width = 200
        DataGrid1.Columns(2).Width = 70
        DataGrid1.Columns(3).Width = 250
        DataGrid1.Columns(4).Width = 90
        DataGrid1.Columns(5).Width = 120

        ' The fourteen money columns, from importo through Mese12, are right-aligned and shown
        ' with thousands separators and two decimals.
        For i = 6 To 19
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 100
        Next

        ' Column 20, the office city, stays visible; the id columns after it are hidden because
        ' only Visualizza reads them.
        For i = 21 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).Visible = False
        Next

        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next

        On Error Resume Next
        ' Row 0 is deselected first, so the saved row is the only one highlighted. A saved index
        ' past the end of the new result is skipped by the active error handling.
        DataGrid1.Rows(0).Selected = False
        If Not IsNt(PosDgv1) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If
        ' Calling the totals here means every path that reloads the grid, including saves, deletes
        ' and project changes, also refreshes them.
        CalcolaTotali()
        Exit Sub
' Error target for the loading section: the message is shown and Resume Next continues with the
' statement after the one that failed.
L0:

        MsgBox(Err.Description)
        Resume Next

    End Sub
    Private Sub Descrizione_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Descrizione.Enter
        With Descrizione
        End With
        With Descrizione
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Enter or Tab in the description moves on to the currency combo.
    ''' </summary>
    Private Sub Descrizione_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Descrizione.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            DcValuta.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Startup order: fill the lookup combos, take the project from Id_Progetto, load the grid and
    ''' totals, translate the labels, then clear the input with Azzera. The form therefore opens
    ''' empty, with the project already chosen.
    ''' </summary>
    Private Sub ProventiPartnerPFin_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error Resume Next

        CaricaConti()
        ' The contribution type combo offers only the types whose id is 1, 2 or 7.
        CaricaCB(DcTipoContributo, "SELECT IdTipoContributo, TipoContributo From tipocontributo where IdTipoContributo=1 or  IdTipoContributo= 7 or  IdTipoContributo= 2 or  IdTipoContributo= 7  ORDER BY TipoContributo", "TipoContributo", "IdTipoContributo")

        On Error Resume Next
        CaricaCB(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")

        On Error Resume Next
        CaricaCB(DcValuta, StringaCaricaValute(), "Descrizione", "id")

        On Error Resume Next
        ' With Id_Progetto set, C_Progetto is assigned before Ridimensiona, so the first grid load
        ' is already filtered to that project.
        If Not IsNt(Id_Progetto) Then
            C_Progetto = Id_Progetto
        End If

        ' The project combo holds only the preselected project when Id_Progetto is set, and every
        ' project otherwise.
        sql = "SELECT ID, titolobreve From progetti  "
        If Not IsNt(Id_Progetto) Then
            sql = sql & vbCrLf & " where  ID =  " & Id_Progetto
        End If

        sql = sql & vbCrLf & " order by titolobreve"
        CaricaCB(DcProgetto, sql, "TitoloBreve", "id")

        On Error Resume Next
        Ridimensiona()
        CalcolaTotali()

        On Error Resume Next
        ' The language selector stays hidden; the labels are translated for Id_LinguaClient.
        ComboLingua.Visible = False
        ComboLingua.Text = Id_LinguaClient
        Call TraduciFormProventiPartnerPFin()

        If Not IsNt(Id_Progetto) Then
            C_Progetto = Id_Progetto
        End If

        ' The project text is set after translation, and Azzera runs last so that none of the
        ' earlier steps leaves values in the input fields.
        DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
        Azzera()


    End Sub

    ''' <summary>
    ''' Keeps the title label across the top and stretches the grid to the form. For example, a 1000
    ''' × 700 form with the grid's top at 300 gives a grid 976 wide and 358 high.
    ''' </summary>
    Private Sub ProventiPartnerPFin_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize

        On Error Resume Next

        Label21.Width = Me.Width

        Label21.SetBounds(0, 0, Me.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)

        DataGrid1.Width = Me.Width - 24
        DataGrid1.Height = Me.Height - DataGrid1.Top - 42

    End Sub

    ''' <summary>
    ''' When the form closes, control is handed back through Back_Form, with any error ignored.
    ''' </summary>
    Private Sub ProventiPartnerPFin_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        On Error Resume Next
        Call Back_Form()

    End Sub
    ''' <summary>
    ''' A committed type is stored in C_tipocontributo, and focus moves to the office combo.
    ''' </summary>
    Private Sub DcTipoContributo_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DcTipoContributo.SelectionChangeCommitted
        If DcTipoContributo.SelectedValue Is Nothing Then Return
        C_tipocontributo = DcTipoContributo.SelectedValue
        DcTipoContributo.Text = DcTipoContributo.GetItemText(DcTipoContributo.SelectedItem)
        ComboSede.Focus()
    End Sub
    Private Sub Mese0_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Mese0.Enter
        With Mese0
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' On Enter or Tab, the month text goes through ControllaVirgola via the shared
    ''' ImportoConVirgola variable and is reformatted to two decimals; an empty box becomes 0. The
    ''' yearly total is then recomputed and focus moves to the next month. The other month handlers
    ''' follow the same steps.
    ''' </summary>
    Private Sub Mese0_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Mese0.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then   'INVIO
            If Not IsNt(Mese0.Text) Then
                ImportoConVirgola = Mese0.Text
                ControllaVirgola(ImportoConVirgola)
                Mese0.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Mese0.Text = FormatNumber(0, 2)
            End If
            TotAnnuo()
            Mese1.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub Mese1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Mese1.Enter
        With Mese1
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' The second month follows the same steps, then passes focus to Mese2.
    ''' </summary>
    Private Sub Mese1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Mese1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then   'INVIO
            If Not IsNt(Mese1.Text) Then
                ImportoConVirgola = Mese1.Text
                ControllaVirgola(ImportoConVirgola)
                Mese1.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Mese1.Text = FormatNumber(0, 2)
            End If
            TotAnnuo()
            Mese2.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub Mese2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Mese2.Enter
        With Mese2
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Mese2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Mese2.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If Not IsNt(Mese2.Text) Then
                ImportoConVirgola = Mese2.Text
                ControllaVirgola(ImportoConVirgola)
                Mese2.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Mese2.Text = FormatNumber(0, 2)
            End If
            TotAnnuo()
            Mese3.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub Mese3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Mese3.Enter
        With Mese3
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Mese3_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Mese3.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If Not IsNt(Mese3.Text) Then
                ImportoConVirgola = Mese3.Text
                ControllaVirgola(ImportoConVirgola)
                Mese3.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Mese3.Text = FormatNumber(0, 2)
            End If
            TotAnnuo()
            Mese4.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub Mese4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Mese4.Enter
        With Mese4
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Every month box in the middle of the chain behaves the same way, each handing focus to the
    ''' next box.
    ''' </summary>
    Private Sub Mese4_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Mese4.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If Not IsNt(Mese4.Text) Then
                ImportoConVirgola = Mese4.Text
                ControllaVirgola(ImportoConVirgola)
                Mese4.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Mese4.Text = FormatNumber(0, 2)
            End If
            TotAnnuo()
            Mese5.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub Mese5_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Mese5.Enter
        With Mese5
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Mese5_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Mese5.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If Not IsNt(Mese5.Text) Then
                ImportoConVirgola = Mese5.Text
                ControllaVirgola(ImportoConVirgola)
                Mese5.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Mese5.Text = FormatNumber(0, 2)
            End If
            TotAnnuo()
            Mese6.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub Mese6_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Mese6.Enter
        With Mese6
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Mese6_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Mese6.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If Not IsNt(Mese6.Text) Then
                ImportoConVirgola = Mese6.Text
                ControllaVirgola(ImportoConVirgola)
                Mese6.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Mese6.Text = FormatNumber(0, 2)
            End If
            TotAnnuo()
            Mese7.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub Mese7_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Mese7.Enter
        With Mese7
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Mese7_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Mese7.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If Not IsNt(Mese7.Text) Then
                ImportoConVirgola = Mese7.Text
                ControllaVirgola(ImportoConVirgola)
                Mese7.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Mese7.Text = FormatNumber(0, 2)
            End If
            TotAnnuo()
            Mese8.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub Mese8_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Mese8.Enter
        With Mese8
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Mese8_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Mese8.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If Not IsNt(Mese8.Text) Then
                ImportoConVirgola = Mese8.Text
                ControllaVirgola(ImportoConVirgola)
                Mese8.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Mese8.Text = FormatNumber(0, 2)
            End If
            TotAnnuo()
            Mese9.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub Mese9_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Mese9.Enter
        With Mese9
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Mese9_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Mese9.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If Not IsNt(Mese9.Text) Then
                ImportoConVirgola = Mese9.Text
                ControllaVirgola(ImportoConVirgola)
                Mese9.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Mese9.Text = FormatNumber(0, 2)
            End If
            TotAnnuo()
            Mese10.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub Mese10_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Mese10.Enter
        With Mese10
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Mese10_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Mese10.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If Not IsNt(Mese10.Text) Then
                ImportoConVirgola = Mese10.Text
                ControllaVirgola(ImportoConVirgola)
                Mese10.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Mese10.Text = FormatNumber(0, 2)
            End If
            TotAnnuo()
            Mese11.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub Mese11_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Mese11.Enter
        With Mese11
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' The last month, unlike the others, ends the entry: after the total is recomputed,
    ''' Salvataggio runs and Azzera clears the form. The required-field check inside Salvataggio
    ''' decides whether anything is written.
    ''' </summary>
    Private Sub Mese11_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Mese11.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If Not IsNt(Mese11.Text) Then
                ImportoConVirgola = Mese11.Text
                ControllaVirgola(ImportoConVirgola)
                Mese11.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Mese11.Text = FormatNumber(0, 2)
            End If
            ' TotAnnuo runs before the save, so the stored importo includes the value just typed
            ' in this box.
            TotAnnuo()
            Salvataggio()
            Azzera()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Sets Importo to the sum of the twelve month boxes, after filling any empty box with "0,00".
    ''' The running total is kept as unformatted text between steps and formatted to two decimals
    ''' only at the end. For example, 100.5 in Mese0, 200 in Mese1 and zero elsewhere gives 300.50.
    ''' </summary>
    Private Sub TotAnnuo()
        ' A month whose text CDbl cannot convert makes only its own line fail, so that month is
        ' left out of the total and the rest still add up.
        On Error Resume Next
        If IsNt(Mese0.Text) Then Mese0.Text = "0,00"
        If IsNt(Mese1.Text) Then Mese1.Text = "0,00"
        If IsNt(Mese2.Text) Then Mese2.Text = "0,00"
        If IsNt(Mese3.Text) Then Mese3.Text = "0,00"
        If IsNt(Mese4.Text) Then Mese4.Text = "0,00"
        If IsNt(Mese5.Text) Then Mese5.Text = "0,00"
        If IsNt(Mese6.Text) Then Mese6.Text = "0,00"
        If IsNt(Mese7.Text) Then Mese7.Text = "0,00"
        If IsNt(Mese8.Text) Then Mese8.Text = "0,00"
        If IsNt(Mese9.Text) Then Mese9.Text = "0,00"
        If IsNt(Mese10.Text) Then Mese10.Text = "0,00"
        If IsNt(Mese11.Text) Then Mese11.Text = "0,00"

        ' The total restarts from 0, so calling TotAnnuo repeatedly never accumulates.
        Importo.Text = 0
        Importo.Text = CDbl(Importo.Text) + 0 + (CDbl(Mese0.Text) + 0)
        Importo.Text = CDbl(Importo.Text) + 0 + (CDbl(Mese1.Text) + 0)
        Importo.Text = CDbl(Importo.Text) + 0 + (CDbl(Mese2.Text) + 0)
        Importo.Text = CDbl(Importo.Text) + 0 + (CDbl(Mese3.Text) + 0)
        Importo.Text = CDbl(Importo.Text) + 0 + (CDbl(Mese4.Text) + 0)
        Importo.Text = CDbl(Importo.Text) + 0 + (CDbl(Mese5.Text) + 0)
        Importo.Text = CDbl(Importo.Text) + 0 + (CDbl(Mese6.Text) + 0)
        Importo.Text = CDbl(Importo.Text) + 0 + (CDbl(Mese7.Text) + 0)
        Importo.Text = CDbl(Importo.Text) + 0 + (CDbl(Mese8.Text) + 0)
        Importo.Text = CDbl(Importo.Text) + 0 + (CDbl(Mese9.Text) + 0)
        Importo.Text = CDbl(Importo.Text) + 0 + (CDbl(Mese10.Text) + 0)
        Importo.Text = FormatNumber(CDbl(Importo.Text) + 0 + (CDbl(Mese11.Text) + 0), 2)

    End Sub
    ''' <summary>
    ''' Choosing a language hides the selector and re-runs the translation, which takes its language
    ''' from Id_LinguaClient.
    ''' </summary>
    Private Sub ComboLingua_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.SelectedIndexChanged
        If ComboLingua.Text = "" Then Exit Sub

        ComboLingua.Visible = False
        Call TraduciFormProventiPartnerPFin()

    End Sub
    ''' <summary>
    ''' The selector is refilled with EN, ES and IT each time it gets focus, preset to F_Lingua(),
    ''' with its text selected.
    ''' </summary>
    Private Sub ComboLingua_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.Enter
        On Error Resume Next

        With ComboLingua
            .Items.Clear()
            .Items.Add("EN")
            .Items.Add("ES")
            .Items.Add("IT")
        End With
        ComboLingua.Text = F_Lingua()
        With ComboLingua
        End With

        With ComboLingua
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Enter or Tab with a non-empty choice hides the selector and translates, the same as a
    ''' selection change.
    ''' </summary>
    Private Sub ComboLingua_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboLingua.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then   'INVIO
            If ComboLingua.Text <> "" Then
                ComboLingua.Visible = False
                Call TraduciFormProventiPartnerPFin()

            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub DCBItem2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcBitem2.Enter
        With DcBitem2
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' A committed account is stored in C_Conto, and focus moves to the contribution type.
    ''' </summary>
    Private Sub DCBItem2_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DcBitem2.SelectionChangeCommitted
        If DcBitem2.SelectedValue Is Nothing Then Return
        C_Conto = DcBitem2.SelectedValue
        DcBitem2.Text = DcBitem2.GetItemText(DcBitem2.SelectedItem)
        DcTipoContributo.Focus()
    End Sub
    Private Sub DCBItem2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcBitem2.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then   'INVIO 
            DcTipoContributo.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Only F12 is handled; other keys pass through without effect.
    ''' </summary>
    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        If eventArgs.KeyCode = Keys.F12 Then
            ' F12 puts the height of the rows shown, and of rows created later, back to 19.
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        Else

        End If

    End Sub


    ''' <summary>
    ''' Sets every label caption for the language code in Id_LinguaClient. EN, ES, PO and FR have
    ''' their own text, and any other code, including IT, falls through to the Italian captions in
    ''' Case Else.
    ''' </summary>
    Private Sub TraduciFormProventiPartnerPFin()
        '---------------------------------------------------------
        'TRADUZIONI TRADUCTION
        '---------------------------------------------------------
        On Error Resume Next

        '     MODULO FORM DI ProventiPartnerPFin
        '    ***** ITALIANO *****
        '    ***** INGLESE *****
        '    ***** FRANCESE *****
        '    ***** SPAGNOLO *****
        '    ***** PORTOGHESE *****
        '    *************************
        Select Case Id_LinguaClient
            Case "EN"

                Frame4.Text = "Grants donor"
                Label1.Text = "Project"
                Label2.Text = "Where"
                Label21.Text = "Enter contributions to the projects"
                Label3.Text = "Prev"
                Label33.Text = "Year"
                Label6.Text = "Kind of contribution"
                Label7.Text = "Account"
                Label8.Text = "Currency"


                ' lblLabels9 through lblLabels20 carry the month captions from January to
                ' December, in the same order as the boxes Mese0 through Mese11.
                lblLabels10.Text = "Feb"
                lblLabels11.Text = "Mar"
                lblLabels12.Text = "Apr"
                lblLabels13.Text = "May"
                lblLabels14.Text = "Jun"
                lblLabels15.Text = "Jul"
                lblLabels16.Text = "Aug"
                lblLabels17.Text = "Sep"
                lblLabels18.Text = "Oct"
                lblLabels19.Text = "Nov"
                lblLabels20.Text = "Dec"
                lblLabels21.Text = "Description"
                lblLabels22.Text = "Total"
                lblLabels4.Text = "Entered"
                lblLabels5.Text = "To enter"
                lblLabels9.Text = "Jan"

            Case "ES"
                Frame4.Text = "Subvenciones de donantes"
                Label1.Text = "Proyecto"
                Label2.Text = "Donde"
                Label21.Text = "Inserción contribuciones para proyectos"
                Label3.Text = "Anterior"
                Label33.Text = "Año"
                Label6.Text = "Tipo contribución"
                Label7.Text = "Cuenta"
                Label8.Text = "Moneda"

                lblLabels10.Text = "Feb"
                lblLabels11.Text = "Mar"
                lblLabels12.Text = "Abr"
                lblLabels13.Text = "May"
                lblLabels14.Text = "Jun"
                lblLabels15.Text = "Jul"
                lblLabels16.Text = "Agosto"
                lblLabels17.Text = "Set"
                lblLabels18.Text = "Oct"
                lblLabels19.Text = "Nov"
                lblLabels20.Text = "Dic"
                lblLabels21.Text = "Descripción"
                lblLabels22.Text = "Monto Global"
                lblLabels4.Text = "Cargado"
                lblLabels5.Text = "Cargar"
                lblLabels9.Text = "Jen"

            Case "PO"
                Frame4.Text = "Contribuições dos doadores"
                Label1.Text = "Projeto"
                Label2.Text = "Onde"
                Label21.Text = "Inserção contribuições para projetos"
                Label3.Text = "Anterior"
                Label33.Text = "Ano"
                Label6.Text = "Tipo Contribuição"
                Label7.Text = "Conta"
                Label8.Text = "Moeda"

                lblLabels10.Text = "Fev"
                lblLabels11.Text = "Mar"
                lblLabels12.Text = "Abr"
                lblLabels13.Text = "Mai"
                lblLabels14.Text = "Jun"
                lblLabels15.Text = "Jul"
                lblLabels16.Text = "Agosto"
                lblLabels17.Text = "Set"
                lblLabels18.Text = "Out"
                lblLabels19.Text = "Nov"
                lblLabels20.Text = "Dez"
                lblLabels21.Text = "Descrição"
                lblLabels22.Text = "Total"
                lblLabels4.Text = "Carregado"
                lblLabels5.Text = "Para carregar"
                lblLabels9.Text = "Jan"

            Case "FR"
                Frame4.Text = "Contributions donateurs"
                Label1.Text = "Projet"
                Label2.Text = "Où Est-Ce"
                Label21.Text = "Insertion contributions pour des projets"
                Label3.Text = "Précédent"
                Label33.Text = "Année"
                Label6.Text = "Type Contribution"
                Label7.Text = "Compte"
                Label8.Text = "Devise"

                lblLabels10.Text = "Fév"
                lblLabels11.Text = "Mar"
                lblLabels12.Text = "Avr"
                lblLabels13.Text = "Mai"
                lblLabels14.Text = "Jui"
                lblLabels15.Text = "Jui"
                lblLabels16.Text = "Août"
                lblLabels17.Text = "Sep"
                lblLabels18.Text = "Oct"
                lblLabels19.Text = "Nov"
                lblLabels20.Text = "Déc"
                lblLabels21.Text = "Description"
                lblLabels22.Text = "Total"
                lblLabels4.Text = "Chargé"
                lblLabels5.Text = "Charger"
                lblLabels9.Text = "Jan"

            Case Else

                Frame4.Text = "Contributi donor"
                Label1.Text = "Progetto"
                Label2.Text = "Dove"
                Label21.Text = "Inserimento importo dei contributi per i progetti"
                Label3.Text = "Prec"
                Label33.Text = "Anno"
                Label6.Text = "Tipo contributo"
                Label7.Text = "Conto"
                Label8.Text = "Valuta"


                lblLabels10.Text = "Feb"
                lblLabels11.Text = "Mar"
                lblLabels12.Text = "Apr"
                lblLabels13.Text = "Mag"
                lblLabels14.Text = "Giu"
                lblLabels15.Text = "Lug"
                lblLabels16.Text = "Ago"
                lblLabels17.Text = "Set"
                lblLabels18.Text = "Ott"
                lblLabels19.Text = "Nov"
                lblLabels20.Text = "Dic"
                lblLabels21.Text = "Descrizione"
                lblLabels22.Text = "Totale"
                lblLabels4.Text = "Caricati"
                lblLabels5.Text = "Da caricare"
                lblLabels9.Text = "Gen"

        End Select
        '---------------------------------------------------------
        'FINE TRADUZIONI TRADUCTION
        '---------------------------------------------------------

    End Sub
    ''' <summary>
    ''' Status-bar label created with the text "Show &amp;All", where the ampersand marks A as its
    ''' access key.
    ''' </summary>
    Private WithEvents ShowAllLabel As New System.Windows.Forms.ToolStripStatusLabel("Show &All")

End Class
