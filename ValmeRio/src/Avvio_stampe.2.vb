' Rebuilds the print summary table tmpStampaBusteProgetti for one year of pay envelopes
' (BusteTesta headers with their BusteDettaglio detail rows). After a Yes/No confirmation and a
' year prompt, it empties the table, turns nulls in the amount columns into zeros, and inserts one
' summary row per header. It then walks the new rows twice through the shared recordset rrcd1:
' first to flip the sign of credit rows, then to convert net and charges for currencies above 1001
' through F_CambioInforEuro. ProgressBar1 shows progress only during the conversion pass, and
' every step reads what the previous one wrote, so their order matters.
Imports ADODB


Partial Class Avvio_stampe
    Inherits System.Windows.Forms.Form

    Public WithEvents Button9 As System.Windows.Forms.Button
    Public WithEvents Button4 As System.Windows.Forms.Button

    ''' <summary>
    ''' Does nothing unless the user answers Yes; the default button is No, so pressing Enter keeps
    ''' the current table contents.
    ''' </summary>
    Private Sub CaricaRiassuntoBusteStampa()
        'NO CONTROLLO FONDAMENTALE
        ITA = "Vuoi ricaricare i valori per la stampa?" & vbCrLf & "Se lo hai appena fatto non è necessario ripetere l'elaborazione!!!!!"
        ' The prompt is built in five languages before MsgBox(S_Ask, ...) shows the confirmation.
        ENG = "Would you like reset records for the print? " & vbCrLf & "If you had done just now, you don't need!!"
        ESP = "Te gustaría importación para la impresión? " & vbCrLf & "Si hubieras hecho hace un momento, no es necesario !!"
        POR = "Você gustaria redefinir registros para a impressão? " & vbCrLf & "Se você tivesse feito apenas agora, você não precisa !!"
        FRA = "Voulez-vous réinitialisation des enregistrements pour l'impression? " & vbCrLf & "Si vous aviez fait tout à l'heure, vous ne devez pas !!"
        If MsgBox(S_Ask, MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Question) = MsgBoxResult.No Then Exit Sub

START_Again:
        ' The current year is the fallback: if assigning the InputBox reply raises an error,
        ' control jumps to label 1 and AnnoPrev keeps this value.
        AnnoPrev = Year(Today)
        On Error GoTo 1
        AnnoPrev = InputBox("AnnoPrev :", "Anno Prev da elaborare", Year(Today), 600, 600)
        ' From here on, runtime errors are no longer handled and stop the rebuild.
        On Error GoTo 0
        ' A reply that fails either check, such as an empty reply from Cancel or text like "abc",
        ' sends the user back to the year prompt.
        If IsNt(AnnoPrev) Then GoTo START_Again
        If IsNumeric(AnnoPrev) = False Then GoTo START_Again
