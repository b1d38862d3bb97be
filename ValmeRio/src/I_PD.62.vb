' Posts an employee pay slip from the form into the double-entry ledger when BP24Command1 is
' clicked. The handler first checks the required fields and dates, and on the first failure it
' focuses a control and leaves. It then refreshes the slip lines, recalculates the balance, checks
' projects and splits amounts, all before working on the per-machine table named TempLggBusta plus
' NomePc. Next it takes a new registration number, stamps and converts the temp rows, inserts
' grouped net rows into partitadoppia, turns negative nets into withdrawals, runs follow-up
' updates and copies the raw rows into BustePaga2024. Failures during preparation and the ledger
' inserts go to Interrompi and abandon the posting, while later ones go to Risposta, which logs
' and resumes; both end at NoRisposta, which resets the form.
Partial Friend Class I_PD
    Inherits System.Windows.Forms.Form
#Region "Windows Form"

    Private Sub BP24Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BP24Command1.Click

        ' F starts at 0 and receives the new registration number from
        ' AggiornaProgressivoPrimaNota; every later ledger, stamping and follow-up step is keyed
        ' by it together with Id_SedeGlobale.
        Dim F As Double

        ' An empty amount text sends focus to the employee field rather than to BP24Dare, and the
        ' contact check below does the same.
        If IsNothing.IsNt(BP24Dare.Text) Then
            BP24Dipendente.Focus()
            Exit Sub
        End If

        If IsNothing.IsNt(PD_Contatto) Then
            BP24Dipendente.Focus()
            Exit Sub
        End If

        If IsNothing.IsNt(BP24Data.Text) Then
            BP24Data.Focus()
            Exit Sub
        End If

        If IsNothing.IsNt(BP24DataBusta.Text) Then
            BP24DataBusta.Focus()
            Exit Sub
        End If
        ' Each of the following checks reads a form-level value instead of control text, but still
        ' sends focus to the control that sets that value.
        If IsNothing.IsNt(PD_ProgR) Then

            BP24DcProgetto.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(PD_SedeCom) Then
            BP24ComboSede.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(PD_SedeAmm) Then

            BP24Field.Focus()
            Exit Sub
        End If


        If IsNothing.IsNt(PD_Val) Then

            BP24DcValuta.Focus()
            Exit Sub
        End If
        ' Posting goes on only when IsNt is true for the balance text; any other balance text
        ' shows S_WrongBalance and stops before anything is written.
        If IsNothing.IsNt(BP24Saldo.Text) Then
        Else
            MsgBox(S_WrongBalance)
            Exit Sub
        End If

        ' From here, a runtime error shows its message, logs sql and resumes at the next
        ' statement, so the date checks below still stop the handler cleanly.
        On Error GoTo Risposta

        If Not IsDate(BP24Data.Text) Then
            BP24Data.Focus()
            Exit Sub

        End If


        ' Unlike the first date, an invalid slip date also shows S_WrongDate before focusing its
        ' field.
        If Not IsDate(BP24DataBusta.Text) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            BP24DataBusta.Focus()
            Exit Sub

        End If

        ' Both CDate calls run only after IsDate has accepted the text, so the conversions here
        ' rely on those checks.
        Dim dataminima = CDate(BP24Data.Text)
        Dim datamax = CDate(BP24DataBusta.Text)

        'Controllo le date e gli eventuali proggiratori
        If ControllaDate(dataminima, datamax, PD_ProgR, Id_SedeGlobale) = False Then

            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            BP24Data.Focus()
            Exit Sub
        End If

        ' From here until the label is rearmed, failures in the recalculation, the temp-table
        ' updates and the ledger inserts stop the posting and go to Interrompi.
        On Error GoTo Interrompi
        ' Lines are refreshed before the balance is recalculated, and the project check runs
        ' before BP24Ripartisci, so a missing project stops the handler before any amounts are
        ' split or written.
        BP24BAggiornaBLines()
        BP24Calcola_balance()
        If F_BP24CheckProgetto() = False Then
            S_MancaProgettoBL()
            Exit Sub
        End If
        BP24Ripartisci()

        ' Clears Badge on every temp row whose account has no entry in ContiBadge, so only those
        ' accounts carry a badge into partitadoppia and BustePaga2024.
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET Badge=NULL"
        sql = sql & vbCrLf & "WHERE NOT EXISTS (SELECT IdConto FROM ContiBadge Where IdConto = TempLggBusta" & NomePc & ".IdConto)"
        cn.Execute(sql)

        ' Resume Next lets selecting row 0 fail silently when the grid has no rows.
        On Error Resume Next
        BP24_DGBustaPaga.Rows.Item(0).Selected = True

        ' When IsNt is true for the row count, only the scroll position and current row index are
        ' saved and nothing is posted; the whole posting runs in the Else branch.
        If IsNothing.IsNt(BP24_DGBustaPaga.Rows.Count) Then
            On Error Resume Next
            BP24PosStart1 = BP24_DGBustaPaga.FirstDisplayedScrollingRowIndex
            ' PosDgv1 is set to 0 first, so it stays 0 if CurrentRow is Nothing and reading its
            ' Index fails under Resume Next.
            BP24PosDgv1 = 0
            BP24PosDgv1 = BP24_DGBustaPaga.CurrentRow.Index
        Else
            ' The Interrompi handler has to be set again here because Resume Next was active since
            ' the grid selection.
            On Error GoTo Interrompi
            ' Id_SedeGlobale is filled when IsNt reports it unset, because every stamp and WHERE
            ' clause below uses it.
            If IsNothing.IsNt(Id_SedeGlobale) Then Call IdSedeGlobal()
            Call AggiornaProgressivoPrimaNota(F)
            BP24BNrMov.Text = CStr(F)
            LastNrPn.Text = F_lastPn()
            MsgBox("Nr. Registrazione " & F)

            ' No WHERE clause is used, so every temp row gets the same transaction number and site
            ' before the ledger inserts group by them.
            sql = "UPDATE TempLggBusta" & NomePc & " "
            sql = sql & vbCrLf & " SET NumeroTransazione =" & CStr(F)
            sql = sql & vbCrLf & " , IdSede =" & CStr(Id_SedeGlobale)
            cn.Execute(sql)

            ' For currency id 1001 the amounts are copied unchanged into the Euro columns; any
            ' other currency goes through the rate lookup below.
            If PD_Val = 1001 Then
                sql = "UPDATE TempLggBusta" & NomePc
                sql = sql & vbCrLf & " SET EuroDepositi=ImportoDepositi"
                sql = sql & vbCrLf & " , EuroPrelievi=ImportoPrelievi"
                cn.Execute(sql)
            Else
                ' The ISO code from F_ValutaIso and the slip date text together select the rate
                ' from T_Cambio.
                Dim Iso As String = F_ValutaIso(PD_Val)
                Dim TasCambio As Double
                ' The rate keeps its fraction at both steps. T_Cambio gives the rate times
                ' 1000000, so 1.2345 comes as 1234500, then 12345, and 100.00 becomes
                ' ROUND(100.00*10000/12345,2) = 81.00.
                TasCambio = CDbl(T_Cambio(Iso, BP24DataBusta.Text))
                TasCambio = TasCambio / 100
                sql = "UPDATE TempLggBusta" & NomePc
                ' The rate is formatted with the invariant culture so the SQL text always gets a
                ' dot decimal separator, whatever the machine locale.
                sql = sql & vbCrLf & " SET EuroDepositi=ROUND(ImportoDepositi*10000/" & TasCambio.ToString(System.Globalization.CultureInfo.InvariantCulture) & ",2)"
                sql = sql & vbCrLf & " , EuroPrelievi=ROUND(ImportoPrelievi*10000/" & TasCambio.ToString(System.Globalization.CultureInfo.InvariantCulture) & ",2)"
                cn.Execute(sql)
            End If

            ' Inserts the ordinary lines, meaning every row except Ordine 9, grouped on all
            ' columns except Description and the amounts. Each group gets one row with its net as
            ' a deposit and 0 as a withdrawal, and the description is Emol. followed by the
            ' employee name with quotes doubled. For example, deposits of 100 and withdrawals of
            ' 30 on the same account and project give one row of 70, while 50 and 50 net to zero
            ' and the HAVING clause drops the group.
            sql = " INSERT INTO partitadoppia"
            sql = sql & vbCrLf & "            (NumeroTransazione"
            sql = sql & vbCrLf & "            ,IdSede"
            sql = sql & vbCrLf & "            ,Badge"
            sql = sql & vbCrLf & "            ,Correzione"
            sql = sql & vbCrLf & "            ,DataFattura"
            sql = sql & vbCrLf & "            ,DataReport"
            sql = sql & vbCrLf & "            ,DataTransazione"
            sql = sql & vbCrLf & "            ,Definito"
            sql = sql & vbCrLf & "            ,Description"
            sql = sql & vbCrLf & "            ,EuroDepositi"
            sql = sql & vbCrLf & "            ,EuroPrelievi"
            sql = sql & vbCrLf & "            ,IDContatto"
            sql = sql & vbCrLf & "            ,IDConto"
            sql = sql & vbCrLf & "            ,idgruppo"
            sql = sql & vbCrLf & "            ,idPagamento"
            sql = sql & vbCrLf & "            ,IdProgetto"
            sql = sql & vbCrLf & "            ,idprogettorendiconto"
            sql = sql & vbCrLf & "            ,IdSedeAmm"
            sql = sql & vbCrLf & "            ,IdSedeCompetenza"
            sql = sql & vbCrLf & "            ,IdValuta"
            sql = sql & vbCrLf & "            ,ImportoDepositi"
            sql = sql & vbCrLf & "            ,ImportoPrelievi"
            sql = sql & vbCrLf & "            ,NrPr"
            sql = sql & vbCrLf & "            ,NrRes"
            sql = sql & vbCrLf & "            ,Quantita"
            sql = sql & vbCrLf & "            ,Ref_Nr"
            sql = sql & vbCrLf & "            ,Spunta"
            sql = sql & vbCrLf & "            )"

            sql = sql & vbCrLf & " SELECT"
            sql = sql & vbCrLf & " NumeroTransazione"
            sql = sql & vbCrLf & "       ,IdSede"
            sql = sql & vbCrLf & "       ,Badge"
            sql = sql & vbCrLf & "       ,Correzione"
            sql = sql & vbCrLf & "       ,DataFattura"
            sql = sql & vbCrLf & "       ,DataReport"
            sql = sql & vbCrLf & "       ,DataTransazione"
            sql = sql & vbCrLf & "       ,Definito"
            sql = sql & vbCrLf & "       ,'Emol." & Replace(BP24NomeDip, "'", "''") & "'"
            sql = sql & vbCrLf & "       ,SUM(EuroDepositi- EuroPrelievi)"
            sql = sql & vbCrLf & "       ,0"
            sql = sql & vbCrLf & "       ,IDContatto"
            sql = sql & vbCrLf & "       ,IDConto"
            sql = sql & vbCrLf & "       ,idGruppo"
            sql = sql & vbCrLf & "       ,idPagamento"
            sql = sql & vbCrLf & "       ,IdProgetto"
            sql = sql & vbCrLf & "       ,IdProgettoRendiconto"
            sql = sql & vbCrLf & "       ,idSedeAmm"
            sql = sql & vbCrLf & "       ,IdSedeCompetenza"
            sql = sql & vbCrLf & "       ,IdValuta"
            sql = sql & vbCrLf & "       ,Sum(ImportoDepositi-ImportoPrelievi)"
            sql = sql & vbCrLf & "       ,0"
            sql = sql & vbCrLf & "       ,NrPr"
            sql = sql & vbCrLf & "       ,NrRes"
            sql = sql & vbCrLf & "       ,Quantita"
            sql = sql & vbCrLf & "       ,Ref_Nr"
            sql = sql & vbCrLf & "       ,Spunta"

            sql = sql & vbCrLf & " FROM"
            sql = sql & vbCrLf & " TempLggBusta" & NomePc
            sql = sql & vbCrLf & " WHERE NOT (Ordine = 9)"
            sql = sql & vbCrLf & " GROUP BY "
            sql = sql & vbCrLf & " NumeroTransazione"
            sql = sql & vbCrLf & "       ,IdSede"
            sql = sql & vbCrLf & "       ,Badge"
            sql = sql & vbCrLf & "       ,Correzione"
            sql = sql & vbCrLf & "       ,DataFattura"
            sql = sql & vbCrLf & "       ,DataReport"
            sql = sql & vbCrLf & "       ,DataTransazione"
            sql = sql & vbCrLf & "       ,Definito"
            sql = sql & vbCrLf & "       ,IDContatto"
            sql = sql & vbCrLf & "       ,IDConto"
            sql = sql & vbCrLf & "       ,idGruppo"
            sql = sql & vbCrLf & "       ,idPagamento"
            sql = sql & vbCrLf & "       ,IdProgetto"
            sql = sql & vbCrLf & "       ,IdProgettoRendiconto"
            sql = sql & vbCrLf & "       ,idSedeAmm"
            sql = sql & vbCrLf & "       ,IdSedeCompetenza"
            sql = sql & vbCrLf & "       ,IdValuta"
            sql = sql & vbCrLf & "       ,NrPr"
            sql = sql & vbCrLf & "       ,NrRes"
            sql = sql & vbCrLf & "       ,Ref_Nr"
            sql = sql & vbCrLf & "       ,Quantita"
            sql = sql & vbCrLf & "       ,Spunta"
            sql = sql & vbCrLf & " HAVING (NOT (SUM(EuroDepositi - EuroPrelievi) = 0)) "
            sql = sql & vbCrLf & " OR  (NOT (SUM(ImportoDepositi - ImportoPrelievi) = 0))"
            cn.Execute(sql)

            ' Inserts the Ordine 9 lines the same way, but here the description truncated to 60
            ' characters is kept and grouped on. Rows that differ only in their first 60
            ' characters therefore stay as separate ledger rows, while rows sharing them are
            ' merged.
            sql = " INSERT INTO partitadoppia"
            sql = sql & vbCrLf & "            (NumeroTransazione"
            sql = sql & vbCrLf & "            ,IdSede"
            sql = sql & vbCrLf & "            ,Badge"
            sql = sql & vbCrLf & "            ,Correzione"
            sql = sql & vbCrLf & "            ,DataFattura"
            sql = sql & vbCrLf & "            ,DataReport"
            sql = sql & vbCrLf & "            ,DataTransazione"
            sql = sql & vbCrLf & "            ,Definito"
            sql = sql & vbCrLf & "            ,Description"
            sql = sql & vbCrLf & "            ,EuroDepositi"
            sql = sql & vbCrLf & "            ,EuroPrelievi"
            sql = sql & vbCrLf & "            ,IDContatto"
            sql = sql & vbCrLf & "            ,IDConto"
            sql = sql & vbCrLf & "            ,idgruppo"
            sql = sql & vbCrLf & "            ,idPagamento"
            sql = sql & vbCrLf & "            ,IdProgetto"
            sql = sql & vbCrLf & "            ,idprogettorendiconto"
            sql = sql & vbCrLf & "            ,IdSedeAmm"
            sql = sql & vbCrLf & "            ,IdSedeCompetenza"
            sql = sql & vbCrLf & "            ,IdValuta"
            sql = sql & vbCrLf & "            ,ImportoDepositi"
            sql = sql & vbCrLf & "            ,ImportoPrelievi"
            sql = sql & vbCrLf & "            ,NrPr"
            sql = sql & vbCrLf & "            ,NrRes"
            sql = sql & vbCrLf & "            ,Quantita"
            sql = sql & vbCrLf & "            ,Ref_Nr"
            sql = sql & vbCrLf & "            ,Spunta"
            sql = sql & vbCrLf & "            )"

            sql = sql & vbCrLf & " SELECT"
            sql = sql & vbCrLf & " NumeroTransazione"
            sql = sql & vbCrLf & "       ,IdSede"
            sql = sql & vbCrLf & "       ,Badge"
            sql = sql & vbCrLf & "       ,Correzione"
            sql = sql & vbCrLf & "       ,DataFattura"
            sql = sql & vbCrLf & "       ,DataReport"
            sql = sql & vbCrLf & "       ,DataTransazione"
            sql = sql & vbCrLf & "       ,Definito"
            sql = sql & vbCrLf & "       , Left(Description,60)"
            sql = sql & vbCrLf & "       ,SUM(EuroDepositi- EuroPrelievi)"
            sql = sql & vbCrLf & "       ,0"
            sql = sql & vbCrLf & "       ,IDContatto"
            sql = sql & vbCrLf & "       ,IDConto"
            sql = sql & vbCrLf & "       ,idGruppo"
            sql = sql & vbCrLf & "       ,idPagamento"
            sql = sql & vbCrLf & "       ,IdProgetto"
            sql = sql & vbCrLf & "       ,IdProgettoRendiconto"
            sql = sql & vbCrLf & "       ,idSedeAmm"
            sql = sql & vbCrLf & "       ,IdSedeCompetenza"
            sql = sql & vbCrLf & "       ,IdValuta"
            sql = sql & vbCrLf & "       ,Sum(ImportoDepositi-ImportoPrelievi)"
            sql = sql & vbCrLf & "       ,0"
            sql = sql & vbCrLf & "       ,NrPr"
            sql = sql & vbCrLf & "       ,NrRes"
            sql = sql & vbCrLf & "       ,Quantita"
            sql = sql & vbCrLf & "       ,Ref_Nr"
            sql = sql & vbCrLf & "       ,Spunta"

            sql = sql & vbCrLf & " FROM"
            sql = sql & vbCrLf & " TempLggBusta" & NomePc
            sql = sql & vbCrLf & " WHERE  (Ordine = 9)"
            sql = sql & vbCrLf & " GROUP BY "
            sql = sql & vbCrLf & " NumeroTransazione"
            sql = sql & vbCrLf & "       ,IdSede"
            sql = sql & vbCrLf & "       ,Badge"
            sql = sql & vbCrLf & "       ,Correzione"
            sql = sql & vbCrLf & "       ,DataFattura"
            sql = sql & vbCrLf & "       ,DataReport"
            sql = sql & vbCrLf & "       ,DataTransazione"
            sql = sql & vbCrLf & "       ,Definito"
            sql = sql & vbCrLf & "       ,Left(Description,60)"
            sql = sql & vbCrLf & "       ,IDContatto"
            sql = sql & vbCrLf & "       ,IDConto"
            sql = sql & vbCrLf & "       ,idGruppo"
            sql = sql & vbCrLf & "       ,idPagamento"
            sql = sql & vbCrLf & "       ,IdProgetto"
            sql = sql & vbCrLf & "       ,IdProgettoRendiconto"
            sql = sql & vbCrLf & "       ,idSedeAmm"
            sql = sql & vbCrLf & "       ,IdSedeCompetenza"
            sql = sql & vbCrLf & "       ,IdValuta"
            sql = sql & vbCrLf & "       ,NrPr"
            sql = sql & vbCrLf & "       ,NrRes"
            sql = sql & vbCrLf & "       ,Ref_Nr"
            sql = sql & vbCrLf & "       ,Quantita"
            sql = sql & vbCrLf & "       ,Spunta"

            sql = sql & vbCrLf & " HAVING (NOT (SUM(EuroDepositi - EuroPrelievi) = 0)) "
            sql = sql & vbCrLf & " OR  (NOT (SUM(ImportoDepositi - ImportoPrelievi) = 0))"
            cn.Execute(sql)

            ' Both inserts put each net into the deposit columns, so here a negative net becomes a
            ' withdrawal; a deposit of -70 becomes a withdrawal of 70 and a deposit of 0. Each
            ' withdrawal column is assigned before its deposit column is zeroed, so the result is
            ' the same whether the engine reads old values or applies the assignments left to
            ' right. Only ImportoDepositi is tested, and the update is limited to this transaction
            ' and site.
            sql = "Update Partitadoppia set EuroPrelievi=Eurodepositi*-1, Eurodepositi=0,ImportoPrelievi=ImportoDepositi*-1, ImportoDepositi=0"
            sql = sql & vbCrLf & " WHERE NumeroTransazione= " & F
            sql = sql & vbCrLf & " AND IdSede=" & CStr(Id_SedeGlobale)
            sql = sql & vbCrLf & " AND ImportoDepositi<0"
            cn.Execute(sql)

            ' Once the ledger rows exist, a failure in the follow-up updates is shown and logged
            ' and the next step still runs, so the posting is not abandoned.
            On Error GoTo Risposta

            ' Each of these follow-up updates works on the rows just written, found by
            ' registration number and site.
            P_AggiornaLoco(F, Id_SedeGlobale)

            P_AggiornaNrPr(F, Id_SedeGlobale)

            Call AggiornaScadenziari(F, Id_SedeGlobale, False)
            Call GestionecambiProgetto.CheckDifferenceNTransazione(F, Id_SedeGlobale)
            Call GestionecambiProgetto.CheckDifferenceReportNTransazione(F, Id_SedeGlobale)


            Me.Cursor = System.Windows.Forms.Cursors.Default
            BP24BNrMov.Text = CStr(F)

