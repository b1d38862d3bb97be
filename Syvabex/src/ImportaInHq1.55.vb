' Stages double-entry rows from a source database into a staging table named TEMPpartitadoppia
' plus NomePc, one site at a time, and deletes from the output partitadoppia the ranges that are
' to be replaced. The procedure first recreates the staging table. Then, for each site code in
' arrInd, it copies that site's rows through a date window built from LaDataDefSedeSynchro,
' F_DataEsercizio and the site settings. When Sostituisci is set, that site's output rows are
' deleted in month-sized passes from the day after its definitive date up to the source's latest
' transaction date; otherwise staged rows already present in the output are dropped. A final pass
' removes from staging every row whose transaction number and site are already in the output;
' Ssql, cn, cn_Synchro, errorImp, PS and C_Sede live outside the procedure, and Ssql is what the
' error handlers save.
Imports System.Math

Partial Module ImportaInHq1

    ''' <summary>
    ''' DbSource names the database read from and DbOut the one whose partitadoppia and staging
    ''' table are written; both are only spliced into bracketed three-part names, so they are read
    ''' here despite ByRef. The caller must already have set arrInd, NumInd, NomePc, Sostituisci,
    ''' IdSource, Id_sede, Id_SedeGlobale and Id_DataBilancio, and must have opened cn_Synchro.
    ''' </summary>
    Private Sub CaricaPdLoco(ByRef DbOut As String, ByRef DbSource As String)
        'viene caricata tutte le sedi loco in hq con tutti i conti e coefficienti e ristriazioni

        On Error Resume Next
        ' The staging table name carries NomePc, so each value of NomePc gets its own table.
        ' Resume Next makes a failed drop, for instance when the table does not exist yet,
        ' harmless.
        Ssql = "DROP TABLE  TEMPpartitadoppia" & NomePc
        cn.Execute(Ssql)

        On Error GoTo ErroreConnessione

        ' Commandtimeout=0 keeps long cross-database statements from being cut off. A failure
        ' shows the message, saves Ssql and ends the procedure.
        cn.Close()
        cn.Open(ConnServer & ";Commandtimeout=0;database=" & Nome_Db)
