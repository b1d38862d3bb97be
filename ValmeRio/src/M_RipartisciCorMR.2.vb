' Loads one double-entry transaction, chosen by the number and site held on
' Controlla_correzione_Buste, into a form that prepares its amount for distribution across
' projects, sites and accounts. The Load handler reads the transaction's rows on mastro 1 or 4
' accounts, totals them into ImportoDaRipartire, fills the origin fields and lookup combos, and
' checks the dates before any entry begins. The other handlers chain focus from project to site,
' to administrative site when UsaSedeAmm allows it, to account, and then to the date or badge
' field. They share variables such as C_ProgettoRendiconto, C_SedeC, C_SedeAmm and C_Conto, so an
' administrative site that is still empty gets filled from the competence site at several steps.
Imports ADODB

Partial Friend Class M_RipartisciCorMR
    Inherits System.Windows.Forms.Form
    Private Sub M_RipartisciCorMR_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        TraduciFormM_RipartisciCorMR()
        ModuliUniversali.Close_rrcd()

        Non_Possibile = False

        Nrmov.Text = Controlla_correzione_Buste.N_transizioneRipartita
        C_Sede = Controlla_correzione_Buste.Sede_PassaggioRipartita

        ' From here failing steps are skipped silently, so a grid with fewer than two rows
        ' (Rows(1) is the second row) leaves the origin dates empty instead of stopping the load.
        On Error Resume Next
        If UsaSedeAmm() = True Then
            ComboSedeAmm.Visible = True
            Label24.Visible = True
        Else
            ComboSedeAmm.Visible = False
            Label24.Visible = False
        End If

        On Error Resume Next
        Ridimensiona()

        ' These grid values are only provisional: the loop below overwrites both dates with each
        ' row it reads.
        DataOrigine.Text = DataGrid1.Rows(1).Cells("DataTransazione").Value
        DatareportOrigine.Text = DataGrid1.Rows(1).Cells("DataReport").Value
        N_riga = 0

        Me.Cursor = System.Windows.Forms.Cursors.Default

        Ripeti = False

        C_Donor = 0

        ' Only rows whose account belongs to mastro 1 or 4 count toward the amount to distribute;
        ' the number and site are concatenated straight into the SQL text.
        tblinput1 = "SELECT P.* FROM PartitaDoppia P inner join conti c on c.idconto = P.idconto"
        tblinput1 = tblinput1 & " WHERE  "
        tblinput1 = tblinput1 & " numerotransazione = " & Controlla_correzione_Buste.N_transizioneRipartita
        tblinput1 = tblinput1 & " and P.idsede = " & Controlla_correzione_Buste.Sede_PassaggioRipartita
        tblinput1 = tblinput1 & " and (c.idmastro = 1 or c.idmastro = 4) "
        rrcd4.Open(tblinput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        LocaleDare = 0
        LocaleAvere = 0
        SedeDare = 0
        SedeAvere = 0

        Dim SaldoDare As Double

        ' Origin project, competence site, dates and currency come from the last row read, while
        ' the four amounts are summed over every row.
        While rrcd4.EOF = False

            C_progettoOrigine = rrcd4.Fields("idprogetto").Value
            C_progettorendicontoOrigine = rrcd4.Fields("idprogettorendiconto").Value
            C_SedeCompetenzaOrigine = rrcd4.Fields("idsedecompetenza").Value
            DataOrigine.Text = rrcd4.Fields("dataTransazione").Value
            DatareportOrigine.Text = rrcd4.Fields("DataReport").Value
            C_Valuta = rrcd4.Fields("IdValuta").Value


            C_sedeAmmOrigine = rrcd4.Fields("idsedeamm").Value

            ' A row without an administrative site leaves the value from an earlier row in place.
            If IsNothing.IsNt(C_sedeAmmOrigine) = False Then
                C_SedeAmm = C_sedeAmmOrigine

                ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_sedeAmmOrigine)
                sedeAmmOriginale.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_sedeAmmOrigine)
            End If


            LocaleDare = LocaleDare + rrcd4.Fields("importodepositi").Value
            LocaleAvere = LocaleAvere + rrcd4.Fields("importoprelievi").Value
            SedeDare = SedeDare + rrcd4.Fields("eurodepositi").Value
            SedeAvere = SedeAvere + rrcd4.Fields("europrelievi").Value


            If IsNothing.IsNt(rrcd4.Fields("Badge").Value) = False Then N_Badge = rrcd4.Fields("Badge").Value

            Nrmov.Text = rrcd4.Fields("numerotransazione").Value
            ' Nrmov ends up showing the requested transaction number, not the value just read from
            ' the row.
            Nrmov.Text = Controlla_correzione_Buste.N_transizioneRipartita
            C_Sede = Controlla_correzione_Buste.Sede_PassaggioRipartita

            rrcd4.MoveNext()
        End While

        ImportoDaRipartire = 0

        ' Local-currency amounts are preferred; the site-currency difference is used only when
        ' IsNt flags the local one. Example: deposits 150 and withdrawals 50 in local currency
        ' give 100.
        If Not IsNothing.IsNt(LocaleDare - LocaleAvere) Then
            ImportoDaRipartire = LocaleDare - LocaleAvere
        Else
            ImportoDaRipartire = SedeDare - SedeAvere
        End If


        rrcd4.Close()

        PropOrigine.Text = FormatNumber(0, 2)
        If IsNothing.IsNt(ImportoDaRipartire) = False Then
            TotaleOriginale.Text = FormatNumber(ImportoDaRipartire, 2)
        Else
            TotaleOriginale.Text = FormatNumber(0, 2)
        End If

        CaricaValoriControlli.CaricaCB(ComboSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaValoriControlli.CaricaCB(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")

        C_SedeC = 0
        ' C_SedeC starts at 0 and takes C_SedeCompetenza only when IsNt does not flag it.
        If IsNothing.IsNt(C_SedeCompetenza) = False Then C_SedeC = C_SedeCompetenza

        If Not IsNothing.IsNt(C_SedeC) Then
            ' An administrative site that is still empty falls back to the competence site, the
            ' same rule the project and site handlers apply later.
            If IsNothing.IsNt(C_SedeAmm) And Not IsNothing.IsNt(C_SedeC) Then
                C_SedeAmm = C_SedeC
            End If
        End If


        ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        sedeAmmOriginale.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_sedeAmmOrigine)
        SedeCompetenzaOrigine.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenzaOrigine)

        Variabile_passaggio = C_Sede

        CaricaValoriControlli.CaricaCB(DcProgetto, "SELECT ID,TitoloBreve, Description, Type, Number From progetti  where chiuso=0 or chiuso is null   ORDER BY Titolobreve", "titolobreve", "id")

        ' Both project labels are looked up again after VisualizzaOrigine, so they end up showing
        ' the names for the origin ids read above.
        ProgettoOrigineComp.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_progettorendicontoOrigine)
        ProgettoOr.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_progettoOrigine)
        VisualizzaOrigine()

        ProgettoOrigineComp.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_progettorendicontoOrigine)
        ProgettoOr.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_progettoOrigine)

        DareOrigine = "0,00"
        AvereOrigine = "0,00"

        ' A positive amount is placed on the Avere side and a negative one on the Dare side with
        ' its sign flipped; for example -80 gives DareOrigine "80".
        If ImportoDaRipartire > 0 Then

            AvereOrigine = CStr(ImportoDaRipartire)

        Else
            DareOrigine = CStr(ImportoDaRipartire * -1)

        End If

        If IsNothing.IsNt(DareOrigine) Then DareOrigine = Decimal.Zero
        If IsNothing.IsNt(AvereOrigine) Then AvereOrigine = Decimal.Zero

        AvereOrigine = "0,00"
        DareOrigine = "0,00"
        Calcola_balance()
        VisualizzaProporzione()

        ' Controlla la data

        On Error GoTo L0

        ' Under the GoTo above, any error in this check jumps to L0 and ends Load quietly. The
        ' check runs only when both texts parse as dates; if ControllaDate rejects them, both
        ' dates become the day after DataDef (DateSerial rolls 31 January over to 1 February) and
        ' Exit Sub skips the rest of the setup.
        If IsDate(DataOrigine.Text) AndAlso IsDate(DatareportOrigine.Text) AndAlso ControllaDate(CDate(DataOrigine.Text), CDate(DatareportOrigine.Text), C_progettorendicontoOrigine, Controlla_correzione_Buste.Sede_PassaggioRipartita) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            DataInizioElaborazione()
            DataOrigine.Text = DateSerial(Year(DataDef), Month(DataDef), Day(DataDef) + 1)
            DatareportOrigine.Text = DateSerial(Year(DataDef), Month(DataDef), Day(DataDef) + 1)

            Exit Sub

        End If


        If Controlla_correzione_Buste.VerificaBustePaga = True Then
            VerificaSeBustaBaga = True
        End If


        ' Errors are ignored again for the rest of Load.
        On Error Resume Next

        ' saldoeuro shows Dare minus avere to two decimals; for example 200 and 75 give 125.
        SaldoDare = 0

        If IsDBNull(CDbl(Dare.Text)) = False Then
            SaldoDare = Dare.Text
        End If
        If IsDBNull(CDbl(avere.Text)) = False Then
            SaldoDare = SaldoDare - avere.Text
        End If
        saldoeuro.Text = FormatNumber(SaldoDare, 2)


        If Not IsNothing.IsNt(C_Conto) Then
            DcBItem.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_Conto)
        Else
            DcBItem.Text = ""
        End If

        ' Runs only when the date check passed, since a rejected date leaves Load earlier.
        OrganizzaTabRipartizioniDef()
        DataOrigine.Focus()

        Exit Sub
