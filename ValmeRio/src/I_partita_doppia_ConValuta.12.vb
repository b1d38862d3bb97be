' Event handlers of a ledger-entry form that keep the chosen contact and account in step, fill in
' budget and spent figures, and open related forms. Selection is held in shared globals
' (C_Contatto, C_Conto, C_IdGruppo, C_ProgettoRendiconto), which the handlers read and overwrite.
' Queries run through the recordsets rrcd21 and rrcd0 on the connection cn. Each recordset is
' closed before its handler leaves, so the next call can open it again. CaricaParametri is the
' common step that reloads account data and the balance after the account changes.
Imports ADODB

Partial Friend Class I_partita_doppia_ConValuta
    Inherits System.Windows.Forms.Form

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        If IsNt(Nrmov.Text) Then Exit Sub

        ' The movement number and the current site go to globals for the form m_Ripartisci to
        ' read.
        N_transizioneRipartita = Nrmov.Text
        Sede_PassaggioRipartita = Id_SedeGlobale
        ' Errore is cleared first, so only a failure raised during LoadForm keeps this form
        ' visible; it is cleared again afterwards for the next click.
        Errore = False

        If IsNt(N_transizioneRipartita) Or IsNt(Sede_PassaggioRipartita) Then Exit Sub

        LoadForm("m_Ripartisci", True)

        If Not Errore Then Me.Hide()
        Errore = False
    End Sub

    Private Sub DataCombo2_Leave(sender As Object, e As EventArgs) Handles DataCombo2.Leave
        If IsNt(C_Contatto) Then Exit Sub
        ' An empty account becomes 0 so that F_UsaBadge and later lookups receive a number.
        If IsNt(C_Conto) Then C_Conto = 0

        If Not IsNt(C_Conto) Then
            ' On the badge path, the badge is refreshed and both combo texts are reloaded from the
            ' database; the handler then exits in every case.
            If F_UsaBadge(C_Conto) Then
                If Not IsNt(C_Contatto) Then
                    N_Badge = ""
                    N_Badge = F_Badge(C_Contatto)

                    DataCombo2.Text = _
                        CaricaValore("contatti", "NomeSocietà + ' ' + ISNULL(Badge, '')", "idcontatto", C_Contatto)
                    DCBItem.Text = _
                        CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
                    On Error Resume Next
                End If
                Exit Sub
            End If
        End If

        ' Without a badge, the contact's registry type supplies the account (IDConto) and group
        ' (idconto1).
        If Not F_UsaBadge(C_Conto) Then

            TblInput = "SELECT "
            TblInput = TblInput & vbCrLf & "tipoanagrafica.IdTipoAnagrafica"
            TblInput = TblInput & vbCrLf & ", tipoanagrafica.TipoAnagrafe"
            TblInput = TblInput & vbCrLf & ",  tipoanagrafica.IDConto"
            TblInput = TblInput & vbCrLf & ",  tipoanagrafica.idconto1"
            TblInput = TblInput & vbCrLf & ",  contatti.IdContatto  "
            TblInput = TblInput & vbCrLf & " FROM contatti "
            TblInput = TblInput & vbCrLf & " INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica  "
            TblInput = TblInput & vbCrLf & " where idcontatto = " & C_Contatto
            rrcd21.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not rrcd21.EOF Then
                C_Conto = rrcd21.Fields!idconto.Value
                C_IdGruppo = rrcd21.Fields!idconto1.Value
                ' CaricaParametri then overwrites C_IdGruppo with the account's IdGruppoCoge when
                ' that Conti row exists.
                rrcd21.Close()
                CaricaParametri()
                If Not IsNt(C_Conto) Then
                    DCBItem.Text = _
                        CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)

                End If

                DataCombo2.Text = _
                        CaricaValore("contatti", "NomeSocietà + ' ' + ISNULL(Badge, '')", "idcontatto", C_Contatto)
            Else
                rrcd21.Close()
            End If
        Else

            DCBItem.Text = _
                CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
            CaricaParametri()

            ' A set contact takes priority over the reporting project when choosing which figure
            ' Speso_budget returns.
            If Not IsNt(C_Contatto) Then
                Saldo1.Text = _
                FormatNumber(Speso_budget(C_Contatto, 0, 0, 0, 0), 2)

            ElseIf Not IsNt(C_ProgettoRendiconto) Then
                Saldo1.Text = _
                FormatNumber(Speso_budget(0, C_Conto, C_ProgettoRendiconto, 0, 0), 2)

            End If
        End If

    End Sub

    Private Sub ComBudget14_Click(sender As Object, e As EventArgs) Handles ComBudget14.Click
        If IsNt(C_Contatto) Then Exit Sub

        ' The contact is passed to Partitario through the global Id_Fornitore.
        Id_Fornitore = C_Contatto
        LoadForm("Partitario", False)
    End Sub

    Private Sub CaricaParametri()
        If IsNt(C_Conto) Then Exit Sub


        TblInput = "select * from Conti where idconto = " & C_Conto
        ' Any error shows its message, and Resume Next continues with the statement after the
        ' failing one.
        On Error GoTo Errore_Form
        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            C_IdGruppo = rrcd0.Fields!IdGruppoCoge.Value
            C_Progetto = rrcd0.Fields!idprogetto.Value

            ' Reset so that accounts whose Idmastro is not 4 show a budget of 0.
            S_budget.Text = 0

            If rrcd0.Fields!Idmastro.Value = 4 Then

                Dim x_Budget As Double = 0
                If Not IsDBNull(rrcd0.Fields!FirstBudget.Value) Then
                    ' The budget is FirstBudget plus Revisions, with a null part counting as 0,
                    ' e.g. 1000 and 250 give 1250.00, and null and 250 give 250.00.
                    x_Budget = rrcd0.Fields!FirstBudget.Value

                End If
                If Not IsDBNull(rrcd0.Fields!Revisions.Value) Then
                    x_Budget = x_Budget + rrcd0.Fields!Revisions.Value

                End If

                S_budget.Text = FormatNumber(x_Budget, 2)
            End If

        End If

        ' Closed whether or not a row was found.
        rrcd0.Close()

        If Not IsNt(C_Contatto) Then
            Saldo1.Text = _
                FormatNumber(Speso_budget(C_Contatto, 0, 0, 0, 0), 2)

        ElseIf Not IsNt(C_ProgettoRendiconto) Then
            Saldo1.Text = _
                    FormatNumber(Speso_budget(0, C_Conto, C_ProgettoRendiconto, 0, 0), 2)
        End If

        ' Stops normal flow from falling into the error handler.
        Exit Sub
Errore_Form:
        MsgBox(Err.Description)
        Resume Next
    End Sub
End Class
