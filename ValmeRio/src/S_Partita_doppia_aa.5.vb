' The form's load handler fills the lookup combos with open projects, contacts, sites and
' currencies, then applies currency, badge and site values taken from shared variables. Empty
' amount fields default to 0. Only when a project id is set does it call VisualizzaTesta, which
' turns the stored ids into display names and may lock the project combo. On Error Resume Next
' lets the load continue past any failing step.
Imports VB = Microsoft.VisualBasic

Partial Friend Class S_Partita_doppia_aa
    Inherits System.Windows.Forms.Form

    Private Sub S_Partita_doppia_aa_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error Resume Next

        TraduciFormS_partita_doppia_aa()
        DataCombo4.Enabled = True
        ' Only projects whose chiuso flag is 0 or null are listed, sorted by short title; the
        ' combo shows TitoloBreve and keeps id.
        CaricaCB(DcProgetto, "SELECT ID, titolobreve,Description, Type, Number From progetti  where chiuso=0 or chiuso is null  ORDER BY Titolobreve", "TitoloBreve", "id")
        Sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà  From contatti "
        If IsNt(C_fornitore_2) = False Then
            Sql = Sql & vbCrLf & " where not idcontatto = " & C_fornitore_2
        End If
        Sql = Sql & vbCrLf & "ORDER BY NomeSocietà  + ' ' + Badge"
        CaricaCB(DataCombo2, "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà From contatti ORDER BY NomeSocietà + ' ' + Badge", "nomesocietà", "idcontatto")
        CaricaCB(ComboSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaCB(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaCB(DataCombo4, StringaCaricaValute(1), "descrizione", "id")
        ' A preset currency id overrides the combo, and its description is read from Valute.
        If IsNt(Id_Valuta) = False Then
            C_Valuta = Id_Valuta
            DataCombo4.Text = CaricaValore("Valute", "descrizione", "id", C_Valuta)
        End If

        Prepara_inserimento()
        On Error Resume Next

        ComboLingua.Visible = False
        ComboLingua.Text = Id_LinguaClient
        If IsNt(P_Badge) = False Then
            N_Badge = P_Badge
        End If
        ' This check runs after the P_Badge one, so when both are set P_BadgeOri wins.
        If IsNt(P_BadgeOri) = False Then
            N_Badge = P_BadgeOri
        End If
        On Error Resume Next

        If UsaSedeAmm() = True Then
            ComboSedeAmm.Visible = True
            Label24.Visible = True
        Else
            ComboSedeAmm.Visible = False
            Label24.Visible = False
        End If
        If IsNt(C_SedeCompetenza) = False Then
            ' Id_SedeAmm takes the competence site only when it is still empty, so an existing
            ' administrative site is kept.
            If IsNt(Id_SedeAmm) And IsNt(C_SedeCompetenza) = False Then
                Id_SedeAmm = C_SedeCompetenza
            End If
        End If

        ' An empty account field becomes 0, and the same applies to accountE below.
        If IsNt(account.Text) Then
            account.Text = 0
        End If

        If IsNt(accountE.Text) Then
            accountE.Text = 0
        End If

        ' Without a project id, VisualizzaTesta is skipped and focus is not moved to Data.
        If IsNt(C_progetto_2) Then Exit Sub
        On Error Resume Next

        VisualizzaTesta()

        Data.Focus()
    End Sub

    Private Sub VisualizzaTesta()
        Dim C_progetto As Double
        CaricaDcBitem()
        If IsNt(Id_SedeAmm) Then Id_SedeAmm = C_SedeCompetenza
        If C_progetto_2 > 10000001 Then C_SedeCompetenza = Sede_progetto(C_progetto_2)

        Conto_Addebitato.Text = CaricaValore("conti", "nomeconto", "idconto", C_conto_2)
        ' When a supplier is set, its company name replaces the account name.
        If IsNt(C_fornitore_2) = False Then
            Conto_Addebitato.Text = CaricaValore("Contatti", "nomesocietà", "idcontatto", C_fornitore_2)
        End If
        DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_2)
        DataCombo4.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
        ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)

        If IsNt(P_BadgeOri) = False Then P_Badge = P_BadgeOri


        If IsNt(P_BadgeOri) = False Then
            DataCombo2.Text = CaricaLikeValore("contatti", "NomeSocietà  + ' ' + Badge", "badge", P_BadgeOri)
        End If
        DcProgetto.Enabled = True
        C_progetto = Progetto_Collegato(C_conto_2)

        ' The project combo stays enabled unless the account passes F_EconomicoCosto and its
        ' linked project is not 10000001.
        If F_EconomicoCosto(C_conto_2) And Not C_progetto = 10000001 Then
            DcProgetto.Enabled = False
        End If

        DataFattura.Text = Data_report.Text
    End Sub

End Class
