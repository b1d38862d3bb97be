' Records a currency purchase as two linked double-entry transactions. Loading the form fills the
' project, site and currency lists and restores the project and site context held in shared
' variables. The save button checks the inputs and dates, then, inside one transaction on the
' shared connection cn, clears earlier rows for both transaction numbers, calls the save routines
' and links the two numbers in partitadoppiaCollegate. The click depends on values such as
' C_ProgettoRendiconto, C_ContoDebito, C_ContoCredito and Sede_Passaggio being set by the combo
' selections beforehand.
Imports ADODB

Partial Friend Class TransfersAcquistoValutaCorr
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each failed check focuses the control at fault and returns before anything is written. When
    ''' IsNt holds for F_ContoTransfers() the method only shows a warning and goes on with the save.
    ''' </summary>
    Private Sub Command1_Click(eventSender As Object, eventArgs As EventArgs) Handles Command1.Click
        On Error Resume Next
        If IsNt(F_ContoTransfers()) Then MsgBox(S_WarnAccTransfers)
        If Not IsDate(Iddate.Text) Then
            MsgBox(S_WrongDate, vbCritical)
            Iddate.Focus()
            Exit Sub
        End If

        If IsNt(C_ProgettoRendiconto) Then
            DcProgetto.Focus()
            Exit Sub
        End If

        ' The gross amount and the euro amount are required and must be numeric. Bank charges may
        ' be left empty, but if they are filled in they must be numeric.
        If Not IsNumeric(grossbirr.Text) Or IsNt(grossbirr.Text) Then
            MsgBox(S_NonCompleto)
            grossbirr.Focus()
            Exit Sub
        End If
        If Not IsNumeric(AmountInEuro.Text) Or IsNt(AmountInEuro.Text) Then
            MsgBox(S_NonCompleto)
            AmountInEuro.Focus()
            Exit Sub
        End If

        If Not IsNt(Bankcharges.Text) And Not IsNumeric(Bankcharges.Text) Then
            MsgBox(S_NonCompleto)
            Bankcharges.Focus()
            Exit Sub
        End If
        ' The net exchanged amount is the euro amount minus the bank charges, rounded to two
        ' decimals. For example, 1000 with 12.50 in charges gives 987.50. With no charges the net
        ' is the euro amount alone.
        If Not IsNt(AmountInEuro.Text) Then NettoCambiato.Text = FormatNumber(CDbl(AmountInEuro.Text) + 0, 2)

        If Not IsNt(Bankcharges.Text) Then NettoCambiato.Text = FormatNumber(CDbl(AmountInEuro.Text) + 0 - (CDbl(Bankcharges.Text) + 0), 2)
        If Not IsNumeric(NettoCambiato.Text) Or IsNt(NettoCambiato.Text) Then
            MsgBox(S_NonCompleto)
            AmountInEuro.Focus()
            Exit Sub
        End If
        If IsNt(C_ContoDebito) Then
            DCBanca1.Focus()
            Exit Sub
        End If
        If IsNt(C_ContoCredito) Then
            DcBanca2.Focus()
            Exit Sub
        End If
        Id_Progetto = C_ProgettoRendiconto
        If Not ControllaDate(Iddate.Text, Iddate.Text, C_ProgettoRendiconto, Sede_Passaggio) Then
            MsgBox(S_WrongDate, vbCritical)
            Iddate.Focus()
            Exit Sub
        End If



        ' A charges account is required only when charges were entered.
        If Not IsNt(Bankcharges.Text) And IsNt(C_ContoSpese) Then
            MsgBox(S_NonCompleto)
            DcSpese.Focus()
            Exit Sub
        End If

        If IsNt(C_ValutaCredito) Then
            MsgBox(S_NonCompleto)
            DataCombo2.Focus()
            Exit Sub
        End If


        ' The form stays disabled from here during the checks and the save, so each early exit
        ' below sets Enabled back to True.
        Enabled = False
        If Not IsNumeric(C_ValutaCredito) Then
            MsgBox(S_SelCurr)
            Enabled = True
            DataCombo2.Focus()
            Exit Sub
        End If
        ' controllo le date del progetto
        Id_Progetto = C_ProgettoRendiconto

        ' When this check fails the method only refocuses the date field; no message is shown
        ' here.
        If DataDefinitivaLeggi(CDate(Iddate.Text)) Then


        Else
            Enabled = True
            Iddate.Focus()
            Exit Sub
        End If

        If Not DataDefinitivaProgetto(CDate(Iddate.Text), C_ProgettoRendiconto) Then
            MsgBox(S_WrongDate, vbCritical)
            Enabled = True
            Iddate.Focus()
            Exit Sub
        End If

        If Not DataDefinitivaProgetto(CDate(Iddate.Text), C_ProgettoRendiconto) Then
            MsgBox(S_WrongDate, vbCritical)
            Enabled = True
            Iddate.Focus()
            Exit Sub
        End If
        ' Both transactions are deleted before the save routines run, so they are written again
        ' from scratch rather than added twice.
        ' From here an error, also one of the save routines, undoes the whole save, re-enables the
        ' form and shows the message.
        On Error GoTo errore_cancellazione
        cn.BeginTrans()
        ' Each delete runs only for a numeric transaction number. NumeroPerSql returns an empty
        ' string otherwise, and the statement would end without a value.
        sql = "delete from partitadoppia where idsede = " & Sede_Passaggio
        sql = sql & vbCrLf & " and numerotransazione = " & NumeroPerSql(Me.Numerotransazione_C.Text)
        If IsNumeric(Me.Numerotransazione_C.Text) Then cn.Execute(sql)


        sql = "delete from partitadoppia where idsede = " & Sede_Passaggio
        sql = sql & vbCrLf & " and numerotransazione = " & NumeroPerSql(Me.Numerotransazione_S.Text)

        If IsNumeric(Me.Numerotransazione_S.Text) Then cn.Execute(sql)
        'salvo le valute
        Aggiorna_Lgg()
        Enabled = False
        Aggiorna_Lgg_C()
        ' These four updates cover every row of partitadoppia, not only the two transactions, and
        ' turn null amounts into zero.
        EseguiSqlComm("update partitadoppia set importodepositi = 0 where importodepositi is null")
        EseguiSqlComm("update partitadoppia set importoprelievi = 0 where importoprelievi is null")
        EseguiSqlComm("update partitadoppia set eurodepositi = 0 where eurodepositi is null")
        EseguiSqlComm("update partitadoppia set europrelievi = 0 where europrelievi is null")

        Salvataggio_C()

        Close_rrcd()
        ' The site falls back to the global site when none is set. CDbl raises an error on a
        ' non-numeric transaction number, and that error reaches the rollback handler.
        If IsNt(Sede_Passaggio) Then Sede_Passaggio = Id_SedeGlobale
        P_AggiornaLoco(CDbl(Me.Numerotransazione_C.Text), Sede_Passaggio)
        P_AggiornaLoco(CDbl(Me.Numerotransazione_S.Text), Sede_Passaggio)

        ' The code reuses an existing link row for either transaction, or adds one tagged with
        ' this form's name cut to 100 characters. All four number fields are zeroed first. The S
        ' number then goes into numerotransazione and the C number into NumeroTransazione1, and
        ' the other two fields stay at zero. If several rows match, only the current one is
        ' updated.
        With rrcd1
            sql = "select * from partitadoppiaCollegate"
            sql = sql & vbCrLf & " where (numerotransazione = " & NumeroPerSql(Me.Numerotransazione_C.Text)
            sql = sql & vbCrLf & " or numerotransazione = " & NumeroPerSql(Me.Numerotransazione_S.Text)
            sql = sql & vbCrLf & ") and  idsede = " & Sede_Passaggio
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If .EOF Then
                .AddNew()
                .Fields("idsede").Value = Sede_Passaggio
                .Fields("Form").Value = Strings.Left(Me.Name, 100)
            End If
            .Fields("numerotransazione").Value = 0
            .Fields("NumeroTransazione1").Value = 0
            .Fields("NumeroTransazione2").Value = 0
            .Fields("NumeroTransazione3").Value = 0

            If Not IsNt(Me.Numerotransazione_S.Text) Then
                .Fields("numerotransazione").Value = Me.Numerotransazione_S.Text
            End If
            If Not IsNt(Me.Numerotransazione_C.Text) Then
                .Fields("NumeroTransazione1").Value = Me.Numerotransazione_C.Text
            End If
            .Update()
            .Close()
        End With
        cn.CommitTrans()
        Enabled = True
        Me.Close()
        Exit Sub
