' Copies geographic zone descriptions from a source database into a target database with one
' INSERT…SELECT, and switches to a row-by-row copy through ADODB recordsets when errorImp is True
' after CreaEseguiSpImport runs. The row-by-row path reads from the CnS connection, writes through
' cn and moves a progress bar on the ImportaParziale form. A second routine reopens cn and deletes
' double-entry rows from the target, one calendar year at a time, when the source has no matching
' transaction. Both routines show any error in a message box and resume at the next statement.
Imports ADODB

Partial Module ImportaInHq1

    Public Sub Import_ZoneGeografiche(ByRef DbOut As String, ByRef DbSource As String)
        ' ** Legge dalla tabella ZoneGeografiche del database sorgente **
        Dim incrementoB As Double, progressivoBarra As Double
        On Error GoTo ERR_IMPORT

        Err.Clear()

        sSql = ""

        sSql = sSql & vbNewLine & "INSERT INTO [" & DbOut & "].[dbo].[ZoneGeografiche] ("

        sSql = sSql & vbNewLine & "Descrizione"
        sSql = sSql & vbNewLine & " )"

        sSql = sSql & vbNewLine & " SELECT "

        sSql = sSql & vbNewLine & "Descrizione"


        sSql = sSql & vbNewLine & " from [" & DbSource & "].[dbo].[ZoneGeografiche]"
        sSql = sSql & vbNewLine & " where "
        ' The NOT EXISTS filter matches on Descrizione alone, so a rerun inserts only descriptions
        ' the target does not already hold.
        sSql = sSql & vbNewLine & " NOT Exists ( select Descrizione  "
        sSql = sSql & vbNewLine & " from [" & DbOut & "].[dbo].[ZoneGeografiche]"
        sSql = sSql & vbNewLine & " where "
        sSql = sSql & vbNewLine & " Descrizione = [" & DbSource & "].[dbo].[ZoneGeografiche].Descrizione"
        sSql = sSql & vbNewLine & ")"

        CreaEseguiSpImport(sSql)

        If errorImp = True Then
            CnS.Open(StringaSynchro)


            sSql = "select * from ZoneGeografiche"

            rrcd0.Open(sSql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd0.EOF = False Then
                ImportaParziale.Comunica.Text = "ZoneGeografiche"
                ImportaParziale.Refresh()

                ImportaParziale.ProgressBar1.Visible = True
                incrementoB = 0

                ' Moving to the last row before reading RecordCount gives a usable count; with
                ' Maximum 100 and 40 rows the step is 2.5.
                rrcd0.MoveLast()
                incrementoB = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                progressivoBarra = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = progressivoBarra
            End If

            Do While Not rrcd0.EOF


                sSql = "select * from "

                sSql = sSql & vbNewLine & " ZoneGeografiche"

                sSql = sSql & vbNewLine & " where "

                sSql = sSql & vbNewLine & " Descrizione like '" & Controlla_Likestringa(rrcd0.Fields("descrizione").Value) & "'"


                rrcd1.Open(sSql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' When no target row matches, a new one is added; otherwise the first match is
                ' overwritten with the same description.
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If

                rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value

                rrcd1.Update()
                rrcd1.Close()

                ' The bar wraps to zero rather than being given a Value above Maximum, which
                ' ProgressBar rejects.
                If progressivoBarra + incrementoB > ImportaParziale.ProgressBar1.Maximum Then
                    progressivoBarra = 0
                End If

                progressivoBarra = progressivoBarra + incrementoB
                ImportaParziale.ProgressBar1.Value = progressivoBarra
                rrcd0.MoveNext()
            Loop

            rrcd0.Close()
            CnS.Close()

        End If
        ' This runs on both paths, and also after an error, because the handler resumes.
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Zone Geografiche", "")

        Exit Sub
ERR_IMPORT:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    Private Sub CancellaPeriodiChiusi(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo ERR_IMPORT

        cn.Close()


        cn.Open(ConnServer & ";Commandtimeout=0;database=" & Nome_Db)


        Dim Data2004 As Date
        Dim DataApri As Date

        Id_DataEsercizio = F_DataEsercizio()

        Data2004 = "01/01/2004"

        DataApri = DateSerial(Year(Data2004), 12, 31)

        ' Each pass covers one calendar year, 1 January 2004 to 31 December 2004 first, then 2005,
        ' until a year's start reaches Id_DataEsercizio.
        Do While Data2004 < Id_DataEsercizio

            sSql = "DELETE FROM  [" & DbOut & "].[dbo].[Partitadoppia] "
            sSql = sSql & vbNewLine & "WHERE (Datatransazione between " & StringaData(Data2004) & " and " & StringaData(DataApri) & ")"


            sSql = sSql & vbNewLine & " AND NOT EXISTS (SELECT NumeroTransazione "
            sSql = sSql & vbNewLine & " FROM [" & DbSource & "].[dbo].[partitadoppia]"
            sSql = sSql & vbNewLine & " where  idsede  =  [" & DbOut & "].[dbo].[Partitadoppia].IdSede"
            ' A target row is kept only when the source holds a row with the same IdSede and
            ' NumeroTransazione.
            sSql = sSql & vbNewLine & " AND  NumeroTransazione  =  [" & DbOut & "].[dbo].[Partitadoppia].NumeroTransazione )"

            cn.Execute(sSql)

            Data2004 = DateSerial(Year(Data2004) + 1, 1, 1)

            DataApri = DateSerial(Year(Data2004), 12, 31)

        Loop

        Exit Sub

ERR_IMPORT:

        MsgBox(Err.Description)
        ' The failing SQL text is saved before resuming, so a failed year is skipped while later
        ' years still run.
        SalvaInTxtComando(sSql)
        Resume Next

    End Sub


End Module
