' Budget forecasts and cash totals are computed by building SQL text in the shared Ssql or ssq
' string, opening it on the shared connection cn with an ADODB recordset, and reading one summed
' column. Each function takes a reference year or date plus Prima and Dopo flags that choose a
' before, after or same-period filter, and Prima is checked first, so it wins over Dopo. The two
' transfer forecasts run two queries each: they negate the sum filtered on the sending column and
' then add the sum filtered on the destination column. The other functions run a single query. A
' NULL sum leaves the result at 0. On a database error a function either shows the message and
' returns what it had computed so far, or continues with Resume Next.
Partial Module FunzioniBudget

    ''' <summary>
    ''' Returns the net transfer forecast for project C_Progetto. The sum over rows with IdSedeInvio
    ''' &gt; 1 is negated, and the sum over rows with idsededestino &gt; 1 is added to it, so sums
    ''' of 500 and 200 give -500 + 200 = -300. When IsNothing.IsNt(Mese) is True, the Importo column
    ''' is summed instead of a monthly column.
    ''' </summary>
    Function F_PrevisioneTrasferimentiProgettoLoco(ByRef Mese As Integer, ByRef Anno As Integer, ByRef C_Progetto As Double, ByRef Prima As Boolean, ByRef Dopo As Boolean) As Double
        ' Errors while the SQL text is built are passed over; the handler switches to Errore just
        ' before each Open.
        On Error Resume Next
        F_PrevisioneTrasferimentiProgettoLoco = 0
        ' With no year there is no period to filter on, so the function returns 0 without querying
        ' the database.
        If IsNothing.IsNt(Anno) = True Then Exit Function
        Ssql = " SELECT     "
        If IsNothing.IsNt(Mese) = False Then
            ' The month number is spliced into the column name, so Mese = 3 sums
            ' ProgettiTransfers.mese3.
            Ssql = Ssql & " SUM(ProgettiTransfers.mese" & Mese & ") "
        Else
            Ssql = Ssql & " SUM(ProgettiTransfers.Importo) "
        End If
        Ssql = Ssql & " AS invii"
        Ssql = Ssql & "  FROM         ProgettiTransfers "
        Ssql = Ssql & "  where ProgettiTransfers.Idprogetto =" & C_Progetto
        Ssql = Ssql & "  and  ProgettiTransfers.IdSedeInvio > 1 "
        Dim Rs As New ADODB.Recordset
        Dim posizione As Integer

        ' The text built above already contains a where clause, so InStr returns a position above
        ' 1 and the year filter is joined with and.
        posizione = InStr(1, LCase(Ssql), "where")
        If posizione > 1 Then
            Ssql = Ssql & " and  "
        Else
            Ssql = Ssql & " Where "
        End If

        ' Prima gives the years before Anno, Dopo the years after it, and neither gives Anno
        ' itself.
        If Prima = True Then
            Ssql = Ssql & " anno < " & Anno
        Else
            If Dopo = True Then
                Ssql = Ssql & " anno > " & Anno
            Else
                If IsNothing.IsNt(Anno) = False Then
                    Ssql = Ssql & " anno = " & Anno
                End If
            End If
        End If

        With Rs
            On Error GoTo Errore
            ' The same Rs object is opened again for the second query, so it must be closed before
            ' that second Open.
            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset,
                  ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF = False Then
                If IsNothing.IsNt(.Fields("Invii").Value) = True Then
                Else
                    ' The IdSedeInvio sum is stored negated; a NULL sum, meaning no matching rows,
                    ' leaves the result at 0.
                    F_PrevisioneTrasferimentiProgettoLoco = .Fields("Invii").Value * -1
                End If
            End If
            .Close()
        End With

        ' The second query uses the same month and year logic but filters on idsededestino, and
        ' its sum is added to the value from the first query.
        Ssql = " SELECT     "
        If IsNothing.IsNt(Mese) = False Then
            Ssql = Ssql & " SUM(ProgettiTransfers.mese" & Mese & ") "
        Else
            Ssql = Ssql & " SUM(ProgettiTransfers.Importo) "
        End If
        Ssql = Ssql & " AS invii"
        Ssql = Ssql & "  FROM         ProgettiTransfers "
        Ssql = Ssql & "  where ProgettiTransfers.Idprogetto =" & C_Progetto
        Ssql = Ssql & "  and  ProgettiTransfers.idsededestino > 1 "


        posizione = InStr(1, LCase(Ssql), "where")
        If posizione > 1 Then
            Ssql = Ssql & " and  "
        Else
            Ssql = Ssql & " Where "
        End If

        If Prima = True Then
            Ssql = Ssql & " anno < " & Anno
        Else
            If Dopo = True Then
                Ssql = Ssql & " anno > " & Anno
            Else
                If IsNothing.IsNt(Anno) = False Then
                    Ssql = Ssql & " anno = " & Anno
                End If
            End If
        End If

        With Rs
            On Error GoTo Errore
            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset,
                  ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF = False Then
                If IsNothing.IsNt(.Fields("invii").Value) = True Then
                Else
                    F_PrevisioneTrasferimentiProgettoLoco = F_PrevisioneTrasferimentiProgettoLoco + .Fields("invii").Value
                End If
            End If
            .Close()
        End With
        Exit Function
