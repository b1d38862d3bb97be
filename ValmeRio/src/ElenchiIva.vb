' Prepares database objects for printing the VAT registers: it tests whether intra-community VAT
' sections exist, builds views that split ledger rows by IvaTrattamento.tipo, builds the NewLggIva
' view, and recreates a StampaIvaOr table through the temporary connection. CreaRigaFattura and
' CreaRigaFatturaIntra each drop ten views and create them again over one source table, and then
' drop and recreate StampaIvaOr. CreaRigheLggFatture joins rows from partitadoppia and
' partitadoppiaIntra into one view, filtered by date and section. The three procedures run under
' On Error Resume Next, so any statement that raises an error is skipped and execution carries on.
' The view-building code shares the module-level Ssql string, and each block rebuilds it from
' scratch.
Imports ValmeRio.ModuliUniversali
Partial Module ElenchiIva
    ''' <summary>
    ''' Module-level totals kept as Double. The Ap group is a parallel set of the same four
    ''' quantities.
    ''' </summary>
    Public TotImp, TotIva, TotNimp, TotEs As Double
    Public TotImpAp, TotIvaAp, TotNimpAp, TotEsAp As Double
    ''' <summary>
    ''' Scratch buffer for SQL text. Every block in the view builders assigns it again before
    ''' appending, so text from an earlier statement never leaks into the next one.
    ''' </summary>
    Private Ssql, sqlS As String
    Dim rcdB As New ADODB.Recordset
    Public RTOR As RTO, RtCliR As RtCli, Riep1R As Riep1, RCodaR As RCoda
    ''' <summary>
    ''' Returns True only if at least one ivasezionale row has a non-zero, non-null intra value. For
    ''' example, rows with intra 0, NULL and -1 give True because of the -1 row. The initial False
    ''' covers an empty table and a table where every row has 0 or NULL.
    ''' </summary>
    Public Function F_UsaIntrastat() As Boolean
        F_UsaIntrastat = False
        Dim Rs As New ADODB.Recordset
        With Rs
            ' The recordset is opened only to test EOF. No field is read, so the first row found
            ' is enough to decide the result.
            .Open("Select * FROM ivasezionale where not intra =0 and not intra is null", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                F_UsaIntrastat = True
            End If
            .Close()
        End With
        ' Releases the recordset after it has been closed, so the connection is not held between
        ' calls.
        Rs = Nothing
    End Function
    ''' <summary>
    ''' Rebuilds the ten classification views over either Partitadoppia or PartitadoppiaIntra and
    ''' recreates StampaIvaOr. It then tries to create the Intra intestazione view as well. The view
    ''' names are the same whatever Intra is, so each call replaces the contents of the same views
    ''' instead of making a second set.
    ''' </summary>
    Public Sub CreaRigaFattura(ByVal Intra As Boolean, Optional ByRef tipoiva As String = "", Optional ByRef SezIva As Double = 0, Optional ByRef NumeroFattura As String = "")
        ' With errors suppressed, dropping a view that does not exist yet, as on a first run, is
        ' skipped silently and the creates still run.
        On Error Resume Next

        Dim query As String
        ' Source table for every view below. With Intra True the text becomes "SELECT
        ' PartitadoppiaIntra.* FROM  PartitadoppiaIntra INNER JOIN ...". The leading space in the
        ' Intra name is harmless because it always follows a space.
        query = "Partitadoppia"
        If Intra = True Then
            query = " PartitadoppiaIntra"
        End If
        ' Every drop must come before its create, because CREATE VIEW fails when the name already
        ' exists. A failed create is skipped and would leave the old definition in place.
        EseguiSqlComm("DROP view [EstraiIntestazioneFattura]")
        EseguiSqlComm("DROP view [EstraiImponibileIvaDeducibile]")
        EseguiSqlComm("DROP view [EstraiNonImponibile]")
        EseguiSqlComm("DROP view [EstraiEsente]")
        EseguiSqlComm("DROP view [EstraiEscluso]")
        EseguiSqlComm("DROP view [EstraiIvaNonDeducibile]")
        EseguiSqlComm("DROP view [EstraiIvaParzDeducibile]")
        EseguiSqlComm("DROP view [EstraiTotIvaParzDeducibile]")
        EseguiSqlComm("DROP view [EstraiTotIvaNonDeducibile]")
        EseguiSqlComm("DROP view [EstraiTotIvaDeducibile]")

        ' Each view keeps all source columns for rows whose treatment row has one fixed tipo.
        ' Because of the inner join, a row whose TraIva matches no IvaTrattamento row, or whose
        ' tipo is not among 1–7, 97, 98 and 99, appears in none of the views.
        Ssql = " SELECT "
        Ssql = Ssql & " " & query & ".* "
        Ssql = Ssql & " FROM    " & query & " INNER JOIN IvaTrattamento ON IvaTrattamento.IdAutoNumber = " & query & ".TraIva where IvaTrattamento.tipo =1"
        ' The SELECT is wrapped in parentheses inside CREATE VIEW. The same pattern repeats for
        ' each tipo below.
        EseguiSqlComm("create view [EstraiIntestazioneFattura] as (" & Ssql & ")")

        Ssql = " SELECT "
        Ssql = Ssql & " " & query & ".*"
        Ssql = Ssql & " FROM    " & query & " INNER JOIN IvaTrattamento ON IvaTrattamento.IdAutoNumber = " & query & ".TraIva where IvaTrattamento.tipo =2"
        EseguiSqlComm("create view [EstraiImponibileIvaDeducibile] as (" & Ssql & ")")

        Ssql = " SELECT "
        Ssql = Ssql & " " & query & ".*"
        Ssql = Ssql & " FROM    " & query & " INNER JOIN IvaTrattamento ON IvaTrattamento.IdAutoNumber = " & query & ".TraIva where IvaTrattamento.tipo =3"
        EseguiSqlComm("create view  [EstraiNonImponibile] as (" & Ssql & ")")

        Ssql = " SELECT "
        Ssql = Ssql & " " & query & ".*"
        Ssql = Ssql & " FROM    " & query & " INNER JOIN IvaTrattamento ON IvaTrattamento.IdAutoNumber = " & query & ".TraIva where IvaTrattamento.tipo =4"
        EseguiSqlComm("create view  [EstraiEsente] as (" & Ssql & ")")

        Ssql = " SELECT "
        Ssql = Ssql & " " & query & ".*"
        Ssql = Ssql & " FROM    " & query & " INNER JOIN IvaTrattamento ON IvaTrattamento.IdAutoNumber = " & query & ".TraIva where IvaTrattamento.tipo =5"
        EseguiSqlComm("create view  [EstraiEscluso] as (" & Ssql & ")")

        Ssql = " SELECT "
        Ssql = Ssql & " " & query & ".*"
        Ssql = Ssql & " FROM    " & query & " INNER JOIN IvaTrattamento ON IvaTrattamento.IdAutoNumber = " & query & ".TraIva where IvaTrattamento.tipo =6"
        EseguiSqlComm("create view  [EstraiIvaNonDeducibile] as (" & Ssql & ")")

        Ssql = " SELECT "
        Ssql = Ssql & " " & query & ".*"
        Ssql = Ssql & " FROM    " & query & " INNER JOIN IvaTrattamento ON IvaTrattamento.IdAutoNumber = " & query & ".TraIva where IvaTrattamento.tipo =7"
        EseguiSqlComm("create view  [EstraiIvaParzDeducibile] as (" & Ssql & ")") 'IvaParzDeducibile

        Ssql = " SELECT "
        Ssql = Ssql & " " & query & ".*"
        ' Codes 97, 98 and 99 get their own views, separate from codes 7, 6 and 2. A row belongs
        ' to exactly one view, chosen by its single tipo value.
        Ssql = Ssql & " FROM    " & query & " INNER JOIN IvaTrattamento ON IvaTrattamento.IdAutoNumber = " & query & ".TraIva where IvaTrattamento.tipo =97"
        EseguiSqlComm("create view  [EstraiTotIvaParzDeducibile] as (" & Ssql & ")") 'IvaParzDeducibile

        Ssql = " SELECT "
        Ssql = Ssql & " " & query & ".*"
        Ssql = Ssql & " FROM    " & query & " INNER JOIN IvaTrattamento ON IvaTrattamento.IdAutoNumber = " & query & ".TraIva where IvaTrattamento.tipo =98"
        EseguiSqlComm("create view [EstraiTotIvaNonDeducibile] as (" & Ssql & ")")  'IvaNonDeducibile

        Ssql = " SELECT "
        Ssql = Ssql & " " & query & ".*"
        Ssql = Ssql & " FROM    " & query & " INNER JOIN IvaTrattamento ON IvaTrattamento.IdAutoNumber = " & query & ".TraIva where IvaTrattamento.tipo =99"
        EseguiSqlComm("create view  [EstraiTotIvaDeducibile] as (" & Ssql & ")")

        ' Column layout of the print work table. The identity column numbers rows from 1 in insert
        ' order, and amounts are stored as Decimal(18,2), so values are held to two decimals.
        Ssql = "Create table [StampaIvaOr] ("
        Ssql = Ssql & " id int not null identity(1,1),"
        Ssql = Ssql & " [Nome] nvarchar (255) NULL,"
        Ssql = Ssql & " [PIva] nvarchar (50) NULL,"
        Ssql = Ssql & " [Pagina] int NULL,"
        Ssql = Ssql & " [Riga] int NULL,"
        Ssql = Ssql & " [Progressivo] int NULL,"
        Ssql = Ssql & " [DataReg] smalldatetime NULL,"
        Ssql = Ssql & " [NumeroFattura] nvarchar (50) NULL,"
        Ssql = Ssql & " [Descrizione] nvarchar (45) NULL,"
        Ssql = Ssql & " [IdValuta] int NULL,"
        Ssql = Ssql & " [STasso] Decimal (18,2) NULL ,"
        Ssql = Ssql & " [ImponibileValuta] Decimal (18,2) NULL ,"
        Ssql = Ssql & " [ImponibileEuro] Decimal (18,2) NULL ,"
        Ssql = Ssql & " [ImponibileNDEuro] Decimal (18,2) NULL ,"
        Ssql = Ssql & " [Aliquota] int NULL,"
        Ssql = Ssql & " [QuotaDeduzione] int NULL,"
        Ssql = Ssql & " [IvaDeducibile] Decimal (18,2) NULL ,"
        Ssql = Ssql & " [IvaNonDeducibile] Decimal (18,2) NULL ,"
        Ssql = Ssql & " [ArtNI] Decimal (18,2) NULL ,"
        Ssql = Ssql & " [NImponibileEuro] Decimal (18,2) NULL ,"
        Ssql = Ssql & " [ArtEs] int NULL,"
        Ssql = Ssql & " [Esente] Decimal (18,2) NULL ,"
        Ssql = Ssql & " [ArtEsc] int NULL,"
        Ssql = Ssql & " [Escluso] Decimal (18,2) NULL ,"
        Ssql = Ssql & " [ArtFC] int NULL,"
        Ssql = Ssql & " [FCampo] Decimal (18,2) NULL ,"
        Ssql = Ssql & " [TFattura] Decimal (18,2) NULL ,"
        Ssql = Ssql & " [idcontatto] int NULL"
        Ssql = Ssql & " )"
        ' The table is created through EseguiSqlCommTmp after Apri_SCTemp, not through cn, so it
        ' lives on the temporary connection and not beside the views.
        Close_rrcd()
        Apri_SCTemp()
        ' Dropping first empties the table on every call. Rows left by an earlier print are
        ' discarded, and the new identity count starts again at 1.
        EseguiSqlCommTmp("drop table StampaIvaOr")
        EseguiSqlCommTmp(Ssql)

        '1********************************************************************'
        'Totale Fattura'
        Ssql = " SELECT "
        ' This block always reads partitadoppiaIntra, whatever Intra is, and is not preceded by a
        ' drop here. If the view already exists, the create fails and is skipped, leaving the
        ' definition made by CreaRigaFatturaIntra.
        Ssql = Ssql & " partitadoppiaIntra.* "
        Ssql = Ssql & " FROM    partitadoppiaIntra  INNER JOIN IvaTrattamento ON IvaTrattamento.IdAutoNumber = partitadoppiaIntra.TraIva where IvaTrattamento.tipo =1"
        EseguiSqlComm("create view [EstraiIntestazioneFatturaIntra] as (" & Ssql & ")")


    End Sub
    ''' <summary>
    ''' Recreates the NewLggIva view as one row set over both ledger tables. The set is limited to a
    ''' date range, or to dates after Id_DataBilancio, and optionally to one VAT section. A SezIva
    ''' of 0, the default, means all sections.
    ''' </summary>
    Public Sub CreaRigheLggFatture(ByVal DataIn As Date, ByVal DataFin As Date, Optional ByRef SezIva As Double = 0)
        On Error Resume Next
        ' Executed directly on cn. If the view is missing, the error is skipped, so the create
        ' below still runs.
        cn.Execute("Drop VIEW NewLggIva")

        '---------------------------------------------------



        sqL = " CREATE VIEW NewLggIva AS ("
        sqL = sqL & vbCrLf & " SELECT   "

        '=========== NOME CONTO =================================

        sqL = sqL & vbCrLf & "  SI.descrizione"
        sqL = sqL & vbCrLf & " , SI.AreaAttivita"

        sqL = sqL & vbCrLf & " , PD.SezIva "
        sqL = sqL & vbCrLf & " , 0 as Intra "
        ' Rows are labelled by searching for the letter A in TipoIva. For example, a value 'VA'
        ' counts as Acquisti because it contains A. A NULL TipoIva makes LIKE unknown, so it falls
        ' to 'Vendite'.
        sqL = sqL & vbCrLf & " , CASE WHEN PD.TipoIva LIKE '%A%' THEN 'Acquisti' ELSE 'Vendite' END AS TipoIva"
        sqL = sqL & vbCrLf & " , PD.NumeroTransazioneTemp"
        sqL = sqL & vbCrLf & " , PD.NumeroTransazione"
        sqL = sqL & vbCrLf & " , PD.DataTransazione"

        sqL = sqL & vbCrLf & " , G.BudgetItem"
        ' The contact's company name is used when idcontatto is positive; otherwise the group's
        ' Dettagli is used. A NULL idcontatto is not > 0, so it also takes Dettagli.
        sqL = sqL & vbCrLf & " , case when PD.idcontatto > 0 then CO.nomesocietà else G.Dettagli end as nomeconto"
        sqL = sqL & vbCrLf & " , PD.NumeroFattura"
        sqL = sqL & vbCrLf & " , PD.NumeroFatturaAcquisto"
        sqL = sqL & vbCrLf & " , PD.DataFattura"
        sqL = sqL & vbCrLf & " , IT.Tipo"
        sqL = sqL & vbCrLf & " , IT.Descrizione AS TrattIva"
        sqL = sqL & vbCrLf & " , PD.Aliquota"
        sqL = sqL & vbCrLf & " , PD.QuotaDeduzione"
        sqL = sqL & vbCrLf & " , PD.Description"
        sqL = sqL & vbCrLf & " , valute.Descrizione AS Val"

        sqL = sqL & vbCrLf & " , PD.ImportoDepositi"
        sqL = sqL & vbCrLf & " , PD.ImportoPrelievi"
        sqL = sqL & vbCrLf & " , PD.EuroDepositi"
        sqL = sqL & vbCrLf & " , PD.EuroPrelievi"

        '==========================================================
        sqL = sqL & vbCrLf & " FROM partitadoppia PD"
        ' These inner joins drop any ledger row that has no matching currency, group, section or
        ' treatment. Only the contatti join is outer, so rows without a contact are kept.
        sqL = sqL & vbCrLf & " INNER JOIN valute ON PD.IdValuta = valute.Id "
        sqL = sqL & vbCrLf & " INNER JOIN GruppiCoge G ON PD.IdGruppo = G.IdGruppo "
        sqL = sqL & vbCrLf & " INNER JOIN IvaSezionale SI ON PD.SezIva = SI.id "
        sqL = sqL & vbCrLf & " INNER JOIN IvaTrattamento IT ON PD.TraIva = IT.IdAutoNumber "
        sqL = sqL & vbCrLf & " LEFT OUTER JOIN contatti CO ON PD.IDContatto = CO.IdContatto"
        sqL = sqL & vbCrLf & " Where "

        ' A range is used only when IsNt returns False for both dates. BETWEEN includes both
        ' endpoints. Otherwise the filter is strictly after Id_DataBilancio, so a row dated
        ' exactly on that date is excluded.
        If IsNt(DataIn) = False And IsNt(DataFin) = False Then
            sqL = sqL & vbCrLf & " PD.datatransazione Between" & StringaData(DataIn) & " AND " & StringaData(DataFin) & ""
        Else
            sqL = sqL & vbCrLf & " PD.datatransazione >" & StringaData(Id_DataBilancio) & ""
        End If
        ' SezIva is appended as text. For example, 3 produces "AND PD.SezIva =3", and any value of
        ' 0 or below adds no section filter.
        If SezIva > 0 Then
            sqL = sqL & vbCrLf & " AND PD.SezIva =" & SezIva & ""
        End If

        ' UNION ALL keeps rows that are identical in every column. The constant Intra column tells
        ' the two branches apart. Both SELECT lists must keep the same column count and order.
        sqL = sqL & vbCrLf & " UNION ALL "
        ' This second branch mirrors the first with the constant Intra set to 1 and the source
        ' partitadoppiaIntra. Any column added above must be added here in the same position.
        sqL = sqL & vbCrLf & " SELECT   "

        '=========== NOME CONTO =================================

        sqL = sqL & vbCrLf & "  SI.descrizione"
        sqL = sqL & vbCrLf & " , SI.AreaAttivita"

        sqL = sqL & vbCrLf & " , PD.SezIva "
        sqL = sqL & vbCrLf & " , 1 as Intra "
        sqL = sqL & vbCrLf & " , CASE WHEN PD.TipoIva LIKE '%A%' THEN 'Acquisti' ELSE 'Vendite' END AS TipoIva"
        sqL = sqL & vbCrLf & " , PD.NumeroTransazioneTemp"
        sqL = sqL & vbCrLf & " , PD.NumeroTransazione"
        sqL = sqL & vbCrLf & " , PD.DataTransazione"

        sqL = sqL & vbCrLf & " , G.BudgetItem"
        sqL = sqL & vbCrLf & " , case when PD.idcontatto > 0 then CO.nomesocietà else G.Dettagli end as nomeconto"
        sqL = sqL & vbCrLf & " , PD.NumeroFattura"
        sqL = sqL & vbCrLf & " , PD.NumeroFatturaAcquisto"
        sqL = sqL & vbCrLf & " , PD.DataFattura"
        sqL = sqL & vbCrLf & " , IT.Tipo"
        sqL = sqL & vbCrLf & " , IT.Descrizione AS TrattIva"
        sqL = sqL & vbCrLf & " , PD.Aliquota"
        sqL = sqL & vbCrLf & " , PD.QuotaDeduzione"
        sqL = sqL & vbCrLf & " , PD.Description"
        sqL = sqL & vbCrLf & " , valute.Descrizione AS Val"

        sqL = sqL & vbCrLf & " , PD.ImportoDepositi"
        sqL = sqL & vbCrLf & " , PD.ImportoPrelievi"
        sqL = sqL & vbCrLf & " , PD.EuroDepositi"
        sqL = sqL & vbCrLf & " , PD.EuroPrelievi"

        '==========================================================
        sqL = sqL & vbCrLf & " FROM partitadoppiaIntra PD"
        sqL = sqL & vbCrLf & " INNER JOIN valute ON PD.IdValuta = valute.Id "
        sqL = sqL & vbCrLf & " INNER JOIN GruppiCoge G ON PD.IdGruppo = G.IdGruppo "
        sqL = sqL & vbCrLf & " INNER JOIN IvaSezionale SI ON PD.SezIva = SI.id "
        sqL = sqL & vbCrLf & " INNER JOIN IvaTrattamento IT ON PD.TraIva = IT.IdAutoNumber "
        sqL = sqL & vbCrLf & " LEFT OUTER JOIN contatti CO ON PD.IDContatto = CO.IdContatto"
        sqL = sqL & vbCrLf & " Where "

        ' The filters are repeated because each branch of the UNION has its own WHERE. Omitting
        ' them here would let every intra row through unfiltered.
        If IsNt(DataIn) = False And IsNt(DataFin) = False Then
            sqL = sqL & vbCrLf & " PD.datatransazione Between" & StringaData(DataIn) & " AND " & StringaData(DataFin) & ""
        Else
            sqL = sqL & vbCrLf & " PD.datatransazione >" & StringaData(Id_DataBilancio) & ""
        End If
        If SezIva > 0 Then
            sqL = sqL & vbCrLf & " AND PD.SezIva =" & SezIva & ""
        End If


        ' Closes the parenthesis opened after CREATE VIEW NewLggIva AS.
        sqL = sqL & vbCrLf & " )"
        ' The whole statement runs as one command. If any part of the text is malformed, the view
        ' is not created and the error is skipped, so a later read of NewLggIva finds no view.
        cn.Execute(sqL)
        '------------------------------------------------------------------------------------
    End Sub
    ''' <summary>
    ''' Works like CreaRigaFattura with Intra set, but gives every view an Intra suffix, so these
    ''' ten views can exist next to the plain ones. It also recreates StampaIvaOr with the same
    ''' definition, so calling either procedure after the other empties that table.
    ''' </summary>
    Public Sub CreaRigaFatturaIntra(Optional ByRef tipoiva As String = "", Optional ByRef SezIva As Double = 0, Optional ByRef NumeroFattura As String = "")

        ' Per Semplificare il compito si creano delle viste :'


        On Error Resume Next
        ' Drops run before the creates for the same reason as in CreaRigaFattura. A missing view
        ' on a first run only produces a skipped error.
        EseguiSqlComm("DROP view [EstraiIntestazioneFatturaIntra]")
        EseguiSqlComm("DROP view [EstraiImponibileIvaDeducibileIntra]")
        EseguiSqlComm("DROP view [EstraiNonImponibileIntra]")
        EseguiSqlComm("DROP view [EstraiEsenteIntra]")
        EseguiSqlComm("DROP view [EstraiEsclusoIntra]")
        EseguiSqlComm("DROP view [EstraiIvaNonDeducibileIntra]")
        EseguiSqlComm("DROP view [EstraiIvaParzDeducibileIntra]")
        EseguiSqlComm("DROP view [EstraiTotIvaParzDeducibileIntra]")
        EseguiSqlComm("DROP view [EstraiTotIvaNonDeducibileIntra]")
        EseguiSqlComm("DROP view [EstraiTotIvaDeducibileIntra]")

        '1********************************************************************'
        'Totale Fattura'
        Ssql = " SELECT "
        Ssql = Ssql & " PartitaDoppiaIntra.* "
        ' Selects rows with treatment tipo 1 from PartitaDoppiaIntra. CreaRigaFattura also tries
        ' to create this view name, and whichever runs first defines it.
        Ssql = Ssql & " FROM    PartitaDoppiaIntra INNER JOIN IvaTrattamento ON IvaTrattamento.IdAutoNumber = PartitaDoppiaIntra.TraIva where IvaTrattamento.tipo =1"
        EseguiSqlComm("create view [EstraiIntestazioneFatturaIntra] as (" & Ssql & ")")

        'IMPONIBILI in SEZIONAMENTO ACQUISTO'
        Ssql = " SELECT "
        Ssql = Ssql & " PartitaDoppiaIntra.*"
        ' Each view below follows the same pattern as the plain set: all PartitaDoppiaIntra
        ' columns, filtered by one fixed IvaTrattamento.tipo through an inner join.
        Ssql = Ssql & " FROM    PartitaDoppiaIntra INNER JOIN IvaTrattamento ON IvaTrattamento.IdAutoNumber = PartitaDoppiaIntra.TraIva where IvaTrattamento.tipo =2"
        EseguiSqlComm("create view [EstraiImponibileIvaDeducibileIntra] as (" & Ssql & ")")

        'NON IMPONIBILE'
        Ssql = " SELECT "
        Ssql = Ssql & " PartitaDoppiaIntra.*"
        Ssql = Ssql & " FROM    PartitaDoppiaIntra INNER JOIN IvaTrattamento ON IvaTrattamento.IdAutoNumber = PartitaDoppiaIntra.TraIva where IvaTrattamento.tipo =3"
        EseguiSqlComm("create view  [EstraiNonImponibileIntra] as (" & Ssql & ")")

        'ESENTE
        Ssql = " SELECT "
        Ssql = Ssql & " PartitaDoppiaIntra.*"
        Ssql = Ssql & " FROM    PartitaDoppiaIntra INNER JOIN IvaTrattamento ON IvaTrattamento.IdAutoNumber = PartitaDoppiaIntra.TraIva where IvaTrattamento.tipo =4"
        EseguiSqlComm("create view  [EstraiEsenteIntra] as (" & Ssql & ")")

        'escluso'
        Ssql = " SELECT "
        Ssql = Ssql & " PartitaDoppiaIntra.*"
        Ssql = Ssql & " FROM    PartitaDoppiaIntra INNER JOIN IvaTrattamento ON IvaTrattamento.IdAutoNumber = PartitaDoppiaIntra.TraIva where IvaTrattamento.tipo =5"
        EseguiSqlComm("create view  [EstraiEsclusoIntra] as (" & Ssql & ")")

        'IVA non deducibile'
        Ssql = " SELECT "
        Ssql = Ssql & " PartitaDoppiaIntra.*"
        Ssql = Ssql & " FROM    PartitaDoppiaIntra INNER JOIN IvaTrattamento ON IvaTrattamento.IdAutoNumber = PartitaDoppiaIntra.TraIva where IvaTrattamento.tipo =6"
        EseguiSqlComm("create view  [EstraiIvaNonDeducibileIntra] as (" & Ssql & ")")


        Ssql = " SELECT "
        Ssql = Ssql & " PartitaDoppiaIntra.*"
        Ssql = Ssql & " FROM    PartitaDoppiaIntra INNER JOIN IvaTrattamento ON IvaTrattamento.IdAutoNumber = PartitaDoppiaIntra.TraIva where IvaTrattamento.tipo =7"
        EseguiSqlComm("create view  [EstraiIvaParzDeducibileIntra] as (" & Ssql & ")") 'IvaParzDeducibile

        'eSTRAI IVA PARZDEDUCIBILE
        Ssql = " SELECT "
        Ssql = Ssql & " PartitaDoppiaIntra.*"
        ' Codes 97, 98 and 99 mirror the three separate views of the plain set, with the Intra
        ' suffix.
        Ssql = Ssql & " FROM    PartitaDoppiaIntra INNER JOIN IvaTrattamento ON IvaTrattamento.IdAutoNumber = PartitaDoppiaIntra.TraIva where IvaTrattamento.tipo =97"
        EseguiSqlComm("create view  [EstraiTotIvaParzDeducibileIntra] as (" & Ssql & ")") 'IvaParzDeducibile

        Ssql = " SELECT "
        Ssql = Ssql & " PartitaDoppiaIntra.*"
        Ssql = Ssql & " FROM    PartitaDoppiaIntra INNER JOIN IvaTrattamento ON IvaTrattamento.IdAutoNumber = PartitaDoppiaIntra.TraIva where IvaTrattamento.tipo =98"
        EseguiSqlComm("create view [EstraiTotIvaNonDeducibileIntra] as (" & Ssql & ")")  'IvaNonDeducibile

        Ssql = " SELECT "
        Ssql = Ssql & " PartitaDoppiaIntra.*"
        Ssql = Ssql & " FROM    PartitaDoppiaIntra INNER JOIN IvaTrattamento ON IvaTrattamento.IdAutoNumber = PartitaDoppiaIntra.TraIva where IvaTrattamento.tipo =99"
        EseguiSqlComm("create view  [EstraiTotIvaDeducibileIntra] as (" & Ssql & ")")

        ' This definition repeats the one in CreaRigaFattura column for column. A change to one
        ' should be made to the other too, since both create the same table.
        Ssql = "Create table [StampaIvaOr] ("
        Ssql = Ssql & " id int not null identity(1,1),"
        Ssql = Ssql & " [Nome] nvarchar (255) NULL,"
        Ssql = Ssql & " [PIva] nvarchar (50) NULL,"
        Ssql = Ssql & " [Pagina] int NULL,"
        Ssql = Ssql & " [Riga] int NULL,"
        Ssql = Ssql & " [Progressivo] int NULL,"
        Ssql = Ssql & " [DataReg] smalldatetime NULL,"
        Ssql = Ssql & " [NumeroFattura] nvarchar (50) NULL,"
        Ssql = Ssql & " [Descrizione] nvarchar (45) NULL,"
        Ssql = Ssql & " [IdValuta] int NULL,"
        Ssql = Ssql & " [STasso] Decimal (18,2) NULL ,"
        Ssql = Ssql & " [ImponibileValuta] Decimal (18,2) NULL ,"
        Ssql = Ssql & " [ImponibileEuro] Decimal (18,2) NULL ,"
        Ssql = Ssql & " [ImponibileNDEuro] Decimal (18,2) NULL ,"
        Ssql = Ssql & " [Aliquota] int NULL,"
        Ssql = Ssql & " [QuotaDeduzione] int NULL,"
        Ssql = Ssql & " [IvaDeducibile] Decimal (18,2) NULL ,"
        Ssql = Ssql & " [IvaNonDeducibile] Decimal (18,2) NULL ,"
        Ssql = Ssql & " [ArtNI] Decimal (18,2) NULL ,"
        Ssql = Ssql & " [NImponibileEuro] Decimal (18,2) NULL ,"
        Ssql = Ssql & " [ArtEs] int NULL,"
        Ssql = Ssql & " [Esente] Decimal (18,2) NULL ,"
        Ssql = Ssql & " [ArtEsc] int NULL,"
        Ssql = Ssql & " [Escluso] Decimal (18,2) NULL ,"
        Ssql = Ssql & " [ArtFC] int NULL,"
        Ssql = Ssql & " [FCampo] Decimal (18,2) NULL ,"
        Ssql = Ssql & " [TFattura] Decimal (18,2) NULL ,"
        Ssql = Ssql & " [idcontatto] int NULL"
        Ssql = Ssql & " )"
        Close_rrcd()
        Apri_SCTemp()
        ' Drops and recreates the table on the temporary connection, so any rows from a previous
        ' run are lost and the identity count starts again at 1.
        EseguiSqlCommTmp("drop table StampaIvaOr")
        EseguiSqlCommTmp(Ssql)

    End Sub
End Module
