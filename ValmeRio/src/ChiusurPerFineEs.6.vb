' Handles the account picker and the two buttons of a year-end closing screen that posts balances
' from a working table. The combo box DCBLineCCG fills its list from the conti table on F8 or F9.
' The chosen IdConto is stored in C_ContoCCG, which the other handlers read to decide focus and
' whether the closing may run. Button2CCG empties the working table, zeroes the shared selection
' fields and refreshes every label from them. Button3CCG validates the dates and selections, then
' calls ChiudiGConti for each marked row. It updates the series range with P_AggiornaLocoSerie and
' clears the working table only if no row failed.
Partial Friend Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Delete clears the chosen account, F9 reloads the list filtered by the typed text, F8 reloads
    ''' it unfiltered, and other keys are ignored.
    ''' </summary>
    Private Sub DCBLineCCG_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DCBLineCCG.KeyUp

        If e.KeyValue = Windows.Forms.Keys.Delete Then
            C_ContoCCG = 0
            DCBLineCCG.Text = ""

        ElseIf e.KeyValue = Keys.F9 Then
            Dim ricerca As Boolean
            ' The filtered search runs only when IsNt is false for the typed text, so F9 on an
            ' empty box just redisplays the current account.
            ricerca = Not IsNt(DCBLineCCG.Text)

            If ricerca = True Then


                ' sql is a class-level string shared by the handlers, so each one rebuilds it from
                ' the start before use. The query keeps accounts of mastro 1 or 4 in project
                ' 10000001 and drops codes ending in .0 through .0000.
                sql = "SELECT     P.IdConto, P.ContoReport + ' ' + P.NomeConto AS nomeconto"
                sql = sql & vbCrLf & " FROM        conti AS P "
                sql = sql & vbCrLf & " where (idmastro =1  OR idmastro  =4)"
                sql = sql & vbCrLf & " and (IdProgetto = 10000001)"
                sql = sql & vbCrLf & " and NOT (ContoReport like '%.0'"
                sql = sql & vbCrLf & "  OR ContoReport like '%.00'"
                sql = sql & vbCrLf & "  OR ContoReport like '%.000'"
                sql = sql & vbCrLf & "  OR ContoReport like '%.0000')"
                sql = sql & vbCrLf & " and ("
                ' Single quotes in the typed text are doubled so the value stays inside the LIKE
                ' literal; typing d'a becomes '%d''a%'. The same text is matched against both the
                ' code and the name.
                sql = sql & vbCrLf & " ContoReport like '%" & Replace(DCBLineCCG.Text, "'", "''") & "%'"
                sql = sql & vbCrLf & " OR NomeConto like '%" & Replace(DCBLineCCG.Text, "'", "''") & "%'"
                sql = sql & vbCrLf & " )"
                sql = sql & vbCrLf & " order by  P.ContoReport + ' ' + P.NomeConto"

                ' CaricaCB fills the list showing nomeconto and keeps IdConto as the value that
                ' SelectionChangeCommitted reads back.
                CaricaCB(DCBLineCCG, sql, "nomeconto", "IdConto")


            End If


            ' After reloading, the box text is replaced by the label of the account already in
            ' C_ContoCCG, so the typed search text does not stay in the box.
            DCBLineCCG.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoCCG)
        ElseIf e.KeyValue = Keys.F8 Then
            ' Same account filter as F9 but without the text condition, so every eligible account
            ' is listed.
            sql = "SELECT     P.IdConto, P.ContoReport + ' ' + P.NomeConto AS nomeconto"
            sql = sql & vbCrLf & " FROM        conti AS P "
            sql = sql & vbCrLf & " where (idmastro =1  OR idmastro =4)"
            sql = sql & vbCrLf & " and (IdProgetto = 10000001)"
            sql = sql & vbCrLf & " and NOT (ContoReport like '%.0'"
            sql = sql & vbCrLf & "  OR ContoReport like '%.00'"
            sql = sql & vbCrLf & "  OR ContoReport like '%.000'"
            sql = sql & vbCrLf & "  OR ContoReport like '%.0000')"
            sql = sql & vbCrLf & " order by  P.ContoReport + ' ' + P.NomeConto"

            CaricaCB(DCBLineCCG, sql, "nomeconto", "IdConto")

            DCBLineCCG.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoCCG)
        Else

        End If
    End Sub
    Private Sub DCBLineCCG_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCBLineCCG.SelectionChangeCommitted
        On Error GoTo Err_
        ' A commit with no selected value leaves C_ContoCCG unchanged.
        If DCBLineCCG.SelectedValue Is Nothing Then

        Else
            ' The selected IdConto becomes the shared account used by Button3CCG. Focus moves to
            ' ButtonCCG only when IsNt is false for it.
            C_ContoCCG = DCBLineCCG.SelectedValue
            DCBLineCCG.Text = DCBLineCCG.GetItemText(DCBLineCCG.SelectedItem)
            If IsNt(C_ContoCCG) Then

            Else

                ButtonCCG.Focus()
            End If
            Exit Sub
