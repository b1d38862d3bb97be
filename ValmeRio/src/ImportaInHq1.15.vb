' Copies rows of bustetesta office by office from a synchro database into DbOut and into the
' database behind cn, and then hands each office to the detail, Irpef and payment importers.
' Import_bustetesta first collects the offices that have rows dated after the balance date. For
' each office it builds a date window from Id_SedeGlobale, Is_Coordinamento, Id_sede,
' F_DataBilancio and LaDataDefSede, and applies it in turn to delete replaced rows, insert missing
' headers, purge child rows in DbSource and upsert headers one row at a time. It relies on
' module-level state (CnS, cn, rrcd0, rrcd1, sSql, arrInd, NumInd, PS, C_Sede), so CnS and rrcd0
' are closed before each reopen. Errors show a message box, and execution resumes at the following
' statement.
Partial Module ImportaInHq1

    ''' <summary>
    ''' DbOut and DbSource are used only as database names inside the [db].[dbo].[table] references
    ''' of the built SQL. The method never assigns them, so ByRef returns nothing to callers.
    ''' </summary>
    Public Sub Import_bustetesta(ByRef DbOut As String, ByRef DbSource As String)
        ' Rapp is the current progress bar position and IncRapp is the step for each copied row.
        ' Both are Double, so fractional steps add up without rounding until they are assigned to
        ' the bar.
        Dim Rapp As Double
        Dim IncRapp As Double

        ' Any runtime error jumps to errori, which shows the message and resumes after the failing
        ' statement. The method then carries on with whatever state that statement left, such as a
        ' closed recordset or connection.
        On Error GoTo errori
        ' arrInd and NumInd are reset so an office list from an earlier call cannot carry over.
        ' NumInd is the upper bound of arrInd, not its length.
        NumInd = 0
        ReDim arrInd(0)
        ' CnS reads the synchro database named by StringaSynchro. It is closed before the office
        ' loop and reopened once per office.
        CnS.Open(StringaSynchro)

        ' Lists each office with rows in the synchro bustetesta dated after the balance date. The
        ' group by clause makes each idsedelocale appear once.
        sSql = "select idsedelocale from Bustetesta "
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & "  databusta  > " & StringaData(F_DataBilancio)
        ' When Id_SedeGlobale is 1, office 1 is left out of the list.
        If Id_SedeGlobale = 1 Then
            sSql = sSql & vbCrLf & " and "
            sSql = sSql & vbCrLf & " idsedelocale > " & "1"
        End If
        If Is_Coordinamento And Not Id_SedeGlobale = Id_sede Then
            'se sono coordinatore 
            'e non sono la sede mamma posso importare solo le buste delle sede locali
            'e le buste della mia sede
            sSql = sSql & vbCrLf & " and idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
        End If
        sSql = sSql & vbCrLf & " group by idsedelocale "
        ' Keyset cursor with pessimistic locking, although this recordset is only read here.
        rrcd0.Open(sSql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        NumInd = 0
        ' With no qualifying rows, the list falls back to this site's own Id_sede, so the office
        ' loop still runs once with NumInd = 0. For example, rows for offices 3, 5 and 7 give
        ' arrInd = {3, 5, 7} and NumInd = 2.
        If Not rrcd0.EOF Then
            arrInd(0) = rrcd0.Fields("idsedelocale").Value
        Else
            arrInd(0) = Id_sede
        End If

        ' The first office is already stored, so the cursor moves past it before the loop appends
        ' the rest.
        If Not rrcd0.EOF Then
            rrcd0.MoveNext()
        End If

        ' The State test ends the loop if Open failed and the error handler resumed here with a
        ' closed recordset.
        Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
            NumInd = NumInd + 1
            ' ReDim Preserve grows the array by one slot for each row and keeps the earlier
            ' entries.
            ReDim Preserve arrInd(NumInd)
            arrInd(NumInd) = rrcd0.Fields("idsedelocale").Value

            rrcd0.MoveNext()
        Loop

        ' Both are closed here because each pass of the office loop reopens CnS and rrcd0 in the
        ' same variables.
        rrcd0.Close()
        CnS.Close()
        ' PS runs from 0 to NumInd inclusive, so each collected office is handled once, in the
        ' order the grouped query returned it.
        For PS = 0 To NumInd
            C_Sede = arrInd(PS)
            ' And binds tighter than Or, so this reads (Sostituisci And Id_SedeGlobale = 1) Or
            ' Id_SedeGlobale > 1. The site with Id_SedeGlobale 1 replaces rows only when
            ' Sostituisci is set, and any site above 1 always replaces them.
            If Sostituisci And Id_SedeGlobale = 1 Or Id_SedeGlobale > 1 Then
                ' Removes this office's headers in DbOut that fall in the same window the insert
                ' below uses. The insert's NOT EXISTS test then lets the fresh rows from DbSource
                ' back in.
                sSql = "delete from [" & DbOut & "].[dbo].[BusteTesta]"
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " idsedelocale  = " & C_Sede
                sSql = sSql & vbCrLf & " and "
                ' When Id_SedeGlobale is 1, the window keeps dates after the later of
                ' F_DataBilancio and LaDataDefSede(C_Sede). At other sites, office 1 keeps dates
                ' after F_DataBilancio.
                If Id_SedeGlobale = 1 Then
                    ' If LaDataDefSede(C_Sede) is later than F_DataBilancio, the filter becomes
                    ' DataBusta > the office date. If it is earlier, the filter becomes DataBusta
                    ' > F_DataBilancio. If the two are equal, both branches give the same bound.
                    If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                        sSql = sSql & vbCrLf & " DataBusta  > " & StringaData(F_DataBilancio)
                    Else
                        sSql = sSql & vbCrLf & " DataBusta  > " & StringaData(LaDataDefSede(C_Sede))
                    End If
                Else
                    If C_Sede = 1 Then
                        sSql = sSql & vbCrLf & " DataBusta  > " & StringaData(F_DataBilancio)
                    Else
                        ' A coordinator handling an office other than its own Id_sede uses the
                        ' later of the two dates as the lower bound, just as in the Id_SedeGlobale
                        ' 1 case.
                        If Is_Coordinamento And Not C_Sede = Id_sede Then
                            If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                                sSql = sSql & vbCrLf & " DataBusta  > " & StringaData(F_DataBilancio)
                            Else
                                sSql = sSql & vbCrLf & " DataBusta  > " & StringaData(LaDataDefSede(C_Sede))
                            End If
                        Else
                            ' For this site's own office, the window is open-ended after
                            ' F_DataBilancio while LaDataDefSede is earlier.
                            If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                                sSql = sSql & vbCrLf & " DataBusta  > " & StringaData(F_DataBilancio)
                            Else
                                ' Otherwise the window is closed, from
                                ' MinoreStringaData(F_DataBilancio) up to LaDataDefSede(C_Sede).
                                sSql = sSql & vbCrLf & " DataBusta  between " & MinoreStringaData(F_DataBilancio)
                                sSql = sSql & vbCrLf & " and " & StringaData(LaDataDefSede(C_Sede))
                            End If
                        End If
                    End If
                End If
                ' These deletes are appended to the same sSql after the header delete. One
                ' CreaEseguiSpImport call therefore runs them in order, and they only remove child
                ' rows whose idBusta has just lost its header in DbOut.
                sSql = sSql & vbCrLf & " delete from [" & DbOut & "].[dbo].[BusteDettaglio]"
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " idsedelocale  = " & C_Sede
                sSql = sSql & vbCrLf & " and not exists "
                sSql = sSql & vbCrLf & " (SELECT     idBusta"
                sSql = sSql & vbCrLf & "                     FROM  [" & DbOut & "].[dbo].[BusteTesta] AS P"
                sSql = sSql & vbCrLf & "                     WHERE (idBusta = [" & DbOut & "].[dbo].[BusteDettaglio].idBusta) "
                sSql = sSql & vbCrLf & "  )"
                sSql = sSql & vbCrLf & " delete from [" & DbOut & "].[dbo].[BustePagaIrpef]"
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " idsedelocale  = " & C_Sede
                sSql = sSql & vbCrLf & " and not exists "
                sSql = sSql & vbCrLf & " (SELECT     idBusta"
                sSql = sSql & vbCrLf & "                     FROM  [" & DbOut & "].[dbo].[BusteTesta] AS P"
                sSql = sSql & vbCrLf & "                     WHERE (idBusta = [" & DbOut & "].[dbo].[BustePagaIrpef].idBusta) "
                sSql = sSql & vbCrLf & "  )"
                sSql = sSql & vbCrLf & " delete from [" & DbOut & "].[dbo].[BusteTestaPagamento]"
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " idsedelocale  = " & C_Sede
                sSql = sSql & vbCrLf & " and not exists "
                sSql = sSql & vbCrLf & " (SELECT     idBusta"
                sSql = sSql & vbCrLf & "                     FROM  [" & DbOut & "].[dbo].[BusteTesta] AS P"
                sSql = sSql & vbCrLf & "                     WHERE (idBusta = [" & DbOut & "].[dbo].[BusteTestaPagamento].idBusta) "
                sSql = sSql & vbCrLf & "  )"
                CreaEseguiSpImport(sSql)
            End If
            ' Resets Err so a failure in the replacement step does not leave its number set for
            ' the statements that follow.
            Err.Clear()

            ' For offices other than 1, orphan child rows are also purged through cn. The table
            ' names are unqualified, so these deletes act on the database cn is connected to, not
            ' on DbOut.
            If Not C_Sede = 1 Then
                sSql = " delete from BusteDettaglio "
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " idsedelocale  = " & C_Sede
                sSql = sSql & vbCrLf & " and not exists "
                sSql = sSql & vbCrLf & " (SELECT     idBusta"
                sSql = sSql & vbCrLf & "                     FROM  BusteTesta AS P"
                sSql = sSql & vbCrLf & "                     WHERE (idBusta = BusteDettaglio.idBusta) "
                sSql = sSql & vbCrLf & "  )"
                sSql = sSql & vbCrLf & " delete from BustePagaIrpef"
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " idsedelocale  = " & C_Sede
                sSql = sSql & vbCrLf & " and not exists "
                sSql = sSql & vbCrLf & " (SELECT     idBusta"
                sSql = sSql & vbCrLf & "                     FROM  BusteTesta AS P"
                sSql = sSql & vbCrLf & "                     WHERE (idBusta = BustePagaIrpef.idBusta) "
                sSql = sSql & vbCrLf & "  )"
                sSql = sSql & vbCrLf & " delete from BusteTestaPagamento"
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " idsedelocale  = " & C_Sede
                sSql = sSql & vbCrLf & " and not exists "
                sSql = sSql & vbCrLf & " (SELECT     idBusta"
                sSql = sSql & vbCrLf & "                     FROM  BusteTesta AS P"
                sSql = sSql & vbCrLf & "                     WHERE (idBusta = BusteTestaPagamento.idBusta) "
                sSql = sSql & vbCrLf & "  )"
                cn.Execute(sSql)
            End If
            sSql = ""
            ' Inserts into DbOut each source header of this office that falls in the window and
            ' whose IdBusta is not already there. INSERT ... SELECT maps columns by position, so
            ' both column lists must stay in the same order.
            sSql = "INSERT INTO [" & DbOut & "].[dbo].[bustetesta] ("
            sSql = sSql & vbCrLf & "IDContatto"
            sSql = sSql & vbCrLf & " ,Debito_Credito"
            sSql = sSql & vbCrLf & " ,DataBusta"
            sSql = sSql & vbCrLf & " ,DataPagamento"
            sSql = sSql & vbCrLf & " ,IdSede"
            sSql = sSql & vbCrLf & " ,IdValuta"
            sSql = sSql & vbCrLf & " ,NumeroTransazione"
            sSql = sSql & vbCrLf & " ,InpsDipendente"
            sSql = sSql & vbCrLf & " ,InailDipendente"
            sSql = sSql & vbCrLf & " ,InpsDatore"
            sSql = sSql & vbCrLf & " ,InailDatore"
            sSql = sSql & vbCrLf & " ,DetrazioneIrpef"
            sSql = sSql & vbCrLf & " ,ConguaglioIrpef"
            sSql = sSql & vbCrLf & " ,Debito_CreditoConguaglio"
            sSql = sSql & vbCrLf & " ,IrpefLorda"
            sSql = sSql & vbCrLf & " ,AltreTrattenute"
            sSql = sSql & vbCrLf & " ,Acconti"
            ' IdBusta is copied explicitly, so the key keeps its source value. The NOT EXISTS test
            ' and the later lookup by IdBusta through cn depend on that.
            sSql = sSql & vbCrLf & " ,IdBusta"
            sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
            sSql = sSql & vbCrLf & " ,idSedeLocale"
            sSql = sSql & vbCrLf & " ,IdProgetto"
            sSql = sSql & vbCrLf & " ,DataReport"
            sSql = sSql & vbCrLf & " ,AccontiPagamenti"
            sSql = sSql & vbCrLf & " ,Donazione"
            sSql = sSql & vbCrLf & " ,NettoInBusta"
            sSql = sSql & vbCrLf & " ,IrpefNetta"
            sSql = sSql & vbCrLf & " ,AddRegionale"
            sSql = sSql & vbCrLf & " ,AddComunale"
            sSql = sSql & vbCrLf & " ,ArrPrecedente"
            sSql = sSql & vbCrLf & " ,ArrAttuale"
            sSql = sSql & vbCrLf & " ,IdSedeAmm"
            sSql = sSql & vbCrLf & " ,Oneri0"
            sSql = sSql & vbCrLf & " ,Oneri1"
            sSql = sSql & vbCrLf & " ,Oneri2"
            sSql = sSql & vbCrLf & " ,Oneri3"
            sSql = sSql & vbCrLf & " ,Oneri4"
            sSql = sSql & vbCrLf & " ,OneriOng0"
            sSql = sSql & vbCrLf & " ,OneriOng1"
            sSql = sSql & vbCrLf & " ,OneriOng2"
            sSql = sSql & vbCrLf & " ,OneriOng3"
            sSql = sSql & vbCrLf & " ,OneriOng4"
            sSql = sSql & vbCrLf & " ,ImponibileInps"
            sSql = sSql & vbCrLf & " ,ImponibileInail"
            sSql = sSql & vbCrLf & " ,AlInps"
            sSql = sSql & vbCrLf & " ,AlInail"
            sSql = sSql & vbCrLf & " )"
            sSql = sSql & vbCrLf & " SELECT "
            sSql = sSql & vbCrLf & "IDContatto"
            sSql = sSql & vbCrLf & " ,Debito_Credito"
            sSql = sSql & vbCrLf & " ,DataBusta"
            sSql = sSql & vbCrLf & " ,DataPagamento"
            sSql = sSql & vbCrLf & " ,IdSede"
            sSql = sSql & vbCrLf & " ,IdValuta"
            sSql = sSql & vbCrLf & " ,NumeroTransazione"
            sSql = sSql & vbCrLf & " ,InpsDipendente"
            sSql = sSql & vbCrLf & " ,InailDipendente"
            sSql = sSql & vbCrLf & " ,InpsDatore"
            sSql = sSql & vbCrLf & " ,InailDatore"
            sSql = sSql & vbCrLf & " ,DetrazioneIrpef"
            sSql = sSql & vbCrLf & " ,ConguaglioIrpef"
            sSql = sSql & vbCrLf & " ,Debito_CreditoConguaglio"
            sSql = sSql & vbCrLf & " ,IrpefLorda"
            sSql = sSql & vbCrLf & " ,AltreTrattenute"
            sSql = sSql & vbCrLf & " ,Acconti"
            sSql = sSql & vbCrLf & " ,IdBusta"
            sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
            sSql = sSql & vbCrLf & " ,idSedeLocale"
            sSql = sSql & vbCrLf & " ,IdProgetto"
            sSql = sSql & vbCrLf & " ,DataReport"
            sSql = sSql & vbCrLf & " ,AccontiPagamenti"
            sSql = sSql & vbCrLf & " ,Donazione"
            sSql = sSql & vbCrLf & " ,NettoInBusta"
            sSql = sSql & vbCrLf & " ,IrpefNetta"
            sSql = sSql & vbCrLf & " ,AddRegionale"
            sSql = sSql & vbCrLf & " ,AddComunale"
            sSql = sSql & vbCrLf & " ,ArrPrecedente"
            sSql = sSql & vbCrLf & " ,ArrAttuale"
            sSql = sSql & vbCrLf & " ,IdSedeAmm"
            sSql = sSql & vbCrLf & " ,Oneri0"
            sSql = sSql & vbCrLf & " ,Oneri1"
            sSql = sSql & vbCrLf & " ,Oneri2"
            sSql = sSql & vbCrLf & " ,Oneri3"
            sSql = sSql & vbCrLf & " ,Oneri4"
            sSql = sSql & vbCrLf & " ,OneriOng0"
            sSql = sSql & vbCrLf & " ,OneriOng1"
            sSql = sSql & vbCrLf & " ,OneriOng2"
            sSql = sSql & vbCrLf & " ,OneriOng3"
            sSql = sSql & vbCrLf & " ,OneriOng4"
            sSql = sSql & vbCrLf & " ,ImponibileInps"
            sSql = sSql & vbCrLf & " ,ImponibileInail"
            sSql = sSql & vbCrLf & " ,AlInps"
            sSql = sSql & vbCrLf & " ,AlInail"
            sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[bustetesta]"
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " idsedelocale  = " & C_Sede
            sSql = sSql & vbCrLf & " and "
            ' Repeats the window of the delete above, so headers removed there are the ones that
            ' can come back from DbSource.
            If Id_SedeGlobale = 1 Then
                If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                    sSql = sSql & vbCrLf & " DataBusta  > " & StringaData(F_DataBilancio)
                Else
                    sSql = sSql & vbCrLf & " DataBusta  > " & StringaData(LaDataDefSede(C_Sede))
                End If
            Else
                If C_Sede = 1 Then
                    sSql = sSql & vbCrLf & " DataBusta  > " & StringaData(F_DataBilancio)
                Else
                    If Is_Coordinamento And Not C_Sede = Id_sede Then
                        If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                            sSql = sSql & vbCrLf & " DataBusta  > " & StringaData(F_DataBilancio)
                        Else
                            sSql = sSql & vbCrLf & " DataBusta  > " & StringaData(LaDataDefSede(C_Sede))
                        End If
                    Else
                        If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                            sSql = sSql & vbCrLf & " DataBusta  > " & StringaData(F_DataBilancio)
                        Else
                            sSql = sSql & vbCrLf & " DataBusta  between " & MinoreStringaData(F_DataBilancio)
                            sSql = sSql & vbCrLf & " and " & StringaData(LaDataDefSede(C_Sede))
                        End If
                    End If
                End If
            End If
            ' Skips headers already in DbOut, for example ones kept when the replacement step did
            ' not run, so the insert never repeats an IdBusta.
            sSql = sSql & vbCrLf & " and NOT Exists ( select idbusta  "
            sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[bustetesta]"
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " idbusta = [" & DbSource & "].[dbo].[bustetesta].idbusta"
            sSql = sSql & vbCrLf & ")"

            ' A failure here goes to errori, which shows the message; the purge of DbSource child
            ' rows below still runs afterwards.
            CreaEseguiSpImport(sSql)
            ' The idsedelocale condition keeps this to the current office. On each pass of the
            ' office loop, detail rows of that office whose source header falls in the date range
            ' are removed from DbSource.
            sSql = "delete from [" & DbSource & "].[dbo].[bustedettaglio]"
            sSql = sSql & vbCrLf & " where " &
                " Exists ( select idbusta  "
            sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[bustetesta]"
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " idbusta = [" & DbSource & "].[dbo].[bustedettaglio].idbusta"
            sSql = sSql & vbCrLf & " and idsedelocale  = " & C_Sede
            sSql = sSql & vbCrLf & " and "

            ' This window is built with its own tests. Office 1 uses MinoreStringaData for its
            ' lower bound, and so does a coordinator's Id_SedeGlobale office. The other offices
            ' use StringaData, including at the start of the between range.
            If Id_SedeGlobale = 1 Then
                If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                    sSql = sSql & vbCrLf & " DataBusta  > " & StringaData(F_DataBilancio)
                Else
                    sSql = sSql & vbCrLf & " DataBusta  > " & StringaData(LaDataDefSede(C_Sede))
                End If
            Else
                If C_Sede = 1 Then
                    sSql = sSql & vbCrLf & " DataBusta  > " & MinoreStringaData(F_DataBilancio)
                Else
                    If Is_Coordinamento And C_Sede = Id_SedeGlobale Then
                        If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                            sSql = sSql & vbCrLf & " DataBusta  > " & MinoreStringaData(F_DataBilancio)
                        Else
                            sSql = sSql & vbCrLf & " DataBusta  > " & MinoreStringaData(LaDataDefSede(C_Sede))
                        End If
                    Else
                        If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                            sSql = sSql & vbCrLf & " DataBusta  > " & StringaData(F_DataBilancio)
                        Else
                            sSql = sSql & vbCrLf & " DataBusta  between " & StringaData(F_DataBilancio)
                            sSql = sSql & vbCrLf & " and " & StringaData(LaDataDefSede(C_Sede))
                        End If
                    End If
                End If
            End If
            ' Closes the EXISTS subquery. The next delete is appended to the same batch.
            sSql = sSql & vbCrLf & ")"
            ' The same purge for BustePagaIrpef, with a window built by the same tests, so the
            ' same set of IdBusta is targeted in this table.
            sSql = sSql & vbCrLf & "delete from [" & DbSource & "].[dbo].[BustePagaIrpef]"
            sSql = sSql & vbCrLf & " where " &
                " Exists ( select idbusta  "
            sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[bustetesta]"
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " idbusta = [" & DbSource & "].[dbo].[BustePagaIrpef].idbusta"
            sSql = sSql & vbCrLf & " and idsedelocale  = " & C_Sede
            sSql = sSql & vbCrLf & " and "

            If Id_SedeGlobale = 1 Then
                If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                    sSql = sSql & vbCrLf & " DataBusta  > " & StringaData(F_DataBilancio)
                Else
                    sSql = sSql & vbCrLf & " DataBusta  > " & StringaData(LaDataDefSede(C_Sede))
                End If
            Else
                If C_Sede = 1 Then
                    sSql = sSql & vbCrLf & " DataBusta  > " & MinoreStringaData(F_DataBilancio)
                Else
                    If Is_Coordinamento And C_Sede = Id_SedeGlobale Then 'sono un coordinatore e devo importare i dati della sede mamma
                        If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                            sSql = sSql & vbCrLf & " DataBusta  > " & MinoreStringaData(F_DataBilancio)
                        Else
                            sSql = sSql & vbCrLf & " DataBusta  > " & MinoreStringaData(LaDataDefSede(C_Sede))
                        End If
                    Else
                        If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                            sSql = sSql & vbCrLf & " DataBusta  > " & StringaData(F_DataBilancio)
                        Else
                            sSql = sSql & vbCrLf & " DataBusta  between " & StringaData(F_DataBilancio)
                            sSql = sSql & vbCrLf & " and " & StringaData(LaDataDefSede(C_Sede))
                        End If
                    End If
                End If
            End If
            sSql = sSql & vbCrLf & ")"
            ' The same purge again for BusteTestaPagamento, with the window repeated.
            sSql = sSql & vbCrLf & "delete from [" & DbSource & "].[dbo].[BusteTestaPagamento]"
            sSql = sSql & vbCrLf & " where " &
                " Exists ( select idbusta  "
            sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[bustetesta]"
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " idbusta = [" & DbSource & "].[dbo].[BusteTestaPagamento].idbusta"
            sSql = sSql & vbCrLf & " and idsedelocale  = " & C_Sede
            sSql = sSql & vbCrLf & " and "

            If Id_SedeGlobale = 1 Then
                If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                    sSql = sSql & vbCrLf & " DataBusta  > " & StringaData(F_DataBilancio)
                Else
                    sSql = sSql & vbCrLf & " DataBusta  > " & StringaData(LaDataDefSede(C_Sede))
                End If
            Else
                If C_Sede = 1 Then
                    sSql = sSql & vbCrLf & " DataBusta  > " & MinoreStringaData(F_DataBilancio)
                Else
                    If Is_Coordinamento And C_Sede = Id_SedeGlobale Then 'sono un coordinatore e devo importare i dati della sede mamma

                        If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                            sSql = sSql & vbCrLf & " DataBusta  > " & MinoreStringaData(F_DataBilancio)
                        Else
                            sSql = sSql & vbCrLf & " DataBusta  > " & MinoreStringaData(LaDataDefSede(C_Sede))
                        End If
                    Else
                        If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                            sSql = sSql & vbCrLf & " DataBusta  > " & StringaData(F_DataBilancio)
                        Else
                            sSql = sSql & vbCrLf & " DataBusta  between " & StringaData(F_DataBilancio)
                            sSql = sSql & vbCrLf & " and " & StringaData(LaDataDefSede(C_Sede))
                        End If
                    End If
                End If
            End If
            sSql = sSql & vbCrLf & ")"
            ' One call removes the selected rows from all three child tables in DbSource. The
            ' bustetesta table in DbSource is left untouched, so its headers stay available to
            ' later steps.
            CreaEseguiSpImport(sSql)

            'Apro il db dove devo fare l'Import

            CnS.Open(StringaSynchro)
            ' Reads this office's headers from the synchro database through CnS with the header
            ' window, then copies them one by one into the database behind cn.
            sSql = "select * from bustetesta"
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " idsedelocale  = " & C_Sede
            sSql = sSql & vbCrLf & " and "
            ' The same window as for the header delete and insert: the later of the two dates,
            ' F_DataBilancio alone for office 1, or the closed range for this site's own office.
            If Id_SedeGlobale = 1 Then
                If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                    sSql = sSql & vbCrLf & " DataBusta  > " & StringaData(F_DataBilancio)
                Else
                    sSql = sSql & vbCrLf & " DataBusta  > " & StringaData(LaDataDefSede(C_Sede))
                End If
            Else
                If C_Sede = 1 Then
                    sSql = sSql & vbCrLf & " DataBusta  > " & StringaData(F_DataBilancio)
                Else
                    If Is_Coordinamento And Not C_Sede = Id_sede Then
                        If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                            sSql = sSql & vbCrLf & " DataBusta  > " & StringaData(F_DataBilancio)
                        Else
                            sSql = sSql & vbCrLf & " DataBusta  > " & StringaData(LaDataDefSede(C_Sede))
                        End If
                    Else
                        If LaDataDefSede(C_Sede) < F_DataBilancio() Then
                            sSql = sSql & vbCrLf & " DataBusta  > " & StringaData(F_DataBilancio)
                        Else
                            sSql = sSql & vbCrLf & " DataBusta  between " & MinoreStringaData(F_DataBilancio)
                            sSql = sSql & vbCrLf & " and " & StringaData(LaDataDefSede(C_Sede))
                        End If
                    End If
                End If
            End If
            ' The keyset cursor gives a RecordCount that can be used for progress once the cursor
            ' has moved to the end.
            rrcd0.Open(sSql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            ' Progress is set up only when rows exist, which also keeps RecordCount above zero for
            ' the division below.
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "bustetesta"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                ' MoveLast before reading RecordCount makes sure the full count is known.
                ' MoveFirst then rewinds the cursor for the copy loop.
                rrcd0.MoveLast()
                ' For example, with a bar Maximum of 100 and 8 rows, IncRapp is 12.5 and the bar
                ' reaches exactly 100 after the eighth row.
                IncRapp = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                Rapp = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = Rapp
            End If

            ' The same State guard as earlier, in case Open failed and the error handler resumed
            ' here.
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF

                ' Looks up the header by IdBusta in the database behind cn. An existing row is
                ' overwritten field by field and a missing one is added, so running the import
                ' again updates rows instead of duplicating them.
                sSql = "select * from "
                sSql = sSql & vbCrLf & " bustetesta"
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " IDbusta = " & rrcd0.Fields("IdBusta").Value
                rrcd1.Open(sSql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' Only when no row matches is a new one added; otherwise the first matching row is
                ' edited in place.
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If
                ' Each listed column is copied one to one, IdBusta included, so a new row takes
                ' the source key. A column added to bustetesta needs a line here as well as in
                ' both insert lists.
                rrcd1.Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
                rrcd1.Fields("Debito_Credito").Value = rrcd0.Fields("Debito_Credito").Value
                rrcd1.Fields("databusta").Value = rrcd0.Fields("databusta").Value
                rrcd1.Fields("DataPagamento").Value = rrcd0.Fields("DataPagamento").Value
                rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value
                rrcd1.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                rrcd1.Fields("numerotransazione").Value = rrcd0.Fields("numerotransazione").Value
                rrcd1.Fields("InpsDipendente").Value = rrcd0.Fields("InpsDipendente").Value
                rrcd1.Fields("InailDipendente").Value = rrcd0.Fields("InailDipendente").Value
                rrcd1.Fields("InpsDatore").Value = rrcd0.Fields("InpsDatore").Value
                rrcd1.Fields("InailDatore").Value = rrcd0.Fields("InailDatore").Value
                rrcd1.Fields("DetrazioneIrpef").Value = rrcd0.Fields("DetrazioneIrpef").Value
                rrcd1.Fields("ConguaglioIrpef").Value = rrcd0.Fields("ConguaglioIrpef").Value
                rrcd1.Fields("Debito_CreditoConguaglio").Value = rrcd0.Fields("Debito_CreditoConguaglio").Value
                rrcd1.Fields("IrpefLorda").Value = rrcd0.Fields("IrpefLorda").Value
                rrcd1.Fields("AltreTrattenute").Value = rrcd0.Fields("AltreTrattenute").Value
                rrcd1.Fields("Acconti").Value = rrcd0.Fields("Acconti").Value
                rrcd1.Fields("IdBusta").Value = rrcd0.Fields("IdBusta").Value
                rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
                rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
                rrcd1.Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
                rrcd1.Fields("datareport").Value = rrcd0.Fields("datareport").Value
                rrcd1.Fields("AccontiPagamenti").Value = rrcd0.Fields("AccontiPagamenti").Value
                rrcd1.Fields("Donazione").Value = rrcd0.Fields("Donazione").Value
                rrcd1.Fields("NettoInBusta").Value = rrcd0.Fields("NettoInBusta").Value
                rrcd1.Fields("IrpefNetta").Value = rrcd0.Fields("IrpefNetta").Value
                rrcd1.Fields("AddRegionale").Value = rrcd0.Fields("AddRegionale").Value
                rrcd1.Fields("AddComunale").Value = rrcd0.Fields("AddComunale").Value
                rrcd1.Fields("ArrPrecedente").Value = rrcd0.Fields("ArrPrecedente").Value
                rrcd1.Fields("ArrAttuale").Value = rrcd0.Fields("ArrAttuale").Value
                rrcd1.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
                rrcd1.Fields("Oneri0").Value = rrcd0.Fields("Oneri0").Value
                rrcd1.Fields("Oneri1").Value = rrcd0.Fields("Oneri1").Value
                rrcd1.Fields("Oneri2").Value = rrcd0.Fields("Oneri2").Value
                rrcd1.Fields("Oneri3").Value = rrcd0.Fields("Oneri3").Value
                rrcd1.Fields("Oneri4").Value = rrcd0.Fields("Oneri4").Value
                rrcd1.Fields("OneriOng0").Value = rrcd0.Fields("OneriOng0").Value
                rrcd1.Fields("OneriOng1").Value = rrcd0.Fields("OneriOng1").Value
                rrcd1.Fields("OneriOng2").Value = rrcd0.Fields("OneriOng2").Value
                rrcd1.Fields("OneriOng3").Value = rrcd0.Fields("OneriOng3").Value
                rrcd1.Fields("OneriOng4").Value = rrcd0.Fields("OneriOng4").Value
                rrcd1.Fields("ImponibileInps").Value = rrcd0.Fields("ImponibileInps").Value
                rrcd1.Fields("ImponibileInail").Value = rrcd0.Fields("ImponibileInail").Value
                rrcd1.Fields("AlInps").Value = rrcd0.Fields("AlInps").Value
                rrcd1.Fields("AlInail").Value = rrcd0.Fields("AlInail").Value

                ' Update writes the new or changed row. rrcd1 is closed right after so the next
                ' iteration can reopen it with the next IdBusta.
                rrcd1.Update()

                rrcd1.Close()
                ' If accumulated steps would pass Maximum, for example when rounding makes three
                ' steps of 33.33 sum just above 100, the bar restarts at 0 so Value stays within
                ' the ProgressBar's allowed range.
                If Rapp + IncRapp > ImportaParziale.ProgressBar1.Maximum Then
                    Rapp = 0
                End If
                Rapp = Rapp + IncRapp
                ImportaParziale.ProgressBar1.Value = Rapp
                rrcd0.MoveNext()

            Loop
            ' CnS and rrcd0 are closed before the child importers run and before the next office
            ' reopens them.
            rrcd0.Close()
            CnS.Close()
            ' The three child importers get the office code and the globals Nome_Db and
            ' NomeDbSynchro, not this method's DbOut and DbSource. They run for each office after
            ' its headers have been copied.
            Call Import_bustedettaglio(Nome_Db, NomeDbSynchro, C_Sede)
            Call Import_BustePagaIrpef(Nome_Db, NomeDbSynchro, C_Sede)
            Call Import_BusteTestaPagamento(Nome_Db, NomeDbSynchro, C_Sede)
        Next

        ' Runs once, after every office, with this site's Id_SedeGlobale and a text that names
        ' DbOut.
        Call AggiornaSynchro(Identificasede.Id_SedeGlobale, "Import in " & DbOut & " Buste Paga - Intestazione", "")
        Exit Sub
' Shared error exit: it shows Err.Description and resumes at the statement after the one that
' failed, not at the end of the method.
errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Module
