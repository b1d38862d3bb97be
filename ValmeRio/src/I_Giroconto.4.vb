' Drives a form that books one side of an account transfer into the partitadoppia table. The Load
' handler fills the account, project, currency and site combos. It then moves values handed in
' through globals (project, currency, sites, account, badge) into the form's debit fields and
' zeroes several of those globals so they are used once. AggLgg_Debito takes one new transaction
' number and appends two rows under it: the chosen debit account on one side and the transit
' account in C_ContoAppoggio on the opposite side, with the same date, description and amount. It
' then updates schedules for that number, or on failure discards the pending row and re-raises.
Option Strict Off
Option Explicit On


Imports ADODB
Partial Friend Class I_GiroConto
    Inherits System.Windows.Forms.Form

    Private Sub I_GiroConto_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim mySo As String
		TraduciFormI_Giroconto()
		mySo = ""
		' From here on, every error in the handler is skipped, so a failed combo load or lookup
		' leaves that field blank and loading carries on.
		On Error Resume Next

        Id_LinguaClient = F_Lingua(mySo)
		If IsNothing.IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"


        Carica_ContiDebito()
		Carica_ContiCredito()

		CaricaCB(DcProgetto, "SELECT ID,titolobreve, Description, Type, Number,idsede From progetti  where chiuso=0 or chiuso is null  ORDER BY Titolobreve", "TitoloBreve", "id")
		CaricaCB(DcProgetto1, "SELECT ID,titolobreve, Description, Type, Number,idsede From progetti  where chiuso=0 or chiuso is null  ORDER BY Titolobreve", "TitoloBreve", "id")
        CaricaCB(DC_Valuta, StringaCaricaValute(1), "Descrizione", "id")


        ' The second row written by AggLgg_Debito posts to this account, which is the second of
        ' the two transit accounts listed in DcCTransitorio below.
        C_ContoAppoggio = F_IdContoTransitorioE()

		' A project handed in by the caller becomes the debit project and is then zeroed so a
		' later opening does not reuse it. Without one, the debit project, sites and currency
		' start at zero.
		If Not IsNothing.IsNt(Id_Progetto) Then
			C_progetto_Debito = Id_Progetto
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Debito)
			Id_Progetto = 0
		Else
			C_progetto_Debito = 0
			C_SedeCompetenzaDebito = 0
			C_SedeAmmDebito = 0
			C_Valuta = 0
		End If
		
		

        ' Id_Valuta is applied but not cleared, unlike the admin site, account and competence site
        ' handed in below.
        If Not IsNothing.IsNt(Id_Valuta) Then
			C_Valuta = Id_Valuta
		End If
        If Not IsNothing.IsNt(Id_SedeAmm) Then
			C_SedeAmmDebito = Id_SedeAmm
			Id_SedeAmm = 0
		End If
        If Not IsNothing.IsNt(Id_Conto) Then
            C_ContoDebito = Id_Conto
            Id_Conto = 0
        End If
        If Not IsNothing.IsNt(C_SedeCompetenza) Then
			C_SedeCompetenzaDebito = C_SedeCompetenza
			C_SedeCompetenza = 0
		End If
		
		
		' An admin site that is still empty after the hand-over falls back to the global site.
		If IsNothing.IsNt(C_SedeAmmDebito) Then
            C_SedeAmmDebito = Id_SedeGlobale
		End If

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

		C_ContattoDebito = 0
		
        C_ContattoCredito = 0
        CaricaCB(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaCB(ComboSedeAmm1, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaCB(ComboSede1, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaCB(ComboSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")

        If UsaSedeAmm() Then
            ComboSedeAmm.Visible = True
            ComboSedeAmm1.Visible = True
        End If


        ' DcCTransitorio offers only the two accounts returned by F_IdContoTransitorio and
        ' F_IdContoTransitorioE, each labelled with its name followed by its report name.
        TblInput = "select "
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
        TblInput = TblInput & " conti.idconto = " & F_IdContoTransitorio()
		TblInput = TblInput & " or "
        TblInput = TblInput & " conti.idconto = " & F_IdContoTransitorioE()
		TblInput = TblInput & " )"
		TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport "
        CaricaCB(DcCTransitorio, TblInput, "NomeConto", "idconto")
        On Error Resume Next
		ComboSede.Text = ""

        ' When a competence site is known and the admin site is still empty, the admin site copies
        ' it.
        If Not IsNothing.IsNt(C_SedeCompetenzaDebito) Then
            If IsNothing.IsNt(C_SedeAmmDebito) And Not IsNothing.IsNt(C_SedeCompetenzaDebito) Then
                C_SedeAmmDebito = C_SedeCompetenzaDebito
            End If
        End If
        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmDebito)
		
		ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenzaDebito)
		
        ' P_Badge wins over P_BadgeOri. The same badge goes to both the debit and the credit
        ' combo, and neither global is cleared.
        If Not IsNothing.IsNt(P_Badge) Then
            N_BadgeDebito = P_Badge
            DataCombo2.Text = CaricaLikeValore("contatti", "NomeSocietà + ' ' + Badge", "badge", P_Badge)
        Else
            If Not IsNothing.IsNt(P_BadgeOri) Then
                N_BadgeDebito = P_BadgeOri
                DataCombo2.Text = CaricaLikeValore("contatti", "NomeSocietà + ' ' + Badge", "badge", P_BadgeOri)
            End If
        End If


        If Not IsNothing.IsNt(P_Badge) Then
            N_BadgeCredito = P_Badge
            DataCombo4.Text = CaricaLikeValore("contatti", "NomeSocietà + ' ' + Badge", "badge", P_Badge)
        Else
            If Not IsNothing.IsNt(P_BadgeOri) Then
                N_BadgeCredito = P_BadgeOri
                DataCombo4.Text = CaricaLikeValore("contatti", "NomeSocietà + ' ' + Badge", "badge", P_BadgeOri)
            End If
        End If


        DC_Valuta.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
        Iddate.Focus()
	End Sub
	''' <summary>
	''' Writes both rows of the transfer through one recordset. Each row's sign rule moves a
	''' negative amount to the opposite column, so the two rows always end on opposite sides.
	''' </summary>
	Private Sub AggLgg_Debito()
		Dim Rs As Recordset
        Dim myPn As Double
        Dim ErroreGiroConto As String = ""
        Rs = New Recordset


        ' For project ids above 10000001, the competence site comes from Sede_progetto and
        ' replaces the one chosen on the form.
        If Not IsNothing.IsNt(C_progetto_Debito) And C_progetto_Debito > 10000001 Then
            C_SedeCompetenzaDebito = Sede_progetto(C_progetto_Debito)
        End If

        ' From here any error stops the transfer, so a failed open or update does not reach
        ' AggiornaScadenziari.
        On Error GoTo ErrGiroConto
        AggiornaProgressivoPrimaNota(myPn)
        Numerotransazione_S.Text = myPn
        Sede_Passaggio = Id_SedeGlobale

        ' The recordset is opened only to append rows. No existing row is read or changed.
        TblOutput = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        rrcd4.AddNew()
        rrcd4!DataTransazione = Iddate.Text
        rrcd4!DataFattura = Iddate.Text
        rrcd4!DataReport = Iddate.Text
        rrcd4!Description = Descrizione.Text
        rrcd4!Ref_Nr = ""
        rrcd4!IdConto = C_ContoDebito
        ' The group and project of the row are derived from the account, not from the form.
        rrcd4!IdGruppo = Conto_Collegato(rrcd4!idconto)

        rrcd4!IdContatto = C_ContattoDebito

        ' Accounts that use badges carry N_BadgeDebito and a zero contact id.
        If F_UsaBadge(rrcd4!idconto) Then
            rrcd4!Badge = N_BadgeDebito
            rrcd4!IdContatto = 0
        End If


        rrcd4!IdProgetto = Progetto_Collegato(rrcd4!idconto)
        rrcd4!IdValuta = C_Valuta

        rrcd4!ImportoPrelievi = 0
        rrcd4!Europrelievi = 0
        rrcd4!ImportoDepositi = 0
        rrcd4!eurodepositi = 0


        ' When C_Valuta is above 1001, the native columns take V_Valuta; otherwise they take
        ' V_Euro. The euro columns always take V_Euro.
        If C_Valuta > 1001 Then
            rrcd4!ImportoDepositi = V_Valuta.Text
            rrcd4!ImportoPrelievi = 0
        Else

            rrcd4!ImportoDepositi = V_Euro.Text
            rrcd4!ImportoPrelievi = 0

        End If
        rrcd4!eurodepositi = V_Euro.Text
        rrcd4!Europrelievi = 0


        ' A negative amount moves to the opposite column as a positive, so each column pair ends
        ' with at most one non-zero value. Example: V_Euro = -50 with C_Valuta 0 gives
        ' ImportoPrelievi 50, Europrelievi 50 and both deposit columns 0.
        If rrcd4!ImportoDepositi < 0 Then
            rrcd4!ImportoPrelievi = rrcd4!ImportoDepositi * (-1)
            rrcd4!ImportoDepositi = 0
        End If

        If rrcd4!ImportoPrelievi < 0 Then
            rrcd4!ImportoDepositi = rrcd4!ImportoPrelievi * (-1)
            rrcd4!ImportoPrelievi = 0

        End If

        If rrcd4!eurodepositi < 0 Then
            rrcd4!Europrelievi = rrcd4!eurodepositi * (-1)
            rrcd4!eurodepositi = 0
        End If

        If rrcd4!Europrelievi < 0 Then
            rrcd4!eurodepositi = rrcd4!Europrelievi * (-1)
            rrcd4!Europrelievi = 0

        End If


        rrcd4!Definito = 0
        If Check3.CheckState = System.Windows.Forms.CheckState.Checked Then
            rrcd4!Definito = True
        End If

        rrcd4!spunta = False
        rrcd4!Correzione = False
        rrcd4!IdPagamento = 0


        rrcd4!IdSede = Sede_Passaggio
        rrcd4!NumeroTransazione = myPn
        rrcd4!IdProgettoRendiconto = C_progetto_Debito

        ' The competence site follows the project when the project id is above 10000001; otherwise
        ' it is C_SedeCompetenzaDebito.
        If rrcd4!IdProgettoRendiconto > 10000001 Then
            rrcd4!IdSedeCompetenza = F_SedeProgetto(rrcd4!IdProgettoRendiconto)
        Else
            rrcd4!IdSedeCompetenza = C_SedeCompetenzaDebito
        End If

        ' An empty admin site takes the competence site. The change stays in C_SedeAmmDebito, so
        ' the second row uses it too.
        If IsNothing.IsNt(C_SedeAmmDebito) Then
            C_SedeAmmDebito = C_SedeCompetenzaDebito
        End If

        rrcd4!idsedeamm = C_SedeAmmDebito

        On Error GoTo ErrGiroConto
        rrcd4!DValuta = 0
        rrcd4!AValuta = 0

        ' With currency 1001, the native columns are overwritten by the euro columns, which have
        ' already been sign-normalized.
        If rrcd4!IdValuta = 1001 Then
            rrcd4!ImportoDepositi = rrcd4!eurodepositi
            rrcd4!ImportoPrelievi = rrcd4!Europrelievi
        End If

        rrcd4!DValuta = rrcd4!ImportoDepositi * 0
        rrcd4!AValuta = rrcd4!ImportoPrelievi * 0


        Cn_rcd1Update(rrcd4)

        ' The second row, under the same transaction number, posts to the transit account
        ' C_ContoAppoggio with the amount on the withdrawal side. Example: V_Euro = 200 gives the
        ' first row eurodepositi 200 and this row Europrelievi 200.
        rrcd4.AddNew()
        rrcd4!DataTransazione = Iddate.Text
        rrcd4!DataFattura = Iddate.Text
        rrcd4!DataReport = Iddate.Text
        rrcd4!Description = Descrizione.Text
        rrcd4!Ref_Nr = ""
        rrcd4!IdConto = C_ContoAppoggio
        rrcd4!IdGruppo = Conto_Collegato(rrcd4!idconto)

        rrcd4!IdProgetto = Progetto_Collegato(rrcd4!idconto)
        rrcd4!IdValuta = C_Valuta

        rrcd4!Definito = 0
        If Check3.CheckState = System.Windows.Forms.CheckState.Checked Then
            rrcd4!Definito = True
        End If

        ' Badge accounts here also take N_BadgeDebito, not N_BadgeCredito.
        rrcd4!IdContatto = 0
        If F_UsaBadge(rrcd4!idconto) Then
            rrcd4!Badge = N_BadgeDebito
            rrcd4!IdContatto = 0
        End If


        rrcd4!spunta = False
        rrcd4!Correzione = False
        rrcd4!IdPagamento = 0


        rrcd4!ImportoPrelievi = 0
        rrcd4!Europrelievi = 0
        rrcd4!ImportoDepositi = 0
        rrcd4!eurodepositi = 0

        If C_Valuta > 1001 Then
            rrcd4!ImportoDepositi = 0
            rrcd4!ImportoPrelievi = V_Valuta.Text
        Else
            rrcd4!ImportoDepositi = 0
            rrcd4!ImportoPrelievi = V_Euro.Text

        End If

        rrcd4!Europrelievi = V_Euro.Text


        ' The same sign rule as in the first row applies, so a negative amount flips both rows
        ' together and they stay on opposite sides.
        If rrcd4!ImportoDepositi < 0 Then
            rrcd4!ImportoPrelievi = rrcd4!ImportoDepositi * (-1)
            rrcd4!ImportoDepositi = 0

        End If

        If rrcd4!ImportoPrelievi < 0 Then
            rrcd4!ImportoDepositi = rrcd4!ImportoPrelievi * (-1)
            rrcd4!ImportoPrelievi = 0

        End If

        If rrcd4!eurodepositi < 0 Then
            rrcd4!Europrelievi = rrcd4!eurodepositi * (-1)
            rrcd4!eurodepositi = 0
        End If

        If rrcd4!Europrelievi < 0 Then
            rrcd4!eurodepositi = rrcd4!Europrelievi * (-1)
            rrcd4!Europrelievi = 0
        End If


        rrcd4!IdSede = Sede_Passaggio
        rrcd4!NumeroTransazione = myPn

        ' Project and sites are the debit-side values. No credit-side field is used for this row.
        rrcd4!IdProgettoRendiconto = C_progetto_Debito

        If rrcd4!IdProgettoRendiconto > 10000001 Then
            rrcd4!IdSedeCompetenza = F_SedeProgetto(rrcd4!IdProgettoRendiconto)
        Else
            rrcd4!IdSedeCompetenza = C_SedeCompetenzaDebito
        End If

        If IsNothing.IsNt(C_SedeAmmDebito) Then
            C_SedeAmmDebito = C_SedeCompetenzaDebito
        End If

        rrcd4!idsedeamm = C_SedeAmmDebito
        rrcd4!DValuta = 0
        rrcd4!AValuta = 0

        If rrcd4!IdValuta = 1001 Then
            rrcd4!ImportoDepositi = rrcd4!eurodepositi
            rrcd4!ImportoPrelievi = rrcd4!Europrelievi
        End If

        rrcd4!DValuta = rrcd4!ImportoDepositi * 0
        rrcd4!AValuta = rrcd4!ImportoPrelievi * 0
        Cn_rcd1Update(rrcd4)

        rrcd4.Close()
        MsgBox(S_InfoRcdNr() & myPn)
        Numerotransazione_S.Text = myPn
        ' P_AggiornaLoco receives Id_SedeGlobale, while AggiornaScadenziari receives
        ' Sede_Passaggio; both hold the same site, set at the start of the method.
        P_AggiornaLoco(myPn, Id_SedeGlobale)

AggiornaScadenziariesci:


        ' Reached only on success, because the error path re-raises before this label.
        AggiornaScadenziari(myPn, Sede_Passaggio, False)


        Exit Sub
ErrGiroConto:
        ' The description is saved here because Resume clears Err.
        ErroreGiroConto = Err.Description

        Resume ChiudiGiroConto
ChiudiGiroConto:
        On Error Resume Next
        ' CancelUpdate drops only the row still being added. A row already passed to Cn_rcd1Update
        ' is left as it is.
        rrcd4.CancelUpdate()
        rrcd4.Close()
        ' The error goes on to Command1_Click, which shows it and writes no credit side.
        On Error GoTo 0
        ' On Error GoTo 0 comes first so that this raise, carrying vbObjectError + 1 and the saved
        ' description, leaves the method instead of being caught here.
        Err.Raise(vbObjectError + 1, , ErroreGiroConto)
    End Sub
	
	
	
	
    ''' <summary>
    ''' Zeroes the shared transfer values so a later form does not see them, then calls Back_Form.
    ''' Errors are ignored throughout.
    ''' </summary>
    Private Sub I_GiroConto_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		On Error Resume Next
        N_transizione = 0
        Sede_Passaggio = 0
        Id_Transferhq = 0


        Back_Form()
    End Sub
	
	
    ''' <summary>
    ''' Selecting the whole date on entry lets typing replace it at once.
    ''' </summary>
    Private Sub Iddate_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Iddate.Enter
		With Iddate
			.Select(0, Len(.Text))
		End With
	End Sub
	
	
	
End Class
