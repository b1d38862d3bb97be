' Handles data entry for a transfer record with a date, project, currency, gross amount, net
' amount, exchange rate and description, moving focus from field to field on Enter or Tab. Load
' fills the combos from the database and decides whether the contact combo is shown. It then takes
' one of three paths: a project-driven setup through Visualizza_G, a blank entry when
' Id_Transferhq is 0, or Visualizza, and it may also prefill from the Id_ values when Replicate is
' set. The net amount is derived from the gross amount through Cambio, which looks up a monthly
' rate for the selected currency, and the exchange-rate box is then recomputed from both amounts.
' Module-level values such as C_Valuta_2, C_SedeCompetenza and C_ProgettoRendiconto are set by
' Load and Visualizza_G and read by the key handlers.
Partial Friend Class TransferhqLocoIncassoDonor
	Inherits System.Windows.Forms.Form

#Region "Variabili Globali"


#End Region

	Private Sub DataCombo3_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo3.KeyPress
		' Character codes 13 and 9 are Enter and Tab, the same pair every key handler here reacts
		' to.
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			' When the currency id is 1001, focus skips the gross field and goes straight to the
			' net amount.
			If C_Valuta_2 = 1001 Then
				NetTransferred.Focus()
			Else
				grossbirr.Focus()
			End If
		End If
	End Sub

    Private Sub DataCombo3_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo3.Leave

    End Sub

    Private Sub Description_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Description.Enter
        With Description
            .Select(0, Len(.Text))
        End With
    End Sub

	Private Sub Description_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Description.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

		If KeyAscii = 13 Or KeyAscii = 9 Then
			' Focus moves on to DCBanca1 only when a description has been typed, so an empty
			' description keeps the cursor here.
			If IsNothing.IsNt(Description.Text) = False Then
				DCBanca1.Focus()
			End If
		End If

		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub


    Private Sub TransferhqLocoIncassoDonor_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        On Error Resume Next
        ' The account name is loaded here and again after the contact checks below, both times
        ' from F_AvereIntroitiLocoDonor.
        Combo7.Text = CaricaValore("conti", "Nomeconto", "idconto", F_AvereIntroitiLocoDonor) 'Tesoreria 

        ' Contacts of type 6 are always listed, and type 20 is added only when V_vellalor is True;
        ' each entry shows the company name followed by the badge.
        sql = "SELECT  IdContatto, NomeSocietà  + ' ' + Badge as nomesocietà From contatti where idtipoanagrafica = 6 "

        If V_vellalor = True Then
            sql = sql & vbCrLf & " or idtipoanagrafica = 20 "
        End If

        sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
        CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")

        On Error Resume Next

        ' The contact combo and its label are shown if any of six checks passes: F_UsaContatto on
        ' three accounts, then F_UsaBadge on the same three, in that order. Only when all fail are
        ' they hidden, and the combo stays Enabled even then.
        If F_UsaContatto(F_AvereIntroitiLocoDonor()) = True Then
            DataCombo2.Visible = True
            DataCombo2.Enabled = True
            Label6.Visible = True

        Else
            If F_UsaContatto(F_DareIntroitiDonor()) = True Then
                DataCombo2.Visible = True
                DataCombo2.Enabled = True
                Label6.Visible = True
            Else

                If F_UsaContatto(Id_ContoIntroiti()) = True Then
                    DataCombo2.Visible = True
                    DataCombo2.Enabled = True
                    Label6.Visible = True
                Else


                    If F_UsaBadge(F_AvereIntroitiLocoDonor()) = True Then
                        DataCombo2.Visible = True
                        DataCombo2.Enabled = True
                        Label6.Visible = True
                    Else
                        If F_UsaBadge(F_DareIntroitiDonor()) = True Then
                            DataCombo2.Visible = True
                            DataCombo2.Enabled = True
                            Label6.Visible = True
                        Else

                            If F_UsaBadge(Id_ContoIntroiti()) = True Then
                                DataCombo2.Visible = True
                                DataCombo2.Enabled = True
                                Label6.Visible = True
                            Else

                                DataCombo2.Visible = False
                                DataCombo2.Enabled = True
                                Label6.Visible = False
                            End If
                        End If
                    End If
                End If
            End If

        End If

        Combo7.Text = CaricaValore("conti", "Nomeconto", "idconto", F_AvereIntroitiLocoDonor()) 'Tesoreria

        Carica_Conti()


        ' Only the row with id 1 is read, and C_ContoInvio keeps its previous value if that row
        ' does not exist.
        rrcd0.Open("SELECT  idconto, IDConto1 From TabellaContiUtiliTransfersHq where id = 1 ", cn, 2, 2)
        If rrcd0.EOF = False Then
            rrcd0.MoveFirst()
            C_ContoInvio = rrcd0.Fields("idconto").Value
        End If
        rrcd0.Close()


        CaricaCB(DcProgetto, "SELECT ID,titolobreve, Description, Type, Number From progetti  where chiuso=0 or chiuso is null  ORDER BY Titolobreve", "TitoloBreve", "id")


        'figura caso per caso 
        On Error Resume Next
        ' The currency list depends on the current C_SedeCompetenza, unless the project is
        ' 10000001, in which case the global site's list is used.
        TblInput = ValutaIdeale.StringaCaricaValute(C_SedeCompetenza)

        If IsNothing.IsNt(C_ProgettoRendiconto) = False And C_ProgettoRendiconto = 10000001 Then

            TblInput = ValutaIdeale.StringaCaricaValute(Id_SedeGlobale)
        End If

        CaricaCB(DataCombo3, TblInput, "descrizione", "id")

        On Error Resume Next
        ' ComboSedeAmm is only shown or hidden here; it stays Enabled either way.
        If UsaSedeAmm() = True Then
            ComboSedeAmm.Visible = True
            ComboSedeAmm.Enabled = True
        Else
            ComboSedeAmm.Visible = False
            ComboSedeAmm.Enabled = True
        End If

        CaricaCB(ComboSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaCB(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")

        On Error Resume Next
        On Error Resume Next
        ComboSede.Text = "Seleziona"
        If IsNothing.IsNt(C_SedeCompetenza) = False Then
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
        End If

        ' The three branches below depend on Id_Progetto first; Id_Transferhq is only checked when
        ' no project was passed in.
        C_ContoTransfers = F_ContoTransfers()
        ' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '2 casistiche possibili 
        '1) lista delle rendicontazioni dei trasfers nella pagina successiva più vecchia .... (vengo messo in modifica di queste transizioni) 
        '2) Nuovo transfers  'MI VIENE PASSATA LA TRANSIZIONE IN MODIFICA 
        '3) Nessuno di questi 2 casi !!!
        ' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        If IsNothing.IsNt(Id_Progetto) = False Then 'Caso 1
            C_ProgettoRendiconto = Id_Progetto
            C_Progetto = Id_Progetto 'Progetto Fittizio (Bilancio regionale, diari, Rendiconti generici) 
            Visualizza_G()
        Else
            ' A new entry clears the site, project and bank globals so that values left from an
            ' earlier opening do not carry over.
            If Id_Transferhq = 0 Then 'Caso 3
                C_SedeCompetenza = 0
                C_ProgettoRendiconto = 0
                C_Progetto = 0
                C_Progetto = 0 'Progetto Fittizio (Bilancio regionale, diari, Rendiconti generici) 
                C_contobanca = 0
                Numerotransazione.Text = 0
            Else 'Caso 1 (vado a finire alla riga di sopra)
                Visualizza()
            End If
        End If

        Frame4.Enabled = False

        Frame5.Enabled = False

        On Error Resume Next
        ComboLingua.Visible = False

        ComboLingua.Text = Id_LinguaClient

        TraduciFormTransferhqLocoIncassoDonor()

        NomeTabella = "InserimentoProgetto" & Controlla_stringa(NomePc)


        ' Prefilling runs only when all three conditions hold. It copies the passed project,
        ' contact, currency and site into the controls and the C_ values.
        If IsLd("i_partita_doppiaAmantiXls") = True And IsNothing.IsNt(Id_Valuta) = False And Replicate = True Then

            C_ProgettoRendiconto = Id_Progetto
            DcProgetto.Text = CaricaValore("Progetti", "titolobreve", "id", Id_Progetto)
            C_Contatto = Id_Contatto
            DataCombo2.Text = CaricaValore("contatti", "Nomesocietà", "idcontatto", C_Contatto)


            C_Valuta_2 = Id_Valuta
            DataCombo3.Text = CaricaValore("valute", "descrizione", "id", C_Valuta_2)

            C_SedeAmm = Id_SedeAmm
            C_SedeCompetenza = Id_SedeAmm

            ' For projects above 10000001, the competence site comes from the project instead of
            ' the administrative site. This must run before Id_Progetto is cleared below.
            If Id_Progetto > 10000001 Then
                C_SedeCompetenza = Sede_progetto(Id_Progetto)
            End If


            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)


            ' The Id_ values are cleared so the prefill is used once, and Replicate is reset on
            ' every load whether or not prefilling ran.
            Id_Valuta = 0
            Id_SedeAmm = 0
            Id_Contatto = 0
            Id_Progetto = 0


            Numerotransazione.Text = ""
        End If
        Replicate = False

    End Sub

	Private Sub TransferhqLocoIncassoDonor_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        On Error Resume Next
        ' These values are reset so that a later Load does not reopen the same transaction or site
        ' before Back_Form runs.
        N_transizione = 0
        Sede_Passaggio = 0
        Id_Transferhq = 0

        Back_Form()

	End Sub

	Private Sub Grossbirr_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles grossbirr.Enter
		With grossbirr
			.Select(0, Len(.Text))
		End With
	End Sub
	''' <summary>
	''' On Enter or Tab, a numeric non-zero amount goes through ControllaVirgola, is shown with two
	''' decimals, and focus moves to NetTransferred. Zero keeps focus here, and non-numeric text is
	''' selected so it can be retyped.
	''' </summary>
	Private Sub Grossbirr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles grossbirr.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)




		If KeyAscii = 13 Or KeyAscii = 9 Then
			If IsNumeric(grossbirr.Text) Then
				If CDbl(grossbirr.Text) = 0 Then
					grossbirr.Focus()
				Else
					Dim Euro As String
					Euro = grossbirr.Text
					ControllaVirgola(Euro)
					grossbirr.Text = FormatNumber(Euro, 2)
					NetTransferred.Focus()
				End If

			Else
				With grossbirr
					.Select(0, Len(.Text))
				End With
				grossbirr.Focus()
			End If

		End If

		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	Private Sub Grossbirr_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles grossbirr.Leave
		If IsNumeric(grossbirr.Text) = False Then
			' Non-numeric input becomes "0,00", a comma-decimal string. NetTransferred gets the
			' same default so Cambio and the rate calculation have numbers to work on.
			grossbirr.Text = "0,00"
		Else
			grossbirr.Text = FormatNumber(grossbirr.Text, 2)
		End If

		If IsNumeric(NetTransferred.Text) = False Then
			NetTransferred.Text = "0,00"
		End If

	End Sub

	Private Sub Iddate_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Iddate.Enter
		With Iddate
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub Iddate_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Iddate.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)



		If KeyAscii = 13 Or KeyAscii = 9 Then
			If IsNothing.IsNt(Iddate.Text) = False Then


				Val_Data = Iddate.Text
				' The branches below read valida and Val_Data after Formatta_data. Invalid,
				' non-empty input reselects the text and keeps focus; otherwise focus goes to
				' DcProgetto, and the formatted date is written back only when valida is True.
				Formatta_data(Val_Data, valida)
				If valida = False And IsNothing.IsNt(Val_Data) = False Then

					With Iddate
						.Select(0, Len(.Text))
					End With
					Iddate.Focus()
				Else


					If valida = True Then

						Iddate.Text = Val_Data
						DcProgetto.Focus()
					End If
				End If
				If Not (valida = False And IsNothing.IsNt(Val_Data) = False) Then
					DcProgetto.Focus()
				End If
			End If


		End If

		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

    ''' <summary>
    ''' This also runs when TextBox1 is entered, but it always works on NetTransferred. Any typed
    ''' net amount is replaced by Cambio's conversion of the gross amount, and if that call fails
    ''' the error is skipped and the text keeps its defaulted value.
    ''' </summary>
    Private Sub NetTransferred_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NetTransferred.Enter, TextBox1.Enter

        If IsNumeric(grossbirr.Text) = False Then
            grossbirr.Text = "0,00"
        End If

        If IsNothing.IsNt(NetTransferred.Text) Then
            NetTransferred.Text = "0,00"
        End If

        With NetTransferred
            .Select(0, Len(.Text))
        End With

        On Error Resume Next
        NetTransferred.Text = FormatNumber(Cambio(), 2)

        With NetTransferred
            .Select(0, Len(.Text))
        End With
    End Sub

	''' <summary>
	''' Returns 0 without querying when the date is missing or invalid, no currency is chosen, or
	''' the currency text matches "euro".
	''' </summary>
	Private Function Cambio() As Decimal
		Dim TassoDiCambio As Decimal
		Cambio = 0


        If IsDate(Iddate.Text) = False Or IsNothing.IsNt(Iddate.Text) = True Then
            Exit Function
        End If

        If IsNothing.IsNt(DataCombo3.Text) = True Then
            Exit Function
        End If

        If DataCombo3.Text Like "euro" Then
			Exit Function
		End If

		Dim Data_cambio As Date
		' Rates are looked up for the first day of the entry's month, so any date in March looks
		' up the rate covering March 1st.
		Data_cambio = DateSerial(Year(Iddate.Text), Month(Iddate.Text), 1)

        sql = "select * from "

        ' F_UsaUic picks which rate table is queried. The row must have a validity range
        ' containing that day and the chosen currency, and the newest start date wins.
        If F_UsaUic() Then
            sql = sql & vbCrLf & " CambiUIC  "
        Else
            sql = sql & vbCrLf & " CambiInfoEuro  "
        End If
        sql = sql & vbCrLf & " where ("
        sql = sql & vbCrLf & " (inizio <=" & StringaData(Data_cambio) & ")"
        sql = sql & vbCrLf & " and  "
        sql = sql & vbCrLf & " (fine >=" & StringaData(Data_cambio) & ")"

        sql = sql & vbCrLf & ") AND "

        sql = sql & vbCrLf & " ( isoValuta = '" & Replace(DataCombo3.Text, "'", "''") & "' )"
		sql = sql & vbCrLf & " ORDER BY Inizio desc"


		rrcd30.Open(sql, cn, 1, 2)


		On Error Resume Next
        Dim xRate As Double
		If rrcd30.EOF Or rrcd30.BOF Then
			Cambio = 0
		Else
            xRate = rrcd30.Fields("Tasso").Value
            If IsNothing.IsNt(xRate) = False Then
                ' The rate is rounded to six decimals by scaling by 1000000, and the division
                ' below scales back. For example, gross 1000 with rate 1.234567 gives 1234567, and
                ' 1000 / 1234567 * 1000000 rounds to 810.00.
                TassoDiCambio = Math.Round(xRate * 1000000)
            End If

            If IsNothing.IsNt(TassoDiCambio) Then
                MsgBox(S_WrongData)
                Cambio = 0
            Else
                Cambio = Math.Round((grossbirr.Text + 0) / TassoDiCambio * 1000000, 2)
            End If
		End If


        rrcd30.Close()

    End Function

    Private Sub NetTransferred_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NetTransferred.KeyPress, TextBox1.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)




        If KeyAscii = 13 Or KeyAscii = 9 Then


            ' A numeric net amount is normalised to two decimals and focus goes to Description;
            ' anything else becomes 0 with two decimals and focus stays.
            If IsNumeric(NetTransferred.Text) Then

                Dim Euro As String
                Euro = NetTransferred.Text
                ControllaVirgola(Euro)
                NetTransferred.Text = FormatNumber(Euro, 2)

                Description.Focus()

            Else
                NetTransferred.Text = FormatNumber(0, 2)
            End If

            ' For currency ids above 1001, the rate shown is gross divided by net, rounded to six
            ' places; for example, 1000 / 810 gives 1.234568. For id 1001, gross is reset to zero
            ' and the rate is fixed at 1.
            If IsNothing.IsNt(NetTransferred.Text) = False And C_Valuta_2 > 1001 Then


				If NetTransferred.Text <> 0 Then
					xRate = Math.Round(grossbirr.Text / NetTransferred.Text, 6)
					ExchangeRate.Text = FormatNumber(xRate, 6)
				End If
			Else

                ' perchè c'è un 6 li fa scrivere solo ad un bancario che deve chiamare il centro contabile della sede HQ
				If C_Valuta_2 = 1001 Then
					grossbirr.Text = "0,00"
					ExchangeRate.Text = FormatNumber(1, 6)
				End If
			End If
		End If


		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	''' <summary>
	''' Sets the form up from C_ProgettoRendiconto: project title, the project's own site as
	''' competence site, accounts, the currency list for that site and the currently selected
	''' currency.
	''' </summary>
	Private Sub Visualizza_G()

		'Buono Banca

        On Error Resume Next

        DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)


        TblInput = "select * from Progetti where id = "
        TblInput = TblInput & C_ProgettoRendiconto

        If IsNothing.IsNt(C_sede_1) Then
            C_sede_1 = Id_SedeGlobale
        End If


        ' The project's idsede becomes the competence site. If the row is missing, the error is
        ' skipped under On Error Resume Next and the previous C_SedeCompetenza remains.
        rrcd0.Open(TblInput, cn, 1, 2)
        C_SedeCompetenza = rrcd0.Fields("idsede").Value
        rrcd0.Close()

        If IsNothing.IsNt(C_SedeCompetenza) = False Then
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
        End If

        Carica_Conti()

        ' The site name is set again after Carica_Conti has run.
        If IsNothing.IsNt(C_SedeCompetenza) = False Then
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
        End If

        CaricaCB(DataCombo3, ValutaIdeale.StringaCaricaValute(C_SedeCompetenza), "descrizione", "id")


        If C_ProgettoRendiconto = 10000001 Then
            CaricaCB(DataCombo3, ValutaIdeale.StringaCaricaValute(Id_SedeGlobale), "descrizione", "id")
        End If

        On Error Resume Next
        DataCombo3.Text = CaricaValore("valute", "descrizione", "id", C_Valuta_2)

        ' Unlike Load, the account shown here comes from F_AvereIntroitiDonor.
        Combo7.Text = CaricaValore("conti", "Nomeconto", "idconto", F_AvereIntroitiDonor()) 'Tesoreria

        Cursor = Cursors.Default
	End Sub
End Class
