' Rebuilds a database view that totals the BudgetsMae rows of one project and one period, one row
' per account, with every amount summed and cast to two decimals. The single routine first drops
' any earlier view, ignoring the error if none exists, then assembles the CREATE VIEW text in the
' shared sql variable and runs it on the shared connection cn. The project comes from the
' module-level Id_Progetto, not from a parameter, so it must be set before the call. Residuo
' decides which residuoimpegnato value the rows must carry.
Partial Module QueryMae
    Public Sub CreaVisteMae(ByRef Id_periodo As Integer, ByRef Residuo As Boolean)
        ' Used only as the Case value below, so Residuo = True takes the first branch.
        Dim InterimSenzaResiduo As Boolean = True


        ' The drop fails when the view does not exist yet, and that error is ignored so the view
        ' can still be created.
        On Error Resume Next
        If IsNothing.IsNt(NomeContabilità) Then
            NomeContabilità = "Partitadoppia"
        End If
        sql = "drop view PreparaStampaTabBudgetsMae"
        cn.Execute(sql)
        ' From here any error is raised again, so a failing CREATE VIEW is not hidden.
        On Error GoTo 0


        sql = " CREATE VIEW [PreparaStampaTabBudgetsMae] AS "

        sql = sql & vbCrLf & " ( select "
        sql = sql & vbCrLf & " IdProgetto, "
        sql = sql & vbCrLf & " DataInizio,"
        sql = sql & vbCrLf & " DataFine,"
        sql = sql & vbCrLf & " Interim, "
        sql = sql & vbCrLf & " ResiduoImpegnato,"
        sql = sql & vbCrLf & " IdConto, "
        sql = sql & vbCrLf & " BudgetItem,"
        sql = sql & vbCrLf & " NomeConto,"
        sql = sql & vbCrLf & " Cast((sum(BudgetTotale))  AS decimal(18, 2)) as BudgetTotale,"
        sql = sql & vbCrLf & " Cast((sum(Variazioni))  AS decimal(18, 2)) as   Variazioni,"
        sql = sql & vbCrLf & " Cast((sum(Compensazioni))  AS decimal(18, 2)) as  Compensazioni ,"
        sql = sql & vbCrLf & " Cast((sum(CostoTotale))  AS decimal(18, 2)) as  CostoTotale , "

        sql = sql & vbCrLf & " Cast((sum(CostoTotaleCash))  AS decimal(18, 2)) as  CostoTotaleCash , "

        sql = sql & vbCrLf & " Cast((sum(OngValorizzato))  AS decimal(18, 2)) as  OngValorizzato ,"
        sql = sql & vbCrLf & " Cast((sum(Terzi))  AS decimal(18, 2)) as  Terzi ,"
        sql = sql & vbCrLf & " Cast((sum(Altri))  AS decimal(18, 2)) as Altri  ,"
        sql = sql & vbCrLf & " Cast((sum(ImportoAmmissibile))  AS decimal(18, 2)) as  ImportoAmmissibile ,"
        sql = sql & vbCrLf & " Cast((sum(ImportoNonAmmissibile))  AS decimal(18, 2)) as  ImportoNonAmmissibile ,"
        sql = sql & vbCrLf & " Cast((sum(ResiduoAttivo))  AS decimal(18, 2)) as  ResiduoAttivo ,"
        sql = sql & vbCrLf & " Cast((sum(ResiduoImpegnato1))  AS decimal(18, 2)) as ResiduoImpegnato1  ,"
        sql = sql & vbCrLf & " Cast((sum(SpeseAnticipate))  AS decimal(18, 2)) as SpeseAnticipate  ,"
        sql = sql & vbCrLf & " Cast((sum(CostoMae))  AS decimal(18, 2)) as CostoMae  ,"
        sql = sql & vbCrLf & " Cast((sum(OngMonetario))  AS decimal(18, 2)) as OngMonetario  ,"
        sql = sql & vbCrLf & " Cast((sum(CostoTotaleLoco))  AS decimal(18, 2)) as  CostoTotaleLoco ,"
        sql = sql & vbCrLf & " Cast((sum(CostoTotaleNonLoco))  AS decimal(18, 2)) as CostoTotaleNonLoco  "
        sql = sql & vbCrLf & " from BudgetsMae"
        sql = sql & vbCrLf & " where"
        ' Both ids are joined into the text as plain numbers, for example project 12 and period 3
        ' give idprogetto = 12 and interim = 3.
        sql = sql & vbCrLf & " (idprogetto = " & Id_Progetto
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " and"
        sql = sql & vbCrLf & " interim = " & Id_periodo
        sql = sql & vbCrLf & " and"
        ' With Residuo True the filter is residuoimpegnato = -1, with False it is residuoimpegnato
        ' = 0.
        Select Case Residuo
            Case InterimSenzaResiduo
                sql = sql & vbCrLf & " residuoimpegnato = -1"
            Case Else
                sql = sql & vbCrLf & " residuoimpegnato = 0"
        End Select


        ' These columns must match every column that is not summed in the select list, or the
        ' database rejects the view.
        sql = sql & vbCrLf & " group by"

        sql = sql & vbCrLf & " IdProgetto, "
        sql = sql & vbCrLf & " DataInizio,"
        sql = sql & vbCrLf & " DataFine,"
        sql = sql & vbCrLf & " Interim, "
        sql = sql & vbCrLf & " ResiduoImpegnato,"
        sql = sql & vbCrLf & " IdConto, "
        sql = sql & vbCrLf & " BudgetItem,"
        sql = sql & vbCrLf & " NomeConto"


        ' Closes the bracket opened before select, so the whole query sits inside the view
        ' definition.
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)

    End Sub
End Module
