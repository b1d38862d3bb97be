' Collects a posting's project, sites, currency, accounts and contact from drop-down lists into
' shared module-level values, then posts them through FPAggiorna_Lgg when FPCommand1 is clicked.
' Load resets the project and both sites, fills the lists and calls FPAzzera. Each committed list
' choice overwrites one shared value. The click checks the date and the required values before
' posting. Load does not reset the currency, the accounts or the contact, so a list left untouched
' keeps whatever value those shared variables already held.
Partial Friend Class I_PD_Fondi
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opened by I_PD.Button1. Translates the captions, resets the values the postings read and
    ''' fills the lists of the "Project Subscription" tab.
    ''' </summary>
    Private Sub I_PD_Fondi_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A query that fails here is skipped, so the remaining lists still get filled.
        On Error Resume Next
        I_PD_Variabili.TraduciFormI_PD_Fondi()
        IdSedeGlobal()
        PD_ProgR = 0
        PD_SedeCom = 0
        PD_SedeAmm = 0
        ' A site id of 1 or less leaves PD_SedeAmm at 0. For example, site 3 presets it to 3.
        If Id_SedeGlobale > 1 Then PD_SedeAmm = Id_SedeGlobale

        CaricaCB(FPDcProgetto, "Select id,titolobreve FROM progetti where (chiuso=0 or chiuso is null) order by titolobreve", "TitoloBreve", "id")
        CaricaCB(FPComboSede, "Select * FROM elencosedi order by città", "Città", "idsede")
        CaricaCB(FPDCSedeAmm, "Select * FROM elencosedi order by città", "Città", "idsede")
        CaricaCB(FPDcValuta, StringaCaricaValute(Id_SedeGlobale), "descrizione", "id")
        ' Both account lists use this one query, so FPDCData1 and FPDcData3 offer the same
        ' accounts.
        sql = "SELECT Idconto, NomeConto + ' ' + ContoReport as NomeConto FROM conti ORDER BY NomeConto + ' ' + ContoReport"
        CaricaCB(FPDCData1, sql, "NomeConto", "idconto")
        CaricaCB(FPDcData3, sql, "NomeConto", "idconto")
        CaricaCB(FPDCData2, "SELECT IdContatto, NomeSocietà + ' ' + Badge as NomeSocieta FROM contatti ORDER BY NomeSocietà + ' ' + Badge", "NomeSocieta", "IdContatto")
        FPAzzera()
    End Sub

    Private Sub I_PD_Fondi_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Back_Form()
    End Sub

    ''' <summary>Each list of the tab sets the value that FPAggiorna_Lgg posts.</summary>
    Private Sub FP_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles FPDcProgetto.SelectionChangeCommitted, FPComboSede.SelectionChangeCommitted, FPDCSedeAmm.SelectionChangeCommitted, FPDcValuta.SelectionChangeCommitted, FPDCData1.SelectionChangeCommitted, FPDCData2.SelectionChangeCommitted, FPDcData3.SelectionChangeCommitted
        ' With nothing selected, the shared value keeps its previous content.
        If sender.SelectedValue Is Nothing Then Exit Sub
        Select Case sender.Name
            Case "FPDcProgetto"
                PD_ProgR = sender.SelectedValue
                ' Choosing a project also sets the competence site and shows its city. A later
                ' FPComboSede choice overrides it.
                PD_SedeCom = Sede_progetto(PD_ProgR)
                FPComboSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
            Case "FPComboSede" : PD_SedeCom = sender.SelectedValue
            Case "FPDCSedeAmm" : PD_SedeAmm = sender.SelectedValue
            Case "FPDcValuta" : PD_Val = sender.SelectedValue
            Case "FPDCData1" : PD_ContoCp = sender.SelectedValue
            Case "FPDCData2" : PD_ContattoD = sender.SelectedValue
            Case "FPDcData3" : PD_ContoD = sender.SelectedValue
        End Select
    End Sub

    Private Sub FPCommand1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FPCommand1.Click
        If Not IsDate(FPData.Text) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            FPData.Focus()
            Exit Sub
        End If
        ' Any missing value, or a non-numeric FPContratto, stops the click before anything is
        ' posted.
        If IsNt(PD_ProgR) Or IsNt(PD_ContoCp) Or IsNt(PD_ContoD) Or IsNt(PD_Val) Or Not IsNumeric(FPContratto.Text) Then
            MsgBox(S_NonCompleto)
            Exit Sub
        End If
        ' The same date is passed as both bounds and checked for the project and site.
        If Not ControllaDate(FPData.Text, FPData.Text, PD_ProgR, Id_SedeGlobale) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            FPData.Focus()
            Exit Sub
        End If
        PD_Descrizione = FPDescription.Text
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        FPAggiorna_Lgg()
        FPAzzera()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

End Class
