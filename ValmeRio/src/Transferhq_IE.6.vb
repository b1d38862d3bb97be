' Drives a form for entering a headquarters transfer: on load it fills the lookup combos, makes
' sure this machine's staging table exists, and either prepares a blank insert or shows an
' existing transfer. When a transaction number was passed in, it also reads that transaction's
' dates, reporting project and badge contact. The amount boxes (gross, net, received, bank
' charges) share one pattern: Enter or Tab accepts a value, KeyPress formats it to two decimals
' and moves focus, and Leave fixes up empty or non-numeric input. The exchange rate is always
' gross divided by net. Module-level values such as N_transizione, Sede_Passaggio and
' Id_Transferhq carry the caller's choice in and are cleared when the form closes.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ADODB
Partial Friend Class Transferhq_IE
    Inherits System.Windows.Forms.Form

    Private Sub Transferhq_IE_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        'On Error Resume Next
        Check3.CheckState = System.Windows.Forms.CheckState.Unchecked
        C_SedeAmm = 0

        ' Combo7 and, further down, Combo4 both show the account returned by F_ContoTransfers;
        ' Combo7 shows report code and name, Combo4 only the name.
        Combo7.Text = CaricaValore("Conti", "contoreport + ' ' + nomeconto", "idconto", F_ContoTransfers)
        Carica_Conti_C()
        'carica combo progetto
        CaricaCB(DcProgetto, "SELECT ID,titolobreve, Description, Type, Number From progetti  where chiuso=0 or chiuso is null  ORDER BY Titolobreve", "TitoloBreve", "id")
        'carica  valore progetto
        'On Error Resume Next
        If IsNt(Id_Progetto) = False Then
            C_progetto_Crendiconto_C = Id_Progetto
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Crendiconto_C)
        End If

        ' The currency list is built from C_SedeC as it stands on entry, before C_SedeC is
        ' overwritten further down with C_SedeCompetenza or 0.
        TblInput = StringaCaricaValute(C_SedeC)
        ' For project 10000001 the currency list is rebuilt with StringaCaricaValute(1) in place
        ' of the site-based list.
        If IsNt(C_progetto_Crendiconto_C) = False And C_progetto_Crendiconto_C = 10000001 Then
            TblInput = StringaCaricaValute(1)
        End If

        CaricaCB(DataCombo3, TblInput, "descrizione", "id")

        CaricaCB(ComboSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")

        CaricaCB(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")
        ComboSede.Text = "Seleziona"
        If IsNt(C_SedeC) = False Then
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
        End If

        C_ContoTransfers_C = F_ContoTransfers()
        Combo4.Text = CaricaValore("conti", "nomeconto", "idconto", C_ContoTransfers_C)
        Frame4.Enabled = False
        Frame5.Enabled = False

        ComboLingua.Visible = False
        ComboLingua.Text = Id_LinguaClient
        TraduciFormTransferhq_IE()

        ' The staging table name ends in the processed machine name, so each machine gets its own
        ' InserimentoProgetto table.
        NomeTabella = "InserimentoProgetto" & Controlla_stringa(NomePc)
        If VerificaEsisteTabella(NomeTabella) = False Then
            ' IdSedeAmm is non-null with a default of Id_SedeGlobale, so rows inserted without it
            ' take the global site.
            sql = "CREATE TABLE [" & NomeTabella & "] ("
            sql = sql & vbCrLf & "  [IDTransazione] [int] IDENTITY (1, 1) NOT NULL ,"
            sql = sql & vbCrLf & "  [NumeroTransazioneTemp] [nvarchar] (50)  NULL ,"
            sql = sql & vbCrLf & "  [NumeroTransazione] [int] NULL ,"
            sql = sql & vbCrLf & "  [DataTransazione] [datetime] NULL ,"
            sql = sql & vbCrLf & "  [IDConto] [int] NULL ,"
            sql = sql & vbCrLf & "  [IDContatto] [int] NULL ,"
            sql = sql & vbCrLf & "  [IdValuta] [int] NULL ,"
            sql = sql & vbCrLf & "  [ImportoDepositi] [Decimal] (18,2)  NULL ,"
            sql = sql & vbCrLf & "  [ImportoPrelievi] [Decimal] (18,2)  NULL ,"
            sql = sql & vbCrLf & "  [Description] [nvarchar] (60)  NULL ,"
            sql = sql & vbCrLf & "  [Ref_Nr] [nvarchar] (50)  NULL ,"
            sql = sql & vbCrLf & "  [EuroDepositi] [Decimal] (18,2)  NULL ,"
            sql = sql & vbCrLf & "  [EuroPrelievi] [Decimal] (18,2)  NULL ,"
            sql = sql & vbCrLf & "  [IdProgetto] [int] NULL ,"
            sql = sql & vbCrLf & "  [DataReport] [datetime] NULL ,"
            sql = sql & vbCrLf & "  [Spunta] [smallint] NULL ,"
            sql = sql & vbCrLf & "  [Correzione] [smallint] NULL ,"
            sql = sql & vbCrLf & "  [Definito] [smallint] NULL ,"
            sql = sql & vbCrLf & "  [IdSede] [int] NULL ,"
            sql = sql & vbCrLf & "  [IdProgettoAdmin] [int] NULL ,"
            sql = sql & vbCrLf & "  [idprogettorendiconto] [int] NULL ,"
            sql = sql & vbCrLf & "  [idgruppo] [int] NULL ,"
            sql = sql & vbCrLf & "  [IDContoCp] [int] NULL ,"
            sql = sql & vbCrLf & "  [IDContattoCp] [int] NULL ,"
            sql = sql & vbCrLf & "  [NumeroFattura] [int] NULL ,"
            sql = sql & vbCrLf & "  [NumeroFatturaAcquisto] [nvarchar] (15)  NULL ,"
            sql = sql & vbCrLf & "  [DataFattura] [datetime] NULL ,"
            sql = sql & vbCrLf & "  [IdSedeCompetenza] [int] NULL,"
            sql = sql & vbCrLf & "  [IdSedeAmm] [int] not NULL default " & Id_SedeGlobale
            sql = sql & vbCrLf & ") "
            EseguiSqlComm(sql)
        Else
            'On Error Resume Next
            sql = "alter TABLE " & NomeTabella & ""
            sql = sql & vbCrLf & "add IdSedeAmm [int] not NULL default " & Id_SedeGlobale
            EseguiSqlComm(sql)
        End If


        'On Error Resume Next

        CaricaAdcSedi()
        C_SedeC = 0
        If IsNt(C_SedeCompetenza) = False Then C_SedeC = C_SedeCompetenza
        ' UsaSedeAmm decides whether the administrative-site combo and its label are shown at all.
        If UsaSedeAmm() = True Then
            ComboSedeAmm.Visible = True
            Label24.Visible = True
        Else
            ComboSedeAmm.Visible = False
            Label24.Visible = False
        End If

        ' There are three start modes: a preset project shows that project, a nonzero
        ' Id_Transferhq opens an existing transfer for editing, and otherwise every id is zeroed
        ' for a fresh insert with transaction number 0.
        If IsNt(Id_Progetto) = False Then
            C_progetto_Crendiconto_C = Id_Progetto
            C_progetto_C = Id_Progetto
            C_progetto_Crendiconto_C = Id_Progetto
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Crendiconto_C)
            Visualizza()
        Else
            If Id_Transferhq <> 0 Then
                Inserimento = False
                Visualizza()
            Else
                C_SedeC = 0
                C_progetto_Crendiconto_C = 0
                C_progetto_C = 0
                C_progetto_C = 0
                C_ContoBanca_C = 0
                C_ContoSpese_C = 0
                Numerotransazione.Text = 0
                Inserimento = True
            End If
        End If

        ' Reset first so the contact stays 0 when no badged row is found below.
        C_Contatto = 0
        ' The first query takes the first PartitaDoppia row for this number and site to fill both
        ' dates and the reporting project.
        If IsNt(N_transizione) = False Then
            sql = "SELECT * FROM PartitaDoppia "
            sql = sql & vbCrLf & " WHERE NumeroTransazione = " & N_transizione
            sql = sql & vbCrLf & " and idsede = " & Sede_Passaggio
            rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd0.EOF = False Then
                IdDataBilancio.Text = rrcd0.Fields("dataTransazione").Value & ""
                Iddate.Text = rrcd0.Fields("DataReport").Value & ""
                C_progetto_Crendiconto_C = rrcd0.Fields("idprogettorendiconto").Value
            End If
            rrcd0.Close()
            sql = "SELECT * FROM PartitaDoppia "
            sql = sql & vbCrLf & " WHERE NumeroTransazione = " & N_transizione
            sql = sql & vbCrLf & " and idsede = " & Sede_Passaggio
            ' Badge is compared as text, so this keeps rows whose badge sorts after the string
            ' '0'; the first such row gives the contact through F_IdBadge.
            sql = sql & vbCrLf & " and badge > '0'"
            rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd0.EOF = False Then
                N_Badge = rrcd0.Fields("Badge").Value
                C_Contatto = F_IdBadge(N_Badge)
            End If
            rrcd0.Close()
        End If

        ' The date check runs only when both dates and a reporting project are set; on failure the
        ' form warns and closes, and Exit Sub stops the remaining setup.
        If IsNt(IdDataBilancio.Text) = False And IsNt(Iddate.Text) = False And IsNt(C_progetto_Crendiconto_C) = False Then
            Dim datatrans, datarep As Date
            datatrans = IdDataBilancio.Text : datarep = Iddate.Text
            If ControllaDate(datatrans, datarep, C_progetto_Crendiconto_C, Sede_Passaggio) = False Then
                MsgBox(S_WrongDate(), MsgBoxStyle.Exclamation)
                Close()
                Exit Sub
            End If
        End If

        ' Net amount defaults to "0,00", written with a comma as decimal separator like the other
        ' amount defaults.
        If IsNumeric(NetTransferred.Text) = False Then NetTransferred.Text = "0,00"

        ' This default comes after the PartitaDoppia queries, which used Sede_Passaggio as it was
        ' on entry.
        If IsNt(Sede_Passaggio) Then Sede_Passaggio = Id_SedeGlobale
    End Sub
    ''' <summary>
    ''' Clears the values passed in by the caller so the next opening of the form does not reuse
    ''' this transfer, then hands control back through Back_Form.
    ''' </summary>
    Private Sub Transferhq_IE_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        'On Error Resume Next
        N_transizione = 0
        Sede_Passaggio = 0
        Id_Transferhq = 0
        N_transizione = 0
        Sede_Passaggio = 0
        Id_Transferhq = 0
        Back_Form()

    End Sub

    ''' <summary>
    ''' Selecting the whole text on entry makes typing replace the old amount instead of appending
    ''' to it.
    ''' </summary>
    Private Sub Grossbirr_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles grossbirr.Enter
        With grossbirr
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Grossbirr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles grossbirr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Only Enter (13) or Tab (9) accept the value; Handled stops the key from being processed
        ' further.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If IsNumeric(grossbirr.Text) = True Then

                ' A zero gross amount keeps focus here, and non-numeric text is reselected, so the
                ' user cannot move on without a nonzero number.
                If grossbirr.Text = 0 Then
                    grossbirr.Focus()
                Else
                    Dim Testo As String = grossbirr.Text
                    ControllaVirgola(Testo)
                    grossbirr.Text = FormatNumber(Testo, 2)
                    ' For currency id 1001 the net amount is set equal to the gross amount.
                    If C_Valuta_2_C = 1001 Then
                        NetTransferred.Text = grossbirr.Text
                    End If
                    NetTransferred.Focus()
                End If
            Else
                With grossbirr
                    .Select(0, Len(.Text))
                End With
                grossbirr.Focus()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Leaving with non-numeric text resets the gross amount to zero, so later arithmetic on it
    ''' sees a number.
    ''' </summary>
    Private Sub Grossbirr_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles grossbirr.Leave
        If IsNumeric(grossbirr.Text) = False Then
            grossbirr.Text = "0,00"
        Else
            grossbirr.Text = FormatNumber(grossbirr.Text, 2)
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
            eventArgs.Handled = True
            If IsNt(Iddate.Text) = True Then Exit Sub
            Val_Data = Iddate.Text
            Formatta_data(Val_Data, valida)

            If valida = False And IsNt(Val_Data) = False Then
                With Iddate
                    .Select(0, Len(.Text))
                End With
                Iddate.Focus()
            Else
                If valida = True Then
                    ' A valid date is written to both Iddate and IdDataBilancio, so the report
                    ' date and transaction date start out equal.
                    Iddate.Text = Val_Data
                    IdDataBilancio.Text = Val_Data
                    DcProgetto.Focus()
                End If
            End If
            DcProgetto.Focus()
        End If
    End Sub

    Private Sub NetTransferred_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NetTransferred.Enter
        Dim Valuta As String
        Dim Importo As Double
        ' Only an empty net box is prefilled: with Check1 checked, Cambio converts the gross
        ' amount from the selected currency at the report date.
        If IsNt(NetTransferred.Text) = True Then
            If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
                Valuta = DataCombo3.Text
                Importo = CDbl(grossbirr.Text)
                NetTransferred.Text = Cambio(Valuta, Importo, Iddate.Text)
            End If
        End If
        With NetTransferred
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub NetTransferred_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NetTransferred.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True

            If IsNumeric(NetTransferred.Text) = True Then
                Dim Testo As String = NetTransferred.Text
                ControllaVirgola(Testo)
                NetTransferred.Text = FormatNumber(Testo, 2)
                ' With Check1 checked, the exchanged-amount and difference boxes are unlocked
                ' (white) for manual entry. Otherwise the exchanged amount copies the net amount,
                ' both boxes are locked with a tinted background, and focus skips to bank charges.
                If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
                    DiffCambioCambiati.ReadOnly = False : DiffCambioCambiati.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
                    CambiatiInforEuro.ReadOnly = False : CambiatiInforEuro.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
                    CambiatiInforEuro.Focus()
                Else
                    CambiatiInforEuro.Text = NetTransferred.Text
                    CambiatiInforEuro.ReadOnly = True : CambiatiInforEuro.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
                    DiffCambioCambiati.ReadOnly = True : DiffCambioCambiati.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
                    Bankcharges.Focus()
                End If
            Else
                NetTransferred.Text = FormatNumber(0, 2)
            End If

        End If
    End Sub

    Private Sub NetTransferred_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NetTransferred.Leave
        If IsNumeric(NetTransferred.Text) = False Then NetTransferred.Text = "0,00"

        If IsNt(NetTransferred.Text) = False Then
            ' Rate is gross divided by net, rounded to six places; for example gross 1000 and net
            ' 800 give 1.25, shown as 1.250000 in the current number format.
            xRate_C = Math.Round(grossbirr.Text / NetTransferred.Text, 6)
            ExchangeRate.Text = FormatNumber(xRate_C, 6)
        Else
            ' When IsNt reports the net text as empty, the rate falls back to 1.
            xRate_C = 1
            ExchangeRate.Text = FormatNumber(xRate_C, 6)
        End If
    End Sub

    Private Sub Received_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles received.Enter
        ' Empty or non-numeric inputs are zeroed first so the arithmetic below works on numbers.
        If IsNumeric(grossbirr.Text) = False Then grossbirr.Text = "0,00"
        If IsNumeric(CambiatiInforEuro.Text) = False Then CambiatiInforEuro.Text = "0,00"
        If IsNumeric(Bankcharges.Text) = False Then Bankcharges.Text = "0,00"
        ' A negative exchanged amount sends the user back to the net amount before anything is
        ' calculated.
        If CDbl(CambiatiInforEuro.Text) + 0 < 0 Then
            NetTransferred.Focus() : Exit Sub
        End If
        ' Received is gross minus bank charges; for example 1000,00 gross with 15,00 charges gives
        ' 985,00.
        received.Text = FormatNumber(grossbirr.Text - Bankcharges.Text, 2)


        If IsNt(NetTransferred.Text) = True Then NetTransferred.Focus() : Exit Sub
        If IsNt(NetTransferred.Text) = False Then
            ' The exchange rate is recomputed here with the same gross-over-net rule used when
            ' leaving the net box.
            ExchangeRate.Text = FormatNumber(grossbirr.Text / NetTransferred.Text, 6)
        Else
            ExchangeRate.Text = FormatNumber(1, 6)
        End If

    End Sub

    Private Sub Received_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles received.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If IsNumeric(received.Text) = True Then
                ' Same accept rule as the gross amount: zero keeps focus and non-numeric text is
                ' reselected; a valid amount moves on to Description.
                If received.Text = 0 Then
                    received.Focus()
                Else
                    Dim Testo As String = received.Text
                    ControllaVirgola(Testo)
                    received.Text = FormatNumber(Testo, 2)
                    Description.Focus()
                End If
            Else
                With received
                    .Select(0, Len(.Text))
                End With
                received.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Leaving the box formats any non-empty text to two decimals and turns an empty box into zero.
    ''' </summary>
    Private Sub Received_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles received.Leave
        If IsNt(received.Text) = False Then
            received.Text = FormatNumber(received.Text, 2)
        Else
            received.Text = FormatNumber(0, 2)
        End If
    End Sub

End Class
