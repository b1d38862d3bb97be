' Copies the CondizioniPagamento, CondizioniPagamentoDecorrenza and CondizioniPagamentoTipoIncasso
' tables from a source database into a destination one, one public sub per table. Each sub first
' builds one INSERT ... SELECT and passes it to CreaEseguiSpImport. That statement adds only
' source rows whose ComodoAutoNumberSede is not yet in the destination, filtered by site using the
' shared Id_SedeGlobale, Is_Coordinamento and Id_sede values. A row-by-row ADODB copy then
' follows, reading through CnS and writing through cn. It inserts or overwrites rows matched on
' ComodoAutoNumberSede and advances the ImportaParziale progress bar, and it is gated by errorImp
' in two of the three subs. The subs share the module-level sSql, rrcd0 and rrcd1 and end by
' logging through AggiornaSynchro.
Partial Module ImportaInHq1

    ''' <summary>
    ''' DbSource and DbOut are concatenated unescaped between brackets into three-part table names.
    ''' Any runtime error shows a message box, and Resume Next carries on with the following
    ''' statement, so one failed Open or Update does not stop the sub.
    ''' </summary>
    Public Sub Import_CondizioniPagamento(ByRef DbOut As String, ByRef DbSource As String)
        Dim K As Double
        Dim Avanzamento As Double
        On Error GoTo errorHandler

        Err.Clear()
        ' sSql is a buffer shared with the other subs, so it is reset before building. Every
        ' fragment starts with vbCrLf, which keeps the keywords separated by whitespace.
        sSql = ""
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[CondizioniPagamento] ("
        sSql = sSql & vbCrLf & "Descrizione"
        sSql = sSql & vbCrLf & " ,NRrate"
        sSql = sSql & vbCrLf & " ,IDDecorrenza"
        sSql = sSql & vbCrLf & " ,Scadenza1"
        sSql = sSql & vbCrLf & " ,Scadenza2"
        sSql = sSql & vbCrLf & " ,Scadenza3"
        sSql = sSql & vbCrLf & " ,Scadenza4"
        sSql = sSql & vbCrLf & " ,Scadenza5"
        sSql = sSql & vbCrLf & " ,Scadenza6"
        sSql = sSql & vbCrLf & " ,Scadenza7"
        sSql = sSql & vbCrLf & " ,Scadenza8"
        sSql = sSql & vbCrLf & " ,Scadenza9"
        sSql = sSql & vbCrLf & " ,Scadenza10"
        sSql = sSql & vbCrLf & " ,Scadenza11"
        sSql = sSql & vbCrLf & " ,Scadenza12"
        sSql = sSql & vbCrLf & " ,Oltre12"
        sSql = sSql & vbCrLf & " ,IdTipoRimessa"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idsedelocale"
        sSql = sSql & vbCrLf & " ,RataAnticipo"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "Descrizione"
        sSql = sSql & vbCrLf & " ,NRrate"
        sSql = sSql & vbCrLf & " ,IDDecorrenza"
        sSql = sSql & vbCrLf & " ,Scadenza1"
        sSql = sSql & vbCrLf & " ,Scadenza2"
        sSql = sSql & vbCrLf & " ,Scadenza3"
        sSql = sSql & vbCrLf & " ,Scadenza4"
        sSql = sSql & vbCrLf & " ,Scadenza5"
        sSql = sSql & vbCrLf & " ,Scadenza6"
        sSql = sSql & vbCrLf & " ,Scadenza7"
        sSql = sSql & vbCrLf & " ,Scadenza8"
        sSql = sSql & vbCrLf & " ,Scadenza9"
        sSql = sSql & vbCrLf & " ,Scadenza10"
        sSql = sSql & vbCrLf & " ,Scadenza11"
        sSql = sSql & vbCrLf & " ,Scadenza12"
        sSql = sSql & vbCrLf & " ,Oltre12"
        sSql = sSql & vbCrLf & " ,IdTipoRimessa"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idsedelocale"
        sSql = sSql & vbCrLf & " ,RataAnticipo"
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[CondizioniPagamento]"
        ' The WHERE always ends with the NOT EXISTS test, and each optional site filter appends
        ' its own trailing "and" to chain into it. For example, Id_SedeGlobale = 1 with
        ' Is_Coordinamento false gives "where idsedelocale > 1 and NOT Exists (...)", and with no
        ' filter it is just "where NOT Exists (...)".
        sSql = sSql & vbCrLf & " where "
        If Id_SedeGlobale = 1 Then
            'SE LA SEDE SORGENTE E' GLOBALE IMPORTO TUTTE LE SEDI LOCALI
            sSql = sSql & vbCrLf & " idsedelocale > 1 "
            sSql = sSql & vbCrLf & " and "
        End If
        ' When both conditions hold, both filters are appended. With Id_SedeGlobale = 1 and
        ' Id_sede = 3 the clause reads "idsedelocale > 1 and idsedelocale > 1 and not idsedelocale
        ' = 1 and NOT Exists".
        If Is_Coordinamento = True Then
            If Id_SedeGlobale <> Id_sede Then
                'SEDE SORGENTE LOCALE SE COORDINAMENTO
                sSql = sSql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
                sSql = sSql & vbCrLf & " and "
            End If
        End If
        ' This test is correlated on ComodoAutoNumberSede, so rerunning the import never
        ' duplicates a row already in DbOut. Rows that are already present are left unchanged by
        ' this statement.
        sSql = sSql & vbCrLf & " NOT Exists ( select ComodoAutoNumberSede  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[CondizioniPagamento]"
        sSql = sSql & vbCrLf & " where "
        ' The outer table is named with its full three-part name because the subquery's table has
        ' the same name in DbOut. An unqualified column here would bind to the inner table
        ' instead.
        sSql = sSql & vbCrLf & " ComodoAutoNumberSede = [" & DbSource & "].[dbo].[CondizioniPagamento].ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & ")"
        ' Right after this call, errorImp decides whether the row-by-row copy runs.
        CreaEseguiSpImport(sSql)

        ' Unlike the INSERT, this path both adds missing rows and overwrites existing ones with
        ' source values. Table names are unqualified, so source and destination are the default
        ' databases of the CnS and cn connections.
        If errorImp Then
            CnS.Open(StringaSynchro)
            sSql = "select * from CondizioniPagamento"

            ' These are the same site filters as the INSERT, but with no NOT EXISTS tail, WHERE is
            ' added only when a filter applies. The second filter opens with " and" if the first
            ' already started the clause, otherwise with " where".
            If Id_SedeGlobale = 1 Then
                'SE LA SEDE SORGENTE E' GLOBALE IMPORTO TUTTE LE SEDI LOCALI
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " idsedelocale > 1"
            End If
            If Is_Coordinamento = True Then
                If Id_SedeGlobale <> Id_sede Then
                    'SEDE SORGENTE LOCALE SE COORDINAMENTO
                    sSql = sSql & vbCrLf & If(Id_SedeGlobale = 1, " and", " where") & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
                End If
            End If
            ' With a keyset cursor the row set is fixed at open, so moving to the last row makes
            ' RecordCount usable before the division below.
            rrcd0.Open(sSql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' On an empty result the progress setup is skipped, Avanzamento stays 0 and the loop
            ' never runs. So the division only happens when RecordCount is at least 1.
            If rrcd0.EOF = False Then
                ImportaParziale.Comunica.Text = "CondizioniPagamento"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                ' This is the step per row. For example, Maximum 100 over 400 rows gives 0.25, so
                ' the bar moves one unit every four rows.
                Avanzamento = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                K = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = CInt(K)
            End If

            ' The State check stops the loop from touching rrcd0 if its Open failed and Resume
            ' Next went on.
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso rrcd0.EOF = False
                sSql = "select * from "
                sSql = sSql & vbCrLf & " CondizioniPagamento"
                sSql = sSql & vbCrLf & " where "
                ' ComodoAutoNumberSede is concatenated unquoted, so it must be numeric. It is the
                ' key that links source and destination rows.
                sSql = sSql & vbCrLf & " ComodoAutoNumberSede =  " & rrcd0.Fields("ComodoAutoNumberSede").Value
                rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                ' EOF means there is no matching destination row, so a new one is added. Otherwise
                ' the first match is edited in place.
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If
                rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value
                rrcd1.Fields("NrRate").Value = rrcd0.Fields("NrRate").Value
                rrcd1.Fields("IDDecorrenza").Value = rrcd0.Fields("IDDecorrenza").Value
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

                ' Update commits the insert or edit. rrcd1 must be closed before the next
                ' iteration reopens it with a new query.
                rrcd1.Update()
                rrcd1.Close()

                ' K wraps to 0 instead of passing Maximum, so CInt(K) always stays a valid Value
                ' for the progress bar.
                If K + Avanzamento > ImportaParziale.ProgressBar1.Maximum Then
                    K = 0
                End If
                K = K + Avanzamento
                ImportaParziale.ProgressBar1.Value = CInt(K)
                rrcd0.MoveNext()
            Loop

            ' Both are closed only inside this branch, which leaves the shared objects free for
            ' the next sub.
            rrcd0.Close()
            CnS.Close()
        End If
        ' The log entry is written whether or not the fallback ran.
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Condizioni di Pagamento", "")

        Exit Sub
' Exit Sub above keeps normal flow out of this handler. After the message, execution resumes at
' the statement after the one that failed.
errorHandler:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' This follows the same pattern for CondizioniPagamentoDecorrenza. Here the row-by-row copy
    ''' runs every time, not only when errorImp is set, so existing destination rows are always
    ''' refreshed from the source.
    ''' </summary>
    Public Sub Import_CondizioniPagamentoDecorrenza(ByRef DbOut As String, ByRef DbSource As String)
        Dim K As Double
        Dim Avanzamento As Double
        On Error GoTo errorHandler

        Err.Clear()
        sSql = ""
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[CondizioniPagamentoDecorrenza] ("
        sSql = sSql & vbCrLf & "Descrizione"
        sSql = sSql & vbCrLf & " ,GiornoScadenza"
        sSql = sSql & vbCrLf & " ,GiornoScadenza1"
        sSql = sSql & vbCrLf & " ,GiornoScadenza2"
        sSql = sSql & vbCrLf & " ,GiornoScadenza3"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idsedelocale"
        sSql = sSql & vbCrLf & " ,mese1"
        sSql = sSql & vbCrLf & " ,mese2"
        sSql = sSql & vbCrLf & " ,mese3"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "Descrizione"
        sSql = sSql & vbCrLf & " ,GiornoScadenza"
        sSql = sSql & vbCrLf & " ,GiornoScadenza1"
        sSql = sSql & vbCrLf & " ,GiornoScadenza2"
        sSql = sSql & vbCrLf & " ,GiornoScadenza3"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idsedelocale"
        sSql = sSql & vbCrLf & " ,mese1"
        sSql = sSql & vbCrLf & " ,mese2"
        sSql = sSql & vbCrLf & " ,mese3"
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[CondizioniPagamentoDecorrenza]"
        sSql = sSql & vbCrLf & " where "
        If Id_SedeGlobale = 1 Then
            'SE LA SEDE SORGENTE E' GLOBALE IMPORTO TUTTE LE SEDI LOCALI
            sSql = sSql & vbCrLf & " idsedelocale > 1 "
            sSql = sSql & vbCrLf & " and "
        End If
        If Is_Coordinamento = True Then
            If Id_SedeGlobale <> Id_sede Then
                'SEDE SORGENTE LOCALE SE COORDINAMENTO
                sSql = sSql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
                sSql = sSql & vbCrLf & " and "
            End If
        End If
        sSql = sSql & vbCrLf & " NOT Exists ( select ComodoAutoNumberSede  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[CondizioniPagamentoDecorrenza]"
        sSql = sSql & vbCrLf & " where "
        ' As in the first sub, the three-part name ties the subquery to the outer source row.
        sSql = sSql & vbCrLf & " ComodoAutoNumberSede = [" & DbSource & "].[dbo].[CondizioniPagamentoDecorrenza].ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & ")"
        CreaEseguiSpImport(sSql)

        ' CnS is opened unconditionally here and closed just before the log call.
        CnS.Open(StringaSynchro)
        sSql = "select * from CondizioniPagamentoDecorrenza"

        If Id_SedeGlobale = 1 Then
            'SE LA SEDE SORGENTE E' GLOBALE IMPORTO TUTTE LE SEDI LOCALI
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " idsedelocale > 1"
        End If
        If Is_Coordinamento = True Then
            If Id_SedeGlobale <> Id_sede Then
                'SEDE SORGENTE LOCALE SE COORDINAMENTO
                sSql = sSql & vbCrLf & If(Id_SedeGlobale = 1, " and", " where") & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            End If
        End If
        rrcd0.Open(sSql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd0.EOF = False Then
            ImportaParziale.Comunica.Text = "CondizioniPagamentoDecorrenza"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True
            rrcd0.MoveLast()
            ' For example, Maximum 100 over 3 rows gives about 33.33. K then goes 33.3, 66.7, 100,
            ' and the bar shows 33, 67, 100.
            Avanzamento = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            K = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = CInt(K)
        End If

        Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso rrcd0.EOF = False
            sSql = "select * from "
            sSql = sSql & vbCrLf & " CondizioniPagamentoDecorrenza"
            sSql = sSql & vbCrLf & " where "
            ' The key is concatenated unquoted, the same as in Import_CondizioniPagamento.
            sSql = sSql & vbCrLf & " ComodoAutoNumberSede =" & rrcd0.Fields("ComodoAutoNumberSede").Value
            rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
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
            rrcd1.Fields("mese1").Value = rrcd0.Fields("mese1").Value
            rrcd1.Fields("mese2").Value = rrcd0.Fields("mese2").Value
            rrcd1.Fields("mese3").Value = rrcd0.Fields("mese3").Value

            rrcd1.Update()
            rrcd1.Close()

            ' This is the same wrap rule as in Import_CondizioniPagamento, keeping Value within
            ' Maximum.
            If K + Avanzamento > ImportaParziale.ProgressBar1.Maximum Then
                K = 0
            End If
            K = K + Avanzamento
            ImportaParziale.ProgressBar1.Value = CInt(K)
            rrcd0.MoveNext()
        Loop

        rrcd0.Close()
        CnS.Close()
        ' Because of Resume Next, this call is reached even if an earlier step raised an error.
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Condizioni di Pagamento - Decorrenze", "")

        Exit Sub
errorHandler:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' This copies CondizioniPagamentoTipoIncasso, moving only Descrizione, ComodoAutoNumberSede
    ''' and idsedelocale. It uses the same INSERT-then-fallback pattern, with the fallback gated by
    ''' errorImp.
    ''' </summary>
    Public Sub Import_CondizioniPagamentoTipoIncasso(ByRef DbOut As String, ByRef DbSource As String)
        Dim K As Double
        Dim Avanzamento As Double
        On Error GoTo errorHandler

        Err.Clear()
        sSql = ""
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[CondizioniPagamentoTipoIncasso] ("
        sSql = sSql & vbCrLf & "Descrizione"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idsedelocale"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "Descrizione"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idsedelocale"
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[CondizioniPagamentoTipoIncasso]"
        sSql = sSql & vbCrLf & " where "
        If Id_SedeGlobale = 1 Then
            'SE LA SEDE SORGENTE E' GLOBALE IMPORTO TUTTE LE SEDI LOCALI
            sSql = sSql & vbCrLf & " idsedelocale > 1 "
            sSql = sSql & vbCrLf & " and "
        End If
        If Is_Coordinamento = True Then
            If Id_SedeGlobale <> Id_sede Then
                'SEDE SORGENTE LOCALE SE COORDINAMENTO
                sSql = sSql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
                sSql = sSql & vbCrLf & " and "
            End If
        End If
        sSql = sSql & vbCrLf & " NOT Exists ( select ComodoAutoNumberSede  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[CondizioniPagamentoTipoIncasso]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " ComodoAutoNumberSede = [" & DbSource & "].[dbo].[CondizioniPagamentoTipoIncasso].ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & ")"
        ' As in the first sub, errorImp is read right after this call.
        CreaEseguiSpImport(sSql)

        If errorImp Then
            CnS.Open(StringaSynchro)
            sSql = "select * from CondizioniPagamentoTipoIncasso"

            If Id_SedeGlobale = 1 Then
                'SE LA SEDE SORGENTE E' GLOBALE IMPORTO TUTTE LE SEDI LOCALI
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " idsedelocale > 1"
            End If
            If Is_Coordinamento = True Then
                If Id_SedeGlobale <> Id_sede Then
                    'SEDE SORGENTE LOCALE SE COORDINAMENTO
                    sSql = sSql & vbCrLf & If(Id_SedeGlobale = 1, " and", " where") & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
                End If
            End If
            rrcd0.Open(sSql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd0.EOF = False Then
                ImportaParziale.Comunica.Text = "CondizioniPagamentoTipoIncasso"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                Avanzamento = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                K = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = CInt(K)
            End If

            ' Unlike the other two loops, this one tests only EOF, so it relies on rrcd0 having
            ' opened.
            Do While rrcd0.EOF = False
                sSql = "select * from "
                sSql = sSql & vbCrLf & " CondizioniPagamentoTipoIncasso"
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " ComodoAutoNumberSede =" & rrcd0.Fields("ComodoAutoNumberSede").Value
                ' The destination lookup goes through cn and is keyed on ComodoAutoNumberSede, as
                ' in the other subs.
                rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If
                rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value
                rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
                rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value

                rrcd1.Update()
                rrcd1.Close()

                If K + Avanzamento > ImportaParziale.ProgressBar1.Maximum Then
                    K = 0
                End If
                K = K + Avanzamento
                ImportaParziale.ProgressBar1.Value = CInt(K)
                rrcd0.MoveNext()
            Loop

            rrcd0.Close()
            CnS.Close()
        End If
        ' The log entry is written after the optional fallback, with the message naming DbOut.
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Condizioni di Pagamento - Tipi di Incasso", "")

        Exit Sub
errorHandler:
        MsgBox(Err.Description)
        Resume Next
    End Sub
End Module