L0:

        ' IDTransazione is an identity column and is never in the INSERT list, so staged rows get
        ' fresh numbers. A column added here must also appear in the INSERT list and, at the same
        ' position, in the SELECT list below.
        Ssql = "CREATE TABLE  TEMPpartitadoppia" & NomePc & "("
        Ssql = Ssql & "IDTransazione int NOT NULL  IDENTITY(1,1) "

        Ssql = Ssql & vbCrLf & " ,NumeroTransazioneTemp nvarchar (50)  NULL"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione int NULL"
        Ssql = Ssql & vbCrLf & " ,DataTransazione datetime NULL"
        Ssql = Ssql & vbCrLf & " ,IDConto int NULL"
        Ssql = Ssql & vbCrLf & " ,IDContatto int NULL"
        Ssql = Ssql & vbCrLf & " ,IdValuta int NULL"
        Ssql = Ssql & vbCrLf & " ,ImportoDepositi Decimal (18,2) NULL "
        Ssql = Ssql & vbCrLf & " ,ImportoPrelievi Decimal (18,2) NULL "
        Ssql = Ssql & vbCrLf & " ,Description nvarchar (60)  NULL"
        Ssql = Ssql & vbCrLf & " ,Ref_Nr nvarchar (50)  NULL"
        Ssql = Ssql & vbCrLf & " ,EuroDepositi Decimal (18,2) NULL "
        Ssql = Ssql & vbCrLf & " ,EuroPrelievi Decimal (18,2) NULL "
        Ssql = Ssql & vbCrLf & " ,IdProgetto int NULL"
        Ssql = Ssql & vbCrLf & " ,DataReport datetime NULL"
        Ssql = Ssql & vbCrLf & " ,Spunta smallint NULL"
        Ssql = Ssql & vbCrLf & " ,Correzione smallint NULL"
        Ssql = Ssql & vbCrLf & " ,Definito smallint NULL"
        Ssql = Ssql & vbCrLf & " ,IdSede int NULL"
        Ssql = Ssql & vbCrLf & " ,IdProgettoAdmin int NULL"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede int NULL"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale int NULL"
        Ssql = Ssql & vbCrLf & " ,idprogettorendiconto int NULL"
        Ssql = Ssql & vbCrLf & " ,idgruppo int NULL"
        Ssql = Ssql & vbCrLf & " ,SezIva int NULL"
        Ssql = Ssql & vbCrLf & " ,TipoIva nvarchar (2)  NULL"
        Ssql = Ssql & vbCrLf & " ,NumeroFattura int NULL"
        Ssql = Ssql & vbCrLf & " ,NumeroFatturaAcquisto nvarchar (15)  NULL"
        Ssql = Ssql & vbCrLf & " ,DataFattura datetime NULL"
        Ssql = Ssql & vbCrLf & " ,TraIva int NULL"
        Ssql = Ssql & vbCrLf & " ,Aliquota float   NULL"
        Ssql = Ssql & vbCrLf & " ,QuotaDeduzione float   NULL"
        Ssql = Ssql & vbCrLf & " ,IdSedeCompetenza int NULL"
        Ssql = Ssql & vbCrLf & " ,IdSedeAmm int NULL"
        Ssql = Ssql & vbCrLf & " ,IdPrevidenza int NULL"
        Ssql = Ssql & vbCrLf & " ,IdImpegnoDettaglio int NULL"
        ' Seleziona, Dividi and EtsLocked are NOT NULL with defaults, but the INSERT names them
        ' explicitly, so the defaults do not apply and a source row holding NULL in one of them
        ' makes the insert fail.
        Ssql = Ssql & vbCrLf & " ,Seleziona bit NOT NULL  DEFAULT ((0))"
        Ssql = Ssql & vbCrLf & " ,Badge nvarchar (20)  NULL"
        Ssql = Ssql & vbCrLf & " ,DareRendiconto DECIMAL (18,2)  NULL"
        Ssql = Ssql & vbCrLf & " ,AvereRendiconto DECIMAL (18,2)  NULL"
        '02/01/2013
        Ssql = Ssql & vbCrLf & " ,Dividi Bit Not Null Default (1)"
        '02/01/2013
        Ssql = Ssql & vbCrLf & " ,EuroDepositiInforEuro Decimal (18,2) NULL "
        Ssql = Ssql & vbCrLf & " ,EuroPrelieviInforEuro Decimal (18,2) NULL "
        Ssql = Ssql & vbCrLf & " ,EuroDepositiUic Decimal (18,2) NULL "
        Ssql = Ssql & vbCrLf & " ,EuroPrelieviUic Decimal (18,2) NULL "
        Ssql = Ssql & vbCrLf & " ,EuroCont Decimal (18,2) NULL "
        Ssql = Ssql & vbCrLf & " ,eurobilancio Decimal (18,2) NULL "
        Ssql = Ssql & vbCrLf & " ,EuroReport Decimal (18,2) NULL "
        Ssql = Ssql & vbCrLf & " ,DiffCambioInforEuro DECIMAL (18,2)  NULL"
        Ssql = Ssql & vbCrLf & " ,DiffCambioUic DECIMAL (18,2)  NULL"
        Ssql = Ssql & vbCrLf & " ,IsoValuta nvarchar (5)  NULL"
        ' TassoReport, DValuta and AValuta are not in the INSERT list, so they stay NULL in every
        ' staged row.
        Ssql = Ssql & vbCrLf & " ,TassoReport numeric (19, 6)  NULL"
        Ssql = Ssql & vbCrLf & " ,DValuta numeric (19, 4)  NULL"
        Ssql = Ssql & vbCrLf & " ,AValuta numeric (19, 4)  NULL"
        Ssql = Ssql & vbCrLf & " ,DareBLoco numeric (19,2)  NULL"
        Ssql = Ssql & vbCrLf & " ,AvereBLoco numeric (19,2)  NULL"
        Ssql = Ssql & vbCrLf & " ,TassoCambio numeric (18, 10)  NULL"
        Ssql = Ssql & vbCrLf & " ,idPagamento int NULL"
        Ssql = Ssql & vbCrLf & " ,ReportLocked Bit NULL"
        Ssql = Ssql & vbCrLf & " ,Loco Bit NULL"

        Ssql = Ssql & vbCrLf & " , NrRes Int NULL"
        Ssql = Ssql & vbCrLf & " , Quantita  Decimal(12,2) NULL"
        Ssql = Ssql & vbCrLf & " , Prezzo  Decimal(18,2) NULL"
        Ssql = Ssql & vbCrLf & " , NrPr nvarchar(20) NULL"
        Ssql = Ssql & vbCrLf & " , IDMacroP int NULL "
        Ssql = Ssql & vbCrLf & " , IDModuloP int NULL "
        Ssql = Ssql & vbCrLf & " , IDAreaBilP Numeric(3,1) NULL "
        Ssql = Ssql & vbCrLf & " , IDQuadroP int NULL "
        Ssql = Ssql & vbCrLf & " , IdBilETSP int NULL"
        Ssql = Ssql & vbCrLf & " , IdEconP int NULL "
        Ssql = Ssql & vbCrLf & " , IDGruppiP nvarchar(25) NULL "
        '24/05/2020
        Ssql = Ssql & vbCrLf & " , EtsLocked Bit Not NULL Default (0)"

        ' From here on, a failure goes to Errore, which shows and saves the command and resumes at
        ' the next statement, so even a failed CREATE still reaches the DELETE below.
        On Error GoTo Errore:
        Ssql = Ssql & vbCrLf & " )"


        cn.Execute(Ssql)

        ' This also runs after a failed CREATE, for instance when the earlier drop failed and the
        ' table survived; it then empties that table, so rows from an earlier run cannot remain.
        cn.Execute("DELETE FROM   TEMPpartitadoppia" & NomePc)

        On Error Resume Next
        ' Adds idPrevidenza to the source table through cn_Synchro; Resume Next discards the error
        ' raised when the column is already there.
        cn_Synchro.Execute("ALTER TABLE [" & DbSource & "].[dbo].[partitadoppia] ADD idPrevidenza int NULL")

        On Error GoTo Errore:

        Dim c_Data As Date
        Dim PrimoGiornoMeseSuccessivo As Date
        Dim UltimoGiornoMese As Date

        '1) lettura dati da IN_HQ
        PS = 0
        ' arrInd is read from index 0 through NumInd inclusive, so NumInd = 2 means three sites.
        ' Every label below lies inside this loop, so each jump still ends at PS = PS + 1.
        While PS <= NumInd

            C_Sede = arrInd(PS)

            Ssql = ""


            ' INSERT ... SELECT copies all selected rows of one site in a single statement; the
            ' two column lists are paired by position, not by name.
            Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[Temppartitadoppia" & NomePc & "] ("
            'istruzione per inserimento dati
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

            Ssql = Ssql & vbCrLf & " ,DareBLoco"
            Ssql = Ssql & vbCrLf & " ,AvereBLoco"
            Ssql = Ssql & vbCrLf & " ,TassoCambio"
            Ssql = Ssql & vbCrLf & " ,idPagamento"
            Ssql = Ssql & vbCrLf & " ,ReportLocked"
            Ssql = Ssql & vbCrLf & " ,Loco"

            Ssql = Ssql & vbCrLf & " , NrRes "
            Ssql = Ssql & vbCrLf & ", Quantita  "
            Ssql = Ssql & vbCrLf & ", Prezzo  "
            Ssql = Ssql & vbCrLf & ",  NrPr "
            Ssql = Ssql & vbCrLf & " , IDMacroP  "
            Ssql = Ssql & vbCrLf & " , IDModuloP "
            Ssql = Ssql & vbCrLf & " , IDAreaBilP   "
            Ssql = Ssql & vbCrLf & " , IDQuadroP  "

            Ssql = Ssql & vbCrLf & " , IdBilETSP"

            Ssql = Ssql & vbCrLf & " , IdEconP  "
            Ssql = Ssql & vbCrLf & " , IDGruppiP  "

            '24/05/2020
            Ssql = Ssql & vbCrLf & " , EtsLocked"

            On Error GoTo Errore:
            Ssql = Ssql & vbCrLf & " )"

            '  tutti i DATI _Hq
            Ssql = Ssql & vbCrLf & " SELECT "

            ' This list must keep the same count and order as the INSERT list above; a shift by
            ' one puts values into the wrong columns or fails on a type mismatch.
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
            ' IdPrevidenza is filled with the literal 0 for every staged row, whatever the source
            ' column holds.
            Ssql = Ssql & vbCrLf & " ,0"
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

            Ssql = Ssql & vbCrLf & " ,DareBLoco"
            Ssql = Ssql & vbCrLf & " ,AvereBLoco"
            Ssql = Ssql & vbCrLf & " ,TassoCambio"
            Ssql = Ssql & vbCrLf & " ,idPagamento"
            Ssql = Ssql & vbCrLf & " ,ReportLocked"
            Ssql = Ssql & vbCrLf & " ,Loco"
            Ssql = Ssql & vbCrLf & " , NrRes "
            Ssql = Ssql & vbCrLf & " , Quantita  "
            Ssql = Ssql & vbCrLf & " , Prezzo  "
            Ssql = Ssql & vbCrLf & " , NrPr "
            Ssql = Ssql & vbCrLf & " , IDMacroP  "
            Ssql = Ssql & vbCrLf & " , IDModuloP "
            Ssql = Ssql & vbCrLf & " , IDAreaBilP   "
            Ssql = Ssql & vbCrLf & " , IDQuadroP  "

            Ssql = Ssql & vbCrLf & " , IdBilETSP"

            Ssql = Ssql & vbCrLf & " , IdEconP  "
            Ssql = Ssql & vbCrLf & " , IDGruppiP  "

            '24/05/2020
            Ssql = Ssql & vbCrLf & " , EtsLocked"

            On Error GoTo Errore:
            ' Only rows of the current site are read, and the trailing "and" must be followed by
            ' one of the date conditions chosen below.
            Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[partitadoppia]"
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " idsede  = " & C_Sede
            Ssql = Ssql & vbCrLf & " and "

            ' With Id_SedeGlobale = 1, every site takes rows after its definitive date c_Data.
            ' Otherwise, with IdSource = 1, three cases apply. The global site itself takes the
            ' span from the exercise start to c_Data. Site 1 takes rows after Id_DataBilancio.
            ' Other sites take the exercise-start-to-c_Data span when Id_sede is the global site.
            ' Every remaining case takes rows after c_Data.
            c_Data = LaDataDefSedeSynchro(C_Sede)
            'se sto lavorando su local dei padri
            If Id_SedeGlobale = 1 Then
                Ssql = Ssql & vbCrLf & " dataTransazione  > " & StringaData(c_Data)
            Else
                ' Example: with Id_SedeGlobale = 5 and IdSource = 1, site 5 takes this branch and
                ' site 1 the next one. Site 7 takes the one after that when Id_sede is 5, and the
                ' last one otherwise.
                If C_Sede = Id_SedeGlobale And IdSource = 1 Then
                    Ssql = Ssql & vbCrLf & " dataTransazione  between  " & StringaData(F_DataEsercizio()) & " AND " & StringaData(c_Data)
                Else
                    If C_Sede = 1 And IdSource = 1 Then
                        Ssql = Ssql & vbCrLf & " dataTransazione  > " & StringaData(Id_DataBilancio)
                    Else
                        If Id_sede = Id_SedeGlobale And IdSource = 1 Then
                            If c_Data < F_DataEsercizio() Then
                                'non faccio niente
                            Else
                                Ssql = Ssql & vbCrLf & " dataTransazione  between  " & StringaData(F_DataEsercizio()) & " AND " & StringaData(c_Data)
                            End If
                        Else
                            Ssql = Ssql & vbCrLf & " dataTransazione  > " & StringaData(c_Data)
                        End If
                    End If
                End If
            End If

            CreaEseguiSpImport(Ssql)
            ' CreaEseguiSpImport shows a failure and saves the command itself, and only errorImp
            ' tells of it. A branch whose rows could not be staged keeps its entries: its deletes
            ' are skipped.
            If errorImp Then GoTo Avanti

            Ssql = Ssql & vbCrLf & " dataTransazione  > " & StringaData(c_Data)

            ' With Sostituisci set, this site's output rows after its definitive date are deleted,
            ' so the final cleanup no longer removes their staged copies. Without it, the code
            ' jumps straight to Avanti.
            If Sostituisci = True Then

                '11/11/2013 qui introduco le variazioni di dati parziali dal primo giorno esercizio all'ultimo giorno dell'utlimo mese inserito 

                'vedo qual'e la parte da sostituire
                'se la data esercizio è minore della data inserita qui la data_definitiva
                'questo vale solo per le sedi Locali

                'vedo qual'e la parte da sostituire
                'se la data esercizio è minore della data inserita qui la data_definitiva
                'questo vale solo per le sedi Locali
                c_Data = LaDataDefSedeSynchro(C_Sede)

                Dim UltimaDataTransazioneDef As Date
                Dim DataTrattamento As Date
                Dim ProssimoGiornoDataTrattamento As Date
                Dim FineMese As Date

                'ricavo qual'è l'ultima data transazione
                UltimaDataTransazioneDef = Today


                Dim rs29 As ADODB.Recordset = rrcd1
                ' The maximum runs over all sites of the source table, not only C_Sede, so every
                ' site's delete range ends at the same date. An empty table or a NULL maximum
                ' leaves Today in place.
                rs29.Open("Select MAX(datatransazione) as Data from [" & DbSource & "].[dbo].[partitadoppia]", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If rs29.EOF = False Then
                    If IsDBNull(rs29.Fields("data").Value) = False Then
                        UltimaDataTransazioneDef = rs29.Fields("data").Value
                    End If
                End If
                rs29.Close()

                rs29 = Nothing

                'se la datatrattamento è maggiore della data di sistema + 1 anno metto == al 31/12 + 1 anno
                '05/09/2018
                If Year(UltimaDataTransazioneDef) > Year(Today) + 1 Then
                    UltimaDataTransazioneDef = DateSerial(Year(Today) + 1, 12, 31)
                End If
                'la aggiorno come datatrattamento
                If UltimaDataTransazioneDef < c_Data Then
                    'passo alla prossima sede perxchè    
                    GoTo Salto
                Else
                    ' A latest source date equal to the definitive date leaves nothing after it to
                    ' delete, so Avanti is taken and Salto is skipped. A latest date before the
                    ' definitive date has already gone to Salto.
                    If UltimaDataTransazioneDef = c_Data Then
                        GoTo Avanti
                    Else
                        ' DateSerial rolls over. If c_Data is the 15th, DataTrattamento is the
                        ' 16th; if c_Data is the last day of a month, it is the 1st of the next
                        ' month. FineMese takes day 0 of the following month, which is the last
                        ' day of c_Data's month. The loop then deletes one month per pass while
                        ' DataTrattamento is on or before the last date, so the month holding
                        ' that date is deleted too.
                        DataTrattamento = DateSerial(Year(c_Data), Month(c_Data), Day(c_Data) + 1)
                        'questa è l'ultima data dell' ultimo mese inserito           
                        FineMese = DateSerial(Year(c_Data), Month(c_Data) + 1, 0)

                        'posso cancella anno,mese corrente

                        While Not DataTrattamento > UltimaDataTransazioneDef
                            'DATATRATTAMENTO ES 01/01/2005
                            '  	-1- 	delete from partitadoppiadef where data =[2015-05]
                            Ssql = "delete from [" & DbOut & "].[dbo].[partitadoppia]"
                            Ssql = Ssql & vbCrLf & " where "
                            '1- 	delete from partitadoppiadef where idsede=16 and data =[2015-05]
                            Ssql = Ssql & vbCrLf & " idsede  = " & C_Sede
                            Ssql = Ssql & vbCrLf & " and "
                            ' These branches follow the same choice as the staging filter. Only
                            ' the Id_SedeGlobale = 1 case and the site-1 case use the month
                            ' window; the others build the same condition on every pass, so
                            ' repeated passes repeat one delete.
                            If Id_SedeGlobale = 1 Then
                                Ssql = Ssql & vbCrLf & " dataTransazione  between " & StringaData(DataTrattamento) & " AND " & StringaData(FineMese)
                            Else
                                If C_Sede = Id_SedeGlobale And IdSource = 1 Then
                                    Ssql = Ssql & vbCrLf & " dataTransazione  between  " & StringaData(F_DataEsercizio()) & " AND " & StringaData(c_Data)
                                Else
                                    If C_Sede = 1 And IdSource = 1 Then
                                        Ssql = Ssql & vbCrLf & " dataTransazione  > " & StringaData(Id_DataBilancio)
                                        Ssql = Ssql & vbCrLf & " AND dataTransazione  between " & StringaData(DataTrattamento) & " AND " & StringaData(FineMese)
                                    Else
                                        If Id_sede = Id_SedeGlobale And IdSource = 1 Then
                                            ' Exit While ends the month loop for this site, and
                                            ' control falls through to Salto.
                                            If c_Data < F_DataEsercizio() Then
                                                'non faccio niente
                                                Exit While
                                            Else
                                                Ssql = Ssql & vbCrLf & " dataTransazione  between  " & StringaData(F_DataEsercizio()) & " AND " & StringaData(c_Data)
                                            End If
                                        Else
                                            Ssql = Ssql & vbCrLf & " dataTransazione  > " & StringaData(c_Data)
                                        End If
                                    End If
                                End If
                            End If

                            ' A failing delete goes to Errore, which resumes at the next
                            ' statement, so the loop still advances. DataTrattamento then moves to
                            ' the 1st of the month after FineMese, and FineMese to that month's
                            ' last day. After December, month 13 in DateSerial rolls into January
                            ' of the next year.
                            cn.Execute(Ssql)

                            'pasare al altro inizio/fine mese
                            'devo dalla prima giorno + 1  mese
                            DataTrattamento = DateSerial(Year(FineMese), Month(FineMese) + 1, 1)
                            '11/09/2017
                            FineMese = DateSerial(Year(CDate(DataTrattamento)), Month(CDate(DataTrattamento)) + 1, 0)
                            ' DATATRATTAMENTO  ES 01/05/2015
                            'FINEMESE 31-05-2015
                        End While
                    End If
                End If
            Else
                ' Without Sostituisci, nothing is deleted from the output and Salto is skipped.
                GoTo Avanti:
            End If

' Reached after the month loop ends, or directly when the latest source date is before the
' definitive date.
Salto:

            'devo vedere se sto lavorando su loco o Hq
            '01/10/2014
            If C_Sede = Id_SedeGlobale And Id_SedeGlobale <> 1 And IdSource = 1 Then
                'in Hq prima cancello le righe della partita doppia della sede  in hq


                Ssql = "delete from [" & DbOut & "].[dbo].[partitadoppia]"
                Ssql = Ssql & vbCrLf & " where "
                ' This uses Id_sede, not C_Sede, so it removes output rows of Id_sede for as long
                ' as the loop's current site is the global one.
                Ssql = Ssql & vbCrLf & " idsede  = " & Id_sede
                Ssql = Ssql & vbCrLf & " and "

                ' c_Data is overwritten with Id_sede's definitive date. Rows between the exercise
                ' start and that date are deleted, and nothing runs when that date falls before
                ' the exercise start.
                c_Data = LaDataDefSedeSynchro(Id_sede)
                If c_Data < F_DataEsercizio() Then
                    'non faccio niente
                Else
                    Ssql = Ssql & vbCrLf & " dataTransazione  between  " & StringaData(F_DataEsercizio()) & " AND " & StringaData(c_Data)
                    cn.Execute(Ssql)
                End If
            End If
' Every site ends here, including after a failed staging insert or an equal latest date.
Avanti:


            ' Without Sostituisci, staged rows of this site are removed when their transaction
            ' number and site already exist in the output, so only new transactions stay. The
            ' match uses idsedelocale, not idsede, against C_Sede, and the command runs through
            ' cn_Synchro.
            If Sostituisci = False Then

                Ssql = "delete from [" & DbOut & "].[dbo].[Temppartitadoppia" & NomePc & "]"
                Ssql = Ssql & vbCrLf & " where "
                'tolto 08/01/2013
                Ssql = Ssql & vbCrLf & " idsedelocale  = " & C_Sede
                'fine 08/01/2013
                Ssql = Ssql & vbCrLf & " and exists "
                Ssql = Ssql & vbCrLf & " (SELECT     numerotransazione"
                Ssql = Ssql & vbCrLf & "                     FROM  [" & DbOut & "].[dbo].[partitadoppia] AS P"
                Ssql = Ssql & vbCrLf & "                     WHERE (NumeroTransazione = [" & DbOut & "].[dbo].[Temppartitadoppia" & NomePc & "].NumeroTransazione) "
                Ssql = Ssql & vbCrLf & "                     AND (IdSede = [" & DbOut & "].[dbo].[Temppartitadoppia" & NomePc & "].IdSede) "
                Ssql = Ssql & vbCrLf & " )"

                'qui va   in Synchro
                'importo i valori originali della sede      
                cn_Synchro.Execute(Ssql)
            End If
            PS = PS + 1
        End While

        ' After all sites, every staged row whose NumeroTransazione and IdSede pair is already in
        ' the output is removed. For example, transaction 40 of site 16 stays only if no output
        ' row has NumeroTransazione 40 and IdSede 16. Rows whose output copies were deleted above
        ' no longer match, so they stay.
        Ssql = "delete from [" & DbOut & "].[dbo].[Temppartitadoppia" & NomePc & "]"
        Ssql = Ssql & vbCrLf & " where exists "
        Ssql = Ssql & vbCrLf & " (SELECT     Numerotransazione"
        Ssql = Ssql & vbCrLf & "                     FROM  [" & DbOut & "].[dbo].[partitadoppia] AS P"
        Ssql = Ssql & vbCrLf & "                     WHERE (NumeroTransazione = [" & DbOut & "].[dbo].[Temppartitadoppia" & NomePc & "].NumeroTransazione) "
        Ssql = Ssql & vbCrLf & "                     AND (IdSede = [" & DbOut & "].[dbo].[Temppartitadoppia" & NomePc & "].IdSede) "
        Ssql = Ssql & vbCrLf & "                     )"

        cn.Execute(Ssql)

        ' Exit Sub keeps normal completion from falling into the handlers.
        Exit Sub
Errore:
        'entry duplicate
        MsgBox(Err.Description)
        'sicurezzadef
        SalvaInTxtComando(Ssql)
        ' Resume Next continues at the statement after the failing one, so one failed command does
        ' not stop the remaining steps or sites.
        Resume Next
' This is reached only from errors raised before the switch to Errore. The procedure ends here,
' since the connection could not be reopened.
ErroreConnessione:
        MsgBox(Err.Description)
        SalvaInTxtComando(Ssql)
        Exit Sub
    End Sub
End Module
