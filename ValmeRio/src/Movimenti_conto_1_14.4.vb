' Moves the transactions ticked in DataGrid1 onto a new account and group, and carries that change
' across the related tables. For each selected row, Salvataggio rewrites partitadoppia and then
' the bustetesta/bustedettaglio, percipientitesta and acquisti records that share the row's
' transaction number and sede. It can also apply a new contact, administrative sede, competence
' sede and reporting project. It then calls CorreggiTabelle, P_AggiornaLoco and P_AggiornaNrPr and
' drops the row from the per-computer TempMov table. Targets come from shared fields such as
' Id_Conto_Nuovo, Id_Gruppo_Nuovo, C_Progetto and N_Badge, which must be set before the call,
' while the previous account is read from Id_conto.
Imports ADODB
Partial Friend Class Movimenti_conto_1_14
    Inherits Form


    Private Sub Salvataggio()
        ' Both the target account and the target group are required; if IsNt is true for either
        ' one, nothing at all is written.
        If IsNt(Id_Conto_Nuovo) Then Exit Sub
        If IsNt(Id_Gruppo_Nuovo) Then Exit Sub

        ' One recordset object is created here and reused for both the bustetesta and the acquisti
        ' queries. Assigning it to rr and later setting rr to Nothing only drops the local
        ' reference, so rs_Busta stays available to be reopened.
        Dim rs_Busta As Recordset
        rs_Busta = New Recordset
        ' From here on, any runtime error jumps to Rif, which shows the message, saves the failing
        ' SQL and resumes at the following statement. A failed update is therefore skipped, and
        ' the remaining statements and rows still run.
        On Error GoTo Rif
        If IsNt(C_Progetto) = False Then

            ' For a project number above 10000001, the competence sede is replaced by the
            ' project's own sede before the loop. Any value already in C_SedeCompetenza_Nuova is
            ' overwritten. With C_Progetto = 10000005, for example, C_SedeCompetenza_Nuova becomes
            ' Sede_progetto(10000005).
            If C_Progetto > 10000001 Then
                C_SedeCompetenza_Nuova = Sede_progetto(C_Progetto)
            End If
        ElseIf IsNt(C_Progetto) Then

        End If
        Ridimensiona()
        Dim PagaRis As Integer
        Dim N_Transazione, Sede_transazione As Double

        Dim A_Nota_spesa As Boolean

        Dim rr As Recordset

        ' This is worked out once for the target account, and it decides for every row whether its
        ' badge is cleared, copied from N_Badge or looked up from a contact.
        A_Nota_spesa = F_UsaBadge(Id_Conto_Nuovo)

        ' C_rig is not declared in this method, so it is shared state. After the loop it is left
        ' equal to the grid's row count.
        C_rig = 0
        While C_rig <> DataGrid1.Rows.Count
            DataGrid1.Rows(C_rig).Selected = True
            ' Only rows whose Sel cell passes the IsNt test are processed; the others are just
            ' selected and skipped.
            PagaRis = DataGrid1.Rows(C_rig).Cells("Sel").Value
            If IsNt(PagaRis) = False Then

                ' If the target account does not use badges, the row's badge is cleared before the
                ' account changes.
                If A_Nota_spesa = False Then
                    sql = "update partitadoppia "
                    sql = sql & vbCrLf & " set badge  = null"
                    sql = sql & vbCrLf & " where  idtransazione=" & DataGrid1.Rows(C_rig).Cells("idtransazione").Value
                    Call EseguiSqlComm(sql)
                End If

                ' This is the core move: account, linked project and group are rewritten for this
                ' single partitadoppia line, identified by idtransazione.
                sql = "update partitadoppia "
                sql = sql & vbCrLf & " set idconto = " & Id_Conto_Nuovo
                sql = sql & vbCrLf & ", idprogetto = " & Progetto_Collegato(Id_Conto_Nuovo)
                sql = sql & vbCrLf & ", idGruppo = " & Id_Gruppo_Nuovo

                sql = sql & vbCrLf & " where  idtransazione=" & DataGrid1.Rows(C_rig).Cells("idtransazione").Value
                Call EseguiSqlComm(sql)
                ' in base al conto evidenzio se è un conto nota spesa e richiedo
                'il badge

                If A_Nota_spesa = True And IsNt(N_Badge) = False Then

                    ' An explicit badge in N_Badge takes priority, and single quotes are doubled
                    ' so the value stays inside the SQL string literal.
                    sql = "update partitadoppia "
                    sql = sql & vbCrLf & " set badge  = '" & Replace(N_Badge, "'", "''") & "'"
                    sql = sql & vbCrLf & " where  idtransazione=" & DataGrid1.Rows(C_rig).Cells("idtransazione").Value
                    Call EseguiSqlComm(sql)
                ElseIf A_Nota_spesa = True And IsNt(N_Badge) Then
                    Dim badge As String
                    badge = ""
                    sql = "select * from partitadoppia "
                    sql = sql & vbCrLf & " where idcontatto > 0  "
                    sql = sql & vbCrLf & " and  numerotransazione=" & DataGrid1.Rows(C_rig).Cells("numerotransazione").Value
                    sql = sql & vbCrLf & " and  idsede=" & DataGrid1.Rows(C_rig).Cells("idsede").Value
                    ' The shared recordset rrcd4 is used for this lookup and is closed again
                    ' before the next query.
                    rr = rrcd4

                    rr.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If rr.EOF = False Then
                        If IsNt(rr.Fields("idContatto").Value) = False Then
                            Dim Contatto As Double
                            Contatto = rr.Fields("idContatto").Value
                            ' F_Badge maps the contact to a badge. If that result passes IsNt, the
                            ' update below is skipped, so the existing badge is left untouched.
                            badge = F_Badge(Contatto)

                        End If
                    End If

                    rr.Close()
                    rr = Nothing
                    'non devo pulire il badge nel conto durante correzione

                    If IsNt(badge) = False Then
                        sql = "update partitadoppia "
                        sql = sql & vbCrLf & " set badge  = '" & Replace(badge, "'", "''") & "'"
                        sql = sql & vbCrLf & " where  idtransazione=" & DataGrid1.Rows(C_rig).Cells("idtransazione").Value
                        Call EseguiSqlComm(sql)
                    End If
                    badge = ""
                End If

                ' The envelope header for the same transaction number and local sede is given the
                ' project linked to the new account.
                sql = "update bustetesta "
                sql = sql & vbCrLf & " set  idprogetto = " & Progetto_Collegato(Id_Conto_Nuovo)
                sql = sql & vbCrLf & " where  numerotransazione=" & DataGrid1.Rows(C_rig).Cells("numerotransazione").Value
                sql = sql & vbCrLf & " and  idsedelocale=" & DataGrid1.Rows(C_rig).Cells("idsede").Value
                Call EseguiSqlComm(sql)

                sql = "select * from bustetesta "
                sql = sql & vbCrLf & " where  numerotransazione=" & DataGrid1.Rows(C_rig).Cells("numerotransazione").Value
                sql = sql & vbCrLf & " and  idsedelocale=" & DataGrid1.Rows(C_rig).Cells("idsede").Value

                ' Every envelope header of the transaction is walked, so that each of its detail
                ' lines can be repointed.
                rr = rs_Busta
                rr.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                While rr.EOF = False

                    sql = "update bustedettaglio "
                    sql = sql & vbCrLf & " set idconto = " & Id_Conto_Nuovo

                    sql = sql & vbCrLf & " where  idbusta=" & rr.Fields("IdBusta").Value
                    ' Only detail lines still booked on the previous account (Id_conto) are moved.
                    ' Lines on any other account inside the same envelope keep their account.
                    sql = sql & vbCrLf & " and   idconto=" & Id_conto

                    Call EseguiSqlComm(sql)
                    rr.MoveNext()
                End While
                rr.Close()
                rr = Nothing

                sql = "update percipientitesta "
                sql = sql & vbCrLf & " set  idprogetto = " & Progetto_Collegato(Id_Conto_Nuovo)
                sql = sql & vbCrLf & " where  numerotransazione=" & DataGrid1.Rows(C_rig).Cells("numerotransazione").Value
                sql = sql & vbCrLf & " and  idsede=" & DataGrid1.Rows(C_rig).Cells("idsede").Value
                Call EseguiSqlComm(sql)

                sql = "select * from acquisti "
                sql = sql & vbCrLf & " where  numerotransazione=" & DataGrid1.Rows(C_rig).Cells("numerotransazione").Value
                sql = sql & vbCrLf & " and  idsedelocale=" & DataGrid1.Rows(C_rig).Cells("idsede").Value
                ' The same recordset object is reopened here for acquisti. The rows are changed
                ' field by field and saved with Update under a pessimistic lock, not through an
                ' UPDATE statement.
                rr = rs_Busta

                rr.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                While rr.EOF = False
                    rr.Fields("idconto").Value = Id_Conto_Nuovo
                    rr.Update()
                    rr.MoveNext()
                End While
                rr.Close()
                rr = Nothing

                sql = "update percipientitesta "
                sql = sql & vbCrLf & " set  idprogetto = " & Progetto_Collegato(Id_Conto_Nuovo)
                sql = sql & vbCrLf & " where  numerotransazione=" & DataGrid1.Rows(C_rig).Cells("numerotransazione").Value
                sql = sql & vbCrLf & " and  idsede=" & DataGrid1.Rows(C_rig).Cells("idsede").Value
                Call EseguiSqlComm(sql)

                N_transizioneRipartita = DataGrid1.Rows(C_rig).Cells("numerotransazione").Value
                Sede_PassaggioRipartita = DataGrid1.Rows(C_rig).Cells("idsede").Value
                N_transizioneRipartita = 0
                Sede_PassaggioRipartita = 0

                ' A new contact, when given, is written to the row's partitadoppia line and to the
                ' envelope and payee headers of the same transaction.
                If IsNt(Id_Contatto_Nuovo) = False Then

                    sql = "update partitadoppia "
                    sql = sql & vbCrLf & " set idcontatto =" & Id_Contatto_Nuovo
                    sql = sql & vbCrLf & " where  idtransazione=" & DataGrid1.Rows(C_rig).Cells("idtransazione").Value
                    Call EseguiSqlComm(sql)

                    sql = "update bustetesta "
                    sql = sql & vbCrLf & " set idcontatto =" & Id_Contatto_Nuovo
                    sql = sql & vbCrLf & " where  numerotransazione=" & DataGrid1.Rows(C_rig).Cells("numerotransazione").Value
                    sql = sql & vbCrLf & " and  idsedelocale=" & DataGrid1.Rows(C_rig).Cells("idsede").Value
                    Call EseguiSqlComm(sql)

                    sql = "update percipientitesta "
                    sql = sql & vbCrLf & " set idcontatto =" & Id_Contatto_Nuovo
                    sql = sql & vbCrLf & " where  numerotransazione=" & DataGrid1.Rows(C_rig).Cells("numerotransazione").Value
                    sql = sql & vbCrLf & " and  idsedelocale=" & DataGrid1.Rows(C_rig).Cells("idsede").Value
                    Call EseguiSqlComm(sql)

                End If

                ' A new administrative sede is applied to every table that carries the
                ' transaction. Transfershq is matched on idsede1, and acquisti on idsedelocale,
                ' rather than on idsede.
                If IsNt(C_SedeAmm_Nuova) = False Then

                    sql = "update partitadoppia "
                    sql = sql & vbCrLf & " set idsedeamm =" & C_SedeAmm_Nuova
                    sql = sql & vbCrLf & " where  numerotransazione=" & DataGrid1.Rows(C_rig).Cells("numerotransazione").Value
                    sql = sql & vbCrLf & " and  idsede=" & DataGrid1.Rows(C_rig).Cells("idsede").Value
                    Call EseguiSqlComm(sql)

                    sql = "update bustetestapagamento set idsedeamm =" & C_SedeAmm_Nuova
                    sql = sql & vbCrLf & " where numerotransazione = " & DataGrid1.Rows(C_rig).Cells("numerotransazione").Value
                    sql = sql & vbCrLf & " and idsede = " & DataGrid1.Rows(C_rig).Cells("idsede").Value

                    Call EseguiSqlComm(sql)

                    sql = "update percipientitestapagamento set idsedeamm =" & C_SedeAmm_Nuova
                    sql = sql & vbCrLf & " where numerotransazione = " & DataGrid1.Rows(C_rig).Cells("numerotransazione").Value
                    sql = sql & vbCrLf & " and idsede = " & DataGrid1.Rows(C_rig).Cells("idsede").Value

                    Call EseguiSqlComm(sql)

                    sql = "update Transfershq set idsedeamm =" & C_SedeAmm_Nuova
                    sql = sql & vbCrLf & " where numerotransazione = " & DataGrid1.Rows(C_rig).Cells("numerotransazione").Value
                    sql = sql & vbCrLf & " and idsede1 = " & DataGrid1.Rows(C_rig).Cells("idsede").Value
                    Call EseguiSqlComm(sql)

                    sql = "update acquisti "
                    sql = sql & vbCrLf & " set  idsedeamm = " & C_SedeAmm_Nuova
                    sql = sql & vbCrLf & " where  numerotransazione=" & DataGrid1.Rows(C_rig).Cells("numerotransazione").Value
                    sql = sql & vbCrLf & " and  idsedelocale=" & DataGrid1.Rows(C_rig).Cells("idsede").Value
                    Call EseguiSqlComm(sql)

                End If

                ' The competence sede is changed only on records whose reporting project is still
                ' 10000001. Because this block runs before the project block below, records are
                ' matched on their project value from before this save.
                If IsNt(C_SedeCompetenza_Nuova) = False Then

                    sql = "update partitadoppia "
                    sql = sql & vbCrLf & " set idsedecompetenza = " & C_SedeCompetenza_Nuova
                    sql = sql & vbCrLf & " where  numerotransazione=" & DataGrid1.Rows(C_rig).Cells("numerotransazione").Value
                    sql = sql & vbCrLf & " and  idsede=" & DataGrid1.Rows(C_rig).Cells("idsede").Value
                    sql = sql & vbCrLf & " and  idprogettorendiconto =10000001"
                    Call EseguiSqlComm(sql)

                    ' This statement and the next rewrite idsede, the same column they filter on.
                    ' Rows moved here will no longer match the grid's idsede when the project
                    ' block below looks for them.
                    sql = "update bustetestapagamento set idsede =" & C_SedeCompetenza_Nuova
                    sql = sql & vbCrLf & " where numerotransazione = " & DataGrid1.Rows(C_rig).Cells("numerotransazione").Value
                    sql = sql & vbCrLf & " and idsede = " & DataGrid1.Rows(C_rig).Cells("idsede").Value
                    sql = sql & vbCrLf & " and  idprogettorendiconto =10000001"
                    Call EseguiSqlComm(sql)

                    sql = "update percipientitestapagamento set idsede =" & C_SedeCompetenza_Nuova
                    sql = sql & vbCrLf & " where numerotransazione = " & DataGrid1.Rows(C_rig).Cells("numerotransazione").Value
                    sql = sql & vbCrLf & " and idsede = " & DataGrid1.Rows(C_rig).Cells("idsede").Value
                    sql = sql & vbCrLf & " and  idprogettorendiconto =10000001"
                    Call EseguiSqlComm(sql)

                    sql = "update Transfershq set idsede =" & C_SedeCompetenza_Nuova
                    sql = sql & vbCrLf & " where numerotransazione = " & DataGrid1.Rows(C_rig).Cells("numerotransazione").Value
                    sql = sql & vbCrLf & " and idsede1 = " & DataGrid1.Rows(C_rig).Cells("idsede").Value
                    sql = sql & vbCrLf & " and  idprogettorendiconto =10000001"
                    Call EseguiSqlComm(sql)

                    sql = "update acquisti "
                    sql = sql & vbCrLf & " set  idsede = " & C_SedeCompetenza_Nuova
                    sql = sql & vbCrLf & " where  numerotransazione=" & DataGrid1.Rows(C_rig).Cells("numerotransazione").Value
                    sql = sql & vbCrLf & " and  idsedelocale=" & DataGrid1.Rows(C_rig).Cells("idsede").Value
                    sql = sql & vbCrLf & " and  idprogetto =10000001"
                    Call EseguiSqlComm(sql)

                End If
                ' The chosen reporting project is set on every table that holds the transaction.
                ' acquisti keeps it in idprogetto instead of idprogettorendiconto.
                If IsNt(C_Progetto) = False Then

                    sql = "update partitadoppia "
                    sql = sql & vbCrLf & " set idprogettorendiconto =" & C_Progetto
                    sql = sql & vbCrLf & " where  numerotransazione=" & DataGrid1.Rows(C_rig).Cells("numerotransazione").Value
                    sql = sql & vbCrLf & " and  idsede=" & DataGrid1.Rows(C_rig).Cells("idsede").Value
                    Call EseguiSqlComm(sql)

                    sql = "update percipientitestapagamento "
                    sql = sql & vbCrLf & " set idprogettorendiconto =" & C_Progetto
                    sql = sql & vbCrLf & " where  numerotransazione=" & DataGrid1.Rows(C_rig).Cells("numerotransazione").Value
                    sql = sql & vbCrLf & " and  idsede=" & DataGrid1.Rows(C_rig).Cells("idsede").Value
                    Call EseguiSqlComm(sql)

                    sql = "update bustetestapagamento "
                    sql = sql & vbCrLf & " set idprogettorendiconto =" & C_Progetto
                    sql = sql & vbCrLf & " where  numerotransazione=" & DataGrid1.Rows(C_rig).Cells("numerotransazione").Value
                    sql = sql & vbCrLf & " and  idsede=" & DataGrid1.Rows(C_rig).Cells("idsede").Value
                    Call EseguiSqlComm(sql)

                    sql = "update acquisti "
                    sql = sql & vbCrLf & " set  idprogetto = " & C_Progetto
                    sql = sql & vbCrLf & " where  numerotransazione=" & DataGrid1.Rows(C_rig).Cells("numerotransazione").Value
                    sql = sql & vbCrLf & " and  idsedelocale=" & DataGrid1.Rows(C_rig).Cells("idsede").Value
                    Call EseguiSqlComm(sql)
                    Dim rSede As Double

                    ' The sede is looked up again for the project so that it can be applied to the
                    ' records that now carry C_Progetto.
                    rSede = Sede_progetto(C_Progetto)

                    ' This only applies to projects above 10000001. Each statement is limited to
                    ' records already carrying C_Progetto, which includes the records just updated
                    ' above. For C_Progetto = 10000001 this block is skipped, so the 10000001
                    ' competence block above is the only sede change.
                    If IsNt(rSede) = False And C_Progetto > 10000001 Then

                        sql = "update partitadoppia "
                        sql = sql & vbCrLf & " set idsedecompetenza = " & rSede
                        sql = sql & vbCrLf & " where  numerotransazione=" & DataGrid1.Rows(C_rig).Cells("numerotransazione").Value
                        sql = sql & vbCrLf & " and  idsede=" & DataGrid1.Rows(C_rig).Cells("idsede").Value
                        sql = sql & vbCrLf & " and  idprogettorendiconto =" & C_Progetto
                        Call EseguiSqlComm(sql)

                        sql = "update bustetestapagamento set idsede =" & rSede
                        sql = sql & vbCrLf & " where numerotransazione = " & DataGrid1.Rows(C_rig).Cells("numerotransazione").Value
                        sql = sql & vbCrLf & " and idsede = " & DataGrid1.Rows(C_rig).Cells("idsede").Value
                        sql = sql & vbCrLf & " and  idprogettorendiconto =" & C_Progetto
                        Call EseguiSqlComm(sql)

                        sql = "update percipientitestapagamento set idsede =" & rSede
                        sql = sql & vbCrLf & " where numerotransazione = " & DataGrid1.Rows(C_rig).Cells("numerotransazione").Value
                        sql = sql & vbCrLf & " and idsede = " & DataGrid1.Rows(C_rig).Cells("idsede").Value
                        sql = sql & vbCrLf & " and  idprogettorendiconto =" & C_Progetto
                        Call EseguiSqlComm(sql)

                        sql = "update Transfershq set idsede =" & rSede
                        sql = sql & vbCrLf & " where numerotransazione = " & DataGrid1.Rows(C_rig).Cells("numerotransazione").Value
                        sql = sql & vbCrLf & " and idsede1 = " & DataGrid1.Rows(C_rig).Cells("idsede").Value
                        sql = sql & vbCrLf & " and  idprogettorendiconto =" & C_Progetto
                        Call EseguiSqlComm(sql)

                        sql = "update acquisti "
                        sql = sql & vbCrLf & " set  idsede = " & rSede
                        sql = sql & vbCrLf & " where  numerotransazione=" & DataGrid1.Rows(C_rig).Cells("numerotransazione").Value
                        sql = sql & vbCrLf & " and  idsedelocale=" & DataGrid1.Rows(C_rig).Cells("idsede").Value
                        sql = sql & vbCrLf & " and  idprogetto =" & C_Progetto
                        Call EseguiSqlComm(sql)

                    End If

                End If

                ' The transaction key is read from the grid only after all of the updates, and is
                ' then handed to the follow-up routines in the order shown.
                N_Transazione = DataGrid1.Rows(C_rig).Cells("numerotransazione").Value
                Sede_transazione = DataGrid1.Rows(C_rig).Cells("idsede").Value

                Call CorreggiTabelle(N_Transazione, Sede_transazione)


                Call P_AggiornaLoco(N_Transazione, Sede_transazione)
                'Prendo gli eventuali badge nella tabella bustetesta
                Call P_AggiornaNrPr(N_Transazione, Sede_transazione)

                ' Each processed row is removed from this computer's own TempMov table. Because
                ' this goes straight through cn.Execute and not EseguiSqlComm, a failure here
                ' still lands in Rif.
                sql = "delete from [TempMov" & NomePc & "] where idtransazione =" & DataGrid1.Rows(C_rig).Cells("idtransazione").Value
                cn.Execute(sql)

            End If
            C_rig = C_rig + 1
        End While

        ' After the loop, contacts are reset to 0 on every partitadoppia line of the new account,
        ' not only the moved ones, whenever that account has no entry in Tipoanagrafica.
        sql = "update partitadoppia set idcontatto =0"
        sql = sql & vbCrLf & " Where idconto = " & Id_Conto_Nuovo
        sql = sql & vbCrLf & " AND idcontatto >0"
        sql = sql & vbCrLf & " AND NOT EXISTS (SELECT idconto FROM Tipoanagrafica where idconto = partitaDoppia.idconto)"
        Call EseguiSqlComm(sql)

        ' In the same way, badges are cleared on every line of the new account when the account
        ' has no entry in ContiBadge. This can undo a badge that was set in the loop.
        sql = "update partitadoppia set BADGE = NULL"
        sql = sql & vbCrLf & " Where idconto = " & Id_Conto_Nuovo
        sql = sql & vbCrLf & " AND NOT EXISTS (SELECT idconto FROM ContiBadge where idconto = partitaDoppia.idconto)"
        Call EseguiSqlComm(sql)

        ' The grid is rebuilt after the save, which is why the processed rows were deleted from
        ' the TempMov table first.
        Call InizializzaTabella()
        Ridimensiona()

        ProgressBar1.Visible = False

        ' The combo ends up disabled. It is enabled and disabled in turn, and then painted in the
        ' pale yellow shown by the RGB value.
        DataCombo2.Enabled = True
        DataCombo2.Enabled = False

        DataCombo2.BackColor = ColorTranslator.FromOle(RGB(255, 255, 192))
        Exit Sub
' This is the error path for the whole method. It shows the error, saves the last SQL text through
' SalvaInTxtComando and resumes after the failing statement, so the save never stops part-way on
' an error.
Rif:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub
End Class
