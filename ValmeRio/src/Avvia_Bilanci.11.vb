' Prepares a form for launching balance reports, and keeps shared selection variables in step with
' its lookup combos. On load it fills the combos for projects, offices, coordinating offices,
' balance areas, states, donors and currencies. It also rebuilds two SQL views that total
' double-entry movements per office for the fiscal year, and shows each office with a positive
' total in DataGrid1. The combo handlers write the chosen ids into C_Progetto, C_Sede and Id_Area,
' and Delete clears the id and the text. ComContab3 and the Ripeti-gated activation check both
' depend on the AB_Bilancio permission flag.
Option Strict Off
Option Explicit On

Partial Friend Class Avvia_Bilanci
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' F8 without Shift reloads the project list filtered by the typed text. Delete without Shift
    ''' clears the chosen project and hides Label12 and CheckBox1.
    ''' </summary>
    Private Sub DataProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataProgetto.KeyUp
        Select Case eventArgs.KeyCode
            Case System.Windows.Forms.Keys.F8
                If eventArgs.Shift Then Exit Sub
                sql = "Select id,titolobreve from progetti"
                ' The base query has no "where", so InStr returns 0 and control always jumps to
                ' PROVADIDATA2 after appending " where ". The " and " line runs only if the base
                ' query contains "where".
                If InStr(1, sql, "where") <> 0 Then
                Else
                    sql = sql & vbCrLf & " where "
                    GoTo PROVADIDATA2
                End If

                sql = sql & vbCrLf & " and "
