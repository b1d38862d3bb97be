' Drives the form's splitting of an amount. It fills the account and contact combos from SQL built
' on shared variables, and it computes balances from per-machine temporary tables. It also moves
' focus from project to office to administrative office or budget account as each choice is
' confirmed. Each query text goes through the shared sql variable, and
' CaricaValoriControlli.CaricaCB loads it into a combo with the display and value columns named in
' the call. CaricaDcBItem and CaricaConti both fill DcBItem, so whichever runs last decides its
' list.
Imports ADODB.CommandTypeEnum
Imports ADODB.LockTypeEnum
Imports ADODB.ParameterDirectionEnum
Imports ADODB.DataTypeEnum

Partial Friend Class M_Ripartisci
    Inherits System.Windows.Forms.Form
#Region "Codice generato da Progettazione Windows Form "
    Public WithEvents TextOrigine As System.Windows.Forms.TextBox
    Public WithEvents Text2 As System.Windows.Forms.TextBox
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents Command3 As System.Windows.Forms.Button
#End Region

    ''' <summary>
    ''' Fills DcBItem with accounts chosen by the option buttons. Option12 and the final branch take
    ''' accounts of project 10000001 plus those of C_ProgettoRendiconto when it is set. Option10 and
    ''' Option11 take only C_ProgettoRendiconto, falling back to 10000001. All branches but Option12
    ''' also drop accounts found in tipoanagrafica, and Option10 alone shows ContoReport before the
    ''' name.
    ''' </summary>
    Private Sub CaricaDcBItem()

        If Option12.Checked = True Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " (idprogetto = 10000001) "
            ' LIKE '%.0' matches any ContoReport ending in .0, so those accounts stay out of every
            ' branch's list.
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " )"
            ' The second project is added as an OR group, so accounts of either project are
            ' returned.
            If Not IsNt(C_ProgettoRendiconto) Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " ("
                sql = sql & vbCrLf & " (idprogetto =  " & C_ProgettoRendiconto & ") "
                sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                sql = sql & vbCrLf & " )"
            End If

        ElseIf Option10.Checked = True Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " idprogetto =  "
            If IsNt(C_ProgettoRendiconto) Then
                sql = sql & vbCrLf & " 10000001"
            Else
                sql = sql & C_ProgettoRendiconto
            End If
            ' Correlated subquery: an account with any tipoanagrafica row is left out.
            sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
            sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " )"
        ElseIf Option11.Checked = True Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " idprogetto =  "
            If IsNt(C_ProgettoRendiconto) Then
                sql = sql & vbCrLf & " 10000001"
            Else
                sql = sql & C_ProgettoRendiconto
            End If
            sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
            sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " )"
        Else
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " (idprogetto = 10000001) "
            sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
            sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " )"
            If Not IsNt(C_ProgettoRendiconto) Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " ("
                sql = sql & vbCrLf & " (idprogetto =  " & C_ProgettoRendiconto & ") "
                sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
                sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
                sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                sql = sql & vbCrLf & " )"
            End If
        End If
        ' The ORDER BY repeats the display expression of the chosen branch, so the list sorts by
        ' the text the user sees.
        If Option10.Checked = True Then
            sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
        Else
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        End If
        ' Shows the NomeConto alias and keeps idconto as the combo value.
        CaricaValoriControlli.CaricaCB(DcBItem, sql, "Nomeconto", "idconto")

        ' If the lookup of C_Conto fails, the error is ignored and the assignment is skipped.
        On Error Resume Next
        DcBItem.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)


    End Sub

    ''' <summary>
    ''' Limits the contact list to contacts with at least one BudgetsCoFinanziati row for the
    ''' current account; with no account set the combo is left as it was.
    ''' </summary>
    Private Sub Carica_CoFinanziatore()

        'lista quelli che hanno qualche conto cofinanziato
        If IsNt(C_Conto) Then Exit Sub


        sql = "SELECT  contatti.IdContatto as idcontatto, NomeSocietà as NomeSocietà From contatti"
        sql = sql & vbCrLf & " inner join BudgetsCoFinanziati on BudgetsCoFinanziati.idcontatto = contatti.idcontatto"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " BudgetsCoFinanziati.idconto =" & C_Conto
        ' GROUP BY collapses a contact with several co-financed rows for the account into one
        ' entry.
        sql = sql & vbCrLf & " group by  contatti.IdContatto, NomeSocietà "


        sql = sql & vbCrLf & " ORDER BY NomeSocietà"


        CaricaValoriControlli.CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")


        On Error Resume Next
        ' Only a set C_Contatto is looked up, and a failed lookup is skipped by the Resume Next
        ' above.
        If Not IsNt(C_Contatto) Then
            DataCombo2.Text = CaricaValoriControlli.CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
            On Error Resume Next
        End If

    End Sub


    ''' <summary>
    ''' Loads every contact into the same DataCombo2 used by Carica_CoFinanziatore, showing company
    ''' name followed by badge, so a call replaces the co-financier list.
    ''' </summary>
    Private Sub Carica_Badge()


        sql = "SELECT  contatti.IdContatto as idcontatto, nomesocietà + ' ' + badge as nomesocietà From contatti"
        sql = sql & vbCrLf & " group by  contatti.IdContatto, nomesocietà + ' ' + badge "


        ' NomeSocietà here is the alias of the name-plus-badge expression, so sorting is by that
        ' combined text.
        sql = sql & vbCrLf & " ORDER BY NomeSocietà"


        CaricaValoriControlli.CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")


        On Error Resume Next
        If Not IsNt(C_Contatto) Then
            DataCombo2.Text = CaricaValoriControlli.CaricaValore("contatti", "nomesocietà + ' ' + badge as nomesocietà", "idcontatto", C_Contatto)
            On Error Resume Next
        End If

    End Sub

    ''' <summary>
    ''' Sets Dare to the net of deposits minus withdrawals in the per-machine templgg table. It then
    ''' sets Text1 to the amount already split and Text2 to what remains of AmountOrigine.
    ''' </summary>
    Private Sub Calcola_balance()

        Dim Rivaluta As Double
        Dim RsTotaliG As ADODB.Recordset


        Dare.Text = FormatNumber(0, 2)

        ' Errors from this first query are not trapped in this method, since its handler is set
        ' only further down.
        RsTotaliG = New ADODB.Recordset
        ' When C_Valuta is 1001 the euro columns are summed, otherwise the importo columns; both
        ' queries use the same aliases so the reads below are shared.
        If C_Valuta = 1001 Then
            RsTotaliG.Open("SELECT Sum(euroDepositi) AS SommaDieuroDepositi, Sum(euroPrelievi) AS SommaDieuroPrelievi FROM templgg" & NomePc, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Else
            RsTotaliG.Open("SELECT Sum(importoDepositi) AS SommaDieuroDepositi, Sum(importoPrelievi) AS SommaDieuroPrelievi FROM templgg" & NomePc, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        End If


        ' An empty table gives null sums and Dare shows 0,00; otherwise, for example, deposits 500
        ' and withdrawals 120 give 380,00.
        If Not IsNt(RsTotaliG.Fields(0).Value) Then
            Dare.Text = FormatNumber(RsTotaliG.Fields(0).Value - RsTotaliG.Fields(1).Value + 0, 2)
        Else
            Dare.Text = "0,00"
        End If
        RsTotaliG.Close()
        Rivaluta = CDbl(Dare.Text) + 0
        ' Only rows whose storno transaction number and storno office equal their own are summed,
        ' and the sign is withdrawals minus deposits, the reverse of the Dare query.
        sql = "SELECT     " & vbCrLf & _
        " SUM(ImportoPrelievi - ImportoDepositi) AS Valuta," & vbCrLf & _
        " SUM(EuroPrelievi - EuroDepositi) AS Euro" & vbCrLf & _
        " FROM         " & vbCrLf & _
        " TempLggBis" & NomePc & "" & vbCrLf & _
        " where   NumeroTransazioneStorno=NumeroTransazione and IdSedeStorno=IdSede"


        Dim rsOrig As New ADODB.Recordset
        ' From here a failing statement shows its error and stops the calculation, so a failed
        ' query leaves Text1 at 0,00 and Text2 empty.
        On Error GoTo ErrN
        Text1.Text = "0,00"
        ' C_val starts at the original amount and is reduced by the split sum: AmountOrigine 1000
        ' with a sum of 300 gives Text1 300,00 and Text2 700,00.
        C_val = CDbl(AmountOrigine)
        rsOrig.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' With nothing split yet the sums are null, and the remainder stays the original amount.
        If Not rsOrig.EOF AndAlso Not IsNt(rsOrig.Fields(If(C_Valuta = 1001, "Euro", "Valuta")).Value) Then
            ' The same currency rule as the Dare query picks the Euro or Valuta column, so Text1
            ' and the remainder come from one column.
            If C_Valuta = 1001 Then
                C_val = C_val - rsOrig.Fields("Euro").Value
                Text1.Text = FormatNumber(rsOrig.Fields("Euro").Value, 2)
            Else
                C_val = C_val - rsOrig.Fields("Valuta").Value
                Text1.Text = FormatNumber(rsOrig.Fields("Valuta").Value, 2)
            End If
        End If
        rsOrig.Close()
        rsOrig = Nothing
        Text2.Text = FormatNumber(C_val, 2)
        Exit Sub
ErrN:
        MsgBox(Err.Description)
        Text2.Text = ""
    End Sub

    ''' <summary>
    ''' Shows Dare as a percentage of AmountOrigine to four decimals: Dare 250 with AmountOrigine
    ''' 1000 gives 25 with four decimals. It returns early when IsNt holds for the Dare or
    ''' TotaleOriginale text.
    ''' </summary>
    Private Sub VisualizzaProporzione()
        Dim xDare As Decimal

        If IsNt(Dare.Text) Then Exit Sub
        If IsNt(TotaleOriginale.Text) Then Exit Sub
        xDare = CDec(Dare.Text)

        ' The raw quotient is written to the box first and then reformatted from that text to four
        ' decimals.
        PropOrigine.Text = xDare * 100L / AmountOrigine
        PropOrigine.Text = FormatNumber(PropOrigine.Text, 4)

    End Sub


    ''' <summary>
    ''' Entering the project combo with no amount to split sets Errore and closes the form, ignoring
    ''' any error raised by the close.
    ''' </summary>
    Private Sub DcProgetto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Enter
        If IsNt(ImportoDaRipartire) Then
            On Error Resume Next
            Errore = True
            Me.Close()
            Exit Sub
        End If
        With DcProgetto
            ' Selecting the whole text lets typing replace the current project.
            .Select(0, Len(.Text))
        End With

    End Sub

    ''' <summary>
    ''' Enter (13) or Tab (9) confirms the project, and Handled stops the key's default action.
    ''' </summary>
    Private Sub DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress

        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            ' Projects above 10000001 take their office from Sede_progetto, while the others fall
            ' back to the original competence office.
            If Not IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then
                C_SedeC = Sede_progetto(C_ProgettoRendiconto)
                If Not IsNt(C_SedeC) Then
                    ' A missing administrative office is filled only when an original one exists,
                    ' and in this branch it gets the project's office rather than the original.
                    If IsNt(C_SedeAmm) And Not IsNt(C_sedeAmmOrigine) Then
                        C_SedeAmm = C_SedeC
                    End If
                    ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                    ComboSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeC)
                End If
                ' Reloads DcBItem for the confirmed project, replacing any list CaricaDcBItem had
                ' loaded.
                CaricaConti()
                ComboSede.Focus()
            Else
                C_SedeC = C_SedeCompetenzaOrigine
                If Not IsNt(C_SedeC) Then
                    If IsNt(C_SedeAmm) And Not IsNt(C_sedeAmmOrigine) Then
                        ' In this branch the missing administrative office takes the original
                        ' administrative office.
                        C_SedeAmm = C_sedeAmmOrigine
                    End If
                    ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                    ComboSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeC)
                End If
                On Error Resume Next
                CaricaConti()
                ComboSede.Focus()
            End If

        End If

    End Sub

    ''' <summary>
    ''' A committed pick stores the selected id as competence office, defaults the administrative
    ''' office, and moves focus on.
    ''' </summary>
    Private Sub ComboSede_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboSede.SelectionChangeCommitted
        If ComboSede.SelectedValue Is Nothing Then Exit Sub
        C_SedeC = ComboSede.SelectedValue
        ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)
        If IsNt(C_SedeAmm) And Not IsNt(C_sedeAmmOrigine) Then
            C_SedeAmm = C_sedeAmmOrigine
            ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        End If
        ' UsaSedeAmm decides whether the administrative office combo comes next or is skipped in
        ' favour of the budget account.
        If UsaSedeAmm() Then
            ComboSedeAmm.Focus()
        Else
            DcBItem.Focus()
        End If

    End Sub

    ''' <summary>
    ''' For projects above 10000001 the office already came from the project, so entering this combo
    ''' passes focus straight on; otherwise its text is selected for retyping.
    ''' </summary>
    Private Sub ComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Enter
        If Not IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then
            If IsNt(C_SedeAmm) And Not IsNt(C_sedeAmmOrigine) Then
                C_SedeAmm = C_sedeAmmOrigine
                ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            End If
            If UsaSedeAmm() Then
                ComboSedeAmm.Focus()
            Else
                DcBItem.Focus()
            End If
        Else
            With ComboSede
                .Select(0, Len(.Text))
            End With
        End If

    End Sub

    ''' <summary>
    ''' Enter or Tab confirms the office, but focus moves on only when C_SedeC is set; otherwise it
    ''' stays here.
    ''' </summary>
    Private Sub ComboSede_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress

        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then

            eventArgs.Handled = True

            If IsNt(C_SedeAmm) And Not IsNt(C_sedeAmmOrigine) Then
                C_SedeAmm = C_sedeAmmOrigine
                ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            End If
            If Not IsNt(C_SedeC) Then
                ' Re-shows the stored office's city, replacing whatever was typed in the box.
                ComboSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeC)
                If UsaSedeAmm() Then
                    ComboSedeAmm.Focus()
                Else
                    ' When the administrative office is not used, focus moves to the budget account
                    ' after the office is confirmed.
                    DcBItem.Focus()
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Loads DcBItem with the accounts of C_ProgettoRendiconto joined to their gruppicoge group,
    ''' and loads nothing when no project is set.
    ''' </summary>
    Private Sub CaricaConti()


        If IsNt(C_ProgettoRendiconto) Then Exit Sub
        ' Stringa goes inside the parenthesised project condition and excludes keys ending in .0
        ' or .00.
        Stringa = " and not (IdChiave Like '%.0')  and not (IdChiave Like '%.00')"

        sql = "select "
        sql = sql & vbCrLf & " IdConto, "
        sql = sql & vbCrLf & " NomeConto,"
        sql = sql & vbCrLf & " contoreport,"
        sql = sql & vbCrLf & " IdProgetto,"
        sql = sql & vbCrLf & " IdGruppoCoge,"
        sql = sql & vbCrLf & " conti.IDTipoConto, "
        sql = sql & vbCrLf & " conti.idmastro,  "
        sql = sql & vbCrLf & " gruppicoge.idmacro,"
        sql = sql & vbCrLf & " gruppicoge.dettagli, "
        sql = sql & vbCrLf & " gruppicoge.budgetitem"
        sql = sql & vbCrLf & " FROM conti "
        sql = sql & vbCrLf & " inner join  gruppicoge on conti.IdGruppoCoge= gruppicoge.IDgruppo "
        If Not IsNt(C_ProgettoRendiconto) Then
            sql = sql & vbCrLf & " WHERE "
            sql = sql & vbCrLf & " (conti.idprogetto = " & C_ProgettoRendiconto & Stringa & ")"
            ' For project 10000001, accounts whose group has idmacro from 2 to 3 inclusive are
            ' also left out.
            If C_ProgettoRendiconto = 10000001 Then
                sql = sql & vbCrLf & " and not gruppicoge.idmacro between 2 and 3 "
            End If

        End If

        sql = sql & vbCrLf & " ORDER BY  NomeConto, contoreport "

        ' Shows NomeConto and keeps idconto as the combo value.
        CaricaValoriControlli.CaricaCB(DcBItem, sql, "Nomeconto", "idconto")

        ' A failed lookup of C_Conto is ignored, and the combo keeps its current text.
        On Error Resume Next
        DcBItem.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)

    End Sub

End Class
