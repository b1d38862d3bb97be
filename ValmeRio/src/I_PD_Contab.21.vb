' Resets the transfer entry on the I_PD form to a blank state by emptying its text boxes, writing
' zero amounts with a comma decimal separator, and zeroing the ids held in I_PD_Variabili and
' VariabiliComuni.
Imports System.Data.OleDb

Partial Module I_PD_Contab
    Public Sub TRPAzzeraI_Pd()
        'Azzera tutte le variabili
        I_PD_Variabili.TRPC_ContoTransfers = 0

        I_PD.TRPDcProgetto.Text = ""
        I_PD.TRPDCBanca1.Text = ""
        I_PD.TRPDcSpese.Text = ""

        I_PD.TRPDcSpese.Text = ""
        I_PD.TRPDCBanca1.Text = ""
        I_PD.TRPComboSede.Text = ""
        I_PD.TRPDCValute.Text = ""

        I_PD.TRPNumReg.Text = ""
        I_PD.TRPGrossTransferred.Text = "0,00"

        ' The exchange rate is reset with four decimals, while the amounts use two.
        I_PD.TRPExcRate.Text = "0,0000"

        I_PD.TRPAmountInCurr.Text = "0,00"

        I_PD.TRPNetTransferred.Text = "0,00"

        I_PD.TRPTransfercharges.Text = "0,00"

        I_PD.TRPTransfersChargeVal.Text = "0,00"

        I_PD.TRPTransfercharges.Text = "0,00"
        ' Sede_Passaggio sits in VariabiliComuni, so this reset is visible beyond this form.
        VariabiliComuni.Sede_Passaggio = 0
        I_PD_Variabili.PD_Val = 0
        I_PD_Variabili.PD_ContoBanca = 0
        I_PD_Variabili.PD_ContoSpese = 0
        I_PD_Variabili.PD_Contatto = 0
        I_PD.TRPDcContatto.Text = ""
        I_PD.DCCPartner.Text = ""
    End Sub
End Module
