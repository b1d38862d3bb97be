' Sets up a transfer form: it formats the exchange-difference amount when Enter or Tab is pressed,
' and on load fills the project, currency, office and account combos. Load reads shared values
' such as Id_Progetto, Id_Valuta, Id_SedeAmm and Replicate, copies them into the C_ selection
' fields and shows the matching texts. It then clears the one-shot inputs so a later load starts
' fresh. Most of Load runs under On Error Resume Next, so a failed lookup leaves its control
' unchanged and loading continues.
Partial Public Class TransfersProjToOng
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
#End Region 
    ''' <summary>
    ''' Only Enter (13) and Tab (9) are acted on. They are marked handled so the key goes no
    ''' further, the text is normalised, and focus moves to Bankcharges. Other keys reach the box
    ''' unchanged.
    ''' </summary>
    Private Sub DiffCambioCambiati_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DiffCambioCambiati.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            ' Empty text becomes zero; other text that is not numeric is left untouched and focus still moves on.
            If IsNumeric(DiffCambioCambiati.Text) Or IsNothing.IsNt(DiffCambioCambiati.Text) Then
                If IsNothing.IsNt(DiffCambioCambiati.Text) Then
                    DiffCambioCambiati.Text = FormatNumber(0, 2)
                Else
                    Dim x As String = DiffCambioCambiati.Text
                    ' x goes through ControllaVirgola first, and the shown text is formatted from
                    ' x after that call with two decimals, so an entry of 12.5 is shown as 12.50
                    ' in the current locale's format.
                    Call ErrorHandling.ControllaVirgola(x)
                    DiffCambioCambiati.Text = FormatNumber(x, 2)
                End If
            End If
            Bankcharges.Focus()
        End If
    End Sub
    Private Sub TransfersProjToOng_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' From here on, a failing call skips to the next statement, so the form still opens with
        ' whatever did load.
        On Error Resume Next
        If IsNothing.IsNt(Sede_Passaggio) = True Then Sede_Passaggio = 0
        Call Carica_Conti()
        Call CaricaValoriControlli.CaricaCB(DcProgetto, "SELECT ID,titolobreve, Description, Type, Number,idsede From progetti  where chiuso=0 or chiuso is null  ORDER BY Titolobreve", "TitoloBreve", "id")
        Call CaricaValoriControlli.CaricaCBValute(DataCombo1)
        On Error Resume Next
        ' Carica_Conti runs a second time, now after the project and currency combos have been
        ' filled.
        Call Carica_Conti()

        Combo7.Text = CaricaValoriControlli.CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", Funzioni_leggi_conto_fornitori.F_ProgettiDebiti_V_Ong)
        Combo4.Text = CaricaValoriControlli.CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", Funzioni_leggi_conto_fornitori.F_ProgettiCreditiOng)

        ' With a preset project, both currency fields take whatever DataCombo1 selected once
        ' CaricaCBValute filled it. Without one, every selection field is reset to 0.
        If IsNothing.IsNt(Id_Progetto) = False Then
            C_ProgettoRendiconto = Id_Progetto
            C_ValutaSC = DataCombo1.SelectedValue
            C_ValutaC = DataCombo1.SelectedValue
            Call Visualizza_G()
        Else
            C_ProgettoRendiconto = 0
            C_SedeC = 0
            C_sede_1 = 0
            C_ValutaSC = 0
            C_ValutaC = 0
        End If
        ' An empty C_sede_1 falls back to the global office.
        If IsNothing.IsNt(C_sede_1) = True Then C_sede_1 = Id_SedeGlobale
        On Error Resume Next
        Call TraduciFormTransfersProjToOng()
        If IsNothing.IsNt(Funzioni_leggi_conto_fornitori.F_ProgettiCreditiOng) = True Then MsgBox(S_WarnAccNgosCredits)
        If IsNothing.IsNt(Funzioni_leggi_conto_fornitori.F_ProgettiDebiti_V_Ong) = True Then MsgBox(S_WarnAccDebitsToNgo)
        ' The second project field is fixed at 10000001 before its accounts are loaded by
        ' Carica_Conti_C.
        C_progetto_Crendiconto_C = 10000001
        Combo51.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_progetto_Crendiconto_C)
        Call Carica_Conti_C()
        ' The competence office defaults to the global office, and the administrative office
        ' defaults to the competence office.
        If IsNothing.IsNt(C_SedeCompetenza_C) = True Then C_SedeCompetenza_C = Id_SedeGlobale
        If IsNothing.IsNt(C_SedeAmm1) = True Then C_SedeAmm1 = C_SedeCompetenza_C
        ComboSede1.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza_C)
        ComboSedeAmm1.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm1)
        With Combo51
            .Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_progetto_Crendiconto_C)
        End With
        ' Visibility of each administrative-office combo and its label follows UsaSedeAmm.
        If UsaSedeAmm() = True Then
            ComboSedeAmm.Visible = True
            Label10.Visible = True
        Else
            ComboSedeAmm.Visible = False
            Label10.Visible = False
        End If
        If UsaSedeAmm() = True Then
            ComboSedeAmm1.Visible = True
            Label11.Visible = True
        Else
            ComboSedeAmm1.Visible = False
            Label11.Visible = False
        End If
        C_Contatto = 0
        C_SedeDestino = 0
        C_SedeOrigine = 0
        On Error Resume Next
        Call CaricaValoriControlli.CaricaCB(ComboSedeAmm1, "Select IdSede, Città as Citta from elencosedi order by città", "Citta", "idsede")
        Call CaricaValoriControlli.CaricaCB(ComboSede1, "Select IdSede, Città  as Citta from elencosedi order by città", "Citta", "idsede")
        Call CaricaValoriControlli.CaricaCB(ComboSedeAmm, "Select IdSede, Città  as Citta from elencosedi order by città", "Citta", "idsede")
        Call CaricaValoriControlli.CaricaCB(ComboSede, "Select IdSede, Città  as Citta from elencosedi order by città", "Citta", "idsede")
        If UsaSedeAmm() = True Then
            ComboSedeAmm.Visible = True
            ComboSedeAmm1.Visible = True
        End If
        ' The query limits DcDCambio to the four accounts returned by the Id_conto functions.
        ' Their ids are joined straight into the SQL text, and the list shows name plus report
        ' code with idconto as the value.
        TblInput = "select "
        TblInput = TblInput & " IdConto, "
        TblInput = TblInput & " NomeConto + ' ' +  contoreport as NomeConto,"
        TblInput = TblInput & " IdProgetto,"
        TblInput = TblInput & " IdGruppoCoge,"
        TblInput = TblInput & " conti.IDTipoConto, "
        TblInput = TblInput & " conti.idmastro,  "
        TblInput = TblInput & " gruppicoge.budgetitem"
        TblInput = TblInput & " from conti "
        TblInput = TblInput & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
        TblInput = TblInput & " WHERE  " & " ("
        TblInput = TblInput & " conti.idconto = " & Id_contoDiffCambioA() & " or "
        TblInput = TblInput & " conti.idconto = " & Id_contoDiffCambioP() & " or "
        TblInput = TblInput & " conti.idconto = " & Id_contoSpravvRischiCambioA() & " or "
        TblInput = TblInput & " conti.idconto = " & Id_contoSpravvRischiCambioP() & " )"
        TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport "
        Call CaricaValoriControlli.CaricaCB(DcDCambio, TblInput, "NomeConto", "idconto")
        On Error Resume Next
        ' The "Seleziona" prompt stays only if the lookup for C_SedeC below does not replace it.
        ComboSede.Text = "Seleziona"
        If IsNothing.IsNt(C_SedeCompetenza) = False Then
            C_SedeC = C_SedeCompetenza
        End If
        ' An empty administrative office takes the competence office, but only when that office is
        ' set.
        If IsNothing.IsNt(C_SedeAmm) = True And IsNothing.IsNt(C_SedeC) = False Then
            C_SedeAmm = C_SedeC
        End If
        ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        ComboSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeC)
        C_Contatto = 0
        Call CaricaValoriControlli.CaricaCB(DataCombo2, ValutaIdeale.StringaCaricaValute(1), "descrizione", "id")
        On Error Resume Next
        ' This is the replicate path, taken only when the named form is loaded, a currency is
        ' preset and Replicate is set. Project, currency and offices are copied from the shared
        ' values. A project above 10000001 takes its own office via Sede_progetto; otherwise the
        ' office is Id_SedeAmm.
        If IsLd("i_partita_doppiaAmantiXls") = True And IsNothing.IsNt(Id_Valuta) = False And Replicate = True Then
            C_ProgettoRendiconto = Id_Progetto
            DcProgetto.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
            Combo51.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_progetto_Crendiconto_C)
            C_ValutaSC = Id_Valuta
            DataCombo1.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_ValutaSC)
            C_SedeAmm = Id_SedeAmm
            C_SedeC = Id_SedeAmm
            If Id_Progetto > 10000001 Then C_SedeC = Sede_progetto(Id_Progetto)
            ComboSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeC)
            ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            ' The shared office and currency are cleared so they are used once. The transaction
            ' numbers are emptied so the copy is entered as a new transaction.
            Id_SedeAmm = 0 : Id_Valuta = 0
            Numerotransazione_S.Text = ""
            Numerotransazione_D.Text = ""
            Numerotransazione_C.Text = ""
        ElseIf IsNothing.IsNt(Id_Progetto) = False Then
            On Error Resume Next
            C_ProgettoRendiconto = Id_Progetto
            C_ValutaSC = DataCombo1.SelectedValue
            C_ValutaC = DataCombo1.SelectedValue
            Call Visualizza_G()
            salvataggio_pn = False
            Numerotransazione_S.Text = ""
            Numerotransazione_C.Text = ""
        End If
        ' Replicate is cleared on every load, so the replicate path needs it set again before the
        ' next one.
        Replicate = 0
    End Sub
End Class
