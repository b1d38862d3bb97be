' Form code that fills a bank-account combo and a currency combo from the database and saves one
' Transfershq row from the form's amount fields. Every method builds its SQL in the shared
' TblInput string and reads shared values such as C_ProgettoRendiconto, C_SedeC, C_SedeAmm and
' C_ValutaSC, so these must be set before the method is called. The currency loaders list the
' currencies that have partitadoppia movements dated before Iddate and always add currency 1001.
' Salvataggio writes through the shared rrcd1 recordset on cn, then numbers new rows and reports
' success in salvataggio_pn.
Partial Friend Class TransfersHQCompensazioniCorr
    Inherits System.Windows.Forms.Form

    Public WithEvents grossbirr As System.Windows.Forms.TextBox
    Public WithEvents Numerotransazione_S As System.Windows.Forms.TextBox
    Public WithEvents DCBanca1 As System.Windows.Forms.ComboBox


    ''' <summary>
    ''' Fills DCBanca1 with accounts in the bank groups from StringaIdGruppoCogeBanca, plus the
    ''' account from F_ContoInvii when there is one, and leaves out report codes ending in ".0" or
    ''' ".00". It then selects C_contobanca's entry.
    ''' </summary>
    Private Sub Carica_Conti()
        ' Reassigned after the IdgruppoLeggiCash call, so the query below gets this exact filter
        ' whatever that call leaves in the shared field.
        ApriDbSede.Stringa = " and not (ContoReport like '%.0') " & " and not (ContoReport like '%.00')"

        Call IdgruppoLeggiCash(CC_Cassaloco_C, CC_Bancaloco_C, 0, 0, 0, 0, 0)


        ApriDbSede.Stringa = " and not (ContoReport like '%.0') " & " and not (ContoReport like '%.00')"
        TblInput = "select "
        TblInput = TblInput + " conti.IdConto, "

        ' The same name-plus-report-code expression is used for ORDER BY and for the CaricaValore
        ' lookup below, so the text set on DCBanca1 matches a loaded entry.
        TblInput = TblInput + " NomeConto + ' ' +  contoreport as NomeConto,"

        TblInput = TblInput + " conti.IdProgetto,"
        TblInput = TblInput + " conti.IdGruppoCoge,"
        TblInput = TblInput + " conti.IDTipoConto, "

        TblInput = TblInput + " conti.idmastro,  "
        TblInput = TblInput + " gruppicoge.budgetitem, "
        TblInput = TblInput + " conti.idchiave "

        TblInput = TblInput + " from conti "
        TblInput = TblInput + " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "

        'conto invii


        TblInput = TblInput + " where "
        ' The parentheses group the OR, so the report-code exclusion appended after them applies
        ' to the sending account as well as to the bank-group accounts.
        TblInput = TblInput + "( "
        TblInput = TblInput + StringaIdGruppoCogeBanca("conti")

        If Not IsNt(F_ContoInvii()) Then

            TblInput = TblInput + " or conti.idconto = " & F_ContoInvii()

        End If
        TblInput = TblInput + ") "
        TblInput = TblInput + ApriDbSede.Stringa

        TblInput = TblInput + " ORDER BY  NomeConto + ' ' +  contoreport "
        Call CaricaCB(DCBanca1, TblInput, "NomeConto", "idconto")

        ' From here on errors are ignored: if the lookup fails, the combo keeps whatever entry it
        ' had after loading.
        On Error Resume Next
        On Error Resume Next

        If Not IsNt(C_contobanca) Then
            DCBanca1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contobanca)

        End If

    End Sub

    ''' <summary>
    ''' Exits without touching DataCombo1 unless project, site and a parsable date are present.
    ''' GROUP BY yields one row per currency found before the date, and the UNION adds currency 1001
    ''' from Valute, so it appears even with no movements.
    ''' </summary>
    Private Sub Visualizza()
        If IsNt(C_ProgettoRendiconto) Then Exit Sub

        If IsNt(C_SedeC) Then Exit Sub

        If IsNt(Iddate.Text) Then Exit Sub

        If Not IsDate(Iddate.Text) Then Exit Sub

        ' Called before the query is built; the two filtered variants below skip this call.
        Call E_UpdateDataFattura()

        TblInput = " SELECT "

        TblInput = TblInput & " V.Descrizione as Valuta,"
        TblInput = TblInput & " P.idValuta as ValutaCaricata"
        TblInput = TblInput & " FROM partitadoppia AS p  "
        TblInput = TblInput & " INNER JOIN Valute AS V ON P.idValuta = V.Id"
        TblInput = TblInput & " INNER JOIN elencosedi As E ON E.idsede = P.idsedecompetenza"
        TblInput = TblInput & " INNER JOIN elencosedi As F ON F.idsede = P.idsedeamm"

        TblInput = TblInput & " where "
        TblInput = TblInput & " (P.datatransazione < " & MinoreStringaData(CDate(Iddate.Text)) & " )"

        If Not IsNt(C_SedeC) Then
            TblInput = TblInput & " and idsedecompetenza = " & C_SedeC
        End If

        If UsaSedeAmm() Then
            If Not IsNt(C_SedeAmm) Then
                ' vbCrLf is only whitespace inside the SQL.
                TblInput = TblInput & vbCrLf & " and idsedeamm = " & C_SedeAmm
            End If
        End If

        ' The administrative-site filter is added only when UsaSedeAmm returns True and C_SedeAmm
        ' is set; the project filter is always applied.
        TblInput = TblInput & " and P.IdProgettorendiconto=" & C_ProgettoRendiconto

        ' Currency 1001 is excluded here because the UNION part adds it once on its own.
        TblInput = TblInput & " and  not P.idValuta = 1001"

        TblInput = TblInput & " GROUP BY  "
        TblInput = TblInput & " P.idValuta, "
        TblInput = TblInput & " V.Descrizione"

        TblInput = TblInput & " union  SELECT "

        TblInput = TblInput & " Descrizione,"
        TblInput = TblInput & " id"
        TblInput = TblInput & " from  Valute "

        TblInput = TblInput & " where id = 1001"

        TblInput = TblInput & " ORDER BY "

        TblInput = TblInput & " V.Descrizione"

        ' A load error shows its message, and Resume Next continues after the failing statement,
        ' so the selection step still runs.
        On Error GoTo L0

        Call CaricaCB(DataCombo1, TblInput, "Valuta", "ValutaCaricata")

        On Error Resume Next

        ' Selects by description text, so C_ValutaSC is shown only if its description is among the
        ' loaded entries.
        If Not IsNt(C_ValutaSC) Then
            DataCombo1.Text = CaricaValore("valute", "descrizione", "id", C_ValutaSC)
        End If


        Me.Cursor = Cursors.Default
        Exit Sub
