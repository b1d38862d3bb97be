' Copies double-entry rows from the source database's partitadoppia into a staging table in the
' output database, one office at a time; the staging table is named after this PC. It then deletes
' the output table's rows for that office month by month over the period being replaced. Finally
' it strips from staging every row whose transaction number and office still exist in the output
' table. A second routine refreshes four columns of tabellacontiutili from the source by ID. Every
' statement is built in the shared sSql and run through CreaEseguiSpImport, whose errorImp flag
' decides whether an office's deletes go ahead.
Imports ADODB
Partial Module ImportaInHq1
    ''' <summary>
    ''' Stages and replaces rows for each office listed in arrInd. DbOut names the database that
    ''' holds both the staging table and the target partitadoppia, and DbSource names the database
    ''' rows are read from. The ALTERs, the DROP/CREATE and the MAX lookup run on cn, which is
    ''' reopened on Nome_Db, while the INSERT and the DELETEs name their databases explicitly.
    ''' </summary>
    Private Sub CaricaPdLoco(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo L1
        ' The connection is closed and reopened so that the command timeout of 0 (no limit) set in
        ' the connection string applies to statements run on cn afterwards.
        cn.Close()
        cn.Open(ConnServer & ";Commandtimeout=0" & ";database=" & Nome_Db)
        Id_DataEsercizio = F_DataEsercizio()
        ' From here to the end the L1 handler is no longer active. A failing statement is skipped
        ' and execution goes on, so failures are noticed only where Err.Number or errorImp is
        ' tested.
        On Error Resume Next
        ' Adds the Loco and ReportLocked columns to partitadoppia in the connected database. When
        ' they already exist the error is ignored, so the step can run on every import.
        sSql = "ALTER TABLE  partitadoppia ADD Loco BIT NULL"
        cn.Execute(sSql)
        sSql = "ALTER TABLE  partitadoppia ADD ReportLocked Bit NULL"
        cn.Execute(sSql)
        ' Drops the staging table left by an earlier run. The PC name suffix gives each machine
        ' its own staging table, and a missing table only raises an ignored error.
        sSql = "DROP TABLE  TEMPpartitadoppia" & NomePc
        cn.Execute(sSql)
        sSql = "CREATE TABLE  TEMPpartitadoppia" & NomePc & "("
        ' IDTransazione is an identity, so staged rows get new numbers and the source's own
        ' IDTransazione is not copied.
        sSql = sSql & "IDTransazione int NOT NULL  IDENTITY(1,1) "
        sSql = sSql & vbCrLf & " ,NumeroTransazioneTemp nvarchar (50)  NULL"
        sSql = sSql & vbCrLf & " ,NumeroTransazione int NULL"
        sSql = sSql & vbCrLf & " ,DataTransazione datetime NULL"
        sSql = sSql & vbCrLf & " ,IDConto int NULL"
        sSql = sSql & vbCrLf & " ,IDContatto int NULL"
        sSql = sSql & vbCrLf & " ,IdValuta int NULL"
        sSql = sSql & vbCrLf & " ,ImportoDepositi money NULL"
        sSql = sSql & vbCrLf & " ,ImportoPrelievi money NULL"
        sSql = sSql & vbCrLf & " ,Description nvarchar (60)  NULL"
        sSql = sSql & vbCrLf & " ,Ref_Nr nvarchar (50)  NULL"
        sSql = sSql & vbCrLf & " ,EuroDepositi money NULL"
        sSql = sSql & vbCrLf & " ,EuroPrelievi money NULL"
        sSql = sSql & vbCrLf & " ,IdProgetto int NULL"
        sSql = sSql & vbCrLf & " ,DataReport datetime NULL"
        sSql = sSql & vbCrLf & " ,Spunta smallint NULL"
        sSql = sSql & vbCrLf & " ,Correzione smallint NULL"
        sSql = sSql & vbCrLf & " ,Definito smallint NULL"
        sSql = sSql & vbCrLf & " ,IdSede int NULL"
        sSql = sSql & vbCrLf & " ,IdProgettoAdmin int NULL"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede int NULL"
        sSql = sSql & vbCrLf & " ,idSedeLocale int NULL"
        sSql = sSql & vbCrLf & " ,idprogettorendiconto int NULL"
        sSql = sSql & vbCrLf & " ,idgruppo int NULL"
        sSql = sSql & vbCrLf & " ,SezIva int NULL"
        sSql = sSql & vbCrLf & " ,TipoIva nvarchar (2)  NULL"
        sSql = sSql & vbCrLf & " ,NumeroFattura int NULL"
        sSql = sSql & vbCrLf & " ,NumeroFatturaAcquisto nvarchar (15)  NULL"
        sSql = sSql & vbCrLf & " ,DataFattura datetime NULL"
        sSql = sSql & vbCrLf & " ,TraIva int NULL"
        sSql = sSql & vbCrLf & " ,Aliquota float   NULL"
        sSql = sSql & vbCrLf & " ,QuotaDeduzione float   NULL"
        sSql = sSql & vbCrLf & " ,IdSedeCompetenza int NULL"
        sSql = sSql & vbCrLf & " ,IdSedeAmm int NULL"
        sSql = sSql & vbCrLf & " ,IdPrevidenza int NULL"
        sSql = sSql & vbCrLf & " ,IdImpegnoDettaglio int NULL"
        ' Seleziona and Dividi have defaults, but the INSERT below supplies both from the source,
        ' so the defaults do not fill staged rows.
        sSql = sSql & vbCrLf & " ,Seleziona bit NOT NULL  DEFAULT ((0))"
        sSql = sSql & vbCrLf & " ,Badge nvarchar (20)  NULL"
        sSql = sSql & vbCrLf & " ,DareRendiconto DECIMAL (18,2)  NULL"
        sSql = sSql & vbCrLf & " ,AvereRendiconto DECIMAL (18,2)  NULL"
        sSql = sSql & vbCrLf & " ,Dividi BIT NOT NULL Default (1)"
        sSql = sSql & vbCrLf & " ,EuroDepositiInforEuro money NULL"
        sSql = sSql & vbCrLf & " ,EuroPrelieviInforEuro money NULL"
        sSql = sSql & vbCrLf & " ,EuroDepositiUic money NULL"
        sSql = sSql & vbCrLf & " ,EuroPrelieviUic money NULL"
        sSql = sSql & vbCrLf & " ,EuroCont money NULL"
        sSql = sSql & vbCrLf & " ,eurobilancio money NULL"
        sSql = sSql & vbCrLf & " ,EuroReport money NULL"
        sSql = sSql & vbCrLf & " ,DiffCambioInforEuro DECIMAL (18,2)  NULL"
        sSql = sSql & vbCrLf & " ,DiffCambioUic DECIMAL (18,2)  NULL"
        sSql = sSql & vbCrLf & " ,IsoValuta nvarchar (5)  NULL"
        ' TassoReport is not in the INSERT list, so it stays NULL in every staged row.
        sSql = sSql & vbCrLf & " ,TassoReport numeric (19, 6)  NULL"
        sSql = sSql & vbCrLf & " ,DValuta numeric (19, 4)  NULL"
        sSql = sSql & vbCrLf & " ,AValuta numeric (19, 4)  NULL"
        sSql = sSql & vbCrLf & " ,DareBLoco numeric (19,2)  NULL"
        sSql = sSql & vbCrLf & " ,AvereBLoco numeric (19,2)  NULL"
        sSql = sSql & vbCrLf & " ,TassoCambio numeric (19, 6)  NULL"
        sSql = sSql & vbCrLf & " ,idPagamento int NULL"
        sSql = sSql & vbCrLf & " ,Loco Bit NULL"
        sSql = sSql & vbCrLf & " ,ReportLocked Bit NULL"
        sSql = sSql & vbCrLf & " , NrRes Int Null"
        sSql = sSql & vbCrLf & " , Quantita  Decimal(12,2) NULL"
        sSql = sSql & vbCrLf & " , Prezzo  Decimal(18,2) NULL"
        sSql = sSql & vbCrLf & " , NrPr nvarchar(20) NULL"
        sSql = sSql & vbCrLf & " , IDMacroP int NULL "
        sSql = sSql & vbCrLf & " , IDModuloP int NULL "
        sSql = sSql & vbCrLf & " , IDAreaBilP Numeric(3,1) NULL "
        sSql = sSql & vbCrLf & " , IDQuadroP int NULL "
        sSql = sSql & vbCrLf & " , IDBilETSP int NULL"
        sSql = sSql & vbCrLf & " , IDEconP int NULL "
        sSql = sSql & vbCrLf & " , IDGruppiP nvarchar(25) NULL "
        ' EtsLocked is also left out of the INSERT, so every staged row gets its default of 0.
        sSql = sSql & vbCrLf & " , EtsLocked Bit Not NULL Default (0)"

        sSql = sSql & vbCrLf & " )"
        ' Err is cleared so the test below sees only a failure of the CREATE, not the ignored
        ' ALTER or DROP errors. Without the staging table nothing after this could work, so the
        ' routine stops and saves the command text.
        Err.Clear()
        cn.Execute(sSql)
        If Err.Number <> 0 Then
            MsgBox(Err.Description)
            SalvaInTxtComando(sSql)
            Exit Sub
        End If

        ' Runs once per entry of arrInd, from index 0 through NumInd inclusive. C_Sede holds the
        ' office being processed and is also read by the deletes below.
        For PS = 0 To NumInd
            C_Sede = arrInd(PS)
            ' The column list and the SELECT list are matched by position, so a column added to
            ' one must be added at the same place in the other.
            sSql = "INSERT INTO [" & DbOut & "].[dbo].[" & "Temppartitadoppia" & NomePc & "] ("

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
            sSql = sSql & vbCrLf & "" & ", Quantita"

            sSql = sSql & vbCrLf & "" & ", Prezzo "
            sSql = sSql & vbCrLf & "" & " , NrPr "
            sSql = sSql & vbCrLf & "" & " , IDMacroP  "
            sSql = sSql & vbCrLf & "" & " , IDModuloP "
            sSql = sSql & vbCrLf & "" & " , IDAreaBilP   "
            sSql = sSql & vbCrLf & "" & " , IDQuadroP  "
            sSql = sSql & vbCrLf & "" & " , IDBilETSP"
            sSql = sSql & vbCrLf & "" & " , IDEconP "
            sSql = sSql & vbCrLf & "" & " , IDGruppiP  "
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
            sSql = sSql & vbCrLf & "" & ", Quantita"

            sSql = sSql & vbCrLf & "" & ", Prezzo "
            sSql = sSql & vbCrLf & "" & " , NrPr "
            sSql = sSql & vbCrLf & "" & " , IDMacroP  "
            sSql = sSql & vbCrLf & "" & " , IDModuloP "
            sSql = sSql & vbCrLf & "" & " , IDAreaBilP   "
            sSql = sSql & vbCrLf & "" & " , IDQuadroP  "
            sSql = sSql & vbCrLf & "" & " , IdBilETSP"
            sSql = sSql & vbCrLf & "" & " , IDEconP "
            sSql = sSql & vbCrLf & "" & " , IDGruppiP  "

            ' Rows are chosen by idsedelocale, while the deletes further down and the final
            ' cleanup match on idsede.
            sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[partitadoppia]"

            sSql = sSql & vbCrLf & " where "
            ' C_Sede is concatenated as a number into the statement text.
            sSql = sSql & vbCrLf & " idsedelocale  = " & C_Sede

            sSql = sSql & vbCrLf & " and "

            ' The balance and exercise dates are fetched again for each office. Id_DataBilancio
            ' bounds both the staging filter and every delete below.
            Id_DataBilancio = F_DataBilancio()
            Id_DataEsercizio = F_DataEsercizio()
            Dim DataDefSede As Date


            DataDefSede = LaDataDefSede(C_Sede)

            Dim MinDataLavoro, MaxDataLavoro As Date
            MinDataLavoro = DataDefSede
            MaxDataLavoro = Id_DataEsercizio
            ' Picks the staged period. If the office's definition date is before the balance date,
            ' or the office is 1, every row after the balance date is taken. The current office
            ' (Id_sede) takes rows from the exercise date up to its definition date. Any other
            ' office takes rows from the exercise date onward.
            If LaDataDefSede(C_Sede) < Id_DataBilancio Or C_Sede = 1 Then
                sSql = sSql & vbCrLf & " dataTransazione  > " & StringaData(Id_DataBilancio)
            Else
                If C_Sede = Id_sede Then
                    sSql = sSql & vbCrLf & " dataTransazione  between " & StringaData(Id_DataEsercizio) & " and " & StringaData(LaDataDefSede(C_Sede))
                Else
                    sSql = sSql & vbCrLf & " dataTransazione >= " & StringaData(Id_DataEsercizio)
                End If
            End If
            ' Runs the staging INSERT for this office.
            CreaEseguiSpImport(sSql)
            ' CreaEseguiSpImport shows a failure and saves the command itself, and only errorImp
            ' tells of it. An office whose rows could not be staged keeps its entries: its deletes
            ' are skipped.
            If errorImp Then Continue For
            ' Sostituisci is set to True here, so the replace block below runs for every office
            ' whose staging succeeded.
            Sostituisci = True
            If Sostituisci Then
                ' The deletes start at the exercise date. For the global office they end at its
                ' definition date.
                DataDefSede = LaDataDefSede(C_Sede)
                MaxDataLavoro = DataDefSede
                MinDataLavoro = Id_DataEsercizio
                Dim tDataLavoro As Date
                tDataLavoro = Id_DataEsercizio
                Dim SuApp1 As Date
                SuApp1 = tDataLavoro
                ' The global office's window ends at its definition date. Every other office's
                ' window ends at the newest transaction date read from partitadoppia.
                If C_Sede = Id_SedeGlobale Then
                    ' Day 0 of the following month is the last day of tDataLavoro's month. The
                    ' first window therefore runs from the exercise date to that month's end,
                    ' shortened to MaxDataLavoro if that comes first.
                    SuApp1 = DateSerial(Year(tDataLavoro), Month(tDataLavoro) + 1, 0)
                    If SuApp1 > MaxDataLavoro Then SuApp1 = MaxDataLavoro
                    ' Deletes one calendar month per statement. Example: a start on the 15th and
                    ' an end on the 10th two months later gives three deletes: the 15th to month
                    ' end, the whole next month, and the 1st to the 10th. The next start is then
                    ' the 1st of the following month, past the end, so the loop stops. If the end
                    ' precedes the start, no delete runs.
                    Do While tDataLavoro <= MaxDataLavoro
                        sSql = "delete from [" & DbOut & "].[dbo].[" & "partitadoppia" & "]"
                        sSql = sSql & vbCrLf & " where "
                        sSql = sSql & vbCrLf & " idsede  = " & C_Sede
                        sSql = sSql & vbCrLf & " and "
                        ' Rows dated on or before the balance date are never removed by any of
                        ' these deletes, whatever the window.
                        sSql = sSql & vbCrLf & " dataTransazione  > " & StringaData(Id_DataBilancio)
                        sSql = sSql & vbCrLf & " AND dataTransazione  between  " & StringaData(tDataLavoro) & " AND " & StringaData(SuApp1)
                        CreaEseguiSpImport(sSql)
                        ' Moves to the first day of the month after the window. DateSerial carries
                        ' month 13 into January of the next year, so the loop crosses year ends.
                        tDataLavoro = DateSerial(Year(SuApp1), Month(SuApp1) + 1, 1)
                        SuApp1 = DateSerial(Year(tDataLavoro), Month(tDataLavoro) + 1, 0)
                        If SuApp1 > MaxDataLavoro Then SuApp1 = MaxDataLavoro
                    Loop
                Else
                    ' For offices other than the global one, the end date stays today unless a
                    ' newest transaction date is read.
                    MaxDataLavoro = Today
                    With rrcd1
                        ' MAX is taken over every row of partitadoppia in the database cn is open
                        ' on, not only this office's rows.
                        .Open("SELECT MAX(datatransazione) AS Data from Partitadoppia", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                        If Not .EOF Then MaxDataLavoro = .Fields("data").Value
                        .Close()
                    End With
                    DataDefSede = Id_DataEsercizio
                    tDataLavoro = Id_DataEsercizio

                    SuApp1 = tDataLavoro
                    ' Unlike the global branch, this first window is not shortened to
                    ' MaxDataLavoro. When the newest date falls in the exercise month, the delete
                    ' still reaches that month's last day.
                    SuApp1 = DateSerial(Year(tDataLavoro), Month(tDataLavoro) + 1, 0)
                    ' When the newest date equals the exercise date exactly, no delete is run for
                    ' this office.
                    If MaxDataLavoro = tDataLavoro Then GoTo continua1
                    Do While tDataLavoro <= MaxDataLavoro
                        sSql = "delete from [" & DbOut & "].[dbo].[" & "partitadoppia" & "]"
                        sSql = sSql & vbCrLf & " where "
                        sSql = sSql & vbCrLf & " idsede  = " & C_Sede
                        sSql = sSql & vbCrLf & " and "
                        sSql = sSql & vbCrLf & " dataTransazione  > " & StringaData(Id_DataBilancio)
                        sSql = sSql & vbCrLf & " AND dataTransazione  between " & StringaData(tDataLavoro) & " AND " & StringaData(SuApp1)
                        CreaEseguiSpImport(sSql)
                        tDataLavoro = DateSerial(Year(SuApp1), Month(SuApp1) + 1, 1)
                        SuApp1 = DateSerial(Year(tDataLavoro), Month(tDataLavoro) + 1, 0)
                        If SuApp1 > MaxDataLavoro Then SuApp1 = MaxDataLavoro
                    Loop
                End If
continua1:
            End If
            If Sostituisci = False Then
                sSql = "delete from [" & DbOut & "].[dbo].[" & "Temppartitadoppia" & NomePc & "]"
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " idsede  = " & C_Sede
                sSql = sSql & vbCrLf & " and exists "
                sSql = sSql & vbCrLf & " (SELECT     numerotransazione"
                sSql = sSql & vbCrLf & "                     FROM  [" & DbOut & "].[dbo].[" & "partitadoppia" & "] AS P"
                sSql = sSql & vbCrLf & "                     WHERE (NumeroTransazione = [" & DbOut & "].[dbo].[" & "Temppartitadoppia" & NomePc & "].NumeroTransazione) "
                sSql = sSql & vbCrLf & "                     AND (IdSede = [" & DbOut & "].[dbo].[" & "Temppartitadoppia" & NomePc & "].IdSede) "
                sSql = sSql & vbCrLf & " )"
                CreaEseguiSpImport(sSql)
            End If
        Next
        ' After every office is processed, staged rows whose transaction number and office already
        ' exist in the target are removed. Staging then keeps only rows the target does not hold,
        ' which excludes rows left in the target because they fell outside the deleted windows.
        sSql = "delete from [" & DbOut & "].[dbo].[" & "Temppartitadoppia" & NomePc & "]"


        sSql = sSql & vbCrLf & " where exists "

        sSql = sSql & vbCrLf & " (SELECT     Numerotransazione"
        sSql = sSql & vbCrLf & "                     FROM  [" & DbOut & "].[dbo].[" & "partitadoppia" & "] AS P"
        ' Inside the subquery the bare column names resolve to P, and the fully named staging
        ' table refers to the outer row being tested.
        sSql = sSql & vbCrLf & "                     WHERE (NumeroTransazione = [" & DbOut & "].[dbo].[" & "Temppartitadoppia" & NomePc & "].NumeroTransazione) "
        sSql = sSql & vbCrLf & "                     AND (IdSede = [" & DbOut & "].[dbo].[" & "Temppartitadoppia" & NomePc & "].IdSede) "
        sSql = sSql & vbCrLf & "                     )"
        CreaEseguiSpImport(sSql)

        Exit Sub

' Reached only from errors raised before On Error Resume Next takes over. It shows the message,
' saves whatever sSql holds, and resumes at the statement after the one that failed.
L1:
        MsgBox(Err.Description)
        SalvaInTxtComando(sSql)
        Resume Next
    End Sub
    ''' <summary>
    ''' Builds a join condition on one column between the same-named table in the two databases,
    ''' requiring the source value to be non-NULL. For DbOut A, DbSource B, table T and column ID it
    ''' returns, after a line break, ( [B].[dbo].[T].ID  = [A].[dbo].[T].ID), then a line with AND
    ''' NOT ( [B].[dbo].[T].ID IS NULL).
    ''' </summary>
    Function StringaFiltro1Synchro(ByRef DbOut As String, ByRef DbSource As String, ByRef NomeDabella As String, ByRef NomeTabDest As String, ByRef NomeCampo As String) As String

        StringaFiltro1Synchro = vbCrLf & " ( [" & DbSource & "].[dbo].[" & NomeTabDest & "]." & NomeCampo & "  = [" & DbOut & "].[dbo].[" & NomeTabDest & "]." & NomeCampo & ")"
        StringaFiltro1Synchro = StringaFiltro1Synchro & vbCrLf & " AND NOT  ( [" & DbSource & "].[dbo].[" & NomeTabDest & "]." & NomeCampo & " IS NULL)"
    End Function

    ''' <summary>
    ''' Copies Description, IDConto, IdProgetto and IDConto1 from the source tabellacontiutili onto
    ''' the output rows with the same ID. Source rows without a match are not inserted, and output
    ''' rows without a match keep their values.
    ''' </summary>
    Sub Update_tabellacontiutili(ByRef DbOut As String, ByRef DbSource As String, Optional ByRef C_Sede As Double = 0)


        ' Nothing is done for global office 1, or for a coordination office working on another
        ' office's data (checked below).
        If Id_SedeGlobale = 1 Then Exit Sub
        ' Shows the table being processed on the ImportaParziale form, and Refresh repaints it
        ' before the statements run.
        ImportaParziale.Comunica.Text = "tabellacontiutili"
        ImportaParziale.Refresh()
        On Error GoTo L0
        Err.Clear()
        ' sSql is reset because the four UPDATEs are appended to it and sent as one batch.
        sSql = ""
        If Id_SedeGlobale = 1 Or (Is_Coordinamento And Not Id_SedeGlobale = Id_sede) Then Exit Sub
        ' Each UPDATE only rewrites target rows whose ID exists in the source. If two source rows
        ' share an ID, the
        ' subquery returns more than one value and the statement fails.
        sSql = sSql & vbCrLf & "Update [" & DbOut & "].[dbo].[tabellacontiutili] SET "
        ' The correlated subquery picks the source row whose ID equals the target row's ID, using
        ' the condition built by StringaFiltro1Synchro.
        sSql = sSql & vbCrLf & "Description = (Select Description FROM "
        sSql = sSql & vbCrLf & " [" & DbSource & "].[dbo].[tabellacontiutili] "
        sSql = sSql & " where " & StringaFiltro1Synchro(DbOut, DbSource, "tabellacontiutili", "tabellacontiutili", "ID")
        sSql = sSql & vbCrLf & ")"
        ' The EXISTS test limits the update to target rows that have a source match. Without it,
        ' the subquery would return no row for unmatched rows and set their Description to NULL.
        sSql = sSql & vbCrLf & " where exists (Select ID FROM [" & DbSource & "].[dbo].[tabellacontiutili] where " & StringaFiltro1Synchro(DbOut, DbSource, "tabellacontiutili", "tabellacontiutili", "ID") & ")"

        ' Same pattern for IDConto: each column gets its own UPDATE with its own subquery and
        ' EXISTS test.
        sSql = sSql & vbCrLf & "Update [" & DbOut & "].[dbo].[tabellacontiutili] SET "
        sSql = sSql & vbCrLf & "IDConto = (Select IDConto FROM "
        sSql = sSql & vbCrLf & " [" & DbSource & "].[dbo].[tabellacontiutili] "
        sSql = sSql & " where " & StringaFiltro1Synchro(DbOut, DbSource, "tabellacontiutili", "tabellacontiutili", "ID")
        sSql = sSql & vbCrLf & ")"
        sSql = sSql & vbCrLf & " where exists (Select ID FROM [" & DbSource & "].[dbo].[tabellacontiutili] where " & StringaFiltro1Synchro(DbOut, DbSource, "tabellacontiutili", "tabellacontiutili", "ID") & ")"

        sSql = sSql & vbCrLf & "Update [" & DbOut & "].[dbo].[tabellacontiutili] SET "
        sSql = sSql & vbCrLf & "IdProgetto = (Select IdProgetto FROM "
        sSql = sSql & vbCrLf & " [" & DbSource & "].[dbo].[tabellacontiutili] "
        sSql = sSql & " where " & StringaFiltro1Synchro(DbOut, DbSource, "tabellacontiutili", "tabellacontiutili", "ID")
        sSql = sSql & vbCrLf & ")"
        sSql = sSql & vbCrLf & " where exists (Select ID FROM [" & DbSource & "].[dbo].[tabellacontiutili] where " & StringaFiltro1Synchro(DbOut, DbSource, "tabellacontiutili", "tabellacontiutili", "ID") & ")"

        sSql = sSql & vbCrLf & "Update [" & DbOut & "].[dbo].[tabellacontiutili] SET "
        sSql = sSql & vbCrLf & "IDConto1 = (Select IDConto1 FROM "
        sSql = sSql & vbCrLf & " [" & DbSource & "].[dbo].[tabellacontiutili] "
        sSql = sSql & " where " & StringaFiltro1Synchro(DbOut, DbSource, "tabellacontiutili", "tabellacontiutili", "ID")
        sSql = sSql & vbCrLf & ")"
        sSql = sSql & vbCrLf & " where exists (Select ID FROM [" & DbSource & "].[dbo].[tabellacontiutili] where " & StringaFiltro1Synchro(DbOut, DbSource, "tabellacontiutili", "tabellacontiutili", "ID") & ")"

        ' All four UPDATEs go to CreaEseguiSpImport in one call, separated only by line breaks,
        ' which T-SQL accepts within a batch.
        CreaEseguiSpImport(sSql)
        Exit Sub
' Shows the error and resumes at the next statement, so a failure while building the text does not
' stop the import.
L0:
        MsgBox(Err.Description)
        Resume Next
    End Sub


End Module
