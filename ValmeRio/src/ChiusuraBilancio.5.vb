' Posts, inside one transaction on cn, a pair of balancing rows into partitadoppia for each row
' read from the utile table on cn_temp. Both rows of a pair share one number from
' AggiornaProgressivoPrimaNotaserie. The first row is booked on the source idconto and the second
' on its IDC_Partita, with the amount on opposite sides. A progress bar advances by one step per
' source row. After the commit, P_AggiornaLocoSerie gets the last number issued, and an error
' while the output recordset is open cancels the pending row and rolls back every posting.
Partial Class ChiusuraBilancio
    Inherits System.Windows.Forms.Form

    Private Sub Aggiorna_Lgg_Risultato()
        Dim sk As Double

        TblInput = "select * from utile "
        ' A keyset cursor is used so that MoveLast, RecordCount and MoveFirst below work on this
        ' recordset.
        rrcd0.Open(TblInput, cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' With no source rows the routine only shows S_NoRcd and closes the recordset, so nothing
        ' is written.
        If rrcd0.EOF Then
            MsgBox(S_NoRcd)
            rrcd0.Close()
        Else
            Dim count As Double
            Dim j As Double
            Dim k As Double
            k = 0
            ProgressBar1.Value = 0
            ' Moving to the last row before reading RecordCount makes the count cover every row;
            ' MoveFirst then rewinds for the loop.
            rrcd0.MoveLast()
            count = rrcd0.RecordCount
            ' For several rows, j is the bar step: with Maximum 100 and 4 rows, j is 25. With
            ' exactly one row, j stays 0 and the bar is set to half.
            If count = 1 Then
                ProgressBar1.Value = ProgressBar1.Maximum / 2
            Else
                ProgressBar1.Value = 0
                j = ProgressBar1.Maximum / count
            End If
            rrcd0.MoveFirst()

            TblOutput = "select * from partitadoppia where idtransazione =0"
            ' Only used to append rows with AddNew. Because it runs on cn, its writes fall under
            ' the transaction started next.
            rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' From here on, an error in the loop shows its message, discards the pending posting
            ' and rolls back every posting written by this routine.
            cn.BeginTrans()
            On Error GoTo ERR_1
            Do While rrcd0.EOF = False
                ' Rows for which IsNt returns True for Euro get no postings, but they still move
                ' the cursor and the progress bar.
                If Not IsNt(rrcd0("Euro").Value) Then


                    ' sk is the number for this pair: it goes on the form counter and into
                    ' numerotransazione of both rows.
                    Call AggiornaProgressivoPrimaNotaserie(sk)
                    Me.Contatore.Text = sk
                    rrcd4.AddNew()

                    ' The project is fixed, and both sede fields come from Sede_progetto for that
                    ' project.
                    rrcd4.Fields("idprogetto").Value = 10000001
                    rrcd4.Fields("idprogettorendiconto").Value = 10000001
                    C_SedeCompetenza = Sede_progetto(rrcd4.Fields("idprogettorendiconto").Value)

                    rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza
                    rrcd4.Fields("IdSedeAmm").Value = C_SedeCompetenza

                    rrcd4.Fields("Description").Value = "Risultato economico dell'esercizio"
                    rrcd4.Fields("IdValuta").Value = 1001
                    rrcd4.Fields("DataReport").Value = rrcd0.Fields("dataTransazione").Value
                    rrcd4.Fields("dataTransazione").Value = rrcd0.Fields("dataTransazione").Value
                    rrcd4.Fields("idsede").Value = Id_SedeGlobale
                    ' -1 is the value True converts to, so all three flags are set.
                    rrcd4.Fields("Correzione").Value = -1
                    rrcd4.Fields("Spunta").Value = -1
                    rrcd4.Fields("Definito").Value = -1
                    rrcd4.Fields("numerotransazione").Value = sk
                    rrcd4.Fields("Ref_Nr").Value = ""
                    ' Example: Euro -250 gives europrelievi 250 on idconto here, and eurodepositi
                    ' 250 on IDC_Partita in the second row. A Euro of exactly 0 matches neither
                    ' branch, so no account or amounts are set.
                    If rrcd0.Fields("Euro").Value < 0 Then
                        rrcd4.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                        rrcd4.Fields("importodepositi").Value = 0
                        rrcd4.Fields("importoprelievi").Value = 0
                        rrcd4.Fields("eurodepositi").Value = 0
                        rrcd4.Fields("europrelievi").Value = rrcd0.Fields("Euro").Value * (-1)

                    End If
                    ' DValuta follows the same rule as Euro: a negative value moves to AValuta as
                    ' a positive number, and a positive one stays in DValuta.
                    If IsNumeric(rrcd0.Fields("DValuta").Value) AndAlso rrcd0.Fields("DValuta").Value < 0 Then
                        rrcd4.Fields("DValuta").Value = 0
                        rrcd4.Fields("AValuta").Value = rrcd0.Fields("DValuta").Value * (-1)
                    End If


                    If rrcd0.Fields("Euro").Value > 0 Then
                        rrcd4.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                        rrcd4.Fields("importodepositi").Value = 0
                        rrcd4.Fields("importoprelievi").Value = 0
                        rrcd4.Fields("eurodepositi").Value = rrcd0.Fields("Euro").Value
                        rrcd4.Fields("europrelievi").Value = 0

                    End If
                    If IsNumeric(rrcd0.Fields("DValuta").Value) AndAlso rrcd0.Fields("DValuta").Value > 0 Then
                        rrcd4.Fields("DValuta").Value = rrcd0.Fields("DValuta").Value
                        rrcd4.Fields("AValuta").Value = 0
                    End If


                    ' This always holds, because IdValuta was just set to 1001, so importo fields
                    ' copy the euro amounts.
                    If rrcd4.Fields("IdValuta").Value = 1001 Then
                        rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                        rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value

                    End If

                    With rrcd4
                        ' Dare/Avere of the report mirror the deposit and withdrawal amounts just
                        ' settled.
                        rrcd4.Fields("Darerendiconto").Value = .Fields("importodepositi").Value
                        rrcd4.Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value

                        rrcd4.Fields("IsoValuta").Value = "Euro"
                        rrcd4.Fields("TassoCambio").Value = 1
                    End With

                    rrcd4.Update()

                    rrcd4.Update()

                    ' The second row of the pair carries the same number, date and flags as the
                    ' first, but is booked on IDC_Partita.
                    rrcd4.AddNew()
                    rrcd4.Fields("idprogetto").Value = 10000001
                    rrcd4.Fields("idprogettorendiconto").Value = 10000001
                    C_SedeCompetenza = Sede_progetto(rrcd4.Fields("idprogettorendiconto").Value)

                    rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza
                    rrcd4.Fields("IdSedeAmm").Value = C_SedeCompetenza

                    rrcd4.Fields("Description").Value = "Risultato economico dell'esercizio"
                    rrcd4.Fields("IdValuta").Value = 1001
                    rrcd4.Fields("DataReport").Value = rrcd0.Fields("dataTransazione").Value
                    rrcd4.Fields("dataTransazione").Value = rrcd0.Fields("dataTransazione").Value
                    rrcd4.Fields("idsede").Value = Id_SedeGlobale
                    rrcd4.Fields("numerotransazione").Value = sk
                    rrcd4.Fields("Ref_Nr").Value = ""
                    rrcd4.Fields("Correzione").Value = -1
                    rrcd4.Fields("Spunta").Value = -1
                    rrcd4.Fields("Definito").Value = -1

                    ' The sides are swapped from the first row, so the two rows balance each
                    ' other.
                    If rrcd0.Fields("Euro").Value < 0 Then

                        rrcd4.Fields("idconto").Value = rrcd0.Fields("IDC_Partita").Value
                        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                        rrcd4.Fields("importodepositi").Value = 0
                        rrcd4.Fields("importoprelievi").Value = 0
                        rrcd4.Fields("eurodepositi").Value = rrcd0.Fields("Euro").Value * (-1)
                        rrcd4.Fields("europrelievi").Value = 0

                    End If
                    If IsNumeric(rrcd0.Fields("DValuta").Value) AndAlso rrcd0.Fields("DValuta").Value < 0 Then
                        rrcd4.Fields("DValuta").Value = rrcd0.Fields("DValuta").Value * (-1)
                        rrcd4.Fields("AValuta").Value = 0
                    End If


                    If rrcd0.Fields("Euro").Value > 0 Then
                        rrcd4.Fields("idconto").Value = rrcd0.Fields("IDC_Partita").Value
                        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                        rrcd4.Fields("importodepositi").Value = 0
                        rrcd4.Fields("importoprelievi").Value = 0
                        rrcd4.Fields("eurodepositi").Value = 0
                        rrcd4.Fields("europrelievi").Value = rrcd0.Fields("Euro").Value

                    End If
                    If IsNumeric(rrcd0.Fields("DValuta").Value) AndAlso rrcd0.Fields("DValuta").Value > 0 Then
                        rrcd4.Fields("DValuta").Value = 0
                        rrcd4.Fields("AValuta").Value = rrcd0.Fields("DValuta").Value
                    End If


                    If rrcd4.Fields("IdValuta").Value = 1001 Then
                        rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                        rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value

                    End If

                    With rrcd4
                        rrcd4.Fields("Darerendiconto").Value = .Fields("importodepositi").Value
                        rrcd4.Fields("AvereRendiconto").Value = .Fields("importoprelievi").Value

                        rrcd4.Fields("IsoValuta").Value = "Euro"
                        rrcd4.Fields("TassoCambio").Value = 1
                    End With
                    rrcd4.Update()


                End If
                ' Continuing the example with step 25: the bar goes 25, 50, 75. On the fourth row
                ' 75+25 is not below 100, so it is pinned to Maximum.
                If (k + j) < ProgressBar1.Maximum Then

                    k = k + j

                    ProgressBar1.Value = k
                Else
                    ProgressBar1.Value = ProgressBar1.Maximum
                End If
                rrcd0.MoveNext()
            Loop
            ' Reached only when no error jumped to ERR_1 while rrcd4 was open, so all pairs are
            ' committed together.
            cn.CommitTrans()
            rrcd4.Close()

            Call Close_rrcd()
            ' sk holds the number of the last pair posted, and it is passed as both bounds.
            Call P_AggiornaLocoSerie(sk, sk, Id_SedeGlobale)
            MsgBox(S_Done)
            Exit Sub
' Any error from the loop lands here while rrcd4 is still open. It cancels a row left in AddNew,
' rolls back every posting and leaves.
ERR_1:
            MsgBox(Err.Description)
            If rrcd4.State = ADODB.ObjectStateEnum.adStateOpen Then
                If rrcd4.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
                cn.RollbackTrans()
                rrcd4.Close()
                Call Close_rrcd()
                Exit Sub
            End If
            ' Errors raised after rrcd4 was closed, in Close_rrcd, P_AggiornaLocoSerie or the
            ' final message, skip the rollback. Execution resumes at the statement after the one
            ' that failed.
            Resume Next
        End If


    End Sub

End Class
