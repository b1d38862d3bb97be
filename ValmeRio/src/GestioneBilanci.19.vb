' Rebuilds the database view EstrazioneBilancioRpt, which sums eurodepositi minus EuroPrelievi per
' OrdineBilancio entry and per idprogettorendiconto from the ledger table named by
' NomeContabilità. The single routine drops the view, then assembles one CREATE VIEW text as a
' UNION of two grouped selects and runs it through cn. The first select covers accounts with
' idmastro 1 or 4 over the exact period. The second covers idmastro 2, 3 or above 4 from a start
' that may move to F_DataEsercizio(). Both halves add the same optional filters and constant
' columns, so their column lists match.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Data.DataTable
Imports System.math

Imports Microsoft
Imports Microsoft.Win32
Imports System.Management

Partial Module GestioneBilanci


    ''' <summary>
    ''' Check1 = 1 turns on Escluso, Check2 = 1 drops the idsedeamm alternative in the seat filter,
    ''' Check3 chooses between opening-account and closing-account transactions, and Check7 = 1
    ''' restricts seat and state filtering to the administrative variants.
    ''' </summary>
    Public Sub StampaBilancioRiassuntoPdC(ByRef DataIni As Date, ByRef DataFin As Date, ByRef C_Progetto As Double, ByRef IsoValuta As String, ByRef C_Sede As Double, ByRef Check3 As Integer, ByRef C_Stato As Double, ByRef C_Donor As String, ByRef Check1 As Integer, ByRef Check2 As Integer, ByRef Check7 As Integer)


        ' Returns without touching the existing view when IsNt holds for either date or the
        ' currency.
        If IsNt(DataIni) Then Exit Sub
        If IsNt(DataFin) Then Exit Sub
        If IsNt(IsoValuta) Then Exit Sub



        ' Until the CREATE any error resumes at the next statement, so a failed DROP, such as when the
        ' view does not exist yet, does not stop the CREATE.
        On Error GoTo Errore

        Dim Stringa  As String
        Stringa = "drop view EstrazioneBilancioRpt "

        EseguiSqlComm(Stringa)


        ' Escluso is cleared before being set from Check1, so a True left by an earlier call
        ' cannot carry over into this one.
        Escluso = False
        If Check1 = 1 Then Escluso = True

        Stringa = "Create view EstrazioneBilancioRpt as ("
        Stringa = Stringa & vbCrLf & " SELECT  TOP (100) PERCENT "
        ' The currency is emitted as a constant column, with single quotes doubled so the SQL
        ' literal stays closed.
        Stringa = Stringa & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        ' The dates here go through VB's default Date-to-String conversion and become text
        ' columns, unlike the WHERE clause, which formats them with StringaData.
        Stringa = Stringa & vbCrLf & "'" & DataIni & "' as Inizio , "
        Stringa = Stringa & vbCrLf & "'" & DataFin & "' as Fine , "

        Stringa = Stringa & vbCrLf & " OrdineBilancio.Ordine, "
        Stringa = Stringa & vbCrLf & " OrdineBilancio.IDMacro, "
        Stringa = Stringa & vbCrLf & " OrdineBilancio.Natura, "
        Stringa = Stringa & vbCrLf & " P.idprogettorendiconto,"

        ' Rounds through the decimal cast, e.g. deposits 150.456 and withdrawals 20 give 130.46.
        Stringa = Stringa & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo "

        If Not IsNt(C_Progetto) Then
        End If

        ' idsedecompetenza is selected only when C_Sede is set, and the GROUP BY adds it under the
        ' same condition, so the two must change together.
        If Not IsNt(C_Sede) Then Stringa = Stringa & vbCrLf & ", P.idsedecompetenza"

        ' Constant columns echo each active filter value into every row, identically in both
        ' halves of the UNION.
        If Not IsNt(C_Sede) Then Stringa = Stringa & vbCrLf & ", " & C_Sede & " as Id_Sede"
        If Not IsNt(C_Donor) Then Stringa = Stringa & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        If Not IsNt(C_Stato) Then Stringa = Stringa & vbCrLf & ", " & C_Stato & " as IdStato"
        If Not IsNt(Id_Area) Then Stringa = Stringa & vbCrLf & ", " & Id_Area & " as idAreaBil"

        Stringa = Stringa & vbCrLf & " FROM "
        Stringa = Stringa & vbCrLf & "        conti INNER JOIN"
        Stringa = Stringa & vbCrLf & "        OrdineBilancio INNER JOIN"
        Stringa = Stringa & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        Stringa = Stringa & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        ' NomeContabilità is concatenated as a table name, and every filter below refers to it
        ' through the alias P.
        Stringa = Stringa & vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P  ON  conti.IdConto =  P.IDConto "

        Stringa = Stringa & vbCrLf & " WHERE "
        ' The first half covers only idmastro 1 and 4, over exactly DataIni to DataFin.
        Stringa = Stringa & vbCrLf & " (conti.idmastro = 1 or conti.idmastro = 4) and  "
        Stringa = Stringa & vbCrLf & " P.DataTransazione Between "
        Stringa = Stringa & StringaData(DataIni)
        Stringa = Stringa & vbCrLf & " And "
        Stringa = Stringa & StringaData(DataFin)

        ' A state filter takes precedence: when C_Stato is set, C_Sede does not filter rows,
        ' though it is still selected and grouped.
        If Not IsNt(C_Stato) Then
            If Check7 = 0 And Not Escluso Then
                If Not IsNt(C_Stato) Then
                    ' SediBilAmm is used only when Check7 is 0 and Escluso is off, otherwise
                    ' SediBilSoloAmm.
                    StringaUtile = StringheSedi.SediBilAmm("P", C_Stato)
                    Stringa = Stringa & vbCrLf & " and "
                    Stringa = Stringa & vbCrLf & StringaUtile
                End If
            Else
                If Not IsNt(C_Stato) Then
                    StringaUtile = StringheSedi.SediBilSoloAmm("P", C_Stato)
                    Stringa = Stringa & vbCrLf & " and "
                    Stringa = Stringa & vbCrLf & StringaUtile
                End If

            End If

        Else
            If Not IsNt(C_Sede) Then

                ' Example: with C_Sede 7, Check7 0, Check2 0 and Escluso off, the else branch
                ' yields "and ( P.idsedecompetenza= 7 Or P.idsedeamm= 7 )". With Check7 1 it
                ' yields only idsedeamm= 7.
                If Escluso Or (Check7 = 1) Then
                    Stringa = Stringa & vbCrLf & " and ("
                    Stringa = Stringa & vbCrLf & " P.idsedeamm= " & C_Sede
                    Stringa = Stringa & vbCrLf & "   )"
                Else

                    Stringa = Stringa & vbCrLf & " and ("
                    Stringa = Stringa & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    If Check2 <> 1 Then
                        Stringa = Stringa & vbCrLf & "  Or "
                        Stringa = Stringa & vbCrLf & " P.idsedeamm= " & C_Sede
                    End If
                    Stringa = Stringa & vbCrLf & "   )"

                End If
            End If
        End If

        ' The returned fragment is appended with no " and " or line break added here, unlike the
        ' other filters.
        If Escluso Then Stringa = Stringa & StampaRicevuta.ESoloLocoRifatta(C_Sede)


        ' Check3 = 1 keeps only transactions that have a line with the same NumeroTransazione and
        ' idsede on the opening account.
        If Check3 = 1 Then
            Stringa = Stringa & vbCrLf & " and ( EXISTS"
            Stringa = Stringa & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Stringa = Stringa & vbCrLf & "  WHERE"
            Stringa = Stringa & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            Stringa = Stringa & vbCrLf & " and B.idsede =  P.idsede"
            Stringa = Stringa & vbCrLf & " and ("
            Stringa = Stringa & vbCrLf & " b.idconto = " & Id_contoApertura()
            Stringa = Stringa & vbCrLf & " )))  "
        Else
            ' Otherwise, any transaction with a line on either closing account is dropped, so
            ' closing entries do not enter the sums.
            Stringa = Stringa & vbCrLf & " and (NOT EXISTS"
            Stringa = Stringa & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Stringa = Stringa & vbCrLf & "  WHERE"
            Stringa = Stringa & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            Stringa = Stringa & vbCrLf & " and B.idsede =  P.idsede"
            Stringa = Stringa & vbCrLf & " and ("
            Stringa = Stringa & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            Stringa = Stringa & vbCrLf & " or"
            Stringa = Stringa & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            Stringa = Stringa & vbCrLf & " )))  "


        End If
        If Not IsNt(C_Progetto) Then

        End If

        ' Keeps only projects linked to the area in AreaBilProgetti.
        If Not IsNt(Id_Area) Then
            Stringa = Stringa & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            Stringa = Stringa & vbCrLf & " where IdAreaBil =" & Id_Area
            Stringa = Stringa & vbCrLf & " and  "
            Stringa = Stringa & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            Stringa = Stringa & vbCrLf & "  ) "

        End If


        If Not IsNt(C_Donor) Then

            Stringa = Stringa & vbCrLf & " and ( EXISTS"

            Stringa = Stringa & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            Stringa = Stringa & vbCrLf & "    WHERE"
            Stringa = Stringa & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            Stringa = Stringa & vbCrLf & "       and ("
            ' The donor is matched with LIKE, so % or _ in C_Donor act as wildcards. Quotes are
            ' doubled.
            Stringa = Stringa & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            Stringa = Stringa & vbCrLf & "   )))  "
        End If


        ' The GROUP BY lists every selected column that is neither aggregated nor constant, so
        ' each Saldo is one OrdineBilancio entry and project.
        Stringa = Stringa & vbCrLf & " GROUP BY "
        Stringa = Stringa & vbCrLf & " OrdineBilancio.Ordine, "
        Stringa = Stringa & vbCrLf & " OrdineBilancio.IDMacro, "
        Stringa = Stringa & vbCrLf & " P.idprogettorendiconto,"
        Stringa = Stringa & vbCrLf & " OrdineBilancio.Natura "

        If Not IsNt(C_Sede) Then Stringa = Stringa & vbCrLf & ", P.idsedecompetenza"


        ' The second half must return the same columns in the same order as the first. UNION also
        ' collapses rows that come out identical from both halves.
        Stringa = Stringa & vbCrLf & "  UNION SELECT  TOP (100) PERCENT  "
        Stringa = Stringa & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        Stringa = Stringa & vbCrLf & "'" & DataIni & "' as Inizio , "
        Stringa = Stringa & vbCrLf & "'" & DataFin & "' as Fine , "
        Stringa = Stringa & vbCrLf & " OrdineBilancio.Ordine, "
        Stringa = Stringa & vbCrLf & " OrdineBilancio.IDMacro, "
        Stringa = Stringa & vbCrLf & " OrdineBilancio.Natura, "
        Stringa = Stringa & vbCrLf & " P.idprogettorendiconto,"

        Stringa = Stringa & vbCrLf & " cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo "

        If Not IsNt(C_Progetto) Then
        End If

        If Not IsNt(C_Sede) Then Stringa = Stringa & vbCrLf & ", P.idsedecompetenza"

        If Not IsNt(C_Sede) Then Stringa = Stringa & vbCrLf & ", " & C_Sede & " as Id_Sede"
        If Not IsNt(C_Donor) Then Stringa = Stringa & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"
        If Not IsNt(C_Stato) Then Stringa = Stringa & vbCrLf & ", " & C_Stato & " as IdStato"
        If Not IsNt(Id_Area) Then Stringa = Stringa & vbCrLf & ", " & Id_Area & " as idAreaBil"

        Stringa = Stringa & vbCrLf & " FROM "
        Stringa = Stringa & vbCrLf & "        conti INNER JOIN"
        Stringa = Stringa & vbCrLf & "        OrdineBilancio INNER JOIN"
        Stringa = Stringa & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        Stringa = Stringa & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        Stringa = Stringa & vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P  ON  conti.IdConto =  P.IDConto "
        Stringa = Stringa & vbCrLf & " WHERE "
        ' This idmastro set is the complement of the first half's 1 and 4, so no account is
        ' counted in both.
        Stringa = Stringa & vbCrLf & " (conti.idmastro = 2 or conti.idmastro = 3 or conti.idmastro>4) and  "

        Stringa = Stringa & vbCrLf & " ( P.DataTransazione BETWEEN "


        ' Example: DataIni in 2022 and F_DataEsercizio() in 2024 start the range at DataIni.
        ' DataIni in 2024 starts it at F_DataEsercizio() instead, whether that date is earlier or
        ' later than DataIni.
        If Year(DataIni) < Year(F_DataEsercizio()) Then
            Stringa = Stringa & StringaData(DataIni)
        Else
            Stringa = Stringa & StringaData(F_DataEsercizio())
        End If

        Stringa = Stringa & vbCrLf & " AND " & StringaData(DataFin)
        Stringa = Stringa & vbCrLf & " )"

        ' The filters below repeat the first half's exactly, so a change to one half must be
        ' mirrored here.
        If Not IsNt(C_Stato) Then
            If Check7 = 0 And Not Escluso Then
                If Not IsNt(C_Stato) Then
                    StringaUtile = StringheSedi.SediBilAmm("P", C_Stato)
                    Stringa = Stringa & vbCrLf & " and "
                    Stringa = Stringa & vbCrLf & StringaUtile
                End If
            Else
                If Not IsNt(C_Stato) Then
                    StringaUtile = StringheSedi.SediBilSoloAmm("P", C_Stato)
                    Stringa = Stringa & vbCrLf & " and "
                    Stringa = Stringa & vbCrLf & StringaUtile
                End If

            End If

        Else
            If Not IsNt(C_Sede) Then

                If Escluso Or (Check7 = 1) Then
                    Stringa = Stringa & vbCrLf & " and ("
                    Stringa = Stringa & vbCrLf & " P.idsedeamm= " & C_Sede
                    Stringa = Stringa & vbCrLf & "   )"
                Else

                    Stringa = Stringa & vbCrLf & " and ("
                    Stringa = Stringa & vbCrLf & " P.idsedecompetenza= " & C_Sede
                    If Check2 <> 1 Then
                        Stringa = Stringa & vbCrLf & "  Or "
                        Stringa = Stringa & vbCrLf & " P.idsedeamm= " & C_Sede
                    End If
                    Stringa = Stringa & vbCrLf & "   )"

                End If
            End If
        End If

        If Escluso Then Stringa = Stringa & StampaRicevuta.ESoloLocoRifatta(C_Sede)


        If Check3 = 1 Then
            Stringa = Stringa & vbCrLf & " and ( EXISTS"
            Stringa = Stringa & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Stringa = Stringa & vbCrLf & "  WHERE"
            Stringa = Stringa & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            Stringa = Stringa & vbCrLf & " and B.idsede =  P.idsede"
            Stringa = Stringa & vbCrLf & " and ("
            Stringa = Stringa & vbCrLf & " b.idconto = " & Id_contoApertura()
            Stringa = Stringa & vbCrLf & " )))  "
        Else
            Stringa = Stringa & vbCrLf & " and (NOT EXISTS"
            Stringa = Stringa & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            Stringa = Stringa & vbCrLf & "  WHERE"
            Stringa = Stringa & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            Stringa = Stringa & vbCrLf & " and B.idsede =  P.idsede"
            Stringa = Stringa & vbCrLf & " and ("
            Stringa = Stringa & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            Stringa = Stringa & vbCrLf & " or"
            Stringa = Stringa & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            Stringa = Stringa & vbCrLf & " )))  "


        End If

        If Not IsNt(C_Progetto) Then

        End If

        If Not IsNt(Id_Area) Then
            Stringa = Stringa & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            Stringa = Stringa & vbCrLf & " where IdAreaBil =" & Id_Area
            Stringa = Stringa & vbCrLf & " and  "
            Stringa = Stringa & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            Stringa = Stringa & vbCrLf & "  ) "

        End If

        If Not IsNt(C_Donor) Then
            Stringa = Stringa & vbCrLf & " and ( EXISTS"

            Stringa = Stringa & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            Stringa = Stringa & vbCrLf & "    WHERE"
            Stringa = Stringa & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            Stringa = Stringa & vbCrLf & "       and ("
            Stringa = Stringa & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            Stringa = Stringa & vbCrLf & "   )))  "
        End If


        Stringa = Stringa & vbCrLf & " GROUP BY "
        Stringa = Stringa & vbCrLf & " OrdineBilancio.Ordine, "
        Stringa = Stringa & vbCrLf & " OrdineBilancio.IDMacro, "
        Stringa = Stringa & vbCrLf & " P.idprogettorendiconto,"
        Stringa = Stringa & vbCrLf & " OrdineBilancio.Natura "

        If Not IsNt(C_Progetto) Then
        End If
        If Not IsNt(C_Sede) Then Stringa = Stringa & vbCrLf & ", P.idsedecompetenza"
        ' Closes the parenthesis opened after "as" in the CREATE VIEW text.
        Stringa = Stringa & vbCrLf & " ) "


        ' Switches off the resume-next handler so that only the DROP and the string building are
        ' covered by it.
        On Error GoTo 0
        ' Errors from the CREATE reach the caller, so a view that was not created is signalled.
        cn.Execute(Stringa)
        ' Leaves before the Errore label so normal flow does not run Resume Next.
        Exit Sub

Errore:
        ' Resumes at the statement after the one that raised the error. This is reached only while
        ' On Error GoTo Errore is active.
        Resume Next

    End Sub

End Module
