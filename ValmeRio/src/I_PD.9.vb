' SalvaPD finishes one journal entry held in this PC's staging table TempLgg plus NomePc: it
' stamps every staging row with the new transaction number, sites, dates, project, group and badge
' or contact fixes, then copies all rows into PartitaDoppia and updates the inserted rows'
' exchange rate, report amounts and price. It finds the inserted rows again by transaction number
' plus Id_SedeGlobale, so the staging rows must carry both before the copy. On any error it shows
' the message, passes the last SQL to SalvaInTxtComando and sets Errore, which Command1_Click
' reads to stop before clearing the form. Command3_Click deletes the selected staging row,
' recomputes the balance and, when the entry is balanced and not empty, offers to save it through
' Command1_Click.
Partial Friend Class I_PD
    Inherits System.Windows.Forms.Form


    'Popolamento della tabella in cui verranno inserite 
    'le transazioni che saranno inderite definitivamente 
    'nella prima nota, quindi un tabella di servizio e successivamente sarà pulita
    Private Sub SalvaPD()

        ' Ordine ends up holding the exchange rate as SQL numeric text.
        Dim Ordine As String
        ' N is passed to AggiornaProgressivoPrimaNota, and its value afterwards is the transaction
        ' number written to every staging row and used to find the inserted rows.
        Dim N As Double

        ' Any failure from here jumps to errore1, which sets Errore so the caller stops.
        On Error GoTo errore1
        AggiornaProgressivoPrimaNota(N)
        Nrmov.Text = N
        LastNrPn.Text = Nrmov.Text

        On Error GoTo errore1
        Dim Tx As Decimal
        ' Project ids above 10000001 reset PD_SedeCom from the project, so the IdSedeCompetenza
        ' written below follows the project rather than the combo.
        If Not IsNt(PD_ProgR) And PD_ProgR > 10000001 Then

            Dim pd5 As Double = Sede_progetto(PD_ProgR)

            PD_SedeCom = pd5


            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)

        End If




        ' None of these staging updates has a WHERE on the entry, so each one touches every row in
        ' this PC's table; the whole table is the entry.
        sql = "UPDATE TempLgg" & NomePc & " SET " _
        & " NumeroTransazione = " & N



        cn.Execute(sql)


        sql = "UPDATE TempLgg" & NomePc & " SET " _
         & " idsede = " & Id_SedeGlobale


        cn.Execute(sql)


        ' These three steps give every row one invoice date. If any row has a date, all take the
        ' latest (rows holding days 3, 7 and null all become 7); if none has one, Max is null,
        ' every row is null and all take the date in Data.
        sql = "UPDATE TempLgg" & NomePc & " SET " _
         & " DataFattura ="


        sql = sql &
        vbCrLf & "(SELECT Max(DataFattura) FROM TempLgg" & NomePc & " )"

        cn.Execute(sql)

        sql = "UPDATE TempLgg" & NomePc & " SET  "

        sql = sql & vbCrLf & "dataFattura  = " & StringaData(Data.Text)

        sql = sql &
        vbCrLf & "WHERE DataFattura is NULL"

        cn.Execute(sql)




        sql = "UPDATE TempLgg" & NomePc & " SET " _
        & " DataFattura ="


        sql = sql &
        vbCrLf & "(SELECT Min(DataFattura) FROM TempLgg" & NomePc & " )"


        cn.Execute(sql)

        ' Every row takes the report date typed in Data_report.
        sql = "UPDATE TempLgg" & NomePc & " SET " _
              & " DataReport = " & StringaData(Data_report.Text)

        cn.Execute(sql)

        ' For rows in currency 1001 the Importo columns are overwritten with the Euro columns, so
        ' the two agree.
        sql = "UPDATE TempLgg" & NomePc & " SET  "

        sql = sql _
        & vbCrLf & "importodepositi = eurodepositi"

        sql = sql _
        & vbCrLf & ", importoprelievi=europrelievi"

        sql = sql _
        & vbCrLf & "WHERE IdValuta = 1001"

        cn.Execute(sql)

        sql = "UPDATE TempLgg" & NomePc & " SET  "

        sql = sql _
        & vbCrLf & "idprogettoRendiconto = " & PD_ProgR
        cn.Execute(sql)


        sql = "UPDATE TempLgg" & NomePc & " SET " _
        & " IdSedeCompetenza = " & PD_SedeCom

        cn.Execute(sql)


        sql = "UPDATE TempLgg" & NomePc & " SET " _
        & " IdSedeAmm  = " & PD_SedeAmm


        cn.Execute(sql)

        ' IdGruppo and idprogetto are taken per row from the Conti record of that row's account.
        sql = "UPDATE TempLgg" & NomePc & " SET  "

        sql = sql _
        & vbCrLf & "IdGruppo = (SELECT IdGruppoCoge from Conti where IdConto = TempLgg" & NomePc & ".IdConto)"


        cn.Execute(sql)


        sql = "UPDATE TempLgg" & NomePc & " SET  "

        sql = sql _
        & vbCrLf & "idprogetto = (SELECT idprogetto from Conti where IdConto = TempLgg" & NomePc & ".IdConto)"


        cn.Execute(sql)

        sql = "UPDATE TempLgg" & NomePc & " SET " _
               & " definito  = 0"


        cn.Execute(sql)


        ' When Check3 is ticked the statement is replaced by one setting 1 before the Execute
        ' below; otherwise the update to 0 simply runs a second time.
        If Check3.CheckState = CheckState.Checked Then

            sql = "UPDATE TempLgg" & NomePc & " SET " _
                   & " definito  = 1"

        End If


        cn.Execute(sql)
        'Aggiorno il badge a NULL
        'quando il conto non ha il badge attivo
        'dovrebbe succedere solo quando si cambiano badge ai soci

        sql = "UPDATE TempLgg" & NomePc & " SET " _
                & " Badge = NULL"


        ' Rows whose account is not in ContiBadge lose any badge value.
        sql = sql & vbCrLf &
            "WHERE NOT EXISTS (Select IDConto FROM ContiBadge Where IdConto = TempLgg" & NomePc & " .IdConto)"

        cn.Execute(sql)


        'Quando il badge è attivo entra in gioco anche il problema di Idcontatto
        'Per prima cosa metto Idcontatto =0
        sql = "UPDATE TempLgg" & NomePc & " Set " _
                & " Badge = "

        ' Both assignments are in one UPDATE, so the badge lookup reads IdContatto before it is
        ' set to 0; splitting them in the other order would find no contact.
        sql = sql &
                vbCrLf & "(Select Badge From Contatti WHERE IdContatto = TempLgg" & NomePc & " .IdContatto)"

        sql = sql _
            & vbCrLf & ", IdContatto =0"

        sql = sql & vbCrLf &
           "WHERE EXISTS (Select IDConto FROM ContiBadge Where IdConto = TempLgg" & NomePc & " .IdConto)"

        sql = sql &
            vbCrLf & "And TempLgg" & NomePc & " .IdContatto > 0 "

        cn.Execute(sql)

        'il codice seguente serve a smascherare le incongruenze
        sql = "Update TempLgg" & NomePc & "  Set"

        sql = sql _
            & vbCrLf & "IdContatto = 0"

        ' Accounts not listed in tipocontatto never keep a contact.
        sql = sql &
            vbCrLf & "WHERE Not exists (Select IdConto From tipocontatto where IdConto = TempLgg" & NomePc & " .idConto)"

        cn.Execute(sql)

        'Mi sa che questo codice ripara i casi in cui IdPAgamento sia
        'vuoto
        sql = "Update TempLgg" & NomePc & "  Set"

        sql = sql _
            & vbCrLf & "IdPagamento = 0"
        ' A null payment id becomes 0.
        sql = sql &
            vbCrLf & "WHERE IdPagamento IS NULL"

        cn.Execute(sql)

        ' The column list and the SELECT list match by position; a column added to one must go at
        ' the same place in the other. Correzione, IdImpegnoDettaglio, IdPrevidenza, Loco,
        ' ReportLocked, Seleziona, Spunta, Dvaluta and Avaluta are written as 0 and Dividi as 1.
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
        sql = sql & vbCrLf & "    , Dividi "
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
        sql = sql & vbCrLf & "      , 1"
        sql = sql & vbCrLf & "  FROM   TempLgg" & NomePc


        cn.Execute(sql)

        ' This and the updates below target the new rows by N and IdSede, which match because the
        ' staging rows got idsede = Id_SedeGlobale earlier.
        sql = "UPDATE PartitaDoppia Set EtsLocked =0 "
        sql = sql & vbCrLf & "WHERE Numerotransazione = " & N
        sql = sql & vbCrLf & "And IdSede = " & Id_SedeGlobale
        cn.Execute(sql)

        ' IsDBNull catches only a DBNull value; then currency 1001 is used.
        If IsDBNull(PD_Val) Then PD_Val = 1001

        ' The rate from F_TassoRendiconto is inverted; a rate of 0.8 gives 1.25. A rate of 0 makes
        ' the Decimal division fail and errore1 runs.
        Tx = F_TassoRendiconto(StringaValuta(PD_Val), Data_report.Text, PD_ProgR)
        'Provvisorio
        Tx = 1 / Tx
        ' CStr follows the current culture, so "1,25" becomes "1.25" for the SQL literal.
        Ordine = CStr(Tx)
        Ordine = Replace(Ordine, ",", ".")
        If IsNt(Ordine) Then Ordine = "1"

        ' IsoValuta comes from the project's report currency, not from PD_Val.
        sql = "UPDATE PartitaDoppia Set IsoValuta ='" & F_ValutaIso(F_ValutaReport(PD_ProgR)) & "'"
        sql = sql & vbCrLf & "WHERE Numerotransazione = " & N
        sql = sql & vbCrLf & "And IdSede = " & Id_SedeGlobale
        cn.Execute(sql)

        sql = "UPDATE PartitaDoppia Set  TassoCambio  =  " & Ordine
        sql = sql & vbCrLf & "WHERE Numerotransazione = " & N
        sql = sql & vbCrLf & "AND IdSede = " & Id_SedeGlobale

        cn.Execute(sql)

        ' The rate is rounded to 6 decimals before it is used as a divisor below.
        sql = "UPDATE PartitaDoppia SET TassoCambio =  Round(TassoCambio,6)"
        sql = sql & vbCrLf & "WHERE Numerotransazione = " & N
        sql = sql & vbCrLf & "AND IdSede = " & Id_SedeGlobale

        cn.Execute(sql)

        ' Report amounts are amount divided by rate, to 2 decimals: 100 at rate 1.25 gives 80.00.
        sql = "UPDATE PartitaDoppia SET Darerendiconto  =Round(importodepositi/ TassoCambio, 2)"
        sql = sql & vbCrLf & "WHERE Numerotransazione = " & N
        sql = sql & vbCrLf & "AND IdSede = " & Id_SedeGlobale

        cn.Execute(sql)

        sql = "UPDATE PartitaDoppia SET Avererendiconto  =Round(importoPrelievi/ TassoCambio, 2)"
        sql = sql & vbCrLf & "WHERE Numerotransazione = " & N
        sql = sql & vbCrLf & "AND IdSede = " & Id_SedeGlobale

        cn.Execute(sql)

        ' Price is net amount per unit, only where Quantita is non-zero and not null: deposit 100,
        ' withdrawal 0, quantity 4 gives 25.00.
        sql = "UPDATE PartitaDoppia SET Prezzo  =Round((importodepositi-importoPrelievi)/ Quantita, 2)"
        sql = sql & vbCrLf & "WHERE Numerotransazione = " & N
        sql = sql & vbCrLf & "AND IdSede = " & Id_SedeGlobale
        sql = sql & vbCrLf & "AND NOT Quantita = 0 and not Quantita IS NULL  "
        cn.Execute(sql)

        ' These follow-up routines work on the saved entry, found by N and the site.
        P_AggiornaLoco(N, Id_SedeGlobale)

        Call Funzioni_leggi_conto_fornitori.P_AggiornaNrPr(N, Id_SedeGlobale)

        Call AggiornaScadenziari(N, Id_SedeGlobale, False)

        GestionecambiProgetto.CheckDifferenceReportNTransazione(N, Id_SedeGlobale)

        Exit Sub