Err_:
            MsgBox(Err.Description)
            Resume Next

        End If
    End Sub
    Private Sub DCBLineCCG_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBLineCCG.Enter
        On Error Resume Next
        ' On entry the box shows the stored account's label, or the placeholder "Seleziona" when
        ' IsNt holds for C_ContoCCG; errors from the lookup are ignored.
        If Not IsNt(C_ContoCCG) Then
            DCBLineCCG.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoCCG)
        Else

            DCBLineCCG.Text = "Seleziona"

        End If


        ' Selecting the whole text lets the first keystroke replace the label, ready for an F9
        ' search.
        DCBLineCCG.Select(0, Len(DCBLineCCG.Text))

    End Sub
    Private Sub DCBLineCCG_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBLineCCG.KeyPress
        ' Enter and Tab are swallowed so they have no effect on the combo. Focus moves on only
        ' when IsNt is false for C_ContoCCG.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then 'INVIO O TAB

            e.Handled = True
            If IsNt(C_ContoCCG) Then Exit Sub
            If Not IsNt(C_ContoCCG) Then ButtonCCG.Focus()

        End If
    End Sub
    Private Sub Button2CCG_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button2CCG.Click
        If MsgBox(S_AskAzzero, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then
            Exit Sub
        End If

        ' After confirmation every row of the working table is deleted, marked or not.
        sql = "Delete FROM " & NomeTabellaCCG
        EseguiSqlComm(sql)

        ' All shared selections are set to 0, and the labels below are refreshed from those zero
        ' ids.
        C_ContoCCG = 0

        C_Progetto = 0
        C_valuta = 0
        C_valuta1 = 0
        C_ValutaOr = 0
        C_ValutaDest = 0
        C_Sede = 0
        C_ContoF = 0

        DataBItem.Text = ""

        TDareCCG.Text = FormatNumber(0, 2)
        TDareEuroCCG.Text = FormatNumber(0, 2)
        SaldoCCG.Text = FormatNumber(0, 2)

        DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
        ' This overwrites the empty text set above with the lookup for C_ContoF.
        DataBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoF)

        DCBLineCCG.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoCCG)
        DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
        DataValute.Text = CaricaValore("valute", "descrizione", "id", C_valuta)
        DCOr.Text = CaricaValore("valute", "descrizione", "id", C_ValutaOr)
        DcDest.Text = CaricaValore("valute", "descrizione", "id", C_ValutaDest)
        On Error Resume Next

    End Sub
    Private Sub Button3CCG_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button3CCG.Click
        ' When IsNt holds for the project, the site and ContoF together, focus goes to the project
        ' box before any confirmation is asked.
        If (IsNt(C_Progetto)) And (IsNt(C_Sede)) And (IsNt(C_ContoF)) Then
            DcProgettoL.Focus()
            Exit Sub
        End If
        If MsgBox(S_Sicuro, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then
            Exit Sub
        End If

        If IsNt(C_ContoCCG) Then
            Errore = True

            DCBLineCCG.Focus()

        Else
            ' A missing description only moves the focus; unlike the other checks it neither sets
            ' Errore nor shows a message.
            If IsNt(DescrizioneCCG.Text) Then
                DescrizioneCCG.Focus()
            Else
                If IsNt(DataTransazione.Text) Then

                    DataTransazione.Focus()
                    Errore = True
                    MsgBox(S_SelProj)

                ElseIf IsNt(DataTransazione.Text) Then
                    DataTransazione.Focus()
                    Errore = True
                    MsgBox(S_SelProj)
                ElseIf (IsNt(DataFine.Text)) Or Not IsDate(DataFine.Text) Then
                    Errore = True
                    MsgBox(S_WrongDate)
                    DataFine.Focus()
                Else
                    Dim DataDal As Date
                    Dim DataAl As Date
                    DataDal = DataTransazione.Text
                    DataAl = DataFine.Text
                    Dim sTMov As Double = 0
                    Dim sTEuro As Double

                    ' ControllaDate receives the date range and two totals; when it returns False
                    ' the closing stops with the focus on the end date.
                    If ControllaDate(DataDal, DataAl, sTMov, sTEuro) = False Then
                        Errore = True

                        DataFine.Focus()
                        Exit Sub
                    End If


                    If IsNt(C_Sede) And IsNt(C_Progetto) Then
                        DcProgettoL.Focus()
                        Exit Sub
                    Else

                        ProgressBar1.Visible = True
                        Inizio = 0

                        ' Only marked rows (spunta not 0) are closed; unmarked rows are still
                        ' deleted from the working table at the end when every marked row posted.
                        sql = "select * from " & NomeTabellaCCG & " where not spunta = 0"
                        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


                        If Not rrcd0.EOF Then
                            ProgressBar1.Visible = True
                            P_CCG = 0
                            PP_CCG = 0
                            ' MoveLast runs before RecordCount is read so the count covers the
                            ' whole keyset, and MoveFirst then rewinds for the loop. Each row
                            ' moves the bar forward by Maximum divided by the count; Maximum 100
                            ' and 8 rows give 12.5.
                            rrcd0.MoveLast()
                            P_CCG = ProgressBar1.Maximum / rrcd0.RecordCount
                            rrcd0.MoveFirst()
                        End If

                        nr_recordCCG = 0
                        Inizio = 0
                        Fine = 0
                        Dim ErrCCG As Boolean = False
                        Dim ErrRigaCCG As Boolean


                        Do While Not rrcd0.EOF

                            On Error Resume Next
                            ErrRigaCCG = False
                            sql = sql & vbCrLf & "  , SaldoValuta"
                            sql = sql & vbCrLf & "  , SaldoEuro"
                            sql = sql & vbCrLf & "  , SaldoEuroConv"
                            sql = sql & vbCrLf & "  , SaldoDare"
                            sql = sql & vbCrLf & "  , SaldoAvere"

                            ' Each row posts its currency balance SaldoValuta and its converted
                            ' euro balance SaldoEuroConv. Rows whose euro value IsNt reports as
                            ' empty are deleted without posting.
                            importoCCG = rrcd0.Fields("SaldoValuta").Value
                            EuroCCG = rrcd0.Fields("SaldoEuroConv").Value

                            If Not IsNt(EuroCCG) Then


                                Tbloutput1 = "select * from partitadoppia where IdTransazione =0"

                                ' rrcd4 is opened just before ChiudiGConti and closed right after
                                ' it, so it is not left open from one row to the next.
                                rrcd4.Open(Tbloutput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                                Call ChiudiGConti(C_ContoCCG, importoCCG, EuroCCG, CDate(DataFine.Text), CDate(DataTransazione.Text), (DescrizioneCCG.Text), Name, nr_recordCCG, Inizio, Fine)
                                ' With On Error Resume Next active, a failure inside ChiudiGConti
                                ' does not stop the loop. Checking Err.Number here marks the row
                                ' as failed, so it stays in the table and blocks the final delete.
                                ErrRigaCCG = (Err.Number <> 0)
                                Nr_RecordTCCG.Text = CStr(nr_recordCCG)
                                rrcd4.Close()

                            End If

                            If ErrRigaCCG Then
                                ErrCCG = True
                            Else
                                rrcd0.Delete()
                            End If

                            ' The progress value wraps to 0 when the next step would reach the
                            ' maximum. With steps of 12.5 it goes 12.5, 25 … 87.5, then back to 0
                            ' on the eighth row.
                            If (PP_CCG + P_CCG) < ProgressBar1.Maximum Then
                                PP_CCG = PP_CCG + P_CCG
                            Else
                                PP_CCG = 0
                            End If


                            ProgressBar1.Value = PP_CCG
                            rrcd0.MoveNext()
                        Loop
                        rrcd0.Close()

                        ' Inizio and Fine were passed to ChiudiGConti for each row and are used
                        ' here to update the series range for the current site. The update is
                        ' skipped when IsNt reports Inizio as empty.
                        If Not IsNt(Inizio) Then
                            P_AggiornaLocoSerie(Inizio, Fine, Id_SedeGlobale)
                        End If

                        ProgressBar1.Visible = False

                        ' The working table is emptied only when every marked row has been
                        ' posted, so no marked row is lost before posting.
                        sql = "Delete from " & NomeTabellaCCG
                        If Not ErrCCG Then cn.Execute(sql)

                        ' The form is resized and the cursor restored whether or not the working
                        ' table was cleared.
                        RidimensionaCCG()
                        Me.Cursor = Cursors.Default

                    End If
                End If
            End If

        End If

    End Sub
End Class
