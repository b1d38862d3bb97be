' Manages the credit side of the form: the receiving project, its competence and administrative
' sites, the credit account list, and the intermediate account that enables Command1. The handlers
' share state through the C_ fields. Choosing or confirming a project in DcProgetto1 calls
' Carica_ContiCredito, which rebuilds the shared VariabiliComuni.sql string, refills DcCredito and
' then moves focus to the site or account combo. Site fields fall back from project to global
' defaults, and the administrative site copies the competence site only while it is still unset.
' Leaving the project combo also checks that the date in Iddate is valid and open.
Option Strict Off
Option Explicit On
Partial Friend Class I_GiroContoCorr
    Inherits System.Windows.Forms.Form

    Private Sub Carica_ContiCredito()

        ' Option12 and the final Else build the same query: project 10000001 plus the chosen
        ' credit project, if any. For credit project 10000042 the filter reads "(idprogetto =
        ' 10000001) or (idprogetto = 10000042)".
        If Option12.Checked = True Then
            VariabiliComuni.sql = "SELECT  "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " Idconto, "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " From conti "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where ("
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " (idprogetto = 10000001) "

            ' The OR clause is added only when a credit project is set, so an unset project still
            ' yields valid SQL.
            If IsNt(C_progetto_Credito) = False Then
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " or "
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " (idprogetto =  " & C_progetto_Credito & ") "
            End If
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " )"
            ' Accounts whose report code ends in ".0" are excluded, so "12.0" is dropped while
            ' "12.1" stays.
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and not (contoreport like '%.0')"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"

        ElseIf Option10.Checked = True Then
            ' Option10 lists the report code before the name and matches a single project: the
            ' credit project, or 10000001 when none is set.
            VariabiliComuni.sql = "SELECT  "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " Idconto, "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " From conti "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where ("
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " idprogetto =  "

            If IsNt(C_progetto_Credito) = True Then
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " 10000001"
            Else
                ' The value is appended with no line break, giving "idprogetto =  10000042" on one
                ' line.
                VariabiliComuni.sql = VariabiliComuni.sql & C_progetto_Credito
            End If
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " )"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and not (contoreport like '%.0')"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"

        ElseIf Option11.Checked = True Then
            ' Option11 uses the same single-project filter as Option10 but shows and sorts the
            ' name first.
            VariabiliComuni.sql = "SELECT  "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " Idconto, "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " From conti "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where ("
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " idprogetto =  "
            If IsNt(C_progetto_Credito) = True Then
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " 10000001"
            Else
                VariabiliComuni.sql = VariabiliComuni.sql & C_progetto_Credito
            End If
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " )"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and not (contoreport like '%.0')"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and not (contoreport like '%.0')"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        Else 'CON LE imMOBILIZZAZIONI consideliamo anche il progetto generale
            VariabiliComuni.sql = "SELECT  "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " Idconto, "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " From conti "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where ("
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " (idprogetto = 10000001) "

            If IsNt(C_progetto_Credito) = False Then
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " or "
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " (idprogetto =  " & C_progetto_Credito & ") "
            End If
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " )"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and not (contoreport like '%.0')"

            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"

        End If

        ' Every branch aliases the label as NomeConto, so one display member serves all four
        ' queries; idconto is the value member.
        CaricaValoriControlli.CaricaCB(DcCredito, VariabiliComuni.sql, "NomeConto", "idconto")

        ' Errors while restoring the previous account text are ignored, so the list stays loaded
        ' even if the lookup fails.
        On Error Resume Next
        ' The label expression follows the same order as the list, code first only for Option10,
        ' so the restored text matches an item.
        If IsNt(C_ContoCredito) = False Then DcCredito.Text = CaricaValoriControlli.CaricaValore("conti", If(Option10.Checked, "contoreport + ' ' + nomeconto", "nomeconto + ' ' + contoreport"), "idconto", C_ContoCredito)

    End Sub

    Private Sub DcCTransitorio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcCTransitorio.Enter
        With DcCTransitorio
            ' Selecting the whole text on entry lets typing replace the current account.
            DcCTransitorio.Select(0, Len(DcCTransitorio.Text))
        End With
    End Sub

    Private Sub DcCTransitorio_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DcCTransitorio.SelectionChangeCommitted

        ' A commit with no selected value leaves C_ContoAppoggio unchanged.
        If DcCTransitorio.SelectedValue Is Nothing Then Exit Sub
        C_ContoAppoggio = DcCTransitorio.SelectedValue
        DcCTransitorio.Text = DcCTransitorio.GetItemText(DcCTransitorio.SelectedItem)

        ' Command1 is enabled and focused only after an intermediate account is set.
        If IsNt(C_ContoAppoggio) = False Then
            Command1.Enabled = True
            Command1.Focus()

        End If

    End Sub

    Private Sub DcCTransitorio_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcCTransitorio.KeyPress

        ' Enter and Tab both confirm; any other key is passed on untouched.
        If Asc(e.KeyChar) = System.Windows.Forms.Keys.Return Or Asc(e.KeyChar) = System.Windows.Forms.Keys.Tab Then
            On Error Resume Next
            If IsNt(C_ContoAppoggio) = False Then
                Command1.Enabled = True
                Command1.Focus()
                On Error GoTo 0
            End If
        End If
        On Error GoTo 0
    End Sub

    Private Sub ComboSede1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede1.Enter

        ' Only project ids above 10000001 supply their own competence site. Otherwise the global
        ' site is used, and only when no site is set yet.
        If IsNt(C_progetto_Credito) = False And C_progetto_Credito > 10000001 Then
            C_SedeCompetenzaCredito = Sede_progetto(C_progetto_Credito)
            ' The administrative site copies the competence site only while it is empty, so a site
            ' chosen earlier is never overwritten here.
            If IsNt(C_SedeAmmCredito) And IsNt(C_SedeCompetenzaCredito) = False Then C_SedeAmmCredito = C_SedeCompetenzaCredito

        Else
            If IsNt(C_SedeCompetenzaCredito) = True Then
                C_SedeCompetenzaCredito = Id_SedeGlobale
                If IsNt(C_SedeAmmCredito) And IsNt(C_SedeCompetenzaCredito) = False Then C_SedeAmmCredito = C_SedeCompetenzaCredito
            End If
        End If


        ' Both site boxes are refreshed from the elencosedi table on every entry, so they show the
        ' city of the current ids.
        ComboSede1.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenzaCredito)
        ComboSedeAmm1.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmmCredito)

        With ComboSede1
            ComboSede1.Select(0, Len(ComboSede1.Text))
        End With
    End Sub

    Private Sub ComboSede1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles ComboSede1.SelectionChangeCommitted
        If ComboSede1.SelectedValue Is Nothing Then Exit Sub

        ' The competence site comes from the selected value, and the visible text is reset to that
        ' item's label.
        C_SedeCompetenzaCredito = ComboSede1.SelectedValue
        ComboSede1.Text = ComboSede1.GetItemText(ComboSede1.SelectedItem)

        If IsNt(C_SedeAmmCredito) And IsNt(C_SedeCompetenzaCredito) = False Then C_SedeAmmCredito = C_SedeCompetenzaCredito
        ComboSedeAmm1.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmmCredito)

        If IsNt(C_SedeCompetenzaCredito) = False Then
            ' UsaSedeAmm decides whether the user is sent to the administrative site or straight
            ' to the credit account.
            If UsaSedeAmm() Then
                ComboSedeAmm1.Focus()
            Else
                DcCredito.Focus()
            End If
        End If
    End Sub

    Private Sub ComboSede1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede1.KeyPress

        If Asc(e.KeyChar) = System.Windows.Forms.Keys.Return Or Asc(e.KeyChar) = System.Windows.Forms.Keys.Tab Then

            ' Same fallback and focus rule as the commit handler, used when the user confirms with
            ' the keyboard.
            If IsNt(C_SedeAmmCredito) And IsNt(C_SedeCompetenzaCredito) = False Then C_SedeAmmCredito = C_SedeCompetenzaCredito
            ComboSedeAmm1.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmmCredito)
            If IsNt(C_SedeCompetenzaCredito) = False Then
                If UsaSedeAmm() Then
                    ComboSedeAmm1.Focus()
                Else
                    DcCredito.Focus()
                End If

            End If
        End If
    End Sub

    Private Sub DcProgetto1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DcProgetto1.SelectionChangeCommitted
        If DcProgetto1.SelectedValue Is Nothing Then Exit Sub
        C_progetto_Credito = DcProgetto1.SelectedValue
        DcProgetto1.Text = DcProgetto1.GetItemText(DcProgetto1.SelectedItem)

        ' For projects above 10000001 the sites come from the project, so focus skips the
        ' competence site. Other projects send the user to ComboSede1 first.
        If C_progetto_Credito > 10000001 Then
            Carica_ContiCredito()
            If UsaSedeAmm() Then
                ComboSedeAmm1.Focus()
            Else
                DcCredito.Focus()
            End If
        Else
            ComboSede1.Focus()
            Carica_ContiCredito()
        End If
    End Sub

    Private Sub DcProgetto1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto1.Enter


        If IsNt(C_progetto_Credito) = True Then
            ' With no credit project yet, the debit project is taken as the default, and its title
            ' is then reloaded from the progetti table.
            DcProgetto1.Text = DcProgetto.Text
            C_progetto_Credito = C_progetto_Debito
        End If

        DcProgetto1.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_progetto_Credito)
        With DcProgetto1
            DcProgetto1.Select(0, Len(DcProgetto1.Text))
        End With

    End Sub

    Private Sub DcProgetto1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto1.KeyPress


        If Asc(e.KeyChar) = System.Windows.Forms.Keys.Return Or Asc(e.KeyChar) = System.Windows.Forms.Keys.Tab Then

            ' Keyboard confirmation uses the same project test as the commit handler and also
            ' reloads the account list.
            If C_progetto_Credito > 10000001 Then
                If UsaSedeAmm() Then
                    ComboSedeAmm1.Focus()
                Else
                    DcCredito.Focus()
                End If
                Carica_ContiCredito()
            Else
                ComboSede1.Focus()
                Carica_ContiCredito()
            End If
        End If
    End Sub
    Private Sub DcProgetto1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto1.Leave

        ' Nothing is derived or validated until a credit project is set.
        If IsNt(C_progetto_Credito) = True Then Exit Sub


        If IsNt(C_SedeCompetenzaCredito) = True Then C_SedeCompetenzaCredito = Id_SedeGlobale

        If C_progetto_Credito > 10000001 Then
            ' A project id above 10000001 always overrides the competence site with the project's
            ' own site.
            C_SedeCompetenzaCredito = Sede_progetto(C_progetto_Credito)
            If IsNt(C_SedeAmmCredito) = True Then C_SedeAmmCredito = C_SedeCompetenzaCredito
        ElseIf C_progetto_Debito = 10000001 And IsNt(C_SedeCompetenzaCredito) = True Then

            C_SedeCompetenzaCredito = Id_SedeGlobale
        End If

        ' Final fallback so the administrative site is never left empty once a competence site
        ' exists.
        If IsNt(C_SedeAmmCredito) = True Then C_SedeAmmCredito = C_SedeCompetenzaCredito

        ComboSede1.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenzaCredito)
        ComboSedeAmm1.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmmCredito)

        Cursor = Cursors.AppStarting
        Cursor = Cursors.Default

        ' The previous credit account is shown again, name first, after the sites are updated.
        If IsNt(C_ContoCredito) = False Then DcCredito.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoCredito)
        ' Id_Progetto is set to the credit project before the date checks, so it changes even when
        ' a later check fails.
        Id_Progetto = C_progetto_Credito


        ' The date must parse before any period check. A failed general check sends the user back
        ' to Iddate without a message.
        If Not IsDate(Iddate.Text) Then Iddate.Focus() : Exit Sub
        If Funzioni_datadefinitiva.DataDefinitivaLeggi(CDate(Iddate.Text)) = True Then
        Else
            Iddate.Focus()
            Exit Sub
        End If

        ' The open-period check uses the receiving project C_progetto_Credito chosen
        ' here. Only this check shows the S_WrongDate message.
        If Funzioni_datadefinitiva.DataDefinitivaProgetto(CDate(Iddate.Text), C_progetto_Credito) = False Then
            MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub
        Else

        End If

    End Sub
End Class
