' Fills the text of controls on the I_PD_Fondi form for two tab pages. Each text comes from
' CaricaValore, given a table, a display expression, a key column and an id held in shared module
' variables such as PD_ContoBanca or PD_SedeCom. ViewFTabPage23 first stores account ids in
' TCOMC_ContoTransfers, TCOMC_contoTransitorio and PD_ContoCompensazioni, then uses them. Both
' routines finish by showing F_lastPn in LastNrPn.
Imports System.Drawing.Printing
Imports Microsoft.VisualBasic.CompilerServices

Partial Module I_PD_Adj

    Public Sub ViewFTabPage23()
        ' With On Error Resume Next, a failing lookup skips only its own assignment, so that
        ' control keeps its earlier text and the remaining controls still load.
        On Error Resume Next

        TCOMC_ContoTransfers = F_ContoTransfers()
        ' This must run before the TCOMCombo7 line, which reads this id.
        TCOMC_contoTransitorio = F_ContoCompensazioni()

        I_PD_Fondi.TCOMCombo7.Text = CaricaValore("conti", "Nomeconto", "idconto", TCOMC_contoTransitorio)
        I_PD_Fondi.TCOMCombo4.Text = CaricaValore("Conti", "NomeConto + ' ' +  contoreport", "idconto", TCOMC_ContoTransfers)
        ' This receives a second result of F_ContoCompensazioni, the same function that set
        ' TCOMC_contoTransitorio.
        PD_ContoCompensazioni = F_ContoCompensazioni()
        'strutture analitiche
        I_PD_Fondi.TCOMDcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
        I_PD_Fondi.TCOMDcSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
        I_PD_Fondi.TCOMDcSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
        I_PD_Fondi.TCOMDcSede1.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeComDiv)
        I_PD_Fondi.TCOMDcSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmmDiv)
        I_PD_Fondi.TCOMDcValute2.Text = CaricaValore("valute", "descrizione", "id", PD_ValCr)
        I_PD_Fondi.TCOMDcProgetto1.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgRDiv)
        I_PD_Fondi.TCOMDcBanca2.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoBancaC)
        I_PD_Fondi.TCOMDcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", PD_ContoSpeseC)
        I_PD_Fondi.TCOMDCBanca1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoBanca)
        I_PD_Fondi.TCOMDcValute1.Text = CaricaValore("valute", "descrizione", "id", PD_Val)

        'carica lastnrpn
        I_PD_Fondi.LastNrPn.Text = F_lastPn()
        ' Refresh repaints the control at once instead of waiting for the next paint.
        I_PD_Fondi.LastNrPn.Refresh()
    End Sub

    Public Sub ViewFTabPage25()
        On Error Resume Next

        'verifica esistenza conto invii traloco

        If IsNt(F_ContoInviiTraloco()) Then
            MsgBox(S_WarnAccMissing)
            Exit Sub
        End If

        ' TLHQFrame4 and TLHQFrame5 are disabled on every entry that passes the check, and this
        ' routine never re-enables them.
        I_PD_Fondi.TLHQFrame4.Enabled = False
        I_PD_Fondi.TLHQFrame5.Enabled = False

        ' F_ContoInviiTraloco is called again here rather than reusing the result from the check.
        I_PD_Fondi.TLHQDcTransfer.Text = CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", F_ContoInviiTraloco())
        I_PD_Fondi.TLHQDCBanca1.Text = CaricaValore("conti", "NomeConto + ' ' +contoreport", "idconto", PD_ContoBanca)
        I_PD_Fondi.TLHQDcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
        I_PD_Fondi.TLHQDcSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
        I_PD_Fondi.TLHQDcSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
        I_PD_Fondi.TLHQDcSpese.Text = CaricaValore("conti", "NomeConto + ' ' +contoreport", "idconto", PD_ContoSpese)

        'carica lastnrpn
        I_PD_Fondi.LastNrPn.Text = F_lastPn()
        I_PD_Fondi.LastNrPn.Refresh()
    End Sub

End Module
