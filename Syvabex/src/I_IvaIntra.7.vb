' Assigns the next VAT register number to a temporary set of double-entry rows and copies those
' rows into PartitaDoppiaIntra. Aggiorna_IvaIntra gets the number from AggiornaProgressivoIva for
' Sezionale_Iva and tipoiva, writes it into the table named by NomeTemp, then reads that table row
' by row. Each row is appended through a second ADODB recordset on the shared connection cn. The
' number must be written first, because the copy takes NumeroFattura, NumerofatturaAcquisto and
' Description from the temporary rows. Afterwards the recordsets are closed through Close_rrcd,
' empty deduction quotas for Nr_ContatorePd are set to 0, and MemorizzaData is called.
Imports ADODB

Partial Friend Class I_IvaIntra
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The number is requested again for as long as IsNothing.IsNt reports it. From the first
    ''' update onward, On Error Resume Next skips any failing statement and runs the next one.
    ''' Example: tipoiva "V" with number 125 sets Description to 'Fattura N. 125' on rows with
    ''' TraIva 1 or 98 and above, "VR" sets 'Accr.N. 125', and any other tipoiva only sets
    ''' numerofattura. IDPagamento is copied only when the row's idContatto passes IsNothing.IsNt
    ''' and otherwise stays 0. DValuta and AValuta are always 0.
    ''' </summary>
    Private Sub Aggiorna_IvaIntra()
10:     Dim ProgressivoIva As Double
        '*** Carica sul Database di Appoggio la partita doppia
110:    Do
120:        AggiornaProgressivoIva(Sezionale_Iva, tipoiva, ProgressivoIva)
130:    Loop While IsNothing.IsNt(ProgressivoIva)
140:	MsgBox("Numero Fattura Vendite " & ProgressivoIva)

150:    On Error Resume Next
160:    cn.Execute("Update " & NomeTemp & "  set numerofattura = " & ProgressivoIva)

170:    If tipoiva = "V" Then
180:            cn.Execute("Update " & NomeTemp & "  set Description = 'Fattura N. " & ProgressivoIva & "' where traiva = 1 or traiva > 97")
190:            cn.Execute("Update " & NomeTemp & "  set NumerofatturaAcquisto =" & ProgressivoIva)
200:        End If
210:    If tipoiva = "VR" Then
220:            cn.Execute("Update " & NomeTemp & "  set Description = 'Accr.N. " & ProgressivoIva & "' where traiva = 1 or traiva > 97")
230:            cn.Execute("Update " & NomeTemp & "  set NumerofatturaAcquisto = " & ProgressivoIva)
240:        End If
250:
260:    rrcd4.Open("select * from partitadoppiaIntra  where numerotransazione =0", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
270:    rrcd0.Open("select * from " & NomeTemp, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
280:
290:    rrcd0.MoveFirst()
300:    Do Until rrcd0.EOF
310:        rrcd4.AddNew()
320:        On Error Resume Next
360:        rrcd4.Fields("idconto").Value = rrcd0.Fields("idconto").Value
370:        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
380:        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
400:        rrcd4.Fields("DataReport").Value = rrcd0.Fields("DataReport").Value
410:    rrcd4.Fields("DataTransazione").Value = rrcd0.Fields("DataTransazione").Value
420:    rrcd4.Fields("Description").Value = rrcd0.Fields("Description").Value
440:    rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
450:    rrcd4.Fields("idsede").Value = rrcd0.Fields("idsede").Value

460:    rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
470:    rrcd4.Fields("numerotransazione").Value = rrcd0.Fields("numerotransazione").Value

471:    rrcd4.Fields("NumeroTransazioneTemp").Value = rrcd0.Fields("NumeroTransazioneTemp").Value
480:    rrcd4.Fields("ref_nr").Value = rrcd0.Fields("ref_nr").Value
490:    rrcd4.Fields("SezIva").Value = rrcd0.Fields("SezIva").Value
500:    rrcd4.Fields("Aliquota").Value = rrcd0.Fields("Aliquota").Value
510:    rrcd4.Fields("DataFattura").Value = rrcd0.Fields("DataFattura").Value
520:    rrcd4.Fields("NumeroFattura").Value = rrcd0.Fields("NumeroFattura").Value
530:    rrcd4.Fields("NumerofatturaAcquisto").Value = rrcd0.Fields("NumerofatturaAcquisto").Value
541:    rrcd4.Fields("QuotaDeduzione").Value = rrcd0.Fields("QuotaDeduzione").Value
542:    rrcd4.Fields("TassoCambio").Value = rrcd0.Fields("TassoCambio").Value
543:    rrcd4.Fields("tipoiva").Value = rrcd0.Fields("tipoiva").Value

550:    rrcd4.Fields("TraIva").Value = rrcd0.Fields("TraIva").Value
560:    rrcd4.Fields("idsedecompetenza").Value = rrcd0.Fields("idsedecompetenza").Value
570:    rrcd4.Fields("idsedeamm").Value = rrcd0.Fields("idsedeamm").Value
371:    rrcd4.Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
372:    rrcd4.Fields("IDPagamento").Value = 0
373:    If Not IsNothing.IsNt(rrcd4.Fields("idContatto").Value) Then
374:        rrcd4.Fields("IDPagamento").Value = rrcd0.Fields("IDPagamento").Value
375:        End If
376:    rrcd4.Fields("eurodepositi").Value = rrcd0.Fields("eurodepositi").Value
377:    rrcd4.Fields("europrelievi").Value = rrcd0.Fields("europrelievi").Value

378:    rrcd4.Fields("importodepositi").Value = rrcd0.Fields("importodepositi").Value
379:    rrcd4.Fields("importoprelievi").Value = rrcd0.Fields("importoprelievi").Value

1600:    If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
    	        ' The badge is looked up in contatti by C_Contatto, a value set outside this loop.
    	        ' Every row whose account uses badges therefore gets that same badge, not one
    	        ' taken from the row's own idContatto.
    	        rrcd4.Fields("Badge").Value = CaricaValore("contatti", "badge", "idcontatto", C_Contatto)
	        End If

1601:    rrcd4.Fields("DValuta").Value = 0
1602:    rrcd4.Fields("AValuta").Value = 0
    	    ' Se valuta Euro
1603:        If rrcd4.Fields("IdValuta").Value = 1001 Then
1604:    	    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value

1605:    	    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
1606:        End If
620:        rrcd4.Update()
630:        rrcd0.MoveNext()
640:    Loop

650:    Close_rrcd()

660:    TblInput = "update  PartitaDoppiaIntra set QuotaDeduzione = 0 Where QuotaDeduzione IS NULL AND NumeroTransazione =" & Nr_ContatorePd
670:    EseguiSqlComm(TblInput)

680:    MemorizzaData()
690:    Exit Sub

' Shows the error text in a message box, then Resume Next carries on with the statement after the
' one that raised the error.
ERR_FindIVA:
700:    MsgBox(Err.Description)
710:    Resume Next

End Sub

End Class