L0:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Builds the same currency list as Visualizza, restricted to movements on the F_ContoTransfers
    ''' account, without calling E_UpdateDataFattura.
    ''' </summary>
    Private Sub VisualizzaFiltra()
        If IsNt(C_ProgettoRendiconto) Then Exit Sub

        If IsNt(C_SedeC) Then Exit Sub

        If IsNt(Iddate.Text) Then Exit Sub

        If Not IsDate(Iddate.Text) Then Exit Sub


        TblInput = " SELECT "

        TblInput = TblInput & " V.Descrizione as Valuta,"
        TblInput = TblInput & " P.idValuta as ValutaCaricata"
        TblInput = TblInput & " FROM partitadoppia AS p  "
        TblInput = TblInput & " INNER JOIN Valute AS V ON P.idValuta = V.Id"
        TblInput = TblInput & " INNER JOIN elencosedi As E ON E.idsede = P.idsedecompetenza"
        TblInput = TblInput & " INNER JOIN elencosedi As F ON F.idsede = P.idsedeamm"

        TblInput = TblInput & " where "
        TblInput = TblInput & " (P.datatransazione < " & MinoreStringaData(CDate(Iddate.Text)) & " )"

        TblInput = TblInput & " and P.idconto = " & F_ContoTransfers()

        If Not IsNt(C_SedeC) Then
            TblInput = TblInput & " and idsedecompetenza = " & C_SedeC
        End If

        If UsaSedeAmm() Then
            If Not IsNt(C_SedeAmm) Then
                TblInput = TblInput & vbCrLf & " and idsedeamm = " & C_SedeAmm
            End If
        End If

        TblInput = TblInput & " and P.IdProgettorendiconto=" & C_ProgettoRendiconto

        TblInput = TblInput & " and  not P.idValuta = 1001"

        TblInput = TblInput & " GROUP BY  "
        TblInput = TblInput & " P.idValuta, "
        TblInput = TblInput & " V.Descrizione"

        TblInput = TblInput & " union  SELECT "

        TblInput = TblInput & " Descrizione,"
        TblInput = TblInput & " id"
        TblInput = TblInput & " from  Valute "

        TblInput = TblInput & " where id = 1001"

        TblInput = TblInput & " ORDER BY "

        TblInput = TblInput & " V.Descrizione"

        On Error GoTo L0

        Call CaricaCB(DataCombo1, TblInput, "Valuta", "ValutaCaricata")

        On Error Resume Next

        If Not IsNt(C_ValutaSC) Then
            DataCombo1.Text = CaricaValore("valute", "descrizione", "id", C_ValutaSC)
        End If


        Me.Cursor = Cursors.Default
        Exit Sub
