' Copies debit-note rows into the output database in two passes. The first pass builds one
' INSERT...SELECT from the source database and hands it to CreaEseguiSpImport. That statement
' takes only rows whose ComodoAutoNumberSede is not yet in the target. The second pass reads the
' same table through CnS and writes each row into cn. It overwrites the matching row or adds a new
' one. Both passes use the same site filter, built from Id_SedeGlobale, Is_Coordinamento and
' Id_sede. ComodoAutoNumberSede is the key that matches rows across databases.
Imports ADODB


Partial Module ImportaInHq1


    ''' <summary>
    ''' The parameters are only read, never changed, despite ByRef. The routine also relies on the
    ''' shared sSql, CnS, cn, rrcd0 and rrcd1, and on the ImportaParziale form.
    ''' </summary>
    Public Sub Import_NoteDiDebito(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo errori
        Dim incremento As Double

        Dim contatore As Double

        ' Doubling "]" lets a database name that contains that character sit inside the [..]
        ' identifier quoting used below.
        Dim DbOutSql As String = Replace(DbOut, "]", "]]")
        Dim DbSourceSql As String = Replace(DbSource, "]", "]]")

        Err.Clear()
        sSql = ""

        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOutSql & "].[dbo].[NoteDiDebito] ("
        sSql = sSql & vbCrLf & "IDNota"
        sSql = sSql & vbCrLf & " ,IDConto"
        sSql = sSql & vbCrLf & " ,IDContoCp"
        sSql = sSql & vbCrLf & " ,DataTransazione"
        sSql = sSql & vbCrLf & " ,NumeroTransazione"
        sSql = sSql & vbCrLf & " ,IDSede"
        sSql = sSql & vbCrLf & " ,DataNotaDebito"
        sSql = sSql & vbCrLf & " ,QuotaForfait"
        sSql = sSql & vbCrLf & " ,EuroImponibile"
        sSql = sSql & vbCrLf & " ,EuroDepositi"
        sSql = sSql & vbCrLf & " ,Descrizione"
        sSql = sSql & vbCrLf & " ,Seleziona"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " ,IdNumeroTransazioneRegistrato"
        sSql = sSql & vbCrLf & " ,IdSedeRegistrato"
        sSql = sSql & vbCrLf & " ,idValuta"
        sSql = sSql & vbCrLf & " ,IdSedeAmm"
        sSql = sSql & vbCrLf & " ,idgruppo"
        sSql = sSql & vbCrLf & " ,IdProgettoAdmin"

        sSql = sSql & vbCrLf & " )"

        sSql = sSql & vbCrLf & " SELECT "

        sSql = sSql & vbCrLf & "IDNota"
        sSql = sSql & vbCrLf & " ,IDConto"
        sSql = sSql & vbCrLf & " ,IDContoCp"
        sSql = sSql & vbCrLf & " ,DataTransazione"
        sSql = sSql & vbCrLf & " ,NumeroTransazione"
        sSql = sSql & vbCrLf & " ,IDSede"
        sSql = sSql & vbCrLf & " ,DataNotaDebito"
        sSql = sSql & vbCrLf & " ,QuotaForfait"
        sSql = sSql & vbCrLf & " ,EuroImponibile"
        sSql = sSql & vbCrLf & " ,EuroDepositi"
        sSql = sSql & vbCrLf & " ,Descrizione"
        sSql = sSql & vbCrLf & " ,Seleziona"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " ,IdNumeroTransazioneRegistrato"
        sSql = sSql & vbCrLf & " ,IdSedeRegistrato"
        sSql = sSql & vbCrLf & " ,idValuta"
        sSql = sSql & vbCrLf & " ,IdSedeAmm"
        sSql = sSql & vbCrLf & " ,idgruppo"
        sSql = sSql & vbCrLf & " ,IdProgettoAdmin"

        sSql = sSql & vbCrLf & " from [" & DbSourceSql & "].[dbo].[NoteDiDebito]"
        sSql = sSql & vbCrLf & " where "


        ' When both filter blocks apply, their conditions are joined with "and". Each block ends
        ' with " and", so the NOT Exists clause can always follow.
        If Id_SedeGlobale = 1 Then
            sSql = sSql & vbCrLf & " idsedelocale > 1 "
            sSql = sSql & vbCrLf & " and "
        End If

        ' Coordinating sites exclude the global site's own rows, besides site 1, unless the global
        ' site is this site.
        If Is_Coordinamento And Not Id_SedeGlobale = Id_sede Then
            sSql = sSql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            sSql = sSql & vbCrLf & " and "
        End If

        sSql = sSql & vbCrLf & " NOT Exists ( select ComodoAutoNumberSede  "
        sSql = sSql & vbCrLf & " from [" & DbOutSql & "].[dbo].[NoteDiDebito]"
        sSql = sSql & vbCrLf & " where "
        ' The subquery is correlated on ComodoAutoNumberSede. Rows already present in the target
        ' are skipped, so running the insert again adds no duplicates.
        sSql = sSql & vbCrLf & " ComodoAutoNumberSede = [" & DbSourceSql & "].[dbo].[NoteDiDebito].ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & ")"

        CreaEseguiSpImport(sSql)

        CnS.Open(StringaSynchro)


        sSql = "select * from NoteDiDebito"


        If Id_SedeGlobale = 1 Then
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " idsedelocale > 1 "
        End If

        If Is_Coordinamento And Not Id_SedeGlobale = Id_sede Then
            ' If Id_SedeGlobale is 1, the WHERE is already open, so the condition is appended with
            ' "and". Otherwise it opens the WHERE itself.
            sSql = sSql & vbCrLf & If(Id_SedeGlobale = 1, " and", " where") & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
        End If

        rrcd0.Open(sSql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


        If Not rrcd0.EOF Then
            ImportaParziale.Comunica.Text = "NoteDiDebito"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True
            ' The cursor moves to the last record before RecordCount is read, so the count covers
            ' the whole set. It then returns to the first record.
            rrcd0.MoveLast()

            ' This is the progress step per record. For example, Maximum 100 with 400 records
            ' gives 0.25, and 100 with 3 records gives about 33.33.
            contatore = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            incremento = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = CInt(incremento)

        End If

        ' The State check ends the loop straight away if the Open above failed and the error
        ' handler resumed past it.
        Do Until rrcd0.State <> ADODB.ObjectStateEnum.adStateOpen OrElse rrcd0.EOF


            sSql = "select * from "

            sSql = sSql & vbCrLf & " NoteDiDebito"

            sSql = sSql & vbCrLf & " where "
            ' The key value is concatenated into the SQL without quotes.
            sSql = sSql & vbCrLf & " ComodoAutoNumberSede = " & rrcd0.Fields("ComodoAutoNumberSede").Value


            rrcd1.Open(sSql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


            ' A missing row is added. An existing row has every field below overwritten with the
            ' source values.
            If rrcd1.EOF Then
                rrcd1.AddNew()
            End If

            rrcd1.Fields("IDNota").Value = rrcd0.Fields("IDNota").Value
            rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
            rrcd1.Fields("IDContoCp").Value = rrcd0.Fields("IDContoCp").Value
            rrcd1.Fields("dataTransazione").Value = rrcd0.Fields("dataTransazione").Value
            rrcd1.Fields("numerotransazione").Value = rrcd0.Fields("numerotransazione").Value
            rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value
            rrcd1.Fields("DataNotaDebito").Value = rrcd0.Fields("DataNotaDebito").Value
            rrcd1.Fields("quotaForfait").Value = rrcd0.Fields("quotaForfait").Value
            rrcd1.Fields("EuroImponibile").Value = rrcd0.Fields("EuroImponibile").Value
            rrcd1.Fields("eurodepositi").Value = rrcd0.Fields("eurodepositi").Value
            rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value
            rrcd1.Fields("Seleziona").Value = rrcd0.Fields("Seleziona").Value
            rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
            rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
            rrcd1.Fields("IdNumeroTransazioneRegistrato").Value = rrcd0.Fields("IdNumeroTransazioneRegistrato").Value
            rrcd1.Fields("IdSedeRegistrato").Value = rrcd0.Fields("IdSedeRegistrato").Value
            rrcd1.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
            rrcd1.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
            rrcd1.Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
            rrcd1.Fields("IdProgettoAdmin").Value = rrcd0.Fields("IdProgettoAdmin").Value
            rrcd1.Update()
            ' A record that is still in edit mode after Update is discarded. This lets Close run
            ' on a recordset that is no longer editing.
            If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()



            ' The bar wraps back to 0 instead of going past Maximum, which the ProgressBar would
            ' reject.
            If incremento + contatore > ImportaParziale.ProgressBar1.Maximum Then
                incremento = 0
            End If
            incremento = incremento + contatore
            ImportaParziale.ProgressBar1.Value = CInt(incremento)


            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        CnS.Close()

        ' This runs only after both passes, to log the import against the global site.
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Note Debito - Forfait", "")


        Exit Sub
' Every error shows its message and then continues at the statement after the failing one. A
' failed record therefore does not stop the rest of the import.
errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Module