' The message is shown and the accumulated value is returned, so a failure in the second query
' leaves only the negated first sum.
Errore:
        MsgBox(Err.Description)
        Exit Function
    End Function
    ''' <summary>
    ''' Net transfer forecast for one sede across all projects. The sum where the sede is
    ''' IdSedeInvio is negated, and the sum where it is IdSedeDestino is added. Each amount is
    ''' divided by its row's Tasso before summing, so mese2 = 1000 with Tasso = 2 contributes 500.
    ''' </summary>
    Function F_PrevisioneTrasferimentiSede(ByRef Mese As Integer, ByRef Anno As Integer, ByRef C_Sede As Double, ByRef Prima As Boolean, ByRef Dopo As Boolean) As Double
        On Error Resume Next
        F_PrevisioneTrasferimentiSede = 0
        If IsNothing.IsNt(Anno) = True Then Exit Function
        Ssql = " SELECT     "
        If IsNothing.IsNt(Mese) = False Then
            Ssql = Ssql & " SUM(ProgettiTransfers.mese" & Mese & " / Tasso) "
        Else
            Ssql = Ssql & " SUM(ProgettiTransfers.Importo / Tasso) "
        End If


        Ssql = Ssql & " AS invii"
        Ssql = Ssql & "  FROM         ProgettiTransfers "
        ' The sede filter is optional. Without it the text has no where yet, and the InStr check
        ' below appends ' Where ' instead of ' and '.
        If IsNothing.IsNt(C_Sede) = False Then
            Ssql = Ssql & "  where ProgettiTransfers.IdSedeInvio =" & C_Sede
        End If
        Dim Rs As New ADODB.Recordset
        Dim posizione As Integer

        posizione = InStr(1, LCase(Ssql), "where")
        If posizione > 1 Then
            Ssql = Ssql & " and  "
        Else
            Ssql = Ssql & " Where "
        End If

        If Prima = True Then
            Ssql = Ssql & " anno < " & Anno
        Else
            If Dopo = True Then
                Ssql = Ssql & " anno > " & Anno
            Else
                ' An empty Anno already returned above, so the year equality can be appended here
                ' without a further check.
                Ssql = Ssql & " anno = " & Anno
            End If
        End If

        With Rs
            On Error GoTo Errore
            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset,
                  ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF = False Then
                If IsNothing.IsNt(.Fields("Invii").Value) = True Then
                Else
                    F_PrevisioneTrasferimentiSede = .Fields("Invii").Value * -1
                End If
            End If
            .Close()
        End With

        Ssql = " SELECT     "
        If IsNothing.IsNt(Mese) = False Then
            Ssql = Ssql & " SUM(ProgettiTransfers.mese" & Mese & " / Tasso) "
        Else
            Ssql = Ssql & " SUM(ProgettiTransfers.Importo / Tasso) "
        End If


        Ssql = Ssql & " AS invii"
        Ssql = Ssql & "  FROM         ProgettiTransfers "
        If IsNothing.IsNt(C_Sede) = False Then
            Ssql = Ssql & "  where ProgettiTransfers.IdSedeDestino =" & C_Sede
        End If


        posizione = InStr(1, LCase(Ssql), "where")
        If posizione > 1 Then
            Ssql = Ssql & " and  "
        Else
            Ssql = Ssql & " Where "
        End If

        If Prima = True Then
            Ssql = Ssql & " anno < " & Anno
        Else
            If Dopo = True Then
                Ssql = Ssql & " anno > " & Anno
            Else
                Ssql = Ssql & " anno = " & Anno
            End If
        End If

        With Rs
            On Error GoTo Errore
            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset,
                  ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF = False Then
                If IsNothing.IsNt(.Fields("invii").Value) = True Then
                Else
                    F_PrevisioneTrasferimentiSede = F_PrevisioneTrasferimentiSede + .Fields("invii").Value
                End If
            End If
            .Close()
        End With
        Exit Function
Errore:
        MsgBox(Err.Description)
        Exit Function
    End Function
    ''' <summary>
    ''' Forecast income for a sede. It sums ProventiPartners amounts, either one monthly column or
    ''' Importo, each divided by Tasso, for contribution types 1 and 4 only, and returns the sum
    ''' with its sign unchanged.
    ''' </summary>
    Function F_PrevisioneIntroitiSede(ByRef Mese As Integer, ByRef Anno As Integer, ByRef C_Sede As Double, ByRef Prima As Boolean, ByRef Dopo As Boolean) As Double
        On Error Resume Next

        Dim Rs As New ADODB.Recordset

        F_PrevisioneIntroitiSede = 0
        If IsNothing.IsNt(Anno) = True Then Exit Function
        Ssql = "select "
        If IsNothing.IsNt(Mese) = False Then
            Ssql = Ssql & " SUM(ProventiPartners.mese" & Mese & " / Tasso) "
        Else
            Ssql = Ssql & " SUM(ProventiPartners.Importo / Tasso) "
        End If
        Ssql = Ssql & " AS Previsione"

        Ssql = Ssql & "     FROM         ProventiPartners "
        Ssql = Ssql & "       Where "
        ' The EXISTS subquery keeps only partner rows whose project has a PrevisionaleAnno row for
        ' year Anno, and for sede C_Sede when one is given. This year stays fixed to Anno even
        ' when Prima or Dopo shift the outer year filter.
        Ssql = Ssql & " exists "
        Ssql = Ssql & " (select idproposta FROM         "
        Ssql = Ssql & " PrevisionaleAnno AS A"
        Ssql = Ssql & " where"
        Ssql = Ssql & " a.anno =" & Anno
        Ssql = Ssql & " and"
        Ssql = Ssql & " a.idproposta = ProventiPartners.IdProgetto"
        If IsNothing.IsNt(C_Sede) = False Then
            Ssql = Ssql & " and"
            Ssql = Ssql & " a.idsedecompetenza = " & C_Sede
        End If
        Ssql = Ssql & ")"

        ' The literal ' and ' depends on the year branch below adding a condition. Anno is known
        ' to be set here, so one of the three branches always adds one.
        Ssql = Ssql & " and "

        If Prima = True Then
            Ssql = Ssql & " ProventiPartners.anno < " & Anno
        Else
            If Dopo = True Then
                Ssql = Ssql & " ProventiPartners.anno > " & Anno
            Else
                If IsNothing.IsNt(Anno) = False Then
                    Ssql = Ssql & " ProventiPartners.anno = " & Anno
                End If
            End If
        End If


        ' When C_Sede is given, it must match both the competence sede of the forecast row and the
        ' partner row's own Idsede.
        If IsNothing.IsNt(C_Sede) = False Then
            Ssql = Ssql & " AND ProventiPartners.Idsede = " & C_Sede
        End If
        Ssql = Ssql & " AND (ProventiPartners.idtipocontributo = 1  "
        Ssql = Ssql & " or ProventiPartners.idtipocontributo = 4  "
        Ssql = Ssql & ")  "


        With Rs
            On Error GoTo Errore
            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset,
                  ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF = False Then
                If IsNothing.IsNt(.Fields("Previsione").Value) = True Then
                Else
                    F_PrevisioneIntroitiSede = .Fields("Previsione").Value
                End If
            End If
            .Close()
        End With
        Exit Function
