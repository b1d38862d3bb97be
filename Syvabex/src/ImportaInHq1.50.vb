' Copies four reference tables (stati, tipi_di_conto, ContiTitoli, tipo_infoamministrative) from a
' source SQL Server database into a target database. Each import first builds one INSERT ...
' SELECT in the shared Ssql and runs it through CreaEseguiSpImport; that statement adds source
' rows whose key is not yet in the target, filtered by idsedelocale according to Id_SedeGlobale.
' Three of the imports can then make a second, row-by-row pass: they read the table through CnS,
' opened on StringaSynchro, and overwrite or add rows through rrcd1 on cn, while moving the
' ImportaParziale progress bar. The module-level Ssql, rrcd0, rrcd1 and CnS are shared by all the
' imports, so each one must close what it opens before the next is called. Every import ends with
' AggiornaSynchro.
Imports ADODB
Partial Module ImportaInHq1

    ''' <summary>
    ''' Inserts missing states keyed on DescStato. Unless Id_SedeGlobale is 1, it then runs a row
    ''' pass that matches rows by DescStato and either updates them or adds them.
    ''' </summary>
    Public Sub Import_stati(ByRef DbOut As String, ByRef DbSource As String)
        Dim k As Double
        Dim Passo As Double

        ' Any runtime error jumps to errori, which shows the message and resumes at the next
        ' statement. So one failing statement or row does not abort the rest of the import.
        On Error GoTo errori
        Err.Clear()

        ' Ssql is shared module state and every line below appends to it, so it must be reset
        ' first.
        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[stati] ("
        Ssql = Ssql & vbCrLf & "DescStato"
        Ssql = Ssql & vbCrLf & " ,IdNazionaleStato"
        Ssql = Ssql & vbCrLf & " ,DataIstituzioneStato"
        Ssql = Ssql & vbCrLf & " ,DataSoppressioneStato"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,IsoValuta"
        Ssql = Ssql & vbCrLf & " ,Area"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "DescStato"
        Ssql = Ssql & vbCrLf & " ,IdNazionaleStato"
        Ssql = Ssql & vbCrLf & " ,DataIstituzioneStato"
        Ssql = Ssql & vbCrLf & " ,DataSoppressioneStato"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,IsoValuta"
        Ssql = Ssql & vbCrLf & " ,Area"
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[stati]"
        Ssql = Ssql & vbCrLf & " where "
        ' Each site filter ends with " and", so the NOT EXISTS clause always closes the WHERE.
        ' When both filters apply, they are chained. With Id_SedeGlobale = 1 the text is "where
        ' idsedelocale > 1 and NOT Exists (...)"; with no filter it is just "where NOT Exists
        ' (...)".
        If Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 "
            Ssql = Ssql & vbCrLf & " and "
        End If


        ' This filter applies when F_Coordinamento is true for the site and the site differs from
        ' VariabiliComuni.Id_sede. It drops rows of site 1 and of the site itself: with
        ' Id_SedeGlobale = 3 it adds "idsedelocale > 1 and not idsedelocale = 3 and".
        If F_Coordinamento(Id_SedeGlobale) And Not Id_SedeGlobale = VariabiliComuni.Id_sede Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            Ssql = Ssql & vbCrLf & " and "
        Else
        End If


        ' The correlated NOT EXISTS adds only states whose DescStato is absent from the target, so
        ' rerunning adds no rows with a repeated description.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select DescStato  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[stati]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " DescStato = [" & DbSource & "].[dbo].[stati].DescStato"
        Ssql = Ssql & vbCrLf & ")"

        ' This statement only inserts. Existing target rows are changed only by the row pass
        ' below.
        Call CreaEseguiSpImport(Ssql)
        If Not Id_SedeGlobale = 1 Then

            ' CnS is shared, so it is closed at the end of this block. Opening an ADO connection
            ' that is already open raises an error.
            CnS.Open(StringaSynchro)
            Ssql = "select * from stati"
            'In locale non deve considerare gli uffici
            If Id_SedeGlobale = 1 Then
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " idsedelocale > 1"
            Else
            End If


            If F_Coordinamento(Id_SedeGlobale) And Not Id_SedeGlobale = VariabiliComuni.Id_sede Then
                Ssql = Ssql & vbCrLf & If(Id_SedeGlobale = 1, " and", " where") & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            Else
            End If


            ' A keyset cursor is used so that MoveLast followed by RecordCount yields the row
            ' count needed for the progress step.
            rrcd0.Open(Ssql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd0.EOF = False Then
                ImportaParziale.Comunica.Text = "stati"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                ' Passo spreads the bar maximum over all rows: with Maximum 100 and 4 rows, Passo
                ' is 25 and k goes 25, 50, 75, 100. An empty rrcd0 skips this block, which avoids
                ' dividing by zero, and the loop then does not run.
                Passo = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                k = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = k
            End If
            While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso rrcd0.EOF = False
                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " stati"
                Ssql = Ssql & vbCrLf & " where "
                ' The description is passed through Controlla_Likestringa before it is quoted into
                ' the LIKE pattern, so states are matched by description, not by id.
                Ssql = Ssql & vbCrLf & " DescStato like '" & Controlla_Likestringa(rrcd0.Fields("DescStato").Value) & "'"

                rrcd1.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' When nothing matches, AddNew starts a new row, so the same field copies below
                ' either overwrite the found row or fill the new one. When several rows match,
                ' only the current one is written.
                If rrcd1.EOF = True Then
                    rrcd1.AddNew()
                End If
                rrcd1.Fields("DescStato").Value = rrcd0.Fields("DescStato").Value
                rrcd1.Fields("IdNazionaleStato").Value = rrcd0.Fields("IdNazionaleStato").Value
                rrcd1.Fields("DataIstituzioneStato").Value = rrcd0.Fields("DataIstituzioneStato").Value
                rrcd1.Fields("DataSoppressioneStato").Value = rrcd0.Fields("DataSoppressioneStato").Value
                rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
                rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
                rrcd1.Fields("IsoValuta").Value = rrcd0.Fields("IsoValuta").Value
                rrcd1.Fields("Area").Value = rrcd0.Fields("Area").Value

                rrcd1.Update()
                ' ADO does not allow closing a recordset with a pending edit. If Update left rrcd1
                ' in edit mode, that edit is cancelled so rrcd1 can be closed and reopened for the
                ' next row.
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()


                rrcd1.Close()
                ' k restarts from 0 before it would pass the maximum, so the value given to
                ' ProgressBar1 stays within the bar's range.
                If k + Passo > ImportaParziale.ProgressBar1.Maximum Then
                    k = 0
                End If
                k = k + Passo
                ImportaParziale.ProgressBar1.Value = k
                rrcd0.MoveNext()
            End While

            ' Both are closed so that the next import can reopen the shared rrcd0 and CnS.
            rrcd0.Close()
            CnS.Close()
        End If
        ' This call runs whether or not the row pass ran. It gets IdSource and a label naming the
        ' target database and the table.
        Call AggiornaSynchro(IdSource, "Import in " & DbOut & " Stati", "")


        Exit Sub
errori:
        MsgBox(Err.Description)
        ' Resume Next continues with the statement after the one that failed, so the sub goes on
        ' after the message.
        Resume Next
    End Sub
    ''' <summary>
    ''' Works like Import_stati but is keyed on the numeric IDTipoConto, and its row pass runs for
    ''' every site.
    ''' </summary>
    Public Sub Import_tipi_di_conto(ByRef DbOut As String, ByRef DbSource As String)
        Dim k As Double
        Dim Passo As Double

        On Error GoTo errori
        Err.Clear()

        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[tipi_di_conto] ("
        Ssql = Ssql & vbCrLf & "IDTipoConto"
        Ssql = Ssql & vbCrLf & " ,TipoConto"
        Ssql = Ssql & vbCrLf & " ,BudgetItem"
        Ssql = Ssql & vbCrLf & " ,IdFinanziatore"
        Ssql = Ssql & vbCrLf & " ,Category"
        Ssql = Ssql & vbCrLf & " ,Number"
        Ssql = Ssql & vbCrLf & " ,IdMastro"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IDTipoConto"
        Ssql = Ssql & vbCrLf & " ,TipoConto"
        Ssql = Ssql & vbCrLf & " ,BudgetItem"
        Ssql = Ssql & vbCrLf & " ,IdFinanziatore"
        Ssql = Ssql & vbCrLf & " ,Category"
        Ssql = Ssql & vbCrLf & " ,Number"
        Ssql = Ssql & vbCrLf & " ,IdMastro"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[tipi_di_conto]"
        Ssql = Ssql & vbCrLf & " where "
        If Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 "
            Ssql = Ssql & vbCrLf & " and "
        End If


        If F_Coordinamento(Id_SedeGlobale) And Not Id_SedeGlobale = VariabiliComuni.Id_sede Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            Ssql = Ssql & vbCrLf & " and "
        Else
        End If


        ' Source rows whose IDTipoConto already exists in the target are not inserted.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select IDTipoConto  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[tipi_di_conto]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IDTipoConto = [" & DbSource & "].[dbo].[tipi_di_conto].IDTipoConto"
        Ssql = Ssql & vbCrLf & ")"

        Call CreaEseguiSpImport(Ssql)
        CnS.Open(StringaSynchro)
        Ssql = "select * from tipi_di_conto"
        'In locale non deve considerare gli uffici
        If Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 "
        Else
        End If


        If F_Coordinamento(Id_SedeGlobale) And Not Id_SedeGlobale = VariabiliComuni.Id_sede Then
            ' " and" is picked when the site-1 filter has already opened the WHERE clause and "
            ' where" otherwise, so the text stays valid SQL. With Id_SedeGlobale = 1 both filters
            ' are joined by " and".
            Ssql = Ssql & vbCrLf & If(Id_SedeGlobale = 1, " and", " where") & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
        Else
        End If


        rrcd0.Open(Ssql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd0.EOF = False Then
            ImportaParziale.Comunica.Text = "tipi_di_conto"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True
            rrcd0.MoveLast()
            Passo = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            k = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = k
        End If
        ' This loop tests only EOF, and no CancelUpdate follows Update, unlike the loop in
        ' Import_stati.
        While rrcd0.EOF = False
            Ssql = "select * from "
            Ssql = Ssql & vbCrLf & " tipi_di_conto"
            Ssql = Ssql & vbCrLf & " where "
            ' The id is concatenated without quotes, so the lookup matches the target row with
            ' exactly this IDTipoConto.
            Ssql = Ssql & vbCrLf & " IDTipoConto = " & rrcd0.Fields("IDTipoConto").Value

            rrcd1.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd1.EOF = True Then
                rrcd1.AddNew()
            End If
            rrcd1.Fields("IDTipoConto").Value = rrcd0.Fields("IDTipoConto").Value
            rrcd1.Fields("TipoConto").Value = rrcd0.Fields("TipoConto").Value
            rrcd1.Fields("BudgetItem").Value = rrcd0.Fields("BudgetItem").Value
            rrcd1.Fields("Idfinanziatore").Value = rrcd0.Fields("Idfinanziatore").Value
            rrcd1.Fields("category").Value = rrcd0.Fields("category").Value
            rrcd1.Fields("Number").Value = rrcd0.Fields("Number").Value
            rrcd1.Fields("Idmastro").Value = rrcd0.Fields("Idmastro").Value
            rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
            rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value

            rrcd1.Update()
            rrcd1.Close()
            If k + Passo > ImportaParziale.ProgressBar1.Maximum Then
                k = 0
            End If
            k = k + Passo
            ImportaParziale.ProgressBar1.Value = k
            rrcd0.MoveNext()
        End While

        rrcd0.Close()
        CnS.Close()
        Call AggiornaSynchro(IdSource, "Import in " & DbOut & " Budget Lines - Titoli", "")


        Exit Sub
errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Runs only the set-based insert, with no site filter and no row pass, so existing target rows
    ''' keep their current values.
    ''' </summary>
    Public Sub Import_ContiTitoli(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo errori
        Err.Clear()

        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[ContiTitoli] ("
        Ssql = Ssql & vbCrLf & "   IdTitolo "
        Ssql = Ssql & vbCrLf & ",  T1 "
        Ssql = Ssql & vbCrLf & ",  T2 "
        Ssql = Ssql & vbCrLf & ",  T3 "
        Ssql = Ssql & vbCrLf & ",  T4 "
        Ssql = Ssql & vbCrLf & ",  T5 "
        Ssql = Ssql & vbCrLf & ",  DT1 "
        Ssql = Ssql & vbCrLf & ",  DT2 "
        Ssql = Ssql & vbCrLf & ",  DT3 "
        Ssql = Ssql & vbCrLf & ",  DT4 "
        Ssql = Ssql & vbCrLf & ",  DT5 "
        Ssql = Ssql & vbCrLf & ",  BudgetItem"
        Ssql = Ssql & vbCrLf & ",  Titolo"
        Ssql = Ssql & vbCrLf & ",  IdProgetto"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "   IdTitolo "
        Ssql = Ssql & vbCrLf & ",  T1 "
        Ssql = Ssql & vbCrLf & ",  T2 "
        Ssql = Ssql & vbCrLf & ",  T3 "
        Ssql = Ssql & vbCrLf & ",  T4 "
        Ssql = Ssql & vbCrLf & ",  T5 "
        Ssql = Ssql & vbCrLf & ",  DT1 "
        Ssql = Ssql & vbCrLf & ",  DT2 "
        Ssql = Ssql & vbCrLf & ",  DT3 "
        Ssql = Ssql & vbCrLf & ",  DT4 "
        Ssql = Ssql & vbCrLf & ",  DT5 "
        Ssql = Ssql & vbCrLf & ",  BudgetItem"
        Ssql = Ssql & vbCrLf & ",  Titolo"
        Ssql = Ssql & vbCrLf & ",  IdProgetto"

        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[ContiTitoli]"
        Ssql = Ssql & vbCrLf & " where "
        ' Source rows are skipped when their IdTitolo is already present in the target table.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select IDTitolo  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[ContiTitoli]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IDtitolo = [" & DbSource & "].[dbo].[ContiTitoli].IDtitolo"
        Ssql = Ssql & vbCrLf & ")"
        Call CreaEseguiSpImport(Ssql)

        Call AggiornaSynchro(IdSource, "Import in " & DbOut & " Budget Lines - Nuovi Titoli", "")

        Exit Sub
errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Inserts missing rows keyed on ComodoAutoNumberSede, but its row pass matches on Descrizione.
    ''' Because the two keys differ, the pass may update a row other than the one the insert would
    ''' treat as existing.
    ''' </summary>
    Public Sub Import_tipo_infoamministrative(ByRef DbOut As String, ByRef DbSource As String)
        Dim k As Double
        Dim Passo As Double

        On Error GoTo errori
        Err.Clear()

        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[tipo_infoamministrative] ("
        Ssql = Ssql & vbCrLf & "Descrizione"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "Descrizione"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[tipo_infoamministrative]"
        Ssql = Ssql & vbCrLf & " where "
        If Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 "
            Ssql = Ssql & vbCrLf & " and "
        End If


        If F_Coordinamento(Id_SedeGlobale) And Not Id_SedeGlobale = VariabiliComuni.Id_sede Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            Ssql = Ssql & vbCrLf & " and "
        Else
        End If


        ' Two source rows with the same description but different ComodoAutoNumberSede values are
        ' both inserted.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select ComodoAutoNumberSede  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[tipo_infoamministrative]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " ComodoAutoNumberSede = [" & DbSource & "].[dbo].[tipo_infoamministrative].ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & ")"

        Call CreaEseguiSpImport(Ssql)
        ' The row pass runs only when the shared flag errorImp is True once CreaEseguiSpImport
        ' returns.
        If errorImp = True Then
            CnS.Open(StringaSynchro)
            Ssql = "select * from tipo_infoamministrative"
            'In locale non deve considerare gli uffici
            If Id_SedeGlobale = 1 Then
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " idsedelocale > 1 "
            Else
            End If


            If F_Coordinamento(Id_SedeGlobale) And Not Id_SedeGlobale = VariabiliComuni.Id_sede Then
                Ssql = Ssql & vbCrLf & If(Id_SedeGlobale = 1, " and", " where") & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            Else
            End If


            rrcd0.Open(Ssql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd0.EOF = False Then
                ImportaParziale.Comunica.Text = "tipo_infoamministrative"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                Passo = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                k = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = k
            End If
            While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso rrcd0.EOF = False
                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " tipo_infoamministrative"
                Ssql = Ssql & vbCrLf & " where "
                ' The Descrizione value is passed through Controlla_Likestringa and then matched
                ' with LIKE, as DescStato is in Import_stati.
                Ssql = Ssql & vbCrLf & " Descrizione like '" & Controlla_Likestringa(rrcd0.Fields("descrizione").Value) & "'"

                rrcd1.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF = True Then
                    rrcd1.AddNew()
                End If
                rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value
                rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
                rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value

                rrcd1.Update()
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()
                If k + Passo > ImportaParziale.ProgressBar1.Maximum Then
                    k = 0
                End If
                k = k + Passo
                ImportaParziale.ProgressBar1.Value = k
                rrcd0.MoveNext()
            End While

            rrcd0.Close()
            CnS.Close()
        End If
        ' This call runs whether or not the errorImp pass ran.
        Call AggiornaSynchro(IdSource, "Import in " & DbOut & " Tipi Info Amministrative", "")

        Exit Sub
errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Module
