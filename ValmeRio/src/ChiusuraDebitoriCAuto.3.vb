' Closes a balance by posting two linked double-entry transactions and recording the link between
' them. ChiudiSaldi reads the source line from rrcd0 and the form values Euro, importo, DValuta,
' DataReg and Descrizione, then adds four rows to rrcd4. The first pair deposits on rrcd0's
' account and withdraws from a transit account. The second pair deposits on that transit account
' and withdraws from the account given by IdContoRiLeggi, tagged with the caller's project, site,
' admin site and currency. AggiornaProgressivoPrimaNota is called before each pair so that iii
' numbers it; the two numbers, kept in N_TransL1 and N_TransL2, are then written to a row of
' partitadoppiaCollegate, while Inizio, Fine, Nr_Record and Sede_Passaggio carry progress to the
' rest of the form.
Partial Friend Class ChiusuraDebitoriCAuto
	Inherits System.Windows.Forms.Form
    
    ''' <summary>
    ''' C_Progetto, C_Sede, C_SedeAmm and C_Valuta are passed ByRef but only read here; they set the
    ''' reporting project, site of competence, admin site and currency of the second pair, while the
    ''' first pair copies those from rrcd0.
    ''' </summary>
    Private Sub ChiudiSaldi(ByRef C_Progetto As Double, ByRef C_Sede As Double, ByRef C_SedeAmm As Double, ByRef C_Valuta As Double)

        ' The method returns without writing anything only when both Euro and importo are IsNt; if
        ' just one of them is, all four rows and the link row are still written.
        If IsNt(Euro) And IsNt(importo) Then Exit Sub
        ' The handler shows the message, drops the line being written and hands the error back to
        ' the caller. A failing field or update therefore stops the rest of the lines and the link
        ' row.
        On Error GoTo Errore_Form_Load
        ' iii, as left by this call, is the transaction number stamped on both rows of the first
        ' pair and kept in N_TransL1; a second call before the second pair supplies N_TransL2.
        Call AggiornaProgressivoPrimaNota(iii)

        ' Nr_Record shows the number in use and Sede_Passaggio takes the global site before each
        ' transaction is written.
        Nr_Record.Text = iii
        Sede_Passaggio = Identificasede.Id_SedeGlobale

        ' Inizio is set only while it is still IsNt, so across repeated calls it keeps the first
        ' number written while Fine follows each new one.
        If IsNt(Inizio) Then Inizio = iii
        N_TransL1 = iii
        Fine = iii

        ' First line of the first transaction: the deposit side on rrcd0's own account, carrying
        ' rrcd0's grouping, sites, reporting project and currency.
        With rrcd4
            .AddNew()
            .Fields("idsede").Value = Identificasede.Id_SedeGlobale
            .Fields("numerotransazione").Value = iii
            .Fields("dataTransazione").Value = DataReg.Text
            .Fields("DataReport").Value = DataReg.Text
            .Fields("Description").Value = Descrizione.Text
            .Fields("Ref_Nr").Value = ""
            .Fields("idconto").Value = rrcd0.Fields("idconto").Value
            .Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value

            .Fields("idContatto").Value = 0
            ' VB's And does not short-circuit, so F_Anagrafica is called even when the contact is
            ' IsNt; the contact is copied only when both tests pass and otherwise stays 0.
            If Not IsNt(rrcd0.Fields("idContatto").Value) And F_Anagrafica(.Fields("idconto").Value) Then _
            .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value

            ' Badge is copied only for accounts where F_UsaBadge is true; otherwise the code
            ' leaves the field unset.
            If F_UsaBadge(.Fields("idconto").Value) Then
                .Fields("Badge").Value = rrcd0.Fields("Badge").Value
            End If
            .Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
            .Fields("idsedeamm").Value = rrcd0.Fields("idsedeamm").Value
            .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
            .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value

            ' idprogetto is derived from the account through Progetto_Collegato, apart from the
            ' idprogettorendiconto copied from rrcd0 above.
            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = True

            ' All amount columns are zeroed first and then only the deposit side is filled, so the
            ' opposite columns start from zero before the sign checks below.
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0
            .Fields("DValuta").Value = 0
            .Fields("AValuta").Value = 0
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0

            .Fields("importodepositi").Value = importo
            .Fields("importoprelievi").Value = 0

            .Fields("eurodepositi").Value = Euro
            .Fields("europrelievi").Value = 0

            .Fields("DValuta").Value = DValuta
            .Fields("AValuta").Value = 0
            ' Each pair of checks keeps both columns non-negative: a negative value moves, as its
            ' absolute value, to the opposite column and its own column becomes 0.
            If .Fields("AValuta").Value < 0 Then
                .Fields("DValuta").Value = .Fields("AValuta").Value * -1
                .Fields("AValuta").Value = 0
            End If
            If .Fields("DValuta").Value < 0 Then
                .Fields("AValuta").Value = .Fields("DValuta").Value * -1
                .Fields("DValuta").Value = 0
            End If
            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                .Fields("europrelievi").Value = 0
            End If
            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                .Fields("eurodepositi").Value = 0
            End If


            ' Example: importo = -50 leaves importodepositi at -50, so the second check gives
            ' importoprelievi = 50 and importodepositi = 0; a negative amount thus books on the
            ' opposite side of the line.
            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
                .Fields("importoprelievi").Value = 0
            End If
            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("importodepositi").Value = 0
            End If

            ' When IdValuta is 1001 the amount columns are replaced by the euro columns after the
            ' sign checks, so with eurodepositi 100 and importodepositi 120 the row stores 100 in
            ' both.
            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
            End If

            If .Fields("AValuta").Value < 0 Then
                .Fields("DValuta").Value = .Fields("AValuta").Value * -1
                .Fields("AValuta").Value = 0
            End If
            If .Fields("DValuta").Value < 0 Then
                .Fields("AValuta").Value = .Fields("DValuta").Value * -1
                .Fields("DValuta").Value = 0
            End If

            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
            End If


            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0
            ' IsoValuta is looked up from the reporting project through F_ValutaReport and
            ' F_ValutaIso, and TassoCambio is fixed at 1 on every row written here.
            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1

        End With

        ' The row is handed to Cn_rcd1Update before the next AddNew starts another row on the same
        ' recordset.
        Cn_rcd1Update(rrcd4)
        With rrcd4

            ' Second line of the first transaction, on the same number: the withdrawal side, with
            ' importo, Euro and DValuta on the columns opposite the first line, so the transaction
            ' balances.
            .AddNew()
            .Fields("idsede").Value = Identificasede.Id_SedeGlobale
            .Fields("numerotransazione").Value = iii
            .Fields("dataTransazione").Value = DataReg.Text
            .Fields("DataReport").Value = DataReg.Text
            .Fields("Description").Value = Descrizione.Text
            .Fields("Ref_Nr").Value = ""

            .Fields("idContatto").Value = 0

            ' Check2 chooses between F_IdContoTransitorioE and F_IdContoTransitorio, and the
            ' second transaction makes the same choice, so with Euro = 100 the chosen transit
            ' account gets 100 out here and 100 in there.
            If Check2.CheckState = CheckState.Checked Then
                .Fields("idconto").Value = F_IdContoTransitorioE()
            Else
                .Fields("idconto").Value = F_IdContoTransitorio()
            End If

            ' IdGruppo is derived from the transit account through Conto_Collegato rather than
            ' copied from rrcd0, and idContatto stays 0 on this line.
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)

            If F_UsaBadge(.Fields("idconto").Value) Then
                .Fields("Badge").Value = rrcd0.Fields("Badge").Value
            End If
            .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
            .Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
            .Fields("idsedeamm").Value = rrcd0.Fields("idsedeamm").Value
            .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = True
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0
            .Fields("DValuta").Value = 0
            .Fields("AValuta").Value = 0
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = importo

            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = Euro

            ' DValuta goes to AValuta here, with DValuta left at the 0 set above; if the value is
            ' negative, the checks below move it back to DValuta.
            .Fields("AValuta").Value = DValuta
            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                .Fields("europrelievi").Value = 0
            End If
            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                .Fields("eurodepositi").Value = 0
            End If


            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
                .Fields("importoprelievi").Value = 0
            End If
            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("importodepositi").Value = 0
            End If
            If .Fields("AValuta").Value < 0 Then
                .Fields("DValuta").Value = .Fields("AValuta").Value * -1
                .Fields("AValuta").Value = 0
            End If
            If .Fields("DValuta").Value < 0 Then
                .Fields("AValuta").Value = .Fields("DValuta").Value * -1
                .Fields("DValuta").Value = 0
            End If

            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
            End If
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0
            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1
        End With

        Cn_rcd1Update(rrcd4)

        ' Second transaction: its number comes from a fresh AggiornaProgressivoPrimaNota call and
        ' is kept in N_TransL2; Inizio again is set only if still IsNt.
        Call AggiornaProgressivoPrimaNota(iii)

        Nr_Record.Text = iii
        Sede_Passaggio = Identificasede.Id_SedeGlobale

        If IsNt(Inizio) Then Inizio = iii

        Fine = iii
        N_TransL2 = iii

        ' Deposit side of the second transaction on the transit account, now tagged with the
        ' caller's project, admin site and currency instead of rrcd0's.
        With rrcd4
            .AddNew()
            .Fields("idsede").Value = Identificasede.Id_SedeGlobale
            .Fields("numerotransazione").Value = iii
            .Fields("dataTransazione").Value = DataReg.Text
            .Fields("DataReport").Value = DataReg.Text
            .Fields("Description").Value = Descrizione.Text
            .Fields("Ref_Nr").Value = ""
            If Check2.CheckState = CheckState.Checked Then
                .Fields("idconto").Value = F_IdContoTransitorioE()
            Else
                .Fields("idconto").Value = F_IdContoTransitorio()
            End If

            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("idContatto").Value = 0

            If F_UsaBadge(.Fields("idconto").Value) Then
                .Fields("Badge").Value = rrcd0.Fields("Badge").Value
            End If

            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
            .Fields("idprogettorendiconto").Value = C_Progetto

            ' The threshold is strict: C_Progetto = 10000005 takes its site from Sede_progetto,
            ' while 10000001 or less uses C_Sede as passed.
            If C_Progetto > 10000001 Then
                .Fields("IdSedeCompetenza").Value = Sede_progetto(C_Progetto)
            Else
                .Fields("IdSedeCompetenza").Value = C_Sede
            End If

            .Fields("idsedeamm").Value = C_SedeAmm
            .Fields("IdValuta").Value = C_Valuta
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = True

            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0

            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0

            .Fields("DValuta").Value = 0
            .Fields("AValuta").Value = 0
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0

            .Fields("importodepositi").Value = importo
            .Fields("importoprelievi").Value = 0

            .Fields("eurodepositi").Value = Euro
            .Fields("europrelievi").Value = 0

            .Fields("DValuta").Value = DValuta
            .Fields("AValuta").Value = 0

            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                .Fields("europrelievi").Value = 0
            End If
            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                .Fields("eurodepositi").Value = 0
            End If


            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
                .Fields("importoprelievi").Value = 0
            End If
            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("importodepositi").Value = 0
            End If
            If .Fields("AValuta").Value < 0 Then
                .Fields("DValuta").Value = .Fields("AValuta").Value * -1
                .Fields("AValuta").Value = 0
            End If
            If .Fields("DValuta").Value < 0 Then
                .Fields("AValuta").Value = .Fields("DValuta").Value * -1
                .Fields("DValuta").Value = 0
            End If

            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
            End If


            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0
            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1

        End With


        Cn_rcd1Update(rrcd4)


        ' adesso inserisco il conto ricevuto


        With rrcd4
            .AddNew()
            .Fields("idsede").Value = Identificasede.Id_SedeGlobale
            .Fields("numerotransazione").Value = iii
            .Fields("dataTransazione").Value = DataReg.Text
            .Fields("DataReport").Value = DataReg.Text
            .Fields("Description").Value = Descrizione.Text
            .Fields("Ref_Nr").Value = ""

            ' The receiving account is derived from rrcd0's contact through IdContoRiLeggi, and
            ' IdGruppo and idprogetto are then derived from that account.
            .Fields("idconto").Value = IdContoRiLeggi(rrcd0.Fields("idContatto").Value)
            ' IdGruppo is taken from the receiving account set just above.
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("idContatto").Value = 0

            ' Same contact rule as on the first line, tested against the receiving account.
            If Not IsNt(rrcd0.Fields("idContatto").Value) And F_Anagrafica(.Fields("idconto").Value) Then _
            .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value

            .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
            .Fields("idprogettorendiconto").Value = C_Progetto

            If C_Progetto > 10000001 Then
                .Fields("IdSedeCompetenza").Value = Sede_progetto(C_Progetto)
            Else
                .Fields("IdSedeCompetenza").Value = C_Sede
            End If


            .Fields("idsedeamm").Value = C_SedeAmm
            .Fields("IdValuta").Value = C_Valuta
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = True

            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0

            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0

            .Fields("DValuta").Value = 0
            .Fields("AValuta").Value = 0
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0

            .Fields("importodepositi").Value = 0
            ' Withdrawal side: importo, Euro and DValuta go to importoprelievi, europrelievi and
            ' AValuta, opposite the deposit on the transit account, so the second transaction
            ' balances.
            .Fields("importoprelievi").Value = importo

            .Fields("europrelievi").Value = Euro
            .Fields("AValuta").Value = DValuta
            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                .Fields("europrelievi").Value = 0
            End If
            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                .Fields("eurodepositi").Value = 0
            End If


            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
                .Fields("importoprelievi").Value = 0
            End If
            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("importodepositi").Value = 0
            End If
            If .Fields("AValuta").Value < 0 Then
                .Fields("DValuta").Value = .Fields("AValuta").Value * -1
                .Fields("AValuta").Value = 0
            End If
            If .Fields("DValuta").Value < 0 Then
                .Fields("AValuta").Value = .Fields("DValuta").Value * -1
                .Fields("DValuta").Value = 0
            End If

            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
            End If
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0
            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1
        End With

        Cn_rcd1Update(rrcd4)

        With rrcd1

            ' The link row is looked up by N_TransL1 and the global site; both values are
            ' concatenated into the SQL text as they are.
            sql = "select * from partitadoppiaCollegate"
            sql = sql & vbCrLf & " where numerotransazione = " & N_TransL1
            sql = sql & vbCrLf & " and  idsede = " & Identificasede.Id_SedeGlobale

            ' A keyset cursor with pessimistic locking lets the found or new row be edited and
            ' saved in place with Update.
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)

            ' Only a new row gets idsede and the form name, cut to 100 characters by Strings.Left;
            ' an existing row keeps its own values.
            If .EOF Then
                .AddNew()
                .Fields("idsede").Value = Identificasede.Id_SedeGlobale
                .Fields("Form").Value = Strings.Left(Me.Name, 100)

            End If
            ' All four numbers are reset before filling, so an existing row loses any
            ' NumeroTransazione2 and NumeroTransazione3 it held, and a number that is IsNt stays
            ' 0.
            .Fields("numerotransazione").Value = 0
            .Fields("NumeroTransazione1").Value = 0
            .Fields("NumeroTransazione2").Value = 0
            .Fields("NumeroTransazione3").Value = 0

            If Not IsNt(N_TransL1) Then
                .Fields("numerotransazione").Value = N_TransL1
            End If
            If Not IsNt(N_TransL2) Then
                .Fields("NumeroTransazione1").Value = N_TransL2
            End If
            .Update()
            .Close()
        End With

        Exit Sub
Errore_Form_Load:

        MsgBox(Err.Description)

        rrcd4.CancelUpdate()
        ' Err.Raise passes on the original number, source and description, so the caller sees the
        ' same error that reached the handler, after the message box.
        Err.Raise(Err.Number, Err.Source, Err.Description)
    End Sub
End Class
