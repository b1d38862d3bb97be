' Posts a cash-to-bank movement entered on the I_PD form as two double-entry rows and converts its
' amount to euro. AEAggiorna_Lgg gets a transaction number, then adds a withdrawal row on
' PD_Ccassa and a deposit row on PD_ContoBanca through the shared recordset rrcd4. Both rows carry
' that number, the form's date and description, and the module's currency, project and office
' values. When PD_Val is not 1001, AECambio supplies each row's euro amount from the rate valid on
' the form date.
Partial Module I_PD_Contab
    Public Sub AEAggiorna_Lgg()
        Dim Lngg As Double

        On Error GoTo adderr

        ' The idtransazione = 0 filter opens the table only so rows can be added through rrcd4; no
        ' returned rows are read here.
        TblOutput = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


        ' AggiornaProgressivoPrimaNota is called again for as long as IsNothing.IsNt reports Lngg
        ' as empty, and both rows below then share that number.
        Do
            AggiornaProgressivoPrimaNota(Lngg)
        Loop While IsNothing.IsNt(Lngg)

        rrcd4.AddNew()
        rrcd4.Fields("idprogetto").Value = 10000001

        rrcd4.Fields("dataTransazione").Value = I_PD.AEIddate.Text
        rrcd4.Fields("Description").Value = I_PD.AEDescription.Text

        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idContatto").Value = 0

        rrcd4.Fields("idconto").Value = PD_Ccassa
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

        rrcd4.Fields("DataReport").Value = I_PD.AEIddate.Text

        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        rrcd4.Fields("IdValuta").Value = PD_Val

        ' The cash side is a withdrawal. With currency 1001 the euro column repeats the gross
        ' amount; any other currency gets AECambio's result, which is 0 when no rate is found.
        If PD_Val <> 1001 Then
            rrcd4.Fields("importoprelievi").Value = I_PD.AEGrossbirr.Text
            rrcd4.Fields("europrelievi").Value = AECambio()
        Else
            rrcd4.Fields("importoprelievi").Value = I_PD.AEGrossbirr.Text
            rrcd4.Fields("europrelievi").Value = I_PD.AEGrossbirr.Text

            rrcd4.Fields("eurodepositi").Value = 0
        End If

        rrcd4.Fields("Definito").Value = 0
        rrcd4.Fields("idsede").Value = Identificasede.Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = Lngg
        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
        Id_Progetto = PD_ProgR
        rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom
        rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm

        ' Failures while setting the badge are skipped and execution continues. A failed update
        ' jumps to adderr: it runs with rrcd4.Update, as Cn_rrcd1Update swallows its own errors.
        On Error Resume Next
        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
            rrcd4.Fields("Badge").Value = N_Badge
        End If
        On Error GoTo adderr
        rrcd4.Update()


        rrcd4.AddNew()
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = I_PD.AEIddate.Text
        rrcd4.Fields("Description").Value = I_PD.AEDescription.Text

        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("idconto").Value = PD_ContoBanca
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

        rrcd4.Fields("DataReport").Value = I_PD.AEIddate.Text


        rrcd4.Fields("IdValuta").Value = PD_Val
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        ' The bank row mirrors the cash row with the same amounts in the deposit columns, so the
        ' pair balances.
        If PD_Val <> 1001 Then
            rrcd4.Fields("importodepositi").Value = I_PD.AEGrossbirr.Text
            rrcd4.Fields("eurodepositi").Value = AECambio()
        Else
            rrcd4.Fields("importodepositi").Value = I_PD.AEGrossbirr.Text
            rrcd4.Fields("eurodepositi").Value = I_PD.AEGrossbirr.Text

        End If

        rrcd4.Fields("idsede").Value = Identificasede.Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = Lngg

        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
        Id_Progetto = PD_ProgR
        rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom
        rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm
        On Error Resume Next
        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then
            rrcd4.Fields("Badge").Value = N_Badge
        End If
        On Error GoTo adderr
        rrcd4.Update()

        rrcd4.Close()


        ' This runs only after both rows are saved and rrcd4 is closed; an earlier error jumps to
        ' adderr and skips it.
        P_AggiornaLoco(Lngg, Identificasede.Id_SedeGlobale)


        I_PD.AENrMov.Text = Lngg

        MsgBox("Num. Reg. " & Lngg)
