' Records the payment of the invoice held in this machine's FE_Temp table as paired rows in
' partitadoppia, all stamped with one registration number, Reg. The rows are written inside one
' transaction on cn. The first pair puts ImportoPagamento on the eurodepositi side of the
' contact's account and the same amount on the europrelievi side of C_contoPag. When the RitFisc
' box is filled, a second pair does the same with RitFisc against C_ContoIrpef. A failure while
' the rows are built rolls them all back, while the follow-up routines run only after the commit
' and report their errors without undoing anything.
Imports ADODB

Partial Public Class ImportaFEIVA_ACQ
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Before the call, NomePc, C_Contatto, C_contoPag, C_ContoIrpef and C_NomeSocietà must be set,
    ''' along with the form's DataPag, DataDoc, NomeFileImp and RitFisc boxes. DataDoc must parse as
    ''' a date, because CDate turns it into the date for the rate lookup.
    ''' </summary>
    Private Sub LggRegistraPag()
        Dim Reg As Long
        ' Any failing statement jumps to L0, which shows the error, saves the last SQL text and
        ' resumes at the next statement. While the ledger rows are built, L1 is used instead: it
        ' shows the error, undoes the rows of Reg and leaves the routine.
        On Error GoTo L0
        ' The site id is filled here before anything else, because every row written below copies
        ' Identificasede.Id_SedeGlobale into idsede, and the post-commit calls receive it too.
        If IsNothing.IsNt(Identificasede.Id_SedeGlobale) = True Then
            Identificasede.IdSedeGlobal()
        End If
        ' Reg starts at 0 as a Long and is passed here before any row exists. Its value after this
        ' call is shown to the user and stamped as numerotransazione on every row. If the call
        ' fails, L0 resumes at the next line with Reg unchanged.
        AggiornaProgressivoPrimaNota(Reg)
        MsgBox("Num. Reg. " & Reg)
        Close_rrcd()
        ' rrcd4
        On Error GoTo L1
        ' Everything from here to CommitTrans is one unit: L1 rolls back all rows already written
        ' with Update if any later step fails.
        cn.BeginTrans()
        sql = " Select "
        sql = sql & vbCrLf & " *"
        sql = sql & vbCrLf & " FROM FE_Temp" & NomePc & " As F"
        sql = sql & vbCrLf & " WHERE Not F.NomeSocietà Is NULL"
        ' Only the record at the current position, the first by ID, is read. With no matching row,
        ' reading Fields raises an error that L1 reports before stopping.
        sql = sql & vbCrLf & " ORDER BY ID"
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' The description is cut to 60 characters. It is built once and reused by the first two
        ' rows. Rows 3 and 4 rebuild it without the "Saldo Fatt." prefix.
        C_Description = Strings.Left("Saldo Fatt." & C_NomeSocietà & " Fatt." & rrcd0.Fields("Numero").Value & " " & DataDoc.Text, 60)
        ' This recordset is only a target for appending rows. Each row below follows AddNew, field
        ' assignments, then Update, and the next AddNew starts the following row.
        rrcd4.Open("select * from partitadoppia where idtransazione =0", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rrcd4.AddNew()
        rrcd4.Fields("dataTransazione").Value = DataPag.Text
        rrcd4.Fields("dataFattura").Value = DataDoc.Text
        rrcd4.Fields("DataReport").Value = DataPag.Text
        rrcd4.Fields("NumerofatturaAcquisto").Value = rrcd0.Fields("Numero").Value
        rrcd4.Fields("idsede").Value = Identificasede.Id_SedeGlobale
        rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
        rrcd4.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeComp").Value
        rrcd4.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
        rrcd4.Fields("numerotransazione").Value = Reg
        rrcd4.Fields("idContatto").Value = rrcd0.Fields("idcontatto").Value
        Dim Num As Double
        ' The contact's account decides three columns of the first row: idconto itself, plus the
        ' group and project that Conto_Collegato and Progetto_Collegato derive from it.
        Num = IdContoRiLeggi(C_Contatto)
        rrcd4.Fields("idconto").Value = Num
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(Num)
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(Num)

        ' The value stored in idPagamento is the temp row's, because it is assigned right after
        ' C_Pagamento.
        rrcd4.Fields("idPagamento").Value = C_Pagamento
        rrcd4.Fields("idPagamento").Value = rrcd0.Fields("idPagamento").Value
        rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
        rrcd4.Fields("Description").Value = C_Description
        Dim myStr As String = NomeFileImp.Text
        Dim TP As Integer
        ' The loop moves TP along to each later backslash while IsNt reports the next match as
        ' present, so TP ends at the last one. For example, "C:\dati\fatt.xml" has backslashes at
        ' 3 and 8, so TP ends at 8.
        TP = InStr(1, myStr, "\")
        Do
            If IsNothing.IsNt(TP) = False Then
                Dim TP1 As Integer
                TP1 = InStr(TP + 1, myStr, "\")
                If IsNothing.IsNt(TP1) = False Then
                    TP = TP1
                Else
                    Exit Do
                End If
            Else
                Exit Do
            End If
        Loop
        ' With TP 8 and length 16, Right keeps the last 8 characters, "fatt.xml". If the text has
        ' no backslash, TP is 0 and the whole text is kept. The Left call below then caps Ref_Nr
        ' at 40 characters.
        myStr = Strings.Right(myStr, Len(myStr) - TP)
        myStr = Strings.Left(myStr, 40)

        rrcd4.Fields("Ref_Nr").Value = myStr
        rrcd4.Fields("NrPr").Value = ""
        rrcd4.Fields("Quantita").Value = 0
        rrcd4.Fields("IdProgettoAdmin").Value = 0

        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0

        ' In the first row the amount goes to eurodepositi. The importo columns get it only when
        ' IdValuta is 1001. For any other currency they stay 0, and so do Darerendiconto and
        ' AvereRendiconto, which are computed from them.
        rrcd4.Fields("eurodepositi").Value = rrcd0.Fields("ImportoPagamento").Value
        rrcd4.Fields("europrelievi").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd0.Fields("ImportoPagamento").Value
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        ' These four checks move a negative amount to the opposite column as a positive number.
        ' With ImportoPagamento -50, eurodepositi becomes 0 and europrelievi 50. Only one column
        ' of each pair is nonzero at this point, so a value moved by one check is not moved back
        ' by the next.
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4.Fields("europrelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
            rrcd4.Fields("eurodepositi").Value = 0
        End If


        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
            rrcd4.Fields("importoprelievi").Value = 0
        End If

        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
            rrcd4.Fields("importodepositi").Value = 0
        End If

        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("definito").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        ' For IdValuta 1001, the importo columns are copied from the already sign-corrected euro
        ' columns, so both pairs end up holding the same values.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value

        End If
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        Dim Iso As String
        ' Iso is the ISO code of the reporting project's currency. It and Tasso are computed only
        ' once, from the first row, and reused for every later row. This holds because all rows
        ' copy IdValuta and idprogettorendiconto from the same temp record.
        Iso = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
        Dim Valuta As String
        Dim Tasso As Double
        Dim IdProgRend As Double
        Valuta = StringaValuta(rrcd4.Fields("IdValuta").Value)
        IdProgRend = rrcd4.Fields("idprogettorendiconto").Value
        ' The rate depends on the row currency, the invoice date in DataDoc and the reporting
        ' project. An unparsable DataDoc makes CDate fail, and L1 undoes the transaction.
        Tasso = F_TassoRendiconto(Valuta, CDate(DataDoc.Text), IdProgRend)
        ' The reporting amounts are the importo columns times Tasso. For example, an
        ' importodepositi of 100 at Tasso 0.9 gives a Darerendiconto of 90 and an AvereRendiconto
        ' of 0.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Tasso
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Tasso
        rrcd4.Fields("IsoValuta").Value = Iso
        ' The stored rate is the inverse of Tasso. Example: Tasso 0.9 turns 100 into 90 and stores
        ' about 1.111. A Tasso of 0 gives an infinite Double here, and the failure goes to L1.
        rrcd4.Fields("TassoCambio").Value = 1 / Tasso
        rrcd4.Update()
        ' The second row mirrors the first: the same amount sits on the europrelievi side, so the
        ' pair balances under Reg.
        rrcd4.AddNew()
        rrcd4.Fields("dataTransazione").Value = DataPag.Text
        rrcd4.Fields("dataFattura").Value = DataDoc.Text
        rrcd4.Fields("DataReport").Value = DataPag.Text
        rrcd4.Fields("NumerofatturaAcquisto").Value = rrcd0.Fields("Numero").Value
        rrcd4.Fields("idsede").Value = Identificasede.Id_SedeGlobale
        rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
        rrcd4.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeComp").Value
        rrcd4.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
        rrcd4.Fields("numerotransazione").Value = Reg
        rrcd4.Fields("idContatto").Value = 0
        ' The counterpart row posts to C_contoPag with idContatto 0 and the fixed project
        ' 10000001, instead of the contact's account and its linked project.
        rrcd4.Fields("idconto").Value = C_contoPag
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(C_contoPag)
        rrcd4.Fields("idprogetto").Value = 10000001

        rrcd4.Fields("idPagamento").Value = C_Pagamento
        rrcd4.Fields("idPagamento").Value = rrcd0.Fields("idPagamento").Value
        rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
        rrcd4.Fields("Description").Value = C_Description

        rrcd4.Fields("Ref_Nr").Value = myStr
        rrcd4.Fields("NrPr").Value = ""
        rrcd4.Fields("Quantita").Value = 0
        rrcd4.Fields("IdProgettoAdmin").Value = 0

        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0

        rrcd4.Fields("eurodepositi").Value = 0
        ' The sign checks work here as in the first row. A negative ImportoPagamento moves to
        ' eurodepositi, so this row still takes the opposite side from the first.
        rrcd4.Fields("europrelievi").Value = rrcd0.Fields("ImportoPagamento").Value
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = rrcd0.Fields("ImportoPagamento").Value
        End If
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4.Fields("europrelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
            rrcd4.Fields("eurodepositi").Value = 0
        End If

        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
            rrcd4.Fields("importoprelievi").Value = 0
        End If

        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
            rrcd4.Fields("importodepositi").Value = 0
        End If
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("definito").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Tasso
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Tasso
        rrcd4.Fields("IsoValuta").Value = Iso
        rrcd4.Fields("TassoCambio").Value = 1 / Tasso
        rrcd4.Update()
        ' The second pair is written only when the RitFisc box is not empty, but the amount comes
        ' from the temp row's RitFisc field, not from the box.
        If IsNothing.IsNt(RitFisc.Text) = False Then

            ' The withholding rows use a description without the "Saldo Fatt." prefix, still
            ' capped at 60 characters.
            C_Description = Strings.Left(C_NomeSocietà & " Fatt." & rrcd0.Fields("Numero").Value & " " & DataDoc.Text, 60)
            rrcd4.AddNew()
            rrcd4.Fields("dataTransazione").Value = DataPag.Text
            rrcd4.Fields("dataFattura").Value = DataDoc.Text
            rrcd4.Fields("DataReport").Value = DataPag.Text
            rrcd4.Fields("NumerofatturaAcquisto").Value = rrcd0.Fields("Numero").Value
            rrcd4.Fields("idsede").Value = Identificasede.Id_SedeGlobale
            rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
            rrcd4.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeComp").Value
            rrcd4.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
            rrcd4.Fields("numerotransazione").Value = Reg
            rrcd4.Fields("idContatto").Value = rrcd0.Fields("idcontatto").Value
            Num = IdContoRiLeggi(C_Contatto)
            rrcd4.Fields("idconto").Value = Num
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(Num)
            rrcd4.Fields("idprogetto").Value = Progetto_Collegato(Num)

            rrcd4.Fields("idPagamento").Value = C_Pagamento
            rrcd4.Fields("idPagamento").Value = rrcd0.Fields("idPagamento").Value
            rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
            rrcd4.Fields("Description").Value = C_Description
            rrcd4.Fields("Ref_Nr").Value = myStr
            rrcd4.Fields("NrPr").Value = ""
            rrcd4.Fields("Quantita").Value = 0
            rrcd4.Fields("IdProgettoAdmin").Value = 0

            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0

            ' The third row repeats the first one's layout on the contact's account, with the temp
            ' row's RitFisc in place of ImportoPagamento.
            rrcd4.Fields("eurodepositi").Value = rrcd0.Fields("RitFisc").Value
            rrcd4.Fields("europrelievi").Value = 0
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd0.Fields("RitFisc").Value
                rrcd4.Fields("importoprelievi").Value = 0
            End If
            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If
            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                rrcd4.Fields("importoprelievi").Value = 0
            End If

            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                rrcd4.Fields("importodepositi").Value = 0
            End If
            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("definito").Value = 0
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value

            End If
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Tasso
            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Tasso
            rrcd4.Fields("IsoValuta").Value = Iso
            rrcd4.Fields("TassoCambio").Value = 1 / Tasso
            rrcd4.Update()
            rrcd4.AddNew()
            rrcd4.Fields("dataTransazione").Value = DataPag.Text
            rrcd4.Fields("dataFattura").Value = DataDoc.Text
            rrcd4.Fields("DataReport").Value = DataPag.Text
            rrcd4.Fields("NumerofatturaAcquisto").Value = rrcd0.Fields("Numero").Value
            rrcd4.Fields("idsede").Value = Identificasede.Id_SedeGlobale
            rrcd4.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
            rrcd4.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeComp").Value
            rrcd4.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
            rrcd4.Fields("numerotransazione").Value = Reg
            rrcd4.Fields("idContatto").Value = 0
            ' The fourth row balances the third on C_ContoIrpef, again with idContatto 0 and
            ' project 10000001.
            rrcd4.Fields("idconto").Value = C_ContoIrpef
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(C_ContoIrpef)
            rrcd4.Fields("idprogetto").Value = 10000001

            rrcd4.Fields("idPagamento").Value = C_Pagamento
            rrcd4.Fields("idPagamento").Value = rrcd0.Fields("idPagamento").Value
            rrcd4.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
            rrcd4.Fields("Description").Value = C_Description

            rrcd4.Fields("Ref_Nr").Value = myStr
            rrcd4.Fields("NrPr").Value = ""
            rrcd4.Fields("Quantita").Value = 0
            rrcd4.Fields("IdProgettoAdmin").Value = 0

            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0

            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = rrcd0.Fields("RitFisc").Value
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = rrcd0.Fields("RitFisc").Value
            End If
            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If

            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                rrcd4.Fields("importoprelievi").Value = 0
            End If

            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                rrcd4.Fields("importodepositi").Value = 0
            End If
            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("definito").Value = 0
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0

            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * Tasso
            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * Tasso
            rrcd4.Fields("IsoValuta").Value = Iso
            rrcd4.Fields("TassoCambio").Value = 1 / Tasso
            rrcd4.Update()
        End If
        ' Both recordsets are closed before the commit, so the open cursors do not outlive the
        ' transaction.
        rrcd4.Close()
        rrcd0.Close()
        cn.CommitTrans()
        ' From here on, errors go back to L0. They are only reported and skipped, so a failure in
        ' the follow-up calls leaves the committed rows in place.
        On Error GoTo L0

        ' These three calls receive Reg and the site only after the commit, so they run after
        ' every row of this registration has been saved.
        P_AggiornaLoco(Reg, Identificasede.Id_SedeGlobale)
        AggiornaScadenziari(Reg, Identificasede.Id_SedeGlobale, False)

        CheckDifferenceReportNTransazione(Reg, Identificasede.Id_SedeGlobale)

        Me.Cursor = Cursors.Default
        Close_rrcd()
        On Error GoTo L0
        ' The WHERE clause has no Reg filter, so this removes any partitadoppia row, from any
        ' registration, that lacks a transaction date, report date or transaction number.
        sql = "Delete from Partitadoppia where datatransazione is NULL or datareport is null or numerotransazione is null"
        cn.Execute(sql)
        Exit Sub
' Resume Next carries on at the statement after the one that failed. A failed step in the
' follow-up calls is therefore skipped, not retried.
L0:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
' The saved SQL is the last text assigned to sql, which is the FE_Temp query even when the failure
' happens while writing a partitadoppia row.
L1:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        ' Resume clears the pending error before the cleanup. Without it, an error during cleanup
        ' could not be handled.
        Resume L2
L2:
        ' Cleanup steps may fail on their own, for example when there is no pending AddNew or a
        ' recordset was never opened, so each one is attempted in turn.
        On Error Resume Next
        ' CancelUpdate drops the row begun with AddNew but not yet saved. RollbackTrans then
        ' removes every row already saved with Update since BeginTrans.
        rrcd4.CancelUpdate()
        cn.RollbackTrans()
        rrcd4.Close()
        rrcd0.Close()
        Me.Cursor = Cursors.Default
    End Sub
End Class
