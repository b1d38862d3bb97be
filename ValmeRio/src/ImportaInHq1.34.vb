Partial Module ImportaInHq1
    ''' <summary>
    ''' Copies partitadoppia rows from the temporary table suffixed with NomePc into the
    ''' partitadoppia table of DbOut, one sede at a time. Before copying, it updates the table
    ''' schemas on both connections and fills defaults for null flag columns. DbSource is only
    ''' passed on to the helper calls. The globals Id_DataEsercizio and Id_DataBilancio are set
    ''' here, and they drive every date filter below.
    ''' </summary>
    Public Sub Import_partitadoppia(ByRef DbOut As String, ByRef DbSource As String)
        Dim v As Short, t As Short
        Dim requery, Relazione, ChiudeImport As String
        ChiudeImport = ""
        Relazione = ""
        ' Each ALTER fails when its column already exists. Resume Next lets that statement be
        ' skipped, so the schema step can run on every import.
        On Error Resume Next
        ' When the global sede is 1, the routine does nothing at all, not even the schema changes.
        If Id_SedeGlobale = 1 Then Exit Sub
        Id_DataEsercizio = F_DataEsercizio()
        Id_DataBilancio = F_DataBilancio()
        sSql = "Alter table partitadoppia add " & vbTab & "[Loco] [bit] NULL"
        cn.Execute(sSql)
        sSql = "Alter table partitadoppia add " & vbTab & "[ReportLocked] [bit] NULL"
        cn.Execute(sSql)
        ' From here, an unexpected error jumps to errImp, which shows a message box and continues
        ' with the following statement. A failure such as opening CnS therefore does not end the
        ' routine.
        On Error GoTo errImp
        Err.Clear()
        sSql = ""
        ' arrInd is reset to a single slot. It collects the sede ids handled by the loop below,
        ' and NumInd is its upper bound.
        NumInd = 0
        ReDim arrInd(NumInd)
        CnS.Open(StringaSynchro)
        ' The same column additions are repeated on the synchro connection CnS, and errors from
        ' columns that already exist are ignored again.
        On Error Resume Next

        sSql = "Alter table partitadoppia add " & vbTab & "[Loco] [bit] NULL"
        CnS.Execute(sSql)
        sSql = "Alter table partitadoppia add " & vbTab & "[ReportLocked] [bit] NULL"
        CnS.Execute(sSql)

        sql = "ALTER TABLE PartitaDoppia ADD NrRes Int NULL"
        CnS.Execute(sql)
        sql = "ALTER TABLE PartitaDoppiaExtra ADD NrRes Int NULL"
        CnS.Execute(sql)
        sql = "ALTER TABLE PartitaDoppiaPSlip ADD NrRes Int NULL"
        CnS.Execute(sql)


        sSql = "Alter table partitadoppia add NrPr nvarchar(20) NULL"
        CnS.Execute(sSql)
        sql = "ALTER TABLE PartitaDoppiaPSlip ADD NrPr nvarchar(20) NULL"
        CnS.Execute(sql)

        ' Quantita and Prezzo are added on both CnS and cn for all three partitadoppia tables, so
        ' both sides carry the columns named in the INSERT.
        sql = "ALTER TABLE PartitaDoppia ADD Quantita  Decimal(12,2) NULL"
        CnS.Execute(sql)
        cn.Execute(sql)
        sql = "ALTER TABLE PartitaDoppiaExtra ADD Quantita  Decimal(12,2) NULL"
        CnS.Execute(sql)
        cn.Execute(sql)
        sql = "ALTER TABLE PartitaDoppiaPSlip ADD Quantita  Decimal(12,2) NULL"
        CnS.Execute(sql)
        cn.Execute(sql)


        sql = "ALTER TABLE PartitaDoppia ADD Prezzo  Decimal(18,2) NULL"
        CnS.Execute(sql)
        cn.Execute(sql)
        sql = "ALTER TABLE PartitaDoppiaExtra ADD Prezzo  Decimal(18,2) NULL"
        CnS.Execute(sql)
        cn.Execute(sql)
        sql = "ALTER TABLE PartitaDoppiaPSlip ADD Prezzo  Decimal(18,2) NULL"
        CnS.Execute(sql)
        cn.Execute(sql)

        ' Null Loco flags become 0 for sede 1 and 1 for higher sedi, on both connections. Rows
        ' copied later for those sedi therefore carry a defined Loco value.
        sSql = " Update partitadoppia  Set Loco = 0 where Loco is null and idsede=1"
        CnS.Execute(sSql)
        cn.Execute(sSql)
        sSql = " Update partitadoppia  Set Loco = 1 where Loco is null and idsede>1"
        CnS.Execute(sSql)
        cn.Execute(sSql)
        sSql = " Update partitadoppia  Set ReportLocked = 0 where ReportLocked is null "
        CnS.Execute(sSql)
        cn.Execute(sSql)




        ' These defaults of 1 are written only through CnS, not through cn.
        sSql = " Update partitadoppia  Set IdPagamento = 1 where idPagamento is null"
        CnS.Execute(sSql)

        sSql = " Update partitadoppia  Set IdPrevidenza = 1 where IdPrevidenza is null"
        CnS.Execute(sSql)

        sSql = " Update partitadoppia  Set IdImpegnoDettaglio = 1 where IdImpegnoDettaglio is null"
        CnS.Execute(sSql)
        sSql = " Update partitadoppia  Set Seleziona = 1 where Seleziona is null"
        CnS.Execute(sSql)

        On Error GoTo errImp
        ' Lists the sedi that have movements after the balance date, grouped so each sede appears
        ' once. Under Coordinamento, when the user's sede differs from the global one, the global
        ' sede and sede 1 are left out.
        sSql = "select idsede from partitadoppia"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & "  dataTransazione  > " & StringaData(Id_DataBilancio)
        If Id_SedeGlobale = 1 Then
            sSql = sSql & vbCrLf & " and "
            sSql = sSql & vbCrLf & " idsede > 1"
        End If
        If Is_Coordinamento = True And Id_SedeGlobale <> Id_sede Then
            sSql = sSql & vbCrLf & " and not idsede = " & Id_SedeGlobale
            sSql = sSql & vbCrLf & " and not idsede = 1"
        End If

        '--- senza condizione di sede 
        sSql = sSql & vbCrLf & " group by idsede "

        ' The recordset is opened on CnS with a keyset cursor and pessimistic lock, but it is only
        ' read.
        Dim rrSss As ADODB.Recordset = rrcd0
        rrSss.Open(sSql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        NumInd = 0
        ' arrInd gets at least one entry: the first sede found, or Id_sede when the query returns
        ' no rows. Example: sedi 3 and 5 give arrInd = {3, 5} with NumInd = 1, while no rows give
        ' arrInd = {Id_sede} with NumInd = 0.
        If rrSss.EOF = False Then
            arrInd(NumInd) = rrSss!idsede
        Else
            arrInd(NumInd) = Id_sede
        End If
        If rrSss.EOF = False Then rrSss.MoveNext()
        Do Until rrSss.EOF
            NumInd = NumInd + 1
            ReDim Preserve arrInd(NumInd)
            arrInd(NumInd) = rrSss!idsede
            rrSss.MoveNext()
        Loop
        ' CnS is closed here, so everything after this point runs on cn or inside the called
        ' helpers.
        rrSss.Close()
        CnS.Close()
        rrSss = Nothing

        ' Both helpers run once, before any sede is copied, with the same database names the copy
        ' uses.
        CancellaPeriodiChiusi(DbOut, DbSource)
        CaricaPdLoco(DbOut, DbSource)

        ' For each sede, the INSERT is wrapped in a stored procedure and run. If creating the
        ' procedure keeps failing, a per-date import is used instead. Either way, later-dated
        ' duplicates are removed afterwards.
        For PS = 0 To NumInd
            C_Sede = arrInd(PS)
            ' The target column list must stay aligned, field by field, with the SELECT list
            ' below. Adding or moving a column on one side only would shift values into the wrong
            ' fields.
            sSql = "INSERT INTO [" & DbOut & "].[dbo].[partitadoppia] ("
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
            sSql = sSql & vbCrLf & " NumeroTransazioneTemp"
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
            sSql = sSql & vbCrLf & " ,0" 'EuroDepositiInforEuro
            sSql = sSql & vbCrLf & " ,0" 'EuroPrelieviInforEuro
            sSql = sSql & vbCrLf & " ,0" 'EuroDepositiUic
            sSql = sSql & vbCrLf & " ,0" 'EuroPrelieviUic
            sSql = sSql & vbCrLf & " ,EuroCont"


            sSql = sSql & vbCrLf & " ,eurobilancio"
            sSql = sSql & vbCrLf & " ,EuroReport"
            sSql = sSql & vbCrLf & " ,0" 'DiffCambioInforEuro
            sSql = sSql & vbCrLf & " ,0" 'DiffCambioUic
            sSql = sSql & vbCrLf & " ,IsoValuta"
            sSql = sSql & vbCrLf & " ,DValuta"
            sSql = sSql & vbCrLf & " ,AValuta"


            sSql = sSql & vbCrLf & " ,DareBLoco"
            sSql = sSql & vbCrLf & " ,AvereBLoco"
            sSql = sSql & vbCrLf & " ,TassoCambio"
            sSql = sSql & vbCrLf & " ,1" 'idPagamento"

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


            ' Rows are read from the workstation's own temporary table, suffixed with NomePc,
            ' which is dropped at the end of the routine.
            sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[Temppartitadoppia" & NomePc & "]"
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " idsede  = " & C_Sede
            ' DataSap stays Id_DataBilancio except for the user's own sede, where it becomes
            ' LaDataDefSede. Sede 1, and other sedi under Coordinamento, take rows after
            ' Id_DataBilancio. Id_sede takes rows between Id_DataEsercizio and
            ' LaDataDefSede(Id_sede). Any remaining sede also takes rows after Id_DataBilancio.
            Dim DataSap As Date = Id_DataBilancio
            If C_Sede = 1 Then
                sSql = sSql & vbCrLf & " AND dataTransazione  > " & StringaData(DataSap)
            Else
                If Is_Coordinamento = True And C_Sede <> Id_sede Then
                    sSql = sSql & vbCrLf & "AND dataTransazione  > " & StringaData(Id_DataBilancio)
                Else
                    If C_Sede = Id_sede Then
                        sSql = sSql & vbCrLf & "AND dataTransazione  between " & StringaData(Id_DataEsercizio)
                        DataSap = LaDataDefSede(C_Sede)
                        sSql = sSql & vbCrLf & " and " & StringaData(DataSap)
                    Else
                        sSql = sSql & vbCrLf & " AND dataTransazione  > " & StringaData(DataSap)
                    End If
                End If
            End If
            ' Dropping a procedure that does not exist raises an error. It is ignored here so the
            ' CREATE below does not collide with one left from an earlier run.
            On Error Resume Next
            sql = vbCrLf & "" & " DROP PROCEDURE " & "[Sp_ImpTabella" & NomePc & "]" & vbCrLf
            cn.Execute(sql)
            ' t counts failed attempts for the current sede and is reset for every sede.
            t = 0
            ' From here, an error in the CREATE, in AggiornaSynchro or in running the procedure at
            ' EndP jumps to NextP.
            On Error GoTo NextP
            requery = vbCrLf
            requery = requery & "" & "CREATE PROCEDURE [" & "Sp_ImpTabella" & NomePc & "]" & vbCrLf
            requery = requery & "AS " & vbCrLf
            requery = requery & "BEGIN " & vbCrLf
            requery = requery & sSql & vbCrLf
            requery = requery & "End " & vbCrLf
RiprovaCrea:
            cn.Execute(requery)
            ' DataSap is converted to text for the synchro record. Relazione keeps only the first
            ' 150 characters of the INSERT.
            ChiudeImport = DataSap
            Relazione = Left(sSql, 150)
            AggiornaSynchro(C_Sede, Relazione, ChiudeImport)

            GoTo EndP
NextP:
            If v = 3 Then
                v = 1
            ElseIf v = 1 Then
                GoTo RiprovaImp
            ElseIf v = 6 Then
                v = 3
            ElseIf v = 12 Then
                v = 6
            End If
            ' Resume clears the pending error before control continues at RiprovaImp.
            Resume RiprovaImp
' t starts at 0, so the CREATE is tried up to four times. Failures one to three raise t to 1, 2
' and 3 and each retries. The fourth failure raises t to 4 and falls back to
' Import_partitadoppiaPerData for this sede, skipping the procedure run.
RiprovaImp:
            '--- in memoria
            t = t + 1
            If t < 4 Then GoTo RiprovaCrea
            On Error GoTo errImp
            ' The per-date import runs under errImp, so its errors produce a message instead of
            ' another retry.
            Import_partitadoppiaPerData(DbSource, C_Sede)
            GoTo SaltaP
EndP:
            ' After the procedure is created, this is where the copy actually runs.
            cn.Execute("[Sp_ImpTabella" & NomePc & "]")
SaltaP:
            On Error GoTo errImp
            ' For every sede except 1, a row is deleted when it is dated after LaDataDefSede and
            ' an earlier-dated row with the same NumeroTransazione and IdSede exists. Example:
            ' transaction 10 appears on day 5 and day 9, with LaDataDefSede on day 7. The day-9
            ' row is deleted, while the day-5 row stays because it is not after day 7.
            If Not C_Sede = 1 Then
                sSql = "delete from [" & DbOut & "].[dbo].[partitadoppia]"
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " idsede  = " & C_Sede
                sSql = sSql & vbCrLf & " and "
                sSql = sSql & vbCrLf & " dataTransazione  > " & StringaData(LaDataDefSede(C_Sede))
                sSql = sSql & vbCrLf & " and exists"
                sSql = sSql & vbCrLf & " (SELECT     DataTransazione"
                sSql = sSql & vbCrLf & "                     FROM  [" & DbOut & "].[dbo].[partitadoppia] AS P"
                sSql = sSql & vbCrLf & "                     WHERE (NumeroTransazione = [" & DbOut & "].[dbo].[partitadoppia].NumeroTransazione) "
                sSql = sSql & vbCrLf & "                     AND (IdSede = [" & DbOut & "].[dbo].[partitadoppia].IdSede) "
                sSql = sSql & vbCrLf & "                     AND (DataTransazione < [" & DbOut & "].[dbo].[partitadoppia].DataTransazione)"
                sSql = sSql & vbCrLf & "                     )"
                CreaEseguiSpImport(sSql)
            End If
            ' For sede 1, sSql still holds the INSERT text, so that text is what gets recorded. No
            ' closing date is passed here.
            AggiornaSynchro(C_Sede, sSql, "")

        Next


        ' Drops the workstation's temporary table once every sede in arrInd has been handled,
        ' ignoring any error.
        On Error Resume Next
        sSql = "DROP TABLE  TEMPpartitadoppia" & NomePc
        cn.Execute(sSql)
        Exit Sub

' Shows the error and resumes at the statement after the failing one, so one failed step does not
' stop the rest of the import.
errImp:
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Module
