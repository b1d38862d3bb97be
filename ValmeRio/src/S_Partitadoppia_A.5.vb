' When the form loads, it fills its combo boxes from database queries: open projects, contacts,
' offices and currencies. It then sets defaults from shared variables such as the currency, badge
' and administrative office. Only when a project value is set does it call VisualizzaTesta, which
' looks up names by id and writes them into the controls. VisualizzaTesta also takes the
' competence office from the project and can lock the project choice, depending on the charged
' account.
Option Strict Off
Option Explicit On

Partial Friend Class S_Partitadoppia_A
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    Public WithEvents Conto_Addebitato As System.Windows.Forms.TextBox
    Public WithEvents Label24 As System.Windows.Forms.Label
#End Region

    Private Sub S_Partitadoppia_A_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' With On Error Resume Next, a failing step is skipped and loading carries on, so a failed
        ' query or lookup leaves that control unfilled instead of stopping the form.
        On Error Resume Next
        TraduciFormS_partitadoppia_A()
        DataCombo4.Enabled = True

        ' Only projects whose chiuso flag is 0 or null are listed.
        CaricaCB(DcProgetto, "SELECT ID, titolobreve,Description, Type, Number From progetti  where chiuso=0 or chiuso is null  ORDER BY Titolobreve", "TitoloBreve", "id")

        sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà  From contatti "
        If Not IsNt(C_fornitore_2) Then
            sql = sql & vbCrLf & " where not idcontatto = " & CStr(C_fornitore_2)
        End If
        sql = sql & vbCrLf & "ORDER BY NomeSocietà  + ' ' + Badge"
        CaricaCB(DataCombo2, "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà From contatti ORDER BY NomeSocietà + ' ' + Badge", "nomesocietà", "idcontatto")
        CaricaCB(ComboSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")

        CaricaCB(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaCB(DataCombo4, StringaCaricaValute(1), "descrizione", "id")
        If Not IsNt(Id_Valuta) Then
            ' C_Valuta takes the default currency so that VisualizzaTesta later shows the same
            ' currency.
            C_Valuta = Id_Valuta
            DataCombo4.Text = CaricaValore("Valute", "descrizione", "id", C_Valuta)
        End If
        Call Prepara_inserimento()

        On Error Resume Next
        ComboLingua.Visible = False
        ComboLingua.Text = Id_LinguaClient
        If Not IsNt(P_Badge) Then
            N_Badge = P_Badge
        End If
        ' Because this runs after the P_Badge check, N_Badge ends up with P_BadgeOri when both are
        ' set.
        If Not IsNt(P_BadgeOri) Then
            N_Badge = P_BadgeOri
        End If

        On Error Resume Next
        ' The administrative office combo and its label are shown only when UsaSedeAmm returns
        ' true.
        If UsaSedeAmm() Then
            ComboSedeAmm.Visible = True
            Label24.Visible = True
        Else
            ComboSedeAmm.Visible = False
            Label24.Visible = False
        End If

        If Not IsNt(C_SedeCompetenza) Then
            If IsNt(Id_SedeAmm) And Not IsNt(C_SedeCompetenza) Then
                Id_SedeAmm = C_SedeCompetenza
            End If
        End If
        ' Empty account fields are set to "0" so they always hold a number.
        If IsNt(account.Text) Then account.Text = CStr(0)
        If IsNt(accountE.Text) Then accountE.Text = CStr(0)

        ' With no project, the form stays ready for a new entry and the header is not shown.
        If IsNt(C_progetto_2) Then Exit Sub

        On Error Resume Next
        Call VisualizzaTesta()
        Data.Focus()

    End Sub

    Private Sub VisualizzaTesta()
        CaricaDcBitem()
        Dim IDprogetto As Double
        If IsNt(Id_SedeAmm) Then
            Id_SedeAmm = C_SedeCompetenza
        End If
        ' The competence office is replaced by the project's own office only for project ids above
        ' 10000001.
        If C_progetto_2 > 10000001.0# Then
            C_SedeCompetenza = Sede_progetto(C_progetto_2)
        End If
        Conto_Addebitato.Text = CaricaValore("conti", "nomeconto", "idconto", C_conto_2)

        ' When a supplier is set, its company name replaces the account name.
        If Not IsNt(C_fornitore_2) Then
            Conto_Addebitato.Text = CaricaValore("Contatti", "nomesocietà", "idcontatto", C_fornitore_2)
        End If

        DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_2)
        DataCombo4.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)

        ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)

        If Not IsNt(P_BadgeOri) Then
            P_Badge = P_BadgeOri
        End If
        If Not IsNt(P_BadgeOri) Then
            DataCombo2.Text = CaricaLikeValore("contatti", "NomeSocietà  + ' ' + Badge", "badge", P_BadgeOri)
        End If
        IDprogetto = Progetto_Collegato(C_conto_2)
        ' The project can no longer be changed when F_EconomicoCosto is true and the account's
        ' linked project is not 10000001.
        If F_EconomicoCosto(C_conto_2) = True And IDprogetto <> 10000001.0# Then
            DcProgetto.Enabled = False
        End If

        DataFattura.Text = Data_report.Text

    End Sub
End Class