' Any error after BeginTrans lands here. The deletes and writes are rolled back, the form is
' re-enabled, and it stays open showing the message.
errore_cancellazione:
        cn.RollbackTrans()
        Enabled = True
        MsgBox(Err.Description, vbCritical)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Formats a numeric text for SQL with the invariant culture, so the decimal mark is always a
    ''' dot whatever the client locale. For example, "12,5" read under a comma-decimal locale
    ''' becomes "12.5". Non-numeric text gives an empty string.
    ''' </summary>
    Private Function NumeroPerSql(testo As String) As String
        If IsNumeric(testo) Then Return CDbl(testo).ToString(System.Globalization.CultureInfo.InvariantCulture)
        Return ""
    End Function

    ''' <summary>
    ''' Resets the form to a blank entry. The amounts go to 0,00, so the net computed from them is
    ''' zero. The transaction numbers are cleared, the charges account is unselected and the save
    ''' button is disabled.
    ''' </summary>
    Private Sub Azzera()

        C_Contatto = 0
        N_Badge = ""
        DataCombo4.Text = ""
        Me.Iddate.Text = ""
        Me.grossbirr.Text = "0,00"
        Me.AmountInEuro.Text = "0,00"
        Me.Bankcharges.Text = "0,00"
        Me.Numerotransazione_C.Text = ""
        Me.Numerotransazione_S.Text = ""
        Me.Bankcharges.Text = "0,00"
        Me.Command1.Enabled = False
        Me.DcSpese.Text = "Seleziona"
        Me.NettoCambiato.Text = FormatNumber(CDbl(AmountInEuro.Text) + 0 - (CDbl(Bankcharges.Text) + 0), 2)
        C_ContoSpese = 0
    End Sub

    Private Sub Command4_Click(eventSender As Object, eventArgs As EventArgs) Handles Command4.Click
        Me.Close()


    End Sub

    ''' <summary>
    ''' Selects all of the currency text when the control is entered, so typing replaces the current
    ''' choice.
    ''' </summary>
    Private Sub DataCombo2_Enter(eventSender As Object, eventArgs As EventArgs) Handles DataCombo2.Enter
        With DataCombo2
            DataCombo2.Select(0, Len(DataCombo2.Text))
        End With
    End Sub

    ''' <summary>
    ''' Errors during loading are skipped under On Error Resume Next. A list that fails to load
    ''' leaves its combo empty instead of stopping the form.
    ''' </summary>
    Private Sub TransfersAcquistoValutaCorr_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load
        On Error Resume Next

        ' Only projects that are not closed (chiuso 0 or null) are offered, sorted by short title.
        CaricaCB(DcProgetto, "SELECT ID,titolobreve, Description, Type, Number From progetti " & _
                 " where chiuso=0 or chiuso is null " & _
                 " ORDER BY Titolobreve", "TitoloBreve", "id")



        On Error Resume Next

        'si dovrebbe tenere conto della sede
        Carica_Conti()

        C_SedeC = 0
        If Not IsNt(C_SedeCompetenza) Then C_SedeC = C_SedeCompetenza

        'altrimenti c'è grande confusione!
        If Not IsNt(Id_Progetto) Then
            C_ProgettoRendiconto = Id_Progetto
            C_ValutaCredito = DataCombo2.Text
        Else
            C_ProgettoRendiconto = 0
            C_SedeC = 0
            C_sede_1 = 0
            C_ValutaCredito = 0
        End If
        On Error Resume Next
        ComboLingua.Visible = False
        ComboLingua.Text = Id_LinguaClient
        TraduciFormTransfersAcquistoValutaCorr()
        ' The administrative site combo and its label are shown only when UsaSedeAmm returns True.
        If UsaSedeAmm() Then
            ComboSedeAmm.Visible = True
            Label10.Visible = True
        Else
            ComboSedeAmm.Visible = False
            Label10.Visible = False
        End If
        C_Contatto = 0
        CaricaCB(ComboSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")

        CaricaCB(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")

        ComboSede.Text = "Seleziona"

        On Error GoTo 0
        On Error Resume Next
        'se non è vuoto
        If Not IsNt(C_SedeC) Then
            If IsNt(C_SedeAmm) And Not IsNt(C_SedeC) Then C_SedeAmm = C_SedeC
            Me.ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            Me.ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
        End If

        ' The currency list is sorted by description and leaves out the row with id 1001.
        TblInput = " SELECT "
        TblInput = TblInput & " Id, "
        TblInput = TblInput & " Descrizione"
        TblInput = TblInput & " FROM  Valute where not id = 1001 "
        TblInput = TblInput & " ORDER BY "
        TblInput = TblInput & " Descrizione"
        CaricaCB(DataCombo2, TblInput, "descrizione", "id")

        On Error Resume Next
        DataCombo4.Enabled = False
        DataCombo4.Visible = False

        Visualizza_C()

        Iddate.Focus()
    End Sub


#Region "Designer"

    ''' <summary>
    ''' Label for ComboSedeAmm; the load handler shows and hides it together with that combo.
    ''' </summary>
    Public WithEvents Label10 As System.Windows.Forms.Label

#End Region

End Class
