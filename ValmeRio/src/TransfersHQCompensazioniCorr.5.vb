' Handles loading and key entry for a form that posts transfer and compensation movements. On load
' it fills the project, site, account and exchange-difference combos from database queries. It
' then either prefills the fields from shared VariabiliComuni values or shows an existing
' movement. The amount boxes turn typed numbers into two-decimal text on Enter or Tab and pass the
' focus on in a fixed order: AmountInCurrency to NetTransferred, and DiffCambioCambiati to
' Bankcharges. The C_ fields hold the project, site and currency ids chosen during load.
Partial Friend Class TransfersHQCompensazioniCorr
    Inherits System.Windows.Forms.Form

    Public WithEvents Bankcharges As System.Windows.Forms.TextBox
    Public WithEvents ComboSede1 As System.Windows.Forms.ComboBox
    Public WithEvents DcDCambio As System.Windows.Forms.ComboBox
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Numerotransazione_D As System.Windows.Forms.TextBox
    Public WithEvents Numerotransazione_C As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Enter or Tab reformats the text and then moves the focus to Bankcharges even when the text
    ''' is not a number, so a non-numeric entry is left exactly as typed.
    ''' </summary>
    Private Sub DiffCambioCambiati_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles DiffCambioCambiati.KeyPress
        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNumeric(DiffCambioCambiati.Text) Then
                ' A numeric text for which IsNothing.IsNt holds becomes 0 formatted to two
                ' decimals; any other number goes through ControllaVirgola and is then formatted,
                ' so 3 shows as 3.00.
                If IsNothing.IsNt(DiffCambioCambiati.Text) Then
                    DiffCambioCambiati.Text = FormatNumber(0, 2)
                Else
                    ControllaVirgola(DiffCambioCambiati.Text)
                    DiffCambioCambiati.Text = FormatNumber(DiffCambioCambiati.Text, 2)
                End If
            End If

            Bankcharges.Focus()
        End If

        ' The key is written back unchanged and is marked handled only when its code is 0, so
        ' Enter and Tab still reach the control.
        eventArgs.KeyChar = Chr(KeyAscii)
        If (KeyAscii = 0) Then
            eventArgs.Handled = True
        End If
    End Sub


    Private Sub TransfersHQCompensazioniCorr_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' With On Error Resume Next in force, any failing query or lookup below is skipped and
        ' loading continues with the values already set.
        On Error Resume Next
        TraduciFormTransfersHQCompensazioniCorr()
        Carica_Conti()

        ' Both project combos list only projects that are not closed (chiuso 0 or null), ordered
        ' by short title, with id as the selected value.
        CaricaValoriControlli.CaricaCB(Me.DcProgetto1, "SELECT ID,titolobreve, Description, Type, Number,idsede From progetti  where chiuso=0 or chiuso is null  ORDER BY Titolobreve", "TitoloBreve", "id")
        CaricaValoriControlli.CaricaCB(Me.DcProgetto, "SELECT ID,titolobreve, Description, Type, Number,idsede From progetti  where chiuso=0 or chiuso is null  ORDER BY Titolobreve", "TitoloBreve", "id")

        On Error Resume Next

        On Error Resume Next

        ' All three group ids start at 0; only the third is then set, to the account linked to the
        ' transfers account.
        C_idgruppo1 = 0
        C_idgruppo2 = 0
        C_idgruppo3 = 0
        C_ContoTransfers = F_ContoTransfers()

        TblInput = "select * from Conti where IdConto = "
        TblInput = TblInput & C_ContoTransfers

        C_ContoTransitorio = F_ContoCompensazioni()
        C_idgruppo3 = Conto_Collegato(C_ContoTransfers)
        ' Combo7 shows the name of the compensation account, looked up by its id.
        Combo7.Text = CaricaValore("conti", "Nomeconto", "idconto", C_ContoTransitorio)
        C_SedeC = 0
        If IsNothing.IsNt(VariabiliComuni.C_SedeCompetenza) = False Then C_SedeC = VariabiliComuni.C_SedeCompetenza
        ' Without a shared project id, the project, the site and both currency ids fall back to 0,
        ' overriding the site competence read just above.
        If IsNothing.IsNt(VariabiliComuni.Id_Progetto) = False Then
            C_ProgettoRendiconto = VariabiliComuni.Id_Progetto
            ' The currency ids are taken from the selected entry, not from its text.
            C_ValutaSC = DataCombo1.SelectedValue
            C_ValutaC = DataCombo1.SelectedValue
        Else
            C_ProgettoRendiconto = 0
            C_SedeC = 0
            C_ValutaSC = 0
            C_ValutaC = 0

        End If
        On Error Resume Next
        ComboLingua.Visible = False

        ' The language is set before the second translation pass, so the labels follow the client
        ' language.
        ComboLingua.Text = Id_LinguaClient
        TraduciFormTransfersHQCompensazioniCorr()


        ' Both administrative-site combos and their labels are shown only when UsaSedeAmm returns
        ' true.
        If Funzioni.UsaSedeAmm() Then ComboSedeAmm.Visible = True : Label10.Visible = True Else ComboSedeAmm.Visible = False : Label10.Visible = False


        If Funzioni.UsaSedeAmm() Then ComboSedeAmm1.Visible = True : Label11.Visible = True Else ComboSedeAmm1.Visible = False : Label11.Visible = False


        C_Contatto = 0
        CaricaValoriControlli.CaricaCB(ComboSedeAmm1, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaValoriControlli.CaricaCB(ComboSede1, "Select * from elencosedi order by città", "Città", "idsede")

        CaricaValoriControlli.CaricaCB(ComboSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaValoriControlli.CaricaCB(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")
        If Funzioni.UsaSedeAmm() Then ComboSedeAmm.Visible = True : ComboSedeAmm1.Visible = True

        ComboSede.Text = "Seleziona"

        ' The exchange-difference list holds just the accounts whose ids the four Id_conto
        ' functions return, each named as NomeConto plus contoreport. The inner join drops any of
        ' them that has no matching gruppicoge row.
        TblInput = "select "
        TblInput = TblInput + " IdConto, "
        TblInput = TblInput + " NomeConto + ' ' +  contoreport as NomeConto,"
        TblInput = TblInput + " IdProgetto,"
        TblInput = TblInput + " IdGruppoCoge,"
        TblInput = TblInput + " conti.IDTipoConto, "
        TblInput = TblInput + " conti.idmastro,  "
        TblInput = TblInput + " gruppicoge.budgetitem"
        TblInput = TblInput + " from conti "
        TblInput = TblInput + " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
        TblInput = TblInput + " WHERE  "
        TblInput = TblInput + " ("
        TblInput = TblInput & " conti.idconto = " & Id_contoDiffCambioA()
        TblInput = TblInput + " or "
        TblInput = TblInput & " conti.idconto = " & Id_contoDiffCambioP()
        TblInput = TblInput + " or "
        TblInput = TblInput & " conti.idconto = " & Id_contoSpravvRischiCambioA()
        TblInput = TblInput + " or "
        TblInput = TblInput & " conti.idconto = " & Id_contoSpravvRischiCambioP()
        TblInput = TblInput + " )"
        TblInput = TblInput + " ORDER BY  NomeConto + ' ' +  contoreport "


        CaricaValoriControlli.CaricaCB(DcDCambio, TblInput, "NomeConto", "idconto")

        On Error Resume Next

        C_Contatto = 0
        ' Prefill runs only when i_partita_doppiaAmantiXls is loaded, a shared currency id is set
        ' and Replicate is true; otherwise the stored movement is displayed.
        If TreatForms.IsLd("i_partita_doppiaAmantiXls") And IsNothing.IsNt(VariabiliComuni.Id_Valuta) = False And VariabiliComuni.Replicate = True Then

            C_ProgettoRendiconto = VariabiliComuni.Id_Progetto
            ' The second project takes the first project's id when it has no value of its own.
            If IsNothing.IsNt(C_progetto_Crendiconto_C) Then C_progetto_Crendiconto_C = C_ProgettoRendiconto
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
            DcProgetto1.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Crendiconto_C)
            C_ValutaSC = VariabiliComuni.Id_Valuta
            DataCombo1.Text = CaricaValore("valute", "descrizione", "id", C_ValutaSC)
            C_SedeAmm = VariabiliComuni.Id_SedeAmm
            C_SedeC = VariabiliComuni.Id_SedeAmm
            ' Above 10000001 the site comes from the project itself: project 10000002 uses
            ' Sede_progetto, while 10000001 keeps the administrative site.
            If C_ProgettoRendiconto > 10000001 Then
                C_SedeC = Funzioni.Sede_progetto(C_ProgettoRendiconto)
            End If
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

            ' The shared site and currency ids are zeroed only after they have been copied into
            ' the C_ fields and the combos.
            VariabiliComuni.Id_SedeAmm = 0

            VariabiliComuni.Id_Valuta = 0
            Numerotransazione_S.Text = ""
            Numerotransazione_D.Text = ""
            Numerotransazione_D.Text = ""
            Numerotransazione_C.Text = ""

        Else
            VisualizzaMovimento()
            Visualizza_G()
            Me.Cursor = System.Windows.Forms.Cursors.Default
            ' Replicate is set false after an existing movement is shown, so the prefill condition
            ' above fails until it is set true again.
            VariabiliComuni.Replicate = False
        End If
    End Sub

    Private Sub AmountInCurrency_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AmountInCurrency.Enter
        With AmountInCurrency
            ' Selecting the whole text on entry lets new typing replace the old amount.
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Enter or Tab formats the amount to 2 decimals, keeps it as the amount changed that the save
    ''' posts (in euro it is also the net amount) and moves on to NetTransferred; a text that is no
    ''' number is selected whole and keeps the focus.
    ''' </summary>
    Private Sub AmountInCurrency_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles AmountInCurrency.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNumeric(AmountInCurrency.Text) Then
                Dim testoImporto As String = AmountInCurrency.Text
                ControllaVirgola(testoImporto)
                AmountInCurrency.Text = FormatNumber(testoImporto, 2)
                ' Adding 0 makes VB convert the formatted text to a number, which is what
                ' Importo_cambiato stores.
                Importo_cambiato = AmountInCurrency.Text + 0
                ' Only for currency id 1001 is the amount copied into NetTransferred; for any
                ' other currency that box keeps its previous value.
                If C_ValutaSC = 1001 Then NetTransferred.Text = AmountInCurrency.Text
                NetTransferred.Focus()
            Else
                With AmountInCurrency
                    .Select(0, Len(.Text))
                End With
                AmountInCurrency.Focus()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

End Class
