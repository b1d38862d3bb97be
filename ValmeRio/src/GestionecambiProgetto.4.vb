' Recomputes the euro amounts of foreign-currency accounting rows from exchange rates, by building
' UPDATE statements as text and running them on the shared connection cn. Applica_MP reads each
' rate period stored in cambi for the current project and currency, and for each one updates a
' table whose name is built from NomePc (through Applica_Temporanea) and then the accounting table
' named by NomeContabilità. Applica_direttoValutaNew applies one given rate to PartitaDoppiaValuta
' across a whole date range. Both rely on module state (Id_Progetto, the sql and TblOutput
' buffers, rrcd30, Passo_attuale and Passi) and both finish by calling ControllaQuadratura over
' the same dates.
Partial Module GestionecambiProgetto

    ''' <summary>
    ''' Tasso is used as a multiplier, so the caller passes euros per currency unit, not the stored
    ''' rate.
    ''' </summary>
    Private Sub Applica_Temporanea(ByRef C_Valuta As Double, ByRef Inizio As Date, ByRef Fine As Date, ByRef Tasso As Double, ByRef Option5 As Boolean, ByRef DataF As Integer)

        Dim NomeTistrana As String
        Dim datuLimite As String

        ' Any failure, including a failing Execute, is skipped silently here, with no message as
        ' Applica_MP would show.
        On Error Resume Next

        NomeTistrana = ("InserimentoProgetto" & Controlla_stringa(NomePc))

        ' The returned text goes into the SQL unchanged after ">", so DataStartElaborazioneCambi
        ' must already yield a date literal.
        datuLimite = DataStartElaborazioneCambi()

        Dim F1 As String

        ' A Double turns into text using the current culture; under a comma separator 0.8 becomes
        ' "0,8", and the Replace makes it "0.8" so SQL reads it as one number.
        F1 = Tasso
        F1 = Replace(F1, ",", ".")

        sql = " update " & NomeTistrana & " set  "
        sql = sql & vbCrLf & " europrelievi = round(importoprelievi *  " & F1 & ", 2),"
        sql = sql & vbCrLf & " eurodepositi = round(importodepositi *  " & F1 & ", 2)"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " (Definito =0 or Definito is null) "
        sql = sql & vbCrLf & " and "

        sql = sql & vbCrLf & " ( "

        ' The filtered date column is chosen the same way in every update here: DataF = 1 uses
        ' datafattura, otherwise Option5 picks DataReport, else DataTransazione.
        If DataF = 1 Then
            sql = sql & vbCrLf & " datafattura "
        Else
            If Option5 = True Then
                sql = sql & vbCrLf & " DataReport "
            Else
                sql = sql & vbCrLf & " DataTransazione "
            End If
        End If

        sql = sql & vbCrLf & " between " & StringaData(Inizio)
        sql = sql & vbCrLf & " AND " & StringaData(Fine)

        sql = sql & vbCrLf & ") "

        sql = sql & vbCrLf & "and ("
        sql = sql & vbCrLf & " DataTransazione "
        sql = sql & vbCrLf & " > " & datuLimite
        sql = sql & vbCrLf & " ) "

        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " IdValuta = " & C_Valuta
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " Idprogettorendiconto = " & Id_Progetto & ")"

        cn.Execute(sql)

    End Sub
    ''' <summary>
    ''' Walks the stored rate periods from latest to earliest start and reprices the rows of each
    ''' period, so where periods overlap, the one starting earliest is applied last and its values
    ''' stay.
    ''' </summary>
    Public Sub Applica_MP(ByRef C_Valuta As Double, ByRef DataInizio As Date, ByRef DataFine As Date, ByRef Option5 As Boolean, ByRef DataF As Integer)

        Dim Tasso As Double
        Dim TassoCalcolato As Double

        If IsNt(NomeContabilità) Then
            NomeContabilità = ("Partitadoppia")
        End If

        ' DataDef is module state and is filled only while unset, so later calls reuse it even if
        ' Id_Progetto has changed.
        If IsNt(DataDef) Then

            ' The date DataStartElaborazione writes as SQL text: the project's locked date, or
            ' LaDataDef when there is no project.
            DataDef = If(IsNt(Id_Progetto), LaDataDef(), LaDataDefProgetto(Id_Progetto))

        End If

        Passo_attuale = 0

        TblOutput = "select * from cambi  "
        TblOutput = TblOutput & " where "
        TblOutput = TblOutput & " (("
        TblOutput = TblOutput & " Inizio "
        TblOutput = TblOutput & " BETWEEN " & StringaData(DataInizio)
        TblOutput = TblOutput & " AND " & StringaData(DataFine)
        TblOutput = TblOutput & " )"
        TblOutput = TblOutput & " ) "
        TblOutput = TblOutput & " AND ("
        TblOutput = TblOutput & " ("
        TblOutput = TblOutput & " IdValuta = " & C_Valuta
        TblOutput = TblOutput & " ) AND"
        TblOutput = TblOutput & " ("
        TblOutput = TblOutput & " IdProgetto = " & Id_Progetto
        TblOutput = TblOutput & " ))"
        TblOutput = TblOutput & " order by idprogetto,idValuta,Inizio desc,Fine desc "

        On Error Resume Next

        ' Closing first lets rrcd30 be reopened; the error raised when it is not open is ignored.
        rrcd30.Close()

        On Error GoTo L1

        rrcd30.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' If Open fails, L1 shows the message and resumes here, where the closed state ends the
        ' method.
        If rrcd30.State <> ADODB.ObjectStateEnum.adStateOpen Then Exit Sub

        Do While Not rrcd30.EOF
            If rrcd30.EOF Or rrcd30.BOF Then Exit Do
            Tasso = 0
            TassoCalcolato = 0
            ' The stored rate is currency units per euro and is inverted into a multiplier: Tasso
            ' 1.25 gives 0.8, so an amount of 100 becomes 80.00. Each value falls back to the
            ' other field when its own is null.
            If Not IsNt(rrcd30.Fields("Tasso").Value) Then
                Tasso = 1 / rrcd30.Fields("Tasso").Value
            Else
                Tasso = 1 / rrcd30.Fields("TassoCalcolato").Value
            End If
            If Not IsNt(rrcd30.Fields("TassoCalcolato").Value) Then
                TassoCalcolato = 1 / rrcd30.Fields("TassoCalcolato").Value
            Else
                TassoCalcolato = 1 / rrcd30.Fields("Tasso").Value
            End If
            If IsNt(Tasso) Or Tasso = 1 Then
                Tasso = TassoCalcolato
            End If
            If IsNt(TassoCalcolato) Then
                TassoCalcolato = 1
            End If

            ' From here on, an error such as a division by a zero rate shows a message and
            ' execution resumes at the next statement, so the loop continues.
            On Error GoTo L1

            ' The per-machine table is repriced with the same multiplier and period before the
            ' accounting table.
            Applica_Temporanea(C_Valuta, CType(rrcd30.Fields("Inizio").Value, Date), CType(rrcd30.Fields("Fine").Value, Date), TassoCalcolato, Option5, DataF)

            Dim F3 As String

            F3 = TassoCalcolato
            F3 = Replace(F3, ",", ".")

            ' Only rows that are not Definito, not SezIva and dated after DataDef get new euro
            ' amounts.
            sql = " update " & NomeContabilità & " set  "
            sql = sql & vbCrLf & " europrelievi = round(importoprelievi *  " & F3 & ", 2),"
            sql = sql & vbCrLf & " eurodepositi = round(importodepositi *  " & F3 & ", 2)"
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & " (Definito =0 or Definito is null) "

            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " (SezIva =0 or SezIva is null) "
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( "

            If DataF = 1 Then
                sql = sql & vbCrLf & " datafattura "
            Else
                If Option5 = True Then
                    sql = sql & vbCrLf & " DataReport "
                Else
                    sql = sql & vbCrLf & " datatransazione "
                End If
            End If

            sql = sql & vbCrLf & " between " & StringaData(rrcd30.Fields("Inizio").Value)
            sql = sql & vbCrLf & " AND " & StringaData(rrcd30.Fields("Fine").Value)

            sql = sql & vbCrLf & ") "

            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " DataTransazione "
            sql = sql & vbCrLf & " > " & StringaData(DataDef)
            sql = sql & vbCrLf & " ) "

            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " IdValuta = " & C_Valuta
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " Idprogettorendiconto = " & Id_Progetto
            sql = sql & vbCrLf & ")"

            On Error GoTo L1

            cn.Execute(sql)
            '''''Aggiorna anche l'Area report IVA
            sql = " update " & NomeContabilità & " set  "
            sql = sql & vbCrLf & " AvereRendiconto = round(importoprelievi * " & F3 & ", 2),"
            sql = sql & vbCrLf & " DareRendiconto = round(importodepositi *  " & F3 & ", 2)"
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " (ReportLocked =0 or ReportLocked is null) "
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( "

            If DataF = 1 Then
                sql = sql & vbCrLf & " datafattura "
            Else
                If Option5 = True Then
                    sql = sql & vbCrLf & " DataReport "
                Else
                    sql = sql & vbCrLf & " datatransazione "
                End If
            End If

            sql = sql & vbCrLf & " between " & StringaData(rrcd30.Fields("Inizio").Value)
            sql = sql & vbCrLf & " AND " & StringaData(rrcd30.Fields("Fine").Value)

            sql = sql & vbCrLf & ") "

            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " IdValuta = " & C_Valuta
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " (Idprogettorendiconto = " & Id_Progetto
            sql = sql & vbCrLf & ")"

            On Error GoTo L1

            cn.Execute(sql)

            '''''Aggiorna anche l'Area report IVA 1/1000

            sql = " update " & NomeContabilità & " set  "
            ' The stored rate is the inverse of the multiplier F3, currency units per euro, so a
            ' second run over the same rows writes the same rate.
            sql = sql & vbCrLf & " tassocambio = 1/" & F3
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " (ReportLocked =0 or ReportLocked is null) "
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( "

            If DataF = 1 Then
                sql = sql & vbCrLf & " datafattura "
            Else
                If Option5 = True Then
                    sql = sql & vbCrLf & " DataReport "
                Else
                    sql = sql & vbCrLf & " datatransazione "
                End If
            End If

            sql = sql & vbCrLf & " between " & StringaData(rrcd30.Fields("Inizio").Value)
            sql = sql & vbCrLf & " AND " & StringaData(rrcd30.Fields("Fine").Value)

            sql = sql & vbCrLf & ") "

            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " IdValuta = " & C_Valuta
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " (Idprogettorendiconto = " & Id_Progetto
            sql = sql & vbCrLf & ")"

            On Error GoTo L1

            cn.Execute(sql)
            ' When the count passes the bar's Maximum it wraps to 0, so setting Value never goes
            ' out of range.
            Passo_attuale = Passo_attuale + Passi
            If IsLd("cambi") Then
                If Passo_attuale > Cambi.ProgressBar1.Maximum Then
                    Passo_attuale = 0
                End If
                Cambi.ProgressBar1.Value = Passo_attuale
            End If
            If IsLd("cambi_applica") Then
                If Passo_attuale > Cambi_applica.ProgressBar1.Maximum Then
                    Passo_attuale = 0
                End If
                Cambi_applica.ProgressBar1.Value = Passo_attuale
            End If
            rrcd30.MoveNext()
        Loop
        ' The recordset is closed before the balance check so rrcd30 is free for later use.
        rrcd30.Close()


        '''''''''Controllo Quadratura tra PD e Progetto

        ControllaQuadratura(DataInizio, DataFine, 0, Id_Progetto, 0, False, 0, 0)

        On Error Resume Next

        Exit Sub
        Resume Next

' Resume Next continues after the statement that failed, so one bad rate row does not stop the
' remaining statements.
L1:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Applies a single rate to every matching row in the range in one statement; unlike
    ''' Applica_MP, the rate is used as a divisor, in currency units per euro.
    ''' </summary>
    Public Sub Applica_direttoValutaNew(ByRef C_Valuta As Double, ByRef TassoCalcolato As Decimal, ByRef DataInizio As Date, ByRef DataFine As Date, ByRef Option5 As Boolean, ByRef DataF As Integer)

        '''''New Applica tasso (15/05/2010)

        If IsNt(NomeContabilità) Then
            NomeContabilità = ("Partitadoppia")
        End If

        ' Both progress bars restart from 0 before the single step below.
        If IsLd("cambidiretti") Then
            CambiDiretti.ProgressBar1.Value = 0
        End If
        If IsLd("cambi") Then
            Cambi.ProgressBar1.Value = 0
        End If
        Passo_attuale = 0

        Dim datuLimite As String

        datuLimite = DataStartElaborazioneCambi()

        ' Because the parameter is ByRef, a default of 1 is also written back to the caller's
        ' variable.
        If IsNt(TassoCalcolato) Then
            TassoCalcolato = 1
        End If

        ' The table is always PartitaDoppiaValuta here, not NomeContabilità.
        sql = " update PartitaDoppiaValuta set  "
        ' The rate is truncated to six decimals and sent as a whole number: 1.2345678 gives
        ' 1234567, so 100 becomes round(100 * 1000000 / 1234567, 2) = 81.00. Being whole, the
        ' number's text has no decimal separator, so no comma replacement is needed. A rate below
        ' 0.000001 truncates to 0 and makes the SQL divide by zero.
        sql = sql & vbCrLf & " europrelievi = round(importoprelievi * 1000000/ " & Int(TassoCalcolato * 1000000) & ", 2),"
        sql = sql & vbCrLf & " eurodepositi = round(importodepositi * 1000000/ " & Int(TassoCalcolato * 1000000) & ", 2)"
        ' The .0 keeps the division from being integer division; with the example above the stored
        ' rate is 1.23.
        sql = sql & vbCrLf & ", tassocambio = round(" & Int(TassoCalcolato * 1000000) & "/1000000.0, 2)"

        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " (Definito =0 or Definito is null) "
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " (SezIva =0 or SezIva is null) "
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " ( "

        If DataF = 1 Then
            sql = sql & vbCrLf & " datafattura "
        Else
            If Option5 = True Then
                sql = sql & vbCrLf & " DataReport "
            Else
                sql = sql & vbCrLf & " datatransazione "
            End If
        End If

        sql = sql & vbCrLf & " between " & StringaData(DataInizio)
        sql = sql & vbCrLf & " AND " & StringaData(DataFine)
        sql = sql & vbCrLf & ") "

        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " DataTransazione "
        sql = sql & vbCrLf & " > " & datuLimite
        sql = sql & vbCrLf & " ) "

        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " IdValuta = " & C_Valuta
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " Idprogettorendiconto = " & Id_Progetto
        sql = sql & vbCrLf & ")"

        ' No error handler is active yet, so a failing Execute raises to the caller.
        cn.Execute(sql)

        ' The whole range counts as one progress step, wrapping to 0 past Maximum as in
        ' Applica_MP.
        Passo_attuale = Passo_attuale + Passi

        If IsLd("cambi") Then

            If Passo_attuale > Cambi.ProgressBar1.Maximum Then
                Passo_attuale = 0
            End If

            Cambi.ProgressBar1.Value = Passo_attuale

        End If
        If IsLd("cambi_applica") Then
            If Passo_attuale > Cambi_applica.ProgressBar1.Maximum Then
                Passo_attuale = 0
            End If
            Cambi_applica.ProgressBar1.Value = Passo_attuale

        End If

        TblOutput = TblOutput & " IdValuta = " & C_Valuta
        TblOutput = TblOutput & " and "
        TblOutput = TblOutput & " Idprogettorendiconto = " & Id_Progetto

        '''''''''Controllo Quadratura tra PD e Progetto

        ControllaQuadratura(DataInizio, DataFine, 0, Id_Progetto, C_Valuta, False, 0, 0)

        On Error Resume Next

        Exit Sub
        Resume Next
        Resume Next

    End Sub

End Module
