' When the form is shown, its Shown handler loads the combos, reads the transfer and compensation
' accounts, and sets the shared C_ fields from globals such as Id_Progetto, Id_Valuta and
' Id_SedeAmm. One of two paths then runs. If isLd("i_partita_doppiaAmantiXls") is true, a currency
' is set and Replicate is on, the project, currency and office values are copied into the combos
' and the transaction-number boxes are cleared. Otherwise, if a project is set, the view is
' reloaded through Visualizza_G. Replicate is reset at the end, so a later showing takes the
' second path unless Replicate is set again.
Partial Friend Class TransfersHQCompensazioni
    Inherits System.Windows.Forms.Form

    Public WithEvents ComboSede1 As System.Windows.Forms.ComboBox
    Public WithEvents Label11 As System.Windows.Forms.Label

    Private Sub TransfersHQCompensazioni_Shown(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Shown
        ' Errors are ignored for the rest of the handler, so a failing query or lookup skips only
        ' that statement and execution continues.
        On Error Resume Next
        Carica_Conti()
        CaricaCB(DcProgetto, "SELECT ID,titolobreve, Description, Type, Number,idsede From progetti  where chiuso=0 or chiuso is null  ORDER BY Titolobreve", "TitoloBreve", "id")
        CaricaCB(DcProgetto1, "SELECT ID,titolobreve, Description, Type, Number,idsede From progetti  where chiuso=0 or chiuso is null  ORDER BY Titolobreve", "TitoloBreve", "id")
        On Error Resume Next
        Carica_Conti()


        ' The three group ids are zeroed before C_idgruppo3 is set from the account linked to the
        ' transfers account.
        C_idgruppo1 = 0
        C_idgruppo2 = 0
        C_idgruppo3 = 0


        C_ContoTransfers = F_ContoTransfers()
        C_contoTransitorio = F_ContoCompensazioni()

        C_idgruppo3 = Conto_Collegato(C_ContoTransfers)
        Combo7.Text = CaricaValore("conti", "Nomeconto", "idconto", C_contoTransitorio)
        C_SedeC = 0
        ' C_SedeC starts at 0 and takes C_SedeCompetenza only when IsNt reports it as set.
        If Not IsNt(C_SedeCompetenza) Then C_SedeC = C_SedeCompetenza


        ' With a current project, both currency fields take DataCombo1's selected value; without
        ' one, the project, office and currency fields are reset to 0.
        If Not IsNt(Id_Progetto) Then
            C_ProgettoRendiconto = Id_Progetto
            C_ValutaSC = DataCombo1.SelectedValue
            C_ValutaC = DataCombo1.SelectedValue

            Visualizza_G()

            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)

            Visualizza()

        Else
            C_ProgettoRendiconto = 0
            C_SedeC = 0

            C_sede_1 = 0
            C_ValutaSC = 0
            C_ValutaC = 0

        End If
        ' When IsNt reports C_sede_1 as unset, it falls back to Id_SedeGlobale.
        If IsNt(C_sede_1) Then
            C_sede_1 = Id_SedeGlobale
        End If

        On Error Resume Next
        ComboLingua.Visible = False
        ComboLingua.Text = Id_LinguaClient
        TraduciFormTransfersHQCompensazioni()
        ' The administrative-office combos and their labels are shown or hidden according to
        ' UsaSedeAmm.
        If UsaSedeAmm() Then
            ComboSedeAmm.Visible = True
            Label10.Visible = True
        Else
            ComboSedeAmm.Visible = False
            Label10.Visible = False

        End If
        If UsaSedeAmm() Then
            ComboSedeAmm1.Visible = True
            Label11.Visible = True
        Else
            ComboSedeAmm1.Visible = False
            Label11.Visible = False

        End If
        C_Contatto = 0
        CaricaCB(ComboSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaCB(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaCB(ComboSedeAmm1, "Select * from elencosedi order by città", "Città", "idsede")

        CaricaCB(ComboSede1, "Select * from elencosedi order by città", "Città", "idsede")

        On Error Resume Next
        If UsaSedeAmm() Then
            ComboSedeAmm.Visible = True
            ComboSedeAmm1.Visible = True

        End If

        ' The query for DcDCambio lists just the four accounts returned by the Id_conto functions,
        ' each shown as NomeConto followed by contoreport.
        TblInput = "select " 'con distinct sballo il totalerighe dell'ordine 
        TblInput = TblInput & " IdConto, "
        TblInput = TblInput & " NomeConto + ' ' +  contoreport as nomeconto,"
        TblInput = TblInput & " IdProgetto,"
        TblInput = TblInput & " IdGruppoCoge,"
        TblInput = TblInput & " conti.IDTipoConto, "
        TblInput = TblInput & " conti.idmastro,  "
        TblInput = TblInput & " gruppicoge.budgetitem"
        TblInput = TblInput & " from conti "
        TblInput = TblInput & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
        TblInput = TblInput & " WHERE  "
        TblInput = TblInput & " ("


        TblInput = TblInput & " conti.idconto = " & Id_contoDiffCambioA()
        TblInput = TblInput & " or "
        TblInput = TblInput & " conti.idconto = " & Id_contoDiffCambioP()
        TblInput = TblInput & " or "
        TblInput = TblInput & " conti.idconto = " & Id_contoSpravvRischiCambioA()
        TblInput = TblInput & " or "
        TblInput = TblInput & " conti.idconto = " & Id_contoSpravvRischiCambioP()
        TblInput = TblInput & " )"
        TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport "
        CaricaCB(DcDCambio, TblInput, "NomeConto", "idconto")
        On Error Resume Next
        ComboSede.Text = "Seleziona"
        ' If an office of competence is set, the administrative office defaults to it only when
        ' none is set yet, and ComboSede shows its city; otherwise ComboSede keeps "Seleziona".
        If Not IsNt(C_SedeC) Then
            If IsNt(C_SedeAmm) And Not IsNt(C_SedeC) Then
                C_SedeAmm = C_SedeC
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            End If
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
        End If

        C_Contatto = 0

        If isLd("i_partita_doppiaAmantiXls") And Not IsNt(Id_Valuta) And Replicate Then

            C_ProgettoRendiconto = Id_Progetto
            ' C_progetto_Crendiconto_C is filled only when unset, so DcProgetto1 can show a
            ' project different from DcProgetto.
            If IsNt(C_progetto_Crendiconto_C) Then C_progetto_Crendiconto_C = C_ProgettoRendiconto
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
            DcProgetto1.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Crendiconto_C)
            C_ValutaSC = Id_Valuta
            DataCombo1.Text = CaricaValore("valute", "descrizione", "id", C_ValutaSC)
            C_SedeAmm = Id_SedeAmm
            C_SedeC = Id_SedeAmm
            ' For project ids above 10000001, the office of competence comes from Sede_progetto
            ' instead of Id_SedeAmm.
            If Id_Progetto > 10000001 Then C_SedeC = Sede_progetto(Id_Progetto)

            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            ' Id_SedeAmm and Id_Valuta are cleared once they have been copied into the form's
            ' fields.
            Id_SedeAmm = 0
            Id_Valuta = 0

            Numerotransazione_S.Text = ""
            NumeroTransazioneGcC.Text = ""
            NumeroTransazioneGcS.Text = ""
            Numerotransazione_DC.Text = ""
            Numerotransazione_C.Text = ""

        Else
            ' Outside the replicate path, a current project sets both currencies from DataCombo1
            ' and reloads through Visualizza_G.
            If Not IsNt(Id_Progetto) Then
                On Error Resume Next
                C_ProgettoRendiconto = Id_Progetto
                C_ValutaSC = DataCombo1.SelectedValue
                C_ValutaC = DataCombo1.SelectedValue
                Visualizza_G()
                Numerotransazione_S.Text = ""
                Numerotransazione_C.Text = ""
            End If

        End If

        ' Replicate is reset after every showing, whichever path ran.
        Replicate = False


    End Sub


End Class