Errore:
        MsgBox(Err.Description)
        Exit Function
    End Function

    ''' <summary>
    ''' Real cash income: sums AvereRendiconto - DareRendiconto on the ledger named by
    ''' NomeContabilità. It counts rows whose account has idmastro = 1 and whose transaction,
    ''' matched on numerotransazione and idsede, also posts to a C.IV group account. A given
    ''' C_Progetto takes priority over C_Sede.
    ''' </summary>
    Function F_ProventiCashReali(ByRef data As Date, ByRef C_Sede As Double, ByRef Prima As Boolean, ByRef Dopo As Boolean, Optional ByRef C_Progetto As Double = 0) As Double
        ' Any error, including a failed Open, jumps to Errore, which resumes at the next statement
        ' with no message, so the function returns 0 or the last value it set.
        On Error GoTo Errore

        F_ProventiCashReali = 0
        If IsNothing.IsNt(data) = True Then Exit Function
        If IsDate(data) = False Then Exit Function

        ' NomeContabilità is shared state, so once defaulted here it stays set for later calls.
        If IsNothing.IsNt(NomeContabilità) = True Then NomeContabilità = "Partitadoppia"
        ssq = "select sum (AvereRendiconto-DareRendiconto) as Totale from " & NomeContabilità & " M"
        ssq = ssq & " where "

        ssq = ssq & " exists "
        ssq = ssq & " (select idconto FROM         "
        ssq = ssq & "  conti AS A"
        ssq = ssq & " where"
        ssq = ssq & " a.idconto = M.idconto"
        ssq = ssq & " and"
        ssq = ssq & " A.idmastro = 1 "
        ssq = ssq & ")"

        ssq = ssq & " and     "
        ssq = ssq & "  EXISTS"
        ' The C.IV subquery is narrowed by project (idprogettorendiconto), else by administrative
        ' sede (idsedeamm), else not at all.
        If IsNothing.IsNt(C_Progetto) = False Then

            ssq = ssq & " (SELECT    Z.idconto"
            ssq = ssq & " FROM          " & NomeContabilità & " AS Z inner join conti on conti.idconto= z.idconto"
            ssq = ssq & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede) AND ("
            ssq = ssq & " conti.idgruppi like 'C.IV.%')"
            ssq = ssq & " and (z.idprogettorendiconto = " & C_Progetto & ")"

            ssq = ssq & " ) "

        Else
            If IsNothing.IsNt(C_Sede) = True Then

                ssq = ssq & " (SELECT    Z.idconto"
                ssq = ssq & " FROM          " & NomeContabilità & " AS Z inner join conti on conti.idconto= z.idconto"
                ssq = ssq & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede) AND ("
                ssq = ssq & " conti.idgruppi like 'C.IV.%')"

                ssq = ssq & " ) "
            Else
                ssq = ssq & " (SELECT    Z.idconto"
                ssq = ssq & " FROM          " & NomeContabilità & " AS Z inner join conti on conti.idconto= z.idconto"
                ssq = ssq & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede) AND ("
                ssq = ssq & " conti.idgruppi like 'C.IV.%')"

                ssq = ssq & " and (z.idsedeamm = " & C_Sede & ")"

                ssq = ssq & " ) "
            End If
        End If


        ' Before and after periods compare only the year of data. With no project, rows with
        ' idprogettorendiconto = 10000001 are left out, a filter the single-month branch does not
        ' apply.
        If Prima = True Then
            ssq = ssq & " AND year(M.datatransazione) < " & Year(data)
            If IsNothing.IsNt(C_Progetto) = False Then

                ' The project condition applies to M's own row as well as to the C.IV row matched
                ' in the EXISTS.
                ssq = ssq & " and  M.idprogettorendiconto = " & C_Progetto

            Else

                ssq = ssq & " and not M.idprogettorendiconto = 10000001"

            End If

        Else
            If Dopo = True Then
                ssq = ssq & " AND year(M.datatransazione) > " & Year(data)
                If IsNothing.IsNt(C_Progetto) = False Then

                    ssq = ssq & " and  M.idprogettorendiconto = " & C_Progetto

                Else

                    ssq = ssq & " and not M.idprogettorendiconto = 10000001"

                End If
            Else
                ssq = ssq & "  AND M.datatransazione between "

                ' DateSerial with day 0 of the next month yields the last day of data's month.
                ' Month 2 gives the 1st to the 28th or 29th, and month 12 uses DateSerial(y, 13,
                ' 0), which rolls back to 31 December of the same year.
                DComodo = DateSerial(Year(data), Month(data), 1)

                ' ModuliUniversali.StringaData turns each date into the SQL literal, and between
                ' includes both ends of the range.
                ssq = ssq & ModuliUniversali.StringaData(DComodo)
                DComodo = DateSerial(Year(data), Month(data) + 1, 0)
                ssq = ssq & "  AND "
                ssq = ssq & ModuliUniversali.StringaData(DComodo)
                If IsNothing.IsNt(C_Progetto) = False Then

                    ssq = ssq & " and  M.idprogettorendiconto = " & C_Progetto
                End If
            End If
        End If
        ' Any transaction that posts to an account returned by Id_contoChiusuraP,
        ' Id_contoChiusuraE or Id_contoApertura is excluded entirely, whatever other accounts it
        ' touches.
        ssq = ssq & " and     "
        ssq = ssq & " (NOT EXISTS"
        ssq = ssq & " (SELECT    Z.idconto"
        ssq = ssq & " FROM          " & NomeContabilità & " AS Z"
        ssq = ssq & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede) "
        ssq = ssq & " and ("
        ssq = ssq & " z.idconto = " & Id_contoChiusuraP()
        ssq = ssq & " or"
        ssq = ssq & " z.idconto = " & Id_contoChiusuraE()
        ssq = ssq & " or"
        ssq = ssq & " z.idconto = " & Id_contoApertura()
        ssq = ssq & " ))) "

        Dim rs As New ADODB.Recordset
        With rs
            On Error GoTo Errore
            .Open(ssq, cn, ADODB.CursorTypeEnum.adOpenKeyset,
                  ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF = False Then
                If IsNothing.IsNt(.Fields("Totale").Value) = True Then
                Else
                    F_ProventiCashReali = .Fields("Totale").Value

                End If
            End If
            .Close()
        End With

        Exit Function
Errore:

        Resume Next

    End Function

    ''' <summary>
    ''' Cash paid out: sums DareRendiconto - AvereRendiconto over C.IV accounts in partitadoppia and
    ''' negates the result. A credit of 800 with no debit gives -800, which is returned as 800. Only
    ''' transactions that also post to a D. group account outside the excluded list are counted.
    ''' </summary>
    Function F_PagamentiCashDebiti(ByRef data As Date, ByRef C_Sede As Double, ByRef Prima As Boolean, ByRef Dopo As Boolean, Optional ByRef C_Progetto As Double = 0) As Double
        On Error GoTo Errore

        F_PagamentiCashDebiti = 0
        If IsNothing.IsNt(data) = True Then Exit Function
        If IsDate(data) = False Then Exit Function
        If IsNothing.IsNt(NomeContabilità) = True Then NomeContabilità = "Partitadoppia"
        ssq = " SELECT     "
        ssq = ssq & "  SUM(C.DareRendiconto - C.AvereRendiconto) AS RiportoCassa"
        ssq = ssq & "  FROM partitadoppia AS C inner join conti AS A ON  a.idconto = C.idconto"

        ' The account filter depends on priority. A project uses any C.IV account plus
        ' idprogettorendiconto. A sede uses only C.IV accounts matching 'C.IV%.2' plus
        ' idsedecompetenza. Otherwise any C.IV account is used.
        If IsNothing.IsNt(C_Progetto) = False Then
            ssq = ssq & " where"
            ssq = ssq & " (a.idgruppi LIKE 'C.IV%')"

            ssq = ssq & " and "
            ssq = ssq & "    (C.idprogettorendiconto = " & C_Progetto & ")"

        Else
            If IsNothing.IsNt(C_Sede) = False Then
                ssq = ssq & " where"
                ssq = ssq & " (a.idgruppi LIKE 'C.IV%.2')"

                ssq = ssq & " and "
                ssq = ssq & "    (C.idsedecompetenza = " & C_Sede & ")"
            Else
                ssq = ssq & " where"
                ssq = ssq & " (a.idgruppi LIKE 'C.IV%')"
            End If
        End If

        If Prima = True Then
            ' A where clause is always present by this point, so the Case Is > 1 branch appends '
            ' and '.
            Select Case InStr(1, LCase(ssq), "where")
                Case Is > 1
                    ssq = ssq & " and  "
                Case Else
                    ssq = ssq & " Where "
            End Select
            ' The before case compares full dates through MinoreStringaData, while the after case
            ' below compares only the year.
            ssq = _
           ssq & "  C.DataTransazione< " & ModuliUniversali.MinoreStringaData(data)
        Else
            If Dopo = True Then
                Select Case InStr(1, LCase(ssq), "where")
                    Case Is > 1
                        ssq = ssq & " and  "
                    Case Else
                        ssq = ssq & " Where "
                End Select
                ssq = _
               ssq & "   year(C.DataTransazione) > " & Year(data)
            Else
                Select Case InStr(1, LCase(ssq), "where")
                    Case Is > 1
                        ssq = ssq & " and  "
                    Case Else
                        ssq = ssq & " Where "
                End Select
                ssq = ssq & "   C.DataTransazione between "

                DComodo = DateSerial(Year(data), Month(data), 1)

                ssq = ssq & ModuliUniversali.StringaData(DComodo)
                DComodo = DateSerial(Year(data), Month(data) + 1, 0)
                ssq = ssq & "  AND "
                ssq = ssq & ModuliUniversali.StringaData(DComodo)
            End If
        End If
        ' A transaction is kept when one of its rows, with the same NumeroTransazione and IdSede,
        ' posts to a D. group account that is not one of the accounts excluded below.
        ssq = ssq & " AND "
        ssq = ssq & "   EXISTS (SELECT Z.IDConto   FROM partitadoppia AS Z INNER JOIN conti ON conti.IdConto = Z.IDConto  "
        ssq = ssq & "           WHERE      "
        ssq = ssq & "           (Z.NumeroTransazione = C.NumeroTransazione) "
        ssq = ssq & "           AND "
        ssq = ssq & "           (Z.IdSede = C.IdSede) "
        ssq = ssq & "           AND "
        ssq = ssq & "           (conti.idgruppi LIKE 'D.%' )"

        ssq = ssq & " and not "
        ' F_ContoInvii is always excluded. Each later account is excluded only when IsNothing.IsNt
        ' does not flag its function's result, and each of those functions is called twice.
        ssq = ssq & " z.idconto = " & F_ContoInvii()
        If IsNothing.IsNt(Id_ContoCreditiDonor()) = False Then
            ssq = ssq & " and not "
            ssq = ssq & " z.idconto = " & Id_ContoCreditiDonor()
        End If

        If IsNothing.IsNt(Id_ContoCreditiDonorLoco()) = False Then
            ssq = ssq & " and not "
            ssq = ssq & " z.idconto = " & Id_ContoCreditiDonorLoco()
        End If
        If IsNothing.IsNt(Id_ContoCreditiTerziMM()) = False Then
            ssq = ssq & " and not "
            ssq = ssq & " z.idconto = " & Id_ContoCreditiTerziMM()
        End If
        If IsNothing.IsNt(Id_ContoCreditiOng()) = False Then
            ssq = ssq & " and not "
            ssq = ssq & " z.idconto = " & Id_ContoCreditiOng()
        End If
        If IsNothing.IsNt(F_ContoTransfers()) = False Then
            ssq = ssq & " and not "
            ssq = ssq & " z.idconto = " & F_ContoTransfers()
        End If
        If IsNothing.IsNt(F_ContoTransfersDaLoco()) = False Then
            ssq = ssq & " and not "
            ssq = ssq & " z.idconto = " & F_ContoTransfersDaLoco()
        End If
        If IsNothing.IsNt(F_ContoInviiDaloco()) = False Then
            ssq = ssq & " and not "
            ssq = ssq & " z.idconto = " & F_ContoInviiDaloco()
        End If
        If IsNothing.IsNt(F_ContoInviiTraloco()) = False Then
            ssq = ssq & " and not "
            ssq = ssq & " z.idconto = " & F_ContoInviiTraloco()
        End If
        If IsNothing.IsNt(F_AnticipiEspatriati()) = False Then
            ssq = ssq & " and not "
            ssq = ssq & " z.idconto = " & F_AnticipiEspatriati()
        End If
        If IsNothing.IsNt(F_AnticipiItalia()) = False Then
            ssq = ssq & " and not "
            ssq = ssq & " z.idconto = " & F_AnticipiItalia()
        End If
        ssq = ssq & "       )"

        Dim rs As New ADODB.Recordset
        With rs
            On Error GoTo Errore
            .Open(ssq, cn, ADODB.CursorTypeEnum.adOpenKeyset,
                  ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF = False Then
                If IsNothing.IsNt(.Fields("RiportoCassa").Value) = True Then
                Else
                    ' A NULL sum leaves 0; otherwise the sign is flipped, so a net credit on the
                    ' C.IV accounts comes out positive.
                    F_PagamentiCashDebiti = .Fields("RiportoCassa").Value * -1

                End If
            End If
            .Close()
        End With

        Exit Function
' The error message is shown, and then Resume Next continues with the statement after the one that
' failed.
Errore:
        MsgBox(Err.Description)
        Resume Next

    End Function

End Module