L0:
        MsgBox(Err.Description)
        Resume Next
    End Sub


    ''' <summary>
    ''' Builds the same query text as VisualizzaFiltra and loads it in the same way.
    ''' </summary>
    Private Sub VisualizzaFiltraAmm()
        If IsNt(C_ProgettoRendiconto) Then Exit Sub

        If IsNt(C_SedeC) Then Exit Sub

        If IsNt(Iddate.Text) Then Exit Sub

        If Not IsDate(Iddate.Text) Then Exit Sub


        TblInput = " SELECT "

        TblInput = TblInput & " V.Descrizione as Valuta,"
        TblInput = TblInput & " P.idValuta as ValutaCaricata"
        TblInput = TblInput & " FROM partitadoppia AS p  "
        TblInput = TblInput & " INNER JOIN Valute AS V ON P.idValuta = V.Id"
        TblInput = TblInput & " INNER JOIN elencosedi As E ON E.idsede = P.idsedecompetenza"
        TblInput = TblInput & " INNER JOIN elencosedi As F ON F.idsede = P.idsedeamm"

        TblInput = TblInput & " where "
        TblInput = TblInput & " (P.datatransazione < " & MinoreStringaData(CDate(Iddate.Text)) & " )"

        TblInput = TblInput & " and P.idconto = " & F_ContoTransfers()

        If Not IsNt(C_SedeC) Then
            TblInput = TblInput & " and idsedecompetenza = " & C_SedeC
        End If

        If UsaSedeAmm() Then
            If Not IsNt(C_SedeAmm) Then
                TblInput = TblInput & vbCrLf & " and idsedeamm = " & C_SedeAmm
            End If
        End If

        TblInput = TblInput & " and P.IdProgettorendiconto=" & C_ProgettoRendiconto

        TblInput = TblInput & " and  not P.idValuta = 1001"

        TblInput = TblInput & " GROUP BY  "
        TblInput = TblInput & " P.idValuta, "
        TblInput = TblInput & " V.Descrizione"

        TblInput = TblInput & " union  SELECT "

        TblInput = TblInput & " Descrizione,"
        TblInput = TblInput & " id"
        TblInput = TblInput & " from  Valute "

        TblInput = TblInput & " where id = 1001"

        TblInput = TblInput & " ORDER BY "

        TblInput = TblInput & " V.Descrizione"

        On Error GoTo L0

        Call CaricaCB(DataCombo1, TblInput, "Valuta", "ValutaCaricata")

        On Error Resume Next

        If Not IsNt(C_ValutaSC) Then
            DataCombo1.Text = CaricaValore("valute", "descrizione", "id", C_ValutaSC)
        End If


        Me.Cursor = Cursors.Default
        Exit Sub
L0:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Only checks that a date was entered, then shows the description for C_ValutaSC without
    ''' reloading the list. It has no error handler, so a failing lookup goes to the caller.
    ''' </summary>
    Private Sub Visualizza_G()

        If IsNt(Iddate.Text) Then Exit Sub

        Me.Cursor = Cursors.Default

        DataCombo1.Text = CaricaValore("valute", "descrizione", "id", C_ValutaSC)


        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Reuses the first Transfershq row with this transaction number and Sede_Passaggio, or adds
    ''' one. Val turns an empty box into 0 and "12abc" into 12.
    ''' </summary>
    Private Sub Salvataggio()


        TblInput = "Select * from Transfershq where numerotransazione =" & Val(Numerotransazione_S.Text) & " and idsede1 = " & Sede_Passaggio

        ' ADO cursor type 1 is keyset and lock type 2 is pessimistic, so the row can be edited in
        ' place.
        rrcd1.Open(TblInput, cn, 1, 2)

        If rrcd1.EOF Then
            rrcd1.AddNew()
        End If

        With rrcd1
            ' Stays active to the end of the procedure, so any field that can't be assigned, or a
            ' failed update, drops the row, leaves the save flag unset and goes back to
            ' Command1_Click, which shows it. A non-numeric ExchangeRate, for example, makes CDbl
            ' fail.
            On Error GoTo ErrSalva
            .Fields("Iddate").Value = Iddate.Text
            ' Both gross and net transferred take NetTransferred while charges are zero, so gross
            ' always equals net. grossbirr and Received likewise both take AmountInCurrency.
            .Fields("grossTransferred").Value = NetTransferred.Text
            .Fields("Transfercharges").Value = 0
            .Fields("NetTransferred").Value = NetTransferred.Text
            .Fields("grossbirr").Value = AmountInCurrency.Text
            .Fields("bankcharges").Value = 0
            .Fields("Received").Value = AmountInCurrency.Text
            ' Rounded to six decimals, e.g. 1.23456789 becomes 1.234568, while
            ' ExchangeRateAltraValuta below stores the raw text.
            .Fields("ExchangeRate").Value = Math.Round(CDbl(ExchangeRate.Text), 6)

            ' Written only when the box has text. An empty box was looked up as 0, but no number
            ' is stored here.
            If Not IsNt(Numerotransazione_S.Text) Then
                .Fields("numerotransazione").Value = Numerotransazione_S.Text
            End If

            .Fields("idprogetto").Value = C_ProgettoRendiconto
            .Fields("IDContoBanca").Value = C_contobanca
            .Fields("IDContoSpese").Value = C_ContoSpese
            .Fields("Valuta").Value = C_ValutaSC

            .Fields("ExchangeRateAltraValuta").Value = ExchangeRate.Text
            .Fields("AmountInCurrency").Value = AmountInCurrency.Text

            .Fields("TransferChargesAV").Value = 0

            .Fields("ValutaCaricata").Value = C_ValutaSC

            .Fields("idsede").Value = C_SedeC
            .Fields("IdSede1").Value = Sede_Passaggio

            ' Falling back to C_SedeC changes the shared variable itself, so the value persists
            ' after the save. It also becomes idorigine.
            If IsNt(C_SedeAmm) Then
                C_SedeAmm = C_SedeC
            End If
            .Fields("IdSedeAmm").Value = C_SedeAmm

            .Fields("idgruppo1").Value = C_idgruppo1
            .Fields("idgruppo2").Value = C_idgruppo2
            .Fields("idgruppo3").Value = C_idgruppo3
            .Fields("IdProgettoAdmin").Value = C_Contatto
            .Fields("idorigine").Value = C_SedeAmm
            .Fields("IdDestinazione").Value = C_SedeAmm1
        End With

        Cn_rcd1Update(rrcd1)

        Call Close_rrcd()

        ' Gives every row whose ID is still null an ID of Sede_Passaggio × 10,000,000 +
        ' IdAutonumber, e.g. site 3 with autonumber 42 becomes 30000042. IDs stay distinct between
        ' sites while autonumbers stay below 10,000,000.
        cn.Execute("Update Transfershq set ID = " & Sede_Passaggio * 10000000.0# & " + IdAutonumber  where id is null")

        ' Reached only when every assignment, the update and the numbering succeeded.
        salvataggio_pn = True
        Exit Sub
ErrSalva:
        ' Number and description are copied first because the cleanup calls below can reset Err
        ' before it is raised again to the caller.
        Dim nErrSalva As Integer = Err.Number
        Dim sErrSalva As String = Err.Description
        salvataggio_pn = False
        ' CancelUpdate is called only on an open recordset with a pending edit or new row, so
        ' nothing half-filled is kept.
        If rrcd1.State <> ADODB.ObjectStateEnum.adStateClosed Then
            If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
        End If
        Call Close_rrcd()
        Err.Raise(nErrSalva, , sErrSalva)

    End Sub

End Class
