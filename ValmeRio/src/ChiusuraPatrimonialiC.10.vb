' Builds the closing-balance working data for one contact on this form. CaricaChiusure sums
' partitadoppia movements per group, account, badge, contact, currency, offices and reporting
' project, from the date given by MinoreStringaData(F_DataBilancio()) up to the date in Data. It
' writes each nonzero balance as a row of the table named by NomeTabella and then calls
' CalcolaTotali. CalcolaTotali fills SaldoOng and saldoProgetti, rebuilds a summary table whose
' name ends in NomePc, and loads DataCombo2 from it. Both routines share the form-level sql
' string, the rrcd recordsets and connection cn, with C_Contatto and C_Progetto as filters.
Partial Class ChiusuraPatrimonialiC
    Inherits System.Windows.Forms.Form

    Private Sub CalcolaTotali()

        ' rs only aliases rrcd30, which is opened, read and closed twice in this routine: once per
        ' query.
        Dim rs As ADODB.Recordset = rrcd30
        sql = " SELECT"
        sql &= vbCrLf & " SUM(partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi) AS [SaldoValuta], "
        sql &= vbCrLf & " SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi)AS [SaldoEuro]"
        sql &= vbCrLf & " from partitadoppia  "

        sql &= vbCrLf & " where "
        ' The range is inclusive at both ends, so movements dated exactly on Data are counted.
        sql &= vbCrLf & " datatransazione between " & MinoreStringaData(F_DataBilancio())
        sql &= vbCrLf & " and " & StringaData(CDate(Data.Text))

        sql &= vbCrLf & " and "
        ' The first query takes only reporting project 10000001 and the second takes everything
        ' except it, so the contact's balance is split in two. Example: +500 euro on 10000001 and
        ' -200 elsewhere, with no C_Progetto, gives SaldoOng 500.00 and saldoProgetti -200.00.
        sql &= vbCrLf & " idprogettorendiconto = 10000001"
        sql &= vbCrLf & " and "
        sql &= vbCrLf & " ( idcontatto = " & C_Contatto
        sql &= vbCrLf & " ) "
        If IsNt(C_Contatto) = False Then
            sql &= vbCrLf & " and "
            sql = sql & vbCrLf & " ( partitadoppia.idcontatto =" & C_Contatto
            sql = sql & vbCrLf & " ) "
        End If

        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' SUM over no matching rows still returns one row, holding NULL, so the DBNull test is
        ' what turns an empty period into 0.00.
        If rs.EOF = False AndAlso Not IsDBNull(rs.Fields("saldoeuro").Value) Then
            ' FormatNumber rounds to two decimals; TriState.False drops the leading zero, so 0.5
            ' shows as .50.
            SaldoOng.Text = FormatNumber(rs!saldoeuro, 2, TriState.False)

        Else
            SaldoOng.Text = FormatNumber(0, 2, TriState.False)
        End If
        rs.Close()
        rs = Nothing

        sql = " SELECT"
        sql &= vbCrLf & " SUM(partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi) AS [SaldoValuta], "
        sql &= vbCrLf & " SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi)AS [SaldoEuro]"

        sql &= vbCrLf & " from partitadoppia "

        sql &= vbCrLf & " where "
        sql &= vbCrLf & " datatransazione between " & MinoreStringaData(F_DataBilancio())
        sql &= vbCrLf & " and " & StringaData(CDate(Data.Text))

        ' The optional project filter narrows only this second total; the 10000001 total above
        ' ignores C_Progetto.
        If IsNt(C_Progetto) = False Then
            sql &= vbCrLf & " and "
            sql &= vbCrLf & " idprogettorendiconto = "
            sql &= C_Progetto
        End If


        sql &= vbCrLf & " and not "
        sql &= vbCrLf & " idprogettorendiconto = 10000001"
        sql &= vbCrLf & " and "
        sql &= vbCrLf & " ( idcontatto = " & C_Contatto

        sql &= vbCrLf & " ) "
        If IsNt(C_Contatto) = False Then
            sql &= vbCrLf & " and "
            sql = sql & vbCrLf & " ( partitadoppia.idcontatto =" & C_Contatto
            sql = sql & vbCrLf & " ) "
        End If

        ' Setting rs to Nothing cleared only the local variable, so the shared rrcd30 can be
        ' reopened here after its Close.
        rs = rrcd30
        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If rs.EOF = False AndAlso Not IsDBNull(rs.Fields("saldoeuro").Value) Then
            saldoProgetti.Text = FormatNumber(rs!saldoeuro, 2, TriState.False)

        Else
            saldoProgetti.Text = FormatNumber(0, 2, TriState.False)
        End If
        rs.Close()
        rs = Nothing
        '************************carico l'elenco degli ONG
        Stringa = "ElencoChiusuraOng" & NomePc

        ' The table name carries NomePc, so each value of NomePc gets its own table; it is created
        ' only when missing.
        If VerificaEsisteTabella(Stringa) = False Then

            sql = "CREATE TABLE [" & Stringa & "] ("
            sql &= vbCrLf & "  [IDTransazione] [int] IDENTITY (1, 1) NOT NULL ,"
            sql &= vbCrLf & "  [idgruppo] [int] NULL ,"
            sql &= vbCrLf & "  [IDConto] [int] NULL ,"
            sql &= vbCrLf & "  [IDContatto] [int] NULL ,"
            sql &= vbCrLf & "  [IdValuta] [int] NULL ,"
            sql &= vbCrLf & "  [ImportoDepositi] [Decimal] (18,2)  NULL ,"
            sql &= vbCrLf & "  [ImportoPrelievi] [Decimal] (18,2)  NULL ,"
            sql &= vbCrLf & "  [EuroDepositi] [Decimal] (18,2)  NULL ,"
            sql &= vbCrLf & "  [EuroPrelievi] [Decimal] (18,2)  NULL ,"
            sql &= vbCrLf & "  [IdProgetto] [int] NULL ,"
            sql &= vbCrLf & "  [Spunta] [Bit] not NULL default '0' ,"
            sql &= vbCrLf & "  [idprogettorendiconto] [int] NULL ,"
            sql &= vbCrLf & "  [IdSedeCompetenza] [int] NULL,"
            sql &= vbCrLf & "  [IdSedeamm] [int] NULL"

            sql &= vbCrLf & ") "
            EseguiSqlComm(sql)


        End If
        ' Emptied on every call, so the table holds only this run's rows.
        EseguiSqlComm("delete from " & Stringa)
        sql = "INSERT INTO " & Stringa & " ("
        sql &= vbCrLf & "  IDConto,"
        sql &= vbCrLf & "  IDContatto,"
        sql &= vbCrLf & "  ImportoDepositi ,"
        sql &= vbCrLf & "  ImportoPrelievi ,"
        sql &= vbCrLf & "  EuroDepositi ,"
        sql &= vbCrLf & "  EuroPrelievi ,"
        sql &= vbCrLf & "  IdValuta,"
        sql &= vbCrLf & "  idprogettorendiconto,"
        sql &= vbCrLf & "  IdSedeCompetenza,"
        sql &= vbCrLf & "  IdSedeamm"
        sql &= vbCrLf & ") "
        sql &= vbCrLf & " select"
        ' Rows are grouped per contact, currency, reporting project and offices. The net currency
        ' amount goes in ImportoDepositi and the net euro amount in EuroDepositi, with IDConto,
        ' ImportoPrelievi and EuroPrelievi fixed at 0.
        sql &= vbCrLf & "  0,"
        sql &= vbCrLf & "  PP.IDContatto, "
        sql &= vbCrLf & "  SUM(ImportoDepositi - ImportoPrelievi) AS Valuta, "
        sql &= vbCrLf & "  0 ,"
        sql &= vbCrLf & "  SUM(EuroDepositi - EuroPrelievi) AS Euro, "
        sql &= vbCrLf & "  0  ,"
        sql &= vbCrLf & "  PP.IdValuta, "
        sql &= vbCrLf & "  PP.idprogettorendiconto,"
        sql &= vbCrLf & "  PP.IdSedeCompetenza , "
        sql &= vbCrLf & "  PP.IdSedeAmm"

        sql &= vbCrLf & " FROM  partitadoppia PP "
        sql &= vbCrLf & " where "
        ' Strictly after F_DataBilancio(), with no upper date and no contact filter, unlike the
        ' totals above.
        sql &= vbCrLf & " datatransazione > " & StringaData(F_DataBilancio())

        sql &= vbCrLf & " GROUP BY "
        sql &= vbCrLf & "  pp.IDContatto,"
        sql &= vbCrLf & "  IdValuta,"
        sql &= vbCrLf & "  idprogettorendiconto,"
        sql &= vbCrLf & "  IdSedeCompetenza,"
        sql &= vbCrLf & "  IdSedeamm"

        EseguiSqlComm(sql)

        ' Because the withdrawal columns were inserted as 0, this removes the groups whose net
        ' currency and net euro are both zero. Example: 300 deposited and 300 withdrawn in both
        ' amounts.
        sql = "delete from " & Stringa
        sql &= vbCrLf & "  where"
        sql &= vbCrLf & "  ImportoDepositi =0"
        sql &= vbCrLf & " and  ImportoPrelievi =0"
        sql &= vbCrLf & " and  EuroDepositi =0"
        sql &= vbCrLf & " and  EuroPrelievi =0"

        EseguiSqlComm(sql)

        ' Lists each contact, once and ordered by name, that has a summary row outside project
        ' 10000001 and appears in more than one summary row.
        sql = "SELECT     P.IdContatto, Nomesocietà AS nomeconto"
        sql &= vbCrLf & " FROM        contatti AS P"
        sql &= vbCrLf & " inner join " & Stringa & " PP on PP.idcontatto = p.idcontatto "
        sql &= vbCrLf & " where "
        sql &= vbCrLf & " not IdProgettorendiconto = 10000001"

        ' The correlated count returns a row only under HAVING count > 1. A contact with rows in
        ' two currencies qualifies; a contact with a single row does not.
        sql &= vbCrLf & " and exists (Select count(idcontatto) from " & Stringa & " C "


        sql &= vbCrLf & " where c.idcontatto =P.IdContatto "
        sql &= vbCrLf & " HAVING count(idcontatto) > 1)"


        sql &= vbCrLf & " GROUP BY P.IdContatto, Nomesocietà"
        sql &= vbCrLf & " order by  Nomesocietà "
        CaricaCB(DataCombo2, sql, "nomeconto", "IdContatto")

        On Error Resume Next

    End Sub


    ''' <summary>
    ''' Needs a date in Data and a selected contact; if either is empty it returns before touching
    ''' NomeTabella or the totals.
    ''' </summary>
    Private Sub CaricaChiusure()
        ' carico la tabella di comodo
        If IsNt(Data.Text) = True Then Exit Sub
        If IsNt(C_Contatto) = True Then Exit Sub

        ' Rebuilding the date from year, month and day drops any time part, so StringaData gets a
        ' bare date.
        DataComodo = DateSerial(Year(CDate(Data.Text)), Month(CDate(Data.Text)), Microsoft.VisualBasic.DateAndTime.Day(CDate(Data.Text)))


        Cursor = System.Windows.Forms.Cursors.AppStarting
        sql = " SELECT"
        sql &= vbCrLf & " partitadoppia.IDgruppo, "
        sql &= vbCrLf & " partitadoppia.IDConto, "
        sql &= vbCrLf & " partitadoppia.Badge, "
        sql &= vbCrLf & " partitadoppia.IDContatto, "
        sql &= vbCrLf & " partitadoppia.IDValuta, "
        sql &= vbCrLf & " partitadoppia.IDsedecompetenza, "
        sql &= vbCrLf & " partitadoppia.IDsedeamm, "
        sql &= vbCrLf & " partitadoppia.IdProgettorendiconto, "
        sql &= vbCrLf & " SUM(partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi) AS [SaldoValuta], "
        sql &= vbCrLf & " SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi)AS [SaldoEuro]"

        sql &= vbCrLf & " from partitadoppia  "

        sql &= vbCrLf & " where "
        Val_Data = DateSerial(Year(DataComodo), Microsoft.VisualBasic.DateAndTime.Month(DataComodo), Microsoft.VisualBasic.DateAndTime.Day(DataComodo))

        ' Uses the same inclusive range as CalcolaTotali, so the rows and the totals cover one
        ' period.
        sql &= vbCrLf & " datatransazione between " & MinoreStringaData(F_DataBilancio())
        sql &= vbCrLf & " and " & StringaData(DataComodo)

        If IsNt(C_Progetto) = False Then
            sql &= vbCrLf & " and "
            sql &= vbCrLf & " idprogettorendiconto = "
            sql &= C_Progetto
        End If


        sql &= vbCrLf & " and "
        sql &= vbCrLf & " ( partitadoppia.idcontatto = " & C_Contatto

        sql &= vbCrLf & " ) "

        ' When Check1 is ticked, balances on reporting project 10000001 are left out of the rows.
        If Check1.CheckState = CheckState.Checked Then
            sql &= vbCrLf & " and not partitadoppia.IdProgettorendiconto = 10000001"
        End If
        sql &= vbCrLf & " GROUP BY "
        sql &= vbCrLf & " partitadoppia.IDgruppo, "
        sql &= vbCrLf & " partitadoppia.IDConto, "
        sql &= vbCrLf & " partitadoppia.IDContatto, "
        sql &= vbCrLf & " partitadoppia.Badge, "
        sql &= vbCrLf & " partitadoppia.IDValuta, "
        sql &= vbCrLf & " partitadoppia.IDsedecompetenza, "
        sql &= vbCrLf & " partitadoppia.IDsedeamm, "
        sql &= vbCrLf & " partitadoppia.IdProgettorendiconto "
        ' A group is kept if either balance is nonzero. Example: currency 0 with euro 12.50 stays.
        sql &= vbCrLf & " having (SUM(partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi) <>0  "
        sql &= vbCrLf & " or SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi)<>0)"


        Cursor = System.Windows.Forms.Cursors.AppStarting
        ' From here on, a runtime error moves on to the next statement instead of stopping the
        ' routine.
        On Error Resume Next
        Close_rrcd()
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


        ' The target is emptied before rrcd1 opens it, so the loop's rows replace the previous
        ' contents.
        EseguiSqlComm("delete from " & NomeTabella)

        rrcd1.Open(NomeTabella, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If rrcd0.EOF = False Then
            ' Moves to the last record before reading RecordCount, then back to the first for the
            ' loop. The bar step is Maximum / RecordCount, e.g. 100 / 40 = 2.5.
            rrcd0.MoveLast()
            PassiBarra = ProgressBar1.Maximum / rrcd0.RecordCount
            PosizioneBarra = 0

            rrcd0.MoveFirst()
        Else
            ' With no nonzero groups, the emptied table is kept and the totals are still refreshed
            ' before leaving.
            Cursor = System.Windows.Forms.Cursors.Default
            Ridimensiona()
            Close_rrcd()
            CalcolaTotali()
            Exit Sub
        End If
        Do While rrcd0.EOF = False

            With rrcd1

                .AddNew()
                ' Each column is first set to 0, so whatever is not copied below (idprogetto when
                ' Progetto_Collegato returns nothing, or the unused deposit or withdrawal side)
                ' holds 0. Badge is written only when F_UsaBadge is true for the account.
                .Fields("IdGruppo").Value = 0
                .Fields("idconto").Value = 0
                .Fields("idContatto").Value = 0
                .Fields("IdValuta").Value = 0
                .Fields("importodepositi").Value = 0
                .Fields("importoprelievi").Value = 0
                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = 0
                .Fields("idprogetto").Value = 0
                .Fields("Spunta").Value = 0
                .Fields("idprogettorendiconto").Value = 0
                .Fields("IdSedeCompetenza").Value = 0
                .Fields("IdSedeAmm").Value = 0
                .Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
                .Fields("idconto").Value = rrcd0.Fields("idconto").Value
                If F_UsaBadge(.Fields("idconto").Value) = True Then
                    .Fields("Badge").Value = rrcd0.Fields("Badge").Value
                End If

                .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value

                .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                ' idprogetto is derived from the account through Progetto_Collegato, not read from
                ' the grouped query.
                .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)

                .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
                .Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
                .Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value


                ' A positive balance goes to the deposit column; zero or negative goes, sign
                ' flipped, to withdrawals. Example: saldoValuta -150 gives importoprelievi 150 and
                ' importodepositi 0.
                If rrcd0.Fields("saldoValuta").Value > 0 Then
                    .Fields("importodepositi").Value = rrcd0.Fields("saldoValuta").Value
                Else
                    .Fields("importoprelievi").Value = rrcd0.Fields("saldoValuta").Value * -1
                End If
                If rrcd0.Fields("saldoeuro").Value > 0 Then
                    .Fields("eurodepositi").Value = rrcd0.Fields("saldoeuro").Value
                Else
                    .Fields("europrelievi").Value = rrcd0.Fields("saldoeuro").Value * -1
                End If
                .Update()
            End With

            ' The bar wraps instead of overflowing. With Maximum 100 and step 30 it shows 30, 60,
            ' 90, then 0.
            If PosizioneBarra + PassiBarra < ProgressBar1.Maximum Then
                PosizioneBarra += PassiBarra
            Else
                PosizioneBarra = 0
            End If
            ProgressBar1.Value = PosizioneBarra

            rrcd0.MoveNext()

        Loop
        Close_rrcd()
        ProgressBar1.Visible = False

        ' Copying a NULL idContatto overwrote the 0 default, so such rows are set back to 0 here.
        sql = "update  " & NomeTabella & " set idcontatto = 0 where"
        sql &= vbCrLf & " idcontatto is null "

        EseguiSqlComm(sql)

        ' Every row is marked after the loop, regardless of the 0 written when it was added.
        sql = "update  " & NomeTabella & " set spunta = 1"
        EseguiSqlComm(sql)


        ' Removes rows whose four amounts all ended at zero.
        sql = "delete from " & NomeTabella & " where"
        sql &= vbCrLf & " importodepositi = 0 "
        sql &= vbCrLf & " and importoprelievi = 0"
        sql &= vbCrLf & " and eurodepositi = 0"
        sql &= vbCrLf & " and europrelievi = 0"

        EseguiSqlComm(sql)
        Ridimensiona()
        CalcolaTotali()
        Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    Private Sub ComboLingua_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.SelectedIndexChanged

        ' An empty choice is ignored and the combo stays visible.
        If ComboLingua.Text <> "" Then
            ComboLingua.Visible = False
            TraduciFormChiusuraPatrimonialiC()
        End If

    End Sub

    Private Sub ComboLingua_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.Enter
        On Error Resume Next
        With ComboLingua
            ' The list is rebuilt on each entry. The text is preset from F_Lingua("") and fully
            ' selected, so typing replaces it.
            .Items.Clear()
            .Items.Add("EN")
            .Items.Add("ES")
            .Items.Add("IT")

            .Text = F_Lingua("")
            .Select(0, Len(.Text))
        End With


    End Sub

    Private Sub ComboLingua_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboLingua.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Enter (13) or Tab (9) confirms the typed language just as picking it from the list does.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If ComboLingua.Text <> "" Then
                ComboLingua.Visible = False
                TraduciFormChiusuraPatrimonialiC()

            End If
        End If
        ' The character is passed back unchanged; the key is swallowed only when its code is 0.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True

    End Sub

    Private Sub DataGrid2_KeyUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid2.KeyUp
        ' Errors in this handler are skipped.
        On Error Resume Next
        If DataGrid2 Is Nothing Then
            Exit Sub
        End If
        Select Case eventArgs.KeyCode
            Case System.Windows.Forms.Keys.F12
                ' F12 puts the height of the rows shown, and of rows created later, back to 19.
                DataGrid2.RowTemplate.Height = 19
                For Each r As DataGridViewRow In DataGrid2.Rows
                    r.Height = 19
                Next

            ' Other keys fall through with no action.
            Case Else


        End Select

    End Sub


End Class
