' Lists ledger rows from the accounting table named by NomeContabilità in DataGrid1, filtered by
' account, project, competence and administration site, currency, contact badge, amount, free text
' and a date range. The filter controls store their choices in form fields (C_Conto, C_SedeAmm,
' C_Valuta, C_Badge) and in shared variables (Id_Progetto, C_SedeCompetenza). Most of them end by
' calling Ridimensiona, which rebuilds the SQL, reloads the grid, lays out the columns, runs
' Calcola_totali and restores the scroll position. When Ricalcolo is set and the start date is
' later than the day after F_DataBilancio, SElab puts a carry-forward row in front of the main
' query through a UNION. Row actions pass the selected transaction to other forms through shared
' variables and hide this form, and Command8 copies the visible grid into an Excel sheet.
Option Strict Off
Option Explicit On
Imports System.Data.SqlClient
Friend Class Movimenti_contiNr
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Euro totals that Calcola_totali rebuilds from zero on each reload: deposits, withdrawals,
    ''' and their difference shown in s_euro.
    ''' </summary>
    Dim Pagato_euro As Double
    Dim Ricevuto_euro As Double
    Dim Saldo_euro As Double

    ''' <summary>
    ''' Each Ridimensiona call replaces this with a new command from cs and disposes it once the
    ''' reader has been loaded into Elenco.
    ''' </summary>
    Dim Command01 As New SqlCommand
    ''' <summary>
    ''' PosDgv1 is the current row index and PosStart1 the first visible row. Both are saved before
    ''' another form opens or the grid reloads, so that Ridimensiona can scroll back and reselect
    ''' the same row.
    ''' </summary>
    Dim PosDgv1, PosStart1 As Integer

    Dim StringaExportDataGrid1 As String

    ''' <summary>
    ''' Local-currency counterparts of the euro totals above, also filled by Calcola_totali and
    ''' shown in s_locale.
    ''' </summary>
    Dim Saldo_locale, Ricevuto_locale, Pagato_locale As Double
    Dim i As Integer
    ''' <summary>
    ''' Filter ids for currency, administration site and account. The clear actions in this form
    ''' store 0 in them, and Ridimensiona adds a condition only when IsNt does not accept the value.
    ''' </summary>
    Dim C_Valuta, C_SedeAmm, C_Conto As Double
    ''' <summary>
    ''' When True, SElab may build the carry-forward row. Load and the start date's Enter key set it
    ''' from the user's answer to S_AskPrevBalances.
    ''' </summary>
    Dim Ricalcolo As Boolean
    Dim C_Badge As String

    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")


    ''' <summary>
    ''' Returns either an empty prefix or one aggregated SELECT per Contoreport followed by " UNION
    ''' ", which Ridimensiona writes directly in front of its own SELECT. An early Exit Function
    ''' leaves the result as Nothing, and Len treats that as zero length in Ridimensiona's date
    ''' test. No prefix is built when the start date is empty, when Ricalcolo is False, or when the
    ''' start date is on or before ADINIZIO.
    ''' </summary>
    Private Function SElab() As String
        Dim SQL As String
        SQL = ""
        If IsNt(DataInizio.Text) Then Exit Function
        If (Ricalcolo = True) Then
            Dim ADINIZIO As Date
            ' The day after the balance date. DateSerial normalises an overflowing day, so a
            ' balance date on the last day of a month rolls to the 1st of the next month, and 31
            ' December rolls into the next year.
            ADINIZIO = DateSerial(Year(F_DataBilancio()), Month(F_DataBilancio()), Day(F_DataBilancio()) + 1)
            If IsNt(DataInizio.Text) Then DataInizio.Text = ADINIZIO
            ' A start date equal to ADINIZIO gives no prefix. An earlier one falls to the empty
            ' Else below, so only a later start date builds the carry-forward row.
            If CDate(DataInizio.Text) = ADINIZIO Then
                Exit Function
            Else
                If CDate(DataInizio.Text) > ADINIZIO Then
                    ' This SELECT must match Ridimensiona's main SELECT column for column, 26 in
                    ' each and in the same order, because UNION pairs columns by position. Where a
                    ' sum has no meaning, a constant fills the column. The carry row is dated at
                    ' the start date and has IDTransazione and NumeroTransazione 0.
                    SQL = SQL & "SELECT "
                    SQL = SQL & " 0 as IDTransazione, "
                    SQL = SQL & " " & StringaData(CDate(DataInizio.Text)) & " AS DataTransazione,"
                    SQL = SQL & " " & StringaData(CDate(DataInizio.Text)) & " AS Datareport, "
                    SQL = SQL & " C.Contoreport as Contoreport, "

                    SQL = SQL & " 0 as Spunta, "

                    SQL = SQL & " 0 As NumeroTransazione,"
                    SQL = SQL & " 'Riporto dal periodo precedente' as Description,"
                    SQL = SQL & " ' ' as Ref_Nr,"
                    SQL = SQL & " 0 as IdValuta, "
                    SQL = SQL & " '' as Descrizione, "
                    ' Only the four amount columns are real aggregates, each cast to two decimals.
                    ' Together they hold the totals for each report account over the range set
                    ' below.
                    SQL = SQL & " cast(Sum(P.ImportoDepositi)  AS decimal(18, 2)) AS ImportoDepositi,"
                    SQL = SQL & " cast(Sum(P.ImportoPrelievi)  AS decimal(18, 2)) AS importoprelievi,"
                    SQL = SQL & " cast(Sum(P.EuroDepositi)  AS decimal(18, 2)) AS eurodepositi,"
                    SQL = SQL & " cast(Sum(P.EuroPrelievi)  AS decimal(18, 2)) AS EuroPrelievi,"
                    SQL = SQL & " 0 as Tasso,"
                    SQL = SQL & " 0 as idprogettorendiconto,"


                    SQL = SQL & "  '' as Progetto, "
                    SQL = SQL & " 0 as IdSede, "
                    SQL = SQL & " '' as Città, '' as Competenza, ''as Amm,"
                    SQL = SQL & " 1 as seziva, "
                    SQL = SQL & " '' as NumeroFatturaAcquisto,"
                    SQL = SQL & " '' as DataFattura, '' as Badge, '' as Nome"
                    SQL = SQL & " FROM "
                    SQL = SQL & " " & NomeContabilità & " AS P "

                    SQL = SQL & " LEFT JOIN conti AS C ON P.idconto = C.Idconto"

                    SQL = SQL & " where "
                    ' The NOT EXISTS removes every line of any transaction (same NumeroTransazione
                    ' and idsede) that touches the opening account or either closing account.
                    ' Whole opening and closing entries therefore drop out, not only their lines
                    ' on those accounts. The main query applies the same rule, so the totals and
                    ' the details cover the same rows.
                    SQL = SQL & " (NOT EXISTS"
                    SQL = SQL & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
                    SQL = SQL & "  WHERE"
                    SQL = SQL & " (B.NumeroTransazione = P.NumeroTransazione"
                    SQL = SQL & " and B.idsede = P.idsede)"
                    SQL = SQL & " and ("
                    SQL = SQL & " b.idconto = " & Id_contoApertura()
                    SQL = SQL & " or"
                    SQL = SQL & " b.idconto = " & Id_contoChiusuraP()
                    SQL = SQL & " or"
                    SQL = SQL & " b.idconto = " & Id_contoChiusuraE()
                    ' The accounts are restricted to idmastro 4, the same restriction used by the
                    ' main query and by the account list built in Load.
                    SQL = SQL & ")))  and c.idmastro=4"
                    If (IsNt(C_Conto) = False) Then
                        SQL = SQL & " and "
                        SQL = SQL & " P.idconto = " & C_Conto
                    End If
                    If (IsNt(DataInizio.Text) = False) Then
                        If Check2.CheckState = CheckState.Checked Then
                            SQL = SQL & " and datatransazione  "
                        Else
                            SQL = SQL & " and DataReport  "
                        End If
                        ' Inside this block the start date is after ADINIZIO, and so after
                        ' F_DataBilancio, which means this first branch is the one taken. The sum
                        ' runs from the balance date up to the start date, with the exact bounds
                        ' set by MinoreStringaData and MaggioreStringaData.
                        If (CDate(DataInizio.Text) > F_DataBilancio()) Then
                            SQL = SQL & "  between " & MinoreStringaData(F_DataBilancio()) & " and " & MaggioreStringaData(CDate(DataInizio.Text))
                        Else
                            SQL = SQL & "  between " & StringaData(DateSerial(Year(CDate(DataInizio.Text)), 1, 1)) & " and " & MaggioreStringaData(CDate(DataInizio.Text))
                        End If
                    End If
                    ' The project, site and currency filters repeat the main query's filters, so
                    ' the carry-forward totals respect the same choices as the listed rows.
                    If (IsNt(Id_Progetto) = False) Then
                        SQL = SQL & " and "
                        SQL = SQL & " idprogettorendiconto = "
                        SQL = SQL & Id_Progetto
                    End If
                    If (IsNt(C_SedeCompetenza) = False) Then
                        SQL = SQL & " and "
                        SQL = SQL & " ( idsedecompetenza = "
                        SQL = SQL & C_SedeCompetenza
                        SQL = SQL & " )"
                    End If
                    If (IsNt(C_SedeAmm) = False) Then
                        SQL = SQL & " and (P.idsedeamm = "
                        SQL = SQL & C_SedeAmm
                        SQL = SQL & ") "
                    End If
                    If (IsNt(C_Valuta) = False) Then
                        SQL = SQL & " and (P.idValuta = "
                        SQL = SQL & C_Valuta
                        SQL = SQL & ") "
                    End If
                    SQL = SQL & " and "
                    ' These fixed project values are the same ones used in the main query and in
                    ' the project and account lists in Load.
                    SQL = SQL & " P.IDprogetto = 10000001  and P.idprogettorendiconto > 10000001 "
                    ' Grouping gives one carry row per Contoreport value. With no account filter,
                    ' several carry rows can appear.
                    SQL = SQL & " group by C.Contoreport "

                    ' Because of the trailing UNION, the string can only be used with another
                    ' SELECT after it. A plain UNION also drops any rows that are identical across
                    ' both parts.
                    SQL = SQL & " UNION "
                Else
                End If
            End If
        Else
        End If
        SElab = SQL
    End Function

    ''' <summary>
    ''' Reloads the grid with the current filters.
    ''' </summary>
    Private Sub Check1_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Check1.Click
        Ridimensiona()
    End Sub

    ''' <summary>
    ''' Reloads the grid, because Ridimensiona reads Check2 to choose between DataTransazione and
    ''' DataReport for the date filter, the sort order and the visibility of column 1.
    ''' </summary>
    Private Sub Check2_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Check2.Click
        Ridimensiona()
    End Sub

    ''' <summary>
    ''' Saves the scroll position and current row, then copies the row's transaction number and site
    ''' into the shared N_transizione and Sede_Passaggio. It then opens Sm_Conti and hides this
    ''' form. Under On Error Resume Next, a missing current row leaves PosDgv1 at 0 and the shared
    ''' values as they were, and Sm_Conti still opens.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command1.Click
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        On Error Resume Next
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex

        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index
        Cursor = System.Windows.Forms.Cursors.AppStarting
        N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
        Sede_Passaggio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value
        LoadForm("Sm_Conti", True)
        Me.Hide()
        Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Clears the shared Id_conto before closing. FormClosed then resets Id_Scelta and calls
    ''' Back_Form.
    ''' </summary>
    Private Sub Command18_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command18.Click
        Id_conto = 0
        Close()

    End Sub

    ''' <summary>
    ''' Works only on the "partitadoppia" table. It copies the row's IDTransazione, number and site
    ''' into shared variables, then asks about distribution. No opens m_Ripartisci and Yes opens
    ''' M_Partitadoppia_Ripartisci.
    ''' </summary>
    Private Sub Command2_Click()
        If LCase(NomeContabilità) <> "partitadoppia" Then Exit Sub


        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        On Error Resume Next

        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex

        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index

        ' A row whose idtransazione cell IsNt accepts does nothing.
        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idtransazione").Value) Then
        Else

            Id_Transazione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idtransazione").Value
            N_transizioneRipartita = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
            Sede_PassaggioRipartita = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value

            ' The shared Errore is cleared before the other form opens and checked afterwards.
            ' This form hides only if Errore is still False, and it is cleared again for the next
            ' caller.
            Errore = False
            If MsgBox(S_AskDistrRiga(), vbExclamation + vbYesNo + vbDefaultButton1) = vbNo Then
                LoadForm("m_Ripartisci", True)
            Else
                LoadForm("M_Partitadoppia_Ripartisci", True)
            End If
            If Errore = False Then Me.Hide()
            Errore = False
        End If
        Exit Sub
    End Sub

    ''' <summary>
    ''' After confirmation, removes every filter. The project, sites, currency, account and badge go
    ''' back to 0, Nothing or "", and the amount, text and date boxes are emptied. With DataInizio
    ''' empty, SElab returns no carry-forward prefix and the date condition drops out of the reload.
    ''' </summary>
    Private Sub Command7_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command7.Click
        If (MsgBox(S_RemoveFilter(), vbQuestion + vbYesNo) = vbYes) Then
            Id_Progetto = 0
            C_SedeCompetenza = 0
            C_Valuta = 0
            DCValute.Text = ""
            Europrelievi.Text = ""
            Text1.Text = ""
            DataFine.Text = ""
            DataInizio.Text = ""


            Id_Progetto = Nothing
            C_SedeCompetenza = Nothing
            C_SedeAmm = Nothing
            C_Conto = 0
            C_Badge = ""
            Europrelievi.Text = ""
            Text1.Text = ""
            Call Ridimensiona()

        End If
    End Sub

    Private Sub Command8_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command8.Click

        EsportaInExcel()

    End Sub

    ''' <summary>
    ''' Stores the chosen project id in the shared Id_Progetto, rewrites the box text to the item's
    ''' display text and reloads.
    ''' </summary>
    Private Sub DataCombo1_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo1.SelectionChangeCommitted
        If DataCombo1.SelectedValue Is Nothing Then
        Else
            Id_Progetto = DataCombo1.SelectedValue
            DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)
            Ridimensiona()
        End If
    End Sub
    ''' <summary>
    ''' Enter reloads without touching Id_Progetto, so typed text that was never committed as a
    ''' selection does not change the filter.
    ''' </summary>
    Private Sub DataCombo1_KeyPress(ByVal eventSender As Object, ByVal e As KeyPressEventArgs) Handles DataCombo1.KeyPress
        If Asc(e.KeyChar) = 13 Then
            Call Ridimensiona()
        End If
    End Sub

    ''' <summary>
    ''' Delete without Shift clears the project filter and reloads at once.
    ''' </summary>
    Private Sub DataCombo1_KeyUp(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles DataCombo1.KeyUp
        If (eventArgs.KeyCode = System.Windows.Forms.Keys.Delete) And (eventArgs.Shift = 0) Then
            Id_Progetto = 0
            Call Ridimensiona()
        End If
    End Sub

    ''' <summary>
    ''' Stores the chosen competence site in the shared C_SedeCompetenza and reloads.
    ''' </summary>
    Private Sub DataCombo2_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo2.SelectionChangeCommitted
        If DataCombo2.SelectedValue Is Nothing Then
        Else
            C_SedeCompetenza = DataCombo2.SelectedValue
            DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
            Ridimensiona()
        End If
    End Sub
    ''' <summary>
    ''' When a project above the fixed threshold is filtered, the competence site comes from that
    ''' project through Sede_progetto and its city is shown. Focus then moves on to DataCombo3, so
    ''' the user cannot choose this site by hand in that case. No reload happens here.
    ''' </summary>
    Private Sub DataCombo2_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DataCombo2.Enter
        If (IsNt(Id_Progetto) = False) And (Id_Progetto > 10000001) Then

            C_SedeCompetenza = Sede_progetto(Id_Progetto)
            DataCombo2.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
            DataCombo3.Focus()

        End If
        With DataCombo2
            .Select(0, Len(DataCombo2.Text))
        End With
    End Sub

    ''' <summary>
    ''' Enter or Tab reloads with whatever C_SedeCompetenza holds.
    ''' </summary>
    Private Sub DataCombo2_KeyPress(ByVal eventSender As Object, ByVal e As KeyPressEventArgs) Handles DataCombo2.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            Call Ridimensiona()
        End If
    End Sub

    ''' <summary>
    ''' Delete only zeroes the filter value. The grid keeps its rows until the next reload.
    ''' </summary>
    Private Sub DataCombo2_KeyUp(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles DataCombo2.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
            C_SedeCompetenza = 0
        End If
    End Sub

    ''' <summary>
    ''' Stores the chosen administration site in C_SedeAmm and reloads.
    ''' </summary>
    Private Sub DataCombo3_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo3.SelectionChangeCommitted
        If DataCombo3.SelectedValue Is Nothing Then
        Else
            C_SedeAmm = DataCombo3.SelectedValue
            DataCombo3.Text = DataCombo3.GetItemText(DataCombo3.SelectedItem)
            Ridimensiona()
        End If
    End Sub
    Private Sub DataCombo3_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DataCombo3.Enter
        With DataCombo3
            .Select(0, Len(DataCombo3.Text))
        End With
    End Sub

    ''' <summary>
    ''' Before reloading, the box shows the city for the stored C_SedeAmm again, so any typed text
    ''' that was not committed is replaced.
    ''' </summary>
    Private Sub DataCombo3_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles DataCombo3.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            DataCombo3.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            Call Ridimensiona()
        End If
    End Sub

    ''' <summary>
    ''' Delete zeroes the administration site filter without reloading.
    ''' </summary>
    Private Sub DataCombo3_KeyUp(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles DataCombo3.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
            C_SedeAmm = 0
        End If
    End Sub


    ''' <summary>
    ''' Stores the chosen account in C_Conto and reloads. The list comes from Load and shows
    ''' NomeConto followed by ContoReport.
    ''' </summary>
    Private Sub DataCombo4_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo4.SelectionChangeCommitted
        If DataCombo4.SelectedValue Is Nothing Then
        Else
            C_Conto = DataCombo4.SelectedValue
            DataCombo4.Text = DataCombo4.GetItemText(DataCombo4.SelectedItem)
            Ridimensiona()
        End If
    End Sub

    Private Sub DataCombo4_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DataCombo4.Enter
        With DataCombo4
            .Select(0, Len(DataCombo4.Text))
        End With
    End Sub

    ''' <summary>
    ''' Enter or Tab reloads with the stored account filter.
    ''' </summary>
    Private Sub DataCombo4_KeyPress(ByVal eventSender As Object, ByVal e As KeyPressEventArgs) Handles DataCombo4.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            Call Ridimensiona()
        End If
    End Sub

    ''' <summary>
    ''' Delete zeroes the account filter without reloading.
    ''' </summary>
    Private Sub DataCombo4_KeyUp(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles DataCombo4.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
            C_Conto = 0
        End If
    End Sub
    Private Sub DataCombo8_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo8.SelectionChangeCommitted
        If DataCombo8.SelectedValue Is Nothing Then
        Else
            C_Badge = DataCombo8.SelectedValue
            DataCombo8.Text = DataCombo8.GetItemText(DataCombo8.SelectedItem)
            Ridimensiona()
        End If
    End Sub
    ''' <summary>
    ''' Entering the box clears C_Badge. Unless a new item is committed, the next reload runs
    ''' without the badge filter, even though the box still shows a name.
    ''' </summary>
    Private Sub DataCombo8_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DataCombo8.Enter
        C_Badge = ""
        With DataCombo8
            .Select(0, Len(DataCombo8.Text))
        End With
    End Sub


    ''' <summary>
    ''' Stores the chosen currency id in C_Valuta and reloads.
    ''' </summary>
    Private Sub DCValute_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCValute.SelectionChangeCommitted
        If DCValute.SelectedValue Is Nothing Then
        Else
            C_Valuta = DCValute.SelectedValue
            DCValute.Text = DCValute.GetItemText(DCValute.SelectedItem)
            Ridimensiona()
        End If
    End Sub
    Private Sub DCValute_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DCValute.Enter

        With DCValute
            .Select(0, Len(DCValute.Text))
        End With
    End Sub

    ''' <summary>
    ''' Enter reloads with the stored currency.
    ''' </summary>
    Private Sub DCValute_KeyPress(ByVal eventSender As Object, ByVal e As KeyPressEventArgs) Handles DCValute.KeyPress
        If Asc(e.KeyChar) = 13 Then
            Call Ridimensiona()
        End If
    End Sub


    ''' <summary>
    ''' Delete without Shift clears the currency filter and reloads.
    ''' </summary>
    Private Sub DCValute_KeyUp(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles DCValute.KeyUp

        If eventArgs.Shift = 0 And eventArgs.KeyCode = System.Windows.Forms.Keys.Delete Then
            C_Valuta = 0
            Call Ridimensiona()
        End If
    End Sub


    Private Sub DataInizio_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DataInizio.Enter
        With DataInizio
            .Select(0, Len(DataInizio.Text))
        End With

    End Sub

    ''' <summary>
    ''' Enter on an empty box reloads at once. Otherwise Formatta_data normalises the shared
    ''' Val_Data, and only when the local Errore comes back True is the normalised date written
    ''' back. After that, focus moves to DataFine, whose Enter key does the reload.
    ''' </summary>
    Private Sub DataInizio_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles DataInizio.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Errore As Boolean
        If KeyAscii = 13 Then
            If IsNt(DataInizio.Text) Then
                Call Ridimensiona()
            Else
                Val_Data = DataInizio.Text
                Formatta_data(Val_Data, Errore)
                If Errore = True Then
                    DataInizio.Text = Val_Data
                    ' For ContoEconomico, a start date after the day following the balance date
                    ' prompts the user about previous balances, and the answer sets Ricalcolo for
                    ' SElab.
                    If ContoEconomico() = True Then
                        Dim ADINIZIO As Date
                        ADINIZIO = DateSerial(Year(F_DataBilancio()), Month(F_DataBilancio()), Day(F_DataBilancio()) + 1)
                        If CDate(DataInizio.Text) > ADINIZIO Then
                            If MsgBox(S_AskPrevBalances(), vbQuestion + vbYesNo) = vbYes Then
                                Ricalcolo = True
                            Else
                                Ricalcolo = False
                            End If
                        Else
                        End If
                    End If

                    DataFine.Focus()
                End If
            End If

        End If
        ' KeyAscii is never changed in this handler, so the key reaches the box as typed.
        eventArgs.KeyChar = Chr(KeyAscii)
        If (KeyAscii = 0) Then eventArgs.Handled = True
    End Sub

    Private Sub DataFine_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DataFine.Enter
        With DataFine
            .Select(0, Len(DataFine.Text))
        End With
    End Sub

    ''' <summary>
    ''' Enter always reloads, even when the date is empty or Formatta_data rejects it. The date
    ''' filter applies when both dates are filled, or from the start date when the carry-forward
    ''' row is present.
    ''' </summary>
    Private Sub Datafine_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles DataFine.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Errore As Boolean
        Dim Val_Data As String
        If KeyAscii = 13 Then
            If IsNt(DataFine.Text) Then
                On Error Resume Next
            Else
                Val_Data = DataFine.Text
                Formatta_data(Val_Data, Errore)
                ' Only when Formatta_data returns Errore True is the normalised date written back
                ' into the box. Otherwise the typed text stays as it is.
                If Errore = False Then
                    On Error Resume Next
                Else


                    DataFine.Text = Val_Data
                    Val_Data = DateSerial(Year(DataFine.Text), Month(DataFine.Text), Day(DataFine.Text) + 1)

                End If
            End If
            Call Ridimensiona()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If (KeyAscii = 0) Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Called from Ridimensiona, so the user is asked on every reload. Answering No leaves both
    ''' balances at 0.00. Yes sums the four amount columns over every grid row, carry-forward rows
    ''' included, and skips cells that IsNt accepts. For example, euro deposits of 100 and 30 and a
    ''' withdrawal of 45 show 85.00.
    ''' </summary>
    Private Sub Calcola_totali()

        On Error Resume Next
        s_euro.Text = FormatNumber(0, 2)
        s_locale.Text = FormatNumber(0, 2)
        If MsgBox(S_AskBalances(), vbYesNo + vbQuestion) = vbNo Then
            Exit Sub
        End If

        ' With no rows, Rows(0) below raises an error, and On Error Resume Next carries on past
        ' it.
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub
        On Error Resume Next

        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex

        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index
        DataGrid1.Rows(0).Selected = True

        Ricevuto_euro = 0
        Pagato_euro = 0

        Ricevuto_locale = 0
        Pagato_locale = 0

        Saldo_euro = 0
        Saldo_locale = 0

        DataGrid1.Rows(0).Selected = True

        C_rig = 0
        Reof = 0

        On Error Resume Next
        C_rig = 0
        Reof = DataGrid1.Rows.Count
        ' C_rig and Reof are not declared in this form. They run from 0 up to the row count at the
        ' time of the check.
        While C_rig <> Reof

            If IsNt(DataGrid1.Rows(C_rig).Cells("eurodepositi").Value) = False Then
                Ricevuto_euro = Ricevuto_euro + DataGrid1.Rows(C_rig).Cells("eurodepositi").Value
            End If
            If IsNt(DataGrid1.Rows(C_rig).Cells("europrelievi").Value) = False Then
                Pagato_euro = Pagato_euro + DataGrid1.Rows(C_rig).Cells("europrelievi").Value
            End If
            If IsNt(DataGrid1.Rows(C_rig).Cells("importodepositi").Value) = False Then
                Ricevuto_locale = Ricevuto_locale + DataGrid1.Rows(C_rig).Cells("importodepositi").Value
            End If
            If IsNt(DataGrid1.Rows(C_rig).Cells("importoprelievi").Value) = False Then
                Pagato_locale = Pagato_locale + DataGrid1.Rows(C_rig).Cells("importoprelievi").Value
            End If

            C_rig = C_rig + 1
        End While

        ' Each balance is deposits minus withdrawals. A negative result means more was paid out
        ' than received.
        Saldo_euro = Ricevuto_euro - Pagato_euro
        Saldo_locale = Ricevuto_locale - Pagato_locale


        s_euro.Text = FormatNumber(Saldo_euro, 2)
        s_locale.Text = FormatNumber(Saldo_locale, 2)
        ' Resets PosDgv1 to 0. Assigning that integer to Selected converts it to False, so the
        ' current row ends up unselected. Ridimensiona restores the saved positions after this
        ' call returns.
        If IsNt(DataGrid1.Rows.Count) = False Then
            On Error Resume Next

            PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex

            PosDgv1 = 0
            DataGrid1.CurrentRow.Selected = PosDgv1
            DataGrid1.Rows(0).Selected = False
        End If


    End Sub

    ''' <summary>
    ''' Works only on the "partitadoppia" table, and shows S_WarnNonCorrTempPD for any other table.
    ''' It copies the row's number and site into shared variables. When IsNt accepts the row's
    ''' SezIva cell, it calls Close_rrcd and then Correggi_Contabilità, and hides this form unless
    ''' the shared Errore was set.
    ''' </summary>
    Private Sub DataGrid1_DoubleClick(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DataGrid1.DoubleClick
        If LCase(NomeContabilità) <> "partitadoppia" Then

            MsgBox(S_WarnNonCorrTempPD)
        Else

            On Error Resume Next

            If IsNt(DataGrid1.Rows.Count) Then Exit Sub
            On Error Resume Next

            PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex

            PosDgv1 = 0
            PosDgv1 = DataGrid1.CurrentRow.Index

            ' Rows with no transaction number, such as a carry row whose number IsNt accepts, open
            ' nothing.
            If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value) Then
            Else
                N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
                Sede_Passaggio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value

                If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("SezIva").Value) Then
                    Call Close_rrcd()
                    Errore = False
                    Call Correggi_Contabilità()

                    If Errore = True Then
                        Exit Sub
                    Else
                        Me.Hide()
                    End If
                End If
            End If
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' The amount search box. Numeric text passes through ControllaVirgola and is shown with two
    ''' decimals. Any other text becomes 0.00, and the grid reloads either way.
    ''' </summary>
    Private Sub Europrelievi_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles Europrelievi.KeyPress
        Dim w As String
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            If IsNumeric(Europrelievi.Text) Then
                w = Europrelievi.Text
                ControllaVirgola(w)
                Europrelievi.Text = FormatNumber(w, 2)
            Else
                Europrelievi.Text = FormatNumber(0, 2)
            End If
            Call Ridimensiona()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If (KeyAscii = 0) Then eventArgs.Handled = True
    End Sub

    Private Sub MascheraAttivata(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Activated
    End Sub

    ''' <summary>
    ''' Fills every filter list, picks a value for Ricalcolo and loads the grid. Afterwards it
    ''' writes the names of any filters already set, since Id_Progetto and C_SedeCompetenza are
    ''' shared and can arrive set by the calling form.
    ''' </summary>
    Private Sub Movimenti_contiNr_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
        TraduciFormMovimenti_contiNR()
        C_Valuta = 0
        ' Falls back to the Partitadoppia table when no table name has been set, because every
        ' query here concatenates NomeContabilità.
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        ' Each CaricaCB call here passes the combo, the SQL, the display column and then the value
        ' column.
        CaricaCB(DataCombo8, "SELECT  IdContatto, NomeSocietà From contatti ORDER BY NomeSocietà", "nomesocietà", "idcontatto")

        On Error Resume Next
        sql = " SELECT  P.IdValuta as idValuta ,"
        sql = sql & vbCrLf & " valute.Descrizione as descrizione"
        sql = sql & vbCrLf & " FROM  " & NomeContabilità & " as p  left JOIN"
        sql = sql & vbCrLf & " valute ON valute.Id = P.IdValuta"
        ' The currency list offers only currencies found in the ledger, limited to the filtered
        ' project when one is set.
        If IsNt(Id_Progetto) = False Then
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " idprogettorendiconto = "
            sql = sql & Id_Progetto
        End If
        sql = sql & vbCrLf & " GROUP BY P.IdValuta, "
        sql = sql & vbCrLf & " valute.Descrizione"
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " P.IdValuta, "
        sql = sql & vbCrLf & " valute.Descrizione"

        CaricaCB(DCValute, sql, "Descrizione", "IdValuta")

        On Error Resume Next
        ' The project list holds only projects that have rows on idmastro 4 accounts under the
        ' same fixed project values the grid uses.
        sql = "SELECT id, titolobreve from progetti as V "
        sql = sql & vbCrLf & " inner join " & NomeContabilità & " as P  ON P.Idprogettorendiconto  = V.Id "
        sql = sql & vbCrLf & " inner JOIN conti  C ON P.idconto = C.Idconto"
        sql = sql & vbCrLf & " where C.idmastro = 4 and P.idprogetto =10000001 and p.idprogettorendiconto > 10000001 "
        sql = sql & vbCrLf & " group by id, titolobreve "
        sql = sql & vbCrLf & " order by titolobreve "
        CaricaCB(DataCombo1, sql, "titolobreve", "id")

        On Error Resume Next
        ' One site query fills both the competence site combo and the administration site combo.
        sql = "SELECT  V.idsede,Città from elencosedi as V "
        sql = sql & vbCrLf & " group by V.idsede,Città "
        sql = sql & vbCrLf & " order by città "
        CaricaCB(DataCombo2, sql, "Città", "IdSede")
        CaricaCB(DataCombo3, sql, "Città", "IdSede")

        On Error Resume Next


        On Error Resume Next
        sql = "SELECT C.IdConto, (C.NomeConto + ' ' + C.ContoReport) AS NomeConto "
        sql = sql & vbCrLf & " FROM "
        sql = sql & NomeContabilità & " AS P "
        sql = sql & vbCrLf & " inner JOIN conti  C ON P.idconto = C.Idconto"
        sql = sql & vbCrLf & " where C.idmastro = 4 and P.idprogetto =10000001 and p.idprogettorendiconto > 10000001 "
        sql = sql & vbCrLf & " group by C.IdConto, (C.NomeConto + ' ' + C.ContoReport)"
        sql = sql & vbCrLf & " order by nomeconto"
        CaricaCB(DataCombo4, sql, "nomeconto", "idconto")

        On Error Resume Next
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"


        On Error Resume Next
        ComboLingua.Visible = False
        ' The language box starts hidden and shows the client language. The form is translated
        ' again after the lists are built.
        ComboLingua.Text = Id_LinguaClient
        Call TraduciFormMovimenti_contiNR()
        DataCombo2.Enabled = True
        DataCombo2.Enabled = True

        Dim ADINIZIO As Date
        ADINIZIO = DateSerial(Year(F_DataBilancio()), Month(F_DataBilancio()), Day(F_DataBilancio()) + 1)
        ' Ricalcolo defaults to True without asking. SElab still returns nothing unless the start
        ' date is later than ADINIZIO, and only in that case is the user asked here.
        Ricalcolo = True
        If (CDate(DataInizio.Text) > ADINIZIO) Then
            If MsgBox(S_AskPrevBalances(), vbQuestion + vbYesNo) = vbYes Then
                Ricalcolo = True
            Else
                Ricalcolo = False
            End If
        End If
        Ridimensiona()
        On Error Resume Next
        ' CaricaValore is called as table, display column, key column and id, and turns each
        ' stored id back into its name in the combo.
        DataCombo1.Text = CaricaValore("progetti", "titolobreve", "id", Id_Progetto)
        DataCombo2.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
        DataCombo3.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        DataCombo4.Text = CaricaValore("conti", "Nomeconto + ' ' + contoreport", "idconto", C_Conto)
        DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)


        DataGrid1.Focus()
    End Sub
    ''' <summary>
    ''' Opens Mastri.xlsx from the temp folder and sets the whole sheet to Times New Roman 8. It
    ''' writes column names, not header texts, in row 2, then one sheet row per grid row from row 3.
    ''' Excel is then hidden and Salva saves the file.
    ''' </summary>
    Private Sub EsportaInExcel()

        Dim xr As Integer
        Dim xc As Integer = 0
        Dim d As Integer
        GetExcel(NomeFolderTemp & "\Mastri.xlsx")

        MyXl.Application.Visible = True
        FocusSheet("Mastri")
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()

        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With

        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With

        If DataGrid1.Rows.Count > 0 Then DataGrid1.Rows(0).Selected = True
        xr = 2
        For d = 0 To DataGrid1.Columns.Count - 1
            ' Columns are exported when visible, or when the name is exactly datatransazione,
            ' since Like without wildcards is a plain match. The transaction date therefore goes
            ' out even when Check2 hides it. The same test is used for the data rows, so headers
            ' and values stay aligned.
            If DataGrid1.Columns(d).Visible = True Or LCase(DataGrid1.Columns(d).Name) Like "datatransazione" Then
                xc = xc + 1
                MyXl.Application.Cells(xr, xc).Value = DataGrid1.Columns(d).Name
            End If
        Next
        On Error Resume Next
        C_rig = 0
        Reof = 0
        Reof = DataGrid1.Rows.Count
        ' xc restarts at 0 for each grid row, so the values fill the same sheet columns as the
        ' header row above them.
        While C_rig <> Reof
            xc = 0
            d = 0
            xr = xr + 1
            For d = 0 To DataGrid1.Columns.Count - 1
                If DataGrid1.Columns(d).Visible = True Or LCase(DataGrid1.Columns(d).Name) Like "datatransazione" Then
                    xc = xc + 1
                    MyXl.Application.Cells(xr, xc).Value = DataGrid1.Rows(C_rig).Cells(d).Value
                End If
            Next
            C_rig = C_rig + 1
        End While

        MyXl.Application.Visible = False

        Salva()

    End Sub

    ''' <summary>
    ''' Hides Excel and saves through SalvaXls under the form's Name. Concatenating with "" turns a
    ''' Nothing name into an empty string.
    ''' </summary>
    Private Sub Salva()
        MyXl.Application.Visible = False
        Dim s As String
        s = Name & ""
        SalvaXls(s)

    End Sub


    ''' <summary>
    ''' Rebuilds and runs the grid query, then lays out the columns by position, recomputes the
    ''' balances and restores the scroll position. First it sets Spunta to 0 where it is null in the
    ''' partitadoppia table, limited to the filtered project when one is set.
    ''' </summary>
    Private Sub Ridimensiona()
        On Error Resume Next
        sql = "update partitadoppia set spunta = 0 where spunta is null "
        If IsNt(Id_Progetto) = False Then
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " idprogettorendiconto = " & Id_Progetto
        End If

        cn.Execute(sql)
        ' The carry-forward prefix, or nothing, comes first. SQL Server takes the UNION's column
        ' names from it, and the ORDER BY below sorts both parts together.
        Dim Riporto As String = SElab()
        sql = Riporto & " SELECT P.IDTransazione, "
        sql = sql & vbCrLf & " P.DataTransazione, "
        sql = sql & vbCrLf & " P.Datareport, "
        sql = sql & vbCrLf & " C.Contoreport, "

        ' Spunta values of 1 and -1 both show as checked. Any other value, 0 included, shows as
        ' unchecked.
        sql = sql & vbCrLf & " CAST(CASE WHEN P.Spunta=1 or P.Spunta=-1 THEN 1 ELSE 0 END AS BIT) as Spunta, "

        sql = sql & vbCrLf & " P.NumeroTransazione,"
        sql = sql & vbCrLf & " P.Description,"
        sql = sql & vbCrLf & " P.Ref_Nr, "
        sql = sql & vbCrLf & " P.IdValuta, "
        sql = sql & vbCrLf & " V.Descrizione, "
        sql = sql & vbCrLf & " P.ImportoDepositi, "
        sql = sql & vbCrLf & " P.ImportoPrelievi,"
        sql = sql & vbCrLf & "  P.EuroDepositi,"
        sql = sql & vbCrLf & "  P.EuroPrelievi, "
        ' Tasso is the local amount divided by the euro amount, or 1 when the euro side is zero.
        ' For example, 1100 local against 1000 euro gives 1.1000 in the four-decimal column.
        sql = sql & vbCrLf & " case when (P.EuroDepositi+P.EuroPrelievi) =0 then 1 else (P.ImportoDepositi+ P.ImportoPrelievi)/ (P.EuroDepositi+P.EuroPrelievi) end as Tasso, "
        sql = sql & vbCrLf & " P.idprogettorendiconto,"
        sql = sql & vbCrLf & "  Progetti.TitoloBreve as Progetto, "
        sql = sql & vbCrLf & " P.IdSede, "
        ' The same site table is joined three times, giving the registration, competence and
        ' administration cities in columns 18 to 20.
        sql = sql & vbCrLf & " E.Città,"
        sql = sql & vbCrLf & " EE.Città,"
        sql = sql & vbCrLf & " EEE.Città,"
        sql = sql & vbCrLf & " P.seziva "
        sql = sql & vbCrLf & ", P.NumeroFatturaAcquisto "
        sql = sql & vbCrLf & ", P.DataFattura,P.badge "
        sql = sql & vbCrLf & " , cc.nomesocietà as nome"
        sql = sql & vbCrLf & " FROM "
        sql = sql & NomeContabilità & " AS P "
        sql = sql & vbCrLf & " LEFT JOIN Valute AS V ON P.IdValuta = V.Id"
        sql = sql & vbCrLf & " LEFT JOIN Progetti  ON P.idprogettorendiconto = Progetti.ID "
        sql = sql & vbCrLf & " LEFT JOIN ElencoSedi AS E ON P.IdSede = E.IdSede "
        sql = sql & vbCrLf & " LEFT JOIN ElencoSedi AS EE ON P.IdSedecompetenza = EE.IdSede "
        sql = sql & vbCrLf & " LEFT JOIN ElencoSedi AS EEE ON P.IdSedeAmm = EEE.IdSede "
        ' Contacts are joined on badge. A badge shared by several contacts repeats the movement
        ' once for each of them.
        sql = sql & vbCrLf & " LEFT JOIN contatti CC  ON cc.badge = P.badge "
        sql = sql & vbCrLf & " LEFT JOIN conti AS C ON P.idconto = C.Idconto"
        sql = sql & vbCrLf & " where "

        sql = sql & vbCrLf & " (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = P.idsede)"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & ")))  and c.idmastro=4"
        If (IsNt(C_Conto) = False) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " P.idconto = " & C_Conto
        End If
        ' Dates filter when both boxes are filled, and BETWEEN includes both ends. With the
        ' carry-forward row present, the start date alone filters. Check2
        ' picks DataTransazione; otherwise DataReport is used.
        If IsNt(DataInizio.Text) = False And (IsNt(DataFine.Text) = False Or Len(Riporto) > 0) Then
            If Check2.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " and datatransazione  "
            Else
                sql = sql & vbCrLf & " and DataReport  "
            End If
            If IsNt(DataFine.Text) = False Then
                sql = sql & vbCrLf & "  between " & StringaData(CDate(DataInizio.Text)) & " and " & StringaData(CDate(DataFine.Text))
            Else
                sql = sql & vbCrLf & "  >= " & StringaData(CDate(DataInizio.Text))
            End If
        End If
        If IsNt(Id_Progetto) = False Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " idprogettorendiconto = "
            sql = sql & Id_Progetto
        End If
        If IsNt(C_SedeCompetenza) = False Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( idsedecompetenza = "
            sql = sql & C_SedeCompetenza
            sql = sql & vbCrLf & " )"
        End If
        If IsNt(C_SedeAmm) = False Then
            sql = sql & vbCrLf & " and (P.idsedeamm = "
            sql = sql & C_SedeAmm
            sql = sql & vbCrLf & ") "
        End If
        If IsNt(C_Valuta) = False Then
            sql = sql & vbCrLf & " and (P.idValuta = "
            sql = sql & C_Valuta
            sql = sql & vbCrLf & ") "
        End If
        ' The badge filter compares the contact id from DataCombo8, sent as a parameter.
        If IsNt(C_Badge) = False Then
            sql = sql & vbCrLf & " and cc.idcontatto = @Badge"
        End If
        ' Amounts are compared in hundredths, against all four amount columns at once. CLng rounds
        ' half to even, so 12.50 becomes 1250, while 12.345 becomes 1234.5 and then 1234.
        If IsNt(Europrelievi.Text) = False Then
            SVal = CLng((CDbl(Europrelievi.Text) + 0.0) * 100)

            sql = sql & vbCrLf & "  and (P.eurodepositi *100 = " & SVal & " or P.europrelievi  *100 = " & SVal
            sql = sql & vbCrLf & "  or P.importodepositi  *100 = " & SVal & " or P.importoprelievi  *100 = " & SVal & ")"

        End If


        ' The parameter is given % on both sides below, so the text matches anywhere in the
        ' description, the reference or the badge.
        If (IsNt(Text1.Text) = False) Then
            sql = sql & vbCrLf & "  and (P.description like @Testo or P.Ref_Nr like @Testo or P.badge like @Testo)"
        End If
        ' The same fixed project restriction as in SElab and in the Load lists.
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " P.IDprogetto = 10000001  and P.idprogettorendiconto > 10000001 "

        sql = sql & vbCrLf & " ORDER BY "
        If Check2.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " dataTransazione, DataReport,NumeroTransazione"
        Else
            sql = sql & vbCrLf & " DataReport, NumeroTransazione"
        End If
        ' Elenco is replaced with a new table on each reload, so rows from the previous filter do
        ' not remain.
        Apri_Cs()
        Elenco = New DataTable

        Command01 = cs.CreateCommand
        Command01.CommandText = sql
        If (IsNt(Text1.Text) = False) Then
            Command01.Parameters.AddWithValue("@Testo", "%" & Text1.Text & "%")
        End If
        If IsNt(C_Badge) = False Then
            Command01.Parameters.AddWithValue("@Badge", C_Badge)
        End If
        StringaExportDataGrid1 = Command01.CommandText
        Elenco.Clear()

        Elenco.Load(Command01.ExecuteReader)
        Command01.Dispose()

        DataGrid1.InitializeLifetimeService()

        ' Each reload binds a new BindingSource. Every column then gets an auto-filter header cell
        ' and a 10.2-pixel font.
        Dim BS1 = New BindingSource(Elenco, Nothing)

        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = BS1
        If Not DataGrid1.DataSource Is Nothing Then
            For Each column As DataGridViewColumn In DataGrid1.Columns
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid1.RowTemplate.Height = 19

        ' The rows are already in Elenco, so the connection is closed before the layout is done.
        Cs_close(cs, Command01)
        DataGrid1.ReadOnly = True

        On Error Resume Next
        On Error Resume Next

        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next

        ' The indices follow the SELECT order: 0 IDTransazione, 1 DataTransazione, 2 Datareport, 8
        ' IdValuta, 10 to 13 amounts, 14 Tasso, 15 project id, 17 IdSede and 18 to 20 cities.
        ' Adding or reordering a column in either SELECT shifts all of these.
        If Check2.CheckState = CheckState.Checked Then
            DataGrid1.Columns(1).Visible = True
            DataGrid1.Columns(1).Width = 100
            DataGrid1.Columns(2).Width = 100
        Else
            DataGrid1.Columns(1).Visible = False
            DataGrid1.Columns(2).Width = 100
        End If

        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(3).Width = 100
        DataGrid1.Columns(4).Width = 60
        DataGrid1.Columns(5).Width = 70
        DataGrid1.Columns(6).Width = 300
        DataGrid1.Columns(7).Width = 130
        DataGrid1.Columns(8).Visible = False
        DataGrid1.Columns(9).Width = 70
        DataGrid1.Columns(10).Width = 120
        DataGrid1.Columns(11).Width = 120
        DataGrid1.Columns(12).Width = 120
        DataGrid1.Columns(13).Width = 120


        DataGrid1.Columns(10).HeaderText = "Dare in Valuta"
        DataGrid1.Columns(11).HeaderText = "Avere in Valuta"
        DataGrid1.Columns(12).HeaderText = "Dare in €"
        DataGrid1.Columns(13).HeaderText = "Avere in €"


        DataGrid1.Columns(15).Visible = False
        DataGrid1.Columns(16).Width = 220
        DataGrid1.Columns(16).HeaderText = "Progetto Competenza"
        DataGrid1.Columns(17).Visible = False '  ="IDSede"


        DataGrid1.Columns(18).Width = 100
        DataGrid1.Columns(19).Width = 100
        DataGrid1.Columns(20).Width = 100
        DataGrid1.Columns(18).HeaderText = "Sede Reg."
        DataGrid1.Columns(19).HeaderText = "Sede Comp."
        DataGrid1.Columns(20).HeaderText = "Sede Amm."


        ' Columns 10 to 13 hold amounts with two decimals and thousands separators. Column 14
        ' holds Tasso with four decimals.
        For i = 10 To 13
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).Width = 100
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Next
        For i = 14 To 14
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.0000"
            DataGrid1.Columns(i).Width = 80
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Next

        ' Calcola_totali overwrites both positions, so they are saved around the call and put back
        ' afterwards.
        Dim SalvaStart1 As Integer = PosStart1
        Dim SalvaDgv1 As Integer = PosDgv1
        Calcola_totali()
        PosStart1 = SalvaStart1
        PosDgv1 = SalvaDgv1

        On Error Resume Next

        ' Scrolls back and reselects the saved row. An index past the new row count fails silently
        ' under On Error Resume Next.
        DataGrid1.Rows(0).Selected = False
        If IsNt(PosDgv1) = False Then

            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False


            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If

        ' Runs after the Italian header texts above, so any header it sets overrides them.
        Call TraduciFormDataGrid_movimenti_contiNR()

    End Sub


    ''' <summary>
    ''' Keeps the grid filling the form, minus fixed margins, and stretches Label21 across the top.
    ''' </summary>
    Private Sub Movimenti_contiNr_Resize(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Resize
        On Error Resume Next

        DataGrid1.Width = Me.Width - 19
        DataGrid1.Height = Me.Height - DataGrid1.Top - 59
        Label21.Width = Me.Width
        Label21.SetBounds(0, 0, Me.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
        On Error Resume Next
    End Sub

    ''' <summary>
    ''' Clears the shared Id_Scelta and returns to the previous form through Back_Form.
    ''' </summary>
    Private Sub Movimenti_contiNr_FormClosed(ByVal eventSender As Object, ByVal eventArgs As FormClosedEventArgs) Handles MyBase.FormClosed
        On Error Resume Next
        Id_Scelta = 0
        Call Back_Form()
    End Sub

    Private Sub Text1_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Text1.Enter
        With Text1
            .Select(0, Len(Text1.Text))
        End With
    End Sub

    ''' <summary>
    ''' Enter reloads with the current search text.
    ''' </summary>
    Private Sub Text1_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles Text1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            Call Ridimensiona()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If (KeyAscii = 0) Then eventArgs.Handled = True
    End Sub
    ''' <summary>
    ''' Hides the box and translates again. The translation switches on Id_LinguaClient, which this
    ''' handler does not set from ComboLingua.Text.
    ''' </summary>
    Private Sub ComboLingua_SelectedIndexChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles ComboLingua.SelectedIndexChanged
        If ComboLingua.Text <> "" Then
            ComboLingua.Visible = False
            Call TraduciFormMovimenti_contiNR()
        End If
    End Sub

    ''' <summary>
    ''' Refills the box with EN, ES and IT each time it gains focus, and preselects the value
    ''' F_Lingua returns.
    ''' </summary>
    Private Sub ComboLingua_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles ComboLingua.Enter
        On Error Resume Next
        With ComboLingua
            .Items.Clear()
            .Items.Add("EN")
            .Items.Add("ES")
            .Items.Add("IT")
            .Text = F_Lingua("")
        End With
        With ComboLingua
            .Select(0, Len(ComboLingua.Text))
        End With
    End Sub

    ''' <summary>
    ''' Enter or Tab with a value hides the box and translates the form again, like a selection
    ''' change.
    ''' </summary>
    Private Sub ComboLingua_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles ComboLingua.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If ComboLingua.Text <> "" Then
                ComboLingua.Visible = False
                Call TraduciFormMovimenti_contiNR()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If (KeyAscii = 0) Then eventArgs.Handled = True
    End Sub

    ''' <summary>
    ''' Only F12 is handled here. Every other key is left alone.
    ''' </summary>
    Private Sub DataGrid1_KeyUp(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next

        If DataGrid1 Is Nothing Then Exit Sub

        Dim KeyCode As System.Windows.Forms.Keys = eventArgs.KeyCode
        If (KeyCode = System.Windows.Forms.Keys.F12) Then

            ' F12 puts the height of the rows shown, and of rows created later, back to 19.
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        Else
        End If

    End Sub

    ''' <summary>
    ''' Sets the tab, button and label texts for Id_LinguaClient. EN, ES, PO and FR have their own
    ''' texts, and any other code, IT included, gets the Italian texts in Case Else.
    ''' </summary>
    Private Sub TraduciFormMovimenti_contiNR()
        On Error Resume Next

        Select Case Id_LinguaClient

            Case "EN"
                _SSTab1_TabPage0.Text = "Values"
                _SSTab1_TabPage1.Text = "Filters"
                Command1.Text = "Records"
                Label1.Text = "Find Amount"
                Label10.Text = "Depr."
                Label11.Text = "String"
                Label12.Text = "BADGE"
                Label13.Text = "Account"
                Label15.Text = "Project"
                Label2.Text = "Report"
                Label21.Text = "Records not Reported"
                Label22.Text = "Branch"
                Label3.Text = "Currency"
                Label4.Text = "Euro"
                Label5.Text = "Currency"
                Label6.Text = "Date"
                Label7.Text = "Use Summary Date"
                Label9.Text = "Exclude Closures"

            Case "ES"
                _SSTab1_TabPage0.Text = "Valores"
                _SSTab1_TabPage1.Text = "Filtros"
                Command1.Text = "Movimiento"
                Label1.Text = "Buscar Monto"
                Label10.Text = "Dep."
                Label11.Text = "Cadena"
                Label12.Text = "BADGE"
                Label13.Text = "Cuenta"
                Label15.Text = "Proyecto"
                Label2.Text = "Informe"
                Label21.Text = "Registros no reportados"
                Label22.Text = "Rama"
                Label3.Text = "Moneda"
                Label4.Text = "Euro"
                Label5.Text = "Moneda"
                Label6.Text = "Fecha"
                Label7.Text = "Use Fecha Balance"
                Label9.Text = "Excluir Cierres"

            Case "PO"
                _SSTab1_TabPage0.Text = "Valores"
                _SSTab1_TabPage1.Text = "Filtros"
                Command1.Text = "Movimento"
                Label1.Text = "Pesquisa Montante"
                Label10.Text = "Depr."
                Label11.Text = "Corda"
                Label12.Text = "BADGE"
                Label13.Text = "Conta"
                Label15.Text = "Projeto"
                Label2.Text = "Relatório"
                Label21.Text = "Registos não reportados"
                Label22.Text = "Filial"
                Label3.Text = "Moeda"
                Label4.Text = "Euro"
                Label5.Text = "Moeda"
                Label6.Text = "Data"
                Label7.Text = "Selecione com Data Balanço"
                Label9.Text = "Excluir Escrituras fechamento"
            Case "FR"
                _SSTab1_TabPage0.Text = "Titres"
                _SSTab1_TabPage1.Text = "Filtres"
                Command1.Text = "Mouvement"
                Label1.Text = "Recherche Montant"
                Label10.Text = "Dépr."
                Label11.Text = "Chaîne"
                Label12.Text = "BADGE"
                Label13.Text = "Compte"
                Label15.Text = "Projet"
                Label2.Text = "Rapport"
                Label21.Text = "Enregistrements non signalés"
                Label22.Text = "Branche"
                Label3.Text = "Devise"
                Label4.Text = "Euro"
                Label5.Text = "Devise"
                Label6.Text = "Date"
                Label7.Text = "Sélectionnez avec date Bilan"
                Label9.Text = "Exclure fermeture Écritures"
            Case Else
                _SSTab1_TabPage0.Text = "Valori"
                _SSTab1_TabPage1.Text = "Filtri"
                Command1.Text = "Movimento"
                Label1.Text = "Cerca Importo"
                Label10.Text = "Amm."
                Label11.Text = "Stringa"
                Label12.Text = "BADGE"
                Label13.Text = "Conto"
                Label15.Text = "Progetto"
                Label2.Text = "Report"
                Label21.Text = "Movimenti non rendicontati"
                Label22.Text = "Sede"
                Label3.Text = "Valuta"
                Label4.Text = "Euro"
                Label5.Text = "Valuta"
                Label6.Text = "Data"
                Label7.Text = "Seleziona con Data Bilancio"
                Label9.Text = "Escludi Scritture di chiusura"

        End Select


    End Sub

End Class
