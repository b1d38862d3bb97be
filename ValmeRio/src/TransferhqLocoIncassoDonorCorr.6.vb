' Loads a transfer into this form's controls and saves it back to the Transfershq table.
' Visualizza reads a Transfershq row by Id_Transferhq. VisualizzaC rebuilds the same fields from
' the partitadoppia journal rows of transaction N_transizione at seat Sede_Passaggio. Both loaders
' fill shared form state (C_SedeAmm, C_SedeCompetenza, C_ProgettoRendiconto, C_contobanca,
' C_Valuta_2), and Salvataggio writes that state, so a load should run before a save. The bank
' combo is filled by Carica_Conti or Carica_ContiTutti, switched with F8 and F9, and each
' reselects C_contobanca after reloading. All SQL is built by concatenation on the shared ADODB
' connection cn.
Imports System.Data.SqlClient
Imports ADODB
Imports Microsoft.VisualBasic.DateAndTime
Imports System.Management

Partial Class TransferhqLocoIncassoDonorCorr
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the form from the Transfershq row whose id equals Id_Transferhq and sets the shared C_
    ''' ids that Salvataggio later writes; if no row matches, nothing changes.
    ''' </summary>
    Private Sub Visualizza()
        If IsNothing.IsNt(Id_Transferhq) Then Exit Sub
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        Dim Rs1 As New ADODB.Recordset
        Rs1.Open("Select * from Transfershq where id=" & Id_Transferhq, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic) ''Apro il recordset
        If Rs1.EOF Then
            Rs1.Close() ''e lo chiudo.......
            Me.Cursor = Cursors.Default
            Exit Sub
        End If
        ' Fields are read by ordinal position (1, 4, 5, 8 and so on), so reordering the table's
        ' columns would silently map values to the wrong controls.
        If IsNothing.IsNt(Rs1.Fields(1).Value) = False Then Me.Iddate.Text = (Rs1.Fields(1).Value)
        If IsNothing.IsNt(Rs1.Fields(4).Value) = False Then Me.NetTransferred.Text = FormatNumber(Rs1.Fields(4).Value, 2)
        If IsNothing.IsNt(Rs1.Fields(5).Value) = False Then Me.Grossbirr.Text = FormatNumber(Rs1.Fields(5).Value, 2)
        If IsNothing.IsNt(Rs1.Fields("IdSedeAmm").Value) = False Then
            C_SedeAmm = Rs1.Fields("IdSedeAmm").Value
        Else
            ' With no administrative seat on the row, the seat of the current passage is used
            ' instead.
            C_SedeAmm = Sede_Passaggio
        End If
        If IsNothing.IsNt(Rs1.Fields(8).Value) = False Then ExchangeRate.Text = FormatNumber(Rs1.Fields(8).Value, 6)
        If IsNothing.IsNt(Rs1.Fields(9).Value) = False Then
            Me.Numerotransazione.Text = Rs1.Fields(9).Value
        Else
            ' A missing transaction number becomes 0, which still passes the IsNumeric test in
            ' Salvataggio.
            Me.Numerotransazione.Text = 0
        End If

        If IsNothing.IsNt(Rs1.Fields(10).Value) = False Then
            C_ProgettoRendiconto = Rs1.Fields(10).Value
            Me.DcProgetto.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
        Else :
            C_ProgettoRendiconto = 0
        End If

        ' C_contobanca must be set before Carica_Conti runs, because Carica_Conti ends by
        ' reselecting that account in DCBanca1.
        If IsNothing.IsNt(Rs1.Fields(11).Value) = False Then C_contobanca = Rs1.Fields(11).Value
        If IsNothing.IsNt(Rs1.Fields(11).Value) = False Then
            Carica_Conti()

            C_contobanca = Rs1.Fields(11).Value
            If IsNothing.IsNt(C_contobanca) = False Then Me.DCBanca1.Text = CaricaValoriControlli.CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", C_contobanca)
        End If
        ' Runs even when the row has no bank account, so the combo list is always loaded; when the
        ' row has one, the list is filled twice.
        Carica_Conti()

        If IsNothing.IsNt(Rs1.Fields(18).Value) = False Then
            C_SedeCompetenza = Rs1.Fields(18).Value
            Me.ComboSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
        End If

        If IsNothing.IsNt(Rs1.Fields(17).Value) = False Then
            C_Valuta_2 = Rs1.Fields(17).Value
        Else
            C_Valuta_2 = 0
        End If
        ' The currency list depends on C_SedeCompetenza, so it is loaded only after field 18 has
        ' been read.
        CaricaValoriControlli.CaricaCB(Me.DataCombo3, StringaCaricaValute(C_SedeCompetenza), "descrizione", "id")
        ' For project id 10000001, the currency list is replaced with the one for
        ' Identificasede.Id_SedeGlobale.
        If C_ProgettoRendiconto = 10000001 Then
            CaricaValoriControlli.CaricaCB(DataCombo3, StringaCaricaValute(Identificasede.Id_SedeGlobale), "descrizione", "id")
        End If
        ' From here to the end of the method, a failing lookup is skipped silently, and Rs1.Close
        ' and the cursor reset still run.
        On Error Resume Next
        Me.DataCombo3.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_Valuta_2)
        If IsNothing.IsNt(Rs1.Fields(20).Value) = False Then C_sede_1 = Rs1.Fields(20).Value
        Me.Combo7.Text = (CaricaValoriControlli.CaricaValore("conti", "nomeconto", "idconto", Funzioni_leggi_conto_fornitori.F_AvereIntroitiDonor))
        Rs1.Close()

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Inserts or updates the Transfershq row keyed by the transaction number in Numerotransazione.
    ''' </summary>
    Private Sub Salvataggio()
        On Error Resume Next
        ' A non-numeric transaction number aborts the save. This also keeps the text used in the
        ' WHERE clause numeric.
        If Not IsNumeric(Numerotransazione.Text) Then Exit Sub
        TblInput = "Select * from Transfershq where numerotransazione =" & Numerotransazione.Text
        rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic) ''
        ' No existing row for this number means a new record; otherwise the first matching row is
        ' overwritten.
        If rrcd1.EOF Then rrcd1.AddNew()
        With rrcd1
            .Fields("Iddate").Value = Me.Iddate.Text
            ' The gross amount is stored equal to the net amount, and charges are 0, so net, gross
            ' and received all come straight from the two amount boxes.
            .Fields("grossTransferred").Value = Me.NetTransferred.Text
            .Fields("Transfercharges").Value = 0
            .Fields("NetTransferred").Value = Me.NetTransferred.Text
            .Fields("grossbirr").Value = Me.Grossbirr.Text
            .Fields("bankcharges").Value = 0
            .Fields("Received").Value = Me.Grossbirr.Text
            .Fields("ExchangeRate").Value = Math.Round(CDbl(Me.ExchangeRate.Text), 6)
            If IsNothing.IsNt(Me.Numerotransazione.Text) = False Then .Fields("numerotransazione").Value = Me.Numerotransazione.Text
            .Fields("idprogetto").Value = C_ProgettoRendiconto
            ' The bank account saved is always F_ContoInvii, not the C_contobanca chosen in
            ' DCBanca1.
            .Fields("IDContoBanca").Value = Funzioni_leggi_conto_fornitori.F_ContoInvii
            .Fields("IDContoSpese").Value = 0
            .Fields("Valuta").Value = 0
            .Fields("ExchangeRateAltraValuta").Value = 1
            .Fields("AmountInCurrency").Value = 0
            .Fields("TransferChargesAV").Value = 0
            .Fields("ValutaCaricata").Value = C_Valuta_2
            .Fields("idsede").Value = C_SedeCompetenza
            .Fields("IdSede1").Value = Sede_Passaggio
            .Fields("IdSedeAmm").Value = C_SedeAmm
            .Fields("idgruppo1").Value = 0
            .Fields("idgruppo2").Value = 0
            .Fields("idgruppo3").Value = 0
            .Fields("idorigine").Value = C_SedeAmm
            .Fields("IdDestinazione").Value = C_SedeAmm
        End With
        ' The first Update stores the row. Only after it does the code read IdAutonumber to build
        ' the composite id.
        rrcd1.Update()
        ' The composite id is IdSede1 * 10000000 + IdAutonumber; for example, seat 3 and
        ' IdAutonumber 42 give 30000042. This leaves room for seven digits of counter per seat.
        rrcd1.Fields("id").Value = rrcd1.Fields("IdSede1").Value * 10000000 + rrcd1.Fields("IdAutonumber").Value
        rrcd1.Update()
        ' Close_rrcd releases the shared rrcd1 recordset so the next Salvataggio can open it
        ' again.
        Close_rrcd()
    End Sub

    ''' <summary>
    ''' Loads DCBanca1 with accounts matching StringaFinCashLoco plus the F_ContoInvii account, if
    ''' set. Accounts whose ContoReport ends in .0 or .00 are left out, and the list is sorted by
    ''' the displayed name.
    ''' </summary>
    Private Sub Carica_Conti()

        Stringa = " and not (ContoReport like '%.0')  and not (ContoReport like '%.00')"
        TblInput = "select "
        TblInput = TblInput & " conti.IdConto, "
        TblInput = TblInput & "  NomeConto + ' ' +  contoreport as nomeconto"
        TblInput = TblInput & " from conti "
        TblInput = TblInput & " where "
        TblInput = TblInput & "( "
        TblInput = TblInput & Funzioni_leggi_conto_fornitori.StringaFinCashLoco
        If IsNothing.IsNt(Funzioni_leggi_conto_fornitori.F_ContoInvii) = False Then TblInput = TblInput & " or conti.idconto = " & Funzioni_leggi_conto_fornitori.F_ContoInvii
        ' The closing parenthesis groups the OR'd account conditions, so the ContoReport
        ' exclusions apply to every branch.
        TblInput = TblInput & ")  " & Stringa
        TblInput = TblInput & " ORDER BY   NomeConto + ' ' +  contoreport "
        CaricaValoriControlli.CaricaCB(Me.DCBanca1, TblInput, "NomeConto", "idconto")
        On Error Resume Next
        ' Reselecting C_contobanca after reloading keeps the displayed account when the list
        ' changes.
        If IsNothing.IsNt(C_contobanca) = False Then Me.DCBanca1.Text = CaricaValoriControlli.CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", C_contobanca)
    End Sub


    Private Sub DCBanca1_KeyUp(sender As Object, e As KeyEventArgs) Handles DCBanca1.KeyUp
        ' e.Shift is Boolean, and comparing it with 0 holds when Shift is not pressed. F8 switches
        ' to the list built from StringaFinCash, and F9 (below) switches back to the
        ' StringaFinCashLoco list.
        If e.KeyCode = Keys.F8 And e.Shift = 0 Then
            Carica_ContiTutti()
            If IsNothing.IsNt(C_contobanca) = False Then Me.DCBanca1.Text = CaricaValoriControlli.CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", C_contobanca)
        End If
        If e.KeyCode = Keys.F9 And e.Shift = 0 Then
            Carica_Conti()
            If IsNothing.IsNt(C_contobanca) = False Then Me.DCBanca1.Text = CaricaValoriControlli.CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", C_contobanca)
        End If
    End Sub

    ''' <summary>
    ''' Same query as Carica_Conti but built on StringaFinCash. A load error is shown in a message
    ''' box, and execution then resumes with the next line.
    ''' </summary>
    Private Sub Carica_ContiTutti()
        Stringa = " and not (ContoReport like '%.0')  and not (ContoReport like '%.00')"
        TblInput = "select "
        TblInput = TblInput & " conti.IdConto, "
        TblInput = TblInput & " NomeConto + ' ' +  contoreport  as nomeconto"
        TblInput = TblInput & " from conti "
        TblInput = TblInput & " where "
        TblInput = TblInput & "( "
        TblInput = TblInput & Funzioni_leggi_conto_fornitori.StringaFinCash
        If IsNothing.IsNt(Funzioni_leggi_conto_fornitori.F_ContoInvii) = False Then TblInput = TblInput & " or conti.idconto = " & Funzioni_leggi_conto_fornitori.F_ContoInvii
        TblInput = TblInput & ")  " & Stringa
        TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport  "
        On Error GoTo L0
        CaricaValoriControlli.CaricaCB(Me.DCBanca1, TblInput, "NomeConto", "idconto")
        On Error Resume Next
        If IsNothing.IsNt(C_contobanca) = False Then Me.DCBanca1.Text = CaricaValoriControlli.CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", C_contobanca)
        Exit Sub