L0:
    End Sub
    Private Sub M_RipartisciCorMR_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown

    End Sub

    ''' <summary>
    ''' Entering the project combo closes the form when IsNt flags the amount to distribute, so no
    ''' distribution can start without one.
    ''' </summary>
    Private Sub DcProgetto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Enter
        If IsNothing.IsNt(ImportoDaRipartire) = True Then
            On Error Resume Next
            Me.Close()
        End If
    End Sub
    Private Sub DcProgetto_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress
        ' Enter (13) and Tab (9) are consumed here so the handler, not the default key handling,
        ' decides where focus goes.
        If e.KeyChar = Chr(13) Or e.KeyChar = Chr(9) Then
            e.Handled = True


            ' Only project ids above 10000001 look up their own site; for others just the account
            ' list is reloaded.
            If IsNothing.IsNt(C_ProgettoRendiconto) = False And C_ProgettoRendiconto > 10000001 Then
                C_SedeC = Sede_progetto(C_ProgettoRendiconto)

                If IsNothing.IsNt(C_SedeC) = False Then

                    If IsNothing.IsNt(C_SedeAmm) = True And Not IsNothing.IsNt(C_SedeC) Then
                        C_SedeAmm = C_SedeC
                    End If

                End If

                ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                ComboSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeC)
            End If

            CaricaDcBItem()
            ComboSede.Focus()
        End If
    End Sub

    Private Sub ComboSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles ComboSede.SelectionChangeCommitted
        If ComboSede.SelectedValue Is Nothing Then Exit Sub

        ' The committed selection becomes the competence site, and the administrative site is
        ' filled from it only if still empty.
        C_SedeC = Me.ComboSede.SelectedValue
        Me.ComboSede.Text = Me.ComboSede.GetItemText(Me.ComboSede.SelectedItem)

        If IsNothing.IsNt(C_SedeAmm) = True And Not IsNothing.IsNt(C_SedeC) Then
            C_SedeAmm = C_SedeC
        End If
        ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

        ' Focus skips the administrative site combo when UsaSedeAmm reports it unused, matching
        ' the visibility set in Load.
        If UsaSedeAmm() = True Then
            ComboSedeAmm.Focus()
        Else
            DcBItem.Focus()
            Exit Sub
        End If
    End Sub

    Private Sub ComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Enter
        ' For projects above 10000001 the site came from the project, so entering this combo
        ' passes focus straight on to the administrative site or account.
        If IsNothing.IsNt(C_ProgettoRendiconto) = False And C_ProgettoRendiconto > 10000001 Then
            If IsNothing.IsNt(C_SedeAmm) = True And Not IsNothing.IsNt(C_SedeC) Then
                C_SedeAmm = C_SedeC
                ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            End If

            If UsaSedeAmm() = True Then
                ComboSedeAmm.Focus()
            Else
                DcBItem.Focus()
                Exit Sub
            End If
        End If
    End Sub
    Private Sub ComboSede_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress
        If e.KeyChar = Chr(13) Or e.KeyChar = Chr(9) Then
            e.Handled = True

            If IsNothing.IsNt(C_SedeAmm) = True And Not IsNothing.IsNt(C_SedeC) Then
                C_SedeAmm = C_SedeC
                ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            End If

            ' Focus moves on only once a competence site is set; otherwise it stays on this combo.
            If Not IsNothing.IsNt(C_SedeC) Then
                ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                If UsaSedeAmm() = True Then
                    ComboSedeAmm.Focus()
                Else
                    DcBItem.Focus()
                End If
            End If
        End If
    End Sub


    Private Sub DCBItem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcBItem.Enter

        On Error Resume Next


        ' The text is rebuilt from C_Conto on each entry, then fully selected so typing replaces
        ' it.
        If Not IsNothing.IsNt(C_Conto) Then
            DcBItem.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_Conto)
        Else
            DcBItem.Text = ""
        End If

        DcBItem.Select(0, Len(DcBItem.Text))
    End Sub
    Private Sub DCBItem_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcBItem.KeyPress
        If e.KeyChar = Chr(13) Or e.KeyChar = Chr(9) Then
            e.Handled = True
            ' With no account chosen, Enter or Tab keeps focus on the account combo.
            If IsNothing.IsNt(C_Conto) Then
                DcBItem.Focus()
                Exit Sub
            End If

            On Error Resume Next
            ' The chosen account's own project is copied into C_Progetto before focus moves to the
            ' date.
            TblInput = "select * from Conti where idconto = "
            TblInput = TblInput & C_Conto
            rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            rrcd0.MoveFirst()
            C_Progetto = rrcd0.Fields("idprogetto").Value
            Close_rrcd()

            Data.Focus()
        End If
    End Sub
    Private Sub DCBItem_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DcBItem.SelectionChangeCommitted
        If DcBItem.SelectedValue Is Nothing Then Exit Sub

        ' Committing an account reloads its project and refreshes the budget and spent figures
        ' shown next to it.
        C_Conto = DcBItem.SelectedValue
        DcBItem.Text = DcBItem.GetItemText(DcBItem.SelectedItem)

        If IsNothing.IsNt(C_Conto) Then
            DcBItem.Focus()
        Else

            TblInput = "select * from Conti where idconto = "
            TblInput = TblInput & C_Conto
            rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            rrcd0.MoveFirst()
            C_Progetto = rrcd0.Fields("idprogetto").Value

            ' The budget figure stays 0 unless the account belongs to mastro 4; Saldo1 is filled
            ' for every account.
            S_budget.Text = 0

            If rrcd0.Fields("Idmastro").Value = 4 Then
                S_budget.Text = FormatNumber(Valore_budget(C_Progetto, C_Conto), 2)
            End If

            Saldo1.Text = Speso_budget(0, C_Conto, C_Progetto, 0, 0)

            rrcd0.Close()
            Close_rrcd()

            Data.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Leaving the account combo detours focus to the badge list only for accounts where F_UsaBadge
    ''' is true, after CaricaBadge fills it.
    ''' </summary>
    Private Sub DCBItem_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcBItem.Leave
        If Not IsNothing.IsNt(C_Conto) Then
            If F_UsaBadge(C_Conto) = True Then
                CaricaBadge()
                DataCombo2.Focus()
            End If
        End If
    End Sub
    Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DcProgetto.SelectionChangeCommitted
        If DcProgetto.SelectedValue Is Nothing Then Exit Sub

        C_ProgettoRendiconto = DcProgetto.SelectedValue
        DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)

        ' Ids above 10000001 also set the competence and administrative sites from the project;
        ' exactly 10000001 only reloads the accounts; lower ids change nothing here.
        If IsNothing.IsNt(C_ProgettoRendiconto) = False And C_ProgettoRendiconto > 10000001 Then
            C_SedeC = Sede_progetto(C_ProgettoRendiconto)

            If IsNothing.IsNt(C_SedeC) = False Then

                If IsNothing.IsNt(C_SedeAmm) = True And Not IsNothing.IsNt(C_SedeC) Then
                    C_SedeAmm = C_SedeC
                End If

            End If

            ComboSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeC)
            ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

            CaricaDcBItem()
            ComboSede.Focus()

        ElseIf IsNothing.IsNt(C_ProgettoRendiconto) = False And C_ProgettoRendiconto = 10000001 Then
            CaricaDcBItem()
            ComboSede.Focus()
        End If
    End Sub
End Class