PROVADIDATA2:
                ' The typed text passes through Controlla_Likestringa and is wrapped in % on both
                ' sides. Typing "acqua" therefore lists every title that contains "acqua"
                ' anywhere.
                sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(DataProgetto.Text) & "%' "

                sql = sql & vbCrLf & "  order by titolobreve"

                CaricaCB(DataProgetto, sql, "TitoloBreve", "id")
                ' From here on, runtime errors are skipped. The text returns to the title of the
                ' current C_Progetto and is fully selected, so new typing replaces it.
                On Error Resume Next
                DataProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
                With DataProgetto
                    .Select(0, Len(.Text))
                End With
            Case System.Windows.Forms.Keys.Delete
                If eventArgs.Shift Then Exit Sub

                C_Progetto = 0
                Label12.Visible = False
                CheckBox1.Visible = False
                DataProgetto.Text = ""
        End Select
    End Sub

    Private Sub DataSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataSede.SelectionChangeCommitted
        ' Without a selected value the handler exits and the previous C_Sede is kept.
        If DataSede.SelectedValue Is Nothing Then Exit Sub
        C_Sede = Me.DataSede.SelectedValue
        DataSede.Text = DataSede.GetItemText(DataSede.SelectedItem)

        If IsNt(C_Sede) = False Then
            Me.Command73.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Sets C_Coord to 0 when IsNt reports it. Lists each main office referenced by AreeGeografiche
    ''' once, because the GROUP BY merges repeats across areas. Then shows the city of the current
    ''' C_Coord.
    ''' </summary>
    Private Sub CaricaCoord()
        Dim Risposta As Boolean
        Risposta = IsNt(C_Coord)
        If Risposta = True Then C_Coord = 0

        sql = "SELECT  "
        sql = sql & vbCrLf & " IdSedePrincipale, "
        sql = sql & vbCrLf & " ES.città "
        sql = sql & vbCrLf & " From AreeGeografiche  AG Inner Join elencosedi ES on ag.IdSedePrincipale = Es.idSede "
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " IdSedePrincipale, "
        sql = sql & vbCrLf & " ES.città "
        sql = sql & vbCrLf & " ORDER BY Es.città"
        CaricaCB(DCCoord, sql, "città", "IdSedePrincipale")
        DCCoord.Text = CaricaValore("elencosedi", "città", "idsede", C_Coord)
    End Sub
    ''' <summary>
    ''' Sets C_Sede and C_Progetto to 0 when IsNt reports them, fills the office combo by city, then
    ''' shows the names stored for both ids.
    ''' </summary>
    Private Sub CaricaSedi()
        Dim Risposta As Boolean
        Risposta = IsNt(C_Sede)
        If Risposta = True Then C_Sede = 0
        Risposta = IsNt(C_Progetto)
        If Risposta = True Then C_Progetto = 0

        sql = "SELECT  "
        sql = sql & vbCrLf & " Idsede, "
        sql = sql & vbCrLf & " città "
        sql = sql & vbCrLf & " From elencosedi "
        sql = sql & vbCrLf & " ORDER BY città"
        CaricaCB(DataSede, sql, "Città", "idsede")

        ' Errors from the two lookups are ignored, so a missing id leaves the text as it was or
        ' empty.
        On Error Resume Next
        Me.DataProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
        Me.DataSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)

    End Sub

    ''' <summary>
    ''' On entry both ids are normalized the same way as in CaricaSedi. The office combo is enabled
    ''' when IsNt returns False for C_Progetto. The stored city is then preselected for overwrite.
    ''' </summary>
    Private Sub DataSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataSede.Enter
        Dim Risposta As Boolean

        Risposta = IsNt(C_Progetto)
        If Risposta = True Then C_Progetto = 0

        Risposta = IsNt(C_Sede)
        If Risposta = True Then C_Sede = 0

        Risposta = IsNt(C_Progetto)
        If Risposta = False Then
            ' &H80000005 is the OLE system-colour code for the window background.
            DataSede.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
            DataSede.Enabled = True
        End If
        DataSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)

        With DataSede

            .Select(0, Len(DataSede.Text))
        End With
    End Sub

    Private Sub DataSede_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataSede.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Enter (13) is marked handled so the key is not processed further. Focus moves on only
        ' when IsNt returns False for C_Sede.
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNt(C_Sede) = False Then
                DataSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
                Me.Command73.Focus()
            End If
        End If

    End Sub

    Private Sub DataSede_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataSede.KeyUp
        ' With Option Strict Off, Shift = 0 is true when Shift is not held. So only a plain Delete
        ' clears the office.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
            C_Sede = 0
            DataSede.Text = ""
        End If
    End Sub

    Private Sub DcAreaBil_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcAreaBil.SelectionChangeCommitted

        If DcAreaBil.SelectedValue Is Nothing Then Exit Sub
        ' Id_Area takes the combo value; an empty selection leaves it unchanged.
        Id_Area = Me.DcAreaBil.SelectedValue
        DcAreaBil.Text = DcAreaBil.GetItemText(DcAreaBil.SelectedItem)

    End Sub

    Private Sub DcAreaBil_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcAreaBil.Enter
        Dim Risposta As Boolean

        ' Errors are skipped, so a failed lookup leaves the text empty rather than stopping the
        ' handler.
        On Error Resume Next
        DcAreaBil.Text = ""

        Risposta = IsNt(Id_Area)

        If Risposta = False Then
            DcAreaBil.Text = CaricaValore("AreeBilanci", "Descrizione", "IdAreaBil", Id_Area)
        End If
        With DcAreaBil

            .Select(0, Len(DcAreaBil.Text))
        End With


    End Sub

    Private Sub DcAreaBil_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcAreaBil.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
            Id_Area = 0
            DcAreaBil.Text = ""
        End If
    End Sub


    Private Sub DCDonor_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCDonor.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
            C_Donor = ""
            DCDonor.Text = ""
        End If
    End Sub

    Private Sub DCStato_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCStato.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
            C_Stato = 0
            DCStato.Text = ""
        End If
    End Sub


    Private Sub CaricaAreeBilanci()
        ' Only areas with id 1 to 3 are offered, in id order.
        CaricaCB(DcAreaBil, "Select IdAreaBil, descrizione from AreeBilanci where IdAreaBil between 1 and 3 order by IdAreaBil", "Descrizione", "IdAreaBil")
        On Error Resume Next
    End Sub
    Private Sub Avvia_Bilanci_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Ripeti limits the permission check to one activation after it is set. Without
        ' AB_Bilancio the user is told and the form closes.
        If Ripeti = True Then
            Ripeti = False
            If AB_Bilancio = False Then
                MsgBox(S_NonAutorizzato)
                Me.Close()
                Exit Sub
            End If
            DataInizio.Focus()
        End If

    End Sub

    ''' <summary>
    ''' The load resets the selection variables, rebuilds the office-balance views and grid, then
    ''' fills every lookup combo. Most steps run under On Error Resume Next, so a failing statement
    ''' is skipped and the next one runs.
    ''' </summary>
    Private Sub Avvia_Bilanci_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        On Error Resume Next
        DataFat = True

        AggiornaDateTime()

        NomeContabilità = "Partitadoppia"
        TraduciFormAvvia_Bilanci()

        Label12.Visible = False
        CheckBox1.Visible = False

        CreaTabellaBilanci()

        On Error Resume Next
        Label5.Visible = False

        Escluso = False

        C_Progetto = 0
        NomeContabilità = "Partitadoppia"
        C_Sede = 0
        C_Stato = 0
        C_Donor = 0
        Id_Area = 0
        On Error Resume Next
        Dim annoap As Integer

        ' The view covers the calendar year of F_DataEsercizio, from 1 January to 31 December of
        ' that year, with both bounds at midnight.
        annoap = Year(F_DataEsercizio)

        AggiornaDateTime()

        ' The old view is dropped before it is recreated. If it does not exist, the error is
        ' skipped.
        sql = "DROP view ControllaSedi "

        cn.Execute(sql)

        ' Totals deposits minus withdrawals per office and balance-order row for that year. In SQL
        ' Server, TOP (100) PERCENT lets ORDER BY appear inside a view definition.
        sql = "Create view ControllaSedi AS ("
        sql = sql & vbCrLf & " SELECT     TOP (100) PERCENT "
        sql = sql & vbCrLf & " SUM(P.EuroDepositi - P.EuroPrelievi) AS Euro, "
        sql = sql & vbCrLf & " P.IdSedeCompetenza, OrdineBilancio.Ordine, "
        sql = sql & vbCrLf & " elencosedi.Città"

        sql = sql & vbCrLf & " FROM  PartitaDoppia P "
        sql = sql & vbCrLf & "       INNER JOIN  conti ON P.IDConto = conti.IdConto "
        sql = sql & vbCrLf & "       INNER JOIN  OrdineBilancio ON conti.IdMastro = OrdineBilancio.IDMacroContiCoge "
        sql = sql & vbCrLf & "       INNER JOIN  elencosedi ON P.IdSedeCompetenza = elencosedi.IdSede"
        sql = sql & vbCrLf & " WHERE     (P.DataTransazione BETWEEN CONVERT(DATETIME, '" & annoap & "-01-01 00:00:00', 102) AND CONVERT(DATETIME, '" & annoap & "-12-31 00:00:00', 102))"

        sql = sql & vbCrLf & " GROUP BY P.IdSedeCompetenza, OrdineBilancio.Ordine, elencosedi.Città"
        sql = sql & vbCrLf & " ORDER BY P.IdSedeCompetenza"
        sql = sql & vbCrLf & " )"


        cn.Execute(sql)


        ' Groups by city and amount and keeps only positive amounts. An office with several Ordine
        ' rows therefore appears once per distinct positive amount.
        sql = "Create view VisualizzaSedi AS ("
        sql = sql & vbCrLf & " SELECT     TOP (100) PERCENT "
        sql = sql & vbCrLf & " Città"
        sql = sql & vbCrLf & ", Euro "
        sql = sql & vbCrLf & " FROM    ControllaSedi"

        sql = sql & vbCrLf & " GROUP BY Città, Euro"
        sql = sql & vbCrLf & " Having Euro > 0"
        sql = sql & vbCrLf & " )"

        cn.Execute(sql)


        ' Amounts are cast to two decimals. The query text is kept in StringaExportDataGrid1.
        sql = "Select Città, Cast(euro as Decimal(18,2)) as Euro from VisualizzaSedi order by Città"
        Apri_Cs()
        If Not cs Is Nothing Then
            Dim dt As DataTable = New DataTable
            Command = cs.CreateCommand()

            Command.CommandText = sql
            StringaExportDataGrid1 = Command.CommandText

            dt.Clear()
            dt.Load(Command.ExecuteReader())

            Command.Dispose()
            DataGrid1.InitializeLifetimeService()
            ' Each column header is replaced with an auto-filter header cell. The columns follow
            ' the query order: 0 is the city and 1 is the amount.
            Dim bs As New BindingSource(dt, vbNullString)
            DataGrid1.ReadOnly = False
            DataGrid1.DataSource = bs
            If Not DataGrid1.DataSource Is Nothing Then
                For Each dc As DataGridViewColumn In DataGrid1.Columns
                    dc.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(dc.HeaderCell)
                    dc.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
                Next
            End If
            DataGrid1.RowTemplate.Height = 19
            Cs_close(cs, Command)

            ' The grid is set read-only only after binding and header replacement.
            DataGrid1.ReadOnly = True


            DataGrid1.Columns(0).Width = 200
            DataGrid1.Columns(1).Width = 100
            DataGrid1.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid1.Columns(1).DefaultCellStyle.Format = "#,##0.00"

        End If

        CaricaCB(DataProgetto, "SELECT ID, titolobreve From progetti ORDER BY titolobreve", "TitoloBreve", "id")

        On Error Resume Next
        ' The ids are reset again before the loaders run, so each combo starts with no stored
        ' selection.
        C_Progetto = 0
        C_Sede = 0
        Id_Area = 0
        C_Donor = ""
        C_Stato = 0
        IsoValuta = "Euro"


        On Error Resume Next
        CaricaDcProgetti()
        CaricaSedi()
        CaricaCoord()

        CaricaDcStati()
        CaricaDCDonor()

        CaricaDcValute()

        CaricaAreeBilanci()
        NomeContabilità = "Partitadoppia"

    End Sub

    ''' <summary>
    ''' Without AB_Bilancio the user is told and nothing opens. Otherwise Id_Valuta is reset and the
    ''' Avvio_Bilanci form is loaded. This form is hidden, not closed, so its selections remain in
    ''' memory.
    ''' </summary>
    Private Sub ComContab3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComContab3.Click


        If AB_Bilancio = False Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If

        Id_Valuta = 0
        LoadForm("Avvio_Bilanci", True)

        Me.Hide()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub


End Class
