' Recalculates and saves the amounts on this form, working on text boxes that hold numbers as
' formatted text. BPTotale_busta defaults every input box to zero and reformats the boxes to two
' decimals. It then runs the totals routines, including BPCalcola_irpef, and derives BPNettoBusta
' and BPEmolumentoNetto by subtraction. BPSalvataggio_dettaglio and BPSalvataggioIrpefTemp write
' rows through the shared ADODB recordset rrcd1 and connection cn, so rrcd1 has to be closed
' whenever either of them starts. The combo handlers store the chosen values in PD_ArrIrpef and
' PD_ContoBanca and move focus along RADcRitenuta, RADcBanca, RADataPag.
Imports System.Math

Partial Friend Class I_PD
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Every box is first made numeric so that the later CDbl calls and the implicit
    ''' string-to-Double subtractions cannot throw. Then the boxes are reformatted, the totals
    ''' routines run, and the two net figures are derived from the resulting text.
    ''' </summary>
    Private Sub BPTotale_busta()
        '*** Updates the Emolumento total ***

        Dim valore As Double

        'Per evitare errori in fase di somma, se il campo è vuoto viene
        'inserito 0,00
        If IsNumeric(BPEmolumentolordo.Text) = False Then
            BPEmolumentolordo.Text = "0,00"
        End If
        If IsNumeric(BPInailDipendente.Text) = False Then
            BPInailDipendente.Text = "0,00"
        End If
        If IsNumeric(BPInpsDipendente.Text) = False Then
            BPInpsDipendente.Text = "0,00"
        End If
        ' The three ...Datore boxes are only defaulted in this method; neither net figure below
        ' reads them.
        If IsNumeric(BPInpsDatore.Text) = False Then
            BPInpsDatore.Text = "0,00"
        End If
        If IsNumeric(BPAltriFondiDipendente.Text) = False Then
            BPAltriFondiDipendente.Text = "0,00"
        End If
        If IsNumeric(BPAltriFondiDatore.Text) = False Then
            BPAltriFondiDatore.Text = "0,00"
        End If
        If IsNumeric(BPInailDatore.Text) = False Then
            BPInailDatore.Text = "0,00"
        End If
        If IsNumeric(BPAccontiInB.Text) = False Then
            BPAccontiInB.Text = "0,00"
        End If
        If IsNumeric(BPArrAttuale.Text) = False Then
            BPArrAttuale.Text = "0,00"
        End If
        If IsNumeric(BPArrPrecedente.Text) = False Then
            BPArrPrecedente.Text = "0,00"
        End If
        If IsNumeric(BPAltreTratt.Text) = False Then
            BPAltreTratt.Text = "0,00"
        End If

        ' BPIrpefNetta is cleared before the sum so the eight additions below start from zero
        ' instead of adding onto the previous total.
        BPIrpefNetta.Text = "0,00"
        If IsNumeric(BPImpIrpef7.Text) = False Then BPImpIrpef7.Text = "0,00"
        If IsNumeric(BPImpIrpef6.Text) = False Then BPImpIrpef6.Text = "0,00"
        If IsNumeric(BPImpIrpef5.Text) = False Then BPImpIrpef5.Text = "0,00"
        If IsNumeric(BPImpIrpef4.Text) = False Then BPImpIrpef4.Text = "0,00"
        If IsNumeric(BPImpIrpef3.Text) = False Then BPImpIrpef3.Text = "0,00"
        If IsNumeric(BPImpIrpef2.Text) = False Then BPImpIrpef2.Text = "0,00"
        If IsNumeric(BPImpIrpef1.Text) = False Then BPImpIrpef1.Text = "0,00"
        If IsNumeric(BPImpIrpef0.Text) = False Then BPImpIrpef0.Text = "0,00"


        ' Each line adds one box and rounds the running total to two decimals through
        ' FormatNumber, while the Val(0) and + 0 terms add nothing. Because rounding happens per
        ' step, boxes of 100.004 and 50.004 give 100.00 and then 150.00, where rounding once at
        ' the end would give 150.01.
        BPIrpefNetta.Text = FormatNumber(CDbl(BPIrpefNetta.Text) + CDbl(Val(0)) + (CDbl(BPImpIrpef0.Text) + 0), 2)
        BPIrpefNetta.Text = FormatNumber(CDbl(BPIrpefNetta.Text) + CDbl(Val(0)) + (CDbl(BPImpIrpef1.Text) + 0), 2)
        BPIrpefNetta.Text = FormatNumber(CDbl(BPIrpefNetta.Text) + CDbl(Val(0)) + (CDbl(BPImpIrpef2.Text) + 0), 2)
        BPIrpefNetta.Text = FormatNumber(CDbl(BPIrpefNetta.Text) + CDbl(Val(0)) + (CDbl(BPImpIrpef3.Text) + 0), 2)
        BPIrpefNetta.Text = FormatNumber(CDbl(BPIrpefNetta.Text) + CDbl(Val(0)) + (CDbl(BPImpIrpef4.Text) + 0), 2)
        BPIrpefNetta.Text = FormatNumber(CDbl(BPIrpefNetta.Text) + CDbl(Val(0)) + (CDbl(BPImpIrpef5.Text) + 0), 2)
        BPIrpefNetta.Text = FormatNumber(CDbl(BPIrpefNetta.Text) + CDbl(Val(0)) + (CDbl(BPImpIrpef6.Text) + 0), 2)
        BPIrpefNetta.Text = FormatNumber(CDbl(BPIrpefNetta.Text) + CDbl(Val(0)) + (CDbl(BPImpIrpef7.Text) + 0), 2)


        ' After the defaulting above, each of these tests passes, so every listed box is rewritten
        ' with two decimals and, under FormatNumber's defaults, the culture's digit grouping,
        ' which CDbl and implicit conversion read back.
        If (IsNumeric(BPArrPrecedente.Text)) Then
            BPArrPrecedente.Text = FormatNumber(BPArrPrecedente.Text, 2)
        End If
        If (IsNumeric(BPArrAttuale.Text)) Then
            BPArrAttuale.Text = FormatNumber(BPArrAttuale.Text, 2)
        End If


        If (IsNumeric(BPEmolumentolordo.Text)) Then
            BPEmolumentolordo.Text = FormatNumber(BPEmolumentolordo.Text, 2)
        End If
        If (IsNumeric(BPInpsDipendente.Text)) Then
            BPInpsDipendente.Text = FormatNumber(BPInpsDipendente.Text, 2)
        End If
        If (IsNumeric(BPAltriFondiDipendente.Text)) Then
            BPAltriFondiDipendente.Text = FormatNumber(BPAltriFondiDipendente.Text, 2)
        End If
        If (IsNumeric(BPInailDipendente.Text)) Then
            BPInailDipendente.Text = FormatNumber(BPInailDipendente.Text, 2)
        End If
        If (IsNumeric(BPIrpefNetta.Text)) Then
            BPIrpefNetta.Text = FormatNumber(BPIrpefNetta.Text, 2)
        End If
        If (IsNumeric(BPAccontiInB.Text)) Then
            BPAccontiInB.Text = FormatNumber(BPAccontiInB.Text, 2)
        End If
        If (IsNumeric(BPAltreTratt.Text)) Then
            BPAltreTratt.Text = FormatNumber(BPAltreTratt.Text, 2)
        End If


        ' These run only after all boxes hold formatted numbers. BPCalcola_irpef rebuilds
        ' BPIrpefNetta from the same eight boxes, so the subtraction below uses its result.
        BPCalcola_inps_Totale_1()
        BPCalcola_AltriFondi_Totale_1()
        BPCalcola_Inail_Totale_1()
        BPCalcola_irpef()


        ' With late-bound conversion the two texts are subtracted as Doubles. valore, rounded to
        ' cents, is added to both net figures.
        valore = BPArrAttuale.Text - BPArrPrecedente.Text
        valore = Round(valore, 2)
        ' Worked example: take gross 1000, Inps 92, AltriFondi 0, Inail 0, Irpef 150, AccontiInB
        ' 50, AltreTratt 10, ArrAttuale 0.40 and ArrPrecedente 0.25. Then valore is 0.15, and
        ' BPNettoBusta = 1000 - 92 - 150 - 50 - 10 + 0.15 = 698.15.
        BPNettoBusta.Text = FormatNumber(BPEmolumentolordo.Text - _
                                          BPAltriFondiDipendente.Text - _
                                          BPInpsDipendente.Text - _
                                          BPInailDipendente.Text - _
                                          BPIrpefNetta.Text - _
                                          BPAccontiInB.Text - _
                                          BPAltreTratt.Text + valore, 2)


        ' This uses the same deductions minus BPAccontiInB and BPAltreTratt, so with the figures
        ' above it gives 758.15. When those two boxes are not negative, it is never below
        ' BPNettoBusta.
        BPEmolumentoNetto.Text = FormatNumber(BPEmolumentolordo.Text - _
                                          BPAltriFondiDipendente.Text - _
                                          BPInpsDipendente.Text - _
                                          BPInailDipendente.Text - _
                                          BPIrpefNetta.Text + valore, 2)

    End Sub


    ''' <summary>
    ''' Writes one row of Tabella_Buste through rrcd1, which must be closed on entry, since ADO
    ''' raises an error when Open is called on an open recordset.
    ''' </summary>
    Private Sub BPSalvataggio_dettaglio()
        'Aggiornamento della tabella buste paga
        On Error GoTo errore
        ' When IsNothing.IsNt returns False for BP_idBustaDett, the row with that idautonumber is
        ' opened for editing under a pessimistic lock. Otherwise the table is opened only to
        ' append a new row with AddNew.
        If Not IsNothing.IsNt(BP_idBustaDett) Then
            sql = "Select * FROM " & Tabella_Buste & " where idautonumber=" & BP_idBustaDett
            rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, _
                                ADODB.LockTypeEnum.adLockPessimistic)
            ' If no row has this id, the error goes to the handler, which shows it and abandons
            ' the save.
            rrcd1.MoveFirst()
        Else
            sql = "Select * FROM " & Tabella_Buste
            rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, _
                            ADODB.LockTypeEnum.adLockPessimistic)
            rrcd1.AddNew()
        End If


        rrcd1.Fields("idconto").Value = PD_ContoCp
        rrcd1.Fields("idconto1").Value = Conto_Collegato(PD_ContoCp)
        rrcd1.Fields("idprogetto").Value = PD_ProgR
        ' Only Eurodepositi takes an amount from the form. The other amount fields,
        ' percentualeprogetto and idprogettoadmin get fixed values on every save, overwriting what
        ' an edited row held.
        rrcd1.Fields("percentualeprogetto").Value = 100
        rrcd1.Fields("importodepositi").Value = 0
        rrcd1.Fields("importoprelievi").Value = 0
        rrcd1.Fields("Eurodepositi").Value = BPEurodepositi.Text
        rrcd1.Fields("europrelievi").Value = 0

        rrcd1.Fields("Description").Value = BPDcDescr.Text

        ' Mid keeps at most the first 50 characters, so a longer reference is stored truncated.
        rrcd1.Fields("Ref_Nr").Value = Mid(BPRef_Nr.Text, 1, 50)
        ' NrRes is written only when IsNt returns False for its text, so otherwise an edited row
        ' keeps its old NrRes and a new row leaves it unset.
        If Not IsNothing.IsNt(BPNrRes.Text) Then
            rrcd1.Fields("NrRes").Value = BPNrRes.Text
        End If
        rrcd1.Fields("DataReport").Value = BPDataReport.Text
        rrcd1.Fields("idprogettoadmin").Value = 0
        rrcd1.Update()
        rrcd1.Close()
        ' The row is saved by this point, so errors in the refresh calls below are skipped instead
        ' of reaching the handler, which would cancel and close again.
        On Error Resume Next
        ' The id is reset after every successful save, so it has to be set again before a later
        ' call can edit that same row.
        BP_idBustaDett = 0

        ' The grid resize and BPSt_TotaleEmolumento run only on the success path, after Update and
        ' Close.
        I_PD_Adj.BTRidimensiona(BPDataGrid1)

        BPSt_TotaleEmolumento()


        Exit Sub

' The handler shows the message, discards any pending change and closes the recordset without
' saving.
errore:

        MsgBox(Err.Description)
        ' Resume clears the error state before cleanup. Under On Error Resume Next, CancelUpdate
        ' and Close fail silently when there is no pending edit or the recordset never opened.
        Resume annulla
annulla:
        On Error Resume Next
        rrcd1.CancelUpdate()
        rrcd1.Close()

    End Sub


    ''' <summary>
    ''' Stores box BPImpIrpef&lt;i&gt; as the row with idautonumber i + 1 in the table named
    ''' BustePagaIrpef followed by NomePc, so index 0 maps to row 1. The row is created when the
    ''' query returns none.
    ''' </summary>
    Private Sub BPSalvataggioIrpefTemp(ByRef i As Short)

        Dim _rrcd1 As ADODB.Recordset

        On Error GoTo errore


        sql = "select * FROM BustePagaIrpef" & NomePc & " where idautonumber = " & i + 1

        ' _rrcd1 refers to the same Recordset object as rrcd1, so rrcd1 must be closed when this
        ' runs.
        _rrcd1 = rrcd1
        _rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, _
                ADODB.LockTypeEnum.adLockPessimistic)

        If _rrcd1.EOF Then
            _rrcd1.AddNew()
        End If

        ' Both amounts are zeroed first, so an index outside 0 to 7 still saves a row with zero
        ' amounts and leaves idconto as it was.
        _rrcd1.Fields("ImportoAvere").Value = 0
        _rrcd1.Fields("ImportoDare").Value = 0


        ' The eight cases differ only in the account PD_IPDC_Irpef<i> and the box read. A positive
        ' amount goes to ImportoAvere; zero or a negative amount goes to ImportoDare with its sign
        ' flipped. For example, 45.50 gives Avere 45.50 and Dare 0, -30 gives Dare 30 and Avere 0,
        ' and 0 gives both 0.
        Select Case i
            Case 0

                _rrcd1.Fields("idconto").Value = PD_IPDC_Irpef0

                'Calcolo Irpef netta
                Select Case CDbl(BPImpIrpef0.Text) + CDbl(Val(0))
                    Case Is > 0
                        _rrcd1.Fields("ImportoDare").Value = 0
                        _rrcd1.Fields("ImportoAvere").Value = BPImpIrpef0.Text
                    Case Else
                        _rrcd1.Fields("ImportoDare").Value = CDbl(BPImpIrpef0.Text) * (-1)
                        _rrcd1.Fields("ImportoAvere").Value = 0
                End Select

            Case 1

                _rrcd1.Fields("idconto").Value = PD_IPDC_Irpef1

                'Calcolo Irpef netta
                Select Case CDbl(BPImpIrpef1.Text) + CDbl(Val(0))
                    Case Is > 0
                        _rrcd1.Fields("ImportoDare").Value = 0
                        _rrcd1.Fields("ImportoAvere").Value = BPImpIrpef1.Text
                    Case Else
                        _rrcd1.Fields("ImportoDare").Value = CDbl(BPImpIrpef1.Text) * (-1)
                        _rrcd1.Fields("ImportoAvere").Value = 0
                End Select

            Case 2

                _rrcd1.Fields("idconto").Value = PD_IPDC_Irpef2

                'Calcolo Irpef netta
                Select Case CDbl(BPImpIrpef2.Text) + CDbl(Val(0))
                    Case Is > 0
                        _rrcd1.Fields("ImportoDare").Value = 0
                        _rrcd1.Fields("ImportoAvere").Value = BPImpIrpef2.Text
                    Case Else
                        _rrcd1.Fields("ImportoDare").Value = CDbl(BPImpIrpef2.Text) * (-1)
                        _rrcd1.Fields("ImportoAvere").Value = 0
                End Select

            Case 3

                _rrcd1.Fields("idconto").Value = PD_IPDC_Irpef3

                'Calcolo Irpef netta
                Select Case CDbl(BPImpIrpef3.Text) + CDbl(Val(0))
                    Case Is > 0
                        _rrcd1.Fields("ImportoDare").Value = 0
                        _rrcd1.Fields("ImportoAvere").Value = BPImpIrpef3.Text
                    Case Else
                        _rrcd1.Fields("ImportoDare").Value = CDbl(BPImpIrpef3.Text) * (-1)
                        _rrcd1.Fields("ImportoAvere").Value = 0
                End Select

            Case 4

                _rrcd1.Fields("idconto").Value = PD_IPDC_Irpef4

                'Calcolo Irpef netta
                Select Case CDbl(BPImpIrpef4.Text) + CDbl(Val(0))
                    Case Is > 0
                        _rrcd1.Fields("ImportoDare").Value = 0
                        _rrcd1.Fields("ImportoAvere").Value = BPImpIrpef4.Text
                    Case Else
                        _rrcd1.Fields("ImportoDare").Value = CDbl(BPImpIrpef4.Text) * (-1)
                        _rrcd1.Fields("ImportoAvere").Value = 0
                End Select
            Case 5

                _rrcd1.Fields("idconto").Value = PD_IPDC_Irpef5

                'Calcolo Irpef netta
                Select Case CDbl(BPImpIrpef5.Text) + CDbl(Val(0))
                    Case Is > 0
                        _rrcd1.Fields("ImportoDare").Value = 0
                        _rrcd1.Fields("ImportoAvere").Value = BPImpIrpef5.Text
                    Case Else
                        _rrcd1.Fields("ImportoDare").Value = CDbl(BPImpIrpef5.Text) * (-1)
                        _rrcd1.Fields("ImportoAvere").Value = 0
                End Select
            Case 6

                _rrcd1.Fields("idconto").Value = PD_IPDC_Irpef6

                'Calcolo Irpef netta
                Select Case CDbl(BPImpIrpef6.Text) + CDbl(Val(0))
                    Case Is > 0
                        _rrcd1.Fields("ImportoDare").Value = 0
                        _rrcd1.Fields("ImportoAvere").Value = BPImpIrpef6.Text
                    Case Else
                        _rrcd1.Fields("ImportoDare").Value = CDbl(BPImpIrpef6.Text) * (-1)
                        _rrcd1.Fields("ImportoAvere").Value = 0
                End Select
            Case 7

                _rrcd1.Fields("idconto").Value = PD_IPDC_Irpef7

                'Calcolo Irpef netta
                Select Case CDbl(BPImpIrpef7.Text) + CDbl(Val(0))
                    Case Is > 0
                        _rrcd1.Fields("ImportoDare").Value = 0
                        _rrcd1.Fields("ImportoAvere").Value = BPImpIrpef7.Text
                    Case Else
                        _rrcd1.Fields("ImportoDare").Value = CDbl(BPImpIrpef7.Text) * (-1)
                        _rrcd1.Fields("ImportoAvere").Value = 0
                End Select
        End Select
        ' Any error is reported through the handler, and the row is then not saved.
        _rrcd1.Update()
        ' The handler stays active for Close, so a Close failure still leads to the cleanup path.
        On Error GoTo errore
        _rrcd1.Close()
        _rrcd1 = Nothing
        Exit Sub
