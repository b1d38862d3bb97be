' Loads the lookup combo boxes for a transfer between project and office and saves the transfer.
' Each loader builds SQL by string concatenation from form fields and selected ids, fills a combo
' through CaricaCB, and then restores the selected text from a stored id with CaricaValore.
' Carica_CoFinanziatore lists contacts tied to the chosen expense account. Carica_Conti lists bank
' and cash accounts plus up to four accounts returned by F_ functions. Visualizza lists currencies
' with earlier movements on the transfers account. Salvataggio writes one Transfershq row keyed by
' transaction number and Sede_Passaggio, reports the outcome in salvataggio_pn, and then stamps ID
' on any row that has none.
Partial Class TransfersProjToOngCor
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Nothing loads until an expense account is chosen. GROUP BY returns each contact once, even
    ''' when it has several BudgetsCoFinanziati rows for the same account.
    ''' </summary>
    Private Sub Carica_CoFinanziatore()
        If IsNt(C_ContoSpese_C) = True Then
            Exit Sub
        End If

        sql = "SELECT  contatti.IdContatto as idcontatto, NomeSocietà as NomeSocietà From contatti"
        sql = sql & vbCrLf & " inner join BudgetsCoFinanziati on BudgetsCoFinanziati.idcontatto = contatti.idcontatto"
        sql = sql & vbCrLf & " where "
        ' C_ContoSpese_C is concatenated without quotes, so it has to hold a numeric id.
        sql = sql & vbCrLf & " BudgetsCoFinanziati.idconto =" & C_ContoSpese_C

        sql = sql & vbCrLf & " group by  contatti.IdContatto, NomeSocietà "
        sql = sql & vbCrLf & " ORDER BY NomeSocietà"
        CaricaCB(DataCombo4, sql, "nomesocietà", "idcontatto")

        ' If the stored contact cannot be shown, execution continues and the combo keeps whatever
        ' text it already had.
        On Error Resume Next
        If IsNt(C_Contatto) = False Then
            DataCombo4.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
            On Error GoTo 0
        End If
    End Sub

    Private Sub Carica_Conti()

        ' Drops accounts whose ContoReport ends in ".0" or ".00". For example, "4.0" and "4.00"
        ' are excluded, while "4.05" is kept.
        Stringa = " and not (ContoReport like '%.0') " &
 " and not (ContoReport like '%.00')"

        Call IdgruppoLeggiCash(CC_Cassaloco_C, CC_Bancaloco_C, 0, 0, 0, 0, 0)

        ' Stringa is set again after IdgruppoLeggiCash, so the filter appended at the end of the
        ' query has this value whatever the call left in it.
        Stringa = " and not (ContoReport like '%.0') " &
 " and not (ContoReport like '%.00')"


        TblInput = "select "
        TblInput = TblInput & " conti.IdConto, "
        TblInput = TblInput & " NomeConto + ' ' +  contoreport as NomeConto,"
        TblInput = TblInput & " conti.IdProgetto,"
        TblInput = TblInput & " conti.IdGruppoCoge,"
        TblInput = TblInput & " conti.IDTipoConto, "
        TblInput = TblInput & " conti.idmastro,  "
        TblInput = TblInput & " gruppicoge.budgetitem, "
        TblInput = TblInput & " conti.idchiave "

        TblInput = TblInput & " from conti "
        TblInput = TblInput & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "

        TblInput = TblInput & " where "
        ' The parentheses group the base condition with the optional "or conti.idconto = n" terms,
        ' so the Stringa filter applies to all of them.
        TblInput = TblInput & "( "
        TblInput = TblInput & " (conti.idmastro = 3 and conti.idgruppi like 'C.IV%')"


        If IsNt(F_ProgettiCreditiOng) = False Then
            TblInput = TblInput & " or " & "conti.idconto = " & F_ProgettiCreditiOng()
        End If

        If IsNt(F_ProgettiDebiti_V_Ong) = False Then
            TblInput = TblInput & " or " & "conti.idconto = " & F_ProgettiDebiti_V_Ong()
        End If


        If IsNt(F_IdContoTransitorio) = False Then
            TblInput = TblInput & " or " & "conti.idconto = " & F_IdContoTransitorio()
        End If


        If IsNt(F_IdContoTransitorioE) = False Then
            TblInput = TblInput & " or " & "conti.idconto = " & F_IdContoTransitorioE()
        End If

        ' Closes the group opened above. Without it, the AND clauses in Stringa would bind only to
        ' the last OR term.
        TblInput = TblInput & ") "


        TblInput = TblInput & Stringa

        TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport "
        CaricaCB(DCBanca1, TblInput, "NomeConto", "idconto")

        On Error Resume Next
        ' Selects the saved bank account by the same "name + space + report code" text that the
        ' list displays.
        If Not IsNt(C_contobanca) Then
            DCBanca1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contobanca)
        End If
        On Error GoTo 0

    End Sub
    ''' <summary>
    ''' Needs a project, a site and a valid date before it rebuilds the currency list.
    ''' E_UpdateDataFattura runs first.
    ''' </summary>
    Private Sub Visualizza()
        If IsNt(C_ProgettoRendiconto) Then Exit Sub
        If IsNt(C_SedeC) Then Exit Sub
        If IsNt(Iddate.Text) Then Exit Sub
        If Not IsDate(Iddate.Text) Then Exit Sub
        Call E_UpdateDataFattura()

        On Error Resume Next

        sql = " SELECT "
        sql = sql & vbCrLf & " V.Descrizione as Valuta,"
        sql = sql & vbCrLf & " P.idValuta as ValutaCaricata"
        sql = sql & vbCrLf & " FROM partitadoppia AS p  "
        sql = sql & vbCrLf & " INNER JOIN Valute AS V ON P.idValuta = V.Id"
        sql = sql & vbCrLf & " INNER JOIN elencosedi As E ON E.idsede = P.idsedecompetenza"
        sql = sql & vbCrLf & " INNER JOIN elencosedi As F ON F.idsede = P.idsedeamm"
        sql = sql & vbCrLf & " where "
        ' Uses a strict "<", so movements dated on the chosen day are left out.
        sql = sql & vbCrLf & " (P.datatransazione < " & MinoreStringaData(CDate(Iddate.Text)) & " )"
        sql = sql & vbCrLf & " and P.idconto = " & F_ContoTransfers()


        If IsNt(C_SedeC) = False Then sql = sql & vbCrLf & " and idsedecompetenza = " & C_SedeC

        If UsaSedeAmm() = True Then If IsNt(C_SedeAmm) = False Then sql = sql & vbCrLf & " and idsedeamm = " & C_SedeAmm

        sql = sql & vbCrLf & " and P.IdProgettorendiconto=" & C_ProgettoRendiconto

        sql = sql & vbCrLf & " and  not P.idValuta = 1001"

        sql = sql & vbCrLf & " and not ("
        ' "1 = 0" seeds the group so each optional "or" term can be appended the same way. With no
        ' transaction numbers, "not (1 = 0)" is true and excludes nothing. With S = 12 the clause
        ' becomes "not (1 = 0 or numerotransazione = 12)".
        sql = sql & vbCrLf & " 1 = 0"
        If Not IsNt(Numerotransazione_C.Text) Then
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " numerotransazione = " & NumeroSql(Numerotransazione_C.Text)
        End If
        If Not IsNt(Numerotransazione_S.Text) Then
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " numerotransazione = " & NumeroSql(Numerotransazione_S.Text)
        End If
        If Not IsNt(Numerotransazione_D.Text) Then
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " numerotransazione = " & NumeroSql(Numerotransazione_D.Text)
        End If

        sql = sql & vbCrLf & ")"

        sql = sql & vbCrLf & " GROUP BY  "
        sql = sql & vbCrLf & " P.idValuta, "
        sql = sql & vbCrLf & " V.Descrizione"

        ' The UNION adds currency 1001 unconditionally, so it is offered even when it has no prior
        ' movement. The main branch excludes it so it is not listed twice.
        sql = sql & vbCrLf & " union  SELECT "
        sql = sql & vbCrLf & " Descrizione,"
        sql = sql & vbCrLf & " id"
        sql = sql & vbCrLf & " from  Valute "
        sql = sql & vbCrLf & " where id = 1001"
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " V.Descrizione"

        ' Load errors jump to ErrGestione. That label resumes at the next line, so a failed load
        ' leaves the combo as it was.
        On Error GoTo ErrGestione
        Call CaricaCB(DataCombo1, sql, "Valuta", "ValutaCaricata")
        On Error Resume Next

        If Not IsNt(C_ValutaSC) Then
            DataCombo1.Text = CaricaValore("valute", "descrizione", "id", C_ValutaSC)
        End If

        Cursor = Cursors.Default
        Exit Sub
