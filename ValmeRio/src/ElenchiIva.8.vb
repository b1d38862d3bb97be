' Rebuilds a chain of SQL views that turn the double-entry table partitadoppia into a per-customer
' VAT list for one year. Per-transaction views sum amounts by VAT treatment type. A per-invoice
' view picks the customer movements of the year. Two summary views left-join these by transaction
' number, one row per customer and one per customer and invoice year. A print view adds prior-year
' totals. Every view is dropped and recreated in dependency order, and Anno is written into the
' SQL as a literal, so the views reflect only the year of the last call.
Partial Module ElenchiIva

    Public Sub CreateViewElenchiIvaClienti(ByRef Anno As Integer)


        ' Any runtime error in the method jumps to PeErr, which resumes at the statement after the
        ' failing one. Failures are therefore never raised to the caller.
        On Error GoTo PeErr
        ' When IsNt(Anno) returns True, Anno becomes the previous calendar year. Because the
        ' parameter is ByRef, the caller's variable receives that year too.
        If IsNt(Anno) = True Then
            Anno = Year(Today) - 1
        End If
        'QUERY TOTALE IVA CLIENTI'
        Ssql = "SELECT"
        ' Prelievi minus Depositi, summed per transaction for treatment types 97, 98 and 99. For
        ' example, rows of 22 and 0 in one transaction give 22. GROUP BY leaves at most one row
        ' per NumeroTransazione, which the later joins rely on.
        Ssql += " cast(SUM(partitadoppia.EuroPrelievi - partitadoppia.EuroDepositi) as money) AS TotaliImponibili,"
        Ssql += " partitadoppia.NumeroTransazione"
        Ssql += " FROM "
        Ssql += " partitadoppia INNER JOIN"
        Ssql += " IvaTrattamento ON IvaTrattamento.IdAutoNumber = partitadoppia.TraIva INNER JOIN"
        Ssql += " IvaTipoTrattamento ON IvaTrattamento.Tipo = IvaTipoTrattamento.Tipo"
        Ssql += " WHERE     "
        Ssql += " (IvaTipoTrattamento.Tipo = 97)"
        Ssql += " OR"
        Ssql += " (IvaTipoTrattamento.Tipo = 98) "
        Ssql += " OR"
        Ssql += " (IvaTipoTrattamento.Tipo = 99)"
        Ssql += " GROUP BY partitadoppia.NumeroTransazione"
        On Error GoTo PeErr
        ' A drop of a view that does not yet exist raises an error on a first run. The handler
        ' then resumes at the create that follows.
        EseguiSqlComm("drop view TotaleIvaClienti ")
        On Error GoTo PeErr
        EseguiSqlComm("create view [TotaleIvaClienti] as (" & Ssql & ")")
        '**********************************************************************

        'QUERY STORNO CLIENTI ANNI PRECEDENTI'
        Ssql = "SELECT"
        ' Unlike the other totals, this sums Depositi minus Prelievi, for treatment type 8 only.
        Ssql += " cast(SUM(EuroDepositi - EuroPrelievi) as money) AS TotaliImponibili, NumeroTransazione"
        Ssql += " FROM "
        Ssql += " partitadoppia INNER JOIN"
        Ssql += " IvaTrattamento ON IvaTrattamento.IdAutoNumber = partitadoppia.TraIva INNER JOIN"
        Ssql += " IvaTipoTrattamento ON IvaTrattamento.Tipo = IvaTipoTrattamento.Tipo"
        Ssql += " Where (IvaTipoTrattamento.Tipo = 8)"
        Ssql += " GROUP BY NumeroTransazione"
        On Error GoTo PeErr
        EseguiSqlComm("drop view TotaliClientiAnniPrecedenti ")
        On Error GoTo PeErr
        EseguiSqlComm("create view [TotaliClientiAnniPrecedenti] as (" & Ssql & ")")
        '**********************************************************************
        'QUERY STORNO CLIENTI ANNI PRECEDENTI'
        Ssql = "SELECT"
        Ssql += " cast(SUM(EuroPrelievi - EuroDepositi )as money) AS TotaliImponibili, NumeroTransazione"
        Ssql += " FROM "
        Ssql += " partitadoppia INNER JOIN"
        Ssql += " IvaTrattamento ON IvaTrattamento.IdAutoNumber = partitadoppia.TraIva INNER JOIN"
        Ssql += " IvaTipoTrattamento ON IvaTrattamento.Tipo = IvaTipoTrattamento.Tipo"
        Ssql += " Where (IvaTipoTrattamento.Tipo = 8)"
        Ssql += " GROUP BY NumeroTransazione"
        On Error GoTo PeErr
        ' The same view name is dropped and created again here, so this definition, with the
        ' Prelievi minus Depositi sign, replaces the one just built.
        EseguiSqlComm("drop view TotaliClientiAnniPrecedenti ")
        On Error GoTo PeErr
        EseguiSqlComm("create view [TotaliClientiAnniPrecedenti] as (" & Ssql & ")")
        '**********************************************************************
        'QUERY TOTALE ESENTI'
        Ssql = "SELECT"
        ' Type 4 only; the result feeds the TotaliEsenti column of the summary views.
        Ssql += " cast(SUM(EuroPrelievi  - EuroDepositi)as money) AS TotaliImponibili, NumeroTransazione"
        Ssql += " FROM "
        Ssql += " partitadoppia INNER JOIN"
        Ssql += " IvaTrattamento ON IvaTrattamento.IdAutoNumber = partitadoppia.TraIva INNER JOIN"
        Ssql += " IvaTipoTrattamento ON IvaTrattamento.Tipo = IvaTipoTrattamento.Tipo"
        Ssql += " Where (IvaTipoTrattamento.Tipo = 4)"
        Ssql += " GROUP BY NumeroTransazione"
        On Error GoTo PeErr
        EseguiSqlComm("drop view TotaliClientiEsenti ")
        On Error GoTo PeErr
        EseguiSqlComm("create view [TotaliClientiEsenti] as (" & Ssql & ")")


        '**********************************************************************
        'QUERY TOTALE FuoriCampoIva'
        Ssql = "SELECT"
        ' Type 5 only; the result feeds TotaliFuoriCampoIva.
        Ssql += " cast(SUM(EuroPrelievi - EuroDepositi) as money) AS TotaliImponibili, NumeroTransazione"
        Ssql += " FROM "
        Ssql += " partitadoppia INNER JOIN"
        Ssql += " IvaTrattamento ON IvaTrattamento.IdAutoNumber = partitadoppia.TraIva INNER JOIN"
        Ssql += " IvaTipoTrattamento ON IvaTrattamento.Tipo = IvaTipoTrattamento.Tipo"
        Ssql += " Where (IvaTipoTrattamento.Tipo = 5)"
        Ssql += " GROUP BY NumeroTransazione"
        On Error GoTo PeErr
        EseguiSqlComm("drop view TotaliClientiFuoriCampoIva ")
        On Error GoTo PeErr
        EseguiSqlComm("create view [TotaliClientiFuoriCampoIva] as (" & Ssql & ")")

        '**********************************************************************
        'QUERY TOTALE CLIENTI IMPONIBILI'
        Ssql = "SELECT"
        Ssql += " cast(SUM(EuroPrelievi - EuroDepositi) as money) AS TotaliImponibili, NumeroTransazione"
        Ssql += " FROM "
        Ssql += " partitadoppia INNER JOIN"
        Ssql += " IvaTrattamento ON IvaTrattamento.IdAutoNumber = partitadoppia.TraIva INNER JOIN"
        Ssql += " IvaTipoTrattamento ON IvaTrattamento.Tipo = IvaTipoTrattamento.Tipo"
        ' Three treatment types, 2, 6 and 7, are summed together into one taxable total per
        ' transaction.
        Ssql += " Where (IvaTipoTrattamento.Tipo = 2 ) or (IvaTipoTrattamento.Tipo = 6 ) or (IvaTipoTrattamento.Tipo = 7 )"
        Ssql += " GROUP BY NumeroTransazione"
        On Error GoTo PeErr
        EseguiSqlComm("drop view TotaliClientiImponibili ")
        On Error GoTo PeErr
        EseguiSqlComm("create view [TotaliClientiImponibili] as (" & Ssql & ")")
        '**********************************************************************
        'QUERY TOTALE CLIENTI NON IMPONIBILI'
        Ssql = "SELECT"
        Ssql += " cast(SUM(EuroPrelievi - EuroDepositi)as money) AS TotaliImponibili, NumeroTransazione"
        Ssql += " FROM "
        Ssql += " partitadoppia INNER JOIN"
        Ssql += " IvaTrattamento ON IvaTrattamento.IdAutoNumber = partitadoppia.TraIva INNER JOIN"
        Ssql += " IvaTipoTrattamento ON IvaTrattamento.Tipo = IvaTipoTrattamento.Tipo"
        ' Type 3 only; the result feeds TotaliNonImponibili.
        Ssql += " Where (IvaTipoTrattamento.Tipo =3 ) "
        Ssql += " GROUP BY NumeroTransazione"
        On Error GoTo PeErr
        EseguiSqlComm("drop view TotaliClientiNonImponibili ")
        On Error GoTo PeErr
        EseguiSqlComm("create view [TotaliClientiNonImponibili] as (" & Ssql & ")")

        '*************************************************
        ' CREAZIONE VIEW TOTALI CONTATTI DA FATTURE
        '*************************************************
        Ssql = " SELECT    "
        Ssql += " contatti.NomeSocietà, "
        Ssql += " contatti.Indirizzo, "
        Ssql += " contatti.Città, "
        Ssql += " contatti.StatoOProvincia, "
        Ssql += " contatti.CAP, "
        Ssql += " contatti.IdStato,"
        Ssql += " contatti.Codicefiscale, "
        Ssql += " contatti.PartitaIva, "
        ' The invoice total uses the opposite sign to the per-type views, Depositi minus Prelievi.
        ' A transaction with Depositi 122 and Prelievi 0 therefore gives 122.
        Ssql += " cast(SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi) as money) AS TotaleFattura,"
        Ssql += " partitadoppia.idContatto  AS idcontatto , "
        Ssql += " YEAR(partitadoppia.DataTransazione) as Anno, "
        Ssql += " YEAR(partitadoppia.DataFattura) as AnnoFattura, "
        Ssql += " partitadoppia.NumeroTransazione"
        Ssql += " FROM "
        Ssql += " contatti INNER JOIN"
        Ssql += " partitadoppia ON partitadoppia.IDContatto = contatti.IdContatto"
        Ssql += " WHERE"
        ' Only contacts with IdStato 1 and movements whose TipoIva contains V are kept.
        Ssql += " (contatti.IdStato = 1) "
        Ssql += " AND "
        Ssql += " (partitadoppia.TipoIva LIKE '%V%') "
        Ssql += " AND "
        ' The year is concatenated as a literal, so the view is fixed to the Anno of this call
        ' until the method runs again. The filter is on the transaction date, not the invoice
        ' date, so AnnoFattura can be an earlier year.
        Ssql += " (YEAR(partitadoppia.DataTransazione) = " & Anno & ") "
        Ssql += " GROUP BY "
        Ssql += " contatti.NomeSocietà, "
        Ssql += " contatti.Indirizzo, "
        Ssql += " contatti.Città, "
        Ssql += " contatti.StatoOProvincia, "
        Ssql += " contatti.CAP, "
        Ssql += " contatti.IdStato,"
        Ssql += " contatti.Codicefiscale , "
        Ssql += " contatti.PartitaIva, "
        Ssql += " partitadoppia.idContatto, "
        Ssql += " YEAR(partitadoppia.DataTransazione), "
        Ssql += " YEAR(partitadoppia.DataFattura), "
        ' Grouping includes the invoice year and the transaction number. A contact gets one row
        ' per transaction, and a second row only if the same transaction spans two invoice years.
        Ssql += " partitadoppia.NumeroTransazione"
        On Error GoTo PeErr
        ' This view must exist before ElencoClientiIva and ElencoClientiIvaAnno are created,
        ' because both read it.
        EseguiSqlComm("drop view TotaliClientifatture ")
        On Error GoTo PeErr
        EseguiSqlComm("create view [TotaliClientifatture] as (" & Ssql & ")")
        '**********************************************************************
        '*************************************************
        ' CREAZIONE VIEW TOTALI ELENCO Iva CLIENTI
        '*************************************************
        Ssql = " SELECT"
        ' SQL Server accepts an ORDER BY inside a view definition only together with TOP, hence
        ' TOP 100 PERCENT.
        Ssql += " TOP 100 PERCENT "
        Ssql += " TotaliClientifatture.idcontatto, "
        Ssql += " TotaliClientifatture.NomeSocietà, "
        Ssql += " TotaliClientifatture.Indirizzo, "
        Ssql += " TotaliClientifatture.Città, "
        Ssql += " TotaliClientifatture.StatoOProvincia,"
        Ssql += " TotaliClientifatture.cap , "
        Ssql += " TotaliClientifatture.IdStato, "
        Ssql += " TotaliClientifatture.Codicefiscale, "
        Ssql += " TotaliClientifatture.PartitaIva, "
        ' Each per-type total is joined by transaction number and then summed per contact. A
        ' contact with no transactions of a type gets NULL rather than 0, because SUM ignores the
        ' NULLs produced by the left joins.
        Ssql += " cast(SUM(TotaliClientifatture.TotaleFattura) as money) AS TotaleFattura, "
        Ssql += " cast(SUM(TotaliClientiImponibili.TotaliImponibili) as money)AS TotaliImponibili, "
        Ssql += " cast(SUM(TotaleIvaClienti.TotaliImponibili)as money) AS TotaleIva,"
        Ssql += " cast(SUM(TotaliClientiNonImponibili.TotaliImponibili)as money) AS TotaliNonImponibili, "
        Ssql += " cast(SUM(TotaliClientiEsenti.TotaliImponibili)as money) AS TotaliEsenti,"
        Ssql += " cast(SUM(TotaliClientiFuoriCampoIva.TotaliImponibili)as money) AS TotaliFuoriCampoIva"
        Ssql += " FROM "
        ' LEFT OUTER JOIN keeps every invoice row even when a transaction has no entry in a given
        ' per-type view.
        Ssql += " TotaliClientifatture LEFT OUTER JOIN"
        Ssql += " TotaliClientiFuoriCampoIva ON TotaliClientifatture.NumeroTransazione = TotaliClientiFuoriCampoIva.NumeroTransazione LEFT OUTER JOIN"
        Ssql += " TotaliClientiNonImponibili ON TotaliClientifatture.NumeroTransazione = TotaliClientiNonImponibili.NumeroTransazione LEFT OUTER JOIN"
        Ssql += " TotaliClientiEsenti ON TotaliClientifatture.NumeroTransazione = TotaliClientiEsenti.NumeroTransazione LEFT OUTER JOIN"
        Ssql += " TotaliClientiImponibili ON TotaliClientifatture.NumeroTransazione = TotaliClientiImponibili.NumeroTransazione LEFT OUTER JOIN"
        Ssql += " TotaleIvaClienti ON TotaliClientifatture.NumeroTransazione = TotaleIvaClienti.NumeroTransazione"
        ' Grouping by the contact fields alone collapses all of a contact's transactions of the
        ' year into one row.
        Ssql += " GROUP BY TotaliClientifatture.NomeSocietà,"
        Ssql += " TotaliClientifatture.idcontatto, "
        Ssql += " TotaliClientifatture.Indirizzo, "
        Ssql += " TotaliClientifatture.Città, "
        Ssql += " TotaliClientifatture.StatoOProvincia,"
        Ssql += " TotaliClientifatture.CAP,"
        Ssql += " TotaliClientifatture.IdStato ,"
        Ssql += " TotaliClientifatture.Codicefiscale, "
        Ssql += " TotaliClientifatture.PartitaIva"
        Ssql += " ORDER BY"
        Ssql += " TotaliClientifatture.NomeSocietà"
        On Error GoTo PeErr
        EseguiSqlComm("drop view ElencoClientiIva ")
        On Error GoTo PeErr
        EseguiSqlComm("create view [ElencoClientiIva] as (" & Ssql & ")")

        '*************************************************
        ' CREAZIONE VIEW TOTALI ELENCO Iva CLIENTI ANNO
        '*************************************************
        Ssql = " SELECT"
        Ssql += " TOP 100 PERCENT "
        Ssql += " TotaliClientifatture.idcontatto, "
        Ssql += " TotaliClientifatture.NomeSocietà, "
        Ssql += " TotaliClientifatture.Indirizzo, "
        Ssql += " TotaliClientifatture.Città, "
        Ssql += " TotaliClientifatture.StatoOProvincia,"
        Ssql += " TotaliClientifatture.cap , "
        Ssql += " TotaliClientifatture.IdStato, "
        Ssql += " TotaliClientifatture.Codicefiscale, "
        Ssql += " TotaliClientifatture.PartitaIva, "
        ' Adding AnnoFattura to the select and to the grouping splits each contact's totals by the
        ' year of the invoice date.
        Ssql += " TotaliClientifatture.AnnoFattura, "
        Ssql += " cast (SUM(TotaliClientifatture.TotaleFattura) as money)  AS TotaleFattura, "
        Ssql += " cast (SUM(TotaliClientiImponibili.TotaliImponibili) as money)  AS TotaliImponibili, "
        Ssql += " cast (SUM(TotaleIvaClienti.TotaliImponibili) as money)  AS TotaleIva,"
        Ssql += " cast (SUM(TotaliClientiNonImponibili.TotaliImponibili) as money)  AS TotaliNonImponibili, "
        Ssql += " cast (SUM(TotaliClientiEsenti.TotaliImponibili) as money)  AS TotaliEsenti,"
        Ssql += " cast (SUM(TotaliClientiFuoriCampoIva.TotaliImponibili) as money)  AS TotaliFuoriCampoIva"
        Ssql += " FROM "
        Ssql += " TotaliClientifatture LEFT OUTER JOIN"
        Ssql += " TotaliClientiFuoriCampoIva ON TotaliClientifatture.NumeroTransazione = TotaliClientiFuoriCampoIva.NumeroTransazione LEFT OUTER JOIN"
        Ssql += " TotaliClientiNonImponibili ON TotaliClientifatture.NumeroTransazione = TotaliClientiNonImponibili.NumeroTransazione LEFT OUTER JOIN"
        Ssql += " TotaliClientiEsenti ON TotaliClientifatture.NumeroTransazione = TotaliClientiEsenti.NumeroTransazione LEFT OUTER JOIN"
        Ssql += " TotaliClientiImponibili ON TotaliClientifatture.NumeroTransazione = TotaliClientiImponibili.NumeroTransazione LEFT OUTER JOIN"
        Ssql += " TotaleIvaClienti ON TotaliClientifatture.NumeroTransazione = TotaleIvaClienti.NumeroTransazione"
        Ssql += " GROUP BY TotaliClientifatture.NomeSocietà,"
        Ssql += " TotaliClientifatture.idcontatto, "
        Ssql += " TotaliClientifatture.Indirizzo, "
        Ssql += " TotaliClientifatture.Città, "
        Ssql += " TotaliClientifatture.StatoOProvincia,"
        Ssql += " TotaliClientifatture.CAP,"
        Ssql += " TotaliClientifatture.IdStato ,"
        Ssql += " TotaliClientifatture.Codicefiscale, "
        Ssql += " TotaliClientifatture.AnnoFattura, "
        Ssql += " TotaliClientifatture.PartitaIva"
        Ssql += " ORDER BY"
        Ssql += " TotaliClientifatture.NomeSocietà"
        On Error GoTo PeErr
        EseguiSqlComm("drop view ElencoClientiIvaAnno ")
        On Error GoTo PeErr
        EseguiSqlComm("create view [ElencoClientiIvaAnno] as (" & Ssql & ")")




        '*************************************************
        ' CREAZIONE VIEW STAMPA ELENCO CLIENTI
        '*************************************************
        Ssql = "SELECT"
        ' A is the one-row-per-contact summary. It is joined to the per-invoice-year summary, so a
        ' contact appears once for each of its invoice years.
        Ssql += " TOP 100 PERCENT "
        Ssql += " A.idcontatto, "
        Ssql += " A.NomeSocietà, "
        Ssql += " A.Indirizzo, "
        Ssql += " A.Città,"
        Ssql += " A.StatoOProvincia, "
        Ssql += " A.cap, "
        Ssql += " A.IdStato, "
        Ssql += " A.Codicefiscale,"
        Ssql += " A.PartitaIva,"
        Ssql += " ElencoClientiIvaAnno.AnnoFattura, "
        Ssql += " ElencoClientiIvaAnno.TotaleFattura,"
        Ssql += " ElencoClientiIvaAnno.TotaliImponibili, "
        Ssql += " ElencoClientiIvaAnno.TotaleIva, "
        Ssql += " ElencoClientiIvaAnno.TotaliNonImponibili,"
        Ssql += " ElencoClientiIvaAnno.TotaliEsenti,"
        Ssql += " ElencoClientiIvaAnno.TotaliFuoriCampoIva,"
        ' The correlated subqueries add up, for the same contact, every invoice-year row earlier
        ' than Anno. With Anno 2023 and rows for 2022 and 2023, both output rows carry the 2022
        ' figures in the AP columns.
        Ssql += " (SELECT     cast (SUM(TotaliImponibili) as money) "
        Ssql += " FROM          ElencoClientiIvaAnno B"
        ' Anno is again embedded as text, so this view must be rebuilt with the other views
        ' whenever the year changes.
        Ssql += " WHERE      A.idcontatto = B.idcontatto AND (b.AnnoFattura < " & Anno & ")) AS TotaliImponibiliAP,"
        Ssql += " (SELECT     cast (SUM(TotaleIva) as money) "
        Ssql += " FROM          ElencoClientiIvaAnno B"
        Ssql += " WHERE      A.idcontatto = B.idcontatto AND (b.AnnoFattura < " & Anno & ")) "
        Ssql += " AS TotaleIvaAP,"
        Ssql += " (SELECT     cast (SUM(TotaliNonImponibili) as money) "
        Ssql += " FROM          ElencoClientiIvaAnno B"
        Ssql += " WHERE      A.idcontatto = B.idcontatto AND (b.AnnoFattura < " & Anno & ")) "
        Ssql += " AS TotaliNonImponibiliAP,"
        Ssql += " (SELECT     cast (SUM(TotaliEsenti) as money) "
        Ssql += " FROM          ElencoClientiIvaAnno B"
        Ssql += " WHERE      A.idcontatto = B.idcontatto AND (b.AnnoFattura < " & Anno & ")) "
        Ssql += " AS TotaliEsentiAP, "
        Ssql += " (SELECT     cast (SUM(TotaliFuoriCampoIva) as money) "
        Ssql += " FROM          ElencoClientiIvaAnno B"
        Ssql += " WHERE      A.idcontatto = B.idcontatto AND (b.AnnoFattura < " & Anno & ")) "
        Ssql += " as TotaliFuoriCampoIvaAP"
        Ssql += " FROM "
        ' ElencoClientiIva and ElencoClientiIvaAnno must already exist here, which is why they are
        ' created just before this view.
        Ssql += " ElencoClientiIva A  LEFT OUTER JOIN"
        Ssql += " ElencoClientiIvaAnno ON A.idcontatto = ElencoClientiIvaAnno.idcontatto "
        ' The WHERE clause drops invoice years after Anno. It also drops contacts with no matching
        ' ElencoClientiIvaAnno row, since a NULL AnnoFattura fails both comparisons.
        Ssql += " Where (ElencoClientiIvaAnno.AnnoFattura = " & Anno & ")"
        Ssql += " OR"
        Ssql += " (ElencoClientiIvaAnno.AnnoFattura < " & Anno & ")"
        Ssql += " ORDER BY A.NomeSocietà"
        On Error GoTo PeErr
        EseguiSqlComm("drop view StampaElencoClienti ")
        On Error GoTo PeErr
        EseguiSqlComm("create view [StampaElencoClienti] as (" & Ssql & ")")
        ' The method leaves here on the normal path, so the handler below runs only after an
        ' error.
        Exit Sub

PeErr:
        ' Resume Next continues after whichever statement failed, which lets the create follow a
        ' failed drop. A failed create leaves no error for the caller to see.
        Resume Next

    End Sub


End Module
