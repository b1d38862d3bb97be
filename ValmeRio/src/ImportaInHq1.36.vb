' Copies double-entry ledger rows for one branch from a staging table named after the computer
' (NomePc) into partitadoppia. It also copies linked-transaction rows in partitadoppiaCollegate
' from one database to another. Both subs build INSERT ... SELECT statements that skip any row
' whose NumeroTransazione and branch id already exist in the target, so a rerun adds only the
' missing rows. The ledger import splits its date range into windows and runs each insert through
' a stored procedure named after the computer. When a window fails, it shrinks the window and
' retries. Both subs share the connection cn, the string sSql and the status controls on the
' ImportaParziale form.
Imports ADODB

Partial Module ImportaInHq1

    ''' <summary>
    ''' Works out a start and end date for branch C_Sede, then inserts the staging rows one date
    ''' window at a time, moving DaData forward after each window succeeds.
    ''' </summary>
    Public Sub Import_partitadoppiaPerData(ByRef DbSource As String, ByRef C_Sede As Double)
        Dim DaData As Date
        Dim AData As Date
        ' Counts failed attempts once the window is down to one month; the status text shows it as
        ' the attempt number, and the tenth failure ends the import of this branch.
        Dim NrErr As Short
        ' Window length in months. It starts at 12 and only ever shrinks, so after a failure every
        ' later window in this call keeps the smaller size.
        Dim Incremento As Short

        ' Until the handler changes below, an error while working out the date range shows its
        ' message and ends the import of this branch.
        On Error GoTo ErrDate
        NrErr = 0
        If Identificasede.Id_SedeGlobale = 1 Then
            ' A branch whose definitive date is earlier than the balance date starts on 1 January
            ' of the year after the balance year. Otherwise the import starts the day after the
            ' branch's definitive date, so already-finalised days are not imported again.
            If LaDataDefSede(C_Sede) < Funzioni_datadefinitiva.F_DataBilancio Then
                DaData = DateSerial(Year(Funzioni_datadefinitiva.F_DataBilancio) + 1, 1, 1)
            Else
                ' DateSerial rolls a day past the month end into the next month, so a definitive
                ' date on 31 March gives a start of 1 April.
                DaData = DateSerial(Year(LaDataDefSede(C_Sede)), Month(LaDataDefSede(C_Sede)), Day(LaDataDefSede(C_Sede)) + 1)
            End If
        Else
            ' When coordinating another branch, branch 1 starts after the balance year and every
            ' other branch starts after its own definitive date; in all other cases the start is
            ' after the balance year.
            If Variabili.Is_Coordinamento And C_Sede <> Id_sede Then
                If C_Sede = 1 Then
                    DaData = DateSerial(Year(Funzioni_datadefinitiva.F_DataBilancio) + 1, 1, 1)
                Else
                    DaData = DateSerial(Year(LaDataDefSede(C_Sede)), Month(LaDataDefSede(C_Sede)), Day(LaDataDefSede(C_Sede)) + 1)
                End If
            Else
                DaData = DateSerial(Year(Funzioni_datadefinitiva.F_DataBilancio) + 1, 1, 1)
            End If
        End If
        ' For these branches the end comes from the staged data itself; for the rest it is the
        ' branch's definitive date.
        If Identificasede.Id_SedeGlobale = 1 Or C_Sede = 1 Or (Variabili.Is_Coordinamento And C_Sede <> Id_sede) Then

            Dim rr1 As Recordset
            rr1 = rrcd0
            ' Descending date order puts the latest transaction first, so the first row alone
            ' fixes the end year.
            rr1.Open("select top 1000 * from Temppartitadoppia" & NomePc & " where idsede = " & C_Sede & " order by datatransazione desc", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not rr1.EOF Then
                ' The end is 31 December of the latest staged transaction's year, so the last
                ' window covers the whole of that year.
                AData = DateSerial(Year(rr1!dataTransazione), 12, 31)

            Else
                ' With no staged rows for the branch, the range runs to the end of next year; the
                ' windows still run, but the inserts find nothing to copy.
                AData = DateSerial(Year(Today) + 1, 12, 31)
            End If
            rr1.Close()
            CnS.Close()
            rr1 = Nothing

        Else
            AData = DateSerial(Year(LaDataDefSede(C_Sede)), Month(LaDataDefSede(C_Sede)), Day(LaDataDefSede(C_Sede)))
        End If

        ' While the first statement is being built, an error shows its message and carries on with
        ' the next statement.
        On Error GoTo ErrImport
        Err.Clear()
        sSql = ""


        Incremento = 12
' Retry point. ErrImport1 resumes here without moving DaData, so the same start date is tried
' again with the smaller window.
ContinuaImport:
        ' If the start date is already past the end date, nothing is inserted and the sub ends.
        Do While DaData <= AData

            sSql = vbCrLf & "INSERT INTO [" & Nome_Db & "].[dbo].[partitadoppia] ("
            sSql = sSql & vbCrLf & "NumeroTransazioneTemp"
            sSql = sSql & vbCrLf & " ,NumeroTransazione"
            sSql = sSql & vbCrLf & " ,DataTransazione"
            sSql = sSql & vbCrLf & " ,IDConto"
            sSql = sSql & vbCrLf & " ,IDContatto"
            sSql = sSql & vbCrLf & " ,IdValuta"
            sSql = sSql & vbCrLf & " ,ImportoDepositi"
            sSql = sSql & vbCrLf & " ,ImportoPrelievi"
            sSql = sSql & vbCrLf & " ,Description"
            sSql = sSql & vbCrLf & " ,Ref_Nr"
            sSql = sSql & vbCrLf & " ,EuroDepositi"
            sSql = sSql & vbCrLf & " ,EuroPrelievi"
            sSql = sSql & vbCrLf & " ,IdProgetto"
            sSql = sSql & vbCrLf & " ,DataReport"
            sSql = sSql & vbCrLf & " ,Spunta"
            sSql = sSql & vbCrLf & " ,Correzione"
            sSql = sSql & vbCrLf & " ,Definito"
            sSql = sSql & vbCrLf & " ,IdSede"
            sSql = sSql & vbCrLf & " ,IdProgettoAdmin"
            sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
            sSql = sSql & vbCrLf & " ,idSedeLocale"
            sSql = sSql & vbCrLf & " ,idprogettorendiconto"
            sSql = sSql & vbCrLf & " ,idgruppo"
            sSql = sSql & vbCrLf & " ,SezIva"
            sSql = sSql & vbCrLf & " ,TipoIva"
            sSql = sSql & vbCrLf & " ,NumeroFattura"
            sSql = sSql & vbCrLf & " ,NumeroFatturaAcquisto"
            sSql = sSql & vbCrLf & " ,DataFattura"
            sSql = sSql & vbCrLf & " ,TraIva"
            sSql = sSql & vbCrLf & " ,Aliquota"
            sSql = sSql & vbCrLf & " ,QuotaDeduzione"
            sSql = sSql & vbCrLf & " ,IdSedeCompetenza"
            sSql = sSql & vbCrLf & " ,IdSedeAmm"
            sSql = sSql & vbCrLf & " ,IdPrevidenza"
            sSql = sSql & vbCrLf & " ,IdImpegnoDettaglio"
            sSql = sSql & vbCrLf & " ,Seleziona"
            sSql = sSql & vbCrLf & " ,Badge"
            sSql = sSql & vbCrLf & " ,DareRendiconto"
            sSql = sSql & vbCrLf & " ,AvereRendiconto"
            sSql = sSql & vbCrLf & " ,Dividi"
            sSql = sSql & vbCrLf & " ,EuroDepositiInforEuro"
            sSql = sSql & vbCrLf & " ,EuroPrelieviInforEuro"
            sSql = sSql & vbCrLf & " ,EuroDepositiUic"
            sSql = sSql & vbCrLf & " ,EuroPrelieviUic"
            sSql = sSql & vbCrLf & " ,EuroCont"
            sSql = sSql & vbCrLf & " ,eurobilancio"
            sSql = sSql & vbCrLf & " ,EuroReport"
            sSql = sSql & vbCrLf & " ,DiffCambioInforEuro"
            sSql = sSql & vbCrLf & " ,DiffCambioUic"
            sSql = sSql & vbCrLf & " ,IsoValuta"
            sSql = sSql & vbCrLf & " ,DValuta"
            sSql = sSql & vbCrLf & " ,AValuta"
            sSql = sSql & vbCrLf & " ,DareBLoco"
            sSql = sSql & vbCrLf & " ,AvereBLoco"
            sSql = sSql & vbCrLf & " ,TassoCambio"
            sSql = sSql & vbCrLf & " ,idPagamento"
            sSql = sSql & vbCrLf & " ,Loco"
            sSql = sSql & vbCrLf & " ,ReportLocked"
            sSql = sSql & vbCrLf & " , NrRes"
            sSql = sSql & vbCrLf & ", Quantita"
            sSql = sSql & vbCrLf & ", Prezzo "
            sSql = sSql & vbCrLf & " , NrPr "
            sSql = sSql & vbCrLf & " , IDMacroP  "
            sSql = sSql & vbCrLf & " , IDModuloP "
            sSql = sSql & vbCrLf & " , IDAreaBilP   "
            sSql = sSql & vbCrLf & " , IDQuadroP  "
            sSql = sSql & vbCrLf & " , IDBilETSP"
            sSql = sSql & vbCrLf & " , IDEconP "
            sSql = sSql & vbCrLf & " , IDGruppiP  "
            sSql = sSql & vbCrLf & " )"
            sSql = sSql & vbCrLf & " SELECT "
            sSql = sSql & vbCrLf & "NumeroTransazioneTemp"
            sSql = sSql & vbCrLf & " ,NumeroTransazione"
            sSql = sSql & vbCrLf & " ,DataTransazione"
            sSql = sSql & vbCrLf & " ,IDConto"
            sSql = sSql & vbCrLf & " ,IDContatto"
            sSql = sSql & vbCrLf & " ,IdValuta"
            sSql = sSql & vbCrLf & " ,ImportoDepositi"
            sSql = sSql & vbCrLf & " ,ImportoPrelievi"
            sSql = sSql & vbCrLf & " ,Description"
            sSql = sSql & vbCrLf & " ,Ref_Nr"
            sSql = sSql & vbCrLf & " ,EuroDepositi"
            sSql = sSql & vbCrLf & " ,EuroPrelievi"
            sSql = sSql & vbCrLf & " ,IdProgetto"
            sSql = sSql & vbCrLf & " ,DataReport"
            sSql = sSql & vbCrLf & " ,Spunta"
            sSql = sSql & vbCrLf & " ,Correzione"
            sSql = sSql & vbCrLf & " ,Definito"
            sSql = sSql & vbCrLf & " ,IdSede"
            sSql = sSql & vbCrLf & " ,IdProgettoAdmin"
            sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
            sSql = sSql & vbCrLf & " ,idSedeLocale"
            sSql = sSql & vbCrLf & " ,idprogettorendiconto"
            sSql = sSql & vbCrLf & " ,idgruppo"
            sSql = sSql & vbCrLf & " ,SezIva"
            sSql = sSql & vbCrLf & " ,TipoIva"
            sSql = sSql & vbCrLf & " ,NumeroFattura"
            sSql = sSql & vbCrLf & " ,NumeroFatturaAcquisto"
            sSql = sSql & vbCrLf & " ,DataFattura"
            sSql = sSql & vbCrLf & " ,TraIva"
            sSql = sSql & vbCrLf & " ,Aliquota"
            sSql = sSql & vbCrLf & " ,QuotaDeduzione"
            sSql = sSql & vbCrLf & " ,IdSedeCompetenza"
            sSql = sSql & vbCrLf & " ,IdSedeAmm"
            sSql = sSql & vbCrLf & " ,IdPrevidenza"
            sSql = sSql & vbCrLf & " ,IdImpegnoDettaglio"
            sSql = sSql & vbCrLf & " ,Seleziona"
            sSql = sSql & vbCrLf & " ,Badge"
            sSql = sSql & vbCrLf & " ,DareRendiconto"
            sSql = sSql & vbCrLf & " ,AvereRendiconto"
            sSql = sSql & vbCrLf & " ,Dividi"
            sSql = sSql & vbCrLf & " ,EuroDepositiInforEuro"
            sSql = sSql & vbCrLf & " ,EuroPrelieviInforEuro"
            sSql = sSql & vbCrLf & " ,EuroDepositiUic"
            sSql = sSql & vbCrLf & " ,EuroPrelieviUic"
            sSql = sSql & vbCrLf & " ,EuroCont"
            sSql = sSql & vbCrLf & " ,eurobilancio"
            sSql = sSql & vbCrLf & " ,EuroReport"
            sSql = sSql & vbCrLf & " ,DiffCambioInforEuro"
            sSql = sSql & vbCrLf & " ,DiffCambioUic"
            sSql = sSql & vbCrLf & " ,IsoValuta"
            sSql = sSql & vbCrLf & " ,DValuta"
            sSql = sSql & vbCrLf & " ,AValuta"
            sSql = sSql & vbCrLf & " ,DareBLoco"
            sSql = sSql & vbCrLf & " ,AvereBLoco"
            sSql = sSql & vbCrLf & " ,TassoCambio"
            sSql = sSql & vbCrLf & " ,idPagamento"
            sSql = sSql & vbCrLf & " ,Loco"
            sSql = sSql & vbCrLf & " ,ReportLocked"
            sSql = sSql & vbCrLf & " , NrRes"
            sSql = sSql & vbCrLf & ", Quantita"
            sSql = sSql & vbCrLf & ", Prezzo "
            sSql = sSql & vbCrLf & " , NrPr "
            sSql = sSql & vbCrLf & " , IDMacroP  "
            sSql = sSql & vbCrLf & " , IDModuloP "
            sSql = sSql & vbCrLf & " , IDAreaBilP   "
            sSql = sSql & vbCrLf & " , IDQuadroP  "
            sSql = sSql & vbCrLf & " , IDBilETSP"
            sSql = sSql & vbCrLf & " , IDEconP "
            sSql = sSql & vbCrLf & " , IDGruppiP  "
            ' The staging table name carries NomePc, so each computer reads its own staging table.
            sSql = sSql & vbCrLf & " from [" & Nome_Db & "].[dbo].[Temppartitadoppia" & NomePc & "]"

            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " idsedelocale  = " & C_Sede
            sSql = sSql & vbCrLf & " and "
            ' Only rows after the balance date qualify, whatever the window covers.
            sSql = sSql & vbCrLf & " dataTransazione  > " & StringaData(F_DataBilancio)
            sSql = sSql & vbCrLf & " and "
            ' Rows whose transaction number and branch already exist in partitadoppia are skipped,
            ' so repeating a window after a partial failure does not duplicate rows.
            sSql = sSql & vbCrLf & " NOT Exists ( select NumeroTransazione "
            sSql = sSql & vbCrLf & " from [" & Nome_Db & "].[dbo].[partitadoppia]"
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " NumeroTransazione = [" & DbSource & "].[dbo].[Temppartitadoppia" & NomePc & "].NumeroTransazione"
            sSql = sSql & vbCrLf & " and idsede = [" & DbSource & "].[dbo].[Temppartitadoppia" & NomePc & "].idsede"
            sSql = sSql & vbCrLf & ")"
            sSql = sSql & vbCrLf & " and (datatransazione between " & vbCrLf & StringaData(DaData)
            sSql = sSql & vbCrLf & " and" & vbCrLf & StringaData(DateSerial(Year(DaData), Month(DaData) + Incremento, 0))
            sSql = sSql & vbCrLf & " )"

            ' Shows the end of the current window and the attempt number, NrErr + 1.
            ImportaParziale.Comunica.Text = "Imoorta Tabelle.........Partita Doppia " & DateSerial(Year(DaData), Month(DaData) + Incremento, 0) & " Nr. " & NrErr + 1
            ImportaParziale.Refresh()
            Dim SpSql As String
            ' The drop fails when the procedure does not exist yet, so its error is ignored.
            On Error Resume Next
            SpSql = vbCrLf & " DROP PROCEDURE [Sp_ExpTabella" & NomePc & "]" & vbCrLf
            cn.Execute(SpSql)
            ' From here on, failures go to ErrImport1, including in later passes of the loop,
            ' because the handler is not reset at the top of the loop.
            On Error GoTo ErrImport1
            SpSql = vbCrLf
            ' The insert is wrapped in a per-computer procedure and then executed by name. A
            ' failure in either the create or the execute triggers the window-shrinking retry.
            SpSql = SpSql & "CREATE PROCEDURE [Sp_ExpTabella" & NomePc & "]" & vbCrLf
            SpSql = SpSql & "AS " & vbCrLf
            SpSql = SpSql & "BEGIN " & vbCrLf
            SpSql = SpSql & sSql & vbCrLf
            SpSql = SpSql & "End " & vbCrLf

            cn.Execute(SpSql)
            cn.Execute("[Sp_ExpTabella" & NomePc & "]")

            ' The next window starts on the first of the month after the current window ends, even
            ' when DaData was mid-month.
            DaData = DateSerial(Year(DaData), Month(DaData) + Incremento, 1)
        Loop
ExitErrImport1:
        Exit Sub
ErrImport:

        MsgBox(Err.Description)
        ' Resume Next continues with the statement after the failing one.
        Resume Next

ErrDate:
        MsgBox(Err.Description)
        ' A date error skips the whole import for this branch.
        Resume ExitErrImport1

ErrImport1:
        ' Each failure shortens the window, 12 to 6 to 3 to 1 month, and retries the same start
        ' date. At one month every failure counts. Failures one to nine retry, and the tenth shows
        ' the message and ends the sub. Windows that already succeeded stay inserted.
        Select Case Incremento
            Case 12
                Incremento = 6
            Case 6
                Incremento = 3
            Case 3
                Incremento = 1
            Case 1
                NrErr = NrErr + 1
                If NrErr < 10 Then
                    Resume ContinuaImport
                End If
                ' Names the branch by the città value that CaricaValore looks up in elencosedi for
                ' this idsede.
                MsgBox("Non è stato possibile importare la sede " & CaricaValore("elencosedi", "città", "idsede", C_Sede))
                Resume ExitErrImport1

        End Select
        ' Reached after shrinking the window from 12, 6 or 3 months.
        Resume ContinuaImport
    End Sub

    ''' <summary>
    ''' Copies partitadoppiaCollegate rows from DbSource into DbOut, skipping existing keys. Outside
    ''' the global branch it removes links that have no matching ledger row. When errorImp is set,
    ''' it re-syncs the links row by row from the synchro connection, then records the step.
    ''' </summary>
    Public Sub Import_partitadoppiaCollegate(ByRef DbOut As String, ByRef DbSource As String)
        ' Every failing statement shows its message and resumes at the next one, so the later
        ' steps still run after a failure.
        On Error GoTo ErrImport
        Err.Clear()
        sSql = ""
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[partitadoppiaCollegate] ("
        sSql = sSql & vbCrLf & "NumeroTransazione"
        sSql = sSql & vbCrLf & " ,NumeroTransazione1"
        sSql = sSql & vbCrLf & " ,NumeroTransazione2"
        sSql = sSql & vbCrLf & " ,NumeroTransazione3"
        sSql = sSql & vbCrLf & " ,IDSede"
        sSql = sSql & vbCrLf & " ,Form"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "NumeroTransazione"
        sSql = sSql & vbCrLf & " ,NumeroTransazione1"
        sSql = sSql & vbCrLf & " ,NumeroTransazione2"
        sSql = sSql & vbCrLf & " ,NumeroTransazione3"
        sSql = sSql & vbCrLf & " ,IDSede"
        sSql = sSql & vbCrLf & " ,Form"
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[partitadoppiaCollegate]"
        sSql = sSql & vbCrLf & " where "
        ' A row counts as existing when both NumeroTransazione and IDSede match, so reruns insert
        ' only new links.
        sSql = sSql & vbCrLf & " NOT Exists ( select NumeroTransazione  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[partitadoppiaCollegate]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " NumeroTransazione = [" & DbSource & "].[dbo].[partitadoppiaCollegate].NumeroTransazione"
        sSql = sSql & vbCrLf & " and IDSede = [" & DbSource & "].[dbo].[partitadoppiaCollegate].IDSede"
        sSql = sSql & vbCrLf & ")"
        CreaEseguiSpImport(sSql)
        If Identificasede.Id_SedeGlobale <> 1 Then
            ' The table names here are unqualified, so they resolve in cn's current database
            ' rather than in DbOut. The delete drops links whose transaction number and branch
            ' have no row in partitadoppia.
            sSql = "DELETE FROM partitadoppiaCollegate "
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " NOT Exists ( select NumeroTransazione  "
            sSql = sSql & vbCrLf & " from partitadoppia"
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " NumeroTransazione = partitadoppiaCollegate.NumeroTransazione"
            sSql = sSql & vbCrLf & " and IDSede = partitadoppiaCollegate.IDSede"
            sSql = sSql & vbCrLf & ")"

            cn.Execute(sSql)
        End If
        ' When errorImp is set, a second pass copies every link from the synchro database onto cn
        ' one row at a time.
        If errorImp Then

            CnS.Open(StringaSynchro)

            Dim rr1 As Recordset
            Dim rr As Recordset
            Dim IncInt As Double
            Dim ValInc As Double
            sSql = "select * from partitadoppiaCollegate"
            rr = rrcd0
            rr.Open(sSql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not rr.EOF Then
                ImportaParziale.Comunica.Text = "partitadoppiaCollegate"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                ' MoveLast before RecordCount and MoveFirst after it put the cursor back on the
                ' first row once the row count is known.
                rr.MoveLast()
                ' Progress step per row. For example, a bar maximum of 100 with 400 rows gives
                ' 0.25 per row.
                IncInt = ImportaParziale.ProgressBar1.Maximum / rr.RecordCount
                ValInc = 0
                rr.MoveFirst()
                ImportaParziale.ProgressBar1.Value = ValInc
            End If


            ' The State check guards against a recordset that failed to open under Resume Next.
            While rr.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rr.EOF
                sSql = "select * from "
                sSql = sSql & vbCrLf & " partitadoppiaCollegate"
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " NumeroTransazione = " & rr!numerotransazione & ""
                sSql = sSql & vbCrLf & " and "
                sSql = sSql & vbCrLf & " idsede = " & rr!idsede & ""
                rr1 = rrcd1
                ' Looks up the target link by transaction number and branch on cn. If no row
                ' exists, AddNew creates one; otherwise the existing row is overwritten with the
                ' source values.
                rr1.Open(sSql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If rr1.EOF Then
                    rr1.AddNew()

                End If

                rr1!numerotransazione = rr!numerotransazione
                rr1!NumeroTransazione1 = rr!NumeroTransazione1
                rr1!NumeroTransazione2 = rr!NumeroTransazione2
                rr1!NumeroTransazione3 = rr!NumeroTransazione3
                rr1!idsede = rr!idsede
                rr1!Form = rr!Form

                rr1.Update()
                ' If Update failed and left the record in edit mode, CancelUpdate discards the
                ' pending change so the Close that follows can proceed.
                If rr1.EditMode <> ADODB.EditModeEnum.adEditNone Then rr1.CancelUpdate()
                rr1.Close()
                ' Wraps the bar back to zero instead of letting the value pass Maximum.
                If ValInc + IncInt > ImportaParziale.ProgressBar1.Maximum Then ValInc = 0
                ValInc = ValInc + IncInt
                ImportaParziale.ProgressBar1.Value = ValInc
                rr.MoveNext()

            End While
            rr.Close()
            CnS.Close()
        End If
        ' Records the step through AggiornaSynchro with the global branch id and a description
        ' naming DbOut. This runs whether or not the re-sync pass ran.
        AggiornaSynchro(Identificasede.Id_SedeGlobale, "Import in " & DbOut & " Contabilità - Elenco origine Records", "")
        Exit Sub
ErrImport:

        MsgBox(Err.Description)
        Resume Next
    End Sub
End Module
