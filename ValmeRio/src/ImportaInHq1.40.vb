' Copies payment header rows of the PercipientiTestaPagamento table from a source database into an
' output database with one set-based INSERT ... SELECT, run through CreaEseguiSpImport. When
' errorImp comes back True, it falls back to copying row by row through ADODB recordsets,
' inserting or overwriting each row matched on ComodoAutoNumberSede and advancing a progress bar
' on the ImportaParziale form. Both paths share the module-level sSql buffer, the site flags and
' the recordsets rrcd0 and rrcd1. A successful run ends by recording the import with
' AggiornaSynchro.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module ImportaInHq1
    ''' <summary>
    ''' DbOut and DbSource are placed inside square brackets as database names in every three-part
    ''' table name, so they must be bare database names.
    ''' </summary>
    Public Sub Import_PercipientiTestaPagamento(ByRef DbOut As String, ByRef DbSource As String)

        ' mx is the progress step per record and s is the running bar value.
        Dim mx As Double
        Dim s As Double
        ' Any runtime error jumps to errori, which shows the message and continues at Chiudi, so
        ' AggiornaSynchro is skipped on that path.
        On Error GoTo errori

        Err.Clear()
        sSql = ""
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[PercipientiTestaPagamento] ("
        sSql = sSql & vbCrLf & "IdPercipienti"
        sSql = sSql & vbCrLf & " ,IDConto"
        sSql = sSql & vbCrLf & " ,IDgruppo"
        sSql = sSql & vbCrLf & " ,ImportoPrelievi"
        sSql = sSql & vbCrLf & " ,EuroPrelievi"
        sSql = sSql & vbCrLf & " ,Description"
        sSql = sSql & vbCrLf & " ,Ref_Nr"
        sSql = sSql & vbCrLf & " ,DataReport"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " ,numerotransazione"
        sSql = sSql & vbCrLf & " ,Idsede"
        sSql = sSql & vbCrLf & " ,idvaluta"
        sSql = sSql & vbCrLf & " ,idprogettorendiconto"
        sSql = sSql & vbCrLf & " ,Datapagamento"
        sSql = sSql & vbCrLf & " ,IdSedeAmm"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "IdPercipienti"
        sSql = sSql & vbCrLf & " ,IDConto"
        sSql = sSql & vbCrLf & " ,IDgruppo"
        sSql = sSql & vbCrLf & " ,ImportoPrelievi"
        sSql = sSql & vbCrLf & " ,EuroPrelievi"
        sSql = sSql & vbCrLf & " ,Description"
        sSql = sSql & vbCrLf & " ,Ref_Nr"
        sSql = sSql & vbCrLf & " ,DataReport"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " ,numerotransazione"
        sSql = sSql & vbCrLf & " ,Idsede"
        sSql = sSql & vbCrLf & " ,idvaluta"
        sSql = sSql & vbCrLf & " ,idprogettorendiconto"
        sSql = sSql & vbCrLf & " ,Datapagamento"
        sSql = sSql & vbCrLf & " ,IdSedeAmm"

        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[PercipientiTestaPagamento]"
        sSql = sSql & vbCrLf & " where "
        ' Each site filter ends with " and " so the date test below completes the clause; with
        ' Id_SedeGlobale 3, Is_Coordinamento True and Id_sede 1 the clause reads "idsedelocale > 1
        ' and not idsedelocale = 3 and Datapagamento > ...".
        If Id_SedeGlobale = 1 Then
            sSql = sSql & vbCrLf & " idsedelocale > 1 "
            sSql = sSql & vbCrLf & " and "
        End If
        If Is_Coordinamento = True And Not Id_SedeGlobale = Id_sede Then
            sSql = sSql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            sSql = sSql & vbCrLf & " and "
        End If
        ' Both date tests must hold, so only payments dated after the later of the balance date
        ' and the site's reference date are copied.
        sSql = sSql & vbCrLf & " Datapagamento > " & StringaData(F_DataBilancio)
        sSql = sSql & vbCrLf & " and Datapagamento > " & StringaData(LaDataDefSede(C_Sede))
        sSql = sSql & vbCrLf & " and "
        ' A payment is copied only when its IdPercipienti header already exists in the output
        ' database, and only when its ComodoAutoNumberSede is not already there, so a rerun skips
        ' rows it has already copied.
        sSql = sSql & vbCrLf & " Exists ( select IdPercipienti  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[PercipientiTesta]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " IdPercipienti = [" & DbSource & "].[dbo].[PercipientiTestaPagamento].IdPercipienti"
        sSql = sSql & vbCrLf & ")"
        sSql = sSql & vbCrLf & " and "
        sSql = sSql & vbCrLf & " NOT Exists ( select ComodoAutoNumberSede  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[PercipientiTestaPagamento]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " ComodoAutoNumberSede = [" & DbSource & "].[dbo].[PercipientiTestaPagamento].ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & ")"


        CreaEseguiSpImport(sSql)
        ' The fallback reads with the same site and date filters but without the two Exists tests;
        ' existing rows are instead found and overwritten by ComodoAutoNumberSede.
        If errorImp = True Then
            CnS.Open(StringaSynchro)
            sSql = "select * from PercipientiTestaPagamento"
            sSql = sSql & vbCrLf & " where "
            If Id_SedeGlobale = 1 Then
                sSql = sSql & vbCrLf & " idsedelocale > 1 "
                sSql = sSql & vbCrLf & " and "
            End If
            If Is_Coordinamento = True And Not Id_SedeGlobale = Id_sede Then
                sSql = sSql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
                sSql = sSql & vbCrLf & " and "
            End If
            sSql = sSql & vbCrLf & " Datapagamento > " & StringaData(F_DataBilancio)
            sSql = sSql & vbCrLf & " and Datapagamento > " & StringaData(LaDataDefSede(C_Sede))

            rrcd0.Open(sSql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd0.EOF = False Then

                ImportaParziale.Comunica.Text = "PercipientiTestaPagamento"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                ' Moving to the last record before reading RecordCount and then back to the first
                ' sets up the loop from the start; with a Maximum of 100 and 400 rows, each row
                ' adds 0.25.
                rrcd0.MoveLast()


                mx = (ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount)
                s = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = s
            End If

            ' The loop also runs when the first Open returns no rows, in which case its condition
            ' is false at once.
            Do While rrcd0.EOF = False


                sSql = "select * from "
                sSql = sSql & vbCrLf & " PercipientiTestaPagamento"
                sSql = sSql & vbCrLf & " where "
                ' The key is appended unquoted, so ComodoAutoNumberSede is used as a numeric
                ' value.
                sSql = sSql & vbCrLf & " ComodoAutoNumberSede = " & rrcd0("ComodoAutoNumberSede").Value
                rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                ' With no match a new row is added; otherwise every listed field of the found row
                ' is overwritten.
                If rrcd1.EOF = True Then
                    rrcd1.AddNew()
                End If
                rrcd1("IdPercipienti").Value = rrcd0("IdPercipienti").Value
                rrcd1("idconto").Value = rrcd0("idconto").Value
                rrcd1("IdGruppo").Value = rrcd0("IdGruppo").Value
                rrcd1("importoprelievi").Value = rrcd0("importoprelievi").Value
                rrcd1("europrelievi").Value = rrcd0("europrelievi").Value
                rrcd1("Description").Value = rrcd0("Description").Value
                rrcd1("ref_nr").Value = rrcd0("ref_nr").Value
                rrcd1("datareport").Value = rrcd0("datareport").Value
                rrcd1("ComodoAutoNumberSede").Value = rrcd0("ComodoAutoNumberSede").Value
                rrcd1("idsedelocale").Value = rrcd0("idsedelocale").Value
                rrcd1("numerotransazione").Value = rrcd0("numerotransazione").Value
                rrcd1("idsede").Value = rrcd0("idsede").Value
                rrcd1("IdValuta").Value = rrcd0("IdValuta").Value
                rrcd1("idprogettorendiconto").Value = rrcd0("idprogettorendiconto").Value
                rrcd1("DataPagamento").Value = rrcd0("DataPagamento").Value
                rrcd1("IdSedeAmm").Value = rrcd0("IdSedeAmm").Value


                rrcd1.Update()
                ' If the record is still being edited after Update, CancelUpdate discards the
                ' pending change so that Close can proceed.
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()

                ' The bar restarts from zero instead of passing its Maximum.
                If (s + mx) > ImportaParziale.ProgressBar1.Maximum Then s = 0
                s = s + mx
                ImportaParziale.ProgressBar1.Value = s
                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If
        ' The sync is logged after either path.
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Percipienti - Pagamenti", "")

        Exit Sub
errori:
        MsgBox(Err.Description)
        Resume Chiudi
Chiudi:
        ' Errors are ignored during cleanup so that each close is still attempted.
        On Error Resume Next
        If rrcd1.State <> ADODB.ObjectStateEnum.adStateClosed Then
            rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
        If rrcd0.State <> ADODB.ObjectStateEnum.adStateClosed Then rrcd0.Close()
        ' CnS is only opened on the fallback path, so it is closed only when errorImp is set.
        If errorImp And CnS.State <> ADODB.ObjectStateEnum.adStateClosed Then CnS.Close()

    End Sub
End Module
