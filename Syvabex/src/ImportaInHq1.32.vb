' Copies rows of the info_amministrative, NaturaServizi, NotaDescrizone and NotaDettaglio tables
' from the database named by DbSource into the one named by DbOut. Each sub first builds one
' INSERT ... SELECT that skips rows whose key is already in the target, and passes it to
' CreaEseguiSpImport. When errorImp is True afterwards, the sub walks the source rows on CnS,
' writes each one through cn, and moves the ImportaParziale progress bar as it goes. Ssql, rrcd0,
' rrcd1, CnS and cn are not locals, so one sub must close both recordsets and CnS before another
' sub starts.
Partial Module ImportaInHq1


    ''' <summary>
    ''' Imports info_amministrative using ComodoAutoNumberSede as the key that decides whether a
    ''' source row is already in the target. IdInfo and the other columns are copied unchanged.
    ''' </summary>
    Public Sub Import_info_amministrative(ByRef DbOut As String, ByRef DbSource As String)
        ' Every runtime error jumps to errori, which shows the message and resumes at the
        ' statement after the failing one. A single bad row or a failed Open therefore does not
        ' stop the import.
        On Error GoTo errori

        Err.Clear()
        Ssql = ""

        ' The INSERT and SELECT column lists map by position, so a column added to one list must
        ' be added at the same place in the other.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[info_amministrative] ("
        Ssql = Ssql & vbCrLf & "IdInfo"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,Data"
        Ssql = Ssql & vbCrLf & " ,Note"
        Ssql = Ssql & vbCrLf & " ,Montante"
        Ssql = Ssql & vbCrLf & " ,Progressivo"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdInfo"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,Data"
        Ssql = Ssql & vbCrLf & " ,Note"
        Ssql = Ssql & vbCrLf & " ,Montante"
        Ssql = Ssql & vbCrLf & " ,Progressivo"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[info_amministrative]"
        ' The WHERE is built from optional filters that each end with "and", so the NOT EXISTS
        ' clause below always completes it. With neither filter the text is just "where NOT Exists
        ' (...)".
        Ssql = Ssql & vbCrLf & " where "
        ' When Id_SedeGlobale is 1, only rows with idsedelocale above 1 are taken.
        If Id_SedeGlobale = 1 Then
        Ssql = Ssql & vbCrLf & " idsedelocale > 1 "
        Ssql = Ssql & vbCrLf & " and "
        End If

        ' When F_Coordinamento(Id_SedeGlobale) is True and Id_SedeGlobale differs from Id_sede,
        ' rows of Id_SedeGlobale itself are excluded too. Both filters can apply at once: with
        ' Id_SedeGlobale 1, Id_sede 4 and F_Coordinamento(1) True, the text becomes "idsedelocale
        ' > 1 and idsedelocale > 1 and not idsedelocale = 1 and NOT Exists".
        If F_Coordinamento(Id_SedeGlobale) And Not Id_SedeGlobale = Id_sede Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            Ssql = Ssql & vbCrLf & " and "
        End If
        Ssql = Ssql & vbCrLf & " NOT Exists ( select ComodoAutoNumberSede  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[info_amministrative]"
        Ssql = Ssql & vbCrLf & " where "
        ' The correlated subquery checks each source row's ComodoAutoNumberSede against the
        ' target, so running the import again inserts no row whose key is already there.
        Ssql = Ssql & vbCrLf & " ComodoAutoNumberSede = [" & DbSource & "].[dbo].[info_amministrative].ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & ")"
        CreaEseguiSpImport(Ssql)
        ' errorImp, read after CreaEseguiSpImport, chooses the path. When it is True, rows are
        ' copied one at a time below; otherwise the sub goes straight to AggiornaSynchro.
        If errorImp = True Then
            ' The row-by-row copy reads through CnS, opened on StringaSynchro, and writes through
            ' cn. Its queries use unqualified table names, so the databases involved come from
            ' those connections, not from DbOut or DbSource.
            CnS.Open(StringaSynchro)
            Ssql = "select * from info_amministrative"
            If Id_SedeGlobale = 1 Then
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " idsedelocale > 1 "
            End If
            If F_Coordinamento(Id_SedeGlobale) And Not Id_SedeGlobale = Id_sede Then
                ' These are the same filters as in the INSERT, but no NOT EXISTS follows, so the
                ' joining keyword must be chosen. It is " and " when the Id_SedeGlobale = 1 clause
                ' has already opened the WHERE, and " where " otherwise.
                Ssql = Ssql & vbCrLf & If(Id_SedeGlobale = 1, " and ", " where ") & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            End If
            rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            Dim v1 As Double
            Dim v2 As Double
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "info_amministrative"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                ' MoveLast followed by MoveFirst leaves the cursor back on the first row before
                ' the loop starts.
                rrcd0.MoveLast()
                ' v1 is the progress step per row. With ProgressBar1.Maximum 100 and 40 rows, v1
                ' is 2.5 and the bar reaches 100 on the last row. On an empty set this block is
                ' skipped and the loop does not run.
                v1 = CDbl(ImportaParziale.ProgressBar1.Maximum) / CDbl(rrcd0.RecordCount)
                v2 = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = v2
            End If
            ' Testing State as well as EOF keeps the loop from running when the Open above failed
            ' and the handler resumed past it.
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " info_amministrative"
                Ssql = Ssql & vbCrLf & " where "
                ' Looks up the target by the same key the INSERT uses. A matching row is
                ' overwritten; with no match, AddNew creates one.
                Ssql = Ssql & vbCrLf & " ComodoAutoNumberSede = " & rrcd0.Fields("ComodoAutoNumberSede").Value
                rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If
                rrcd1.Fields("IdInfo").Value = rrcd0.Fields("IdInfo").Value
                rrcd1.Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
                rrcd1.Fields("data").Value = rrcd0.Fields("data").Value
                rrcd1.Fields("Note").Value = rrcd0.Fields("Note").Value
                rrcd1.Fields("Montante").Value = rrcd0.Fields("Montante").Value
                rrcd1.Fields("Progressivo").Value = rrcd0.Fields("Progressivo").Value
                rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
                rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
                rrcd1.Update()
                ' Because errors resume at the next statement, a failed Update leaves rrcd1 still
                ' in edit mode. CancelUpdate drops those pending values so Close succeeds and the
                ' next row starts clean.
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()
                ' Resets to 0 only when the next step would pass Maximum. With Maximum 100 and v1
                ' 2.5, the sum reaches exactly 100 on row 40 and is not reset.
                If v2 + v1 > ImportaParziale.ProgressBar1.Maximum Then v2 = 0
                v2 = v2 + v1
                ImportaParziale.ProgressBar1.Value = v2
                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If
        ' Reached on both paths, and also after errors because the handler resumes. The label
        ' names DbOut and the table group.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Progetti - Info Amministrative", "")
