' Builds the balance-sheet classification rows for the state in Id_Stato. CaricaUe reads each
' distinct pairing of balance order, reclassification code and optional account group. For each
' pairing it has no row for, it inserts a ClassificazioneBilancio_Stati row, splitting the code
' into up to five dot-separated levels, each with a description. A second pass then links every
' inserted row that has a group to a ClassificazioneBilancio_StatiConti row. Both passes share the
' module-level recordsets rrcd0, rrcd1 and rrcd2, the connection cn and the sql string, so the
' first loop's inserts must finish before the second pass reads them back.
Partial Module GestioneBilanci


    ''' <summary>
    ''' Adds rows only: an existing Stati row with the same type, state, macro and code is left
    ''' unchanged, so a repeated call for the same state inserts nothing new in the first pass.
    ''' </summary>
    Public Sub CaricaUe()

        Dim indice As Integer
        ' Nothing is read or written when IsNothing.IsNt reports the state as empty.
        If IsNothing.IsNt(Id_Stato) Then Exit Sub

        ' Grouping by every selected column makes each combination appear once; the left join
        ' keeps reclassification codes with no matching account group, leaving the gruppicoge
        ' columns null.
        sql = "SELECT "
        sql = sql & vbCrLf & " TOP 100 PERCENT "
        sql = sql & vbCrLf & " OrdineBilancio.Ordine, "
        sql = sql & vbCrLf & " OrdineBilancio.IDMacro,"
        sql = sql & vbCrLf & " OrdineBilancio.Natura, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.IdCodice, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.Conto, "
        sql = sql & vbCrLf & " gruppicoge.idgruppo , "
        sql = sql & vbCrLf & " gruppicoge.Gruppi, "
        sql = sql & vbCrLf & " gruppicoge.Sottogruppi,"
        sql = sql & vbCrLf & " gruppicoge.Dettagli , "
        sql = sql & vbCrLf & " gruppicoge.BudgetItem"
        sql = sql & vbCrLf & " FROM     "
        sql = sql & vbCrLf & " OrdineBilancio "
        sql = sql & vbCrLf & " INNER JOIN"
        sql = sql & vbCrLf & " GruppiCogeRiclCee "
        sql = sql & vbCrLf & " ON OrdineBilancio.IDMacro = GruppiCogeRiclCee.IDMacro "
        sql = sql & vbCrLf & " LEFT OUTER JOIN"
        sql = sql & vbCrLf & " gruppicoge "
        sql = sql & vbCrLf & " ON GruppiCogeRiclCee.IdCodice = gruppicoge.IdGruppi "
        sql = sql & vbCrLf & " AND"
        sql = sql & vbCrLf & " GruppiCogeRiclCee.IDMacroContiCoge = gruppicoge.idMacro"
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " OrdineBilancio.Ordine, "
        sql = sql & vbCrLf & " OrdineBilancio.IDMacro, "
        sql = sql & vbCrLf & " OrdineBilancio.Natura, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.IdCodice, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.Conto,"
        sql = sql & vbCrLf & " gruppicoge.idgruppo , "
        sql = sql & vbCrLf & " gruppicoge.Gruppi , "
        sql = sql & vbCrLf & " gruppicoge.Sottogruppi, "
        sql = sql & vbCrLf & " gruppicoge.Dettagli, "
        sql = sql & vbCrLf & " gruppicoge.BudgetItem"
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " OrdineBilancio.IDMacro, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.IdCodice, "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.Conto, "
        sql = sql & vbCrLf & " gruppicoge.Gruppi, "
        sql = sql & vbCrLf & " gruppicoge.Sottogruppi"


        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        rrcd2.Open("ClassificazioneBilancio_StatiConti", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        While Not rrcd0.EOF

            ' Looks up the Stati row for this type, state, macro and code; single quotes in the
            ' code are doubled so the text literal stays intact.
            sql = "SELECT   * from ClassificazioneBilancio_Stati  "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " Idtipo = " & rrcd0.Fields("ordine").Value
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " IdStato = " & Id_Stato
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " idMacro =" & rrcd0.Fields("IdMacro").Value
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " IdGruppi = '" & Replace(rrcd0.Fields("IdCodice").Value & "", "'", "''") & "'"

            rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd1.EOF Then
                ' From the first insert onward any runtime error jumps to errore, whose Resume
                ' Next continues with the statement after the failing one; the handler stays
                ' active for the rest of the procedure, second pass included.
                On Error GoTo errore
                rrcd1.AddNew()
                rrcd1.Fields("IdStato").Value = Id_Stato

                rrcd1.Fields("idTipo").Value = rrcd0.Fields("ordine").Value

                ' x i dati di default
                If Not IsNothing.IsNt(rrcd1.Fields("idTipo").Value) Then

                    ' Type 1 is labelled Patrimoniale; every other type, such as 2, gets
                    ' Economico.
                    If rrcd1.Fields("idTipo").Value = 1 Then
                        rrcd1.Fields("DescrizioneTipo").Value = "Patrimoniale"
                    Else
                        rrcd1.Fields("DescrizioneTipo").Value = "Economico"

                    End If

                End If

                rrcd1.Fields("IdGruppi").Value = rrcd0.Fields("IdCodice").Value

                rrcd1.Fields("IdMacro").Value = rrcd0.Fields("IdMacro").Value
                rrcd1.Fields("Quadro").Value = rrcd0.Fields("Natura").Value
                i = 0
                Dim appoggio As String

                appoggio = rrcd0.Fields("IdCodice").Value
                Dim posizioni As Integer

                posizioni = 0

                ' A trailing dot is added so the last segment is closed by a dot like the others:
                ' code A.I.2.a becomes A.I.2.a. with dots at positions 2, 4, 6 and 8.
                If Right(rrcd0.Fields("IdCodice").Value, 1) <> "." Then
                    appoggio = rrcd0.Fields("IdCodice").Value & "."

                End If
                If Not IsNothing.IsNt(InStr(1, appoggio, ".")) Then
                    ' indice, D, F, G and l hold successive dot positions, and posizioni counts
                    ' how many levels the code has.
                    posizioni = 1
                    indice = InStr(1, appoggio, ".")
                End If
                Dim D As Integer

                If Not IsNothing.IsNt(InStr(indice + 1, appoggio, ".")) Then
                    posizioni = 2

                    D = InStr(indice + 1, appoggio, ".")

                Else

                    D = Len(appoggio)

                End If


                Dim F As Integer

                ' F is the third dot when one exists, otherwise the full length. Level 3 therefore
                ' takes the text between the second and third dots: "A.I.2.a" gives "2".
                If Len(appoggio) > D Then
                    posizioni = 3
                    F = InStr(D + 1, appoggio, ".")
                Else
                    F = Len(appoggio)
                End If


                Dim G As Integer
                ' G and l fall back to the full length. InStr starting past the end of the string
                ' returns 0.
                If Not IsNothing.IsNt(InStr(F + 1, appoggio, ".")) Then
                    posizioni = 4


                    G = InStr(F + 1, appoggio, ".")
                Else
                    G = Len(appoggio)

                End If
                Dim l As Integer
                If Not IsNothing.IsNt(InStr(G + 1, appoggio, ".")) Then
                    posizioni = 5
                    l = InStr(G + 1, appoggio, ".")

                Else

                    l = Len(appoggio)

                End If


                ' Level 1 is the text before the first dot, taken from the unmodified code: A for
                ' A.I.2.a.
                rrcd1.Fields("Posizione1").Value = Left(rrcd0.Fields("IdCodice").Value, indice - 1)
                If Not IsNothing.IsNt(rrcd0.Fields("gruppi").Value) Then
                    ' Each description level falls back to the level above when its group column
                    ' is null; level 1 falls back to the reclassification account text instead.
                    rrcd1.Fields("descrizione1").Value = Controlla_stringa(rrcd0.Fields("gruppi").Value)

                Else
                    rrcd1.Fields("descrizione1").Value = Controlla_stringa(rrcd0.Fields("conto").Value)


                End If

                If posizioni > 1 Then
                    ' Text between the first and second dots: for A.I.2.a., Mid(appoggio, 3, 4 - 2
                    ' - 1) gives I.
                    rrcd1.Fields("Posizione2").Value = Mid(appoggio, indice + 1, D - indice - 1)

                End If
                If Not IsNothing.IsNt(rrcd0.Fields("sottogruppi").Value) Then
                    rrcd1.Fields("descrizione2").Value = Controlla_stringa(rrcd0.Fields("sottogruppi").Value)

                Else
                    rrcd1.Fields("descrizione2").Value = Controlla_stringa(rrcd1.Fields("descrizione1").Value)

                End If

                If posizioni > 2 Then
                    rrcd1.Fields("Posizione3").Value = Mid(appoggio, D + 1, F - D - 1)

                End If
                If Not IsNothing.IsNt(rrcd0.Fields("dettagli").Value) Then
                    rrcd1.Fields("descrizione3").Value = Controlla_stringa(rrcd0.Fields("dettagli").Value)

                Else
                    ' Level 3 copies level 2 as stored, without passing it through
                    ' Controlla_stringa again.
                    rrcd1.Fields("descrizione3").Value = rrcd1.Fields("descrizione2").Value
                End If

                ' descrizione ends as the deepest description filled; it is reassigned below as
                ' further levels are set.
                rrcd1.Fields("descrizione").Value = rrcd1.Fields("descrizione3").Value
                If posizioni > 3 Then
                    ' For A.I.2.a., Mid(appoggio, 7, 8 - 6 - 1) gives a.
                    rrcd1.Fields("Posizione4").Value = Mid(appoggio, F + 1, G - F - 1)

                End If
                ' When a fourth level exists, its description reuses the dettagli text; otherwise
                ' it copies level 3.
                If Not IsNothing.IsNt(rrcd1.Fields("Posizione4").Value) Then
                    rrcd1.Fields("descrizione4").Value = Controlla_stringa(rrcd0.Fields("dettagli").Value)
                    rrcd1.Fields("descrizione").Value = rrcd1.Fields("descrizione4").Value
                Else
                    rrcd1.Fields("descrizione4").Value = rrcd1.Fields("descrizione3").Value
                    rrcd1.Fields("descrizione").Value = rrcd1.Fields("descrizione4").Value
                End If
                If posizioni > 4 Then
                    ' A fifth level needs five segments, as in A.I.2.a.1; descrizione then takes
                    ' the record's descrizione5 field.
                    rrcd1.Fields("Posizione5").Value = Mid(appoggio, G + 1, l - G - 1)

                    rrcd1.Fields("descrizione").Value = rrcd1.Fields("descrizione5").Value

                End If
                rrcd1.Fields("IdGruppi").Value = rrcd0.Fields("IdCodice").Value

                ' IdGruppo comes from the left-joined group and is null when no group matched;
                ' only rows with a value take part in the second pass.
                rrcd1.Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value



                ' Update writes the new row; rows that were found in the lookup are never touched
                ' here.
                rrcd1.Update()

            End If


            ' rrcd1 is closed on every iteration so it can be reopened with the next lookup query.
            rrcd1.Close()
            rrcd0.MoveNext()

        End While

        Close_rrcd()


        ' poi prendi le non vuote

        ' correzzione 
        sql = "SELECT   * from ClassificazioneBilancio_Stati  "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " IdStato = " & Id_Stato
        sql = sql & vbCrLf & " and not "
        sql = sql & vbCrLf & " Idgruppo is null"

        ' Second pass: reads back every Stati row of this state that carries a group, including
        ' rows inserted by earlier calls.
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        While Not rrcd1.EOF

            With rrcd2
                ' The StatiConti lookup filters by group only, not by state, so rows sharing a
                ' group reach the same record; its idcollega is overwritten each time and ends
                ' with the IdAutonumber of the last Stati row read for that group.
                sql = " select * from ClassificazioneBilancio_StatiConti where idgruppo = " & rrcd1.Fields("IdGruppo").Value
                .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If .EOF Then

                    ' A missing group record is created; an existing one is updated in place by
                    ' the same assignments.
                    .AddNew()
                End If
                .Fields("IdGruppo").Value = rrcd1.Fields("IdGruppo").Value
                .Fields("idcollega").Value = rrcd1.Fields("IdAutonumber").Value

                .Update()
                .Close()


            End With


            rrcd1.MoveNext()

        End While

        Close_rrcd()


        ' Exit Sub keeps the normal path from falling into the error handler.
        Exit Sub
errore:
        Resume Next

    End Sub

End Module
