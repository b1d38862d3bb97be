' Drives an Italian-language reconciliation form where the user picks a project, then an operating
' site (ComboSede), then an administrative site (ComboSedeAmm), then an account (DCBItem), before
' moving on to DescrMovimento. Each step's handlers read and write shared form-level variables
' (Id_Progetto, C_SedeC, C_SedeAmm, C_Conto, C_IdGruppo) and reuse the shared sql string and rrcd0
' recordset. Enter handlers refresh a combo's text from those variables, and KeyPress or
' SelectionChangeCommitted handlers commit a value and move focus to the next control.
' Calcola_balance totals the per-machine temporary tables suffixed with NomePc and then calls
' VisualizzaProporzione, which turns that total into a percentage of TotaleOriginale.
Imports ADODB
Imports System.Math
Partial Friend Class M_ConciliaBadge
    Inherits System.Windows.Forms.Form

#Region "Codice generato da Progettazione Windows Form "
#End Region

    ''' <summary>
    ''' Fills DataCombo2 with the contacts that co-fund the current account through
    ''' BudgetsCoFinanziati, and preselects C_Contatto's name when one is set. Returns without
    ''' loading anything when IsNt(C_Conto) is true.
    ''' </summary>
    Private Sub Carica_Badge()
        If IsNt(C_Conto) Then Exit Sub

        sql = "SELECT  contatti.IdContatto as idcontatto, NomeSocietà as NomeSocietà From contatti"
        sql &= vbCrLf & " inner join BudgetsCoFinanziati on BudgetsCoFinanziati.idcontatto = contatti.idcontatto"
        sql &= vbCrLf & " where "
        ' The account id is concatenated as a literal, so C_Conto must hold a numeric value.
        sql &= vbCrLf & " BudgetsCoFinanziati.idconto =" & C_Conto
        ' Grouping lists a contact once even when it has several budget rows for the same account.
        sql &= vbCrLf & " group by  contatti.IdContatto, NomeSocietà "
        sql &= vbCrLf & " ORDER BY NomeSocietà"
        CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")
        If IsNt(C_Contatto) = False Then
            DataCombo2.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
            On Error Resume Next

        End If
    End Sub
    ''' <summary>
    ''' Computes three figures. Dare is deposits minus withdrawals, Text1 is the total of
    ''' self-referencing storno rows, and Sopravvenienza is TotaleOriginale minus Dare.
    ''' </summary>
    Private Sub Calcola_balance()
        Dim Dare1 As Double
        Dare.Text = FormatNumber(0, 2)

        Dim Rstls As ADODB.Recordset = New ADODB.Recordset

        sql = "SELECT Sum(euroDepositi) AS SommaDieuroDepositi, Sum(euroPrelievi) AS SommaDieuroPrelievi FROM templgg" & NomePc
        ' The date filter applies only when both dates are filled; otherwise the whole table is
        ' summed.
        If IsNt(DataInizio.Text) = False And IsNt(DataFine.Text) = False Then sql = sql & vbCrLf & " where datatransazione between " & StringaData(CDate(DataInizio.Text)) & " and " & StringaData(CDate(DataFine.Text))
        Rstls.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' SUM over no matching rows yields a null, so only the deposit sum is tested. For example,
        ' deposits 1500 and withdrawals 400 give Dare 1100,00.
        If IsNt(Rstls.Fields(0).Value) = False Then
            Dare.Text = FormatNumber(Rstls.Fields(0).Value - Rstls.Fields(1).Value + 0, 2)
        Else
            ' Written with a comma decimal, like the other literal defaults in this form, so the
            ' later CDbl(Dare.Text) can read it back.
            Dare.Text = "0,00"
        End If
        Rstls.Close()
        Dare1 = CDbl(Dare.Text) + 0
        sql = "SELECT     "
        sql &= vbCrLf & " SUM(ImportoPrelievi - ImportoDepositi) AS Valuta,"
        sql &= vbCrLf & " SUM(EuroPrelievi - EuroDepositi) AS Euro"
        sql &= vbCrLf & " FROM         "
        sql &= vbCrLf & " TempLggBis" & NomePc
        ' Only rows whose storno transaction number and site equal their own are summed, with
        ' withdrawals minus deposits, which is the opposite sign to Dare.
        sql &= vbCrLf & " where   NumeroTransazioneStorno=NumeroTransazione and IdSedeStorno=IdSede"


        Dim Rstls3 As ADODB.Recordset = New ADODB.Recordset
        ' From here on any error jumps to L0, whose Resume Next skips the failing statement. A
        ' null SUM reaching FormatNumber therefore leaves Text1 at 0,00.
        On Error GoTo L0
        Text1.Text = "0,00"
        With Rstls3
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                ' C_Valuta 1001 shows the Euro column; any other value shows the Valuta column.
                If C_Valuta = 1001 Then
                    Text1.Text = FormatNumber(.Fields("Euro").Value, 2)
                Else
                    Text1.Text = FormatNumber(.Fields("Valuta").Value, 2)
                End If
            End If
            .Close()
        End With
        Rstls3 = Nothing
        ' Example: TotaleOriginale 5000 and Dare 1100 give Sopravvenienza 3900,00.
        Sopravvenienza.Text = FormatNumber((CDbl(TotaleOriginale.Text) + 0) - (CDbl(Dare.Text) + 0), 2)
        VisualizzaProporzione()
        Exit Sub
L0:
        Resume Next

    End Sub
    ''' <summary>
    ''' Shows Dare as a percentage of TotaleOriginale with four decimals, for example 1100 * 100 /
    ''' 5000 = 22,0000. Does nothing if either box is IsNt.
    ''' </summary>
    Private Sub VisualizzaProporzione()
        If IsNt(Dare.Text) = True Then Exit Sub
        If IsNt(TotaleOriginale.Text) = True Then Exit Sub
        AmountOrigine = TotaleOriginale.Text
        Dim Dare1 As Decimal = Dare.Text
        Quota.Text = (Dare1 * 100) / AmountOrigine
        Quota.Text = FormatNumber(Quota.Text, 4)
    End Sub
    ''' <summary>
    ''' On focus, redisplays the project title and both site names from the shared variables. The
    ''' site is looked up only for project ids above 10000001, and the administrative site defaults
    ''' to it when unset.
    ''' </summary>
    Private Sub DcProgetto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Enter
        If IsNt(Id_Progetto) = False Then
            If IsNt(Id_Progetto) = False And Id_Progetto > 10000001 Then C_SedeC = Sede_progetto(Id_Progetto)
            If IsNt(C_SedeC) = False And IsNt(C_SedeAmm) = True Then C_SedeAmm = C_SedeC
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", Id_Progetto)
        End If
        ' These run even without a project, so the site boxes show whatever C_SedeC and C_SedeAmm
        ' already hold.
        ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        If IsNt(ImportoDaRipartire) Then
            On Error Resume Next
        End If
        With DcProgetto
            ' Selecting all the text lets typing replace the current title.
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Enter (13) or Tab (9) commits the current project. Unlike
    ''' DcProgetto_SelectionChangeCommitted, this keeps an already chosen C_SedeAmm.
    ''' </summary>
    Private Sub DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNt(Id_Progetto) = False Then
                DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", Id_Progetto)
                If IsNt(Id_Progetto) = False And Id_Progetto > 10000001 Then C_SedeC = Sede_progetto(Id_Progetto)
                If IsNt(C_SedeC) = False And IsNt(C_SedeAmm) = True Then C_SedeAmm = C_SedeC

                ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)

                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

                ' Reloads the account list for this project before moving on to the site.
                CaricaConti()
                ComboSede.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores the chosen site, fills the administrative site only if it is still empty, and then
    ''' moves to ComboSedeAmm or DCBItem depending on UsaSedeAmm.
    ''' </summary>
    Private Sub ComboSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSede.SelectionChangeCommitted
        If ComboSede.SelectedValue Is Nothing Then
            Exit Sub
        End If


        C_SedeC = CDbl(ComboSede.SelectedValue)
        ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)


        If IsNt(C_SedeAmm) = True And IsNt(C_SedeC) = False Then C_SedeAmm = C_SedeC
        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

        If UsaSedeAmm() Then
            ComboSedeAmm.Focus()
        Else
            DCBItem.Focus()
        End If
    End Sub

    ''' <summary>
    ''' With a project id above 10000001 the site comes from the project, so focus is passed
    ''' straight on and the user does not stay in ComboSede.
    ''' </summary>
    Private Sub ComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Enter
        If IsNt(Id_Progetto) = False And Id_Progetto > 10000001 Then
            If IsNt(C_SedeAmm) = True And IsNt(C_SedeC) = False Then C_SedeAmm = C_SedeC
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            If UsaSedeAmm() = True Then
                ComboSedeAmm.Focus()
            Else
                DCBItem.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter or Tab moves focus on only when C_SedeC is set; the administrative site name is
    ''' refreshed either way.
    ''' </summary>
    Private Sub ComboSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNt(C_SedeAmm) = True And IsNt(C_SedeC) = False Then C_SedeAmm = C_SedeC
            If IsNt(C_SedeC) = False Then
                If UsaSedeAmm() Then
                    ComboSedeAmm.Focus()
                Else
                    DCBItem.Focus()
                End If
            End If

            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

        End If
    End Sub

    ''' <summary>
    ''' Loads the accounts of the current project together with those whose idprogetto is 10000001.
    ''' It excludes macro groups 2 to 3 and contoreport values ending in .0, then restores C_Conto's
    ''' text if it is still in the list.
    ''' </summary>
    Private Sub CaricaConti()
        If IsNt(Id_Progetto) = True Then Exit Sub

        Stringa = " and not (IdChiave Like '%.0')  and not (IdChiave Like '%.00')"
        sql = "select "
        sql &= vbCrLf & " IdConto, "
        sql &= vbCrLf & " NomeConto + ' ' + contoreport as NomeConto,"
        sql &= vbCrLf & " IdProgetto,"
        sql &= vbCrLf & " IdGruppoCoge,"
        sql &= vbCrLf & " conti.IDTipoConto, "
        sql &= vbCrLf & " conti.idmastro,  "
        sql &= vbCrLf & " gruppicoge.idmacro,"
        sql &= vbCrLf & " gruppicoge.dettagli, "
        sql &= vbCrLf & " gruppicoge.budgetitem"
        sql &= vbCrLf & " FROM conti "
        sql &= vbCrLf & " inner join  gruppicoge on conti.IdGruppoCoge= gruppicoge.IDgruppo "
        sql &= vbCrLf & " WHERE (conti.idprogetto = 10000001 "
        If IsNt(Id_Progetto) = False Then sql &= vbCrLf & " or conti.idprogetto = " & Id_Progetto

        ' Because AND binds tighter than OR, the IdChiave exclusions in Stringa attach only to the
        ' project-specific branch inside the parentheses. The 10000001 accounts are filtered only
        ' by the conditions after the closing parenthesis.
        sql &= Stringa & ") and not gruppicoge.idmacro between 2 and 3 and not contoreport like '%.0'"

        sql &= vbCrLf & " ORDER BY  NomeConto + ' ' + contoreport "

        CaricaCB(DCBItem, sql, "NomeConto", "idconto")
        ' If C_Conto is not found, the lookup error is ignored and the text is left as it was.
        On Error Resume Next
        DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
    End Sub
    ''' <summary>
    ''' Commits the chosen account and derives its group through Conto_Collegato. It then reads the
    ''' account row to take its project, budget and spent amount, and moves to DescrMovimento once
    ''' both C_Conto and C_IdGruppo are set.
    ''' </summary>
    Private Sub DCBItem_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCBItem.SelectionChangeCommitted
        If DCBItem.SelectedValue Is Nothing Then
            Exit Sub
        End If

        C_Conto = CDbl(DCBItem.SelectedValue)
        DCBItem.Text = DCBItem.GetItemText(DCBItem.SelectedItem)
        If IsNt(C_Conto) Then
            DCBItem.Focus()
        Else

            C_IdGruppo = Conto_Collegato(C_Conto)
            sql = "select * from Conti where idconto = "
            sql = sql & C_Conto
            ' rrcd0 is shared and is released through Close_rrcd, so it must be closed before the
            ' next handler opens it again.
            rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            rrcd0.MoveFirst()

            ' Picking an account can switch Id_Progetto to the account's own project.
            Id_Progetto = rrcd0.Fields("idprogetto").Value
            S_budget.Text = 0
            ' A budget value is shown only for accounts whose Idmastro is 4; otherwise S_budget
            ' stays 0.
            If rrcd0.Fields("Idmastro").Value = 4 Then
                S_budget.Text = FormatNumber(Valore_budget(Id_Progetto, C_Conto), 2)
            End If
            Saldo1.Text = Speso_budget(0, C_Conto, Id_Progetto, 0, 0)
            Close_rrcd()
            If IsNt(C_Conto) = False And IsNt(C_IdGruppo) = False Then
                DescrMovimento.Focus()
            End If
        End If

    End Sub

    Private Sub DCBItem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem.Enter
        On Error Resume Next
        DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
        With DCBItem
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Enter or Tab refreshes only Id_Progetto from the account row. C_IdGruppo, S_budget and
    ''' Saldo1 are left untouched, so focus advances only if C_IdGruppo was set by an earlier
    ''' selection.
    ''' </summary>
    Private Sub DCBItem_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem.KeyPress

        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Or KeyAscii = 9 Then
        If IsNt(C_Conto) = True Then
            DCBItem.Focus()
        Else


            sql = "select * from Conti where idconto = "
            sql &= C_Conto
            rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            rrcd0.MoveFirst()
            Id_Progetto = rrcd0.Fields("idprogetto").Value

            Close_rrcd()
            If IsNt(C_Conto) = False And IsNt(C_IdGruppo) = False Then
                DescrMovimento.Focus()
            End If
        End If
        End If
    End Sub

    ''' <summary>
    ''' Commits a picked project. C_SedeAmm is reset to 0 before the defaulting step, so the
    ''' previous project's administrative site does not carry over unchanged. The accounts are then
    ''' reloaded and focus moves to the site.
    ''' </summary>
    Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcProgetto.SelectionChangeCommitted
        If DcProgetto.SelectedValue Is Nothing Then
            Exit Sub
        End If

        Id_Progetto = CDbl(DcProgetto.SelectedValue)
        DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)
        If IsNt(Id_Progetto) = False And Id_Progetto > 10000001 Then
            C_SedeC = Sede_progetto(Id_Progetto)
            C_SedeAmm = 0

            If IsNt(C_SedeC) = False Then
                If IsNt(C_SedeAmm) = True And IsNt(C_SedeC) = False Then C_SedeAmm = C_SedeC

            End If
        End If
        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)

        CaricaConti()

        ComboSede.Focus()

    End Sub

    ''' <summary>
    ''' Stores the administrative site and advances to the account when it is set.
    ''' </summary>
    Private Sub ComboSedeAmm_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted
        If ComboSedeAmm.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_SedeAmm = CDbl(ComboSedeAmm.SelectedValue)
        ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)
        If IsNt(C_SedeAmm) = False Then
            DCBItem.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Without a project, focus is sent back to DcProgetto, which forces the project to be chosen
    ''' first.
    ''' </summary>
    Private Sub ComboSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm.Enter
        If IsNt(Id_Progetto) = True Then
            DcProgetto.Focus()
            Exit Sub
        End If

        If IsNt(C_SedeAmm) = True And IsNt(C_SedeC) = False Then C_SedeAmm = C_SedeC
        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

        With ComboSedeAmm
            .Select(0, Len(.Text))
        End With

    End Sub
    ''' <summary>
    ''' Enter or Tab advances to the account only once an administrative site is set.
    ''' </summary>
    Private Sub ComboSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNt(C_SedeAmm) = False Then
                DCBItem.Focus()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Closes the form without saving anything.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Me.Close()
    End Sub


End Class
