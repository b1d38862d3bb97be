' Two routines rebuild database views of double-entry ledger rows for a reporting period. Each
' drops its view, ignoring any failure, then builds a CREATE VIEW statement from fixed joins plus
' filters picked from form state (Escluso, Check7, C_Sede, C_Coord, C_Stato) and runs it on the
' shared connection cn. Both keep only macro groups 1 to 6 and the given date range, and both drop
' transactions that carry a closing-account posting in the NomeContabilità table.
' EstrazioneDettaglioProgettoCompl exposes descriptive names. EstrazioneDettaglioStampa exposes
' raw ids plus the currency text chosen in DCValute.
Partial Friend Class Avvia_Bilanci
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns without touching the database when either date or the currency code is unset
    ''' according to IsNt. IsoValuta is only tested here and appears nowhere in the SQL.
    ''' </summary>
    Sub StampaDettaglioSedeInValuta(ByVal DataIni As Date, ByVal DataFin As Date, ByVal C_Sede As Double, ByVal IsoValuta As String)
        If IsNt(DataIni) Then Exit Sub
        If IsNt(DataFin) Then Exit Sub
        If IsNt(IsoValuta) Then Exit Sub

        ' The error is ignored so the rebuild still works when the view does not exist yet, for
        ' example on the first run. The old view must be gone before a CREATE VIEW with the same
        ' name can succeed.
        On Error Resume Next
        Dim sSQL As String
        sSQL = "drop view EstrazioneDettaglioProgettoCompl "
        cn.Execute(sSQL)

        On Error GoTo ErrHandler
        sSQL = "Create view EstrazioneDettaglioProgettoCompl as ("
        sSQL = sSQL & vbCrLf & " SELECT  "
        sSQL = sSQL & vbCrLf & " gruppicoge.Category"
        sSQL = sSQL & vbCrLf & ",  gruppicoge.Gruppi "
        ' BLine truncates BudgetItem to the mastro length plus the conto length plus one. For
        ' example, lengths 2 and 3 give Left(BudgetItem,6).
        sSQL = sSQL & vbCrLf & ",  Left(gruppicoge.BudgetItem," & Mastro_lungo() + Conto_lungo() + 1 & ")  As BLine"
        sSQL = sSQL & vbCrLf & ",  gruppicoge.Sottogruppi"
        sSQL = sSQL & vbCrLf & ",  gruppicoge.BudgetItem "
        sSQL = sSQL & vbCrLf & ",  gruppicoge.Dettagli "
        sSQL = sSQL & vbCrLf & ",  contatti.nomesocietà "
        sSQL = sSQL & vbCrLf & ",  Contatti.Badge As BadgeC "
        sSQL = sSQL & vbCrLf & ",  P.DataTransazione "
        sSQL = sSQL & vbCrLf & ",  P.DataFattura"
        sSQL = sSQL & vbCrLf & ",  P.DataReport "
        ' The cast pads the transaction number to ten characters, then appends a space and the
        ' city of P.IdSede. This makes the same number at different sites read as distinct values.
        sSQL = sSQL & vbCrLf & ",  Cast(P.NumeroTransazione AS Char(10)) +' ' + elencosedi.Città As NumeroTransazione"
        sSQL = sSQL & vbCrLf & ",  P.Description "
        sSQL = sSQL & vbCrLf & ",  P.Ref_Nr "
        sSQL = sSQL & vbCrLf & ",  Valute.Descrizione "
        sSQL = sSQL & vbCrLf & ",  P.ImportoDepositi"
        sSQL = sSQL & vbCrLf & ",  P.ImportoPrelievi"
        sSQL = sSQL & vbCrLf & ",  P.DareBLoco"
        sSQL = sSQL & vbCrLf & ",  P.AvereBLoco "
        ' AmountEuro is debit minus credit, so a net debit is positive. For example, 100 - 40
        ' gives 60, and 40 - 100 gives -60.
        sSQL = sSQL & vbCrLf & ",  (P.DareBLoco-P.AvereBLoco) As AmountEuro "
        sSQL = sSQL & vbCrLf & ",  progetti.TitoloBreve"
        sSQL = sSQL & vbCrLf & ",  F.Finanziatore"
        sSQL = sSQL & vbCrLf & ",  Conti.ContoReport"
        sSQL = sSQL & vbCrLf & ",  Conti.NomeConto "
        sSQL = sSQL & vbCrLf & ",  P.Badge "
        sSQL = sSQL & vbCrLf & ",  C.Città "
        sSQL = sSQL & vbCrLf & ",  B.città as SedeAmministrativa"
        sSQL = sSQL & vbCrLf & ",  gruppicoge.idgruppi"
        sSQL = sSQL & vbCrLf & ",  P.idcontatto"
        sSQL = sSQL & vbCrLf & ",  contatti.IdTipoAnagrafica"
        sSQL = sSQL & vbCrLf & " FROM "
        sSQL = sSQL & vbCrLf & " gruppicoge INNER JOIN "
        ' elencosedi is joined three times. The unaliased join gives the transaction site, C the
        ' competence site and B the administrative site. Inside the NOT EXISTS subquery below, B
        ' names the subquery's own table instead.
        sSQL = sSQL & vbCrLf & " Partitadoppia AS P  ON  gruppicoge.IDGruppo = P.idgruppo "
        sSQL = sSQL & vbCrLf & " left JOIN progetti  ON P.idprogettorendiconto = progetti.ID "
        sSQL = sSQL & vbCrLf & " left JOIN  finanziatore  F ON progetti.idFinanziatore = F.idFinanziatore "
        sSQL = sSQL & vbCrLf & " left JOIN elencosedi ON P.IdSede = elencosedi.IdSede"
        sSQL = sSQL & vbCrLf & " left JOIN elencosedi C ON P.IdSedeCompetenza = C.IdSede"
        sSQL = sSQL & vbCrLf & " left JOIN elencosedi as B ON P.IdSedeAmm = B.IdSede "
        sSQL = sSQL & vbCrLf & " INNER JOIN valute ON P.IDvaluta = valute.id "
        sSQL = sSQL & vbCrLf & " INNER JOIN Conti ON P.IDConto =Conti.idConto "
        sSQL = sSQL & vbCrLf & " LEFT JOIN Contatti ON P.IDContatto =Contatti.IDContatto "
        ' AreeGeografiche is joined only when C_Coord is set, because only the C_Coord filter
        ' branch reads IdSedePrincipale. As an inner join it also removes rows whose
        ' administrative site has no area row.
        If Not IsNt(C_Coord) Then sSQL = sSQL & vbCrLf & "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        sSQL = sSQL & vbCrLf & " WHERE "
        sSQL = sSQL & vbCrLf & " (gruppicoge.idmacro between 1 and 6)   "
        sSQL = sSQL & vbCrLf & "  and  "
        sSQL = sSQL & vbCrLf & " P.DataTransazione Between "
        sSQL = sSQL & vbCrLf & StringaData(DataIni)
        sSQL = sSQL & vbCrLf & " And "
        sSQL = sSQL & vbCrLf & StringaData(DataFin)
        ' With Escluso, only rows flagged loco=1 are kept, whichever site filter follows.
        If Escluso Then
            sSQL = sSQL & vbCrLf & " and (P.loco=1)"
        End If
        ' Only one site filter applies, in order of precedence: C_Sede, then C_Coord, then
        ' C_Stato. When Check7 is checked, only the administrative site is matched against C_Sede.
        If Not IsNt(C_Sede) Then
            If Check7.CheckState = 1 Then
                sSQL = sSQL & vbCrLf & " and  ("
                sSQL = sSQL & vbCrLf & " P.idsedeamm= " & C_Sede
                sSQL = sSQL & vbCrLf & "   )"
            Else
                ' A row matches on its competence site unless its administrative site is 1, or it
                ' matches on its administrative site. For example, with C_Sede=5, competence 5
                ' with admin 1 is excluded, while admin 5 is included.
                If Escluso Then
                    sSQL = sSQL & vbCrLf & " and ("
                    sSQL = sSQL & vbCrLf & " (P.idsedecompetenza= " & C_Sede & " and not p.idsedeamm = 1)"
                    sSQL = sSQL & vbCrLf & "  Or  ( P.idsedeamm= " & C_Sede & ")"
                    sSQL = sSQL & vbCrLf & "   )"
                Else
                    sSQL = sSQL & vbCrLf & " and ("
                    sSQL = sSQL & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    sSQL = sSQL & vbCrLf & "   )"
                End If
            End If
        ElseIf Not IsNt(C_Coord) Then
            sSQL = sSQL & vbCrLf & " and ("
            sSQL = sSQL & vbCrLf & " P.idsedecompetenza= " & C_Coord
            sSQL = sSQL & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
            sSQL = sSQL & vbCrLf & "  Or "
            sSQL = sSQL & vbCrLf & " P.idsedeamm= " & C_Coord
            sSQL = sSQL & vbCrLf & "   )"

        ElseIf Not IsNt(C_Stato) Then
            ' SediBilAmm builds the fragment when Check7 is unchecked and Escluso is off.
            ' Otherwise SediBilSoloAmm builds it. Both receive the alias "P" and return SQL that
            ' is appended after "and".
            If Not Check7.CheckState = 1 And Not Escluso Then
                If Not IsNt(C_Stato) Then
                    StringaUtile = SediBilAmm("P", C_Stato)
                    sSQL = sSQL & vbCrLf & " and "
                    sSQL = sSQL & vbCrLf & StringaUtile
                End If
            Else
                If Not IsNt(C_Stato) Then
                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    sSQL = sSQL & vbCrLf & " and "
                    sSQL = sSQL & vbCrLf & StringaUtile
                End If
            End If
        End If


        ' A transaction is excluded as a whole, every line of it, when its number and site have
        ' any row in the NomeContabilità table posted to either closing account.
        sSQL = sSQL & vbCrLf & " and (NOT EXISTS"
        sSQL = sSQL & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sSQL = sSQL & vbCrLf & "  WHERE"
        sSQL = sSQL & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
        sSQL = sSQL & vbCrLf & " and B.idsede = P.idsede"
        sSQL = sSQL & vbCrLf & " and ("
        sSQL = sSQL & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sSQL = sSQL & vbCrLf & " or"
        sSQL = sSQL & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sSQL = sSQL & vbCrLf & " )))  "

        ' Closes the parenthesis opened after "as (" in the CREATE VIEW.
        sSQL = sSQL & vbCrLf & " )"
        On Error GoTo ErrHandler
        cn.Execute(sSQL)
        Exit Sub
