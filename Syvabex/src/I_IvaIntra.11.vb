' Resets the form's VAT entry fields and computes running totals from the per-machine temporary
' journal table TempLgg plus NomePc. CalcolaContropartite sums currency and euro deposits and
' withdrawals over the whole table into the debit, credit and balance boxes. CalcolaTotaliPCP runs
' a series of aggregate queries joined to IvaTrattamento, grouping rows by treatment Tipo and
' choosing each sum's sign from tipoiva. It then compares the accumulated counter-entry total with
' C_TotaleFattura and, on an exact match the user confirms, sets OraPuoi and runs Command1_Click.
' Form-level state such as tipoiva, sql, NomePc and C_traiva is shared with the rest of the class.
Option Strict Off
Option Explicit On

Partial Friend Class I_IvaIntra
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Restores the entry controls to their "Seleziona" or zero defaults and clears row-level
    ''' state, then focuses the treatment combo so the next entry starts there; with Resume Next
    ''' active, any failing assignment is skipped and the rest still runs.
    ''' </summary>
    Private Sub Azzera()
        On Error Resume Next
        DCBItem.Text = "Seleziona"
        On Error Resume Next
        Eurodepositi.Text = "0,00"
        Europrelievi.Text = "0,00"
        ImportoDepositi.Text = "0,00"
        ImportoPrelievi.Text = "0,00"
        DCIvaTrattamento.Text = "Seleziona"
        ' Zeroed before VisualizzaTrattamentoIva so that call sees no treatment selected; it is
        ' zeroed again after the call, so anything the call sets is cleared.
        C_traiva = 0
        VisualizzaTrattamentoIva()
        C_Conto = 0
        C_traiva = 0
        TraIva.Text = ""
        N_riga = 0
        N_Badge = ""
        tuttibi = 0
        Me.Cursor = System.Windows.Forms.Cursors.Default
        DCIvaTrattamento.Focus()
    End Sub
    ''' <summary>
    ''' Reads one aggregate row by field position in SELECT order: currency deposits, currency
    ''' withdrawals, euro deposits, euro withdrawals; a null sum, as on an empty table, is shown as
    ''' "0,00".
    ''' </summary>
    Private Sub CalcolaContropartite()
        Dim xdata As Double
        Dim Totale_valuta As Double
        Dim XImportoP As Double
        Dim ximportoD As Double
        Dim Totale_euro As Double
        Dim XEuroDe As Double
        Dim XEuroPre As Double
        Dim rs As New ADODB.Recordset
        On Error GoTo chiudirs
        rs.Open("SELECT Sum(importoDepositi) AS SommaDiDepositi, Sum(importoPrelievi) AS SommaDiPrelievi,Sum(euroDepositi) AS SommaDieuroDepositi, Sum(euroPrelievi) AS SommaDieuroPrelievi FROM templgg" & NomePc, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Euroavere.Text = "0,00"
        Eurodare.Text = "0,00"

        If IsNt(rs.Fields(0).Value) = False Then
            Dare.Text = FormatNumber(rs.Fields(0).Value, 2)
        Else
            Dare.Text = "0,00"
        End If
        ' The balance is computed from the two-decimal text just written rather than the raw sum,
        ' so it uses rounded values.
        xdata = CDbl(Dare.Text) + 0
        If IsNt(rs.Fields(1).Value) = False Then
            avere.Text = FormatNumber(rs.Fields(1).Value, 2)
        Else
            avere.Text = "0,00"
        End If
        Totale_valuta = CDbl(avere.Text) + 0
        ' For example, deposits of 150,00 and withdrawals of 40,00 give a saldo of 110,00.
        Totale = xdata - Totale_valuta
        saldo.Text = FormatNumber(Totale, 2)
        If IsNt(rs.Fields(2).Value) = False Then
            Eurodare.Text = FormatNumber(rs.Fields(2).Value, 2)
        Else
            Eurodare.Text = "0,00"
        End If
        XEuroDe = CDbl(Eurodare.Text) + 0
        If IsNt(rs.Fields(3).Value) = False Then
            Euroavere.Text = FormatNumber(rs.Fields(3).Value, 2)
        Else
            Euroavere.Text = "0,00"
        End If
        rs.Close()
        XEuroPre = CDbl(Euroavere.Text) + 0
        Totale_e = XEuroDe - XEuroPre
        saldoeuro.Text = FormatNumber(Totale_e, 2)
        Exit Sub
' Shows the error and resumes after the failing statement, so the remaining steps still run.
chiudirs:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' For A or VR the invoice total (Tipo 1) is withdrawals minus deposits while every other group
    ''' is deposits minus withdrawals; V or AR flips both signs, so invoice and counter-entries come
    ''' out with the same sign for either side.
    ''' </summary>
    Private Sub CalcolaTotaliPCP()
        Dim rs2 As ADODB.Recordset
        On Error GoTo chiudirs

        sql = "SELECT "
        If tipoiva = "A" Or tipoiva = "VR" Then
            sql = sql & vbCrLf & "  Sum(EuroPrelievi-EuroDepositi) AS Euro"
        Else
            If tipoiva = "V" Or tipoiva = "AR" Then
                sql = sql & vbCrLf & "  Sum(EuroDepositi-EuroPrelievi) AS Euro"
            End If
        End If
        sql = sql & vbCrLf & "from TempLgg" & NomePc & " INNER JOIN IvaTrattamento IT ON TempLgg" & NomePc & ".TraIva = IT.IdAutoNumber"
        ' Only Tipo 1 rows make up the invoice total.
        sql = sql & vbCrLf & "where IT.Tipo = 1"
        rs2 = rrcd30
        rs2.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        TotaleFattura.Text = "0,00"
        If rs2.EOF Then
        Else
            If IsNt(rs2.Fields("euro").Value) = False Then
                TotaleFattura.Text = FormatNumber(rs2.Fields("euro").Value, 2)
            End If
        End If
        rs2.Close()
        rs2 = Nothing

        '-------------------------------------  calcolo totale contropartite--- sql.---------------------------------------------------
        sql = "SELECT "
        If tipoiva = "A" Or tipoiva = "VR" Then
            sql = sql & vbCrLf & "  Sum(EuroDepositi-EuroPrelievi) AS Euro"
        Else
            If tipoiva = "V" Or tipoiva = "AR" Then
                sql = sql & vbCrLf & "  Sum(EuroPrelievi-EuroDepositi) AS Euro"
            End If
        End If
        sql = sql & vbCrLf & "from TempLgg" & NomePc & " INNER JOIN IvaTrattamento IT ON TempLgg" & NomePc & ".TraIva = IT.IdAutoNumber"
        ' Tipo 2 through 8 are summed as the counter-entry total.
        sql = sql & vbCrLf & "where IT.Tipo  between 2 and 8"
        rs2 = rrcd30
        rs2.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs2.EOF Then
        Else
            ' These boxes are reset only when a row comes back, unlike TotaleFattura, which is
            ' reset before the check.
            TotaleContropartite.Text = "0,00"
            If IsNt(rs2.Fields("euro").Value) = False Then
                TotaleContropartite.Text = FormatNumber(rs2.Fields("euro").Value, 2)
            End If
        End If
        rs2.Close()
        rs2 = Nothing
        '-------------------------------------  calcolo totale iva deducibile--- sql.---------------------------------------------------
        sql = "SELECT "
        If tipoiva = "A" Or tipoiva = "VR" Then
            sql = sql & vbCrLf & "  Sum(EuroDepositi-EuroPrelievi) AS Euro"
        Else
            If tipoiva = "V" Or tipoiva = "AR" Then
                sql = sql & vbCrLf & "  Sum(EuroPrelievi-EuroDepositi) AS Euro"
            End If
        End If
        sql = sql & vbCrLf & "from TempLgg" & NomePc & " INNER JOIN IvaTrattamento IT ON TempLgg" & NomePc & ".TraIva = IT.IdAutoNumber"
        ' Tipo 99 and 97 together form the deductible VAT total; Tipo 98 below is the
        ' non-deductible one.
        sql = sql & vbCrLf & "WHERE (IT.Tipo  =99 OR IT.Tipo  =97)"
        rs2 = rrcd30
        rs2.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs2.EOF Then
        Else
            IvaDeducibile.Text = "0,00"
            If IsNt(rs2.Fields("euro").Value) = False Then
                IvaDeducibile.Text = FormatNumber(rs2.Fields("euro").Value, 2)
            End If
        End If
        rs2.Close()
        rs2 = Nothing
        '-------------------------------------  calcolo totale iva non deducibile--- sql.---------------------------------------------------
        sql = "SELECT "
        If tipoiva = "A" Or tipoiva = "VR" Then
            sql = sql & vbCrLf & "  Sum(EuroDepositi-EuroPrelievi) AS Euro"
        Else
            If tipoiva = "V" Or tipoiva = "AR" Then
                sql = sql & vbCrLf & "  Sum(EuroPrelievi-EuroDepositi) AS Euro"
            End If
        End If
        sql = sql & vbCrLf & "from TempLgg" & NomePc & " INNER JOIN IvaTrattamento IT ON TempLgg" & NomePc & ".TraIva = IT.IdAutoNumber"
        sql = sql & vbCrLf & "where IT.Tipo  =98"
        rs2 = rrcd30
        rs2.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs2.EOF Then
        Else
            IvaNonDed.Text = "0,00"
            If IsNt(rs2.Fields("euro").Value) = False Then
                IvaNonDed.Text = FormatNumber(rs2.Fields("euro").Value, 2)
            End If
        End If
        rs2.Close()
        rs2 = Nothing
        '-------------------------------------  calcolo contropartite  extracee --- sql.---------------------------------------------------
        sql = "SELECT "
        If tipoiva = "A" Or tipoiva = "VR" Then
            sql = sql & vbCrLf & "  Sum(ImportoDepositi-ImportoPrelievi) AS Valuta,"
            sql = sql & vbCrLf & "  Sum(EuroDepositi-EuroPrelievi) AS Euro"
        Else
            If tipoiva = "V" Or tipoiva = "AR" Then
                sql = sql & vbCrLf & "  Sum(ImportoPrelievi-ImportoDepositi) AS Valuta,"
                sql = sql & vbCrLf & "  Sum(EuroPrelievi-EuroDepositi) AS Euro"
            End If
        End If
        sql = sql & vbCrLf & "from TempLgg" & NomePc & " INNER JOIN IvaTrattamento IT ON TempLgg" & NomePc & ".TraIva = IT.IdAutoNumber"
        ' Tipo greater than 1 takes every non-invoice row, the VAT types included, in both
        ' currency and euro.
        sql = sql & vbCrLf & "where IT.Tipo  >1"
        rs2 = rrcd30
        rs2.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs2.EOF Then
        Else
            TotaleCPartite.Text = "0,00"
            TassoCambio.Text = "1,00"
            If IsNt(rs2.Fields("euro").Value) = False Then
                TotaleCPartite.Text = FormatNumber(rs2.Fields("euro").Value, 2)
            End If
            If IsNt(rs2.Fields("euro").Value) = False And IsNt(rs2.Fields("Valuta").Value) = False Then
                ' The exchange rate is currency over euro to six decimals; for example, Valuta
                ' 1100 and Euro 1000 give 1,100000.
                TassoCambio.Text = FormatNumber(rs2.Fields("Valuta").Value / rs2.Fields("euro").Value, 6)
            End If
        End If
        rs2.Close()
        rs2 = Nothing
        ' Cleared here so that only the confirmed-match path below can set it to True.
        OraPuoi = False

        ' The reconciliation that follows applies only to the four known VAT sides.
        If tipoiva <> "A" And tipoiva <> "VR" And tipoiva <> "V" And tipoiva <> "AR" Then Exit Sub
        C_TotaleFattura = LeggiC_Totalefattura()
        ' From here on errors are skipped silently instead of reaching chiudirs.
        On Error Resume Next
        EseguiSqlComm("delete from " & NomeTempTotali)
        sql = "SELECT  Sum(IvaEuro) AS IvaEuro FROM " & NomeTempTotali
        rs2 = rrcd1
        rs2.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        C_TotaleContropartite = Nothing
        If rs2.EOF Then
        Else
            If IsNt(rs2.Fields("IvaEuro").Value) = False Then
                C_TotaleContropartite = rs2.Fields("IvaEuro").Value
            Else
                C_TotaleContropartite = Nothing
            End If
        End If
        rs2.Close()
        rs2 = Nothing
        If (IsNt(C_TotaleContropartite)) Then
            C_TotaleContropartite = Nothing
        End If
        If tipoiva = "A" Or tipoiva = "VR" Then
            ' The taxable euro amount for rows with TraIva above 1 uses the same side-dependent
            ' sign and is added to C_TotaleContropartite.
            sql = "SELECT Sum(EuroDepositi-EuroPrelievi) AS ImponibileEuro FROM " & NomeTemp & "  WHERE (((" & NomeTemp & " .TraIva)>1))"
        Else
            sql = "SELECT Sum(EuroPrelievi-EuroDepositi) AS ImponibileEuro FROM " & NomeTemp & "  WHERE (((" & NomeTemp & " .TraIva)>1))"
        End If
        On Error Resume Next
        Dim rs As ADODB.Recordset
        rs = rrcd30
        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If rs.EOF Then
        Else
            If IsNt(rs.Fields(0).Value) = False Then
                C_TotaleContropartite += rs.Fields(0).Value
            End If
        End If
        rs.Close()
        rs = Nothing

        ' The prompt appears only on exact equality with a non-null invoice total; on Yes, OraPuoi
        ' is set before Command1_Click is called directly, and the method exits.
        If C_TotaleContropartite = C_TotaleFattura And IsNt(C_TotaleFattura) = False Then
            If MsgBox("Desideri registrare la fattura ?", vbYesNo) = MsgBoxResult.Yes Then
                OraPuoi = True
                Command1.Focus()
                Call Command1_Click(Command1, New System.EventArgs())
                Exit Sub
            End If
        End If

        If IsNt(C_TotaleContropartite) = False Then
            ' Reached when there is no match or the user declines; it only warns when the
            ' counter-entries exceed the invoice total and changes no state.
            If C_TotaleContropartite > C_TotaleFattura Then
                MsgBox("Hai superato il Totale fattura. ")
            End If
        End If
        Exit Sub
chiudirs:
        MsgBox(Err.Description)
        Resume Next
    End Sub
End Class
