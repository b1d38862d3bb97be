' Sets up the posting form when it opens, in a fixed order. Combos are filled from queries, then
' Prepara_inserimento and CaricaDcBitem run, and the currency description is shown from C_Valuta.
' Shared globals choose the badge, the offices and the invoice date.
Partial Friend Class S_Partita_doppia_dd
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' As its twin S_Partitadoppia_D loads: the lists, the currency (euro when none is chosen), the
    ''' badge, the schedule flag and the offices. The caller fills the posting's fields afterwards.
    ''' </summary>
    Private Sub S_Partita_doppia_dd_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Any failing step, such as a query, is skipped and loading goes on with the next line.
        On Error Resume Next
        ComboLingua.Visible = False
        ComboLingua.Text = Id_LinguaClient
        TraduciFormS_partita_doppia_dd()
        DataCombo4.Enabled = True
        If IsNt(C_IdGruppo_1) And Not IsNt(C_fornitore_2) Then Leggi_partita_spesa()
        If IsNt(C_Valuta) Then C_Valuta = 1001
        CaricaCB(DcProgetto, "SELECT ID, titolobreve,Description, Type, Number From progetti where chiuso=0 or chiuso is null ORDER BY Titolobreve", "TitoloBreve", "id")
        CaricaCB(DataCombo2, "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà From contatti ORDER BY NomeSocietà + ' ' + Badge", "nomesocietà", "idcontatto")
        CaricaCB(ComboSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaCB(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaCB(DataCombo4, StringaCaricaValute(1), "descrizione", "id")
        Prepara_inserimento()
        CaricaDcBitem()
        DataCombo4.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
        If Not IsNt(P_Badge) Then N_Badge = P_Badge
        ' When both are set, P_BadgeOri wins because it is assigned second.
        If Not IsNt(P_BadgeOri) Then N_Badge = P_BadgeOri
        Check1.CheckState = If(ScadenziarioYN, CheckState.Checked, CheckState.Unchecked)
        ComboSedeAmm.Visible = UsaSedeAmm()
        Label24.Visible = UsaSedeAmm()
        If IsNt(Id_SedeAmm) Then Id_SedeAmm = C_SedeCompetenza
        ' Only project ids above 10000001 set the office from the project.
        If C_progetto_2 > 10000001 Then C_SedeCompetenza = Sede_progetto(C_progetto_2)
        DataFattura.Text = Data_report.Text
    End Sub
End Class
