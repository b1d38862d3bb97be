' Drives a form for recording exchange-rate differences. Combo boxes for account and office are
' filled from the database and keep their display text in sync with the shared selections C_ContoF
' and C_Sede. Picking an account saves the grid's scroll position and then calls
' RidimensionaDCambi. CalcolaTotaliDCambi shows the precomputed totals and sums selected rows from
' the per-machine working table PartitaDoppiaDiffCambi plus NomePc. That table must exist before
' the totals are computed, and Command3 drops it when the form closes.
Option Strict Off
Option Explicit On
imports VB = Microsoft.VisualBasic
imports System.Data.SqlClient

Imports System.Drawing
imports ADODB
Partial Friend Class DifferenzeCambiRegistra
    Inherits System.Windows.Forms.Form
#Region "Codice generato da Progettazione Windows Form "
	''' <summary>
	''' WithEvents is what lets the Handles clauses on the event procedures bind to these controls.
	''' </summary>
	Public WithEvents Option4 As System.Windows.Forms.RadioButton
    Public WithEvents Option1 As System.Windows.Forms.RadioButton
    Public WithEvents DCCommand1 As System.Windows.Forms.Button
    Public WithEvents DCDataGrid1 As System.Windows.Forms.DataGridView
    Public WithEvents Label27 As System.Windows.Forms.Label
    Public WithEvents DGACheck4 As System.Windows.Forms.CheckBox
    Public WithEvents DGACommand9 As System.Windows.Forms.Button
    Public WithEvents DGACommand3 As System.Windows.Forms.Button
    Public WithEvents DGACommand8 As System.Windows.Forms.Button
    Public WithEvents DGADescrizione As System.Windows.Forms.TextBox
    Public WithEvents DGAsaldoProgetti As System.Windows.Forms.TextBox
    Public WithEvents DGANr_Record As System.Windows.Forms.TextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents DGADataGrid1 As System.Windows.Forms.DataGridView
    Public WithEvents DGAButton1 As System.Windows.Forms.Button
    Public WithEvents DCButton2 As System.Windows.Forms.Button
    Public WithEvents DGADCBItem As System.Windows.Forms.ComboBox
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents contoFdoRischiCambioP As System.Windows.Forms.TextBox
    Public WithEvents contoFdoRischiCambioA As System.Windows.Forms.TextBox
#End Region
	
	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
		
		' Errors are ignored, so the form still closes when either table is already missing.
		On Error Resume Next
		sql = "drop TABLE [" & NomeTabella & "] "
		cn.Execute(sql)
		
		' The working table name carries NomePc, so each machine drops only its own copy.
		sql = "DROP TABLE  PartitaDoppiaDiffCambi" & NomePc
		cn.Execute(sql)
		
		Me.Close()
		
	End Sub


    Private Sub DataBItem_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataBItem.SelectionChangeCommitted
        If DataBItem.SelectedValue Is Nothing Then Exit Sub
        ' C_ContoF is shared state read later by RidimensionaDCambi and by the account filter in
        ' CalcolaTotaliDCambi.
        C_ContoF = DataBItem.SelectedValue
        DataBItem.Text = DataBItem.GetItemText(DataBItem.SelectedItem)

        ' When no account is chosen, the grid is not refreshed.
        If IsNt(C_ContoF) = True Then
            Exit Sub
        End If
        ' The text is reloaded from the conti table so it matches the account name plus report
        ' code for the stored id.
        DataBItem.Text = CaricaValore("conti", _
                                         "nomeconto + ' ' + contoreport", _
                                         "idconto", _
                                         C_ContoF)

        On Error Resume Next

        ' Keeping the first visible row and the current row lets the grid return to the same place
        ' after it is rebuilt.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        ' PosDgv1 is first set to 0, so it stays 0 if there is no current row and the error is
        ' skipped.
        PosDgv1 = 0 : PosDgv1 = DataGrid1.CurrentRow.Index

        RidimensionaDCambi()

    End Sub
    Private Sub CaricaBItemDC()
        sql = "SELECT  "
        sql = sql & vbCrLf & " Idconto, "
        sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "

        ' Only accounts that have at least one PartitaDoppia entry and belong to mastro 2 or 3 are
        ' listed.
        sql = sql & vbCrLf & " From conti PP where exists (select idconto from PartitaDoppia P where P.idconto = PP.idconto)"
        sql = sql & vbCrLf & " AND PP.Idmastro between 2 and 3"
        sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        ' The displayed text is the combined name and the stored value is idconto.
        CaricaCB3(DataBItem, sql, "NomeConto", "idconto")

        On Error Resume Next

        DataBItem.Text = CaricaValore("conti", _
                                         "nomeconto + ' ' + contoreport", _
                                         "idconto", _
                                         C_ContoF)
    End Sub

    Private Sub DataBItem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataBItem.Enter

        DataBItem.Text = CaricaValore("conti", _
                                       "nomeconto + ' ' + contoreport", _
                                       "idconto", _
                                       C_ContoF)
        With DataBItem
            ' Selecting all the text lets the user type over the current account right away.
            .Select(0, Len(DataBItem.Text))
        End With
    End Sub

    Private Sub DataBItem_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataBItem.KeyPress
        ' Only the Enter key triggers a refresh, and other keys pass through unchanged.
        If Asc(e.KeyChar) <> 13 Then
            Exit Sub
        End If
        ' Marking the key as handled keeps the Enter character out of the combo box.
        e.Handled = True
        If IsNt(C_ContoF) = True Then
            Exit Sub
        End If

        On Error Resume Next

        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0 : PosDgv1 = DataGrid1.CurrentRow.Index

        RidimensionaDCambi()

    End Sub

    Private Sub CaricaDcSedi()


        ' A missing office is set to 0 before the lookup, so CaricaValore always gets a value.
        Dim BlEsci As Boolean = IsNt(C_Sede)
        If BlEsci = True Then
            C_Sede = 0

        End If

        sql = "SELECT  "
        sql = sql & vbCrLf & " Idsede, "
        sql = sql & vbCrLf & " città "
        sql = sql & vbCrLf & " From elencosedi "
        sql = sql & vbCrLf & " ORDER BY città"

        ' Offices are listed by city, and idsede is the stored value.
        CaricaCB3(DCSede, sql, "città", "idsede")

        DCSede.Text = CaricaValore("elencosedi", _
                                       "città", _
                                       "idsede", _
                                       C_Sede)


    End Sub


    Private Sub CalcolaTotaliDCambi()


        ' Each box is cleared to 0.00 before the real value is written in its place.
        VDiffCambio.Text = FormatNumber(0, 2)
        VDiffCambio.Text = FormatNumber(ValoreDiffcambiP, 2)

        VFdoRischiCambioA.Text = FormatNumber(0, 2)
        VFdoRischiCambioA.Text = FormatNumber(ValoreDifCambiNR, 2)


        VFdoRischiCambioP.Text = FormatNumber(0, 2)
        VFdoRischiCambioP.Text = FormatNumber(ValoreFdoRischiCambioP, 2)

        SCambioP.Text = FormatNumber(0, 2)
        SCambioP.Text = FormatNumber(ValoreCambioP, 2)

        SCambioA.Text = FormatNumber(0, 2)
        SCambioA.Text = FormatNumber(ValoreCambioA, 2)


        Dim Dep1, Dep2 As Decimal
        Dep1 = 0 : Dep2 = 0

        sql = sql & vbCrLf & ", SUM(EuroDepositi - EuroPrelievi) AS Contabilità"
        sql = sql & vbCrLf & ", SUM(EuroDepositiInforeuro - EuroPrelieviInforeuro)  AS Attuale"
        sql = sql & vbCrLf & ", SUM(DiffCambioInforEuro) As Diff1"

        sql = "select "

        ' Both sums are cast to decimal(18,2), so values come back already rounded to two places.
        sql = sql & vbCrLf & " cast(SUM(EuroDepositi - EuroPrelievi)  AS decimal(18, 2)) AS Contabilità,"
        sql = sql & vbCrLf & " cast(SUM(DiffCambioInforEuro)  AS decimal(18, 2)) As Diff1, "
        ' Diff2 is a fixed 0, so Dep2 always ends at 0.
        sql = sql & vbCrLf & " 0 As Diff2  "
        sql = sql & vbCrLf & " from PartitaDoppiaDiffCambi" & NomePc & ""
        ' Only rows whose seleziona flag is set (not zero and not null) are counted.
        sql = sql & vbCrLf & " where not  seleziona =0 and not Seleziona is null"

        If IsNt(DataInizio.Text) = False And IsNt(DataFine.Text) = False Then
            sql = sql & vbCrLf & " and datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(DataFine.Text)
        Else
            ' Without both dates, only transactions after the balance-sheet date are counted.
            sql = sql & vbCrLf & " and (datatransazione > " & StringaData(F_DataBilancio()) & ")"
        End If
        
                      

        If IsNt(C_Sede) = False Then
            sql = sql & vbCrLf & "and idsedecompetenza=  " & C_Sede
        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and idprogettorendiconto=  " & C_Progetto
        End If
        If IsNt(C_Valuta) = False Then
            sql = sql & vbCrLf & " and  PartitaDoppiaDiffCambi" & NomePc & ".idValuta = " & C_Valuta
        End If

        sql = sql & vbCrLf & " AND NOT"
        sql = sql & vbCrLf & "  (PartitaDoppiaDiffCambi" & NomePc & ".idValuta=1001)"


        If IsNt(DataInizio.Text) = False And IsNt(DataFine.Text) = False Then
            sql = sql & vbCrLf & " and (datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(DataFine.Text) & ")"
        End If

        ' Rows on the transfer-out and transfers accounts are left out of the total.
        sql = sql & vbCrLf & " and not (PartitaDoppiaDiffCambi" & NomePc & ".idconto = " & F_ContoInvii() & ")"
        sql = sql & vbCrLf & " and not (PartitaDoppiaDiffCambi" & NomePc & ".idconto = " & F_ContoTransfers() & ")"

        If IsNt(C_Sede) = False Then
            sql = sql & vbCrLf & " and (idsedecompetenza=  " & C_Sede & ")"
        End If
        If IsNt(C_Valuta) = False Then
            sql = sql & vbCrLf & " and (idValuta=  " & C_Valuta & ")"
        End If
        ' The account filter applies only when an account has been chosen in DataBItem.
        If IsNt(C_ContoF) = False Then
            sql = sql & vbCrLf & " and (PartitaDoppiaDiffCambi" & NomePc & ".idconto=  " & C_ContoF & ")"

        End If

        ' From here on, errors go to ErrDccambi.
        On Error GoTo ErrDccambi

        With rrcd1

            ' A SUM query returns a single row. If no rows match, Diff1 is NULL and Dep1 stays 0.
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If IsNt((.Fields("Diff1").Value)) = False Then
                    Dep1 = Dep1 + (.Fields("Diff1").Value)
                End If
                If IsNt((.Fields("Diff2").Value)) = False Then
                    Dep2 = Dep2 + (.Fields("Diff2").Value)
                End If

            End If

            .Close()
        End With


        ' IncludeLeadingDigit is False, so a zero total shows as .00 and 0.5 shows as .50.
        Text4.Text = FormatNumber(Dep1, 2, TriState.False)


        Exit Sub
ErrDccambi:
        ' The failing SQL text is saved through SalvaInTxtComando, and execution resumes at the
        ' statement after the one that failed.
        SalvaInTxtComando(sql)
        Resume Next

    End Sub


End Class
