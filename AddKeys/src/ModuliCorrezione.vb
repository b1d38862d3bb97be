''' <summary>
''' Removes leftover work tables and views from the database reached through the shared connection
''' cn, choosing them by name pattern. PulisciTemp first rebuilds ElencoTabellePulizia as a copy of
''' INFORMATION_SCHEMA.Tables. It then walks that copy with the shared recordset rrcd1 and passes
''' each matching name to CancellaTab (DROP TABLE) or CancellaView (DROP VIEW). Walking a copied
''' list rather than the live catalog keeps the rows fixed while objects are being dropped. Failures
''' are swallowed throughout, so a name that cannot be dropped, or is dropped twice, does not stop
''' the sweep. The shared variable sql is overwritten as scratch space.
''' </summary>
Module ModuliCorrezione


    ''' <summary>
    ''' Drops one table by name. The name goes inside square brackets with each ] doubled, so it
    ''' stays a single identifier even with spaces or brackets in it; for example, a]b becomes
    ''' [a]]b]. No schema is given, so the name is resolved the way the connection resolves
    ''' unqualified names.
    ''' </summary>
    Private Sub CancellaTab(ByVal C_Str As String)
        ' Any error jumps to L0, whose Resume Next continues at Exit Sub. A typical error is the
        ' table already being gone because an earlier pattern dropped it. The caller never sees
        ' the failure.
        On Error GoTo L0

        cn.Execute("DROP TABLE [" & Replace(C_Str, "]", "]]") & "]")

        Exit Sub

L0:
        Resume Next

    End Sub

    ''' <summary>
    ''' Same quoting and silent failure as CancellaTab, but issues DROP VIEW.
    ''' </summary>
    Private Sub CancellaView(ByVal C_Str As String)
        On Error GoTo L0

        cn.Execute("DROP View [" & Replace(C_Str, "]", "]]") & "]")

        Exit Sub

