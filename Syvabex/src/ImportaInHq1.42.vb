' Copies expense-type rows (ID and Descrizione) from the ProgetiTipoSpesa table of the source
' database into the output database. It first runs one INSERT…SELECT that adds only the IDs
' missing from the output. When ExpTabelle1_14.errorImp is True, it then copies row by row through
' ADODB recordsets: it reads over CnS, opened with StringaSynchro, and writes through cn, while
' moving a progress bar on ImportaParziale. Afterwards the step is recorded with AggiornaSynchro.
Partial Module ImportaInHq1

    Sub Import_ProgetiTipoSpesa(ByRef DbOut As String, ByRef DbSource As String)

        On Error GoTo errori

        Dim Diff As Double
        Dim Progress As Double

        Err.Clear()

        Ssql = ""

        ' Doubling any closing bracket keeps each database name inside a single bracketed
        ' identifier.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(DbOut, "]", "]]") & "].[dbo].[ProgetiTipoSpesa] ("
        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " )"

        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " from [" & Replace(DbSource, "]", "]]") & "].[dbo].[ProgetiTipoSpesa]"
        Ssql = Ssql & vbCrLf & " where "
        ' The NOT EXISTS filter skips IDs the output table already holds, so running the insert
        ' again adds no duplicate rows.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select ID  "
        Ssql = Ssql & vbCrLf & " from [" & Replace(DbOut, "]", "]]") & "].[dbo].[ProgetiTipoSpesa]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " ID = [" & Replace(DbSource, "]", "]]") & "].[dbo].[ProgetiTipoSpesa].ID"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpImport(Ssql)

        If ExpTabelle1_14.errorImp = True Then

            CnS.Open(StringaSynchro)

            Ssql = "select * from ProgetiTipoSpesa"

            rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If Not rrcd0.EOF Then

                ImportaParziale.Comunica.Text = "ProgetiTipoSpesa"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True

                rrcd0.MoveLast()
                ' Diff spreads the bar's maximum over the rows. For example, a maximum of 100 with
                ' 8 rows gives 12.5 per row.
                Diff = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                Progress = 0
                rrcd0.MoveFirst()

                ImportaParziale.ProgressBar1.Value = CInt(Progress)

            End If


            Do While Not rrcd0.EOF

                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " ProgetiTipoSpesa"
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " ID = " & rrcd0.Fields("id").Value

                rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                ' No match means the ID is new, so a row is added. Otherwise the existing row's
                ' Descrizione is overwritten.
                If rrcd1.EOF = True Then

                    rrcd1.AddNew()

                End If

                rrcd1.Fields("id").Value = rrcd0.Fields("id").Value
                rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value
                rrcd1.Update()
                rrcd1.Close()


                ' Progress wraps back to zero instead of passing the maximum. With steps of 12.5
                ' it reaches 100 after 8 rows, and the next step would reach 112.5, so it restarts
                ' instead.
                If Progress + Diff > ImportaParziale.ProgressBar1.Maximum Then Progress = 0
                Progress = Progress + Diff
                ImportaParziale.ProgressBar1.Value = CInt(Progress)

                rrcd0.MoveNext()


            Loop
            rrcd0.Close()

            CnS.Close()

        End If


        ' Reached by both the set-based path and the row-by-row path.
        Call AggiornaSynchro(IdSource, "Import in " & DbOut & " Progetti - Tipi di Oneri", "")

        Exit Sub
errori:

        MsgBox(Err.Description)
        ' After the message the open objects are closed and the sub ends, so the synchronization step is
        ' not recorded.
        ChiudiRecordsetImportHq1()
        Exit Sub


    End Sub


End Module
