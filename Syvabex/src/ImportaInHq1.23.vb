' Copies three payment-term tables (terms, due-date start rules and collection types) from the
' DbSource database into DbOut, using one Sub per table built on the same pattern. Each Sub first
' runs a single INSERT ... SELECT that adds only the source rows whose ComodoAutoNumberSede is not
' yet in the target, filtered by site through Id_SedeGlobale, Id_sede and F_Coordinamento. It can
' then walk the source rows with ADO recordsets read through CnS and upsert each one by
' ComodoAutoNumberSede through cn, advancing the ImportaParziale progress bar. The Subs share the
' module-level Ssql, rrcd0, rrcd1, CnS and cn, so they must run one at a time; each closes its
' recordsets and CnS before returning.
Imports System.Data.OleDb
Imports ADODB
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Management

Partial Module ImportaInHq1
    ''' <summary>
    ''' Copies CondizioniPagamento rows from DbSource to DbOut. Both arguments are database names
    ''' placed inside square brackets in three-part table names, and neither is changed even though
    ''' they are passed ByRef.
    ''' </summary>
    Public Sub Import_CondizioniPagamento(ByRef DbOut As String, ByRef DbSource As String)
        ' rowP holds the bar position as a Double, and Incremento is one row's share of the bar's
        ' Maximum.
        Dim rowP As Double
        Dim Incremento As Double

        ' Any failing statement jumps to errori, which shows the message and resumes at the
        ' statement after the failing one, so a failed open or update does not end the Sub.
        On Error GoTo errori
        Err.Clear()
        Ssql = ""
        ' The column list and the SELECT list name the same twenty columns in the same order. Both
        ' lists must be changed together, or values land in the wrong columns.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[CondizioniPagamento] ("
        Ssql = Ssql & vbCrLf & "Descrizione"
        Ssql = Ssql & vbCrLf & " ,NRrate"
        Ssql = Ssql & vbCrLf & " ,IDDecorrenza"
        Ssql = Ssql & vbCrLf & " ,Scadenza1"
        Ssql = Ssql & vbCrLf & " ,Scadenza2"
        Ssql = Ssql & vbCrLf & " ,Scadenza3"
        Ssql = Ssql & vbCrLf & " ,Scadenza4"
        Ssql = Ssql & vbCrLf & " ,Scadenza5"
        Ssql = Ssql & vbCrLf & " ,Scadenza6"
        Ssql = Ssql & vbCrLf & " ,Scadenza7"
        Ssql = Ssql & vbCrLf & " ,Scadenza8"
        Ssql = Ssql & vbCrLf & " ,Scadenza9"
        Ssql = Ssql & vbCrLf & " ,Scadenza10"
        Ssql = Ssql & vbCrLf & " ,Scadenza11"
        Ssql = Ssql & vbCrLf & " ,Scadenza12"
        Ssql = Ssql & vbCrLf & " ,Oltre12"
        Ssql = Ssql & vbCrLf & " ,IdTipoRimessa"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idsedelocale"
        Ssql = Ssql & vbCrLf & " ,RataAnticipo"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "Descrizione"
        Ssql = Ssql & vbCrLf & " ,NRrate"
        Ssql = Ssql & vbCrLf & " ,IDDecorrenza"
        Ssql = Ssql & vbCrLf & " ,Scadenza1"
        Ssql = Ssql & vbCrLf & " ,Scadenza2"
        Ssql = Ssql & vbCrLf & " ,Scadenza3"
        Ssql = Ssql & vbCrLf & " ,Scadenza4"
        Ssql = Ssql & vbCrLf & " ,Scadenza5"
        Ssql = Ssql & vbCrLf & " ,Scadenza6"
        Ssql = Ssql & vbCrLf & " ,Scadenza7"
        Ssql = Ssql & vbCrLf & " ,Scadenza8"
        Ssql = Ssql & vbCrLf & " ,Scadenza9"
        Ssql = Ssql & vbCrLf & " ,Scadenza10"
        Ssql = Ssql & vbCrLf & " ,Scadenza11"
        Ssql = Ssql & vbCrLf & " ,Scadenza12"
        Ssql = Ssql & vbCrLf & " ,Oltre12"
        Ssql = Ssql & vbCrLf & " ,IdTipoRimessa"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idsedelocale"
        Ssql = Ssql & vbCrLf & " ,RataAnticipo"
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[CondizioniPagamento]"
        ' The WHERE keyword is always written. Each optional site filter ends with "and", and the
        ' NOT EXISTS clause below always completes the condition.
        Ssql = Ssql & vbCrLf & " where "
        ' At site 1, only rows whose idsedelocale is above 1 are taken.
        If Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 "
            Ssql = Ssql & vbCrLf & " and "
        End If
        ' When the global site passes F_Coordinamento and differs from Id_sede, rows from site 1
        ' and from the global site itself are left out. Both filters can apply together:
        ' Id_SedeGlobale = 1 with F_Coordinamento(1) true and Id_sede = 2 gives "idsedelocale > 1
        ' and idsedelocale > 1 and not idsedelocale = 1 and NOT Exists(...)".
        If F_Coordinamento(Id_SedeGlobale) And Not Id_SedeGlobale = Id_sede Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            Ssql = Ssql & vbCrLf & " and "
        End If
        ' Skips source rows whose ComodoAutoNumberSede already exists in the target, so a rerun
        ' does not insert them twice. The match is on that key alone, whatever the idsedelocale of
        ' either row.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select ComodoAutoNumberSede  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[CondizioniPagamento]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " ComodoAutoNumberSede = [" & DbSource & "].[dbo].[CondizioniPagamento].ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpImport(Ssql)

        ' The row-by-row pass runs only when errorImp is True after CreaEseguiSpImport returns.
        If errorImp Then
            ' Reads through CnS, opened from StringaSynchro, and writes through cn. The table
            ' names are unqualified, so each resolves in the default database of its own
            ' connection.
            CnS.Open(StringaSynchro)
            ' Uses the same site filters as the INSERT but without NOT EXISTS, so rows already in
            ' the target are read too and overwritten below.
            Ssql = "select * from CondizioniPagamento"
            If Id_SedeGlobale = 1 Then
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " idsedelocale > 1"
            End If
            If F_Coordinamento(Id_SedeGlobale) And Not Id_SedeGlobale = Id_sede Then
                ' The first filter may already have opened the WHERE, so the connector is "and"
                ' when Id_SedeGlobale is 1 and "where" otherwise.
                Ssql = Ssql & vbCrLf & If(Id_SedeGlobale = 1, " and ", " where ") & "idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            End If

            ' A keyset cursor allows the MoveLast and MoveFirst calls below and gives a usable
            ' RecordCount.
            rrcd0.Open(Ssql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' When no source row matches, the bar is left alone, Incremento stays 0 and the loop
            ' is skipped.
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "CondizioniPagamento"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                ' Moving to the last row before reading RecordCount makes the count cover every
                ' row, and MoveFirst then rewinds for the loop. For example, a Maximum of 100 with
                ' 8 rows gives an Incremento of 12.5.
                rrcd0.MoveLast()
                Incremento = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                rowP = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = rowP
            End If
            Do While Not rrcd0.EOF
                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " CondizioniPagamento"
                Ssql = Ssql & vbCrLf & " where "
                ' The key is concatenated without quotes, so ComodoAutoNumberSede must be numeric
                ' for this query to be valid.
                Ssql = Ssql & vbCrLf & " ComodoAutoNumberSede =  " & rrcd0.Fields("ComodoAutoNumberSede").Value
                rrcd1.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' This is an upsert: with no target row for the key a new one is added, otherwise
                ' the current matching row is overwritten field by field.
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If
                rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value
                rrcd1.Fields("NRrate").Value = rrcd0.Fields("NRrate").Value
                rrcd1.Fields("idDecorrenza").Value = rrcd0.Fields("idDecorrenza").Value
                rrcd1.Fields("Scadenza1").Value = rrcd0.Fields("Scadenza1").Value
                rrcd1.Fields("Scadenza2").Value = rrcd0.Fields("Scadenza2").Value
                rrcd1.Fields("Scadenza3").Value = rrcd0.Fields("Scadenza3").Value
                rrcd1.Fields("Scadenza4").Value = rrcd0.Fields("Scadenza4").Value
                rrcd1.Fields("Scadenza5").Value = rrcd0.Fields("Scadenza5").Value
                rrcd1.Fields("Scadenza6").Value = rrcd0.Fields("Scadenza6").Value
                rrcd1.Fields("Scadenza7").Value = rrcd0.Fields("Scadenza7").Value
                rrcd1.Fields("Scadenza8").Value = rrcd0.Fields("Scadenza8").Value
                rrcd1.Fields("Scadenza9").Value = rrcd0.Fields("Scadenza9").Value
                rrcd1.Fields("Scadenza10").Value = rrcd0.Fields("Scadenza10").Value
                rrcd1.Fields("Scadenza11").Value = rrcd0.Fields("Scadenza11").Value
                rrcd1.Fields("Scadenza12").Value = rrcd0.Fields("Scadenza12").Value
                rrcd1.Fields("Oltre12").Value = rrcd0.Fields("Oltre12").Value
                rrcd1.Fields("IdTipoRimessa").Value = rrcd0.Fields("IdTipoRimessa").Value
                rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
                rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
                rrcd1.Fields("RataAnticipo").Value = rrcd0.Fields("RataAnticipo").Value
                ' Update writes the new or changed row. Closing rrcd1 on each pass lets the same
                ' recordset object be reopened for the next key.
                rrcd1.Update()
                rrcd1.Close()
                ' rowP restarts at 0 before a step would pass Maximum, because a ProgressBar Value
                ' above Maximum throws. With 8 rows and a Maximum of 100, the steps of 12.5 reach
                ' exactly 100 and never reset. Value takes an Integer, so 12.5 is stored as 12 and
                ' 37.5 as 38.
                If rowP + Incremento > ImportaParziale.ProgressBar1.Maximum Then rowP = 0
                rowP += Incremento
                ImportaParziale.ProgressBar1.Value = rowP
                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If
        ' Reached whether or not the fallback ran, and also after a handled error, because Resume
        ' Next continues down to this call. The text names DbOut and the table group.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Condizioni di Pagamento", "")
        Exit Sub
errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Copies CondizioniPagamentoDecorrenza, ten columns, with the same bulk INSERT, site filters
    ''' and NOT EXISTS key check as Import_CondizioniPagamento.
    ''' </summary>
    Public Sub Import_CondizioniPagamentoDecorrenza(ByRef DbOut As String, ByRef DbSource As String)
        Dim rowP As Double
        Dim Incremento As Double

        On Error GoTo errori
        Err.Clear()
        Ssql = ""
        ' As in the first Sub, the column list and the SELECT list must stay in the same order.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[CondizioniPagamentoDecorrenza] ("
        Ssql = Ssql & vbCrLf & "Descrizione"
        Ssql = Ssql & vbCrLf & " ,GiornoScadenza"
        Ssql = Ssql & vbCrLf & " ,GiornoScadenza1"
        Ssql = Ssql & vbCrLf & " ,GiornoScadenza2"
        Ssql = Ssql & vbCrLf & " ,GiornoScadenza3"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idsedelocale"
        Ssql = Ssql & vbCrLf & " ,mese1"
        Ssql = Ssql & vbCrLf & " ,mese2"
        Ssql = Ssql & vbCrLf & " ,mese3"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "Descrizione"
        Ssql = Ssql & vbCrLf & " ,GiornoScadenza"
        Ssql = Ssql & vbCrLf & " ,GiornoScadenza1"
        Ssql = Ssql & vbCrLf & " ,GiornoScadenza2"
        Ssql = Ssql & vbCrLf & " ,GiornoScadenza3"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idsedelocale"
        Ssql = Ssql & vbCrLf & " ,mese1"
        Ssql = Ssql & vbCrLf & " ,mese2"
        Ssql = Ssql & vbCrLf & " ,mese3"
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[CondizioniPagamentoDecorrenza]"
        Ssql = Ssql & vbCrLf & " where "
        If Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 "
            Ssql = Ssql & vbCrLf & " and "
        End If
        If F_Coordinamento(Id_SedeGlobale) And Not Id_SedeGlobale = Id_sede Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            Ssql = Ssql & vbCrLf & " and "
        End If
        Ssql = Ssql & vbCrLf & " NOT Exists ( select ComodoAutoNumberSede  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[CondizioniPagamentoDecorrenza]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " ComodoAutoNumberSede = [" & DbSource & "].[dbo].[CondizioniPagamentoDecorrenza].ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpImport(Ssql)

        ' This row-by-row pass is not gated on errorImp, so after the bulk insert every filtered
        ' source row is read again and upserted into the target through cn.
        CnS.Open(StringaSynchro)
        Ssql = "select * from CondizioniPagamentoDecorrenza"
        If Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " idsedelocale > 1"
        End If
        If F_Coordinamento(Id_SedeGlobale) And Not Id_SedeGlobale = Id_sede Then
            ' The connector is "and" only if the site-1 filter already wrote "where".
            Ssql = Ssql & vbCrLf & If(Id_SedeGlobale = 1, " and ", " where ") & "idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
        End If

        rrcd0.Open(Ssql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            ImportaParziale.Comunica.Text = "CondizioniPagamentoDecorrenza"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True
            rrcd0.MoveLast()
            Incremento = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            rowP = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = rowP
        End If
        Do While Not rrcd0.EOF
            Ssql = "select * from "
            Ssql = Ssql & vbCrLf & " CondizioniPagamentoDecorrenza"
            Ssql = Ssql & vbCrLf & " where "
            ' Looks up the target row by the unquoted numeric key, then adds or overwrites it as
            ' in Import_CondizioniPagamento.
            Ssql = Ssql & vbCrLf & " ComodoAutoNumberSede =" & rrcd0.Fields("ComodoAutoNumberSede").Value
            rrcd1.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd1.EOF Then
                rrcd1.AddNew()
            End If
            rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value
            rrcd1.Fields("GiornoScadenza").Value = rrcd0.Fields("GiornoScadenza").Value
            rrcd1.Fields("GiornoScadenza1").Value = rrcd0.Fields("GiornoScadenza1").Value
            rrcd1.Fields("GiornoScadenza2").Value = rrcd0.Fields("GiornoScadenza2").Value
            rrcd1.Fields("GiornoScadenza3").Value = rrcd0.Fields("GiornoScadenza3").Value
            rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
            rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
            rrcd1.Fields("Mese1").Value = rrcd0.Fields("Mese1").Value
            rrcd1.Fields("Mese2").Value = rrcd0.Fields("Mese2").Value
            rrcd1.Fields("Mese3").Value = rrcd0.Fields("Mese3").Value
            rrcd1.Update()
            rrcd1.Close()
            ' Keeps the bar Value within Maximum in the same way as the first Sub.
            If rowP + Incremento > ImportaParziale.ProgressBar1.Maximum Then rowP = 0
            rowP += Incremento
            ImportaParziale.ProgressBar1.Value = rowP
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        CnS.Close()
        ' Also reached after a handled error, because Resume Next continues to this call.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Condizioni di Pagamento - Decorrenze", "")
        Exit Sub
errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Copies CondizioniPagamentoTipoIncasso, which has only a description plus the key and site
    ''' columns. It uses the same bulk insert and the same errorImp-gated upsert pass as
    ''' Import_CondizioniPagamento.
    ''' </summary>
    Public Sub Import_CondizioniPagamentoTipoIncasso(ByRef DbOut As String, ByRef DbSource As String)
        Dim rowP As Double
        Dim Incremento As Double

        On Error GoTo errori
        Err.Clear()
        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[CondizioniPagamentoTipoIncasso] ("
        Ssql = Ssql & vbCrLf & "Descrizione"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idsedelocale"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "Descrizione"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idsedelocale"
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[CondizioniPagamentoTipoIncasso]"
        Ssql = Ssql & vbCrLf & " where "
        If Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 "
            Ssql = Ssql & vbCrLf & " and "
        End If
        ' Excludes site 1 and the global site itself when the global site passes F_Coordinamento
        ' and differs from Id_sede.
        If F_Coordinamento(Id_SedeGlobale) And Not Id_SedeGlobale = Id_sede Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            Ssql = Ssql & vbCrLf & " and "
        End If
        ' Only keys missing from the target are inserted, so running the Sub again adds nothing
        ' for rows already copied.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select ComodoAutoNumberSede  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[CondizioniPagamentoTipoIncasso]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " ComodoAutoNumberSede = [" & DbSource & "].[dbo].[CondizioniPagamentoTipoIncasso].ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpImport(Ssql)

        ' The upsert pass below runs only when errorImp is True after the bulk insert.
        If errorImp Then
            CnS.Open(StringaSynchro)
            Ssql = "select * from CondizioniPagamentoTipoIncasso"
            If Id_SedeGlobale = 1 Then
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " idsedelocale > 1"
            End If
            If F_Coordinamento(Id_SedeGlobale) And Not Id_SedeGlobale = Id_sede Then
                Ssql = Ssql & vbCrLf & If(Id_SedeGlobale = 1, " and ", " where ") & "idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            End If

            rrcd0.Open(Ssql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "CondizioniPagamentoTipoIncasso"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                Incremento = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                rowP = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = rowP
            End If
            Do While Not rrcd0.EOF
                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " CondizioniPagamentoTipoIncasso"
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " ComodoAutoNumberSede =" & rrcd0.Fields("ComodoAutoNumberSede").Value
                rrcd1.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If
                ' Only three columns are set. On a newly added row, any other target column is
                ' left to the database.
                rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value
                rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
                rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
                rrcd1.Update()
                rrcd1.Close()
                If rowP + Incremento > ImportaParziale.ProgressBar1.Maximum Then rowP = 0
                rowP += Incremento
                ImportaParziale.ProgressBar1.Value = rowP
                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If
        ' Called whether or not the upsert pass ran.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Condizioni di Pagamento - Tipi di Incasso", "")
        Exit Sub
errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Module