' The error text is shown and execution resumes after the failing statement. If the final Execute
' fails, that leads to Exit Sub, leaving no view since it was already dropped.
ErrHandler:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Mirrors the previous routine but builds EstrazioneDettaglioStampa. It selects ids,
    ''' VAT-related joins and the exchange rate instead of descriptive names. Escluso here changes
    ''' the source table, not a top-level loco filter.
    ''' </summary>
    Sub StampaDettaglioStampaInValuta(ByVal DataIni As Date, ByVal DataFin As Date, ByVal C_Sede As Double, ByVal IsoValuta As String)
        If IsNt(DataIni) Then Exit Sub
        If IsNt(DataFin) Then Exit Sub
        If IsNt(IsoValuta) Then Exit Sub
        ' The drop failure is ignored so that a missing view does not block the CREATE below.
        On Error Resume Next
        Dim sSQL As String
        sSQL = "drop view EstrazioneDettaglioStampa "
        cn.Execute(sSQL)
        On Error GoTo ErrHandler

        sSQL = "Create view EstrazioneDettaglioStampa as ("
        sSQL = sSQL & vbCrLf & " SELECT  "
        sSQL = sSQL & vbCrLf & " P.IdGruppo"
        sSQL = sSQL & vbCrLf & ",  gruppicoge.BudgetItem "
        sSQL = sSQL & vbCrLf & ",  gruppicoge.Dettagli "
        sSQL = sSQL & vbCrLf & ",  gruppicoge.IDMacro"
        sSQL = sSQL & vbCrLf & ",  P.IDConto"
        sSQL = sSQL & vbCrLf & ",  P.idProgetto"
        sSQL = sSQL & vbCrLf & ",  P.idcontatto"
        sSQL = sSQL & vbCrLf & ",  P.idValuta"
        sSQL = sSQL & vbCrLf & ",  P.idsedecompetenza"
        sSQL = sSQL & vbCrLf & ",  P.idsedeamm"
        sSQL = sSQL & vbCrLf & ",  P.idprogettorendiconto"
        sSQL = sSQL & vbCrLf & ",  P.DataTransazione "
        sSQL = sSQL & vbCrLf & ",  P.DataFattura"
        sSQL = sSQL & vbCrLf & ",  P.DataReport "
        sSQL = sSQL & vbCrLf & ",  P.NumeroFatturaAcquisto "
        sSQL = sSQL & vbCrLf & ",  P.Description "
        sSQL = sSQL & vbCrLf & ",  P.Ref_Nr "
        sSQL = sSQL & vbCrLf & ",  P.ImportoDepositi"
        sSQL = sSQL & vbCrLf & ",  P.ImportoPrelievi"
        sSQL = sSQL & vbCrLf & ",  P.DareBLoco"
        sSQL = sSQL & vbCrLf & ",  P.AvereBLoco "
        sSQL = sSQL & vbCrLf & ",  (P.DareBLoco-P.AvereBLoco) As AmountEuro "
        sSQL = sSQL & vbCrLf & ",  P.TassoBil "
        sSQL = sSQL & vbCrLf & ",  P.IdTransazione "
        ' The IsoValuta column is the DCValute text written as a literal, with single quotes
        ' doubled so that a quote in the text cannot end the literal. The value is fixed when the
        ' view is created.
        sSQL = sSQL & vbCrLf & ", '" & Replace(DCValute.Text, "'", "''") & "'  as IsoValuta"
        sSQL = sSQL & vbCrLf & ",  P.NumeroTransazione "
        sSQL = sSQL & vbCrLf & ",  P.Idsede"
        sSQL = sSQL & vbCrLf & ",  contatti.IdTipoAnagrafica"
        sSQL = sSQL & vbCrLf & ",  contatti.NomeSocietà"
        sSQL = sSQL & vbCrLf & ",  P.Badge "
        sSQL = sSQL & vbCrLf & ",  C.Città "
        sSQL = sSQL & vbCrLf & ",  gruppicoge.idgruppi"
        sSQL = sSQL & vbCrLf & " FROM "
        sSQL = sSQL & vbCrLf & " gruppicoge INNER JOIN "
        ' With Escluso the rows come from PN_Loco instead of Partitadoppia. The same alias P keeps
        ' every later filter valid for either source.
        If Escluso Then
            sSQL = sSQL & vbCrLf & " PN_Loco AS P  ON  gruppicoge.IDGruppo = P.idgruppo "
        Else
            sSQL = sSQL & vbCrLf & " Partitadoppia AS P  ON  gruppicoge.IDGruppo = P.idgruppo "
        End If
        sSQL = sSQL & vbCrLf & " left JOIN progetti  ON P.idprogettorendiconto = progetti.ID "
        sSQL = sSQL & vbCrLf & " left JOIN  finanziatore  F ON progetti.idFinanziatore = F.idFinanziatore "
        sSQL = sSQL & vbCrLf & " left JOIN elencosedi ON P.IdSede = elencosedi.IdSede"
        sSQL = sSQL & vbCrLf & " left JOIN elencosedi C ON P.IdSedeCompetenza = C.IdSede"
        sSQL = sSQL & vbCrLf & " left JOIN elencosedi as B ON P.IdSedeAmm = B.IdSede "
        sSQL = sSQL & vbCrLf & " INNER JOIN valute ON P.IDvaluta = valute.id "
        sSQL = sSQL & vbCrLf & " INNER JOIN Conti ON P.IDConto =Conti.idConto "
        sSQL = sSQL & vbCrLf & " LEFT JOIN Contatti ON P.IDContatto =Contatti.IDContatto "
        ' These VAT treatment joins are left joins, so rows without a treatment stay. None of
        ' their columns is selected.
        sSQL = sSQL & vbCrLf & " LEFT JOIN IVATrattamento ON P.TraIva =IvaTrattamento.IdAutoNumber "
        sSQL = sSQL & vbCrLf & " LEFT JOIN IvaTipoTrattamento ON IvaTrattamento.Tipo = IvaTipoTrattamento.Tipo"
        If Not IsNt(C_Coord) Then sSQL = sSQL & vbCrLf & "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        sSQL = sSQL & vbCrLf & " WHERE "
        sSQL = sSQL & vbCrLf & " (gruppicoge.idmacro between 1 and 6)   "
        sSQL = sSQL & vbCrLf & "  and  "
        sSQL = sSQL & vbCrLf & " P.DataTransazione Between "
        sSQL = sSQL & vbCrLf & StringaData(DataIni)
        sSQL = sSQL & vbCrLf & " And "
        sSQL = sSQL & vbCrLf & StringaData(DataFin)
        ' Same precedence as the first routine: C_Sede, then C_Coord, then C_Stato.
        If Not IsNt(C_Sede) Then
            If Check7.CheckState = 1 Then
                sSQL = sSQL & vbCrLf & " and  ("
                sSQL = sSQL & vbCrLf & " P.idsedeamm= " & C_Sede
                sSQL = sSQL & vbCrLf & "   )"
            Else
                If Escluso Then
                    sSQL = sSQL & vbCrLf & " and ("
                    sSQL = sSQL & vbCrLf & " (P.idsedecompetenza= " & C_Sede & " and not p.idsedeamm = 1)"
                    sSQL = sSQL & vbCrLf & "  Or  ( P.idsedeamm= " & C_Sede & ")"
                    sSQL = sSQL & vbCrLf & "   )"
                    ' Unlike the first routine, loco=1 is added only in this Escluso branch with a
                    ' site set.
                    sSQL = sSQL & vbCrLf & " and (P.loco=1)"
                Else
                    sSQL = sSQL & vbCrLf & " and ("
                    sSQL = sSQL & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    sSQL = sSQL & vbCrLf & "   )"
                End If
            End If
        ElseIf Not IsNt(C_Coord) Then
            sSQL = sSQL & vbCrLf & " and ("
            sSQL = sSQL & vbCrLf & " P.idsedecompetenza= " & C_Coord
            sSQL = sSQL & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
            sSQL = sSQL & vbCrLf & "  Or "
            sSQL = sSQL & vbCrLf & " P.idsedeamm= " & C_Coord
            sSQL = sSQL & vbCrLf & "   )"

        ElseIf Not IsNt(C_Stato) Then
            ' The choice between SediBilAmm and SediBilSoloAmm follows the same Check7 and Escluso
            ' rule as above.
            If Not Check7.CheckState = 1 And Not Escluso Then
                If Not IsNt(C_Stato) Then
                    StringaUtile = SediBilAmm("P", C_Stato)
                    sSQL = sSQL & vbCrLf & " and "
                    sSQL = sSQL & vbCrLf & StringaUtile
                End If
            Else
                If Not IsNt(C_Stato) Then
                    StringaUtile = SediBilSoloAmm("P", C_Stato)
                    sSQL = sSQL & vbCrLf & " and "
                    sSQL = sSQL & vbCrLf & StringaUtile
                End If
            End If
        End If
        ' Drops whole transactions that have a closing-account posting at the same site, as in the
        ' first view.
        sSQL = sSQL & vbCrLf & " and (NOT EXISTS"
        sSQL = sSQL & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sSQL = sSQL & vbCrLf & "  WHERE"
        sSQL = sSQL & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
        sSQL = sSQL & vbCrLf & " and B.idsede = P.idsede"
        sSQL = sSQL & vbCrLf & " and ("
        sSQL = sSQL & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sSQL = sSQL & vbCrLf & " or"
        sSQL = sSQL & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sSQL = sSQL & vbCrLf & " )))  "

        sSQL = sSQL & vbCrLf & " )"
        On Error GoTo ErrHandler

        ' Execute creates the view. Any failure jumps to ErrHandler, which shows the message.
        cn.Execute(sSQL)
        Exit Sub
' Resume Next continues after the failing statement, which for Execute is Exit Sub.
ErrHandler:
        MsgBox(Err.Description)
        Resume Next

    End Sub

End Class
