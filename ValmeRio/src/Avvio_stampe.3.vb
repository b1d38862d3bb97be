' Runs a form's print and report buttons: most buttons open a named report through AccessReport on
' Percorso_db, some open other forms, and a few first fill a temporary table that their report
' then reads. CaricaBusteStampa asks whether to reload, reads a year, and sets null amounts in the
' pay envelope tables to zero. It then copies each envelope head joined with its detail rows for
' that year into tmpStampaBusteProgetti. Two recordset passes follow: the first reverses the sign
' of Credito rows, and the second converts the amounts of rows with idValuta above 1001. Command38
' fills tmpStampaBuste the same way for outstanding balances. Command40 and Command41 always call
' CaricaBusteStampa before their report.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class Avvio_stampe
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds tmpStampaBusteProgetti for one year and leaves it filled for the cost reports
    ''' opened by Command40 and Command41. It uses the shared rrcd1 recordset and connection cn, and
    ''' the shared sql and AnnoPrev values.
    ''' </summary>
    Private Sub CaricaBusteStampa()
        'Creazione dati per stampa rimborsi per progetto
        'STAMPA BUSTE PROGETTI
        'DA LOGIN

        '16/02/2011

        ITA = "Vuoi ricaricare i valori per la stampa?" & vbCrLf & "Se lo hai appena fatto non è necessario ripetere l'elaborazione!!!!!"
        ENG = "Would you like reset records for the print? " & vbCrLf & "If you had done just now, you don't need!!"
        ESP = "Te gustaría importación para la impresión? " & vbCrLf & "Si hubieras hecho hace un momento, no es necesario !!"
        POR = "Você gustaria redefinir registros para a impressão? " & vbCrLf & "Se você tivesse feito apenas agora, você não precisa !!"
        FRA = "Voulez-vous réinitialisation des enregistrements pour l'impression? " & vbCrLf & "Si vous aviez fait tout à l'heure, vous ne devez pas !!"


        ' No is the default button, so pressing Enter returns at once and leaves
        ' tmpStampaBusteProgetti exactly as the last load left it.
        If MsgBox(S_Ask, vbQuestion + vbYesNo + vbDefaultButton2) = vbNo Then Exit Sub

' Target of the retry jumps below: the year prompt repeats until the entry passes both checks.
ric:
        AnnoPrev = Year(Now)
        ' AnnoPrev already holds the current year, so if the InputBox result can't be assigned,
        ' control jumps to uscita and that year is used.
        On Error GoTo uscita
        AnnoPrev = InputBox("AnnoPrev :", "Anno Prev da elaborare", Year(Now))
        ' From here on, a failing statement stops the routine and the error goes to the caller.
        On Error GoTo 0
        ' An entry that IsNt rejects, or one that is not numeric, sends the user back to the
        ' prompt instead of building a query with it.
        If IsNt(AnnoPrev) Then
            GoTo ric
        Else
            If Not IsNumeric(AnnoPrev) Then
                GoTo ric
            End If
        End If
' Reached both by normal flow and by the error jump above, so everything from here runs in either
' case.
uscita:

        ' Emptied first so that rows from an earlier run or another year never mix with the ones
        ' inserted below.
        EseguiSqlComm("delete from tmpStampaBusteProgetti")

        ' In SQL any NULL operand makes a sum or difference NULL. These updates turn NULL into 0
        ' so the net amounts and the charges total in the INSERT below always come out as numbers.
        EseguiSqlComm(" update bustedettaglio set EuroDepositi=0 where EuroDepositi is null")
        EseguiSqlComm(" update bustedettaglio set EuroPrelievi=0 where EuroPrelievi is null")
        EseguiSqlComm(" update bustedettaglio set ImportoDepositi=0 where ImportoDepositi is null")
        EseguiSqlComm(" update bustedettaglio set ImportoPrelievi=0 where ImportoPrelievi is null")

        EseguiSqlComm(" update bustetesta set NettoInBusta = 0 where NettoInBusta is null ")
        EseguiSqlComm(" update bustetesta set InpsDipendente= 0 where InpsDipendente is null")
        EseguiSqlComm(" update bustetesta set InailDipendente = 0 where InailDipendente is null")
        EseguiSqlComm(" update bustetesta set InpsDatore = 0 where InpsDatore is null")
        EseguiSqlComm(" update bustetesta set InailDatore = 0 where InailDatore is null")
        EseguiSqlComm(" update bustetesta set AltreTrattenute = 0 where AltreTrattenute is null")

        ' Every one of these Oneri and OneriOng columns is an operand of the charges total built
        ' below, so each must be non-null.
        EseguiSqlComm(" update bustetesta set Oneri0 = 0 where Oneri0 is null")
        EseguiSqlComm(" update bustetesta set OneriOng0 = 0 where OneriOng0 is null")
        EseguiSqlComm(" update bustetesta set Oneri1 = 0 where Oneri1 is null")
        EseguiSqlComm(" update bustetesta set OneriOng1 = 0 where OneriOng1 is null")
        EseguiSqlComm(" update bustetesta set Oneri2 = 0 where Oneri2 is null")
        EseguiSqlComm(" update bustetesta set OneriOng2 = 0 where OneriOng2 is null")
        EseguiSqlComm(" update bustetesta set Oneri3 = 0 where Oneri3 is null")
        EseguiSqlComm(" update bustetesta set OneriOng3 = 0 where OneriOng3 is null")
        EseguiSqlComm(" update bustetesta set Oneri4 = 0 where Oneri4 is null")
        EseguiSqlComm(" update bustetesta set OneriOng4 = 0 where OneriOng4 is null")
        EseguiSqlComm(" update bustetesta set IrpefNetta= 0 where IrpefNetta is null")
        EseguiSqlComm(" update bustetesta set AddRegionale = 0 where AddRegionale is null")
        EseguiSqlComm(" update bustetesta set AddComunale = 0 where AddComunale is null")


        EseguiSqlComm(" update BustePagaIrpef set ImportoDare= 0 where ImportoDare is null")
        EseguiSqlComm(" update BustePagaIrpef set ImportoAvere= 0 where ImportoAvere is null")


        EseguiSqlComm(" update BusteTestaPagamento set ImportoPrelievi = 0 where ImportoPrelievi is null")
        EseguiSqlComm(" update BusteTestaPagamento set EuroPrelievi = 0 where EuroPrelievi is null")

        ' INSERT ... SELECT pairs columns by position, not by alias. The computed Oneri goes into
        ' OneriProgetto, DettaglioValProgetto into CostoValProgetto and DettaglioProgetto into
        ' CostoEuroProgetto. Both lists must stay the same length (21) and in the same order.
        sql = "INSERT INTO tmpStampaBusteProgetti ( "
        sql = sql & vbCrLf & " BusteDettaglio_IdBusta, "
        sql = sql & vbCrLf & " IDContatto,"
        sql = sql & vbCrLf & " Debito_Credito, "
        sql = sql & vbCrLf & " DataBusta, "
        sql = sql & vbCrLf & " DataReport, "   '13 02_2011
        sql = sql & vbCrLf & " DataPagamento, "
        sql = sql & vbCrLf & " IdSede, "
        sql = sql & vbCrLf & " IdSedeAmm, "
        sql = sql & vbCrLf & " IdValuta, "
        sql = sql & vbCrLf & " NumeroTransazione,IdSedeLocale,"

        'Stampare Oneri in Euro in maniera giusta

        sql = sql & vbCrLf & " InpsDipendente, "
        sql = sql & vbCrLf & " NettoInBusta,"
        sql = sql & vbCrLf & " OneriProgetto,"
        sql = sql & vbCrLf & " CostoValProgetto,"
        sql = sql & vbCrLf & " CostoEuroProgetto,"

        sql = sql & vbCrLf & " BusteTesta_IdBusta, "
        sql = sql & vbCrLf & " IdProgetto,"
        sql = sql & vbCrLf & " IDConto, "
        sql = sql & vbCrLf & " Description, "
        sql = sql & vbCrLf & " PercentualeProgetto )"


        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & " BusteDettaglio.Id AS BusteDettaglio_IdBusta,"
        sql = sql & vbCrLf & " BusteTesta.IDContatto, "
        sql = sql & vbCrLf & " BusteTesta.Debito_Credito, "
        sql = sql & vbCrLf & " BusteTesta.DataBusta, "
        sql = sql & vbCrLf & " bustetesta.DataReport,"
        sql = sql & vbCrLf & " BusteTesta.DataPagamento, "
        sql = sql & vbCrLf & " BusteTesta.IdSede, "
        sql = sql & vbCrLf & " BusteTesta.IdSedeAmm, "
        sql = sql & vbCrLf & " BusteTesta.IdValuta,"
        sql = sql & vbCrLf & " BusteTesta.NumeroTransazione, BusteTesta.IdSedeLocale,"


        sql = sql & vbCrLf & " BusteTesta.InpsDipendente,"
        'stampare anche pagamento acconti in data  8.5.2017

        sql = sql & vbCrLf & " bustetesta.NettoInBusta  AS NettoInBusta,"
        ' Charges total for the head row. For example, InpsDipendente 100, InpsDatore 300,
        ' IrpefNetta 150 and everything else 0 give Oneri = 550.
        sql = sql & vbCrLf & " bustetesta.InpsDipendente + bustetesta.InailDipendente + bustetesta.InpsDatore + bustetesta.InailDatore+bustetesta.AltreTrattenute + bustetesta.Oneri0"
        sql = sql & vbCrLf & " + bustetesta.OneriOng0 + bustetesta.Oneri1 + bustetesta.OneriOng1 + bustetesta.Oneri2 + bustetesta.OneriOng2 + bustetesta.Oneri3 + bustetesta.OneriOng3"
        sql = sql & vbCrLf & " + bustetesta.Oneri4 + bustetesta.OneriOng4 + bustetesta.IrpefNetta AS Oneri,"

        ' Net detail amounts. For example, 800 deposited and 300 withdrawn give 500 in currency.
        ' The euro pair on the next line works the same way.
        sql = sql & vbCrLf & " BusteDettaglio.ImportoDepositi -BusteDettaglio.ImportoPrelievi as  DettaglioValProgetto,"
        sql = sql & vbCrLf & " BusteDettaglio.EuroDepositi -BusteDettaglio.EuroPrelievi as  DettaglioProgetto,"
        sql = sql & vbCrLf & " BusteTesta.IdBusta AS BusteTesta_IdBusta, "
        sql = sql & vbCrLf & " BusteDettaglio.IdProgetto,"
        sql = sql & vbCrLf & " BusteDettaglio.IDConto , "
        sql = sql & vbCrLf & " BusteDettaglio.Description, "
        sql = sql & vbCrLf & " BusteDettaglio.PercentualeProgetto"
        sql = sql & vbCrLf & " FROM BusteTesta "
        ' The inner join gives one row per detail line. Heads with no detail are left out. Head
        ' figures such as NettoInBusta and the charges total repeat on each detail row of the same
        ' envelope.
        sql = sql & vbCrLf & " INNER JOIN BusteDettaglio ON BusteTesta.IdBusta = BusteDettaglio.IdBusta"
        ' The year is concatenated into the text. With AnnoPrev 2011 the filter reads
        ' year(BusteTesta. dataReport) = 2011. Heads with a null DataReport never match.
        sql = sql & vbCrLf & " where year(BusteTesta. dataReport) = " & AnnoPrev  '13.02 2011

        EseguiSqlComm(sql)

        EseguiSqlComm("update bustetesta set inpsdatore =0 where inpsdatore is null")
        EseguiSqlComm("update bustetesta set inaildatore =0 where inaildatore is null")

        ProgressBar1.Visible = True
        ' First pass: only rows marked Credito, whose project costs are stored with the opposite
        ' sign.
        sql = "select * from tmpStampaBusteProgetti where tmpStampaBusteProgetti.Debito_Credito = 'Credito'"

        ' A keyset cursor with pessimistic locking lets each row be changed and written back while
        ' the loop walks the set.
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then

        Else
            rrcd1.MoveFirst()
            Do While Not rrcd1.EOF

                'SALVARE SEGNO
                rrcd1!CostoValProgetto = rrcd1!CostoValProgetto * -1
                ' For example, 500 becomes -500. The table is rebuilt on every run, so each row is
                ' flipped once per load. These signed amounts are also the input to the conversion
                ' pass.
                rrcd1!CostoEuroProgetto = rrcd1!CostoEuroProgetto * -1
                Cn_rrcd1Update(rrcd1)

                rrcd1.MoveNext()
            Loop

        End If

        Close_rrcd()

        With rrcd1
            ' Second pass: only rows with idValuta above 1001 and a non-null NettoInBusta are
            ' converted. All other rows keep the amounts inserted above.
            .Open(" select * from tmpStampaBusteProgetti where idValuta > 1001 and not NettoInBusta is null", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then


                ' MoveLast makes RecordCount reliable before the progress step is computed. For
                ' example, a Maximum of 100 over 40 rows gives P = 2.5 per row.
                .MoveLast()
                PP = 0
                P = 0
                P = ProgressBar1.Maximum / .RecordCount
                .MoveFirst()

            End If

            ' The loop sits outside the If, so on an empty set it simply doesn't run, and P keeps
            ' its earlier value without being used.
            Do While Not rrcd1.EOF
                Dim ImportoLordo As Double
                Dim Dta As Date

                ' The amount goes to F_CambioInforEuro in parentheses, as a copy, so it comes back
                ' unchanged and the row keeps the original figure until it is converted below.
                ImportoLordo = rrcd1!NettoInBusta

                Dta = rrcd1!databusta

                'Define Value  Tasso
                Dim TassoCambio As Decimal

                'Define Value  Tasso
                TassoCambio = F_CambioInforEuro((ImportoLordo), Dta, StringaValuta(rrcd1!IdValuta))
                ' Writes back the same date and original amount read above. NettoInBusta is
                ' replaced with the converted figure only after Tasso has been computed from the
                ' original.
                rrcd1!databusta = Dta
                rrcd1!NettoInBusta = ImportoLordo


                ' Tasso is the original amount divided by the converted one. For example, 1200 /
                ' 1000 = 1.2. It must be computed before NettoInBusta is overwritten with the
                ' converted value below.
                If Not IsNt(TassoCambio) Then
                    rrcd1.Fields("Tasso").Value = rrcd1!NettoInBusta / TassoCambio
                Else
                    rrcd1.Fields("Tasso").Value = 1

                End If
                ' From here on, the row's NettoInBusta holds the figure returned by
                ' F_CambioInforEuro, not the original amount.
                rrcd1.Fields("NettoInBusta").Value = TassoCambio 'nome campo numerico   ImportoLordo
                'fine conversione
                'traduzione costo euro

                Dim ImportoLordo1 As Double
                Dim dta1 As Date
                ' Same pattern for the charges total. The write-back of the original is followed
                ' at once by the converted value, so OneriProgetto ends up holding the conversion.
                ImportoLordo1 = rrcd1!OneriProgetto

                dta1 = rrcd1!databusta

                'Define Value  Tasso
                Dim TassoCambio1 As Decimal

                'Define Value  Tasso
                TassoCambio1 = F_CambioInforEuro(ImportoLordo1, dta1, StringaValuta(rrcd1!IdValuta))
                rrcd1!databusta = dta1
                rrcd1!OneriProgetto = ImportoLordo1
                rrcd1.Fields("OneriProgetto").Value = TassoCambio1


                Dim ImportoLordo2 As Double
                Dim dta2 As Date

                ' CostoValProgetto is read after the Credito pass, so for Credito rows the
                ' negative amount is what gets converted.
                ImportoLordo2 = rrcd1!CostoValProgetto

                dta2 = rrcd1!databusta

                'Define Value  Tasso
                Dim TassoCambio2 As Decimal

                'Define Value  Tasso
                TassoCambio2 = F_CambioInforEuro((ImportoLordo2), dta2, StringaValuta(rrcd1!IdValuta))
                rrcd1!databusta = dta2
                rrcd1!CostoValProgetto = ImportoLordo2
                ' CostoValProgetto keeps the currency amount, while CostoEuroProgetto is replaced
                ' by its conversion. The euro net computed in the INSERT is discarded for these
                ' rows.
                rrcd1.Fields("CostoEuroProgetto").Value = TassoCambio2

                'fine conversione
                rrcd1.Update()

                ' Keeps the bar within range. With Maximum 100 and P 2.5, the 41st step would pass
                ' 100, so PP restarts from 0 first.
                If PP + P > ProgressBar1.Maximum Then
                    PP = 0
                End If
                PP = PP + P
                ProgressBar1.Value = PP

                rrcd1.MoveNext()

            Loop
            .Close()
        End With

        ' Hidden again only after the conversion pass. If a failing statement sends the error to
        ' the caller, the bar stays visible.
        ProgressBar1.Visible = False

    End Sub
    '14.02.2011
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

        ' QUERY STATI PER CONVERSIONE EXCEL
        Me.Cursor = Cursors.AppStarting

        'stati
        AccessReport(Percorso_db, "stati", 2)

        ' The busy cursor is set only around the AccessReport call and restored as soon as it
        ' returns.
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub Command10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command10.Click

        Me.Cursor = Cursors.AppStarting
        'QUERY PER EXCEL
        'RICAVO DATE CON ELENCO RICLASSIFICAZIONI
        AccessReport(Percorso_db, "RiepilogoRiclassificazioni", 2)


        Me.Cursor = Cursors.Default

    End Sub

    Private Sub Command11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command11.Click
        'STAMPA CONTEGGIO

        If Not AB_Iva Then MsgBox(S_NonAutorizzato) : Exit Sub

        ' Requires the AB_Iva right. This form is hidden, not closed as Command27 does, while
        ' Lgg_stamparegistri is shown.
        LoadForm("Lgg_stamparegistri", True) : Hide()


    End Sub

    Private Sub Command12_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command12.Click

        ' QUERY CONDIZIONI DI PAGAMENTO PER RAGGRUPPAMENTO
        Me.Cursor = Cursors.AppStarting
        'CondizioniPagamento
        AccessReport(Percorso_db, "CondizioniPagamento", 2)
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub Command13_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command13.Click
        'Problemi conciliazioni
        Me.Cursor = Cursors.AppStarting
        ' Opens Avvia_Conciliazioni and hides this form, so this form keeps its state.
        LoadForm("Avvia_Conciliazioni", True)
        Hide()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Command14_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command14.Click
        ' Resets the shared Id_ values to 0 before preparaMastri_Acces opens, so it does not start
        ' from values left by an earlier screen.
        Id_Progetto = 0
        Id_sede = 0
        Id_SedeAmm = 0

        ' QUERY PER LIBRO MASTRO - PER ANNI PROGRESSIVI
        LoadForm("preparaMastri_Acces", True)
        Hide()

    End Sub

    Private Sub Command15_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command15.Click
        ' Same reset as for the ledger button, done before preparaSottoconto opens.
        Id_Progetto = 0
        Id_sede = 0
        Id_SedeAmm = 0

        'QUERY SOTTOCONTI
        LoadForm("preparaSottoconto", True)
        Hide()

    End Sub

    Private Sub Command16_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command16.Click
        Me.Cursor = Cursors.WaitCursor
        'ContattiCompatto
        AccessReport(Percorso_db, "ContattiCompatto", 2)
        Me.Cursor = Cursors.Default
    End Sub


    '17.05.2013
    Private Sub Command17_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command17.Click
        Me.Cursor = Cursors.WaitCursor
        'ContattiSede
        AccessReport(Percorso_db, "ContattiSede", 2)
        Me.Cursor = Cursors.Default
    End Sub


    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        Me.Cursor = Cursors.AppStarting
        'comuni
        AccessReport(Percorso_db, "comuni", 2)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Command20_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command20.Click
        Me.Cursor = Cursors.WaitCursor
        'Contatti
        AccessReport(Percorso_db, "Contatti", 2)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Command21_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command21.Click
        Me.Cursor = Cursors.WaitCursor
        'ContattiTipo
        AccessReport(Percorso_db, "ContattiTipo", 2)
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub Command22_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command22.Click
        Me.Cursor = Cursors.WaitCursor
        'ContattiStato
        AccessReport(Percorso_db, "ContattiStato", 2)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Command23_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command23.Click
        'SCELGO ANNO

        Dim AnnoSel As Integer

        ' Resume Next stays active for the rest of the handler. An entry that can't become an
        ' Integer leaves AnnoSel at 0, and any error in ViewInfo or AccessReport is skipped
        ' silently.
        On Error Resume Next
        AnnoSel = InputBox(S_ScegliAnno, S_ScegliAnno, Year(Now))
        If IsNt(AnnoSel) Then Exit Sub
        If Not IsNumeric(AnnoSel) Then Exit Sub
        ' ViewInfo receives the chosen year before the ViewInfo report opens, so the report is run
        ' after that call.
        ViewInfo(AnnoSel)
        AccessReport(Percorso_db, "ViewInfo", 2)

    End Sub

    Private Sub Command24_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command24.Click
        Me.Cursor = Cursors.AppStarting
        'TrasfFondi
        AccessReport(Percorso_db, "TrasfFondi", 2)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Command25_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command25.Click
        Me.Cursor = Cursors.AppStarting
        'Transfershq1
        AccessReport(Percorso_db, "Transfershq1", 2)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Command26_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command26.Click
        Me.Cursor = Cursors.AppStarting
        'Transfershq
        AccessReport(Percorso_db, "Transfershq", 2)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Command27_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command27.Click
        ' The only button here that closes the form instead of hiding it.
        Me.Close()
    End Sub

    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        Me.Cursor = Cursors.AppStarting
        'BookingProgettiSede
        AccessReport(Percorso_db, "BookingProgettiSede", 2)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Command30_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command30.Click
        Me.Cursor = Cursors.AppStarting
        AccessReport(Percorso_db, "Exchange Rates", 2)
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub Command31_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command31.Click
        Me.Cursor = Cursors.AppStarting
        'basta indicare valuta progetto
        AccessReport(Percorso_db, "ElencoValutePerProgetti", 2)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Command32_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command32.Click

        AccessReport(Percorso_db, "Booking", 2)

    End Sub

    Private Sub Command33_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command33.Click
        Me.Cursor = Cursors.AppStarting
        'mostra i trasferimenti internazionali di una NPL
        AccessReport(Percorso_db, "TrasfInvii", 2)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Command34_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command34.Click
        Me.Cursor = Cursors.AppStarting
        'mostra i trasferimenti internazionali di una sede

        AccessReport(Percorso_db, "TransInviiSede", 2)
        Me.Cursor = Cursors.Default
    End Sub



    Private Sub Command35_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command35.Click

        '13.02.2011

        'CONTROLLO For BUSTE RIEPILOGO SENZA QUERY
        If Not AB_Personale Then MsgBox(S_NonAutorizzato) : Exit Sub

        Me.Cursor = Cursors.AppStarting

        AccessReport(Percorso_db, "BusteRiepilogo", 2)

        Me.Cursor = Cursors.Default


    End Sub

    Private Sub Command36_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command36.Click

        'CONTROLLO For BUSTE PAGHE SENZA QUERY
        Me.Cursor = Cursors.AppStarting


        AccessReport(Percorso_db, "SchedaControlloProgetto", 2)
        Me.Cursor = Cursors.Default


    End Sub

    Private Sub Command38_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command38.Click
        'BUSTE PER SALDO AL FORNITORE
        If Not AB_Personale Then MsgBox(S_NonAutorizzato) : Exit Sub

        ' Rebuilds tmpStampaBuste from scratch. Accontipagamenti is zeroed first so that the
        ' SaldoBusta subtraction never turns NULL.
        EseguiSqlComm("delete from tmpStampaBuste")
        EseguiSqlComm(" update bustetesta set Accontipagamenti = 0 where Accontipagamenti is null")

        TblInput = "INSERT INTO tmpStampaBuste ( IDContatto, Debito_Credito, Debito_CreditoConguaglio, DataBusta, "
        TblInput = TblInput & "DataPagamento, IdValuta, NumeroTransazione, SaldoBusta, BusteTesta_IdBusta, "
        TblInput = TblInput & "IdBusta, ImportoLordo, IdProgetto )"
        TblInput = TblInput & " SELECT BusteTesta.IDContatto, BusteTesta.Debito_Credito, Debito_CreditoConguaglio,"
        TblInput = TblInput & " BusteTesta.DataBusta, BusteTesta.DataPagamento, BusteTesta.IdValuta, "
        TblInput = TblInput & " BusteTesta.NumeroTransazione, "
        ' SaldoBusta is the net pay less advances already paid. For example, 1000 - 400 leaves 600
        ' to pay.
        TblInput = TblInput & " (BusteTesta.nettoinbusta-BusteTesta.Accontipagamenti) AS SaldoBusta,"
        TblInput = TblInput & " BusteTesta.IdBusta AS BusteTesta_IdBusta, importolordobustedettaglio.IdBusta, importolordobustedettaglio.ImportoLordo, BusteTesta.IdProgetto"
        TblInput = TblInput & " FROM BusteTesta INNER JOIN importolordobustedettaglio ON "
        TblInput = TblInput & " BusteTesta.IdBusta = importolordobustedettaglio.IdBusta"

        ' Grouping on every selected expression folds identical joined rows into one row per
        ' envelope and gross amount.
        TblInput = TblInput & " GROUP BY BusteTesta.IDContatto, "
        TblInput = TblInput & " BusteTesta.Debito_Credito, BusteTesta.Debito_CreditoConguaglio,  BusteTesta.DataBusta, "
        TblInput = TblInput & " BusteTesta.DataPagamento,  BusteTesta.IdValuta, "
        TblInput = TblInput & " BusteTesta.NumeroTransazione, "
        TblInput = TblInput & " (BusteTesta.nettoinbusta - BusteTesta.Accontipagamenti),"
        TblInput = TblInput & " BusteTesta.IdBusta, importolordobustedettaglio.IdBusta, importolordobustedettaglio.ImportoLordo, importolordobustedettaglio.IdBusta, BusteTesta.IdProgetto"
        '1.6.2020 conto busta
        TblInput = TblInput & " having "

        '07.05.2013 BUSTA € 102,66 SU BANCA EURO E PIATTA

        TblInput = TblInput & "(BusteTesta.nettoinbusta-BusteTesta.Accontipagamenti)"
        TblInput = TblInput & " <>0  "


        EseguiSqlComm(TblInput)

        '30.04.2017
        TblInput = "select * from tmpStampaBuste where tmpStampaBuste.Debito_Credito = 'Credito'"

        ' As in the project load, Credito rows are opened for update so that ImportoLordo can be
        ' stored with the reversed sign.
        rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then

        Else
            rrcd1.MoveFirst()
            Do While Not rrcd1.EOF

                'SALVARE SEGNO
                rrcd1!ImportoLordo = rrcd1!ImportoLordo * -1
                ' Each Credito row is written back after its sign flip. For example, 250 becomes
                ' -250, once per rebuild of the table.
                Cn_rrcd1Update(rrcd1)

                rrcd1.MoveNext()
            Loop

        End If

        rrcd1.Close()

        ' The busy cursor covers only the report call. The table rebuild above runs with the
        ' normal cursor.
        Me.Cursor = Cursors.AppStarting
        AccessReport(Percorso_db, "BusteDapagare", 2)
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub Command40_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command40.Click
        'COSTO COLLABORATORI PER PROGETTI
        If Not AB_Personale Then MsgBox(S_NonAutorizzato) : Exit Sub

        ' The table is reloaded before the report opens. If the user answers No, CaricaBusteStampa
        ' returns without changes, and the report reads the rows from the previous load.
        CaricaBusteStampa()
        Me.Cursor = Cursors.AppStarting

        AccessReport(Percorso_db, "CostoCollaboratoriPerProgettiCollaboratore", 2)
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub Command41_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command41.Click
        'COSTO COLLABORATORI PER PROGETTI
        If Not AB_Personale Then MsgBox(S_NonAutorizzato) : Exit Sub

        ' Same reload as the per-collaborator report, so both reports read the same
        ' tmpStampaBusteProgetti rows built for the chosen year.
        CaricaBusteStampa()

        Me.Cursor = Cursors.AppStarting

        AccessReport(Percorso_db, "CostoCollaboratoriPerMeseProgetti", 2)
        Me.Cursor = Cursors.Default
    End Sub

End Class
