' Builds SQL text for account-ledger extractions and returns it without running it. F_StrMastriXls
' builds a detail SELECT over the journal table named by NomeContabilità. It filters that SELECT
' by date range and by module-wide selections such as account range, project, seat and currency.
' When the period and flags allow it, it then appends with UNION an aggregated carry-forward
' SELECT for the period before DateStart. F_StrMastriXlsCurr returns a fixed query over
' EstrazioneDettaglioProgettoCompl. Both functions overwrite the shared Ssql field, and
' F_StrMastriXls can change the caller's DataComodo, ContoInizio and ContoFine.
Partial Module MastriXLS
    ''' <summary>
    ''' Ssql is held at module level, and each function clears it before building, so after a call
    ''' it holds the last query produced by either function.
    ''' </summary>
    Dim Ssql, aSql1 As String
    ''' <summary>
    ''' Returns one SELECT, or two SELECTs joined by UNION, as text. DataComodo is ByRef and can be
    ''' reassigned here, so the caller sees the adjusted start of the carry-forward range. Oneri,
    ''' Rev, Rec and Pay are tested as booleans; any of them set restricts rows by group IdMacro and
    ''' suppresses the carry-forward part.
    ''' </summary>
    Public Function F_StrMastriXls(ByRef DataComodo As Date, ByRef DateStart As Date, ByRef DateEnd As Date, ByRef Excl As Boolean, ByRef Oneri As Object, ByRef Rev As Object, ByRef Rec As Object, ByRef Pay As Object) As String


        ' The table name is concatenated straight into both FROM clauses, so it falls back to
        ' Partitadoppia when IsNt is true for it.
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        Ssql = ""

        Ssql = " SELECT  "
        Ssql = Ssql & vbCrLf & " gruppicoge.Category"
        Ssql = Ssql & vbCrLf & ",  gruppicoge.Gruppi "
        ' Number is a prefix of BudgetItem whose length comes from Mastro_lungo() + Conto_lungo()
        ' + 1. For example, if those returned 2 and 3, Left(BudgetItem, 6) would be taken. The
        ' same expression must appear in the GROUP BY of the second SELECT.
        Ssql = Ssql & vbCrLf & ",  Left(gruppicoge.BudgetItem," & Mastro_lungo() + Conto_lungo() + 1 & ")  As Number"
        Ssql = Ssql & vbCrLf & ",  gruppicoge.Sottogruppi"
        Ssql = Ssql & vbCrLf & ",  gruppicoge.BudgetItem "

        Ssql = Ssql & vbCrLf & ",  gruppicoge.Dettagli "

        Ssql = Ssql & vbCrLf & ",  P.DataTransazione "
        Ssql = Ssql & vbCrLf & ",  P.DataFattura"
        Ssql = Ssql & vbCrLf & ",  P.DataReport "
        ' The transaction number is padded to 8 characters and followed by the city. Under SQL
        ' Server's default null concatenation, a city missing from the left join makes the whole
        ' value NULL.
        Ssql = Ssql & vbCrLf & ",  Cast(P.NumeroTransazione AS Char(8)) +' ' + elencosedi.Città As NumeroTransazione"
        Ssql = Ssql & vbCrLf & ",  P.Description "
        Ssql = Ssql & vbCrLf & ",  P.Ref_Nr "
        Ssql = Ssql & vbCrLf & ",  Valute.Descrizione "
        Ssql = Ssql & vbCrLf & ",  P.ImportoDepositi"
        Ssql = Ssql & vbCrLf & ",  P.ImportoPrelievi"
        Ssql = Ssql & vbCrLf & ",  P.EuroDepositi"
        Ssql = Ssql & vbCrLf & ",  P.EuroPrelievi "
        ' Signed amount: deposits minus withdrawals, e.g. EuroDepositi 100 and EuroPrelievi 40
        ' give 60. AmountReport below does the same with the report debit and credit.
        Ssql = Ssql & vbCrLf & ",  (P.EuroDepositi-P.EuroPrelievi) As AmountEuro "
        Ssql = Ssql & vbCrLf & ",  P.IsoValuta "
        Ssql = Ssql & vbCrLf & ",  P.DareRendiconto"
        Ssql = Ssql & vbCrLf & ",  P.AvereRendiconto "
        Ssql = Ssql & vbCrLf & ",  (P.DareRendiconto-P.AvereRendiconto) As AmountReport "
        Ssql = Ssql & vbCrLf & ",  P.TassoCambio "
        Ssql = Ssql & vbCrLf & ",  cast(P.Spunta as Bit) as Spunta "
        Ssql = Ssql & vbCrLf & ",  progetti.TitoloBreve"
        Ssql = Ssql & vbCrLf & ",  F.Finanziatore"
        Ssql = Ssql & vbCrLf & ",  Conti.ContoReport"
        Ssql = Ssql & vbCrLf & ",  Conti.NomeConto "
        Ssql = Ssql & vbCrLf & ",  P.Badge "
        Ssql = Ssql & vbCrLf & ",  C.Città "
        Ssql = Ssql & vbCrLf & ",  B.città as SedeAmministrativa"
        Ssql = Ssql & vbCrLf & ",  gruppicoge.idgruppi"
        Ssql = Ssql & vbCrLf & ",  P.SezIva"
        Ssql = Ssql & vbCrLf & ",  P.TipoIva "

        Ssql = Ssql & vbCrLf & ",  P.NumeroFattura"
        Ssql = Ssql & vbCrLf & ",  P.NumerofatturaAcquisto "


        Ssql = Ssql & vbCrLf & " FROM "
        Ssql = Ssql & vbCrLf & " gruppicoge "
        ' Inner joins to gruppicoge, valute and Conti drop journal rows without a match, while the
        ' left joins keep rows and return NULL columns.
        Ssql = Ssql & vbCrLf & " INNER JOIN " & NomeContabilità & " AS P " & " " & " ON " & " " & " gruppicoge.IDGruppo = P.idgruppo "

        Ssql = Ssql & vbCrLf & " left JOIN progetti " & " " & " ON P.idprogettorendiconto = progetti.ID "
        Ssql = Ssql & vbCrLf & " left JOIN " & " " & " finanziatore " & " F ON progetti.idFinanziatore = F.idFinanziatore "

        Ssql = Ssql & vbCrLf & " left JOIN elencosedi ON P.IdSede = elencosedi.IdSede"
        ' elencosedi is joined three times under different aliases: the posting seat, the
        ' competence seat (C) and the administrative seat (B).
        Ssql = Ssql & vbCrLf & " left JOIN elencosedi C ON P.IdSedeCompetenza = C.IdSede"
        Ssql = Ssql & vbCrLf & " left JOIN elencosedi as B ON P.IdSedeAmm = B.IdSede "

        Ssql = Ssql & vbCrLf & " INNER JOIN valute ON P.IDValuta = valute.id "
        Ssql = Ssql & vbCrLf & " INNER JOIN Conti ON P.IDConto =Conti.idConto "
        Ssql = Ssql & vbCrLf & " LEFT JOIN IVATrattamento ON P.TraIva =IvaTrattamento.IdAutoNumber "
        Ssql = Ssql & vbCrLf & " LEFT JOIN IvaTipoTrattamento ON IvaTrattamento.Tipo = IvaTipoTrattamento.Tipo"

        Ssql = Ssql & vbCrLf & " WHERE"
        ' Both bounds come from StringaData, and BETWEEN includes both ends.
        Ssql = Ssql & vbCrLf & " (P.DataTransazione BETWEEN " & StringaData(DateStart)
        Ssql = Ssql & vbCrLf & " AND " & vbCrLf & StringaData(DateEnd) & ")"

        ' Rows linked to a contact are dropped unless Nome_Azienda matches "Asia" or V_vellalor is
        ' set. A Like pattern with no wildcards only matches the whole text.
        If Nome_Azienda Like "Asia" = False And V_vellalor = False Then
            Ssql = Ssql & vbCrLf & " AND   (P.idcontatto is null  or   P.idcontatto =0)"
        End If

        'Filtro conto
        If IsNt(ContoInizio) = False Then
            ' A missing end account means a single-account range. If start sorts after end, the
            ' two globals are swapped through Stringa, so the change persists after the call.
            If IsNt(ContoFine) Then ContoFine = ContoInizio
            Stringa = ContoInizio
            If ContoInizio > ContoFine Then
                ContoInizio = ContoFine
                ContoFine = Stringa
            End If
            Ssql = Ssql & vbCrLf & " AND "
            ' Single quotes are doubled so account codes containing an apostrophe stay inside the
            ' SQL literal.
            Ssql = Ssql & vbCrLf & " (gruppicoge.BudgetItem BETWEEN '" & Replace(ContoInizio, "'", "''") & "'"
            Ssql = Ssql & vbCrLf & " AND '" & Replace(ContoFine, "'", "''") & "'"
            Ssql = Ssql & vbCrLf & " ) "

        End If

        If IsNt(Id_Progetto) = False Then
            Ssql = Ssql & vbCrLf & " AND "
            Ssql = Ssql & vbCrLf & " (P.Idprogettorendiconto = "
            Ssql = Ssql & vbCrLf & Id_Progetto
            Ssql = Ssql & vbCrLf & ") "
        End If

        ' A seat selection matches rows whose competence seat or administrative seat equals
        ' Id_sede.
        If IsNt(Id_sede) = False Then
            Ssql = Ssql & vbCrLf & " AND"
            Ssql = Ssql & vbCrLf & " (P.IdSedeCompetenza = "
            Ssql = Ssql & vbCrLf & Id_sede
            Ssql = Ssql & vbCrLf & " OR "
            Ssql = Ssql & vbCrLf & " P.idsedeamm= " & Id_sede
            Ssql = Ssql & vbCrLf & "   )"

        End If

        If IsNt(Id_SedeAmm) = False Then
            Ssql = Ssql & vbCrLf & " AND"
            Ssql = Ssql & vbCrLf & " (P.IdSedeamm = "
            Ssql = Ssql & vbCrLf & Id_SedeAmm
            Ssql = Ssql & vbCrLf & ")"
        End If

        If IsNt(Id_Valuta) = False Then
            Ssql = Ssql & vbCrLf & " AND"
            Ssql = Ssql & vbCrLf & " (P.IdValuta = "
            Ssql = Ssql & vbCrLf & Id_Valuta
            Ssql = Ssql & vbCrLf & ")"
        End If


        ' Oneri is the first flag checked, so it opens the parenthesis without testing for an
        ' earlier IdMacro condition.
        If Oneri Then
            Ssql = Ssql & " AND (GruppiCoge.IdMacro = 4"
        End If
        If Rev Then
            Dim Posizione As Integer
            ' The parenthesised group has already been opened if ".IdMacro =" is present in the
            ' text, so the flag adds OR; otherwise it opens the group with AND (. For example, Rev
            ' and Pay alone yield AND ( GruppiCoge.IdMacro = 1 OR GruppiCoge.IdMacro = 2 ).
            Posizione = InStr(1, Ssql, ".IdMacro =")
            If Posizione <> 0 Then
                Ssql = Ssql & " OR"
            Else
                Ssql = Ssql & " AND ("
            End If
            Ssql = Ssql & " GruppiCoge.IdMacro = 1"
        End If

        If Rec Then
            Dim Posizione As Integer
            Posizione = InStr(1, Ssql, ".IdMacro =")
            If Posizione <> 0 Then
                Ssql = Ssql & " OR"
            Else
                Ssql = Ssql & " AND ("
            End If
            Ssql = Ssql & "  GruppiCoge.IdMacro = 3"
        End If
        If Pay Then
            Dim Posizione As Integer
            Posizione = InStr(1, Ssql, ".IdMacro =")
            If Posizione <> 0 Then
                Ssql = Ssql & " OR"
            Else
                Ssql = Ssql & " AND ("
            End If
            Ssql = Ssql & "  GruppiCoge.IdMacro = 2"
        End If
        Dim pos3 As Integer
        ' The group is closed once, after all flags, only if one of them opened it.
        pos3 = InStr(1, Ssql, ".IdMacro =")
        If pos3 > 0 Then
            Ssql = Ssql & " )"
        End If

        'Fine prima query
        Dim DataContab As Date
        ' Only when DataComodo is later than DateStart is it replaced with the F_DataInizioContab
        ' result. The value then left in DataComodo is the lower bound of the carry-forward range.
        DataContab = F_DataInizioContab(DateStart)
        If DataComodo > DateStart Then
            'Imposta data di definizione reale
            DataComodo = DataContab


        End If
        DataContab = F_DataEsercizio()
        ' A period starting on the F_DataEsercizio date gets no carry-forward rows, and the detail
        ' query is returned alone.
        If DateStart = DataContab Then

            F_StrMastriXls = Ssql
            Exit Function
        End If



        ' With any IdMacro filter active, only the detail rows are returned, because the
        ' carry-forward SELECT applies no IdMacro condition.
        If Oneri Or Rev Or Rec Or Pay Then
            F_StrMastriXls = Ssql
            Exit Function

        End If
        ' UNION, not UNION ALL, merges identical rows, and the result takes its column names from
        ' the first SELECT, so the totals appear under the detail column names.
        Ssql = Ssql & vbCrLf & " union SELECT  "


        Ssql = Ssql & vbCrLf & " gruppicoge.Category"
        Ssql = Ssql & vbCrLf & ",  gruppicoge.Gruppi "
        Ssql = Ssql & vbCrLf & ",  Left(gruppicoge.BudgetItem," & Mastro_lungo() + Conto_lungo() + 1 & ")  As Number"
        Ssql = Ssql & vbCrLf & ",  gruppicoge.Sottogruppi"
        Ssql = Ssql & vbCrLf & ",  gruppicoge.BudgetItem "
        Ssql = Ssql & vbCrLf & ",  gruppicoge.Dettagli "

        ' The constants keep the 36 columns aligned with the first SELECT. All three dates become
        ' DateStart, the transaction number and reference are blank, and the description is the
        ' carry-forward label.
        Ssql = Ssql & vbCrLf & ", " & StringaData(DateStart)
        Ssql = Ssql & vbCrLf & ", " & StringaData(DateStart)
        Ssql = Ssql & vbCrLf & ", " & StringaData(DateStart)
        Ssql = Ssql & vbCrLf & ", '' "
        Ssql = Ssql & vbCrLf & ", 'Riporto dal periodo precedente' "

        Ssql = Ssql & vbCrLf & ", '' "
        Ssql = Ssql & vbCrLf & ",  Valute.Descrizione "
        Ssql = Ssql & vbCrLf & ",  Sum(P.ImportoDepositi) "
        Ssql = Ssql & vbCrLf & ",  Sum(P.ImportoPrelievi)"
        Ssql = Ssql & vbCrLf & ",  Sum(P.EuroDepositi)"
        Ssql = Ssql & vbCrLf & ",  Sum(P.EuroPrelievi) "
        Ssql = Ssql & vbCrLf & ",  Sum(P.EuroDepositi-P.EuroPrelievi) "
        ' Columns outside the GROUP BY must be aggregated. TassoCambio is a plain mean, so rates
        ' 1.0 and 1.2 give 1.1 whatever the amounts.
        Ssql = Ssql & vbCrLf & ",  MAX(P.IsoValuta) "

        Ssql = Ssql & vbCrLf & ",  Sum(P.DareRendiconto)"
        Ssql = Ssql & vbCrLf & ",  SUM(P.AvereRendiconto) "
        Ssql = Ssql & vbCrLf & ",  Sum(P.DareRendiconto-P.AvereRendiconto) "
        Ssql = Ssql & vbCrLf & ",  AVG(P.TassoCambio)"
        ' Zero fills the Spunta column.
        Ssql = Ssql & vbCrLf & ", 0 "

        Ssql = Ssql & vbCrLf & ",  progetti.TitoloBreve"
        Ssql = Ssql & vbCrLf & ",  F.Finanziatore"
        Ssql = Ssql & vbCrLf & ",  Conti.ContoReport"
        Ssql = Ssql & vbCrLf & ",  Conti.NomeConto "
        Ssql = Ssql & vbCrLf & ",  P.Badge "
        Ssql = Ssql & vbCrLf & ", C.Città "
        Ssql = Ssql & vbCrLf & ",   B.città as SedeAmministrativa"
        Ssql = Ssql & vbCrLf & ",  gruppicoge.idgruppi"

        ' Zero and blanks fill SezIva, TipoIva, NumeroFattura and NumerofatturaAcquisto, which
        ' have no meaning for a total.
        Ssql = Ssql & vbCrLf & ", 0 "

        Ssql = Ssql & vbCrLf & ", '' "

        Ssql = Ssql & vbCrLf & ", '' "
        Ssql = Ssql & vbCrLf & ", '' "

        Ssql = Ssql & vbCrLf & " FROM "
        Ssql = Ssql & vbCrLf & " gruppicoge "
        Ssql = Ssql & vbCrLf & " INNER JOIN " & NomeContabilità & " AS P " & " " & " ON " & " " & " gruppicoge.IDGruppo = P.idgruppo "
        Ssql = Ssql & vbCrLf & " left JOIN progetti " & " " & " ON P.idprogettorendiconto = progetti.ID "
        Ssql = Ssql & vbCrLf & " left JOIN " & " " & " finanziatore " & " F ON progetti.idFinanziatore = F.idFinanziatore "
        Ssql = Ssql & vbCrLf & " left JOIN elencosedi ON P.IdSede = elencosedi.IdSede"
        Ssql = Ssql & vbCrLf & " left JOIN elencosedi C ON P.IdSedeCompetenza = C.IdSede"
        Ssql = Ssql & vbCrLf & " left JOIN elencosedi as B ON P.IdSedeAmm = B.IdSede "




        Ssql = Ssql & vbCrLf & " INNER JOIN valute ON P.IDValuta = valute.id "
        Ssql = Ssql & vbCrLf & " INNER JOIN Conti ON P.IDConto =Conti.idConto "
        Ssql = Ssql & vbCrLf & " WHERE"
        ' The carry-forward range runs from DataComodo to the text MaggioreStringaData gives for
        ' DateStart, rather than the StringaData bound used in the detail query.
        Ssql = Ssql & vbCrLf & " (P.DataTransazione BETWEEN " & StringaData(DataComodo)
        Ssql = Ssql & vbCrLf & " AND " & vbCrLf & MaggioreStringaData(DateStart) & ")"
        ' The filters below repeat the detail query's conditions so the carry-forward totals cover
        ' the same accounts, projects, seats and currency.
        If Nome_Azienda Like "Asia" = False And V_vellalor = False Then
            Ssql = Ssql & vbCrLf & " AND   (P.idcontatto is null  or   P.idcontatto =0)"
        End If
        'Filtro conto
        If IsNt(ContoInizio) = False Then
            If IsNt(ContoFine) Then ContoFine = ContoInizio
            Stringa = ContoInizio
            ' ContoInizio and ContoFine were already ordered in the first part, so this swap
            ' normally does nothing.
            If ContoInizio > ContoFine Then
                ContoInizio = ContoFine
                ContoFine = Stringa
            End If
            Ssql = Ssql & vbCrLf & " AND "
            ' The bounds here are written as N'' Unicode literals, unlike the plain literals in
            ' the first SELECT.
            Ssql = Ssql & vbCrLf & " (gruppicoge.BudgetItem BETWEEN N'" & Replace(ContoInizio, "'", "''") & "'"
            Ssql = Ssql & vbCrLf & " AND N'" & Replace(ContoFine, "'", "''") & "'"
            Ssql = Ssql & vbCrLf & " ) "

        End If


        If IsNt(Id_Progetto) = False Then
            Ssql = Ssql & vbCrLf & " AND "
            Ssql = Ssql & vbCrLf & " (P.Idprogettorendiconto = "
            Ssql = Ssql & vbCrLf & Id_Progetto
            Ssql = Ssql & vbCrLf & ") "
        End If

        If IsNt(Id_sede) = False Then
            Ssql = Ssql & vbCrLf & " AND"
            Ssql = Ssql & vbCrLf & " (P.IdSedeCompetenza = "
            Ssql = Ssql & vbCrLf & Id_sede
            Ssql = Ssql & vbCrLf & " OR "
            Ssql = Ssql & vbCrLf & " P.idsedeamm= " & Id_sede
            Ssql = Ssql & vbCrLf & "   )"

        End If

        If IsNt(Id_SedeAmm) = False Then
            Ssql = Ssql & vbCrLf & " AND"
            Ssql = Ssql & vbCrLf & " (P.IdSedeamm = "
            Ssql = Ssql & vbCrLf & Id_SedeAmm
            Ssql = Ssql & vbCrLf & ")"
        End If

        If IsNt(Id_Valuta) = False Then
            Ssql = Ssql & vbCrLf & " AND"
            Ssql = Ssql & vbCrLf & " (P.IdValuta = "
            Ssql = Ssql & vbCrLf & Id_Valuta
            Ssql = Ssql & vbCrLf & ")"
        End If



        ' Every non-aggregated select column is listed, with the Number expression repeated
        ' exactly. This yields one carry-forward row per combination of account, badge, currency,
        ' project, bank account, seats and funder.
        Ssql = Ssql & vbCrLf & " GROUP BY "
        Ssql = Ssql & vbCrLf & "  gruppicoge.Category"
        Ssql = Ssql & vbCrLf & ",  gruppicoge.Gruppi "
        Ssql = Ssql & vbCrLf & ",  Left(gruppicoge.BudgetItem," & Mastro_lungo() + Conto_lungo() + 1 & ")"
        Ssql = Ssql & vbCrLf & ",  gruppicoge.Sottogruppi"
        Ssql = Ssql & vbCrLf & ",  gruppicoge.BudgetItem"
        Ssql = Ssql & vbCrLf & ",  gruppicoge.Dettagli "
        Ssql = Ssql & vbCrLf & ",  P.Badge "

        Ssql = Ssql & vbCrLf & ",  Valute.Descrizione "
        Ssql = Ssql & vbCrLf & ",  progetti.TitoloBreve"
        Ssql = Ssql & vbCrLf & ",  Conti.ContoReport"
        Ssql = Ssql & vbCrLf & ",  Conti.NomeConto "
        Ssql = Ssql & vbCrLf & ",  C.Città "
        Ssql = Ssql & vbCrLf & ",  B.città "
        Ssql = Ssql & vbCrLf & ",  gruppicoge.idgruppi"
        Ssql = Ssql & vbCrLf & ",  F.Finanziatore"

        F_StrMastriXls = Ssql


    End Function
    ''' <summary>
    ''' Returns a fixed query over EstrazioneDettaglioProgettoCompl; the date arguments do not enter
    ''' the SQL text.
    ''' </summary>
    Public Function F_StrMastriXlsCurr(ByRef DataComodo As Date, ByRef DateStart As Date, ByRef DateEnd As Date) As String


        ' The same shared Ssql is cleared here, which replaces any text left by F_StrMastriXls.
        Ssql = ""
        Ssql = " SELECT  "
        Ssql = Ssql & vbCrLf & " Category"
        Ssql = Ssql & vbCrLf & ",  Gruppi "
        Ssql = Ssql & vbCrLf & ",  Bline"
        Ssql = Ssql & vbCrLf & ",  Sottogruppi"
        Ssql = Ssql & vbCrLf & ",  BudgetItem "
        Ssql = Ssql & vbCrLf & ",  Dettagli "

        Ssql = Ssql & vbCrLf & ",  DataTransazione "
        Ssql = Ssql & vbCrLf & ",  DataFattura"
        Ssql = Ssql & vbCrLf & ",  DataReport "
        Ssql = Ssql & vbCrLf & ",  NumeroTransazione"
        Ssql = Ssql & vbCrLf & ",  Description "
        Ssql = Ssql & vbCrLf & ",  Ref_Nr "
        Ssql = Ssql & vbCrLf & ",  Descrizione "
        Ssql = Ssql & vbCrLf & ",  ImportoDepositi"
        Ssql = Ssql & vbCrLf & ",  ImportoPrelievi"
        Ssql = Ssql & vbCrLf & ",  DareBLoco"
        Ssql = Ssql & vbCrLf & ",  AvereBLoco "
        Ssql = Ssql & vbCrLf & ",  AmountEuro "

        Ssql = Ssql & vbCrLf & ",  TitoloBreve"
        Ssql = Ssql & vbCrLf & ",  Finanziatore"
        Ssql = Ssql & vbCrLf & ",  ContoReport"
        Ssql = Ssql & vbCrLf & ",  NomeConto "
        Ssql = Ssql & vbCrLf & ",  Badge "
        Ssql = Ssql & vbCrLf & ",  Città "
        Ssql = Ssql & vbCrLf & ",  SedeAmministrativa"
        Ssql = Ssql & vbCrLf & ",  idgruppi"

        Ssql = Ssql & vbCrLf & " FROM "
        Ssql = Ssql & vbCrLf & " EstrazioneDettaglioProgettoCompl"
        Ssql = Ssql & vbCrLf & " WHERE"
        ' Unlike F_StrMastriXls, this contact filter is always applied.
        Ssql = Ssql & vbCrLf & " (idcontatto is null or idcontatto =0)"
        ' NOT applies to the whole comparison. Rows with a zero difference are dropped, and so are
        ' rows where the difference is NULL, because NOT of an unknown result is still unknown.
        Ssql = Ssql & vbCrLf & " AND NOT  (DareBLoco-AvereBLoco)=0 "
        F_StrMastriXlsCurr = Ssql
    End Function
End Module
