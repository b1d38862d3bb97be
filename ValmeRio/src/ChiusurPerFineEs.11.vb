' Computes the exchange-difference totals shown on this form by summing EuroDepositi minus
' EuroPrelievi over chosen accounts in PartitaDoppia and writing each sum, formatted to two
' decimals, into a text box. CalcolaTotaliDCambi drives the work: it calls the Valore functions,
' one per box, then builds its own aggregate over the table PartitaDoppiaDiffCambi plus NomePc and
' shows Diff1 in Text4. All queries share the class-level sql string and apply the same optional
' filters from the date boxes and the C_Sede, C_valuta, C_Progetto and C_ContoF fields. Each
' Valore function rebuilds sql, which is why the main query is assembled only after they have all
' returned.
Partial Friend Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the filters at call time, so every box reflects the filters as they were when this
    ''' ran.
    ''' </summary>
    Private Sub CalcolaTotaliDCambi()

        ' Each box is set to 0,00 before its function is called, so if a call raises before the On
        ' Error line further down, the box shows zero instead of an older figure.
        VDiffCambio.Text = FormatNumber(0, 2)
        VDiffCambio.Text = FormatNumber(ValoreDiffcambiP, 2)
        ''NONREALE

        VFdoRischiCambioA.Text = FormatNumber(0, 2)
        VFdoRischiCambioA.Text = FormatNumber(ValoreDifCambiNR, 2)

        ' ''REALI

        VFdoRischiCambioP.Text = FormatNumber(0, 2)

        VFdoRischiCambioP.Text = FormatNumber(ValoreFdoRischiCambioP, 2)


        SCambioP.Text = FormatNumber(0, 2)
        SCambioP.Text = FormatNumber(ValoreCambioP, 2)
        SCambioA.Text = FormatNumber(0, 2)
        SCambioA.Text = FormatNumber(ValoreCambioA, 2)


        ' Starting at zero means a NULL sum or a failed query leaves 0,00 in Text4.
        Dim Diff1 As Decimal = 0.0
        Dim Diff2 As Decimal = 0.0


        sql = sql & vbCrLf & ", SUM(EuroDepositi - EuroPrelievi) AS Contabilità"
        sql = sql & vbCrLf & ", SUM(EuroDepositiInforeuro - EuroPrelieviInforeuro)  AS Attuale"
        sql = sql & vbCrLf & ", SUM(DiffCambioInforEuro) As Diff1"

        ' Assigning instead of appending restarts the shared sql string, discarding whatever the
        ' lines above and the Valore functions left in it.
        sql = "select "
        ' The cast to decimal(18, 2) rounds the sums to cents on the server; Diff2 is a constant
        ' 0, so adding it below only ever adds zero.
        sql = sql & vbCrLf & " cast(SUM(EuroDepositi - EuroPrelievi)  AS decimal(18, 2)) AS Contabilità,"
        sql = sql & vbCrLf & " cast(SUM(DiffCambioInforEuro)  AS decimal(18, 2)) As Diff1, "
        sql = sql & vbCrLf & " 0 As Diff2  "

        ' The table name ends with NomePc, so the query reads the copy of the table named for this
        ' machine.
        sql = sql & vbCrLf & " from PartitaDoppiaDiffCambi" & NomePc
        ' Only rows whose Seleziona is neither zero nor NULL are summed.
        sql = sql & vbCrLf & " where not  seleziona =0 and not Seleziona is null"

        ' With both dates given, the range is inclusive at both ends; otherwise only transactions
        ' strictly after F_DataBilancio count, so a row dated on F_DataBilancio itself is left
        ' out.
        If IsNt(DataInizio.Text) = False And IsNt(DataFine.Text) = False Then
            sql = sql & vbCrLf & " and datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(DataFine.Text)
        Else
            sql = sql & vbCrLf & " and (datatransazione > " & StringaData(F_DataBilancio) & ")"

        End If

        If IsNt(C_Sede) = False Then
            sql = sql & vbCrLf & "and PartitaDoppiaDiffCambi" & NomePc & ".idsedecompetenza=  " & C_Sede
        End If
        If IsNt(C_valuta) = False Then
            sql = sql & vbCrLf & " and  PartitaDoppiaDiffCambi" & NomePc & ".idValuta = " & C_valuta
        End If


        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and PartitaDoppiaDiffCambi" & NomePc & ".idprogettorendiconto=  " & C_Progetto
        End If
        If (IsNt(C_ContoF) = False) Then
            sql = sql & vbCrLf & " and (PartitaDoppiaDiffCambi" & NomePc & ".idConto=" & C_ContoF & " )"
        End If
        ' Rows in currency 1001 are excluded, as are rows on the accounts returned by F_ContoInvii
        ' and F_ContoTransfers below.
        sql = sql & vbCrLf & " AND NOT"
        sql = sql & vbCrLf & "  (PartitaDoppiaDiffCambi" & NomePc & ".idValuta=1001)"
        If IsNt(DataInizio.Text) = False And IsNt(DataFine.Text) = False Then
            sql = sql & vbCrLf & " and (datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(DataFine.Text) & ")"
        End If


        sql = sql & vbCrLf & " and not (PartitaDoppiaDiffCambi" & NomePc & ".idconto = " & F_ContoInvii() & ")"
        sql = sql & vbCrLf & " and not (PartitaDoppiaDiffCambi" & NomePc & ".idconto = " & F_ContoTransfers() & ")"
        If IsNt(C_Sede) = False Then
            sql = sql & vbCrLf & " and (idsedecompetenza=  " & C_Sede & ")"
        End If
        If IsNt(C_valuta) = False Then
            sql = sql & vbCrLf & " and (idValuta=  " & C_valuta & ")"
        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and PartitaDoppiaDiffCambi" & NomePc & ".idprogettorendiconto=  " & C_Progetto
        End If
        If (IsNt(C_ContoF) = False) Then
            sql = sql & vbCrLf & " and (PartitaDoppiaDiffCambi" & NomePc & ".idConto=" & C_ContoF & " )"
        End If
        ' From here an error jumps to Uscita, whose Resume Next continues after the failing
        ' statement, so a failed Open still reaches Close and Text4, with Diff1 still at zero.
        On Error GoTo Uscita
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd1.EOF = False Then
            ' SUM returns NULL when no row matches; the IsNt check then leaves Diff1 at zero
            ' instead of adding a null.
            If IsNt(rrcd1.Fields("Diff1").Value) = False Then
                Diff1 = Diff1 + rrcd1.Fields("Diff1").Value
            End If
            If IsNt(rrcd1.Fields("Diff2").Value) = False Then
                Diff2 = Diff2 + rrcd1.Fields("Diff2").Value
            End If

        End If
        ' Closing the shared rrcd1 matters because ADO will not Open a Recordset that is already
        ' open, so the next call would fail.
        rrcd1.Close()

        ' Default formatting keeps the zero before the decimal separator, so 0.5 shows as
        ' 0,50.
        Text4.Text = FormatNumber(Diff1, 2)
        ' Exit Sub keeps normal flow from falling into the handler label.
        Exit Sub
