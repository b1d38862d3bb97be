' Drives a currency-exchange transfer form. Entering the exchange-difference box computes the rate
' from the local gross amount and the euro amount, then the difference between the net transferred
' and the euro amount. Enter or Tab in that box reformats it and moves on to bank charges. On
' first display the form fills its project, office and exchange-difference account lists and sets
' the shared C_ variables from the global Id_ values. When the Replicate flag is set, it also
' prefills project, currency and offices from a previous entry and clears the transaction numbers.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Partial Friend Class TransfersHQCambiaValutaIE
    Inherits System.Windows.Forms.Form

    Public WithEvents ComboSede1 As System.Windows.Forms.ComboBox
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label

    ''' <summary>
    ''' Nothing is computed until DataCombo2 holds a real choice (not empty, not "Seleziona") and
    ''' grossbirr is filled; otherwise focus goes back to the missing field. Example: gross 1500,
    ''' euro 50 and net 52 give a rate of 30.000000 and a difference of 2.00.
    ''' </summary>
    Private Sub DiffCambioCambiati_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DiffCambioCambiati.Enter


        If IsNothing.IsNt(DataCombo2.Text) = True Then
            DataCombo2.Focus()
            Exit Sub

        ElseIf DataCombo2.Text = "Seleziona" Then
            DataCombo2.Focus()
            Exit Sub


        ElseIf IsNothing.IsNt(grossbirr.Text) = True Then
            grossbirr.Focus()
            Exit Sub
        ElseIf IsNothing.IsNt(CambiatiInforEuro.Text) = True OrElse CDbl(CambiatiInforEuro.Text) = 0 Then
            ' With no euro amount, or a zero one, the rate defaults to 1.
            ExchangeRate_C.Text = FormatNumber(1, 6)
        Else
            ' The rate is local gross divided by the euro amount, rounded to 6 decimals, e.g. 1500
            ' / 50 = 30.000000.
            ExchangeRate_C.Text = FormatNumber(Math.Round(CDbl(grossbirr.Text) / CDbl(CambiatiInforEuro.Text), 6), 6)
        End If

        ' An empty net amount takes the euro amount, so the difference below comes out as 0.00.
        If IsNothing.IsNt(NetTransferred.Text) = True Then
            NetTransferred.Text = CambiatiInforEuro.Text
        End If

        If IsNothing.IsNt(NetTransferred.Text) = False And IsNothing.IsNt(CambiatiInforEuro.Text) = False Then
            ' The difference is net minus euro, e.g. 52 - 50 = 2.00; the "+ 0" terms leave the
            ' values unchanged.
            DiffCambioCambiati.Text = FormatNumber(CDbl(NetTransferred.Text) + 0 - (CDbl(CambiatiInforEuro.Text) + 0), 2)

        Else
            DiffCambioCambiati.Text = FormatNumber(0, 2)

        End If

        With DiffCambioCambiati
            ' Selecting the whole text lets the user overwrite the computed value by typing.
            .Select(0, Len(.Text))
        End With

    End Sub

    ''' <summary>
    ''' Only Enter (13) and Tab (9) act here: numeric text is normalised to two decimals and focus
    ''' jumps to Bankcharges, while non-numeric text is left as typed.
    ''' </summary>
    Private Sub DiffCambioCambiati_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DiffCambioCambiati.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then

            If IsNumeric(DiffCambioCambiati.Text) = True Then
                If IsNothing.IsNt(DiffCambioCambiati.Text) = True Then

                    DiffCambioCambiati.Text = FormatNumber(0, 2)


                Else
                    Dim Valore As String = DiffCambioCambiati.Text
                    ' Valore goes through ErrorHandling.ControllaVirgola before FormatNumber turns
                    ' it into a two-decimal string.
                    Call ErrorHandling.ControllaVirgola(Valore)
                    DiffCambioCambiati.Text = FormatNumber(Valore, 2)

                End If
            End If

            Bankcharges.Focus()

        End If

        ' KeyAscii is never changed above, so the key passes through; the keystroke would be
        ' swallowed only if it were 0.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub TransfersHQCambiaValutaIE_Shown(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Shown

        ' Errors are ignored from here on, so a failing lookup or list load does not stop the rest
        ' of the setup.
        On Error Resume Next

        Call Carica_Conti()

        Call CaricaCB(Me.DcProgetto, "SELECT ID,titolobreve, Description, Type, Number,idsede From progetti  where chiuso=0 or chiuso is null  ORDER BY Titolobreve", "TitoloBreve", "id")
        Call CaricaCB(Me.DcProgetto1, "SELECT ID,titolobreve, Description, Type, Number,idsede From progetti  where chiuso=0 or chiuso is null  ORDER BY Titolobreve", "TitoloBreve", "id")


        On Error Resume Next

        ' The group ids start at zero; C_idgruppo3 is overwritten just below by Conto_Collegato.
        C_idgruppo1 = 0
        C_idgruppo2 = 0
        C_idgruppo3 = 0 'cg TESORERIA TESORERIA BANCHE

        C_ContoTransfers = F_ContoTransfers()

        C_SedeC = 0

        If IsNothing.IsNt(C_SedeCompetenza) = False Then C_SedeC = C_SedeCompetenza


        Dim C_ContoPrestitiAProgetti_ As Double = F_ContoPrestitiAProgetti()
        C_idgruppo3 = Conto_Collegato(C_ContoTransfers)  'devo selezionare il primo conto della tesoreria collegato al conto transfers
        ' Combo7 shows the name of the account returned by F_ContoPrestitiAProgetti.
        Me.Combo7.Text = CaricaValore("conti", "Nomeconto", "idconto", C_ContoPrestitiAProgetti_)

        If (IsNothing.IsNt(Id_Progetto)) = False Then
            C_ProgettoRendiconto = Id_Progetto
            ' Both currency variables take the current selection of DataCombo1, before
            ' Visualizza_G and Visualizza use them.
            C_ValutaSC = DataCombo1.SelectedValue
            C_ValutaC = DataCombo1.SelectedValue

            Call Visualizza_G()

            Me.DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
            Call Visualizza()


        Else
            ' With no global project, project, office and currency state is cleared so nothing
            ' stale is carried in.
            C_ProgettoRendiconto = 0
            C_SedeC = 0
            C_sede_1 = 0
            C_ValutaSC = 0
            C_ValutaC = 0
        End If

        ' Falls back to the global office when no office was set.
        If IsNothing.IsNt(C_sede_1) = True Then
            C_sede_1 = Id_SedeGlobale
        End If

        On Error Resume Next
        ComboLingua.Visible = False

        ComboLingua.Text = Id_LinguaClient
        Call TraduciFormTransfersHQCambiaValutaIE()
        ' The administrative-office combos and their labels are shown only when UsaSedeAmm returns
        ' True.
        If UsaSedeAmm() = True Then
            Me.ComboSedeAmm.Visible = True
            Me.Label10.Visible = True
        Else
            Me.ComboSedeAmm.Visible = False
            Me.Label10.Visible = False
        End If

        If UsaSedeAmm() = True Then
            Me.ComboSedeAmm1.Visible = True
            Me.Label11.Visible = True
        Else
            Me.ComboSedeAmm1.Visible = False
            Me.Label11.Visible = False
        End If

        C_Contatto = 0

        Call CaricaCB(Me.ComboSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")
        Call CaricaCB(Me.ComboSede, "Select * from elencosedi order by città", "Città", "idsede")

        Call CaricaCB(Me.ComboSedeAmm1, "Select * from elencosedi order by città", "Città", "idsede")
        Call CaricaCB(Me.ComboSede1, "Select * from elencosedi order by città", "Città", "idsede")


        On Error Resume Next
        If (UsaSedeAmm() = True) Then
            ComboSedeAmm.Visible = True
            ComboSedeAmm1.Visible = True
        End If


        ' Limits DcDCambio to the four accounts whose ids come from the Id_contoDiffCambio and
        ' Id_contoSpravvRischiCambio functions. The ids are concatenated into the SQL text, and
        ' each is labelled NomeConto followed by contoreport.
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
        TblInput = TblInput & " conti.idconto = " & Id_contoDiffCambioA()
        TblInput = TblInput & " or "
        TblInput = TblInput & " conti.idconto = " & Id_contoDiffCambioP()
        TblInput = TblInput & " or "
        TblInput = TblInput & " conti.idconto = " & Id_contoSpravvRischiCambioA()
        TblInput = TblInput & " or "
        TblInput = TblInput & " conti.idconto = " & Id_contoSpravvRischiCambioP()
        TblInput = TblInput & " )"
        TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport "


        Call CaricaCB(Me.DcDCambio, TblInput, "NomeConto", "idconto")

        On Error Resume Next

        ' The placeholder stays only if no competence office is known; the block below replaces
        ' it.
        ComboSede.Text = "Seleziona"


        If IsNothing.IsNt(C_SedeC) = False Then

            ' An empty administrative office defaults to the competence office.
            If IsNothing.IsNt(C_SedeAmm) = True And IsNothing.IsNt(C_SedeC) = False Then
                C_SedeAmm = C_SedeC
                Me.ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            End If

            Me.ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)

        End If

        C_Contatto = 0

        ' The replicate path runs only when IsLd returns True for this key, a global currency id
        ' is set and Replicate is on.
        If IsLd("i_partita_doppiaAmantiXls") = True And IsNothing.IsNt(Id_Valuta) = False And Replicate = True Then

            C_ProgettoRendiconto = Id_Progetto
            If IsNothing.IsNt(C_progetto_Crendiconto_C) = True Then
                ' The second project defaults to the same project when it has no value of its own.
                C_progetto_Crendiconto_C = C_ProgettoRendiconto
            End If
            Me.DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
            Me.DcProgetto1.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Crendiconto_C)

            C_ValutaSC = Id_Valuta
            Me.DataCombo1.Text = CaricaValore("valute", "descrizione", "id", C_ValutaSC)

            C_SedeAmm = Id_SedeAmm
            C_SedeC = Id_SedeAmm

            ' For project ids above 10000001, the competence office comes from Sede_progetto
            ' instead of the administrative office.
            If Id_Progetto > 10000001 Then
                C_SedeC = Sede_progetto(Id_Progetto)
            End If

            Me.ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
            Me.ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

            ' The global office and currency ids are reset after use, and the transaction-number
            ' boxes are emptied so the copy does not keep the earlier numbers.
            Id_SedeAmm = 0
            Id_Valuta = 0

            Me.Numerotransazione_S.Text = ""
            Me.NumeroTransazioneGcC.Text = ""
            Me.NumeroTransazioneGcS.Text = ""

            Me.Numerotransazione_DC.Text = ""
            Me.Numerotransazione_C.Text = ""


        Else

            ' Without replication, this repeats the project and currency setup done earlier and
            ' clears two of the transaction-number boxes.
            If IsNothing.IsNt(Id_Progetto) = False Then
                On Error Resume Next
                C_ProgettoRendiconto = Id_Progetto
                C_ValutaSC = DataCombo1.SelectedValue
                C_ValutaC = DataCombo1.SelectedValue


                Call Visualizza_G()

                Me.Numerotransazione_S.Text = ""

                Me.Numerotransazione_C.Text = ""

            End If

        End If


        ' Clearing the flag limits replication to this one display; a later opening starts from
        ' the normal path.
        Replicate = False

    End Sub


End Class