1:

        ' The table is emptied first, so each run starts from nothing and rows from an earlier
        ' year or earlier run are never mixed in.
        EseguiSqlComm("delete from tmpStampaBusteProgetti")
        ' SQL arithmetic with a NULL operand gives NULL, so these updates zero every column used
        ' by the sums in the INSERT below; without them a single missing charge would blank a
        ' whole row's total.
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

        EseguiSqlComm("update bustetesta set inpsdatore =0 where inpsdatore is null")
        EseguiSqlComm("update bustetesta set inaildatore =0 where inaildatore is null")


        ' One row per header is written: the inner join drops headers that have no detail rows,
        ' and grouping on every selected header column including IdBusta keeps each header apart.
        ' IDConto is 0, Description is a blank and PercentualeProgetto is 100 on every row.
        Sql = "INSERT INTO tmpStampaBusteProgetti ( "
        Sql = Sql & vbCrLf & " BusteDettaglio_IdBusta, "
        Sql = Sql & vbCrLf & " IDContatto,"
        Sql = Sql & vbCrLf & " Debito_Credito, "
        Sql = Sql & vbCrLf & " DataBusta, "
        Sql = Sql & vbCrLf & " DataReport, "
        Sql = Sql & vbCrLf & " DataPagamento, "
        Sql = Sql & vbCrLf & " IdSede, "
        Sql = Sql & vbCrLf & " IdSedeAmm, "
        Sql = Sql & vbCrLf & " IdValuta, "
        Sql = Sql & vbCrLf & " NumeroTransazione,"
        Sql = Sql & vbCrLf & " IdSedeLocale,"
        Sql = Sql & vbCrLf & " NettoInBusta,"
        Sql = Sql & vbCrLf & " OneriProgetto,"
        Sql = Sql & vbCrLf & " CostoValProgetto,"
        Sql = Sql & vbCrLf & " CostoEuroProgetto,"
        Sql = Sql & vbCrLf & " BusteTesta_IdBusta, "
        Sql = Sql & vbCrLf & " IdProgetto,"
        Sql = Sql & vbCrLf & " IDConto, "
        Sql = Sql & vbCrLf & " Description, "
        Sql = Sql & vbCrLf & " PercentualeProgetto )"
        Sql = Sql & vbCrLf & " SELECT "
        Sql = Sql & vbCrLf & " 0 AS BusteDettaglio_IdBusta,"
        Sql = Sql & vbCrLf & " BusteTesta.IDContatto, "
        Sql = Sql & vbCrLf & " BusteTesta.Debito_Credito, "
        Sql = Sql & vbCrLf & " BusteTesta.DataBusta, "
        Sql = Sql & vbCrLf & " bustetesta.DataReport,"
        Sql = Sql & vbCrLf & " BusteTesta.DataPagamento, "
        Sql = Sql & vbCrLf & " BusteTesta.IdSede, "
        Sql = Sql & vbCrLf & " BusteTesta.IdSedeAmm, "
        Sql = Sql & vbCrLf & " BusteTesta.IdValuta,"
        Sql = Sql & vbCrLf & " BusteTesta.NumeroTransazione, "
        Sql = Sql & vbCrLf & " BusteTesta.IdSedeLocale,"

        Sql = Sql & vbCrLf & " bustetesta.NettoInBusta,"
        ' OneriProgetto is the sum of these 16 header charge fields. AddRegionale and AddComunale
        ' are zeroed above but are not part of this sum.
        Sql = Sql & vbCrLf & " bustetesta.InpsDipendente + bustetesta.InailDipendente + bustetesta.InpsDatore + bustetesta.InailDatore + bustetesta.AltreTrattenute+ bustetesta.Oneri0"
        Sql = Sql & vbCrLf & " + bustetesta.OneriOng0 + bustetesta.Oneri1 + bustetesta.OneriOng1 + bustetesta.Oneri2 + bustetesta.OneriOng2 + bustetesta.Oneri3 + bustetesta.OneriOng3"
        Sql = Sql & vbCrLf & " + bustetesta.Oneri4 + bustetesta.OneriOng4 + bustetesta.IrpefNetta AS Oneri,"
        ' Detail amounts are added up per header. Two detail rows with deposits 300 and 0 and
        ' withdrawals 50 and 100 give CostoValProgetto = 250 + (-100) = 150; the Euro columns feed
        ' CostoEuroProgetto the same way.
        Sql = Sql & vbCrLf & " sum(BusteDettaglio.ImportoDepositi -BusteDettaglio.ImportoPrelievi) as  DettaglioValProgetto,"
        Sql = Sql & vbCrLf & " sum(BusteDettaglio.EuroDepositi -BusteDettaglio.EuroPrelievi) as  DettaglioProgetto,"
        Sql = Sql & vbCrLf & " BusteTesta.IdBusta AS BusteTesta_IdBusta, "
        ' When a header's details name several projects, only the highest IdProgetto is kept.
        Sql = Sql & vbCrLf & " max(BusteDettaglio.IdProgetto) as idprogetto,"
        Sql = Sql & vbCrLf & " 0 , "
        Sql = Sql & vbCrLf & " ' ', "
        Sql = Sql & vbCrLf & " 100"

        Sql = Sql & vbCrLf & " FROM BusteTesta "

        Sql = Sql & vbCrLf & " INNER JOIN BusteDettaglio ON BusteTesta.IdBusta = BusteDettaglio.IdBusta"
        ' AnnoPrev is concatenated into the SQL text as it stands, and the filter is on the report
        ' date, not on DataBusta or DataPagamento.
        Sql = Sql & vbCrLf & " where year(BusteTesta. dataReport) = " & AnnoPrev

        Sql = Sql & vbCrLf & " GROUP BY "

        Sql = Sql & vbCrLf & " BusteTesta.IDContatto, "
        Sql = Sql & vbCrLf & " BusteTesta.Debito_Credito, "
        Sql = Sql & vbCrLf & " BusteTesta.DataBusta, "
        Sql = Sql & vbCrLf & " bustetesta.DataReport,"
        Sql = Sql & vbCrLf & " BusteTesta.DataPagamento, "
        Sql = Sql & vbCrLf & " BusteTesta.IdSede, "
        Sql = Sql & vbCrLf & " BusteTesta.IdSedeAmm, "
        Sql = Sql & vbCrLf & " BusteTesta.IdValuta,"
        Sql = Sql & vbCrLf & " BusteTesta.NumeroTransazione, "
        Sql = Sql & vbCrLf & " BusteTesta.IdSedeLocale,"

        Sql = Sql & vbCrLf & " bustetesta.NettoInBusta ,"
        Sql = Sql & vbCrLf & "  bustetesta.InpsDipendente,"
        Sql = Sql & vbCrLf & "  bustetesta.InailDipendente,"
        Sql = Sql & vbCrLf & "  bustetesta.InpsDatore ,"
        Sql = Sql & vbCrLf & "  bustetesta.InailDatore,"
        Sql = Sql & vbCrLf & "  bustetesta.AltreTrattenute,"
        Sql = Sql & vbCrLf & "  bustetesta.Oneri0,"
        Sql = Sql & vbCrLf & "  bustetesta.OneriOng0 ,"
        Sql = Sql & vbCrLf & "  bustetesta.Oneri1,"
        Sql = Sql & vbCrLf & "  bustetesta.OneriOng1 ,"
        Sql = Sql & vbCrLf & "  bustetesta.Oneri2 ,"
        Sql = Sql & vbCrLf & "  bustetesta.OneriOng2 ,"
        Sql = Sql & vbCrLf & "  bustetesta.Oneri3 ,"
        Sql = Sql & vbCrLf & "  bustetesta.OneriOng3,"
        Sql = Sql & vbCrLf & "  bustetesta.Oneri4 ,"
        Sql = Sql & vbCrLf & "  bustetesta.OneriOng4 ,"
        Sql = Sql & vbCrLf & "  bustetesta.IrpefNetta,"
        Sql = Sql & vbCrLf & " BusteTesta.IdBusta "

        EseguiSqlComm(Sql)

        ProgressBar1.Visible = True
        ' Each credit row has its CostoValProgetto and CostoEuroProgetto signs flipped, so 250 becomes -250. This runs once
        ' per rebuild because the table was refilled above.
        Sql = "select * from tmpStampaBusteProgetti where tmpStampaBusteProgetti.Debito_Credito = 'Credito'"
        ' A keyset cursor with pessimistic locking lets each field be changed and written back row
        ' by row.
        rrcd1.Open(Sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' When there are no credit rows, nothing is flipped.
        If rrcd1.EOF Then

        Else
            rrcd1.MoveFirst()
            Do Until rrcd1.EOF
                rrcd1.Fields("CostoValProgetto").Value = rrcd1.Fields("CostoValProgetto").Value * -1
                rrcd1.Fields("CostoEuroProgetto").Value = rrcd1.Fields("CostoEuroProgetto").Value * -1
                Cn_rrcd1Update(rrcd1)
                rrcd1.MoveNext()
            Loop

        End If
        ' rrcd1 is opened again just below, and an ADODB recordset cannot be opened while it is
        ' still open.
        Close_rrcd()

        Dim Tasso As Decimal
        With rrcd1

            ' Only rows with IdValuta above 1001 and a non-null net amount are converted; all
            ' other rows keep their amounts unchanged.
            .Open(" select * from tmpStampaBusteProgetti where idValuta > 1001 and not NettoInBusta is null", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If (Not .EOF) Then
                ' Moving to the last record makes RecordCount reliable. Each row then advances the
                ' bar by P, so a Maximum of 100 over 40 rows gives steps of 2.5.
                .MoveLast()
                PP = 0
                P = 0

                P = ProgressBar1.Maximum / .RecordCount
                .MoveFirst()
            End If

            While Not .EOF
                Dim MyNetto As Double = .Fields("NettoInBusta").Value
                Dim dat As Date = .Fields("databusta").Value
                Dim Valuta As String = StringaValuta(.Fields("IdValuta").Value)
                ' The converted net replaces NettoInBusta. Before that, Tasso keeps the ratio of
                ' the original amount to the converted one: 1000 converted to 500 stores 2. The
                ' ratio has to be computed before the overwrite on the next lines.
                Tasso = F_CambioInforEuro(MyNetto, dat, Valuta)
                If (Not IsNt(Tasso)) Then
                    .Fields("Tasso").Value = .Fields("NettoInBusta").Value / Tasso
                Else
                    ' When the conversion gives nothing usable, the ratio falls back to 1, but
                    ' NettoInBusta is still overwritten with the returned value.
                    .Fields("Tasso").Value = 1
                End If
                .Fields("NettoInBusta").Value = Tasso
                ' The charges total goes through the same conversion, with the same date and
                ' currency as the net. CostoValProgetto and CostoEuroProgetto are not changed
                ' here.
                MyNetto = .Fields("OneriProgetto").Value
                Tasso = F_CambioInforEuro(MyNetto, dat, Valuta)
                .Fields("OneriProgetto").Value = Tasso
                .Update()
                'PICCOLA BARRA AVANZAMENTO
                '--------------------------------------------------------------------------------------
                If (PP + P > ProgressBar1.Maximum) Then
                    PP = 0
                End If
                PP += P
                ProgressBar1.Value = CInt(PP)
                '--------------------------------------------------------------------------------------
                .MoveNext()
            End While

            ' This closes the recordset before the bar is hidden, so it is not left open after the
            ' rebuild ends.
            .Close()

        End With

        ProgressBar1.Visible = False

    End Sub

End Class