Uscita:
        Resume Next
    End Sub

    ''' <summary>
    ''' Sums the four exchange accounts, the two SpravvRischiCambio and the two DiffCambio ones.
    ''' With distinct account ids and the same filters it equals ValoreCambioP plus ValoreCambioA,
    ''' e.g. 120,00 and -20,00 give 100,00 in VDiffCambio.
    ''' </summary>
    Function ValoreDiffcambiP() As Decimal
        Dim rCambio As New ADODB.Recordset
        ' Any error, including a failed Open, is skipped, and the function returns the Decimal
        ' default of zero.
        On Error Resume Next
        sql = "Select "
        sql = sql & vbCrLf & " SUM(partitadoppia.EuroDepositi "
        sql = sql & vbCrLf & " - partitadoppia.EuroPrelievi) As Contabilità"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " PartitaDoppia "
        sql = sql & vbCrLf & "  where "
        ' The parentheses keep the OR list together, so the AND filters below apply to all four
        ' accounts.
        sql = sql & vbCrLf & " (idconto =" & Id_contoSpravvRischiCambioP()
        sql = sql & vbCrLf & " OR idconto =" & Id_contoSpravvRischiCambioA()
        sql = sql & vbCrLf & " OR idconto =" & Id_contoDiffCambioP()
        sql = sql & vbCrLf & " or idconto =" & Id_contoDiffCambioA & ")"
        ' Unlike CalcolaTotaliDCambi there is no fallback to F_DataBilancio: without both dates
        ' every date counts.
        If IsNt(DataInizio.Text) = False And IsNt(DataFine.Text) = False Then
            sql = sql & vbCrLf & " and datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(DataFine.Text)
        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & " and  idprogettorendiconto=" & C_Progetto
        End If

        If IsNt(C_Sede) = False Then
            sql = sql & " and  idsedecompetenza=" & C_Sede
        End If
        If IsNt(C_valuta) = False Then
            sql = sql & " and  idvaluta=" & C_valuta
        End If
        ' C_ContoF narrows the sum to one account; if it is none of the four ids above, no row
        ' matches and the box shows 0,00.
        If (IsNt(C_ContoF) = False) Then
            sql = sql & vbCrLf & " and (PartitaDoppia.idConto=" & C_ContoF & " )"
        End If

        rCambio.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rCambio.EOF = False Then
            ' When no row matches, SUM gives NULL, and converting it to Decimal raises an error
            ' that Resume Next skips, so zero is returned.
            ValoreDiffcambiP = rCambio.Fields("Contabilità").Value
        End If
        rCambio.Close()
    End Function
    ''' <summary>
    ''' Balance of the single account from Id_contoRischiCambioNReal, shown in VFdoRischiCambioA.
    ''' </summary>
    Function ValoreDifCambiNR() As Decimal
        ValoreDifCambiNR = 0
        ' When this account is the one ValoreFdoRischiCambioP sums, the query would repeat that
        ' balance, so zero is returned and the amount appears only in VFdoRischiCambioP.
        If Id_contoRischiCambioNReal() = Id_contoFdoRischiCambioP() Then
            Exit Function
        End If
        Dim rCambio As New ADODB.Recordset
        On Error Resume Next
        sql = "Select "
        sql = sql & vbCrLf & " SUM(partitadoppia.EuroDepositi "
        sql = sql & vbCrLf & " - partitadoppia.EuroPrelievi) As Contabilità"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " PartitaDoppia "
        sql = sql & vbCrLf & "  where "
        sql = sql & vbCrLf & " idconto =" & Id_contoRischiCambioNReal()

        If IsNt(DataInizio.Text) = False And IsNt(DataFine.Text) = False Then
            sql = sql & vbCrLf & " and datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(DataFine.Text)
        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & " and  idprogettorendiconto=" & C_Progetto
        End If

        If IsNt(C_Sede) = False Then
            sql = sql & " and  idsedecompetenza=" & C_Sede
        End If
        If IsNt(C_valuta) = False Then
            sql = sql & " and  idvaluta=" & C_valuta
        End If
        If (IsNt(C_ContoF) = False) Then
            sql = sql & vbCrLf & " and (PartitaDoppia.idConto=" & C_ContoF & " )"
        End If

        rCambio.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rCambio.EOF = False Then
            ValoreDifCambiNR = rCambio.Fields("Contabilità").Value
        End If
        rCambio.Close()
    End Function
    ''' <summary>
    ''' Balance of the single account from Id_contoFdoRischiCambioP, shown in VFdoRischiCambioP.
    ''' </summary>
    Function ValoreFdoRischiCambioP() As Decimal
        ' This zero is what the caller gets if the Open or the NULL-to-Decimal conversion fails
        ' under Resume Next.
        ValoreFdoRischiCambioP = 0
        Dim rCambio As New ADODB.Recordset
        On Error Resume Next
        sql = "Select "
        sql = sql & vbCrLf & " SUM(partitadoppia.EuroDepositi "
        sql = sql & vbCrLf & " - partitadoppia.EuroPrelievi) As Contabilità"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " PartitaDoppia "
        sql = sql & vbCrLf & "  where "
        sql = sql & vbCrLf & " idconto =" & Id_contoFdoRischiCambioP()


        If IsNt(DataInizio.Text) = False And IsNt(DataFine.Text) = False Then
            sql = sql & vbCrLf & " and datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(DataFine.Text)
        End If

        If IsNt(C_Progetto) = False Then
            sql = sql & " and  idprogettorendiconto=" & C_Progetto
        End If

        If IsNt(C_Sede) = False Then
            sql = sql & " and  idsedecompetenza=" & C_Sede
        End If
        If IsNt(C_valuta) = False Then
            sql = sql & " and  idvaluta=" & C_valuta
        End If
        If (IsNt(C_ContoF) = False) Then
            sql = sql & vbCrLf & " and (PartitaDoppia.idConto=" & C_ContoF & " )"
        End If

        rCambio.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rCambio.EOF = False Then
            ValoreFdoRischiCambioP = rCambio.Fields("Contabilità").Value
        End If
        rCambio.Close()
    End Function
    ''' <summary>
    ''' Sums the P pair, SpravvRischiCambioP and DiffCambioP, for SCambioP.
    ''' </summary>
    Function ValoreCambioP() As Decimal
        ValoreCambioP = 0
        Dim rCambio As New ADODB.Recordset
        On Error Resume Next
        sql = "Select "
        sql = sql & vbCrLf & " SUM(partitadoppia.EuroDepositi "
        sql = sql & vbCrLf & " - partitadoppia.EuroPrelievi) As Contabilità"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " PartitaDoppia "
        sql = sql & vbCrLf & "  where "
        sql = sql & vbCrLf & " (idconto =" & Id_contoSpravvRischiCambioP()

        ' The closing parenthesis ends the OR pair, so the filters below bind to both accounts.
        sql = sql & vbCrLf & " OR idconto =" & Id_contoDiffCambioP() & ")"


        If IsNt(DataInizio.Text) = False And IsNt(DataFine.Text) = False Then
            sql = sql & vbCrLf & " and datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(DataFine.Text)
        End If

        If IsNt(C_Progetto) = False Then
            sql = sql & " and  idprogettorendiconto=" & C_Progetto
        End If

        If IsNt(C_Sede) = False Then
            sql = sql & " and  idsedecompetenza=" & C_Sede
        End If
        If IsNt(C_valuta) = False Then
            sql = sql & " and  idvaluta=" & C_valuta
        End If
        If (IsNt(C_ContoF) = False) Then
            sql = sql & vbCrLf & " and (PartitaDoppia.idConto=" & C_ContoF & " )"
        End If

        rCambio.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rCambio.EOF = False Then
            ValoreCambioP = rCambio.Fields("Contabilità").Value
        End If
        rCambio.Close()
    End Function
    ''' <summary>
    ''' Same as ValoreCambioP for the A pair, SpravvRischiCambioA and DiffCambioA, feeding SCambioA;
    ''' its filter code matches the other Valore functions line for line, so a change to one filter
    ''' needs repeating in each.
    ''' </summary>
    Function ValoreCambioA() As Decimal
        ValoreCambioA = 0
        Dim rCambio As New ADODB.Recordset
        On Error Resume Next
        sql = "Select "
        sql = sql & vbCrLf & " SUM(partitadoppia.EuroDepositi "
        sql = sql & vbCrLf & " - partitadoppia.EuroPrelievi) As Contabilità"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " PartitaDoppia "
        sql = sql & vbCrLf & "  where "
        sql = sql & vbCrLf & " (idconto =" & Id_contoSpravvRischiCambioA()

        sql = sql & vbCrLf & " OR idconto =" & Id_contoDiffCambioA() & ")"


        If IsNt(DataInizio.Text) = False And IsNt(DataFine.Text) = False Then
            sql = sql & vbCrLf & " and datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(DataFine.Text)
        End If

        If IsNt(C_Progetto) = False Then
            sql = sql & " and  idprogettorendiconto=" & C_Progetto
        End If

        If IsNt(C_Sede) = False Then
            sql = sql & " and  idsedecompetenza=" & C_Sede
        End If
        If IsNt(C_valuta) = False Then
            sql = sql & " and  idvaluta=" & C_valuta
        End If
        If (IsNt(C_ContoF) = False) Then
            sql = sql & vbCrLf & " and (PartitaDoppia.idConto=" & C_ContoF & " )"
        End If

        rCambio.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rCambio.EOF = False Then
            ValoreCambioA = rCambio.Fields("Contabilità").Value
        End If
        ' Close runs even after a failed Open; under Resume Next an error from closing an unopened
        ' recordset is skipped as well.
        rCambio.Close()
    End Function


End Class
