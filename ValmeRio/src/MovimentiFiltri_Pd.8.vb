' Builds the SQL filter text for a list of accounting movements from the form's checkboxes and
' text boxes and from shared selection values such as C_Sede, C_Progetto and C_Fornitore. F_Filtra
' works in two stages. The first gathers conditions under a single "where (" and closes them with
' one parenthesis, then keeps that text in sqlTemp. The second appends clauses that each carry
' their own parentheses, checking sqlTemp to decide between " and (" and "where (". FiltraLuogo
' reads the same sqlTemp and sets NomeContabilità, the ledger table name that F_Filtra's EXISTS
' subqueries use.
Partial Friend Class MovimentiFiltri_Pd
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Check4 and Check3 together pick the Spunta filter in F_Filtra; Check3 takes precedence when
    ''' both are checked.
    ''' </summary>
    Public WithEvents Check4 As CheckBox
    Public WithEvents Check3 As CheckBox
    ''' <summary>
    ''' When checked, F_Filtra drops transactions that touch either of the two accounts returned by
    ''' Id_contoChiusuraP and Id_contoChiusuraE.
    ''' </summary>
    Public WithEvents Check1 As CheckBox
    ''' <summary>
    ''' Chooses whether C_gruppoMastro must match any row of the same transaction (checked) or only
    ''' the row's own p.idgruppo.
    ''' </summary>
    Public WithEvents CheckBox3 As CheckBox


    ''' <summary>
    ''' Returns the filter fragment, starting with a line break and "where" when any condition
    ''' applies, or an empty string when none does, and also stores it in sqlTemp. Values such as
    ''' C_Sede or C_Valuta are concatenated into the text as they stand; only the text filters
    ''' (codes, badge, search text) have their single quotes doubled.
    ''' </summary>
    Private Function F_Filtra() As String
        Dim sql As String
        Dim Sql1 As String = ""
        Dim T As Integer
        Dim TT As Integer
        If IsDBNull(Str_Filtri) Then
            Str_Filtri = ""
        End If
        sqlTemp = ""
        If CheckBox12.CheckState = CheckState.Checked Then

            ' InStr returns a 1-based position or 0, and a nonzero Integer counts as True. The
            ' first condition writes "where (", whose parenthesis is closed by the step after the
            ' first stage; each later condition only adds " and ". Every block below follows this
            ' pattern.
            T = InStr(1, Sql1, "where")
            If T Then
                Sql1 = Sql1 & vbCrLf & " and "
            Else
                Sql1 = Sql1 & vbCrLf & "  where ("
            End If

            Sql1 = Sql1 & vbCrLf & " p.idContatto > 0"


        End If


        If CheckCDir.CheckState = CheckState.Checked Then

            T = InStr(1, Sql1, "where")
            If T Then
                Sql1 = Sql1 & vbCrLf & " and "
            Else
                Sql1 = Sql1 & vbCrLf & "  where ("
            End If

            Sql1 = Sql1 & vbCrLf & " (G.CDir=1 and G.IdMacro=4)"


        End If
        If CheckInDir.CheckState = CheckState.Checked Then

            T = InStr(1, Sql1, "where")
            If T Then
                Sql1 = Sql1 & vbCrLf & " and "
            Else
                Sql1 = Sql1 & vbCrLf & "  where ("
            End If

            Sql1 = Sql1 & vbCrLf & " (G.CDir=0 and G.IdMacro=4) "


        End If
        If CheckOH.CheckState = CheckState.Checked Then
            Dim PdcOH As Double



            ' The clause becomes "( p.idGruppo = X OR EXISTS ... )". When IsNt holds for the value
            ' from F_PdcOH, it reduces to "( EXISTS ... )" on ContiForfait alone.
            PdcOH = F_PdcOH()

            T = InStr(1, Sql1, "where")
            If T Then
                Sql1 = Sql1 & vbCrLf & " and "
            Else
                Sql1 = Sql1 & vbCrLf & "  where ("
            End If


            Sql1 = Sql1 & vbCrLf & " ("
            If Not IsNt(PdcOH) Then
                Sql1 = Sql1 & vbCrLf & " p.idGruppo = " & PdcOH
                sql1 = sql1 & vbCrLf & " OR"
            End If
            sql1 = sql1 & vbCrLf & " EXISTS (SELECT idConto From ContiForfait where IdConto = P.IdConto))"


        End If

        ' The competence-site filter is written only when neither CheckBox5 nor CheckBox7 is
        ' checked.
        If CheckBox5.CheckState <> CheckState.Checked And CheckBox7.CheckState <> CheckState.Checked Then
            If Not IsNt(C_SedeComp) Then


                T = InStr(1, Sql1, "where")
                If T Then
                    Sql1 = Sql1 & vbCrLf & " and "
                Else
                    Sql1 = Sql1 & vbCrLf & "  where ("
                End If

                Sql1 = Sql1 & vbCrLf & " p.idsedecompetenza = " & C_SedeComp
            End If
        End If

        If Not IsNt(C_Valuta) Then


            T = InStr(1, Sql1, "where")
            If T Then
                Sql1 = Sql1 & vbCrLf & " and "
            Else
                Sql1 = Sql1 & vbCrLf & "  where ("
            End If


            Sql1 = Sql1 & vbCrLf & " p.idValuta = " & C_Valuta

        End If
        If Not IsNt(C_SedeAmm) Then


            T = InStr(1, Sql1, "where")
            If T Then
                Sql1 = Sql1 & vbCrLf & " and "
            Else
                Sql1 = Sql1 & vbCrLf & "  where ("
            End If


            Sql1 = Sql1 & vbCrLf & " p.idsedeamm = " & C_SedeAmm
        End If

        If Not IsNt(C_Sede) Then


            T = InStr(1, Sql1, "where")
            If T Then
                Sql1 = Sql1 & vbCrLf & " and "
            Else
                Sql1 = Sql1 & vbCrLf & "  where ("
            End If


            Sql1 = Sql1 & vbCrLf & " p.idsede = " & C_Sede
        End If
        ' A range is added only when both bounds are present and numeric; with just one bound,
        ' numerotransazione is not filtered at all. All four tests are always evaluated, because
        ' And does not short-circuit.
        If Not IsNt(N_Inizio.Text) And IsNumeric(N_Inizio.Text) And Not IsNt(N_Fine.Text) And IsNumeric(N_Fine.Text) Then


            T = InStr(1, Sql1, "where")
            If T Then
                Sql1 = Sql1 & vbCrLf & " and "
            Else
                Sql1 = Sql1 & vbCrLf & "  where ("
            End If


            Sql1 = Sql1 & vbCrLf & "  numerotransazione between " & N_Inizio.Text & " and " & N_Fine.Text

        End If


        If Not IsNt(C_Progetto) Then


            ' This block opens one extra parenthesis ("where ((" or " and ("), which the " )"
            ' written in each branch below closes.
            T = InStr(1, Sql1, "where")
            If T Then
                Sql1 = Sql1 & vbCrLf & " and ("
            Else
                Sql1 = Sql1 & vbCrLf & " where (("
            End If

            ' Example with C_Progetto = 5: with Check7 checked the text is "p.idprogettorendiconto
            ' = 5 or p.idprogetto = 5 )"; without it, just "p.idprogetto = 5 )". For 10000001,
            ' both branches compare only p.idprogettorendiconto.
            If Check7.CheckState = CheckState.Checked Then


                Sql1 = Sql1 & vbCrLf & " p.idprogettorendiconto = " & C_Progetto

                If C_Progetto <> 10000001 Then
                    Sql1 = Sql1 & vbCrLf & " or p.idprogetto = " & C_Progetto
                End If
                Sql1 = Sql1 & vbCrLf & " )"

            Else
                If C_Progetto <> 10000001 Then
                    Sql1 = Sql1 & vbCrLf & " p.idprogetto = " & C_Progetto
                Else
                    Sql1 = Sql1 & vbCrLf & "  p.idprogettorendiconto = " & C_Progetto
                End If
                Sql1 = Sql1 & vbCrLf & " )"

            End If


        End If


        ' With a CEE group set, the group, supplier, badge, account and type filters are written
        ' by this branch; the Else branch below writes its own versions, which differ in the
        ' account and type clauses.
        If Not IsNt(C_GruppoCee) Then


            T = InStr(1, Sql1, "where")
            If T Then
                Sql1 = Sql1 & vbCrLf & " and "
            Else
                Sql1 = Sql1 & vbCrLf & "  where ("
            End If


            ' CheckCee selects how ledger rows are linked to the movement. When checked, the link
            ' is by NumeroTransazione plus idsede; otherwise it is by IdTransazione alone.
            If CheckCee.CheckState = CheckState.Checked Then

                Sql1 = Sql1 & vbCrLf & " ( EXISTS"
                Sql1 = Sql1 & vbCrLf & " (SELECT Numerotransazione FROM  " & NomeContabilità & " AS BCB "
                Sql1 = Sql1 & vbCrLf & "  INNER JOIN Conti CGC on CGC.idconto = BCB.idconto"
                Sql1 = Sql1 & vbCrLf & "  WHERE"
                Sql1 = Sql1 & vbCrLf & " (BCB.NumeroTransazione = P.NumeroTransazione"
                Sql1 = Sql1 & vbCrLf & " and BCB.idsede = P.idsede)"
                Sql1 = Sql1 & vbCrLf & " and ( CGC.IdMastro = " & C_Mastro & ")"
                ' IdGruppi must start with C_idCodice, because the pattern ends in "%". Doubling
                ' single quotes keeps a quote in the code from ending the SQL string early.
                Sql1 = Sql1 & vbCrLf & " and ( CGC.IdGruppi like '" & Replace(C_idCodice, "'", "''") & "%')"
                Sql1 = Sql1 & vbCrLf & "))" & " "

            Else

                Sql1 = Sql1 & vbCrLf & " ( EXISTS"
                Sql1 = Sql1 & vbCrLf & " (SELECT BCB.IdConto FROM  " & NomeContabilità & " AS BCB "
                Sql1 = Sql1 & vbCrLf & "  INNER JOIN Conti CGC on CGC.idconto = BCB.idconto"
                Sql1 = Sql1 & vbCrLf & "  WHERE"
                Sql1 = Sql1 & vbCrLf & " (BCB.IdTransazione = P.IdTransazione)"
                Sql1 = Sql1 & vbCrLf & " and ( CGC.IdMastro = " & C_Mastro & ")"
                Sql1 = Sql1 & vbCrLf & " and ( CGC.IdGruppi like '" & Replace(C_idCodice, "'", "''") & "%')"
                Sql1 = Sql1 & vbCrLf & "))" & " "

            End If



            If Not IsNt(C_gruppoMastro) Then


                T = InStr(1, Sql1, "where")
                If T Then
                    Sql1 = Sql1 & vbCrLf & " and "
                Else
                    Sql1 = Sql1 & vbCrLf & "  where ("
                End If

                ' Checked: the transaction passes if any of its rows in NomeContabilità (same
                ' NumeroTransazione and idsede) has the group. Unchecked: only the movement's own
                ' p.idgruppo is compared.
                If CheckBox3.CheckState = CheckState.Checked Then

                    Sql1 = Sql1 & vbCrLf & " ( EXISTS"
                    Sql1 = Sql1 & vbCrLf & " (SELECT Numerotransazione FROM  " & NomeContabilità & " AS B "
                    Sql1 = Sql1 & vbCrLf & "  WHERE"
                    Sql1 = Sql1 & vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
                    Sql1 = Sql1 & vbCrLf & " and B.idsede = P.idsede)"
                    Sql1 = Sql1 & vbCrLf & " and ("

                    Sql1 = Sql1 & vbCrLf & " B.idgruppo = " & C_gruppoMastro
                    Sql1 = Sql1 & vbCrLf & "))) "

                Else
                    Sql1 = Sql1 & vbCrLf & " p.idgruppo = " & C_gruppoMastro

                End If



            End If
            ' The " (" written here is closed by the " )" after the badge step, so a badge clause
            ' joined with OR gives "(supplier OR badge)" inside the AND chain.
            If Not IsNt(C_Fornitore) Then

                T = InStr(1, Sql1, "where")
                If T Then
                    Sql1 = Sql1 & vbCrLf & " and "
                Else
                    Sql1 = Sql1 & vbCrLf & "  where ("
                End If

                Sql1 = Sql1 & vbCrLf & " ("
                ' Check6 applies the same choice as CheckBox3, but to the contact and the badge: a
                ' match on any row of the transaction, or on the movement row only.
                If Check6.CheckState = CheckState.Checked Then

                    Sql1 = Sql1 & vbCrLf & " ( EXISTS"
                    Sql1 = Sql1 & vbCrLf & " (SELECT Numerotransazione FROM  " & NomeContabilità & " AS B "
                    Sql1 = Sql1 & vbCrLf & "  WHERE"
                    Sql1 = Sql1 & vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
                    Sql1 = Sql1 & vbCrLf & " and B.idsede = P.idsede)"
                    Sql1 = Sql1 & vbCrLf & " and ("

                    Sql1 = Sql1 & vbCrLf & " B.idcontatto = " & C_Fornitore
                    Sql1 = Sql1 & vbCrLf & "))) "

                Else
                    Sql1 = Sql1 & vbCrLf & " ("
                    Sql1 = Sql1 & vbCrLf & " p.idcontatto = " & C_Fornitore
                    Sql1 = Sql1 & vbCrLf & ")"

                End If

                ' Checking CheckBox11 switches off the badge filter even when C_Badge has a value.
                If Not IsNt(C_Badge) And CheckBox11.CheckState <> CheckState.Checked Then

                    T = InStr(1, Sql1, "where")
                    If T Then
                        Sql1 = Sql1 & vbCrLf & " OR "
                    Else
                        Sql1 = Sql1 & vbCrLf & "  where ("
                    End If

                    If Check6.CheckState = CheckState.Checked Then

                        Sql1 = Sql1 & vbCrLf & " ( EXISTS"
                        Sql1 = Sql1 & vbCrLf & " (SELECT Numerotransazione FROM  " & NomeContabilità & " AS B "
                        Sql1 = Sql1 & vbCrLf & "  WHERE"
                        Sql1 = Sql1 & vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
                        Sql1 = Sql1 & vbCrLf & " and B.idsede = P.idsede)"
                        Sql1 = Sql1 & vbCrLf & " and ("

                        Sql1 = Sql1 & vbCrLf & " B.badge = '" & Replace(C_Badge, "'", "''") & "'"
                        Sql1 = Sql1 & vbCrLf & "))) "

                    Else
                        Sql1 = Sql1 & vbCrLf & " ("
                        Sql1 = Sql1 & vbCrLf & " p.badge = '" & Replace(C_Badge, "'", "''") & "'"
                        Sql1 = Sql1 & vbCrLf & ")"

                    End If


                End If
                Sql1 = Sql1 & vbCrLf & " )"
            Else
                ' With no supplier, the badge becomes a separate condition joined with AND instead
                ' of an alternative joined with OR.
                If Not IsNt(C_Badge) And CheckBox11.CheckState <> CheckState.Checked Then

                    T = InStr(1, Sql1, "where")
                    If T Then
                        Sql1 = Sql1 & vbCrLf & " AND "
                    Else
                        Sql1 = Sql1 & vbCrLf & "  where ("
                    End If

                    If Check6.CheckState = CheckState.Checked Then

                        Sql1 = Sql1 & vbCrLf & " ( EXISTS"
                        Sql1 = Sql1 & vbCrLf & " (SELECT Numerotransazione FROM  " & NomeContabilità & " AS B "
                        Sql1 = Sql1 & vbCrLf & "  WHERE"
                        Sql1 = Sql1 & vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
                        Sql1 = Sql1 & vbCrLf & " and B.idsede = P.idsede)"
                        Sql1 = Sql1 & vbCrLf & " and ("

                        Sql1 = Sql1 & vbCrLf & " B.badge = '" & Replace(C_Badge, "'", "''") & "'"
                        Sql1 = Sql1 & vbCrLf & "))) "

                    Else
                        Sql1 = Sql1 & vbCrLf & " ("
                        Sql1 = Sql1 & vbCrLf & " p.badge = '" & Replace(C_Badge, "'", "''") & "'"
                        Sql1 = Sql1 & vbCrLf & ")"

                    End If


                End If

            End If
            ' In this branch an account is filtered only when Check5 is checked. Unchecked,
            ' C_Conto has no effect, unlike the Else branch, which then compares p.idconto.
            If Not IsNt(C_Conto) Then

                If Check5.CheckState = CheckState.Checked Then

                    T = InStr(1, Sql1, "where")
                    If T Then
                        Sql1 = Sql1 & vbCrLf & " and "
                    Else
                        Sql1 = Sql1 & vbCrLf & "  where ("
                    End If

                    Sql1 = Sql1 & vbCrLf & " ( EXISTS"
                    Sql1 = Sql1 & vbCrLf & " (SELECT Numerotransazione FROM  " & NomeContabilità & " AS B "
                    Sql1 = Sql1 & vbCrLf & "  WHERE"
                    Sql1 = Sql1 & vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
                    Sql1 = Sql1 & vbCrLf & " and B.idsede = P.idsede)"
                    Sql1 = Sql1 & vbCrLf & " and ("

                    Sql1 = Sql1 & vbCrLf & " b.idconto = " & C_Conto
                    Sql1 = Sql1 & vbCrLf & "))) "

                End If

            End If
            If Not IsNt(C_tipo) Then

                ' " and " is written without checking for "where", because the CEE clause above
                ' has always written one by this point.
                sql1 = sql1 & vbCrLf & " and "

                Sql1 = Sql1 & vbCrLf & " ( EXISTS"
                ' The type is tested through CONTATTI on any row of the same transaction, not only
                ' on the movement's own contact.
                Sql1 = Sql1 & vbCrLf & " (SELECT CCC.IdTipoAnagrafica FROM  " & NomeContabilità & " AS BBB INNER JOIN CONTATTI CCC on CCC.idContatto= BBB.idcontatto"
                Sql1 = Sql1 & vbCrLf & "  WHERE"
                Sql1 = Sql1 & vbCrLf & " (BBB.NumeroTransazione = P.NumeroTransazione"
                Sql1 = Sql1 & vbCrLf & " and BBB.idsede = P.idsede)"
                Sql1 = Sql1 & vbCrLf & " and ("
                Sql1 = Sql1 & vbCrLf & "  CCC.IdTipoAnagrafica =  " & C_tipo
                Sql1 = Sql1 & vbCrLf & "))) "

            End If
        Else
            ' Same group, supplier and badge logic as the CEE branch above; only the account and
            ' type clauses differ.
            If Not IsNt(C_gruppoMastro) Then


                T = InStr(1, Sql1, "where")
                If T Then
                    Sql1 = Sql1 & vbCrLf & " and "
                Else
                    Sql1 = Sql1 & vbCrLf & "  where ("
                End If

                If CheckBox3.CheckState = CheckState.Checked Then

                    Sql1 = Sql1 & vbCrLf & " ( EXISTS"
                    Sql1 = Sql1 & vbCrLf & " (SELECT Numerotransazione FROM  " & NomeContabilità & " AS B "
                    Sql1 = Sql1 & vbCrLf & "  WHERE"
                    Sql1 = Sql1 & vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
                    Sql1 = Sql1 & vbCrLf & " and B.idsede = P.idsede)"
                    Sql1 = Sql1 & vbCrLf & " and ("

                    Sql1 = Sql1 & vbCrLf & " B.idgruppo = " & C_gruppoMastro
                    Sql1 = Sql1 & vbCrLf & "))) "

                Else
                    Sql1 = Sql1 & vbCrLf & " p.idgruppo = " & C_gruppoMastro

                End If



            End If
            If Not IsNt(C_Fornitore) Then

                T = InStr(1, Sql1, "where")
                If T Then
                    Sql1 = Sql1 & vbCrLf & " and "
                Else
                    Sql1 = Sql1 & vbCrLf & "  where ("
                End If

                Sql1 = Sql1 & vbCrLf & " ("
                If Check6.CheckState = CheckState.Checked Then

                    Sql1 = Sql1 & vbCrLf & " ( EXISTS"
                    Sql1 = Sql1 & vbCrLf & " (SELECT Numerotransazione FROM  " & NomeContabilità & " AS B "
                    Sql1 = Sql1 & vbCrLf & "  WHERE"
                    Sql1 = Sql1 & vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
                    Sql1 = Sql1 & vbCrLf & " and B.idsede = P.idsede)"
                    Sql1 = Sql1 & vbCrLf & " and ("

                    Sql1 = Sql1 & vbCrLf & " B.idcontatto = " & C_Fornitore
                    Sql1 = Sql1 & vbCrLf & "))) "

                Else
                    Sql1 = Sql1 & vbCrLf & " ("
                    Sql1 = Sql1 & vbCrLf & " p.idcontatto = " & C_Fornitore
                    Sql1 = Sql1 & vbCrLf & ")"

                End If

                If Not IsNt(C_Badge) And CheckBox11.CheckState <> CheckState.Checked Then

                    T = InStr(1, Sql1, "where")
                    If T Then
                        Sql1 = Sql1 & vbCrLf & " OR "
                    Else
                        Sql1 = Sql1 & vbCrLf & "  where ("
                    End If

                    If Check6.CheckState = CheckState.Checked Then

                        Sql1 = Sql1 & vbCrLf & " ( EXISTS"
                        Sql1 = Sql1 & vbCrLf & " (SELECT Numerotransazione FROM  " & NomeContabilità & " AS B "
                        Sql1 = Sql1 & vbCrLf & "  WHERE"
                        Sql1 = Sql1 & vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
                        Sql1 = Sql1 & vbCrLf & " and B.idsede = P.idsede)"
                        Sql1 = Sql1 & vbCrLf & " and ("

                        Sql1 = Sql1 & vbCrLf & " B.badge = '" & Replace(C_Badge, "'", "''") & "'"
                        Sql1 = Sql1 & vbCrLf & "))) "

                    Else
                        Sql1 = Sql1 & vbCrLf & " ("
                        Sql1 = Sql1 & vbCrLf & " p.badge = '" & Replace(C_Badge, "'", "''") & "'"
                        Sql1 = Sql1 & vbCrLf & ")"

                    End If


                End If
                Sql1 = Sql1 & vbCrLf & " )"
            Else
                If Not IsNt(C_Badge) And CheckBox11.CheckState <> CheckState.Checked Then

                    T = InStr(1, Sql1, "where")
                    If T Then
                        Sql1 = Sql1 & vbCrLf & " AND "
                    Else
                        Sql1 = Sql1 & vbCrLf & "  where ("
                    End If

                    If Check6.CheckState = CheckState.Checked Then

                        Sql1 = Sql1 & vbCrLf & " ( EXISTS"
                        Sql1 = Sql1 & vbCrLf & " (SELECT Numerotransazione FROM  " & NomeContabilità & " AS B "
                        Sql1 = Sql1 & vbCrLf & "  WHERE"
                        Sql1 = Sql1 & vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
                        Sql1 = Sql1 & vbCrLf & " and B.idsede = P.idsede)"
                        Sql1 = Sql1 & vbCrLf & " and ("

                        Sql1 = Sql1 & vbCrLf & " B.badge = '" & Replace(C_Badge, "'", "''") & "'"
                        Sql1 = Sql1 & vbCrLf & "))) "

                    Else
                        Sql1 = Sql1 & vbCrLf & " ("
                        Sql1 = Sql1 & vbCrLf & " p.badge = '" & Replace(C_Badge, "'", "''") & "'"
                        Sql1 = Sql1 & vbCrLf & ")"

                    End If

                End If

            End If
            If Not IsNt(C_Conto) Then

                T = InStr(1, Sql1, "where")
                If T Then
                    Sql1 = Sql1 & vbCrLf & " and "
                Else
                    Sql1 = Sql1 & vbCrLf & "  where ("
                End If


                ' Checked: the account may appear on any row of the transaction. Unchecked: only
                ' the movement's own p.idconto is compared.
                If Check5.CheckState = CheckState.Checked Then

                    Sql1 = Sql1 & vbCrLf & " ( EXISTS"
                    Sql1 = Sql1 & vbCrLf & " (SELECT Numerotransazione FROM  " & NomeContabilità & " AS B "
                    Sql1 = Sql1 & vbCrLf & "  WHERE"
                    Sql1 = Sql1 & vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
                    Sql1 = Sql1 & vbCrLf & " and B.idsede = P.idsede)"
                    Sql1 = Sql1 & vbCrLf & " and ("

                    Sql1 = Sql1 & vbCrLf & " b.idconto = " & C_Conto
                    Sql1 = Sql1 & vbCrLf & "))) "

                Else
                    Sql1 = Sql1 & vbCrLf & " p.idconto = " & C_Conto

                End If

            End If
            If Not IsNt(C_tipo) Then

                ' LCase makes this search match "where" in any letter case.
                T = InStr(1, LCase(Sql1), "where")
                If T Then
                    Sql1 = Sql1 & vbCrLf & " and "
                Else
                    Sql1 = Sql1 & vbCrLf & "  where ("
                End If

                ' The type is compared directly as CC.IdTipoAnagrafica, with no subquery, so the
                ' query receiving this text needs a CC alias.
                Sql1 = Sql1 & " CC.IdTipoAnagrafica =  " & C_tipo

            End If
        End If
        ' Check3 keeps marked rows (Spunta 1 or -1). Only when it is unchecked does Check4 keep
        ' unmarked rows (Spunta 0 or null).
        If Check3.CheckState = CheckState.Checked Then


            T = InStr(1, Sql1, "where")
            If T Then
                Sql1 = Sql1 & vbCrLf & " and "
            Else
                Sql1 = Sql1 & vbCrLf & "  where ("
            End If

            Sql1 = Sql1 & vbCrLf & " (P.Spunta = 1 or P.Spunta = -1) "

        ElseIf Check4.CheckState = CheckState.Checked Then

            T = InStr(1, Sql1, "where")
            If T Then
                Sql1 = Sql1 & vbCrLf & " and "
            Else
                Sql1 = Sql1 & vbCrLf & "  where ("
            End If

            Sql1 = Sql1 & vbCrLf & " (P.Spunta = 0 or P.Spunta is null) "

        End If


        ' Any condition above starts Sql1 with a line break plus "  where (", which is longer than
        ' 3 characters, so this test means "at least one condition". The ")" closes that opening
        ' parenthesis.
        If Len(Sql1) > 3 Then
            sql = Sql1 & ")"
        Else
            sql = ""
        End If

        ' sqlTemp keeps the first stage without its closing parenthesis. The second stage and
        ' FiltraLuogo search it for "where" to choose between "and" and "where".
        sqlTemp = Sql1

        TT = Len(sqlTemp) + 1
        Sql1 = ""
        ' From here on, Sql1 collects the second stage, and each clause balances its own
        ' parentheses.
        If Check1.CheckState = CheckState.Checked Then

            T = InStr(1, sqlTemp, "where")
            If T > 0 Then
                Sql1 = Sql1 & vbCrLf & " and "

            Else
                T = InStr(1, Sql1, "where")
                If T > 0 Then
                    Sql1 = Sql1 & vbCrLf & " and "

                Else
                    Sql1 = Sql1 & vbCrLf & "  where "
                End If

            End If

            ' The two closing-account ids are kept in shared fields and then excluded together:
            ' the transaction fails if any of its rows uses either account.
            C_ChiusuraP = Id_contoChiusuraP()
            C_ChiusuraE = Id_contoChiusuraE()

            Sql1 = Sql1 & vbCrLf & " (NOT EXISTS"

            ' This check always reads Partitadoppia, whatever table NomeContabilità names.
            Sql1 = Sql1 & vbCrLf & " (SELECT Numerotransazione FROM  Partitadoppia AS B "
            Sql1 = Sql1 & vbCrLf & "  WHERE"
            Sql1 = Sql1 & vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
            Sql1 = Sql1 & vbCrLf & " and B.idsede = P.idsede)"
            Sql1 = Sql1 & vbCrLf & " and ("
            Sql1 = Sql1 & vbCrLf & " b.idconto = " & C_ChiusuraP
            Sql1 = Sql1 & vbCrLf & " or"
            Sql1 = Sql1 & vbCrLf & " b.idconto = " & C_ChiusuraE
            Sql1 = Sql1 & vbCrLf & "))) "

        End If

        If Not IsNt(AvereRendiconto.Text) And IsNumeric(AvereRendiconto.Text) Then
            Dim a As Double
            Dim s As String

            ' Text that is not a number adds no amount test. Converting through
            ' Double and back, then swapping commas for dots, gives a SQL decimal literal: with a
            ' comma culture "12,50" becomes 12.5, then "12,5", then "12.5".
            a = AvereRendiconto.Text
            s = a
            s = Replace(s, ",", ".")
            T = InStr(1, sqlTemp, "where")
            If T > 0 Then
                Sql1 = Sql1 & vbCrLf & " and ("

            Else
                T = InStr(1, Sql1, "where")
                If T > 0 Then
                    Sql1 = Sql1 & vbCrLf & " and ("

                Else
                    Sql1 = Sql1 & vbCrLf & "  where ("
                End If

            End If
            ' The amount matches if it equals any of six columns. Example: an input of 12,50 gives
            ' "P.DareRendiconto =12.5 or ...".
            Sql1 = Sql1 &
                               "  (P.DareRendiconto =" & s & " or P.AvereRendiconto = " & s & ""

            Sql1 = Sql1 &
                               "  or P.Eurodepositi  = " & s & " or P.Europrelievi = " & s &
                                "  or P.importodepositi   = " & s & " or P.importoprelievi = " & s & "))"

        End If

        ' Free-text search. The typed text (quotes doubled) must appear in description, Ref_Nr or
        ' NrPr.
        If Not IsNt(Text1.Text) Then


            T = InStr(1, sqlTemp, "where")
            If T > 0 Then
                Sql1 = Sql1 & vbCrLf & " and ("

            Else
                T = InStr(1, Sql1, "where")
                If T > 0 Then
                    Sql1 = Sql1 & vbCrLf & " and ("

                Else
                    Sql1 = Sql1 & vbCrLf & "  where ("
                End If

            End If

            Sql1 = Sql1 & vbCrLf & "  ("

            Sql1 = Sql1 &
                        "  P.description like '%" & Replace(Text1.Text, "'", "''") & "%' "
            Sql1 = Sql1 & "  or P.Ref_Nr like '%" & Replace(Text1.Text, "'", "''") & "%'"
            Sql1 = Sql1 & "  or P.NrPr like '%" & Replace(Text1.Text, "'", "''") & "%'"

            ' Numeric text also matches the transaction number exactly. CDbl and CStr normalise
            ' it, so "0012" becomes 12, and a comma becomes a dot.
            If IsNumeric(Text1.Text) Then
                Sql1 = Sql1 &
                               "  or P.numerotransazione = " & Replace(CStr(CDbl(Text1.Text)), ",", ".")
            End If
            Sql1 = Sql1 & vbCrLf & "  ))"

        End If
        If CheckBox7.CheckState = CheckState.Checked Then

            ' FiltraLuogo's clause is appended to VariabiliComuni.sql, not to the string this
            ' function returns. The subqueries above were written with whatever NomeContabilità
            ' held before this call.
            VariabiliComuni.sql = VariabiliComuni.sql & FiltraLuogo()

        End If


        ' Introit filters run only when F_FiltraInroiti is true and Check17 or Check15 is checked.
        ' FiltraIntroiti's text is wrapped in one pair of parentheses.
        If F_FiltraInroiti Then
            If Check17.CheckState = CheckState.Checked Or Check15.CheckState = CheckState.Checked Then

                T = InStr(1, sqlTemp, "where")
                If T > 0 Then
                    Sql1 = Sql1 & vbCrLf & " and ("

                Else
                    T = InStr(1, Sql1, "where")
                    If T > 0 Then
                        Sql1 = Sql1 & vbCrLf & " and ("

                    Else
                        Sql1 = Sql1 & vbCrLf & "  where ("
                    End If

                End If
                Sql1 = Sql1 & FiltraIntroiti()

                Sql1 = Sql1 & vbCrLf & " ) "

            End If
        End If

        ' FiltraValuDisp's text is wrapped in parentheses the same way.
        If CheckVD.CheckState = CheckState.Checked Then

            T = InStr(1, sqlTemp, "where")
            If T > 0 Then
                Sql1 = Sql1 & vbCrLf & " and ("

            Else
                T = InStr(1, Sql1, "where")
                If T > 0 Then
                    Sql1 = Sql1 & vbCrLf & " and ("

                Else
                    Sql1 = Sql1 & vbCrLf & "  where ("
                End If

            End If
            Sql1 = Sql1 & FiltraValuDisp()

            Sql1 = Sql1 & vbCrLf & " ) "

        End If
        ' Joins the closed first stage with the second stage. If the first stage was empty, sql
        ' starts from "", so a second-stage clause has already written its own "where".
        sql = sql & Sql1

        ' sqlTemp now holds the full result, replacing the partial text used during the second
        ' stage.
        sqlTemp = sql

        Return sql
    End Function

    ''' <summary>
    ''' Sets NomeContabilità from the first checked of CheckBox5, CheckBox6 and CheckBox7. For
    ''' CheckBox7 it also returns a location clause; otherwise it returns only a line break.
    ''' </summary>
    Private Function FiltraLuogo() As String
        Dim sql As String
        Dim T As Integer
        sql = vbCrLf

        If CheckBox5.CheckState = CheckState.Checked Then

            NomeContabilità = "PN_Loco"
        ElseIf CheckBox6.CheckState = CheckState.Checked Then
            NomeContabilità = "PN_HQ"

        ElseIf CheckBox7.CheckState = CheckState.Checked Then
            NomeContabilità = "Partitadoppia"
            ' Reads the sqlTemp set during F_Filtra's first stage to decide between " and " and "
            ' where ".
            T = InStr(1, sqlTemp, "where")
            If T Then
                sql = sql & vbCrLf & " and "
            Else
                sql = sql & vbCrLf & " where "

            End If

            ' Keeps a transaction when one of its rows uses an account whose IdGruppi and IdMastro
            ' are in BilancioMix, and no row's account is in TabellaContiSpesoSede, BilancioLoco
            ' or BilancioHQ.
            sql = sql & vbCrLf & " ( "
            sql = sql & vbCrLf & "  EXISTS"
            sql = sql & vbCrLf & "    (SELECT BB.NumeroTransazione"
            sql = sql & vbCrLf & "        FROM   partitadoppia AS BB "
            sql = sql & vbCrLf & "        INNER JOIN conti AS COT ON COT.IdConto = BB.IDConto"
            sql = sql & vbCrLf & "        WHERE (BB.NumeroTransazione = P.NumeroTransazione) AND (BB.IdSede = P.IdSede) "
            sql = sql & vbCrLf & "    AND EXISTS"
            sql = sql & vbCrLf & "        (SELECT IdGruppi"
            sql = sql & vbCrLf & "        FROM BilancioMix "
            sql = sql & vbCrLf & "        WHERE (IdGruppi = COT.idgruppi) AND (IdMastro = COT.IdMastro))"
            sql = sql & vbCrLf & "     "
            ' This NOT EXISTS sits inside the BilancioMix subquery, but it is tied to P by
            ' transaction and site, so it excludes the whole transaction.
            sql = sql & vbCrLf & " AND NOT EXISTS"
            sql = sql & vbCrLf & "    (SELECT BB4.NumeroTransazione"
            sql = sql & vbCrLf & "        FROM   partitadoppia AS BB4 "
            sql = sql & vbCrLf & "        INNER JOIN TabellaContiSpesoSede AS COT1 ON COT1.IdConto = BB4.IDConto"
            sql = sql & vbCrLf & "        WHERE (BB4.NumeroTransazione = P.NumeroTransazione) AND (BB4.IdSede = P.IdSede) )"
            sql = sql & vbCrLf & " ) "
            ' The BilancioLoco and BilancioHQ exclusions are at the top level of the group opened
            ' above, joined with AND.
            sql = sql & vbCrLf & "  AND NOT  EXISTS "
            sql = sql & vbCrLf & "        (SELECT BB5.NumeroTransazione"
            sql = sql & vbCrLf & "        FROM   partitadoppia AS BB5 "
            sql = sql & vbCrLf & "        INNER JOIN conti AS COT5 ON COT5.IdConto = BB5.IDConto"
            sql = sql & vbCrLf & "        WHERE (BB5.NumeroTransazione = P.NumeroTransazione) AND (BB5.IdSede = P.IdSede) "
            sql = sql & vbCrLf & "        AND EXISTS  (SELECT IdGruppi"
            sql = sql & vbCrLf & "                    FROM BilancioLoco "
            sql = sql & vbCrLf & "                    WHERE (IdGruppi = COT5.idgruppi) AND (IdMastro = COT5.IdMastro)))  "
            sql = sql & vbCrLf & "  AND NOT  EXISTS "
            sql = sql & vbCrLf & "        (SELECT BB6.NumeroTransazione"
            sql = sql & vbCrLf & "        FROM   partitadoppia AS BB6 "
            sql = sql & vbCrLf & "        INNER JOIN conti AS COT6 ON COT6.IdConto = BB6.IDConto"
            sql = sql & vbCrLf & "        WHERE (BB6.NumeroTransazione = P.NumeroTransazione) AND (BB6.IdSede = P.IdSede) "
            sql = sql & vbCrLf & "        AND EXISTS  (SELECT IdGruppi"
            sql = sql & vbCrLf & "                    FROM BilancioHQ "
            sql = sql & vbCrLf & "                    WHERE (IdGruppi = COT6.idgruppi) AND (IdMastro = COT6.IdMastro)))  "
            ' Closes the parenthesis opened before the first EXISTS, so the clause can follow "
            ' and " safely.
            sql = sql & vbCrLf & ")  "
        End If
        Return sql
    End Function
End Class
