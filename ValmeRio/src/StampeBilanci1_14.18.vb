' Rebuilds the EstraiVoucher view over the ledger table named by NomeContabilità, joining each
' non-zero withdrawal row to its contact and adding values from other rows with the same Ref_Nr.
' The method drops the old view, builds the CREATE VIEW text, then runs it through cn.
Partial Module StampeBilanci1_14
    Public Sub CreaVisteVoucher()
        ' Errors are ignored up to the CREATE, so dropping a view that does not exist yet does not
        ' stop the rebuild.
        On Error Resume Next
        sql = "drop View EstraiVoucher    "
        EseguiSqlComm(sql)
        ' With no ledger name set, the Partitadoppia table is used; the name goes straight into
        ' the SQL text.
        If IsNt(NomeContabilità) Then
            NomeContabilità = "Partitadoppia"
        End If

        sql = "Create View EstraiVoucher as (SELECT     "
        sql = sql & vbCrLf + " A.NumeroFatturaAcquisto, "
        sql = sql & vbCrLf + " A.DataFattura, "
        sql = sql & vbCrLf + " A.DataTransazione, "
        sql = sql & vbCrLf + " A.DataReport, "
        sql = sql & vbCrLf + " contatti.PartitaIva, "
        sql = sql & vbCrLf + " contatti.NomeSocietà, "
        sql = sql & vbCrLf + " A.idprogettorendiconto, "
        sql = sql & vbCrLf + " A.Description, "
        sql = sql & vbCrLf + " A.Ref_Nr, "
        sql = sql & vbCrLf + " A.IdValuta, "
        sql = sql & vbCrLf + " A.ImportoPrelievi,"
        ' Voucher is the largest ImportoPrelievi among other rows sharing Ref_Nr (the row itself
        ' is excluded by numerotransazione), cast to decimal(18,2), or 0 when none exist; partner
        ' rows of 50 and 120 give 120.00.
        sql = sql & vbCrLf + " Case WHEN"
        sql = sql & vbCrLf + "   (SELECT     max(B.Importoprelievi)"
        sql = sql & vbCrLf + "   FROM          " & NomeContabilità & " B"
        sql = sql & vbCrLf + "   WHERE      "
        sql = sql & vbCrLf + " B.Ref_Nr = A.Ref_Nr AND NOT a.numerotransazione = b.numerotransazione) "
        sql = sql & vbCrLf + " IS NULL THEN 0 ELSE "
        sql = sql & vbCrLf + " cast("
        sql = sql & vbCrLf + " (SELECT    max( B.Importoprelievi)"
        sql = sql & vbCrLf + " FROM         " & NomeContabilità & " B"
        sql = sql & vbCrLf + " WHERE     B.Ref_Nr = A.Ref_Nr AND NOT a.numerotransazione = b.numerotransazione)  AS decimal(18, 2)) "
        sql = sql & vbCrLf + " END AS Voucher,"
        sql = sql & vbCrLf + " "
        ' DataVoucher and DescriptionVoucher use the same partner-row match but stay NULL when no
        ' partner row exists.
        sql = sql & vbCrLf + "   (SELECT     max(DataReport) as DataReport"
        sql = sql & vbCrLf + "   FROM          " & NomeContabilità & " C"
        sql = sql & vbCrLf + "   WHERE      "
        sql = sql & vbCrLf + " C.Ref_Nr = A.Ref_Nr AND NOT a.numerotransazione = C.numerotransazione) "
        sql = sql & vbCrLf + " As DataVoucher,"
        sql = sql & vbCrLf + "   (SELECT     max(Description) as DataReport"
        sql = sql & vbCrLf + "   FROM          " & NomeContabilità & " C"
        sql = sql & vbCrLf + "   WHERE      "
        sql = sql & vbCrLf + " C.Ref_Nr = A.Ref_Nr AND NOT a.numerotransazione = C.numerotransazione) "
        sql = sql & vbCrLf + " As DescriptionVoucher"
        sql = sql & vbCrLf + " FROM "
        sql = sql & vbCrLf + " " & NomeContabilità & " A "
        sql = sql & vbCrLf + " INNER JOIN contatti ON A.IDContatto = contatti.IdContatto"
        sql = sql & vbCrLf + " WHERE    not (A.importoPrelievi =0)"
        sql = sql & vbCrLf + " )"
        ' A failing CREATE is re-raised to the caller with its original number, source and
        ' description.
        On Error GoTo L0
        cn.Execute(sql)
        Return
L0:
        Err.Raise(Err.Number, Err.Source, Err.Description)
    End Sub

End Module
