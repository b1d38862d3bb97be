' Builds a per-machine working table of foreign-currency balances for a date range. It recomputes
' their euro value from an exchange-rate table and keeps only the rows where the result differs
' from the booked euro amounts. DCCommand1_Click does all of this in order: it checks the inputs
' and creates the table, then fills it with an INSERT…SELECT from partitadoppia. After that it
' applies the chosen rate source, clears nulls, rounds, computes the difference and deletes the
' rows with no difference. The handlers share the form-level sql string, the cn connection, the
' rrcd0 recordset, the Errore flag and the C_ filter values. The other handlers choose the
' exchange-difference account and open the SitgenDC form.
#Region "Imports"

Option Strict Off
Option Explicit On

#End Region

#Region "variabili private"

#End Region

Partial Friend Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form

#Region "Codice generato da Progettazione Windows Form "
#End Region

    ''' <summary>
    ''' Runs the whole exchange-difference calculation. Its result is the contents of
    ''' PartitaDoppiaDiffCambi plus NomePc, which RidimensionaDCambi and DCRidimensiona work from at
    ''' the end.
    ''' </summary>
    Private Sub DCCommand1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCCommand1.Click
        On Error Resume Next
' These labels show the code and name of the two risk accounts. Because of On Error Resume Next, a
' failed lookup leaves the handler running.
contoFdoRischiCambioA.Text = "Differenze Cambi Attive " & CaricaValore("Conti", "ContoReport+' '+NomeConto", "Idconto", Id_contoRischiCambioNReal())
contoFdoRischiCambioP.Text = "Fdo Rischi Cambi Pass." & CaricaValore("Conti", "ContoReport+' '+NomeConto", "Idconto", Id_contoFdoRischiCambioP())
        ' With V_vellalor set, at least one of project, office or account must be chosen.
        ' Otherwise focus goes back to the project box.
        If V_vellalor Then
            If IsNt(C_Progetto) And IsNt(C_Sede) And IsNt(C_ContoF) Then DcProgettoL.Focus() : Exit Sub
        End If
        ' Errore goes back to False only after every step succeeds, so any early exit or error
        ' path leaves it True.
        Errore = True
        ' Or does not short-circuit, so IsNt and IsDate are both evaluated. A blank or non-date
        ' start date puts focus back on the box and stops the run.
        If IsNt(DataInizio.Text) Or Not IsDate(DataInizio.Text) Then
            DataInizio.Focus()
            Exit Sub
        End If
        If IsNt(DataFine.Text) Or Not IsDate(DataFine.Text) Then
            DataFine.Focus()
            Exit Sub
        End If


        On Error Resume Next


        ' Closes any open recordset before rrcd0 is reopened below, then creates the working table
        ' that the INSERT fills.
        Close_rrcd()
        CreaTabellaDifCambi()

        ' With the InforEuro option, a rate row must start exactly on the end date. If none
        ' exists, answering No stops the run and Yes carries on without it.
        If Option1.Checked = True Then
            sql = "select inizio as Datareport from cambiinfoeuro "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " inizio = " & StringaData(DataFine.Text)

            rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd0.EOF Then
                If MsgBox(S_InfoRateMissing, MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                    rrcd0.Close()
                    Exit Sub
                End If
            End If
            rrcd0.Close()
        End If


        ' Makes the same exact-date check as above, against cambiUIC, when the UIC option is
        ' chosen.
        If Option4.Checked = True Then
            sql = "select inizio as Datareport from cambiUIC "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " inizio = " & StringaData(DataFine.Text)

            rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd0.EOF Then
                If MsgBox(S_InfoRateMissing, MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                    rrcd0.Close()
                    Exit Sub
                End If
            End If
            rrcd0.Close()
        End If

        ' Only the last On Error GoTo is in force, so errors before L1 go to L6, which shows the
        ' error and ends the run.
        On Error GoTo L7
        On Error GoTo L6
L0:
        'ins
        sql = " INSERT INTO "


        ' The table name ends with NomePc, so each machine writes to its own working table.
        sql = sql & vbCrLf & "PartitaDoppiaDiffCambi" & NomePc & ""

        sql = sql & vbCrLf & "("
        sql = sql & vbCrLf & " NumeroTransazione, "
        sql = sql & vbCrLf & " DataTransazione,"
        sql = sql & vbCrLf & " IDConto, "
        sql = sql & vbCrLf & " IDContatto, "
        sql = sql & vbCrLf & " IdValuta, "
        sql = sql & vbCrLf & " ImportoDepositi,"
        sql = sql & vbCrLf & " ImportoPrelievi,"
        sql = sql & vbCrLf & " Description,"
        sql = sql & vbCrLf & " EuroDepositi, "
        sql = sql & vbCrLf & " EuroPrelievi,"
        sql = sql & vbCrLf & " IdProgetto,"
        sql = sql & vbCrLf & " DataReport, "
        sql = sql & vbCrLf & " IdSede,"
        sql = sql & vbCrLf & " Spunta,"
        sql = sql & vbCrLf & " Correzione,"
        sql = sql & vbCrLf & " Definito,"
        sql = sql & vbCrLf & " idprogettorendiconto, "
        sql = sql & vbCrLf & " idgruppo,"
        sql = sql & vbCrLf & " TassoCambio,"
        sql = sql & vbCrLf & " IdSedeCompetenza,"
        sql = sql & vbCrLf & " IdSedeAmm"

        ' The badge column is added under the same F_UsaBadge(0) test here, in the SELECT list and
        ' in the GROUP BY. This keeps the column counts and the grouping in step.
        If F_UsaBadge(0) Then
            sql = sql & ", badge "
        End If
        sql = sql & vbCrLf & ")"

        sql = sql & vbCrLf & "SELECT "

        ' NumeroTransazione is fixed at -1, and both DataTransazione and DataReport take the end
        ' date.
        sql = sql & vbCrLf & " -1, "
        sql = sql & StringaData(DataFine.Text) & ","

        sql = sql & vbCrLf & " IDConto, "
        sql = sql & vbCrLf & " IDContatto, "
        sql = sql & vbCrLf & " IdValuta, "
        ' Gives one row for each GROUP BY key. For example, deposits of 100 and 50 with the same
        ' account, contact, currency, project, group and offices become one row with
        ' ImportoDepositi 150.
        sql = sql & vbCrLf & " Sum(ImportoDepositi) as ImportoDepositi,"
        sql = sql & vbCrLf & " sum(ImportoPrelievi) as ImportoPrelievi,"
        sql = sql & vbCrLf & " 'Riepilogo Saldi in Valuta',"
        sql = sql & vbCrLf & " Sum(EuroDepositi) as EuroDepositi,"
        sql = sql & vbCrLf & " sum(EuroPrelievi) as EuroPrelievi,"
        sql = sql & vbCrLf & " IdProgetto,"

        sql = sql & StringaData(DataFine.Text) & " , "

        ' IdSede comes from Id_SedeGlobale. Spunta, Correzione and Definito are set to 0 and
        ' TassoCambio to 1.
        sql = sql & Id_SedeGlobale & "  ,"
        sql = sql & vbCrLf & " 0, "
        sql = sql & vbCrLf & " 0, "
        sql = sql & vbCrLf & " 0, "
        sql = sql & vbCrLf & " idprogettorendiconto, "
        sql = sql & vbCrLf & " idgruppo,"
        sql = sql & vbCrLf & " 1,"
        sql = sql & vbCrLf & " IdSedeCompetenza,"
        sql = sql & vbCrLf & " IdSedeAmm"
        If F_UsaBadge(0) Then
            sql = sql & ", badge "
        End If

        sql = sql & vbCrLf & "FROM partitadoppia "
        sql = sql & vbCrLf & "where "

        sql = sql & vbCrLf & "DataTransazione between  " & StringaData(DataInizio.Text) & " and " & StringaData(DataFine.Text)


        ' Only rows whose currency id is above 1001 are summed.
        sql = sql & vbCrLf & "and idValuta > 1001"


        ' Each optional filter is added only when its value is set, so an empty filter widens the
        ' selection.
        If Not IsNt(C_Sede) Then sql = sql & vbCrLf & "and  idsedecompetenza=" & C_Sede
        If Not IsNt(C_Progetto) Then sql = sql & vbCrLf & "and  idprogettorendiconto=" & C_Progetto
        If Not IsNt(C_valuta) Then sql = sql & vbCrLf & "and  idvaluta=" & C_valuta


        If Not IsNt(C_ContoF) Then sql = sql & vbCrLf & " and (" & "PartitaDoppia.idConto" & "=" & C_ContoF & " )"


        ' Keeps only rows whose group belongs to a macro with id 2 or 3.
        sql = sql & vbCrLf & "and exists (select idgruppo from gruppicoge G where g.idgruppo = partitadoppia.idgruppo and g.idmacro between 2 and 3)"
        ' Applies only when both mastro and code are set. The code is matched as a prefix, and its
        ' quotes are doubled so the literal stays closed.
        If Not IsNt(C_Mastro) And Not IsNt(C_idCodice) Then
            sql = sql & vbCrLf & "AND   Exists (SELECT BCB.idgruppo FROM PartitaDoppia BCB Inner JOIN GruppiCoge GCK ON BCB.IdGruppo= GCK.IdGruppo "
            sql = sql & vbCrLf & "WHERE (" & "BCB.NumeroTransazione = PartitaDoppia.NumeroTransazione  and BCB.idsede = PartitaDoppia.idsede)"
            sql = sql & vbCrLf & " and ( GCK.IdGruppo = Partitadoppia.IdGruppo)"
            sql = sql & vbCrLf & " and ( GCK.IdMacro = " & C_Mastro & ")"
            sql = sql & vbCrLf & " and ( GCK.IdGruppi like '" & Replace(C_idCodice, "'", "''") & "%')"
            sql = sql & vbCrLf & ") "
        End If

        ' Leaves out the difference, invii, transfer and risk accounts when the balances are
        ' summed.
        sql = sql & vbCrLf & "  AND NOT (" & "PartitaDoppia.idconto " & "=" & Id_contoDiffCambioA() & "  ) "
        sql = sql & vbCrLf & "  AND NOT (" & "PartitaDoppia.idconto " & "=" & Id_contoDiffCambioP() & "  ) "

        sql = sql & vbCrLf & "  and not (PartitaDoppia.idconto = " & F_ContoInvii() & ")"
        sql = sql & vbCrLf & "  and not (PartitaDoppia.idconto = " & F_ContoTransfers() & ")"
        sql = sql & vbCrLf & "  and not (PartitaDoppia.idconto = " & Id_contoRischiCambioNReal() & ")"
        sql = sql & vbCrLf & "  and not (PartitaDoppia.idconto = " & Id_contoFdoRischiCambioP() & ")"

        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " IDConto, "
        sql = sql & vbCrLf & " IDContatto, "
        sql = sql & vbCrLf & " IdValuta, "
        sql = sql & vbCrLf & " IdProgetto,"
        sql = sql & vbCrLf & " idprogettorendiconto, "
        sql = sql & vbCrLf & " idgruppo,"
        sql = sql & vbCrLf & " IdSedeCompetenza,"
        sql = sql & vbCrLf & " IdSedeAmm"
        If F_UsaBadge(0) Then
            sql = sql & ", badge "
        End If
        ' From here an error shows its number and text, saves the SQL text, and leaves.
        On Error GoTo L5
L1:
        ' Any failure from here on goes to L5, which also saves the SQL text.
        cn.Execute(sql)


        AggiornaValoriDC()

        ' Every row's InforEuro columns start at 0 before a rate source is applied. Rows that no
        ' rate touches therefore keep 0 rather than an old value.
        sql = "UPDATE " & " PartitaDoppiaDiffCambi" & NomePc
        sql = sql & " Set EuroDepositiInforEuro=0, EuroPrelieviInforEuro=0, DiffCambioInforEuro =0 "
        cn.Execute(sql)

        ' Only the checked option's routine runs. If neither option is checked, the InforEuro
        ' columns stay 0.
        If Option4.Checked = True Then
            Applica_UICDifC(CDate(DataInizio.Text), CDate(DataFine.Text), 0)
        End If


        If Option1.Checked = True Then
            Applica_InforEuroDifC(CDate(DataInizio.Text), CDate(DataFine.Text), 0, C_Sede)
        End If

        ' Each filter adds " where " if sql has no "where" yet, and " and " otherwise. For
        ' example, office 5 with project 7 gives "… where idSedeCompetenza = 5 and
        ' idprogettorendiconto = 7".
        sql = "Update PartitaDoppiaDiffCambi" & NomePc & " set DiffCambioInforEuro = 0"
        If Not IsNt(C_Sede) Then

            If InStr(1, sql, "where") Then
                sql = sql & vbCrLf & " and "
            Else
                sql = sql & vbCrLf & " where "
            End If


            sql = sql & vbCrLf & "  idSedeCompetenza = " & C_Sede
        End If


        If Not IsNt(C_Progetto) Then

            If InStr(1, sql, "where") Then
                sql = sql & vbCrLf & " and "
            Else
                sql = sql & vbCrLf & " where "
            End If
            sql = sql & vbCrLf & "  idprogettorendiconto = " & C_Progetto
        End If

        If Not IsNt(C_ContoF) Then

            If InStr(1, sql, "where") Then
                sql = sql & vbCrLf & " and "
            Else
                sql = sql & vbCrLf & " where "
            End If
            sql = sql & vbCrLf & " idConto=" & C_ContoF
        End If
        cn.Execute(sql)

        ' Nulls become 0 before the arithmetic below. A null in the subtraction would make
        ' DiffCambioInforEuro null, and the delete of zero rows would then not remove that row.
        sql = "Update PartitaDoppiaDiffCambi" & NomePc & " set EuroDepositi= 0 where EuroDepositi is null"
        cn.Execute(sql)

        sql = "Update PartitaDoppiaDiffCambi" & NomePc & " set EuroPrelievi= 0 where EuroPrelievi is null"
        cn.Execute(sql)

        sql = "Update PartitaDoppiaDiffCambi" & NomePc & " set EuroDepositiInforEuro= 0 where EuroDepositiInforEuro is null"
        cn.Execute(sql)

        sql = "Update PartitaDoppiaDiffCambi" & NomePc & " set EuroPrelieviInforEuro= 0 where EuroPrelieviInforEuro is null"
        cn.Execute(sql)

        ' All four amounts are rounded to two decimals before they are compared. For example,
        ' 100.004 and 100.00 then count as equal.
        sql = "Update PartitaDoppiaDiffCambi" & NomePc & " set EuroDepositi= Round(EuroDepositi,2)"
        cn.Execute(sql)

        sql = "Update PartitaDoppiaDiffCambi" & NomePc & " set EuroPrelievi= Round(EuroPrelievi,2)"
        cn.Execute(sql)

        sql = "Update PartitaDoppiaDiffCambi" & NomePc & " set EuroDepositiInforEuro= Round(EuroDepositiInforEuro,2)"
        cn.Execute(sql)

        sql = "Update PartitaDoppiaDiffCambi" & NomePc & " set EuroPrelieviInforEuro=Round(EuroPrelieviInforEuro,2)"
        cn.Execute(sql)

        ' For example, recomputed deposits of 1200 and withdrawals of 200, against booked deposits
        ' of 1150 and withdrawals of 100, give 1000 - 1050 = -50. Seleziona is reset to 0 on every
        ' row.
        sql = "Update PartitaDoppiaDiffCambi" & NomePc & " set Seleziona =0, " & " DiffCambioInforEuro = (EuroDepositiInforEuro-EuroPrelieviInforEuro)-(EuroDepositi-EuroPrelievi)"
        cn.Execute(sql)

        ' Rows whose difference is exactly zero are removed. What is left is the set of balances
        ' that need an adjustment.
        sql = "Delete FROM " & " PartitaDoppiaDiffCambi" & NomePc & " WHERE  DiffCambioInforEuro =0"
        cn.Execute(sql)

        ProgressBar1.Visible = False
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Errore = False

        Close_rrcd()
        ' Errors while resizing the grids are ignored, because the data is already complete.
        On Error Resume Next
        RidimensionaDCambi()
        DCRidimensiona()
        Exit Sub
' Shows the error and writes the failing SQL through SalvaInTxtComando. Errore stays True.
L5:
        MsgBox(Err.Number & " " & Err.Description)
        SalvaInTxtComando(sql)
        Err.Clear()
        Exit Sub
L6:
        MsgBox(Err.Number & " " & Err.Description)
        Err.Clear()
        Exit Sub
L7:
        MsgBox(Err.Description)
        Resume Next
    End Sub


    ''' <summary>
    ''' Entering the box reloads the default risk account into C_DifferenzeCambio and shows its code
    ''' and name. The text is then selected whole, so typing replaces it.
    ''' </summary>
    Private Sub CBDiffCambiNR_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBDiffCambiNR.Enter
        On Error Resume Next


        C_DifferenzeCambio = Id_contoRischiCambioNReal()
        With CBDiffCambiNR
            .Text = CaricaValore("conti", "ContoReport+' '+Nomeconto", "IdConto", C_DifferenzeCambio)

            .Select(0, Len(.Text))

        End With

    End Sub

    ''' <summary>
    ''' Stores the chosen account id and shows its text. Focus moves on to ButtonCCG only when a
    ''' value was stored.
    ''' </summary>
    Private Sub CBDiffCambiNR_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBDiffCambiNR.SelectionChangeCommitted
        If CBDiffCambiNR.SelectedValue Is Nothing Then Exit Sub
        C_DifferenzeCambio = CBDiffCambiNR.SelectedValue
        CBDiffCambiNR.Text = CBDiffCambiNR.GetItemText(CBDiffCambiNR.SelectedItem)
        If Not IsNt(C_DifferenzeCambio) Then ButtonCCG.Focus()
        Exit Sub
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Return and Tab are swallowed. Focus moves to DCCommand1 only once an account has been
    ''' chosen.
    ''' </summary>
    Private Sub CBDiffCambiNR_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CBDiffCambiNR.KeyPress
        If Asc(e.KeyChar) = System.Windows.Forms.Keys.Return Or Asc(e.KeyChar) = System.Windows.Forms.Keys.Tab Then
            e.Handled = True
            If IsNt(C_DifferenzeCambio) Then Exit Sub
            If Not IsNt(C_DifferenzeCambio) Then DCCommand1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Opens SitgenDC only for an Id_SedeGlobale of 1 or less and when AB_Inserisci is True. It
    ''' then hides this form rather than closing it.
    ''' </summary>
    Private Sub Button25_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button25.Click
        If Id_SedeGlobale > 1 Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        If AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        LoadForm("SitgenDC", True)
        Me.Hide()
    End Sub
End Class