L1:
        ' Close_rrcd is reached on success and, through Resume L1, after an error.
        Call Close_rrcd()

        Exit Sub
adderr:
        MsgBox(Err.Description)
        ' A row left pending would keep rrcd4 open, and the next posting from opening it.
        If rrcd4.State <> ADODB.ObjectStateEnum.adStateClosed AndAlso rrcd4.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
        Resume L1

    End Sub

    ''' <summary>
    ''' Returns 0 without querying when the date is invalid, the currency code or PD_Val is empty,
    ''' or PD_Val is 1001.
    ''' </summary>
    Private Function AECambio() As Decimal
        AECambio = 0
        Dim Data As Date
        If IsDate(I_PD.AEIddate.Text) = False Or IsNothing.IsNt(I_PD.AEIddate.Text) Then Exit Function
        If IsNothing.IsNt(I_PD.AEDataCombo3.Text) Then Exit Function
        If IsNothing.IsNt(PD_Val) = True Then Exit Function
        If PD_Val = 1001 Then Exit Function

        ' Rebuilding the date from year, month and day drops any time part, so the inizio and fine
        ' tests compare whole days.
        Data = DateSerial(Year(I_PD.AEIddate.Text), Month(I_PD.AEIddate.Text), Day(I_PD.AEIddate.Text))

        sql = "select * from   "

        If F_UsaUic() Then
            sql = sql + vbCrLf + " CambiUIC  "
        Else
            sql = sql + vbCrLf + " CambiInfoEuro  "
        End If
        sql = sql + vbCrLf + " where ("
        ' The query keeps rate periods with inizio on or before the date and fine on or after it.
        ' Ordering by Inizio descending puts the latest-starting period first, and only that row
        ' is read.
        sql = sql + vbCrLf + " (inizio <" & StringaData(Data)
        sql = sql + vbCrLf + " or inizio = " & StringaData(Data) & ")"

        sql = sql + vbCrLf + " and  "
        sql = sql + vbCrLf + " (fine >" & StringaData(Data)
        sql = sql + vbCrLf + " or fine = " & StringaData(Data) & ")"

        sql = sql + vbCrLf + ") AND "

        sql = sql + vbCrLf + " ("
        ' Doubling single quotes keeps the currency code inside the SQL literal.
        sql = sql & vbCrLf & " isoValuta like '" & Replace(I_PD.AEDataCombo3.Text, "'", "''")
        sql = sql + "' )"
        sql = sql + vbCrLf + " ORDER BY Inizio desc"
        rrcd30.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' From here on errors are ignored, so rrcd30 still reaches Close.
        On Error Resume Next
        Dim i As Decimal
        If rrcd30.EOF Or rrcd30.BOF Then
            AECambio = 0
        Else
            If IsDBNull(rrcd30.Fields("Tasso").Value) = False Then
                ' The rate is scaled to whole millionths before dividing. For example, a Tasso of
                ' 1.5 gives i = 1500000, and a gross of 300 gives 300 / 1500000 * 1000000 =
                ' 200.00.
                i = Math.Round(rrcd30.Fields("Tasso").Value * 1000000)
            End If


            ' A null Tasso leaves i at its default 0 for this check.
            If IsNothing.IsNt(i) Then
                MsgBox(S_WarnRateMissing())
                AECambio = 0
            Else
                AECambio = Math.Round(CDbl(I_PD.AEGrossbirr.Text) / i * 1000000, 2)
            End If
        End If
        rrcd30.Close()
    End Function
End Module
