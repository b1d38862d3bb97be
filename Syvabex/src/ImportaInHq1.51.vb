' Copies tipocontributo rows from a source database into an output database, first with one INSERT
' ... SELECT that adds only the ids not already present. When errorImp is True after
' CreaEseguiSpImport, it falls back to reading the rows through CnS and upserting each one through
' cn, showing progress on the ImportaParziale form. Both paths filter idsedelocale using the
' shared Id_SedeGlobale, Id_sede and F_Coordinamento. AggiornaSynchro then logs the run, and any
' error is shown in a message box before execution resumes at the next statement.
Partial Module ImportaInHq1

    Public Sub Import_tipocontributo(ByRef DbOut As String, ByRef DbSource As String)
        'Classe Tabella: tipocontributo
        Dim I As Double
        Dim A As Double
        On Error GoTo errori
        Err.Clear()

        Ssql = ""
        ' Each database name goes in brackets with any "]" doubled, so it stays one identifier.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(DbOut, "]", "]]") & "].[dbo].[tipocontributo] ("
        Ssql = Ssql & vbCrLf & "IdTipoContributo"
        Ssql = Ssql & vbCrLf & " ,TipoContributo"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " )"

        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdTipoContributo"
        Ssql = Ssql & vbCrLf & " ,TipoContributo"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " from [" & Replace(DbSource, "]", "]]") & "].[dbo].[tipocontributo]"
        ' The clause always ends with the NOT EXISTS test, so each optional filter adds its own
        ' trailing "and". For example, Id_SedeGlobale = 1 gives "where idsedelocale > 1 and NOT
        ' Exists(...)".
        Ssql = Ssql & vbCrLf & " where "
        If Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 "
            Ssql = Ssql & vbCrLf & " and "
        End If
        If F_Coordinamento(Id_SedeGlobale) And Id_SedeGlobale <> Id_sede Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            Ssql = Ssql & vbCrLf & " and "
        End If
        Ssql = Ssql & vbCrLf & " NOT Exists ( select IdTipoContributo  "
        Ssql = Ssql & vbCrLf & " from [" & Replace(DbOut, "]", "]]") & "].[dbo].[tipocontributo]"
        Ssql = Ssql & vbCrLf & " where "
        ' This subquery refers to the outer source row, so rows whose id already exists in the
        ' output are skipped and never updated.
        Ssql = Ssql & vbCrLf & " IdTipoContributo = [" & Replace(DbSource, "]", "]]") & "].[dbo].[tipocontributo].IdTipoContributo"
        Ssql = Ssql & vbCrLf & ")"
        CreaEseguiSpImport(Ssql)
        If errorImp = True Then
            CnS.Open(StringaSynchro)
            Ssql = "select * from tipocontributo"
            If Id_SedeGlobale = 1 Then
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " idsedelocale > 1 "
            End If
            If F_Coordinamento(Id_SedeGlobale) And Id_SedeGlobale <> Id_sede Then
                ' When Id_SedeGlobale = 1 a where clause already exists, so "and" joins this
                ' filter; otherwise "where" starts it.
                Ssql = Ssql & vbCrLf & If(Id_SedeGlobale = 1, " and", " where") & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            End If
            rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd0.EOF = False Then
                ImportaParziale.Comunica.Text = "tipocontributo"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                I = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                A = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = A
            End If
            ' The State check also ends the loop if the Open above failed and the error handler
            ' resumed.
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso rrcd0.EOF = False
                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " tipocontributo"
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " IdTipoContributo = " & rrcd0!IdTipoContributo
                rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                ' An id missing from the target gets a new row; an existing one is overwritten
                ' field by field.
                If rrcd1.EOF = True Then
                    rrcd1.AddNew()
                End If
                rrcd1!IdTipoContributo = rrcd0!IdTipoContributo
                rrcd1!TipoContributo = rrcd0!TipoContributo
                rrcd1!ComodoAutoNumberSede = rrcd0!ComodoAutoNumberSede
                rrcd1!idsedelocale = rrcd0!idsedelocale
                rrcd1.Update()
                ' If Update raised an error and execution resumed, this drops the pending edit so
                ' Close can run.
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()
                ' The bar wraps to zero rather than passing Maximum, which Value would reject.
                If A + I > ImportaParziale.ProgressBar1.Maximum Then
                    A = 0
                End If
                A = A + I
                ImportaParziale.ProgressBar1.Value = A
                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Tipi Contributi", "")
        Exit Sub
errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub
End Module
