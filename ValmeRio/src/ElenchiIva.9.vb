' Builds a chain of SQL Server views that total ledger amounts per transaction by VAT treatment
' type, then per contact for a chosen year. It also provides three lookups that read one
' IvaTrattamento row by its id. The view procedure must create the per-type views and
' TotaliFornitorifatture first, because the summary views join them on NumeroTransazione and the
' print view reads both summary views. The year is written into the SQL text, so the views keep
' the year of the most recent call until the procedure runs again. The lookups return a fixed
' default (0, "0" or 100) when the id is empty or no row qualifies.
Imports ADODB
Partial Module ElenchiIva

    ''' <summary>
    ''' Drops and recreates nine views in dependency order, reusing Ssql for each query text. Anno
    ''' is ByRef, so a defaulted year is written back to the caller's variable. Nothing is returned;
    ''' the result is the set of views in the connected database.
    ''' </summary>
    Public Sub CreateViewElenchiIvaFornitori(ByRef Anno As Integer)
        On Error GoTo Errore
        ' When IsNothing.IsNt(Anno) is true, the year becomes the one before the current calendar
        ' year.
        If IsNothing.IsNt(Anno) Then
            Anno = Year(Today) - 1
        End If
        ' TotaleIvaFornitori totals treatment types 97, 98 and 99 per transaction. For example, a
        ' transaction with one type-97 line of Depositi 22 and another of Depositi 0, Prelievi 2
        ' gives TotaliImponibili 20.
        Ssql = "SELECT"
        Ssql = Ssql + " cast (SUM( partitadoppia.EuroDepositi- partitadoppia.EuroPrelievi) as money)  AS TotaliImponibili,"
        Ssql = Ssql + " partitadoppia.NumeroTransazione"
        Ssql = Ssql + " FROM "
        Ssql = Ssql + " partitadoppia INNER JOIN"
        Ssql = Ssql + " IvaTrattamento ON IvaTrattamento.IdAutoNumber = partitadoppia.TraIva INNER JOIN"
        Ssql = Ssql + " IvaTipoTrattamento ON IvaTrattamento.Tipo = IvaTipoTrattamento.Tipo"
        Ssql = Ssql + " WHERE     "
        Ssql = Ssql + " (IvaTipoTrattamento.Tipo = 97)"
        Ssql = Ssql + " OR"
        Ssql = Ssql + " (IvaTipoTrattamento.Tipo = 98) "
        Ssql = Ssql + " OR"
        Ssql = Ssql + " (IvaTipoTrattamento.Tipo = 99)"
        Ssql = Ssql + " GROUP BY partitadoppia.NumeroTransazione"

        ' The drop runs under Resume Next so a view that does not exist yet raises no message on
        ' the first run.
        On Error Resume Next
        EseguiSqlComm("drop view TotaleIvaFornitori ")
        On Error GoTo Errore
        ' The create runs under the Errore handler, which shows the message and then continues
        ' with the next statement. A failed view therefore does not stop the rest, though later
        ' views that read it will fail too.
        EseguiSqlComm("create view [TotaleIvaFornitori] as (" + Ssql + ")")
        ' TotaliFornitoriAnniPrecedenti holds type 8 totals per transaction. None of the summary
        ' views built below join it.
        Ssql = "SELECT"
        Ssql = Ssql + " cast (SUM(EuroDepositi - EuroPrelievi)  as money) AS TotaliImponibili, NumeroTransazione"
        Ssql = Ssql + " FROM "
        Ssql = Ssql + " partitadoppia INNER JOIN"
        Ssql = Ssql + " IvaTrattamento ON IvaTrattamento.IdAutoNumber = partitadoppia.TraIva INNER JOIN"
        Ssql = Ssql + " IvaTipoTrattamento ON IvaTrattamento.Tipo = IvaTipoTrattamento.Tipo"
        Ssql = Ssql + " Where (IvaTipoTrattamento.Tipo = 8)"
        Ssql = Ssql + " GROUP BY NumeroTransazione"

        On Error Resume Next
        EseguiSqlComm("drop view TotaliFornitoriAnniPrecedenti ")
        On Error GoTo Errore
        EseguiSqlComm("create view [TotaliFornitoriAnniPrecedenti] as (" + Ssql + ")")
        Ssql = "SELECT"
        Ssql = Ssql + " cast (SUM(EuroDepositi - EuroPrelievi )  as money) AS TotaliImponibili, NumeroTransazione"
        Ssql = Ssql + " FROM "
        Ssql = Ssql + " partitadoppia INNER JOIN"
        Ssql = Ssql + " IvaTrattamento ON IvaTrattamento.IdAutoNumber = partitadoppia.TraIva INNER JOIN"
        Ssql = Ssql + " IvaTipoTrattamento ON IvaTrattamento.Tipo = IvaTipoTrattamento.Tipo"
        Ssql = Ssql + " Where (IvaTipoTrattamento.Tipo = 8)"
        Ssql = Ssql + " GROUP BY NumeroTransazione"

        On Error Resume Next
        EseguiSqlComm("drop view TotaliFornitoriAnniPrecedenti ")
        On Error GoTo Errore
        EseguiSqlComm("create view [TotaliFornitoriAnniPrecedenti] as (" + Ssql + ")")

        Ssql = "SELECT"
        ' The sign here is Depositi minus Prelievi, the same as the other category views. For
        ' example, Depositi 0 and Prelievi 50 give -50 here as with the other formula.
        Ssql = Ssql + " cast (SUM(EuroDepositi - EuroPrelievi)  as money) AS TotaliImponibili, NumeroTransazione"
        Ssql = Ssql + " FROM "
        Ssql = Ssql + " partitadoppia INNER JOIN"
        Ssql = Ssql + " IvaTrattamento ON IvaTrattamento.IdAutoNumber = partitadoppia.TraIva INNER JOIN"
        Ssql = Ssql + " IvaTipoTrattamento ON IvaTrattamento.Tipo = IvaTipoTrattamento.Tipo"
        ' Only type 4 lines go into TotaliFornitoriEsenti.
        Ssql = Ssql + " Where (IvaTipoTrattamento.Tipo = 4)"
        Ssql = Ssql + " GROUP BY NumeroTransazione"

        On Error Resume Next
        EseguiSqlComm("drop view TotaliFornitoriEsenti ")
        On Error GoTo Errore
        EseguiSqlComm("create view [TotaliFornitoriEsenti] as (" + Ssql + ")")

        Ssql = "SELECT"
        Ssql = Ssql + " cast (SUM(EuroDepositi - EuroPrelievi) as money)  AS TotaliImponibili, NumeroTransazione"
        Ssql = Ssql + " FROM "
        Ssql = Ssql + " partitadoppia INNER JOIN"
        Ssql = Ssql + " IvaTrattamento ON IvaTrattamento.IdAutoNumber = partitadoppia.TraIva INNER JOIN"
        Ssql = Ssql + " IvaTipoTrattamento ON IvaTrattamento.Tipo = IvaTipoTrattamento.Tipo"
        ' Type 5 lines feed TotaliFornitoriFuoriCampoIva.
        Ssql = Ssql + " Where (IvaTipoTrattamento.Tipo = 5)"
        Ssql = Ssql + " GROUP BY NumeroTransazione"

        On Error Resume Next
        EseguiSqlComm("drop view TotaliFornitoriFuoriCampoIva ")
        On Error GoTo Errore
        EseguiSqlComm("create view [TotaliFornitoriFuoriCampoIva] as (" + Ssql + ")")

        Ssql = "SELECT"
        Ssql = Ssql + " cast (SUM(EuroDepositi - EuroPrelievi) as money)  AS TotaliImponibili, NumeroTransazione"
        Ssql = Ssql + " FROM "
        Ssql = Ssql + " partitadoppia INNER JOIN"
        Ssql = Ssql + " IvaTrattamento ON IvaTrattamento.IdAutoNumber = partitadoppia.TraIva INNER JOIN"
        Ssql = Ssql + " IvaTipoTrattamento ON IvaTrattamento.Tipo = IvaTipoTrattamento.Tipo"
        ' Types 2, 6 and 7 are merged into a single taxable total per transaction. For example, a
        ' transaction with 100 on a type-2 line and 50 on a type-6 line gives 150.
        Ssql = Ssql + " Where (IvaTipoTrattamento.Tipo = 2 ) or (IvaTipoTrattamento.Tipo = 6 ) or (IvaTipoTrattamento.Tipo = 7 )"
        Ssql = Ssql + " GROUP BY NumeroTransazione"

        On Error Resume Next
        EseguiSqlComm("drop view TotaliFornitoriImponibili ")
        On Error GoTo Errore
        EseguiSqlComm("create view [TotaliFornitoriImponibili] as (" + Ssql + ")")

        Ssql = "SELECT"
        Ssql = Ssql + " cast (SUM(EuroDepositi - EuroPrelievi)  as money) AS TotaliImponibili, NumeroTransazione"
        Ssql = Ssql + " FROM "
        Ssql = Ssql + " partitadoppia INNER JOIN"
        Ssql = Ssql + " IvaTrattamento ON IvaTrattamento.IdAutoNumber = partitadoppia.TraIva INNER JOIN"
        Ssql = Ssql + " IvaTipoTrattamento ON IvaTrattamento.Tipo = IvaTipoTrattamento.Tipo"
        ' Type 3 lines feed TotaliFornitoriNonImponibili.
        Ssql = Ssql + " Where (IvaTipoTrattamento.Tipo =3 ) "
        Ssql = Ssql + " GROUP BY NumeroTransazione"


        On Error Resume Next
        EseguiSqlComm("drop view TotaliFornitoriNonImponibili ")
        On Error GoTo Errore
        EseguiSqlComm("create view [TotaliFornitoriNonImponibili] as (" + Ssql + ")")

        ' TotaliFornitorifatture is the driving set: one row per transaction for each contact,
        ' carrying the contact's identity fields and the invoice total.
        Ssql = " SELECT    "
        Ssql = Ssql + " contatti.NomeSocietà, "
        Ssql = Ssql + " contatti.Indirizzo, "
        Ssql = Ssql + " contatti.Città, "
        Ssql = Ssql + " contatti.StatoOProvincia, "
        Ssql = Ssql + " contatti.CAP, "
        Ssql = Ssql + " contatti.IdStato,"
        Ssql = Ssql + " contatti.Codicefiscale, "
        Ssql = Ssql + " contatti.PartitaIva, "
        ' The invoice total uses the opposite sign to the per-type views. A line with Prelievi 50
        ' and Depositi 0 gives TotaleFattura +50 here but -50 in the type views.
        Ssql = Ssql + " cast (SUM(partitadoppia.EuroPrelievi - partitadoppia.EuroDepositi) as money)  AS TotaleFattura,"
        Ssql = Ssql + " partitadoppia.idContatto  AS idcontatto , "
        ' Anno comes from DataTransazione and AnnoFattura from DataFattura, so they can differ. An
        ' invoice dated the year before Anno but recorded in Anno passes the year filter with
        ' AnnoFattura = Anno - 1.
        Ssql = Ssql + " YEAR(partitadoppia.DataTransazione) as Anno, "
        Ssql = Ssql + " YEAR(partitadoppia.DataFattura) as AnnoFattura, "
        Ssql = Ssql + " partitadoppia.NumeroTransazione"
        Ssql = Ssql + " FROM "
        Ssql = Ssql + " contatti INNER JOIN"
        Ssql = Ssql + " partitadoppia ON partitadoppia.IDContatto = contatti.IdContatto"
        Ssql = Ssql + " WHERE"
        ' Only contacts with IdStato 1 and lines whose TipoIva contains the letter A are included.
        ' The LIKE pattern matches A anywhere in the value.
        Ssql = Ssql + " (contatti.IdStato = 1) "
        Ssql = Ssql + " AND "
        Ssql = Ssql + " (partitadoppia.TipoIva LIKE '%A%') "
        Ssql = Ssql + " AND "
        ' Anno is concatenated as a literal, which fixes the year inside the stored view.
        Ssql = Ssql & " (YEAR(partitadoppia.DataTransazione) = " & Anno & ") "
        Ssql = Ssql + " GROUP BY "
        Ssql = Ssql + " contatti.NomeSocietà, "
        Ssql = Ssql + " contatti.Indirizzo, "
        Ssql = Ssql + " contatti.Città, "
        Ssql = Ssql + " contatti.StatoOProvincia, "
        Ssql = Ssql + " contatti.CAP, "
        Ssql = Ssql + " contatti.IdStato,"
        Ssql = Ssql + " contatti.Codicefiscale , "
        Ssql = Ssql + " contatti.PartitaIva, "
        Ssql = Ssql + " partitadoppia.idContatto, "
        Ssql = Ssql + " YEAR(partitadoppia.DataTransazione), "
        Ssql = Ssql + " YEAR(partitadoppia.DataFattura), "
        ' Grouping by NumeroTransazione keeps one row per transaction, so the joins below match
        ' each per-type view row to a single invoice row.
        Ssql = Ssql + " partitadoppia.NumeroTransazione"
        On Error Resume Next
        EseguiSqlComm("drop view TotaliFornitorifatture ")
        On Error GoTo Errore
        EseguiSqlComm("create view [TotaliFornitorifatture] as (" + Ssql + ")")

        ' ElencoFornitoriIva sums each contact's transactions into one row across all invoice
        ' years. SQL Server accepts ORDER BY inside a view only together with TOP, hence TOP 100
        ' PERCENT.
        Ssql = " SELECT"
        Ssql = Ssql + " TOP 100 PERCENT "
        Ssql = Ssql + " TotaliFornitorifatture.idcontatto, "
        Ssql = Ssql + " TotaliFornitorifatture.NomeSocietà, "
        Ssql = Ssql + " TotaliFornitorifatture.Indirizzo, "
        Ssql = Ssql + " TotaliFornitorifatture.Città, "
        Ssql = Ssql + " TotaliFornitorifatture.StatoOProvincia,"
        Ssql = Ssql + " TotaliFornitorifatture.cap , "
        Ssql = Ssql + " TotaliFornitorifatture.IdStato, "
        Ssql = Ssql + " TotaliFornitorifatture.Codicefiscale, "
        Ssql = Ssql + " TotaliFornitorifatture.PartitaIva, "
        Ssql = Ssql + " cast (SUM(TotaliFornitorifatture.TotaleFattura)  as money) AS TotaleFattura, "
        Ssql = Ssql + " cast (SUM(TotaliFornitoriImponibili.TotaliImponibili) as money)  AS TotaliImponibili, "
        Ssql = Ssql + " cast (SUM(TotaleIvaFornitori.TotaliImponibili)  as money) AS TotaleIva,"
        Ssql = Ssql + " cast (SUM(TotaliFornitoriNonImponibili.TotaliImponibili) as money)  AS TotaliNonImponibili, "
        Ssql = Ssql + " cast (SUM(TotaliFornitoriEsenti.TotaliImponibili)  as money) AS TotaliEsenti,"
        Ssql = Ssql + " cast (SUM(TotaliFornitoriFuoriCampoIva.TotaliImponibili) as money)  AS TotaliFuoriCampoIva"
        Ssql = Ssql + " FROM "
        ' Left outer joins keep transactions that have no line of a given type. Such a transaction
        ' adds NULL, which SUM ignores, and a contact with no lines of that type gets NULL rather
        ' than 0.
        Ssql = Ssql + " TotaliFornitorifatture LEFT OUTER JOIN"
        Ssql = Ssql + " TotaliFornitoriFuoriCampoIva ON TotaliFornitorifatture.NumeroTransazione = TotaliFornitoriFuoriCampoIva.NumeroTransazione LEFT OUTER JOIN"
        Ssql = Ssql + " TotaliFornitoriNonImponibili ON TotaliFornitorifatture.NumeroTransazione = TotaliFornitoriNonImponibili.NumeroTransazione LEFT OUTER JOIN"
        Ssql = Ssql + " TotaliFornitoriEsenti ON TotaliFornitorifatture.NumeroTransazione = TotaliFornitoriEsenti.NumeroTransazione LEFT OUTER JOIN"
        Ssql = Ssql + " TotaliFornitoriImponibili ON TotaliFornitorifatture.NumeroTransazione = TotaliFornitoriImponibili.NumeroTransazione LEFT OUTER JOIN"
        Ssql = Ssql + " TotaleIvaFornitori ON TotaliFornitorifatture.NumeroTransazione = TotaleIvaFornitori.NumeroTransazione"
        Ssql = Ssql + " GROUP BY TotaliFornitorifatture.NomeSocietà,"
        Ssql = Ssql + " TotaliFornitorifatture.idcontatto, "
        Ssql = Ssql + " TotaliFornitorifatture.Indirizzo, "
        Ssql = Ssql + " TotaliFornitorifatture.Città, "
        Ssql = Ssql + " TotaliFornitorifatture.StatoOProvincia,"
        Ssql = Ssql + " TotaliFornitorifatture.CAP,"
        Ssql = Ssql + " TotaliFornitorifatture.IdStato ,"
        Ssql = Ssql + " TotaliFornitorifatture.Codicefiscale, "
        Ssql = Ssql + " TotaliFornitorifatture.PartitaIva"
        Ssql = Ssql + " ORDER BY"
        Ssql = Ssql + " TotaliFornitorifatture.NomeSocietà"

        On Error Resume Next
        EseguiSqlComm("drop view ElencoFornitoriIva ")
        On Error GoTo Errore
        EseguiSqlComm("create view [ElencoFornitoriIva] as (" + Ssql + ")")
        ' ElencoFornitoriIvaAnno repeats the same totals but also groups by AnnoFattura, giving
        ' one row per contact per invoice year. StampaElencoFornitori depends on it.
        Ssql = " SELECT"
        Ssql = Ssql + " TOP 100 PERCENT "
        Ssql = Ssql + " TotaliFornitorifatture.idcontatto, "
        Ssql = Ssql + " TotaliFornitorifatture.NomeSocietà, "
        Ssql = Ssql + " TotaliFornitorifatture.Indirizzo, "
        Ssql = Ssql + " TotaliFornitorifatture.Città, "
        Ssql = Ssql + " TotaliFornitorifatture.StatoOProvincia,"
        Ssql = Ssql + " TotaliFornitorifatture.cap , "
        Ssql = Ssql + " TotaliFornitorifatture.IdStato, "
        Ssql = Ssql + " TotaliFornitorifatture.Codicefiscale, "
        Ssql = Ssql + " TotaliFornitorifatture.PartitaIva, "
        Ssql = Ssql + " TotaliFornitorifatture.AnnoFattura, "
        Ssql = Ssql + " cast (SUM(TotaliFornitorifatture.TotaleFattura)  as money) AS TotaleFattura, "
        Ssql = Ssql + " cast (SUM(TotaliFornitoriImponibili.TotaliImponibili)  as money) AS TotaliImponibili, "
        Ssql = Ssql + " cast (SUM(TotaleIvaFornitori.TotaliImponibili)  as money) AS TotaleIva,"
        Ssql = Ssql + " cast (SUM(TotaliFornitoriNonImponibili.TotaliImponibili) as money)  AS TotaliNonImponibili, "
        Ssql = Ssql + " cast (SUM(TotaliFornitoriEsenti.TotaliImponibili)  as money) AS TotaliEsenti,"
        Ssql = Ssql + " cast (SUM(TotaliFornitoriFuoriCampoIva.TotaliImponibili) as money)  AS TotaliFuoriCampoIva"
        Ssql = Ssql + " FROM "
        Ssql = Ssql + " TotaliFornitorifatture LEFT OUTER JOIN"
        Ssql = Ssql + " TotaliFornitoriFuoriCampoIva ON TotaliFornitorifatture.NumeroTransazione = TotaliFornitoriFuoriCampoIva.NumeroTransazione LEFT OUTER JOIN"
        Ssql = Ssql + " TotaliFornitoriNonImponibili ON TotaliFornitorifatture.NumeroTransazione = TotaliFornitoriNonImponibili.NumeroTransazione LEFT OUTER JOIN"
        Ssql = Ssql + " TotaliFornitoriEsenti ON TotaliFornitorifatture.NumeroTransazione = TotaliFornitoriEsenti.NumeroTransazione LEFT OUTER JOIN"
        Ssql = Ssql + " TotaliFornitoriImponibili ON TotaliFornitorifatture.NumeroTransazione = TotaliFornitoriImponibili.NumeroTransazione LEFT OUTER JOIN"
        Ssql = Ssql + " TotaleIvaFornitori ON TotaliFornitorifatture.NumeroTransazione = TotaleIvaFornitori.NumeroTransazione"
        Ssql = Ssql + " GROUP BY TotaliFornitorifatture.NomeSocietà,"
        Ssql = Ssql + " TotaliFornitorifatture.idcontatto, "
        Ssql = Ssql + " TotaliFornitorifatture.Indirizzo, "
        Ssql = Ssql + " TotaliFornitorifatture.Città, "
        Ssql = Ssql + " TotaliFornitorifatture.StatoOProvincia,"
        Ssql = Ssql + " TotaliFornitorifatture.CAP,"
        Ssql = Ssql + " TotaliFornitorifatture.IdStato ,"
        Ssql = Ssql + " TotaliFornitorifatture.Codicefiscale, "
        Ssql = Ssql + " TotaliFornitorifatture.AnnoFattura, "
        Ssql = Ssql + " TotaliFornitorifatture.PartitaIva"
        Ssql = Ssql + " ORDER BY"
        Ssql = Ssql + " TotaliFornitorifatture.NomeSocietà"

        On Error Resume Next
        EseguiSqlComm("drop view ElencoFornitoriIvaAnno ")
        On Error GoTo Errore
        EseguiSqlComm("create view [ElencoFornitoriIvaAnno] as (" + Ssql + ")")

        'ricalcolo con totali da anni precedenti


        Ssql = "SELECT"
        ' StampaElencoFornitori pairs each contact's overall totals (alias A) with its
        ' per-invoice-year rows, and adds prior-year totals under names ending in AP.
        Ssql = Ssql + " TOP 100 PERCENT "
        Ssql = Ssql + " A.idcontatto, "
        Ssql = Ssql + " A.NomeSocietà, "
        Ssql = Ssql + " A.Indirizzo, "
        Ssql = Ssql + " A.Città,"
        Ssql = Ssql + " A.StatoOProvincia, "
        Ssql = Ssql + " A.cap, "
        Ssql = Ssql + " A.IdStato, "
        Ssql = Ssql + " A.Codicefiscale,"
        Ssql = Ssql + " A.PartitaIva,"
        Ssql = Ssql + " ElencoFornitoriIvaAnno.AnnoFattura, "
        Ssql = Ssql + " ElencoFornitoriIvaAnno.TotaleFattura,"
        Ssql = Ssql + " ElencoFornitoriIvaAnno.TotaliImponibili, "
        Ssql = Ssql + " ElencoFornitoriIvaAnno.TotaleIva, "
        Ssql = Ssql + " ElencoFornitoriIvaAnno.TotaliNonImponibili,"
        Ssql = Ssql + " ElencoFornitoriIvaAnno.TotaliEsenti,"
        Ssql = Ssql + " ElencoFornitoriIvaAnno.TotaliFuoriCampoIva,"
        ' Each correlated subquery sums one column of ElencoFornitoriIvaAnno for the same contact
        ' over invoice years before Anno. For example, with Anno 2 and rows for invoice years 1
        ' (imponibili 100) and 0 (40), TotaliImponibiliAP is 140. With no earlier rows, the result
        ' is NULL.
        Ssql = Ssql + " (SELECT     cast (SUM(TotaliImponibili) as money) "
        Ssql = Ssql + " FROM          ElencoFornitoriIvaAnno B"
        Ssql = Ssql & " WHERE      A.idcontatto = B.idcontatto AND (b.AnnoFattura < " & Anno & ")) "
        Ssql = Ssql + " AS  TotaliImponibiliAP,"
        Ssql = Ssql + " (SELECT     cast (SUM(TotaleIva) as money) "
        Ssql = Ssql + " FROM          ElencoFornitoriIvaAnno B"
        Ssql = Ssql & " WHERE      A.idcontatto = B.idcontatto AND (b.AnnoFattura < " & Anno & ")) "
        Ssql = Ssql + " AS TotaleIvaAP, "
        Ssql = Ssql + " (SELECT     cast (SUM(TotaliNonImponibili) as money) "
        Ssql = Ssql + " FROM          ElencoFornitoriIvaAnno B"
        Ssql = Ssql & " WHERE      A.idcontatto = B.idcontatto AND (b.AnnoFattura < " & Anno & ")) "
        Ssql = Ssql + " AS TotaliNonImponibiliAP, "
        Ssql = Ssql + " (SELECT     cast (SUM(TotaliEsenti) as money) "
        Ssql = Ssql + " FROM          ElencoFornitoriIvaAnno B"
        Ssql = Ssql & " WHERE      A.idcontatto = B.idcontatto AND (b.AnnoFattura < " & Anno & ")) "
        Ssql = Ssql + " AS TotaliEsentiAP, "
        Ssql = Ssql + " (SELECT     cast (SUM(TotaliFuoriCampoIva) as money) "
        Ssql = Ssql + " FROM          ElencoFornitoriIvaAnno B"
        Ssql = Ssql & " WHERE      A.idcontatto = B.idcontatto AND (b.AnnoFattura < " & Anno & ")) "
        Ssql = Ssql + " AS  TotaliFuoriCampoIvaAP"
        Ssql = Ssql + " FROM "
        ' The join repeats A's columns on every invoice-year row of that contact. A contact with
        ' invoices from two years therefore appears twice, with the same identity fields and
        ' different year totals.
        Ssql = Ssql + " ElencoFornitoriIva A LEFT OUTER JOIN"
        Ssql = Ssql + " ElencoFornitoriIvaAnno ON A.idcontatto = ElencoFornitoriIvaAnno.idcontatto "
        ' The filter is on a column from the outer-joined view, so rows with a NULL AnnoFattura or
        ' an invoice year after Anno are excluded.
        Ssql = Ssql & " Where (ElencoFornitoriIvaAnno.AnnoFattura = " & Anno & ")"
        Ssql = Ssql + " OR"
        Ssql = Ssql & " (ElencoFornitoriIvaAnno.AnnoFattura < " & Anno & ")"
        Ssql = Ssql + " ORDER BY A.NomeSocietà"
        On Error Resume Next
        EseguiSqlComm("drop view StampaElencoFornitori ")
        On Error GoTo Errore
        EseguiSqlComm("create view [StampaElencoFornitori] as (" + Ssql + ")")
        ' Exit Sub keeps normal completion from falling into the handler.
        Exit Sub
Errore:
        ' After showing the description, Resume Next goes back to the statement after the one that
        ' failed, so every remaining view is still attempted.
        MsgBox(Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Returns the Aliquota of the treatment whose idautonumber equals Trattamento, but only when
    ''' its type's sigla is I, P or F. In every other case it returns 0. Under On Error Resume Next,
    ''' database errors are not passed on to the caller.
    ''' </summary>
    Public Function F_AliquotaIva(ByRef Trattamento As Double) As Double
        Dim Rigs As ADODB.Recordset

        F_AliquotaIva = 0
        On Error Resume Next
        Rigs = New ADODB.Recordset
        ' An empty id leaves the default of 0 without opening a query.
        If IsNothing.IsNt(Trattamento) Then Exit Function

        sqlS = "SELECT Aliquota, IvaTipoTrattamento.sigla "
        sqlS = sqlS & " FROM IvaTrattamento "
        sqlS = sqlS & " inner join IvaTipoTrattamento on"
        sqlS = sqlS & " IvaTipoTrattamento.tipo = ivatrattamento.tipo"
        ' The Double is concatenated into the SQL text, so a whole-number id such as 12 is written
        ' as 12.
        sqlS = sqlS & " where IvaTrattamento.idautonumber =" & Trattamento


        Rigs.Open(sqlS, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' Types with any other sigla, or no matching row, fall to the else branch and return 0.
        If Not Rigs.EOF And (Rigs.Fields("Sigla").Value = "I" Or Rigs.Fields("Sigla").Value = "P" Or Rigs.Fields("Sigla").Value = "F") Then
            F_AliquotaIva = Rigs.Fields("Aliquota").Value
        Else
            F_AliquotaIva = 0
        End If
        ' The recordset is closed before returning.
        Rigs.Close()

    End Function

    ''' <summary>
    ''' Returns the Articolo text for the treatment id when its type's sigla is I, P or F, using the
    ''' same join and test as F_AliquotaIva.
    ''' </summary>
    Public Function F_ArticoloIva(ByRef Trattamento As Double) As String
        Dim Rigs As ADODB.Recordset

        ' The return type is String, so the numeric 0 becomes the text "0". That is what callers
        ' receive for an empty id or a treatment that does not qualify.
        F_ArticoloIva = 0
        On Error Resume Next
        Rigs = New ADODB.Recordset
        If IsNothing.IsNt(Trattamento) Then Exit Function

        ' SELECT * over the join exposes both tables' columns, so Sigla and Articolo can be read
        ' by name below.
        sqlS = "SELECT * "
        sqlS = sqlS & " FROM IvaTrattamento "
        sqlS = sqlS & " inner join IvaTipoTrattamento on"
        sqlS = sqlS & " IvaTipoTrattamento.tipo = ivatrattamento.tipo"
        sqlS = sqlS & " where IvaTrattamento.idautonumber =" & Trattamento


        Rigs.Open(sqlS, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not Rigs.EOF And (Rigs.Fields("Sigla").Value = "I" Or Rigs.Fields("Sigla").Value = "P" Or Rigs.Fields("Sigla").Value = "F") Then
            F_ArticoloIva = Rigs.Fields("Articolo").Value
        Else
            F_ArticoloIva = 0
        End If
        Rigs.Close()

    End Function

    ''' <summary>
    ''' Returns the QuotaDetrazione of the treatment id with no check on type. It falls back to 100
    ''' when the id is empty or no row matches.
    ''' </summary>
    Public Function F_QuotaDetr(ByRef Trattamento As Double) As Double
        Dim Rigs As ADODB.Recordset

        ' The default of 100 is assigned before any check, so early exits and a missing row both
        ' return 100.
        F_QuotaDetr = 100
        On Error Resume Next
        Rigs = New ADODB.Recordset
        If IsNothing.IsNt(Trattamento) Then Exit Function

        sqlS = "SELECT QuotaDetrazione "
        sqlS = sqlS & " FROM IvaTrattamento "
        sqlS = sqlS & " where IvaTrattamento.idautonumber =" & Trattamento


        Rigs.Open(sqlS, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' Any found row is used, whatever its type, unlike the sigla test in the other two
        ' lookups.
        If Not Rigs.EOF Then
            F_QuotaDetr = Rigs.Fields("quotadetrazione").Value
        End If
        Rigs.Close()

    End Function

End Module
