' Handles part of a payment-batch form: entering a payee's town, VAT number and bank details, and
' saving the batch. Key handlers move focus along the bank fields and select each field's text on
' entry. The town lookup sets C_Stato, and P_iva_Leave uses it to decide whether the VAT number is
' checked. Button1_Click fills missing account ids and checks that the filtered rows form a single
' group. It then stamps each row with a payment number, the batch number and an invoice note
' before calling SalvataggioDistinta and StampaDistinta. The handlers share the rrcd0 recordset,
' the sql string, the cn connection and the module-level C_ values.
Partial Friend Class PagamentiEmissione3
    Inherits System.Windows.Forms.Form
    ' The keyboard characters a payee name can't hold in a bank's SEPA file, whose names take
    ' only a-z A-Z 0-9 / - ? : ( ) . , ' + and the space.
    Const ValoriNonConsentiti As String = "!""#$%&*;<=>@[\]^_`{|}~"


    ''' <summary>
    ''' F3 opens the town form and F8 refills this combo by search. Each key acts only when no Shift
    ''' is held, because CInt of a False Shift flag is 0.
    ''' </summary>
    Private Sub DataCombo1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo1.KeyUp
        Dim KeyCode As Integer = eventArgs.KeyCode
        Dim Shift As Integer = CInt(eventArgs.Shift)


        If KeyCode = System.Windows.Forms.Keys.F3 And Shift = 0 Then
            Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            TreatForms.LoadForm("frmComuni", True)
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If

        If KeyCode = System.Windows.Forms.Keys.F8 And Shift = 0 Then
            ' Wrapping the typed text in % matches any town containing it. Doubling single quotes
            ' keeps a name such as Sant'Angelo inside the SQL literal.
            CaricaValoriControlli.CaricaCB(DataCombo1, "SELECT idAutonumber, des_comune from comuni where des_comune like '%" & Replace(DataCombo1.Text, "'", "''") & "%' order by des_comune", "des_comune", "idAutonumber")
            ' After the reload, the text is reset to the stored name of the town in C_Id.
            DataCombo1.Text = CaricaValoriControlli.CaricaValore("comuni", "des_comune", "idautonumber", C_Id)
        End If

    End Sub

    ''' <summary>
    ''' Runs only once a town id is in C_Id, and replaces what was typed with the stored values for
    ''' that town.
    ''' </summary>
    Private Sub DataCombo1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo1.Leave

        If Not IsNothing.IsNt(C_Id) Then

            DataCombo1.Text = CaricaValoriControlli.CaricaValore("comuni", "des_comune", "idautonumber", C_Id)

            If IsNothing.IsNt(Cap.Text) Then
                Cap.Text = CaricaValoriControlli.CaricaValore("comuni", "COD_CAP", "idautonumber", C_Id)
            End If

            ' A postal code of 00000 is overwritten with the stored one, the same as a value
            ' flagged by IsNothing.IsNt.
            If Cap.Text = "00000" Then
                Cap.Text = CaricaValoriControlli.CaricaValore("comuni", "COD_CAP", "idautonumber", C_Id)
            End If

            ' C_Stato must be read before the country lookup two lines below, which uses it. It
            ' also decides in P_iva_Leave whether ControllaPIva runs.
            C_Stato = CaricaValoriControlli.CaricaValore("comuni", "idStato", "idautonumber", C_Id)
            statooprovincia.Text = CaricaValoriControlli.CaricaValore("comuni", "DES_PROVIN", "idautonumber", C_Id)
            DataCombo2.Text = CaricaValoriControlli.CaricaValore("stati", "Descstato", "idstato", C_Stato)

        End If

    End Sub

    ''' <summary>
    ''' Copies the tax code into an unfilled VAT field only when the code is fully numeric; a code
    ''' containing letters fails IsNumeric and is not copied.
    ''' </summary>
    Private Sub P_iva_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles p_iva.Enter

        If Not IsNothing.IsNt(Codice_fiscale.Text) And IsNothing.IsNt(p_iva.Text) Then
            If IsNumeric(Codice_fiscale.Text) Then
                p_iva.Text = Codice_fiscale.Text
            End If
        End If

        ' Any error while selecting the text is ignored, so entering the field never raises.
        On Error Resume Next
        With p_iva
            .Select(0, Len(.Text))
        End With

    End Sub

    Private Sub P_iva_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles p_iva.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Enter is consumed so it is not typed into the box, and focus moves on to Banca.
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            Banca.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Exits at once when IsNothing.IsNt flags the field. Otherwise it may run the VAT check and
    ''' then looks for another contact with the same VAT number.
    ''' </summary>
    Private Sub P_iva_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles p_iva.Leave
        Dim bP As Boolean

        '*************************************************************************************
        ' Controlla Validità Partita Iva Italiana
        '*************************************************************************************


        If Not IsNothing.IsNt(p_iva.Text) Then
            If C_Stato = 1 Then
                ControllaCodiciFiscali.ControllaPIva((p_iva.Text), bP)
            End If

        Else
            Exit Sub
        End If


        sql = "select * from contatti where Partitaiva = '" & Replace(p_iva.Text, "'", "''") & "'"
        ' When a supplier is loaded, its own record is excluded, so editing a saved supplier does
        ' not match itself.
        If Not IsNothing.IsNt(C_Fornitore) Then
            sql = sql & vbCrLf & " and not idcontatto = " & C_Fornitore
        End If

        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If rrcd0.EOF Then
            Close_rrcd()
        Else
            ' Answering No puts focus back on the VAT field. Yes keeps the duplicate, and every
            ' path closes the recordset through Close_rrcd.
            If MsgBox("Partita Iva già caricata, vuoi duplicarla?", vbQuestion + vbYesNo) = vbNo Then

                Close_rrcd()
                p_iva.Focus()

            Else
                Close_rrcd()
            End If

        End If

    End Sub

    Private Sub Banca_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Banca.Enter

        With Banca
            .Select(0, Len(.Text))
        End With

    End Sub

    Private Sub Banca_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Banca.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Keys.Enter and Keys.Tab have the values 13 and 9, the same as the character codes of
        ' Enter and Tab, so the comparison works on KeyChar.
        If KeyAscii = System.Windows.Forms.Keys.Enter Or KeyAscii = System.Windows.Forms.Keys.Tab Then
            eventArgs.Handled = True
            Sportello.Focus()
        End If

    End Sub

    Private Sub Sportello_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Sportello.Enter

        With Sportello
            .Select(0, Len(.Text))
        End With

    End Sub

    Private Sub Sportello_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Sportello.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = System.Windows.Forms.Keys.Enter Or KeyAscii = System.Windows.Forms.Keys.Tab Then
            eventArgs.Handled = True
            Intestatario.Focus()
        End If

    End Sub

    ''' <summary>
    ''' An account holder flagged by IsNothing.IsNt defaults to the company name before its text is
    ''' selected.
    ''' </summary>
    Private Sub Intestatario_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Intestatario.Enter
        With Intestatario
            If IsNothing.IsNt(.Text) Then
                .Text = NomeSocietà.Text
            End If

            .Select(0, Len(.Text))
        End With

    End Sub

    ''' <summary>
    ''' Enter fills a missing holder and jumps to IBAN. Any other character listed in
    ''' ValoriNonConsentiti is turned into 0 and swallowed.
    ''' </summary>
    Private Sub Intestatario_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Intestatario.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Then
            eventArgs.Handled = True

            If IsNothing.IsNt(Intestatario.Text) Then
                On Error Resume Next
                Intestatario.Text = NomeSocietà.Text
            End If

            IBAN.Focus()

        ElseIf InStr(ValoriNonConsentiti, Chr(KeyAscii)) <> 0 Then
            KeyAscii = 0
        End If

        ' Writes the possibly zeroed character back, and marks it handled so a blocked character
        ' never reaches the text.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' The confirmation defaults to No through vbDefaultButton2. After Yes, the bank filter is
    ''' reset to 0 and the grids and totals are reloaded.
    ''' </summary>
    Private Sub Command7_Click(ByVal sender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click
        If MsgBox(S_Sicuro + vbCrLf + S_Distrugge, vbQuestion + vbYesNo + vbDefaultButton2) = vbNo Then Exit Sub

        ' A DBNull bank id becomes 0 so later numeric uses of C_banca get a number.
        If IsDBNull(C_banca) Then C_banca = 0

        C_BancaFiltra = 0

        Azzera()
        AzzeraBanca()
        Ridimensiona()
        RidimensioBanche()
        RidimensionaCsv()
        CalcolaTotali()

    End Sub

    Private Sub SWIFT_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SWIFT.Enter

        With SWIFT
            .Select(0, Len(.Text))
        End With

    End Sub

    Private Sub SWIFTC_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles SWIFT.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = System.Windows.Forms.Keys.Enter Or KeyAscii = System.Windows.Forms.Keys.Tab Then
            eventArgs.Handled = True
            CCorrente.Focus()
        End If

    End Sub

    Private Sub CCorrente_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CCorrente.Enter

        With CCorrente
            .Select(0, Len(.Text))
        End With

    End Sub

    ''' <summary>
    ''' Enter or Tab leaves the account field only when it holds a value. An unfilled field keeps
    ''' focus, and the key is still consumed.
    ''' </summary>
    Private Sub CCorrente_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CCorrente.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = System.Windows.Forms.Keys.Enter Or KeyAscii = System.Windows.Forms.Keys.Tab Then
            eventArgs.Handled = True
            If Not IsNothing.IsNt(CCorrente.Text) Then
                Description.Focus()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Requires a bank filter and a batch number, and silently exits when the batch number is
    ''' flagged. When C_progR is set, Command2_Click runs first.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        'Salvataggio distinta
        Dim L_Fornitore, L_progetto, L_SedeCompetenza As Double
        Dim L_DataFattura As Date
        Dim Nota As String
        Dim NumeroRecord As Integer
        If IsNothing.IsNt(C_BancaFiltra) Then
            MsgBox("Scegli la banca !!!")
            DataGrid2.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(C_numerodistinta) Then
            Exit Sub
        End If
        If Not IsNothing.IsNt(C_progR) Then
            Command2_Click(sender, e)
        End If
        Azzera()

        ' From here, any error jumps to Errore.
        On Error GoTo Errore

        ' Sets IdContoRF on manual rows that still have 0, using idIrpef found through the
        ' supplier's contact and anagraphic type. The NOT ... IS NULL condition leaves rows with
        ' no match at 0 instead of NULL.
        sql = " UPDATE FornitoriPreparaPagamentiManServer Set IdContoRF = "
        sql = sql & vbCrLf & " (Select C.idIrpef  "
        sql = sql & vbCrLf & " FROM  TipoAnagraficaCPartite C  "
        sql = sql & vbCrLf & " INNER JOIN tipoanagrafica T ON  T.IdTipoAnagrafica = C.id  "
        sql = sql & vbCrLf & " INNER JOIN contatti CO  ON CO.IdTipoAnagrafica = T.IdTipoAnagrafica"
        sql = sql & vbCrLf & " where CO.IdContatto = FornitoriPreparaPagamentiManServer.IdFornitore )"
        sql = sql & vbCrLf & " WHERE IdContoRF  =0"
        sql = sql & vbCrLf & " AND Manuale = 1"
        sql = sql & vbCrLf & " AND NOT(Select C.idIrpef  "
        sql = sql & vbCrLf & " FROM  TipoAnagraficaCPartite C  "
        sql = sql & vbCrLf & " INNER JOIN tipoanagrafica T ON  T.IdTipoAnagrafica = C.id  "
        sql = sql & vbCrLf & " INNER JOIN contatti CO  ON CO.IdTipoAnagrafica = T.IdTipoAnagrafica"
        sql = sql & vbCrLf & " where CO.IdContatto = FornitoriPreparaPagamentiManServer.IdFornitore ) IS NULL"
        cn.Execute(sql)

        Dim NumeroDistinta As Integer
        Dim DataD As Date
        Dim L_Pagamento As Integer
        NumeroDistinta = C_numerodistinta
        If IsDate(TextBox2.Text) Then DataD = TextBox2.Text

        With rrcd0

            ' The filters here must match the row query below, so that the rows checked are the
            ' ones later stamped. The SEPA and Euro boxes add the same currency filter.
            sql = "SELECT IdBanca, NumeroDistinta , datapresentazione FROM FornitoriPreparaPagamentiManServer"
            sql = sql & vbCrLf & " Where Emetti = 1"
            sql = sql & vbCrLf & " AND Manuale = 1"
            sql = sql & vbCrLf & " AND NumeroDistinta = " & NumeroDistinta
            sql = sql & vbCrLf & " and IdBanca = " & C_BancaFiltra
            If CheckSepa.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " And Sepa = 1"
                sql = sql & vbCrLf & " and idvaluta = 1001"

            End If
            If CheckEstero.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " and Estero = 1"
            End If
            If CheckEuro.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " and idvaluta = 1001"
            End If
            sql = sql & vbCrLf & " Group By IdBanca, NumeroDistinta, datapresentazione"

            rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd0.EOF Then
                rrcd0.Close()
                MsgBox("Nulla da registrare !!!")
                Exit Sub
            End If
            ' MoveLast and then MoveFirst make the keyset cursor report RecordCount before it is
            ' read.
            rrcd0.MoveLast()
            rrcd0.MoveFirst()
            NumeroRecord = .RecordCount
            NumeroDistinta = .Fields("NumeroDistinta").Value
            ' The batch date comes from the stored rows and replaces the one read from TextBox2.
            DataD = .Fields("datapresentazione").Value
            rrcd0.Close()
            ' Bank and batch number are fixed by the WHERE, so more than one group means the rows
            ' hold differing datapresentazione values.
            If NumeroRecord > 1 Then
                MsgBox("la Distinta può contenere una sola banca !!!")
                NumeroDistinta = 0
                If IsDate(TextBox2.Text) Then DataD = TextBox2.Text
                Exit Sub
            End If

        End With

        sql = "select * from FornitoriPreparaPagamentiManServer"
        sql = sql & vbCrLf & " Where Emetti = 1"
        sql = sql & vbCrLf & " AND Manuale = 1"
        sql = sql & vbCrLf & " AND NumeroDistinta = " & NumeroDistinta
        sql = sql & vbCrLf & " and IdBanca = " & C_BancaFiltra
        If CheckSepa.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " And Sepa = 1"
            sql = sql & vbCrLf & " and idvaluta = 1001"

        End If
        If CheckEstero.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " and Estero = 1"
        End If
        If CheckEuro.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " and idvaluta = 1001"
        End If

        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ProgressBar1.Visible = True
        If Not rrcd0.EOF Then
            rrcd0.MoveLast()
            PP = 0
            P = 0
            ' P is one row's share of the bar. Example: Maximum 100 with 8 rows gives a step of
            ' 12.5.
            P = ProgressBar1.Maximum / rrcd0.RecordCount
            rrcd0.MoveFirst()
        End If
        Dim rs As ADODB.Recordset
        ' rs refers to the same recordset object, so moving rrcd0 moves the row that rs reads and
        ' updates.
        rs = rrcd0
        Nota = ""


        While Not rrcd0.EOF


            ' L_Fornitore is 0 before the first row, and this branch starts the first group.
            If IsNothing.IsNt(L_Fornitore) Then L_Pagamento = rs.Fields("NumeroPagamento").Value

            If IsNothing.IsNt(L_Fornitore) Then
                If IsNothing.IsNt(L_Pagamento) Then
                    L_Pagamento = F_NumeroPagamento()
                End If
                L_Fornitore = rs.Fields("IdFornitore").Value
                L_progetto = rs.Fields("idprogettoRendiconto").Value
                L_SedeCompetenza = rs.Fields("idSedeCompetenza").Value
                Nota = "Fatt. "
                L_DataFattura = Nothing
            End If

            ' A change in supplier, project or seat starts a new group. The group keeps the first
            ' row's payment number, or a new one from F_NumeroPagamento when that number is
            ' flagged.
            If L_Fornitore <> rs.Fields("IdFornitore").Value Or L_progetto <> rs.Fields("idprogettoRendiconto").Value Or L_SedeCompetenza <> rs.Fields("idSedeCompetenza").Value Then
                L_Pagamento = rs.Fields("NumeroPagamento").Value
                If IsNothing.IsNt(L_Pagamento) Then
                    L_Pagamento = F_NumeroPagamento()
                End If
                L_Fornitore = rs.Fields("IdFornitore").Value
                L_progetto = rs.Fields("idprogettoRendiconto").Value
                L_SedeCompetenza = rs.Fields("idSedeCompetenza").Value
                Nota = ""
                Nota = "Fatt. "
                L_DataFattura = Nothing
            End If

            ' The note grows through the group, so each row carries the invoice numbers of the
            ' earlier rows in its group.
            If Not IsNothing.IsNt(rs.Fields("NumeroFattura").Value) Then
                Nota = Nota & "Nr. " & rs.Fields("NumeroFattura").Value
            End If

            ' The date is appended only when it differs from the last one noted. Right after a
            ' group start, L_DataFattura is reset to Nothing, the zero date.
            If Not CDate(L_DataFattura) = rs.Fields("DataFattura").Value Then
                Nota = Nota & " del " & rs.Fields("DataFattura").Value
                L_DataFattura = rs.Fields("DataFattura").Value
            End If

            Nota = Trim(Nota)

            If IsNothing.IsNt(L_Pagamento) Then
                L_Pagamento = F_NumeroPagamento()
            End If


            ' Each row gets its group's payment number, the batch number, today as presentation
            ' date, and the note as built so far.
            rs.Fields("NumeroPagamento").Value = L_Pagamento
            rs.Fields("NumeroDistinta").Value = NumeroDistinta
            rs.Fields("Datapresentazione").Value = Today
            rs.Fields("Note").Value = Nota
            rs.Update()

            ' Restarting at 0 keeps the bar in range. Example: with Maximum 100 and step 30, the
            ' values run 30, 60, 90, then 0 and 30.
            If PP + P > ProgressBar1.Maximum Then PP = 0
            PP = PP + P
            ProgressBar1.Value = PP

            rrcd0.MoveNext()
        End While
        rs.Close()
        rs = Nothing
        ' Saving uses DataD from the grouped query, not the Today written to the rows, and only
        ' then is the batch printed and the form reloaded.
        Call SalvataggioDistinta(NumeroDistinta, DataD)

        ProgressBar1.Visible = False
        Call StampaDistinta(NumeroDistinta)
        Azzera()
        RidimensioBanche()
        Ridimensiona()
        RidimensionaCsv()
        Exit Sub
' Show the error, log the failing SQL, close the recordset and stop, so the batch is neither
' saved nor printed after a failed step.
Errore:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        If rrcd0.State = ADODB.ObjectStateEnum.adStateOpen Then
            ' A pending edit is cancelled first, because ADO refuses to close a recordset while an
            ' edit is in progress.
            If rrcd0.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd0.CancelUpdate()
            rrcd0.Close()
        End If
        ProgressBar1.Visible = False
        Exit Sub

    End Sub


End Class