L0:
        Resume Next

    End Sub

    Public Sub PulisciTemp()

        ' The catalog copy does not exist on a first run, so an error from this drop is ignored.
        On Error Resume Next

        '********* creo la tabella del catalogo *********************

        sql = "DROP TABLE ElencoTabellePulizia "
        cn.Execute(sql)

        ' From here on, errors jump to L0, which resumes at the statement after the failing one. A
        ' failed CREATE or INSERT therefore does not end the routine.
        On Error GoTo L0

        ' IDAutonumber numbers each copied row. The other columns mirror the
        ' INFORMATION_SCHEMA.Tables columns copied below.
        sql = "CREATE TABLE ElencoTabellePulizia ("

        sql += vbCrLf & " IDAutonumber int NOT NULL  IDENTITY(1,1) "
        sql += vbCrLf & " ,TABLE_CATALOG NVarchar(255) NULL"
        sql += vbCrLf & " ,TABLE_SCHEMA NVarchar(255) NULL"
        sql += vbCrLf & " ,TABLE_NAME NVarchar(255) NULL"
        sql += vbCrLf & " ,TABLE_TYPE NVarchar(255) NULL"

        sql += vbCrLf & " )"

        cn.Execute(sql)

        ' Copies every row of INFORMATION_SCHEMA.Tables, tables and views alike, into the catalog
        ' copy.
        sql = "INSERT INTO ElencoTabellePulizia (TABLE_CATALOG, TABLE_SCHEMA, TABLE_NAME, TABLE_TYPE)"
        sql += "SELECT     TOP (100) PERCENT TABLE_CATALOG, TABLE_SCHEMA, TABLE_NAME, TABLE_TYPE"
        sql += vbCrLf & "From INFORMATION_SCHEMA.Tables"
        sql += vbCrLf & "ORDER BY TABLE_NAME"

        cn.Execute(sql)

        '*********** Cancella le tabelle in una lista **************

        sql = "SELECT    TABLE_CATALOG, TABLE_SCHEMA, TABLE_NAME, TABLE_TYPE"
        ' Sorting by type and then name puts every BASE TABLE row before every VIEW row, so all
        ' table drops happen before any view drop.
        sql += vbCrLf & "From ElencoTabellePulizia"
        sql += vbCrLf & "ORDER BY TABLE_TYPE,TABLE_NAME"

        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' If Open failed, L0 resumed here, and this check ends the routine without dropping
        ' anything.
        If rrcd1.State <> ADODB.ObjectStateEnum.adStateOpen Then Exit Sub

        Do While Not rrcd1.EOF
            Dim myTable As String

            ' Set again on each row, so a failure on one name skips only that statement and the
            ' loop carries on.
            On Error GoTo L0

            myTable = rrcd1.Fields("table_name").Value

            ' Only BASE TABLE and VIEW rows are acted on. Any other TABLE_TYPE value falls
            ' straight through to MoveNext.
            Select Case rrcd1.Fields("table_type").Value

                Case "BASE TABLE"

                    ' Most tests below require the name to be longer than its prefix, so the
                    ' object named exactly as the prefix is kept. Whether Like compares
                    ' case-sensitively depends on the Option Compare setting, which decides
                    ' whether mixed-case variants such as salElig and SalElig match the same
                    ' names.
                    If myTable Like "bustedettaglio*" And Len(myTable) > Len("bustedettaglio") Then
                        CancellaTab(myTable)
                    End If

                    If myTable Like "TempLgg*" And Len(myTable) > Len("TempLgg") Then
                        CancellaTab(myTable)
                    End If

                    If myTable Like "CorrezioneContabilita*" And Len(myTable) > Len("CorrezioneContabilita") Then
                        CancellaTab(myTable)
                    End If

                    If myTable Like "Busta2016*" And Len(myTable) > Len("Busta2016") Then
                        CancellaTab(myTable)
                    End If

                    If myTable Like "BustePagaVellalorRegistra*" And Len(myTable) > Len("BustePagaVellalorRegistra") Then
                        CancellaTab(myTable)
                    End If

                    If myTable Like "BustePagaIrpef*" And Len(myTable) > Len("BustePagaIrpef") Then
                        CancellaTab(myTable)
                    End If

                    If myTable Like "ChiusuraTrasf*" And Len(myTable) > Len("ChiusuraTrasf") Then
                        CancellaTab(myTable)
                    End If

                    If myTable Like "ContabilitaProgettoXls*" And Len(myTable) > Len("ContabilitaProgettoXls") Then
                        CancellaTab(myTable)
                    End If

                    If myTable Like "FoglioCassa*" And Len(myTable) > Len("FoglioCassa") Then
                        CancellaTab(myTable)
                    End If

                    If myTable Like "FoglioCCredito*" And Len(myTable) > Len("FoglioCCredito") Then
                        CancellaTab(myTable)
                    End If

                    If myTable Like "FoglioConciliazione*" And Len(myTable) > Len("FoglioConciliazione") Then
                        CancellaTab(myTable)
                    End If

                    If myTable Like "Percipientidettaglio*" And Len(myTable) > Len("Percipientidettaglio") Then
                        CancellaTab(myTable)
                    End If

                    If myTable Like "PercipientiIrpef*" And Len(myTable) > Len("PercipientiIrpef") Then
                        CancellaTab(myTable)
                    End If

                    If myTable Like "TabellaUn*" And Len(myTable) > Len("TabellaUn") Then
                        CancellaTab(myTable)
                    End If

                    ' BusteTestaPagamento is kept even though it matches the prefix and is longer
                    ' than it.
                    If myTable Like "BusteTesta*" And Len(myTable) > Len("bustetesta") And myTable <> "BusteTestaPagamento" Then
                        CancellaTab(myTable)
                    End If

                    If myTable Like "tempPrevImportazione*" And Len(myTable) > Len("tempPrevImportazione") Then
                        CancellaTab(myTable)
                    End If

                    ' Broad prefix: any base table starting with temp plus at least one more
                    ' character, such as tempConti1, is dropped here. Once this drop succeeds, the
                    ' later tempConti, tempContiImportazione and tempImportazione checks find the
                    ' table gone, and their CancellaTab calls fail silently.
                    If myTable Like "temp*" And Len(myTable) > Len("temp") Then
                        CancellaTab(myTable)
                    End If

                    If myTable Like "InforEuro*" And Len(myTable) > Len("InforEuro") Then
                        CancellaTab(myTable)
                    End If

                    If myTable Like "PreparaPagamentiSad*" And Len(myTable) > Len("PreparaPagamentiSad") Then
                        CancellaTab(myTable)
                    End If

                    If myTable Like "TabellaIntroiti*" And Len(myTable) > Len("TabellaIntroiti") Then
                        CancellaTab(myTable)
                    End If

                    If myTable Like "TMP_Contatti*" And Len(myTable) > Len("TMP_Contatti") Then
                        CancellaTab(myTable)
                    End If

                    ' Prefixes checked without a length test also drop the object whose name
                    ' equals the prefix itself, such as a table named exactly InserimentoProgetto.
                    If myTable Like "InserimentoProgetto*" Then
                        CancellaTab(myTable)
                    End If

                    If myTable Like "CorrezioneContabilita*" Then
                        CancellaTab(myTable)
                    End If

                    If myTable Like "Journal*" And Len(myTable) > Len("Journal") Then
                        On Error GoTo L0
                        CancellaTab(myTable)
                    End If

                    If myTable Like "PercipientiDettaglio*" And Len(myTable) > Len("PercipientiDettaglio") Then
                        On Error GoTo L0
                        CancellaTab(myTable)
                    End If

                    If myTable Like "tempContiImportazione*" And Len(myTable) > Len("tempContiImportazione") Then
                        On Error GoTo L0
                        CancellaTab(myTable)
                    End If

                    If myTable Like "tempConti*" And Len(myTable) > Len("tempConti") Then
                        On Error GoTo L0
                        CancellaTab(myTable)
                    End If

                    If myTable Like "tmpStampaPercipienti*" And Len(myTable) > Len("tmpStampaPercipienti") Then
                        On Error GoTo L0
                        CancellaTab(myTable)
                    End If

                    If myTable Like "tempImportazione*" And Len(myTable) > Len("tempImportazione") Then
                        On Error GoTo L0
                        CancellaTab(myTable)
                    End If

                    If myTable Like "tmpStampaBuste*" And Len(myTable) > Len("tmpStampaBuste") Then
                        On Error GoTo L0
                        CancellaTab(myTable)
                    End If

                    If myTable Like "TotaliIva*" And Len(myTable) > Len("TotaliIva") Then
                        On Error GoTo L0

                        CancellaTab(myTable)
                    End If

                    If myTable Like "ImportaTassi*" Then
                        CancellaTab(myTable)
                    End If

                    If myTable Like "ImportaDaXls*" Then
                        CancellaTab(myTable)
                    End If

                    ' PercipientiTestaPagamento is kept, following the same rule as BusteTesta.
                    If myTable Like "PercipientiTesta*" And Len(myTable) > Len("PercipientiTesta") And myTable <> "PercipientiTestaPagamento" Then
                        CancellaTab(myTable)
                    End If

                    If myTable Like "CambiValuta*" And Len(myTable) > Len("CambiValuta") Then
                        CancellaTab(myTable)
                    End If

                    If myTable Like "BustePagaVellalorTemp*" Then
                        CancellaTab(myTable)
                    End If

                    If myTable Like "ChiusuraAutoOng*" Then
                        CancellaTab(myTable)
                    End If

                    If myTable Like "ChiusuraOng*" Then
                        CancellaTab(myTable)
                    End If

                    If myTable Like "FoglioConciliazione*" Then
                        CancellaTab(myTable)
                    End If

                    If myTable Like "TempbusteLoco*" Then
                        CancellaTab(myTable)
                    End If

                    If myTable Like "TempNomiBudget*" Then
                        CancellaTab(myTable)
                    End If

                    If myTable Like "TempRiepBudget*" Then
                        CancellaTab(myTable)
                    End If

                    If myTable Like "TempWepBudget*" Then
                        CancellaTab(myTable)
                    End If

                    ' This drop bypasses CancellaTab, so its error goes to the routine's own L0,
                    ' which resumes at the next statement. The earlier TempLgg check already
                    ' matched the same names, so by now the table is normally gone and this
                    ' statement takes that error path.
                    If myTable Like "TempLgg*" And Len(myTable) > Len("TempLgg") Then
                        sql = myTable
                        cn.Execute("DROP TABLE [" & Replace(sql, "]", "]]") & "]")
                    End If

                    If myTable Like "TempMov*" Then
                        CancellaTab(myTable)
                    End If

                    ' Matches Temp anywhere in the name, not only at the start, for names longer
                    ' than 11 characters (the length of TmpBilancio). For example, ContiTempAnno
                    ' (13) is dropped and ImportTemp (10) is kept.
                    If myTable Like "*Temp*" And Len(myTable) > Len("TmpBilancio") Then
                        CancellaTab(myTable)
                    End If

                    ' Every base table starting with Tmp is dropped, including one named just Tmp.
                    ' This already covers the TmpBaseConti names below.
                    If myTable Like "Tmp*" Then
                        CancellaTab(myTable)
                    End If

                    If myTable Like "TmpBaseConti*" Then
                        CancellaTab(myTable)
                    End If


                ' Views follow the same prefix and length conventions but are passed to
                ' CancellaView.
                Case "VIEW"

                    If myTable Like "MovimentiBilancio*" And Len(myTable) > Len("MovimentiBilancio") Then
                        CancellaView(myTable)
                    End If

                    If myTable Like "BustePagaVellalorRiep*" And Len(myTable) > Len("BustePagaVellalorRiep") Then
                        CancellaView(myTable)
                    End If

                    If myTable Like "ContForfait*" And Len(myTable) > Len("ContForfait") Then
                        CancellaView(myTable)
                    End If


                    If myTable Like "DateReport*" And Len(myTable) > Len("DateReport") Then
                        CancellaView(myTable)
                    End If

                    ' Takes every view starting with Movimenti that is longer than 9 characters,
                    ' such as MovimentiBilancio (17). Once those are dropped here, the
                    ' MovimentiBilancio and MovimentiPreparaExportBudget checks find them already
                    ' gone.
                    If myTable Like "Movimenti*" And Len(myTable) > Len("Movimenti") Then
                        CancellaView(myTable)
                    End If


                    If myTable Like "PreparaExportBudget*" And Len(myTable) > Len("PreparaExportBudget") Then
                        CancellaView(myTable)
                    End If

                    If myTable Like "DonazioniCalcolaMesi*" And Len(myTable) > Len("DonazioniCalcolaMesi") Then
                        CancellaTab(myTable)
                    End If

                    If myTable Like "EstazioneRiepilogoProgetti*" And Len(myTable) > Len("EstazioneRiepilogoProgetti") Then
                        CancellaView(myTable)
                    End If

                    If myTable Like "ReminderDonatore*" And Len(myTable) > Len("ReminderDonatore") Then
                        CancellaView(myTable)
                    End If

                    If myTable Like "DonazioniCalcolaMesi*" And Len(myTable) > Len("DonazioniCalcolaMesi") Then
                        CancellaView(myTable)
                    End If

                    If myTable Like "ReminderDonatore*" And Len(myTable) > Len("ReminderDonatore") Then
                        CancellaView(myTable)
                    End If


                    If myTable Like "SalElig*" Then
                        CancellaView(myTable)
                    End If

                    If myTable Like "EstazioneRiepilogoProgetti*" Then
                        CancellaView(myTable)
                    End If

                    If myTable Like "EstraiBudget*" Then
                        CancellaView(myTable)
                    End If

                    If myTable Like "EstraiElencoMov*" Then
                        CancellaView(myTable)
                    End If

                    If myTable Like "EstrazioneBudgetImpegnato*" Then
                        CancellaView(myTable)
                    End If

                    If myTable Like "EstrazionePrevisionale*" Then
                        CancellaView(myTable)
                    End If

                    If myTable Like "ExpRiepVar*" Then
                        CancellaView(myTable)
                    End If

                    If myTable Like "MovimentiPreparaExportBudget*" Then
                        CancellaView(myTable)
                    End If

                    If myTable Like "salElig*" Then
                        CancellaView(myTable)
                    End If

                    If myTable Like "VediAltriLoco*" Then
                        CancellaView(myTable)
                    End If

                    If myTable Like "VediCashLoco*" Then
                        CancellaView(myTable)
                    End If

                    If myTable Like "VediFornitoriLoco*" Then
                        CancellaView(myTable)
                    End If

                    If myTable Like "VediFornitoriPagatiLoco*" Then
                        CancellaView(myTable)
                    End If

                    If myTable Like "VediLocoAltri*" Then
                        CancellaView(myTable)
                    End If

                    ' Matches only names beginning with VediLoco, which includes VediLocoAltri.
                    ' Names such as VediAltriLoco, VediCashLoco or VediExpLoco need their own
                    ' checks.
                    If myTable Like "VediLoco*" Then
                        CancellaView(myTable)
                    End If

                    If myTable Like "VediNonLoco*" Then
                        CancellaView(myTable)
                    End If

                    If myTable Like "VistaContiEBudget*" Then
                        CancellaView(myTable)
                    End If

                    If myTable Like "VisualizzaSal*" Then
                        CancellaView(myTable)
                    End If

                    If myTable Like "BustePagaVellalorRiep*" Then
                        CancellaView(myTable)
                    End If

                    If myTable Like "VediExpLocoCurr*" Then
                        CancellaView(myTable)
                    End If

                    If myTable Like "VediExpLoco*" Then
                        CancellaView(myTable)
                    End If

            End Select

            ' No pattern above matches ElencoTabellePulizia, so the rows being walked are never
            ' dropped out from under the cursor.
            rrcd1.MoveNext()

        Loop
        ' The catalog copy is left in place after the sweep. It is dropped and rebuilt at the
        ' start of the next call.
        rrcd1.Close()

        Exit Sub

' Shared error target for the whole routine: Resume Next returns to the statement after whichever
' one failed. A failure mid-loop therefore never ends the sweep, and no error ever reaches the
' caller.
L0:
        Resume Next
    End Sub

End Module
