' Carries closing balances forward into a new accounting period. It first stores the definitive
' date, then reads each balance row from the temporary chiusura table that has a counter-account.
' For each such row it writes a balanced pair of entries into partitadoppia, dated one day after
' the balance. Both entries of a pair share one series number, and the first and last numbers used
' in the run are passed to P_AggiornaLocoSerie at the end. rrcd0 is reused: it is opened on
' contatorepd first, then on the source rows.
Imports ADODB
Partial Friend Class ChiusuraBilancio
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Depends on the form's shared recordsets rrcd0 and rrcd4 and on the connections cn and
    ''' cn_temp. It stops before touching any table when DataDefinitiva does not hold a valid date.
    ''' </summary>
    Private Sub Aggiorna_Lgg_Oneri()
        Dim Maxserie As Double
        If Not IsDate(Me.DataDefinitiva.Text) Then
            MsgBox(S_WrongDate)
            Me.DataDefinitiva.Focus()
            Exit Sub
        End If

        ' contatorepd keeps the date in its first row. An empty table gets a new row, so the date
        ' is stored even when no balances follow.
        rrcd0.Open("contatorepd", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        With rrcd0
            If .EOF Then
                .AddNew()
            Else
                .MoveFirst()
            End If
            .Fields("Iddate").Value = CDate(DataDefinitiva.Text)
            .Update()
            .Close()
        End With

        ProgressBar1.Visible = True
        ProgressBar2.Visible = True

        Apri_SCTemp()

        ' Only balances with a counter-account in IDC_Partita_magazzino are carried forward,
        ' because each needs a mirrored entry on that account.
        TblInput = "select * from chiusura where IDC_Partita_magazzino   >0"
        rrcd0.Open(TblInput, cn_temp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' With no rows, the date is already saved but no entry is written and no completion
        ' message is shown.
        If rrcd0.EOF Then

            rrcd0.Close()
            Exit Sub
        End If
        ProgressBar1.Value = 0

        Passo_attuale1 = 0
        ' The cursor moves to the last row so RecordCount covers every row; MoveFirst below
        ' returns to the start.
        rrcd0.MoveLast()
        Passi1 = rrcd0.RecordCount
        ' Passi1 is the progress step per row. For example, with Maximum 100 and 4 rows the step
        ' is 25 and the bar starts at 25. A single row starts the bar at half.
        If Passi1 = 1 Then
            ProgressBar1.Value = CInt(ProgressBar1.Maximum / 2)
            Passi1 = ProgressBar1.Maximum

        Else
            ProgressBar1.Value = CInt(ProgressBar1.Maximum / Passi1)
            Passi1 = ProgressBar1.Maximum / Passi1
        End If
        ' The filter on idtransazione 0 opens partitadoppia only so rows can be appended through
        ' AddNew.
        TblOutput = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rrcd0.MoveFirst()

        Do While Not rrcd0.EOF
            ' A row is skipped only when both importo and Euro are zero or non-numeric. For
            ' example, importo 0 with Euro 0 is skipped, while importo 0 with Euro 5 is kept.
            If (Not IsNumeric(rrcd0.Fields("importo").Value) OrElse rrcd0.Fields("importo").Value = 0) And (Not IsNumeric(rrcd0.Fields("Euro").Value) OrElse rrcd0.Fields("Euro").Value = 0) Then
                GoTo Prossimo
            End If
            ' Each kept row takes a new Maxserie shared by both entries of its pair. NrInizio
            ' keeps the first number of the run and NrFine the latest.
            AggiornaProgressivoPrimaNotaserie(Maxserie)
            If IsNt(NrInizio) Then NrInizio = Maxserie
            NrInizioC = NrInizio
            NrFine = Maxserie
            Contatore.Text = Maxserie
            Contatore.Refresh()
            ' Up to the second Update, an error discards both entries of the pair and stops the run.
            cn.BeginTrans()
            On Error GoTo ErrorHandler
            'riporto i dati del partitario
            rrcd4.AddNew()
            rrcd4.Fields("idconto").Value = rrcd0.Fields("idconto").Value
            rrcd4.Fields("IdGruppo").Value = Conto_collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("idprogetto").Value = Progetto_collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("idprogettorendiconto").Value = rrcd4.Fields("idprogetto").Value
            C_SedeCompetenza = Sede_Progetto(rrcd4.Fields("idprogettorendiconto").Value)

            rrcd4.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
            rrcd4.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
            ' DateSerial rolls an overflowing day forward, so a balance on the last day of a month
            ' reopens on the first day of the next month.
            rrcd4.Fields("dataTransazione").Value = DateSerial(Year(rrcd0.Fields("dataTransazione").Value), Month(rrcd0.Fields("dataTransazione").Value), Day(rrcd0.Fields("dataTransazione").Value) + 1)
            rrcd4.Fields("DataReport").Value = rrcd4.Fields("dataTransazione").Value
            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = Maxserie
            rrcd4.Fields("Ref_Nr").Value = ""
            rrcd4.Fields("Description").Value = "Riapertura periodo contabile"
            rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
            rrcd4.Fields("Correzione").Value = -1
            rrcd4.Fields("Spunta").Value = -1
            rrcd4.Fields("Definito").Value = -1

            ' A positive Euro, or a zero Euro with a positive importo, goes to the deposit columns
            ' of the account entry.
            If rrcd0.Fields("Euro").Value > 0 OrElse (rrcd0.Fields("Euro").Value = 0 AndAlso rrcd0.Fields("importo").Value > 0) Then
                rrcd4.Fields("importodepositi").Value = rrcd0.Fields("importo").Value
                rrcd4.Fields("importoprelievi").Value = 0
                rrcd4.Fields("eurodepositi").Value = rrcd0.Fields("Euro").Value
                rrcd4.Fields("europrelievi").Value = 0
            End If

            ' DValuta uses its own sign test, independent of Euro and importo.
            If rrcd0.Fields("DValuta").Value > 0 Then
                rrcd4.Fields("DValuta").Value = rrcd0.Fields("DValuta").Value
                rrcd4.Fields("AValuta").Value = 0

            End If

            ' A negative balance goes to the withdrawal columns with its sign flipped, so both
            ' columns always hold positive figures. For example, Euro -250 becomes europrelievi
            ' 250. A zero Euro follows the sign of importo.
            If rrcd0.Fields("Euro").Value < 0 OrElse (rrcd0.Fields("Euro").Value = 0 AndAlso rrcd0.Fields("importo").Value < 0) Then
                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = rrcd0.Fields("importo").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("europrelievi").Value = rrcd0.Fields("Euro").Value * -1
            End If

            If rrcd0.Fields("DValuta").Value < 0 Then
                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = rrcd0.Fields("DValuta").Value * -1
            End If

            If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                rrcd4.Fields("Badge").Value = rrcd0.Fields("Badge").Value
            End If


            ' For this currency the local columns are overwritten with the euro figures, after the
            ' sign has been chosen above.
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If


            ' The report amounts multiply by the rate, and TassoCambio stores its inverse. For
            ' example, rate 2 on deposits of 100 gives Darerendiconto 200 and TassoCambio 0.5.
            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
            rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
            rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

            rrcd4.Update()
            'riporto i dati del partitario negativi
            rrcd4.AddNew()
            ' The second entry posts the same amounts to the counter-account on the opposite side,
            ' so the pair balances: a deposit above becomes a withdrawal here.
            rrcd4.Fields("idconto").Value = rrcd0.Fields("IDC_Partita_magazzino").Value
            rrcd4.Fields("IdGruppo").Value = Conto_collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("idprogetto").Value = Progetto_collegato(rrcd4.Fields("idconto").Value)
            ' This entry takes its report project from the source row, while the first entry took
            ' it from the project linked to its account.
            rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
            C_SedeCompetenza = Sede_Progetto(rrcd4.Fields("idprogettorendiconto").Value)

            rrcd4.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
            rrcd4.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
            rrcd4.Fields("dataTransazione").Value = DateSerial(Year(rrcd0.Fields("dataTransazione").Value), Month(rrcd0.Fields("dataTransazione").Value), Day(rrcd0.Fields("dataTransazione").Value) + 1)
            rrcd4.Fields("DataReport").Value = rrcd4.Fields("dataTransazione").Value
            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = Maxserie
            rrcd4.Fields("Ref_Nr").Value = ""
            rrcd4.Fields("Description").Value = "Riapertura periodo contabile"
            rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value


            If rrcd0.Fields("Euro").Value > 0 OrElse (rrcd0.Fields("Euro").Value = 0 AndAlso rrcd0.Fields("importo").Value > 0) Then
                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = rrcd0.Fields("importo").Value
                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("europrelievi").Value = rrcd0.Fields("Euro").Value
            End If

            If rrcd0.Fields("DValuta").Value > 0 Then
                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = rrcd0.Fields("DValuta").Value

            End If

            ' Signs are flipped just as in the first entry. For example, Euro -250 becomes
            ' eurodepositi 250 here, against europrelievi 250 above.
            If rrcd0.Fields("Euro").Value < 0 OrElse (rrcd0.Fields("Euro").Value = 0 AndAlso rrcd0.Fields("importo").Value < 0) Then
                rrcd4.Fields("importodepositi").Value = rrcd0.Fields("importo").Value * -1
                rrcd4.Fields("importoprelievi").Value = 0
                rrcd4.Fields("eurodepositi").Value = rrcd0.Fields("Euro").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If

            If rrcd0.Fields("DValuta").Value < 0 Then
                rrcd4.Fields("DValuta").Value = rrcd0.Fields("DValuta").Value * -1
                rrcd4.Fields("AValuta").Value = 0
            End If

            rrcd4.Fields("Correzione").Value = -1
            rrcd4.Fields("Spunta").Value = -1
            rrcd4.Fields("Definito").Value = -1

            If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                rrcd4.Fields("Badge").Value = rrcd0.Fields("Badge").Value
            End If


            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If

            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
            rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
            rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

            rrcd4.Update()
            ' The pair is committed only after both Updates succeed, so partitadoppia never holds
            ' half a pair from this loop.
            cn.CommitTrans()
            ' Error trapping is switched off again, so failures in the progress update or in the
            ' next row's skip test do not reach ErrorHandler and its rollback.
            On Error GoTo 0

Prossimo:
            ' The bar is clamped at Maximum. With step 25, the fourth row reaches 100, fails the
            ' test and sets Maximum directly.
            If Passo_attuale1 + Passi1 < ProgressBar1.Maximum Then
                Passo_attuale1 += Passi1
                ProgressBar1.Value = CInt(Passo_attuale1)
            Else
                ProgressBar1.Value = ProgressBar1.Maximum
            End If
            rrcd0.MoveNext()

        Loop

        Close_rrcd()


        ' The range runs from the first to the last series number taken in this run, for the
        ' current site.
        P_AggiornaLocoSerie(NrInizio, NrFine, Id_SedeGlobale)

        MsgBox(S_Done)
        Exit Sub

ErrorHandler:

        MsgBox(Err.Description)
        ' A failure between AddNew and Update leaves a pending row, which is cancelled before the
        ' transaction is rolled back.
        If rrcd4.EditMode <> EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
        cn.RollbackTrans()
        Close_rrcd()
    End Sub
End Class
