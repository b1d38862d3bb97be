' Partial form code that turns employee and employer contribution amounts typed in text boxes into
' formatted totals, loads a payroll amount total from the database, fills the account combo box
' and copies the selected grid row into the edit controls. The calculators normalise their input
' fields before converting them. Some INPS and INAIL paths hand off to older routines. Query, load
' and detail code share the form-level sql, cn, rrcd10, PD_ProgR and PD_ContoCp.
' BPVisualizza_dettaglio rebuilds the account list before it takes the new account and project
' from the row.
Partial Friend Class I_PD
    Inherits System.Windows.Forms.Form

    'Inptus Percipiente Datore
    Private Sub BPCalcola_Inail_Totale_1()

        ' Empty fields are first set to "0,00" and non-numeric ones to 0, so the CDbl conversions
        ' below have numeric text to work on.
        If IsNothing.IsNt(BPImponibileInail.Text) Then
            BPImponibileInail.Text = "0,00"
        End If
        If IsNothing.IsNt(BPInailDipendente.Text) Then
            BPInailDipendente.Text = "0,00"
        End If

        If Not IsNumeric(BPInailDipendente.Text) Then
            BPInailDipendente.Text = 0
        End If
        If Not IsNumeric(BPInailDatore.Text) Then
            BPInailDatore.Text = 0
        End If

        Dim ImponibileInail As Double
        Dim InailDatore As Double
        Dim Totale As Double
        ' The employee amount is read into ImponibileInail, and it and the employer amount are the
        ' only two addends of the total.
        ImponibileInail = CDbl(BPInailDipendente.Text)
        InailDatore = CDbl(BPInailDatore.Text)

        ' Example: 120.456 + 80.1 = 200.556, rounded to 200.56 and shown by FormatNumber with two
        ' decimals in the current culture's format.
        Totale = System.Math.Round(ImponibileInail + InailDatore, 2)

        ' And evaluates both checks. When the total or the employee amount fails the check, no
        ' total is written here and the work passes to BPCalcola_Inail_Totale.
        If Not IsNothing.IsNt(Totale) And Not IsNothing.IsNt(ImponibileInail) Then

            Dim Aliquota_f As New Decimal(System.Math.Round(ImponibileInail / Totale, 4))

            BPInailTotale.Text = FormatNumber(Totale, 2)
        Else
            BPCalcola_Inail_Totale()
        End If
    End Sub
    ''' <summary>
    ''' Same normalisation and summing as the INAIL routine, but it also stores the employee's share
    ''' of the total, to four decimals, in BPQuotaInps.
    ''' </summary>
    Private Sub BPCalcola_inps_Totale_1()
        If IsNothing.IsNt(BPImponibileInps.Text) Then
            BPImponibileInps.Text = "0,00"
        End If
        If IsNothing.IsNt(BPInpsDipendente.Text) Then
            BPInpsDipendente.Text = "0,00"
        End If
        If Not IsNumeric(BPInpsDipendente.Text) Then
            BPInpsDipendente.Text = 0
        End If
        If Not IsNumeric(BPInpsDatore.Text) Then
            BPInpsDatore.Text = 0
        End If
        Dim InpsDipendente As Double
        Dim infDatore As Double
        Dim Totale As Double
        InpsDipendente = CDbl(BPInpsDipendente.Text)
        infDatore = CDbl(BPInpsDatore.Text)

        Dim Aliquota_f As Decimal

        Totale = System.Math.Round(InpsDipendente + infDatore, 2)

        If Not IsNothing.IsNt(Totale) And Not IsNothing.IsNt(InpsDipendente) Then
            ' Example: employee 50 and employer 150 give Totale 200 and a share of Round(50 / 200,
            ' 4) = 0.25, which is then formatted with four decimals.
            Aliquota_f = New Decimal(System.Math.Round(InpsDipendente / Totale, 4))

            BPQuotaInps = FormatNumber(Aliquota_f, 4)

            BPInpsTotale.Text = FormatNumber(Totale, 2)

        Else

            ' Fallback: BPCalcola_inps_Totale derives the total from whichever field is filled and
            ' then rewrites the employer field.
            BPCalcola_inps_Totale()

        End If
    End Sub

    ''' <summary>
    ''' Unlike the INPS and INAIL routines there is no fallback, so when the check fails the total
    ''' field keeps its current text, or the "0,00" set just below if it was empty.
    ''' </summary>
    Private Sub BPCalcola_AltriFondi_Totale_1()
        If IsNothing.IsNt(BPTotaleAltriFondi.Text) Then
            BPTotaleAltriFondi.Text = "0,00"
        End If
        If IsNothing.IsNt(BPAltriFondiDipendente.Text) Then
            BPAltriFondiDipendente.Text = "0,00"
        End If
        If Not IsNumeric(BPAltriFondiDipendente.Text) Then
            BPAltriFondiDipendente.Text = 0
        End If
        If Not IsNumeric(BPAltriFondiDatore.Text) Then
            BPAltriFondiDatore.Text = 0
        End If
        Dim BPAltriFondiDip As Double
        Dim AltriFondiDatore As Double
        Dim Totale As Double
        BPAltriFondiDip = CDbl(BPAltriFondiDipendente.Text)
        AltriFondiDatore = CDbl(BPAltriFondiDatore.Text)

        Totale = System.Math.Round(BPAltriFondiDip + AltriFondiDatore, 2)

        If Not IsNothing.IsNt(Totale) And Not IsNothing.IsNt(BPAltriFondiDip) Then

            BPTotaleAltriFondi.Text = FormatNumber(Totale, 2)

        End If
    End Sub