Exit Sub
errori:
        MsgBox(Err.Description)
Resume Next
    End Sub
    ''' <summary>
    ''' Only Descrizione is copied, and the text itself is the key: a source description already
    ''' present in the target is skipped by the INSERT.
    ''' </summary>
    Public Sub Import_NaturaServizi(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo errori

        Err.Clear()
        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[NaturaServizi] ("
        Ssql = Ssql & vbCrLf & "Descrizione"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "Descrizione"
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[NaturaServizi]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " NOT Exists ( select Descrizione  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[NaturaServizi]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " Descrizione = [" & DbSource & "].[dbo].[NaturaServizi].Descrizione"
        Ssql = Ssql & vbCrLf & ")"
        CreaEseguiSpImport(Ssql)
        If errorImp = True Then
            CnS.Open(StringaSynchro)
            ' The fallback reads every NaturaServizi row, with none of the location filters used
            ' for info_amministrative.
            Ssql = "select * from NaturaServizi"

            rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            Dim v1 As Double
            Dim v2 As Double
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "NaturaServizi"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                v1 = CDbl(ImportaParziale.ProgressBar1.Maximum) / CDbl(rrcd0.RecordCount)
                v2 = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = v2
            End If
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " NaturaServizi"
                Ssql = Ssql & vbCrLf & " where "
                ' The description goes through Controlla_Likestringa before it is placed inside
                ' the LIKE quotes, and a matching target row is rewritten with the same
                ' descrizione. If several target rows match, rrcd1 sits on the first one and only
                ' that row is written.
                Ssql = Ssql & vbCrLf & " Descrizione like '" & Controlla_Likestringa(rrcd0.Fields("descrizione").Value) & "'"
                rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF Then
                    rrcd1.AddNew()

                End If
                rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value
                rrcd1.Update()
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()
                If v2 + v1 > ImportaParziale.ProgressBar1.Maximum Then v2 = 0
                v2 = v2 + v1
                ImportaParziale.ProgressBar1.Value = v2
                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Progetti - Natura Servizi", "")
Exit Sub
errori:
        MsgBox(Err.Description)
Resume Next

    End Sub
    ''' <summary>
    ''' NotaDescrizone rows are keyed by IdNota; IdNota and descrizione are copied.
    ''' </summary>
    Public Sub Import_NotaDescrizone(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo errori

        Err.Clear()
        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[NotaDescrizone] ("
        Ssql = Ssql & vbCrLf & "IdNota"
        Ssql = Ssql & vbCrLf & " ,descrizione"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdNota"
        Ssql = Ssql & vbCrLf & " ,descrizione"
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[NotaDescrizone]"
        Ssql = Ssql & vbCrLf & " where "
        ' Only notes with IdNota above 19999999999 are imported, on both paths. The same threshold
        ' appears four times in this module and must be changed in all four places together.
        Ssql = Ssql & vbCrLf & " idnota  > " & 19999999999.0
        Ssql = Ssql & vbCrLf & " and "
        Ssql = Ssql & vbCrLf & " NOT Exists ( select IdNota  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[NotaDescrizone]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IdNota = [" & DbSource & "].[dbo].[NotaDescrizone].IdNota"
        Ssql = Ssql & vbCrLf & ")"
        CreaEseguiSpImport(Ssql)
        If errorImp = True Then
            CnS.Open(StringaSynchro)
            Ssql = "select * from NotaDescrizone"
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " idnota  > " & 19999999999.0
            rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            Dim v1 As Double
            Dim v2 As Double
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "NotaDescrizone"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                v1 = CDbl(ImportaParziale.ProgressBar1.Maximum) / CDbl(rrcd0.RecordCount)
                v2 = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = v2
            End If
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " NotaDescrizone"
                Ssql = Ssql & vbCrLf & " where "
                ' A target row with the same IdNota is overwritten, so rerunning the fallback
                ' refreshes descriptions rather than adding copies.
                Ssql = Ssql & vbCrLf & " IdNota = " & rrcd0.Fields("IDNota").Value
                rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If
                rrcd1.Fields("IDNota").Value = rrcd0.Fields("IDNota").Value
                rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value
                rrcd1.Update()
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()
                If v2 + v1 > ImportaParziale.ProgressBar1.Maximum Then v2 = 0
                v2 = v2 + v1
                ImportaParziale.ProgressBar1.Value = v2
                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Note Debito - Descrizione", "")
Exit Sub
errori:
        MsgBox(Err.Description)
Resume Next

    End Sub
    ''' <summary>
    ''' NotaDettaglio holds several lines per IdNota, so IdNota alone cannot identify a row, and the
    ''' two paths deal with this differently.
    ''' </summary>
    Public Sub Import_NotaDettaglio(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo errori

        Err.Clear()
        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[NotaDettaglio] ("
        Ssql = Ssql & vbCrLf & "IdNota"
        Ssql = Ssql & vbCrLf & " ,PrezzoUnitario"
        Ssql = Ssql & vbCrLf & " ,AliquotaIva"
        Ssql = Ssql & vbCrLf & " ,TraIva"
        Ssql = Ssql & vbCrLf & " ,idProgetto"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,IdConto"
        Ssql = Ssql & vbCrLf & " ,QuotaDeduzione"
        Ssql = Ssql & vbCrLf & " ,TassoCambio"
        Ssql = Ssql & vbCrLf & " ,IdNotaDettaglio"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdNota"
        Ssql = Ssql & vbCrLf & " ,PrezzoUnitario"
        Ssql = Ssql & vbCrLf & " ,AliquotaIva"
        Ssql = Ssql & vbCrLf & " ,TraIva"
        Ssql = Ssql & vbCrLf & " ,idProgetto"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,IdConto"
        Ssql = Ssql & vbCrLf & " ,QuotaDeduzione"
        Ssql = Ssql & vbCrLf & " ,TassoCambio"
        Ssql = Ssql & vbCrLf & " ,IdNotaDettaglio"
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[NotaDettaglio]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " idnota  > " & 19999999999.0
        Ssql = Ssql & vbCrLf & " and "
        ' NOT EXISTS tests IdNota, so a note's lines are inserted only when the target has no
        ' lines at all for that note. A note already partly present gets nothing new from this
        ' INSERT.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select IdNota  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[NotaDettaglio]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IdNota = [" & DbSource & "].[dbo].[NotaDettaglio].IdNota"
        Ssql = Ssql & vbCrLf & ")"
        CreaEseguiSpImport(Ssql)
        If errorImp = True Then
            CnS.Open(StringaSynchro)
            Ssql = "select * from NotaDettaglio"
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " idnota  > " & 19999999999.0
            ' Ordering by IdNota and idAutonumber keeps each note's lines together in source
            ' order, which the Riga counter in the loop relies on.
            Ssql = Ssql & vbCrLf & " order by IdNota, idAutonumber"
            rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            Dim v1 As Double
            Dim v2 As Double
            ' NotaPrec starts at 0, so the first row, whose IdNota is above the threshold, always
            ' resets Riga.
            Dim NotaPrec As Double
            Dim Riga As Integer
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "NotaDettaglio"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                v1 = CDbl(ImportaParziale.ProgressBar1.Maximum) / CDbl(rrcd0.RecordCount)
                v2 = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = v2
            End If
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
                ' IdNotaDettaglio is 0 on every line, so the n-th detail line of a note is written
                ' over the n-th row the target holds for that note, or added as a new row.
                If rrcd0.Fields("IDNota").Value <> NotaPrec Then Riga = 0
                NotaPrec = rrcd0.Fields("IDNota").Value
                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " NotaDettaglio"
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " IdNota = " & rrcd0.Fields("IDNota").Value
                Ssql = Ssql & vbCrLf & " order by idAutonumber"
                rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                ' For the third line of a note (Riga 2), MoveNext runs twice. If the target holds
                ' two lines for that note, the cursor is now at EOF and AddNew appends; if it
                ' holds three, the third is overwritten. The EOF guard stops MoveNext from being
                ' called past the end.
                For k As Integer = 1 To Riga
                    If Not rrcd1.EOF Then rrcd1.MoveNext()
                Next
                ' Riga is raised before the write, so it already counts the lines handled so far
                ' for this note.
                Riga = Riga + 1
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If
                rrcd1.Fields("IDNota").Value = rrcd0.Fields("IDNota").Value
                rrcd1.Fields("PrezzoUnitario").Value = rrcd0.Fields("PrezzoUnitario").Value
                rrcd1.Fields("AliquotaIva").Value = rrcd0.Fields("AliquotaIva").Value
                rrcd1.Fields("TraIva").Value = rrcd0.Fields("TraIva").Value
                rrcd1.Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
                rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value
                rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                rrcd1.Fields("QuotaDeduzione").Value = rrcd0.Fields("QuotaDeduzione").Value
                rrcd1.Fields("TassoCambio").Value = rrcd0.Fields("TassoCambio").Value
                ' IdNotaDettaglio is copied as read and plays no part in choosing the target row.
                rrcd1.Fields("IdNotaDettaglio").Value = rrcd0.Fields("IdNotaDettaglio").Value
                rrcd1.Update()
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()
                If v2 + v1 > ImportaParziale.ProgressBar1.Maximum Then v2 = 0
                v2 = v2 + v1
                ImportaParziale.ProgressBar1.Value = v2
                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Note Debito - dettagli", "")
Exit Sub
errori:
        ' Unlike the other three handlers, this one has no Resume Next. After the message and
        ' ChiudiRecordsetImportHq1 the sub ends, so after any error the remaining rows and the
        ' AggiornaSynchro call are skipped.
        MsgBox(Err.Description)
        ChiudiRecordsetImportHq1()

    End Sub

End Module
