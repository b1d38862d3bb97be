' Builds three SQL views for a VAT (IVA) settlement over one period, and declares two fixed-field
' record layouts of 1800 characters each. CreaViewLiquidazioneIva drops the old views and then
' recreates them in dependency order. EstraiRiepilogoImportiIVA totals ledger movements per day
' and VAT treatment from the normal and INTRA tables. ViewLiquidazioneIVAD restricts those totals
' to the period, spreads them into columns by treatment type and adds company data and the
' previous credit, and ViewLiquidazioneIVA adds one overall balance. Every statement is built in
' the shared sql string and run on the cn connection, and the period is written into the view
' text.
Partial Module ElenchiIva

    ''' <summary>
    ''' Twenty-six fixed-length character fields whose SizeConst values add up to 1800 characters
    ''' per record, with the same length repeated in each VBFixedString. Fields sit back to back in
    ''' declaration order, so changing any size or order moves the offset of every later field.
    ''' </summary>
    Structure RCoda
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public R1() As Char
        <VBFixedString(3), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Public R2() As Char
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Public R3() As Char
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Public R4() As Char
        <VBFixedString(16), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)> Public R5() As Char
        <VBFixedString(11), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=11)> Public R6() As Char
        <VBFixedString(26), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=26)> Public R7() As Char
        <VBFixedString(25), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=25)> Public R8() As Char
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public R9() As Char
        <VBFixedString(8), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Public R10() As Char
        <VBFixedString(40), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=40)> Public R11() As Char
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Public R12() As Char
        <VBFixedString(70), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=70)> Public R13() As Char
        <VBFixedString(40), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=40)> Public R14() As Char
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Public R15() As Char
        <VBFixedString(16), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)> Public R16() As Char
        <VBFixedString(4), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Public R17() As Char
        <VBFixedString(4), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Public R18() As Char
        <VBFixedString(4), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Public R19() As Char
        <VBFixedString(16), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)> Public R20() As Char
        <VBFixedString(5), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> Public R21() As Char
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public R22() As Char
        <VBFixedString(8), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Public R23() As Char
        ''' <summary>
        ''' The sizes before this field add up to 307, so with zero-based offsets this
        ''' 1490-character block fills positions 307 to 1796, leaving three characters for R25 and
        ''' R26.
        ''' </summary>
        <VBFixedString(1490), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1490)> Public R24() As Char
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public R25() As Char
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Public R26() As Char
    End Structure
    ''' <summary>
    ''' Repeats the RCoda layout field for field, with the same sizes in the same order, so it also
    ''' describes an 1800-character record; a size changed in one structure does not carry over to
    ''' the other.
    ''' </summary>
    Structure RTO
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public R1() As Char
        <VBFixedString(3), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Public R2() As Char
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Public R3() As Char
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Public R4() As Char
        <VBFixedString(16), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)> Public R5() As Char
        <VBFixedString(11), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=11)> Public R6() As Char
        <VBFixedString(26), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=26)> Public R7() As Char
        <VBFixedString(25), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=25)> Public R8() As Char
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public R9() As Char
        <VBFixedString(8), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Public R10() As Char
        <VBFixedString(40), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=40)> Public R11() As Char
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Public R12() As Char
        <VBFixedString(70), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=70)> Public R13() As Char
        <VBFixedString(40), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=40)> Public R14() As Char
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Public R15() As Char
        <VBFixedString(16), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)> Public R16() As Char
        <VBFixedString(4), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Public R17() As Char
        <VBFixedString(4), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Public R18() As Char
        <VBFixedString(4), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Public R19() As Char
        <VBFixedString(16), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)> Public R20() As Char
        <VBFixedString(5), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> Public R21() As Char
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public R22() As Char
        <VBFixedString(8), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Public R23() As Char
        <VBFixedString(1490), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1490)> Public R24() As Char
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Public R25() As Char
        <VBFixedString(2), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Public R26() As Char
    End Structure


    ''' <summary>
    ''' DataInizio and DataFine bound the period included in ViewLiquidazioneIVAD, and DedCr chooses
    ''' whether Credito is read from IvaMensile or fixed at zero. The views do not exist between the
    ''' drops and the creates, and a failing CREATE leaves the later views uncreated.
    ''' </summary>
    Public Sub CreaViewLiquidazioneIva(ByVal DataInizio As Date, ByVal DataFine As Date, ByVal DedCr As Boolean)
        ' Errors are skipped so the DROP statements can run when a view does not exist yet. Normal
        ' error handling is restored before the CREATE statements, so a failing CREATE reaches the
        ' caller.
        On Error Resume Next
        sql = " DROP VIEW EstraiRiepilogoImportiIVA"
        cn.Execute(sql)
        sql = " DROP VIEW ViewLiquidazioneIVAD"
        cn.Execute(sql)
        sql = " DROP VIEW ViewLiquidazioneIVA"
        cn.Execute(sql)
        ' This update sits inside the error-skipping block, so a failure here is silently ignored
        ' too, and it runs again on every call.
        sql = "UPDATE  IvaTipoTrattamento SET Descrizione ='IVA - Iva Ded.Parziale' where Tipo =97"
        cn.Execute(sql)
        On Error GoTo 0
        'CREA VIEW
        'elenco per liquidazioni iva
        sql = " CREATE VIEW EstraiRiepilogoImportiIVA as ("
        sql += vbCrLf & " SELECT "
        sql += vbCrLf & " P.DataTransazione"
        ' Each group's amount is deposits minus withdrawals, so a group with more withdrawals than
        ' deposits gives a negative Importo, which then lowers every sum built from it.
        sql += vbCrLf & " , SUM(P.EuroDepositi - P.EuroPrelievi) AS Importo"
        sql += vbCrLf & " , P.SezIva"
        sql += vbCrLf & " , P.TipoIva"
        sql += vbCrLf & " , P.TraIva"
        sql += vbCrLf & " , IT.Sigla"
        sql += vbCrLf & " , IT.Descrizione"
        sql += vbCrLf & " , IT.Tipo"
        sql += vbCrLf & " , IT.Aliquota"
        sql += vbCrLf & " , IT.DetrazioneIva"
        sql += vbCrLf & " , IT.QuotaDetrazione"
        ' The constant Intra column marks the source table: 0 for rows from partitadoppia and 10
        ' for rows from partitadoppiaINTRA. The later views group without it, so both sources
        ' merge there.
        sql += vbCrLf & " , 0 as Intra"
        sql += vbCrLf & " FROM  "
        sql += vbCrLf & " IvaTrattamento AS IT "
        sql += vbCrLf & " INNER JOIN partitadoppia AS P ON IT.IdAutoNumber = P.TraIva"
        ' Only movements with a positive SezIva are summed; rows with zero, negative or NULL
        ' SezIva never reach the settlement views.
        sql += vbCrLf & " WHERE P.SezIva > 0"
        sql += vbCrLf & " GROUP BY "
        sql += vbCrLf & " P.DataTransazione"
        sql += vbCrLf & " , P.SezIva"
        sql += vbCrLf & " , P.TipoIva"
        sql += vbCrLf & " , P.TraIva"
        sql += vbCrLf & " , IT.Sigla"
        sql += vbCrLf & " , IT.Descrizione"
        sql += vbCrLf & " , IT.Tipo"
        sql += vbCrLf & " , IT.Aliquota"
        sql += vbCrLf & " , IT.QuotaDetrazione"
        sql += vbCrLf & " , IT.DetrazioneIva"
        ' UNION removes duplicate rows, but the two halves can never match each other because
        ' their Intra values differ, and grouping already makes each half's rows distinct, so no
        ' row is lost here.
        sql += vbCrLf & " UNION "
        sql += vbCrLf & " SELECT "
        sql += vbCrLf & " P.DataTransazione"
        sql += vbCrLf & " , SUM(P.EuroDepositi - P.EuroPrelievi) AS Importo"
        sql += vbCrLf & " , P.SezIva"
        sql += vbCrLf & " , P.TipoIva"
        sql += vbCrLf & " , P.TraIva"
        sql += vbCrLf & " , IT.Sigla"
        sql += vbCrLf & " , IT.Descrizione"
        sql += vbCrLf & " , IT.Tipo"
        sql += vbCrLf & " , IT.Aliquota"
        sql += vbCrLf & " , IT.DetrazioneIva"
        sql += vbCrLf & " , IT.QuotaDetrazione"
        sql += vbCrLf & " , 10 as Intra"
        sql += vbCrLf & " FROM  "
        sql += vbCrLf & " IvaTrattamento AS IT "
        sql += vbCrLf & " INNER JOIN partitadoppiaINTRA AS P ON IT.IdAutoNumber = P.TraIva"
        sql += vbCrLf & " WHERE P.SezIva > 0"
        sql += vbCrLf & " GROUP BY "
        sql += vbCrLf & " P.DataTransazione"
        sql += vbCrLf & " , P.SezIva"
        sql += vbCrLf & " , P.TipoIva"
        sql += vbCrLf & " , P.TraIva"
        sql += vbCrLf & " , IT.Sigla"
        sql += vbCrLf & " , IT.Descrizione"
        sql += vbCrLf & " , IT.Tipo"
        sql += vbCrLf & " , IT.Aliquota"
        sql += vbCrLf & " , IT.QuotaDetrazione"
        sql += vbCrLf & " , IT.DetrazioneIva"
        sql += vbCrLf & " )"
        ' Creation order matters: ViewLiquidazioneIVAD reads from EstraiRiepilogoImportiIVA, and
        ' ViewLiquidazioneIVA reads from ViewLiquidazioneIVAD.
        cn.Execute(sql)
        Dim M1 As Date
        ' M1 is the day before the period start, so a period starting on the first of a month
        ' looks up the IvaMensile row keyed on the last day of the previous month.
        M1 = DateAdd("D", -1, DataInizio)    'Credito Periodo precedente 
        sql = " CREATE VIEW ViewLiquidazioneIVAD as ("
        sql += vbCrLf & " SELECT "
        ' The period bounds are embedded as literals through StringaData, so the view always
        ' reports the period it was created with, and calling the method again is the only way to
        ' change it.
        sql += vbCrLf & "  " & StringaData(DataInizio) & " As DataInizio"
        sql += vbCrLf & " , " & StringaData(DataFine) & " As DataFine"
        sql += vbCrLf & " , DatiAzienda.Nome"
        sql += vbCrLf & " , DatiAzienda.Città"
        sql += vbCrLf & " , DatiAzienda.PartitaIva"
        If DedCr Then
            ' With DedCr set, Credito is a scalar subquery on IvaMensile for the day M1. If no row
            ' has that IdData, Credito is NULL. If several rows match, the query on the view fails
            ' when it runs, not when the view is created.
            sql += vbCrLf & " , CAST( (SELECT Credito FROM IvaMensile"
            sql += vbCrLf & "               WHERE (IdData = " & StringaData(M1) & ")) as decimal(18,2)) "
        Else
            sql += vbCrLf & " , CAST( 0 as decimal(18,2)) "
        End If
        sql += vbCrLf & " AS Credito"
        ' STR turns the numeric SezIva into right-aligned text with the default length of 10 and
        ' no decimals, so it sorts and compares as text, not as a number.
        sql += vbCrLf & " , STR(ERIVA.SezIva) AS SezIva"
        ' Any TipoIva containing the letter a (subject to the column collation for case) is
        ' labelled Acquisti. Everything else, including NULL, because LIKE on NULL is not true,
        ' falls to Vendite.
        sql += vbCrLf & " , CASE WHEN ERIVA.TipoIva like '%a%' then 'Acquisti' ELSE 'Vendite' END as TipoIva"
        sql += vbCrLf & " , ISe.descrizione AS Sezionale"
        sql += vbCrLf & " , ISe.AreaAttivita"
        sql += vbCrLf & " , ERIVA.TraIva"
        sql += vbCrLf & " , ERIVA.Sigla"
        sql += vbCrLf & " , ERIVA.Descrizione"
        sql += vbCrLf & " , ERIVA.Tipo"
        sql += vbCrLf & " , ERIVA.DetrazioneIva"
        ' Aliquota and QuotaDetrazione are shown as STR text with no decimals, so a fractional
        ' rate is rounded in the label and a zero rate shows as blank. The IVA calculations below
        ' still use the raw numeric values.
        sql += vbCrLf & " , CASE WHEN ERIVA.Aliquota > 0 THEN STR(ERIVA.Aliquota) ELSE '' END as Aliquota"
        sql += vbCrLf & " , CASE WHEN ERIVA.QuotaDetrazione > 0 THEN STR(ERIVA.QuotaDetrazione) ELSE '' END as QuotaDetrazione"
        sql += vbCrLf & " , Cast(SUM(ERIVA.Importo) AS Decimal(18,2)) AS Importo"
        ' Tipo is in the GROUP BY, so each output row has a single Tipo, and its total lands in at
        ' most one of the per-type columns (1 through 7 and 97 through 99). A Tipo outside these
        ' codes leaves all of them at zero and appears only in Importo.
        sql += vbCrLf & " ,  CASE WHEN Tipo = 2 THEN CAST(SUM(ERIVA.Importo) AS Decimal(18, 2)) ELSE 0 END AS Imponibile"
        sql += vbCrLf & " ,  CASE WHEN Tipo = 6 THEN CAST(SUM(ERIVA.Importo) AS Decimal(18, 2)) ELSE 0 END AS ImponibileNonD"
        sql += vbCrLf & " ,  CASE WHEN Tipo = 7 THEN CAST(SUM(ERIVA.Importo) AS Decimal(18, 2)) ELSE 0 END AS ImponibilePDed"
        ' Tax is computed row by row and summed before rounding: Importo 1000 at Aliquota 22 gives
        ' IVA 220.00.
        sql += vbCrLf & " , Cast(ROUND(SUM(ERIVA.Importo * ERIVA.Aliquota / 100) , 2)  AS Decimal(18,2)) AS IVA"
        ' The deductible and non-deductible shares each round the summed tax on their own. With
        ' IVA 220.00 and QuotaDetrazione 40, they give 88.00 and 132.00. When half a cent has to
        ' be rounded, both shares round up, so together they can exceed IVA by a cent: 33.33 split
        ' 50/50 gives 16.67 and 16.67.
        sql += vbCrLf & " , Cast(ROUND(SUM(ERIVA.Importo * ERIVA.Aliquota / 100) * ERIVA.QuotaDetrazione / 100, 2) AS Decimal(18,2)) AS IvaDetraibileC"
        sql += vbCrLf & " , CAST(ROUND(SUM(ERIVA.Importo * ERIVA.Aliquota / 100) "
        sql += vbCrLf & "                          * (100-ERIVA.QuotaDetrazione) / 100, 2) AS Decimal(18, 2)) AS IvaNonDetraibileC"
        sql += vbCrLf & " ,  CASE WHEN Tipo = 1 THEN CAST(SUM(ERIVA.Importo) AS Decimal(18, 2)) ELSE 0 END AS TFattura"
        sql += vbCrLf & " ,  CASE WHEN Tipo = 3 THEN CAST(SUM(ERIVA.Importo) AS Decimal(18, 2)) ELSE 0 END AS Nimponibile"
        sql += vbCrLf & " ,  CASE WHEN Tipo = 4 THEN CAST(SUM(ERIVA.Importo) AS Decimal(18, 2)) ELSE 0 END AS Esente"
        sql += vbCrLf & " ,  CASE WHEN Tipo = 5 THEN CAST(SUM(ERIVA.Importo) AS Decimal(18, 2)) ELSE 0 END AS Escluso"
        sql += vbCrLf & " ,  CASE WHEN Tipo = 97 THEN CAST(SUM(ERIVA.Importo) AS Decimal(18, 2)) ELSE 0 END AS IvaDparz"
        sql += vbCrLf & " ,  CASE WHEN Tipo = 98 THEN CAST(SUM(ERIVA.Importo) AS Decimal(18, 2)) ELSE 0 END AS IvaNonDetraibile"
        sql += vbCrLf & " ,  CASE WHEN Tipo = 99 THEN CAST(SUM(ERIVA.Importo) AS Decimal(18, 2)) ELSE 0 END AS IvaDetraibile"
        sql += vbCrLf & " FROM  EstraiRiepilogoImportiIVA AS ERIVA "
        ' The inner join drops totals whose SezIva has no matching IvaSezionale id. The cross join
        ' repeats every row once for each DatiAzienda row, so an empty DatiAzienda makes the view
        ' empty, and several company rows multiply the rows.
        sql += vbCrLf & " INNER JOIN IvaSezionale AS ISe ON ERIVA.SezIva = ISe.id"
        sql += vbCrLf & " CROSS JOIN DatiAzienda"
        ' BETWEEN includes both ends, so movements dated exactly DataInizio or DataFine are
        ' counted.
        sql += vbCrLf & " WHERE (ERIVA.DataTransazione BETWEEN " & StringaData(DataInizio) & " AND " & StringaData(DataFine) & ")"
        sql += vbCrLf & " GROUP BY "
        sql += vbCrLf & " ERIVA.Sigla"
        sql += vbCrLf & " , DatiAzienda.Nome"
        sql += vbCrLf & " , DatiAzienda.Città"
        sql += vbCrLf & " , DatiAzienda.PartitaIva"
        sql += vbCrLf & " , ERIVA.Descrizione"
        sql += vbCrLf & " , ERIVA.Tipo"
        sql += vbCrLf & " , ERIVA.DetrazioneIva"
        sql += vbCrLf & " , ERIVA.Aliquota"
        sql += vbCrLf & " , ISe.descrizione"
        sql += vbCrLf & " , ISe.AreaAttivita"
        sql += vbCrLf & " , ERIVA.QuotaDetrazione"
        sql += vbCrLf & " , ERIVA.SezIva"
        sql += vbCrLf & " , ERIVA.TipoIva"
        sql += vbCrLf & " , ERIVA.TraIva"
        sql += vbCrLf & ")"
        cn.Execute(sql)
        ' Passes every ViewLiquidazioneIVAD column through unchanged and adds Saldo, which is
        ' computed over the whole of ViewLiquidazioneIVAD, so every row carries the same Saldo
        ' value.
        sql = " CREATE VIEW ViewLiquidazioneIVA as ("
        sql += vbCrLf & " SELECT "
        sql += vbCrLf & " DataInizio"
        sql += vbCrLf & " , DataFine"
        sql += vbCrLf & " , Nome"
        sql += vbCrLf & " , Città"
        sql += vbCrLf & " , PartitaIva"
        sql += vbCrLf & " , Credito"
        sql += vbCrLf & " , SezIva"
        sql += vbCrLf & " , TipoIva"
        sql += vbCrLf & " , Sezionale"
        sql += vbCrLf & " , AreaAttivita"
        sql += vbCrLf & " , TraIva"
        sql += vbCrLf & " , Sigla"
        sql += vbCrLf & " , Descrizione"
        sql += vbCrLf & " , Tipo"
        sql += vbCrLf & " , DetrazioneIva"
        sql += vbCrLf & " , Aliquota"
        sql += vbCrLf & " , QuotaDetrazione"
        sql += vbCrLf & " , Importo"
        sql += vbCrLf & " , Imponibile"
        sql += vbCrLf & " , ImponibileNonD"
        sql += vbCrLf & " , ImponibilePDed"
        sql += vbCrLf & " , IVA"
        sql += vbCrLf & " , IvaDetraibileC"
        sql += vbCrLf & " , IvaNonDetraibileC"
        sql += vbCrLf & " , TFattura"
        sql += vbCrLf & " , Nimponibile"
        sql += vbCrLf & " , Esente"
        sql += vbCrLf & " , Escluso"
        sql += vbCrLf & " , IvaDparz"
        sql += vbCrLf & " , IvaNonDetraibile"
        sql += vbCrLf & " , IvaDetraibile"
        ' Saldo sums only the type 97 and type 99 columns and adds the credit. MIN(Credito) picks
        ' the single credit value, since Credito is the same on every row. For example,
        ' IvaDetraibile rows of 500 and 300, IvaDparz 100 and Credito 50 give 950.00. A NULL
        ' Credito makes Saldo NULL.
        sql += vbCrLf & " , Cast((SELECT SUM(IvaDparz + IvaDetraibile) + MIN(Credito) AS SSS FROM ViewLiquidazioneIVAD) as Decimal(18,2)) AS Saldo"
        sql += vbCrLf & " FROM ViewLiquidazioneIVAD AS V"
        sql += vbCrLf & " )"
        cn.Execute(sql)
    End Sub

End Module
