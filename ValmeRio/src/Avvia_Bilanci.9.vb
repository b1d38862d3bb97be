' Each button handler on this balance-launch form checks the period and filter fields, then calls
' a Stampa routine to prepare the report data, then opens an Access report from Percorso_db in
' preview. The handlers share values such as C_Sede, C_Stato, C_Progetto, C_Donor, Id_Area,
' Id_Valuta, Escluso and NomeContabilità, and they overwrite some of them. The order of steps
' inside each handler matters. Empty filters are set to 0 before the data routine runs. The report
' variant is then chosen from the first filter that IsNt does not report as empty, tested in a
' fixed order.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb
Imports Microsoft.Office.Interop.Access.AcView
Partial Friend Class Avvia_Bilanci
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Uses the currency chosen in DCValute to prepare data with StampaBilancioValPdCVerificaPro,
    ''' then previews one of five BilancioPdCVerifica reports.
    ''' </summary>
    Private Sub Command71_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command71.Click
        ' A missing start or end date stops the handler with the incomplete-data message and puts
        ' focus on the start date.
        If IsNothing.IsNt(DataInizio.Text) Or IsNothing.IsNt(DataFine.Text) Then
            MsgBox(S_NonCompleto)
            DataInizio.Focus()
            Exit Sub
        End If
        ' Because the tests are joined with And, the message appears only when stato, progetto and
        ' sede are all empty, so any one of them is enough to go on.
        If IsNothing.IsNt(C_Stato) And IsNothing.IsNt(C_Progetto) And IsNothing.IsNt(C_Sede) Then
            MsgBox(S_NonCompleto)
            DataInizio.Focus()
            Exit Sub
        End If

        ' A currency must be chosen before any data is prepared.
        If IsNothing.IsNt(Id_Valuta) Then
            MsgBox(S_NonCompleto)
            DataInizio.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(DataInizio.Text) Or IsNothing.IsNt(DataFine.Text) Then
            MsgBox(S_NonCompleto)
            DataInizio.Focus()
            Exit Sub
        End If
        ' Invalid dates only move the focus and show no message. Passing these checks means the
        ' CDate conversions in the data call receive parseable text.
        If Not IsDate(DataInizio.Text) Then
            DataInizio.Focus()
            Exit Sub
        End If
        If Not IsDate(DataFine.Text) Then
            DataFine.Focus()
            Exit Sub
        End If

        ' Empty filters become 0 so the data routine gets a number for each. C_Donor is passed as
        ' it is.
        If IsNothing.IsNt(C_Sede) Then
            C_Sede = 0
        End If
        If IsNothing.IsNt(C_Stato) Then
            C_Stato = 0
        End If
        If IsNothing.IsNt(C_Progetto) Then
            C_Progetto = 0
        End If
        ' Collapses the three-state checkbox to two states. For example, Indeterminate (2) becomes
        ' Unchecked (0), so the data routine only ever receives 0 or 1.
        If Check3.CheckState <> System.Windows.Forms.CheckState.Checked Then
            Check3.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        ' The wait cursor stays until the report has been opened.
        Me.Cursor = Cursors.WaitCursor
        StampaBilancioValPdCVerificaPro(CDate(DataInizio.Text), CDate(DataFine.Text), C_Progetto, DCValute.Text, C_Sede, Check3.CheckState, C_Stato, C_Donor, Check1.CheckState, -1, Check7.CheckState)

        ' Linked tables are refreshed after the data is prepared and before the report opens.
        CollegaTabelleLinked.RefreshLinks()
        ' The first non-empty filter picks the report, in the order sede, stato, donor, area. For
        ' example, with both a sede and a stato selected, the Hq report opens.
        If Not IsNothing.IsNt(C_Sede) Then
            AccessReport(Percorso_db, "BilancioPdCVerificaHq", acViewPreview)
        ElseIf Not IsNothing.IsNt(C_Stato) Then
            AccessReport(Percorso_db, "BilancioPdCVerificaSt", acViewPreview)
        ElseIf Not IsNothing.IsNt(C_Donor) Then
            AccessReport(Percorso_db, "BilancioPdCVerificaDo", acViewPreview)
        ElseIf Not IsNothing.IsNt(Id_Area) Then
            AccessReport(Percorso_db, "BilancioPdCVerificaIA", acViewPreview)
        Else
            AccessReport(Percorso_db, "BilancioPdCVerifica", acViewPreview)
        End If

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Skips the filter and currency checks. It prepares data with project 0 and the fixed currency
    ''' "Euro", then previews a BilancioValutaBis report.
    ''' </summary>
    Private Sub Command73_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command73.Click
        If IsNothing.IsNt(DataInizio.Text) Or IsNothing.IsNt(DataFine.Text) Then
            MsgBox(S_NonCompleto)
            DataInizio.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(DataInizio.Text) Or IsNothing.IsNt(DataFine.Text) Then
            MsgBox(S_NonCompleto)
            DataInizio.Focus()
            Exit Sub
        End If
        If Not IsDate(DataInizio.Text) Then
            DataInizio.Focus()
            Exit Sub
        End If
        If Not IsDate(DataFine.Text) Then
            DataFine.Focus()
            Exit Sub
        End If
        StampaBilancioVerificaPr(CDate(DataInizio.Text), CDate(DataFine.Text), 0, "Euro")
        ' Uses the same sede, stato, donor, area priority as the other verification reports.
        If Not IsNothing.IsNt(C_Sede) Then
            AccessReport(Percorso_db, "BilancioValutaBisHq", acViewPreview)
        ElseIf Not IsNothing.IsNt(C_Stato) Then
            AccessReport(Percorso_db, "BilancioValutaBisSt", acViewPreview)
        ElseIf Not IsNothing.IsNt(C_Donor) Then
            AccessReport(Percorso_db, "BilancioValutaBisDo", acViewPreview)
        ElseIf Not IsNothing.IsNt(Id_Area) Then
            AccessReport(Percorso_db, "BilancioValutaBisIA", acViewPreview)
        Else
            AccessReport(Percorso_db, "BilancioValutaBis", acViewPreview)
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Clears the selected currency and opens EstrazioneFlussi. The form is hidden rather than
    ''' closed, so its instance and field values remain.
    ''' </summary>
    Private Sub Command75_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command75.Click
        Id_Valuta = 0
        TreatForms.LoadForm("EstrazioneFlussi", True)
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Runs the same checks and report choice as Command71, but prepares data through
    ''' StampaBilancioValPdCVerifica.
    ''' </summary>
    Private Sub Command78_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command78.Click
        If IsNothing.IsNt(DataInizio.Text) Or IsNothing.IsNt(DataFine.Text) Then
            MsgBox(S_NonCompleto)
            DataInizio.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(C_Stato) And IsNothing.IsNt(C_Progetto) And IsNothing.IsNt(C_Sede) Then
            MsgBox(S_NonCompleto)
            DataInizio.Focus()
            Exit Sub
        End If

        If IsNothing.IsNt(Id_Valuta) Then
            MsgBox(S_NonCompleto)
            DataInizio.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(DataInizio.Text) Or IsNothing.IsNt(DataFine.Text) Then
            MsgBox(S_NonCompleto)
            DataInizio.Focus()
            Exit Sub
        End If
        If Not IsDate(DataInizio.Text) Then
            DataInizio.Focus()
            Exit Sub
        End If
        If Not IsDate(DataFine.Text) Then
            DataFine.Focus()
            Exit Sub
        End If

        If IsNothing.IsNt(C_Sede) Then
            C_Sede = 0
        End If
        If IsNothing.IsNt(C_Stato) Then
            C_Stato = 0
        End If
        If IsNothing.IsNt(C_Progetto) Then
            C_Progetto = 0
        End If
        If Check3.CheckState <> System.Windows.Forms.CheckState.Checked Then
            Check3.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        Me.Cursor = Cursors.WaitCursor
        StampaBilancioValPdCVerifica(CDate(DataInizio.Text), CDate(DataFine.Text), C_Progetto, DCValute.Text, C_Sede, Check3.CheckState, C_Stato, C_Donor, Check1.CheckState, -1, Check7.CheckState)

        CollegaTabelleLinked.RefreshLinks()
        If Not IsNothing.IsNt(C_Sede) Then
            AccessReport(Percorso_db, "BilancioPdCVerificaHq", acViewPreview)
        ElseIf Not IsNothing.IsNt(C_Stato) Then
            AccessReport(Percorso_db, "BilancioPdCVerificaSt", acViewPreview)
        ElseIf Not IsNothing.IsNt(C_Donor) Then
            AccessReport(Percorso_db, "BilancioPdCVerificaDo", acViewPreview)
        ElseIf Not IsNothing.IsNt(Id_Area) Then
            AccessReport(Percorso_db, "BilancioPdCVerificaIA", acViewPreview)
        Else
            AccessReport(Percorso_db, "BilancioPdCVerifica", acViewPreview)
        End If

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Prepares the MSC balance in the selected currency plus the sede movements, then previews a
    ''' BilancioMsc or sede comparison report.
    ''' </summary>
    Private Sub Command79_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command79.Click
        If IsNothing.IsNt(DataInizio.Text) Or IsNothing.IsNt(DataFine.Text) Then
            MsgBox(S_NonCompleto)
            DataInizio.Focus()
            Exit Sub
        End If
        ' The currency is tested before the filters, so a missing currency is reported first.
        If IsNothing.IsNt(Id_Valuta) Then
            MsgBox(S_NonCompleto)
            DataInizio.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(C_Stato) And IsNothing.IsNt(C_Progetto) And IsNothing.IsNt(C_Sede) Then
            MsgBox(S_NonCompleto)
            DataInizio.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(Id_Valuta) Then
            MsgBox(S_NonCompleto)
            DataInizio.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(DataInizio.Text) Or IsNothing.IsNt(DataFine.Text) Then
            MsgBox(S_NonCompleto)
            DataInizio.Focus()
            Exit Sub
        End If
        If Not IsDate(DataInizio.Text) Then
            DataInizio.Focus()
            Exit Sub
        End If
        If Not IsDate(DataFine.Text) Then
            DataFine.Focus()
            Exit Sub
        End If
        ' When an area is set, Id_Area is compared with what CaricaValore returns for
        ' AreaBilProgetti and IdAreaBil keyed on C_Progetto. A mismatch ends the handler with no
        ' message.
        If Not IsNothing.IsNt(Id_Area) Then
            Dim xId = Id_Area
            If xId <> CaricaValore("AreaBilProgetti", "IdAreaBil", "idprogetto", C_Progetto) Then Exit Sub
        End If
        If IsNothing.IsNt(C_Sede) Then
            C_Sede = 0
        End If
        If IsNothing.IsNt(C_Stato) Then
            C_Stato = 0
        End If
        If IsNothing.IsNt(C_Progetto) Then
            C_Progetto = 0
        End If
        If Check3.CheckState <> System.Windows.Forms.CheckState.Checked Then
            Check3.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        ' Two data routines run in order. The balance uses the selected currency, and the
        ' movements always use "Euro".
        StampaBilancioMSCInValuta(CDate(DataInizio.Text), CDate(DataFine.Text), C_Sede, DCValute.Text)
        StampaMovimentiSede(CDate(DataInizio.Text), CDate(DataFine.Text), "Euro")
        ' VB's And evaluates both sides. A sede combined with Escluso gives the Euro comparison
        ' report. A sede without Escluso, or no sede and no area, both lead to BilancioMscHqCurr.
        If Not IsNothing.IsNt(C_Sede) And Escluso = True Then
            AccessReport(Percorso_db, "BilancioSedeCompEuroHqCurr", acViewPreview)
        Else
            If Not IsNothing.IsNt(C_Sede) Then
                AccessReport(Percorso_db, "BilancioMscHqCurr", acViewPreview)
            ElseIf Not IsNothing.IsNt(Id_Area) Then
                AccessReport(Percorso_db, "BilancioMscIA", acViewPreview)
            Else
                AccessReport(Percorso_db, "BilancioMscHqCurr", acViewPreview)
            End If
        End If
        Me.Cursor = Cursors.Default
        ' Leaves the ledger name as "Partitadoppia" once the report is open.
        NomeContabilità = "Partitadoppia"
    End Sub

    ''' <summary>
    ''' Prepares the sede balance in the selected currency and the sede movements in Euro, then
    ''' previews a BilancioSedeCompValutaBis report.
    ''' </summary>
    Private Sub Command80_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command80.Click
        If IsNothing.IsNt(DataInizio.Text) Or IsNothing.IsNt(DataFine.Text) Then
            MsgBox(S_NonCompleto)
            DataInizio.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(C_Stato) And IsNothing.IsNt(C_Progetto) And IsNothing.IsNt(C_Sede) Then
            MsgBox(S_NonCompleto)
            DataInizio.Focus()
            Exit Sub
        End If

        If IsNothing.IsNt(Id_Valuta) Then
            MsgBox(S_NonCompleto)
            DataInizio.Focus()
            Exit Sub
        End If
        If Not IsDate(DataInizio.Text) Then
            DataInizio.Focus()
            Exit Sub
        End If
        If Not IsDate(DataFine.Text) Then
            DataFine.Focus()
            Exit Sub
        End If

        If IsNothing.IsNt(C_Sede) Then
            C_Sede = 0
        End If
        If IsNothing.IsNt(C_Stato) Then
            C_Stato = 0
        End If
        If IsNothing.IsNt(C_Progetto) Then
            C_Progetto = 0
        End If
        If Check3.CheckState <> System.Windows.Forms.CheckState.Checked Then
            Check3.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        ' The ledger name is set from Escluso before the data routines run. It is reset at the
        ' end, so "PN_loco" is in effect only during this handler.
        If Escluso Then
            NomeContabilità = "PN_loco"
        Else
            NomeContabilità = "Partitadoppia"
        End If
        StampaBilancioSedeInValuta(CDate(DataInizio.Text), CDate(DataFine.Text), C_Sede, DCValute.Text)
        StampaMovimentiSede(CDate(DataInizio.Text), CDate(DataFine.Text), "Euro")
        ' C_Coord is tested after sede and opens the same Hq report.
        If Not IsNothing.IsNt(C_Sede) Then
            AccessReport(Percorso_db, "BilancioSedeCompValutaBisHq", acViewPreview)
        ElseIf Not IsNothing.IsNt(C_Coord) Then
            AccessReport(Percorso_db, "BilancioSedeCompValutaBisHq", acViewPreview)
        ElseIf Not IsNothing.IsNt(Id_Area) Then
            AccessReport(Percorso_db, "BilancioSedeCompValutaBisIA", acViewPreview)
        Else
            AccessReport(Percorso_db, "BilancioSedeCompValutaBis", acViewPreview)
        End If
        Me.Cursor = Cursors.Default
        NomeContabilità = "Partitadoppia"
    End Sub

    ''' <summary>
    ''' Skips the filter and currency checks and does not zero C_Stato. It prepares data with
    ''' StampaBilancioPdCVerificaNew in "Euro", then previews the Bilancio2018 report family.
    ''' </summary>
    Private Sub Command81_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command81.Click
        If IsNothing.IsNt(DataInizio.Text) Or IsNothing.IsNt(DataFine.Text) Then
            MsgBox(S_NonCompleto)
            DataInizio.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(DataInizio.Text) Or IsNothing.IsNt(DataFine.Text) Then
            MsgBox(S_NonCompleto)
            DataInizio.Focus()
            Exit Sub
        End If
        If Not IsDate(DataInizio.Text) Then
            DataInizio.Focus()
            Exit Sub
        End If
        If Not IsDate(DataFine.Text) Then
            DataFine.Focus()
            Exit Sub
        End If

        If IsNothing.IsNt(C_Sede) Then
            C_Sede = 0
        End If
        If IsNothing.IsNt(C_Progetto) Then
            C_Progetto = 0
        End If
        If Check3.CheckState <> System.Windows.Forms.CheckState.Checked Then
            Check3.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        Me.Cursor = Cursors.WaitCursor
        ' Check states are passed in the same positions as in the other verification handlers,
        ' with Check3 already limited to Checked or Unchecked.
        StampaBilancioPdCVerificaNew(CDate(DataInizio.Text), CDate(DataFine.Text), C_Progetto, "Euro", C_Sede, Check3.CheckState, C_Stato, C_Donor, Check1.CheckState, -1, Check7.CheckState)

        CollegaTabelleLinked.RefreshLinks()
        ' Report priority is sede, then stato, donor, area, and finally the general
        ' Bilancio2018PdCVerifica.
        If Not IsNothing.IsNt(C_Sede) Then
            AccessReport(Percorso_db, "Bilancio2018PdCVerificaHq", acViewPreview)
        ElseIf Not IsNothing.IsNt(C_Stato) Then
            AccessReport(Percorso_db, "Bilancio2018PdCVerificaSt", acViewPreview)
        ElseIf Not IsNothing.IsNt(C_Donor) Then
            AccessReport(Percorso_db, "Bilancio2018PdCVerificaDo", acViewPreview)
        ElseIf Not IsNothing.IsNt(Id_Area) Then
            AccessReport(Percorso_db, "Bilancio2018PdCVerificaIA", acViewPreview)
        Else
            AccessReport(Percorso_db, "Bilancio2018PdCVerifica", acViewPreview)
        End If

        Me.Cursor = Cursors.Default
    End Sub


End Class