L0:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Rebuilds the form from the journal rows of transaction N_transizione at seat Sede_Passaggio,
    ''' using three queries whose order decides which values win.
    ''' </summary>
    Private Sub VisualizzaC()
        Dim rs As ADODB.Recordset
        ' If either key is missing, both are reset to 0 so later calls see a consistent empty
        ' state.
        If (IsNothing.IsNt(N_transizione) Or IsNothing.IsNt(Sede_Passaggio)) = True Then
            N_transizione = 0 : Sede_Passaggio = 0 : Exit Sub
        End If
        rs = New ADODB.Recordset
        Me.NumerotransazioneIncasso.Text = N_transizione
        With rs
            sql = "select * from partitadoppia"
            sql = sql & vbCrLf & " where "
            ' The first query reads the row posted to the F_AvereIntroitiLocoDonor account; this
            ' row supplies the amounts.
            sql = sql & vbCrLf & " idconto = " & F_AvereIntroitiLocoDonor()
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " numerotransazione = " & N_transizione
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " idsede = " & Sede_Passaggio
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic) ''
            If .EOF = False Then
                Me.Iddate.Text = (.Fields("dataTransazione").Value)
                Me.Description.Text = .Fields("Description").Value
                C_Contatto = .Fields("idContatto").Value
                ' Iddate is set from dataTransazione and then overwritten by DataReport, so the
                ' report date is what shows.
                Me.Iddate.Text = .Fields("DataReport").Value
                If IsNothing.IsNt(.Fields("Badge").Value) = False Then N_Badge = .Fields("Badge").Value
                C_Valuta_2 = .Fields("IdValuta").Value
                ' When the currency is 1001, Grossbirr is shown as 0; otherwise it takes
                ' importoprelievi.
                If C_Valuta_2 <> 1001 Then Me.Grossbirr.Text = .Fields("importoprelievi").Value Else : Me.Grossbirr.Text = 0
                Me.NetTransferred.Text = .Fields("europrelievi").Value
                C_ProgettoRendiconto = .Fields("idprogettorendiconto").Value
                C_SedeCompetenza = .Fields("IdSedeCompetenza").Value
                C_SedeAmm = .Fields("IdSedeAmm").Value
            End If
            .Close() ''e lo chiudo.......
        End With
        With rs
            sql = "select * from partitadoppia"
            sql = sql & vbCrLf & " where "
            ' The second query reads the counterpart row on any other account. Where it exists,
            ' its date, description, contact, currency, project and seats override the first
            ' row's, and it alone sets C_contobanca.
            sql = sql & vbCrLf & " not idconto = " & F_AvereIntroitiLocoDonor()
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " numerotransazione = " & N_transizione
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " idsede = " & Sede_Passaggio
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic) ''
            If .EOF = False Then
                Me.Iddate.Text = (.Fields("dataTransazione").Value)
                Me.Description.Text = .Fields("Description").Value
                If IsNothing.IsNt(.Fields("idContatto").Value) = False Then C_Contatto = .Fields("idContatto").Value
                C_contobanca = .Fields("idconto").Value()
                Me.Iddate.Text = .Fields("DataReport").Value
                If IsNothing.IsNt(.Fields("Badge").Value) = False Then N_Badge = .Fields("Badge").Value
                C_Valuta_2 = .Fields("IdValuta").Value()
                C_ProgettoRendiconto = .Fields("idprogettorendiconto").Value()
                C_SedeCompetenza = .Fields("IdSedeCompetenza").Value()
                C_SedeAmm = .Fields("IdSedeAmm").Value()
            End If
            .Close() ''e lo chiudo.......
        End With

        With rs
            ' The linked-transactions table maps this transaction to NumeroTransazione1, which
            ' becomes the number Salvataggio saves under.
            sql = "select * from partitadoppiacollegate"
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " numerotransazione = " & N_transizione
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " idsede = " & Sede_Passaggio
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic) ''
            If .EOF = False Then
                Me.Numerotransazione.Text = .Fields("NumeroTransazione1").Value
            End If
            .Close() ''e lo chiudo.......
        End With
        Me.Check2.CheckState = 0
        ' Check2 is ticked if either the linked transaction or the income transaction is flagged
        ' by Controlla_primanota.F_Spuntato for this seat.
        If Controlla_primanota.F_Spuntato(Me.Numerotransazione.Text, Sede_Passaggio) Or Controlla_primanota.F_Spuntato(Me.NumerotransazioneIncasso.Text, Sede_Passaggio) Then Me.Check2.CheckState = 1
        Me.ComboSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
        Me.ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        Me.DCBanca1.Text = (CaricaValoriControlli.CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", C_contobanca))
        Me.Combo7.Text = (CaricaValoriControlli.CaricaValore("conti", "nomeconto", "idconto", F_AvereIntroitiLocoDonor))
        Me.DcProgetto.Text = (CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto))
        Me.DataCombo3.Text = (CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_Valuta_2))
        ' A badge found on either journal row overrides C_Contatto with the contact looked up by
        ' F_IdBadge.
        If IsNothing.IsNt(N_Badge) = False Then
            C_Contatto = F_IdBadge(N_Badge)
            Me.DataCombo2.Text = (CaricaValoriControlli.CaricaValore("contatti", "nomesocietà + ' ' + badge", "idcontatto", F_IdBadge(N_Badge)))
        End If
    End Sub
End Class