ErrGestione:
        Resume Next
    End Sub

    ''' <summary>
    ''' Runs the same guards and date update as Visualize but does not reload the list. It only
    ''' reselects the stored currency.
    ''' </summary>
    Private Sub VisualizzaFiltra()
        If IsNt(C_ProgettoRendiconto) Then Exit Sub
        If IsNt(C_SedeC) Then Exit Sub
        If IsNt(Iddate.Text) Then Exit Sub
        If Not IsDate(Iddate.Text) Then Exit Sub
        Call E_UpdateDataFattura()

        If Not IsNt(C_ValutaSC) Then DataCombo1.Text = CaricaValore("valute", "descrizione", "id", C_ValutaSC)

        Cursor = Cursors.Default
        Exit Sub
ErrGestione:
        Resume Next
    End Sub

    ''' <summary>
    ''' Same steps as VisualizzaFiltra, with errors from restoring the currency ignored.
    ''' </summary>
    Private Sub VisualizzaFiltraAmm()


        If IsNt(C_ProgettoRendiconto) Then Exit Sub
        If IsNt(C_SedeC) Then Exit Sub
        If IsNt(Iddate.Text) Then Exit Sub
        If Not IsDate(Iddate.Text) Then Exit Sub
        Call E_UpdateDataFattura()

        On Error Resume Next
        If Not IsNt(C_ValutaSC) Then DataCombo1.Text = CaricaValore("valute", "descrizione", "id", C_ValutaSC)
        Cursor = Cursors.Default
        Exit Sub
        Resume Next
    End Sub
    Private Sub Visualizza_G()
        ' per mantenere le variabil caricate a video
        Cursor = Cursors.Default
        On Error Resume Next
        ' Runs even when C_ValutaSC is empty. Any resulting error is ignored.
        DataCombo1.Text = CaricaValore("valute", "descrizione", "id", C_ValutaSC)
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' CDbl parses text in the current culture and the result is written in invariant form. For
    ''' example, "1,5" under a comma-decimal culture becomes "1.5", and "12" stays "12". Text that
    ''' is not numeric raises an error.
    ''' </summary>
    Private Function NumeroSql(ByVal testo As String) As String
        Return CDbl(testo).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Sub Salvataggio()
        sql = "Select * from Transfershq  "
        If Numerotransazione_S.Text = "" Then
            ' With no transaction number, "1 = 0" matches nothing, so the EOF branch below adds a
            ' new row.
            sql = sql & vbCrLf & " where (1 = 0)  "
        Else
            sql = sql & vbCrLf & " where (numerotransazione=" & NumeroSql(Numerotransazione_S.Text) & " )  "
        End If
        sql = sql & vbCrLf & " and idsede1 = " & Sede_Passaggio
        ' A keyset cursor with a pessimistic lock lets the row be edited in place and written
        ' back.
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd1.EOF = True Then
            rrcd1.AddNew()
            rrcd1.Fields("IdSede1").Value = Sede_Passaggio
        End If

        ' Field assignment errors do not stop the loop. They are left in Err and checked after the
        ' block.
        On Error Resume Next
        With rrcd1
            .Fields("Iddate").Value = Iddate.Text
            ' Gross equals net and the charges are stored as 0, so no transfer fee is recorded.
            .Fields("grossTransferred").Value = NetTransferred.Text
            .Fields("Transfercharges").Value = 0
            .Fields("NetTransferred").Value = NetTransferred.Text
            .Fields("grossbirr").Value = AmountInCurrency.Text
            .Fields("bankcharges").Value = 0
            .Fields("Received").Value = AmountInCurrency.Text
            ' Stored rounded to 6 decimals, while ExchangeRateAltraValuta below gets the unrounded
            ' text.
            .Fields("ExchangeRate").Value = Math.Round(CDbl(ExchangeRate.Text), 6)

            If Not Numerotransazione_S.Text = "" Then .Fields("numerotransazione").Value = Numerotransazione_S.Text
            .Fields("idprogetto").Value = C_ProgettoRendiconto
            .Fields("IDContoBanca").Value = C_contobanca
            .Fields("IDContoSpese").Value = C_ContoSpese_C
            .Fields("Valuta").Value = C_ValutaSC
            .Fields("ExchangeRateAltraValuta").Value = ExchangeRate.Text
            .Fields("AmountInCurrency").Value = AmountInCurrency.Text
            .Fields("TransferChargesAV").Value = 0
            .Fields("ValutaCaricata").Value = C_ValutaSC
            .Fields("idsede").Value = C_SedeC
            .Fields("idsede1").Value = Sede_Passaggio
            ' Falls back to the competence site and also overwrites C_SedeAmm on the form, so
            ' later code sees the fallback value.
            If IsNt(C_SedeAmm) = True Then C_SedeAmm = C_SedeC
            .Fields("IdSedeAmm").Value = C_SedeAmm

            .Fields("idgruppo1").Value = 0
            .Fields("idgruppo2").Value = 0
            .Fields("idgruppo3").Value = 0

            .Fields("IdProgettoAdmin").Value = C_Contatto

            .Fields("idorigine").Value = C_SedeOrigine
            .Fields("IdDestinazione").Value = C_SedeDestino



        End With

        ' CancelUpdate discards the pending edits before the recordset is closed, and
        ' salvataggio_pn marks the save as failed.
        If Err.Number <> 0 Then
            MsgBox(Err.Description)
            rrcd1.CancelUpdate()
            Close_rrcd()
            salvataggio_pn = False
            Exit Sub
        End If
        Cn_rcd1Update(rrcd1)
        If Err.Number <> 0 Then
            MsgBox(Err.Description)
            Close_rrcd()
            salvataggio_pn = False
            Exit Sub
        End If
        Close_rrcd()
        ' Runs only after the record is closed, so the new row's IdAutonumber exists. For
        ' Sede_Passaggio = 3 and IdAutonumber = 42, ID becomes 30000042. Rows that already have an
        ' ID are not touched.
        cn.Execute("Update Transfershq set ID = " & Sede_Passaggio * 10000000 & " + IdAutonumber  where id is null")
        salvataggio_pn = True


    End Sub


End Class
