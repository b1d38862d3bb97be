' Saves a double-entry transaction, held in the per-machine temporary table TempLgg plus NomePc,
' into PartitaDoppia. SalvaPD first gets a new transaction number, then runs a series of UPDATEs
' on the temporary table to fill in dates, sites, project, group, badge and contact. It copies
' every row into PartitaDoppia with one INSERT…SELECT. It then works out the report exchange rate
' and the report amounts on the inserted rows, selecting them by transaction number and
' Id_SedeGlobale, and hands the same pair to the follow-up procedures. Every statement is built in
' the shared sql string and run on cn, so the error handler can save the text that was built last.
Partial Class I_partita_doppia_ConValuta
    Inherits System.Windows.Forms.Form

    Private Sub SalvaPD()
        ' Passed to AggiornaProgressivoPrimaNota; whatever value it holds afterwards is shown in
        ' Nrmov and keys every later statement.
        Dim Xnumtransazione As Double
        ' Every failing statement jumps to errori, which shows the message, saves the SQL text,
        ' sets Errore and stops the save.
        On Error GoTo errori
        AggiornaProgressivoPrimaNota(Xnumtransazione)
        Nrmov.Text = Xnumtransazione


        On Error GoTo errori

        ' Only for a project id above 10000001 are the competence site and the site combo
        ' replaced; the combo shows the city that elencosedi stores for that idsede.
        If IsNothing.IsNt(C_ProgettoRendiconto) = False And C_ProgettoRendiconto > 10000001 Then
            C_SedeCompetenza = Sede_progetto(C_ProgettoRendiconto)
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)

        End If


        ' All temporary rows get the same number, so the INSERT below stores them as one
        ' transaction.
        sql = "UPDATE TempLgg" & NomePc & " SET  NumeroTransazione = " & Xnumtransazione

        cn.Execute(sql)

        sql = "UPDATE TempLgg" & NomePc & " SET  idsede = " & Id_SedeGlobale
        cn.Execute(sql)

        ' Max ignores NULLs, so after this step all rows share the latest invoice date, or all are
        ' NULL when no row had one. Example: rows with D1 and a later D2 both become D2.
        sql = "UPDATE TempLgg" & NomePc & " SET  DataFattura ="
        sql = sql & vbCrLf & "(SELECT Max(DataFattura) FROM TempLgg" & NomePc & " )"
        cn.Execute(sql)

        ' Reached only when no row had an invoice date; the form's Data date is then used.
        sql = "UPDATE TempLgg" & NomePc & " SET  "
        sql = sql & vbCrLf & "dataFattura  = " & StringaData(Data.Text)
        sql = sql & vbCrLf & "WHERE DataFattura is NULL"
        cn.Execute(sql)

        ' All rows already hold one equal value here, so Min returns that value and the rows keep
        ' it.
        sql = "UPDATE TempLgg" & NomePc & " SET  DataFattura ="
        sql = sql & vbCrLf & "(SELECT Min(DataFattura) FROM TempLgg" & NomePc & " )"
        cn.Execute(sql)

        sql = "UPDATE TempLgg" & NomePc & " SET  DataReport = " & StringaData(Data_report.Text)

        cn.Execute(sql)


        ' For rows whose IdValuta is 1001 (also the default given to C_Valuta below), the currency
        ' amounts are overwritten with the euro amounts.
        sql = "UPDATE TempLgg" & NomePc & " SET  "
        sql = sql & vbCrLf & "importodepositi = eurodepositi"
        sql = sql & vbCrLf & ", importoprelievi=europrelievi"
        sql = sql & vbCrLf & "WHERE IdValuta = 1001"
        cn.Execute(sql)

        sql = "UPDATE TempLgg" & NomePc & " SET  "
        sql = sql & vbCrLf & "idprogettoRendiconto = " & C_ProgettoRendiconto
        cn.Execute(sql)


        sql = "UPDATE TempLgg" & NomePc & " SET  IdSedeCompetenza = " & C_SedeCompetenza
        cn.Execute(sql)

        sql = "UPDATE TempLgg" & NomePc & " SET  IdSedeAmm  = " & C_SedeAmm
        cn.Execute(sql)


        ' A row whose IdConto has no match in Conti gets NULL here, because the subquery returns
        ' no row.
        sql = "UPDATE TempLgg" & NomePc & " SET  "
        sql = sql & vbCrLf & "IdGruppo = (SELECT IdGruppoCoge from Conti where IdConto = TempLgg" & NomePc & ".IdConto)"
        cn.Execute(sql)

        sql = "UPDATE TempLgg" & NomePc & " SET  "
        sql = sql & vbCrLf & "idprogetto = (SELECT idprogetto from Conti where IdConto = TempLgg" & NomePc & ".IdConto)"
        cn.Execute(sql)


        ' The Execute after End If always runs: with Check3 checked it sets 1, otherwise it
        ' repeats this 0 update.
        sql = "UPDATE TempLgg" & NomePc & " SET  definito  = 0"
        cn.Execute(sql)
        If Check3.CheckState = CheckState.Checked Then
            sql = "UPDATE TempLgg" & NomePc & " SET  definito  = 1"
        End If
        cn.Execute(sql)

        ' Badges are kept only for accounts listed in ContiBadge.
        sql = "UPDATE TempLgg" & NomePc & " SET  Badge = NULL"
        sql = sql & vbCrLf & "WHERE NOT EXISTS (Select IDConto FROM ContiBadge Where IdConto = TempLgg" & NomePc & " .IdConto)"
        cn.Execute(sql)

        ' For badge accounts that have a contact, the contact's badge is stored and the contact id
        ' is cleared. Badge-account rows with IdContatto 0 keep their current badge.
        sql = "UPDATE TempLgg" & NomePc & " Set  Badge = "
        sql = sql & vbCrLf & "(Select Badge From Contatti WHERE IdContatto = TempLgg" & NomePc & " .IdContatto)"
        sql = sql & vbCrLf & ", IdContatto =0"
        sql = sql & vbCrLf & "WHERE EXISTS (Select IDConto FROM ContiBadge Where IdConto = TempLgg" & NomePc & " .IdConto)"
        sql = sql & vbCrLf & "And TempLgg" & NomePc & " .IdContatto > 0 "
        cn.Execute(sql)


        ' Contacts are kept only for accounts listed in tipocontatto.
        sql = "Update TempLgg" & NomePc & "  Set"
        sql = sql & vbCrLf & "IdContatto = 0"
        sql = sql & vbCrLf & "WHERE Not exists (Select IdConto From tipocontatto where IdConto = TempLgg" & NomePc & " .idConto)"
        cn.Execute(sql)


        ' Columns are matched by position with the SELECT list. Literal 0 goes into Correzione,
        ' IdImpegnoDettaglio, IdPrevidenza, Loco, ReportLocked, Seleziona, Spunta, Dvaluta and
        ' Avaluta. TassoCambio is copied here but overwritten below.
        sql = "INSERT INTO  partitadoppia "
        sql = sql & vbCrLf & "           ( NumeroTransazione "
        sql = sql & vbCrLf & "           , IdSede "
        sql = sql & vbCrLf & "           , DataTransazione "
        sql = sql & vbCrLf & "           , DataReport "
        sql = sql & vbCrLf & "           , Aliquota "
        sql = sql & vbCrLf & "           , Badge "
        sql = sql & vbCrLf & "           , Correzione "
        sql = sql & vbCrLf & "           , DataFattura "
        sql = sql & vbCrLf & "           , Definito "
        sql = sql & vbCrLf & "           , Description "
        sql = sql & vbCrLf & "           , EuroDepositi "
        sql = sql & vbCrLf & "           , EuroPrelievi "
        sql = sql & vbCrLf & "           , IDContatto "
        sql = sql & vbCrLf & "           , IDConto "
        sql = sql & vbCrLf & "           , idgruppo "
        sql = sql & vbCrLf & "           , IdImpegnoDettaglio "
        sql = sql & vbCrLf & "           , idPagamento "
        sql = sql & vbCrLf & "           , IdPrevidenza "
        sql = sql & vbCrLf & "           , IdProgetto "
        sql = sql & vbCrLf & "           , IdProgettoAdmin "
        sql = sql & vbCrLf & "           , idprogettorendiconto "
        sql = sql & vbCrLf & "           , IdSedeAmm "
        sql = sql & vbCrLf & "           , IdSedeCompetenza "
        sql = sql & vbCrLf & "           , IdValuta "
        sql = sql & vbCrLf & "           , ImportoDepositi "
        sql = sql & vbCrLf & "           , ImportoPrelievi "
        sql = sql & vbCrLf & "           , Loco "
        sql = sql & vbCrLf & "           , NrPr "
        sql = sql & vbCrLf & "           , NrRes "
        sql = sql & vbCrLf & "           , NumeroFattura "
        sql = sql & vbCrLf & "           , NumeroFatturaAcquisto "
        sql = sql & vbCrLf & "           , Prezzo "
        sql = sql & vbCrLf & "           , Quantita "
        sql = sql & vbCrLf & "           , QuotaDeduzione "
        sql = sql & vbCrLf & "           , Ref_Nr "
        sql = sql & vbCrLf & "           , ReportLocked "
        sql = sql & vbCrLf & "           , Seleziona "
        sql = sql & vbCrLf & "           , SezIva "
        sql = sql & vbCrLf & "           , Spunta "
        sql = sql & vbCrLf & "           , TassoCambio "
        sql = sql & vbCrLf & "           , TipoIva "
        sql = sql & vbCrLf & "           , TraIva "
        sql = sql & vbCrLf & "    , Dvaluta"
        sql = sql & vbCrLf & "    , Avaluta "
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & "SELECT "
        sql = sql & vbCrLf & "        NumeroTransazione "
        sql = sql & vbCrLf & "      , IdSede "
        sql = sql & vbCrLf & "      , DataTransazione "
        sql = sql & vbCrLf & "      , DataReport "
        sql = sql & vbCrLf & "      , Aliquota "
        sql = sql & vbCrLf & "      , Badge "
        sql = sql & vbCrLf & "      , 0"
        sql = sql & vbCrLf & "      , DataFattura "
        sql = sql & vbCrLf & "      , definito "
        sql = sql & vbCrLf & "      , Description "
        sql = sql & vbCrLf & "      , EuroDepositi "
        sql = sql & vbCrLf & "      , EuroPrelievi "
        sql = sql & vbCrLf & "      , IDContatto "
        sql = sql & vbCrLf & "      , IDConto "
        sql = sql & vbCrLf & "      , idGruppo "
        sql = sql & vbCrLf & "      , 0 "
        sql = sql & vbCrLf & "      , idpagamento "
        sql = sql & vbCrLf & "      , 0"
        sql = sql & vbCrLf & "      , IdProgetto "
        sql = sql & vbCrLf & "      , IdProgettoAdmin "
        sql = sql & vbCrLf & "      , IdProgettoRendiconto "
        sql = sql & vbCrLf & "      , IdSedeAmm "
        sql = sql & vbCrLf & "      , IdSedeCompetenza "
        sql = sql & vbCrLf & "      , IdValuta "
        sql = sql & vbCrLf & "      , ImportoDepositi "
        sql = sql & vbCrLf & "      , ImportoPrelievi "
        sql = sql & vbCrLf & "      , 0"
        sql = sql & vbCrLf & "      , NrPr "
        sql = sql & vbCrLf & "      , NrRes "
        sql = sql & vbCrLf & "      , NumeroFattura "
        sql = sql & vbCrLf & "      , NumeroFatturaAcquisto "
        sql = sql & vbCrLf & "      , Prezzo "
        sql = sql & vbCrLf & "      , Quantita "
        sql = sql & vbCrLf & "      , QuotaDeduzione "
        sql = sql & vbCrLf & "      , Ref_Nr "
        sql = sql & vbCrLf & "      , 0"
        sql = sql & vbCrLf & "      , 0"
        sql = sql & vbCrLf & "      , SezIva "
        sql = sql & vbCrLf & "      , 0"
        sql = sql & vbCrLf & "      , TassoCambio "
        sql = sql & vbCrLf & "      , TipoIva "
        sql = sql & vbCrLf & "      , TraIva "
        sql = sql & vbCrLf & "      , 0"
        sql = sql & vbCrLf & "      , 0"
        sql = sql & vbCrLf & "  FROM   TempLgg" & NomePc
        cn.Execute(sql)

        ' This and every later update touch only rows with this transaction number and
        ' Id_SedeGlobale, the site written into IdSede earlier.
        sql = "UPDATE PartitaDoppia Set EtsLocked =0 "
        sql = sql & vbCrLf & "WHERE Numerotransazione = " & Xnumtransazione
        sql = sql & vbCrLf & "And IdSede = " & Id_SedeGlobale
        cn.Execute(sql)

        Dim Xtassoreport As Double
        Dim TassoNew As Decimal
        Dim TassoNewString As String
        ' A DBNull currency falls back to 1001 before it is turned into the string that
        ' F_TassoRendiconto expects.
        If IsDBNull(C_Valuta) Then C_Valuta = 1001
        Dim XValuta As String

        XValuta = StringaValuta(C_Valuta)

        ' The rate found for the currency, report date and project is inverted in Decimal. A rate
        ' of 0 makes the division throw, which jumps to errori. Example: 0.8 gives 1.25.
        Xtassoreport = F_TassoRendiconto(XValuta, Data_report.Text, C_ProgettoRendiconto)
        TassoNew = Xtassoreport
        TassoNew = 1 / TassoNew
        ' The Decimal becomes a string in the current culture, so a comma separator such as "1,25"
        ' is turned into "1.25" before being put into SQL text.
        TassoNewString = TassoNew
        TassoNewString = Replace(TassoNewString, ",", ".", )
        ' If the IsNt check returns True for the string, 1 is used as the rate.
        If IsNothing.IsNt(TassoNewString) = True Then TassoNewString = 1
        ' IsoValuta comes from the report currency of the project, not from C_Valuta.
        sql = "UPDATE PartitaDoppia Set IsoValuta ='" & F_ValutaIso(F_ValutaReport(C_ProgettoRendiconto)) & "'"
        sql = sql & vbCrLf & "WHERE Numerotransazione = " & Xnumtransazione
        sql = sql & vbCrLf & "And IdSede = " & Id_SedeGlobale
        cn.Execute(sql)

        sql = "UPDATE PartitaDoppia Set  TassoCambio  =  " & TassoNewString
        sql = sql & vbCrLf & "WHERE Numerotransazione = " & Xnumtransazione
        sql = sql & vbCrLf & "AND IdSede = " & Id_SedeGlobale
        cn.Execute(sql)

        ' The rate is rounded to 6 decimals before the report amounts are derived from it, so they
        ' use the stored value.
        sql = "UPDATE PartitaDoppia SET TassoCambio =  Round(TassoCambio,6)"
        sql = sql & vbCrLf & "WHERE Numerotransazione = " & Xnumtransazione
        sql = sql & vbCrLf & "AND IdSede = " & Id_SedeGlobale
        cn.Execute(sql)

        ' Example: importodepositi 100 with TassoCambio 1.25 gives Darerendiconto 80.00.
        sql = "UPDATE PartitaDoppia SET Darerendiconto  =Round(importodepositi/ TassoCambio, 2)"
        sql = sql & vbCrLf & "WHERE Numerotransazione = " & Xnumtransazione
        sql = sql & vbCrLf & "AND IdSede = " & Id_SedeGlobale
        cn.Execute(sql)

        sql = "UPDATE PartitaDoppia SET Avererendiconto  =Round(importoPrelievi/ TassoCambio, 2)"
        sql = sql & vbCrLf & "WHERE Numerotransazione = " & Xnumtransazione
        sql = sql & vbCrLf & "AND IdSede = " & Id_SedeGlobale
        cn.Execute(sql)

        ' Quantity 0 or NULL is excluded so the division cannot fail. Example: deposits 100,
        ' withdrawals 0, quantity 4 gives Prezzo 25.00.
        sql = "UPDATE PartitaDoppia SET Prezzo  =Round((importodepositi-importoPrelievi)/ Quantita, 2)"
        sql = sql & vbCrLf & "WHERE Numerotransazione = " & Xnumtransazione
        sql = sql & vbCrLf & "AND IdSede = " & Id_SedeGlobale
        sql = sql & vbCrLf & "AND NOT Quantita = 0 and not Quantita IS NULL  "
        cn.Execute(sql)

        ' These run only when every statement above succeeded, and they receive the same number
        ' and site, so they act on the rows just inserted.
        P_AggiornaLoco(Xnumtransazione, Id_SedeGlobale)
        P_AggiornaNrPr(Xnumtransazione, Id_SedeGlobale)
        AggiornaScadenziari(Xnumtransazione, Id_SedeGlobale, False)
        CheckDifferenceReportNTransazione(Xnumtransazione, Id_SedeGlobale)

        ' Stops the success path from falling into the handler.
        Exit Sub
errori:
        MsgBox(Err.Description)
        ' sql holds the last statement built. That is the failing one when cn.Execute fails, but
        ' an earlier statement when a non-SQL step such as the rate inversion fails.
        SalvaInTxtComando(sql)
        ' Errore is only ever set to True in this routine, never reset.
        Errore = True
        Exit Sub

    End Sub

End Class