ScriviInBustepaga:
            ' Copies every temp row into BustePaga2024 without grouping, so rows with zero amounts
            ' and the separate Ordine 9 detail are kept too. Descriptions are cut to 60
            ' characters, and Seleziona, Acconti and Pagamento are always written as 0.
            sql = " INSERT INTO BustePaga2024"

            sql = sql & vbCrLf & "             (NumeroTransazione"
            sql = sql & vbCrLf & "             ,IdSede"

            sql = sql & vbCrLf & "             ,IdProg"
            sql = sql & vbCrLf & "             ,IdTipoR"
            sql = sql & vbCrLf & "             ,IdStato"
            sql = sql & vbCrLf & "             ,Ordine"

            sql = sql & vbCrLf & "             ,DataTransazione"
            sql = sql & vbCrLf & "             ,DataReport"
            sql = sql & vbCrLf & "             ,DataFattura"
            sql = sql & vbCrLf & "             ,IDConto"
            sql = sql & vbCrLf & "             ,IDContoCp"
            sql = sql & vbCrLf & "             ,IdProgetto"
            sql = sql & vbCrLf & "             ,IDContatto"
            sql = sql & vbCrLf & "             ,IdProgettoRendiconto"
            sql = sql & vbCrLf & "             ,Badge"
            sql = sql & vbCrLf & "             ,IdValuta"
            sql = sql & vbCrLf & "             ,idGruppo"
            sql = sql & vbCrLf & "             ,IdSedeCompetenza"
            sql = sql & vbCrLf & "             ,idSedeAmm"
            sql = sql & vbCrLf & "             ,idPagamento"

            sql = sql & vbCrLf & "             ,Description"
            sql = sql & vbCrLf & "             ,Ref_Nr"

            sql = sql & vbCrLf & "             ,ImportoDepositi"
            sql = sql & vbCrLf & "             ,ImportoPrelievi"
            sql = sql & vbCrLf & "             ,EuroDepositi"
            sql = sql & vbCrLf & "             ,EuroPrelievi"
            sql = sql & vbCrLf & "             ,PercOneri"
            sql = sql & vbCrLf & "             ,Dare"
            sql = sql & vbCrLf & "             ,Avere"
            sql = sql & vbCrLf & "             ,Differenza"
            sql = sql & vbCrLf & "             ,TassoCambio"
            sql = sql & vbCrLf & "             ,Spunta"
            sql = sql & vbCrLf & "             ,Correzione"
            sql = sql & vbCrLf & "             ,Definito"
            sql = sql & vbCrLf & "             ,QuotaOng"
            sql = sql & vbCrLf & "             ,NrRes"
            sql = sql & vbCrLf & "             ,Quantita"
            sql = sql & vbCrLf & "             ,Prezzo"
            sql = sql & vbCrLf & "             , Seleziona "
            sql = sql & vbCrLf & "             , Acconti  "
            sql = sql & vbCrLf & "             , Pagamento "
            sql = sql & vbCrLf & "             ,NrPr)"

            sql = sql & vbCrLf & "  SELECT "
            sql = sql & vbCrLf & "        NumeroTransazione"
            sql = sql & vbCrLf & "        ,IdSede"

            sql = sql & vbCrLf & "        ,IdProg"
            sql = sql & vbCrLf & "        ,IdTipoR"
            sql = sql & vbCrLf & "        ,IdStato"
            sql = sql & vbCrLf & "        ,Ordine"

            sql = sql & vbCrLf & "        ,DataTransazione"
            sql = sql & vbCrLf & "        ,DataReport"
            sql = sql & vbCrLf & "        ,DataFattura"
            sql = sql & vbCrLf & "        ,IDConto"
            sql = sql & vbCrLf & "        ,IDContoCp"
            sql = sql & vbCrLf & "        ,IdProgetto"
            sql = sql & vbCrLf & "        ,IDContatto"
            sql = sql & vbCrLf & "        ,IdProgettoRendiconto"
            sql = sql & vbCrLf & "        ,Badge"
            sql = sql & vbCrLf & "        ,IdValuta"
            sql = sql & vbCrLf & "        ,idGruppo"
            sql = sql & vbCrLf & "        ,IdSedeCompetenza"
            sql = sql & vbCrLf & "        ,idSedeAmm"
            sql = sql & vbCrLf & "        ,idPagamento"

            sql = sql & vbCrLf & "        ,Left(Description,60)"
            sql = sql & vbCrLf & "        ,Ref_Nr"

            sql = sql & vbCrLf & "        ,ImportoDepositi"
            sql = sql & vbCrLf & "        ,ImportoPrelievi"
            sql = sql & vbCrLf & "        ,EuroDepositi"
            sql = sql & vbCrLf & "        ,EuroPrelievi"
            sql = sql & vbCrLf & "        ,PercOneri"
            sql = sql & vbCrLf & "        ,Dare"
            sql = sql & vbCrLf & "        ,Avere"
            sql = sql & vbCrLf & "        ,Differenza"
            sql = sql & vbCrLf & "        ,TassoCambio"
            sql = sql & vbCrLf & "        ,Spunta"
            sql = sql & vbCrLf & "        ,Correzione"
            sql = sql & vbCrLf & "        ,Definito"
            sql = sql & vbCrLf & "        ,QuotaOng"
            sql = sql & vbCrLf & "        ,NrRes"
            sql = sql & vbCrLf & "        ,Quantita"
            sql = sql & vbCrLf & "        ,Prezzo"
            sql = sql & vbCrLf & "        , 0 "
            sql = sql & vbCrLf & "        , 0 "
            sql = sql & vbCrLf & "        , 0 "
            sql = sql & vbCrLf & "        ,NrPr"
            sql = sql & vbCrLf & "    FROM"
            sql = sql & vbCrLf & "  TempLggBusta" & NomePc
            sql = sql & vbCrLf & "  ORDER BY"
            sql = sql & vbCrLf & "        Ordine"
            sql = sql & vbCrLf & "        ,IdTipoR"
            sql = sql & vbCrLf & "        ,IdProg"
            On Error GoTo Risposta
            cn.Execute(sql)

            ' The amount field is reset with a comma decimal literal once the slip has been
            ' stored.
            BP24Dare.Text = "0,00"

        End If

