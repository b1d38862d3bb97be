' Copies payroll header rows (bustetesta) for each local site from a source database into a target
' database, and keeps the dependent detail, Irpef and payment tables in step with those headers.
' Import_bustetesta first reads the distinct site ids from the synchro connection. For each site
' it builds one date window and applies it to the target deletes, to an INSERT ... SELECT that
' skips ids already present, to optional deletes of dependent rows and to an optional row-by-row
' upsert through cn. Module-level state (Ssql, C_Sede, arrInd, NumInd, rrcd0, rrcd1, cn, CnS) is
' assigned here and reused between steps. The three dependent-table imports run for a site only
' after its header rows have been handled.
Partial Module ImportaInHq1
    'BUSTETESTA
    Public Sub Import_bustetesta(ByRef DbOut As String, ByRef DbSource As String)
        ' Any runtime error jumps to errori and later resumes at the statement after the failing
        ' one, so a failed step does not stop the remaining steps or sites.
        On Error GoTo errori

        Dim X As Double
        Dim Perc As Double


        ' NumInd is the highest used index of arrInd, so after this reset the site list has
        ' exactly one slot.
        NumInd = 0
        ReDim arrInd(0)
        ' CnS is the synchro connection. It is opened and closed around each use: here, and again
        ' for every site near the bottom of the loop.
        CnS.Open(StringaSynchro)


        ' Grouping on idsedelocale yields one row per site that has headers dated after the cutoff
        ' below.
        Ssql = "select idsedelocale from Bustetesta "

        Ssql = Ssql & vbCrLf & " where "
        ' The site list uses F_DataBilancio as its cutoff, not the per-site Laserie date used by
        ' the later queries.
        Ssql = Ssql & vbCrLf & "  databusta  > " & StringaData(F_DataBilancio) '<-- qui cambia x sede attuale
        ' When the global site is 1, only the current site Id_sede can appear in the list.
        If Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & vbCrLf & " idsedelocale = " & Id_sede
        End If

        ' For a coordinating global site that differs from the current site, site 1 and the global
        ' site itself are left out. For example, Id_SedeGlobale = 3 and Id_sede = 5 append
        ' "idsedelocale > 1 and not idsedelocale = 3".
        If F_Coordinamento(Id_SedeGlobale) And Id_SedeGlobale <> Id_sede Then
            Ssql = Ssql & vbCrLf & " and idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
        End If

        Ssql = Ssql & vbCrLf & " group by idsedelocale "

        With rrcd0

            .Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            NumInd = 0
            ' With no matching rows the list falls back to Id_sede, so the per-site loop below
            ' always runs at least once.
            If .EOF Then
                arrInd(0) = Id_sede
            Else
                arrInd(0) = .Fields("idsedelocale").Value
            End If

            ' The first row already went into slot 0, so the loop starts at the second row and
            ' grows arrInd by one per row; three sites leave NumInd = 2.
            If Not .EOF Then .MoveNext()
            ' The State check ends the loop if the recordset is not open, for example when an
            ' error resumed past the Open call.
            Do While .State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not .EOF
                NumInd = NumInd + 1
                ReDim Preserve arrInd(NumInd)
                arrInd(NumInd) = .Fields("idsedelocale").Value
                .MoveNext()
            Loop

            .Close()
        End With
        CnS.Close()

        ' Each pass handles one site. Every step below uses C_Sede and rebuilds the same date
        ' window.
        For PS = 0 To NumInd
            C_Sede = arrInd(PS)
            Dim Laserie As Date
            ' Laserie is this site's cutoff date from LaDataDefSedeSynchro, and it is read again
            ' before each later query for the site.
            Laserie = LaDataDefSedeSynchro(C_Sede)

            ' VB's And binds tighter than Or, so this reads ((Sostituisci And global site 1) Or
            ' global site > 1) And C_Sede > 1. Target cleanup therefore runs for every site above
            ' 1 when the global site is above 1, and only in replace mode when the global site is
            ' 1.
            If (Sostituisci And Id_SedeGlobale = 1 Or Id_SedeGlobale > 1) And C_Sede > 1 Then
                ' This builds one batch. It first removes the site's headers in the window from
                ' DbOut, then removes that site's detail, Irpef and payment rows whose idBusta no
                ' longer has a header. The orphan deletes must follow the header delete to catch
                ' the rows it frees.
                Ssql = "delete from [" & DbOut & "].[dbo].[BusteTesta]"
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " idsedelocale  = " & C_Sede
                Ssql = Ssql & vbCrLf & " and "

                ' The window rule, repeated for every query below: global site 1 uses DataBusta >
                ' Laserie; site 1 uses DataBusta > F_DataBilancio; the coordinating global site's
                ' own rows use the range F_DataEsercizio to Laserie; every other site uses
                ' DataBusta > Laserie.
                If Id_SedeGlobale = 1 Then
                    Ssql = Ssql & vbCrLf & " DataBusta  > " & StringaData(Laserie)
                Else
                    If C_Sede = 1 Then
                        Ssql = Ssql & vbCrLf & " DataBusta  > " & StringaData(F_DataBilancio) '<-- qui cambia x sede attuale
                    Else
                        If F_Coordinamento(Id_SedeGlobale) And C_Sede = Id_SedeGlobale Then
                            ' BETWEEN is inclusive at both ends, so a header dated exactly Laserie
                            ' falls inside this window but outside the strict > form used in the
                            ' other branches.
                            Ssql = Ssql & vbCrLf & " DataBusta  between " & StringaData(F_DataEsercizio) '<-- qui cambia x sede attuale
                            Ssql = Ssql & vbCrLf & " and " & StringaData(Laserie)
                        Else
                            Ssql = Ssql & vbCrLf & " DataBusta  > " & StringaData(Laserie)
                        End If
                    End If
                End If


                'BusteDettaglio
                Ssql = Ssql & vbCrLf & " delete from [" & DbOut & "].[dbo].[BusteDettaglio]"
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " idsedelocale  = " & C_Sede
                Ssql = Ssql & vbCrLf & " and not exists "
                Ssql = Ssql & vbCrLf & " (SELECT     idBusta"
                ' The subquery correlates on the fully qualified outer table name, so each
                ' dependent row is checked against the headers still in DbOut after the header
                ' delete.
                Ssql = Ssql & vbCrLf & "                     FROM  [" & DbOut & "].[dbo].[BusteTesta] AS P"
                Ssql = Ssql & vbCrLf & "                     WHERE (idBusta = [" & DbOut & "].[dbo].[BusteDettaglio].idBusta) "
                Ssql = Ssql & vbCrLf & "  )"

                'BustePagaIrpef
                Ssql = Ssql & vbCrLf & " delete from [" & DbOut & "].[dbo].[BustePagaIrpef]"
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " idsedelocale  = " & C_Sede
                Ssql = Ssql & vbCrLf & " and not exists "
                Ssql = Ssql & vbCrLf & " (SELECT     idBusta"
                Ssql = Ssql & vbCrLf & "                     FROM  [" & DbOut & "].[dbo].[BusteTesta] AS P"
                Ssql = Ssql & vbCrLf & "                     WHERE (idBusta = [" & DbOut & "].[dbo].[BustePagaIrpef].idBusta) "
                Ssql = Ssql & vbCrLf & "  )"

                'BusteTestaPagamento
                Ssql = Ssql & vbCrLf & " delete from [" & DbOut & "].[dbo].[BusteTestaPagamento]"
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " idsedelocale  = " & C_Sede
                Ssql = Ssql & vbCrLf & " and not exists "
                Ssql = Ssql & vbCrLf & " (SELECT     idBusta"
                Ssql = Ssql & vbCrLf & "                     FROM  [" & DbOut & "].[dbo].[BusteTesta] AS P"
                Ssql = Ssql & vbCrLf & "                     WHERE (idBusta = [" & DbOut & "].[dbo].[BusteTestaPagamento].idBusta) "
                Ssql = Ssql & vbCrLf & "  )"

                ' The whole delete batch is passed to CreaEseguiSpExport in a single call.
                CreaEseguiSpExport(Ssql)

            End If
            ' Clears any error left over from the export step before the local cleanup runs.
            Err.Clear()
            ' Runs the same orphan cleanup on the unqualified tables of the cn connection,
            ' skipping site 1. The three deletes run as one batch through cn.Execute.
            If C_Sede <> 1 Then
                Ssql = " delete from BusteDettaglio "
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " idsedelocale  = " & C_Sede
                Ssql = Ssql & vbCrLf & " and not exists "
                Ssql = Ssql & vbCrLf & " (SELECT     idBusta"
                Ssql = Ssql & vbCrLf & "                     FROM  BusteTesta AS P"
                Ssql = Ssql & vbCrLf & "                     WHERE (idBusta = BusteDettaglio.idBusta) "
                Ssql = Ssql & vbCrLf & "  )"


                Ssql = Ssql & vbCrLf & " delete from BustePagaIrpef"
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " idsedelocale  = " & C_Sede
                Ssql = Ssql & vbCrLf & " and not exists "
                Ssql = Ssql & vbCrLf & " (SELECT     idBusta"
                Ssql = Ssql & vbCrLf & "                     FROM  BusteTesta AS P"
                Ssql = Ssql & vbCrLf & "                     WHERE (idBusta = BustePagaIrpef.idBusta) "
                Ssql = Ssql & vbCrLf & "  )"


                Ssql = Ssql & vbCrLf & " delete from BusteTestaPagamento"
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " idsedelocale  = " & C_Sede
                Ssql = Ssql & vbCrLf & " and not exists "
                Ssql = Ssql & vbCrLf & " (SELECT     idBusta"
                Ssql = Ssql & vbCrLf & "                     FROM  BusteTesta AS P"
                Ssql = Ssql & vbCrLf & "                     WHERE (idBusta = BusteTestaPagamento.idBusta) "
                Ssql = Ssql & vbCrLf & "  )"

                cn.Execute(Ssql)
            End If
            Ssql = ""
            ' SQL matches the INSERT and SELECT column lists by position, so both must keep the
            ' same order. A new column must be added to both lists and to the field-by-field copy
            ' further down.
            Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[bustetesta] ("
            Ssql = Ssql & vbCrLf & "IDContatto"
            Ssql = Ssql & vbCrLf & " ,Debito_Credito"
            Ssql = Ssql & vbCrLf & " ,DataBusta"
            Ssql = Ssql & vbCrLf & " ,DataPagamento"
            Ssql = Ssql & vbCrLf & " ,IdSede"
            Ssql = Ssql & vbCrLf & " ,IdValuta"
            Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
            Ssql = Ssql & vbCrLf & " ,InpsDipendente"
            Ssql = Ssql & vbCrLf & " ,InailDipendente"
            Ssql = Ssql & vbCrLf & " ,InpsDatore"
            Ssql = Ssql & vbCrLf & " ,InailDatore"
            Ssql = Ssql & vbCrLf & " ,DetrazioneIrpef"
            Ssql = Ssql & vbCrLf & " ,ConguaglioIrpef"
            Ssql = Ssql & vbCrLf & " ,Debito_CreditoConguaglio"
            Ssql = Ssql & vbCrLf & " ,IrpefLorda"
            Ssql = Ssql & vbCrLf & " ,AltreTrattenute"
            Ssql = Ssql & vbCrLf & " ,Acconti"
            Ssql = Ssql & vbCrLf & " ,IdBusta"
            Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
            Ssql = Ssql & vbCrLf & " ,idSedeLocale"
            Ssql = Ssql & vbCrLf & " ,IdProgetto"
            Ssql = Ssql & vbCrLf & " ,DataReport"
            Ssql = Ssql & vbCrLf & " ,AccontiPagamenti"
            Ssql = Ssql & vbCrLf & " ,Donazione"

            Ssql = Ssql & vbCrLf & " ,NettoInBusta"
            Ssql = Ssql & vbCrLf & " ,IrpefNetta"
            Ssql = Ssql & vbCrLf & " ,AddRegionale"
            Ssql = Ssql & vbCrLf & " ,AddComunale"

            Ssql = Ssql & vbCrLf & " ,ArrPrecedente"
            Ssql = Ssql & vbCrLf & " ,ArrAttuale"


            Ssql = Ssql & vbCrLf & " ,IdSedeAmm"
            Ssql = Ssql & vbCrLf & " ,Oneri0"
            Ssql = Ssql & vbCrLf & " ,Oneri1"
            Ssql = Ssql & vbCrLf & " ,Oneri2"
            Ssql = Ssql & vbCrLf & " ,Oneri3"
            Ssql = Ssql & vbCrLf & " ,Oneri4"
            Ssql = Ssql & vbCrLf & " ,OneriOng0"
            Ssql = Ssql & vbCrLf & " ,OneriOng1"
            Ssql = Ssql & vbCrLf & " ,OneriOng2"
            Ssql = Ssql & vbCrLf & " ,OneriOng3"
            Ssql = Ssql & vbCrLf & " ,OneriOng4"
            Ssql = Ssql & vbCrLf & " ,ImponibileInps"
            Ssql = Ssql & vbCrLf & " ,ImponibileInail"
            Ssql = Ssql & vbCrLf & " ,AlInps"
            Ssql = Ssql & vbCrLf & " ,AlInail"

            Ssql = Ssql & vbCrLf & " )"


            Ssql = Ssql & vbCrLf & " SELECT "

            Ssql = Ssql & vbCrLf & "IDContatto"
            Ssql = Ssql & vbCrLf & " ,Debito_Credito"
            Ssql = Ssql & vbCrLf & " ,DataBusta"
            Ssql = Ssql & vbCrLf & " ,DataPagamento"
            Ssql = Ssql & vbCrLf & " ,IdSede"
            Ssql = Ssql & vbCrLf & " ,IdValuta"
            Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
            Ssql = Ssql & vbCrLf & " ,InpsDipendente"
            Ssql = Ssql & vbCrLf & " ,InailDipendente"
            Ssql = Ssql & vbCrLf & " ,InpsDatore"
            Ssql = Ssql & vbCrLf & " ,InailDatore"
            Ssql = Ssql & vbCrLf & " ,DetrazioneIrpef"
            Ssql = Ssql & vbCrLf & " ,ConguaglioIrpef"
            Ssql = Ssql & vbCrLf & " ,Debito_CreditoConguaglio"
            Ssql = Ssql & vbCrLf & " ,IrpefLorda"
            Ssql = Ssql & vbCrLf & " ,AltreTrattenute"
            Ssql = Ssql & vbCrLf & " ,Acconti"
            Ssql = Ssql & vbCrLf & " ,IdBusta"
            Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
            Ssql = Ssql & vbCrLf & " ,idSedeLocale"
            Ssql = Ssql & vbCrLf & " ,IdProgetto"
            Ssql = Ssql & vbCrLf & " ,DataReport"
            Ssql = Ssql & vbCrLf & " ,AccontiPagamenti"
            Ssql = Ssql & vbCrLf & " ,Donazione"

            Ssql = Ssql & vbCrLf & " ,NettoInBusta"
            Ssql = Ssql & vbCrLf & " ,IrpefNetta"
            Ssql = Ssql & vbCrLf & " ,AddRegionale"
            Ssql = Ssql & vbCrLf & " ,AddComunale"
            Ssql = Ssql & vbCrLf & " ,ArrPrecedente"


            Ssql = Ssql & vbCrLf & " ,ArrAttuale"

            Ssql = Ssql & vbCrLf & " ,IdSedeAmm"
            Ssql = Ssql & vbCrLf & " ,Oneri0"
            Ssql = Ssql & vbCrLf & " ,Oneri1"
            Ssql = Ssql & vbCrLf & " ,Oneri2"
            Ssql = Ssql & vbCrLf & " ,Oneri3"
            Ssql = Ssql & vbCrLf & " ,Oneri4"
            Ssql = Ssql & vbCrLf & " ,OneriOng0"
            Ssql = Ssql & vbCrLf & " ,OneriOng1"
            Ssql = Ssql & vbCrLf & " ,OneriOng2"
            Ssql = Ssql & vbCrLf & " ,OneriOng3"
            Ssql = Ssql & vbCrLf & " ,OneriOng4"
            Ssql = Ssql & vbCrLf & " ,ImponibileInps"
            Ssql = Ssql & vbCrLf & " ,ImponibileInail"
            Ssql = Ssql & vbCrLf & " ,AlInps"
            Ssql = Ssql & vbCrLf & " ,AlInail"

            ' Rows are read from the source database, limited to this site and to the same window
            ' used by the deletes.
            Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[bustetesta]"

            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " idsedelocale  = " & C_Sede
            Ssql = Ssql & vbCrLf & " and "
            ' Laserie is fetched again for this site before the window is appended.
            Laserie = LaDataDefSedeSynchro(C_Sede)
            If Id_SedeGlobale = 1 Then
                Ssql = Ssql & vbCrLf & " DataBusta  > " & StringaData(Laserie)
            Else
                If C_Sede = 1 Then
                    Ssql = Ssql & vbCrLf & " DataBusta  > " & StringaData(F_DataBilancio) '<-- qui cambia x sede attuale
                Else
                    If F_Coordinamento(Id_SedeGlobale) And C_Sede = Id_SedeGlobale Then
                        Ssql = Ssql & vbCrLf & " DataBusta  between " & StringaData(F_DataEsercizio) '<-- qui cambia x sede attuale
                        Ssql = Ssql & vbCrLf & " and " & StringaData(Laserie)
                    Else
                        Ssql = Ssql & vbCrLf & " DataBusta  > " & StringaData(Laserie)
                    End If
                End If
            End If

            ' Headers whose idbusta already exists in DbOut are skipped, so re-running the import
            ' inserts no duplicates. This statement does not update existing target rows.
            Ssql = Ssql & vbCrLf & " and NOT Exists ( select idbusta  "
            Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[bustetesta]"
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " idbusta = [" & DbSource & "].[dbo].[bustetesta].idbusta"
            Ssql = Ssql & vbCrLf & ")"
            ' The insert is passed to CreaEseguiSpImport.
            CreaEseguiSpImport(Ssql)

            ' In replace mode, dependent rows in DbOut for this site are removed when their
            ' idbusta belongs to a source header in the window. This clears the way for the three
            ' imports called at the end of the pass.
            If Sostituisci Then
                Ssql = "delete from [" & DbOut & "].[dbo].[bustedettaglio]"
                Ssql = Ssql & vbCrLf & " where  Exists ( select idbusta  "
                Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[bustetesta]"
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " idbusta = [" & DbOut & "].[dbo].[bustedettaglio].idbusta"
                ' The unqualified DataBusta here resolves to the source bustetesta in the
                ' subquery, so the window filters on the source header's date.
                Ssql = Ssql & vbCrLf & " and "
                If Id_SedeGlobale = 1 Then
                    Ssql = Ssql & vbCrLf & " DataBusta  > " & StringaData(Laserie)
                Else
                    If C_Sede = 1 Then
                        Ssql = Ssql & vbCrLf & " DataBusta  > " & StringaData(F_DataBilancio) '<-- qui cambia x sede attuale
                    Else
                        If F_Coordinamento(Id_SedeGlobale) And C_Sede = Id_SedeGlobale Then
                            Ssql = Ssql & vbCrLf & " DataBusta  between " & StringaData(F_DataEsercizio) '<-- qui cambia x sede attuale
                            Ssql = Ssql & vbCrLf & " and " & StringaData(Laserie)
                        Else
                            Ssql = Ssql & vbCrLf & " DataBusta  > " & StringaData(Laserie)
                        End If
                    End If
                End If
                Ssql = Ssql & vbCrLf & ")"
                ' The site filter sits outside the subquery and tests the dependent row's own
                ' IdSedeLocale.
                Ssql = Ssql & vbCrLf & " and IdSedeLocale=" & C_Sede


                Ssql = Ssql & vbCrLf & "delete from [" & DbOut & "].[dbo].[BustePagaIrpef]"
                Ssql = Ssql & vbCrLf & " where  Exists ( select idbusta  "
                Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[bustetesta]"
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " idbusta = [" & DbOut & "].[dbo].[BustePagaIrpef].idbusta"
                Ssql = Ssql & vbCrLf & " and "
                If Id_SedeGlobale = 1 Then
                    Ssql = Ssql & vbCrLf & " DataBusta  > " & StringaData(Laserie)
                Else
                    If C_Sede = 1 Then
                        Ssql = Ssql & vbCrLf & " DataBusta  > " & StringaData(F_DataBilancio) '<-- qui cambia x sede attuale
                    Else
                        If F_Coordinamento(Id_SedeGlobale) And C_Sede = Id_SedeGlobale Then
                            Ssql = Ssql & vbCrLf & " DataBusta  between " & StringaData(F_DataEsercizio) '<-- qui cambia x sede attuale
                            Ssql = Ssql & vbCrLf & " and " & StringaData(Laserie)
                        Else
                            Ssql = Ssql & vbCrLf & " DataBusta  > " & StringaData(Laserie)
                        End If
                    End If
                End If

                Ssql = Ssql & vbCrLf & ")"
                Ssql = Ssql & vbCrLf & " and IdSedeLocale=" & C_Sede

                Ssql = Ssql & vbCrLf & "delete from [" & DbOut & "].[dbo].[BusteTestaPagamento]"
                Ssql = Ssql & vbCrLf & " where  Exists ( select idbusta  "
                Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[bustetesta]"
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " idbusta = [" & DbOut & "].[dbo].[BusteTestaPagamento].idbusta"
                Ssql = Ssql & vbCrLf & " and "
                If Id_SedeGlobale = 1 Then
                    Ssql = Ssql & vbCrLf & " DataBusta  > " & StringaData(Laserie)
                Else
                    If C_Sede = 1 Then
                        Ssql = Ssql & vbCrLf & " DataBusta  > " & StringaData(F_DataBilancio) '<-- qui cambia x sede attuale
                    Else
                        If F_Coordinamento(Id_SedeGlobale) And C_Sede = Id_SedeGlobale Then
                            Ssql = Ssql & vbCrLf & " DataBusta  between " & StringaData(F_DataEsercizio) '<-- qui cambia x sede attuale
                            Ssql = Ssql & vbCrLf & " and " & StringaData(Laserie)
                        Else
                            Ssql = Ssql & vbCrLf & " DataBusta  > " & StringaData(Laserie)
                        End If
                    End If
                End If


                Ssql = Ssql & vbCrLf & ")"
                Ssql = Ssql & vbCrLf & " and IdSedeLocale=" & C_Sede
                ' All three dependent deletes run together in one CreaEseguiSpImport call.
                CreaEseguiSpImport(Ssql)
            End If

            ' A second read of the synchro source, filtered by the same site and window, drives
            ' the row-by-row copy below.
            CnS.Open(StringaSynchro)
            Ssql = "select * from bustetesta"

            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " idsedelocale  = " & C_Sede


            Ssql = Ssql & vbCrLf & " and "
            Laserie = LaDataDefSedeSynchro(C_Sede)
            If Id_SedeGlobale = 1 Then
                Ssql = Ssql & vbCrLf & " DataBusta  > " & StringaData(Laserie)
            Else
                If C_Sede = 1 Then
                    Ssql = Ssql & vbCrLf & " DataBusta  > " & StringaData(F_DataBilancio) '<-- qui cambia x sede attuale
                Else
                    If F_Coordinamento(Id_SedeGlobale) And C_Sede = Id_SedeGlobale Then
                        Ssql = Ssql & vbCrLf & " DataBusta  between " & StringaData(F_DataEsercizio) '<-- qui cambia x sede attuale
                        Ssql = Ssql & vbCrLf & " and " & StringaData(Laserie)
                    Else
                        Ssql = Ssql & vbCrLf & " DataBusta  > " & StringaData(Laserie)
                    End If
                End If
            End If

            ' The recordset is opened only in replace mode. Otherwise the query text is built but
            ' not run, and the pass goes straight to the dependent imports.
            If Sostituisci Then
                With rrcd0
                    .Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    If Not .EOF Then
                        ' The progress display is set up only when the recordset has at least one
                        ' row.
                        ImportaParziale.Comunica.Text = "bustetesta"
                        ImportaParziale.Refresh()
                        ImportaParziale.ProgressBar1.Visible = True
                        ' The cursor moves to the end and back so RecordCount is known before it
                        ' divides the bar's range. For example, Maximum 100 over 40 headers gives
                        ' a step of 2.5.
                        .MoveLast()
                        Perc = ImportaParziale.ProgressBar1.Maximum / .RecordCount
                        X = 0
                        .MoveFirst()
                        ImportaParziale.ProgressBar1.Value = X
                    End If
                    Do While .State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not .EOF

                        Ssql = "select * from "
                        Ssql = Ssql & vbCrLf & " bustetesta"
                        Ssql = Ssql & vbCrLf & " where "
                        ' Each source header is looked up in cn's bustetesta by IDbusta. If none
                        ' is found a new row is added, otherwise the existing row is overwritten,
                        ' so this acts as an upsert keyed on idbusta.
                        Ssql = Ssql & vbCrLf & " IDbusta = " & .Fields("idbusta").Value
                        rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                        If rrcd1.EOF Then
                            rrcd1.AddNew()
                        End If
                        ' Every field is copied by name, including idbusta itself, so the target
                        ' keeps the source ids instead of producing new ones.
                        rrcd1.Fields("idContatto").Value = .Fields("idContatto").Value
                        rrcd1.Fields("Debito_Credito").Value = .Fields("Debito_Credito").Value
                        rrcd1.Fields("DataBusta").Value = .Fields("DataBusta").Value
                        rrcd1.Fields("Datapagamento").Value = .Fields("Datapagamento").Value
                        rrcd1.Fields("idsede").Value = .Fields("idsede").Value
                        rrcd1.Fields("IdValuta").Value = .Fields("IdValuta").Value
                        rrcd1.Fields("NumeroTransazione").Value = .Fields("NumeroTransazione").Value
                        rrcd1.Fields("InpsDipendente").Value = .Fields("InpsDipendente").Value
                        rrcd1.Fields("InailDipendente").Value = .Fields("InailDipendente").Value
                        rrcd1.Fields("InpsDatore").Value = .Fields("InpsDatore").Value
                        rrcd1.Fields("InailDatore").Value = .Fields("InailDatore").Value
                        rrcd1.Fields("DetrazioneIrpef").Value = .Fields("DetrazioneIrpef").Value
                        rrcd1.Fields("ConguaglioIrpef").Value = .Fields("ConguaglioIrpef").Value
                        rrcd1.Fields("Debito_CreditoConguaglio").Value = .Fields("Debito_CreditoConguaglio").Value
                        rrcd1.Fields("IrpefLorda").Value = .Fields("IrpefLorda").Value
                        rrcd1.Fields("AltreTrattenute").Value = .Fields("AltreTrattenute").Value
                        rrcd1.Fields("Acconti").Value = .Fields("Acconti").Value
                        rrcd1.Fields("idbusta").Value = .Fields("idbusta").Value
                        rrcd1.Fields("ComodoAutoNumberSede").Value = .Fields("ComodoAutoNumberSede").Value
                        rrcd1.Fields("idsedelocale").Value = .Fields("idsedelocale").Value
                        rrcd1.Fields("idprogetto").Value = .Fields("idprogetto").Value
                        rrcd1.Fields("DataReport").Value = .Fields("DataReport").Value
                        rrcd1.Fields("AccontiPagamenti").Value = .Fields("AccontiPagamenti").Value

                        rrcd1.Fields("Donazione").Value = .Fields("Donazione").Value
                        rrcd1.Fields("NettoInBusta").Value = .Fields("NettoInBusta").Value
                        rrcd1.Fields("IrpefNetta").Value = .Fields("IrpefNetta").Value
                        rrcd1.Fields("AddRegionale").Value = .Fields("AddRegionale").Value
                        rrcd1.Fields("AddComunale").Value = .Fields("AddComunale").Value
                        rrcd1.Fields("ArrPrecedente").Value = .Fields("ArrPrecedente").Value

                        rrcd1.Fields("ArrAttuale").Value = .Fields("ArrAttuale").Value
                        rrcd1.Fields("IdSedeAmm").Value = .Fields("IdSedeAmm").Value
                        rrcd1.Fields("Oneri0").Value = .Fields("Oneri0").Value
                        rrcd1.Fields("Oneri1").Value = .Fields("Oneri1").Value
                        rrcd1.Fields("Oneri2").Value = .Fields("Oneri2").Value
                        rrcd1.Fields("Oneri3").Value = .Fields("Oneri3").Value
                        rrcd1.Fields("Oneri4").Value = .Fields("Oneri4").Value
                        rrcd1.Fields("OneriOng0").Value = .Fields("OneriOng0").Value
                        rrcd1.Fields("OneriOng1").Value = .Fields("OneriOng1").Value
                        rrcd1.Fields("OneriOng2").Value = .Fields("OneriOng2").Value
                        rrcd1.Fields("OneriOng3").Value = .Fields("OneriOng3").Value
                        rrcd1.Fields("OneriOng4").Value = .Fields("OneriOng4").Value
                        rrcd1.Fields("ImponibileInps").Value = .Fields("ImponibileInps").Value
                        rrcd1.Fields("ImponibileInail").Value = .Fields("ImponibileInail").Value
                        rrcd1.Fields("AlInps").Value = .Fields("AlInps").Value
                        rrcd1.Fields("AlInail").Value = .Fields("AlInail").Value

                        ' rrcd1 is closed after each row so it can be reopened for the next
                        ' IDbusta.
                        rrcd1.Update()
                        rrcd1.Close()

                        ' If the next step would pass the bar's Maximum, the position restarts
                        ' from 0. With Maximum 100 and a step of 30, the values run 30, 60, 90,
                        ' then 30 again.
                        If X + Perc > ImportaParziale.ProgressBar1.Maximum Then
                            X = 0
                        End If
                        X = X + Perc
                        ImportaParziale.ProgressBar1.Value = X
                        .MoveNext()
                    Loop

                    .Close()
                End With
            End If
            ' This Close matches the Open at the top of this site's copy step.
            CnS.Close()

            ' The dependent tables for this site are imported after its headers. Their database
            ' names come from ApriDbSede.Nome_Db and NomeDbSynchro, not from DbOut and DbSource.
            Import_bustedettaglio(ApriDbSede.Nome_Db, NomeDbSynchro, C_Sede)
            Import_BustePagaIrpef(ApriDbSede.Nome_Db, NomeDbSynchro, C_Sede)
            Import_BusteTestaPagamento(ApriDbSede.Nome_Db, NomeDbSynchro, C_Sede)

        Next PS
        ' After all sites are done, one entry naming the target database is recorded through
        ' AggiornaSynchro.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Buste Paga - Intestazione", "")
        Exit Sub
' The handler shows the error text and saves the Ssql statement being built or run when the error
' occurred.
errori:
        MsgBox(Err.Description)
        SalvaInTxtComando(Ssql)
        ' Resume Next continues at the statement after the one that failed, so the remaining
        ' statements and sites still run.
        Resume Next
    End Sub
End Module