' sql still holds the statement that was last built, so that is the text saved.
errore1:

        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Errore = True
        Exit Sub

    End Sub


    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        'Cancella record in temporaneo
        If MsgBox(S_SicuroCancella(), MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then
            ' With no rows or no selected row there is nothing to delete.
            If IsNt(DataGrid2.Rows.Count) OrElse DataGrid2.CurrentRow Is Nothing Then
                Exit Sub
            End If
            ' From here errors are skipped, so a failed delete still reaches the redraw and
            ' balance check.
            On Error Resume Next
            '*************************
            'Rileva la posizione del dgv alla partenza
            '*************************
            PosStart1 = DataGrid2.FirstDisplayedScrollingRowIndex
            ' Preset to 0 so PosDgv1 stays 0 if reading the current row fails.
            PosDgv1 = 0
            PosDgv1 = DataGrid2.CurrentRow.Index
            ' The first cell of the selected row is taken as the idtransazione to delete.
            sql = "delete  FROM TempLgg" & NomePc & " where idtransazione=" & DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(0).Value
            cn.Execute(sql)

            'La ridimensione la faccio ovunque perchè altrimenti la select sparisce
            'se non uso questo sistema
            On Error Resume Next
            ' The grid is redrawn before the balance is recomputed from the remaining rows.
            RidimensionaBasePD(DataGrid2)
            Calcola_balance()
            ' With Option Strict Off the texts are converted to numbers. A zero balance with some
            ' debit or credit offers a save; any non-zero balance just resets entry with
            ' Prepara_inserimento; a balanced entry of all zeros does nothing more.
            If saldoeuro.Text = 0 And saldo.Text = 0 Then
                If Dare.Text > 0 Or Euroavere.Text > 0 Then

                    'messaggio per salvare PN
                    Risposta = MsgBox(S_SalvoPn(), MsgBoxStyle.Question Or MsgBoxStyle.YesNo)
                    ' The MsgBox result is compared with the text form of vbYes.
                    If Risposta = CStr(vbYes) Then
                        Me.Cursor = Cursors.Default
                        ' The save goes through Command1_Click, so all its checks run and it may
                        ' stop without saving.
                        Command1_Click(Command1, New System.EventArgs())
                        Prepara_inserimento()
                        Me.Cursor = Cursors.Default
                        Me.Data.Enabled = True
                        Data.Focus()
                    End If
                End If
            Else
                Prepara_inserimento()

            End If

        End If
    End Sub

    ''' <summary>
    ''' The whole date is selected, so typing replaces it.
    ''' </summary>
    Private Sub Data_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data.Enter
        With Data
            .Select(0, Len(.Text))
        End With
    End Sub

End Class
