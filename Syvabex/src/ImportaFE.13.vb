' Posts an imported invoice, staged in the per-computer table FE_Temp plus NomePc, as one numbered
' double-entry transaction in partitadoppia. LggRegistra takes a new transaction number, stamps it
' with site, payment and document number on every staged row, then writes one supplier line for
' the document total and one line per group of staged rows with a nonzero amount. Both kinds of
' line go through the recordset rrcd4 inside one database transaction. After the commit it runs
' the follow-up updates for that transaction number and deletes journal rows that lack a date or
' number.
Imports ADODB

Partial Public Class ImportaFE
    Inherits System.Windows.Forms.Form

    Private Sub LggRegistra()

        On Error GoTo Err_

        Dim ConteggioDellaTransazione As Long
        Dim Numero As String
        Dim C_Valuta As String
        Dim C_Conto As Double
        Dim C_Description_R_A As String
        Dim C_NomeFile As String
        Dim Found As Integer
        Dim ricerca As Integer
        Dim InTransazione As Boolean


        ' The site id must be set before it is written into the staged rows and journal lines
        ' below.
        If IsNt(Id_SedeGlobale) = True Then Call IdSedeGlobal()


        ' The transaction number is the value that AggiornaProgressivoPrimaNota leaves in
        ' ConteggioDellaTransazione. Every line written below reuses it.
        Call AggiornaProgressivoPrimaNota(ConteggioDellaTransazione)


        MsgBox("Num. Reg. " & ConteggioDellaTransazione)


        N_transizioneRipartita = ConteggioDellaTransazione



        ' These updates have no WHERE clause, so every staged row gets the same transaction
        ' number, site and payment.
        sql = " UPDATE FE_Temp" & NomePc & " SET NumeroTransazione =" & ConteggioDellaTransazione & ", IdSede = " & Id_SedeGlobale
        cn.Execute(sql)



        sql = " UPDATE FE_Temp" & NomePc & " SET idPagamento =" & C_Pagamento

        cn.Execute(sql)

        ' Closes the shared recordsets before rrcd0 is opened again.
        Call Close_rrcd()

        On Error GoTo Err_
        sql = " Select "
        sql = sql & vbCrLf & " *"
        sql = sql & vbCrLf & " FROM FE_Temp" & NomePc & " As F"
        sql = sql & vbCrLf & " WHERE Not F.NomeSocietà Is NULL"
        sql = sql & vbCrLf & " ORDER BY ID"

        ' The lowest-ID row with a company name supplies the document number. If no such row
        ' exists, the routine ends before any journal line is written.
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd0.EOF Then rrcd0.Close() : Exit Sub


        Numero = rrcd0!Numero.Value
        rrcd0.Close()

        ' Makes the number uniform across all staged rows, so the grouping below does not split on
        ' differing numbers. The value goes through Apostrofo before being quoted in the SQL.
        sql = " UPDATE FE_Temp" & NomePc & " SET Numero ='" & Apostrofo(Numero) & "'"
        cn.Execute(sql)

        sql = " Select "
        sql = sql & vbCrLf & " *"
        sql = sql & vbCrLf & " FROM FE_Temp" & NomePc & " As F"
        sql = sql & vbCrLf & " WHERE Not F.NomeSocietà Is NULL"
        sql = sql & vbCrLf & " ORDER BY ID"

        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' The tax lines use the staged Causale cut to 60 characters. Without one, they use the
        ' same company, number and date text as the supplier line.
        If IsNt(rrcd0!Causale.Value) = False Then
            C_Description = Strings.Left(rrcd0!Causale.Value, 60)
        Else
            C_Description = Strings.Left(C_NomeSocietà & " Fatt." & rrcd0!Numero.Value & " " & DataDoc.Text, 60)
        End If

        ' This recordset is used only as the target for AddNew, for the supplier line and for
        ' every tax line below. The lines are written in one transaction, so a failure leaves none.
        cn.BeginTrans()
        InTransazione = True
        rrcd4.Open("select * from partitadoppia where idtransazione =0", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


        rrcd4.AddNew()

        rrcd4!dataTransazione.Value = Data.Text
        rrcd4!dataFattura.Value = DataDoc.Text
        rrcd4!DataReport.Value = Data_report.Text
        rrcd4!NumerofatturaAcquisto.Value = rrcd0!Numero.Value
        rrcd4!idsede.Value = Id_SedeGlobale
        rrcd4!idprogettorendiconto.Value = rrcd0!idprogettorendiconto.Value

        rrcd4!IdSedeCompetenza.Value = rrcd0!IdSedeComp.Value
        rrcd4!IdSedeAmm.Value = rrcd0!IdSedeAmm.Value


        rrcd4!numerotransazione.Value = ConteggioDellaTransazione

        rrcd4!idContatto.Value = rrcd0!idcontatto.Value

        ' The supplier account comes from C_Contatto. Its group and project are then derived from
        ' that account rather than taken from the staged row.
        C_Conto = IdContoRiLeggi(C_Contatto)

        rrcd4!idconto.Value = C_Conto

        rrcd4!IdGruppo.Value = Conto_Collegato(C_Conto)
        rrcd4!idprogetto.Value = Progetto_Collegato(C_Conto)


        rrcd4!idPagamento.Value = C_Pagamento

        ' This overwrites the value just assigned, so the staged row's payment id is the one
        ' stored.
        rrcd4!idPagamento.Value = rrcd0!idPagamento.Value


        rrcd4!IdValuta.Value = rrcd0!IdValuta.Value
        C_Description_R_A = Strings.Left(C_NomeSocietà & " Fatt." & rrcd0!Numero.Value & " " & DataDoc.Text, 60)
        rrcd4!Description.Value = C_Description_R_A

        C_NomeFile = NomeFileImp.Text
        ' Finds the last backslash by searching again after each hit, until IsNt reports the next
        ' search as empty. Example: for C:\fe\a.xml the hits are at 3 and 6, and Right keeps the
        ' last 11 - 6 = 5 characters, a.xml, which is then cut to 40.
        Found = InStr(1, C_NomeFile, "\")
        Do While IsNt(Found) = False
            ricerca = InStr(Found + 1, C_NomeFile, "\")
            If IsNt(ricerca) = False Then
                Found = ricerca
            Else
                Exit Do
            End If
        Loop
        C_NomeFile = Strings.Right(C_NomeFile, Len(C_NomeFile) - Found)
        C_NomeFile = Strings.Left(C_NomeFile, 40)

        rrcd4!Ref_Nr.Value = C_NomeFile
        rrcd4!NrPr.Value = ""
        rrcd4!Quantita.Value = 0
        rrcd4!IdProgettoAdmin.Value = 0

        rrcd4!importodepositi.Value = 0
        ' The supplier line carries the document total on the withdrawal (credit) side.
        rrcd4!importoprelievi.Value = rrcd0!ImportoTotaleDocumento.Value
        rrcd4!eurodepositi.Value = 0
        rrcd4!europrelievi.Value = 0

        rrcd4!europrelievi.Value = rrcd0!ImportoTotaleDocumento.Value


        If rrcd4!IdValuta.Value = 1001 Then
            rrcd4!importodepositi.Value = 0
            rrcd4!importoprelievi.Value = rrcd0!ImportoTotaleDocumento.Value
        End If

        ' Moves a negative amount to the opposite side as a positive one. Example: a total of -100
        ' leaves prelievi 0 and depositi 100.
        If rrcd4!europrelievi.Value < 0 Then
            rrcd4!eurodepositi.Value = rrcd4!europrelievi.Value * -1
            rrcd4!europrelievi.Value = 0
        End If

        If rrcd4!eurodepositi.Value < 0 Then
            rrcd4!europrelievi.Value = rrcd4!eurodepositi.Value * -1
            rrcd4!eurodepositi.Value = 0
        End If

        If rrcd4!importoprelievi.Value < 0 Then
            rrcd4!importodepositi.Value = rrcd4!importoprelievi.Value * -1
            rrcd4!importoprelievi.Value = 0
        End If

        If rrcd4!importodepositi.Value < 0 Then
            rrcd4!importoprelievi.Value = rrcd4!importodepositi.Value * -1
            rrcd4!importodepositi.Value = 0
        End If
        rrcd4!Spunta.Value = 0
        rrcd4!definito.Value = 0
        rrcd4!Correzione.Value = 0

        rrcd4!DValuta.Value = 0
        rrcd4!AValuta.Value = 0

        ' For currency id 1001, the currency amounts are set equal to the euro amounts, which were
        ' already sign-corrected.
        If rrcd4!IdValuta.Value = 1001 Then
            rrcd4!importodepositi.Value = rrcd4!eurodepositi.Value
            rrcd4!importoprelievi.Value = rrcd4!europrelievi.Value
        End If

        rrcd4!DValuta.Value = 0
        rrcd4!AValuta.Value = 0

        C_Valuta = F_ValutaIso(F_ValutaReport(rrcd4!idprogettorendiconto.Value))
        Dim ValutaiD = StringaValuta(rrcd4!IdValuta.Value)
        Dim IdRendiconto As Double = rrcd4!idprogettorendiconto.Value
        ' The rate is read for the currency and the document date within the report project of the
        ' first staged row. The tax lines reuse this rate and C_Valuta.
        Dim Cambio = F_TassoRendiconto(ValutaiD, CDate(DataDoc.Text), IdRendiconto)
        ' Report amounts are the line amounts times the rate, and TassoCambio stores the inverse.
        ' Example: with a rate of 0.5, depositi 200 gives Darerendiconto 100 and TassoCambio 2.
        rrcd4!Darerendiconto.Value = rrcd4!importodepositi.Value * Cambio
        rrcd4!AvereRendiconto.Value = rrcd4!importoprelievi.Value * Cambio

        rrcd4!IsoValuta.Value = C_Valuta
        rrcd4!TassoCambio.Value = 1 / Cambio

        rrcd4.Update()

        rrcd0.Close()
        '-------------------------- 
        '--- imposte 

        sql = " SELECT "
        ' Staged rows are merged when all the listed keys match. Each merged group becomes one
        ' journal line worth its taxable amount plus tax.
        sql = sql & vbCrLf & " SUM(ImponibileImporto) AS ImponibileImporto"
        sql = sql & vbCrLf & " , SUM(Imposta) AS Imposta"
        sql = sql & vbCrLf & " , SUM(ImponibileImporto + Imposta) AS Totale"
        ' Quantity is summed and price averaged over the temp rows of this group only.
        sql = sql & vbCrLf & " , SUM(Quantita) AS Quantita"

        sql = sql & vbCrLf & " , AVG(PrezzoUnitario) AS Prezzo"

        sql = sql & vbCrLf & " , IdProgetto"
        sql = sql & vbCrLf & " , IdProgettoRendiconto"
        sql = sql & vbCrLf & " , IdConto"
        sql = sql & vbCrLf & " , IdContattoBadge"
        sql = sql & vbCrLf & " , Badge"
        sql = sql & vbCrLf & " , IdValuta"
        sql = sql & vbCrLf & " , IdGruppo"
        sql = sql & vbCrLf & " , IdSedeComp"
        sql = sql & vbCrLf & " , IdSedeAmm"
        sql = sql & vbCrLf & " , IdContoIva"
        sql = sql & vbCrLf & " , IdTraiva"
        sql = sql & vbCrLf & " , SezIva"
        sql = sql & vbCrLf & " , TipoIva"
        sql = sql & vbCrLf & " , QuotaDeduzione"
        sql = sql & vbCrLf & " , Numero"
        sql = sql & vbCrLf & " , idPagamento"
        sql = sql & vbCrLf & " FROM  FE_Temp" & NomePc & " AS F"
        sql = sql & vbCrLf & " WHERE  "
        ' Rows with a null or zero taxable-plus-tax amount produce no journal line.
        sql = sql & vbCrLf & " (NOT (ImponibileImporto + Imposta IS NULL)) "
        sql = sql & vbCrLf & " AND (NOT (ImponibileImporto + Imposta = 0))"
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " IdProgetto"
        sql = sql & vbCrLf & " , IdProgettoRendiconto"
        sql = sql & vbCrLf & " , IdConto"
        sql = sql & vbCrLf & " , IdContattoBadge"
        sql = sql & vbCrLf & " , Badge"
        sql = sql & vbCrLf & " , IdValuta"
        sql = sql & vbCrLf & " , IdGruppo"
        sql = sql & vbCrLf & " , IdSedeComp"
        sql = sql & vbCrLf & " , IdSedeAmm"
        sql = sql & vbCrLf & " , IdContoIva"
        sql = sql & vbCrLf & " , IdTraiva"
        sql = sql & vbCrLf & " , SezIva"
        sql = sql & vbCrLf & " , TipoIva"
        sql = sql & vbCrLf & " , QuotaDeduzione"
        sql = sql & vbCrLf & " , Numero"
        sql = sql & vbCrLf & " , idPagamento"
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " IdConto"

        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        While Not rrcd0.EOF
            rrcd4.AddNew()
            rrcd4!dataTransazione.Value = Data.Text
            rrcd4!dataFattura.Value = DataDoc.Text
            rrcd4!DataReport.Value = Data_report.Text
            rrcd4!NumerofatturaAcquisto.Value = rrcd0!Numero.Value
            ' All lines written in this loop share the description chosen earlier from the first
            ' staged row.
            rrcd4!Description.Value = C_Description
            rrcd4!idsede.Value = Id_SedeGlobale
            rrcd4!idprogettorendiconto.Value = rrcd0!idprogettorendiconto.Value

            rrcd4!IdSedeCompetenza.Value = rrcd0!IdSedeComp.Value

            rrcd4!IdSedeAmm.Value = rrcd0!IdSedeAmm.Value


            rrcd4!numerotransazione.Value = ConteggioDellaTransazione

            ' These lines have no contact. On accounts that use a badge, the staged badge is
            ' stored instead.
            rrcd4!idContatto.Value = 0


            rrcd4!idconto.Value = rrcd0!idconto.Value


            rrcd4!idGruppo.Value = rrcd0!idGruppo.Value
            rrcd4!idprogetto.Value = rrcd0!idProgetto.Value
            If F_UsaBadge(rrcd4!idconto.Value) Then
                rrcd4!Badge.Value = rrcd0!Badge.Value
                rrcd4!idContatto.Value = 0
            End If


            rrcd4!idPagamento.Value = rrcd0!idPagamento.Value



            rrcd4!IdValuta.Value = rrcd0!IdValuta.Value

            rrcd4!Ref_Nr.Value = C_NomeFile
            rrcd4!NrPr.Value = ""
            rrcd4!Quantita.Value = rrcd0!Quantita.Value
            rrcd4!Prezzo.Value = rrcd0!Prezzo.Value
            rrcd4!IdProgettoAdmin.Value = 0

            ' The grouped total goes on the deposit (debit) side, opposite to the supplier line. A
            ' negative group total is flipped to withdrawals by the sign checks below.
            rrcd4!importodepositi.Value = rrcd0!Totale.Value
            rrcd4!importoprelievi.Value = 0
            rrcd4!eurodepositi.Value = rrcd0!Totale.Value
            rrcd4!europrelievi.Value = 0


            If rrcd4!IdValuta.Value = 1001 Then
                rrcd4!importodepositi.Value = rrcd0!Totale.Value
                rrcd4!importoprelievi.Value = 0
            End If


            ' Here the 1001 copy runs before the sign checks, while the supplier line runs it
            ' after them. A negative total is still flipped on both the currency and euro columns,
            ' because each pair is checked separately.
            If rrcd4!IdValuta.Value = 1001 Then
                rrcd4!importodepositi.Value = rrcd4!eurodepositi.Value
                rrcd4!importoprelievi.Value = rrcd4!europrelievi.Value
            End If

            If rrcd4!europrelievi.Value < 0 Then
                rrcd4!eurodepositi.Value = rrcd4!europrelievi.Value * -1
                rrcd4!europrelievi.Value = 0
            End If

            If rrcd4!eurodepositi.Value < 0 Then
                rrcd4!europrelievi.Value = rrcd4!eurodepositi.Value * -1
                rrcd4!eurodepositi.Value = 0
            End If

            If rrcd4!importoprelievi.Value < 0 Then
                rrcd4!importodepositi.Value = rrcd4!importoprelievi.Value * -1
                rrcd4!importoprelievi.Value = 0
            End If

            If rrcd4!importodepositi.Value < 0 Then
                rrcd4!importoprelievi.Value = rrcd4!importodepositi.Value * -1
                rrcd4!importodepositi.Value = 0
            End If

            rrcd4!Spunta.Value = 0
            rrcd4!definito.Value = 0
            rrcd4!Correzione.Value = 0

            rrcd4!DValuta.Value = 0
            rrcd4!AValuta.Value = 0

            rrcd4!Darerendiconto.Value = rrcd4!importodepositi.Value * Cambio
            rrcd4!AvereRendiconto.Value = rrcd4!importoprelievi.Value * Cambio

            rrcd4!IsoValuta.Value = C_Valuta
            rrcd4!TassoCambio.Value = 1 / Cambio


            rrcd4.Update()
            rrcd0.MoveNext()
        End While
        ' The commit comes only after every line is updated. A failure before this point goes to
        ' Err_, which rolls back all the lines.
        rrcd4.Close()
        cn.CommitTrans()
        InTransazione = False

        rrcd0.Close()

        Call Close_rrcd()

        ' These follow-up routines run outside the transaction and are passed the transaction
        ' number and site just used.
        Call SalvaAnagrafica()

        Call P_AggiornaLoco(ConteggioDellaTransazione, Id_SedeGlobale)


        Call AggiornaScadenziari(ConteggioDellaTransazione, Id_SedeGlobale, False)

        CheckDifferenceReportNTransazione(ConteggioDellaTransazione, Id_SedeGlobale)


        Cursor = Cursors.Default

        Call Close_rrcd()

        On Error GoTo Err_
        ' The delete is not limited to this transaction number. It removes every partitadoppia row
        ' missing a transaction date, report date or transaction number.
        sql = "Delete from Partitadoppia where datatransazione is NULL or datareport is null or numerotransazione is null"
        cn.Execute(sql)

        Exit Sub

' Each error shows its message, logs the last SQL and stops the registration: a line still
' being added is dropped, the journal lines already written are rolled back and the recordsets
' are closed.
Err_:
        ' The SQL saved here is whichever statement was built last, which may not be the one that
        ' failed.
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Chiudi
Chiudi:
        ' Errors are ignored from here on, so cleanup continues even when there is no pending
        ' AddNew or no open recordset.
        On Error Resume Next
        rrcd4.CancelUpdate()
        ' The flag is set only between BeginTrans and CommitTrans, so a rollback is attempted only
        ' when a transaction is open.
        If InTransazione Then cn.RollbackTrans()
        Call Close_rrcd()
    End Sub
End Class