#Region "vecchia gestione"

    ''' <summary>
    ''' Older INPS routine; it also normalises the INAIL fields before working out the INPS total.
    ''' </summary>
    Private Sub BPCalcola_inps_Totale()

        If Not IsNumeric(BPInpsDipendente.Text) Then
            BPInpsDipendente.Text = 0
        End If

        If IsNothing.IsNt(BPImponibileInps.Text) Then
            BPImponibileInps.Text = "0,00"
        End If

        If IsNothing.IsNt(BPInpsDipendente.Text) Then
            BPInpsDipendente.Text = "0,00"
        End If

        If IsNothing.IsNt(BPImponibileInail.Text) Then
            BPImponibileInail.Text = "0,00"
        End If

        If IsNothing.IsNt(BPInailDipendente.Text) Then
            BPInailDipendente.Text = "0,00"
        End If

        Dim t3 As Double
        t3 = 0
        ' t3 holds the plain sum of the two amounts and is written as the total only when the
        ' employee field passes the check.
        If Not IsDBNull(CDbl(BPInpsDatore.Text) + 0) And Not IsNothing.IsNt(BPInpsDipendente.Text) Then

            t3 = CDbl(BPInpsDipendente.Text) + CDbl(BPInpsDatore.Text) + 0
            BPInpsTotale.Text = FormatNumber(t3, 2)

        End If

        ' These checks run after the sum and in this order, so a single filled field overrides the
        ' sum, and if both checks hold the employee-based value replaces the employer-based one.
        If IsNothing.IsNt(BPInpsDipendente.Text) Then
            BPInpsTotale.Text = FormatNumber(BPInpsDatore.Text, 2)
        End If
        If IsNothing.IsNt(BPInpsDatore.Text) Then
            BPInpsTotale.Text = FormatNumber(BPInpsDipendente.Text, 2)
        End If

        ' Ensures the total is numeric before the subtraction below converts it.
        If IsNothing.IsNt(BPInpsTotale.Text) Then
            BPInpsTotale.Text = FormatNumber(0, 2)
        End If

        ' Adding 0 makes Visual Basic convert the text to a number. The employer field is rebuilt
        ' as total minus employee, so a total of 200 and an employee amount of 50 give 150 with
        ' two decimals.
        BPInpsDatore.Text = FormatNumber(Math.Round(BPInpsTotale.Text + 0 - (BPInpsDipendente.Text + 0), 2), 2)

    End Sub
#End Region

    ''' <summary>
    ''' Sums Eurodepositi over the table named by Tabella_Buste into BPEmolumentolordo, using the
    ''' shared connection cn and recordset rrcd10.
    ''' </summary>
    Private Sub BPSt_TotaleEmolumento()
        sql = "SELECT Sum(" & Tabella_Buste & ".Eurodepositi) AS SommaDiPercentualeProgetto FROM " & Tabella_Buste & " where not Eurodepositi is null"
        rrcd10.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' When the SUM matches no rows it returns one row holding NULL, which the inner branch
        ' shows as "0,00". The EOF branch covers a result with no rows at all.
        If (rrcd10.EOF <> True) Then
            If Not IsNothing.IsNt(rrcd10.Fields(0).Value) Then
                BPEmolumentolordo.Text = FormatNumber(rrcd10.Fields(0).Value, 2)
            Else
                BPEmolumentolordo.Text = "0,00"
            End If
        Else
            BPEmolumentolordo.Text = "0,00"
        End If
        ' Closing rrcd10 here lets other code open the same shared recordset again.
        rrcd10.Close()
    End Sub


    ''' <summary>
    ''' Assigns PD_Val the same value that BPPrepara_inserimento sets.
    ''' </summary>
    Private Sub BPCarica_Valuta()
        PD_Val = 1001
    End Sub

    ''' <summary>
    ''' Builds into sql the query that fills BPDCBItem, choosing filter and label by the checked
    ''' option. BPOption12 and the default case list project 10000001 plus project PD_ProgR when it
    ''' passes the check. BPOption10 and BPOption11 list a single project, PD_ProgR or 10000001 as a
    ''' fallback, and differ only in whether ContoReport or NomeConto comes first in the label.
    ''' </summary>
    Private Sub BPCaricaConti()
        If BPOption12.Checked = True Then
            sql = "SELECT  "
            sql = sql & Chr(13) & " Idconto, "
            sql = sql & Chr(13) & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & Chr(13) & " FROM conti "
            sql = sql & Chr(13) & " where ("

            sql = sql & Chr(13) & " (idprogetto = 10000001) "
            ' Every variant leaves out accounts referenced in tipoanagrafica and those whose
            ' ContoReport ends in ".0". The Chr(13) separators only act as whitespace between SQL
            ' fragments.
            sql = sql & Chr(13) & " and not exists (select idconto FROM tipoanagrafica T where t.idconto = conti.idconto)"
            sql = sql & Chr(13) & " and not (contoreport like '%.0')"
            sql = sql & Chr(13) & " )"
            If Not IsNothing.IsNt(PD_ProgR) Then
                sql = sql & Chr(13) & " or "
                sql = sql & Chr(13) & " ("
                sql = sql & Chr(13) & " (idprogetto =  " & PD_ProgR & ") "
                sql = sql & Chr(13) & " and not exists (select idconto FROM tipoanagrafica T"
                sql = sql & Chr(13) & " where t.idconto = conti.idconto)"
                sql = sql & Chr(13) & " and not (contoreport like '%.0')"
                sql = sql & Chr(13) & " )"
            End If
            sql = sql & Chr(13) & " ORDER BY NomeConto + ' ' + ContoReport"
        Else
            If BPOption10.Checked = True Then
                sql = "SELECT  "
                sql = sql & Chr(13) & " Idconto, "
                sql = sql & Chr(13) & " ContoReport + ' ' + NomeConto as NomeConto "
                sql = sql & Chr(13) & " FROM conti "
                sql = sql & Chr(13) & " where ("
                sql = sql & Chr(13) & "idprogetto =  "
                If IsNothing.IsNt(PD_ProgR) Then
                    sql = sql & Chr(13) & "10000001"
                Else
                    ' No Chr(13) is added here because the previous fragment already ends with
                    ' spaces.
                    sql = sql & PD_ProgR
                End If

                sql = sql & Chr(13) & " and not exists (select idconto FROM tipoanagrafica T"
                sql = sql & Chr(13) & " where t.idconto = conti.idconto)"
                sql = sql & Chr(13) & " and not (contoreport like '%.0')"
                sql = sql & Chr(13) & " )"
                sql = sql & Chr(13) & " ORDER BY ContoReport + ' ' + NomeConto"
            Else
                If BPOption11.Checked = True Then
                    sql = "SELECT  "
                    sql = sql & Chr(13) & " Idconto, "
                    sql = sql & Chr(13) & " NomeConto + ' ' + ContoReport as NomeConto "
                    sql = sql & Chr(13) & " FROM conti "
                    sql = sql & Chr(13) & " where ("
                    sql = sql & Chr(13) & "idprogetto =  "
                    If IsNothing.IsNt(PD_ProgR) Then
                        sql = sql & Chr(13) & "10000001"
                    Else
                        sql = sql & PD_ProgR
                    End If

                    sql = sql & Chr(13) & " and not exists (select idconto FROM tipoanagrafica T"
                    sql = sql & Chr(13) & " where t.idconto = conti.idconto)"
                    sql = sql & Chr(13) & " and not (contoreport like '%.0')"
                    sql = sql & Chr(13) & " )"

                    sql = sql & Chr(13) & " ORDER BY NomeConto + ' ' + ContoReport"
                Else
                    sql = "SELECT  "
                    sql = sql & Chr(13) & " Idconto, "
                    sql = sql & Chr(13) & " NomeConto + ' ' + ContoReport as NomeConto "
                    sql = sql & Chr(13) & " FROM conti "

                    sql = sql & Chr(13) & " where ("
                    sql = sql & Chr(13) & " (idprogetto = 10000001) "
                    sql = sql & Chr(13) & " and not exists (select idconto FROM tipoanagrafica T"
                    sql = sql & Chr(13) & " where t.idconto = conti.idconto)"
                    sql = sql & Chr(13) & " and not (contoreport like '%.0')"
                    sql = sql & Chr(13) & " )"
                    If Not IsNothing.IsNt(PD_ProgR) Then
                        sql = sql & Chr(13) & " or "
                        sql = sql & Chr(13) & " ("
                        sql = sql & Chr(13) & " (idprogetto =  " & PD_ProgR & ") "
                        sql = sql & Chr(13) & " and not exists (select idconto FROM tipoanagrafica T"
                        sql = sql & Chr(13) & " where t.idconto = conti.idconto)"
                        sql = sql & Chr(13) & " and not (contoreport like '%.0')"
                        sql = sql & Chr(13) & " )"
                    End If
                    sql = sql & Chr(13) & " ORDER BY NomeConto + ' ' + ContoReport"

                End If
            End If
        End If

        ' The combo shows NomeConto and keeps idconto as its value. On Error Resume Next lets the
        ' lookup of PD_ContoCp's label fail without stopping, and the loaded list is kept.
        CaricaCB(BPDCBItem, sql, "NomeConto", "idconto")
        On Error Resume Next
        BPDCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoCp)
    End Sub


    ''' <summary>
    ''' Copies the grid's current row into the edit controls and updates PD_ContoCp and PD_ProgR.
    ''' Under On Error Resume Next a failing statement, such as a read with no current row, is
    ''' skipped and execution continues.
    ''' </summary>
    Private Sub BPVisualizza_dettaglio()

        On Error Resume Next

        ' Reset first, so a failed read of IdAutonumber leaves 0 instead of the previous row's id.
        BP_idBustaDett = 0
        If Not IsNothing.IsNt(BPDataGrid1.Rows.Count) Then
            BP_idBustaDett = BPDataGrid1.Rows(BPDataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value
        Else
            Exit Sub
        End If

        ' The account list is rebuilt before PD_ContoCp and PD_ProgR are taken from this row, so
        ' it uses the earlier project. The combo text for this row's account is set afterwards.
        BPCaricaConti()
        Dim scorso1 As String = ""

        If Not IsNothing.IsNt(BPDataGrid1.Rows(BPDataGrid1.CurrentRow.Index).Cells.Item("idconto").Value) Then

            PD_ContoCp = BPDataGrid1.Rows(BPDataGrid1.CurrentRow.Index).Cells.Item("idconto").Value

            Dim aProg As Double
            ' Progetto_Collegato's result replaces PD_ProgR only when it is greater than 10000001.
            aProg = Progetto_Collegato(PD_ContoCp)
            If aProg > 10000001 Then
                PD_ProgR = aProg
            End If

            BPDCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoCp)
        End If


        ' Each value is copied only when its cell passes the check. Otherwise the control keeps
        ' what it showed before.
        If Not IsNothing.IsNt(BPDataGrid1.Rows(BPDataGrid1.CurrentRow.Index).Cells.Item("Eurodepositi").Value) Then
            BPEurodepositi.Text = FormatNumber(BPDataGrid1.Rows(BPDataGrid1.CurrentRow.Index).Cells.Item("Eurodepositi").Value, 2)
        End If

        If Not IsNothing.IsNt(BPDataGrid1.Rows(BPDataGrid1.CurrentRow.Index).Cells.Item("Description").Value) Then
            BPDcDescr.Text = BPDataGrid1.Rows(BPDataGrid1.CurrentRow.Index).Cells.Item("Description").Value
        End If

        If Not IsNothing.IsNt(BPDataGrid1.Rows(BPDataGrid1.CurrentRow.Index).Cells.Item("Ref_Nr").Value) Then
            BPRef_Nr.Text = BPDataGrid1.Rows(BPDataGrid1.CurrentRow.Index).Cells.Item("Ref_Nr").Value
        End If

        If Not IsNothing.IsNt(BPDataGrid1.Rows(BPDataGrid1.CurrentRow.Index).Cells.Item("NrRes").Value) Then
            BPNrRes.Text = BPDataGrid1.Rows(BPDataGrid1.CurrentRow.Index).Cells.Item("NrRes").Value
        End If

        ' PD_ProgR is taken from the row when it fails the check. Once set, only a row project
        ' greater than 10000001 replaces it.
        If IsNothing.IsNt(PD_ProgR) Then
            PD_ProgR = BPDataGrid1.Rows(BPDataGrid1.CurrentRow.Index).Cells.Item("idprogetto").Value
        Else
            If BPDataGrid1.Rows(BPDataGrid1.CurrentRow.Index).Cells.Item("idprogetto").Value > 10000001 Then
                PD_ProgR = BPDataGrid1.Rows(BPDataGrid1.CurrentRow.Index).Cells.Item("idprogetto").Value
            End If
        End If


    End Sub


    ''' <summary>
    ''' Readies the form for a new entry by resetting PD_Val and enabling the account, description,
    ''' amount and reference inputs.
    ''' </summary>
    Private Sub BPPrepara_inserimento()

        PD_Val = 1001
        BPDCBItem.Enabled = True
        BPDcDescr.Enabled = True
        BPEurodepositi.Enabled = True
        BPRef_Nr.Enabled = True

    End Sub

End Class
