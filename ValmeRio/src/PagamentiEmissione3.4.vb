' Handles the payment-issue form: Command2 checks the form's fields one after another and stops at
' the first one that fails, showing a message and focusing a control, and only when all pass does
' it save. The save order is SalvaAnagrafica, then a distinta number is set if C_numerodistinta
' has none, then Salvataggio, then an UPDATE through cn, then Azzera. The bank combo DCBanca feeds
' C_banca: committing a selection stores its value and calls VisualizzaBanca, while F8 and F9
' rebuild its list from the conti table through the shared sql string and CaricaCB.
Partial Friend Class PagamentiEmissione3
    Inherits System.Windows.Forms.Form

    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click

        ' If no bank is chosen the click does nothing, with no message, unlike every later check.
        If IsNothing.IsNt(C_banca) Then Exit Sub

        ' Each check below follows one pattern (message, focus, Exit Sub), so only the first
        ' failing field is reported per click.
        If IsNothing.IsNt(C_progR) Then
            MsgBox(S_MancaProgetto)
            DcProgetto.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(C_sedeCom) Then
            MsgBox(S_MancaSede)
            ComboSede.Focus()
            Exit Sub
        End If

        If Trim(NomeSocietà.Text) = "" Then
            MsgBox(S_MancaCampoObbl)
            NomeSocietà.Focus()
            Exit Sub
        End If

        ' A missing contact type puts focus back on NomeSocietà, since the contact type has no
        ' control of its own here.
        If IsDBNull(C_tipo_contatto) Then
            MsgBox(S_MancaCampoObbl)
            NomeSocietà.Focus()
            Exit Sub
        End If

        If IsDBNull(Indirizzo.Text) Then
            MsgBox(S_MancaCampoObbl)
            Indirizzo.Focus()
            Exit Sub
        End If
        If Trim(DataFattura.Text) = "" Then
            MsgBox(S_MancaCampoObbl)
            DataFattura.Focus()
            Exit Sub
        End If
        If Trim(NumeroFattura.Text) = "" Then
            MsgBox(S_MancaCampoObbl)
            NumeroFattura.Focus()
            Exit Sub
        End If
        If IsDBNull(DataCombo1.Text) Then
            MsgBox(S_MancaCampoObbl)
            DataCombo1.Focus()
            Exit Sub
        End If
        If IsDBNull(statooprovincia.Text) Then
            MsgBox(S_MancaCampoObbl)
            statooprovincia.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(C_Stato) Then
            MsgBox(S_MancaCampoObbl)
            DataCombo2.Focus()
            Exit Sub
        End If
        ' With CheckEstero unchecked the payment is domestic, so the IBAN text and the C_Abi,
        ' C_Cab and C_Cin values are required, and each failure focuses IBAN.
        If CheckEstero.Checked = False Then
            If Trim(IBAN.Text) = "" Then
                MsgBox(S_MancaCampoObbl)
                IBAN.Focus()
                Exit Sub
            End If

            If IsDBNull(C_Abi) Then
                MsgBox(S_MancaCampoObbl)
                IBAN.Focus()
                Exit Sub
            End If


            If IsDBNull(C_Cab) Then
                MsgBox(S_MancaCampoObbl)
                IBAN.Focus()
                Exit Sub
            End If

            If IsDBNull(C_Cin) Then
                MsgBox(S_MancaCampoObbl)
                IBAN.Focus()
                Exit Sub
            End If

        End If
        If IsDBNull(Intestatario.Text) Then
            MsgBox(S_MancaCampoObbl)
            IBAN.Focus()
            Exit Sub
        End If
        If IsDBNull(CCorrente.Text) Then
            MsgBox(S_MancaCampoObbl)
            CCorrente.Focus()
            Exit Sub
        End If

        If CheckEstero.Checked = False And IsDBNull(IBAN.Text) Then
            MsgBox(S_MancaCampoObbl)
            IBAN.Focus()
            Exit Sub
        End If
        ' When CheckEstero is checked, a SWIFT code is required in place of the IBAN data.
        If CheckEstero.Checked = True And Trim(SWIFT.Text) = "" Then
            MsgBox(S_MancaCampoObbl)
            SWIFT.Focus()
            Exit Sub
        End If

        If Trim(Banca.Text) = "" Then
            MsgBox(S_MancaCampoObbl)
            Banca.Focus()
            Exit Sub
        End If

        If IsDBNull(Intestatario.Text) Then
            MsgBox(S_MancaCampoObbl)
            Intestatario.Focus()
            Exit Sub
        End If


        If Trim(Description.Text) = "" Then
            MsgBox(S_MancaCampoObbl)
            Description.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(C_Valuta) Then
            MsgBox(S_MancaValuta)
            DcValute.Focus()
            Exit Sub
        End If


        ' A withholding value that IsNothing.IsNt flags is set to 0 rather than blocking the save.
        If IsNothing.IsNt(RitenutaFiscale.Text) Then
            RitenutaFiscale.Text = 0
        End If
        If IsDBNull(NumeroFattura.Text) Then
            MsgBox(S_MancaCampoObbl)
            NumeroFattura.Focus()
            Exit Sub
        End If


        If IsDBNull(DataFattura.Text) Then
            MsgBox(S_MancaCampoObbl)
            DataFattura.Focus()
            Exit Sub
        End If

        ' The registry data is saved before the payment itself, and a distinta number is in place
        ' before Salvataggio runs.
        SalvaAnagrafica()

        ' An existing distinta number is kept; F_NumeroDistintaPagamento is called only when
        ' IsNothing.IsNt flags C_numerodistinta.
        If IsNothing.IsNt(C_numerodistinta) Then
            C_numerodistinta = F_NumeroDistintaPagamento()
        End If

        Salvataggio()
        ' Copies the amount into the currency amount on rows whose currency matches the original
        ' one; for example, a row with ImportoPagamento 250 and IdValuta equal to IdValutaOr gets
        ' ImportoPagamentoVal 250, while rows with differing currencies are left unchanged.
        sql = " UPDATE FornitoriPreparaPagamentiManServer SET ImportoPagamentoVal=ImportoPagamento"
        sql = sql & vbCrLf & "  WHERE IdValuta = IdValutaOr"

        cn.Execute(sql)

        ' The form is reset only after the save and the UPDATE have both run.
        Azzera()
    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Me.Close()
    End Sub

    Private Sub DcBanca_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCBanca.SelectionChangeCommitted
        ' An empty selection leaves C_banca as it was.
        If DCBanca.SelectedValue Is Nothing Then Exit Sub

        C_banca = DCBanca.SelectedValue

        ' The combo shows the display text of the chosen item, which is NomeConto joined with
        ' contoreport.
        DCBanca.Text = DCBanca.GetItemText(DCBanca.SelectedItem)

        VisualizzaBanca()
        IbanSwift.Focus()
    End Sub

    Private Sub DCBanca_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBanca.KeyPress
        ' Enter (13) and Tab (9) are swallowed by setting Handled, and focus moves on to IbanSwift
        ' only once a bank has been chosen.
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            e.Handled = True
            If Not IsNothing.IsNt(C_banca) Then
                IbanSwift.Focus()
            End If
        End If
    End Sub

    Private Sub DcBanca_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCBanca.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.Shift
        ' F8 with no Shift held rebuilds the list, filtered by the text typed in the combo.
        If KeyCode = System.Windows.Forms.Keys.F8 And Shift = 0 Then
            ' When Id_StatoGlobale is above 1, the list takes accounts in group 'C.IV.1.2' or any
            ' account linked to a BancheSedi row with Idsede above 1. Otherwise it takes group
            ' 'C.IV.1.1' only. Both branches drop contoreport values ending in '.0' and groups
            ' flagged BExcl = 1.
            If Id_StatoGlobale > 1 Then
                sql = "SELECT "

                sql = sql & vbCrLf & " C.idconto, "
                sql = sql & vbCrLf & " C.NomeConto+ ' ' + C.contoreport as NomeConto"
                sql = sql & vbCrLf & " from "
                sql = sql & vbCrLf & " conti C"
                sql = sql & vbCrLf & " INNER JOIN GruppiCoge GC on C.idGruppocoge=Gc.IdGruppo "
                sql = sql & vbCrLf & " INNER JOIN BancheSedi BS on C.idConto=BS.IdConto "
                sql = sql & vbCrLf & " where "

                sql = sql & vbCrLf & " ( C.idmastro = 3 and C.idgruppi like 'C.IV.1.2' and not C.contoreport like '%.0'"
                sql = sql & vbCrLf & " Or BS.Idsede > 1 )"
                sql = sql & vbCrLf & " AND not GC.BExcl = 1"
                ' Single quotes are doubled so that typed text such as Dell'Ovo becomes
                ' 'Dell''Ovo' and stays inside the SQL literal. The text matches anywhere in
                ' NomeConto or ContoReport.
                sql = sql & vbCrLf & " AND (C.Nomeconto like '%" & Replace(DCBanca.Text, "'", "''") & "%'"
                sql = sql & vbCrLf & " OR C.ContoReport like '%" & Replace(DCBanca.Text, "'", "''") & "%' )"
                ' With P_Sepa set, only banks whose state has Sepa = 1 in Stati are listed.
                If P_Sepa Then
                    sql = sql & vbCrLf & " and EXISTS ( SELECT IdStato From Stati Where IdStato = BS.IdStato and Sepa=1)"
                End If
                sql = sql & vbCrLf & " order by C.nomeconto"

                ' The combo displays NomeConto and keeps idConto as the value that later becomes
                ' C_banca.
                CaricaCB(DCBanca, sql, "NomeConto", "idConto")
            Else
                sql = "SELECT "

                sql = sql & vbCrLf & " C.idconto, "
                sql = sql & vbCrLf & " C.NomeConto+ ' ' + C.contoreport as NomeConto"
                sql = sql & vbCrLf & " from "
                sql = sql & vbCrLf & " conti C"
                sql = sql & vbCrLf & " INNER JOIN GruppiCoge GC on C.idGruppocoge=Gc.IdGruppo "
                sql = sql & vbCrLf & " INNER JOIN BancheSedi BS on C.idConto=BS.IdConto "
                sql = sql & vbCrLf & " where "

                sql = sql & vbCrLf & " ( C.idmastro = 3 and C.idgruppi like 'C.IV.1.1' and not C.contoreport like '%.0')"

                ' In this branch, P_euro or P_Sepa also limits the list to banks with idValuta
                ' 1001.
                If P_euro Or P_Sepa Then
                    sql = sql & vbCrLf & " AND Bs.idValuta = 1001"
                End If
                If P_Sepa Then
                    sql = sql & vbCrLf & " and EXISTS ( SELECT IdStato From Stati Where IdStato = BS.IdStato and Sepa=1)"
                End If
                sql = sql & vbCrLf & "  AND not GC.BExcl = 1"
                sql = sql & vbCrLf & " AND (C.Nomeconto like '%" & Replace(DCBanca.Text, "'", "''") & "%'"
                sql = sql & vbCrLf & " OR C.ContoReport like '%" & Replace(DCBanca.Text, "'", "''") & "%' )"

                sql = sql & vbCrLf & " order by C.nomeconto"

                CaricaCB(DCBanca, sql, "NomeConto", "idConto")
            End If
            ' Reloading the list replaces the combo text, so the name of the current C_banca is
            ' looked up again. Errors from here to the end of the procedure are ignored, including
            ' those in the F9 block.
            On Error Resume Next
            DCBanca.Text = CaricaValore("conti", "NomeConto+ ' ' + contoreport", "IdConto", C_banca)

        End If
        ' F9 builds the same two queries without the typed-text filter, so the full list of
        ' eligible accounts is loaded.
        If KeyCode = System.Windows.Forms.Keys.F9 And Shift = 0 Then
            If Id_StatoGlobale > 1 Then
                sql = "SELECT "
                sql = sql & vbCrLf & " C.idconto, "
                sql = sql & vbCrLf & " C.NomeConto+ ' ' + C.contoreport as NomeConto"
                sql = sql & vbCrLf & " from "
                sql = sql & vbCrLf & " conti C"
                sql = sql & vbCrLf & " INNER JOIN GruppiCoge GC on C.idGruppocoge=Gc.IdGruppo "
                sql = sql & vbCrLf & " INNER JOIN BancheSedi BS on C.idConto=BS.IdConto "
                sql = sql & vbCrLf & " where "

                sql = sql & vbCrLf & " ( C.idmastro = 3 and C.idgruppi like 'C.IV.1.2' and not C.contoreport like '%.0'"
                sql = sql & vbCrLf & " Or BS.Idsede > 1 )"
                sql = sql & vbCrLf & " AND not GC.BExcl = 1"

                If P_Sepa Then
                    sql = sql & vbCrLf & " and EXISTS ( SELECT IdStato From Stati Where IdStato = BS.IdStato and Sepa=1)"
                End If
                sql = sql & vbCrLf & " order by C.nomeconto"

                CaricaCB(DCBanca, sql, "NomeConto", "idConto")
            Else
                sql = "SELECT "

                sql = sql & vbCrLf & " C.idconto, "
                sql = sql & vbCrLf & " C.NomeConto+ ' ' + C.contoreport as NomeConto"
                sql = sql & vbCrLf & " from "
                sql = sql & vbCrLf & " conti C"
                sql = sql & vbCrLf & " INNER JOIN GruppiCoge GC on C.idGruppocoge=Gc.IdGruppo "
                sql = sql & vbCrLf & " INNER JOIN BancheSedi BS on C.idConto=BS.IdConto "
                sql = sql & vbCrLf & " where "

                sql = sql & vbCrLf & " ( C.idmastro = 3 and C.idgruppi like 'C.IV.1.1' and not C.contoreport like '%.0')"
                If P_euro Or P_Sepa Then
                    sql = sql & vbCrLf & " AND Bs.idValuta = 1001"
                End If
                If P_Sepa Then
                    sql = sql & vbCrLf & " and EXISTS ( SELECT IdStato From Stati Where IdStato = BS.IdStato and Sepa=1)"
                End If
                sql = sql & vbCrLf & "  AND not GC.BExcl = 1"
                sql = sql & vbCrLf & " order by C.nomeconto"

                CaricaCB(DCBanca, sql, "NomeConto", "idConto")
            End If
            On Error Resume Next
            ' As with F8, the text of the bank already chosen is restored after the list is
            ' reloaded.
            DCBanca.Text = CaricaValore("conti", "NomeConto+ ' ' + contoreport", "IdConto", C_banca)

        End If
    End Sub

End Class
