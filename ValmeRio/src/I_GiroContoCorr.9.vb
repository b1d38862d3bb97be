' Writes the credit side of a transaction into the ledger tables, using form fields and form-level
' variables shared by both methods. AggLgg_Credito upserts two rows in partitadoppia for the
' current transaction number and site. The first is on the credit account with the amount as
' prelievi, and the second is a mirror row on the transitory accounts under C_ContoAppoggio with
' the amount as depositi, after which the schedules are refreshed. Salva_RigaCredito upserts one
' row in a per-machine staging table holding the same credit account, its counterpart account and
' offices. Both expect Sede_Passaggio, C_Valuta, C_progetto_Credito and the office variables to be
' set beforehand.
Partial Friend Class I_GiroContoCorr
    Inherits System.Windows.Forms.Form

    Private Sub AggLgg_Credito()

        Dim m
        ' The competence office is taken from the project only when a project id above 10000001 is
        ' set; otherwise the current C_SedeCompetenzaCredito is kept and used later as the
        ' fallback.
        If Not IsNothing.IsNt(C_progetto_Credito) And C_progetto_Credito > 10000001 Then
            C_SedeCompetenzaCredito = Sede_progetto(C_progetto_Credito)
        End If

        ' ADESSO GESTISCO LA RIGA DOPPIA 
        '************* riga di CREDITO
        sql = "select * from partitadoppia"
        ' Matches the rows of this transaction and site that are not on either transitory account,
        ' so the credit row is edited in place when it exists and added otherwise. If several rows
        ' match, only the first one positioned by the recordset is rewritten.
        sql = sql & vbCrLf & " WHERE  not "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " idconto = " & F_IdContoTransitorio()
        sql = sql & vbCrLf & " or "
        sql = sql & vbCrLf & " idconto = " & F_IdContoTransitorioE()
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " and  "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " numerotransazione=" & Val(Numerotransazione_C.Text)

        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " and  "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " idsede=" & Sede_Passaggio
        sql = sql & vbCrLf & " )"

        rrcd4.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd4.EOF = True Then

            rrcd4.AddNew()

        End If

        rrcd4!DataTransazione = Iddate.Text
        rrcd4!DataFattura = Iddate.Text
        rrcd4!DataReport = Iddate.Text
        rrcd4!Description = Descrizione.Text
        rrcd4!Ref_Nr = ""

        rrcd4!idconto = C_ContoCredito

        ' Group and project are not taken from the form but derived from the account just
        ' assigned, so they must be set after idconto.
        rrcd4!IdGruppo = Conto_Collegato(rrcd4!idconto)
        rrcd4!idprogetto = Progetto_Collegato(rrcd4!idconto)
        rrcd4!IdValuta = C_Valuta
        rrcd4!definito = 0
        If Check3.CheckState = CheckState.Checked Then rrcd4!definito = True

        rrcd4!idContatto = 0
        If Not IsNothing.IsNt(C_ContattoCredito) Then rrcd4!idContatto = C_ContattoCredito

        ' For badge accounts the badge number replaces the contact, so the contact set just above
        ' is reset to 0.
        If F_UsaBadge(rrcd4!idconto) = True Then
            rrcd4!Badge = N_BadgeCredito
            rrcd4!idContatto = 0
        End If

        rrcd4!Spunta = False
        rrcd4!Correzione = False
        rrcd4!idpagamento = 0

        ' All four amount fields are zeroed first, so a reused row keeps nothing from an earlier
        ' save.
        rrcd4!importoprelievi = 0
        rrcd4!europrelievi = 0
        rrcd4!importodepositi = 0
        rrcd4!eurodepositi = 0


        ' On the credit row the amount goes into the prelievi fields. When the currency is 1001,
        ' the euro value fills both fields.
        If C_Valuta <> 1001 Then
            rrcd4!importoprelievi = V_Valuta.Text
            rrcd4!europrelievi = V_Euro.Text
        Else
            rrcd4!importoprelievi = V_Euro.Text
            rrcd4!europrelievi = V_Euro.Text

        End If

        ' Moves a negative amount to the opposite side as a positive one. The depositi check runs
        ' first, and for this row only prelievi is filled. Example: V_Euro = -50 gives
        ' importoprelievi -50, then the check below sets importodepositi 50 and importoprelievi 0.
        If rrcd4!importodepositi < 0 Then
            rrcd4!importoprelievi = rrcd4!importodepositi * -1
            rrcd4!importodepositi = 0
        End If

        If rrcd4!importoprelievi < 0 Then
            rrcd4!importodepositi = rrcd4!importoprelievi * -1
            rrcd4!importoprelievi = 0
        End If

        If rrcd4!eurodepositi < 0 Then
            rrcd4!europrelievi = rrcd4!eurodepositi * -1
            rrcd4!eurodepositi = 0
        End If

        If rrcd4!europrelievi < 0 Then
            rrcd4!eurodepositi = rrcd4!europrelievi * -1
            rrcd4!europrelievi = 0
        End If

        rrcd4!idsede = Sede_Passaggio

        rrcd4!numerotransazione = Numerotransazione_C.Text
        rrcd4!idProgettoRendiconto = C_progetto_Credito
        ' Uses the same threshold as the check at the top of the procedure, so a project id of
        ' 10000001 or below falls back to C_SedeCompetenzaCredito.
        If rrcd4!idProgettoRendiconto > 10000001 Then
            rrcd4!idsedecompetenza = F_SedeProgetto(rrcd4!idProgettoRendiconto)
        Else

            rrcd4!idsedecompetenza = C_SedeCompetenzaCredito
        End If

        ' If no admin office is set, it defaults to the competence office. The shared variable is
        ' changed, so the counterpart row and Salva_RigaCredito see the same value.
        If IsNothing.IsNt(C_SedeAmmCredito) Then C_SedeAmmCredito = C_SedeCompetenzaCredito

        rrcd4!idsedeamm = C_SedeAmmCredito

        ' For currency 1001 the importo fields are copied from the euro fields after sign
        ' handling, so both pairs end up identical.
        If rrcd4!IdValuta = 1001 Then
            rrcd4!importodepositi = rrcd4!eurodepositi
            rrcd4!importoprelievi = rrcd4!europrelievi

        End If
        ' If the Update of the credit row fails, the error is shown and the procedure stops before
        ' the counterpart row and the schedule update.
        On Error Resume Next
        rrcd4.Update()
        If Err.Number <> 0 Then
            MsgBox(Err.Description)
            rrcd4.CancelUpdate()
            Close_rrcd()
            Exit Sub
        End If

        Close_rrcd()

        'Creo riga di credito non in risorse della cassa 
        sql = "select * from partitadoppia"
        ' Unlike the first query, this one keeps only the rows on the transitory accounts, which
        ' makes it find or create the counterpart row of the same transaction and site.
        sql = sql & vbCrLf & " WHERE   "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " idconto = " & F_IdContoTransitorio()
        sql = sql & vbCrLf & " or "
        sql = sql & vbCrLf & " idconto = " & F_IdContoTransitorioE()
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " and  "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " numerotransazione=" & Val(Numerotransazione_C.Text)


        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " and  "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " idsede=" & Sede_Passaggio
        sql = sql & vbCrLf & " )"

        rrcd4.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd4.EOF = True Then

            rrcd4.AddNew()

        End If

        rrcd4!DataTransazione = Iddate.Text
        rrcd4!DataFattura = Iddate.Text
        rrcd4!DataReport = Iddate.Text
        rrcd4!Description = Descrizione.Text
        rrcd4!Ref_Nr = ""
        ' The counterpart row posts on C_ContoAppoggio with no contact, whatever contact the
        ' credit row had.
        rrcd4!idconto = C_ContoAppoggio

        rrcd4!IdGruppo = Conto_Collegato(rrcd4!idconto)
        rrcd4!idprogetto = Progetto_Collegato(rrcd4!idconto)
        rrcd4!idContatto = 0
        rrcd4!IdValuta = C_Valuta
        rrcd4!definito = 0
        If Check3.CheckState = CheckState.Checked Then rrcd4!definito = True
        rrcd4!Spunta = False
        rrcd4!Correzione = False
        rrcd4!idpagamento = 0

        rrcd4!importoprelievi = 0
        rrcd4!europrelievi = 0
        rrcd4!importodepositi = 0
        rrcd4!eurodepositi = 0
        ' This row places the amount in depositi, the reverse of the credit row, so the two rows
        ' carry the same value on opposite sides.
        If C_Valuta <> 1001 Then
            rrcd4!importodepositi = V_Valuta.Text
            rrcd4!eurodepositi = V_Euro.Text
        Else
            rrcd4!importodepositi = V_Euro.Text
            rrcd4!eurodepositi = V_Euro.Text

        End If

        ' Same sign normalisation as the credit row. Here the depositi check fires on a negative
        ' input. Example: V_Euro = -50 gives importoprelievi 50 and importodepositi 0.
        If rrcd4!importodepositi < 0 Then
            rrcd4!importoprelievi = rrcd4!importodepositi * -1
            rrcd4!importodepositi = 0
        End If


        If rrcd4!importoprelievi < 0 Then
            rrcd4!importodepositi = rrcd4!importoprelievi * -1
            rrcd4!importoprelievi = 0
        End If

        If rrcd4!eurodepositi < 0 Then
            rrcd4!europrelievi = rrcd4!eurodepositi * -1
            rrcd4!eurodepositi = 0
        End If

        If rrcd4!europrelievi < 0 Then
            rrcd4!eurodepositi = rrcd4!europrelievi * -1
            rrcd4!europrelievi = 0
        End If

        rrcd4!idsede = Sede_Passaggio

        rrcd4!numerotransazione = Numerotransazione_C.Text
        rrcd4!idProgettoRendiconto = C_progetto_Credito
        If rrcd4!idProgettoRendiconto > 10000001 Then
            rrcd4!idsedecompetenza = F_SedeProgetto(rrcd4!idProgettoRendiconto)
        Else

            rrcd4!idsedecompetenza = C_SedeCompetenzaCredito
        End If

        rrcd4!idsedeamm = C_SedeAmmCredito

        ' The badge is written when the counterpart account uses badges. The contact needs no
        ' reset because it is already 0 here.
        If F_UsaBadge(rrcd4!idconto) = True Then
            rrcd4!Badge = N_BadgeCredito

        End If
        If rrcd4!IdValuta = 1001 Then
            rrcd4!importodepositi = rrcd4!eurodepositi
            rrcd4!importoprelievi = rrcd4!europrelievi

        End If
        rrcd4.Update()

        rrcd4.Close()


        ' The schedules are refreshed only after both rows have been written. Here the transaction
        ' number goes through CDbl, while the queries use Val.
        AggiornaScadenziari(CDbl(Numerotransazione_C.Text), Sede_Passaggio, False)
        Exit Sub
