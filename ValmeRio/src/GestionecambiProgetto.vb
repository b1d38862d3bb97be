' Exchange-rate helpers for project bookkeeping. They read and write through the shared connection
' cn, the shared sql and TblOutput strings, and the ledger table named in NomeContabilità, which
' falls back to Partitadoppia when empty. ApplicaTassoCalcolatoX spreads a computed rate over a
' project's unlocked ledger rows for one currency and period. TassoLifo derives a
' currency-per-euro rate for an amount from net loads on the transfer account, newest first.
' Aggiorna_Ultimo_Cambio_MP records the rate in cambi, CaricaPartitadoppiaValuta rebuilds the
' PartitaDoppiaValuta copy of a project's rows, and DesValuta returns a currency description.
Partial Module GestionecambiProgetto
    Dim CassaLoco As Double
    Dim BancaLoco As Double
    Dim CTransf As Double
    Dim CTransf1 As Double
    Dim CTerzi1 As Double
    Dim CTerzi As Double
    Dim CDonor As Integer
    Dim DataComodo As Date
    Dim C_Conto As Double
    Dim P As Double
    Dim InizioD As Date
    Dim FineD As Date
    Dim PP As Double
    Dim P1 As Double
    Dim PP1 As Double
    Dim NumFifo As Integer
    Dim Rig As Integer
    Dim Col As Integer
    Dim N As Integer
    Dim z As Integer
    Dim rr As Integer
    Dim Ssql As String
    Private RcdClone As New ADODB.Recordset
    Dim ImportoValuta As Double
    Dim ImportoEuro As Double
    Dim MemoryValuta As String
    Dim ResiduoValuta As Double
    Dim ResiduoEuro As Double
    Dim Proporzione As Double


    ''' <summary>
    ''' Runs three UPDATEs in a fixed order: euro amounts, then report debit and credit, then the
    ''' stored reciprocal rate. Only CValutaRic, InizioRic and FineRic, with C_Progetto, Check2 and
    ''' Option5, shape the filters. DataInizio, DataFine and C_val play no part in the queries.
    ''' </summary>
    Public Sub ApplicaTassoCalcolatoX(ByRef C_Progetto As Double, ByRef TassoCalcolato As Double, ByRef CValutaRic As Object, ByRef InizioRic As Object, ByRef FineRic As Object, ByRef Check2 As Boolean,
                                  ByRef Option5 As Boolean _
                               , ByRef DataInizio As Date, ByRef DataFine As Date, ByVal C_val As Double)

        ' tasso calcolato sul rendiconto
        Dim mValuta As Double
        Dim mInizio As Date
        Dim mFine As Date

        ' The Object arguments are converted to typed locals here. A value that cannot convert
        ' raises an error, which goes to the handler below.
        mValuta = CValutaRic
        mInizio = InizioRic
        mFine = FineRic

        Dim DataBilancio As String
        Dim DataReportLock As Date

        DataBilancio = DataStartElaborazioneCambi()
        ' When set, this lock date limits the second and third updates to transactions dated after
        ' it.
        DataReportLock = F_dataReportLocked(C_Progetto)
        ' Each failing statement shows its message, and Resume Next moves on to the next
        ' statement. A failed UPDATE therefore does not stop the later ones.
        On Error GoTo errore
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"


        'riempiamo gli importi in euro totali e i residui
        Dim StrTasso As String
        ' The rate becomes a string in the current culture, so a decimal comma is swapped for a
        ' dot to form a valid SQL literal, for example 1,25 becomes 1.25.
        StrTasso = TassoCalcolato
        StrTasso = Replace(StrTasso, ",", ".")

        ' Euro columns are set to the currency amount times the rate, rounded to 2 decimals. This
        ' applies only to rows that are not Definito, not ReportLocked and not SezIva. For
        ' example, importoprelievi 100 at rate 1.25 gives europrelievi 125.00.
        sql = " update " & NomeContabilità & " set  "
        sql = sql & vbCrLf & " europrelievi = round(importoprelievi * " & StrTasso & ",2)"
        sql = sql & vbCrLf & ", eurodepositi = round(importodepositi * " & StrTasso & ",2)"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " (Definito =0 or Definito is null) "
        sql = sql & vbCrLf & " And (ReportLocked=0 Or ReportLocked IS NULL)"
        sql = sql & vbCrLf & " and  (SezIva =0 or SezIva is null) "

        ' The project filter is added only when C_Progetto is set. When S_Unione is true,
        ' Stringa_Unione is appended inside the same parentheses and extends the project
        ' condition.
        If IsNt(C_Progetto) <> True Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " (idprogettorendiconto = " & C_Progetto
            If S_Unione Then sql = sql & Stringa_Unione
            sql = sql & vbCrLf & ")"
        End If

        sql = sql & vbCrLf & " and ( "
        ' The period is tested on datafattura when Check2 is set, else on datatransazione when
        ' Option5 is set, else on DataReport. All three updates repeat this choice.
        If Check2 Then
            sql = sql & vbCrLf & " datafattura "
        Else
            If Option5 = True Then
                sql = sql & vbCrLf & " datatransazione "
            Else
                sql = sql & vbCrLf & " DataReport "
            End If
        End If


        ' The cut-off in the next condition uses Id_DataBilancio, concatenated without
        ' StringaData, so it must already be a valid SQL date expression.
        DataBilancio = Id_DataBilancio
        sql = sql & vbCrLf & " between " & StringaData(mInizio) & " AND " & StringaData(mFine) & ") "
        sql = sql & vbCrLf & " and  (   datatransazione   >  " & DataBilancio & " )"

        sql = sql & vbCrLf & " and  (idValuta = " & mValuta & " )"


        cn.Execute(sql)


        ' AvereRendiconto is filled from prelievi and DareRendiconto from depositi at the same
        ' rate. Unlike the first update, this one ignores Definito, SezIva and the balance
        ' cut-off. It always filters on C_Progetto.
        sql = " update " & NomeContabilità & " set  "
        sql = sql & vbCrLf & " AvereRendiconto = round(importoprelievi *  " & StrTasso & ", 2)"
        sql = sql & vbCrLf & ", DareRendiconto = round(importodepositi  *  " & StrTasso & " , 2) "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & "  (ReportLocked=0 Or ReportLocked IS NULL)"

        If IsNt(DataReportLock) <> True Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " datatransazione > " & StringaData(DataReportLock)
        End If
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " (idprogettorendiconto = " & C_Progetto
        If S_Unione Then sql = sql & Stringa_Unione
        sql = sql & vbCrLf & ") and ( "
        If Check2 Then
            sql = sql & vbCrLf & " datafattura "
        Else
            If Option5 = True Then
                sql = sql & vbCrLf & " datatransazione "
            Else
                sql = sql & vbCrLf & " DataReport "
            End If
        End If
        sql = sql & vbCrLf & " between " & StringaData(mInizio) & " AND " & StringaData(mFine)

        sql = sql & vbCrLf & ") "
        sql = sql & vbCrLf & " and  (idValuta = " & mValuta & " )"
        cn.Execute(sql)
        '
        StrTasso = 1 / TassoCalcolato
        StrTasso = Replace(StrTasso, ",", ".")

        sql = " Update " & NomeContabilità & " set TassoCambio= " & StrTasso
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & "  (idValuta = " & mValuta & " )"
        If IsNt(DataReportLock) <> True Then sql = sql & vbCrLf & " and   datatransazione > " & StringaData(DataReportLock)


        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " (idprogettorendiconto = " & C_Progetto
        If S_Unione Then sql = sql & Stringa_Unione
        sql = sql & vbCrLf & ") and ( "
        If Check2 Then
            sql = sql & vbCrLf & " datafattura "
        Else
            If Option5 = True Then
                sql = sql & vbCrLf & " datatransazione "
            Else
                sql = sql & vbCrLf & " DataReport "
            End If
        End If
        sql = sql & vbCrLf & " between " & StringaData(mInizio) & " AND " & StringaData(mFine)
        sql = sql & vbCrLf & ") "
        sql = sql & vbCrLf & " And (ReportLocked=0 Or ReportLocked IS NULL)"

        cn.Execute(sql)

        Exit Sub
Errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Returns 1 for currency 1001 or a missing currency, and 0 when another input is missing.
    ''' Otherwise it sums net currency and euro per date on the transfer account, for dates up to
    ''' DataOperazione. Only dates where both sums are positive are kept, newest first. The summed
    ''' currency and euro then give the rate as currency per euro.
    ''' </summary>
    Function TassoLifo(ByRef importo As Decimal, ByRef DataOperazione As Date, ByRef T_Progetto As Integer,
        ByRef T_Valuta As Integer, ByRef T_Sede As Integer) As Decimal

        Dim Ssql As String
        Dim ValutaResidua As Decimal
        Dim EuroResidua As Decimal
        Dim ImportoEuro As Decimal
        Dim Proporzione As Double
        Dim Rs As New ADODB.Recordset
        Dim DataOperazione1 As Date
        'Trova il tasso LIFO
        TassoLifo = 1

        If T_Valuta = 1001 Then Exit Function
        If IsNt(T_Valuta) Then Exit Function

        TassoLifo = 0
        On Error GoTo Errore
        If IsNt(importo) Then Exit Function

        If IsNt(T_Sede) Then Exit Function
        If IsNt(T_Progetto) Then Exit Function
        If IsNt(DataOperazione) Then Exit Function


        Ssql = " SELECT "
        Ssql = Ssql & " datatransazione,"
        Ssql = Ssql & " Sum(importoprelievi-importodepositi) AS ValutaCaricata, "
        Ssql = Ssql & " Sum(europrelievi-eurodepositi) AS EuroCaricato"
        Ssql = Ssql & " FROM " & NomeContabilità & "   "
        Ssql = Ssql & " INNER JOIN Valute AS V ON idValuta = V.Id"
        Ssql = Ssql & " where "

        ' Moving to the next day lets the strict less-than include the whole operation day.
        ' DateSerial rolls over month ends, so 31 Jan becomes 1 Feb.
        DataOperazione1 = DateSerial(Year(DataOperazione), Month(DataOperazione), Day(DataOperazione) + 1)
        Ssql = Ssql & " (datatransazione < " & StringaData(DataOperazione1) & " )"

        Ssql = Ssql & " and "

        Ssql = Ssql & " idconto = " & F_ContoTransfers()

        ' The competence site is compared with the shared C_SedeCompetenza, while T_Sede
        ' constrains only idsedeamm.
        If IsNt(T_Sede) = False Then
            Ssql = Ssql & " and (idsedecompetenza = " & C_SedeCompetenza & ")"
            Ssql = Ssql & " and (idsedeamm = " & T_Sede & ")"
        End If

        If IsNt(T_Progetto) = False Then
            Ssql = Ssql & " and"
            Ssql = Ssql & " idProgettorendiconto = " & T_Progetto
        End If
        Ssql = Ssql & " and  "
        Ssql = Ssql & " idValuta = " & T_Valuta
        ' This excludes any transaction (same NumeroTransazione and idsede) that has a line on
        ' either closing account.
        Ssql = Ssql & " and (NOT EXISTS"
        Ssql = Ssql & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
        Ssql = Ssql & "  WHERE"
        Ssql = Ssql & " (B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
        Ssql = Ssql & " and B.idsede = " & NomeContabilità & ".idsede)"
        Ssql = Ssql & " and ("
        Ssql = Ssql & " b.idconto = " & Id_contoChiusuraP()
        Ssql = Ssql & " or"
        Ssql = Ssql & " b.idconto = " & Id_contoChiusuraE()
        Ssql = Ssql & ")))  "
        Ssql = Ssql & " group by datatransazione "
        Ssql = Ssql & " having "
        Ssql = Ssql & " Sum(importoprelievi-importodepositi) >0 "
        Ssql = Ssql & " and "
        Ssql = Ssql & " Sum(europrelievi-eurodepositi) > 0"
        Ssql = Ssql & " order by datatransazione desc "

        With Rs
            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' Fallback when nothing was loaded before the date. It has no date limit and no
            ' closing-account exclusion, matches T_Sede as either competence or admin site, and
            ' requires a description starting with Trasfer. Rows come oldest first, and an empty
            ' result returns 1.
            If .EOF Then
                TassoLifo = 0
                .Close()

                Ssql = " SELECT "
                Ssql = Ssql & " datatransazione,"
                Ssql = Ssql & " Sum(importoprelievi-importodepositi) AS ValutaCaricata, "
                Ssql = Ssql & " Sum(europrelievi-eurodepositi) AS EuroCaricato"
                Ssql = Ssql & " FROM " & NomeContabilità & "   "
                Ssql = Ssql & " INNER JOIN Valute AS V ON idValuta = V.Id"
                Ssql = Ssql & " where "
                Ssql = Ssql & " idconto = " & F_ContoTransfers()
                If IsNt(T_Sede) = False Then
                    Ssql = Ssql & " and (idsedecompetenza = " & T_Sede
                    Ssql = Ssql & " or idsedeamm = " & T_Sede & ")"
                End If


                If IsNt(T_Progetto) = False Then
                    Ssql = Ssql & " and"
                    Ssql = Ssql & " idProgettorendiconto = " & T_Progetto
                End If
                Ssql = Ssql & " and  "
                Ssql = Ssql & " idValuta = " & T_Valuta
                Ssql = Ssql & " and Description like 'Trasfer%' "
                Ssql = Ssql & " group by datatransazione "
                Ssql = Ssql & " having "
                Ssql = Ssql & " Sum(importoprelievi-importodepositi) >0 "
                Ssql = Ssql & " and "
                Ssql = Ssql & " Sum(europrelievi-eurodepositi) > 0"
                Ssql = Ssql & " order by datatransazione "
                .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If .EOF OrElse IsNt(.Fields("dataTransazione").Value) Then
                    TassoLifo = 1
                    .Close()
                    Exit Function
                End If
            End If

            ' Rows are added until the running currency total equals importo. A row that would
            ' overshoot contributes only the remainder, priced at that row's own rate. Example:
            ' importo 1000, first row 600/500 euro, second row 800/640 (rate 1.25). The second row
            ' adds 400/1.25 = 320 euro, so the result is 1000/820 = 1.219512. If the rows run out
            ' first, the rate covers only what was loaded.
            Do Until ValutaResidua = importo Or .EOF
                Select Case ValutaResidua + .Fields("ValutaCaricata").Value

                    Case Is = importo
                        ValutaResidua = ValutaResidua + .Fields("ValutaCaricata").Value
                        EuroResidua = EuroResidua + .Fields("eurocaricato").Value
                    Case Is > importo
                        ImportoEuro = importo - ValutaResidua
                        ImportoEuro = Math.Round(.Fields("ValutaCaricata").Value / .Fields("eurocaricato").Value, 6)
                        Proporzione = Math.Round((importo - ValutaResidua) / ImportoEuro, 2)
                        ValutaResidua = importo
                        EuroResidua = EuroResidua + Math.Round(Proporzione, 2)
                    Case Else
                        ValutaResidua = ValutaResidua + .Fields("ValutaCaricata").Value
                        EuroResidua = EuroResidua + .Fields("eurocaricato").Value
                End Select
                .MoveNext()
            Loop
            .Close()
        End With
        ' The final rate is total currency over total euro, rounded to 6 decimals. It falls back
        ' to 1 when the result fails IsNt.
        TassoLifo = 0
        If IsNt(EuroResidua) <> True Then
            TassoLifo = FormatNumber(Math.Round(ValutaResidua / EuroResidua, 6), 6)
        End If
        If IsNt(TassoLifo) Then TassoLifo = 1
        Exit Function

' Any error is skipped and execution resumes at the statement after the failing one, so the
' function may return a partial result.
Errore:
        Resume Next
        Exit Function

    End Function

    ''' <summary>
    ''' Replaces the project's rows in PartitaDoppiaValuta with a straight copy from Partitadoppia,
    ''' always that table regardless of NomeContabilità. The handler is armed only after the delete,
    ''' so an error in the delete reaches the caller, while an insert error is shown in a message
    ''' box.
    ''' </summary>
    Public Sub CaricaPartitadoppiaValuta()
        If IsNt(Id_Progetto) Then Exit Sub
        sql = "delete  FROM PartitaDoppiaValuta   "
        sql = sql & vbCrLf & " Where "
        sql = sql & vbCrLf & "  idprogettorendiconto = " & Id_Progetto
        cn.Execute(sql)

        sql = "INSERT INTO PartitaDoppiaValuta"
        sql = sql & vbCrLf & " (NumeroTransazioneTemp, NumeroTransazione,  DataTransazione,  IDConto,  IDContatto,  IdValuta,  ImportoDepositi,  ImportoPrelievi,  Description,"
        sql = sql & vbCrLf & " Ref_Nr,  EuroDepositi,  EuroPrelievi,  IdProgetto,  DataReport,  DataFattura,  IdSede,  idsedecompetenza,  IdProgettoAdmin,  idprogettorendiconto,  idgruppo)"
        sql = sql & vbCrLf & " SELECT     Partitadoppia.NumeroTransazioneTemp,  Partitadoppia.NumeroTransazione,  Partitadoppia.DataTransazione,  Partitadoppia.IDConto,  Partitadoppia.IDContatto,  Partitadoppia.IdValuta,  Partitadoppia.ImportoDepositi,  Partitadoppia.ImportoPrelievi,  Partitadoppia.Description,  Partitadoppia.Ref_Nr,"
        sql = sql & vbCrLf & " Partitadoppia.eurodepositi , "
        sql = sql & vbCrLf & " Partitadoppia.europrelievi, "

        sql = sql & vbCrLf & " Partitadoppia.idprogetto, "
        sql = sql & vbCrLf & " Partitadoppia.DataReport, partitadoppia.datafattura,"
        sql = sql & vbCrLf & " Partitadoppia.idsede, "
        sql = sql & vbCrLf & " Partitadoppia.idsedecompetenza, "
        sql = sql & vbCrLf & " Partitadoppia.IdProgettoAdmin, "
        sql = sql & vbCrLf & " Partitadoppia.idProgettoRendiconto, "
        sql = sql & vbCrLf & " Partitadoppia.Idgruppo"
        sql = sql & vbCrLf & " from Partitadoppia where idprogettorendiconto = " & Id_Progetto


        On Error GoTo errore

        cn.Execute(sql)


        Exit Sub

errore:
        MsgBox(Err.Description)

    End Sub

    ''' <summary>
    ''' Looks up cambi rows for Id_Progetto and the currency whose Inizio or Fine lies within the
    ''' range. A period that encloses the range without either bound inside it is not matched. For
    ''' example, an existing 1 Jan–31 Dec row versus a 1 Mar–31 Mar range causes a new row to be
    ''' inserted.
    ''' </summary>
    Public Sub Aggiorna_Ultimo_Cambio_MP(ByRef DataInizio1 As Date, ByRef DataFine As Date, ByRef C_Valuta As Integer, ByRef TassoCalcolato As Double)
        Dim Rss As New ADODB.Recordset
        If IsNt(Id_Progetto) Then Exit Sub
        If IsNt(C_Valuta) Then Exit Sub
        If IsDate(DataInizio1) = False Then Exit Sub
        If IsDate(DataFine) = False Then Exit Sub
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        TblOutput = "select * from cambi  where idprogetto = " & Id_Progetto
        TblOutput = TblOutput & " and "
        TblOutput = TblOutput & " idValuta =  " & C_Valuta
        TblOutput = TblOutput & " and ("
        TblOutput = TblOutput & " inizio  "
        TblOutput = TblOutput & " BETWEEN " & StringaData(DataInizio1)
        TblOutput = TblOutput & " AND " & StringaData(DataFine)
        TblOutput = TblOutput & " or "
        TblOutput = TblOutput & " fine  "
        TblOutput = TblOutput & " BETWEEN " & StringaData(DataInizio1)
        TblOutput = TblOutput & " AND " & StringaData(DataFine)
        TblOutput = TblOutput & ")"
        TblOutput = TblOutput & " order by idprogetto,idValuta,Inizio,Fine "

        With Rss
            .Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            ' With no match, a new row is written with both Tasso and TassoCalcolato set to the
            ' computed rate.
            If .EOF = True Then
                With Rss
                    .AddNew()
                    .Fields("IdValuta").Value = C_Valuta
                    .Fields("Inizio").Value = DataInizio1
                    .Fields("idprogetto").Value = Id_Progetto
                    .Fields("Fine").Value = DataFine
                    .Fields("Tasso").Value = TassoCalcolato
                    .Fields("TassoCalcolato").Value = TassoCalcolato
                    .Update()
                    .Close()
                End With
            Else

                Do Until .EOF
                    With Rss
                        ' Matched rows always get the new TassoCalcolato. Tasso is overwritten
                        ' only when it is empty or exactly 1, so any other existing Tasso is kept.
                        If IsNt(.Fields("Tasso").Value) OrElse .Fields("Tasso").Value = 1 Then .Fields("Tasso").Value = TassoCalcolato
                        .Fields("TassoCalcolato").Value = TassoCalcolato
                        .Update()
                    End With
                    .MoveNext()
                Loop
                .Close()
            End If
        End With
    End Sub

    ''' <summary>
    ''' Returns the descrizione of the valute row with this id, or an empty string when the id fails
    ''' IsNt or no row matches.
    ''' </summary>
    Function DesValuta(ByRef IdValuta As Double) As String
        Dim rs As New ADODB.Recordset
        DesValuta = ""
        If IsNt(IdValuta) Then Exit Function
        With rs
            .Open("Select * from valute where id = " & IdValuta, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF = False Then
                DesValuta = .Fields("descrizione").Value
            End If
            .Close()
        End With
    End Function
End Module
