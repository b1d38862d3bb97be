' Clears shared RAL payment state, and validates then records a BPL pay entry. RALAzzera zeroes
' the shared PD_ values and resets three totals to "0,00". BPLRegistra runs its checks in order,
' sets BPLErrore_Dati and stops at the first failure. Once every check passes, it loads the
' expense and D accounts from PD_Contatto, then runs BPLRegistraStipendi before
' BPLAggiornaTabelleBuste.
Partial Module I_PD_Contab
    Public Sub RALAzzera()
        PD_Val = 0
        PD_ContoSpese = 0
        PD_ContoBanca = 0
        PD_Contatto = 0
        PD_ContoD = 0
        PD_ArrIrpef = 0
        I_PD.RALPagamento.Text = "0,00"
        I_PD.RALTotaleRit.Text = "0,00"
        I_PD.RALTotCPartite.Text = "0,00"
        ' RALNrPn is displayed before the next line clears it, so these two lines must stay in
        ' this order.
        I_PD.RALNrmov.Text = RALNrPn
        RALNrPn = 0
    End Sub

    Public Sub BPLRegistra()
        Dim Scritto As Boolean

        BPLErrore_Dati = False
        Errore = False

        ' Only the exact texts "Debito" and "Credito" pass.
        If I_PD.BPLCombo1.Text = "Debito" Or I_PD.BPLCombo1.Text = "Credito" Then
        Else
            MsgBox(S_DebitoCredito())
            BPLErrore_Dati = True
            Exit Sub
        End If

        ' An advance amount with no PD_ContoCp fails without any message.
        If IsNt(I_PD.BPLAcconti.Text) = False And IsNt(PD_ContoCp) = True Then
            BPLErrore_Dati = True
            Exit Sub
        End If

        ' A bad date sets the flag without exiting; the Else skips the rest.
        If IsDate(I_PD.BPLDatabusta.Text) = False Then
            MsgBox(S_WrongDate())
            I_PD.BPLDatabusta.Focus()
            BPLErrore_Dati = True
        Else
            If IsNt(PD_Contatto) = True Or IsNt(PD_SedeCom) = True Or IsNt(PD_Val) = True Then
                BPLErrore_Dati = True
                Exit Sub
            End If

            If IsNt(PD_CIrpef) = True And IsNt(I_PD.BPLIrpefLorda.Text) = False Then
                BPLErrore_Dati = True
                Exit Sub
            Else
                If IsNt(PD_Contatto) = False Then
                    Variabile_passaggio = PD_Contatto
                    PD_ContoSpese = IdContoRiLeggi(Variabile_passaggio)
                    PD_ContoD = IdContoRiLeggi_1(Variabile_passaggio)
                Else
                    GoTo erroreconto
                End If
                If IsNt(PD_ProgR) = False Then
                    BPLRegistraStipendi()
                    BPLAggiornaTabelleBuste()
                Else
' Both this Else and the GoTo arrive here and show the same message.
erroreconto:        MsgBox(S_NonCompleto())
                    BPLErrore_Dati = True
                End If

            End If
        End If
    End Sub

End Module
