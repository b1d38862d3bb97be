' Copies double-entry rows from a per-machine staging table into the partitadoppia table of a
' target database, one sede and one calendar month at a time. Import_partitadoppia first asks the
' synchro database which sedi have transactions after the balance date. It then calls CaricaPdLoco
' and reads the latest transaction date in the staging table Temppartitadoppia plus NomePc. For
' each sede and month it rebuilds a stored procedure that inserts that batch and deletes it from
' staging, and then runs it. It works through module-level state such as Ssql, arrInd, NumInd,
' C_Sede and the connections cn and CnS.
Partial Module ImportaInHq1


    ''' <summary>
    ''' DbOut names the target database used in every generated statement; DbSource is only passed
    ''' on to CaricaPdLoco and to the per-date fallback. Neither is reassigned here. Any runtime
    ''' error goes to Errore, which shows the message, saves the last SQL through SalvaInTxtComando
    ''' and resumes at the next statement, so the routine keeps going after a failure.
    ''' </summary>
    Public Sub Import_partitadoppia(ByRef DbOut As String, ByRef DbSource As String)
        ' importa partitadoppia in un nuovo database
        On Error GoTo Errore
        Err.Clear()
        Ssql = ""
        NumInd = 0
        ' arrInd holds NumInd+1 entries, indexed 0 to NumInd, and is rebuilt from scratch on each
        ' call.
        ReDim arrInd(0)

        ' CnS is opened on the synchro database only for the sede query and is closed again once
        ' the list has been read.
        StringaSynchro = ApriDbSede.ConnServer & "CommandTimeOut=0;Database=" & NomeDbSynchro
        CnS.Open(StringaSynchro)
        Ssql = "select idsede from partitadoppia"

        Ssql = Ssql & vbCrLf & " where "


        ' Only sedi with transactions strictly after F_DataBilancio are considered; StringaData
        ' builds the date literal for the SQL text.
        Ssql = Ssql & vbCrLf & "  dataTransazione  > " & StringaData((F_DataBilancio))
        ' Branches are tested in order and the first match wins. When the global sede is the
        ' current one and IdSource is 1, no filter is added, so every sede is listed.
        If F_Coordinamento(Identificasede.Id_SedeGlobale) And Identificasede.Id_SedeGlobale = Id_sede And IdSource = 1 Then

        ElseIf F_Coordinamento(Identificasede.Id_SedeGlobale) And Not Identificasede.Id_SedeGlobale = Id_sede And IdSource = Id_sede Then
            ' IdSource equals the current sede: the global sede is excluded and only IdSource is
            ' kept. Because this case is tested first, an IdSource other than 1 that equals
            ' Id_sede never reaches the next branch.
            Ssql = Ssql & vbCrLf & " and not idsede = " & Identificasede.Id_SedeGlobale
            Ssql = Ssql & vbCrLf & " and  idsede =  " & IdSource
        ElseIf F_Coordinamento(Identificasede.Id_SedeGlobale) And Not Identificasede.Id_SedeGlobale = Id_sede And Not IdSource = 1 Then
            ' Any other IdSource than 1: every sede is listed except the global one and sede 1.
            Ssql = Ssql & vbCrLf & " and not idsede = " & Identificasede.Id_SedeGlobale
            Ssql = Ssql & vbCrLf & " and not idsede = 1"
        ElseIf Id_SedeGlobale = 1 Then
            ' Only sedi numbered above 1 are listed here.
            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & vbCrLf & " idsede >1"
        End If

        ' Grouping yields one row per idsede, so each sede appears only once in arrInd.
        Ssql = Ssql & vbCrLf & " group by idsede "
        With rrcd0
            .Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            NumInd = 0
            ' With no rows, arrInd(0) falls back to the current sede Id_sede, so the month loop
            ' still runs for one sede. Example: rows 2, 5, 7 give arrInd = {2, 5, 7} and NumInd =
            ' 2.
            If Not .EOF Then
                arrInd(0) = .Fields("idsede").Value
            Else
                arrInd(0) = Id_sede
            End If
            If Not .EOF Then .MoveNext()
            ' The first row is already stored; each further row grows the array by one, with
            ' Preserve keeping the earlier entries.
            Do While .State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not .EOF
                NumInd = NumInd + 1
                ReDim Preserve arrInd(NumInd)
                arrInd(NumInd) = .Fields("idsede").Value
                .MoveNext()
            Loop
            .Close()
            CnS.Close()
        End With
        ' Id_DataEsercizio is the start of the copy window, and every sede restarts from it.
        Id_DataEsercizio = F_DataEsercizio()

        CaricaPdLoco(DbOut, DbSource)


        Dim DataEsc_Ini As Date
        Dim DataEsc_finale As Date
        Dim DataEsc_Final As Date


        ' Today stays the end date only if the MAX query returns no row at all.
        DataEsc_finale = Today
        DataEsc_Ini = Id_DataEsercizio
        DataEsc_Final = DateSerial(Year(DataEsc_Ini), Month(DataEsc_Ini) + 1, 0)
        With rrcd1
            .Open("Select MAX(datatransazione) as Data from Temppartitadoppia" & NomePc, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                ' A NULL maximum means the staging table has no rows; the end is then set to 31
                ' December of the current year, so the month loop still walks the whole window.
                If Not IsDBNull(.Fields("data").Value) Then
                    DataEsc_finale = .Fields("data").Value
                Else
                    DataEsc_finale = DateSerial(Year(Today), 12, 31)
                End If
            End If

            .Close()
        End With

        Dim x As Date
        ' x keeps the end date as found here and is passed to AggiornaSynchro for every sede.
        x = DataEsc_finale

        ' If the staging data ends before the exercise start, nothing is copied, AggiornaSynchro
        ' is not called, and only the staging table is dropped.
        If DataEsc_finale < DataEsc_Ini Then

        Else
            ' Every path reaches the label ok, so the sede loop runs in all cases once the date
            ' check passes.
            If Id_SedeGlobale = 1 Then

            ElseIf F_Coordinamento(Id_SedeGlobale) And Not Id_SedeGlobale = Id_sede Then
                GoTo ok
            End If
ok:
            For PS = 0 To NumInd

                C_Sede = arrInd(PS)


                ' Reset for each sede, so every sede is copied over the same month range.
                DataEsc_Ini = Id_DataEsercizio
                DataEsc_Final = DateSerial(Year(DataEsc_Ini), Month(DataEsc_Ini) + 1, 0)
                ' Example: a start on day 10 of month 4 and a last staging date on day 20 of month
                ' 6 give three batches: days 10 to 30 of month 4, all of month 5, then days 1 to
                ' 30 of month 6. The next start, day 1 of month 7, ends the loop.
                Do While DataEsc_Ini <= DataEsc_finale




                    ' The INSERT column list and the SELECT list below must keep the same order,
                    ' because values are matched by position; a column added to one list must also
                    ' be added to the other.
                    Ssql = "INSERT INTO [" & DbOut & "].[dbo].[partitadoppia] ("
                    Ssql = Ssql & vbCrLf & "NumeroTransazioneTemp"
                    Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
                    Ssql = Ssql & vbCrLf & " ,DataTransazione"

                    Ssql = Ssql & vbCrLf & " ,IDConto"
                    Ssql = Ssql & vbCrLf & " ,IDContatto"
                    Ssql = Ssql & vbCrLf & " ,IdValuta"
                    Ssql = Ssql & vbCrLf & " ,ImportoDepositi"
                    Ssql = Ssql & vbCrLf & " ,ImportoPrelievi"
                    Ssql = Ssql & vbCrLf & " ,Description"
                    Ssql = Ssql & vbCrLf & " ,Ref_Nr"
                    Ssql = Ssql & vbCrLf & " ,EuroDepositi"
                    Ssql = Ssql & vbCrLf & " ,EuroPrelievi"
                    Ssql = Ssql & vbCrLf & " ,IdProgetto"
                    Ssql = Ssql & vbCrLf & " ,DataReport"
                    Ssql = Ssql & vbCrLf & " ,Spunta"
                    Ssql = Ssql & vbCrLf & " ,Correzione"
                    Ssql = Ssql & vbCrLf & " ,Definito"
                    Ssql = Ssql & vbCrLf & " ,IdSede"
                    Ssql = Ssql & vbCrLf & " ,IdProgettoAdmin"
                    Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
                    Ssql = Ssql & vbCrLf & " ,idSedeLocale"
                    Ssql = Ssql & vbCrLf & " ,idprogettorendiconto"
                    Ssql = Ssql & vbCrLf & " ,idgruppo"
                    Ssql = Ssql & vbCrLf & " ,SezIva"
                    Ssql = Ssql & vbCrLf & " ,TipoIva"
                    Ssql = Ssql & vbCrLf & " ,NumeroFattura"
                    Ssql = Ssql & vbCrLf & " ,NumeroFatturaAcquisto"
                    Ssql = Ssql & vbCrLf & " ,DataFattura"
                    Ssql = Ssql & vbCrLf & " ,TraIva"
                    Ssql = Ssql & vbCrLf & " ,Aliquota"
                    Ssql = Ssql & vbCrLf & " ,QuotaDeduzione"
                    Ssql = Ssql & vbCrLf & " ,IdSedeCompetenza"
                    Ssql = Ssql & vbCrLf & " ,IdSedeAmm"
                    Ssql = Ssql & vbCrLf & " ,IdPrevidenza"
                    Ssql = Ssql & vbCrLf & " ,IdImpegnoDettaglio"
                    Ssql = Ssql & vbCrLf & " ,Seleziona"
                    Ssql = Ssql & vbCrLf & " ,Badge"
                    Ssql = Ssql & vbCrLf & " ,DareRendiconto"
                    Ssql = Ssql & vbCrLf & " ,AvereRendiconto"
                    Ssql = Ssql & vbCrLf & " ,Dividi"

                    Ssql = Ssql & vbCrLf & " ,EuroDepositiInforEuro"
                    Ssql = Ssql & vbCrLf & " ,EuroPrelieviInforEuro"
                    Ssql = Ssql & vbCrLf & " ,EuroDepositiUic"
                    Ssql = Ssql & vbCrLf & " ,EuroPrelieviUic"
                    Ssql = Ssql & vbCrLf & " ,EuroCont"
                    Ssql = Ssql & vbCrLf & " ,eurobilancio"
                    Ssql = Ssql & vbCrLf & " ,EuroReport"
                    Ssql = Ssql & vbCrLf & " ,DiffCambioInforEuro"
                    Ssql = Ssql & vbCrLf & " ,DiffCambioUic"
                    Ssql = Ssql & vbCrLf & " ,IsoValuta"
                    Ssql = Ssql & vbCrLf & " ,DValuta"
                    Ssql = Ssql & vbCrLf & " ,AValuta"
                    Ssql = Ssql & vbCrLf & " ,DareBLoco"
                    Ssql = Ssql & vbCrLf & " ,AvereBLoco"
                    Ssql = Ssql & vbCrLf & " ,TassoCambio"
                    Ssql = Ssql & vbCrLf & " ,idPagamento"
                    Ssql = Ssql & vbCrLf & " ,ReportLocked"
                    Ssql = Ssql & vbCrLf & " ,Loco"
                    Ssql = Ssql & vbCrLf & " , NrRes"
                    Ssql = Ssql & vbCrLf & " , Quantita  "
                    Ssql = Ssql & vbCrLf & " , Prezzo  "
                    Ssql = Ssql & vbCrLf & " , NrPr "
                    Ssql = Ssql & vbCrLf & " , IDMacroP "
                    Ssql = Ssql & vbCrLf & " , IDModuloP  "
                    Ssql = Ssql & vbCrLf & " , IDAreaBilP "
                    Ssql = Ssql & vbCrLf & " , IDQuadroP  "
                    Ssql = Ssql & vbCrLf & " , IdBilETSP"
                    Ssql = Ssql & vbCrLf & " , IdEconP  "
                    Ssql = Ssql & vbCrLf & " , IDGruppiP  "
                    Ssql = Ssql & vbCrLf & " , EtsLocked "
                    On Error GoTo Errore
                    Ssql = Ssql & vbCrLf & " )"
                    Ssql = Ssql & vbCrLf & " SELECT "


                    Ssql = Ssql & vbCrLf & "NumeroTransazioneTemp"
                    Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
                    Ssql = Ssql & vbCrLf & " ,DataTransazione"

                    Ssql = Ssql & vbCrLf & " ,IDConto"
                    Ssql = Ssql & vbCrLf & " ,IDContatto"
                    Ssql = Ssql & vbCrLf & " ,IdValuta"
                    Ssql = Ssql & vbCrLf & " ,ImportoDepositi"
                    Ssql = Ssql & vbCrLf & " ,ImportoPrelievi"
                    Ssql = Ssql & vbCrLf & " ,Description"
                    Ssql = Ssql & vbCrLf & " ,Ref_Nr"
                    Ssql = Ssql & vbCrLf & " ,EuroDepositi"
                    Ssql = Ssql & vbCrLf & " ,EuroPrelievi"
                    Ssql = Ssql & vbCrLf & " ,IdProgetto"
                    Ssql = Ssql & vbCrLf & " ,DataReport"
                    Ssql = Ssql & vbCrLf & " ,Spunta"
                    Ssql = Ssql & vbCrLf & " ,Correzione"
                    Ssql = Ssql & vbCrLf & " ,Definito"
                    Ssql = Ssql & vbCrLf & " ,IdSede"
                    Ssql = Ssql & vbCrLf & " ,IdProgettoAdmin"
                    Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
                    Ssql = Ssql & vbCrLf & " ,idSedeLocale"
                    Ssql = Ssql & vbCrLf & " ,idprogettorendiconto"
                    Ssql = Ssql & vbCrLf & " ,idgruppo"
                    Ssql = Ssql & vbCrLf & " ,SezIva"
                    Ssql = Ssql & vbCrLf & " ,TipoIva"
                    Ssql = Ssql & vbCrLf & " ,NumeroFattura"
                    Ssql = Ssql & vbCrLf & " ,NumeroFatturaAcquisto"
                    Ssql = Ssql & vbCrLf & " ,DataFattura"
                    Ssql = Ssql & vbCrLf & " ,TraIva"
                    Ssql = Ssql & vbCrLf & " ,Aliquota"
                    Ssql = Ssql & vbCrLf & " ,QuotaDeduzione"
                    Ssql = Ssql & vbCrLf & " ,IdSedeCompetenza"
                    Ssql = Ssql & vbCrLf & " ,IdSedeAmm"
                    Ssql = Ssql & vbCrLf & " ,IdPrevidenza"
                    Ssql = Ssql & vbCrLf & " ,IdImpegnoDettaglio"
                    Ssql = Ssql & vbCrLf & " ,Seleziona"
                    Ssql = Ssql & vbCrLf & " ,Badge"
                    Ssql = Ssql & vbCrLf & " ,DareRendiconto"
                    Ssql = Ssql & vbCrLf & " ,AvereRendiconto"
                    Ssql = Ssql & vbCrLf & " ,Dividi"

                    Ssql = Ssql & vbCrLf & " ,EuroDepositiInforEuro"
                    Ssql = Ssql & vbCrLf & " ,EuroPrelieviInforEuro"
                    Ssql = Ssql & vbCrLf & " ,EuroDepositiUic"
                    Ssql = Ssql & vbCrLf & " ,EuroPrelieviUic"
                    Ssql = Ssql & vbCrLf & " ,EuroCont"
                    Ssql = Ssql & vbCrLf & " ,eurobilancio"
                    Ssql = Ssql & vbCrLf & " ,EuroReport"
                    Ssql = Ssql & vbCrLf & " ,DiffCambioInforEuro"
                    Ssql = Ssql & vbCrLf & " ,DiffCambioUic"
                    Ssql = Ssql & vbCrLf & " ,IsoValuta"
                    Ssql = Ssql & vbCrLf & " ,DValuta"
                    Ssql = Ssql & vbCrLf & " ,AValuta"
                    Ssql = Ssql & vbCrLf & " ,DareBLoco"
                    Ssql = Ssql & vbCrLf & " ,AvereBLoco"
                    Ssql = Ssql & vbCrLf & " ,TassoCambio"
                    Ssql = Ssql & vbCrLf & " ,idPagamento"
                    Ssql = Ssql & vbCrLf & " ,ReportLocked"
                    Ssql = Ssql & vbCrLf & " ,Loco"
                    Ssql = Ssql & vbCrLf & " , NrRes"
                    Ssql = Ssql & vbCrLf & " , Quantita  "
                    Ssql = Ssql & vbCrLf & " , Prezzo  "
                    Ssql = Ssql & vbCrLf & " , NrPr "
                    Ssql = Ssql & vbCrLf & " , IDMacroP "
                    Ssql = Ssql & vbCrLf & " , IDModuloP  "
                    Ssql = Ssql & vbCrLf & " , IDAreaBilP "
                    Ssql = Ssql & vbCrLf & " , IDQuadroP  "
                    Ssql = Ssql & vbCrLf & " , IdBilETSP"
                    Ssql = Ssql & vbCrLf & " , IdEconP  "
                    Ssql = Ssql & vbCrLf & " , IDGruppiP  "
                    Ssql = Ssql & vbCrLf & " , EtsLocked "


                    On Error GoTo Errore
                    ' The source is the staging table Temppartitadoppia plus NomePc inside DbOut,
                    ' filtered to the current sede and month, with both ends of BETWEEN included.
                    Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[Temppartitadoppia" & NomePc & "]"
                    Ssql = Ssql & vbCrLf & " WHERE IdSede = " & C_Sede
                    Ssql = Ssql & vbCrLf & " AND DataTransazione between " & StringaData(DataEsc_Ini) & " AND " & StringaData(DataEsc_Final)

                    ' The same filter then deletes the copied rows from staging in the same batch,
                    ' so after each successful run staging keeps only rows not yet moved.
                    Ssql = Ssql & vbCrLf & " DELETE from [" & DbOut & "].[dbo].[Temppartitadoppia" & NomePc & "]"
                    Ssql = Ssql & vbCrLf & " WHERE IdSede = " & C_Sede
                    Ssql = Ssql & vbCrLf & " AND DataTransazione between " & StringaData(DataEsc_Ini) & " AND " & StringaData(DataEsc_Final)

                    ' CREATE PROCEDURE fails if the name already exists, so any earlier procedure
                    ' is dropped first; the error raised when none exists is ignored.
                    On Error Resume Next
                    sql = vbCrLf & " DROP PROCEDURE [Sp_ImpTabella" & NomePc & "]" & vbCrLf
                    cn.Execute(sql)

                    ' From here on, a failure to create or run the procedure goes to
                    ' ErroreProcedura instead of Errore.
                    On Error GoTo ErroreProcedura

                    Dim scrptS As String
                    scrptS = vbCrLf
                    ' The INSERT and DELETE become the body of a procedure carrying the NomePc
                    ' suffix, rebuilt for every sede and month.
                    scrptS = scrptS & "CREATE PROCEDURE [Sp_ImpTabella" & NomePc & "]" & vbCrLf
                    scrptS = scrptS & "AS " & vbCrLf
                    scrptS = scrptS & "BEGIN " & vbCrLf
                    scrptS = scrptS & Ssql & vbCrLf
                    scrptS = scrptS & "End " & vbCrLf
                    cn.Execute(scrptS)

                    On Error GoTo ErroreProcedura
                    cn.Execute("[Sp_ImpTabella" & NomePc & "]")

                    ' Moves to the first day of the next month; a Month+1 of 13 rolls into January
                    ' of the next year, and the end becomes that month's last day again.
                    DataEsc_Ini = DateSerial(Year(DataEsc_Final), Month(DataEsc_Final) + 1, 1)
                    DataEsc_Final = DateSerial(Year(DataEsc_Ini), Month(DataEsc_Ini) + 1, 0)
                Loop
            Next
            ' After all batches, each sede is recorded through AggiornaSynchro with the target
            ' name, Id_DataEsercizio and the end date x.
            For PS = 0 To NumInd
                C_Sede = arrInd(PS)
                AggiornaSynchro(C_Sede, "Import in " & DbOut & " Contabilità da" & Id_DataEsercizio, x)
            Next
        End If
        On Error Resume Next
        ' The staging table is dropped with errors ignored; this also runs when nothing was
        ' copied.
        Ssql = "DROP TABLE  TEMPpartitadoppia" & NomePc
        cn.Execute(Ssql)
        Exit Sub
ErroreProcedura:
        ' When the procedure cannot be created or run, the current sede is handed to
        ' Import_partitadoppiaPerData along with DbSource. Execution then continues into Errore,
        ' so the message is shown and Ssql is saved as well, and Resume Next returns to the
        ' statement after the one that failed.
        Import_partitadoppiaPerData(DbSource, C_Sede)
Errore:
        MsgBox(Err.Description)
        SalvaInTxtComando(Ssql)
        Resume Next
    End Sub

End Module