' Reached by falling through from either branch and by Interrompi, so the reset below runs whether
' the posting succeeded, was skipped or was abandoned.
NoRisposta:
        Me.Cursor = System.Windows.Forms.Cursors.Default

        ' When nothing was posted, BP24BNrMov still holds whatever number it had before, and that
        ' number is passed on here.
        If Not IsNothing.IsNt(BP24BNrMov.Text) Then
            Controlla_correzione_Buste.Sede_PassaggioRipartita = Id_SedeGlobale
            Controlla_correzione_Buste.N_transizioneRipartita = CDbl(BP24BNrMov.Text)
        End If
        ' The button caption is built from the number shown before BP24Azzera runs, so it keeps
        ' the last registration number.
        BP24Button3.Text = "Ripartisci " & BP24BNrMov.Text
        BP24Azzera()
        BP24_InizializzaBusta()
        BP24Ridimensiona()
        ' Deletes every partitadoppia row with no transaction date, report date or number, not
        ' only rows from this posting, and runs on every path that reaches NoRisposta.
        sql = "Delete from Partitadoppia where datatransazione Is NULL Or datareport Is null Or numerotransazione Is null"
        cn.Execute(sql)


        ' Keeps normal flow from falling into the handlers below.
        Exit Sub
' Resume Next continues at the statement after the one that failed, so under this handler a
' failing step is reported but later steps still run.
Risposta:
        MsgBox(Err.Description)
        Call SalvaInTxtComando(sql)
        Resume Next
        Resume NoRisposta
Interrompi:
        ' The posting stops here; the message and the last built SQL text are logged and the form
        ' is reset.
        MsgBox(Err.Description)
        ' sql holds the last statement built in this handler, which is not the failing one when
        ' the error came from a called method such as BP24Ripartisci.
        Call SalvaInTxtComando(sql)
        ' Setting Risposta before resuming means an error during the reset at NoRisposta is
        ' reported and skipped instead of coming back here.
        On Error GoTo Risposta
        Resume NoRisposta

    End Sub
#End Region

End Class
