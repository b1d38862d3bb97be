''' <summary>
''' Removes working tables and views from the database through the shared connection cn, ignoring
''' any drop that fails. EliminaTabTempo sweeps a fixed list of object names, each ending with the
''' value of ApriDbSede.NomePc, so only the objects carrying that suffix are touched. The two
''' private helpers each drop one table or one view whose complete name the caller supplies. None of
''' the routines returns a result or reports which objects existed, so callers cannot tell whether
''' anything was dropped. All of them depend on cn already being open before they are called.
''' </summary>
Module ModuliCorrezione

    ''' <summary>
    ''' Drops every listed table and then every listed view, building each name as the base name
    ''' followed by ApriDbSede.NomePc. For example, with a suffix of X the first statement sent is
    ''' DROP TABLE AnalisiFEX. Running it again is harmless, because objects that are already gone
    ''' simply raise errors that are ignored.
    ''' </summary>
    Sub EliminaTabTempo()
        ' When any Execute fails, because the object is missing or for any other reason, control
        ' continues with the next statement. One absent table therefore does not stop the rest of
        ' the sweep, and no failure reaches the caller.
        On Error Resume Next


        ' The base name and the suffix are joined with no separator, quoting or brackets, so the
        ' combined text must be a valid unquoted identifier. If it is not, that DROP fails and is
        ' silently skipped.
        cn.Execute("DROP TABLE AnalisiFE" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE BustePagaIrpef" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE BusteTesta" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE CalcoloForfait" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE CambiaDiretto" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE CambiaDirettoReport" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE CambiFissi" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE CashFlow" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE ChiusuraFE" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE ChiusuraField" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE ContabilitaProgetto" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE CorrezioneContabilita" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE Entrate" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE ErrScad" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE ExpStatoDonor" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE FatturaEl_" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE FE_Temp" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE Flussi" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE FoglioConciliazione" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE FornitoriPreparaPagamenti" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE ImportaDaXlsMe" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE InforEuro" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE InserimentoProgetto" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE Journal" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE ListaCheck" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE ListaCheck" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE MEP" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE NoteDiDebito" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE PartitaDoppiaBudgetValuta" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE PartitaDoppiaDiffCambi" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE PercipientiIrpef" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE PercipientiTesta" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE PG_" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE RH_" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE RIFatturaEl_" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE TABApertureDaCancellare" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE TabellaRiepilogoProgetti" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE TabellaUn" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE tempAics" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE TempAnalisiProgettiValuta" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE TempAperture" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE tempBancheSedi" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE TempCambi" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE TempCambiFissi" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE TempCespiti" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE tempConti" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE tempContiImportazione" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE TempDatePD" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE TempErroriDateReport" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE tempImportazione" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE tempIntroiti" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE TempLgg" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE TempLggBis" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE TempLggBusta" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE TempMov" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE TempNomiBudget" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE TEMPpartitadoppia" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE tempPersonale" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE tempPrevImportazione" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE TempSaldiAperture" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE tempTransfers" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE tempValute" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE TMP_Contatti" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE TmpBaseConti" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE TmpCambiUN" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE TmpChiusura" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE TmpChiusuraPYear" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE TmpPrevAnno" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE TmpRevision" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE TmpRevision" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE tmpStampaBuste" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE tmpStampaPercipienti" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE TotaliIva" & ApriDbSede.NomePc)
        cn.Execute("DROP TABLE Uscite" & ApriDbSede.NomePc)
        ' Views need DROP VIEW rather than DROP TABLE. From here to the end, the same suffix rule
        ' applies to view names.
        cn.Execute("DROP VIEW BustePagaVellalorRiep" & ApriDbSede.NomePc)
        cn.Execute("DROP VIEW CambiValuta" & ApriDbSede.NomePc)
        cn.Execute("DROP VIEW ContForfait" & ApriDbSede.NomePc)
        cn.Execute("DROP VIEW DateReport" & ApriDbSede.NomePc)
        cn.Execute("DROP VIEW EstazioneRiepilogoProgetti" & ApriDbSede.NomePc)
        cn.Execute("DROP VIEW EstraiBudget" & ApriDbSede.NomePc)
        cn.Execute("DROP VIEW EstraiDetRecuperiONG" & ApriDbSede.NomePc)
        cn.Execute("DROP VIEW EstrazioneBudgetImpegnato" & ApriDbSede.NomePc)
        cn.Execute("DROP VIEW MovimentiBilancio" & ApriDbSede.NomePc)
        cn.Execute("DROP VIEW PreparaExportBudget" & ApriDbSede.NomePc)
        cn.Execute("DROP VIEW salElig" & ApriDbSede.NomePc)
        cn.Execute("DROP VIEW VediAltriLoco" & ApriDbSede.NomePc)
        cn.Execute("DROP VIEW VediAltriLocoCurr" & ApriDbSede.NomePc)
        cn.Execute("DROP VIEW VediCashLoco" & ApriDbSede.NomePc)
        cn.Execute("DROP VIEW VediExpLoco" & ApriDbSede.NomePc)
        cn.Execute("DROP VIEW VediExpLocoCurr" & ApriDbSede.NomePc)
        cn.Execute("DROP VIEW VediFornitoriLoco" & ApriDbSede.NomePc)
        cn.Execute("DROP VIEW VediFornitoriLocoCurr" & ApriDbSede.NomePc)
        cn.Execute("DROP VIEW VediFornitoriPagatiLoco" & ApriDbSede.NomePc)
        cn.Execute("DROP VIEW VediFornitoriPagatiLocoCurr" & ApriDbSede.NomePc)
        cn.Execute("DROP VIEW VediLoco" & ApriDbSede.NomePc)
        cn.Execute("DROP VIEW VediLocoAltri" & ApriDbSede.NomePc)
        cn.Execute("DROP VIEW VediLocoAltriCurr" & ApriDbSede.NomePc)
        cn.Execute("DROP VIEW VediLocoCurr" & ApriDbSede.NomePc)
        cn.Execute("DROP VIEW VediLocoSal" & ApriDbSede.NomePc)
        cn.Execute("DROP VIEW VediLocoSalCurr" & ApriDbSede.NomePc)
        cn.Execute("DROP VIEW VediNonLoco" & ApriDbSede.NomePc)
        cn.Execute("DROP VIEW VisualizzaSal" & ApriDbSede.NomePc)

    End Sub

    ''' <summary>
    ''' Drops one table. Unlike EliminaTabTempo, it appends no suffix, so C_Str must already be the
    ''' complete name.
    ''' </summary>
    Private Sub CancellaTab(ByVal C_Str As String)

        ' Any error raised by the Execute jumps to L0 instead of propagating to the caller.
        On Error GoTo L0
        ' C_Str is placed into the SQL text verbatim, so the caller controls everything that
        ' follows DROP TABLE.
        cn.Execute("DROP TABLE " & C_Str)
        Exit Sub
L0:
        ' Resume Next continues at the statement after the failed Execute, which is Exit Sub. A
        ' failed drop therefore ends the sub normally and the caller sees no exception.
        Resume Next

    End Sub

    ''' <summary>
    ''' Drops one view, using C_Str as the complete view name with no suffix added. Its error
    ''' handling mirrors CancellaTab.
    ''' </summary>
    Private Sub CancellaView(ByVal C_Str As String)

        On Error GoTo L0
        ' The lowercase-style View keyword makes no difference, since SQL keywords are
        ' case-insensitive. As with CancellaTab, C_Str goes into the statement unchanged.
        cn.Execute("DROP View " & C_Str)
        Exit Sub
L0:
        ' Resumes at Exit Sub after a failed drop, so a missing view or any other failure is
        ' swallowed and the sub returns normally.
        Resume Next

    End Sub

End Module
