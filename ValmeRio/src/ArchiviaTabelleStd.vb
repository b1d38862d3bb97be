''' <summary>
''' Ensures a standard accounts table exists for each funder type. For every finanziatore row except
''' type ong, it forms the name Type &amp; "Conti". When that table is in the main database but not
''' locally, it creates it with CreaTabellaStdContiCDL. A progress bar and a label on
''' Avvio_contabilita track the walk. On error the recordset is closed, the bar hidden and the
''' exception rethrown.
''' </summary>
Module ArchiviaTabelleStd
    Dim sSql As String

    Public Sub CreaArchivioStdConti()
        Dim Valore_progresso As Decimal
        Dim i As Double
        On Error GoTo L0
        TblInput = "Select * from finanziatore order by type"
        rrcd0.Open(Source:=TblInput, ActiveConnection:=cn, CursorType:=ADODB.CursorTypeEnum.adOpenKeyset, LockType:=ADODB.LockTypeEnum.adLockPessimistic, Options:=-1)
        If rrcd0.EOF Then
            Close_rrcd()
            Avvio_contabilita.ProgressBar1.Visible = False
            Exit Sub
        End If
        rrcd0.MoveLast()

        Valore_progresso = 0
        Avvio_contabilita.ProgressBar1.Visible = True
        Avvio_contabilita.ProgressBar1.Value = 0


        ' RecordCount is read after MoveLast so the keyset cursor has a full count. i becomes the
        ' per-row step: for example, Maximum 100 and 4 rows gives 25. With one row, i stays 1 and
        ' the bar starts at 50.
        i = rrcd0.RecordCount
        If i = 1 Then
            Avvio_contabilita.ProgressBar1.Value = 50
        Else
            i = Avvio_contabilita.ProgressBar1.Maximum / i
        End If
        rrcd0.MoveFirst()

        Do While Not rrcd0.EOF


            ' Matching is case-insensitive, so "ONG" is skipped too, but the table name keeps
            ' Type's original case: "Eu" gives "EuConti".
            Select Case LCase(rrcd0.Fields("Type").Value)
                Case "ong"

                Case Else

                    TblOutput = rrcd0.Fields("Type").Value & "Conti"
                    If VerificaTabellaInMainDB(TblOutput) Then
                        'Sempre verificando TblOutput richiede il Contotab!
                        If VerificaTabellaInLoco(TblOutput) = False Then
                            CreaTabellaStdContiCDL(TblOutput)
                        End If
                        Err.Clear()
                    End If


                    Avvio_contabilita.Label0.Text = TblOutput
                    Avvio_contabilita.Refresh()

            End Select

            rrcd0.MoveNext()
            Valore_progresso = Valore_progresso + i
            ' ProgressBar throws when Value exceeds Maximum, and fractional steps such as 100/7
            ' can sum to slightly more than it.
            If Valore_progresso > Avvio_contabilita.ProgressBar1.Maximum Then
                Valore_progresso = Avvio_contabilita.ProgressBar1.Maximum
            End If
            Avvio_contabilita.ProgressBar1.Value = Valore_progresso
        Loop

        Close_rrcd()

        Avvio_contabilita.ProgressBar1.Visible = False

        Exit Sub

L0:
        ' The error is passed on to the caller after the recordset is closed and the progress bar hidden.
        Dim ex As Exception = Err.GetException()
        If rrcd0.State <> ADODB.ObjectStateEnum.adStateClosed Then Close_rrcd()
        Avvio_contabilita.ProgressBar1.Visible = False
        Throw ex

    End Sub
End Module
