' Part of the I_PD form that drives the TRP controls. It reads an exchange rate for a date and
' currency, fills the bank, partner, expense and contact combo boxes from the conti and contatti
' tables, and moves focus from combo to combo as values are chosen. Selection handlers store the
' chosen ids in shared variables (PD_ContoSpese, TRPC_ContoTransfers, PD_Contatto, N_Badge), and
' later lookups read them back to show each combo's text. Each query is built in the shared sql
' string right before CaricaCB loads it. Focus usually runs from the expense combo to the partner
' or contact combo and then to TRPCommand1. Some buttons check AB_Inserisci, then open another
' form with LoadForm and hide this one.
Imports System.Resources
Imports ADODB
Partial Friend Class I_PD
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the Tasso value of the first matching rate row, rounded to 4 decimals (1.23456
    ''' becomes 1.2346). It returns 0 when the date is invalid, the currency text is empty, no row
    ''' matches or the rate is null.
    ''' </summary>
    Private Function TRPCambioInv() As Decimal
        Dim rn1 As Decimal

        TRPCambioInv = 0
        ' These early exits return 0 before any query is opened.
        If Microsoft.VisualBasic.IsDate(TRPIddate.Text) = False Then Exit Function
        If IsNothing.IsNt(TRPDCValute.Text) Then Exit Function

        sql = "select * from   "
        If ValutaIdeale.F_UsaUic Then
            sql = sql & vbCrLf & " CambiUIC  "
        Else
            sql = sql & vbCrLf & " CambiInfoEuro  "
        End If
        sql = sql & vbCrLf & " where ("
        ' Both ends are inclusive, so a date equal to inizio or fine still matches.
        sql = sql & vbCrLf & " (inizio <=" & StringaData(TRPIddate.Text) & ")"
        sql = sql & vbCrLf & " and  "
        sql = sql & vbCrLf & " (fine >=" & StringaData(TRPIddate.Text) & ")"
        sql = sql & vbCrLf & ")  "
        ' Single quotes are doubled so the currency text cannot close the literal. The % on both
        ' sides makes this a substring match: "EUR" matches any isoValuta that contains EUR.
        sql = sql & vbCrLf & "AND ( isoValuta like  '%" & Replace(TRPDCValute.Text, "'", "''") & "%' )"
        ' rrcd30 is a shared recordset. It is opened here and must be closed at the end of the
        ' function before another caller opens it again.
        rrcd30.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' From here on, errors are skipped. A failed field read leaves rn1 at its initial value,
        ' and Close still runs.
        On Error Resume Next

        ' An empty result set gives 0.
        If rrcd30.EOF Or rrcd30.BOF Then
            TRPCambioInv = 0
        Else
            If IsNothing.IsNt(rrcd30.Fields("Tasso").Value) = False Then
                rn1 = rrcd30.Fields("Tasso").Value
            End If
            If IsNothing.IsNt(rn1) Then
                TRPCambioInv = 0
            Else
                TRPCambioInv = Math.Round(rn1, 4)
            End If
        End If
        rrcd30.Close()
    End Function



    Private Sub TRPCarica_Conti()
        ' Sets the shared ApriDbSede.stringa filter, which leaves out report codes ending in ".0"
        ' or ".00".
        ApriDbSede.stringa = " and not (ContoReport like '%.0')  and not (ContoReport like '%.00')"
        sql = "select "
        sql = sql & vbCrLf & " conti.IdConto, "
        sql = sql & vbCrLf & " NomeConto + ' ' +  contoreport as NomeConto,"
        sql = sql & vbCrLf & " conti.IdProgetto,"
        sql = sql & vbCrLf & " conti.IdGruppoCoge,"
        sql = sql & vbCrLf & " conti.IDTipoConto, "
        sql = sql & vbCrLf & " conti.idmastro,  "
        sql = sql & vbCrLf & " gruppicoge.budgetitem, "
        sql = sql & vbCrLf & " conti.idchiave "
        sql = sql & vbCrLf & " from conti "
        sql = sql & vbCrLf & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
        sql = sql & vbCrLf & " where "
        sql = sql & StringaIdGruppoCogeBanca("Conti")
        sql = sql & vbCrLf & " and not contoreport like '%.0'"
        sql = sql & vbCrLf & " ORDER BY  NomeConto + ' ' +  contoreport "
        sql = StringaBancaHq(1)
        ' The combo shows NomeConto and keeps idconto as its value.
        CaricaCB(TRPDCBanca1, sql, "NomeConto", "idconto")

        ' Errors are ignored for the rest of the Sub, so a failed lookup leaves that combo's text
        ' unchanged.
        On Error Resume Next
        ' Shows the bank account already held in PD_ContoBanca again after the list is reloaded.
        If IsNothing.IsNt(PD_ContoBanca) = False Then
            TRPDCBanca1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoBanca)
        End If

        ' When F_ContoPartners returns an id, the partner list holds only that account. Otherwise
        ' the list comes from StringaContoPartners(1).
        Dim idconto As Double = F_ContoPartners()
        If IsNothing.IsNt(idconto) = False Then
            sql = "select "
            sql = sql & vbCrLf & " IdConto "
            sql = sql & vbCrLf & ", NomeConto + ' ' +  contoreport as NomeConto"
            sql = sql & vbCrLf & " from conti "
            sql = sql & vbCrLf & " WHERE  "
            sql = sql & vbCrLf & " IdConto =" & F_ContoPartners()
            sql = sql & vbCrLf & " ORDER BY  NomeConto + ' ' +  contoreport "
        Else
            sql = StringaContoPartners(1)
        End If
        CaricaCB(DCCPartner, sql, "NomeConto", "idconto")
        On Error Resume Next
        ' Restores the partner text from TRPC_ContoTransfers.
        If IsNothing.IsNt(TRPC_ContoTransfers) = False Then
            DCCPartner.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", TRPC_ContoTransfers)
        End If

    End Sub




    ''' <summary>
    ''' Stores the chosen expense account. The partner combo is enabled and focus moves to the
    ''' contact combo only when an account is actually set.
    ''' </summary>
    Private Sub TRPPDCSpese_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TRPDcSpese.SelectionChangeCommitted
        If TRPDcSpese.SelectedValue Is Nothing Then Return

        PD_ContoSpese = TRPDcSpese.SelectedValue
        ' GetItemText uses the display member, so the text matches the list entry.
        TRPDcSpese.Text = TRPDcSpese.GetItemText(TRPDcSpese.SelectedItem)

        If IsNothing.IsNt(PD_ContoSpese) = False Then
            DCCPartner.Enabled = True
            TRPDcContatto.Focus()
        End If
    End Sub


    Private Sub TRPPDCSpese_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TRPDcSpese.KeyPress
        ' Character 13 is Enter and 9 is Tab.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            ' The key is consumed only when an expense account is set. Focusing DCCPartner first
            ' runs its Enter handler, which reloads the partner list and sets a default partner,
            ' and then TRPCommand1 takes focus.
            If IsNothing.IsNt(PD_ContoSpese) = False Then
                e.Handled = True
                DCCPartner.Focus()
                TRPCommand1.Focus()
            End If
            Return
        End If
    End Sub


    Private Sub TRPPDCSpese_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles TRPDcSpese.KeyUp
        ' An empty expense id is set to 0 before any shortcut runs.
        If IsNothing.IsNt(PD_ContoSpese) Then
            PD_ContoSpese = 0
        End If

        ' Shift+F lists the accounts of project PD_ProgR. Shift+R reloads the bank and partner
        ' lists. Shift+B lists the project's accounts with the code first.
        If eventArgs.Shift And eventArgs.KeyCode = System.Windows.Forms.Keys.F Then
            ApriDbSede.stringa = " and not (ContoReport like '%.0')  and not (ContoReport like '%.00')"

            sql = "select "
            sql = sql & vbCrLf & " IdConto, "
            sql = sql & vbCrLf & " NomeConto + ' ' +  contoreport as NomeConto,"
            sql = sql & vbCrLf & " IdProgetto,"
            sql = sql & vbCrLf & " IdGruppoCoge,"
            sql = sql & vbCrLf & " conti.IDTipoConto, "
            sql = sql & vbCrLf & " conti.idmastro,  "
            sql = sql & vbCrLf & " gruppicoge.budgetitem"
            sql = sql & vbCrLf & " from conti "
            sql = sql & vbCrLf & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
            ' Without a project there is no WHERE clause, so every account is listed. The filter
            ' text goes inside the parentheses, for example "(conti.idprogetto = 7 and not
            ' (ContoReport like '%.0') ...)".
            If IsNothing.IsNt(PD_ProgR) = False Then
                sql = sql & vbCrLf & " WHERE "
                sql = sql & vbCrLf & " (conti.idprogetto = " & PD_ProgR & ApriDbSede.stringa & ")"
            End If
            sql = sql & vbCrLf & " ORDER BY  NomeConto + ' ' +  contoreport "

            CaricaCB(TRPDcSpese, sql, "NomeConto", "idconto")
            ' Errors are skipped from here to the end of the Sub.
            On Error Resume Next
            If IsNothing.IsNt(PD_ContoSpese) = False Then
                TRPDcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", PD_ContoSpese)
            End If
        End If

        If eventArgs.Shift And eventArgs.KeyCode = System.Windows.Forms.Keys.R Then
            TRPCarica_Conti()
            ' After the reload, the expense text is read again from PD_ContoSpese.
            TRPDcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", PD_ContoSpese)
        End If

        If eventArgs.Shift And eventArgs.KeyCode = System.Windows.Forms.Keys.B Then
            If IsNothing.IsNt(PD_ProgR) = False Then
                sql = "select "
                sql = sql & vbCrLf & " IdConto, "
                ' The code comes first here, matching the column order used for the restored text
                ' below.
                sql = sql & vbCrLf & " contoreport + ' ' + NomeConto  as NomeConto,"
                sql = sql & vbCrLf & " IdProgetto,"
                sql = sql & vbCrLf & " IdGruppoCoge,"
                sql = sql & vbCrLf & " conti.IDTipoConto, "
                sql = sql & vbCrLf & " conti.idmastro,  "
                sql = sql & vbCrLf & " gruppicoge.budgetitem"
                sql = sql & vbCrLf & " from conti "
                sql = sql & vbCrLf & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
                sql = sql & vbCrLf & " WHERE  "
                sql = sql & vbCrLf & " conti.idprogetto = " & PD_ProgR
                sql = sql & vbCrLf & " and not conti.contoreport like '%.0'"
                ' Accounts with idmastro 5 are also left out of this list.
                sql = sql & vbCrLf & " and  not conti.idmastro=5"
                sql = sql & vbCrLf & " ORDER BY  contoreport + ' ' + NomeConto   "

                CaricaCB(TRPDcSpese, sql, "NomeConto", "idconto")
                On Error Resume Next
            End If
            ' This runs even without a project, so the text is restored even though the list was
            ' not reloaded.
            If IsNothing.IsNt(PD_ContoSpese) = False Then
                TRPDcSpese.Text = CaricaValore("conti", "ContoReport + ' ' + nomeconto", "idconto", PD_ContoSpese)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores the chosen partner account. If F_UsaContatto is false for it, the contact step is
    ''' skipped and TRPCommand1 is enabled and focused.
    ''' </summary>
    Private Sub Dccpartner_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCCPartner.SelectionChangeCommitted
        If DCCPartner.SelectedValue Is Nothing Then Return

        TRPC_ContoTransfers = DCCPartner.SelectedValue

        DCCPartner.Text = DCCPartner.GetItemText(DCCPartner.SelectedItem)
        If ValutaIdeale.F_UsaContatto(TRPC_ContoTransfers) = False Then
            TRPCommand1.Enabled = True
            TRPCommand1.Focus()
        Else
            TRPDcContatto.Focus()
        End If

    End Sub


    ''' <summary>
    ''' The partner list is reloaded each time the combo gets focus. If no partner is set yet,
    ''' F_ContoPartners() becomes the default.
    ''' </summary>
    Private Sub Dccpartner_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCCPartner.Enter
        If IsNothing.IsNt(F_ContoPartners()) = False Then
            sql = "select "
            sql = sql & vbCrLf & " IdConto "
            sql = sql & vbCrLf & ", NomeConto + ' ' +  contoreport as NomeConto"
            sql = sql & vbCrLf & " from conti "
            sql = sql & vbCrLf & " WHERE  "
            sql = sql & vbCrLf & " IdConto =" & F_ContoPartners()
            sql = sql & vbCrLf & " ORDER BY  NomeConto + ' ' +  contoreport "
        Else
            sql = StringaContoPartners(1)
        End If


        CaricaCB(DCCPartner, sql, "NomeConto", "idconto")

        If IsNothing.IsNt(TRPC_ContoTransfers) Then
            TRPC_ContoTransfers = F_ContoPartners()
            DCCPartner.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", TRPC_ContoTransfers)
        End If

        With DCCPartner
            ' Selects the whole text so typing replaces it.
            .Select(0, Len(.Text))
        End With
    End Sub


    ''' <summary>
    ''' Enter or Tab follows the same routing as a selection, using the partner id already stored.
    ''' </summary>
    Private Sub Dccpartner_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCCPartner.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If ValutaIdeale.F_UsaContatto(TRPC_ContoTransfers) = False Then
                TRPCommand1.Enabled = True
                TRPCommand1.Focus()
            Else
                TRPDcContatto.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' F8 filters the partner list by the typed text, matching the name or the code. F9 restores
    ''' the default list. Errors are ignored throughout.
    ''' </summary>
    Private Sub DCCPartner_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DCCPartner.KeyUp
        On Error Resume Next
        Dim idconto As Double = F_ContoPartners()
        If e.KeyCode = System.Windows.Forms.Keys.F8 And e.Shift = False Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdConto "
            sql = sql & vbCrLf & ", NomeConto + ' ' +  contoreport as NomeConto"
            sql = sql & vbCrLf & " from conti "
            sql = sql & vbCrLf & " where "
            ' The typed text goes through Controlla_Likestringa before it is placed inside the
            ' LIKE pattern.
            sql = sql & vbCrLf & " Nomeconto like '%" & Controlla_Likestringa(DCCPartner.Text) & "%' "
            sql = sql & vbCrLf & " or ContoReport like '%" & Controlla_Likestringa(DCCPartner.Text) & "%' "
            sql = sql & vbCrLf & " ORDER BY  NomeConto + ' ' +  contoreport "


            CaricaCB(DCCPartner, sql, "NomeConto", "idconto")
            If IsNothing.IsNt(TRPC_ContoTransfers) = False Then
                DCCPartner.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", TRPC_ContoTransfers)
            End If
        End If
        If e.KeyCode = System.Windows.Forms.Keys.F9 And e.Shift = False Then
            If IsNothing.IsNt(idconto) = False Then
                sql = "select "
                sql = sql & vbCrLf & " IdConto "
                sql = sql & vbCrLf & ", NomeConto + ' ' +  contoreport as NomeConto"
                sql = sql & vbCrLf & " from conti "
                sql = sql & vbCrLf & " WHERE  "
                sql = sql & vbCrLf & " IdConto =" & F_ContoPartners()
                sql = sql & vbCrLf & " ORDER BY  NomeConto + ' ' +  contoreport "
            Else
                sql = StringaContoPartners(1)
            End If
            CaricaCB(DCCPartner, sql, "NomeConto", "idconto")
            If IsNothing.IsNt(TRPC_ContoTransfers) = False Then
                DCCPartner.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", TRPC_ContoTransfers)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Requires AB_Inserisci. It opens BaseContatti and hides this form.
    ''' </summary>
    Private Sub Button25_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button25.Click
        If AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato)
            Return
        End If

        LoadForm("BaseContatti", True)
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Choosing a contact also sets the partner account through F_IdContoContatti. This replaces
    ''' any partner chosen earlier.
    ''' </summary>
    Private Sub TRPPDCContatto_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TRPDcContatto.SelectionChangeCommitted
        If TRPDcContatto.SelectedValue Is Nothing Then Return

        PD_Contatto = TRPDcContatto.SelectedValue
        TRPDcContatto.Text = TRPDcContatto.GetItemText(TRPDcContatto.SelectedItem)
        TRPC_ContoTransfers = F_IdContoContatti(PD_Contatto)

        DCCPartner.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", TRPC_ContoTransfers)

        N_Badge = ""
        ' The badge is kept only when F_UsaBadge is true for the contact's account. Otherwise
        ' N_Badge stays empty.
        If ValutaIdeale.F_UsaBadge(TRPC_ContoTransfers) Then
            N_Badge = F_Badge(PD_Contatto)
        Else
            N_Badge = ""
        End If
        TRPCommand1.Enabled = True
        TRPCommand1.Focus()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato)
            Return
        End If

        ' Same permission check as Button25, but it opens SitgenPartner.
        LoadForm("SitgenPartner", True)
        Me.Hide()
    End Sub

    Private Sub ICPCheck3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ICPCheck3.Click
        ICPRef_Nr.Focus()
    End Sub

    Private Sub ScdCheck3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScdCheck3.Click
        ScdRef_Nr.Focus()
    End Sub

    Private Sub GCCheck3_CausesValidationChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GCCheck3.Click
        GCDcProgetto1.Focus()
    End Sub

    Private Sub Button5_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        LoadForm("MovimentiFiltri_Pd", True)
        ' Check13 is set on the filter form after that form is loaded.
        My.Forms.MovimentiFiltri_Pd.Check13.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Hide()
    End Sub

    Private Sub RACheck1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RACheck1.Click
        ' Unchecking resets RAAlIrpef to "0,00", written with a decimal comma.
        If Not RACheck1.CheckState = System.Windows.Forms.CheckState.Checked Then RAAlIrpef.Text = "0,00"
        RADescription.Focus()
    End Sub

    Private Sub RALRef_Nr_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RALRef_Nr.Enter
        On Error Resume Next
        ' Shows the title of project PD_ProgR. A failed lookup is ignored.
        RALDcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
        With RALRef_Nr
            .Select(0, Len(.Text))
        End With

    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        If AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato)
            Return
        End If
        LoadForm("AbilitaTabs", True)
        ' RipetiTABS is set after the AbilitaTabs form is loaded and before this form is hidden.
        RipetiTABS = True
        Me.Hide()
    End Sub

    ''' <summary>
    ''' With no partner, focus goes back to DCCPartner. If the partner needs neither a badge nor a
    ''' contact, focus jumps straight to TRPCommand1.
    ''' </summary>
    Private Sub TRPPDCContatto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TRPDcContatto.Enter
        If IsNothing.IsNt(TRPC_ContoTransfers) Then
            DCCPartner.Focus()
        Else
            If ValutaIdeale.F_UsaBadge(TRPC_ContoTransfers) = False And ValutaIdeale.F_UsaContatto(TRPC_ContoTransfers) = False Then

                TRPCommand1.Enabled = True
                TRPCommand1.Focus()
            Else
                With TRPDcContatto
                    .Select(0, Len(TRPDcContatto.Text))
                End With
            End If
        End If

    End Sub

    ''' <summary>
    ''' With a contact set, N_Badge ends as F_Badge(PD_Contatto) when F_UsaBadge is true, and empty
    ''' otherwise, before TRPCommand1 is focused. Without a contact the key is consumed and focus
    ''' stays where it is.
    ''' </summary>
    Private Sub TRPPDCContatto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TRPDcContatto.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            On Error Resume Next
            If IsNothing.IsNt(PD_Contatto) = False Then
                N_Badge = F_Badge(PD_Contatto)
                If IsNothing.IsNt(PD_Contatto) = False Then
                    If ValutaIdeale.F_UsaBadge(TRPC_ContoTransfers) Then
                        N_Badge = F_Badge(PD_Contatto)
                    Else
                        N_Badge = ""
                    End If
                End If
                TRPCommand1.Enabled = True
                TRPCommand1.Focus()
            End If
        End If
    End Sub

End Class
