' Copies BudgetsMae budget rows from a source database into a target database, matching rows on
' IdConto, IdProgetto and IdContatto. Import_BudgetsMae first builds one INSERT ... SELECT that
' adds only the source rows whose three keys are absent from the target, and passes it to
' CreaEseguiSpImport. If errorImp is True after that call, it walks the source rows through CnS
' with a keyset cursor and writes each one through cn, updating an existing row or adding a new
' one, and moves the ImportaParziale progress bar as it goes. The work shares module-level state:
' sSql, the recordsets rrcd0 and rrcd1, both connections and errorImp.
Partial Module ImportaInHq1
   ''' <summary>
   ''' Copies BudgetsMae rows from DbSource into DbOut with one INSERT ... SELECT. If errorImp is
   ''' True afterwards, the rows are copied one at a time instead. Unless an error stopped it, the
   ''' import is then recorded with AggiornaSynchro.
   ''' </summary>
   Public Sub Import_BudgetsMae(ByRef DbOut As String, ByRef DbSource As String)
      ' Progress-bar step for one row, equal to the bar's Maximum divided by the source row count;
      ' it stays 0 when there are no source rows.
      Dim intervallo As Double
      ' Running position of the progress bar, held as a Double so fractional steps add up before
      ' they are shown.
      Dim Corrente As Double
      On Error GoTo ErrorHandler
      ' Clears any leftover Err state so that the handler reports an error raised during this run.
      Err.Clear()
      sSql = ""
      ' Doubling each "]" keeps the database name inside its bracketed identifier, so a "]" in the
      ' name cannot end the quoting early; every database name below is escaped the same way.
      sSql = sSql & vbCrLf & "INSERT INTO [" & Replace(DbOut, "]", "]]") & "].[dbo].[BudgetsMae] ("
      sSql = sSql & vbCrLf & "IdProgetto"
      sSql = sSql & vbCrLf & " ,DataInizio"
      sSql = sSql & vbCrLf & " ,DataFine"
      sSql = sSql & vbCrLf & " ,Interim"
      sSql = sSql & vbCrLf & " ,ResiduoImpegnato"
      sSql = sSql & vbCrLf & " ,IdConto"
      sSql = sSql & vbCrLf & " ,BudgetItem"
      sSql = sSql & vbCrLf & " ,NomeConto"
      sSql = sSql & vbCrLf & " ,BudgetTotale"
      sSql = sSql & vbCrLf & " ,Variazioni"
      sSql = sSql & vbCrLf & " ,Compensazioni"
      sSql = sSql & vbCrLf & " ,CostoTotale"
      sSql = sSql & vbCrLf & " ,CostoMae"
      sSql = sSql & vbCrLf & " ,OngMonetario"
      sSql = sSql & vbCrLf & " ,OngValorizzato"
      sSql = sSql & vbCrLf & " ,Terzi"
      sSql = sSql & vbCrLf & " ,Altri"
      sSql = sSql & vbCrLf & " ,CostoTotaleLoco"
      sSql = sSql & vbCrLf & " ,CostoTotaleNonLoco"
      sSql = sSql & vbCrLf & " ,ImportoAmmissibile"
      sSql = sSql & vbCrLf & " ,ImportoNonAmmissibile"
      sSql = sSql & vbCrLf & " ,ResiduoAttivo"
      sSql = sSql & vbCrLf & " ,ResiduoImpegnato1"
      sSql = sSql & vbCrLf & " ,SpeseAnticipate"
      sSql = sSql & vbCrLf & " ,QuotaTerzi"
      sSql = sSql & vbCrLf & " ,QuotaOng"
      sSql = sSql & vbCrLf & " ,QuotaAltri"
      sSql = sSql & vbCrLf & " ,QuotaOngV"
      sSql = sSql & vbCrLf & " ,CostoTotaleCash"
      sSql = sSql & vbCrLf & " ,CostoTotaleRipartito"
      sSql = sSql & vbCrLf & " ,CostoTotaleADebito"
      sSql = sSql & vbCrLf & " ,IdContatto"
      sSql = sSql & vbCrLf & " ,CostoFornitori"
      sSql = sSql & vbCrLf & " ,FornitoriPrecedente"
      sSql = sSql & vbCrLf & " ,FornitoriIncrementi"
      sSql = sSql & vbCrLf & " ,FornitoriDecrementi"
      sSql = sSql & vbCrLf & " ,FornitoriSaldo"
      sSql = sSql & vbCrLf & " ,IdValuta"
      sSql = sSql & vbCrLf & " ,BudgetDisponibile"
      sSql = sSql & vbCrLf & " )"
      ' Values are matched to columns by position, so the SELECT list must name the same columns
      ' in the same order as the INSERT list. A new column has to be added to both lists and to
      ' the per-row copy below.
      sSql = sSql & vbCrLf & " SELECT "
      sSql = sSql & vbCrLf & "IdProgetto"
      sSql = sSql & vbCrLf & " ,DataInizio"
      sSql = sSql & vbCrLf & " ,DataFine"
      sSql = sSql & vbCrLf & " ,Interim"
      sSql = sSql & vbCrLf & " ,ResiduoImpegnato"
      sSql = sSql & vbCrLf & " ,IdConto"
      sSql = sSql & vbCrLf & " ,BudgetItem"
      sSql = sSql & vbCrLf & " ,NomeConto"
      sSql = sSql & vbCrLf & " ,BudgetTotale"
      sSql = sSql & vbCrLf & " ,Variazioni"
      sSql = sSql & vbCrLf & " ,Compensazioni"
      sSql = sSql & vbCrLf & " ,CostoTotale"
      sSql = sSql & vbCrLf & " ,CostoMae"
      sSql = sSql & vbCrLf & " ,OngMonetario"
      sSql = sSql & vbCrLf & " ,OngValorizzato"
      sSql = sSql & vbCrLf & " ,Terzi"
      sSql = sSql & vbCrLf & " ,Altri"
      sSql = sSql & vbCrLf & " ,CostoTotaleLoco"
      sSql = sSql & vbCrLf & " ,CostoTotaleNonLoco"
      sSql = sSql & vbCrLf & " ,ImportoAmmissibile"
      sSql = sSql & vbCrLf & " ,ImportoNonAmmissibile"
      sSql = sSql & vbCrLf & " ,ResiduoAttivo"
      sSql = sSql & vbCrLf & " ,ResiduoImpegnato1"
      sSql = sSql & vbCrLf & " ,SpeseAnticipate"
      sSql = sSql & vbCrLf & " ,QuotaTerzi"
      sSql = sSql & vbCrLf & " ,QuotaOng"
      sSql = sSql & vbCrLf & " ,QuotaAltri"
      sSql = sSql & vbCrLf & " ,QuotaOngV"
      sSql = sSql & vbCrLf & " ,CostoTotaleCash"
      sSql = sSql & vbCrLf & " ,CostoTotaleRipartito"
      sSql = sSql & vbCrLf & " ,CostoTotaleADebito"
      sSql = sSql & vbCrLf & " ,IdContatto"
      sSql = sSql & vbCrLf & " ,CostoFornitori"
      sSql = sSql & vbCrLf & " ,FornitoriPrecedente"
      sSql = sSql & vbCrLf & " ,FornitoriIncrementi"
      sSql = sSql & vbCrLf & " ,FornitoriDecrementi"
      sSql = sSql & vbCrLf & " ,FornitoriSaldo"
      sSql = sSql & vbCrLf & " ,IdValuta"
      sSql = sSql & vbCrLf & " ,BudgetDisponibile"
      sSql = sSql & vbCrLf & " from [" & Replace(DbSource, "]", "]]") & "].[dbo].[BudgetsMae]"
      sSql = sSql & vbCrLf & " where "
      ' The correlated NOT EXISTS skips each source row whose three keys already appear in the
      ' target. This path only adds rows and leaves existing target rows unchanged, while the
      ' per-row path overwrites them.
      sSql = sSql & vbCrLf & " NOT Exists ( select IdConto  "
      sSql = sSql & vbCrLf & " from [" & Replace(DbOut, "]", "]]") & "].[dbo].[BudgetsMae]"
      sSql = sSql & vbCrLf & " where "
      sSql = sSql & vbCrLf & " IdConto = [" & Replace(DbSource, "]", "]]") & "].[dbo].[BudgetsMae].IdConto"
      sSql = sSql & vbCrLf & " and "
      sSql = sSql & vbCrLf & " IdProgetto = [" & Replace(DbSource, "]", "]]") & "].[dbo].[BudgetsMae].IdProgetto"
      sSql = sSql & vbCrLf & " and "
      sSql = sSql & vbCrLf & " IdContatto = [" & Replace(DbSource, "]", "]]") & "].[dbo].[BudgetsMae].IdContatto"

      ' Closes the NOT EXISTS subquery opened above.
      sSql = sSql & vbCrLf & ")"
      CreaEseguiSpImport(sSql)
      If errorImp = True Then
         ' The fallback reads through CnS and writes through cn, so the unqualified name
         ' BudgetsMae in each query refers to the table in the database that connection points to.
         CnS.Open(StringaSynchro)
         sSql = "select * from BudgetsMae"
         ' A keyset cursor gives a usable RecordCount, which is needed to size the progress step.
         rrcd0.Open(sSql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
         If Not rrcd0.EOF Then
            ImportaParziale.Comunica.Text = "BudgetsMae"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True
            ' The cursor moves to the last row before RecordCount is read and then back to the
            ' first row, so the loop starts at the top of the source.
            rrcd0.MoveLast()
            ' For example, a Maximum of 100 and 40 source rows give a step of 2.5 per row.
            intervallo = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            Corrente = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = Corrente
         End If
         Do While Not rrcd0.EOF

            sSql = "select * from "
            sSql = sSql & vbCrLf & " BudgetsMae"
            sSql = sSql & vbCrLf & " where "
            ' Like the bulk copy, this matches on IdConto, IdProgetto and IdContatto. A target row
            ' with those keys is overwritten, otherwise a new one is added.
            sSql = sSql & vbCrLf & " IdConto = " & rrcd0("idconto").Value
            ' A null key is written as IS NULL rather than "= value", so a source row with no
            ' project matches a target row with no project.
            sSql = sSql & vbCrLf & " and IdProgetto" & IIf(IsDBNull(rrcd0("idprogetto").Value), " IS NULL", " = " & rrcd0("idprogetto").Value)
            sSql = sSql & vbCrLf & " and IdContatto" & IIf(IsDBNull(rrcd0("idcontatto").Value), " IS NULL", " = " & rrcd0("idcontatto").Value)

            rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' If several target rows share the keys, only the first row returned is written,
            ' because the assignments below act on the current record.
            If rrcd1.EOF Then
               rrcd1.AddNew()
            End If
            ' The key columns are copied too. An existing row gets the values it already holds,
            ' and a new row gets keys that match the source.
            rrcd1("idprogetto").Value = rrcd0("idprogetto").Value
            rrcd1("DataInizio").Value = rrcd0("DataInizio").Value
            rrcd1("DataFine").Value = rrcd0("DataFine").Value

            rrcd1("Interim").Value = rrcd0("Interim").Value
            rrcd1("ResiduoImpegnato").Value = rrcd0("ResiduoImpegnato").Value
            rrcd1("idconto").Value = rrcd0("idconto").Value

            rrcd1("BudgetItem").Value = rrcd0("BudgetItem").Value
            rrcd1("nomeconto").Value = rrcd0("nomeconto").Value
            rrcd1("BudgetTotale").Value = rrcd0("BudgetTotale").Value
            rrcd1("Variazioni").Value = rrcd0("Variazioni").Value
            rrcd1("Compensazioni").Value = rrcd0("Compensazioni").Value
            rrcd1("CostoTotale").Value = rrcd0("CostoTotale").Value
            rrcd1("CostoMae").Value = rrcd0("CostoMae").Value
            rrcd1("OngMonetario").Value = rrcd0("OngMonetario").Value
            rrcd1("OngValorizzato").Value = rrcd0("OngValorizzato").Value
            rrcd1("Terzi").Value = rrcd0("Terzi").Value
            rrcd1("Altri").Value = rrcd0("Altri").Value
            rrcd1("CostoTotaleLoco").Value = rrcd0("CostoTotaleLoco").Value
            rrcd1("CostoTotaleNonLoco").Value = rrcd0("CostoTotaleNonLoco").Value
            rrcd1("ImportoAmmissibile").Value = rrcd0("ImportoAmmissibile").Value
            rrcd1("ImportoNonAmmissibile").Value = rrcd0("ImportoNonAmmissibile").Value
            rrcd1("ResiduoAttivo").Value = rrcd0("ResiduoAttivo").Value
            rrcd1("ResiduoImpegnato1").Value = rrcd0("ResiduoImpegnato1").Value
            rrcd1("SpeseAnticipate").Value = rrcd0("SpeseAnticipate").Value
            rrcd1("QuotaTerzi").Value = rrcd0("QuotaTerzi").Value
            rrcd1("QuotaOng").Value = rrcd0("QuotaOng").Value
            rrcd1("QuotaAltri").Value = rrcd0("QuotaAltri").Value
            rrcd1("QuotaOngV").Value = rrcd0("QuotaOngV").Value
            rrcd1("CostoTotaleCash").Value = rrcd0("CostoTotaleCash").Value
            rrcd1("CostoTotaleRipartito").Value = rrcd0("CostoTotaleRipartito").Value
            rrcd1("CostoTotaleADebito").Value = rrcd0("CostoTotaleADebito").Value
            rrcd1("idContatto").Value = rrcd0("idContatto").Value
            rrcd1("CostoFornitori").Value = rrcd0("CostoFornitori").Value
            rrcd1("FornitoriPrecedente").Value = rrcd0("FornitoriPrecedente").Value
            rrcd1("FornitoriIncrementi").Value = rrcd0("FornitoriIncrementi").Value
            rrcd1("FornitoriDecrementi").Value = rrcd0("FornitoriDecrementi").Value
            rrcd1("FornitoriSaldo").Value = rrcd0("FornitoriSaldo").Value
            rrcd1("IdValuta").Value = rrcd0("IdValuta").Value
            rrcd1("BudgetDisponibile").Value = rrcd0("BudgetDisponibile").Value
            ' Update commits the new or changed row before the recordset is closed.
            rrcd1.Update()
            ' The recordset must be closed here because the next iteration reopens the same rrcd1
            ' object, and ADO does not allow Open on a recordset that is already open.
            rrcd1.Close()
            ' Setting the position back to 0 keeps Value from going past Maximum, which the
            ' control would reject. Steps such as 100 / 3 can add up to slightly more than Maximum
            ' on the last row.
            If Corrente + intervallo > ImportaParziale.ProgressBar1.Maximum Then
               Corrente = 0
            End If
            Corrente = Corrente + intervallo
            ' The Double position is converted to the bar's integer Value, so a fractional
            ' position is rounded when it is shown.
            ImportaParziale.ProgressBar1.Value = Corrente
            rrcd0.MoveNext()
         Loop
         ' The source recordset and its connection are opened only on the fallback path, so they
         ' are closed only here.
         rrcd0.Close()
         CnS.Close()
      End If
      ' Runs after either path when no error stopped the import.
      AggiornaSynchro(Identificasede.Id_SedeGlobale, "Import in " & DbOut & " Budget Globali", "")
      ' Exit Sub keeps a successful run from falling through into ErrorHandler.
      Exit Sub

ErrorHandler:
      ' An error is shown, what is open is closed and the import stops without the log.
      MsgBox(Err.Description)
      ChiudiRecordsetImportHq1()
   End Sub
End Module