errgestione:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    Private Sub Salva_RigaCredito()

        ' Without a transaction number nothing is saved.
        If IsNothing.IsNt(Numerotransazione_C.Text) Then Exit Sub

        ' With no site set, the global site is used, and the shared variable keeps it for later
        ' calls.
        If IsNothing.IsNt(Sede_Passaggio) Then Sede_Passaggio = Id_SedeGlobale
        ' Each machine writes to its own staging table, whose name is built from NomePc.
        NomeTabella = "InserimentoProgetto" & Controlla_stringa(NomePc)
        ' Upsert keyed on transaction number and site. The key fields are written only when a new
        ' row is added.
        sql = "select * from " & NomeTabella & " where numerotransazione  = " & Val(Numerotransazione_C.Text) & " and idsede = " & Sede_Passaggio
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        With rrcd1
            If rrcd1.EOF = True Then

                rrcd1.AddNew()
                rrcd1!numerotransazione = Numerotransazione_C.Text
                rrcd1!idsede = Sede_Passaggio

            End If

            ' This row takes the admin office of the credit side.
            rrcd1!idsedeamm = C_SedeAmmCredito
            rrcd1!NumeroTransazioneTemp = ""
            rrcd1!DataTransazione = Iddate.Text
            rrcd1!DataFattura = Iddate.Text
            rrcd1!DataReport = Iddate.Text

            rrcd1!idconto = C_ContoCredito
            rrcd1!idContatto = 0
            rrcd1!Description = Descrizione.Text
            rrcd1!IdValuta = C_Valuta

            rrcd1!importodepositi = V_Valuta.Text
            rrcd1!eurodepositi = V_Euro.Text
            rrcd1!importoprelievi = 0
            rrcd1!europrelievi = 0

            ' If either amount is negative, both are negated into prelievi and depositi is
            ' cleared. Example: V_Valuta = -20 and V_Euro = -18 give importoprelievi 20,
            ' europrelievi 18 and zero depositi.
            If rrcd1!importodepositi < 0 Or rrcd1!eurodepositi < 0 Then
                rrcd1!importoprelievi = rrcd1!importodepositi * (-1)
                rrcd1!europrelievi = rrcd1!eurodepositi * (-1)
                rrcd1!importodepositi = 0
                rrcd1!eurodepositi = 0
            End If
            rrcd1!Ref_Nr = ""
            rrcd1!idprogetto = C_progetto_Credito

            rrcd1!Spunta = 0
            rrcd1!Correzione = 0
            rrcd1!definito = 0
            If Check3.CheckState = CheckState.Checked Then rrcd1!definito = True
            rrcd1!idsede = Sede_Passaggio
            rrcd1!idprogettoadmin = 0
            rrcd1!idProgettoRendiconto = C_progetto_Credito
            ' Records the counterpart account that AggLgg_Credito uses for the mirror row.
            rrcd1!idcontocp = C_ContoAppoggio
            rrcd1!IdGruppo = Conto_Collegato(rrcd1!idconto)
            rrcd1!IDContattoCp = 0

            ' The competence office is taken straight from the variable here, without the project
            ' lookup that AggLgg_Credito performs.
            rrcd1!idsedecompetenza = C_SedeCompetenzaCredito
            .Update()
            .Close()
        End With

    End Sub

End Class
