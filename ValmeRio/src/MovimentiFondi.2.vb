' Drives a filter form over a ledger table whose name comes from NomeContabilità. Load fills the
' project, competence-seat, administrative-seat and currency combos and restores their ids from
' the Id_ globals. It then narrows the project list to projects that have ledger rows. The combos
' cascade through the shared ids C_Progetto, C_SedeComp, C_SedeAmm and C_Valuta: committing or
' clearing a project or competence seat rebuilds the dependent lists, and those list queries read
' the ids, so an id must be set before the reload that depends on it. Date and amount boxes
' reformat their text when Enter is pressed, and Option Strict Off lets Object SelectedValue
' values go straight into the ids.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class MovimentiFondi
    Inherits System.Windows.Forms.Form

    Public WithEvents CheckBL74 As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Back_Form runs whenever the form closes, including through Command18, and On Error Resume
    ''' Next lets the close complete even if Back_Form raises.
    ''' </summary>
    Private Sub MovimentiFondi_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        Back_Form()
    End Sub

    Private Sub MovimentiFondi_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' Every ledger query below concatenates NomeContabilità straight into its FROM clause, so
        ' it must name an existing table.
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        ' These two reloads run before the ids are reset below, so their filters use whatever
        ' C_Progetto and C_SedeComp held when the form opened.
        CaricaCBLSede()
        CaricaCBLSedeAmm()

        ' C_SedeAmm has no Id_ global to restore from, so it stays 0 for the lookup below.
        C_Progetto = 0
        C_SedeAmm = 0
        C_SedeComp = 0
        C_Valuta = 0

        If IsNt(Id_Progetto) = False Then C_Progetto = Id_Progetto

        If IsNt(Id_Valuta) = False Then C_Valuta = Id_Valuta

        If IsNt(Id_SedeCompetenza) = False Then C_SedeComp = Id_SedeCompetenza

        ' These four lookups run after the Id_ globals are copied into the ids.
        DataCombo1.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
        DataCombo2.Text = CaricaValore("ElencoSedi", "Città", "idSede", C_SedeComp)
        DataSedeAmm.Text = CaricaValore("ElencoSedi", "Città", "idSede", C_SedeAmm)
        DCValute.Text = CaricaValore("Valute", "Descrizione", "id", C_Valuta)

        ' largoInizio is kept from an earlier load once set, while AltoInizio is overwritten on
        ' every load.
        If IsNt(largoInizio) Then largoInizio = Me.Width
        AltoInizio = Me.Height
        ' This first load lists every project, and the query that follows reloads the same combo
        ' with only projects that have at least one ledger row whose IDPROGETTORENDICONTO matches
        ' their ID.
        CaricaCB(DataCombo1, "SELECT TitoloBreve,ID, idsede  From progetti ORDER BY TitoloBreve", "Titolobreve", "id")

        ' From here to the end of the handler, any runtime error is skipped and execution goes on
        ' with the next statement, so a failing query leaves a combo as the previous step left it.
        On Error Resume Next
        Close_rrcd()
        sql = "SELECT TitoloBreve,ID, idsede  From progetti"
        sql = sql & vbCrLf & " WHERE EXISTS "
        sql = sql & vbCrLf & " ( SELECT IDPROGETTORENDICONTO FROM " & NomeContabilità & "  AS P"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " P.IDPROGETTORENDICONTO = PROGETTI.ID "
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " ORDER BY TitoloBreve"
        CaricaCB(DataCombo1, sql, "Titolobreve", "id")

        On Error Resume Next
        ' Reads the NomeContabilità table, aliased as partitadoppia. GROUP BY yields one row
        ' per currency id used in the ledger, and the LEFT JOIN keeps ids with no Valute row,
        ' whose description is then null.
        TblInput = " SELECT  partitadoppia.IdValuta, "
        TblInput = TblInput & " valute.Descrizione"
        TblInput = TblInput & " FROM " & NomeContabilità & " AS partitadoppia left JOIN"
        TblInput = TblInput & " valute ON valute.Id = partitadoppia.IdValuta"
        TblInput = TblInput & " GROUP BY partitadoppia.IdValuta, "
        TblInput = TblInput & " valute.Descrizione"
        TblInput = TblInput & " ORDER BY "
        TblInput = TblInput & " valute.Descrizione"
        ' The value member is IdValuta from the ledger, so C_Valuta later receives a ledger
        ' currency id.
        CaricaCB(DCValute, TblInput, "Descrizione", "IdValuta")

        On Error Resume Next

        On Error Resume Next
        ' The language combo is hidden, but its text is still set to Id_LinguaClient.
        With ComboLingua
            .Visible = False

            .Text = Id_LinguaClient
        End With

        Spuntati = False

        On Error Resume Next
        FormCaricata()

        If IsNt(C_Progetto) Then
        End If
    End Sub

    Private Sub DataCombo1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo1.KeyUp
        ' KeyEventArgs.Shift is Boolean. Under Option Strict Off, comparing it with 0 is true only
        ' when Shift is not held, so only a plain Delete clears the project.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
            C_Progetto = 0
            ' Currencies and administrative seats are rebuilt without the project filter. The
            ' competence-seat list is not reloaded here and keeps its earlier project filter.
            CaricaCBValute(DCValute)
            CaricaCBLSedeAmm()
        End If
    End Sub

    Private Sub DataCombo1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo1.Leave

        If IsNt(C_Progetto) Then
            'Esistono solo tramite il rendiconto individuale
            CheckCBL68.CheckState = System.Windows.Forms.CheckState.Unchecked
            CheckCBL70.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
    End Sub

    Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted
        ' A commit with no bound value leaves the ids and the dependent lists untouched.
        If DataCombo2.SelectedValue Is Nothing Then Exit Sub
        C_SedeComp = DataCombo2.SelectedValue
        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)

        CaricaCBValute(DCValute)
        CaricaCBLSedeAmm()

    End Sub

    Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter
        With Me.DataCombo2
            ' Selecting the whole text on entry lets typing replace the current value. The other
            ' Enter handlers below follow the same pattern.
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DataCombo1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo1.Enter
        With Me.DataCombo1
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress
        If Asc(e.KeyChar) = 13 Then
            ' Enter reloads only for a positive numeric seat id, and it passes that seat to
            ' CaricaCBValuteLoco, whereas a committed selection calls CaricaCBValute instead.
            If IsNt(C_SedeComp) = False And IsNumeric(C_SedeComp) And C_SedeComp > 0 Then
                CaricaCBValuteLoco(DCValute, C_SedeComp)
                CaricaCBLSedeAmm()
            End If
        End If

    End Sub

    Private Sub DataCombo1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo1.SelectionChangeCommitted
        If DataCombo1.SelectedValue Is Nothing Then Exit Sub

        ' The id is stored before the reloads because CaricaCBLSede and CaricaCBLSedeAmm read
        ' C_Progetto when building their WHERE clauses.
        C_Progetto = DataCombo1.SelectedValue
        DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)

        CaricaCBLSede()
        CaricaCBLSedeAmm()
        CaricaCBValute(DCValute)
        DCValute.Refresh()

    End Sub

    Private Sub DataCombo1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress
        If Asc(e.KeyChar) = 13 Then
            ' Enter repeats the three reloads done on commit, but only when IsNt(C_Progetto) is
            ' False.
            If IsNt(C_Progetto) = False Then
                CaricaCBLSede()
                CaricaCBLSedeAmm()
                CaricaCBValute(DCValute)
            End If

        End If

    End Sub

    Private Sub DataCombo2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo2.KeyUp
        ' A plain Delete clears the competence seat id without reloading the dependent lists.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then C_SedeComp = 0
    End Sub

    Private Sub DataInizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataInizio.Enter
        With DataInizio
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DataInizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataInizio.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim DataValida As Boolean
        If KeyAscii = 13 Then

            If IsNt(DataInizio.Text) Then

            Else
                Val_Data = DataInizio.Text
                ' Formatta_data receives both Val_Data and DataValida, and both are read
                ' afterwards: DataValida picks the branch and Val_Data is written back into the
                ' box.
                Formatta_data(Val_Data, DataValida)
                If Not DataValida Then
                    DataInizio.Text = ""
                    Val_Data = ""
                Else

                    DataInizio.Text = Val_Data
                    ' DateSerial normalises an overflowing day, so the last day of a month rolls
                    ' to the first day of the next month, and the last day of the year rolls into
                    ' the next year.
                    Val_Data = DateSerial(Year(DataInizio.Text), Month(DataInizio.Text), Day(DataInizio.Text) + 1)

                    ' Focus moves to DataFine only after a valid start date.
                    DataFine.Focus()

                End If
            End If
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub DataFine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataFine.Enter
        With DataFine
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Datafine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataFine.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim DataValida As Boolean
        If KeyAscii = 13 Then

            ' An empty end date clears the box and moves focus nowhere.
            If IsNt(DataFine.Text) Then
                DataFine.Text = ""
                On Error Resume Next
            Else
                Val_Data = DataFine.Text
                Formatta_data(Val_Data, DataValida)
                If Not DataValida Then
                    DataFine.Text = ""
                    Val_Data = ""
                Else

                    DataFine.Text = Val_Data
                    ' The same next-day shift is used as for the start date, so 28 February in a
                    ' non-leap year becomes 1 March.
                    Val_Data = DateSerial(Year(DataFine.Text), Month(DataFine.Text), Day(DataFine.Text) + 1)

                End If
            End If

        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub DataSedeAmm_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataSedeAmm.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then C_SedeAmm = 0
    End Sub

    Private Sub DataSedeAmm_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataSedeAmm.SelectionChangeCommitted
        If DataSedeAmm.SelectedValue Is Nothing Then Exit Sub
        C_SedeAmm = DataSedeAmm.SelectedValue
        DataSedeAmm.Text = DataSedeAmm.GetItemText(DataSedeAmm.SelectedItem)

        ' After the item text is taken, the box text is re-read from elencosedi by id, so the box
        ' shows the stored city for C_SedeAmm.
        If IsNt(C_SedeAmm) = False Then DataSedeAmm.Text = CaricaValore("elencosedi", "città", "idSede", C_SedeAmm)
    End Sub

    Private Sub DataSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataSedeAmm.Enter
        ' On entry the text is reset from C_SedeAmm, which discards any typed text that was not
        ' committed.
        DataSedeAmm.Text = CaricaValore("elencosedi", "città", "idSede", C_SedeAmm)
        With Me.DataSedeAmm
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DataSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataSedeAmm.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            If IsNt(C_SedeAmm) = False Then DataSedeAmm.Text = CaricaValore("elencosedi", "città", "idSede", C_SedeAmm)
        End If
    End Sub

    Private Sub DCValute_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCValute.SelectionChangeCommitted
        If DCValute.SelectedValue Is Nothing Then Exit Sub
        ' DCValute's value member is IdValuta, so this takes a currency id from the ledger query.
        C_Valuta = DCValute.SelectedValue
        DCValute.Text = DCValute.GetItemText(DCValute.SelectedItem)
    End Sub

    Private Sub DCValute_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCValute.Enter
        With Me.DCValute
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DCValute_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCValute.KeyUp
        ' A plain Delete clears only the currency id and does not trigger a reload.
        If eventArgs.Shift = 0 And eventArgs.KeyCode = System.Windows.Forms.Keys.Delete Then C_Valuta = 0
    End Sub

    Private Sub Europrelievi_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Europrelievi.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            If IsNumeric(Europrelievi.Text) Then
                Dim vp As String = Europrelievi.Text
                ' ControllaVirgola receives the text before FormatNumber. FormatNumber then
                ' renders it with two decimals in the current culture, and non-numeric input
                ' becomes zero with two decimals.
                ControllaVirgola(vp)
                Europrelievi.Text = FormatNumber(vp, 2)
            Else
                Europrelievi.Text = FormatNumber(0, 2)
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Lists the administrative seats that occur in the ledger, joined to ElencoSedi on IdSedeAmm
    ''' and grouped so each seat appears once. The list is narrowed by competence seat and by
    ''' project when those ids are set.
    ''' </summary>
    Private Sub CaricaCBLSedeAmm()

        sql = "SELECT  "
        sql = sql & vbCrLf & " eee.Idsede, "
        sql = sql & vbCrLf & " città "
        sql = sql & vbCrLf & " FROM " & NomeContabilità & "  AS P"
        sql = sql & vbCrLf & " inner JOIN ElencoSedi AS EEE ON P.IdSedeAmm = EEE.IdSede "
        If IsNt(C_SedeComp) = False Then
            sql = sql & vbCrLf & " WHERE p.idsedecompetenza = " & C_SedeComp
        End If

        If IsNt(C_Progetto) = False Then
            ' InStr picks AND or WHERE depending on whether the seat filter already added a WHERE.
            ' For example, C_SedeComp 3 and C_Progetto 7 yield WHERE p.idsedecompetenza = 3 and
            ' p.idprogettorendiconto=7.
            If InStr(1, sql, "WHERE") Then
                sql = sql & vbCrLf & " and "
            Else
                sql = sql & vbCrLf & " WHERE "
            End If
            sql = sql & vbCrLf & "  p.idprogettorendiconto=" & C_Progetto
        End If
        sql = sql & vbCrLf & " group by  "
        sql = sql & vbCrLf & " eee.Idsede, "
        sql = sql & vbCrLf & " città "
        sql = sql & vbCrLf & " ORDER BY città"
        CaricaCB(DataSedeAmm, sql, "Città", "idsede")

        On Error Resume Next

        On Error Resume Next
        ' After the reload, the text is restored from the stored id so the box keeps showing the
        ' current administrative seat.
        DataSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

    End Sub

    Private Sub Text1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then

        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Lists the competence seats that occur in the ledger through IdSedecompetenza, grouped to one
    ''' row per seat and narrowed only by project.
    ''' </summary>
    Private Sub CaricaCBLSede()

        sql = "SELECT  "
        sql = sql & vbCrLf & " eee.Idsede, "
        sql = sql & vbCrLf & " città "
        sql = sql & vbCrLf & " FROM " & NomeContabilità & "  AS P"
        sql = sql & vbCrLf & " inner JOIN ElencoSedi AS EEE ON P.IdSedecompetenza = EEE.IdSede "
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " Where p.idprogettorendiconto=" & C_Progetto
        End If
        sql = sql & vbCrLf & " group by  "
        sql = sql & vbCrLf & " eee.Idsede, "
        sql = sql & vbCrLf & " città "
        sql = sql & vbCrLf & " ORDER BY città"
        CaricaCB(DataCombo2, sql, "Città", "idsede")

        On Error Resume Next

        On Error Resume Next
        ' After the reload, the text is restored from C_SedeComp so the current competence seat
        ' stays visible.
        DataCombo2.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeComp)

    End Sub

    Private Sub Command18_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command18.Click
        ' Id_conto is reset to 0 before closing, and the close then triggers FormClosed and
        ' Back_Form.
        Id_conto = 0
        Me.Close()
    End Sub

End Class