errore:

        MsgBox(Err.Description)
        Resume annulla
annulla:
        ' Cleanup ignores errors, because after a failed Open there is no edit to cancel and
        ' nothing to close.
        On Error Resume Next
        _rrcd1.CancelUpdate()
        _rrcd1.Close()
        _rrcd1 = Nothing

    End Sub

    ''' <summary>
    ''' Delegates entirely to I_PD_Adj.BPCaricaContiRif and touches no control here.
    ''' </summary>
    Private Sub BPCaricaContiBuste()
        I_PD_Adj.BPCaricaContiRif()
    End Sub


    ''' <summary>
    ''' Sums the eight boxes with the same per-step rounding as BPTotale_busta. Only boxes for which
    ''' IsNt returns True are defaulted to 0,00; any other text goes straight to CDbl and must
    ''' already be numeric, which BPTotale_busta ensures before calling this.
    ''' </summary>
    Private Sub BPCalcola_irpef()
        BPIrpefNetta.Text = "0,00"
        If IsNothing.IsNt(BPImpIrpef7.Text) = True Then BPImpIrpef7.Text = "0,00"
        If IsNothing.IsNt(BPImpIrpef6.Text) = True Then BPImpIrpef6.Text = "0,00"
        If IsNothing.IsNt(BPImpIrpef5.Text) = True Then BPImpIrpef5.Text = "0,00"
        If IsNothing.IsNt(BPImpIrpef4.Text) = True Then BPImpIrpef4.Text = "0,00"
        If IsNothing.IsNt(BPImpIrpef3.Text) = True Then BPImpIrpef3.Text = "0,00"
        If IsNothing.IsNt(BPImpIrpef2.Text) = True Then BPImpIrpef2.Text = "0,00"
        If IsNothing.IsNt(BPImpIrpef1.Text) = True Then BPImpIrpef1.Text = "0,00"
        If IsNothing.IsNt(BPImpIrpef0.Text) = True Then BPImpIrpef0.Text = "0,00"

        BPIrpefNetta.Text = FormatNumber(CDbl(BPIrpefNetta.Text) + CDbl(Val(0)) + (CDbl(BPImpIrpef0.Text) + 0), 2)
        BPIrpefNetta.Text = FormatNumber(CDbl(BPIrpefNetta.Text) + CDbl(Val(0)) + (CDbl(BPImpIrpef1.Text) + 0), 2)
        BPIrpefNetta.Text = FormatNumber(CDbl(BPIrpefNetta.Text) + CDbl(Val(0)) + (CDbl(BPImpIrpef2.Text) + 0), 2)
        BPIrpefNetta.Text = FormatNumber(CDbl(BPIrpefNetta.Text) + CDbl(Val(0)) + (CDbl(BPImpIrpef3.Text) + 0), 2)
        BPIrpefNetta.Text = FormatNumber(CDbl(BPIrpefNetta.Text) + CDbl(Val(0)) + (CDbl(BPImpIrpef4.Text) + 0), 2)
        BPIrpefNetta.Text = FormatNumber(CDbl(BPIrpefNetta.Text) + CDbl(Val(0)) + (CDbl(BPImpIrpef5.Text) + 0), 2)
        BPIrpefNetta.Text = FormatNumber(CDbl(BPIrpefNetta.Text) + CDbl(Val(0)) + (CDbl(BPImpIrpef6.Text) + 0), 2)
        BPIrpefNetta.Text = FormatNumber(CDbl(BPIrpefNetta.Text) + CDbl(Val(0)) + (CDbl(BPImpIrpef7.Text) + 0), 2)

    End Sub

    ''' <summary>
    ''' Selecting the whole text on entry lets typing replace the current entry.
    ''' </summary>
    Private Sub RADcRitenuta_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RADcRitenuta.Enter
        With RADcRitenuta
            RADcRitenuta.Select(0, Len(RADcRitenuta.Text))
        End With
    End Sub
    ''' <summary>
    ''' A commit with no selected value is ignored. Otherwise PD_ArrIrpef is set before
    ''' RASalvaIrpefTemp runs, and the box shows the item's display text rather than its value.
    ''' </summary>
    Private Sub RADcRitenuta_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles RADcRitenuta.SelectionChangeCommitted
        If RADcRitenuta.SelectedValue Is Nothing Then Exit Sub
        PD_ArrIrpef = RADcRitenuta.SelectedValue
        RADcRitenuta.Text = RADcRitenuta.GetItemText(RADcRitenuta.SelectedItem)
        RASalvaIrpefTemp()
        RADcBanca.Focus()
    End Sub

    Private Sub RADcRitenuta_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles RADcRitenuta.KeyPress
        ' Enter (13) and Tab (9) are marked handled so the combo does not process them itself.
        ' Focus moves on only when IsNt returns False for PD_ArrIrpef; otherwise the user stays on
        ' this box.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If Not IsNothing.IsNt(PD_ArrIrpef) Then
                RASalvaIrpefTemp()
                RADcBanca.Focus()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same select-all on entry as RADcRitenuta.
    ''' </summary>
    Private Sub RaDcBanca_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RADcBanca.Enter
        With RADcBanca
            RADcBanca.Select(0, Len(RADcBanca.Text))
        End With
    End Sub

    ''' <summary>
    ''' When IsNt returns True for the new PD_ContoBanca, focus stays on the bank combo. Any other
    ''' value advances to RADataPag.
    ''' </summary>
    Private Sub RaDcBanca_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles RADcBanca.SelectionChangeCommitted
        If RADcBanca.SelectedValue Is Nothing Then Exit Sub
        PD_ContoBanca = RADcBanca.SelectedValue
        RADcBanca.Text = RADcBanca.GetItemText(RADcBanca.SelectedItem)
        If IsNothing.IsNt(PD_ContoBanca) Then
            RADcBanca.Focus()
        Else
            RADataPag.Focus()
        End If
    End Sub

End Class
